Partial Module MOD_ImportParatie

    ' Water of an imported PARATIE stage: a piezometric line is a hydrostatic water mode
    ' (GroundWater.Mode 1), a point table of pressures a user-defined one (Mode 4).
    Public Enum enumWaterMode
        Piezometric = 1
        UserDefinedDistribution = 4
    End Enum

    ' The imported water line is a general elevation (GroundWater.Type 2).
    Public Enum enumWaterType
        UserDefinedLine = 2
    End Enum

End Module
