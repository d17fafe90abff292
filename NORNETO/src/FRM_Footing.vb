''' <summary>
''' Edits one footing: either Footings(nF) of the project, or, when IsBuildingFoot is set, the
''' footing (iB, jB) of building nB. Shows its geometry and mesh, and for the stage given the
''' activation, base elevation, loads and options. The dialog runs inside the constructor; the
''' footing is written back only after OK (GetValues True).
''' </summary>
Public Class FRM_Footing
    ''' <summary>
    ''' Set True only by OK, after all boxes validated.
    ''' </summary>
    Public GetValues As Boolean = False
    Dim nSectionCur As Integer
    Dim StageCur As Integer
    Dim MyI As MODprojectInfo.ProjectInformation

    ''' <summary>
    ''' Builds the controls and adds them to the localization XML without showing the dialog.
    ''' </summary>
    Public Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)
        InitializeComponent()
        InitFormLocale()
        MOD_Localization.AddControlFormToXml(Me, xDoc, node)
    End Sub

    ''' <summary>
    ''' Mode 0 opens a footing just placed, 1 an existing one. nU is the unit system of the labels,
    ''' MyStage the stage whose values are shown and nSection the design section whose ground and
    ''' walls are used.
    ''' </summary>
    Public Sub New(ByVal Mode As Integer, ByRef nF As Integer, ByRef nU As Integer, ByRef MyStage As Integer, ByVal IsBuildingFoot As Boolean,
                   ByVal nB As Integer, ByVal iB As Integer, ByVal jB As Integer, ByRef nSection As Integer)
        InitializeComponent()
        InitFormLocale()
        nSectionCur = MOD_DesignSections.GetMyDSparent(DesignSections, nSection)
        StageCur = MyStage
        ResetProjectInfo(MyI, nU)
        UpdateMyUnits()
        If Mode = 0 Then Me.Text = "New " & Me.Text
        If IsBuildingFoot Then
            Me.Text = Me.Text & ": building " & CStr(nB) & " (" & CStr(iB) & ", " & CStr(jB) & ")"
        Else
            Me.Text = Me.Text & ": " & CStr(nF)
        End If
        Me.Text = Me.Text & ", Stage: " & CStr(StageCur)
        GRB_Stage.Text = GRB_Stage.Text & " " & CStr(StageCur)

        If IsBuildingFoot Then
            UpdateFootingForm(Buildings(nB).Foot(iB, jB))
        Else
            UpdateFootingForm(Footings(nF))
        End If

        ' Blocks until OK or Cancel hides the form. The footing is written back only after OK.
        Me.ShowDialog()
        If GetValues Then
            If IsBuildingFoot Then
                GetFooting(Buildings(nB).Foot(iB, jB))
            Else
                GetFooting(Footings(nF))
            End If
            ' Footings belong to the project, so every section's results are reset.
            Call UpdateBitmapsNow(DesignSections, True, nSectionCur)
            Call ResetALLDesignSections(DesignSections)
        End If
        MyBase.Dispose()
    End Sub

    Private Sub UpdateMyUnits()
        For Each L As System.Windows.Forms.Label In New System.Windows.Forms.Label() {LAB_UL1, LAB_UL2, LAB_UL3, LAB_UL4, LAB_UL5, LAB_UL6, LAB_UL7, LAB_UL8, LAB_UL9, LAB_UL10}
            L.Text = MyI.UnitL
        Next
        LAB_UF1.Text = MyI.UnitF
        LAB_UF2.Text = MyI.UnitF
        LAB_UF3.Text = MyI.UnitF
        LAB_UM1.Text = MyI.UnitM
        LAB_UM2.Text = MyI.UnitM
        LAB_Deg.Text = "deg."
    End Sub

    Private Sub UpdateFootingForm(ByRef F As MOD_Footings.Footing)
        TXT_Name.Text = F.Name
        TXT_X.Text = CStr(F.x)
        TXT_Y.Text = CStr(F.y)
        TXT_Theta.Text = CStr(F.THETA)
        TXT_Bx.Text = CStr(F.Bx)
        TXT_By.Text = CStr(F.By)
        TXT_T.Text = CStr(F.T)
        TXT_L.Text = CStr(F.L)
        TXT_Dx.Text = CStr(F.Dx)
        TXT_Dy.Text = CStr(F.Dy)
        TXT_Dyw.Text = CStr(F.Dyw)
        TXT_nMin.Text = CStr(F.nMin)
        If F.IsCircular Then RB_Circ.Checked = True Else RB_Rect.Checked = True
        CHK_Surface.Checked = F.IsSurface
        Try
            CHK_Active.Checked = F.IsActive(StageCur)
            TXT_Z.Text = CStr(F.z(StageCur))
            TXT_P.Text = CStr(F.P(StageCur))
            TXT_Vx.Text = CStr(F.Vx(StageCur))
            TXT_Vy.Text = CStr(F.Vy(StageCur))
            TXT_Mx.Text = CStr(F.Mx(StageCur))
            TXT_My.Text = CStr(F.My(StageCur))
            CHK_PointLoad.Checked = F.TreatAsPointLoad(StageCur)
            CHK_Average.Checked = F.AverageLoad(StageCur)
        Catch ex As Exception
        End Try
        TXT_Z.Enabled = Not F.IsSurface
    End Sub

    ''' <summary>
    ''' Loads and options go to this stage, or to every stage with CHK_AllStages. A surface footing
    ''' takes its base elevation from the ground of each stage, as when it is placed.
    ''' </summary>
    Private Sub GetFooting(ByRef F As MOD_Footings.Footing)
        Dim i, n1, n2 As Integer
        Dim DS As MOD_DesignSections.DesignSection = DesignSections(nSectionCur)
        F.Name = TXT_Name.Text
        F.x = CDbl(TXT_X.Text)
        F.y = CDbl(TXT_Y.Text)
        F.THETA = CDbl(TXT_Theta.Text)
        F.Bx = CDbl(TXT_Bx.Text)
        F.By = CDbl(TXT_By.Text)
        F.T = CDbl(TXT_T.Text)
        F.L = CDbl(TXT_L.Text)
        F.Dx = CDbl(TXT_Dx.Text)
        F.Dy = CDbl(TXT_Dy.Text)
        F.Dyw = CDbl(TXT_Dyw.Text)
        F.nMin = CDbl(TXT_nMin.Text)
        F.IsCircular = RB_Circ.Checked
        F.IsRectangular = RB_Rect.Checked
        F.IsSurface = CHK_Surface.Checked
        F.IsActive(StageCur) = CHK_Active.Checked
        n1 = StageCur
        n2 = StageCur
        If CHK_AllStages.Checked Then
            n1 = 0
            n2 = F.P.GetUpperBound(0)
        End If
        For i = n1 To n2
            F.P(i) = CDbl(TXT_P.Text)
            F.Vx(i) = CDbl(TXT_Vx.Text)
            F.Vy(i) = CDbl(TXT_Vy.Text)
            F.Mx(i) = CDbl(TXT_Mx.Text)
            F.My(i) = CDbl(TXT_My.Text)
            F.TreatAsPointLoad(i) = CHK_PointLoad.Checked
            F.AverageLoad(i) = CHK_Average.Checked
        Next
        If F.IsSurface Then
            For i = 0 To Math.Min(F.z.GetUpperBound(0), DS.Stages.GetUpperBound(0))
                F.z(i) = Y_Surface(i, F.x, DS.Stages(i), DS.MyWall(0))
            Next
        Else
            F.z(StageCur) = CDbl(TXT_Z.Text)
        End If
    End Sub

    Private Sub CHK_Surface_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHK_Surface.CheckedChanged
        TXT_Z.Enabled = Not CHK_Surface.Checked
    End Sub

    Private Sub ValidateNumber(ByVal sender As Object)
        If sender.Text.Length = 0 Then Throw New Exception("This is a required field")
        Dim s As String = sender.Text
        Dim IsNum As Boolean = IsNumeric(s)
        If Not IsNum Then Throw New Exception("Enter a numeric value")
    End Sub

    ''' <summary>
    ''' Sizes and mesh steps must be greater than zero.
    ''' </summary>
    Private Sub ValidatePositiveNumber(ByVal sender As Object)
        ValidateNumber(sender)
        If CDbl(sender.Text) <= 0 Then Throw New Exception("Enter a positive value")
    End Sub

    Private Function NumberBoxes() As Object()
        Return New Object() {TXT_X, TXT_Y, TXT_Theta, TXT_Z, TXT_P, TXT_Vx, TXT_Vy, TXT_Mx, TXT_My}
    End Function

    Private Function PositiveBoxes() As Object()
        Return New Object() {TXT_Bx, TXT_By, TXT_T, TXT_L, TXT_Dx, TXT_Dy, TXT_Dyw, TXT_nMin}
    End Function

    Private Sub TXT_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_X.Validated, TXT_Y.Validated, TXT_Theta.Validated, TXT_Z.Validated, TXT_P.Validated, TXT_Vx.Validated, TXT_Vy.Validated, TXT_Mx.Validated, TXT_My.Validated,
        TXT_Bx.Validated, TXT_By.Validated, TXT_T.Validated, TXT_L.Validated, TXT_Dx.Validated, TXT_Dy.Validated, TXT_Dyw.Validated, TXT_nMin.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub

    Private Sub TXT_Number_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_X.Validating, TXT_Y.Validating, TXT_Theta.Validating, TXT_Z.Validating, TXT_P.Validating, TXT_Vx.Validating, TXT_Vy.Validating, TXT_Mx.Validating, TXT_My.Validating
        Try
            ValidateNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Positive_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Bx.Validating, TXT_By.Validating, TXT_T.Validating, TXT_L.Validating, TXT_Dx.Validating, TXT_Dy.Validating, TXT_Dyw.Validating, TXT_nMin.Validating
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub BTNOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        Dim B As Object = Nothing
        Try
            For Each B In NumberBoxes()
                ValidateNumber(B)
            Next
            For Each B In PositiveBoxes()
                ValidatePositiveNumber(B)
            Next
        Catch ex As Exception
            ErrorProvider1.SetError(B, ex.Message)
            Exit Sub
        End Try
        GetValues = True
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
