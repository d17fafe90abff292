' Serializes a design section and the module-level collections it draws on into one
' newline-separated text in a fixed order. The function builds the text in its own return
' variable, which is passed ByRef to each per-item writer so that each writer appends its record
' in place. Each collection is preceded by a line holding its upper bound, or -1 when it is
' missing or empty. Fields within a record are joined by a separator chosen from the version.
' Writing also changes state: the passed section's name, surfaces and AngleFromY, and the shared
' user soil code list.
Partial Module MOD_DesignSections

    ''' <summary>
    ''' The version argument is ignored and replaced by 7.1, so every version test below resolves as
    ''' for 7.1. DS is ByRef, so the edits made here to its name, surfaces and AngleFromY stay with
    ''' the caller's section after the call returns.
    ''' </summary>
    Public Function GetMyInputToText_V7_1(ByVal InputVERSION As Double, ByRef DS As DesignSection) As String

        InputVERSION = 7.1


        ' The first line of the text is the version number; every later section is appended after
        ' it.
        GetMyInputToText_V7_1 = CStr(InputVERSION) & vbCrLf


        Dim i, t, KMax As Integer
        Dim GetTabs As String
        Dim MySection As String

        Dim MyChar As String

        ' With the version fixed at 7.1, the separator is always the tilde. The comma applies only
        ' to versions up to 5.14.
        If InputVERSION <= 5.14 Then
            MyChar = ","
        Else
            MyChar = "~"
        End If

        ' The section is named "Section 1" while it is written, and renamed "Section 0" at the
        ' end. A caller will therefore see "Section 0" afterwards.
        DS.Name = "Section 1"
        GetMyInputToText_V7_1 = GetMyInputToText_V7_1 & DS.MySteelCode & vbCrLf
        GetMyInputToText_V7_1 = GetMyInputToText_V7_1 & DS.MySupportSteelCodeALL & vbCrLf
        GetMyInputToText_V7_1 = GetMyInputToText_V7_1 & DS.MySupportSteelCodeULT & vbCrLf


        ProjectInfoToString(GetMyInputToText_V7_1, DS.ProjectInfo, MyChar)
        ' This has no Try, unlike the later blocks. An empty wall array gives -1, so the loop
        ' below writes no walls.
        KMax = DS.MyWall.GetUpperBound(0)

        ' Versions below 6 would write only the first wall. This never happens at 7.1.
        If InputVERSION < 6 Then KMax = 0
        GetMyInputToText_V7_1 = GetMyInputToText_V7_1 & KMax & vbCrLf

        Dim k As Integer

        For k = 0 To KMax
            Call WallToString(GetMyInputToText_V7_1, DS.MyWall(k), MyChar, InputVERSION)
        Next k

        ' Soils is a module-level array, not part of DS. Its upper bound is written as the count
        ' line.
        KMax = Soils.GetUpperBound(0)

        GetMyInputToText_V7_1 = GetMyInputToText_V7_1 & KMax & vbCrLf

        For k = 0 To KMax
            Call SoilToString(GetMyInputToText_V7_1, Soils(k), MyChar, InputVERSION)
        Next k

        ' The automatic earth pressure flags are written from version 6.13 on, as one
        ' separator-joined line.
        If InputVERSION >= 6.13 Then GetMyInputToText_V7_1 = GetMyInputToText_V7_1 & Auto_SoilKP & MyChar & Auto_SoilKP_Caquot & vbCrLf

        ' Unlike the other blocks, borings are counted from 1. Nborings itself is written, and
        ' Borings(0) is never emitted; for example, Nborings = 3 writes "3" and then Borings(1)
        ' through Borings(3).
        GetMyInputToText_V7_1 = GetMyInputToText_V7_1 & Nborings & vbCrLf
        For i = 1 To Nborings

            Call BoringToString(GetMyInputToText_V7_1, Borings(i), MyChar)

        Next i

        ' If Tiebacks was never allocated, GetUpperBound throws and -1 is written with no records.
        ' With three tiebacks, the line "2" is followed by three tieback records.
        Try
            KMax = Tiebacks.GetUpperBound(0)
        Catch ex As Exception
            KMax = -1
        End Try

        GetMyInputToText_V7_1 = GetMyInputToText_V7_1 & KMax & vbCrLf
        If KMax >= 0 Then
            For i = 0 To KMax
                Call TiebackToString(GetMyInputToText_V7_1, Tiebacks(i), MyChar, InputVERSION)
            Next i
        End If

        Try
            KMax = Slabs.GetUpperBound(0)
        Catch ex As Exception
            KMax = -1
        End Try

        GetMyInputToText_V7_1 = GetMyInputToText_V7_1 & KMax & vbCrLf
        If KMax >= 0 Then
            For i = 0 To KMax
                Call SlabToString(GetMyInputToText_V7_1, Slabs(i), MyChar, InputVERSION)
            Next i
        End If

        Try
            KMax = Struts.GetUpperBound(0)
        Catch ex As Exception
            KMax = -1
        End Try

        GetMyInputToText_V7_1 = GetMyInputToText_V7_1 & KMax & vbCrLf
        If KMax >= 0 Then
            For i = 0 To KMax
                Call StrutToString(GetMyInputToText_V7_1, Struts(i), MyChar, InputVERSION)
            Next i
        End If

        Try
            ' Water uses the same -1 fallback. The version-below-6 override that would force a
            ' single entry does not apply at 7.1.
            KMax = DS.Water.GetUpperBound(0)
        Catch ex As Exception
            KMax = -1
        End Try
        If InputVERSION < 6 Then KMax = 0

        GetMyInputToText_V7_1 = GetMyInputToText_V7_1 & KMax & vbCrLf

        If KMax >= 0 Then
            For i = 0 To KMax
                WaterToString(GetMyInputToText_V7_1, DS.Water(i), MyChar, InputVERSION)
            Next i
        End If

        ' The filter below would build index lists only for versions below 6. At 7.1, KMax stays
        ' the support upper bound and every support is written by the 6.01+ branch.
        Dim icount As Integer = -1
        Dim SupportNoTrib() As Integer
        Try
            KMax = DS.Supports.GetUpperBound(0)

            If InputVERSION < 6 Then
                For k = 0 To KMax
                    ' The old-format filter keeps supports whose start or end wall index is 0.
                    If DS.Supports(k).WallIndex = 0 Or DS.Supports(k).WallIndexEnd = 0 Then
                        icount = icount + 1
                        ReDim Preserve SupportNoTrib(icount)
                        SupportNoTrib(icount) = k
                    End If
                Next k
                KMax = SupportNoTrib.GetUpperBound(0)
            End If
        Catch ex As Exception
            KMax = -1
        End Try

        GetMyInputToText_V7_1 = GetMyInputToText_V7_1 & KMax & vbCrLf

        If InputVERSION >= 6.01 Then
            If KMax >= 0 Then
                For k = 0 To KMax
                    SupportToString(GetMyInputToText_V7_1, DS.Supports(k), MyChar, InputVERSION)
                Next k
            End If
        Else

            If KMax >= 0 Then
                For k = 0 To DS.Supports.GetUpperBound(0)
                    If k = SupportNoTrib(k) Then
                        SupportToString(GetMyInputToText_V7_1, DS.Supports(k), MyChar, InputVERSION)
                    End If
                Next k
            End If
        End If

        Try
            KMax = DS.Stages.GetUpperBound(0)
        Catch ex As Exception
            KMax = -1
        End Try

        GetMyInputToText_V7_1 = GetMyInputToText_V7_1 & KMax & vbCrLf

        If KMax >= 0 Then
            For k = 0 To KMax
                StageToString(GetMyInputToText_V7_1, DS.Stages(k), MyChar, DS, InputVERSION)
            Next k
        End If

        ' Trims the caller's surfaces to a single element, and its Px and Pz arrays to a single
        ' value each, before the right-wall data is written.
        ReDim Preserve DS.Surfaces(0)
        ReDim Preserve DS.Surfaces(0).Px(0)
        ReDim Preserve DS.Surfaces(0).Pz(0)

        If InputVERSION >= 6.01 Then
            ' The Boolean is written as text ("True" or "False"). The right-wall stage block
            ' follows only when it is True.
            GetMyInputToText_V7_1 = GetMyInputToText_V7_1 & DS.UseRightWall & vbCrLf
            If DS.UseRightWall = True Then
                Try
                    KMax = DS.StagesR.GetUpperBound(0)
                Catch ex As Exception
                    KMax = -1
                End Try

                GetMyInputToText_V7_1 = GetMyInputToText_V7_1 & KMax & vbCrLf

                If KMax >= 0 Then
                    For k = 0 To DS.StagesR.GetUpperBound(0)
                        StageToString(GetMyInputToText_V7_1, DS.StagesR(k), MyChar, DS, InputVERSION)
                    Next k
                End If


            End If
        End If

        Dim iSurcharges() As Integer


        icount = -1
        Try
            KMax = DS.Surcharges.GetUpperBound(0)


            If InputVERSION < 6 Then
                For k = 0 To KMax
                    ' The old-format filter skips surcharges attached to wall index 1.
                    If DS.Surcharges(k).IsOnWall = True And DS.Surcharges(k).WallIndex = 1 Then
                        Continue For
                    End If
                    icount = icount + 1
                    ReDim Preserve iSurcharges(icount)
                    iSurcharges(k) = k

                Next
                KMax = icount
            End If


        Catch ex As Exception
            KMax = -1
        End Try

        GetMyInputToText_V7_1 = GetMyInputToText_V7_1 & KMax & vbCrLf

        If InputVERSION >= 6.01 Then
            If KMax >= 0 Then
                For k = 0 To KMax
                    With DS.Surcharges(k)
                        ' Each surcharge writer also receives the left-wall stage upper bound,
                        ' which is used as the stage count for that record.
                        SurchargeToString(GetMyInputToText_V7_1, DS.Surcharges(k), MyChar, InputVERSION, DS.Stages.GetUpperBound(0))
                    End With
                Next k
            End If
        Else

            If KMax >= 0 Then
                For k = 0 To DS.Surcharges.GetUpperBound(0)
                    If iSurcharges(k) = k Then


                        With DS.Surcharges(k)
                            SurchargeToString(GetMyInputToText_V7_1, DS.Surcharges(k), MyChar, InputVERSION, DS.Stages.GetUpperBound(0))
                        End With

                    End If

                Next k
            End If
        End If

        icount = -1
        Dim iLineLoads() As Integer
        Try
            KMax = DS.LineLoads.GetUpperBound(0)

            If InputVERSION < 6 Then
                For k = 0 To KMax
                    ' The old-format filter skips on-wall line loads attached to any nonzero wall
                    ' index.
                    If DS.LineLoads(k).IsOnWall = True And DS.LineLoads(k).WallIndex <> 0 Then
                        Continue For
                    End If
                    icount = icount + 1
                    ReDim Preserve iLineLoads(icount)
                    iLineLoads(icount) = k

                Next
                KMax = icount
            End If

        Catch ex As Exception
            KMax = -1
        End Try


        GetMyInputToText_V7_1 = GetMyInputToText_V7_1 & KMax & vbCrLf

        If InputVERSION >= 6.01 Then
            If KMax >= 0 Then
                For k = 0 To KMax
                    LineLoadToString(GetMyInputToText_V7_1, DS.LineLoads(k), MyChar, InputVERSION)
                Next k
            End If
        Else


            If KMax >= 0 Then
                For k = 0 To DS.LineLoads.GetUpperBound(0)
                    If iLineLoads(k) = k Then
                        LineLoadToString(GetMyInputToText_V7_1, DS.LineLoads(k), MyChar, InputVERSION)
                    End If

                Next k
            End If
        End If


        ' Reports are written twice in this text. Here the full records are written; further down,
        ' only each report's PrintSlopeDetail flag is written, and both blocks carry the same
        ' upper bound.
        KMax = MyReports.GetUpperBound(0)
        GetMyInputToText_V7_1 = GetMyInputToText_V7_1 & KMax & vbCrLf
        For k = 0 To KMax
            PrintReport_ToString(MyReports(k), GetMyInputToText_V7_1, MyChar)
        Next k

        ' Writes one AnalyzeSlopeStability flag per left-wall stage, after the count line.
        KMax = DS.Stages.GetUpperBound(0)
        GetMyInputToText_V7_1 = GetMyInputToText_V7_1 & KMax & vbCrLf
        For k = 0 To KMax
            GetMyInputToText_V7_1 = GetMyInputToText_V7_1 & DS.Stages(k).AnalyzeSlopeStability & vbCrLf
        Next k

        ' The slope search count is fixed at 0, so only DS.SlopeSR(0) is written regardless of the
        ' array's size.
        KMax = 0
        GetMyInputToText_V7_1 = GetMyInputToText_V7_1 & KMax & vbCrLf

        For k = 0 To KMax
            Call SlopeSearch_ToString(GetMyInputToText_V7_1, DS.SlopeSR(k), MyChar, InputVERSION)

        Next k

        KMax = MyReports.GetUpperBound(0)

        GetMyInputToText_V7_1 = GetMyInputToText_V7_1 & KMax & vbCrLf
        For k = 0 To KMax
            GetMyInputToText_V7_1 = GetMyInputToText_V7_1 & MyReports(k).PrintSlopeDetail & vbCrLf
        Next k

        ' The two auto-redesign flags come before the redesign records, which are written as one
        ' block per DS.DEEP_RED entry.
        GetMyInputToText_V7_1 = GetMyInputToText_V7_1 & DS.Auto_Redesign_Supports & vbCrLf
        GetMyInputToText_V7_1 = GetMyInputToText_V7_1 & DS.Auto_Redesign_Wall & vbCrLf

        KMax = DS.DEEP_RED.GetUpperBound(0)
        GetMyInputToText_V7_1 = GetMyInputToText_V7_1 & KMax & vbCrLf
        For k = 0 To KMax
            RedesignToString(GetMyInputToText_V7_1, DS.DEEP_RED(k), MyChar, InputVERSION)
        Next k

        'Footing Output
        Try
            KMax = Footings.GetUpperBound(0)
        Catch ex As Exception
            KMax = -1
        End Try
        GetMyInputToText_V7_1 = GetMyInputToText_V7_1 & KMax & vbCrLf
        If KMax >= 0 Then
            For k = 0 To KMax
                FootingToString(GetMyInputToText_V7_1, Footings(k), MyChar, InputVERSION)
            Next k
        End If

        Try
            ' Any error from the cost options writer is swallowed silently, and writing continues
            ' with the next section.
            Deep_Cost_Options_To_String(GetMyInputToText_V7_1, DEEP_COST(0), MyChar)
        Catch ex As Exception

        End Try

        Try
            ' The default general cost table is read from a CSV under ParentDirectory and written
            ' in the project's unit system. A failure shows a message box and writing carries on.
            Dim CostTablePath As String = ParentDirectory & "TXTdata\GEN_COST_TABLE_SHORT.csv"
            Default_GeneralCost_To_String(DEEP_COST(0), CostTablePath, GetMyInputToText_V7_1, MODprojectInfo.GeneralInfo.UnitSystem, MyChar)
        Catch ex As Exception
            MsgBox(ex.ToString, vbOKOnly, "DEEP ERROR: COULD NOT OPEN DEFAULT COST OPTIONS DATABASE")

        End Try


        Try
            GeneralExpensesToString(Expenses, GetMyInputToText_V7_1, MyChar)
        Catch ex As Exception
            MsgBox(ex.ToString, vbOKOnly, "DEEP: ERROR WRITING EXPENSE TRACK DATA")
        End Try


        Try
            ' Team data is written with the section passed in. An error is reported in a message
            ' box and is not rethrown.
            TEAM_TO_STRING(GetMyInputToText_V7_1, TEAM, MyChar, DS)
        Catch ex As Exception
            MsgBox(ex.ToString, vbOKOnly, "DEEP: ERROR WRITING CONSTRUCTION TEAM DATA")
        End Try

        If InputVERSION > 5 Then
            Try
                ' t is reset to -1 before GetUpperBound, so both a missing array (GetUpperBound
                ' throws) and an empty one (explicit throw) reach the catch with t < 0. In either
                ' case, -1 is written.
                t = -1
                t = Buildings.GetUpperBound(0)
                If t < 0 Then Throw New Exception
                ' Building records are gathered in a separate string and appended only after every
                ' building has been written.
                Dim strBuildings_OLD As String = ""
                GetMyInputToText_V7_1 = GetMyInputToText_V7_1 & t & vbCrLf
                For i = 0 To t
                    Call Building_ToString(Buildings(i), strBuildings_OLD, Buildings(i).ShortVersion, MyChar, InputVERSION)
                Next i
                GetMyInputToText_V7_1 = GetMyInputToText_V7_1 & strBuildings_OLD
            Catch ex As Exception
                'an empty building list throws up to here and is written as -1
                If t < 0 Then
                    GetMyInputToText_V7_1 = GetMyInputToText_V7_1 & t & vbCrLf
                Else
                    MsgBox(ex.ToString, vbOKOnly, "DEEP: ERROR Saving Building Data")
                End If
            End Try
        End If

        If InputVERSION >= 6.01 Then
            Try
                t = -1
                ' The same -1 pattern is used for prescribed loads, but here the catch writes -1
                ' for any error, not just for an empty list.
                t = DS.PrescribedLoads.GetUpperBound(0)
                If t < 0 Then Throw New Exception
                GetMyInputToText_V7_1 = GetMyInputToText_V7_1 & t & vbCrLf
                For i = 0 To t
                    Call PrescribedLoadToString(GetMyInputToText_V7_1, DS.PrescribedLoads(i), MyChar)
                Next i
            Catch ex As Exception
                t = -1
                GetMyInputToText_V7_1 = GetMyInputToText_V7_1 & t & vbCrLf

            End Try

        End If

        If InputVERSION >= 6.15 Then
            Try
                t = -1
                ' Soil changes are written from version 6.15 on. Each change's writer returns its
                ' text, which is appended here, unlike the ByRef writers above.
                t = DS.Soil_Changes.GetUpperBound(0)
                If t < 0 Then Throw New Exception
                GetMyInputToText_V7_1 = GetMyInputToText_V7_1 & t & vbCrLf
                For i = 0 To t
                    MySection = SoilChange_ToString(DS.Soil_Changes(i), MyChar, InputVERSION)
                    GetMyInputToText_V7_1 = GetMyInputToText_V7_1 & MySection

                Next i

            Catch ex As Exception
                t = -1
                GetMyInputToText_V7_1 = GetMyInputToText_V7_1 & t & vbCrLf

            End Try

        End If

        If InputVERSION >= 7.07 Then

            ' Statistics are written from version 7.07 on as one returned block.
            MySection = StatisticsToString(InputVERSION, MyChar, DS)
            GetMyInputToText_V7_1 = GetMyInputToText_V7_1 & MySection

        End If

        'User Soil Codes
        If InputVERSION >= 7.1 Then
            ' Resizes the shared user soil code array to a single element before writing it. Any
            ' codes beyond the first are dropped from the module state, not just from the text.
            ReDim Preserve MOD_SoilCodes.UserSoilCodes(0)
            MySection = SoilCodesToString(UserSoilCodes, MyChar, InputVERSION)
            GetMyInputToText_V7_1 = GetMyInputToText_V7_1 & MySection
        End If


        DS.Name = "Section 0"

        ' The section's AngleFromY is reset to 0 as a side effect of writing.
        DS.AngleFromY = 0

    End Function

End Module
