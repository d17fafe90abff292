Partial Public Class DeepMainElegant

#Region "Model tree, section list and context menus"

    ''' <summary>
    ''' Double click on a node opens the editor its path points to.
    ''' </summary>
    Private Sub TREE_ALL_DoubleClick(sender As Object, e As EventArgs) Handles TREE_ALL.DoubleClick
        Dim Ns() As Integer = Nothing
        Try
            SelectedTreeAllPath(Ns, True)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' A click selects the node under the pointer. The right button then opens CNTM_Right there.
    ''' </summary>
    Private Sub TREE_ALL_MouseClick(sender As Object, e As MouseEventArgs) Handles TREE_ALL.MouseClick
        Dim Ns() As Integer = Nothing
        Try
            Dim Node As TreeNode = TREE_ALL.GetNodeAt(e.X, e.Y)
            If Not Node Is Nothing Then TREE_ALL.SelectedNode = Node
            SelectedTreeAllPath(Ns, False)
            If e.Button = Windows.Forms.MouseButtons.Right Then
                CNTM_Right.Show(TREE_ALL, New Point(e.X, e.Y))
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Enter opens the selected node as a double click does; Delete deletes it.
    ''' </summary>
    Private Sub TREE_ALL_KeyDown(sender As Object, e As KeyEventArgs) Handles TREE_ALL.KeyDown
        Try
            If e.KeyCode = Keys.Enter Then
                TREE_ALL_DoubleClick(sender, Nothing)
                e.Handled = True
            ElseIf e.KeyCode = Keys.Delete Then
                RunTreeNodeAction(2)
                e.Handled = True
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs action 0 add, 2 delete, 3 activate or 4 deactivate on the selected tree node.
    ''' SelectedTreeAllPath_Action codes the wall elements (Ns(0) = 0, Ns(2) = 1) one lower
    ''' (1 delete, 2 activate, 3 deactivate), so the code is shifted for them here.
    ''' </summary>
    Private Sub RunTreeNodeAction(ByVal ActionType As Integer)
        Dim Ns() As Integer = Nothing
        Try
            SelectedTreeAllPath(Ns, False)
            If Ns Is Nothing Then Exit Sub
            Dim nAction As Integer = ActionType
            If ActionType >= 2 AndAlso Ns.GetUpperBound(0) >= 2 AndAlso Ns(0) = 0 AndAlso Ns(2) = 1 Then
                nAction = ActionType - 1
            End If
            SelectedTreeAllPath_Action(Ns, nAction)
        Catch ex As Exception
        End Try
        refreshViews()
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' The four items of the tree menu share one method; the item clicked chooses the action.
    ''' </summary>
    Private Sub CNTM_R_Items_Click(sender As Object, e As EventArgs) Handles CNTM_R_Add.Click, CNTM_R_Del.Click, CNTM_R_Act.Click, CNTM_R_Deact.Click
        If sender Is CNTM_R_Add Then
            RunTreeNodeAction(0)
        ElseIf sender Is CNTM_R_Del Then
            RunTreeNodeAction(2)
        ElseIf sender Is CNTM_R_Act Then
            RunTreeNodeAction(3)
        ElseIf sender Is CNTM_R_Deact Then
            RunTreeNodeAction(4)
        End If
    End Sub

    ''' <summary>
    ''' Enables the tree menu items for the selected node before the menu is used: nothing without
    ''' a node; add and delete for the groups SelectedTreeAllPath_Action acts on (all but soils 1
    ''' and materials 3); activate and deactivate only for the wall options. The model is not
    ''' touched.
    ''' </summary>
    Private Sub CNTM_Right_GotFocus(sender As Object, e As EventArgs) Handles CNTM_Right.GotFocus
        Dim Ns() As Integer = Nothing
        Dim bAdd As Boolean = False
        Dim bAct As Boolean = False
        Try
            If Not TREE_ALL.SelectedNode Is Nothing Then
                SelectedTreeAllPath(Ns, False)
                If Not Ns Is Nothing Then
                    bAdd = (Ns(0) <> 1 And Ns(0) <> 3)
                    bAct = (Ns(0) = 0)
                End If
            End If
        Catch ex As Exception
        End Try
        CNTM_R_Add.Enabled = bAdd
        CNTM_R_Del.Enabled = bAdd
        CNTM_R_Act.Enabled = bAct
        CNTM_R_Deact.Enabled = bAct
    End Sub

    ''' <summary>
    ''' Shows the clicked section: its open tab is selected and the ribbon is filled from it, as
    ''' a left click on the section tabs does.
    ''' </summary>
    Private Sub LST_Sections_Click(sender As Object, e As EventArgs) Handles LST_Sections.Click
        If FileIsBeingOpened = True Then Exit Sub
        Try
            Dim ds As Integer = nDesignSection
            Dim [iS] As Integer = DesignSections(ds).StageCur
            For Each T As TabPage In TabControlDesignSection.TabPages
                If T.Text = DesignSections(ds).Name Then
                    TabControlDesignSection.SelectTab(T)
                    Exit For
                End If
            Next
            UpdateNewGUIdesignSection(DesignSections(ds), DesignSections(ds).Stages([iS]))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Enter opens the section view, Delete deletes the section, F2 renames it.
    ''' </summary>
    Private Sub LST_Sections_KeyDown(sender As Object, e As KeyEventArgs) Handles LST_Sections.KeyDown
        Try
            Select Case e.KeyCode
                Case Keys.Enter
                    MNU_Section_VIEW_Click(sender, Nothing)
                    e.Handled = True
                Case Keys.Delete
                    deleteDesignSection()
                    e.Handled = True
                Case Keys.F2
                    editSectionName(nDesignSection)
                    e.Handled = True
            End Select
        Catch ex As Exception
        End Try
    End Sub

    Private Sub LST_Sections_MouseUp(sender As Object, e As MouseEventArgs) Handles LST_Sections.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            CNTM_Sections.Show(LST_Sections, e.Location)
        End If
    End Sub

    ''' <summary>
    ''' New unit system for the project: every section is converted (ModifyUnitsNew) after the
    ''' user confirms; the list item i is unit system i + 1. Results are reset, since they are in
    ''' the old units.
    ''' </summary>
    Private Sub listMeasurementUnits_SelectedValueChanged(sender As Object, e As EventArgs) Handles listMeasurementUnits.SelectedValueChanged
        If MyTabsAreUpdatingNow Then Exit Sub
        If FileIsBeingOpened = True Then Exit Sub
        Dim nOld, nNew As Integer
        Try
            nNew = listMeasurementUnits.SelectedIndex + 1
            If nNew < 1 Then Exit Sub
            nOld = DesignSections(nDesignSection).ProjectInfo.UnitSystem
            If nOld = nNew Then Exit Sub

            Dim sTitle As String = "Warning: Change unit system?"
            Dim sMessage As String = "All design sections will be converted to the new unit system and their results reset." & vbCrLf & "Would you like to proceed?"
            If LangNumber = 1 Then
                sTitle = "ParatiePlus: Avviso"
                sMessage = "Tutte le sezioni saranno convertite nel nuovo sistema di unita e i risultati azzerati." & vbCrLf & "Si desidera procedere?"
            End If
            If MsgBox(sMessage, MsgBoxStyle.YesNo, sTitle) <> MsgBoxResult.Yes Then
                ' The list goes back to the unit system of the section.
                MyTabsAreUpdatingNow = True
                Try
                    listMeasurementUnits.Text = listMeasurementUnits.Items(nOld - 1).ToString
                Catch ex As Exception
                End Try
                MyTabsAreUpdatingNow = False
                Exit Sub
            End If

            ModifyUnitsNew(nOld - 1, nNew - 1, UnitConvert, True, DesignSections)
            ResetProjectInfo(MODprojectInfo.GeneralInfo, nNew)
            ResetCalculatedDesignSection(DesignSections)
            Dim [iS] As Integer = DesignSections(nDesignSection).StageCur
            UpdateNewGUIdesignSection(DesignSections(nDesignSection), DesignSections(nDesignSection).Stages([iS]))
        Catch ex As Exception
        End Try
        refreshViews()
        Me.Invalidate()
    End Sub

    Private Sub CBX_LoadCombs_SelectionChangeCommitted(sender As Object, e As EventArgs) Handles CBX_LoadCombs.SelectionChangeCommitted
        If MyTabsAreUpdatingNow Then Exit Sub
        Dim ds As Integer
        Try
            ds = GetMyDSparent(DesignSections, nDesignSection)
            If CBX_LoadCombs.SelectedIndex <> DesignSections(ds).LoadCombinationIndex Then
                DesignSections(ds).LoadCombinationIndex = CBX_LoadCombs.SelectedIndex
                ResetCalculatedDesignSection(DesignSections(ds), False)
            End If
        Catch ex As Exception
        End Try
        ExamineAllLinks(ds, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

#End Region

End Class
