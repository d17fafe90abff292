Partial Module MODsoils

    ''' <summary>
    ''' Soil parameter changed by a stage (SOIL_CHANGE.VAR), in the order of the import codes of
    ''' MOD_ImportParatie.SoilChangesImport.vb: 0 dry unit weight, 1 saturated, 2 water, 3 cohesion, 4 friction,
    ''' 5 Ka, 6 Kp, 7 stiffness factor, 8 undrained cohesion, 9 Young, 10 Winkler, 11/12 behaviour,
    ''' 13 permeability.
    ''' </summary>
    Public Enum SOIL_PARAMETER_TYPE
        GAMMAD = 0
        GAMMAB = 1
        GAMMAW = 2
        COHESION = 3
        FRICTION = 4
        KA = 5
        KP = 6
        RATIO = 7
        SU = 8
        E0 = 9
        KWATER = 10
        BEHAVIOR = 11
        GPA = 12
        PERMY = 13
    End Enum

End Module
