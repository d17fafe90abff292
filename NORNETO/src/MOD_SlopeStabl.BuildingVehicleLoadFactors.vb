' Computes the partial load factor for a building, uniform area surcharge, point load or vehicle
' load on a sliding surface. It also sets the vertical end forces on the outer slices of a surface
' and their moment. Each load-factor function follows the same path: it takes the unfavorable and
' favorable factors from the soil code case (or 1 when no code is used), lets a selected load
' combination fix the choice or zero the load, and otherwise chooses by where the load lies
' against Xcheck and the excavation side DR_Side. It then optionally divides by StandardFactor.
' The functions read the shared LoadCombinations array by the design section's combination index
' and the load's MyIndex, so each combination's per-load arrays must be in the same order as the
' loads. Every step is logged as text appended to the caller's EchoString.
Imports System.Math

Partial Module MOD_SlopeStabl
    Partial Public Class SlidingSurface
        ''' <summary>
        ''' Returns the factor for building MyIndex. Buildings always use the permanent pair F_LP
        ''' and F_LPfavor, take their combination entry from BuildingFactors, and are placed by
        ''' their X0 coordinate in the automatic procedure.
        ''' </summary>
        Public Function LoadFactorSlope_Building(ByRef MyN1 As Integer, ByRef MyL As Building, ByRef MyIndex As Integer, ByRef DS As DesignSection,
                                                 ByRef UseSoilCode As Boolean, ByRef tempUserCode As General_SoilCode, ByRef SoilCase1 As Integer,
                                                 ByRef EchoString As String, ByRef DR_Side As Integer, ByRef UseStandardFactorB As Boolean, ByRef StandardFactor As Double, ByRef Xcheck As Double) As Double

            Dim Ltext As String = ""
            Dim F_temp As Double = 1.0#

            Dim MyLoadCombinationsIndex As Integer = -1
            Dim N1 As Integer = Min(MyN1, MyL.IsActive.GetUpperBound(0))
            ' favorableLoad keeps 1 unless a soil code supplies the favorable factor, so without a
            ' code both choices give the same value.
            Dim favorableLoad As Double = 1
            Dim UseTheSoilCode As Boolean = False
            Dim final_F As Double = 1

            Ltext = Ltext & vbCrLf
            Ltext = Ltext & "* Stage: " & MyN1 & ", Examine building" & MyIndex & ", name:" & MyL.Name & vbCrLf
            '--------- load factors procedure ----------
            Dim tempString As String = " permanent load"
            ' Without a soil code both factors stay at 1, so every path below yields 1 before
            ' standardization, or 0 when a combination ignores the load.
            If UseSoilCode = True Then
                UseTheSoilCode = True
                ' SoilCase1 selects the row of the soil code's S table. The lookup sits outside
                ' the Try below, so a bad SoilCase1 raises to the caller before anything is added
                ' to EchoString.
                F_temp = tempUserCode.S(SoilCase1).F_LP
                favorableLoad = tempUserCode.S(SoilCase1).F_LPfavor
            Else
                F_temp = 1.0
            End If
            ' Only a default: every path below assigns final_F again, either in the combination
            ' cases or in the automatic side test.
            final_F = F_temp

            ' Combination handling is entered only when a combination is selected and its index is
            ' non-negative. Otherwise the automatic side test decides.
            If DS.UseLoadCombination = True And DS.LoadCombinationIndex >= 0 Then
                Dim MaxCombIndex As Integer
                ' Any exception from the lookups, such as LoadCombinations being Nothing or
                ' MyIndex beyond the combination's BuildingFactors array, is turned into a
                ' fallback to the automatic procedure.
                Try
                    MaxCombIndex = LoadCombinations.GetUpperBound(0)
                    MyLoadCombinationsIndex = DS.LoadCombinationIndex
                    ' An index past the last combination is reported and sent to the automatic
                    ' procedure instead of being indexed.
                    If MyLoadCombinationsIndex > MaxCombIndex Then
                        Ltext = Ltext & "* Load combination " & DS.LoadCombinationIndex & " does not exist, combinations available are " & MaxCombIndex & vbCrLf
                        Ltext = Ltext & "* Normal load factors used, with automatic selection." & vbCrLf
                        GoTo skip_load_combination_part
                    End If

                    ' Behave codes: -1 ignores the load (factor 0), 0 forces the unfavorable
                    ' factor, 1 forces the favorable factor, and 2 hands over to the automatic
                    ' procedure. The first three jump past the side test. Any other value matches
                    ' no case and falls through to the automatic procedure as well.
                    Select Case LoadCombinations(MyLoadCombinationsIndex).BuildingFactors(MyIndex).Behave
                        Case -1
                            final_F = 0
                            Ltext = Ltext & "*Building load is ignored in load combination " & MyLoadCombinationsIndex & ". LF= 0" & vbCrLf
                            GoTo Skip_AutoProcedure
                        Case 0
                            final_F = F_temp
                            Ltext = Ltext & "* Building load is treated as unfavorable in load combination " & MyLoadCombinationsIndex & ". LF= " & final_F & vbCrLf
                            GoTo Skip_AutoProcedure
                        Case 1
                            final_F = favorableLoad
                            Ltext = Ltext & "* Building load is treated as favorable  in load combination " & MyLoadCombinationsIndex & ". LF= " & final_F & vbCrLf
                            GoTo Skip_AutoProcedure
                        Case 2
                            Ltext = Ltext & "* Building load is treated automatically in load combination " & MyLoadCombinationsIndex & "." & vbCrLf
                            GoTo skip_load_combination_part
                    End Select
                Catch ex As Exception
                    Ltext = Ltext & "* Load combination " & DS.LoadCombinationIndex & " does not exist." & vbCrLf
                    Ltext = Ltext & "* Normal load factors used, with automatic selection." & vbCrLf

                    GoTo skip_load_combination_part
                End Try
            End If
' Reached from case 2, from the error paths, when no combination is selected, or when Behave
' matches no case.
skip_load_combination_part:

            Dim Xcross As Double = Xcheck
            ' A DR_Side of zero or less is logged as excavation on the right; a load at or left of
            ' Xcross is then unfavorable, and the rule reverses for a positive DR_Side. A load
            ' exactly at Xcross counts as left. Example: F_LP 1.1, F_LPfavor 0.9, DR_Side 0, X0 4
            ' and Xcheck 10 give 1.1, while DR_Side 1 gives 0.9.
            If DR_Side <= 0 Then
                If MyL.X0 <= Xcross Then 'unfavorable

                    final_F = F_temp
                    Ltext = Ltext & "* Auto Procedure: Excavation on the right, building is on left side. Load is treated as unfavorable" & tempString & " LF=" & final_F & vbCrLf
                Else 'favorable
                    final_F = favorableLoad
                    Ltext = Ltext & "* Auto Procedure: Excavation on the right, building is on right. Load is treated as favorable" & tempString & " LF=" & final_F & vbCrLf

                End If
            Else
                If MyL.X0 <= Xcross Then

                    final_F = favorableLoad
                    Ltext = Ltext & "* Auto Procedure: Excavation on the left, building is on left side. Load is treated as favorable" & tempString & " LF=" & final_F & vbCrLf
                Else 'unfavorable

                    final_F = F_temp
                    Ltext = Ltext & "* Auto Procedure: Excavation on the left, building is on right side. Load is treated as unfavorable" & tempString & " LF=" & final_F & vbCrLf

                End If
            End If
' Reached directly when a combination fixed the factor, so the standardization below applies to
' combination and automatic factors alike.
Skip_AutoProcedure:

            ' Divides by StandardFactor: 1.1 / 1.1 gives 1.0, and an ignored load stays 0. The log
            ' rounds to three decimals, but the returned value is not rounded.
            If UseStandardFactorB = True Then
                Dim original_F As Double = final_F
                final_F = final_F / StandardFactor
                Ltext = Ltext & "* Load factors standardized by LF= LFbase / LFstandard = " & Math.Round(original_F, 3) & "/" &
                Math.Round(StandardFactor, 3) & "= " & Math.Round(final_F, 3) & vbCrLf
            End If

            Ltext = Ltext & "***** END determination of load factors for line load " & MyIndex & vbCrLf & vbCrLf

            ' The log is built locally and appended in one step, so EchoString grows only when the
            ' function completes.
            EchoString = EchoString & Ltext
            Return final_F
        End Function
        ''' <summary>
        ''' Same procedure as for buildings, with three differences. IsPerm selects either the
        ''' permanent pair F_LP/F_LPfavor or the variable pair F_LV/F_LVfavor. The combination entry
        ''' comes from AreaLoads. The side test uses the first X coordinate.
        ''' </summary>
        Public Function LoadFactorSlope_UniformAreaSurcharge(ByRef MyN1 As Integer, ByRef MyL As UniformAreaSurcharge, ByRef MyIndex As Integer, ByRef DS As DesignSection, ByRef UseSoilCode As Boolean, ByRef tempUserCode As General_SoilCode, ByRef SoilCase1 As Integer, ByRef EchoString As String, ByRef DR_Side As Integer, ByRef UseStandardFactorB As Boolean, ByRef StandardFactor As Double, ByRef Xcheck As Double) As Double
            Dim Ltext As String = ""
            Dim F_temp As Double = 1.0#

            Dim MyLoadCombinationsIndex As Integer = -1
            ' Clamps the stage to the last index of IsActive. N1 then indexes the per-stage Z and
            ' qZ arrays used in the log.
            Dim N1 As Integer = Min(MyN1, MyL.IsActive.GetUpperBound(0))
            Dim favorableLoad As Double = 1
            Dim UseTheSoilCode As Boolean = False
            Dim final_F As Double = 1

            Dim tempString As String
            ' tempString only labels the log lines; the factor choice itself tests IsPerm again
            ' below.
            If MyL.IsPerm = True Then
                tempString = " permanent load"
            Else
                tempString = " variable load"
            End If

            Ltext = Ltext & vbCrLf
            Ltext = Ltext & "* Stage: " & MyN1 & ", Examine uniform area surcharge " & MyIndex & " at Elev. " & Math.Round(MyL.Z(N1), 3) & ", q= " & Math.Round(MyL.qZ(N1), 3) & vbCrLf
            '--------- load factors procedure ----------

            If UseSoilCode = True Then
                UseTheSoilCode = True
                ' IsPerm False picks the variable-load pair. Both factors of a pair come from the
                ' same soil case, SoilCase1.
                If MyL.IsPerm = False Then
                    F_temp = tempUserCode.S(SoilCase1).F_LV
                    favorableLoad = tempUserCode.S(SoilCase1).F_LVfavor
                Else
                    F_temp = tempUserCode.S(SoilCase1).F_LP
                    favorableLoad = tempUserCode.S(SoilCase1).F_LPfavor
                End If
            Else
                F_temp = 1.0
            End If
            final_F = F_temp

            If DS.UseLoadCombination = True And DS.LoadCombinationIndex >= 0 Then
                Dim MaxCombIndex As Integer
                Try
                    MaxCombIndex = LoadCombinations.GetUpperBound(0)
                    MyLoadCombinationsIndex = DS.LoadCombinationIndex
                    If MyLoadCombinationsIndex > MaxCombIndex Then
                        Ltext = Ltext & "* Load combination " & DS.LoadCombinationIndex & " does not exist, combinations available are " & MaxCombIndex & vbCrLf
                        Ltext = Ltext & "* Normal load factors used, with automatic selection." & vbCrLf
                        GoTo skip_load_combination_part
                    End If

                    ' Reads the AreaLoads entry at MyIndex, so that array must list area loads in
                    ' the caller's order.
                    Select Case LoadCombinations(MyLoadCombinationsIndex).AreaLoads(MyIndex).Behave
                        Case -1
                            final_F = 0
                            Ltext = Ltext & "*Load is ignored in load combination " & MyLoadCombinationsIndex & ". LF= 0" & vbCrLf
                            GoTo Skip_AutoProcedure
                        Case 0
                            final_F = F_temp
                            Ltext = Ltext & "* Load is treated as unfavorable" & tempString & " in load combination " & MyLoadCombinationsIndex & ". LF= " & final_F & vbCrLf
                            GoTo Skip_AutoProcedure
                        Case 1
                            final_F = favorableLoad
                            Ltext = Ltext & "* Load is treated as favorable " & tempString & " in load combination " & MyLoadCombinationsIndex & ". LF= " & final_F & vbCrLf
                            GoTo Skip_AutoProcedure
                        Case 2
                            Ltext = Ltext & "* Load is treated automatically in load combination " & MyLoadCombinationsIndex & "." & vbCrLf
                            GoTo skip_load_combination_part
                    End Select
                Catch ex As Exception
                    Ltext = Ltext & "* Load combination " & DS.LoadCombinationIndex & " does not exist." & vbCrLf
                    Ltext = Ltext & "* Normal load factors used, with automatic selection." & vbCrLf

                    GoTo skip_load_combination_part
                End Try
            End If
skip_load_combination_part:

            Dim Xcross As Double = Xcheck
            If DR_Side <= 0 Then
                ' Only the first coordinate X(0) decides the side, so an area load spanning Xcross
                ' is classed wholly by its start point. A start exactly at Xcross counts as left.
                If MyL.X(0) <= Xcross Then 'unfavorable area load

                    final_F = F_temp
                    Ltext = Ltext & "* Auto Procedure: Excavation on the right, area load is on left side. Load is treated as unfavorable" & tempString & " LF=" & final_F & vbCrLf
                Else 'favorable
                    final_F = favorableLoad
                    Ltext = Ltext & "* Auto Procedure: Excavation on the right, area load is on right. Load is treated as favorable" & tempString & " LF=" & final_F & vbCrLf

                End If
            Else
                If MyL.X(0) <= Xcross Then

                    final_F = favorableLoad
                    Ltext = Ltext & "* Auto Procedure: Excavation on the left, area load is on left side. Load is treated as favorable" & tempString & " LF=" & final_F & vbCrLf
                Else 'unfavorable

                    final_F = F_temp
                    Ltext = Ltext & "* Auto Procedure: Excavation on the left, area load is on right side. Load is treated as unfavorable" & tempString & " LF=" & final_F & vbCrLf

                End If
            End If
Skip_AutoProcedure:

            ' Applied after either the combination or the automatic choice, dividing by
            ' StandardFactor as for buildings.
            If UseStandardFactorB = True Then
                Dim original_F As Double = final_F
                final_F = final_F / StandardFactor
                Ltext = Ltext & "* Load factors standardized by LF= LFbase / LFstandard = " & Math.Round(original_F, 3) & "/" &
                Math.Round(StandardFactor, 3) & "= " & Math.Round(final_F, 3) & vbCrLf
            End If

            Ltext = Ltext & "***** END determination of load factors for line load " & MyIndex & vbCrLf & vbCrLf

            EchoString = EchoString & Ltext
            Return final_F
        End Function
        ''' <summary>
        ''' Same procedure for point loads. The combination entry comes from PointLoads, and the
        ''' side test uses the single coordinate X, which has no stage index, while Z and Pz are
        ''' read per stage.
        ''' </summary>
        Public Function LoadFactorSlope_PointLoad(ByRef MyN1 As Integer, ByRef MyL As PointLoad, ByRef MyIndex As Integer, ByRef DS As DesignSection, ByRef UseSoilCode As Boolean, ByRef tempUserCode As General_SoilCode, ByRef SoilCase1 As Integer, ByRef EchoString As String, ByRef DR_Side As Integer, ByRef UseStandardFactorB As Boolean, ByRef StandardFactor As Double, ByRef Xcheck As Double) As Double

            Dim Ltext As String = ""
            Dim F_temp As Double = 1.0#

            Dim MyLoadCombinationsIndex As Integer = -1
            ' Clamps the stage to the last index of IsActive before Z(N1) and Pz(N1) are read for
            ' the log.
            Dim N1 As Integer = Min(MyN1, MyL.IsActive.GetUpperBound(0))
            Dim favorableLoad As Double = 1
            Dim UseTheSoilCode As Boolean = False
            Dim final_F As Double = 1

            Dim tempString As String
            If MyL.IsPerm = True Then
                tempString = " permanent load"
            Else
                tempString = " variable load"
            End If

            Ltext = Ltext & vbCrLf
            ' Logs position and the stage's Pz value. Y is only logged and plays no part in
            ' choosing the factor.
            Ltext = Ltext & "* Stage: " & MyN1 & ",Examine Point load " & MyIndex & " at Elev. " & Math.Round(MyL.Z(N1), 3) & ", x = " & Math.Round(MyL.X, 3) & ", y = " & Math.Round(MyL.Y, 3) & ", Pz= " & Math.Round(MyL.Pz(N1), 3) & vbCrLf

            '--------- load factors procedure ----------

            If UseSoilCode = True Then
                UseTheSoilCode = True
                ' IsPerm False picks F_LV/F_LVfavor, otherwise F_LP/F_LPfavor, both from soil case
                ' SoilCase1.
                If MyL.IsPerm = False Then
                    F_temp = tempUserCode.S(SoilCase1).F_LV
                    favorableLoad = tempUserCode.S(SoilCase1).F_LVfavor
                Else
                    F_temp = tempUserCode.S(SoilCase1).F_LP
                    favorableLoad = tempUserCode.S(SoilCase1).F_LPfavor
                End If
            Else
                F_temp = 1.0
            End If
            final_F = F_temp

            If DS.UseLoadCombination = True And DS.LoadCombinationIndex >= 0 Then
                Dim MaxCombIndex As Integer
                Try
                    MaxCombIndex = LoadCombinations.GetUpperBound(0)
                    MyLoadCombinationsIndex = DS.LoadCombinationIndex
                    If MyLoadCombinationsIndex > MaxCombIndex Then
                        Ltext = Ltext & "* Load combination " & DS.LoadCombinationIndex & " does not exist, combinations available are " & MaxCombIndex & vbCrLf
                        Ltext = Ltext & "* Normal load factors used, with automatic selection." & vbCrLf
                        GoTo skip_load_combination_part
                    End If

                    ' Reads the PointLoads entry at MyIndex of the selected combination, with the
                    ' same Behave codes as the other loads.
                    Select Case LoadCombinations(MyLoadCombinationsIndex).PointLoads(MyIndex).Behave
                        Case -1
                            final_F = 0
                            Ltext = Ltext & "* Point Load is ignored in load combination " & MyLoadCombinationsIndex & ". LF= 0" & vbCrLf
                            GoTo Skip_AutoProcedure
                        Case 0
                            final_F = F_temp
                            Ltext = Ltext & "* Point Load is treated as unfavorable" & tempString & " in load combination " & MyLoadCombinationsIndex & ". LF= " & final_F & vbCrLf
                            GoTo Skip_AutoProcedure
                        Case 1
                            final_F = favorableLoad
                            Ltext = Ltext & "* Point Load is treated as favorable " & tempString & " in load combination " & MyLoadCombinationsIndex & ". LF= " & final_F & vbCrLf
                            GoTo Skip_AutoProcedure
                        Case 2
                            Ltext = Ltext & "* Point Load is treated automatically in load combination " & MyLoadCombinationsIndex & "." & vbCrLf
                            GoTo skip_load_combination_part
                    End Select
                Catch ex As Exception
                    Ltext = Ltext & "* Load combination " & DS.LoadCombinationIndex & " does not exist." & vbCrLf
                    Ltext = Ltext & "* Normal load factors used, with automatic selection." & vbCrLf

                    GoTo skip_load_combination_part
                End Try
            End If
skip_load_combination_part:

            Dim Xcross As Double = Xcheck
            If DR_Side <= 0 Then
                ' A point load exactly at Xcross counts as left of it. Example: X 10 and Xcheck 10
                ' with DR_Side 0 gives the unfavorable factor.
                If MyL.X <= Xcross Then 'unfavorable

                    final_F = F_temp
                    Ltext = Ltext & "* Auto Procedure: Excavation on the right, point load is on left side. Load is treated as unfavorable" & tempString & " LF=" & final_F & vbCrLf
                Else 'favorable
                    final_F = favorableLoad
                    Ltext = Ltext & "* Auto Procedure: Excavation on the right, point load is on right. Load is treated as favorable" & tempString & " LF=" & final_F & vbCrLf

                End If
            Else
                If MyL.X <= Xcross Then

                    final_F = favorableLoad
                    Ltext = Ltext & "* Auto Procedure: Excavation on the left, point load is on left side. Load is treated as favorable" & tempString & " LF=" & final_F & vbCrLf
                Else 'unfavorable

                    final_F = F_temp
                    Ltext = Ltext & "* Auto Procedure: Excavation on the left, point load is on right side. Load is treated as unfavorable" & tempString & " LF=" & final_F & vbCrLf

                End If
            End If
Skip_AutoProcedure:

            If UseStandardFactorB = True Then
                Dim original_F As Double = final_F
                final_F = final_F / StandardFactor
                Ltext = Ltext & "* Load factors standardized by LF= LFbase / LFstandard = " & Math.Round(original_F, 3) & "/" &
                Math.Round(StandardFactor, 3) & "= " & Math.Round(final_F, 3) & vbCrLf
            End If

            Ltext = Ltext & "***** END determination of load factors for line load " & MyIndex & vbCrLf & vbCrLf

            EchoString = EchoString & Ltext
            Return final_F
        End Function
        ''' <summary>
        ''' Vehicles always use the variable pair F_LV and F_LVfavor, so the log label is fixed.
        ''' Their combination entry comes from VehicleFactors, and the side test reads the per-stage
        ''' position X(N1).
        ''' </summary>
        Public Function LoadFactorSlope_Vehicle(ByRef MyN1 As Integer, ByRef MyL As Vehicle, ByRef MyIndex As Integer, ByRef DS As DesignSection, ByRef UseSoilCode As Boolean, ByRef tempUserCode As General_SoilCode, ByRef SoilCase1 As Integer, ByRef EchoString As String, ByRef DR_Side As Integer, ByRef UseStandardFactorB As Boolean, ByRef StandardFactor As Double, ByRef Xcheck As Double) As Double

            Dim Ltext As String = ""
            Dim F_temp As Double = 1.0#

            Dim MyLoadCombinationsIndex As Integer = -1
            ' Clamps the stage to the last index of IsActive. N1 indexes both the elevation Z and
            ' the position X below.
            Dim N1 As Integer = Min(MyN1, MyL.IsActive.GetUpperBound(0))
            Dim favorableLoad As Double = 1
            Dim UseTheSoilCode As Boolean = False
            Dim final_F As Double = 1

            Dim tempString As String
            tempString = " variable load"

            Ltext = Ltext & vbCrLf
            Ltext = Ltext & "* Stage: " & MyN1 & ", Examine vehicle load " & MyIndex & ", name: " & MyL.name & ", at Elev. " & Math.Round(MyL.Z(N1), 3) & vbCrLf
            '--------- load factors procedure ----------

            If UseSoilCode = True Then
                UseTheSoilCode = True
                ' Only the variable-load factors are read for vehicles, whatever the soil case
                ' holds for permanent loads.
                F_temp = tempUserCode.S(SoilCase1).F_LV
                favorableLoad = tempUserCode.S(SoilCase1).F_LVfavor
            Else
                F_temp = 1.0
            End If
            final_F = F_temp

            If DS.UseLoadCombination = True And DS.LoadCombinationIndex >= 0 Then
                Dim MaxCombIndex As Integer
                Try
                    MaxCombIndex = LoadCombinations.GetUpperBound(0)
                    MyLoadCombinationsIndex = DS.LoadCombinationIndex
                    If MyLoadCombinationsIndex > MaxCombIndex Then
                        Ltext = Ltext & "* Load combination " & DS.LoadCombinationIndex & " does not exist, combinations available are " & MaxCombIndex & vbCrLf
                        Ltext = Ltext & "* Normal load factors used, with automatic selection." & vbCrLf
                        GoTo skip_load_combination_part
                    End If

                    ' Reads the VehicleFactors entry at MyIndex of the selected combination, with
                    ' the same Behave codes as the other loads.
                    Select Case LoadCombinations(MyLoadCombinationsIndex).VehicleFactors(MyIndex).Behave
                        Case -1
                            final_F = 0
                            Ltext = Ltext & "* Vehicle load is ignored in load combination " & MyLoadCombinationsIndex & ". LF= 0" & vbCrLf
                            GoTo Skip_AutoProcedure
                        Case 0
                            final_F = F_temp
                            Ltext = Ltext & "* Vehicle load is treated as unfavorable" & tempString & " in load combination " & MyLoadCombinationsIndex & ". LF= " & final_F & vbCrLf
                            GoTo Skip_AutoProcedure
                        Case 1
                            final_F = favorableLoad
                            Ltext = Ltext & "* Vehicle load is treated as favorable " & tempString & " in load combination " & MyLoadCombinationsIndex & ". LF= " & final_F & vbCrLf
                            GoTo Skip_AutoProcedure
                        Case 2
                            Ltext = Ltext & "* Vehicle load is treated automatically in load combination " & MyLoadCombinationsIndex & "." & vbCrLf
                            GoTo skip_load_combination_part
                    End Select
                Catch ex As Exception
                    Ltext = Ltext & "* Load combination " & DS.LoadCombinationIndex & " does not exist." & vbCrLf
                    Ltext = Ltext & "* Normal load factors used, with automatic selection." & vbCrLf

                    GoTo skip_load_combination_part
                End Try
            End If
skip_load_combination_part:

            Dim Xcross As Double = Xcheck
            If DR_Side <= 0 Then
                ' The side is taken per stage, so a vehicle whose X changes between stages can be
                ' unfavorable in one stage and favorable in another.
                If MyL.X(N1) <= Xcross Then 'unfavorable

                    final_F = F_temp
                    Ltext = Ltext & "* Auto Procedure: Excavation on the right, load is on left side. Load is treated as unfavorable" & tempString & " LF=" & final_F & vbCrLf
                Else 'favorable
                    final_F = favorableLoad
                    Ltext = Ltext & "* Auto Procedure: Excavation on the right, load is on right. Load is treated as favorable" & tempString & " LF=" & final_F & vbCrLf

                End If
            Else
                If MyL.X(N1) <= Xcross Then

                    final_F = favorableLoad
                    Ltext = Ltext & "* Auto Procedure: Excavation on the left, load is on left side. Load is treated as favorable" & tempString & " LF=" & final_F & vbCrLf
                Else 'unfavorable

                    final_F = F_temp
                    Ltext = Ltext & "* Auto Procedure: Excavation on the left, load is on right side. Load is treated as unfavorable" & tempString & " LF=" & final_F & vbCrLf

                End If
            End If
Skip_AutoProcedure:

            ' Applied after either the combination or the automatic choice, as for the other load
            ' types.
            If UseStandardFactorB = True Then
                Dim original_F As Double = final_F
                final_F = final_F / StandardFactor
                Ltext = Ltext & "* Load factors standardized by LF= LFbase / LFstandard = " & Math.Round(original_F, 3) & "/" &
                Math.Round(StandardFactor, 3) & "= " & Math.Round(final_F, 3) & vbCrLf
            End If

            Ltext = Ltext & "***** END determination of load factors for line load " & MyIndex & vbCrLf & vbCrLf

            EchoString = EchoString & Ltext
            Return final_F
        End Function
        ''' <summary>
        ''' Sets the vertical end forces on the first and last slices of S and their moment about
        ''' SLP.X. Calc_Tvertical_EndSlice returns TL, TR, EiL and EiR through ByRef arguments. The
        ''' moment adds absolute values of TL times its arm from Xs1 and TR times its arm from Xs2,
        ''' so both ends always add. Example: TL 10, SLP.X 20 and Xs1 5 give 150; TR -4 and Xs2 30
        ''' give 40; total 190.
        ''' </summary>
        Public Sub MomentForces_VerticalEndSoilForces(ByRef SL As SlopeSearch, ByRef ST As Stage, ByVal MyN As Integer,
                                                 ByRef S As SlidingSurface, ByRef GWT As GroundWater, ByRef MyB As Boring,
                                                 ByRef MyW As Wall, ByRef MySoils() As Soil, ByRef tempUserCode As General_SoilCode, ByRef DS As DesignSection, ByRef UseCustomLineMode As Boolean,
                                                 ByRef UseSlopeCodeB As Boolean, ByRef SLP As SlopePoint)
            ' Index of the last slice. S needs at least one slice, since Slices(0) and
            ' Slices(MyNL) are both read; with a single slice both ends refer to the same slice.
            Dim MyNL As Integer = S.Slices.GetUpperBound(0)

            Dim TL As Double
            Dim TR As Double
            Dim EiL As Double
            Dim EiR As Double

            ' Fills TL, TR, EiL and EiR for this stage MyN, using DR_Side and the project's unit
            ' system.
            Calc_Tvertical_EndSlice(SL, ST, MyN, DR_Side, S, GWT, MyB,
                                    MyW, TL, TR, EiL, EiR, DS.ProjectInfo.UnitSystem, MySoils, tempUserCode, DS, UseCustomLineMode, UseSlopeCodeB)
            ' The left end is written only when it carries a force. With TL and EiL both zero,
            ' slice 0 keeps whatever EiL, TL and ZeiL it already had.
            If TL <> 0 Or EiL <> 0 Then
                S.Slices(0).EiL = EiL
                S.Slices(0).TL = TL
                ' ZeiL lies a third of the way from Zs1 towards ZT1: Zs1 2 and ZT1 8 give 4.
                S.Slices(0).ZeiL = S.Slices(0).Zs1 + (S.Slices(0).ZT1 - S.Slices(0).Zs1) / 3
            End If
            ' The right end follows the same rule on the last slice. The moment below still uses
            ' TL and TR even when neither end was written, and zero forces then add nothing.
            If TR <> 0 Or EiR <> 0 Then
                S.Slices(MyNL).EiR = EiR
                S.Slices(MyNL).TR = TR
                ' ZeiR lies a third of the way from Zs2 towards ZT2, matching the left end.
                S.Slices(MyNL).ZeiR = S.Slices(MyNL).Zs2 + (S.Slices(MyNL).ZT2 - S.Slices(MyNL).Zs2) / 3
            End If

            'compute overturning moment of vertical end forces
            S.MexternalVerticalEndsRES = Math.Abs(TL * (SLP.X - S.Slices(0).Xs1)) + Math.Abs(TR * (SLP.X - S.Slices(MyNL).Xs2))

        End Sub

    End Class

End Module
