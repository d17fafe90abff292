''' <summary>
''' Unit systems as ProjectInformation.UnitSystem codes (1 = US/English, 2 = metric).
''' </summary>
Module envDepCIMEX

    Public Enum UnitsSyst
        English = 1
        metric = 2
    End Enum

End Module
