' Finds the critical trial-wedge force on a wall at a point (MyX, MyZ) by sweeping a fan of
' straight failure lines and keeping the largest horizontal resultant. ActiveWedgeForce_AtXZ sets
' the sweep range from a Rankine-style term scaled by the stage's minimum and maximum wedge
' factors. It steps the surface end point across that range and calls Rx_Active_NEW once per
' trial, storing each trial's end point and forces in the caller's arrays. Rx_Active_NEW splits
' one failure line into at least five segments, samples soil strength, stresses and water
' pressures at each node, and sums a per-segment force balance into a horizontal resultant, with
' separate critical-state and peak sums for clay. DR_Side selects the side: with positive offsets
' the trial lines lie right of MyX for 1 and left of it for -1.
Option Strict Off
Option Explicit On

Partial Module MOD_PARATIE

    ''' <summary>
    ''' Returns the largest force among the trial wedges and keeps every trial in
    ''' Xwedge/Zwedge/Fact/FactCV/FactPK, which are reallocated here with one slot per trial.
    ''' Xcrit/Zcrit receive the surface point of the winning wedge. FactCVmax/FactPKmax receive the
    ''' largest critical-state and peak values; these start from 0, so they are never negative. Only
    ''' DR_Side 1 or -1 does any work; any other value returns 0 and leaves every output untouched.
    ''' </summary>
    Public Function ActiveWedgeForce_AtXZ(ByRef MyN As Integer, ByRef MyW As Wall, ByRef DR_Side As Integer, ByRef GWT As GroundWater, _
                                    ByRef MyX As Double, ByRef MyZ As Double, _
                                    ByRef MyST As Stage, ByRef MySTF As Stage, ByRef DS As DesignSection, ByRef MySoils() As Soil, ByRef tempUserCode As General_SoilCode, _
                                    ByRef Xwedge() As Double, ByRef Zwedge() As Double, _
                                    ByRef Fact() As Double, ByRef Xcrit As Double, ByRef Zcrit As Double, _
                                    ByRef DoNotAllowNegative As Boolean, ByRef UseClayPB As Boolean, _
                                    ByRef FactCV() As Double, ByRef FactPK() As Double, ByRef FactCVmax As Double, ByRef FactPKmax As Double) As Double
        'MyZ = elevation at which the force is computed

        On Error GoTo EhErrH
        Dim Fact_temp As Double

        Dim Dx_Calc As Double = 0.02
        Dim XX As Double
        Dim DX As Double
        Dim X1 As Double
        Dim j As Integer = 0
        Dim iver As Integer = 1
        Dim iborr As Integer = 0

        Dim Fcv_Temp As Double
        Dim Fpk_Temp As Double
        Dim DIRcv_Temp As Integer
        Dim DIRpk_Temp As Integer
        Dim DxCalc As Double = 1

        Dim LOOPS As Integer
        Dim TSD_Fact_Check As Double
        Dim TSD_Fact_Computed As Double
        Dim CDx As Double
        Dim ZZZ As Double
        Dim XTempCrit As Double

        Dim minSlope As Double = 0.75
        Dim maxSlope As Double = 1.25
        Dim XbremP As Double
        Dim XbremM As Double

        ' Passed to Rx_Active_NEW as MyU, where it chooses the divisor applied to cohesion.
        Dim UnitSys As Integer = DS.ProjectInfo.UnitSystem

        ' Stage values bound the sweep. A zero minimum falls back to 0.75, and the maximum is
        ' raised to at least the minimum, so XbremM is not smaller than XbremP when H_STR and the
        ' tangent term are positive.
        minSlope = MyST.Wedge_ACTmin
        maxSlope = MyST.Wedge_ACTmax
        If minSlope = 0 Then minSlope = 0.75 'default value
        maxSlope = Math.Max(maxSlope, minSlope)

        'elevations STR computation  -----
        Dim Ybnd_APO As Double
        Dim Ybnd_EXC As Double


        ' Ybnd_APO sets the negative floor and the fallback step below. The wedge height H_STR
        ' comes from the general surface at MyX instead.
        Ybnd_APO = GWT.Z(MyN)
        Ybnd_EXC = GWT.Zexc(MyN)

        If GWT.UseCustomSurface(MyN) Then
            Ybnd_APO = GWT.CustomSurface(MyN).Y_Surface(MyX)
            Ybnd_EXC = GWT.CustomSurface(MyN).Y_Surface(MyX)
        End If

        ' Example: a surface at 12 and MyZ = 2 give H_STR = 10.
        Dim YsuP As Double = ModMain.Y_SurfaceGeneral(MyN, MyX, DS)
        Dim H_STR As Double = YsuP - MyZ

        Dim BX As New SurfaceLine
        Dim x_MyB As Boring
        ' This equivalent boring at MyX is handed to every Rx_Active_NEW call, so all trials
        ' sample soil through the same boring.
        BX.GenerateEquivalentBoringAtX(MyN, MyX, DS, x_MyB, MySoils)

        ' Only the soil at the computation point sets the friction angle of the sweep range. Soils
        ' along each wedge are sampled inside Rx_Active_NEW.
        Dim MyC As Soil = SoilAt_XYZ(MyN, MyX, MyZ, DS, x_MyB, MySoils, tempUserCode, True, False, False, False)

        Dim MyB As Integer
        MyB = -1

        Dim aaa As Double
        Dim BBB As Double
        Dim CCC As Double

        If DR_Side = 1 Then
            'Active Design

            aaa = 0
            aaa = 0
            BBB = 0
            CCC = 0

            Fact_temp = 0

            ' The step is 2% of the height, capped at 0.25. H_STR = 10 gives 0.2, while H_STR = 20
            ' would give 0.4 and is capped to 0.25.
            Dx_Calc = Math.Min(0.25, 0.02 * H_STR)

            X1 = Ybnd_APO

            ' Rankine's slopes , sgn is taken at slope intersection(s)

            XbremP = H_STR * minSlope * Math.Tan(Math.PI / 4 - MyC.FR / 2)
            XbremM = H_STR * maxSlope * Math.Tan(Math.PI / 4 - MyC.FR / 2)

            ' With clay and UseClayPB, the span is built from FRpeak instead of FR.
            If MyC.IsClay And UseClayPB Then
                XbremP = H_STR * minSlope * Math.Tan(Math.PI / 4 - MyC.FRpeak / 2)
                XbremM = H_STR * maxSlope * Math.Tan(Math.PI / 4 - MyC.FRpeak / 2)
            End If

            ' When negatives are allowed, the best force starts from a negative floor so that
            ' negative wedge forces can still be chosen. Otherwise it starts at 0, and Xcrit/Zcrit
            ' are taken from the middle trial wedge if no wedge force is positive.
            If DoNotAllowNegative = False Then
                aaa = -MyC.gt * (Ybnd_APO - MyZ) ^ 2 * DS.ProjectInfo.ConvG - MyC.c * (H_STR)
            End If

            ' A zero step occurs when H_STR is 0, and a For loop with Step 0 would never move XX.
            ' The step is therefore rebuilt from Ybnd_APO - MyZ, and the offsets are adjusted when
            ' they coincide.
            If Dx_Calc = 0 Then
                Dx_Calc = 0.025 * (Ybnd_APO - MyZ)
                If XbremM = XbremP Then
                    If XbremM = MyX Then XbremM = MyX + 0.01
                    If XbremP = MyX Then XbremM = MyX + 0.05 * H_STR
                End If
            End If

            Dim loopVM As Integer = 0

            ' This first pass only counts trials so the arrays can be sized once, and j ends as
            ' the last index. The filling loop must keep the same bounds and step, or its index
            ' would run past the arrays. With the example above and a 0.2 step, the points are
            ' 6.25, 6.05 … 3.85, which is thirteen trials with j = 12.
            j = -1
            For XX = (MyX + XbremM) To (MyX + XbremP) Step (-Dx_Calc)
                j = j + 1
            Next XX


            ReDim Xwedge(j), Zwedge(j), Fact(j), FactCV(j), FactPK(j)
            j = -1

            For XX = (MyX + XbremM) To (MyX + XbremP) Step (-Dx_Calc)
                ' Each trial runs from (MyX, MyZ) to the surface above XX. DX = 1 makes
                ' Rx_Active_NEW use about one segment per unit of horizontal span, never fewer
                ' than five.
                Fact_temp = Rx_Active_NEW(MyN, MyW, GWT, DR_Side, MyZ, MyX, XX, MyST, MySTF, x_MyB, 0, 1, 0, iborr, UnitSys, MySoils, tempUserCode, DS, True, DoNotAllowNegative, UseClayPB, Fcv_Temp, Fpk_Temp, DIRcv_Temp, DIRpk_Temp)

                j = j + 1
                Xwedge(j) = XX
                ' This is the same surface elevation at which Rx_Active_NEW ends the failure line.
                Zwedge(j) = Y_Surface(MyN, XX, MyST, MyW)
                Fact(j) = Fact_temp
                FactCV(j) = Fcv_Temp
                FactPK(j) = Fpk_Temp
                ' Strict greater-than keeps the earliest trial on ties. Because the active sweep
                ' starts at the outer offset, that is the trial farthest from MyX.
                If Fact_temp > aaa Then
                    aaa = Fact_temp
                    Xcrit = XX
                    Zcrit = Zwedge(j)
                    DX = XX - MyX
                End If
                If Fcv_Temp > BBB Then BBB = Fcv_Temp
                If Fpk_Temp > CCC Then CCC = Fpk_Temp
            Next XX
            FactCVmax = BBB
            FactPKmax = CCC
            ' CInt rounds halves to even, so j = 5 picks index 2 and j = 12 picks index 6.
            If aaa = 0 Then
                Xcrit = Xwedge(CInt(j / 2))
                Zcrit = Zwedge(CInt(j / 2))
            End If

            Return aaa

        ElseIf (DR_Side = -1) Then
            'Passive Force

            Fact_temp = 0
            aaa = 0
            BBB = 0
            CCC = 0

            ' Same negative floor as the active branch, so negative passive forces can still win
            ' when they are allowed.
            If DoNotAllowNegative = False Then
                aaa = -MyC.gt * (Ybnd_APO - MyZ) ^ 2 * DS.ProjectInfo.ConvG - MyC.c * (H_STR)
            End If
            ' Same step rule as the active branch: 2% of H_STR, at most 0.25.
            Dx_Calc = Math.Min(0.25, 0.02 * H_STR)

            XbremP = H_STR * minSlope * Math.Tan(Math.PI / 4 - MyC.FR / 2)
            XbremM = H_STR * maxSlope * Math.Tan(Math.PI / 4 - MyC.FR / 2)

            ' Unlike the active branch, clay switches to FRpeak here whether or not UseClayPB is
            ' set.
            If MyC.IsClay Then
                XbremP = H_STR * minSlope * Math.Tan(Math.PI / 4 - MyC.FRpeak / 2)
                XbremM = H_STR * maxSlope * Math.Tan(Math.PI / 4 - MyC.FRpeak / 2)
            End If

            ' For zero height, the fallback step comes from the wall length MyW.L, not from the
            ' ground elevation.
            If Dx_Calc = 0 Then Dx_Calc = 0.025 * MyW.L

            Dim loopVM As Integer = 0

            ' When both offsets equal MyX, XbremP is moved so the sweep does not collapse to that
            ' value.
            If (XbremP = XbremM) And (XbremP = MyX) Then
                If XbremP = MyX Then XbremP = MyX - 0.01
                If XbremM = MyX Then XbremP = MyX - 0.05 * MyW.L
            End If

            DX = MyX - ((XbremM + XbremP) / 2)

            MyB = -1
            ' Passive trials start at the nearer offset XbremP and move away from MyX to XbremM.
            ' Ties therefore keep the trial nearest the wall, the reverse of the active sweep.
            For XX = (MyX - XbremP) To (MyX - XbremM) Step (-Dx_Calc)
                MyB = MyB + 1

            Next XX
            ' MyB serves here as the trial counter, and the same count-then-fill rule applies as
            ' in the active branch.
            ReDim Xwedge(MyB), Zwedge(MyB), Fact(MyB), FactCV(MyB), FactPK(MyB)
            MyB = -1

            For XX = (MyX - XbremP) To (MyX - XbremM) Step (-Dx_Calc)
                ' Here X1 < X0, so Rx_Active_NEW walks the line leftward and clamps water lookups
                ' to the left surface profile.
                Fact_temp = Rx_Active_NEW(MyN, MyW, GWT, DR_Side, MyZ, MyX, XX, MyST, MySTF, x_MyB, 0, 1, 0, iborr, UnitSys, MySoils, tempUserCode, DS, True, DoNotAllowNegative, UseClayPB, Fcv_Temp, Fpk_Temp, DIRcv_Temp, DIRpk_Temp)
                MyB = MyB + 1
                Xwedge(MyB) = XX
                Zwedge(MyB) = Y_Surface(MyN, XX, MyST, MyW)
                Fact(MyB) = Fact_temp
                FactCV(MyB) = Fcv_Temp
                FactPK(MyB) = Fpk_Temp
                If Fact_temp > aaa Then
                    aaa = Fact_temp
                    Xcrit = XX
                    Zcrit = Zwedge(MyB)
                    DX = MyX - XX
                End If
                If Fcv_Temp > BBB Then BBB = Fcv_Temp
                If Fpk_Temp > CCC Then CCC = Fpk_Temp
            Next XX
            FactCVmax = BBB
            FactPKmax = CCC
            ' Same half-to-even middle pick as the active branch.
            If aaa = 0 Then
                Xcrit = Xwedge(CInt(MyB / 2))
                Zcrit = Zwedge(CInt(MyB / 2))
            End If

            Return aaa
        End If

        ' Reached only when DR_Side is neither 1 nor -1; the function then returns 0.
        Exit Function
' Any runtime error goes on to the caller; no partial force is returned.
EhErrH:
        Throw Err.GetException()
    End Function

    ''' <summary>
    ''' Computes the horizontal resultant of one planar trial wedge from (X0, Y) up to the stage
    ''' surface above X1. It returns the sum built from FR and the cohesion C, and writes
    ''' critical-state and peak sums to RX_cv and RX_pk, which equal the return value unless
    ''' UseClayRXB is set. MyDIR, MyDIRcv and MyDIRpk count segments whose normal force comes out
    ''' positive.
    ''' </summary>
    Public Function Rx_Active_NEW(ByVal MyN As Integer, ByRef MyW As Wall, ByRef GWT As GroundWater, ByRef DR_Side As Integer, _
                    ByVal Y As Double, ByVal X0 As Double, ByVal X1 As Double, _
                    ByRef MyST As Stage, ByRef MySTF As Stage, ByRef MyB As Boring, ByVal Pwater As Double, ByVal DX As Double, ByVal MyD As Double, ByRef MyDIR As Integer, ByRef MyU As Integer, ByRef MySoils() As Soil, ByRef tempUserCode As General_SoilCode, ByRef DS As DesignSection, ByRef UseCustomLineMode As Boolean, ByRef DoNotAllowNegative As Boolean, _
                    ByRef UseClayRXB As Boolean, ByRef RX_cv As Double, ByRef RX_pk As Double, ByRef MyDIRcv As Integer, ByRef MyDIRpk As Integer) As Double
        'work for all soil types, Y is an elevation

        Dim N As Integer
        Dim N_1 As Integer
        Dim NS As Integer

        Dim nloops As Integer
        Dim minDXsteps As Integer
        nloops = 2
        minDXsteps = 5

        ' The segment count is |X1 - X0| / DX rounded half to even, with a minimum of five. DX is
        ' then reset so the segments tile the span exactly and keep its sign. Example: X0 = 0, X1
        ' = -3.6 and DX = 1 give 4, raised to 5 segments of DX = -0.72 walking leftward.
        nloops = Math.Round(Math.Abs(X1 - X0) / DX, 0)
        nloops = Math.Max(nloops, minDXsteps)
        DX = (X1 - X0) / nloops ' RESET DX

        Dim ok_isclay As Boolean

        'points along the failure line
        Dim Ysoil() As Double
        Dim Ysurface() As Double
        Dim XX() As Double
        Dim MC() As Double
        Dim MCcv() As Double
        Dim MFR() As Double
        Dim MFRcv() As Double
        Dim MFRpk() As Double
        Dim MIsClay() As Double
        Dim MUslip() As Double
        Dim MUsurf() As Double
        Dim MSveLat() As Double
        Dim MKhorizontal() As Double
        Dim MSigmaV() As Double
        Dim MKhorizontalcv() As Double
        Dim MKhorizontalpk() As Double

        ' Node arrays hold nloops+1 entries: 0 is the start at depth and nloops is the surface
        ' end. Segment arrays hold nloops entries, and segment k joins nodes k and k+1.
        ReDim Ysoil(nloops), Ysurface(nloops), XX(nloops), MC(nloops), MCcv(nloops), MFR(nloops), MFRcv(nloops), MFRpk(nloops)
        ReDim MIsClay(nloops), MUslip(nloops), MUsurf(nloops), MSveLat(nloops), MKhorizontal(nloops), MSigmaV(nloops), MKhorizontalcv(nloops), MKhorizontalpk(nloops)

        NS = nloops - 1

        Dim MyC As Soil

        'segments of the failure line
        Dim MDy() As Double
        Dim MDx() As Double
        Dim MPhi() As Double
        Dim MMPB() As Double
        Dim mya As Double
        Dim MAva() As Double
        Dim MTANdelta() As Double
        Dim MKhorizontalmedia() As Double
        Dim MSigmavmedia() As Double
        Dim MMPBmedia() As Double
        Dim MyExCoeff() As Double
        Dim MWaterLineF() As Double
        Dim MWaterLineFmedia() As Double
        Dim MUsurfForce() As Double
        Dim MUslipForce() As Double
        Dim MSigma_lat_static() As Double
        Dim MAvg_Kh() As Double
        Dim MSigmaV_sim() As Double
        Dim MAvg_C() As Double
        Dim MAvg_FI() As Double
        Dim MAvg_Ccv() As Double
        Dim MAvg_FIcv() As Double
        Dim MAvg_FIpk() As Double
        Dim YWater() As Double

        ReDim MDy(NS), MDx(NS), MPhi(NS), MMPB(NS)
        ReDim MAva(NS), MTANdelta(NS), MKhorizontalmedia(NS), MSigmavmedia(NS), MMPBmedia(NS), MyExCoeff(NS)
        ReDim MWaterLineF(NS), MWaterLineFmedia(NS), MUsurfForce(NS), MUslipForce(NS), MSigma_lat_static(NS)
        ReDim MAvg_Kh(nloops - 1), MSigmaV_sim(NS), MAvg_C(nloops - 1), MAvg_FI(NS), MAvg_Ccv(nloops - 1), MAvg_FIcv(NS), MAvg_FIpk(NS)
        ReDim YWater(nloops)

        Dim SumLatStatic As Double
        Dim SumUslip As Double
        Dim SumUsurf As Double
        Dim Xlimit As Double

        'unit weights conversion
        Dim MyP As Double = 1000

        Dim tempVal As Double
        Dim SigP As Double
        Dim MySlope As Double
        Dim SIGMAR As Double
        Dim siga_p As Double
        Dim siga_m As Double
        Dim wedgeExpKA As Integer

        ' MyP divides every cohesion value. It stays 1000 when MyU is below 1 and becomes 1/ConvC
        ' otherwise.
        Select Case MyU
            Case 1
                MyP = 1 / MODprojectInfo.GeneralInfo.ConvC
            Case Is >= 2
                MyP = 1 / MODprojectInfo.GeneralInfo.ConvC
        End Select

        'end point of the failure line, at the surface
        Ysoil(nloops) = Y_Surface(MyN, X1, MyST, MyW)
        XX(nloops) = X1
        ' Soil at the end node is sampled 0.1 below the surface point rather than at it.
        MyC = SoilAt_XYZ(MyN, XX(nloops), Ysoil(nloops) - 0.1, MyST, MyB, MyW, MySoils, tempUserCode, False, DS, UseCustomLineMode, False, False)
        MC(nloops) = MyC.c / MyP
        If MyC.IsClay Then
            MCcv(nloops) = 0
        Else
            MCcv(nloops) = 0
        End If
        MFR(nloops) = MyC.FR * Math.PI / 180
        ' Non-clay soils reuse FR for the critical-state and peak angles, so the three sums can
        ' differ only where clay is present.
        MFRcv(nloops) = If(MyC.IsClay, MyC.FRcv * Math.PI / 180, MFR(nloops))
        MFRpk(nloops) = If(MyC.IsClay, MyC.FRpeak * Math.PI / 180, MFR(nloops))
        MIsClay(nloops) = MyC.IsClay
        YWater(nloops) = Water_EL(MyN, GWT, XX(nloops), MyW.X)
        MSveLat(nloops) = SVE(MyN, XX(nloops), Ysoil(nloops), Ysoil(nloops), 0, MyST, MyB, MyW, False, MyU, MySoils, DS, False, UseCustomLineMode, tempUserCode, True)
        ' Water lookups clamp X to the outermost surface point on the side the line runs toward.
        ' For X1 >= X0 that is the last SurfaceR point; otherwise it is the first SurfaceL point.
        If X1 >= X0 Then
            Xlimit = MyST.SurfaceR(MyST.SurfaceR.GetUpperBound(0)).X
            MUslip(nloops) = Water_UatXYZ(MyN, GWT, MyW, MyST, MySTF, Math.Min(XX(nloops), Xlimit), Ysoil(nloops), 0, MyU, DS.ProjectInfo, DS)
        Else
            Xlimit = MyST.SurfaceL(0).X
            MUslip(nloops) = Water_UatXYZ(MyN, GWT, MyW, MyST, MySTF, Math.Max(XX(nloops), Xlimit), Ysoil(nloops), 0, MyU, DS.ProjectInfo, DS)
        End If
        Ysurface(nloops) = Y_Surface(MyN, XX(nloops), MyST, MyW)
        If X1 >= X0 Then
            ' A negative surface water pressure counts as 0.
            MUsurf(nloops) = Math.Max(0, Water_UatXYZ(MyN, GWT, MyW, MyST, MySTF, Math.Min(Xlimit, XX(nloops)), Ysurface(nloops), 0, MyU, DS.ProjectInfo, DS))
        Else
            MUsurf(nloops) = Math.Max(0, Water_UatXYZ(MyN, GWT, MyW, MyST, MySTF, Math.Max(Xlimit, XX(nloops)), Ysurface(nloops), 0, MyU, DS.ProjectInfo, DS))
        End If

        'start point of the failure line
        Ysoil(0) = Y
        XX(0) = X0
        MyC = SoilAt_XYZ(MyN, XX(0), Ysoil(0), MyST, MyB, MyW, MySoils, tempUserCode, False, DS, UseCustomLineMode, False, False)
        MC(0) = MyC.c / MyP
        If MyC.IsClay Then
            MCcv(0) = 0
        Else
            MCcv(0) = 0
        End If
        MFR(0) = MyC.FR * Math.PI / 180
        If MyC.IsClay Then
            MFRcv(0) = MyC.FRcv * Math.PI / 180
            MFRpk(0) = MyC.FRpeak * Math.PI / 180
        Else
            MFRcv(0) = MFR(0)
            MFRpk(0) = MFR(0)
        End If
        MIsClay(nloops) = MyC.IsClay
        YWater(0) = Water_EL(MyN, GWT, XX(0), MyW.X)
        MSveLat(0) = SVE(MyN, XX(0), Ysoil(0), YWater(0), 0, MyST, MyB, MyW, False, MyU, MySoils, DS, False, UseCustomLineMode, tempUserCode, True)
        MUslip(0) = Water_UatXYZ(MyN, GWT, MyW, MyST, MySTF, XX(0), Ysoil(0), 0, MyU, DS.ProjectInfo, DS)
        ' Interior nodes are placed on this straight line, so the failure surface is planar. The
        ' division requires X1 to differ from X0.
        MySlope = (Ysoil(nloops) - Ysoil(0)) / (XX(nloops) - XX(0))
        Ysurface(0) = Y_Surface(MyN, XX(0), MyST, MyW)
        MUsurf(0) = Math.Max(0, Water_UatXYZ(MyN, GWT, MyW, MyST, MySTF, XX(0), Ysurface(0), 0, MyU, DS.ProjectInfo, DS))
        MWaterLineF(0) = Water_LineF(MyN, GWT, MyW, MyST, XX(0), Ysoil(0), XX(0), Ysurface(0), 1, MyU, DS.ProjectInfo, DS)

        ' Each pass samples node N, then closes segment N-1 between it and the previous node.
        For N = 1 To nloops - 1
            N_1 = N - 1
            XX(N) = XX(0) + (DX * N)
            Ysoil(N) = Ysoil(0) + (XX(N) - XX(0)) * MySlope
            YWater(N) = Water_EL(MyN, GWT, XX(N), MyW.X)
            MyC = SoilAt_XYZ(MyN, XX(N), Ysoil(N), MyST, MyB, MyW, MySoils, tempUserCode, False, DS, UseCustomLineMode, False, False)
            MC(N) = MyC.c / MyP
            If MyC.IsClay Then
                MCcv(N) = 0
                ok_isclay = True
            Else
                MCcv(N) = 0
            End If
            MFR(N) = MyC.FR * Math.PI / 180
            If MyC.IsClay Then
                MFRcv(N) = MyC.FRcv * Math.PI / 180
                MFRpk(N) = MyC.FRpeak * Math.PI / 180
            Else
                MFRcv(N) = MFR(N)
                MFRpk(N) = MFR(N)
            End If
            MIsClay(N) = MyC.IsClay
            MSveLat(N) = SVE(MyN, XX(N), Ysoil(N), YWater(N), 0, MyST, MyB, MyW, False, MyU, MySoils, DS, False, UseCustomLineMode, tempUserCode, True)
            If X1 >= X0 Then
                MUslip(N) = Water_UatXYZ(MyN, GWT, MyW, MyST, MySTF, Math.Min(XX(N), Xlimit), Ysoil(N), 0, MyU, DS.ProjectInfo, DS)
            Else
                MUslip(N) = Water_UatXYZ(MyN, GWT, MyW, MyST, MySTF, Math.Max(XX(N), Xlimit), Ysoil(N), 0, MyU, DS.ProjectInfo, DS)
            End If
            Ysurface(N) = Y_Surface(MyN, XX(N), MyST, MyW)
            If X1 >= X0 Then
                MUsurf(N) = Math.Max(0, Water_U(MyN, GWT, Math.Min(XX(N), Xlimit), Ysurface(N), MyW.X, MyU, DS.ProjectInfo, DS))
            Else
                MUsurf(N) = Math.Max(0, Water_U(MyN, GWT, Math.Max(XX(N), Xlimit), Ysurface(N), MyW.X, MyU, DS.ProjectInfo, DS))
            End If

            ' MDy is the segment length along the failure line and MDx is the length along the
            ' ground surface over the same abscissas. Example: a horizontal step of 0.8 with a
            ' rise of 0.6 gives 1.0.
            MDy(N_1) = Math.Sqrt((XX(N) - XX(N_1)) ^ 2 + (Ysoil(N) - Ysoil(N_1)) ^ 2)
            MDx(N_1) = Math.Sqrt((XX(N) - XX(N_1)) ^ 2 + (Ysurface(N) - Ysurface(N_1)) ^ 2)

            mya = XX(N) - XX(N_1)

            ' These are the slip-line and surface inclinations. They are negative when the line is
            ' walked leftward, because mya is then negative.
            MPhi(N_1) = Math.Atan((Ysoil(N) - Ysoil(N_1)) / mya)
            MMPB(N_1) = Math.Atan((Ysurface(N) - Ysurface(N_1)) / mya)
            If X1 >= X0 Then
                MWaterLineF(N) = Water_LineF(MyN, GWT, MyW, MySTF, Math.Min(XX(N), Xlimit), Ysoil(N), Math.Min(XX(N), Xlimit), Ysurface(N), 1, MyU, DS.ProjectInfo, DS)
            Else
                MWaterLineF(N) = Water_LineF(MyN, GWT, MyW, MySTF, Math.Max(XX(N), Xlimit), Ysoil(N), Math.Max(XX(N), Xlimit), Ysurface(N), 1, MyU, DS.ProjectInfo, DS)
            End If
            MWaterLineFmedia(N_1) = MWaterLineF(N)
            ' Trapezoid rule example: pressures of 10 and 20 over a length of 0.5 give 7.5.
            MUsurfForce(N_1) = (MUsurf(N) + MUsurf(N_1)) * MDx(N_1) / 2 'water force on the surface
            SumUsurf += MUsurfForce(N_1)
            MUslipForce(N_1) = (MUslip(N) + MUslip(N_1)) * MDy(N_1) / 2 'water force on the failure line
            SumUslip += MUslipForce(N_1)

            ' The trapezoid of SVE values is taken over the horizontal width. The MUsurf terms are
            ' multiplied by 0, so surface water does not enter this term.
            MSigma_lat_static(N_1) = (MSveLat(N) + MSveLat(N_1) - 0 * MUsurf(N) - 0 * MUsurf(N_1)) * Math.Abs(XX(N) - XX(N_1)) / 2
            SumLatStatic += MSigma_lat_static(N_1)
            ' Strength values are averaged per segment from its two end nodes.
            MAvg_FI(N_1) = (MFR(N) + MFR(N_1)) / 2
            MAvg_C(N_1) = (MC(N) + MC(N_1)) / 2
            MAvg_FIcv(N_1) = (MFRcv(N) + MFRcv(N_1)) / 2
            MAvg_FIpk(N_1) = (MFRpk(N) + MFRpk(N_1)) / 2
            MAvg_Ccv(N_1) = (MCcv(N) + MCcv(N_1)) / 2
        Next N

        'last segment
        N = nloops
        N_1 = N - 1
        MDy(N_1) = Math.Sqrt((XX(N) - XX(N_1)) ^ 2 + (Ysoil(N) - Ysoil(N_1)) ^ 2)
        MDx(N_1) = Math.Sqrt((XX(N) - XX(N_1)) ^ 2 + (Ysurface(N) - Ysurface(N_1)) ^ 2)

        'WATER FORCE
        If X1 >= X0 Then
            MWaterLineF(N_1) = Water_LineF(MyN, GWT, MyW, MyST, Math.Min(XX(N_1), Xlimit), Ysoil(N_1), Math.Min(XX(N_1), Xlimit), Ysurface(N_1), 1, MyU, DS.ProjectInfo, DS)
        Else
            MWaterLineF(N_1) = Water_LineF(MyN, GWT, MyW, MyST, Math.Max(XX(N_1), Xlimit), Ysoil(N_1), Math.Max(XX(N_1), Xlimit), Ysurface(N_1), 1, MyU, DS.ProjectInfo, DS)
        End If

        MWaterLineFmedia(N_1) = 0

        If X1 >= X0 Then
            MUslip(N) = Water_UatXYZ(MyN, GWT, MyW, MyST, MySTF, Math.Min(XX(N), Xlimit), Ysoil(N), 0, MyU, DS.ProjectInfo, DS)
        Else
            MUslip(N) = Water_UatXYZ(MyN, GWT, MyW, MyST, MySTF, Math.Max(XX(N), Xlimit), Ysoil(N), 0, MyU, DS.ProjectInfo, DS)
        End If

        YWater(N) = Water_EL(MyN, GWT, XX(N), MyW.X)

        MUsurfForce(N_1) = (MUsurf(N) + MUsurf(N_1)) * MDx(N_1) / 2 'water force on the surface
        SumUsurf += MUsurfForce(N_1)
        MUslipForce(N_1) = (MUslip(N) + MUslip(N_1)) * MDy(N_1) / 2 'water force on the failure line
        SumUslip += MUslipForce(N_1)
        mya = XX(N) - XX(N_1)
        MPhi(N_1) = Math.Atan((Ysoil(N) - Ysoil(N_1)) / mya)
        MMPB(N_1) = Math.Atan((Ysurface(N) - Ysurface(N_1)) / mya)
        MSigma_lat_static(N_1) = (MSveLat(N) + MSveLat(N_1) - 0 * MUsurf(N) - 0 * MUsurf(N_1)) * Math.Abs(XX(N) - XX(N_1)) / 2
        SumLatStatic += MSigma_lat_static(N_1)
        MAvg_FI(N_1) = (MFR(N) + MFR(N_1)) / 2
        MAvg_C(N_1) = (MC(N) + MC(N_1)) / 2
        MAvg_FIcv(N_1) = (MFRcv(N) + MFRcv(N_1)) / 2
        MAvg_FIpk(N_1) = (MFRpk(N) + MFRpk(N_1)) / 2
        MAvg_Ccv(N_1) = (MCcv(N) + MCcv(N_1)) / 2

        ' Absolute slip angles let the balance below treat rightward and leftward lines alike.
        For N = 0 To nloops - 1
            MPhi(N) = Math.Abs(MPhi(N))
        Next N

        wedgeExpKA = 1
        MyDIR = 0
        MyDIRcv = 0
        MyDIRpk = 0
        siga_m = 0
        siga_p = 1 ' FS
        SIGMAR = 0
        Dim SIGMAR_cv As Double
        Dim SIGMAR_pk As Double
        If UseClayRXB = False Then
            '--------------------------------------Rx calculations---------------
            For N = 0 To nloops - 1
                ' Per segment, tempVal collects the driving load minus the slip-water term plus
                ' the surface-water term minus the cohesion term. The normal force is MAva =
                ' tempVal / (cos φ + tan δ sin φ), the resistance is MTANdelta = N tan δ + c·L,
                ' and the horizontal part is SigP = N sin φ − T cos φ. Example: φ = 45°, δ = 30°,
                ' c = 0 and tempVal = 10 give N ≈ 8.97, T ≈ 5.18 and SigP ≈ 2.68.
                tempVal = MSigmaV(N) + MSigmaV_sim(N) + MSigma_lat_static(N) - MUslipForce(N) * Math.Cos(MPhi(N)) + MUsurfForce(N) * Math.Abs(Math.Cos(MMPB(N))) - siga_p * MAvg_C(N) * MDy(N) * Math.Sin(MPhi(N))
                MAva(N) = (tempVal) / (Math.Cos(MPhi(N)) + Math.Tan(MAvg_FI(N)) * Math.Sin(MPhi(N)))
                If MAva(N) > 0 Then MyDIR = MyDIR + 1
                MTANdelta(N) = (MAva(N) * Math.Tan(MAvg_FI(N))) + MAvg_C(N) * MDy(N)
                SigP = (MAva(N) * Math.Sin(MPhi(N))) - (MTANdelta(N) * Math.Cos(MPhi(N)))
                ' The clamp acts per segment. Segment values of 3 and -1 sum to 3, not 2.
                If DoNotAllowNegative = True Then SigP = Math.Max(SigP, 0)
                SIGMAR = SIGMAR + SigP
            Next N
            ' Without clay mode, both variants equal the main sum.
            RX_cv = SIGMAR
            RX_pk = SIGMAR
        Else    'UseClayRxB = True
            ' This first pass is the same as the non-clay branch and produces the return value.
            For N = 0 To nloops - 1
                tempVal = MSigmaV(N) + MSigmaV_sim(N) + MSigma_lat_static(N) - MUslipForce(N) * Math.Cos(MPhi(N)) + MUsurfForce(N) * Math.Abs(Math.Cos(MMPB(N))) - siga_p * MAvg_C(N) * MDy(N) * Math.Sin(MPhi(N))
                MAva(N) = (tempVal) / (Math.Cos(MPhi(N)) + Math.Tan(MAvg_FI(N)) * Math.Sin(MPhi(N)))
                If MAva(N) > 0 Then MyDIR = MyDIR + 1
                MTANdelta(N) = (MAva(N) * Math.Tan(MAvg_FI(N))) + MAvg_C(N) * MDy(N)
                SigP = (MAva(N) * Math.Sin(MPhi(N))) - (MTANdelta(N) * Math.Cos(MPhi(N)))
                If DoNotAllowNegative = True Then SigP = Math.Max(SigP, 0)
                SIGMAR = SIGMAR + SigP
            Next N

            'Critical state
            For N = 0 To nloops - 1
                ' The critical-state pass uses the averaged FRcv with MCcv cohesion. MCcv is set
                ' to 0 at every node, so this pass and the peak pass are friction only.
                tempVal = MSigmaV(N) + MSigmaV_sim(N) + MSigma_lat_static(N) - MUslipForce(N) * Math.Cos(MPhi(N)) + MUsurfForce(N) * Math.Abs(Math.Cos(MMPB(N))) - siga_p * MAvg_Ccv(N) * MDy(N) * Math.Sin(MPhi(N))
                MAva(N) = (tempVal) / (Math.Cos(MPhi(N)) + Math.Tan(MAvg_FIcv(N)) * Math.Sin(MPhi(N)))
                If MAva(N) > 0 Then MyDIRcv = MyDIRcv + 1
                MTANdelta(N) = (MAva(N) * Math.Tan(MAvg_FIcv(N))) + MAvg_Ccv(N) * MDy(N)
                SigP = (MAva(N) * Math.Sin(MPhi(N))) - (MTANdelta(N) * Math.Cos(MPhi(N)))
                If DoNotAllowNegative = True Then SigP = Math.Max(SigP, 0)
                SIGMAR_cv = SIGMAR_cv + SigP
            Next N

            'Peak
            For N = 0 To nloops - 1
                ' The peak pass uses the averaged FRpk, again with the MCcv cohesion.
                tempVal = MSigmaV(N) + MSigmaV_sim(N) + MSigma_lat_static(N) - MUslipForce(N) * Math.Cos(MPhi(N)) + MUsurfForce(N) * Math.Abs(Math.Cos(MMPB(N))) - siga_p * MAvg_Ccv(N) * MDy(N) * Math.Sin(MPhi(N))
                MAva(N) = (tempVal) / (Math.Cos(MPhi(N)) + Math.Tan(MAvg_FIpk(N)) * Math.Sin(MPhi(N)))
                If MAva(N) > 0 Then MyDIRpk = MyDIRpk + 1
                MTANdelta(N) = (MAva(N) * Math.Tan(MAvg_FIpk(N))) + MAvg_Ccv(N) * MDy(N)
                SigP = (MAva(N) * Math.Sin(MPhi(N))) - (MTANdelta(N) * Math.Cos(MPhi(N)))
                If DoNotAllowNegative = True Then SigP = Math.Max(SigP, 0)
                SIGMAR_pk = SIGMAR_pk + SigP
            Next N
            RX_cv = SIGMAR_cv
            RX_pk = SIGMAR_pk
        End If
        ' In both modes the return value is the sum built from FR and C.
        Return SIGMAR
    End Function


End Module
