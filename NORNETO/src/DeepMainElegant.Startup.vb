' Builds and shows the main ribbon window. The constructor registers the drawing and design
' commands, loads recent files and languages, and settles the program folder. It then checks the
' license, builds a default project, opens any requested file, and syncs the ribbon, lists and
' tree to the first design section before showing the window modally. Most steps sit in their own
' Try block, so one failing step lets startup go on; license failures dispose the form and return
' before it is shown. State is shared through globals such as DesignSections, ParentDirectory and
' the Enable flags, so step order matters.
Imports CBIOS4NET_CLI
Imports NORNETO.MODprojectInfo
Imports NORNETO.MODsensitivity
Imports NORNETO.MOD_StrataEQ
Imports Microsoft.Office.Core
Imports Microsoft.Office.Interop
Imports System.IO
Imports System.Reflection
Imports System.Runtime.InteropServices
Imports Vintasoft.Barcode
Imports Vintasoft.Barcode.Symbologies
Imports NORNETO.MOD_LagginWall
Imports NORNETO.MOD_DeepEXcloud
Imports NORNETO.MOD_Substructures
Imports NORNETO.MOD_ecense
Imports MODELER
Imports NORNETO.ModalAnalysis

Partial Public Class DeepMainElegant
    Inherits Form

    Sub New(ByVal MyFileToOpen As String)
        FileIsSaveAs = False
        recentFiles = New List(Of RecentFile)

        Dim mResourceString As String = ""
        Dim mKeyResponse As Integer = 0

        ' The ribbon license key is set before InitializeComponent, which builds the ribbon
        ' controls.
        Elegant.Ui.RibbonLicenser.LicenseKey = "YOUR-ELEGANT-UI-LICENSE-KEY"
        Application.EnableVisualStyles()
        InitializeComponent()
        ' Stores this form in a global so other code can reach the main window.
        MyMainForm = Me

        ApplicationMenu1.RightPaneControl = recentDocumentControl

#Region "Initalize Commands"


#Region "Paint Commands"
        ' Each command is registered under a string name, together with the ribbon button that
        ' shows its state and the drawing tool it activates. Nothing is passed where a command has
        ' no button or no tool.
        DeepCommandManager.AddCommand(New DeepCommand("PushSelect", False, Nothing, Tool_select))
        DeepCommandManager.AddCommand(New DeepCommand("PushAddPrescribed", False, BTN_PrescribedConditions, Tool_DrawLine))
        DeepCommandManager.AddCommand(New DeepCommand("PushErase", False, Nothing, Tool_Erase))
        DeepCommandManager.AddCommand(New DeepCommand("PushSplit", False, Nothing, Tool_Split))


        DeepCommandManager.AddCommand(New DeepCommand("PushAddWall", False, Nothing, Nothing))
        DeepCommandManager.AddCommand(New DeepCommand("PushAddTieback", False, btnAddTieback, Tool_Tieback))
        DeepCommandManager.AddCommand(New DeepCommand("PushAddStrut", False, btnAddStrut, Tool_Strut))
        DeepCommandManager.AddCommand(New DeepCommand("PushAddRaker", False, btnAddRaker, Tool_Raker))
        DeepCommandManager.AddCommand(New DeepCommand("PushAddSlab", False, btnAddSlab, Tool_Slab))

        DeepCommandManager.AddCommand(New DeepCommand("PushAddFixity", False, btnAddFixity, Tool_FixedSupport))
        DeepCommandManager.AddCommand(New DeepCommand("PushAddSpring", False, btnAddSpring, Tool_Spring))
        DeepCommandManager.AddCommand(New DeepCommand("PushAddSurcharge", False, btnToolSurcharge, Tool_Surcharge))
        DeepCommandManager.AddCommand(New DeepCommand("PushAddPointLoad", False, btnToolPointLoad, Tool_PointLoad))

        DeepCommandManager.AddCommand(New DeepCommand("PushAddWallSurcharge", False, btnAddWallSurcharge, Tool_AddWallSurcharge))
        DeepCommandManager.AddCommand(New DeepCommand("PushAddWallLineLoad", False, btnAddWallLineLoad, Tool_AddWallLineLoad))

        DeepCommandManager.AddCommand(New DeepCommand("PushExcavate", False, btnToolExcavate2, Tool_Excavate))
        DeepCommandManager.AddCommand(New DeepCommand("PushBackfill", False, btnToolBackfill2, Tool_Backfill))

        DeepCommandManager.AddCommand(New DeepCommand("PushAutodesign", False, Nothing, Tool_AutoDesign))
        DeepCommandManager.AddCommand(New DeepCommand("PushAutoDesignGEO", False, TOG_AutoDes_GEO_TB, Nothing))

        DeepCommandManager.AddCommand(New DeepCommand("PushAddFooting", False, btnToolAddFooting, Tool_Footing))
        DeepCommandManager.AddCommand(New DeepCommand("PushAddBuilding", False, btnToolAddBldg, Tool_AddBldg))

        DeepCommandManager.AddCommand(New DeepCommand("ZoomMoveButton", False, ToolBarButton47N, Nothing))

#End Region


#Region "Moment Commands"
        DeepCommandManager.AddCommand(New DeepCommand("PushAddMoment", False, BTN_AddMomentLoad, Nothing))

#End Region
#Region "Design Commands"
        DeepCommandManager.AddCommand(New DeepCommand("PushDesignSupport", False, BTN_DES_Support, Tool_DES_Support))
        DeepCommandManager.AddCommand(New DeepCommand("PushDesignWall", False, TOG_AutoDesignWall, Nothing))
        DeepCommandManager.AddCommand(New DeepCommand("PushAddSoilNail", False, btnAddNail, Nothing))
#End Region
#Region "Substructure Commands"

        DeepCommandManager.AddCommand(New DeepCommand("PushAddLeftWall", False, TOG_AddLeftWallBeam, Nothing))
        DeepCommandManager.AddCommand(New DeepCommand("PushAddRightWall", False, TOG_AddRightWallbeam, Nothing))

#End Region
#Region "Add Soil Command"
        DeepCommandManager.AddCommand(New DeepCommand("PushAddSlopeRect", False, TOG_SLOPE_RECT, Nothing))
        DeepCommandManager.AddCommand(New DeepCommand("PushAddSlopeRadius", False, TOG_SLOPE_RADIUS_2P, Nothing))
        DeepCommandManager.AddCommand(New DeepCommand("PushAddSlopeRadiusSingle", False, TOG_SLOPE_Rsingle, Nothing))
        DeepCommandManager.AddCommand(New DeepCommand("PushAddSlopeCenter", False, TOG_Slope_PickCenter, Nothing))
        DeepCommandManager.AddCommand(New DeepCommand("PushDrawWater", False, TOG_DrawGWT, Nothing))
        DeepCommandManager.AddCommand(New DeepCommand("PushDrawCustomLayer", False, TOG_DrawCustomLayerLine, Nothing))
        DeepCommandManager.AddCommand(New DeepCommand("PushDrawCustomSlope", False, TOG_DrawUserSlope, Nothing))
        DeepCommandManager.AddCommand(New DeepCommand("PushAddSlopeBlock", False, TOG_SlopeDrawBlockPTS, Nothing))
        DeepCommandManager.AddCommand(New DeepCommand("PushDrawWaterPorePressureLine", False, TOG_DrawPorePressureLine, Nothing))

#End Region
#Region "Retaining Wall"
        DeepCommandManager.AddCommand(New DeepCommand("PushAddWaleBeam", False, btnAddWaleBeam, Nothing))
#End Region
#Region "Loading"
        DeepCommandManager.AddCommand(New DeepCommand("PushAddUniformAreaLoad", False, btnAddUniformAreaLoad, Nothing))
#End Region
#Region "Deep_Mix"
        DeepCommandManager.AddCommand(New DeepCommand("PushAddSoilNailGroup", False, btnAddNailGroup, Nothing))
        DeepCommandManager.AddCommand(New DeepCommand("PushAddSoilReinforcement", False, TOG_Draw_SoilReinforcement, Nothing))
        DeepCommandManager.AddCommand(New DeepCommand("PushAddSoilReinforcementGroup", False, TOG_DrawSoilReinforcementGroup, Nothing))
        DeepCommandManager.AddCommand(New DeepCommand("PushAddSoilNailingFace", False, btnDrawSoilNailFace, Nothing))
        DeepCommandManager.AddCommand(New DeepCommand("PushAddMSEWall", False, Tog_AddMSE, Nothing))

#End Region

#End Region

        ' Maps each tab page to the FormMainNew instance it hosts.
        tabFormHash = New Dictionary(Of TabPage, FormMainNew)

        Call ReadRecentFileList()

#Region "Initialize Localization modules"
        ' The language list is cleared and refilled from the localization module in id order.
        ' Further down, CurrentLanguage is selected from this list.
        listLanguages.Items.Clear()
        MOD_Localization.Lang.initialize()
        For Each lang As MOD_Localization.Lang.Language In MOD_Localization.Lang.GetLangaugesOrderedById()
            listLanguages.Items.Add(lang)
        Next

#End Region

        ' Fixes the culture to en-US, so numbers and dates are formatted and parsed the same way
        ' whatever the machine's regional settings are.
        My.Application.ChangeCulture("en-US")

        ' Tag holds the window title prefix with the running version. Further down it is joined
        ' with "New Project" or "DEMO PROJECT" to form Me.Text.
        Tag = "Trench 2024 (" & My.Application.Info.Version.ToString & "): "

        ' A single space passed as the file argument is treated the same as no file.
        If MyFileToOpen = " " Then MyFileToOpen = ""
        Try
            Ribbon1.Text = "Version: " & My.Application.Info.Version.ToString
            Ribbon1.Tag = "Version: " & My.Application.Info.Version.ToString
        Catch ex As Exception

        End Try

        Call MOD_DesignSections.ResetResultDataSeriesSettings(DrawResultsSettings, DrawMyResults, 75)
        MyInputVersion = MyVersion
        If VersionRelease = False Then
            ParentDirectory = CurDir("C")
            ' In non-release runs, the last three characters are cut from the current directory of
            ' drive C. For example, "C:\dev\bin" becomes "C:\dev\".
            ParentDirectory = ParentDirectory.Substring(0, ParentDirectory.Length - 3)
            SteelWorldTempFiles = ParentDirectory & "stlw\tempfiles\"
        End If

        If VersionRelease Then
            ' With cloud licensing, the cloud service wrapper is created here. If that throws, a
            ' message is shown and the form is closed.
            If DXremote.LicenseMode = LicenseModeEnum.CloudBased Then
                Try
                    DXremote.dcloud = New DeepExCloud.CloudServiceWrapper()
                Catch ex As Exception
                    MsgBox("Error connecting to server.", MsgBoxStyle.OkOnly, MyProgName & ":  Error Connecting to Server")
                    Me.Close()
                End Try
            End If
        End If
        If VersionRelease Then
            ' In release runs, the program folder is the folder of the running assembly. For
            ' example, "C:\Prog" gives temp files in "C:\Prog\stlw\tempfiles\".
            ParentDirectory = New FileInfo(Me.[GetType]().Assembly.Location).Directory.ToString
            SteelWorldTempFiles = ParentDirectory & "\stlw\tempfiles\"
        End If


        Dim mExtension As String
        Dim mTitle As String
        ' Appends a trailing backslash when missing, so every path built below from
        ' ParentDirectory can be plain concatenation. For example, "C:\Prog" becomes "C:\Prog\".
        mExtension = ParentDirectory.Substring(ParentDirectory.Length - 1, 1)
        If mExtension <> "\" Then ParentDirectory = ParentDirectory & "\"
        PARATIE_FOLDER = ParentDirectory & "ParatieFiles\"

        Dim UnauthMsg As String
        Dim legacyMsg As Boolean
        UnauthMsg = "Program not licensed. Program will close" & vbNewLine
        UnauthMsg = UnauthMsg & "Please visit www.vendor.example and purchase a license."

        Try
            If VersionRelease Then
                RibbonGroup7.Visible = False
            Else
                mExtension = ParentDirectory & "bin\"
            End If
        Catch ex As Exception

        End Try


#Region "Key Specifications"
        EnableLimitedVersion = False
        Dim mstatus As Boolean
#End Region
        ' Runs only after ParentDirectory and the temp file folder have their final values.
        Call ExamineTemporaryFileDirectory()

        Try
            ' Sizes GeneralCodeModes to four entries (indices 0 to 3), keeping existing ones,
            ' before the defaults are filled in.
            ReDim Preserve GeneralCodeModes(3)
            Dim GCM As New GeneralCodeMode
            Call GCM.SetDefault(GeneralCodeModes)
        Catch ex As Exception
        End Try


        '-------------------------------------
        If My.Computer.FileSystem.FileExists(ParentDirectory & "SKIPSWCHK.TXT") Then SKipSWCHK = True

        If VersionRelease Then
            AppLog.WriteMSG("Initialize PHelper")
            _protectionHelper = New ProtectionHelper(demoUPW)
            AppLog.WriteMSG("Check UB status")
            Dim counter As Integer
            Dim do_again As Boolean
            AppLog.WriteMSG("Check soils")
            ' If no license mode is set, cloud licensing is assumed and mKeyResponse stays 0.
            ' Otherwise mKeyResponse records the current mode.
            If DXremote.LicenseMode = LicenseModeEnum.None Then
                DXremote.LicenseMode = LicenseModeEnum.CloudBased
            Else
                mKeyResponse = DXremote.LicenseMode
            End If
            ' The check runs at most twice. The message passed to CheckSoilSpecial on the second
            ' pass depends on what the first pass found.
            For counter = 0 To 1
                do_again = False
                ' And binds tighter than Or, so this reads as SoftwareKey, or LocalUSB on the
                ' second pass only. A software key gets the format prompt on both passes.
                If mKeyResponse = LicenseModeEnum.SoftwareKey Or mKeyResponse = LicenseModeEnum.LocalUSB And counter = 1 Then
                    mResourceString = "Please select the correct format of your Licensing Method"
                    do_again = True
                End If
                If counter > 0 And do_again = False Then
                    ' On a second pass with no format prompt, the message becomes tempsMG23.
                    mResourceString = tempsMG23
                End If
                ' Holding Caps Lock clears the message before the check.
                If My.Computer.Keyboard.CapsLock = True Then mResourceString = ""
                mstatus = CheckSoilSpecial(mResourceString)

                ' For modes other than cloud, the message is replaced with "Other", so only the
                ' cloud path can reach the "Exit" test below.
                If DXremote.LicenseMode <> LicenseModeEnum.CloudBased Then mResourceString = "Other"
                If mResourceString = "Exit" Then
                    Me.Dispose()
                    Exit Sub
                End If
                If DXremote.LicenseMode = LicenseModeEnum.CloudBased Then
                    If mstatus = False Then
                        ' A cloud failure on the first pass keeps the unlicensed text as the
                        ' message for the second pass. A failure on the second pass ends startup.
                        If counter = 0 Then
                            mResourceString = UnauthMsg
                        Else
                            MsgBox(UnauthMsg, MsgBoxStyle.OkOnly, MyProgName & ":  License not found")
                            Me.Dispose()
                            Exit Sub
                        End If
                    Else
                        ' A successful check raises the loop variable, so Next takes it past 1 and
                        ' no second pass runs.
                        counter = counter + 1
                    End If
                Else
                    If USBkeyFound Then
                    Else
                        ' When no USB key is found, mKeyResponse is set to LocalUSB, so the second
                        ' pass shows the format prompt.
                        mResourceString = "Could Not Find Usb Key"
                        mKeyResponse = LicenseModeEnum.LocalUSB
                    End If
                End If
            Next
            ' After the loop, cloud mode needs a passing check. In other modes, the activation
            ' form is shown only when no USB key was found and Caps Lock is on.
            If DXremote.LicenseMode = LicenseModeEnum.CloudBased Then
                If Not mstatus Then
                    MsgBox(UnauthMsg, MsgBoxStyle.OkOnly, MyProgName & ":  License not found")
                    Me.Dispose()
                    Exit Sub
                End If
            Else
                If USBkeyFound = False And My.Computer.Keyboard.CapsLock = True Then
                    Dim frm As New FRM_ActivatePC_Guard

                    mstatus = frm.VALlicensed
                    If Not mstatus Then
                        frm.Dispose()
                        Me.Dispose()
                        Exit Sub
                    End If
                End If
            End If
        Else
            ' Non-release runs skip licensing and count as licensed.
            mstatus = True
        End If


        If DXremote.LicenseMode <> LicenseModeEnum.CloudBased Then

            ' Outside cloud mode, a failed check or general demo mode opens the activation form.
            ' If it is still not licensed, startup ends.
            If mstatus = False Or GeneralDemoMode Then
                Dim frm As New FRM_ActivatePC_Guard

                mstatus = frm.VALlicensed
                If mstatus = False Then frm.Dispose()
                If mstatus = False Then
                    MsgBox(UnauthMsg, MsgBoxStyle.OkOnly, "Warning: License not found")

                    Me.Dispose()
                    Exit Sub
                End If
            End If
        End If

        ' A licensed run enables all wall types and turns demo mode off. Otherwise legacyMsg
        ' chooses between the retaining-wall-only flags and demo mode.
        If mstatus = True Then
            Enable_AllWalls = True
            VersionDemo = False
            Enable_RT_WallOnly = False
        Else
            If legacyMsg Then
                Enable_AllWalls = False
                VersionDemo = False
                Enable_RT_WallOnly = True
            Else
                VersionDemo = True
                Enable_AllWalls = False
                Enable_RT_WallOnly = False
            End If

        End If

        Try
            FRM_Reports.defaultTemplate = New ReportTemplate
        Catch ex As Exception
        End Try


        Try
            ' Math.Max keeps a negative LangNumber from reaching the warnings, so -1 becomes
            ' language 0.
            Call MOD_Warnings.SetStandardWarnings(StandardWarnings, GeneralInfo.UnitSystem, UnitConvert, Math.Max(LangNumber, 0))
        Catch ex As Exception
        End Try


        Try
            ' If CheckOtherInstance reports another running instance, this form closes and startup
            ' stops.
            If CheckOtherInstance() Then
                Me.Close()
                Exit Sub
            End If
        Catch ex As Exception
        End Try


        ' Concrete codes are set before the default project is created.
        Call SetDefaultConcreteCodes()

        Try
            ' A default project is created first, so DesignSections holds data even if the default
            ' file or the user file fails to load.
            ' The default project takes the unit system of the program settings.
            settingsPath = ParentDirectory & "TXTdata\Default.xml"
            ' The array is resized to exactly one section, keeping element 0, so its unit system
            ' can be set before CreateNewProject.
            ReDim Preserve DesignSections(0)
            DesignSections(0).ProjectInfo.UnitSystem = ReadSettingsUnitSystem()
            Call CreateNewProject(DesignSections, True, False)
        Catch ex As Exception
            MsgBox("Error generating default project" & vbNewLine & ex.ToString, MsgBoxStyle.OkOnly, "Trench: Initializing Error")
        End Try

        Try
            Call OpenDefault_PARATIElocation()
        Catch ex As Exception
            MsgBox("Error opening default location", MsgBoxStyle.OkOnly, "Trench: Initializing Error")
        End Try

        Dim mFirstTimeOpen As Boolean
        Try
            ' If the first-run check throws, the run is treated as not the first.
            mFirstTimeOpen = CheckFirstTime()
        Catch ex As Exception
            mFirstTimeOpen = False
        End Try

        If VersionDemo = False Then
            If MyFileToOpen = "" Then
                Try
                    ' Loads the Default.TR3D template as the starting project. The filename is
                    ' then cleared, so the loaded template is not tied to a path and the title
                    ' reads New Project. Demo runs skip this.
                    mTitle = ParentDirectory & "TXTdata\Default.TR3D"
                    OpenAFile(mTitle)
                    MyFileToOpen = ""
                    MyProjectFilename = ""
                    Me.Text = Me.Tag.ToString & "New Project"

                Catch ex As Exception
                End Try
            End If
        Else
            Me.Text = Me.Tag.ToString & "DEMO PROJECT"
            Me.Text = Me.Tag.ToString & "DEMO PROJECT"
        End If


        Try

            settingsPath = ParentDirectory & "TXTdata\Default.xml"
            ' Reads the default company settings, then copies company and engineer into the first
            ' design section.
            OpenDefaultCompany(DesignSections, False)

            DesignSections(0).MyInfo.Company = DefaultCompany
            DesignSections(0).MyInfo.Engineer = DefaultEngineer
            If MyFileToOpen = "" Then
                ' Code settings are pushed only when no file was requested and exactly one design
                ' section exists (upper bound 0).
                If UseCodeMode And DesignSections.GetUpperBound(0) = 0 Then
                    Call GeneralCodeModes(0).PassCodeSettings(DesignSections, True, GeneralCodeModes(CodeModeIndex))
                End If
            End If
        Catch ex As Exception
            MsgBox("Error opening default company" & vbNewLine & ex.ToString, MsgBoxStyle.OkOnly, "Trench: Initializing Error")
        End Try

        ' Automatic update check, every number of days kept in TXTdata\LASTUPDATE.txt.
        Try
            Dim CheckDays As Double
            Dim LastCheckDate As Date
            If Auto_CheckUpdate(CheckDays, LastCheckDate) Then
                Dim wwwAD As String = ""
                Dim sameEdition As Boolean = False
                If Check_Update(MyProgName, wwwAD, sameEdition) And sameEdition Then Download_Update(wwwAD, True)
                UpdateCheck_File(CheckDays, Today)
            End If
        Catch ex As Exception
        End Try


        '----------------------------------
        If MyFileToOpen <> "" And VersionRelease = True Then
            Try
                ' If the requested file fails to open, a new default project is created, with True
                ' as the third argument, so the rest of startup still has data.
                Call OpenAFile(MyFileToOpen)
            Catch ex As Exception
                mExtension = "The Trench data file can not be opened." & vbNewLine
                mExtension = mExtension & "Default project data will be used."
                MsgBox(mExtension, MsgBoxStyle.OkOnly, "Trench: Error Opening File")
                Call CreateNewProject(DesignSections, True, True)
            End Try
        End If
        '-----------------------------------

        Try
            ' Selects the first design section. The same selection is repeated after later
            ' updates, which may change the list.
            LST_Sections.SelectedIndices.Clear()
            LST_Sections.SelectedIndices.Add(0)
        Catch ex As Exception

        End Try

        MyInputVersion = MyVersion

        Try
            Me.Update()

        Catch ex As Exception

        End Try

        Try
            Call UpdateShowButtons()
        Catch ex As Exception

        End Try

        Try
            ' Refills the design section list from DesignSections.
            Call Update_DesignSectionElegant(LST_Sections, listDesignSections, DesignSections)
        Catch ex As Exception

        End Try


        Try
            Call Update_BoringListElegant(ListBoringDS, Borings)
            ' BoringIndex counts from 1 and the list counts from 0. For example, BoringIndex 1
            ' selects list item 0.
            ListBoringDS.SelectedIndex = DesignSections(0).BoringIndex - 1
        Catch ex As Exception

        End Try

        ' Slope stability items follow EnableSlopeItems. When they are enabled, the slope ribbon
        ' is enabled as well.
        If EnableSlopeItems = False Then
            Call EnableSlopeStabItems(False)
        Else
            RibbonSlope.Enabled = True
            Call EnableSlopeStabItems(True)
        End If

        Try
            ' Loads the first stage of the first design section into the controls.
            Call UpdateNewGUIdesignSection(DesignSections(0), DesignSections(0).Stages(0))
        Catch ex As Exception

        End Try

        EnableHelicalAnchors = True
        ' Non-release runs show extra ribbon buttons and groups that release runs leave hidden.
        If VersionRelease = False Then
            Enable_RT_Wall = True
            BTN_Helical.Visible = True
            RibbonGroup48.Visible = True ' "Helical"
            RBTN_Results_GlobalContours.Visible = True
            RBTN_Results_GlobalSlices.Visible = True
            RBTN_Results_Global.Visible = True
            BTN_CustomLayers.Visible = True
            RBTN_SlopeShowALL.Visible = True
            TOG_DrawPorePressureLine.Visible = True
        End If
        BTN_Helical.Visible = True
        Try
            ' Rebuilds the whole tree before selected nodes are removed further down.
            Call Update_TreeALL(TREE_ALL, True, 0, False)
        Catch ex As Exception

        End Try

        Try

            LST_Sections.SelectedIndices.Clear()
            LST_Sections.SelectedIndices.Add(0)
        Catch ex As Exception

        End Try

        ' The capacity toggles start from the saved display settings.
        TOG_ShowMcap.Pressed = Show_CapacityM
        TOG_ShowVcap.Pressed = Show_CapacityV

        WindowState = FormWindowState.Normal

        ' CInt rounds to the nearest integer, with halves going to the even value. For example,
        ' 12.5 gives 12.
        Transparent_HScrollBar1.Value = CInt(ShowTransparentLevel)

        Try
            Dim k As Integer
            LST_Sections.Select()
            LST_Sections.SelectedIndices.Clear()
            LST_Sections.SelectedIndices.Add(0)
            ' Checks one CHK_UseWall item per wall of the first section. For example, two walls
            ' check items 0 and 1.
            For k = 0 To DesignSections(0).MyWall.GetUpperBound(0)
                CHK_UseWall.SetItemCheckState(k, CheckState.Checked)
            Next
            CHK_UseWall.SelectedIndex = 0

        Catch ex As Exception

        End Try

        ' Attaches key-up handling to each top-level control on the form.
        For Each ctl As Windows.Forms.Control In Me.Controls
            addEventsKeyUp(ctl)
        Next
        listLanguages.SelectedItem = CurrentLanguage
        Call ResetResultDataSeriesSettingsLanguage(DrawResultsSettings, LangNumber)
        Ribbon_SLP_Draw.Enabled = True
        Ribbon_SlopeCode.Enabled = False
        If Enable3Ditems = False Then
            Try
                ' Node 9 goes first, then child 6 of node 5 before child 5, so each removal leaves
                ' the remaining indices pointing at the intended nodes.
                TREE_ALL.Nodes.RemoveAt(9)
                TREE_ALL.Nodes(5).Nodes(6).Remove()
                TREE_ALL.Nodes(5).Nodes(5).Remove()

            Catch ex As Exception

            End Try
        End If
        If EnableHelicalAnchors = False Then
            Try
                TREE_ALL.Nodes(5).Nodes(3).Remove()

            Catch ex As Exception

            End Try
        End If
        Try
            ' Child 3 of node 8 is removed whatever the flags are.
            TREE_ALL.Nodes(8).Nodes(3).Remove()
        Catch ex As Exception

        End Try

        ' Opens on the first ribbon tab, and sets the flag asking for a general tree update.
        Ribbon1.CurrentTabPage = RibbonTabPage1
        UpdateGenTreeNow = True
        ' When MSE is off, the soil reinforcement split and the MSE tab are hidden. In release
        ' runs, the soil nail face button is hidden as well.
        If EnableMSE = False Then
            SPLT_SoilReinforcement.Visible = False
            RibbonTabPageMSE.Visible = False
            If VersionRelease Then btnDrawSoilNailFace.Visible = False
        End If

        ' Non-release runs turn on piles and custom user graphs. Release runs hide the user graphs
        ' group.
        If VersionRelease = False Then
            EnablePiles = True
            EnableCustomUserGraphs = True
            Group_UserGraphs.Visible = True
        End If

        If VersionRelease Then Group_UserGraphs.Visible = False
        ' Limits the ribbon to trench stability items, then turns on trench mode.
        Call EnableOnlyTrenchStabilityItems()
        EnableTrench = True
        ' Turns on result series 35 and 36.
        DrawMyResults(35) = True
        DrawMyResults(36) = True
        Show_KpKaValues = False

        ' AutoSaveTime is in minutes (as in autosaveTimer_Tick) and the timer interval is in
        ' milliseconds. For example, 10 becomes 600000.
        autosaveTimer.Interval = AutoSaveTime * 60 * 1000
        ' The autosave timer runs only when AutoSave is set.
        autosaveTimer.Enabled = AutoSave
        Me.Focus()

        ' Shows the form modally from inside the constructor. New returns only after the window
        ' closes, and early exits above return without showing it.
        ShowDialog()
    End Sub
End Class
