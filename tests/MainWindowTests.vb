Public Class MainWindowTests

    Public Sub New()
        TestUi.Start()
    End Sub

    ' The project file without the line that holds the save time (ResultsExist~ResultsFile~Time).
    Private Shared Function FileWithoutSaveTime(ByVal FileName As String) As String()
        Return IO.File.ReadAllLines(FileName).Where(Function(L) Not (L.StartsWith("False~~") Or L.StartsWith("True~"))).ToArray()
    End Function

    ' A project saved by SaveProject and opened again by OpenAFile gives back the same
    ' design sections, and from then on saving and reopening changes nothing: the file written
    ' from the reopened project, opened and written again, is the same. (The first reading fills
    ' in what a new project leaves unset: StringToRT_wall builds the outline and default bars of
    ' a gravity wall saved without them, and StringToWaleSection loads a wale angle of 90 as 0.)
    <Fact>
    Public Sub SaveProject_ThenOpenAFile_GivesBackTheSameDesignSections()
        Dim W As DeepMainElegant = TestProject.MainWindow(1)
        ' Windows-style names, as the program forms them (its recent-file list splits at "\").
        Dim TempDir As String = IO.Path.GetTempPath().TrimEnd("/"c, "\"c)
        Dim F1 As String = TempDir & "\MainWindowTests_1.TR3D"
        Dim F2 As String = TempDir & "\MainWindowTests_2.TR3D"
        Dim F3 As String = TempDir & "\MainWindowTests_3.TR3D"
        Try
            MOD_DesignSections.ADD_DesignSection(ModMain.DesignSections, False)
            ModMain.DesignSections(0).Name = "North wall"
            ModMain.DesignSections(1).Name = "South wall"
            ModMain.DesignSections(1).Stages(0).UndrainedAnalysis = 1
            ModMain.DesignSections(1).Stages(0).UseWallFRP = True
            Dim Names As String() = ModMain.DesignSections.Select(Function(D) D.Name).ToArray()
            Dim StageCounts As Integer() = ModMain.DesignSections.Select(Function(D) D.Stages.Length).ToArray()
            Dim WallX As Double() = ModMain.DesignSections.Select(Function(D) D.MyWall(0).X).ToArray()

            ModMain.MyProjectFilename = F1
            W.SaveProject()
            Assert.True(IO.File.Exists(F1))

            TestProject.NewProject(1)
            Assert.Equal(0, ModMain.DesignSections.GetUpperBound(0))

            W.OpenAFile(F1)

            Assert.Equal(F1, ModMain.MyProjectFilename)
            Assert.Equal(Names, ModMain.DesignSections.Select(Function(D) D.Name).ToArray())
            Assert.Equal(StageCounts, ModMain.DesignSections.Select(Function(D) D.Stages.Length).ToArray())
            Assert.Equal(WallX, ModMain.DesignSections.Select(Function(D) D.MyWall(0).X).ToArray())
            Assert.Equal(1, ModMain.DesignSections(1).Stages(0).UndrainedAnalysis)
            Assert.True(ModMain.DesignSections(1).Stages(0).UseWallFRP)

            DeepMainElegant.WriteProjectFile(F2)
            W.OpenAFile(F2)
            DeepMainElegant.WriteProjectFile(F3)
            Assert.Equal(FileWithoutSaveTime(F2), FileWithoutSaveTime(F3))
        Finally
            Try : IO.File.Delete(F1) : Catch : End Try
            Try : IO.File.Delete(F2) : Catch : End Try
            Try : IO.File.Delete(F3) : Catch : End Try
        End Try
    End Sub

    ' Commands: pressing a drawing command releases the one that was active, and the ribbon
    ' toggle and the tool button of both follow the command state.
    <Fact>
    Public Sub PushButton_PressesOneCommandAndReleasesTheOther()
        TestProject.MainWindow()
        Dim RibbonA As New Elegant.Ui.ToggleButton
        Dim ToolA As New ToolStripButton
        Dim RibbonB As New Elegant.Ui.ToggleButton
        DeepCommandManager.AddCommand(New DeepCommand("TestPushA", False, RibbonA, ToolA))
        DeepCommandManager.AddCommand(New DeepCommand("TestPushB", False, RibbonB, Nothing))
        Try
            DeepCommandManager.PushButton("TestPushA", True)
            Assert.True(DeepCommandManager.IsActive("TestPushA"))
            Assert.True(RibbonA.Pressed)
            Assert.True(ToolA.Checked)

            DeepCommandManager.PushButton("TestPushB", True)
            Assert.True(DeepCommandManager.IsActive("TestPushB"))
            Assert.True(RibbonB.Pressed)
            Assert.False(DeepCommandManager.IsActive("TestPushA"))
            Assert.False(RibbonA.Pressed)
            Assert.False(ToolA.Checked)
            Assert.True(DeepCommandManager.IsDrawButtonPushed())
        Finally
            DeepCommandManager.ResetAllCommand()
            RibbonA.Dispose() : RibbonB.Dispose() : ToolA.Dispose()
        End Try
        Assert.False(DeepCommandManager.IsDrawButtonPushed())
    End Sub

    ' Licence gate: without a USB key and without a licence from the cloud service, the main
    ' licence check refuses in every licence mode.
    <Fact>
    Public Sub CheckSoilSpecial_WithoutKeyOrCloudLicence_Refuses()
        Dim OldMode As LicenseModeEnum = DXremote.LicenseMode
        Try
            For Each M As LicenseModeEnum In [Enum].GetValues(GetType(LicenseModeEnum))
                DXremote.LicenseMode = M
                Dim Msg As String = ""
                Assert.False(CheckSoilSpecial(Msg))
            Next
            Assert.False(CheckSoilSpecialUBonly())
        Finally
            DXremote.LicenseMode = OldMode
        End Try
    End Sub

    ' The start: Sub Main opens the main window on no project file; on a machine without a licence
    ' the licence check in the window's constructor refuses with its message, and the start ends.
    <Fact>
    Public Sub Start_WithoutLicence_EndsWithTheLicenceMessage()
        TestUi.Start()
        SyncLock TestUi.Messages
            TestUi.Messages.Clear()
        End SyncLock
        TestUi.RunSta(Sub() MOD_Startup.Main(New String() {}))
        Assert.Contains(TestUi.Messages, Function(M) M.Contains("not licensed"))
    End Sub

    ' A wale section with the default angle Beta = 90 is saved by SaveProject and opened again by
    ' OpenAFile with the same angle (StringToWaleSection used to load 90 as 0).
    <Fact>
    Public Sub SaveProject_ThenOpenAFile_KeepsAWaleSectionAngleOf90()
        Dim W As DeepMainElegant = TestProject.MainWindow(1)
        Dim TempDir As String = IO.Path.GetTempPath().TrimEnd("/"c, "\"c)
        Dim F1 As String = TempDir & "\MainWindowTests_Wale.TR3D"
        Try
            Assert.Equal(90.0, MOD_Wales.WaleSections(0).Beta)
            ModMain.MyProjectFilename = F1
            W.SaveProject()
            TestProject.NewProject(1)
            MOD_Wales.WaleSections(0).Beta = 45.0
            W.OpenAFile(F1)
            Assert.Equal(90.0, MOD_Wales.WaleSections(0).Beta)
        Finally
            Try : IO.File.Delete(F1) : Catch : End Try
        End Try
    End Sub
End Class
