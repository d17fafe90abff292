''' <summary>
''' Unit systems as ProjectInformation.UnitSystem codes (1 = US/English, 2 = metric).
''' </summary>
Module modGlobals

    Public Enum SystemUnit
        English = 1
        Metric = 2
    End Enum

End Module
