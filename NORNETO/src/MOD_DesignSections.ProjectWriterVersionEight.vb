' Writes an entire project to the already-open file numbered nFILE as '~'-separated text lines.
' The order is: global project data (soils, borings, tiebacks, slabs, struts, reports, footings,
' costs, expenses, team, wall sections), then one block per design section, then buildings and the
' remaining global libraries, then an optional report template. Most blocks are a count line
' holding an array upper bound (-1 for none) followed by one entry per element. Many fields are
' written only when InputVersion reaches a threshold, so the version passed in decides which lines
' exist and in what order. Text builds up in AA and is flushed with PrintLine at several points,
' so the file is written in chunks.
Option Strict Off
Imports NORNETO.FRM_Reports
Imports NORNETO.FRM_REPORTS_BASE
Imports NORNETO.REPORT_SEGMENT

Imports System.IO.Ports
Imports System.IO
Imports System.Math

Partial Module MOD_DesignSections

    ''' <summary>
    ''' Serializes the project and its design sections to file nFILE in the layout for InputVersion.
    ''' Besides DS, it reads module-level collections directly (Soils, Borings, Tiebacks, MyReports,
    ''' Buildings and others). DS must have at least element 0, because the cost table and team data
    ''' use DS(0). ResultsExistB, ResultsFileString and TimeSavedS are written as text only, from
    ''' 8.13 on. AA is cleared after each PrintLine, so the returned string is always empty and the
    ''' data leaves only through the file.
    ''' </summary>
    Function GetMyInputToText_V8(ByVal InputVersion As Double, ByRef DS() As DesignSection, ByRef GI As ProjectInformation, ByVal ResultsExistB As Boolean, ByRef ResultsFileString As String, ByRef TimeSavedS As String, ByRef nFILE As Integer) As String
        Dim i, NDS, J, k As Integer
        Dim AA As String
        Dim stS As String
        Dim caS As String
        Dim n As Integer


        Dim NM As String

        ' Field separator for values that share one line; records end with vbCrLf.
        caS = "~"

        ' The first line of the output is the version number, which sets the rest of the layout.
        AA = InputVersion & vbCrLf

        ProjectInfoToString(AA, GI, caS)

        ' This call is not in a Try, unlike the ones for tiebacks, slabs and struts, so Soils must
        ' already be allocated. An upper bound of 2 writes "2" followed by three soil records.
        n = Soils.GetUpperBound(0)
        AA = AA & n & vbCrLf
        For i = 0 To n
            SoilToString(AA, Soils(i), caS, InputVersion)
        Next i
        ' Both automatic Kp settings go on one line joined by '~'.
        If InputVersion >= 6.13 Then
            AA = AA & Auto_SoilKP & caS & Auto_SoilKP_Caquot & vbCrLf
        End If

        ' Borings are written as a plain count and then looped from 1, unlike the 0-based
        ' upper-bound counts used elsewhere.
        AA = AA & Nborings & vbCrLf


        For i = 1 To Nborings
            BoringToString(AA, Borings(i), caS)
        Next i

        ' GetUpperBound on a Nothing array throws, and the catch turns that into -1, so an
        ' unallocated list writes "-1" and no records. The same pattern repeats for slabs, struts,
        ' footings and most per-section lists.
        Try
            n = Tiebacks.GetUpperBound(0)
        Catch ex As Exception
            n = -1
        End Try
        AA = AA & n & vbCrLf

        If n >= 0 Then
            For i = 0 To n
                MOD_Tiebacks.TiebackToString(AA, Tiebacks(i), caS, InputVersion)
            Next i

        End If

        Try
            n = Slabs.GetUpperBound(0)
        Catch ex As Exception
            n = -1
        End Try

        AA = AA & n & vbCrLf
        If n >= 0 Then
            For i = 0 To n
                MOD_Slabs.SlabToString(AA, Slabs(i), caS, InputVersion)
            Next i

        End If

        Try
            n = Struts.GetUpperBound(0)
        Catch ex As Exception
            n = -1
        End Try

        AA = AA & n & vbCrLf
        If n >= 0 Then
            For i = 0 To n
                MOD_Struts.StrutToString(AA, Struts(i), caS, InputVersion)
            Next i
        End If

        If InputVersion >= 7.1 Then
            ' User soil codes arrive as a finished string and are appended as they are.
            stS = MOD_SoilCodes.SoilCodesToString(MOD_SoilCodes.UserSoilCodes, caS, InputVersion)
            AA = AA & stS
        End If

        ' Marker line that separates the soil and support data from the report data.
        AA = AA & "***** REPORT DATA**** " & vbCrLf

        n = MyReports.GetUpperBound(0)

        AA = AA & n & vbCrLf

        ' First pass over MyReports writes each full report record.
        For i = 0 To n
            PrintReport_ToString(MyReports(i), AA, caS)
        Next

        ' Second pass writes the count again, then one PrintSlopeDetail value per report, each on
        ' its own line.
        n = MyReports.GetUpperBound(0)
        AA = AA & n & vbCrLf
        For i = 0 To n
            AA = AA & MyReports(i).PrintSlopeDetail & vbCrLf
        Next

        'Footings
        Try
            n = Footings.GetUpperBound(0)
        Catch ex As Exception
            n = -1
        End Try

        AA = AA & n & vbCrLf
        If n >= 0 Then
            For i = 0 To n
                MOD_Footings.FootingToString(AA, Footings(i), caS, InputVersion)
            Next
        End If

        Dim TableFormat As String = ""
        Dim CostFile As String

        ' The cost table file is found relative to ParentDirectory and is only used as a source
        ' when writing the general cost data from 8.073 on.
        CostFile = ParentDirectory & "TXTdata\GEN_COST_TABLE_SHORT.csv"

        AA = AA & "****** COST OPTIONS ******" & vbCrLf

        ' Any exception here is caught without a message, so saving goes on with the next section.
        Try
            MOD_COST.Deep_Cost_Options_To_String(AA, DEEP_COST(0), caS)
        Catch ex As Exception

        End Try

        If InputVersion >= 8.073 Then
            Try
                TableFormat = ""
                ' Fills TableFormat instead of AA, using the unit system of the first design
                ' section. The text is appended only if the call succeeds.
                MOD_COST.Default_GeneralCost_To_String(DEEP_COST(0), CostFile, TableFormat, DS(0).ProjectInfo.UnitSystem, caS)
                AA = AA & TableFormat
            Catch ex As Exception
                MsgBox("ERROR Writing Full Cost Data" & vbCrLf & ex.ToString, vbOKOnly, "DEEP: ERROR WRITING FILE")
            End Try
        End If

        AA = AA & " ********* EXPENSES **** " & vbCrLf
        Try
            MOD_ProjectManagement.GeneralExpensesToString(MOD_ProjectManagement.Expenses, AA, caS)
        Catch ex As Exception
            MsgBox(ex.ToString, vbOKOnly, "DEEP: ERROR WRITING EXPENSE TRACK DATA")
        End Try

        Try
            ' Team data is passed DS(0), so the first design section must exist.
            MOD_ProjectManagement.TEAM_TO_STRING(AA, MOD_ProjectManagement.TEAM, caS, DS(0))
        Catch ex As Exception
            MsgBox(ex.ToString, vbOKOnly, "DEEP: ERROR WRITING CONSTRUCTION TEAM DATA")
        End Try

        If InputVersion >= 8.08 Then
            AA = AA & "WALL SECTION DATA, VER 8.08 OR GREATER" & vbCrLf

            ' Project-wide wall sections are written here. The per-section wall sections are
            ' written later by DS_WallSectionsToString.
            n = WallSections.GetUpperBound(0)

            AA = AA & n & vbCrLf
            For i = 0 To n
                WallToString(AA, WallSections(i), caS, InputVersion)
            Next
            AA = AA & "RETAINING WALL SECTION DATA, VER 8.08 OR GREATER" & vbCrLf

            n = RT_WallSections.GetUpperBound(0)

            AA = AA & n & vbCrLf
            For i = 0 To n
                ' Retaining wall sections use the global GeneralInfo. The per-section ones further
                ' down use that section's ProjectInfo.
                NM = MOD_RT_WALL.RT_WallToString(RT_WallSections(i), caS, InputVersion, GeneralInfo)
                AA = AA & NM
            Next

            AA = AA & "END RT WALL SECTION DATA" & vbCrLf
        End If

        ' dummy serves as a second counter for PrescribedLoads, Soil_Changes, the column bound of
        ' the 2D arrays, buildings and wale sections.
        Dim dummy As Integer = -1

        NDS = DS.GetUpperBound(0)
        ' The design-section count has no vbCrLf. PrintLine ends the line when it flushes all
        ' global data up to this point.
        AA = AA & NDS
        PrintLine(nFILE, AA)
        AA = ""
        For k = 0 To NDS

            AA = AA & "***** DESIGN SECTION DATA: " & k & vbCrLf
            ' Replaces an empty name with a single space so the name line is never blank. This
            ' also changes DS(k).Name in memory.
            If DS(k).Name = "" Then DS(k).Name = " "
            AA = AA & DS(k).Name & vbCrLf


            AA = AA & DS(k).AngleFromY & vbCrLf
            AA = AA & DS(k).MySteelCode & vbCrLf

            AA = AA & DS(k).MySupportSteelCodeALL & vbCrLf
            AA = AA & DS(k).MySupportSteelCodeULT & vbCrLf
            If InputVersion >= 8.112 Then
                AA = AA & DS(k).UseServiceConcreteCodeIfApplicable & vbCrLf
            End If

            If InputVersion >= 8.178 Then
                AA = AA & DS(k).UserDrivingSide & caS & DS(k).ProblemType & vbCrLf
            End If

            ProjectInfoToString(AA, DS(k).ProjectInfo, caS)
            ' Saving also copies ProjectInfo into MyInfo, as a side effect on the caller's data.
            DS(k).MyInfo = DS(k).ProjectInfo
            n = DS(k).MyWall.GetUpperBound(0)
            ' For versions below 6, the count is forced to 0 and only MyWall(0) is written,
            ' whatever the array length.
            If InputVersion < 6 Then
                n = 0
            End If
            AA = AA & n & vbCrLf
            For i = 0 To n
                WallToString(AA, DS(k).MyWall(i), caS, InputVersion)
            Next
            If InputVersion >= 8.03 Then
                Try
                    n = DS(k).RT_Wal.GetUpperBound(0)
                Catch ex As Exception
                    n = -1
                End Try

                AA = AA & n & vbCrLf
                If n >= 0 Then
                    For i = 0 To n
                        NM = MOD_RT_WALL.RT_WallToString(DS(k).RT_Wal(i), caS, InputVersion, DS(k).ProjectInfo)
                        AA = AA & NM
                    Next
                End If
            End If

            If InputVersion >= 8.08 Then
                NM = DS_WallSectionsToString(DS(k), caS)
                AA = AA & NM
            End If

            Try
                n = DS(k).Water.GetUpperBound(0)
            Catch ex As Exception
                n = -1
            End Try
            ' As with walls, versions below 6 write a count of 0 and one water record.
            If InputVersion < 6 Then
                n = 0
            End If
            AA = AA & n & vbCrLf
            If n >= 0 Then
                For i = 0 To n
                    WaterToString(AA, DS(k).Water(i), caS, InputVersion)
                Next
            End If
            dummy = -1
            Try
                n = DS(k).Supports.GetUpperBound(0)
            Catch ex As Exception
                n = -1
            End Try
            ' The support count is written for every version, but the support records follow only
            ' from 8.01 on. For example, a section with three supports saved as 7.5 writes "2"
            ' with nothing after it.
            AA = AA & n & vbCrLf
            If InputVersion >= 8.01 Then
                If n >= 0 Then
                    For i = 0 To n
                        SupportToString(AA, DS(k).Supports(i), caS, InputVersion)
                    Next i
                End If
            End If


            Try
                n = DS(k).Stages.GetUpperBound(0)
            Catch ex As Exception
                n = -1
            End Try
            AA = AA & n & vbCrLf
            If n >= 0 Then
                For i = 0 To n
                    ' Stage serialization receives the whole design section, not just the stage.
                    StageToString(AA, DS(k).Stages(i), caS, DS(k), InputVersion)
                Next
            End If
            ' Trims the in-memory Surfaces array to one element, and that element's Px and Pz to
            ' one point each. Nothing from Surfaces is written in this block.
            ReDim Preserve DS(k).Surfaces(0)

            ReDim Preserve DS(k).Surfaces(0).Px(0)
            ReDim Preserve DS(k).Surfaces(0).Pz(0)

            If InputVersion >= 6.01 Then
                ' The UseRightWall flag comes first, so the right-wall stage count and records
                ' appear only when this line is True.
                AA = AA & DS(k).UseRightWall & vbCrLf
                If DS(k).UseRightWall = True Then
                    Try
                        n = DS(k).StagesR.GetUpperBound(0)
                    Catch ex As Exception
                        n = -1
                    End Try
                    AA = AA & n & vbCrLf
                    If n >= 0 Then
                        For i = 0 To n
                            StageToString(AA, DS(k).StagesR(i), caS, DS(k), InputVersion)
                        Next i
                    End If
                End If

            End If
            dummy = -1
            Try
                n = DS(k).Surcharges.GetUpperBound(0)
            Catch ex As Exception
                n = -1
            End Try
            ' Surcharges follow the same rule as supports: the count is always written, the
            ' records only from 8.01 on.
            AA = AA & n & vbCrLf
            If InputVersion >= 8.01 Then
                If n >= 0 Then
                    For i = 0 To n
                        ' The stage upper bound passed here is read outside any Try, so Stages
                        ' must be allocated when surcharges exist.
                        SurchargeToString(AA, DS(k).Surcharges(i), caS, InputVersion, DS(k).Stages.GetUpperBound(0))
                    Next
                End If
            End If
            dummy = -1
            Try
                n = DS(k).LineLoads.GetUpperBound(0)
            Catch ex As Exception
                n = -1
            End Try
            AA = AA & n & vbCrLf
            If InputVersion >= 8.01 Then
                If n >= 0 Then
                    For i = 0 To n
                        LineLoadToString(AA, DS(k).LineLoads(i), caS, InputVersion)
                    Next
                End If
            End If

            ' One AnalyzeSlopeStability flag per stage, after the stage count. The same block is
            ' written again after the FootingUsed matrix.
            n = DS(k).Stages.GetUpperBound(0)
            AA = AA & n & vbCrLf
            For i = 0 To n
                AA = AA & DS(k).Stages(i).AnalyzeSlopeStability & vbCrLf
            Next
            ' The slope-search count is fixed at 0, so only SlopeSR(0) is written even if the
            ' array holds more entries.
            n = 0
            AA = AA & n & vbCrLf
            For i = 0 To n
                SlopeSearch_ToString(AA, DS(k).SlopeSR(i), caS, InputVersion)
            Next

            AA = AA & DS(k).Auto_Redesign_Supports & vbCrLf
            AA = AA & DS(k).Auto_Redesign_Wall & vbCrLf
            n = DS(k).DEEP_RED.GetUpperBound(0)
            AA = AA & n & vbCrLf
            For i = 0 To n
                RedesignToString(AA, DS(k).DEEP_RED(i), caS, InputVersion)
            Next

            If InputVersion >= 6.01 Then
                Try
                    dummy = -1
                    ' An empty or Nothing array both end in the catch: the Throw handles the empty
                    ' case and GetUpperBound the Nothing case. The catch writes -1 as the count.
                    dummy = DS(k).PrescribedLoads.GetUpperBound(0)
                    If dummy < 0 Then
                        Throw New Exception
                    End If
                    AA = AA & dummy & vbCrLf
                    For i = 0 To dummy
                        PrescribedLoadToString(AA, DS(k).PrescribedLoads(i), caS)
                    Next
                Catch ex As Exception
                    dummy = -1
                    AA = AA & dummy & vbCrLf
                End Try
            End If

            If InputVersion >= 6.15 Then
                Try
                    dummy = -1
                    ' Same scheme as prescribed loads. Each soil change comes back as a string
                    ' that is appended as it is.
                    dummy = DS(k).Soil_Changes.GetUpperBound(0)
                    If dummy < 0 Then
                        Throw New Exception
                    End If
                    AA = AA & dummy & vbCrLf
                    For i = 0 To dummy
                        stS = SoilChange_ToString(DS(k).Soil_Changes(i), caS, InputVersion)
                        AA = AA & stS
                    Next
                Catch ex As Exception
                    dummy = -1
                    AA = AA & dummy & vbCrLf
                End Try
            End If
            If InputVersion >= 7.07 Then
                stS = StatisticsToString(InputVersion, caS, DS(k))
                AA = AA & stS
            End If
            AA = AA & DS(k).BoringIndex & vbCrLf


            Try
                ' For 2D arrays, the header line is "rows~cols" as upper bounds, then one line per
                ' row with its values joined by '~'. For example, bounds (1,2) give "1~2" followed
                ' by two lines of three values each.
                n = DS(k).BuildingUsed.GetUpperBound(0)
                dummy = DS(k).BuildingUsed.GetUpperBound(1)
                AA = AA & n & caS & dummy & vbCrLf
                If (n >= 0 And dummy >= 0) Then
                    For J = 0 To n
                        For i = 0 To dummy
                            ' Only the last column ends the line. The others are followed by the
                            ' separator.
                            If i < dummy Then
                                AA = AA & DS(k).BuildingUsed(J, i) & caS
                            Else
                                AA = AA & DS(k).BuildingUsed(J, i) & vbCrLf
                            End If
                        Next
                    Next
                End If
            Catch ex As Exception
                ' If the array is missing or not two-dimensional, the catch writes "-1~-1" in
                ' place of the matrix.
                n = -1
                dummy = -1
                AA = AA & n & caS & dummy & vbCrLf
            End Try

            Try
                n = DS(k).FootingUsed.GetUpperBound(0)
                dummy = DS(k).FootingUsed.GetUpperBound(1)
                AA = AA & n & caS & dummy & vbCrLf
                If (n >= 0 And dummy >= 0) Then
                    For J = 0 To n
                        For i = 0 To dummy
                            If i < dummy Then
                                AA = AA & DS(k).FootingUsed(J, i) & caS
                            Else
                                AA = AA & DS(k).FootingUsed(J, i) & vbCrLf
                            End If
                        Next
                    Next
                End If
            Catch ex As Exception
                n = -1
                dummy = -1
                AA = AA & n & caS & dummy & vbCrLf
            End Try

            ' The stage count and per-stage slope-stability flags are repeated here in the same
            ' form as the earlier block.
            n = DS(k).Stages.GetUpperBound(0)
            AA = AA & n & vbCrLf
            For i = 0 To n
                AA = AA & DS(k).Stages(i).AnalyzeSlopeStability & vbCrLf
            Next

            If InputVersion >= 8.074 Then
                AA = AA & DS(k).UseSlopeFSforClough & vbCrLf
            End If

            If InputVersion >= 8.082 Then
                AA = AA & DS(k).UseSoilBonds & vbCrLf
            End If

            If InputVersion >= 8.084 Then
                AA = AA & DS(k).SizeStandard & vbCrLf
            End If

            If InputVersion >= 8.086 Then
                AA = AA & DS(k).CopyParatieDirectory & vbCrLf
            End If

            If InputVersion >= 8.089 Then
                ' Iterations and mesh setting share one line.
                AA = AA & DS(k).PARATIE_Iterations & caS & DS(k).PARATIE_Mesh & vbCrLf
            End If


            If InputVersion >= 8.09 Then
                Try
                    n = DS(k).MAT_Changes.GetUpperBound(0)
                Catch ex As Exception
                    n = -1
                End Try
                AA = AA & n & vbCrLf
                If n >= 0 Then
                    For i = 0 To n
                        ' Each material change serializes itself with the separator, through its
                        ' own ToString overload.
                        NM = DS(k).MAT_Changes(i).ToString(caS)
                        AA = AA & NM
                    Next
                End If
            End If
            If InputVersion >= 8.098 Then
                AA = AA & DS(k).AutoTiebackMethod & caS & DS(k).AutoTiebackZuser & vbCrLf
            End If
            If InputVersion >= 8.099 Then
                AA = AA & DS(k).UseActualKpEquationsInParatie & vbCrLf
            End If
            If InputVersion >= 8.102 Then
                AA = AA & DS(k).LinkToDesignSection & caS & DS(k).LinkIndex & vbCrLf
            End If

            If InputVersion >= 8.105 Then
                AA = AA & DS(k).ConcCodeIndex & vbCrLf
            End If

            If InputVersion >= 8.106 Then
                AA = AA & DS(k).MySupportConcCodeALL & caS & DS(k).MySupportConcCodeULT & vbCrLf
            End If

            If InputVersion >= 8.109 Then
                AA = AA & DS(k).IncludeInReport & vbCrLf
            End If


            If InputVersion >= 8.11 Then
                AA = AA & DS(k).UseLoadCombination & caS & DS(k).LoadCombinationIndex & vbCrLf
            End If
            If InputVersion >= 8.111 Then
                AA = AA & DS(k).Auto_SoikKo_Paratie & vbCrLf
            End If
            If InputVersion >= 8.114 Then
                AA = AA & DS(k).OptionSolveUntilStage & caS & DS(k).OptionSolveUntilStageNumber & vbCrLf
            End If
            If InputVersion >= 8.126 Then
                AA = AA & DS(k).DoNotPerformStructuralDesign & vbCrLf
            End If
            If InputVersion >= 8.127 Then
                AA = AA & DS(k).ExamineHighSeismicReinfRequire & vbCrLf
            End If

            If InputVersion >= 8.133 Then
                Try
                    n = DS(k).MomentLoads.GetUpperBound(0)
                Catch ex As Exception
                    n = -1
                End Try
                AA = AA & n & vbCrLf
                If n >= 0 Then
                    For i = 0 To n
                        NM = DS(k).MomentLoads(i).ToString(caS, InputVersion)
                        AA = AA & NM
                    Next
                End If
            End If

            If InputVersion >= 8.138 Then
                AA = AA & DS(k).Crack_AllowWidth_LongTerm & caS & DS(k).Crack_AllowWidth_ShortTerm & vbCrLf
            End If

            ' Soil nails are written for every version; SoilNailsToString gets the version and
            ' appends to AA itself.
            SoilNailsToString(DS(k), caS, AA, InputVersion)

            If InputVersion >= 8.16 Then
                NM = MOD_WallElements.WallElementsToString(DS(k).WallElements, caS, InputVersion)
                AA = AA & NM
            End If
            If InputVersion >= 8.167 Then
                AA = AA & DS(k).ControlESP & vbCrLf
            End If

            If InputVersion >= 8.171 Then
                NM = CustomSurfaceLinesToString(DS(k), caS, InputVersion)
                AA = AA & NM
            End If

            ' Custom slope surfaces are appended without a version check, between the 8.171 and
            ' 8.177 blocks.
            NM = MOD_SlopeStabl.CustomSlopeSurfacesToString(DS(k), caS, InputVersion)
            AA = AA & NM


            If InputVersion >= 8.177 Then
                NM = CustomPorePressureLinesToString(DS(k), caS, InputVersion)
                AA = AA & NM
            End If
            If InputVersion >= 8.179 Then
                NM = MOD_WaleBeams.WalebeamsToString(DS(k).WaleBeams, caS, InputVersion)
                AA = AA & NM
            End If
            If InputVersion >= 8.183 Then
                AA = AA & DS(k).OptionNoTension & vbCrLf
            End If
            If InputVersion >= 8.188 Then
                AA = AA & DS(k).CustomSoilLineTablePosition & caS & DS(k).UseCustomResultAxisElevation & caS & DS(k).CustomAxisElevationDifference & vbCrLf
            End If

            If InputVersion >= 9.03 Then
                SoilReinfToString(DS(k), caS, AA, InputVersion)
            End If

            If InputVersion >= 9.04 Then
                AA = AA & SoilNailFacingsToString(InputVersion, DS(k).SoilNailFacings, caS)
            End If


            ' The end marker has no vbCrLf. The PrintLine that follows ends the line.
            If InputVersion >= 8.14 Then
                AA = AA & "*End design section data for DS " & k
            End If

            ' Each design section is flushed and AA cleared, so the buffer holds at most one
            ' section at a time.
            PrintLine(nFILE, AA)
            AA = ""

        Next k

        If InputVersion >= 9.045 Then
            NM = ""
            ' Thrust options follow the last design section and share the next chunk with the
            ' building data.
            NM = ThrustOptionsToString(caS, InputVersion)
            AA = AA & NM
        End If

        AA = AA & "**** BUILDING DATA *****" & vbCrLf

        If InputVersion > 5 Then

            Try
                dummy = -1
                dummy = Buildings.GetUpperBound(0)
                ' Throwing on an empty array sends it to the catch, which writes -1 as the count.
                ' When dummy is 0 or more, the exception came from serialization, and a message is
                ' shown without appending the building text.
                If dummy < 0 Then
                    Throw New Exception
                End If
                TableFormat = ""
                AA = AA & dummy & vbCrLf
                For i = 0 To dummy
                    ' Buildings fill TableFormat, which is appended after the count only when
                    ' every building succeeds.
                    Building_ToString(Buildings(i), TableFormat, Buildings(i).ShortVersion, caS, InputVersion)
                Next

                AA = AA & TableFormat

            Catch ex As Exception
                If dummy < 0 Then
                    AA = AA & dummy & vbCrLf
                Else
                    MsgBox(ex.ToString, vbOKOnly, "DEEP: ERROR Saving Building Data")
                End If
            End Try


        End If


        If InputVersion >= 8.14 Then
            ' Closes the chunk, which PrintLine then writes together with the thrust options and
            ' building data.
            AA = AA & "* End Building data"
        End If


        PrintLine(nFILE, AA)
        AA = ""

        If InputVersion >= 8.063 Then
            Try
                dummy = WaleSections.GetUpperBound(0)
            Catch ex As Exception
                dummy = -1
            End Try
            AA = AA & "** WALE SECTIONS **" & vbCrLf
            AA = AA & dummy & vbCrLf
            ' A failure partway through the loop keeps the wale sections appended so far and shows
            ' a message.
            If dummy >= 0 Then
                Try
                    For i = 0 To dummy
                        NM = MOD_Wales.WaleSectionToString(WaleSections(i), caS, InputVersion)
                        AA = AA & NM
                    Next
                Catch ex As Exception
                    MsgBox("Error saving wls data", vbOKOnly, "DeepXcav: Error saving")
                End Try
            End If

        End If

        If InputVersion >= 8.063 Then
            Try
                AA = AA & "** 3D DATA *** VERSION 8.063 OR GREATER" & vbCrLf
                ' All 3D collections are passed together and come back as one string.
                NM = Structures3D_ToString(caS, NODES, NODES_VAR, WallPerimeters, Struts3D, Anchors3D, Slabs3D, WaleSegments, Surfaces3D, Perimeters3D)
                AA = AA & NM
            Catch ex As Exception
                MsgBox("Error saving 3D data", vbOKOnly, "DeepXcav: Error saving")
            End Try
        End If

        If InputVersion >= 8.068 Then
            Try
                ' Only the first pile setting is written.
                NM = PileSettings(0).PileSettingToString(caS, InputVersion)
                AA = AA & NM
            Catch ex As Exception
                MsgBox("Error saving pls data", vbOKOnly, "DeepXcav: Error saving")
            End Try
        End If

        If InputVersion >= 8.075 Then
            Try
                NM = UniformAreaSurcharges_ToString(UniformAreaSurcharges, caS)
                AA = AA & NM
            Catch ex As Exception
                MsgBox("Error saving uniform surcharges", vbOKOnly, "DeepXcav: Error saving")
            End Try
        End If

        If InputVersion >= 8.076 Then
            Try
                NM = SurchargeGrids_ToString(SurchargeGrids, caS)
                AA = AA & NM
            Catch ex As Exception
                MsgBox("Error saving surcharge grid data", vbOKOnly, "DeepXcav: Error saving")
            End Try
        End If

        If InputVersion >= 8.077 Then
            Try
                NM = PointLoads_ToString(PointLoads, caS)
                AA = AA & NM
            Catch ex As Exception
                MsgBox("Error saving point loads", vbOKOnly, "DeepXcav: Error saving")
            End Try
        End If

        If InputVersion >= 8.078 Then
            Try
                NM = Vehicles_ToString(Vehicles, caS)
                AA = AA & NM
            Catch ex As Exception
                MsgBox("Error saving vehicle data", vbOKOnly, "DeepXcav: Error saving")
            End Try
        End If

        If InputVersion >= 8.08 Then
            Try
                NM = MOD_Materials.Materials_ToString(caS, InputVersion)
                AA = AA & NM
            Catch ex As Exception
                MsgBox("Error saving material data", vbOKOnly, "DeepXcav: Error saving")
            End Try
        End If
        If InputVersion >= 8.094 Then
            ' Three global adjustment switches are written on a single line.
            AA = AA & EnableSlopeAngleAdjust & caS & EnableEqKpChanges & caS & EnableWallFrictionAdjust & vbCrLf
        End If

        If InputVersion >= 8.1 Then
            Try
                NM = MOD_Lagging.TimberLaggingToString(TimberLaggingSections, caS, InputVersion)
                AA = AA & NM
            Catch ex As Exception
                MsgBox("Error saving timber lagging sections", vbOKOnly, "DeepXcav: Error saving")
            End Try
            Try
                NM = MOD_Lagging.ConcreteLaggingsToString(ConcreteLaggingSections, caS, InputVersion)
                AA = AA & NM
            Catch ex As Exception
                MsgBox("Error saving concrete lagging sections", vbOKOnly, "DeepXcav: Error saving")
            End Try
        End If

        If InputVersion >= 8.11 Then
            Try
                NM = MOD_LoadCombinations.LoadCombinationsToString(LoadCombinations, caS)
                AA = AA & NM
            Catch ex As Exception
                MsgBox("Error saving load combinations", vbOKOnly, "DeepXcav: Error saving")
            End Try
        End If

        If InputVersion >= 8.112 Then
            Try
                AA = AA & UseCodeMode & caS & CodeModeIndex & vbCrLf
            Catch ex As Exception
            End Try
        End If

        If InputVersion >= 8.13 Then
            Try
                ' The results flag, the results file reference and the saved time share one line.
                ' Any exception is ignored.
                AA = AA & ResultsExistB & caS & ResultsFileString & caS & TimeSavedS & vbCrLf
            Catch ex As Exception
            End Try
        End If

        If InputVersion >= 8.146 Then
            Try
                NM = ""
                HelicalAnchorsToString(NM, HelicalAnchors, caS, InputVersion)
                AA = AA & NM
            Catch ex As Exception
                ' If the helical anchors fail to serialize, the global HelicalAnchors is reset to
                ' defaults in memory and the defaults are written in their place.
                MsgBox("Error saving helical anchor data. Data reset and saved." & vbCrLf & ex.ToString, vbOKOnly, "DeepXcav: Error saving")
                SetDefault_HelicalAnchors(HelicalAnchors, GeneralInfo.UnitSystem)
                NM = ""
                HelicalAnchorsToString(NM, HelicalAnchors, caS, InputVersion)
                AA = AA & NM
            End Try

        End If

        If InputVersion >= 8.181 Then
            NM = MOD_ImportCPT.CPTToString(CPTlogs, caS, InputVersion)
            AA = AA & NM
        End If

        If InputVersion >= 9.01 Then
            ' A new SlurryCombination is used only to call SaveCombsToString on the global SLcomb
            ' list.
            Dim tmpComb As New MOD_SlurryTrench.SlurryCombination
            NM = tmpComb.SaveCombsToString(SLcomb, InputVersion, caS)
            AA = AA & NM
        End If

        If InputVersion >= 9.03 Then
            ' The reinforcement libraries are nested. GeoGrids are written only when SteelStrips
            ' exists, and Geotextiles only when both exist, so a Nothing list also drops every
            ' list after it.
            If SteelStrips Is Nothing Then
            Else
                NM = SteelStripsToString(SteelStrips, caS, InputVersion)
                AA = AA & NM
                If GeoGrids Is Nothing Then
                Else
                    NM = GeoGridsToString(GeoGrids, caS, InputVersion)
                    AA = AA & NM
                    If Geotextiles Is Nothing Then
                    Else
                        NM = GeoTextilesToString(Geotextiles, caS, InputVersion)
                        AA = AA & NM
                    End If
                End If
            End If
        End If

        If InputVersion >= 9.041 Then
            AA = AA & BearingPlatesToString(BearingPlates, InputVersion, caS)
        End If

        If InputVersion >= 9.053 Then
            AA = AA & PaperStyleOptionsToString(InputVersion)
        End If

        If InputVersion >= 9.054 Then
            AA = AA & UserCustomGraphsToString(CustomUserGraphs, caS, InputVersion)
        End If

        If InputVersion >= 8.14 Then
            AA = AA & "* End main file data"
        End If

        ' Flushes everything written after the building data.
        PrintLine(nFILE, AA)
        AA = ""

        If InputVersion >= 8.111 Then
            ' The report template XML is written between form-feed characters. If writeXMLString
            ' throws, a fixed placeholder sentence is written in its place.
            AA = AA & vbFormFeed & vbCrLf

            Try
                NM = FRM_Reports.defaultTemplate.writeXMLString()
            Catch ex As Exception
                NM = "No REPORT template to be saved"
            End Try

            AA = AA & NM & vbCrLf

            AA = AA & vbFormFeed
        End If
        ' Final flush. Below 8.111, AA is already empty here, so this writes an empty line.
        PrintLine(nFILE, AA)
        AA = ""
        Return AA
    End Function


End Module
