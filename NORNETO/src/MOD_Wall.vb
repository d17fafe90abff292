''' <summary>
''' Wall kinds of the wall dialog, assigned to Wall.WallType in this order (FRM_Wall.GetWall.vb).
''' </summary>
Module MOD_Wall

    Public Enum E_WallType
        SoldierPile = 0
        SheetPile = 1
        SecantPile = 2
        TangentPile = 3
        DiaphragmWall = 4
        SPTcorrectedWall = 5
        CustomWall = 6
        RT_Wall = 7
    End Enum

End Module
