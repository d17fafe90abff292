''' <summary>
''' Edits the project's uniform area surcharges (MOD_Surcharges.UniformAreaSurcharges): the list on
''' the left picks one; its name, permanence, plan outline and, per stage, activation, elevation and
''' pressure are shown on the right. Switching to another surcharge stores the one shown. The dialog
''' runs inside the constructor; GetVals is True after OK.
''' </summary>
Public Class FRM_AreaSurcharge
    ''' <summary>
    ''' Set True only by OK, after the surcharge shown was stored.
    ''' </summary>
    Public GetVals As Boolean = False
    ''' <summary>
    ''' Last stage index the stage grid shows at least.
    ''' </summary>
    Dim nSTmax As Integer
    ''' <summary>
    ''' Surcharge shown in the boxes, -1 for none.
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
    ''' n is the surcharge to show (-1 opens on the first one), nST the last stage index of the
    ''' design section.
    ''' </summary>
    Public Sub New(ByRef n As Integer, ByRef nST As Integer)
        Dim i As Integer
        InitializeComponent()
        InitFormLocale()
        nSTmax = nST
        COL_X.HeaderText = COL_X.HeaderText & " (" & GeneralInfo.UnitL & ")"
        COL_Y.HeaderText = COL_Y.HeaderText & " (" & GeneralInfo.UnitL & ")"
        COL_Z.HeaderText = COL_Z.HeaderText & " (" & GeneralInfo.UnitL & ")"
        COL_qZ.HeaderText = COL_qZ.HeaderText & " (" & GeneralInfo.UnitS & ")"
        Try
            For i = 0 To UniformAreaSurcharges.GetUpperBound(0)
                LST_Items.Items.Add(i & ": " & UniformAreaSurcharges(i).Name)
            Next
        Catch ex As Exception
        End Try
        If LST_Items.Items.Count > 0 Then
            If n >= 0 And n < LST_Items.Items.Count Then LST_Items.SelectedIndex = n Else LST_Items.SelectedIndex = 0
        End If

        ' Blocks until OK or Cancel hides the form.
        Me.ShowDialog()
        If GetVals Then
            ' Area surcharges act on every section.
            Call UpdateBitmapsNow(DesignSections, True, nDesignSection)
            Call ResetALLDesignSections(DesignSections)
        End If
        MyBase.Dispose()
    End Sub

    Private Sub ShowItem(ByVal U As MOD_Surcharges.UniformAreaSurcharge)
        Dim i, nS, nU As Integer
        Loading = True
        TXT_Name.Text = U.Name
        CHK_Perm.Checked = U.IsPerm
        DGR_XY.Rows.Clear()
        For i = 0 To U.X.GetUpperBound(0)
            DGR_XY.Rows.Add(CStr(U.X(i)), CStr(U.Y(i)))
        Next
        DGR_ST.Rows.Clear()
        nU = U.IsActive.GetUpperBound(0)
        nS = Math.Max(nSTmax, nU)
        DGR_ST.Rows.Add(nS + 1)
        For i = 0 To nS
            ' Stages past the stored ones repeat its last stage.
            Dim k As Integer = Math.Min(i, nU)
            DGR_ST.Rows(i).HeaderCell.Value = CStr(i)
            If U.IsActive(k) Then DGR_ST(0, i).Value = "1" Else DGR_ST(0, i).Value = "0"
            DGR_ST(1, i).Value = CStr(U.Z(k))
            DGR_ST(2, i).Value = CStr(U.qZ(k))
        Next
        Loading = False
    End Sub

    ''' <summary>
    ''' Stores the boxes in the surcharge shown. The outline needs at least three points.
    ''' </summary>
    Private Function StoreItem() As Boolean
        Dim i, n, nS As Integer
        If MyIndex < 0 Then Return True
        DGR_XY.EndEdit()
        DGR_ST.EndEdit()
        Dim Xs As New List(Of Double), Ys As New List(Of Double)
        For i = 0 To DGR_XY.Rows.Count - 1
            If DGR_XY.Rows(i).IsNewRow Then Continue For
            Xs.Add(CDbl(DGR_XY(0, i).Value))
            Ys.Add(CDbl(DGR_XY(1, i).Value))
        Next
        If Xs.Count < 3 Then
            ErrorProvider1.SetError(DGR_XY, "The outline needs at least three points")
            Return False
        End If
        ErrorProvider1.SetError(DGR_XY, "")
        Dim U As MOD_Surcharges.UniformAreaSurcharge = UniformAreaSurcharges(MyIndex)
        U.Name = TXT_Name.Text
        U.IsPerm = CHK_Perm.Checked
        U.X = Xs.ToArray
        U.Y = Ys.ToArray
        nS = DGR_ST.Rows.Count - 1
        ReDim Preserve U.IsActive(nS)
        ReDim Preserve U.Z(nS)
        ReDim Preserve U.qZ(nS)
        For i = 0 To nS
            U.IsActive(i) = (CInt(DGR_ST(0, i).Value) = 1)
            U.Z(i) = CDbl(DGR_ST(1, i).Value)
            U.qZ(i) = CDbl(DGR_ST(2, i).Value)
        Next
        n = MyIndex
        LST_Items.Items(n) = n & ": " & U.Name
        Return True
    End Function

    Private Sub LST_Items_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LST_Items.SelectedIndexChanged
        If Loading Then Exit Sub
        If LST_Items.SelectedIndex = MyIndex Then Exit Sub
        If Not StoreItem() Then
            ' The shown surcharge stays selected until its outline is complete.
            Loading = True
            LST_Items.SelectedIndex = MyIndex
            Loading = False
            Exit Sub
        End If
        MyIndex = LST_Items.SelectedIndex
        If MyIndex >= 0 Then ShowItem(UniformAreaSurcharges(MyIndex))
    End Sub

    ''' <summary>
    ''' Every cell but the activation holds a number.
    ''' </summary>
    Private Sub DGR_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles DGR_XY.CellValidating, DGR_ST.CellValidating
        Dim G As DataGridView = sender
        If Loading Then Exit Sub
        If G Is DGR_ST And e.ColumnIndex = 0 Then Exit Sub
        If G.Rows(e.RowIndex).IsNewRow And CStr(e.FormattedValue) = "" Then Exit Sub
        If Not IsNumeric(e.FormattedValue) Then
            e.Cancel = True
            G.Rows(e.RowIndex).ErrorText = "Enter a numeric value"
        Else
            G.Rows(e.RowIndex).ErrorText = ""
        End If
    End Sub

    ''' <summary>
    ''' Handling DataError, even with an empty body, suppresses the grid's default error dialog.
    ''' </summary>
    Private Sub DGR_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DGR_XY.DataError, DGR_ST.DataError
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
