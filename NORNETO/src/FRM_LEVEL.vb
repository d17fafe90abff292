''' <summary>
''' Sets a ground level of one design section through SetLevelSurface. MySide -1 sets the left
''' (retained side) surface, 1 the right (excavated side) surface, 0 both, and 2 moves the whole
''' model so that the top of the wall comes to the entered level. The work is done inside the
''' constructor, so the caller gets back a form that has already been disposed.
''' </summary>
Public Class FRM_LEVEL
    ''' <summary>
    ''' Set True only by OK.
    ''' </summary>
    Public GetValues As Boolean = False
    Dim nSectionCur As Integer
    Dim StageCur As Integer
    Dim MySide As Integer
    Dim nW1 As Integer

    ''' <summary>
    ''' Builds the controls and adds them to the localization XML without showing the dialog.
    ''' </summary>
    Public Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)
        InitializeComponent()
        InitFormLocale()
        MOD_Localization.AddControlFormToXml(Me, xDoc, node)
    End Sub

    ''' <summary>
    ''' MyN is the stage shown, Side the surface (-1, 1, 0 or 2 as SetLevelSurface takes it), nW
    ''' the wall (0 edits Stages, 1 edits StagesR) and nSection the design section.
    ''' </summary>
    Public Sub New(ByRef MyN As Integer, ByVal Side As Integer, ByRef nW As Integer, ByRef nSection As Integer)
        Dim n1, n2 As Integer
        InitializeComponent()
        InitFormLocale()
        nSectionCur = nSection
        StageCur = MyN
        MySide = Side
        nW1 = nW
        ' The second wall's stages exist only with a right wall; otherwise wall 0 is edited.
        If nW1 <> 1 Or DesignSections(nSectionCur).MyWall.GetUpperBound(0) < 1 Then nW1 = 0
        LAB_U_L.Text = DesignSections(nSectionCur).MyInfo.UnitL
        Me.Text = Me.Text & " Stage: " & StageCur
        TXT_Pr1.Text = CStr(StageCur)
        TXT_Pr2.Text = CStr(DesignSections(nSectionCur).Stages.GetUpperBound(0))
        RB_ThisStage.Checked = True
        TXT_Pr1.Enabled = False
        TXT_Pr2.Enabled = False
        UpdateMyLevelForm(DesignSections(nSectionCur))
        ' Blocks until OK or Cancel hides the form. Values are written back only after OK.
        Me.ShowDialog()
        If GetValues Then
            n1 = StageCur
            n2 = StageCur
            If RB_AllStages.Checked Then
                n1 = 0
                n2 = DesignSections(nSectionCur).Stages.GetUpperBound(0)
            End If
            If RB_FromTo.Checked Then
                n1 = CInt(TXT_Pr1.Text)
                n2 = CInt(TXT_Pr2.Text)
            End If
            ' Moving the whole model applies to every stage.
            If MySide = 2 Then
                n1 = 0
                n2 = DesignSections(nSectionCur).Stages.GetUpperBound(0)
            End If
            Dim MyEL As Double = CDbl(TXT_EL.Text)
            SetLevelSurface(MyEL, MySide, DesignSections(nSectionCur), nW1, n1, n2)
            DesignSections(nSectionCur).IsCalculated = False
            MOD_DesignSections.ExamineAllLinks(nSectionCur, DesignSections)
        End If
        MyBase.Dispose()
    End Sub

    ''' <summary>Shows the level the chosen side has now at the first point of the stage.</summary>
    Private Sub UpdateMyLevelForm(ByRef DS As MOD_DesignSections.DesignSection)
        Dim ST As ModMain.Stage
        If nW1 = 1 Then ST = DS.StagesR(StageCur) Else ST = DS.Stages(StageCur)
        Select Case MySide
            Case -1
                LAB_Side.Text = "Left (retained side) ground surface"
                TXT_EL.Text = CStr(ST.SurfaceL(0).Y)
            Case 1
                LAB_Side.Text = "Right (excavated side) ground surface"
                TXT_EL.Text = CStr(ST.SurfaceR(0).Y)
            Case 0
                LAB_Side.Text = "Left and right ground surfaces"
                TXT_EL.Text = CStr(ST.SurfaceL(0).Y)
            Case 2
                ' The model moves by the difference between this level and the wall top.
                LAB_Side.Text = "Wall top elevation (moves the whole model)"
                TXT_EL.Text = CStr(DS.MyWall(nW1).Top)
                GRB_Stages.Enabled = False
                RB_AllStages.Checked = True
        End Select
    End Sub

    Private Sub ValidateNumber(ByVal sender As Object)
        If sender.Text.Length = 0 Then Throw New Exception("This is a required field")
        Dim s As String = sender.Text
        Dim IsNum As Boolean = IsNumeric(s)
        If Not IsNum Then Throw New Exception("Enter a numeric value")
    End Sub

    Private Sub ValidateStage(ByVal sender As Object)
        ValidateNumber(sender)
        Dim N As Integer = CInt(sender.Text)
        Dim Nmax As Integer = DesignSections(nSectionCur).Stages.GetUpperBound(0)
        If N < 0 Or N > Nmax Then Throw New Exception("Enter a stage between 0 and " & Nmax)
    End Sub

    Private Sub TXT_EL_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_EL.Validated, TXT_Pr1.Validated, TXT_Pr2.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub

    Private Sub TXT_EL_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_EL.Validating
        Try
            ValidateNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Pr_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Pr1.Validating, TXT_Pr2.Validating
        Try
            ValidateStage(sender)
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub BTNok_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        Try
            ValidateNumber(TXT_EL)
        Catch ex As Exception
            ErrorProvider1.SetError(TXT_EL, ex.Message)
            Exit Sub
        End Try
        If RB_FromTo.Checked Then
            Try
                ValidateStage(TXT_Pr1)
                ValidateStage(TXT_Pr2)
                If CInt(TXT_Pr2.Text) < CInt(TXT_Pr1.Text) Then Throw New Exception("The last stage must not come before the first")
            Catch ex As Exception
                ErrorProvider1.SetError(TXT_Pr2, ex.Message)
                Exit Sub
            End Try
        End If
        GetValues = True
        ' Setting DialogResult and hiding end ShowDialog, and control returns to the constructor.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub BTNcancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub RB_FromTo_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB_FromTo.CheckedChanged
        TXT_Pr1.Enabled = RB_FromTo.Checked
        TXT_Pr2.Enabled = RB_FromTo.Checked
    End Sub

    Private Sub InitFormLocale()
        MOD_Localization.InitFormLocale(Me)
    End Sub
End Class
