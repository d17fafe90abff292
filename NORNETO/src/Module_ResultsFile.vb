' Saves one wall element's analysis results to the text file opened as nFile, and reads them back
' in the same order. The writer first puts out a header line with the element and stage upper
' bounds. Four sections follow: envelope, shear checks, per-stage summary and per-stage element
' table, each closed by a line holding "*  ". Section text is built in the shared string e, split
' by the delimiter D, and printed by WriteWallElementResults; only the element table prints
' itself. Each section advances the shared progress counter PVAL, and the reader reads the header
' and every marker line in step with this layout.
Partial Module MOD_ResultsFile
Partial Public Class ResultsFile
    ''' <summary>
    ''' Writes a whole wall element: the header, then each section followed by its marker line. A
    ''' failed or empty header writes "-1 D -1" and stops, which is the signal
    ''' ReadWallElementResults tests to skip the wall. On success PVAL rises by three here plus one
    ''' per stage inside the table writer.
    ''' </summary>
    Public Sub WriteWallElementResults(ByRef MyW As MOD_WallElements.WallElement, _
                                       ByRef e As String, _
                                       ByRef MyVER As Double, _
                                       ByRef D As String, _
                                       ByRef Pg As System.Windows.Forms.ProgressBar, _
                                       ByRef PVAL As Integer, _
                                       ByRef nFile As Integer)


        'line 1, write number of elements and number of stages in current wall
        Try
            ' GetUpperBound returns the last index, so a wall with 3 elements writes 2; an empty
            ' array gives -1, and a Nothing array throws into the Catch.
            Dim nEL As Integer = MyW.EL.GetUpperBound(0)
            Dim nST As Integer = MyW.IsActive.GetUpperBound(0)
            ' Forces the Catch for empty arrays so that both kinds of failure produce the same
            ' "-1" header.
            If nEL < 0 Or nST < 0 Then Throw New Exception
            e = e & nEL & D & nST
        Catch ex As Exception
            e = e & "-1" & D & "-1"
            ' Any text the caller left in e stays in front of the -1 values; e is then cleared for
            ' the caller.
            PrintLine(nFile, e) : e = ""
            Exit Sub
        End Try
        PrintLine(nFile, e)
        'Then, write envelope results
        e = ""
        ' The envelope writer only appends to e, so the printing happens here, after the marker is
        ' added.
        WriteWallElementEnvelopeResultsToText(MyW, e, MyVER, D)
        PVAL = PVAL + 1
        UpdateProgressBar(Pg, PVAL)
        Pg.Refresh()
        ' Section text already ends with vbCrLf, so the marker lands on its own line; the reader
        ' steps over this line after each section.
        e = e & "*  "
        PrintLine(nFile, e)
        'write the shear reinforcement results
        e = ""
        WriteWallElementShearRequirements(MyW, e, MyVER, D)
        PVAL = PVAL + 1
        UpdateProgressBar(Pg, PVAL)
        Pg.Refresh()
        e = e & "*  "
        PrintLine(nFile, e)
        'write table summary and other items
        e = ""
        WriteWallElementTableSummaryItems(MyW, e, MyVER, D)
        PVAL = PVAL + 1
        UpdateProgressBar(Pg, PVAL)
        Pg.Refresh()
        e = e & "*  "
        PrintLine(nFile, e)
        'write table of results
        e = ""
        ' This writer prints straight to the file, so e stays empty and only the marker line is
        ' printed after it.
        WriteWallElementTableResultsToText(MyW, MyVER, D, Pg, PVAL, nFile)
        e = e & "*  "
        PrintLine(nFile, e)
        e = ""
    End Sub
    ''' <summary>
    ''' Writes a title line and then a line "ST D EL". For each stage it then writes a title, a
    ''' column-name line, a unit line and one row per element. Rows are gathered in a StringBuilder
    ''' and printed once, so a failure part way leaves only the title and the -1 line in the file.
    ''' </summary>
    Public Sub WriteWallElementTableResultsToText(ByRef W As MOD_WallElements.WallElement,
                                               ByRef MyVER As Double,
                                               ByRef D As String,
                                               ByRef PG As System.Windows.Forms.ProgressBar,
                                               ByRef PVAL As Integer,
                                               ByRef nFILE As Integer)
        Dim S As String
        Dim sb As New System.Text.StringBuilder
        Dim ST, EL, e, j As Integer
        Dim UnitForce As String = MODprojectInfo.GeneralInfo.UnitF
        Dim UnitMoment As String = MODprojectInfo.GeneralInfo.UnitM
        Dim UnitDeflection As String = MODprojectInfo.GeneralInfo.UnitD
        Dim UnitStresses As String = MODprojectInfo.GeneralInfo.UnitS
        Dim UnitStress As String = MODprojectInfo.GeneralInfo.UnitF & "/" & MODprojectInfo.GeneralInfo.UnitL
        Dim UnitLength As String = MODprojectInfo.GeneralInfo.UnitL
        S = "* Wall element " & W.Name & ", table of results" : PrintLine(nFILE, S) : S = ""
        Try
            EL = W.EL.GetUpperBound(0) 'get the upper bound of elements
            ST = W.IsActive.GetUpperBound(0) 'get the upper bound of stages
            If ST < 0 Or EL < 0 Then Throw New Exception
            ' Here the stage bound comes first, the reverse of the wall header, which writes
            ' elements first.
            S = S & ST & D & EL : sb.Append(S).Append(vbCrLf) : S = ""
            For e = 0 To ST
                ' The embedded vbCrLf lets one line append emit the stage title, the column names
                ' and the units as separate lines.
                S = S & "* Wall element Results: " & W.Name & ", Stage " & (e) & vbCrLf
                S = S & "EL" & D : S = S & "MI" & D : S = S & "MJ" & D
                S = S & "VI" & D : S = S & "VJ" & D : S = S & "P" & D
                S = S & "MultL" & D : S = S & "MultR" & D : S = S & "VultL" & D
                S = S & "VultR" & D : S = S & "STR" & D
                S = S & "STRM" & D : S = S & "STRV" & D
                S = S & "FIC" & D : S = S & "FIS" & vbCrLf
                ' The unit line lines up with the 15 columns: length for EL, moment for MI, MJ,
                ' MultL and MultR, force for VI, VJ, P, VultL and VultR, and a dash for the last
                ' five columns.
                S = S & UnitLength & D
                S = S & UnitMoment & D : S = S & UnitMoment & D
                S = S & UnitForce & D : S = S & UnitForce & D : S = S & UnitForce & D
                S = S & UnitMoment & D : S = S & UnitMoment & D
                S = S & UnitForce & D : S = S & UnitForce & D
                S = S & "-" & D : S = S & "-" & D
                S = S & "-" & D
                S = S & "-" & D
                S = S & "-"
                sb.Append(S).Append(vbCrLf) : S = ""
                '2) next, write results for each element
                For j = 0 To EL
                    ' The result arrays are indexed (element, stage), so j walks the rows and the
                    ' Integer e picks the stage; W.EL(j) fills the label column.
                    S = S & CStr(W.EL(j)) & D
                    S = S & CStr(W.MI(j, e)) & D : S = S & CStr(W.MJ(j, e)) & D
                    S = S & CStr(W.VI(j, e)) & D : S = S & CStr(W.VJ(j, e)) & D
                    S = S & CStr(W.P(j, e)) & D
                    S = S & CStr(W.MultL(j, e)) & D : S = S & CStr(W.MultR(j, e)) & D
                    S = S & CStr(W.VultL(j, e)) & D
                    S = S & CStr(W.VultR(j, e)) & D
                    S = S & CStr(W.StressCheck(j, e)) & D
                    S = S & CStr(W.StressCheckM(j, e)) & D
                    S = S & CStr(W.StressCheckV(j, e)) & D
                    S = S & CStr(W.FIC(j, e)) & D
                    S = S & CStr(W.FIS(j, e))
                    sb.Append(S).Append(vbCrLf) : S = ""
                Next j
                ' One progress step per stage, so with stage bound 2 the bar advances three times
                ' on success.
                PVAL = PVAL + 1 : UpdateProgressBar(PG, PVAL) : PG.Refresh()
            Next e
            ' Print rather than PrintLine, because the buffered text already ends with vbCrLf.
            Print(nFILE, sb.ToString())
        Catch ex As Exception
            ' Writes the same "-1 D -1" shape as a failed wall header, so a reader sees a negative
            ' bound.
            ST = -1 : EL = -1 : S = ST & D & EL & vbCrLf
            S = S & "* results for this wall element do not exist."
            PrintLine(nFILE, S) : S = ""
            PVAL = PVAL + (nST + 1) : UpdateProgressBar(PG, PVAL) : PG.Refresh()
        End Try
    End Sub
    ''' <summary>
    ''' Appends the per-stage summary to e: title, stage bound, column names, then one row per stage
    ''' with the stage index followed by 18 values.
    ''' </summary>
    Public Sub WriteWallElementTableSummaryItems(ByRef W As MOD_WallElements.WallElement,
                                              ByRef e As String,
                                              ByRef MyVER As Double,
                                              ByRef D As String)
        Dim S As Integer
        Dim ST, j As Integer
        Dim UnitForce As String = MODprojectInfo.GeneralInfo.UnitF
        Dim UnitMoment As String = MODprojectInfo.GeneralInfo.UnitM
        Dim UnitDeflection As String = MODprojectInfo.GeneralInfo.UnitD
        Dim UnitStresses As String = MODprojectInfo.GeneralInfo.UnitS
        Dim UnitStress As String = MODprojectInfo.GeneralInfo.UnitF & "/" & MODprojectInfo.GeneralInfo.UnitL
        Dim UnitLength As String = MODprojectInfo.GeneralInfo.UnitL
        e = e & "* Wall " & W.Name & ", table of summary and other results" & vbCrLf
        ' nStart marks the end of the title, so a failure can cut any partial rows back to it.
        Dim nStart As Integer = e.Length
        Try
            ST = W.IsActive.GetUpperBound(0)
            If ST < 0 Then Throw New Exception
            e = e & ST & vbCrLf
            e = e & "Stage" & D : e = e & "MmaxST" & D : e = e & "MminST" & D
            e = e & "VmaxST" & D : e = e & "VminST" & D : e = e & "PmaxST" & D
            e = e & "PminST" & D : e = e & "STRmaxMST" & D : e = e & "STRmaxVST" & D
            e = e & "STRmaxST" & D : e = e & "LagSpan" & D : e = e & "LagPressure" & D
            e = e & "LagMcap" & D : e = e & "LagVcap" & D : e = e & "LagM" & D
            e = e & "LagV" & D : e = e & "LagFSv" & D : e = e & "LagFSm" & D : e = e & "LagP" & vbCrLf
            For j = 0 To ST
                e = e & CStr(j) & D
                e = e & CStr(W.MmaxST(j)) & D : e = e & CStr(W.MminST(j)) & D
                e = e & CStr(W.VmaxST(j)) & D : e = e & CStr(W.VminST(j)) & D
                e = e & CStr(W.PmaxST(j)) & D : e = e & CStr(W.PminST(j)) & D
                e = e & CStr(W.STRmaxMST(j)) & D : e = e & CStr(W.STRmaxVST(j)) & D
                e = e & CStr(W.STRmaxST(j)) & D : e = e & CStr(W.LagSpan(j)) & D
                e = e & CStr(W.LagPressure(j)) & D : e = e & CStr(W.LagMcap(j)) & D
                e = e & CStr(W.LagVcap(j)) & D : e = e & CStr(W.LagM(j)) & D
                e = e & CStr(W.LagV(j)) & D : e = e & CStr(W.LagFSv(j)) & D
                e = e & CStr(W.LagFSm(j)) & D : e = e & CStr(W.LagP(j)) & vbCrLf
            Next j
        Catch ex As Exception
            ' Truncating drops half-written rows when a summary array is short or Nothing; only
            ' the title, -1 and the note remain.
            e = e.Substring(0, nStart)
            ST = -1 : e = e & CStr(ST) & vbCrLf
            e = e & "* results for this wall do not exist." & vbCrLf
        End Try
    End Sub
    ''' <summary>
    ''' Appends the shear checks to e: stage bound, a note line, a column line, then one row of
    ''' eight values per stage. This section has no Try, so any exception from the arrays goes up to
    ''' the caller.
    ''' </summary>
    Public Sub WriteWallElementShearRequirements(ByRef W As MOD_WallElements.WallElement,
                                              ByRef e As String,
                                              ByRef MyVER As Double,
                                              ByRef D As String)
        Dim ST, j As Integer
        ' An empty IsActive gives -1 here, so the header lines are still written but the loop
        ' writes no rows.
        ST = W.IsActive.GetUpperBound(0)
        ' This section opens with the bare stage bound, while the other sections open with a "*"
        ' title line.
        e = e & ST & vbCrLf
        e = e & "* Shear reinforcement check results, S= reinforcement spacing" & vbCrLf
        e = e & "Checked" & D : e = e & "MeetMinA" & D : e = e & "MinACode" & D
        e = e & "MaxS_V" & D : e = e & "MinS_V" & D : e = e & "Meet_S" & D
        e = e & "MinSize" & D : e = e & "Meet_MinSize" & vbCrLf
        For j = 0 To ST
            e = e & CStr(W.Shear_ReinforcementIsChecked(j)) & D
            e = e & CStr(W.Shear_MeetsMinArea(j)) & D
            e = e & CStr(W.Shear_MinShearAreaCode(j)) & D
            e = e & CStr(W.Shear_MaxSpaceV(j)) & D : e = e & CStr(W.Shear_MinSpaceV(j)) & D
            e = e & CStr(W.Shear_MeetsSpacing(j)) & D
            e = e & CStr(W.Shear_MinSize(j)) & D
            e = e & CStr(W.Shear_MeetsMinSize(j)) & vbCrLf
        Next j
    End Sub
    ''' <summary>
    ''' Appends the per-element envelope to e: title, element bound, column names, and one row per
    ''' element with its label and 12 envelope values. After that comes a name line and a value line
    ''' of 18 wall-wide maxima and their indices.
    ''' </summary>
    Public Sub WriteWallElementEnvelopeResultsToText(ByRef MyW As MOD_WallElements.WallElement,
                                                ByRef e As String,
                                                ByRef MyVER As Double,
                                                ByRef D As String)
        '1) At the Z element level
        Dim ST, j, EL As Integer
        Dim UnitForce As String = MODprojectInfo.GeneralInfo.UnitF
        Dim UnitMoment As String = MODprojectInfo.GeneralInfo.UnitM
        Dim UnitDeflection As String = MODprojectInfo.GeneralInfo.UnitD
        Dim UnitStresses As String = MODprojectInfo.GeneralInfo.UnitS
        Dim UnitStress As String = MODprojectInfo.GeneralInfo.UnitF & "/" & MODprojectInfo.GeneralInfo.UnitL
        Dim UnitLength As String = MODprojectInfo.GeneralInfo.UnitL
        e = e & "* Wall element" & MyW.Name & ", Envelope and other results " & vbCrLf
        ' nStart marks the end of the title so the Catch can cut a partial section back to it.
        Dim nStart As Integer = e.Length
        Try
            EL = MyW.EL.GetUpperBound(0)
            ST = MyW.IsActive.GetUpperBound(0)
            ' ST is tested only to reject a wall without stages; it is not written in this
            ' section.
            If ST < 0 Or EL < 0 Then Throw New Exception
            e = e & EL & vbCrLf
            e = e & "EL" & D : e = e & "MenvN" & D : e = e & "MenvP" & D
            e = e & "MenvNglobal" & D : e = e & "MenvPglobal" & D : e = e & "VIenvN" & D
            e = e & "VJenvN" & D : e = e & "VIenvP" & D : e = e & "VJenvP" & D
            e = e & "VIenvGlobalN" & D : e = e & "VJenvGlobalN" & D : e = e & "VIenvGlobalP" & D : e = e & "VJenvGlobalP" & vbCrLf
            For j = 0 To EL
                e = e & CStr(MyW.EL(j)) & D
                e = e & CStr(MyW.MenvN(j)) & D : e = e & CStr(MyW.MenvP(j)) & D
                e = e & CStr(MyW.MenvNglobal(j)) & D : e = e & CStr(MyW.MenvPglobal(j)) & D
                e = e & CStr(MyW.VIenvN(j)) & D : e = e & CStr(MyW.VJenvN(j)) & D
                e = e & CStr(MyW.VIenvP(j)) & D : e = e & CStr(MyW.VJenvP(j)) & D
                e = e & CStr(MyW.VIenvGlobalN(j)) & D : e = e & CStr(MyW.VJenvGlobalN(j)) & D
                e = e & CStr(MyW.VIenvGlobalP(j)) & D : e = e & CStr(MyW.VJenvGlobalP(j)) & vbCrLf
            Next j
            'Write main results STRmax etc.:
            e = e & "MmaxN " & D : e = e & "MmaxP " & D : e = e & "MmaxNglobal " & D
            e = e & "MmaxPglobal " & D : e = e & "McapCritL " & D : e = e & "McapCritR " & D
            e = e & "VmaxN " & D : e = e & "VmaxP " & D : e = e & "VmaxGlobal " & D
            e = e & "VminGlobal " & D : e = e & "VcapCritL " & D : e = e & "VcapCritR " & D
            e = e & "STRmax " & D : e = e & "STRmaxM " & D : e = e & "STRmaxV " & D
            e = e & "i_STRmax " & D : e = e & "i_STRmaxM " & D : e = e & "i_STRmaxV" & vbCrLf
            ' The wall-wide values go on one line in the same order as the names above; those
            ' names carry a trailing space before each D, unlike the row columns.
            e = e & CStr(MyW.MmaxN) & D : e = e & CStr(MyW.MmaxP) & D : e = e & CStr(MyW.MmaxNglobal) & D
            e = e & CStr(MyW.MmaxPglobal) & D : e = e & CStr(MyW.McapCritL) & D : e = e & CStr(MyW.McapCritR) & D
            e = e & CStr(MyW.VmaxN) & D : e = e & CStr(MyW.VmaxP) & D : e = e & CStr(MyW.VmaxGlobal) & D
            e = e & CStr(MyW.VminGlobal) & D : e = e & CStr(MyW.VcapCritL) & D : e = e & CStr(MyW.VcapCritR) & D
            e = e & CStr(MyW.STRmax) & D : e = e & CStr(MyW.STRmaxM) & D : e = e & CStr(MyW.STRmaxV) & D
            e = e & CStr(MyW.i_STRmax) & D : e = e & CStr(MyW.i_STRmaxM) & D : e = e & CStr(MyW.i_STRmaxV) & vbCrLf
        Catch ex As Exception
            ' Same cut-back as the summary section; the element bound is written as -1 in front of
            ' the note.
            e = e.Substring(0, nStart)
            EL = -1 : e = e & CStr(EL) & vbCrLf
            e = e & "* results for this wall do not exist." & vbCrLf
        End Try
    End Sub
    ''' <summary>
    ''' Reads back the layout WriteWallElementResults writes, section by section in the same order.
    ''' After each section reader it fetches one more line and parses it to vbCr into s, which is
    ''' not used further, to step over the "*  " marker.
    ''' </summary>
    Public Sub ReadWallElementResults(ByRef MyW As MOD_WallElements.WallElement,
                                      ByRef nC As Integer,
                                      ByRef e As String,
                                      ByRef MyVER As Double,
                                      ByRef D As String,
                                      ByRef DS As MOD_DesignSections.DesignSection,
                                      ByRef PG As System.Windows.Forms.ProgressBar,
                                      ByRef PVAL As Integer,
                                      ByRef nFILE As Integer,
                                      ByRef Windex As Integer)

        ' As used here, loads the next file line into e and resets the parse position nC for it.
        ReadFileLineAndResetN(e, nFILE, nC)
        'line 1, read number of elements and number of stages in current wall
        Dim nEL, nST As Integer : Dim s As String
        ' The header is "nEL D nST": the first field ends at D and the second at vbCr; for a wall
        ' of 3 elements nEL is 2.
        nEL = CInt(GetTextToCharNew(e, nC, D))
        nST = CInt(GetTextToCharNew(e, nC, vbCr))
        ' A negative bound is the writer's "-1" header, after which no sections follow, so return
        ' before the arrays are resized or the bar moves.
        If nEL < 0 Or nST < 0 Then Exit Sub
        'redim arrays of response
        MyW.ResetResultElements(nEL, nST)
        'Then, read envelope results
        ReadWallElementEnvelopeResultsToText(MyW, nC, e, MyVER, D, nFILE)
        ' These three steps match the three the writer makes before the element table.
        PVAL = PVAL + 1 : UpdateProgressBar(PG, PVAL) : PG.Refresh()
        ' Steps over the marker line that closes the envelope section.
        ReadFileLineAndResetN(e, nFILE, nC)
        s = GetTextToCharNew(e, nC, vbCr)
        'read the shear reinforcement results
        ReadWallElementShearRequirements(MyW, nC, e, MyVER, D, nFILE)
        PVAL = PVAL + 1 : UpdateProgressBar(PG, PVAL) : PG.Refresh()
        ReadFileLineAndResetN(e, nFILE, nC)
        s = GetTextToCharNew(e, nC, vbCr)
        'read table summary and other items
        ReadWallElementTableSummaryItems(MyW, nC, e, MyVER, D, nFILE)
        PVAL = PVAL + 1 : UpdateProgressBar(PG, PVAL) : PG.Refresh()
        ReadFileLineAndResetN(e, nFILE, nC)
        s = GetTextToCharNew(e, nC, vbCr)
        'read table of results
        ReadWallElementTableResultsToText(MyW, nC, e, MyVER, D, PG, PVAL, nFILE)
        ' Steps over the marker line written after the element table, leaving the file at the next
        ' wall.
        ReadFileLineAndResetN(e, nFILE, nC)
        s = GetTextToCharNew(e, nC, vbCr)
    End Sub
End Class
End Module
