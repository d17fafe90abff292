' Computes a passive horizontal resistance on a wall, including an optional earthquake effect. A
' straight base line runs from the wall point (X0, Y) up to the ground surface at X1 and is cut
' into at least five segments. At each node it samples the soil, the vertical stress and the pore
' pressures on the base, on the terrain and on vertical side faces, then integrates these per
' segment with trapezoids. Each segment's normal force and shear resistance come from force
' equilibrium; their horizontal parts plus water forces are summed into the result. MyDIR returns
' 2 when DX is zero, -1 when some segment has a negative equilibrium denominator, and otherwise
' the count of segments with positive normal force minus the count clipped to zero.
Partial Module ModMain

    ''' <summary>
    ''' Gets the driving STATIC AND EQ force and the Direction with SIP method Ultizing exisitng variables
    ''' </summary>
    ''' <param name="MyN">stage index</param>
    ''' <param name="MyW">wall</param>
    ''' <param name="GWT">Groundwater</param>
    ''' <param name="R_Side">Current rotational direction (negative or positve)</param>
    ''' <param name="Y">the wall Y location</param>
    ''' <param name="X0">the starting X in a line Break can occur. Must be the first point in the line.</param>
    ''' <param name="X1">The  X  in a line Break can occur. Must Must be the last point in the line</param>
    ''' <param name="MyST">current stage on left or right side</param>
    ''' <param name="MySTF">current front stage</param>
    ''' <param name="MyB">all borings</param>
    ''' <param name="Pwater">fluid pressure</param>
    ''' <param name="DX">the interval. Either the dx in a straight line or the interval conditions</param>
    ''' <param name="MyDIR">Direction of sliding. 2  All directions</param>
    ''' <param name="MyU">Uplift water use.</param>
    ''' <param name="MySoils">soil layer array</param>
    Public Function Rx_Pass(MyN As Integer, ByRef MyW As Wall, ByRef GWT As GroundWater, ByRef R_Side As Integer, ByVal Y As Double, ByVal X0 As Double, ByVal X1 As Double,
                                ByRef MyST As Stage, ByRef MySTF As Stage, ByRef MyB As Boring, ByVal Pwater As Double, ByVal DX As Double, ByVal MyD As Double,
                                ByRef MyDIR As Integer,
                                ByRef MyU As Integer,
                                ByRef MySoils() As Soil, ByRef tempUserCode As General_SoilCode,
                                ByRef DS As DesignSection, ByRef UseCustomLineMode As Boolean) As Double
        ' All four statements run only when DX is zero; the function then returns 0 with MyDIR =
        ' 2, and the change to DX stays local because it is passed ByVal.
        If DX = 0 Then DX = 0.1 : Rx_Pass = 0 : MyDIR = 2 : Exit Function

        Dim m As Double = 1 : Dim n As Double = 0
        ' With earthquake use, m = 1/(1+ay) scales column weights, and n applies the horizontal
        ' coefficient only when its sign matches R_Side; for example, ax = 0.1 with R_Side = -1
        ' gives n = 0.
        If MyST.EQ_Use Then m = 1 / (1 + MyST.EQ_ay) : n = Math.Max(MyST.EQ_ax * R_Side, 0)
        Dim tSoil As Soil
        Dim NET_P As Double : Dim Ui As Double : Dim Ux As Double : Dim Ea As Double
        Dim W As Double : Dim Uy1 As Double : Dim FS As Double : Dim tX As Double
        Dim MyInt As Integer = 2 : Dim nDx As Double : Dim dY0 As Double : Dim Simp As Double
        Dim DEN As Double : Dim NUM As Double : Dim SumR As Double : Dim MyEQGF As Double : Dim MyEQ As Double
        Dim i As Integer

        ' DX is turned into a whole number of intervals, at least five, and then recomputed with a
        ' sign; for example, X0 = 0, X1 = 1, DX = 0.5 gives 2 intervals, raised to 5, so DX
        ' becomes 0.2, and it is negative when X1 < X0.
        MyInt = CInt(Math.Round(Math.Abs(X1 - X0) / DX, 0))
        MyInt = Math.Max(MyInt, 5) : DX = (X1 - X0) / MyInt

        ' Node arrays run from 0 to MyInt; the segment arrays below run from 0 to MyInt-1, where
        ' segment k lies between nodes k and k+1.
        Dim Yi(MyInt) As Double : Dim Y_Terr(MyInt) As Double : Dim Xi(MyInt) As Double : Dim C_T(MyInt) As Double
        Dim FR_T(MyInt) As Double : Dim UuB(MyInt) As Double : Dim UuY(MyInt) As Double : Dim Vix(MyInt) As Double
        Dim Viy(MyInt) As Double : Dim Wx(MyInt) As Double : Dim VixS(MyInt) As Double : Dim ViyS(MyInt) As Double

        Dim Dx_Seg(MyInt - 1) As Double : Dim Dy_Terr(MyInt - 1) As Double : Dim Dy(MyInt - 1) As Double : Dim Uyy(MyInt - 1) As Double
        Dim MyR(MyInt - 1) As Double : Dim MyQ(MyInt - 1) As Double : Dim Vx(MyInt - 1) As Double : Dim Vy(MyInt - 1) As Double
        Dim Uix(MyInt - 1) As Double : Dim Uiy(MyInt - 1) As Double : Dim UixS(MyInt - 1) As Double : Dim UiyS(MyInt - 1) As Double
        Dim Pp(MyInt - 1) As Double : Dim Aa(MyInt - 1) As Double : Dim Cx(MyInt - 1) As Double : Dim Ystex(MyInt - 1) As Double
        Dim My_Uy(MyInt - 1) As Double : Dim C_Seg(MyInt - 1) As Double : Dim Phi_Seg(MyInt - 1) As Double
        Dim El(MyInt) As Double

        ' Cohesion is divided by Simp: by 1000 when MyU is zero or negative, otherwise by 1/ConvC.
        Simp = 1000
        Select Case MyU
            Case 1 : Simp = 1 / MODprojectInfo.GeneralInfo.ConvC
            Case Is >= 2 : Simp = 1 / MODprojectInfo.GeneralInfo.ConvC
        End Select

        ' The far node sits on the surface at X1, and its soil is sampled 0.1 below the surface so
        ' that the layer beneath it is read.
        Yi(MyInt) = Y_Surface(MyN, X1, MyST, MyW)
        Xi(MyInt) = X1
        tSoil = SoilAt_XYZ(MyN, Xi(MyInt), Yi(MyInt) - 0.1, MyST, MyB, MyW, MySoils, tempUserCode, False, DS, UseCustomLineMode, False, False)
        C_T(MyInt) = tSoil.c / Simp
        FR_T(MyInt) = tSoil.FR * Math.PI / 180
        El(MyInt) = Water_EL(MyN, GWT, Xi(MyInt), MyW.X)
        ' This call passes the surface elevation in the slot where the other nodes pass their
        ' water elevation El.
        Vix(MyInt) = SVE(MyN, Xi(MyInt), Yi(MyInt), Yi(MyInt), 0, MyST, MyB, MyW, False, MyU, MySoils, DS, True, UseCustomLineMode, tempUserCode, True)

        ' tX is the outermost surface point on the sliding side, and X is clamped so it never
        ' passes that point; tX must be set here because the loop and the last segment reuse it.
        If X1 >= X0 Then
            tX = MyST.SurfaceR(MyST.SurfaceR.GetUpperBound(0)).X
            UuB(MyInt) = Water_UatXYZ(MyN, GWT, MyW, MyST, MySTF, Math.Min(Xi(MyInt), tX), Yi(MyInt), 0, MyU, DS.ProjectInfo, DS) 'bottom line's uplift
        Else
            tX = MyST.SurfaceL(0).X
            UuB(MyInt) = Water_UatXYZ(MyN, GWT, MyW, MyST, MySTF, Math.Max(Xi(MyInt), tX), Yi(MyInt), 0, MyU, DS.ProjectInfo, DS) 'bottom line's uplift
        End If

        Y_Terr(MyInt) = Y_Surface(MyN, Xi(MyInt), MyST, MyW)
        If X1 >= X0 Then
            ' Terrain pore pressure is clipped at zero, so suction never reduces the surface water
            ' load.
            UuY(MyInt) = Math.Max(0, Water_UatXYZ(MyN, GWT, MyW, MyST, MySTF, Math.Min(Xi(MyInt), tX), Y_Terr(MyInt), 0, MyU, DS.ProjectInfo, DS))
        Else
            UuY(MyInt) = Math.Max(0, Water_UatXYZ(MyN, GWT, MyW, MyST, MySTF, Math.Max(Xi(MyInt), tX), Y_Terr(MyInt), 0, MyU, DS.ProjectInfo, DS))
        End If

        ' Node 0 is the wall point; unlike the other nodes, its X is not clamped to tX.
        Yi(0) = Y : Xi(0) = X0
        tSoil = SoilAt_XYZ(MyN, Xi(0), Yi(0), MyST, MyB, MyW, MySoils, tempUserCode, False, DS, UseCustomLineMode, False, False)
        C_T(0) = tSoil.c / Simp
        FR_T(0) = tSoil.FR * Math.PI / 180
        El(0) = Water_EL(MyN, GWT, Xi(0), MyW.X)
        Vix(0) = SVE(MyN, Xi(0), Yi(0), El(0), 0, MyST, MyB, MyW, False, MyU, MySoils, DS, True, UseCustomLineMode, tempUserCode, True)
        UuB(0) = Water_UatXYZ(MyN, GWT, MyW, MyST, MySTF, Xi(0), Yi(0), 0, MyU, DS.ProjectInfo, DS)

        ' Slope of the straight base line, used to place the interior nodes on it.
        dY0 = (Yi(MyInt) - Yi(0)) / (Xi(MyInt) - Xi(0))
        Y_Terr(0) = Y_Surface(MyN, Xi(0), MyST, MyW)
        UuY(0) = Math.Max(0, Water_UatXYZ(MyN, GWT, MyW, MyST, MySTF, Xi(0), Y_Terr(0), 0, MyU, DS.ProjectInfo, DS))
        ' Water force on the vertical side face from the base point up to the terrain.
        UixS(0) = Water_LineF(MyN, GWT, MyW, MySTF, Xi(0), Yi(0), Xi(0), Y_Terr(0), 1, MyU, DS.ProjectInfo, DS)

        ' Each pass fills node i and closes segment i-1; node MyInt was filled earlier, so the
        ' last segment is finished after the loop.
        For i = 1 To MyInt - 1
            Xi(i) = Xi(0) + DX * i : Yi(i) = Yi(0) + (Xi(i) - Xi(0)) * dY0 : El(i) = Water_EL(MyN, GWT, Xi(i), MyW.X)
            tSoil = SoilAt_XYZ(MyN, Xi(i), Yi(i), MyST, MyB, MyW, MySoils, tempUserCode, False, DS, UseCustomLineMode, False, False)
            C_T(i) = tSoil.c / Simp
            FR_T(i) = tSoil.FR * Math.PI / 180
            Vix(i) = SVE(MyN, Xi(i), Yi(i), El(i), 0, MyST, MyB, MyW, False, MyU, MySoils, DS, True, UseCustomLineMode, tempUserCode, True)

            If X1 >= X0 Then
                UuB(i) = Water_UatXYZ(MyN, GWT, MyW, MyST, MySTF, Math.Min(Xi(i), tX), Yi(i), 0, MyU, DS.ProjectInfo, DS)       'bottom line's uplift
            Else
                UuB(i) = Water_UatXYZ(MyN, GWT, MyW, MyST, MySTF, Math.Max(Xi(i), tX), Yi(i), 0, MyU, DS.ProjectInfo, DS)       'bottom line's uplift
            End If

            Y_Terr(i) = Y_Surface(MyN, Xi(i), MyST, MyW)
            If X1 >= X0 Then
                UuY(i) = Math.Max(0, Water_U(MyN, GWT, Math.Min(Xi(i), tX), Y_Terr(i), MyW.X, MyU, DS.ProjectInfo, DS))
            Else
                UuY(i) = Math.Max(0, Water_U(MyN, GWT, Math.Max(Xi(i), tX), Y_Terr(i), MyW.X, MyU, DS.ProjectInfo, DS))
            End If

            Dx_Seg(i - 1) = Math.Sqrt((Xi(i) - Xi(i - 1)) ^ 2 + (Yi(i) - Yi(i - 1)) ^ 2)
            Dy_Terr(i - 1) = Math.Sqrt((Xi(i) - Xi(i - 1)) ^ 2 + (Y_Terr(i) - Y_Terr(i - 1)) ^ 2)
            nDx = Xi(i) - Xi(i - 1)
            ' Dy is the base inclination in radians and Uyy the terrain inclination; both take
            ' their sign from the X direction.
            Dy(i - 1) = Math.Atan((Yi(i) - Yi(i - 1)) / nDx)
            Uyy(i - 1) = Math.Atan((Y_Terr(i) - Y_Terr(i - 1)) / nDx) 'terrain's slope
            If X1 >= X0 Then
                UixS(i) = Water_LineF(MyN, GWT, MyW, MySTF, Math.Min(Xi(i), tX), Yi(i), Math.Min(Xi(i), tX), Y_Terr(i), 1, MyU, DS.ProjectInfo, DS)  'side face's seepage
            Else
                UixS(i) = Water_LineF(MyN, GWT, MyW, MySTF, Math.Max(Xi(i), tX), Yi(i), Math.Max(Xi(i), tX), Y_Terr(i), 1, MyU, DS.ProjectInfo, DS)  'side face's seepage
            End If

            ' A segment's UiyS is the side-face force at its far node i.
            UiyS(i - 1) = UixS(i)
            ' Trapezoid rule: for terrain pressures 10 and 20 over a terrain length of 2, Pp = 30.
            Pp(i - 1) = (UuY(i) + UuY(i - 1)) * Dy_Terr(i - 1) / 2
            NET_P += Pp(i - 1)

            ' Base uplift force uses the length along the base; Ui totals it over the whole wedge.
            Aa(i - 1) = (UuB(i) + UuB(i - 1)) * Dx_Seg(i - 1) / 2
            'area under pore pressure distribution
            Ui += Aa(i - 1)

            ' Column weight is the average vertical stress times the horizontal width; for Vix 100
            ' and 120 over 0.5, Cx = 55, or 50 after m = 1/1.1.
            Cx(i - 1) = (Vix(i) + Vix(i - 1) - 0 * UuY(i) - 0 * UuY(i - 1)) * Math.Abs(Xi(i) - Xi(i - 1)) / 2
            Cx(i - 1) *= m
            Ea += Cx(i - 1)

            ' Friction angles are averaged in radians.
            Phi_Seg(i - 1) = (FR_T(i) + FR_T(i - 1)) / 2
            'friction segments
            C_Seg(i - 1) = (C_T(i) + C_T(i - 1)) / 2
            'cohesion segments
        Next i

        ' Closes the last segment, which has no side face at its far end, so UiyS is set to 0.
        i = MyInt
        Dx_Seg(i - 1) = Math.Sqrt((Xi(i) - Xi(i - 1)) ^ 2 + (Yi(i) - Yi(i - 1)) ^ 2)
        Dy_Terr(i - 1) = Math.Sqrt((Xi(i) - Xi(i - 1)) ^ 2 + (Y_Terr(i) - Y_Terr(i - 1)) ^ 2)
        If X1 >= X0 Then
            UixS(i - 1) = Water_LineF(MyN, GWT, MyW, MySTF, Math.Min(Xi(i - 1), tX), Yi(i - 1), Math.Min(Xi(i - 1), tX), Y_Terr(i - 1), 1, MyU, DS.ProjectInfo, DS)
        Else
            UixS(i - 1) = Water_LineF(MyN, GWT, MyW, MySTF, Math.Max(Xi(i - 1), tX), Yi(i - 1), Math.Max(Xi(i - 1), tX), Y_Terr(i - 1), 1, MyU, DS.ProjectInfo, DS)
        End If
        UiyS(i - 1) = 0
        If X1 >= X0 Then
            UuB(i) = Water_UatXYZ(MyN, GWT, MyW, MyST, MySTF, Math.Min(Xi(i), tX), Yi(i), 0, MyU, DS.ProjectInfo, DS) 'bottom line's uplift
        Else
            UuB(i) = Water_UatXYZ(MyN, GWT, MyW, MyST, MySTF, Math.Max(Xi(i), tX), Yi(i), 0, MyU, DS.ProjectInfo, DS) 'bottom line's uplift
        End If

        El(i) = Water_EL(MyN, GWT, Xi(i), MyW.X)
        Pp(i - 1) = (UuY(i) + UuY(i - 1)) * Dy_Terr(i - 1) / 2
        NET_P += Pp(i - 1)
        Aa(i - 1) = (UuB(i) + UuB(i - 1)) * Dx_Seg(i - 1) / 2
        Ui += Aa(i - 1)

        nDx = Xi(i) - Xi(i - 1)
        Dy(i - 1) = Math.Atan((Yi(i) - Yi(i - 1)) / nDx)
        Uyy(i - 1) = Math.Atan((Y_Terr(i) - Y_Terr(i - 1)) / nDx) 'terrain's slope
        Cx(i - 1) = (Vix(i) + Vix(i - 1) - 0 * UuY(i) - 0 * UuY(i - 1)) * Math.Abs(Xi(i) - Xi(i - 1)) / 2
        Cx(i - 1) *= m
        Ea += Cx(i - 1)
        Phi_Seg(i - 1) = (FR_T(i) + FR_T(i - 1)) / 2
        C_Seg(i - 1) = (C_T(i) + C_T(i - 1)) / 2

        ' On the negative side, base angles are made positive so that every segment tilts the same
        ' way in the equilibrium terms.
        If R_Side = -1 Then
            For i = 0 To MyInt - 1
                Dy(i) = Math.Abs(Dy(i))
            Next i
        End If

        MyDIR = 0
        Dim tFactor As Double = 1
        For i = 0 To MyInt - 1
            ' With a base at 60° and friction at 35°: cos 60° = 0.5, and tan 35° · sin 60° ≈
            ' 0.606, so DEN ≈ -0.106 and the function returns 0 with MyDIR = -1.
            DEN = Math.Cos(Dy(i)) - Math.Tan(Phi_Seg(i)) * Math.Sin(Dy(i))

            If DEN < 0 Then              'considers de-stabilization of soil at bottom of wall.
                MyDIR = -1
                Rx_Pass = 0
                Exit Function
            End If
            ' Vertical load on the segment: column weight, less the vertical part of base uplift,
            ' plus the vertical part of terrain water, plus the cohesion term.
            NUM = Wx(i) + My_Uy(i) + Cx(i) - Aa(i) * Math.Abs(Math.Cos(Dy(i))) + Pp(i) * Math.Abs(Math.Cos(Uyy(i))) + tFactor * C_Seg(i) * Dx_Seg(i) * Math.Sin(Dy(i))

            MyR(i) = NUM / DEN
            ' Normal force from equilibrium, raised by the horizontal earthquake share of the
            ' column weight.
            MyR(i) += Cx(i) * n * Math.Abs(Math.Sin(Dy(i)))

            If MyR(i) > 0 Then MyDIR += 1
            ' A negative normal force is clipped to zero and lowers MyDIR; a value of exactly zero
            ' leaves MyDIR unchanged.
            If MyR(i) < 0 Then MyR(i) = 0 : MyDIR -= 1

            ' Shear resistance is N·tanφ + c·L, less the earthquake shear.
            MyQ(i) = MyR(i) * Math.Tan(Phi_Seg(i)) + C_Seg(i) * Dx_Seg(i)
            MyQ(i) += -Cx(i) * n * Math.Abs(Math.Cos(Dy(i)))
            SumR += MyR(i)
            ' Horizontal resistance of the segment from its normal and shear forces.
            W = MyR(i) * Math.Sin(Dy(i)) + MyQ(i) * Math.Cos(Dy(i))

            ' Net horizontal water force: the difference of the side faces, plus the base uplift's
            ' horizontal part, plus the terrain water term signed by R_Side.
            Uy1 = UiyS(i) + Aa(i) * Math.Sin(Dy(i)) - UixS(i) - Pp(i) * Math.Sin(Uyy(i)) * R_Side
            Ux += Uy1
            W += Uy1

            ' R_Side = 1 drops negative contributions, and R_Side = -1 takes the magnitude; any
            ' other value leaves W as it is.
            If R_Side = 1 Then W = Math.Max(W, 0) Else If R_Side = -1 Then W = Math.Abs(W)

            Rx_Pass += W
        Next i

        ' Applies the same equilibrium to the whole wedge as one block, using segment 0's
        ' inclination and friction.
        MyEQGF = (Ea + NET_P - Ui * Math.Cos(Dy(0))) / (Math.Cos(Dy(0)) - Math.Tan(Phi_Seg(0)) * Math.Sin(Dy(0)))
        MyEQ = MyEQGF * Math.Tan(Phi_Seg(0))
        FS = MyEQGF * Math.Sin(Dy(0)) + Ui * Math.Sin(Dy(0)) - UixS(0) + MyEQ * Math.Cos(Dy(0)) + C_Seg(0) * 0.5 / (Math.Tan(Dy(0)) * Math.Cos(Dy(0)))

        ' The returned resistance is never negative.
        Rx_Pass = Math.Max(Rx_Pass, 0)
    End Function
End Module
