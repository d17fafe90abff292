''' <summary>
''' Edits the soil types of the project (MODsoils.Soils, used from index 1). The caller shows the
''' form with ShowDialog. The soils are edited in a copy, and OK writes the copy back to
''' MODsoils.Soils and Nsoils; Cancel leaves the project unchanged.
''' </summary>
Public Class SoilData
    ''' <summary>
    ''' Set True only by OK, and only after the reset prompt is accepted when results exist.
    ''' </summary>
    Public GetValues As Boolean = False
    Dim nSectionCur As Integer
    Dim nSoilCur As Integer
    ''' <summary>Working copy of MODsoils.Soils; written back by OK.</summary>
    Dim tempSoils() As MODsoils.Soil
    ''' <summary>True while the boxes are being filled, so list changes do not read them back.</summary>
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
    ''' nSection is the design section whose units are shown and whose results are reset by OK;
    ''' nSoil is the soil shown first (1-based, as in the project tree). With OnlyThisSoil (the
    ''' warnings' actions) the list is locked to that soil and no soil can be added.
    ''' </summary>
    Public Sub New(ByRef nSection As Integer, ByRef nSoil As Integer, ByVal OnlyThisSoil As Boolean)
        InitializeComponent()
        InitFormLocale()
        nSectionCur = nSection
        If nSectionCur < 0 Or nSectionCur > DesignSections.GetUpperBound(0) Then nSectionCur = 0
        UpdateMyUnits(DesignSections(nSectionCur).MyInfo)
        tempSoils = CType(MODsoils.Soils.Clone(), MODsoils.Soil())
        ' Soil 0 is not edited; with only soil 0 present the first soil is added here.
        If tempSoils.GetUpperBound(0) < 1 Then ReDim Preserve tempSoils(1)
        nSoilCur = Math.Max(1, Math.Min(nSoil, tempSoils.GetUpperBound(0)))
        Update_LST_Soils()
        LST_Soils.Enabled = Not OnlyThisSoil
        BTN_Add.Enabled = Not OnlyThisSoil
        LST_Soils.SelectedIndex = nSoilCur - 1
        UpdateSoilForm(tempSoils(nSoilCur))
    End Sub

    Private Sub Update_LST_Soils()
        Dim i As Integer
        Filling = True
        LST_Soils.Items.Clear()
        For i = 1 To tempSoils.GetUpperBound(0)
            LST_Soils.Items.Add(CStr(i) & ": " & tempSoils(i).Name)
        Next
        Filling = False
    End Sub

    Private Sub UpdateMyUnits(ByVal MyI As MODprojectInfo.ProjectInformation)
        LAB_U_gt.Text = MyI.UnitDS
        LAB_U_gd.Text = MyI.UnitDS
        LAB_U_c.Text = MyI.UnitC
        LAB_U_Su.Text = MyI.UnitC
        LAB_U_E.Text = MyI.UnitS
        LAB_U_Eur.Text = MyI.UnitS
        LAB_U_Kx.Text = MyI.UnitL
        LAB_U_Kz.Text = MyI.UnitL
    End Sub

    Private Sub UpdateSoilForm(ByRef S As MODsoils.Soil)
        Filling = True
        TXT_Name.Text = S.Name
        TXT_Description.Text = S.Description
        ' A soil with no type flag set shows as sand, the type the solvers assume by default.
        RB_Sand.Checked = True
        If S.IsClay Then RB_Clay.Checked = True
        If S.IsSilt Then RB_Silt.Checked = True
        If S.IsRock Then RB_Rock.Checked = True
        If S.IsUndrained Then RB_Undrained.Checked = True Else RB_Drained.Checked = True
        TXT_gt.Text = CStr(S.gt)
        TXT_gd.Text = CStr(S.gd)
        TXT_FR.Text = CStr(S.FR)
        TXT_c.Text = CStr(S.c)
        TXT_Su.Text = CStr(S.Su)
        TXT_FRcv.Text = CStr(S.FRcv)
        TXT_FRpeak.Text = CStr(S.FRpeak)
        TXT_E.Text = CStr(S.E)
        TXT_Eur.Text = CStr(S.Eur)
        TXT_v.Text = CStr(S.v)
        TXT_Kx.Text = CStr(S.Kx)
        TXT_Kz.Text = CStr(S.Kz)
        TXT_KaP.Text = CStr(S.KaP)
        TXT_KaCV.Text = CStr(S.KaCV)
        TXT_KpP.Text = CStr(S.KpP)
        TXT_KpCV.Text = CStr(S.KpCV)
        TXT_KoNC.Text = CStr(S.KoNC)
        TXT_nOCR.Text = CStr(S.nOCR)
        GRB_General.Text = "Soil " & CStr(nSoilCur)
        Filling = False
    End Sub

    ''' <summary>
    ''' Reads the boxes into S. Only the fields shown are changed; the others keep their values.
    ''' </summary>
    Private Sub GetSoil(ByRef S As MODsoils.Soil)
        S.Name = TXT_Name.Text
        S.Description = TXT_Description.Text
        S.IsSand = RB_Sand.Checked
        S.IsClay = RB_Clay.Checked
        S.IsSilt = RB_Silt.Checked
        S.IsRock = RB_Rock.Checked
        S.IsDrained = RB_Drained.Checked
        S.IsUndrained = RB_Undrained.Checked
        S.gt = CDbl(TXT_gt.Text)
        S.gd = CDbl(TXT_gd.Text)
        S.FR = CDbl(TXT_FR.Text)
        S.c = CDbl(TXT_c.Text)
        S.Su = CDbl(TXT_Su.Text)
        S.FRcv = CDbl(TXT_FRcv.Text)
        S.FRpeak = CDbl(TXT_FRpeak.Text)
        S.E = CDbl(TXT_E.Text)
        S.Eur = CDbl(TXT_Eur.Text)
        S.v = CDbl(TXT_v.Text)
        S.Kx = CDbl(TXT_Kx.Text)
        S.Kz = CDbl(TXT_Kz.Text)
        S.KaP = CDbl(TXT_KaP.Text)
        S.KaCV = CDbl(TXT_KaCV.Text)
        S.KpP = CDbl(TXT_KpP.Text)
        S.KpCV = CDbl(TXT_KpCV.Text)
        S.KoNC = CDbl(TXT_KoNC.Text)
        S.nOCR = CDbl(TXT_nOCR.Text)
    End Sub

    ''' <summary>
    ''' True when every number box holds a number that passes its check; the first failing box
    ''' gets the error mark.
    ''' </summary>
    Private Function AllValuesValid() As Boolean
        Dim T As System.Windows.Forms.TextBox
        For Each T In New System.Windows.Forms.TextBox() {TXT_gt, TXT_gd, TXT_FR, TXT_c, TXT_Su, TXT_FRcv, TXT_FRpeak, TXT_E, TXT_Eur, TXT_v, TXT_Kx, TXT_Kz, TXT_KaP, TXT_KaCV, TXT_KpP, TXT_KpCV, TXT_KoNC, TXT_nOCR}
            Try
                ValidatePositiveNumber(T)
                If T Is TXT_FR Or T Is TXT_FRcv Or T Is TXT_FRpeak Then ValidateAngle(T)
                If T Is TXT_v Then ValidatePoisson(T)
            Catch ex As Exception
                ErrorProvider1.SetError(T, ex.Message)
                Return False
            End Try
        Next
        Return True
    End Function

    Private Sub ValidatePositiveNumber(ByVal sender As Object)
        If sender.Text.Length = 0 Then Throw New Exception("This is a required field")
        Dim s As String = sender.Text
        Dim IsNum As Boolean = IsNumeric(s)
        If Not IsNum Then Throw New Exception("Enter a numeric value")
        If CDbl(s) < 0 Then Throw New Exception("Enter a positive value")
    End Sub

    Private Sub ValidateAngle(ByVal sender As Object)
        If CDbl(sender.Text) >= 90 Then Throw New Exception("Enter an angle smaller than 90 degrees")
    End Sub

    Private Sub ValidatePoisson(ByVal sender As Object)
        If CDbl(sender.Text) >= 0.5 Then Throw New Exception("Enter a value smaller than 0.5")
    End Sub

    Private Sub TXT_Numbers_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_gt.Validated, TXT_gd.Validated, TXT_FR.Validated, TXT_c.Validated, TXT_Su.Validated, TXT_FRcv.Validated, TXT_FRpeak.Validated, TXT_E.Validated, TXT_Eur.Validated, TXT_v.Validated, TXT_Kx.Validated, TXT_Kz.Validated, TXT_KaP.Validated, TXT_KaCV.Validated, TXT_KpP.Validated, TXT_KpCV.Validated, TXT_KoNC.Validated, TXT_nOCR.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub

    Private Sub TXT_Numbers_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_gt.Validating, TXT_gd.Validating, TXT_c.Validating, TXT_Su.Validating, TXT_E.Validating, TXT_Eur.Validating, TXT_Kx.Validating, TXT_Kz.Validating, TXT_KaP.Validating, TXT_KaCV.Validating, TXT_KpP.Validating, TXT_KpCV.Validating, TXT_KoNC.Validating, TXT_nOCR.Validating
        Try
            ValidatePositiveNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Angles_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_FR.Validating, TXT_FRcv.Validating, TXT_FRpeak.Validating
        Try
            ValidatePositiveNumber(sender)
            ValidateAngle(sender)
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_v_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_v.Validating
        Try
            ValidatePositiveNumber(sender)
            ValidatePoisson(sender)
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub LST_Soils_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles LST_Soils.SelectedIndexChanged
        If Filling Then Exit Sub
        Dim N As Integer = LST_Soils.SelectedIndex + 1
        If N < 1 Or N = nSoilCur Then Exit Sub
        ' The shown soil is kept before another is shown; with a bad value the list stays on it.
        If Not AllValuesValid() Then
            Filling = True
            LST_Soils.SelectedIndex = nSoilCur - 1
            Filling = False
            Exit Sub
        End If
        GetSoil(tempSoils(nSoilCur))
        Filling = True
        LST_Soils.Items(nSoilCur - 1) = CStr(nSoilCur) & ": " & tempSoils(nSoilCur).Name
        Filling = False
        nSoilCur = N
        UpdateSoilForm(tempSoils(nSoilCur))
    End Sub

    Private Sub BTN_Add_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTN_Add.Click
        If Not AllValuesValid() Then Exit Sub
        GetSoil(tempSoils(nSoilCur))
        ' The new soil starts as a copy of the shown one, under a new name.
        Dim N As Integer = tempSoils.GetUpperBound(0) + 1
        ReDim Preserve tempSoils(N)
        tempSoils(N) = tempSoils(nSoilCur)
        tempSoils(N).Name = "S" & CStr(N)
        nSoilCur = N
        Update_LST_Soils()
        Filling = True
        LST_Soils.SelectedIndex = nSoilCur - 1
        Filling = False
        UpdateSoilForm(tempSoils(nSoilCur))
    End Sub

    Private Sub BTNok_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        If Not AllValuesValid() Then Exit Sub
        GetSoil(tempSoils(nSoilCur))
        ' Confirming clears the section's results flag. Cancelling at the prompt closes the
        ' dialog with nothing applied.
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
        If GetValues Then
            MODsoils.Soils = tempSoils
            MODsoils.Nsoils = tempSoils.GetUpperBound(0)
        End If
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub BTNcancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNCancel.Click
        ' GetValues stays False, so nothing is written back.
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub InitFormLocale()
        MOD_Localization.InitFormLocale(Me)
    End Sub
End Class
