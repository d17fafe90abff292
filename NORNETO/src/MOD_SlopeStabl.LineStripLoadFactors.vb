' Supports slope-stability output and load factoring for one sliding surface. One method flattens
' a range of computed slices into a string table with a header row, a units row and one row per
' slice. Three parallel methods choose the partial factor for a line load, a strip surcharge or a
' footing in a given stage. The three factor methods follow the same steps in order: take
' unfavorable and favorable factors from the soil-code case (or 1.0), let the active entry of the
' shared LoadCombinations array force a choice, otherwise decide automatically from load direction
' or position against a check point and the excavation side DR_Side, and finally divide by a
' standard factor if asked. Each builds a local trace and appends it to the caller's EchoString;
' the surcharge version writes trace text only when OptionIgnoreParatieCommentsB is False.
Imports System.Math

Partial Module MOD_SlopeStabl

    Partial Public Class SlidingSurface
        ''' <summary>
        ''' Fills TableS as TableS(column, row): row 0 holds column names, row 1 units, and rows 2
        ''' onward one row per slice from nn1 to nn2 inclusive, so slice j lands in row j - nn1 + 2.
        ''' The array is resized on every call, so any earlier content of the caller's table is
        ''' discarded.
        ''' </summary>
        Public Function GenerateSlopeSliceTable(ByRef TableS(,) As String, ByRef SL As SlidingSurface, ByRef SLP As SlopePoint, ByVal MyN As Integer, ByRef nn1 As Integer, ByRef nn2 As Integer, ByRef DS As DesignSection) As Integer
            Dim nVars As Integer
            Dim nPoints As Integer
            nVars = 20  ' No. of columns at output table, starting from 0 (0 to 20)
            ' Caps the column upper bound at 21; with nVars at 20 it stays 20, giving columns 0 to
            ' 20.
            nVars = Min(nVars, 21)
            ' Row upper bound: rows 0 and 1 hold headers and data starts at row 2, so the last
            ' data row is (nn2 - nn1) + 2. Example: nn1 = 3, nn2 = 10 with slices up to index 15
            ' gives Min(15, 7) + 2 = 9, i.e. rows 2 to 9 for the eight slices 3 to 10.
            nPoints = Min(SL.Slices.GetUpperBound(0), nn2 - nn1) + 2 ' no. of rows
            ' ReDim without Preserve gives a fresh array in which every cell is Nothing until
            ' written.
            ReDim TableS(nVars, nPoints)  ' starting from 0
            TableS(0, 0) = "Slice"
            TableS(1, 0) = "x1"
            TableS(2, 0) = "ZsL"
            TableS(3, 0) = "ZtL"
            TableS(4, 0) = "x2"
            TableS(5, 0) = "ZsR"
            TableS(6, 0) = "ZtR"
            TableS(7, 0) = "DL"
            TableS(8, 0) = "an"
            TableS(9, 0) = "Fr"
            TableS(10, 0) = "c"
            TableS(11, 0) = "Wn"
            TableS(12, 0) = "ubL"
            TableS(13, 0) = "ubR"
            TableS(14, 0) = "tBase"
            TableS(15, 0) = "Nr"
            TableS(16, 0) = "EiL"
            TableS(17, 0) = "EiR"
            TableS(18, 0) = "TL"
            TableS(19, 0) = "TR"
            TableS(20, 0) = "UbF"
            ' Row 1 is the units row; columns 8 and 9 say degrees because the slice angles are
            ' converted from radians below.
            TableS(0, 1) = "No."
            TableS(8, 1) = "deg"
            TableS(9, 1) = "deg"
            Dim mrow As Integer
            Dim i As Integer
            mrow = 1
            ' Columns 1 to 7 (coordinates, elevations and base length) take the project length
            ' unit.
            For i = 1 To 7
                TableS(i, 1) = DS.ProjectInfo.UnitL
            Next
            TableS(10, 1) = DS.ProjectInfo.UnitS
            ' Columns 11 to 20 default to force per length; 12 and 13 are then overwritten with
            ' the same unit as column 10.
            For i = 11 To 20
                TableS(i, 1) = DS.ProjectInfo.UnitF & "/" & DS.ProjectInfo.UnitL
            Next
            TableS(12, 1) = DS.ProjectInfo.UnitS
            TableS(13, 1) = DS.ProjectInfo.UnitS

            mrow = 2
            Dim j, k As Integer
            k = 0
            For j = nn1 To nn2
                k += 1
                TableS(0, mrow) = CStr(j)
                ' Geometric values are rounded to 2 decimals and the values in columns 11 to 20 to
                ' 1 decimal before being turned into text.
                TableS(1, mrow) = CStr(Round(SL.Slices(j).Xs1, 2))
                TableS(2, mrow) = CStr(Round(SL.Slices(j).Zs1, 2))
                TableS(3, mrow) = CStr(Round(SL.Slices(j).ZT1, 2))
                TableS(4, mrow) = CStr(Round(SL.Slices(j).Xs2, 2))
                TableS(5, mrow) = CStr(Round(SL.Slices(j).Zs2, 2))
                TableS(6, mrow) = CStr(Round(SL.Slices(j).ZT2, 2))
                TableS(7, mrow) = CStr(Round(SL.Slices(j).L, 2))
                ' an and FR are held in radians; multiplying by 180/PI reports degrees, e.g.
                ' 0.5236 becomes 30.0.
                TableS(8, mrow) = CStr(Round(SL.Slices(j).an * 180.0 / PI, 2))
                TableS(9, mrow) = CStr(Round(SL.Slices(j).FR * 180.0 / PI, 2))
                TableS(10, mrow) = CStr(Round(SL.Slices(j).c, 2))
                TableS(11, mrow) = CStr(Round(SL.Slices(j).Wn, 1))
                TableS(12, mrow) = CStr(Round(SL.Slices(j).ubL, 1))
                TableS(13, mrow) = CStr(Round(SL.Slices(j).ubR, 1))
                TableS(14, mrow) = CStr(Round(SL.Slices(j).tB, 1))
                TableS(15, mrow) = CStr(Round(SL.Slices(j).N, 1))
                TableS(16, mrow) = CStr(Round(SL.Slices(j).EiL, 1))
                TableS(17, mrow) = CStr(Round(SL.Slices(j).EiR, 1))
                TableS(18, mrow) = CStr(Round(SL.Slices(j).TL, 1))
                TableS(19, mrow) = CStr(Round(SL.Slices(j).TR, 1))
                TableS(20, mrow) = CStr(Round(SL.Slices(j).UbF, 1))

                mrow += 1
            Next
            ' Any cell still unset in columns 1 to nVars is marked "N/CC"; an unwritten String is
            ' Nothing, which VB's = treats as equal to "", so both cases are caught. Column 0 is
            ' skipped and keeps its header, "No." and slice numbers.
            For i = 1 To nVars
                For j = 0 To nPoints
                    If TableS(i, j) = "" Then TableS(i, j) = "N/CC"
                Next
            Next
        End Function

        ''' <summary>
        ''' Returns the partial factor for line load MyIndex in stage MyN1. The soil-code factors
        ''' are the baseline; a load-combination entry may force unfavorable, favorable or zero;
        ''' otherwise the automatic procedures choose between the two from the load components, its
        ''' position relative to (Xcheck, Zcheck) and DR_Side. The trace is built locally and
        ''' appended to EchoString once at the end, so the caller's log receives one block per call.
        ''' </summary>
        Public Function LoadFactorSlope_LineLoad(ByRef MyN1 As Integer, ByRef MyL As LineLoad, ByRef MyIndex As Integer, ByRef DS As DesignSection, ByRef SoilCode_Use As Boolean, ByRef tempUserCode As General_SoilCode, ByRef SoilCase1 As Integer, ByRef EchoString As String, ByRef DR_Side As Integer, Optional ByRef UseStandardFactorB As Boolean = False, Optional ByRef StandardFactor As Double = 1.0, Optional ByRef Xcheck As Double = 0.0, Optional ByRef Zcheck As Double = 0.0) As Double
            Dim MyEchoString As String
            Dim k As Integer
            Dim Zexc As Double
            Dim LoadFactor As Double = 1.0
            Dim LoadCombI As Integer = -1
            Dim LoadFactor1 As Double = 1.0
            Dim SoilCodeB As Boolean = False
            Dim LoadFactor_favorable As Double = 1.0
            Dim LoadFactorOriginal As Double
            Dim MyReasonS As String
            Dim NstagesU As Integer
            Dim Msg As String
            Dim MyCheck As Double

            ' Clamps the stage index to the last stage defined for this load, so later stages
            ' reuse its last values: MyN1 = 5 with IsActive up to 3 reads index 3.
            k = Min(MyN1, MyL.IsActive.GetUpperBound(0))
            If MyL.IsPerm Then
                MyReasonS = " permanent load"
            Else
                MyReasonS = " variable load"
            End If
            MyEchoString += vbCrLf
            MyEchoString += "* Stage: " & MyN1 & ", examine Line load " & MyIndex & " at Elev. " & Round(MyL.Z(k), 3) & ", Px = " & Round(MyL.Px(k), 3) & ", Pz= " & Round(MyL.Pz(k), 3) & vbCrLf   ' Px,..., are in unit per m
            ' Start of soil code load factors
            If SoilCode_Use = True Then
                ' Permanent and variable loads take different factor pairs from soil case
                ' SoilCase1; the first of each pair serves as the unfavorable factor and the
                ' second as the favorable one. Without a soil code both stay 1.0.
                SoilCodeB = True
                If Not MyL.IsPerm Then
                    LoadFactor = tempUserCode.S(SoilCase1).F_LV
                    LoadFactor_favorable = tempUserCode.S(SoilCase1).F_LVfavor
                Else
                    LoadFactor = tempUserCode.S(SoilCase1).F_LP
                    LoadFactor_favorable = tempUserCode.S(SoilCase1).F_LPfavor
                End If
            Else
                LoadFactor = 1.0  'default
            End If
            ' LoadFactorOriginal keeps the unfavorable factor so every later branch can pick
            ' between it and LoadFactor_favorable, whatever LoadFactor holds at that point.
            LoadFactorOriginal = LoadFactor
            ' End of soil code load factors
            ' START of Load factors from Addin, they may replace the Soil Code list of factors
            If DS.UseLoadCombination = True And DS.LoadCombinationIndex >= 0 Then
                'DS.LoadCombinationIndex=0 is homework (no load factors), StageNo-1 starts from 0
                Try
                    ' Reads the shared LoadCombinations array; an index past its upper bound is
                    ' logged and falls back to the automatic selection rather than raising.
                    NstagesU = LoadCombinations.GetUpperBound(0)
                    LoadCombI = DS.LoadCombinationIndex
                    If LoadCombI > NstagesU Then
                        MyEchoString += "* Load combination " & DS.LoadCombinationIndex & " does not exist, combinations available are " & NstagesU & vbCrLf
                        MyEchoString += "* Normal load factors used, with automatic selection." & vbCrLf
                        GoTo Line7896
                    End If
                    '#######################
                    Select Case LoadCombinations(LoadCombI).LineLoadFactors(MyIndex).Behave
                        ' Behave of this load's entry in the combination: -1 drops the load
                        ' (factor 0), 0 forces unfavorable, 1 forces favorable, and 2 or any other
                        ' value continues to the automatic procedures. The first three jump
                        ' straight to standardization at Line9302, skipping the automatic step.
                        Case -1
                            LoadFactor = 0.0
                            MyEchoString += "*Load is ignored in load combination " & LoadCombI & ". LF= 0" & vbCrLf
                            GoTo Line9302
                        Case 0
                            LoadFactor = LoadFactorOriginal
                            MyEchoString += "* Load is treated as unfavorable" & MyReasonS & " in load combination " & LoadCombI & ". LF= " & LoadFactor & vbCrLf
                            GoTo Line9302
                        Case 1
                            LoadFactor = LoadFactor_favorable
                            MyEchoString += "* Load is treated as favorable " & MyReasonS & " in load combination " & LoadCombI & ". LF= " & LoadFactor & vbCrLf
                            GoTo Line9302
                        Case 2
                            MyEchoString += "* Load is treated automatically in load combination " & LoadCombI & "." & vbCrLf
                            GoTo Line7896
                        Case Else
                            GoTo Line7893
                    End Select
                Catch ex As Exception
                    ' Any exception in the combination lookup, for example a MyIndex outside
                    ' LineLoadFactors, is reported as a missing combination and ends in the
                    ' automatic selection with the soil-code factors intact.
                    MyEchoString += "* Load combination " & DS.LoadCombinationIndex & " does not exist." & vbCrLf
                    MyEchoString += "* Normal load factors used, with automatic selection." & vbCrLf
                    GoTo Line7896
                End Try
            End If
' Both labels mark the same point, so an unknown Behave value and Behave = 2 lead to the same
' automatic selection.
Line7893:
Line7896:
            ' END of Load factors from Addin

            ' Start of automatic load factors
            If MyL.IsOnWall = True Then
                ' nothing to do if IsOnWall is true. MyL.Z(k)
                MyEchoString += "* load is on wall" & vbCrLf
            Else
                ' A load not on the wall with a vertical component goes to the position-based
                ' procedure at Line8293; loads on the wall, and loads with Pz = 0, are decided
                ' below by the sign of Px alone.
                If MyL.Pz(k) <> 0 Then GoTo Line8293
            End If
            '##### Start of AAASKY procedure
            If DR_Side <= 0 Then
                ' DR_Side <= 0 is treated as excavation on the right: a load pushing right (Px >=
                ' 0, zero included) is unfavorable, pushing left is favorable.
                If MyL.Px(k) >= 0 Then
                    LoadFactor = LoadFactorOriginal
                    MyEchoString += "* Auto Procedure: Excavation on the right, load is pushing to the right. Load is treated as unfavorable" & MyReasonS & " LF=" & LoadFactor & vbCrLf
                ElseIf MyL.Px(k) < 0 Then
                    LoadFactor = LoadFactor_favorable
                    MyEchoString += "* Auto Procedure: Excavation on the right, load is pushing to the left. Load is treated as favorable" & MyReasonS & " LF=" & LoadFactor & vbCrLf
                End If
            Else
                ' For DR_Side > 0 the signs flip; Px = 0 matches neither branch, so LoadFactor
                ' keeps the unfavorable soil-code value and no trace line is written.
                If MyL.Px(k) > 0 Then
                    LoadFactor = LoadFactor_favorable
                    MyEchoString += "* Auto Procedure: Excavation on the left, load is pushing to the left. Load is treated as favorable" & MyReasonS & " LF=" & LoadFactor & vbCrLf
                ElseIf MyL.Px(k) < 0 Then
                    LoadFactor = LoadFactorOriginal
                    MyEchoString += "* Auto Procedure: Excavation on the left, load is pushing to the right. Load is treated as unfavorable" & MyReasonS & " LF=" & LoadFactor & vbCrLf
                End If
            End If
            ' Skips the position-based procedures, which run only when Line8293 was jumped to.
            GoTo Line9302
Line8293:
            '##### End of AAASKY procedure
            '##### Start of MUC procedure and DEPTH procedure
            ' only Z procedure
            If MyL.Px(k) = 0 Then
                ' Purely vertical load: only its side of Xcheck matters. With DR_Side <= 0 a load
                ' at or left of Xcheck is unfavorable (X = 4, Xcheck = 6 gives unfavorable); the
                ' choice is mirrored for DR_Side > 0.
                MyCheck = Xcheck
                If DR_Side <= 0 Then
                    If MyL.X <= MyCheck Then
                        LoadFactor = LoadFactorOriginal
                        MyEchoString += "* Auto Procedure: Excavation on the right, load is on left side. Load is treated as unfavorable" & MyReasonS & " LF=" & LoadFactor & vbCrLf
                    Else
                        LoadFactor = LoadFactor_favorable
                        MyEchoString += "* Auto Procedure: Excavation on the right, load is on right. Load is treated as favorable" & MyReasonS & " LF=" & LoadFactor & vbCrLf
                    End If
                Else
                    If MyL.X <= MyCheck Then
                        LoadFactor = LoadFactor_favorable
                        MyEchoString += "* Auto Procedure: Excavation on the left, load is on left side. Load is treated as favorable" & MyReasonS & " LF=" & LoadFactor & vbCrLf
                    Else
                        LoadFactor = LoadFactorOriginal
                        MyEchoString += "* Auto Procedure: Excavation on the left, load is on right side. Load is treated as unfavorable" & MyReasonS & " LF=" & LoadFactor & vbCrLf
                    End If
                End If
            Else
                ' Reached only with Pz non-zero, so this holds whenever Px is non-zero too.
                ' MyCheck is the dot product of the vector from load point to check point with the
                ' load vector, signed by DR_Side; zero or negative means unfavorable. Example:
                ' Xcheck = 10, X = 5, Px = 2, Zcheck = 0, Z = 3, Pz = -4 gives 5*2 + (-3)(-4) =
                ' 22, and DR_Side = -1 makes it -22, unfavorable. This branch writes no trace
                ' line.
                If MyL.Px(k) <> 0 And MyL.Pz(k) <> 0 Then
                    MyCheck = ((Xcheck - MyL.X) * MyL.Px(k)) + ((Zcheck - MyL.Z(k)) * MyL.Pz(k))
                    MyCheck *= DR_Side
                    If MyCheck <= 0 Then
                        LoadFactor = LoadFactorOriginal
                    Else
                        LoadFactor = LoadFactor_favorable
                    End If
                End If
            End If
            '##### End of MUC procedure and DEPTH procedure
Line9302:
            ' Every path ends here, forced combination factors included. Dividing by
            ' StandardFactor expresses the factor relative to a reference, e.g. 1.5 / 1.3 = 1.154.
            ' Double division does not throw, so a StandardFactor of 0 yields infinity, or NaN
            ' when LoadFactor is also 0.
            If UseStandardFactorB Then
                MyCheck = LoadFactor
                LoadFactor /= StandardFactor
                MyEchoString += "* Load factors standardized by LF= LFbase / LFstandard = " & Round(MyCheck, 3) & "/" & Round(StandardFactor, 3) & "= " & Round(LoadFactor, 3) & vbCrLf
            End If
            MyEchoString += "***** END determination of load factors for line load " & MyIndex & vbCrLf & vbCrLf
            ' EchoString is ByRef, so the caller's log accumulates across calls.
            EchoString += MyEchoString

            LoadFactorSlope_LineLoad = LoadFactor
        End Function

        ''' <summary>
        ''' Same decision order as the line-load version, for a strip surcharge given by two end
        ''' points (index 0 and 1) with per-stage elevations and intensities. Every trace line is
        ''' conditional on the shared OptionIgnoreParatieCommentsB being False; with it set,
        ''' MyEchoString stays Nothing and appending it adds no text.
        ''' </summary>
        Public Function LoadFactorSlope_StripSurcharge(ByRef MyN1 As Integer, ByRef MyL As Surcharge, ByRef MyIndex As Integer, ByRef UseSoilCode As Boolean, ByRef DS As DesignSection, ByRef tempUserCode As General_SoilCode, ByRef SoilCase1 As Integer, ByRef EchoString As String, ByRef DR_Side As Integer, Optional ByRef UseStandardFactorB As Boolean = False, Optional ByRef StandardFactor As Double = 1.0, Optional ByRef Xcheck As Double = 0.0, Optional ByRef Zcheck As Double = 0.0) As Double
            Dim MyEchoString As String
            Dim k As Integer
            Dim LoadFactor As Double = 1.0
            Dim LoadCombI As Integer = -1
            Dim LoadFactor1 As Double = 1.0
            Dim SoilCodeB As Boolean = False
            Dim LoadFactor_favorable As Double = 1.0
            Dim LoadFactorOriginal As Double
            Dim NstagesU As Integer
            Dim Msg As String
            Dim MyCheck, qxm, qzm, Xm, Zm As Double

            ' Same stage clamp as for line loads: later stages reuse the last defined values.
            k = Min(MyN1, MyL.IsActive.GetUpperBound(0))
            Dim MyReasonS As String
            If MyL.IsPerm Then
                MyReasonS = " permanent load"
            Else
                MyReasonS = " variable load"
            End If
            If OptionIgnoreParatieCommentsB = False Then
                ' The two-line header reports, for stage k, each end point's elevation, x and
                ' intensities.
                MyEchoString += "* Stage: " & MyN1 & ", examine surcharge load " & MyIndex & " 1st point at Elev. " & Round(MyL.Z(0, k), 3) & ", x= " & Round(MyL.X(0), 3) & ", qx = " & Round(MyL.qX(0, k), 3) & ", qz= " & Round(MyL.qZ(0, k), 3) & vbCrLf
                MyEchoString += "*                                   2nd point at Elev. " & Round(MyL.Z(1, k), 3) & ", x= " & Round(MyL.X(1), 3) & ", qx = " & Round(MyL.qX(1, k), 3) & ", qz= " & Round(MyL.qZ(1, k), 3) & vbCrLf   ' qx,..., are in unit per m
            End If
            ' Start of soil code load factors
            LoadFactor = 1.0
            ' LoadFactor is reset to 1.0 just above, so without a soil code both factors stay 1.0.
            If UseSoilCode Then
                SoilCodeB = True
                If Not MyL.IsPerm Then
                    LoadFactor = tempUserCode.S(SoilCase1).F_LV
                    LoadFactor_favorable = tempUserCode.S(SoilCase1).F_LVfavor
                Else
                    LoadFactor = tempUserCode.S(SoilCase1).F_LP
                    LoadFactor_favorable = tempUserCode.S(SoilCase1).F_LPfavor
                End If
            End If 'default
            LoadFactorOriginal = LoadFactor
            ' End of soil code load factors
            ' START of Load factors from Addin, they may replace the Soil Code list of factors
            If DS.UseLoadCombination = True And DS.LoadCombinationIndex >= 0 Then
                'DS.LoadCombinationIndex=0 is homework (no load factors), StageNo-1 starts from 0
                Try
                    ' Same fallback to the automatic selection when the combination index exceeds
                    ' the shared array.
                    NstagesU = LoadCombinations.GetUpperBound(0)
                    LoadCombI = DS.LoadCombinationIndex
                    If LoadCombI > NstagesU Then
                        If OptionIgnoreParatieCommentsB = False Then
                            MyEchoString += "* Load combination " & DS.LoadCombinationIndex & " does not exist, combinations available are " & NstagesU & vbCrLf
                            MyEchoString += "* Normal load factors used, with automatic selection." & vbCrLf
                        End If
                        GoTo Line7896
                    End If
                    '#######################
                    Select Case LoadCombinations(LoadCombI).SurchargeFactors(MyIndex).Behave
                        ' Same Behave codes as for line loads, read from this surcharge's
                        ' SurchargeFactors entry.
                        Case -1
                            LoadFactor = 0.0
                            If OptionIgnoreParatieCommentsB = False Then MyEchoString += "*Load is ignored in load combination " & LoadCombI & ". LF= 0" & vbCrLf
                            GoTo Line9302
                        Case 0
                            LoadFactor = LoadFactorOriginal
                            If OptionIgnoreParatieCommentsB = False Then MyEchoString += "* Load is treated as unfavorable" & MyReasonS & " in load combination " & LoadCombI & ". LF= " & LoadFactor & vbCrLf
                            GoTo Line9302
                        Case 1
                            LoadFactor = LoadFactor_favorable
                            If OptionIgnoreParatieCommentsB = False Then MyEchoString += "* Load is treated as favorable " & MyReasonS & " in load combination " & LoadCombI & ". LF= " & LoadFactor & vbCrLf
                            GoTo Line9302
                        Case 2
                            If OptionIgnoreParatieCommentsB = False Then MyEchoString += "* Load is treated automatically in load combination " & LoadCombI & "." & vbCrLf
                            GoTo Line7896
                        Case Else
                            GoTo Line7893
                    End Select
                Catch ex As Exception
                    If OptionIgnoreParatieCommentsB = False Then
                        ' Any exception, such as MyIndex outside SurchargeFactors, falls back to
                        ' the automatic selection with the soil-code factors.
                        MyEchoString += "* Load combination " & DS.LoadCombinationIndex & " does not exist." & vbCrLf
                        MyEchoString += "* Normal load factors used, with automatic selection." & vbCrLf
                    End If
                    GoTo Line7896
                End Try
            End If
Line7893:
Line7896:
            ' END of Load factors from Addin

            ' Start of automatic load factors
            If MyL.IsOnWall = True Then
                ' On the wall only the sign of the summed horizontal intensities matters, which
                ' matches the sign of their mean. A zero sum counts as unfavorable for either
                ' DR_Side, because only qxm > 0 is favorable when DR_Side > 0.
                qxm = MyL.qX(0, k) + MyL.qX(1, k)
                If DR_Side <= 0 Then
                    If qxm >= 0 Then
                        LoadFactor = LoadFactorOriginal
                        If OptionIgnoreParatieCommentsB = False Then MyEchoString += "* Auto Procedure: Excavation on the right, load is pushing to the right. Load is treated as unfavorable" & MyReasonS & " LF=" & LoadFactor & vbCrLf
                    Else
                        LoadFactor = LoadFactor_favorable
                        If OptionIgnoreParatieCommentsB = False Then MyEchoString += "* Auto Procedure: Excavation on the right, load is pushing to the left. Load is treated as favorable" & MyReasonS & " LF=" & LoadFactor & vbCrLf
                    End If
                Else
                    If qxm > 0 Then
                        LoadFactor = LoadFactor_favorable
                        If OptionIgnoreParatieCommentsB = False Then MyEchoString += "* Auto Procedure: Excavation on the left, load is pushing to the left. Load is treated as favorable" & MyReasonS & " LF=" & LoadFactor & vbCrLf
                    Else
                        LoadFactor = LoadFactorOriginal
                        If OptionIgnoreParatieCommentsB = False Then MyEchoString += "* Auto Procedure: Excavation on the left, load is pushing to the right. Load is treated as unfavorable" & MyReasonS & " LF=" & LoadFactor & vbCrLf
                    End If
                End If
            Else
                ' This version for surcharges
                Xm = (MyL.X(0) + MyL.X(1)) / 2
                ' Off the wall the surcharge is reduced to its mid point and mean intensities,
                ' then the same signed dot-product test as for line loads applies, vertical-only
                ' strips included. Example: X from 2 to 6 gives Xm = 4; qZ of -10 and -20 gives
                ' qzm = -15 with qX zero and Zm = 0; with Xcheck = 8, Zcheck = -2 the check is 4*0
                ' + (-2)(-15) = 30, favorable for DR_Side = 1 and unfavorable for DR_Side = -1.
                Zm = (MyL.Z(0, k) + MyL.Z(1, k)) / 2
                qxm = (MyL.qX(0, k) + MyL.qX(1, k)) / 2
                qzm = (MyL.qZ(0, k) + MyL.qZ(1, k)) / 2
                MyCheck = ((Xcheck - Xm) * qxm) + ((Zcheck - Zm) * qzm)
                MyCheck *= DR_Side
                If MyCheck <= 0 Then
                    LoadFactor = LoadFactorOriginal
                Else
                    LoadFactor = LoadFactor_favorable
                End If
            End If

Line9302:
            ' Same standardization; MyCheck keeps the unscaled factor for the trace.
            If UseStandardFactorB Then
                MyCheck = LoadFactor
                LoadFactor = MyCheck / StandardFactor
                If OptionIgnoreParatieCommentsB = False Then MyEchoString += "* Load factors standardized by LF= LFbase / LFstandard = " & Round(MyCheck, 3) & "/" & Round(StandardFactor, 3) & "= " & Round(LoadFactor, 3) & vbCrLf
            End If
            If OptionIgnoreParatieCommentsB = False Then MyEchoString += "***** END determination of load factors for strip surcharge load " & MyIndex & vbCrLf & vbCrLf
            EchoString += MyEchoString

            LoadFactorSlope_StripSurcharge = LoadFactor

        End Function

        ''' <summary>
        ''' Footing version: a footing is always handled as permanent, so only the permanent factor
        ''' pair is used and the reason text is fixed. The automatic test uses the horizontal offset
        ''' and the stage load P only.
        ''' </summary>
        Public Function LoadFactorSlope_Footing(ByRef MyN1 As Integer, ByRef MyL As Footing, ByRef MyIndex As Integer, ByRef DS As DesignSection, ByRef UseSoilCode As Boolean, ByRef tempUserCode As General_SoilCode, ByRef SoilCase1 As Integer, ByRef EchoString As String, ByRef DR_Side As Integer, Optional ByRef UseStandardFactorB As Boolean = False, Optional ByRef StandardFactor As Double = 1.0, Optional ByRef Xcheck As Double = 0.0, Optional ByRef Zcheck As Double = 0.0) As Double
            Dim MyEchoString As String
            Dim k As Integer
            Dim LoadFactor As Double = 1.0
            Dim LoadCombI As Integer = -1
            Dim LoadFactor1 As Double = 1.0
            Dim SoilCodeB As Boolean = False
            Dim LoadFactor_favorable As Double = 1.0
            Dim LoadFactorOriginal As Double
            Dim NStagesU As Integer
            Dim Msg As String
            Dim MyCheck As Double
            Dim MyReasonS As String

            ' Same stage clamp as the other load types.
            k = Min(MyN1, MyL.IsActive.GetUpperBound(0))
            MyEchoString += vbCrLf
            MyEchoString += "* Stage: " & MyN1 & ", examine footing " & MyIndex & ", name:" & MyL.Name & " at Elev. " & Round(MyL.Z(k), 3) & ", x = " & Round(MyL.X, 3) & ", y = " & Round(MyL.Y, 3) & ", P= " & Round(MyL.P(k), 3) & vbCrLf   ' Px,..., are in unit per m
            MyReasonS = " permanent load"
            ' Start of soil code load factors
            If UseSoilCode = True Then
                SoilCodeB = True
                LoadFactor = tempUserCode.S(SoilCase1).F_LP
                LoadFactor_favorable = tempUserCode.S(SoilCase1).F_LPfavor
            Else
                LoadFactor = 1.0
            End If
            LoadFactorOriginal = LoadFactor
            ' End of soil code load factors
            ' START of Load factors from Addin, they may replace the Soil Code list of factors
            If DS.UseLoadCombination = True And DS.LoadCombinationIndex >= 0 Then
                'DS.LoadCombinationIndex=0 is homework (no load factors), StageNo-1 starts from 0
                Try
                    ' Same fallback to the automatic selection when the combination index is out
                    ' of range.
                    NStagesU = LoadCombinations.GetUpperBound(0)
                    LoadCombI = DS.LoadCombinationIndex
                    If LoadCombI > NStagesU Then
                        MyEchoString += "* Load combination " & DS.LoadCombinationIndex & " does not exist, combinations available are " & NStagesU & vbCrLf
                        MyEchoString += "* Normal load factors used, with automatic selection." & vbCrLf
                        GoTo Line7896
                    End If
                    '#######################
                    Select Case LoadCombinations(LoadCombI).FootingFactors(MyIndex).Behave
                        ' Same Behave codes, read from this footing's FootingFactors entry.
                        Case -1
                            LoadFactor = 0.0
                            MyEchoString += "*Footing load is ignored in load combination " & LoadCombI & ". LF= 0" & vbCrLf
                            GoTo Line9302
                        Case 0
                            LoadFactor = LoadFactorOriginal
                            MyEchoString += "* Footing load is treated as unfavorable in load combination " & LoadCombI & ". LF= " & LoadFactor & vbCrLf
                            GoTo Line9302
                        Case 1
                            LoadFactor = LoadFactor_favorable
                            MyEchoString += "* Footing load is treated as favorable  in load combination " & LoadCombI & ". LF= " & LoadFactor & vbCrLf
                            GoTo Line9302
                        Case 2
                            MyEchoString += "* Footing load is treated automatically in load combination " & LoadCombI & "." & vbCrLf
                            GoTo Line7896
                        Case Else
                            GoTo Line7893
                    End Select
                Catch ex As Exception
                    ' Any exception, such as MyIndex outside FootingFactors, falls back to the
                    ' automatic selection.
                    MyEchoString += "* Load combination " & DS.LoadCombinationIndex & " does not exist." & vbCrLf
                    MyEchoString += "* Normal load factors used, with automatic selection." & vbCrLf
                    GoTo Line7896
                End Try
            End If
Line7893:
Line7896:
            ' END of Load factors from Addin

            ' Start of automatic load factors
            MyCheck = (Xcheck - MyL.X) * MyL.P(k)
            ' The product (Xcheck - X) * P(k), signed by DR_Side, decides the factor: zero or
            ' negative gives unfavorable. Example: X = 3, Xcheck = 5, P = 100, DR_Side = -1 gives
            ' -200, unfavorable; P = 0 or a footing at Xcheck gives 0 and the unfavorable factor.
            ' No trace line is written for this choice.
            MyCheck *= DR_Side
            If MyCheck <= 0 Then
                LoadFactor = LoadFactorOriginal
            Else
                LoadFactor = LoadFactor_favorable
            End If
Line9302:
            ' Same standardization as the other two methods; the scaled factor is the return
            ' value.
            If UseStandardFactorB Then
                MyCheck = LoadFactor
                LoadFactor /= StandardFactor
                MyEchoString += "* Load factors standardized by LF= LFbase / LFstandard = " & Round(MyCheck, 3) & "/" & Round(StandardFactor, 3) & "= " & Round(LoadFactor, 3) & vbCrLf
            End If
            MyEchoString += "***** END determination of load factors for line load " & MyIndex & vbCrLf & vbCrLf
            EchoString += MyEchoString
            LoadFactorSlope_Footing = LoadFactor
        End Function


    End Class


End Module
