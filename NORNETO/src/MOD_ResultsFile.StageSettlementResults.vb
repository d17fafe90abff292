' Converts per-stage analysis results to and from delimited text. ReadOneStage takes fields from
' one line held in e, using the cursor nC and the delimiter D, and assigns them to a Stage in a
' fixed order. WriteStageSettlementResults appends settlement data to the string e: a header line,
' the stage array's upper bound, one block per stage from WriteOneStageSettlements, and a footer
' line. ReadStageSettlementResults reads the same layout back line by line from file nFILE.
' Reading works only if each reader consumes fields and lines in the exact order its writer
' produced them.
Partial Module MOD_ResultsFile
    Partial Public Class ResultsFile

        Sub ReadOneStage(ByRef S As Stage, ByRef nC As Integer, ByVal e As String, ByRef MyVER As Double, ByRef D As String)
            Dim VV As String

            ' The first field goes into VV and is never used, but it must still be read so that
            ' the later fields line up with their properties.
            VV = GetTextToCharNew(e, nC, D)
            S.IsCalculated = GetTextToCharNew(e, nC, D)
            S.SpringIsCalculated = GetTextToCharNew(e, nC, D)
            S.Clough_IsCalculated = GetTextToCharNew(e, nC, D)
            S.DX_Clough = GetTextToCharNew(e, nC, D)
            S.DX_CloughP = GetTextToCharNew(e, nC, D)
            S.FS_Clouph = GetTextToCharNew(e, nC, D)
            S.EI_Stiff = GetTextToCharNew(e, nC, D)
            S.EQ_FEQsoil = GetTextToCharNew(e, nC, D)
            S.EQ_FEQwater = GetTextToCharNew(e, nC, D)
            S.EQ_Hwall = GetTextToCharNew(e, nC, D)
            S.EQ_IsCalculated = GetTextToCharNew(e, nC, D)
            S.EQ_ITA_alpha = GetTextToCharNew(e, nC, D)
            S.EQ_ITA_beta = GetTextToCharNew(e, nC, D)
            S.EQ_ITA_Us = GetTextToCharNew(e, nC, D)

            S.FS_Active = GetTextToCharNew(e, nC, D)
            S.FS_Active_Theory = GetTextToCharNew(e, nC, D)
            S.FS_Active_TRUE = GetTextToCharNew(e, nC, D)
            S.FS_BasalIsCalculated = GetTextToCharNew(e, nC, D)
            S.FS_BasalStability = GetTextToCharNew(e, nC, D)
            S.FS_Bearing = GetTextToCharNew(e, nC, D)
            S.FShyd = GetTextToCharNew(e, nC, D)
            S.FShydIsCalculated = GetTextToCharNew(e, nC, D)
            S.FSupl = GetTextToCharNew(e, nC, D)

            S.HasFailed = GetTextToCharNew(e, nC, D)
            S.ReqToe = GetTextToCharNew(e, nC, D)
            S.STRmax = GetTextToCharNew(e, nC, D)
            S.ToeFS = GetTextToCharNew(e, nC, D)
            S.ToeFS_Mob = GetTextToCharNew(e, nC, D)
            S.ToeFSmob_Fdr = GetTextToCharNew(e, nC, D)
            S.ToeFSmob_Fres = GetTextToCharNew(e, nC, D)
            S.ToeFSpas = GetTextToCharNew(e, nC, D)
            S.ToeFSpas_Fdr = GetTextToCharNew(e, nC, D)
            S.ToeFSpas_Fres = GetTextToCharNew(e, nC, D)
            S.ToeFSrot = GetTextToCharNew(e, nC, D)
            S.ToeFSrot_Mdr = GetTextToCharNew(e, nC, D)
            S.ToeFSrot_Mres = GetTextToCharNew(e, nC, D)
            S.WallBottomActive = GetTextToCharNew(e, nC, D)
            S.WallIsActive = GetTextToCharNew(e, nC, D)
            S.WallTopActive = GetTextToCharNew(e, nC, D)
            ' DR_Side is read only when the file version is 9.043 or higher. For older files, the
            ' field after WallTopActive is ToeFSembed.
            If MyVER >= 9.043 Then
                S.DR_Side = GetTextToCharNew(e, nC, D)
            End If

            ' The last field ends at vbCr rather than D, because it closes the line.
            S.ToeFSembed = GetTextToCharNew(e, nC, vbCr)

        End Sub

        Sub WriteStageSettlementResults(ByRef ST() As Stage, ByRef e As String, ByRef MyVER As Double, ByRef D As String)
            e = e & "*SURFACE SETTLEMENT DATA FOR ALL STAGES, IF THEY EXIST" & vbCrLf
            Dim iST, NMU As Integer
            ' The upper bound is written, not the count. Three stages write 2, and the reader
            ' loops from 0 to that value. A zero-length array writes -1, so no stage blocks
            ' follow.
            NMU = ST.GetUpperBound(0)
            e = e & NMU & vbCrLf
            For iST = 0 To NMU
                WriteOneStageSettlements(ST(iST), iST, e, MyVER, D)
            Next iST
            e = e & "*END SURFACE SETTLEMENT DATA FOR ALL STAGES, IF THEY EXIST" & vbCrLf
        End Sub

        Sub WriteOneStageSettlements(ByRef S As Stage, ByRef iST As Integer, ByRef e As String, ByRef MyVER As Double, ByRef D As String)
            ' Each stage block has a row of column names, then one row of values in the same
            ' order, then the point count and the points.
            e = e & "*Surface Settlement data for stage " & iST & vbCrLf
            e = e & "Stage" & D
            e = e & "Calculated" & D
            e = e & "Dc" & D
            e = e & "DcminF" & D
            e = e & "DsF" & D
            e = e & "Dvcmax" & D
            e = e & "Dvsmax" & D
            e = e & "Max" & D
            e = e & "nD" & D
            e = e & "Ab" & D
            e = e & "Acs" & D
            e = e & "Ad" & D
            e = e & "Ahc" & D
            e = e & "Ahs" & D
            e = e & "Am" & D
            e = e & "Apl" & D
            e = e & "As" & D
            e = e & "Avc" & D
            e = e & "Avs" & D
            e = e & "AVX" & D
            e = e & "AVY" & vbCrLf

            e = e & iST & D
            e = e & S.SETTL_Calculated & D
            e = e & S.SETTL_Dc & D
            e = e & S.SETTL_DcminF & D
            e = e & S.SETTL_DsF & D
            e = e & S.SETTL_Dvcmax & D
            e = e & S.SETTL_Dvsmax & D
            e = e & S.SETTL_Max & D
            e = e & S.SETTL_nD & D
            e = e & S.SETTL_Ab & D
            e = e & S.SETTL_Acs & D
            e = e & S.SETTL_Ad & D
            e = e & S.SETTL_Ahc & D
            e = e & S.SETTL_Ahs & D
            e = e & S.SETTL_Am & D
            e = e & S.SETTL_Apl & D
            e = e & S.SETTL_As & D
            e = e & S.SETTL_Avc & D
            e = e & S.SETTL_Avs & D
            e = e & S.SETTL_AVX & D
            e = e & S.SETTL_AVY & vbCrLf

            Dim j, NMU As Integer

            ' If SETTL_xy is Nothing, GetUpperBound throws. The catch turns that into -1, which is
            ' written as the count, and the point table is skipped.
            Try
                NMU = S.SETTL_xy.GetUpperBound(0)
            Catch ex As Exception
                NMU = -1
            End Try

            e = e & NMU & vbCrLf
            If NMU < 0 Then Exit Sub

            e = e & "X" & D
            e = e & "Z" & D
            ' The third column header includes the displacement unit from GeneralInfo.UnitD.
            e = e & "Dz (" & GeneralInfo.UnitD & ")" & vbCrLf

            ' SETTL_dv is read with the same index as SETTL_xy, so it needs at least NMU + 1
            ' entries.
            For j = 0 To NMU
                ' The point's Y value is written under the column heading "Z".
                e = e & S.SETTL_xy(j).X & D
                e = e & S.SETTL_xy(j).Y & D
                e = e & S.SETTL_dv(j) & vbCrLf
            Next j
        End Sub

        Sub ReadStageSettlementResults(ByRef ST() As Stage, ByRef nC As Integer, ByRef e As String, ByRef MyVER As Double, ByRef D As String, ByRef nFILE As Integer)
            Dim iST, NMU As Integer, VV As String
            ' The header line is read into VV and ignored, so the next read starts at the
            ' upper-bound line.
            ReadFileLineAndResetN(e, nFILE, nC)
            VV = GetTextToCharNew(e, nC, vbCr)
            ReadFileLineAndResetN(e, nFILE, nC)
            ' The upper bound is read as text and assigned to an Integer. ST must already have at
            ' least NMU + 1 elements, because this loop does not resize it.
            NMU = GetTextToCharNew(e, nC, vbCr)
            For iST = 0 To NMU
                ReadOneStageSettlements(ST(iST), nC, iST, e, MyVER, D, nFILE)
            Next iST
            ' The footer line is read so that whatever is read next starts after this section.
            ReadFileLineAndResetN(e, nFILE, nC)
            VV = GetTextToCharNew(e, nC, vbCr)
        End Sub
    End Class
End Module
