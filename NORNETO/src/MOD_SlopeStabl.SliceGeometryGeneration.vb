' Builds the slices of a trial sliding surface, answers elevation queries on that surface and
' assembles the ground profile polyline it is cut from. SetSlicesFromPoints turns boundary points
' into SlopeSlice objects, makes neighbouring slices agree on their shared side, then adds tension
' crack, weight, lever arm and earthquake values. GenerateSlidingSurface first builds an extended
' ground profile with SetGroundSurfaceArray, has GenerateSlipSurface produce the points and
' creates bare slices from them. SetOutOfPlane3Dlimits widens a Y range from footings, buildings
' and surcharges into YlimMIN and YlimMax. The two Y_SlidingSurface functions interpolate base or
' top elevation within the slice span.
Option Strict Off
Option Explicit On

Imports System.Math
Imports NORNETO.ModMain
Imports NORNETO.ModBorings
Imports NORNETO.MODsoils
Imports NORNETO.MODstages

Partial Module MOD_SlopeStabl

    Partial Public Class SlidingSurface

        ''' <summary>
        ''' Lower and upper out-of-plane Y limits; in this class they are written only at the end of
        ''' SetOutOfPlane3Dlimits.
        ''' </summary>
        Public YlimMIN As Double
        Public YlimMax As Double

        'OPTIONS

        Public Zcrack As Double     'HEIGHT OF TENSION CRACK FLUID EXTENT INCASE OF LIMITED DEPTH

        '***************************************************************************************************
        '***************************************************************************************************
        '******* SET SLICES FOR LINE SEARCH ROUTINES
        '***************************************************************************************************
        '***************************************************************************************************
        Public Sub SetSlicesFromPoints(ByRef MyN As Integer, ByRef DR_Side As Integer, ByRef DS As DesignSection, ByRef MyB As Boring, ByRef MySoils() As Soil, ByRef SS As SlopeSearch,
                                      ByRef SLP As SlopePoint, ByRef R As Double, ByRef Windex As Integer, ByRef tempUserCode As General_SoilCode, ByVal OptionIncludeWaterOnSides As Boolean,
                                      ByRef Xground() As Double, ByRef Zground() As Double, ByRef UseCustomLineMode As Boolean,
                                      ByRef CustomFailureSurface As ModBorings.SurfaceLine, ByRef UseSlopeCodeB As Boolean, ByRef OptionSetSideStrengths As Boolean,
                                      ByRef DIV_SIDE As Double, ByRef OptForceCustomSurface As Boolean, ByRef Xs() As Double, ByRef Ys() As Double,
                                      ByRef OptUseEQK As Boolean)


            Dim I As Integer

            ' Points and slices differ by one, so Xs(0 To 4) holds five points, four slices and
            ' MyNL = 3; Ys is read at I + 1 and needs at least the same upper bound.
            Dim MyNL As Integer = Xs.GetUpperBound(0) - 1 'IndexOf Last Slide
            ReDim Slices(0 To MyNL) 'Number of slices= MyNl + 1

            '************************************************************************************
            '   GENERATE SLICES CHARACTERISTICS
            '************************************************************************************

            Dim tempsoillayers As String

            ' The last slice is built after this loop because it gets a True third flag and its
            ' own water rule.
            For I = 0 To MyNL - 1 'GENERATE FROM FIRST SLIDE TO SLIDE NL-1 FROM LEFT TO RIGHT BORDER

                Dim WaterInCurrentSlice As Boolean = False

                Slices(I) = New SlopeSlice(I, Xs(I), Xs(I + 1), Ys(I), Ys(I + 1), DS, MyN) 'Create new slice object
                Slices(I).DR_Side = DR_Side 'Identify if Slice is left or right of failure axis

                ' Only the first slice on side 1 is flagged as holding water here; on side -1 the
                ' flag goes to the last slice instead.
                If I = 0 And DR_Side = 1 Then WaterInCurrentSlice = True
                Slices(I).SetSliceParameters(DS, MyB, MyN, MySoils, tempUserCode, DR_Side, tempsoillayers, True, True, False, OptionIncludeWaterOnSides,
                                             UseCustomLineMode, UseSlopeCodeB, Me, Xground, Zground, WaterInCurrentSlice, OptionSetSideStrengths, DIV_SIDE)

            Next

            '------------LAST SLIDE ITERATION
            I = MyNL

            Slices(I) = New SlopeSlice(I, Xs(I), Xs(I + 1), Ys(I), Ys(I + 1), DS, MyN) 'Create new slice object
            Slices(I).DR_Side = DR_Side
            Dim WaterInCurrentSlice1 As Boolean = False
            If DR_Side = -1 Then WaterInCurrentSlice1 = True

            Slices(I).SetSliceParameters(DS, MyB, MyN, MySoils, tempUserCode, DR_Side, tempsoillayers, True, True, True, OptionIncludeWaterOnSides,
                                         UseCustomLineMode, UseSlopeCodeB, Me, Xground, Zground, WaterInCurrentSlice1, OptionSetSideStrengths, DIV_SIDE)


            ' Second pass so both slices on a shared boundary see the same friction, cohesion,
            ' pore pressures, water levels and stresses: slice I's right-side values are
            ' overwritten with slice I+1's left-side values. Slices with a WallIndex of 0 or more
            ' keep their own right side, and the last slice has no neighbour so it is not visited.
            For I = 0 To MyNL - 1
                If Slices(I).WallIndex < 0 Then
                    Slices(I).FR2 = Slices(I + 1).FR1
                    Slices(I).c2 = Slices(I + 1).c1
                    Slices(I).URF = Slices(I + 1).ULF

                    Slices(I).YWR_EL = Slices(I + 1).YWL_EL
                    Slices(I).Yur = Slices(I + 1).Yul

                    Slices(I).utR = Slices(I + 1).utL
                    Slices(I).ubR = Slices(I + 1).ubL
                    Slices(I).svtR = Slices(I + 1).svtL
                    Slices(I).sveR = Slices(I + 1).sveL

                    ' When the top or base elevation at the shared edge does not match, the slice
                    ' parameters are computed again with the first two flags False, the third True
                    ' and no water flag.
                    If Slices(I).ZT2 <> Slices(I + 1).ZT1 Or Slices(I).Zs2 <> Slices(I + 1).Zs1 Then
                        Slices(I).SetSliceParameters(DS, MyB, MyN, MySoils, tempUserCode, DR_Side, tempsoillayers, False, False, True, OptionIncludeWaterOnSides, UseCustomLineMode, UseSlopeCodeB, Me, Xground, Zground, False, OptionSetSideStrengths, DIV_SIDE)
                    End If

                    ' Side parameters pass from the right neighbour to this slice only when side
                    ' strengths are requested.
                    If OptionSetSideStrengths Then Slices(I).PassSideParameters(Slices(I + 1), Slices(I), False)
                End If

            Next

            '------TENSION CRACK PARAMETERS

            If SS.UseTensionCrack Then
                ' A water-filled crack sits at the first slice when DR_Side is 0 or negative and
                ' at the last slice otherwise, with direction -1 or 1 to match; only the first
                ' water entry of the section is used.
                If SS.Crack_FillWithWater Then
                    If DR_Side <= 0 Then
                        Slices(0).SetTensionSlice(-1, True, DS.Water(0), DS.ProjectInfo)
                    Else
                        Slices(MyNL).SetTensionSlice(1, True, DS.Water(0), DS.ProjectInfo)
                    End If
                End If

                ' Crack depth is the top minus the base at the chosen slice's left edge, e.g. ZT1
                ' = 10 and Zs1 = 7 give Zcrack = 3. Without a tension crack the field keeps
                ' whatever value it had before.
                Zcrack = 0
                If DR_Side <= 0 Then
                    Zcrack = (Slices(0).ZT1 - Slices(0).Zs1)
                Else
                    Zcrack = (Slices(Slices.GetUpperBound(0)).ZT1 - Slices(Slices.GetUpperBound(0)).Zs1)
                End If
            End If


            '------MID HEIGHT PARAMETERS

            Dim Xlast As Double = 0

            ' Weight and averages must be done before the earthquake block below, which reads Wn.
            For I = 0 To MyNL
                Slices(I).CalculateWeightAndAverageParameters(Slices(I))
                Slices(I).SetRadius(SLP.X, SLP.Y)


                Xlast = (Slices(I).Xs1 + Slices(I).Xs2) * 0.5
                ' Narm is positive when the slice midpoint lies left of the rotation center: Xs1 =
                ' 4, Xs2 = 6 and SLP.X = 10 give a midpoint of 5 and Narm = 5.
                Slices(I).Narm = SLP.X - Xlast  ' (N is horizontal distance to from force vector to center of rotation)

            Next

            '-----EQ2--
            If OptUseEQK = True Then
                ' Filled only in the UseSlopeCodeB branch, which takes its earthquake factor from
                ' ReturnSlopeCodeCase instead of the passed code.
                Dim tempUseUserEQ As General_SoilCode

                ' Both branches set the same four values and differ only in where F_EQ comes from.
                ' Horizontal terms carry the sign of -DR_Side: EQ_ax = 0.1, F_EQ = 1, Wn = 200 and
                ' DR_Side = 1 give Ax = -0.1 and FEQ_X = -20, while FEQ_Y = Wn * EQ_ay * F_EQ
                ' keeps the sign of EQ_ay.
                If UseSlopeCodeB = False Then
                    For I = 0 To MyNL
                        Slices(I).Ax = (-DR_Side) * DS.Stages(MyN).EQ_ax * tempUserCode.S(0).F_EQ 'ACELERATIONS IN GRAVITY
                        Slices(I).Az = (DS.Stages(MyN).EQ_ay) * tempUserCode.S(0).F_EQ

                        Slices(I).FEQ_Y = Slices(I).Wn * (DS.Stages(MyN).EQ_ay) * tempUserCode.S(0).F_EQ
                        Slices(I).FEQ_X = (-1 * Slices(I).Wn * DS.Stages(MyN).EQ_ax * DR_Side) * tempUserCode.S(0).F_EQ
                    Next
                Else
                    ReDim tempUseUserEQ.S(0)
                    tempUseUserEQ.S(0) = ReturnSlopeCodeCase(MyN, tempUserCode, 0, DS, SS, True)

                    For I = 0 To MyNL
                        Slices(I).Ax = (-DR_Side) * DS.Stages(MyN).EQ_ax * tempUseUserEQ.S(0).F_EQ 'ACELERATIONS IN GRAVITY
                        Slices(I).Az = (DS.Stages(MyN).EQ_ay) * tempUseUserEQ.S(0).F_EQ

                        Slices(I).FEQ_Y = Slices(I).Wn * (DS.Stages(MyN).EQ_ay) * tempUseUserEQ.S(0).F_EQ
                        Slices(I).FEQ_X = (-1 * Slices(I).Wn * DS.Stages(MyN).EQ_ax * DR_Side) * tempUseUserEQ.S(0).F_EQ
                    Next

                End If
            End If

            '------END OF PARAMETERS SETTINGS----
        End Sub


        '***************************************************************************************************
        '***************************************************************************************************
        '******* GENERATE SLOPE SLIDING SURFACE
        '***************************************************************************************************
        '***************************************************************************************************
        Public Sub GenerateSlidingSurface(ByRef MyN As Integer, ByRef DR_Side As Integer, ByRef DS As DesignSection, ByRef SS As SlopeSearch, ByRef Xc As Double, ByRef Zc As Double, ByRef R As Double, ByRef Windex As Integer, ByRef UseSlopeCodeB As Boolean)

            Dim Xs() As Double
            Dim Zs() As Double
            Dim MyIndex() As Double

            Dim Xground() As Double
            Dim Zground() As Double

            '   REM ** MODEL OF SLOPE LINE CENTER
            Dim SLC As SlopePoint

            Dim A_act As Double
            Dim A_pas As Double

            ' Surface line object handed to GenerateSlipSurface along with the search's BL_PT1 and
            ' BL_PT2 points.
            Dim myBL As New SurfaceLine

            '  /******** TRANSFER FAILURE SURFACE CLASS ANGLES TO SLOPE SURFACE CENTER
            A_act = SS.A_act
            A_pas = SS.A_pas

            SLC.X = Xc
            SLC.Y = Zc

            Dim II As Integer
            Dim MyNL As Integer

            ' The ground profile includes the far extension points, so the slip surface generator
            ' can intersect ground beyond the project limits.
            SetGroundSurfaceArray(MyN, DS, Xground, Zground, True)

            ' Xs and Zs come back as the boundary points of the surface; the first soil code, the
            ' section's boring and the wall at Windex feed the generator.
            GenerateSlipSurface(MyN, Xs, Zs, MyIndex, SS, DS.Stages(MyN), SLC.X, SLC.Y _
                            , R, DR_Side, DS.MyWall(Windex), DS, Xground, Zground, _
                            MOD_SoilCodes.SoilCodes(0), ModBorings.Borings(DS.BoringIndex), MODsoils.Soils, DS.UseCustomLineMode, _
                            SS.BL_PT1, SS.BL_PT2, A_act, A_pas, myBL, UseSlopeCodeB, False)

            'TRANSFER RESULTS TO SLICES
            MyNL = Xs.GetUpperBound(0) - 1
            ' Slices here get only geometry from the constructor; no soil, water or weight
            ' parameters are set.
            ReDim Slices(0 To MyNL)

            For II = 0 To MyNL
                Slices(II) = New SlopeSlice(II, Xs(II), Xs(II + 1), Zs(II), Zs(II + 1), DS, MyN)
            Next

            ' The top at the outer edges is pinned to the base elevation, so the slice strip
            ' closes to zero height at both ends.
            Slices(0).ZT1 = Slices(0).Zs1
            Slices(MyNL).ZT2 = Slices(MyNL).Zs2
        End Sub


        '***************************************************************************************************
        '***************************************************************************************************
        '******* SUBROUTINES FOR DETERMINATION OF SLIDING SURFACE FOR OUT OF PLANE BEHAVIOR
        '***************************************************************************************************
        '***************************************************************************************************

        Public Sub SetOutOfPlane3Dlimits(ByRef MyN As Integer, ByRef MyW As Wall, ByRef DS As DesignSection, ByVal SL As SlopeSearch)

            Dim YLIM1 As Double
            Dim YLIM2 As Double
            Dim YLIM1_Bd As Double
            Dim YLIM2_Bd As Double
            Dim IBLD As Integer

            ' If the footing search throws, the range falls back to the wall's Y plus and minus
            ' half of S, e.g. Y = 20 and S = 4 give 18 to 22.
            Try
                Find_Ylimits_Footings(MyN, MyW, DS.Supports, Footings, YLIM1, YLIM2, SL)
            Catch exception As Exception
                YLIM1 = MyW.Y - MyW.S / 2
                YLIM2 = MyW.Y + MyW.S / 2
            End Try

            'BUILDINGS
            Try
                ' GetUpperBound raises an exception when the Buildings array is not allocated, and
                ' the outer Catch then skips the whole building step; the same pattern guards the
                ' surcharge steps below.
                Dim MyNV As Integer = Buildings.GetUpperBound(0)

                Try 'CAN RESULTS AT BUILDING FOUNDATIONS BE INCLUDED IN THE SLUMP ANALYSIS. UNABLE TO DETERMINE YLIMITS. SKIP
                    For IBLD = 0 To Buildings.GetUpperBound(0)
                        ' Only buildings active at stage MyN count. Each building's own limits
                        ' widen the range through Min and Max, and a building whose search throws
                        ' is skipped without affecting the others.
                        If Buildings(IBLD).IsActive(MyN) = True Then
                            Try
                                Find_Ylimits_BuildingFootings(MyN, MyW, DS.Supports, Buildings(IBLD).Foot, YLIM1_Bd, YLIM2_Bd, SL, True)
                                YLIM1 = Min(YLIM1, YLIM1_Bd)
                                YLIM2 = Max(YLIM2, YLIM2_Bd)
                            Catch exception As Exception
                                'Failure state for only building footings being not considered.
                            End Try
                        End If
                    Next

                Catch exception As Exception
                End Try

            Catch exception As Exception
            End Try

            'POINT LOADS
            Try
                Dim MyNP As Integer = MOD_Surcharges.PointLoads.GetUpperBound(0)
                ' Unlike buildings, point loads, vehicles and area surcharges receive YLIM1 and
                ' YLIM2 directly rather than separate variables combined with Min and Max.
                Find_Ylimits_PointLoads(MyN, MyW, DS.Supports, MOD_Surcharges.PointLoads, YLIM1, YLIM2, SL)
            Catch exception As Exception
            End Try

            'VEHICLE LOADS
            Try
                Dim MyNV As Integer = MOD_Surcharges.Vehicles.GetUpperBound(0)

                'find vehicles in plane sliding surface
                Find_Ylimits_VehicleLoads(MyN, MyW, DS.Supports, MOD_Surcharges.Vehicles, YLIM1, YLIM2, SL)
            Catch exception As Exception
            End Try

            'AREA UNIFORM LOADS
            Try
                Dim MyNP As Integer = MOD_Surcharges.UniformAreaSurcharges.GetUpperBound(0)
                Find_Ylimits_UniformAreaSurcharges(MyN, MyW, DS.Supports, MOD_Surcharges.UniformAreaSurcharges, YLIM1, YLIM2, SL)
            Catch exception As Exception
            End Try

            ' Results from all sources are stored only here, after every step has run or been
            ' skipped.
            YlimMIN = YLIM1
            YlimMax = YLIM2
        End Sub

        '***************************************************************************************************
        '***************************************************************************************************
        '******* SLOPE SLIDING SURFACE AT BASE
        '***************************************************************************************************
        '***************************************************************************************************

        Public Function Y_SlidingSurfaceBase(ByRef S As SlidingSurface, ByRef x As Double, ByRef y As Double) As Boolean

            Dim I As Integer
            Dim N As Integer
            Dim dZ As Double
            Dim dX As Double
            Dim A As Double
            Dim Y_SS As Double

            ' The result reports whether x lies within the slice span, and y is always written,
            ' holding 0 when x is out of range.
            Y_SlidingSurfaceBase = False

            N = S.Slices.GetUpperBound(0)
            dX = S.Slices(0).Xs1
            ' dX holds the first slice's left x and A the last slice's right x; the test below
            ' accepts either order of the two ends.
            A = S.Slices(N).Xs2

            'REM --- 29 SEPTEMBER 2008 CHANGE---- REMOVE GREATER THAN CHECK FOR LAST SLICE VS LEFT CHECK FOR FIRST SLICE
            If dX <= A Then
                If dX <= x And x <= A Then GoTo JMP_ExistsFunction2
            Else
                If A <= x And x <= dX Then GoTo JMP_ExistsFunction2
            End If
            GoTo JMP_Exits2
JMP_ExistsFunction2:
            ' True is set here from the first slice's left base elevation even before any slice is
            ' matched.
            If S.Slices(0).Zs1 <> 0 Then Y_SlidingSurfaceBase = True

            For I = 0 To N
                ' Slices are scanned from the first, so an x on a shared boundary takes the
                ' earlier slice.
                If x >= S.Slices(I).Xs1 And x <= S.Slices(I).Xs2 Then
                    dZ = (S.Slices(I).Zs2 - S.Slices(I).Zs1) / S.Slices(I).DX
                    ' Linear interpolation along the slice base: Xs1 = 2, Zs1 = 10, Zs2 = 6 and DX
                    ' = 4 give dZ = -1, so x = 3 returns 9.
                    Y_SS = S.Slices(I).Zs1 + dZ * (x - S.Slices(I).Xs1)
                    Y_SlidingSurfaceBase = True
                    Exit For
                End If
            Next I

JMP_Exits2:
            ' Both the in-range and out-of-range paths reach this assignment.
            y = Y_SS
        End Function

        '***************************************************************************************************
        '***************************************************************************************************
        '******* SLOPE SLIDING SURFACE AT TOP
        '***************************************************************************************************
        '***************************************************************************************************
        Public Function Y_SlidingSurfaceTop(ByRef S As SlidingSurface, ByRef x As Double, ByRef y As Double) As Boolean

            Dim I As Integer
            Dim N As Integer
            Dim dZ As Double
            Dim dX As Double
            Dim A As Double
            Dim Y_SS As Double
            ' Works like Y_SlidingSurfaceBase but interpolates the slice tops ZT1 and ZT2 instead
            ' of the base; the range check still uses the base x coordinates.
            Y_SlidingSurfaceTop = False

            '  Check bounding points
            N = S.Slices.GetUpperBound(0)
            dX = S.Slices(0).Xs1
            A = S.Slices(N).Xs2

            'REM --- 29 SEPTEMBER 2008 CHANGE---- REMOVE GREATER THAN CHECK FOR LAST SLICE VS LEFT CHECK FOR FIRST SLICE
            If dX <= A Then
                If dX <= x And x <= A Then GoTo JMP_ExistsFunction3
            Else
                If A <= x And x <= dX Then GoTo JMP_ExistsFunction3
            End If
            GoTo JMP_Exits3
JMP_ExistsFunction3:
            If S.Slices(0).Zs1 <> 0 Then Y_SlidingSurfaceTop = True

            For I = 0 To N
                If x >= S.Slices(I).Xs1 And x <= S.Slices(I).Xs2 Then
                    ' Same interpolation as the base version: ZT1 = 12, ZT2 = 8 and DX = 4 give a
                    ' slope of -1 per unit x.
                    dZ = (S.Slices(I).ZT2 - S.Slices(I).ZT1) / S.Slices(I).DX
                    Y_SS = S.Slices(I).ZT1 + dZ * (x - S.Slices(I).Xs1)
                    Y_SlidingSurfaceTop = True
                    Exit For
                End If
            Next I

JMP_Exits3:
            y = Y_SS
        End Function

        ''' <summary>
        ''' The ground polyline runs from left to right: an optional far-left point, the land
        ''' surface, wall top points, the river surface, the right wall surface when one is used,
        ''' and an optional far-right point. Xg and Zg are reallocated and grown here, so earlier
        ''' contents are lost.
        ''' </summary>
        Public Function SetGroundSurfaceArray(ByRef MyN As Integer, ByRef DS As DesignSection, ByRef Xg() As Double, ByRef Zg() As Double, ByRef OptionIncludeBeyondLimits As Boolean)

            Dim nL As Integer 'NUMBER OF SURFACE POINTS ON LAND SIDE
            Dim nR As Integer 'NUMBER OF SURFACE POINTS ON RIVER SIDE
            Dim nREXT As Integer 'VARIABLE FOR ADDITIONAL POINTS IN CASE
            Dim I As Integer
            Dim II As Integer
            Dim MyPT As Integer
            Dim MyNRw As Integer ' number of right side wall points
            Dim MyPTRW As Integer


            nL = DS.Stages(MyN).SurfaceL.GetUpperBound(0)
            nR = DS.Stages(MyN).SurfaceR.GetUpperBound(0)

            '---CREATE EXTENDED GROUND SLOPE
            If OptionIncludeBeyondLimits = True Then
                ' One leading slot is kept free for the far-left point when extensions are
                ' requested.
                nREXT = 1
            Else
                nREXT = 0 + 0
            End If

            ReDim Xg(0 To nL + nREXT)
            ReDim Zg(0 To nL + nREXT)

            'CONFIGURE LEFT POINTS ABOVE THE CREST FOR THE MIN SURFACE

            If OptionIncludeBeyondLimits Then
                ' The extension lies 50 project widths beyond the left limit at the first land
                ' point's elevation; with Left = 0 and Right = 100 it sits at x = -5000.
                Xg(0) = DS.ProjectInfo.Left - 50 * (DS.ProjectInfo.Right - DS.ProjectInfo.Left) 'add in additional point
                Zg(0) = DS.Stages(MyN).SurfaceL(0).Y
            End If


            For I = nREXT To nL + nREXT
                MyPT = I - nREXT

                Xg(I) = DS.Stages(MyN).SurfaceL(MyPT).X
                Zg(I) = DS.Stages(MyN).SurfaceL(MyPT).Y
            Next I


            II = nL + nREXT ' last index

            ' Wall type 7 adds no wall top points to the profile.
            If DS.MyWall(0).WallType <> 7 Then

                '  IF TOP OF WALL IS HIGHER TH THAN GROUND SEGMENT POINT THEN ADD IN POINT
                If DS.MyWall(0).Top > Zg(II) Then
                    II += 1

                    ReDim Preserve Xg(0 To II)
                    ReDim Preserve Zg(0 To II)

                    Xg(II) = DS.MyWall(0).X
                    Zg(II) = DS.MyWall(0).Top
                End If

                '  IF TOP OF WALL IS HIGHER TH THAN GROUND SEGMENT POINT THEN ADD IN POINT
                If DS.MyWall(0).Top > DS.Stages(MyN).SurfaceR(0).Y Then
                    II += 1

                    ReDim Preserve Xg(0 To II)
                    ReDim Preserve Zg(0 To II)

                    Xg(II) = DS.Stages(MyN).SurfaceR(0).X
                    Zg(II) = DS.MyWall(0).Top
                End If
            End If

            '******RIVER SIDE ABOVE CREST

            nREXT = II + 1
            ' nREXT now marks the first free index, and the river points are appended from there.
            II = II + (1 + nR)

            ReDim Preserve Xg(0 To II)
            ReDim Preserve Zg(0 To II)


            For I = 0 To nR
                MyPT = nREXT + I

                Xg(MyPT) = DS.Stages(MyN).SurfaceR(I).X
                Zg(MyPT) = DS.Stages(MyN).SurfaceR(I).Y
            Next I


            If DS.UseRightWall = True Then

                ' The right wall's outer surface comes from the separate StagesR stage list.
                MyNRw = DS.StagesR(MyN).SurfaceR.GetUpperBound(0)
                If DS.MyWall(1).WallType <> 7 Then

                    '  IF TOP OF WALL IS HIGHER TH THAN GROUND SEGMENT POINT THEN ADD IN POINT
                    If DS.MyWall(1).Top > DS.Stages(MyN).SurfaceR(nR).Y Then
                        II += 1

                        ReDim Preserve Xg(0 To II)
                        ReDim Preserve Zg(0 To II)

                        ' The added point reuses the previous x, which gives a vertical step up
                        ' from the last river point to the right wall top.
                        Xg(II) = Xg(II - 1)
                        Zg(II) = DS.MyWall(1).Top
                    End If

                    '  IF TOP OF WALL IS HIGHER TH THAN GROUND SEGMENT POINT THEN ADD IN POINT
                    If DS.MyWall(1).Top > DS.StagesR(MyN).SurfaceR(0).Y Then
                        II += 1

                        ReDim Preserve Xg(0 To II)
                        ReDim Preserve Zg(0 To II)

                        Xg(II) = DS.StagesR(MyN).SurfaceR(0).X
                        Zg(II) = DS.MyWall(1).Top
                    End If
                End If


                nREXT = II + 1
                ' The right wall surface points are appended after any right wall top points.
                II = II + (1 + MyNRw)

                ReDim Preserve Xg(0 To II)
                ReDim Preserve Zg(0 To II)

                For I = 0 To MyNRw
                    MyPTRW = nREXT + I

                    Xg(MyPTRW) = DS.StagesR(MyN).SurfaceR(I).X
                    Zg(MyPTRW) = DS.StagesR(MyN).SurfaceR(I).Y
                Next I
            End If

            If OptionIncludeBeyondLimits = True Then
                II += 1

                ReDim Preserve Xg(0 To II)
                ReDim Preserve Zg(0 To II)

                I = II

                ' The far-right point lies 50 project widths past the right limit at the elevation
                ' of the last profile point, e.g. Left = 0 and Right = 100 give x = 5100.
                Xg(I) = DS.ProjectInfo.Right + 50 * (DS.ProjectInfo.Right - DS.ProjectInfo.Left)
                Zg(I) = Zg(I - 1)
            End If
        End Function

        '***************************************************************************************************
        '***************************************************************************************************
        '******* SLOPE SLIDING HEAPING GROUND COORDINATES
        '***************************************************************************************************
        '***************************************************************************************************

        Public Function SetGroundSurfaceArrayStage(ByRef MyN As Integer, ByRef ST As Stage, ByRef MyW As Wall, ByRef Xg() As Double, ByRef Zg() As Double, ByRef OptionIncludeBeyondLimits As Boolean, ByRef MyI As MODprojectInfo.ProjectInformation)

            Dim nL As Integer 'NUMBER OF SURFACE POINTS ON LAND SIDE
            Dim nR As Integer 'NUMBER OF SURFACE POINTS ON RIVER SIDE
            Dim nREXT As Integer 'VARIABLE FOR ADDITIONAL POINTS IN CASE
            Dim I As Integer
            Dim II As Integer
            Dim MyPT As Integer

            ' Same profile as SetGroundSurfaceArray but built from one given stage, wall and
            ' project bounds, with no right wall section.
            nL = ST.SurfaceL.GetUpperBound(0)
            nR = ST.SurfaceR.GetUpperBound(0)

            '---CREATE EXTENDED GROUND SLOPE
            If OptionIncludeBeyondLimits = True Then
                nREXT = 1
            Else
                nREXT = 0 + 0
            End If

            ReDim Xg(0 To nL + nREXT)
            ReDim Zg(0 To nL + nREXT)

            'CONFIGURE LEFT POINTS ABOVE THE CREST FOR THE MIN SURFACE

            If OptionIncludeBeyondLimits Then
                ' The far-left point lies 50 project widths left of MyI.Left and takes the
                ' elevation of the first land point.
                Xg(0) = MyI.Left - 50 * (MyI.Right - MyI.Left) 'add in additional point
                Zg(0) = ST.SurfaceL(0).Y
            End If

            For I = nREXT To nL + nREXT
                MyPT = I - nREXT

                Xg(I) = ST.SurfaceL(MyPT).X
                Zg(I) = ST.SurfaceL(MyPT).Y
            Next I


            II = nL + nREXT

            ' Wall type 7 skips the wall top points; otherwise up to two are added, as in
            ' SetGroundSurfaceArray.
            If MyW.WallType <> 7 Then
                If MyW.Top > Zg(II) Then
                    II += 1

                    ReDim Preserve Xg(0 To II)
                    ReDim Preserve Zg(0 To II)

                    Xg(II) = MyW.X
                    Zg(II) = MyW.Top
                End If

                '  IF TOP OF WALL IS HIGHER TH THAN GROUND SEGMENT POINT THEN ADD IN POINT
                If MyW.Top > ST.SurfaceR(0).Y Then
                    II += 1

                    ReDim Preserve Xg(0 To II)
                    ReDim Preserve Zg(0 To II)

                    Xg(II) = ST.SurfaceR(0).X
                    Zg(II) = MyW.Top
                End If
            End If

            '******RIVER SIDE ABOVE CREST

            nREXT = II + 1
            ' The river points are appended starting one index past the last land or wall point.
            II = II + (1 + nR)

            ReDim Preserve Xg(0 To II)
            ReDim Preserve Zg(0 To II)


            For I = 0 To nR
                MyPT = nREXT + I

                Xg(MyPT) = ST.SurfaceR(I).X
                Zg(MyPT) = ST.SurfaceR(I).Y
            Next I

            If OptionIncludeBeyondLimits = True Then
                II += 1

                ReDim Preserve Xg(0 To II)
                ReDim Preserve Zg(0 To II)

                I = II

                ' The far-right point repeats the last point's elevation so the profile stays
                ' level beyond the right limit.
                Xg(I) = MyI.Right + 50 * (MyI.Right - MyI.Left)
                Zg(I) = Zg(I - 1)

            End If
        End Function

    End Class

End Module
