Imports NORNETO.ModMain

Partial Module MOD_RT_WALL

#Region "RT_WALL - Base stresses"
    ' *********************************************************************************************************************
    '   START OF ROUTINES TO CALCULATE BASE STRESS SECTION
    ' *********************************************************************************************************************
    Public Function Calc_RT_Wall_BaseStresses(ByRef MyN As Integer, ByRef R As RT_Wall, _
                                              ByRef ST As Stage, _
                                              ByRef DR_Side As Integer, ByRef Mdr As Double, _
                                              ByRef Mres As Double, ByRef Nres As Double, _
                                              ByRef Xres As Double, _
                                              ByRef Xc As Double, ByRef Yc As Double, _
                                              ByRef Xmin As Double, ByRef Xmax As Double) As Double
        '**************************************************************************
        '*  Find the stresses under the base of the wall and apply them to 
        '*  the base nodes
        '**************************************************************************
        Dim L As String = "    "
        Dim B As Double
        Dim EXX As Double
        Dim Q1 As Double
        Dim Q2 As Double
        Dim maxQ As Double
        Dim minQ As Double
        Dim SLOPE As Double
        Dim MaxBotX As Double
        Dim MinBotX As Double
        Dim PY As Double
        Dim N As Integer
        Dim NPts As Integer
        Dim K As Integer
        Dim NP As Integer

        MyScratch.WriteMSG(L)
        L = "    G. Calculation of the load under the base of the wall"
        MyScratch.WriteMSG(L)
        '
        '***   get the min/max range of the base
        '
        L = "    The base point coordinates of the stress are: Xmin = " & CStr(Xmin) & " and Xmax = " & CStr(Xmax)
        MyScratch.WriteMSG(L)
        B = Xmax - Xmin
        L = "    B = Xmax - Xmin = " & CStr(B)
        MyScratch.WriteMSG(L)
        MaxBotX = Xmax
        MinBotX = Xmin
        '
        '*** check if the reaction is a full trapezoid distribution
        EXX = B / 2 - (Mres - Mdr) / Nres
        L = "    Eccentricity from wall centroid X: eXX = B / 2 - (Mres - Mdr) / Nres = " & _
            CStr(Math.Round(EXX, 3))
        MyScratch.WriteMSG(L)
        If DR_Side <= 0 Then
            '
            '*** left side is driving so that right base stress greater
            L = "    Left side is driving so right side base stress is greatest"
            MyScratch.WriteMSG(L)
            ' Middle-third rule: for |eXX| ≤ B/6 the whole base stays in compression. For example,
            ' Nres = 100, B = 4 and eXX = 0.5 give qMax = 25·1.75 = 43.75 and qMin = 25·0.25 =
            ' 6.25.
            If (EXX <= (B / 6)) And (EXX >= (-B / 6)) Then
                Q1 = (Nres / B) * (1 + 6 * (EXX) / B)
                Q2 = (Nres / B) * (1 - 6 * (EXX) / B)
                minQ = Q2
                maxQ = Q1
                L = "    The reaction under the base of the wall is a trapezoidal distributed load. The base point coordinates are: Xleft = " & _
                CStr(MinBotX) & " and Xright = " & CStr(MaxBotX)
                MyScratch.WriteMSG(L)
                L = "    qMax = (Nres / B) * (1 + 6 * eXX / B) = " & CStr(Math.Round(Q1, 3))
                MyScratch.WriteMSG(L)
                L = "    qMin = (Nres / B) * (1 - 6 * eXX / B) = " & CStr(Math.Round(Q2, 3))
                MyScratch.WriteMSG(L)
            ElseIf EXX > (B / 6) Then

                ' When the eccentricity passes B/6 the base loses contact and the pressure becomes
                ' a triangle. The peak is 4·Nres/(3·(B − 2·eXX)). For example, Nres = 100, B = 4
                ' and eXX = 1 give Q1 = 400/6 = 66.67.
                Q1 = 4 * Nres / (3 * (B - 2 * EXX))
                Q2 = 0
                ' SLOPE = 2·Nres/Q1 works out to 3·(B − 2·eXX)/2. With the numbers above it is
                ' 200/66.67 = 3, so contact runs from Xmax − 3 to Xmax.
                SLOPE = 2 * Nres / Q1
                MaxBotX = Xmax
                MinBotX = MaxBotX - SLOPE
                minQ = Q2
                maxQ = Q1
                L = "    The reaction under the base of the wall is a triangular distributed load. The base point coordinates are: Xleft = " & _
                CStr(MinBotX) & " and Xright = " & CStr(MaxBotX)
                MyScratch.WriteMSG(L)
                L = "    qMax = (4 * Nres / (3 * (B - 2 * eXX))) = " & CStr(Math.Round(Q1, 3))
                MyScratch.WriteMSG(L)
                L = "    qMin = " & CStr(Q2)
                MyScratch.WriteMSG(L)
            Else
                ' This is the mirror case, with eXX < −B/6. Abs keeps the denominator positive,
                ' and the triangle is anchored at Xmin with its peak at the left end.
                Q1 = 4 * Nres / (3 * (B - 2 * Math.Abs(EXX)))
                Q2 = 0
                MinBotX = Xmin
                SLOPE = 2 * Nres / Q1
                MaxBotX = MinBotX + SLOPE
                ' The peak goes to the left end (MinBotX) and zero to the right end, which is the
                ' opposite of the branch above.
                minQ = Q1
                maxQ = Q2
                L = "    The reaction under the base of the wall is a triangular distributed load. The base point coordinates are: Xleft = " & _
                CStr(MinBotX) & " and Xright = " & CStr(MaxBotX)
                MyScratch.WriteMSG(L)
                L = "    qMax = (4 * Nres / (3 * (B - 2 * Abs(eXX)))) = " & CStr(Math.Round(Q1, 3))
                MyScratch.WriteMSG(L)
                L = "    qMin = " & CStr(Q2)
                MyScratch.WriteMSG(L)
            End If
        Else
            '
            '*** right side is driving so that left base stress greater
            L = "    Right side is driving so left side base stress is greatest"
            MyScratch.WriteMSG(L)

            ' This branch uses the trapezoid formulas for eXX between −B/6 and B/6.
            If (EXX <= (B / 6)) And (EXX >= (-B / 6)) Then
                Q1 = (Nres / B) * (1 + 6 * (EXX) / B)
                Q2 = (Nres / B) * (1 - 6 * (EXX) / B)
                ' The left end takes Q1 and the right end takes Q2.
                minQ = Q1
                maxQ = Q2
                L = "    The reaction under the base of the wall is a trapezoidal distributed load. The base point coordinates are: Xleft = " & _
                CStr(MinBotX) & " and Xright = " & CStr(MaxBotX)
                MyScratch.WriteMSG(L)
                L = "    qMax = (Nres / B) * (1 + 6 * eXX / B) = " & CStr(Math.Round(Q1, 3))
                MyScratch.WriteMSG(L)
                L = "    qMin = (Nres / B) * (1 - 6 * eXX / B) = " & CStr(Math.Round(Q2, 3))
                MyScratch.WriteMSG(L)
            ElseIf EXX < (-B / 6) Then
                Q1 = 4 * Nres / (3 * (B - 2 * Math.Abs(EXX)))
                Q2 = 0
                MaxBotX = Xmax
                SLOPE = 2 * Nres / Q1
                MinBotX = MaxBotX - SLOPE
                minQ = Q2
                maxQ = Q1
                L = "    The reaction under the base of the wall is a triangular distributed load. The base point coordinates are: Xleft = " & _
                CStr(MinBotX) & " and Xright = " & CStr(MaxBotX)
                MyScratch.WriteMSG(L)
                L = "    qMax = (4 * Nres / (3 * (B - 2 * Abs(eXX)))) = " & CStr(Math.Round(Q1, 3))
                MyScratch.WriteMSG(L)
                L = "    qMin = " & CStr(Q2)
                MyScratch.WriteMSG(L)
            Else
                Q1 = 4 * Nres / (3 * (B - 2 * EXX))
                Q2 = 0
                MinBotX = Xmin
                SLOPE = 2 * Nres / Q1
                MaxBotX = MinBotX + SLOPE
                minQ = Q1
                maxQ = Q2
                L = "    The reaction under the base of the wall is a triangular distributed load. The base point coordinates are: Xleft = " & _
                CStr(MinBotX) & " and Xright = " & CStr(MaxBotX)
                MyScratch.WriteMSG(L)
                L = "    qMax = (4 * Nres / (3 * (B - 2 * eXX))) = " & CStr(Math.Round(Q1, 3))
                MyScratch.WriteMSG(L)
                L = "    qMin = " & CStr(Q2)
                MyScratch.WriteMSG(L)
            End If
        End If
        '**************************************************************************
        '*  Apply the base stresses to the nodes in the DEEP code
        '**************************************************************************
        NPts = R.RL.GetUpperBound(0)

        ' An exception ends the loop silently. Nodes already written keep their new stress, and
        ' Xmin, Xmax and the return value are still set below.
        Try
            For N = 0 To NPts
                ' Only layers on the base or the key receive base stress. Stress in other layers
                ' is left untouched.
                If R.RL(N).IsAtBot(0) Or R.RL(N).IsKey(0) Then
                    NP = R.RL(N).xp.GetUpperBound(0)
                    '*** MultiY at X for wall
                    If R.RL(N).xp(0) <> R.RL(N).xp(NP) Then
                        For K = 0 To NP
                            ' Nodes outside the contact length get zero, so no tension is carried
                            ' where the base has lifted off.
                            If R.RL(N).xp(K) >= MinBotX And R.RL(N).xp(K) <= MaxBotX Then
                                ' minQ is the stress at MinBotX and maxQ is the stress at MaxBotX,
                                ' not the smaller and larger value. Each branch above sets them in
                                ' that end order, so swapping an assignment mirrors the pressure
                                ' across the base.
                                PY = Find_VALinBetweenX(R.RL(N).xp(K), MinBotX, minQ, MaxBotX, maxQ)
                                R.RL(N).sy(K, MyN) = PY
                            Else
                                R.RL(N).sy(K, MyN) = 0
                            End If
                        Next K
                    End If
                End If
            Next N
        Catch ex As Exception

        End Try

        ' Xmin and Xmax are ByRef. After this call they hold the contact extent, not the full base
        ' width.
        Xmin = MinBotX
        Xmax = MaxBotX
        ' The return value is the peak pressure, whichever end it sits at.
        Calc_RT_Wall_BaseStresses = Math.Max(minQ, maxQ)

    End Function


    ' *********************************************************************************************************************
    '   END OF ROUTINES TO CALCULATE BASE STRESS SECTION
    ' *********************************************************************************************************************

    ' *********************************************************************************************************************
    '   START OF ROUTINES TO APPLY BASE FRICTON SECTION
    ' *********************************************************************************************************************
    Public Function Calc_RT_Wall_BaseShear( _
            ByRef MyN As Integer, _
            ByRef R As RT_Wall, _
            ByRef ST As Stage, _
            ByVal FromNormalStress As Boolean, _
            ByRef MyW As Wall) As Double
        '**************************************************************************
        '*
        '* Purpose: This program will Calculate the Frictional resistance
        '*           at the base of the diaphragm Wall.
        '*
        '**************************************************************************
        Dim n As Integer
        Dim i As Integer
        Dim PLoad As Double
        Dim Coh As Double
        Dim fri As Double
        Dim PAdh As Double
        Dim Length As Double
        Dim adh As Double
        Dim ShearTotal As Double

        ' adhesionPer is a percentage. For example, 50 becomes a factor of 0.5.
        adh = MyW.adhesionPer / 100

        ' If an exception occurs, the partial sum is discarded and the function returns 0.
        Calc_RT_Wall_BaseShear = 0

        Try
            For n = 0 To R.RL.GetUpperBound(0)
                ' Segment i runs from node i to node i+1, so the loop stops one short of the last
                ' node.
                For i = 0 To R.RL(n).xp.GetUpperBound(0) - 1
                    If R.RL(n).IsAtBot(i) Then
                        '
                        '**********************************************************************
                        '*  Dont assume cohesion on diaphragm wall base
                        '
                        ' Take the full values of the friction and cohesion of the
                        ' layer that is at the bottom of the wall. Also, use the adhesion
                        ' factor on the full adhesion value and use the wall delta factor
                        ' to factor the friction.  Apply the full audition from the
                        ' normal stress side.
                        '**********************************************************************
                        '
                        '*   get the average values of the C, phi layer
                        '
                        Coh = 0.5 * (R.RL(n).ci(i) + R.RL(n).cj(i + 1))
                        ' The average is taken in degrees and then converted to radians for
                        ' Math.Tan.
                        fri = 0.5 * (R.RL(n).fri(i) + R.RL(n).frj(i + 1)) * Math.PI / 180
                        '
                        '***    get the correct delta factor for selected case
                        Select Case MyW.DFrictionType
                            Case 1  '*** user selected factor
                                fri = fri * (MyW.DFRP / 100)
                            Case 2  '*** user selected delta
                                fri = MyW.DFR * Math.PI / 180
                        End Select
                        '**************************************************************
                        '*  GET THE ADHESION FORCE HERE
                        '*  WE NEED TO ASSUME THAT ADHESION EXISTS ON THE BASE OF THE
                        '*  WALL TO BE CONSISTENT WITH THE WALL STEMS.
                        '
                        Length = Math.Abs(R.RL(n).xp(i) - R.RL(n).xp(i + 1))
                        PAdh = 0
                        ' With FromNormalStress set, adhesion counts only where both ends of the
                        ' segment are in compression, so lifted-off parts carry none.
                        If FromNormalStress Then
                            If R.RL(n).sy(i, MyN) > 0 And R.RL(n).sy(i + 1, MyN) > 0 Then
                                PAdh = Length * Coh * adh
                            End If
                        Else
                            PAdh = Length * Coh * adh
                        End If
                        '**************************************************************
                        '*  Now calculate the friction load based on the average stresses
                        '
                        PLoad = 0.5 * (R.RL(n).sy(i, MyN) + R.RL(n).sy(i + 1, MyN)) * Math.Tan(fri)
                        ' A net tensile average adds no friction, but the adhesion part is kept.
                        If PLoad > 0 Then
                            PAdh = PAdh + Length * PLoad
                        End If
                        'update base shear for this strip
                        ShearTotal = ShearTotal + PAdh
                    End If
                Next i
            Next n
            Calc_RT_Wall_BaseShear = ShearTotal
        Catch ex As Exception

        End Try
    End Function
    ' *********************************************************************************************************************
    '   END OF ROUTINES TO APPLY BASE FRICTON SECTION
    ' *********************************************************************************************************************

    ' *********************************************************************************************************************
    '   START OF ROUTINES TO APPLY EARTHQUAKE SECTION
    ' *********************************************************************************************************************
    Sub Calc_RT_Wall_EQ( _
            ByRef ST As Stage, _
            ByRef Xc As Double, ByRef Yc As Double, ByRef W As Double, _
            ByRef XcWall As Double, ByRef YcWall As Double, _
            ByRef DR_SIDE As Integer, _
            ByVal Ax As Double, ByVal Az As Double, _
            ByRef FX_DReq As Double, ByRef FY_EQ As Double, _
            ByRef MDR_EQ As Double)
        '**************************************************************************
        '*   Calculate the wall forces and moments due to seismic load
        '**************************************************************************
        Dim W_Factor_To_Apply As Double

        ' When EQ_Use is off, all three outputs keep the values the caller passed in.
        If ST.EQ_Use Then
            ' The sign of the horizontal coefficient follows −DR_SIDE. For example, DR_SIDE = −1,
            ' Ax = 0.1 and W = 500 give FX = +50.
            W_Factor_To_Apply = Ax * (-DR_SIDE)
            FX_DReq = W * W_Factor_To_Apply
            FY_EQ = W * Az
            ' The moment is taken about (Xc, Yc), with lever arms measured to the wall centroid
            ' (XcWall, YcWall).
            MDR_EQ = FX_DReq * (YcWall - Yc)
            MDR_EQ = MDR_EQ + FY_EQ * (Xc - XcWall)
        End If
    End Sub
    ' *********************************************************************************************************************
    '   END OF ROUTINES TO APPLY EARTHQUAKE SECTION
    ' *********************************************************************************************************************
    ' *********************************************************************************************************************
    '   START OF ROUTINE TO FIND RET WEIGHT MOMENT AND CENTROID X,Y OD THE WEIGHT SECTION
    ' *********************************************************************************************************************

    Public Sub Calc_RT_Wall_RETmass(ByRef MyN As Integer, _
                                  ByRef R As RT_Wall, _
                                  ByRef MyW As Wall, _
                                  ByRef ST As Stage, _
                                  ByRef M As Double, _
                                  ByRef Xm As Double, _
                                  ByRef Ym As Double, _
                                  ByRef Zratio As Double)
        Dim n As Integer
        Dim Sliver As Integer
        Dim NP As Integer
        Dim XPI As Double
        Dim XPJ As Double
        Dim Xi As Double
        Dim Yi As Double
        Dim Xj As Double
        Dim Yj As Double
        Dim AREA As Object
        Dim Xcent As Double
        Dim Ysoil_site1 As Double
        Dim Ysoil_site2 As Double
        Dim Ytrap As Double
        Dim MTot As Double
        Dim XmTot As Double
        Dim YmTot As Double

        MTot = 0
        XmTot = 0
        YmTot = 0
        Try
            NP = R.RL.GetUpperBound(0)
            For n = 0 To NP
                If R.RL(n).IsAtBot(0) = False Then
                    For Sliver = 0 To R.RL(n).xp.GetUpperBound(0) - 1
                        ' XPI and XPJ hold stress values (sy + up) at the two nodes, not x
                        ' positions.
                        XPI = R.RL(n).sy(Sliver, MyN) + R.RL(n).up(Sliver, MyN)
                        XPJ = R.RL(n).sy(Sliver + 1, MyN) + R.RL(n).up(Sliver + 1, MyN)
                        Xi = R.RL(n).xp(Sliver)
                        Xj = R.RL(n).xp(Sliver + 1)
                        ' Slivers with no positive stress at either end add nothing.
                        If XPI > 0 Or XPJ > 0 Then

                            ' Zero-width slivers are skipped because they have no area.
                            If Xi <> Xj Then
                                '*** get the y coordinates to figure out the Ytrap
                                Yi = R.RL(n).yp(Sliver)
                                Yj = R.RL(n).yp(Sliver + 1)
                                '*** get local X and Y centroid
                                Xcent = Xj - Xi
                                Xcent = Xi + TrapezoidRight_Center(Xcent, XPI, XPJ)
                                '*** get surface y
                                Ysoil_site1 = Y_Surface(MyN, Xi, ST, MyW)
                                Ysoil_site2 = Y_Surface(MyN, Xj, ST, MyW)
                                ' Ytrap is a stress-weighted mean of the two node elevations, each
                                ' moved toward the ground surface by Zratio. For example, with Yi
                                ' = 0, a surface at 10 and Zratio = 0.5, the point sits at 5.
                                Ytrap = (XPI * (Yi + Zratio * (Ysoil_site1 - Yi)) + XPJ * (Yj + Zratio * (Ysoil_site2 - Yj))) / (XPI + XPJ)

                                ' This is the trapezoid area of stress over width, which is the
                                ' load of this sliver.
                                AREA = Math.Abs(Xi - Xj) * (XPI + XPJ) * 0.5
                                MTot = MTot + AREA
                                XmTot = XmTot + AREA * Xcent
                                YmTot = YmTot + Ytrap * AREA
                            End If
                        End If
                    Next Sliver
                End If
            Next n
            ' If no positive load is found, M, Xm and Ym keep the values the caller passed in.
            If MTot > 0 Then
                M = MTot
                Xm = XmTot / M
                Ym = YmTot / M

            End If

        Catch ex As Exception

        End Try

    End Sub
    ' *********************************************************************************************************************
    '   END OF ROUTINE TO FIND RET WEIGHT MOMENT AND CENTOID X,Y OD THE WEIGHT SECTION
    ' *********************************************************************************************************************
    ' *********************************************************************************************************************
    '   START OF ROUTINE TO RET DISPLACMENT SECTION
    ' *********************************************************************************************************************
    Public Function Calc_RT_wall_EQFX(ByRef MyN As Integer, ByRef MyW As Wall, _
                                  ByRef Yc As Double, _
                                  ByRef MdrEQ As Double) As Double
        Dim Slice As Integer
        Dim NextSlice As Integer
        Dim VAL1 As Double
        Dim A As Double
        Dim Amin As Double
        Dim Vmin As Double
        Dim Vmax As Double
        Dim FX As Double
        Dim MdrSum As Double

        Calc_RT_wall_EQFX = 0
        ' Each step pairs slice Slice with Slice+1. With fewer than two entries the function
        ' returns 0 and MdrEQ becomes 0.
        For Slice = 0 To MyW.EQI.GetUpperBound(0) - 1
            NextSlice = Slice + 1
            VAL1 = MyW.EL(Slice) - MyW.EL(NextSlice)
            ' The trapezoid uses the j-value of this slice and the i-value of the next one.
            Vmin = MyW.EQJ(Slice, MyN)
            Vmax = MyW.EQI(NextSlice, MyN)
            ' EL is taken downward, so the centroid is measured down from EL(Slice). For example,
            ' EL 10 to 8 with 2 and 4 gives a force of 6.
            A = MyW.EL(Slice) - TrapezoidRight_Center(VAL1, Vmin, Vmax)
            Amin = 0.5 * (Vmin + Vmax) * VAL1
            Calc_RT_wall_EQFX = Calc_RT_wall_EQFX + Amin
            FX = Amin * (A - Yc)
            MdrSum = MdrSum + FX
        Next Slice
        ' MdrEQ is overwritten, not added to.
        MdrEQ = MdrSum

    End Function
    Public Function Calc_RT_HeelMV(ByVal MyN As Integer, ByRef R As RT_Wall, _
                                   ByRef gConc As Double, _
                                   ByRef M As Double, ByRef V As Double, _
                                   ByRef FZend As Double, ByRef LookV_Dhalf As Boolean, _
                                   ByRef MyU As Integer, _
                                   ByRef SP() As Support, ByRef Windex As Integer) As Boolean
        '
        '*** Calculate the heel forces
        '

        Dim i As Integer
        Dim NP As Integer
        Dim RIndex As Integer
        Dim XPI As Double
        Dim Mtot As Double
        Dim Vtot As Double
        Dim VoverTheel As Double
        Dim MmtotSide As Double
        Dim VtotSide As Double
        Dim AREA As Double
        Dim StripI As Integer
        Dim StripJ As Integer
        Dim BaseLength As Double
        Dim PYI As Double
        Dim PYJ As Double
        Dim VLoad As Double
        Dim VLoadSide As Double
        Dim XCent As Double
        Dim X_DHalf As Double
        Dim X_StartTrap As Double
        Dim ConvLD As Object

        ' The divisor is 12 unless MyU ≥ 2, in which case GeneralInfo.ConvLD is used.
        ConvLD = 12
        Calc_RT_HeelMV = False
        If MyU >= 2 Then
            ConvLD = GeneralInfo.ConvLD
        End If

        Try
            If R.UseHeel Then
                ' Layer 1 is taken as the soil prism over the heel, so RL needs at least two
                ' entries. Otherwise the function returns False.
                RIndex = 1
                '
                ' ** get the x intercept of the split line for the driving side
                NP = R.RL(RIndex).xp.GetUpperBound(0)
                ' XPI, the last x of the heel prism, is the point that all heel moments below are
                ' taken about.
                XPI = R.RL(RIndex).xp(NP)
                If LookV_Dhalf Then
                    ' For example, Th = 2, a last REB_C of 3 and ConvLD = 12 give 1.75. This moves
                    ' the shear section 0.875 back from XPI.
                    X_DHalf = R.Th - R.REB_C(R.REB_C.GetUpperBound(0)) / ConvLD
                    X_StartTrap = XPI - X_DHalf / 2
                Else
                    X_StartTrap = XPI
                End If
                '*** make sure that this is not passing under the wall!
                If X_StartTrap <= R.x(0) Then
                    X_StartTrap = R.x(2)
                End If
                '
                '*** First calculate the vertical backfill stress by using a
                '    trapezoidal calculataion at each node
                '
                '*** get the left hand section (only vertical load for this section)
                For StripI = 0 To NP - 1
                    StripJ = StripI + 1
                    BaseLength = Math.Abs(R.RL(RIndex).xp(StripJ) - R.RL(RIndex).xp(StripI))

                    ' The net vertical pressure at a node is sy + qy + up − EQy.
                    PYI = R.RL(RIndex).sy(StripI, MyN) + R.RL(RIndex).qy(StripI, MyN) + R.RL(RIndex).up(StripI, MyN) - R.RL(RIndex).EQy(StripI, MyN)
                    PYJ = R.RL(RIndex).sy(StripJ, MyN) + R.RL(RIndex).qy(StripJ, MyN) + R.RL(RIndex).up(StripJ, MyN) - R.RL(RIndex).EQy(StripJ, MyN)
                    VLoad = 0.5 * BaseLength * (PYI + PYJ)
                    XCent = TrapezoidRight_Center(BaseLength, PYI, PYJ) + R.RL(RIndex).xp(StripI)
                    '*** calculate the moment due to the vertical load from the strip
                    Mtot = Mtot + VLoad * Math.Abs(XPI - XCent)
                    '*** calculate vertical Component of load for this strip
                    If R.RL(RIndex).xp(StripI) <= X_StartTrap Then Vtot = Vtot + VLoad
                Next StripI
                '*** get the left hand section horizontal load side (load caused by horizontal forces
                '    from the retained side)
                For RIndex = 0 To R.RL.GetUpperBound(0)
                    NP = R.RL(RIndex).xp.GetUpperBound(0)
                    If R.RL(RIndex).IsAtBot(0) Then
                        If R.RL(RIndex).xp(0) <> R.RL(RIndex).xp(R.RL(RIndex).xp.GetUpperBound(0)) Then
                            For StripI = 0 To NP - 1
                                StripJ = StripI + 1
                                BaseLength = Math.Abs(R.RL(RIndex).xp(StripJ) - R.RL(RIndex).xp(StripI))

                                ' Base pressure acts upward, so it is summed here and subtracted
                                ' from the prism loads below.
                                If R.RL(RIndex).xp(StripJ) <= XPI Then
                                    PYI = R.RL(RIndex).sy(StripI, MyN) + R.RL(RIndex).up(StripI, MyN)
                                    PYJ = R.RL(RIndex).sy(StripJ, MyN) + R.RL(RIndex).up(StripJ, MyN)
                                    VLoadSide = 0.5 * BaseLength * (PYI + PYJ)
                                    XCent = TrapezoidRight_Center(BaseLength, PYI, PYJ) + R.RL(RIndex).xp(StripI)
                                    MmtotSide = MmtotSide + VLoadSide * Math.Abs(XPI - XCent)
                                End If
                                '*** calculate the vertical backfill sweep small triangle of load from working point to X_StartTrap
                                If R.RL(RIndex).xp(StripJ) <= X_StartTrap Then VtotSide = VtotSide + VLoadSide
                            Next StripI
                        End If
                    End If
                Next RIndex
                Vtot = Vtot - VtotSide
                Mtot = Mtot - MmtotSide
                '*** Get the forces (moment and vertical) due to line load on the soil prism
                RIndex = 1
                NP = R.RL(RIndex).xp.GetUpperBound(0)
                ' Line loads are point values at nodes, so every node is visited, including the
                ' last.
                For StripI = 0 To NP
                    VLoad = R.RL(RIndex).QLy(StripI, MyN)
                    AREA = VLoad
                    XCent = R.RL(RIndex).xp(StripI)
                    Mtot = Mtot + AREA * Math.Abs(XPI - XCent)
                    '*** calculate the vertical load from any line loads in this prism that
                    '    are to the right (any load not accounted for to the left section above must be
                    '    applied here)
                    If R.RL(RIndex).xp(StripI) <= X_StartTrap Then Vtot = Vtot + AREA
                Next StripI
                '
                '*** Get the heel concrete weight 
                '
                AREA = R.Th * Math.Abs(XPI - R.x(0)) * gConc
                Mtot = Mtot + AREA * 0.5 * Math.Abs(XPI - R.x(0))
                ' Shear takes only the slab weight out to the section X_StartTrap.
                AREA = R.Th * Math.Abs(X_StartTrap - R.x(0)) * gConc
                Vtot = Vtot + AREA

                '*** forces already reduced based on water level
                Vtot = Vtot + FZend
                ' FZend acts at the section, at a lever arm of XPI − X_StartTrap.
                Mtot = Mtot + FZend * Math.Abs(XPI - X_StartTrap)

                'GET THE SUPPORTS ON THE FACE OF THE WALL THAT ARE 
                'WITHIN THE 4 CORNERS OF THE WALL
                Try
                    For i = 0 To SP.GetUpperBound(0)
                        If SP(i).IsActive(MyN) And SP(i).WallIndex = Windex Then
                            If SP(i).Z <= R.y(0) + R.Th And SP(i).Z >= R.y(0) Then
                                If SP(i).X >= R.x(0) And SP(i).X <= XPI Then
                                    ' This is the vertical component of the support force per
                                    ' spacing. For example, Fx = 100, S = 2 and an angle of 30°
                                    ' give 25, which is negated for the heel.
                                    VoverTheel = -(SP(i).Fx(MyN) / SP(i).S) * Math.Sin(SP(i).Angle * Math.PI / 180)
                                    Vtot = Vtot + VoverTheel
                                    Mtot = Mtot + VoverTheel * (XPI - SP(i).X)
                                End If
                            End If
                        End If
                    Next
                Catch ex As Exception

                End Try
            End If
            Calc_RT_HeelMV = True
        Catch ex As Exception
            Calc_RT_HeelMV = False
        End Try
        ' M and V are assigned even when the function returns False, so they may hold partial
        ' totals.
        M = Mtot
        V = Vtot

    End Function
    Public Function Calc_RT_ToeMV(ByVal MyN As Integer, ByRef R As RT_Wall, _
                                  ByRef gConc As Double, _
                                  ByRef M As Double, ByRef V As Double, _
                                  ByRef FZend As Double, _
                                  ByRef LookV_Dhalf As Boolean, ByRef MyU As Integer, _
                                  ByRef SP() As Support, ByRef Windex As Integer) As Boolean
        '*
        '      Calculate the Toe Force
        '*
        Dim Rindex As Integer
        Dim ToeIndex As Integer
        Dim i As Integer
        Dim NP As Integer
        Dim AREA As Double
        Dim XCent As Double
        Dim XPI As Double
        Dim VLoad As Double
        Dim VLoadSide As Double
        Dim StripI As Integer
        Dim StripJ As Integer
        Dim BaseLength As Double
        Dim PYI As Double
        Dim PYJ As Double
        Dim Mtot As Double
        Dim Vtot As Double
        Dim VoverTtoe As Double
        Dim MmtotSide As Double
        Dim VtotSide As Double
        Dim ConvLD As Object
        Dim X_DHalf As Double
        Dim X_StartTrap As Double
        Dim XTstart As Double

        Calc_RT_ToeMV = False
        ConvLD = 12
        ' The toe uses GeneralInfo.ConvDX, where the heel uses ConvLD.
        If MyU >= 2 Then ConvLD = GeneralInfo.ConvDX

        Try
            If R.UseToe Then
                ' The toe begins Xt back from the far end of the base, and moments are taken about
                ' this point.
                XTstart = R.x(0) + R.B - R.Xt
                XPI = XTstart
                '
                '*** find the toe layer id
                For Rindex = 0 To R.RL.GetUpperBound(0)
                    ' The toe layer is the one lying flat on the slab top and spanning XTstart to
                    ' x(0)+B. The x values are compared after rounding to 3 places. If none
                    ' matches, ToeIndex stays 0.
                    If R.RL(Rindex).yp(0) = R.y(0) + R.Th And R.RL(Rindex).yp(R.RL(Rindex).yp.GetUpperBound(0)) = R.y(0) + R.Th Then
                        If Math.Round(R.RL(Rindex).xp(0), 3) = Math.Round(XTstart, 3) And Math.Round(R.RL(Rindex).xp(R.RL(Rindex).xp.GetUpperBound(0)), 3) = Math.Round(R.x(0) + R.B, 3) Then
                            ToeIndex = Rindex
                            Exit For
                        End If
                    End If
                Next Rindex
                Rindex = ToeIndex
                '
                '*** First calculate the vertical backfill stress by using a
                '    trapezoidal calculataion at each node
                '
                '*** get the left hand section (only vertical load for this section)
                '*** get the x intercept of the split line for the driving side
                NP = R.RL(Rindex).xp.GetUpperBound(0)
                If LookV_Dhalf Then
                    X_DHalf = R.Tt - R.REB_C(R.REB_C.GetUpperBound(0)) / ConvLD
                    ' For the toe, the shear section moves toward the free end, so X_DHalf is
                    ' added.
                    X_StartTrap = XTstart + X_DHalf / 2
                Else
                    X_StartTrap = XTstart
                End If
                '*** make sure that this is not passing under the wall!
                If X_StartTrap >= R.x(0) + R.B Then
                    X_StartTrap = XTstart
                End If
                For StripI = 0 To NP - 1
                    StripJ = StripI + 1
                    BaseLength = Math.Abs(R.RL(Rindex).xp(StripJ) - R.RL(Rindex).xp(StripI))

                    PYI = R.RL(Rindex).sy(StripI, MyN) + R.RL(Rindex).qy(StripI, MyN) + R.RL(Rindex).up(StripI, MyN) - R.RL(Rindex).EQy(StripI, MyN)
                    PYJ = R.RL(Rindex).sy(StripJ, MyN) + R.RL(Rindex).qy(StripJ, MyN) + R.RL(Rindex).up(StripJ, MyN) - R.RL(Rindex).EQy(StripJ, MyN)
                    VLoad = 0.5 * BaseLength * (PYI + PYJ)
                    XCent = TrapezoidRight_Center(BaseLength, PYI, PYJ) + R.RL(Rindex).xp(StripI)
                    Mtot = Mtot + VLoad * Math.Abs(XPI - XCent)
                    ' Shear counts only strips that start at or right of the section.
                    If R.RL(Rindex).xp(StripI) >= X_StartTrap Then
                        Vtot = Vtot + VLoad

                    End If
                Next StripI
                '*** get the left hand section horizontal load side (load caused by horizontal forces
                '    from the retained side)
                For Rindex = 0 To R.RL.GetUpperBound(0)
                    NP = R.RL(Rindex).xp.GetUpperBound(0)
                    If R.RL(Rindex).IsAtBot(0) Then
                        If R.RL(Rindex).xp(0) <> R.RL(Rindex).xp(R.RL(Rindex).xp.GetUpperBound(0)) Then
                            For StripI = 0 To NP - 1
                                StripJ = StripI + 1
                                BaseLength = Math.Abs(R.RL(Rindex).xp(StripJ) - R.RL(Rindex).xp(StripI))

                                ' This mirrors the heel: base strips ending at or right of XPI are
                                ' subtracted.
                                If R.RL(Rindex).xp(StripJ) >= XPI Then
                                    PYI = R.RL(Rindex).sy(StripI, MyN) + R.RL(Rindex).up(StripI, MyN)
                                    PYJ = R.RL(Rindex).sy(StripJ, MyN) + R.RL(Rindex).up(StripJ, MyN)
                                    VLoadSide = 0.5 * BaseLength * (PYI + PYJ)
                                    XCent = TrapezoidRight_Center(BaseLength, PYI, PYJ) + R.RL(Rindex).xp(StripI)
                                    MmtotSide = MmtotSide + VLoadSide * Math.Abs(XPI - XCent)
                                End If
                                If R.RL(Rindex).xp(StripJ) >= X_StartTrap Then
                                    VtotSide = VtotSide + VLoadSide
                                End If
                            Next StripI
                        End If
                    End If
                Next Rindex
                Vtot = Vtot - VtotSide
                Mtot = Mtot - MmtotSide
                '*** Get the forces (moment and vertical) due to line load on the soil prism
                Rindex = ToeIndex
                NP = R.RL(Rindex).xp.GetUpperBound(0)
                For StripI = 0 To NP
                    VLoad = R.RL(Rindex).QLy(StripI, MyN)
                    AREA = VLoad
                    XCent = R.RL(Rindex).xp(StripI)
                    Mtot = Mtot + AREA * Math.Abs(XPI - XCent)
                    If R.RL(Rindex).xp(StripI) >= X_StartTrap Then
                        Vtot = Vtot + AREA
                    End If
                Next StripI
                '
                '*** Get the toe concrete weight 
                '
                AREA = R.Tt * Math.Abs(R.x(0) + R.B - XPI) * gConc
                Mtot = Mtot + AREA * 0.5 * Math.Abs(R.x(0) + R.B - XPI)
                AREA = R.Tt * Math.Abs(R.x(0) + R.B - X_StartTrap) * gConc
                Vtot = Vtot + AREA

                '*** forces already reduced based on water level
                Vtot = Vtot + FZend

                Mtot = Mtot + FZend * Math.Abs(XPI - X_StartTrap)

                'GET THE SUPPORTS ON THE FACE OF THE WALL THAT ARE 
                'WITHIN THE 4 CORNERS OF THE WALL
                Try
                    For i = 0 To SP.GetUpperBound(0)
                        If SP(i).IsActive(MyN) And SP(i).WallIndex = Windex Then
                            If SP(i).Z <= R.y(0) + R.Tt And SP(i).Z >= R.y(0) Then
                                If SP(i).X >= XPI And SP(i).X <= R.x(0) + R.B Then
                                    ' Unlike the heel, the support component is added without a
                                    ' sign change.
                                    VoverTtoe = SP(i).Fx(MyN) / SP(i).S * Math.Sin(SP(i).Angle * Math.PI / 180)
                                    Vtot = Vtot + VoverTtoe
                                    Mtot = Mtot + VoverTtoe * (SP(i).X - XPI)
                                End If
                            End If
                        End If
                    Next
                Catch ex As Exception

                End Try
            End If
            Calc_RT_ToeMV = True
        Catch ex As Exception
            Calc_RT_ToeMV = False
        End Try
        M = Mtot
        ' As with the heel, V and M are set even on failure.
        V = Vtot

    End Function
    '*****************************************************************************************************
    '*** RIGHT TRIANGULAR A AND CENTRODIAL DISTANCE
    '
    '                       -x               +X
    '                        /|
    '                  Base/  |
    '                B1  /    |
    '                   /   a)|a1
    '                  /      |
    '                 /       |
    '                /A)X=2/3*B1|
    '               /___________|
    '                    A=0.5*A1*B1
    '                      B=A1
    '
    '*****************************************************************************************************
    Public Sub Calc_RT_Mlineloads(ByRef MyN As Integer, _
                                  ByRef L() As LineLoad, ByRef R As RT_Wall, _
                                  ByRef MyW As Wall, ByRef ST As Stage, _
                                  ByRef Xc As Double, ByRef Yc As Double, _
                                  ByRef Mdr_LL As Double, ByRef Mres_LL As Double, _
                                  ByRef FxDR_LL As Double, ByRef FXres_LL As Double, _
                                  ByRef DR_Side As Double, _
                                  ByRef FZdown_LL As Double, ByRef FZup_LL As Double, _
                                  ByRef Mdr_LP As Double, ByRef Mres_LP As Double, _
                                  ByRef FxDR_LP As Double, ByRef FXres_LP As Double, _
                                  ByRef FZdown_LP As Double, ByRef FZup_LP As Double)
        '*
        '      Calculate the moment due to the surcharge loads
        '*
        Dim i As Integer
        Dim LineLoadFactor As Double = 1

        ' An exception stops the remaining loads, but totals already added are kept.
        Try
            LineLoadFactor = 1
            For i = 0 To L.GetUpperBound(0)
                If L(i).IsActive(MyN) Then
                    ' Temporary loads go to the _LL totals and permanent loads go to the _LP
                    ' totals. Both are added to, so the caller must zero them first.
                    If L(i).IsPerm = False Then
                        Calc_RT_MlineLoad(MyN, L(i), R, MyW, ST, Xc, Yc, Mdr_LL, Mres_LL, FxDR_LL, FXres_LL, _
                                      DR_Side, FZdown_LL, FZup_LL, LineLoadFactor)
                    Else
                        Calc_RT_MlineLoad(MyN, L(i), R, MyW, ST, Xc, Yc, Mdr_LP, Mres_LP, FxDR_LP, FXres_LP, _
                                          DR_Side, FZdown_LP, FZup_LP, LineLoadFactor)
                    End If
                End If
            Next i
        Catch ex As Exception

        End Try
    End Sub
    Public Sub Calc_RT_MlineLoad(ByRef MyN As Integer, _
                                 ByRef L As LineLoad, ByRef R As RT_Wall, _
                                 ByRef MyW As Wall, ByRef ST As Stage, _
                                 ByRef Xc As Double, ByRef Yc As Double, _
                                 ByRef Mdr As Double, ByRef Mres As Double, _
                                 ByRef FxDR As Double, ByRef FXres As Double, _
                                 ByRef DR_Side As Double, _
                                 ByRef FZdown As Double, ByRef FZup As Double, ByRef LF As Double)

        Dim VertResult As Boolean
        Dim XBIntercept() As Double
        Dim LatLoadDist As Double
        Dim YSurface As Double
        Dim i As Integer
        Dim DownLoad As Double
        Dim UpLoad As Double

        ' Exceptions are swallowed, and some totals may already have been updated before the
        ' failure.
        Try
            '******************************************************************************************
            '   We need to pass off the location of the load to the link elements to aplly to the
            '   anchor and wall. We need to check if the load is at ground level and then apply the DEEP
            '   line load to the encompassing path node.. else then we need to check that path node pairs
            '   and then apply the DEEP line load to the wall path node pair (above or below surface)
            '
            '*** get the path (which includes the wall in this area) positions at x of load
            '
            If L.IsActive(MyN) = False Then Exit Sub
            '
            '*** get the plan view (x,y) points that are at X of the line load. this lets you see which
            '    side of the base of wall the load acts on so we dont add the stresses from bearing (unloading)
            '    walls!
            '
            VertResult = Mod_Math.Inter_ClosedPath_MultiYatX(R.x, R.y, XBIntercept, L.X, True)
            If VertResult Then
                '*** make sure that the profile location is left or right of the wall or at ground
                If L.Z(MyN) < XBIntercept(XBIntercept.GetUpperBound(0)) Then Exit Sub
                ' node on wall
                i = Detect_RT_Wall_POS(R, L.X, L.Z(MyN))
                ' A negative position means the load is off the wall, so it counts only at or
                ' below the ground surface.
                If i < 0 Then 'above surface 
                    YSurface = Y_Surface(MyN, L.X, ST, MyW, R)
                    If L.Z(MyN) > YSurface Then Exit Sub
                End If
                '
                '**************************************************************************************
                '*** moments should not be reduced based on active side for surface effects
                '
                LatLoadDist = (Xc - L.X) * L.Pz(MyN) * LF * (-DR_Side)
                If LatLoadDist >= 0 Then
                    Mres = Mres + Math.Abs(LatLoadDist)
                Else
                    Mdr = Mdr + Math.Abs(LatLoadDist)
                End If

                '*** add the surface load
                FZdown = FZdown + Math.Max(L.Pz(MyN) * LF, 0)
                FZup = FZup + Math.Abs(Math.Min(L.Pz(MyN) * LF, 0))

                '*** this part adds the load to the anchor
                UpLoad = Math.Abs(Math.Max(DR_Side * L.Px(MyN) * LF, 0))
                FXres = FXres + UpLoad
                Mres = Mres + UpLoad * (L.Z(MyN) - Yc)
                DownLoad = Math.Abs(Math.Max(-DR_Side * L.Px(MyN) * LF, 0))
                FxDR = FxDR + DownLoad
                Mdr = Mdr + DownLoad * (L.Z(MyN) - Yc)
            End If


        Catch ex As Exception

        End Try
    End Sub
#End Region

End Module
