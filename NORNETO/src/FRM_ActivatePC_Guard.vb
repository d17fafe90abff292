''' <summary>
''' PC activation dialog of the licence gate, shown when no USB key was found or the check
''' failed. It shows the licence status and lets the user check again (e.g. after plugging in
''' the key). VALlicensed is True only when a check made here grants the licence. The dialog is
''' modal and runs inside the constructor; callers read VALlicensed after New.
''' </summary>
Public Class FRM_ActivatePC_Guard

    Private _licensed As Boolean = False

    ''' <summary>True when the licence was confirmed while the dialog was open.</summary>
    Public ReadOnly Property VALlicensed As Boolean
        Get
            Return _licensed
        End Get
    End Property

    Public Sub New()
        InitializeComponent()
        Dim s As String = GeneralLicStatus
        If s Is Nothing OrElse s = "" Then s = "License not found."
        TXT_Status.Text = s
        Me.ShowDialog()
    End Sub

    Private Sub BTN_CheckAgain_Click(sender As Object, e As EventArgs) Handles BTN_CheckAgain.Click
        Dim msg As String = ""
        _licensed = CheckSoilSpecial(msg)
        TXT_Status.Text = GeneralLicStatus
        If _licensed Then Me.Close()
    End Sub

    Private Sub BTN_Close_Click(sender As Object, e As EventArgs) Handles BTN_Close.Click
        Me.Close()
    End Sub

End Class
