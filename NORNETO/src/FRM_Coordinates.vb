''' <summary>
''' Edits one point (X, Z) inside the limits of the design section. The work is done inside the
''' constructor: after OK the new values are written into the ByRef X and Z the caller passed
''' (a surface or line point), and the form is disposed.
''' </summary>
Public Class FRM_Coordinates
    ''' <summary>
    ''' Set True only by OK.
    ''' </summary>
    Public GetValues As Boolean = False
    Dim Xmin1, Xmax1, Zmin1, Zmax1 As Double

    ''' <summary>
    ''' Builds the controls and adds them to the localization XML without showing the dialog.
    ''' </summary>
    Public Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)
        InitializeComponent()
        InitFormLocale()
        MOD_Localization.AddControlFormToXml(Me, xDoc, node)
    End Sub

    ''' <summary>
    ''' X and Z are the point; EnableX and EnableZ say which of them may change (a point at the
    ''' section's edge keeps its X); Xmin to Xmax and Zmin to Zmax bound the new values; nDS is the
    ''' design section whose units are shown.
    ''' </summary>
    Public Sub New(ByRef X As Double, ByRef Z As Double, ByRef EnableX As Boolean, ByVal EnableZ As Boolean, ByRef Xmin As Double, ByRef Xmax As Double, ByRef Zmin As Double, ByRef Zmax As Double, ByRef nDS As Integer)
        InitializeComponent()
        InitFormLocale()
        Xmin1 = Math.Min(Xmin, Xmax)
        Xmax1 = Math.Max(Xmin, Xmax)
        Zmin1 = Math.Min(Zmin, Zmax)
        Zmax1 = Math.Max(Zmin, Zmax)
        Dim nS As Integer = nDS
        If nS < 0 Or nS > DesignSections.GetUpperBound(0) Then nS = 0
        LAB_U_X.Text = DesignSections(nS).MyInfo.UnitL
        LAB_U_Z.Text = DesignSections(nS).MyInfo.UnitL
        LAB_Limits.Text = "X from " & Xmin1 & " to " & Xmax1 & vbCrLf & "Z from " & Zmin1 & " to " & Zmax1
        TXT_X.Text = CStr(X)
        TXT_Z.Text = CStr(Z)
        TXT_X.Enabled = EnableX
        TXT_Z.Enabled = EnableZ
        ' Blocks until OK or Cancel hides the form. Values are written back only after OK.
        Me.ShowDialog()
        If GetValues Then
            If EnableX Then X = CDbl(TXT_X.Text)
            If EnableZ Then Z = CDbl(TXT_Z.Text)
        End If
        MyBase.Dispose()
    End Sub

    Private Sub ValidateInRange(ByVal sender As Object, ByVal Vmin As Double, ByVal Vmax As Double)
        If sender.Text.Length = 0 Then Throw New Exception("This is a required field")
        Dim s As String = sender.Text
        Dim IsNum As Boolean = IsNumeric(s)
        If Not IsNum Then Throw New Exception("Enter a numeric value")
        Dim V As Double = CDbl(s)
        If V < Vmin Or V > Vmax Then Throw New Exception("Enter a value between " & Vmin & " and " & Vmax)
    End Sub

    Private Sub TXT_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_X.Validated, TXT_Z.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub

    Private Sub TXT_X_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_X.Validating
        Try
            ValidateInRange(sender, Xmin1, Xmax1)
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub TXT_Z_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Z.Validating
        Try
            ValidateInRange(sender, Zmin1, Zmax1)
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub BTNok_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        Try
            If TXT_X.Enabled Then ValidateInRange(TXT_X, Xmin1, Xmax1)
        Catch ex As Exception
            ErrorProvider1.SetError(TXT_X, ex.Message)
            Exit Sub
        End Try
        Try
            If TXT_Z.Enabled Then ValidateInRange(TXT_Z, Zmin1, Zmax1)
        Catch ex As Exception
            ErrorProvider1.SetError(TXT_Z, ex.Message)
            Exit Sub
        End Try
        GetValues = True
        ' Setting DialogResult and hiding end ShowDialog, and control returns to the constructor.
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
