Partial Module ModBorings

    ''' <summary>ProjectInformation.UnitSystem codes: 1 = English (Imperial), 2 = kN/kPa metric.</summary>
    Public Enum UnitSystemEnum
        English = 1
        Imperial = 1
        Italian = 2
    End Enum

End Module
