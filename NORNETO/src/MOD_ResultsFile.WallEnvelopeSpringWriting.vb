' Writes one wall's envelope results and its soil spring tables as delimited text, and reads a
' wall's results block back in a fixed order of sections. The envelope writer appends to a
' caller-owned string, while the soil spring writer prints to the open file number nFILE. Both
' writers follow the same layout: a count line, a header of column names, then data rows. If
' anything in the block throws, each writer replaces its partial output with a count of -1 and a
' short "do not exist" message. The reader sizes the wall's arrays from its first line, then hands
' the shared line buffer and cursor to each section reader in turn, advancing a progress bar as it
' goes.
Option Strict Off
Option Explicit On

Partial Module MOD_ResultsFile

    Partial Public Class ResultsFile

        ''' <summary>
        ''' Appends to e, using D between values and CrLf at line ends, without touching any file.
        ''' The layout is: a caption, a line holding MCOL, a 20-name header, MCOL + 1 rows, then an
        ''' 18-name summary header and one line of scalars. For example, if M has upper bounds 4 and
        ''' 2, it writes "4" and five rows, for j = 0 to 4.
        ''' </summary>
        Sub WriteWallEnvelopeResultsToText(ByRef MyW As ModMain.Wall, ByRef e As String, ByRef MyVER As Double, ByRef D As String)

            Dim i, j, SS, MCOL As Integer
            Dim UnitF, UnitM, UnitD, UnitS, UnitKS, UnitL As String

            UnitF = GeneralInfo.UnitF
            UnitM = GeneralInfo.UnitM
            UnitD = GeneralInfo.UnitD
            UnitS = GeneralInfo.UnitS
            UnitKS = GeneralInfo.UnitF & "/" & GeneralInfo.UnitL
            UnitL = GeneralInfo.UnitL

            e = e & "* Wall " & MyW.Name & ", Envelope and other results for wall spacing " & MyW.S & ControlChars.CrLf
            ' Marks the end of the caption, so the Catch can cut away any partial table and still
            ' keep the caption line.
            Dim nStart As Integer = e.Length

            Try
                ' MCOL sets the row count. SS is only checked for sign; an empty dimension gives
                ' -1, and a missing M throws, so both cases reach the Catch.
                MCOL = MyW.M.GetUpperBound(0)
                SS = MyW.M.GetUpperBound(1)
                If SS < 0 Or MCOL < 0 Then Throw New System.Exception

                ' The count comes first so that a reader knows how many rows follow the header.
                e = e & MCOL & ControlChars.CrLf
                ' The header names 20 columns, but each row below carries two more values, BL and
                ' BR, after nPoissonJ.
                e = e & "EL" & D
                e = e & "MenvN" & D
                e = e & "MenvP" & D
                e = e & "MenvNglobal" & D
                e = e & "MenvPglobal" & D
                e = e & "Mcrack" & D
                e = e & "VIenvN" & D
                e = e & "VJenvN" & D
                e = e & "VIenvP" & D
                e = e & "VJenvP" & D
                e = e & "VIenvGlobalN" & D
                e = e & "VJenvGlobalN" & D
                e = e & "VIenvGlobalP" & D
                e = e & "VJenvGlobalP" & D
                e = e & "DXenvN" & D
                e = e & "DXenvP" & D
                e = e & "DXenvGlobalN" & D
                e = e & "DXenvGlobalP" & D
                e = e & "nPoissonI" & D
                e = e & "nPoissonJ" & ControlChars.CrLf

                'Bandaid 3/8/2016
                If MyW.BL.GetUpperBound(0) <> MCOL Then
                    ' The row loop reads BL(j) and BR(j) up to MCOL, so both arrays are resized to
                    ' match first, keeping their existing entries. The new last slot then copies
                    ' the one before it. For example, if BL ends at 3 and MCOL is 4, then BL(4) =
                    ' BL(3). When MCOL is 0, the array is only resized.
                    ReDim Preserve MyW.BL(MCOL)
                    If MCOL > 0 Then MyW.BL(MCOL) = MyW.BL(MCOL - 1)
                End If
                If MyW.BR.GetUpperBound(0) <> MCOL Then
                    ReDim Preserve MyW.BR(MCOL)
                    If MCOL > 0 Then MyW.BR(MCOL) = MyW.BR(MCOL - 1)
                End If

                ' Every per-row array must have at least MCOL + 1 entries. A shorter one throws
                ' IndexOutOfRange, and the Catch then discards this wall's whole table.
                For j = 0 To MCOL
                    e = e & MyW.EL(j) & D
                    e = e & MyW.MenvN(j) & D
                    e = e & MyW.MenvP(j) & D
                    e = e & MyW.MenvNglobal(j) & D
                    e = e & MyW.MenvPglobal(j) & D
                    e = e & MyW.Mcrack(j) & D
                    e = e & MyW.VIenvN(j) & D
                    e = e & MyW.VJenvN(j) & D
                    e = e & MyW.VIenvP(j) & D
                    e = e & MyW.VJenvP(j) & D
                    e = e & MyW.VIenvGlobalN(j) & D
                    e = e & MyW.VJenvGlobalN(j) & D
                    e = e & MyW.VIenvGlobalP(j) & D
                    e = e & MyW.VJenvGlobalP(j) & D
                    e = e & MyW.DXenvN(j) & D
                    e = e & MyW.DXenvP(j) & D
                    e = e & MyW.DXenvNglobal(j) & D
                    e = e & MyW.DXenvPglobal(j) & D
                    e = e & MyW.nPoissonI(j) & D
                    e = e & MyW.nPoissonJ(j) & D
                    e = e & MyW.BL(j) & D
                    e = e & MyW.BR(j) & ControlChars.CrLf
                Next j

                ' These names keep a trailing space before the delimiter, and they are written
                ' exactly as they appear.
                e = e & "MmaxN " & D
                e = e & "MmaxP " & D
                e = e & "MmaxNglobal " & D
                e = e & "MmaxPglobal " & D
                e = e & "McapCritL " & D
                e = e & "McapCritR " & D
                e = e & "VmaxN " & D
                e = e & "VmaxP " & D
                e = e & "VmaxGlobal " & D
                e = e & "VminGlobal " & D
                e = e & "VcapCritL " & D
                e = e & "VcapCritR " & D
                e = e & "STRmax " & D
                e = e & "STRmaxM " & D
                e = e & "STRmaxV " & D
                e = e & "i_STRmax " & D
                e = e & "i_STRmaxM " & D
                e = e & "i_STRmaxV" & ControlChars.CrLf

                ' Scalar values in the same order as the summary header, 18 in all, ending the
                ' wall's block.
                e = e & MyW.MmaxN & D
                e = e & MyW.MmaxP & D
                e = e & MyW.MmaxNglobal & D
                e = e & MyW.MmaxPglobal & D
                e = e & MyW.McapCritL & D
                e = e & MyW.McapCritR & D
                e = e & MyW.VmaxN & D
                e = e & MyW.VmaxP & D
                e = e & MyW.VmaxGlobal & D
                e = e & MyW.VminGlobal & D
                e = e & MyW.VcapCritL & D
                e = e & MyW.VcapCritR & D
                e = e & MyW.STRmax & D
                e = e & MyW.STRmaxM & D
                e = e & MyW.STRmaxV & D
                e = e & MyW.i_STRmax & D
                e = e & MyW.i_STRmaxM & D
                e = e & MyW.i_STRmaxV & ControlChars.CrLf

            Catch exI As Exception
                ' Rolls e back to just after the caption, then writes -1 as the count. For
                ' example, if the failure happens in row 3, the header and rows 0 to 2 are
                ' removed, and the block reads caption, "-1", message.
                e = e.Substring(0, nStart)
                MCOL = -1
                e = e & MCOL & ControlChars.CrLf
                e = e & "* results for this wall do not exist." & ControlChars.CrLf

            End Try
        End Sub

        ''' <summary>
        ''' Prints the caption straight to nFILE. Everything after it is gathered in sb and printed
        ''' only once every stage is done. A failure part way through therefore leaves only the
        ''' caption, followed by the fallback lines. For each stage j it writes a caption line, an
        ''' 81-column header, and SS + 1 rows.
        ''' </summary>
        Sub WriteWallSoilSpringResultsToText(ByRef MyW As ModMain.Wall, ByRef MyVER As Double, ByRef D As String, ByRef PG As ProgressBar, ByRef PVAL As Integer, ByRef nFILE As Integer)

            Dim l As String
            Dim j, SS, MCOL As Integer
            Dim i As Integer
            Dim sb As New System.Text.StringBuilder
            Dim UnitF, UnitM, UnitD, UnitS, UnitKS, UnitL As String

            UnitF = GeneralInfo.UnitF
            UnitM = GeneralInfo.UnitM
            UnitD = GeneralInfo.UnitD
            UnitS = GeneralInfo.UnitS
            UnitKS = GeneralInfo.UnitF & "/" & GeneralInfo.UnitL
            UnitL = GeneralInfo.UnitL

            l = l & "* Wall " & MyW.Name & ", table of soil spring data and results"
            PrintLine(nFILE, l)
            l = ""

            'Banana code that needs to be taken out behind the woodshed and shot at some day...
            Try
                ' SS comes from the spring array SpLI. Here MCOL is taken from the second
                ' dimension of M, whereas the envelope writer takes it from the first. A negative
                ' value or a missing array sends control to the Catch.
                SS = MyW.SpLI.GetUpperBound(0)
                MCOL = MyW.M.GetUpperBound(1)
                If MCOL < 0 Or SS < 0 Then Throw New System.Exception

                ' The count line gives MCOL, then SS, separated by D. These are the bounds of the
                ' stage loop and the row loop below.
                l = l & MCOL & D & SS
                sb.Append(l).Append(ControlChars.CrLf)
                l = ""

                ' The outer loop runs once per stage j. Each spring's per-stage arrays are indexed
                ' by j, so each one needs at least MCOL + 1 entries.
                For j = 0 To MCOL

                    ' The embedded CrLf plus the appended CrLf puts the stage caption and
                    ' the column names on separate lines.
                    l = l & "* Wall Soil Spring Results: " & MyW.Name & ", Stage " & j & ControlChars.CrLf
                    ' The header is Elev plus 20 fields for each of the groups LI, LJ, RI and RJ:
                    ' 1 + 4 × 20 = 81 columns, in the same order as the row values.
                    l = l & "Elev." & D
                    l = l & "LI.Fr" & D
                    l = l & "LI.c" & D
                    l = l & "LI.b" & D
                    l = l & "LI.bA" & D
                    l = l & "LI.bP" & D
                    l = l & "LI.IsActive" & D
                    l = l & "LI.IsSubmerged" & D
                    l = l & "LI.R" & D
                    l = l & "LI.Rmin" & D
                    l = l & "LI.R0" & D
                    l = l & "LI.Rmax" & D
                    l = l & "LI.Sa" & D
                    l = l & "LI.So" & D
                    l = l & "LI.Sp" & D
                    l = l & "LI.Sv" & D
                    l = l & "LI.x" & D
                    l = l & "LI.x0" & D
                    l = l & "LI.xMin" & D
                    l = l & "LI.xMax" & D
                    l = l & "LI.OCR" & D

                    l = l & "LJ.Fr" & D
                    l = l & "LJ.c" & D
                    l = l & "LJ.b" & D
                    l = l & "LJ.bA" & D
                    l = l & "LJ.bP" & D
                    l = l & "LJ.IsActive" & D
                    l = l & "LJ.IsSubmerged" & D
                    l = l & "LJ.R" & D
                    l = l & "LJ.Rmin" & D
                    l = l & "LJ.R0" & D
                    l = l & "LJ.Rmax" & D
                    l = l & "LJ.Sa" & D
                    l = l & "LJ.So" & D
                    l = l & "LJ.Sp" & D
                    l = l & "LJ.Sv" & D
                    l = l & "LJ.x" & D
                    l = l & "LJ.x0" & D
                    l = l & "LJ.xMin" & D
                    l = l & "LJ.xMax" & D
                    l = l & "LJ.OCR" & D

                    l = l & "RI.Fr" & D
                    l = l & "RI.c" & D
                    l = l & "RI.b" & D
                    l = l & "RI.bA" & D
                    l = l & "RI.bP" & D
                    l = l & "RI.IsActive" & D
                    l = l & "RI.IsSubmerged" & D
                    l = l & "RI.R" & D
                    l = l & "RI.Rmin" & D
                    l = l & "RI.R0" & D
                    l = l & "RI.Rmax" & D
                    l = l & "RI.Sa" & D
                    l = l & "RI.So" & D
                    l = l & "RI.Sp" & D
                    l = l & "RI.Sv" & D
                    l = l & "RI.x" & D
                    l = l & "RI.x0" & D
                    l = l & "RI.xMin" & D
                    l = l & "RI.xMax" & D
                    l = l & "RI.OCR" & D

                    l = l & "RJ.Fr" & D
                    l = l & "RJ.c" & D
                    l = l & "RJ.b" & D
                    l = l & "RJ.bA" & D
                    l = l & "RJ.bP" & D
                    l = l & "RJ.IsActive" & D
                    l = l & "RJ.IsSubmerged" & D
                    l = l & "RJ.R" & D
                    l = l & "RJ.Rmin" & D
                    l = l & "RJ.R0" & D
                    l = l & "RJ.Rmax" & D
                    l = l & "RJ.Sa" & D
                    l = l & "RJ.So" & D
                    l = l & "RJ.Sp" & D
                    l = l & "RJ.Sv" & D
                    l = l & "RJ.x" & D
                    l = l & "RJ.x0" & D
                    l = l & "RJ.xMin" & D
                    l = l & "RJ.xMax" & D
                    ' The last name gets no trailing D, so the line does not end with an empty
                    ' column. The row loop does the same at its last value.
                    l += "RJ.OCR"
                    sb.Append(l).Append(ControlChars.CrLf)
                    l = ""

                    For i = 0 To SS

                        ' EL is indexed by the row i here, up to SS, so it needs at least SS + 1
                        ' entries. Boolean fields such as IsActive become "True" or "False"
                        ' through &.
                        l = l & MyW.EL(i) & D

                        l = l & MyW.SpLI(i).Fr(j) & D
                        l = l & MyW.SpLI(i).c(j) & D
                        l = l & MyW.SpLI(i).b(j) & D
                        l = l & MyW.SpLI(i).bA(j) & D
                        l = l & MyW.SpLI(i).bP(j) & D
                        l = l & MyW.SpLI(i).IsActive(j) & D
                        l = l & MyW.SpLI(i).IsSubmerged(j) & D
                        l = l & MyW.SpLI(i).R(j) & D
                        l = l & MyW.SpLI(i).Rmin(j) & D
                        l = l & MyW.SpLI(i).R0(j) & D
                        l = l & MyW.SpLI(i).Rmax(j) & D
                        l = l & MyW.SpLI(i).Sa(j) & D
                        l = l & MyW.SpLI(i).So(j) & D
                        l = l & MyW.SpLI(i).Sp(j) & D
                        l = l & MyW.SpLI(i).Sv(j) & D
                        l = l & MyW.SpLI(i).x(j) & D
                        l = l & MyW.SpLI(i).x0(j) & D
                        l = l & MyW.SpLI(i).xMin(j) & D
                        l = l & MyW.SpLI(i).xMax(j) & D
                        l = l & MyW.SpLI(i).OCR(j) & D

                        l = l & MyW.SpLJ(i).Fr(j) & D
                        l = l & MyW.SpLJ(i).c(j) & D
                        l = l & MyW.SpLJ(i).b(j) & D
                        l = l & MyW.SpLJ(i).bA(j) & D
                        l = l & MyW.SpLJ(i).bP(j) & D
                        l = l & MyW.SpLJ(i).IsActive(j) & D
                        l = l & MyW.SpLJ(i).IsSubmerged(j) & D
                        l = l & MyW.SpLJ(i).R(j) & D
                        l = l & MyW.SpLJ(i).Rmin(j) & D
                        l = l & MyW.SpLJ(i).R0(j) & D
                        l = l & MyW.SpLJ(i).Rmax(j) & D
                        l = l & MyW.SpLJ(i).Sa(j) & D
                        l = l & MyW.SpLJ(i).So(j) & D
                        l = l & MyW.SpLJ(i).Sp(j) & D
                        l = l & MyW.SpLJ(i).Sv(j) & D
                        l = l & MyW.SpLJ(i).x(j) & D
                        l = l & MyW.SpLJ(i).x0(j) & D
                        l = l & MyW.SpLJ(i).xMin(j) & D
                        l = l & MyW.SpLJ(i).xMax(j) & D
                        l = l & MyW.SpLJ(i).OCR(j) & D

                        l = l & MyW.SpRI(i).Fr(j) & D
                        l = l & MyW.SpRI(i).c(j) & D
                        l = l & MyW.SpRI(i).b(j) & D
                        l = l & MyW.SpRI(i).bA(j) & D
                        l = l & MyW.SpRI(i).bP(j) & D
                        l = l & MyW.SpRI(i).IsActive(j) & D
                        l = l & MyW.SpRI(i).IsSubmerged(j) & D
                        l = l & MyW.SpRI(i).R(j) & D
                        l = l & MyW.SpRI(i).Rmin(j) & D
                        l = l & MyW.SpRI(i).R0(j) & D
                        l = l & MyW.SpRI(i).Rmax(j) & D
                        l = l & MyW.SpRI(i).Sa(j) & D
                        l = l & MyW.SpRI(i).So(j) & D
                        l = l & MyW.SpRI(i).Sp(j) & D
                        l = l & MyW.SpRI(i).Sv(j) & D
                        l = l & MyW.SpRI(i).x(j) & D
                        l = l & MyW.SpRI(i).x0(j) & D
                        l = l & MyW.SpRI(i).xMin(j) & D
                        l = l & MyW.SpRI(i).xMax(j) & D
                        l = l & MyW.SpRI(i).OCR(j) & D

                        l = l & MyW.SpRJ(i).Fr(j) & D
                        l = l & MyW.SpRJ(i).c(j) & D
                        l = l & MyW.SpRJ(i).b(j) & D
                        l = l & MyW.SpRJ(i).bA(j) & D
                        l = l & MyW.SpRJ(i).bP(j) & D
                        l = l & MyW.SpRJ(i).IsActive(j) & D
                        l = l & MyW.SpRJ(i).IsSubmerged(j) & D
                        l = l & MyW.SpRJ(i).R(j) & D
                        l = l & MyW.SpRJ(i).Rmin(j) & D
                        l = l & MyW.SpRJ(i).R0(j) & D
                        l = l & MyW.SpRJ(i).Rmax(j) & D
                        l = l & MyW.SpRJ(i).Sa(j) & D
                        l = l & MyW.SpRJ(i).So(j) & D
                        l = l & MyW.SpRJ(i).Sp(j) & D
                        l = l & MyW.SpRJ(i).Sv(j) & D
                        l = l & MyW.SpRJ(i).x(j) & D
                        l = l & MyW.SpRJ(i).x0(j) & D
                        l = l & MyW.SpRJ(i).xMin(j) & D
                        l = l & MyW.SpRJ(i).xMax(j) & D
                        l &= MyW.SpRJ(i).OCR(j)
                        sb.Append(l).Append(ControlChars.CrLf)
                        l = ""

                    Next i
                    ' Progress advances once per stage. For example, MCOL = 3 gives four
                    ' increments.
                    PVAL += 1
                    UpdateProgressBar(PG, PVAL)
                    PG.Refresh()

                Next j
                ' Print adds no line end here, because every line in sb already ends with CrLf.
                Print(nFILE, sb.ToString())

            Catch exI As Exception

                l = ""
                MCOL = -1
                SS = -1
                ' Writes "-1", D, "-1" in place of the count line, followed by the message.
                ' PrintLine closes the line.
                l = l & MCOL & D & SS & ControlChars.CrLf
                l += "* Soil spring results for this wall do not exist."
                PrintLine(nFILE, l)
                l = ""
                ' Advances the progress value by nST + 1 in one step, in place of the per-stage
                ' increments.
                PVAL += nST + 1
                UpdateProgressBar(PG, PVAL)
                PG.Refresh()

            End Try

        End Sub

        ''' <summary>
        ''' Each section reader takes the same nFILE, line buffer e and cursor nC. The call order
        ''' below must therefore match the order of the sections in the file, or each reader would
        ''' parse the wrong section's lines.
        ''' </summary>
        Sub ReadWallResults(ByRef MyW As ModMain.Wall, ByRef nC As Integer, ByRef e As String, ByRef MyVER As Double, ByRef D As String, ByRef DS As MOD_DesignSections.DesignSection, ByRef PG As ProgressBar, ByRef PVAL As Integer, ByRef nFILE As Integer, ByRef Windex As Integer)

            Dim a, b As Integer
            Dim u As String

            ' Reads the block's first line into e and resets nC. Two values are then parsed from
            ' it: the first up to D, the second up to the line break.
            ReadFileLineAndResetN(e, nFILE, nC)
            a = GetTextToCharNew(e, nC, D)
            b = GetTextToCharNew(e, nC, vbCrLf)

            ' If either value is negative, the whole block is skipped. The wall's arrays are then
            ' not resized and no progress is added.
            If a < 0 Or b < 0 Then GoTo JustBail
            ' b sizes the wall's result arrays before any section reader fills them. Here a is
            ' only checked for its sign.
            RedimensionWallParameters(MyW, b, DS, False, 0, Windex)

            Call ReadWallEnvelopeResultsToText(MyW, nC, e, MyVER, D, nFILE)
            PVAL = PVAL + 1
            UpdateProgressBar(PG, PVAL)
            PG.Refresh()

            ' The line between sections is read and its text kept in u without being examined.
            ' This only moves past that line before the next reader starts.
            ReadFileLineAndResetN(e, nFILE, nC)
            u = GetTextToCharNew(e, nC, vbCrLf)

            Call ReadWallShearRequirements(MyW, nC, e, MyVER, D, nFILE)
            PVAL = PVAL + 1
            UpdateProgressBar(PG, PVAL)
            PG.Refresh()

            ReadFileLineAndResetN(e, nFILE, nC)
            u = GetTextToCharNew(e, nC, vbCrLf)

            Call ReadWallTableSummaryItems(MyW, nC, e, MyVER, D, nFILE)
            PVAL = PVAL + 1
            UpdateProgressBar(PG, PVAL)
            PG.Refresh()

            ReadFileLineAndResetN(e, nFILE, nC)
            u = GetTextToCharNew(e, nC, vbCrLf)

            ' The table reader and the soil spring reader receive PG and PVAL by reference. No
            ' increment follows them here.
            Call ReadWallTableResultsToText(MyW, nC, e, MyVER, D, PG, PVAL, nFILE)

            ReadFileLineAndResetN(e, nFILE, nC)
            u = GetTextToCharNew(e, nC, vbCrLf)

            Call ReadWallSoilSpringResultsToText(MyW, nC, e, MyVER, D, PG, PVAL, nFILE)

            ' Consumes the line after the soil spring section, so the file is positioned past this
            ' wall's block.
            ReadFileLineAndResetN(e, nFILE, nC)
            u = GetTextToCharNew(e, nC, vbCrLf)

' Target of the early exit above. Nothing runs after it.
JustBail:

        End Sub

    End Class

End Module
