' Reads and writes parts of a delimited text results file: slab envelope rows of M and N values,
' and per-stage result tables for a design section's first wall and, when UseRightWall is set, for
' its StagesR array. The writers append lines to the string e. The readers pull one line at a time
' from file number nFILE with ReadFileLineAndResetN, which also resets the column cursor nC, and
' take fields with GetTextToCharNew up to the delimiter or vbCr. Each reader skips exactly the
' lines its writer emits (titles, counts, heading rows and "*" closers), so each writer and its
' reader must change together. MyVER decides whether the DR_Side column is written.
Partial Module MOD_ResultsFile
    Partial Public Class ResultsFile
        ''' <summary>
        ''' Expects a title line, a line holding the upper row index nE, a heading line, nE + 1 rows
        ''' of index, M and N separated by d, and a closing line; a negative nE returns right after
        ''' the count line, leaving the closing line unread.
        ''' </summary>
        Sub ReadSlabEnvelope(ByRef SL As Slab, ByRef nC As Integer, ByRef e As String, ByRef d As String, ByRef MyVER As Double, ByRef nFILE As Integer)
            Dim i As Integer
            Dim nE As Integer
            Dim V As String

            ReadFileLineAndResetN(e, nFILE, nC)
            V = GetTextToCharNew(e, nC, vbCr)
            ReadFileLineAndResetN(e, nFILE, nC)
            V = GetTextToCharNew(e, nC, vbCr)
            ' nE is an upper bound, not a count: 2 means rows 0, 1 and 2. The implicit
            ' String-to-Integer conversion sits outside the Try, so a non-numeric count propagates
            ' to the caller.
            nE = V
            If nE < 0 Then Exit Sub
            Try
                ReadFileLineAndResetN(e, nFILE, nC)
                V = GetTextToCharNew(e, nC, vbCr)

                ' ReDim without Preserve discards any previous envelope, so both arrays hold nE +
                ' 1 slots even when a later row fails to parse.
                ReDim SL.Menv(nE)
                ReDim SL.Nenv(nE)

                For i = 0 To nE
                    ReadFileLineAndResetN(e, nFILE, nC)
                    ' The first field is the row index and is discarded; the slot is chosen by i
                    ' instead.
                    V = GetTextToCharNew(e, nC, d)
                    SL.Menv(i) = GetTextToCharNew(e, nC, d)
                    SL.Nenv(i) = GetTextToCharNew(e, nC, vbCr)
                Next
            Catch ex As Exception
                ' Consume the remaining row lines so that the closing line is the next one read.
                For i = i + 1 To nE
                    ' The failing row i was already read, so skipping starts at i + 1; rows before
                    ' it keep the values parsed from them.
                    ReadFileLineAndResetN(e, nFILE, nC)
                Next
            End Try

            ' The closing line of the block is read whether or not the rows parsed.
            ReadFileLineAndResetN(e, nFILE, nC)
            V = GetTextToCharNew(e, nC, vbCr)
        End Sub

        ''' <summary>
        ''' Writes a section title, a wall heading, the upper bound of DS.Stages, the stage table
        ''' and a "*" closer; the right-wall block repeats the heading, table and closer for
        ''' DS.StagesR but has no bound line of its own.
        ''' </summary>
        Sub WriteStageResultsDS(ByRef DS As DesignSection, ByRef e As String, ByRef MyVER As Double, ByRef D As String)
            Dim nST As Integer
            e = e & "* STAGE DATA FOR DESIGN SECTION " & DS.Name & vbCrLf
            e = e & "* 1ST WALL - TABULATED RESULTS" & vbCrLf
            nST = DS.Stages.GetUpperBound(0)
            ' This bound duplicates the one WriteStageTableResults writes; ReadStageResultsDS
            ' skips it, and the table reader relies on its own.
            e = e & nST & vbCrLf
            WriteStageTableResults(DS.Stages, e, MyVER, D)
            e = e & "*" & vbCrLf
            If DS.UseRightWall = True Then
                e = e & "* 1ST WALL - TABULATED RESULTS" & vbCrLf
                WriteStageTableResults(DS.StagesR, e, MyVER, D)
                e = e & "*" & vbCrLf
            End If
        End Sub

        ''' <summary>
        ''' Mirrors WriteStageResultsDS line for line: the title, heading and bound are skipped and
        ''' the table reader takes the rest. DS.UseRightWall must hold the value it had when the
        ''' file was written, since it decides whether a second block is read.
        ''' </summary>
        Sub ReadStageResultsDS(ByRef DS As DesignSection, ByRef nC As Integer, ByRef e As String, ByRef MyVER As Double, ByRef D As String, ByRef nFILE As Integer)
            Dim nST As Integer
            Dim V As String

            ReadFileLineAndResetN(e, nFILE, nC)
            V = GetTextToCharNew(e, nC, vbCr)
            ReadFileLineAndResetN(e, nFILE, nC)
            V = GetTextToCharNew(e, nC, vbCr)
            ReadFileLineAndResetN(e, nFILE, nC)
            V = GetTextToCharNew(e, nC, vbCr)

            ReadStageTableResults(DS.Stages, nC, e, MyVER, D, nFILE)
            ReadFileLineAndResetN(e, nFILE, nC)
            V = GetTextToCharNew(e, nC, vbCr)
            If DS.UseRightWall = True Then
                ReadFileLineAndResetN(e, nFILE, nC)
                V = GetTextToCharNew(e, nC, vbCr)
                ReadStageTableResults(DS.StagesR, nC, e, MyVER, D, nFILE)
                ReadFileLineAndResetN(e, nFILE, nC)
                V = GetTextToCharNew(e, nC, vbCr)
            End If
        End Sub

        Sub WriteStageTableResults(ByRef ST() As Stage, ByRef e As String, ByRef MyVER As Double, ByRef D As String)
            Dim iST As Integer
            Dim iSTcalc As Integer
            Dim u1 As String = GeneralInfo.UnitF
            Dim u2 As String = GeneralInfo.UnitM
            Dim u3 As String = GeneralInfo.UnitD
            Dim u4 As String = GeneralInfo.UnitS
            Dim u5 As String = GeneralInfo.UnitF & "/" & GeneralInfo.UnitL
            Dim u6 As String = GeneralInfo.UnitL
            ' GetUpperBound(0) is -1 for an empty array, so an empty table is just the title and
            ' -1 with no heading rows; ReadStageTableResults stops at the same point.
            iSTcalc = ST.GetUpperBound(0)
            e = e & "* Stage Results " & vbCrLf
            e = e & iSTcalc & vbCrLf
            If iSTcalc < 0 Then Exit Sub
            ' HEADING ROWS
            e = e & "Stage" & D
            e = e & "IsCalculated" & D
            e = e & "SpringIsCalculated" & D
            e = e & "Clough_IsCalculated" & D
            e = e & "DX_Clough" & D
            e = e & "DX_CloughP" & D
            e = e & "FS_Clouph" & D
            e = e & "EI_Stiff" & D
            e = e & "EQ_FEQsoil" & D
            e = e & "EQ_FEQwater" & D
            e = e & "EQ_Hwall" & D
            e = e & "EQ_IsCalculated" & D
            e = e & "EQ_ITA_alpha" & D
            e = e & "EQ_ITA_beta" & D
            e = e & "EQ_ITA_Us" & D
            e = e & "FS_Active" & D
            e = e & "FS_Active_Theory" & D
            e = e & "FS_Active_TRUE" & D
            e = e & "FS_BasalIsCalculated" & D
            e = e & "FS_BasalStability" & D
            e = e & "FS_Bearing" & D
            e = e & "FShyd" & D
            e = e & "FShydIsCalculated" & D
            e = e & "FSupl" & D
            e = e & "HasFailed" & D
            e = e & "ReqToe" & D
            e = e & "STRmax" & D
            e = e & "ToeFS" & D
            e = e & "ToeFS_Mob" & D
            e = e & "ToeFSmob_Fdr" & D
            e = e & "ToeFSmob_Fres" & D
            e = e & "ToeFSpas" & D
            e = e & "ToeFSpas_Fdr" & D
            e = e & "ToeFSpas_Fres" & D
            e = e & "ToeFSrot" & D
            e = e & "ToeFSrot_Mdr" & D
            e = e & "ToeFSrot_Mres" & D
            e = e & "WallBottomActive" & D
            e = e & "WallIsActive" & D
            e = e & "WallTopActive" & D
            ' The DR_Side column exists only when MyVER >= 9.043; the unit row and WriteOneStage
            ' use the same test, which keeps all rows the same width.
            If MyVER >= 9.043 Then e = e & "DR_Side" & D
            e = e & "ToeFS_Embed" & vbCrLf
            ' HEADING UNITS
            e = e & "Number" & D
            e = e & "(T/F)" & D
            e = e & "(T/F)" & D
            e = e & "(T/F)" & D
            e = e & u3 & D
            e = e & "(%)" & D
            e = e & "-" & D
            e = e & "-" & D
            e = e & u1 & D
            e = e & u1 & D
            e = e & u6 & D
            e = e & "(T/F)" & D
            e = e & "-" & D
            e = e & "-" & D
            e = e & "-" & D
            e = e & "-" & D
            e = e & "-" & D
            e = e & "-" & D
            e = e & "-" & D
            e = e & "-" & D
            e = e & "-" & D
            e = e & "-" & D
            e = e & "-" & D
            e = e & "-" & D
            e = e & "(T/F)" & D
            e = e & u6 & D
            e = e & "(0-1)" & D
            e = e & "-" & D
            e = e & "-" & D
            e = e & u1 & D
            e = e & u1 & D
            e = e & "-" & D
            e = e & u1 & D
            e = e & u1 & D
            e = e & "-" & D
            e = e & u2 & D
            e = e & u2 & D
            e = e & "(T/F)" & D
            e = e & "(T/F)" & D
            e = e & "(T/F)" & D
            If MyVER >= 9.043 Then e = e & "-" & D
            e = e & "-" & vbCrLf

            For iST = 0 To iSTcalc
                ' The stage index iST becomes the first column, so rows are numbered 0 to iSTcalc.
                Call WriteOneStage(ST(iST), iST, e, MyVER, D)
            Next
        End Sub

        ''' <summary>
        ''' The field order must match both heading rows, and Boolean fields concatenate as the text
        ''' True or False. Any value containing D would shift the columns seen by a reader that
        ''' splits on D.
        ''' </summary>
        Sub WriteOneStage(ByRef S As Stage, ByRef iST As Integer, ByRef e As String, ByRef MyVER As Double, ByRef D As String)
            e = e & iST & D
            e = e & S.IsCalculated & D
            e = e & S.SpringIsCalculated & D
            e = e & S.Clough_IsCalculated & D
            e = e & S.DX_Clough & D
            e = e & S.DX_CloughP & D
            e = e & S.FS_Clouph & D
            e = e & S.EI_Stiff & D
            e = e & S.EQ_FEQsoil & D
            e = e & S.EQ_FEQwater & D
            e = e & S.EQ_Hwall & D
            e = e & S.EQ_IsCalculated & D
            e = e & S.EQ_ITA_alpha & D
            e = e & S.EQ_ITA_beta & D
            e = e & S.EQ_ITA_Us & D
            e = e & S.FS_Active & D
            e = e & S.FS_Active_Theory & D
            e = e & S.FS_Active_TRUE & D
            e = e & S.FS_BasalIsCalculated & D
            e = e & S.FS_BasalStability & D
            e = e & S.FS_Bearing & D
            e = e & S.FShyd & D
            e = e & S.FShydIsCalculated & D
            e = e & S.FSupl & D
            e = e & S.HasFailed & D
            e = e & S.ReqToe & D
            e = e & S.STRmax & D
            e = e & S.ToeFS & D
            e = e & S.ToeFS_Mob & D
            e = e & S.ToeFSmob_Fdr & D
            e = e & S.ToeFSmob_Fres & D
            e = e & S.ToeFSpas & D
            e = e & S.ToeFSpas_Fdr & D
            e = e & S.ToeFSpas_Fres & D
            e = e & S.ToeFSrot & D
            e = e & S.ToeFSrot_Mdr & D
            e = e & S.ToeFSrot_Mres & D
            e = e & S.WallBottomActive & D
            e = e & S.WallIsActive & D
            e = e & S.WallTopActive & D
            If MyVER >= 9.043 Then e = e & S.DR_Side & D
            e = e & S.ToeFSembed & vbCrLf
        End Sub

        ''' <summary>
        ''' e is ByVal, so the line buffer is local; nFILE and the ByRef nC carry the file position
        ''' and cursor back to the caller.
        ''' </summary>
        Sub ReadStageTableResults(ByRef ST() As Stage, ByRef nC As Integer, ByVal e As String, ByRef MyVER As Double, ByRef D As String, ByRef nFILE As Integer)
            Dim iST As Integer
            Dim iSTcalc As Integer
            Dim V As String

            iSTcalc = ST.GetUpperBound(0)

            ReadFileLineAndResetN(e, nFILE, nC)
            V = GetTextToCharNew(e, nC, vbCr)
            ReadFileLineAndResetN(e, nFILE, nC)
            ' The count from the file replaces the array bound. ST is not resized here, so it must
            ' already have at least count + 1 elements; for example, a stored 3 reads ST(0) to
            ' ST(3).
            iSTcalc = CInt(GetTextToCharNew(e, nC, vbCr))
            If iSTcalc < 0 Then Exit Sub
            ReadFileLineAndResetN(e, nFILE, nC)
            V = GetTextToCharNew(e, nC, vbCr)
            ' The names row was read just above; this skips the units row.
            ReadFileLineAndResetN(e, nFILE, nC)
            V = GetTextToCharNew(e, nC, vbCr)

            For iST = 0 To iSTcalc
                ' Each stage line is loaded here and parsed by ReadOneStage from the reset cursor
                ' nC.
                ReadFileLineAndResetN(e, nFILE, nC)
                Call ReadOneStage(ST(iST), nC, e, MyVER, D)
            Next
        End Sub
    End Class
End Module
