''' <summary>
''' Table of the 3-D variable nodes (MOD_Draw2DPlan.NODES_VAR): name, plan coordinates and the
''' elevation of the node in the stage chosen above the table (Z is stored per stage). The session
''' runs inside the constructor on a copy of the nodes; the copy replaces NODES_VAR only after OK.
''' Nodes are not added or removed here, since other 3-D items refer to them by index.
''' </summary>
Public Class FRM_NodesVAR
    Public GetValues As Boolean = False
    ''' <summary>
    ''' Working copy. The Z arrays are copied too, so Cancel leaves NODES_VAR as it was.
    ''' </summary>
    Dim MyNodes() As MOD_Draw2DPlan.NODE_VAR
    Dim StageCur As Integer = -1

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
        Dim i, n, nSt As Integer
        Try
            n = NODES_VAR.GetUpperBound(0)
        Catch ex As Exception
            n = -1
        End Try
        nSt = -1
        If n >= 0 Then
            ReDim MyNodes(n)
            For i = 0 To n
                MyNodes(i) = NODES_VAR(i)
                If NODES_VAR(i).Z IsNot Nothing Then
                    MyNodes(i).Z = CType(NODES_VAR(i).Z.Clone(), Double())
                    nSt = Math.Max(nSt, NODES_VAR(i).Z.GetUpperBound(0))
                End If
                DGR_Nodes.Rows.Add(MyNodes(i).Name, MyNodes(i).X, MyNodes(i).Y, "")
            Next
        End If
        For i = 0 To nSt
            CBX_Stage.Items.Add("Stage " & i)
        Next
        If nSt >= 0 Then CBX_Stage.SelectedIndex = 0

        Me.ShowDialog()

        If GetValues And MyNodes IsNot Nothing Then
            n = MyNodes.GetUpperBound(0)
            ReDim NODES_VAR(n)
            For i = 0 To n
                NODES_VAR(i) = MyNodes(i)
            Next
        End If
        MyBase.Dispose()
    End Sub

    ''' <summary>
    ''' Shows the elevations of the chosen stage; a node without a value for it shows an empty cell.
    ''' </summary>
    Private Sub CBX_Stage_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBX_Stage.SelectedIndexChanged
        StageCur = CBX_Stage.SelectedIndex
        If StageCur < 0 Or MyNodes Is Nothing Then Exit Sub
        Dim i As Integer
        For i = 0 To MyNodes.GetUpperBound(0)
            If MyNodes(i).Z IsNot Nothing AndAlso StageCur <= MyNodes(i).Z.GetUpperBound(0) Then
                DGR_Nodes.Item(3, i).Value = MyNodes(i).Z(StageCur)
                DGR_Nodes.Item(3, i).ReadOnly = False
            Else
                DGR_Nodes.Item(3, i).Value = ""
                DGR_Nodes.Item(3, i).ReadOnly = True
            End If
        Next
    End Sub

    Private Sub DGR_Nodes_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DGR_Nodes.DataError
    End Sub

    Private Sub DGR_Nodes_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles DGR_Nodes.CellValidating
        If e.ColumnIndex < 1 Then Exit Sub
        If DGR_Nodes.Item(e.ColumnIndex, e.RowIndex).ReadOnly Then Exit Sub
        Dim s As String = CStr(e.FormattedValue)
        Dim msg As String = ""
        If s.Length = 0 Or Not IsNumeric(s) Then msg = "Enter a numeric value"
        DGR_Nodes.Rows(e.RowIndex).ErrorText = msg
        If msg <> "" Then e.Cancel = True
    End Sub

    ''' <summary>
    ''' Writes an accepted cell into the node of the same row; Z goes to the chosen stage.
    ''' </summary>
    Private Sub DGR_Nodes_CellValidated(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles DGR_Nodes.CellValidated
        Dim m As Integer = e.RowIndex
        If MyNodes Is Nothing Or m < 0 Or m > MyNodes.GetUpperBound(0) Then Exit Sub
        Try
            Dim v As Object = DGR_Nodes.Item(e.ColumnIndex, m).Value
            Select Case e.ColumnIndex
                Case 0 : MyNodes(m).Name = CStr(v)
                Case 1 : MyNodes(m).X = CDbl(v)
                Case 2 : MyNodes(m).Y = CDbl(v)
                Case 3
                    If StageCur >= 0 AndAlso MyNodes(m).Z IsNot Nothing AndAlso StageCur <= MyNodes(m).Z.GetUpperBound(0) Then
                        MyNodes(m).Z(StageCur) = CDbl(v)
                    End If
            End Select
        Catch ex As Exception
        End Try
    End Sub

    Private Sub BTNOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNOk.Click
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
