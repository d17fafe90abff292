' Computes a horizontal passive resultant for the soil above a straight line that runs from depth
' Y at X0 up to the ground surface at X1, by cutting that wedge into at least five slices. Each
' node on the line gets soil strength, water values and an SVE load from the module's helpers
' (SoilAt_XYZ, SVE, Water_UatXYZ, Water_U, Water_LineF, Y_Surface). Segment arrays then hold
' trapezoidal sums or means of neighbouring nodes. For each slice, vertical equilibrium gives the
' base normal force and friction plus cohesion give the shear. Their horizontal components and the
' water thrusts are summed into the result. With UseClayRXB the slice pass also runs with the
' soils' FRcv and FRpeak angles and no cohesion, and those totals return through RX_cv and RX_pk.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic

Partial Module MOD_PARATIE

    ''' <summary>
    ''' Returns the summed horizontal resistance, never below zero. MyDIR is an output, and when
    ''' UseClayRXB is set, so are RX_cv, RX_pk, MyDIRcv and MyDIRpk. RX_cv and RX_pk are not
    ''' assigned otherwise. R_Side values 1 and -1 change the per-slice clamping and the sign of the
    ''' surface-water term. X1 must differ from X0, since the line slope divides by their
    ''' difference.
    ''' </summary>
    Function Rx_Pass_NEW(ByVal MyN As Integer, ByRef MyW As Wall, ByRef GWT As GroundWater, ByRef R_Side As Integer, _
                        ByVal Y As Double, ByVal X0 As Double, ByVal X1 As Double, _
                        ByRef MyST As Stage, ByRef MySTF As Stage, ByRef MyB As Boring, _
                        ByVal Pwater As Double, ByVal DX As Double, ByVal MyD As Double, _
                        ByRef MyDIR As Integer, ByRef MyU As Integer, _
                        ByRef MySoils() As Soil, ByRef tempUserCode As General_SoilCode, ByRef DS As DesignSection, _
                        ByRef UseCustomLineMode As Boolean, ByRef UseClayRXB As Boolean, _
                        ByRef RX_cv As Double, ByRef RX_pk As Double, ByRef MyDIRcv As Integer, ByRef MyDIRpk As Integer) As Double

        ' SXmbAS holds one slice's vertical load before division, and RES one slice's horizontal
        ' contribution.
        Dim SXmbAS, RES As Double
        Dim SumLOD As Double
        Dim LOD_MODE As Integer = 1

        Dim I, J, N As Integer
        N = 2

        Dim IS_CLAY As Boolean

        ' Per-node arrays, indexed 0..N once resized.
        Dim y_aux(), s0_aux(), x_aux() As Double
        Dim c_aux(), FR_RITB_aux(), FR_aux() As Double
        Dim FR_ESAU_aux(), FR_atan_aux(), Clay_aux() As Double
        Dim Iwater_aux(), yu_aux(), STR_YUm_aux() As Double
        Dim PESO_aux() As Double
        Dim I_sol As Soil

        ' Per-segment arrays, indexed 0..N-1; segment J lies between nodes J and J+1.
        Dim DL_sub_aux(), DL_lat_aux() As Double
        Dim Alfa_aux(), alfa0_aux() As Double
        Dim Nbase_aux(), Tbase_aux() As Double
        Dim LATw_up_aux(), LATw_dw_aux() As Double
        Dim UW_lat_aux(), UW_sub_aux() As Double
        Dim PESO_TERRENO_aux(), W_aux() As Double
        Dim COHm_aux(), LAM_aux() As Double
        Dim FR_RITBm_aux(), FR_ESAUm_aux(), FR_atanm_aux() As Double
        Dim V_aux() As Double

        Dim dx_C As Double
        Dim uu_w_aux As Double
        Dim SumSTR As Double
        Dim CUM_YI As Double
        Dim CUM_YU As Double
        Dim cr As Double
        Dim FattF As Double
        Dim FX_sum As Double
        Dim SUBalfa As Double
        Dim ROC As Double

        ' Totals of the FRcv and FRpeak passes, kept apart from the function result.
        Dim RXC_CV_store As Double, RXC_PK_store As Double

        Rx_Pass_NEW = 0

        ' A zero step cannot size the slices, so nothing is sliced, the result is 0 and MyDIR is
        ' set to 2.
        If DX = 0 Then
            DX = 0.1
            Rx_Pass_NEW = 0
            MyDIR = 2
        Else

            Dim A_EQ As Double = 1
            Dim XTR As Double = 0

            ' With the stage's seismic option on, slice loads are divided by 1 + EQ_ay, and XTR
            ' takes EQ_ax only when EQ_ax * R_Side is positive. E.g. EQ_ay = 0.2 gives A_EQ =
            ' 0.833, and EQ_ax = 0.1 gives XTR = 0.1 for R_Side = 1 but 0 for R_Side = -1.
            If MyST.EQ_Use Then

                A_EQ = 1 / (1 + MyST.EQ_ay)
                XTR = Math.Max(MyST.EQ_ax * R_Side, 0)

            End If

            ' Slice count from the requested step; Math.Round uses banker's rounding on .5. E.g.
            ' X0 = 2, X1 = 4.7, DX = 0.5 gives 5.4, rounded to 5.
            N = Math.Round(Math.Abs(X1 - X0) / DX, 0)
            '' se ho zone di controllo almeno 5 conci
            N = Math.Max(N, 5)
            ' The step is recomputed with sign, so N steps land exactly on X1 and run leftward
            ' when X1 < X0; the example above gives DX = 0.54.
            DX = (X1 - X0) / N

            ReDim y_aux(N), s0_aux(N), x_aux(N)
            ReDim c_aux(N), FR_RITB_aux(N), FR_aux(N)
            ReDim FR_ESAU_aux(N), FR_atan_aux(N), Clay_aux(N)
            ReDim Iwater_aux(N), yu_aux(N), STR_YUm_aux(N)
            ReDim PESO_aux(N)

            ReDim DL_sub_aux(N - 1), DL_lat_aux(N - 1)
            ReDim Alfa_aux(N - 1), alfa0_aux(N - 1)
            ReDim Nbase_aux(N - 1), Tbase_aux(N - 1)
            ReDim LATw_up_aux(N - 1), LATw_dw_aux(N - 1)
            ReDim UW_lat_aux(N - 1), UW_sub_aux(N - 1)
            ReDim PESO_TERRENO_aux(N - 1), W_aux(N - 1)
            ReDim COHm_aux(N - 1), LAM_aux(N - 1)
            ReDim FR_RITBm_aux(N - 1), FR_ESAUm_aux(N - 1), FR_atanm_aux(N - 1)
            ReDim V_aux(N)

            ' Every cohesion read below is divided by cr: the reciprocal of GeneralInfo.ConvC when
            ' MyU is 1 or more, otherwise 1000.
            cr = 1000

            Select Case MyU
                Case 1
                    cr = 1 / GeneralInfo.ConvC
                Case Is >= 2
                    cr = 1 / GeneralInfo.ConvC
                Case Else
            End Select

            ' The last node lies on the ground surface at X1, while node 0 (filled later) is at
            ' depth Y at X0.
            y_aux(N) = Y_Surface(MyN, X1, MyST, MyW)
            x_aux(N) = X1

            ' Soil is sampled 0.1 below the surface point so the query falls inside the ground.
            ' Angles become radians, and non-clay soil reuses its single angle in the FRcv and
            ' FRpeak slots.
            I_sol = SoilAt_XYZ(MyN, x_aux(N), y_aux(N) - 0.1, MyST, MyB, MyW, MySoils, tempUserCode, False, DS, UseCustomLineMode, False, False)
            c_aux(N) = I_sol.c / cr
            FR_aux(N) = I_sol.FR * Math.PI / 180
            If I_sol.IsClay Then
                FR_ESAU_aux(N) = I_sol.FRcv * Math.PI / 180
                FR_atan_aux(N) = I_sol.FRpeak * Math.PI / 180
            Else
                FR_ESAU_aux(N) = FR_aux(N)
                FR_atan_aux(N) = FR_aux(N)
            End If
            V_aux(N) = Water_EL(MyN, GWT, x_aux(N), MyW.X)

            ' Node N passes its own elevation in the argument where the other nodes pass the
            ' Water_EL level.
            STR_YUm_aux(N) = SVE(MyN, x_aux(N), y_aux(N), y_aux(N), 0, MyST, MyB, MyW, False, MyU, MySoils, DS, False, UseCustomLineMode, tempUserCode, True)

            ' Xa_SUP is the outer end of the surface profile on the side the line runs toward: the
            ' last SurfaceR point going right, the first SurfaceL point going left. Water queries
            ' clamp x to it so they do not look past that profile.
            Dim Xa_SUP As Double
            If X1 >= X0 Then
                Xa_SUP = MyST.SurfaceR(MyST.SurfaceR.GetUpperBound(0)).X
                Iwater_aux(N) = Water_UatXYZ(MyN, GWT, MyW, MyST, MySTF, Math.Min(x_aux(N), Xa_SUP), y_aux(N), 0, MyU, DS.ProjectInfo, DS)
            Else
                Xa_SUP = MyST.SurfaceL(0).X
                Iwater_aux(N) = Water_UatXYZ(MyN, GWT, MyW, MyST, MySTF, Math.Max(x_aux(N), Xa_SUP), y_aux(N), 0, MyU, DS.ProjectInfo, DS)
            End If

            ' s0_aux is the ground elevation above each node and yu_aux the water value there,
            ' floored at zero; Iwater_aux is the water value on the line itself.
            s0_aux(N) = Y_Surface(MyN, x_aux(N), MyST, MyW)

            If X1 >= X0 Then
                yu_aux(N) = Math.Max(0, Water_UatXYZ(MyN, GWT, MyW, MyST, MySTF, Math.Min(x_aux(N), Xa_SUP), s0_aux(N), 0, MyU, DS.ProjectInfo, DS))
            Else
                yu_aux(N) = Math.Max(0, Water_UatXYZ(MyN, GWT, MyW, MyST, MySTF, Math.Max(x_aux(N), Xa_SUP), s0_aux(N), 0, MyU, DS.ProjectInfo, DS))
            End If

            ' Node 0 is the deep end of the line at (X0, Y); its water queries are not clamped to
            ' Xa_SUP.
            y_aux(0) = Y
            x_aux(0) = X0
            I_sol = SoilAt_XYZ(MyN, x_aux(0), y_aux(0), MyST, MyB, MyW, MySoils, tempUserCode, False, DS, UseCustomLineMode, False, False)
            c_aux(0) = I_sol.c / cr
            FR_aux(0) = I_sol.FR * Math.PI / 180

            If I_sol.IsClay Then
                FR_RITB_aux(0) = 0
                FR_ESAU_aux(0) = I_sol.FRcv * Math.PI / 180
                FR_atan_aux(0) = I_sol.FRpeak * Math.PI / 180
            Else
                FR_RITB_aux(0) = 0
                FR_ESAU_aux(0) = FR_aux(0)
                FR_atan_aux(0) = FR_aux(0)
            End If
            Clay_aux(N) = I_sol.IsClay
            V_aux(0) = Water_EL(MyN, GWT, x_aux(0), MyW.X)

            STR_YUm_aux(0) = SVE(MyN, x_aux(0), y_aux(0), V_aux(0), 0, MyST, MyB, MyW, False, MyU, MySoils, DS, False, UseCustomLineMode, tempUserCode, True)

            Iwater_aux(0) = Water_UatXYZ(MyN, GWT, MyW, MyST, MySTF, x_aux(0), y_aux(0), 0, MyU, DS.ProjectInfo, DS)

            ' Slope of the line from node 0 to node N, on which the inner nodes are interpolated.
            ' E.g. (0, -5) to (5, 0) gives ROC = 1.
            ROC = (y_aux(N) - y_aux(0)) / (x_aux(N) - x_aux(0))

            s0_aux(0) = Y_Surface(MyN, x_aux(0), MyST, MyW)
            yu_aux(0) = Math.Max(0, Water_UatXYZ(MyN, GWT, MyW, MyST, MySTF, x_aux(0), s0_aux(0), 0, MyU, DS.ProjectInfo, DS))
            ' Lateral water force on the vertical face through node 0, between the line and the
            ' surface above it.
            LATw_up_aux(0) = Water_LineF(MyN, GWT, MyW, MySTF, x_aux(0), y_aux(0), x_aux(0), s0_aux(0), 1, MyU, DS.ProjectInfo, DS)

            For I = 1 To N - 1

                J = I - 1

                x_aux(I) = x_aux(0) + DX * I
                y_aux(I) = y_aux(0) + (x_aux(I) - x_aux(0)) * ROC
                V_aux(I) = Water_EL(MyN, GWT, x_aux(I), MyW.X)

                I_sol = SoilAt_XYZ(MyN, x_aux(I), y_aux(I), MyST, MyB, MyW, MySoils, tempUserCode, False, DS, UseCustomLineMode, False, False)
                c_aux(I) = I_sol.c / cr
                FR_aux(I) = I_sol.FR * Math.PI / 180

                If I_sol.IsClay Then
                    FR_RITB_aux(I) = 0
                    IS_CLAY = True
                    FR_ESAU_aux(I) = I_sol.FRcv * Math.PI / 180
                    FR_atan_aux(I) = I_sol.FRpeak * Math.PI / 180
                Else
                    FR_RITB_aux(I) = 0
                    FR_ESAU_aux(I) = FR_aux(I)
                    FR_atan_aux(I) = FR_aux(I)
                End If
                Clay_aux(I) = I_sol.IsClay

                STR_YUm_aux(I) = SVE(MyN, x_aux(I), y_aux(I), V_aux(I), 0, MyST, MyB, MyW, False, MyU, MySoils, DS, False, UseCustomLineMode, tempUserCode, True)

                If X1 >= X0 Then
                    Iwater_aux(I) = Water_UatXYZ(MyN, GWT, MyW, MyST, MySTF, Math.Min(x_aux(I), Xa_SUP), y_aux(I), 0, MyU, DS.ProjectInfo, DS)
                Else
                    Iwater_aux(I) = Water_UatXYZ(MyN, GWT, MyW, MyST, MySTF, Math.Max(x_aux(I), Xa_SUP), y_aux(I), 0, MyU, DS.ProjectInfo, DS)
                End If

                s0_aux(I) = Y_Surface(MyN, x_aux(I), MyST, MyW)

                If X1 >= X0 Then
                    yu_aux(I) = Math.Max(0, Water_U(MyN, GWT, Math.Min(x_aux(I), Xa_SUP), s0_aux(I), MyW.X, MyU, DS.ProjectInfo, DS))
                Else
                    yu_aux(I) = Math.Max(0, Water_U(MyN, GWT, Math.Max(x_aux(I), Xa_SUP), s0_aux(I), MyW.X, MyU, DS.ProjectInfo, DS))
                End If

                ' DL_sub is the segment length along the line and DL_lat the matching length along
                ' the surface; with ROC = 1 and step 1, DL_sub = 1.414.
                DL_sub_aux(J) = Math.Sqrt((x_aux(I) - x_aux(I - 1)) ^ 2 + (y_aux(I) - y_aux(I - 1)) ^ 2)
                DL_lat_aux(J) = Math.Sqrt((x_aux(I) - x_aux(I - 1)) ^ 2 + (s0_aux(I) - s0_aux(I - 1)) ^ 2)

                dx_C = x_aux(I) - x_aux(I - 1)
                ' Alfa is the base inclination and alfa0 the surface inclination over the segment,
                ' e.g. atan(1) = 45 degrees for ROC = 1.
                Alfa_aux(J) = Math.Atan((y_aux(I) - y_aux(I - 1)) / dx_C)
                alfa0_aux(J) = Math.Atan((s0_aux(I) - s0_aux(I - 1)) / dx_C)

                If X1 >= X0 Then
                    LATw_up_aux(I) = Water_LineF(MyN, GWT, MyW, MySTF, Math.Min(x_aux(I), Xa_SUP), y_aux(I), Math.Min(x_aux(I), Xa_SUP), s0_aux(I), 1, MyU, DS.ProjectInfo, DS)
                Else
                    LATw_up_aux(I) = Water_LineF(MyN, GWT, MyW, MySTF, Math.Max(x_aux(I), Xa_SUP), y_aux(I), Math.Max(x_aux(I), Xa_SUP), s0_aux(I), 1, MyU, DS.ProjectInfo, DS)
                End If
                LATw_dw_aux(J) = LATw_up_aux(I)

                ' Trapezoidal water resultants: UW_lat on the surface stretch and UW_sub on the
                ' base, each the mean of the two node values times the segment length.
                UW_lat_aux(J) = (yu_aux(I) + yu_aux(I - 1)) * DL_lat_aux(J) / 2
                CUM_YU += UW_lat_aux(I - 1)
                UW_sub_aux(J) = (Iwater_aux(I) + Iwater_aux(I - 1)) * DL_sub_aux(J) / 2
                CUM_YI += UW_sub_aux(I - 1)

                ' Slice load is the trapezoid of the SVE values at both nodes times the horizontal
                ' width, then scaled by A_EQ.
                PESO_TERRENO_aux(J) = (STR_YUm_aux(I) + STR_YUm_aux(J) - 0 * yu_aux(I) - 0 * yu_aux(I - 1)) * Math.Abs(x_aux(I) - x_aux(I - 1)) / 2
                PESO_TERRENO_aux(J) *= A_EQ
                SumSTR += PESO_TERRENO_aux(I - 1)

                ' Slice strength values are means of the two node values. Every FR_RITB entry is
                ' zero (all are set to 0 or left at the resize default), so FR_RITBm stays zero.
                LAM_aux(J) = (FR_aux(I) + FR_aux(I - 1)) / 2
                COHm_aux(J) = (c_aux(I) + c_aux(I - 1)) / 2
                FR_ESAUm_aux(J) = (FR_ESAU_aux(I) + FR_ESAU_aux(J)) / 2
                FR_atanm_aux(J) = (FR_atan_aux(I) + FR_atan_aux(J)) / 2
                FR_RITBm_aux(J) = (FR_RITB_aux(I) + FR_RITB_aux(J)) / 2

            Next

            ' Closing segment N-1 up to node N. LATw_up_aux(N-1) is taken again at node N-1.
            ' LATw_dw_aux(N-1) is zero because node N lies on the surface, so its vertical face
            ' has no height.
            I = N
            J = I - 1

            DL_sub_aux(J) = Math.Sqrt((x_aux(I) - x_aux(I - 1)) ^ 2 + (y_aux(I) - y_aux(I - 1)) ^ 2)
            DL_lat_aux(J) = Math.Sqrt((x_aux(I) - x_aux(I - 1)) ^ 2 + (s0_aux(I) - s0_aux(I - 1)) ^ 2)

            If X1 >= X0 Then
                LATw_up_aux(J) = Water_LineF(MyN, GWT, MyW, MySTF, Math.Min(x_aux(I - 1), Xa_SUP), y_aux(I - 1), Math.Min(x_aux(I - 1), Xa_SUP), s0_aux(I - 1), 1, MyU, DS.ProjectInfo, DS)
            Else
                LATw_up_aux(J) = Water_LineF(MyN, GWT, MyW, MySTF, Math.Max(x_aux(I - 1), Xa_SUP), y_aux(I - 1), Math.Max(x_aux(I - 1), Xa_SUP), s0_aux(I - 1), 1, MyU, DS.ProjectInfo, DS)
            End If
            LATw_dw_aux(J) = 0

            If X1 >= X0 Then
                Iwater_aux(I) = Water_UatXYZ(MyN, GWT, MyW, MyST, MySTF, Math.Min(x_aux(I), Xa_SUP), y_aux(I), 0, MyU, DS.ProjectInfo, DS)
            Else
                Iwater_aux(I) = Water_UatXYZ(MyN, GWT, MyW, MyST, MySTF, Math.Max(x_aux(I), Xa_SUP), y_aux(I), 0, MyU, DS.ProjectInfo, DS)
            End If
            V_aux(I) = Water_EL(MyN, GWT, x_aux(I), MyW.X)

            UW_lat_aux(J) = (yu_aux(I) + yu_aux(J)) * DL_lat_aux(J) / 2
            CUM_YU += UW_lat_aux(J)
            UW_sub_aux(J) = (Iwater_aux(I) + Iwater_aux(J)) * DL_sub_aux(J) / 2
            CUM_YI += UW_sub_aux(J)

            dx_C = x_aux(I) - x_aux(J)
            Alfa_aux(J) = Math.Atan((y_aux(I) - y_aux(J)) / dx_C)
            alfa0_aux(J) = Math.Atan((s0_aux(I) - s0_aux(J)) / dx_C)

            PESO_TERRENO_aux(J) = (STR_YUm_aux(I) + STR_YUm_aux(J) - 0 * yu_aux(I) - 0 * yu_aux(J)) * Math.Abs(x_aux(I) - x_aux(J)) / 2
            PESO_TERRENO_aux(J) *= A_EQ
            SumSTR += PESO_TERRENO_aux(J)

            LAM_aux(J) = (FR_aux(I) + FR_aux(J)) / 2
            COHm_aux(J) = (c_aux(I) + c_aux(J)) / 2
            FR_ESAUm_aux(J) = (FR_ESAU_aux(I) + FR_ESAU_aux(J)) / 2
            FR_atanm_aux(J) = (FR_atan_aux(I) + FR_atan_aux(J)) / 2
            FR_RITBm_aux(J) = (FR_RITB_aux(I) + FR_RITB_aux(J)) / 2

            ' On the R_Side = -1 side every base inclination is made non-negative, so the sine
            ' terms below keep one sign whichever way the line runs.
            If R_Side = -1 Then
                For I = 0 To N - 1
                    Alfa_aux(I) = Math.Abs(Alfa_aux(I))
                Next
            End If

            ' Counters add 1 for each slice with a positive base normal and subtract 1 for each
            ' negative one, so they end between -N and N unless a slice fails and sets -1.
            MyDIR = 0
            MyDIRcv = 0
            MyDIRpk = 0

            ' Main pass, using friction LAM and cohesion COHm.
            If Not UseClayRXB Then

                FattF = 1

                For I = 0 To N - 1

                    ' Vertical equilibrium with base shear T = N tan(lam) + c L gives N (cos a -
                    ' tan(lam) sin a) = V + c L sin a. A negative divisor leaves no positive
                    ' normal, so the pass stops with result 0 and MyDIR = -1. E.g. a = 60 deg and
                    ' lam = 35 deg give 0.5 - 0.700 * 0.866 = -0.106.
                    SUBalfa = Math.Cos(Alfa_aux(I)) - Math.Tan(LAM_aux(I)) * Math.Sin(Alfa_aux(I))
                    If SUBalfa < 0 Then
                        MyDIR = -1
                        Rx_Pass_NEW = 0
                        Exit For
                    End If

                    ' V is the slice load, less the vertical share of base water, plus the
                    ' vertical share of surface water.
                    SXmbAS = PESO_aux(I) + W_aux(I) + PESO_TERRENO_aux(I) - UW_sub_aux(I) * Math.Abs(Math.Cos(Alfa_aux(I))) + UW_lat_aux(I) * Math.Abs(Math.Cos(alfa0_aux(I))) + FattF * COHm_aux(I) * DL_sub_aux(I) * Math.Sin(Alfa_aux(I))
                    Nbase_aux(I) = SXmbAS / SUBalfa
                    ' Seismic term: the inertia XTR * load adds to the normal through |sin a| and
                    ' is taken off the shear through |cos a|.
                    Nbase_aux(I) += PESO_TERRENO_aux(I) * XTR * Math.Abs(Math.Sin(Alfa_aux(I)))

                    If Nbase_aux(I) > 0 Then MyDIR += 1
                    ' A negative normal is set to zero so friction cannot act in tension.
                    If Nbase_aux(I) < 0 Then
                        Nbase_aux(I) = 0
                        MyDIR -= 1
                    End If

                    Tbase_aux(I) = Nbase_aux(I) * Math.Tan(LAM_aux(I)) + COHm_aux(I) * DL_sub_aux(I)
                    Tbase_aux(I) += -PESO_TERRENO_aux(I) * XTR * Math.Abs(Math.Cos(Alfa_aux(I)))

                    SumLOD += Nbase_aux(I)

                    ' Horizontal share of the base forces, plus water: downstream minus upstream
                    ' lateral thrust, base water along sin a, and surface water along sin a0
                    ' signed by R_Side.
                    RES = Nbase_aux(I) * Math.Sin(Alfa_aux(I)) + Tbase_aux(I) * Math.Cos(Alfa_aux(I))
                    uu_w_aux = LATw_dw_aux(I) + UW_sub_aux(I) * Math.Sin(Alfa_aux(I)) - LATw_up_aux(I) - UW_lat_aux(I) * Math.Sin(alfa0_aux(I)) * R_Side
                    FX_sum += uu_w_aux
                    RES += uu_w_aux

                    ' Slice results are floored at zero for R_Side = 1 and taken as absolute for
                    ' R_Side = -1; any other value is summed as is.
                    If R_Side = 1 Then
                        RES = Math.Max(RES, 0)
                    ElseIf R_Side = -1 Then
                        RES = Math.Abs(RES)
                    End If

                    Rx_Pass_NEW += RES

                Next

            Else

                ' The main pass is repeated here. A negative divisor sets MyDIR = -1 and the
                ' result to 0 and stops the pass, as above; the cv and peak passes do the same.
                FattF = 1

                For I = 0 To N - 1

                    SUBalfa = Math.Cos(Alfa_aux(I)) - Math.Tan(LAM_aux(I)) * Math.Sin(Alfa_aux(I))
                    If SUBalfa < 0 Then
                        MyDIR = -1
                        Rx_Pass_NEW = 0
                        Exit For
                    End If

                    SXmbAS = PESO_aux(I) + W_aux(I) + PESO_TERRENO_aux(I) - UW_sub_aux(I) * Math.Abs(Math.Cos(Alfa_aux(I))) + UW_lat_aux(I) * Math.Abs(Math.Cos(alfa0_aux(I))) + FattF * COHm_aux(I) * DL_sub_aux(I) * Math.Sin(Alfa_aux(I))
                    Nbase_aux(I) = SXmbAS / SUBalfa
                    Nbase_aux(I) += PESO_TERRENO_aux(I) * XTR * Math.Abs(Math.Sin(Alfa_aux(I)))

                    If Nbase_aux(I) > 0 Then MyDIR += 1
                    If Nbase_aux(I) < 0 Then
                        Nbase_aux(I) = 0
                        MyDIR -= 1
                    End If

                    Tbase_aux(I) = Nbase_aux(I) * Math.Tan(LAM_aux(I)) + COHm_aux(I) * DL_sub_aux(I)
                    Tbase_aux(I) += -PESO_TERRENO_aux(I) * XTR * Math.Abs(Math.Cos(Alfa_aux(I)))

                    SumLOD += Nbase_aux(I)

                    RES = Nbase_aux(I) * Math.Sin(Alfa_aux(I)) + Tbase_aux(I) * Math.Cos(Alfa_aux(I))
                    uu_w_aux = LATw_dw_aux(I) + UW_sub_aux(I) * Math.Sin(Alfa_aux(I)) - LATw_up_aux(I) - UW_lat_aux(I) * Math.Sin(alfa0_aux(I)) * R_Side
                    FX_sum += uu_w_aux
                    RES += uu_w_aux

                    If R_Side = 1 Then
                        RES = Math.Max(RES, 0)
                    ElseIf R_Side = -1 Then
                        RES = Math.Abs(RES)
                    End If

                    Rx_Pass_NEW += RES

                Next

                RX_cv = Rx_Pass_NEW
                RX_pk = Rx_Pass_NEW

                ' FRcv pass: the same slice equations with FR_ESAUm as friction and the zero
                ' FR_RITBm in place of cohesion. Its total goes to RX_cv and its counter to
                ' MyDIRcv, leaving the function result from the main pass.
                For I = 0 To N - 1

                    SUBalfa = Math.Cos(Alfa_aux(I)) - Math.Tan(FR_ESAUm_aux(I)) * Math.Sin(Alfa_aux(I))
                    If SUBalfa < 0 Then
                        MyDIRcv = -1
                        RXC_CV_store = 0
                        Exit For
                    End If

                    SXmbAS = PESO_aux(I) + W_aux(I) + PESO_TERRENO_aux(I) - UW_sub_aux(I) * Math.Abs(Math.Cos(Alfa_aux(I))) + UW_lat_aux(I) * Math.Abs(Math.Cos(alfa0_aux(I))) + FattF * FR_RITBm_aux(I) * DL_sub_aux(I) * Math.Sin(Alfa_aux(I))
                    Nbase_aux(I) = SXmbAS / SUBalfa
                    Nbase_aux(I) += PESO_TERRENO_aux(I) * XTR * Math.Abs(Math.Sin(Alfa_aux(I)))

                    If Nbase_aux(I) > 0 Then MyDIRcv += 1
                    If Nbase_aux(I) < 0 Then
                        Nbase_aux(I) = 0
                        MyDIRcv -= 1
                    End If

                    Tbase_aux(I) = Nbase_aux(I) * Math.Tan(FR_ESAUm_aux(I)) + FR_RITBm_aux(I) * DL_sub_aux(I)
                    Tbase_aux(I) += -PESO_TERRENO_aux(I) * XTR * Math.Abs(Math.Cos(Alfa_aux(I)))

                    SumLOD += Nbase_aux(I)

                    RES = Nbase_aux(I) * Math.Sin(Alfa_aux(I)) + Tbase_aux(I) * Math.Cos(Alfa_aux(I))
                    uu_w_aux = LATw_dw_aux(I) + UW_sub_aux(I) * Math.Sin(Alfa_aux(I)) - LATw_up_aux(I) - UW_lat_aux(I) * Math.Sin(alfa0_aux(I)) * R_Side
                    FX_sum += uu_w_aux
                    RES += uu_w_aux

                    If R_Side = 1 Then
                        RES = Math.Max(RES, 0)
                    ElseIf R_Side = -1 Then
                        RES = Math.Abs(RES)
                    End If

                    RXC_CV_store += RES

                Next

                RX_cv = RXC_CV_store

                ' FRpeak pass, identical except that the friction angle is FR_atanm; its total
                ' goes to RX_pk and its counter to MyDIRpk. A failing divisor zeroes only this
                ' pass's total.
                For I = 0 To N - 1

                    SUBalfa = Math.Cos(Alfa_aux(I)) - Math.Tan(FR_atanm_aux(I)) * Math.Sin(Alfa_aux(I))
                    If SUBalfa < 0 Then
                        MyDIRpk = -1
                        RXC_PK_store = 0
                        Exit For
                    End If

                    SXmbAS = PESO_aux(I) + W_aux(I) + PESO_TERRENO_aux(I) - UW_sub_aux(I) * Math.Abs(Math.Cos(Alfa_aux(I))) + UW_lat_aux(I) * Math.Abs(Math.Cos(alfa0_aux(I))) + FattF * FR_RITBm_aux(I) * DL_sub_aux(I) * Math.Sin(Alfa_aux(I))
                    Nbase_aux(I) = SXmbAS / SUBalfa
                    Nbase_aux(I) += PESO_TERRENO_aux(I) * XTR * Math.Abs(Math.Sin(Alfa_aux(I)))

                    If Nbase_aux(I) > 0 Then MyDIRpk += 1
                    If Nbase_aux(I) < 0 Then
                        Nbase_aux(I) = 0
                        MyDIRpk -= 1
                    End If

                    Tbase_aux(I) = Nbase_aux(I) * Math.Tan(FR_atanm_aux(I)) + FR_RITBm_aux(I) * DL_sub_aux(I)
                    Tbase_aux(I) += -PESO_TERRENO_aux(I) * XTR * Math.Abs(Math.Cos(Alfa_aux(I)))

                    SumLOD += Nbase_aux(I)

                    RES = Nbase_aux(I) * Math.Sin(Alfa_aux(I)) + Tbase_aux(I) * Math.Cos(Alfa_aux(I))
                    uu_w_aux = LATw_dw_aux(I) + UW_sub_aux(I) * Math.Sin(Alfa_aux(I)) - LATw_up_aux(I) - UW_lat_aux(I) * Math.Sin(alfa0_aux(I)) * R_Side
                    FX_sum += uu_w_aux
                    RES += uu_w_aux

                    If R_Side = 1 Then
                        RES = Math.Max(RES, 0)
                    ElseIf R_Side = -1 Then
                        RES = Math.Abs(RES)
                    End If

                    RXC_PK_store += RES

                Next

                RX_cv = RXC_CV_store
                RX_pk = RXC_PK_store

            End If

        End If

        ' Clamps the returned value to be non-negative, whatever R_Side or the water terms
        ' produced.
        Rx_Pass_NEW = Math.Max(Rx_Pass_NEW, 0)

    End Function

End Module
