' Builds slip-surface point lists for the slope-stability search as parallel arrays xs and ys,
' plus a narm array resized to the same length. The arrays are passed ByRef and rewritten in
' place. A slip comes either from a polyline (CS) clipped where it enters and leaves the ground,
' or from the lower half of a circle between its ground crossings, with points spaced close to
' SlopeSearch.DX. The wall routines then add points at wall faces and drop points strictly inside
' walls. InsertSurface_Points then passes the same arrays through the stage's surface lines, and
' narm is resized after each of these changes.
Option Strict Off
Option Explicit On

Imports NORNETO.ModBorings
Imports NORNETO.MOD_DesignSections

Partial Module MOD_SlopeStabl

    ''' <summary>
    ''' Resamples the polyline CS.PT into xs and ys using steps of about SS.DX, keeping only the
    ''' stretch below the ground profile Xground/Zground. When the polyline enters or leaves above
    ''' ground, that end is moved onto the ground crossing. Nothing is written, and the arrays stay
    ''' as they came in, if no CS point lies at or below ground.
    ''' </summary>
    Function GenerateCustomSurface(ByRef MyN As Integer, ByRef xs() As Double, ByRef ys() As Double, ByRef Xground() As Double, ByRef Zground() As Double, ByRef SS As SlopeSearch, ByRef DS As DesignSection, ByRef CS As SurfaceLine, ByRef DR_Side As Integer)
        Dim Iin As Integer, Iout As Integer, JdxL As Integer, Xin#, Yin#, Xout#, Yout#
        Dim i As Integer
        Dim ns As Integer, nsLast As Integer
        Dim iL As Integer, dx#, Sin#
        Dim n As Integer, j As Integer
        Dim DAt() As Double, Slope As Double
        ' n is the last index of CS.PT, so the polyline has n+1 vertices.
        n = CS.PT.GetUpperBound(0)
        ''''''''''''
        j = 0 : iL = n : JdxL = 1
        ' By default the vertices are scanned left to right by index. With DR_Side = 1 they are
        ' scanned from the last index down to 0, so the search for the first buried point starts
        ' at the other end.
        If DR_Side = 1 Then j = n : iL = 0 : JdxL = -1
        ReDim DAt(n)
        For i = 0 To n
            ' DAt(i) becomes the ground elevation at the vertex's x minus the vertex's y. Zero or
            ' positive means the vertex is on or under the ground, and negative means it is in the
            ' air.
            Find_VALatX(Xground, Zground, CS.PT(i).X, DAt(i), 0)
            DAt(i) = DAt(i) - CS.PT(i).Y
        Next i
        '''''''''''''''''''''''
        Iin = -1 : Iout = -1
        ' Iin is the first vertex in scan order that is on or below ground.
        For i = j To iL Step JdxL
            If DAt(i) >= 0 Then Iin = i : Exit For
        Next i
        ' If no later vertex rises above ground, the run of buried vertices ends at the far end of
        ' the scan.
        Iout = iL
        For i = Iin + JdxL To iL Step JdxL
            If DAt(i) < 0 Then Iout = i : Exit For
        Next i
        ' With no buried vertex, the function returns before touching xs or ys.
        If Iin < 0 Then Exit Function
        ' The swap leaves Iin <= Iout, so the segment loop below always walks indices upward
        ' whatever the scan direction was.
        If Iin > Iout Then SwapValues(Iin, Iout)
        ' ns = -1 marks the output arrays as not yet started. iL holds the output index where the
        ' next segment begins.
        Sin = SS.DX : ns = -1 : iL = 0
        If Iin > 0 Then
            i = Iin - 1
            ' A vertical entry segment is skipped because its slope would need a division by zero.
            If CS.PT(i + 1).X <> CS.PT(i).X Then
                Slope = (CS.PT(i + 1).Y - CS.PT(i).Y) / (CS.PT(i + 1).X - CS.PT(i).X)
                If Find_Line_SurfaceIntersection(CS.PT(i).X, CS.PT(i).Y, Slope, Xin, Yin, Xground, Zground, True) = True Then
                    ' Example: Xin = 1, PT(Iin).X = 7 and Sin = 2 give nsLast = CInt(3) = 3, so xs
                    ' = 1, 3, 5, 7. CInt rounds halves to even, and Max keeps at least one step.
                    iL = ns + 1 : nsLast = CInt((CS.PT(i + 1).X - Xin) / Sin)
                    nsLast = Math.Max(nsLast, 1) : ns = iL + nsLast
                    ReDim Preserve xs(ns), ys(ns)
                    ' New arrays replace whatever the caller passed, so the slip starts fresh at
                    ' the ground crossing (Xin, Yin).
                    xs = New Double(ns) {}
                    ys = New Double(ns) {}
                    xs(0) = Xin : ys(0) = Yin
                    For j = 1 To nsLast - 1
                        xs(j) = Xin + (((CS.PT(i + 1).X - Xin) * (j - iL)) / (ns - iL))
                        ys(j) = Yin + (((CS.PT(i + 1).Y - Yin) * (j - iL)) / (ns - iL))
                    Next j
                    xs(ns) = CS.PT(i + 1).X : ys(ns) = CS.PT(i + 1).Y
                    iL = ns
                End If
            End If
        End If
        ' Each non-vertical segment from Iin to Iout is split into nsLast equal steps. The
        ' segment's start point is the previous segment's end at index iL, so shared vertices are
        ' written once.
        For i = Iin To Iout - 1
            If CS.PT(i).X <> CS.PT(i + 1).X Then
                If ns = 0 Then iL = ns + 1
                ' Example: continuing from index iL = 3 at x = 7 to a vertex at x = 10 with Sin =
                ' 2 gives nsLast = CInt(1.5) = 2 and ns = 5, adding x = 8.5 and 10.
                nsLast = CInt((CS.PT(i + 1).X - CS.PT(i).X) / Sin)
                nsLast = Math.Max(nsLast, 1) : ns = iL + nsLast
                ReDim Preserve xs(ns), ys(ns)
                ' The start vertex is written only when no earlier point exists. Otherwise it is
                ' already in place as the previous end.
                If iL = 0 Then
                    xs(iL) = CS.PT(i).X : ys(iL) = CS.PT(i).Y
                End If
                For j = iL + 1 To ns - 1
                    xs(j) = CS.PT(i).X + (((CS.PT(i + 1).X - CS.PT(i).X) * (j - iL)) / (ns - iL))
                    ys(j) = CS.PT(i).Y + (((CS.PT(i + 1).Y - CS.PT(i).Y) * (j - iL)) / (ns - iL))
                Next j
                xs(ns) = CS.PT(i + 1).X : ys(ns) = CS.PT(i + 1).Y
                iL = ns
            End If
        Next i
        ' If the last vertex is in the air, the segment leading to it is intersected with the
        ' ground, and the slip is cut back to end at that crossing.
        If DAt(Iout) < 0 Then
            i = Iout - 1
            If CS.PT(i + 1).X <> CS.PT(i).X Then
                Slope = (CS.PT(i + 1).Y - CS.PT(i).Y) / (CS.PT(i + 1).X - CS.PT(i).X)
                If Find_Line_SurfaceIntersection(CS.PT(i).X, CS.PT(i).Y, Slope, Xin, Yin, Xground, Zground, False) = True Then
                    ' Walks back from the last written point to the first pair that straddles the
                    ' crossing x, relying on xs ascending. It then shortens both arrays to end at
                    ' that index and overwrites it with the crossing point.
                    For i = iL To 1 Step -1
                        If xs(i) >= Xin And xs(i - 1) < Xin Then
                            ReDim Preserve xs(i), ys(i)
                            xs(i) = Xin : ys(i) = Yin
                            Exit For
                        End If
                    Next i
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Builds a circular slip from the Stage surface. Its ends are found by SurfaceCircleInter, or
    ''' taken as the circle's extreme left or right point when the centre is at or below ground
    ''' there. It fills xs and ys along the lower arc and zeroes narm. It returns False if either
    ''' end cannot be found.
    ''' </summary>
    Function GenerateSimpleCircleSlip(ByRef MyN As Integer, ByRef xs() As Double, ByRef ys() As Double, ByRef narm() As Double, ByRef S As SlopeSearch, ByRef ST As Stage, ByVal Xc As Double, ByVal Yc As Double, ByVal R As Double, ByVal DR_Side As Integer, ByRef DS As DesignSection) As Boolean
        Dim i As Integer, nP As Integer
        Dim a1 As Double, a2 As Double, Xin As Double, Yin As Double
        Dim Xout As Double, Yout As Double, dx As Double
        Dim Xt As Double, Yt As Double, Xt1 As Double, Yt1 As Double
        Dim Xt2 As Double, Yt2 As Double
        Dim DoNOT_INCLUDE As Boolean
        Dim ErrMes As String = " " & vbNewLine
        Dim PI#, PI2#, Xd#, Xd2#, Yd# 'temps
        PI = Math.PI : PI2 = 2 * PI : GenerateSimpleCircleSlip = False
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Xd = Xc - R : Xd2 = Xc + R
        Yd = Y_SurfaceGeneral(MyN, Xd, DS)
        ' When the ground at the circle's leftmost x is at or above the centre height, the arc
        ' starts at that extreme point, at angle pi, rather than at a ground crossing.
        If Yc <= Yd Then
            a1 = PI : Xin = Xd : GenerateSimpleCircleSlip = True
        Else
            GenerateSimpleCircleSlip = SurfaceCircleInter(True, ST, Xc, Yc, R, Xin, Yin, a1)
            If GenerateSimpleCircleSlip = False Then
                ErrMes = ErrMes + "Left intersection point not found" & vbNewLine
                GoTo FinExit
            End If
        End If
        '''''''''''''''''''''''''''''
        Yd = Y_SurfaceGeneral(MyN, Xd2, DS)
        If Yc <= Yd Then
            a2 = PI2 : Xout = Xd2 : GenerateSimpleCircleSlip = True
        Else
            ' The right crossing is searched first with the False flag. If that fails, the search
            ' is repeated with True before giving up.
            GenerateSimpleCircleSlip = SurfaceCircleInter(False, ST, Xc, Yc, R, Xout, Yout, a2)
            If GenerateSimpleCircleSlip = False Then
                GenerateSimpleCircleSlip = SurfaceCircleInter(True, ST, Xc, Yc, R, Xout, Yout, a2)
                ''''''''''''''''
                If GenerateSimpleCircleSlip = True Then
                Else
                    ErrMes = ErrMes + "Right intersection point not found" & vbNewLine
                    GoTo FinExit
                End If
                ''''''''''
            End If
        End If
        '''''''''''
        nP = CInt((Xout - Xin) / S.DX) : nP = Math.Max(nP, 8)
        ' Example: Xin = 2, Xout = 18 and DX = 5 give CInt(3.2) = 3, which is raised to the
        ' minimum of 8, so dx = 2.
        dx = (Xout - Xin) / nP : ReDim xs(nP), ys(nP)
        ' Each y is on the lower half of the circle, Yc minus the square root of R² − (x − Xc)².
        xs(0) = Xin : ys(0) = -Math.Sqrt(R ^ 2 - ((xs(0) - Xc) ^ 2)) + Yc

        For i = 1 To nP : xs(i) = xs(i - 1) + dx
            ys(i) = -Math.Sqrt(R ^ 2 - ((xs(i) - Xc) ^ 2)) + Yc
        Next i
        ' narm gets one zero per slip point so it stays the same length as xs.
        nP = xs.GetUpperBound(0) : ReDim narm(nP)
        For i = 0 To nP
            narm(i) = 0
        Next

FinExit:
        Exit Function
    End Function

    ''' <summary>
    ''' Builds a circular slip against the ground polyline Xground/Zground. It collects, in order,
    ''' the points where the lower half of the circle meets the ground, and uses the first and last
    ''' of them as the slip ends. The arc between them is sampled, and both ends are set exactly on
    ''' the collected points. It returns False with fewer than two points.
    ''' </summary>
    Function GenerateSimpleCircleSlip(ByRef MyN As Integer, ByRef xs() As Double, ByRef ys() As Double, ByRef narm() As Double, ByRef S As SlopeSearch, ByVal Xc As Double, ByVal Yc As Double, ByVal R As Double, ByVal DR_Side As Integer, ByRef Xground() As Double, ByRef Zground() As Double, ByRef DS As DesignSection) As Boolean
        Dim XC1() As Double, ZC1() As Double, Joint() As Double
        Dim XCi() As Double, ZCi() As Double, JointI() As Double
        Dim j As Integer, iP As Integer, Jt As Integer, nP As Integer
        Dim Xin As Double, Yin As Double, Xout As Double, Yout As Double, dx As Double, Iest As Boolean
        Dim dx2 As Double, nP2 As Integer, j2 As Integer
        Dim DoNOT_INCLUDE As Boolean, YmaxI As Integer = -1
        Dim ErrMes As String = " " & vbNewLine
        Dim PI#, PI2#, Xd#, Yd# 'temps
        GenerateSimpleCircleSlip = False : PI = Math.PI : PI2 = 2 * PI
        ''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''''
        Dim Xsin#, Xsout#
        ' Xsin and Xsout are the circle's extreme x values, where the arc is at centre height Yc.
        Xd = Xc - R : Xsin = Xd : Xsout = Xc + R : Yd = Xc + R
        ' DR_Side <= 0 collects crossings scanning the ground segments left to right, and DR_Side
        ' > 0 scans right to left.
        If DR_Side <= 0 Then
            Yd = Y_SurfaceGeneral(MyN, Xsin, DS)
            ' Ground above the centre at the circle's leftmost x makes that extreme point (Xsin,
            ' Yc) the first collected end.
            If Yd > Yc Then
                YmaxI = 0 : ReDim Preserve XC1(YmaxI), ZC1(YmaxI), Joint(YmaxI)
                XC1(YmaxI) = Xsin : ZC1(YmaxI) = Yc : Joint(YmaxI) = PI
            End If
            '''''''''''''''''''''''''''''''''''''
            nP = Xground.GetUpperBound(0) : Jt = nP - 1
            For iP = 0 To Jt
                Iest = Circle_InterLine(Xground(iP), Zground(iP), Xground(iP + 1), Zground(iP + 1), Xc, Yc, R, XCi, ZCi, JointI, False)
                If Iest = True Then
                    ' Only the first crossing of a segment is checked. If it lies above Yc it is
                    ' on the upper half of the circle and is dropped. An emptied list means the
                    ' segment gives no usable crossing.
                    If ZCi(0) > Yc Then
                        Array_RemoveItem(ZCi, 0) : Array_RemoveItem(XCi, 0) : Array_RemoveItem(JointI, 0)
                        If XCi Is Nothing Then Iest = False
                    End If
                End If
                If Iest = True Then
                    ' j2 is the next free slot. All crossings of this segment are appended after
                    ' the points already collected.
                    nP = XCi.GetUpperBound(0) : j2 = YmaxI + 1
                    YmaxI = YmaxI + nP + 1
                    ReDim Preserve XC1(YmaxI), ZC1(YmaxI), Joint(YmaxI)
                    For j = 0 To nP
                        XC1(j2 + j) = XCi(j) : ZC1(j2 + j) = ZCi(j)
                        Joint(j2 + j) = JointI(j)
                    Next j
                    ' Scanning stops once exactly two points, indices 0 and 1, are held. For
                    ' example, (Xsin, Yc) plus the first lower-half crossing is enough for a slip.
                    If YmaxI = 1 Then GoTo FinLeft
                End If
            Next iP
            ' Ground above the centre at the circle's rightmost x adds (Xsout, Yc) as a closing
            ' point, with angle 0.
            Yd = Y_SurfaceGeneral(MyN, Xsout, DS)
            If Yd > Yc Then
                YmaxI = YmaxI + 1
                ReDim Preserve XC1(YmaxI), ZC1(YmaxI), Joint(YmaxI)
                XC1(YmaxI) = Xsout : ZC1(YmaxI) = Yc : Joint(YmaxI) = 0
            End If
            '''''''''''''''''''''''''''''''''''''
FinLeft:
            ' At least two collected points are needed to form a slip.
            If XC1 Is Nothing OrElse XC1.GetUpperBound(0) < 1 Then GoTo FinExit
            Xin = XC1(0) : Xout = XC1(XC1.GetUpperBound(0))
        End If
        If DR_Side > 0 Then
            Yd = Y_SurfaceGeneral(MyN, Xsin, DS)
            If Yd > Yc Then
                YmaxI = 0 : ReDim Preserve XC1(YmaxI), ZC1(YmaxI), Joint(YmaxI)
                XC1(YmaxI) = Xsin : ZC1(YmaxI) = Yc : Joint(YmaxI) = PI
            End If
            '''''''''''''''''''''''''''''''''''''
            nP = Xground.GetUpperBound(0) : Jt = nP - 1
            ' Scans ground segments from right to left, so points are collected in descending x.
            For iP = Jt To 0 Step -1 : Iest = False
                Iest = Circle_InterLine(Xground(iP), Zground(iP), Xground(iP + 1), Zground(iP + 1), Xc, Yc, R, XCi, ZCi, JointI, False)
                If Iest = True Then
                    If ZCi(0) > Yc Then
                        Array_RemoveItem(ZCi, 0) : Array_RemoveItem(XCi, 0) : Array_RemoveItem(JointI, 0)
                        If XCi Is Nothing Then Iest = False
                    End If
                End If
                If Iest = True Then
                    If XC1 Is Nothing Then
                    Else
                        j = XC1.GetUpperBound(0)
                        ' Adjacent segments meet at a shared vertex, so they can report the same
                        ' crossing. A crossing identical to the last collected point is skipped
                        ' instead of duplicated.
                        If XCi(0) = XC1(j) And ZCi(0) = ZC1(j) Then Continue For
                    End If

                    nP = XCi.GetUpperBound(0) : j2 = YmaxI + 1
                    YmaxI = YmaxI + nP + 1
                    ReDim Preserve XC1(YmaxI), ZC1(YmaxI), Joint(YmaxI)
                    For j = 0 To nP
                        XC1(j2 + j) = XCi(j) : ZC1(j2 + j) = ZCi(j)
                        Joint(j2 + j) = JointI(j)
                    Next j
                    If YmaxI = 1 Then GoTo FinRight
                End If
            Next iP
            Yd = Y_SurfaceGeneral(MyN, Xsout, DS)
            If Yd > Yc Then
                YmaxI = YmaxI + 1
                ReDim Preserve XC1(YmaxI), ZC1(YmaxI), Joint(YmaxI)
                XC1(YmaxI) = Xsout : ZC1(YmaxI) = Yc : Joint(YmaxI) = 0
            End If
            '''''''''''''''''''''''''''''''''''''
FinRight:
            If XC1 Is Nothing OrElse XC1.GetUpperBound(0) < 1 Then GoTo FinExit
            Xin = XC1(0) : Xout = XC1(XC1.GetUpperBound(0))
        End If
        If DR_Side > 0 Then
            If Xin > Xout Then
                ' Scanning right to left collects crossings in descending x. Swapping the first
                ' and last crossings restores Xin < Xout for the even spacing below.
                SwapValues(Xin, Xout) : SwapValues(ZC1(0), ZC1(ZC1.GetUpperBound(0))) : SwapValues(XC1(0), XC1(XC1.GetUpperBound(0)))
            End If
        End If

        '''''''''''
        nP = CInt((Xout - Xin) / S.DX) : nP = Math.Max(nP, 8) : nP = Math.Max(nP, S.nMIN)
        ' S.nMIN sets an extra lower bound on the number of steps, on top of the floor of 8.
        dx = (Xout - Xin) / nP : ReDim xs(nP), ys(nP)
        xs(0) = Xin : ys(0) = -Math.Sqrt(R ^ 2 - ((xs(0) - Xc) ^ 2)) + Yc
        ' Accumulated rounding in xs can push an end slightly past the circle, making the value
        ' under the square root negative and the y NaN. If the overshoot vanishes at three
        ' decimals, y is set to Yc.
        If Math.Abs(xs(0) - Xc) > R Then If Math.Round(Math.Abs(xs(0) - Xc), 3) = Math.Round(R, 3) Then ys(0) = Yc
        For j = 1 To nP : xs(j) = xs(j - 1) + dx
            ys(j) = -Math.Sqrt(R ^ 2 - ((xs(j) - Xc) ^ 2)) + Yc
        Next j
        If Math.Abs(xs(nP) - Xc) > R Then If Math.Round(Math.Abs(xs(nP) - Xc), 3) = Math.Round(R, 3) Then ys(nP) = Yc

        ' Both ends are snapped to the first and last collected crossings, so the slip starts and ends
        ' exactly on the ground line rather than on the computed arc value.
        nP = xs.GetUpperBound(0) : ys(0) = ZC1(0) : ys(nP) = ZC1(ZC1.GetUpperBound(0))
        xs(0) = XC1(0) : xs(nP) = XC1(XC1.GetUpperBound(0))
        ' narm is rebuilt with one zero per point, matching the final xs.
        ReDim narm(nP)
        For j = 0 To nP
            narm(j) = 0
        Next
        GenerateSimpleCircleSlip = True
FinExit:
        Exit Function
    End Function

    ''' <summary>
    ''' Adds slip points at both faces of every wall, except type 7, that lies wholly between the
    ''' slip's first and last x. Faces are rounded to three decimals, and a face already present in
    ''' xs is not added twice. The y of each new point comes from the circle, or from linear
    ''' interpolation when the new point lies in a wedge part or between non-arc neighbours. It
    ''' returns True if any wall qualifies.
    ''' </summary>
    Function InsertWall_PointsForWalls(ByRef xs() As Double, ByRef ys() As Double,
                                       ByRef narm() As Double,
                                       ByRef S As SlopeSearch,
                                       ByVal Xc As Double, ByVal Yc As Double,
                                       ByVal R As Double, ByVal DR_Side As Integer,
                                       ByRef DS As DesignSection, ByVal IsCircularB As Boolean,
                                       ByRef LeftWedgeExistsB As Boolean, ByRef RightWedgeExistsB As Boolean,
                                       ByRef XwedgeLB As Double, ByRef XwedgeRB As Double) As Boolean
        Dim i As Integer
        Dim ErrMes As String = " " & vbNewLine
        Dim Xin As Double = xs(0)
        Dim xPL As Integer = xs.GetUpperBound(0)
        Dim Xout As Double = xs(xPL)
        Dim IsIn(DS.MyWall.GetUpperBound(0)) As Boolean
        For i = 0 To DS.MyWall.GetUpperBound(0)
            ' Walls of type 7 are never given face points.
            If DS.MyWall(i).WallType <> 7 Then
                If DS.MyWall(i).X >= Xin And DS.MyWall(i).X + DS.MyWall(i).W <= Xout Then
                    IsIn(i) = True
                End If
            End If
        Next
        Dim Xa As Double, Xb As Double, iP As Integer, Xp As Double = 99999999,
            InsertL As Boolean, InsertR As Boolean, IdxL As Integer = -1, IdxR As Integer = -1

        For i = 0 To DS.MyWall.GetUpperBound(0)
            If IsIn(i) = True Then
                InsertWall_PointsForWalls = True
                ' Faces are rounded to three decimals so they compare equal to slip x values that
                ' differ only by tiny floating errors.
                Xa = Math.Round(DS.MyWall(i).X, 3) : Xb = Math.Round(DS.MyWall(i).X + DS.MyWall(i).W, 3)
                InsertL = True : InsertR = True
                IdxL = -1 : IdxR = -1
                For iP = 1 To xs.GetUpperBound(0)
                    If Math.Round(xs(iP), 3) = Xa Then InsertL = False
                    ' A matching right face is also snapped to the rounded value, so later
                    ' comparisons see exactly Xb.
                    If Math.Round(xs(iP), 3) = Math.Round(Xb, 3) Then InsertR = False : xs(iP) = Math.Round(Xb, 3)
                Next
                If InsertL = True Then
                    ' Array_InsertSequenceValue returns the index where Xa was placed in xs. ys is
                    ' then grown or shifted so both arrays stay aligned at that index.
                    IdxL = Array_InsertSequenceValue(xs, Xa)

                    If IdxL >= 0 Then
                        'must be equal
                        If (IdxL > ys.GetUpperBound(0)) Then
                            ReDim Preserve ys(IdxL)
                        End If
                        If IdxL = 0 Then Array_InsertPoint(ys, 0.0#, 0)
                        If IdxL > 0 And IdxL <= ys.GetUpperBound(0) Then Array_InsertPoint(ys, 0.0#, IdxL)
                        ' The new point first takes its y from the lower arc of the circle.
                        ys(IdxL) = -Math.Sqrt(R ^ 2 - ((xs(IdxL) - Xc) ^ 2)) + Yc
                        ' A face left of the left wedge limit, or right of the right wedge limit,
                        ' lies on a straight wedge part rather than the arc, so its y is
                        ' interpolated instead.
                        If LeftWedgeExistsB = True Then
                            If Xa < XwedgeLB Then GoTo FinArc
                        End If
                        If RightWedgeExistsB = True Then
                            If Xa > XwedgeRB Then GoTo FinArc
                        End If
                    End If
                    ' For a circular slip outside the wedges, the arc value is kept.
                    If IsCircularB = True Then GoTo Fin1
FinArc:
                    If IdxL >= 1 Then
                        Dim a1 As Double = System.Math.Sqrt(((xs(IdxL - 1) - Xc) ^ 2) + ((ys(IdxL - 1) - Yc) ^ 2))
                        Dim a2 As Double = System.Math.Sqrt(((xs(IdxL + 1) - Xc) ^ 2) + ((ys(IdxL + 1) - Yc) ^ 2))
                        ' If both neighbours are the same distance from the centre to three
                        ' decimals, they lie on one circle and the arc value stands. Otherwise y
                        ' is interpolated linearly between the neighbours at the new x.
                        If Math.Round(a1, 3) = Math.Round(a2, 3) Then GoTo Fin1
                        ys(IdxL) = Find_VALinBetweenX(xs(IdxL), xs(IdxL - 1), ys(IdxL - 1), xs(IdxL + 1), ys(IdxL + 1))
                    End If
                End If
Fin1:
                If InsertR = True Then
                    ' The right face is handled exactly like the left face, using its own wedge
                    ' and arc tests.
                    IdxR = Array_InsertSequenceValue(xs, Xb)

                    If IdxR >= 0 Then
                        'must be equal
                        If (IdxR > ys.GetUpperBound(0)) Then
                            ReDim Preserve ys(IdxR)
                        End If
                        If IdxR = 0 Then Array_InsertPoint(ys, 0.0#, 0)
                        If IdxR > 0 And IdxR <= ys.GetUpperBound(0) Then Array_InsertPoint(ys, 0.0#, IdxR)
                        ys(IdxR) = -Math.Sqrt(R ^ 2 - ((xs(IdxR) - Xc) ^ 2)) + Yc
                        If LeftWedgeExistsB = True Then
                            If Xb < XwedgeLB Then GoTo FinArc1
                        End If
                        If RightWedgeExistsB = True Then
                            If Xb > XwedgeRB Then GoTo FinArc1
                        End If
                    End If
                    If IsCircularB = True Then GoTo Fin2
FinArc1:
                    If IdxR >= 1 Then
                        Dim a1 As Double = System.Math.Sqrt(((xs(IdxR - 1) - Xc) ^ 2) + ((ys(IdxR - 1) - Yc) ^ 2))
                        Dim a2 As Double = System.Math.Sqrt(((xs(IdxR + 1) - Xc) ^ 2) + ((ys(IdxR + 1) - Yc) ^ 2))
                        If Math.Round(a1, 3) = Math.Round(a2, 3) Then Continue For
                        ys(IdxR) = Find_VALinBetweenX(xs(IdxR), xs(IdxR - 1), ys(IdxR - 1), xs(IdxR + 1), ys(IdxR + 1))
                    End If
                End If
                ' Continue For moves on to the next wall, and Fin2 is reached only through the
                ' circular-slip jump.
                Continue For
Fin2:
            End If
        Next
        ' Points may have been added, so narm is resized and zeroed to match xs.
        xPL = xs.GetUpperBound(0)
        ReDim Preserve narm(xPL)
        For i = 0 To xPL
            narm(i) = 0
        Next
FinExit:
        Exit Function
    End Function

    ''' <summary>
    ''' Removes every slip point lying strictly inside the x range of any wall, except type 7, that
    ''' is wholly within the slip. Points exactly on a wall face, and the slip's first and last
    ''' points, are kept.
    ''' </summary>
    Function RemoveWall_PointsWithinWalls(ByRef xs() As Double, ByRef ys() As Double,
                                       ByRef narm() As Double,
                                       ByRef S As SlopeSearch,
                                       ByVal Xc As Double, ByVal Yc As Double,
                                       ByVal R As Double, ByVal DR_Side As Integer,
                                       ByRef DS As DesignSection, ByVal IsCircularB As Boolean,
                                       ByRef LeftWedgeExistsB As Boolean, ByRef RightWedgeExistsB As Boolean,
                                       ByRef XwedgeLB As Double, ByRef XwedgeRB As Double) As Boolean
        Dim i As Integer
        Dim ErrMes As String = " " & vbNewLine
        Dim Xin As Double = xs(0)
        Dim Xout As Double = xs(xs.GetUpperBound(0))
        Dim IsIn(DS.MyWall.GetUpperBound(0)) As Boolean
        For i = 0 To DS.MyWall.GetUpperBound(0)
            If DS.MyWall(i).WallType <> 7 Then
                If DS.MyWall(i).X >= Xin And DS.MyWall(i).X + DS.MyWall(i).W <= Xout Then
                    IsIn(i) = True
                End If
            End If
        Next
        Dim iP As Integer, xPL As Integer
        For i = 0 To DS.MyWall.GetUpperBound(0)
' After each removal the indices shift, so the scan of the same wall restarts from the new last
' interior point.
RestartWall:
            xPL = xs.GetUpperBound(0)
            If IsIn(i) = True Then
                For iP = xPL - 1 To 1 Step -1
                    If xs(iP) > DS.MyWall(i).X And xs(iP) < DS.MyWall(i).X + DS.MyWall(i).W Then
                        Array_RemoveItem(xs, iP)
                        Array_RemoveItem(ys, iP)
                        GoTo RestartWall
                    End If
                Next
            End If
        Next

        xPL = xs.GetUpperBound(0)
        ' narm is resized to the new point count, and ReDim Preserve keeps the values of the
        ' points that remain.
        ReDim Preserve narm(xPL)
FinExit:
        Exit Function
    End Function

    ''' <summary>
    ''' Passes the slip through the current stage's left and right surface lines, and also through
    ''' the right-wall stage's right surface when DS.UseRightWall is set. Each call works on the
    ''' same xs and ys, so the updated slip feeds into the next call.
    ''' </summary>
    Function InsertSurface_Points(ByRef xs() As Double, ByRef ys() As Double,
                                       ByRef narm() As Double,
                                       ByRef S As SlopeSearch,
                                       ByVal Xc As Double, ByVal Yc As Double,
                                       ByVal R As Double, ByVal DR_Side As Integer,
                                       ByRef DS As DesignSection, ByVal IsCircularB As Boolean,
                                       ByRef LeftWedgeExistsB As Boolean, ByRef RightWedgeExistsB As Boolean,
                                       ByRef XwedgeLB As Double, ByRef XwedgeRB As Double,
                                       ByRef MyN As Double) As Boolean
        Dim Xp As Double, Xn As Double, Xin As Double, Xout As Double, iP As Integer
        Dim ErrMes As String = " " & vbNewLine
        Xin = xs(0)
        iP = xs.GetUpperBound(0)
        Xout = xs(iP)
        ' MyN is a Double used as the stage index, which Option Strict Off allows through implicit
        ' conversion.
        InsertSurface_PointsPT(xs, ys, narm, S, Xc, Yc, R, DR_Side, DS,
                               IsCircularB,
                                       LeftWedgeExistsB, RightWedgeExistsB,
                                       XwedgeLB, XwedgeRB,
                                       DS.Stages(MyN).SurfaceL, False, False)
        InsertSurface_PointsPT(xs, ys, narm, S, Xc, Yc, R, DR_Side, DS,
                               IsCircularB,
                                       LeftWedgeExistsB, RightWedgeExistsB,
                                       XwedgeLB, XwedgeRB,
                                       DS.Stages(MyN).SurfaceR, False, False)
        If DS.UseRightWall = True Then
            InsertSurface_PointsPT(xs, ys, narm, S, Xc, Yc, R, DR_Side, DS,
                               IsCircularB,
                                       LeftWedgeExistsB, RightWedgeExistsB,
                                       XwedgeLB, XwedgeRB,
                                       DS.StagesR(MyN).SurfaceR, False, False)
        End If
        iP = xs.GetUpperBound(0)
        ' After all surface passes, narm is resized to match the final number of slip points.
        ReDim Preserve narm(iP)
    End Function
End Module
