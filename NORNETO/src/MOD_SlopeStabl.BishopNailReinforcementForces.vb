' Adds limit-equilibrium routines to the sliding-surface class. SetSlices builds the slip surface
' and its slices, and may first switch the active side and wall index.
' ReduceSliceBaseParametersForCombinationFS_RES can then weaken slice strengths by a code factor.
' The placement routines turn facing, reinforcement and nail capacities into slice forces, or into
' resisting moments about the slip center. Slope_Bishop then iterates the factor of safety using
' each slice's SUM_FY plus the external moment fields held on the instance. Those fields and the
' per-reinforcement result arrays are shared state that callers must fill or size before these
' routines read or write them.
Option Strict Off
Option Explicit On
Imports System.Math

Partial Module MOD_SlopeStabl

    Partial Public Class SlidingSurface

        ''' <summary>
        ''' ResetResults zeroes these three moments together. Slope_Bishop adds MexternalLOADS and
        ''' MexternalEQK to the summed driving moment of the slices.
        ''' </summary>
        Public Mexternal As Double
        Public MexternalLOADS As Double
        Public MexternalEQK As Double

        ''' <summary>
        ''' In Slope_Bishop, the vertical-ends moment is divided by the current trial factor on
        ''' every pass. The supports and walls moments are added to the resisting side unfactored.
        ''' </summary>
        Public MexternalVerticalEndsRES As Double
        Public MexternalSupports As Double
        Public MexternalWalls As Double
        ''' <summary>
        ''' Filled only by the final check pass of Slope_Bishop, as the sum of each slice's
        ''' horizontal force residual DELTA_FEx.
        ''' </summary>
        Public SUM_DE As Double

        Public OptionIncludeWaterOnSides As Boolean
        ''' <summary>
        ''' Read by UseSoilMassParameters, whose range test treats PT(0).X as the smallest X on the
        ''' line.
        ''' </summary>
        Public SoilNailMassLine As ModBorings.SurfaceLine

        ''' <summary>
        ''' The four arrays are indexed by reinforcement position m in DS.SoilReinforcements and
        ''' written by MP_PlaceSoilReinforcementsFxFyMXY. Each must hold at least as many entries as
        ''' there are reinforcements.
        ''' </summary>
        Public SoilRForces() As Double
        Public SoilRXint() As Double
        Public SoilRZint() As Double
        Public SoilRIint() As Double

        ''' <summary>
        ''' For each facing that is active and counted in shear capacity at stage MyN, finds where
        ''' it crosses the surface. Each crossing point is assigned to one slice, and the facing's
        ''' VcapX is applied there as a force. The force acts along the negative of that slice's
        ''' base angle. The base angle is read from this instance's Slices and DR_Side, while the
        ''' force goes to S.Slices, so the two agree only when S is this instance.
        ''' </summary>
        Public Sub MP_PlaceSoilNailFacingFxFyMXY(ByRef S As SlidingSurface, ByRef DS As DesignSection, ByRef MyN As Integer,
                                                 ByRef tempUserCode As General_SoilCode, ByRef MySoils() As Soil,
                                                 ByRef MyB As Boring, ByRef SL As SlopeSearch)

            Dim FSrot As Double = 1.0#
            ' Support type 3 applies no facing forces at all.
            If (SL.SUP_Type = 3) Then Exit Sub

            Dim i As Integer, ui As Integer, k As Integer, m As Integer
            Dim A As Integer, ua As Integer, op As Integer, uop As Integer

            Dim Nzp As Integer
            Dim Point() As Dpoint

            Dim IintT As Integer
            Dim Xint As Double
            Dim Zint As Double
            Dim ForceX As Double, NailTMAX As Double

            Dim alpha As Double
            Dim Fn As Double
            Dim Ft As Double
            Dim ForceAtInt As Double
            Dim uma As Integer, u90 As Integer, DRside As Integer
            Dim k90 As Integer

            Try
                'Soil Facings

                uma = DS.SoilNailFacings.GetUpperBound(0)
                For m = 0 To uma
                    If DS.SoilNailFacings(m).IsActive(MyN) = False Then Continue For
                    If DS.SoilNailFacings(m).IncludeInShearCap(MyN) = False Then Continue For

                    Nzp = -1
                    Point = Nothing
                    ' Fills Point with the facing's intersections with S at this stage. Nothing
                    ' means the facing does not cross the surface, so it contributes nothing.
                    DS.SoilNailFacings(m).IncludeInSlidingSurface(S, MyN, Point)
                    If Point Is Nothing Then
                        Continue For
                    End If
                    '-----------------------------------------------
                    If (DR_Side <= 0) Then
                        ' The left-side search scans slices from last to first using the interval
                        ' (Xs1, Xs2]. With slices [0,2] and [2,4], a point at X=2 fails slice 1 (2
                        ' > 2 is false) and lands in slice 0.
                        For op = 0 To (Point.GetUpperBound(0) - 0)
                            uop = S.Slices.GetUpperBound(0)
                            For A = uop To 0 Step -1
                                If Point(op).X <= S.Slices(A).Xs2 And Point(op).X > S.Slices(A).Xs1 Then
                                    k90 = A
                                    alpha = -1.0# * Slices(A).an
                                    ForceAtInt = DS.SoilNailFacings(m).BM_CheckXX(MyN).VcapX
                                    S.Slices(k90).Force_GenerateMomentsForcesToSlices(ForceAtInt,
                                                                                      Point(op).X,
                                                                                      Point(op).Y,
                                                                                      alpha, DR_Side, False)
                                    ' Stops at the first matching slice, so each crossing point
                                    ' loads exactly one slice.
                                    Exit For
                                End If
                            Next A
                        Next op
                    Else
                        'DR_Side=1 -------------------------------------------------------------------------------
                        For op = 0 To (Point.GetUpperBound(0) - 0)
                            uop = S.Slices.GetUpperBound(0)
                            ' The right-side search scans forward. The outer test uses [Xs1, Xs2)
                            ' and the inner test uses (Xs1, Xs2], so only points strictly inside a
                            ' slice are loaded. With slices [0,2] and [2,4], a point at X=2 passes
                            ' neither pair, and no force is applied for it.
                            For A = 0 To uop
                                If Point(op).X < S.Slices(A).Xs2 And Point(op).X >= S.Slices(A).Xs1 Then
                                    If Point(op).X <= S.Slices(A).Xs2 And Point(op).X > S.Slices(A).Xs1 Then
                                        k90 = A
                                        alpha = -1.0# * Slices(A).an
                                        ForceAtInt = DS.SoilNailFacings(m).BM_CheckXX(MyN).VcapX

                                        S.Slices(k90).Force_GenerateMomentsForcesToSlices(ForceAtInt,
                                                                                          Point(op).X, Point(op).Y,
                                                                                          alpha, DR_Side, False)
                                        Exit For
                                    End If
                                End If
                            Next A
                        Next op
                    End If
                Next m
                '-----------------------------------------------
            Catch EX As Exception

            End Try

        End Sub

        ''' <summary>
        ''' Chooses a strength factor F_Slope and divides tan of every friction angle and every
        ''' cohesion on the slices by it, in place. Calling it twice on the same slices compounds
        ''' the reduction. The function assigns no return value.
        ''' </summary>
        Public Function ReduceSliceBaseParametersForCombinationFS_RES(ByRef S() As SlopeSlice, ByRef DS As DesignSection,
                                                                      ByRef MyN As Integer, ByRef tempUserCode As General_SoilCode,
                                                                      ByRef UseSlopeCase As Boolean,
                                                                      ByRef tempLoadCase As General_SoilCode)

            ' If UseSlopeCase is set, the factor comes from tempLoadCase. Otherwise a single code
            ' is read from the global SoilCodes through stage 0's index and case, or from
            ' tempUserCode when multiple codes are used. If none of these applies, the factor
            ' stays 1.
            Dim F_Slope As Double = 1.0#
            If UseSlopeCase = False Then
                If (DS.Stages(0).SoilCode_Use = True And DS.Stages(0).UseMultipleCodes = False) Then
                    F_Slope = SoilCodes(DS.Stages(0).SoilCode_Index).S(DS.Stages(0).SoilCode_Case).F_Slope

                ElseIf (DS.Stages(0).UseMultipleCodes = True) Then
                    F_Slope = tempUserCode.S(0).F_Slope
                End If
            Else
                F_Slope = tempLoadCase.S(0).F_Slope
            End If
            ' Factors below 1 are raised to 1, so strengths are never increased.
            F_Slope = Max(F_Slope, 1.0#)

            If F_Slope = 1.0# Then Exit Function

            Dim I As Integer

            For I = 0 To S.GetUpperBound(0) - 0
                ' Friction angles are in radians, since Tan and Atan work in radians. Example:
                ' F_Slope 1.25 turns 30° (tan 0.577) into Atan(0.462), about 24.8°, and a cohesion
                ' of 20 into 16.
                S(I).FR1 = Atan(Tan(S(I).FR1) / F_Slope)
                S(I).c1 = S(I).c1 / F_Slope
                S(I).FR2 = Atan(Tan(S(I).FR2) / F_Slope)
                S(I).c2 = S(I).c2 / F_Slope
                S(I).FR = Atan(Tan(S(I).FR) / F_Slope)
                S(I).c = S(I).c / F_Slope
            Next I


        End Function

        ''' <summary>
        ''' For each active reinforcement, gets its tension capacity, its crossing point and the
        ''' slice index k90 from CAP_SoilReinf_Tension, and stores them in the SoilR arrays of S. It
        ''' also tracks the per-stage maximum and its location. A positive force is divided by
        ''' spacing and applied to slice k90 at the reinforcement's angle.
        ''' </summary>
        Public Sub MP_PlaceSoilReinforcementsFxFyMXY(ByRef S As SlidingSurface, ByRef DS As DesignSection, ByRef MyN As Integer, ByRef tempUserCode As General_SoilCode,
                                                     ByRef MySoils() As Soil,
                                                     ByRef MyB As Boring, ByRef SL As SlopeSearch)

            Dim FSrot As Double = 1.0#
            If (SL.SUP_Type = 3) Then Exit Sub

            Dim i As Integer, ui As Integer, k As Integer, m As Integer
            Dim A As Integer, ua As Integer, op As Integer, uop As Integer
            Dim k90 As Integer, u90 As Integer

            Dim Nzp As Integer
            Dim Point() As Dpoint

            Dim IintT As Integer
            Dim Xint As Double
            Dim Zint As Double
            Dim ForceX As Double, NailTMAX As Double

            Dim alpha As Double
            Dim Fn As Double
            Dim Ft As Double
            Dim ForceAtInt As Double
            Dim uma As Integer

            Dim DRside As Integer
            Dim ForceY As Double
            Dim Mom As Double
            Try
                '--- Soil Reinforcement 
                uma = DS.SoilReinforcements.GetUpperBound(0)
                For m = 0 To uma
                    ' The per-stage location arrays are sized to the number of stages on first
                    ' use. Later calls keep whatever those arrays already hold.
                    If (DS.SoilReinforcements(m).XintShearMAX Is Nothing = True) Then
                        ReDim DS.SoilReinforcements(m).XintShearMAX(DS.Stages.GetUpperBound(0) - 0)
                        ReDim DS.SoilReinforcements(m).ZintShearMAX(DS.Stages.GetUpperBound(0) - 0)
                        ReDim DS.SoilReinforcements(m).IintShearMAX(DS.Stages.GetUpperBound(0) - 0)
                    End If

                    If DS.SoilReinforcements(m).IsActive(MyN) = False Then Continue For

                    ' Starts at -1 for each reinforcement, so an index from the previous one is
                    ' not reused if the call leaves it unchanged.
                    IintT = -1
                    ForceAtInt = DS.SoilReinforcements(m).CAP_SoilReinf_Tension(MyN, DS.SoilReinforcements(m), S, MyB, ForceY, Mom, DR_Side, DS.MyInfo.UnitSystem, MySoils, tempUserCode, DS, Xint, Zint, k90, u90, IintT)
                    S.SoilRForces(m) = ForceAtInt
                    S.SoilRXint(m) = Xint
                    S.SoilRZint(m) = Zint
                    S.SoilRIint(m) = IintT
                    ' FxMAX is a running maximum over every surface evaluated at stage MyN. The
                    ' values stored here are not scaled by any mobilization factor.
                    DS.SoilReinforcements(m).FxMAX(MyN) = Max(ForceAtInt, DS.SoilReinforcements(m).FxMAX(MyN))
                    If ForceAtInt > 0.0# Then
                        ' Equality holds when this surface set or tied the maximum. Example:
                        ' previous maximum 40 and current 55 gives FxMAX 55, so the location is
                        ' updated. A current value of 30 leaves FxMAX at 40 and the location
                        ' unchanged.
                        If (DS.SoilReinforcements(m).FxMAX(MyN) = ForceAtInt) Then
                            DS.SoilReinforcements(m).XintShearMAX(MyN) = Xint
                            DS.SoilReinforcements(m).ZintShearMAX(MyN) = Zint
                            DS.SoilReinforcements(m).IintShearMAX(MyN) = IintT
                        End If
                        ' The side is recorded for every positive force, not only for the maximum.
                        DS.SoilReinforcements(m).DRside(MyN) = DR_Side
                        ' Converts to force per unit width. Example: 60 with spacing 1.5 gives 40.
                        ForceAtInt = ForceAtInt / DS.SoilReinforcements(m).S
                        alpha = DS.SoilReinforcements(m).Angle * PI / 180.0#

                        ' Slice k90 is the index returned through the capacity call. This line
                        ' relies on that call having set it whenever the force is positive.
                        S.Slices(k90).Force_GenerateMomentsForcesToSlices(ForceAtInt, Xint, Zint, alpha, DR_Side, False)
                    End If

                Next m
                '-----------------------------------------------
            Catch EX As Exception

            End Try

        End Sub

        ''' <summary>
        ''' Returns the index of the first slice whose WallIndex matches, or -1. The function has no
        ''' As clause, so under Option Strict Off the result is an Object.
        ''' </summary>
        Public Function ReturnSliceAtWallIndex(ByRef S() As SlopeSlice, ByRef Windex As Integer)
            Dim I As Integer, ReturnValue As Integer = -1
            For I = 0 To S.GetUpperBound(0) - 0
                If S(I).WallIndex = Windex Then
                    ReturnValue = I
                    Exit For
                End If
            Next I
            Return ReturnValue
        End Function

        Public Function ReturnSliceIndexAtPoint(ByRef S() As SlopeSlice, ByRef X1 As Double, ByRef Z1 As Double) As Integer
            Dim I As Integer, ReturnValue As Integer = -1
            Dim S1 As Integer, S2 As Integer
            S1 = S.GetUpperBound(0)
            ' Points at or beyond the outer ends of the surface return -1 without scanning. The
            ' test reads S(0), so the array must hold at least one slice.
            If X1 <= S(0).Xs1 Or X1 >= S(S1).Xs2 Then Return ReturnValue
            For I = 0 To S.GetUpperBound(0) - 0
                If S(I).PointInSlice(X1, Z1) = True Then
                    ReturnValue = I
                    Exit For
                End If
            Next I
            Return ReturnValue
        End Function
        ''' <summary>
        ''' Collects the head (X, Z) and tip (X2, Z2) of each active nail and sorts them by tip
        ''' elevation, highest first. It then builds L1 from the lowest nail's tip upward, keeping
        ''' only tips that move X in one direction. Nothing is built when fewer than two nails are
        ''' active. The function assigns no return value.
        ''' </summary>
        Public Function GenerateSoilNailMassLine(ByRef L1 As SurfaceLine, ByRef S1() As SoilNail, ByRef MyN As Integer) As Boolean

            Dim NumActive As Integer = -1, i As Integer
            Dim Value1_Xs1() As Double, Value1_Xs2() As Double, Value1_Zs1() As Double, Value1_Zs2() As Double
            Dim ZMax As Double, ZMin As Double
            Dim k As Integer, q As Integer
            Try
                For i = 0 To S1.GetUpperBound(0)
                    If S1(i).IsActive(MyN) = True Then
                        NumActive = NumActive + 1
                        ReDim Preserve Value1_Xs2(NumActive)
                        ReDim Preserve Value1_Zs2(NumActive)
                        ReDim Preserve Value1_Xs1(NumActive)
                        ReDim Preserve Value1_Zs1(NumActive)

                        Value1_Xs1(NumActive) = S1(i).X
                        Value1_Xs2(NumActive) = S1(i).X2
                        Value1_Zs2(NumActive) = S1(i).Z2
                        Value1_Zs1(NumActive) = S1(i).Z
                    End If
                Next i
                If (NumActive < 0) Then Exit Function
                ' ZMax and ZMin are taken from the head X values. ZMax becomes the X of the line's
                ' first point.
                ZMax = Array_FindMax(Value1_Xs1)
                ZMin = Array_FindMin(Value1_Xs1)


                If (NumActive = 0) Then
                ElseIf NumActive > 0 Then
                    ' An exchange sort that orders all four arrays together by descending tip Z.
                    ' Example: tip Z of -3, -8, -5 becomes -3, -5, -8, so the last entry is the
                    ' lowest nail.
                    For i = 0 To NumActive - 1
                        For q = i + 1 To NumActive
                            If Value1_Zs2(i) < Value1_Zs2(q) Then
                                Call SwapValues(Value1_Zs2(i), Value1_Zs2(q))
                                Call SwapValues(Value1_Xs2(i), Value1_Xs2(q))
                                Call SwapValues(Value1_Xs1(i), Value1_Xs1(q))
                                Call SwapValues(Value1_Zs1(i), Value1_Zs1(q))
                            End If
                        Next q
                    Next i
                    ' Chooses the branch from the lowest nail's direction. A head X of 10 with a
                    ' tip X of 4 means the nail runs toward smaller X.
                    If (Value1_Xs1(NumActive) >= Value1_Xs2(NumActive)) Then
                        ReDim Preserve L1.PT(1)
                        L1.PT(0).X = ZMax
                        ' The first point's elevation is halfway between the lowest nail's head Z
                        ' and tip Z.
                        L1.PT(0).Y = Value1_Zs1(NumActive) - 0.5 * (Value1_Zs1(NumActive) - Value1_Zs2(NumActive))
                        L1.PT(1).X = Value1_Xs2(NumActive)
                        L1.PT(1).Y = Value1_Zs2(NumActive)
                        k = 1
                        ' Walks from the second-lowest nail upward and appends a tip only if it
                        ' lies left of the last kept point. X therefore strictly decreases along
                        ' PT. Example: tip X values 4 (lowest), then 6, then 3 keep 4 and 3 and
                        ' drop 6.
                        For i = NumActive - 1 To 0 Step -1
                            If Value1_Xs2(i) < L1.PT(k).X Then
                                k = k + 1
                                ReDim Preserve L1.PT(k)
                                L1.PT(k).X = Value1_Xs2(i)
                                L1.PT(k).Y = Value1_Zs2(i)
                            End If
                        Next i
                        ' Called only in this branch, where X runs downward along PT.
                        Call L1.ReverseIfRequired()

                    Else
                        ' Nails run toward larger X. The first point takes the largest head X at
                        ' the lowest tip's elevation.
                        ReDim Preserve L1.PT(1)
                        L1.PT(0).X = ZMax
                        L1.PT(0).Y = Value1_Zs2(NumActive)
                        L1.PT(1).X = Value1_Xs2(NumActive)
                        L1.PT(1).Y = Value1_Zs2(NumActive)
                        k = 1

                        ' Mirrors the other branch: tips are kept only to the right of the last
                        ' point, so X strictly increases.
                        For i = NumActive - 1 To 0 Step -1
                            If Value1_Xs2(i) > L1.PT(k).X Then
                                k = k + 1
                                ReDim Preserve L1.PT(k)
                                L1.PT(k).X = Value1_Xs2(i)
                                L1.PT(k).Y = Value1_Zs2(i)
                            End If
                        Next i
                    End If
                End If
            Catch EX As Exception

            End Try
        End Function

        ''' <summary>
        ''' Returns True when (MyX, MyZ) lies inside the X span of SoilNailMassLine and at or above
        ''' the line there. It returns False when the line has no points or any step raises an
        ''' error.
        ''' </summary>
        Public Function UseSoilMassParameters(ByRef MyX As Double, ByRef MyZ As Double) As Boolean

            On Error GoTo ErrorHandler
            If (SoilNailMassLine.PT Is Nothing) Then Exit Function
            If MyX >= SoilNailMassLine.PT(0).X And MyX <= SoilNailMassLine.PT(SoilNailMassLine.PT.GetUpperBound(0)).X Then
                Dim Z1 As Double = SoilNailMassLine.Y_Surface(MyX)
                If MyZ >= Z1 Then UseSoilMassParameters = True
            End If

' Also reached by normal fall-through. The function ends with whatever value was set.
ErrorHandler:
        End Function

        ''' <summary>
        ''' Simplified Bishop iteration. Each pass solves every slice's base normal force from its
        ''' vertical balance, using the mobilized strength at the trial factor. It sums resisting
        ''' moment R·(cL + N·tanφ) plus tieback moment against driving moment R·sinα·(SUM_FY +
        ''' UbF·cosα). It adds the external moments and moves halfway toward the new ratio. On
        ''' convergence a final pass computes horizontal residuals and exits. Without convergence,
        ''' FSrotExists is False and the last trial is kept.
        ''' </summary>
        Public Sub Slope_Bishop(ByRef MyN As Integer, ByRef DS As DesignSection,
                                ByRef S As SlidingSurface, ByRef SL As SlopeSearch, ByRef MyB As Boring,
                                ByRef DR_Side As Integer, ByRef SLP As SlopePoint, ByRef y3D1 As Double, ByRef y3D2 As Double,
                                ByRef MyU As Integer, ByRef MySoils() As Soil, ByRef tempUserCode As General_SoilCode)


            Dim L As Integer = S.Slices.GetUpperBound(0)
            Dim I As Integer, k As Integer
            Dim FSrot As Double, FSnew As Double
            Dim Fdrive As Double, MresTotal As Double
            Dim Mw As Double, Mww As Double
            Dim Fw As Double, Ubv As Double
            Dim MextWalls As Double, MresVerticalEnds As Double

            Dim FDriving As Double, FResisting As Double
            Dim MResisting As Double, MDriving As Double

            Dim B() As Double, SUMFY() As Double

            Dim alpha() As Double
            Dim sinA() As Double
            Dim tanFR() As Double

            Dim LV As Double = tempUserCode.S(0).F_LV

            ReDim alpha(L), sinA(L), tanFR(L)

            For k = 0 To L
                '----------BISHOP----------------
                alpha(k) = Cos(S.Slices(k).an)
                sinA(k) = Sin(S.Slices(k).an)

                ' SUM_FY must be current before the loop, because both N and the driving moment
                ' read it.
                S.Slices(k).SetSumFy()
                tanFR(k) = Tan(S.Slices(k).FR)
            Next k
            ' For right-side surfaces the sine is negated, so the driving and normal-force terms
            ' keep their sign for slips toward the other direction.
            If (DR_Side = 1) Then
                For k = 0 To L
                    sinA(k) = -1.0# * sinA(k)
                Next k
            End If

            FSrot = 1.0#
            FSnew = 1.0#


            MextWalls = MexternalWalls
            MresVerticalEnds = MexternalVerticalEndsRES
            ' Vertical end forces set on the end slices, mobilized by the factor at convergence.
            Mw = S.Slices(0).TL
            Mww = S.Slices(L).TR

            If (SL.UseWallShear = True) Then
                Try
                Catch EX As Exception
                End Try
            End If
            ' Set on convergence so that one extra pass runs only the residual check.
            Dim CHECK As Boolean = False

            Dim B_B() As Double, SUMFX_E() As Double, N_E() As Double
            ReDim B_B(L), SUMFX_E(L), N_E(L)

            Dim FresistingB() As Double
            ReDim SUMFY(L), B(L), FresistingB(L)

            Dim FS_FACTOR As Double
            ' The code partial factor, at least 1, multiplies the trial factor wherever strength
            ' is mobilized.
            FS_FACTOR = Max(tempUserCode.S(0).F_Slope, 1.0#)
            ' Runs up to nIter+1 passes. GoTo Line0 re-enters the body without advancing I, so the
            ' check pass does not use up an iteration.
            For I = 0 To SL.nIter
Line0:
                MResisting = 0.0#
                FDriving = 0.0#
                MDriving = 0.0#
                FResisting = 0.0#
                S.SUM_DE = 0.0#
                For k = 0 To L
                    '----------BISHOP----------------
                    'SPECIAL CASE QNO=0
                    B(k) = alpha(k) + tanFR(k) * sinA(k) / (FS_FACTOR * FSrot)
                    ' Example: SUM_FY 100, c 10, L 2, sin 0.5, cos 0.866, tanφ 0.577, with the
                    ' product of factors 1.2. The numerator is 100 − 20·0.5/1.2 ≈ 91.7 and the
                    ' denominator is 0.866 + 0.577·0.5/1.2 ≈ 1.106, so N ≈ 82.9.
                    S.Slices(k).N = (S.Slices(k).SUM_FY - S.Slices(k).c * S.Slices(k).L * sinA(k) / (FS_FACTOR * FSrot)) / (alpha(k) + tanFR(k) * sinA(k) / (FS_FACTOR * FSrot))
                    ' A negative normal force is set to zero, so no base tension enters the
                    ' resistance.
                    S.Slices(k).N = Max(S.Slices(k).N, 0.0#)
                    N_E(k) = S.Slices(k).N
                    SUMFY(k) = S.Slices(k).SUM_FY
                    Fw = S.Slices(k).R * sinA(k) * (S.Slices(k).SUM_FY + S.Slices(k).UbF * alpha(k))
                    ' Unfactored base resistance. tB keeps the mobilized share for the residual
                    ' check.
                    FresistingB(k) = S.Slices(k).c * S.Slices(k).L + S.Slices(k).N * tanFR(k)
                    S.Slices(k).tB = FresistingB(k) / (FS_FACTOR * FSrot)
                    MResisting = MResisting + 0.0# * Ubv + S.Slices(k).R * FresistingB(k) + S.Slices(k).tBtiebacks * alpha(k) * S.Slices(k).R
                    FDriving = FDriving + Fw
                Next k
                ' The check pass computes each slice's horizontal residual. It then exits before
                ' the factor update, leaving the converged factor already stored on S.
                If CHECK = True Then
                    S.SUM_DE = 0.0
                    For k = 0 To L
                        ' DR_Side multiplies the whole bracket, so with DR_Side 0 only FsupX
                        ' remains.
                        S.Slices(k).DELTA_FEx = (S.Slices(k).FEQ_X + S.Slices(k).TL + S.Slices(k).ULF - S.Slices(k).URF - S.Slices(k).TR + DR_Side * S.Slices(k).tB * alpha(k) - DR_Side * (S.Slices(k).UbF + S.Slices(k).N) * sinA(k) + S.Slices(k).QsurX) * DR_Side + S.Slices(k).FsupX
                        S.SUM_DE = S.SUM_DE + S.Slices(k).DELTA_FEx
                    Next k
                    Exit Sub
                End If
                'UPDATE
                Fdrive = FDriving + S.MexternalLOADS + S.MexternalEQK
                ' Only the vertical-ends moment is divided by the trial factor. Supports and walls
                ' enter at full value.
                MresTotal = MResisting + S.MexternalSupports + MextWalls + MresVerticalEnds / FSrot


                Try
                    ' With Double operands, a zero driving moment gives Infinity or NaN here
                    ' rather than an exception.
                    FSnew = MresTotal / Fdrive
                Catch EX As Exception
                End Try
                ' Relative tolerance band. Example: FSrot 1.30 with TOL 0.001 accepts FSnew from
                ' 1.2987 to 1.3013.
                If FSnew >= (FSrot * (1.0# - SL.TOL)) And FSnew <= (FSrot * (1.0# + SL.TOL)) Then
                    'Convergence
                    S.FSrot = FSnew
                    S.FSrotExists = True

                    CHECK = True
                    ' The end thrusts are divided by the accepted trial factor before the check
                    ' pass uses TL and TR.
                    S.Slices(0).TL = Mw / FSrot
                    S.Slices(L).TR = Mww / FSrot
                    FSrot = FSnew
                    GoTo Line0
                End If
                Try
                    ' Halfway damping. Example: trial 1.0 and computed 1.6 give a next trial of
                    ' 1.3.
                    FSnew = FSrot + (FSnew - FSrot) / 2.0#
                Catch EX As Exception
                End Try
                FSrot = FSnew
            Next I

            ' Reached only when no pass fell inside the tolerance band.
            S.FSrotExists = False

            S.FSrot = FSrot
        End Sub

        ''' <summary>
        ''' Returns the end slice's water force on the active side, clamped at zero, times its lever
        ''' arm. The arm is the circle center Y minus that side's water elevation. Example: SLP.Y
        ''' 20, YWL_EL 12 and ULF 50 give 8·50 = 400.
        ''' </summary>
        Public Function Slope_FirstSliceWaterMoment(ByRef SL As SlidingSurface, ByRef SLP As SlopePoint, ByRef DR_SIde As Integer) As Double
            Dim ReturnValue As Double
            Dim I As Integer
            Dim Mw As Double, Ubv As Double
            If (DR_SIde <= 0) Then
                I = 0
                Ubv = SLP.Y - SL.Slices(I).YWL_EL
                Mw = Max(SL.Slices(I).ULF, 0.0#)
            Else
                I = SL.Slices.GetUpperBound(0)
                Ubv = SLP.Y - SL.Slices(I).YWR_EL
                Mw = Max(SL.Slices(I).URF, 0.0#)
            End If


            ReturnValue = Ubv * Mw
            Return ReturnValue

        End Function

        ''' <summary>
        ''' For each active nail, gets the tension capacity and crossing point, scales the tension
        ''' by MOB_FACTOR and records it on S and in the per-stage maximum. Each positive force is
        ''' divided by spacing. Its moment about the circle center is added as an absolute value:
        ''' the horizontal component of tension times the vertical arm, plus the shear component
        ''' times the horizontal arm. NailsAreInteresectedB reports whether any nail carried force.
        ''' </summary>
        Public Function Bishop_PlaceSoilNailFxFyMXY(ByRef S As SlidingSurface, ByRef DS As DesignSection, ByRef MyN As Integer,
                                                    ByRef tempUserCode As General_SoilCode, ByRef MySoils() As Soil,
                                                    ByRef MyB As Boring, ByRef SL As SlopeSearch, ByRef SLP As SlopePoint,
                                                    ByRef MOB_FACTOR As Double, ByRef NailsAreInteresectedB As Boolean) As Double
            NailsAreInteresectedB = False
            Dim C1 As Double

            Dim i As Integer, ui As Integer, k As Integer, m As Integer
            Dim A As Integer, ua As Integer, op As Integer, uop As Integer

            Dim Nzp As Integer
            Dim IintT As Integer

            Dim alpha As Double

            Dim FROFso As Double
            Dim k90 As Integer, u90 As Integer
            Dim SFxy As Double
            Dim AF As Double, AF1 As Double, AF0 As Double
            Dim FD As Double, FRF As Double

            Dim IZ As Integer, YM As Integer
            Dim tr As Double
            Dim fa As Double
            Dim Sv As Double

            Dim Xint As Double, ForceY As Double
            Dim Zint As Double
            Dim Mom As Double
            Dim Fint As Double

            '--- Soil Nails =================================================================
            If DS.SoilNails Is Nothing Then Exit Function
            Dim FS As Double = 1.0#
            '---- Soil Nail Slice Forces
            If (SL.SUP_Type = 3) Then Exit Function

            Try
                Dim alphaRad As Double, Fshear As Double

                ui = DS.SoilNails.GetUpperBound(0)

                For m = 0 To ui
                    ' Per-stage location arrays are sized lazily, as for reinforcements.
                    If DS.SoilNails(m).XintShearMAX Is Nothing = True Then
                        ReDim DS.SoilNails(m).XintShearMAX(DS.Stages.GetUpperBound(0) - 0)
                        ReDim DS.SoilNails(m).ZintShearMAX(DS.Stages.GetUpperBound(0) - 0)
                        ReDim DS.SoilNails(m).IintShearMAX(DS.Stages.GetUpperBound(0) - 0)
                    End If

                    If DS.SoilNails(m).IsActive(MyN) = False Then Continue For

                    IintT = -1
                    Fint = DS.SoilNails(m).CAP_SoilNail_Tension(MyN, DS.SoilNails(m), S, MyB, ModMain.Tiebacks, ForceY, Mom, DR_Side, DS.MyInfo.UnitSystem, MySoils, tempUserCode, DS, Xint, Zint, k90, u90, IintT)

                    ' Unlike the reinforcement routine, the recorded force, the maximum and the
                    ' moment all use the value scaled by MOB_FACTOR.
                    Fint = Fint * MOB_FACTOR
                    S.NailForces(m) = Fint
                    S.NailXint(m) = Xint
                    S.NailZint(m) = Zint
                    S.NailIint(m) = IintT
                    DS.SoilNails(m).FxMAX(MyN) = Max(Fint, DS.SoilNails(m).FxMAX(MyN))
                    If Fint > 0.0# Then
                        NailsAreInteresectedB = True

                        If (DS.SoilNails(m).FxMAX(MyN) = Fint) Then
                            DS.SoilNails(m).XintShearMAX(MyN) = Xint
                            DS.SoilNails(m).ZintShearMAX(MyN) = Zint
                            DS.SoilNails(m).IintShearMAX(MyN) = IintT
                        End If
                        Fint = Fint / DS.SoilNails(m).S
                        alphaRad = DS.SoilNails(m).Angle * PI / 180.0#
                        ' Example: 30 per unit width at 15°, with SLP.Y 25 and Zint 10, gives
                        ' 30·0.966·15 ≈ 434.7.
                        C1 = Fint * Cos(alphaRad) * (SLP.Y - Zint)
                        ' Absolute values make every nail add resistance, whatever side or arm
                        ' sign.
                        Bishop_PlaceSoilNailFxFyMXY = Bishop_PlaceSoilNailFxFyMXY + Abs(C1)

                        ' Shear Capacity
                        If IintT >= 0 And DS.SoilNails(m).IncludeShear = True Then
                            ' Shear is evaluated only when the crossing slice index is known
                            ' (IintT ≥ 0). The capacity call receives the tension per unit width.
                            Fshear = DS.SoilNails(m).CAP_SoilNail_GEO_Shear(MyN, DS.SoilNails(m), Fint, ModMain.Tiebacks, DR_Side, MySoils, tempUserCode, DS.MyInfo, Xint, Zint, IintT, 0.0#, True, True, NailTC, m)
                            Fshear = Fshear * MOB_FACTOR
                            ' NailT and the per-slice maximum T hold the scaled shear before
                            ' division by spacing.
                            NailT(m) = Fshear
                            DS.SoilNails(m).T(IintT, MyN) = Max(Fshear, DS.SoilNails(m).T(IintT, MyN))
                            If Fshear > 0.0# Then
                                Fshear = Fshear / DS.SoilNails(m).S
                                ' Turns the shear direction by +90° for DR_Side 1, by −90° for −1,
                                ' and leaves it unchanged for 0.
                                alphaRad = alphaRad + DR_Side * PI / 2.0#
                                C1 = Fshear * Cos(alphaRad) * (SLP.X - Xint)
                                Bishop_PlaceSoilNailFxFyMXY = Bishop_PlaceSoilNailFxFyMXY + Abs(C1)
                            End If
                        End If
                    End If
                Next m
                '-----------------------------------------------
            Catch EX As Exception

            End Try

        End Function

        ''' <summary>
        ''' Clears only these three moments. The other external moments and SUM_DE keep their
        ''' values.
        ''' </summary>
        Public Sub ResetResults()
            Mexternal = 0.0
            MexternalEQK = 0.0
            MexternalLOADS = 0.0
        End Sub

        ''' <summary>
        ''' Generates the slip-surface points. For sections with a right wall, it may then switch
        ''' the active side and the wall index, updating both the argument and the instance's
        ''' DR_Side. Slices are then built from those points.
        ''' </summary>
        Public Sub SetSlices(ByRef MyN As Integer, ByRef DR_Side As Integer, ByRef DS As DesignSection,
                             ByRef MyB As Boring, ByRef MySoils() As Soil,
                             ByRef SS As SlopeSearch, ByRef SLP As SlopePoint, ByRef R As Double,
                             ByRef Windex As Integer, ByRef tempUserCode As General_SoilCode,
                             ByVal OptionIncludeWaterOnSides As Boolean, ByRef Xground() As Double, ByRef Zground() As Double,
                             ByRef UseCustomLineMode As Boolean, ByRef PwedgeL As Dpoint, ByRef PwedgeR As Dpoint,
                             ByRef AngleAct As Double, ByRef AnglePas As Double, ByRef CustomFailureSurface As SurfaceLine,
                             ByRef UseSlopeCodeB As Boolean, ByRef OptionSetSideStrengths As Boolean, ByRef DIV_SIDE As Double,
                             ByRef OptForceCustomSurface As Boolean)

            Dim Xp() As Double, Zp() As Double, N_SL() As Double
            Dim OC As Integer = 0
            ' Kept so that a side change made inside the loop can be detected.
            Dim oldDR_Side = DR_Side
            Do
                GenerateSlipSurface(MyN, Xp, Zp, N_SL, SS, DS.Stages(MyN), SLP.X, SLP.Y, R, DR_Side, DS.MyWall(Windex), DS, Xground, Zground, tempUserCode, MyB, MySoils, UseCustomLineMode, PwedgeL, PwedgeR, AngleAct, AnglePas, CustomFailureSurface, UseSlopeCodeB, OptForceCustomSurface)

                Dim I As Integer
                ' I + 1 is the last point of the surface.
                I = Xp.GetUpperBound(0) - 1
                If DS.UseRightWall = True Then
                    ' An end point lower than the start point marks a slip toward the left. Wall 1
                    ' is used if the end lies right of it.
                    If Zp(I + 1) < Zp(0) Then
                        DR_Side = -1
                        Me.DR_Side = -1
                        If Xp(I + 1) > DS.MyWall(1).X Then Windex = 1
                    Else
                        ' Otherwise the side becomes 1 only when the end lies right of wall 1 and
                        ' the start lies right of the stage's first right-surface point.
                        If Xp(I + 1) > DS.MyWall(1).X And Xp(0) > DS.Stages(MyN).SurfaceR(0).X Then
                            Windex = 1
                            DR_Side = 1
                            Me.DR_Side = 1
                        End If
                    End If
                End If
                ' OC starts at 0, so a first side change makes it 1. The OC < 1 test then fails,
                ' and GenerateSlipSurface runs once per call.
                If DR_Side <> oldDR_Side Then
                    OC = OC + 1
                    If OC < 1 Then
                        GoTo Line0
                    End If
                End If
                Exit Do
Line0:
            Loop

            ' Slices are built with the possibly updated DR_Side and Windex, and the stage's
            ' earthquake flag.
            SetSlicesFromPoints(MyN, DR_Side, DS, MyB, MySoils, SS, SLP, R, Windex, tempUserCode, OptionIncludeWaterOnSides, Xground, Zground, UseCustomLineMode, CustomFailureSurface, UseSlopeCodeB, OptionSetSideStrengths, DIV_SIDE, OptForceCustomSurface, Xp, Zp, DS.Stages(MyN).EQ_Use)
        End Sub

    End Class


End Module
