' Handles the stage tabs, the stage add, insert, delete and rename menu commands, a per-support
' statistics graph and the general activation context menu for a form control that works on the
' shared DesignSections array at index nSectionCur. The tab strip is kept in step with the current
' section's Stages array by Update_TBstages. Its behaviour is steered by the shared flags
' UpdateFormMainNewTabsNow, UpdateTabStagesNow and FileIsBeingOpened, which each stage command
' sets before and after calling it. Selecting a tab writes StageCur and redraws. Context menu
' items carry their command number in Tag and pass it, with the selected item, to
' Handle_ItemContextCommand, then clear the selection and redraw.
Partial Public Class FormMainNew
    Inherits System.Windows.Forms.UserControl

    'SUPPORTS STAT
    Private Sub MNU_Rstat_This_Click(sender As Object, e As EventArgs) Handles MNU_Rstat_This.Click
        'This provides statistical analysis of single support with respect to all stages
        If IsCalculated = False Then
            Exit Sub
        End If
        If DesignSections(nSectionCur).STAT_Use = False Then
            Exit Sub
        End If
        Dim j, i, k As Int32
        Dim nStage As Int32
        Dim DisplayString As String

        Dim ucost As Double

        nStage = DesignSections(nSectionCur).StageCur


        Dim nTotalElements As Int32 = DesignSections(nSectionCur).STAT_nITER
        ' The iteration count comes from the length of stage 0's STAT array, so nTotalElements is
        ' the last iteration index; for example, 500 stored iterations give 499, and the loops
        ' below run from 0 to 499.
        nTotalElements = DesignSections(nSectionCur).Stages(0).STAT.GetUpperBound(0)
        Dim nFail As Int32 = -1
        Dim valSTAT(nTotalElements) As Double
        ' An inactive support has no reaction in this stage, so the user is warned and no graph is
        ' made.
        If DesignSections(nSectionCur).Supports(CurrentSupport).IsActive(nStage) = False Then
            Dim strMsg As String = "Support not active for this stage." & vbCrLf & "Statistical results can not be generated."
            MsgBox(strMsg, , "Trench: Warning")
            Exit Sub
        End If
        Dim strTitle As String = "Support " & CurrentSupport & ": Stage: " & nStage & ": Support Reaction"
        Dim S As Double = DesignSections(nSectionCur).Supports(CurrentSupport).S
        ' Unit system 1 labels the reaction in k/ft and 2 in kN/m; any other value leaves the
        ' title without a unit.
        Select Case DesignSections(nSectionCur).ProjectInfo.UnitSystem
            Case 1
                strTitle &= " (k/ft)"
            Case 2
                strTitle &= " (kN/m)"
            Case Else

        End Select

        Dim nLastFailure As Int32 = -1
        Dim nFail2 As Int32 = 0
        Dim valMAXc, valMINc As Double
        Dim valSigma, valMAXs, valMINs As Double
        Dim bHasSpringFailure As Boolean
        Dim bHasStageFailure As Boolean
        ' When springs are used, iterations whose spring model failed are skipped. Surviving
        ' values are packed from index 0 upward with nFail as the last filled index, and nFail2
        ' counts the skipped iterations.
        If (DesignSections(nSectionCur).Stages(0).UseSprings) Then
            nStage = nStage
            If DesignSections(nSectionCur).Supports(CurrentSupport).IsActive(nStage) Then
                For i = 0 To nTotalElements
                    If DesignSections(nSectionCur).Stages(nStage).STAT(i).SpringHasFailed = False Then
                        nFail = nFail + 1
                        ReDim Preserve valSTAT(nFail)
                        ' Each stored value is the larger magnitude of the iteration's maximum and
                        ' minimum reaction for this support; for example, Rmax 12.5 and Rmin -18.0
                        ' give 18.0.
                        valSTAT(nFail) = Math.Max(Math.Abs(DesignSections(nSectionCur).Stages(nStage).STAT(i).Rmax(CurrentSupport)), Math.Abs(DesignSections(nSectionCur).Stages(nStage).STAT(i).Rmin(CurrentSupport)))
                    Else
                        nFail2 += 1
                    End If
                Next
                ' If nFail is still -1, no iteration survived, so there is nothing to plot.
                If nFail < 0 Then
                    MsgBox("Model failure in all iterations." & vbCrLf & "Statistical results can not be generated.", , "Trench: Warning")
                    Exit Sub
                End If
            End If
            'For stage:
            If nFail2 > 0 Then
                ' The failure share is taken over all iterations and appended as a second title
                ' line; for example, 37 failures with upper index 999 give 37*100/1000 = 3.7 %.
                strTitle = strTitle & vbCrLf & " Note: " & Math.Round(nFail2 * 100 / (nTotalElements + 1), 1) & " %" & "Model Failure, Results Not Included"

            End If

        Else
            nStage = nStage
            ' Without springs, no iteration is excluded, so index i of valSTAT maps one to one to
            ' iteration i.
            For i = 0 To nTotalElements
                valSTAT(i) = Math.Max(Math.Abs(DesignSections(nSectionCur).Stages(nStage).STAT(i).Rmax(CurrentSupport)), Math.Abs(DesignSections(nSectionCur).Stages(nStage).STAT(i).Rmin(CurrentSupport)))
            Next
        End If
        bHasSpringFailure = False
        bHasStageFailure = False
        i = CurrentSupport
        nStage = nStage
        ' The upper confidence value passed to the graph is the larger magnitude of the confidence
        ' Rmax and Rmin for this support, while valMINc keeps the raw Rmin value.
        valMAXc = DesignSections(nSectionCur).Stages(nStage).STAT_ConfidenceParameters.Rmax(i)
        valMINc = DesignSections(nSectionCur).Stages(nStage).STAT_ConfidenceParameters.Rmin(i)
        valMAXc = Math.Max(Math.Abs(valMAXc), Math.Abs(valMINc))
        If DesignSections(nSectionCur).Stages(nStage).STAT_ConfidenceParameters.SpringHasFailed = False Then
            bHasSpringFailure = True
        End If

        ' The graph receives the collected magnitudes, the unit system, the title and both
        ' confidence values; the other literal arguments are passed as they stand.
        Dim FRMStat As New FRM_StatisticsGraph(1, _
                                               DesignSections(nSectionCur).ProjectInfo.UnitSystem, _
                                               valSTAT, 5, 12, strTitle, valMINc, valMAXc, False, _
                                               True)

        ' Errors while showing the graph window are swallowed, so a failure here leaves no
        ' message.
        Try
            FRMStat.Show()
        Catch ex As Exception

        End Try
    End Sub

    Private Sub ToolBar1_ButtonClick(sender As Object, e As ToolBarButtonClickEventArgs)

    End Sub
    ''' <summary>
    ''' Makes TB hold one tab per stage of DS by one of two paths. It trims surplus tabs when
    ''' UpdateFormMainNewTabsNow is set and there are more tabs than stages. Otherwise it clears and
    ''' re-adds every tab when UpdateTabStagesNow is set or the tab count no longer matches.
    ''' </summary>
    Private Sub Update_TBstages(ByRef DS As DesignSection, ByRef TB As TabControl)
        Dim nstages, mstages, k As Int32
        Dim newstage As String
        If UpdateFormMainNewTabsNow = True Then
            mstages = DS.StageCur
            nstages = DS.Stages.GetUpperBound(0)
            ' On the trim path, StageCur points past the last stage or before the last tab, and
            ' there are more tabs than stages. StageCur moves to the last stage and surplus tabs
            ' are removed from the end; for example, 6 tabs with stages 0..4 lose only tab 5. Both
            ' flags are cleared, so no rebuild follows.
            If (mstages > DS.Stages.GetUpperBound(0) Or mstages < (TB.TabPages.Count - 1)) Then
                If (TB.TabPages.Count > nstages + 1) Then
                    UpdateFormMainNewTabsNow = False
                    DS.StageCur = nstages
                    TB.SelectTab(nstages)
                    For k = TB.TabPages.Count - 1 To nstages + 1 Step -1
                        TB.TabPages.RemoveAt(k)
                    Next k
                    UpdateTabStagesNow = False
                    Exit Sub
                End If
            End If
        End If
        Try
            mstages = TB.TabPages.Count - 1
            If Not FileIsBeingOpened Then
                ' Outside file loading, a tab count that differs from the stage count forces a
                ' rebuild. The jump to clear_done goes straight to re-adding the tabs, past the
                ' flag test and the second clear.
                If mstages <> DS.Stages.GetUpperBound(0) Then
                    UpdateTabStagesNow = True
                    TB.TabPages.Clear()
                    GoTo clear_done
                End If
            End If
        Catch ex As Exception

        End Try

        ' With no rebuild requested, or while a file is opening, the tabs are left as they are.
        If UpdateTabStagesNow = False Or FileIsBeingOpened Then
        ElseIf UpdateTabStagesNow = True Then

            Try
                mstages = TB.TabPages.Count
                If mstages >= 1 Then
                    TB.TabPages.Clear()
                End If
            Catch ex As Exception
                ' If clearing the tabs throws, the control disposes itself.
                Try
                    Me.Dispose()
                Catch exd As Exception

                End Try

            End Try
clear_done:
            Try
                nstages = DS.Stages.GetUpperBound(0)
                ' Tabs are added in stage order, so tab k always shows stage k;
                ' TBStages_IndexChanged relies on this when it maps SelectedIndex to StageCur.
                For k = 0 To nstages

                    newstage = "Stage " & k
                    ' A name of a single space marks an unnamed stage. It is replaced by "Stage k"
                    ' on the stage and, when a right wall is used, on the matching StagesR entry,
                    ' where errors are ignored.
                    If DS.Stages(k).Name = " " Then
                        DS.Stages(k).Name = newstage
                        If DS.UseRightWall = True Then
                            Try
                                DS.StagesR(k).Name = newstage
                            Catch

                            End Try
                        End If
                    End If

                    ' A stage with an empty name gets the "Stage k" caption on its tab, but the
                    ' stored name is not changed.
                    If DS.Stages(k).Name <> "" Or DS.Stages(k).Name = " " Then
                        newstage = DS.Stages(k).Name
                    End If
                    TB.TabPages.Add(newstage)
                Next k

            Catch ex As Exception

            End Try
            ' Clearing the flag ends the rebuild request, so later calls do not rebuild again.
            UpdateTabStagesNow = False
        End If
    End Sub
    ''' <summary>
    ''' Handles both TabIndexChanged and SelectedIndexChanged. When UpdateFormMainNewTabsNow is set,
    ''' it clears the flag and forces the selection back to StageCur. That re-raises the event,
    ''' which now takes the other branch and exits because the index already equals StageCur.
    ''' </summary>
    Public Sub TBStages_IndexChanged(sender As Object, e As EventArgs) Handles TBC_Stages.TabIndexChanged, TBC_Stages.SelectedIndexChanged

        Dim n As Int32
        If UpdateFormMainNewTabsNow = True Then
            n = DesignSections(nSectionCur).StageCur
            UpdateFormMainNewTabsNow = False
            UpdateTabViewsNow = True
            TBC_Stages.SelectedIndex = DesignSections(nSectionCur).StageCur
            TBC_Stages.SelectedTab = TBC_Stages.TabPages(n)
        Else
            Try
                n = TBC_Stages.SelectedIndex
            Catch ex As Exception
            End Try
            ' During a tab rebuild or a file load, tab selections happen only as side effects, so
            ' the event must not change StageCur.
            If (UpdateTabStagesNow = False And FileIsBeingOpened = False) Then
                ' A real user switch copies the tab index into StageCur and redraws, and
                ' UpdateTabViewsNow stays set on this path. A negative index, meaning no tab is
                ' selected, is ignored.
                If n >= 0 AndAlso n <> DesignSections(nSectionCur).StageCur Then
                    UpdateGenTreeNow = False 'VB6 BASED
                    UpdateTabViewsNow = True
                    DesignSections(nSectionCur).StageCur = n
                    Me.ParentForm.Invalidate()
                    DrawRoutines123()
                    Exit Sub
                Else
                    Exit Sub
                End If
            Else
                ' While the tabs are rebuilt (or a file opens) the event is ignored.
                Exit Sub
            End If
        End If
        ' Only the forced path reaches this point. StageCur is rewritten with the same value and
        ' the drawing is refreshed before UpdateTabViewsNow is cleared.
        Try
            If n >= 0 Then
                DesignSections(nSectionCur).StageCur = n
                DrawRoutines123()
            End If

        Catch ex As Exception

        End Try

        UpdateTabViewsNow = False
        Try
            UpdateGenTreeNow = False 'VB6 BASED
            Me.ParentForm.Invalidate()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' nMSG starts at 6, the Yes result of MsgBox. Without results, the stage is added with no
    ''' prompt. With results, only Yes adds it, while No or Cancel leave the stages unchanged.
    ''' </summary>
    Private Sub AddStageToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AddStageToolStripMenuItem.Click

        UpdateTabStagesNow = False
        doNotRepaint = True
        Dim mstring As String
        Dim nMSG As Int32 = 6
        Dim mtitle As String
        If IsCalculated = True Then
            Beep()
            ' LangNumber 1 selects Italian text for the prompt.
            If LangNumber = 1 Then
                If LangNumber = 1 Then
                    mtitle = "ParatiePlus: Avviso"
                    mstring = "Questa azione cancellerà i risultati dell’analisi precedente." & vbCrLf
                    mstring = mstring & "Si desidera procedere?"
                End If
            Else
                mtitle = "DeepXcav: Warning results will be reset"
                mstring = "WARNING: THIS ACTION WILL RESET THE ANALYSIS RESULTS." & vbCrLf
                mstring = mstring & "Do you want to proceed ?"
            End If
            nMSG = MsgBox(mstring, MsgBoxStyle.YesNoCancel, mtitle)
        End If
        If nMSG = 6 Then
            AddStageDS(DesignSections, nSectionCur)
        End If
        ' Whether or not a stage was added, the tabs are rebuilt and the last stage becomes
        ' current, and the tab selection is then set to it.
        Me.UpdateTabStagesNow = True
        Update_TBstages(DesignSections(nSectionCur), TBC_Stages)
        DesignSections(nSectionCur).StageCur = DesignSections(nSectionCur).Stages.GetUpperBound(0)
        UpdateGenTreeNow = True 'VB6 BASED
        doNotRepaint = False
        Me.ParentForm.Invalidate()
        Try
            TBC_Stages.SelectedIndex = DesignSections(nSectionCur).StageCur
        Catch ex As Exception

        End Try
        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Deleting always asks for confirmation. Only Yes (6) deletes, with UserIsDeletingStagesNow
    ''' set while DeleteStageDS runs.
    ''' </summary>
    Private Sub DeleteStageToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles DeleteStageToolStripMenuItem.Click
        doNotRepaint = True
        Dim nMSG As Int32
        UpdateTabStagesNow = False
        Dim mst As String
        mst = "WARNING: THIS ACTION WILL DELETE THE CURRENT STAGE: " & DesignSections(nSectionCur).Stages(DesignSections(nSectionCur).StageCur).Name & vbCrLf
        mst = mst & "Do you want to delete the current stage (" & DesignSections(nSectionCur).StageCur & ")?"
        Dim msgDeleteStage As String = "DeepXcav: Warning Delete STAGE?"

        If LangNumber = 1 Then
            msgDeleteStage = "ParatiePlus:Avviso. Fase da eliminare"
            mst = "Avviso: quest’azione eliminerà la fase corrente: " & DesignSections(nSectionCur).Stages(DesignSections(nSectionCur).StageCur).Name & vbCrLf
            mst = mst & "Si desidera eliminare la fase corrente (" & DesignSections(nSectionCur).StageCur & ")?"
        End If

        nMSG = MsgBox(mst, MsgBoxStyle.YesNoCancel, msgDeleteStage)
        If nMSG = 6 Then
            UserIsDeletingStagesNow = True
            DeleteStageDS(DesignSections, nSectionCur, DesignSections(nSectionCur).StageCur, False)
        End If
        ' StageCur is then clamped to the range from 0 to the last stage index; for example, with
        ' stages 0..2 left, a StageCur of 3 becomes 2.
        DesignSections(nSectionCur).StageCur = Math.Max(DesignSections(nSectionCur).StageCur, 0)
        Dim cid() As Int32
        Try
            DesignSections(nSectionCur).StageCur = Math.Min(DesignSections(nSectionCur).StageCur, DesignSections(nSectionCur).Stages.GetUpperBound(0))
            Dim ndstypeCONTRACTOR As Int32 = GetMyDSparent(DesignSections, nSectionCur)
            Dim ncs As Int32 = DesignSections(nSectionCur).StageCur
            ' Child sections from FindAllChildrenIndexes, and the parent section, get StageCur one
            ' below the current stage but not below 0; for example, 2 gives 1. nMSG is reused here
            ' as the last child index.
            FindAllChildrenIndexes(cid, nSectionCur)
            Dim nid, i As Int32
            If cid IsNot Nothing Then

                nMSG = cid.GetUpperBound(0)

                For i = 0 To nMSG
                    nid = cid(i)
                    DesignSections(nid).StageCur = Math.Max(0, ncs - 1)
                Next
                DesignSections(ndstypeCONTRACTOR).StageCur = Math.Max(0, ncs - 1)
            End If
            TBC_Stages.SelectTab(DesignSections(nSectionCur).StageCur)
        Catch ex As Exception

        End Try
        UpdateTabStagesNow = True
        UserIsDeletingStagesNow = False
        ' Setting UpdateFormMainNewTabsNow lets the next Update_TBstages call trim surplus tabs.
        ' It also lets TBStages_IndexChanged force the selection back to StageCur.
        UpdateFormMainNewTabsNow = True
        UpdateGenTreeNow = True 'VB6 BASED
        doNotRepaint = False
        Me.ParentForm.Invalidate()


        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Inserting resets IsCalculated without asking and inserts at the current stage index. Nstages
    ''' then stores the last stage index; for example, six stages give Nstages 5.
    ''' </summary>
    Private Sub InsertStageToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles InsertStageToolStripMenuItem.Click
        IsCalculated = False
        doNotRepaint = True
        UpdateTabStagesNow = False
        Dim nstagenow As Int32 = DesignSections(nSectionCur).StageCur
        InsertStageDS(DesignSections, nSectionCur, DesignSections(nSectionCur).StageCur)
        DesignSections(nSectionCur).Nstages = DesignSections(nSectionCur).Stages.GetUpperBound(0)
        UpdateTabStagesNow = True
        Update_TBstages(DesignSections(nSectionCur), TBC_Stages)
        Try
            ' The tab at the saved index is selected first, and the tab at StageCur later. Errors
            ' from an out-of-range index are ignored in both cases.
            TBC_Stages.SelectedIndex = nstagenow
        Catch ex As Exception
        End Try

        UpdateGenTreeNow = True  'VB6 BASED
        doNotRepaint = False
        Me.ParentForm.Invalidate()
        Try

            TBC_Stages.SelectedIndex = DesignSections(nSectionCur).StageCur
        Catch ex As Exception

        End Try

        Me.Refresh()
    End Sub

    ''' <summary>
    ''' Renaming places the MTXT_VAL box over MTXT_Command with the same position and size, fills it
    ''' with the selected stage's name and focuses it. The name is committed when the box loses
    ''' focus.
    ''' </summary>
    Private Sub EditNameToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EditNameToolStripMenuItem.Click

        Dim nstage As Int32
        Try
            nstage = TBC_Stages.SelectedIndex

            MTXT_VAL.Left = MTXT_Command.Left
            MTXT_VAL.Top = MTXT_Command.Top
            MTXT_VAL.Height = MTXT_Command.Height
            MTXT_VAL.Width = MTXT_Command.Width
            MTXT_VAL.Text = DesignSections(nSectionCur).Stages(nstage).Name
            MTXT_VAL.BringToFront()
            MTXT_VAL.Visible = True
            MTXT_VAL.Show()
            MTXT_VAL.Focus()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Non-empty text is written to the stage at the selected tab index in the parent section from
    ''' GetMyDSparent, and to its right-wall stage when one is used. Empty text leaves the name
    ''' unchanged. The tab caption is updated directly, without a tab rebuild.
    ''' </summary>
    Private Sub MTXT_VAL1(sender As Object, e As EventArgs) Handles MTXT_VAL.LostFocus
        MTXT_VAL.Hide()
        MTXT_VAL.Visible = False

        Try

            Dim stgNAME As String = MTXT_VAL.Text
            Dim nstage As Int32 = TBC_Stages.SelectedIndex
            If stgNAME <> "" Then
                Dim ndstypeCONTRACTOR As Int32 = GetMyDSparent(DesignSections, nSectionCur)
                DesignSections(ndstypeCONTRACTOR).Stages(nstage).Name = stgNAME
                If DesignSections(ndstypeCONTRACTOR).UseRightWall = True Then
                    DesignSections(ndstypeCONTRACTOR).StagesR(nstage).Name = stgNAME
                End If

                TBC_Stages.TabPages(nstage).Text = stgNAME
                ExamineAllLinks(ndstypeCONTRACTOR, DesignSections)
                UpdateGenTreeNow = True  'VB6 BASED
                Me.ParentForm.Invalidate()
            End If

        Catch ex As Exception

        End Try
    End Sub
    Private Sub MTXT_VAL1_KeyPressed(sender As Object, e As KeyEventArgs) Handles MTXT_VAL.KeyDown
        ' Key value 13 is Enter. Moving focus to the control makes the box lose focus, which
        ' commits the name.
        If e.KeyValue = 13 Then Me.Focus()
    End Sub
    Public Function Gen_Men_L(sender As Object, e As EventArgs) Handles GeneralActMenu.Popup


    End Function
    ''' <summary>
    ''' Reads a command number from the sender's Tag; if the conversion throws, the result stays 0.
    ''' </summary>
    Public Function Gen_Men(sender As Object, e As EventArgs) Handles GeneralActMenu.Disposed
        Dim ncommand As Int32
        Try
            ncommand = sender.Tag

        Catch ex As Exception

        End Try

        Return ncommand
    End Function
    ''' <summary>
    ''' Every Gen_ handler below follows the same pattern. It reads the command number from the
    ''' clicked item's Tag (0 when the conversion throws) and records it in CurrentGenMenuCommand.
    ''' It applies the command to the item in CurrentItemType and CurrentItemIndex, passing the
    ''' current stage, the parent section's last stage index and the parent section. It then
    ''' re-checks links and resets the item to -1, so a later click does not act on it again.
    ''' </summary>
    Public Function Gen_Act_Click(sender As Object, e As EventArgs) As Int32 Handles Gen_Act.Click
        Dim ncommand As Int32
        Dim ndstypeCONTRACTOR As Int32 = GetMyDSparent(DesignSections, nSectionCur)
        Try
            ncommand = sender.Tag.ToString
        Catch ex As Exception

        End Try
        ' This handler also stores the command on GeneralActMenu.Tag, as the Deact, Edit1 and
        ' FromAct handlers do.
        GeneralActMenu.Tag = ncommand
        CurrentGenMenuCommand = ncommand

        Handle_ItemContextCommand(CurrentItemType, CurrentItemIndex, ncommand, DesignSections(nSectionCur).StageCur, DesignSections(ndstypeCONTRACTOR).Stages.GetUpperBound(0), DesignSections(ndstypeCONTRACTOR))
        ExamineAllLinks(ndstypeCONTRACTOR, DesignSections)
        CurrentItemType = -1
        CurrentItemIndex = -1
        DrawRoutines123()
        Me.ParentForm.Invalidate()
        Return ncommand
    End Function
    Public Function Gen_Deact_Click(sender As Object, e As EventArgs) As Int32 Handles Gen_Deact.Click
        Dim ncommand As Int32
        Dim ndstypeCONTRACTOR As Int32 = GetMyDSparent(DesignSections, nSectionCur)
        Try
            ncommand = sender.Tag
        Catch ex As Exception

        End Try
        GeneralActMenu.Tag = ncommand
        CurrentGenMenuCommand = ncommand

        Handle_ItemContextCommand(CurrentItemType, CurrentItemIndex, ncommand, DesignSections(nSectionCur).StageCur, DesignSections(ndstypeCONTRACTOR).Stages.GetUpperBound(0), DesignSections(ndstypeCONTRACTOR))
        ExamineAllLinks(ndstypeCONTRACTOR, DesignSections)
        CurrentItemType = -1
        CurrentItemIndex = -1
        DrawRoutines123()
        Me.ParentForm.Invalidate()

        Return ncommand
    End Function
    Public Function Gen_Edit1_Click(sender As Object, e As EventArgs) As Int32 Handles Gen_Edit1.Click
        Dim ncommand As Int32
        Dim ndstypeCONTRACTOR As Int32 = GetMyDSparent(DesignSections, nSectionCur)
        Try
            ncommand = sender.Tag
        Catch ex As Exception

        End Try
        GeneralActMenu.Tag = ncommand
        CurrentGenMenuCommand = ncommand

        Handle_ItemContextCommand(CurrentItemType, CurrentItemIndex, ncommand, DesignSections(nSectionCur).StageCur, DesignSections(ndstypeCONTRACTOR).Stages.GetUpperBound(0), DesignSections(ndstypeCONTRACTOR))
        ExamineAllLinks(ndstypeCONTRACTOR, DesignSections)
        CurrentItemType = -1
        CurrentItemIndex = -1
        DrawRoutines123()
        ' This handler also sets UpdateGenTreeNow and UpdateTreeAll, as do the FromAct and
        ' FromDeact handlers; the others leave these flags untouched.
        UpdateGenTreeNow = True
        UpdateTreeAll = True
        Me.ParentForm.Invalidate()

        Return ncommand
    End Function
    Public Function Gen_FromAct_Click(sender As Object, e As EventArgs) As Int32 Handles Gen_FromAct.Click
        Dim ncommand As Int32
        Dim ndstypeCONTRACTOR As Int32 = GetMyDSparent(DesignSections, nSectionCur)
        Try
            ncommand = sender.Tag
        Catch ex As Exception

        End Try
        GeneralActMenu.Tag = ncommand
        CurrentGenMenuCommand = ncommand

        Handle_ItemContextCommand(CurrentItemType, CurrentItemIndex, ncommand, DesignSections(nSectionCur).StageCur, DesignSections(ndstypeCONTRACTOR).Stages.GetUpperBound(0), DesignSections(ndstypeCONTRACTOR))
        ExamineAllLinks(ndstypeCONTRACTOR, DesignSections)
        ' Unlike the other handlers, this one skips DrawRoutines123 and only invalidates the
        ' parent form.
        CurrentItemType = -1
        CurrentItemIndex = -1
        UpdateGenTreeNow = True
        UpdateTreeAll = True
        Me.ParentForm.Invalidate()

        Return ncommand
    End Function
    Public Function Gen_FromDeact_Click(sender As Object, e As EventArgs) As Int32 Handles Gen_FromDeact.Click
        Dim ncommand As Int32
        Dim ndstypeCONTRACTOR As Int32 = GetMyDSparent(DesignSections, nSectionCur)
        Try
            ncommand = sender.Tag

        Catch ex As Exception

        End Try
        CurrentGenMenuCommand = ncommand

        Handle_ItemContextCommand(CurrentItemType, CurrentItemIndex, ncommand, DesignSections(nSectionCur).StageCur, DesignSections(ndstypeCONTRACTOR).Stages.GetUpperBound(0), DesignSections(ndstypeCONTRACTOR))
        ExamineAllLinks(ndstypeCONTRACTOR, DesignSections)
        CurrentItemType = -1
        CurrentItemIndex = -1
        DrawRoutines123()
        UpdateGenTreeNow = True
        UpdateTreeAll = True
        Me.ParentForm.Invalidate()

        Return ncommand
    End Function
    Public Function Gen_BeforeAct_Click(sender As Object, e As EventArgs) As Int32 Handles Gen_BeforeAct.Click
        Dim ncommand As Int32
        Dim ndstypeCONTRACTOR As Int32 = GetMyDSparent(DesignSections, nSectionCur)
        Try
            ncommand = sender.Tag

        Catch ex As Exception

        End Try
        CurrentGenMenuCommand = ncommand

        Handle_ItemContextCommand(CurrentItemType, CurrentItemIndex, ncommand, DesignSections(nSectionCur).StageCur, DesignSections(ndstypeCONTRACTOR).Stages.GetUpperBound(0), DesignSections(ndstypeCONTRACTOR))
        ExamineAllLinks(ndstypeCONTRACTOR, DesignSections)
        CurrentItemType = -1
        CurrentItemIndex = -1
        DrawRoutines123()
        Me.ParentForm.Invalidate()

        Return ncommand
    End Function

    Public Function Gen_BeforeDeact_Click(sender As Object, e As EventArgs) As Int32 Handles Gen_BeforeDeact.Click
        Dim ncommand As Int32
        Dim ndstypeCONTRACTOR As Int32 = GetMyDSparent(DesignSections, nSectionCur)
        Try
            ncommand = sender.Tag
        Catch ex As Exception

        End Try
        CurrentGenMenuCommand = ncommand

        Handle_ItemContextCommand(CurrentItemType, CurrentItemIndex, ncommand, DesignSections(nSectionCur).StageCur, DesignSections(ndstypeCONTRACTOR).Stages.GetUpperBound(0), DesignSections(ndstypeCONTRACTOR))
        ExamineAllLinks(ndstypeCONTRACTOR, DesignSections)
        CurrentItemType = -1
        CurrentItemIndex = -1
        DrawRoutines123()
        Me.ParentForm.Invalidate()

        Return ncommand
    End Function
    ''' <summary>
    ''' One handler serves both the activate-all and deactivate-all items, and only the Tag value
    ''' tells them apart.
    ''' </summary>
    Public Function Gen_AllAct_Click(sender As Object, e As EventArgs) As Int32 Handles Gen_AllAct.Click, Gen_AllDeact.Click
        Dim ncommand As Int32
        Dim ndstypeCONTRACTOR As Int32 = GetMyDSparent(DesignSections, nSectionCur)
        Try
            ncommand = sender.Tag
        Catch ex As Exception

        End Try
        CurrentGenMenuCommand = ncommand

        Handle_ItemContextCommand(CurrentItemType, CurrentItemIndex, ncommand, DesignSections(nSectionCur).StageCur, DesignSections(ndstypeCONTRACTOR).Stages.GetUpperBound(0), DesignSections(ndstypeCONTRACTOR))
        ExamineAllLinks(ndstypeCONTRACTOR, DesignSections)
        CurrentItemType = -1
        CurrentItemIndex = -1
        DrawRoutines123()
        Me.ParentForm.Invalidate()

        Return ncommand
    End Function

End Class
