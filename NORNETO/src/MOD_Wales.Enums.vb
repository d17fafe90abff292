Partial Module MOD_Wales

    ''' <summary>WaleSection.Type: 0 steel beam, 1 concrete (slab), 2 composite.</summary>
    Public Enum WaleSectionType
        BEAM = 0
        SLAB = 1
    End Enum

End Module
