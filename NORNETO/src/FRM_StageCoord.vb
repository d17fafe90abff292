' Implements a modal editor for the ground-surface points of each construction stage around the
' walls of one design section, working directly on the shared DesignSections array. The counted
' constructor resolves the section to its parent and builds three two-column tables bound to the
' left, right or center, and right-of-second-wall grids. It then fills the stage list and blocks
' in ShowDialog until OK hides the form. Choosing a stage reloads the tables from the model. Each
' cell edit goes through CellValidating, which pins or clamps X, and then CellValidated, which
' writes the value back into the stage arrays and calls AdjustSurfaceLoads. Insert buttons first
' split a segment in the model and update the grid only if the point array grew. Stage buttons
' add, insert or delete stages and then rebuild the list.
Imports System.Data
Imports NORNETO.ModMain
Imports NORNETO.MOD_DesignSections
Imports NORNETO.MOD_Localization
Imports System.Windows.Forms

Public Class FRM_StageCoord

    ''' <summary>
    ''' Builds and localizes the form, then hands it and the given XML node to AddControlFormToXml.
    ''' This constructor does not bind tables, load any stage or show the dialog.
    ''' </summary>
    Public Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)

        InitializeComponent()

        InitFormLocale()

        AddControlFormToXml(Me, xDoc, node)

    End Sub
    ''' <summary>
    ''' Backing table for DGR_L, filled from Stages(n).SurfaceL. Column "Z" receives each point's Y.
    ''' </summary>
    Dim DTB_L As New DataTable("LDATA")
    ''' <summary>
    ''' Backing table for DGR_R, filled from Stages(n).SurfaceR.
    ''' </summary>
    Dim DTB_R As New DataTable("RDATA")
    ''' <summary>
    ''' Backing table for DGRRR, filled from StagesR(n).SurfaceR, which holds the ground to the
    ''' right of the second wall.
    ''' </summary>
    Dim DTB_RR As New DataTable("RRDATA")

    ''' <summary>
    ''' Index of the selected stage. It is set from the constructor argument and again on every list
    ''' selection change.
    ''' </summary>
    Dim nST1 As Integer
    ''' <summary>
    ''' After the constructor runs, this holds the parent section's index. Every read and write in
    ''' the form goes through it.
    ''' </summary>
    Dim nSectionCur As Integer
    Dim nStages As Integer
    Dim StageCur As Integer

    ''' <summary>
    ''' Runs the whole life of the dialog. It returns only after ShowDialog returns, and then it
    ''' disposes the form. Results reach the caller through DesignSections, not through this object.
    ''' n is the stage to select first.
    ''' </summary>
    Sub New(ByVal n As Integer, ByVal nSectionCur1 As Integer, ByVal nStages1 As Integer, ByVal StageCur1 As Integer)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()

        nSectionCur = nSectionCur1

        ' If nSectionCur is a joined Section find his master Father 
        ' this is because all Stage points have to be stored in master father due to the fact that
        ' joined section graphics are linked to master father's via GlobalOffset
        '

        Dim nMyDS As Integer
        nMyDS = MOD_DesignSections.GetMyDSparent(DesignSections, nSectionCur)
        ' From here on, nSectionCur refers to the parent section. The grids and stage list
        ' therefore show and edit the parent's stages.
        nSectionCur = nMyDS

        nStages = nStages1
        StageCur = StageCur1

        ' Without a right wall, the third grid's panel and group box are hidden. The form is also
        ' narrowed so that it ends 10 pixels past GroupBox2. With a right wall, GroupBox2 shows
        ' the ground between the two walls, so it is relabeled.
        If DesignSections(nSectionCur).UseRightWall = False Then
            Panel2.Visible = False
            GroupBox3.Visible = False
            Width = GroupBox2.Left + GroupBox2.Width + 10
        Else
            GroupBox2.Text = "Center"
        End If

        nST1 = n

        ' Order matters here. Columns must exist and the grids must be bound before
        ' UpdateStageList sets SelectedIndex, because that fires LST_ST_SelectedIndexChanged,
        ' which fills the tables. An exception shows its full text, and the dialog is then
        ' skipped.
        Try
            Create_TableCols()
            UpdateStageList(nST1)
            ShowDialog()

        Catch ex As Exception
            MsgBox(ex.ToString, , "DEEP: Error")
        End Try

        Try

        Catch ex As Exception

        End Try
        ' Reached once ShowDialog has returned, or when setup failed. Errors from Dispose are
        ' ignored.
        Try
            MyBase.Dispose()
        Catch ex As Exception

        End Try



    End Sub
    ''' <summary>
    ''' Appends one "Stage i" entry for each index from 0 to the upper bound of Stages. For example,
    ''' an upper bound of 2 gives Stage 0 to Stage 2. The method never clears the list, so callers
    ''' rebuilding it clear it first. If n1 is out of range, the exception is swallowed, nothing is
    ''' selected and the grids are not filled.
    ''' </summary>
    Private Sub UpdateStageList(ByVal n1 As Integer)
        Dim i As Integer
        Dim nST As Integer

        nST = DesignSections(nSectionCur).Stages.GetUpperBound(0)
        For i = 0 To nST
            LST_ST.Items.Add("Stage " & i)
        Next
        Try
            LST_ST.SelectedIndex = n1
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Gives each table Double columns "X" and "Z". Left columns accept nulls and have no default.
    ''' Right and right-of-second-wall columns default to 0 and reject nulls. In the grids, sorting
    ''' and adding rows are turned off because row order must match point order. Deletion stays on
    ''' but is policed by the UserDeletingRow handlers.
    ''' </summary>
    Private Sub Create_TableCols()
        Dim column_x_L, column_z_L As New DataColumn
        Dim column_x_R, column_z_R As New DataColumn
        Dim column_x_RR, column_z_RR As New DataColumn

        column_x_L.ColumnName = "X"
        column_x_L.DataType = System.Type.GetType("System.Double")
        column_z_L.DataType = System.Type.GetType("System.Double")
        column_z_L.ColumnName = "Z"
        column_z_L.AllowDBNull = True
        column_x_L.AllowDBNull = True

        column_x_R.ColumnName = "X"
        column_x_R.DataType = System.Type.GetType("System.Double")
        column_z_R.ColumnName = "Z"
        column_z_R.DataType = System.Type.GetType("System.Double")
        column_z_R.DefaultValue = 0
        column_x_R.DefaultValue = 0
        column_z_R.AllowDBNull = False
        column_x_R.AllowDBNull = False

        column_x_RR.ColumnName = "X"
        column_x_RR.DataType = System.Type.GetType("System.Double")
        column_z_RR.ColumnName = "Z"
        column_z_RR.DataType = System.Type.GetType("System.Double")
        column_z_RR.DefaultValue = 0
        column_x_RR.DefaultValue = 0
        column_z_RR.AllowDBNull = False
        column_x_RR.AllowDBNull = False

        DTB_L.Columns.Add(column_x_L)
        DTB_L.Columns.Add(column_z_L)

        DTB_R.Columns.Add(column_x_R)
        DTB_R.Columns.Add(column_z_R)

        DTB_RR.Columns.Add(column_x_RR)
        DTB_RR.Columns.Add(column_z_RR)

        DGR_L.DataSource = DTB_L
        DGR_R.DataSource = DTB_R
        DGRRR.DataSource = DTB_RR

        ' Grid columns 0 and 1 exist only because the DataSource assignment above generated them
        ' from the table columns.
        DGR_L.Columns(0).Width = 60
        DGR_L.Columns(1).Width = 60
        DGR_L.AllowUserToAddRows = False
        DGR_L.AllowUserToDeleteRows = True

        DGR_R.Columns(0).Width = 60
        DGR_R.Columns(1).Width = 60
        DGR_R.AllowUserToOrderColumns = False
        DGR_R.AllowUserToAddRows = False
        DGR_R.AllowUserToDeleteRows = True

        DGR_L.Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
        DGR_L.Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable

        DGR_R.Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
        DGR_R.Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable

        DGRRR.Columns(0).Width = 60
        DGRRR.Columns(1).Width = 60
        DGRRR.AllowUserToOrderColumns = False
        DGRRR.AllowUserToAddRows = False
        DGRRR.AllowUserToDeleteRows = True

        DGRRR.Columns(0).SortMode = DataGridViewColumnSortMode.NotSortable
        DGRRR.Columns(1).SortMode = DataGridViewColumnSortMode.NotSortable

    End Sub
    ''' <summary>
    ''' Clears DTB_L and refills it from SurfaceL of stage n, with X to column 0 and Y to column 1.
    ''' An exception partway through leaves the rows added so far and is not reported.
    ''' </summary>
    Public Sub Update_L_DTB(ByRef n As Integer)

        DTB_L.Rows.Clear()

        Dim n2, i As Integer
        n2 = DesignSections(nSectionCur).Stages(n).SurfaceL.GetUpperBound(0)
        Try
            For i = 0 To n2
                Add_Row(DTB_L, DesignSections(nSectionCur).Stages(n).SurfaceL(i).X, DesignSections(nSectionCur).Stages(n).SurfaceL(i).Y)
            Next
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Same as Update_L_DTB, but reads Stages(n).SurfaceR into DTB_R.
    ''' </summary>
    Public Sub Update_R_DTB(ByRef n As Integer)

        DTB_R.Rows.Clear()

        Dim n2, i As Integer
        n2 = DesignSections(nSectionCur).Stages(n).SurfaceR.GetUpperBound(0)
        Try
            For i = 0 To n2
                Add_Row(DTB_R, DesignSections(nSectionCur).Stages(n).SurfaceR(i).X, DesignSections(nSectionCur).Stages(n).SurfaceR(i).Y)
            Next
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Reads from StagesR rather than Stages, so the third grid shows StagesR(n).SurfaceR.
    ''' </summary>
    Public Sub Update_RR_DTB(ByRef n As Integer)

        DTB_RR.Rows.Clear()

        Dim n2, i As Integer
        n2 = DesignSections(nSectionCur).StagesR(n).SurfaceR.GetUpperBound(0)
        Try
            For i = 0 To n2
                Add_Row(DTB_RR, DesignSections(nSectionCur).StagesR(n).SurfaceR(i).X, DesignSections(nSectionCur).StagesR(n).SurfaceR(i).Y)
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes x1 and y1 into columns 0 and 1 of a new row. AcceptChanges then marks every row in DT
    ''' as unchanged, so the table never carries pending edits.
    ''' </summary>
    Public Sub Add_Row(ByRef DT As DataTable, ByVal x1 As Double, ByVal y1 As Double)
        Dim newRow As DataRow = DT.NewRow()
        Try

        Catch
        End Try
        newRow.Item(0) = x1
        newRow.Item(1) = y1

        DT.Rows.Add(newRow)
        DT.AcceptChanges()
    End Sub

    Private Sub BTNOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        ' Redraws and re-checks links for the section before DialogResult and Hide, which let the
        ' blocked ShowDialog in the constructor return.
        UpdateBitmapsNow(DesignSections, False, nSectionCur)
        ExamineAllLinks(nSectionCur, DesignSections)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Hide()
    End Sub
    ''' <summary>
    ''' Only hides the form. Edits already committed by CellValidated, inserts, deletions and stage
    ''' changes stay in DesignSections. No redraw or link check runs.
    ''' </summary>
    Private Sub BTNCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Hide()
    End Sub

    ''' <summary>
    ''' A negative index, as when the list is cleared, is ignored. The third table is reloaded only
    ''' when the section uses a right wall and MyWall has more than one element. Otherwise DTB_RR
    ''' keeps whatever it held.
    ''' </summary>
    Private Sub LST_ST_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LST_ST.SelectedIndexChanged
        Dim n As Integer
        n = LST_ST.SelectedIndex
        If n >= 0 Then
            nST1 = n
            Update_L_DTB(n)
            Update_R_DTB(n)
            If DesignSections(nSectionCur).UseRightWall And DesignSections(nSectionCur).MyWall.GetUpperBound(0) > 0 Then Update_RR_DTB(n)
        End If
    End Sub

    ''' <summary>
    ''' The first row, at the project's left edge, and the last row, at the wall, are pinned. The
    ''' position check uses the current cell's row. The model point is erased at e.Row.Index before
    ''' the grid removes its row, which keeps grid and array aligned by index.
    ''' </summary>
    Private Sub DGR_L_UserDeletingRow(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowCancelEventArgs) Handles DGR_L.UserDeletingRow
        Dim k As Integer
        Dim n As Integer
        Dim n_DR As Integer

        k = DGR_L.CurrentCell.RowIndex
        n = DGR_L.Rows.Count - 1
        If k = 0 Then
            MsgBox("First row can not be deleted", , "DEEP: Row can not be deleted")
            e.Cancel = True
        ElseIf k = n Then
            MsgBox("Last row (point at wall) can not be deleted", , "DEEP: Row can not be deleted")
            e.Cancel = True
        Else
            n_DR = e.Row.Index
            ' Passes True for this left-side erase. The right-grid handler passes False for the
            ' same array family.
            Erase_SurfacePoint(DesignSections(nSectionCur).Stages(LST_ST.SelectedIndex), n_DR, True)
        End If

    End Sub
    ''' <summary>
    ''' Handles only column 0 (X). Row 0 is forced to ProjectInfo.Left and the last row to
    ''' MyWall(0).X. An interior X outside its neighbours is replaced by their midpoint. For
    ''' example, with neighbours 2.0 and 6.0, a value of 7.5 becomes 4.0. A value that cannot
    ''' convert to Double shows the exception and cancels, which keeps focus in the cell.
    ''' </summary>
    Private Sub DGR_L_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles DGR_L.CellValidating

        Dim col, row, nr As Integer
        Dim lvalue1, lvalue2, X As Double


        col = DGR_L.CurrentCell.ColumnIndex
        row = DGR_L.CurrentCell.RowIndex

        nr = DGR_L.Rows.Count - 1

        Try
            X = DGR_L.Item(col, row).Value
            If col = 0 Then

                If row = 0 Then
                    DGR_L.Item(col, row).Value = DesignSections(nSectionCur).ProjectInfo.Left
                ElseIf row = nr Then
                    DGR_L.Item(col, row).Value = DesignSections(nSectionCur).MyWall(0).X
                Else
                    lvalue1 = DGR_L.Item(col, row - 1).Value
                    lvalue2 = DGR_L.Item(col, row + 1).Value
                    If X < lvalue1 Or X > lvalue2 Then
                        X = (lvalue1 + lvalue2) / 2.0#
                        DGR_L.Item(col, row).Value = X

                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.ToString, , "DEEP: Value not acceptable")
            e.Cancel = True

        End Try
    End Sub
    ''' <summary>
    ''' Commits the cell to the model. Column 0 goes to SurfaceL(row).X and column 1 to
    ''' SurfaceL(row).Y, with rows matching point indices. An interior X outside its neighbours is
    ''' not averaged here. Instead the model's old X is restored with a message: with neighbours 2
    ''' and 6 and an old value of 3, the cell returns to 3.
    ''' </summary>
    Private Sub DGR_L_CellValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGR_L.CellValidated

        Dim col, row, nr, n As Integer
        Dim lvalue1, lvalue2, X As Double
        Dim msg As String
        col = DGR_L.CurrentCell.ColumnIndex
        row = DGR_L.CurrentCell.RowIndex

        nr = DGR_L.Rows.Count - 1
        n = LST_ST.SelectedIndex
        Try
            X = DGR_L.Item(col, row).Value
            If col = 0 Then
                If row = 0 Then
                    X = DesignSections(nSectionCur).ProjectInfo.Left
                    DGR_L.Item(col, row).Value = X
                ElseIf row = nr Then
                    X = DesignSections(nSectionCur).MyWall(0).X
                    DGR_L.Item(col, row).Value = X
                Else
                    lvalue1 = DGR_L.Item(col, row - 1).Value
                    lvalue2 = DGR_L.Item(col, row + 1).Value
                    If X < lvalue1 Or X > lvalue2 Then
                        X = DesignSections(nSectionCur).Stages(n).SurfaceL(row).X
                        msg = "Value has to be between " & Math.Round(lvalue1, 3) & " & " & Math.Round(lvalue2, 3) & vbCrLf
                        msg = msg & "Old value " & Math.Round(X, 3) & " will be replaced."
                        MsgBox(msg, , "DEEP: Unacceptable Value")
                        DGR_L.Item(col, row).Value = X
                    End If
                End If
                ' Row 0 and the last row reach this point with X already set to the pinned bound,
                ' so the model always stores the bound there.
                DesignSections(nSectionCur).Stages(n).SurfaceL(row).X = X
            Else
                DesignSections(nSectionCur).Stages(n).SurfaceL(row).Y = X
            End If
            ' Recomputed after every committed cell, even when the value did not change.
            AdjustSurfaceLoads(DesignSections(nSectionCur))

        Catch ex As Exception
            ' On any failure, the cell is reset from the model so that the grid and the array
            ' agree again.
            If col = 0 Then
                X = DesignSections(nSectionCur).Stages(n).SurfaceL(row).X
            Else
                X = DesignSections(nSectionCur).Stages(n).SurfaceL(row).Y
            End If
            DGR_L.Item(col, row).Value = X
        End Try

    End Sub
    ''' <summary>
    ''' Row 0 is pinned to the right face of the first wall, MyWall(0).X + W, plus LoadOffset. For
    ''' example, X 10, W 0.5 and an offset of 0.2 give 10.7. The last row is pinned to
    ''' ProjectInfo.Right, and interior X values are clamped to the midpoint of their neighbours, as
    ''' in the left grid.
    ''' </summary>
    Private Sub DGR_R_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles DGR_R.CellValidating

        Dim col, row, nr As Integer
        Dim lvalue1, lvalue2, X, LoadOffset As Double

        col = DGR_R.CurrentCell.ColumnIndex
        row = DGR_R.CurrentCell.RowIndex

        nr = DGR_R.Rows.Count - 1

        Try
            X = DGR_R.Item(col, row).Value
            ' PileOffset applies for wall type 3, or for type 0 with UsePileOffset set. Otherwise
            ' LoadOffset stays 0.
            If (DesignSections(nSectionCur).MyWall(0).UsePileOffset And DesignSections(nSectionCur).MyWall(0).WallType = 0) Or DesignSections(nSectionCur).MyWall(0).WallType = 3 Then
                LoadOffset = DesignSections(nSectionCur).MyWall(0).PileOffset
            End If
            If col = 0 Then
                If row = 0 Then
                    DGR_R.Item(col, row).Value = DesignSections(nSectionCur).MyWall(0).X + DesignSections(nSectionCur).MyWall(0).W + LoadOffset
                ElseIf row = nr Then
                    DGR_R.Item(col, row).Value = DesignSections(nSectionCur).ProjectInfo.Right
                Else
                    lvalue1 = DGR_R.Item(col, row - 1).Value
                    lvalue2 = DGR_R.Item(col, row + 1).Value
                    If X < lvalue1 Or X > lvalue2 Then
                        X = (lvalue1 + lvalue2) / 2.0#
                        DGR_R.Item(col, row).Value = X

                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.ToString, , "DEEP: Value not acceptable")
            e.Cancel = True

        End Try

    End Sub
    ''' <summary>
    ''' Writes the edit into Stages(n).SurfaceR. With a right wall, this grid's points are also kept
    ''' in StagesR(n).SurfaceL: an X edit resizes that array to SurfaceR's length and copies every
    ''' point, while a Z edit copies only the one Y.
    ''' </summary>
    Private Sub DGR_R_CellValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGR_R.CellValidated

        Dim col, row, nr, n As Integer
        Dim lvalue1, lvalue2, X, LoadOffset As Double
        Dim msg As String
        col = DGR_R.CurrentCell.ColumnIndex
        row = DGR_R.CurrentCell.RowIndex

        nr = DGR_R.Rows.Count - 1
        n = LST_ST.SelectedIndex

        Try
            X = DGR_R.Item(col, row).Value
            If (DesignSections(nSectionCur).MyWall(0).UsePileOffset And DesignSections(nSectionCur).MyWall(0).WallType = 0) Or DesignSections(nSectionCur).MyWall(0).WallType = 3 Then
                LoadOffset = DesignSections(nSectionCur).MyWall(0).PileOffset
            End If
            If col = 0 Then
                If row = 0 Then
                    DGR_R.Item(col, row).Value = DesignSections(nSectionCur).MyWall(0).X + DesignSections(nSectionCur).MyWall(0).W + LoadOffset
                ElseIf row = nr Then
                    ' With a right wall, the last center point is pinned to the second wall's X
                    ' rather than to the project's right edge.
                    If Not DesignSections(nSectionCur).UseRightWall Then
                        DGR_R.Item(col, row).Value = DesignSections(nSectionCur).ProjectInfo.Right
                    Else
                        DGR_R.Item(col, row).Value = DesignSections(nSectionCur).MyWall(1).X
                    End If
                Else
                    lvalue1 = DGR_R.Item(col, row - 1).Value
                    lvalue2 = DGR_R.Item(col, row + 1).Value
                    If X < lvalue1 Or X > lvalue2 Then
                        X = DesignSections(nSectionCur).Stages(n).SurfaceR(row).X
                        msg = "Value has to be between " & Math.Round(lvalue1, 3) & " & " & Math.Round(lvalue2, 3) & vbCrLf
                        msg = msg & "Old value " & Math.Round(X, 3) & " will be replaced."
                        MsgBox(msg, , "DEEP: Unacceptable Value")
                        DGR_R.Item(col, row).Value = X
                    End If
                End If
                ' Re-reads the cell so that pinned or restored values, not only typed ones, are
                ' written to the model.
                X = DGR_R.Item(col, row).Value
                DesignSections(nSectionCur).Stages(n).SurfaceR(row).X = X
                If DesignSections(nSectionCur).UseRightWall Then

                    Dim i, nDim As Integer
                    nDim = DesignSections(nSectionCur).Stages(n).SurfaceR.GetUpperBound(0)
                    ' ReDim Preserve keeps existing points and grows or shrinks the array to match
                    ' the upper bound of SurfaceR. This keeps the mirrored arrays the same length.
                    ReDim Preserve DesignSections(nSectionCur).StagesR(LST_ST.SelectedIndex).SurfaceL(nDim)
                    For i = 0 To nDim
                        DesignSections(nSectionCur).StagesR(n).SurfaceL(i).X = DesignSections(nSectionCur).Stages(n).SurfaceR(i).X
                        DesignSections(nSectionCur).StagesR(n).SurfaceL(i).Y = DesignSections(nSectionCur).Stages(n).SurfaceR(i).Y
                    Next
                End If

            Else
                DesignSections(nSectionCur).Stages(n).SurfaceR(row).Y = X
                If DesignSections(nSectionCur).UseRightWall Then
                    DesignSections(nSectionCur).StagesR(n).SurfaceL(row).Y = X
                End If
            End If
            AdjustSurfaceLoads(DesignSections(nSectionCur))

        Catch ex As Exception
            If col = 0 Then
                X = DesignSections(nSectionCur).Stages(n).SurfaceR(row).X
            Else
                X = DesignSections(nSectionCur).Stages(n).SurfaceR(row).Y
            End If
            DGR_R.Item(col, row).Value = X
        End Try

    End Sub
    ''' <summary>
    ''' Point n is removed from the right side of Stages. With a right wall, the mirrored copy in
    ''' StagesR is removed at the same index n. Errors in that second erase are ignored.
    ''' </summary>
    Private Sub DGR_R_UserDeletingRow(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowCancelEventArgs) Handles DGR_R.UserDeletingRow
        Dim k As Integer
        Dim n, nr As Integer
        Dim msg As String

        ' Row 0 sits at the first wall's face and the last row at the right bound. Both stay
        ' pinned, as in the left grid.
        k = DGR_R.CurrentCell.RowIndex
        n = DGR_R.Rows.Count - 1
        If k = 0 Then
            msg = "First row (point at wall) can not be deleted"
            MsgBox(msg, , "DEEP: Row can not be deleted")
            e.Cancel = True
        ElseIf k = n Then
            msg = "Last row can not be deleted"
            MsgBox(msg, , "DEEP: Row can not be deleted")
            e.Cancel = True
        Else
            n = e.Row.Index

            nr = DesignSections(nSectionCur).Stages(LST_ST.SelectedIndex).SurfaceL.GetUpperBound(0)
            Erase_SurfacePoint(DesignSections(nSectionCur).Stages(LST_ST.SelectedIndex), n, False)

            If DesignSections(nSectionCur).UseRightWall Then
                Try
                    Erase_SurfacePoint(DesignSections(nSectionCur).StagesR(LST_ST.SelectedIndex), n, True)
                Catch ex As Exception 'do nothing 
                End Try
            End If
        End If

    End Sub
    ''' <summary>
    ''' Same rules as the center grid, but for the second wall. Row 0 is pinned to MyWall(1).X + W
    ''' plus its pile offset, and the last row to ProjectInfo.Right. LoadOffset is computed before
    ''' the Try, so a failure there is not caught by this handler.
    ''' </summary>
    Private Sub DGR_RR_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles DGRRR.CellValidating

        Dim col, row, nr As Integer
        Dim lvalue1, lvalue2, X, LoadOffset As Double

        col = DGRRR.CurrentCell.ColumnIndex
        row = DGRRR.CurrentCell.RowIndex

        nr = DGRRR.Rows.Count - 1


        If (DesignSections(nSectionCur).MyWall(1).UsePileOffset And DesignSections(nSectionCur).MyWall(1).WallType = 0) Or DesignSections(nSectionCur).MyWall(1).WallType = 3 Then
            LoadOffset = DesignSections(nSectionCur).MyWall(1).PileOffset
        End If
        Try
            X = DGRRR.Item(col, row).Value
            If col = 0 Then

                If row = 0 Then
                    DGRRR.Item(col, row).Value = DesignSections(nSectionCur).MyWall(1).X + DesignSections(nSectionCur).MyWall(1).W + LoadOffset
                ElseIf row = nr Then
                    DGRRR.Item(col, row).Value = DesignSections(nSectionCur).ProjectInfo.Right
                Else
                    lvalue1 = DGRRR.Item(col, row - 1).Value
                    lvalue2 = DGRRR.Item(col, row + 1).Value
                    If X < lvalue1 Or X > lvalue2 Then
                        X = (lvalue1 + lvalue2) / 2.0#
                        DGRRR.Item(col, row).Value = X

                    End If
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.ToString, , "DEEP: Value not acceptable")
            e.Cancel = True

        End Try

    End Sub
    ''' <summary>
    ''' Commits edits of the third grid to StagesR(n).SurfaceR only. Nothing is mirrored back into
    ''' Stages. The pinned, out-of-range and failure handling follows the center grid's pattern.
    ''' </summary>
    Private Sub DGR_RR_CellValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGRRR.CellValidated

        Dim col, row, nr, n As Integer
        Dim lvalue1, lvalue2, X, LoadOffset As Double
        Dim msg As String
        col = DGRRR.CurrentCell.ColumnIndex
        row = DGRRR.CurrentCell.RowIndex

        nr = DGRRR.Rows.Count - 1
        n = LST_ST.SelectedIndex

        Try
            X = DGRRR.Item(col, row).Value
            If (DesignSections(nSectionCur).MyWall(1).UsePileOffset And DesignSections(nSectionCur).MyWall(1).WallType = 0) Or DesignSections(nSectionCur).MyWall(1).WallType = 3 Then
                LoadOffset = DesignSections(nSectionCur).MyWall(1).PileOffset
            End If
            If col = 0 Then

                If row = 0 Then
                    DGRRR.Item(col, row).Value = DesignSections(nSectionCur).MyWall(1).X + DesignSections(nSectionCur).MyWall(1).W + LoadOffset
                ElseIf row = nr Then
                    If DesignSections(nSectionCur).UseRightWall Then
                        DGRRR.Item(col, row).Value = DesignSections(nSectionCur).ProjectInfo.Right
                    Else
                        DGRRR.Item(col, row).Value = DesignSections(nSectionCur).MyWall(1).X
                    End If
                Else
                    lvalue1 = DGRRR.Item(col, row - 1).Value
                    lvalue2 = DGRRR.Item(col, row + 1).Value
                    If X < lvalue1 Or X > lvalue2 Then
                        X = DesignSections(nSectionCur).StagesR(n).SurfaceR(row).X
                        msg = "Value has to be between " & Math.Round(lvalue1, 3) & " & " & Math.Round(lvalue2, 3) & vbCrLf
                        msg = msg & "Old value " & Math.Round(X, 3) & " will be replaced."
                        MsgBox(msg, , "DEEP: Unacceptable Value")
                        DGRRR.Item(col, row).Value = X
                    End If
                End If
                X = DGRRR.Item(col, row).Value
                DesignSections(nSectionCur).StagesR(n).SurfaceR(row).X = X
            Else
                DesignSections(nSectionCur).StagesR(n).SurfaceR(row).Y = X
                If DesignSections(nSectionCur).UseRightWall Then
                    DesignSections(nSectionCur).StagesR(n).SurfaceR(row).Y = X
                End If
            End If
            AdjustSurfaceLoads(DesignSections(nSectionCur))

        Catch ex As Exception
            If col = 0 Then
                X = DesignSections(nSectionCur).StagesR(n).SurfaceR(row).X
            Else
                X = DesignSections(nSectionCur).StagesR(n).SurfaceR(row).Y
            End If
            DGRRR.Item(col, row).Value = X
        End Try

    End Sub
    ''' <summary>
    ''' This removes a point only from StagesR, and only when a right wall is used. Its index is
    ''' the grid row n.
    ''' </summary>
    Private Sub DGR_RR_UserDeletingRow(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewRowCancelEventArgs) Handles DGRRR.UserDeletingRow
        Dim k As Integer
        Dim n, nr As Integer
        Dim msg As String

        ' The first row, at the second wall, and the last row are pinned. An interior row is
        ' erased from StagesR only, and only when a right wall is used.
        k = DGRRR.CurrentCell.RowIndex
        n = DGRRR.Rows.Count - 1
        If k = 0 Then
            msg = "First row (point at wall) can not be deleted"
            MsgBox(msg, , "DEEP: Row can not be deleted")
            e.Cancel = True
        ElseIf k = n Then
            msg = "Last row can not be deleted"
            MsgBox(msg, , "DEEP: Row can not be deleted")
            e.Cancel = True
        Else
            n = e.Row.Index

            nr = DesignSections(nSectionCur).Stages(LST_ST.SelectedIndex).SurfaceL.GetUpperBound(0)

            If DesignSections(nSectionCur).UseRightWall Then
                Try
                    Erase_SurfacePoint(DesignSections(nSectionCur).StagesR(LST_ST.SelectedIndex), n, False)
                Catch ex As Exception 'do nothing 
                End Try
            End If
        End If

    End Sub

    Private Sub DGR_L_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGR_L.CellContentClick

    End Sub

    Private Sub DGR_R_CellContentClick(ByVal sender As System.Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGR_R.CellContentClick

    End Sub

    Private Sub DGR_L_CurrentCellChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGR_L.CurrentCellChanged
        Dim val As String
        Dim row, col, nr As Integer
        Try
            nr = DGR_L.Rows.Count - 1
            col = DGR_L.CurrentCell.ColumnIndex
            row = DGR_L.CurrentCell.RowIndex
            val = DGR_L.Item(col, row).ToString

        Catch ex As Exception
            val = "ERROR"
        End Try

    End Sub
    ''' <summary>
    ''' Inserts a point between the current row and the row above. X and Z are the averages of those
    ''' two rows. For example, rows at X 2.0 and 6.0 with row 1 current give X 4.0 at index 1. The
    ''' model point's Y comes from Y_Surface inside Split_StageLine, while the grid shows the
    ''' averaged Z. Row 0 does nothing.
    ''' </summary>
    Private Sub BTN_Insert_L_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_Insert_L.Click
        Dim col, row, nST As Integer
        Dim X, Y As Double
        Dim IsAtLeft As Integer = 0

        col = DGR_L.CurrentCell.ColumnIndex
        row = DGR_L.CurrentCell.RowIndex
        Try


            col = DGR_L.CurrentCell.ColumnIndex
            row = DGR_L.CurrentCell.RowIndex
            If row > 0 Then
                nST = LST_ST.SelectedIndex
                X = 0.5 * (DGR_L.Item(0, row - 1).Value + DGR_L.Item(0, row).Value)
                Y = 0.5 * (DGR_L.Item(1, row - 1).Value + DGR_L.Item(1, row).Value)
                Dim nDim As Integer = DesignSections(nSectionCur).Stages(nST).SurfaceL.GetUpperBound(0)
                ' row - 1 is the lower index of the segment being split. The grid is updated only
                ' if SurfaceL actually grew, because Split_StageLine returns early when X equals
                ' either endpoint.
                Split_StageLine(nST, X, DesignSections(nSectionCur).Stages(nST), row - 1, True, DesignSections(nSectionCur).MyWall(0))
                If DesignSections(nSectionCur).Stages(nST).SurfaceL.GetUpperBound(0) > nDim Then Add_PT_ToDGR(X, Y, row, DTB_L, DGR_L)

            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Same as the left insert, but on Stages(nST).SurfaceR using the first wall. With a right
    ''' wall, Split_StageLine also copies the enlarged array into StagesR(nST).SurfaceL.
    ''' </summary>
    Private Sub BTN_Insert_R_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_Insert_R.Click
        Dim col, row, nST As Integer
        Dim X, Y As Double
        Dim IsAtLeft As Integer = 0

        col = DGR_R.CurrentCell.ColumnIndex
        row = DGR_R.CurrentCell.RowIndex
        Try


            col = DGR_R.CurrentCell.ColumnIndex
            row = DGR_R.CurrentCell.RowIndex
            If row > 0 Then
                X = 0.5 * (DGR_R.Item(0, row - 1).Value + DGR_R.Item(0, row).Value)
                Y = 0.5 * (DGR_R.Item(1, row - 1).Value + DGR_R.Item(1, row).Value)
                nST = LST_ST.SelectedIndex
                Dim nDim As Integer = DesignSections(nSectionCur).Stages(nST).SurfaceR.GetUpperBound(0)
                Split_StageLine(nST, X, DesignSections(nSectionCur).Stages(nST), row - 1, False, DesignSections(nSectionCur).MyWall(0))
                If DesignSections(nSectionCur).Stages(nST).SurfaceR.GetUpperBound(0) > nDim Then Add_PT_ToDGR(X, Y, row, DTB_R, DGR_R)

            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Works on StagesR(nST).SurfaceR with the second wall. Because MyW.X then equals MyWall(1).X,
    ''' Split_StageLine does not copy anything into StagesR.SurfaceL.
    ''' </summary>
    Private Sub BTN_Insert_RR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_InsertRR.Click
        Dim col, row, nST As Integer
        Dim X, Y As Double
        Dim IsAtLeft As Integer = 0

        col = DGRRR.CurrentCell.ColumnIndex
        row = DGRRR.CurrentCell.RowIndex
        Try


            col = DGRRR.CurrentCell.ColumnIndex
            row = DGRRR.CurrentCell.RowIndex
            If row > 0 Then
                X = 0.5 * (DGRRR.Item(0, row - 1).Value + DGRRR.Item(0, row).Value)
                Y = 0.5 * (DGRRR.Item(1, row - 1).Value + DGRRR.Item(1, row).Value)
                nST = LST_ST.SelectedIndex
                Dim nDim As Integer = DesignSections(nSectionCur).StagesR(nST).SurfaceR.GetUpperBound(0)
                Split_StageLine(nST, X, DesignSections(nSectionCur).StagesR(nST), row - 1, False, DesignSections(nSectionCur).MyWall(1))
                If DesignSections(nSectionCur).StagesR(nST).SurfaceR.GetUpperBound(0) > nDim Then Add_PT_ToDGR(X, Y, row, DTB_RR, DGRRR)

            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Adds room for a new row at index i. It first appends a copy of the last row, then shifts
    ''' each row from the new end down to i + 1 one place later, and finally writes X and Y at i.
    ''' For example, with rows 0 to 2 and i = 1, row 3 gets row 2, row 2 gets row 1, and row 1 gets
    ''' the new point.
    ''' </summary>
    Private Sub Add_PT_ToDGR(ByRef X As Double, ByRef Y As Double, ByRef i As Integer, ByRef DT As DataTable, ByRef DGR As DataGridView)

        Dim x1, z1 As Double
        Dim n, nc As Integer
        nc = DGR.Rows.Count - 1
        x1 = DGR.Item(0, nc).Value
        z1 = DGR.Item(1, nc).Value
        Add_Row(DT, x1, z1)
        DGR.DataSource = DT
        nc += 1
        For n = nc To i + 1 Step -1
            DGR.Item(0, n).Value = DGR.Item(0, n - 1).Value
            DGR.Item(1, n).Value = DGR.Item(1, n - 1).Value
        Next
        DGR.Item(0, i).Value = X
        DGR.Item(1, i).Value = Y
    End Sub
    ''' <summary>
    ''' Inserts one point at index nL + 1 of ST's left or right surface. It grows the array by one
    ''' with ReDim Preserve and shifts elements nL + 1 to the end up one place. Y comes from
    ''' Y_Surface for stage myN and wall MyW. If X equals either endpoint of the segment, nothing
    ''' changes. nL + 1 beyond the upper bound throws, and the calling button handler swallows it.
    ''' </summary>
    Private Sub Split_StageLine(ByRef myN As Integer, ByRef X As Double, ByRef ST As Stage, ByRef nL As Integer, ByRef IsAtLeft As Boolean, ByRef MyW As Wall)
        Dim i, nDim As Integer
        Dim ns As Integer = nL + 1
        Dim Y As Double
        If IsAtLeft Then
            If X = ST.SurfaceL(nL + 1).X Or X = ST.SurfaceL(nL).X Then Exit Sub
            Y = Y_Surface(myN, X, ST, MyW)
            nDim = ST.SurfaceL.GetUpperBound(0)
            ReDim Preserve ST.SurfaceL(nDim + 1)
            For i = nDim To nL + 1 Step -1
                ST.SurfaceL(i + 1).X = ST.SurfaceL(i).X
                ST.SurfaceL(i + 1).Y = ST.SurfaceL(i).Y
            Next
            ST.SurfaceL(ns).X = X
            ST.SurfaceL(ns).Y = Y

        End If


        If Not IsAtLeft Then
            If X = ST.SurfaceR(nL + 1).X Or X = ST.SurfaceR(nL).X Then Exit Sub
            Y = Y_Surface(myN, X, ST, MyW)
            nDim = ST.SurfaceR.GetUpperBound(0)
            ReDim Preserve ST.SurfaceR(nDim + 1)
            For i = nDim To nL + 1 Step -1
                ST.SurfaceR(i + 1).X = ST.SurfaceR(i).X
                ST.SurfaceR(i + 1).Y = ST.SurfaceR(i).Y
            Next
            ST.SurfaceR(ns).X = X
            ST.SurfaceR(ns).Y = Y
            ' When ST holds the center ground, the mirrored copy in StagesR gets the inserted point
            ' too, by resizing it and copying the whole right surface, which keeps the two arrays
            ' the same length.
            If DesignSections(nSectionCur).UseRightWall AndAlso MyW.X <> DesignSections(nSectionCur).MyWall(1).X Then
                ' Assigns whole point elements from the center right surface, so StagesR's left
                ' surface matches it in both length and values after the insert.
                ReDim Preserve DesignSections(nSectionCur).StagesR(LST_ST.SelectedIndex).SurfaceL(nDim + 1)
                For i = 0 To nDim + 1
                    DesignSections(nSectionCur).StagesR(LST_ST.SelectedIndex).SurfaceL(i) = ST.SurfaceR(i)
                Next
            End If
        End If

    End Sub

    ''' <summary>
    ''' Appends a stage at the index after the current upper bound, then re-reads the upper bound to
    ''' label and select the new entry. Selecting it fires the list handler, which loads the new
    ''' stage into the grids.
    ''' </summary>
    Private Sub BTN_AddStage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_AddStage.Click
        Dim sText As String
        Try

            nStages = DesignSections(nSectionCur).Stages.GetUpperBound(0)

            AddStage(DesignSections(nSectionCur).Stages, nStages + 1, DesignSections(nSectionCur))
            nStages = DesignSections(nSectionCur).Stages.GetUpperBound(0)

            sText = "Stage " & nStages
            LST_ST.Items.Add(sText)


            LST_ST.SelectedIndex = nStages
        Catch ex As Exception
            MsgBox(ex.ToString, , "DEEP: Error")
        End Try

    End Sub

    ''' <summary>
    ''' Deleting needs at least two stages in the list. Only a Yes answer deletes. After deletion,
    ''' IsCalculated is cleared, Nstages is set to the new upper bound and the list is rebuilt. The
    ''' selection becomes the smaller of i and the new upper bound: deleting stage 2 of 3 selects
    ''' stage 1.
    ''' </summary>
    Private Sub BTN_DeleteStage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_DeleteStage.Click
        Dim i As Integer
        Dim nAns As Integer
        Dim msg As String
        Beep()
        i = LST_ST.SelectedIndex
        Dim nST As Integer
        nST = LST_ST.Items.Count - 1
        Try
            If nST >= 1 Then
                msg = "WARNING: THIS ACTION WILL DELETE THE CURRENT STAGE." & vbCrLf
                msg = msg & "Do you want to delete the current stage " & i & " ?"
                nAns = MsgBox(msg, vbYesNoCancel, "DEEP WARNING: STAGE TO DELETE")


                If nAns = vbYes Then
                    IsCalculated = False
                    DeleteStage(DesignSections(nSectionCur).Stages, i, DesignSections(nSectionCur))
                    DesignSections(nSectionCur).Nstages = DesignSections(nSectionCur).Stages.GetUpperBound(0)
                    LST_ST.Items.Clear()
                    UpdateStageList(Math.Min(i, DesignSections(nSectionCur).Stages.GetUpperBound(0)))
                End If
            Else
                msg = msg & "Can not delete stage " & i
                nAns = MsgBox(msg, vbYesNoCancel, "DEEP WARNING: CANNOT DELETE")
            End If

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Inserts a stage at the selected index, then rebuilds the list and selects the same index
    ''' again. Any exception is ignored.
    ''' </summary>
    Private Sub BTN_InsertStage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_InsertStage.Click
        Dim i As Integer
        i = LST_ST.SelectedIndex
        Try
            InsertStage(DesignSections(nSectionCur).Stages, i, DesignSections(nSectionCur))
            LST_ST.Items.Clear()
            UpdateStageList(i)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Delegates to the localization module for this form. Both constructors call it right after
    ''' InitializeComponent, once the controls exist.
    ''' </summary>
    Private Sub InitFormLocale()

        MOD_Localization.InitFormLocale(Me)

    End Sub
End Class
