' Turns slope-stability search settings and results into text and tables, keeps custom slip
' surfaces in a plain-text project format, and manages the soil nail array of a design section.
' The two Draw...AssumptionsBase routines read a SlopeSearch, plus for the critical case a
' SlidingSurface and SlopePoint, and draw one multi-line block with Graphics.DrawString.
' GenerateSlopeSummaryTable fills a row-by-stage string grid from each stage's stored results, and
' the global SoilCodes array, LangNumber and the GeneralInfo unit labels are shared by most
' routines. CustomSlopeSurfacesToString and StringToCustumSlopeSurfaces must be used as a pair
' over a section with the same stage count, because the reader walks the writer's line layout with
' a moving cursor.
Partial Module MOD_SlopeStabl

#Region "Graphs" '----------------------------------------------------------------------------------------------------

    ''' <summary>
    ''' Describes the critical surface that was found. The text is built in this order: method name
    ''' with optional suggested FS, the wedge angles found, the tension crack, the surface kind with
    ''' the wedge search ranges, then the left and right exit points.
    ''' </summary>
    Public Sub DrawSlopeCriticalAssumptionsBase(ByRef g As Graphics,
                                                ByRef SLP As SlopePoint,
                                                ByRef SS As SlopeSearch,
                                                ByRef SF As SlidingSurface,
                                                MyG As MODgraphs.GraphSetting,
                                                ByRef MyFont As Font,
                                                ByRef MyX As Integer,
                                                ByRef MyY As Integer,
                                                ByRef DS As MOD_DesignSections.DesignSection,
                                                ByRef MyN As Integer)

        ' S3 starts as Nothing, and VB string concatenation treats it as an empty string. Any Type
        ' value other than 0, 1 or 3 leaves S1 empty, so the first line is blank or holds only the
        ' FS part.
        Dim S2$, S3$, S1$
        Select Case SS.Type
            Case 0 : S1 = "Bishop"
            Case 1 : S1 = "Morgenstern-Price"
            Case 3 : S1 = "Spencer"
        End Select
        ' The suggested minimum FS is printed only when positive, so a value of 0 adds nothing to
        ' the method line.
        If DS.Stages(MyN).FSslopeMinSuggested > 0 Then
            S1 = S1 + ", FSsuggested.min = " & Math.Round(DS.Stages(MyN).FSslopeMinSuggested, 3)
        End If
        S3 = S3 & S1 + vbNewLine

        S1 = ""
        ' The surface kind follows a fixed priority. A user surface wins over block analysis, and
        ' block analysis wins over the circular search.
        If SS.UseUserSurface Then
            S1 = "User specified surface"
        Else '---------------------------------------------------------------------------- block analysis
            If SS.UseBlockAnalysis Then
                S1 = "Block analysis"
            Else '---------------------------------------------------------------------- circular surface 
                ' The circle centre comes from the critical SlopePoint and the radius from the
                ' SlidingSurface. Each is rounded to 3 decimals, for example 12.34567 prints as
                ' 12.346, followed by the length unit.
                S1 = "Circular surface x=" & Math.Round(SLP.X, 3) & MODprojectInfo.GeneralInfo.UnitL & ", y= " & Math.Round(SLP.Y, 3) & MODprojectInfo.GeneralInfo.UnitL
                S1 = S1 & ", R= " & Math.Round(SF.R, 3) & MODprojectInfo.GeneralInfo.UnitL
            End If
        End If

        ' S1 is held back here and added to S3 only after the wedge and crack lines. That is why
        ' those lines print above the surface description.
        S1 = S1 + vbNewLine
        S2 = ""
        If SS.UseUserSurface Then '------- user specified surface
        Else '--------------------------------------------------------------------- standard search mode
            If SS.IncludeAct Then '--- active wedge
                ' The active wedge angle is printed only when its sweep is enabled. The passive
                ' angle below prints whenever the passive wedge is included.
                If SS.Sweep_ActUse Then S2 = "Active wedge: " & Math.Round(SF.Act_Angle, 3) & " deg"
            End If
            If SS.IncludePas Then '--- passive wedge
                ' The comma is added only when the active text exists, so a passive-only line
                ' starts directly with "passive wedge".
                If S2 <> "" Then S2 = S2 + ", "
                S2 = S2 & "passive wedge: " & Math.Round(SF.Pas_Angle, 3) & " deg"
            End If
            ' The wedge line is added only if at least one angle was written, so no blank line
            ' appears.
            If S2 <> "" Then S3 = S3 + S2 + vbNewLine

            'tension crack
            S2 = ""
            ' The crack depth is either marked automatic or shown as the user value. Water filling
            ' is appended in both cases.
            If SS.UseTensionCrack Then
                If SS.Crack_Auto Then
                    S2 = "Auto depth"
                Else
                    S2 = "User depth= " & Math.Round(SS.Crack_Depth, 3) & MODprojectInfo.GeneralInfo.UnitL
                End If
                If SS.Crack_FillWithWater Then S2 = S2 + ", filled with water"
                S3 = S3 & "Tension crack: " & S2 + vbNewLine
            End If

        End If

        ' These lines describe the search settings rather than the result. For example, A_act = 45
        ' with a 5 sweep gives " Active wedge 45 deg (+-5)", starting on a new line after the
        ' surface kind.
        If Not SS.UseUserSurface Then
            If SS.IncludeAct Then
                S2 = ""
                If SS.Sweep_ActUse Then S2 = " (+-" & SS.Sweep_Act & ")"
                S1 = S1 + " Active wedge " & SS.A_act & " deg" & S2 + vbNewLine
            End If
            If SS.IncludePas Then
                S2 = ""
                If SS.Sweep_PasUse Then S2 = " (+-" & SS.Sweep_Pas & ")"
                S1 = S1 + " Passive wedge " & SS.A_pas & " deg" & S2 + vbNewLine
            End If
        End If

        S3 = S3 + S1

        ' The left exit point is the left edge (Xs1, ZT1) of the first slice. SF.Slices must hold
        ' at least one slice, or indexing fails here.
        S1 = "(Left exit pt: " & Math.Round(SF.Slices(0).Xs1, 3) & MODprojectInfo.GeneralInfo.UnitL & ", " & Math.Round(SF.Slices(0).ZT1, 3) & MODprojectInfo.GeneralInfo.UnitL & ")" + vbNewLine
        S3 = S3 & S1

        ' The right exit point uses the right edge (Xs2, ZT2) of the last slice. With a single
        ' slice, both exit points come from slice 0.
        Dim n% = SF.Slices.GetUpperBound(0)
        S1 = "(Right exit pt: " & Math.Round(SF.Slices(n).Xs2, 3) & MODprojectInfo.GeneralInfo.UnitL & ", " & Math.Round(SF.Slices(n).ZT2, 3) & MODprojectInfo.GeneralInfo.UnitL & ")" + vbNewLine
        S3 = S3 & S1

        g.DrawString(S3, MyFont, Brushes.Black, MyX, MyY)

    End Sub

    ''' <summary>
    ''' Describes the search setup rather than its result. It covers the method, how trial surfaces
    ''' are defined, the soil code and nail factors, the tension crack and the wedge ranges, and it
    ''' prints no exit points or suggested FS.
    ''' </summary>
    Public Sub DrawSlopeGeneralAssumptionsBase(ByRef g As Graphics,
                                               ByRef SLP As SlopePoint,
                                               ByRef SS As SlopeSearch,
                                               MyG As MODgraphs.GraphSetting,
                                               ByRef MyFont As Font,
                                               ByRef MyX As Integer,
                                               ByRef MyY As Integer,
                                               ByRef DS As MOD_DesignSections.DesignSection,
                                               ByRef MyN As Integer)

        Dim S2$, S3$, S1$
        Select Case SS.Type
            Case 0 : S1 = "Bishop"
            Case 1 : S1 = "Morgenstern-Price"
            Case 3 : S1 = "Spencer"
        End Select
        ' Unlike the critical version, the method line here never carries the suggested FS.
        S3 = S3 & S1 & vbNewLine

        S1 = ""
        If SS.UseUserSurface Then
            S1 = "User specified surface"
        Else
            If SS.UseBlockAnalysis Then '-------------------------------------------------------- block analysis
                S1 = "Block analysis"
                ' For block analysis, the two user block points from SS are printed, each rounded
                ' to 3 decimals with the length unit.
                S2 = ": PT1 (" & Math.Round(SS.BL_PT1.X, 3) & MODprojectInfo.GeneralInfo.UnitL & ", " & Math.Round(SS.BL_PT1.Y, 3) & MODprojectInfo.GeneralInfo.UnitL & ")"
                S2 &= ", PT2 (" & Math.Round(SS.BL_PT2.X, 3) & MODprojectInfo.GeneralInfo.UnitL & ", " & Math.Round(SS.BL_PT2.Y, 3) & MODprojectInfo.GeneralInfo.UnitL & ")"
                S1 &= S2
            Else '----------------------------------------------------------------------- circular surface 
                S1 = "Circular surface x=" & Math.Round(SLP.X, 3) & MODprojectInfo.GeneralInfo.UnitL & ", y= " & Math.Round(SLP.Y, 3) & MODprojectInfo.GeneralInfo.UnitL
                ' A single radius excludes the other radius options. Otherwise the radii-points
                ' line and the exact R1/R2 line can both appear, each on its own line below the
                ' centre.
                If SS.UseSingleRadius Then '----- single radius
                    S1 &= ", Rsingle= " & Math.Round(SS.rSingle, 3) & MODprojectInfo.GeneralInfo.UnitL
                Else
                    If SS.UseRadiiPoints Then
                        S2 = "R: Rpt1 (" & Math.Round(SS.RPstart.X, 3) & MODprojectInfo.GeneralInfo.UnitL & ", " & Math.Round(SS.RPstart.Y, 3) & MODprojectInfo.GeneralInfo.UnitL & ")"
                        S2 &= ", Rpt2 (" & Math.Round(SS.RPfinish.X, 3) & MODprojectInfo.GeneralInfo.UnitL & ", " & Math.Round(SS.RPfinish.Y, 3) & MODprojectInfo.GeneralInfo.UnitL & ")"
                        S1 = S1 & vbNewLine & S2
                        S2 = ""
                    End If
                    If SS.UseExactRadius Then
                        S2 = "R: R1= " & Math.Round(SS.R_Start, 3) & MODprojectInfo.GeneralInfo.UnitL & ", R2= " & Math.Round(SS.R_Fin, 3) & MODprojectInfo.GeneralInfo.UnitL
                        S1 = S1 & vbNewLine & S2
                        S2 = ""
                    End If
                End If
            End If
        End If
        S1 = S1 & vbNewLine

        ' The soil code text follows a priority. A custom code on this search comes first, then
        ' multiple codes flagged on stage 0, then the code of stage MyN.
        If SS.UseCustomSoilCode Then
            S2 = "Design approach: " & SoilCodes(SS.SoilCode_Index).Name
            S2 = S2 + ", Case: " + SoilCodes(SS.SoilCode_Index).S(SS.SoilCode_Case).Name
            ' The nail skin-friction factor is added only when the section has nails. Tests or
            ' charts decide which factor of the chosen case is shown.
            If DS.SoilNails IsNot Nothing Then
                If SS.SoilNails_UseQskinTests Then
                    S2 = S2 & ", FS qS.nails tests= " & SoilCodes(SS.SoilCode_Index).S(SS.SoilCode_Case).F_QskinNailsTests
                Else
                    S2 = S2 & ", FS qS.nails charts= " & SoilCodes(SS.SoilCode_Index).S(SS.SoilCode_Case).F_QskinNails
                End If
            End If
            S1 = S1 & S2 & vbNewLine
        Else
            ' With multiple codes, only the source of the nail factor is named, because no single
            ' code case applies.
            If DS.Stages(0).UseMultipleCodes Then
                If SS.SoilNails_UseQskinTests Then
                    S2 = "Soil nails FS qS.nails tests"
                Else
                    S2 = "Soil nails qS.nails charts"
                End If
                S1 = S1 & S2 & vbNewLine
            Else
                ' The factor is taken from the code index and case stored on stage MyN. When that
                ' stage uses no code, no code line is written.
                If DS.Stages(MyN).SoilCode_Use Then
                    If SS.SoilNails_UseQskinTests Then
                        S2 = "Soil nails FS qS.nails tests= " & SoilCodes(DS.Stages(MyN).SoilCode_Index).S(DS.Stages(MyN).SoilCode_Case).F_QskinNailsTests
                    Else
                        S2 = "Soill nails FS qS.nails charts= " & SoilCodes(DS.Stages(MyN).SoilCode_Index).S(DS.Stages(MyN).SoilCode_Case).F_QskinNails
                    End If
                    S1 = S1 & S2 & vbNewLine
                End If
            End If
        End If

        ' The tension crack line goes straight into S3. It therefore appears above the surface and
        ' code lines still held in S1.
        S2 = ""
        If Not SS.UseUserSurface Then
            S2 = ""
            If SS.UseTensionCrack Then
                If SS.Crack_Auto Then
                    S2 = "Auto depth"
                Else
                    S2 = "User depth= " & Math.Round(SS.Crack_Depth, 3) & MODprojectInfo.GeneralInfo.UnitL
                End If
                If SS.Crack_FillWithWater Then S2 = S2 + ", filled with water"
                S3 = S3 & "Tension crack: " & S2 + vbNewLine
            End If
        End If

        If Not SS.UseUserSurface Then
            If SS.IncludeAct Then
                S2 = ""
                If SS.Sweep_ActUse Then S2 = " (+-" & SS.Sweep_Act & ")"
                S1 = S1 + " Active wedge " & SS.A_act & " deg" & S2 + vbNewLine
            End If
            If SS.IncludePas Then
                S2 = ""
                If SS.Sweep_PasUse Then S2 = " (+-" & SS.Sweep_Pas & ")"
                S1 = S1 + " Passive wedge " & SS.A_pas & " deg" & S2 + vbNewLine
            End If
        End If

        ' The output order is: method, tension crack, surface definition, soil code line, then
        ' wedge ranges.
        S3 = S3 + S1

        g.DrawString(S3, MyFont, Brushes.Black, MyX, MyY)

    End Sub

#End Region

#Region "Tables" '----------------------------------------------------------------------------------------------------

    Public Sub GenerateSlidingSurfaceTable(ByRef SF As SlidingSurface,
                                           ByRef SS As SlopeSearch,
                                           ByRef SLP As SlopePoint,
                                           ByRef S As String(,))

    End Sub

#End Region

#Region "Search for minimum safety factor" '-------------------------------------------------------------------------

    ''' <summary>
    ''' Clears the calculated flag and intermediate surface on every stage. Until recomputed,
    ''' GenerateSlopeSummaryTable reports every stage as not analysed.
    ''' </summary>
    Public Sub EraseIntermediateSlopeSurfaces(ByRef DS As MOD_DesignSections.DesignSection)
        Dim MyN%
        For MyN = 0 To DS.Stages.GetUpperBound(0)
            DS.Stages(MyN).SlopeStabIsCalculated = False
            DS.Stages(MyN).SlopeSurfaceIntermediate = Nothing
        Next
    End Sub

    ''' <summary>
    ''' Picks the code case for slope factors. The priority is: multiple codes on stage 0 (taken
    ''' from tempUserCode), then the search's custom code, then stage MyN's own code.
    ''' </summary>
    Public Function ReturnSlopeCodeCase(ByRef MyN%, ByRef tempUserCode As General_SoilCode,
                                        ByRef UserCodeCase1%,
                                        ByRef DS As MOD_DesignSections.DesignSection,
                                        ByRef SL As SlopeSearch, ByRef UsesAcodeB As Boolean) As SoilCodeCase

        Dim MySC As New SoilCodeCase
        ' This default case is returned when none of the three sources applies.
        Set_SoilCodeCase(MySC, 1, False)
        If DS.Stages(0).UseMultipleCodes Then
            MySC = tempUserCode.S(UserCodeCase1)
            ' UsesAcodeB is only ever set True here, never False. When the default case is
            ' returned, the caller's previous value is left unchanged.
            UsesAcodeB = True
        Else
            If SL.UseCustomSoilCode Then
                MySC = SoilCodes(SL.SoilCode_Index).S(SL.SoilCode_Case)
                UsesAcodeB = True
            Else
                If DS.Stages(MyN).SoilCode_Use Then
                    MySC = SoilCodes(DS.Stages(MyN).SoilCode_Index).S(DS.Stages(MyN).SoilCode_Case)
                    UsesAcodeB = True
                End If
            End If
        End If
        Return MySC
    End Function

    ''' <summary>
    ''' Writes one block for all stages. For two stages, where only stage 1 has two surfaces, the
    ''' output is: START line, "   *STAGE 0", "-1", "   *STAGE 1", "1", the two surface texts, then
    ''' the END line.
    ''' </summary>
    Public Function CustomSlopeSurfacesToString(ByRef DS As MOD_DesignSections.DesignSection, ByRef DIVS$, ByRef MyVER#) As String
        Dim S$ = "* START CUSTOM SLOPE FAILURE DATA" + vbNewLine
        Dim i%, j%
        Dim MAXIND%, MAXJND%, tempStr$
        MAXIND = DS.Stages.GetUpperBound(0)
        For i = 0 To MAXIND
            S = S & "   *STAGE " & i & vbNewLine
            If DS.Stages(i).CustomSlopeSurface Is Nothing Then
                MAXJND = -1
            Else
                MAXJND = DS.Stages(i).CustomSlopeSurface.GetUpperBound(0)
            End If
            ' The line stores the upper bound, not the count, so -1 means the stage has no custom
            ' surface.
            S = S & MAXJND & vbNewLine
            If MAXJND >= 0 Then
                For j = 0 To MAXJND
                    tempStr = DS.Stages(i).CustomSlopeSurface(j).ToString(DIVS, MyVER)
                    S = S & tempStr
                Next
            End If
        Next

        S = S & "* END CUSTOM SLOPE FAILURE DATA" + vbNewLine
        Return S
    End Function

    ''' <summary>
    ''' Reads the block written by CustomSlopeSurfacesToString starting at index n of e. It moves n
    ''' past everything it consumes, so the caller continues reading after the END line.
    ''' </summary>
    Public Sub StringToCustumSlopeSurfaces(ByRef e$, ByRef n%, ByRef DS As MOD_DesignSections.DesignSection, ByRef DIVS$, ByRef MyVER#)
        Dim S$, i%, j%, tempINT%
        Dim MAXIND%, MAXJND%
        MAXIND = DS.Stages.GetUpperBound(0)
        ' Files at version 8.175 or below hold no such block. Every stage's custom surfaces are
        ' cleared, and n is left unchanged.
        If MyVER <= 8.175 Then
            For i = 0 To MAXIND : DS.Stages(i).CustomSlopeSurface = Nothing : Next
        Else
            ' Skips the START line. The +2 steps over the carriage return and line feed of
            ' vbNewLine. If no line break is left, IndexOf returns -1 and Substring throws.
            tempINT = e.IndexOf(vbNewLine, n)
            S = e.Substring(n, tempINT - n)
            n = n + S.Length + 2
            ' The loop runs over the stage count of DS, not a count stored in the text. DS must
            ' already have as many stages as were written.
            For i = 0 To MAXIND
                tempINT = e.IndexOf(vbNewLine, n)
                S = e.Substring(n, tempINT - n)
                n = n + S.Length + 2

                tempINT = e.IndexOf(vbNewLine, n)
                S = e.Substring(n, tempINT - n)
                ' Implicit conversion of the line text to Integer, so "-1" gives -1. Text that is
                ' not a number throws.
                MAXJND = S
                n = n + S.Length + 2

                If MAXJND >= 0 Then
                    ReDim DS.Stages(i).CustomSlopeSurface(MAXJND)
                    For j = 0 To MAXJND
                        DS.Stages(i).CustomSlopeSurface(j) = New SurfaceLine
                        ' Each FromString call reads from n. The next read starts at n, so it must
                        ' end positioned after that surface's text.
                        DS.Stages(i).CustomSlopeSurface(j).FromString(e, DIVS, n, MyVER)
                    Next
                Else
                    DS.Stages(i).CustomSlopeSurface = Nothing
                End If
            Next

            ' Consumes the END line so that n points past the whole block.
            tempINT = e.IndexOf(vbNewLine, n)
            S = e.Substring(n, tempINT - n)
            n = n + S.Length + 2
        End If
    End Sub

    ''' <summary>
    ''' Fills S(row, column) with 20 rows. Column 0 holds the labels, and stage i goes in column i +
    ''' 1.
    ''' </summary>
    Public Sub GenerateSlopeSummaryTable(ByRef DS As MOD_DesignSections.DesignSection,
                                         ByRef S As String(,))

        Dim i%, j%, JSC%, k%
        Dim mySoilCode As MOD_SoilCodes.General_SoilCode
        Dim Fn#, Qn#

        Dim MC_index%
        ' MC_index becomes the first index flagged True in stage 0's Mult_Codes. If none is True,
        ' it stays 0.
        If DS.Stages(0).UseMultipleCodes Then
            For k = 0 To DS.Stages(0).Mult_Codes.GetUpperBound(0)
                If DS.Stages(0).Mult_Codes(k) = True Then
                    MC_index = k
                    Exit For
                End If
            Next
        End If
        ' Gives the code one case slot, so S(0) exists when its name is read after
        ' Return_TempUserCode.
        ReDim mySoilCode.S(0)

        Dim MAXS% = DS.Stages.GetUpperBound(0)
        ' The bounds are 19 and MAXS + 1. For example, 3 stages (MAXS = 2) give rows 0 to 19 and
        ' columns 0 to 3.
        S = New String(20 - 1, MAXS + 1) {}
        ' Labels are Italian when LangNumber is 1 and English for any other value. The data cells
        ' below use the same rule only for "Si"/"Yes".
        If LangNumber = 1 Then '---------------------- italiano
            S(0, 0) = "Fase"
            S(1, 0) = "Analisi eseguita?"
            S(2, 0) = "FS min"
            S(3, 0) = "FS da normativa"
            S(4, 0) = "Tipo"
            S(5, 0) = "X centro (" & MODprojectInfo.GeneralInfo.UnitL & ")"
            S(6, 0) = "Z centro (" & MODprojectInfo.GeneralInfo.UnitL & ")"
            S(7, 0) = "Raggio (" & MODprojectInfo.GeneralInfo.UnitL & ")"
            S(8, 0) = "Angolo lim. lato spinta attiva (deg)"
            S(9, 0) = "Angolo lim. lato resistente (deg)"
            S(10, 0) = "Sup. a blocchi: punto 1 (x,z)"
            S(11, 0) = "Sup. a blocchi: punto 2 (x,z)"
            S(12, 0) = "Ampiezza fessure (" & MODprojectInfo.GeneralInfo.UnitL & ")"
            S(13, 0) = "Normativa di rif."
            S(14, 0) = "Approccio"
            S(15, 0) = "Reazione chiodi (" & MODprojectInfo.GeneralInfo.UnitF & ")"
            S(16, 0) = "Verifica chiodi"
            S(17, 0) = "Mres supporti (" & MODprojectInfo.GeneralInfo.UnitM & "/" & MODprojectInfo.GeneralInfo.UnitL & ")"
            S(18, 0) = "Mres paratia (" & MODprojectInfo.GeneralInfo.UnitM & "/" & MODprojectInfo.GeneralInfo.UnitL & ")"
            S(19, 0) = "Momento sismico (" & MODprojectInfo.GeneralInfo.UnitM & "/" & MODprojectInfo.GeneralInfo.UnitL & ")"
        Else '---------------------------------------- inglese
            S(0, 0) = "Stage"
            S(1, 0) = "Analyzed"
            S(2, 0) = "FS min"
            S(3, 0) = "FS required by code"
            S(4, 0) = "Type"
            S(5, 0) = "X center (" & MODprojectInfo.GeneralInfo.UnitL & ")"
            S(6, 0) = "Z center (" & MODprojectInfo.GeneralInfo.UnitL & ")"
            S(7, 0) = "Radius (" & MODprojectInfo.GeneralInfo.UnitL & ")"
            S(8, 0) = "Active angle (deg)"
            S(9, 0) = "Passive angle (deg)"
            S(10, 0) = "Block Point 1 (x,z)"
            S(11, 0) = "Block Point 2 (x,z)"
            S(12, 0) = "Tension crack (" & MODprojectInfo.GeneralInfo.UnitL & ")"
            S(13, 0) = "Design Approach"
            S(14, 0) = "Design Case"
            S(15, 0) = "Nail force (" & MODprojectInfo.GeneralInfo.UnitF & ")"
            S(16, 0) = "Nail check"
            S(17, 0) = "Support Mres(" & MODprojectInfo.GeneralInfo.UnitM & "/" & MODprojectInfo.GeneralInfo.UnitL & ")"
            S(18, 0) = "Wall Mres(" & MODprojectInfo.GeneralInfo.UnitM & "/" & MODprojectInfo.GeneralInfo.UnitL & ")"
            S(19, 0) = "MEQ seismic(" & MODprojectInfo.GeneralInfo.UnitM & "/" & MODprojectInfo.GeneralInfo.UnitL & ")"
        End If

        For i = 0 To MAXS
            k = i + 1
            S(0, k) = DS.Stages(i).Name
            ' Stages never computed get "No" and a dash in every other row.
            If DS.Stages(i).SlopeStabIsCalculated Then
                If LangNumber = 1 Then
                    S(1, k) = "Si"
                Else
                    S(1, k) = "Yes"
                End If
                ' Rounded numbers are stored through implicit conversion to String, which uses the
                ' current culture's number format.
                S(2, k) = Math.Round(DS.Stages(i).SLPcrit.FSrot, 3)
                ' The code FS is shown only from 1 upward. A value of 0.8 prints "Not specified"
                ' here, although the critical drawing would still print it.
                If DS.Stages(i).FSslopeMinSuggested >= 1 Then
                    S(3, k) = Math.Round(DS.Stages(i).FSslopeMinSuggested, 3)
                Else
                    S(3, k) = "Not specified"
                End If
                If DS.Stages(i).SlopeSur.TypeDescribe <> "" Then
                    S(4, k) = DS.Stages(i).SlopeSur.TypeDescribe
                Else
                    S(4, k) = "Not defined"
                End If

                S(5, k) = Math.Round(DS.Stages(i).SLPcrit.X, 3)
                S(6, k) = Math.Round(DS.Stages(i).SLPcrit.Y, 3)
                ' Rows 7 to 12 and 17 to 19 follow the settings of DS.SlopeSR(0) for every stage.
                ' The radius is shown only for the circular search.
                If (Not DS.SlopeSR(0).UseUserSurface) And (Not DS.SlopeSR(0).UseBlockAnalysis) Then
                    S(7, k) = Math.Round(DS.Stages(i).SlopeSur.R, 3)
                Else
                    S(7, k) = "N/A"
                End If
                If DS.SlopeSR(0).IncludeAct Then
                    S(8, k) = Math.Round(DS.Stages(i).SlopeSur.Act_Angle, 2)
                Else
                    S(8, k) = "N/A"
                End If
                If DS.SlopeSR(0).IncludePas Then
                    S(9, k) = Math.Round(DS.Stages(i).SlopeSur.Pas_Angle, 2)
                Else
                    S(9, k) = "N/A"
                End If
                If DS.SlopeSR(0).UseBlockAnalysis Then
                    S(10, k) = "(" & Math.Round(DS.Stages(i).SlopeSur.BLK1.X, 2) & ", " & Math.Round(DS.Stages(i).SlopeSur.BLK1.Y, 2) & ")"
                    S(11, k) = "(" & Math.Round(DS.Stages(i).SlopeSur.BLK2.X, 2) & ", " & Math.Round(DS.Stages(i).SlopeSur.BLK2.Y, 2) & ")"
                Else
                    S(10, k) = "N/A"
                    S(11, k) = "N/A"
                End If
                If DS.SlopeSR(0).UseTensionCrack Then
                    S(12, k) = Math.Round(DS.Stages(i).SlopeSur.Zcrack, 3)
                Else
                    S(12, k) = "N/A"
                End If

                ' Without a custom code, the name and case come from Return_TempUserCode for stage
                ' i, using MC_index.
                If Not DS.SlopeSR(0).UseCustomSoilCode Then
                    Return_TempUserCode(i, DS, MC_index, mySoilCode)
                    S(13, k) = mySoilCode.Name
                    S(14, k) = mySoilCode.S(0).Name
                Else
                    S(13, k) = SoilCodes(DS.SlopeSR(0).SoilCode_Index).Name
                    S(14, k) = SoilCodes(DS.SlopeSR(0).SoilCode_Index).S(DS.SlopeSR(0).SoilCode_Case).Name
                End If
                ' Both start at -1, so a dash is written when no active nail produced a force of 0
                ' or more in stage i.
                Qn = -1
                Fn = -1
                If DS.SoilNails Is Nothing Then
                    S(15, k) = "-"
                    S(16, k) = "-"
                Else
                    ' Force and check are maxima taken independently. For example, active nails
                    ' with forces 12.5 and 30 report 30, rounded to RoundF decimals, while the
                    ' check value may come from another nail.
                    For JSC = 0 To DS.SoilNails.GetUpperBound(0)
                        If DS.SoilNails(JSC).IsActive(i) Then
                            Fn = Math.Max(Fn, DS.SoilNails(JSC).FxMAX(i))
                            Qn = Math.Max(Qn, DS.SoilNails(JSC).StressCheck(i))
                        End If
                    Next
                    If Fn >= 0 Then
                        S(15, k) = Math.Round(Fn, MODprojectInfo.GeneralInfo.RoundF)
                        S(16, k) = Math.Round(Qn, 3)
                    Else
                        S(15, k) = "-"
                        S(16, k) = "-"
                    End If
                End If
                ' The three resisting and seismic moments are filled only when search Type is 0.
                ' Other types show N/A.
                If DS.SlopeSR(0).Type = 0 Then
                    S(17, k) = Math.Round(DS.Stages(i).SlopeSur.MexternalSupports, 3)
                    S(18, k) = Math.Round(DS.Stages(i).SlopeSur.MexternalWalls, 3)
                    S(19, k) = Math.Round(DS.Stages(i).SlopeSur.MexternalEQK, 3)
                Else
                    S(17, k) = "N/A"
                    S(18, k) = "N/A"
                    S(19, k) = "N/A"
                End If

            Else
                S(1, k) = "No"
                S(2, k) = "-"
                S(3, k) = "-"
                S(4, k) = "-"
                S(5, k) = "-"
                S(6, k) = "-"
                S(7, k) = "-"
                S(8, k) = "-"
                S(9, k) = "-"
                S(10, k) = "-"
                S(11, k) = "-"
                S(12, k) = "-"
                S(13, k) = "-"
                S(14, k) = "-"
                S(15, k) = "-"
                S(16, k) = "-"
                S(17, k) = "-"
                S(18, k) = "-"
                S(19, k) = "-"
            End If

        Next

    End Sub

#End Region

#Region "Windows" '-------------------------------------------------------------------




#End Region

#Region "Soil Nails" '--------------------------------------------------------------------------

    ''' <summary>
    ''' Each nail draws itself together with the tieback at its TiebackIndex in ModMain.Tiebacks.
    ''' Any exception, including DS.SoilNails being Nothing, ends drawing at that point without a
    ''' message.
    ''' </summary>
    Public Sub DrawSoilNails(ByRef DS As MOD_DesignSections.DesignSection,
                              ByRef MyN%,
                              ByRef g As Graphics, ByVal Xo%, ByVal Yo%,
                              ByRef MyG As MODgraphs.GraphSetting,
                              ByVal MyI As MODprojectInfo.ProjectInformation,
                              ByRef ShowTransparentB As Boolean,
                              ByRef TranLevel%,
                              ByRef ShowStressCheckB As Boolean,
                              ByRef ResultOptionB%,
                              ByRef MyFont As Font)
        Try

            Dim i%
            For i = 0 To DS.SoilNails.GetUpperBound(0)
                DS.SoilNails(i).Draw(g, ModMain.Tiebacks(DS.SoilNails(i).TiebackIndex), MyN, Xo, Yo, MyG, MyI, _
                                     ShowTransparentB, TranLevel, ShowStressCheckB, ResultOptionB, MyFont)
            Next

        Catch ex As Exception
        End Try
    End Sub

    Public Sub AddSoilNail(ByRef DS As MOD_DesignSections.DesignSection, ByRef MyN%,
                            ByRef X1#, ByRef Z1#, ByRef X2#, ByRef Z2#)

        Dim n%
        Try
            ' GetUpperBound throws when the array is Nothing. The catch sets -1, so the first nail
            ' goes in slot 0.
            n = DS.SoilNails.GetUpperBound(0)
        Catch ex As Exception
            n = -1
        End Try
        n += 1

        ReDim Preserve DS.SoilNails(n)
        DS.SoilNails(n) = New SoilNail(DS.Stages.GetUpperBound(0), MyN, X1, Z1, X2, Z2, 0)
        ' The name is one-based. The nail in slot 2 becomes "Nail 3".
        DS.SoilNails(n).Name = "Nail " & n + 1
        ' The plate connection starts at the first end point (X1, Z1).
        DS.SoilNails(n).PlateConnectPosition.X = X1
        DS.SoilNails(n).PlateConnectPosition.Y = Z1

        ' The plate angle is the nail's Angle plus 90, so a nail at 15 gets 105.
        DS.SoilNails(n).AnglePlate = DS.SoilNails(n).Angle + 90
        DS.SoilNails(n).ConnectToFacing = False

    End Sub

    ''' <summary>
    ''' Removes the nail at index MyN. An index above the last, or a Nothing array, leaves SL
    ''' unchanged because the exception is caught.
    ''' </summary>
    Public Sub DeleteSoilNail(ByRef SL() As SoilNail, ByRef MyN%)
        Dim i%, n%
        Try
            n = SL.GetUpperBound(0)
            ' Removing the last slot shrinks the array by one. If it was the only nail, SL becomes
            ' Nothing, which the next AddSoilNail handles.
            If MyN = n Then
                If n > 0 Then
                    ReDim Preserve SL(n - 1)
                Else
                    SL = Nothing
                End If
            ElseIf MyN < n Then
                ' Later nails move down one slot through Copy before the last slot is dropped.
                ' With 4 nails, deleting index 1 fills slots 1 and 2 from slots 2 and 3, and 3
                ' slots remain.
                For i = MyN To n - 1
                    SL(0).Copy(SL(i + 1), SL(i))
                Next
                ReDim Preserve SL(n - 1)
            End If
        Catch ex As Exception
            n = -1
        End Try

    End Sub

#End Region

End Module
