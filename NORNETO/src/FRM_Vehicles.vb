''' <summary>
''' Edits the project's vehicles (MOD_Surcharges.Vehicles): the list on the left picks one; its name,
''' body and wheel dimensions, axles (offset from the previous axle, width, load, tandem) and, per
''' stage, activation, plan position, elevation and rotation are shown on the right. Switching to
''' another vehicle stores the one shown and places its wheels again. The dialog runs inside the
''' constructor; GetVals is True after OK.
''' </summary>
Public Class FRM_Vehicles
    ''' <summary>
    ''' Set True only by OK, after the vehicle shown was stored.
    ''' </summary>
    Public GetVals As Boolean = False
    ''' <summary>
    ''' Last stage index the stage grid shows at least.
    ''' </summary>
    Dim nSTmax As Integer
    ''' <summary>
    ''' Vehicle shown in the boxes, -1 for none.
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
    ''' n is the vehicle to show (-1 opens on the first one), nST the last stage index of the design
    ''' section.
    ''' </summary>
    Public Sub New(ByRef n As Integer, ByRef nST As Integer)
        Dim i As Integer
        InitializeComponent()
        InitFormLocale()
        nSTmax = nST
        For Each L As System.Windows.Forms.Label In New System.Windows.Forms.Label() {LAB_UL1, LAB_UL2, LAB_UL3, LAB_UL4, LAB_UL5, LAB_UL6, LAB_UL7, LAB_UL8}
            L.Text = GeneralInfo.UnitL
        Next
        COL_Offset.HeaderText = COL_Offset.HeaderText & " (" & GeneralInfo.UnitL & ")"
        COL_AWidth.HeaderText = COL_AWidth.HeaderText & " (" & GeneralInfo.UnitL & ")"
        COL_Load.HeaderText = COL_Load.HeaderText & " (" & GeneralInfo.UnitF & ")"
        COL_X.HeaderText = COL_X.HeaderText & " (" & GeneralInfo.UnitL & ")"
        COL_Y.HeaderText = COL_Y.HeaderText & " (" & GeneralInfo.UnitL & ")"
        COL_Z.HeaderText = COL_Z.HeaderText & " (" & GeneralInfo.UnitL & ")"
        Try
            For i = 0 To Vehicles.GetUpperBound(0)
                LST_Items.Items.Add(i & ": " & Vehicles(i).name)
            Next
        Catch ex As Exception
        End Try
        If LST_Items.Items.Count > 0 Then
            If n >= 0 And n < LST_Items.Items.Count Then LST_Items.SelectedIndex = n Else LST_Items.SelectedIndex = 0
        End If

        ' Blocks until OK or Cancel hides the form.
        Me.ShowDialog()
        If GetVals Then
            ' Vehicles act on every section.
            Call UpdateBitmapsNow(DesignSections, True, nDesignSection)
            Call ResetALLDesignSections(DesignSections)
        End If
        MyBase.Dispose()
    End Sub

    Private Function DimensionBoxes() As Object()
        Return New Object() {TXT_Width, TXT_Height, TXT_Lstart, TXT_Lend, TXT_Lfront, TXT_Ltract, TXT_WheelD, TXT_WheelT}
    End Function

    Private Sub ShowItem(ByVal V As MOD_Surcharges.Vehicle)
        Dim i, k, nS, nV As Integer
        Loading = True
        TXT_Name.Text = V.name
        TXT_Width.Text = CStr(V.Width)
        TXT_Height.Text = CStr(V.Height)
        TXT_Lstart.Text = CStr(V.Lstart)
        TXT_Lend.Text = CStr(V.Lend)
        TXT_Lfront.Text = CStr(V.Lfront)
        TXT_Ltract.Text = CStr(V.Ltract)
        TXT_WheelD.Text = CStr(V.WheelDiameter)
        TXT_WheelT.Text = CStr(V.WheelThick)
        DGR_AX.Rows.Clear()
        For i = 0 To V.AxleOffset.GetUpperBound(0)
            DGR_AX.Rows.Add(CStr(V.AxleOffset(i)), CStr(V.AxleWidth(i)), CStr(V.AxleLoad(i)), If(V.IsTandem(i), "1", "0"))
        Next
        DGR_ST.Rows.Clear()
        nV = V.IsActive.GetUpperBound(0)
        nS = Math.Max(nSTmax, nV)
        DGR_ST.Rows.Add(nS + 1)
        For i = 0 To nS
            ' Stages past the stored ones repeat its last stage.
            k = Math.Min(i, nV)
            DGR_ST.Rows(i).HeaderCell.Value = CStr(i)
            If V.IsActive(k) Then DGR_ST(0, i).Value = "1" Else DGR_ST(0, i).Value = "0"
            DGR_ST(1, i).Value = CStr(V.X(k))
            DGR_ST(2, i).Value = CStr(V.Y(k))
            DGR_ST(3, i).Value = CStr(V.Z(k))
            DGR_ST(4, i).Value = CStr(V.THETA(k))
        Next
        Loading = False
    End Sub

    ''' <summary>
    ''' Stores the boxes in the vehicle shown. Dimensions must be positive and there must be at
    ''' least one axle.
    ''' </summary>
    Private Function StoreItem() As Boolean
        Dim i, j, nS As Integer
        If MyIndex < 0 Then Return True
        For Each B As Object In DimensionBoxes()
            If Not IsNumeric(B.Text) OrElse CDbl(B.Text) <= 0 Then
                ErrorProvider1.SetError(B, "Enter a positive value")
                Return False
            End If
        Next
        DGR_AX.EndEdit()
        DGR_ST.EndEdit()
        Dim Ax As New List(Of Integer)
        For i = 0 To DGR_AX.Rows.Count - 1
            If Not DGR_AX.Rows(i).IsNewRow Then Ax.Add(i)
        Next
        If Ax.Count = 0 Then
            ErrorProvider1.SetError(DGR_AX, "The vehicle needs at least one axle")
            Return False
        End If
        ErrorProvider1.SetError(DGR_AX, "")
        Dim V As MOD_Surcharges.Vehicle = Vehicles(MyIndex)
        V.name = TXT_Name.Text
        V.Width = CDbl(TXT_Width.Text)
        V.Height = CDbl(TXT_Height.Text)
        V.Lstart = CDbl(TXT_Lstart.Text)
        V.Lend = CDbl(TXT_Lend.Text)
        V.Lfront = CDbl(TXT_Lfront.Text)
        V.Ltract = CDbl(TXT_Ltract.Text)
        V.WheelDiameter = CDbl(TXT_WheelD.Text)
        V.WheelThick = CDbl(TXT_WheelT.Text)
        ReDim V.AxleOffset(Ax.Count - 1)
        ReDim V.AxleWidth(Ax.Count - 1)
        ReDim V.AxleLoad(Ax.Count - 1)
        ReDim V.IsTandem(Ax.Count - 1)
        For j = 0 To Ax.Count - 1
            i = Ax(j)
            V.AxleOffset(j) = CDbl(DGR_AX(0, i).Value)
            V.AxleWidth(j) = CDbl(DGR_AX(1, i).Value)
            V.AxleLoad(j) = CDbl(DGR_AX(2, i).Value)
            V.IsTandem(j) = (CStr(DGR_AX(3, i).Value) = "1")
        Next
        nS = DGR_ST.Rows.Count - 1
        ReDim Preserve V.IsActive(nS)
        ReDim Preserve V.X(nS)
        ReDim Preserve V.Y(nS)
        ReDim Preserve V.Z(nS)
        ReDim Preserve V.THETA(nS)
        For i = 0 To nS
            V.IsActive(i) = (CInt(DGR_ST(0, i).Value) = 1)
            V.X(i) = CDbl(DGR_ST(1, i).Value)
            V.Y(i) = CDbl(DGR_ST(2, i).Value)
            V.Z(i) = CDbl(DGR_ST(3, i).Value)
            V.THETA(i) = CDbl(DGR_ST(4, i).Value)
        Next
        ' The wheels follow the new axles and positions.
        V.SetWheelCoordinates()
        LST_Items.Items(MyIndex) = MyIndex & ": " & V.name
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
        If MyIndex >= 0 Then ShowItem(Vehicles(MyIndex))
    End Sub

    Private Sub TXT_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Width.Validated, TXT_Height.Validated, TXT_Lstart.Validated, TXT_Lend.Validated, TXT_Lfront.Validated, TXT_Ltract.Validated, TXT_WheelD.Validated, TXT_WheelT.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub

    Private Sub TXT_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Width.Validating, TXT_Height.Validating, TXT_Lstart.Validating, TXT_Lend.Validating, TXT_Lfront.Validating, TXT_Ltract.Validating, TXT_WheelD.Validating, TXT_WheelT.Validating
        If sender.Text.Length = 0 Then
            e.Cancel = True
            ErrorProvider1.SetError(sender, "This is a required field")
        ElseIf Not IsNumeric(sender.Text) Then
            e.Cancel = True
            ErrorProvider1.SetError(sender, "Enter a numeric value")
        ElseIf CDbl(sender.Text) <= 0 Then
            e.Cancel = True
            ErrorProvider1.SetError(sender, "Enter a positive value")
        End If
    End Sub

    ''' <summary>
    ''' Every cell but the check columns holds a number.
    ''' </summary>
    Private Sub DGR_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles DGR_AX.CellValidating, DGR_ST.CellValidating
        Dim G As DataGridView = sender
        If Loading Then Exit Sub
        If TypeOf G.Columns(e.ColumnIndex) Is DataGridViewCheckBoxColumn Then Exit Sub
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
    Private Sub DGR_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DGR_AX.DataError, DGR_ST.DataError
    End Sub

    Private Sub BTNOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        If Not StoreItem() Then Exit Sub
        GetVals = True
        ' DialogResult ends ShowDialog and enables the owner again; control returns to the constructor.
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
