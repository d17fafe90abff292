Module MOD_Startup
    ''' <summary>The start: opens the main window on the project file given as first argument, or on none.</summary>
    <STAThread()>
    Public Sub Main(ByVal args() As String)
        Dim MyFileToOpen As String = ""
        If args.Length > 0 Then MyFileToOpen = args(0)
        Dim MainWindow As New DeepMainElegant(MyFileToOpen)
    End Sub
End Module
