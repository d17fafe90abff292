' Builds the stage-assumption, prescribed-condition, support-property, support-reaction and
' support stress-check sections of a design-section report as DevExpress XtraReport objects. Each
' public function takes an index into ModMain.DesignSections and reads that section's stages,
' prescribed loads or supports. It lays out a title, an intro text block, the data as lines or
' string-grid tables, and usually a legend, all through an XtraReportBuilder. Reactions and stress
' checks build one small report per support with private helpers and embed each as a subreport.
' Headings come from ReportContent blocks and the lstr string table, and units come from
' MODprojectInfo.GeneralInfo. Any exception makes a function return Nothing instead of a partial
' report.
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraPrinting

Partial Module Reports
    Partial Public Class SubReport

        ''' <summary>
        ''' Builds one assumptions table per wall: the left wall's Stages and, when a right wall is
        ''' in use, also its StagesR. Each table is followed by its own copy of the legend.
        ''' </summary>
        Public Shared Function stageAssumptions(ByVal dsIndex As Integer) As XtraReport
            Dim rep As New XtraReportBuilder

            Try

                ' TITLE
                rep.addPageBreak()
                Dim lbl As DevExpress.XtraReports.UI.XRLabel
                ' This overload takes an explicit width of 600, while the support sections set
                ' Width on the returned label afterwards. The returned label is kept so a 2-unit
                ' bottom border can underline the title.
                lbl = rep.addLine(SECTION_TITLE_LEFT, 600, (ReportContent.getBlock("StageAssumptions", "title")), SECTION_TITLE_FONT)
                lbl.Borders = DevExpress.XtraPrinting.BorderSide.Bottom
                lbl.BorderWidth = 2
                rep.addSpace(5)

                'TEXT
                rep.addLines(0, (ReportContent.getBlock("StageAssumptions", "text")), SECTION_TEXT_FONT)

                'TABLE
                With ModMain.DesignSections(dsIndex)

                    ' walltoload is the last value of k, so 0 gives one table and 1 gives two. The
                    ' right wall is added only when UseRightWall is set and MyWall holds at least
                    ' one element (an upper bound of -1 means empty).
                    Dim walltoload As Integer = 0
                    If .UseRightWall And Not .MyWall.GetUpperBound(0) < 0 Then
                        walltoload = 1
                    End If

                    For k As Integer = 0 To walltoload
                        Dim myStage() As ModMain.Stage
                        If k = 0 Then
                            myStage = .Stages
                        Else
                            myStage = .StagesR
                        End If

                        Dim st As String
                        Dim st1 As String
                        Dim st2 As String

                        ' With a single wall the caption is lstr(378) alone; with two walls it
                        ' gets the suffix lstr(379) for the left table and lstr(380) for the right
                        ' one.
                        If walltoload = 0 Then
                            rep.addLine(16, lstr(378), TABLE_TITLE_FONT)
                        Else
                            If k = 0 Then
                                rep.addLine(16, lstr(378) & ": " & lstr(379), TABLE_TITLE_FONT)
                            Else
                                rep.addLine(16, lstr(378) & ": " & lstr(380), TABLE_TITLE_FONT)
                            End If
                        End If

                        ' cN is the last stage index, so the table needs cN + 1 data rows below
                        ' its two header rows.
                        Dim cN As Integer = myStage.GetUpperBound(0)
                        ' Only indices 0 to 13 are filled, one width per table column, so
                        ' SECTION_TEXT_HEIGHT must be at least 14. A smaller value would raise an
                        ' index error, and the function would return Nothing.
                        Dim w(SECTION_TEXT_HEIGHT - 1) As Integer
                        w(0) = 50
                        w(1) = 80
                        w(2) = 40
                        w(3) = 50
                        w(4) = 40
                        w(5) = 40
                        w(6) = 40
                        w(7) = 40
                        w(8) = 40
                        'Axial
                        w(9) = 40
                        'FSwall
                        w(10) = 40
                        w(11) = 40
                        w(12) = 40
                        w(13) = 40

                        ' The grid is indexed (column, row): 14 columns, header rows 0 and 1, and
                        ' stage cc in row cc + 2. For example, 3 stages give cN = 2 and rows 0 to
                        ' 4.
                        Dim t(13, cN + 2) As String
                        t(0, 0) = "Name"
                        t(1, 0) = "Analysis"
                        t(2, 0) = "Drive"
                        t(3, 0) = "ka-Mult"
                        t(4, 0) = "Htr T/B"
                        t(5, 0) = "Resist"
                        t(6, 0) = "Res"
                        t(7, 0) = "Contle"
                        t(8, 0) = "Support"
                        t(9, 0) = "Axial"
                        t(10, 0) = "Used"
                        t(11, 0) = "Min Toe"
                        t(12, 0) = "Toe"
                        t(13, 0) = "Toe"
                        t(0, 1) = ""
                        t(1, 1) = "Method"
                        t(2, 1) = "Press"
                        t(3, 1) = ""
                        t(4, 1) = "(%)"
                        t(5, 1) = "Press"
                        t(6, 1) = "Mult"
                        t(7, 1) = "Method"
                        t(8, 1) = "Model"
                        t(9, 1) = "Incl"
                        t(10, 1) = "FSwall"
                        t(11, 1) = "FDtoe"
                        t(12, 1) = "FSrot"
                        t(13, 1) = "FSpas"

                        For cc As Integer = 0 To cN
                            t(0, cc + 2) = "Stage " & cc.ToString
                            ' Springs is tested first, so it wins over Conventional when both are
                            ' set.
                            If myStage(cc).UseSprings Then st = "Springs" Else If myStage(cc).UseConventional Then st = "Conventional"
                            ' Undrained mode 0, 1 and 2 append -DR, -U and -Up; any other value
                            ' adds no suffix.
                            If myStage(cc).UndrainedAnalysis = 0 Then st &= "-DR" Else If myStage(cc).UndrainedAnalysis = 1 Then st &= "-U" Else If myStage(cc).UndrainedAnalysis = 2 Then st &= "-Up"
                            t(1, cc + 2) = st
                            ' All three cells are reset for each stage so that a stage with no
                            ' driving option yields empty cells rather than the previous stage's
                            ' text.
                            st = ""
                            st1 = ""
                            st2 = ""
                            ' The driving options are tested in sequence, and each true flag
                            ' overwrites all three cells. If several flags are set, the last one
                            ' wins, so Custom beats 2 Step Rect, which beats Peck, and so on.
                            If myStage(cc).Drive_Ka Then st = "Ka" : st1 = "N/A" : st2 = "N/A"
                            ' Math.Round uses round-half-to-even. A multiplier of 1.23456 shows as
                            ' 1.235, and top and bottom heights of 12.6 and 3.2 show as 13/3,
                            ' while a height of 2.5 would show as 2.
                            If myStage(cc).Drive_KaTrapezoid Then st = "Ka-Trap" : st1 = Math.Round(myStage(cc).Drive_Ka_Mult, 3) : st2 = Math.Round(myStage(cc).Drive_Ka_Htri, 0) & "/" & Math.Round(myStage(cc).Drive_Ka_HtriBot, 0)
                            If myStage(cc).Drive_FHWA Then st = "FHWA" : st1 = Math.Round(myStage(cc).Drive_Ka_Mult, 3) : st2 = "m= " & Math.Round(myStage(cc).mClay, 3)
                            If myStage(cc).Drive_Ko Then st = "Ko" : st1 = "N/A" : st2 = "N/A"
                            If myStage(cc).Drive_Peck Then st = "Peck 1969" : st1 = "N/A" : st2 = "m= " & Math.Round(myStage(cc).mClay, 3)
                            ' For the two-step rectangle, columns 3 and 4 hold multipliers of H
                            ' rather than a ka multiplier and heights. RM1 = 0.25 prints as "0.25x
                            ' H".
                            If myStage(cc).Drive_TwoStep_Rect Then st = "2 Step Rect" : st1 = Math.Round(myStage(cc).Drive_TwoStep_RM1, 3) & "x H" : st2 = Math.Round(myStage(cc).Drive_TwoStep_RM2, 3) & "x H"
                            If myStage(cc).Drive_Custom Then st = "User Def." : st1 = "N/A" : st2 = "N/A"
                            ' The suffix is appended to whichever driving label won. If no driving
                            ' flag is set, the cell reads just "+ d".
                            If myStage(cc).UseWallFRA Then st = st & "+ d"
                            t(2, cc + 2) = st
                            t(3, cc + 2) = st1
                            t(4, cc + 2) = st2

                            st = "" : st1 = ""
                            ' Resisting options follow the same last-true-wins order: Ko, Ko x M,
                            ' Kp, then Kp/M.
                            If myStage(cc).Resist_Ko Then st = "Ko" : st1 = "N/A"
                            If myStage(cc).Resist_Ko_Custom Then st = "Ko x M" : st1 = Math.Round(myStage(cc).Resist_Ko_M, 3)
                            If myStage(cc).Resist_Kp Then st = "Kp" : st1 = "N/A"
                            If myStage(cc).Resist_KpMult Then st = "Kp/M" : st1 = Math.Round(myStage(cc).Resist_KpDIV, 3)
                            If myStage(cc).UseWallFRP Then st = st & "+ d"
                            t(5, cc + 2) = st
                            t(6, cc + 2) = st1

                            st = "N/A"
                            ' Stage 0 of the current wall decides the method column for every row.
                            ' A conventional stage with neither free nor fixed earth keeps N/A,
                            ' fixed earth beats free earth when both are set, and non-conventional
                            ' walls get a blank.
                            If myStage(0).UseConventional Then
                                If myStage(cc).FreeEarth Then st = "Free Earth"
                                If myStage(cc).FixedEarth Then st = "Fixed Earth"
                            Else
                                st = " "
                            End If
                            t(7, cc + 2) = st

                            ' Simple span takes priority over Beam, which takes priority over
                            ' Trib. When none applies, or stage 0 is not conventional, the
                            ' support-model cell is never assigned.
                            If myStage(0).UseConventional Then
                                If myStage(cc).UseSimpleSpanMoments Then
                                    t(8, cc + 2) = "Simple span"
                                Else
                                    If myStage(cc).Multi_DistributeF Then
                                        t(8, cc + 2) = "Beam"
                                    ElseIf myStage(cc).Multi_Auto Then
                                        t(8, cc + 2) = "Trib."
                                    End If

                                End If
                            End If


                            If myStage(cc).UseWallAxial Then
                                t(9, cc + 2) = "True"
                            Else
                                t(9, cc + 2) = "N/A"
                            End If

                            ' The wall safety factor is printed with ToString and no rounding,
                            ' unlike the toe factors below.
                            If myStage(cc).UseWallFS Then
                                t(10, cc + 2) = (myStage(cc).FS_STR_Wall).ToString
                            Else
                                t(10, cc + 2) = "N/A"
                            End If
                            ' This reads the first stage of the current wall. It decides whether
                            ' the three toe columns are filled
                            ' or set to N/A.
                            If myStage(0).UseConventional Then
                                ' The minimum toe factor is always shown for conventional walls,
                                ' while the rotation and passive factors each depend on their own
                                ' per-stage flag.
                                t(11, cc + 2) = Math.Round(myStage(cc).ToeFS, 3).ToString
                                If myStage(cc).Use_FS_ROT Then
                                    t(12, cc + 2) = Math.Round(myStage(cc).ToeFSrot, 3).ToString
                                Else
                                    t(12, cc + 2) = "N/A"
                                End If
                                If myStage(cc).Use_FS_PAS Then
                                    t(13, cc + 2) = Math.Round(myStage(cc).ToeFSpas, 3).ToString
                                Else
                                    t(13, cc + 2) = "N/A"
                                End If
                            Else
                                t(11, cc + 2) = "N/A"
                                t(12, cc + 2) = "N/A"
                                t(13, cc + 2) = "N/A"
                            End If

                        Next

                        ' The 2 passed here matches the two header rows built above; stressCheck
                        ' passes 1 for its single header row.
                        rep.addTable(0, w, t, DevExpress.XtraPrinting.BorderSide.All, SECTION_TEXT_FONT, 2, True)

                        'TEXT
                        rep.addLines(0, (ReportContent.getBlock("StageAssumptions", "legend")), SECTION_TEXT_FONT)

                    Next

                End With
                Return rep.getReport
            Catch ex As Exception
                ' Any failure, such as an out-of-range dsIndex or a stage array shorter than
                ' expected, discards the partly built report.
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Lists each prescribed boundary load of the section as one text line. It returns Nothing
        ''' when the section has no load array.
        ''' </summary>
        Public Shared Function prescribedConditions(ByVal dsIndex As Integer) As XtraReport
            Try
                Dim rep As New XtraReportBuilder
                Dim pl() As MOD_PrescribedConditions.PrescribedLoad = ModMain.DesignSections(dsIndex).PrescribedLoads

                ' An allocated but empty array still yields the title, text and legend with no
                ' load lines, because the loop runs from 0 to -1.
                If pl IsNot Nothing Then

                    ' TITLE
                    Dim lbl As DevExpress.XtraReports.UI.XRLabel
                    lbl = rep.addLine(SECTION_TITLE_LEFT, 600, (ReportContent.getBlock("PrescribedBoundary", "title")), SECTION_TITLE_FONT)
                    lbl.Borders = DevExpress.XtraPrinting.BorderSide.Bottom
                    lbl.BorderWidth = 2
                    rep.addSpace(4)

                    'TEXT
                    rep.addLines(0, (ReportContent.getBlock("PrescribedBoundary", "text")), SECTION_TEXT_FONT)

                    For k As Integer = pl.GetLowerBound(0) To pl.GetUpperBound(0)
                        ' The load Type offsets into the string table, so Type 0 uses lstr(354)
                        ' and Type 1 uses lstr(355). Positions use the length unit and VAL uses
                        ' UnitD, all printed unrounded.
                        rep.addLine(0, lstr(353) & " " & k & ": " & lstr(360) & lstr(354 + pl(k).Type) & ", " & lstr(361) & pl(k).WallIndex & ", X = " & pl(k).X & " " & MODprojectInfo.GeneralInfo.UnitL & ", " & lstr(359) & pl(k).Z & " " & MODprojectInfo.GeneralInfo.UnitL & ", VAL = " & pl(k).VAL & " " & MODprojectInfo.GeneralInfo.UnitD, SECTION_TEXT_FONT)
                    Next

                    'TEXT
                    rep.addLines(0, (ReportContent.getBlock("PrescribedBoundary", "legend")), SECTION_TEXT_FONT)

                    Return rep.getReport
                End If
                Return Nothing
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' For each support, writes identification lines and then a per-stage table of activity,
        ''' prestress, slab live load, added strain and base-slab status. Supports are listed in
        ''' array order.
        ''' </summary>
        Public Shared Function supportProperties(ByVal dsIndex As Integer) As XtraReport
            Try
                Dim ds As MOD_DesignSections.DesignSection = ModMain.DesignSections(dsIndex)
                Dim sup() As ModMain.Support = ModMain.DesignSections(dsIndex).Supports

                If sup IsNot Nothing Then
                    Dim rep As New XtraReportBuilder

                    ' TITLE
                    rep.addPageBreak()
                    Dim lbl As DevExpress.XtraReports.UI.XRLabel
                    ' This overload takes no width, so Width is set to 600 on the returned label
                    ' to match the other section titles.
                    lbl = rep.addLine(SECTION_TITLE_LEFT, (ReportContent.getBlock("SupportProperties", "title")), SECTION_TITLE_FONT)
                    lbl.Borders = DevExpress.XtraPrinting.BorderSide.Bottom
                    lbl.BorderWidth = 2
                    lbl.Width = 600
                    rep.addSpace(4)

                    'TEXT
                    rep.addLines(0, (ReportContent.getBlock("SupportProperties", "text")), SECTION_TEXT_FONT)

                    For m As Integer = sup.GetLowerBound(0) To sup.GetUpperBound(0)
                        ' The support Type offsets into the string table, so Type 2 selects
                        ' lstr(367).
                        rep.addLine(0, lstr(363) & m & ": " & lstr(364) & lstr(365 + sup(m).Type), SECTION_TEXT_FONT)
                        rep.addLine(0, "X = " & sup(m).X & " " & MODprojectInfo.GeneralInfo.UnitL & ", Z = " & sup(m).Z & " " & MODprojectInfo.GeneralInfo.UnitL & ", S = " & sup(m).S & " " & MODprojectInfo.GeneralInfo.UnitL, SECTION_TEXT_FONT)

                        Dim st As String
                        ' Type 0 shows both free and fixed lengths, and adds the Rfix percentage
                        ' only when the section's first stage uses springs. Types 1 to 3 show a
                        ' single length, L, taken from Lfree. Any other type gets no length line.
                        If sup(m).Type = 0 Then
                            st = "Lfree = " & Math.Round(sup(m).Lfree, 3) & " " & MODprojectInfo.GeneralInfo.UnitL & ", Lfix = " & Math.Round(sup(m).Lfix, 3) & " " & MODprojectInfo.GeneralInfo.UnitL
                            If ds.Stages(0).UseSprings Then st = st & ", Rfix = " & sup(m).Rfix & " %"
                            rep.addLine(0, st, SECTION_TEXT_FONT)
                        ElseIf sup(m).Type = 1 Or sup(m).Type = 2 Or sup(m).Type = 3 Then
                            rep.addLine(0, "L = " & Math.Round(sup(m).Lfree, 3) & " " & MODprojectInfo.GeneralInfo.UnitL, SECTION_TEXT_FONT)
                        End If

                        Dim wallName As String
                        ' Without a right wall, every support is labelled with the first wall.
                        ' Otherwise WallIndexEnd = -1 marks a support on one wall, and any other
                        ' value names the pair as "left-right".
                        If Not ds.UseRightWall Then
                            wallName = ds.MyWall(0).Name
                        Else
                            If sup(m).WallIndexEnd = -1 Then
                                wallName = ds.MyWall(sup(m).WallIndex).Name
                            Else
                                wallName = ds.MyWall(sup(m).WallIndex).Name & "-" & ds.MyWall(sup(m).WallIndexEnd).Name
                                ' Only a Type 3 support spanning two walls reports its moment
                                ' connection percentage.
                                If sup(m).Type = 3 Then wallName = wallName & ", Moment connect at walls (NL analysis only: 0% pin, 100% fixed)= " & sup(m).MomentEffective
                            End If
                        End If
                        rep.addLine(0, lstr(371) & wallName, SECTION_TEXT_FONT)

                        'TABLE
                        Dim w(5) As Integer
                        ' Six equal columns of 100, matching the six table columns.
                        w(0) = 100
                        w(1) = 100
                        w(2) = 100
                        w(3) = 100
                        w(4) = 100
                        w(5) = 100

                        ' The active and inactive labels come from the Reports.strings XML. If
                        ' either node is missing, SelectSingleNode returns Nothing, InnerText
                        ' throws, and the whole section becomes Nothing.
                        Dim sActive As String = Reports.strings.SelectSingleNode("Str263").InnerText
                        Dim sInactive As String = Reports.strings.SelectSingleNode("Str264").InnerText

                        ' Row count follows IsActive. Prestress, wL, ThermalE and TreatSlabAsPlug
                        ' must each be at least as long as IsActive wherever they are read below.
                        Dim t(5, sup(m).IsActive.GetUpperBound(0) + 2) As String
                        t(0, 0) = "Stage No"
                        t(1, 0) = "Active"
                        t(2, 0) = "Prestress"
                        t(3, 0) = "Slab live load"
                        t(4, 0) = "User add. strain"
                        t(5, 0) = "Is base slab"
                        t(0, 1) = " "
                        t(1, 1) = sActive & "/" & sInactive
                        t(2, 1) = "(" & MODprojectInfo.GeneralInfo.UnitF & ")"
                        t(3, 1) = "(" & MODprojectInfo.GeneralInfo.UnitS & ")"
                        t(4, 1) = "+expansion"
                        t(5, 1) = "Yes/No"

                        For cc As Integer = 0 To sup(m).IsActive.GetUpperBound(0)
                            t(0, cc + 2) = cc.ToString
                            ' IIf evaluates both branches, which is harmless here because both are
                            ' plain strings.
                            t(1, cc + 2) = IIf(sup(m).IsActive(cc), sActive, sInactive)

                            ' In VB, the comparison binds tighter than Not, so this reads "type is
                            ' neither 3 nor 4". Such supports show a prestress only in stages
                            ' where IsPrestressed is set.
                            If Not sup(m).Type = 3 And Not sup(m).Type = 4 Then
                                If sup(m).IsPrestressed(cc) Then
                                    t(2, cc + 2) = Math.Round(sup(m).Prestress(cc), 3).ToString
                                Else
                                    t(2, cc + 2) = " - "
                                End If
                            Else
                                t(2, cc + 2) = " - "
                            End If

                            ' Slab live load applies only to Type 3 supports.
                            If sup(m).Type = 3 Then
                                t(3, cc + 2) = Math.Round(sup(m).wL(cc), 3).ToString
                            Else
                                t(3, cc + 2) = " - "
                            End If

                            If sup(m).Type = 3 Or sup(m).Type = 1 Then
                                ' User-added strain is shown only for Type 1 or 3 supports that
                                ' connect two different existing walls. A support with
                                ' WallIndexEnd = -1, or one whose start and end index are equal,
                                ' shows a dash.
                                If sup(m).WallIndex >= 0 And Not sup(m).WallIndex = sup(m).WallIndexEnd And sup(m).WallIndexEnd >= 0 Then
                                    t(4, cc + 2) = sup(m).ThermalE(cc)
                                Else
                                    t(4, cc + 2) = " - "
                                End If
                            Else
                                t(4, cc + 2) = " - "
                            End If

                            ' The base-slab flag applies only to Type 3 supports.
                            If sup(m).Type = 3 Then
                                If sup(m).TreatSlabAsPlug(cc) Then
                                    t(5, cc + 2) = "Yes"
                                Else
                                    t(5, cc + 2) = "No"
                                End If
                            Else
                                t(5, cc + 2) = " - "
                            End If
                        Next

                        ' The table is indented by 8, and a spacer of 4 separates consecutive
                        ' supports.
                        rep.addTable(8, w, t, DevExpress.XtraPrinting.BorderSide.All, SECTION_TEXT_FONT, 2, True)
                        rep.addSpace(4)
                    Next

                    'TEXT
                    rep.addLines(0, (ReportContent.getBlock("SupportProperties", "legend")), SECTION_TEXT_FONT)

                    Return rep.getReport
                End If
                Return Nothing
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Builds one support's reaction table for reactions. Stage rows follow Fx, so IsActive
        ''' must have at least as many entries as Fx.
        ''' </summary>
        Private Shared Function reaction(ByRef sp As ModMain.Support, ByVal index As Integer) As XtraReport
            Try
                Dim rep As New XtraReportBuilder

                Dim w(1) As Integer
                w(0) = 100
                w(1) = 100

                ' Upper bound Fx.Length + 1 gives header rows 0 and 1 plus one row per stage. For
                ' example, 4 stages fill rows 2 to 5.
                Dim t(1, sp.Fx.Length + 1) As String
                t(0, 0) = "Stage No"
                t(1, 0) = "R"
                t(0, 1) = ""
                t(1, 1) = "(" & MODprojectInfo.GeneralInfo.UnitF & ")"

                For cc As Integer = 0 To sp.Fx.GetUpperBound(0)
                    t(0, cc + 2) = cc.ToString
                    ' Inactive stages print 0 regardless of the stored Fx value.
                    If sp.IsActive(cc) Then
                        t(1, cc + 2) = Math.Round(sp.Fx(cc), 3).ToString
                    Else
                        t(1, cc + 2) = "0"
                    End If
                Next

                ' This overload also takes a caption, lstr(363) followed by the support index.
                rep.addTable(0, lstr(363) & index, w, t, DevExpress.XtraPrinting.BorderSide.All, SECTION_TEXT_FONT, 2, True)
                Return rep.getReport
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Unlike supportProperties, this section starts without a page break. Each support's
        ''' reaction table is embedded as a separate subreport.
        ''' </summary>
        Public Shared Function reactions(ByVal dsIndex As Integer) As XtraReport
            Try
                Dim ds As MOD_DesignSections.DesignSection = ModMain.DesignSections(dsIndex)
                Dim sup() As ModMain.Support = ModMain.DesignSections(dsIndex).Supports

                If sup IsNot Nothing Then
                    Dim rep As New XtraReportBuilder

                    ' TITLE
                    Dim lbl As DevExpress.XtraReports.UI.XRLabel
                    lbl = rep.addLine(SECTION_TITLE_LEFT, (ReportContent.getBlock("SupportReactions", "title")), SECTION_TITLE_FONT)
                    lbl.Borders = DevExpress.XtraPrinting.BorderSide.Bottom
                    lbl.BorderWidth = 2
                    lbl.Width = 600
                    rep.addSpace(4)

                    'TEXT
                    rep.addLines(0, (ReportContent.getBlock("SupportReactions", "text")), SECTION_TEXT_FONT)

                    For k As Integer = 0 To sup.GetUpperBound(0)
                        rep.addSpace(4)
                        ' The support's array index k is passed through and becomes the number in
                        ' its table caption.
                        rep.addSubreport(0, reaction(sup(k), k))
                    Next

                    'TEXT
                    rep.addLines(0, (ReportContent.getBlock("SupportReactions", "legend")), SECTION_TEXT_FONT)

                    Return rep.getReport
                End If
                Return Nothing
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Builds one support's ratio table for stressChecks. Its grid has a single header row, so
        ''' stage cc sits in row cc + 1.
        ''' </summary>
        Private Shared Function stressCheck(ByRef sp As ModMain.Support, ByVal index As Integer) As XtraReport
            Try
                Dim rep As New XtraReportBuilder

                rep.addLine(16, lstr(363) & index, TABLE_TITLE_FONT)

                Dim w(3) As Integer
                w(0) = 80
                w(1) = 80
                w(2) = 80
                w(3) = 80

                ' Rows follow Fx, while IsActive, StressCheck, StressCheckSTR and StressCheckGEO
                ' are all indexed with the same stage number.
                Dim t(3, sp.Fx.GetUpperBound(0) + 1) As String
                t(0, 0) = "Stage No"
                t(1, 0) = "R/CAP"
                t(2, 0) = "R/STR"
                t(3, 0) = "R/GEO"

                For cc As Integer = 0 To sp.Fx.GetUpperBound(0)
                    t(0, cc + 1) = cc.ToString
                    ' Inactive stages show N/A in all three ratio columns instead of their stored
                    ' values.
                    If sp.IsActive(cc) Then
                        t(1, cc + 1) = Math.Round(sp.StressCheck(cc), 3).ToString
                        t(2, cc + 1) = Math.Round(sp.StressCheckSTR(cc), 3).ToString
                        t(3, cc + 1) = Math.Round(sp.StressCheckGEO(cc), 3).ToString
                    Else
                        t(1, cc + 1) = "N/A"
                        t(2, cc + 1) = "N/A"
                        t(3, cc + 1) = "N/A"
                    End If
                Next

                ' A second caption line built from lstr(438), the support index and lstr(439) sits
                ' between the support heading and its table.
                rep.addLine(16, lstr(438) & index & lstr(439), TABLE_TITLE_FONT)
                rep.addTable(0, w, t, DevExpress.XtraPrinting.BorderSide.All, SECTION_TEXT_FONT, 1, True)
                Return rep.getReport
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Collects stress-check tables for the section's supports under the lstr(374) title,
        ''' without intro text or legend.
        ''' </summary>
        Public Shared Function stressChecks(ByVal dsIndex As Integer) As XtraReport
            Try
                Dim ds As MOD_DesignSections.DesignSection = ModMain.DesignSections(dsIndex)
                Dim sup() As ModMain.Support = ModMain.DesignSections(dsIndex).Supports

                If sup IsNot Nothing Then
                    Dim rep As New XtraReportBuilder

                    ' TITLE
                    Dim lbl As DevExpress.XtraReports.UI.XRLabel
                    lbl = rep.addLine(SECTION_TITLE_LEFT, lstr(374), SECTION_TITLE_FONT)
                    lbl.Borders = DevExpress.XtraPrinting.BorderSide.Bottom
                    lbl.BorderWidth = 2
                    lbl.Width = 600

                    For j As Integer = 0 To sup.GetUpperBound(0)
                        ' Only support types 0 to 3 get a table. Other types are skipped, but
                        ' their array index still numbers the ones that follow.
                        If sup(j).Type = 0 Or sup(j).Type = 1 Or sup(j).Type = 2 Or sup(j).Type = 3 Then
                            rep.addSpace(4)
                            rep.addSubreport(0, stressCheck(sup(j), j))
                        End If
                    Next

                    ' If supports exist but none qualifies, the report holds only the title.
                    Return rep.getReport
                End If
                Return Nothing
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

    End Class
End Module
