Partial Module MODwater

    ''' <summary>ProjectInformation.UnitSystem code 1 = English.</summary>
    Public Enum UnitSystem
        ''' <summary>
        ''' Same value as UnitSystemType.English and ProjectInformation.enumUnitSystem.English, so
        ''' these stay interchangeable.
        ''' </summary>
        English = 1
    End Enum

End Module
