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

    ''' <summary>Types a command in the section view's command box and presses Enter.</summary>
    Public Sub TypeCommand(ByVal View As FormMainNew, ByVal Command As String)
        View.MTXT_Command.Text = Command
        GetType(Control).GetMethod("OnKeyDown", TestProject.AllInstance).Invoke(View.MTXT_Command, New Object() {New KeyEventArgs(Keys.Enter)})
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

    ' Answers the next Yes/No message box with Yes (the shared closer would answer it with No), or
    ' an OK/Cancel one with the answer given.
    Public Sub AnswerYes(Optional ByVal Answer As DialogResult = DialogResult.Yes)
        Dim T As New System.Threading.Thread(
            Sub()
                For k As Integer = 1 To 400
                    System.Threading.Thread.Sleep(5)
                    Try
                        For Each F As Form In Application.OpenForms.Cast(Of Form)().ToList()
                            If F.GetType().Name = "MessageBoxForm" Then
                                F.BeginInvoke(New MethodInvoker(Sub()
                                                                    F.DialogResult = Answer
                                                                End Sub))
                                Exit Sub
                            End If
                        Next
                    Catch
                    End Try
                Next
            End Sub)
        T.IsBackground = True
        T.Start()
    End Sub

    ' Answers the next file and folder dialogs in order, as a user does: a folder dialog gets the
    ' folder and OK, a file dialog the file name and Open/Save (a dialog shown again is told by
    ' its new title).
    Public Sub AnswerDialogs(ParamArray Answers() As String)
        Dim T As New Threading.Thread(
            Sub()
                Dim Done As New List(Of String)
                For Tries As Integer = 1 To 1200
                    If Done.Count >= Answers.Length Then Exit For
                    Threading.Thread.Sleep(100)
                    Try
                        For Each F As Form In Application.OpenForms.Cast(Of Form)().ToList()
                            If F.GetType().Name <> "DialogForm" OrElse Not F.Visible OrElse Done.Contains(F.GetHashCode() & F.Text) Then Continue For
                            Dim D As Object = F.GetType().GetField("owner", TestProject.AllInstance).GetValue(F)
                            Dim Answer As String = Answers(Done.Count)
                            Done.Add(F.GetHashCode() & F.Text)
                            F.BeginInvoke(New MethodInvoker(
                                Sub()
                                    If TypeOf D Is FolderBrowserDialog Then
                                        CType(D, FolderBrowserDialog).SelectedPath = Answer
                                        CType(GetType(FolderBrowserDialog).GetField("okButton", TestProject.AllInstance).GetValue(D), Button).PerformClick()
                                    Else
                                        CType(GetType(FileDialog).GetField("fileNameComboBox", TestProject.AllInstance).GetValue(D), ComboBox).Text = Answer
                                        GetType(FileDialog).GetMethod("OnClickOpenSaveButton", TestProject.AllInstance).Invoke(D, New Object() {Nothing, EventArgs.Empty})
                                    End If
                                End Sub))
                        Next
                    Catch
                    End Try
                Next
            End Sub)
        T.IsBackground = True
        T.Start()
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
