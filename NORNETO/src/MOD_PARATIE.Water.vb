Partial Module MOD_PARATIE

    ' Water input of a stage (GroundWater.Mode): the 2D flow net (3) is solved once for both
    ' walls (Calculate_WaterPressures_2WALLS).
    Public Enum GWT_FDIN
        Spline = 3
    End Enum

End Module
