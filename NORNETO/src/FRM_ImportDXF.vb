''' <summary>
''' Asks where the wall goes on a ground surface imported from DXF. The result is read by the
''' caller from PlaceType, Xwall1 and Xwall2 and passed to AdjustStageSurfaces: -1 wall at the
''' left end (project to its right), 1 wall at the right end, 2 one wall at Xwall1, 3 two walls at
''' Xwall1 and Xwall2, 0 no reshaping. The work is done inside the constructor; Cancel gives 0.
''' </summary>
Public Class FRM_ImportDXF
    Public PlaceType As Integer = 0
    Public Xwall1 As Double
    Public Xwall2 As Double
    Dim Xmin1, Xmax1 As Double

    ''' <summary>
    ''' Builds the controls and adds them to the localization XML without showing the dialog.
    ''' </summary>
    Public Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)
        InitializeComponent()
        InitFormLocale()
        MOD_Localization.AddControlFormToXml(Me, xDoc, node)
    End Sub

    ''' <summary>
    ''' Xmin and Xmax are the horizontal extent of the imported ground line. UseRightXwall is
    ''' False when the ground rises toward the right; the wall is then proposed at the left end
    ''' instead of the right end.
    ''' </summary>
    Public Sub New(ByRef Xmin As Double, ByRef Xmax As Double, ByRef UseRightXwall As Boolean)
        InitializeComponent()
        InitFormLocale()
        Xmin1 = Math.Min(Xmin, Xmax)
        Xmax1 = Math.Max(Xmin, Xmax)
        LAB_U_X1.Text = GeneralInfo.UnitL
        LAB_U_X2.Text = GeneralInfo.UnitL
        LAB_Limits.Text = "Ground line from X = " & Xmin1 & " to " & Xmax1
        ' The positions start at one third and two thirds of the ground line.
        TXT_Xwall1.Text = CStr(Math.Round(Xmin1 + (Xmax1 - Xmin1) / 3, 3))
        TXT_Xwall2.Text = CStr(Math.Round(Xmin1 + 2 * (Xmax1 - Xmin1) / 3, 3))
        If UseRightXwall Then RB_LeftOnly.Checked = True Else RB_RightOnly.Checked = True
        EnableControls()
        ' Blocks until OK or Cancel hides the form.
        Me.ShowDialog()
        MyBase.Dispose()
    End Sub

    Private Sub EnableControls()
        TXT_Xwall1.Enabled = RB_OneWall.Checked Or RB_TwoWalls.Checked
        TXT_Xwall2.Enabled = RB_TwoWalls.Checked
    End Sub

    Private Sub RB_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB_RightOnly.CheckedChanged, RB_LeftOnly.CheckedChanged, RB_OneWall.CheckedChanged, RB_TwoWalls.CheckedChanged, RB_NoChange.CheckedChanged
        EnableControls()
    End Sub

    ''' <summary>A wall position must be a number on the ground line, inside its two ends.</summary>
    Private Sub ValidateWallX(ByVal sender As Object)
        If sender.Text.Length = 0 Then Throw New Exception("This is a required field")
        Dim s As String = sender.Text
        Dim IsNum As Boolean = IsNumeric(s)
        If Not IsNum Then Throw New Exception("Enter a numeric value")
        Dim X As Double = CDbl(s)
        If X <= Xmin1 Or X >= Xmax1 Then Throw New Exception("Enter a value between " & Xmin1 & " and " & Xmax1)
    End Sub

    Private Sub TXT_Xwall_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Xwall1.Validated, TXT_Xwall2.Validated
        ErrorProvider1.SetError(sender, "")
    End Sub

    Private Sub TXT_Xwall_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Xwall1.Validating, TXT_Xwall2.Validating
        Try
            ValidateWallX(sender)
        Catch ex As Exception
            e.Cancel = True
            ErrorProvider1.SetError(sender, ex.Message)
        End Try
    End Sub

    Private Sub BTNok_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNOk.Click
        Dim T As System.Windows.Forms.TextBox
        For Each T In New System.Windows.Forms.TextBox() {TXT_Xwall1, TXT_Xwall2}
            If T.Enabled Then
                Try
                    ValidateWallX(T)
                Catch ex As Exception
                    ErrorProvider1.SetError(T, ex.Message)
                    Exit Sub
                End Try
            End If
        Next
        If RB_RightOnly.Checked Then PlaceType = -1
        If RB_NoChange.Checked Then PlaceType = 0
        If RB_LeftOnly.Checked Then PlaceType = 1
        If RB_OneWall.Checked Then PlaceType = 2
        If RB_TwoWalls.Checked Then PlaceType = 3
        If TXT_Xwall1.Enabled Then Xwall1 = CDbl(TXT_Xwall1.Text)
        If TXT_Xwall2.Enabled Then Xwall2 = CDbl(TXT_Xwall2.Text)
        ' Setting DialogResult and hiding end ShowDialog, and control returns to the constructor.
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    Private Sub BTNcancel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTNCancel.Click
        PlaceType = 0
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub InitFormLocale()
        MOD_Localization.InitFormLocale(Me)
    End Sub
End Class
