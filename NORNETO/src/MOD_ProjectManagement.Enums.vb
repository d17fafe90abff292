Partial Module MOD_ProjectManagement

    ''' <summary>ProjectInformation.UnitSystem codes: 1 = US, 2 = SI.</summary>
    Public Enum UNITtype
        US = 1
        SI = 2
    End Enum

    ''' <summary>Crew group index passed to SetDefaultCrew: 0 wall, 1 excavation, 2 tiebacks.</summary>
    Public Enum CREW_TYPES
        SOLDIER_PILE_WALL = 0
        EXCAVATORS = 1
        TIEBACKS = 2
    End Enum

End Module
