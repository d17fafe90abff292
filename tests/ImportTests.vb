Public Class ImportTests

    Public Sub New()
        TestUi.Start()
    End Sub

    ' A default metric section as CreateNewProject sets it up (default wall, the default boring,
    ' default stages and water), which the import then fills.
    Private Function DefaultSection() As DesignSection
        Dim DS As DesignSection
        Dim Unit As Integer = 2
        ModMain.SetNewUnitConversions(ModMain.UnitConvert)
        MODprojectInfo.ResetProjectInfo(DS.MyInfo, Unit)
        MODprojectInfo.ResetProjectInfo(DS.ProjectInfo, Unit)
        MODprojectInfo.GeneralInfo = DS.MyInfo
        ModMain.SetDefaultGlobal(DS.GlobalXY, DS.MyInfo)
        DS.ProjectInfo = DS.MyInfo
        DS.UseRightWall = False
        MOD_Materials.SetDefaultMaterials(Unit)
        MODsoils.ResetSoils(MODprojectInfo.GeneralInfo)
        ModBorings.ResetBorings()
        ReDim DS.MyWall(0)
        ReDim DS.RT_Wal(0)
        ReDim DS.Surfaces(0)
        ReDim DS.Surfaces(0).Px(0)
        ReDim DS.Surfaces(0).Pz(0)
        ReDim DS.DEEP_RED(0)
        ModMain.SetUpDefaultWall(DS.MyWall(0), MODprojectInfo.GeneralInfo, 0)
        ModMain.SetUpDefaultStages(DS.Stages, DS.Nstages, DS)
        ReDim DS.Water(0)
        MODwater.ResetWater(DS.Water, DS, MODprojectInfo.GeneralInfo)
        ModMain.SetDefaultSupports(DS.Supports, DS.Nstages, DS)
        DS.BoringIndex = 1
        ReDim ModMain.DesignSections(0)
        ModMain.DesignSections(0) = DS
        Return DS
    End Function

    ' An engine project with one wall (top 0, bottom -15), one soil, a boring row, and two steps:
    ' the second digs the right side to -5. The imported section has two stages with those names
    ' and levels, the wall from the project object, the soil and the boring row.
    <Fact>
    Public Sub ImportProject_TwoSteps_GivesStagesWallSoilAndBoring()
        Dim T As String = String.Join(vbCrLf, {
            "* engine project",
            "Project",
            "sTitle Pit",
            "MeasUnit 3 1 0 1",
            "bLW_Active 1",
            "LW_Horiz_Coordinate 0",
            "LW_Bottom_Elevation -15",
            "LW_Top_Elevation 0",
            "bRW_Active 0",
            "ProblemType 0",
            "End",
            "Layer",
            "Id ""Clay""",
            "End",
            "Soil",
            "Idx 1",
            "TopElevation 0",
            "Id ""L1""",
            "LayerId ""Clay""",
            "End",
            "Step",
            "IdxLC 0",
            "Note ""Initial""",
            "LeftZField 0",
            "LeftZEscav 0",
            "End",
            "Step",
            "IdxLC 1",
            "Note ""Dig""",
            "LeftZField 0",
            "LeftZEscav -5",
            "End"})
        Dim DS As DesignSection = DefaultSection()
        Assert.True(MOD_ImportParatie.WINPARA_ImportProject(T, DS))
        Assert.Equal(1, DS.Nstages)
        Assert.Equal(1, DS.Stages.GetUpperBound(0))
        Assert.Equal("Initial", DS.Stages(0).Name)
        Assert.Equal("Dig", DS.Stages(1).Name)
        Assert.Equal(-5.0, DS.Stages(1).SurfaceR(0).Y, 6)
        Assert.Equal(0.0, DS.Stages(1).SurfaceL(1).Y, 6)
        Assert.Equal(0.0, DS.Stages(0).SurfaceR(0).Y, 6)
        Assert.Equal(0.0, DS.MyWall(0).Top, 6)
        Assert.Equal(15.0, DS.MyWall(0).L, 6)
        Assert.Equal("Clay", MODsoils.Soils(1).Name)
        Assert.Equal(1, ModBorings.Borings(1).Layers(1))
        Assert.Equal(0.0, ModBorings.Borings(1).EL(1), 6)
    End Sub

End Class
