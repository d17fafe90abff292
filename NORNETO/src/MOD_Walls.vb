''' <summary>
''' Wall kinds for wall capacity and unbraced lengths, as Wall.WallType codes (0 soldier pile,
''' 1 sheet pile, 2 secant, 3 tangent, 4 diaphragm, 5 SPTC, 6 custom, 7 RT wall). The twin with
''' literals (MOD_DesignSections.UnbracedLengthsSlabStress.vb) gives the unbraced subgrade length to types 0, 2, 3 and 5.
''' Serves the bare WallTypeEnum and MOD_Walls.WallTypeEnum.
''' </summary>
Module MOD_Walls

    Public Enum WallTypeEnum
        SolderPile = 0
        Steel = 0
        Flexible = 0
        FixedBaseSStub = 0
        Sheet = 1
        ConcreteSection = 2
        Braced = 2
        VariableCopingBeam = 3
        CantileverSCM_New = 3
        FixedBaseCantilever = 3
        DiaphragmWall = 4
        SHEARWALL = 4
        Buttressed = 4
        ConcreteWall = 5
        Monolithic = 5
        PILE_ANCH_WALL = 5
    End Enum

End Module
