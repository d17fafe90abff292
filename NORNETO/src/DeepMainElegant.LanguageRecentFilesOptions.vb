' Holds a group of the main form's event handlers: switching the interface language, resetting
' soil Ka/Kp, per-stage design-section flags, autosave, help and news launchers, and the
' recent-files list. Several settings handlers share one sequence: resolve the parent section with
' GetMyDSparent, take the current stage from the selected section, ask whether to apply to all
' stages, write the flag into Stages (and StagesR for a right wall), then call ExamineAllLinks,
' refreshViews and Invalidate. The recent-files list is kept in recentFiles, stored one full path
' per line in recent_files.txt under the startup folder, and RearrangeRecentFiles copies it into
' both the popup and the recent-document control. ModMain.LangNumber holds the language, and most
' messages switch to Italian text only when it equals 1.
Option Explicit On

Imports Elegant.Ui
Imports NORNETO.MODprojectInfo
Imports NORNETO.MOD_Localization
Imports NORNETO.MOD_DesignSections
Imports NORNETO.MOD_FiniteElementMethod
Imports NORNETO.MOD_StartupCheck
Imports System.Windows.Forms
Partial Public Class DeepMainElegant
    Inherits System.Windows.Forms.Form


#Region "LOCALIZZAZIONE:: UTILITY"

    ''' <summary>
    ''' Eventi inerenti la localizzazione
    ''' </summary>
    ''' <param name="sender">Combo menù selezione lingua</param>
    ''' <param name="e">Argomenti</param>
    Private Sub listLanguages_SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs) Handles listLanguages.SelectedIndexChanged
        Dim oldval As Integer, i As Integer, j As Integer

        ' The selected list item is expected to be a Language object; its id becomes the new
        ' LangNumber.
        Dim lang = CType(listLanguages.SelectedItem, MOD_Localization.Lang.Language)

        Dim messageTitle As String = "Trench: Warning"
        Dim messageContent As String = "Program not yet translated in this language."
        ' This test runs before LangNumber is overwritten, so the title and text of the warning
        ' follow the language being left, not the one chosen.
        If (ModMain.LangNumber = 1) Then
            messageTitle = "Paratie plus: Avvisso"
            messageContent = "Program not yet translated in this language yet."
        End If

        ModMain.LangNumber = lang.id
        ModMain.CurrentLanguage = lang

        ' Ids 0, 1 and 6 pass silently. Ids 2 to 5 and 7 show the not-translated warning, but the
        ' switch still goes ahead below.
        Select Case ModMain.LangNumber
            Case 0                  'English
            Case 1                  'Italian

            Case 2
                MsgBox(messageContent, MsgBoxStyle.OkOnly, messageTitle)
            Case 3
                MsgBox(messageContent, MsgBoxStyle.OkOnly, messageTitle)
            Case 4
                MsgBox(messageContent, MsgBoxStyle.OkOnly, messageTitle)
            Case 5
                MsgBox(messageContent, MsgBoxStyle.OkOnly, messageTitle)

            Case 7
                MsgBox(messageContent, MsgBoxStyle.OkOnly, messageTitle)

        End Select

        SetCurrentLanguage(ModMain.LangNumber)

        InitFormLocale()
        Me.Tag = "Trench 2019"
        ' The caption is rebuilt from the assembly version. Tag then keeps this base caption
        ' without the project name, so other code can restore it.
        Me.Text = "Trench 2019 (" & My.Application.Info.Version.ToString & "): "

        Me.Tag = Me.Text

        If ModMain.MyProjectFilename <> "" Then
            Me.Text = Me.Text & ModMain.MyProjectFilename
        Else
            Me.Text = Me.Text & "New Project"
        End If

        'Translate Existing sections....

        Try
            ' Each design-section tab maps through tabFormHash to its form. Its stage tab captions
            ' are rewritten from the stage names of the section it shows, because stage tabs are
            ' not refreshed by the locale routines above.
            For Each currentTabPage As System.Windows.Forms.TabPage In TabControlDesignSection.TabPages

                oldval = tabFormHash(currentTabPage).nSectionCur
                j = ModMain.DesignSections(oldval).Stages.GetUpperBound(0)
                ' The loop assumes the form has at least as many stage tabs as the section has
                ' stages. Any lookup or index failure ends the loop for all remaining tabs, and
                ' the other language steps still run.
                For i = 0 To j
                    tabFormHash(currentTabPage).TBC_Stages.TabPages.Item(i).Text = ModMain.DesignSections(oldval).Stages(i).Name
                Next
            Next
        Catch ex As Exception

        End Try

        ResetResultDataSeriesSettingsLanguage(ModMain.DrawResultsSettings, ModMain.LangNumber)

        Try
            ' Math.Max clamps a negative language id to 0, so the warnings get a valid language
            ' index.
            SetStandardWarnings(MOD_Warnings.StandardWarnings, GeneralInfo.UnitSystem, ModMain.UnitConvert, Math.Max(ModMain.LangNumber, 0))
        Catch ex As Exception

        End Try
        GlobalResultSummary.Reset_Result_language(GlobalResultSummary)
        ' Runs after the locale routines, so these fixed texts are the ones left on the controls
        ' if those routines also set them.
        Tranlate_Labels_To_Italian(ModMain.LangNumber)
        ' Order matters: tree, views and report strings are rebuilt last so they pick up the new
        ' language and the renamed stages.
        ModMain.Update_TreeALL(TREE_ALL, True, 0, False)
        Me.refreshViews()
        Reports.initializeStrings()
        Me.Invalidate()

    End Sub


    ''' <summary>
    ''' Routine che cambio alcune etichette della lingua XML in modo tale da rendere in Italiano criptico  
    ''' alcuni componenti del programma...questo è stato fatto in emergenza per la release dopo 20 anni e quindi 
    ''' c'è poca logica da dedurre ma semplicemente aggiustamenti ad hoc
    ''' </summary>
    Private Sub Tranlate_Labels_To_Italian(ByRef lang_id As Integer)
        ' Only id 1 gets the Italian texts. Any other id resets just three controls to English,
        ' and the other controls named here keep whatever text they last had.
        If (lang_id = 1) Then

            CHK_UseLongTerm.Text = "Condizioni lungo termine"

            TXT_CrackLongTerm.LabelText = "Lungo termine(mm)"
            TXT_CrackShortTerm.LabelText = "Breve termine (mm)"

            GROUP_Cracking.Text = "Ver. fessurazione"
            TXT_Tieback_FS_Geo.LabelText = "Fattore di Sicurezza"
            RTXT_Wall_STR_FS.LabelText = "Fattore di Sicurezza"

            TXT_ThetaLoads.LabelText = "Angolo diffusione"
            BTN_OpenScratch.Text = "File di log del calcolo"

            RTXT_EQ_B.LabelText = "Moltiplicatore di rigidezza B"
            RTXT_TOE_DL.LabelText = "DL"
            TXT_ToeMinFS.LabelText = "min Fattore Sicurezza"
            NUM_ResultAxesZ.LabelText = "+Z"


            ' This Tag holds a caption prefix, not the caption itself. The text after the prefix
            ' is added by code that reads the Tag.
            LAB_SlopeCode.Tag = "Approccio: "
        Else
            RTXT_EQ_B.LabelText = "Semirigid multiplier B"
            NUM_ResultAxesZ.LabelText = "+Z.axes"
            LAB_SlopeCode.Tag = "Approach: "
        End If

    End Sub


    Private Sub BTN_RecalculateKaKp_Click(sender As Object, e As EventArgs) Handles BTN_RecalculateKaKp.Click
        Dim msg As String, ans As MsgBoxResult
        Dim TType As String

        If (ModMain.LangNumber = 1) Then
            TType = "ParatiePlus: Attenzione: i valori correnti stanno per essere cambiati."
            msg = "Questa azione ricalcolerà Ka e Kp per tutti i terreni in accordo con la teoria di Rankine" & Chr(13) & Chr(10)
            msg = msg & "(vedi la scheda Resistenza in Proprietà - Terreni)." & Chr(13) & Chr(10)
            msg = msg & "I valori attuali di Ka e Kp saranno sostituiti." & Chr(13) & Chr(10)
            msg = msg & "Si raccomanda sempre di eseguire quest'operazione quando si importa un modello" & Chr(13) & Chr(10)
            msg = msg & "dalle versioni precedenti di Paratie." & Chr(13) & Chr(10)
            msg = msg & "Vuoi proseguire?"

        Else
            TType = "Warning: Existing values to be replaced."
            msg = "This action will recalculate the base Ka and Kp for all soils" & Chr(13) & Chr(10)
            msg = msg & "according to Rankine (see Resistance Tab within soils dialog)."

            msg = msg & Chr(13) & Chr(10)
            msg = msg & "Existing Ka & Kp values will be replaced." & Chr(13) & Chr(10)
            msg = msg & "It is recommended that you always perform this action when importing from WinPara." & Chr(13) & Chr(10)
            msg = msg & "Would you like to proceed?"
        End If


        ' The dialog offers Yes, No and Cancel, but only Yes changes anything. No and Cancel both
        ' just refresh the views.
        ans = MsgBox(msg, MsgBoxStyle.YesNoCancel, TType)

        If ans = MsgBoxResult.Yes Then

            ' Calculated results of every design section are cleared before the soils change, so
            ' no section keeps results computed with the old Ka and Kp.
            MOD_DesignSections.ResetCalculatedDesignSection(ModMain.DesignSections)


            Try
                ' A failure while recomputing soils is swallowed, so the refresh below always
                ' runs.
                MODsoils.ResetSoilsToRankine(MODsoils.Soils)
            Catch ex As Exception
                'do nothing
            End Try
        End If
        refreshViews()
        Me.Invalidate()
    End Sub


#End Region

#Region "ELEMENTS NOT YET TESTED"

    Private Sub RibbonButton6_PressedChanged(sender As Object, e As EventArgs) Handles RibbonButton6.PressedChanged, RibbonButton6.Click
        ' Resets Pressed on both Click and PressedChanged, so this ribbon button never stays down
        ' and acts as a plain push button.
        RibbonButton6.Pressed = False
    End Sub

    Private Sub TOG_AllowIndividualCodes_PressedChanged(sender As Object, e As EventArgs) Handles TOG_CodesShowIndividual.PressedChanged
        Dim nz As Integer = -1
        Dim i As Integer, j As Integer, k As Integer, nm As Integer, ns As Integer
        Try
            ' The concrete-code button and the steel-code drop-down are enabled only while the
            ' toggle is pressed.
            Dim sett As Boolean = TOG_CodesShowIndividual.Pressed
            RBTN_CONC_Code.Enabled = sett
            RibbonDrop_SteelCode_Allow.Enabled = sett

        Catch ex As Exception

        End Try

    End Sub

    Private Sub TOG_DisplayRatiosAsDiagrams_PressedChanged(sender As Object, e As EventArgs) Handles TOG_DisplayRatiosAsDiagrams.PressedChanged
        Try
            ' Stores the display choice globally; refreshViews then redraws with it.
            ModMain.Show_WallRatiosAsDiagrams = TOG_DisplayRatiosAsDiagrams.Pressed
        Catch ex As Exception

        End Try

        refreshViews()
    End Sub

    ''' <summary>
    ''' Autosave works only while AutoSave is True. The timer is stopped during SaveProject so a
    ''' slow save cannot start a second tick.
    ''' </summary>
    Private Sub autosaveTimer_Tick(sender As Object, e As EventArgs) Handles autosaveTimer.Tick
        If AutoSave = True Then
            autosaveTimer.Enabled = False
            SaveProject()
            autosaveTimer.Enabled = True
            ' The interval is in milliseconds with a floor of five minutes. For example,
            ' AutoSaveTime 3 gives Max(300000, 180000) = 300000, and 10 gives 600000. The first
            ' tick uses whatever interval was set before it.
            autosaveTimer.Interval = Math.Max(300 * 1000, AutoSaveTime * 60 * 1000)
        End If
    End Sub


    Private Sub RBTM_EQ_PAR_Pervious_Click(sender As Object, e As EventArgs) Handles RBTM_EQ_PAR_Pervious.Click, RBTM_EQ_PAR_Impervious.Click, RBTM_EQ_PAR_Auto.Click
        Dim nx As Integer = -1
        Dim ns As Integer, ni As Integer
        Dim old_flag As Integer
        Dim apply_to_all As Boolean
        Dim sFlag As String
        Try
            ' The button's Tag carries the flag, converted late-bound to Integer: -1 for Auto-EC8,
            ' 0 for Impervious and 1 for Pervious. One handler serves all three buttons.
            nx = sender.tag
            ni = ModMain.nDesignSection
            ni = MOD_DesignSections.GetMyDSparent(ModMain.DesignSections, ni)
            ' The stage index comes from the selected section, but the writes below go to its
            ' parent section ni.
            Dim ns_ As Integer = ModMain.DesignSections(ModMain.nDesignSection).StageCur
            Dim title As String = "Warning: Apply to all stages?"
            Dim msg As String = "Would you like to apply this change to all stages?"
            If ModMain.LangNumber = 1 Then
                title = "ParatiePlus: Avviso"
                msg = "Si desidera applicare la modifica a tutte le fasi?"
            End If

            Dim a As Integer = ns_
            Dim b As Integer = ns_

            ' No keeps a = b = current stage, so only that stage changes. For example, with stage
            ' 3 selected it loops 3 to 3. Yes widens the range to every stage of the parent.
            Dim ansResult As MsgBoxResult = MsgBox(msg, MsgBoxStyle.YesNo, title)
            If ansResult = MsgBoxResult.Yes Then
                apply_to_all = True
                a = 0
                b = ModMain.DesignSections(ni).Stages.GetUpperBound(0)
            End If
            For ns = a To b
                ModMain.DesignSections(ni).Stages(ns).EQ_kFlag = nx
                ' With a right wall, the right-wall stage at the same index gets the same flag, so
                ' both sides stay in step.
                If ModMain.DesignSections(ni).UseRightWall Then
                    ModMain.DesignSections(ni).StagesR(ns).EQ_kFlag = nx
                End If

            Next

            Select Case nx
                Case -1
                    sFlag = " Auto-EC8"
                    Exit Select
                Case 0
                    sFlag = " Impervious"
                    Exit Select
                Case 1
                    sFlag = " Pervious"
                    Exit Select
            End Select

            ' The water button caption is its Tag prefix plus the flag name. A Tag outside -1..1
            ' leaves sFlag unset, so only the prefix is shown.
            RBTN_EQ_PAR_Water.Text = RBTN_EQ_PAR_Water.Tag & sFlag

        Catch
            'dont do anything
        End Try
        ' Runs even if the block above failed. In that case ni may still be 0, and the links of
        ' section 0 are examined.
        MOD_DesignSections.ExamineAllLinks(ni, ModMain.DesignSections)
        Me.refreshViews()
        Me.Invalidate()
    End Sub

    Private Sub BTN_CloseProgram_Click(sender As Object, e As EventArgs) Handles BTN_CloseProgram.Click
        MyBase.Dispose()
    End Sub


    ''' <summary>
    ''' Handles both Click and Validated, so the value is also written when focus leaves the
    ''' checkbox.
    ''' </summary>
    Private Sub CHK_Toe_AutoDesign_Clicked(sender As Object, e As EventArgs) Handles CHK_Toe_AutoDesign.Click, CHK_Toe_AutoDesign.Validated
        Dim pid As Integer
        pid = ModMain.nDesignSection
        pid = MOD_DesignSections.GetMyDSparent(ModMain.DesignSections, pid)
        Try
            ' The toe safety-factor setting is stored only when stage 0 uses the conventional
            ' method. Otherwise the checkbox changes but the model and the two input boxes are
            ' left as they were.
            If ModMain.DesignSections(pid).Stages(0).UseConventional Then
                ModMain.DesignSections(pid).DEEP_RED(0).Use_Toe_FS = CHK_Toe_AutoDesign.Checked
                RTXT_TOE_DL.Enabled = CHK_Toe_AutoDesign.Checked
                TXT_ToeMinFS.Enabled = CHK_Toe_AutoDesign.Checked
            End If
        Catch ex As Exception

        End Try
        ExamineAllLinks(pid, ModMain.DesignSections)
        Me.refreshViews()
        Me.Invalidate()
    End Sub

    Private Sub UpdateMyProgressBar(sender As Object, e As EventArgs) Handles ProgressBar1.Invalidated
        Try
            ' Pumps pending window messages each time the progress bar is invalidated, so the form
            ' repaints and responds during long work on the UI thread.
            Application.DoEvents()
        Catch ex As Exception

        End Try
    End Sub



#End Region

#Region "UTILITY ELEGAN"
    Private Sub ReadRecentFileList()
        Dim oSR As IO.StreamReader

        ' Only the control is cleared here, and entries read from the file are appended to
        ' recentFiles.
        recentDocumentControl.Items.Clear()
        If IO.File.Exists(Application.StartupPath & "\recent_files.txt") Then
            Try
                oSR = New IO.StreamReader(Application.StartupPath & "\recent_files.txt")
                Dim line As String
                Do
                    line = oSR.ReadLine
                    If line IsNot Nothing Then
                        Dim rFile As New RecentFile(line)
                        recentFiles.Add(rFile)
                    End If
                Loop While line IsNot Nothing
                ' The menus are rebuilt only when the whole file was read without error. If
                ' reading fails, the control stays empty from the Clear above.
                RearrangeRecentFiles()
            Catch ex As Exception

            Finally
                If oSR IsNot Nothing Then
                    oSR.Close()
                End If
            End Try
        End If
    End Sub

    Private Sub SaveRecentFileList()
        Dim oSW As IO.StreamWriter
        Try
            ' Overwrites the file, writing paths in list order so ReadRecentFileList restores the
            ' same order. Only IOException is caught; other exceptions reach the caller.
            oSW = New IO.StreamWriter(Application.StartupPath & "\recent_files.txt")
            For Each file As RecentFile In recentFiles
                oSW.WriteLine(file.GetFullPath())
            Next
        Catch ex As IO.IOException
        Finally
            If oSW IsNot Nothing Then
                oSW.Close()
            End If
        End Try
    End Sub


    'add recent files
    Private Sub RearrangeRecentFiles()
        Dim i As Integer = 0
        Dim bt As Elegant.Ui.Button
        ' Both lists are cleared and rebuilt from recentFiles in list order, so the end of the
        ' list (the most recently added file) appears last.
        RecentFilesPopup.Items.Clear()
        recentDocumentControl.Items.Clear()
        For Each file As RecentFile In recentFiles
            bt = New Elegant.Ui.Button()
            bt.Text = file.FileName
            bt.ScreenTip.Text = file.GetFullPath()
            bt.Width = 293
            bt.Height = 23
            bt.Tag = file
            ' Buttons are stacked 24 pixels apart (23 pixels high plus 1 of gap). For example, the
            ' third file (i = 2) sits at y = 48.
            bt.Location = New Point(bt.Location.Y, i * 24)
            ' Each rebuild makes new buttons and attaches a handler to each. The Tag holds the
            ' RecentFile that the click handler reads back.
            AddHandler bt.Click, AddressOf RecentFiles_Click
            RecentFilesPopup.Items.Add(bt)
            recentDocumentControl.Items.Add(file)
            i += 1
        Next
    End Sub

    Private Sub RecentFiles_Click(ByVal sender As Object, ByVal e As System.EventArgs)
        Dim btn As Elegant.Ui.Button = CType(sender, Elegant.Ui.Button)
        Dim oRecentFile As RecentFile = btn.Tag

        If System.IO.File.Exists(oRecentFile.GetFullPath()) Then
            ' A file that opens is moved to the end of the list by AddRecentFile, which also
            ' rebuilds the menus.
            OpenAFile(oRecentFile.GetFullPath())
            AddRecentFile(oRecentFile.GetFullPath())
        Else
            MessageBox.Show("File not found")
            ' A missing file is removed from recentFiles, so it stays gone after the rebuild below
            ' and in the next save.
            recentFiles.Remove(oRecentFile)
        End If

        RearrangeRecentFiles()

    End Sub


    'add a recent file
    Private Sub AddRecentFile(ByVal filename As String)
        Dim oRecentFile As New RecentFile(filename)
        ' Whether an existing entry is found depends on how RecentFile compares instances. A new
        ' entry into a full list of 10 drops index 0, the oldest, and the count stays at 10.
        If Not recentFiles.Contains(oRecentFile) Then
            If recentFiles.Count = 10 Then
                recentFiles.RemoveAt(0)
            End If
        Else
            ' An entry already present is removed and appended again, which moves it to the end as
            ' the most recent.
            recentFiles.Remove(oRecentFile)
        End If
        recentFiles.Add(oRecentFile)

        RearrangeRecentFiles()
    End Sub

    Private Sub recentDocumentControl_ItemClick(ByVal sender As Object, ByVal e As RecentDocumentsControlItemClickEventArgs) Handles recentDocumentControl.ItemClick
        If e.Item IsNot Nothing Then
            Dim oRecentFile As RecentFile = e.Item

            ' Unlike the popup handler, this one opens the file without reordering recentFiles.
            Dim filename As Object = oRecentFile.GetFullPath()


            If System.IO.File.Exists(filename) Then
                OpenAFile(filename)
            Else
                ' A missing file is removed only from the control. recentFiles keeps it, so the
                ' next RearrangeRecentFiles shows it again.
                recentDocumentControl.Items.Remove(e.Item)
            End If
        End If
    End Sub
#End Region
#Region "STARTING CHECK BUTTON"
    Private Sub BTN_WhatIsNew_Click(sender As Object, e As EventArgs) Handles BTN_WhatIsNew.Click

        Dim mystr As String
        Dim path As String

        Try
            path = ModMain.ParentDirectory
            ' Plain concatenation, so ParentDirectory must already end with a path separator for
            ' the path to resolve.
            path = path & "TXTdata\VersionNews.htm"
            ' The path is wrapped in double quotes so a folder name with spaces reaches the
            ' browser process as a single argument.
            mystr = Chr(34) & path & Chr(34)
            Dim myProcess As New Process()
            myProcess.StartInfo = New ProcessStartInfo("iexplore.exe", mystr)
            myProcess.Start()
        Catch ex As Exception
            mystr = "Error opening file: " & Chr(13) & Chr(10)
            mystr = mystr & path & Chr(13) & Chr(10)
            ' Any failure to start the process, including a missing executable, gives the same
            ' message naming the file path.
            MsgBox(mystr, MsgBoxStyle.OkOnly, "ERROR: Version News File Does Not Exist")

        End Try


    End Sub

    Private Sub BTN_EditMaxPassivePressureLimit_Click(sender As Object, e As EventArgs) Handles BTN_EditMaxPassivePressureLimit.Click
        Dim i As Integer = -1
        Dim nw As Integer = -1
        Dim pid As Integer = ModMain.nDesignSection
        pid = MOD_DesignSections.GetMyDSparent(ModMain.DesignSections, pid)
        Dim ns_ As Integer = ModMain.DesignSections(ModMain.nDesignSection).StageCur
        ns_ = Math.Max(ns_, 0)
        Try
            nw = CHK_UseWall.SelectedIndex
            ' The selected wall index is clamped to the walls of the parent section, then to at
            ' least 0 below. For example, SelectedIndex -1 becomes 0, and 5 with two walls becomes
            ' 1.
            If (nw > ModMain.DesignSections(pid).MyWall.GetUpperBound(0)) Then nw = ModMain.DesignSections(pid).MyWall.GetUpperBound(0)
        Catch ex As Exception

        End Try
        nw = Math.Max(nw, 0)
        Try
            i = 16
            If i >= 0 Then
                Try
                    ' Opens the quick calculation options with option index 16. Errors from it are
                    ' swallowed, and the link check and refresh still run.
                    Call RaiseQuickCalculationOptions(i)
                Catch ex As Exception
                    'Dont do anything
                End Try
            End If
        Catch ex As Exception

        End Try
        ExamineAllLinks(pid, ModMain.DesignSections)
        Me.refreshViews()
        Me.Invalidate()

    End Sub


    Private Sub BTN_DoNotPerformWallSTR_Click(sender As Object, e As EventArgs) Handles BTN_DoNotPerformWallSTR.Click
        Try
            Dim visib As Boolean = BTN_DoNotPerformWallSTR.Pressed
            Dim ns As Integer
            Dim msg As String, TType As String
            ' The warning shows only when turning structural design off. Turning it back on
            ' changes the flag silently.
            If visib = True Then
                msg = "You have selected not to perform the structural wall design." & Chr(13) & Chr(10)
                msg = msg & "Please verify manually that wall capacity is adequate."
                TType = "Warning: IMPORTANT"
                If ModMain.LangNumber = 1 Then
                    TType = "ParatiePlus: Avviso"
                    msg = "Hai scelto di non eseguire la verifica strutturale." & Chr(13) & Chr(10)
                    msg = msg & "Controlla manualmente che la resistenza della paratia sia adeguata."
                End If
                MsgBox(msg, MsgBoxStyle.OkOnly, TType)
            End If

            ' Applies to every design section, not just the selected one, with no prompt.
            For ns = 0 To ModMain.DesignSections.GetUpperBound(0)
                ModMain.DesignSections(ns).DoNotPerformStructuralDesign = visib
            Next
        Catch ex As Exception

        End Try
    End Sub

    Private Sub BTN_HighSeismicCriteria_Click(sender As Object, e As EventArgs) Handles BTN_HighSeismicCriteria.Click
        Dim i As Integer = -1
        Dim pid As Integer
        Dim ns As Integer
        Dim msg As String, TType As String
        Dim BTN_PRESS As Boolean

        Try
            pid = ModMain.nDesignSection
            pid = MOD_DesignSections.GetMyDSparent(ModMain.DesignSections, pid)
            Dim ns_ As Integer = ModMain.DesignSections(ModMain.nDesignSection).StageCur
            Dim result As MsgBoxResult = 0

            BTN_PRESS = BTN_HighSeismicCriteria.Pressed
            TType = "Warning: IMPORTANT"
            msg = "You have changed the wall minimum reinforcement check criteria for seismic conditions." & Chr(13) & Chr(10)
            msg = msg & "Would you like to apply to all design sections"
            If ModMain.LangNumber = 1 Then
                TType = "Avviso: Attenzione!"
                msg = "E’ stato modificato il criterio per la verifica dei minimi di armatura in condizioni sismiche." & Chr(13) & Chr(10)
                msg = msg & "Si desidera applicare questa modifica a tutti gli approcci di progetto?"
            End If
            ' The parent section is always updated first. The prompt offers to copy the value to
            ' the rest.
            ModMain.DesignSections(pid).ExamineHighSeismicReinfRequire = BTN_PRESS
            ' The question is asked only when there is more than one section. With a single
            ' section the upper bound is 0, so no dialog appears.
            If (ModMain.DesignSections.GetUpperBound(0) > 0) Then
                result = MsgBox(msg, MsgBoxStyle.YesNo, TType)
                If (result = Microsoft.VisualBasic.MsgBoxResult.Yes) Then
                    For ns = 0 To ModMain.DesignSections.GetUpperBound(0)
                        ModMain.DesignSections(ns).ExamineHighSeismicReinfRequire = BTN_PRESS
                    Next
                End If
            End If
        Catch ex As Exception

        End Try
        ExamineAllLinks(pid, ModMain.DesignSections)
        Me.refreshViews()
        Me.Invalidate()
    End Sub

    Private Sub CHK_UseParatieConventionalFS_CheckedChanged(sender As Object, e As EventArgs) Handles CHK_UseParatieConventionalFS.Click
        Dim nz As Integer = -1
        Dim myid As Integer, ns As Integer
        Dim ns_start As Integer, ns_end As Integer
        Dim iFlag As Boolean

        Try
            myid = ModMain.nDesignSection
            myid = MOD_DesignSections.GetMyDSparent(ModMain.DesignSections, myid)
            Dim ns_ As Integer = ModMain.DesignSections(ModMain.nDesignSection).StageCur
            ns_start = ns_
            ns_end = ns_

            Dim TTitle As String
            Dim MSG As String
            If (ModMain.LangNumber = 1) Then
                TTitle = "ParatiePlus: Avviso"
                MSG = "Si desidera applicare la modifica a tutte le fasi?"
            Else
                TTitle = "Warning: Apply change to all stages?"
                MSG = "Would you like to apply this change to all stages?"
            End If

            Dim ansx As MsgBoxResult = MsgBox(MSG, MsgBoxStyle.YesNo, TTitle)

            If (ansx = Microsoft.VisualBasic.MsgBoxResult.Yes) Then
                ns_start = 0
                ns_end = ModMain.DesignSections(myid).Stages.GetUpperBound(0)
            End If

            iFlag = CHK_UseParatieConventionalFS.Checked

            ' Same range rule as the other stage flags: one stage on No, stages 0 to the parent's
            ' upper bound on Yes. Right-wall stages mirror the left.
            For ns = ns_start To ns_end
                ModMain.DesignSections(myid).Stages(ns).PARATIE_UseConventionalFS = iFlag
                If (ModMain.DesignSections(myid).UseRightWall = True) Then
                    ModMain.DesignSections(myid).StagesR(ns).PARATIE_UseConventionalFS = iFlag
                End If
            Next
            ' Calculated results of the parent section only are cleared after the change, so its
            ' old results are not shown with the new setting.
            MOD_DesignSections.ResetCalculatedDesignSection(ModMain.DesignSections(myid), False)
        Catch
            'dont do anything
        End Try

        MOD_DesignSections.ExamineAllLinks(myid, ModMain.DesignSections)
        Me.refreshViews()

        Me.Invalidate()
    End Sub

    Private Sub BTN_OpenHelpManual_Click(sender As Object, e As EventArgs) Handles BTN_OpenHelpManual.Click
        Dim filename As String
        filename = ModMain.ParentDirectory & "Doc\"
        ' Italian gets the ITA help file; every other language id falls back to the ENG one.
        If ModMain.LangNumber = 1 Then
            filename = filename & "ITA\Help\help_ITA.chm"
        Else
            filename = filename & "ENG\Help\help_ENG.chm"
        End If
        Try
            ' Opening the compiled help file is passed to Help.ShowHelp. An exception from it
            ' becomes the not-found message with the path.
            Help.ShowHelp(Me, filename, "")
        Catch ex As Exception
            MsgBox("Help file could not be located:" & vbCrLf & filename, MsgBoxStyle.OkOnly, "Warning: Help file not found")
        End Try
    End Sub

    Private Sub Button2_Click_1(sender As Object, e As EventArgs) Handles Button2.Click, Button3.Click
        Dim OpenMode As Integer
        Try
            ' The button's Tag selects what AboutForm is built with; if the conversion fails, OpenMode
            ' stays 0.
            OpenMode = sender.tag

        Catch ex As Exception

        End Try
        Dim abform As New AboutForm(OpenMode)
        Try
            abform.Dispose()
        Catch ex As Exception

        End Try

    End Sub

    Private Sub CHK_UseLongTerm_Clicked(sender As Object, e As EventArgs) Handles CHK_UseLongTerm.Click
        Dim nx As Integer = -1
        Dim ns As Integer, ni As Integer
        Dim ans As MsgBoxResult
        Dim ns_start As Integer, ns_end As Integer
        Dim sQa As String, sTTitle As String
        Try
            ni = ModMain.nDesignSection
            ni = MOD_DesignSections.GetMyDSparent(ModMain.DesignSections, ni)
            Dim ns_ As Integer = ModMain.DesignSections(ModMain.nDesignSection).StageCur
            ns_start = 0
            If (ModMain.LangNumber = 1) Then
                sTTitle = "ParatiePlus: Avviso"
                sQa = "In genere le condizioni a breve termine si applicano solo nell’ultima fase." & Chr(13) & Chr(10)
                sQa = sQa & "Si desidera applicare impostazione a tutte le fasi"
            Else
                sTTitle = "Trench: Warning"
                sQa = "Typically long term loading is used only at the last stage." & Chr(13) & Chr(10)
                sQa = sQa & "Would you like to apply this setting for all stages?"
            End If
            ans = MsgBox(sQa, MsgBoxStyle.YesNo, sTTitle)
            ' The range starts at the selected section's current stage, overriding the 0 set
            ' above, and widens to every parent stage only on Yes.
            ns_start = ModMain.DesignSections(ModMain.nDesignSection).StageCur
            ns_end = ns_start
            If ans = MsgBoxResult.Yes Then
                ns_start = 0
                ns_end = ModMain.DesignSections(ni).Stages.GetUpperBound(0)
            End If


            Try
                For ns = ns_start To ns_end
                    ' Here the right-wall stages are updated when the parent has more than one
                    ' entry in MyWall, not by testing UseRightWall as the other handlers do.
                    If ModMain.DesignSections(ni).MyWall.GetUpperBound(0) > 0 Then
                        ModMain.DesignSections(ni).Stages(ns).UseLongTermConditions = CHK_UseLongTerm.Checked
                        ModMain.DesignSections(ni).StagesR(ns).UseLongTermConditions = CHK_UseLongTerm.Checked
                    Else
                        ModMain.DesignSections(ni).Stages(ns).UseLongTermConditions = CHK_UseLongTerm.Checked
                    End If

                Next
            Catch ex As Exception

            End Try


        Catch
            'dont do anything
        End Try
        MOD_DesignSections.ExamineAllLinks(ni, ModMain.DesignSections)
        Me.refreshViews()
        Me.Invalidate()
    End Sub

    Private Sub TimerCav_Tick(sender As Object, e As EventArgs) Handles TimerCav.Tick
        TimerCav.Enabled = True
        Dim ns As Integer
    End Sub


#End Region
End Class
