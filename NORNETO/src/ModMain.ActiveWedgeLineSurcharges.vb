' Computes lateral earth and surcharge effects on a wall for one stage MyN. Rx_Active cuts a
' straight trial wedge base into at least five segments. It samples soil, vertical stress and pore
' pressure at each node, then sums the horizontal thrust of each slice from force equilibrium. The
' line-load routines turn each applicable line load into horizontal pressure at the wall nodes and
' add it into the wall's QpresI/QpresJ for the stage, which Reset_Surcharges zeroes beforehand.
' The two _AtPoint functions return the factored horizontal or vertical stress from all loads at a
' single point, and CheckFlat tests whether one side's ground surface is level.
Option Strict Off
Option Explicit On

Partial Module ModMain

    ''' <summary>
    ''' Returns the summed horizontal thrust of a wedge whose base runs straight from (X0, Y) to the
    ''' ground surface at X1. The steps must run in order: node values first, then segment lengths,
    ''' angles and water forces, then the slice equilibrium loop that reads them all. MyDIR comes
    ''' back holding the number of slices whose base normal force Px is positive.
    ''' </summary>
    Public Function Rx_Active(ByVal MyN As Integer, ByRef MyW As Wall, ByRef GWT As MODwater.GroundWater, ByRef DR_Side As Integer, ByVal Y As Double, ByVal X0 As Double, ByVal X1 As Double, ByRef MyST As Stage, ByRef MySTF As Stage, ByRef MyB As Boring, ByVal Pwater As Double, ByVal DX As Double, ByVal MyD As Double, ByRef MyDIR As Integer, ByRef MyU As Integer, ByRef MySoils() As MODsoils.Soil, ByRef tempUserCode As MOD_SoilCodes.General_SoilCode, ByRef DS As MOD_DesignSections.DesignSection, ByRef UseCustomLineMode As Boolean) As Double

        Dim i, dirSign As Integer
        Dim n As Integer
        Dim TanDeltaP As Double
        Dim DELP As Double
        Dim DELA As Double
        Dim Ly As Double
        Dim SlopeSurf As Double, CutX As Double, CutYbottom As Double
        Dim Delh As Double, WIP As Double
        Dim ConvC As Double = 1000

        n = 2
        ' The segment count comes from the requested spacing and is never below five. For example,
        ' |X1-X0| = 12 with DX = 5 rounds to 2 and is raised to 5. DX is then recomputed with its
        ' sign, so Xp steps toward X1 even when X1 < X0.
        n = System.Math.Round(System.Math.Abs(X1 - X0) / DX, 0) : n = System.Math.Max(n, 5)
        DX = (X1 - X0) / (n)

        ' Node arrays run 0..n and segment arrays run 0..n-1; segment k lies between nodes k and
        ' k+1.
        Dim YS(n), Ys1(n), Xp(n), C(n), FrA(n), uIn(n), uOut(n), PA(n), uInDynamic(n), PoutActive(n), POutDynamic(n), POutStatic(n) As Double
        Dim MySoil As MODsoils.Soil
        Dim slopeS(n - 1), slopeP(n - 1), deltaP(n - 1), deltaA(n - 1) As Double
        Dim Px(n - 1), LdeltaP(n - 1), Py(n - 1), PzDynamic(n - 1), PzStatic(n - 1), PzActive(n - 1), LDeltaA(n - 1), uWallSurf(n - 1), uWallPlane(n - 1) As Double
        Dim US(n - 1), Wseg(n - 1), LPA(n - 1), PLoad(n - 1), CBAR(n - 1), FR_Bar(n - 1) As Double
        Dim Wn(n) As Double
        Dim AR_TOTAL, AR_MOMENT, WALL_LA, WALL_LP, CohesionND As Double


        ' ConvC holds the reciprocal of the project factor, so dividing cohesion by it multiplies
        ' c by GeneralInfo.ConvC.
        ConvC = 1 / ModProjectInfo.GeneralInfo.ConvC

        '. Initialization of program arrays
        '.Coordinate conversion and array initialization
        YS(n) = Y_Surface(MyN, X1, MyST, MyW)
        Xp(n) = X1
        ' The end node at X1 lies on the ground surface, so soil is sampled 0.1 below it to land
        ' inside a layer. Friction angles are converted to radians for the trigonometry below.
        MySoil = SoilAt_XYZ(MyN, Xp(n), YS(n) - 0.1, MyST, MyB, MyW, MySoils, tempUserCode, False, DS, UseCustomLineMode, False, False)
        C(n) = MySoil.c / ConvC
        FrA(n) = (MySoil.FR) * Math.PI / 180

        Wn(n) = Water_EL(MyN, GWT, Xp(n), MyW.X)
        ' At the surface end, SVE receives the surface elevation for both elevation arguments,
        ' whereas the other nodes pass their water level Wn.
        PA(n) = SVE(MyN, Xp(n), YS(n), YS(n), 0, MyST, MyB, MyW, False, MyU, MySoils, DS, True, UseCustomLineMode, tempUserCode, True)

        ' CutX is the outermost surface point on the side toward X1: the last right-surface point,
        ' or the first left-surface point. Pore pressures are sampled with x clamped to CutX, so
        ' nodes beyond the surface definition use its edge.
        If X1 >= X0 Then
            CutX = MyST.SurfaceR(MyST.SurfaceR.GetUpperBound(0)).X
            uIn(n) = Water_UatXYZ(MyN, GWT, MyW, MyST, MySTF, Math.Min(Xp(n), CutX), YS(n), 0, MyU, DS.ProjectInfo, DS)
        Else
            CutX = MyST.SurfaceL(0).X
            uIn(n) = Water_UatXYZ(MyN, GWT, MyW, MyST, MySTF, Math.Max(Xp(n), CutX), YS(n), 0, MyU, DS.ProjectInfo, DS)
        End If

        '.Water pressure on a plane inside the wall section
        Ys1(n) = Y_Surface(MyN, Xp(n), MyST, MyW)
        If X1 >= X0 Then
            uOut(n) = Math.Max(0, Water_UatXYZ(MyN, GWT, MyW, MyST, MySTF, Math.Min(CutX, Xp(n)), Ys1(n), 0, MyU, DS.ProjectInfo, DS))
        Else
            uOut(n) = Math.Max(0, Water_UatXYZ(MyN, GWT, MyW, MyST, MySTF, Math.Max(CutX, Xp(n)), Ys1(n), 0, MyU, DS.ProjectInfo, DS))
        End If

        ' The start node is the wedge tip at the given elevation Y, not a surface point.
        YS(0) = Y
        Xp(0) = X0
        MySoil = SoilAt_XYZ(MyN, Xp(0), YS(0), MyST, MyB, MyW, MySoils, tempUserCode, False, DS, UseCustomLineMode, False, False)
        C(0) = MySoil.c / ConvC
        FrA(0) = (MySoil.FR) * Math.PI / 180

        Wn(0) = Water_EL(MyN, GWT, Xp(0), MyW.X)
        PA(0) = SVE(MyN, Xp(0), YS(0), Wn(0), 0, MyST, MyB, MyW, False, MyU, MySoils, DS, True, UseCustomLineMode, tempUserCode, True)

        uIn(0) = Water_UatXYZ(MyN, GWT, MyW, MyST, MySTF, Xp(0), YS(0), 0, MyU, DS.ProjectInfo, DS)

        ' CohesionND holds the rise per unit x of the straight base from node 0 to node n, and
        ' interior nodes are placed on that line. For example, YS(0)=2 and YS(n)=8 over 12 units
        ' gives 0.5, so a node 4 units along sits at 4.
        CohesionND = (YS(n) - YS(0)) / (Xp(n) - Xp(0))
        ' Ys1 is the ground surface above each node; the surface-side water force of each slice is
        ' measured along it.
        Ys1(0) = Y_Surface(MyN, Xp(0), MyST, MyW)
        uOut(0) = Math.Max(0, Water_UatXYZ(MyN, GWT, MyW, MyST, MySTF, Xp(0), Ys1(0), 0, MyU, DS.ProjectInfo, DS))

        ' LDeltaA(0) is a water line force between the base point and the surface point at the
        ' same x.
        LDeltaA(0) = Water_LineF(MyN, GWT, MyW, MyST, Xp(0), YS(0), Xp(0), Ys1(0), 1, MyU, DS.ProjectInfo, DS)

        For i = 1 To n - 1
            Xp(i) = Xp(0) + DX * i
            YS(i) = YS(0) + (Xp(i) - Xp(0)) * CohesionND

            Wn(i) = Water_EL(MyN, GWT, Xp(i), MyW.X)
            MySoil = SoilAt_XYZ(MyN, Xp(i), YS(i), MyST, MyB, MyW, MySoils, tempUserCode, False, DS, UseCustomLineMode, False, False)

            C(i) = MySoil.c / ConvC
            FrA(i) = (MySoil.FR) * Math.PI / 180
            PA(i) = SVE(MyN, Xp(i), YS(i), Wn(i), 0, MyST, MyB, MyW, False, MyU, MySoils, DS, True, UseCustomLineMode, tempUserCode, True)

            If X1 >= X0 Then
                uIn(i) = Water_UatXYZ(MyN, GWT, MyW, MyST, MySTF, Math.Min(Xp(i), CutX), YS(i), 0, MyU, DS.ProjectInfo, DS)
            Else
                uIn(i) = Water_UatXYZ(MyN, GWT, MyW, MyST, MySTF, Math.Max(Xp(i), CutX), YS(i), 0, MyU, DS.ProjectInfo, DS)
            End If


            '.Water pressures on a plane inside the wall section
            Ys1(i) = Y_Surface(MyN, Xp(i), MyST, MyW)
            If X1 >= X0 Then
                uOut(i) = Math.Max(0, Water_U(MyN, GWT, Math.Min(Xp(i), CutX), Ys1(i), MyW.X, MyU, DS.ProjectInfo, DS))
            Else
                uOut(i) = Math.Max(0, Water_U(MyN, GWT, Math.Max(Xp(i), CutX), Ys1(i), MyW.X, MyU, DS.ProjectInfo, DS))
            End If

            ' slopeS is the base length of segment i-1 and slopeP the length of ground surface
            ' over it; deltaP and deltaA are their inclinations from horizontal.
            slopeS(i - 1) = Math.Sqrt((Xp(i) - Xp(i - 1)) ^ 2 + (YS(i) - YS(i - 1)) ^ 2)
            slopeP(i - 1) = Math.Sqrt((Xp(i) - Xp(i - 1)) ^ 2 + (Ys1(i) - Ys1(i - 1)) ^ 2)

            Delh = Xp(i) - Xp(i - 1)
            deltaP(i - 1) = Math.Atan((YS(i) - YS(i - 1)) / Delh)
            deltaA(i - 1) = Math.Atan((Ys1(i) - Ys1(i - 1)) / Delh)

            If X1 >= X0 Then
                LDeltaA(i) = Water_LineF(MyN, GWT, MyW, MySTF, Math.Min(Xp(i), CutX), YS(i), Math.Min(Xp(i), CutX), Ys1(i), 1, MyU, DS.ProjectInfo, DS)
            Else
                LDeltaA(i) = Water_LineF(MyN, GWT, MyW, MySTF, Math.Max(Xp(i), CutX), YS(i), Math.Max(Xp(i), CutX), Ys1(i), 1, MyU, DS.ProjectInfo, DS)
            End If

            ' Each segment takes the water line force at its right node as uWallSurf. Trapezoidal
            ' averages of node pore pressures times lengths give the surface force (uWallPlane)
            ' and the base force (US); for example, uIn of 10 and 20 on a base of length 2 gives
            ' US = 30.
            uWallSurf(i - 1) = LDeltaA(i)
            uWallPlane(i - 1) = (uOut(i) + uOut(i - 1)) * slopeP(i - 1) / 2
            WALL_LP = WALL_LP + uWallPlane(i - 1)
            US(i - 1) = (uIn(i) + uIn(i - 1)) * slopeS(i - 1) / 2
            WALL_LA = WALL_LA + US(i - 1)
            ' Wseg averages PA at both ends over the horizontal width; the uOut terms are
            ' multiplied by zero and add nothing.
            Wseg(i - 1) = (PA(i) + PA(i - 1) - 0 * uOut(i) - 0 * uOut(i - 1)) * Math.Abs(Xp(i) - Xp(i - 1)) / 2
            AR_MOMENT = AR_MOMENT + Wseg(i - 1)
            ' Segment strength is the mean of the friction angle and cohesion at its two end
            ' nodes.
            FR_Bar(i - 1) = (FrA(i) + FrA(i - 1)) / 2
            CBAR(i - 1) = (C(i) + C(i - 1)) / 2
        Next i

        ' The last segment is closed outside the loop because node n was filled before the loop.
        ' LDeltaA(n-1), already set inside the loop from MySTF, is recomputed here at node n-1
        ' from MyST, and the last slice's uWallSurf is zero.
        i = n
        slopeS(i - 1) = Math.Sqrt((Xp(i) - Xp(i - 1)) ^ 2 + (YS(i) - YS(i - 1)) ^ 2)
        slopeP(i - 1) = Math.Sqrt((Xp(i) - Xp(i - 1)) ^ 2 + (Ys1(i) - Ys1(i - 1)) ^ 2)

        If X1 >= X0 Then
            LDeltaA(i - 1) = Water_LineF(MyN, GWT, MyW, MyST, Math.Min((Xp(i - 1)), CutX), YS(i - 1), Math.Min((Xp(i - 1)), CutX), (Ys1(i - 1)), 1, MyU, DS.ProjectInfo, DS)
        Else
            LDeltaA(i - 1) = Water_LineF(MyN, GWT, MyW, MyST, Math.Max((Xp(i - 1)), CutX), YS(i - 1), Math.Max((Xp(i - 1)), CutX), (Ys1(i - 1)), 1, MyU, DS.ProjectInfo, DS)
        End If
        uWallSurf(i - 1) = 0

        If X1 >= X0 Then
            uIn(i) = Water_UatXYZ(MyN, GWT, MyW, MyST, MySTF, Math.Min(Xp(i), CutX), YS(i), 0, MyU, DS.ProjectInfo, DS)
        Else
            uIn(i) = Water_UatXYZ(MyN, GWT, MyW, MyST, MySTF, Math.Max(Xp(i), CutX), YS(i), 0, MyU, DS.ProjectInfo, DS)
        End If

        Wn(i) = Water_EL(MyN, GWT, Xp(i), MyW.X)

        uWallPlane(i - 1) = (uOut(i) + uOut(i - 1)) * slopeP(i - 1) / 2
        WALL_LP = WALL_LP + uWallPlane(i - 1)
        US(i - 1) = (uIn(i) + uIn(i - 1)) * slopeS(i - 1) / 2
        WALL_LA = WALL_LA + US(i - 1)

        Delh = Xp(i) - Xp(i - 1)
        deltaP(i - 1) = Math.Atan((YS(i) - YS(i - 1)) / Delh)
        deltaA(i - 1) = Math.Atan((Ys1(i) - Ys1(i - 1)) / Delh)

        Wseg(i - 1) = (PA(i) + PA(i - 1) - 0 * uOut(i) - 0 * uOut(i - 1)) * Math.Abs(Xp(i) - Xp(i - 1)) / 2
        AR_MOMENT = AR_MOMENT + Wseg(i - 1)

        FR_Bar(i - 1) = (FrA(i) + FrA(i - 1)) / 2
        CBAR(i - 1) = (C(i) + C(i - 1)) / 2

        'Remove alpha from delta
        For i = 0 To n - 1
            ' Taking the absolute value gives a positive base angle whether the wedge was built
            ' leftward or rightward, so the equilibrium terms keep one sign convention.
            deltaP(i) = Math.Abs(deltaP(i))
        Next i

        ''GET DIRECTION OF MOVEMENT
        Dim A As Integer
        Dim B, CohesionF As Double
        A = 1
        ' MyDIR is cleared before counting slices. CohesionF scales the cohesion term in the
        ' vertical balance and is fixed at 1.
        MyDIR = 0
        B = 0
        CohesionF = 1
        AR_TOTAL = 0

        Dim WaterLoadActive, Wbar, CBARTAN_FRABar As Double
        Dim CBAR_S, DELAR As Double
        Dim PLAE_BARDR As Double, WP, AR_AVE As Double

        '.Integrate diagrams
        For i = 0 To n - 1

            ' CBAR_S is the net vertical force on a slice: loads and weight, minus the vertical
            ' share of base water force, plus the surface water force, minus the vertical part of
            ' base cohesion. Dividing by cos δ + tan φ·sin δ solves vertical equilibrium for the
            ' base normal force Px with full friction acting along the base.
            CBAR_S = PoutActive(i) + PLoad(i) + Wseg(i) - US(i) * Math.Cos(deltaP(i)) + uWallPlane(i) * Math.Abs(Math.Cos(deltaA(i))) - CohesionF * CBAR(i) * slopeS(i) * Math.Sin(deltaP(i))
            Px(i) = CBAR_S / (Math.Cos(deltaP(i)) + Math.Tan(FR_Bar(i)) * Math.Sin(deltaP(i)))

            If Px(i) > 0 Then MyDIR += 1

            ' LdeltaP is the full shear resistance on the base, and DELAR is the horizontal force
            ' left once it is mobilised. Example with c = 0, δ = φ = 30° and CBAR_S = 100: Px =
            ' 100/(0.866+0.577·0.5) ≈ 86.6, LdeltaP ≈ 50, DELAR ≈ 43.3 − 43.3 = 0.
            LdeltaP(i) = (Px(i) * Math.Tan(FR_Bar(i))) + (CBAR(i) * slopeS(i))
            DELAR = Px(i) * Math.Sin(deltaP(i)) - LdeltaP(i) * Math.Cos(deltaP(i))

            ' The water forces then add their horizontal parts; the sign of the surface-plane term
            ' follows DR_Side.
            Wbar = uWallSurf(i) + US(i) * Math.Sin(deltaP(i)) - LDeltaA(i) - uWallPlane(i) * Math.Sin(deltaA(i)) * DR_Side
            DELAR = DELAR + Wbar

            ' Clamping each slice on its own stops a stable slice from cancelling thrust from
            ' another, so the total is a sum of non-negative forces and is never negative.
            DELAR = Math.Max(DELAR, 0) 'If DELAR < 0, Then the wall move away from the soil

            AR_TOTAL = AR_TOTAL + DELAR
        Next i
        Rx_Active = AR_TOTAL

    End Function

    ''' <summary>
    ''' Returns False as soon as a checked surface point differs in elevation from the surface at X,
    ''' and True otherwise. For side -1 it checks left-surface points at or right of X; for side 1
    ''' it checks right-surface points at or left of X. Any other side value returns True. The
    ''' comparison is exact, so even tiny elevation differences count as not flat.
    ''' </summary>
    Function CheckFlat(ByVal MyN As Integer, ByRef ST As Stage, ByVal MySide As Integer, ByVal X As Double, ByRef MyW As Wall) As Boolean

        Dim i As Integer
        Dim Nsur As Integer, YP As Double

        YP = Y_Surface(MyN, X, ST, MyW)

        CheckFlat = True

        Select Case MySide
            Case -1
                Nsur = ST.SurfaceL.GetUpperBound(0)
                For i = Nsur To 0 Step -1
                    If ST.SurfaceL(i).X >= X Then
                        If ST.SurfaceL(i).Y <> YP Then
                            CheckFlat = False
                            Exit Function
                        End If
                    End If
                Next i

            Case 1
                Nsur = ST.SurfaceR.GetUpperBound(0)
                For i = 0 To Nsur
                    If ST.SurfaceR(i).X <= X Then
                        If ST.SurfaceR(i).Y <> YP Then
                            CheckFlat = False
                            Exit Function
                        End If
                    End If
                Next i

        End Select

    End Function

    Sub Reset_Surcharges(ByVal MyN As Integer, ByRef MyW As Wall)
        Dim i As Integer
        For i = 0 To MyW.Nd
            Try
                MyW.QpresI(i, MyN) = 0.0#
                MyW.QpresJ(i, MyN) = 0.0#
            Catch ex As Exception

            End Try
        Next i
    End Sub

    ''' <summary>
    ''' Adds horizontal pressure into each wall node's QpresI/QpresJ from every line load that is
    ''' active in stage MyN and targets wall Windex, or all walls when WallIndex is -1. Each load is
    ''' factored by LoadFactor_LineLoad and logged to EchoString and the scratch writer. It is then
    ''' resolved with SH_LineLoad at every node not above the ground on the load's side. Loads on
    ''' the wall add no pressure.
    ''' </summary>
    Sub Calculate_LineSurcharges(ByVal MyN As Integer, ByRef MyW As Wall, ByVal MyST As Stage, ByVal Windex As Integer, ByRef DS As MOD_DesignSections.DesignSection, ByRef TempUserCode As MOD_SoilCodes.General_SoilCode, ByRef SoilCase1 As Integer, ByRef EchoString As String, ByRef DR_Side As Integer, ByRef UseStandardFactorB As Boolean, ByRef StandardFactor As Double, ByRef UseEquationsWithRigidity As Boolean)
        Dim i, j As Integer, Nload As Integer, Stratum As Integer
        Dim Xsur As Double
        Dim QI As Double, QJ As Double, LF As Double
        Dim XL_R As Integer, Ysur As Double, YelLoad As Double, XpL As Double, SwsurL As Double
        Dim POISSONI As Double = 0.25
        Dim PXLoad As Double, PZload As Double, ElasticPeffect As Double = 1, ElasticVeffect As Double
        Dim Wsur As Double, SwsurR As Double, SideSign As Double, XpR As Double, YelSur As Double
        Dim CutOffAboveElevation As Boolean
        Dim Str As String, tempSpace As String
        Try
            ' When there is no load array, GetUpperBound throws and the routine returns without
            ' touching the wall.
            Nload = DS.LineLoads.GetUpperBound(0)

        Catch ex As Exception
            Exit Sub
        End Try

        ' SwsurL and SwsurR are the retained heights from the ground at each wall face down to the
        ' active wall bottom. If the surface is missing or the height is not positive, they fall
        ' back to 1.
        Try
            SwsurL = MyST.SurfaceL(MyST.SurfaceL.GetUpperBound(0)).Y - MyST.WallBottomActive
        Catch ex As Exception

        End Try
        Try
            SwsurR = MyST.SurfaceR(0).Y - MyST.WallBottomActive
        Catch ex As Exception

        End Try
        If SwsurL <= 0 Then SwsurL = 1
        If SwsurR <= 0 Then SwsurR = 1

        tempSpace = vbTab + vbTab

        For i = 0 To Nload

            ' The factor is reset for each load, so a skipped load does not keep the previous
            ' load's factor.
            ElasticPeffect = 1
            If DS.LineLoads(i).IsActive(MyN) Then
                If DS.LineLoads(i).WallIndex = Windex Or DS.LineLoads(i).WallIndex = -1 Then
                    Str = ""
                    ElasticPeffect = MOD_LoadCombinations.LoadFactor_LineLoad(MyN, DS.LineLoads(i), i, DS, MyST, TempUserCode, SoilCase1, Str, DR_Side, UseStandardFactorB, StandardFactor, tempSpace)
                    EchoString = EchoString + Str
                    MOD_ScratchWriter.MyScratch.WriteMSG(tempSpace + Str)
                    MOD_ScratchWriter.MyScratch.WriteMSG(tempSpace & "Load Factor: LF= " & ElasticPeffect)

                    If DS.LineLoads(i).IsOnWall = False Then
                        If Not DS.LineLoads(i).IsSurface Then
                            ' A point load is buried
                            Ysur = Y_Surface(MyN, DS.LineLoads(i).x, MyST, MyW)
                            ' A buried load whose elevation is more than 0.01 above the ground at
                            ' its x is skipped entirely, including the log line.
                            If DS.LineLoads(i).Z(MyN) > Ysur + 0.01 Then Continue For
                        Else
                        End If

                        ' With the rigidity equations on, only buried loads take the stage
                        ' multiplier mElasticLoads; otherwise every load takes it.
                        If UseEquationsWithRigidity Then
                            If Not (DS.LineLoads(i).IsSurface) Then ElasticPeffect = ElasticPeffect * MyST.mElasticLoads
                        Else
                            ElasticPeffect = ElasticPeffect * MyST.mElasticLoads
                        End If


                        ' Left of the wall face, distance is measured from MyW.X and SideSign is +1.
                        ' Right of X+W, it is measured from that face and SideSign is −1, so
                        ' right-side loads act the other way.
                        Select Case DS.LineLoads(i).x
                            Case Is <= MyW.X
                                ElasticVeffect = MyW.X - DS.LineLoads(i).x
                                ' Nload is reused here to pick the surface point next to the wall.
                                ' The For bound was evaluated when the loop started, so this does
                                ' not change which loads are visited.
                                Nload = MyST.SurfaceL.GetUpperBound(0)
                                YelSur = MyST.SurfaceL(Nload).Y
                                SideSign = 1
                                Wsur = SwsurL
                            Case Is >= MyW.X + MyW.W
                                ElasticVeffect = DS.LineLoads(i).x - (MyW.X + MyW.W)
                                Nload = 0
                                YelSur = MyST.SurfaceR(0).Y
                                SideSign = -1
                                Wsur = SwsurR
                        End Select

                        PXLoad = DS.LineLoads(i).Px(MyN)
                        PZload = DS.LineLoads(i).Pz(MyN)
                        CutOffAboveElevation = DS.LineLoads(i).IsSurface
                        XpR = 0
                        ' For a buried load, XpR is its depth below the general ground surface at
                        ' its x; surface loads keep 0.
                        If Not (DS.LineLoads(i).IsSurface) Then XpR = Y_SurfaceGeneral(MyN, DS.LineLoads(i).X, DS) - DS.LineLoads(i).Z(MyN)


                        ' A cut-off load limits Wsur to the span from the load down to the wall
                        ' bottom, with a minimum of 1, and caps XpR at the load elevation.
                        If DS.LineLoads(i).CutOffAboveElevation Then
                            CutOffAboveElevation = True
                            'SEPARATE THE LINE LOAD IN TWO PARTS AND USE EQUATIONS FOR RIGID AND ELASTIC WALLS
                            Wsur = System.Math.Min(Wsur, DS.LineLoads(i).Z(MyN) - MyST.WallBottomActive)
                            Wsur = System.Math.Max(Wsur, 1.0#)
                            XpR = System.Math.Min(XpR, DS.LineLoads(i).Z(MyN))
                        End If

                        For j = 0 To MyW.Nd
                            ' Only nodes at or below the ground at the wall on the load's side
                            ' receive pressure. YelLoad is how far the load sits above the node;
                            ' for example, a load at 10 and a node at 4 gives 6.
                            If MyW.EL(j) <= YelSur Then
                                YelLoad = DS.LineLoads(i).Z(MyN) - MyW.EL(j)
                                POISSONI = MyW.nPoissonI(j)
                                ' QI and QJ differ only in the Poisson ratio of each end. Negative
                                ' results are clamped to 0 before the side sign and factor, so
                                ' each load adds only in the SideSign direction.
                                QI = SideSign * System.Math.Max(SH_LineLoad(PXLoad, PZload, POISSONI, YelLoad, ElasticVeffect, CutOffAboveElevation, XpR, Wsur, UseEquationsWithRigidity), 0.0#) * ElasticPeffect
                                POISSONI = MyW.nPoissonJ(j)
                                QJ = SideSign * System.Math.Max(SH_LineLoad(PXLoad, PZload, POISSONI, YelLoad, ElasticVeffect, CutOffAboveElevation, XpR, Wsur, UseEquationsWithRigidity), 0.0#) * ElasticPeffect

                                MyW.QpresI(j, MyN) = MyW.QpresI(j, MyN) + QI
                                MyW.QpresJ(j, MyN) = MyW.QpresJ(j, MyN) + QJ

                            End If
                        Next j

                    End If
                End If
            End If
            ' This runs for every load not skipped by Continue For, including inactive ones, and
            ' prints whatever position and magnitudes were set last.
            MOD_ScratchWriter.MyScratch.WriteMSG(tempSpace & "Load Position: X" & i & "= " & ElasticVeffect & " , Z" & i & "= " & YelSur & " Load Magnitude: Px" & i & " = " & PXLoad & " Pz" & i & "= " & PZload & vbCrLf)
        Next i
    End Sub

    ''' <summary>
    ''' Sums the factored vertical stress at (x, Z) from active line loads not on the wall, using
    ''' SZ_LineLoad with offsets from the point to each load. Permanent loads use LFP and are also
    ''' added into qPermCalc, which is only ever added to, so the caller sets its starting value.
    ''' Other loads use LFV. If an exception occurs, the sum reached so far is returned.
    ''' </summary>
    Public Function Calculate_SZ_LineLoads_AtPoint(ByRef MyN As Integer, ByRef L() As LineLoad, ByRef x As Double, ByRef y As Double, ByRef Z As Double, ByRef v As Double, ByRef ST As Stage, ByRef MyW As Wall, ByRef DS As MOD_DesignSections.DesignSection, ByRef LFP As Double, ByRef LFV As Double, ByRef qPermCalc As Double) As Double

        Dim j, Nload As Integer
        Dim vLoad As Double, xLoad As Double, vertloadRaw As Double, VertLoad As Double

        Try
            Nload = L.GetUpperBound(0) 'the upper bound of the loads

            For j = 0 To Nload

                If L(j).IsActive(MyN) And L(j).IsOnWall = False Then

                    vLoad = L(j).Z(MyN) - Z
                    xLoad = L(j).x - x

                    vertloadRaw = SZ_LineLoad(L(j).Px(MyN), L(j).Pz(MyN), v, vLoad, xLoad, L(j).IsSurface)
                    If L(j).IsPerm = False Then
                        VertLoad = VertLoad + vertloadRaw * LFV
                    Else
                        VertLoad = VertLoad + vertloadRaw * LFP
                        qPermCalc = qPermCalc + vertloadRaw * LFP
                    End If
                End If
            Next j
        Catch ex As Exception

        End Try

        Return VertLoad
    End Function

    ''' <summary>
    ''' Sums the factored horizontal stress at (x, Z) from active line loads not on the wall,
    ''' passing v where the wall routine passes the Poisson ratio. Unlike Calculate_LineSurcharges,
    ''' no side sign or zero clamp is applied, and the rigidity form is always off because Eff1
    ''' stays False.
    ''' </summary>
    Public Function Calculate_SH_LineLoads_AtPoint(ByRef MyN As Integer, ByRef L() As LineLoad, ByRef x As Double, ByRef y As Double, ByRef Z As Double, ByRef v As Double, ByRef ST As Stage, ByRef MyW As Wall, ByRef DS As MOD_DesignSections.DesignSection, ByRef IgnoreSide As Integer, ByRef LFP As Double, ByRef LFV As Double) As Double

        Dim j, Nload As Integer
        Dim HLoad As Double, vLoad As Double, xLoad As Double, HorLoad As Double, Sw As Double, SwL As Double, SwR As Double, YP As Double
        Dim CutOff, Eff1 As Boolean

        Try
            ' These retained heights follow the same rule as in Calculate_LineSurcharges, falling
            ' back to 1 when missing or not positive.
            SwL = ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).Y - ST.WallBottomActive
        Catch ex As Exception
        End Try
        Try
            SwR = ST.SurfaceR(0).Y - ST.WallBottomActive
        Catch ex As Exception
        End Try
        If SwL <= 0.0# Then SwL = 1.0#
        If SwR <= 0.0# Then SwR = 1.0#
        Eff1 = False

        Try

            Nload = L.GetUpperBound(0) 'the upper bound of the loads

            For j = 0 To Nload
                If L(j).IsActive(MyN) And L(j).IsOnWall = False Then

                    ' Loads at or left of the wall face use the left retained height; all others
                    ' use the right one.
                    If L(j).x <= MyW.X Then Sw = SwL Else Sw = SwR
                    vLoad = L(j).Z(MyN) - Z
                    xLoad = L(j).x - x

                    ' IgnoreSide -1 drops loads at or left of the point, 1 drops loads at or right
                    ' of it, and any other value keeps all loads.
                    Select Case IgnoreSide
                        Case -1
                            If L(j).x <= x Then Continue For
                        Case 1
                            If L(j).x >= x Then Continue For
                    End Select

                    YP = 0.0#
                    If Not L(j).IsSurface Then YP = Y_SurfaceGeneral(MyN, L(j).x, DS) - DS.LineLoads(j).Z(MyN)
                    CutOff = L(j).IsSurface

                    ' A cut-off load gets the same limits on Sw and YP as in
                    ' Calculate_LineSurcharges.
                    If L(j).CutOffAboveElevation Then
                        CutOff = True
                        'SEPARATE THE LINE LOAD IN TWO PARTS AND USE EQUATIONS FOR RIGID AND ELASTIC WALLS
                        Sw = Math.Min(Sw, L(j).Z(MyN) - ST.WallBottomActive)
                        Sw = Math.Max(Sw, 1.0#)
                        YP = Math.Min(YP, L(j).Z(MyN))
                    End If

                    HorLoad = SH_LineLoad(L(j).Px(MyN), L(j).Pz(MyN), v, vLoad, xLoad, CutOff, YP, Sw, Eff1)

                    ' Variable loads take LFV and permanent loads LFP; unlike the vertical
                    ' routine, nothing is accumulated separately for permanent loads.
                    If L(j).IsPerm = False Then
                        HLoad = HLoad + (HorLoad * LFV)
                    Else
                        HLoad = HLoad + (HorLoad * LFP)
                    End If
                End If
            Next j
        Catch ex As Exception
        End Try

        Return HLoad
    End Function

End Module
