''' <summary>
''' Checks a remote tab-separated update list, tells the user whether a newer edition or version
''' exists, decides from a local two-line file whether an automatic check is due, downloads a chosen
''' update file and rewrites that local file. Check_Update saves the list under ParentDirectory,
''' finds the row whose first field matches the product name without regard to case, and returns
''' that row's address through wwwAD for Download_Update to fetch over http. UpdateCheck_File writes
''' LASTUPDATE.txt as a check date line followed by an interval-in-days line, and Auto_CheckUpdate
''' reads those two lines in the same order. Check_Update and Auto_CheckUpdate use VB file numbers 8
''' and 9 and close them at the end.
''' </summary>
Module MOD_Updates
#Region "Check for Updates"
    ''' <summary>Host (and port) of the update list; the UpdateServer setting of TXTdata\Default.xml.</summary>
    Public UpdateServer As String = "www.vendor.example"

    ''Function to Check for Updates
    Function Check_Update(ByRef myS As String, ByRef wwwAD As String, ByRef sameEdition As Boolean) As Boolean
        ' Stays False unless a newer edition or version is reported, including when any error
        ' occurs.
        Dim FoundUpdate As Boolean = False
        Dim MSG As String
        Dim begin As Integer
        Try
            Dim weburl, fileurl As String
            ' UpdateServer is inserted as the host part of the URL, so it may carry a port as
            ' host:port.
            weburl = "http://" & UpdateServer & "/UPDATES/UPDATELIST.txt"
            ' ParentDirectory is joined without a separator, so it must already end in one.
            fileurl = ParentDirectory + "TXTdata\UPDATES.TXT"

            Dim _WebClient As New System.Net.WebClient()
            'download file to UPDATES.TXT
            _WebClient.DownloadFile(weburl, fileurl)

            ''LOAD UPDATES.TXT
            ''EXTRACT SOFTWARENAME, VERSION, st WEB ADDRESS
            ''SOFTWARENAME, VERSIONID, WWW
            Dim lineREAD As String
            ' If the open fails, file number 8 is closed and the open is retried once; a second
            ' failure goes to the outer handler.
            Try
                FileOpen(8, fileurl, OpenMode.Input)
            Catch ex As Exception
                FileClose(8)
                FileOpen(8, fileurl, OpenMode.Input)
            End Try


            Dim I As Integer = 0
            ' Each line is rejoined with CRLF, so every record ends in vbCrLf, including the last
            ' one, which the address parsing below depends on.
            Do Until EOF(8)
                lineREAD = LineInput(8)
                MSG = MSG + lineREAD + vbCrLf
            Loop

            Dim tm As String = MSG
            Dim TMax As Integer = tm.Length
            Dim softwareN, VERSION, DVersion, webAddress As String
            Try
                begin = 0
                Do

                    ''transfer from begin to tm - until the 1st tab
                    Dim TAB1 As Integer = tm.IndexOf(vbTab, begin)
                    softwareN = tm.Substring(begin, TAB1 - begin)

                    ''version file has decimal in string form but with "R" ,"C", "-" structure
                    Dim TAB2 As Integer = tm.IndexOf(vbTab, TAB1 + 1)
                    VERSION = tm.Substring(TAB1 + 1, TAB2 - TAB1 - 1)
                    ' After these two calls VERSION must be numeric text, because CDbl below
                    ' throws otherwise and the inner Catch silently ends the check.
                    DVersion = Return_DecimalString(VERSION)
                    Smart_DecimalStringReplace(VERSION, DVersion)
                    TAB1 = TAB2
                    '' find TAB2
                    TAB2 = tm.IndexOf(vbCrLf, TAB1 + 1)
                    webAddress = tm.Substring(TAB1 + 1, TAB2 - TAB1 - 1)


                    ' Read Lines Until Software is found
                    If softwareN.ToUpper <> myS.ToUpper And begin < TMax Then
                        begin = TAB2 + 2
                    Else
                        Exit Do
                    End If
                Loop

                ''softwarename located
                If softwareN.ToUpper = myS.ToUpper Then
                    ' The integer parts mark the edition. With MyVersion 3.2, a list value of 4.0
                    ' gives Cdiff 1, a new edition and sameEdition False. A value of 3.5 gives
                    ' Cdiff 0 and difF 0.3, a new version and sameEdition True. A value of 3.2 or
                    ' lower reports "latest" and leaves sameEdition unchanged.
                    Dim versionValue As Double = CDbl(VERSION)
                    Dim difF As Double = versionValue - MyVersion
                    Dim Cdiff As Double = Int(versionValue) - Int(MyVersion)

                    ' wwwAD is set whenever the name matches, even when no update is reported.
                    wwwAD = webAddress


                    If Cdiff > 0 Then
                        MSG = "A new edition " & versionValue & " of " & myS & " that can be purchased exists." & vbCrLf
                        MSG = MSG & "Please visit www.vendor.example"
                        MsgBox(MSG, , "DEEP: New Edition Exists")
                        sameEdition = False
                        FoundUpdate = True
                    ElseIf difF > 0 And difF < 1 And Cdiff = 0 Then

                        MSG = "A new version " & versionValue & " that can be downloaded exists" & vbCrLf
                        MSG = MSG & "Please visit www.vendor.example" & vbCrLf
                        MSG = MSG & "and download the update."
                        MsgBox(MSG, , "DEEP: New Version Exists")
                        FoundUpdate = True
                        sameEdition = True


                    Else
                        MSG = "Version " & MyVersion & " of " & myS & " is the latest version."
                        MsgBox(MSG, , "DEEP: No Update")
                    End If
                End If

            Catch ex As Exception
            End Try

        Catch ex As Exception
            ' Only download and file-open errors reach here, because parsing errors are swallowed
            ' by the inner handler.
            MsgBox("The update list could not be read from " & UpdateServer & "." & vbCrLf & ex.Message, , "DEEP: Update Check Error")
        End Try

        Try
            ' Runs on every path, and any error is ignored, for example when file 8 was never
            ' opened.
            FileClose(8)
        Catch ex As Exception
        End Try

        Return FoundUpdate
    End Function

    ''' <summary>
    ''' Returns the stored date and interval through the ByRef parameters. Returns True when the
    ''' interval is 0, or when it is positive and the interval has elapsed. A negative interval, or
    ''' a read or parse error after opening, returns False.
    ''' </summary>
    Function Auto_CheckUpdate(ByRef CheckDays As Double, ByRef LastCheckDate As Date) As Boolean
        ''Automatic checking for update
        '' >0 updates once every N days : 0.5 <N< new half day / 1 = one day / 0.25 = 6 hours

        Dim Value As Integer
        Dim value_I As Integer = 0
        Dim Value_CheckDays As String
        Dim CheckD As Boolean = False

        Dim lineREAD, MSG As String
        Dim wwwAD As String


        ''Identify last time updated
        Dim fileurl As String
        fileurl = ParentDirectory + "TXTdata\LASTUPDATE.txt"

        ''LOAD LASTUPDATE.TXT
        Try
            FileOpen(9, fileurl, OpenMode.Input)
        Catch ex As Exception
            FileClose(9)
            FileOpen(9, fileurl, OpenMode.Input)
        End Try


        Dim I As Integer = 0
        Try
            Do Until EOF(9)
                lineREAD = LineInput(9)
                MSG = MSG + lineREAD + vbCrLf
            Loop


            Dim MSGtem As String = MSG
            ''1. LAST CHECK DATE
            Value = MSGtem.IndexOf(vbCrLf, 0)
            Dim temp As String = MSGtem.Substring(value_I, Value - value_I)
            Dim CheckDate As Date = CDate(temp)
            LastCheckDate = CheckDate

            ''2. HOW FREQUENT SHOULD IT CHECK?
            value_I = Value + 2
            Value = MSGtem.IndexOf(vbCrLf, value_I)
            Value_CheckDays = MSGtem.Substring(value_I, Value - value_I)
            Dim CheckUpdateDays As Double = CDbl(Value_CheckDays)
            CheckDays = CheckUpdateDays

            ''3. CHECK FOR UPDATES
            Dim datenew As Date = CheckDate.AddDays(CheckUpdateDays)
            If CheckUpdateDays > 0 Then
                ' If the stored date has no time part, an interval of 1 puts datenew at midnight
                ' of the next day, so the strict comparison makes the check due two days after the
                ' stored date. An interval of 0.5 gives noon of the stored day, so the check is
                ' due from the next day.
                If Today.Date > datenew Then
                    lineREAD = "An update check must take place"
                    CheckD = True
                End If
            ElseIf CheckUpdateDays = 0 Then
                CheckD = True
            Else
                CheckD = False
            End If

        Catch ex As Exception
        End Try

        Try
            FileClose(9)
        Catch ex As Exception
        End Try
        Return CheckD
    End Function

    Function Download_Update(ByVal wwwAD As String, ByVal ASK As Boolean)
        Dim item As Integer
        Dim SF As New SaveFileDialog
        Dim fileurl As String
        Dim a As Object
        Dim k As System.Net.WebClient
        Dim Mss As String
        Dim ind, ind1 As Integer
        Dim fileFROM, fileTO As String
        Try
            If ASK = True Then
                Mss = "Would you like to download the update?"
                item = MsgBox(Mss, MsgBoxStyle.YesNo, "DEEP: Download Update?")
            Else
                item = vbYes
            End If

            If item = vbYes Then

                fileFROM = "http://" & wwwAD
                '' get file name 
                ind = wwwAD.LastIndexOf("/")
                fileTO = wwwAD.Substring(ind + 1, wwwAD.Length - ind - 1)
                SF.FileName = fileTO
                SF.Title = "Save Update file"
                If SF.ShowDialog() = DialogResult.OK Then
                    fileurl = SF.FileName
                    If fileurl <> "" Then
                        Try
                            ''Download file
                            k = New System.Net.WebClient()
                            k.DownloadFile(fileFROM, fileurl)
                        Catch ex As Exception
                            MsgBox("Error downloading file", , "DEEP: Download Error")
                        End Try

                    End If
                End If
            End If
        Catch EX As Exception
        End Try
        ' Called after the Try, so the dialog is released on every path.
        SF.Dispose()
    End Function

    ''' <summary>
    ''' Writes the date and then the interval, each converted with the current culture, in the order
    ''' Auto_CheckUpdate parses them with CDate and CDbl. PrintLine adds one more line end, and the
    ''' reader ignores it.
    ''' </summary>
    Sub UpdateCheck_File(ByVal CheckDays As Double, ByVal checkDate As Date)
        ''WRITE A LAST UPDATE FILES
        Dim UF_write As String = checkDate & vbCrLf
        UF_write = UF_write & CheckDays & vbCrLf

        Dim fileurl As String
        fileurl = ParentDirectory + "TXTdata\LASTUPDATE.txt"

        Try
            ' FileClose with no arguments closes every file opened with FileOpen, so number 11 is
            ' free to use.
            FileClose()
        Catch ex As Exception
        End Try

        Try
            FileOpen(11, fileurl, OpenMode.Output)
            PrintLine(11, UF_write)
            FileClose(11)
        Catch EX As Exception
            MsgBox(EX.ToString & " " & fileurl, , "DEEP: Error writing update file")
        End Try

        Try
            FileClose(11)
        Catch ex As Exception
        End Try

    End Sub
#End Region

End Module
