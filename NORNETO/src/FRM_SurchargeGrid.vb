''' <summary>
''' Edits the project's surcharge grids (MOD_Surcharges.SurchargeGrids): the list on the left picks
''' one; its name, origin, elevation, number of points and spacing along X and Y, and the stages in
''' which it is active are shown on the right. Switching to another grid stores the one shown. The
''' dialog runs inside the constructor; GetVals is True after OK.
''' </summary>
Public Class FRM_SurchargeGrid
    ''' <summary>
    ''' Set True only by OK, after the grid shown was stored.
    ''' </summary>
    Public GetVals As Boolean = False
    ''' <summary>
    ''' Grid shown in the boxes, -1 for none.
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
    ''' n is the grid to show (-1 opens on the first one).
    ''' </summary>
    Public Sub New(ByVal n As Integer)
        Dim i As Integer
        InitializeComponent()
        InitFormLocale()
        For Each L As System.Windows.Forms.Label In New System.Windows.Forms.Label() {LAB_UL1, LAB_UL2, LAB_UL3, LAB_UL4, LAB_UL5}
            L.Text = GeneralInfo.UnitL
        Next
        Try
            For i = 0 To SurchargeGrids.GetUpperBound(0)
                LST_Items.Items.Add(i & ": " & SurchargeGrids(i).Name)
            Next
        Catch ex As Exception
        End Try
        If LST_Items.Items.Count > 0 Then
            If n >= 0 And n < LST_Items.Items.Count Then LST_Items.SelectedIndex = n Else LST_Items.SelectedIndex = 0
        End If

        ' Blocks until OK or Cancel hides the form.
        Me.ShowDialog()
        If GetVals Then
            Call UpdateBitmapsNow(DesignSections, True, nDesignSection)
        End If
        MyBase.Dispose()
    End Sub

    Private Function NumberBoxes() As Object()
        Return New Object() {TXT_X, TXT_Y, TXT_Z}
    End Function

    Private Function PositiveBoxes() As Object()
        Return New Object() {TXT_Nx, TXT_Ny, TXT_Dx, TXT_Dy}
    End Function

    Private Sub ShowItem(ByVal G As MOD_Surcharges.SurchargeGrid)
        Dim i, k, nS, nG As Integer
        Loading = True
        TXT_Name.Text = G.Name
        TXT_X.Text = CStr(G.X)
        TXT_Y.Text = CStr(G.Y)
        TXT_Z.Text = CStr(G.Z)
        TXT_Nx.Text = CStr(G.Nx)
        TXT_Ny.Text = CStr(G.Ny)
        TXT_Dx.Text = CStr(G.Dx)
        TXT_Dy.Text = CStr(G.Dy)
        DGR_ACT.Rows.Clear()
        ' One row per stage of the current design section, at least as many as the grid stores.
        nG = G.IsActive.GetUpperBound(0)
        nS = nG
        Try
            nS = Math.Max(nG, DesignSections(nDesignSection).Stages.GetUpperBound(0))
        Catch ex As Exception
        End Try
        DGR_ACT.Rows.Add(nS + 1)
        For i = 0 To nS
            k = Math.Min(i, nG)
            DGR_ACT.Rows(i).HeaderCell.Value = CStr(i)
            If G.IsActive(k) Then DGR_ACT(0, i).Value = "1" Else DGR_ACT(0, i).Value = "0"
        Next
        Loading = False
    End Sub

    ''' <summary>
    ''' Stores the boxes in the grid shown. The numbers of points are whole and positive, the
    ''' spacings positive.
    ''' </summary>
    Private Function StoreItem() As Boolean
        Dim i, nS As Integer
        If MyIndex < 0 Then Return True
        For Each B As Object In NumberBoxes()
            If Not IsNumeric(B.Text) Then
                ErrorProvider1.SetError(B, "Enter a numeric value")
                Return False
            End If
        Next
        For Each B As Object In PositiveBoxes()
            If Not IsNumeric(B.Text) OrElse CDbl(B.Text) <= 0 Then
                ErrorProvider1.SetError(B, "Enter a positive value")
                Return False
            End If
        Next
        DGR_ACT.EndEdit()
        Dim G As MOD_Surcharges.SurchargeGrid = SurchargeGrids(MyIndex)
        G.Name = TXT_Name.Text
        G.X = CDbl(TXT_X.Text)
        G.Y = CDbl(TXT_Y.Text)
        G.Z = CDbl(TXT_Z.Text)
        G.Nx = CInt(TXT_Nx.Text)
        G.Ny = CInt(TXT_Ny.Text)
        G.Dx = CDbl(TXT_Dx.Text)
        G.Dy = CDbl(TXT_Dy.Text)
        nS = DGR_ACT.Rows.Count - 1
        ReDim Preserve G.IsActive(nS)
        For i = 0 To nS
            G.IsActive(i) = (CInt(DGR_ACT(0, i).Value) = 1)
        Next
        LST_Items.Items(MyIndex) = MyIndex & ": " & G.Name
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
        If MyIndex >= 0 Then ShowItem(SurchargeGrids(MyIndex))
    End Sub

    Private Sub TXT_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_X.Validated, TXT_Y.Validated, TXT_Z.Validated, TXT_Nx.Validated, TXT_Ny.Validated, TXT_Dx.Validated, TXT_Dy.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub

    Private Sub TXT_Number_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_X.Validating, TXT_Y.Validating, TXT_Z.Validating
        If sender.Text.Length = 0 Then
            e.Cancel = True
            ErrorProvider1.SetError(sender, "This is a required field")
        ElseIf Not IsNumeric(sender.Text) Then
            e.Cancel = True
            ErrorProvider1.SetError(sender, "Enter a numeric value")
        End If
    End Sub

    Private Sub TXT_Positive_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Nx.Validating, TXT_Ny.Validating, TXT_Dx.Validating, TXT_Dy.Validating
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
    ''' Handling DataError, even with an empty body, suppresses the grid's default error dialog.
    ''' </summary>
    Private Sub DGR_ACT_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DGR_ACT.DataError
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
