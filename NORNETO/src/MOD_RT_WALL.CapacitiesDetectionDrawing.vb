' Calculates, checks and draws a retaining-wall cross-section that is described by a closed
' outline (R.X, R.Y) with per-edge reinforcement. The surcharge routine turns flagged outline
' lines and the base reaction into strip loads and adds the resulting pressures to the wall's
' QpresI/QpresJ arrays for one stage. The moment and shear capacity routines rebuild a temporary
' rectangular Slab at each wall node elevation with RT_Wall_GetSlabAtZ and store per-node
' capacities back on the Wall. The point-classification functions rely on horizontal and vertical
' cuts through the outline. The drawing routines render the outline, its main bars and its
' shrinkage bars in screen coordinates.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports NORNETO.MODprojectInfo
Imports System.Math
Imports NORNETO.Mod_Math
Imports NORNETO.MODgraphs
Imports NORNETO.MOD_Concrete
Imports NORNETO.MOD_Slabs
Imports NORNETO.ModMain


Partial Module MOD_RT_WALL

    ''' <summary>
    ''' For stage MyN, each RL line flagged IsAtBot or IsKey becomes a two-point strip, and then the
    ''' base reaction becomes one more strip. The pressure at every wall node at or below the side's
    ''' surface elevation is added to QpresI and QpresJ, so earlier contents of those arrays are
    ''' accumulated rather than replaced.
    ''' </summary>
    Public Sub CALC_RT_Wall_ImpactSurchargeBearing(ByVal MyN As Integer, _
    ByRef R As RT_Wall, ByRef MyW As Wall, ByVal MyST As Stage, _
    ByVal Windex As Integer, ByRef DS As DesignSection)

        Dim j As Integer
        Dim N2 As Integer

        Dim ExP As Integer
        Dim EyP As Integer
        Dim N As Integer
        Dim M As Integer
        Dim MINx As Double
        Dim Maxy As Double
        Dim SoilCodeMultip As Double


        'Legend -------------------------------------------------------------------
        'Static surcharge is q
        'Dynamic surcharge is qd

        Dim H As Double
        Dim i As Integer
        Dim Qi, Qj As Double

        Dim Sur As Surcharge
        Dim Sur2 As Surcharge
        Dim Dp As Dpoint

        Dim xRetWall As Double
        Dim OKSur As Double

        ' Only a starting value: H is set from nPoissonI or nPoissonJ before each SH_StripLoad
        ' call below.
        H = 0.35

        'Uniform load----------------------------------------------------------
        'Static Uniform surcharge

        'SoilCode Multiplier
        SoilCodeMultip = 1
        ' The soil-code factor F_LV scales every pressure added here; it stays 1 when soil codes
        ' are not in use.
        If MyST.SoilCode_Use Then
            SoilCodeMultip = SoilCodes(MyST.SoilCode_Index).S(MyST.SoilCode_Case).F_LV
        End If

        ' GetUpperBound throws when RL is Nothing, so a wall without lines returns without adding
        ' any pressure.
        Try
            N = (R.RL.GetUpperBound(0))
        Catch ex As Exception
            Exit Sub
        End Try


        ' Sur holds two end points and one column per stage, but only column MyN is filled by this
        ' routine.
        M = DS.Stages.GetUpperBound(0)
        ReDim Sur.X(1)
        ReDim Sur.Z(1, M)
        ReDim Sur.IsActive(M)
        ReDim Sur.qX(1, M)
        ReDim Sur.qZ(1, M)
        Sur.WallIndex = Windex

        For j = 0 To n

            'Static load
            If R.RL(j).IsAtBot(0) Or R.RL(j).IsKey(0) Then
                ExP = (R.RL(j).xp.GetUpperBound(0))
                EyP = (R.RL(j).yp.GetUpperBound(0))

                Sur.X(0) = R.RL(j).xp(0)
                Sur.X(1) = R.RL(j).xp(ExP)
                Sur.Z(0, MyN) = R.RL(j).yp(0)
                Sur.Z(1, MyN) = R.RL(j).yp(ExP)
                Sur.qZ(0, MyN) = (R.RL(j).sy(0, MyN))
                Sur.qZ(1, MyN) = (R.RL(j).sy(ExP, MyN))

                ' At each end the horizontal intensity is the larger of the sxi and sxj values.
                Sur.qX(0, MyN) = Max(R.RL(j).sxi(0, MyN), R.RL(j).sxj(0, MyN))
                Sur.qX(1, MyN) = Max(R.RL(j).sxi(ExP, MyN), R.RL(j).sxj(ExP, MyN))

                Sur.IsSurface = True

                ' A level line (equal end elevations) keeps only its vertical load; its horizontal
                ' intensity is zeroed.
                If R.RL(j).yp(0) = R.RL(j).yp(ExP) Then
                    Sur.qX(0, MyN) = 0
                    Sur.qX(1, MyN) = 0
                    Sur.IsSurface = True
                End If

                ' A vertical line (equal end X) keeps only its horizontal load and is marked as
                ' not a surface strip. Example: xp(0) = xp(ExP) = 2 gives qZ = 0 at both ends.
                If R.RL(j).xp(0) <> R.RL(j).xp(ExP) Then
                Else
                    Sur.qZ(0, MyN) = 0
                    Sur.qZ(1, MyN) = 0
                    Sur.IsSurface = False
                End If


                ' The side is chosen from the strip's start X. At or left of MyW.X it loads the
                ' left face and is limited by the last left surface point. At or right of MyW.X +
                ' MyW.W it loads the right face and is limited by the first right surface point.
                ' Anything between sets OKSur to 0, which multiplies every result to zero.
                Select Case Sur.X(0)
                    Case Is <= MyW.X 'Active Side

                        xRetWall = MyW.X
                        N = MyST.SurfaceL.GetUpperBound(0)
                        MINx = MyST.SurfaceL(N).Y
                        OKSur = 1
                    Case Is >= MyW.X + MyW.W
                        xRetWall = MyW.X + MyW.W
                        N = 0
                        MINx = MyST.SurfaceR(0).Y
                        OKSur = 1
                    Case Else
                        OKSur = 0
                End Select

                Dp.X = xRetWall


                Dim OKOutcrop As Boolean
                ' A surface strip is treated as an outcrop strip in the SH_StripLoad call.
                OKOutcrop = Sur.IsSurface

                For i = 0 To MyW.Nd
                    Dp.Y = MyW.EL(i)

                    ' Nodes above the surface elevation of the loaded side receive no pressure
                    ' from this strip.
                    If MyW.EL(i) <= MINx Then


                        H = MyW.nPoissonI(i)
                        Qi = OKSur * SH_StripLoad(Sur, MyN, Dp, H, OKOutcrop, MyST, MyW, DS, False, Sur.CutOffAboveElevation) * SoilCodeMultip
                        H = MyW.nPoissonJ(i)
                        Qj = OKSur * SH_StripLoad(Sur, MyN, Dp, H, OKOutcrop, MyST, MyW, DS, False, Sur.CutOffAboveElevation) * SoilCodeMultip


                        MyW.QpresI(i, MyN) = MyW.QpresI(i, MyN) + Qi
                        MyW.QpresJ(i, MyN) = MyW.QpresJ(i, MyN) + Qj

                    End If
                Next


            End If

        Next


        'Static bearing
        Sur.X(0) = R.X(0)
        ' The bearing strip spans the base from R.X(0) across width R.B, at the base elevation
        ' R.Y(0).
        Sur.X(1) = R.X(0) + R.B
        Sur.Z(0, MyN) = R.Y(0)
        Sur.Z(1, MyN) = R.Y(0)

        ' The bearing reaction is applied only as a horizontal intensity, so its vertical part is
        ' zero.
        Sur.qZ(0, MyN) = 0
        Sur.qZ(1, MyN) = 0


        ' Uniform intensity is the base force spread over the base width. Example: tBase = 60 and
        ' B = 3 give 20.
        Qi = R.tBase(MyN) / R.B

        Select Case Sur.X(0)
            Case Is <= MyW.X 'Active Side
                xRetWall = MyW.X
                N = MyST.SurfaceL.GetUpperBound(0)
                MINx = MyST.SurfaceL(N).Y
                OKSur = 1
                Qi = Qi * 1
            Case Is >= MyW.X + MyW.W
                xRetWall = MyW.X + MyW.W
                N = 0
                MINx = MyST.SurfaceR(0).Y
                OKSur = 1
                ' A strip on the right side gets the opposite sign, so the example above becomes
                ' −20.
                Qi = Qi * -1
            Case Else
                OKSur = 0
        End Select

        Sur.qX(0, MyN) = Qi
        Sur.qX(1, MyN) = Qi

        Dp.X = xRetWall

        ' The bearing strip is always passed to SH_StripLoad as a surface outcrop (True).
        Sur.IsSurface = True


        For i = 0 To MyW.Nd
            Dp.Y = MyW.EL(i)

            If MyW.EL(i) <= MINx Then


                H = MyW.nPoissonI(i)
                Qi = OKSur * SH_StripLoad(Sur, MyN, Dp, H, True, MyST, MyW, DS, False, Sur.CutOffAboveElevation) * SoilCodeMultip  ' = 0 for outcrop No Dynamic surcharge influence at outcrop
                H = MyW.nPoissonJ(i)
                Qj = OKSur * SH_StripLoad(Sur, MyN, Dp, H, True, MyST, MyW, DS, False, Sur.CutOffAboveElevation) * SoilCodeMultip


                MyW.QpresI(i, MyN) = MyW.QpresI(i, MyN) + Qi
                MyW.QpresJ(i, MyN) = MyW.QpresJ(i, MyN) + Qj

            End If
        Next

    End Sub


    ''' <summary>
    ''' For each wall node, a slab is built at the node elevation and its right and left moment
    ''' capacities are stored in MULTR and MULTL for stage MyN. Without wall axial load,
    ''' Mn_Conc_Rect is used with the axial value MyP(i) and Codes(0). With wall axial load,
    ''' Mu_RectConc is used, and only when Diaphragm(0).IsRect.
    ''' </summary>
    Sub Mcapacity_RetainingWall(ByRef MyW As Wall, ByRef MyP As Double(), _
    ByVal MyN As Integer, ByRef MyU As Integer, ByRef DS As DesignSection, _
    ByRef R As RT_Wall)


        Dim i As Integer
        Dim YL As Double

        Dim Cu As Double
        Dim Cd As Double
        Dim db As Double
        Dim Ass As Double
        Dim Asin As Double
        Dim a As Double

        Dim E1A As Double
        Dim E2A As Double
        Dim E1B As Double
        Dim E2B As Double
        Dim CF As Double

        Dim MyS As Slab

        ' The shrinkage minimum is recomputed only for stage 0. Any exception is swallowed so that
        ' the capacity loop still runs.
        If MyN = 0 Then
            Try
                ShrinkageAsMin_RT_Wal(R, MyW.Fc, MyW.FyRebar, MyU, DS.ConcCodeIndex)
            Catch ex As Exception
            End Try

        End If

        ' The reinforcement layers are reset once before the loop; RT_Wall_GetSlabAtZ then
        ' overwrites layer 0 at every node.
        SlabResetReinforcementLayers(MyS, 0, 0)


        For i = 0 To MyW.ND

            RT_Wall_GetSlabAtZ(R, MyW.EL(i), MyS, DS.ProjectInfo.UnitSystem, MyW.Fc, MyW.FyRebar, MyW.Econc, MyW.Esteel)

            ' The flag passed to Mn_Conc_Rect selects the side: False for the right capacity and
            ' True for the left.
            If (DS.Stages(MyN).UseWallAxial = False) Then
                If (MyW.Diaphragm(0).IsRect) Then
                    MyW.MULTR(i, MyN) = Mn_Conc_Rect(MyP(i), MyS, False, Codes(0), MyU)
                Else
                    MyW.MULTR(i, MyN) = Mn_Conc_Rect(MyP(i), MyS, False, Codes(0), MyU)
                End If

                If (MyW.Diaphragm(0).IsRect) Then
                    MyW.MULTL(i, MyN) = Mn_Conc_Rect(MyP(i), MyS, True, Codes(0), MyU)
                Else
                    MyW.MULTL(i, MyN) = Mn_Conc_Rect(MyP(i), MyS, True, Codes(0), MyU)
                End If
            End If

            If DS.Stages(MyN).UseWallAxial = True Then

                If MyW.Diaphragm(0).IsRect Then
                    ' Mu_RectConc takes its side flag the other way round: True for right and
                    ' False for left.
                    MyW.MULTR(i, MyN) = Mu_RectConc(MyS, MyP(i), True, MyU)
                End If
                If MyW.Diaphragm(0).IsRect Then
                    MyW.MULTL(i, MyN) = Mu_RectConc(MyS, MyP(i), False, MyU)
                End If

            End If


        Next


        i = i

    End Sub

    ''' <summary>
    ''' The outline is cut horizontally at elevation Z, clamped into the stem range. The cut width
    ''' becomes the section depth, and a strip of width DL becomes the section width. Bars on the
    ''' edges crossing the cut near the left and right limits become the top and bottom layers.
    ''' </summary>
    Sub RT_Wall_GetSlabAtZ(ByRef R As RT_Wall, ByRef Z As Double, _
    ByRef MySL As Slab, ByRef MyU As Integer, ByRef Fc As Double, ByRef Fy As Double, _
    ByRef Econc As Double, ByRef Esteel As Double)

        'Converts the rectangular section into slab


        Dim YL As Double
        Dim YU As Double
        Dim MY As Double
        Dim TZ As Double

        Dim N As Int32
        Dim EL1 As Double

        ' DL converts outline lengths to section units: 12 when MyU is below 2, otherwise
        ' GeneralInfo.ConvLD.
        Dim DL As Double = 12
        If MyU >= 2 Then
            DL = GeneralInfo.ConvLD
        End If

        YL = Z
        N = R.x.GetUpperBound(0)


        'Get the Bottom most  elevation -------------------------
        TZ = R.Y(0)
        YU = R.Y(0)
        For i As Integer = 0 To N
            YU = Max(YU, R.Y(i))
            TZ = Min(TZ, R.Y(i))
        Next i

        ' MY is the base elevation plus the larger of Th and Tt, which is the lowest elevation at
        ' which the cut is taken.
        MY = Max(R.Y(0) + R.Th, R.Y(0) + R.Tt)


        ' Keeps the cut 1e-10 inside the range between MY and the highest outline point, so it
        ' does not pass exactly through those vertices. Example: Y(0) = 0, Th = 0.5, Tt = 0.4 and
        ' Z = 0 give YL = 0.5 + 1e-10.
        YL = Max(YL, (MY + 1.0E-10))
        YL = Min(YL, (YU - 1.0E-10))


        Dim As1 As Double
        Dim As1N As Double
        Dim As2 As Double
        Dim As2N As Double
        Dim FAI1, FAI2 As Double
        As1 = 0
        As2 = 0


        Dim r1, R2 As Double
        Dim C1, C2 As Double
        Dim sin1, SIN2 As Double
        Dim k1, k2 As Integer
        Dim Xi, Xj As Double
        Dim NoXi, NoXj As Boolean
        Dim Slope As Double

        ' r1 and R2 receive the left and right X of the outline at the cut elevation.
        NoXi = Find_RT_Xlimits_AtEL(R, YL, r1, R2)
        sin1 = 1
        SIN2 = 0
        Slope = 0.1
        ' Section depth is the cut width in section units. Example: r1 = 1.0, R2 = 1.5 and DL = 12
        ' give 6.
        EL1 = (R2 - r1) * DL

        ' From here on sin1 holds the strip width DL, not a sine.
        sin1 = DL

        ' Edge i runs from vertex i to i + 1, so R.X and R.Y need at least one more entry than
        ' R.REB. Level edges are skipped.
        For i As Integer = 0 To R.REB.GetUpperBound(0)
            If R.Y(i) <> R.Y(i + 1) Then

                If (YL <= Max(R.Y(i), R.Y(i + 1)) And YL >= Min(R.Y(i), R.Y(i + 1))) Then

                    If R.X(i) = R.X(i + 1) Then 'Vertical line
                        Xi = R.X(i)
                    Else
                        ' SIN2 is the edge slope dy/dx, and Xi is where the edge meets the cut.
                        ' Example: edge (0,0)–(1,4) has slope 4, so YL = 2 gives Xi = 0.5.
                        SIN2 = (R.Y(i + 1) - R.Y(i)) / (R.X(i + 1) - R.X(i))
                        Xi = R.X(i) + (YL - R.Y(i)) / SIN2
                    End If

                    ' An edge within 0.1 of the left limit supplies the top layer; one within 0.1
                    ' of the right limit supplies the bottom layer.
                    If Xi <= r1 + Slope And Xi >= r1 - Slope Then

                        C1 = R.REB_C(i)
                        k1 = i
                        ' RL(i).an(0) is used below only through Sin(As1), which scales the bar
                        ' area.
                        As1 = Math.Abs(R.RL(i).an(0))


                        If R.Y(i) = R.Y(i + 1) Then 'H line
                            As1 = 0.0#
                        End If

                    ElseIf Xi <= R2 + Slope And Xi >= R2 - Slope Then

                        C2 = R.REB_C(i)
                        k2 = i
                        As2 = Math.Abs(R.RL(i).an(0))

                        If R.Y(i) = R.Y(i + 1) Then 'H line
                            As2 = 0.0#
                        End If

                    End If

                End If

            End If
        Next i


        ' If no edge matched, k1 and k2 remain 0 and edge 0's bar data is read. Bar count is strip
        ' width over spacing, and area is bar area × count × |sin|. Example: DL = 12, spacing 6,
        ' Ast = 0.31 and sin 1 give 2 bars and 0.62.
        If R.REB_Use(k1) Then
            MySL.NRtop(0) = sin1 / R.REB_S(k1)
            MySL.AsTop(0) = R.REB_Ast(k1) * MySL.NRtop(0) * Abs(Sin(As1))
            MySL.RTop(0) = R.REB(k1)
            MySL.CTop(0) = R.REB_C(k1)
        Else
            MySL.AsTop(0) = 0
        End If

        If R.REB_Use(k2) Then
            MySL.NRbot(0) = sin1 / R.REB_S(k2)
            MySL.AsBot(0) = R.REB_Ast(k2) * MySL.NRbot(0) * Abs(Sin(As2))
            MySL.RBot(0) = R.REB(k2)
            MySL.CBot(0) = R.REB_C(k2)
        Else
            MySL.AsBot(0) = 0
        End If


        ' The section is a plain rectangle: width DL, depth EL1, with Tf and Tw equal to the depth
        ' and area equal to width × depth.
        MySL.Bf = sin1
        MySL.Bw = sin1
        MySL.D = EL1
        MySL.IsRect = True
        MySL.IsSpiral = False
        MySL.IsTbeam = False
        MySL.E = Econc
        MySL.Fc = Fc
        MySL.Fy = Fy
        MySL.A = sin1 * EL1
        MySL.Name = "TEMP_RTWALL"
        MySL.W = 0
        MySL.Tf = EL1
        MySL.Tw = EL1

    End Sub


    ''' <summary>
    ''' For each node, one shear capacity is computed from a slab at the node elevation together
    ''' with the node's moment, shear and axial force. The same value is stored in both VultL and
    ''' VultR for stage MyN.
    ''' </summary>
    Sub Vcapacity_RetainingWall(ByRef MyW As Wall, ByRef MyP As Double(), _
    ByVal MyN As Integer, ByRef MyU As Integer, ByRef DS As DesignSection, _
    ByRef R As RT_Wall, ByRef CC As ConcreteCode)

        Dim i As Integer
        Dim YL As Double

        Dim CU1 As Double
        Dim CU2 As Double
        Dim CU3 As Double
        Dim CL As Double

        Dim db As Double
        Dim Ass As Double
        Dim Asin As Double
        Dim a As Double

        Dim E1A As Double
        Dim E2A As Double
        Dim E1B As Double
        Dim E2B As Double
        Dim CF As Double

        'Convert US units to M.K.S units

        CU1 = 1.0#
        CU2 = 1.0#
        CU3 = 1.0#
        Dim MyS As Slab
        ' CC.Fv multiplies the computed capacity (through CL).
        Dim CSC As Double = CC.Fv
        Dim UN As UnitConversion
        Dim VF, VR, VI, VJ As Double
        Dim Vcap As Double

        ' A converter is built only for MyU ≥ 2, from UnitConvert(MyU − 1) to UnitConvert(0).
        ' Otherwise all conversion factors stay 1.
        If MyU >= 2 Then
            UN = DetermineUnitConvertor(UnitConvert(MyU - 1), UnitConvert(0))
        End If


        For i = 0 To MyW.ND

            'Get Reinforcement-------------------
            RT_Wall_GetSlabAtZ(R, MyW.EL(i), MyS, DS.ProjectInfo.UnitSystem, MyW.Fc, MyW.FyRebar, MyW.Econc, MyW.Esteel)

            ' The slab is rebuilt at every node, so its units must be converted again each time.
            If (MyU >= 2) Then
                ModifyUnits_Slab(MyS, UN, False)
                CU1 = 1.0# / UN.F
                CU3 = UN.F
                CU2 = UN.M
            End If

            'Calculate Shear Forces
            VF = Math.Max(Math.Abs(MyW.VI(i, MyN)), Math.Abs(MyW.VJ(i, MyN)))

            If VF > 0 Then
                VR = Math.Abs(MyW.VI(i, MyN)) / VF
                VI = Math.Abs(MyW.VJ(i, MyN)) / VF
                If (VR = 1.0#) Then VJ = MyW.VI(i, MyN) Else VJ = MyW.VJ(i, MyN)
            Else
                VJ = 0.0#
            End If

            'Calculate the capacity
            CL = CU1 * CSC
            E1A = 0.0#
            E2A = 0.0#
            ' Moment and shear go into the B-side arguments with the A side left at zero. CF
            ' passes the axial force, which Vconc_Cap_Rect receives together with the stage's
            ' UseWallAxial flag.
            E1B = CU2 * MyW.M(i, MyN)
            E2B = CU3 * VJ
            CF = CU3 * MyW.P(i, MyN)
            Vcap = CL * Vconc_Cap_Rect(MyS, E1A, E2A, E1B, E2B, CF, DS.Stages(MyN).UseWallAxial, False)
            MyW.VultL(i, MyN) = Vcap
            MyW.VultR(i, MyN) = Vcap
        Next


    End Sub


    ''' <summary>
    ''' The required shrinkage area is the larger of the ratio-based area and the area of bars at
    ''' spacing S around the used perimeter. The routine also counts the shrinkage bars actually
    ''' placed on the used edges and stores that count and their area.
    ''' </summary>
    Sub ShrinkageAsMin_RT_Wal(ByRef R As RT_Wall,
                        ByRef Fc As Double, ByRef Fy As Double,
                        ByRef MyU As Integer, ByRef Icode As Integer)

        'Calculates the area of reinforcement for shrinkage steel
        'Units of inches or cm, Forces in kips or Tons.
        Dim db As Double
        Dim As_min, α_ARine, A_conc, A_min, As_min2, S As Double
        Dim AsShrinkageMin As Double
        Dim DL As Double = 12
        If MyU >= 2 Then
            DL = GeneralInfo.ConvLD
        End If

        ' Region_Area returns outline units squared, so the conversion factor DL is squared too.
        A_conc = Region_Area(R.X, R.Y, True) * DL ^ 2
        α_ARine = ShrinkageReinforcementRatio(Icode, Fy, Fc, MyU, S)

        as_min = A_conc * α_ARine
        Dim Perimeter As Double

        Perimeter = Region_Perimeter(R.X, R.Y, True, R.REB_Use) * DL
        ' CInt rounds to the nearest integer (ties to even). Example: perimeter 100 with S = 12
        ' gives 8.33, so 8 bars.
        Dim NoBarsShrink As Integer = CInt(Perimeter / S)
        As_min2 = R.REB_Shrink.Ast * NoBarsShrink

        AsShrinkageMin = Math.Max(As_min2, as_min)
        R.AsShrinkageMin = AsShrinkageMin
        Dim XX As Integer = R.REB_Use.GetUpperBound(0)
        Dim No1 As Integer
        Dim TotBars As Integer
        ' Each used edge contributes one bar per point in its REB_ShrX list; TotBars starts at 0.
        For i As Integer = 0 To XX
            If R.REB_Use(i) Then
                No1 = (R.REB_ShrX(i).X.GetUpperBound(0) + 1)
                TotBars = TotBars + No1
            End If
        Next

        R.REB_ShrinkAS = R.REB_Shrink.Ast * TotBars
        R.nRshrink = TotBars

    End Sub

    ''' <summary>
    ''' Returns True only when the horizontal cut at Y intersects the outline and X lies between the
    ''' cut's limits, boundaries included.
    ''' </summary>
    Function Detect_RT_Wall(ByRef R As RT_Wall, ByVal X As Double, ByVal Y As Double) As Boolean

        Dim xl As Double
        Dim xr As Double

        Dim OKX As Boolean = False
        Dim OKy As Boolean = False
        OKX = Find_RT_Xlimits_AtEL(R, Y, xl, xr)
        If OKX Then
            If X >= xl And X <= xr Then
                OKy = True
            End If
        End If

        Detect_RT_Wall = OKy

    End Function

    Function Detect_RT_Wall_POS(ByRef R As RT_Wall, ByVal X As Double, ByVal Y As Double) As Integer
        'Returns a value to indicate surface and sub-surface behaviour
        'Returns -1 if the point is not within the wall limits
        '---------------------------------------------------------------------


        Dim X1 As Double
        Dim X2 As Double
        Dim inder As Integer
        Dim Y1 As Double
        Dim Y2 As Double
        Dim j As Integer
        Dim NP As Integer
        Dim YY As Double
        Dim XX As Double

        Dim OKX As Boolean = False
        Dim OKy As Boolean = False
        Detect_RT_Wall_POS = -1

        'Extents of the wall outline
        Dim Ymin As Double = R.Y(0)
        Dim Ymax As Double
        Ymax = R.Y(0)
        Dim Xmaxy As Double
        Dim Xminy As Double = R.X(0)
        Xmaxy = R.X(0)
        NP = R.X.GetUpperBound(0)
        For j = 1 To NP
            YY = R.Y(j)
            Ymin = Min(Ymin, YY)
            Ymax = Max(Ymax, YY)
            XX = R.X(j)
            Xminy = Min(Xminy, XX)
            Xmaxy = Max(Xmaxy, XX)
        Next j

        OKX = Find_RT_Xlimits_AtEL(R, Y, X1, X2)
        If OKX Then
            If X >= X1 And X <= X2 Then

                Try
                    ' A positive code from the re-entrant test takes precedence over all the
                    ' checks below; exceptions from it are ignored.
                    inder = Inter_ClosePath_ReEntrant(R.X, R.Y, X, Y)
                    If inder > 0 Then
                        Detect_RT_Wall_POS = inder
                        Exit Function
                    End If
                Catch ex As Exception
                End Try


                OKy = Find_RT_Ylimits_AtX(R, X, Y1, Y2)

                If OKy Then
                    'Y1 is Top y2 is Bottom
                    Detect_RT_Wall_POS = 0
                    If Y = Y1 Then
                        Detect_RT_Wall_POS = 1

                        ' A top point at the highest elevation and the right limit returns 2.
                        If Y = Ymax And X = X2 Then
                            Detect_RT_Wall_POS = 2
                            Exit Function
                        End If

                        If Y = Y1 And X = Xmaxy Then

                            ' At the rightmost X, the last vertex that matches exactly gives 2 if
                            ' the edge arriving at it is level, otherwise 3. When no vertex
                            ' matches, the result is 2.
                            For i As Integer = R.X.GetUpperBound(0) To 1 Step -1
                                If X = R.X(i) And Y = R.y(i) Then
                                    If R.Y(i) = R.Y(i - 1) Then
                                        Detect_RT_Wall_POS = 2
                                        Exit Function
                                    End If
                                    Detect_RT_Wall_POS = 3
                                    Exit Function
                                End If
                            Next i
                            Detect_RT_Wall_POS = 2
                            Exit Function

                        ElseIf Y = Y1 And X = Xminy Then

                            ' At the leftmost X, vertex 1 gives 8 if edge 1–2 is level, otherwise
                            ' 7. Any other point there gives 8.
                            If X = R.X(1) And Y = R.y(1) Then

                                If R.Y(2) = R.Y(1) Then
                                    Detect_RT_Wall_POS = 8
                                Else
                                    Detect_RT_Wall_POS = 7
                                End If
                            Else
                                Detect_RT_Wall_POS = 8
                            End If
                            Exit Function
                        End If

                        If Y = Ymax And X = X1 Then

                            Detect_RT_Wall_POS = 8
                            Exit Function

                        End If

                        ' A top point on the left limit is set to 7 and continues to the checks
                        ' below; one on the right limit returns 3.
                        Select Case X

                            Case X1
                                Detect_RT_Wall_POS = 7
                            Case X2
                                Detect_RT_Wall_POS = 3
                                Exit Function
                        End Select
                    End If

                    ' A top point that has not returned also reaches this test. When Y1 differs
                    ' from Y2, the Else branch below evaluates it again and may overwrite the
                    ' code.
                    If Y = Y2 Then


                        ' A bottom point is 5, except on the right limit (4) or the left limit
                        ' (6).
                        Detect_RT_Wall_POS = 5

                        'Tangent Points
                        If X = X2 And Y = Ymin Then
                            Detect_RT_Wall_POS = 4
                        Else
                            If X = X1 And Y = Ymin Then
                                Detect_RT_Wall_POS = 6
                            Else
                                Select Case X
                                    Case X1
                                        Detect_RT_Wall_POS = 6
                                    Case X2
                                        Detect_RT_Wall_POS = 4
                                End Select

                            End If
                        End If

                    Else
                        Select Case X
                            Case X1
                                Detect_RT_Wall_POS = 7
                            Case X2
                                Detect_RT_Wall_POS = 3
                            Case Else

                                ' On a level edge at this elevation: a point strictly inside an
                                ' edge running in increasing X gives 1. The edge end at X(0) + Xh
                                ' gives 12. A point strictly inside an edge running in decreasing
                                ' X gives 5. Otherwise the earlier code is kept.
                                For i As Integer = 0 To R.X.GetUpperBound(0) - 1

                                    If R.Y(i) = R.Y(i + 1) Then
                                        If R.Y(i) = Y Then
                                            If R.X(i) < X And X < R.X(i + 1) Then
                                                Detect_RT_Wall_POS = 1
                                                Exit Function
                                            Else
                                                If X = R.X(i + 1) And X = R.X(0) + R.Xh Then
                                                    Detect_RT_Wall_POS = 12
                                                    Exit Function
                                                End If
                                                If R.X(i) > X And X > R.X(i + 1) Then
                                                    Detect_RT_Wall_POS = 5
                                                End If
                                            End If


                                        End If
                                    End If
                                Next i
                                Detect_RT_Wall_POS = Detect_RT_Wall_POS
                        End Select

                    End If

                Else
                    Exit Function
                End If


            Else
                Exit Function
            End If
        Else
            ' Any failed limit search or out-of-range X leaves the result at −1.
            Exit Function
        End If

    End Function

    ''' <summary>
    ''' XL and XR receive the outline's left and right X at elevation EL. The return value reports
    ''' whether the cut found them.
    ''' </summary>
    Function Find_RT_Xlimits_AtEL(ByRef R As RT_Wall, ByRef EL As Double, _
    ByRef XL As Double, ByRef XR As Double) As Boolean

        Dim OK As Boolean = False
        OK = Inter_ClosedPath_Y(R.X, R.Y, XL, XR, EL)

        Find_RT_Xlimits_AtEL = OK

    End Function

    ''' <summary>
    ''' YT and YB receive the outline's top and bottom Y at abscissa X. The return value reports
    ''' whether the cut found them.
    ''' </summary>
    Function Find_RT_Ylimits_AtX(ByRef R As RT_Wall, ByRef X As Double, _
    ByRef YT As Double, ByRef YB As Double) As Boolean

        Dim OK As Boolean = False
        OK = Inter_ClosedPath_X(R.X, R.Y, YT, YB, X)

        Find_RT_Ylimits_AtX = OK

    End Function

    ''' <summary>
    ''' Draws only when MyG.ReverseY is set; otherwise it just releases the drawing objects. World
    ''' points map to screen as x = Xo + (X − Xmin)·ScaleX and y = Yo + (Ymax − Y)·ScaleY, so higher
    ''' elevations appear higher. Example: Xo = 10, Xmin = 0, ScaleX = 20 and X = 2 give x = 50.
    ''' </summary>
    Sub Draw_RetainingWall( _
    ByRef g As System.Drawing.Graphics, ByRef MyG As GraphSetting, _
    ByVal Xo As Double, ByVal Yo As Double, ByVal R As RT_Wall, _
    ByRef ShowRebB As Boolean, ByVal MyU As Integer, _
    ByRef MyI As ProjectInformation, ByRef IsActiveB As Boolean, ByRef OptionShowDim As Boolean)

        Dim i As Integer
        Dim XXL As Integer
        Dim XXR As Integer
        Dim YYL As Integer
        Dim YYR As Integer
        Dim Pen1 As New Pen(Color.Black)
        Dim j As Integer
        Dim MyF As New Font("Arial", 8, FontStyle.Regular)
        Dim Mybr As New SolidBrush(Color.LightGray)
        Dim Dim1, Dim2 As String
        Dim iDim1, iDIM2 As Double
        Dim MyDirection As Integer
        Dim ScaleX As Double
        Dim ScaleY As Double
        Pen1.Width = 1
        ScaleX = MyG.ScaleX
        ScaleY = MyG.ScaleY

        Dim k As Integer
        Dim k2 As Integer

        'Reverse Y=================================================
        Dim TGP As New System.Drawing.Drawing2D.GraphicsPath
        TGP.StartFigure()

        If MyG.ReverseY Then

            k2 = R.x.GetUpperBound(0)
            Dim MyP(k2) As Point 'define a point array

            YYR = CInt(Yo + (MyG.Ymax - R.Y(0)) * ScaleY)
            XXR = CInt(Xo + (R.X(0) - MyG.Xmin) * ScaleX)

            MyP(0).X = XXR
            MyP(0).Y = YYR

            For i = 1 To k2
                YYL = CInt(Yo + (MyG.Ymax - R.Y(i)) * ScaleY)
                XXL = CInt(Xo + (R.X(i) - MyG.Xmin) * ScaleX)

                MyP(i).X = XXL
                MyP(i).Y = YYL

                ' Each edge is drawn immediately and also added to a path, so the closed outline
                ' can be filled and redrawn afterwards.
                g.DrawLine(Pen1, XXR, YYR, XXL, YYL)
                TGP.AddLine(XXR, YYR, XXL, YYL)


                XXR = XXL
                YYR = YYL
            Next

            'Draw last line
            YYL = CInt(Yo + (MyG.Ymax - R.Y(0)) * ScaleY)
            XXL = CInt(Xo + (R.X(0) - MyG.Xmin) * ScaleX)
            g.DrawLine(Pen1, XXR, YYR, XXL, YYL)
            TGP.AddLine(XXR, YYR, XXL, YYL)

            If (IsActiveB = True) Then
                ' The fill is painted over the black edges, and the path outline is drawn again on
                ' top of it.
                g.FillPath(Mybr, TGP)
            End If



            If IsActiveB = False Then

                ' An inactive wall is not filled, and its outline is redrawn dashed in dark gray.
                Pen1.DashStyle = DashStyle.Dash
                Pen1.Color = Color.DarkGray
            End If
            g.DrawPath(Pen1, TGP)

            If OptionShowDim Then
                RT_Wall_DrawDimensions(g, MyF, MyG, R, Xo, Yo, MyI, MyF)
            End If
            If ShowRebB And IsActiveB Then
                k2 = R.RL.GetUpperBound(0)


                ' Each used edge j draws its bar from vertex j to vertex j + 1, wrapping to 0 when
                ' j equals the upper bound of RL. The cover is passed as the offset and, negated,
                ' as both end extensions.
                For j = 0 To R.REB.GetUpperBound(0)

                    If R.REB_Use(j) Then
                        k = j + 1

                        If j = k2 Then
                            k = 0
                        End If

                        Draw_Reinforcement(g, MyG, R.REB(j), R.X(j), R.X(k), R.Y(j), R.Y(k), R.REB_C(j), -R.REB_C(j), -R.REB_C(j), Xo, Yo, MyU, MyI)


                        Try
                            ' Errors while drawing the shrinkage bars are swallowed, so the
                            ' remaining edges are still drawn.
                            Draw_ReinforcementNormal(g, R.REB_ShrX(j), MyG, R.REB_Shrink, Xo, Yo, MyU)
                        Catch ex As Exception

                        End Try
                    End If

                Next
            End If
            'End of drawing Shrinkage
        End If

        ' All pens, fonts, brushes and paths created here are released on every path through the
        ' routine.
        Pen1.Dispose()
        MyF.Dispose()
        Mybr.Dispose()
        TGP.Dispose()


    End Sub

    ''' <summary>
    ''' A bar is laid along the X axis from X1 with length L, offset by Coff, then rotated about
    ''' (X1, Y1) to follow the edge and mapped to the screen. With the caller's Ext1 = Ext2 =
    ''' −cover, the bar starts one cover after the start vertex and stops one cover before the end
    ''' vertex.
    ''' </summary>
    Sub Draw_Reinforcement( _
    ByRef g As System.Drawing.Graphics, ByRef MyG As GraphSetting, _
    ByRef RB As Rebar, ByRef X1 As Double, ByRef X2 As Double, _
    ByRef Y1 As Double, ByRef Y2 As Double, _
    ByVal Coff As Double, _
    ByVal Ext1 As Double, ByVal Ext2 As Double, _
    ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyU As Integer, _
    ByRef MyI As ProjectInformation)


        '==============================================
        'Coff = Clear distance at the beginning of the bar (offset) (GIVEN)
        'Ext1 = Length of the bar at the beginining of the bar (GIVEN)
        'Ext2 = Length of the bar at the end of the bar (GIVEN)

        Dim Pen1 As New Pen(Color.Black)
        Dim ScaleX As Double
        Dim ScaleY As Double
        Dim DL As Double
        Dim D1 As Double
        Dim L As Double
        Dim iC As Integer
        Dim XX(), YY() As Double
        Dim Teta As Double
        Dim iX(), iY() As Integer
        Dim i As Integer
        Dim k As Integer
        ScaleX = MyG.ScaleX
        ScaleY = MyG.ScaleY
        Select Case MyU
            Case 1
                DL = 12
            Case Is >= 2
                DL = MyI.ConvLD
        End Select
        ' Cover and extensions arrive in section units and are divided by DL to return to outline
        ' units. Example: a cover of 2 with DL = 12 gives 1/6.
        Coff = Coff * (1 / DL)
        Ext1 = Ext1 * (1 / DL)
        Ext2 = Ext2 * (1 / DL)


        ' D1 is the bar diameter in pixels. Bars thinner than half a pixel are not drawn, and a
        ' visible bar is at least 1 pixel wide.
        D1 = RB.D * (MyG.ScaleY / DL)
        If D1 < 0.5 Then
            Exit Sub
        End If
        Pen1.Width = MAX(1, D1)

        ' L is the edge length. Example: from (0,0) to (3,4) gives L = 5.
        L = SQRT((Y2 - Y1) ^ 2 + (X2 - X1) ^ 2)
        ReDim XX(1)
        ReDim YY(1)
        XX(0) = X1 - Ext1
        YY(0) = Y1 - Coff
        XX(1) = X1 + L + Ext2  'y1 is used here not y2 ..
        YY(1) = Y1 - Coff
        Teta = FindAnglefromX(X2, Y2, X1, Y1)

        ' The rotation is skipped when the edge angle is zero.
        If Teta <> 0 Then
            Rotate_CoordinatesMult(XX, YY, X1, Y1, Teta)
        End If

        iC = XX.GetUpperBound(0)
        ReDim iX(iC)
        ReDim iY(iC)
        For i = 0 To XX.GetUpperBound(0)

            iX(i) = CInt(Xo + ((ScaleX * (XX(i) - MyG.Xmin))))
            iY(i) = CInt(Yo + ((ScaleY * (MyG.Ymax - YY(i)))))
        Next


        For i = 1 To XX.GetUpperBound(0)
            g.DrawLine(Pen1, iX(i - 1), iY(i - 1), iX(i), iY(i))
        Next

    End Sub

    ''' <summary>
    ''' Each point in R1 is drawn as a bar section with Draw_Rebar at the point's screen position,
    ''' scaled by ScaleX / DL. DL is 12 for MyU = 1, 100 for MyU = 2, and GeneralInfo.ConvLD above
    ''' 2. Any exception, including a missing point list, ends drawing silently.
    ''' </summary>
    Sub Draw_ReinforcementNormal( _
    ByRef g As System.Drawing.Graphics, ByRef R1 As RT_ShrinkageRline, _
    ByRef MyG As GraphSetting, ByRef R As Rebar, ByRef Xo As Integer, _
    ByRef Yo As Integer, ByRef MyU As Integer)

        '==============================================

        Dim Pen1 As New Pen(Color.Black)
        Dim ScaleX As Double
        Dim ScaleY As Double
        Dim DL As Double
        Dim D1 As Double
        Dim L As Double
        Dim iC As Integer
        Dim XX, YY As Double
        Dim Teta As Double
        Dim iX, iY As Integer
        Dim i As Integer
        ScaleX = MyG.ScaleX
        ScaleY = MyG.ScaleY
        Dim ScaleDraw As Double
        Dim DDT As Integer = R.D

        Select Case MyU
            Case 1
                DL = 12
            Case 2
                DL = 100
            Case Is > 2
                DL = GeneralInfo.ConvLD
        End Select

        ScaleDraw = ScaleX / DL

        Try
            For i = 0 To R1.X.GetUpperBound(0)

                iX = CInt(Xo + ((ScaleX * (R1.X(i) - MyG.Xmin))))
                iY = CInt(Yo + ((ScaleY * (MyG.Ymax - R1.Y(i)))))

                Draw_Rebar(g, R, iX, iY, ScaleDraw, Color.Black)

            Next
        Catch ex As Exception

        End Try

    End Sub

End Module
