' Reads three kinds of wall-element result tables from an open results file into the arrays of a
' WallElement: per-stage detail rows, per-stage summary rows and shear-reinforcement checks. Each
' record is fetched as one line with ReadFileLineAndResetN. It is then split field by field with
' GetTextToCharNew, where D separates fields and Chr(13) ends the last one, so fields must be read
' in exactly the file's order. All three methods share the line buffer e, the cursor nC and the
' file number nFILE by reference, so a caller chains them in the order the sections appear in the
' file. The first two methods recover from any failed read by consuming one more line and
' returning.
Imports NORNETO.ModMain
Partial Module MOD_ResultsFile

    Partial Public Class ResultsFile


        ''' <summary>
        ''' The count line holds nSeg and nTvalues, and both are inclusive upper bounds: nSeg = 2
        ''' and nTvalues = 4 read 3 stages of 5 rows each. The 2-D arrays of W are not resized here,
        ''' so they must already cover those bounds; an index past them raises an exception that
        ''' lands in the Catch.
        ''' </summary>
        Public Sub ReadWallElementTableResultsToText(ByRef W As WallElement, ByRef nC As Integer, ByRef e As String, ByRef MyVER As Double, ByRef D As String, ByRef PG As System.Windows.Forms.ProgressBar, ByRef PVAL As Integer, ByRef nFILE As Integer)
            ReadFileLineAndResetN(e, nFILE, nC)
            Dim Throw_away As String = NORNETO.GetTextToCharNew(e, nC, Chr(13))
            Dim nSeg, nTvalues, iST, n As Integer
            Try
                ReadFileLineAndResetN(e, nFILE, nC)
                nSeg = NORNETO.GetTextToCharNew(e, nC, D)
                nTvalues = NORNETO.GetTextToCharNew(e, nC, Chr(13))
                ' A negative count, or a field that does not convert to Integer, jumps to the
                ' Catch, which skips one line and advances the progress bar as if the section were
                ' complete.
                If nSeg < 0 Or nTvalues < 0 Then Throw New Exception
                For iST = 0 To nSeg
                    ' Each stage begins with three heading lines that carry no data.
                    ReadFileLineAndResetN(e, nFILE, nC)
                    Throw_away = NORNETO.GetTextToCharNew(e, nC, Chr(13))
                    ReadFileLineAndResetN(e, nFILE, nC)
                    Throw_away = NORNETO.GetTextToCharNew(e, nC, Chr(13))
                    ReadFileLineAndResetN(e, nFILE, nC)
                    Throw_away = NORNETO.GetTextToCharNew(e, nC, Chr(13))
                    For n = 0 To nTvalues
                        ReadFileLineAndResetN(e, nFILE, nC)
                        ' The leading field of each row is skipped, and the next fourteen are
                        ' stored at (row n, stage iST).
                        Throw_away = NORNETO.GetTextToCharNew(e, nC, D)
                        W.MI(n, iST) = NORNETO.GetTextToCharNew(e, nC, D)
                        W.MJ(n, iST) = NORNETO.GetTextToCharNew(e, nC, D)
                        W.VI(n, iST) = NORNETO.GetTextToCharNew(e, nC, D)
                        W.VJ(n, iST) = NORNETO.GetTextToCharNew(e, nC, D)
                        W.P(n, iST) = NORNETO.GetTextToCharNew(e, nC, D)
                        W.MultL(n, iST) = NORNETO.GetTextToCharNew(e, nC, D)
                        W.MultR(n, iST) = NORNETO.GetTextToCharNew(e, nC, D)
                        W.VultL(n, iST) = NORNETO.GetTextToCharNew(e, nC, D)
                        W.VultR(n, iST) = NORNETO.GetTextToCharNew(e, nC, D)
                        W.StressCheck(n, iST) = NORNETO.GetTextToCharNew(e, nC, D)
                        W.StressCheckM(n, iST) = NORNETO.GetTextToCharNew(e, nC, D)
                        W.StressCheckV(n, iST) = NORNETO.GetTextToCharNew(e, nC, D)
                        W.FIC(n, iST) = NORNETO.GetTextToCharNew(e, nC, D)
                        W.FIS(n, iST) = NORNETO.GetTextToCharNew(e, nC, Chr(13))
                    Next
                    ' The bar advances once per stage, so a complete section adds nSeg + 1.
                    PVAL += 1
                    UpdateProgressBar(PG, PVAL)
                    PG.Refresh()
                Next
            Catch ex As Exception
                ReadFileLineAndResetN(e, nFILE, nC)
                Throw_away = NORNETO.GetTextToCharNew(e, nC, Chr(13))
                ' This adds the class field nST plus one, less the stages already counted, not the
                ' local counts, so the bar's total must be built from the same field.
                PVAL += nST + 1 - iST
                ' Example: with nST = 2 and a failure during stage 1, stage 0 was already counted,
                ' so 2 is added and the total reaches 3, the same as after a full read.
                UpdateProgressBar(PG, PVAL)
                PG.Refresh()
            End Try
        End Sub
        ''' <summary>
        ''' Reads one summary line per stage into 18 one-dimensional arrays, which are reallocated
        ''' here to nSeg + 1 entries, so their earlier contents are lost. The file's column order
        ''' differs from the ReDim order: LagSpan and LagPressure come before the capacities, and
        ''' LagFSv comes before LagFSm.
        ''' </summary>
        Public Sub ReadWallElementTableSummaryItems(ByRef W As WallElement, ByRef nC As Integer, ByRef e As String, ByRef MyVER As Double, ByRef D As String, ByRef nFILE As Integer)
            ReadFileLineAndResetN(e, nFILE, nC)
            Dim Throw_away As String = NORNETO.GetTextToCharNew(e, nC, Chr(13))
            Dim nSeg, nST As Integer
            Try
                ReadFileLineAndResetN(e, nFILE, nC)
                nSeg = NORNETO.GetTextToCharNew(e, nC, Chr(13))
                ' A negative or non-numeric count reaches the Catch before the ReDim, which leaves
                ' W's arrays as they were. A failure inside the loop leaves them partly filled.
                If nSeg < 0 Then Throw New Exception
                ReadFileLineAndResetN(e, nFILE, nC)
                Throw_away = NORNETO.GetTextToCharNew(e, nC, Chr(13))
                ReDim W.MmaxST(nSeg), W.MminST(nSeg), W.VmaxST(nSeg), W.VminST(nSeg), W.PmaxST(nSeg), W.PminST(nSeg), W.STRmaxMST(nSeg), W.STRmaxVST(nSeg), W.STRmaxST(nSeg), W.LagMcap(nSeg), W.LagVcap(nSeg), W.LagFSm(nSeg), W.LagFSv(nSeg), W.LagM(nSeg), W.LagV(nSeg), W.LagP(nSeg), W.LagPressure(nSeg), W.LagSpan(nSeg)
                For nST = 0 To nSeg
                    ReadFileLineAndResetN(e, nFILE, nC)
                    ' The first field of each stage line is skipped.
                    Throw_away = NORNETO.GetTextToCharNew(e, nC, D)
                    W.MmaxST(nST) = NORNETO.GetTextToCharNew(e, nC, D)
                    W.MminST(nST) = NORNETO.GetTextToCharNew(e, nC, D)
                    W.VmaxST(nST) = NORNETO.GetTextToCharNew(e, nC, D)
                    W.VminST(nST) = NORNETO.GetTextToCharNew(e, nC, D)
                    W.PmaxST(nST) = NORNETO.GetTextToCharNew(e, nC, D)
                    W.PminST(nST) = NORNETO.GetTextToCharNew(e, nC, D)
                    W.STRmaxMST(nST) = NORNETO.GetTextToCharNew(e, nC, D)
                    W.STRmaxVST(nST) = NORNETO.GetTextToCharNew(e, nC, D)
                    W.STRmaxST(nST) = NORNETO.GetTextToCharNew(e, nC, D)
                    W.LagSpan(nST) = NORNETO.GetTextToCharNew(e, nC, D)
                    W.LagPressure(nST) = NORNETO.GetTextToCharNew(e, nC, D)
                    W.LagMcap(nST) = NORNETO.GetTextToCharNew(e, nC, D)
                    W.LagVcap(nST) = NORNETO.GetTextToCharNew(e, nC, D)
                    W.LagM(nST) = NORNETO.GetTextToCharNew(e, nC, D)
                    W.LagV(nST) = NORNETO.GetTextToCharNew(e, nC, D)
                    W.LagFSv(nST) = NORNETO.GetTextToCharNew(e, nC, D)
                    W.LagFSm(nST) = NORNETO.GetTextToCharNew(e, nC, D)
                    W.LagP(nST) = NORNETO.GetTextToCharNew(e, nC, Chr(13))
                Next
            Catch ex As Exception
                nSeg = -1
                ReadFileLineAndResetN(e, nFILE, nC)
                Throw_away = NORNETO.GetTextToCharNew(e, nC, Chr(13))
            End Try
        End Sub
        ''' <summary>
        ''' Unlike the other two readers, this one has no Try, so a count in N or a field that fails
        ''' conversion raises to the caller. The count is an inclusive bound: nH = 3 gives four
        ''' rows, and nH = -1 gives empty arrays and reads no rows.
        ''' </summary>
        Public Sub ReadWallElementShearRequirements(ByRef W As WallElement, ByRef nC As Integer, ByRef e As String, ByRef MyVER As Double, ByRef D As String, ByRef nFILE As Integer)
            ReadFileLineAndResetN(e, nFILE, nC)
            Dim N As String = NORNETO.GetTextToCharNew(e, nC, Chr(13))
            Dim nH, i As Integer
            nH = N
            ' Two heading lines follow the count and are skipped without parsing.
            ReadFileLineAndResetN(e, nFILE, nC)
            ReadFileLineAndResetN(e, nFILE, nC)
            ReDim W.Shear_ReinforcementIsChecked(nH), W.Shear_MaxSpaceV(nH), W.Shear_MinSpaceV(nH), W.Shear_MeetsSpacing(nH), W.Shear_MeetsMinSize(nH), W.Shear_MinSize(nH), W.Shear_MinShearAreaCode(nH), W.Shear_ShearAreaProvided(nH), W.Shear_MeetsMinArea(nH)

            For i = 0 To nH
                ' These rows have no leading field to skip, so their first field is stored
                ' directly.
                ReadFileLineAndResetN(e, nFILE, nC)
                W.Shear_ReinforcementIsChecked(i) = NORNETO.GetTextToCharNew(e, nC, D)
                W.Shear_MeetsMinArea(i) = NORNETO.GetTextToCharNew(e, nC, D)
                W.Shear_MinShearAreaCode(i) = NORNETO.GetTextToCharNew(e, nC, D)
                W.Shear_MaxSpaceV(i) = NORNETO.GetTextToCharNew(e, nC, D)
                W.Shear_MinSpaceV(i) = NORNETO.GetTextToCharNew(e, nC, D)
                W.Shear_MeetsSpacing(i) = NORNETO.GetTextToCharNew(e, nC, D)
                W.Shear_MinSize(i) = NORNETO.GetTextToCharNew(e, nC, D)
                W.Shear_MeetsMinSize(i) = NORNETO.GetTextToCharNew(e, nC, Chr(13))
            Next
        End Sub
    End Class
End Module
