Public Class ReportsTests

    Public Sub New()
        TestUi.Start()
    End Sub

    ' Two reports go into the project text the way GetMyInputToText_V7_1 writes them (upper bound
    ' line, then PrintReport_ToString per report) and come back through String_ToPrintReport in
    ' the loop of the project reader; every field must read back equal and the reader must stop
    ' exactly at the end of what was written (the slope-detail block follows there).
    <Fact>
    Public Sub PrintReports_RoundTripThroughProjectText()
        Dim DIVchar As String = "~"
        Dim Reps() As MOD_Reports.PrintReport
        MOD_Reports.SetDefaultPrintReports(Reps)
        ReDim Preserve Reps(1)
        Reps(1).Detail = New Integer() {4, 5, 6}
        Reps(1).nSTEP = 5
        ReDim Reps(1).graph(1)
        Reps(1).graph(0).IncludedGR = New Integer() {0, 3}
        ' graph(1) left without codes

        Dim AA As String = ""
        AA = AA & Reps.GetUpperBound(0) & vbCrLf
        For k As Integer = 0 To Reps.GetUpperBound(0)
            MOD_Reports.PrintReport_ToString(Reps(k), AA, DIVchar)
        Next
        Dim tail As String = "SLOPE" & vbCrLf
        AA = AA & tail

        Dim n As Integer = 0
        Dim s As String = ModMain.GetTextToChar(AA, n, AA.Length - 1, vbCrLf, True)
        Dim i2 As Integer = CInt(s)
        n = n + s.Length + 2
        Dim R(i2) As MOD_Reports.PrintReport
        For i1 As Integer = 0 To i2
            n = MOD_Reports.String_ToPrintReport(R(i1), n, AA, DIVchar)
        Next

        Assert.Equal(1, i2)
        Assert.Equal(AA.Length - tail.Length, n)
        For k As Integer = 0 To 1
            Assert.Equal(Reps(k).Detail, R(k).Detail)
            Assert.Equal(Reps(k).nSTEP, R(k).nSTEP)
            Assert.Equal(Reps(k).graph.Length, R(k).graph.Length)
            For g As Integer = 0 To Reps(k).graph.GetUpperBound(0)
                Assert.Equal(Reps(k).graph(g).IncludedGR, R(k).graph(g).IncludedGR)
            Next
        Next
    End Sub

    ' The steel check of a wall: PassWallResultsToActFile names the element of each stage in its
    ' ELEM records; the checker reports a summary line per element (.SIN), which the existing
    ' AnalyzeSteelWorldResultString parses (stage after "_", ratios at columns 71 and 88).
    ' ReadResult_OneWall must put the larger ratio of each stage's line on every node of that
    ' stage, and only for the lines of this wall.
    <Fact>
    Public Sub WallActionFileElements_ReadBackFromCheckerSummary()
        Dim W As New ModMain.Wall
        Dim Nd As Integer = 2, nST As Integer = 1
        W.WallType = 0 : W.S = 1.0 : W.Nd = Nd
        ReDim W.EL(Nd), W.P(Nd, nST), W.M(Nd, nST), W.VI(Nd, nST), W.VJ(Nd, nST), W.StressCheck(Nd, nST)
        For i As Integer = 0 To Nd
            W.EL(i) = 100 - 2 * i
            For k As Integer = 0 To nST
                W.P(i, k) = 1 + i : W.M(i, k) = 10 * (i + 1) * (k + 1) : W.VI(i, k) = 5 : W.VJ(i, k) = -5
            Next
        Next

        Dim SW As New MOD_SteelWorld.SteelWorld
        Dim act As String = SW.PassWallResultsToActFile(W, "WL0")
        Dim names As New List(Of String)
        For Each line As String In act.Split(New String() {vbCrLf, vbLf}, StringSplitOptions.None)
            If line.StartsWith("ELEM") Then names.Add(line.Substring(10, 19).Trim())
        Next
        Assert.Equal(New String() {"WL0_0", "WL0_1"}, names.ToArray())

        ' checker summary lines for these elements, plus one of another wall
        Dim ratios(,) As Double = {{0.512, 0.734}, {0.9, 0.25}}
        Dim sin As New List(Of String)
        For k As Integer = 0 To 1
            sin.Add(SinLine(names(k), ratios(k, 0), ratios(k, 1)))
        Next
        sin.Add(SinLine("WL1_0", 5.0, 5.0))
        Dim TS() As String = sin.ToArray()

        SW.ReadResult_OneWall("WL0", W, TS)
        For k As Integer = 0 To nST
            For i As Integer = 0 To Nd
                Assert.Equal(Math.Max(ratios(k, 0), ratios(k, 1)), W.StressCheck(i, k), 3)
            Next
        Next
    End Sub

    Private Shared Function SinLine(ByVal elem As String, ByVal r1 As Double, ByVal r2 As Double) As String
        Dim s As String = (elem & " ").PadRight(70)
        s = s & r1.ToString("0.000", Globalization.CultureInfo.CurrentCulture).PadRight(17)
        s = s & r2.ToString("0.000", Globalization.CultureInfo.CurrentCulture).PadRight(10)
        Return s
    End Function

    ' The report job: the program's own quick summary of all design sections, laid out and exported
    ' to RTF the way the Word export does it, gives an RTF file that names the section.
    <Fact>
    Public Sub QuickSummaryReport_ExportsToRtf()
        TestProject.MainWindow(1)
        ModMain.DesignSections(0).Name = "North pit"
        Dim Rep As DevExpress.XtraReports.UI.XtraReport = Reports.createReportQuickSummaryAllDS()
        Assert.NotNull(Rep)
        Dim FileName As String = IO.Path.Combine(IO.Path.GetTempPath(), "ReportsTests_summary.rtf")
        Rep.CreateDocument()
        Assert.True(Rep.Pages.Count > 0)
        Rep.ExportToRtf(FileName)
        Dim Text As String = IO.File.ReadAllText(FileName)
        Assert.StartsWith("{\rtf1", Text)
        Assert.Contains("North pit", Text)
    End Sub

    ' File > New, a second design section added (Add), both analysed; the report
    ' dialog's Export to Word (file chosen in its save dialog) writes one document: the cover with
    ' the project's name, each section's heading and chapters with its maximum moment, page
    ' breaks between (a section the program makes is in the report). A folder that does not
    ' exist gives the program's error message and no file.
    <Fact>
    Public Sub ReportDialog_ExportToWord_TwoSections()
        Dim Window As DeepMainElegant = TestProject.MainWindow(1)
        Reports.ReportContent.fileDir = ModMain.ParentDirectory & "Report\"
        Reports.ReportContent.imageDir = Reports.ReportContent.fileDir & "Images\"
        MOD_Localization.Lang.initialize()
        Dim DS As DesignSection = ModMain.DesignSections(0)
        DS.DoNotPerformStructuralDesign = True
        DS.Supports = Nothing
        DS.Stages(0).UseConventional = True
        DS.Stages(0).UseSprings = False
        DS.Water(0).Z(0) = DS.MyWall(0).Top - 1000
        DS.Water(0).Zexc(0) = DS.MyWall(0).Top - 1000
        DS.ProjectInfo.Name = "Harbour Road"
        ModMain.DesignSections(0) = DS
        TestUi.Press(Window.btnDesignSectionAdd)
        Dim Names() As String = {"North pit", "South pit"}
        Dim Cuts() As Double = {10, 15}
        For k As Integer = 0 To 1
            ModMain.DesignSections(k).Name = Names(k)
            For i As Integer = 0 To ModMain.DesignSections(k).Stages(0).SurfaceR.GetUpperBound(0)
                ModMain.DesignSections(k).Stages(0).SurfaceR(i).Y = ModMain.DesignSections(k).MyWall(0).Top - Cuts(k)
            Next
            ModMain.CalculateALL(ModMain.DesignSections(k), New TextBox, New TextBox, k, New ProgressBar, 0)
            Assert.True(ModMain.DesignSections(k).IsCalculated)
        Next

        Dim FileName As String = IO.Path.Combine(IO.Path.GetTempPath(), "ReportsTests_export.doc")
        IO.File.Delete(FileName)
        ExportFromReportDialog(Window, FileName)
        Dim Text As String = IO.File.ReadAllText(FileName)
        Assert.StartsWith("{\rtf1", Text)
        Assert.Contains("Harbour Road", Text)
        Assert.True(Text.IndexOf("North pit") < Text.IndexOf("South pit") And Text.IndexOf("North pit") > 0)
        ' Each section's heading (the report texts' heading block), then its own chapters and stage tables.
        Dim At As Integer = 0
        For k As Integer = 0 To 1
            At = Text.IndexOf("Design section " & k & ": " & Names(k), At + 1)
            Assert.True(At > 0 And Text.IndexOf(Reports.lstr(378), At + 1) > At)
            Assert.True(Text.IndexOf(ModMain.DesignSections(k).MyWall(0).Name & " Stage: 0", At + 1) > At)
        Next
        Assert.True(System.Text.RegularExpressions.Regex.Matches(Text, "\\page\b").Count >= 2)
        For k As Integer = 0 To 1
            Dim M As Double = 0
            For i As Integer = 0 To ModMain.DesignSections(k).MyWall(0).M.GetUpperBound(0)
                M = Math.Max(M, Math.Abs(ModMain.DesignSections(k).MyWall(0).M(i, 0)))
            Next
            Assert.Contains(Math.Round(M, 2).ToString(), Text)
        Next

        TestUi.Messages.Clear()
        Dim Missing As String = IO.Path.Combine(IO.Path.GetTempPath(), "no_such_folder_27", "report.doc")
        ExportFromReportDialog(Window, Missing)
        Assert.False(IO.File.Exists(Missing))
        Assert.Contains(TestUi.Messages, Function(m) m.Contains("DirectoryNotFoundException") Or m.Contains("Could not find"))
    End Sub

    ' The ribbon's all-sections report (BTN_REP_Print_AllDS) opens its preview; after the
    ' analysis its pages hold the section's own chapters: the heading with the project's name
    ' and the stage row with the maximum moment (also the stage-0 row of the moment-per-stage
    ' table). A section not analysed opens no preview.
    <Fact>
    Public Sub AllSectionsReport_PreviewHoldsStageResults()
        Dim Window As DeepMainElegant = TestProject.MainWindow(1)
        Reports.ReportContent.fileDir = ModMain.ParentDirectory & "Report\"
        Reports.ReportContent.imageDir = Reports.ReportContent.fileDir & "Images\"
        MOD_Localization.Lang.initialize()
        Assert.Null(PreviewText(Window.BTN_REP_Print_AllDS))
        Dim DS As DesignSection = ModMain.DesignSections(0)
        DS.DoNotPerformStructuralDesign = True
        DS.Stages(0).UseConventional = True
        DS.Stages(0).UseSprings = False
        DS.Water(0).Z(0) = DS.MyWall(0).Top - 1000
        DS.Water(0).Zexc(0) = DS.MyWall(0).Top - 1000
        DS.ProjectInfo.Name = "Harbour Road"
        For i As Integer = 0 To DS.Stages(0).SurfaceR.GetUpperBound(0)
            DS.Stages(0).SurfaceR(i).Y = DS.MyWall(0).Top - 10
        Next
        ModMain.DesignSections(0) = DS
        ModMain.CalculateALL(ModMain.DesignSections(0), New TextBox, New TextBox, 0, New ProgressBar, 0)
        Dim M As Double = 0
        For i As Integer = 0 To ModMain.DesignSections(0).MyWall(0).M.GetUpperBound(0)
            M = Math.Max(M, Math.Abs(ModMain.DesignSections(0).MyWall(0).M(i, 0)))
        Next

        Dim Text As String = PreviewText(Window.BTN_REP_Print_AllDS)
        Assert.Contains("Project: Harbour Road", Text)
        Assert.Matches("Stage 0 \| Calculated \|[^\n]*\| " & Math.Round(M, 2).ToString() & " \|", Text)
        Assert.Matches("M stg0 \([^)]*\) \| -?" & Math.Round(M, 2).ToString() & " \|", Text)
        ' Each per-stage table of all sections: its title, the table, its header row (the stage
        ' column's label, "DS: 0" over design section 0's column), then its stage-0 row.
        Assert.DoesNotContain("", {Reports.lstr(472), Reports.lstr(503), Reports.lstr(474), Reports.lstr(475)})
        Assert.Contains(vbLf & Reports.lstr(472) & vbLf & vbLf & Reports.lstr(475) & " | DS: 0 | " & vbLf & "M stg0 (", Text)
        Assert.Contains(vbLf & Reports.lstr(503) & vbLf & vbLf & Reports.lstr(475) & " | DS: 0 | " & vbLf & "V stg0 (", Text)
        Assert.Contains(vbLf & Reports.lstr(474) & vbLf & vbLf & Reports.lstr(475) & " | DS: 0 | " & vbLf & "Rmax Stage 0 (", Text)
        ' The section's chapters once each (its detail band laid out once): stage and slope
        ' assumptions, and the two titles of the basics-and-units chapter.
        For Each Title As String In {Reports.lstr(378), Reports.lstr(19), Reports.ReportContent.getBlock("BasicUnits", "title_1"), Reports.ReportContent.getBlock("BasicUnits", "title_2")}
            Assert.Equal(1, System.Text.RegularExpressions.Regex.Matches(Text, "^" & System.Text.RegularExpressions.Regex.Escape(Title) & "$", System.Text.RegularExpressions.RegexOptions.Multiline).Count)
        Next
    End Sub

    ' Presses the button and returns the text of the preview's pages (a table row's cells
    ' joined by " | "), closing the preview; Nothing when no preview opened.
    Private Shared Function PreviewText(ByVal Button As Object) As String
        Dim Result As String = Nothing
        Dim Tm As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler Tm.Tick,
            Sub()
                Dim F As Form = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(x) x.GetType().Name = "PreviewForm")
                If F Is Nothing OrElse Not F.Visible Then Exit Sub
                Tm.Stop()
                Dim Pages As IEnumerable(Of DevExpress.XtraPrinting.Page) = CType(F.GetType().GetField("pages", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).GetValue(F), IEnumerable(Of DevExpress.XtraPrinting.Page))
                Dim Sb As New Text.StringBuilder
                For Each P As DevExpress.XtraPrinting.Page In Pages
                    For Each Br As DevExpress.XtraPrinting.Brick In P.PageBricks.Concat(P.Bricks)
                        Sb.Append(Br.Text & String.Join("", Br.Cells.Select(Function(c) c.Text & " | ")) & vbLf)
                    Next
                Next
                Result = Sb.ToString()
                F.Close()
            End Sub
        Tm.Start()
        TestUi.Press(Button)
        Tm.Dispose()
        Return Result
    End Function

    ' Opens the report options from the ribbon, presses Export to Word and answers the save
    ' dialog with FileName.
    Private Shared Sub ExportFromReportDialog(ByVal Window As DeepMainElegant, ByVal FileName As String)
        Dim Ticks As Integer = 0
        Dim Pressed As Boolean = False
        Dim Tm As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler Tm.Tick,
            Sub()
                Ticks += 1
                If Ticks > 600 Then Tm.Stop()
                Dim F As FRM_Reports = Application.OpenForms.OfType(Of FRM_Reports)().FirstOrDefault()
                If F Is Nothing OrElse Not F.Visible Then Exit Sub
                Dim D As SaveFileDialog = F.SFD_Report
                Dim Fl As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic
                Dim Box As ComboBox = CType(GetType(FileDialog).GetField("fileNameComboBox", Fl).GetValue(D), ComboBox)
                If Not Pressed Then
                    Pressed = True
                    F.BeginInvoke(New MethodInvoker(Sub() TestUi.Press(F.BTN_ExportWord)))
                ElseIf Box IsNot Nothing AndAlso Box.Visible Then
                    Box.Text = FileName
                    CType(GetType(FileDialog).GetField("openSaveButton", Fl).GetValue(D), Button).PerformClick()
                ElseIf Not Box.Visible Then
                    Tm.Stop()
                    TestUi.Press(F.BTNCancel)
                End If
            End Sub
        Tm.Start()
        TestUi.Press(Window.BTN_REP_Options)
        Tm.Dispose()
    End Sub

    ' A moment load whose moment differs by stage: the moment-loads chapter lists each stage's
    ' own M in its stage row, not stage 0's value on every row.
    <Fact>
    Public Sub MomentLoadsReport_ShowsEachStagesMoment()
        TestProject.MainWindow(1)
        Dim DS As DesignSection = ModMain.DesignSections(0)
        Dim ML As New MOD_PARATIE.MomentLoad("ML", 0, 2, 0, DS.MyWall(0).Top - 2, DS.MyWall(0))
        ML.M(0) = 4711 : ML.M(1) = 5813 : ML.M(2) = 6917
        ModMain.DesignSections(0).MomentLoads = New MOD_PARATIE.MomentLoad() {ML}
        Dim Rep As DevExpress.XtraReports.UI.XtraReport = Reports.SubReport.MomentLoadsRep(0)
        Assert.NotNull(Rep)
        Dim FileName As String = IO.Path.Combine(IO.Path.GetTempPath(), "ReportsTests_momentloads.rtf")
        Rep.CreateDocument()
        Rep.ExportToRtf(FileName)
        Dim Text As String = IO.File.ReadAllText(FileName)
        Assert.Contains("4711", Text)
        Assert.Contains("5813", Text)
        Assert.Contains("6917", Text)
    End Sub

    ' Two walls (the ribbon's Add 2nd Wall), springs mode: the general summary table's
    ' "Pas. mob." row gives each wall the lowest mobilized toe factor of its own stages, the
    ' left wall from Stages and the right wall from StagesR.
    <Fact>
    Public Sub GeneralSummary_TwoWallsSprings_PassiveMobPerWall()
        Dim Window As DeepMainElegant = TestProject.MainWindow(1)
        TestUi.Press(Window.BTN_Stage_Add)
        Window.MNU_UseRightWall.Pressed = False
        TestUi.Press(Window.MNU_UseRightWall)
        ' (the toggle released again, so the next test's new project starts from it unpressed)
        Window.MNU_UseRightWall.Pressed = False
        Dim DS As DesignSection = ModMain.DesignSections(0)
        Assert.True(DS.UseRightWall And DS.MyWall.GetUpperBound(0) = 1)
        Dim MobL() As Double = {2.5, 1.5}
        Dim MobR() As Double = {0.8, 3.0}
        For k As Integer = 0 To 1
            DS.Stages(k).UseConventional = False
            DS.Stages(k).UseSprings = True
            DS.Stages(k).ToeFS_Mob = MobL(k)
            DS.StagesR(k).ToeFS_Mob = MobR(k)
        Next
        DS.ReqWall_IsDetermined = New Boolean() {False, False}
        Dim T(,) As String = Nothing
        Reports.Print_GenSummaryTableGR_new(T, DS.Stages, DS.MyWall, DS.ReqWall, 0, 0, DS)
        Assert.Equal("Pas. mob.", T(6, 1))
        Assert.Equal(Math.Round(1.5, 3).ToString(), T(6, 2))
        Assert.Equal(Math.Round(0.8, 3).ToString(), T(6, 3))
    End Sub

    ' In the summary of all design sections a right wall's toe factors
    ' are taken by the right wall's own stage flags: rotation checked only on the right wall
    ' shows its smallest factor, not "-".
    <Fact>
    Public Sub QuickSummaryReport_RightWallRotationFactor()
        Dim Window As DeepMainElegant = TestProject.MainWindow(1)
        Window.MNU_UseRightWall.Pressed = False
        TestUi.Press(Window.MNU_UseRightWall)
        Assert.True(ModMain.DesignSections(0).UseRightWall)
        For k As Integer = 0 To ModMain.DesignSections(0).Stages.GetUpperBound(0)
            ModMain.DesignSections(0).Stages(k).Use_FS_ROT = False
            ModMain.DesignSections(0).StagesR(k).Use_FS_ROT = True
            ModMain.DesignSections(0).StagesR(k).ToeFSrot = 1.234
        Next
        Dim Rep As DevExpress.XtraReports.UI.XtraReport = Reports.createReportQuickSummaryAllDS()
        Assert.NotNull(Rep)
        Dim FileName As String = IO.Path.Combine(IO.Path.GetTempPath(), "ReportsTests_rightwall.rtf")
        Rep.ExportToRtf(FileName)
        Assert.Contains(Math.Round(1.234, 3).ToString(), IO.File.ReadAllText(FileName))
    End Sub

    ' The extended summary of one wall, springs mode with a cut on each wall's own stage: the
    ' Zcut row of the left wall shows the cut of Stages and that of the right wall the cut of
    ' StagesR (each below the wall top, above the toe), not "N/A".
    <Fact>
    Public Sub ExtendedSummaryOneWall_ZcutRowPerWall()
        TestProject.MainWindow(1)
        Dim DS As DesignSection = ModMain.DesignSections(0)
        DS.DoNotPerformStructuralDesign = True
        DS.Supports = Nothing
        DS.Stages(0).UseConventional = True
        DS.Stages(0).UseSprings = False
        For i As Integer = 0 To DS.Stages(0).SurfaceR.GetUpperBound(0)
            DS.Stages(0).SurfaceR(i).Y = DS.MyWall(0).Top - 15
        Next
        DS.Water(0).Z(0) = DS.MyWall(0).Top - 1000
        DS.Water(0).Zexc(0) = DS.MyWall(0).Top - 1000
        ModMain.DesignSections(0) = DS
        ModMain.CalculateALL(ModMain.DesignSections(0), New TextBox, New TextBox, 0, New ProgressBar, 0)
        DS = ModMain.DesignSections(0)
        ' the right wall a copy of the analysed left wall, with stages of its own
        ReDim Preserve DS.MyWall(1)
        DS.MyWall(1) = DS.MyWall(0)
        DS.UseRightWall = True
        DS.StagesR = CType(DS.Stages.Clone(), Stage())
        DS.Stages(0).UseSprings = True
        DS.Stages(0).SpringIsCalculated = True
        DS.StagesR(0).SpringIsCalculated = True
        DS.Stages(0).Use_Zcut = True
        DS.Stages(0).Zcut = DS.MyWall(0).Top - 20
        DS.StagesR(0).Use_Zcut = True
        DS.StagesR(0).Zcut = DS.MyWall(1).Top - 25
        Dim Zcut() As Double = {DS.MyWall(0).Top - 20, DS.MyWall(1).Top - 25}
        For iW As Integer = 0 To 1
            Dim S(,) As String = Nothing
            MOD_DesignSections.CreateSummaryTableAllDesignSectionsExtendedViewOneDS(DS, S, False, iW)
            Assert.Equal(Math.Round(Zcut(iW), 3).ToString(), S(22, 0))
        Next
    End Sub

    ' The stage charts chapter prints the pages of the template it is given, not those of the
    ' default template (which prints three pages): one chart for the one page the template
    ' prints, none when it prints no page.
    <Fact>
    Public Sub StageGraphs_PrintsThePassedTemplatesPages()
        TestProject.MainWindow(1)
        Reports.ReportContent.fileDir = ModMain.ParentDirectory & "Report\"
        Reports.ReportContent.imageDir = Reports.ReportContent.fileDir & "Images\"
        MOD_Localization.Lang.initialize()
        FRM_Reports.defaultTemplate = New ReportTemplate
        Dim DS As DesignSection = ModMain.DesignSections(0)
        DS.DoNotPerformStructuralDesign = True
        DS.Stages(0).UseConventional = True
        DS.Stages(0).UseSprings = False
        DS.Water(0).Z(0) = DS.MyWall(0).Top - 1000
        DS.Water(0).Zexc(0) = DS.MyWall(0).Top - 1000
        For i As Integer = 0 To DS.Stages(0).SurfaceR.GetUpperBound(0)
            DS.Stages(0).SurfaceR(i).Y = DS.MyWall(0).Top - 10
        Next
        ModMain.DesignSections(0) = DS
        ModMain.CalculateALL(ModMain.DesignSections(0), New TextBox, New TextBox, 0, New ProgressBar, 0)
        Assert.Equal(1, ModMain.DesignSections(0).Stages.Length)
        Dim T As New ReportTemplate
        For i As Integer = 0 To T.stageGraphs.GetUpperBound(0)
            T.stageGraphs(i).print = False
        Next
        Dim Charts As Func(Of Integer) = Function() Reports.SubReport.stageGraphs(T, 0).Bands.Cast(Of DevExpress.XtraReports.UI.Band)().Sum(Function(b) b.Controls.OfType(Of DevExpress.XtraReports.UI.XRPictureBox)().Count())
        Assert.Equal(0, Charts())
        T.stageGraphs(3).print = True
        T.stageGraphs(3).setGraph(6, True)
        Assert.Equal(1, Charts())
    End Sub

    ' A vehicle's second dimension line gives its rear overhang, cab length and tractor length.
    <Fact>
    Public Sub VehiclesReport_SecondLineGivesOverhangCabAndTractorLengths()
        TestProject.MainWindow(1)
        Reports.ReportContent.fileDir = ModMain.ParentDirectory & "Report\"
        MOD_Localization.Lang.initialize()
        Dim V As New MOD_Surcharges.Vehicle(0, 0, 0, 0, {0.0}, "T1")
        V.Lstart = 7 : V.Lfront = 11 : V.Ltract = 13
        MOD_Surcharges.Vehicles = {V}
        Dim Rep As DevExpress.XtraReports.UI.XtraReport = Reports.SubReport.vehicles()
        Dim FileName As String = IO.Path.Combine(IO.Path.GetTempPath(), "ReportsTests_vehicles.rtf")
        Rep.CreateDocument()
        Rep.ExportToRtf(FileName)
        Dim Text As String = IO.File.ReadAllText(FileName)
        Assert.Contains("Rear overhang: 7 ", Text)
        Assert.Contains("Cab length: 11 ", Text)
        Assert.Contains("Tractor length: 13 ", Text)
    End Sub

    ' A building with floor beams and no grade beams: its block in the buildings chapter describes
    ' the beams (their density and section), not the footings' size a second time.
    <Fact>
    Public Sub BuildingsReport_BeamsLineDescribesTheBeams()
        TestProject.MainWindow(1)
        Reports.ReportContent.fileDir = ModMain.ParentDirectory & "Report\"
        MOD_Localization.Lang.initialize()
        Dim B As New MOD_Buildings.Building
        B.Name = "B1"
        B.HasBeams = True : B.HasGradeBeams = False
        B.BeamDENS = 150 : B.BeamSec.bx = 12 : B.BeamSec.by = 24
        B.FootBx = 7 : B.FootBy = 8 : B.FootT = 3
        Dim T As New ReportTemplate
        T.showBldGeneralWallDetails = False : T.showBldFloorDetails = False : T.showBldColumnDetails = False
        T.showBldFootingDetails = False : T.showBldWallDetails = False
        Dim Kept() As MOD_Buildings.Building = MOD_Buildings.Buildings
        Try
            MOD_Buildings.Buildings = {B}
            Dim Rep As DevExpress.XtraReports.UI.XtraReport = Reports.SubReport.buildings(T)
            Dim FileName As String = IO.Path.Combine(IO.Path.GetTempPath(), "ReportsTests_buildings.rtf")
            Rep.CreateDocument()
            Rep.ExportToRtf(FileName)
            Dim Text As String = IO.File.ReadAllText(FileName)
            Assert.Contains("Beam density: 150 ", Text)
            Assert.Contains("Beam section: rectangular, Bx = 12 ", Text)
            Assert.DoesNotContain("Footing width Bx: 7 ", Text)
        Finally
            MOD_Buildings.Buildings = Kept
        End Try
    End Sub

    ' A sheet pile wall (type 1) left in place: the basic cost data, on the screen
    ' (Draw_BasicCostData) and on the printed page (Draw_BasicCostDataP), shows the sheet pile
    ' install rate SHP_INST(0), so a new soldier pile rate SP_INST(0) leaves the drawing as it
    ' was and a new sheet pile rate changes it.
    <Fact>
    Public Sub BasicCostData_SheetPileWall_ShowsTheSheetPileInstallRate()
        Dim W As New ModMain.Wall
        W.WallType = 1
        Dim C As New MOD_COST.COST
        ReDim C.C_WALL.SP_INST(1), C.C_WALL.SHP_MAT(1), C.C_WALL.SHP_INST(1), C.C_TB.SC(2), C.C_TB.Strand_MAT(3)
        C.C_WALL.SHP_INST(0) = 7
        C.C_WALL.SP_INST(0) = 1
        Dim Base() As Byte = DrawBasicCostData(W, C)
        C.C_WALL.SP_INST(0) = 2
        Assert.Equal(Base, DrawBasicCostData(W, C))
        C.C_WALL.SHP_INST(0) = 8
        Assert.NotEqual(Base, DrawBasicCostData(W, C))
    End Sub

    ' Whatever Draw_BasicCostData creates graphics on: here a bitmap.
    Public Class Canvas
        Public Bmp As New Bitmap(900, 800)
        Public Function CreateGraphics() As Graphics
            Return Graphics.FromImage(Bmp)
        End Function
    End Class

    ' The screen drawing and the printed page, as PNG bytes one after the other.
    Private Shared Function DrawBasicCostData(ByVal W As ModMain.Wall, ByVal C As MOD_COST.COST) As Byte()
        Dim I As New MODprojectInfo.ProjectInformation
        I.UnitSystem = 2
        Dim Screen As New Canvas
        Dim Page As New Bitmap(900, 800)
        Dim g As Graphics = Graphics.FromImage(Page)
        Dim Args As New Printing.PrintPageEventArgs(g, New Rectangle(0, 0, 900, 800), New Rectangle(0, 0, 900, 800), Nothing)
        MOD_COST.Draw_BasicCostData(Screen, W, C, 10, 10, I)
        MOD_COST.Draw_BasicCostDataP(Args, 8, W, C, 10, 10, I)
        g.Dispose()
        Using M As New IO.MemoryStream
            Screen.Bmp.Save(M, Imaging.ImageFormat.Png)
            Page.Save(M, Imaging.ImageFormat.Png)
            Return M.ToArray
        End Using
    End Function
End Class
