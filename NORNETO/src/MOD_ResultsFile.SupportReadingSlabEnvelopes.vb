' Reads support result tables from a line-based results file and writes slab section moment–axial
' envelopes into a text string. Reading calls ReadFileLineAndResetN before parsing each line, then
' GetTextToCharNew takes fields up to the delimiter D or up to Chr(13) at line end. Writing
' appends to e, and each block starts with a header line and an upper-bound count line, where -1
' means no entries. MyVER decides which per-support columns are present. Option Strict Off lets
' the parsed strings go straight into the Support and Slab members by implicit conversion.
Option Strict Off
Option Explicit On

Partial Module MOD_ResultsFile

	Partial Public Class ResultsFile

		''' <summary>
		''' Reads one support's block in this order: a header line, a count line ua, two header
		''' lines, ua+1 rows, one header line and one summary line.
		''' </summary>
		Public Sub ReadSupportResultsTable(ByRef MySP As Support, ByRef nC As Integer, ByRef e As String, ByRef MyVER As Double, ByRef D As String, ByRef nFILE As Integer)
			Dim ua, i As Integer
			Dim s As String

			' The section header text is read into s and discarded.
			ReadFileLineAndResetN(e, nFILE, nC)
			s = GetTextToCharNew(e, nC, Chr(13))
			'read size of supports in SP table
			'allowing for no supports to be present i.e. -1 or less
			Try
				ReadFileLineAndResetN(e, nFILE, nC)
				ua = CInt(GetTextToCharNew(e, nC, Chr(13)))
				' A negative count is sent to the Catch, which skips the table.
				If ua < 0 Then Throw New Exception
				' Sizes the result arrays for indices 0..ua before rows are stored, so ua = 2
				' gives three rows.
				REDIM_Support_Results(ua, MySP)
				ReadFileLineAndResetN(e, nFILE, nC)
				s = GetTextToCharNew(e, nC, Chr(13))
				ReadFileLineAndResetN(e, nFILE, nC)
				s = GetTextToCharNew(e, nC, Chr(13))
				For i = 0 To ua
					ReadFileLineAndResetN(e, nFILE, nC)
					' The first field of each row is a label and is discarded.
					s = GetTextToCharNew(e, nC, D)
					MySP.MxALL(i) = GetTextToCharNew(e, nC, D)
					MySP.MxULT(i) = GetTextToCharNew(e, nC, D)
					MySP.MyALL(i) = GetTextToCharNew(e, nC, D)
					MySP.MyULT(i) = GetTextToCharNew(e, nC, D)
					MySP.IsFixedatWall(i) = GetTextToCharNew(e, nC, D)
					MySP.IsFixedatEnd(i) = GetTextToCharNew(e, nC, D)
					MySP.IsActive(i) = GetTextToCharNew(e, nC, D)
					MySP.Fx(i) = GetTextToCharNew(e, nC, D)
					MySP.FxST(i) = GetTextToCharNew(e, nC, D)
					MySP.FxEND(i) = GetTextToCharNew(e, nC, D)
					MySP.M(i) = GetTextToCharNew(e, nC, D)
					MySP.Flat(i) = GetTextToCharNew(e, nC, D)
					MySP.FS_ULT(i) = GetTextToCharNew(e, nC, D)
					MySP.FS_GEO(i) = GetTextToCharNew(e, nC, D)
					' Fields are positional, so their order must match the written row. A file at
					' 9.048 has CapGEOcalc but not CapSTRcalc, 9.05 or later has both, and earlier
					' files have neither.
					If (MyVER >= 9.048) Then
						MySP.CapGEOcalc(i) = GetTextToCharNew(e, nC, D)
					End If
					If (MyVER >= 9.05) Then
						MySP.CapSTRcalc(i) = GetTextToCharNew(e, nC, D)
					End If
					MySP.Pall(i) = GetTextToCharNew(e, nC, D)
					MySP.Pult(i) = GetTextToCharNew(e, nC, D)
					MySP.PallSTR(i) = GetTextToCharNew(e, nC, D)
					MySP.PallGEO(i) = GetTextToCharNew(e, nC, D)
					MySP.PultSTR(i) = GetTextToCharNew(e, nC, D)
					MySP.PultGEO(i) = GetTextToCharNew(e, nC, D)
					MySP.ResultsExist(i) = GetTextToCharNew(e, nC, D)
					MySP.StressCheck(i) = GetTextToCharNew(e, nC, D)
					MySP.StressCheckGEO(i) = GetTextToCharNew(e, nC, D)
					MySP.StressCheckSTR(i) = GetTextToCharNew(e, nC, D)
					MySP.wL(i) = GetTextToCharNew(e, nC, D)
					MySP.ML(i) = GetTextToCharNew(e, nC, D)
					MySP.MR(i) = GetTextToCharNew(e, nC, D)
					MySP.MCFactored(i) = GetTextToCharNew(e, nC, D)
					MySP.MLfactored(i) = GetTextToCharNew(e, nC, D)
					MySP.MRfactored(i) = GetTextToCharNew(e, nC, D)
					MySP.MxULTtop(i) = GetTextToCharNew(e, nC, D)
					MySP.VL(i) = GetTextToCharNew(e, nC, D)
					MySP.VR(i) = GetTextToCharNew(e, nC, D)
					MySP.VLfactored(i) = GetTextToCharNew(e, nC, D)
					MySP.VRfactored(i) = GetTextToCharNew(e, nC, D)
					MySP.VultL(i) = GetTextToCharNew(e, nC, D)
					' The last field of a row ends at Chr(13) rather than at D.
					MySP.VultR(i) = GetTextToCharNew(e, nC, Chr(13))
				Next i
				ReadFileLineAndResetN(e, nFILE, nC)
				s = GetTextToCharNew(e, nC, Chr(13))
				ReadFileLineAndResetN(e, nFILE, nC)
				' The summary values follow one header line after the rows.
				MySP.StressCheckMax = GetTextToCharNew(e, nC, D)
				MySP.StressCheckMaxGEO = GetTextToCharNew(e, nC, D)
				MySP.StressCheckMaxSTR = GetTextToCharNew(e, nC, D)
				MySP.StressCheckMaxGlobal = GetTextToCharNew(e, nC, D)
				MySP.StressCheckMaxGEOGlobal = GetTextToCharNew(e, nC, D)
				MySP.StressCheckMaxSTRGlobal = GetTextToCharNew(e, nC, D)
				MySP.Rmax = GetTextToCharNew(e, nC, D)
				MySP.Rmin = GetTextToCharNew(e, nC, D)
				MySP.RmaxGlobal = GetTextToCharNew(e, nC, D)
				MySP.RminGlobal = GetTextToCharNew(e, nC, Chr(13))
			Catch ex As Exception
				ua = -1
				' After any failure, one more line is read and discarded before returning.
				ReadFileLineAndResetN(e, nFILE, nC)
				s = GetTextToCharNew(e, nC, Chr(13))
			End Try


		End Sub

		''' <summary>
		''' Reads an outer header and support count, then calls ReadSupportResultsTable once per
		''' support. Each of those calls reads its own header and count. MySP must already hold at
		''' least ua+1 elements.
		''' </summary>
		Public Sub ReadSupportResults(ByRef MySP() As Support, ByRef nC As Integer, ByRef e As String, ByRef MyVER As Double, ByRef D As String, ByRef nFILE As Integer)
			Dim ua, i, j As Integer
			Dim s As String

			ReadFileLineAndResetN(e, nFILE, nC)
			s = GetTextToCharNew(e, nC, Chr(13))
			'read size of supports in SP table
			'allowing for no supports to be present i.e. -1 or less
			ReadFileLineAndResetN(e, nFILE, nC)
			ua = CInt(GetTextToCharNew(e, nC, Chr(13)))
			' A count of -1 returns with nothing further consumed.
			If ua < 0 Then
				Exit Sub
			End If

			For i = 0 To ua
				ReadSupportResultsTable(MySP(i), nC, e, MyVER, D, nFILE)
			Next

		End Sub

        Public Sub WriteSlabSectionEnvelopes(ByRef SL() As MOD_Slabs.Slab, ByRef e As String, ByRef d As String, ByRef MyVER As Double)
            'DRAFT ROUTINE TO SAVE SECTION ENVELOPES OR MP DIAGRAMS
            Dim i, ua As Integer

            Try
                ' An unallocated SL array throws here, so -1 is written and the loop is skipped.
                ua = SL.GetUpperBound(0)
            Catch ex As Exception
                ua = -1
            End Try

            e = e & "* SLAB SECTION COMBINED ENVELOPES, IF CALCULATED" & vbNewLine
            e = e & ua & vbNewLine

            For i = 0 To ua
                WriteSlabEnvelope(SL(i), i, e, d, MyVER)
            Next i

            e = e & "* END SLAB SECTION COMBINED ENVELOPE RESULTS" & vbNewLine
            e = e & "*" & vbNewLine
        End Sub

        ''' <summary>
        ''' Mirrors WriteSlabSectionEnvelopes. It skips the header, parses the count, reads each
        ''' envelope, then consumes the end marker and the "*" line. SL must already be sized to at
        ''' least ua+1.
        ''' </summary>
        Public Sub ReadSlabSectionEnvelopes(ByRef SL() As MOD_Slabs.Slab, ByRef nC As Integer, ByRef e As String, ByRef d As String, ByRef MyVER As Double, ByRef nFILE As Integer)
            Dim i, ua As Integer
            Dim s As String

            ReadFileLineAndResetN(e, nFILE, nC)
            s = GetTextToCharNew(e, nC, Chr(13))
            ReadFileLineAndResetN(e, nFILE, nC)
            s = GetTextToCharNew(e, nC, Chr(13))
            ua = CInt(s)

            For i = 0 To ua
                ReadSlabEnvelope(SL(i), nC, e, d, MyVER, nFILE)
            Next i

            ReadFileLineAndResetN(e, nFILE, nC)
            s = GetTextToCharNew(e, nC, Chr(13))
            ReadFileLineAndResetN(e, nFILE, nC)
            s = GetTextToCharNew(e, nC, Chr(13))

        End Sub

        ''' <summary>
        ''' Uses the smaller bound of Menv and Nenv so only paired points are written. For example,
        ''' Menv 0..10 and Nenv 0..8 give nine rows, 0..8. If either array is missing, the header
        ''' says it does not exist, -1 is written, and the routine exits before the closing "*"
        ''' line.
        ''' </summary>
        Public Sub WriteSlabEnvelope(ByRef SL As MOD_Slabs.Slab, ByRef iSL As Integer, ByRef e As String, ByRef d As String, ByRef MyVER As Double)
            Dim i, ua As Integer

            Try
				'check for the upper bound of the array first to make sure it exists!
				ua = Math.Min(SL.Menv.GetUpperBound(0), SL.Nenv.GetUpperBound(0))
				e = e & "* M-P Envelope exists for slab section: " & iSL & ":" & SL.Name & vbNewLine
			Catch ex As Exception
				e = e & "* M-P Envelope does not exist for slab section: " & iSL & ":" & SL.Name & vbNewLine
				ua = -1
            End Try

			e = e & ua & vbNewLine
			If ua < 0 Then Exit Sub

            Try
				' Writes a column header row, then one row per point as index, moment, axial
				' separated by d.
				e = e & "Point" & d
				e = e & "Moment" & d
				e = e & "Axial" & vbNewLine
				For i = 0 To ua
					e = e & i & d
					e = e & SL.Menv(i) & d
					e = e & SL.Nenv(i) & vbNewLine
				Next i
			Catch ex As Exception
			End Try
			e = e & "*" & vbNewLine
		End Sub


	End Class

End Module
