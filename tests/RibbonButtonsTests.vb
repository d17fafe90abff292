''' <summary>
''' Drives ribbon buttons of the main window end to end: each test runs its body through
''' TestUi.RunSta, takes the window from TestProject.MainWindow(1), presses a button, fills the
''' dialog it opens in a callback and then checks module-level state. Dialog tests follow one
''' pattern: submit a bad value, assert the form is still visible and a message reached
''' TestUi.Messages, correct the value and submit again. File-writing tests work under the temp
''' folder and delete what they write in Finally blocks. All tests read and change shared module
''' state (ModMain and the MOD_ modules).
''' </summary>
Public Class RibbonButtonsTests

    Public Sub New()
        ' xUnit builds a new instance for each test, so TestUi.Start runs before every test in
        ' this class.
        TestUi.Start()
    End Sub

    ' Types the rows into an item table (cells by column name) and presses OK.
    Private Shared Sub FillRows(ByVal F As FRM_ItemTable, ByVal Rows As List(Of Dictionary(Of String, String)))
        For Each R As Dictionary(Of String, String) In Rows
            Dim i As Integer = F.GRD_Items.Rows.Add()
            For Each kv As KeyValuePair(Of String, String) In R
                F.GRD_Items.Rows(i).Cells(kv.Key).Value = kv.Value
            Next
        Next
    End Sub

    ''' <summary>
    ''' Pairs the arguments as name, value, name, value. A later duplicate name overwrites the
    ''' earlier value.
    ''' </summary>
    Private Shared Function Row(ParamArray NameValue() As String) As Dictionary(Of String, String)
        Dim D As New Dictionary(Of String, String)
        ' The bound Length - 2 drops an unpaired last argument: with five arguments, i takes only
        ' 0 and 2.
        For i As Integer = 0 To NameValue.Length - 2 Step 2
            D(NameValue(i)) = NameValue(i + 1)
        Next
        Return D
    End Function

    ' Two expenses on two days (a cost "abc" refused first) give the expense time line; the
    ' Time result toggle switches the stage time drawing (slot 22, Draw_StageTime).
    <Fact>
    Public Sub Expenses_TimeLineAndTimeToggle()
        TestUi.RunSta(
            Sub()
                Dim W As DeepMainElegant = TestProject.MainWindow(1)
                TestUi.PressWithDialog(Of FRM_ItemTable)(W.RBTN_Expenses,
                    Sub(F)
                        FillRows(F, New List(Of Dictionary(Of String, String)) From {
                            Row("Name", "Fence", "Edate", "2030-01-02", "Cost", "abc"),
                            Row("Name", "Survey", "Edate", "2030-01-05", "Cost", "50")})
                        F.BTNOk.PerformClick()
                        ' The refused OK leaves the form open, so the same grid can be corrected
                        ' and submitted again.
                        Assert.True(F.Visible)
                        ' The asserts below expect a final TotalCost of 150 whose last day adds 50
                        ' on its own, i.e. the 100 written here plus the 50 of the later day.
                        F.GRD_Items.Rows(1).Cells("Cost").Value = "100"
                        F.BTNOk.PerformClick()
                    End Sub)
                Assert.Contains(TestUi.Messages, Function(m) m.Contains("""abc"" is not a valid value"))
                Assert.Equal(3, MOD_ProjectManagement.Expenses(0).EXP.Length)
                Assert.Equal(150.0, MOD_ProjectManagement.ExpenseTrack.TotalCost.Last())
                Assert.Equal(50.0, MOD_ProjectManagement.ExpenseTrack.DayCost.Last())

                ' The button toggles slot 22 of DrawMyResults, so the second press must undo the
                ' first.
                TestUi.Press(W.RBTN_Results_Time)
                Assert.True(ModMain.DrawMyResults(22))
                TestUi.Press(W.RBTN_Results_Time)
                Assert.False(ModMain.DrawMyResults(22))
            End Sub)
    End Sub

    ' The settings dialog refuses unit system 9, then writes Default.xml, which the settings
    ' reader reads back, and sets the autosave timer; the project information dialog renames the project.
    <Fact>
    Public Sub Settings_WrittenAndReadBack()
        TestUi.RunSta(
            Sub()
                Dim W As DeepMainElegant = TestProject.MainWindow(1)
                ' The settings write is redirected to a temp file, which the Finally deletes
                ' before clearing the path again.
                DeepMainElegant.settingsPath = IO.Path.Combine(IO.Path.GetTempPath(), "RibbonButtonsTests_Default.xml")
                Try
                    TestUi.PressWithDialog(Of FRM_Settings)(W.btnSettings,
                        Sub(F)
                            F.TXT_Company.Text = "Acme"
                            ' 9 lies outside the allowed range of 1 to 6, so the first OK is
                            ' refused.
                            F.TXT_UnitSystem.Text = "9"
                            F.TXT_AutoSaveTime.Text = "15"
                            F.BTNOk.PerformClick()
                            Assert.True(F.Visible)
                            F.TXT_UnitSystem.Text = "2"
                            F.BTNOk.PerformClick()
                        End Sub)
                    Assert.Contains(TestUi.Messages, Function(m) m.Contains("unit system must be a number from 1 to 6"))
                    ' The autosave time is typed in minutes and the timer takes milliseconds: 15 x
                    ' 60 x 1000 = 900000.
                    Assert.Equal(15 * 60 * 1000, W.autosaveTimer.Interval)
                    ' The in-memory values are reset first so the asserts after
                    ' ReadSettingsFromFile prove the values came back from the written file.
                    ModMain.DefaultCompany = ""
                    MOD_DesignSections.AutoSaveTime = 10
                    ModMain.ReadSettingsFromFile(False)
                    Assert.Equal("Acme", ModMain.DefaultCompany)
                    Assert.Equal(15, MOD_DesignSections.AutoSaveTime)
                    Assert.Equal(2, ModMain.ReadSettingsUnitSystem())

                    TestUi.PressWithDialog(Of FRM_ProjectInfo)(W.btnProjectInfo,
                        Sub(F)
                            F.TXT_Name.Text = "Harbour pit"
                            F.BTNOk.PerformClick()
                        End Sub)
                    Assert.Equal("Harbour pit", MODprojectInfo.GeneralInfo.Name)
                Finally
                    IO.File.Delete(DeepMainElegant.settingsPath)
                    DeepMainElegant.settingsPath = Nothing
                End Try
            End Sub)
    End Sub

    ' Two geogrids typed in the list (an ultimate strength "x" refused first).
    <Fact>
    Public Sub Geogrids_ListEdited()
        TestUi.RunSta(
            Sub()
                Dim W As DeepMainElegant = TestProject.MainWindow(1)
                ' The list is cleared first so the expected length of 2 counts only the rows typed
                ' here.
                MOD_Geogrids.GeoGrids = Nothing
                TestUi.PressWithDialog(Of FRM_ItemTable)(W.BTN_Geogrids,
                    Sub(F)
                        FillRows(F, New List(Of Dictionary(Of String, String)) From {
                            Row("Name", "GG40", "ULS", "40"),
                            Row("Name", "GG80", "ULS", "x")})
                        F.BTNOk.PerformClick()
                        Assert.True(F.Visible)
                        F.GRD_Items.Rows(1).Cells("ULS").Value = "80"
                        F.BTNOk.PerformClick()
                    End Sub)
                Assert.Contains(TestUi.Messages, Function(m) m.Contains("""x"" is not a valid value"))
                Assert.Equal(2, MOD_Geogrids.GeoGrids.Length)
                Assert.Equal("GG80", MOD_Geogrids.GeoGrids(1).Name)
                Assert.Equal(80.0, MOD_Geogrids.GeoGrids(1).ULS)
            End Sub)
    End Sub

    ' The pile settings take a new factor of safety; "abc" is refused.
    <Fact>
    Public Sub PileSettings_FactorOfSafety()
        TestUi.RunSta(
            Sub()
                Dim W As DeepMainElegant = TestProject.MainWindow(1)
                TestUi.PressWithDialog(Of FRM_ItemTable)(W.BTN_PileSettings,
                    Sub(F)
                        ' This grid already has a row 0, so the test edits it instead of adding
                        ' rows.
                        F.GRD_Items.Rows(0).Cells("FSallow").Value = "abc"
                        F.BTNOk.PerformClick()
                        Assert.True(F.Visible)
                        F.GRD_Items.Rows(0).Cells("FSallow").Value = "3"
                        F.BTNOk.PerformClick()
                    End Sub)
                Assert.Contains(TestUi.Messages, Function(m) m.Contains("""abc"" is not a valid value"))
                Assert.Equal(3.0, MOD_Piles.PileSettings(0).FSallow)
                ' FSeq is never edited and is expected to keep 1.5 after the FSallow change is
                ' applied.
                Assert.Equal(1.5, MOD_Piles.PileSettings(0).FSeq)
            End Sub)
    End Sub

    ' Two user graphs typed in the table (a value "abc" refused first), kept by File > Save
    ' and Open.
    <Fact>
    Public Sub UserGraphs_ListEditedAndSaved()
        ' The path is built with a backslash after the temp folder's trailing separators are
        ' trimmed, giving one separator.
        Dim F As String = IO.Path.GetTempPath().TrimEnd("/"c, "\"c) & "\RibbonButtonsTests_Graphs.TR3D"
        TestUi.RunSta(
            Sub()
                Dim W As DeepMainElegant = TestProject.MainWindow(1)
                TestUi.PressWithDialog(Of FRM_ItemTable)(W.BTN_UserGraphs,
                    Sub(T)
                        FillRows(T, New List(Of Dictionary(Of String, String)) From {
                            Row("Name", "Inclinometer 1", "IsActive", "True", "MyZ", "0 -5 -10", "MyVAL", "0.02 0.01 0"),
                            Row("Name", "Inclinometer 2", "IsActive", "True", "MyZ", "0 -10", "MyVAL", "abc 0")})
                        T.BTNOk.PerformClick()
                        Assert.True(T.Visible)
                        T.GRD_Items.Rows(1).Cells("MyVAL").Value = "0.03 0"
                        T.BTNOk.PerformClick()
                    End Sub)
                Assert.Contains(TestUi.Messages, Function(m) m.Contains("""abc 0"" is not a valid value"))
                Try
                    DeepMainElegant.WriteProjectFile(F)
                    ' A new project empties CustomUserGraphs, so the asserts after OpenAFile can
                    ' only pass if the graphs were read from the file.
                    TestProject.NewProject(1)
                    Assert.Null(MOD_CustomGraphs.CustomUserGraphs)
                    W.OpenAFile(F)
                    Assert.Equal(2, MOD_CustomGraphs.CustomUserGraphs.Length)
                    Assert.Equal("Inclinometer 2", MOD_CustomGraphs.CustomUserGraphs(1).Name)
                    ' The text "0 -5 -10" of the first row is expected back as three doubles.
                    Assert.Equal(New Double() {0, -5, -10}, MOD_CustomGraphs.CustomUserGraphs(0).MyZ)
                    Assert.Equal(New Double() {0.03, 0}, MOD_CustomGraphs.CustomUserGraphs(1).MyVAL)
                Finally
                    IO.File.Delete(F)
                End Try
            End Sub)
    End Sub

    ' Batch Test on an empty folder is refused; on a folder of two projects it writes one
    ' block per project; Compare Batch Files reads it and the file of Batch Test and Save: both OK.
    <Fact>
    Public Sub BatchTesting_WritesTheFileCompareReads()
        Dim Dir As String = IO.Path.Combine(IO.Path.GetTempPath(), "RibbonButtonsTests_Batch")
        Dim Empty As String = IO.Path.Combine(Dir, "empty")
        ' A folder left from an earlier run is removed so the BATCH_ file lookups below see only
        ' files made here.
        If IO.Directory.Exists(Dir) Then IO.Directory.Delete(Dir, True)
        IO.Directory.CreateDirectory(Empty)
        TestUi.RunSta(
            Sub()
                Dim W As DeepMainElegant = TestProject.MainWindow(1)
                Try
                    ModMain.DesignSections(0).Name = "Pit A"
                    DeepMainElegant.WriteProjectFile(IO.Path.Combine(Dir, "A.TR3D"))
                    ModMain.DesignSections(0).Name = "Pit B"
                    DeepMainElegant.WriteProjectFile(IO.Path.Combine(Dir, "B.TR3D"))
                    ' Queues the folder answers for the two presses below in order: the empty
                    ' folder for the first, the project folder for the second.
                    TestUi.AnswerDialogs(Empty, Dir)
                    TestUi.Press(W.BTN_PerformBatchTesting)
                    Assert.Contains(TestUi.Messages, Function(m) m.Contains("The folder holds no project files"))
                    TestUi.Press(W.BTN_PerformBatchTesting)
                    ' Single also fails if the run wrote no batch file or more than one.
                    Dim Batch As String = IO.Directory.GetFiles(Dir, "BATCH_*.TXT").Single()
                    Dim Text As String = IO.File.ReadAllText(Batch)
                    ' Splitting on "<START>" gives one more piece than there are markers, so 3
                    ' pieces means two project blocks.
                    Assert.Equal(2, Text.Split(New String() {"<START>"}, StringSplitOptions.None).Length - 1)
                    Assert.Contains("Pit A" & vbTab, Text)
                    Assert.Contains("Pit B" & vbTab, Text)

                    ' Waits just over a second before the second run, which must produce a BATCH_
                    ' file whose name differs from the first's.
                    Threading.Thread.Sleep(1100)
                    TestUi.AnswerDialogs(Dir)
                    TestUi.Press(W.BTN_PerformBatchTestingWithSave)
                    Dim Batch2 As String = IO.Directory.GetFiles(Dir, "BATCH_*.TXT").Single(Function(B) B <> Batch)
                    ' The two answers are the batch files to compare, the plain run's file first.
                    TestUi.AnswerDialogs(Batch, Batch2)
                    TestUi.Press(W.BTN_CompareBatchFiles)
                    ' The comparison result is read from BATCHCOMPARE.TXT in the batch folder.
                    Dim Compare As String = IO.File.ReadAllText(IO.Path.Combine(Dir, "BATCHCOMPARE.TXT"))
                    Assert.Contains("Deep File 1 batch test OK", Compare)
                    Assert.Contains("Deep File 2 batch test OK", Compare)
                Finally
                    ' A recursive delete also removes the project files, the empty subfolder and
                    ' the batch outputs.
                    IO.Directory.Delete(Dir, True)
                End Try
            End Sub)
    End Sub

    ' Save As 2011 writes a version 8.191 project file that Open reads back.
    <Fact>
    Public Sub SaveAs2011_ReadBackByOpen()
        Dim F As String = IO.Path.Combine(IO.Path.GetTempPath(), "RibbonButtonsTests_2011.TR3D")
        TestUi.RunSta(
            Sub()
                Dim W As DeepMainElegant = TestProject.MainWindow(1)
                Try
                    ModMain.DesignSections(0).Name = "Quay 2011"
                    ModMain.DesignSections(0).MyWall(0).L = 17.5
                    ' Sets the initial folder of the dialog the save button uses; the queued
                    ' answer supplies the file name.
                    W.SaveFileDialog2.InitialDirectory = IO.Path.GetTempPath()
                    TestUi.AnswerDialogs(F)
                    TestUi.Press(W.BTN_SaveAsVersion2011_1)
                    ' Val reads the leading number of the first line, so the file must start with
                    ' its version.
                    Assert.Equal(8.191, Val(IO.File.ReadLines(F).First()))
                    ' A new project clears the section, so the name and wall length checked after
                    ' OpenAFile come from the 2011 file.
                    TestProject.NewProject(1)
                    W.OpenAFile(F)
                    Assert.Equal("Quay 2011", ModMain.DesignSections(0).Name)
                    Assert.Equal(17.5, ModMain.DesignSections(0).MyWall(0).L)
                Finally
                    IO.File.Delete(F)
                End Try
            End Sub)
    End Sub

End Class
