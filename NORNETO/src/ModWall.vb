''' <summary>
''' Wall kinds of the wall-section drawing (ModMain.DrawWallSlurryCombination.vb), as Wall.WallType codes. The pile-offset
''' pass is drawn for types 0 and 3 (FRM_StageCoord.vb applies the offset to the same two types).
''' </summary>
Module ModWall

    Public Enum eWallType
        SoldierPile = 0
        SoldierlikeSW = 1
        SlurryWall = 2
        CIP = 3
        diaphragm = 4
        RetainingPannel = 5
        GenericType = 6
    End Enum

End Module
