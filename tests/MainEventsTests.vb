Public Class MainEventsTests

    Public Sub New()
        TestUi.Start()
    End Sub

    Private Const AllInstance As Reflection.BindingFlags = Reflection.BindingFlags.Instance Or Reflection.BindingFlags.Public Or Reflection.BindingFlags.NonPublic

    ' The main window's only constructor runs the licence check, so the window is built without
    ' it: an uninitialised object, the Form base constructor, the designer code, then what the
    ' start-up sequence sets before a project can be used.
    Private Shared Function BuildMainWindowBehindLicenceCheck() As DeepMainElegant
        Dim W As DeepMainElegant = CType(Runtime.Serialization.FormatterServices.GetUninitializedObject(GetType(DeepMainElegant)), DeepMainElegant)
        GetType(Form).GetConstructor(Type.EmptyTypes).Invoke(W, Nothing)
        GetType(DeepMainElegant).GetMethod("InitializeComponent", AllInstance, Nothing, Type.EmptyTypes, Nothing).Invoke(W, Nothing)

        W.FileIsSaveAs = False
        W.recentFiles = New List(Of RecentFile)
        W.tabFormHash = New Dictionary(Of TabPage, FormMainNew)
        ModMain.MyMainForm = W
        ModMain.MyInputVersion = ModMain.MyVersion
        Dim Dir As String = AppDomain.CurrentDomain.BaseDirectory
        If Not Dir.EndsWith("\") Then Dir = Dir & "\"
        ModMain.ParentDirectory = Dir
        ReDim Preserve MOD_SoilCodes.GeneralCodeModes(3)
        Dim GCM As New GeneralCodeMode
        GCM.SetDefault(MOD_SoilCodes.GeneralCodeModes)
        SetDefaultConcreteCodes()
        Dim Args As Object() = New Object() {ModMain.DesignSections, True, False}
        GetType(DeepMainElegant).GetMethod("CreateNewProject", AllInstance).Invoke(W, Args)
        ModMain.DesignSections = CType(Args(0), MOD_DesignSections.DesignSection())
        ModMain.nDesignSection = 0
        ModMain.nWINDEX = 0
        ModMain.MyTabsAreUpdatingNow = False
        Return W
    End Function

    ' Runs the private handler Name of the window with the given sender and event arguments, as
    ' the control's event would.
    Private Shared Sub Raise(ByVal W As DeepMainElegant, ByVal Name As String, ByVal Sender As Object, ByVal E As EventArgs)
        GetType(DeepMainElegant).GetMethod(Name, AllInstance).Invoke(W, New Object() {Sender, E})
    End Sub

    ' Issue 18: a result toggle switches its DrawMyResults slot (moments, 8), an analysis-option
    ' toggle writes its design-section flag (Auto_SoikKo_Paratie), and Enter in a number box
    ' stores the typed value (allowable long-term crack width).
    <Fact>
    Public Sub RibbonControls_WriteTheFlagOrFieldTheyShow()
        Dim W As DeepMainElegant = BuildMainWindowBehindLicenceCheck()
        Dim OldSlot As Boolean = ModMain.DrawMyResults(8)
        Try
            ModMain.DrawMyResults(8) = False
            W.RBTN_Results_WallM.Pressed = True
            Raise(W, "RBTN_Results_WallM_Click", W.RBTN_Results_WallM, EventArgs.Empty)
            Assert.True(ModMain.DrawMyResults(8))

            ModMain.DesignSections(0).Auto_SoikKo_Paratie = False
            W.TOG_AdjustKoWithFR.Pressed = True
            Raise(W, "TOG_AdjustKoWithFR_Click", W.TOG_AdjustKoWithFR, EventArgs.Empty)
            Assert.True(ModMain.DesignSections(0).Auto_SoikKo_Paratie)

            ModMain.DesignSections(0).Crack_AllowWidth_LongTerm = 0.2
            W.TXT_CrackLongTerm.Text = "0.35"
            Raise(W, "TXT_CrackLongTerm_KeyDown", W.TXT_CrackLongTerm, New KeyEventArgs(Keys.Enter))
            Assert.Equal(0.35, ModMain.DesignSections(0).Crack_AllowWidth_LongTerm)
        Finally
            ModMain.DrawMyResults(8) = OldSlot
            W.Dispose()
        End Try
    End Sub

End Class
