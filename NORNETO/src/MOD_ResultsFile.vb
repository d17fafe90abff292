' Writes and reads a line-based results file for an array of design sections, and advances a
' shared progress bar as it goes. SaveToFile and OpenFile each use file number 151 and show a file
' dialog when no name is given, then hand off to GenerateResultsAll or ReadResultsStringAllDS. The
' writer emits a header (version, creation time, progress total), then per section a BarValue
' line, a calculated flag and, if calculated, the block from GenerateResultsOneDesignSection, then
' slab envelopes. The reader consumes the same lines in the same order, so any layout change in
' the writer must be mirrored in the reader.
Imports ZedGraph
Imports System.Drawing.Printing
Imports System.IO
Imports System.Windows.Forms.ToolStripPanel
Imports System.Drawing.Drawing2D

Partial Module MOD_ResultsFile


    Partial Public Class ResultsFile
        Public nW As Integer = 0
        Public nST As Integer = 0
        Public nSUP As Integer = -1
        ''' <summary>
        ''' ReadResultsStringAllDS sets this True once any section in the file is read as
        ''' calculated; OpenFile resets only its IsCalculatedB argument, not this field.
        ''' </summary>
        Public IsCalculated As Boolean = False

        ''' <summary>
        ''' tempFileName is ByRef, so a name picked in the dialog is handed back to the caller for
        ''' later saves.
        ''' </summary>
        Public Sub SaveToFile(ByRef tempFileName As String, ByRef DS() As DesignSection, ByRef DIVchar As String, ByRef MyVER As Double, ByRef MyTime As String, ByRef PG As ProgressBar)
            Dim MyLN As String
            ' SaveToFile and OpenFile use the same fixed file number, which is why each closes it
            ' before opening.
            Dim nFileOpen As Integer = 151
            Try
                ' Closing first releases a handle left open by an earlier failed run; the error
                ' when nothing is open is ignored.
                FileClose(nFileOpen)
            Catch ex As Exception
            End Try
            ' When no section is calculated, nothing is written and no dialog is shown.
            If (ResultsExist(DS) = False) Then
                GoTo CloseAndContinue
            End If
            If (tempFileName = "") Then
                Dim mySave As New Windows.Forms.SaveFileDialog
                mySave.Filter = "Deep Xcav Results File (*.DEEPR)|*.DEEPR"
                If (mySave.ShowDialog = Windows.Forms.DialogResult.OK) Then
                    tempFileName = mySave.FileName
                Else
                    GoTo CloseAndContinue
                End If
            End If
            Try
                FileOpen(nFileOpen, tempFileName, OpenMode.Output)
                ' GenerateResultsAll writes straight to the file through PrintLine; the string it
                ' returns is always empty and is not used.
                MyLN = GenerateResultsAll(DS, DIVchar, MyVER, MyTime, PG, nFileOpen)
                FileClose(nFileOpen)
            Catch ex As Exception
                ' On any write error the message is shown and control still reaches the close
                ' below, so the file number is freed.
                MsgBox(ex.ToString, , "ERROR: Writing results file.")
            End Try
CloseAndContinue:
            Try
                FileClose(nFileOpen)
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' my_Sup starts from the bar's current value and is bumped once per results block, so the
        ''' bar creeps forward within a section until GenerateResultsAll snaps it to the section's
        ''' cumulative total.
        ''' </summary>
        Public Function GenerateResultsOneDesignSection(ByRef DS As DesignSection, ByRef DSindex As Integer, ByRef D As String, ByRef MyVER As Double, ByRef PG As ProgressBar, ByRef nFile As Integer) As String
            Dim my_Sup As Integer = PG.Value
            Dim MyLN As String = "* Results for Design Section " & DSindex & ": " & DS.Name & ". On next line calculation state" & vbCrLf
            MyLN = MyLN & DS.CalculationState & vbCrLf
            Dim n, idx As Integer
            ' The count written is the upper bound, one less than the number of walls; two walls
            ' write 1, and the reader must use the same convention.
            n = DS.MyWall.GetUpperBound(0)
            MyLN = MyLN & "Number of walls" & D & n
            PrintLine(nFile, MyLN)
            MyLN = ""
            ' Each writer receives MyLN ByRef and may append to it or print through nFile
            ' directly.
            For idx = 0 To n
                WriteWallResults(DS.MyWall(idx), MyLN, MyVER, D, PG, my_Sup, nFile)
            Next
            Dim k As Integer
            ' If WallElements is Nothing, GetUpperBound throws; the catch treats that as no
            ' elements, so -1 is written and the loop is skipped.
            Try
                k = DS.WallElements.GetUpperBound(0)
            Catch ex As Exception
                k = -1
            End Try
            MyLN = MyLN & "Number of wall elements" & D & k
            PrintLine(nFile, MyLN)
            MyLN = ""
            If (k >= 0) Then
                For idx = 0 To k
                    WriteWallElementResults(DS.WallElements(idx), MyLN, MyVER, D, PG, my_Sup, nFile)
                Next
            End If
            MyLN = ""
            'Supports
            MyLN = MyLN & "* " & vbCrLf
            ' Support results are appended to MyLN and reach the file together with the trailing
            ' "* " marker.
            WriteSupportResults(DS.Supports, MyLN, MyVER, D)
            my_Sup += 1
            UpdateProgressBar(PG, my_Sup)
            PG.Refresh()
            MyLN = MyLN & "* "
            PrintLine(nFile, MyLN)
            MyLN = ""
            MyLN = MyLN & "* "
            PrintLine(nFile, MyLN)
            'Wales and Beams
            WriteWaleBeam_Results(DS, MyVER, D, PG, my_Sup, nFile, WaleSections)
            my_Sup += 1
            UpdateProgressBar(PG, my_Sup)
            PG.Refresh()
            MyLN = MyLN & "* "
            PrintLine(nFile, MyLN)
            MyLN = ""
            WriteStageResultsDS(DS, MyLN, MyVER, D)
            my_Sup += 1
            UpdateProgressBar(PG, my_Sup)
            PG.Refresh()
            MyLN = MyLN & "* "
            PrintLine(nFile, MyLN)

            MyLN = ""
            'Stages-Settlement Results()
            MyLN = MyLN & "*1ST WALL (LEFT) SETTLEMENT RESULTS, IF ANY" & vbCrLf
            WriteStageSettlementResults(DS.Stages, MyLN, MyVER, D)
            my_Sup += 1
            UpdateProgressBar(PG, my_Sup)
            PG.Refresh()
            ' Right-wall settlement and flownet blocks are written only when UseRightWall is set,
            ' so the reader has to branch on the same flag.
            If (DS.UseRightWall = True) Then
                MyLN = MyLN & "*2ND WALL (RIGHT) SETTLEMENT RESULTS, IF ANY" & vbCrLf
                WriteStageSettlementResults(DS.StagesR, MyLN, MyVER, D)
                my_Sup += 1
                UpdateProgressBar(PG, my_Sup)
                PG.Refresh()
            End If
            MyLN = MyLN & "*"
            PrintLine(nFile, MyLN)

            MyLN = ""
            ''Stages-Flownet()
            MyLN = MyLN & "*1ST WALL (LEFT) FLOWNET RESULTS, IF ANY"
            PrintLine(nFile, MyLN)
            MyLN = ""
            WriteFlownetResults(DS.Stages, MyVER, D, nFile)
            my_Sup += 1
            UpdateProgressBar(PG, my_Sup)
            PG.Refresh()
            If (DS.UseRightWall = True) Then
                MyLN = MyLN & "*2ND WALL (RIGHT) FLOWNET RESULTS, IF ANY"
                PrintLine(nFile, MyLN)
                MyLN = ""
                WriteFlownetResults(DS.StagesR, MyVER, D, nFile)

                my_Sup += 1
                UpdateProgressBar(PG, my_Sup)
                PG.Refresh()
            End If
            MyLN += "*"
            PrintLine(nFile, MyLN)

            MyLN = ""
            MyLN = MyLN & "* "
            PrintLine(nFile, MyLN)
            'Slopes
            WriteSlopeOneDesignSection(DS, MyVER, D, nFile)
            MyLN = MyLN & "* "
            PrintLine(nFile, MyLN)
            MyLN = ""
            MyLN = MyLN & "* "
            PrintLine(nFile, MyLN)
            'Soil Nails
            WriteSoiNailsOneDS(MyVER, D, nFile, DS)
            MyLN = MyLN & "* "
            PrintLine(nFile, MyLN)
            MyLN = ""
            ' Always returns an empty string; every block has already been printed.
            Return MyLN
        End Function
        Public Function GenerateResultsAll(ByRef DS() As DesignSection, ByRef D As String, ByRef MyVER As Double, ByRef MyTime As String, ByRef PG As ProgressBar, ByRef nFile As Integer) As String
            Dim my_Sup As Integer
            Dim MyLN As String = ""
            'Get Bar Values
            Dim i As Integer
            Dim Bar_Val(0 To DS.GetUpperBound(0)) As Integer
            ' Bar_Val receives cumulative totals per section and BarMax the grand total, computed
            ' before writing so the bar's maximum is known up front.
            Dim BarMax As Integer = ProgressBarMax(DS, Bar_Val)
            PG.Maximum = BarMax
            UpdateProgressBar(PG, 0)
            PG.Refresh()

            i = DS.GetUpperBound(0)
            ' The section count is upper bound plus one; the assembly version here is
            ' informational, while the next line's MyVER is what the reader checks.
            MyLN = MyLN & "* Results file for " & (i + 1) & _
                        " design sections (Version " & My.Application.Info.Version.ToString() & ")" & vbCrLf
            MyLN = MyLN & "* Version:" & D & MyVER & vbCrLf
            MyLN = MyLN & "*Created:" & D & MyTime & vbCrLf
            ' Label, separator D, then the total; the reader splits at D to recover the number.
            MyLN = MyLN & "Bar Items: " & D & BarMax
            PrintLine(nFile, MyLN)
            MyLN = ""
            'Loop through design sections and write the results to the file.
            For my_Sup = 0 To i
                MyLN = ""
                ' BarValue is the cumulative progress after this section, so the reader can set
                ' the bar without recounting.
                MyLN = MyLN & "BarValue: " & D & Bar_Val(my_Sup) & vbCrLf
                If (DS(my_Sup).IsCalculated = True) Then
                    MyLN = MyLN & "* Results exist for Design section " & my_Sup & ": " & DS(my_Sup).Name & vbCrLf
                    ' Writes the Boolean as text ("True"/"False"); the reader converts this line
                    ' back to decide whether a section block follows.
                    MyLN = MyLN & DS(my_Sup).IsCalculated
                    PrintLine(nFile, MyLN)
                    MyLN = ""
                    GenerateResultsOneDesignSection(DS(my_Sup), my_Sup, D, MyVER, PG, nFile)
                Else
                    MyLN = MyLN & "* Results do not exist for Design section " & my_Sup & ": " & DS(my_Sup).Name & vbCrLf
                    MyLN = MyLN & DS(my_Sup).IsCalculated
                    PrintLine(nFile, MyLN)
                    MyLN = ""
                End If
                ' Resets the bar to the precomputed cumulative value, correcting any difference
                ' from the per-block increments.
                UpdateProgressBar(PG, Bar_Val(my_Sup))
                PG.Refresh()
            Next
            MyLN = ""

            MyLN = MyLN & "*" & vbCrLf
            ' Slab envelopes follow all sections between "*" marker lines, which the reader skips
            ' around ReadSlabSectionEnvelopes.
            WriteSlabSectionEnvelopes(Slabs, MyLN, D, MyVER)
            UpdateProgressBar(PG, BarMax)
            PG.Refresh()
            MyLN = MyLN & "*"
            PrintLine(nFile, MyLN)
            MyLN = ""
            Return MyLN
        End Function
        ''' <summary>
        ''' Returns True as soon as one section is calculated; if the array or an entry is Nothing
        ''' the exception ends the scan and False is returned unless a True was already found.
        ''' </summary>
        Public Function ResultsExist(ByRef DS() As DesignSection) As Boolean
            Dim bln_result As Boolean = False
            Dim i As Integer
            Try
                For i = 0 To DS.GetUpperBound(0)
                    If (DS(i).IsCalculated = True) Then
                        bln_result = True
                        Exit Try
                    End If
                Next
            Catch ex As Exception
            End Try
            Return bln_result
        End Function
        ''' <summary>
        ''' Example: an uncalculated section then a calculated one with 2 walls and 3 stages gives
        ''' 3*2 + 2*3*2 = 18, plus 1, plus 2+2+2 = 25, so Bar_Val = {1, 26}, and the final +1 for
        ''' slab envelopes returns 27.
        ''' </summary>
        Public Function ProgressBarMax(ByRef DS() As DesignSection, ByRef Bar_Val() As Integer) As Integer
            Dim i, j, nStage, nStages, nW As Integer
            Dim BarItems As Integer = 0
            j = DS.GetUpperBound(0)
            ' ReDim on the ByRef parameter replaces the caller's array with one sized to DS.
            ReDim Bar_Val(0 To j)
            For i = 0 To j
                nStage = 0
                ' An uncalculated section counts as one bar item, matching the single step
                ' GenerateResultsAll takes for it.
                If (DS(i).IsCalculated = False) Then
                    BarItems = BarItems + 1
                    Bar_Val(i) = BarItems
                    GoTo ElseIden
                End If
                ' A calculated section must have Stages and MyWall arrays; Nothing here would
                ' throw out of this function.
                nStages = DS(i).Stages.GetUpperBound(0) + 1  'Go through stages from 0 to n
                nW = DS(i).MyWall.GetUpperBound(0) + 1
                nStage = nStage + (3 * nW + 2 * nStages * nW)

                nStage = nStage + 1 'StageResultsDS (Wales and Sections)
                nStage = nStage + (nW) 'Flownet
                nStage = nStage + (nW) 'SoilSpringResults
                nStage = nStage + (nW) 'SettlementResults

                BarItems = BarItems + nStage
                Bar_Val(i) = BarItems
ElseIden:
            Next
            BarItems = BarItems + 1
            Return BarItems
        End Function

        Public Sub OpenFile(ByRef tempFileName As String, ByRef DS() As DesignSection, ByRef DIVchar As String, ByRef MyVER As Double, ByRef MyTime As String, ByRef PG As ProgressBar, ByRef IsCalculatedB As Boolean)
            Dim nFileOpen As Integer = 151
            Dim e As String
            ' Cleared first so the caller sees False on cancel or on any read failure.
            IsCalculatedB = False
            Try
                FileClose(nFileOpen)
            Catch ex As Exception
            End Try

            If (tempFileName = "") Then
                Dim open1 As New Windows.Forms.OpenFileDialog
                open1.Filter = "Deep Xcav Results File (*.DEEPR)|*.DEEPR"
                If (open1.ShowDialog = Windows.Forms.DialogResult.OK) Then
                    tempFileName = open1.FileName
                Else
                    GoTo CloseAndContinue
                End If
            End If
            Try
                FileOpen(nFileOpen, tempFileName, OpenMode.Input)
                ' Reading starts at character position 0 with e as the line buffer filled by
                ' ReadFileLineAndResetN.
                ReadResultsStringAllDS(DS, 0, e, DIVchar, MyVER, MyTime, PG, nFileOpen, IsCalculatedB)
            Catch ex As Exception
                MsgBox(ex.ToString, , "ERROR: Opening results file.")
            End Try
CloseAndContinue:
            Try
                FileClose(nFileOpen)
            Catch ex As Exception
            End Try

        End Sub
        Public Sub ReadResultsStringAllDS(ByRef DS() As DesignSection, ByRef nC As Integer, ByRef e As String, ByRef D As String, ByRef MyVER As Double, ByRef MyTime As String, ByRef PG As ProgressBar, ByRef nFILE As Integer, ByRef isCalculatedB As Boolean)
            Dim TS As String
            Dim doi As String
            Dim i As Integer
            Dim nDS As Integer = DS.GetUpperBound(0)
            Dim nWall As Integer
            Dim readCalculated As Boolean
            Dim msgText As String
            Dim s As Integer
            ' Holds each section's cumulative BarValue as read from the file.
            Dim nBar(0 To nDS) As Integer
            'Read Version and Date and Check GEOMETRY
            ReadFileLineAndResetN(e, nFILE, nC)
            TS = GetTextToCharNew(e, nC, CChar(vbCr))
            ReadFileLineAndResetN(e, nFILE, nC)
            TS = GetTextToCharNew(e, nC, CChar(vbCr))
            ' The version line must match exactly, separator included; on a mismatch nothing is
            ' read and no envelopes, summary or warnings are recomputed.
            doi = "* Version:" & D & MyVersion

            If (TS <> doi) Then
                msgText = "Results were saved with a different version. Results cannot be retrieved." & vbCrLf
                MsgBox(msgText, , "Warning: File Created with a Different Version")
            Else
                'Read GeometryDate and Time
                ReadFileLineAndResetN(e, nFILE, nC)
                ' Skips the "*Created:" label up to D, leaving the stored time in TS for the
                ' comparison below.
                TS = GetTextToCharNew(e, nC, D)
                TS = GetTextToCharNew(e, nC, CChar(vbCr))

                PG.Show()
                'Read Number of Items for ProgressBar
                ReadFileLineAndResetN(e, nFILE, nC)
                ' The "Bar Items: " label is discarded; only the number after D is kept as the bar
                ' maximum.
                doi = GetTextToCharNew(e, nC, D)
                s = CInt(GetTextToCharNew(e, nC, CChar(vbCr)))
                PG.Maximum = s
                UpdateProgressBar(PG, 0)
                PG.Refresh()
                ' A differing creation time only asks the user; answering No returns before any
                ' section is read.
                If (TS <> MyTime) Then
                    msgText = "Results were not saved at the same time as the file" & vbCrLf
                    msgText = msgText & "Would you like to still retrieve the results file?"
                    If (MsgBox(msgText, MsgBoxStyle.YesNo, "Warning: Possible File Inconsistency") = MsgBoxResult.No) Then
                        Exit Sub
                    End If
                End If
                For i = 0 To nDS
                    ReadFileLineAndResetN(e, nFILE, nC)
                    TS = GetTextToCharNew(e, nC, D)
                    ' The text after D is converted implicitly to Integer.
                    nBar(i) = GetTextToCharNew(e, nC, CChar(vbCr))
                    ReadFileLineAndResetN(e, nFILE, nC)
                    TS = GetTextToCharNew(e, nC, CChar(vbCr))
                    ReadFileLineAndResetN(e, nFILE, nC)
                    ' The "True"/"False" line written by GenerateResultsAll is converted
                    ' implicitly to Boolean.
                    readCalculated = GetTextToCharNew(e, nC, CChar(vbCr))
                    If (readCalculated = True) Then
                        ' ReadFileOneDS must consume exactly the lines
                        ' GenerateResultsOneDesignSection wrote, or every later section and the
                        ' slab block are read out of step.
                        ReadFileOneDS(DS(i), nC, e, D, MyVER, PG, nFILE)

                        IsCalculated = True
                        DS(i).IsCalculated = True
                        IsCalculated = True
                        isCalculatedB = True
                    End If
                    UpdateProgressBar(PG, nBar(i))
                    PG.Refresh()
                    PG.Show()
                Next
                ' Consumes the "*" line written before the slab envelopes.
                ReadFileLineAndResetN(e, nFILE, nC)
                TS = GetTextToCharNew(e, nC, CChar(vbCr))
                ReadSlabSectionEnvelopes(Slabs, nC, e, D, MyVER, nFILE)
                'Read Dummy Line
                ReadFileLineAndResetN(e, nFILE, nC)
                TS = GetTextToCharNew(e, nC, CChar(vbCr))
                ' nBar(nDS) + 1 equals the stored total when the file is consistent, so the bar
                ' ends full.
                UpdateProgressBar(PG, nBar(nDS) + 1)
                PG.Refresh()
                ' Moment envelopes are rebuilt per wall after loading; a failure on one wall is
                ' ignored so the rest still get envelopes.
                For i = 0 To DS.GetUpperBound(0)
                    For nWall = 0 To DS(i).MyWall.GetUpperBound(0)
                        Try
                            Calculate_Menvelope(DS(i).MyWall(nWall), DS(i))
                        Catch ex As Exception
                        End Try
                    Next
                Next

                For i = 0 To DS.GetUpperBound(0)
                    Try
                        ' The third argument selects the wall side: 0 for the first (left) wall, 1
                        ' for the right wall when used.
                        Calculate_MenvelopeGlobal(i, DS, 0)
                        If (DS(i).UseRightWall = True) Then
                            Calculate_MenvelopeGlobal(i, DS, 1)
                        End If
                    Catch ex As Exception
                    End Try
                Next
                ' The global summary is reset and then rebuilt from every loaded section.
                Call GlobalResultSummary.Reset(GlobalResultSummary, GeneralInfo)

                GlobalResultSummary.ExamineDesignSections(GlobalResultSummary, DS, GeneralInfo)
                For i = 0 To DS.GetUpperBound(0)
                    Try
                        ' Warnings are cleared on every section, then regenerated only for
                        ' calculated ones, so uncalculated sections end with none.
                        DS(i).MyWarnings = Nothing
                    Catch ex As Exception
                    End Try
                    If (DS(i).IsCalculated = True) Then
                        Try
                            PerformPostAnalysisWarningChecks(DS(i), DS(i).MyWarnings, StandardWarnings, i)
                        Catch ex As Exception
                        End Try
                    End If
                Next
            End If
        End Sub
    End Class
End Module
