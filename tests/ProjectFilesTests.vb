''' <summary>
''' Project files, units, language and update check, each started from the shown main window.
''' </summary>
Public Class ProjectFilesTests

    ' Save As Version 2007 writes the current section (three stages, its wall) in the old format that File > Open
    ' reads back, and leaves the wall's slabs in memory.
    <Fact>
    Public Sub SaveAsVersion2007AndOpen()
        Dim W = TestProject.MainWindow(1)
        TestUi.Press(W.BTN_Stage_Add)
        TestUi.Press(W.BTN_Stage_Add)
        ModMain.DesignSections(0).Stages(2).Stage_Duration = 45
        ModMain.DesignSections(0).MyWall(0).Top = 12.5
        ReDim Preserve ModMain.DesignSections(0).MyWall(0).Diaphragm(1)
        Dim F As String = IO.Path.GetTempPath().TrimEnd("/"c, "\"c) & "\ProjectFiles2007.TR3D"
        W.SaveFileDialog2.InitialDirectory = IO.Path.GetTempPath()
        W.OpenFileDialog1.InitialDirectory = IO.Path.GetTempPath()
        IO.File.Delete(F)
        Try
            TestUi.AnswerDialogs(F)
            TestUi.Press(W.SaveAsVersion2007_)
            Assert.Equal(1, ModMain.DesignSections(0).MyWall(0).Diaphragm.GetUpperBound(0))
            TestProject.NewProject(1)
            TestUi.Messages.Clear()
            TestUi.AnswerDialogs(F)
            TestUi.Press(W.ButtonOpen)
            Assert.Empty(TestUi.Messages)
            Assert.Equal(2, ModMain.DesignSections(0).Stages.GetUpperBound(0))
            Assert.Equal(45.0, CDbl(ModMain.DesignSections(0).Stages(2).Stage_Duration))
            Assert.Equal(12.5, ModMain.DesignSections(0).MyWall(0).Top)
            Assert.Equal(F, ModMain.MyProjectFilename)
        Finally
            Try : IO.File.Delete(F) : Catch : End Try
        End Try
    End Sub

    ' "SAVE RESULTS" and "OPEN RESULTS" typed in the section view's command box write the calculated results and
    ' read them back (the open asks whether to take results not saved at the same time: Yes).
    <Fact>
    Public Sub SaveAndOpenResults()
        Dim W = TestProject.MainWindow(1)
        ModMain.CalculateALL(ModMain.DesignSections(0), New TextBox, New TextBox, 0, New ProgressBar, 0)
        Assert.True(ModMain.DesignSections(0).Stages(0).IsCalculated)
        Dim View As FormMainNew = W.tabFormHash(W.TabControlDesignSection.SelectedTab)
        Dim F As String = IO.Path.GetTempPath().TrimEnd("/"c, "\"c) & "\ProjectFilesResults.DEEPR"
        IO.File.Delete(F)
        Try
            TestUi.Messages.Clear()
            TestUi.AnswerDialogs(F)
            TestUi.TypeCommand(View, "SAVE RESULTS")
            Assert.True(IO.File.Exists(F))
            Assert.Contains("* Results file for " & ModMain.DesignSections.Length & " design sections", IO.File.ReadAllText(F))
            ModMain.DesignSections(0).Stages(0).IsCalculated = False
            Threading.Thread.Sleep(1100) ' a later time than the results' own, so the open asks
            TestUi.AnswerDialogs(F)
            TestUi.AnswerYes()
            TestUi.TypeCommand(View, "OPEN RESULTS")
            Assert.True(ModMain.DesignSections(0).Stages(0).IsCalculated)
            Assert.Equal("Note: Results Saved: Results Saved|Note: Results Retrieved: Results Retrieved", String.Join("|", TestUi.Messages))
        Finally
            Try : IO.File.Delete(F) : Catch : End Try
        End Try
    End Sub

    ' File > Open of a text file that is no project gets the program's message.
    <Fact>
    Public Sub OpenNonProjectFileGivesMessage()
        Dim W = TestProject.MainWindow(1)
        Dim F As String = IO.Path.Combine(IO.Path.GetTempPath(), "ProjectFilesNoProject.TR3D")
        Try
            IO.File.WriteAllText(F, "no project" & vbCrLf & "at all")
            TestUi.Messages.Clear()
            W.OpenFileDialog1.InitialDirectory = IO.Path.GetTempPath()
            TestUi.AnswerDialogs(F)
            TestUi.Press(W.ButtonOpen)
            Threading.Thread.Sleep(500)
            Application.DoEvents()
            Assert.Contains("The Trench data file can not be opened.", String.Join("|", TestUi.Messages))
        Finally
            Try : IO.File.Delete(F) : Catch : End Try
        End Try
    End Sub

    ' The units list converts the project (wall, soils, borings) and its unit labels to kN-m-cm and back.
    <Fact>
    Public Sub UnitSwitchConvertsAndBack()
        Dim W = TestProject.MainWindow(1)
        Assert.Equal(6, W.listMeasurementUnits.Items.Count)
        Dim Gt As Double = MODsoils.Soils(0).gt
        Dim Top As Double = ModMain.DesignSections(0).MyWall(0).Top
        Dim BoringZ As Double = ModBorings.Borings(1).Z
        Dim El As Double = ModBorings.Borings(1).EL(1)
        TestUi.AnswerYes()
        W.listMeasurementUnits.SelectedIndex = 1
        Application.DoEvents()
        Assert.Equal(2, ModMain.DesignSections(0).ProjectInfo.UnitSystem)
        Assert.Equal("m", MODprojectInfo.GeneralInfo.UnitL)
        Assert.Equal(Gt * ModMain.UnitConvert(0).g, MODsoils.Soils(0).gt, 2)
        Assert.Equal(Math.Round(Top * 0.3048, 3), ModMain.DesignSections(0).MyWall(0).Top, 3)
        Assert.Equal(Math.Round(El * 0.3048, 3), ModBorings.Borings(1).EL(1), 3)
        TestUi.AnswerYes()
        W.listMeasurementUnits.SelectedIndex = 0
        Application.DoEvents()
        Assert.Equal(1, ModMain.DesignSections(0).ProjectInfo.UnitSystem)
        Assert.Equal(Gt, MODsoils.Soils(0).gt, 2)
        Assert.Equal(Top, ModMain.DesignSections(0).MyWall(0).Top, 2)
        Assert.Equal(BoringZ, ModBorings.Borings(1).Z, 2)
    End Sub

    ' Choosing Italian uses the code's Italian texts and the texts of Language\Italian.xml; English brings the own texts back.
    <Fact>
    Public Sub LanguageItalianAndBack()
        Dim W = TestProject.MainWindow(1)
        ' The language files are found beside the executable (here the test runner).
        Dim Folder As String = IO.Path.Combine(Application.StartupPath, "Language")
        Dim Made As Boolean = Not IO.Directory.Exists(Folder)
        If Made Then IO.Directory.CreateDirectory(Folder)
        Try
            For Each F As String In IO.Directory.GetFiles(ModMain.ParentDirectory & "Language")
                IO.File.Copy(F, IO.Path.Combine(Folder, IO.Path.GetFileName(F)), True)
            Next
            W.listLanguages.Items.Clear()
            MOD_Localization.Lang.initialize()
            For Each L As MOD_Localization.Lang.Language In MOD_Localization.Lang.GetLangaugesOrderedById()
                W.listLanguages.Items.Add(L)
            Next
            W.listLanguages.SelectedIndex = 1
            Application.DoEvents()
            Assert.Equal(1, ModMain.LangNumber)
            Assert.Equal("Condizioni lungo termine", W.CHK_UseLongTerm.Text)
            Assert.Equal("Analisi", W.TabPage15.Text)
            W.listLanguages.SelectedIndex = 0
            Application.DoEvents()
            Assert.Equal(0, ModMain.LangNumber)
            Assert.Equal("Analysis", W.TabPage15.Text)
        Finally
            If Made Then IO.Directory.Delete(Folder, True)
        End Try
    End Sub

    ' Help > Check for Updates against the local update list (9.1): new edition (8.158 to 9.1 is the step of
    ' 9.058 to 10.0), newer version, same version, no server.
    <Fact>
    Public Sub CheckForUpdates()
        Dim W = TestProject.MainWindow(1)
        Dim Root As String = ModMain.ParentDirectory
        Do Until IO.Directory.Exists(IO.Path.Combine(Root, "stubs"))
            Root = IO.Path.GetDirectoryName(Root.TrimEnd("\"c, "/"c))
        Loop
        Dim L As New Net.Sockets.TcpListener(Net.IPAddress.Loopback, 0)
        L.Start()
        Dim Port As Integer = CType(L.LocalEndpoint, Net.IPEndPoint).Port
        L.Stop()
        Dim Server As Process = Process.Start(New ProcessStartInfo("python3", "-m http.server " & Port & " --bind 127.0.0.1") With {.WorkingDirectory = IO.Path.Combine(Root, "stubs", "update-server"), .UseShellExecute = False, .RedirectStandardError = True, .RedirectStandardOutput = True})
        Dim Settings As String = IO.Path.GetTempFileName()
        Dim OldPath As String = DeepMainElegant.settingsPath
        Dim OldVersion As Double = ModMain.MyVersion
        Dim Closer As New Timer With {.Interval = 300}
        AddHandler Closer.Tick, Sub()
                                    For Each F As Form In Application.OpenForms.Cast(Of Form)().ToList()
                                        If TypeOf F Is AboutForm Then F.Close()
                                    Next
                                End Sub
        Closer.Start()
        Try
            IO.File.WriteAllText(Settings, "<Settings><UpdateServer>127.0.0.1:" & Port & "</UpdateServer></Settings>")
            DeepMainElegant.settingsPath = Settings
            ModMain.ReadSettingsFromFile(False)
            Threading.Thread.Sleep(1500)
            TestUi.Messages.Clear()
            For Each V As Double In {8.158, 9.058, 9.1}
                ModMain.MyVersion = V
                TestUi.Press(W.Button2)
            Next
            Server.Kill()
            Server.WaitForExit()
            TestUi.Press(W.Button2)
            Threading.Thread.Sleep(500)
            Application.DoEvents()
            Dim M As String = String.Join("|", TestUi.Messages)
            Assert.Contains("New Edition Exists: A new edition 9.1 of Trench", M)
            Assert.Contains("New Version Exists: A new version 9.1", M)
            Assert.Contains("9.1 of Trench is the latest version", M)
            Assert.Contains("could not be read from 127.0.0.1:" & Port, M)
        Finally
            Closer.Stop()
            ModMain.MyVersion = OldVersion
            DeepMainElegant.settingsPath = OldPath
            If Not Server.HasExited Then Server.Kill()
            IO.File.Delete(Settings)
        End Try
    End Sub

    ' File > Save of a section that uses a building and a footing, then File > Open, reads
    ' both tables and the fields after them (the wall top) back as they were.
    <Fact>
    Public Sub SaveAndOpen_KeepsBuildingAndFootingTables()
        Dim W = TestProject.MainWindow(2)
        TestUi.Press(W.BTN_Stage_Add)
        ReDim ModMain.DesignSections(0).BuildingUsed(0, 1)
        ModMain.DesignSections(0).BuildingUsed(0, 1) = True
        ReDim ModMain.DesignSections(0).FootingUsed(0, 1)
        ModMain.DesignSections(0).FootingUsed(0, 0) = True
        ModMain.DesignSections(0).MyWall(0).Top = 2.5
        Dim F As String = IO.Path.GetTempPath().TrimEnd("/"c, "\"c) & "\ProjectFilesTables.TR3D"
        W.SaveFileDialog2.InitialDirectory = IO.Path.GetTempPath()
        W.OpenFileDialog1.InitialDirectory = IO.Path.GetTempPath()
        IO.File.Delete(F)
        Try
            TestUi.AnswerDialogs(F)
            TestUi.Press(W.ButtonSave)
            TestProject.NewProject(2)
            TestUi.Messages.Clear()
            TestUi.AnswerDialogs(F)
            TestUi.Press(W.ButtonOpen)
            Assert.Empty(TestUi.Messages)
            Assert.Equal({False, True}, {ModMain.DesignSections(0).BuildingUsed(0, 0), ModMain.DesignSections(0).BuildingUsed(0, 1)})
            Assert.Equal({True, False}, {ModMain.DesignSections(0).FootingUsed(0, 0), ModMain.DesignSections(0).FootingUsed(0, 1)})
            Assert.Equal(2.5, ModMain.DesignSections(0).MyWall(0).Top)
        Finally
            Try : IO.File.Delete(F) : Catch : End Try
        End Try
    End Sub

    ' Saved results of a section with two soil nails come back nail by nail (each nail is one line of the file).
    <Fact>
    Public Sub SaveAndOpenResults_KeepsEachSoilNail()
        TestProject.MainWindow(1)
        ModMain.CalculateALL(ModMain.DesignSections(0), New TextBox, New TextBox, 0, New ProgressBar, 0)
        Dim nST As Integer = ModMain.DesignSections(0).Stages.GetUpperBound(0)
        ReDim ModMain.DesignSections(0).SoilNails(1)
        For i As Integer = 0 To 1
            Dim N As New MOD_SlopeStabl.SoilNail(nST, i, 0.0, 100.0 - i, 8.0, 96.0 - i, 0)
            N.ResetStageResults(nST)
            N.ResetSkinElementResults(nST, 2)
            ReDim N.Xi(2)
            ReDim N.Zi(2)
            N.Fi(2, nST) = 5.5 + i
            N.Fx(nST) = 10.25 + i
            N.Rmax = 7 + i
            ModMain.DesignSections(0).SoilNails(i) = N
        Next
        Dim F As String = IO.Path.GetTempPath().TrimEnd("/"c, "\"c) & "\ProjectFilesNails.DEEPR"
        Dim R As New MOD_ResultsFile.ResultsFile, PG As New ProgressBar, Ok As Boolean
        Try
            TestUi.Messages.Clear()
            R.SaveToFile(F, ModMain.DesignSections, vbTab, ModMain.MyVersion, "T0", PG)
            For i As Integer = 0 To 1
                ModMain.DesignSections(0).SoilNails(i).Fx(nST) = 0
                ModMain.DesignSections(0).SoilNails(i).Rmax = 0
            Next
            R.OpenFile(F, ModMain.DesignSections, vbTab, ModMain.MyVersion, "T0", PG, Ok)
            Assert.Equal("", String.Join("|", TestUi.Messages))
            For i As Integer = 0 To 1
                Assert.Equal(5.5 + i, ModMain.DesignSections(0).SoilNails(i).Fi(2, nST))
                Assert.Equal(10.25 + i, ModMain.DesignSections(0).SoilNails(i).Fx(nST))
                Assert.Equal(7.0 + i, ModMain.DesignSections(0).SoilNails(i).Rmax)
            Next
        Finally
            Try : IO.File.Delete(F) : Catch : End Try
        End Try
    End Sub

    ' A support with three stages but a TreatSlabAsPlug list of one entry (stages added later) is
    ' written at version 8.2 and read back with every stage row.
    <Fact>
    Public Sub SupportText_MoreStagesThanPlugFlags_WritesAndReadsEveryStage()
        Dim S As New ModMain.Support
        S.S = 1
        ReDim S.IsActive(2) : S.IsActive(2) = True
        ReDim S.TreatSlabAsPlug(0) : S.TreatSlabAsPlug(0) = True
        Dim e As String = ""
        ModMain.SupportToString(e, S, "~", 8.2)
        Dim S2 As New ModMain.Support
        Dim n As Integer = ModMain.StringToSupport(e, 0, S2, "~", 8.2)
        Assert.Equal(e.Length, n)
        Assert.Equal(New Boolean() {True, False, False}, S2.TreatSlabAsPlug)
        Assert.Equal(S.IsActive, S2.IsActive)
    End Sub

    ' Saved results of a section whose wall element has no results yet (a panel added after the
    ' calculation): the panel's "no results" line is written, so the results after it come back.
    <Fact>
    Public Sub SaveAndOpenResults_WallElementWithoutResultsKeepsTheLaterResults()
        TestProject.MainWindow(1)
        ModMain.CalculateALL(ModMain.DesignSections(0), New TextBox, New TextBox, 0, New ProgressBar, 0)
        Dim nST As Integer = ModMain.DesignSections(0).Stages.GetUpperBound(0)
        ModMain.DesignSections(0).WallElements = New MOD_WallElements.WallElement() {New MOD_WallElements.WallElement()}
        ReDim ModMain.DesignSections(0).SoilNails(0)
        Dim N As New MOD_SlopeStabl.SoilNail(nST, 0, 0.0, 100.0, 8.0, 96.0, 0)
        N.ResetStageResults(nST)
        N.ResetSkinElementResults(nST, 2)
        ReDim N.Xi(2)
        ReDim N.Zi(2)
        N.Fx(nST) = 10.25
        ModMain.DesignSections(0).SoilNails(0) = N
        Dim F As String = IO.Path.GetTempPath().TrimEnd("/"c, "\"c) & "\ProjectFilesPanel.DEEPR"
        Dim R As New MOD_ResultsFile.ResultsFile, PG As New ProgressBar, Ok As Boolean
        Try
            TestUi.Messages.Clear()
            R.SaveToFile(F, ModMain.DesignSections, vbTab, ModMain.MyVersion, "T0", PG)
            ModMain.DesignSections(0).SoilNails(0).Fx(nST) = 0
            R.OpenFile(F, ModMain.DesignSections, vbTab, ModMain.MyVersion, "T0", PG, Ok)
            Assert.Equal("", String.Join("|", TestUi.Messages))
            Assert.Equal(10.25, ModMain.DesignSections(0).SoilNails(0).Fx(nST))
        Finally
            Try : IO.File.Delete(F) : Catch : End Try
        End Try
    End Sub

    ' A project saved with no expense list (its count line is -1) opens with no expense list again,
    ' not one blank expense group.
    <Fact>
    Public Sub SaveAndOpen_NoExpenseListStaysNone()
        Dim W = TestProject.MainWindow(1)
        MOD_ProjectManagement.Expenses = Nothing
        Dim F As String = IO.Path.GetTempPath().TrimEnd("/"c, "\"c) & "\ProjectFilesNoExpenses.TR3D"
        Try
            ModMain.MyProjectFilename = F
            W.SaveProject()
            TestProject.NewProject(1)
            Assert.NotNull(MOD_ProjectManagement.Expenses)
            W.OpenAFile(F)
            Assert.Null(MOD_ProjectManagement.Expenses)
        Finally
            Try : IO.File.Delete(F) : Catch : End Try
        End Try
    End Sub

End Class
