''' <summary>
''' Adds or edits one soil change command of a design section (Soil_Changes): from stage nACT to
''' stage nFIN the parameter VAR (ModSoils.SOIL_PARAMETER_TYPE) of a soil type, or of one layer,
''' takes the value VAL on the sides given by TYPE (-1 upper, 0 both, 1 lower). The dialog runs
''' inside the constructor; the change is written only after OK (GetValues True).
''' </summary>
Public Class FRM_ChangeCommand
    ''' <summary>
    ''' Set True only by OK, after all boxes validated.
    ''' </summary>
    Public GetValues As Boolean = False
    Dim nSectionCur As Integer
    ''' <summary>
    ''' Change edited, or -1 while a new one is added.
    ''' </summary>
    Dim MyCindex As Integer = -1

    ''' <summary>
    ''' Builds the controls and adds them to the localization XML without showing the dialog.
    ''' </summary>
    Public Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)
        InitializeComponent()
        InitFormLocale()
        MOD_Localization.AddControlFormToXml(Me, xDoc, node)
    End Sub

    ''' <summary>
    ''' VAR -1 edits Soil_Changes(Index). Any other VAR adds a change of that parameter at stage
    ''' nStage; Index is then the soil preselected, or negative for the first soil.
    ''' </summary>
    Public Sub New(ByVal VAR As Integer, ByRef nSection As Integer, ByRef nStage As Integer, ByVal Index As Integer)
        Dim i As Integer
        Dim SL As MOD_PARATIE.SOIL_CHANGE
        InitializeComponent()
        InitFormLocale()
        nSectionCur = MOD_DesignSections.GetMyDSparent(DesignSections, nSection)
        Try
            For i = 0 To Soils.GetUpperBound(0)
                CBX_Soil.Items.Add(i & ": " & Soils(i).Name)
            Next
        Catch ex As Exception
        End Try
        For Each S As String In New String() {"Dry unit weight", "Buoyant unit weight", "Water unit weight", "Cohesion c'", "Friction angle",
                                               "Spring Ka", "Spring Kp", "Stiffness multiplier", "Undrained shear strength Su", "Undrained modulus Eu",
                                               "Kwu", "Drained behavior", "Undrained behavior", "Permeability kZ"}
            CBX_Var.Items.Add(S)
        Next

        If VAR = -1 Then
            MyCindex = Index
            SL = DesignSections(nSectionCur).Soil_Changes(MyCindex)
            Me.Text = Me.Text & ": " & CStr(MyCindex)
        Else
            ' A new change: from this stage to the last, on both sides.
            SL.VAR = Math.Max(VAR, 0)
            SL.Soil_Index = Math.Max(Index, 0)
            SL.nACT = nStage
            SL.nFIN = DesignSections(nSectionCur).Stages.GetUpperBound(0)
            SL.TYPE = 0
            SL.nLayer = 1
            Me.Text = "New " & Me.Text
        End If
        UpdateChangeForm(SL)

        ' Blocks until OK or Cancel hides the form. The change is written only after OK.
        Me.ShowDialog()
        If GetValues Then
            If MyCindex < 0 Then
                Try
                    MyCindex = DesignSections(nSectionCur).Soil_Changes.GetUpperBound(0) + 1
                Catch ex As Exception
                    MyCindex = 0
                End Try
                ReDim Preserve DesignSections(nSectionCur).Soil_Changes(MyCindex)
            End If
            GetChange(DesignSections(nSectionCur).Soil_Changes(MyCindex))
            Call ExamineAllLinks(nSectionCur, DesignSections)
        End If
        MyBase.Dispose()
    End Sub

    Private Sub UpdateChangeForm(ByRef SL As MOD_PARATIE.SOIL_CHANGE)
        Try
            CBX_Soil.SelectedIndex = SL.Soil_Index
        Catch ex As Exception
        End Try
        CHK_Layer.Checked = SL.IsAppliedToLayer
        TXT_Layer.Text = CStr(SL.nLayer)
        TXT_Layer.Enabled = SL.IsAppliedToLayer
        Try
            CBX_Var.SelectedIndex = SL.VAR
        Catch ex As Exception
            CBX_Var.SelectedIndex = 0
        End Try
        TXT_VAL.Text = CStr(SL.VAL)
        Select Case SL.TYPE
            Case -1
                RB_Upper.Checked = True
            Case 1
                RB_Lower.Checked = True
            Case Else
                RB_Both.Checked = True
        End Select
        TXT_nACT.Text = CStr(SL.nACT)
        TXT_nFIN.Text = CStr(SL.nFIN)
        UpdateValueUnit()
    End Sub

    Private Sub GetChange(ByRef SL As MOD_PARATIE.SOIL_CHANGE)
        SL.Soil_Index = CBX_Soil.SelectedIndex
        SL.IsAppliedToLayer = CHK_Layer.Checked
        If SL.IsAppliedToLayer Then SL.nLayer = CInt(TXT_Layer.Text)
        SL.VAR = CBX_Var.SelectedIndex
        SL.VAL = CDbl(TXT_VAL.Text)
        If RB_Upper.Checked Then
            SL.TYPE = -1
        ElseIf RB_Lower.Checked Then
            SL.TYPE = 1
        Else
            SL.TYPE = 0
        End If
        SL.nACT = CInt(TXT_nACT.Text)
        SL.nFIN = CInt(TXT_nFIN.Text)
    End Sub

    ''' <summary>
    ''' The unit of the value follows the parameter, as in the stage tree text. The drained and
    ''' undrained switches take no value.
    ''' </summary>
    Private Sub UpdateValueUnit()
        Dim U As String = ""
        Dim English As Boolean = (GeneralInfo.UnitSystem < 2)
        Select Case CBX_Var.SelectedIndex
            Case 0, 1, 2
                U = If(English, "pcf", GeneralInfo.UnitDS)
            Case 3, 8
                U = If(English, "psf", GeneralInfo.UnitC)
            Case 4
                U = "deg"
            Case 9
                U = If(English, "ksf", GeneralInfo.UnitS)
            Case 10
                U = If(English, "kcf", GeneralInfo.UnitS & "/m")
            Case 13
                U = If(English, "ft/sec", GeneralInfo.UnitL & "/sec")
        End Select
        LAB_UVAL.Text = U
        TXT_VAL.Enabled = Not (CBX_Var.SelectedIndex = 11 Or CBX_Var.SelectedIndex = 12)
    End Sub

    Private Sub CBX_Var_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CBX_Var.SelectedIndexChanged
        UpdateValueUnit()
    End Sub

    Private Sub CHK_Layer_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHK_Layer.CheckedChanged
        TXT_Layer.Enabled = CHK_Layer.Checked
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

    Private Sub ValidateLayer(ByVal sender As Object)
        ValidateNumber(sender)
        If CInt(sender.Text) < 1 Then Throw New Exception("Enter a layer number from 1")
    End Sub

    Private Sub TXT_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_VAL.Validated, TXT_Layer.Validated, TXT_nACT.Validated, TXT_nFIN.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub

    Private Sub TXT_VAL_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_VAL.Validating
        Try
            ValidateNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Layer_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Layer.Validating
        Try
            ValidateLayer(sender)
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Stage_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_nACT.Validating, TXT_nFIN.Validating
        Try
            ValidateStage(sender)
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub BTNOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        Dim B As Object = Nothing
        Try
            If CBX_Soil.SelectedIndex < 0 Then
                B = CBX_Soil
                Throw New Exception("Select a soil type")
            End If
            B = TXT_VAL : ValidateNumber(B)
            If CHK_Layer.Checked Then B = TXT_Layer : ValidateLayer(B)
            B = TXT_nACT : ValidateStage(B)
            B = TXT_nFIN : ValidateStage(B)
            If CInt(TXT_nFIN.Text) < CInt(TXT_nACT.Text) Then Throw New Exception("The last stage must not come before the first")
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
