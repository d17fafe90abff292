''' <summary>
''' Editor of one soil reinforcement of a design section: name, type (steel strip, geogrid or
''' geotextile) and its section from the matching project list, head and end points, spacing,
''' divisions, interaction parameters, options and per stage the activation, capacity loss and
''' custom capacity. The dialog runs inside the constructor; SoilReinforcement is a class, so OK
''' writes straight into DesignSections(parent).SoilReinforcements(n). GetValues tells the caller
''' whether it did.
''' </summary>
Public Class FRM_Soil_Reinforcement
    ''' <summary>
    ''' Set True only by OK, after every box has been validated.
    ''' </summary>
    Public GetValues As Boolean = False
    ''' <summary>
    ''' Index of the parent design section found by GetMyDSparent. The reinforcement is read from
    ''' that section's list, and the bitmap and link refresh after OK runs on that same section.
    ''' </summary>
    Dim nSectionCur As Integer
    ''' <summary>
    ''' Stage row that gets the current cell once the grid is filled. It is ignored when outside the
    ''' rows.
    ''' </summary>
    Dim StageCur As Integer
    ''' <summary>
    ''' Single reference through which UpdateReinfForm reads and GetReinf writes, so OK changes the
    ''' stored reinforcement itself.
    ''' </summary>
    Dim MyR As MOD_SoilReinforcement.SoilReinforcement
    ''' <summary>
    ''' True when the caller opens the dialog for a reinforcement it has just added (shown in the
    ''' title).
    ''' </summary>
    Dim IsNewReinf As Boolean
    ''' <summary>
    ''' True while UpdateReinfForm fills the controls. It stops the type handler from overwriting
    ''' the product, A and C with type defaults during loading.
    ''' </summary>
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
    ''' n is the reinforcement, MyN the stage selected in the stage table and nSection the design
    ''' section.
    ''' </summary>
    Public Sub New(ByRef n As Integer, ByRef MyN As Integer, ByRef nSection As Integer, ByVal NewReinf As Boolean)
        GetValues = False
        InitializeComponent()
        InitFormLocale()
        ' n indexes the parent's SoilReinforcements, not those of the section passed in.
        nSectionCur = MOD_DesignSections.GetMyDSparent(DesignSections, nSection)
        StageCur = MyN
        IsNewReinf = NewReinf
        ' There is no bounds check here: an n outside the list throws before the dialog is shown.
        MyR = DesignSections(nSectionCur).SoilReinforcements(n)
        If IsNewReinf Then
            ' For n = 3 the title becomes "New " plus the designer title plus ": 3".
            Me.Text = "New " & Me.Text & ": " & CStr(n)
        Else
            Me.Text = Me.Text & ": " & CStr(n)
        End If
        ' Every length label takes UnitL. Only the custom capacity column gets the force unit
        ' UnitF.
        LAB_U_X.Text = GeneralInfo.UnitL
        LAB_U_Z.Text = GeneralInfo.UnitL
        LAB_U_X2.Text = GeneralInfo.UnitL
        LAB_U_Z2.Text = GeneralInfo.UnitL
        LAB_U_Lfix.Text = GeneralInfo.UnitL
        LAB_U_S.Text = GeneralInfo.UnitL
        LAB_U_DL.Text = GeneralInfo.UnitL
        LAB_U_b_Geo.Text = GeneralInfo.UnitL
        Col_Custom.HeaderText = Col_Custom.HeaderText & " (" & GeneralInfo.UnitF & ")"
        ' Type 0 steel strip, 1 geogrid, 2 geotextile.
        CBX_Type.Items.Add("Steel strip")
        CBX_Type.Items.Add("Geogrid")
        CBX_Type.Items.Add("Geotextile")

        ' The form is filled before ShowDialog. ShowDialog blocks until OK or Cancel ends the
        ' modal loop.
        UpdateReinfForm(MyR)
        Me.ShowDialog()
        ' Only OK sets GetValues. After Cancel, MyR keeps its old values.
        If GetValues Then
            GetReinf(MyR)
            ' The values are already written. A failure in the refresh is swallowed and does not
            ' undo them.
            Try
                MOD_DesignSections.UpdateBitmapsNow(DesignSections, False, nSectionCur)
                MOD_DesignSections.ExamineAllLinks(nSectionCur, DesignSections)
            Catch ex As Exception
            End Try
        End If
        MyBase.Dispose()
    End Sub

    ''' <summary>
    ''' Lists the sections of the type: SteelStrips, GeoGrids or Geotextiles.
    ''' </summary>
    Private Sub UpdateProductList(ByVal MyType As Integer)
        Dim i As Integer
        ' Row i of the list is element i of the matching array, so CBX_Product.SelectedIndex can
        ' be stored directly as R.Index.
        CBX_Product.Items.Clear()
        ' If the array is Nothing, GetUpperBound throws and the list stays empty.
        Try
            Select Case MyType
                Case 0
                    For i = 0 To MOD_Geogrids.SteelStrips.GetUpperBound(0)
                        CBX_Product.Items.Add(i & ": " & MOD_Geogrids.SteelStrips(i).Name)
                    Next
                Case 1
                    For i = 0 To MOD_Geogrids.GeoGrids.GetUpperBound(0)
                        CBX_Product.Items.Add(i & ": " & MOD_Geogrids.GeoGrids(i).Name)
                    Next
                Case 2
                    For i = 0 To MOD_Geogrids.Geotextiles.GetUpperBound(0)
                        CBX_Product.Items.Add(i & ": " & MOD_Geogrids.Geotextiles(i).Name)
                    Next
            End Select
        Catch ex As Exception
        End Try
    End Sub

    Private Sub UpdateReinfForm(ByRef R As MOD_SoilReinforcement.SoilReinforcement)
        Dim i As Integer
        Loading = True
        TXT_Name.Text = R.Name
        ' A Type outside 0 to 2 makes the assignment throw, and the box falls back to steel strip.
        ' The product list below still uses R.Type.
        Try : CBX_Type.SelectedIndex = R.Type : Catch ex As Exception : CBX_Type.SelectedIndex = 0 : End Try
        UpdateProductList(R.Type)
        ' An out-of-range Index leaves no product selected, and GetReinf then keeps the stored
        ' Index.
        If R.Index >= 0 And R.Index < CBX_Product.Items.Count Then CBX_Product.SelectedIndex = R.Index
        TXT_X.Text = R.X
        TXT_Z.Text = R.Z
        TXT_X2.Text = R.X2
        TXT_Z2.Text = R.Z2
        TXT_Lfix.Text = R.Lfix
        TXT_Angle.Text = R.Angle
        TXT_S.Text = R.S
        TXT_nDIV.Text = R.nDIV
        TXT_DL.Text = R.DL
        TXT_A.Text = R.A
        TXT_C.Text = R.C
        CHK_IncludeCohesion.Checked = R.IncludeCohesion
        TXT_AdhesionF.Text = R.AdhesionF
        ' The adhesion box is usable only with cohesion included. The CheckedChanged handler keeps
        ' this rule after loading.
        TXT_AdhesionF.Enabled = R.IncludeCohesion
        TXT_b_Geo.Text = R.b_Geo
        CHK_IsContinuous.Checked = R.IsContinuous
        CHK_IsPermanent.Checked = R.IsPermanent
        CHK_UsePercentageLoss.Checked = R.UsePercentageLoss
        ' One row per stage, sized by IsActive. Columns are 0 stage, 1 active, 2 use loss, 3 loss,
        ' 4 use custom, 5 custom capacity. GetReinf and CellValidating rely on these positions.
        DGR_Stages.Rows.Clear()
        Try
            For i = 0 To R.IsActive.GetUpperBound(0)
                DGR_Stages.Rows.Add(i, R.IsActive(i), R.UseCapacityLoss(i), R.CapLoss(i), R.UseCustomCap(i), R.CustomCap(i))
            Next
            If StageCur >= 0 And StageCur < DGR_Stages.Rows.Count Then
                DGR_Stages.CurrentCell = DGR_Stages.Item(1, StageCur)
            End If
        Catch ex As Exception
        End Try
        Loading = False
    End Sub

    ''' <summary>
    ''' A new type lists its own sections and takes the friction coefficient A and factor C that a
    ''' new reinforcement of that type starts with.
    ''' </summary>
    Private Sub CBX_Type_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBX_Type.SelectedIndexChanged
        ' Skipped while loading or when the selection is cleared.
        If Loading Or CBX_Type.SelectedIndex < 0 Then Exit Sub
        UpdateProductList(CBX_Type.SelectedIndex)
        ' The product resets to the first section of the new type.
        If CBX_Product.Items.Count > 0 Then CBX_Product.SelectedIndex = 0
        Select Case CBX_Type.SelectedIndex
            Case 0 : TXT_A.Text = "1"
            Case 1 : TXT_A.Text = "0.8"
            Case 2 : TXT_A.Text = "0"
        End Select
        ' C starts at 2 for every type.
        TXT_C.Text = "2"
    End Sub

    Private Sub CHK_IncludeCohesion_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHK_IncludeCohesion.CheckedChanged
        TXT_AdhesionF.Enabled = CHK_IncludeCohesion.Checked
    End Sub

    ''' <summary>
    ''' The length and angle follow the head and end points as the reinforcement computes them
    ''' (CalcLtotal, SetAngle).
    ''' </summary>
    Private Sub UpdateGeometryBoxes()
        ' If any coordinate box is not numeric, the conversion throws and the length and angle
        ' boxes keep their text.
        Try
            Dim x1 As Double = CDbl(TXT_X.Text), z1 As Double = CDbl(TXT_Z.Text)
            Dim x2 As Double = CDbl(TXT_X2.Text), z2 As Double = CDbl(TXT_Z2.Text)
            ' Example: head (0, 0), end (-4, 3) gives L = 5 and angle acos(4/5) = 36.87 degrees.
            Dim L As Double = Math.Sqrt((x1 - x2) ^ 2 + (z1 - z2) ^ 2)
            TXT_Lfix.Text = Math.Round(L, 3)
            ' When L is 0 the angle is left as it was, which avoids dividing by zero.
            If L > 0 Then TXT_Angle.Text = Math.Round(Math.Acos((x1 - x2) / L) * 180 / Math.PI, 3)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub GetReinf(ByRef R As MOD_SoilReinforcement.SoilReinforcement)
        Dim i As Integer
        R.Name = TXT_Name.Text
        ' Math.Max turns an empty selection (-1) into type 0.
        R.Type = Math.Max(CBX_Type.SelectedIndex, 0)
        If CBX_Product.SelectedIndex >= 0 Then R.Index = CBX_Product.SelectedIndex
        R.X = CDbl(TXT_X.Text)
        R.Z = CDbl(TXT_Z.Text)
        R.X2 = CDbl(TXT_X2.Text)
        R.Z2 = CDbl(TXT_Z2.Text)
        ' Length and angle come from the reinforcement's own methods applied to the stored points,
        ' not from the boxes, which are display only.
        R.Lfix = Math.Round(R.CalcLtotal(), 3)
        R.SetAngle()
        R.S = CDbl(TXT_S.Text)
        R.nDIV = CDbl(TXT_nDIV.Text)
        R.DL = CDbl(TXT_DL.Text)
        R.A = CDbl(TXT_A.Text)
        R.C = CDbl(TXT_C.Text)
        R.IncludeCohesion = CHK_IncludeCohesion.Checked
        ' AdhesionF is stored even when its box is disabled. OK still requires it to hold a number
        ' of 0 or more.
        R.AdhesionF = CDbl(TXT_AdhesionF.Text)
        R.b_Geo = CDbl(TXT_b_Geo.Text)
        R.IsContinuous = CHK_IsContinuous.Checked
        R.IsPermanent = CHK_IsPermanent.Checked
        R.UsePercentageLoss = CHK_UsePercentageLoss.Checked
        Try
            ' The loop covers the smaller of the stage arrays and the grid rows. A cell that fails
            ' conversion stops the loop, so earlier stages keep their new values and later ones
            ' keep their old values.
            For i = 0 To Math.Min(R.IsActive.GetUpperBound(0), DGR_Stages.Rows.Count - 1)
                R.IsActive(i) = CBool(DGR_Stages.Item(1, i).Value)
                R.UseCapacityLoss(i) = CBool(DGR_Stages.Item(2, i).Value)
                R.CapLoss(i) = CDbl(DGR_Stages.Item(3, i).Value)
                R.UseCustomCap(i) = CBool(DGR_Stages.Item(4, i).Value)
                R.CustomCap(i) = CDbl(DGR_Stages.Item(5, i).Value)
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' This empty handler replaces the grid's default error dialog for cell values that cannot be
    ''' converted.
    ''' </summary>
    Private Sub DGR_Stages_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DGR_Stages.DataError
    End Sub

    ''' <summary>
    ''' The loss and capacity cells take positive numbers; a percentage loss may not pass 100.
    ''' </summary>
    Private Sub DGR_Stages_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles DGR_Stages.CellValidating
        ' Only the loss (3) and custom capacity (5) columns are checked. The checkbox columns need
        ' no check.
        If e.ColumnIndex <> 3 And e.ColumnIndex <> 5 Then Exit Sub
        Dim s As String = CStr(e.FormattedValue)
        Dim msg As String = ""
        If s.Length = 0 Or Not IsNumeric(s) Then
            msg = "Enter a numeric value"
        ElseIf CDbl(s) < 0 Then
            msg = "Enter a positive value"
        ElseIf e.ColumnIndex = 3 And CHK_UsePercentageLoss.Checked And CDbl(s) > 100 Then
            msg = "Enter a value between 0 and 100"
        End If
        ' A valid value clears the row's error text.
        DGR_Stages.Rows(e.RowIndex).ErrorText = msg
        ' Cancelling keeps the user in the cell until the value passes.
        If msg <> "" Then e.Cancel = True
    End Sub

    Private Sub ValidateNumber(ByVal sender As Object)
        ' sender is typed Object, so Text is reached through late binding.
        If sender.Text.Length = 0 Then Throw New Exception("This is a required field")
        Dim s As String = sender.Text
        If Not IsNumeric(s) Then Throw New Exception("Enter a numeric value")
    End Sub

    Private Sub ValidatePositiveNumber(ByVal sender As Object)
        ValidateNumber(sender)
        ' Zero passes this check. Only values below 0 are rejected.
        If CDbl(sender.Text) < 0 Then Throw New Exception("Enter a positive value")
    End Sub

    Private Sub CheckBox(ByVal sender As Object)
        ' Coordinates may be negative. Every other box must be 0 or more.
        If sender Is TXT_X Or sender Is TXT_Z Or sender Is TXT_X2 Or sender Is TXT_Z2 Then
            ValidateNumber(sender)
        ElseIf sender Is TXT_nDIV Then
            ValidatePositiveNumber(sender)
            ' Example: 2.5 and 0 are rejected, and 3 is accepted.
            If CDbl(sender.Text) < 1 Or CDbl(sender.Text) <> Math.Round(CDbl(sender.Text)) Then
                Throw New Exception("Enter a whole number of 1 or more")
            End If
        Else
            ValidatePositiveNumber(sender)
        End If
    End Sub

    Private Sub TXT_Number_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_X.Validating, TXT_Z.Validating, TXT_X2.Validating, TXT_Z2.Validating, TXT_S.Validating, TXT_nDIV.Validating, TXT_DL.Validating, TXT_A.Validating, TXT_C.Validating, TXT_AdhesionF.Validating, TXT_b_Geo.Validating
        Try
            CheckBox(sender)
        Catch ex As Exception
            ' Cancelling keeps focus in the box until its value passes.
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Number_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_X.Validated, TXT_Z.Validated, TXT_X2.Validated, TXT_Z2.Validated, TXT_S.Validated, TXT_nDIV.Validated, TXT_DL.Validated, TXT_A.Validated, TXT_C.Validated, TXT_AdhesionF.Validated, TXT_b_Geo.Validated
        ErrorProvider1.SetError(sender, "")
        ' Length and angle are redrawn after each accepted edit.
        UpdateGeometryBoxes()
    End Sub

    Private Sub BTNOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        Dim B As Object
        ' The same checks as Validating, for boxes that never had focus. The first failing box
        ' marks its error and keeps the dialog open.
        For Each B In New Object() {TXT_X, TXT_Z, TXT_X2, TXT_Z2, TXT_S, TXT_nDIV, TXT_DL, TXT_A, TXT_C, TXT_AdhesionF, TXT_b_Geo}
            Try
                CheckBox(B)
            Catch ex As Exception
                ErrorProvider1.SetError(B, ex.Message)
                Exit Sub
            End Try
        Next
        ' SetAngle divides by the length, so the end must differ from the head.
        If CDbl(TXT_X.Text) = CDbl(TXT_X2.Text) And CDbl(TXT_Z.Text) = CDbl(TXT_Z2.Text) Then
            ErrorProvider1.SetError(TXT_X2, "The end must differ from the head")
            Exit Sub
        End If
        ' EndEdit commits a pending cell edit. It returns False when CellValidating cancels it, so
        ' OK stops there.
        If Not DGR_Stages.EndEdit() Then Exit Sub
        ' GetValues must be set before the modal loop ends, because the constructor reads it right
        ' after ShowDialog returns.
        GetValues = True
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub BTNCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNCancel.Click
        ' Nothing is written back. The constructor sees GetValues False and skips GetReinf.
        GetValues = False
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub InitFormLocale()
        MOD_Localization.InitFormLocale(Me)
    End Sub
End Class
