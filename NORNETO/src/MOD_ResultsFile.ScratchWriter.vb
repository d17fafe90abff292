' Writes plain-text scratch and log files through numbered VB file channels, and compares two
' batch-result files block by block. A ScratchWriter owns one file number: StartFile opens its
' DestinationFile for output, WriteMSG, WriteStageNumber and the table writers print lines to it,
' and CloseFile releases it, so StartFile must run before any write. CompareBatchFiles reads
' matching <START>…<END> blocks from both inputs on fixed channels 202 and 203. It parses unequal
' blocks with BatchReadCalcString into 28-row tables and lists the differing parameters with
' BatchCompareResultTable in a report written on channel 204. The shared instances MyScratch and
' AppLog use channels 69 and 68, so other code must not reuse those numbers while they are open.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Convert
Imports Microsoft.Office.Interop
Imports Microsoft.Office.Interop.Word
Imports System
Imports System.Windows.Forms


Partial Module MOD_ResultsFile

    Partial Public Class ResultsFile

        ''' <summary>
        ''' Reads the next line from open channel nFILE into e with a line break appended, so
        ''' successive reads can be joined into multi-line text, and sets the caller's counter n
        ''' back to zero; both are ByRef and changed in place.
        ''' </summary>
        Public Sub ReadFileLineAndResetN(ByRef e As String, ByRef nFILE As Integer, ByRef n As Integer)
            e = LineInput(nFILE) & vbNewLine
            n = 0
        End Sub


    End Class

End Module


Module MOD_ScratchWriter
    ''' <summary>
    ''' Default instance writing on channel 69; AppLog below uses 68 so both can be open at once
    ''' without clashing in the process-wide VB file-number table.
    ''' </summary>
    Public MyScratch As New MOD_ScratchWriter.ScratchWriter
    Public AppLog As New MOD_ScratchWriter.ScratchWriter(68)
    ''' <summary>
    ''' Returns the first line of usertempfolder.txt in ParentDirectory when that file exists, used
    ''' as a folder path as read; otherwise returns the user's Personal (documents) folder.
    ''' </summary>
    Public Function GetDeepEXDocumentsFolder() As String
        Dim fname As String = "usertempfolder.txt"
        Dim tempdir As String = ParentDirectory
        ' Adds a trailing backslash so the file name can be appended directly.
        If Not tempdir.EndsWith("\") Then
            tempdir = tempdir & "\"
        End If
        If My.Computer.FileSystem.FileExists(tempdir & fname) Then
            ' Channel 199 may still be open from an earlier call; closing it first keeps FileOpen
            ' from failing on a number in use, and a close error is ignored.
            Try
                FileClose(199)
            Catch ex As Exception

            End Try
            FileOpen(199, tempdir & fname, OpenMode.Input)
            GetDeepEXDocumentsFolder = LineInput(199)
            FileClose(199)
        Else
            GetDeepEXDocumentsFolder = Environment.GetFolderPath(Environment.SpecialFolder.Personal)
        End If
    End Function
    ''' <summary>
    ''' Wrapper around one VB file number. The fields are public so callers such as
    ''' CompareBatchFiles set the number and paths directly before StartFile.
    ''' </summary>
    Public Class ScratchWriter
        Public MyFileNumber As Integer
        Public DestinationFolder As String
        Public DestinationFile As String
        ''' <summary>
        ''' DSindex selects the DesignSections entry whose name and stage names are written; STindex
        ''' is reset to zero on each start but not otherwise read here.
        ''' </summary>
        Public DSindex As Integer
        Public STindex As Integer

        ''' <summary>
        ''' Parameterless constructor defaults to channel 69, the same number SetDefault restores.
        ''' </summary>
        Public Sub New()
            MyFileNumber = 69
        End Sub

        Public Sub New(ByVal fnumber As Integer)
            MyFileNumber = fnumber
        End Sub
        ''' <summary>
        ''' Restores channel 69 and points DestinationFolder at the ScratchFiles subfolder of
        ''' WorkDirectory; the folder must be set, here or directly, before StartFile(MyDSindex)
        ''' builds a path from it.
        ''' </summary>
        Public Sub SetDefault()
            MyFileNumber = 69
            DestinationFolder = WorkDirectory & "\ScratchFiles\"
            DestinationFile = ""
            DSindex = 0
            STindex = 0
        End Sub
        Public Sub StartFile(ByRef MyDSindex As Integer)
            Dim tempmsg As String
            ' Example: folder C:\W\ScratchFiles\ and MyDSindex 3 give C:\W\ScratchFiles\DS3.TXT.
            DestinationFile = DestinationFolder & "DS" & CStr(MyDSindex) & ".TXT"
            DSindex = MyDSindex
            STindex = 0

            ' Zero is not a valid VB file number, so an unset field falls back to 69.
            If MyFileNumber = 0 Then
                MyFileNumber = 69
            End If
            ' Closes any file still on this channel so a restart can reopen it; OpenMode.Output
            ' truncates an existing file.
            Try
                FileClose(MyFileNumber)
            Catch ex As Exception

            End Try
            FileOpen(MyFileNumber, DestinationFile, OpenMode.Output)
            ' The header reads DesignSections(DSindex), so DSindex must be a valid index there or
            ' the call throws.
            tempmsg = "SCRATCH FILE FOR DESIGN SECTION " & _
                DesignSections(DSindex).Name
            PrintLine(MyFileNumber, tempmsg)
            tempmsg = "started generation at: " & Today
            PrintLine(MyFileNumber, tempmsg)
        End Sub
        ''' <summary>
        ''' Reopens DestinationFile exactly as the caller set it and writes no header; used when the
        ''' path is not a DS file.
        ''' </summary>
        Public Sub StartFile()
            If MyFileNumber = 0 Then
                MyFileNumber = 69
            End If
            Try
                FileClose(MyFileNumber)
            Catch ex As Exception

            End Try
            FileOpen(MyFileNumber, DestinationFile, OpenMode.Output)

        End Sub
        Public Sub CloseFile()
            FileClose(MyFileNumber)
        End Sub

        ''' <summary>
        ''' On Error Resume Next makes a write to a closed or unopened channel do nothing instead of
        ''' raising.
        ''' </summary>
        Public Sub WriteMSG(ByRef s As String)
            On Error Resume Next
            PrintLine(MyFileNumber, s)
        End Sub
        ''' <summary>
        ''' Writes the stage heading line first, then the message line.
        ''' </summary>
        Public Sub WriteMSG(ByRef s As String, ByRef iST As Integer)
            On Error Resume Next
            WriteStageNumber(iST)
            PrintLine(MyFileNumber, s)
        End Sub

        ''' <summary>
        ''' The stage name comes from DesignSections(DSindex).Stages(iST); an out-of-range index is
        ''' swallowed by On Error, so no line is written.
        ''' </summary>
        Public Sub WriteStageNumber(ByRef iST As Integer)
            On Error Resume Next
            PrintLine(MyFileNumber, ("Stage " & CStr(iST) & ": " & _
                      DesignSections(DSindex).Stages(iST).Name))
        End Sub
        ''' <summary>
        ''' Layout is s(column, row): each index of the second dimension gives one output line, and
        ''' the first dimension's cells are concatenated in order without separators. Example:
        ''' s(2,1) prints two lines of three cells each.
        ''' </summary>
        Public Sub WriteTableDataString(ByRef s(,) As String)
            'writes out a table of strings stored in an array s
            Dim i, j As Integer
            Dim SD1, SD2 As Integer
            Dim myLine As String

            If s Is Nothing Then
                Exit Sub
            End If
            SD1 = s.GetUpperBound(0)
            SD2 = s.GetUpperBound(1)

            For i = 0 To SD2
                myLine = ""
                For j = 0 To SD1
                    myLine = myLine & s(j, i)
                Next
                PrintLine(MyFileNumber, myLine)
            Next


        End Sub
        Public Sub WriteTableDataString(ByRef s(,) As String, ByVal colwidth As Integer, ByVal InitialSpace As String)
            'writes out a table of strings stored in an array s
            'fixes the column width to ColWidth; if the width of the string < colwidth
            'the string is filled with spaces to max ColWidth
            'The initial field of a new line is separated from the left margin by 
            'InitialSpace

            Dim i, j As Integer
            Dim SD1, SD2 As Integer
            Dim myLine As String
            Dim myWord As String
            Dim Buffer As String

            If s Is Nothing Then
                Exit Sub
            End If
            SD1 = s.GetUpperBound(0)
            SD2 = s.GetUpperBound(1)

            ' Each cell is padded with the space buffer and cut to exactly colwidth characters, so
            ' short values are padded and long ones truncated. Example: colwidth 5 turns "ab" into
            ' "ab   " and "abcdefg" into "abcde".
            If colwidth > 0 Then
                Buffer = "                                                "
                For i = 0 To SD2
                    myLine = InitialSpace
                    For j = 0 To SD1
                        myWord = s(j, i) & Buffer
                        myWord = myWord.Substring(0, colwidth)
                        myLine = myLine & myWord
                    Next
                    PrintLine(MyFileNumber, myLine)
                Next
            Else
                ' A colwidth of zero or less leaves cells unpadded, only prefixing InitialSpace.
                For i = 0 To SD2
                    myLine = InitialSpace
                    For j = 0 To SD1
                        myLine = myLine & s(j, i)
                    Next
                    PrintLine(MyFileNumber, myLine)
                Next

            End If
        End Sub

        ''' <summary>
        ''' Joins each row's cells with SpaceChar between them but not after the last, e.g. cells a,
        ''' b, c with "," give "a,b,c"; a single-column table prints just that cell.
        ''' </summary>
        Public Sub WriteTableDataString(ByRef s(,) As String, ByVal SpaceChar As String)
            Dim i, j As Integer
            Dim SD1, SD2 As Integer
            Dim myLine As String

            If s Is Nothing Then
                Exit Sub
            End If
            SD1 = s.GetUpperBound(0)
            SD2 = s.GetUpperBound(1)

            For i = 0 To SD2
                myLine = ""
                For j = 0 To (SD1 - 1)
                    myLine = myLine & s(j, i) & SpaceChar
                Next
                myLine = myLine & s(SD1, i)
                PrintLine(MyFileNumber, myLine)
                myLine = ""
            Next


        End Sub 'WriteTableDataString


        ''' <summary>
        ''' Builds a vertical table for case codeIndex of tempCode via MOD_SoilCodes and writes it
        ''' with 25-character columns indented by a tab. Because of On Error Resume Next, a failure
        ''' at one step does not stop the later steps.
        ''' </summary>
        Public Sub WriteSoilCodeCaseTable(ByRef tempCode As MOD_SoilCodes.General_SoilCode, _
                                            ByVal codeIndex As Integer)
            On Error Resume Next
            Dim TS As String
            Dim S(,) As String
            Dim myCase As MOD_SoilCodes.SoilCodeCase
            myCase = tempCode.S(codeIndex)
            MOD_SoilCodes.GenerateSoilCodeCaseTableVertical(S, myCase, True, tempCode.Name)
            WriteTableDataString(S, 25, vbTab)
        End Sub

        ''' <summary>
        ''' BATCHCOMPARE.TXT is appended directly to MyDIR1, so MyDIR1 must end with a path
        ''' separator.
        ''' </summary>
        Public Sub CompareBatchFiles(ByRef F1 As String, ByRef F2 As String, _
                                     ByRef MyDIR1 As String)
            Dim ut As ScratchWriter
            Dim f, s1, s2 As String
            Dim i As Integer
            Dim E1 As Boolean = False
            Dim S1r(,) As String
            Dim S2R(,) As String
            Dim tempB1, tempB2 As Boolean
            Dim tempname1, temname2 As String
            ' Fixed channels 202 to 204 are closed first in case a previous comparison left them
            ' open.
            FileClose(202)
            FileOpen(202, F1, OpenMode.Input)

            FileClose(203)
            FileOpen(203, F2, OpenMode.Input)

            FileClose(204)
            ut = New ScratchWriter()
            ut.MyFileNumber = 204
            ut.DestinationFolder = MyDIR1
            ut.DestinationFile = MyDIR1 & "BATCHCOMPARE.TXT"
            ut.StartFile()

            With ut

                .WriteMSG("* Batch file comparisson for files")
                .WriteMSG("Batch file 1: " & F1)
                .WriteMSG("Batch file 2: " & F2)

                i = 0
                ' Any exception while reading or comparing ends the loop silently, and the report
                ' written so far is still closed below.
                Try
                    ' Blocks are paired by position: the i-th block of F1 is compared with the
                    ' i-th of F2, and the loop stops when F1 is exhausted even if F2 has more.
                    Do Until EOF(202)
                        s1 = BatchReadFromStartToEnd(202)
                        s2 = BatchReadFromStartToEnd(203)
                        i = i + 1
                        ' Whole-block text comparison; only on a mismatch are both blocks parsed
                        ' to find which values differ.
                        If s1 <> s2 Then
                            BatchReadCalcString(s1, S1r, tempB1, tempname1)
                            BatchReadCalcString(s2, S2R, tempB2, temname2)
                            .WriteMSG("* Issue is taking place on deep file " & _
                                      CStr(i) & ": " & tempname1)
                            E1 = True
                            ' Per-parameter differences are listed only when both blocks are
                            ' marked <CALCULATED>; otherwise only the mismatch line is written.
                            If tempB1 And tempB2 Then
                                Dim B1 As String
                                B1 = BatchCompareResultTable(S1r, S2R)
                                ut.WriteMSG(B1)
                            End If

                        Else
                            tempname1 = BatchReadFileName(s1)
                            .WriteMSG("* Deep File " & CStr(i) & " batch test OK :" & _
                                      tempname1)

                        End If
                    Loop
                Catch ex As Exception

                End Try

            End With
            ut.CloseFile()

            FileClose(202)
            FileClose(203)


            ' In this overload the report is opened in Notepad after every run, whether or not
            ' differences were found.
            Dim processConsoleWriter As New Process
            processConsoleWriter.StartInfo = _
                New ProcessStartInfo("notepad.exe", ut.DestinationFile)
            processConsoleWriter.Start()

        End Sub

        ''' <summary>
        ''' Same comparison, but the report goes to MyDIR1\DESfile and each block's outcome is
        ''' stored in B.CompletedB.
        ''' </summary>
        Public Sub CompareBatchFiles(ByRef F1 As String, ByRef F2 As String, _
                                     ByRef MyDIR1 As String, _
                                     ByRef B As BatchTestResult, ByRef DESfile As String)
            Dim ut As ScratchWriter
            Dim f, s1, s2 As String
            Dim i, DSno As Integer
            Dim E1 As Boolean = False
            Dim S1r(,) As String
            Dim S2R(,) As String
            Dim tempB1, tempB2 As Boolean
            Dim tempname1, temname2 As String
            FileClose(202)
            FileOpen(202, F1, OpenMode.Input)

            FileClose(203)
            FileOpen(203, F2, OpenMode.Input)

            FileClose(204)
            ut = New ScratchWriter()
            ut.MyFileNumber = 204
            ut.DestinationFolder = MyDIR1
            ut.DestinationFile = MyDIR1 & "\" & DESfile
            ut.StartFile()

            With ut

                .WriteMSG("* Batch file comparisson for files")
                .WriteMSG("Batch file 1: " & F1)
                .WriteMSG("Batch file 2: " & F2)

                i = 0
                ' Results go into the last index of CompletedB's first dimension; block i (counted
                ' from 1) goes to column i - 1.
                DSno = B.CompletedB.GetUpperBound(0)

                Try
                    Do Until EOF(202)
                        s1 = BatchReadFromStartToEnd(202)
                        s2 = BatchReadFromStartToEnd(203)
                        i = i + 1
                        If s1 <> s2 Then
                            BatchReadCalcString(s1, S1r, tempB1, tempname1)
                            BatchReadCalcString(s2, S2R, tempB2, temname2)
                            .WriteMSG("* Issue is taking place on deep file " & _
                                      CStr(i) & ": " & tempname1)
                            B.CompletedB(DSno, i - 1) = False
                            E1 = True
                            If tempB1 And tempB2 Then
                                Dim B1 As String
                                B1 = BatchCompareResultTable(S1r, S2R)
                                ut.WriteMSG(B1)
                            End If

                        Else
                            tempname1 = BatchReadFileName(s1)
                            .WriteMSG("* Deep File " & CStr(i) & " batch test OK :" & _
                                      tempname1)
                            'Batch Testing indicates calculation OK
                            B.CompletedB(DSno, i - 1) = True
                        End If
                    Loop
                Catch ex As Exception

                End Try

            End With
            ut.CloseFile()

            FileClose(202)
            FileClose(203)

            ' Notepad is opened only when at least one block differed.
            If E1 Then
                Dim processConsoleWriter As New Process
                processConsoleWriter.StartInfo = _
                    New ProcessStartInfo("notepad.exe", ut.DestinationFile)
                processConsoleWriter.Start()
            End If


        End Sub

        ''' <summary>
        ''' Skips lines until one starting with &lt;START&gt;, then collects lines through the first
        ''' one starting with &lt;END&gt;, both tags included, each ending in vbNewLine. If no
        ''' &lt;START&gt; is found before end of file the result stays Nothing; if &lt;END&gt; is
        ''' missing, the text up to end of file is returned.
        ''' </summary>
        Public Function BatchReadFromStartToEnd(ByRef FNO As Integer) As String
            Dim MYrecord, e As String
            While Not EOF(FNO)
                MYrecord = LineInput(FNO)
                If MYrecord.StartsWith("<START>") Then
                    e = e & MYrecord & vbNewLine
                    While Not EOF(FNO)
                        MYrecord = LineInput(FNO)
                        e = e & MYrecord & vbNewLine
                        If MYrecord.StartsWith("<END>") Then
                            BatchReadFromStartToEnd = e
                            Exit Function
                        End If
                    End While
                End If
            End While
            BatchReadFromStartToEnd = e
        End Function

        ''' <summary>
        ''' Returns the text after the &lt;FILE&gt; tag of a block, or "" when the block has none.
        ''' </summary>
        Private Function BatchReadFileName(ByVal e As String) As String
            Dim ln As String
            BatchReadFileName = ""
            If e Is Nothing Then
                Exit Function
            End If
            ' Splits on vbNewLine, the same separator BatchReadFromStartToEnd uses to join lines.
            For Each ln In e.Split(New String() {vbNewLine}, StringSplitOptions.None)
                If ln.StartsWith("<FILE>") Then
                    BatchReadFileName = ln.Substring(ln.IndexOf(">") + 1)
                    Exit Function
                End If
            Next
        End Function
        

        ''' <summary>
        ''' Parses one block and returns results through the ByRef arguments, not the function
        ''' value. &lt;DS&gt; n sizes S to 28 rows by n + 1 columns, and each untagged line fills
        ''' the next column with 28 tab-separated fields. &lt;CALCULATED&gt; and &lt;NOCALC&gt; set
        ''' tempB, which otherwise keeps the caller's value.
        ''' </summary>
        Public Function BatchReadCalcString(ByRef e As String, ByRef S(,) As String, _
                                           ByRef tempB As Boolean, ByRef myFname As String)
            Dim i, j, k, nDS As Integer
            Dim s1 As String = ""
            Dim tempstr As String
            Dim imax As Integer = -1
            k = 0
            While (Not s1.StartsWith("<END>"))


                ' Reads the next line of e up to vbCr from cursor k; the appended tab terminates
                ' the last field so all 28 fields of a data line can be read up to a tab.
                s1 = GetTextToCharNew(e, k, vbCr) & vbTab


                If s1.StartsWith("<START>") Then
                ElseIf s1.StartsWith("<FILE>") Then
                    j = s1.IndexOf(">") + 1
                    myFname = s1.Substring(j, s1.Length - j)

                ElseIf s1.StartsWith("<DS>") Then
                    j = s1.IndexOf(">") + 1
                    tempstr = s1.Substring(j, s1.Length - j)
                    nDS = CInt(tempstr)
                    ' ReDim without Preserve clears S, so <DS> must come before the data lines it
                    ' sizes.
                    ReDim S(27, nDS)
                ElseIf s1.StartsWith("<CALCULATED>") Then
                    tempB = True
                ElseIf s1.StartsWith("<NOCALC>") Then
                    tempB = False
                ElseIf s1.StartsWith("<END>") Then
                    Exit While
                Else

                    ' imax starts at -1, so the first data line goes to column 0.
                    imax = imax + 1
                    j = 0
                    For i = 0 To 27
                        S(i, imax) = GetTextToCharNew(s1, j, vbTab)
                    Next
                    j = j
                End If

            End While
        End Function

        ''' <summary>
        ''' Labels B(0) to B(27) name the 28 fields of each design-section column, in the order
        ''' BatchReadCalcString stores them.
        ''' </summary>
        Public Function BatchCompareResultTable(ByRef S1(,) As String, ByRef S2(,) As String) As String
            Dim B() As String
            Dim B1 As Boolean
            Dim S As String
            Dim i, j As Integer
            Dim tempTable(,) As Boolean

            ReDim B(27)
            B(0) = " DS.NAME"
            B(1) = " CALCULATION STATE"
            B(2) = " WALL DX"
            B(3) = " SETTLEMENT"
            B(4) = " WALL M (per unit Length)"
            B(5) = " WALL M (per element)"
            B(6) = " WALL V"
            B(7) = " WALL V (per element)"
            B(8) = " STR Combined Wall Ratio"
            B(9) = " STR Wall moment ratio"
            B(10) = " STR Wall Shear Ratio"
            B(11) = " FIC Wall Ratio for serviceability of concrete "
            B(12) = " FIS Wall Ratio for serviceability of reinforcement steel"
            B(13) = " MAX SUPPORT REACTION / per unit length"
            B(14) = " MAX SUPPORT REACTION "
            B(15) = " CRITICAL SUPPORT CHECK"
            B(16) = " MAX STR RATIO"
            B(17) = " MAX GEO CAP RATIO"
            B(18) = " FS Basal"
            B(19) = " FS Passive (Classic)"
            B(20) = " FS Rotation (Classic)"
            B(21) = " FS Length (Classic)"
            B(22) = " Zcut"
            B(23) = " FS Passive Mobilized"
            B(24) = " FS True/Active"
            B(25) = " FS HYD"
            B(26) = " Qflow"
            B(27) = " FS slope"

            Try
                ' Bounds come from S1; if S2 is smaller, the out-of-range access throws and the
                ' Catch keeps the lines found so far.
                ReDim tempTable(27, S1.GetUpperBound(1))

                For j = 0 To S1.GetUpperBound(1)
                    B1 = False
                    S = ""
                    For i = 0 To S1.GetUpperBound(0)
                        tempTable(i, j) = False
                        ' Example: if only row 2 of column 0 differs, the line is "DS: 0, "
                        ' followed by a tab and " WALL DX".
                        If S1(i, j) <> S2(i, j) Then
                            tempTable(i, j) = True
                            S = S & vbTab & B(i)
                            B1 = True
                        End If
                    Next
                    If B1 Then
                        S = "DS: " & CStr(j) & ", " & S & vbNewLine
                        BatchCompareResultTable = BatchCompareResultTable & vbNewLine & S
                    End If

                Next
            Catch ex As Exception

            End Try
            ' With no differences the result remains Nothing, so no heading is added.
            If BatchCompareResultTable <> "" Then
                BatchCompareResultTable = "   REPORTED DIFFERENCES IN FOLLOWING PARAMETERS:" & vbNewLine & BatchCompareResultTable
            End If

        End Function

    End Class

End Module
