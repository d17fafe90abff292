Partial Public Class FRM_StructuralMaterials
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills a material list box with the names of the materials, in array order, so that list
    ''' row i is material i.
    ''' </summary>
    Private Sub Update_LST_Mat(ByRef L As ListBox, ByRef M() As StructuralMaterial)
        L.Items.Clear()
        Try
            For i As Integer = 0 To M.GetUpperBound(0)
                L.Items.Add(M(i).Name)
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Fills the steel text boxes from one material. Numeric fields go into Text by implicit
    ''' conversion. fy and Fu come from the first thickness range, the same values shown in row 0 of
    ''' DGR_SteelM.
    ''' </summary>
    Private Sub Update_STEEL_Panel(ByRef M As StructuralMaterial)
        TXT_S_Name.Text = M.Name
        TXT_S_E.Text = M.E
        TXT_S_g.Text = M.g
        Try
            ' If Ft or Fut has no element 0, the exception leaves the remaining boxes holding
            ' their previous text, while name, E and g are already updated.
            TXT_S_fy.Text = M.Ft(0)
            TXT_S_Fu.Text = M.Fut(0)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' There is no Try here, so a failure passes to the caller. Every caller in this form wraps the
    ''' call in its own Try.
    ''' </summary>
    Private Sub Update_Conc_Panel(ByRef M As StructuralMaterial)
        TXT_C_Name.Text = M.Name
        TXT_Fc.Text = M.Fc
        TXT_C_E.Text = M.E
        ' The tension strength box is labelled "(% Fc')": it shows FcTP as grid column 4 does.
        TXT_C_Ft.Text = M.FcTP
        TXT_C_g.Text = M.g
    End Sub

    ''' <summary>
    ''' Rebar yield strength is stored in Ft(0), like steel fy.
    ''' </summary>
    Private Sub Update_REB_Panel(ByRef M As StructuralMaterial)
        TXT_R_Name.Text = M.Name
        TXT_R_E.Text = M.E
        Try
            TXT_R_Fy.Text = M.Ft(0)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Update_User_Panel(ByRef M As StructuralMaterial)
        TXT_User_Name.Text = M.Name
        TXT_UserE.Text = M.E
    End Sub

    ''' <summary>
    ''' Selecting a steel loads both its panel and its thickness grid. The updating flag is set only
    ''' around the grid refill, so DGR_SteelM_CellValidated does not write the refilled cells back
    ''' into Msteel.
    ''' </summary>
    Private Sub LST_STL_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles LST_STL.SelectedIndexChanged
        Try
            Dim i As Integer = LST_STL.SelectedIndex
            Update_STEEL_Panel(Msteel(i))
            GridsAreUpdatingB = True
            Update_DGR_SteelM(Msteel(i))
        Catch ex As Exception
        End Try
        ' The flag is cleared outside the Try, so an exception during the refill cannot leave the
        ' thickness grid handlers disabled.
        GridsAreUpdatingB = False
    End Sub

    ''' <summary>
    ''' With no selection, SelectedIndex is -1 and Mconc(-1) throws, so the panel keeps its old
    ''' contents.
    ''' </summary>
    Private Sub LST_CONC_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles LST_CONC.SelectedIndexChanged
        Try
            Update_Conc_Panel(Mconc(LST_CONC.SelectedIndex))
        Catch ex As Exception
        End Try
    End Sub

    Private Sub LST_REB_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles LST_REB.SelectedIndexChanged
        Try
            Update_REB_Panel(Mrebar(LST_REB.SelectedIndex))
        Catch ex As Exception
        End Try
    End Sub

    Private Sub LST_User_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles LST_User.SelectedIndexChanged
        Try
            Update_User_Panel(Muser(LST_User.SelectedIndex))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Renames the selected material of the page and its list row.
    ''' </summary>
    Private Sub TXT_MatName_Validated(sender As Object, e As System.EventArgs) Handles TXT_S_Name.Validated, TXT_C_Name.Validated, TXT_R_Name.Validated, TXT_W_Name.Validated, TXT_User_Name.Validated
        ' One handler serves all five name boxes, and the late-bound sender.Name picks the list
        ' and working array. Index i is the selected row, so list row i, array entry i and grid
        ' row i stay the same material. With no selection, i is -1, the array access throws and
        ' nothing is renamed.
        Dim i As Integer
        Dim S As String = sender.Text
        Try
            Select Case sender.Name
                Case "TXT_S_Name"
                    ' Steel and concrete also refresh their grid row. Rebar, timber and user names
                    ' change only in the array and the list.
                    i = LST_STL.SelectedIndex : Msteel(i).Name = S : LST_STL.Items(i) = S
                    Update_DGR_SteelRow(Msteel(i), i)
                Case "TXT_C_Name"
                    i = LST_CONC.SelectedIndex : Mconc(i).Name = S : LST_CONC.Items(i) = S
                    DGR_Conc.Item(0, i).Value = S
                Case "TXT_R_Name"
                    i = LST_REB.SelectedIndex : Mrebar(i).Name = S : LST_REB.Items(i) = S
                Case "TXT_W_Name"
                    i = LST_WOOD.SelectedIndex : Mwood(i).Name = S : LST_WOOD.Items(i) = S
                Case "TXT_User_Name"
                    i = LST_User.SelectedIndex : Muser(i).Name = S : LST_User.Items(i) = S
            End Select
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Any exception from ValidatePositiveNumber cancels the move out of the box and shows its
    ''' message on the ErrorProvider icon. A cancelled box does not raise Validated, so nothing is
    ''' stored.
    ''' </summary>
    Private Sub TXT_MatValue_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles TXT_S_E.Validating, TXT_C_E.Validating, TXT_R_E.Validating, TXT_W_E.Validating, TXT_UserE.Validating, TXT_S_g.Validating, TXT_C_g.Validating, TXT_W_g.Validating, TXT_S_fy.Validating, TXT_R_Fy.Validating, TXT_C_Ft.Validating, TXT_Fc.Validating, TXT_W_Fbu.Validating, TXT_W_Ftu.Validating, TXT_W_Fvu.Validating
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Stores a panel value into the selected working material, and keeps the grid row in step.
    ''' </summary>
    Private Sub TXT_MatValue_Validated(sender As Object, e As System.EventArgs) Handles TXT_S_E.Validated, TXT_C_E.Validated, TXT_R_E.Validated, TXT_W_E.Validated, TXT_UserE.Validated, TXT_S_g.Validated, TXT_C_g.Validated, TXT_W_g.Validated, TXT_S_fy.Validated, TXT_R_Fy.Validated, TXT_C_Ft.Validated, TXT_S_Fu.Validated, TXT_Fc.Validated, TXT_W_Fbu.Validated, TXT_W_Ftu.Validated, TXT_W_Fvu.Validated
        ' This clears any icon left by the Validating handler once the value is accepted.
        ErrorProvider1.SetError(sender, "")
        Dim i As Integer
        Dim V As Double
        Try
            ' Text that CDbl cannot convert throws here, and no array or grid is changed.
            V = CDbl(sender.Text)
            ' The first Select stores V and sets i. The second Select reuses that i to refresh the
            ' matching grid rows, so the two must list the same names.
            Select Case sender.Name
                Case "TXT_S_E" : i = LST_STL.SelectedIndex : Msteel(i).E = V
                Case "TXT_S_g" : i = LST_STL.SelectedIndex : Msteel(i).g = V
                Case "TXT_S_fy" : i = LST_STL.SelectedIndex : Msteel(i).Ft(0) = V
                Case "TXT_S_Fu" : i = LST_STL.SelectedIndex : Msteel(i).Fut(0) = V
                Case "TXT_C_E" : i = LST_CONC.SelectedIndex : Mconc(i).E = V
                Case "TXT_C_g" : i = LST_CONC.SelectedIndex : Mconc(i).g = V
                Case "TXT_C_Ft" : i = LST_CONC.SelectedIndex : Mconc(i).FcTP = V
                Case "TXT_Fc" : i = LST_CONC.SelectedIndex : Mconc(i).Fc = V
                Case "TXT_R_E" : i = LST_REB.SelectedIndex : Mrebar(i).E = V
                Case "TXT_R_Fy" : i = LST_REB.SelectedIndex : Mrebar(i).Ft(0) = V
                Case "TXT_UserE" : i = LST_User.SelectedIndex : Muser(i).E = V
                Case "TXT_W_E" : i = LST_WOOD.SelectedIndex : Mwood(i).E = V
                Case "TXT_W_g" : i = LST_WOOD.SelectedIndex : Mwood(i).g = V
                Case "TXT_W_Fbu" : i = LST_WOOD.SelectedIndex : Mwood(i).Fb = V
                Case "TXT_W_Ftu" : i = LST_WOOD.SelectedIndex : Mwood(i).Ft(0) = V
                Case "TXT_W_Fvu" : i = LST_WOOD.SelectedIndex : Mwood(i).Fv = V
            End Select
            Select Case sender.Name
                ' fy is Ft(0), which appears both in column 1 of the steel grid and in row 0 of
                ' the thickness grid. E and g appear only in the steel grid.
                Case "TXT_S_E", "TXT_S_g", "TXT_S_fy"
                    Update_DGR_SteelRow(Msteel(i), i)
                    If sender.Name = "TXT_S_fy" Then Update_DGR_SteelMRow(Msteel(i), 0)
                ' Fu is not a steel grid column, so only thickness range 0 is redrawn.
                Case "TXT_S_Fu"
                    Update_DGR_SteelMRow(Msteel(i), 0)
                ' All four concrete values are DGR_Conc columns. Rebar, user and timber values
                ' have no grid to refresh here.
                Case "TXT_C_E", "TXT_C_g", "TXT_C_Ft", "TXT_Fc"
                    Update_DGR_ConcRow(Mconc(i), i)
            End Select
        Catch ex As Exception
        End Try
    End Sub

    '#### Concrete grid (same rules as the steel grid) ####
    Private Sub Update_DGR_ConcRow(ByRef M As StructuralMaterial, ByVal i As Integer)
        ' The column order matches Update_DGR_Conc. Row i must already exist, otherwise the
        ' exception is ignored and nothing is drawn.
        Try
            DGR_Conc.Rows(i).HeaderCell.Value = i.ToString
            DGR_Conc.Item(0, i).Value = M.Name
            DGR_Conc.Item(1, i).Value = M.Fc
            DGR_Conc.Item(2, i).Value = M.g
            DGR_Conc.Item(3, i).Value = M.E
            DGR_Conc.Item(4, i).Value = M.FcTP
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' A row the user adds grows Mconc and MCindex by one, starting from the last entry's values.
    ''' MCindex -1 marks it as new. For example, with materials 0 to 2, n is 2, i is 3 and the row
    ''' is named "Concrete 3". Unlike steel, the concrete list also gets the new name.
    ''' </summary>
    Private Sub DGR_Conc_AddRow(sender As System.Object, e As System.Windows.Forms.DataGridViewRowEventArgs) Handles DGR_Conc.UserAddedRow
        Dim n, i As Integer
        n = Mconc.GetUpperBound(0)
        i = n + 1
        ReDim Preserve Mconc(i)
        ReDim Preserve MCindex(i)
        Mconc(i) = Mconc(n)
        MCindex(i) = -1
        Try
            Mconc(i).Name = "Concrete " & i
            LST_CONC.Items.Add(Mconc(i).Name)
            Update_DGR_ConcRow(Mconc(i), i)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' This checks e.FormattedValue, the text being committed. A non-numeric entry throws in CDbl
    ''' and the Catch cancels. A negative entry cancels directly. Zero is accepted, because only
    ''' values below 0 are rejected.
    ''' </summary>
    Private Sub DGR_Conc_CellValidating(sender As System.Object, e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles DGR_Conc.CellValidating
        Dim i, j As Integer
        Dim vStr As String
        Try
            i = e.ColumnIndex
            j = e.RowIndex
            vStr = e.FormattedValue.ToString
            If i = 0 Then
                If vStr = "" Then DGR_Conc(i, j).Value = " "
            ElseIf CDbl(vStr) < 0 Then
                e.Cancel = True
            End If
        Catch ex As Exception
            e.Cancel = True
        End Try
    End Sub

    ''' <summary>
    ''' The committed cell is copied into Mconc(j), and a name also updates list row j. A row past
    ''' the end of Mconc, or a cell whose Value is Nothing, throws and is ignored.
    ''' </summary>
    Private Sub DGR_Conc_CellValidated(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGR_Conc.CellValidated
        Dim i, j As Integer
        Dim vStr As String
        Try
            i = e.ColumnIndex
            j = e.RowIndex
            vStr = sender(i, j).Value.ToString
            Select Case i
                Case 0
                    Mconc(j).Name = vStr
                    LST_CONC.Items(j) = vStr
                Case 1 : Mconc(j).Fc = CDbl(vStr)
                Case 2 : Mconc(j).g = CDbl(vStr)
                Case 3 : Mconc(j).E = CDbl(vStr)
                Case 4 : Mconc(j).FcTP = CDbl(vStr)
            End Select
            ' The panel is redrawn only when the edited row is the selected material, so panel and
            ' grid show the same numbers.
            If j = LST_CONC.SelectedIndex Then Update_Conc_Panel(Mconc(j))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The row is removed from Mconc, MCindex and the list at the same index, keeping grid row,
    ''' list row and working entry aligned.
    ''' </summary>
    Private Sub DGR_Conc_UserDeletingRow(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowCancelEventArgs) Handles DGR_Conc.UserDeletingRow
        Dim i As Integer
        Try
            i = sender.Rows.Count - 1
            If i <= 0 Then
                e.Cancel = True
            Else
                i = e.Row.Index
                Delete_Material(Mconc, i)
                Array_RemoveItem(MCindex, i)
                LST_CONC.Items.RemoveAt(i)
            End If
        Catch ex As Exception
        End Try
    End Sub

    '#### Thickness-dependent strengths of the selected steel ####
    ''' <summary>
    ''' Columns: 0 thickness, 1 Fy (Ft), 2 Fu (Fut), 3 allowable (Fta, "N/A" = none).
    ''' </summary>
    Private Sub DGR_SteelM_CellValidating(sender As System.Object, e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles DGR_SteelM.CellValidating
        ' In column 3, "N/A" or an empty cell means no allowable value and passes. In the other
        ' columns, "N/A" fails CDbl, and the Catch cancels the edit.
        Try
            Dim vStr As String = e.FormattedValue.ToString
            If e.ColumnIndex = 3 And (vStr = "N/A" Or vStr = "") Then Exit Sub
            If CDbl(vStr) < 0 Then e.Cancel = True
        Catch ex As Exception
            e.Cancel = True
        End Try
    End Sub

    ''' <summary>
    ''' Row j and column i map onto element j of TH, Ft, Fut or Fta of the selected steel k.
    ''' </summary>
    Private Sub DGR_SteelM_CellValidated(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGR_SteelM.CellValidated
        If GridsAreUpdatingB Then Exit Sub
        Dim k As Integer = LST_STL.SelectedIndex
        Dim i As Integer = e.ColumnIndex
        Dim j As Integer = e.RowIndex
        Try
            ' A grid row with no matching range, such as one past the last index, is skipped, so
            ' nothing is written outside the arrays.
            If j > Msteel(k).TH.GetUpperBound(0) Then Exit Sub
            Dim vStr As String = DGR_SteelM(i, j).Value.ToString
            Select Case i
                Case 0 : Msteel(k).TH(j) = CDbl(vStr)
                Case 1 : Msteel(k).Ft(j) = CDbl(vStr)
                Case 2 : Msteel(k).Fut(j) = CDbl(vStr)
                Case 3
                    ' "N/A" or an empty cell is stored as 0, which Update_DGR_SteelMRow shows
                    ' again as "N/A".
                    If vStr = "N/A" Or vStr = "" Then Msteel(k).Fta(j) = 0 Else Msteel(k).Fta(j) = CDbl(vStr)
            End Select
            ' In a single-line If, both calls after the colon belong to Then. Only range 0 feeds
            ' the panel and the steel grid, so only edits to row 0 refresh them.
            If j = 0 Then Update_STEEL_Panel(Msteel(k)) : Update_DGR_SteelRow(Msteel(k), k)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Removing a range shifts every later entry down one place and then shrinks the arrays. For
    ''' example, with ranges 0 to 3 (n is 3), deleting j = 1 copies 2 into 1 and 3 into 2, leaving
    ''' ranges 0 to 2. A row index above n has no range and is refused.
    ''' </summary>
    Private Sub DGR_SteelM_UserDeletingRow(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowCancelEventArgs) Handles DGR_SteelM.UserDeletingRow
        Dim k As Integer = LST_STL.SelectedIndex
        Try
            Dim n As Integer = Msteel(k).TH.GetUpperBound(0)
            Dim j As Integer = e.Row.Index
            ' One thickness range is always kept.
            If n <= 0 Or j > n Then
                e.Cancel = True
                Exit Sub
            End If
            For m As Integer = j To n - 1
                Msteel(k).TH(m) = Msteel(k).TH(m + 1)
                Msteel(k).Ft(m) = Msteel(k).Ft(m + 1)
                Msteel(k).Fut(m) = Msteel(k).Fut(m + 1)
                Msteel(k).Fta(m) = Msteel(k).Fta(m + 1)
            Next
            ' All four parallel arrays shrink together, so their lengths stay equal.
            ReDim Preserve Msteel(k).TH(n - 1), Msteel(k).Ft(n - 1), Msteel(k).Fta(n - 1), Msteel(k).Fut(n - 1)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Leaving the grid refreshes the panel and the steel row from the first range.
    ''' </summary>
    Private Sub DGR_SteelM_Validated(sender As Object, e As System.EventArgs) Handles DGR_SteelM.Validated
        ' Edits to range 0 already refresh the panel and steel row in CellValidated. This handler
        ' also covers a deletion that shifted a new range into position 0.
        Try
            Dim k As Integer = LST_STL.SelectedIndex
            Update_STEEL_Panel(Msteel(k))
            Update_DGR_SteelRow(Msteel(k), k)
        Catch ex As Exception
        End Try
    End Sub

    '#### Steel library ####
    ''' <summary>
    ''' The steel library (SteelWorld materlib.CSV) is one file: the list of names is reloaded
    ''' and its first entry selected, as for the concrete and rebar standards.
    ''' </summary>
    Private Sub CBX_SteelStandard_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBX_SteelStandard.SelectedIndexChanged
        ' Names are always read from the same tempDataFile, whichever standard is chosen. Items
        ' are replaced only when the read returns True, so a failed read keeps the names already
        ' loaded.
        Try
            If Material_ReadNamesfromSteelWDatabase(MSnames, tempDataFile) Then
                CBX_SteelMat.Items.Clear()
                For i As Integer = 0 To MSnames.GetUpperBound(0)
                    CBX_SteelMat.Items.Add(MSnames(i).ToString)
                Next
            End If
        Catch ex As Exception
        End Try
        Try
            ' With an empty combo, index 0 is out of range and the exception is ignored.
            CBX_SteelMat.SelectedIndex = 0
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The library entry is read straight into the selected working steel, replacing it in place.
    ''' MSindex is not touched, so the entry keeps its original position in Steel.
    ''' </summary>
    Private Sub BTN_ImportSteel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTN_ImportSteel.Click
        Dim i As Integer
        Try
            i = LST_STL.SelectedIndex
            Dim Selected_Mname As String = CBX_SteelMat.SelectedItem.ToString()
            Call Material_fromSteelWDatabase(Selected_Mname, tempDataFile, Msteel(i), GeneralInfo.UnitSystem)
        Catch ex As Exception
        End Try
        ' Each refresh step has its own Try, so a failed import still redraws panel, grids and
        ' list from whatever Msteel(i) now holds.
        Try
            ' The handler ignores its arguments and reads LST_STL.SelectedIndex, so calling it
            ' directly reloads the panel and thickness grid.
            LST_STL_SelectedIndexChanged(LST_STL, Nothing)
            Update_DGR_SteelRow(Msteel(i), i)
        Catch ex As Exception
        End Try
        Try
            LST_STL.Items.Item(i) = Msteel(i).Name
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The import goes into a reset temporary material first, so the working arrays grow only when
    ''' the read returns True.
    ''' </summary>
    Private Sub BTN_AddSteel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_AddSteel.Click
        Dim temp_mat As StructuralMaterial
        Dim res As Boolean
        Dim n As Integer
        Call ResetMat(temp_mat)
        Try
            res = Material_fromSteelWDatabase(CBX_SteelMat.Text, tempDataFile, temp_mat, GeneralInfo.UnitSystem)
        Catch ex As Exception
            MsgBox(ex.ToString, 0, "ERROR: IMPORTING Steel material from database")
            res = False
        End Try
        Try
            If res = True Then
                ' The new steel is appended with MSindex -1, the same marker DGR_Steel_AddRow uses
                ' for materials with no original position.
                n = Msteel.GetUpperBound(0) + 1
                ReDim Preserve Msteel(n)
                ReDim Preserve MSindex(n)
                MSindex(n) = -1
                Call Copy_Material(temp_mat, Msteel(n))
                ' The flag is set around Rows.Add so that handlers checking it treat the row as
                ' added by code.
                GridsAreUpdatingB = True
                DGR_Steel.Rows.Add()
                GridsAreUpdatingB = False
                Update_DGR_SteelRow(Msteel(n), n)
                LST_STL.Items.Add(Msteel(n).Name)
                ' Selecting the new item raises LST_STL_SelectedIndexChanged, which loads its
                ' panel and thickness grid.
                LST_STL.SelectedIndex = n
            End If
        Catch ex As Exception
        End Try
        ' This clears the flag again in case an exception skipped the reset inside the Try.
        GridsAreUpdatingB = False
    End Sub

End Class
