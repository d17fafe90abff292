' Builds slip-surface polylines for a slope stability search and adjusts them: a circular arc that
' may end in straight wedge legs, a straight block base with optional wedge legs, a tension-crack
' trim and a polyline height lookup. The generators find where the arc or base meets the ground
' and lay evenly spaced points along each leg and arc part. They return the points through the
' ByRef xs/ys arrays, and the circular ones also fill narm with each segment's normal-arm offset
' from the circle center. End angles are given in degrees and turned into polar angles about the
' center, and DR_Side = -1 or 1 swaps which of the active and passive angles applies to the left
' and right ends. TensionCrack_AdjustSurface works on a surface that has already been built and
' shortens one end of it in place.
Partial Module MOD_SlopeStabl

#Region "Methods: Geometry Generation"

    ''' <summary>
    ''' Returns True once both arc end points are found; every failure jumps to TheEnd with False
    ''' before xs, ys or narm are resized. End points lie on the lower half of the circle, the left
    ''' at polar angle π + angle and the right at 2π − angle: with A_act = 45 and DR_Side = -1 the
    ''' left point is at 225°, i.e. (Xc − 0.707R, Yc − 0.707R). The arc is split around the wall
    ''' MyW, whose faces MyW.X and MyW.X + MyW.W bound a single segment.
    ''' </summary>
    Public Function GenerateWedgeCircleSlip(ByRef MyN As Integer, ByRef xs() As Double, ByRef ys() As Double, ByRef narm() As Double, ByRef S As SlopeSearch, ByRef ST As Stage, ByVal Xc As Double, ByVal Yc As Double, ByVal R As Double, ByVal DR_Side As Integer, ByRef MyW As Wall) As Boolean
        'DR_Side as Integer when -1 is Active, DR_Side as Integer when 1 is Passive
        '****************************************************************************************
        'Generation of Active Side for Wedge-Circle Slip Surface
        '****************************************************************************************
        Dim i As Integer, j1 As Integer, j2 As Integer
        Dim A0 As Double, A1 As Double, Aact As Double, Apas As Double, tmpX As Double, tmpY As Double, xact1 As Double, yact1 As Double, xact2 As Double, yact2 As Double, xpas1 As Double, ypas1 As Double, xpas2 As Double, ypas2 As Double, tmp_slope As Double
        Dim xis1 As Double, yis1 As Double, xis2 As Double, yis2 As Double, Ytmp As Double, xTRIAL As Double, dxWedge As Double, dxLoad As Double
        Dim Fmode As Boolean = 0, myLine As String = " " & vbCrLf
        Dim LeftLine As Boolean = False
        Dim RightLine As Boolean = False
        Dim XisL As Double, XisR As Double, AisL As Double, AisR As Double, YisL As Double, YisR As Double
        ' For DR_Side = -1 the left end uses A_act and the right end A_pas; for DR_Side = 1 the
        ' two angles swap sides, and the Include flags that enable each end swap with them.
        If DR_Side = -1 Then
            If S.IncludeAct = True Then
                Aact = Math.PI + S.A_act * Math.PI / 180.0#
                xact1 = Xc + R * Math.Cos(Aact)
                yact1 = Yc + R * Math.Sin(Aact)
            End If
            If S.IncludePas = True Then
                Apas = 2 * Math.PI - S.A_pas * Math.PI / 180.0#
                xpas1 = Xc + R * Math.Cos(Apas)
                ypas1 = Yc + R * Math.Sin(Apas)
            End If
        End If
        If DR_Side = 1 Then
            If S.IncludePas = True Then
                Aact = Math.PI + S.A_pas * Math.PI / 180.0#
                xact1 = Xc + R * Math.Cos(Aact)
                yact1 = Yc + R * Math.Sin(Aact)
            End If
            If S.IncludeAct = True Then
                Apas = 2 * Math.PI - S.A_act * Math.PI / 180.0#
                xpas1 = Xc + R * Math.Cos(Apas)
                ypas1 = Yc + R * Math.Sin(Apas)
            End If
        End If

        ' Without a wedge at the left end, the left end point is the plain circle–ground crossing
        ' from SurfaceCircleInter, and A0 receives its angle.
        If DR_Side = -1 Then
            If S.IncludeAct = True Then GoTo CheckActiveWedge
        Else
            If S.IncludePas = True Then GoTo CheckActiveWedge
        End If
        Fmode = SurfaceCircleInter(True, ST, Xc, Yc, R, xis1, yis1, A0)
        If Fmode = False Then
            myLine += "Left intersection point not found" & vbCrLf
            GoTo TheEnd
        End If
        GoTo CheckPassiveWedge

CheckActiveWedge:
        'First Take the left intersection point
        Ytmp = Y_Surface(MyN, xact1, ST, MyW)
        ' The wedge is used only when the point on the circle at the wedge angle lies at or below
        ' the ground; the leg then runs from that point along the tangent until it meets the
        ' ground. If the point is above ground, the circle leaves the ground first, so the plain
        ' crossing is used and LeftLine stays False.
        If yact1 <= Ytmp Then
            A0 = Aact
            xis1 = xact1
            yis1 = yact1
            Fmode = 1
            ' Adding 90° to the radius angle gives the tangent direction: at Aact = 225° the slope
            ' is tan(315°) = −1, so the leg rises to the left at 45°.
            tmp_slope = Math.Tan(Aact + 90.0# * Math.PI / 180.0#)
            LeftLine = Find_Line_StageIntersection(True, xis1, yis1, tmp_slope, ST, XisL, YisL)
            If LeftLine = False Then
                myLine += ("Left intersection wedge point not found" & vbCrLf)
                Fmode = False
                GoTo TheEnd
            End If
        Else
            Fmode = SurfaceCircleInter(True, ST, Xc, Yc, R, xis1, yis1, A0)
            If Fmode = 0 Then
                myLine += ("Left intersection point not found" & vbCrLf)
                GoTo TheEnd
            End If
        End If
CheckPassiveWedge:
        'Find the Right Line Intersection point
        If DR_Side = -1 Then
            ' The right end makes the same choice as the left, with DR_Side deciding whether
            ' IncludeAct or IncludePas enables it.
            If S.IncludePas = True Then GoTo CheckRoofModeWedge
        Else
            If S.IncludeAct = True Then GoTo CheckRoofModeWedge
        End If
        Fmode = SurfaceCircleInter(False, ST, Xc, Yc, R, xis2, yis2, A1)
        If Fmode = 0 Then
            myLine += ("Right intersection point not found" & vbCrLf)
            GoTo TheEnd
        End If
        GoTo CreateLeftPart

CheckRoofModeWedge:
        'First Take the right intersection point
        Ytmp = Y_Surface(MyN, xpas1, ST, MyW)
        If ypas1 <= Ytmp Then
            A1 = Apas
            xis2 = xpas1
            yis2 = ypas1
            Fmode = 1
            ' Subtracting 270° from the radius angle also gives the tangent: at Apas = 315° the
            ' slope is tan(45°) = 1, so the right leg rises to the right.
            tmp_slope = Math.Tan(Apas - 270.0# * Math.PI / 180.0#)
            RightLine = Find_Line_StageIntersection(False, xis2, yis2, tmp_slope, ST, XisR, YisR)
            If RightLine = False Then
                myLine += ("Right intersection wedge point not found" & vbCrLf)
                Fmode = False
                GoTo TheEnd
            End If
        Else
            Fmode = SurfaceCircleInter(False, ST, Xc, Yc, R, xis2, yis2, A1)
            If Fmode = 0 Then
                myLine += ("Right intersection point not found" & vbCrLf)
                GoTo TheEnd
            End If
        End If

CreateLeftPart:
        Dim JwSs As Integer = 0
        Dim JLsw As Integer = 0
        If LeftLine = True Then
            ' Each leg is split into Int(length / DX) segments, never fewer than 4: a leg of 3.0
            ' with DX = 0.5 gives 6 segments of 0.5, while a leg of 1.0 gives Int(2) = 2, which is
            ' raised to 4 segments of 0.25.
            JwSs = Math.Max(Int((xis1 - XisL) / S.DX), 4)
            dxWedge = (xis1 - XisL) / JwSs
        End If
        If RightLine = True Then
            JLsw = Math.Max(Int((XisR - xis2) / S.DX), 4)
            dxLoad = (XisR - xis2) / JLsw
        End If
CreateRLsSurface:
        'Compute Dx for the Surface Piecewise Linear
        Dim JrwSs As Integer
        Dim JLrsw As Integer
        ' The arc is split into a part from xis1 to the wall's left face and a part from its right
        ' face to xis2, each with at least 5 segments.
        JrwSs = Math.Max(Int((MyW.X - xis1) / S.DX), 5)
        JLrsw = Math.Max(Int((xis2 - (MyW.X + MyW.W)) / S.DX), 5)

        ' When the two counts sum to less than S.nX, they are reset so that their sum is exactly
        ' S.nX: with nX = 30 and both counts 5, JrwSs becomes Int(30 / 5) = 6 and JLrsw becomes
        ' 24.
        If JrwSs + JLrsw < S.nX Then
            JrwSs = Int(S.nX / JrwSs)
            JLrsw = S.nX - JrwSs
        End If

        Dim dxARMsurface As Double, dxRRMsurface As Double
        dxARMsurface = (MyW.X - xis1) / JrwSs
        dxRRMsurface = (xis2 - (MyW.X + MyW.W)) / JLrsw
        ' Point layout: indices 0..JwSs hold the left leg, JwSs..JwSs+JrwSs the arc up to the
        ' wall, JwSs+JrwSs+1 the wall's right face, the following JLrsw points the arc beyond the
        ' wall, and the rest the right leg. A leg that doesn't exist has a count of 0, so the arc
        ' then starts at index 0.
        ReDim xs(JwSs + JrwSs + JLrsw + JLsw + 1)
        ReDim ys(JwSs + JrwSs + JLrsw + JLsw + 1)
        If LeftLine = True Then
            'Set the first point equal to left intersection
            xs(0) = XisL
            ys(0) = YisL
            tmp_slope = Math.Tan(Aact + 90.0# * Math.PI / 180.0#)
            For i = 1 To JwSs
                xs(i) = xs(0) + i * dxWedge
                ys(i) = ys(0) + tmp_slope * (xs(i) - xs(0))
            Next i
        End If
        ' Index JwSs is set exactly to the arc start, which joins the leg's last point to the arc;
        ' y comes from the lower half of the circle, y = Yc − √(R² − (x − Xc)²).
        xs(JwSs) = xis1
        ys(JwSs) = -Math.Sqrt(R ^ 2 - (xs(JwSs) - Xc) ^ 2) + Yc
        For i = JwSs + 1 To JwSs + JrwSs
            xs(i) = xs(i - 1) + dxARMsurface
            ys(i) = -Math.Sqrt(R ^ 2 - (xs(i) - Xc) ^ 2) + Yc
        Next i
        xs(JwSs + JrwSs + 1) = MyW.X + MyW.W
        ys(JwSs + JrwSs + 1) = -Math.Sqrt(R ^ 2 - (xs(JwSs + JrwSs + 1) - Xc) ^ 2) + Yc
        'Fill in the remaining values
        For i = JwSs + JrwSs + 2 To JwSs + JrwSs + JLrsw + 1
            xs(i) = xs(i - 1) + dxRRMsurface
            ' Math.Abs keeps the root real when accumulated steps push x just beyond Xc ± R.
            ys(i) = -Math.Sqrt(Math.Abs(R ^ 2 - (xs(i) - Xc) ^ 2)) + Yc
        Next i

        If RightLine = True Then
            ' j2 is the last arc index; it is reset exactly to the right end point so that the
            ' right leg starts on the arc.
            j2 = JwSs + JrwSs + JLrsw + 1
            xs(j2) = xis2
            ys(j2) = yis2
            tmp_slope = Math.Tan(Apas - 270.0# * Math.PI / 180.0#)
            For i = j2 + 1 To j2 + JLsw
                xs(i) = xs(j2) + (i - j2) * dxLoad
                ys(i) = ys(j2) + tmp_slope * (xs(i) - xs(j2))
            Next i
        End If

'ASSIGN NORMALS
        ReDim narm(JwSs + JrwSs + JLrsw + JLsw)
        If LeftLine = True Then
            'Assign Normal Arm
            For i = 0 To JwSs - 1
                ' tmp_slope is the slope of the normal, −dx/dy. For a vertical segment it is 0 and
                ' the normal never reaches Yc, so the midpoint's own offset is used. For a
                ' horizontal segment the Double division yields an infinity, the quotient below
                ' becomes 0, and the same offset results.
                tmp_slope = (-(xs(i + 1) - xs(i)) / (ys(i + 1) - ys(i)))
                tmpX = (xs(i) + xs(i + 1)) / 2
                tmpY = (ys(i) + ys(i + 1)) / 2
                If tmp_slope <> 0 Then
                    ' Example: a normal with slope 2 through midpoint (1, 0) reaches Yc = 4 at x =
                    ' 1 + 4/2 = 3, so with Xc = 5 the arm is 2.
                    xTRIAL = (Yc - tmpY) / tmp_slope + tmpX
                    narm(i) = Xc - xTRIAL
                Else
                    narm(i) = Xc - tmpX
                End If
            Next
        End If
        For i = JwSs To JwSs + JrwSs + JLrsw - 1
            narm(i) = 0
        Next i

        If RightLine = True Then
            For i = JwSs + JrwSs + JLrsw To JwSs + JrwSs + JLrsw + JLsw
                tmp_slope = (-(xs(i + 1) - xs(i)) / (ys(i + 1) - ys(i)))
                tmpX = (xs(i) + xs(i + 1)) / 2
                tmpY = (ys(i) + ys(i + 1)) / 2
                If tmp_slope <> 0 Then
                    xTRIAL = (Yc - tmpY) / tmp_slope + tmpX
                    narm(i) = Xc - xTRIAL
                Else
                    narm(i) = Xc - tmpX
                End If
            Next i
        End If
' Every path ends here; Fmode is True only when both end points were found.
TheEnd:
        Return Fmode
    End Function
    ''' <summary>
    ''' Works like GenerateWedgeCircleSlip, but the circle meets a ground polyline given by
    ''' Xground/Zground, the arc has no wall split, and the angles come from ActAngle and PasAngle.
    ''' Callers get back whether each wedge exists and the x of each arc end in XwedgeLB and
    ''' XwedgeRB. Returns False when the circle crosses the ground fewer than twice or a left leg
    ''' can't reach the ground.
    ''' </summary>
    Public Function GenerateWedgeCircleSlipNEW(ByRef MyN As Integer, ByRef xs() As Double, ByRef ys() As Double, ByRef narm() As Double, ByRef S As SlopeSearch, ByVal Xc As Double, ByVal Yc As Double, ByVal R As Double, ByVal DR_Side As Integer, ByRef Xground() As Double, ByRef Zground() As Double,
                                     ByRef DS As DesignSection, ByRef ActAngle As Double, ByRef PasAngle As Double, ByRef LeftWedgeExists As Boolean, ByRef RightWedgeExists As Boolean, ByRef XwedgeLB As Double, ByRef XwedgeRB As Double) As Boolean
        'DR_Side as Integer when -1 is Active, DR_Side as Integer when 1 is Passive
        '****************************************************************************************
        'Generation of Active Side for Wedge-Circle Slip Surface
        '****************************************************************************************
        Dim Ltrial() As Double, L() As Double, Z() As Double, xR() As Double, yR() As Double, ZR() As Double
        Dim i As Integer, ii As Integer, j As Integer, Npoints As Integer, JbothSs As Integer, ERPj As Integer, ARMj As Integer, xwsLen As Integer, usLen As Integer, Leftj As Integer, Rightj As Integer, iL As Integer, nLmax As Integer
        Dim A0 As Double, A1 As Double, Aact As Double, Apas As Double, tmpX As Double, tmpY As Double, xact1 As Double, yact1 As Double, xact2 As Double, yact2 As Double, xpas1 As Double, ypas1 As Double, xpas2 As Double, ypas2 As Double, tmp_slope As Double
        Dim Fmode As Boolean = 0, myLine As String = " " & vbCrLf
        Dim dxact As Double, dypas As Double, yact As Double
        Dim xis1 As Double, yis1 As Double, xis2 As Double, yis2 As Double, xTRIAL As Double
        LeftWedgeExists = False
        RightWedgeExists = False
        Dim WasLeftIntersected As Boolean = True
        If DR_Side = 1 Then
            WasLeftIntersected = False
        End If
        ' The search side is passed as a flag: True for DR_Side −1 and False otherwise.
        Fmode = SurfaceCircleInterNew(WasLeftIntersected, Xc, Yc, R, xR, yR, ZR, Xground, Zground)

        If Fmode = True Then
            ' At least two crossings (upper bound ≥ 1) are needed, and their polar angles are
            ' recomputed with FindAnglefromX.
            Dim tmp As Integer = xR.GetUpperBound(0)
            If tmp < 1 Then
                Fmode = False
                GoTo TheEnd
            End If
            ZR(0) = FindAnglefromX(xR(0), yR(0), Xc, Yc)
            ZR(1) = FindAnglefromX(xR(1), yR(1), Xc, Yc)
        Else
            GoTo TheEnd
        End If
        Dim XisL As Double, XisR As Double, AisL As Double, AisR As Double, YisL As Double, YisR As Double
        Dim Ytmp As Double

        ' The crossings give the default arc ends: for DR_Side −1 crossing 0 is the left end and
        ' crossing 1 the right, and for DR_Side 1 they swap. An enabled wedge then computes a
        ' trial point at the wedge angle, which is adopted only if it lies below ground.
        If DR_Side = -1 Then
            xact1 = xR(0) : yact1 = yR(0) : AisL = ZR(0)
            xis1 = xact1 : yis1 = yact1
            xpas1 = xR(1) : ypas1 = yR(1) : AisR = ZR(1)
            xis2 = xpas1 : yis2 = ypas1
            If S.IncludeAct = True Then
                AisL = Math.PI + ActAngle * Math.PI / 180.0#
                xact1 = Xc + R * Math.Cos(AisL) : yact1 = Yc + R * Math.Sin(AisL)
            End If
            If S.IncludePas = True Then
                AisR = 2 * Math.PI - PasAngle * Math.PI / 180.0#
                xpas1 = Xc + R * Math.Cos(AisR) : ypas1 = Yc + R * Math.Sin(AisR)
            End If
        End If

        If DR_Side = 1 Then
            xact1 = xR(1) : yact1 = yR(1) : AisL = ZR(1)
            xis1 = xact1 : yis1 = yact1
            xpas1 = xR(0) : ypas1 = yR(0) : AisR = ZR(0)
            xis2 = xpas1 : yis2 = ypas1
            If S.IncludePas = True Then
                AisL = 1.0 * Math.PI + PasAngle * Math.PI / 180.0#
                xact1 = Xc + R * Math.Cos(AisL) : yact1 = Yc + R * Math.Sin(AisL)
            End If
            If S.IncludeAct = True Then
                AisR = 2 * Math.PI - ActAngle * Math.PI / 180.0#
                xpas1 = Xc + R * Math.Cos(AisR) : ypas1 = Yc + R * Math.Sin(AisR)
            End If

        End If

        If DR_Side = -1 Then
            If S.IncludeAct = True Then GoTo CheckActiveWedge
        Else
            If S.IncludePas = True Then GoTo CheckActiveWedge
        End If
        GoTo CheckPassiveWedge

CheckActiveWedge:
        'First Take the left intersection point
        Ytmp = Y_SurfaceGeneral(MyN, xact1, DS)
        ' If the trial point lies above ground, the crossing chosen above stays the left end and
        ' LeftWedgeExists stays False.
        If yact1 <= Ytmp Then
            A0 = AisL
            xis1 = xact1
            yis1 = yact1
            Fmode = True
            tmp_slope = Math.Tan(AisL + 90.0# * Math.PI / 180.0#)
            LeftWedgeExists = Find_Line_SurfaceIntersection(xis1, yis1, tmp_slope, XisL, YisL, Xground, Zground, True)
            If LeftWedgeExists = False Then
                myLine += "Left intersection wedge point not found" & vbCrLf
                Fmode = False
                GoTo TheEnd
            End If
        End If

CheckPassiveWedge:
        'Find the Right Line Intersection point
        If DR_Side = -1 Then
            If S.IncludePas = True Then GoTo CheckRoofModeWedge
        Else
            If S.IncludeAct = True Then GoTo CheckRoofModeWedge
        End If
        GoTo AAA1

CheckRoofModeWedge:
        'First Take the right intersection point
        Ytmp = Y_SurfaceGeneral(MyN, xpas1, DS)
        If ypas1 <= Ytmp Then
            A1 = AisR
            xis2 = xpas1
            yis2 = ypas1
            Fmode = True
            tmp_slope = Math.Tan(AisR - 270.0# * Math.PI / 180.0#)
            RightWedgeExists = Find_Line_SurfaceIntersection(xis2, yis2, tmp_slope, XisR, YisR, Xground, Zground, False)
            ' Unlike the left side, a missing ground crossing here only leaves RightWedgeExists
            ' False: Fmode keeps its value and the arc still ends at the tangent point.
            If RightWedgeExists = False Then
                myLine += "Right intersection wedge point not found" & vbCrLf
            End If
        End If

AAA1:
        ' The wedge bounds are the arc's end x values, which are the tangent points wherever legs
        ' were tried.
        XwedgeLB = xis1
        XwedgeRB = xis2

        Dim JwSs As Integer = 0
        Dim JLsw As Integer = 0

        Dim bwedgee1 As Integer
        Dim bwedger1 As Integer

        ' bwedgee1 and bwedger1 are 1 when the matching leg exists and otherwise keep the Integer
        ' default of 0; leg counts follow the same floor-with-minimum-4 rule as the older routine.
        If LeftWedgeExists = True Then
            bwedgee1 = 1
            JwSs = Math.Max(Int((xis1 - XisL) / S.DX), 4)
            dxact = (xis1 - XisL) / JwSs
        End If
        If RightWedgeExists = True Then
            bwedger1 = 1
            JLsw = Math.Max(Int((XisR - xis2) / S.DX), 4)
            dypas = (XisR - xis2) / JLsw
        End If

        Dim NextIndex As Integer = bwedger1

        Dim JleftSurface As Integer
        If xis1 < xis2 Then
            ' Assigning the Double quotient to an Integer rounds it: a span of 10 with DX = 0.75
            ' gives 13.33 → 13 segments, with yact = 10/13 ≈ 0.769 as the x step. When xis1 ≥
            ' xis2, both values stay 0 and no arc points are laid.
            JleftSurface = Math.Max((xis2 - xis1) / S.DX, 3)
            yact = (xis2 - xis1) / JleftSurface
        End If
CreateRLsSurface:
        ' NextIndex = bwedger1 adds one more slot when a right leg exists.
        ReDim xs(JwSs + JleftSurface + JLsw + NextIndex)
        ReDim ys(JwSs + JleftSurface + JLsw + NextIndex)

        If LeftWedgeExists = True Then

            'Set the first point equal to left intersection
            xs(0) = XisL
            ys(0) = YisL
            tmp_slope = Math.Tan(AisL + 90.0# * Math.PI / 180.0#)

            For i = 1 To JwSs
                xs(i) = xs(0) + i * dxact
                ys(i) = ys(0) + tmp_slope * (xs(i) - xs(0))
            Next i
        End If

        ' Arc points are stepped from xis1 in equal x steps of yact and placed on the lower half
        ' of the circle.
        If yact > 0.0# Then

            xs(JwSs) = xis1
            ys(JwSs) = -Math.Sqrt(R ^ 2 - (xs(JwSs) - Xc) ^ 2) + Yc

            For i = Math.Max(JwSs + bwedgee1, 1) To JwSs + JleftSurface + ARMj + bwedger1
                xs(i) = xs(i - 1) + yact
                ys(i) = -Math.Sqrt(R ^ 2 - (xs(i) - Xc) ^ 2) + Yc
            Next i

        End If


        ' The right leg starts at index j, which is set exactly to the right arc end, and then
        ' steps by dypas in x along the tangent.
        If RightWedgeExists = True Then
            tmp_slope = Math.Tan(AisR - 270.0# * Math.PI / 180.0#)
            j = JwSs + JleftSurface + bwedgee1
            xs(j) = xis2
            ys(j) = yis2
            For i = j + 1 To j + JLsw
                xs(i) = xs(j) + (i - j) * dypas
                ys(i) = ys(j) + tmp_slope * (xs(i) - xs(j))
            Next i
        End If
        ReDim narm(JwSs + JleftSurface + JLsw + NextIndex)

        If LeftWedgeExists = True Then
            'Assign Normal Arm
            For i = 0 To JwSs - 1
                tmp_slope = (-(xs(i + 1) - xs(i)) / (ys(i + 1) - ys(i)))
                tmpX = (xs(i) + xs(i + 1)) / 2
                tmpY = (ys(i) + ys(i + 1)) / 2
                If tmp_slope <> 0 Then
                    xTRIAL = (Yc - tmpY) / tmp_slope + tmpX
                    narm(i) = Xc - xTRIAL
                Else
                    narm(i) = Xc - tmpX
                End If
            Next i
        End If
        For i = JwSs To JwSs + JleftSurface + ARMj - 1
            narm(i) = 0
        Next i

        If RightWedgeExists = True Then
            For i = JwSs + JleftSurface To JwSs + JleftSurface + JLsw
                tmp_slope = (-(xs(i + 1) - xs(i)) / (ys(i + 1) - ys(i)))
                tmpX = (xs(i) + xs(i + 1)) / 2
                tmpY = (ys(i) + ys(i + 1)) / 2
                If tmp_slope <> 0 Then
                    xTRIAL = (Yc - tmpY) / tmp_slope + tmpX
                    narm(i) = Xc - xTRIAL
                Else
                    narm(i) = Xc - tmpX
                End If
            Next i
        End If

        ' The loop walks from the end downward, so removals don't shift the indices still to be
        ' visited. Each point whose x doesn't exceed the one before it at the time it is checked
        ' is dropped, together with the narm entry of the segment ending at it.
        For i = xs.GetUpperBound(0) To 1 Step -1
            If xs(i) <= xs(i - 1) Then
                Array_RemoveItem(xs, i)
                Array_RemoveItem(ys, i)
                Array_RemoveItem(narm, i - 1)
            End If
        Next
TheEnd:
        Return Fmode
    End Function

    ''' <summary>
    ''' Linearly interpolates the polyline xs/ys at x, writes the height to y, and returns True when
    ''' a segment brackets x. xs may run ascending or descending, judged from its first and last
    ''' values. When x lies outside them, y is set to 0 and False is returned. Example: with xs =
    ''' {0, 2, 4}, ys = {1, 3, 2} and x = 3, the second segment has slope −0.5, so y = 2.5.
    ''' </summary>
    Public Function Y_SpecificSurface(ByRef xs() As Double, ByRef ys() As Double, ByRef x As Double, ByRef y As Double) As Boolean
        Dim iL As Integer, yG As Double, lActive As Boolean = False, Slope As Double
        Dim n As Integer = xs.GetUpperBound(0)
        Dim Xo As Double = xs(0)
        Dim Un As Double = xs(n)
        If Xo <= Un Then
            If Xo <= x And x <= Un Then GoTo PointInBetween
        Else
            If Un <= x And x <= Xo Then GoTo PointInBetween
        End If
        GoTo PointNOT_InBetween

PointInBetween:
        ' This starting value matters only when no segment brackets x, which can happen when xs
        ' isn't monotonic; the result is then ys(0) <> 0, with y = 0.
        lActive = Not (ys(0) = 0.0#)
        If Xo < Un Then
            For iL = 0 To n - 1
                If x >= xs(iL) And x <= xs(iL + 1) Then
                    Slope = (ys(iL + 1) - ys(iL)) / (xs(iL + 1) - xs(iL))
                    yG = ys(iL) + Slope * (x - xs(iL))
                    lActive = True
                    Exit For
                End If
            Next
        Else
            For iL = 0 To n - 1
                If x <= xs(iL) And x >= xs(iL + 1) Then
                    Slope = (ys(iL + 1) - ys(iL)) / (xs(iL + 1) - xs(iL))
                    yG = ys(iL) + Slope * (x - xs(iL))
                    lActive = True
                    Exit For
                End If
            Next
        End If

PointNOT_InBetween:

        y = yG
        Return lActive
    End Function

    ''' <summary>
    ''' When SLS.UseTensionCrack is set, shortens one end of a slip surface in place: the left end
    ''' for DR_Side ≤ 0 and the right end otherwise. Points are walked inward from that end to find
    ''' the first segment whose depth below ground (Y_SurfaceGeneral minus the surface y) goes from
    ''' at most the crack depth to more than it. Points outside that segment are then dropped, and
    ''' the end point is moved into it using the crack depth.
    ''' </summary>
    Public Sub TensionCrack_AdjustSurface(ByRef Xs() As Double, ByRef Ys() As Double, ByRef DS As DesignSection, ByRef tempUserCode As General_SoilCode, MyB As Boring, ByRef MyN As Integer, ByRef MySoils() As Soil,
        ByRef SLS As SlopeSearch, ByRef DR_Side As Integer, ByVal UseCustomLineMode As Boolean, ByRef UseSlopeCodesB As Boolean)

        If SLS.UseTensionCrack = False Then Exit Sub

        Dim Crack_Depth0 As Double = SLS.Crack_Depth
        ' The automatic depth uses the soil at the end being trimmed: 2c·tan(π/4 + FR/2)/gt. With
        ' c = 10, FR = 0 and gt = 20 this gives 2·10·1/20 = 1.0; when gt is 0 the sub exits with
        ' the surface unchanged.
        If SLS.Crack_Auto = True Then
            Crack_Depth0 = 0.0#
            Dim TmpS As Soil
            If DR_Side > 0 Then
                TmpS = ModMain.SoilAt_XYZ(MyN, Xs(Xs.GetUpperBound(0)), Ys(Xs.GetUpperBound(0)), DS, MyB, MySoils, tempUserCode, True, UseCustomLineMode, UseSlopeCodesB, False)
            Else
                TmpS = ModMain.SoilAt_XYZ(MyN, Xs(0), Ys(0), DS, MyB, MySoils, tempUserCode, True, UseCustomLineMode, UseSlopeCodesB, False)
            End If
            Dim TmpC As Double = TmpS.c
            Dim TmpPhi As Double = TmpS.FR
            Dim TmpKa As Double = Rankine_Ka(TmpPhi, True)
            'Finally Calculate Tension Crack Depth
            If TmpS.gt = 0.0# Then Exit Sub
            Crack_Depth0 = 2.0 * TmpC * Math.Tan(Math.PI / 4 + TmpPhi / 2) / TmpS.gt

        End If
        Dim Tj As Integer = Xs.GetUpperBound(0)
        Dim Tempj As Integer
        Dim yc1, yc2 As Double
        Dim Tdy, Tdx As Double
        Dim TXi, TYi As Double
        If DR_Side <= 0 Then
            'Do the rest of the tests
            yc1 = Y_SurfaceGeneral(MyN, Xs(0), DS)
            ' yc1 and yc2 are the ground heights at the segment's two ends, and yc1 is carried
            ' forward so that each height is evaluated once. If no segment crosses the crack
            ' depth, the surface is left as it is.
            For Tempj = 1 To Tj
                yc2 = Y_SurfaceGeneral(MyN, Xs(Tempj), DS)
                If yc1 - Ys(Tempj - 1) <= Crack_Depth0 And yc2 - Ys(Tempj) > Crack_Depth0 Then
                    GoTo CrackFoundLeft
                End If
                yc1 = yc2
            Next
            Exit Sub
CrackFoundLeft:
            Dim tmpint3 As Integer
            ' A crossing in the first segment needs no removal; otherwise Array_RemoveItems is
            ' called with Tempj − 2, and the code after it reads the crossing segment at indices 0
            ' and 1.
            If Tempj = 1 Then
                GoTo ToSetinFirstPoint
            End If
            Tdy = (yc1 - Ys(Tempj - 1))
            Tdx = (yc2 - Ys(Tempj))

            tmpint3 = Tempj - 2
            Array_RemoveItems(Xs, tmpint3)
            Array_RemoveItems(Ys, tmpint3)
ToSetinFirstPoint:
            ' Tdy and Tdx are the depths at the two ends of the crossing segment; together with
            ' the crack depth they go to Find_VALinBetweenX for x and for y, and the results
            ' replace the first point.
            Tdy = (yc1 - Ys(0))
            Tdx = (yc2 - Ys(1))

            TXi = Find_VALinBetweenX(Crack_Depth0, Tdy, Xs(0), Tdx, Xs(1))
            TYi = Find_VALinBetweenX(Crack_Depth0, Tdy, Ys(0), Tdx, Ys(1))
            Xs(0) = TXi
            Ys(0) = TYi
        Else
            yc1 = Y_SurfaceGeneral(MyN, Xs(Tj), DS)
            For Tempj = Tj - 1 To 0 Step -1
                yc2 = Y_SurfaceGeneral(MyN, Xs(Tempj), DS)
                If yc1 - Ys(Tempj + 1) <= Crack_Depth0 And yc2 - Ys(Tempj) > Crack_Depth0 Then
                    GoTo CrackFoundRight
                End If
                yc1 = yc2
            Next
            Exit Sub
CrackFoundRight:
            ' ReDim Preserve keeps the indices up to one past the crossing segment's start, so
            ' that segment becomes the last one: with Tj = 10 and a crossing between points 6 and
            ' 7, the arrays are cut to 0..7. A crossing in the last segment needs no cut.
            If Tempj = Tj - 1 Then GoTo SetInLastPoint
            Tempj += 1
            ReDim Preserve Xs(Tempj), Ys(Tempj)
SetInLastPoint:
            Tj = Xs.GetUpperBound(0)
            ' On this side yc2 belongs to the inner point and yc1 to the end point, so Tdy is the
            ' inner depth and Tdx the outer.
            Tdy = (yc2 - Ys(Tj - 1))
            Tdx = (yc1 - Ys(Tj))
            TXi = Find_VALinBetweenX(Crack_Depth0, Tdy, Xs(Tj - 1), Tdx, Xs(Tj))
            TYi = Find_VALinBetweenX(Crack_Depth0, Tdy, Ys(Tj - 1), Tdx, Ys(Tj))
            Xs(Tj) = TXi
            Ys(Tj) = TYi
        End If


    End Sub

#End Region

    ''' <summary>
    ''' Builds a block surface: a straight base between P1 and P2, ordered left to right by x, with
    ''' optional straight legs at each end rising to the ground at AngleAct and AnglePas. Returns
    ''' False when the base crosses the ground between its ends and both ends lie at or above
    ''' ground; otherwise it returns True, and a leg is added only where the ground is found.
    ''' XwedgeLB and XwedgeRB receive the final base ends.
    ''' </summary>
    Public Function GenerateBlockSurface(ByRef MyN As Integer, ByRef xs() As Double, ByRef ys() As Double, ByRef narm() As Double, ByRef S As SlopeSearch, ByVal Xc As Double, ByVal Yc As Double, ByVal R As Double, ByVal DR_Side As Integer, ByRef Xground() As Double, ByRef Zground() As Double,
                                         ByRef DS As DesignSection, ByRef P1 As Dpoint, ByRef P2 As Dpoint, ByRef AngleAct As Double, ByRef AnglePas As Double, ByRef LeftWedgeExists As Boolean, ByRef RightWedgeExists As Boolean, ByRef XwedgeLB As Double, ByRef XwedgeRB As Double) As Boolean
        'DR_Side as Integer when -1 is Active, DR_side as integer when 1 is passive
        Dim j As Integer, ii As Integer, tmpint As Integer, tmpint2 As Integer
        Dim Aact As Double, Apas As Double, tmp As Double, Yout As Double
        Dim Fmode As Boolean = 0, myLine As String = " " & vbCrLf
        Dim xTRIAL As Double, tmp_slope As Double, XisL As Double, YisL As Double, XisR As Double, YisR As Double
        Dim SrLastActLeftSide As Boolean = True, SrLastActRightSide As Boolean = True
        LeftWedgeExists = False
        RightWedgeExists = False
        Dim Xact As Double, Yact As Double, Xpas As Double, Ypas As Double
        If P1.X <= P2.X Then
            Xact = P1.X : Yact = P1.Y
            Xpas = P2.X : Ypas = P2.Y
        Else
            Xact = P2.X : Yact = P2.Y
            Xpas = P1.X : Ypas = P1.Y
        End If
        Dim slope_W As Double = (Ypas - Yact) / (Xpas - Xact)
        Dim XisL_Test As Double = Nothing
        Dim YisL_Test As Double = Nothing
        Dim XisR_Test As Double = Nothing
        Dim YisR_Test As Double = Nothing
        'Find intersection of ac line with topography...
        Dim iswedge1Left As Boolean, iswedge1Right As Boolean
        ' The base line is first intersected with the ground; only a crossing strictly between the
        ' two ends is acted on.
        iswedge1Left = Find_Line_SurfaceIntersection(Xact, Yact, slope_W, XisL_Test, YisL_Test, Xground, Zground, True)
        If iswedge1Left = True Then
            Dim Yleft As Double = Y_SurfaceGeneral(MyN, Xact, DS)
            Dim Yright As Double = Y_SurfaceGeneral(MyN, Xpas, DS)
            If XisL_Test <= Xact Then GoTo FindRightIntersection
            If XisL_Test >= Xpas Then GoTo FindRightIntersection
            ' A flag is cleared when its end lies at or above ground, and a cleared flag means
            ' that end gets no leg.
            If Yact >= Yleft Then
                SrLastActLeftSide = False
            End If
            If Ypas >= Yright Then
                SrLastActRightSide = False
            End If
            If Not (Xact < XisL_Test And XisL_Test < Xpas) Then GoTo FindRightIntersection
            ' The base is shortened to the crossing. For DR_Side ≤ 0: if both ends are below
            ' ground, the left end moves to the crossing and loses its leg; if only the left end
            ' is below, the right end moves; if only the right end is below, the left end moves.
            ' For DR_Side > 0 the both-below case moves the right end instead.
            If DR_Side <= 0 Then
                If SrLastActLeftSide = True And SrLastActRightSide = True Then
                    Xact = XisL_Test
                    Yact = YisL_Test
                    SrLastActLeftSide = False
                ElseIf SrLastActLeftSide = True And SrLastActRightSide = False Then
                    SrLastActRightSide = False 'Not Needed...
                    Xpas = XisL_Test
                    Ypas = YisL_Test
                ElseIf SrLastActLeftSide = False And SrLastActRightSide = True Then
                    Xact = XisL_Test
                    Yact = YisL_Test
                    SrLastActLeftSide = False
                End If
            Else
                If SrLastActLeftSide = True And SrLastActRightSide = True Then
                    Xpas = XisL_Test
                    Ypas = YisL_Test
                    SrLastActRightSide = False
                ElseIf SrLastActLeftSide = True And SrLastActRightSide = False Then
                    SrLastActRightSide = False 'Not Needed...
                    Xpas = XisL_Test
                    Ypas = YisL_Test
                ElseIf SrLastActLeftSide = False And SrLastActRightSide = True Then
                    Xact = XisL_Test
                    Yact = YisL_Test
                    SrLastActLeftSide = False
                End If
            End If
        End If
FindRightIntersection:
        XwedgeLB = Xact : XwedgeRB = Xpas
        If SrLastActLeftSide = False And SrLastActRightSide = False Then GoTo TheEnd

        ' Same angle convention as the arc routines: for AngleAct = 45 the left leg direction is
        ' 225° + 90° = 315°, slope −1, rising leftward; for AnglePas = 45 the right leg is 315° −
        ' 270° = 45°, slope 1, rising rightward.
        If DR_Side = -1 Then
            If S.IncludeAct = True Then
                Aact = Math.PI + AngleAct * Math.PI / 180.0#
            End If
            If S.IncludePas = True Then
                Apas = 2 * Math.PI - AnglePas * Math.PI / 180.0#
            End If
        End If
        If DR_Side = 1 Then
            If S.IncludePas = True Then
                Aact = Math.PI + AnglePas * Math.PI / 180.0#
            End If
            If S.IncludeAct = True Then
                Apas = 2 * Math.PI - AngleAct * Math.PI / 180.0#
            End If
        End If

        If SrLastActLeftSide = True Then
            slope_W = Math.Tan(Aact + 90.0# * Math.PI / 180.0#)
            LeftWedgeExists = Find_Line_SurfaceIntersection(Xact, Yact, slope_W, XisL, YisL, Xground, Zground, True)
        End If
        If SrLastActRightSide = True Then
            slope_W = Math.Tan(Apas - 270.0# * Math.PI / 180.0#)
            RightWedgeExists = Find_Line_SurfaceIntersection(Xpas, Ypas, slope_W, XisR, YisR, Xground, Zground, True)
        End If

        Dim iL As Integer = -1
        Dim dxsur As Double

        Dim nLeftSurface As Integer
        If LeftWedgeExists = True Then
            ' Leg counts use Math.Round with a minimum of 2: a left leg of 2.3 with DX = 0.5 gives
            ' Round(4.6) = 5. Only points 0..n−1 are written here; index n is the base start,
            ' written below.
            nLeftSurface = Math.Round((Xact - XisL) / S.DX)
            nLeftSurface = Math.Max(nLeftSurface, 2)
            dxsur = (Xact - XisL) / nLeftSurface
            ReDim Xs(nLeftSurface), Ys(nLeftSurface)
            slope_W = (Ypas - Yact) / (Xact - XisL)
            For j = 0 To nLeftSurface - 1
                Xs(j) = XisL + (Xact - XisL) * j / nLeftSurface
                Ys(j) = YisL + (Yact - YisL) * j / nLeftSurface
            Next
            iL = nLeftSurface - 1
        End If

        ' iL now indexes the base start: 0 with no left leg, and nLeftSurface with one.
        iL += 1

        ' The base segment count is rounded and at least S.nMIN; ReDim Preserve keeps any left-leg
        ' points already stored.
        Dim nMiddle As Integer = Math.Round((Xpas - Xact) / S.DX)
        nMiddle = Math.Round(Math.Max(nMiddle, S.nMIN))
        dxsur = (Xpas - Xact) / nMiddle
        ReDim Preserve Xs(iL + nMiddle), Ys(iL + nMiddle)

        ' Both base ends are stored exactly rather than reached by accumulated steps.
        Xs(iL) = Xact
        Ys(iL) = Yact
        For j = 1 To nMiddle - 1
            iL += 1
            Xs(iL) = Xact + (Xpas - Xact) * j / nMiddle
            Ys(iL) = Yact + (Ypas - Yact) * j / nMiddle
        Next
        iL += 1
        Xs(iL) = Xpas
        Ys(iL) = Ypas

        Dim nRightSurface As Integer
        ' The right leg continues from Xpas, which is already stored, so only its interior points
        ' and XisR are added.
        If RightWedgeExists = True Then
            nRightSurface = Math.Round((XisR - Xpas) / S.DX)
            nRightSurface = Math.Max(nRightSurface, 2)
            dxsur = (XisR - Xpas) / nRightSurface
            ReDim Preserve Xs(iL + nRightSurface), Ys(iL + nRightSurface)

            For j = 1 To nRightSurface - 1
                iL = iL + 1
                Xs(iL) = Xpas + (XisR - Xpas) * j / nRightSurface
                Ys(iL) = Ypas + (YisR - Ypas) * j / nRightSurface
            Next j

            iL = iL + 1
            Xs(iL) = XisR
            Ys(iL) = YisR
        End If
        ' This is reached even when neither leg was found; the surface is then just the base.
        Fmode = True

TheEnd:
        Return Fmode
    End Function


End Module
