Partial Public Class FRM_ModSupport

    ''' <summary>ProjectInformation.UnitSystem code 1 = English.</summary>
    Private Enum enUnitSystem
        English = 1
    End Enum

    ''' <summary>Wall.WallType of the wall tested before refusing exactly vertical supports.</summary>
    Private Enum uiWallType
        wVertical = 0
    End Enum

    ''' <summary>Wall.WallType code 7, the RT (retaining) wall whose X limits bound the support.</summary>
    Private Enum SoilType
        RetainingWall = 7
    End Enum

End Class
