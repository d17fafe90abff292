''' <summary>
''' Dialog for viewing and saving activation codes held in three peldero.PWD text files under
''' ParentDirectory (the ParatieFiles, stlw and cavr folders), each shown in its own text box. The
''' licence constructor loads all three files, shows itself modally and blocks until the dialog is
''' hidden, then writes back through its ByRef argument whether either activation button was
''' pressed. The activation buttons set the shared CheckfromsourseB flag through CheckLIC, and
''' BTN_ActNow first copies the request and activation codes into the shared SourceBauth and
''' sourseBtext fields. The USB and CaverSteel buttons write the text boxes back to their files with
''' legacy VB file numbers.
''' </summary>
Public Class FRM_PeldeRoCodes
    Dim MyType As Integer = 0
    Dim MyVal As Boolean
    Dim doCheckBbackB As Boolean = False
    Sub New(ByRef xDoc As System.Xml.XmlDocument, ByRef node As System.Xml.XmlElement)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()
        ' Passes the form, the XML document and the target node to AddControlFormToXml; this
        ' constructor neither loads the code files nor shows the dialog.
        AddControlFormToXml(Me, xDoc, node)
    End Sub

    Sub New(ByRef CheckBackSbaseLic As Object)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()
        ' CBool throws if the caller's object cannot be converted, and that throw happens before
        ' any file is read.
        MyVal = CBool(CheckBackSbaseLic)
        Dim Ad_, Bd_, Cd_, ct_ As String
        Try
            Bd_ = Me.TXT_1.Text
            Ad_ = ParentDirectory
            Ad_ = Ad_ + "ParatieFiles\peldero.PWD"
            ' A missing or unreadable file is caught below, so its text box keeps its designer
            ' text; Cd_ starts as Nothing, which VB concatenates as an empty string.
            FileOpen(15, Ad_, OpenMode.Input)
            While Not EOF(15)
                ct_ = LineInput(15)
                ' Each line gets CRLF appended, so a file holding lines A and B shows as "A" CRLF
                ' "B" CRLF, with a trailing line break.
                Cd_ = Cd_ + ct_ + Chr(13) + Chr(10)
            End While
            FileClose(15)
            Me.TXT_1.Text = Cd_
        Catch ex As Exception
            FileClose(15)
        End Try


        ct_ = ""
        Cd_ = ""

        Try
            ' Closes file number 16 in case it is still open, so the FileOpen below cannot fail on
            ' a number already in use; the error when it is not open is ignored.
            FileClose(16)
        Catch ex As Exception

        End Try


        Try
            Ad_ = ParentDirectory
            Ad_ = Ad_ + "stlw\peldero.PWD"
            FileOpen(16, Ad_, OpenMode.Input)
            While Not EOF(16)
                ct_ = LineInput(16)
                Cd_ = Cd_ + ct_ + Chr(13) + Chr(10)
            End While
            FileClose(16)
            Me.TXT_SteelWorld.Text = Cd_
        Catch ex As Exception
            FileClose(16)
        End Try


        ct_ = ""
        Cd_ = ""

        Try
            FileClose(17)
        Catch ex As Exception

        End Try


        Try
            Ad_ = ParentDirectory
            Ad_ = Ad_ + "cavr\peldero.PWD"
            FileOpen(17, Ad_, OpenMode.Input)
            While Not EOF(17)
                ct_ = LineInput(17)
                Cd_ = Cd_ + ct_ + Chr(13) + Chr(10)
            End While
            FileClose(17)
            Me.TXT_Caver.Text = Cd_
        Catch ex As Exception
            FileClose(17)
        End Try

        Try
            ' ShowDialog blocks here; clicking Cancel hides the form, which ends the modal loop
            ' and lets the constructor continue.
            Me.ShowDialog()
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "DEEP: ERROR")
        End Try
        ' Because the parameter is ByRef, the caller's variable receives True only if BTN_Act1 or
        ' BTN_Act2 was clicked while the dialog was open.
        CheckBackSbaseLic = doCheckBbackB
    End Sub

    Private Sub buttonOK_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonOK.Click
        Dim Ans_ As Int32
        Dim MsgBodyS As String
        MsgBodyS = "Please make sure you have entered the correct codes." + Chr(13) + Chr(10)
        MsgBodyS = MsgBodyS + "Do you want to proceed?"
        If Ans_ = vbOK Then
            Dim Ad_, Bd_ As String
            Try
                Bd_ = Me.TXT_1.Text
                Ad_ = ParentDirectory
                Ad_ = Ad_ + "ParatieFiles\peldero.PWD"
                FileOpen(15, Ad_, OpenMode.Output)
                PrintLine(15, Bd_)
                FileClose(15)
            Catch ex As Exception
                FileClose(15)
            End Try
        End If
    End Sub

    Private Sub buttonCancel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles buttonCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

    Private Sub BTN_Act1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_Act1.Click
        MyType = 0
        Me.textBoxAuthRequestCode.Enabled = True
        Me.textBoxInputActCode.Enabled = True
        Me.BTN_ActNow.Enabled = True
        Me.TabPage2.Show()
        Me.TabPage2.Focus()
        Me.TabControl1.SelectedIndex = 1
        ' Records that activation was requested, which the licence constructor hands back to its
        ' caller once the dialog closes.
        doCheckBbackB = True
        Try
            CheckLIC(False)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub BTN_Act2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_Act2.Click
        MyType = 1
        Me.textBoxAuthRequestCode.Enabled = True
        Me.textBoxInputActCode.Enabled = True
        Me.BTN_ActNow.Enabled = True
        Me.TabPage2.Show()
        Me.TabPage2.Focus()
        Me.TabControl1.SelectedIndex = 1
        doCheckBbackB = True
        Try
            CheckLIC(False)
        Catch ex As Exception

        End Try
    End Sub

    Private Sub BTN_Act3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        MyType = 2
        Me.TabPage4.Show()
        Me.TabPage4.Focus()
        Me.TabControl1.SelectedIndex = 2
    End Sub
    ''' <summary>
    ''' TempB is not read; every call only sets the shared CheckfromsourseB flag to True.
    ''' </summary>
    Sub CheckLIC(ByVal TempB As Boolean)
        Dim Ans_ As Boolean
        Try
            CheckfromsourseB = True
        Catch ex As Exception
            MsgBox("TempB:" + CStr(Ans_) + Chr(13) + Chr(10) + ex.ToString, MsgBoxStyle.OkOnly, "AllOpt license error")
        End Try
    End Sub
    Private Sub BTN_ActNow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_ActNow.Click
        Try
            ' The codes are stored in the shared fields before CheckLIC runs, so anything reading
            ' them after the flag is set sees the current text box contents.
            SourceBauth = Me.textBoxAuthRequestCode.Text
            sourseBtext = Me.textBoxInputActCode.Text
        Catch ex As Exception
        End Try
        Try
            CheckLIC(True)
        Catch ex As Exception
        End Try
    End Sub
    Private Sub BTN_ActUSB_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_ActUSB.Click
        Dim Ans_ As Int32
        Dim MsgBodyS As String
        MsgBodyS = "Please insert the USB key and make sure you have entered the correct codes." + Chr(13) + Chr(10)
        MsgBodyS = MsgBodyS + "Do you want to proceed?"
        ' With OkOnly the only button offered is OK, so the write below follows the warning.
        Ans_ = MsgBox(MsgBodyS, MsgBoxStyle.OkOnly, "DEEP: WARNING")
        If Ans_ = vbOK Then
            Dim Ad_, Bd_ As String
            Try
                Bd_ = Me.TXT_1.Text
                Ad_ = ParentDirectory
                Ad_ = Ad_ + "ParatieFiles\peldero.PWD"
                FileOpen(15, Ad_, OpenMode.Output)
                ' PrintLine appends its own line break to text that already ends in CRLF after
                ' loading, so each load-and-save round trip adds one empty trailing line.
                PrintLine(15, Bd_)
                FileClose(15)

            Catch ex As Exception
                FileClose(15)
            End Try
            Try
                ' Writes this fixed string as the single line of TXTdata\sfile.txt, replacing any
                ' earlier content; a failure here is silently ignored.
                Bd_ = "S010-D1023"
                Ad_ = ParentDirectory
                Ad_ = Ad_ + "TXTdata\sfile.txt"
                FileOpen(15, Ad_, OpenMode.Output)
                PrintLine(15, Bd_)
                FileClose(15)

            Catch ex As Exception

            End Try
        End If
    End Sub

    Private Sub BTN_ActivateCaverSteel_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BTN_ActivateCaverSteel.Click
        Dim Ans_ As Int32
        Dim MsgBodyS As String
        MsgBodyS = "Please insert the USB key and make sure you have entered the correct codes." + Chr(13) + Chr(10)
        MsgBodyS = MsgBodyS + "Do you want to proceed?"
        Ans_ = MsgBox(MsgBodyS, MsgBoxStyle.OkOnly, "DEEP: WARNING")
        If Ans_ = vbOK Then
            Dim Ad_, Bd_ As String

            Try
                ' File number 15 is closed before each reuse below so that a handle left open by
                ' an earlier failure does not block the next FileOpen.
                FileClose(15)
            Catch ex As Exception

            End Try

            Try
                Bd_ = Me.TXT_SteelWorld.Text
                Ad_ = ParentDirectory
                Ad_ = Ad_ + "stlw\peldero.PWD"
                FileOpen(15, Ad_, OpenMode.Output)
                PrintLine(15, Bd_)
                FileClose(15)
            Catch ex As Exception
                FileClose(15)
            End Try
            Try
                FileClose(15)
            Catch ex As Exception

            End Try
            Try
                ' Saves the Caver code independently of the SteelWorld save above, so one file can
                ' be written even if the other fails.
                Bd_ = Me.TXT_Caver.Text
                Ad_ = ParentDirectory
                Ad_ = Ad_ + "cavr\peldero.PWD"
                FileOpen(15, Ad_, OpenMode.Output)
                PrintLine(15, Bd_)
                FileClose(15)
            Catch ex As Exception
                FileClose(15)
            End Try

        End If
    End Sub

    Private Sub InitFormLocale()
        MOD_Localization.InitFormLocale(Me)
    End Sub
End Class
