''' <summary>
''' Estimate of the active earth pressure coefficient Ka of a soil by Rankine, Coulomb and
''' Mononobe-Okabe, from the soil friction angle, the wall friction, the surface and wall angles and
''' the seismic coefficients, with the cohesion term 2 c SQRT(Ka) of the selected value. The user
''' picks one; OK returns it.
''' </summary>
Public Class FRM_SelectKa

    Private GetValsB As Boolean = False
    Private IsUpdating As Boolean = False
    ''' <summary>
    ''' Ka of each method in the order of the radio buttons: Rankine, Coulomb, Mononobe-Okabe.
    ''' </summary>
    Private KaValues(2) As Double

    Public Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement)
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()
        AddControlFormToXml(Me, xDoc, node)

    End Sub

    ''' <summary>
    ''' FR soil friction angle and DFR wall friction angle in degrees; Ka receives the selected
    ''' coefficient on OK. ToHorizontal 1 starts with the horizontal component checked. Kh and Ky are
    ''' the horizontal and vertical seismic coefficients (magnitudes), C the soil cohesion in the
    ''' project's cohesion unit. nMethod is the method selected first (0 Rankine, 1 Coulomb,
    ''' 2 Mononobe-Okabe). The dialog is shown modally; on OK FR, DFR, Kh, Ky and C take the values
    ''' used, on Cancel all arguments stay as they were.
    ''' </summary>
    Public Sub New(ByRef FR As Double, ByRef DFR As Double, ByRef Ka As Double, ByVal ToHorizontal As Integer, ByRef Kh As Double, ByRef Ky As Double, ByRef C As Double, ByVal nMethod As Integer)
        ' This call is required by the designer.
        InitializeComponent()
        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()

        IsUpdating = True
        Try
            TXT_C.LabelText = TXT_C.LabelText & " (" & GeneralInfo.UnitC & ")"
        Catch ex As Exception
        End Try
        TXT_FR.Text = FR
        TXT_DFR.Text = DFR
        TXT_Asur.Text = 0
        TXT_Awall.Text = 90
        TXT_C.Text = C
        TXT_Kh.Text = Kh
        TXT_Kv.Text = Ky
        CHK_Horizontal.Checked = (ToHorizontal = 1)
        Select Case nMethod
            Case 0
                RAD_Rankine.Checked = True
            Case 2
                RAD_Mononobe.Checked = True
            Case Else
                RAD_Coulomb.Checked = True
        End Select
        IsUpdating = False
        Calculate()

        ShowDialog()

        If GetValsB Then
            FR = CDbl(TXT_FR.Text)
            DFR = CDbl(TXT_DFR.Text)
            Kh = CDbl(TXT_Kh.Text)
            Ky = CDbl(TXT_Kv.Text)
            C = CDbl(TXT_C.Text)
            Ka = KaValues(SelectedMethod())
        End If
    End Sub

    Private Function SelectedMethod() As Integer
        If RAD_Rankine.Checked Then Return 0
        If RAD_Coulomb.Checked Then Return 1
        Return 2
    End Function

    ''' <summary>
    ''' Recomputes every method from the boxes; a box that does not parse leaves the values as they
    ''' were.
    ''' </summary>
    Private Sub Calculate()
        If IsUpdating Then Exit Sub
        Dim FR, DFR, Asur, Awall, Ax, Ay, C As Double
        Dim ToH As Boolean = CHK_Horizontal.Checked
        Try
            FR = CDbl(TXT_FR.Text)
            DFR = CDbl(TXT_DFR.Text)
            Asur = CDbl(TXT_Asur.Text)
            Awall = CDbl(TXT_Awall.Text)
            Ax = CDbl(TXT_Kh.Text)
            Ay = CDbl(TXT_Kv.Text)
            C = CDbl(TXT_C.Text)
        Catch ex As Exception
            Exit Sub
        End Try

        Try
            KaValues(0) = Rankine_Ka(FR)
        Catch ex As Exception
            KaValues(0) = 0
        End Try
        Try
            KaValues(1) = Coulomb_Ka(FR, Awall, Asur, DFR, False, ToH)
        Catch ex As Exception
            KaValues(1) = 0
        End Try
        Try
            ' Soil above the water table: the unit weights do not enter.
            Dim IsValid As Boolean
            KaValues(2) = Mononobe_Kae(Ax, Ay, False, False, 0.0#, 0.0#, 0.0#, Awall, FR, DFR, Asur, False, ToH, IsValid)
        Catch ex As Exception
            KaValues(2) = 0
        End Try

        RAD_Rankine.Text = "Rankine: Ka = " & Math.Round(KaValues(0), 3)
        RAD_Coulomb.Text = "Coulomb: Ka = " & Math.Round(KaValues(1), 3)
        RAD_Mononobe.Text = "Mononobe-Okabe (seismic): Ka = " & Math.Round(KaValues(2), 3)
        ShowCohesionTerm(C)
    End Sub

    ''' <summary>
    ''' Cohesion reduces the active pressure by 2 c SQRT(Ka) of the selected coefficient.
    ''' </summary>
    Private Sub ShowCohesionTerm(ByVal C As Double)
        Dim K As Double = KaValues(SelectedMethod())
        Dim U As String = ""
        Try
            U = GeneralInfo.UnitC
        Catch ex As Exception
        End Try
        If K >= 0 Then
            LAB_Cohesion.Text = "Cohesion term 2 c SQRT(Ka) = " & Math.Round(2.0# * C * Math.Sqrt(K), 3) & " " & U
        Else
            LAB_Cohesion.Text = "Cohesion term 2 c SQRT(Ka) = -"
        End If
    End Sub

    Private Sub CHK_Horizontal_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHK_Horizontal.CheckedChanged, RAD_Rankine.CheckedChanged, RAD_Coulomb.CheckedChanged, RAD_Mononobe.CheckedChanged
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

    Private Sub TXT_Positive_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_FR.Validating, TXT_DFR.Validating, TXT_Awall.Validating, TXT_C.Validating, TXT_Kh.Validating, TXT_Kv.Validating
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

    Private Sub TXT_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_FR.Validated, TXT_DFR.Validated, TXT_Asur.Validated, TXT_Awall.Validated, TXT_C.Validated, TXT_Kh.Validated, TXT_Kv.Validated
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
