' Computes the horizontal earth force that soil exerts on a vertical slice at xs, and the
' elevation of its resultant, by one of two routes. Fhorizontal_VSliceSoil integrates a pressure
' profile over equal depth steps, built from a vertical, Coulomb or Rankine coefficient times
' effective stress plus cohesion, optional water and surcharge. When custom layer lines are in use
' or the surface angle cannot be found, it uses GenerateEquivalentKa_wedge instead. That routine
' runs the trial-wedge search Fhorizontal_VsliceSoilWedgeAnalysis down to the bottom of each
' boring layer, turns the cumulative forces into per-layer increments, places each increment's
' resultant and sums them, and RT_FxCalculateMoments turns those increments into a moment about
' the slice base. Results such as Ycenter, FZfriction, FwaterX and ZwaterX come back through ByRef
' arguments.
Imports System.Math
Partial Module MOD_RT_WALL
    ''' <summary>
    ''' Returns the horizontal force on the slice from ys (bottom) to yt (top), writes the
    ''' resultant's elevation to Ycenter and the wall-friction vertical force to FZfriction, and on
    ''' both routes finishes by recomputing FwaterX and ZwaterX over ys to ys + R.H.
    ''' </summary>
    Function Fhorizontal_VSliceSoil(ByRef TYPP As Integer, ByRef ST As Stage, ByVal MyN As Integer, _
                                    ByRef xs As Double, ByRef ys As Double, ByRef yt As Double, _
                                    ByRef VER_Ndiv As Integer, _
                                    ByRef GWT As GroundWater, ByVal MyB As Boring, _
                                    ByRef MyW As Wall, ByRef MyU As Integer, _
                                    ByRef MySoils() As Soil, ByRef tempUserCode As General_SoilCode, _
                                    ByRef DS As DesignSection, ByRef R As RT_Wall, _
                                    ByVal AddWaterB As Boolean, ByRef Ycenter As Double, _
                                    ByVal DR_Side As Integer, _
                                    ByRef FZfriction As Double, _
                                    ByRef THETArad As Double, ByRef SoilCase1 As Integer, _
                                    ByRef UseStandardFactorB As Boolean, ByRef StandardFactor As Double, _
                                    ByRef UseCustomLineMode As Boolean, _
                                    ByRef FwaterX As Double, ByRef ZwaterX As Double) As Double

        ' In custom line mode an equivalent boring is built at xs first, and the profile branch
        ' below is then skipped in favour of the wedge route.
        If UseCustomLineMode Then Call DS.LayerLines(0).GenerateEquivalentBoringAtX(MyN, xs, DS, MyB, MySoils)

        Dim TESTTIME As Boolean
        Dim UdrawL(VER_Ndiv) As Double
        Dim Ud(VER_Ndiv) As Double
        Dim Ka(VER_Ndiv) As Double
        Dim B(VER_Ndiv) As Double 'vertical effective stress
        Dim ACT_Pa_Surch(VER_Ndiv) As Double
        Dim friction_Wx(VER_Ndiv) As Double
        Dim ACT_P(VER_Ndiv) As Double
        Dim ACT_Pav(VER_Ndiv) As Double
        Dim Pa As Double
        Dim Pai As Double, Paii As Double
        Dim Dz As Double
        Dim i As Integer, iip As Integer
        Dim DX As Double
        Dim DXp As Double
        Dim ISDN As Integer
        Dim Dzcff As Double
        Dim DF_StepI1 As Double
        Dim m As Double
        Dim FAactive As Integer
        Dim FZACCUM As Double
        Dim horizontalFORCEdz As Double
        Dim uTEstat As Double = 0
        ' Divisor applied to cohesion: 1000 for MyU = 1 and 1/ConvC for MyU of 2 or more; any
        ' other MyU keeps the default 1000.
        Dim Uex As Double = 1000.0#
        Select Case MyU
            Case 1
                Uex = 1000.0#
            Case Is >= 2
                Uex = 1.0# / DS.ProjectInfo.ConvC
        End Select
        ' Equal steps from top to bottom, with index 0 at the top; for yt = 10, ys = 0 and
        ' VER_Ndiv = 4, dz = 2.5 and the sampling elevations are 10, 7.5, 5, 2.5 and 0.
        dz = (yt - ys) / (VER_Ndiv)
        Dim AD As Double
        AD = Water_EL(MyN, GWT, xs, MyW.X)
        UdrawL(0) = yt
        For i = 0 To VER_Ndiv
            UdrawL(i) = yt - dz * i
        Next

        ' Sign of the cohesion term and of the surcharge terms: -1 subtracts 2c·√K and keeps the
        ' surcharge stress as returned. Only the Rankine case switches it to +1.
        FAactive = -1

        Dim FS_DriveActive As Double = 1
        Dim FS_LPFavor As Double = 1
        ' Factor applied only to the soil-and-water part of each step's force; surcharge and the
        ' friction sum stay unfactored. When the custom flag is set, the custom value replaces it.
        FS_DriveActive = tempUserCode.S(0).F_DriveEarth
        FS_LPFavor = tempUserCode.S(0).F_LPfavor
        If tempUserCode.S(0).UseCustomFS_DriveActive Then
            FS_DriveActive = tempUserCode.S(0).FS_DriveActive
        End If
        Dim WX0 As Double
        If UseCustomLineMode Then
        Else
            If DR_Side <= 0 Then 'left side all positive side, return positive angle
                ' A failed surface-angle lookup on either side jumps straight to the wedge route.
                If Not SingleStageSurfaceAlpha(WX0, ST, True, xs) Then GoTo OutOfHere
            Else  'right side
                If Not SingleStageSurfaceAlpha(WX0, ST, False, xs) Then GoTo OutOfHere
            End If
            For i = 0 To VER_Ndiv
                Dim MyS1 As Soil = SoilAt_XYZ(MyN, xs, UdrawL(i), ST, MyB, MyW, MySoils, tempUserCode, False, DS, False, False, False)
                ' Friction angle is converted to radians. Ka holds cohesion divided by Uex rather
                ' than a coefficient, and ACT_Pav is handed with each depth to the surcharge
                ' routine.
                Ud(i) = MyS1.FR * Pi / 180
                Ka(i) = MyS1.c / Uex
                ACT_Pav(i) = MyS1.v
                ACT_P(i) = Water_UatXYZ(MyN, GWT, MyW, ST, ST, xs, UdrawL(i), 0, MyU, DS.ProjectInfo, DS)
                ' Effective vertical stress uses the water elevation found once at xs and the pore
                ' pressure just computed for this depth.
                B(i) = SVE(MyN, xs, UdrawL(i), AD, ACT_P(i), ST, MyB, MyW, True, MyU, MySoils, DS, R, False, tempUserCode, False)
                ' uTEstat is assigned only here, so with UseWallFRA off it stays 0, and tan(0)
                ' removes wall friction from FZfriction.
                If ST.UseWallFRA Then
                    Select Case MyW.DFrictionType
                        Case 0
                            uTEstat = 0
                        Case 1 ' defined percentage of layer's friction
                            uTEstat = Ud(i) * MyW.DFRP / 100.0#
                        Case 2 ' defined user's angle
                            uTEstat = MyW.DFR * PI / 180.0#
                    End Select
                End If
                friction_Wx(i) = uTEstat
                Dim WX As Double = 0.0#
                Dim x1 As Double
                If DR_Side <= 0 Then 'left side all positive side, return positive angle
                    ' Slope is measured from xs to a point on the retained side, offset by one
                    ' third of the depth below yt; 6 below the top gives an offset of 2. ISDN
                    ' records the side for the surcharge calls.
                    x1 = xs - (yt - UdrawL(i)) / 3.0#
                    WX = SurfaceAngle_X1X2(MyN, xs, x1, ST, MyW)
                    ISDN = 1
                Else 'right side
                    x1 = xs + (yt - UdrawL(i)) / 3.0#
                    WX = SurfaceAngle_X1X2(MyN, xs, x1, ST, MyW)
                    ISDN = -1
                End If
                ' At the top point x1 equals xs, so the span has zero length; non-finite or NaN
                ' slopes such as this are treated as level ground.
                If (Double.IsNegativeInfinity(WX) Or Double.IsPositiveInfinity(WX)) Then WX = 0
                If Double.IsNaN(WX) Then WX = 0

                Select Case TYPP
                    Case 0 'vertical method
                        Dim SolidL As Integer =
                            LayerAt_XYZ(MyN, xs, UdrawL(i), ST, MyB, MyW, DS, False)
                        ' A layer index of zero or less leaves the coefficient at 0, so that point
                        ' carries no soil pressure.
                        If SolidL > 0 Then
                            ACT_Pa_Surch(i) = MyB.Ko(SolidL) * (1 + Sin(WX))
                        End If
                        Ka(i) = 0 'set coh to zero, in vertical method
                    Case 1 'COULOMB method
                        ACT_Pa_Surch(i) =
                                            Coulomb_Ka(Ud(i), PI / 2.0#, WX, uTEstat, True, True)
                        i = i
                    Case 2 'rankine
                        ' Rankine uses (1+sinφ)/(1−sinφ), for example 3.0 for φ = 30°, and sets
                        ' FAactive to +1 so that cohesion adds.
                        ACT_Pa_Surch(i) = ((1 + Sin(Ud(i))) / (1 - Sin(Ud(i))))
                        FAactive = 1
                End Select
            Next

            'determine pa surcharge
            Dim ACT_Pa_SURCHG_A As Double
            Dim K_red As Double
            m = 0
            i = 0
            With DS
                ' Surcharge stress at the top point seeds K_red; each pass of the loop then reuses
                ' the previous bottom value as the next top.
                K_red = MOD_DesignSections.Calculate_SX3D_AtPoint(MyN, MOD_Buildings.Buildings, ModMain.Footings, .LineLoads, .Surcharges,
                                                                  xs, MyW.Y, UdrawL(i), ACT_Pav(i), ST, MyW, DS, ISDN, THETArad, tempUserCode, DR_Side, SoilCase1, UseStandardFactorB, StandardFactor, False, TESTTIME)
            End With
            ' With FAactive = -1, a returned stress of 12 gives K_red = 12, and a negative one
            ' gives 0.
            K_red = Max(-K_red * FAactive, 0)
            For i = 0 To VER_Ndiv - 1
                'add calculation of acum horizontal force
                iip = i + 1
                ' Soil pressure at both ends of the step is K·σv' plus FAactive·2c·√K, floored at
                ' zero so no tension is carried; K = 0.33, σv' = 60 and c = 5 give 19.8 − 5.74 ≈
                ' 14.1.
                Pai = Max(ACT_Pa_Surch(i) * B(i) + FAactive * 2 * Ka(i) * Sqrt(ACT_Pa_Surch(i)), 0)
                Paii = Max(ACT_Pa_Surch(iip) * B(iip) + FAactive * 2 * Ka(iip) * Sqrt(ACT_Pa_Surch(iip)), 0)
                If AddWaterB = True Then
                    Pai = Pai + ACT_P(i)
                    Paii = Paii + ACT_P(iip)
                End If
                ' Trapezoid rule gives the soil force, plus water when requested, over this step.
                DX = dz * (Pai + Paii) / 2
                ACT_Pa_SURCHG_A = Max(-Calculate_SX3D_AtPoint(MyN, _
                    MOD_Buildings.Buildings, ModMain.Footings, DS.LineLoads, DS.Surcharges, xs, _
                           MyW.Y, UdrawL(i + 1), ACT_Pav(i + 1), ST, _
                                   MyW, DS, ISDN, THETArad, tempUserCode, DR_Side, SoilCase1, UseStandardFactorB, StandardFactor, False, TESTTIME) * FAactive, 0)
                ' Wall friction uses the end pressures before surcharge is added and before the
                ' drive factor is applied.
                FZACCUM = FZACCUM + (Pai * Tan(friction_Wx(i)) + Paii * Tan(friction_Wx(iip))) * dz / 2
                DXp = dz * (K_red + ACT_Pa_SURCHG_A) / 2
                horizontalFORCEdz = DX * FS_DriveActive + DXp
                ' Surcharge is added to the end pressures only to locate the step's centroid; the
                ' force already includes it through DXp.
                Pai = Pai + K_red
                Paii = Paii + ACT_Pa_SURCHG_A
                Dzcff = 0
                If DX <> 0 Then
                    ' TrapezoidRight_Center returns a distance down from the step top, so
                    ' UdrawL(i) − Dzcff is the centroid elevation and the product is a moment
                    ' about elevation zero. Steps whose soil force is zero add nothing to the
                    ' moment sum.
                    Dzcff = TrapezoidRight_Center(dz, Pai, Paii)
                    DF_StepI1 = DF_StepI1 + horizontalFORCEdz * (UdrawL(i) - Dzcff)
                End If
                Pa = Pa + horizontalFORCEdz
                ' Carries the bottom surcharge forward as the next step's top, so each point is
                ' computed only once.
                K_red = ACT_Pa_SURCHG_A
            Next
            ' Resultant elevation is moment divided by force; with no force it falls back to
            ' mid-slice, for example 5 for ys = 0 and yt = 10.
            If Pa <> 0 Then
                Ycenter = DF_StepI1 / Pa
            Else
                Ycenter = ys + (yt - ys) / 2.0#
            End If
            If TESTTIME Then
            End If
            FZfriction = FZACCUM
            ' Jumps past the wedge route so the profile result stands.
            GoTo Outahere
        End If
OutOfHere:
        Dim FoundOK As Boolean = True
        Dim uFY As Double = 0
        Dim SurfaceCoulomb As Double
        Dim RXact() As Double, FX() As Double, Y_FX() As Double
        Dim OUTtempECHO As String
        Try
            ' uFY (0) is passed as the wedge friction tangent; FX receives per-layer force
            ' increments and Y_FX their resultant elevations.
            SurfaceCoulomb = GenerateEquivalentKa_wedge(MyN, DS, uFY, RXact, FX, Y_FX, xs, ys, VER_Ndiv,
                                                                      MyB, MySoils, tempUserCode, DR_Side,
                                                                      FZfriction, SoilCase1, UseStandardFactorB,
                                                                      StandardFactor, UseCustomLineMode, FwaterX,
                                                                      ZwaterX, FoundOK, OUTtempECHO, vbTab)
            ' Moment about ys divided by total force gives the lever above ys; it is used only
            ' when both are positive, otherwise Ycenter stays at ys.
            Dim uYMOM As Double = RT_FxCalculateMoments(ys, FX, Y_FX)
            Ycenter = ys
            If uYMOM > 0 And SurfaceCoulomb > 0 Then
                Ycenter = ys + uYMOM / SurfaceCoulomb
            End If
        Catch ex As Exception
            i = i
        End Try
        ' If an exception occurs inside the wedge call, the force stays 0 and Ycenter keeps the
        ' value it came in with.
        Pa = SurfaceCoulomb
Outahere:
        Dim ytop As Double = ys + R.H
        ' Both routes end here, so the FwaterX and ZwaterX computed now overwrite any values the
        ' wedge route wrote.
        FwaterX = Water_between_two_points(DS, MyN, xs, ys, ytop, ZwaterX)
        Fhorizontal_VSliceSoil = Pa
    End Function
    ''' <summary>
    ''' Tries a fan of planar wedges through the slice base at (xs, ys) and returns the governing
    ''' horizontal force among them.
    ''' </summary>
    Function Fhorizontal_VsliceSoilWedgeAnalysis(ByRef TYPP As Integer, ByRef tanD As Double, _
                                    ByVal MyN As Integer, _
                                    ByRef xs As Double, ByRef ys As Double,
                                    ByRef VER_Ndiv As Integer,
                                    ByVal MyB As Boring, ByRef MySoils() As Soil, _
                                    ByRef tempUserCode As General_SoilCode,
                                    ByRef DS As DesignSection,
                            ByVal DR_Side As Integer,
                            ByRef FZfriction As Double,
                            ByRef SoilCase1 As Integer,
                            ByRef UseStandardFactorB As Boolean,
                            ByRef StandardFactor As Double,
                            ByRef UseCustomLineMode As Boolean,
                            ByRef FwaterX As Double,
                                            ByRef ZwaterX As Double,
                                            ByRef OptionIncludeWaterOnSidesB As Boolean) As Double

        Dim AoldB() As Double, BoldB() As Double
        'now find active wedge
        Dim MySurfL As New SurfaceLine
        Dim myS1 As Soil
        Dim mySlide As New SlidingSurface
        Dim SlidesubcaseOUT As SlopePoint
        Const ini_angle_factor As Double = 1.0
        Dim Fy As Integer
        Dim useini_angle_factorB As Boolean = True
        Dim xCdef As Double
        Dim Ca As Double
        Dim deltaA As Double
        Dim AactiveMin As Double
        Dim aactivemax As Double
        Dim JGint As Integer
        Dim FlowP As Boolean
        Dim MAXFORCE As Double
        Dim y As Double
        ' Soil is sampled just inside the retained side and just above the base, so a layer
        ' boundary lying exactly at xs or ys does not decide which soil is read.
        Dim X As Double = xs + 0.001 * DR_Side
        y = ys + 0.001
        myS1 = SoilAt_XYZ_BASE(MyN, X, y, DS, MyB, MySoils, tempUserCode, True, False, False)
        FlowP = False
        If DR_Side <= 0 Then 'left side all positive side, return positive angle
            ' useini_angle_factorB is set True just above, so the first branch of each pair is the
            ' one taken here.
            If useini_angle_factorB Then
                ' xCdef is the angle the range formulas give for a multiplier of 1: 90° + Ca on
                ' the left and 90° − Ca on the right.
                xCdef = 3 * PI / 4 - myS1.FR / 2.0#
                Ca = ini_angle_factor * PI / 4 - myS1.FR / 2.0#
                ' Bounds scale tan(Ca) by the stage's Wedge_ACTmin and Wedge_ACTmax. They are then
                ' shifted by 90° on the left or mirrored about 90° on the right; with FR = π/6 and
                ' a multiplier of 1, the left bound is π/2 + π/6.
                AactiveMin = Atan(DS.Stages(MyN).Wedge_ACTmin * Tan(Ca))
                aactivemax = Atan(DS.Stages(MyN).Wedge_ACTmax * Tan(Ca))
                AactiveMin = AactiveMin + PI * 0.5
                aactivemax = aactivemax + PI * 0.5
            Else
                xCdef = 3 * PI / 4 + myS1.FR / 2.0#
                Ca = ini_angle_factor * PI / 4 + myS1.FR / 2.0#
                AactiveMin = Atan(DS.Stages(MyN).Wedge_ACTmin * Tan(Ca))
                aactivemax = Atan(DS.Stages(MyN).Wedge_ACTmax * Tan(Ca))
                AactiveMin = AactiveMin + PI * 0.5
                aactivemax = aactivemax + PI * 0.5
            End If
        Else 'right side
            If useini_angle_factorB Then
                xCdef = PI / 4 + myS1.FR / 2.0#
                Ca = ini_angle_factor * PI / 4 - myS1.FR / 2.0#
                AactiveMin = Atan(DS.Stages(MyN).Wedge_ACTmin * Tan(Ca))
                aactivemax = Atan(DS.Stages(MyN).Wedge_ACTmax * Tan(Ca))
                AactiveMin = PI * 0.5 - AactiveMin
                aactivemax = PI * 0.5 - aactivemax
            Else
                xCdef = PI / 4 - myS1.FR / 2.0#
                Ca = ini_angle_factor * PI / 4 + myS1.FR / 2.0#
                FlowP = True
                AactiveMin = Atan(DS.Stages(MyN).Wedge_ACTmin * Tan(Ca))
                aactivemax = Atan(DS.Stages(MyN).Wedge_ACTmax * Tan(Ca))
                AactiveMin = PI * 0.5 - AactiveMin
                aactivemax = PI * 0.5 - aactivemax
            End If
        End If
        ' One trial per half degree of span, with at least 5 trials; a 20° span gives 40.
        Dim Nslices As Integer = CInt(Abs(AactiveMin - aactivemax) / (PI / 360))
        Nslices = Max(Nslices, 5)
        deltaA = (aactivemax - AactiveMin) / Nslices
        ' Equal bounds would give a zero step, so half a degree is used instead.
        If deltaA = 0 Then
            deltaA = PI / 360
        End If
        mySlide.SetGroundSurfaceArray(MyN, DS, AoldB, BoldB, True)
        Dim AsliceB(Nslices) As Double
        Dim BsliceB(Nslices) As Double
        For JGint = 0 To Nslices
            AsliceB(JGint) = AactiveMin + deltaA * JGint
        Next
        ' The last angle is pinned to the upper bound so that rounding in deltaA cannot miss it.
        AsliceB(Nslices) = aactivemax
        Call Path_Insert_Xintersect(AsliceB, BsliceB, xCdef)
        ' The upper bound is read again after the arrays and xCdef were handed on, rather than
        ' assumed to equal Nslices.
        Fy = AsliceB.GetUpperBound(0)
        For JGint = 0 To Fy
            MySurfL.Generate_SurfaceFromAngleAndPoint(MySurfL, AsliceB(JGint), xs + 0.001 * DR_Side, ys, AoldB, BoldB)
            mySlide.DR_Side = DR_Side
            ' Reset before every trial because it is passed ByRef; the value left after the final
            ' trial decides between max and min below.
            useini_angle_factorB = True
            ' FZfriction, FwaterX and ZwaterX are handed to every trial, so each trial can
            ' overwrite them.
            BsliceB(JGint) = mySlide.CustomSurface_HorizontalForce(FlowP, useini_angle_factorB, _
                                                         tanD, MyN, DS, tempUserCode, MyB, MySoils, _
                                                         DS.SlopeSR(0), SlidesubcaseOUT, ini_angle_factor, 0, SoilCase1,
                                                         AoldB, BoldB, UseCustomLineMode, MySurfL, False, 0.0, 0.0, False, False, True, FZfriction, FwaterX, ZwaterX, OptionIncludeWaterOnSidesB)
        Next JGint
        ' True picks the largest trial force and False the smallest.
        If useini_angle_factorB = True Then
            MAXFORCE = Array_FindMax(BsliceB)
        Else
            MAXFORCE = Array_FindMin(BsliceB)
        End If
        Fhorizontal_VsliceSoilWedgeAnalysis = MAXFORCE
    End Function
    ''' <summary>
    ''' Runs the wedge search down to the bottom of each boring layer and stores the cumulative
    ''' forces in RXact, their positive increments in FX and each increment's resultant elevation in
    ''' y_FX. It logs to tempECHO and returns the summed increments.
    ''' </summary>
    Function GenerateEquivalentKa_wedge(ByRef MyN As Integer, ByRef DS As DesignSection, _
                                  ByRef tanD As Double, _
                                  ByRef RXact() As Double, ByRef FX() As Double, _
                                  ByRef y_FX() As Double, _
                                  ByRef xs As Double, ByRef ys As Double,
                                  ByRef VER_Ndiv As Integer,
                                  ByVal MyB As Boring, ByRef MySoils() As Soil, _
                                  ByRef tempUserCode As General_SoilCode, _
                                  ByVal DR_Side As Integer, _
                                  ByRef FZfriction As Double, _
                                  ByRef SoilCase1 As Integer,
                                  ByRef UseStandardFactorB As Boolean,
                                  ByRef StandardFactor As Double,
                                  ByRef UseCustomLineMode As Boolean,
                                  ByRef FwaterX As Double,
                                            ByRef ZwaterX As Double,
                                            ByRef OptionIncludeWaterOnSidesB As Boolean,
                                  ByRef tempECHO As String, ByRef tempSpace As String) As Double
        Dim newSpace As String = tempSpace + tempSpace
        Dim i As Integer, iip As Integer
        ' Layer tops come from MyB.EL at indices 1 to nR, and slot nR + 1 holds the slice base, so
        ' layer i spans zAexcav(i) to zAexcav(i + 1); slot 0 is unused.
        Dim nR As Integer = MyB.EL.GetUpperBound(0)
        Dim uNL As Integer
        Dim zAexcav(nR + 1) As Double
        ReDim RXact(nR)
        Dim uto As Double, Ub As Double, Uy As Double
        Dim UHNB As Double = 0.01
        Dim UERRORL As Double = 0.0000001
        Dim ymax As Double, Adi As Double, ULi As Double
        Dim uGTop As Double
        Dim AsurfL() As Double, BsurfL() As Double
        Dim zminA As Double
        Dim iwall As Integer
        Dim myaaret As Double
        Dim MyS As Soil
        Dim faka As Double
        Dim SvB As Double, Fx_PG As Double
        Dim FX_PG_A As Double, FX_PG_b As Double
        Dim ua() As Double
        Dim QuadA As Double, QuadB As Double, QuadC As Double
        Dim UT1 As Double, uTING2 As Double
        Dim ugu As Double, Uz As Double, Uyz As Double
        Dim Uai As Integer
        For i = 1 To nR
            zAexcav(i) = MyB.EL(i)
        Next
        'find ground surface elevation at xs
        If DR_Side <= 0 Then
            iip = DS.Stages(MyN).SurfaceL.GetUpperBound(0)
            ReDim AsurfL(iip)
            ReDim BsurfL(iip)
            For i = 0 To iip
                AsurfL(i) = DS.Stages(MyN).SurfaceL(i).X
                BsurfL(i) = DS.Stages(MyN).SurfaceL(i).Y
            Next
            Find_Path_surfaceY_at_x(AsurfL, BsurfL, xs, zminA, uNL)
        Else
            iip = DS.Stages(MyN).SurfaceR.GetUpperBound(0)
            ReDim AsurfL(iip)
            ReDim BsurfL(iip)
            For i = 0 To iip
                AsurfL(i) = DS.Stages(MyN).SurfaceR(i).X
                BsurfL(i) = DS.Stages(MyN).SurfaceR(i).Y
            Next
            Find_Path_surfaceY_at_x(AsurfL, BsurfL, xs, zminA, uNL)
        End If
        uGTop = zminA
        Dim BOTTOM_Y As Double = ys
        zAexcav(nR + 1) = BOTTOM_Y
        myaaret = -1
        iwall = DS.Stages.GetUpperBound(0)
        ' The first layer top is raised to at least the ground elevation.
        zAexcav(1) = Max(zAexcav(1), zminA)
        For i = 1 To nR - 1
            ' The layer bottom is clipped to the slice base. A layer is analysed only if its top
            ' is above the base and its clipped bottom is below ground.
            ymax = Max(BOTTOM_Y, zAexcav(i + 1))
            If zAexcav(i) > BOTTOM_Y And ymax < uGTop Then
                tempECHO = tempECHO + tempSpace + tempSpace + "*Start active wedge analysis" + _
                    " Layer " + CStr(i) + ", Layer top Elevation= " + CStr(zAexcav(i)) + ", Bottom Elevation= " + CStr(ymax) + vbCrLf
                ' Each call runs the wedge from the ground down to this layer's bottom, so
                ' RXact(i) is cumulative rather than this layer's force alone.
                uto = Fhorizontal_VsliceSoilWedgeAnalysis _
                                (0, tanD, MyN, xs, ymax, 20,
                                             MyB, MySoils, tempUserCode, DS, DR_Side, FZfriction,
                                             SoilCase1, UseStandardFactorB, StandardFactor,
                                             UseCustomLineMode, FwaterX, ZwaterX,
                                             OptionIncludeWaterOnSidesB)
                RXact(i) = uto
                tempECHO = tempECHO + tempSpace + tempSpace _
                          + "*End active wedge Layer " + CStr(i) + ". Total wedge forces with factors RXact = " + CStr(Round(RXact(i), 2)) + vbCrLf
            End If
        Next
        'last layer 
        i = nR
        tempECHO = tempECHO + tempSpace + tempSpace + "*Start active wedge analysis" + _
                   " Layer " + CStr(i) + ": Top elevation= " + CStr(uGTop) + ", Layer top Elevation= " + CStr(zAexcav(i)) + ", Bottom Elevation= " + CStr(BOTTOM_Y) + vbCrLf
        ' The last layer always runs, down to ys, so RXact(nR) is the full-depth force.
        uto = Fhorizontal_VsliceSoilWedgeAnalysis _
                                           (0, tanD, MyN, xs, ys, 20, _
                                             MyB, MySoils, tempUserCode, DS, DR_Side, FZfriction, SoilCase1, UseStandardFactorB, StandardFactor, UseCustomLineMode, FwaterX, ZwaterX, OptionIncludeWaterOnSidesB)
        RXact(i) = uto
        tempECHO = tempECHO + tempSpace + tempSpace _
                  + "*End active wedge Layer " + CStr(i) + ". Total wedge forces with factors RXact = " + CStr(Round(RXact(i), 2)) + vbCrLf
        'calculate increment in force
        ReDim FX(nR)
        Dim uPrevR As Double = 0.0#
        For i = 1 To nR
            ' Increments are taken against the last nonzero cumulative value and floored at zero;
            ' RXact of 10, 0, 25 gives FX of 10, 0, 15.
            FX(i) = RXact(i) - uPrevR
            FX(i) = Max(FX(i), 0.0#)
            If RXact(i) <> 0 Then uPrevR = RXact(i)
        Next i
        ReDim ua(nR)
        ' After the loop i equals nR + 1, so y_FX gets nR + 2 slots.
        ReDim y_FX(i)
        Uai = 0
        For i = 1 To nR
            Uai = Uai + 1
            ' Layers with no positive increment keep y_FX at 0, and their zero force adds nothing
            ' to the moment sum.
            If FX(i) > 0 Then
                If (zAexcav(i) > BOTTOM_Y) And (zAexcav(i + 1) <= uGTop) Then
                    MyS = SoilAt_XYZ_BASE(MyN, xs, 0.5 * (zAexcav(i) + zAexcav(i + 1)), DS, MyB, MySoils, tempUserCode, True, False, False)
                    ' The layer is clipped to ground and to the slice base before stresses and
                    ' pore pressures are read.
                    Adi = Min(zAexcav(i), uGTop)
                    ULi = Max(zAexcav(i + 1), BOTTOM_Y)
                    Uy = Water_UatXYZ(MyN, DS, xs, Adi, 0.0#, DS.ProjectInfo)
                    Ub = Water_UatXYZ(MyN, DS, xs, ULi, 0.0#, DS.ProjectInfo)
                    SvB = SVE(MyN, xs, Adi, faka, Uy, MyB, False, DS.ProjectInfo.UnitSystem, MySoils, DS, False, UseCustomLineMode, tempUserCode, False)
                    Fx_PG = SVE(MyN, xs, ULi, faka, Ub, MyB, False, DS.ProjectInfo.UnitSystem, MySoils, DS, False, UseCustomLineMode, tempUserCode, False)
                    ' The quadratic is built from the effective stresses at the layer top and
                    ' bottom, the cohesion, and the increment spread over the full layer
                    ' thickness, so consecutive boring elevations must differ. The larger root,
                    ' floored at zero, is the square root of ua.
                    QuadA = SvB + Fx_PG
                    QuadC = -4.0 * MyS.c
                    QuadB = -2.0 * FX(i) / Abs(zAexcav(i) - zAexcav(i + 1))
                    Solve_Quadratic(UT1, uTING2, QuadA, QuadC, QuadB)
                    ' Example with c = 0, SvB = 50, Fx_PG = 100, FX = 75 and a layer 4 thick:
                    ' 150s² − 37.5 = 0 gives s = 0.5 and ua = 0.25, and the trapezoid 4·(0.25·50 +
                    ' 0.25·100)/2 returns 75.
                    ua(i) = Max(UT1, uTING2)
                    ua(i) = Max(ua(i), 0)
                    ua(i) = ua(i) * ua(i)
                    FX_PG_A = ua(i) * SvB - 2.0 * MyS.c * Sqrt(ua(i))
                    FX_PG_b = ua(i) * Fx_PG - 2.0 * MyS.c * Sqrt(ua(i))
                    ' When both end pressures are non-negative, the resultant is the trapezoid
                    ' centroid between Adi and ULi.
                    If FX_PG_A >= 0 And FX_PG_b >= 0 Then
                        Find_Centroid_TrapezoidVals(xs, Adi, xs, FX_PG_A, ULi, FX_PG_b, ugu, y_FX(i))
                    Else
                        ' Otherwise part of the layer is in tension. ugu = 2c/√ua is the stress at
                        ' which pressure is zero, Uz is its elevation by linear interpolation, and
                        ' the resultant sits a third of the way up from ULi to Uz. With Adi = 10,
                        ' ULi = 6, SvB = 20, Fx_PG = 60 and ugu = 30, Uz = 9 and y_FX = 7.
                        ugu = 2.0 * MyS.c * Sqrt(ua(i)) / ua(i)
                        Uz = Adi - (ugu - SvB) * (Adi - ULi) / (Fx_PG - SvB)
                        Uyz = (Uz - ULi) / 3.0#
                        y_FX(i) = ULi + Uyz
                    End If
                End If
            End If
        Next
        tempECHO = tempECHO + vbCrLf
        For i = 1 To nR
            ' The returned force is the sum of increments; when the cumulative forces never
            ' decrease, this equals RXact(nR).
            GenerateEquivalentKa_wedge = GenerateEquivalentKa_wedge + FX(i)
        Next
    End Function

    ''' <summary>
    ''' Returns the moment of the increments about yB, adding each Fx(I) times its height yC(I) −
    ''' yB. FX(0) from GenerateEquivalentKa_wedge is never assigned, so it adds nothing. Fx of 10 at
    ''' 7 and 20 at 3 with yB = 0 gives 130, and the caller's lever is 130/30 ≈ 4.33. An exception
    ''' ends the sum early and returns the partial total.
    ''' </summary>
    Function RT_FxCalculateMoments(ByRef yB As Double, ByRef Fx() As Double, ByRef yC() As Double) As Double
        Try
            Dim Imax As Integer = Fx.GetUpperBound(0)
            For I = 0 To Imax
                RT_FxCalculateMoments = RT_FxCalculateMoments + Fx(I) * (yC(I) - yB)
            Next
        Catch ex As Exception

        End Try
    End Function
End Module
