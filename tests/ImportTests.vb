Public Class ImportTests

    Public Sub New()
        TestUi.Start()
    End Sub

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
        ' A new metric project through the program's File > New, which the import then fills.
        TestProject.MainWindow(2)
        Dim DS As DesignSection = ModMain.DesignSections(0)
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
