Public Class SectionReport

    ''' <summary>
    ''' Report controls are Nothing until InitializeComponent runs, so customize them after it.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call.

    End Sub

End Class
