''' <summary>
''' Unit systems as ProjectInformation.UnitSystem codes (1 = US/English, 2 = metric).
''' </summary>
Module ENUMS

    Public Enum UnitSystem_Type
        Imperial_FPS_Units = 1
        SI_MKS_UNITS = 2
    End Enum

End Module
