' Builds DevExpress sub-reports for the slope stability results of one design section. Each shared
' function reads DesignSections(dsIndex) and writes lines, tables or images into a fresh
' XtraReportBuilder, then returns builder.getReport. If anything throws, the function returns
' Nothing instead of a report. The assumptions text comes from the first slope result set,
' SlopeSR(0); the per-stage output depends on each stage's IncludeInReport and
' SlopeStabIsCalculated flags. stageSketchesSlope shares the ModMain display flags with the rest
' of the program: it overrides them for each drawing and puts every changed flag back in a Finally
' block.
Imports NORNETO.MOD_SlopeStabl
Imports NORNETO.MODprojectInfo
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraPrinting

Partial Module Reports

    Partial Public Class SubReport


        ''' <summary>
        ''' Writes the slope search settings of SlopeSR(0) as plain text lines. Any exception,
        ''' including a dsIndex outside DesignSections or an empty SlopeSR, is swallowed and the
        ''' caller gets Nothing rather than a report.
        ''' </summary>
        Public Shared Function slopeAssumptions(ByVal dsIndex As Integer) As DevExpress.XtraReports.UI.XtraReport
            Dim builder As New XtraReportBuilder

            Try

                Dim ds As DesignSection
                Dim uL As String

                With builder

                    ' A 600-wide label with a 2-point bottom border works as an underlined section
                    ' title; the other functions repeat this pattern.
                    With .addLine(SECTION_TITLE_LEFT, 600, lstr(19), SECTION_TITLE_FONT)
                        .Borders = BorderSide.Bottom
                        .BorderWidth = 2
                    End With

                    ds = DesignSections(dsIndex)
                    ' Every length printed below is followed by the project length unit held in
                    ' uL.
                    uL = GeneralInfo.UnitL

                    ' Shows the iteration count and the convergence tolerance, which is printed
                    ' with a percent sign.
                    builder.addLine(0, lstr(402) & ds.SlopeSR(0).nIter & ", " & lstr(403) & ds.SlopeSR(0).TOL & "%", SECTION_TEXT_FONT)

                    ' DX is rounded to three decimals before printing, so 0.12345 prints as 0.123.
                    builder.addLine(0, lstr(404) & Math.Round(ds.SlopeSR(0).DX, 3) & " " & uL, SECTION_TEXT_FONT)
                    builder.addLine(0, lstr(405), SECTION_TEXT_FONT)

                    ' Describes the grid of trial centres: the x range xL to xR split into nX
                    ' points, and on the next line the y range yT to yB with nY points.
                    builder.addLine(0, lstr(406) & ds.SlopeSR(0).xL & " " & uL & ", " & lstr(407) & ds.SlopeSR(0).xR & " " & uL & ", " & lstr(410) & ds.SlopeSR(0).nX, SECTION_TEXT_FONT)
                    builder.addLine(0, lstr(408) & ds.SlopeSR(0).yT & " " & uL & ", " & lstr(409) & ds.SlopeSR(0).yB & " " & uL & ", " & lstr(411) & ds.SlopeSR(0).nY, SECTION_TEXT_FONT)

                    ' R_StartType 0 takes the starting radius from the bottom value Rs_FromBot.
                    ' Any other value, not only 1, falls to Case Else and prints Rs_FromSub.
                    Select Case ds.SlopeSR(0).R_StartType
                        Case 0
                            builder.addLine(0, lstr(412) & ds.SlopeSR(0).Rs_FromBot & " " & uL, SECTION_TEXT_FONT)
                        Case Else
                            builder.addLine(0, lstr(413) & ds.SlopeSR(0).Rs_FromSub & " " & uL, SECTION_TEXT_FONT)
                    End Select

                    ' Only R_FinType values 0, 1 and 2 print a line. Any other value leaves the
                    ' final-radius setting out of the report without an error.
                    Select Case ds.SlopeSR(0).R_FinType

                        Case 0
                            builder.addLine(0, lstr(414), SECTION_TEXT_FONT)

                        Case 1
                            builder.addLine(0, lstr(415) & ds.SlopeSR(0).Rf_StrP & " " & uL, SECTION_TEXT_FONT)

                        Case 2
                            builder.addLine(0, lstr(416) & ds.SlopeSR(0).Rf_EL & " " & uL, SECTION_TEXT_FONT)
                    End Select

                    ' The radius count nR is placed before the string, not after it as the other
                    ' values are.
                    builder.addLine(0, ds.SlopeSR(0).nR & lstr(417), SECTION_TEXT_FONT)

                    ' The active factor A_act sits between two strings only when it is included;
                    ' otherwise a fixed sentence is printed. The passive block below follows the
                    ' same pattern.
                    If ds.SlopeSR(0).IncludeAct Then
                        builder.addLine(0, lstr(418) & ds.SlopeSR(0).A_act & lstr(419), SECTION_TEXT_FONT)
                    Else
                        builder.addLine(0, lstr(420), SECTION_TEXT_FONT)
                    End If

                    If ds.SlopeSR(0).IncludePas Then
                        builder.addLine(0, lstr(421) & ds.SlopeSR(0).A_pas & lstr(422), SECTION_TEXT_FONT)
                    Else
                        builder.addLine(0, lstr(423), SECTION_TEXT_FONT)
                    End If

                    ' The string is chosen by adding SUP_Type to 424, so type 0 prints lstr(424)
                    ' and type 1 prints lstr(425). A type of 4 would reach lstr(428), the text
                    ' that is also used for the wall shear line.
                    builder.addLine(0, lstr(424 + ds.SlopeSR(0).SUP_Type), SECTION_TEXT_FONT)

                    If ds.SlopeSR(0).UseWallShear Then
                        builder.addLine(0, lstr(428), SECTION_TEXT_FONT)

                        ' The Vult line is nested, so it appears only when wall shear is used as
                        ' well.
                        If ds.SlopeSR(0).UseWallVult Then
                            builder.addLine(0, lstr(429), SECTION_TEXT_FONT)
                        End If
                    End If

                    ' VER_Type 1 and 2 each add a second line with the division count VER_Ndiv.
                    ' Type 0 prints one line, and other values print nothing.
                    Select Case ds.SlopeSR(0).VER_Type

                        Case 0
                            builder.addLine(0, lstr(430), SECTION_TEXT_FONT)

                        Case 1
                            builder.addLine(0, lstr(431), SECTION_TEXT_FONT)
                            builder.addLine(0, lstr(432) & ds.SlopeSR(0).VER_Ndiv, SECTION_TEXT_FONT)

                        Case 2
                            builder.addLine(0, lstr(433), SECTION_TEXT_FONT)
                            builder.addLine(0, lstr(434) & ds.SlopeSR(0).VER_Ndiv, SECTION_TEXT_FONT)
                    End Select
                    ' The soil nail block appears only when the section has a SoilNails object,
                    ' whatever the mobilization settings are.
                    If ds.SoilNails IsNot Nothing Then
                        If ds.SlopeSR(0).SoilNails_CalculateMobilizationFromIteration = True Then
                            builder.addLine(0, "Mobilized soil nail axial force distribution calculated with back analysis for FS=1.0", SECTION_TEXT_FONT)
                            builder.addLine(0, "   Soil nail mobilization interaction factor Imob= " & ds.SlopeSR(0).SoilNails_MobilizationInteractionFactor, SECTION_TEXT_FONT)
                            builder.addLine(0, "   Imob= 0 means that FX.mobilized = FX.nail for FS=1.0, Imob= 1 means that FX.mobilized = FX.nail ultimate", SECTION_TEXT_FONT)
                            builder.addLine(0, "   Minimum soil nail mobilization factor SNmin.mob = " & ds.SlopeSR(0).SoilsNails_MinMobilizationFactor, SECTION_TEXT_FONT)
                            ' The printed formula, worked through: with Fx(FS=1.0)=40, Fx.ULT=100
                            ' and Imob=0.5, it gives 40+0.5×60=70. With SNmin.mob=0.8 the floor is
                            ' 80, so the mobilized force would be 80.
                            builder.addLine(0, "   Fx.mob = Fx(FS=1.0) + Imob x (Fx.ULT -Fx(FS=1.0)) >= SNmin.mob x Fx.ULT ", SECTION_TEXT_FONT)
                        Else
                            builder.addLine(0, "User assumes that all ultimate bond resistance is mobilized for calculating axial force distribution for soil nails.", SECTION_TEXT_FONT)
                        End If

                    End If

                End With

                ' The report exists only if every line above was added without an exception.
                Return builder.getReport
            Catch ex As Exception
                Return Nothing
            End Try

        End Function

        ''' <summary>
        ''' Lists, for each reported stage, the critical slip circle and its slice table. templ is
        ''' read only for its step settings.
        ''' </summary>
        Public Shared Function SlopedetailResults(ByRef templ As ReportTemplate, ByVal dsIndex As Integer) As DevExpress.XtraReports.UI.XtraReport
            Dim builder As New XtraReportBuilder
            Dim myTitle As String
            Try
                Dim ds As DesignSection
                Dim u As Integer
                Dim stages As Integer
                Dim nWall As Integer
                Dim LL As DevExpress.XtraReports.UI.XRLabel

                ds = DesignSections(dsIndex)
                nWall = 0
                Dim stageStart As Integer = 0
                ' When Stages is empty, GetUpperBound returns -1 and the stage loop below does not
                ' run, so only the titles and the legend are printed.
                Dim stageStop As Integer = ds.Stages.GetUpperBound(0)
                If ds.UseRightWall And ds.MyWall.GetUpperBound(0) >= 0 Then nWall = 1
                Dim steps As Integer = CInt(IIf(templ.detailResults.useStep, templ.detailResults.steps, 1))
                With builder

                    LL = .addLine(SECTION_TITLE_LEFT, lstr(3000), SECTION_TITLE_FONT)
                    LL.Width = 600
                    LL.Borders = BorderSide.Bottom
                    LL.BorderWidth = 2
                    builder.addSpace(4)

                    myTitle = lstr(3001) & ds.Name
                    builder.addLines(0, myTitle, SECTION_TEXT_FONT)

                    ' The stage number in each table title is the array index, starting at 0.
                    For stages = stageStart To stageStop Step 1
                        If ds.Stages(stages).IncludeInReport Then
                            ' title of table
                            builder.addSpace(4)

                            builder.addLine(16, lstr(3002) & stages, TABLE_TITLE_FONT)

                            ' A stage that is included but not yet calculated gets a notice line
                            ' instead of a table, so the stage is still listed.
                            If Not ds.Stages(stages).SlopeStabIsCalculated Then
                                builder.addLine(16, lstr(3003), TABLE_FONT)
                            Else
                                builder.addLine(16, lstr(3004), TABLE_FONT)
                                ' SLPcrit holds the centre of the critical circle, X and Y, and
                                ' its factor FSrot, all rounded to three decimals.
                                myTitle = lstr(3005) & Math.Round(ds.Stages(stages).SLPcrit.X, 3) & " z= " & Math.Round(ds.Stages(stages).SLPcrit.Y, 3)
                                myTitle &= " FS= " & Math.Round(ds.Stages(stages).SLPcrit.FSrot, 3)
                                builder.addLine(16, myTitle, TABLE_FONT)
                                Dim values(,) As String
                                ' Called with the full slice range, from 0 to the upper bound of
                                ' Slices, so every slice of the stage is tabulated. values must be
                                ' filled here, because its bounds are read on the next line.
                                ds.Stages(stages).SlopeSur.GenerateSlopeSliceTable(values, ds.Stages(stages).SlopeSur, ds.Stages(stages).SLPcrit, stages, 0, ds.Stages(stages).SlopeSur.Slices.GetUpperBound(0), ds)
                                ' One width of 30 for each index of the first dimension of values;
                                ' addTable matches these widths to that dimension.
                                Dim w(values.GetUpperBound(0)) As Integer
                                For u = 0 To w.GetUpperBound(0)
                                    w(u) = 30
                                Next
                                builder.addTable(0, w, values, BorderSide.All, TABLE_FONT, 2, False)
                            End If
                        End If
                    Next

                    ' The legend is added once after all stages, even when no stage produced a
                    ' table.
                    .addLines(0, ReportContent.getBlock("DetailTables", "legend"), SECTION_TEXT_FONT)
                    '
                    ' end of 3000
                    '
                End With
                Return builder.getReport
            Catch ex As Exception
                Return Nothing
            End Try
        End Function


        ''' <summary>
        ''' Draws one sketch per reported and calculated stage, each on its own page. dsIndex is
        ''' ByRef but only read.
        ''' </summary>
        Public Shared Function stageSketchesSlope(ByRef dsIndex As Integer) As DevExpress.XtraReports.UI.XtraReport

            Dim builder As New XtraReportBuilder
            Try
                Dim ds As DesignSection = DesignSections(dsIndex)
                Dim final As Integer = ds.Stages.GetUpperBound(0)
                Dim n As String = MyProjectFilename


                ' Long file names are shortened to the first 5 characters, two dots and the last
                ' 60 characters. A 100-character name therefore becomes 67 characters.
                If n.Length > 60 Then n = MyProjectFilename.Substring(0, 5) & ".." & MyProjectFilename.Substring(n.Length - 60)

                ' The sketches section always starts on a new page.
                builder.addPageBreak()

                With builder

                    With .addLine(SECTION_TITLE_LEFT, 600, ReportContent.getBlock("StageSlopeSketch", "title"), SECTION_TITLE_FONT)
                        .Borders = BorderSide.Bottom
                        .BorderWidth = 2
                    End With
                    builder.addSpace(5)

                    .addLines(0, ReportContent.getBlock("StageSlopeSketch", "text"), SECTION_TEXT_FONT)
                End With
                ' The array is sized like DrawMyResults, so every entry starts False. Only entries
                ' 11, 12 and 14 to 17 copy the user's choice, while 13, 18 and 19 are forced on.
                ' If DrawMyResults has fewer than 20 entries, these writes throw and the whole
                ' function returns Nothing.
                Dim drawThesegraphs() As Boolean
                ReDim drawThesegraphs(ModMain.DrawMyResults.GetUpperBound(0))
                drawThesegraphs(11) = ModMain.DrawMyResults(11)
                drawThesegraphs(12) = ModMain.DrawMyResults(12)
                drawThesegraphs(14) = ModMain.DrawMyResults(14)
                drawThesegraphs(15) = ModMain.DrawMyResults(15)
                drawThesegraphs(16) = ModMain.DrawMyResults(16)
                drawThesegraphs(17) = ModMain.DrawMyResults(17)
                drawThesegraphs(18) = True
                drawThesegraphs(19) = True
                drawThesegraphs(13) = True
                For index As Integer = 0 To final

                    ' Both flags must be set; stages without slope results are skipped silently,
                    ' with no placeholder page.
                    If ds.Stages(index).IncludeInReport And ds.Stages(index).SlopeStabIsCalculated Then

                        ' A new white canvas is made for each stage; only its Graphics object is
                        ' disposed after drawing, because the bitmap itself goes into the report.
                        Dim bmp As New Bitmap(622, 705)
                        Dim g As Graphics = Graphics.FromImage(bmp)
                        g.Clear(Color.White)

                        ' The global display flags are saved so the report drawing cannot change
                        ' what the user sees on screen. Show_EuropeanBeamDimensions is saved but
                        ' never overridden.
                        Dim a1 As Boolean = ModMain.Show_Soil_CF
                        Dim a2 As Boolean = ModMain.Show_XY
                        Dim a3 As Boolean = ModMain.Show_MinMax
                        Dim a4 As Boolean = ModMain.Show_Envelopes
                        Dim a5 As Boolean = ModMain.Show_AnalysisSummary
                        Dim a6 As Boolean = ModMain.Show_AllBuildings
                        Dim a7 As Boolean = ModMain.Show_Dimensions
                        Dim a8 As Boolean = ModMain.Show_SoilSpringParameters
                        Dim a9 As Boolean = ModMain.Show_ToeFS
                        Dim a10 As Boolean = ModMain.Show_Assumptions
                        Dim a11 As Boolean = ModMain.Show_Reinforcement
                        Dim a12 As Boolean = ModMain.Show_SliceResults
                        Dim a13 As Boolean = ModMain.Show_KpKaValues
                        Dim a14 As Boolean = ModMain.Show_WaterElevations
                        Dim a15 As Boolean = ModMain.Show_GlobalEnvelopes
                        Dim a16 As Boolean = ModMain.Show_Ratio_Combined
                        Dim a17 As Boolean = ModMain.Show_Ratio_Moment
                        Dim a18 As Boolean = ModMain.Show_Ratio_Shear
                        Dim a19 As Boolean = ModMain.Auto_SoilKP
                        Dim a20 As Boolean = ModMain.Auto_SoilKP_Caquot
                        Dim a21 As Boolean = ModMain.Show_SpringNONLEVEL
                        Dim a22 As Boolean = ModMain.Show_SpringFiles
                        Dim a23 As Boolean = ModMain.Show_EuropeanBeamDimensions
                        Dim a24 As Boolean = ModMain.Show_InfoOnSide
                        Dim a25 As Boolean = ModMain.Show_InfoOnSideInPrint
                        Dim a26 As Boolean = ModMain.Show_WallRatiosAsDiagrams
                        Dim a27 As Boolean = ModMain.ShowAxes
                        Dim a28 As Boolean = ModMain.ShowGrid

                        ' The sketch keeps min/max values and dimensions and switches the other
                        ' overlays off, so all sketches look the same whatever the screen settings
                        ' are.
                        ModMain.Show_Soil_CF = False
                        ModMain.Show_XY = False
                        ModMain.Show_MinMax = True
                        ModMain.Show_Envelopes = False
                        ModMain.Show_AnalysisSummary = False
                        ModMain.Show_AllBuildings = False
                        ModMain.Show_Dimensions = True
                        ModMain.Show_SoilSpringParameters = False
                        ModMain.Show_ToeFS = False
                        ModMain.Show_Assumptions = False
                        ModMain.Show_Reinforcement = False
                        ModMain.Show_SliceResults = False
                        ModMain.Show_KpKaValues = False
                        ModMain.Show_WaterElevations = False
                        ModMain.Show_GlobalEnvelopes = False
                        ModMain.Show_Ratio_Combined = False
                        ModMain.Show_Ratio_Moment = False
                        ModMain.Show_Ratio_Shear = False
                        ModMain.Auto_SoilKP = False
                        ModMain.Auto_SoilKP_Caquot = False
                        ModMain.Show_SpringNONLEVEL = False
                        ModMain.Show_SpringFiles = False
                        ModMain.Show_InfoOnSide = False
                        ModMain.Show_InfoOnSideInPrint = False
                        ModMain.Show_WallRatiosAsDiagrams = False
                        ModMain.ShowAxes = False
                        ModMain.ShowGrid = False

                        ' Slope draw
                        Try
                        ' Draws the stage into g with size arguments 570 (15×38) and 775, and the
                        ' vertical origin is moved up by 50. The drawThesegraphs mask selects
                        ' which result graphs appear.
                        Call ModMain.UpdateExcavationStages(ds, g, 15 * 38, 775, ds.Stages(index), ds.MyInfo, ds.GlobalXY, index, ModMain.XoGen, ModMain.ZoGen - 50, ModMain.ShowInfoOnSideInReports, ModMain.ShowAssumptionsOnBottomReports, True, drawThesegraphs, dsIndex)
                        Finally
                        ' Runs even when drawing fails, so the flags are always restored. The
                        ' exception still reaches the outer Catch, and the whole report becomes
                        ' Nothing.
                        ModMain.Show_Soil_CF = a1
                        ModMain.Show_XY = a2
                        ModMain.Show_MinMax = a3
                        ModMain.Show_Envelopes = a4
                        ModMain.Show_AnalysisSummary = a5
                        ModMain.Show_AllBuildings = a6
                        ModMain.Show_Dimensions = a7
                        ModMain.Show_SoilSpringParameters = a8
                        ModMain.Show_ToeFS = a9
                        ModMain.Show_Assumptions = a10
                        ModMain.Show_Reinforcement = a11
                        ModMain.Show_SliceResults = a12
                        ModMain.Show_KpKaValues = a13
                        ModMain.Show_WaterElevations = a14
                        ModMain.Show_GlobalEnvelopes = a15
                        ModMain.Show_Ratio_Combined = a16
                        ModMain.Show_Ratio_Moment = a17
                        ModMain.Show_Ratio_Shear = a18
                        ModMain.Auto_SoilKP = a19
                        ModMain.Auto_SoilKP_Caquot = a20
                        ModMain.Show_SpringNONLEVEL = a21
                        ModMain.Show_SpringFiles = a22
                        ModMain.Show_InfoOnSide = a24
                        ModMain.Show_InfoOnSideInPrint = a25
                        ModMain.Show_WallRatiosAsDiagrams = a26
                        ModMain.ShowAxes = a27
                        ModMain.ShowGrid = a28
                        g.Dispose()
                        End Try

                        ' With the info box on, the bitmap is framed with the design section
                        ' index, stage name, engineer, company, owner and version text, the
                        ' shortened file name, today's short date and the template logo.
                        If Reports.useInfoRectInSketches Then
                            builder.addImage(0, Reports.Utils.insertInfoRectangle(bmp,
                                                         "DS: " & dsIndex & ", " & DesignSections(dsIndex).Stages(index).Name,
                                                         GeneralInfo.Engineer,
                                                         GeneralInfo.Company,
                                                         Reports.Utils.infoRectOwner,
                                                         Reports.Utils.infoRectVersion,
                                                         n,
                                                         Date.Now.ToShortDateString,
                                                         ReportContent.getImage("StageSketch", "logo")))
                        Else
                            builder.addImage(0, bmp)
                        End If
                        ' SECTION_TITLE_LEFT is used here as the amount of vertical space, not as
                        ' an indent.
                        builder.addSpace(SECTION_TITLE_LEFT)

                        ' A page break follows every sketch, so each stage fills its own page and
                        ' the report ends with a break.
                        builder.addPageBreak()
                    End If
                Next index


                Return builder.getReport
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Tabulates, for each reported stage, the axial results of all soil nails. It has the same
        ''' structure as SlopedetailResults but uses a different string range and table source.
        ''' </summary>
        Public Shared Function SoilNaildetailResults(ByRef templ As ReportTemplate, ByVal dsIndex As Integer) As DevExpress.XtraReports.UI.XtraReport
            Dim builder As New XtraReportBuilder
            Dim myTitle As String
            Try
                Dim ds As DesignSection
                Dim u As Integer
                Dim stages As Integer
                Dim nWall As Integer
                Dim LL As DevExpress.XtraReports.UI.XRLabel

                ds = DesignSections(dsIndex)
                nWall = 0
                Dim stageStart As Integer = 0
                Dim stageStop As Integer = ds.Stages.GetUpperBound(0)
                If ds.UseRightWall And ds.MyWall.GetUpperBound(0) >= 0 Then nWall = 1
                Dim steps As Integer = CInt(IIf(templ.detailResults.useStep, templ.detailResults.steps, 1))
                With builder

                    LL = .addLine(SECTION_TITLE_LEFT, lstr(3100), SECTION_TITLE_FONT)
                    LL.Width = 600
                    LL.Borders = BorderSide.Bottom
                    LL.BorderWidth = 2
                    builder.addSpace(4)

                    myTitle = lstr(3101) & ds.Name
                    builder.addLines(0, myTitle, SECTION_TEXT_FONT)
                    ' Without soil nails, only a notice is printed, followed by the legend.
                    If ds.SoilNails Is Nothing Then
                        builder.addLines(0, lstr(3102), SECTION_TEXT_FONT)
                    Else
                        ' x is created once before the loop and used only to call the table
                        ' generator for each stage; the section and stage are passed in
                        ' explicitly.
                        Dim x As New SoilNail(0, 0, 0.0, 0.0, 1.0, 1.0, 0)
                        For stages = stageStart To stageStop Step 1
                            If ds.Stages(stages).IncludeInReport Then
                                ' title of table
                                builder.addSpace(4)

                                builder.addLine(16, lstr(3103) & stages, TABLE_TITLE_FONT)

                                ' As in the slope tables, an uncalculated stage gets a notice
                                ' instead of a table.
                                If Not ds.Stages(stages).SlopeStabIsCalculated Then
                                    builder.addLine(16, lstr(3104), TABLE_FONT)
                                Else
                                    builder.addLine(16, lstr(3105), TABLE_FONT)
                                    myTitle = lstr(3106) & Math.Round(ds.Stages(stages).SLPcrit.X, 3) & " z= " & Math.Round(ds.Stages(stages).SLPcrit.Y, 3)
                                    myTitle = myTitle & " FS= " & Math.Round(ds.Stages(stages).SLPcrit.FSrot, 3)
                                    builder.addLine(16, myTitle, TABLE_FONT)
                                    Dim values(,) As String
                                    ' The last argument True asks for all nails of the stage in
                                    ' one table; values must come back filled, because its bounds
                                    ' size the widths below.
                                    x.GenerateResultTableOneStageAllNails(values, ds.ProjectInfo, ds, stages, True)
                                    Dim w(values.GetUpperBound(0)) As Integer
                                    For u = 0 To w.GetUpperBound(0)
                                        w(u) = 40
                                    Next
                                    ' Every column is 40 wide except the first, which is widened
                                    ' to 50 after the loop.
                                    w(0) = 50
                                    builder.addTable(0, w, values, BorderSide.All, TABLE_FONT, 2, False)
                                End If

                            End If
                        Next
                    End If

                    ' The soil nail legend is printed even when the section has no nails.
                    .addLines(0, ReportContent.getBlock("SoilNails", "legend"), SECTION_TEXT_FONT)

                End With
                Return builder.getReport
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

    End Class

End Module
