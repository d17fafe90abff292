' Loads one wall's result table from an open text file into the wall's two-dimensional result
' arrays, moving a progress bar on once per stage. A title line is skipped. A header then gives
' the two upper bounds M and I, and a second header gives a flag that decides whether dxSlave is
' filled. Each stage 0..M has three skipped lines followed by I+1 delimited rows, with one value
' per array at (row, stage). A malformed or short file lands in the Catch, which still advances
' the progress count for the stages not read.
Partial Module MOD_ResultsFile
    Partial Public Class ResultsFile

        ''' <summary>
        ''' e holds the current line and nC the read position within it. Both are ByRef, so the
        ''' caller continues from wherever this routine leaves them, and PVAL carries the progress
        ''' count back out.
        ''' </summary>
        Public Sub ReadWallTableResultsToText(ByRef W As Wall, ByRef nC As Integer, ByRef e As String, ByRef MyVER As Double, ByRef D As String, ByRef PG As ProgressBar, ByRef PVAL As Integer, ByRef nFILE As Integer)

            Dim item As Integer, M As Integer, I As Integer, slaveAvailable As Boolean

            ' The first line is a title; its text is read into T and discarded.
            ReadFileLineAndResetN(e, nFILE, nC)

            Dim T As String
            T = GetTextToCharNew(e, nC, vbNewLine)

            Try
                ReadFileLineAndResetN(e, nFILE, nC)
                M = GetTextToCharNew(e, nC, D)
                I = GetTextToCharNew(e, nC, vbNewLine)
                ' A negative bound is treated as a bad file and sent to the Catch rather than
                ' giving an empty loop.
                If M < 0 Or I < 0 Then Throw New Exception
                ReadFileLineAndResetN(e, nFILE, nC)
                T = GetTextToCharNew(e, nC, D)
                ' VB converts the text to Boolean here, so a value it cannot read as a Boolean
                ' also ends in the Catch.
                slaveAvailable = T

                If slaveAvailable = True Then
                    ' dxSlave is the only array resized here. The others are written without
                    ' ReDim, so they must already cover index (I, M), or the write throws into the
                    ' Catch.
                    ReDim W.dxSlave(I, M)
                Else
                    W.dxSlave = Nothing
                End If

                ' Each stage starts with three header lines that carry no data.
                For item = 0 To M
                    ReadFileLineAndResetN(e, nFILE, nC)
                    T = GetTextToCharNew(e, nC, vbNewLine)
                    ReadFileLineAndResetN(e, nFILE, nC)
                    T = GetTextToCharNew(e, nC, vbNewLine)
                    ReadFileLineAndResetN(e, nFILE, nC)
                    T = GetTextToCharNew(e, nC, vbNewLine)
                    For middle = 0 To I
                        ReadFileLineAndResetN(e, nFILE, nC)
                        ' The first field of each row is read and skipped.
                        T = GetTextToCharNew(e, nC, D)
                        W.M(middle, item) = GetTextToCharNew(e, nC, D)
                        W.VI(middle, item) = GetTextToCharNew(e, nC, D)
                        W.VJ(middle, item) = GetTextToCharNew(e, nC, D)
                        W.dx(middle, item) = GetTextToCharNew(e, nC, D)
                        ' With the flag off, this field is absent from the row, so every later
                        ' column shifts by one; the flag must match how the file was written.
                        If slaveAvailable = True Then W.dxSlave(middle, item) = GetTextToCharNew(e, nC, D)

                        W.P(middle, item) = GetTextToCharNew(e, nC, D)
                        W.HTL(middle, item) = GetTextToCharNew(e, nC, D)
                        W.HTR(middle, item) = GetTextToCharNew(e, nC, D)
                        W.WpresL(middle, item) = GetTextToCharNew(e, nC, D)
                        W.WpresR(middle, item) = GetTextToCharNew(e, nC, D)
                        W.Wnet(middle, item) = GetTextToCharNew(e, nC, D)
                        W.iHydL(middle, item) = GetTextToCharNew(e, nC, D)
                        W.iHydR(middle, item) = GetTextToCharNew(e, nC, D)
                        W.TpresI(middle, item) = GetTextToCharNew(e, nC, D)
                        W.TpresJ(middle, item) = GetTextToCharNew(e, nC, D)
                        W.WpresL(middle, item) = GetTextToCharNew(e, nC, D)
                        W.WpresR(middle, item) = GetTextToCharNew(e, nC, D)
                        W.QpresI(middle, item) = GetTextToCharNew(e, nC, D)
                        W.QpresJ(middle, item) = GetTextToCharNew(e, nC, D)
                        W.SvL(middle, item) = GetTextToCharNew(e, nC, D)
                        W.SvR(middle, item) = GetTextToCharNew(e, nC, D)
                        W.SvTL(middle, item) = GetTextToCharNew(e, nC, D)
                        W.SvTR(middle, item) = GetTextToCharNew(e, nC, D)
                        W.EQI(middle, item) = GetTextToCharNew(e, nC, D)
                        W.EQJ(middle, item) = GetTextToCharNew(e, nC, D)
                        W.EQIw(middle, item) = GetTextToCharNew(e, nC, D)
                        W.EQJw(middle, item) = GetTextToCharNew(e, nC, D)
                        W.MultL(middle, item) = GetTextToCharNew(e, nC, D)
                        W.MultR(middle, item) = GetTextToCharNew(e, nC, D)
                        W.VultL(middle, item) = GetTextToCharNew(e, nC, D)
                        W.VultR(middle, item) = GetTextToCharNew(e, nC, D)

                        W.EI(middle, item) = GetTextToCharNew(e, nC, D)
                        W.EIeff(middle, item) = GetTextToCharNew(e, nC, D)
                        W.an(middle, item) = GetTextToCharNew(e, nC, D)
                        W.WI(middle, item) = GetTextToCharNew(e, nC, D)
                        W.WJ(middle, item) = GetTextToCharNew(e, nC, D)
                        W.WIL(middle, item) = GetTextToCharNew(e, nC, D)
                        W.WJL(middle, item) = GetTextToCharNew(e, nC, D)
                        W.StressCheck(middle, item) = GetTextToCharNew(e, nC, D)
                        W.StressCheckM(middle, item) = GetTextToCharNew(e, nC, D)
                        W.StressCheckV(middle, item) = GetTextToCharNew(e, nC, D)

                        W.FIC(middle, item) = GetTextToCharNew(e, nC, D)
                        ' The last field ends at the line break instead of the delimiter.
                        W.FIS(middle, item) = GetTextToCharNew(e, nC, vbNewLine)

                    Next middle

                    ' Progress advances by one per completed stage, not per row.
                    PVAL = PVAL + 1
                    UpdateProgressBar(PG, PVAL)
                    PG.Refresh()
                Next item

            Catch ex As Exception


                ' After a failure, one more line is read and dropped before the routine returns.
                ReadFileLineAndResetN(e, nFILE, nC)
                T = GetTextToCharNew(e, nC, vbNewLine)

                ' This adds the same as a full table when M equals nST, less the stages already counted.
                PVAL = PVAL + (nST + 1 - item)
                UpdateProgressBar(PG, PVAL)
                PG.Refresh()
            End Try

        End Sub

    End Class
End Module
