Public Class MainWindowTests

    Public Sub New()
        TestUi.Start()
    End Sub

    Private Const AllInstance As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic

    ' The main window's only constructor runs the licence check (and ends in ShowDialog), so the
    ' window is built without it: an uninitialised object, the Form base constructor, the
    ' designer code, then what the start-up sequence sets before a project can be opened.
    Private Shared Function BuildMainWindowBehindLicenceCheck() As DeepMainElegant
        Dim W As DeepMainElegant = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(DeepMainElegant)), DeepMainElegant)
        GetType(Form).GetConstructor(Type.EmptyTypes).Invoke(W, Nothing)
        GetType(DeepMainElegant).GetMethod("InitializeComponent", AllInstance, Nothing, Type.EmptyTypes, Nothing).Invoke(W, Nothing)

        W.FileIsSaveAs = False
        W.recentFiles = New List(Of RecentFile)
        W.tabFormHash = New Dictionary(Of TabPage, FormMainNew)
        ModMain.MyMainForm = W
        W.Tag = "Trench test: "
        ModMain.MyInputVersion = ModMain.MyVersion
        Dim Dir As String = AppDomain.CurrentDomain.BaseDirectory
        If Not Dir.EndsWith("\") Then Dir = Dir & "\"
        ModMain.ParentDirectory = Dir
        ReDim Preserve MOD_SoilCodes.GeneralCodeModes(3)
        Dim GCM As New GeneralCodeMode
        GCM.SetDefault(MOD_SoilCodes.GeneralCodeModes)
        FRM_Reports.defaultTemplate = New ReportTemplate
        SetDefaultConcreteCodes()
        NewProjectData(W)
        Return W
    End Function

    ' CreateNewProject(DesignSections, True, False): the data reset of the start-up, no tab.
    ' The array is passed ByRef, so the one CreateNewProject leaves in the argument list is the
    ' project's array.
    Private Shared Sub NewProjectData(ByVal W As DeepMainElegant)
        Dim Args As Object() = New Object() {ModMain.DesignSections, True, False}
        GetType(DeepMainElegant).GetMethod("CreateNewProject", AllInstance).Invoke(W, Args)
        ModMain.DesignSections = CType(Args(0), MOD_DesignSections.DesignSection())
    End Sub

    ' The project file without the line that holds the save time (ResultsExist~ResultsFile~Time).
    Private Shared Function FileWithoutSaveTime(ByVal FileName As String) As String()
        Return IO.File.ReadAllLines(FileName).Where(Function(L) Not (L.StartsWith("False~~") Or L.StartsWith("True~"))).ToArray()
    End Function

    ' J2/J3: a project saved by SaveProject and opened again by OpenAFile gives back the same
    ' design sections, and saving the reopened project writes the same file.
    <Fact>
    Public Sub SaveProject_ThenOpenAFile_GivesBackTheSameDesignSections()
        Dim W As DeepMainElegant = BuildMainWindowBehindLicenceCheck()
        Dim F1 As String = IO.Path.Combine(IO.Path.GetTempPath(), "MainWindowTests_1.TR3D")
        Dim F2 As String = IO.Path.Combine(IO.Path.GetTempPath(), "MainWindowTests_2.TR3D")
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

            NewProjectData(W)
            Assert.Equal(0, ModMain.DesignSections.GetUpperBound(0))

            W.OpenAFile(F1)

            Assert.Equal(F1, ModMain.MyProjectFilename)
            Assert.Equal(Names, ModMain.DesignSections.Select(Function(D) D.Name).ToArray())
            Assert.Equal(StageCounts, ModMain.DesignSections.Select(Function(D) D.Stages.Length).ToArray())
            Assert.Equal(WallX, ModMain.DesignSections.Select(Function(D) D.MyWall(0).X).ToArray())
            Assert.Equal(1, ModMain.DesignSections(1).Stages(0).UndrainedAnalysis)
            Assert.True(ModMain.DesignSections(1).Stages(0).UseWallFRP)

            DeepMainElegant.WriteProjectFile(F2)
            Assert.Equal(FileWithoutSaveTime(F1), FileWithoutSaveTime(F2))
        Finally
            Try : IO.File.Delete(F1) : Catch : End Try
            Try : IO.File.Delete(F2) : Catch : End Try
            W.Dispose()
        End Try
    End Sub

    ' Commands: pressing a drawing command releases the one that was active, and the ribbon
    ' toggle and the tool button of both follow the command state.
    <Fact>
    Public Sub PushButton_PressesOneCommandAndReleasesTheOther()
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

End Class
