Public NotInheritable Class SplashScreen2

    ''' <summary>
    ''' The form shows itself as soon as it is constructed.
    ''' </summary>
    Public Sub New()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        Me.Show()

    End Sub

    ''' <summary>
    ''' Version.Text starts as the format "Version {0}.{1:00}", so the minor number is padded:
    ''' version 3.5 shows as "Version 3.05".
    ''' </summary>
    Private Sub SplashScreen2_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        ' Set up the dialog text at runtime according to the application's assembly information.  
        Version.Text = System.String.Format(Version.Text, My.Application.Info.Version.Major, My.Application.Info.Version.Minor)
        'Copyright
        Copyright.Text = My.Application.Info.Copyright
    End Sub

    Private Sub LoseFocus(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.LostFocus
        Try
            Me.Hide()
        Catch ex As Exception

        End Try
    End Sub
End Class
