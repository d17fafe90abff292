' Keeps the shared DesignSections array in step with the tab pages that show it, where each tab
' holds a docked FormMainNew built for one section index. Adding, copying, renaming and deleting
' change the array first. After that, the tabs, the LST_Sections list and TREE_ALL are rebuilt
' from it through Update_DesignSectionElegant and Update_TreeALL. Tabs are found by matching their
' caption to a section's Name, and tabFormHash maps each tab to its form so section indexes can be
' shifted after a delete. nDesignSection is the current section index; list selection and the add
' routines set it, and most handlers read it. Each step sits in its own Try, so a failure in one
' refresh does not stop the steps after it.
Partial Public Class DeepMainElegant
    Inherits System.Windows.Forms.Form

    Public tabFormHash As Dictionary(Of TabPage, FormMainNew)
    '####################################
    'per la gestione della pagina design
    '####################################
    Private Sub LST_Sections_DoubleClick(ByVal sender As Object, ByVal e As System.EventArgs)
        '----------------------
        'Apro Nuova Design section View
        '----------------------
        Try
            ' Opens a view on the current section: the form is built for index nDesignSection, put
            ' in a new tab captioned with the section name, selected, and the tab is stored on the
            ' section as TabContainer.
            Dim newForm As FormMainNew = New FormMainNew(nDesignSection)
            Dim newTab As TabPage = New TabPage(DesignSections(nDesignSection).Name)

            newTab.Controls.Add(newForm)

            TabControlDesignSection.TabPages.Add(newTab)
            TabControlDesignSection.SelectTab(newTab)

            DesignSections(nDesignSection).TabContainer = newTab

            newForm.Dock = DockStyle.Fill

            ' Registering the tab lets deleteDesignSection later reach the hosted form and shift
            ' its section index.
            tabFormHash.Add(newTab, newForm)

        Catch ex As Exception

        End Try


    End Sub
    Private Sub MNU_Sections_Edit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MNU_Sections_Edit.Click, btnEditSection.Click
        Dim oSection As String = DesignSections(nDesignSection).Name
        ' Renaming always acts on the current selection nDesignSection.
        editSectionName(nDesignSection)
        Try

        Catch ex As Exception

        End Try
    End Sub
    Private Sub editSectionName(ByVal nDES As Integer)
        Try
            Dim sTitle, sMessage As String

            Dim nCur As Integer = nDES
            ' The old name is kept so that tabs still captioned with it can be found and retitled
            ' once the rename is accepted.
            Dim oSection As String = DesignSections(nCur).Name
            ' LangNumber 1 selects the Italian prompts; any other value falls back to English.
            If LangNumber = 1 Then
                'Italian
                sTitle = "Modifica sezione"
                sMessage = "Inserisci il nuovo nome della sezione:"
            Else
                'English
                sTitle = "Section Edit"
                sMessage = "Insert the new section name:"

            End If
            ' The input dialog opens pre-filled with the current name.
            Dim FRM As New FRM_GenericInput(sTitle, sMessage, DesignSections(nCur).Name)

            'If it isn't cancelled AND given value isn't void => rename
            If FRM.ShowDialog = Windows.Forms.DialogResult.OK And FRM.getValue <> "" Then
                ' VB's And does not short-circuit, so getValue is read even after Cancel; the name
                ' changes only when the result is OK and the value is non-empty.
                DesignSections(nCur).Name = FRM.getValue
                'SetUp Dei Control dello Stage
                'All
                Try
                    ' The list controls are rebuilt first so both LST_Sections and
                    ' listDesignSections show the new name.
                    Update_DesignSectionElegant(LST_Sections, listDesignSections, DesignSections)
                Catch ex As Exception
                End Try

                Try
                    Dim i As Integer
                    ' Every tab whose caption equals the old name gets the new one. Tabs are
                    ' matched by caption elsewhere, so without this the View command would open a
                    ' second tab and delete would not remove this one.
                    For i = 0 To Me.TabControlDesignSection.TabCount - 1
                        If Me.TabControlDesignSection.TabPages(i).Text = oSection Then
                            Me.TabControlDesignSection.TabPages(i).Text = DesignSections(nCur).Name
                        End If
                    Next
                Catch ex As Exception
                End Try
                Try
                    Update_TreeALL(TREE_ALL, False, 0, True)
                Catch ex As Exception
                End Try
            End If
            ' The dialog is disposed whether or not the rename was accepted.
            FRM.Dispose()

        Catch ex As Exception
        End Try
        ' Sits outside the Try, so the list images are refreshed even when something above failed.
        updateSectionListImages()
    End Sub

    Private Sub MNU_Section_Add_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MNU_Section_Add.Click
        ' -1 asks addNewDesignSection for a new section rather than a copy of an existing one.
        addNewDesignSection(-1)
        updateSectionListImages()
        ' addNewDesignSection has already opened a tab captioned with the new section's name, so
        ' this lookup normally finds and selects that tab instead of opening another.
        AddNewViewForDS(DesignSections.GetUpperBound(0))
    End Sub
    ''' <summary>
    ''' Appends one section: a new one when nBaseDSOptional is negative, otherwise one built from
    ''' that index with the extra True flag. Success is judged by comparing the array's upper bound
    ''' before and after. If ADD_DesignSection fails or adds nothing, no tab is opened and the
    ''' selection stays as it was; only the tree refresh still runs.
    ''' </summary>
    Private Sub addNewDesignSection(Optional nBaseDSOptional As Integer = -1)
        Dim N1 As Integer
        Dim nDesignSectionNew As Integer

        '----------------------
        'Choose DesingSection Num
        '----------------------
        Try
            ' Upper bound before adding; for example, with 3 sections N1 = 2, and a successful add
            ' makes the new index 3.
            N1 = DesignSections.GetUpperBound(0)
            If nBaseDSOptional < 0 Then
                MOD_DesignSections.ADD_DesignSection(DesignSections, False)
            Else
                MOD_DesignSections.ADD_DesignSection(DesignSections, nBaseDSOptional, True)
            End If

        Catch ex As Exception
        End Try


        'Apro Nuova Design section View
        Try

            nDesignSectionNew = DesignSections.GetUpperBound(0)

            ' Only a grown array counts as a new section, so a failed add never creates a tab for
            ' an existing index.
            If nDesignSectionNew > N1 Then
                Dim newForm As FormMainNew = New FormMainNew(nDesignSectionNew)
                Dim newTab As TabPage = New TabPage(DesignSections(nDesignSectionNew).Name)

                newTab.Controls.Add(newForm)
                newForm.Dock = DockStyle.Fill

                TabControlDesignSection.TabPages.Add(newTab)
                TabControlDesignSection.SelectTab(newTab)

                ' The new tab is recorded on the section and in tabFormHash, as in the other
                ' tab-creating paths.
                DesignSections(nDesignSectionNew).TabContainer = newTab
                tabFormHash.Add(newTab, newForm)
            End If
        Catch ex As Exception

        End Try


        Try
            'SetUp Dei Control dello Stage
            'All
            If nDesignSectionNew > N1 Then

                Update_DesignSectionElegant(LST_Sections, listDesignSections, DesignSections)

                ' The list selection is replaced by the new index, which may fire
                ' LST_Sections_SelectedIndexChanged; the assignment below sets nDesignSection to
                ' the new index regardless.
                LST_Sections.SelectedIndices.Clear()
                LST_Sections.SelectedIndices.Add(nDesignSectionNew)

                nDesignSection = nDesignSectionNew
            End If

        Catch ex As Exception
        End Try

        Try

            ' The tree is rebuilt even when no section was added.
            Update_TreeALL(TREE_ALL, False, 0, True)

        Catch ex As Exception
        End Try

    End Sub

    Private Sub MNU_Section_AddAsNew_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MNU_Sections_AddAsNew.Click
        Dim nBase As Integer
        ' Math.Max turns a current index of -1 into 0, so the base is never negative and
        ' addNewDesignSection always takes its copy branch.
        nBase = Math.Max(nDesignSection, 0)
        addNewDesignSection(nBase)
        ' Selects the tab that addNewDesignSection opened for the new last section, or opens one
        ' if no tab carries that name.
        AddNewViewForDS(DesignSections.GetUpperBound(0))


        updateSectionListImages()
    End Sub

    ''' <summary>
    ''' Removes the current section after a Yes, and refuses when any other section links to it.
    ''' Later sections are copied down one slot, link indexes above the removed slot are
    ''' decremented, and open views have their nSectionCur shifted the same way. When only one
    ''' section exists (N1 = 0), nothing is removed, so at least one section always remains.
    ''' </summary>
    Private Sub deleteDesignSection()
        Dim i As Integer
        Dim bL As Boolean
        Dim nI As Integer
        Dim k As Integer
        Dim nCur As Integer
        Dim nSec As Integer
        Dim N1 As Integer
        Dim nBase As Integer
        Dim vecLinked() As Integer
        Dim nLinked As Integer
        Dim sFrom As String
        Dim sTitle As String
        Dim sLinked As String

        Try

            If LangNumber = 1 Then
                'Italian
                sTitle = "Trench: AVVISO"
                sFrom = "Questa azione cancellerà permanentemente questa sezione." & vbCrLf
                sFrom &= "Vuoi proseguire?"
            Else
                'English
                sTitle = "Trench: WARNING"
                sFrom = "This action will permanently DELETE this section." & vbCrLf
                sFrom &= "Do you really want to proceed?"

            End If
            ' Only Yes goes on; No and Cancel skip straight to the list and tree refresh at the
            ' end.
            nI = MsgBox(sFrom, MsgBoxStyle.YesNoCancel, sTitle)
            nCur = nDesignSection
            ' -1 means no linking section has been found yet; it is incremented before each ReDim,
            ' so vecLinked holds exactly nLinked + 1 entries.
            nLinked = -1
            If nI = vbYes Then
                'Find Last to be Deleted
                N1 = DesignSections.GetUpperBound(0)
                If N1 > 0 Then
                    'Check Linked of other Design Sections
                    Try
                        For nSec = 0 To N1
                            If nSec <> nCur Then
                                ' A section counts as linked to the current one when its
                                ' LinkToDesignSection flag is set and its LinkIndex equals nCur.
                                If DesignSections(nSec).LinkToDesignSection = True And DesignSections(nSec).LinkIndex = nCur Then
                                    nLinked += 1
                                    ReDim Preserve vecLinked(nLinked)
                                    vecLinked(nLinked) = nSec
                                End If

                            End If

                        Next
                    Catch ex As Exception
                    End Try

                    If nLinked >= 0 Then

                        'WARNING CANNOT DELETE DS
                        For i = 0 To nLinked
                            ' Entries are numbered by their position in this warning list, not by
                            ' their index in DesignSections.
                            sLinked &= CStr(i) & ": " & "Name: " & DesignSections(vecLinked(i)).Name & vbCrLf
                        Next

                        If LangNumber = 1 Then
                            'Italian
                            sTitle = "Attenzione: non è possibile eliminare la design section"
                            sFrom = "non è possibile eliminare la design section corrente perchè le seguenti design section sono collegate a" & vbCrLf
                            sFrom &= "sono collegate a essa" & vbCrLf
                            sFrom &= sLinked
                        Else
                            'English
                            sTitle = "WARNING: Cannot delete Design Section"
                            sFrom = "Cannot delete current design section because" & vbCrLf
                            sFrom &= "the following design sections are linked to it:" & vbCrLf
                            sFrom &= sLinked
                        End If
                        MsgBox(sFrom, MsgBoxStyle.OkOnly, sTitle)
                        ' Leaving here also skips the list and tree refresh at the end of the
                        ' method.
                        Exit Sub
                    End If


                    'Elimino TABS
                    Try
                        ' Tabs showing the section are matched by caption and removed both from
                        ' tabFormHash and from the tab control.
                        For Each oTab As TabPage In TabControlDesignSection.TabPages
                            If oTab.Text = DesignSections(nCur).Name Then
                                tabFormHash.Remove(oTab)
                                TabControlDesignSection.TabPages.Remove(oTab)
                            End If
                        Next
                    Catch ex As Exception
                    End Try

                    ' When the last section is deleted, the array is only truncated and the
                    ' selection moves to index 0.
                    If nCur = N1 Then
                        'No other to be copied before
                        ReDim Preserve DesignSections(0 To N1 - 1)
                        LST_Sections.SelectedIndices.Clear()
                        LST_Sections.SelectedIndices.Add(0)
                    Else
                        'Another copy to be adjacent
                        For i = nCur To N1 - 1
                            ' Each later section is copied one slot down. Its link fields are
                            ' saved before Copy_DesignSection and restored after it, then a
                            ' LinkIndex above nCur is decremented to follow the shift. Example:
                            ' deleting index 1 of 0..3, section 3 linked to 2 moves to slot 2 and
                            ' its LinkIndex becomes 1.
                            bL = DesignSections(i + 1).LinkToDesignSection
                            nBase = DesignSections(i + 1).LinkIndex
                            MOD_DesignSections.Copy_DesignSection(DesignSections(i + 1), DesignSections(i), True, True, True, True, True, True, True, True, True, True)
                            DesignSections(i).LinkToDesignSection = bL
                            DesignSections(i).LinkIndex = nBase
                            If DesignSections(i).LinkIndex > nCur Then
                                DesignSections(i).LinkIndex -= 1
                            End If
                            ' A link that ends up below 0 or pointing at its own slot is cleared
                            ' by setting the flag to False and LinkIndex to 0.
                            If DesignSections(i).LinkIndex < 0 Or DesignSections(i).LinkIndex = i Then
                                'Invalid
                                DesignSections(i).LinkToDesignSection = False
                                DesignSections(i).LinkIndex = 0
                            End If

                        Next
                        ' Sections before nCur stay in place, but their links to later sections
                        ' need the same decrement.
                        For i = 0 To nCur - 1
                            If DesignSections(i).LinkIndex > nCur Then
                                DesignSections(i).LinkIndex -= 1
                            End If
                        Next
                        ' Drops the last slot, which now duplicates its predecessor after the
                        ' shift.
                        ReDim Preserve DesignSections(0 To N1 - 1)
                        LST_Sections.SelectedIndices.Clear()
                        ' Selects the slot the deleted section occupied, which now holds its
                        ' successor; Math.Min bounds it to the new last index.
                        LST_Sections.SelectedIndices.Add(Math.Min(N1 - 1, nCur))

                    End If

                    'Check Linked of other Design Sections
                    Try
                        For nSec = 0 To Me.TabControlDesignSection.TabPages.Count - 1
                            ' Each open view keeps its own section index, so views of sections
                            ' after the removed one move down by one. For example, a view of
                            ' section 4 after deleting 2 now shows 3, the slot where that section
                            ' landed.
                            k = tabFormHash(Me.TabControlDesignSection.TabPages(nSec)).nSectionCur
                            If k > nCur Then
                                'Linked to missing indexed -> update
                                tabFormHash(Me.TabControlDesignSection.TabPages(nSec)).nSectionCur = Math.Max(0, k - 1)

                            End If

                        Next


                    Catch ex As Exception
                    End Try


                End If
            End If
        Catch ex As Exception
        End Try
        Try
            ' Reached after every outcome except the linked-section refusal, including a No or
            ' Cancel answer.
            Update_DesignSectionElegant(LST_Sections, listDesignSections, DesignSections)

        Catch ex As Exception
        End Try


        Try

            Update_TreeALL(TREE_ALL, False, 0, True)

        Catch ex As Exception
        End Try

    End Sub

    Private Sub MNU_Section_DEL_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MNU_Section_DEL.Click
        deleteDesignSection()
        updateSectionListImages()
    End Sub
    ''' <summary>
    ''' Opens a view of the current section. Unlike the add routines, it does not store the tab in
    ''' TabContainer, and it calls Refresh on the form after docking.
    ''' </summary>
    Private Sub newDesignSectionView()
        Try
            Dim newForm As FormMainNew = New FormMainNew(nDesignSection)
            Dim newTab As TabPage = New TabPage(DesignSections(nDesignSection).Name)

            newTab.Controls.Add(newForm)

            TabControlDesignSection.TabPages.Add(newTab)
            TabControlDesignSection.SelectTab(newTab)

            newForm.Dock = DockStyle.Fill

            newForm.Refresh()
            tabFormHash.Add(newTab, newForm)

        Catch E As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same as the overload without arguments, but for the given index nDES instead of
    ''' nDesignSection.
    ''' </summary>
    Private Sub newDesignSectionView(ByVal nDES As Integer)
        Try
            Dim newForm As FormMainNew = New FormMainNew(nDES)
            Dim newTab As TabPage = New TabPage(DesignSections(nDES).Name)

            newTab.Controls.Add(newForm)

            TabControlDesignSection.TabPages.Add(newTab)
            TabControlDesignSection.SelectTab(newTab)

            newForm.Dock = DockStyle.Fill

            newForm.Refresh()
            tabFormHash.Add(newTab, newForm)

        Catch E As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Used by the View menu, the list double-click and the view button. If a tab captioned with
    ''' the current section's name exists, it is selected; otherwise a new view is opened. For Each
    ''' gives no position, so the counter n tracks it for SelectTab.
    ''' </summary>
    Private Sub MNU_Section_VIEW_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MNU_Section_VIEW.Click, LST_Sections.DoubleClick, btnDesignSectionView.Click
        If nDesignSection >= 0 Then
            Try

                Dim cT As String = DesignSections(nDesignSection).Name
                Dim n As Integer = -1
                For Each cTAB As System.Windows.Forms.TabPage In TabControlDesignSection.TabPages
                    n += 1
                    If cTAB.Text = cT Then
                        cTAB.Focus()
                        TabControlDesignSection.SelectTab(n)
                        ' Leaving after the first match prevents a second tab for the same
                        ' section.
                        Exit Sub
                    End If
                Next
                newDesignSectionView()

            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Same find-or-open logic as MNU_Section_VIEW_Click, but for an explicit index; the add
    ''' handlers call it with the new last index.
    ''' </summary>
    Private Sub AddNewViewForDS(ByVal nDES As Integer)
        If nDES >= 0 Then
            Try

                Dim cT As String = DesignSections(nDES).Name
                Dim n As Integer = -1
                For Each cTAB As System.Windows.Forms.TabPage In TabControlDesignSection.TabPages
                    n += 1
                    If cTAB.Text = cT Then
                        cTAB.Focus()
                        TabControlDesignSection.SelectTab(n)
                        Exit Sub
                    End If
                Next
                newDesignSectionView(nDES)

            Catch ex As Exception

            End Try
        End If
    End Sub

    Friend WithEvents AddAsNewSectionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CopySectionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PasteSectionToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    ''' <summary>
    ''' Adds a section through the two-argument ADD_DesignSection with the current index, then
    ''' follows the same steps as addNewDesignSection: compare upper bounds, open and register a
    ''' tab, select it in the list, and rebuild the tree.
    ''' </summary>
    Private Sub AddAsNewSectionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AddAsNewSectionToolStripMenuItem.Click
        Dim N1 As Integer
        Dim nDesignSectionNew As Integer

        '----------------------
        'Choose DesingSection Num
        Try
            N1 = DesignSections.GetUpperBound(0)
            MOD_DesignSections.ADD_DesignSection(DesignSections, nDesignSection)
        Catch ex As Exception
        End Try

        'Apro Nuova Design section View
        Try

            nDesignSectionNew = DesignSections.GetUpperBound(0)

            If nDesignSectionNew > N1 Then
                Dim newForm As FormMainNew = New FormMainNew(nDesignSectionNew)
                Dim newTab As TabPage = New TabPage(DesignSections(nDesignSectionNew).Name)

                newTab.Controls.Add(newForm)
                newForm.Dock = DockStyle.Fill

                TabControlDesignSection.TabPages.Add(newTab)
                TabControlDesignSection.SelectTab(newTab)

                DesignSections(nDesignSectionNew).TabContainer = newTab

                tabFormHash.Add(newTab, newForm)
            End If
        Catch ex As Exception

        End Try

        Try
            'SetUp Dei Control dello Stage
            'All
            If nDesignSectionNew > N1 Then
                Update_DesignSectionElegant(LST_Sections, listDesignSections, DesignSections)

                LST_Sections.SelectedIndices.Clear()
                LST_Sections.SelectedIndices.Add(nDesignSectionNew)

                nDesignSection = nDesignSectionNew
            End If
        Catch ex As Exception
        End Try

        Try

            Update_TreeALL(TREE_ALL, False, 0, True)

        Catch ex As Exception
        End Try
    End Sub

    Private Sub CopySectionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CopySectionToolStripMenuItem.Click
        Try

            If LST_Sections.SelectedIndices.Count > 0 Then
                'Check se sto copiando negli items precedenti
                CopyDesignSectionIndex = Math.Max(LST_Sections.SelectedIndices(0), nDesignSection)
            Else
                CopyDesignSectionIndex = Math.Max(-1, nDesignSection)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub PasteSectionToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles PasteSectionToolStripMenuItem.Click
        Dim sFrom As String
        Dim i As Integer
        Dim cDesName As String
        Dim n As Integer = nDesignSection
        Try
            ' The source must still be a valid index, so a value left out of range after a delete
            ' is rejected here.
            If CopyDesignSectionIndex >= 0 And CopyDesignSectionIndex <= DesignSections.GetUpperBound(0) Then
                'Se selezioni il caso corrente => non copi
                If CopyDesignSectionIndex <> n Then
                    'Chiedi conferma
                    sFrom = "Design Section Data will be replaced" & vbCrLf
                    sFrom &= "and permanently lost." & vbCrLf
                    sFrom &= "Do you want to proceed?"

                    i = MsgBox(sFrom, MsgBoxStyle.YesNoCancel, "WARNING: Copying into Existing Design Section")
                    If i = vbYes Then


                        Try
                            ' The target keeps its own name: the name is saved before the copy and
                            ' put back after it, so its tabs, which are matched by caption, stay
                            ' attached.
                            cDesName = DesignSections(n).Name

                            MOD_DesignSections.Copy_DesignSection(DesignSections(CopyDesignSectionIndex), DesignSections(n), True, True, True, True, True, True, True, True, True, True)

                            DesignSections(n).Name = cDesName

                        Catch ex As Exception
                        End Try

                        Try

                            ' Only the tree is rebuilt, because the section names shown in the
                            ' list do not change.
                            Update_TreeALL(TREE_ALL, False, 0, True)

                        Catch ex As Exception
                        End Try

                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Makes the first selected entry current and refreshes the wall selector, the calculation tabs
    ''' and the new GUI for that section's current stage. With nothing selected, SelectedIndices(0)
    ''' throws; the catch sets nDesignSection to 0, nCur keeps its default 0, and the refreshes
    ''' below run for section 0.
    ''' </summary>
    Private Sub LST_Sections_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LST_Sections.SelectedIndexChanged
        Dim nCur As Integer
        Dim ovalue As Integer

        Try
            nDesignSection = Math.Max(LST_Sections.SelectedIndices(0), 0)
            nCur = nDesignSection
            ovalue = DesignSections(nCur).StageCur

        Catch ex As Exception
            nDesignSection = 0

        End Try

        If nCur >= 0 Then

            Try
                UPDATE_CHK_UseWALL(DesignSections(nCur).MyWall)
            Catch ex As Exception
            End Try

            Try
                Update_CALC_TOOL_TabsGen(DesignSections(nCur).StageCur)
            Catch ex As Exception
            End Try
            Try
                'update new GUI
                UpdateNewGUIdesignSection(DesignSections(nCur), DesignSections(nCur).Stages(DesignSections(nCur).StageCur))
            Catch ex As Exception
            End Try

        End If
        ' Keeps listDesignSections on the same index as LST_Sections, or clears its selection when
        ' nothing is selected.
        If LST_Sections.SelectedIndices.Count > 0 Then
            Me.listDesignSections.SelectedIndex = LST_Sections.SelectedIndices(0)
        Else
            Me.listDesignSections.SelectedIndex = -1
        End If
    End Sub

    ''' <summary>
    ''' Chooses which stage array feeds Update_CALC_Tabs. Without the right wall it uses the left
    ''' Stages. With the right wall and MyWall upper bound 1 (two walls), CHK_UseWall index 1 picks
    ''' StagesR and any other index picks Stages. A right wall with any other wall count updates no
    ''' tabs.
    ''' </summary>
    Public Sub Update_CALC_TOOL_TabsGen(ByVal MyN As Integer)

        Try

            If DesignSections(nDesignSection).UseRightWall = False Then
                'Use Left Wall
                Call Update_CALC_Tabs(DesignSections(nDesignSection).Stages(MyN), MyN, DesignSections(nDesignSection))

            ElseIf DesignSections(nDesignSection).UseRightWall And DesignSections(nDesignSection).MyWall.GetUpperBound(0) = 1 Then
                'CheckBox Use Wall for Multiple Walls

                Select Case Me.CHK_UseWall.SelectedIndex

                    Case 0
                        'Left Section proprierties view
                        Call Update_CALC_Tabs(DesignSections(nDesignSection).Stages(MyN), MyN, DesignSections(nDesignSection))

                    Case 1
                        'Right Section proprierties view
                        Call Update_CALC_Tabs(DesignSections(nDesignSection).StagesR(MyN), MyN, DesignSections(nDesignSection))
                    Case Else
                        Call Update_CALC_Tabs(DesignSections(nDesignSection).Stages(MyN), MyN, DesignSections(nDesignSection))
                End Select

            End If


        Catch ex As Exception

        End Try

        'NEW GUI
        'only for now
        Try
            ' For a calculated section TXT_Anal_PRG shows Calc_Message; the comparison avoids
            ' setting the same text again.
            If DesignSections(nDesignSection).IsCalculated Then
                If TXT_Anal_PRG.Text <> Calc_Message Then
                    TXT_Anal_PRG.Text = Calc_Message
                End If
            End If

        Catch ex As Exception
        End Try


    End Sub


    ''' <summary>
    ''' Sets the pressed state of four toolbar buttons from the soil, XY, dimension and assumption
    ''' display flags.
    ''' </summary>
    Private Sub Update_CALC_Tabs(ByVal S As Stage, ByVal MyN As Integer, ByRef DS As MOD_DesignSections.DesignSection)
        Dim i As Integer
        Dim vec(20) As Boolean

        For i = 0 To 20
            vec(i) = False
        Next


        ToolBarButton45NN.Pressed = Show_Soil_CF
        ToolBarButton46NN.Pressed = Show_XY
        ToolBarButton47NN.Pressed = Show_Dimensions

        TLB_ShowAssumptions.Pressed = Show_Assumptions

    End Sub

End Class
