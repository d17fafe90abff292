Partial Public Class DeepMainElegant

    ''' <summary>DesignSection.CustomSoilLineTablePosition: corner of the table, TOG_CF_TAB_0 to _3.</summary>
    Private Enum CUSTOM_LINE
        TopLeft = 0
        TopRight = 1
        BottomLeft = 2
        BottomRight = 3
    End Enum

    ''' <summary>DesignSection.ProblemType: 0 is the first entry of DRP_ProblemType (facing walls).</summary>
    Private Enum ProblemTypes
        ESrm7 = 0
    End Enum

End Class
