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

    ' From File > Import on a three-stage project: a file whose right wall stands left of its
    ' left wall is refused and leaves the project as it was; the engine project with two steps
    ' then replaces it with the file's two stages, in one view.
    <Fact>
    Public Sub FileImport_RefusedFileKeepsTheProject_GoodFileGivesItsStages()
        Dim W As DeepMainElegant = TestProject.MainWindow(2)
        TestUi.Press(W.BTN_Stage_Add)
        TestUi.Press(W.BTN_Stage_Add)
        Dim Good As String = String.Join(vbCrLf, {"Project", "MeasUnit 3 1 0 1", "bLW_Active 1", "LW_Horiz_Coordinate 0",
            "LW_Bottom_Elevation -15", "LW_Top_Elevation 0", "bRW_Active 0", "ProblemType 0", "End",
            "Layer", "Id ""Clay""", "End", "Soil", "Idx 1", "TopElevation 0", "Id ""L1""", "LayerId ""Clay""", "End",
            "Step", "IdxLC 0", "Note ""Initial""", "LeftZField 0", "LeftZEscav 0", "End",
            "Step", "IdxLC 1", "Note ""Dig""", "LeftZField 0", "LeftZEscav -5", "End"})
        Dim Refused As String = Good.Replace("bRW_Active 0", "bRW_Active 1" & vbCrLf & "RW_Horiz_Coordinate -5" & vbCrLf & "RW_Bottom_Elevation -15" & vbCrLf & "RW_Top_Elevation 0")
        Dim F As String = IO.Path.Combine(IO.Path.GetTempPath(), "ImportTests_engine.txt")
        Try
            IO.File.WriteAllText(F, Refused)
            TestUi.AnswerDialogs(F)
            TestUi.Press(W.ButtonImport)
            Assert.Equal(2, ModMain.DesignSections(0).Nstages)
            Assert.Equal(2, ModMain.DesignSections(0).Stages.GetUpperBound(0))

            IO.File.WriteAllText(F, Good)
            TestUi.AnswerDialogs(F)
            TestUi.Press(W.ButtonImport)
            Assert.Equal(1, ModMain.DesignSections(0).Nstages)
            Assert.Equal("Dig", ModMain.DesignSections(0).Stages(1).Name)
            Assert.Equal(-5.0, ModMain.DesignSections(0).Stages(1).SurfaceR(0).Y, 6)
            Assert.Equal(1, W.TabControlDesignSection.TabPages.Count)
        Finally
            Try : IO.File.Delete(F) : Catch : End Try
        End Try
    End Sub

    ' On a three-stage section: a DXF holding only its ENTITIES section (no HEADER) gives the
    ' ground surface, two layer lines, the water surface and two nails, and the section cut to one
    ' stage counts one stage.
    <Fact>
    Public Sub ImportDxf_EntitiesOnly_GivesSurfaceLayersWaterAndNails()
        Dim W As DeepMainElegant = TestProject.MainWindow(2)
        TestUi.Press(W.BTN_Stage_Add)
        TestUi.Press(W.BTN_Stage_Add)
        Dim E As New List(Of String) From {"0", "SECTION", "2", "ENTITIES"}
        For Each L As String() In {New String() {"SURFACE", "-20", "0", "20", "0"}, New String() {"LAYER_1", "-20", "-4", "20", "-4"},
                                   New String() {"LAYER_2", "-20", "-9", "20", "-9"}, New String() {"WATER", "-20", "-2", "20", "-2"}}
            E.AddRange({"0", "LWPOLYLINE", "8", L(0), "90", "2", "70", "0", "10", L(1), "20", L(2), "10", L(3), "20", L(4)})
        Next
        For Each Y As String In {"-3", "-6"}
            E.AddRange({"0", "LINE", "8", "NAILS", "10", "0", "20", Y, "11", "8", "21", CStr(CDbl(Y) - 2)})
        Next
        E.AddRange({"0", "ENDSEC", "0", "EOF"})
        Dim F As String = IO.Path.Combine(IO.Path.GetTempPath(), "ImportTests.dxf")
        Try
            IO.File.WriteAllLines(F, E)
            TestUi.AnswerDialogs(F)
            TestUi.PressWithDialog(Of FRM_ImportDXF)(W.BTN_ImportDXF, Sub(D) D.BTNOk.PerformClick())
            Dim DS As DesignSection = ModMain.DesignSections(0)
            Assert.Equal(0, DS.Nstages)
            Assert.Equal(0, DS.Stages.GetUpperBound(0))
            Assert.Equal(2, DS.LayerLines.GetUpperBound(0))
            Assert.Equal(0.0, DS.LayerLines(0).PT(0).Y, 6)
            Assert.Equal(-9.0, DS.LayerLines(2).PT(0).Y, 6)
            Assert.Equal(-2.0, DS.Water(0).CustomSurface(0).PT(0).Y, 6)
            Assert.Equal(1, DS.SoilNails.GetUpperBound(0))
        Finally
            Try : IO.File.Delete(F) : Catch : End Try
        End Try
    End Sub


    ' A support (Elpl) and a strip load whose Elevation and Distance lines carry three more
    ' tokens are read whole: the support stands at -3 and acts from the second step, and the
    ' strip's pressure is 10 there.
    <Fact>
    Public Sub ImportProject_SupportAndStripLines_AreReadWhole()
        Dim T As String = String.Join(vbCrLf, {"Project", "MeasUnit 3 1 0 1", "bLW_Active 1", "LW_Horiz_Coordinate 0",
            "LW_Bottom_Elevation -15", "LW_Top_Elevation 0", "bRW_Active 0", "ProblemType 0", "End",
            "Layer", "Id ""Clay""", "End", "Soil", "Idx 1", "TopElevation 0", "Id ""L1""", "LayerId ""Clay""", "End",
            "Step", "IdxLC 0", "Note ""Initial""", "LeftZField 0", "LeftZEscav 0", "End",
            "Step", "IdxLC 1", "Note ""Dig""", "LeftZField 0", "LeftZEscav -5", "End",
            "Elpl", "Id ""E1""", "Elevation -3 1 0 2", "LCActiveFromStep 1", "LCActiveToStep 1", "End",
            "Strip", "Distance 2 1 0 2", "Width 3", "Height 0", "Pressure 10", "LCActiveFromStep 1", "End"})
        TestProject.MainWindow(2)
        Dim DS As DesignSection = ModMain.DesignSections(0)
        Assert.True(MOD_ImportParatie.WINPARA_ImportProject(T, DS))
        Assert.Equal(-3.0, DS.Supports(0).Z, 6)
        Assert.False(DS.Supports(0).IsActive(0))
        Assert.True(DS.Supports(0).IsActive(1))
        Dim k As Integer = DS.Surcharges.GetUpperBound(0)
        Assert.True(DS.Surcharges(k).IsActive(1))
        Assert.Equal(10.0, DS.Surcharges(k).qZ(0, 1), 6)
    End Sub

    ' Two slab loads on the same slab, 5 in step 0 and 7 in steps 1 to 2: the slab carries
    ' both, each in its own steps.
    <Fact>
    Public Sub ImportProject_TwoSlabLoadsOnOneSlab_KeepBothStepRanges()
        Dim T As String = String.Join(vbCrLf, {"Project", "MeasUnit 3 1 0 1", "bLW_Active 1", "LW_Horiz_Coordinate 0",
            "LW_Bottom_Elevation -15", "LW_Top_Elevation 0", "bRW_Active 0", "ProblemType 0", "End",
            "Layer", "Id ""Clay""", "End", "Soil", "Idx 1", "TopElevation 0", "Id ""L1""", "LayerId ""Clay""", "End",
            "Step", "IdxLC 0", "Note ""Initial""", "LeftZField 0", "LeftZEscav 0", "End",
            "Step", "IdxLC 1", "Note ""Dig""", "LeftZField 0", "LeftZEscav -5", "End",
            "Step", "IdxLC 2", "Note ""Dig more""", "LeftZField 0", "LeftZEscav -8", "End",
            "Slab", "Id ""S1""", "Elevation -1 1 0 2", "LCActiveFromStep 0", "LCActiveToStep 2", "End",
            "SlabLoad", "SlabID ""S1""", "Value 5", "LCActiveFromStep 0", "LCActiveToStep 0", "End",
            "SlabLoad", "SlabID ""S1""", "Value 7", "LCActiveFromStep 1", "LCActiveToStep 2", "End"})
        TestProject.MainWindow(2)
        Dim DS As DesignSection = ModMain.DesignSections(0)
        Assert.True(MOD_ImportParatie.WINPARA_ImportProject(T, DS))
        Assert.Equal(3, DS.Supports(0).Type)
        Assert.Equal(5.0, DS.Supports(0).wL(0), 6)
        Assert.Equal(7.0, DS.Supports(0).wL(1), 6)
        Assert.Equal(7.0, DS.Supports(0).wL(2), 6)
    End Sub

    ' A wall section in millimetres with an unreadable Inertia line: the other values are still
    ' read and converted, thickness 600 mm giving 0.6 m and pile step 1200 mm giving 1.2 m.
    <Fact>
    Public Sub WallSection_UnreadableLine_OtherValuesStillConverted()
        TestProject.MainWindow(2)
        Dim AO As Object = New String() {"Id ""D1""", "Thickness 600", "LengthUnit 1", "Inertia n/a", "PileStep 1200"}
        Dim WW As MOD_ImportParatie.WINPARA_WallProp = Nothing
        MOD_ImportParatie.WINPARA_RET_WALLSECTION(AO, "D1", WW, 2)
        Assert.Equal(0.6, WW.Thickness, 6)
        Assert.Equal(1.2, WW.PileStep, 6)
    End Sub

    ' An engine project in kips and inches (MeasUnit 5 1 3 1) goes into english units, where
    ' lengths are in feet: the wall from -180 to 0 in is 15 ft long, and a layer in inches
    ' (LengthUnit 3) with permeability 0.12 in/s gets 0.01 ft/s, horizontal and vertical.
    <Fact>
    Public Sub ImportProject_InchFileIntoEnglish_GivesFeet()
        Dim T As String = String.Join(vbCrLf, {"Project", "MeasUnit 5 1 3 1", "bLW_Active 1", "LW_Horiz_Coordinate 0",
            "LW_Bottom_Elevation -180", "LW_Top_Elevation 0", "bRW_Active 0", "ProblemType 0", "End",
            "Layer", "Id ""Clay""", "LengthUnit 3", "Permeability 0.12", "End",
            "Soil", "Idx 1", "TopElevation 0", "Id ""L1""", "LayerId ""Clay""", "End",
            "Step", "IdxLC 0", "Note ""Initial""", "LeftZField 0", "LeftZEscav 0", "End",
            "Step", "IdxLC 1", "Note ""Dig""", "LeftZField 0", "LeftZEscav -60", "End"})
        TestProject.MainWindow(1)
        Dim DS As DesignSection = ModMain.DesignSections(0)
        Assert.True(MOD_ImportParatie.WINPARA_ImportProject(T, DS))
        Assert.Equal(1, DS.ProjectInfo.UnitSystem)
        Assert.Equal(15.0, DS.MyWall(0).L, 6)
        Assert.Equal(0.01, MODsoils.Soils(1).Kx, 9)
        Assert.Equal(0.01, MODsoils.Soils(1).Kz, 9)
    End Sub

    ' A DXF ground line sloping from 0 at X = -20 to -4 at X = 20, one wall placed at X = 0: the
    ' wall top is the ground level at the wall, -2, like the end of the left surface.
    <Fact>
    Public Sub ImportDxf_OneWallOnSlope_WallTopAtGroundLevel()
        Dim W As DeepMainElegant = TestProject.MainWindow(2)
        Dim E As New List(Of String) From {"0", "SECTION", "2", "ENTITIES"}
        For Each L As String() In {New String() {"SURFACE", "-20", "0", "20", "-4"}, New String() {"LAYER_1", "-20", "-8", "20", "-8"}}
            E.AddRange({"0", "LWPOLYLINE", "8", L(0), "90", "2", "70", "0", "10", L(1), "20", L(2), "10", L(3), "20", L(4)})
        Next
        E.AddRange({"0", "ENDSEC", "0", "EOF"})
        Dim F As String = IO.Path.Combine(IO.Path.GetTempPath(), "ImportTestsSlope.dxf")
        Try
            IO.File.WriteAllLines(F, E)
            TestUi.AnswerDialogs(F)
            TestUi.PressWithDialog(Of FRM_ImportDXF)(W.BTN_ImportDXF,
                Sub(D)
                    D.RB_OneWall.Checked = True
                    D.TXT_Xwall1.Text = "0"
                    D.BTNOk.PerformClick()
                End Sub)
            Dim DS As DesignSection = ModMain.DesignSections(0)
            Assert.Equal(0.0, DS.MyWall(0).X, 6)
            Assert.Equal(-2.0, DS.Stages(0).SurfaceL(DS.Stages(0).SurfaceL.GetUpperBound(0)).Y, 6)
            Assert.Equal(-2.0, DS.MyWall(0).Top, 6)
        Finally
            Try : IO.File.Delete(F) : Catch : End Try
        End Try
    End Sub

    ' A DXF whose ENTITIES section ends inside its last polyline (no ENDSEC and no EOF after it):
    ' the import ends and keeps both polylines, the last one with both of its vertices.
    <Fact>
    Public Sub ImportDxf_FileEndsInsideAPolyline_ImportEnds()
        Dim E As New List(Of String) From {"0", "SECTION", "2", "ENTITIES"}
        For Each L As String() In {New String() {"SURFACE", "-20", "0", "20", "-4"}, New String() {"LAYER_1", "-20", "-8", "20", "-8"}}
            E.AddRange({"0", "LWPOLYLINE", "8", L(0), "90", "2", "70", "0", "10", L(1), "20", L(2), "10", L(3), "20", L(4)})
        Next
        Dim F As String = IO.Path.Combine(IO.Path.GetTempPath(), "ImportTestsCut.dxf")
        Try
            IO.File.WriteAllLines(F, E)
            Dim D As New sgXCVlib.dxfImport
            Dim Job As Threading.Tasks.Task(Of String) = Threading.Tasks.Task.Run(Function() D.importDxfFile(F))
            Assert.True(Job.Wait(20000))
            Assert.Equal("OK", Job.Result)
            Assert.Equal(2, D.maxPolyLine)
            Assert.Equal("LAYER_1", D.polylineArray(2).layer)
            Assert.Equal(-8.0, D.polylineArray(2).vertex(1).y, 6)
        Finally
            Try : IO.File.Delete(F) : Catch : End Try
        End Try
    End Sub

    ' A DXF file that is not there cannot be read: the import says "Not OK".
    <Fact>
    Public Sub ImportDxf_MissingFile_NotOK()
        Dim D As New sgXCVlib.dxfImport
        Assert.Equal("Not OK", D.importDxfFile(IO.Path.Combine(IO.Path.GetTempPath(), "ImportTestsNoSuchFile.dxf")))
    End Sub

    ' A DXF of 120 lines and 120 polylines keeps them all, the last ones included.
    <Fact>
    Public Sub ImportDxf_120LinesAndPolylines_AllKept()
        Dim E As New List(Of String) From {"0", "SECTION", "2", "ENTITIES"}
        For k As Integer = 1 To 120
            E.AddRange({"0", "LINE", "8", "L" & k, "10", "0", "20", CStr(-k), "11", "10", "21", CStr(-k)})
            E.AddRange({"0", "LWPOLYLINE", "8", "P" & k, "90", "2", "70", "0", "10", "0", "20", CStr(-k), "10", "10", "20", CStr(-k)})
        Next
        E.AddRange({"0", "ENDSEC", "0", "EOF"})
        Dim F As String = IO.Path.Combine(IO.Path.GetTempPath(), "ImportTestsMany.dxf")
        Try
            IO.File.WriteAllLines(F, E)
            Dim D As New sgXCVlib.dxfImport
            Assert.Equal("OK", D.importDxfFile(F))
            Assert.Equal(120, D.maxLine)
            Assert.Equal(120, D.maxPolyLine)
            Assert.Equal("L120", D.lineArray(120).layer)
            Assert.Equal(-120.0, D.polylineArray(120).vertex(1).y, 6)
        Finally
            Try : IO.File.Delete(F) : Catch : End Try
        End Try
    End Sub

    ' A DXF file that cannot be read (held open alone by another program) leaves the section
    ' as it was: its line load stays.
    <Fact>
    Public Sub ImportDxf_UnreadableFile_SectionKept()
        Dim W As DeepMainElegant = TestProject.MainWindow(2)
        Dim Wall As ModMain.Wall = ModMain.DesignSections(0).MyWall(0)
        ModMain.AddNewSurfaceLineLoad(ModMain.DesignSections(0).LineLoads, True, Wall.X - 10, Wall.Top, 2, 0, 0)
        Dim F As String = IO.Path.Combine(IO.Path.GetTempPath(), "ImportTestsLocked.dxf")
        Try
            IO.File.WriteAllLines(F, {"0", "SECTION", "2", "ENTITIES", "0", "LWPOLYLINE", "8", "SURFACE", "10", "-20", "20", "0", "10", "20", "20", "-4", "0", "ENDSEC", "0", "EOF"})
            Using Held As New IO.FileStream(F, IO.FileMode.Open, IO.FileAccess.ReadWrite, IO.FileShare.None)
                TestUi.AnswerDialogs(F)
                TestUi.PressWithDialog(Of FRM_ImportDXF)(W.BTN_ImportDXF, Sub(D) D.BTNCancel.PerformClick())
            End Using
            Assert.NotNull(ModMain.DesignSections(0).LineLoads)
            Assert.Single(ModMain.DesignSections(0).LineLoads)
        Finally
            Try : IO.File.Delete(F) : Catch : End Try
        End Try
    End Sub

    ' A project object with a wall bottom that is not a number, or a unit line without its length
    ' code, is refused.
    <Fact>
    Public Sub ProjectObject_UnreadableValue_Refused()
        TestProject.MainWindow(2)
        For Each Bad As String() In {New String() {"MeasUnit 3 1 0 1", "LW_Bottom_Elevation -15 m"}, New String() {"MeasUnit 3 1"}}
            Dim AO As Object = Bad
            Dim DS As DesignSection = ModMain.DesignSections(0)
            Dim Winp() As String = Nothing
            Dim PT, UF, UL As Integer, CF, CL, CDX, LT, LB, RT, RB As Double
            Assert.False(MOD_ImportParatie.WINPARA_Get_DS_ProjParam(AO, DS, Winp, PT, UF, UL, CF, CL, CDX, LT, LB, RT, RB))
        Next
    End Sub

    ' A layer in millimetres with an unreadable Nspt line: the lines after it are still read and
    ' converted, permeability 100 mm/s giving 0.1 m/s.
    <Fact>
    Public Sub LayerToSoil_UnreadableLine_LaterValuesStillReadAndConverted()
        TestProject.MainWindow(2)
        Dim AO As Object = New String() {"Id ""C1""", "LengthUnit 1", "Nspt n/a", "Permeability 100"}
        Dim S As MODsoils.Soil = MODsoils.Soils(1)
        Dim K0 As Double, OCR As Double = 1, gW As Double
        MOD_ImportParatie.WINPARA_Layer_ToSoil(AO, S, "C1", 2, K0, OCR, gW)
        Assert.Equal(0.1, S.Kx, 9)
    End Sub
End Class
