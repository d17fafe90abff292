Partial Module MOD_Slabs

    ''' <summary>ProjectInformation.UnitSystem codes: 1 = English, 2 = SI.</summary>
    Public Enum UnitsMKS
        english = 1
        SI = 2
    End Enum

End Module
