' Handles the wall form's lagging controls and its grid of multiple reinforcement zones. Most
' handlers take the current wall from MyW1 at LST.SelectedIndex. They write edits either into that
' wall or into the lagging section tables, which walls refer to by index. Each zone is one element
' of a wall's Diaphragm array paired with the same index in Lslabsection, and each grid row shows
' that index. Adding or deleting a zone resizes both arrays together and then rebuilds the grid
' with UpdateMultipleSlabsGrid. Text boxes follow the Validating-then-Validated order: Validating
' rejects bad input and Validated stores it.
Imports Elegant.Ui
Imports Deep.Plugin.DeepLoadCaseCombination
Imports DEEPEX_AppManager
Imports DEEPEX_LOADMANAGER
Partial Public Class FRM_Wall
    Inherits System.Windows.Forms.Form

#Region "Lagging"

    ''' <summary>
    ''' Records the chosen concrete lagging section on the current wall by index and shows that
    ''' section's D and ArchAngle. If any step throws, the exception is swallowed and the remaining
    ''' steps are skipped, so the text boxes can be left showing the previous section.
    ''' </summary>
    Private Sub CBX_ConcLag_ChangedIndex(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBX_ConcLag.SelectedValueChanged
        Dim i As Integer
        Try
            i = CBX_ConcLag.SelectedIndex
            MyW1(LST.SelectedIndex).LagIndex_Conc = i
            RTXT_ConcLag_T.Text = ConcreteLaggingSections(i).MySlab.D
            RTXT_LagArch.Text = ConcreteLaggingSections(i).ArchAngle
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Handles both Click and CheckedChanged, so one click can run it twice; that is harmless
    ''' because it only sets the same values again. LagType 0 stands for timber, and only the timber
    ''' group box stays enabled.
    ''' </summary>
    Private Sub RB_TimberCheckChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB_Lag_Timber.Click, RB_Lag_Timber.CheckedChanged
        If RB_Lag_Timber.Checked Then
            EFG_Lag_2.Enabled = True
            EFG_Lag_3.Enabled = False
            Try
                Dim i As Integer
                i = LST.SelectedIndex
                MyW1(i).LagType = 0
            Catch ex As Exception

            End Try
        End If
    End Sub
    ''' <summary>
    ''' Mirror of the timber handler: LagType 1 stands for concrete and enables only the concrete
    ''' group box.
    ''' </summary>
    Private Sub RB_ConcCheckChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB_Lag_Concrete.Click, RB_Lag_Concrete.CheckedChanged
        If RB_Lag_Concrete.Checked Then
            EFG_Lag_2.Enabled = False
            EFG_Lag_3.Enabled = True
            Try
                Dim i As Integer
                i = LST.SelectedIndex
                MyW1(i).LagType = 1
            Catch ex As Exception

            End Try
        End If
    End Sub

    ''' <summary>
    ''' Runs only after Validating has passed. It clears the error mark and writes the thickness
    ''' into the timber section picked in the combo box. That changes the section entry itself, so
    ''' every wall that refers to that index sees the new value.
    ''' </summary>
    Private Sub TXT_LAG_T_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles RTXT_TimberLag_T.Validated
        Dim nCount As Integer
        ErrorProvider1.SetError(sender, "")
        Dim s As String
        s = sender.text
        Try
            nCount = CBX_TimberLag.SelectedIndex
            TimberLaggingSections(nCount).Thick = CDbl(s)
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Setting e.Cancel keeps focus in the box until the text passes ValidatePositiveNumber. The
    ''' exception message becomes the error provider's text.
    ''' </summary>
    Private Sub TXT_LAG_T_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles RTXT_TimberLag_T.Validating
        Dim n As Double, s As String, i As Integer = 0
        Try
            ValidatePositiveNumber(sender.text)
            n = sender.text
        Catch ex As Exception
            e.Cancel = True
            Me.ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Writes the thickness into the slab of the selected concrete section. The section is shared
    ''' by index in the same way as the timber thickness.
    ''' </summary>
    Private Sub TXT_concLAG_T_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles RTXT_ConcLag_T.Validated
        Dim nCount As Integer
        ErrorProvider1.SetError(sender, "")
        Dim s As String
        s = sender.text
        Try
            nCount = CBX_ConcLag.SelectedIndex
            ConcreteLaggingSections(nCount).MySlab.D = CDbl(s)
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Same check as the timber thickness box: focus stays in the box until a positive number is
    ''' entered.
    ''' </summary>
    Private Sub TXT_concLAG_T_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles RTXT_ConcLag_T.Validating
        Dim n As Double, s As String, i As Integer = 0
        Try
            ValidatePositiveNumber(sender.text)
            n = sender.text
        Catch ex As Exception
            e.Cancel = True
            Me.ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Stores the arch angle on the selected concrete section after Validating has accepted it.
    ''' </summary>
    Private Sub TXT_concLAG_Arch_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles RTXT_LagArch.Validated
        Dim nCount As Integer
        ErrorProvider1.SetError(sender, "")
        Dim s As String
        s = sender.text
        Try
            nCount = CBX_ConcLag.SelectedIndex
            ConcreteLaggingSections(nCount).ArchAngle = CDbl(s)
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Accepts any number from -70 through 70 inclusive. For example, -70 passes and 70.5 is
    ''' rejected with the message shown.
    ''' </summary>
    Private Sub TXT_concLAG_Arch_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles RTXT_LagArch.Validating
        Dim n As Double, s As String, i As Integer = 0
        Try
            ValidateNumber(sender)
            n = sender.text
            If n > 70 Or n < -70 Then
                Throw New Exception("Angle between 0 and 70 degrees")
            End If
        Catch ex As Exception
            e.Cancel = True
            Me.ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' FRM_Slabs receives the current section and the selected index. Whatever it does to the
    ''' section array, the second block re-reads the array afterwards.
    ''' </summary>
    Private Sub BTN_Edit_ConcLag(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTN_ConcLag_Edit.Click
        Dim fr As FRM_Slabs
        Dim nCount As Integer
        Dim n As Integer
        Try
            nCount = CBX_ConcLag.SelectedIndex
            fr = New FRM_Slabs(nSectionCur, nCount, True)
        Catch ex As Exception

        End Try

        Try
            ' Clamps the selection to the last valid index. For example, a selection of 5 with an
            ' upper bound of 3 becomes 3. The combo box, the wall's LagIndex_Conc and both text
            ' boxes are then re-synced to that section.
            n = ConcreteLaggingSections.GetUpperBound(0)
            nCount = Math.Min(n, nCount)
            CBX_ConcLag.SelectedIndex = nCount
            MyW1(LST.SelectedIndex).LagIndex_Conc = nCount
            RTXT_ConcLag_T.Text = ConcreteLaggingSections(nCount).MySlab.D
            RTXT_LagArch.Text = ConcreteLaggingSections(nCount).ArchAngle
        Catch ex As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Stores the list index shifted by two, so index 0 becomes -2 and index 2 becomes 0.
    ''' </summary>
    Private Sub LST_LagPosition_ChangedIndex(ByVal sender As Object, ByVal e As System.EventArgs) Handles LST_LagPosition.SelectedValueChanged
        Try
            Dim i As Integer
            i = LST_LagPosition.SelectedIndex
            MyW1(LST.SelectedIndex).LagPosition = i - 2
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Redraws the section sketch only when the drawing tab is opened and a wall is selected; an
    ''' index of -1 skips the drawing.
    ''' </summary>
    Private Sub TabControl2_Selected(ByVal sender As Object, ByVal e As System.Windows.Forms.TabControlEventArgs) Handles TabControl2.Selected
        If e.TabPage Is TabPageDraw Then
            Dim i As Integer
            Try
                i = LST.SelectedIndex
                If i >= 0 Then
                    DrawWallSectionTemp(MyW1(i))
                    TabPageDraw.Refresh()
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Localizes the form first, then each context-menu item, passing the form name as the lookup
    ''' context.
    ''' </summary>
    Private Sub InitFormLocale()
        MOD_Localization.InitFormLocale(Me)
        For Each Item As ToolStripMenuItem In CNTM_AddRow.Items
            InitToolMenuItem(Item, Me.Name)
        Next
    End Sub
#End Region

    ''' <summary>
    ''' Sets zone 0's flag from the check box, then copies it to every zone, so all zones of the
    ''' wall always share one TreatAsSlab value.
    ''' </summary>
    Private Sub CHK_TreatAsSlab_Clicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHK_TreatAsSlab.Click
        Dim i As Integer, nUpper As Integer
        Try
            nLST = LST.SelectedIndex
            MyW1(nLST).Diaphragm(0).TreatAsSlab = CHK_TreatAsSlab.Checked
            nUpper = MyW1(nLST).Diaphragm.GetUpperBound(0)
            For i = 0 To nUpper
                MyW1(nLST).Diaphragm(i).TreatAsSlab = MyW1(nLST).Diaphragm(0).TreatAsSlab
            Next
        Catch ex As Exception

        End Try

    End Sub

    Private Sub BTN_TimberLag_Edit_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTN_TimberLag_Edit.Click

    End Sub


    ''' <summary>
    ''' A selection of -1 is treated as wall 0. When checked, the zone tab is added only if it is
    ''' missing and the grid is refilled. The single-reinforcement box and the shear panel are
    ''' disabled because the zones now supply those values. When unchecked, the tab is removed and
    ''' both are re-enabled.
    ''' </summary>
    Private Sub CHK_UseMultipleReinforcements_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHK_UseMultipleReinforcements.Click
        Dim i As Integer = LST.SelectedIndex
        i = Math.Max(i, 0)
        If CHK_UseMultipleReinforcements.Checked Then
            Try
                If Not TabControl2.TabPages.Contains(TabPageMultipleReinforcement) Then
                    TabControl2.TabPages.Add(TabPageMultipleReinforcement)
                End If
            Catch ex As Exception

            End Try
            Try
                UpdateMultipleSlabsGrid(DGV_MultipleReinforcement, MyW1(i).Diaphragm, MyW1(i).Lslabsection, True)
            Catch ex As Exception

            End Try
            EfgGroupBox7.Enabled = False
            Panel_ShearR.Enabled = False
        Else
            Try
                TabControl2.TabPages.Remove(TabPageMultipleReinforcement)
            Catch ex As Exception

            End Try
            EfgGroupBox7.Enabled = True
            Panel_ShearR.Enabled = True
        End If
        ' The wall's flag is set last, in its own Try, so a failure in the UI steps above does not
        ' stop it from being stored.
        Try
            MyW1(i).UseMultipleSlabs = CHK_UseMultipleReinforcements.Checked
        Catch ex As Exception

        End Try

    End Sub

    Private Sub DGV_MultiR_CellValidating(ByVal sender As Object, ByVal e As DataGridViewCellValidatingEventArgs) Handles DGV_MultipleReinforcement.CellValidating
        Return
    End Sub
    ''' <summary>
    ''' Maps each grid column to one field of the zone at the same row index. Columns 1–3 and 5–7
    ''' hold the rebar, count and area for top and bottom. Column 9 is the on/off switch for the Rv
    ''' area. Column 14 toggles multiple layers. Header cells, with an index of -1, are ignored.
    ''' </summary>
    Private Sub DGV_MultiR_CellValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGV_MultipleReinforcement.CellValidated
        Dim nSel As Integer = LST.SelectedIndex
        nSel = Math.Max(nSel, 0)
        Dim col, row As Integer
        Dim sc As String
        Dim v As Double

        row = e.RowIndex
        col = e.ColumnIndex
        If col < 0 Or row < 0 Then Exit Sub
        Try
            ' The raw cell value is read as a string. Each case parses it again and relies on CDbl
            ' throwing to reject bad text.
            sc = DGV_MultipleReinforcement.Item(col, row).Value
        Catch ex As Exception

        End Try
        ' A failed check is caught and shown as the cell's error text. The zone then keeps its
        ' previous value, while the cell keeps the typed text.
        Try
            DGV_MultipleReinforcement.Item(col, row).ErrorText = ""
            Select Case col
                Case 0
                    ValidatePositiveNumber(sc)
                    MyW1(nSel).Lslabsection(row) = CDbl(sc)
                Case 1
                    ' Looks up the rebar by the typed name and recomputes the area as Ast × count,
                    ' rounded to GeneralInfo.RoundA digits. For example, Ast 2 and count 4 give 8,
                    ' which is written back into column 3.
                    MyW1(nSel).Diaphragm(row).RTop(0) = RebarFrom(Rebars, sc)
                    MyW1(nSel).Diaphragm(row).AsTop(0) = Math.Round(MyW1(nSel).Diaphragm(row).RTop(0).Ast * MyW1(nSel).Diaphragm(row).NRtop(0), GeneralInfo.RoundA)
                    DGV_MultipleReinforcement.Item(3, row).Value = MyW1(nSel).Diaphragm(row).AsTop(0)

                Case 2
                    ValidateNumber(sc)
                    v = CDbl(sc)
                    ' A negative count is stored as 0 and the cell is reset, which makes the
                    ' recomputed area 0.
                    If v < 0 Then v = 0 : DGV_MultipleReinforcement.Item(2, row).Value = 0
                    MyW1(nSel).Diaphragm(row).NRtop(0) = v
                    MyW1(nSel).Diaphragm(row).AsTop(0) = Math.Round(MyW1(nSel).Diaphragm(row).RTop(0).Ast * MyW1(nSel).Diaphragm(row).NRtop(0), GeneralInfo.RoundA)
                    DGV_MultipleReinforcement.Item(3, row).Value = MyW1(nSel).Diaphragm(row).AsTop(0)

                Case 3
                    ValidateNumber(sc)
                    v = CDbl(sc)
                    ' A typed area overrides the Ast × count product. A negative value becomes 0,
                    ' and the override lasts until the rebar or the count is edited again.
                    If v < 0 Then
                        v = 0
                        MyW1(nSel).Diaphragm(row).AsTop(0) = v
                        DGV_MultipleReinforcement.Item(3, row).Value = 0
                    End If
                    MyW1(nSel).Diaphragm(row).AsTop(0) = v
                Case 4
                    ValidatePositiveNumber(sc)
                    MyW1(nSel).Diaphragm(row).Ctop(0) = CDbl(sc)
                Case 5
                    MyW1(nSel).Diaphragm(row).RBot(0) = RebarFrom(Rebars, sc)
                    MyW1(nSel).Diaphragm(row).AsBot(0) = Math.Round(MyW1(nSel).Diaphragm(row).RBot(0).Ast * MyW1(nSel).Diaphragm(row).NRbot(0), GeneralInfo.RoundA)
                    DGV_MultipleReinforcement.Item(7, row).Value = MyW1(nSel).Diaphragm(row).AsBot(0)

                Case 6
                    ValidateNumber(sc)
                    v = CDbl(sc)
                    If v < 0 Then v = 0 : DGV_MultipleReinforcement.Item(6, row).Value = 0
                    MyW1(nSel).Diaphragm(row).NRbot(0) = v
                    MyW1(nSel).Diaphragm(row).AsBot(0) = Math.Round(MyW1(nSel).Diaphragm(row).RBot(0).Ast * MyW1(nSel).Diaphragm(row).NRbot(0), GeneralInfo.RoundA)
                    DGV_MultipleReinforcement.Item(7, row).Value = MyW1(nSel).Diaphragm(row).AsBot(0)

                Case 7
                    ValidateNumber(sc)
                    v = CDbl(sc)
                    If v < 0 Then
                        v = 0
                        MyW1(nSel).Diaphragm(row).AsBot(0) = v
                        DGV_MultipleReinforcement.Item(7, row).Value = 0
                    End If
                    MyW1(nSel).Diaphragm(row).AsBot(0) = v
                Case 8
                    ValidatePositiveNumber(sc)
                    v = CDbl(sc)
                    MyW1(nSel).Diaphragm(row).Cbot(0) = v
                ' Only 0 and 1 have an effect. 0 zeroes the Rv area, and 1 restores it from the
                ' rebar table using the current Rv name. Any other value changes nothing.
                Case 9
                    v = CDbl(sc)
                    If v = 0 Then
                        MyW1(nSel).Diaphragm(row).Rv.Ast = 0
                        DGV_MultipleReinforcement.Item(11, row).Value = 0
                    ElseIf v = 1 Then
                        MyW1(nSel).Diaphragm(row).Rv = RebarFrom(Rebars, MyW1(nSel).Diaphragm(row).Rv.Name)
                        DGV_MultipleReinforcement.Item(11, row).Value = MyW1(nSel).Diaphragm(row).Rv.Ast
                    End If
                Case 10
                    ' Picking a rebar replaces Rv and shows its table area in column 11.
                    MyW1(nSel).Diaphragm(row).Rv = RebarFrom(Rebars, sc)
                    DGV_MultipleReinforcement.Item(11, row).Value = MyW1(nSel).Diaphragm(row).Rv.Ast
                Case 11
                    ValidateNumber(sc)
                    v = CDbl(sc)
                    ' Keeps column 9 consistent with the area: a negative value clears both to 0,
                    ' and any value of 0 or more sets the switch to 1.
                    If v < 0 Then
                        v = 0
                        MyW1(nSel).Diaphragm(row).Rv.Ast = v
                        DGV_MultipleReinforcement.Item(11, row).Value = 0
                        DGV_MultipleReinforcement.Item(9, row).Value = 0
                    Else
                        MyW1(nSel).Diaphragm(row).Rv.Ast = v
                        DGV_MultipleReinforcement.Item(9, row).Value = 1
                    End If
                Case 12
                    ValidatePositiveNumber(sc)
                    v = CDbl(sc)
                    MyW1(nSel).Diaphragm(row).Sh = v

                Case 13
                    ValidatePositiveNumber(sc)
                    v = CDbl(sc)
                    MyW1(nSel).Diaphragm(row).Sv = v

                ' As with column 9, only 0 and 1 change UseMultipleLayers.
                Case 14
                    v = CDbl(sc)
                    If v = 0 Then
                        MyW1(nSel).Diaphragm(row).UseMultipleLayers = False
                    ElseIf v = 1 Then
                        MyW1(nSel).Diaphragm(row).UseMultipleLayers = True
                    End If

            End Select

        Catch ex As Exception
            DGV_MultipleReinforcement.Item(col, row).ErrorText = ex.Message
        End Try
    End Sub


    ''' <summary>
    ''' Handling this event stops the grid from showing its default data-error dialog; bad values
    ''' are reported through ErrorText in CellValidated instead.
    ''' </summary>
    Private Sub DGR_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DGV_MultipleReinforcement.DataError
        Return
    End Sub
    ''' <summary>
    ''' Copies zone 0 back into the single-reinforcement text boxes and combo boxes when the grid
    ''' loses focus, so those controls always reflect the first zone.
    ''' </summary>
    Private Sub DGR_MultiR_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGV_MultipleReinforcement.Validated
        nLST = LST.SelectedIndex
        nLST = Math.Max(nLST, 0)
        TXT_AsBot.Text = MyW1(nLST).Diaphragm(0).AsBot(0)
        TXT_AsTop.Text = MyW1(nLST).Diaphragm(0).AsTop(0)

        TXT_Ctop.Text = MyW1(nLST).Diaphragm(0).Ctop(0)
        TXT_Cbot.Text = MyW1(nLST).Diaphragm(0).Cbot(0)
        TXT_NRbot.Text = MyW1(nLST).Diaphragm(0).NRbot(0)
        TXT_NRtop.Text = MyW1(nLST).Diaphragm(0).NRtop(0)

        CBX_Rbot.Text = MyW1(nLST).Diaphragm(0).RBot(0).Name
        CBX_Rtop.Text = MyW1(nLST).Diaphragm(0).RTop(0).Name
        CBX_Rv.Text = MyW1(nLST).Diaphragm(0).Rv.Name

        TXT_RV_As.Text = MyW1(nLST).Diaphragm(0).Rv.Ast
        TXT_RV_sV.Text = MyW1(nLST).Diaphragm(0).Sv
        TXT_RV_sH.Text = MyW1(nLST).Diaphragm(0).Sh

    End Sub

    ''' <summary>
    ''' Only a click in column 15 acts. It opens the detailed editor for that row's zone, telling it
    ''' whether the wall is a diaphragm wall. Afterwards it refreshes the whole wall form and
    ''' returns to the zone tab.
    ''' </summary>
    Private Sub COL_MULTIR_PRESSED(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellMouseEventArgs) Handles DGV_MultipleReinforcement.CellMouseClick
        Dim nSel As Integer = LST.SelectedIndex
        nSel = Math.Max(nSel, 0)
        Dim col, row As Integer
        Dim sc As String
        Dim v As Double

        row = e.RowIndex
        col = e.ColumnIndex

        Try
            Select Case col
                Case 15
                    Dim isDiaphragm As Boolean = RB_DiaphragmWall.Checked
                    Dim fr As New FRM_SlabsMultiReinforcement(MyW1(nSel).Diaphragm(row), isDiaphragm)
                    UpdateMyWallForm(MyW1(nSel))
                    TabControl2.SelectedTab = TabPageMultipleReinforcement
            End Select
        Catch ex As Exception

        End Try

    End Sub

    Private Sub BTN_MR_Add_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTN_MR_Add.Click
        Dim nSel As Integer
        Try
            nSel = LST.SelectedIndex
        Catch ex As Exception

        End Try
        ' If no wall is selected, the index becomes 0. The same fallback is used by the delete and
        ' pile-offset handlers.
        nSel = Math.Max(nSel, 0)
        Dim nu, nuNew As Integer
        Try
            ' Grows Diaphragm and Lslabsection by one each so they stay the same length. For
            ' example, an upper bound of 2 becomes 3. The new zone copies the last zone's
            ' reinforcement and gets a default length of 9 when UnitSystem is 2 or more, otherwise
            ' 25.
            nu = MyW1(nSel).Diaphragm.GetUpperBound(0)
            nuNew = nu + 1
            ReDim Preserve MyW1(nSel).Diaphragm(nuNew)
            ReDim Preserve MyW1(nSel).Lslabsection(nuNew)
            If GeneralInfo.UnitSystem >= 2 Then
                MyW1(nSel).Lslabsection(nuNew) = 9
            Else
                MyW1(nSel).Lslabsection(nuNew) = 25
            End If
            CopySlab(MyW1(nSel).Diaphragm(nu), MyW1(nSel).Diaphragm(nuNew))
        Catch ex As Exception

        End Try
        ' The grid is rebuilt in a separate Try, so it reflects the arrays even if the resize
        ' failed partway.
        Try
            UpdateMultipleSlabsGrid(DGV_MultipleReinforcement, MyW1(nSel).Diaphragm, MyW1(nSel).Lslabsection, True)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub BTN_MR_Delete_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTN_MR_Delete.Click
        Dim nSel As Integer
        Try
            nSel = LST.SelectedIndex
        Catch ex As Exception

        End Try
        nSel = Math.Max(nSel, 0)
        Dim nu, nrow, ik As Integer
        Dim nuNew As Integer
        Try
            ' Zone 0 is protected only when it is the sole zone (upper bound 0). Otherwise the
            ' current grid row is removed by shifting every later zone and length down one place.
            ' For example, with an upper bound of 3 and row 1 selected, zone 2 moves to 1 and zone
            ' 3 to 2, then both arrays shrink to an upper bound of 2.
            nu = MyW1(nSel).Diaphragm.GetUpperBound(0)
            If nu > 0 Then
                nrow = DGV_MultipleReinforcement.CurrentRow.Index
                ' When the last row is selected there is nothing to shift; the shrink alone drops
                ' it.
                If nrow < nu Then
                    For ik = nrow To nu - 1
                        CopySlab(MyW1(nSel).Diaphragm(ik + 1), MyW1(nSel).Diaphragm(ik))
                        MyW1(nSel).Lslabsection(ik) = MyW1(nSel).Lslabsection(ik + 1)
                    Next
                End If
                nuNew = nu - 1
                ReDim Preserve MyW1(nSel).Diaphragm(nuNew)
                ReDim Preserve MyW1(nSel).Lslabsection(nuNew)
            Else
                MsgBox("Cannot delete base reinforcement", , "Warning: Requested action not permitted")
            End If
        Catch ex As Exception

        End Try
        Try
            UpdateMultipleSlabsGrid(DGV_MultipleReinforcement, MyW1(nSel).Diaphragm, MyW1(nSel).Lslabsection, True)
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Stores the flag on the wall and updates the pile-offset box from it. Invalidate then
    ''' repaints the form so the drawing reflects the change.
    ''' </summary>
    Private Sub CHK_UsePileOffset_Clicked(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHK_UsePileOffset.Click

        Dim nSel As Integer
        Try
            nSel = LST.SelectedIndex
        Catch ex As Exception

        End Try
        nSel = Math.Max(nSel, 0)
        MyW1(nSel).UsePileOffset = CHK_UsePileOffset.Checked
        UpdatePileOffsetBox(MyW1(nSel))
        Invalidate()
    End Sub


End Class
