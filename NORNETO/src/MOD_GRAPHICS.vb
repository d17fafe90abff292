''' <summary>
''' Legend positions of a graph (GraphSetting.LegendLocate).
''' </summary>
Module MOD_GRAPHICS

    Public Enum LegendLocateE
        UpRight = 0
        UpLeft = 1
        DownLeft = 2
        DownRight = 3
    End Enum

End Module
