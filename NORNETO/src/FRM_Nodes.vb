''' <summary>
''' Table of the 3-D nodes (MOD_Draw2DPlan.NODES): name, coordinates and whether the node lies on
''' the ground surface. The session runs inside the constructor on a copy of the nodes; the copy
''' replaces NODES only after OK. Nodes are not added or removed here, since wale segments, struts
''' and perimeters refer to them by index.
''' </summary>
Public Class FRM_Nodes
    Public GetValues As Boolean = False
    ''' <summary>
    ''' Working copy. NODE is a structure, so the copy is independent of the globals.
    ''' </summary>
    Dim MyNodes() As MOD_Draw2DPlan.NODE

    ''' <summary>
    ''' Builds the controls and adds them to the localization XML without showing the dialog.
    ''' </summary>
    Public Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)
        InitializeComponent()
        InitFormLocale()
        MOD_Localization.AddControlFormToXml(Me, xDoc, node)
    End Sub

    Public Sub New()
        GetValues = False
        InitializeComponent()
        InitFormLocale()
        Col_X.HeaderText = Col_X.HeaderText & " (" & GeneralInfo.UnitL & ")"
        Col_Y.HeaderText = Col_Y.HeaderText & " (" & GeneralInfo.UnitL & ")"
        Col_Z.HeaderText = Col_Z.HeaderText & " (" & GeneralInfo.UnitL & ")"
        Dim i, n As Integer
        Try
            n = NODES.GetUpperBound(0)
        Catch ex As Exception
            n = -1
        End Try
        If n >= 0 Then
            ReDim MyNodes(n)
            For i = 0 To n
                MyNodes(i) = NODES(i)
                DGR_Nodes.Rows.Add(MyNodes(i).Name, MyNodes(i).Index, MyNodes(i).X, MyNodes(i).Y, MyNodes(i).Z, MyNodes(i).IsSurface)
            Next
        End If

        Me.ShowDialog()

        If GetValues And MyNodes IsNot Nothing Then
            n = MyNodes.GetUpperBound(0)
            ReDim NODES(n)
            For i = 0 To n
                NODES(i) = MyNodes(i)
            Next
        End If
        MyBase.Dispose()
    End Sub

    Private Sub DGR_Nodes_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DGR_Nodes.DataError
    End Sub

    ''' <summary>
    ''' Coordinates must be numbers; a rejected cell keeps the focus and shows the message.
    ''' </summary>
    Private Sub DGR_Nodes_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles DGR_Nodes.CellValidating
        If e.ColumnIndex < 2 Or e.ColumnIndex > 4 Then Exit Sub
        Dim s As String = CStr(e.FormattedValue)
        Dim msg As String = ""
        If s.Length = 0 Or Not IsNumeric(s) Then msg = "Enter a numeric value"
        DGR_Nodes.Rows(e.RowIndex).ErrorText = msg
        If msg <> "" Then e.Cancel = True
    End Sub

    ''' <summary>
    ''' Writes an accepted cell into the node of the same row.
    ''' </summary>
    Private Sub DGR_Nodes_CellValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGR_Nodes.CellValidated
        Dim m As Integer = e.RowIndex
        If MyNodes Is Nothing Or m < 0 Or m > MyNodes.GetUpperBound(0) Then Exit Sub
        Try
            Dim v As Object = DGR_Nodes.Item(e.ColumnIndex, m).Value
            Select Case e.ColumnIndex
                Case 0 : MyNodes(m).Name = CStr(v)
                Case 2 : MyNodes(m).X = CDbl(v)
                Case 3 : MyNodes(m).Y = CDbl(v)
                Case 4 : MyNodes(m).Z = CDbl(v)
                Case 5 : MyNodes(m).IsSurface = CBool(v)
            End Select
        Catch ex As Exception
        End Try
    End Sub

    Private Sub BTNOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        ' Commits the cell being edited; a cell that fails validation keeps the dialog open.
        If Not DGR_Nodes.EndEdit() Then Exit Sub
        If DGR_Nodes.CurrentCell IsNot Nothing Then
            DGR_Nodes_CellValidated(DGR_Nodes, New System.Windows.Forms.DataGridViewCellEventArgs(DGR_Nodes.CurrentCell.ColumnIndex, DGR_Nodes.CurrentCell.RowIndex))
        End If
        GetValues = True
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub BTNCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNCancel.Click
        GetValues = False
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub InitFormLocale()
        MOD_Localization.InitFormLocale(Me)
    End Sub
End Class
