''' <summary>
''' Editor of one soil nail of a design section: name, nail section (a tieback section), head and
''' end points, free length, spacing, divisions, options, bearing plate and facing, and per stage
''' the activation, capacity loss and custom capacity. The dialog runs inside the constructor;
''' SoilNail is a class, so OK writes straight into DesignSections(parent).SoilNails(n). GetValues
''' tells the caller whether it did.
''' </summary>
Public Class FRM_SoilNail
    ''' <summary>
    ''' Set True only by OK, after every box has been validated.
    ''' </summary>
    Public GetValues As Boolean = False
    ''' <summary>
    ''' Index of the design section whose nails and facings are edited. It is the parent returned by
    ''' GetMyDSparent, not the section passed in, and the facing list, the redraw and the link check
    ''' all use it.
    ''' </summary>
    Dim nSectionCur As Integer
    ''' <summary>
    ''' Stage row to select when the stage table is filled. A value outside the table's rows leaves
    ''' the default selection.
    ''' </summary>
    Dim StageCur As Integer
    ''' <summary>
    ''' Read by UpdateNailForm to fill the boxes and written by GetNail after OK. Nothing else in
    ''' the form keeps a copy of the nail.
    ''' </summary>
    Dim MyNail As MOD_SlopeStabl.SoilNail
    ''' <summary>
    ''' True when the caller opens the dialog for a nail it has just added (shown in the title).
    ''' </summary>
    Dim IsNewNail As Boolean

    ''' <summary>
    ''' Builds the controls and adds them to the localization XML without showing the dialog.
    ''' </summary>
    Public Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)
        InitializeComponent()
        InitFormLocale()
        MOD_Localization.AddControlFormToXml(Me, xDoc, node)
    End Sub

    ''' <summary>
    ''' n is the nail, MyN the stage selected in the stage table and nSection the design section (a
    ''' linked section edits the nails of its parent).
    ''' </summary>
    Public Sub New(ByRef n As Integer, ByRef MyN As Integer, ByRef nSection As Integer, ByVal NewNail As Boolean)
        GetValues = False
        InitializeComponent()
        InitFormLocale()
        nSectionCur = MOD_DesignSections.GetMyDSparent(DesignSections, nSection)
        StageCur = MyN
        IsNewNail = NewNail
        ' n must index an existing nail of the parent section. Nothing here checks it, so a bad n
        ' throws out of the constructor before the dialog is shown.
        MyNail = DesignSections(nSectionCur).SoilNails(n)
        If IsNewNail Then
            Me.Text = "New " & Me.Text & ": " & CStr(n)
        Else
            Me.Text = Me.Text & ": " & CStr(n)
        End If
        ' UpdateMyUnits appends the force unit to the custom capacity header, so it must run only
        ' once per form or the unit is appended twice.
        UpdateMyUnits(GeneralInfo)

        Dim i As Integer
        ' The nail section is a tieback section (its bar, grout diameter and materials).
        Try
            ' Items are added in array order from 0, so a combo position equals the array index:
            ' item "2: name" sits at position 2. UpdateNailForm and GetNail rely on this. If the
            ' array is Nothing, GetUpperBound throws and the catch leaves the list empty.
            For i = 0 To Tiebacks.GetUpperBound(0)
                CBX_Tieback.Items.Add(i & ": " & Tiebacks(i).Name)
            Next
        Catch ex As Exception
        End Try
        Try
            For i = 0 To BearingPlates.GetUpperBound(0)
                CBX_Plate.Items.Add(i & ": " & BearingPlates(i).Name)
            Next
        Catch ex As Exception
        End Try
        Try
            For i = 0 To DesignSections(nSectionCur).SoilNailFacings.GetUpperBound(0)
                CBX_Facing.Items.Add(i & ": " & DesignSections(nSectionCur).SoilNailFacings(i).Name)
            Next
        Catch ex As Exception
        End Try

        ' The boxes must be filled before ShowDialog, which blocks until OK or Cancel hides the
        ' form.
        UpdateNailForm(MyNail)
        Me.ShowDialog()
        If GetValues Then
            GetNail(MyNail)
            Try
                ' The nail is already written when these run. A failure in redrawing or in the
                ' link check is swallowed, so the edit is kept.
                MOD_DesignSections.UpdateBitmapsNow(DesignSections, False, nSectionCur)
                MOD_DesignSections.ExamineAllLinks(nSectionCur, DesignSections)
            Catch ex As Exception
            End Try
        End If
        ' Hide does not release the form, so it is disposed here once its values have been read.
        MyBase.Dispose()
    End Sub

    Private Sub UpdateMyUnits(ByRef MyI As MODprojectInfo.ProjectInformation)
        LAB_U_X.Text = MyI.UnitL
        LAB_U_Z.Text = MyI.UnitL
        LAB_U_X2.Text = MyI.UnitL
        LAB_U_Z2.Text = MyI.UnitL
        LAB_U_Ltotal.Text = MyI.UnitL
        LAB_U_Lfree.Text = MyI.UnitL
        LAB_U_Lfix.Text = MyI.UnitL
        LAB_U_S.Text = MyI.UnitL
        LAB_U_DL.Text = MyI.UnitL
        Col_Custom.HeaderText = Col_Custom.HeaderText & " (" & MyI.UnitF & ")"
    End Sub

    Private Sub UpdateNailForm(ByRef SN As MOD_SlopeStabl.SoilNail)
        Dim i As Integer
        TXT_Name.Text = SN.Name
        ' An index beyond the list makes the SelectedIndex setter throw, and the catch leaves no
        ' selection. GetNail then keeps the nail's old index, since it only writes a selection of
        ' 0 or more.
        Try : CBX_Tieback.SelectedIndex = SN.TiebackIndex : Catch ex As Exception : CBX_Tieback.SelectedIndex = -1 : End Try
        TXT_X.Text = SN.X
        TXT_Z.Text = SN.Z
        TXT_X2.Text = SN.X2
        TXT_Z2.Text = SN.Z2
        TXT_Ltotal.Text = SN.Ltotal
        TXT_Lfree.Text = SN.Lfree
        TXT_Lfix.Text = SN.Lfix
        TXT_Angle.Text = SN.Angle
        TXT_S.Text = SN.S
        TXT_nDIV.Text = SN.nDIV
        TXT_DL.Text = SN.DL
        CHK_IsPermanent.Checked = SN.IsPermanent
        CHK_ExamineInternal.Checked = SN.ExamineInternal
        CHK_IncludeShear.Checked = SN.IncludeShear
        CHK_UsePlate.Checked = SN.UsePlate
        Try : CBX_Plate.SelectedIndex = SN.PlateIndex : Catch ex As Exception : CBX_Plate.SelectedIndex = -1 : End Try
        TXT_AnglePlate.Text = SN.AnglePlate
        CHK_ConnectToFacing.Checked = SN.ConnectToFacing
        Try : CBX_Facing.SelectedIndex = SN.FacingIndex : Catch ex As Exception : CBX_Facing.SelectedIndex = -1 : End Try
        CHK_UsePercentageLoss.Checked = SN.UsePercentageLoss
        ' Called directly because CheckedChanged does not fire when a box keeps its designer
        ' state, which would leave the plate and facing boxes wrongly enabled.
        EnableBoxes()

        ' Stage columns are 0 stage number, 1 active, 2 use loss, 3 loss, 4 use custom capacity, 5
        ' custom capacity. GetNail and CellValidating use these positions.
        DGR_Stages.Rows.Clear()
        Try
            ' The other per-stage arrays are read at the indices of IsActive. If one of them is
            ' shorter, the catch stops the fill and keeps the rows added so far.
            For i = 0 To SN.IsActive.GetUpperBound(0)
                DGR_Stages.Rows.Add(i, SN.IsActive(i), SN.UseCapacityLoss(i), SN.CapLoss(i), SN.UseCustomCap(i), SN.CustomCap(i))
            Next
            If StageCur >= 0 And StageCur < DGR_Stages.Rows.Count Then
                DGR_Stages.CurrentCell = DGR_Stages.Item(1, StageCur)
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub EnableBoxes()
        CBX_Plate.Enabled = CHK_UsePlate.Checked
        TXT_AnglePlate.Enabled = CHK_UsePlate.Checked
        CBX_Facing.Enabled = CHK_ConnectToFacing.Checked
    End Sub

    Private Sub CHK_Options_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHK_UsePlate.CheckedChanged, CHK_ConnectToFacing.CheckedChanged
        EnableBoxes()
    End Sub

    ''' <summary>
    ''' The total length, bond length and angle follow the head and end points and the free length,
    ''' as the nail computes them (CalcLtotal, SetAngle).
    ''' </summary>
    Private Sub UpdateGeometryBoxes()
        Try
            Dim x1 As Double = CDbl(TXT_X.Text), z1 As Double = CDbl(TXT_Z.Text)
            Dim x2 As Double = CDbl(TXT_X2.Text), z2 As Double = CDbl(TXT_Z2.Text)
            ' Head (0,0) and end (3,-4) give Lexact = 5. The angle is acos((0-3)/5) = acos(-0.6),
            ' about 126.87 degrees.
            Dim Lexact As Double = Math.Sqrt((x1 - x2) ^ 2 + (z1 - z2) ^ 2)
            Dim L As Double = Math.Round(Lexact, 3)
            ' The boxes show the length rounded to 3 decimals, but the angle uses the exact
            ' length.
            TXT_Ltotal.Text = L
            ' With L = 5 and a free length of 2, the bond length box shows 3.
            TXT_Lfix.Text = L - CDbl(TXT_Lfree.Text)
            ' When head and end coincide, L is 0 and the division is skipped. Any non-numeric box
            ' makes the catch leave all derived boxes unchanged.
            If L > 0 Then TXT_Angle.Text = Math.Round(Math.Acos((x1 - x2) / Lexact) * 180 / Math.PI, 3)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub GetNail(ByRef SN As MOD_SlopeStabl.SoilNail)
        Dim i As Integer
        SN.Name = TXT_Name.Text
        If CBX_Tieback.SelectedIndex >= 0 Then SN.TiebackIndex = CBX_Tieback.SelectedIndex
        SN.X = CDbl(TXT_X.Text)
        SN.Z = CDbl(TXT_Z.Text)
        SN.X2 = CDbl(TXT_X2.Text)
        SN.Z2 = CDbl(TXT_Z2.Text)
        ' The coordinates must be stored before CalcLtotal and SetAngle, which compute from them.
        ' The length, bond length and angle boxes are display only and are never read back.
        SN.Ltotal = Math.Round(SN.CalcLtotal(), 3)
        SN.Lfree = CDbl(TXT_Lfree.Text)
        ' The bond length is taken from the rounded total, matching what UpdateGeometryBoxes
        ' showed.
        SN.Lfix = SN.Ltotal - SN.Lfree
        SN.SetAngle()
        SN.S = CDbl(TXT_S.Text)
        SN.nDIV = CDbl(TXT_nDIV.Text)
        SN.DL = CDbl(TXT_DL.Text)
        SN.IsPermanent = CHK_IsPermanent.Checked
        SN.ExamineInternal = CHK_ExamineInternal.Checked
        SN.IncludeShear = CHK_IncludeShear.Checked
        SN.UsePlate = CHK_UsePlate.Checked
        If CBX_Plate.SelectedIndex >= 0 Then SN.PlateIndex = CBX_Plate.SelectedIndex
        SN.AnglePlate = CDbl(TXT_AnglePlate.Text)
        SN.ConnectToFacing = CHK_ConnectToFacing.Checked
        If CBX_Facing.SelectedIndex >= 0 Then SN.FacingIndex = CBX_Facing.SelectedIndex
        SN.UsePercentageLoss = CHK_UsePercentageLoss.Checked
        Try
            ' Only stages present in both the nail arrays and the table are written. Extra rows or
            ' extra array entries are ignored.
            For i = 0 To Math.Min(SN.IsActive.GetUpperBound(0), DGR_Stages.Rows.Count - 1)
                SN.IsActive(i) = CBool(DGR_Stages.Item(1, i).Value)
                SN.UseCapacityLoss(i) = CBool(DGR_Stages.Item(2, i).Value)
                SN.CapLoss(i) = CDbl(DGR_Stages.Item(3, i).Value)
                SN.UseCustomCap(i) = CBool(DGR_Stages.Item(4, i).Value)
                SN.CustomCap(i) = CDbl(DGR_Stages.Item(5, i).Value)
            Next
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' The empty handler stops the grid from showing its default error dialog when a cell value
    ''' cannot be converted.
    ''' </summary>
    Private Sub DGR_Stages_DataError(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewDataErrorEventArgs) Handles DGR_Stages.DataError
    End Sub

    ''' <summary>
    ''' The loss and capacity cells take positive numbers; a percentage loss may not pass 100.
    ''' </summary>
    Private Sub DGR_Stages_CellValidating(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellValidatingEventArgs) Handles DGR_Stages.CellValidating
        ' Only the loss and custom capacity cells hold typed numbers. The other columns are check
        ' boxes or the stage number.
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
        DGR_Stages.Rows(e.RowIndex).ErrorText = msg
        ' Cancelling keeps the edit open in the cell until a valid value is entered.
        If msg <> "" Then e.Cancel = True
    End Sub

    ''' <summary>
    ''' sender is read late bound, so it must be a control with a Text property. Each failure is
    ''' thrown with its message, which the caller puts on the ErrorProvider.
    ''' </summary>
    Private Sub ValidateNumber(ByVal sender As Object)
        If sender.Text.Length = 0 Then Throw New Exception("This is a required field")
        Dim s As String = sender.Text
        If Not IsNumeric(s) Then Throw New Exception("Enter a numeric value")
    End Sub

    Private Sub ValidatePositiveNumber(ByVal sender As Object)
        ValidateNumber(sender)
        ' Zero passes, because only values below zero are rejected.
        If CDbl(sender.Text) < 0 Then Throw New Exception("Enter a positive value")
    End Sub

    ''' <summary>
    ''' Head and end must differ, and the free length must leave a bond length.
    ''' </summary>
    Private Sub ValidateGeometry()
        Dim x1 As Double = CDbl(TXT_X.Text), z1 As Double = CDbl(TXT_Z.Text)
        Dim x2 As Double = CDbl(TXT_X2.Text), z2 As Double = CDbl(TXT_Z2.Text)
        Dim L As Double = Math.Sqrt((x1 - x2) ^ 2 + (z1 - z2) ^ 2)
        If L <= 0 Then Throw New Exception("The nail end must differ from its head")
        ' With L = 5, a free length of 5 or more is rejected with the message "less than 5".
        If CDbl(TXT_Lfree.Text) >= L Then Throw New Exception("The free length must be less than " & Math.Round(L, 3))
    End Sub

    ''' <summary>
    ''' The number of divisions is a whole number of at least 1.
    ''' </summary>
    Private Sub ValidateDivisions(ByVal sender As Object)
        ValidatePositiveNumber(sender)
        ' For example, 0 and 2.5 fail while 3 passes.
        If CDbl(sender.Text) < 1 Or CDbl(sender.Text) <> Math.Round(CDbl(sender.Text)) Then
            Throw New Exception("Enter a whole number of 1 or more")
        End If
    End Sub

    Private Sub CheckBox(ByVal sender As Object)
        ' Coordinates and the plate angle may be negative. The free length, spacing and DL must be
        ' 0 or more.
        If sender Is TXT_X Or sender Is TXT_Z Or sender Is TXT_X2 Or sender Is TXT_Z2 Or sender Is TXT_AnglePlate Then
            ValidateNumber(sender)
        ElseIf sender Is TXT_nDIV Then
            ValidateDivisions(sender)
        Else
            ValidatePositiveNumber(sender)
        End If
    End Sub

    Private Sub TXT_Number_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_X.Validating, TXT_Z.Validating, TXT_X2.Validating, TXT_Z2.Validating, TXT_Lfree.Validating, TXT_S.Validating, TXT_nDIV.Validating, TXT_DL.Validating, TXT_AnglePlate.Validating
        Try
            CheckBox(sender)
        Catch ex As Exception
            ' Cancelling keeps the focus in the box until its value is valid.
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Number_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_X.Validated, TXT_Z.Validated, TXT_X2.Validated, TXT_Z2.Validated, TXT_Lfree.Validated, TXT_S.Validated, TXT_nDIV.Validated, TXT_DL.Validated, TXT_AnglePlate.Validated
        ErrorProvider1.SetError(sender, "")
        ' The derived geometry boxes are refreshed after every box that passes, so they follow
        ' each edit.
        UpdateGeometryBoxes()
    End Sub

    Private Sub BTNOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        Dim B As Object
        ' Validating fires only for boxes that received focus, so OK checks every box again. The
        ' first failure stops here and its message is shown on that box.
        For Each B In New Object() {TXT_X, TXT_Z, TXT_X2, TXT_Z2, TXT_Lfree, TXT_S, TXT_nDIV, TXT_DL, TXT_AnglePlate}
            Try
                CheckBox(B)
            Catch ex As Exception
                ErrorProvider1.SetError(B, ex.Message)
                Exit Sub
            End Try
        Next
        Try
            ValidateGeometry()
        Catch ex As Exception
            ' A geometry failure is shown on the free length box, whichever value caused it.
            ErrorProvider1.SetError(TXT_Lfree, ex.Message)
            Exit Sub
        End Try
        ' EndEdit commits the open stage cell. It returns False when CellValidating cancels, which
        ' keeps the dialog open.
        If Not DGR_Stages.EndEdit() Then Exit Sub
        GetValues = True
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub BTNCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNCancel.Click
        ' The constructor calls GetNail only when GetValues is True, so Cancel leaves the nail
        ' unchanged.
        GetValues = False
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub InitFormLocale()
        MOD_Localization.InitFormLocale(Me)
    End Sub
End Class
