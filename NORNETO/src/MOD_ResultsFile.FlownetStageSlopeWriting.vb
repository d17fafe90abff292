' Reads one stage's flownet node grid from a delimited results file and turns slope-stability
' points, slices and surface lines into delimiter-joined text lines. The reader shares the line
' buffer e and the cursor nC through ReadFileLineAndResetN and GetTextToCharNew, so fields must be
' consumed in exactly the order they were written. The writers put array upper bounds (or -1 for
' an absent array) ahead of the data, so a reader can size its arrays before reading any elements.
' Option Strict Off permits the implicit conversions when parsed text is assigned to the typed
' fields below.
Option Strict Off
Option Explicit On

Imports Microsoft.VisualBasic.FileIO.FileSystem
Imports NORNETO.MODwater
Imports NORNETO.MOD_SlopeStabl
Imports NORNETO.ModMain
Imports NORNETO.ModBorings

Partial Module MOD_ResultsFile

    Partial Public Class ResultsFile

#Region "FLOWNET RESULT FILE - READ"
        ''' <summary>
        ''' Reads one line of text and one dimension line, and returns early if either bound is
        ''' negative. It then skips two lines and reads one line per node, with i as the outer loop
        ''' and j as the inner loop, into a freshly sized ST.Pwp.
        ''' </summary>
        Public Sub ReadFlownetOneStage(ByRef ST As ModMain.Stage, _
                                       ByRef nC As Integer, _
                                       ByRef e As String, _
                                       ByRef D As String, _
                                       ByRef MyVER As Double, _
                                       ByRef nFILE As Integer)
            Dim i As Integer
            Dim j As Integer
            Dim MAXi As Integer
            Dim MAXj As Integer
            Dim MAXk As Integer
            Dim k As Integer
            Dim LineString As String
            ' Only the first field of this line is read, and the value is discarded.
            ReadFileLineAndResetN(e, nFILE, nC)
            LineString = GetTextToCharNew(e, nC)
            ReadFileLineAndResetN(e, nFILE, nC)
            ' MAXi is read up to the delimiter D. MAXj is taken with the call's default terminator
            ' because it is the last field on the line.
            MAXi = GetTextToCharNew(e, nC, D)
            MAXj = GetTextToCharNew(e, nC)
            ' A negative bound such as the -1 the writers use for absent data leaves ST untouched,
            ' including its previous Pwp and FlowNetIsCalculated.
            If MAXi < 0 Or MAXj < 0 Then Exit Sub
            ' The flag is set only when both bounds are non-negative, before any node has been
            ' read.
            ST.FlowNetIsCalculated = True
            ' Two more lines follow the dimension line, and only their first fields are read
            ' before the grid begins.
            ReadFileLineAndResetN(e, nFILE, nC)
            LineString = GetTextToCharNew(e, nC)
            ReadFileLineAndResetN(e, nFILE, nC)
            LineString = GetTextToCharNew(e, nC)
            ' ReDim without Preserve discards any earlier grid. Bounds are inclusive, so a header
            ' of 2 and 3 gives a 3 by 4 grid, which means 12 node lines.
            ReDim ST.Pwp(MAXi, MAXj)
            For i = 0 To MAXi
                For j = 0 To MAXj
                    ' Each node starts on a new line. Its first two fields are read and discarded
                    ' before IsActive.
                    ReadFileLineAndResetN(e, nFILE, nC)
                    LineString = GetTextToCharNew(e, nC, D)
                    LineString = GetTextToCharNew(e, nC, D)
                    ST.Pwp(i, j).IsActive = GetTextToCharNew(e, nC, D)
                    ST.Pwp(i, j).IsAboveGWT = GetTextToCharNew(e, nC, D)
                    ST.Pwp(i, j).ClosedFlow = GetTextToCharNew(e, nC, D)
                    ST.Pwp(i, j).DefinedHead = GetTextToCharNew(e, nC, D)
                    ST.Pwp(i, j).X = GetTextToCharNew(e, nC, D)
                    ST.Pwp(i, j).Y = GetTextToCharNew(e, nC, D)
                    ST.Pwp(i, j).FS = GetTextToCharNew(e, nC, D)
                    ST.Pwp(i, j).FShyd = GetTextToCharNew(e, nC, D)
                    ST.Pwp(i, j).H = GetTextToCharNew(e, nC, D)
                    ST.Pwp(i, j).Ho = GetTextToCharNew(e, nC, D)
                    ST.Pwp(i, j).Hp = GetTextToCharNew(e, nC, D)
                    ST.Pwp(i, j).kx = GetTextToCharNew(e, nC, D)
                    ST.Pwp(i, j).ky = GetTextToCharNew(e, nC, D)
                    ST.Pwp(i, j).n = GetTextToCharNew(e, nC, D)
                    ST.Pwp(i, j).nPoisson = GetTextToCharNew(e, nC, D)
                    ST.Pwp(i, j).OnWallIndex = GetTextToCharNew(e, nC, D)
                    ST.Pwp(i, j).qZ = GetTextToCharNew(e, nC, D)
                    ST.Pwp(i, j).qZperm = GetTextToCharNew(e, nC, D)
                    ST.Pwp(i, j).qZtemp = GetTextToCharNew(e, nC, D)
                    ST.Pwp(i, j).u = GetTextToCharNew(e, nC, D)
                    ST.Pwp(i, j).SVE = GetTextToCharNew(e, nC, D)
                    ST.Pwp(i, j).SVT = GetTextToCharNew(e, nC, D)
                    ' A second field also goes into n and replaces the value read earlier. Both
                    ' fields must still be consumed to keep nC aligned with the layout.
                    ST.Pwp(i, j).n = GetTextToCharNew(e, nC, D)
                    ' MAXk is the upper bound of Fr, so a value of 2 means three Fr fields follow
                    ' on the same line.
                    MAXk = GetTextToCharNew(e, nC, D)
                    ' When MAXk is less than 0, no Fr fields are consumed and Fr is not
                    ' redimensioned.
                    If MAXk >= 0 Then
                        ReDim ST.Pwp(i, j).Fr(MAXk)
                        For k = 0 To MAXk
                            ST.Pwp(i, j).Fr(k) = GetTextToCharNew(e, nC, D)
                        Next k
                    End If
                    ' The last field on the node line is read with the default terminator and
                    ' discarded.
                    LineString = GetTextToCharNew(e, nC)
                Next j
            Next i
        End Sub
#End Region

#Region "LIMIT EQULIBRIUM - SLOPES - RESULTS FILE"
        ''' <summary>
        ''' Joins six point fields with D and adds no trailing delimiter.
        ''' </summary>
        Public Function WriteSlopePoint(ByRef S As SlopePoint, ByRef MyVER As Double, ByRef D As String) As String
            Dim e As String
            e = S.FSrot & D & S.FSrotExists & D & S.FSslide & D & S.FSslideExists & D & S.X & D & S.Y
            Return e
        End Function
        ''' <summary>
        ''' Writes a title line and then a bounds line. When S is Nothing, it writes -1 for both
        ''' bounds followed by a notice and no end marker. Otherwise it writes one line per point,
        ''' with i as the outer loop, and closes with the END marker.
        ''' </summary>
        Public Sub WriteSlopePoints(ByRef S(,) As SlopePoint, ByRef MyVER As Double, ByRef D As String, ByRef nFILE As Integer)
            Dim i As Integer
            Dim j As Integer
            Dim MAXi As Integer
            Dim MAXj As Integer
            Dim LineString As String
            LineString = "SLOPE STABILITY POINT RESULTS"
            PrintLine(nFILE, LineString)
            If S Is Nothing Then
                MAXi = -1
                MAXj = -1
                ' The embedded vbNewLine makes this single PrintLine produce two lines: the
                ' bounds, then the notice.
                LineString = MAXi & D & MAXj & vbNewLine
                LineString = LineString & " NO SLOPE POINTS EXIST"
                PrintLine(nFILE, LineString)
            Else
                ' Bounds are inclusive, so upper bounds of 1 and 2 produce six point lines.
                MAXi = S.GetUpperBound(0)
                MAXj = S.GetUpperBound(1)
                LineString = MAXi & D & MAXj
                PrintLine(nFILE, LineString)
                For i = 0 To MAXi
                    For j = 0 To MAXj
                        LineString = WriteSlopePoint(S(i, j), MyVER, D)
                        PrintLine(nFILE, LineString)
                    Next j
                Next i
                LineString = "END SLOPE STABILITY POINT RESULTS"
                PrintLine(nFILE, LineString)
            End If


        End Sub
        ''' <summary>
        ''' Builds one line from the slice fields in a fixed order. Every field except the final Hi
        ''' is followed by D. Nothing is written to nFILE here; the caller must print the returned
        ''' string.
        ''' </summary>
        Public Function WriteSlopeSlice(ByRef S As SlopeSlice, ByRef MyVER As Double, ByRef D As String, ByRef nFILE As Integer) As String
            Dim e As String
            e = S.Index & D
            e = e & S.Xs1 & D
            e = e & S.Xs2 & D
            e = e & S.Zs1 & D
            e = e & S.Zs2 & D
            e = e & S.an & D
            e = e & S.anDIR & D
            e = e & S.aTdir & D
            e = e & S.R & D
            e = e & S.Narm & D
            e = e & S.DX & D
            e = e & S.L & D
            e = e & S.Lt & D
            e = e & S.ZT1 & D
            e = e & S.ZT2 & D
            e = e & S.aT & D
            e = e & S.Wn & D
            e = e & S.Zcw & D
            e = e & S.N & D
            e = e & S.UbF & D
            e = e & S.UtF & D
            e = e & S.tB & D
            e = e & S.tBtiebacks & D
            e = e & S.tBwall & D
            e = e & S.FR & D
            e = e & S.c & D
            e = e & S.FR1 & D
            e = e & S.c1 & D
            e = e & S.FR2 & D
            e = e & S.c2 & D
            e = e & S.ULF & D
            e = e & S.YWL_EL & D
            e = e & S.YWR_EL & D
            e = e & S.Yul & D
            e = e & S.URF & D
            e = e & S.Yur & D
            e = e & S.QsurY & D
            e = e & S.QsurX & D
            e = e & S.FsupY & D
            e = e & S.FsupX & D
            e = e & S.EiL & D
            e = e & S.EiR & D
            e = e & S.DELTA_FEx & D
            e = e & S.ZeiL & D
            e = e & S.ZeiR & D
            e = e & S.TL & D
            e = e & S.TR & D
            e = e & S.SFX & D
            e = e & S.SFY & D
            e = e & S.MFX & D
            e = e & S.Ax & D
            e = e & S.Az & D
            e = e & S.FEQ_X & D
            e = e & S.FEQ_Y & D
            e = e & S.sveL & D
            e = e & S.sveR & D
            e = e & S.svtL & D
            e = e & S.svtR & D
            e = e & S.ubL & D
            e = e & S.ubR & D
            e = e & S.utL & D
            e = e & S.utR & D
            e = e & S.Nsigma1 & D
            e = e & S.Nsigma2 & D
            e = e & S.tBase1 & D
            e = e & S.tBase2 & D
            e = e & S.tSideL & D
            e = e & S.tSideR & D
            e = e & S.eSideL & D
            e = e & S.eSideR & D
            e = e & S.WallIndex & D
            e = e & S.WallIntersected & D
            e = e & S.MP_F_xL & D
            e = e & S.MP_F_xR & D
            e = e & S.SUM_FY & D
            e = e & S.DR_Side & D
            e = e & S.MP_Ri & D
            e = e & S.MP_Ti & D
            e = e & S.MP_PHi & D
            e = e & S.MP_PSi & D
            e = e & S.Hi
            Return e
        End Function
#End Region

#Region "BORINGS LEGEND FILE - DAT FILE - WRITE"
        ''' <summary>
        ''' Writes two lines: first the five upper bounds, then the scalar fields followed by the
        ''' array contents and three property names. Every field on the second line, including the
        ''' last, is followed by D.
        ''' </summary>
        Public Sub WriteSurfaceLine(ByRef SL As SurfaceLine, _
                                    ByRef MyVER As Double, _
                                    ByRef D As String, _
                                    ByRef nFILE As Integer)
            Dim LineString As String
            Dim i As Integer
            Dim MAXp1 As Integer
            Dim MAXp2 As Integer
            Dim MAXp3 As Integer
            Dim MAXpt As Integer
            Dim MAXis As Integer

            ' An absent array is recorded as -1, so its loop below runs zero times and a reader
            ' knows no elements follow.
            If SL.Property1 IsNot Nothing Then
                MAXp1 = SL.Property1.GetUpperBound(0)
            Else
                MAXp1 = -1
            End If
            If SL.Property2 IsNot Nothing Then
                MAXp2 = SL.Property2.GetUpperBound(0)
            Else
                MAXp2 = -1
            End If
            If SL.Property3 IsNot Nothing Then
                MAXp3 = SL.Property3.GetUpperBound(0)
            Else
                MAXp3 = -1
            End If
            If SL.PT IsNot Nothing Then
                MAXpt = SL.PT.GetUpperBound(0)
            Else
                MAXpt = -1
            End If
            If SL.IndexST IsNot Nothing Then
                MAXis = SL.IndexST.GetUpperBound(0)
            Else
                MAXis = -1
            End If

            ' The bounds are written in the order Property1, Property2, Property3, PT, IndexST,
            ' but the data below comes in the order IndexST, PT, Property1, Property2, Property3.
            ' A reader must pair each bound with the right block.
            LineString = MAXp1 & D & MAXp2 & D & MAXp3 & D & MAXpt & D & MAXis
            PrintLine(nFILE, LineString)

            LineString = SL.MyName & D
            LineString = LineString & SL.UseAllStages & D
            LineString = LineString & SL.Index & D
            LineString = LineString & SL.ParametersUsed & D
            LineString = LineString & SL.GeneralType & D
            ' The scalar fields MyName, UseAllStages, Index, ParametersUsed and GeneralType
            ' precede the arrays in this fixed order.
            For i = 0 To MAXis
                LineString = LineString & SL.IndexST(i) & D
            Next i
            ' Each point adds two fields, X then Y, so MAXpt of 3 contributes eight fields.
            For i = 0 To MAXpt
                LineString = LineString & SL.PT(i).X & D
                LineString = LineString & SL.PT(i).Y & D
            Next i
            For i = 0 To MAXp1
                LineString = LineString & SL.Property1(i) & D
            Next i
            For i = 0 To MAXp2
                LineString = LineString & SL.Property2(i) & D
            Next i
            For i = 0 To MAXp3
                LineString = LineString & SL.Property3(i) & D
            Next i
            ' PropertyNames is indexed 0 to 2 with no Nothing check, so it must hold at least
            ' three entries when this runs.
            LineString = LineString & SL.PropertyNames(0) & D
            LineString = LineString & SL.PropertyNames(1) & D
            LineString = LineString & SL.PropertyNames(2) & D
            PrintLine(nFILE, LineString)
        End Sub
#End Region

    End Class

End Module
