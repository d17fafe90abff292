Imports System.Math

Partial Module ModMain
#Region "1. CANTILEVER WALL ANALYSIS"
    ''' <summary>
    ''' MAIN subroutine solving the wall deflection curve
    ''' due to Tributary (user-defined) loads and
    ''' 3 SoilSpring BC's's
    ''' </summary>
    ''' <param name="MyN">integer: Stage Number</param>
    ''' <param name="MyW">structure: current wall</param>
    ''' <param name="IsFirstStage">boolean: true if MyN=1, else False</param>
    ''' <param name="MyST">structure: current stage</param>
    ''' <param name="MyU">integer: stufy group number #</param>
    ''' <param name="DS">Design Section object</param>
    Public Sub CantileverWall_Springs(ByVal MyN As Integer, _
                                      ByRef MyW As Wall, _
                                      ByVal IsFirstStage As Boolean, _
                                      ByRef MyST As Stage, _
                                      ByRef MyU As Integer, _
                                      ByRef DS As DesignSection)
        Dim I As Integer, J As Integer
        Dim nD As Integer = MyW.Nd
        Dim MyConv As Double = 0.01  '   0.1%
        Dim dxO(nD) As Double  '   DISPLACEMENT AT PREVIOUS INCREMENT
        Dim dx1(nD) As Double  '   DISPLACEMENT AT CURRENT INCREMENT
        ' Relaxation factor: each pass moves the working deflection 25% of the way from the old
        ' shape toward the newly integrated one.
        Dim DxInc As Double = 0.25
        Dim M(nD) As Double, VI(nD) As Double, VJ(nD) As Double
        Dim TH(nD) As Double
        Dim Wi(nD) As Double, Wj(nD) As Double
        Dim IsPosL As Boolean
        ' The first pass uses this 0.05 shift because there is no previous base shear to compare
        ' with.
        Dim convT = 0.05
        IsPosL = MyW.SpRI(30).IsActive(MyN)
        '   0.2: SET UP DISPLACEMENTS
        '   0.2.B: SET UP TRIBUTARY LOADS ON WALL PER STAGE
        Dim M1(nD) As Double
        For I = 0 To nD
            M1(I) = 0
        Next I

        '   Set up Towers/Strutters Load By 'M1'
        Try
            ' A zero-length LineLoads array gives an upper bound of -1, so no load is mapped. Any
            ' exception during mapping ends it, and loads already added to M1 are kept.
            Dim nL As Integer = DS.LineLoads.GetUpperBound(0)
            For J = 0 To nL
                If DS.LineLoads(J).IsActive(MyN) And DS.LineLoads(J).IsOnWall = True Then
                    Dim ZB = DS.LineLoads(J).Z(MyN)
                    For I = 1 To nD
                        If ZB <= MyW.EL(I - 1) And ZB >= MyW.EL(I) Then
                            Dim Dz = MyW.EL(I - 1) - MyW.EL(I)
                            If ZB > (MyW.EL(I) + Dz / 2) Then
                                M1(I - 1) = M1(I - 1) + DS.LineLoads(J).Px(MyN)
                            Else
                                M1(I) = M1(I) + DS.LineLoads(J).Px(MyN)
                            End If
                            Exit For
                        End If
                    Next I
                End If
            Next J
        Catch ex As Exception
        End Try

        '       2.B: MAIN LOOP
        '   - CALCULATE REACTION FORCES TO SOIL SPRINGS
        '   - CALCULATE VERTICAL FORCES(SHEAR), BENDING MOMENTS, SLOPES, DEFLECTIONS
        '   - ADJUST DISPLACEMENTS
        ' 2B.I: SET UP SOIL SPRING ABSOLUTE PRESSURES

        '   install at-rest pressures
        If IsFirstStage Then
            Set_WallStresses_AtRest(MyN, MyW, True, True)
            For I = 0 To nD
                dxO(I) = 0
                dx1(I) = 0  '   0.2:  INITIALIZE DEFLECTIONS
                M(I) = 0
                Wi(I) = 0
                Wj(I) = 0
                VI(I) = 0
                VJ(I) = 0
                TH(I) = 0
            Next I

            Dim nC As Integer = 0
            Dim Vj0 = 0.0
            Dim M10 = 0.0
            ' This loop has no convergence test and always runs 101 passes, exiting only once nC
            ' exceeds 100.
            Do 'convergence
                nC = nC + 1
                '   REACTION LOADS
                '   includes calculation of soil spring reaction R
                Cant_1_Rsprings(MyN, MyW, dxO, IsFirstStage)
                '   2B.II: LOOP THROUGH LEFT WALL NODES AND CALCULATE REACTIONS
                '   -CANTILEVER WALL, LEFT SIDE(excavation): SPRINGS
                '---------------------------------------------------------------------------------------------------------
                Dim ELpass = Min(MyST.SurfaceL(MyST.SurfaceL.GetUpperBound(0)).Y, MyST.SurfaceR(0).Y)

                '   NOTE!!!: total pressures may be higher AND LOWER than at rest
                '   RANKINE/ LATERAL SUPPORT METHOD
                '   THEREFORE, CALCULATE MIXED STRESSES ACCORDINGLY
                '-------------------------------------------------------------------------------------------------------

                Cant_2_TotalPres(MyN, MyW, Wi, Wj, ELpass)

                '   3. Calculate Vertical Shear
                Dim VJ1 = Cant_3_Shear(MyN, MyW, VI, VJ, Wi, Wj, M1)
                '   4. CALCULATE BENDING MOMENT
                Dim M11 As Double = Cant_4_Moment(MyN, MyW, M, VI, VJ, Wi, Wj, M1)
                ' 2B: 5. CALCULATE SLOPE
                SetUpWallEI(MyW, MyN, M, MyU, DS)
                ' SetUpWallEI must run before the deflection integration, which divides by the EI
                ' values it sets for this stage.
                Cant_5_Slope(MyN, MyW, TH, M, VI, VJ, Wi, Wj, M1)
                Cant_6_Deflections(MyN, MyW, dx1, dxO, TH, M, VI, VJ, Wi, Wj, M1)


                If nC > 1 Then
                    Try
                        '   convT is the deflection correction factor
                        convT = 0.05 * Abs(VJ1 - Vj0) / Abs(Vj0)
                        convT = Min(convT, 0.01) '   convergence tolerance
                    Catch ex As Exception
                        convT = 0.01
                    End Try
                End If


                '   30b. CORRECT DEFORMED SHAPE OF WALL
                Cant_7_IncrDx(MyW.Nd, dxO, dx1, DxInc, Vj0, M10, VJ1, M11, convT)
                ' Keep this pass's base shear and moment so the next pass can measure their
                ' change.
                Vj0 = VJ1
                M10 = M11
                '   33b. CONVERGENCE CRITERIA STRUCTURE
                If nC > 100 Then
                    Exit Do
                End If
            Loop
        End If

        ' Only the first stage is solved above. For any other stage these arrays are still at
        ' their zero initial values, and zeros are stored for stage MyN.
        For I = 0 To MyW.Nd
            MyW.dx(I, MyN) = dx1(I)
            MyW.M(I, MyN) = M(I)
            MyW.VI(I, MyN) = VI(I)
            MyW.VJ(I, MyN) = VJ(I)
            MyW.an(I, MyN) = TH(I)
        Next I
    End Sub

    ''' <summary>
    ''' computes the reaction (spring force) for all active spring
    ''' </summary>
    ''' <param name="MyN">stage number</param>
    ''' <param name="MyW">current wall</param>
    ''' <param name="Dx0">previous state deflection array</param>
    ''' <param name="IsFirstStage">boolean: true if the current stage is the first</param>
    Public Sub Cant_1_Rsprings(MyN As Integer, _
                               ByRef MyW As Wall,
                               ByRef Dx0() As Double,
                               ByVal IsFirstStage As Boolean)
        ' Springs react to the previous relaxed deflection dxO, not the one being computed. The -1
        ' for left springs and +1 for right springs make one wall movement compress one face and
        ' unload the other.
        For I = 0 To MyW.Nd
            '   COMPUTE REACTION FORCES: 'R' meaning SPRING strength
            MyW.SpLI(I).R(MyN) = R_SoilSpring(MyN, IsFirstStage, Dx0(I), -1, MyW.SvL(I, MyN), MyW.SpLI(I))
            MyW.SpLJ(I).R(MyN) = R_SoilSpring(MyN, IsFirstStage, Dx0(I), -1, MyW.SvL(I, MyN), MyW.SpLJ(I))
            MyW.SpRI(I).R(MyN) = R_SoilSpring(MyN, IsFirstStage, Dx0(I), 1, MyW.SvR(I, MyN), MyW.SpRI(I))
            MyW.SpRJ(I).R(MyN) = R_SoilSpring(MyN, IsFirstStage, Dx0(I), 1, MyW.SvR(I, MyN), MyW.SpRJ(I))
        Next I
    End Sub
    Public Sub Cant_2_TotalPres(MyN As Integer, _
                                ByRef MyW As Wall, _
                                ByRef Wi() As Double, _
                                ByRef Wj() As Double, _
                                ByVal ELpass As Double)
        Dim I As Integer
        Dim EL As Double
        Dim RaL As Double, RaR As Double
        For I = 0 To MyW.Nd
            EL = MyW.EL(I)
            Select Case EL
                Case Is > ELpass
                    RaL = MyW.S : RaR = MyW.S
                Case Is = ELpass
                    RaL = MyW.S : RaR = MyW.Spass
                Case Is < ELpass
                    RaL = MyW.Spass : RaR = MyW.Spass
            End Select
            ' Net lateral load is the left spring plus factored left water and surcharge, minus
            ' the right spring and factored right water. A positive result pushes from the left
            ' face.
            Wi(I) = MyW.SpLI(I).R(MyN) + RaL * (MyW.WpresL(I, MyN) + MyW.QpresI(I, MyN)) _
                 - MyW.SpRI(I).R(MyN) - RaL * MyW.WpresR(I, MyN)
            Wj(I) = MyW.SpLJ(I).R(MyN) + RaR * (MyW.WpresL(I, MyN) + MyW.QpresJ(I, MyN)) _
                 - MyW.SpRJ(I).R(MyN) - RaR * MyW.WpresR(I, MyN)
        Next I
    End Sub
    Public Function Cant_3_Shear(MyN As Integer, _
                                 ByRef MyW As Wall, _
                                 ByRef Vi() As Double, _
                                 ByRef Vj() As Double, _
                                 ByRef wi() As Double, _
                                 ByRef wj() As Double, _
                                 ByRef QL() As Double) As Double
        Dim I As Integer
        ' The top of the wall is a free end, so shear starts at zero.
        Vi(0) = 0 : Vj(0) = 0
        For I = 1 To MyW.Nd
            ' Vi is the shear just above node I. Vj adds the point load at that node. Dz is
            ' positive because elevations drop with index.
            Vi(I) = Vj(I - 1) + 0.5 * (wj(I - 1) + wi(I)) * (MyW.EL(I - 1) - MyW.EL(I))
            Vj(I) = Vi(I) + QL(I)
        Next I
        ' Base shear is the quantity the iteration tracks between passes.
        Cant_3_Shear = Vj(MyW.Nd)
    End Function
    Public Function Cant_4_Moment(MyN As Integer, _
                                  ByRef MyW As Wall, _
                                  ByRef M1() As Double, _
                                  ByRef Vi() As Double, _
                                  ByRef Vj() As Double, _
                                  ByRef wi() As Double, _
                                  ByRef wj() As Double, _
                                  ByRef QL() As Double)
        Dim I As Integer
        Dim Dz As Double, DWdz As Double
        M1(0) = 0
        For I = 1 To MyW.Nd
            Dz = MyW.EL(I - 1) - MyW.EL(I)
            DWdz = (wi(I) - wj(I - 1)) / Dz
            ' Closed-form moment over a segment whose load varies linearly from wj(I-1) to wi(I):
            ' the rectangular term, the triangular term and the carried shear times Dz.
            M1(I) = M1(I - 1) + 0.5 * wj(I - 1) * Dz ^ 2 + DWdz / 6 * Dz ^ 3 + Vj(I - 1) * Dz
        Next I
        Cant_4_Moment = M1(MyW.Nd)
    End Function

    Public Function Cant_5_Slope(MyN As Integer, _
                                 ByRef MyW As Wall, _
                                 ByRef TH() As Double, _
                                 ByRef M1() As Double, _
                                 ByRef Vi() As Double, _
                                 ByRef Vj() As Double, _
                                 ByRef wi() As Double, _
                                 ByRef wj() As Double, _
                                 ByRef QL() As Double)
        Dim I As Integer
        Dim Dz As Double, DWdz As Double
        Dim Zi As Double
        M1(0) = 0
        ' Slope is integrated upward from the toe. TH(Nd) is not assigned here, so the base slope
        ' stays at its initial value.
        For I = MyW.Nd - 1 To 0 Step -1
            Dz = MyW.EL(I) - MyW.EL(I + 1)
            DWdz = (wj(I) - wi(I + 1)) / Dz
            TH(I) = wi(I + 1) / 6 * Dz ^ 3 + DWdz / 24 * Dz ^ 4 + Vi(I + 1) / 2 * Dz ^ 2 + M1(I + 1) * Dz + TH(I + 1)
        Next I
    End Function

    ''' <summary>
    ''' computes the deformation of the wall
    ''' </summary>
    Public Function Cant_6_Deflections(ByVal MyN As Integer,
                                       ByRef MyW As Wall,
                                       ByRef DX1() As Double,
                                       ByRef DX0() As Double,
                                       ByRef TH() As Double,
                                       ByRef M1() As Double,
                                       ByRef Vi() As Double,
                                       ByRef Vj() As Double,
                                       ByRef wi() As Double,
                                       ByRef wj() As Double,
                                       ByRef QL() As Double) As Double
        Dim I As Integer
        Dim Dz As Double, DWdz As Double
        Dim EI As Double
        M1(0) = 0
        '. kept current deflection DX1(ConstNd+1)
        DX1(MyW.Nd) = DX0(MyW.Nd)

        For I = MyW.Nd - 1 To 0 Step -1
            Dz = MyW.EL(I) - MyW.EL(I + 1)
            DWdz = (wj(I) - wi(I + 1)) / Dz
            EI = MyW.EI(I, MyN) / 12
            DX1(I) = (wi(I + 1) / 24 * Dz ^ 4 + DWdz / 120 * Dz ^ 5 + Vi(I + 1) / 6 * Dz ^ 3 + M1(I + 1) / 2 * Dz ^ 2 + TH(I) * Dz) / EI + DX1(I + 1)
        Next I
    End Function

    Public Function Cant_7_IncrDx(n As Integer, _
                                  ByRef D1() As Double, _
                                  ByRef D2() As Double, _
                                  ByVal Incr As Double, _
                                  ByVal errV0 As Double, _
                                  ByVal errM0 As Double, _
                                  ByVal errV As Double, _
                                  ByVal errM As Double, _
                                  ByVal dxCorr As Double)
        Dim I As Integer
        Dim Is_Pos = 0
        Dim DxV0 As Double = D1(n)
        Dim DeltaF As Double = errV - errV0
        '   the negative sign controls the direction of the increasing/decreasing gradients

        If errV > 0 Then
            ' The uniform shift runs against the sign of the base shear. A zero shear gives no
            ' shift, only relaxation.
            Is_Pos = -1
        ElseIf errV < 0 Then
            Is_Pos = 1
        End If

        For I = 0 To n
            ' Example: D1=0, D2=1, Incr=0.25, dxCorr=0.01 with positive errV gives 0.25-0.01=0.24.
            ' D2 is then set equal to D1, so both arrays leave holding the relaxed shape.
            D1(I) = D1(I) + (D2(I) - D1(I)) * Incr + dxCorr * Is_Pos
            D2(I) = D1(I)
        Next I
    End Function

    ''' <summary>
    ''' Calculates the spring force for Shear, Moment, Slope,
    '''     and Deflection BC
    ''' </summary>
    ''' <param name="MyN">JN: Excavation Phase No. (ie 1,2,3 etc..)</param>
    ''' <param name="IsFirstStage">boolean: is true if Stage/Excavation Phase No. is = 1</param>
    ''' <param name="y">Distance from the at-rest movement point 'x0'</param>
    ''' <param name="XDIR">int: -1 for Left Spring Forces (pushing right) and +1 for Right Springs (pushing left)</param>
    ''' <param name="sv">double: vertical effective stress</param>
    ''' <param name="SPR">Individual current Soil spring being computed</param>
    ''' <returns>double value: Reaction Force / Spring Force for BC's</returns>
    ''' <remarks>NOTE: this function is for all soils, not just clay (2 BC's: support and at-rest) or sand (3 BC's: init.,support, and compres.)</remarks>
    Public Function R_SoilSpring(MyN As Integer, IsFirstStage As Boolean, _
                                 ByVal y As Double, ByVal XDIR As Integer, _
                                 ByVal sv As Double, ByRef SPR As SoilSpring) As Double
        Dim Rc As Double : Rc = 0 : Dim Rs As Double : Rs = 0
        If SPR.IsActive(MyN) = False Then
            R_SoilSpring = 0 : Exit Function
        End If
        '       Used to turn the graphical interface into a continuous function
        Dim m1 As Double : m1 = 1
        Dim aFr As Double : aFr = 0.88 : Dim bFr As Double : bFr = 0.5 : Dim nFr As Double : Dim cFr As Double : cFr = 0.55
        Dim Alpha As Double : Alpha = (1 - Sin(SPR.Fr(MyN))) / (1 + Sin(SPR.Fr(MyN)))
        '       The 'B' both parameters are for Rankine stress equations
        Dim B As Double : B = 1 / Alpha
        Select Case IsFirstStage
            Case True
                ' On the first stage the spring reference points are reset, so dX is just y*XDIR.
                SPR.x0(MyN) = 0 : SPR.xMax(MyN) = 0 : SPR.xMin(MyN) = 0
            Case Else
        End Select
        '.  LOG DISTANCE FROM SPRING MOVEMEMENT POINT 'x0'
        Dim xF As Double = SPR.x0(MyN)
        Dim dX As Double = (y - xF) * XDIR
        Dim Dxi As Double = SPR.xMax(MyN) - xF
        Dim Dxc As Double = SPR.xMin(MyN) - xF
        Dim DxO As Double = SPR.x0(MyN) - xF
        '.  SET UP INITIAL AT-REST PRESSURES---
        '. the first part of the equation deals with rectangular force
        Dim Ao As Double : Ao = m1 * (SPR.bA(MyN) * SPR.So(MyN))  '  (so_REF*bA)
        Dim Ap As Double : Dim Ai As Double : Dim Ac As Double
        '. SANDS
        If SPR.k > 0 And SPR.Fr(MyN) > 0 Then
            nFr = SPR.Sv(MyN) / SPR.gT
            Rs = R_ReeseSand(MyN, dX, SPR)
        End If
        '.  PLASTIC CLAY
        If SPR.c(MyN) > 0 And SPR.e50 > 0 Then
            Rc = R_ReeseSoftClay(MyN, dX, SPR)
        End If
        Return Rs + Rc
    End Function

    ''' <summary>
    ''' Calculates the spring force for Shear, Moment, Slope,
    '''     and Deflection BC
    ''' </summary>
    ''' <param name="MyN">JN: Excavation Phase No. (ie 1,2,3 etc..)</param>
    ''' <param name="y">double: Distance from the at-rest movement point 'x0'</param>
    ''' <param name="SPR">Individual current Soil spring being computed</param>
    ''' <returns>double value: Reaction Force / Spring Force for BC's</returns>
    Public Function R_ReeseSand(MyN As Integer, ByVal y As Double, ByRef SPR As SoilSpring) As Double
        Dim Sgn As Integer : Sgn = 1 : Dim R As Double : R = 0
        ' Zero vertical stress returns 0 before the depth term Sv/gT and the power terms are
        ' formed.
        If SPR.Sv(MyN) = 0.0 Then
            R = 0 : Return R
        End If
        '   Set up program wide Default parameters
        Dim Alpha As Double : Alpha = (1 - Sin(SPR.Fr(MyN))) / (1 + Sin(SPR.Fr(MyN)))  '   Active Pressure Coefficient
        Dim B As Double : B = 1 / Alpha                                          '   Passive Pressure Coefficient
        Dim m1 As Double : m1 = 1                                                '   Melt-Down Parameter
        Dim aFr = 0.88
        Dim bFR = 0.5
        Dim nfr = 0.55
        '   Set up 'movement distance' as wall > SPR.x0
        ' NOTE: 'y' should be calculated somewhere in the calling process
        Dim Ys1 = 3 * SPR.b(MyN) / 80 * 12
        Dim Ys2 = Ys1 / 10
        '   Set up spring forces; NOTE: passive, active, and at-rest pressures only!
        '.  - AT-REST PRESSURE
        '   - This equation is the same for shallow, medium, and deep springs
        Dim Ao As Double : Ao = m1 * SPR.bA(MyN) * (SPR.So(MyN) - SPR.Sv(MyN) * Alpha)
        Dim Ap0 As Double : Ap0 = m1 * SPR.bA(MyN) * SPR.So(MyN)
        '   - PASSIVE PRESSURE
        '   - This equation is the same for shallow, medium, and deep springs
        Dim Ap1 As Double : Ap1 = m1 * SPR.bP(MyN) * (SPR.Sv(MyN) * B - SPR.So(MyN))
        Dim Ycp1 = SPR.b(MyN) / 60 * 12
        Dim Ycp2 = Ycp1 / 10
        Dim Ai2 As Double : Ai2 = bFr * SPR.bA(MyN) * (SPR.So(MyN) - SPR.Sv(MyN) * Alpha)    '   Depth uncorrected initial stiffness pressure
        Dim Ap2 As Double : Ap2 = bFr * SPR.bP(MyN) * (SPR.Sv(MyN) * B - SPR.So(MyN))          'corrected for the depth, in KSF
        Dim Rcons1 = (Ap1 - Ap2) / (Ys1 - Ycp1)
        Dim PowP1 As Double
        Dim Rcons2 = (Ao - Ai2) / (Ys2 - Ycp2)
        ' PowP1 makes the power curve's slope at Ycp1 equal Rcons1. PowP2 then makes the curve
        ' pass through Ap2 at Ycp1, so the curve is continuous in value and slope there.
        PowP1 = Ap2 / (Rcons1 * Ycp1)
        Dim PowI2 = Ai2 / (Rcons2 * Ycp2)
        Dim PowP2 As Double = Ap2 / Ycp1 ^ (1 / PowP1)
        Dim PowI1 As Double = Ai2 / Ycp2 ^ (1 / PowI2)
        Dim x = SPR.Sv(MyN) / SPR.gT
        ' Displacement where the linear branch k*x*y meets the power curve: k*x*y =
        ' PowP2*y^(1/PowP1) solved for y.
        Dim yul1 = (PowP2 / (SPR.k * (SPR.Sv(MyN) / SPR.gT))) ^ (PowP1 / (PowP1 - 1))
        Dim yul2 = (PowI1 / (SPR.k * (SPR.Sv(MyN) / SPR.gT))) ^ (PowI2 / (PowI2 - 1))
        ' Positive y compresses the spring toward the passive limit Ap1. Zero or negative y
        ' unloads it toward the limit Ao, using the shorter distances.
        If y > 0 Then
            Sgn = 1
            If y > 0 And y < (yul1) Then '(Y' is less that the point 'Yul1' where the function is no longer the same and
                R = x * SPR.k * y   '.    depends on the Coefficient of Horizontal Soil Reaction
            ElseIf y >= yul1 And y < Ycp1 Then '
                R = PowP2 * y ^ (1 / PowP1)
            ElseIf y >= Ycp1 And y <= Ys1 Then
                R = Ap2 + Rcons1 * (y - Ycp1)
            ElseIf y >= Ys1 Then
                R = Ap1
            End If
        End If
        If y <= 0 Then
            y = Abs(y)
            Sgn = -1
            If (y) >= 0 And (y) < (yul2) Then '   'Y' is less that the point 'Yul1' where
                R = x * SPR.k * y
            ElseIf y >= yul2 And (y) < Ycp2 Then
                R = PowI1 * y ^ (1 / PowI2)
            ElseIf y >= Ycp2 And y <= Ys2 Then
                R = Ai2 + Rcons2 * (y - Ycp2)
            ElseIf y >= Ys2 Then
                R = Ao
            End If
        End If

        ' The at-rest force Ap0 is the base, and the reaction adds to it or subtracts from it. y=0
        ' returns Ap0.
        Return Ap0 + Sgn * R
    End Function

    ''' <summary>
    ''' Calculates the spring factor for shear, moment, slope, and
    '''     deflection boundary condition specifically for Soft Clay
    '''     A(p)(0) = 2 * Su * A(p) = 2 * c * Ap * 0.5
    ''' </summary>
    ''' <param name="MyN">JN: Excavation Phase No. (ie 1,2,3 etc..)</param>
    ''' <param name="y">double: Distance from the at-rest movement point 'x0'</param>
    ''' <param name="SPR">Individual current Soil spring being computed</param>
    ''' <returns>double value: Reaction Force / Spring Force for BC's</returns>
    Public Function R_ReeseSoftClay(MyN As Integer, ByVal y As Double, ByRef SPR As SoilSpring) As Double
        Dim Sgn As Integer
        Dim m1 As Double : m1 = 1
        '   Set up ay distance(yp1,yp2,ys1,ys1) for spring force equations
        Dim Yp1 = SPR.e50 * Min(SPR.bP(MyN), 2.5 * SPR.b(MyN))
        Dim Yp2 = Yp1 / 10
        Dim Ys1 = 8 * Yp1
        Dim Ys2 = 8 * Yp2
        Dim Alpha As Double : Alpha = (1 - Sin(SPR.Fr(MyN))) / (1 + Sin(SPR.Fr(MyN)))
        Dim B As Double : B = 1 / Alpha

        '   Set up spring forces; NOTE: passive, active, and at-rest pressures only!
        '.  - AT-REST PRESSURE
        Dim Ai1 As Double : Ai1 = m1 * SPR.bA(MyN) * (2 * SPR.c(MyN) * Alpha ^ 0.5)
        ' The unloading limit is never below the at-rest force.
        Ai1 = Max(Ai1, m1 * SPR.bA(MyN) * SPR.So(MyN))
        Dim Ao As Double : Ao = m1 * SPR.bA(MyN) * SPR.So(MyN)
        '.  - PASSIVE PRESSURE
        Dim Ap As Double : Ap = m1 * SPR.bP(MyN) * (2 * SPR.c(MyN) * B ^ 0.5)
        '   The Passive Reaction
        Dim R As Double
        If y > 0 Then
            Sgn = 1
            If (y) >= 0 And (y) < (Ys1) Then
                R = 0.5 * Ap * ((y) / Yp1) ^ (1 / 3)
            ElseIf (y) >= Ys1 Then
                R = Ap
            End If
        End If
        If y <= 0 Then
            y = Abs(y)
            Sgn = -1
            If (y) >= 0 And (y) < (Ys2) Then
                R = 0.5 * Ai1 * ((y) / Yp2) ^ (1 / 3)
            ElseIf (y) >= Ys2 Then
                R = Ai1
            End If
        End If
        Return Ao + Sgn * R
    End Function

    ''' <summary>
    ''' Set Up basic Initial and Final Soil Spring Pressures from which TOTAL
    '''     Soil Spring Pressures will be ALTERED
    '''     + Set up Stage User configurations e.g. Use Kq, Use Ic, etc..
    '''     + Account for Wall Interface Friction
    ''' </summary>
    ''' <param name="MyN">JN: Excavation Phase No. (ie 1,2,3 etc..)</param>
    ''' <param name="MyW">WGt: Current Wall Number (ie.. 1,2,3, etc..)</param>
    ''' <param name="ST">JJ: Stage </param>
    ''' <remarks>REVISED: Feb 9, 2005
    ''' OLD Soil Spring Pressures DONE IN:
    '''     ComputeSpringSprings &amp; SetUpStageSprings
    '''     @ Soil Spring Pressures for Clay and Sands included in:
    '''       Soil Spring Strength
    ''' </remarks>
    Public Sub SetUp_SPRpressures(ByVal MyN As Integer, _
                                  ByRef MyW As Wall, _
                                  ByRef ST As Stage)
        Dim I As Integer
        Dim Sv As Double
        ' The percentage becomes a fraction; for example 50 becomes 0.5.
        Dim aSuP As Double = MyW.adhesionPerSu / 100
        For I = 0 To MyW.Nd
            ' Both left springs use the left vertical stress and both right springs use the right.
            Sv = MyW.SvL(I, MyN) : SoilSpringPressures(MyN, Sv, MyW.SpLI(I), ST, aSuP)
            Sv = MyW.SvL(I, MyN) : SoilSpringPressures(MyN, Sv, MyW.SpLJ(I), ST, aSuP)
            Sv = MyW.SvR(I, MyN) : SoilSpringPressures(MyN, Sv, MyW.SpRI(I), ST, aSuP)
            Sv = MyW.SvR(I, MyN) : SoilSpringPressures(MyN, Sv, MyW.SpRJ(I), ST, aSuP)
        Next I
    End Sub

    ''' <summary>
    ''' Calculates Soil Spring Pressures(1-SOFT CLAY and/or SOILS LACKING REACTION PRESSURES) &amp; returns value 'MaxSp1'/(2-SANDS) returns arraysSp1(),Sp2()
    ''' NOTE ON SIGNS: NEGATIVE PRESSSURES = TENSILE, POSITIVE PRESSURES = COMPRESSIVE
    '''     NEGATIVE ARE HOLDING UP THE WALL, POSITIVE ARE 'PUSHING' TOWARDS THE WALL
    ''' </summary>
    ''' <param name="MyN">integer: Stage Number</param>
    ''' <param name="sv">double: vertical effective stress</param>
    ''' <param name="SPR">SoilSpring object</param>
    ''' <param name="ST">Stage object</param>
    ''' <remarks>Called By: SetUp_SPRpressures</remarks>
    Public Sub SoilSpringPressures(ByVal MyN As Integer, _
                              ByVal sv As Double, _
                              ByRef SPR As SoilSpring, _
                              ST As Stage, _
                              ByRef aSuP As Double)
        Dim B As Double
        Dim Alpha As Double
        Dim KaCoh = 0.0
        Dim KpCoh = 0.0
        If SPR.IsClay Then
            ' Wall adhesion enters the cohesion terms for every clay spring in mode 1, only for
            ' springs flagged InitialUndrained in mode 2, and never otherwise.
            Select Case ST.UndrainedAnalysis
                Case 1
                    If ST.UseWallKaC Then KaCoh = aSuP
                    If ST.UseWallKpC Then KpCoh = aSuP
                Case 2
                    If SPR.InitialUndrained Then
                        If ST.UseWallKaC Then KaCoh = aSuP
                        If ST.UseWallKpC Then KpCoh = aSuP
                    End If

                Case Else
            End Select
        End If

        Alpha = (1 - Sin(SPR.Fr(MyN))) / (1 + Sin(SPR.Fr(MyN)))
        B = 1 / Alpha
        '   ADAPT EMPIRICAL K VALUES
        If ST.Resist_UseCaquot Then
            ' Caquot-Kerisel replaces only the passive coefficient. The active coefficient stays
            ' Rankine.
            B = Kp_CaquotKerisel(SPR.Fr(MyN), 0, 0, True, True)
        End If

        '   ACTIVE PRESSURES
        SPR.Sa(MyN) = Alpha * sv - 2 * SPR.c(MyN) * (Alpha + KaCoh) ^ 0.5
        ' Cohesion can drive active pressure below zero, and it is clamped to zero. At-rest uses
        ' SPR.Sv and Ko, while active and passive use the sv argument.
        SPR.Sa(MyN) = Max(0, SPR.Sa(MyN))
        '   AT REST PRESSURES
        SPR.So(MyN) = Max(0, SPR.Sv(MyN) * SPR.Ko)
        '   PASSIVE PRESSURES
        SPR.Sp(MyN) = B * sv + 2 * SPR.c(MyN) * (B + KpCoh) ^ 0.5
        SPR.Sp(MyN) = Max(0, SPR.Sp(MyN))
    End Sub
    ''' <summary>
    ''' set up soil spring strangths
    ''' </summary>
    ''' <param name="MyB">TB boring </param>
    ''' <param name="MyW">TJ Wall </param>
    ''' <param name="MyST">Stages array</param>
    ''' <param name="MySoils">array to define soil layers from boring</param>
    Public Sub SetUp_SoilSpringStrengths(ByVal MyB As Boring, _
                                         ByRef MyW As Wall, _
                                         ByVal MyST() As Stage, _
                                         ByVal MyGWT As GroundWater, _
                                         ByRef MySoils() As Soil, _
                                         ByRef UserSoilCode1 As General_SoilCode, _
                                         ByRef DS As DesignSection, _
                                         ByRef CheckActivationsB As Boolean, _
                                         ByRef Windex As Integer, _
                                         ByRef UseCustomLineMode As Boolean)


        Dim MyStr As String
        ' Both branches log a message first and then fill the same wall springs, from the borehole
        ' or from custom layer lines at the wall X.
        If UseCustomLineMode = False Then
            MyStr = "10.1.A: Soil spring strengths for wall " & Windex & " defined from borehole " & MyB.Name
            MyScratch.WriteMSG(MyStr)

            SetUp_SoilSpringStrengths_BASE(MyB, MyW, MyST, MyGWT, MySoils, UserSoilCode1, DS, CheckActivationsB, Windex)
        Else
            MyStr = "10.1.B: Soil spring strengths for wall " & Windex & " defined from custom layer lines at wall coordinates" & MyW.X
            MyScratch.WriteMSG(MyStr)

            SetUp_SoilSpringStrengthsCustomLayerLines(MyB, MyW, MyST, MyGWT, MySoils, UserSoilCode1, DS, CheckActivationsB, Windex)

        End If


    End Sub
#End Region

End Module
