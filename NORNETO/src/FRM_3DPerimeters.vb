' Edits a private copy of the global Perimeters3D list in a modal dialog. The constructor that
' takes an index copies each perimeter's name, open flag and per-vertex node index, offset and
' variable flag into P3D, fills the list box and the node dropdown, then shows itself. Selecting a
' list entry fills the grid from P3D, and the Validated handlers for name, grid and checkbox write
' edits back into the selected P3D entry. New and Delete keep P3D, the list box and iPerOriginal
' aligned by position. OK copies P3D back into Perimeters3D and then passes the index arrays to
' Examine3D_Items; Cancel only sets the dialog result and hides.
Imports Elegant.Ui

Public Class FRM_3DPerimeters
    ''' <summary>
    ''' Working copy of the perimeters; entry i matches list box item i and iPerOriginal(i).
    ''' </summary>
    Dim P3D() As Perimeter3D
    ''' <summary>
    ''' Col_N1 index of the first variable node. Fixed nodes fill 0..nOF and the heading sits at
    ''' nOF+1, so with three fixed nodes (nOF = 2) this becomes 4.
    ''' </summary>
    Dim nVstart As Integer

    '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++
    'queste serviranno per preservare gli ID controltrave
    Dim iOriginal() As Integer
    Dim iOriginalV() As Integer

    'stabilisco il legame fra controventi e paratie 
    Dim iPerOriginal() As Integer
    Dim iWallPerOriginal() As Integer

    'stabilisco il legame fra tiranti e paratie
    Dim iSurOriginal() As Integer

    'stabilisco il legame fra puntoni e waleSegments
    Dim iWalesOriginal() As Integer
    '++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++++

    Public Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        InitFormLocale()
        ' Designer overload: registers the form's controls in the XML document and neither loads
        ' data nor shows the dialog.
        AddControlFormToXml(Me, xDoc, node)
    End Sub

    Public Sub New(ByVal nP As Integer)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        InitFormLocale()
        Dim i As Integer, j As Integer, nV As Integer, k As Integer
        Dim nOV As Integer
        ' Add any initialization after the InitializeComponent() call.
        Try
            ' GetUpperBound throws when Perimeters3D is Nothing. A result of -1 means there are no
            ' perimeters, so the list, the group and Delete are disabled below.
            nOV = Perimeters3D.GetUpperBound(0)
        Catch ex As Exception
            nOV = -1
        End Try

        Try
            ' Fills the combo column before any grid row is built, so it already holds the "F: "
            ' and "V: " strings that Update_Pform writes into cells.
            Call Update_NodeLists(NODES, NODES_VAR)
        Catch ex As Exception

        End Try

        ' Fills the six index arrays before any edit. They are kept with the form and handed to
        ' Examine3D_Items on OK.
        Call Examine3D_PassOriginalIndexes(iOriginal, iOriginalV, iPerOriginal, iSurOriginal, iWallPerOriginal, iWalesOriginal)


        '*****************************************
        If nOV < 0 Then
            LST.Enabled = False
            GRB_1.Enabled = False
            BTNdelete.Enabled = False
        Else

            ' Vertex arrays are reallocated per entry rather than assigned, so P3D shares no array
            ' with Perimeters3D until OK copies it back.
            ReDim P3D(nOV)

            For i = 0 To nOV
                P3D(i).Name = Perimeters3D(i).Name
                Try
                    nV = Perimeters3D(i).N1.GetUpperBound(0)
                Catch ex As Exception
                    nV = -1
                End Try

                P3D(i).IsOpen = Perimeters3D(i).IsOpen

                ' A perimeter without vertex arrays keeps Nothing here. Update_Pform then throws
                ' on it and disables the grid.
                If nV >= 0 Then
                    ReDim P3D(i).N1(nV)
                    ReDim P3D(i).OFF(nV)
                    ReDim P3D(i).IsVAR(nV)

                    For j = 0 To nV
                        P3D(i).N1(j) = Perimeters3D(i).N1(j)
                        P3D(i).OFF(j) = Perimeters3D(i).OFF(j)
                        P3D(i).IsVAR(j) = Perimeters3D(i).IsVAR(j)
                    Next j
                End If
            Next i

            LST.Enabled = True
            GRB_1.Enabled = True
            BTNdelete.Enabled = True
        End If
        Try
            Call update_TBlist(P3D)
            ' Setting the selection raises SelectedIndexChanged, which fills the grid. An
            ' out-of-range nP throws and is swallowed, leaving nothing selected.
            LST.SelectedIndex = nP
        Catch ex As Exception

        End Try

        ' Shown modally from inside the constructor, so New returns only after OK or Cancel hides
        ' the form.
        Me.ShowDialog()
    End Sub

    Private Sub Update_Pform(ByRef WP As Perimeter3D)
        With Me
            .TXT_Name.Text = WP.Name
            Try
                Dim i As Integer, j As Integer, nV As Integer, NOM As String
                ' Throws when N1 is Nothing, and the outer Catch disables the grid.
                nV = WP.N1.GetUpperBound(0)
                '+++++++++++++++++++++++++++++++++++++++++++++++++++++++
                'in validated update TB for comboColumn items (by rows)
                '++++++++++++++++++++++++++++++++++++++++++++++++++++++++
                DGR.Rows.Clear()
                .DGR.Enabled = True

                .CHK_IsOpen.Checked = WP.IsOpen

                For j = 0 To nV
                    DGR.Rows.Add()
                    If WP.IsVAR(j) = False Then
                        Try
                            ' A node index outside NODES falls back to showing fixed node 0.
                            .DGR.Item(0, j).Value = "F: " & NODES(WP.N1(j)).Name

                        Catch ex As Exception
                            '*********************************************************
                            .DGR.Item(0, j).Value = "F: " & NODES(0).Name
                        End Try

                    Else

                        Try
                            NOM = NODES_VAR(WP.N1(j)).Name


                            .DGR.Item(0, j).Value = "V: " & NOM
                        Catch ex As Exception

                            ' A missing variable node is shown as fixed node 0. When the grid is
                            ' validated, that text matches NODES(0), so the vertex is stored as
                            ' fixed, not variable.
                            .DGR.Item(0, j).Value = "F: " & NODES(0).Name
                        End Try

                    End If
                    Try

                        .DGR.Item(1, j).Value = WP.OFF(j)

                    Catch ex As Exception

                        ' Missing offsets display as 0.
                        .DGR.Item(1, j).Value = 0

                    End Try

                Next j

            Catch ex As Exception
                .DGR.Enabled = False
            End Try
        End With


    End Sub
    ''' <summary>
    ''' Handling DataError stops the grid from showing its default error dialog, for example when a
    ''' cell value is not among the combo items.
    ''' </summary>
    Private Sub DGR_ERROR(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DGR.DataError
        Try
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Copies P3D into P, which on OK is Perimeters3D itself.
    ''' </summary>
    Private Sub GetMyVALS(ByRef P() As Perimeter3D)
        Dim i As Integer, j As Integer, nT As Integer, nC As Integer
        Try
            nT = P3D.GetUpperBound(0)
        Catch ex As Exception
            nT = -1
        End Try
        Try
            If nT = -1 Then
                ' With no working perimeters the target array becomes Nothing.
                P = Nothing
                Exit Sub
            End If
        Catch ex As Exception
            Exit Sub
        End Try

        ReDim P(nT)

        For i = 0 To nT
            P(i).Name = P3D(i).Name
            P(i).IsOpen = P3D(i).IsOpen
            Try
                ' Vertex arrays are reallocated, so P shares no array with P3D.
                nC = P3D(i).N1.GetUpperBound(0)
                ReDim P(i).N1(nC)
                ReDim P(i).OFF(nC)
                ReDim P(i).IsVAR(nC)
                For j = 0 To nC
                    P(i).N1(j) = P3D(i).N1(j)
                    P(i).OFF(j) = P3D(i).OFF(j)
                    P(i).IsVAR(j) = P3D(i).IsVAR(j)
                Next j
            Catch ex As Exception
                P3D(i).N1 = Nothing
                P3D(i).OFF = Nothing
                P3D(i).IsVAR = Nothing
            End Try

        Next i
    End Sub

    Private Sub Update_NodeLists(ByRef NN() As NODE, ByRef NV() As NODE_VAR)
        Dim i As Integer, nT As Integer, nOF As Integer
        Try
            nT = NN.GetUpperBound(0)
            Col_N1.Items.Clear()
            For i = 0 To nT
                ' Prefixes must match those used by Update_Pform and DGR_Validated, which compare
                ' full strings.
                Col_N1.Items.Add("F: " & NN(i).Name)
            Next i
            nOF = nT
        Catch ex As Exception
            nOF = -1
        End Try
        Try
            nT = NV.GetUpperBound(0)
            ' The heading separates fixed from variable entries. If it is picked in a cell,
            ' DGR_Validated stores variable node 0.
            Col_N1.Items.Add("- Variable Nodes -") 'NO FULL node allowed
            ' Offset of 2 skips the last fixed index and the heading.
            nVstart = nOF + 2
            For i = 0 To nT
                Col_N1.Items.Add("V: " & NV(i).Name)
            Next i

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Appends names without clearing, so it relies on the list box starting empty.
    ''' </summary>
    Private Sub update_TBlist(ByRef S() As Perimeter3D)

        Dim i As Integer, nT As Integer

        Try
            nT = S.GetUpperBound(0)

            For i = 0 To nT
                Me.LST.Items.Add(S(i).Name)
            Next i
            Me.GRB_1.Enabled = True


        Catch ex As Exception
            Me.GRB_1.Enabled = False
        End Try

    End Sub

    Private Sub BTNNew_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTNNew.Click
        Dim n As Integer, nC As Integer
        Try
            ' n is the last list index, and is -1 when the list is empty.
            n = Me.LST.Items.Count() - 1
        Catch ex As Exception

        End Try
        If n < 0 Then n = -1
        ' The new entry's index equals the old count. For example, two entries give "3D-Perimeter
        ' 2".
        n = n + 1
        ReDim Preserve Me.P3D(n)

        Me.P3D(n).Name = "3D-Perimeter " & n

        ' Starts with two vertices, both fixed node 0. Offsets stay 0 as the ReDim default.
        ReDim Me.P3D(n).N1(1)
        ReDim Me.P3D(n).OFF(1)
        ReDim Me.P3D(n).IsVAR(1)
        Me.P3D(n).N1(0) = 0
        Me.P3D(n).N1(1) = 0
        Me.P3D(n).IsVAR(0) = False
        Me.P3D(n).IsVAR(1) = False
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        'salvo/preservo gli id
        '+++++++++++++++++++++++++++++++++++++++++++++++++++++++++
        ReDim Preserve Me.iPerOriginal(n)
        ' -1 marks a perimeter that had no original ID.
        iPerOriginal(n) = -1
        If n >= 0 Then
            LST.Enabled = True
            GRB_1.Enabled = True
            BTNdelete.Enabled = True
        End If

        Try
            Me.LST.Items.Add(Me.P3D(n).Name)
            ' Selecting the new entry fills the grid with its two vertices.
            Me.LST.SelectedIndex = n

        Catch ex As Exception

        End Try
    End Sub

    Private Sub BTNdelete_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTNdelete.Click
        Dim n As Integer, i As Integer, p As Integer

        Try
            n = Me.LST.Items.Count() - 1
        Catch ex As Exception
            n = -1
        End Try
        If n < 0 Then Exit Sub
        p = Me.LST.SelectedIndex
        If p < 0 Then Exit Sub

        ' A single remaining perimeter is refused, so the list never becomes empty by deletion.
        If n = 0 Then

            MsgBox("Project perimeter can not be deleted by user.", vbOKOnly, "DEEP: Message")
            Exit Sub
        ElseIf p = n Then
            Me.LST.Items.RemoveAt(p)
            ' Deleting the last entry needs only truncation of P3D and iPerOriginal.
            ReDim Preserve Me.P3D(n - 1)
            '++++++++++++++++++++++++++++++++
            Array_RemoveItem(iPerOriginal, p)
            Me.LST.SelectedIndex = n - 1
        Else
            ' Each later entry moves one slot down before truncation. For example, with n = 3 and
            ' p = 1, entries 2 and 3 land at 1 and 2 and slot 3 is dropped.
            For i = p To (n - 1)
                Copy_Perimeter3D(Me.P3D(i + 1), Me.P3D(i))
            Next

            ReDim Preserve Me.P3D(n - 1)
            '++++++++++++++++++++++++++++++++
            Array_RemoveItem(iPerOriginal, p)

            Me.LST.Items.RemoveAt(p)
            ' Selection moves to the new last entry and not to the deleted position.
            Me.LST.SelectedIndex = n - 1
            '***********************************************************
        End If

    End Sub

    Private Sub TXT_NameVAL(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TXT_Name.Validated
        ErrorProvider1.SetError(sender, "")
        Try
            Dim N As Integer, NOM As String
            N = LST.SelectedIndex

            ' An empty name is stored as a single space. With no selection, N = -1 throws and the
            ' edit is dropped.
            If Me.TXT_Name.Text <> "" Then
                NOM = TXT_Name.Text
                P3D(N).Name = NOM
            Else
                P3D(N).Name = " "
                '+++++++++++++++++++++++++++++++++++++++++++
            End If
            ' Writes the name back into the list item so the list and P3D stay in step.
            LST.Items(N) = P3D(N).Name
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Rebuilds the selected perimeter's vertex arrays from the grid rows when the grid loses
    ''' validation focus.
    ''' </summary>
    Private Sub DGR_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles DGR.Validated
        Try
            Dim i As Integer, j As Integer, n As Integer, nU As Integer
            Dim m As Integer, txt As String, NVAL As Double
            Dim FND As Boolean
            Dim L As String
            n = LST.SelectedIndex

            nU = DGR.Rows.Count
            ' Count - 2 leaves the grid's final row out, so 4 rows give upper bound 2, that is
            ' three vertices.
            nU = nU - 2
            ' With one row or none, the existing vertices are kept unchanged.
            If nU < 0 Then
                Exit Sub
            Else
                ReDim P3D(n).N1(nU)
                ReDim P3D(n).OFF(nU)
                ReDim P3D(n).IsVAR(nU)
                For i = 0 To nU
                    L = CStr(DGR.Item(0, i).Value)

                    ' Cell text that matches nothing becomes fixed node 0, since IsVAR keeps its
                    ' False default from the ReDim.
                    m = 0

                    ' Fixed nodes are searched first and the first name match wins, so duplicate
                    ' names resolve to the lowest index.
                    For j = 0 To NODES.GetUpperBound(0)
                        If L = "F: " & NODES(j).Name Then
                            m = j
                            P3D(n).IsVAR(i) = False
                            GoTo AB
                        End If
                    Next j

                    For j = 0 To NODES_VAR.GetUpperBound(0)
                        If L = "V: " & NODES_VAR(j).Name Then
                            m = j
                            P3D(n).IsVAR(i) = True
                            GoTo AB
                        End If
                    Next j

                    If L = "- Variable Nodes -" Then
                        m = 0
                        P3D(n).IsVAR(i) = True
                    End If
AB:
                    P3D(n).N1(i) = m

                    L = CStr(DGR.Item(1, i).Value)

                    NVAL = 0.0

                    ' A blank or non-numeric offset becomes 0.
                    Try
                        NVAL = CDbl(L)
                    Catch ex As Exception
                        NVAL = 0.0
                    End Try
                    P3D(n).OFF(i) = NVAL
                Next i

            End If
        Catch ex As Exception
        End Try

    End Sub
    Private Sub CHK_IsOpenValidated(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CHK_IsOpen.Validated
        Try
            Dim n As Integer
            n = LST.SelectedIndex
            ' With no selection, index -1 throws and the change is ignored.
            P3D(n).IsOpen = CHK_IsOpen.Checked
        Catch ex As Exception
        End Try
    End Sub
    Private Sub LST_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles LST.SelectedIndexChanged
        Try
            Dim N As Integer
            N = Me.LST.SelectedIndex
            '++++++++++++++++++++++++++++++++++++++++
            If N >= 0 Then
                ' A negative index, seen while the list is cleared or empty, leaves the form as it
                ' is.
                Call Update_Pform(P3D(N))
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub BTNOk_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        Try
            ' Perimeters3D must be updated before Examine3D_Items reads it.
            Call GetMyVALS(Perimeters3D)
        Catch ex As Exception

        End Try

        '+++++++++++++++++++++++++++++++++++++++++++
        Try
            Call Examine3D_Items( _
                              NODES, NODES_VAR, _
                               iOriginal, iOriginalV, _
                               iPerOriginal, _
                               iWallPerOriginal, _
                               iSurOriginal, _
                               iWalesOriginal, _
                               Perimeters3D, Surfaces3D, Struts3D, WallPerimeters, WaleSegments)

        Catch ex As Exception

        End Try

        ' The result is OK even if the copy or Examine3D_Items failed, since both errors are
        ' swallowed.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Hide()
    End Sub

    Private Sub BTNCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTNCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Reverses the vertex order of the selected perimeter, keeping each node, offset and flag
    ''' together.
    ''' </summary>
    Private Sub BTN_Reverse_Click(sender As Object, e As EventArgs) Handles BTN_Reverse.Click
        Try
            Dim iP As Integer = LST.SelectedIndex
            Dim nodeIdx(-1) As Integer
            Dim IsVAR(-1) As Boolean
            Dim OFF(-1) As Double

            Dim i As Integer
            Dim ub As Integer = P3D(iP).N1.GetUpperBound(0)

            ReDim nodeIdx(ub)
            ReDim IsVAR(ub)
            ReDim OFF(ub)

            ' Snapshot first: mirroring in place would overwrite the entries still to be read.
            For i = 0 To ub
                nodeIdx(i) = P3D(iP).N1(i)
                IsVAR(i) = P3D(iP).IsVAR(i)
                OFF(i) = P3D(iP).OFF(i)
            Next

            ' Element i takes old element ub - i. For example, with ub = 2, old order 0,1,2
            ' becomes 2,1,0.
            For i = 0 To ub
                P3D(iP).N1(i) = nodeIdx(ub - i)
                P3D(iP).IsVAR(i) = IsVAR(ub - i)
                P3D(iP).OFF(i) = OFF(ub - i)
            Next

            LST.SelectedIndex = iP
            ' Reselecting the same index may not raise SelectedIndexChanged, so the grid is
            ' refreshed explicitly.
            Call Update_Pform(P3D(iP))

        Catch ex As Exception

        End Try
    End Sub

    Private Sub InitFormLocale()
        ' Delegates to the localization module to apply the form's localized texts.
        Call MOD_Localization.InitFormLocale(Me)
    End Sub

End Class
