' Loads one wall's soil-spring results from an open text results file into the wall's spring
' arrays, reading one line at a time. The routine reads a name line and then a header with the
' stage and level counts. For each stage it reads two label lines, then one line per level holding
' the level and the values of four spring sets. The caller's line buffer, read position and
' progress value are passed ByRef, so after return they reflect every line consumed and every
' stage counted.
Partial Module MOD_ResultsFile
    Partial Public Class ResultsFile
        ''' <summary>
        ''' Each ReadFileLineAndResetN call loads the next file line into e and resets nC. Each
        ''' GetTextToCharNew call then takes the text from nC up to delimiter D or a carriage
        ''' return. A field that cannot be converted to its target, or an index past an array's
        ''' bounds, raises an exception that the Catch handles.
        ''' </summary>
        Public Sub ReadWallSoilSpringResultsToText(ByRef MyW As ModMain.Wall, ByRef nC As Integer, ByRef e As String, ByRef MyVER As Double, ByRef D As String, ByRef PG As ProgressBar, ByRef PVAL As Integer, ByRef nFILE As Integer)
            ReadFileLineAndResetN(e, nFILE, nC)
            ' The name line is read only to move past it; EST is then reused below to hold other
            ' text that is discarded.
            Dim EST As String = GetTextToCharNew(e, nC, Chr(13)) 'INPUT FILE FULL NAME WITHOUT PATH
            Dim nSP As Integer
            ' P0 keeps the progress value at entry so the Catch can set an absolute value rather
            ' than add to whatever the loop had reached.
            Dim P0 As Integer = PVAL
            Try
                ReadFileLineAndResetN(e, nFILE, nC)
                ' The header holds the highest stage index and then, after D, the highest level
                ' index; both are used below as inclusive upper bounds.
                nSP = GetTextToCharNew(e, nC, D)
                ' nSP is declared outside the Try so the Catch can use it; if reading fails
                ' before this point it stays 0.
                Dim nST As Integer = GetTextToCharNew(e, nC, Chr(13)) ' TIME PARAMETER IS NOT ACTIVE

                'this check is necessary for non-none transority results files
                If nSP < 0 Or nST < 0 Then ' short file
                    ' A negative count sends control to the Catch, which still consumes a line and
                    ' moves the bar one step, since nSP is clamped to zero there.
                    Throw New Exception()
                End If
                ' Bounds are inclusive, so nSP = 2 reads stages 0, 1 and 2, three blocks in all.
                For I = 0 To nSP
                    ' Each stage block starts with two lines that are read only to step past them;
                    ' their text is overwritten in EST and not kept.
                    ReadFileLineAndResetN(e, nFILE, nC)
                    EST = GetTextToCharNew(e, nC, Chr(13))
                    ReadFileLineAndResetN(e, nFILE, nC)
                    EST = GetTextToCharNew(e, nC, Chr(13))

                    ' There is one line per level J from 0 to nST, and each line holds 81 fields:
                    ' the level, then 20 values for each of SpLI, SpLJ, SpRI and SpRJ in the same
                    ' order.
                    For J = 0 To nST
                        ReadFileLineAndResetN(e, nFILE, nC)
                        ' EL is indexed by level only, so every stage rewrites the same entries
                        ' and the values from the last stage read are the ones left.
                        MyW.EL(J) = GetTextToCharNew(e, nC, D) 'LEVEL
                        ' Spring arrays are indexed first by level J, then by stage I, so stage 1
                        ' at level 4 lands in SpLI(4).Fr(1).
                        MyW.SpLI(J).Fr(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpLI(J).c(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpLI(J).b(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpLI(J).bA(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpLI(J).bP(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpLI(J).IsActive(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpLI(J).IsSubmerged(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpLI(J).R(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpLI(J).Rmin(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpLI(J).R0(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpLI(J).Rmax(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpLI(J).Sa(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpLI(J).So(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpLI(J).Sp(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpLI(J).Sv(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpLI(J).x(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpLI(J).x0(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpLI(J).xMin(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpLI(J).xMax(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpLI(J).OCR(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpLJ(J).Fr(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpLJ(J).c(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpLJ(J).b(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpLJ(J).bA(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpLJ(J).bP(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpLJ(J).IsActive(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpLJ(J).IsSubmerged(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpLJ(J).R(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpLJ(J).Rmin(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpLJ(J).R0(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpLJ(J).Rmax(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpLJ(J).Sa(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpLJ(J).So(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpLJ(J).Sp(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpLJ(J).Sv(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpLJ(J).x(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpLJ(J).x0(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpLJ(J).xMin(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpLJ(J).xMax(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpLJ(J).OCR(I) = GetTextToCharNew(e, nC, D)

                        MyW.SpRI(J).Fr(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpRI(J).c(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpRI(J).b(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpRI(J).bA(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpRI(J).bP(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpRI(J).IsActive(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpRI(J).IsSubmerged(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpRI(J).R(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpRI(J).Rmin(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpRI(J).R0(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpRI(J).Rmax(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpRI(J).Sa(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpRI(J).So(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpRI(J).Sp(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpRI(J).Sv(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpRI(J).x(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpRI(J).x0(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpRI(J).xMin(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpRI(J).xMax(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpRI(J).OCR(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpRJ(J).Fr(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpRJ(J).c(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpRJ(J).b(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpRJ(J).bA(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpRJ(J).bP(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpRJ(J).IsActive(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpRJ(J).IsSubmerged(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpRJ(J).R(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpRJ(J).Rmin(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpRJ(J).R0(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpRJ(J).Rmax(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpRJ(J).Sa(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpRJ(J).So(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpRJ(J).Sp(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpRJ(J).Sv(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpRJ(J).x(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpRJ(J).x0(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpRJ(J).xMin(I) = GetTextToCharNew(e, nC, D)
                        MyW.SpRJ(J).xMax(I) = GetTextToCharNew(e, nC, D)
                        ' The last field is closed by the carriage return because no delimiter
                        ' follows it on the line.
                        MyW.SpRJ(J).OCR(I) = GetTextToCharNew(e, nC, Chr(13))

                    Next
                    ' Progress moves one step per completed stage, so a full read ends at P0 + nSP
                    ' + 1.
                    PVAL += 1
                    UpdateProgressBar(PG, PVAL)
                    PG.Refresh()
                Next

            Catch ex As Exception
                ' Any exception raised while reading or storing lands here. One more line is
                ' consumed and progress is set to one step per stage from where this wall began,
                ' so the bar still advances when the results cannot be read.
                ReadFileLineAndResetN(e, nFILE, nC)
                ' The extra line is taken at whatever point reading stopped, so the caller's place
                ' in the file after return depends on where the exception arose.
                EST = GetTextToCharNew(e, nC, Chr(13))
                ' This is the same value a full read reaches. With P0 = 10 and nSP = 2 the bar
                ' ends at 13 whether the failure came in stage 0 or stage 2, and a failure before
                ' nSP is read gives 11.
                PVAL = P0 + Math.Max(nSP, 0) + 1
                UpdateProgressBar(PG, PVAL)
                PG.Refresh()
            End Try
        End Sub
    End Class
End Module
