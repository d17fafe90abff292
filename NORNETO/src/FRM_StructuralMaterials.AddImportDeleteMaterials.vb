' Handles the material-editing buttons and lists of the structural materials form: importing a
' database material over the selected entry, appending new or imported entries, deleting entries,
' and refreshing unit labels and the timber panel. Five material arrays (Msteel, Mconc, Mrebar,
' Muser, Mwood) each pair with an index array (MSindex, MCindex, MRindex, MUindex, MWindex) and a
' list box whose item positions match the array positions, so each add or delete changes all three
' together. TabCon.SelectedIndex picks which family New or Delete acts on: 0 steel, 1 concrete, 2
' rebar, 3 user, 4 timber. Changing a standard combo box reloads the name list that the import and
' add buttons read from.
Partial Public Class FRM_StructuralMaterials
    Inherits System.Windows.Forms.Form

    'my materials that i will update in general
    '===============================
    'material index to keep track of which material is being displayed from the schemes

#Region "tabs events"
    '======================================================
    'importing materials from database
    Private Sub BTN_Import_RebarSteel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTN_Import_RebarSteel.Click
        Dim Selected_Mname As String
        Dim Selected_Mstandard As Integer
        Dim i As Integer
        'try to import from database
        Try

            ' SelectedItem is Nothing when no database name is chosen, so ToString throws and the
            ' Catch reports it and leaves the form unchanged.
            Selected_Mname = CBX_RebarSteel.SelectedItem.ToString()
            ' The import overwrites the list entry that is currently selected rather than adding
            ' one; i is reused below to refresh the panel and rename that list item.
            i = LST_REB.SelectedIndex
            Selected_Mstandard = CBX_RebarStandard.SelectedIndex
            ' A combo box with no selection gives -1, so clamping falls back to the first
            ' standard: -1 becomes 0 while 2 stays 2.
            Selected_Mstandard = Math.Max(Selected_Mstandard, 0)
            ' Passes the chosen name, the standard and GeneralInfo, with Mrebar(i) as the material
            ' that receives the database values.
            Call ReinforcementMaterials_GetFromDataBase(Selected_Mname, Selected_Mstandard, _
                                                       GeneralInfo, Mrebar(i))

        Catch ex As Exception
            MsgBox(ex.ToString, 0, "ERROR: IMPORTING Rebar material from database")
            Exit Sub
        End Try
        'update the panel
        Try
            ' Each step has its own Try. The panel refresh and the list renaming run only
            ' after a successful import.
            Call Update_REB_Panel(Mrebar(i))
        Catch ex As Exception

        End Try

        Try
            ' The list text is replaced with the imported name so the list keeps showing the same
            ' names as Mrebar, position by position.
            LST_REB.Items.Item(i) = Mrebar(i).Name
        Catch ex As Exception

        End Try
    End Sub
    '======================================================
    Private Sub BTN_Import_Conc_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTN_Import_Conc.Click

        Dim Selected_Mname As String
        Dim Selected_Mstandard As Integer
        Dim i As Integer
        'try to import from database
        Try

            ' Same flow as the rebar import: the concrete selected in LST_CONC is replaced by the
            ' chosen database entry.
            Selected_Mname = CBX_Conc.SelectedItem.ToString()
            i = LST_CONC.SelectedIndex
            Selected_Mstandard = CBX_ConcStandard.SelectedIndex
            ' Clamped the same way as the rebar standard, so no selection means standard 0.
            Selected_Mstandard = Math.Max(Selected_Mstandard, 0)
            Call ConcreteMaterials_GetFromDataBase(Selected_Mname, Selected_Mstandard, _
                                                       GeneralInfo, Mconc(i))

        Catch ex As Exception
            ' Exiting here leaves the panel and list untouched when the lookup throws; the two
            ' later steps each swallow their own errors.
            MsgBox(ex.ToString, 0, "ERROR: IMPORTING Concrete material from database")
            Exit Sub
        End Try
        'update the panel
        Try
            Call Update_Conc_Panel(Mconc(i))
        Catch ex As Exception

        End Try

        Try
            ' Renaming keeps LST_CONC in step with Mconc at position i.
            LST_CONC.Items.Item(i) = Mconc(i).Name
        Catch ex As Exception

        End Try

    End Sub
    '======================================================
    Private Sub BTN_Add_Conc_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_Add_Conc.Click
        Dim selected_Mname As String
        Dim new_Mname As Integer
        Dim i As Integer
        Dim temp_mat As StructuralMaterial
        Dim res As Boolean
        'try to import from database
        Try
            i = CBX_Conc.SelectedIndex
        Catch ex As Exception
            i = 0
        End Try
        If i < 0 Then
            i = 0
        End If

        ' ResetMat prepares the temporary material before the lookup fills it; the real array is
        ' not touched until the lookup has succeeded.
        Call ResetMat(temp_mat)
        'try to import the selected material in the temp mat using the selected standard
        Try
            ' The name comes from the combo's Text, and the standard index is passed as is,
            ' without the clamping used by the import button.
            selected_Mname = CBX_Conc.Text
            ' res reports whether the lookup succeeded; a thrown exception is also treated as
            ' failure below.
            res = ConcreteMaterials_GetFromDataBase(selected_Mname, _
                                                    CBX_ConcStandard.SelectedIndex, _
                                                    GeneralInfo, temp_mat)
        Catch ex As Exception
            MsgBox(ex.ToString, 0, "ERROR: IMPORTING Concrete material from database")
            res = False
        End Try

        'if the material is correctly imported from the database
        '   increase the material array
        '   add a reset material to our steel materials solution in the last position 
        '   transfer the material to the solution material
        '   update the schemeid
        '   display the material in the fields

        Try
            If res = True Then
                ' The new slot is one past the current upper bound: with entries 0 to 3, new_Mname
                ' becomes 4 and both arrays grow to 5 elements, Preserve keeping the existing
                ' ones.
                new_Mname = Mconc.GetUpperBound(0)
                new_Mname = new_Mname + 1
                ReDim Preserve Mconc(new_Mname)
                ReDim Preserve MCindex(new_Mname)
                ' Each newly appended material gets -1 in its index array, the same value
                ' BTNNew_Click uses.
                MCindex(new_Mname) = -1
                Call Copy_Material(temp_mat, Mconc(new_Mname))
                LST_CONC.Items.Add(Mconc(new_Mname).Name)
                ' Selecting the new position makes the imported entry the current one for later
                ' import or delete.
                LST_CONC.SelectedIndex = new_Mname
            End If
        Catch ex As Exception

        End Try
    End Sub


    '=========================================================================================
    'add,update ,delete materials and regenerate tables
    '=========================================================================================
    'add material function "New"

    Private Sub BTNNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTNNew.Click
        Dim ArrSize As Integer
        Select Case TabCon.SelectedIndex
            Case 1

                ' Each case appends one slot in the same way: grow the material and index arrays
                ' to upper bound + 1, set the index to -1, seed the new material from the previous
                ' last one, give it a numbered name, then add and select it in the list. With
                ' three concretes (upper bound 2), the new one lands at 3 and is named New conc 3.
                ArrSize = Mconc.GetUpperBound(0)
                ArrSize = ArrSize + 1
                ReDim Preserve MCindex(ArrSize)
                ReDim Preserve Mconc(ArrSize)
                MCindex(ArrSize) = -1
                ' Concrete and user entries are seeded by plain assignment, while steel, rebar and
                ' timber use Copy_Material; the name is then set on the new slot.
                Mconc(ArrSize) = Mconc(ArrSize - 1)
                Mconc(ArrSize).Name = "New conc " & ArrSize
                LST_CONC.Items.Add(Mconc(ArrSize).Name)
                LST_CONC.SelectedIndex = ArrSize

            Case 2

                ArrSize = Mrebar.GetUpperBound(0)
                ArrSize = ArrSize + 1
                ReDim Preserve Mrebar(ArrSize)
                ReDim Preserve MRindex(ArrSize)
                MRindex(ArrSize) = -1
                Copy_Material(Mrebar(ArrSize - 1), Mrebar(ArrSize))
                Mrebar(ArrSize).Name = "New rebar " & ArrSize
                LST_REB.Items.Add(Mrebar(ArrSize).Name)
                LST_REB.SelectedIndex = ArrSize

            Case 0
                ArrSize = Msteel.GetUpperBound(0)
                ArrSize = ArrSize + 1
                ReDim Preserve Msteel(ArrSize)
                ReDim Preserve MSindex(ArrSize)
                MSindex(ArrSize) = -1
                Copy_Material(Msteel(ArrSize - 1), Msteel(ArrSize))
                Msteel(ArrSize).Name = "New steel " & ArrSize
                LST_STL.Items.Add(Msteel(ArrSize).Name)
                LST_STL.SelectedIndex = ArrSize
            Case 3
                ArrSize = Muser.GetUpperBound(0)
                ArrSize = ArrSize + 1
                ReDim Preserve Muser(ArrSize)
                ReDim Preserve MUindex(ArrSize)
                MUindex(ArrSize) = -1
                Muser(ArrSize) = Muser(ArrSize - 1)
                ' User and timber names have no space before the number, e.g. New user mat4.
                Muser(ArrSize).Name = "New user mat" & ArrSize
                LST_User.Items.Add(Muser(ArrSize).Name)
                LST_User.SelectedIndex = ArrSize
            Case 4
                ArrSize = Mwood.GetUpperBound(0)
                ArrSize = ArrSize + 1
                ReDim Preserve Mwood(ArrSize)
                ReDim Preserve MWindex(ArrSize)
                MWindex(ArrSize) = -1
                Copy_Material(Mwood(ArrSize - 1), Mwood(ArrSize))
                Mwood(ArrSize).Name = "New timber mat" & ArrSize
                LST_WOOD.Items.Add(Mwood(ArrSize).Name)
                LST_WOOD.SelectedIndex = ArrSize
        End Select

    End Sub
    'end "add material function "New""
    '=========================================================
    'delete material function
    '==============================================================================================
    Private Sub BTNdelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTNDelete.Click
        Dim indexDel As Integer
        Dim ArrSize As Integer
        Select Case TabCon.SelectedIndex
            Case 1
                indexDel = LST_CONC.SelectedIndex
                ArrSize = Mconc.GetUpperBound(0)
                ' ArrSize > 0 means at least two entries exist, so a family's last remaining entry
                ' cannot be deleted; indexDel of -1 (no selection) is also ignored.
                If ArrSize > 0 AndAlso indexDel >= 0 Then
                    ' Delete_Material and Array_RemoveItem get the same position so the material,
                    ' its index entry and the list item stay aligned.
                    Call Delete_Material(Mconc, indexDel)
                    Call Array_RemoveItem(MCindex, indexDel)
                    LST_CONC.Items.RemoveAt(indexDel)
                    ' Selection returns to the first entry, which exists because at least one
                    ' entry remains.
                    LST_CONC.SelectedIndex = 0
                End If
            Case 2
                indexDel = LST_REB.SelectedIndex
                ArrSize = Mrebar.GetUpperBound(0)
                If ArrSize > 0 AndAlso indexDel >= 0 Then
                    Call Delete_Material(Mrebar, indexDel)
                    Call Array_RemoveItem(MRindex, indexDel)
                    LST_REB.Items.RemoveAt(indexDel)
                    LST_REB.SelectedIndex = 0
                End If
            Case 0
                indexDel = LST_STL.SelectedIndex
                ArrSize = Msteel.GetUpperBound(0)
                If ArrSize > 0 AndAlso indexDel >= 0 Then
                    Call Delete_Material(Msteel, indexDel)
                    Call Array_RemoveItem(MSindex, indexDel)
                    LST_STL.Items.RemoveAt(indexDel)
                    LST_STL.SelectedIndex = 0
                End If
            Case 3
                indexDel = LST_User.SelectedIndex
                ArrSize = Muser.GetUpperBound(0)
                If ArrSize > 0 AndAlso indexDel >= 0 Then
                    Call Delete_Material(Muser, indexDel)
                    Call Array_RemoveItem(MUindex, indexDel)
                    LST_User.Items.RemoveAt(indexDel)
                    LST_User.SelectedIndex = 0
                End If
            Case 4
                indexDel = LST_WOOD.SelectedIndex
                ArrSize = Mwood.GetUpperBound(0)
                If ArrSize > 0 AndAlso indexDel >= 0 Then
                    Call Delete_Material(Mwood, indexDel)
                    Call Array_RemoveItem(MWindex, indexDel)
                    LST_WOOD.Items.RemoveAt(indexDel)
                    LST_WOOD.SelectedIndex = 0
                End If
        End Select
    End Sub
    'end "delete material function"
    '===============

    Private Sub UpdateMyUnits(ByRef MyI As ProjectInformation)
        ' Copies MyI.UnitE into the twelve FC labels and MyI.UnitgMat into the three G labels,
        ' then rebuilds the four DGR_SteelM headers, e.g. Fy followed by a space and the UnitE
        ' text.
        LAB_FC1.Text = MyI.UnitE
        LAB_FC2.Text = MyI.UnitE
        LAB_FC3.Text = MyI.UnitE
        LAB_FC4.Text = MyI.UnitE

        LAB_Fc5.Text = MyI.UnitE
        LAB_Fc6.Text = MyI.UnitE
        LAB_Fc7.Text = MyI.UnitE
        LAB_FC8.Text = MyI.UnitE

        LAB_Fc11.Text = MyI.UnitE
        LAB_Fc12.Text = MyI.UnitE
        LAB_Fc13.Text = MyI.UnitE
        LAB_Fc10.Text = MyI.UnitE

        LAB_G1.Text = MyI.UnitgMat
        LAB_G2.Text = MyI.UnitgMat
        LAB_g4.Text = MyI.UnitgMat


        ' Columns 0 to 3 must already exist in DGR_SteelM, or Item throws.
        DGR_SteelM.Columns.Item(0).HeaderText = "Thick " & MyI.UnitD
        DGR_SteelM.Columns.Item(1).HeaderText = "Fy " & MyI.UnitE
        DGR_SteelM.Columns.Item(2).HeaderText = "Fu " & MyI.UnitE
        DGR_SteelM.Columns.Item(3).HeaderText = "Fall " & MyI.UnitE

    End Sub

    Private Sub PAN_CONC_Paint(ByVal sender As System.Object, ByVal e As System.Windows.Forms.PaintEventArgs)

    End Sub

#Region "timber"
    Private Sub LST_Wood_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LST_WOOD.SelectedIndexChanged
        Dim i As Integer

        Try
            ' A SelectedIndex of -1 makes Mwood(i) throw, which the empty Catch swallows, so the
            ' panel keeps its previous values.
            i = LST_WOOD.SelectedIndex

            Update_WOOD_Panel(Mwood(i))
        Catch ex As Exception

        End Try

    End Sub
    Private Sub Update_WOOD_Panel(ByRef M As StructuralMaterial)
        TXT_W_Name.Text = M.Name
        TXT_W_Fbu.Text = M.Fb
        ' Only the first element of the Ft array is shown in the tension box.
        TXT_W_Ftu.Text = M.Ft(0)
        TXT_W_Fvu.Text = M.Fv

        TXT_W_g.Text = M.g
        TXT_W_E.Text = M.E

    End Sub


#End Region

#End Region
    Private Sub CBX_ConcStandard_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBX_ConcStandard.SelectedIndexChanged
        Try
            ' Reloads CBX_Conc with the names for the chosen standard; the index is passed without
            ' clamping.
            Call ConcreteMaterials_ReadDataBaseList(CBX_Conc, (CBX_ConcStandard.SelectedIndex))
        Catch ex As Exception

        End Try
        Try
            ' Selects the first name; if the reload left the list empty this throws and is
            ' swallowed, leaving nothing selected.
            CBX_Conc.SelectedIndex = 0
        Catch ex As Exception

        End Try
    End Sub
    Private Sub InitFormLocale()
        ' Delegates to the routine of the same name in MOD_Localization, passing this form.
        Call MOD_Localization.InitFormLocale(Me)
    End Sub
    Private Sub CBX_RebarStandard_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBX_RebarStandard.SelectedIndexChanged
        Try
            ' Same two steps as the concrete standard handler, applied to the rebar name list.
            Call ReinforcementMaterials_ReadDataBaseList(CBX_RebarSteel, (CBX_RebarStandard.SelectedIndex))
        Catch ex As Exception

        End Try
        Try
            CBX_RebarSteel.SelectedIndex = 0
        Catch ex As Exception

        End Try
    End Sub
    Private Sub BTN_Add_RebarSteel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_Add_RebarSteel.Click
        Dim selected_Mname As String
        Dim new_Mname As Integer
        Dim i As Integer
        Dim temp_mat As StructuralMaterial
        Dim res As Boolean
        'try to import from database
        Try
            i = CBX_RebarSteel.SelectedIndex
        Catch ex As Exception
            i = 0
        End Try
        If i < 0 Then
            i = 0
        End If

        ' The temporary material is reset and filled first, so a failed lookup never touches
        ' Mrebar.
        Call ResetMat(temp_mat)
        'try to import the selected material in the temp mat using the selected standard
        Try
            ' As with concrete, the name comes from the combo's Text and the standard index is
            ' passed without clamping.
            selected_Mname = CBX_RebarSteel.Text
            res = ReinforcementMaterials_GetFromDataBase(selected_Mname, _
                                                    CBX_RebarStandard.SelectedIndex, _
                                                    GeneralInfo, temp_mat)
        Catch ex As Exception
            MsgBox(ex.ToString, 0, "ERROR: IMPORTING Concrete material from database")
            res = False
        End Try

        'if the material is correctly imported from the database
        '   increase the material array
        '   add a reset material to our steel materials solution in the last position 
        '   transfer the material to the solution material
        '   update the schemeid
        '   display the material in the fields

        Try
            If res = True Then
                ' Appends to Mrebar, MRindex and LST_REB exactly as the concrete add does, so only
                ' a successful lookup grows the arrays; an exception inside this block is
                ' swallowed.
                new_Mname = Mrebar.GetUpperBound(0)
                new_Mname = new_Mname + 1
                ReDim Preserve Mrebar(new_Mname)
                ReDim Preserve MRindex(new_Mname)
                MRindex(new_Mname) = -1
                Call Copy_Material(temp_mat, Mrebar(new_Mname))
                LST_REB.Items.Add(Mrebar(new_Mname).Name)
                LST_REB.SelectedIndex = new_Mname
            End If
        Catch ex As Exception

        End Try
    End Sub
End Class
