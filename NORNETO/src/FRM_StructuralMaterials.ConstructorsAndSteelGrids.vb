' Lets the user edit the project's concrete, steel, rebar, user and timber materials on working
' copies (Mconc, Msteel, Mrebar, Muser, Mwood) instead of the global arrays. The second
' constructor fills these copies and their index arrays from the globals, fills the lists and
' grids, and shows itself as a modal dialog. If GetVals is True after the dialog, it copies the
' working arrays back through GetMatVals and then runs Examine_NewMaterials and the section
' refresh. While the dialog is open, the DGR_Steel handlers keep Msteel and MSindex in step with
' the grid rows, and the DGR_SteelM handlers grow the selected steel's TH, Ft, Fta and Fut tables.
Partial Public Class FRM_StructuralMaterials
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' While True, DGR_SteelM_AddRow returns at once without touching Msteel.
    ''' </summary>
    Dim GridsAreUpdatingB As Boolean = False
    ''' <summary>
    ''' Set from UseTableViewB by the second constructor; False also hides BTNNew and BTNDelete
    ''' before the dialog is shown.
    ''' </summary>
    Dim List_ModeB As Boolean = True        ' TRUE for Lists mode   and   False for Tables mode

    ''' <summary>
    ''' Only builds and localizes the form and passes it with xDoc and node to AddControlFormToXml;
    ''' it loads no materials and does not show the dialog.
    ''' </summary>
    Sub New( _
        ByRef xDoc As System.Xml.XmlDocument, _
        ByRef node As System.Xml.XmlElement)
        InitializeComponent()
        InitFormLocale()
        AddControlFormToXml(Me, xDoc, node)
    End Sub
    ''' <summary>
    ''' Runs the whole edit session: nPage1 picks the tab and nMat the item selected in that tab's
    ''' list. Because ShowDialog and Dispose both happen here, the form is closed and disposed by
    ''' the time New returns.
    ''' </summary>
    Sub New(ByVal nMat As Integer, ByVal nPage1 As Integer, ByVal UseTableViewB As Boolean)
        InitializeComponent()
        InitFormLocale()
        ' A table view request turns list mode off; anything else keeps list mode.
        If UseTableViewB Then
            List_ModeB = False
        Else
            List_ModeB = True
        End If

        Dim i, n, Num As Integer
        Try
            '''''''''''' STEEL WORLD Library Reconnaissance '''''''''''''''''''
            SteelWorldDir = ParentDirectory & "stlw\"
            tempDataFile = SteelWorldDir & "materlib.CSV"
            Material_ReadNamesfromSteelWDatabase(MSnames, tempDataFile)
            ' GetUpperBound gives the last index, so the loop runs from 0 to n inclusive.
            n = MSnames.GetUpperBound(0)
            i = 0
            Do While i <= n
                CBX_SteelMat.Items.Add(MSnames(i).ToString)
                i += 1
            Loop
        Catch ex As Exception
        End Try


      '''''''''' Initialize Material Working Directories '''''''''''''''''''''
        Num = Concrete.GetUpperBound(0)
        ' Each working array has the same bounds as its global, and the index array records each
        ' entry's original slot (MCindex(i) = i); rows added later get -1, and
        ' Examine_NewMaterials receives these maps.
        ReDim Mconc(Num)
        ReDim MCindex(Num)
        i = 0
        Do While i <= Num
            Copy_Material(Concrete(i), Mconc(i))
            MCindex(i) = i
            i += 1
        Loop

        Num = Steel.GetUpperBound(0)
        ReDim Msteel(Num)
        ReDim MSindex(Num)
        i = 0
        Do While i <= Num
            Copy_Material(Steel(i), Msteel(i))
            MSindex(i) = i
            i += 1
        Loop

        Num = RebarSteel.GetUpperBound(0)
        ReDim Mrebar(Num)
        ReDim MRindex(Num)
        i = 0
        Do While i <= Num
            Copy_Material(RebarSteel(i), Mrebar(i))
            MRindex(i) = i
            i += 1
        Loop

        Try
            ' User and timber materials are optional: if GetUpperBound throws, for example on an
            ' unset array, Muser and MUindex are left as they were.
            Num = UserMat.GetUpperBound(0)
            ReDim Muser(Num)
            ReDim MUindex(Num)
            i = 0
            Do While i <= Num
                Copy_Material(UserMat(i), Muser(i))
                MUindex(i) = i
                i += 1
            Loop
        Catch ex As Exception
        End Try

        Try
            Num = Timber.GetUpperBound(0)
            ReDim Mwood(Num)
            ReDim MWindex(Num)
            i = 0
            Do While i <= Num
                Copy_Material(Timber(i), Mwood(i))
                MWindex(i) = i
                i += 1
            Loop
        Catch ex As Exception
        End Try

        '''''' Update Lists and Grids '''''
        Update_DGRS(Mconc, Msteel, Mrebar)
        Update_LST_Mat(LST_CONC, Mconc)
        Update_LST_Mat(LST_STL, Msteel)
        Update_LST_Mat(LST_REB, Mrebar)
        Update_LST_Mat(LST_User, Muser)
        Update_LST_Mat(LST_WOOD, Mwood)
        UpdateMyUnits(MODprojectInfo.GeneralInfo)

        Try
            ' Only the list on the chosen page gets nMat, and every other list gets 0. Example:
            ' nPage1 = 2, nMat = 3 selects item 3 in LST_REB. An out-of-range index throws, and
            ' the assignments after it in that Case are skipped.
            TabCon.SelectedIndex = nPage1
            Select Case nPage1
                Case 0 ' Steel Page
                    LST_CONC.SelectedIndex = 0
                    LST_STL.SelectedIndex = nMat
                    LST_REB.SelectedIndex = 0
                    LST_User.SelectedIndex = 0
                    LST_WOOD.SelectedIndex = 0
                Case 1 ' Concrete Page
                    LST_CONC.SelectedIndex = nMat
                    LST_STL.SelectedIndex = 0
                    LST_REB.SelectedIndex = 0
                    LST_User.SelectedIndex = 0
                    LST_WOOD.SelectedIndex = 0
                Case 2 ' Rebar Page
                    LST_CONC.SelectedIndex = 0
                    LST_STL.SelectedIndex = 0
                    LST_REB.SelectedIndex = nMat
                    LST_User.SelectedIndex = 0
                    LST_WOOD.SelectedIndex = 0
                Case 3 ' User Material
                    LST_CONC.SelectedIndex = 0
                    LST_STL.SelectedIndex = 0
                    LST_REB.SelectedIndex = 0
                    LST_User.SelectedIndex = nMat
                    LST_WOOD.SelectedIndex = 0
                Case 4 ' TimberL Material
                    LST_CONC.SelectedIndex = 0
                    LST_STL.SelectedIndex = 0
                    LST_REB.SelectedIndex = 0
                    LST_User.SelectedIndex = 0
                    LST_WOOD.SelectedIndex = nMat
            End Select
        Catch ex As Exception
        End Try

        CBX_ConcStandard.SelectedIndex = 0
        CBX_RebarStandard.SelectedIndex = 0

        ' Table mode hides the add and delete buttons.
        If Not List_ModeB Then
            BTNNew.Visible = False
            BTNDelete.Visible = False
        End If

        ' ShowDialog blocks here until BTNOk or BTNCancel sets DialogResult.
        Me.ShowDialog()

        ' GetMatVals must run first so the globals hold the edited values before
        ' Examine_NewMaterials, UpdateBitmapsNow and ResetALLDesignSections read them.
        If GetVals = True Then
            GetMatVals()
            ''''''' Examine that altered Material does not hav 0 value. if yes - set original value to the material
            Try
                ' A failure in this check is swallowed, and the bitmap update and section reset
                ' below still run.
                Examine_NewMaterials(MSindex, MCindex, MRindex, MUindex, _
                                 DesignSections, Buildings, Slabs, Struts, Tiebacks, WallSections, RT_WallSections, WaleSections, Steel, Concrete, RebarSteel, UserMat, GeneralInfo, Mwood, MWindex)
            Catch ex As Exception
            End Try
            UpdateBitmapsNow(DesignSections, True, 0)
            ResetALLDesignSections(DesignSections)
        End If

        Try
            ' The modal session is over, so the form is released here and not by the caller.
            Me.Dispose()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Refreshes the steel, concrete and rebar grids from the arrays passed in.
    ''' </summary>
    Private Sub Update_DGRS(ByRef MC() As StructuralMaterial, ByRef MS() As StructuralMaterial, ByRef MR() As StructuralMaterial)
        Update_DGR_Steel(MS)
        Update_DGR_Conc(MC)
        Update_DGR_RebarSteel(MR)
    End Sub
    ''' <summary>
    ''' Writes one row per material, so grid row i always matches M(i); DGR_Steel_CellValidated
    ''' relies on this when it writes to Msteel(j). Row headers show the zero-based index, and the
    ''' columns are Name, Ft(0), E and g. If M is unset, the grid stays cleared.
    ''' </summary>
    Private Sub Update_DGR_Steel(ByRef M() As StructuralMaterial)
        Dim i, n As Integer
        ''''''''''''''' CLEAR THE GRID '''''''''''''''''''
        Try
            DGR_Steel.Rows.Clear()
        Catch ex As Exception
        End Try

        Try
            n = M.GetUpperBound(0)
            For i = 0 To n
                DGR_Steel.Rows.Add()
                DGR_Steel.Rows(i).HeaderCell.Value = i.ToString
                DGR_Steel.Item(0, i).Value = M(i).Name
                DGR_Steel.Item(1, i).Value = M(i).Ft(0)
                DGR_Steel.Item(2, i).Value = M(i).E
                DGR_Steel.Item(3, i).Value = M(i).g
            Next i
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' The column order here differs from the steel grid: Name, Fc, g, E, FcTP, with g before E.
    ''' </summary>
    Private Sub Update_DGR_Conc(ByRef M() As StructuralMaterial)
        Dim i, n As Integer
        ''''''''''''''' CLEAR THE GRID '''''''''''''''''''
        Try
            DGR_Conc.Rows.Clear()
        Catch ex As Exception
        End Try

        Try
            n = M.GetUpperBound(0)
            For i = 0 To n
                DGR_Conc.Rows.Add()
                DGR_Conc.Rows(i).HeaderCell.Value = i.ToString
                DGR_Conc.Item(0, i).Value = M(i).Name
                DGR_Conc.Item(1, i).Value = M(i).Fc
                DGR_Conc.Item(2, i).Value = M(i).g
                DGR_Conc.Item(3, i).Value = M(i).E
                DGR_Conc.Item(4, i).Value = M(i).FcTP
            Next i
        Catch ex As Exception
        End Try
    End Sub

    Private Sub Update_DGR_RebarSteel(ByRef M() As StructuralMaterial)
        Dim i, n As Integer
        Try
        Catch ex As Exception
        End Try

        Try
            n = M.GetUpperBound(0)
            For i = 0 To n
            Next i
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Shows one row per entry of M.Ft, with one-based headers and columns TH, Ft, Fut and Fta. A
    ''' Fta value of zero or less is shown as "N/A". If TH, Fut or Fta is shorter than Ft, the loop
    ''' stops at the first missing index.
    ''' </summary>
    Private Sub Update_DGR_SteelM(ByRef M As StructuralMaterial)
        Dim i, n As Integer
        ''''''''''''''' CLEAR THE GRID '''''''''''''''''''
        Try
            DGR_SteelM.Rows.Clear()
        Catch ex As Exception
        End Try


        Try
            n = M.Ft.GetUpperBound(0)
            For i = 0 To n
                DGR_SteelM.Rows.Add()
                DGR_SteelM.Rows(i).HeaderCell.Value = (i + 1).ToString
                DGR_SteelM.Item(0, i).Value = M.TH(i)
                DGR_SteelM.Item(1, i).Value = M.Ft(i)
                DGR_SteelM.Item(2, i).Value = M.Fut(i)
                If M.Fta(i) > 0 Then
                    DGR_SteelM.Item(3, i).Value = M.Fta(i)
                Else
                    DGR_SteelM.Item(3, i).Value = "N/A"
                End If

            Next i
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Sets GetVals to True, which the constructor checks after ShowDialog to decide whether to
    ''' copy edits back.
    ''' </summary>
    Private Sub BTNOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        ' DialogResult ends ShowDialog and enables the owner again; control returns to the constructor.
        GetVals = True
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub
    ''' <summary>
    ''' Leaves GetVals untouched, so the constructor copies nothing back unless GetVals is True.
    ''' </summary>
    Private Sub BTNCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTNCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Resizes each global to its working array's length with ReDim Preserve, then fills it entry
    ''' by entry. For example, if Steel had slots 0 to 4 and one row was deleted, Steel becomes 0 to
    ''' 3. Each category has its own Try, so a failure in one does not stop the others.
    ''' </summary>
    Private Sub GetMatVals()
        Dim i, n As Integer
        ''''''''' Steel '''''''''
        Try
            n = Msteel.GetUpperBound(0)
            ReDim Preserve Steel(n)
            For i = 0 To n
                Copy_Material(Msteel(i), Steel(i))
            Next i
        Catch ex As Exception
        End Try
        ''''''''' Concrete '''''''''
        Try
            n = Mconc.GetUpperBound(0)
            ReDim Preserve Concrete(n)
            For i = 0 To n
                Copy_Material(Mconc(i), Concrete(i))
            Next i
        Catch ex As Exception
        End Try

        ''''''''' RebarSteel '''''''''
        Try
            n = Mrebar.GetUpperBound(0)
            ReDim Preserve RebarSteel(n)
            For i = 0 To n
                Copy_Material(Mrebar(i), RebarSteel(i))
            Next i
        Catch ex As Exception
        End Try

        ''''''''' User Material '''''''''
        Try
            n = Muser.GetUpperBound(0)
            ReDim Preserve UserMat(n)
            For i = 0 To n
                Copy_Material(Muser(i), UserMat(i))
            Next i
        Catch ex As Exception
        End Try

        ''''''''' Timber '''''''''
        Try
            n = Mwood.GetUpperBound(0)
            ReDim Preserve Timber(n)
            For i = 0 To n
                Copy_Material(Mwood(i), Timber(i))
            Next i
        Catch ex As Exception
        End Try


    End Sub
    '#### Steel Materials ####################################################################################
    '#------------------------- Steel Added in the Lib  --------------------------------------
    Private Sub DGR_Steel_AddRow(sender As System.Object, e As System.Windows.Forms.DataGridViewRowEventArgs) Handles DGR_Steel.UserAddedRow
        ' Grows Msteel and MSindex together by one slot so both stay aligned with the grid rows.
        ' Example: with Msteel 0 to 2, the new steel is slot 3, named "Steel 3".
        Dim n, i As Integer

        ''''''''''''' ADD THE STEEL in the ARRAY ''''''''''''''''''''''''''''''''''''''''''
        n = Msteel.GetUpperBound(0)
        i = n + 1

        ReDim Preserve Msteel(i)
        ReDim Preserve MSindex(i)


        ' The new steel starts as a copy made by Copy_Material from the previous last entry.
        Copy_Material(Msteel(n), Msteel(i))


        ' -1 marks a steel with no original slot in the global Steel array.
        MSindex(i) = -1
        ''''''''' Change Some of the Steel values ''''''''''''''''''''''''''
        Try
            Msteel(i).Name = "Steel " & i
            Update_DGR_SteelRow(Msteel(i), i)
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Writes a single row with the same layout as Update_DGR_Steel; used for the row just added.
    ''' </summary>
    Private Sub Update_DGR_SteelRow(ByRef M As StructuralMaterial, ByVal i As Integer)
        Try
            DGR_Steel.Rows(i).HeaderCell.Value = i.ToString
            DGR_Steel.Item(0, i).Value = M.Name
            DGR_Steel.Item(1, i).Value = M.Ft(0)
            DGR_Steel.Item(2, i).Value = M.E
            DGR_Steel.Item(3, i).Value = M.g
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Reads the cell's current Value through the late-bound sender indexer. For columns 1 to 3, a
    ''' value below min (0) sets e.Cancel, and the thrown exception only exits through the empty
    ''' Catch.
    ''' </summary>
    Private Sub DGR_Steel_CellValidating(sender As System.Object, e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles DGR_Steel.CellValidating
        Dim i, j As Integer
        Dim vStr As String
        Dim x, min As Double
        min = 0
        Try
            i = e.ColumnIndex
            j = e.RowIndex
            vStr = sender(i, j).Value.ToString
            Select Case i
                Case 0
                    ' A blank name is replaced by a single space before it is written back to the
                    ' cell.
                    If vStr = "" Then
                        vStr = " "
                    End If
                    DGR_Steel(i, j).Value = vStr

                Case 1
                    x = CDbl(vStr)
                    If x < min Then
                        e.Cancel = True
                        Throw New Exception
                    End If
                Case 2
                    x = CDbl(vStr)
                    If x < min Then
                        e.Cancel = True
                        Throw New Exception
                    End If
                Case 3
                    x = CDbl(vStr)
                    If x < min Then
                        e.Cancel = True
                        Throw New Exception
                    End If
            End Select
            j = j
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Copies the cell into the matching Msteel(j) field by column. Column 1 sets only Ft(0), the
    ''' first entry of the table shown in DGR_SteelM.
    ''' </summary>
    Private Sub DGR_Steel_CellValidated(sender As System.Object, e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGR_Steel.CellValidated
        Dim i, j As Integer
        Dim vStr As String
        Dim x, min As Double
        min = 0
        Try
            i = e.ColumnIndex
            j = e.RowIndex
            vStr = sender(i, j).Value.ToString
            Select Case i
                Case 0
                    Msteel(j).Name = vStr
                Case 1
                    Msteel(j).Ft(0) = CDbl(vStr)
                Case 2
                    Msteel(j).E = CDbl(vStr)
                Case 3
                    Msteel(j).g = CDbl(vStr)
            End Select
            j = j
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' If Rows.Count - 1 is zero or less, the deletion is cancelled. Otherwise the same index is
    ''' removed from Msteel and MSindex, so both stay aligned with the remaining rows.
    ''' </summary>
    Private Sub DGR_Steel_UserDeletingRow(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowCancelEventArgs) Handles DGR_Steel.UserDeletingRow
        Dim i As Integer
        Try
            i = sender.Rows.Count - 1
            If i <= 0 Then
                e.Cancel = True
            Else
                i = e.Row.Index
                Delete_Material(Msteel, i)
                Array_RemoveItem(MSindex, i)
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Adds one entry to the TH, Ft, Fta and Fut tables of the steel selected in LST_STL.
    ''' </summary>
    Private Sub DGR_SteelM_AddRow(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowEventArgs) Handles DGR_SteelM.UserAddedRow
        Dim n, i As Integer
        If GridsAreUpdatingB = True Then Exit Sub

        i = LST_STL.SelectedIndex
        ''''''''' Is Free Place ''''''''''''''''''''''''''''''''''''''
        n = Msteel(i).TH.GetUpperBound(0)
        ' An upper bound of 8 means nine entries already exist. Nothing grows, and the surplus
        ' grid row is removed when Rows.Count - 1 exceeds 8.
        If n >= 8 Then
            n = DGR_SteelM.Rows.Count - 1
            If n > 8 Then DGR_SteelM.Rows.RemoveAt(n)
            Exit Sub
        End If


        ''''''''''''''''''''''''''''''''''''''''''''''''''
        '''''''''''''''''''' ADD the STL' Modulus ''''''
        ''''''''''''''''''''''''''''''''''''''''''''''''''
        n = n + 1
        ' All four tables are resized together so they keep the same length. Example: TH 0 to 3
        ' becomes 0 to 4, and entry 4 copies entry 3.
        ReDim Preserve Msteel(i).TH(n), Msteel(i).Ft(n), Msteel(i).Fta(n), Msteel(i).Fut(n)

        ' When the tables were empty (upper bound -1, so n is now 0), there is no earlier entry to
        ' copy from.
        If n > 0 Then
            Msteel(i).TH(n) = Msteel(i).TH(n - 1)
            Msteel(i).Ft(n) = Msteel(i).Ft(n - 1)
            Msteel(i).Fta(n) = Msteel(i).Fta(n - 1)
            Msteel(i).Fut(n) = Msteel(i).Fut(n - 1)
        End If


        Try
            Update_DGR_SteelMRow(Msteel(i), n)
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Fills one DGR_SteelM row from entry i with the same columns and "N/A" rule as
    ''' Update_DGR_SteelM.
    ''' </summary>
    Private Sub Update_DGR_SteelMRow(ByRef M As StructuralMaterial, ByVal i As Integer)
        Try
            DGR_SteelM.Rows(i).HeaderCell.Value = i.ToString
            DGR_SteelM.Item(0, i).Value = M.TH(i)
            DGR_SteelM.Item(1, i).Value = M.Ft(i)
            DGR_SteelM.Item(2, i).Value = M.Fut(i)
            If M.Fta(i) <= 0 Then
                DGR_SteelM.Item(3, i).Value = "N/A"
            Else
                DGR_SteelM.Item(3, i).Value = M.Fta(i)
            End If

        Catch ex As Exception
        End Try
    End Sub
End Class
