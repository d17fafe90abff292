''' <summary>
''' The program reports its errors in message boxes; under Xvfb nobody answers them, so this closes
''' every message box it sees and writes its text to the test output instead.
''' </summary>
Public Module TestUi
    Private Closer As System.Threading.Thread
    ''' <summary>The texts of the message boxes closed so far.</summary>
    Public ReadOnly Messages As New List(Of String)

    Public Sub Start()
        If Closer IsNot Nothing Then Exit Sub
        ' Mono's file dialogs open in the user's Desktop folder and stop at a message where it is missing.
        IO.Directory.CreateDirectory(Environment.GetFolderPath(Environment.SpecialFolder.DesktopDirectory))
        Closer = New System.Threading.Thread(AddressOf CloseMessageBoxes)
        Closer.IsBackground = True
        Closer.Start()
    End Sub

    ' Runs a WinForms scenario whose dialogs run modally inside the calls (their timers play the
    ' user), on the thread that holds the main window, so every window of the program shares one
    ' message loop.
    Public Sub RunSta(ByVal Body As Action)
        Try
            Body()
        Catch ex As Exception When Not TypeOf ex Is Xunit.Sdk.XunitException
            Throw New Exception("form test failed", ex)
        End Try
    End Sub

    ''' <summary>Clicks a control as the user does (a ribbon button raises its Click).</summary>
    Public Sub Press(ByVal C As Control)
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic).Invoke(C, New Object() {EventArgs.Empty})
        Application.DoEvents()
    End Sub

    ' Plays the dialog of type T once it is shown (a timer on the same thread), then presses
    ' Button on the main window; the dialog is closed if Play left it open.
    Public Sub PressWithDialog(Of T As Form)(ByVal Button As Control, ByVal Play As Action(Of T))
        Dim Tm As New System.Windows.Forms.Timer With {.Interval = 100}
        Dim Ticks As Integer = 0
        AddHandler Tm.Tick,
            Sub()
                Ticks += 1
                Dim F As T = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                If F Is Nothing OrElse Not F.Visible Then
                    If Ticks > 100 Then Tm.Stop()
                    Exit Sub
                End If
                Tm.Stop()
                Try
                    Play(F)
                Finally
                    If F.Visible Then F.Close()
                End Try
            End Sub
        Tm.Start()
        Press(Button)
        Tm.Dispose()
    End Sub

    Private Sub CloseMessageBoxes()
        Do
            System.Threading.Thread.Sleep(200)
            Try
                For Each F As Form In Application.OpenForms.Cast(Of Form)().ToList()
                    If F.GetType().Name = "MessageBoxForm" Then
                        Dim Field = F.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)
                        Dim Message As String = F.Text & ": " & If(Field Is Nothing, "", CStr(Field.GetValue(F)))
                        SyncLock Messages
                            Messages.Add(Message)
                        End SyncLock
                        Console.WriteLine("message box: " & Message)
                        F.BeginInvoke(New MethodInvoker(AddressOf F.Close))
                    End If
                Next
            Catch
            End Try
        Loop
    End Sub
End Module
