''' <summary>
''' Tests begin behind the licence check: the main window's only constructor holds it (and ends in
''' ShowDialog), so the window is built without it, from an uninitialised object, the Form base
''' constructor and the designer code, then given what the start-up sequence sets. A new project
''' comes from the program's own File > New.
''' </summary>
Public Module TestProject
    Public Const AllInstance As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic
    Private Window As DeepMainElegant

    ''' <summary>The main window, built once behind the licence check and shown, with a new project of the unit system given (1 = US, 2 = metric).</summary>
    Public Function MainWindow(Optional ByVal UnitSystem As Integer = 1) As DeepMainElegant
        TestUi.Start()
        ' The start test's licence refusal closes the program's open windows.
        If Window Is Nothing OrElse Window.IsDisposed Then
            Window = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(DeepMainElegant)), DeepMainElegant)
            GetType(Form).GetConstructor(Type.EmptyTypes).Invoke(Window, Nothing)
            GetType(DeepMainElegant).GetMethod("InitializeComponent", AllInstance, Nothing, Type.EmptyTypes, Nothing).Invoke(Window, Nothing)
            ' The handler of the window's own event that its constructor wires.
            Dim Invalidate As Reflection.MethodInfo = GetType(DeepMainElegant).GetMethod("Me_Invalidate", AllInstance)
            AddHandler Window.Invalidated, Sub(s, e) Invalidate.Invoke(Window, New Object() {s, e})
            Window.FileIsSaveAs = False
            Window.recentFiles = New List(Of RecentFile)
            Window.tabFormHash = New Dictionary(Of TabPage, FormMainNew)
            Window.Tag = "Test: "
            ModMain.MyMainForm = Window
            ModMain.MyInputVersion = ModMain.MyVersion
            Dim Dir As String = IO.Path.GetDirectoryName(GetType(TestProject).Assembly.Location)
            If Not Dir.EndsWith("\") Then Dir = Dir & "\"
            ModMain.ParentDirectory = Dir
            ' The spring-model engine's folder beside the program, and the temporary files folders.
            MOD_PARATIE.PARATIE_FOLDER = Dir & "ParatieFiles\"
            ExamineTemporaryFileDirectory()
            ReDim Preserve MOD_SoilCodes.GeneralCodeModes(3)
            Dim GCM As New GeneralCodeMode
            GCM.SetDefault(MOD_SoilCodes.GeneralCodeModes)
            FRM_Reports.defaultTemplate = New ReportTemplate
            SetDefaultConcreteCodes()
            ' The user's temporary files folder, made at start-up (reports write their pieces there).
            Window.CheckFirstTime()
            ' The report texts that the start-up reads beside the program (Reports.initializeStrings),
            ' here from the build's Language folder.
            Dim Doc As New Xml.XmlDocument
            Doc.Load(IO.Path.Combine(Dir, "Language", "EnglishReport.xml"))
            Reports.strings = Doc.SelectSingleNode("Language/ReportStrings")
            Reports.sectionsStrings = Doc.SelectSingleNode("Language/SectionStrings")
            NewProject(UnitSystem)
            Window.Show()
            Application.DoEvents()
            Return Window
        End If
        NewProject(UnitSystem)
        Return Window
    End Function

    ''' <summary>File > New on the window, in the unit system given.</summary>
    Public Sub NewProject(Optional ByVal UnitSystem As Integer = 1)
        If Window Is Nothing OrElse Window.IsDisposed Then
            MainWindow(UnitSystem)
            Exit Sub
        End If
        ReDim ModMain.DesignSections(0)
        ModMain.DesignSections(0).ProjectInfo.UnitSystem = UnitSystem
        ModMain.nDesignSection = 0
        ModMain.nWINDEX = 0
        ModMain.MyTabsAreUpdatingNow = False
        ModMain.MyMainForm = Window
        Window.NewProject()
        ModMain.nDesignSection = 0
        Application.DoEvents()
    End Sub
End Module
