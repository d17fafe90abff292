' Works out, stage by stage, the excavation, backfill, rock and haul quantities and their costs,
' and the dewatering wells, pumps and their costs, for ground profiles on the left and right of a
' wall. Calc_Exc_COST asks Calc_Exc_Quantities for cross-section areas between a reference stage's
' ground profiles and the current stage's. A_Rock and A_SEGMENT measure the rock part of those
' areas, and Calc_Exc_COST then scales, converts and prices the results. Calculate_DewateringCosts
' compares groundwater levels between stages to size wells and pumps. Both write into a StageCost
' and build cumulative totals from the Cost_S of stages already stored in ST, so earlier stages
' must be computed first.
Partial Module MOD_COST
    ''' <summary>
    ''' Fills STC for stage MyN measured against stage REF_N. Areas from Calc_Exc_Quantities go
    ''' through bulking, per-length scaling and unit conversion before being priced. The cumulative
    ''' "T" fields add onto ST(REF_N).Cost_S, so the reference stage must already hold its results.
    ''' </summary>
    Public Sub Calc_Exc_COST(ByVal Minst As Double, ByVal Mmat As Double, ByVal MyN As Integer, ByVal REF_N As Integer, ByRef STC As StageCost, ByRef C As COST, ByRef ST() As Stage, ByRef MyW As Wall, ByRef MyB As Boring, ByRef MyI As ProjectInformation, ByVal IgnoreLeftSide As Boolean)

        'MyN = Current Working Stage
        'REF_N = Last Excavation Stage
        Dim Q_SOIL As Double
        Dim Q_Back As Double
        Dim Q_Rock As Double
        Dim Q_Haul As Double
        Dim Q_Comp As Double
        Dim Q_Cont As Double
        Dim v As Double

        ' When the working stage is its own reference there is no change in ground to measure, so
        ' every local quantity stays zero and the cumulative fields below just carry over the
        ' reference totals.
        If MyN = REF_N Then
            Q_SOIL = 0
            Q_Rock = 0
            Q_Haul = 0
            Q_Back = 0
            Q_Comp = 0
            Q_Cont = 0
        Else
            ' Returns three areas: excavated soil with the rock part already subtracted, backfill,
            ' and rock.
            Call Calc_Exc_Quantities(MyN, REF_N, ST, MyW, MyB, Q_SOIL, Q_Back, Q_Rock, MyI, IgnoreLeftSide)
            ' Haul is the excavated soil plus rock bulked by VOL_EXP percent; e.g. 100 soil plus
            ' 20 rock with VOL_EXP 25 gives 150.
            Q_Haul = (Q_SOIL + Q_Rock) * (1 + C.C_EXC.VOL_EXP / 100)
            ' Compaction covers the whole backfill quantity, but only when the option is on;
            ' otherwise it stays zero.
            If C.C_EXC.Use_Mcompact Then Q_Comp = Q_Back
            Select Case C.C_EXC.ContaminationType
                Case 0 'no
                    Q_Cont = 0
                Case 1 'all stage
                    Q_Cont = Q_SOIL + Q_Rock
                Case 2 'percentage of REF stage
                Case 3 'CP
                    ' CP is a percentage of excavated soil plus rock, so CP 40 on 150 gives 60.
                    Q_Cont = (Q_SOIL + Q_Rock) * C.C_EXC.CP / 100
            End Select

            ' All six quantities, haul and contamination included, are multiplied by the same
            ' Exc_PER factor, so their ratios to each other do not change.
            If C.Use_Length Then
                Q_SOIL = Q_SOIL * C.Exc_PER
                Q_Rock = Q_Rock * C.Exc_PER
                Q_Haul = Q_Haul * C.Exc_PER
                Q_Back = Q_Back * C.Exc_PER
                Q_Comp = Q_Comp * C.Exc_PER
                Q_Cont = Q_Cont * C.Exc_PER
            End If

            'Imperial units: cubic feet to cubic yards
            If MyI.UnitSystem = 1 Then
                ' The factor is 1/27, so 270 cubic feet become 10 cubic yards.
                v = 0.037037037037037035
                Q_SOIL = Q_SOIL * v
                Q_Rock = Q_Rock * v
                Q_Haul = Q_Haul * v
                Q_Back = Q_Back * v
                Q_Comp = Q_Comp * v
                Q_Cont = Q_Cont * v
            End If
        End If

        ' Stage 0 records no excavation volumes, local or cumulative, whatever was computed above.
        If MyN = 0 Then
            STC.Vexc_Back = 0
            STC.Vexc_Comp = 0
            STC.Vexc_Cont = 0
            STC.Vexc_Soil = 0
            STC.Vexc_Rock = 0
            STC.Vexc_Haul = 0

            STC.Vexc_BackT = 0
            STC.Vexc_CompT = 0
            STC.Vexc_ContT = 0
            STC.Vexc_SoilT = 0
            STC.Vexc_RockT = 0
            STC.Vexc_HaulT = 0
        Else

            STC.Vexc_Back = Q_Back
            STC.Vexc_Comp = Q_Comp
            STC.Vexc_Cont = Q_Cont
            STC.Vexc_Soil = Q_SOIL
            STC.Vexc_Rock = Q_Rock
            STC.Vexc_Haul = Q_Haul

            ' Each cumulative total is the reference stage's total plus this stage's amount, so
            ' totals chain through the reference stages rather than through every stage in order.
            STC.Vexc_HaulT = ST(REF_N).Cost_S.Vexc_HaulT + Q_Haul
            STC.Vexc_BackT = ST(REF_N).Cost_S.Vexc_BackT + Q_Back
            STC.Vexc_CompT = ST(REF_N).Cost_S.Vexc_CompT + Q_Comp
            STC.Vexc_ContT = ST(REF_N).Cost_S.Vexc_ContT + Q_Cont
            STC.Vexc_SoilT = ST(REF_N).Cost_S.Vexc_SoilT + Q_SOIL
            STC.Vexc_RockT = ST(REF_N).Cost_S.Vexc_RockT + Q_Rock
            STC.Vexc_HaulT = ST(REF_N).Cost_S.Vexc_HaulT + Q_Haul

        End If

        'Costs
        Dim Li As Double = 1
        ' The size factor Li only scales backfill installation, compaction, soil and rock cost.
        ' For example, f 1, depth 12, ST_D 6 and m 0.5 give Li = 2^0.5 ≈ 1.41, and a non-positive
        ' result falls back to 1.
        If C.C_EXC.Use_Sizefactors = True Then
            'Size factor from excavation depth
            Dim Hexc As Double = MyW.Top - MyW.EL(MyW.iExc(MyN))
            Li = C.C_EXC.f * (Hexc / C.C_EXC.ST_D) ^ C.C_EXC.m
            If Li <= 0 Then Li = 1
        End If

        Dim Lm As Double = 1
        If C.C_EXC.Use_Exc_Mult Then Lm = C.C_EXC.Exc_Mult

        ' Stage 0 carries no excavation cost, local or cumulative.
        If MyN = 0 Then
            STC.Cexc = 0
            STC.Cexc_Back = 0
            STC.Cexc_BackI = 0
            STC.Cexc_BackM = 0
            STC.Cexc_Comp = 0
            STC.Cexc_Cont = 0
            STC.Cexc_Soil = 0
            STC.Cexc_Rock = 0
            STC.Cexc_Haul = 0

            STC.CexcT = 0
            STC.Cexc_BackT = 0
            STC.Cexc_BackIT = 0
            STC.Cexc_BackMT = 0
            STC.Cexc_CompT = 0
            STC.Cexc_ContT = 0
            STC.Cexc_SoilT = 0
            STC.Cexc_RockT = 0
            STC.Cexc_HaulT = 0
        Else
            ' Backfill is split into an installation part (using Minst and the size factor) and a
            ' material part (using Mmat and no size factor); the two are summed into Cexc_Back.
            STC.Cexc_BackI = Minst * Li * C.C_EXC.B_L * Q_Back 'Back I
            STC.Cexc_BackM = Mmat * C.C_EXC.B_M * Q_Back 'Back M
            STC.Cexc_Back = STC.Cexc_BackI + STC.Cexc_BackM
            STC.Cexc_Comp = Minst * Li * C.C_EXC.C_L * Q_Comp
            STC.Cexc_Soil = Minst * Li * C.C_EXC.S_L * Q_SOIL
            STC.Cexc_Rock = Minst * Li * C.C_EXC.R_L * Q_Rock
            ' Contamination is priced as a surcharge on the soil and rock cost, not from Q_Cont:
            ' an MC factor of 1.3 adds 30% of that cost, and a factor of 1 adds nothing.
            STC.Cexc_Cont = (STC.Cexc_Soil + STC.Cexc_Rock) * (C.C_EXC.MC(C.C_EXC.ContaminationM) - 1)
            ' Hauling uses Minst and H_E but not the size factor.
            STC.Cexc_Haul = Minst * C.C_EXC.H_E * Q_Haul

            STC.Cexc = STC.Cexc_Back + STC.Cexc_Comp + STC.Cexc_Soil + STC.Cexc_Rock + STC.Cexc_Cont + STC.Cexc_Haul

            'Cummulative values - Throughout project
            STC.CexcT = ST(REF_N).Cost_S.CexcT + STC.Cexc
            STC.Cexc_BackT = ST(REF_N).Cost_S.Cexc_BackT + STC.Cexc_Back
            STC.Cexc_BackIT = ST(REF_N).Cost_S.Cexc_BackIT + STC.Cexc_BackI
            STC.Cexc_BackMT = ST(REF_N).Cost_S.Cexc_BackMT + STC.Cexc_BackM
            STC.Cexc_CompT = ST(REF_N).Cost_S.Cexc_CompT + STC.Cexc_Comp
            STC.Cexc_ContT = ST(REF_N).Cost_S.Cexc_ContT + STC.Cexc_Cont
            STC.Cexc_SoilT = ST(REF_N).Cost_S.Cexc_SoilT + STC.Cexc_Soil
            STC.Cexc_RockT = ST(REF_N).Cost_S.Cexc_RockT + STC.Cexc_Rock
            STC.Cexc_HaulT = ST(REF_N).Cost_S.Cexc_HaulT + STC.Cexc_Haul
        End If

    End Sub

    ''' <summary>
    ''' For each side of the wall, measures the area between the ground profile of REF_N and that of
    ''' MyN. Where the new profile is lower, the difference counts as excavation; where it is
    ''' higher, it counts as backfill. The rock area lost between the two stages is then split out
    ''' of the excavation, and the results return through Q_SoilEXC, Q_Back and Q_Rock.
    ''' </summary>
    Public Sub Calc_Exc_Quantities(ByVal MyN As Integer, ByRef REF_N As Integer, ByRef ST() As Stage, ByRef MyW As Wall, ByRef MyB As Boring, ByRef Q_SoilEXC As Double, ByRef Q_Back As Double, ByRef Q_Rock As Double, ByRef MyI As ProjectInformation, ByVal IgnoreLeftSide As Boolean)

        'REF_N = Reference Stage - last stage with positive excavation QUANTITY
        'MyN = Current stage being calculated

        Dim i, j, k As Integer, n As Integer, X() As Double
        Dim ii, jj As Integer
        Dim Z1() As Double, Z2() As Double, XA, ZA1, ZA2 As Double, X1, X2, YT, YB, X0 As Double
        Dim XI, ZI As Double
        Dim A_Soil, A_Back As Double
        Dim d() As Double, S_Dec, S_Inc As Double

        ' Jumping to Right leaves the left-side areas at zero, so A_Soil and A_Back then hold only
        ' right-side contributions.
        If IgnoreLeftSide Then GoTo Right
        '1. LEFT SIDE CALCULATIONS:

        'Collect all X's from Surface 1 and Surface 3 to one array
        i = ST(REF_N).SurfaceL.GetUpperBound(0) 'Upper bound of surface 1
        j = ST(MyN).SurfaceL.GetUpperBound(0) 'Upper bound of surface 3 (this surface defined by user with undefined length)
        ' X gathers every vertex abscissa of both profiles so that both can later be sampled at
        ' the same points.
        ReDim X(i + j + 1) 'Array of all X's defined in Ground EL of Ref stage & Ground level of MyN stage
        ReDim Z1(i + j + 1)
        For ii = 0 To i
            X(ii) = ST(REF_N).SurfaceL(ii).X
        Next
        For ii = i + 1 To i + j + 1
            X(ii) = ST(MyN).SurfaceL(ii - i - 1).X
        Next

        'Find Intersection between Surface 1 and 2
        k = -1
        For jj = 0 To i - 1
            X1 = ST(REF_N).SurfaceL(jj).X
            YB = ST(REF_N).SurfaceL(jj).Y
            X2 = ST(REF_N).SurfaceL(jj + 1).X
            YT = ST(REF_N).SurfaceL(jj + 1).Y
            S_Dec = (YT - YB) / (X2 - X1) 'slope
            For ii = 0 To j - 1
                XA = ST(MyN).SurfaceL(ii).X
                ZA1 = ST(MyN).SurfaceL(ii).Y
                X0 = ST(MyN).SurfaceL(ii + 1).X
                ZA2 = ST(MyN).SurfaceL(ii + 1).Y
                S_Inc = (ZA2 - ZA1) / (X0 - XA) 'slope

                ' Segments with equal slope cannot cross at a single point, so the intersection
                ' routine is not called for them.
                If S_Inc = S_Dec Then Continue For 'parallel
                Dim p As Boolean = LineSegmentsIntesect(X1, YB, X2, YT, XA, ZA1, X0, ZA2, XI, ZI)
                If p = False Then Continue For
                k = k + 1
                ReDim Preserve d(k)
                ' Only the X of each crossing is kept, since both profiles are resampled at every
                ' X later.
                d(k) = XI
            Next
        Next
        ' With no crossing found, d was never sized, so the append step is skipped.
        If k < 0 Then GoTo lr
        ReDim Preserve X(i + j + k + 2)

        For ii = i + j + 2 To i + j + k + 2
            X(ii) = d(ii - i - j - 2)
        Next
lr:
        'Sort array for X ascending:
        n = X.GetUpperBound(0)
        For i = 0 To n
            For j = i + 1 To n
                If X(j) < X(i) Then
                    XA = X(i)
                    X(i) = X(j)
                    X(j) = XA
                End If
            Next
        Next

        'Erase Duplicates
RestartL:
        ' Removes exact duplicates by shifting the tail left and shrinking the array by one, then
        ' restarts the scan. The comparison is exact, so values that differ only by rounding both
        ' stay.
        n = X.GetUpperBound(0)
        For i = 0 To n - 1
            For j = i + 1 To n
                If X(i) = X(j) Then
                    For k = j To n - 1
                        X(k) = X(k + 1)
                    Next
                    ReDim Preserve X(n - 1)

                    GoTo RestartL
                End If
            Next
        Next

        'Calculate second set arrays
        n = X.GetUpperBound(0)
        ReDim Z1(n)
        ReDim Z2(n)
        For i = 0 To n
            ' Y_Surface gives each profile's elevation at X(i): Z1 is the reference stage's
            ' profile and Z2 is the current stage's.
            Z1(i) = Y_Surface(REF_N, X(i), ST(REF_N), MyW)
            Z2(i) = Y_Surface(MyN, X(i), ST(MyN), MyW)
        Next

        'Quantities
        For i = 0 To n - 1
            ' Trapezoid area of Z2 − Z1 over one interval. For example, X from 0 to 2 with
            ' differences −2 and −3 gives −5, which is added to soil as 5; zero-area intervals
            ' fall into soil but add nothing.
            XA = ((Z2(i + 1) - Z1(i + 1) + Z2(i) - Z1(i)) * (X(i + 1) - X(i))) / 2
            If XA <= 0 Then
                A_Soil += Math.Abs(XA)
            Else
                A_Back += Math.Abs(XA)
            End If
        Next

' Repeats the left-side steps on the right profiles, adding into the same A_Soil and A_Back.
Right:      '2. Right SIDE CALCULATIONS:

        'Collect all X's from Surface 1 and Surface 3 to one array
        i = ST(REF_N).SurfaceR.GetUpperBound(0) 'Upper bound of surface 1
        j = ST(MyN).SurfaceR.GetUpperBound(0) 'Upper bound of surface 3 (this surface defined by user with undefined length)
        ReDim X(i + j + 1) 'Array of all X's defined in Ground EL of Ref stage & Ground level of MyN stage
        ReDim Z1(i + j + 1)
        For ii = 0 To i
            X(ii) = ST(REF_N).SurfaceR(ii).X
        Next
        For ii = i + 1 To i + j + 1
            X(ii) = ST(MyN).SurfaceR(ii - i - 1).X
        Next

        'Find Intersection between Surface 1 and 2
        k = -1
        For jj = 0 To i - 1
            X1 = ST(REF_N).SurfaceR(jj).X
            YB = ST(REF_N).SurfaceR(jj).Y
            X2 = ST(REF_N).SurfaceR(jj + 1).X
            YT = ST(REF_N).SurfaceR(jj + 1).Y
            S_Dec = (YT - YB) / (X2 - X1) 'slope
            For ii = 0 To j - 1
                XA = ST(MyN).SurfaceR(ii).X
                ZA1 = ST(MyN).SurfaceR(ii).Y
                X0 = ST(MyN).SurfaceR(ii + 1).X
                ZA2 = ST(MyN).SurfaceR(ii + 1).Y
                S_Inc = (ZA2 - ZA1) / (X0 - XA) 'slope

                If S_Inc = S_Dec Then Continue For 'parallel
                Dim p As Boolean = LineSegmentsIntesect(X1, YB, X2, YT, XA, ZA1, X0, ZA2, XI, ZI)
                If p = False Then Continue For
                k = k + 1
                ReDim Preserve d(k)
                d(k) = XI
            Next
        Next
        ' Same skip as the left side's jump to lr, written as a condition.
        If k >= 0 Then
            ReDim Preserve X(i + j + k + 2)

            For ii = i + j + 2 To i + j + k + 2
                X(ii) = d(ii - i - j - 2)
            Next
        End If

        'Sort array for X ascending:
        n = X.GetUpperBound(0)
        For i = 0 To n
            For j = i + 1 To n
                If X(j) < X(i) Then
                    XA = X(i)
                    X(i) = X(j)
                    X(j) = XA
                End If
            Next
        Next

        'Erase Duplicates
Restart:
        n = X.GetUpperBound(0)
        For i = 0 To n - 1
            For j = i + 1 To n
                If X(i) = X(j) Then
                    For k = j To n - 1
                        X(k) = X(k + 1)
                    Next
                    ReDim Preserve X(n - 1)
                    GoTo Restart
                End If
            Next
        Next

        'Calculate second set arrays
        n = X.GetUpperBound(0)
        ReDim Z1(n)
        ReDim Z2(n)
        For i = 0 To n
            Z1(i) = Y_Surface(REF_N, X(i), ST(REF_N), MyW)
            Z2(i) = Y_Surface(MyN, X(i), ST(MyN), MyW)
        Next

        'Quantities
        For i = 0 To n - 1
            XA = ((Z2(i + 1) - Z1(i + 1) + Z2(i) - Z1(i)) * (X(i + 1) - X(i))) / 2
            If XA <= 0 Then
                A_Soil += Math.Abs(XA)
            Else
                A_Back += Math.Abs(XA)
            End If
        Next

        'Calculate Rock excavation volume:
        Dim AR1 As Double = A_Rock(ST(REF_N), MyB, MyW, MyI)
        Dim AR2 As Double = A_Rock(ST(MyN), MyB, MyW, MyI)

        XA = AR1 - AR2
        XA = Math.Max(XA, 0)
        Q_Rock = XA
        ' Soil is what remains of the total excavation area once the rock part is taken out.
        Q_SoilEXC = A_Soil - Q_Rock
        Q_Back = A_Back

    End Sub

    ''' <summary>
    ''' For every rock layer of the boring, sums the area of that layer's elevation band lying below
    ''' each segment of the stage's left and right profiles. Returns 0 when the boring has no rock
    ''' layer.
    ''' </summary>
    Public Function A_Rock(ByVal ST As Stage, ByVal MyB As Boring, ByRef MyW As Wall, ByRef MyI As ProjectInformation) As Double
        A_Rock = 0

        'Find areas of Rock layers:
        Dim Nrock As Integer = MyB.Nlayers
        Dim Nr As Integer = -1
        Dim i, j As Integer
        Dim A, XPos As Double
        Dim ZTop_MAX() As Double
        Dim ZBottom_min() As Double

        ' Layers are indexed from 1, and each rock layer's band runs from its own top elevation
        ' down to the next layer's top.
        For i = 1 To MyB.Nlayers
            If MODsoils.Soils(MyB.Layers(i)).IsRock = False Then Continue For
            Nr += 1
            ReDim Preserve ZTop_MAX(Nr)
            ReDim Preserve ZBottom_min(Nr)
            If i < Nrock Then
                ZTop_MAX(Nr) = MyB.EL(i)
                ZBottom_min(Nr) = MyB.EL(i + 1)
            Else
                ZTop_MAX(Nr) = MyB.EL(i)
                ' The last layer has no next entry, so its bottom is the lower of the project
                ' bottom and its own top; if the project bottom lies at or above that top, the
                ' band has zero height.
                ZBottom_min(Nr) = Math.Min(MyI.Bottom, MyB.EL(i))
            End If
        Next
        If Nr < 0 Then Exit Function

        'Loop on surfaces:
        Dim NLs As Integer = ST.SurfaceL.GetUpperBound(0)
        Dim NRs As Integer = ST.SurfaceR.GetUpperBound(0)

        'Collect borders per layer
        For i = 0 To Nr
            For j = 0 To NLs - 1
                XPos = A_SEGMENT(ST.SurfaceL(j).X, ST.SurfaceL(j).Y, ST.SurfaceL(j + 1).X, ST.SurfaceL(j + 1).Y, ZTop_MAX(i), ZBottom_min(i))
                A += XPos
            Next
            For j = 0 To NRs - 1
                XPos = A_SEGMENT(ST.SurfaceR(j).X, ST.SurfaceR(j).Y, ST.SurfaceR(j + 1).X, ST.SurfaceR(j + 1).Y, ZTop_MAX(i), ZBottom_min(i))
                A += XPos
            Next
        Next

        '3. Calculate areas:
        Return A

    End Function

    ''' <summary>
    ''' Returns the part of the horizontal band between YB and YT that lies below the line from
    ''' (x1,y1) to (x2,y2), taken over the x range of the segment.
    ''' </summary>
    Public Function A_SEGMENT(ByRef x1 As Double, ByRef y1 As Double, ByRef x2 As Double, ByRef y2 As Double, ByRef YT As Double, ByRef YB As Double) As Double
        A_SEGMENT = 0
        Dim X1_, X2_, X0, slope As Double
        ' A vertical segment has no width, so its area is 0; returning here also avoids a division
        ' by zero in the slope.
        If x2 = x1 Then

            Exit Function
        End If
        slope = (y2 - y1) / (x2 - x1)

        'If entire layer is above ground level then no rock volume:
        If YB >= Math.Max(y1, y2) Then
            A_SEGMENT = 0
            Exit Function
        End If

        'If entire layer is below bottom line then rock up to bottom level:
        If YT <= Math.Min(y1, y2) Then
            A_SEGMENT = (x2 - x1) * (YT - YB)
            Return Math.Max(A_SEGMENT, 0)
        End If

        Try
            ' For a rising segment, the covered width at a given height runs from that height's
            ' crossing to x2.
            If y2 >= y1 Then 'rising segment
                ' Worked case: segment (0,0)-(4,4) with YB −2 and YT 2 gives X0 = 2 and area 4×2 +
                ' (4+2)×2/2 = 14. That is a full-width strip under y1 plus a trapezoid that
                ' narrows from width 4 to width 2.
                If YT <= y2 And YT > y1 And YB <= y1 Then
                    X0 = (YT - y1) / slope + x1
                    A_SEGMENT = (x2 - x1) * (y1 - YB) + (x2 - x1 + (x2 - X0)) * (YT - y1) / 2

                    Exit Try
                End If

                ' Both band edges cut the segment, giving a trapezoid whose sides are x2 − X1_ and
                ' x2 − X2_.
                If YT <= y2 And YT >= YB And YB <= y2 And YB >= y1 Then
                    X1_ = (YB - y1) / slope + x1
                    X2_ = (YT - y1) / slope + x1
                    A_SEGMENT = (YT - YB) * (x2 - X2_ + x2 - X1_) / 2
                    Exit Try
                End If

                If YT > y2 And YB <= y1 Then
                    A_SEGMENT = (x2 - x1) * (y2 - YB + y1 - YB) / 2
                    Exit Try
                End If

                If YT > y2 And YB < y2 And YB >= y1 Then
                    X0 = (YB - y1) / slope + x1
                    ' Only the triangle between the bottom crossing X0 and x2 lies under the line.
                    A_SEGMENT = (x2 - X0) * (y2 - YB) / 2
                    Exit Try
                End If
            End If


            ' Declining segments mirror the rising cases, with covered widths measured from x1 to
            ' each crossing.
            If y1 > y2 Then 'decline segment
                If YB <= y2 And YT <= y1 And YT >= y2 Then
                    X0 = (YT - y1) / slope + x1
                    A_SEGMENT = (X0 - x1 + x2 - x1) * (YT - y2) / 2 + (x2 - x1) * (y2 - YB)

                    Exit Try
                End If

                If YT <= y1 And YT >= y2 And YB <= y1 And YB >= y2 Then
                    X1_ = (YB - y1) / slope + x1
                    X2_ = (YT - y1) / slope + x1
                    A_SEGMENT = (X1_ - x1 + X2_ - x1) * (YT - YB) / 2
                    Exit Try
                End If

                If YT >= y1 And YB < y1 And YB >= y2 Then
                    X0 = (YB - y1) / slope + x1
                    ' Only the triangle from x1 to the bottom crossing X0 lies under the line.
                    A_SEGMENT = (X0 - x1) * (y1 - YB) / 2

                    Exit Try
                End If

                If YT >= y1 And YB <= y2 Then
                    ' The band spans the segment's whole height: a trapezoid with heights y1 − YB
                    ' and y2 − YB.
                    A_SEGMENT = (x2 - x1) * (y2 - YB + y1 - YB) / 2
                    Exit Try
                End If
            End If


        Catch ex As Exception

        End Try

        ' A case that matches no branch, or an exception, leaves 0, and negative results are
        ' clamped to 0.
        Return Math.Max(A_SEGMENT, 0)

    End Function

    ''' <summary>
    ''' Sizes wells and pumps for stage MyN by comparing GWT.Z and GWT.Zexc at REF_N, at MyN and
    ''' across all stages, then writes quantities and costs into STC. Cumulative values read ST(0)
    ''' to ST(MyN − 1), so those stages must already be done.
    ''' </summary>
    Public Sub Calculate_DewateringCosts(ByRef Minst As Double, ByRef Mmat As Double, ByRef MyW As Wall, ByRef GWT As GroundWater, ByVal MyN As Integer, ByVal REF_N As Integer, ByRef STC As StageCost, ByRef C As COST, ByRef ST() As Stage, ByVal IgnoreLeftSide As Boolean)


        Dim Ghead_L As Double, Ghead_R As Double, L_Side_L As Double, L_Side_R As Double
        Dim Length_L, Length_R As Double
        Dim LeftDewtering, RightDewatering, Max_GH_L, Max_LS_L As Boolean
        Dim LeftPerim, RightPerim, LeftPerimT, RightPerimT As Double


        'Assume NO DEWATERING in the first place:
        LeftDewtering = False
        RightDewatering = False
        Max_GH_L = False
        Max_LS_L = False

        'Calculate distance from wall to excavation on each side:
        Dim i, ii As Integer

        ' Both side lengths come from stage 0's profiles. The left one runs from the first
        ' left-profile point to the wall's X; the right one is the last right-profile X plus the
        ' wall width W.
        Length_L = MyW.X - ST(0).SurfaceL(0).X
        i = ST(0).SurfaceR.GetUpperBound(0)
        Length_R = ST(0).SurfaceR(i).X + MyW.W

        Ghead_L = GWT.Z(REF_N)
        L_Side_L = GWT.Zexc(REF_N)

        Ghead_R = GWT.Z(MyN)
        L_Side_R = GWT.Zexc(MyN)

        ' Left dewatering is flagged when Z falls from the reference stage to this one, and right
        ' dewatering when Zexc falls.
        If Ghead_R < Ghead_L Then LeftDewtering = True 'dewatering required left side
        If L_Side_R < L_Side_L Then RightDewatering = True 'dewatering required right side

        'Check Left Side = Total Phase?
        Dim GH, LS As Double
        i = GWT.Z.GetUpperBound(0)
        ' Flags whether any stage drops Z or Zexc below the reference stage's values. These flags
        ' size the total well count, while the per-stage flags size the active count.
        For ii = 0 To i

            'Limits from water table
            GH = GWT.Z(ii)
            LS = GWT.Zexc(ii)

            'Max_GH_L
            If GH < Ghead_L Then Max_GH_L = True 'dewatering required left side

            'Max_LS_L
            If LS < L_Side_L Then Max_LS_L = True 'dewatering required right side
        Next
        ' Ignoring the left side clears its flags, so its length adds no wells.
        If IgnoreLeftSide Then
            LeftDewtering = False
            Max_GH_L = False
        End If
        'Calculate Water Related Costs
        Dim N_Wells, N_WellsACT, N_Wells_INST, N_Wells_MAT, N_Pumps, N_PumpsACT As Double
        Dim LeftWells, RightWells, perm As Double
        RightWells = 0
        LeftWells = 0
        If C.C_WTR.Include_wells Then
            If C.C_WTR.Wells_User Then 'User defined wells
                N_Wells = C.C_WTR.Wells_Nuser
                ' With user-defined wells, the active count is the full user count if either side
                ' needs dewatering in this stage, and 0 otherwise.
                If LeftDewtering Then N_WellsACT = N_Wells
                If RightDewatering Then N_WellsACT = N_Wells
            Else 'Calculated wells
                perm = 1
                If C.Use_Length Then perm = C.Exc_PER
                If LeftDewtering Then LeftPerim = Length_L
                If RightDewatering Then RightPerim = Length_R
                ' Calculated wells take the lengths of the sides being dewatered, times the
                ' per-length factor, divided by the square of the spacing. For example, 20 + 30
                ' with spacing 5 gives 50/25 = 2 active wells.
                RightWells = (LeftPerim + RightPerim) * perm
                N_WellsACT = RightWells / (C.C_WTR.Wells_SP ^ 2)
                If Max_GH_L Then LeftPerimT = Length_L
                If Max_LS_L Then RightPerimT = Length_R
                LeftWells = (LeftPerimT + RightPerimT) * perm
                ' The total well count uses the any-stage flags in the same way.
                N_Wells = LeftWells / (C.C_WTR.Wells_SP ^ 2)
            End If
        End If

        Dim LengthWells As Double
        ' Well length and the well material and installation costs come from the total count
        ' N_Wells, not the active count.
        LengthWells = N_Wells * C.C_WTR.Wells_ST_D


        N_Wells_MAT = Mmat * LengthWells * C.C_WTR.Wells_MAT
        N_Wells_INST = Minst * LengthWells * C.C_WTR.Wells_INST

        Dim Cwtr_Wells As Double
        Cwtr_Wells = N_Wells_MAT + N_Wells_INST

        'Number of pumps:
        If C.C_WTR.Include_Pumps Then
            If C.C_WTR.Pumps_User Then 'USER
                N_Pumps = C.C_WTR.Pumps_Nuser
                If LeftDewtering Then N_PumpsACT = N_Pumps
                If RightDewatering Then N_PumpsACT = N_Pumps
            Else
                ' Allows one pump per Pumps_Nwell wells, with at least one pump whenever there are
                ' wells, rounded up when fractional: 5 wells at 2 per pump gives 2.5, which
                ' becomes 3.
                N_Pumps = N_Wells / C.C_WTR.Pumps_Nwell
                If N_Wells > 0 Then
                    N_Pumps = Math.Max(N_Pumps, 1)
                    ' Assigning to the Integer ii rounds the count. If the rounded value differs
                    ' from the original, the count had a fraction, and Int(N + 1) takes the next
                    ' whole number.
                    ii = N_Pumps
                    If ii <> N_Pumps Then N_Pumps = Int(N_Pumps + 1)
                End If
                N_PumpsACT = N_WellsACT / C.C_WTR.Pumps_Nwell
                If N_WellsACT > 0 Then
                    N_PumpsACT = Math.Max(N_PumpsACT, 1)
                    ii = N_PumpsACT
                    If ii <> N_PumpsACT Then N_PumpsACT = Int(N_PumpsACT + 1)
                End If
            End If
        End If

        Dim WTR_T As Double
        ' Dewatering time is the fixed per-stage time, the total time divided by the upper bound
        ' of GWT.Z, or the stage's own duration; any other TimeType leaves it at 0.
        Select Case C.TimeType
            Case 0 '"per stage", A
                WTR_T = C.TimePerStage
            Case 1 '"total time", B
                WTR_T = C.TimeTotal / i
            Case 2 '"actual time", C
                WTR_T = ST(MyN).Stage_Duration
        End Select

        Dim Cwtr_Pumps_I, Cwtr_Pumps_IT As Double 'Local & cumulative Instalation cost pumps
        ' There is no pump installation cost when the stage is its own reference. Otherwise the
        ' cost multiplies time, active pumps, Minst and unit price, e.g. 10 × 2 × 1 × 50 = 1000.
        If MyN = REF_N Then
            Cwtr_Pumps_I = 0
            Cwtr_Pumps_IT = 0
        Else
            Cwtr_Pumps_I = WTR_T * N_PumpsACT * Minst * C.C_WTR.Pumps_INST 'Instalation
        End If

        STC.Time_Dewater = WTR_T
        'Assign data to data base: Unit cost
        STC.Cwtr_Wells_INST = 0
        STC.Cwtr_Wells_MAT = 0
        STC.Cwtr_Pumps_I = 0
        STC.Cwtr_Pumps_IT = 0
        STC.Cwtr = 0
        STC.Cwtr_T = 0

        'Assign data to data base: Quantities
        STC.WTR_Lwells = LengthWells
        STC.WTR_nPumps = N_Pumps
        STC.WTR_nPumpsACT = N_PumpsACT
        STC.WTR_nWells = N_Wells
        STC.WTR_nWellsACT = N_WellsACT

        'Assign data to data base: Local costs
        STC.Cwtr_Wells_INST = N_Wells_INST
        STC.Cwtr_Wells_MAT = N_Wells_MAT
        STC.Cwtr_Pumps_I = Cwtr_Pumps_I

        'Assign data to data base: Cummulative costs
        If MyN = 0 Then
            STC.Cwtr = STC.Cwtr_Wells_INST + STC.Cwtr_Wells_MAT + STC.Cwtr_Pumps_I
            STC.Cwtr_T = STC.Cwtr
        End If

        ' Cwtr_Pumps_IT sums pump installation over stages 0 to MyN − 1 plus this stage. Cwtr_T
        ' adds this stage's pump cost to the previous stage's Cwtr_T, so both need the earlier
        ' stages stored in ST.
        If MyN > 0 Then
            'For cummulative values just add local costs from stage 1 till MyN-1
            N_Wells = ST(0).Cost_S.Cwtr_T
            N_Pumps = ST(0).Cost_S.Cwtr_Pumps_I
            For ii = 1 To MyN - 1
                N_Pumps += ST(ii).Cost_S.Cwtr_Pumps_I
            Next

            'calculate local = previous + current
            STC.Cwtr_Pumps_IT = N_Pumps + STC.Cwtr_Pumps_I
            STC.Cwtr_T = ST(MyN - 1).Cost_S.Cwtr_T + STC.Cwtr_Pumps_I

            'sub-total:
            STC.Cwtr = STC.Cwtr_Wells_INST + STC.Cwtr_Wells_MAT + STC.Cwtr_Pumps_I
        End If

    End Sub

End Module
