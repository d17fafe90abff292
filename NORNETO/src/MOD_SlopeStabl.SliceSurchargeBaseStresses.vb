' Clips a surcharge to the part that lies inside one slice and scales its end intensities. It also
' derives the normal and shear values at both ends of the slice base, places the unknown
' interslice force by a moment balance, draws the base and side stress diagrams, and resizes the
' per-side parameter arrays. Surcharge_GenerateMFXonSlice only clips and scales; the moment and
' force work is handed to Surcharge_GenerateMomentsForcesXYToSlice. GenerateNormalStresses writes
' Nsigma1, Nsigma2, tBase1 and tBase2, which DrawBaseStresses only reads, so the stresses must be
' generated before drawing for the diagram to show current values. IntersliceForceLocation writes
' ZeiR or ZeiL, depending on the sign of DR_Side.
Partial Module MOD_SlopeStabl


#Region " SLOPE SLICE CONTAINER"

    Partial Public Class SlopeSlice

        ''' <summary>
        ''' Clips surcharge MyS to this slice, using row MyN of its Z and intensity tables, then
        ''' scales the clipped end intensities by MyLF and hands them on. Two shapes are handled.
        ''' When X(0) = X(1), the load lies along a vertical line at one X, with ends at Z(0,MyN)
        ''' and Z(1,MyN). Otherwise the load spans X(0) to X(1). Every path that does not reach
        ''' AddAndExit leaves without adding any load.
        ''' </summary>
        Public Sub Surcharge_GenerateMFXonSlice(ByRef MyS As Surcharge, ByRef MyN As Integer, ByRef DR_Side As Integer, ByRef MyLF As Double, ByRef GenerateMomentOnSliceB As Boolean, ByRef OptionAddVerticalToSliceB As Boolean)

            'SURCHARGE_GenerateMFXonSlice:
            Dim tX As Double
            Dim tZ As Double
            Dim tXb As Double
            Dim tZb As Double
            Dim tq1X As Double
            Dim tq2X As Double
            Dim tq1Z As Double
            Dim tq2Z As Double

            ' Overlap test of the surcharge X range against Xs1..Xs2. Touching counts, so a
            ' vertical load at exactly Xs2 of one slice and Xs1 of the next passes this test for
            ' both slices.
            If MyS.X(0) <= Me.Xs2 And MyS.X(1) >= Me.Xs1 Then

                'The CASE it is a single LINEAR LOAD
                If MyS.X(0) = MyS.X(1) Then

                    'Check ONLY the ACTIVE WALL
                    If MyS.WallIndex >= 0 Then
                        If Not (Me.WallIndex = MyS.WallIndex) Then
                            Exit Sub
                        End If
                    End If

                    Dim ZTi As Double
                    Dim ZFi As Double

                    'find where it start and finish
                    tX = MyS.X(0)
                    ' ZTi and ZFi are the slice top and base heights at the load's X. They are
                    ' read off the lines (Xs1,ZT1)-(Xs2,ZT2) and (Xs1,Zs1)-(Xs2,Zs2).
                    ZTi = Mod_Math.Find_VALinBetweenX(tX, Me.Xs1, Me.ZT1, Me.Xs2, Me.ZT2)
                    ZFi = Mod_Math.Find_VALinBetweenX(tX, Me.Xs1, Me.Zs1, Me.Xs2, Me.Zs2)
                    tZ = MyS.Z(0, MyN)
                    tXb = tX
                    tZb = MyS.Z(1, MyN)
                    Dim START_IS_Inslice As Boolean
                    Dim FIN_IS_Inslice As Boolean
                    START_IS_Inslice = PointInSlice(tX, tZ)
                    FIN_IS_Inslice = PointInSlice(tXb, tZb)


                    'Cases ANALYSIS
                    If START_IS_Inslice And FIN_IS_Inslice = True Then


                        ' Both ends are inside the slice, so the stored end intensities are used
                        ' unchanged.
                        tq1X = MyS.qX(0, MyN)
                        tq2X = MyS.qX(1, MyN)
                        tq1Z = MyS.qZ(0, MyN)
                        tq2Z = MyS.qZ(1, MyN)

                    ElseIf START_IS_Inslice = False And FIN_IS_Inslice = True Then

                        ' Only the end is inside. The start moves onto the slice top if it lies
                        ' above ZTi, or else onto the base, and its intensity is interpolated
                        ' along Z at that height. Example: a start at Z 10 with qX 12 and an end
                        ' at Z 0 with qX 2, clipped at ZTi = 6, gives tq1X = 12 + 0.4 * (2 - 12) =
                        ' 8.
                        If tZ > ZTi Then
                            tq1X = Mod_Math.Find_VALinBetweenX(ZTi, MyS.Z(0, MyN), MyS.qX(0, MyN), MyS.Z(1, MyN), MyS.qX(1, MyN))
                            tq1Z = Mod_Math.Find_VALinBetweenX(ZTi, MyS.Z(0, MyN), MyS.qZ(0, MyN), MyS.Z(1, MyN), MyS.qZ(1, MyN))
                            tZ = ZTi
                        Else
                            tq1X = Mod_Math.Find_VALinBetweenX(ZFi, MyS.Z(0, MyN), MyS.qX(0, MyN), MyS.Z(1, MyN), MyS.qX(1, MyN))
                            tq1Z = Mod_Math.Find_VALinBetweenX(ZFi, MyS.Z(0, MyN), MyS.qZ(0, MyN), MyS.Z(1, MyN), MyS.qZ(1, MyN))
                            tZ = ZFi
                        End If

                    ElseIf START_IS_Inslice = True And FIN_IS_Inslice = False Then

                        ' Mirror case: only the start is inside, so the end is moved onto the top
                        ' or the base and tq2X and tq2Z are interpolated at that height.
                        If tZb > ZTi Then
                            tq2X = Mod_Math.Find_VALinBetweenX(ZTi, MyS.Z(0, MyN), MyS.qX(0, MyN), MyS.Z(1, MyN), MyS.qX(1, MyN))
                            tq2Z = Mod_Math.Find_VALinBetweenX(ZTi, MyS.Z(0, MyN), MyS.qZ(0, MyN), MyS.Z(1, MyN), MyS.qZ(1, MyN))
                            tZb = ZTi
                        Else
                            tq2X = Mod_Math.Find_VALinBetweenX(ZFi, MyS.Z(0, MyN), MyS.qX(0, MyN), MyS.Z(1, MyN), MyS.qX(1, MyN))
                            tq2Z = Mod_Math.Find_VALinBetweenX(ZFi, MyS.Z(0, MyN), MyS.qZ(0, MyN), MyS.Z(1, MyN), MyS.qZ(1, MyN))
                            tZb = ZFi
                        End If

                    Else


                        ' Both ends are outside. If both lie above the top or both below the base,
                        ' the load misses the slice. Otherwise it is taken as crossing the whole
                        ' height: the start is put on the base (ZFi), the end on the top (ZTi),
                        ' and both intensities are interpolated at those heights.
                        If tZ > ZTi And tZb > ZTi Then
                            Exit Sub
                        ElseIf tZ < ZFi And tZb < ZFi Then
                            Exit Sub
                        End If
                        tq1X = Mod_Math.Find_VALinBetweenX(ZFi, MyS.Z(0, MyN), MyS.qX(0, MyN), MyS.Z(1, MyN), MyS.qX(1, MyN))
                        tq1Z = Mod_Math.Find_VALinBetweenX(ZFi, MyS.Z(0, MyN), MyS.qZ(0, MyN), MyS.Z(1, MyN), MyS.qZ(1, MyN))
                        tZ = ZFi

                        tq2X = Mod_Math.Find_VALinBetweenX(ZTi, MyS.Z(0, MyN), MyS.qX(0, MyN), MyS.Z(1, MyN), MyS.qX(1, MyN))
                        tq2Z = Mod_Math.Find_VALinBetweenX(ZTi, MyS.Z(0, MyN), MyS.qZ(0, MyN), MyS.Z(1, MyN), MyS.qZ(1, MyN))
                        tZb = ZTi

                    End If

                    ' Every single-line case joins the tail with tX = tXb, so the helper receives
                    ' a vertical segment.
                    GoTo AddAndExit

                    'ELSE in the SESE of DISTRIBUTED LOAD
                Else

                    'find where it start and finish
                    tX = Math.Max(Xs1, MyS.X(0))
                    ' Clips the X range to the slice. Example: a slice from 4 to 8 and a surcharge
                    ' from 2 to 6 give tX = 4 and tXb = 6.
                    tXb = Math.Min(Xs2, MyS.X(1))
                    ' A surface surcharge takes its heights from the slice top at the clipped X
                    ' values, needs no inside test, and has its intensities interpolated along X.
                    ' Continuing the example, qX 10 at X 2 and 30 at X 6 give tq1X = 20 at X 4 and
                    ' tq2X = 30 at X 6.
                    If MyS.IsSurface Then
                        tZ = Mod_Math.Find_VALinBetweenX(tX, Xs1, ZT1, Xs2, ZT2)
                        tZb = Mod_Math.Find_VALinBetweenX(tXb, Xs1, ZT1, Xs2, ZT2)
                        tq1X = Mod_Math.Find_VALinBetweenX(tX, MyS.X(0), MyS.qX(0, MyN), MyS.X(1), MyS.qX(1, MyN))
                        tq2X = Mod_Math.Find_VALinBetweenX(tXb, MyS.X(0), MyS.qX(0, MyN), MyS.X(1), MyS.qX(1, MyN))
                        tq1Z = Mod_Math.Find_VALinBetweenX(tX, MyS.X(0), MyS.qZ(0, MyN), MyS.X(1), MyS.qZ(1, MyN))
                        tq2Z = Mod_Math.Find_VALinBetweenX(tXb, MyS.X(0), MyS.qZ(0, MyN), MyS.X(1), MyS.qZ(1, MyN))
                        GoTo AddAndExit
                    Else
                        ' Otherwise the load follows its own line from (X(0),Z(0,MyN)) to
                        ' (X(1),Z(1,MyN)). The heights at the clipped X values come from that
                        ' line, so the ends can still fall above the top or below the base.
                        tZ = Mod_Math.Find_VALinBetweenX(tX, MyS.X(0), MyS.Z(0, MyN), MyS.X(1), MyS.Z(1, MyN))
                        tZb = Mod_Math.Find_VALinBetweenX(tXb, MyS.X(0), MyS.Z(0, MyN), MyS.X(1), MyS.Z(1, MyN))
                        Dim START_IS_Inslice As Boolean
                        Dim FIN_IS_Inslice As Boolean
                        START_IS_Inslice = PointInSlice(tX, tZ)
                        FIN_IS_Inslice = PointInSlice(tXb, tZb)

                        If START_IS_Inslice = True And FIN_IS_Inslice = True Then

                            tq1X = Mod_Math.Find_VALinBetweenX(tX, MyS.X(0), MyS.qX(0, MyN), MyS.X(1), MyS.qX(1, MyN))
                            tq2X = Mod_Math.Find_VALinBetweenX(tXb, MyS.X(0), MyS.qX(0, MyN), MyS.X(1), MyS.qX(1, MyN))
                            tq1Z = Mod_Math.Find_VALinBetweenX(tX, MyS.X(0), MyS.qZ(0, MyN), MyS.X(1), MyS.qZ(1, MyN))
                            tq2Z = Mod_Math.Find_VALinBetweenX(tXb, MyS.X(0), MyS.qZ(0, MyN), MyS.X(1), MyS.qZ(1, MyN))
                            GoTo AddAndExit

                        ElseIf START_IS_Inslice = False And FIN_IS_Inslice = True Then

                            Dim RMx As Double
                            Dim RMy As Double
                            Dim tzs1 As Double
                            Dim tzs2 As Double
                            ' Only the end is inside. tzs1 and tzs2 are the top and base heights
                            ' at tX. A start above the top is replaced by the point where the load
                            ' line crosses the top line; a start below the base by its crossing
                            ' with the base line. The intensity is then interpolated at the
                            ' crossing X. A start that lies between top and base yet is outside,
                            ' or a line with no crossing, adds nothing.
                            tzs1 = Mod_Math.Find_VALinBetweenX(tX, Xs1, ZT1, Xs2, ZT2)
                            tzs2 = Mod_Math.Find_VALinBetweenX(tX, Xs1, Zs1, Xs2, Zs2)
                            If tZ > tzs1 Then

                                If Mod_Math.LineSegmentsIntesect(tX, tZ, tXb, tZb, Me.Xs1, Me.ZT1, Me.Xs2, Me.ZT2, RMx, RMy) Then
                                    tq1X = Mod_Math.Find_VALinBetweenX(RMx, MyS.X(0), MyS.qX(0, MyN), MyS.X(1), MyS.qX(1, MyN))
                                    tq1Z = Mod_Math.Find_VALinBetweenX(RMx, MyS.X(0), MyS.qZ(0, MyN), MyS.X(1), MyS.qZ(1, MyN))
                                    tX = RMx
                                    tZ = RMy
                                    GoTo AddAndExit
                                Else
                                    Exit Sub
                                End If

                            ElseIf tZ < tzs2 Then

                                If Mod_Math.LineSegmentsIntesect(tX, tZ, tXb, tZb, Me.Xs1, Me.Zs1, Me.Xs2, Me.Zs2, RMx, RMy) Then
                                    tq1X = Mod_Math.Find_VALinBetweenX(RMx, MyS.X(0), MyS.qX(0, MyN), MyS.X(1), MyS.qX(1, MyN))
                                    tq1Z = Mod_Math.Find_VALinBetweenX(RMx, MyS.X(0), MyS.qZ(0, MyN), MyS.X(1), MyS.qZ(1, MyN))
                                    tX = RMx
                                    tZ = RMy
                                    GoTo AddAndExit
                                Else
                                    Exit Sub
                                End If

                            Else
                                Exit Sub
                            End If

                        ElseIf START_IS_Inslice = True And FIN_IS_Inslice = False Then
                            Dim RMx As Double
                            Dim RMy As Double
                            Dim tzs1 As Double
                            Dim tzs2 As Double
                            ' Mirror of the start case, using heights at tXb. There is no final
                            ' Else here, so an end lying between top and base falls through the
                            ' End If chain to the Exit Sub before AddAndExit.
                            tzs1 = Mod_Math.Find_VALinBetweenX(tXb, Xs1, ZT1, Xs2, ZT2)
                            tzs2 = Mod_Math.Find_VALinBetweenX(tXb, Xs1, Zs1, Xs2, Zs2)

                            If tZb > tzs1 Then
                                If Mod_Math.LineSegmentsIntesect(tX, tZ, tXb, tZb, Me.Xs1, Me.ZT1, Me.Xs2, Me.ZT2, RMx, RMy) Then
                                    tq2X = Mod_Math.Find_VALinBetweenX(RMx, MyS.X(0), MyS.qX(0, MyN), MyS.X(1), MyS.qX(1, MyN))
                                    tq2Z = Mod_Math.Find_VALinBetweenX(RMx, MyS.X(0), MyS.qZ(0, MyN), MyS.X(1), MyS.qZ(1, MyN))
                                    tXb = RMx
                                    tZb = RMy
                                    GoTo AddAndExit
                                Else
                                    Exit Sub
                                End If
                            ElseIf tZb < tzs2 Then
                                If Mod_Math.LineSegmentsIntesect(tX, tZ, tXb, tZb, Me.Xs1, Me.Zs1, Me.Xs2, Me.Zs2, RMx, RMy) Then
                                    tq2X = Mod_Math.Find_VALinBetweenX(RMx, MyS.X(0), MyS.qX(0, MyN), MyS.X(1), MyS.qX(1, MyN))
                                    tq2Z = Mod_Math.Find_VALinBetweenX(RMx, MyS.X(0), MyS.qZ(0, MyN), MyS.X(1), MyS.qZ(1, MyN))
                                    tXb = RMx
                                    tZb = RMy
                                    GoTo AddAndExit
                                Else
                                    Exit Sub
                                End If
                            End If

                        Else
                            'On the SEGMENT were SLOPE and SURCHARGE are MINTERMINING
                            Dim RMx1 As Double
                            Dim RMy1 As Double
                            Dim RMx2 As Double
                            Dim RMy2 As Double
                            ' Both ends are outside. The full, unclipped load line must cross both
                            ' the top line and the base line, or nothing is added. The top
                            ' crossing becomes the start and the base crossing becomes the end. A
                            ' zero result from either crossing test counts as no crossing.
                            Dim SLOPEiLINK1 As Double = Mod_Math.LineSegmentsIntesect(MyS.X(0), MyS.Z(0, MyN), MyS.X(1), MyS.Z(1, MyN), Me.Xs1, Me.ZT1, Me.Xs2, Me.ZT2, RMx1, RMy1)
                            Dim SLOPEiLINK2 As Double = Mod_Math.LineSegmentsIntesect(MyS.X(0), MyS.Z(0, MyN), MyS.X(1), MyS.Z(1, MyN), Me.Xs1, Me.Zs1, Me.Xs2, Me.Zs2, RMx2, RMy2)
                            If SLOPEiLINK1 = 0 Or SLOPEiLINK2 = 0 Then
                                Exit Sub
                            Else

                                tX = RMx1
                                tZ = RMy1
                                tq1X = Mod_Math.Find_VALinBetweenX(tX, MyS.X(0), MyS.qX(0, MyN), MyS.X(1), MyS.qX(1, MyN))
                                tq1Z = Mod_Math.Find_VALinBetweenX(tX, MyS.X(0), MyS.qZ(0, MyN), MyS.X(1), MyS.qZ(1, MyN))

                                tXb = RMx2
                                tZb = RMy2
                                tq2X = Mod_Math.Find_VALinBetweenX(tXb, MyS.X(0), MyS.qX(0, MyN), MyS.X(1), MyS.qX(1, MyN))
                                tq2Z = Mod_Math.Find_VALinBetweenX(tXb, MyS.X(0), MyS.qZ(0, MyN), MyS.X(1), MyS.qZ(1, MyN))

                                GoTo AddAndExit
                            End If
                        End If

                    End If

                End If ' EN option for the CASE DISTRIBUTED or SINGLE point LOAD

            End If

            ' Reached when the X ranges do not overlap, or when a case falls through without
            ' jumping to AddAndExit.
            Exit Sub

AddAndExit:
            'APPLY LOAD 
            tq1X = tq1X * MyLF
            tq2X = tq2X * MyLF
            tq1Z = tq1Z * MyLF
            tq2Z = tq2Z * MyLF
            Call Surcharge_GenerateMomentsForcesXYToSlice(tq1X, tq1Z, tX, tZ, tq2X, tq2Z, tXb, tZb, DR_Side, GenerateMomentOnSliceB, OptionAddVerticalToSliceB)

        End Sub

        ''' <summary>
        ''' Sets the base values at each end, Nsigma1/Nsigma2 and tBase1/tBase2 (the latter divided
        ''' by MyFS), then the side values. When the average of sveL and sveR is 0, the base values
        ''' keep whatever they held before. The side values are refreshed only for a side with
        ''' positive height.
        ''' </summary>
        Public Sub GenerateNormalStresses(ByRef MyFS As Double)

            Dim TotalNormalVOL As Double
            TotalNormalVOL = (Me.sveL + Me.sveR) * 0.5
            ' Splits the mean N / L between the two ends in proportion to sveL and sveR, which
            ' keeps their average equal to N / L. Example: N 100, L 10, sveL 20 and sveR 60 give
            ' an average of 40, so Nsigma1 = 5 and Nsigma2 = 15, which average to 10.
            If TotalNormalVOL <> 0 Then
                Dim NsigmaMEDIO As Double
                NsigmaMEDIO = N / L

                Me.Nsigma1 = NsigmaMEDIO * Me.sveL / TotalNormalVOL
                Me.Nsigma2 = NsigmaMEDIO * Me.sveR / TotalNormalVOL

                'Mohr Coulomb
                Dim tsigmaMEDIOAVE As Double
                Dim tsigmaMEDIOTRUE As Double
                tsigmaMEDIOTRUE = tB / L
                ' Each end gets (its normal value * Tan(its FR) + its c term) / MyFS. Math.Tan
                ' reads FR1 and FR2 as radians.
                tBase1 = ((Nsigma1 * Math.Tan(FR1)) + c1) / MyFS
                tBase2 = ((Nsigma2 * Math.Tan(FR2)) + c2) / MyFS
                tsigmaMEDIOAVE = 0.5 * (tBase1 + tBase2)
                ' Both end values are rescaled so their average equals tB / L while their ratio is
                ' kept. The guard on a zero average avoids dividing by it. Example: tB / L = 4
                ' with tBase1 3 and tBase2 7 (average 5) scales both by 0.8, giving 2.4 and 5.6.
                If Not (tsigmaMEDIOTRUE = tsigmaMEDIOAVE) And Not (tsigmaMEDIOAVE = 0) Then
                    tBase1 *= tsigmaMEDIOTRUE / tsigmaMEDIOAVE
                    tBase2 *= tsigmaMEDIOTRUE / tsigmaMEDIOAVE
                End If
            End If

            ' Only for a left side of positive height h. tSideL spreads TL over h, with its sign
            ' set by -DR_Side. eSideL = 2 * EiL / h^2 is the slope of a triangle over h whose area
            ' is EiL. Example: EiL 50 and h 5 give 4, so the value at depth 5 is 20 and the area
            ' is 0.5 * 5 * 20 = 50.
            If Me.Zs1 < Me.ZT1 Then
                tSideL = -DR_Side * Me.TL / (Me.ZT1 - Me.Zs1)
                eSideL = 2 * Me.EiL / ((Me.ZT1 - Me.Zs1) ^ 2)
            End If


            If Me.Zs2 < Me.ZT2 Then
                ' The right side mirrors the left, but uses +DR_Side. For nonzero DR_Side and TL
                ' and TR of the same sign, tSideL and tSideR therefore come out with opposite
                ' signs.
                tSideR = DR_Side * Me.TR / (Me.ZT2 - Me.Zs2)
                eSideR = 2 * Me.EiR / ((Me.ZT2 - Me.Zs2) ^ 2)
            End If


        End Sub


        ''' <summary>
        ''' Places the unknown interslice force on one side by a moment balance about a base point.
        ''' Zfirst is the height at which the known force acts in that balance. DR_Side &lt;= 0
        ''' solves ZeiR, with EiL at Zfirst; a positive DR_Side solves ZeiL, with EiR at Zfirst. The
        ''' result is then kept inside a band above that side's base.
        ''' </summary>
        Public Sub IntersliceForceLocation(ByRef Zfirst As Double, ByRef BaseReactOnMiddleThird As Boolean, ByVal DR_Side As Integer)

            Dim ZBaseOntheRigh As Double
            Dim DXfromFirst As Double
            Dim Dx_CentoLOeFine As Double
            Dim DxCentoLOeInizio As Double
            ' By default the moment point is the base midpoint, and both horizontal arms are half
            ' of Xs2 - Xs1.
            ZBaseOntheRigh = (Zs1 + Zs2) * 0.5

            DXfromFirst = (Xs1 + Xs2) * 0.5

            DxCentoLOeInizio = DXfromFirst - Xs1
            Dx_CentoLOeFine = Xs2 - DXfromFirst

            If DR_Side <= 0 Then

                ' With BaseReactOnMiddleThird, the point moves to one third of the width from the
                ' right end. The arms become DX / 3 to the right and 2 * DX / 3 to the left, and
                ' the height is one third of the way from Zs2 to Zs1. Example: DX 6, Zs1 3 and Zs2
                ' 0 give arms of 2 and 4 and a height of 1.
                If BaseReactOnMiddleThird = True Then
                    Dx_CentoLOeFine = DX / 3
                    DxCentoLOeInizio = (2 * DX) / 3
                    ZBaseOntheRigh = Zs2 + ((Zs1 - Zs2) / 3)
                End If

                ' Solves EiR * (ZeiR - Zb) = MFX + EiL * (Zfirst - Zb) - TL * left arm - TR *
                ' right arm for ZeiR. Example: MFX 10, EiL 20, Zfirst 2, Zb 0, TL and TR 0, and
                ' EiR 20 give ZeiR = 2.5. With EiR 0 the balance has no solution, so ZeiR falls
                ' back to the right side's mid-height.
                If EiR <> 0 Then
                    ZeiR = (MFX + (EiL * (Zfirst - ZBaseOntheRigh)) - (TL * DxCentoLOeInizio) - (TR * Dx_CentoLOeFine)) / EiR + ZBaseOntheRigh
                Else
                    ZeiR = 0.5 * (ZT2 + Zs2)
                End If

                ' Clamps ZeiR to between 5% and 65% of the right side height above Zs2. Example:
                ' Zs2 0 and ZT2 10 allow 0.5 to 6.5, so the 2.5 above stands.
                Dim MYDZ = ZT2 - Zs2
                'per evitare che esca troppo FUORI DAL BASAMENTO
                If ZeiR < Zs2 + (0.05 * MYDZ) Then ZeiR = Zs2 + (0.05 * MYDZ)
                If ZeiR > Zs2 + (0.65 * MYDZ) Then ZeiR = Zs2 + (0.65 * MYDZ)

            Else 'TERZE ZONA

                ' Mirror: the point sits one third of the width from the left end, with DX / 3 on
                ' the left, 2 * DX / 3 on the right, and a height one third of the way from Zs1 to
                ' Zs2.
                If BaseReactOnMiddleThird Then

                    DxCentoLOeInizio = DX / 3
                    Dx_CentoLOeFine = (2 * DX) / 3
                    ZBaseOntheRigh = Zs1 + ((Zs2 - Zs1) / 3)
                End If

                ' The same balance solved for ZeiL, with EiR at Zfirst as the known force and EiL
                ' as the divisor. With EiL 0, ZeiL falls back to the left side's mid-height.
                If EiL <> 0 Then
                    ZeiL = (MFX + (EiR * (Zfirst - ZBaseOntheRigh)) - (TL * DxCentoLOeInizio) - (TR * Dx_CentoLOeFine)) / EiL + ZBaseOntheRigh
                Else
                    ZeiL = 0.5 * (ZT1 + Zs1)
                End If
                'per evitare che esca troppo FUORI DAL BASAMENTO
                Dim MYDZ = ZT1 - Zs1
                ' The left band runs from 5% to 70% of the left side height, which reaches higher
                ' than the right side's 65%.
                If ZeiL < Zs1 + (0.05 * MYDZ) Then ZeiL = Zs1 + (0.05 * MYDZ)
                If ZeiL > Zs1 + (0.7 * MYDZ) Then ZeiL = Zs1 + (0.7 * MYDZ)

            End If  'end massive IF condition

        End Sub

        ''' <summary>
        ''' Draws the base normal, water and shear diagrams onto g, plus side water when requested.
        ''' Real coordinates map to pixels through Xo, Yo, MyG.Xmin, MyG.Ymax and the two scales,
        ''' with screen Y growing as Z falls. Each diagram is a set of arrows drawn from tail
        ''' points, set off from the base by value * SCL pixels, to the base, with a line joining
        ''' the tails.
        ''' </summary>
        Public Sub DrawBaseStresses(ByRef g As Graphics, ByRef Xo As Integer, ByRef Yo As Integer, ByRef MyG As GraphSetting _
                                   , ByRef IncludeNormalB As Boolean, ByRef IncludeShearB As Boolean, ByRef IncludeWaterB As Boolean _
                                   , ByRef SCL As Double, ByRef ShowValB As Boolean, ByRef DXPIXELS As Integer _
                                   , ByRef MyFontT As Font, ByRef MyBR As Brush, ByRef OPT_ShowLeftWaterB As Boolean, ByRef OPT_ShowRightWaterB As Boolean)

            Dim BROKEN_ARROWxSTART As Integer
            Dim BROKEN_ARROWySTART As Integer
            Dim BROKEN_ARROWxEND As Integer
            Dim BROKEN_ARROWyEND As Integer

            Dim BasePen As Pen
            Dim pngS As Double

            Dim XsN As Integer
            Dim YsN As Integer
            Dim XeN As Integer
            Dim YeN As Integer

            Dim BaseLength As Integer
            Dim tPIXELS As Integer
            Dim tPIXELS_Side As Integer
            Dim STEP_VARIANCEx As Integer
            Dim STEP_VARIANCEy As Integer
            Dim PX_ON_STEP As Integer
            Dim STEP_CAPTION As Integer
            Dim Xs_STEPDW As Integer
            Dim Ys_STEPDW As Integer


            ' One pen draws every outline line. Its colour is switched before the water and shear
            ' lines, so the normal line, drawn first, stays black. The pen is disposed at the end.
            BasePen = New Pen(Color.Black, 1.0F)
            pngS = Me.an

            'get graph coordinate from real one 

            XsN = Xo + ((Me.Xs1 - MyG.Xmin) * MyG.ScaleX)
            YsN = Yo + ((MyG.Ymax - Me.Zs1) * MyG.ScaleY)
            XeN = Xo + ((Me.Xs2 - MyG.Xmin) * MyG.ScaleX)
            YeN = Yo + ((MyG.Ymax - Me.Zs2) * MyG.ScaleY)

            ' tPIXELS is the number of whole DXPIXELS steps along the base in pixels. Example: a
            ' 100 pixel base with DXPIXELS 20 gives 5, so four inner arrows are drawn at 20%, 40%,
            ' 60% and 80%, plus the two end arrows.
            BaseLength = Math.Sqrt(((XeN - XsN) ^ 2) + ((YeN - YsN) ^ 2))
            tPIXELS = Int(BaseLength / DXPIXELS)

            'direzione del parallelogrammo ( e.g. Base)
            STEP_VARIANCEx = XeN - XsN
            STEP_VARIANCEy = YeN - YsN

            'NORMAL STRESSES
            If IncludeNormalB Then

                'Normal First Step
                Dim NormalOffSetSigma1 As Integer = Nsigma1 * SCL
                ' Offsets are rounded to whole pixels when stored as Integer. Each tail is moved
                ' from its base end along (-Sin(pngS), Cos(pngS)); with pngS 0 that is straight
                ' down the screen, below the base.
                Dim NormalOffSetSigma2 As Integer = Nsigma2 * SCL
                BROKEN_ARROWxSTART = XsN - (NormalOffSetSigma1 * Math.Sin(pngS))
                BROKEN_ARROWySTART = YsN + (NormalOffSetSigma1 * Math.Cos(pngS))
                BROKEN_ARROWxEND = XeN - (NormalOffSetSigma2 * Math.Sin(pngS))
                BROKEN_ARROWyEND = YeN + (NormalOffSetSigma2 * Math.Cos(pngS))

                'Normal Second Step
                Dim NME As Integer = Math.Sqrt(((BROKEN_ARROWxEND - BROKEN_ARROWxSTART) ^ 2) + ((BROKEN_ARROWyEND - BROKEN_ARROWySTART) ^ 2))

                ' Inner arrows run from points spaced evenly along the tail line to the matching
                ' points on the base, and carry no label. With tPIXELS 1 or less, only the two end
                ' arrows are drawn, labelled when ShowValB is set.
                If Not tPIXELS <= 1 Then
                    PX_ON_STEP = BROKEN_ARROWxEND - BROKEN_ARROWxSTART
                    STEP_CAPTION = BROKEN_ARROWyEND - BROKEN_ARROWySTART

                    Dim Xs1_STEPDW As Integer
                    Dim Ys1_STEPDW As Integer

                    For I As Integer = 1 To tPIXELS - 1
                        Xs_STEPDW = BROKEN_ARROWxSTART + ((PX_ON_STEP * I) / tPIXELS)
                        Ys_STEPDW = BROKEN_ARROWySTART + ((STEP_CAPTION * I) / tPIXELS)

                        Xs1_STEPDW = XsN + ((STEP_VARIANCEx * I) / tPIXELS)
                        Ys1_STEPDW = YsN + ((STEP_VARIANCEy * I) / tPIXELS)

                        'Sigma NORMAL 1 vector
                        Draw_Arrow_FromTo(g, Xs_STEPDW, Ys_STEPDW, Xs1_STEPDW, Ys1_STEPDW, 0, False, Color.Black, MyFontT, MyBR)

                    Next
                End If

                'Sigma NORMAL 1
                Draw_Arrow_FromTo(g, BROKEN_ARROWxSTART, BROKEN_ARROWySTART, XsN, YsN, Math.Round(Nsigma1, 3), ShowValB, Color.Black, MyFontT, MyBR)

                'Sigma NORMAL 2
                Draw_Arrow_FromTo(g, BROKEN_ARROWxEND, BROKEN_ARROWyEND, XeN, YeN, Math.Round(Nsigma2, 3), ShowValB, Color.Black, MyFontT, MyBR)

                ' Joining the two tails closes the outline of the normal diagram.
                g.DrawLine(BasePen, BROKEN_ARROWxSTART, BROKEN_ARROWySTART, BROKEN_ARROWxEND, BROKEN_ARROWyEND)

            End If

            'Water STRESSES (1 of 2)
            If IncludeWaterB Then

                'Water First Step
                Dim NormalOffSetSigma1 As Integer = ubL * SCL
                ' Base water uses ubL and ubR with the same layout as the normal values, drawn in
                ' blue.
                Dim NormalOffSetSigma2 As Integer = ubR * SCL
                BROKEN_ARROWxSTART = XsN - (NormalOffSetSigma1 * Math.Sin(pngS))
                BROKEN_ARROWySTART = YsN + (NormalOffSetSigma1 * Math.Cos(pngS))
                BROKEN_ARROWxEND = XeN - (NormalOffSetSigma2 * Math.Sin(pngS))
                BROKEN_ARROWyEND = YeN + (NormalOffSetSigma2 * Math.Cos(pngS))

                'Water Second Step
                Dim NME As Integer = Math.Sqrt(((BROKEN_ARROWxEND - BROKEN_ARROWxSTART) ^ 2) + ((BROKEN_ARROWyEND - BROKEN_ARROWySTART) ^ 2))

                If Not tPIXELS <= 1 Then
                    PX_ON_STEP = BROKEN_ARROWxEND - BROKEN_ARROWxSTART
                    STEP_CAPTION = BROKEN_ARROWyEND - BROKEN_ARROWySTART

                    Dim Xs1_STEPDW As Integer
                    Dim Ys1_STEPDW As Integer

                    For I As Integer = 1 To tPIXELS - 1

                        Xs_STEPDW = BROKEN_ARROWxSTART + ((PX_ON_STEP * I) / tPIXELS)
                        Ys_STEPDW = BROKEN_ARROWySTART + ((STEP_CAPTION * I) / tPIXELS)

                        Xs1_STEPDW = XsN + ((STEP_VARIANCEx * I) / tPIXELS)
                        Ys1_STEPDW = YsN + ((STEP_VARIANCEy * I) / tPIXELS)

                        'Sigma NORMAL 1 vector
                        Draw_Arrow_FromTo(g, Xs_STEPDW, Ys_STEPDW, Xs1_STEPDW, Ys1_STEPDW, 0, False, Color.Blue, MyFontT, MyBR)

                    Next

                End If

                'Sigma NORMAL 2 vector
                Draw_Arrow_FromTo(g, BROKEN_ARROWxSTART, BROKEN_ARROWySTART, XsN, YsN, Math.Round(ubL, 3), ShowValB, Color.Blue, MyFontT, MyBR)

                'Sigma NORMAL 2
                Draw_Arrow_FromTo(g, BROKEN_ARROWxEND, BROKEN_ARROWyEND, XeN, YeN, Math.Round(ubR, 3), ShowValB, Color.Blue, MyFontT, MyBR)
                BasePen.Color = Color.Blue
                g.DrawLine(BasePen, BROKEN_ARROWxSTART, BROKEN_ARROWySTART, BROKEN_ARROWxEND, BROKEN_ARROWyEND)

                ' Side water is drawn only when ULF is positive, as a horizontal triangle from
                ' YWL_EL down to the base at the left edge, ubL*SCL wide, or as a trapezoid
                ' from the slice top, utL*SCL wide there, when utL is positive.
                If OPT_ShowLeftWaterB = True Then

                    If ULF > 0 Then

                        'Water stresses left side
                        If utL <= 0 Then
                            NormalOffSetSigma1 = 0
                            BROKEN_ARROWySTART = YsN - ((YWL_EL - Me.Zs1) * MyG.ScaleY)
                        Else
                            NormalOffSetSigma1 = utL * SCL
                            BROKEN_ARROWySTART = YsN - ((Me.ZT1 - Me.Zs1) * MyG.ScaleY)
                        End If
                        NormalOffSetSigma2 = ubL * SCL

                        BROKEN_ARROWxSTART = XsN - NormalOffSetSigma1
                        BROKEN_ARROWxEND = XsN - NormalOffSetSigma2
                        BROKEN_ARROWyEND = YsN

                        ' tPIXELS_Side counts DXPIXELS steps down the side's pixel height; below
                        ' two steps, only the outline line is drawn. This loop runs through I =
                        ' tPIXELS_Side, so it also draws an arrow on the base row, unlike the base
                        ' loops, which stop at tPIXELS - 1. The arrows are horizontal, ending at
                        ' XsN from the left.
                        tPIXELS_Side = Int((BROKEN_ARROWyEND - BROKEN_ARROWySTART) / DXPIXELS)

                        If Not tPIXELS_Side <= 1 Then

                            PX_ON_STEP = BROKEN_ARROWxEND - BROKEN_ARROWxSTART
                            STEP_CAPTION = BROKEN_ARROWyEND - BROKEN_ARROWySTART

                            Dim Xs1_STEPDW As Integer
                            Dim Ys1_STEPDW As Integer

                            For I As Integer = 1 To tPIXELS_Side

                                Xs_STEPDW = BROKEN_ARROWxSTART + ((PX_ON_STEP * I) / tPIXELS_Side)
                                Ys_STEPDW = BROKEN_ARROWySTART + ((STEP_CAPTION * I) / tPIXELS_Side)
                                Xs1_STEPDW = XsN
                                Ys1_STEPDW = Ys_STEPDW

                                'Sigma NORMAL 1 vector
                                Draw_Arrow_FromTo(g, Xs_STEPDW, Ys_STEPDW, Xs1_STEPDW, Ys1_STEPDW, 0, False, Color.Blue, MyFontT, MyBR)

                            Next
                        End If

                        g.DrawLine(BasePen, BROKEN_ARROWxSTART, BROKEN_ARROWySTART, BROKEN_ARROWxEND, BROKEN_ARROWyEND)

                    End If

                End If

                If OPT_ShowRightWaterB = True Then
                    'Water stresses right side

                    If URF > 0 Then

                        If utR <= 0 Then
                            NormalOffSetSigma1 = 0
                            BROKEN_ARROWySTART = YeN - ((YWR_EL - Me.Zs2) * MyG.ScaleY)
                        Else
                            NormalOffSetSigma1 = utR * SCL
                            BROKEN_ARROWySTART = YeN - ((Me.ZT2 - Me.Zs2) * MyG.ScaleY)
                        End If
                        NormalOffSetSigma2 = ubR * SCL

                        ' The right side mirrors the left, with tails offset to the right of XeN
                        ' and YWR_EL, utR and ubR in place of the left-side values.
                        BROKEN_ARROWxSTART = XeN + NormalOffSetSigma1
                        BROKEN_ARROWxEND = XeN + NormalOffSetSigma2
                        BROKEN_ARROWyEND = YeN

                        tPIXELS_Side = Int((BROKEN_ARROWyEND - BROKEN_ARROWySTART) / DXPIXELS)

                        If Not tPIXELS_Side <= 1 Then

                            PX_ON_STEP = BROKEN_ARROWxEND - BROKEN_ARROWxSTART
                            STEP_CAPTION = BROKEN_ARROWyEND - BROKEN_ARROWySTART

                            Dim Xs1_STEPDW As Integer
                            Dim Ys1_STEPDW As Integer

                            For I As Integer = 1 To tPIXELS_Side

                                Xs_STEPDW = BROKEN_ARROWxSTART + ((PX_ON_STEP * I) / tPIXELS_Side)
                                Ys_STEPDW = BROKEN_ARROWySTART + ((STEP_CAPTION * I) / tPIXELS_Side)
                                Xs1_STEPDW = XeN
                                Ys1_STEPDW = Ys_STEPDW

                                'Sigma NORMAL 1 vector
                                Draw_Arrow_FromTo(g, Xs_STEPDW, Ys_STEPDW, Xs1_STEPDW, Ys1_STEPDW, 0, False, Color.Blue, MyFontT, MyBR)

                            Next

                        End If

                        g.DrawLine(BasePen, BROKEN_ARROWxSTART, BROKEN_ARROWySTART, BROKEN_ARROWxEND, BROKEN_ARROWyEND)

                    End If

                End If

            End If

            'SHEAR STRESSES
            If IncludeShearB Then

                'Shear First Step
                Dim NormalOffSetSigma1 As Integer = tBase1 * SCL
                ' Shear values tBase1 and tBase2 use the same offset direction and arrow layout as
                ' the normal values, in OrangeRed, so they are drawn across the base like the
                ' normal diagram.
                Dim NormalOffSetSigma2 As Integer = tBase2 * SCL
                BROKEN_ARROWxSTART = XsN - (NormalOffSetSigma1 * Math.Sin(pngS))
                BROKEN_ARROWySTART = YsN + (NormalOffSetSigma1 * Math.Cos(pngS))
                BROKEN_ARROWxEND = XeN - (NormalOffSetSigma2 * Math.Sin(pngS))
                BROKEN_ARROWyEND = YeN + (NormalOffSetSigma2 * Math.Cos(pngS))

                'Normal Second Step
                Dim NME As Integer = Math.Sqrt(((BROKEN_ARROWxEND - BROKEN_ARROWxSTART) ^ 2) + ((BROKEN_ARROWyEND - BROKEN_ARROWySTART) ^ 2))

                If Not tPIXELS <= 1 Then

                    PX_ON_STEP = BROKEN_ARROWxEND - BROKEN_ARROWxSTART
                    STEP_CAPTION = BROKEN_ARROWyEND - BROKEN_ARROWySTART

                    Dim Xs1_STEPDW As Integer
                    Dim Ys1_STEPDW As Integer

                    For I As Integer = 1 To tPIXELS - 1
                        Xs_STEPDW = BROKEN_ARROWxSTART + ((PX_ON_STEP * I) / tPIXELS)
                        Ys_STEPDW = BROKEN_ARROWySTART + ((STEP_CAPTION * I) / tPIXELS)

                        Xs1_STEPDW = XsN + ((STEP_VARIANCEx * I) / tPIXELS)
                        Ys1_STEPDW = YsN + ((STEP_VARIANCEy * I) / tPIXELS)

                        'Sigma NORMAL 1 vector
                        Draw_Arrow_FromTo(g, Xs_STEPDW, Ys_STEPDW, Xs1_STEPDW, Ys1_STEPDW, 0, False, Color.OrangeRed, MyFontT, MyBR)

                    Next

                End If

                'Sigma NORMAL 1
                Draw_Arrow_FromTo(g, BROKEN_ARROWxSTART, BROKEN_ARROWySTART, XsN, YsN, Math.Round(tBase1, 3), ShowValB, Color.OrangeRed, MyFontT, MyBR)

                'Sigma NORMAL 2
                Draw_Arrow_FromTo(g, BROKEN_ARROWxEND, BROKEN_ARROWyEND, XeN, YeN, Math.Round(tBase2, 3), ShowValB, Color.OrangeRed, MyFontT, MyBR)
                ' The pen turns OrangeRed here whether or not water was drawn.
                BasePen.Color = Color.OrangeRed
                g.DrawLine(BasePen, BROKEN_ARROWxSTART, BROKEN_ARROWySTART, BROKEN_ARROWxEND, BROKEN_ARROWyEND)

            End If

            BasePen.Dispose()

        End Sub

        ''' <summary>
        ''' Resizes the five arrays of one side to n + 1 elements each, indexed 0 to n. ReDim
        ''' without Preserve drops the old contents and zero-fills them, so the arrays must be
        ''' refilled after every call.
        ''' </summary>
        Public Sub RedimSideParameters(ByRef LeftSide As Boolean, ByRef n As Integer)
            If LeftSide Then
                ReDim SideL_c(n)
                ReDim SideL_FR(n)
                ReDim SideL_Ko(n)
                ReDim SideL_SVE(n)
                ReDim SideL_Z(n)
            Else
                ReDim SideR_c(n)
                ReDim SideR_FR(n)
                ReDim SideR_Ko(n)
                ReDim SideR_SVE(n)
                ReDim SideR_Z(n)
            End If
        End Sub


    End Class

#End Region 'SLOPE SLICE

End Module
