Partial Module MOD_ImportParatie

    ''' <summary>Soil model of the imported "Compressibility" code: 0, 1, 2.</summary>
    Public Enum SModel
        solo_coesivo = 0
        solo_incoerente = 1
        Thrust = 2
    End Enum

    ''' <summary>Spring type of the imported "Compressibility" code: 0, 1, 2 (same codes as SModel).</summary>
    Public Enum SprType
        solo_coesivo = 0
        solo_incoerente = 1
        Thrust = 2
    End Enum

End Module
