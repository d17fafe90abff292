Partial Module MODprojectInfo

    ''' <summary>
    ''' ProjectInformation.UnitSystem codes: 1 = US/English, 2 to 6 = metric systems (2 is the
    ''' first, kN/kPa).
    ''' </summary>
    Public Enum UnitSystemType
        English = 1
        US = 1
        UnitedStates = 1
        SI = 2
        International = 2
    End Enum

    Partial Public Structure ProjectInformation
        ''' <summary>UnitSystem codes: 1 = English, 2 and up = metric.</summary>
        Public Enum enumUnitSystem
            English = 1
            Metric = 2
        End Enum
    End Structure

End Module
