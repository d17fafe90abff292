''' <summary>
''' Wall kinds of the water-side pile offset (MODwater.SafetyFactorShadingLegend.vb), as Wall.WallType codes. The test there
''' reads (UsePileOffset And Paratia) Or Soldier_Pile_Wall, the same test the stage and section
''' code writes with literals: (UsePileOffset And WallType = 0) Or WallType = 3
''' (FRM_StageCoord.vb). A class, so that its WallType stays qualified.
''' </summary>
Friend NotInheritable Class modWALLS

    Public Enum WallType
        Paratia = 0
        Soldier_Pile_Wall = 3
    End Enum

End Class
