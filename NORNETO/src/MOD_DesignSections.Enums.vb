Partial Module MOD_DesignSections

    ''' <summary>
    ''' Driving side codes, as Stage.DR_Side: the left side drives (-1) when the left ground is
    ''' higher, the right side (1) when it is lower, 0 when both are level (MOD_Lagging.vb).
    ''' </summary>
    Public Enum DriveRes
        Drive = -1
        UnDef = 0
        Resist = 1
    End Enum

    ''' <summary>Global Ka/Kp method: 0 = Rankine, the default written by the thrust options (MOD_DesignSections.InputChecksThrustOptions.vb).</summary>
    Public Enum GlobalEnumMethod
        Rankine_EarthPressure = 0
    End Enum

    ''' <summary>Stage.UndrainedAnalysis for files older than 6.0: 0, the drained default.</summary>
    Public Enum UNDRAINED_ANALYSIS
        UN_MODIFIED = 0
    End Enum

    ''' <summary>ProjectInformation.UnitSystem codes (1 = US), as UnitConversion.UnitSystemIndex.</summary>
    Public Enum UnitSystemIndex
        US = 1
    End Enum

End Module
