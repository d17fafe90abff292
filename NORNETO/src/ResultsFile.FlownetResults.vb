' Writes flownet results for every stage as delimited text and reads them back, and also reads one
' stage's settlement block. WriteFlownetResults writes a title line, the stage array's upper
' bound, one block per stage from WriteFlownetOneStage, and an end marker. ReadFlownetResults
' reads that same layout in the same order. The readers share a cursor passed ByRef: e holds the
' current line, nC the position in it and nFILE the file number. Each line is fetched with
' ReadFileLineAndResetN and then split with GetTextToCharNew, with D as the field delimiter.
Partial Module MOD_ResultsFile
    Partial Public Class ResultsFile
        Sub ReadOneStageSettlements(ByRef ST As ModMain.Stage, ByRef nC As Integer, ByRef iST As Integer,
                               ByRef e As String, ByRef MyVER As Double,
                               ByRef D As String, ByRef nFILE As Integer)
            Dim i As Integer, j As Integer, s As String

            'n-lines###
            ReadFileLineAndResetN(e, nFILE, nC)
            s = GetTextToCharNew(e, nC, vbCr)
            'name###
            ReadFileLineAndResetN(e, nFILE, nC)
            s = GetTextToCharNew(e, nC, vbCr)
            'Properties###
            ReadFileLineAndResetN(e, nFILE, nC)
            ' The first field of the properties line is read into s and dropped, so the stored
            ' values start at the second field; their order must match the file exactly or every
            ' value shifts by one.
            s = GetTextToCharNew(e, nC, D)
            ST.SETTL_Calculated = GetTextToCharNew(e, nC, D)
            ST.SETTL_Dc = GetTextToCharNew(e, nC, D)
            ST.SETTL_DcminF = GetTextToCharNew(e, nC, D)
            ST.SETTL_DsF = GetTextToCharNew(e, nC, D)
            ST.SETTL_Dvcmax = GetTextToCharNew(e, nC, D)
            ST.SETTL_Dvsmax = GetTextToCharNew(e, nC, D)
            ST.SETTL_Max = GetTextToCharNew(e, nC, D)
            ST.SETTL_nD = GetTextToCharNew(e, nC, D)
            ST.SETTL_Ab = GetTextToCharNew(e, nC, D)
            ST.SETTL_Acs = GetTextToCharNew(e, nC, D)
            ST.SETTL_Ad = GetTextToCharNew(e, nC, D)
            ST.SETTL_Ahc = GetTextToCharNew(e, nC, D)
            ST.SETTL_Ahs = GetTextToCharNew(e, nC, D)
            ST.SETTL_Am = GetTextToCharNew(e, nC, D)
            ST.SETTL_Apl = GetTextToCharNew(e, nC, D)
            ST.SETTL_As = GetTextToCharNew(e, nC, D)
            ST.SETTL_Avc = GetTextToCharNew(e, nC, D)
            ST.SETTL_Avs = GetTextToCharNew(e, nC, D)
            ST.SETTL_AVX = GetTextToCharNew(e, nC, D)
            ' The last property ends at vbCr rather than D because the line has no trailing
            ' delimiter.
            ST.SETTL_AVY = GetTextToCharNew(e, nC, vbCr)
            'ndata
            ReadFileLineAndResetN(e, nFILE, nC)
            ' j is an upper index, not a count, and the text is converted implicitly to Integer: a
            ' value of 3 yields four point rows, 0 to 3.
            j = GetTextToCharNew(e, nC, vbCr)
            ' A negative j returns before the dummy line and the point rows are read, leaving
            ' SETTL_xy and SETTL_dv as they were.
            If j < 0 Then Return
            'Dummy line
            ReadFileLineAndResetN(e, nFILE, nC)
            s = GetTextToCharNew(e, nC, vbCr)
            ' ReDim without Preserve discards earlier contents; both arrays get j+1 slots so index
            ' i pairs a point with its value.
            ReDim ST.SETTL_xy(0 To j)
            ReDim ST.SETTL_dv(0 To j)
            For i = 0 To j
                '-x and y
                ReadFileLineAndResetN(e, nFILE, nC)
                ST.SETTL_xy(i).X = GetTextToCharNew(e, nC, D)
                ST.SETTL_xy(i).Y = GetTextToCharNew(e, nC, D)
                ST.SETTL_dv(i) = GetTextToCharNew(e, nC, vbCr)
            Next i

        End Sub
        'writes FlownetResults in analysis
        Public Sub WriteFlownetResults(ByRef ST() As ModMain.Stage, ByRef MyVER As Double, ByRef D As String, ByRef FileNo As Integer)
            ' A stage count of 3 writes "2", the upper bound, which ReadFlownetResults reads back
            ' into a 0 To n loop.
            Dim ic As Integer, works As String, a As Integer, iST As Integer, i As Integer
            works = "*FLOWNET RESULTS FOR ALL STAGES, IF THEY EXIST"
            PrintLine(FileNo, works)
            works = ""
            a = ST.GetUpperBound(0)
            works += CStr(a)
            PrintLine(FileNo, works)
            works = ""
            For iST = 0 To a
                ' Every stage gets a block, even one without results, so the reader can walk
                ' stages by index without skipping any.
                WriteFlownetOneStage(ST(iST), iST, D, MyVER, FileNo)
            Next iST
            works += "*END FLOWNET RESULTS FOR ALL STAGES, IF THEY EXIST"
            PrintLine(FileNo, works)
            works = ""
        End Sub
        'writes FlownetResults in analysis for one stage
        Public Sub WriteFlownetOneStage(ByRef ST As ModMain.Stage,
                                        ByRef iST As Integer, ByRef D As String, ByRef MyVER As Double,
                                        ByRef FileNo As Integer)
            Dim UnitL As String = GeneralInfo.UnitL, UnitF As String = GeneralInfo.UnitS
            Dim UpperX As Integer, UpperY As Integer, i As Integer, j As Integer, UpperFr As Integer, k As Integer
            Dim works As String
            ' A stage flagged as calculated can still lack a usable grid: if GetUpperBound throws
            ' because Pwp is missing or not two-dimensional, both bounds fall back to -1.
            If ST.FlowNetIsCalculated Then
                works += "*Flownet results exist for stage " & iST & ": " & ST.Name & vbCrLf
                Try
                    UpperX = ST.Pwp.GetUpperBound(0)
                    UpperY = ST.Pwp.GetUpperBound(1)
                Catch ex As Exception
                    UpperX = -1
                    UpperY = -1
                End Try
            Else
                works += "*Flownet results DO NOT exist for stage " & iST & ": " & ST.Name & vbCrLf
                UpperX = -1
                UpperY = -1
            End If
            'writes number of nodes
            works += CStr(UpperX) & D & CStr(UpperY)
            PrintLine(FileNo, works)
            works = ""
            ' Either bound below zero ends the stage's block after those two lines.
            If UpperX < 0 Or UpperY < 0 Then Exit Sub
            'writes PWP data
            works += "i" & D
            works += "j" & D
            works += "IsActive" & D
            works += "IsAboveGWT" & D
            works += "ClosedFlow" & D
            works += "DefinedHead" & D
            works += "X" & D
            works += "Y" & D
            works += "FS" & D
            works += "FShyd" & D
            works += "H" & D
            works += "Ho" & D
            works += "Hp" & D
            works += "kx" & D
            works += "ky" & D
            works += "n" & D
            works += "nPoisson" & D
            works += "OnWallIndex" & D
            works += "qZ" & D
            works += "qZperm" & D
            works += "qZtemp" & D
            works += "u" & D
            works += "SVE" & D
            works += "SVT" + vbCrLf
            works += "Node" & D
            works += "Node" & D
            works += "(T/F)" & D
            works += "(T/F)" & D
            works += "(T/F)" & D
            works += "(T/F)" & D
            works += UnitL & D
            works += UnitL & D
            works += "-" & D
            works += "-" & D
            works += UnitL & D
            works += UnitL & D
            works += UnitL & D
            works += UnitL & "/sec" & D
            works += UnitL & "/sec" & D
            works += "-" & D
            works += "-" & D
            works += "-" & D
            works += UnitF & D
            works += UnitF & D
            works += UnitF & D
            works += UnitF & D
            works += UnitF & D
            works += UnitF
            PrintLine(FileNo, works)
            works = ""
            ' There is one row per node, with i in the outer loop, so rows run (0,0), (0,1) …
            ' (0,UpperY), (1,0) and so on.
            For i = 0 To UpperX
                For j = 0 To UpperY
                    works += CStr(i) & D
                    works += CStr(j) & D
                    works += CStr(ST.Pwp(i, j).IsActive) & D
                    works += CStr(ST.Pwp(i, j).IsAboveGWT) & D
                    works += CStr(ST.Pwp(i, j).ClosedFlow) & D
                    works += CStr(ST.Pwp(i, j).DefinedHead) & D
                    works += CStr(ST.Pwp(i, j).X) & D
                    works += CStr(ST.Pwp(i, j).Y) & D
                    works += CStr(ST.Pwp(i, j).FS) & D
                    works += CStr(ST.Pwp(i, j).FShyd) & D
                    works += CStr(ST.Pwp(i, j).H) & D
                    works += CStr(ST.Pwp(i, j).Ho) & D
                    works += CStr(ST.Pwp(i, j).Hp) & D
                    works += CStr(ST.Pwp(i, j).kx) & D
                    works += CStr(ST.Pwp(i, j).ky) & D
                    works += CStr(ST.Pwp(i, j).n) & D
                    works += CStr(ST.Pwp(i, j).nPoisson) & D
                    works += CStr(ST.Pwp(i, j).OnWallIndex) & D
                    works += CStr(ST.Pwp(i, j).qZ) & D
                    works += CStr(ST.Pwp(i, j).qZperm) & D
                    works += CStr(ST.Pwp(i, j).qZtemp) & D
                    works += CStr(ST.Pwp(i, j).u) & D
                    works += CStr(ST.Pwp(i, j).SVE) & D
                    works += CStr(ST.Pwp(i, j).SVT) & D
                    ' Beyond the 24 headed columns, each row appends n again, then Fr's upper
                    ' bound and its entries, so the row length varies with the size of Fr.
                    works += CStr(ST.Pwp(i, j).n) & D
                    Try
                        ' A missing Fr array makes GetUpperBound throw; -1 is written and no Fr
                        ' entries follow.
                        UpperFr = ST.Pwp(i, j).Fr.GetUpperBound(0)
                    Catch ex As Exception
                        UpperFr = -1
                    End Try
                    works += CStr(UpperFr) & D
                    If UpperFr >= 0 Then
                        For k = 0 To UpperFr
                            works += CStr(ST.Pwp(i, j).Fr(k)) & D
                        Next k
                    End If
                    ' Every row ends with the literal BLANK after a trailing delimiter.
                    works += "BLANK"
                    PrintLine(FileNo, works)
                    works = ""
                Next j
            Next i
        End Sub
        'Reades FlownetResults in analysis
        Public Sub ReadFlownetResults(ByRef ST() As ModMain.Stage,
                                      ByRef nC As Integer, ByRef e As String, ByRef MyVER As Double,
                                      ByRef D As String, ByRef nFILE As Integer)
            Dim i As Integer, n As Integer, s As String

            ReadFileLineAndResetN(e, nFILE, nC)
            s = GetTextToCharNew(e, nC, vbCr)
            ReadFileLineAndResetN(e, nFILE, nC)
            s = GetTextToCharNew(e, nC, vbCr)
            ' The text converts implicitly to Integer. Because n is an upper bound the loop runs
            ' n+1 times, and ST must already hold that many elements; a value of -1 reads no
            ' stages.
            n = s
            For i = 0 To n
                ' All stages read from the shared cursor in file order, so they must be read in
                ' the same order they were written.
                ReadFlownetOneStage(ST(i), nC, e, D, MyVER, nFILE)
            Next i

            ' This consumes the end marker line so that the next reader starts on the following
            ' section.
            ReadFileLineAndResetN(e, nFILE, nC)
            s = GetTextToCharNew(e, nC, vbCr)

        End Sub
    End Class

End Module
