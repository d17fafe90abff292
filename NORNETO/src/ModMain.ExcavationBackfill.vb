' Reshapes each stage's left and right surface polylines (SurfaceL and SurfaceR, arrays of X, Y
' points) against a cut polyline, and keeps stage points and a support's coordinates in line with
' the wall. PerformExcavation and PerformBackfill run the same four passes, in order, first on
' SurfaceL and then on SurfaceR: insert crossings with the cut, drop duplicate points, insert cut
' vertices lying on one side of the surface, then move surface points within the cut's X range
' onto the cut. Excavation only lowers points and backfill only raises them. The arrays are grown,
' shifted and shrunk in place with ReDim Preserve, so every pass rereads the upper bound. The
' Recheck routines pin the left surface's last X and the right surface's first X to the wall,
' erase interior points on the wall side, and place a support at the wall's right face.
Imports System.Math

Partial Module ModMain

    ''' <summary>
    ''' Lowers MyST.SurfaceL and MyST.SurfaceR to the cut wherever the cut lies below them. Cut
    ''' points are Xcut(i), Ycut(i) for i up to Xcut's upper bound, so Ycut needs at least as many
    ''' entries. Surface points must run in increasing X for the vertex and range tests. Worked
    ''' case, if LineSegmentsIntesect and Find_VALinBetweenX give straight-line crossings and
    ''' heights: surface (0,0),(10,0) with cut (2,1),(4,-2),(6,-2),(8,1) ends as
    ''' (0,0),(2.667,0),(4,-2),(6,-2),(7.333,0),(10,0).
    ''' </summary>
    Sub PerformExcavation(MyN As Integer, ByRef MyST As Stage, ByRef MyW As Wall, ByRef Xcut() As Double, ByVal Ycut() As Double)

        ' Cut segments are (i, i+1) for i below CutNN. A one-point cut forms no segment, so only
        ' the vertex pass uses it.
        Dim CutNN As Integer = Xcut.GetUpperBound(0)
        Dim i, j, k, NC, jj As Integer
        Dim Nummy As Integer
        Dim Excy, Excx, Excy2, Excx2, ExcM, ExcP As Double
        Dim S1y, S1x, S2x, S2y, Pchx, Pchy, PcHBx, PcHBy As Double
        Dim ExcZ(CutNN) As Double
        Dim CCyy As Double
        Dim CutOK As Boolean = False
        ' Pass 1 (left): adds a surface vertex wherever a cut segment crosses a surface segment.
        ' The clamp pass then bends the surface exactly at the crossing instead of keeping a
        ' straight surface segment that runs across the cut.
        For i = 0 To CutNN - 1
            Excx = Xcut(i)
            Excy = Ycut(i)
            Excx2 = Xcut(i + 1)
            Excy2 = Ycut(i + 1)
            ' Orders the segment's ends by X so that Excx <= Excx2; the X-range test in the clamp
            ' pass relies on this order.
            If Excx > Excx2 Then
                Excx2 = Excx
                Excy2 = Excy
                Excx = Xcut(i + 1)
                Excy = Ycut(i + 1)
            End If
            ' Read again for each cut segment because earlier segments may have grown the array.
            Nummy = MyST.SurfaceL.GetUpperBound(0)
            ' Vertical cut segments are skipped here and in the clamp pass. Their end points still
            ' reach the surface through the vertex pass.
            If Not Excx = Excx2 Then
                ' The For bound is fixed when the loop starts, so points added inside it do not
                ' extend the scan. After an insert at j+1, the next j tests the piece from the new
                ' point to the old j+1.
                For j = 0 To Nummy - 1
                    S1x = MyST.SurfaceL(j).X
                    S1y = MyST.SurfaceL(j).Y
                    S2x = MyST.SurfaceL(j + 1).X
                    S2y = MyST.SurfaceL(j + 1).Y
                    CutOK = LineSegmentsIntesect(S1x, S1y, S2x, S2y, Excx, Excy, Excx2, Excy2, Pchx, Pchy)
                    If CutOK Then
                        ' A crossing whose X rounds (3 decimals) to either end of the cut segment
                        ' is not added here. Cut vertices under the surface are added by the
                        ' vertex pass.
                        If Round(Pchx, 3) <> Round(Excx, 3) Then
                            If Round(Pchx, 3) <> Round(Excx2, 3) Then
                                Nummy = Nummy + 1
                                ' Grows the array by one and shifts points j+1 onward up one slot,
                                ' working from the top down so nothing is overwritten. The
                                ' crossing is then written into slot j+1.
                                ReDim Preserve MyST.SurfaceL(Nummy)
                                For k = Nummy To j + 1 Step -1
                                    MyST.SurfaceL(k).X = MyST.SurfaceL(k - 1).X
                                    MyST.SurfaceL(k).Y = MyST.SurfaceL(k - 1).Y
                                Next
                                MyST.SurfaceL(j + 1).X = Pchx
                                MyST.SurfaceL(j + 1).Y = Pchy
                            End If
                        End If
                    End If

                Next
            End If

        Next
        ' Pass 2 removes any point equal to another after rounding X and Y to 3 decimals. After
        ' each removal, GoTo jumps to the label at the end of the loop body, which restarts the
        ' scan. Exit While is reached only when a full scan finds no pair.
        While 1
            Nummy = MyST.SurfaceL.GetUpperBound(0)
            For k = 0 To Nummy
                ' NC starts at 1, so point 0 is never removed. The first pair found always has NC
                ' > k, so the later copy is removed and the earlier one keeps its place.
                For NC = 1 To Nummy
                    If Not NC = k Then
                        If Round(MyST.SurfaceL(k).X, 3) = Round(MyST.SurfaceL(NC).X, 3) And Round(MyST.SurfaceL(k).Y, 3) = Round(MyST.SurfaceL(NC).Y, 3) Then
                            If NC < Nummy Then
                                For j = NC To Nummy - 1
                                    MyST.SurfaceL(j).X = MyST.SurfaceL(j + 1).X
                                    MyST.SurfaceL(j).Y = MyST.SurfaceL(j + 1).Y
                                Next
                            End If
                            ' After the shift, the top slot holds a copy of its neighbour, so
                            ' dropping it removes exactly one point.
                            ReDim Preserve MyST.SurfaceL(Nummy - 1)
                            GoTo Start_Duplicate_L

                        End If
                    End If
                Next
            Next
            Exit While
Start_Duplicate_L:
        End While
        ' Pass 3 inserts each cut vertex lying strictly below the surface between two surface
        ' points, which gives the surface a corner there. The strict test skips vertices whose X
        ' equals a surface point's X or lies outside the surface.
        For NC = 0 To CutNN
            Excx = Xcut(NC)
            Excy = Ycut(NC)
            Nummy = MyST.SurfaceL.GetUpperBound(0)
            For j = 0 To Nummy - 1
                S1x = MyST.SurfaceL(j).X
                S1y = MyST.SurfaceL(j).Y
                S2x = MyST.SurfaceL(j + 1).X
                S2y = MyST.SurfaceL(j + 1).Y
                If Excx > S1x And Excx < S2x Then
                    CCyy = Find_VALinBetweenX(Excx, S1x, S1y, S2x, S2y)
                    ' Only vertices under the surface are added; in the worked case, (4,-2) and
                    ' (6,-2) go in while (2,1) and (8,1) do not. After an insert, the next segment
                    ' starts at Excx, so the strict test cannot add the same vertex twice.
                    If CCyy > Excy Then
                        Nummy = Nummy + 1
                        ReDim Preserve MyST.SurfaceL(Nummy)
                        For k = Nummy To j + 1 Step -1
                            MyST.SurfaceL(k).X = MyST.SurfaceL(k - 1).X
                            MyST.SurfaceL(k).Y = MyST.SurfaceL(k - 1).Y
                        Next
                        MyST.SurfaceL(j + 1).X = Excx
                        MyST.SurfaceL(j + 1).Y = Excy
                    End If
                End If
            Next j
        Next NC
        ' Pass 4 looks at every surface point with X in [Excx, Excx2] and takes the cut's height
        ' at that X. The point is lowered to that height if it is higher; points outside every
        ' segment's range are left alone.
        For i = 0 To CutNN - 1
            Excx = Xcut(i)
            Excy = Ycut(i)
            Excx2 = Xcut(i + 1)
            Excy2 = Ycut(i + 1)
            If Excx > Excx2 Then
                Excx2 = Excx
                Excy2 = Excy
                Excx = Xcut(i + 1)
                Excy = Ycut(i + 1)
            End If
            If Not Excx = Excx2 Then
                Nummy = MyST.SurfaceL.GetUpperBound(0)
                For j = 0 To Nummy
                    S1x = MyST.SurfaceL(j).X
                    S1y = MyST.SurfaceL(j).Y
                    If Excx <= S1x And S1x <= Excx2 Then
                        CCyy = Find_VALinBetweenX(S1x, Excx, Excy, Excx2, Excy2)
                        If S1y > CCyy Then MyST.SurfaceL(j).Y = CCyy
                    End If
                Next
            Else
            End If
        Next
        ' The same four passes, in the same order, are repeated on SurfaceR with the same cut.
        For i = 0 To CutNN - 1
            Excx = Xcut(i)
            Excy = Ycut(i)
            Excx2 = Xcut(i + 1)
            Excy2 = Ycut(i + 1)
            If Excx > Excx2 Then
                Excx2 = Excx
                Excy2 = Excy
                Excx = Xcut(i + 1)
                Excy = Ycut(i + 1)
            End If
            ' SurfaceR has its own upper bound, independent of SurfaceL.
            Nummy = MyST.SurfaceR.GetUpperBound(0)
            If Not Excx = Excx2 Then
                For j = 0 To Nummy - 1
                    S1x = MyST.SurfaceR(j).X
                    S1y = MyST.SurfaceR(j).Y
                    S2x = MyST.SurfaceR(j + 1).X
                    S2y = MyST.SurfaceR(j + 1).Y
                    CutOK = LineSegmentsIntesect(S1x, S1y, S2x, S2y, Excx, Excy, Excx2, Excy2, Pchx, Pchy)
                    If CutOK Then
                        If Round(Pchx, 3) <> Round(Excx, 3) Then
                            If Round(Pchx, 3) <> Round(Excx2, 3) Then
                                Nummy = Nummy + 1
                                ReDim Preserve MyST.SurfaceR(Nummy)
                                For k = Nummy To j + 1 Step -1
                                    MyST.SurfaceR(k).X = MyST.SurfaceR(k - 1).X
                                    MyST.SurfaceR(k).Y = MyST.SurfaceR(k - 1).Y
                                Next
                                MyST.SurfaceR(j + 1).X = Pchx
                                MyST.SurfaceR(j + 1).Y = Pchy
                            End If
                        End If
                    End If
                Next
            End If

        Next
        ' Duplicate removal on SurfaceR, with the same restart-after-each-removal rule as on the
        ' left.
        While 1
            Nummy = MyST.SurfaceR.GetUpperBound(0)
            For k = 0 To Nummy
                For NC = 1 To Nummy
                    If Not NC = k Then
                        If Round(MyST.SurfaceR(k).X, 3) = Round(MyST.SurfaceR(NC).X, 3) And Round(MyST.SurfaceR(k).Y, 3) = Round(MyST.SurfaceR(NC).Y, 3) Then
                            If NC < Nummy Then
                                For j = NC To Nummy - 1
                                    MyST.SurfaceR(j).X = MyST.SurfaceR(j + 1).X
                                    MyST.SurfaceR(j).Y = MyST.SurfaceR(j + 1).Y
                                Next
                            End If
                            ReDim Preserve MyST.SurfaceR(Nummy - 1)
                            GoTo Start_Duplicate_R

                        End If
                    End If
                Next
            Next
            Exit While
Start_Duplicate_R:
        End While
        ' Right-side vertex pass: adds cut vertices that lie below SurfaceR.
        For NC = 0 To CutNN
            Excx = Xcut(NC)
            Excy = Ycut(NC)
            Nummy = MyST.SurfaceR.GetUpperBound(0)
            For j = 0 To Nummy - 1
                S1x = MyST.SurfaceR(j).X
                S1y = MyST.SurfaceR(j).Y
                S2x = MyST.SurfaceR(j + 1).X
                S2y = MyST.SurfaceR(j + 1).Y
                If Excx > S1x And Excx < S2x Then
                    CCyy = Find_VALinBetweenX(Excx, S1x, S1y, S2x, S2y)
                    If CCyy > Excy Then
                        Nummy = Nummy + 1
                        ReDim Preserve MyST.SurfaceR(Nummy)
                        For k = Nummy To j + 1 Step -1

                            MyST.SurfaceR(k).X = MyST.SurfaceR(k - 1).X
                            MyST.SurfaceR(k).Y = MyST.SurfaceR(k - 1).Y

                        Next
                        MyST.SurfaceR(j + 1).X = Excx
                        MyST.SurfaceR(j + 1).Y = Excy
                    End If
                End If

            Next j
        Next NC
        ' Right-side clamp: lowers SurfaceR points inside the cut's X range onto the cut.
        For i = 0 To CutNN - 1
            Excx = Xcut(i)
            Excy = Ycut(i)
            Excx2 = Xcut(i + 1)
            Excy2 = Ycut(i + 1)
            If Excx > Excx2 Then
                Excx2 = Excx
                Excy2 = Excy
                Excx = Xcut(i + 1)
                Excy = Ycut(i + 1)
            End If
            If Not Excx = Excx2 Then
                Nummy = MyST.SurfaceR.GetUpperBound(0)
                For j = 0 To Nummy
                    S1x = MyST.SurfaceR(j).X
                    S1y = MyST.SurfaceR(j).Y
                    If Excx <= S1x And S1x <= Excx2 Then
                        CCyy = Find_VALinBetweenX(S1x, Excx, Excy, Excx2, Excy2)
                        If S1y > CCyy Then MyST.SurfaceR(j).Y = CCyy
                    End If
                Next
            Else
            End If
        Next
        Nummy = MyST.SurfaceL.GetUpperBound(0)
        For k = 0 To Nummy
            PcHBx = MyST.SurfaceL(k).X
            PcHBy = MyST.SurfaceL(k).Y
        Next
    End Sub

    ''' <summary>
    ''' Mirror of PerformExcavation that raises the surfaces to the cut. Passes and order are the
    ''' same, but cut vertices are added only when above the surface, and the clamp lifts points
    ''' lying below the cut. With surface (0,0),(10,0) and cut (2,-1),(4,2),(6,2),(8,-1), the result
    ''' is (0,0),(2.667,0),(4,2),(6,2),(7.333,0),(10,0).
    ''' </summary>
    Sub PerformBackfill(MyN As Integer, ByRef MyST As Stage, ByRef MyW As Wall, ByRef Xcut() As Double, ByVal Ycut() As Double)
        Dim CutNN As Integer = Xcut.GetUpperBound(0)
        Dim i, j, k, NC, jj As Integer
        Dim Nummy As Integer
        Dim Excy, Excx, Excy2, Excx2, ExcM, ExcP As Double
        Dim S1y, S1x, S2x, S2y, Pchx, Pchy, PcHBx, PcHBy As Double
        Dim ExcZ(CutNN) As Double
        Dim CCyy As Double
        Dim CutOK As Boolean = False
        For i = 0 To CutNN - 1
            Excx = Xcut(i)
            Excy = Ycut(i)
            Excx2 = Xcut(i + 1)
            Excy2 = Ycut(i + 1)
            If Excx > Excx2 Then
                Excx2 = Excx
                Excy2 = Excy
                Excx = Xcut(i + 1)
                Excy = Ycut(i + 1)
            End If
            Nummy = MyST.SurfaceL.GetUpperBound(0)
            If Not Excx = Excx2 Then
                For j = 0 To Nummy - 1
                    S1x = MyST.SurfaceL(j).X
                    S1y = MyST.SurfaceL(j).Y
                    S2x = MyST.SurfaceL(j + 1).X
                    S2y = MyST.SurfaceL(j + 1).Y
                    CutOK = LineSegmentsIntesect(S1x, S1y, S2x, S2y, Excx, Excy, Excx2, Excy2, Pchx, Pchy)
                    If CutOK Then
                        If Round(Pchx, 3) <> Round(Excx, 3) Then
                            If Round(Pchx, 3) <> Round(Excx2, 3) Then
                                Nummy = Nummy + 1
                                ReDim Preserve MyST.SurfaceL(Nummy)
                                For k = Nummy To j + 1 Step -1
                                    MyST.SurfaceL(k).X = MyST.SurfaceL(k - 1).X
                                    MyST.SurfaceL(k).Y = MyST.SurfaceL(k - 1).Y
                                Next
                                MyST.SurfaceL(j + 1).X = Pchx
                                MyST.SurfaceL(j + 1).Y = Pchy
                            End If
                        End If
                    End If

                Next
            End If

        Next
        ' Duplicate removal as in excavation. Here Nummy is also reread for each k, though every
        ' removal restarts the scan anyway.
        While 1
            Nummy = MyST.SurfaceL.GetUpperBound(0)
            For k = 0 To Nummy
                Nummy = MyST.SurfaceL.GetUpperBound(0)
                For NC = 1 To Nummy
                    If Not NC = k Then
                        If Round(MyST.SurfaceL(k).X, 3) = Round(MyST.SurfaceL(NC).X, 3) And Round(MyST.SurfaceL(k).Y, 3) = Round(MyST.SurfaceL(NC).Y, 3) Then
                            If NC < Nummy Then
                                For j = NC To Nummy - 1
                                    MyST.SurfaceL(j).X = MyST.SurfaceL(j + 1).X
                                    MyST.SurfaceL(j).Y = MyST.SurfaceL(j + 1).Y
                                Next
                            End If
                            ReDim Preserve MyST.SurfaceL(Nummy - 1)
                            GoTo Start_Duplicate_L

                        End If
                    End If
                Next
            Next
            Exit While
Start_Duplicate_L:
        End While

        For NC = 0 To CutNN
            Excx = Xcut(NC)
            Excy = Ycut(NC)
            Nummy = MyST.SurfaceL.GetUpperBound(0)
            For j = 0 To Nummy - 1
                S1x = MyST.SurfaceL(j).X
                S1y = MyST.SurfaceL(j).Y
                S2x = MyST.SurfaceL(j + 1).X
                S2y = MyST.SurfaceL(j + 1).Y
                If Excx > S1x And Excx < S2x Then
                    CCyy = Find_VALinBetweenX(Excx, S1x, S1y, S2x, S2y)
                    ' Unlike excavation, a cut vertex is added only when it lies above the
                    ' surface.
                    If CCyy < Excy Then
                        Nummy = Nummy + 1
                        ReDim Preserve MyST.SurfaceL(Nummy)
                        For k = Nummy To j + 1 Step -1
                            MyST.SurfaceL(k).X = MyST.SurfaceL(k - 1).X
                            MyST.SurfaceL(k).Y = MyST.SurfaceL(k - 1).Y
                        Next
                        MyST.SurfaceL(j + 1).X = Excx
                        MyST.SurfaceL(j + 1).Y = Excy
                        ' Advancing j makes Next skip the piece that starts at the point just
                        ' inserted.
                        j = j + 1
                    End If
                End If
            Next j
        Next NC
        For i = 0 To CutNN - 1
            Excx = Xcut(i)
            Excy = Ycut(i)
            Excx2 = Xcut(i + 1)
            Excy2 = Ycut(i + 1)
            If Excx > Excx2 Then
                Excx2 = Excx
                Excy2 = Excy
                Excx = Xcut(i + 1)
                Excy = Ycut(i + 1)
            End If
            If Not Excx = Excx2 Then
                Nummy = MyST.SurfaceL.GetUpperBound(0)
                For j = 0 To Nummy
                    S1x = MyST.SurfaceL(j).X
                    S1y = MyST.SurfaceL(j).Y
                    If Excx <= S1x And S1x <= Excx2 Then
                        CCyy = Find_VALinBetweenX(S1x, Excx, Excy, Excx2, Excy2)
                        ' Raise only: a point under the cut line is lifted onto it, and a point
                        ' above it is kept.
                        If S1y < CCyy Then MyST.SurfaceL(j).Y = CCyy
                    End If
                Next
            Else

            End If
        Next
        ' The same passes, in the same order, are repeated on SurfaceR.
        For i = 0 To CutNN - 1
            Excx = Xcut(i)
            Excy = Ycut(i)
            Excx2 = Xcut(i + 1)
            Excy2 = Ycut(i + 1)
            If Excx > Excx2 Then
                Excx2 = Excx
                Excy2 = Excy
                Excx = Xcut(i + 1)
                Excy = Ycut(i + 1)
            End If
            Nummy = MyST.SurfaceR.GetUpperBound(0)
            If Not Excx = Excx2 Then
                For j = 0 To Nummy - 1
                    S1x = MyST.SurfaceR(j).X
                    S1y = MyST.SurfaceR(j).Y
                    S2x = MyST.SurfaceR(j + 1).X
                    S2y = MyST.SurfaceR(j + 1).Y
                    CutOK = LineSegmentsIntesect(S1x, S1y, S2x, S2y, Excx, Excy, Excx2, Excy2, Pchx, Pchy)
                    If CutOK Then
                        If Round(Pchx, 3) <> Round(Excx, 3) Then
                            If Round(Pchx, 3) <> Round(Excx2, 3) Then
                                Nummy = Nummy + 1
                                ReDim Preserve MyST.SurfaceR(Nummy)
                                For k = Nummy To j + 1 Step -1
                                    MyST.SurfaceR(k).X = MyST.SurfaceR(k - 1).X
                                    MyST.SurfaceR(k).Y = MyST.SurfaceR(k - 1).Y
                                Next
                                MyST.SurfaceR(j + 1).X = Pchx
                                MyST.SurfaceR(j + 1).Y = Pchy
                            End If
                        End If
                    End If
                Next
            End If
        Next

        ' Right-side duplicate removal, restarting after each removal.
        While 1
            Nummy = MyST.SurfaceR.GetUpperBound(0)
            For k = 0 To Nummy
                Nummy = MyST.SurfaceR.GetUpperBound(0)
                For NC = 1 To Nummy
                    If Not NC = k Then
                        If Round(MyST.SurfaceR(k).X, 3) = Round(MyST.SurfaceR(NC).X, 3) And Round(MyST.SurfaceR(k).Y, 3) = Round(MyST.SurfaceR(NC).Y, 3) Then
                            If NC < Nummy Then
                                For j = NC To Nummy - 1
                                    MyST.SurfaceR(j).X = MyST.SurfaceR(j + 1).X
                                    MyST.SurfaceR(j).Y = MyST.SurfaceR(j + 1).Y
                                Next
                            End If
                            ReDim Preserve MyST.SurfaceR(Nummy - 1)
                            GoTo Start_Duplicate_R

                        End If
                    End If
                Next
            Next
            Exit While
Start_Duplicate_R:
        End While

        ' Right-side vertex pass: adds cut vertices that lie above SurfaceR.
        For NC = 0 To CutNN

            Excx = Xcut(NC)
            Excy = Ycut(NC)
            Nummy = MyST.SurfaceR.GetUpperBound(0)
            For j = 0 To Nummy - 1
                S1x = MyST.SurfaceR(j).X
                S1y = MyST.SurfaceR(j).Y
                S2x = MyST.SurfaceR(j + 1).X
                S2y = MyST.SurfaceR(j + 1).Y
                If Excx > S1x And Excx < S2x Then
                    CCyy = Find_VALinBetweenX(Excx, S1x, S1y, S2x, S2y)
                    If CCyy < Excy Then
                        Nummy = Nummy + 1
                        ReDim Preserve MyST.SurfaceR(Nummy)
                        For k = Nummy To j + 1 Step -1

                            MyST.SurfaceR(k).X = MyST.SurfaceR(k - 1).X
                            MyST.SurfaceR(k).Y = MyST.SurfaceR(k - 1).Y

                        Next
                        MyST.SurfaceR(j + 1).X = Excx
                        MyST.SurfaceR(j + 1).Y = Excy
                        j = j + 1
                    End If
                End If
            Next j
        Next NC
        ' Right-side clamp: raises SurfaceR points inside the cut's X range onto the cut.
        For i = 0 To CutNN - 1
            Excx = Xcut(i)
            Excy = Ycut(i)
            Excx2 = Xcut(i + 1)
            Excy2 = Ycut(i + 1)
            If Excx > Excx2 Then
                Excx2 = Excx
                Excy2 = Excy
                Excx = Xcut(i + 1)
                Excy = Ycut(i + 1)
            End If
            If Not Excx = Excx2 Then
                Nummy = MyST.SurfaceR.GetUpperBound(0)
                For j = 0 To Nummy
                    S1x = MyST.SurfaceR(j).X
                    S1y = MyST.SurfaceR(j).Y
                    If Excx <= S1x And S1x <= Excx2 Then
                        CCyy = Find_VALinBetweenX(S1x, Excx, Excy, Excx2, Excy2)
                        If S1y < CCyy Then MyST.SurfaceR(j).Y = CCyy
                    End If
                Next
            Else

            End If
        Next
        Nummy = MyST.SurfaceL.GetUpperBound(0)
        For k = 0 To Nummy
            PcHBx = MyST.SurfaceL(k).X
            PcHBy = MyST.SurfaceL(k).Y
        Next
    End Sub

    ''' <summary>
    ''' For every stage, sets the last SurfaceL X to wall 0's X. It sets the first SurfaceR X to X +
    ''' W, adding PileOffset only when UsePileOffset is set and WallType is 0 or 3. It then erases
    ''' interior points lying past those pinned ends. Only MyW(0) is read; for example, X = 5, W =
    ''' 0.8, PileOffset = 0.2 with WallType 3 gives SurfaceR(0).X = 6.0.
    ''' </summary>
    Sub Recheck_StagePoints(ByRef MyST() As Stage, ByRef MyW() As Wall)
        Dim ii, j, Nummy As Integer
        Dim NumSt As Integer = MyST.GetUpperBound(0)
        For ii = 0 To NumSt
            Nummy = MyST(ii).SurfaceL.GetUpperBound(0)
            For j = 0 To NumSt
                MyST(ii).SurfaceL(Nummy).X = MyW(0).X
            Next
        Next
        For ii = 0 To NumSt
            Nummy = 0
            For j = 0 To NumSt
                If MyW(0).UsePileOffset Then
                    If MyW(0).WallType = 0 Or MyW(0).WallType = 3 Then
                        MyST(ii).SurfaceR(Nummy).X = MyW(0).X + MyW(0).W + MyW(0).PileOffset
                    Else
                        MyST(ii).SurfaceR(Nummy).X = MyW(0).X + MyW(0).W
                    End If
                Else
                    MyST(ii).SurfaceR(Nummy).X = MyW(0).X + MyW(0).W
                End If
            Next
        Next
        ' Interior left points (1 to last-1) whose X exceeds the wall X are erased one at a time.
        ' Each erase changes the array, so the scan restarts at the label with a fresh upper
        ' bound. Point 0 and the last point are never tested.
        For ii = 0 To NumSt
Loop_Fix_Left_1:
            Nummy = MyST(ii).SurfaceL.GetUpperBound(0)
            For j = 1 To Nummy - 1
                If MyST(ii).SurfaceL(j).X > MyW(0).X Then
                    Erase_SurfacePoint(MyST(ii), j, True)
                    GoTo Loop_Fix_Left_1
                End If
            Next
        Next
        For ii = 0 To NumSt
' Uses the same restart-after-erase scheme as the left loop.
Loop_Fix_Right_1:
            Nummy = MyST(ii).SurfaceR.GetUpperBound(0)
            ' Interior right points at or left of point 0 (X + W, plus the pile offset when it
            ' applies) are erased. Point 0 and the last point are kept.
            For j = 1 To Nummy - 1
                If MyST(ii).SurfaceR(j).X <= MyST(ii).SurfaceR(0).X Then

                    Erase_SurfacePoint(MyST(ii), j, False)
                    GoTo Loop_Fix_Right_1
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Same steps as Recheck_StagePoints, but for a single wall. PileOff records the offset only
    ''' when it was actually applied. The right-side erase therefore compares against the same X + W
    ''' + PileOff written into SurfaceR(0).
    ''' </summary>
    Sub Recheck_StagePoints_OneWall(ByRef MyST() As Stage, ByRef MyW As Wall)
        Dim ii, j, Nummy As Integer
        Dim PileOff As Double = 0
        Dim NumSt As Integer = MyST.GetUpperBound(0)
        For ii = 0 To NumSt
            Nummy = MyST(ii).SurfaceL.GetUpperBound(0)
            For j = 0 To NumSt
                MyST(ii).SurfaceL(Nummy).X = MyW.X
            Next
        Next
        For ii = 0 To NumSt
            Nummy = 0
            For j = 0 To NumSt
                If MyW.UsePileOffset Then
                    If MyW.WallType = 0 Or MyW.WallType = 3 Then
                        MyST(ii).SurfaceR(Nummy).X = MyW.X + MyW.W + MyW.PileOffset
                        PileOff = MyW.PileOffset
                    Else
                        MyST(ii).SurfaceR(Nummy).X = MyW.X + MyW.W
                    End If
                Else
                    MyST(ii).SurfaceR(Nummy).X = MyW.X + MyW.W
                End If
            Next
        Next
        For ii = 0 To NumSt
Loop_Fix_Left_1:
            Nummy = MyST(ii).SurfaceL.GetUpperBound(0)
            For j = 1 To Nummy - 1
                If MyST(ii).SurfaceL(j).X > MyW.X Then
                    Erase_SurfacePoint(MyST(ii), j, True)
                    GoTo Loop_Fix_Left_1
                End If
            Next
        Next
        For ii = 0 To NumSt
Loop_Fix_Right_1:
            Nummy = MyST(ii).SurfaceR.GetUpperBound(0)
            For j = 1 To Nummy - 1
                ' Equal X counts as well, so an interior point sitting at the wall's right face is
                ' also erased.
                If MyST(ii).SurfaceR(j).X <= MyW.X + MyW.W + PileOff Then

                    Erase_SurfacePoint(MyST(ii), j, False)
                    GoTo Loop_Fix_Right_1
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Places the support at wall 0's right face: X + W, plus PileOffset for WallType 0 or 3 with
    ''' UsePileOffset set. For types 1 and 3 with automatic length, Lfree becomes twice the
    ''' horizontal run from that face to the last SurfaceR point of stage 0. Example: X = 0, W = 1,
    ''' no offset and last right X = 11 give xdiff = 10 and Lfree = 20.
    ''' </summary>
    Sub Recheck_SupportCoord(ByRef MyW() As Wall, ByRef MySP As Support, ByRef MyST() As Stage, ByRef DS As DesignSection)
        Dim ii, jj, Nummy, j, NumConst As Integer
        Dim W1, WW, PileOffset As Double
        If MyW(0).UsePileOffset And (MyW(0).WallType = 0 Or MyW(0).WallType = 3) Then PileOffset = MyW(0).PileOffset
        ' These reads come before the Try, so a failure here, such as an empty SurfaceR, is not
        ' caught by it.
        NumConst = MyST(0).SurfaceR.GetUpperBound(0)
        WW = MyST(0).SurfaceR(NumConst).X
        Nummy = MyST.GetUpperBound(0)
        Dim xdiff As Double = WW - MyW(0).X - MyW(0).W - PileOffset

        ' Any exception inside is swallowed, for instance an index outside MyW or AutoLength. MySP
        ' then keeps whatever fields were set before the exception.
        Try
            ' Wall type 7 returns with the support left untouched.
            If MyW(0).WallType = 7 Then Exit Sub
            MySP.X = MyW(0).X + MyW(0).W + PileOffset
            For ii = 0 To Nummy
                ' Lfree is written when any stage's AutoLength flag is set. The value does not
                ' depend on ii, so repeated writes give the same number.
                If MySP.AutoLength(ii) Then
                    If MySP.Type = 0 Then 'Strut
                    ElseIf MySP.Type = 1 Then
                        MySP.Lfree = 2.0# * xdiff
                    ElseIf MySP.Type = 2 Then
                    ElseIf MySP.Type = 3 Then
                        MySP.Lfree = 2.0# * xdiff
                    ElseIf MySP.Type = 4 Then
                    ElseIf MySP.Type = 5 Then
                    End If
                End If

                ' A strut whose angle (in degrees) has a negative cosine is moved to the X of its
                ' WallIndex wall instead of the right face. Such angles lie strictly between 90
                ' and 270, for example 135, whose cosine is about -0.707.
                If MySP.Type = 0 Then 'Strut
                    If Not DS.UseRightWall Then
                        If Cos(MySP.Angle * PI / 180.0#) < 0 Then MySP.X = MyW(MySP.WallIndex).X
                    Else
                        ' With a right wall in use, the angle rule applies only when WallIndexEnd
                        ' is negative and differs from WallIndex. Any strut on wall 0 then takes
                        ' MyW(0).X whatever its angle.
                        If MySP.WallIndexEnd < 0 And Not MySP.WallIndex = MySP.WallIndexEnd Then
                            If Cos(MySP.Angle * PI / 180.0#) < 0 Then MySP.X = MyW(MySP.WallIndex).X
                        End If
                        If DS.UseRightWall Then If MySP.WallIndex = 0 Then MySP.X = MyW(0).X
                    End If
                End If



            Next ii
        Catch ex As Exception

        End Try

    End Sub

End Module
