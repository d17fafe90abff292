''' <summary>
''' Edits the borings (ModBorings.Borings, used from index 1): name, position and the soil
''' layers with their top elevations, soil types, Ko and OCR. The work is done inside the
''' constructor, so the caller gets back a form that has already been disposed. OK writes the
''' edited borings back to ModBorings.Borings and Nborings; Cancel leaves them unchanged.
''' </summary>
Public Class LayerData
    ''' <summary>
    ''' Set True only by OK, and only after the reset prompt is accepted when results exist.
    ''' </summary>
    Public GetValues As Boolean = False
    Dim nSectionCur As Integer
    Dim nBoringCur As Integer
    ''' <summary>Working copy of ModBorings.Borings with its own layer arrays.</summary>
    Dim tempBorings() As ModBorings.Boring
    Dim Filling As Boolean = False

    ''' <summary>
    ''' Builds the controls and adds them to the localization XML without showing the dialog.
    ''' </summary>
    Public Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)
        InitializeComponent()
        InitFormLocale()
        MOD_Localization.AddControlFormToXml(Me, xDoc, node)
    End Sub

    ''' <summary>
    ''' nBoring is the boring shown first (1-based); nSection the design section whose units are
    ''' shown and whose results are reset by OK. With SetSectionBoring the boring shown when OK is
    ''' pressed becomes the section's boring (DesignSections(nSection).BoringIndex).
    ''' </summary>
    Public Sub New(ByRef nBoring As Integer, ByRef nSection As Integer, ByVal SetSectionBoring As Boolean)
        Dim i As Integer
        InitializeComponent()
        InitFormLocale()
        nSectionCur = nSection
        If nSectionCur < 0 Or nSectionCur > DesignSections.GetUpperBound(0) Then nSectionCur = 0
        LAB_U_L.Text = DesignSections(nSectionCur).MyInfo.UnitL
        Create_TableCols()
        ReDim tempBorings(Math.Max(1, Borings.GetUpperBound(0)))
        For i = 0 To Borings.GetUpperBound(0)
            CopyBoring(Borings(i), tempBorings(i))
        Next
        ' Without any boring, the first one is made as ResetBorings makes it.
        If Borings.GetUpperBound(0) < 1 Then NewBoring(tempBorings(1), 1)
        nBoringCur = Math.Max(1, Math.Min(nBoring, tempBorings.GetUpperBound(0)))
        Update_LST_Borings()
        Filling = True
        LST_Borings.SelectedIndex = nBoringCur - 1
        Filling = False
        UpdateBoringForm(tempBorings(nBoringCur))
        ' Blocks until OK or Cancel hides the form. Values are written back only after OK.
        Me.ShowDialog()
        If GetValues Then
            Borings = tempBorings
            Nborings = tempBorings.GetUpperBound(0)
            If SetSectionBoring Then DesignSections(nSectionCur).BoringIndex = nBoringCur
            MOD_DesignSections.ExamineAllLinks(nSectionCur, DesignSections)
        End If
        MyBase.Dispose()
    End Sub

    ''' <summary>Copies B1 into B2 with new layer arrays, so editing B2 leaves B1 as it was.</summary>
    Private Sub CopyBoring(ByRef B1 As ModBorings.Boring, ByRef B2 As ModBorings.Boring)
        B2 = B1
        If B1.EL IsNot Nothing Then B2.EL = CType(B1.EL.Clone(), Double())
        If B1.Layers IsNot Nothing Then B2.Layers = CType(B1.Layers.Clone(), Integer())
        If B1.OCR IsNot Nothing Then B2.OCR = CType(B1.OCR.Clone(), Double())
        If B1.Ko IsNot Nothing Then B2.Ko = CType(B1.Ko.Clone(), Double())
        If B1.LayerName IsNot Nothing Then B2.LayerName = CType(B1.LayerName.Clone(), String())
    End Sub

    ''' <summary>A boring of one layer of soil 1, with the values ResetBorings uses.</summary>
    Private Sub NewBoring(ByRef B As ModBorings.Boring, ByVal MyN As Integer)
        ReDim B.EL(1)
        ReDim B.Layers(1)
        ReDim B.LayerName(1)
        ReDim B.Ko(1)
        ReDim B.OCR(1)
        B.Name = "Boring " & MyN
        B.X = -50
        B.Y = 0
        B.Z = 100
        B.EL(1) = 100
        B.Ko(1) = 0.5
        B.OCR(1) = 1
        B.Layers(1) = 1
        B.Nlayers = 1
        If Soils.GetUpperBound(0) >= 1 Then B.LayerName(1) = Soils(1).Name
    End Sub

    Private Sub Create_TableCols()
        Dim i As Integer
        DGR.Columns.Clear()
        DGR.Columns.Add("COL_EL", "Top EL (" & DesignSections(nSectionCur).MyInfo.UnitL & ")")
        Dim CS As New System.Windows.Forms.DataGridViewComboBoxColumn
        CS.Name = "COL_Soil"
        CS.HeaderText = "Soil type"
        CS.Width = 170
        ' Soil i is item i - 1, as in the project tree.
        For i = 1 To Soils.GetUpperBound(0)
            CS.Items.Add(SoilItem(i))
        Next
        DGR.Columns.Add(CS)
        DGR.Columns.Add("COL_Ko", "Ko")
        DGR.Columns.Add("COL_OCR", "OCR")
        DGR.Columns(0).Width = 90
        DGR.Columns(2).Width = 70
        DGR.Columns(3).Width = 70
    End Sub

    Private Function SoilItem(ByVal i As Integer) As String
        Return CStr(i) & ": " & Soils(i).Name
    End Function

    Private Sub Update_LST_Borings()
        Dim i As Integer
        Filling = True
        LST_Borings.Items.Clear()
        For i = 1 To tempBorings.GetUpperBound(0)
            LST_Borings.Items.Add(CStr(i) & ": " & tempBorings(i).Name)
        Next
        Filling = False
    End Sub

    Private Sub UpdateBoringForm(ByRef B As ModBorings.Boring)
        Dim i, k As Integer
        Filling = True
        TXT_Name.Text = B.Name
        TXT_X.Text = CStr(B.X)
        TXT_Z.Text = CStr(B.Z)
        DGR.Rows.Clear()
        For i = 1 To B.Nlayers
            k = DGR.Rows.Add()
            DGR.Rows(k).Cells(0).Value = CStr(B.EL(i))
            ' A soil index outside the soil list leaves the cell empty, and OK then asks for it.
            If B.Layers(i) >= 1 And B.Layers(i) <= Soils.GetUpperBound(0) Then DGR.Rows(k).Cells(1).Value = SoilItem(B.Layers(i))
            DGR.Rows(k).Cells(2).Value = CStr(B.Ko(i))
            DGR.Rows(k).Cells(3).Value = CStr(B.OCR(i))
        Next
        GRB_Boring.Text = "Boring " & CStr(nBoringCur)
        Filling = False
    End Sub

    ''' <summary>
    ''' Checks the boxes and the layer table; on the first fault marks it and returns False.
    ''' Top elevations must fall from each layer to the next.
    ''' </summary>
    Private Function AllValuesValid() As Boolean
        Dim i As Integer
        Dim T As System.Windows.Forms.TextBox
        For Each T In New System.Windows.Forms.TextBox() {TXT_X, TXT_Z}
            Try
                ValidateNumber(T)
            Catch ex As Exception
                ErrorProvider1.SetError(T, ex.Message)
                Return False
            End Try
        Next
        If DGR.Rows.Count = 0 Then
            ErrorProvider1.SetError(DGR, "Enter at least one layer")
            Return False
        End If
        Dim ELprev As Double
        For i = 0 To DGR.Rows.Count - 1
            Dim s As String = CStr(DGR.Rows(i).Cells(0).Value)
            Dim msg As String = ""
            If Not IsNumeric(s) Then
                msg = "Layer " & (i + 1) & ": enter a numeric top elevation"
            ElseIf i > 0 AndAlso CDbl(s) >= ELprev Then
                msg = "Layer " & (i + 1) & ": the top must be below the top of layer " & i
            ElseIf DGR.Rows(i).Cells(1).Value Is Nothing Then
                msg = "Layer " & (i + 1) & ": select a soil type"
            ElseIf Not IsNumeric(CStr(DGR.Rows(i).Cells(2).Value)) OrElse CDbl(DGR.Rows(i).Cells(2).Value) < 0 Then
                msg = "Layer " & (i + 1) & ": enter a positive Ko"
            ElseIf Not IsNumeric(CStr(DGR.Rows(i).Cells(3).Value)) OrElse CDbl(DGR.Rows(i).Cells(3).Value) < 1 Then
                msg = "Layer " & (i + 1) & ": enter an OCR of 1 or more"
            End If
            If msg <> "" Then
                ErrorProvider1.SetError(DGR, msg)
                Return False
            End If
            ELprev = CDbl(s)
        Next
        ErrorProvider1.SetError(DGR, "")
        Return True
    End Function

    ''' <summary>Reads the boxes and the layer table into B.</summary>
    Private Sub GetBoring(ByRef B As ModBorings.Boring)
        Dim i, N As Integer
        B.Name = TXT_Name.Text
        B.X = CDbl(TXT_X.Text)
        B.Z = CDbl(TXT_Z.Text)
        N = DGR.Rows.Count
        B.Nlayers = N
        ' Layer arrays are used from index 1, so index 0 stays unused.
        ReDim Preserve B.EL(N)
        ReDim Preserve B.Layers(N)
        ReDim Preserve B.LayerName(N)
        ReDim Preserve B.Ko(N)
        ReDim Preserve B.OCR(N)
        Dim CS As System.Windows.Forms.DataGridViewComboBoxColumn = CType(DGR.Columns(1), System.Windows.Forms.DataGridViewComboBoxColumn)
        For i = 1 To N
            B.EL(i) = CDbl(DGR.Rows(i - 1).Cells(0).Value)
            B.Layers(i) = CS.Items.IndexOf(DGR.Rows(i - 1).Cells(1).Value) + 1
            B.LayerName(i) = Soils(B.Layers(i)).Name
            B.Ko(i) = CDbl(DGR.Rows(i - 1).Cells(2).Value)
            B.OCR(i) = CDbl(DGR.Rows(i - 1).Cells(3).Value)
        Next
    End Sub

    Private Sub ValidateNumber(ByVal sender As Object)
        If sender.Text.Length = 0 Then Throw New Exception("This is a required field")
        Dim s As String = sender.Text
        Dim IsNum As Boolean = IsNumeric(s)
        If Not IsNum Then Throw New Exception("Enter a numeric value")
    End Sub

    Private Sub TXT_XZ_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_X.Validated, TXT_Z.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub

    Private Sub TXT_XZ_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_X.Validating, TXT_Z.Validating
        Try
            ValidateNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub LST_Borings_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LST_Borings.SelectedIndexChanged
        If Filling Then Exit Sub
        Dim N As Integer = LST_Borings.SelectedIndex + 1
        If N < 1 Or N = nBoringCur Then Exit Sub
        ' The shown boring is kept before another is shown; with a bad value the list stays on it.
        If Not AllValuesValid() Then
            Filling = True
            LST_Borings.SelectedIndex = nBoringCur - 1
            Filling = False
            Exit Sub
        End If
        GetBoring(tempBorings(nBoringCur))
        Filling = True
        LST_Borings.Items(nBoringCur - 1) = CStr(nBoringCur) & ": " & tempBorings(nBoringCur).Name
        Filling = False
        nBoringCur = N
        UpdateBoringForm(tempBorings(nBoringCur))
    End Sub

    Private Sub BTN_AddBoring_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTN_AddBoring.Click
        If Not AllValuesValid() Then Exit Sub
        GetBoring(tempBorings(nBoringCur))
        Dim N As Integer = tempBorings.GetUpperBound(0) + 1
        ReDim Preserve tempBorings(N)
        NewBoring(tempBorings(N), N)
        nBoringCur = N
        Update_LST_Borings()
        Filling = True
        LST_Borings.SelectedIndex = nBoringCur - 1
        Filling = False
        UpdateBoringForm(tempBorings(nBoringCur))
    End Sub

    Private Sub BTN_AddLayer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTN_AddLayer.Click
        ' The new layer goes below the last one, one length unit lower, with the last one's soil,
        ' Ko and OCR.
        Dim k As Integer = DGR.Rows.Count
        Dim ELnew As Double = CDbl(TXT_Z.Text)
        Dim r As Integer = DGR.Rows.Add()
        If k > 0 Then
            If IsNumeric(CStr(DGR.Rows(k - 1).Cells(0).Value)) Then ELnew = CDbl(DGR.Rows(k - 1).Cells(0).Value) - 1
            DGR.Rows(r).Cells(1).Value = DGR.Rows(k - 1).Cells(1).Value
            DGR.Rows(r).Cells(2).Value = DGR.Rows(k - 1).Cells(2).Value
            DGR.Rows(r).Cells(3).Value = DGR.Rows(k - 1).Cells(3).Value
        Else
            If Soils.GetUpperBound(0) >= 1 Then DGR.Rows(r).Cells(1).Value = SoilItem(1)
            DGR.Rows(r).Cells(2).Value = "0.5"
            DGR.Rows(r).Cells(3).Value = "1"
        End If
        DGR.Rows(r).Cells(0).Value = CStr(ELnew)
    End Sub

    Private Sub BTN_DeleteLayer_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTN_DeleteLayer.Click
        ' The row of the current cell is removed; one layer always stays.
        If DGR.Rows.Count <= 1 Then Exit Sub
        If DGR.CurrentCell Is Nothing Then Exit Sub
        DGR.Rows.RemoveAt(DGR.CurrentCell.RowIndex)
    End Sub

    Private Sub BTNok_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        DGR.EndEdit()
        If Not AllValuesValid() Then Exit Sub
        GetBoring(tempBorings(nBoringCur))
        If IsCalculated Then
            Dim msg As String
            Dim Resp As Integer
            If LangNumber = 1 Then
                msg = "Questa azione cancellerà i risultati dell' analisi precedente." & vbCrLf
                msg &= "Si desidera procedere?"
                Beep()
                Resp = MsgBox(msg, MsgBoxStyle.OkCancel, "ParatiePlus: Avviso")
            Else
                msg = "This action will reset project results." & vbCrLf
                msg &= "Do you want to proceed?"
                Beep()
                Resp = MsgBox(msg, MsgBoxStyle.OkCancel, "DEEP: WARNING")
            End If
            If Resp = MsgBoxResult.Ok Then
                GetValues = True
                DesignSections(nSectionCur).IsCalculated = False
            End If
        Else
            GetValues = True
        End If
        ' DialogResult ends ShowDialog and enables the owner again; control returns to the constructor.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub BTNcancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub InitFormLocale()
        MOD_Localization.InitFormLocale(Me)
    End Sub
End Class
