''' <summary>
''' Edits the project's 3-D point loads (MOD_Surcharges.PointLoads): the list on the left picks one;
''' its name, plan position, permanence and, per stage, activation, elevation and vertical load are
''' shown on the right. Switching to another load stores the one shown. The dialog runs inside the
''' constructor; GetVals is True after OK.
''' </summary>
Public Class FRM_3DPointLoads
    ''' <summary>
    ''' Set True only by OK, after the load shown was stored.
    ''' </summary>
    Public GetVals As Boolean = False
    ''' <summary>
    ''' Last stage index the stage grid shows at least.
    ''' </summary>
    Dim nSTmax As Integer
    ''' <summary>
    ''' Load shown in the boxes, -1 for none.
    ''' </summary>
    Dim MyIndex As Integer = -1
    Dim Loading As Boolean

    ''' <summary>
    ''' Builds the controls and adds them to the localization XML without showing the dialog.
    ''' </summary>
    Public Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)
        InitializeComponent()
        InitFormLocale()
        MOD_Localization.AddControlFormToXml(Me, xDoc, node)
    End Sub

    ''' <summary>
    ''' n is the load to show (-1 opens on the first one), nST the last stage index of the design
    ''' section.
    ''' </summary>
    Public Sub New(ByRef n As Integer, ByRef nST As Integer)
        Dim i As Integer
        InitializeComponent()
        InitFormLocale()
        nSTmax = nST
        LAB_UL1.Text = GeneralInfo.UnitL
        LAB_UL2.Text = GeneralInfo.UnitL
        COL_Z.HeaderText = COL_Z.HeaderText & " (" & GeneralInfo.UnitL & ")"
        COL_Pz.HeaderText = COL_Pz.HeaderText & " (" & GeneralInfo.UnitF & ")"
        Try
            For i = 0 To PointLoads.GetUpperBound(0)
                LST_Items.Items.Add(i & ": " & PointLoads(i).Name)
            Next
        Catch ex As Exception
        End Try
        If LST_Items.Items.Count > 0 Then
            If n >= 0 And n < LST_Items.Items.Count Then LST_Items.SelectedIndex = n Else LST_Items.SelectedIndex = 0
        End If

        ' Blocks until OK or Cancel hides the form.
        Me.ShowDialog()
        If GetVals Then
            ' Point loads act on every section.
            Call UpdateBitmapsNow(DesignSections, True, nDesignSection)
            Call ResetALLDesignSections(DesignSections)
        End If
        MyBase.Dispose()
    End Sub

    Private Sub ShowItem(ByVal P As MOD_Surcharges.PointLoad)
        Dim i, k, nS, nP As Integer
        Loading = True
        TXT_Name.Text = P.Name
        TXT_X.Text = CStr(P.X)
        TXT_Y.Text = CStr(P.Y)
        CHK_Perm.Checked = P.IsPerm
        DGR_ST.Rows.Clear()
        nP = P.IsActive.GetUpperBound(0)
        nS = Math.Max(nSTmax, nP)
        DGR_ST.Rows.Add(nS + 1)
        For i = 0 To nS
            ' Stages past the stored ones repeat its last stage.
            k = Math.Min(i, nP)
            DGR_ST.Rows(i).HeaderCell.Value = CStr(i)
            If P.IsActive(k) Then DGR_ST(0, i).Value = "1" Else DGR_ST(0, i).Value = "0"
            DGR_ST(1, i).Value = CStr(P.Z(k))
            DGR_ST(2, i).Value = CStr(P.Pz(k))
        Next
        Loading = False
    End Sub

    Private Function StoreItem() As Boolean
        Dim i, nS As Integer
        If MyIndex < 0 Then Return True
        For Each B As Object In New Object() {TXT_X, TXT_Y}
            If Not IsNumeric(B.Text) Then
                ErrorProvider1.SetError(B, "Enter a numeric value")
                Return False
            End If
        Next
        DGR_ST.EndEdit()
        Dim P As MOD_Surcharges.PointLoad = PointLoads(MyIndex)
        P.Name = TXT_Name.Text
        P.X = CDbl(TXT_X.Text)
        P.Y = CDbl(TXT_Y.Text)
        P.IsPerm = CHK_Perm.Checked
        nS = DGR_ST.Rows.Count - 1
        ReDim Preserve P.IsActive(nS)
        ReDim Preserve P.Z(nS)
        ReDim Preserve P.Pz(nS)
        For i = 0 To nS
            P.IsActive(i) = (CInt(DGR_ST(0, i).Value) = 1)
            P.Z(i) = CDbl(DGR_ST(1, i).Value)
            P.Pz(i) = CDbl(DGR_ST(2, i).Value)
        Next
        LST_Items.Items(MyIndex) = MyIndex & ": " & P.Name
        Return True
    End Function

    Private Sub LST_Items_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LST_Items.SelectedIndexChanged
        If Loading Then Exit Sub
        If LST_Items.SelectedIndex = MyIndex Then Exit Sub
        If Not StoreItem() Then
            Loading = True
            LST_Items.SelectedIndex = MyIndex
            Loading = False
            Exit Sub
        End If
        MyIndex = LST_Items.SelectedIndex
        If MyIndex >= 0 Then ShowItem(PointLoads(MyIndex))
    End Sub

    Private Sub TXT_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_X.Validated, TXT_Y.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub

    Private Sub TXT_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_X.Validating, TXT_Y.Validating
        If sender.Text.Length = 0 Then
            e.Cancel = True
            ErrorProvider1.SetError(sender, "This is a required field")
        ElseIf Not IsNumeric(sender.Text) Then
            e.Cancel = True
            ErrorProvider1.SetError(sender, "Enter a numeric value")
        End If
    End Sub

    ''' <summary>
    ''' Every cell but the activation holds a number.
    ''' </summary>
    Private Sub DGR_ST_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles DGR_ST.CellValidating
        If Loading Or e.ColumnIndex = 0 Then Exit Sub
        If Not IsNumeric(e.FormattedValue) Then
            e.Cancel = True
            DGR_ST.Rows(e.RowIndex).ErrorText = "Enter a numeric value"
        Else
            DGR_ST.Rows(e.RowIndex).ErrorText = ""
        End If
    End Sub

    ''' <summary>
    ''' Handling DataError, even with an empty body, suppresses the grid's default error dialog.
    ''' </summary>
    Private Sub DGR_ST_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DGR_ST.DataError
    End Sub

    Private Sub BTNOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        If Not StoreItem() Then Exit Sub
        GetVals = True
        ' Setting DialogResult and hiding end ShowDialog, and control returns to the constructor.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub BTNCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub InitFormLocale()
        MOD_Localization.InitFormLocale(Me)
    End Sub
End Class
