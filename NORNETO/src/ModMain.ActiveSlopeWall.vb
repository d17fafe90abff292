' Builds lateral soil reaction profiles along a wall discretised into nodes 0 to myW.Nd, where
' node 0 is the top and elevations myW.EL fall as the index grows. The passive routine scans trial
' wedge crests and keeps the smallest Rx_Pass result at every fifth node. It then smooths these
' with quadratic fits and differentiates them into a pressure. The active routine scans trial
' crests with Rx_Active and keeps the largest force at each node below the terrain break. It then
' spreads that force using a Rankine-shaped profile. Side 1 works on the right face and -1 on the
' left. Results go to an array or to the stage MyN slot of the side's spring records.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System.Windows.Forms
Imports System.Math
Imports System.Drawing.Color
Imports Microsoft.VisualBasic
Imports System.Object
Imports System.Single
Imports System.String
Imports NORNETO.Parati_Ribbon
Imports NORNETO.EpLib_DPW_Module
Imports NORNETO.ModSismaDM14
Imports NORNETO.Modulo_ModalAnalysis
Imports NORNETO.fmShortWallVehicleLoading
Imports NORNETO.fmWallReinforcement
Imports NORNETO.Calculus
Imports NORNETO.fmCantileverReinforcement
Imports NORNETO.ModWaterCode
Imports NORNETO.ModErrorLogs
Imports DevExpress.Data.Import

Partial Module ModMain



    Public Sub OLD_Calculate_PassiveP_Slope_Wall(ByVal MyN As Integer, ByVal R_Side As Integer, ByRef myW As Wall, ByRef GWT As GroundWater, ByRef MyST As Stage, ByRef MySTF As Stage,
                                                 ByRef MyB As Boring, ByVal PlaceInArray As Boolean, ByRef PP() As Double,
                                                 ByRef MyU As Integer, ByRef MySoils() As Soil, ByRef tempUserCode As General_SoilCode, ByRef DS As DesignSection, ByRef UseCustomLineMode As Boolean)
        ' Computes the Passive Pressures
        Dim I As Double
        Dim dx As Double, dy As Double, dz As Double, ET As Double, X0 As Double, Y0 As Double
        Dim J As Double, X_Val As Double, Sp_Steel As Double
        Dim W1 As Double, W1_Min As Double, W1_Max As Double
        Dim S As Double, P As Double, C As Double, D As Double, E As Double, I_p As Double
        Dim A As Double, B As Double, L As Double, Pw As Double
        Dim IR As Integer, Wp() As Double
        Dim DR As Integer, PR As Double, DTR As Double
        Dim NPS As Integer, SurY As Double
        Dim Psoil As Double, DT As Double, DTi As Double, Pi As Double
        Dim Y_Coeff As Double, W1_pos As Double, Y_surf As Double, Y_soil As Double, M As Double
        Dim A1 As Double, A2 As Double, A3 As Double, Wp1 As Double, Wp2 As Double, Wp3 As Double

        'CALCULATES PASSIVE SOIL PRESSURES
        Dim dW As Double, Pav As Double, I_stem As Double, Switch As Boolean ' DIFFERENT PRESSURE ON ZA=0.5 Zp
        Dim DELTA_Z As Double, p1 As Double  'INTERPOLATION
        Dim G_eI As Double, Fn1 As Double, Fn2 As Double, Fn3 As Double

        Dim T1 As Double, T2 As Double, ALFA As Double, B1 As Double, B2 As Double, Ft As Double

        ' Node stride: only nodes Nd, Nd-5, Nd-10 and so on get a wedge scan, and the nodes
        ' between them are filled by the quadratic fits further down.
        Dim C_Passive As Double = 5.0#
        Dim SP_Max As Double = 0.02, Pav_Min As Double
        Dim I_soil As Integer = 0

        ' MAX DISPALCEMENT AT THE ROPS OF WALL
        I_stem = myW.Nd
        ' Zero-based, so Wp and WA hold Nd+1 values, one per wall node.
        ReDim Wp(I_stem)

        ' FIND MINIMUM PASSIVE SOIL REACTION DISTRIBUTION
        Dim WA(I_stem) As Double
        Dim kk As Integer

        If R_Side = 1 Then
            ' kk is the node at the terrain break; reactions at and above it are forced to zero.
            kk = Find_iAtEL(myW, MyST.SurfaceR(0).Y)  'TERRAIN DISCONTINUITY AT RIGHT

            W1_Min = myW.EL(kk) - myW.EL(kk + 1) + X0

            X0 = myW.X + myW.W  'CREST OF RHS WALL
            S = myW.EL(myW.Nd)

            Y_surf = MyST.SurfaceR(0).Y

            D = System.Math.Min(myW.Top, Y_surf)

            D = D - S
            ' Scan step is one fiftieth of the embedded depth, capped at 1; for example surface 10
            ' and bottom -15 give a 0.5 step.
            P = System.Math.Min(1, (Y_surf - S) / 50)

            ' Reads SurfaceR(3), so the right surface needs at least four points; the search
            ' reaches at least four depths from the wall.
            W1_Max = System.Math.Max(MyST.SurfaceR(3).X, 4.0# * D)   'BUG CORRECTION FOR MAX TRIAL VALUE ...OK
            ' The search starts 1.2 depths out from the wall crest X0, replacing the W1_Min set
            ' earlier.
            W1_Min = X0 + D * 1.2

            ' Look for a minimum value by iterations....new simplified method.
            dz = 1.0E+25
            ' Passive search is a minimum: the smallest Rx_Pass value over the trials is kept,
            ' counting only trials where I_soil is positive afterwards, and ET remembers the crest
            ' that gave it.
            For W1 = W1_Min To W1_Max Step P
                Sp_Steel = Rx_Pass(MyN, myW, GWT, R_Side, S, X0, W1, MyST, MySTF, MyB, 0, 1, 0, I_soil, MyU, MySoils, tempUserCode, DS, UseCustomLineMode)
                If Sp_Steel < dz And I_soil > 0 Then
                    dz = Sp_Steel
                    ET = W1
                End If
            Next W1

            WA(myW.Nd) = dz

            ' GET THE MAXIMUM DISPLACEMENT PASSIVE SOIL REACTION AND ZERO AT KK
            For I = myW.Nd - C_Passive To 0 Step -C_Passive
                A = 0
                If I > kk Then    'PUT ZERO SOIL REACTION STARTING AT TERRAIN DISCONTINUITY
                    S = myW.EL(CInt(I))
                    Y_surf = MyST.SurfaceR(0).Y
                    D = System.Math.Min(myW.Top, Y_surf)    'PARATIE
                    D = D - S

                    P = System.Math.Min(1, (Y_surf - S) / 50.0#) 'P set to 'P = P / 100' bug 50 min length results
                    Y_soil = Y_Surface(MyN, W1_Min, MyST, myW)
                    'estimate taper
                    M = (Y_soil - S) / (W1_Min - X0)

                    X_Val = 2 * S     'ANCHOR of first ACTIVE WEDGE PRESSURE DIAGRAM
                    W1_pos = ET

                    ' Seeding dz with the result of the node five below means a node can only
                    ' match or lower that value, so the scanned profile does not grow upward.
                    dz = WA(CInt(I + C_Passive))
                    ' Coarse pass restarts from the last best crest ET and walks back toward the
                    ' wall in steps of P, so each node reuses the previous node's position as a
                    ' warm start.
                    For W1 = W1_pos To X0 + P Step -P   'use this interval
                        I_soil = 0
                        Sp_Steel = Rx_Pass(MyN, myW, GWT, R_Side, S, X0, W1, MyST, MySTF, MyB, 0, 1, 0, I_soil, MyU, MySoils, tempUserCode, DS, UseCustomLineMode)
                        If Sp_Steel < dz And I_soil > 0 Then
                            dz = Sp_Steel
                            ET = W1
                        End If
                    Next W1
                    ' Fine pass with a tenth of the step around ET; for example ET=20 and P=0.5
                    ' scans from 20.5 down to the larger of 15 and X0+2.5.
                    For W1 = ET + P To System.Math.Max(ET - 10 * P, X0 + 5 * P) Step -P / 10
                        I_soil = 0
                        Sp_Steel = Rx_Pass(MyN, myW, GWT, R_Side, S, X0, W1, MyST, MySTF, MyB, 0, 1, 0, I_soil, MyU, MySoils, tempUserCode, DS, UseCustomLineMode)
                        If Sp_Steel < dz And I_soil > 0 Then
                            dz = Sp_Steel
                            ET = W1
                        End If
                    Next W1

                    WA(CInt(I)) = dz
                    ' Negative minima are clamped to zero.
                    WA(CInt(I)) = System.Math.Max(dz, 0)

                Else
                    WA(CInt(I)) = 0.0#
                End If
            Next I
        End If

        ' Index of the last left surface point, whose Y is taken as the left ground level.
        NPS = MyST.SurfaceL.GetUpperBound(0)

        ' Left side mirrors the right: trial crests lie at X coordinates smaller than the wall
        ' face, so the scan steps run the opposite way.
        If R_Side = -1 Then
            kk = Find_iAtEL(myW, MyST.SurfaceR(0).Y)  'TERRAIN DISCONTINUITY

            X0 = myW.X  'CREST OF LHS WALL
            W1_Min = X0 - 0.8 * (myW.EL(kk) - myW.EL(kk + 1))
            S = myW.EL(myW.Nd)

            Y_surf = MyST.SurfaceL(NPS).Y

            D = System.Math.Min(myW.Top, Y_surf)

            D = D - S
            P = System.Math.Min(1, (Y_surf - S) / 50)

            ' Far limit of the left search is the first left surface point or four depths from the
            ' wall, whichever lies nearer.
            W1_Max = System.Math.Min(MyST.SurfaceL(0).X, X0 - 4.0# * D)
            W1_Min = X0 + D * 0.7

            ' Look for a minimum value by iterations
            dz = 1.0E+25
            For W1 = W1_Min To W1_Max Step -P
                Sp_Steel = Rx_Pass(MyN, myW, GWT, R_Side, S, X0, W1, MyST, MySTF, MyB, 0, 1, 0, I_soil, MyU, MySoils, tempUserCode, DS, UseCustomLineMode)
                If Sp_Steel < dz And I_soil > 0 Then
                    dz = Sp_Steel
                    ET = W1
                End If
            Next W1

            WA(myW.Nd) = dz

            ' GET THE MAXIMUM DISPLACEMENT PASSIVE SOIL REACTION AND ZERO AT KK
            For I = myW.Nd - C_Passive To 0 Step -C_Passive
                A = 0
                If I > kk Then    'PUT ZERO SOIL REACTION STARTING AT TERRAIN DISCONTINUITY
                    S = myW.EL(CInt(I))
                    Y_surf = MyST.SurfaceR(0).Y
                    D = System.Math.Min(myW.Top, Y_surf)
                    D = D - S

                    P = System.Math.Min(1, (Y_surf - S) / 50.0#)
                    Y_soil = Y_Surface(MyN, W1_Min, MyST, myW)
                    'estimate taper
                    M = (Y_soil - S) / (W1_Min - X0)

                    X_Val = 2 * S     'ANCHOR of first ACTIVE WEDGE PRESSURE DIAGRAM
                    W1_pos = ET

                    dz = WA(CInt(I + C_Passive))
                    ' Coarse pass walks from the previous best crest toward the wall in positive
                    ' steps of P.
                    For W1 = W1_pos To X0 + P Step P   'use this interval
                        I_soil = 0
                        Sp_Steel = Rx_Pass(MyN, myW, GWT, R_Side, S, X0, W1, MyST, MySTF, MyB, 0, 1, 0, I_soil, MyU, MySoils, tempUserCode, DS, UseCustomLineMode)
                        If Sp_Steel < dz And I_soil > 0 Then
                            dz = Sp_Steel
                            ET = W1
                        End If
                    Next W1
                    ' Fine pass in tenths of P ends one step short of the wall face X0.
                    For W1 = System.Math.Min(W1_pos - 10 * P, X0 + 5 * P) To X0 + 1 * P Step -P / 10
                        I_soil = 0
                        Sp_Steel = Rx_Pass(MyN, myW, GWT, R_Side, S, X0, W1, MyST, MySTF, MyB, 0, 1, 0, I_soil, MyU, MySoils, tempUserCode, DS, UseCustomLineMode)
                        If Sp_Steel < dz And I_soil > 0 Then
                            dz = Sp_Steel
                            ET = W1
                        End If
                    Next W1

                    WA(CInt(I)) = dz
                    WA(CInt(I)) = System.Math.Max(dz, 0)

                Else
                    WA(CInt(I)) = 0.0#
                End If
            Next I
        End If

        'GET THE MAXIMUM DISPLACEMENT PASSIVE SOIL REACTION AND ZERO AT KK
        M = WA(myW.Nd) / (myW.EL(kk) - myW.EL(myW.Nd))   'LINEAR FROM THE WALL BOTTOM 

        For I = myW.Nd - C_Passive To kk Step -C_Passive
            D = myW.EL(I) - myW.EL(myW.Nd)
            Y_soil = WA(myW.Nd) - M * D
            ' Any scanned value above the envelope is cut down to it; with the example above a
            ' node 5 units up is limited to 100.
            If WA(CInt(I)) > Y_soil Then WA(CInt(I)) = Y_soil
        Next


        ' Number of five-node intervals between kk and the bottom; for example Nd=40 and kk=28
        ' give 2.4, which selects the quadratic branch.
        D = (myW.Nd - kk) / C_Passive    '0,1,2,3,....>4
        If D >= 2 Then     'ACTIVE PRESSURE DISTRIBUTION IN VOID AREA - QUADRATIC
            ' Fits a parabola through three stride nodes against elevation and rewrites every node
            ' in that ten-node window. Windows overlap, so the upper window's values replace the
            ' lower one's on shared nodes.
            For I = myW.Nd - C_Passive * 2 To kk Step -C_Passive
                Wp1 = WA(CInt(I)) : Wp2 = WA(CInt(I + C_Passive)) : Wp3 = WA(CInt(I + 2 * C_Passive))
                A1 = myW.EL(I) : A2 = myW.EL(I + C_Passive) : A3 = myW.EL(I + 2 * C_Passive)

                ' A, B and L return the coefficients used below as A·D²+B·D+L.
                Call QUADRATIC_Fit(A1, Wp1, A2, Wp2, A3, Wp3, A, B, L)
                For J = I To I + 2 * C_Passive
                    D = myW.EL(J)
                    WA(J) = A * D ^ 2 + B * D + L
                Next J

            Next I

            ' Refits the window starting just below the break, using values already smoothed
            ' above.
            I = kk + C_Passive

            Wp1 = WA(I) : Wp2 = WA(I + C_Passive) : Wp3 = WA(I + 2 * C_Passive)
            A1 = myW.EL(I) : A2 = myW.EL(I + C_Passive) : A3 = myW.EL(I + 2 * C_Passive)
            Call QUADRATIC_Fit(A1, Wp1, A2, Wp2, A3, Wp3, A, B, L)
            For J = I To I + 2 * C_Passive
                D = myW.EL(J)
                WA(J) = A * D ^ 2 + B * D + L
            Next J

            'SOIL REACTION LAYERS
            WA(kk) = 0.0#
            ' Nodes from the top down to the break carry no passive pressure.
            For I = 0 To kk : Wp(I) = 0 : Next I    'SET ALL NULL

            ' Treats WA as a resultant growing with depth below EL(I). Fitting it as a parabola in
            ' that depth (A1 is zero) and taking the slope 2·A·D+B gives the pressure per unit
            ' depth at each node of the window.
            For I = kk To myW.Nd - 2 * C_Passive Step C_Passive
                Wp1 = WA(I) : Wp2 = WA(I + C_Passive) : Wp3 = WA(I + 2 * C_Passive)
                A1 = myW.EL(I) - myW.EL(I) : A2 = myW.EL(I) - myW.EL(I + C_Passive) : A3 = myW.EL(I) - myW.EL(I + 2 * C_Passive)
                Call QUADRATIC_Fit(A1, Wp1, A2, Wp2, A3, Wp3, A, B, L)

                For J = I + 1 To I + 2 * C_Passive
                    D = myW.EL(I) - myW.EL(J)   'distance
                    Wp(J) = 2 * A * D + B     'derivative
                Next J
            Next I

        Else        'BOTTOM OF TERRAIN DISCONTINUITY - TRIANGULAR
            For I = 0 To kk : Wp(I) = 0 : Next I    'SET ALL NULL
            D = myW.EL(kk) - myW.Nd   'from top L0-L1
            C = WA(myW.Nd)     'active pressure distribution from the bottom
            C = C / (2 * D)   'from top
            ' B works out to WA(Nd)/(2·D·D).
            B = C / D        'from top

            ' Pressure grows linearly from zero at the break node, at rate B per unit of depth.
            For I = kk To myW.Nd : Wp(I) = Wp(I) + (myW.EL(kk) - myW.EL(I)) * B : Next I
        End If


        ' The top node never carries a passive pressure.
        Wp(0) = 0.0#


        If PlaceInArray = True Then

            ' ReDim Preserve sizes PP to the node count before copying the pressure into it.
            ReDim Preserve PP(I_stem)
            For I = 0 To myW.Nd
                PP(I) = Wp(I)
            Next I

        Else

            If R_Side = 1 Then
                For I = 0 To myW.Nd
                    myW.SpRI(I).Sp(MyN) = Wp(I)
                    myW.SpRJ(I).Sp(MyN) = Wp(I)
                Next I
                ' The bottom J record of the chosen side is zeroed after the copy.
                myW.SpRJ(myW.Nd).Sp(MyN) = 0.0#
            ElseIf R_Side = -1 Then
                For I = 0 To myW.Nd
                    myW.SpLI(I).Sp(MyN) = Wp(I)
                    myW.SpLJ(I).Sp(MyN) = Wp(I)
                Next I
                myW.SpLJ(myW.Nd).Sp(MyN) = 0.0#

            End If

        End If

    End Sub


    ''' <summary>
    ''' Finds, for each node below the terrain break, the largest active wedge force from Rx_Active.
    ''' It then distributes that force in proportion to a Rankine pressure profile and writes the
    ''' result to the Sa values of stage MyN on the chosen side. If optimization was used and the
    ''' bottom force looks too low, it switches optimization off and runs again.
    ''' </summary>
    Public Sub Calculate_ActiveP_Slope_Wall(ByVal MyN As Integer, ByVal DR_Side As Integer, ByRef myW As Wall, ByRef GWT As GroundWater, ByRef MyST As Stage,
                                            ByRef MySTF As Stage, ByRef MyB As Boring, ByVal PlaceInArray As Boolean, ByRef PA() As Double, ByRef MyU As Integer,
                                            ByRef MySoils() As Soil, ByRef tempUserCode As General_SoilCode, ByRef DS As DesignSection, ByRef UseOptimizationB As Boolean,
                                            ByRef TXT_Up As System.Windows.Forms.TextBox, ByRef UseCustomLineMode As Boolean)
' Target of the GoTo at the end, which reruns the whole calculation with UseOptimizationB set to
' False.
ReStart:
        Dim I As Integer, Sp_Removed As Double
        Dim W As Double, W_Min As Double, W_Max As Double, I_Soil As Integer = 0
        Dim S As Double, P As Double, C As Double, D As Double, E As Double, I_p As Double
        Dim TW_Height As Double, dx As Double, BP_Active As Double, Kh As Double, Kd As Double, Kas As Double
        Dim H_tAT As Integer, AT() As Double
        Dim TS_1 As Double, TS_R As Double, TS_Angle As Double
        Dim Z_Pres As Double, Pwater As Double, Sp_Steel As Double
        Dim PR As Double, Surface As Double, Y_Water As Double
        Dim NPS As Integer, SurY As Double
        Dim RotEL As Double, X_Val As Double
        Dim ET_El As Double    'ASSUMED ACTIVE SOIL REACTION ELEVATION
        Dim Co_Fr As Double       'UNCORRECTED FRICTION
        Dim Area_Slice As Double   'AREA SLICE
        Dim W_Slice As Double     'WEIGHT SLICES Kn/m
        Dim F_Frict As Double   'force due to friction
        Dim dz As Double
        Dim W_empty As Integer
        Dim ET As Double
        Dim I_stem As Integer

        ' ACTIVE SOIL REACTION
        ' PUT ON THE LHS.

        Dim Sab_Frict As Double = 0.02
        Dim TB_height As Double
        Dim C_Active As Double
        Dim I_Stab As Integer
        Dim SP_Max As Double, W1 As Double, W1_pos As Double, In_Pos As Double = 1.0#, M As Double

        ' TOP OF WALL TO BOTTOM OF SURFACE DISCONTINUITY - TRAPEZE.
        Dim Sab As Double
        Dim IS_max As Integer
        Dim Y1_pi As Double = 0.75, Y1_ps As Double = 1.25
        Dim CounterTooMany As Integer
        IS_max = myW.Nd
        Dim WA_temp(IS_max) As Double
        Dim WA(IS_max) As Double
        Dim Count0 As Integer, Count_max As Integer = 5
        Dim WpL1 As Double, WpL2 As Double

        ' Wedge width ratios come from the stage; a zero minimum falls back to 0.75, and the
        ' maximum is raised to at least the minimum.
        Y1_pi = MyST.Wedge_ACTmin
        Y1_ps = MyST.Wedge_ACTmax
        If Y1_pi = 0 Then Y1_pi = 0.75
        Y1_ps = Max(Y1_ps, Y1_pi)

        Call MOD_ScratchWriter.MyScratch.WriteMSG("        ACTIVE PRESSURES DUE TO SOIL BASED ON A SLICE INTERGRATION METHOD")

        Dim Y_waterEXC As Double
        Dim HHH As Double

        ' Water levels come from GWT, or from its custom surface at the wall X and at the first
        ' right surface point; the left side uses Y_Water and the right side uses Y_waterEXC.
        Y_Water = GWT.Z(MyN)
        Y_waterEXC = GWT.Zexc(MyN)
        If GWT.UseCustomSurface(MyN) = True Then
            Y_Water = GWT.CustomSurface(MyN).Y_Surface(myW.X)
            Y_waterEXC = GWT.CustomSurface(MyN).Y_Surface(MyST.SurfaceR(0).X)
        End If


        If DR_Side = 1 Then   '-----------------------------------------
            ' RHS: Find the maximum force exerted by the wedge....

            ' TOP OF WALL TO BOTTOM OF SURFACE DISCONTINUITY.
            I_stem = Find_iAtEL(myW, MyST.SurfaceR(0).Y)
            ' A negative node index from Find_iAtEL is clamped to the top node.
            I_stem = Max(I_stem, 0)

            For I = 0 To I_stem
                WA(I) = 0.0#      'ZERO DEFAULT PRESSURE ABOVE TERRAIN DISCONTINUITY
            Next I

            ' FROM TERRAIN DISCONTINUITY TO BOTTOM OF WALL.
            If I_stem < myW.Nd Then
                For I = I_stem + 1 To myW.Nd  'DOWN TO THE BOTTOM OF WALL
                    WA(I) = 0.0# : E = 0.0#   'INITIALIZE

                    ' Scan step is 2% of the depth below the break, capped at 0.25; for example a
                    ' depth of 5 gives 0.1 and a depth of 20 gives 0.25.
                    dx = Min(0.25, 0.02 * (myW.EL(I_stem) - myW.EL(I)))  'INCREMENTAL SLOPE BREAK
                    ' Trial widths bracket the Rankine wedge width depth·tan(π/4−Fr/2), with Fr
                    ' used as a friction angle in radians. For example depth 10 and 30° give about
                    ' 5.77, so the scan runs from 4.33 to 7.22 with the 0.75 and 1.25 ratios.
                    W_Min = (myW.EL(I_stem) - myW.EL(I)) * Y1_pi * Math.Tan(Pi / 4.0# - myW.SpRJ(I).Fr(MyN) / 2)
                    W_Max = (myW.EL(I_stem) - myW.EL(I)) * Y1_ps * Math.Tan(Pi / 4.0# - myW.SpRJ(I).Fr(MyN) / 2)

                    ' From the eleventh node below the break on, the window narrows to ±10% of the
                    ' depth around W1, the crest width found at the previous node. For example
                    ' W1=6 and depth 12 give 4.8 to 7.2.
                    If UseOptimizationB = True And I > I_stem + 10 Then
                        W_Min = Max(W1 - 0.1 * (myW.EL(I_stem) - myW.EL(I)), 0.1 * (myW.EL(I_stem) - myW.EL(I)))
                        W_Max = W1 + 0.1 * (myW.EL(I_stem) - myW.EL(I))
                    End If

                    'by testing find the lowest active or a slice at zero.=We should find zero active
                    If dx = 0 Then
                        ' A zero depth gives dx = 0, and a For loop with Step 0 would not advance,
                        ' so 2.5% of myW.L is used instead.
                        dx = 0.025 * myW.L
                        'check that there is not a reversal in slope reversing slice
                        If W_Max = W_Min Then
                            'two conditions if the wall has a batter as arg current code possibly use a different angle for d47

                            If W_Max = myW.X Then
                                W_Max = myW.X + myW.W + 0.01
                            End If
                            If W_Min = myW.X Then
                                W_Max = myW.X + myW.W + 0.05 * myW.L
                            End If

                        End If
                    End If

                    W_empty = 0
                    ' Scans from the farthest trial crest toward the wall face. Active search is a
                    ' maximum, and WA(I) starts at zero, so a node whose trials give no positive
                    ' force stays at zero.
                    For W = myW.X + myW.W + W_Max To myW.X + myW.W + W_Min Step -dx
                        E = Rx_Active(MyN, myW, GWT, DR_Side, myW.EL(I), myW.X + myW.W, W, MyST, MySTF, MyB, 0, 1, 0, I_Soil, MyU, MySoils, tempUserCode, DS, UseCustomLineMode)
                        If E > WA(I) Then
                            ' I is the Elevation of the slice

                            Calc_Message = "Iteration Stage " & MyN & ": Active Wedge (right side) at El. " & myW.EL(I) & ", with X= " & Math.Round(W, 4) & " total Fx= " & E & vbCrLf
                            ' Each new maximum is prepended to the progress text box and written
                            ' to the scratch log.
                            TXT_Up.Text = Calc_Message & TXT_Up.Text
                            TXT_Up.Refresh()
                            Call MOD_ScratchWriter.MyScratch.WriteMSG("        " & Calc_Message)

                            WA(I) = E   'SOIL FORCE
                            ' Crest width measured from the wall face; the optimization window of
                            ' the next node centres on it.
                            W1 = W - myW.X - myW.W       'SOIL CREST
                        End If

                        'OPTIMIZATION: BREAK AFTER Count_max DROPS
                        If UseOptimizationB = True Then
                            ' Counts trials below the current best, not necessarily consecutive;
                            ' after Count_max of them the scan of this node stops.
                            If E < WA(I) Then W_empty = W_empty + 1
                            If W_empty = Count_max Then Exit For
                        End If


                    Next W

                    ' The progress box is cleared once per node on this side.
                    TXT_Up.Text = ""
                Next I
            End If


        End If

        Sab = 0.25


        If DR_Side = -1 Then   '-----------------------------------------
            ' LHS: Find the maximum force exerted by the wedge....

            ' TOP OF WALL TO BOTTOM OF SURFACE DISCONTINUITY.
            I_stem = Find_iAtEL(myW, MyST.SurfaceL(MyST.SurfaceL.GetUpperBound(0)).Y)

            I_stem = Max(I_stem, 0)

            For I = 0 To I_stem
                WA(I) = 0.0#      'ZERO DEFAULT PRESSURE ABOVE TERRAIN DISCONTINUITY
            Next I

            ' FROM TERRAIN DISCONTINUITY TO BOTTOM OF WALL.
            If I_stem < myW.Nd Then
                For I = I_stem + 1 To myW.Nd  'DOWN TO THE BOTTOM OF WALL
                    WA(I) = 0.0# : E = 0.0#   'INITIALIZE

                    dx = Min(0.25, 0.02 * (myW.EL(I_stem) - myW.EL(I)))  'INCREMENTAL SLOPE BREAK
                    W_Min = (myW.EL(I_stem) - myW.EL(I)) * Y1_pi * Math.Tan(Pi / 4.0# - myW.SpLJ(I).Fr(MyN) / 2)
                    W_Max = (myW.EL(I_stem) - myW.EL(I)) * Y1_ps * Math.Tan(Pi / 4.0# - myW.SpLJ(I).Fr(MyN) / 2)

                    'At tp of wall toe of wall is reversed for depth
                    If I > 5 Then
                        W_Max = Max(W_Max, (myW.X - W1) * 1.4)
                    End If

                    'by testing find the lowest active or a slice at zero.=We should find zero active
                    If dx = 0 Then
                        dx = 0.025 * myW.L
                    End If
                    If UseOptimizationB = True And I > I_stem + 10 Then
                        W_Min = Max(W1 - 0.1 * (myW.EL(I_stem) - myW.EL(I)), 0.1 * (myW.EL(I_stem) - myW.EL(I)))
                        W_Max = W1 + 0.1 * (myW.EL(I_stem) - myW.EL(I))
                    End If
                    'check that there is not a reversal in slope reversing slice
                    If W_Max = W_Min And W_Max = myW.X Then

                        If W_Max = myW.X Then
                            W_Max = myW.X - 0.01
                        End If

                        If W_Min = myW.X Then
                            W_Max = myW.X - 0.05 * myW.L
                        End If

                    End If

                    W1 = myW.X - (W_Max + W_Min) / 2
                    ' Scans from the far left trial crest toward the wall in positive steps of dx.
                    For W = myW.X - W_Max To myW.X - W_Min Step dx

                        E = Rx_Active(MyN, myW, GWT, DR_Side, myW.EL(I), myW.X, W, MyST, MySTF, MyB, 0, 1, 0, I_Soil, MyU, MySoils, tempUserCode, DS, UseCustomLineMode)

                        If E > WA(I) Then
                            ' I is the Elevation of the slice

                            Calc_Message = "Iteration Stage " & MyN & ": Active Wedge (left side) at El. " & myW.EL(I) & ", with X= " & Math.Round(W, 4) & " total Fx= " & E & vbCrLf
                            TXT_Up.Text = Calc_Message & TXT_Up.Text
                            TXT_Up.Refresh()
                            Call MOD_ScratchWriter.MyScratch.WriteMSG("        " & Calc_Message)

                            WA(I) = E   'SOIL FORCE
                            W1 = myW.X - W       'SOIL CREST
                        End If

                        'OPTIMIZATION: BREAK AFTER Count_max DROPS
                        If UseOptimizationB = True Then
                            If E < WA(I) Then W_empty = W_empty + 1
                            If W_empty = Count_max Then Exit For
                        End If

                        ' On this side the progress box is cleared after every trial, not once per
                        ' node.
                        TXT_Up.Text = ""
                    Next W
                Next I
            End If

        End If

        If Not UseOptimizationB Then
            If myW.Nd > 50 And MyN >= 3 Then
                Calc_Message = "Reset text to speed up performance" & vbCrLf
                TXT_Up.Text = Calc_Message & TXT_Up.Text
                TXT_Up.Refresh()
                Call MOD_ScratchWriter.MyScratch.WriteMSG("        " & Calc_Message)
            End If
        End If

        ' Detect reversal in the trend
        For I = 1 To myW.Nd - 1
            ' Smooths drops in the profile: a node smaller than the one above takes the mean of
            ' its neighbours. For example 50, 40, 70 become 50, 60, 70. The pass runs top to
            ' bottom with updated values, and the bottom node is not touched.
            If WA(I) < WA(I - 1) Then WA(I) = (WA(I - 1) + WA(I + 1)) / 2.0#
        Next I

        ' SOIL REACTION: COMPARE RESULTS WITH THOSE OF MONONOBE OKABE.

        ' MONONOBE-OKABE METHOD.
        ' Aliasing names are used here to work with QW independently of LHS or RHS side.

        Dim W_Y() As Double, W_X() As Double, W_x2() As Double

        Call Drive_Ka(MyN, myW, DR_Side)

        ReDim W_Y(myW.Nd)
        ReDim W_X(myW.Nd)
        ReDim W_x2(myW.Nd)

        ' Calculate R_Side Total Active Soil Reaction.

        Dim MyST_extra As Stage
        If DR_Side = -1 Then
            Surface = MyST.SurfaceL(0).Y    'GET THE HIGHEST LEVEL OF SURFACE
            For I = 1 To MyST.SurfaceL.GetUpperBound(0)
                Surface = System.Math.Max(Surface, MyST.SurfaceL(I).Y)
            Next I

            'Sub find area
            MyST_extra.SurfaceL = New Dpoint(1) {}


            MyST_extra.SurfaceL(0).X = MyST.SurfaceL(0).X
            MyST_extra.SurfaceL(0).Y = MyST.SurfaceL(MyST.SurfaceL.GetUpperBound(0)).Y
            MyST_extra.SurfaceL(1).X = MyST.SurfaceL(MyST.SurfaceL.GetUpperBound(0)).X
            MyST_extra.SurfaceL(1).Y = MyST.SurfaceL(MyST.SurfaceL.GetUpperBound(0)).Y         'STAGE WALL.


            'Sub find area
            For I = 0 To myW.Nd

                'ACTIVE PARAMETER (I)
                BP_Active = (1 - Sin(myW.SpLI(I).Fr(MyN))) / (1 + Sin(myW.SpLI(I).Fr(MyN)))
                ' SVE's result takes the place of vertical stress in the Rankine expression below.
                ET = SVE(MyN, myW.X, myW.EL(I), Y_Water, myW.WpresL(I, MyN), MyST_extra, MyB, myW, True, MyU, MySoils, DS, True, UseCustomLineMode, tempUserCode, True)
                ' Ka=(1−sin Fr)/(1+sin Fr) and pressure ET·Ka−2c·√Ka, cut off at zero. For example
                ' 30° gives Ka=1/3, and ET=60 with c=5 gives about 14.23.
                W_Y(I) = System.Math.Max(ET * BP_Active - 2 * myW.SpLI(I).c(MyN) * Sqrt(BP_Active), 0)

                'ACTIVE PARAMETER (J)
                BP_Active = (1 - Sin(myW.SpLJ(I).Fr(MyN))) / (1 + Sin(myW.SpLJ(I).Fr(MyN)))
                W_X(I) = System.Math.Max(ET * BP_Active - 2 * myW.SpLJ(I).c(MyN) * Sqrt(BP_Active), 0)
            Next I

            'TRIANGULAR INTEGRATION OF AREA
            W_x2(0) = 0           'AREA BY INTEGRATION
            For I = 1 To myW.Nd
                C = (myW.EL(I - 1) - myW.EL(I)) * (W_X(I - 1) + W_Y(I)) / 2.0#
                W_x2(I) = W_x2(I - 1) + C
            Next I

        Else
            Surface = MyST.SurfaceR(0).Y    'GET THE HIGHEST LEVEL OF SURFACE
            For I = 1 To MyST.SurfaceR.GetUpperBound(0)
                Surface = System.Math.Max(Surface, MyST.SurfaceR(I).Y)
            Next I

            'Sub find area
            MyST_extra.SurfaceR = New Dpoint(1) {}


            MyST_extra.SurfaceR(0).X = MyST.SurfaceR(0).X
            MyST_extra.SurfaceR(0).Y = MyST.SurfaceR(0).Y
            MyST_extra.SurfaceR(1).X = MyST.SurfaceR(MyST.SurfaceR.GetUpperBound(0)).X
            MyST_extra.SurfaceR(1).Y = MyST.SurfaceR(0).Y         'STAGE WALL.


            'Sub find area
            For I = 0 To myW.Nd
                'ACTIVE PARAMETER (I)
                BP_Active = (1 - Sin(myW.SpRI(I).Fr(MyN))) / (1 + Sin(myW.SpRI(I).Fr(MyN)))
                ' Evaluated at the right face X+W with the excavation-side water level.
                ET = SVE(MyN, myW.X + myW.W, myW.EL(I), Y_waterEXC, myW.WpresR(I, MyN), MyST_extra, MyB, myW, True, MyU, MySoils, DS, True, UseCustomLineMode, tempUserCode, True)
                W_Y(I) = System.Math.Max(ET * BP_Active - 2 * myW.SpRI(I).c(MyN) * Sqrt(BP_Active), 0)

                'ACTIVE PARAMETER (J)
                BP_Active = (1 - Sin(myW.SpRJ(I).Fr(MyN))) / (1 + Sin(myW.SpRJ(I).Fr(MyN)))
                W_X(I) = System.Math.Max(ET * BP_Active - 2 * myW.SpRJ(I).c(MyN) * Sqrt(BP_Active), 0)
            Next I

            'TRIANGULAR INTEGRATION OF AREA
            W_x2(0) = 0           'AREA BY INTEGRATION
            For I = 1 To myW.Nd
                C = (myW.EL(I - 1) - myW.EL(I)) * (W_X(I - 1) + W_Y(I)) / 2.0#
                W_x2(I) = W_x2(I - 1) + C
            Next I
        End If


        ' TRAPEZOID AREA AND DEVELOP SOIL REACTION
        If DR_Side = -1 Then
            For I = 0 To myW.Nd
                If W_x2(I) > 0 Then
                    E = WA(I) / W_x2(I)
                    myW.SpLI(I).Sa(MyN) = W_Y(I) * E
                    myW.SpLJ(I).Sa(MyN) = W_X(I) * E
                Else
                    myW.SpLI(I).Sa(MyN) = 0
                    myW.SpLJ(I).Sa(MyN) = 0
                End If
            Next I
        Else
            For I = 0 To myW.Nd
                If W_x2(I) > 0 Then
                    E = WA(I) / W_x2(I)
                    myW.SpRI(I).Sa(MyN) = W_Y(I) * E
                    myW.SpRJ(I).Sa(MyN) = W_X(I) * E
                Else
                    myW.SpRI(I).Sa(MyN) = 0
                    myW.SpRJ(I).Sa(MyN) = 0
                End If
            Next I
        End If

        ' The check below applies only to optimized runs; after a restart UseOptimizationB is
        ' False, so the code returns here and a run restarts at most once.
        If Not UseOptimizationB Then Exit Sub

        ' LangNumber 1 selects the Italian message, any other value the English one.
        If LangNumber = 1 Then
            ' Restarts when the bottom wedge force is under 70% of the Rankine resultant, for
            ' example 60 against 100. UseOptimizationB is ByRef, so the caller also sees it
            ' switched off.
            If WA(WA.GetUpperBound(0)) < 0.7 * W_x2(W_x2.GetUpperBound(0)) Then
                Dim MyCheck As String

                MyCheck = "L’ottimizzazione del metodo dei cunei potrebbe non garantire una soluzione corretta." & vbCrLf
                MyCheck &= "Si consiglia di non utilizzare l’opzione Ottimizza metodo dei cunei nel menu Ka. L’analisi viene eseguita di nuovo senza ottimizzazione."
                MsgBox(MyCheck, vbOKOnly, "ParatiePlus: Avviso")
                Call MOD_ScratchWriter.MyScratch.WriteMSG("        " & MyCheck)
                UseOptimizationB = False
                GoTo ReStart
            End If
        Else
            If WA(WA.GetUpperBound(0)) < 0.7 * W_x2(W_x2.GetUpperBound(0)) Then
                Dim MyCheck As String

                MyCheck = "Wedge optimization analysis might be not resulting in a proper solution" & vbCrLf
                MyCheck &= "Consider not using optimization (Drive Ka button option). Analysis performed again without optimization."
                MsgBox(MyCheck, vbOKOnly, "Warning: Wedge analysis may not be conservative")
                Call MOD_ScratchWriter.MyScratch.WriteMSG("        " & MyCheck)
                UseOptimizationB = False
                GoTo ReStart
            End If
        End If

    End Sub
End Module
