' Writes slope stability results as delimited text lines to an open file number, and reads slope
' points back into arrays. Writing goes from a design section to each of its stages, then to each
' stage's slope points, critical point and sliding surface, with each block between a header line
' and an END line. Reading takes one line at a time with ReadFileLineAndResetN into the string e,
' and GetTextToCharNew pulls fields from it while moving the shared cursor nC. D is the field
' separator both ways.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module MOD_ResultsFile
	
	Partial Public Class ResultsFile
		
		Sub WriteSlidingSurface(ByRef S As MOD_SlopeStabl.SlidingSurface, ByRef MyVER As Double, ByRef D As String, ByRef nFILE As Integer)
			Dim Line As String
			Dim nSlices, j, iJOINT, iNAIL, IC As Integer
			' This is an upper bound, not a count: 10 slices give 9, and the file header stores 9.
			nSlices = S.Slices.GetUpperBound(0)
			' With no nails both bounds become -1, so the header writes -1 for them and the nail
			' rows are replaced by a marker.
			If Not S.NailForces Is Nothing Then
				iNAIL = S.NailForces.GetUpperBound(0)
				iJOINT = S.NailTC.GetUpperBound(0)
			Else
				iNAIL = -1
				iJOINT = -1
			End If
			
			Line = "SLIDING SURFACE RESULTS"
			PrintLine(nFILE, Line)
			Line = nSlices & D & iNAIL & D & iJOINT
			PrintLine(nFILE, Line)
			For j = 0 To nSlices
				Line = WriteSlopeSlice(S.Slices(j), MyVER, D, nFILE)
				PrintLine(nFILE, Line)
			Next 
			' A reader must take these fields in exactly this order, with a trailing D on the last
			' one. The moment values at positions 7–9 appear again at positions 19–21.
			Line = S.YlimMIN & D 
			Line = Line & S.YlimMax & D 'REV 21.0.3.16
			Line = Line & S.FSrot & D
			Line = Line & S.FSrotExists & D
			Line = Line & S.FSx & D
			Line = Line & S.DR_Side & D
			Line = Line & S.Mexternal & D
			Line = Line & S.MexternalLOADS & D
			Line = Line & S.MexternalEQK & D
			Line = Line & S.MexternalVerticalEndsDR & D
			Line = Line & S.MexternalVerticalEndsRES & D
			Line = Line & S.MexternalSupports & D
			Line = Line & S.MexternalWalls & D
			Line = Line & S.FXresistWalls & D
			Line = Line & S.SUM_DE & D
			Line = Line & S.OptionIncludeWaterOnSides & D
			Line = Line & S.OptionIncludeMomentsOnLoads & D
			Line = Line & S.OptionCalculateExternalMoments & D
			Line = Line & S.Mexternal & D
			Line = Line & S.MexternalLOADS & D
			Line = Line & S.MexternalEQK & D
			Line = Line & S.R & D
			Line = Line & S.Act_Angle & D
			Line = Line & S.Pas_Angle & D
			Line = Line & S.BLK1.X & D
			Line = Line & S.BLK1.Y & D
			Line = Line & S.BLK2.X & D
			Line = Line & S.BLK2.Y & D
			Line = Line & S.Zcrack & D
			Line = Line & S.TypeDescribe & D
			
			PrintLine(nFILE, Line)
			WriteSurfaceLine(S.SoilNailMassLine, MyVER, D, nFILE)
			
			
			' When there are no nails, a single marker line is printed in place of the nail lines.
			If iNAIL < 0 Then
				Line = " NO NAILS EXIST"
				PrintLine(nFILE, Line)
			Else
				' Each nail row holds its force, X, Z and I, then iJOINT+1 NailTC values, then
				' NailT. For example, iJOINT=2 gives 8 fields.
				For j = 0 To iNAIL
					Line = S.NailForces(j) & D
					Line = Line & S.NailXint(j) & D 
					Line = Line & S.NailZint(j) & D
					Line = Line & S.NailIint(j) & D
					For IC = 0 To iJOINT
						Line = Line & S.NailTC(IC, j) & D
					Next IC
					Line = Line & S.NailT(j) & D
					PrintLine(nFILE, Line)
				Next j
			End If
			
			Line = "END SLIDING SURFACE RESULTS"
			PrintLine(nFILE, Line)
		End Sub
		
		
		Sub WriteSlopeOneStage(ByRef st As Stage, ByRef MyVER As Double, ByRef D As String, ByRef nFILE As Integer)
			
			Dim Line As String
			Dim j As Integer
			
			Line = "SLOPE STABILITY RESULTS FOR CURRENT STAGE"
			PrintLine(nFILE, Line)
			' The Boolean is written as its string form. A reader checks this line to know whether
			' detail blocks follow.
			Line = st.SlopeStabIsCalculated
			PrintLine(nFILE, Line)
			If st.SlopeStabIsCalculated = True Then
				WriteSlopePoints(st.SLP, MyVER, D, nFILE)
				Line = "WRITE CRITICAL SLOPE POINT RESULTS FOR CURRENT STAGE"
				PrintLine(nFILE, Line)
				Line = WriteSlopePoint(st.SLPcrit, MyVER, D)
				PrintLine(nFILE, Line)
				WriteSlidingSurface(st.SlopeSur, MyVER, D, nFILE)
				Line = "END SLOPE STABILITY RESULTS FOR CURRENT STAGE"
				PrintLine(nFILE, Line)
			Else
				Line = "NO SLOPE STABILITY RESULTS FOR CURRENT STAGE"
				PrintLine(nFILE, Line)
			End If
		End Sub
		Sub WriteSlopeOneDesignSection(ByRef DS As DesignSection, ByRef MyVER As Double, ByRef D As String, ByRef nFILE As Integer)
			
			Dim Line As String
			Dim i, nSize As Integer
			
			Line = "SLOPE STABILITY RESULTS FOR CURRENT DESIGN SECTION"
			PrintLine(nFILE, Line)
			' An empty Stages array has upper bound -1, so only the two marker lines are written.
			nSize = DS.Stages.GetUpperBound(0)
			For i = 0 To nSize
				WriteSlopeOneStage(DS.Stages(i), MyVER, D, nFILE)
			Next 
			Line = "END SLOPE STABILITY RESULTS FOR CURRENT DESIGN SECTION"
			PrintLine(nFILE, Line)
		End Sub
		Sub ReadSlopePoint(ByRef SPT As MOD_SlopeStabl.SlopePoint, ByRef nC As Integer, ByRef e As String, ByRef MyVER As Double, ByRef D As String, ByRef nFILE As Integer)
			
			ReadFileLineAndResetN(e, nFILE, nC)
			Dim j As Integer
			Dim Line As String
			Line = GetTextToCharNew(e, nC, CChar(vbNewLine))
			' Resetting the cursor makes field parsing start at the beginning of the line just
			' read.
			nC = 0
			' Six fields are read, with SPT.Y ended by the newline. Option Strict Off lets these
			' strings convert implicitly to the field types.
			SPT.FSrot = GetTextToCharNew(e, nC, D)
			SPT.FSrotExists = GetTextToCharNew(e, nC, D)
			SPT.FSslide = GetTextToCharNew(e, nC, D)
			SPT.FSslideExists = GetTextToCharNew(e, nC, D)
			SPT.X = GetTextToCharNew(e, nC, D)
			SPT.Y = GetTextToCharNew(e, nC, CChar(vbNewLine))
		End Sub
		
		Sub ReadSlopePoints(ByRef SP(,) As MOD_SlopeStabl.SlopePoint, ByRef nC As Integer, ByRef e As String, ByRef MyVER As Double, ByRef D As String, ByRef nFILE As Integer)
			
			' The first line read is passed over; the second holds the two array bounds ni and nj.
			ReadFileLineAndResetN(e, nFILE, nC)
			ReadFileLineAndResetN(e, nFILE, nC)
			Dim ni, nj As Integer
			Dim i, j As Integer
			Dim Line As String
			ni = GetTextToCharNew(e, nC, D)
			nj = GetTextToCharNew(e, nC, CChar(vbNewLine))
			' A negative bound leaves SP as it was, and no point lines are read.
			If (ni < 0 Or nj < 0) Then
			Else
				' The bounds are inclusive: ni=1 and nj=2 give 6 points, read row by row, each
				' from its own line.
				ReDim SP(ni, nj)
				For i = 0 To ni
					For j = 0 To nj
						ReadSlopePoint(SP(i, j), nC, e, MyVER, D, nFILE)
					Next j
				Next i
			End If
			' This line is consumed after the grid, and also when the grid was skipped.
			ReadFileLineAndResetN(e, nFILE, nC)
			
			
		End Sub
		
	End Class
	
End Module
