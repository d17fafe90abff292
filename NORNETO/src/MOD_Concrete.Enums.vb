Partial Module MOD_Concrete

    ''' <summary>ProjectInformation.UnitSystem codes: 1 = English, 2 and up = metric.</summary>
    Public Enum UnitSystemConstants
        English = 1
        Metric = 2
    End Enum

    ''' <summary>Wall.WallType codes of the circular concrete sections: 2 secant, 3 tangent piles.</summary>
    Public Enum enumWallType
        CircleColumn = 2
        CirclePier = 3
        Tangent = 3
    End Enum

End Module
