Partial Public Class DeepMainElegant

#Region "Fields and enumerations"

    ''' <summary>When True, the next SaveProject asks for a file name even if the project has one.</summary>
    Public FileIsSaveAs As Boolean
    ''' <summary>Recently opened project files, oldest first (recent_files.txt beside the executable).</summary>
    Public recentFiles As List(Of RecentFile)
    ''' <summary>
    ''' Program settings file (TXTdata\Default.xml). Shared, so that ModMain.ReadSettingsFromFile
    ''' reads the same path the start-up sequence sets.
    ''' </summary>
    Public Shared settingsPath As String

    ''' <summary>
    ''' Slots of DrawMyResults switched by the result buttons. The flow-net slots are those the
    ''' drawing code reads (FormMainNew.DrawProject.vb, MODwater.HeadPressureShading.vb): 11 total head, 12 pore pressure,
    ''' 15 FS on total vertical stress, 16 FS on effective vertical stress, 17 uplift FS; the
    ''' stage time (start, end, duration) is slot 22 (ModMain.DrawResults.vb, Draw_StageTime) and the
    ''' cost estimate box slot 21 (ModMain.DrawResults.vb, DRAW_COST_ESTIMATION). The
    ''' global-result and global-contour switches use the slope slots (ModMain.DrawResults.vb, ModMain.ResultsVerticalStressPrinting.vb):
    ''' 18 critical slip surface and its FS, 19 FS shading and grid over all trial centres.
    ''' </summary>
    Public Enum ResultType As Integer
        Head = 11
        Press = 12
        SVsurfT = 15
        SVsurfE = 16
        FS = 17
        ShowCostTime = 22
        ShowCost = 21
        ShowGlobalResults = 18
        ShowGlobalContours = 19
    End Enum

    ''' <summary>Option pages of FRM_QuickCalcOptions (its OptionSelect argument).</summary>
    Public Enum calculationToPerform As Integer
        NL = 11         ' non-linear (Paratie) analysis options
        FricAngle = 12  ' Caquot wall friction options
        SCode = 15      ' soil code (design approach) options
    End Enum

    ''' <summary>Option pages of FRM_QuickCalcOptions opened from the slope ribbon.</summary>
    Public Enum KEYPAD_ID As Integer
        SELECT_SOIL_SLOPE = 18   ' slope stability design approach (the section index is used as passed)
        EDIT_CUSTOMLAYERS = 23   ' custom soil layer lines
    End Enum

#End Region

#Region "Views"

    ''' <summary>
    ''' Redraws every open design-section view after an option or a result switch changed.
    ''' </summary>
    Public Sub refreshViews()
        If tabFormHash Is Nothing Then Exit Sub
        For Each f As FormMainNew In tabFormHash.Values
            Try
                DesignSections(f.nSectionCur).UpdateBitmapsNow = True
            Catch ex As Exception
            End Try
            Try
                f.Invalidate()
            Catch ex As Exception
            End Try
        Next
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Sets the icon of each row of the design-section list: image 0 for a section that is not
    ''' calculated, image 1 for a calculated one, image 2 for a section linked to another one
    ''' (where the image list holds that many images).
    ''' </summary>
    Public Sub updateSectionListImages()
        Try
            If LST_Sections.SmallImageList Is Nothing Then LST_Sections.SmallImageList = SectionImages
            Dim nImg As Integer = SectionImages.Images.Count
            If nImg = 0 Then Exit Sub
            Dim i As Integer
            For i = 0 To Math.Min(LST_Sections.Items.Count - 1, DesignSections.GetUpperBound(0))
                Dim k As Integer = 0
                If DesignSections(i).IsCalculated Then k = 1
                If DesignSections(i).LinkToDesignSection And DesignSections(i).LinkIndex >= 0 Then k = 2
                LST_Sections.Items(i).ImageIndex = Math.Min(k, nImg - 1)
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Keeps the wall check list in step with the walls of the section: one item per wall, named
    ''' after it. Items that exist keep their check state and the selected wall stays selected;
    ''' items of new walls are checked, items of removed walls are dropped.
    ''' </summary>
    Friend Sub UPDATE_CHK_UseWALL(ByRef MyW() As Wall)
        Dim i, n As Integer
        If MyW Is Nothing Then Exit Sub
        n = MyW.GetUpperBound(0)
        Dim Sel As Integer = CHK_UseWall.SelectedIndex
        Do While CHK_UseWall.Items.Count > n + 1
            CHK_UseWall.Items.RemoveAt(CHK_UseWall.Items.Count - 1)
        Loop
        For i = 0 To n
            Dim sName As String = MyW(i).Name
            If sName Is Nothing OrElse sName.Trim = "" Then
                If LangNumber = 1 Then sName = "Paratia " & (i + 1) Else sName = "Wall " & (i + 1)
            End If
            If i < CHK_UseWall.Items.Count Then
                If CStr(CHK_UseWall.Items(i)) <> sName Then CHK_UseWall.Items(i) = sName
            Else
                CHK_UseWall.Items.Add(sName, CheckState.Checked)
            End If
        Next
        If Sel < 0 Or Sel > n Then Sel = 0
        If CHK_UseWall.Items.Count > 0 And CHK_UseWall.SelectedIndex <> Sel Then CHK_UseWall.SelectedIndex = Sel
    End Sub

    ''' <summary>
    ''' Makes sure the current design section has an open view (tab) before a diagram that
    ''' relies on it is shown; an existing tab is selected, otherwise one is opened.
    ''' </summary>
    Public Sub CheckStageChild()
        If tabFormHash Is Nothing Then tabFormHash = New Dictionary(Of TabPage, FormMainNew)
        For Each kv As KeyValuePair(Of TabPage, FormMainNew) In tabFormHash
            If kv.Value.nSectionCur = nDesignSection Then
                TabControlDesignSection.SelectTab(kv.Key)
                Exit Sub
            End If
        Next
        newDesignSectionView(nDesignSection)
    End Sub

    ''' <summary>
    ''' Called by the 3-D wizard when OK hides it: the main window takes the focus back and the
    ''' model tree and views are refreshed once the wizard has generated the model.
    ''' </summary>
    Public Sub finishWizard3D(ByVal Wizard As Form)
        Try
            If Wizard IsNot Nothing Then Wizard.Hide()
            Me.Activate()
        Catch ex As Exception
        End Try
        UpdateGenTreeNow = True
        UpdateTreeAll = True
        refreshViews()
    End Sub

    ''' <summary>File > Print: prints the design-section view of the selected tab.</summary>
    Private Sub Print()
        Dim oTab As TabPage = TabControlDesignSection.SelectedTab
        If oTab Is Nothing OrElse tabFormHash Is Nothing OrElse Not tabFormHash.ContainsKey(oTab) Then Exit Sub
        Try
            tabFormHash(oTab).PrintMy1()
        Catch ex As Exception
            MsgBox("The view could not be printed:" & vbNewLine & ex.Message, MsgBoxStyle.OkOnly, "Trench: Print")
        End Try
    End Sub

#End Region

#Region "Start-up helpers"

    ''' <summary>True if another instance of this program is already running.</summary>
    Public Function CheckOtherInstance() As Boolean
        Dim Cur As Process = Process.GetCurrentProcess()
        For Each p As Process In Process.GetProcessesByName(Cur.ProcessName)
            If p.Id <> Cur.Id Then Return True
        Next
        Return False
    End Function

    ''' <summary>
    ''' True on the first start of this program version for the current user. A marker file for
    ''' the version is written in the user's temporary files folder, so later starts return False.
    ''' </summary>
    Public Function CheckFirstTime() As Boolean
        Dim Folder As String = GetDeepEXDocumentsFolder()
        If Not Folder.EndsWith("\") Then Folder = Folder & "\"
        Folder = Folder & TemporaryFilesDirectory
        Dim Marker As String = Folder & "FirstRun_" & MyVersion.ToString(Globalization.CultureInfo.InvariantCulture) & ".txt"
        If IO.File.Exists(Marker) Then Return False
        If Not IO.Directory.Exists(Folder) Then IO.Directory.CreateDirectory(Folder)
        IO.File.WriteAllText(Marker, Now.ToString(Globalization.CultureInfo.InvariantCulture))
        Return True
    End Function

    ''' <summary>Attaches the main-window KeyUp handler to a control and all its children.</summary>
    Public Sub addEventsKeyUp(ByRef ctl As Control)
        If ctl Is Nothing Then Exit Sub
        AddHandler ctl.KeyUp, AddressOf Main_KeyUp
        For Each child As Control In ctl.Controls
            addEventsKeyUp(child)
        Next
    End Sub

    ''' <summary>Escape releases the active drawing command and discards the clicks made so far.</summary>
    Private Sub Main_KeyUp(ByVal sender As Object, ByVal e As KeyEventArgs)
        If e.KeyCode = Keys.Escape Then
            SetPushButtonsTo(False)
            ResetClicks = True
            refreshViews()
        End If
    End Sub

    ''' <summary>
    ''' In the trench-only edition (MOD_SlurryTrench.EnableOnlyTrench) the surface bench and slope
    ''' commands are removed from the ribbon, as FormMainNew.DeactivateTrenchMenuItems removes them
    ''' from the view's menus.
    ''' </summary>
    Public Sub EnableOnlyTrenchStabilityItems()
        If Not MOD_SlurryTrench.EnableOnlyTrench Then Exit Sub
        Try
            RBTM_Surface_LeftBench.Visible = False
            RBTM_Surface_LeftSlope.Visible = False
            RBTM_Surface_RightBench.Visible = False
            RBTM_Surface_RightSlope.Visible = False
        Catch ex As Exception
        End Try
    End Sub

#End Region

#Region "Project files"

    Private Const ProjectFileFilter As String = "Trench project (*.TR3D)|*.TR3D|All files (*.*)|*.*"

    ''' <summary>File > New: a fresh project with one default design section.</summary>
    Public Sub NewProject()
        If tabFormHash Is Nothing Then tabFormHash = New Dictionary(Of TabPage, FormMainNew)
        CloseAllSectionViews()
        CreateNewProject(DesignSections, False, True)
        ' A new project holds no results.
        IsCalculated = False
        MyProjectFilename = ""
        Me.Text = Me.Tag & "New Project"
        UpdateMainWindowAfterLoad()
    End Sub

    ''' <summary>File > Open: asks for a project file and opens it; a file that cannot be read gets the program's message.</summary>
    Public Sub OpenProject()
        Try
            OpenAFile("")
        Catch ex As Exception
            MsgBox("The Trench data file can not be opened." & vbNewLine & ex.Message, MsgBoxStyle.OkOnly, "Trench: Error Opening File")
        End Try
    End Sub

    ''' <summary>
    ''' Opens a project file. An empty name shows the open dialog (OpenFileDialog1, whose folder
    ''' callers may have set). A file that cannot be read raises an exception to the caller.
    ''' </summary>
    Public Sub OpenAFile(ByVal FileName As String)
        Dim FromDialog As Boolean = False
        If FileName Is Nothing OrElse FileName.Trim = "" Then
            OpenFileDialog1.Filter = ProjectFileFilter
            OpenFileDialog1.CheckFileExists = True
            If OpenFileDialog1.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            FileName = OpenFileDialog1.FileName
            FromDialog = True
        End If
        If Not IO.File.Exists(FileName) Then
            Throw New IO.FileNotFoundException("Project file not found", FileName)
        End If

        FileIsBeingOpened = True
        Try
            ReadProjectFile(FileName)
        Finally
            FileIsBeingOpened = False
            MyInputVersion = MyVersion
        End Try

        MyProjectFilename = FileName
        Me.Text = Me.Tag & FileName
        If FromDialog Then
            AddRecentFile(FileName)
            SaveRecentFileList()
        End If
        If tabFormHash Is Nothing Then tabFormHash = New Dictionary(Of TabPage, FormMainNew)
        CloseAllSectionViews()
        nDesignSection = 0
        newDesignSectionView(0)
        UpdateMainWindowAfterLoad()
    End Sub

    ''' <summary>
    ''' Reads a project file into DesignSections and the global data. The first line holds the
    ''' file version; files from version 8 hold the whole project, older files one section.
    ''' </summary>
    Friend Shared Sub ReadProjectFile(ByVal FileName As String)
        Dim Text As String = FileToString(FileName, FreeFile())
        If Text Is Nothing Then Throw New IO.InvalidDataException("The project file is empty: " & FileName)
        Dim n As Integer = Text.IndexOf(vbCrLf)
        If n <= 0 Then Throw New IO.InvalidDataException("The project file has no version line: " & FileName)
        Dim VerS As String = Text.Substring(0, n).Trim
        Dim MyVER As Double = Val(VerS.Replace(",", "."))
        If MyVER <= 0 Then Throw New IO.InvalidDataException("Unknown project file version: " & VerS)
        n = n + 2
        Dim CharsInFile As String = CStr(Text.Length - 1)
        Dim DIVchar As String = "~"
        If MyVER <= 5.14 Then DIVchar = ","
        MyInputVersion = MyVER
        If MyVER >= 8 Then
            Dim ResultsExistB As Boolean
            Dim ResultsFileS As String = ""
            Dim TimeSaved As String = ""
            StringToDesignSectionFromVersions8(DesignSections, GeneralInfo, Text, CharsInFile, MyVER, n, DIVchar, ResultsExistB, ResultsFileS, TimeSaved)
        Else
            ReDim Preserve DesignSections(0)
            StringToDesignSectionFromVersions7(DesignSections(0), Text, CharsInFile, MyVER, n, DIVchar)
        End If
    End Sub

    ''' <summary>
    ''' Writes the whole project (current file format) to FileName through the project writer.
    ''' </summary>
    Friend Shared Sub WriteProjectFile(ByVal FileName As String)
        Dim nF As Integer = FreeFile()
        FileOpen(nF, FileName, OpenMode.Output)
        Try
            GetMyInputToText_V8(MyVersion, DesignSections, GeneralInfo, False, "", Now.ToString(Globalization.CultureInfo.InvariantCulture), nF)
        Finally
            FileClose(nF)
        End Try
    End Sub

    ''' <summary>
    ''' Saves the project under its file name; without a name (or after Save As) the save dialog
    ''' asks for one first. Also called by the autosave timer.
    ''' </summary>
    Public Sub SaveProject()
        Dim FileName As String = MyProjectFilename
        If FileIsSaveAs Or FileName Is Nothing OrElse FileName = "" Then
            SaveFileDialog1.Filter = ProjectFileFilter
            SaveFileDialog1.DefaultExt = "TR3D"
            SaveFileDialog1.AddExtension = True
            SaveFileDialog1.OverwritePrompt = True
            If MyProjectFilename <> "" Then SaveFileDialog1.FileName = MyProjectFilename
            If SaveFileDialog1.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
            FileName = SaveFileDialog1.FileName
        End If
        Try
            WriteProjectFile(FileName)
        Catch ex As Exception
            MsgBox("The project could not be saved:" & vbNewLine & FileName & vbNewLine & ex.Message, MsgBoxStyle.OkOnly, "Trench: Error Saving File")
            Exit Sub
        End Try
        MyProjectFilename = FileName
        Me.Text = Me.Tag & FileName
        AddRecentFile(FileName)
        SaveRecentFileList()
    End Sub

    ''' <summary>File > Save as: always asks for a file name.</summary>
    Public Sub SaveProjectAs()
        FileIsSaveAs = True
        Try
            SaveProject()
        Finally
            FileIsSaveAs = False
        End Try
    End Sub

    Public Sub SaveProjectAsVersion2007()
        SaveCurrentSectionAsOldVersion("Save as 2007 version")
    End Sub

    Public Sub SaveProjectAsVersion2006()
        SaveCurrentSectionAsOldVersion("Save as 2006 version")
    End Sub

    ''' <summary>
    ''' Older releases read one design section per file in the version-7.1 record, so the current
    ''' section (its parent when linked) is written with GetMyInputToText_V7_1. The writer renames
    ''' the section it is given and cuts its walls to one slab, so it gets a copy of the section and its walls.
    ''' </summary>
    Private Sub SaveCurrentSectionAsOldVersion(ByVal DialogTitle As String)
        SaveFileDialog2.Filter = ProjectFileFilter
        SaveFileDialog2.DefaultExt = "TR3D"
        SaveFileDialog2.AddExtension = True
        SaveFileDialog2.OverwritePrompt = True
        SaveFileDialog2.Title = DialogTitle
        If SaveFileDialog2.ShowDialog(Me) <> DialogResult.OK Then Exit Sub
        Dim nDS As Integer = GetMyDSparent(DesignSections, nDesignSection)
        Dim DScopy As DesignSection = DesignSections(nDS)
        DScopy.MyWall = CType(DScopy.MyWall.Clone(), Wall())
        Try
            IO.File.WriteAllText(SaveFileDialog2.FileName, GetMyInputToText_V7_1(7.1, DScopy))
        Catch ex As Exception
            MsgBox("The file could not be saved:" & vbNewLine & SaveFileDialog2.FileName & vbNewLine & ex.Message, MsgBoxStyle.OkOnly, "Trench: Error Saving File")
        End Try
    End Sub

    ''' <summary>Closes every design-section tab.</summary>
    Private Sub CloseAllSectionViews()
        For Each oTab As TabPage In New List(Of TabPage)(tabFormHash.Keys)
            Try
                TabControlDesignSection.TabPages.Remove(oTab)
                oTab.Dispose()
            Catch ex As Exception
            End Try
        Next
        tabFormHash.Clear()
    End Sub

    ''' <summary>Refills the lists, ribbon, tree and views from the data just loaded.</summary>
    Private Sub UpdateMainWindowAfterLoad()
        Try
            Update_DesignSectionElegant(LST_Sections, listDesignSections, DesignSections)
        Catch ex As Exception
        End Try
        Try
            Update_BoringListElegant(ListBoringDS, Borings)
            ListBoringDS.SelectedIndex = DesignSections(0).BoringIndex - 1
        Catch ex As Exception
        End Try
        Try
            UpdateLoadCombList(LoadCombinations, CBX_LoadCombs)
        Catch ex As Exception
        End Try
        Try
            UPDATE_CHK_UseWALL(DesignSections(0).MyWall)
        Catch ex As Exception
        End Try
        Try
            UpdateNewGUIdesignSection(DesignSections(0), DesignSections(0).Stages(0))
        Catch ex As Exception
        End Try
        Try
            Update_TreeALL(TREE_ALL, True, 0, True)
        Catch ex As Exception
        End Try
        updateSectionListImages()
        refreshViews()
    End Sub

#End Region

#Region "Legacy option workers called by the ribbon"

    ''' <summary>
    ''' Applies option nB of Update_Calc_CommandNewDS to the current design section (its parent
    ''' when linked) the way the ribbon handlers do: the user chooses current stage or all stages,
    ''' and each checked wall of a two-wall section gets its own call.
    ''' </summary>
    Private Sub ApplyStageOptionToCheckedWalls(ByVal nB As Integer, ByVal VALID As Boolean)
        Dim nWallParent As Integer
        Try
            nWallParent = GetMyDSparent(DesignSections, nDesignSection)
            Dim sCurrStage As Integer = DesignSections(nDesignSection).StageCur
            Dim CurWall As Integer = Math.Max(CHK_UseWall.SelectedIndex, 0)
            Dim sMSG As String = "Would you like to apply this change to all stages?"
            Dim sMSG_Title As String = "Trench: Warning"
            If LangNumber = 1 Then
                sMSG = "Si desidera applicare la modifica a tutte le fasi?"
                sMSG_Title = "ParatiePlus: Avviso"
            End If
            Dim FutureStages As Boolean = False
            If MsgBox(sMSG, MsgBoxStyle.YesNo, sMSG_Title) = MsgBoxResult.Yes Then FutureStages = True
            If CHK_UseWall.Items.Count > 1 Then
                If CHK_UseWall.GetItemCheckState(0) = CheckState.Checked And CHK_UseWall.GetItemCheckState(1) = CheckState.Checked Then CurWall = 2
            End If
            If DesignSections(nWallParent).MyWall.GetUpperBound(0) > 0 Then
                If CHK_UseWall.GetItemCheckState(0) = CheckState.Checked Then
                    Update_Calc_CommandNewDS(DesignSections(nWallParent), sCurrStage, nB, VALID, 0, FutureStages, False, 0, 0)
                End If
                If CHK_UseWall.GetItemCheckState(1) = CheckState.Checked Then
                    Update_Calc_CommandNewDS(DesignSections(nWallParent), sCurrStage, nB, VALID, 1, FutureStages, False, 1, 0)
                End If
            Else
                Update_Calc_CommandNewDS(DesignSections(nWallParent), sCurrStage, nB, VALID, CurWall, FutureStages, False, 0, 0)
            End If
            Update_GenTreeStageAssumptions(nWallParent, sCurrStage, DesignSections, TREE_ALL)
        Catch ex As Exception
        End Try
        ExamineAllLinks(nWallParent, DesignSections)
    End Sub

    ''' <summary>
    ''' Applies a side-specific option (side 0 = first wall/Stages, 1 = second wall/StagesR) to
    ''' the current stage, or to all stages when asked.
    ''' </summary>
    Private Sub ApplyStageOptionToSide(ByVal nB As Integer, ByVal VALID As Boolean, ByVal Side As Integer, ByVal ApplyAllStages As Boolean)
        Dim nWallParent As Integer
        Try
            nWallParent = GetMyDSparent(DesignSections, nDesignSection)
            Dim sCurrStage As Integer = DesignSections(nDesignSection).StageCur
            Update_Calc_CommandNewDS(DesignSections(nWallParent), sCurrStage, nB, VALID, Side, ApplyAllStages, False, Side, 0)
            Update_GenTreeStageAssumptions(nWallParent, sCurrStage, DesignSections, TREE_ALL)
        Catch ex As Exception
        End Try
        ExamineAllLinks(nWallParent, DesignSections)
    End Sub

    ' Driving pressure methods (Update_Calc_CommandNewDS options 0 to 6).
    Private Sub DriveKaToolStripMenuItem_Click()
        ApplyStageOptionToCheckedWalls(0, True)
    End Sub
    Private Sub DriveKoToolStripMenuItem_Click()
        ApplyStageOptionToCheckedWalls(1, True)
    End Sub
    Private Sub DrivePeckToolStripMenuItem_Click()
        ApplyStageOptionToCheckedWalls(2, True)
    End Sub
    Private Sub DriveCustomTrapezoidalToolStripMenuItem_Click()
        ApplyStageOptionToCheckedWalls(3, True)
    End Sub
    Private Sub TwoStepRectToolStripMenuItem_Click()
        ApplyStageOptionToCheckedWalls(4, True)
    End Sub
    Private Sub UserToolStripMenuItem_Click()
        ApplyStageOptionToCheckedWalls(5, True)
    End Sub
    Private Sub FHWAApparentToolStripMenuItem_Click()
        ApplyStageOptionToCheckedWalls(6, True)
    End Sub

    ' Resisting pressure methods (options 8 to 10).
    Private Sub RES_KpToolStripMenuItem_Click()
        ApplyStageOptionToCheckedWalls(8, True)
    End Sub
    Private Sub RES_AtrestToolStripMenuItem_Click()
        ApplyStageOptionToCheckedWalls(9, True)
    End Sub
    Private Sub RES_KoToolStripMenuItem_Click()
        ApplyStageOptionToCheckedWalls(10, True)
    End Sub

    ' Drained / undrained analysis (options 23 to 25).
    Private Sub DRAIN_DrainedToolStripMenuItem1_Click()
        ApplyStageOptionToCheckedWalls(23, True)
    End Sub
    Private Sub DRAIN_UndrainedToolStripMenuItem_Click()
        ApplyStageOptionToCheckedWalls(24, True)
    End Sub
    Private Sub DRAIN_SelectedUndrainedToolStripMenuItem1_Click()
        ApplyStageOptionToCheckedWalls(25, True)
    End Sub

    ''' <summary>Driving-side wall friction on or off (option 7) for one side.</summary>
    Private Sub DriveFrictionToolStripButton14_Click(ByVal UseFriction As Boolean, ByVal Side As Integer, ByVal ApplyAllStages As Boolean)
        ApplyStageOptionToSide(7, UseFriction, Side, ApplyAllStages)
    End Sub

    ''' <summary>
    ''' Resisting-side wall friction on or off (option 12) for the current stage of one side.
    ''' ShowToolTip returns whether the chosen method has further options (none for plain
    ''' friction).
    ''' </summary>
    Private Sub TLSTR_ResFriction_Click(ByVal UseFriction As Boolean, ByVal Side As Integer, ByRef ShowToolTip As Boolean)
        ApplyStageOptionToSide(12, UseFriction, Side, False)
        ShowToolTip = False
    End Sub

    ''' <summary>Caquot passive coefficients with wall friction (option 29).</summary>
    Private Sub TLSTR_ResFrictionCaquot_Click(ByVal UseCaquot As Boolean, ByVal Side As Integer, ByVal ApplyAllStages As Boolean, ByRef ShowToolTip As Boolean)
        ApplyStageOptionToSide(29, UseCaquot, Side, ApplyAllStages)
        ' Caquot has further options (double-click on the friction drop-down).
        ShowToolTip = UseCaquot
    End Sub

    ''' <summary>Lancellotta passive coefficients with wall friction (option 30).</summary>
    Private Sub TLSTR_ResFrictionLancellotta_Click(ByVal UseLancellotta As Boolean, ByVal Side As Integer, ByVal ApplyAllStages As Boolean, ByRef ShowToolTip As Boolean)
        ApplyStageOptionToSide(30, UseLancellotta, Side, ApplyAllStages)
        ShowToolTip = False
    End Sub

    ''' <summary>
    ''' Seismic method of the current stage (0 semirigid, 1 Richards-shi, 3 user, 4 Wood auto,
    ''' 5 Mononobe-Okabe, 6 Wood manual); the wall is then not rigid. ButtonName is the ribbon
    ''' button that chose it (the Wood-manual toggle is shown pressed only for its own method).
    ''' </summary>
    Private Sub TLST_EQMethod_Select(ByVal Method As Integer, ByRef ButtonName As String)
        SetSeismicMethod(Method, False)
        Try
            RBTM_EQ_WoodManual.Pressed = (ButtonName = RBTM_EQ_WoodManual.Name And Method = 6)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>Rigid wall (Wood) seismic method for the current stage.</summary>
    Private Sub TLST_EQMethod_SelectRigid(ByRef ButtonName As String)
        Dim nDS As Integer = GetMyDSparent(DesignSections, nDesignSection)
        Dim nS As Integer = DesignSections(nDesignSection).StageCur
        SetSeismicMethod(DesignSections(nDS).Stages(nS).EQ_Method, True)
        Try
            RBTM_EQ_WoodManual.Pressed = False
        Catch ex As Exception
        End Try
    End Sub

    Private Sub SetSeismicMethod(ByVal Method As Integer, ByVal WallIsRigid As Boolean)
        Dim nDS As Integer
        Try
            nDS = GetMyDSparent(DesignSections, nDesignSection)
            Dim nS As Integer = DesignSections(nDesignSection).StageCur
            DesignSections(nDS).Stages(nS).EQ_Method = Method
            DesignSections(nDS).Stages(nS).EQ_WallIsRigid = WallIsRigid
            If DesignSections(nDS).UseRightWall And DesignSections(nDS).MyWall.GetUpperBound(0) > 0 Then
                DesignSections(nDS).StagesR(nS).EQ_Method = Method
                DesignSections(nDS).StagesR(nS).EQ_WallIsRigid = WallIsRigid
            End If
            Update_GenTreeStageAssumptions(nDS, nS, DesignSections, TREE_ALL)
        Catch ex As Exception
        End Try
        ExamineAllLinks(nDS, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

    ''' <summary>Opens the quick calculation options on the given page for the current stage.</summary>
    Private Sub RaiseQuickCalculationOptions(ByVal OptionPage As Integer)
        Dim nS As Integer = DesignSections(nDesignSection).StageCur
        Dim f As New FRM_QuickCalcOptions(nS, False, True, nDesignSection, OptionPage)
        ExamineAllLinks(GetMyDSparent(DesignSections, nDesignSection), DesignSections)
    End Sub

    ''' <summary>Effective horizontal soil pressures on the wall (result slot 0) on or off.</summary>
    Private Sub RBTN_Results_Sht_Wall_Click(ByVal sender As Object, ByVal e As EventArgs) Handles RBTN_Results_Sht_Wall.Click
        Dim BisPressed As Boolean = RBTN_Results_Sht_Wall.Pressed
        If sender IsNot Nothing AndAlso sender IsNot RBTN_Results_Sht_Wall Then
            Try
                BisPressed = sender.Pressed
            Catch ex As Exception
            End Try
        End If
        DrawMyResults(0) = BisPressed
        Try
            refreshViews()
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Surface elevation boxes: the left box holds the ground next to the first wall on the left
    ''' (last point of SurfaceL), the centre box the ground between two walls (first point of
    ''' SurfaceR, mirrored in StagesR.SurfaceL), the right box the ground right of the last wall.
    ''' The surface is moved vertically so that this point gets the typed elevation.
    ''' </summary>
    Private Sub RTXT_SURFACE_L_Validated(ByVal sender As Object, ByVal e As EventArgs)
        If MyTabsAreUpdatingNow Then Exit Sub
        Dim nDS As Integer = GetMyDSparent(DesignSections, nDesignSection)
        Try
            Dim nS As Integer = DesignSections(nDesignSection).StageCur
            Dim n As Integer = DesignSections(nDS).Stages(nS).SurfaceL.GetUpperBound(0)
            Dim dZ As Double = RTXT_SurfaceEL_EL.Value - DesignSections(nDS).Stages(nS).SurfaceL(n).Y
            ShiftSurface(DesignSections(nDS).Stages(nS).SurfaceL, dZ)
            AdjustSurfaceLoads(DesignSections(nDS))
            Update_GenTreeStageAssumptions(nDS, nS, DesignSections, TREE_ALL)
        Catch ex As Exception
        End Try
        ExamineAllLinks(nDS, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

    Private Sub RTXT_SURFACE_C_Validated(ByVal sender As Object, ByVal e As EventArgs)
        If MyTabsAreUpdatingNow Then Exit Sub
        Dim nDS As Integer = GetMyDSparent(DesignSections, nDesignSection)
        Try
            Dim nS As Integer = DesignSections(nDesignSection).StageCur
            If DesignSections(nDS).UseRightWall And DesignSections(nDS).MyWall.GetUpperBound(0) > 0 Then
                Dim dZ As Double = RTXT_SurfaceEL_Center.Value - DesignSections(nDS).Stages(nS).SurfaceR(0).Y
                ShiftSurface(DesignSections(nDS).Stages(nS).SurfaceR, dZ)
                MirrorCentreSurface(DesignSections(nDS), nS)
                AdjustSurfaceLoads(DesignSections(nDS))
                Update_GenTreeStageAssumptions(nDS, nS, DesignSections, TREE_ALL)
            End If
        Catch ex As Exception
        End Try
        ExamineAllLinks(nDS, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

    Private Sub RTXT_SURFACE_R_Validated(ByVal sender As Object, ByVal e As EventArgs)
        If MyTabsAreUpdatingNow Then Exit Sub
        Dim nDS As Integer = GetMyDSparent(DesignSections, nDesignSection)
        Try
            Dim nS As Integer = DesignSections(nDesignSection).StageCur
            If DesignSections(nDS).UseRightWall And DesignSections(nDS).MyWall.GetUpperBound(0) > 0 Then
                Dim dZ As Double = RTXT_SurfaceEL_R.Value - DesignSections(nDS).StagesR(nS).SurfaceR(0).Y
                ShiftSurface(DesignSections(nDS).StagesR(nS).SurfaceR, dZ)
            Else
                Dim dZ As Double = RTXT_SurfaceEL_R.Value - DesignSections(nDS).Stages(nS).SurfaceR(0).Y
                ShiftSurface(DesignSections(nDS).Stages(nS).SurfaceR, dZ)
            End If
            AdjustSurfaceLoads(DesignSections(nDS))
            Update_GenTreeStageAssumptions(nDS, nS, DesignSections, TREE_ALL)
        Catch ex As Exception
        End Try
        ExamineAllLinks(nDS, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

    Private Shared Sub ShiftSurface(ByRef PT() As Dpoint, ByVal dZ As Double)
        If PT Is Nothing Or dZ = 0 Then Exit Sub
        For i As Integer = 0 To PT.GetUpperBound(0)
            PT(i).Y = PT(i).Y + dZ
        Next
    End Sub

    ' With a right wall the ground between the walls is stored twice: Stages.SurfaceR and
    ' StagesR.SurfaceL hold the same points.
    Private Shared Sub MirrorCentreSurface(ByRef DS As DesignSection, ByVal nS As Integer)
        Dim nDim As Integer = DS.Stages(nS).SurfaceR.GetUpperBound(0)
        ReDim Preserve DS.StagesR(nS).SurfaceL(nDim)
        For i As Integer = 0 To nDim
            DS.StagesR(nS).SurfaceL(i).X = DS.Stages(nS).SurfaceR(i).X
            DS.StagesR(nS).SurfaceL(i).Y = DS.Stages(nS).SurfaceR(i).Y
        Next
    End Sub

    ''' <summary>
    ''' Geotechnical safety factor of the tieback design (FS_TiebackGEO) for the current stage or
    ''' all stages, on both walls of a two-wall section.
    ''' </summary>
    Private Sub TXT_TB_FS_GEO_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles TXT_Tieback_FS_Geo.Validated, TXT_Tieback_FS_Geo.LostFocus
        Dim i, j, SS, SSe, tnS As Integer
        Dim tempP As Double
        Try
            i = GetMyDSparent(DesignSections, nDesignSection)
            tnS = DesignSections(nDesignSection).StageCur
            tempP = TXT_Tieback_FS_Geo.Text
            If tempP <= 0 Then Throw New ArgumentOutOfRangeException("FS_TiebackGEO")

            Dim tString As String = "Trench: Warning"
            Dim strOut As String = "Would you like to apply this setting for all stages?"
            If LangNumber = 1 Then
                tString = "ParatiePlus: Avviso"
                strOut = "Si desidera applicare impostazione a tutte le fasi?"
            End If
            SS = tnS
            SSe = tnS
            If MsgBox(strOut, MsgBoxStyle.YesNo, tString) = vbYes Then
                SS = 0
                SSe = DesignSections(i).Stages.GetUpperBound(0)
            End If
            For j = SS To SSe
                DesignSections(i).Stages(j).FS_TiebackGEO = tempP
                If DesignSections(i).MyWall.GetUpperBound(0) > 0 Then DesignSections(i).StagesR(j).FS_TiebackGEO = tempP
            Next j
            TXT_Tieback_FS_Geo.Text = tempP
        Catch ex As Exception
            Try
                TXT_Tieback_FS_Geo.Text = DesignSections(i).Stages(tnS).FS_TiebackGEO
            Catch ex2 As Exception
            End Try
        End Try
        ExamineAllLinks(i, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

#End Region

End Class
