''' <summary>
''' Edits the wale segments in a grid. The edits go to a working copy, WLS, and reach
''' MOD_Draw2DPlan.WaleSegments only when OK is pressed. The parameterless constructor fills the
''' lookup columns and the grid, shows the form modally, and disposes it once the dialog closes; the
''' other constructor only builds the controls and registers them for localization. Grid row i
''' mirrors WLS(i), and cells that refer to other items hold "index: name" text, whose leading index
''' is parsed back out. Two floating combo boxes over the segment and support columns, a checkbox
''' and a per-stage activity grid all edit the current row. Index arrays fetched at load are passed
''' back unchanged, together with the rebuilt segments, to Examine3D_Items.
''' </summary>
Public Class FRM_WaleSegments

    ''' <summary>
    ''' Working copy kept index-parallel to the grid rows; it also holds UserActive and the
    ''' per-stage IsActive flags, which have no grid column.
    ''' </summary>
    Private WLS() As MOD_Wales.WaleSegment
    ''' <summary>
    ''' True while the constructor loads, so DGR_RowsADD does nothing until the grid is filled.
    ''' </summary>
    Private initVals As Boolean = True

    ''' <summary>
    ''' Filled by Examine3D_PassOriginalIndexes and handed to Examine3D_Items on OK; of these arrays
    ''' only iWalesOriginal is changed here, to stay parallel to WLS.
    ''' </summary>
    Private iOriginal() As Integer
    Private iOriginalV() As Integer
    Private iPerOriginal() As Integer
    Private iWallPerOriginal() As Integer
    Private iSurOriginal() As Integer
    Private iWalesOriginal() As Integer

    ''' <summary>
    ''' Builds the controls and adds them to xDoc under node; it loads no data and shows no dialog.
    ''' </summary>
    Public Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement)

        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        InitFormLocale()
        MOD_Localization.AddControlFormToXml(Me, xDoc, node)

    End Sub

    ''' <summary>
    ''' The item lists of the combo columns are filled before UpdateWaleSegments writes cell values,
    ''' so those values can match list entries; each step has its own Try, so a failing array, such
    ''' as one that is Nothing, leaves only that part empty.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
        InitFormLocale()
        Dim i, n As Integer
        Try
            UpdateWaleTypes(MOD_Wales.WaleSections)
        Catch ex As Exception
        End Try
        Try
            ' Fills WLS element by element from the global segments through Copy_WaleSegment3D;
            ' the global array is only replaced later, in GetWaleSegs.
            n = MOD_Draw2DPlan.WaleSegments.GetUpperBound(0)
            ReDim WLS(n)
            For i = 0 To n
                MOD_Draw2DPlan.Copy_WaleSegment3D(MOD_Draw2DPlan.WaleSegments(i), WLS(i))
            Next
        Catch ex As Exception
        End Try
        Try
            Update_NodeLists(MOD_Draw2DPlan.NODES)
        Catch ex As Exception
        End Try
        MOD_Draw2DPlan.Examine3D_PassOriginalIndexes(iOriginal, iOriginalV, iPerOriginal, iSurOriginal, iWallPerOriginal, iWalesOriginal)
        Try
            Update_WallPerimeterLists(MOD_Draw2DPlan.WallPerimeters)
        Catch ex As Exception
        End Try
        Try
            UpdateWaleSegments(DGR, WLS)
        Catch ex As Exception
        End Try
        ' Cleared only after the grid has been filled, just before the form is shown.
        initVals = False
        ' ShowDialog blocks until OK or Cancel hides the form; the form is then disposed here.
        ShowDialog()
        MyBase.Dispose()
    End Sub

    ''' <summary>
    ''' Both node columns get the same names in array order; GetWaleSegs maps a name back to the
    ''' first node with that name, so duplicate names resolve to the lowest index.
    ''' </summary>
    Private Sub Update_NodeLists(ByRef NN() As MOD_Draw2DPlan.NODE)
        Try
            Dim i As Integer
            Dim n As Integer = NN.GetUpperBound(0)
            COL_N1.Items.Clear()
            COL_N2.Items.Clear()
            For i = 0 To n
                COL_N1.Items.Add(NN(i).Name)
                COL_N2.Items.Add(NN(i).Name)
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Entries are "i: name", with i the array index; the text before the first colon is how the
    ''' index is recovered from a cell.
    ''' </summary>
    Private Sub Update_WallPerimeterLists(ByRef WP() As MOD_Draw2DPlan.WallPerimeter)
        Try
            Dim i As Integer
            Dim n As Integer = WP.GetUpperBound(0)
            Col_WP.Items.Clear()
            Dim s As String
            For i = 0 To n
                s = CStr(i) & ": " & WP(i).Name
                Col_WP.Items.Add(s)
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Col_Wale is not cleared first, so this relies on being called once per form.
    ''' </summary>
    Private Sub UpdateWaleTypes(ByRef W() As MOD_Wales.WaleSection)
        Try
            Dim i As Integer
            Dim n As Integer = W.GetUpperBound(0)
            Dim s As String
            For i = 0 To n
                s = CStr(i) & ": " & W(i).Name
                Col_Wale.Items.Add(s)
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Sub DGR_CellValidated(ByVal sender As Object, ByVal e As DataGridViewCellEventArgs) Handles DGR.CellValidated
        Dim iCol As Integer
        Dim iRow As Integer = DGR.CurrentCell.RowIndex
        iCol = DGR.CurrentCell.ColumnIndex
        Dim nSup, iPer, iSeg As Integer
        Dim s As String
        Try
            If iCol = 5 Then
                s = CStr(DGR(5, iRow).Value)
                ' The index is the text before the first colon, so "2: East" gives 2; with no
                ' colon IndexOf returns -1, Substring throws, and the Catch ends the step.
                iPer = s.IndexOf(":", 0)
                s = s.Substring(0, iPer)
                iPer = CInt(s)
                Try
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        End Try
        Try
            If iCol = 6 Then
                s = CStr(DGR(5, iRow).Value)
                iPer = s.IndexOf(":", 0)
                s = s.Substring(0, iPer)
                iPer = CInt(s)
                s = CStr(DGR(6, iRow).Value)
                iSeg = s.IndexOf(":", 0)
                s = s.Substring(0, iSeg)
                iSeg = CInt(s)
                Try
                    nSup = ModMain.DesignSections(MOD_Draw2DPlan.WallPerimeters(iPer).DS_Index).Supports.GetUpperBound(0)
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Runs on every change of the current cell and places a combo box over column 6 or 7 of that
    ''' row, filling it with the choices valid for the row's perimeter; it also loads the row's
    ''' activity settings.
    ''' </summary>
    Private Sub DGR_CellMove(ByVal sender As Object, ByVal e As EventArgs) Handles DGR.CurrentCellChanged
        Dim iCol, iRow, iPer, i, n, nStages As Integer
        Dim s As String
        Dim x, y, yMouse As Integer, wSum As Integer = 0
        Try
            x = 509
            y = 58
            iCol = DGR.CurrentCell.ColumnIndex
            iRow = DGR.CurrentCell.RowIndex
            y = y + iRow * 22
            ' Snaps the floating combo to the 22-pixel row pitch at the current row, counted from
            ' the first displayed row. For example, row 5 with row 0 at the top gives y = 58 + 110
            ' = 168.
            yMouse = CInt(58 + (iRow - DGR.FirstDisplayedScrollingRowIndex) * 22)
            ' The computed x starts at the row header width, and the widths of the columns to the
            ' left of the target column are added to it.
            x = DGR.RowHeadersWidth
            y = yMouse
            If iCol = 6 Then
                i = 0
                Do
                    wSum = wSum + DGR.Columns(i).Width
                    i = i + 1
                Loop While i <= 5
                ' Left edge of the combo box over column 6, for example a header of 40 plus six
                ' columns of 80 gives 40 + 480 + 6 = 526.
                x = x + (wSum + 6)
                s = CStr(DGR(5, iRow).Value)
                iPer = s.IndexOf(":", 0)
                s = s.Substring(0, iPer)
                iPer = CInt(s)
                ' The segment choices come from the perimeter named in column 5 of the same row,
                ' so changing the perimeter changes the list.
                n = MOD_Draw2DPlan.WallPerimeters(iPer).SEGS.GetUpperBound(0)
                CBX_Seg.Items.Clear()
                For i = 0 To n
                    s = CStr(i) & ": " & MOD_Draw2DPlan.WallPerimeters(iPer).SEGS(i).Name
                    CBX_Seg.Items.Add(s)
                Next
                CBX_Seg.Left = x
                CBX_Seg.Top = y
                CBX_Seg.Width = Col_WS.Width
                ' Setting SelectedIndex raises SelectedIndexChanged, whose handler hides the combo
                ' box, which is why Visible is set only after this block.
                Try
                    iPer = WLS(iRow).WS_Index
                    CBX_Seg.SelectedIndex = iPer
                Catch ex As Exception
                End Try
                CBX_Seg.Visible = True
            Else
                CBX_Seg.Visible = False
            End If
            If iCol = 7 Then
                i = 0
                Do
                    wSum = wSum + DGR.Columns(i).Width
                    i = i + 1
                Loop While i <= 6
                x = x + (wSum + 6)
                s = CStr(DGR(5, iRow).Value)
                iPer = s.IndexOf(":", 0)
                s = s.Substring(0, iPer)
                iPer = CInt(s)
                Try
                    ' Supports are listed as bare indices 0..n of the design section of the row's
                    ' perimeter; if this lookup fails, the items are cleared and Visible = True is
                    ' skipped.
                    n = ModMain.DesignSections(MOD_Draw2DPlan.WallPerimeters(iPer).DS_Index).Supports.GetUpperBound(0)
                    CBX_SUP.Items.Clear()
                    For i = 0 To n
                        s = CStr(i)
                        CBX_SUP.Items.Add(s)
                    Next
                    CBX_SUP.Left = x
                    CBX_SUP.Top = y
                    CBX_SUP.Width = Col_SUP.Width
                    CBX_SUP.SelectedIndex = WLS(iRow).SP_Index
                    CBX_SUP.Visible = True
                Catch ex As Exception
                    CBX_SUP.Items.Clear()
                End Try
            Else
                CBX_SUP.Visible = False
            End If
            Try
                CHK_userAct.Checked = WLS(iRow).UserActive
                ' A row with no IsActive array throws here; it is then given a single stage set to
                ' False, so the activity grid shows one row.
                nStages = WLS(iRow).IsActive.GetUpperBound(0)
            Catch ex As Exception
                nStages = 0
                ReDim Preserve WLS(iRow).IsActive(nStages)
            End Try
            Try
                ' The activity grid is rebuilt with one row per stage: the header is the stage
                ' number and the cell is 1 or 0.
                DGR_ACT.Rows.Clear()
                For i = 0 To nStages
                    DGR_ACT.Rows.Add()
                    DGR_ACT.Rows(i).HeaderCell.Value = i.ToString()
                    If WLS(iRow).IsActive(i) Then
                        DGR_ACT(0, i).Value = 1
                    Else
                        DGR_ACT(0, i).Value = 0
                    End If
                Next
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Writes the chosen text into column 6 and its index into WS_Index; the SelectedIndex &gt;= 0
    ''' test keeps WS_Index unchanged when no item is selected.
    ''' </summary>
    Private Sub CBX_SEG_Index(ByVal sender As Object, ByVal e As EventArgs) Handles CBX_Seg.SelectedIndexChanged
        Try
            Dim iCol As Integer = DGR.CurrentCell.ColumnIndex
            Dim iRow As Integer = DGR.CurrentCell.RowIndex
            If Not iRow < 0 Then DGR(6, iRow).Value = CBX_Seg.Text
            If Not iRow < 0 And CBX_Seg.SelectedIndex >= 0 Then WLS(iRow).WS_Index = CBX_Seg.SelectedIndex
        Catch ex As Exception
        End Try
        CBX_Seg.Hide()
    End Sub

    ''' <summary>
    ''' Writes only the support text into column 7; SP_Index is stored by CBX_SupValidated, and
    ''' GetWaleSegs reads it back from column 7.
    ''' </summary>
    Private Sub CBX_SUP_Index(ByVal sender As Object, ByVal e As EventArgs) Handles CBX_SUP.SelectedIndexChanged
        Dim iCol, iRow, iPer As Integer
        Try
            iCol = DGR.CurrentCell.ColumnIndex
            iRow = DGR.CurrentCell.RowIndex
            If Not iRow < 0 Then DGR(7, iRow).Value = CBX_SUP.Text
            If Not iRow < 0 Then
                ' With AutoZ set, Z is taken from the chosen support's elevation in the
                ' perimeter's design section. AutoZ and WP_Index are read from WLS after they are
                ' refreshed from the grid.
                SyncRowFromGrid(iRow)
                If WLS(iRow).AutoZ Then
                    iPer = WLS(iRow).WP_Index
                    Dim iDS As Integer = MOD_Draw2DPlan.WallPerimeters(iPer).DS_Index
                    If Not CBX_SUP.SelectedIndex < 0 Then
                        DGR(4, iRow).Value = ModMain.DesignSections(iDS).Supports(CBX_SUP.SelectedIndex).Z
                        WLS(iRow).Z = ModMain.DesignSections(iDS).Supports(CBX_SUP.SelectedIndex).Z
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
        CBX_SUP.Hide()
    End Sub

    ''' <summary>
    ''' Stores SP_Index even when it is -1, then repeats the AutoZ elevation step of CBX_SUP_Index,
    ''' so Z follows the support whether or not the index-change handler ran.
    ''' </summary>
    Private Sub CBX_SupValidated(ByVal sender As Object, ByVal e As EventArgs) Handles CBX_SUP.Validated
        Dim iCol, iRow, iPer As Integer
        Try
            iCol = DGR.CurrentCell.ColumnIndex
            iRow = DGR.CurrentCell.RowIndex
            If Not iRow < 0 Then
                Dim iDS As Integer
                Dim iSel As Integer = CBX_SUP.SelectedIndex
                WLS(iRow).SP_Index = iSel
                SyncRowFromGrid(iRow)
                If WLS(iRow).AutoZ And iSel >= 0 Then
                    iPer = WLS(iRow).WP_Index
                    iDS = MOD_Draw2DPlan.WallPerimeters(iPer).DS_Index
                    If Not CBX_SUP.SelectedIndex < 0 Then
                        DGR(4, iRow).Value = ModMain.DesignSections(iDS).Supports(CBX_SUP.SelectedIndex).Z
                        WLS(iRow).Z = ModMain.DesignSections(iDS).Supports(CBX_SUP.SelectedIndex).Z
                    End If
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' An empty handler stops the grid from showing its default error dialog when a cell value
    ''' fails, for example a combo value that is not in its column's list.
    ''' </summary>
    Private Sub DGR_ERR(ByVal sender As Object, ByVal e As DataGridViewDataErrorEventArgs) Handles DGR.DataError
    End Sub

    ''' <summary>
    ''' The new-row placeholder raises this event, and the row the user is typing in sits just above
    ''' it: with rows 0 to 2 filled, typing in row 3 moves the placeholder to 4, so n = 3.
    ''' </summary>
    Private Sub DGR_RowsADD(ByVal sender As Object, ByVal e As DataGridViewRowEventArgs) Handles DGR.UserAddedRow
        If initVals Then Exit Sub
        Dim iNew As Integer, n As Integer, k As Integer
        Try
            n = e.Row.Index
            n = n - 1
            Dim m As Integer
            If Not initVals Then
                ' -1 marks a segment with no original, keeping iWalesOriginal the same length as
                ' WLS.
                ReDim Preserve iWalesOriginal(n)
                iWalesOriginal(n) = -1
            End If
            ReDim Preserve WLS(n)
            ' A new row takes its wale type, Z, perimeter, segment, support and flags from the row
            ' above, with the name and both nodes reset; the IsActive array above is created if
            ' missing before the copy.
            If n > 0 Then
                k = n - 1
                Try
                    m = WLS(k).IsActive.GetUpperBound(0)
                Catch ex As Exception
                    m = 0
                    ReDim Preserve WLS(k).IsActive(0)
                End Try
                WLS(n) = WLS(k)
                WLS(n).Name = "New wale" & CStr(n)
                WLS(n).N1 = 0
                WLS(n).N2 = 0
            Else
                ' For the first row k still has its default of 0, so this gives the new element
                ' itself a one-stage IsActive.
                ReDim Preserve WLS(k).IsActive(0)
                WLS(n).Name = "New wale" & CStr(n)
                WLS(n).N1 = 0
                WLS(n).N2 = 0
            End If
            iNew = n
            ' The cells are written in the same text formats as UpdateWaleSegments uses, so
            ' GetWaleSegs can parse them back.
            DGR(0, iNew).Value = WLS(iNew).Name
            Try
                DGR(1, iNew).Value = CStr(WLS(iNew).WL_Index) & ": " & MOD_Wales.WaleSections(WLS(iNew).WL_Index).Name
            Catch ex As Exception
                DGR(1, iNew).Value = WLS(iNew).WL_Index
            End Try
            DGR(2, iNew).Value = MOD_Draw2DPlan.NODES(WLS(iNew).N1).Name
            DGR(3, iNew).Value = MOD_Draw2DPlan.NODES(WLS(iNew).N2).Name
            DGR(4, iNew).Value = WLS(iNew).Z
            n = WLS(iNew).WP_Index
            DGR(5, iNew).Value = CStr(n) & ": " & MOD_Draw2DPlan.WallPerimeters(n).Name
            k = WLS(iNew).WS_Index
            Try
                DGR(6, iNew).Value = CStr(k) & ": " & MOD_Draw2DPlan.WallPerimeters(n).SEGS(k).Name
            Catch ex As Exception
            End Try
            m = WLS(iNew).SP_Index
            Try
                If Not m < 0 Then
                    DGR(7, iNew).Value = m
                Else
                    DGR(7, iNew).Value = -1
                End If
            Catch ex As Exception
            End Try
            If WLS(iNew).AutoZ Then
                DGR(8, iNew).Value = 1
            Else
                DGR(8, iNew).Value = 0
            End If
            If WLS(iNew).UseWallSegment Then
                DGR(9, iNew).Value = 1
            Else
                DGR(9, iNew).Value = 0
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Works from the current row index after the grid has removed its row; for example, with n = 4
    ''' and iRow = 1, elements 2 to 4 move down to 1 to 3 and WLS shrinks to 0..3.
    ''' </summary>
    Private Sub DGR_RowsDEL(ByVal sender As Object, ByVal e As DataGridViewRowEventArgs) Handles DGR.UserDeletedRow
        Dim i, iRow, n As Integer
        Try
            iRow = e.Row.Index
            iRow = DGR.CurrentRow.Index
            If Not iRow < 0 Then
                n = WLS.GetUpperBound(0)
                If iRow = 0 And n = 0 Then
                    ' When the last segment is deleted both arrays become Nothing; ReDim Preserve
                    ' in DGR_RowsADD can grow them again from Nothing.
                    WLS = Nothing
                    iWalesOriginal = Nothing
                Else
                    Dim nAct, j As Integer
                    If iRow < n Then
                        For i = iRow To n - 1
                            nAct = WLS(i + 1).IsActive.GetUpperBound(0)
                            ReDim Preserve WLS(i).IsActive(nAct)
                            For j = 0 To nAct
                                WLS(i).IsActive(j) = WLS(i + 1).IsActive(j)
                            Next
                            WLS(i) = WLS(i + 1)
                        Next
                    End If
                    ReDim Preserve WLS(n - 1)
                    Mod_Math.Array_RemoveItem(iWalesOriginal, iRow)
                    ' The grid is rebuilt so each row again shows the element at its new index.
                    UpdateWaleSegments(DGR, WLS)
                End If
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds every grid row from WP, with row i showing WP(i); if WP is Nothing, the grid is
    ''' cleared, GetUpperBound throws, and the grid stays empty.
    ''' </summary>
    Private Sub UpdateWaleSegments(ByRef DG As DataGridView, ByRef WP() As MOD_Wales.WaleSegment)
        Dim i, iPer, iSeg, iSup As Integer
        Dim dr As DataRow = Nothing
        Try
            DG.Rows.Clear()
            For i = 0 To WP.GetUpperBound(0)
                DG.Rows.Add(dr)
                DG(0, i).Value = WP(i).Name
                Try
                    DG(1, i).Value = CStr(WP(i).WL_Index) & ": " & MOD_Wales.WaleSections(WP(i).WL_Index).Name
                Catch ex As Exception
                    ' If the wale section cannot be looked up, the bare index is written; it has
                    ' no colon, so GetWaleSegs leaves WL_Index at 0 for this row.
                    DG(1, i).Value = WP(i).WL_Index
                End Try
                DG(2, i).Value = MOD_Draw2DPlan.NODES(WP(i).N1).Name
                DG(3, i).Value = MOD_Draw2DPlan.NODES(WP(i).N2).Name
                DG(4, i).Value = WP(i).Z
                iPer = WP(i).WP_Index
                DG(5, i).Value = CStr(iPer) & ": " & MOD_Draw2DPlan.WallPerimeters(iPer).Name
                iSeg = WP(i).WS_Index
                Try
                    DG(6, i).Value = CStr(iSeg) & ": " & MOD_Draw2DPlan.WallPerimeters(iPer).SEGS(iSeg).Name
                Catch ex As Exception
                End Try
                iSup = WP(i).SP_Index
                Try
                    If Not iSup < 0 Then
                        ' Column 7 always shows a bare support index, with -1 for no support,
                        ' which GetWaleSegs reads with CInt.
                        DG(7, i).Value = iSup
                    Else
                        DG(7, i).Value = -1
                    End If
                Catch ex As Exception
                End Try
                If WP(i).AutoZ Then
                    DG(8, i).Value = 1
                Else
                    DG(8, i).Value = 0
                End If
                If WP(i).UseWallSegment Then
                    DG(9, i).Value = 1
                Else
                    DG(9, i).Value = 0
                End If
            Next
        Catch ex As Exception
        End Try
    End Sub

    Private Sub BTNOk_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BTNOk.Click
        ' The segments are rebuilt first, so Examine3D_Items gets the edited array together with
        ' the index arrays read at load.
        GetWaleSegs(MOD_Draw2DPlan.WaleSegments)
        Try
            MOD_Draw2DPlan.Examine3D_Items(MOD_Draw2DPlan.NODES, MOD_Draw2DPlan.NODES_VAR, iOriginal, iOriginalV, iPerOriginal, iWallPerOriginal, iSurOriginal, iWalesOriginal, MOD_Draw2DPlan.Perimeters3D, MOD_Draw2DPlan.Surfaces3D, MOD_Draw2DPlan.Struts3D, MOD_Draw2DPlan.WallPerimeters, MOD_Draw2DPlan.WaleSegments)
        Catch ex As Exception
        End Try
        ' DialogResult ends ShowDialog and returns control to the constructor, which disposes the form.
        ' Cancel writes nothing back.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Replaces W with a new array built only from the grid text, plus the UserActive and IsActive
    ''' values taken from WLS by row index.
    ''' </summary>
    Private Sub GetWaleSegs(ByRef W() As MOD_Wales.WaleSegment)
        Dim i As Integer
        ' Rows.Count includes the new-row placeholder, so 4 data rows give Count 5 and n = 3; an
        ' empty grid gives n = -1 and an empty array.
        Dim n As Integer = DGR.Rows.Count - 2
        Try
            ReDim W(n)
            Dim k, j, nAct, iNode As Integer
            Dim s As String
            ' Because ReDim W(n) has no Preserve, any field whose cell fails to parse keeps its
            ' set default: Name " ", WL_Index, WP_Index, WS_Index and Z 0, SP_Index -1, AutoZ
            ' True, UseWallSegment False.
            For i = 0 To n
                Try
                    W(i).Name = CStr(DGR(0, i).Value)
                Catch ex As Exception
                    W(i).Name = " "
                End Try
                Try
                    s = CStr(DGR(1, i).Value)
                    k = s.IndexOf(":", 0)
                    s = s.Substring(0, k)
                    W(i).WL_Index = CInt(s)
                Catch ex As Exception
                End Try
                iNode = 0
                s = CStr(DGR(2, i).Value)
                ' The node is found by matching names; with no match, N1 keeps its default of 0.
                For j = 0 To MOD_Draw2DPlan.NODES.GetUpperBound(0)
                    If s = MOD_Draw2DPlan.NODES(j).Name Then
                        iNode = j
                        W(i).N1 = iNode
                        Exit For
                    End If
                Next
                iNode = 0
                s = CStr(DGR(3, i).Value)
                For j = 0 To MOD_Draw2DPlan.NODES.GetUpperBound(0)
                    If s = MOD_Draw2DPlan.NODES(j).Name Then
                        iNode = j
                        W(i).N2 = iNode
                        Exit For
                    End If
                Next
                Try
                    W(i).Z = CDbl(DGR(4, i).Value)
                Catch ex As Exception
                    W(i).Z = 0
                End Try
                Try
                    s = CStr(DGR(5, i).Value)
                    k = s.IndexOf(":", 0)
                    s = s.Substring(0, k)
                    W(i).WP_Index = CInt(s)
                Catch ex As Exception
                    W(i).WP_Index = 0
                End Try
                Try
                    s = CStr(DGR(6, i).Value)
                    k = s.IndexOf(":", 0)
                    s = s.Substring(0, k)
                    W(i).WS_Index = CInt(s)
                Catch ex As Exception
                    W(i).WS_Index = 0
                End Try
                Try
                    s = CStr(DGR(7, i).Value)
                    W(i).SP_Index = CInt(s)
                Catch ex As Exception
                    W(i).SP_Index = -1
                End Try
                Try
                    s = CStr(DGR(8, i).Value)
                    k = CInt(s)
                    If k = 1 Then
                        W(i).AutoZ = True
                    Else
                        W(i).AutoZ = False
                    End If
                Catch ex As Exception
                    W(i).AutoZ = True
                End Try
                Try
                    s = CStr(DGR(9, i).Value)
                    k = CInt(s)
                    If k = 1 Then
                        W(i).UseWallSegment = True
                    Else
                        W(i).UseWallSegment = False
                    End If
                Catch ex As Exception
                    W(i).UseWallSegment = False
                End Try
                Try
                    ' If WLS has no element at this row or no IsActive array, the Catch leaves the
                    ' activity values at their defaults.
                    W(i).UserActive = WLS(i).UserActive
                    nAct = WLS(i).IsActive.GetUpperBound(0)
                    ReDim Preserve W(i).IsActive(nAct)
                    For j = 0 To nAct
                        W(i).IsActive(j) = WLS(i).IsActive(j)
                    Next
                Catch ex As Exception
                End Try
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' MOD_Draw2DPlan.WaleSegments stays as it was; WLS and all grid edits are dropped when the
    ''' constructor disposes the form.
    ''' </summary>
    Private Sub BTNCancel_Click(ByVal sender As Object, ByVal e As EventArgs) Handles BTNCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub CHK_UserAct_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles CHK_userAct.Validated
        Dim iRow As Integer
        Try
            iRow = DGR.CurrentRow.Index
            ' The checkbox value is stored when the checkbox loses focus after validating, for
            ' whichever row is current then.
            If Not iRow < 0 Then WLS(iRow).UserActive = CHK_userAct.Checked
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Rebuilds the current row's IsActive from the activity grid, one element per row above the
    ''' placeholder; for example, three stage rows give Count 4, n = 2 and IsActive(0..2).
    ''' </summary>
    Private Sub DGR_ACT_Validated(ByVal sender As Object, ByVal e As EventArgs) Handles DGR_ACT.Validated
        If DGR_ACT.Enabled Then
            Try
                Dim i, n As Integer
                Dim iRow As Integer = DGR.CurrentRow.Index
                n = DGR_ACT.Rows.Count - 2
                If Not n < 0 Then
                    ' ReDim without Preserve starts every stage at False, so a cell that is
                    ' neither 0 nor 1 leaves that stage False.
                    ReDim WLS(iRow).IsActive(n)
                    For i = 0 To n
                        ' n is reused for the cell value, but the For bound was evaluated once at
                        ' loop start, so the iteration count does not change.
                        n = CInt(DGR_ACT(0, i).Value)
                        DGR_ACT.Rows(i).HeaderCell.Value = i.ToString()
                        If n = 0 Then
                            WLS(iRow).IsActive(i) = False
                        ElseIf n = 1 Then
                            WLS(iRow).IsActive(i) = True
                        End If
                    Next
                Else
                    ' With no stage rows, the row is left with one stage set to False, which
                    ' matches what DGR_CellMove creates.
                    ReDim WLS(iRow).IsActive(0)
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub InitFormLocale()
        MOD_Localization.InitFormLocale(Me)
    End Sub

    ''' <summary>
    ''' Refreshes WP_Index from the index before the colon in column 5 and AutoZ from the 0/1 in
    ''' column 8 (1 gives True); if column 5 fails to parse, AutoZ is not refreshed either.
    ''' </summary>
    Private Sub SyncRowFromGrid(ByVal iRow As Integer)
        Try
            Dim s As String = CStr(DGR(5, iRow).Value)
            WLS(iRow).WP_Index = CInt(s.Substring(0, s.IndexOf(":", 0)))
            WLS(iRow).AutoZ = CBool(DGR(8, iRow).Value)
        Catch ex As Exception
        End Try
    End Sub

End Class
