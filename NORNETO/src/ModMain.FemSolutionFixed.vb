' Solves one excavation stage for a wall held by its supports above and fixed below its lowest
' active support. It collects the wall's active supports as node indices and finds a fixity node
' where the resisting pressure changes sign. Each span between consecutive supports, down to that
' node or to the toe when none is found, is treated as a beam. End moments are balanced by moment
' distribution, using factors from inverse span lengths and a carry-over of one half. Span loads
' and those moments give the support reactions, which drive the shear, moment, slope, deflection
' and toe safety routines before results are written to the wall for stage MyN. Supports sharing a
' node are solved as one and split its reaction evenly at the end.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports Microsoft.Office.Interop
Imports System.Math
Imports ZedGraph
Partial Module ModMain

    'When a stage is defined as a "fixed stage" the wall is placed in a "Cantilever" configuration
    'below the Last support above the toe (Cutoff).
    Public Sub FEM_Solution_Fixed(ByVal MyN As Integer, ByRef MyW As Wall, ByRef MyST As Stage, ByRef MySP() As Support, ByVal MyGWT As GroundWater, ByRef MyB As Boring, ByVal DR_Side As Integer, ByVal RS_Side As Integer, ByRef MyU As Integer, ByVal Windex As Integer, ByRef DS As DesignSection, ByRef TempUserCode As General_SoilCode, ByRef SoilCase1 As Integer, ByRef UseStandardFactorB As Boolean, ByRef StandardFactor As Double, ByRef EchoString As String, ByRef MySpaceS As String)
        Dim i, j, jj, k, kk As Integer
        Dim ICant As Integer
        Dim iELMaxCalc As Integer
        Dim AtSupEL() As Integer
        Dim AtSupIndexes() As Integer
        Dim Temp_EL As Double
        Dim Help As String
        Dim AtELRcount(,) As Double
        Dim Temp_INTZx As Double
        Dim Temp_INTZx1 As Double
        Dim Temp_INTZxx As Double
        Dim VertImplN As Double
        Dim VertImpl As Double
        Dim SupUB As Integer
        Dim NumOfLat As Integer
        Dim tempcount As Integer
        Dim TempJ0 As Integer
        Dim TempJ10 As Integer
        Dim iELExc As Integer
        Dim iELExcFound As Boolean
        Dim CantSegment As Boolean
        Dim TempStart As Integer
        Dim j0 As Integer

        ' The four toe safety factors start at 1000 and keep that value when their check is not
        ' run, including the early exit when no support lies above the fixity node.
        MyST.ToeFSpas = 1000.0#
        MyST.ToeFSrot = 1000.0#
        MyST.ToeFSembed = 1000.0#
        MyST.ToeFS = 1000.0#

        If MyN = 6 Then k = k

        ' AtELCount is the upper bound of AtSupEL and AtSupIndexes, so -1 means nothing is
        ' collected yet. Each active support attached at either end to wall Windex adds the node
        ' that Find_iAtEL returns for its Z, together with its own index.
        Dim AtELCount As Integer = -1
        For ICant = 0 To MySP.GetUpperBound(0)

            ' Supports with an Angle from 80 to 100 inclusive are left out of the lateral solve
            ' entirely.
            If MySP(ICant).Angle >= 80 And MySP(ICant).Angle <= 100 Then Continue For

            If MySP(ICant).IsActive(MyN) Then
                If MySP(ICant).WallIndex = Windex Or MySP(ICant).WallIndexEnd = Windex Then
                    AtELCount = AtELCount + 1
                    ReDim Preserve AtSupEL(AtELCount)
                    ReDim Preserve AtSupIndexes(AtELCount)
                    AtSupEL(AtELCount) = Find_iAtEL(MyW, MySP(ICant).Z)
                    Temp_EL = MyW.EL(AtSupEL(AtELCount))
                    AtSupIndexes(AtELCount) = ICant
                    Help = Help & CStr(ICant) & " ," & CStr(AtSupEL(AtELCount)) & vbCrLf
                End If
            End If
        Next ICant

        ' SupELIndex1 is a copy of the node list, so duplicates can be stripped while AtSupEL
        ' still records which support sat at which node.
        Dim SupELIndex1(AtELCount) As Integer
        For k = 0 To AtELCount
            SupELIndex1(k) = AtSupEL(k)
        Next k

' Removes repeated node indices: on each match the tail shifts down one place, the array shrinks
' by one and the scan restarts, so [5, 5, 9] becomes [5, 9].
ReDo:
        SupUB = SupELIndex1.GetUpperBound(0)
        For k = 0 To SupUB - 1
            For j = k + 1 To SupUB
                If SupELIndex1(k) = SupELIndex1(j) Then
                    For jj = j To SupUB - 1
                        SupELIndex1(jj) = SupELIndex1(jj + 1)
                    Next jj
                    ReDim Preserve SupELIndex1(SupUB - 1)
                    GoTo ReDo
                End If
            Next j
        Next k
        SupUB = SupELIndex1.GetUpperBound(0)
        ' ELevel2(k) ends as the number of supports at unique node k minus one. It stays -1
        ' everywhere when no node was shared, because the counting below is then skipped.
        Dim ELevel2(SupUB) As Integer
        For k = 0 To SupUB
            ELevel2(k) = -1
        Next k

        ' This block runs only when supports share a node. AtELRcount(k, t) lists the support
        ' indexes at unique node k, and AtSupEL and AtSupIndexes are rebuilt with one entry per
        ' node, using the first support found there. Supports 0, 1, 2 at nodes 12, 12, 30 give
        ' AtSupEL = [12, 30], AtSupIndexes = [0, 2] and row 0 of AtELRcount = [0, 1].
        If SupUB < AtELCount Then
            For k = 0 To SupUB
                For j = 0 To AtELCount
                    If SupELIndex1(k) = AtSupEL(j) Then
                        ELevel2(k) = ELevel2(k) + 1
                    End If
                Next j
            Next k
            NumOfLat = 0
            For k = 0 To SupUB
                If ELevel2(k) > NumOfLat Then
                    NumOfLat = ELevel2(k)
                End If
            Next k
            ReDim AtELRcount(SupUB, NumOfLat)
            For k = 0 To SupUB
                tempcount = 0
                For j = 0 To AtELCount
                    If SupELIndex1(k) = AtSupEL(j) Then
                        AtELRcount(k, tempcount) = AtSupIndexes(j)
                        tempcount = tempcount + 1
                    End If
                Next j
            Next k
            ReDim AtSupEL(SupUB)
            ReDim AtSupIndexes(SupUB)
            For k = 0 To SupUB
                AtSupEL(k) = SupELIndex1(k)
                AtSupIndexes(k) = CInt(AtELRcount(k, 0))
            Next k
            AtELCount = SupUB
        End If

        'Change the initial sorting from highest to lowest support
        'now its lowest to Highest support
        For i = 0 To AtELCount
            ' Sorts by ascending node index, swapping the node and support index together, so span
            ' i always runs from AtSupEL(i) to AtSupEL(i + 1).
            For j = i To AtELCount
                If AtSupEL(i) > AtSupEL(j) Then
                    TempJ0 = AtSupEL(i)
                    TempJ10 = AtSupIndexes(i)
                    AtSupEL(i) = AtSupEL(j)
                    AtSupIndexes(i) = AtSupIndexes(j)
                    AtSupEL(j) = TempJ0
                    AtSupIndexes(j) = TempJ10
                End If
            Next j
        Next i

        ' DirtEL is the lower of the last left-surface point and the first right-surface point,
        ' the two ground levels taken next to the wall.
        Dim DirtEL As Double = Min(MyST.SurfaceL(MyST.SurfaceL.GetUpperBound(0)).Y, MyST.SurfaceR(0).Y)
        TempStart = 0
        ' All node arrays run from 0 to Nd, one value per wall node.
        Dim Knext As Integer = MyW.Nd
        Dim SHEAR(Knext) As Double
        Dim SHEAR0(Knext) As Double
        Dim TotalWaterDR(Knext) As Double
        Dim TotalWaterRes(Knext) As Double
        Dim ExcWide_LineLoadQ1(Knext) As Double
        Dim Ws1(Knext) As Double
        Dim M(Knext) As Double
        Dim SlopeFixed(Knext) As Double
        Dim CantDX_Fixed(Knext) As Double
        Dim CantDX(Knext) As Double
        CantSegment = False
        ' Line loads and pressures are filled into these arrays in place. Every later step reads
        ' ExcWide_LineLoadQ1, TotalWaterDR and TotalWaterRes, so these calls must come first.
        Place_LineLoadQ(MyN, ExcWide_LineLoadQ1, MyW, MyST, MyGWT, MyB, DirtEL, DR_Side, Windex, DS, TempUserCode, SoilCase1, UseStandardFactorB, StandardFactor, EchoString, MySpaceS)

        Place_TotalPres(MyN, MyW, TotalWaterDR, TotalWaterRes, DirtEL, DR_Side, TempUserCode.S(SoilCase1).F_WaterDR, TempUserCode.S(SoilCase1).F_WaterRES, MyST.UseNetWaterForceMethod)
        Pass_WL_ToWall(MyW, MyN, TotalWaterDR, TotalWaterRes)
        ' Rounding to 4 decimals means a residue such as 0.00003 counts as zero in the sign tests
        ' below.
        For k = 0 To MyW.Nd
            TotalWaterDR(k) = Round(TotalWaterDR(k), 4)
            TotalWaterRes(k) = Round(TotalWaterRes(k), 4)
        Next k

        ' Scans down from the excavation node, starting no higher than node 1 because k - 1 is
        ' read. It stops at the first node where the resisting pressure is <= 0 (DR_Side -1) or >=
        ' 0 (DR_Side 1). iELExc is that node if its magnitude does not exceed the driving pressure
        ' one node up, otherwise the node above. TotalWaterRes(20) = -3 with TotalWaterDR(19) = 5
        ' gives 20; -7 gives 19.
        iELExcFound = False
        If DR_Side = -1 Then
            For k = Max(1, MyW.iExc(MyN)) To Knext
                If TotalWaterRes(k) <= 0 And k < Knext Then
                    If Abs(TotalWaterRes(k)) <= Abs(TotalWaterDR(k - 1)) Then
                        iELExc = k
                        Temp_EL = MyW.EL(iELExc)
                        iELExcFound = True
                        Exit For
                    Else
                        iELExc = Min(k - 1, Knext)
                        Temp_EL = MyW.EL(iELExc)
                        iELExcFound = True
                        Exit For
                    End If
                End If
            Next k
        End If
        ' This search runs only when the first found nothing, which covers every DR_Side other
        ' than -1.
        If DR_Side = 1 And iELExcFound = False Then
            For k = Max(1, MyW.iExc(MyN)) To Knext
                If TotalWaterRes(k) >= 0 And k < Knext Then
                    If Abs(TotalWaterRes(k)) <= Abs(TotalWaterDR(k - 1)) Then
                        iELExc = k
                        iELExcFound = True
                        Exit For
                    Else
                        iELExc = Min(k - 1, Knext)
                        iELExcFound = True
                        Exit For
                    End If
                End If
            Next k
        End If
        ' With no fixity node, the part below the last support becomes a cantilever down to the
        ' toe node Nd.
        If iELExcFound = False Then
            CantSegment = True
            iELExc = MyW.Nd
        End If

        ' Supports below the fixity node are dropped; the list is sorted, so truncating at the
        ' first one removes them all.
        For k = 0 To AtELCount
            If AtSupEL(k) > iELExc Then
                AtELCount = k - 1
                ReDim Preserve AtSupEL(AtELCount)
                ReDim Preserve AtSupIndexes(AtELCount)
                Exit For
            End If
        Next k
        ' With no support above the fixity node there is nothing to solve: the stage keeps its
        ' initial factors and the wall arrays are not written.
        If AtELCount < 0 Then Exit Sub

        ' iELMaxCalc is the index of the last end point. If the last support sits on the fixity
        ' node, it is that end point and TempStart = 1 shortens the span loop by one. If it lies
        ' above, the fixity node is appended as an extra end point with support index -1, while
        ' AtELCount still counts only real supports.
        If AtSupEL(AtELCount) = iELExc Then
            If CantSegment = False Then
                If iELExc < MyW.Nd Then
                    iELMaxCalc = AtELCount
                    TempStart = 1
                End If
            Else
                iELMaxCalc = AtELCount
            End If
        Else
            If AtSupEL(AtELCount) < iELExc And CantSegment = False Then
                iELMaxCalc = (AtELCount + 1)

                ReDim Preserve AtSupEL(AtELCount + 1)
                ReDim Preserve AtSupIndexes(AtELCount + 1)

                AtSupEL(AtELCount + 1) = iELExc
                AtSupIndexes(AtELCount + 1) = -1
            End If
        End If

        ' In the cantilever case the last support is the last end point, and the wall below it is
        ' handled as an overhang.
        If CantSegment = True Then
            iELMaxCalc = AtELCount
        End If

        ' TempWinkKlat(i) is the elevation difference across span i. TempM1(i) and TempM2(i) are
        ' the end moments at end point i from the part above it and the part below it.
        Dim TempWinkKlat(AtELCount) As Double
        Dim TempCL(iELMaxCalc) As Double
        Dim TempCR(iELMaxCalc) As Double
        Dim TempM1(iELMaxCalc) As Double
        Dim TempM2(iELMaxCalc) As Double
        Dim TempEL(iELMaxCalc) As Double
        Dim TempM1N(iELMaxCalc) As Double
        Dim TempDM1(iELMaxCalc) As Double
        Dim TempDM2(iELMaxCalc) As Double
        Dim TempSH2N(iELMaxCalc) As Double
        Dim TempSH1N(iELMaxCalc) As Double
        Dim TempM2N(iELMaxCalc) As Double
        Dim TempVadd(iELMaxCalc) As Double
        Dim TempSH2(iELMaxCalc) As Double
        Dim TempSH1(iELMaxCalc) As Double
        Dim TempSUMH(iELMaxCalc) As Double

        For i = 0 To iELMaxCalc
            TempEL(i) = MyW.EL(AtSupEL(i))
        Next i
        For i = 1 To iELMaxCalc
            TempWinkKlat(i - 1) = TempEL(i - 1) - TempEL(i)
        Next i
        ' Distribution factors: the top end point sends all its unbalanced moment to the span
        ' below. An interior point splits it by inverse span length, so spans of 2 and 3 give
        ' TempCL = 0.5 / (0.5 + 0.333) = 0.6 and TempCR = 0.4.
        TempCL(0) = 0
        TempCR(0) = 1
        For i = 0 To AtELCount
            If i > 0 Then
                TempCL(i) = 1 / TempWinkKlat(i - 1) / (1 / TempWinkKlat(i - 1) + 1 / TempWinkKlat(i))
                TempCR(i) = 1 / TempWinkKlat(i) / (1 / TempWinkKlat(i - 1) + 1 / TempWinkKlat(i))
            End If
        Next i
        ' After rounding to 5 decimals, TempCR is reset to 1 - TempCL so each pair sums to exactly
        ' 1.
        For i = 0 To AtELCount
            TempCL(i) = Round(TempCL(i), 5)
            TempCR(i) = Round(TempCR(i), 5)
            If TempCR(i) + TempCL(i) <> 1 Then TempCR(i) = 1 - TempCL(i)
        Next i

        ' The last end point sends all its imbalance to the part above (TempCL = 1), overwriting
        ' whatever the interior formula gave there.
        If CantSegment = True Then
            TempCL(AtELCount) = 1.0#
            TempCR(AtELCount) = 0
        Else
            TempCL(iELMaxCalc) = 1.0#
            TempCR(iELMaxCalc) = 0.0#
        End If


        ' TempM1(0) is the moment from the wall above the first support, from Mtop_about_i between
        ' node 0 and that support; any error counts as zero moment.
        Try
            TempM1(0) = Mtop_about_i(AtSupEL(0), 0, MyW, ExcWide_LineLoadQ1, TotalWaterDR, TotalWaterRes, 0.0#, DR_Side)
        Catch ex As Exception
            TempM1(0) = 0.0#
        End Try

        ' TempM2(i) ends with FX_M1 for span i, the moment that span puts on its upper end point.
        ' If reaching AtSupEL(i + 1) throws, the Catch recomputes with one span fewer.
        If CantSegment = False Then
            Try
                For i = 0 To AtELCount - TempStart
                    Temp_INTZx = MyW.EL(AtSupEL(i))
                    Temp_EL = MyW.EL(AtSupEL(i + 1))
                    VertImplN = TotalWaterRes(AtSupEL(i))
                    VertImpl = TotalWaterDR(AtSupEL(i + 1))
                    TempM2(i) = FX_M1N(MyN, TotalWaterDR, TotalWaterRes, ExcWide_LineLoadQ1, AtSupEL(i), AtSupEL(i + 1), MyW)
                    Temp_INTZx1 = FX_M1(MyN, TotalWaterDR, TotalWaterRes, ExcWide_LineLoadQ1, AtSupEL(i), AtSupEL(i + 1), MyW)
                    TempM2(i) = Temp_INTZx1
                Next i
            Catch ex As Exception
                For i = 0 To AtELCount - 1
                    Temp_INTZx = MyW.EL(AtSupEL(i))
                    Temp_EL = MyW.EL(AtSupEL(i + 1))
                    VertImplN = TotalWaterRes(AtSupEL(i))
                    VertImpl = TotalWaterDR(AtSupEL(i + 1))
                    TempM2(i) = FX_M1N(MyN, TotalWaterDR, TotalWaterRes, ExcWide_LineLoadQ1, AtSupEL(i), AtSupEL(i + 1), MyW)
                    Temp_INTZx1 = FX_M1(MyN, TotalWaterDR, TotalWaterRes, ExcWide_LineLoadQ1, AtSupEL(i), AtSupEL(i + 1), MyW)
                    TempM2(i) = Temp_INTZx1
                Next i
            End Try
        Else
            For i = 0 To AtELCount - 1
                TempM2(i) = FX_M1N(MyN, TotalWaterDR, TotalWaterRes, ExcWide_LineLoadQ1, AtSupEL(i), AtSupEL(i + 1), MyW)
                Temp_INTZx1 = FX_M1(MyN, TotalWaterDR, TotalWaterRes, ExcWide_LineLoadQ1, AtSupEL(i), AtSupEL(i + 1), MyW)
                TempM2(i) = Temp_INTZx1
            Next i
        End If

        ' When the wall is fixed, the last end point gets no moment from below. In the cantilever
        ' case it gets the moment of the wall from the last support to the toe, from Mbot_about_i,
        ' left at zero if that call fails.
        If CantSegment = False Then
            TempM2(iELMaxCalc) = 0.0#
        Else
            Try
                TempM2(iELMaxCalc) = Mbot_about_i(AtSupEL(iELMaxCalc), MyW.Nd, MyW, ExcWide_LineLoadQ1, TotalWaterDR, TotalWaterRes, 0.0#, DR_Side)
                Temp_INTZx1 = Mbot_about_i(AtSupEL(iELMaxCalc), MyW.Nd, MyW, ExcWide_LineLoadQ1, TotalWaterDR, TotalWaterRes, 0.0#, DR_Side)
            Catch ex As Exception

            End Try

        End If
        ' TempM1(k) ends with FX_M2 for span k - 1, the moment that span puts on its lower end
        ' point k.
        For k = 1 To iELMaxCalc
            TempM1(k) = FX_M2N(MyN, TotalWaterDR, TotalWaterRes, ExcWide_LineLoadQ1, AtSupEL(k - 1), AtSupEL(k), MyW)
            Temp_INTZxx = FX_M2(MyN, TotalWaterDR, TotalWaterRes, ExcWide_LineLoadQ1, AtSupEL(k - 1), AtSupEL(k), MyW)
            TempM1(k) = Temp_INTZxx
        Next k
        k = k

        ' First balancing removes the sum at each end point in proportion to TempCL and TempCR.
        ' TempM1 = 10 and TempM2 = -4 with factors 0.6 and 0.4 give corrections of -3.6 and -2.4,
        ' leaving 6.4 and -6.4.
        For i = 0 To iELMaxCalc
            Temp_INTZx = TempM1(i) + TempM2(i)
            TempDM1(i) = -TempCL(i) * Temp_INTZx
            TempDM2(i) = -TempCR(i) * Temp_INTZx
            TempM1(i) = TempM1(i) + TempDM1(i)
            TempM2(i) = TempM2(i) + TempDM2(i)
        Next i

        ' Moment distribution cycles: half of each correction is carried to the far end of its
        ' span (TempDM2 at i to TempM1 at i + 1, TempDM1 at i + 1 to TempM2 at i), then the
        ' carried moments are balanced again. The count is fixed at 150 cycles here and 50 in the
        ' cantilever case, with no convergence test. End point 0 has TempCR = 1 and the last has
        ' TempCL = 1, so both finish with their two moments equal and opposite.
        If CantSegment = False Then
            'Work the Adjustments
            For j = 1 To 150
                'Deflection 1
                For i = 0 To AtELCount - TempStart
                    TempSH2N(i + 1) = TempDM2(i) / 2
                    TempSH1N(i) = TempDM1(i + 1) / 2
                    TempM1(i + 1) = TempM1(i + 1) + TempSH2N(i + 1)
                    TempM2(i) = TempM2(i) + TempSH1N(i)
                Next
                'Rotation 1
                For i = 0 To iELMaxCalc
                    Temp_INTZx = TempSH2N(i) + TempSH1N(i)
                    TempDM1(i) = -TempCL(i) * Temp_INTZx
                    TempDM2(i) = -TempCR(i) * Temp_INTZx
                    TempM1(i) = TempM1(i) + TempDM1(i)
                    TempM2(i) = TempM2(i) + TempDM2(i)
                Next i
            Next j
        Else
            'Work the Adjustments
            For j = 1 To 50
                'Deflection 1
                For i = 0 To AtELCount - 1
                    TempSH2N(i + 1) = TempDM2(i) / 2
                    TempSH1N(i) = TempDM1(i + 1) / 2
                    TempM1(i + 1) = TempM1(i + 1) + TempSH2N(i + 1)
                    TempM2(i) = TempM2(i) + TempSH1N(i)
                Next
                'Rotation 1
                For i = 0 To AtELCount
                    Temp_INTZx = TempSH2N(i) + TempSH1N(i)
                    TempDM1(i) = -TempCL(i) * Temp_INTZx
                    TempDM2(i) = -TempCR(i) * Temp_INTZx
                    TempM1(i) = TempM1(i) + TempDM1(i)
                    TempM2(i) = TempM2(i) + TempDM2(i)
                Next i
            Next j
        End If

        ' TempM2N(0) is the total load above the first support. Each segment adds TotalWaterRes at
        ' its top plus TotalWaterDR at its bottom, times its height, over 2, plus its node line
        ' load, so 0 and 2 over a height of 1 give 1.0. The support node's own line load is added
        ' last.
        Try
            For i = 0 To AtSupEL(0) - 1
                TempM2N(0) = TempM2N(0) + (TotalWaterRes(i) + TotalWaterDR(i + 1)) * (MyW.EL(i) - MyW.EL(i + 1)) / 2 + ExcWide_LineLoadQ1(i)
            Next i
            TempM2N(0) = TempM2N(0) + ExcWide_LineLoadQ1(AtSupEL(0))
        Catch ex As Exception
            'No Surcharge, assume zero
            TempM2N(0) = 0
        End Try
        ' In the cantilever case the same sum, from the last support to the toe, goes into
        ' TempVadd(AtELCount), which the span loop below does not overwrite.
        If CantSegment = True Then
            Try
                For i = AtSupEL(AtELCount) To MyW.Nd - 1
                    TempVadd(AtELCount) = TempVadd(AtELCount) + (TotalWaterRes(i) + TotalWaterDR(i + 1)) * (MyW.EL(i) - MyW.EL(i + 1)) / 2 + ExcWide_LineLoadQ1(i)
                Next i
                TempVadd(0) = TempVadd(0) + ExcWide_LineLoadQ1(AtSupEL(AtELCount))
            Catch ex As Exception

            End Try
        End If


        ' For each span, the Mtop_about_i moment divided by the span length gives the upper end
        ' point's share of the span load, and the rest of the span total goes to the lower end
        ' point. A span load of 10 over 4 with a moment of 24 gives 6 up and 4 down.
        For kk = 1 To iELMaxCalc
            Temp_INTZx = 0.0#
            Temp_EL = 0.0#
            For k = AtSupEL(kk - 1) To AtSupEL(kk) - 1
                Temp_EL = Temp_EL + (TotalWaterRes(k) + TotalWaterDR(k + 1)) * (MyW.EL(k) - MyW.EL(k + 1)) / 2 + ExcWide_LineLoadQ1(k)
            Next k
            Temp_INTZx = Mtop_about_i(AtSupEL(kk), AtSupEL(kk - 1), MyW, ExcWide_LineLoadQ1, TotalWaterDR, TotalWaterRes, 0.0#, DR_Side)

            TempVadd(kk - 1) = Temp_INTZx / TempWinkKlat(kk - 1)
            TempM2N(kk) = Temp_EL - TempVadd(kk - 1)
        Next kk
        ' Each span's end moments add a shear pair: their sum divided by the span length, negative
        ' at the upper end point and positive at the lower. The Catch repeats the loop one span
        ' shorter when i + 1 runs past the last end point.
        If CantSegment = False Then
            Try
                'Order is important

                For i = 0 To AtELCount
                    Temp_INTZx = TempM2(i) + TempM1(i + 1)
                    TempSH1(i) = -Temp_INTZx / TempWinkKlat(i)
                    TempSH2(i + 1) = Temp_INTZx / TempWinkKlat(i)
                Next i
            Catch ex As Exception
                For i = 0 To AtELCount - 1
                    Temp_INTZx = TempM2(i) + TempM1(i + 1)
                    TempSH1(i) = -Temp_INTZx / TempWinkKlat(i)
                    TempSH2(i + 1) = Temp_INTZx / TempWinkKlat(i)
                Next i
            End Try
        Else
            For i = 0 To AtELCount - 1
                Temp_INTZx = TempM2(i) + TempM1(i + 1)
                TempSH1(i) = -Temp_INTZx / TempWinkKlat(i)
                TempSH2(i + 1) = Temp_INTZx / TempWinkKlat(i)
            Next i
        End If
        ' Each end point's reaction is its share from the span above, its share from the span
        ' below and both moment shears.
        For i = 0 To iELMaxCalc
            TempSUMH(i) = TempM2N(i) + TempVadd(i) + TempSH1(i) + TempSH2(i)
        Next i
        ' Reactions enter the shear calculation as point loads of opposite sign at their nodes.
        For i = 0 To iELMaxCalc
            Ws1(AtSupEL(i)) = -TempSUMH(i)
        Next i
        ' Only real supports get a reaction here; the appended fixity end point has index -1 and
        ' lies beyond AtELCount.
        For i = 0 To AtELCount
            Place_SupportReaction(MyN, MySP(AtSupIndexes(i)), MyW.S, TempSUMH(i), DR_Side, Windex)
        Next i
        ' Shear, then moment, are built along the wall from the loads and these point reactions.
        Place_Shear(MyN, MyW, SHEAR, SHEAR0, TotalWaterDR, TotalWaterRes, ExcWide_LineLoadQ1, Ws1)


        For i = 0 To iELMaxCalc

            Temp_INTZxx = TempM1(i)
            Temp_INTZx1 = TempM2(i)

        Next i
        Place_Moment(MyN, MyW, M, SHEAR, SHEAR0, TotalWaterDR, TotalWaterRes, ExcWide_LineLoadQ1)
        For i = 0 To iELMaxCalc - 1
        Next i
        ' Recorrect_Fixed_FEM_M receives the balanced moments at the first and last end points,
        ' and SetUpWallEI then reads the corrected M.
        Recorrect_Fixed_FEM_M(M, MyW, AtSupEL(0), AtSupEL(iELMaxCalc), TempM2(0), TempM1(iELMaxCalc))
        SetUpWallEI(MyW, MyN, M, MyU, DS)
        Temp_INTZx1 = M(iELExc)
        If iELExc < MyW.Nd Then Temp_INTZx1 = M(iELExc + 1)

        ' In the fixed case everything below the fixity node is cleared before slopes and
        ' deflections are integrated. The wall beneath it then carries no load, shear or moment in
        ' this stage's result.
        If CantSegment = False Then
            If iELExc + 1 < MyW.Nd Then
                TotalWaterRes(iELExc) = 0.0#
                SHEAR0(iELExc) = 0.0#
                For j = iELExc + 1 To MyW.Nd
                    TotalWaterDR(j) = 0.0#
                    TotalWaterRes(j) = 0.0#
                    SHEAR(j) = 0.0#
                    SHEAR0(j) = 0.0#
                    ExcWide_LineLoadQ1(j) = 0.0#
                    M(j) = 0.0#
                Next j
            End If
            ' Deflections are integrated from the moments. Reallign_DX is then applied between the
            ' fixity node and the first support, between it and the last support, and to each
            ' adjacent support pair from the bottom up.
            Place_CantSlope(MyN, MyW, SlopeFixed, M, SHEAR, SHEAR0, TotalWaterDR, TotalWaterRes, ExcWide_LineLoadQ1, DS.ProjectInfo)
            Place_CantDeflections(MyN, MyW, CantDX_Fixed, CantDX, SlopeFixed, M, SHEAR, SHEAR0, TotalWaterDR, TotalWaterRes, ExcWide_LineLoadQ1, DS.ProjectInfo)
            Reallign_DX(MyN, MyW, iELExc, AtSupEL(0), CantDX_Fixed, 0.0#, 0.0#, False, True, False)
            Reallign_DX(MyN, MyW, iELExc, AtSupEL(AtELCount), CantDX_Fixed, 0.0#, 0.0#, False, True, False)

            For j = AtELCount To 1 Step -1
                Reallign_DX(MyN, MyW, AtSupEL(j), AtSupEL(j - 1), CantDX_Fixed, 0.0#, 0.0#, False, True, False)
            Next
        Else
            ' The cantilever branch realigns the last end point against the support above it with
            ' its last flag set, then the remaining pairs upward. A failing pair shows a message
            ' box and the loop continues.
            Place_CantSlope(MyN, MyW, SlopeFixed, M, SHEAR, SHEAR0, TotalWaterDR, TotalWaterRes, ExcWide_LineLoadQ1, DS.ProjectInfo)
            Place_CantDeflections(MyN, MyW, CantDX_Fixed, CantDX, SlopeFixed, M, SHEAR, SHEAR0, TotalWaterDR, TotalWaterRes, ExcWide_LineLoadQ1, DS.ProjectInfo)
            If AtELCount > 0 Then Reallign_DX(MyN, MyW, AtSupEL(iELMaxCalc), AtSupEL(AtELCount - 1), CantDX_Fixed, 0.0#, 0.0#, False, True, True)
            If AtELCount - 1 >= 1 Then
                For j = AtELCount - 1 To 1 Step -1
                    Try
                        Reallign_DX(MyN, MyW, AtSupEL(j), AtSupEL(j - 1), CantDX_Fixed, 0.0#, 0.0#, False, True, False)
                    Catch ex As Exception
                        MsgBox(ex.ToString)
                    End Try
                Next
            End If
        End If

        ' The rotational and passive toe factors are computed only when enabled. The passive check
        ' in the fixed case needs a nonzero reaction at the last end point; otherwise Temp_INTZx
        ' is zeroed, so the required toe taken from it is 0.
        Try
            If MyST.Use_FS_ROT = True Then
                MyST.ToeFSrot = FS_Toe_MULTI(MyN, MyW, MyST, DR_Side, AtSupEL(AtELCount), ExcWide_LineLoadQ1, MyW.EL(MyW.iExc(MyN)), Temp_EL, TempUserCode.S(SoilCase1).F_WaterDR, TempUserCode.S(SoilCase1).F_WaterRES, MyST.UseNetWaterForceMethod, MyST.ToeFSrot_Mdr, MyST.ToeFSrot_Mres, 0.0#, EchoString, MySpaceS)
            End If
            If CantSegment = False Then
                If MyST.Use_FS_PAS = True And TempSUMH(iELMaxCalc) <> 0 Then
                    MyST.ToeFSpas = FS_Toe_MULTI_PAS(MyN, MyW, MyST, DR_Side, AtSupEL(AtELCount), ExcWide_LineLoadQ1, MyW.EL(MyW.iExc(MyN)), TempSUMH(iELMaxCalc), AtSupEL(iELMaxCalc), Temp_INTZx, TempUserCode.S(SoilCase1).F_WaterDR, TempUserCode.S(SoilCase1).F_WaterRES, MyST.UseNetWaterForceMethod, MyST.ToeFSpas_Fdr, MyST.ToeFSpas_Fres, EchoString, MySpaceS)
                    If MyST.ToeFSpas < 0 Then
                        Temp_INTZx = Temp_INTZx
                    End If
                Else
                    Temp_INTZx = 0.0#
                End If
            Else
                If MyST.Use_FS_PAS = True Then
                    ' j0 is the node midway between the last support and the excavation node:
                    ' nodes 10 and 31 give 41 / 2 = 20.5, which CInt rounds to the even 20.
                    j0 = CInt(Int(AtSupEL(AtELCount) + MyW.iExc(MyN)) / 2)

                    MyST.ToeFSpas = FS_Toe_MULTI_PAS_TOTAL(MyN, MyW, MyST, DR_Side, AtSupEL(AtELCount), ExcWide_LineLoadQ1, MyW.EL(MyW.iExc(MyN)), j0, Temp_INTZx, TempUserCode.S(SoilCase1).F_WaterDR, TempUserCode.S(SoilCase1).F_WaterRES, MyST.UseNetWaterForceMethod, MyST.ToeFSpas_Fdr, MyST.ToeFSpas_Fres, EchoString, MySpaceS)
                    If MyST.ToeFSpas < 0 Then
                        Temp_INTZx = Temp_INTZx
                    End If
                End If
            End If

            ' With both checks, the governing factor is the smaller one and the required toe is
            ' the larger of Temp_INTZx and Temp_EL as they stand after the calls. With neither
            ' check, ToeFS stays 1000 and the stage passes.
            If MyST.Use_FS_PAS = True And MyST.Use_FS_ROT = True Then

                MyST.ToeFS = Min(MyST.ToeFSpas, MyST.ToeFSrot)
                MyST.ReqToe = Max(Temp_INTZx, Temp_EL)
            End If
            If MyST.Use_FS_PAS = True And MyST.Use_FS_ROT = False Then
                MyST.ToeFS = MyST.ToeFSpas
                MyST.ReqToe = Temp_INTZx
            End If
            If MyST.Use_FS_PAS = False And MyST.Use_FS_ROT = True Then
                MyST.ToeFS = MyST.ToeFSrot
                MyST.ReqToe = Temp_EL
            End If
            ' A factor below 1 marks failure; any exception in the checks forces ToeFS to 1 and a
            ' failed stage.
            If MyST.ToeFS < 1 Then
                MyST.HasFailed = True
            Else
                MyST.HasFailed = False
            End If
        Catch ex As Exception
            MyST.ToeFS = 1.0#
            MyST.HasFailed = True
        End Try
        ' Fixed case: Set_Value is called with 0 over the node range from the last end point to Nd
        ' for M and SHEAR0, and from one node lower for SHEAR, where a range error is ignored.
        If CantSegment = False Then
            Set_Value(0, AtSupEL(iELMaxCalc), MyW.Nd, M)
            Set_Value(0, AtSupEL(iELMaxCalc), MyW.Nd, SHEAR0)
            Try
                Set_Value(0, AtSupEL(iELMaxCalc) + 1, MyW.Nd, SHEAR)
            Catch ex As Exception

            End Try

        End If

        ' Results for stage MyN go into the wall's per-stage columns: the two shear arrays, the
        ' moment and the deflection.
        For i = 0 To MyW.Nd
            MyW.VI(i, MyN) = SHEAR(i)
            MyW.VJ(i, MyN) = SHEAR0(i)
            MyW.M(i, MyN) = M(i)
            MyW.dx(i, MyN) = CantDX_Fixed(i)
        Next i
        ' AtELCount is recounted over every active support, including those skipped by angle or
        ' wall. When that count exceeds the number of unique nodes, each end point on a shared
        ' node passes an even share of its reaction to every support there, so 90 over 3 supports
        ' gives 30 each. Unshared nodes have ELevel2 = -1, so the inner loop does nothing for
        ' them.
        SupUB = SupELIndex1.GetUpperBound(0)
        AtELCount = -1
        For i = 0 To MySP.GetUpperBound(0)
            If MySP(i).IsActive(MyN) Then AtELCount = AtELCount + 1
        Next i
        If AtELCount > SupUB Then
            For k = 0 To SupUB
                For i = 0 To AtSupEL.GetUpperBound(0)
                    If AtSupEL(i) = SupELIndex1(k) Then
                        Temp_EL = MyW.EL(AtSupEL(i))
                        For j = 0 To ELevel2(k)
                            Temp_INTZx = TempSUMH(i) / (ELevel2(k) + 1)
                            Place_SupportReaction(MyN, MySP(CInt(AtELRcount(k, j))), MyW.S, Temp_INTZx, DR_Side, Windex)
                        Next j
                    End If
                Next i
            Next k
        End If

    End Sub
End Module
