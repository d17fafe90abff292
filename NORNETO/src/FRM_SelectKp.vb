''' <summary>
''' Estimate of the passive earth pressure coefficient Kp of a soil by Rankine, Coulomb,
''' Caquot-Kerisel and Lancellotta, from the soil friction angle, the wall friction, the surface
''' and wall angles and the seismic coefficients. The user picks one; OK returns it.
''' </summary>
Public Class FRM_SelectKp

    Private GetValsB As Boolean = False
    Private IsUpdating As Boolean = False
    ''' <summary>
    ''' Kp of each method in the order of the radio buttons: Rankine, Coulomb, Caquot-Kerisel,
    ''' Lancellotta.
    ''' </summary>
    Private KpValues(3) As Double

    Public Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement)
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()
        AddControlFormToXml(Me, xDoc, node)

    End Sub

    ''' <summary>
    ''' FR soil friction angle and DFR wall friction angle in degrees; Kp receives the selected
    ''' coefficient on OK. ToHorizontal 1 starts with the horizontal component checked. Kh and Ky are
    ''' the horizontal and vertical seismic coefficients (magnitudes). The dialog is shown modally;
    ''' on OK FR, DFR, Kh and Ky take the values used, on Cancel all arguments stay as they were.
    ''' </summary>
    Public Sub New(ByRef FR As Double, ByRef DFR As Double, ByRef Kp As Double, ByVal ToHorizontal As Integer, ByRef Kh As Double, ByRef Ky As Double)
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()

        IsUpdating = True
        TXT_FR.Text = FR
        TXT_DFR.Text = DFR
        TXT_Asur.Text = 0
        TXT_Awall.Text = 90
        TXT_Kh.Text = Kh
        TXT_Kv.Text = Ky
        CHK_Horizontal.Checked = (ToHorizontal = 1)
        ' With earthquake accelerations the seismic Lancellotta value is offered first, otherwise
        ' the Caquot-Kerisel value.
        If Kh <> 0 Or Ky <> 0 Then
            RAD_Lancellotta.Checked = True
        Else
            RAD_Caquot.Checked = True
        End If
        IsUpdating = False
        Calculate()

        ShowDialog()

        If GetValsB Then
            FR = CDbl(TXT_FR.Text)
            DFR = CDbl(TXT_DFR.Text)
            Kh = CDbl(TXT_Kh.Text)
            Ky = CDbl(TXT_Kv.Text)
            Kp = KpValues(SelectedMethod())
        End If
    End Sub

    Private Function SelectedMethod() As Integer
        If RAD_Rankine.Checked Then Return 0
        If RAD_Coulomb.Checked Then Return 1
        If RAD_Caquot.Checked Then Return 2
        Return 3
    End Function

    ''' <summary>
    ''' Recomputes every method from the boxes; a box that does not parse leaves the values as they
    ''' were.
    ''' </summary>
    Private Sub Calculate()
        If IsUpdating Then Exit Sub
        Dim FR, DFR, Asur, Awall, Ax, Ay As Double
        Dim ToH As Boolean = CHK_Horizontal.Checked
        Try
            FR = CDbl(TXT_FR.Text)
            DFR = CDbl(TXT_DFR.Text)
            Asur = CDbl(TXT_Asur.Text)
            Awall = CDbl(TXT_Awall.Text)
            Ax = CDbl(TXT_Kh.Text)
            Ay = CDbl(TXT_Kv.Text)
        Catch ex As Exception
            Exit Sub
        End Try

        Try
            KpValues(0) = Rankine_Kp(FR)
        Catch ex As Exception
            KpValues(0) = 0
        End Try
        Try
            KpValues(1) = Coulomb_Kp(FR, Asur, Awall, DFR, False, ToH, Ax, Ay)
        Catch ex As Exception
            KpValues(1) = 0
        End Try
        Try
            KpValues(2) = Caquot_Kp(FR, DFR, Asur, False, ToH)
        Catch ex As Exception
            KpValues(2) = 0
        End Try
        Try
            KpValues(3) = Lancellota_Kp(FR, Asur, DFR, False, ToH, Ax, Ay)
        Catch ex As Exception
            KpValues(3) = 0
        End Try

        RAD_Rankine.Text = "Rankine: Kp = " & Math.Round(KpValues(0), 3)
        RAD_Coulomb.Text = "Coulomb: Kp = " & Math.Round(KpValues(1), 3)
        RAD_Caquot.Text = "Caquot-Kerisel (vertical wall): Kp = " & Math.Round(KpValues(2), 3)
        RAD_Lancellotta.Text = "Lancellotta: Kp = " & Math.Round(KpValues(3), 3)
    End Sub

    Private Sub CHK_Horizontal_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHK_Horizontal.CheckedChanged
        Calculate()
    End Sub

#Region "Validation"
    Private Sub ValidatePositiveNumber(ByVal sender As Object)
        If sender.Text.Length = 0 Then
            Throw New Exception("This is a required field")
        End If
        Dim tmp_string As String = sender.Text
        If IsNumeric(tmp_string) = False Then
            Throw New Exception("Enter a numeric value")
        End If
        If CDbl(tmp_string) < 0 Then
            Throw New Exception("Enter a positive value")
        End If
    End Sub

    Private Sub ValidateNumber(ByVal sender As Object)
        If sender.Text.Length = 0 Then
            sender.Text = "0"
        Else
            Dim tmp_string As String = sender.Text
            If IsNumeric(tmp_string) = False Then
                Throw New Exception("Enter a numeric value")
            End If
        End If
    End Sub

    Private Sub TXT_Positive_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_FR.Validating, TXT_DFR.Validating, TXT_Awall.Validating, TXT_Kh.Validating, TXT_Kv.Validating
        Try
            ValidatePositiveNumber(sender)
            ' The friction angle must stay below 90 degrees for any coefficient to exist, and the
            ' wall angle must lie between 0 and 180.
            If sender Is TXT_FR AndAlso CDbl(sender.Text) >= 90 Then Throw New Exception("Enter an angle below 90 degrees")
            If sender Is TXT_Awall AndAlso (CDbl(sender.Text) <= 0 Or CDbl(sender.Text) >= 180) Then Throw New Exception("Enter an angle between 0 and 180 degrees")
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Asur_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Asur.Validating
        Try
            ValidateNumber(sender)
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_FR.Validated, TXT_DFR.Validated, TXT_Asur.Validated, TXT_Awall.Validated, TXT_Kh.Validated, TXT_Kv.Validated
        ErrorProvider1.SetError(sender, "")
        Calculate()
    End Sub
#End Region

    Private Sub BTNOk_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        If Not Me.ValidateChildren() Then Exit Sub
        Calculate()
        GetValsB = True
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub BTNCancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNCancel.Click
        GetValsB = False
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub InitFormLocale()
        MOD_Localization.InitFormLocale(Me)
    End Sub

End Class
