' Builds three report sections with the DevExpress XtraReportBuilder: a tieback property table, a
' helical anchor table followed by one plate table and method notes per anchor, and a sketch image
' for each reported stage of a design section. Each function first writes a title label underlined
' by a 2-wide bottom border, a small space and intro text from ReportContent, then adds its
' content. Tables are filled as a two-dimensional string array: the first index is the column,
' matching the wTabel widths. Row 0 holds names, row 1 holds units from GeneralInfo, and rows 2
' onward hold data. Any exception, including one thrown on purpose when nothing is used, makes a
' function return Nothing instead of a report.
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraReports
Imports DevExpress.XtraReports.UI
Imports CBIOS4NET

Partial Module Reports

    Partial Class SubReport

        Public Shared Function tiebacks() As XtraReport
            Dim rb As New XtraReportBuilder
            Try
                Dim Ntb As Integer = ModMain.Tiebacks.GetUpperBound(0)
                Dim rTBs() As Integer
                ' The loop below reads rTBs as indices into ModMain.Tiebacks, so each table row
                ' maps back to one tieback in the global array.
                Dim allTBinDS As Boolean = UsedTiebacksInAllDesignSections(DesignSections, rTBs)
                ' When no tieback qualifies, the throw lands in the Catch below and the function
                ' returns Nothing, so the section is left out rather than printed empty.
                If allTBinDS = False Then Throw New Exception
                ' With three used tiebacks, Ntb becomes 2 and the ReDim below gives rows 0 to 4:
                ' the name row, the unit row and three data rows.
                Ntb = rTBs.GetUpperBound(0)
                ' addLine returns the created label so its borders can be styled afterwards; the
                ' bottom border at width 2 underlines the section title.
                Dim temp As XRLabel = rb.addLine(SubReport.SECTION_TITLE_LEFT, 600, ReportContent.getBlock("Tieback", "title"), SECTION_TITLE_FONT)
                temp.Borders = DevExpress.XtraPrinting.BorderSide.Bottom
                temp.BorderWidth = 2
                rb.addSpace(4)
                rb.addLines(0, ReportContent.getBlock("Tieback", "text"), SECTION_TEXT_FONT)
                Dim stbType As String = lstr(263)  'strand
                Dim userWire As String = lstr(264) '"user wire"  'user wire/ user strands
                'table alles in 1
                Dim wTabel() As Integer = {50, 35, 35, 35, 35, 40, 35, 40, 40, 40, 40, 40, 50, 40, 40, 53}
                Dim vTabel(,) As String
                ' The second bound is Ntb + 2 because the two header rows come before the data
                ' rows.
                ReDim vTabel(15, Ntb + 2)

                vTabel(0, 0) = "Name"
                vTabel(1, 0) = "Fy"
                vTabel(2, 0) = "Fc'"
                vTabel(3, 0) = "Dfix"
                vTabel(4, 0) = "Number"
                vTabel(5, 0) = "Dinside"
                vTabel(6, 0) = "Afree"
                vTabel(7, 0) = "Efree"
                vTabel(8, 0) = "Pa STR"
                vTabel(9, 0) = "Pu STR"
                vTabel(10, 0) = "PresGr"
                vTabel(11, 0) = "FSgeo"
                vTabel(12, 0) = "UserGcap"
                vTabel(13, 0) = "Pa GEO"
                vTabel(14, 0) = "Pu GEO"
                vTabel(15, 0) = "WireModel"

                ' Row 1 carries units built from GeneralInfo, so the headers follow the project's
                ' unit settings without changing the data loop.
                vTabel(0, 1) = "" '"Name"
                vTabel(1, 1) = "(" & GeneralInfo.UnitFy & ")"   '"Fy"
                vTabel(2, 1) = "(" & GeneralInfo.UnitFy & ")"   '"Fc'"
                vTabel(3, 1) = "(" & GeneralInfo.UnitD & ")"  '"Dfix"
                vTabel(4, 1) = "Strands"              '"Number"
                vTabel(5, 1) = "(" & GeneralInfo.UnitD & ")"  '"Dinside"
                vTabel(6, 1) = "(" & GeneralInfo.UnitA & ")"  '"Afree"
                vTabel(7, 1) = "(" & GeneralInfo.UnitFy & ")"   '"Efree"
                vTabel(8, 1) = "(" & GeneralInfo.UnitF & ")"    '"Pa STR"
                vTabel(9, 1) = "(" & GeneralInfo.UnitF & ")"    '"Pu STR"
                vTabel(10, 1) = "(" & GeneralInfo.UnitQ & ")"     '"PresGr"
                vTabel(11, 1) = "" ' "FSgeo" 
                vTabel(12, 1) = "" '"UserGcap"
                vTabel(13, 1) = "(" & GeneralInfo.UnitF & ")"  '"Pa GEO"
                vTabel(14, 1) = "(" & GeneralInfo.UnitF & ")"  '"Pu GEO"
                vTabel(15, 1) = stbType & "/" & userWire ' "WireModel"

                Dim tb2 As Integer
                For stbi As Integer = 0 To Ntb
                    ' tb2 is the real index into ModMain.Tiebacks, while stbi + 2 is the row in
                    ' the table; the two differ whenever some tiebacks are unused.
                    tb2 = rTBs(stbi)
                    vTabel(0, stbi + 2) = ModMain.Tiebacks(tb2).Name
                    ' The rounding differs by column: two decimals for strengths and areas, three
                    ' for the diameters, one for the forces in columns 8 and 9.
                    vTabel(1, stbi + 2) = Math.Round(ModMain.Tiebacks(tb2).Fy, 2).ToString
                    vTabel(2, stbi + 2) = Math.Round(ModMain.Tiebacks(tb2).Fc, 2).ToString
                    vTabel(3, stbi + 2) = Math.Round(ModMain.Tiebacks(tb2).Dfix, 3).ToString
                    vTabel(4, stbi + 2) = ModMain.Tiebacks(tb2).Nstrands.ToString
                    vTabel(5, stbi + 2) = Math.Round(ModMain.Tiebacks(tb2).Dinternal, 3).ToString
                    vTabel(6, stbi + 2) = Math.Round(ModMain.Tiebacks(tb2).Afree, 2).ToString
                    vTabel(7, stbi + 2) = Math.Round(ModMain.Tiebacks(tb2).Efree, 2).ToString
                    vTabel(8, stbi + 2) = Math.Round(ModMain.Tiebacks(tb2).Fall, 1).ToString
                    vTabel(9, stbi + 2) = Math.Round(ModMain.Tiebacks(tb2).Fmax, 1).ToString

                    ' A pressure value is shown only for pressured tiebacks; otherwise the cell
                    ' reads "N/A" so a zero is not mistaken for a real pressure.
                    If ModMain.Tiebacks(tb2).IsPressured Then
                        vTabel(10, stbi + 2) = Math.Round(ModMain.Tiebacks(tb2).Pressure, 2).ToString
                    Else
                        vTabel(10, stbi + 2) = "N/A"
                    End If

                    vTabel(11, stbi + 2) = Math.Round(ModMain.Tiebacks(tb2).FSgeo, 1).ToString
                    ' UserGeoCap is a Boolean here, so ToString writes "True" or "False" in the
                    ' table, and the same flag decides the two GEO columns below.
                    vTabel(12, stbi + 2) = ModMain.Tiebacks(tb2).UserGeoCap.ToString
                    ' Geotechnical capacities are listed only when the user supplies them;
                    ' otherwise both cells show "N/A".
                    If ModMain.Tiebacks(tb2).UserGeoCap Then
                        vTabel(13, stbi + 2) = Math.Round(ModMain.Tiebacks(tb2).FallGEO, 1).ToString
                        vTabel(14, stbi + 2) = Math.Round(ModMain.Tiebacks(tb2).FmaxGEO, 1).ToString
                    Else
                        vTabel(13, stbi + 2) = "N/A"
                        vTabel(14, stbi + 2) = "N/A"
                    End If
                    ' IIf evaluates both branches and returns an Object that is converted to
                    ' String on assignment; UseWire True picks the lstr(263) text, False picks the
                    ' lstr(264) text.
                    vTabel(15, stbi + 2) = IIf(ModMain.Tiebacks(tb2).UseWire, stbType, userWire)
                Next

                ' The whole tieback table is added in one call once every row is filled, and the
                ' legend follows directly beneath it.
                rb.addTable(0, wTabel, vTabel, BorderSide.All, TABLE_FONT, 2, True)
                rb.addLines(0, ReportContent.getBlock("Tieback", "legend"), SECTION_TEXT_FONT)

                Return rb.getReport
            Catch ex As Exception
                ' Any failure, such as an index in rTBs outside ModMain.Tiebacks, also ends here,
                ' and the caller receives Nothing instead of a partial report.
                Return Nothing
            End Try
        End Function

        Public Shared Function Helicals() As XtraReport
            Dim rb As New XtraReportBuilder
            Try
                Dim Nhel As Integer = HelicalAnchors.GetUpperBound(0)
                Dim rHELs() As Integer
                ' The check is called on element 0, so HelicalAnchors must hold at least one
                ' entry; otherwise the exception path returns Nothing.
                Dim anyHELinDS As Boolean = HelicalAnchors(0).UsedHelicals(DesignSections, rHELs)
                ' The check comes before any title is written, so the builder gets no content when
                ' no helical anchor is in use.
                If anyHELinDS = False Then Throw New Exception
                Dim temp As XRLabel = rb.addLine(SubReport.SECTION_TITLE_LEFT, 600, ReportContent.getBlock("Helical", "title"), SECTION_TITLE_FONT)
                temp.Borders = DevExpress.XtraPrinting.BorderSide.Bottom
                temp.BorderWidth = 2
                rb.addSpace(4)
                rb.addLines(0, ReportContent.getBlock("Helical", "text"), SECTION_TEXT_FONT)

                Nhel = rHELs.GetUpperBound(0)
                Dim stbType As String = lstr(263)  'strand
                Dim userWire As String = lstr(264) '"user wire"  'user wire/ user strands
                'table alles in 1
                Dim wTabel() As Integer = {100, 40, 40, 40, 40, 40, 40, 40, 40, 40, 40, 40, 40, 40, 40, 40}
                Dim vTabel(,) As String
                ' Same layout as the tieback table: 16 columns and Nhel + 3 rows, the first two
                ' rows being the headers.
                ReDim vTabel(15, Nhel + 2)
                Dim j As Integer, i As Integer, k As Integer
                vTabel(0, 0) = "Section"
                vTabel(1, 0) = "Fy"
                vTabel(2, 0) = "Fu"
                vTabel(3, 0) = "Dp"
                vTabel(4, 0) = "tP"
                vTabel(5, 0) = "Ap"
                vTabel(6, 0) = "I"
                vTabel(7, 0) = "Sxx"
                vTabel(8, 0) = "Zxx"
                vTabel(9, 0) = "J"
                vTabel(10, 0) = "rx"
                vTabel(11, 0) = "Tel"
                vTabel(12, 0) = "Tpl"
                vTabel(13, 0) = "Qy"
                vTabel(14, 0) = "Qult"
                vTabel(15, 0) = "Number"

                vTabel(0, 1) = "Name"
                vTabel(1, 1) = "(" & GeneralInfo.UnitFy & ")"   '"Fy"
                vTabel(2, 1) = "(" & GeneralInfo.UnitFy & ")"   '"Fu"
                vTabel(3, 1) = "(" & GeneralInfo.UnitD & ")"  '"Dp"
                vTabel(4, 1) = "(" & GeneralInfo.UnitD & ")"      '"tP"
                vTabel(5, 1) = "(" & GeneralInfo.UnitA & ")"  '"Ap"
                vTabel(6, 1) = "(" & GeneralInfo.UnitI & ")"  '"I"
                vTabel(7, 1) = "(" & GeneralInfo.UnitSxx & ")"    '"Sxx"
                vTabel(8, 1) = "(" & GeneralInfo.UnitSxx & ")"    '"Zxx"
                vTabel(9, 1) = "(" & GeneralInfo.UnitI & ")"      '"J"
                vTabel(10, 1) = "(" & GeneralInfo.UnitD & ")"      '"r"
                vTabel(11, 1) = "(" & GeneralInfo.UnitM & ")"      '"Ty"
                vTabel(12, 1) = "(" & GeneralInfo.UnitM & ")"  '"Tplastic"
                vTabel(13, 1) = "(" & GeneralInfo.UnitF & ")"  '"Qshaft"
                vTabel(14, 1) = "(" & GeneralInfo.UnitF & ")"      '"QuT"
                vTabel(15, 1) = "Helix"              '"Nhelix"

                For stbi As Integer = 0 To Nhel
                    ' The row label joins the global array index with the name, so an anchor at
                    ' index 3 named H1 appears as "3: H1".
                    vTabel(0, stbi + 2) = CStr(rHELs(stbi)) & ": " & HelicalAnchors(rHELs(stbi)).Name
                    vTabel(1, stbi + 2) = Math.Round(HelicalAnchors(rHELs(stbi)).Fy, 2).ToString
                    vTabel(2, stbi + 2) = Math.Round(HelicalAnchors(rHELs(stbi)).Fu, 2).ToString
                    vTabel(3, stbi + 2) = Math.Round(HelicalAnchors(rHELs(stbi)).Dp, 2).ToString
                    vTabel(4, stbi + 2) = Math.Round(HelicalAnchors(rHELs(stbi)).Tp, 2).ToString
                    vTabel(5, stbi + 2) = Math.Round(HelicalAnchors(rHELs(stbi)).A, 2).ToString
                    vTabel(6, stbi + 2) = Math.Round(HelicalAnchors(rHELs(stbi)).I, 2).ToString
                    vTabel(7, stbi + 2) = Math.Round(HelicalAnchors(rHELs(stbi)).Sxx, 2).ToString
                    vTabel(8, stbi + 2) = Math.Round(HelicalAnchors(rHELs(stbi)).Zxx, 1).ToString
                    vTabel(9, stbi + 2) = Math.Round(HelicalAnchors(rHELs(stbi)).J, 1).ToString
                    vTabel(10, stbi + 2) = Math.Round(HelicalAnchors(rHELs(stbi)).r, 2).ToString
                    vTabel(11, stbi + 2) = Math.Round(HelicalAnchors(rHELs(stbi)).Ty, 2).ToString
                    vTabel(12, stbi + 2) = Math.Round(HelicalAnchors(rHELs(stbi)).Tplastic, 2).ToString
                    vTabel(13, stbi + 2) = Math.Round(HelicalAnchors(rHELs(stbi)).Qshaft, 1).ToString
                    vTabel(14, stbi + 2) = Math.Round(HelicalAnchors(rHELs(stbi)).QuT, 1).ToString
                    ' CDec makes Math.Round use its Decimal overload whatever numeric type Nhelix
                    ' has.
                    vTabel(15, stbi + 2) = Math.Round(CDec((HelicalAnchors(rHELs(stbi)).Nhelix)), 1).ToString
                Next
                rb.addTable(0, wTabel, vTabel, BorderSide.All, TABLE_FONT, 2, True)

                ' A fresh set of five widths is used for every per-anchor plate table built in the
                ' loop below.
                wTabel = {60, 60, 60, 60, 60}

                For j = 0 To Nhel
                    ' With different plates, k is the upper bound of MyPlates and every plate is
                    ' listed; otherwise k is 0 and only MyPlates(0) is shown for the Nhelix
                    ' identical plates, so MyPlates needs at least one entry either way.
                    If HelicalAnchors(rHELs(j)).UseDifferentPlates Then
                        rb.addLine(0, "Helical anchor: " & HelicalAnchors(rHELs(j)).Name & ", uses different plate sizes.", SECTION_TEXT_FONT)
                        k = HelicalAnchors(rHELs(j)).MyPlates.GetUpperBound(0)
                    Else
                        k = 0
                        rb.addLine(0, "Helical anchor: " & HelicalAnchors(rHELs(j)).Name & ", uses " & HelicalAnchors(rHELs(j)).Nhelix & "  same sized plate.", SECTION_TEXT_FONT)
                    End If

                    ' ReDim without Preserve builds a new array for the plate table: five columns
                    ' and k + 3 rows. For three different plates, k = 2 gives rows 0 to 4.
                    ReDim vTabel(4, 2 + k)
                    vTabel(0, 0) = "Plate"
                    vTabel(1, 0) = "Dhel"
                    vTabel(2, 0) = "Shel"
                    vTabel(3, 0) = "Ahel"
                    vTabel(4, 0) = "Qhel"

                    vTabel(0, 1) = "Number"
                    vTabel(1, 1) = "(" & GeneralInfo.UnitD & ")"
                    vTabel(2, 1) = "(" & GeneralInfo.UnitL & ")"
                    ' The area unit is formed by appending "2" to the length unit instead of using
                    ' a separate area unit.
                    vTabel(3, 1) = "(" & GeneralInfo.UnitL & "2)"
                    vTabel(4, 1) = "(" & GeneralInfo.UnitF & ")"

                    For i = 0 To k
                        ' Plate numbers in the table start at 1, while the MyPlates index starts
                        ' at 0.
                        vTabel(0, i + 2) = CStr(i + 1)
                        vTabel(1, i + 2) = Math.Round(HelicalAnchors(rHELs(j)).MyPlates(i).Dh, 2).ToString
                        vTabel(2, i + 2) = Math.Round(HelicalAnchors(rHELs(j)).MyPlates(i).S, 2).ToString
                        vTabel(3, i + 2) = Math.Round(HelicalAnchors(rHELs(j)).MyPlates(i).AhelixEffective, 3).ToString
                        vTabel(4, i + 2) = Math.Round(HelicalAnchors(rHELs(j)).MyPlates(i).Qs, 1).ToString
                    Next
                    rb.addTable(0, wTabel, vTabel, BorderSide.All, TABLE_FONT, 2, True)

                    ' hn holds the global anchor index for the method notes below, which describe
                    ' how the geotechnical capacity was obtained.
                    Dim hn As Integer = rHELs(j)
                    ' A blank line separates the plate table from the method notes.
                    rb.addLine(0, " ", SECTION_TEXT_FONT)
                    If HelicalAnchors(hn).UseTorqueRatingMethod Then
                        rb.addLines(0, "Torque rating method used for calculating the geotechnical capacity of this helical anchor.", SECTION_TEXT_FONT)
                        rb.addLines(0, "Torque rating (by Manufacturer) = " & Math.Round(HelicalAnchors(hn).TorqueRating, 3) & " " & GeneralInfo.UnitM, SECTION_TEXT_FONT)
                        rb.addLines(0, "Torque installation factor kT = " & Math.Round(HelicalAnchors(hn).kT, 3) & "/" & GeneralInfo.UnitF, SECTION_TEXT_FONT)
                        ' FSgeo is read from MyTB, the anchor's tieback object, not from the
                        ' helical anchor itself.
                        rb.addLines(0, "Geotechnical safety factor (when a design approach is not used) FSgeo= " & Math.Round(HelicalAnchors(hn).MyTB.FSgeo, 3), SECTION_TEXT_FONT)
                    Else
                        rb.addLines(0, "Individual bearing resistance method used for calculating the geotechnical capacity of this helical anchor.", SECTION_TEXT_FONT)
                        rb.addLines(0, "Geotechnical safety factor (when a design approach is not used) FSgeo= " & Math.Round(HelicalAnchors(hn).MyTB.FSgeo, 3), SECTION_TEXT_FONT)
                        ' Without shaft friction, only the conservative note is printed, and none
                        ' of the bond or friction settings are reported.
                        If HelicalAnchors(hn).IncludeShaftFriction = True Then
                            rb.addLines(0, "Shaft-soil resistance (in fixed part) included in geotechnical capacity.", SECTION_TEXT_FONT)
                            ' With soil bonds, the text depends on MyTB.IsPressured: a pressured
                            ' tieback means its Pressure is reported as the user bond value,
                            ' otherwise soil data is cited.
                            If HelicalAnchors(hn).UseSoilBonds Then
                                If HelicalAnchors(hn).MyTB.IsPressured = False Then
                                    rb.addLines(0, "Shaft-soil resistance calculated from soil-bond values (soil data).", SECTION_TEXT_FONT)
                                Else
                                    rb.addLines(0, "Shaft-soil resistance calculated from user defined-bond value q= " & Math.Round(HelicalAnchors(hn).MyTB.Pressure, 3) & GeneralInfo.UnitQ, SECTION_TEXT_FONT)
                                End If
                            ElseIf HelicalAnchors(hn).UseLimitingEffectiveStress Then
                                rb.addLines(0, "Limiting vertical stress (for bearing and friction) used for geotechnical capacity.", SECTION_TEXT_FONT)
                                rb.addLines(0, "Limiting vertical stress sigma.v'max = " & Math.Round(HelicalAnchors(hn).LimitSVE, 3) & GeneralInfo.UnitS, SECTION_TEXT_FONT)
                            End If
                            ' Both friction values are printed with a "%" suffix in every
                            ' shaft-friction case, whichever bond branch was taken above.
                            rb.addLines(0, "Shaft-steel-soil friction delta.steel = " & Math.Round(HelicalAnchors(hn).DFRP, 3) & "%", SECTION_TEXT_FONT)
                            rb.addLines(0, "Shaft-grout-soil friction delta.conc = " & Math.Round(HelicalAnchors(hn).DFRC, 3) & "%", SECTION_TEXT_FONT)
                        Else
                            rb.addLines(0, "Geotechnical capacity does not include shaft-soil resistance (conservative).", SECTION_TEXT_FONT)
                        End If
                    End If
                Next
                ' The legend is written once, after the notes of the last anchor.
                rb.addLines(0, ReportContent.getBlock("Helical", "legend"), SECTION_TEXT_FONT)
                Return rb.getReport
            Catch ex As Exception
                ' Any exception here, for example an anchor without plates, leaves out the whole
                ' helical section.
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' stage sketches for a design section
        ''' </summary>
        ''' <param name="dsIndex">Index of designsection for which the stages should be printed</param>
        ''' <returns>The report</returns>
        Public Shared Function stageSketches(ByRef dsIndex As Integer) As XtraReport
            Dim rb As New XtraReportBuilder
            Try
                ' An out-of-range dsIndex throws and ends in the Catch, which returns Nothing.
                Dim ds As DesignSection = DesignSections(dsIndex)
                ' nStages is an upper bound, so the loop below visits every stage including the
                ' last.
                Dim nStages As Integer = ds.Stages.GetUpperBound(0)
                Dim fname As String = MyProjectFilename
                ' Long paths are shortened to the first 5 characters, "..", and the last 60
                ' characters; a 100-character name becomes 67 characters. fname is used only in
                ' the info rectangle.
                If fname.Length > 60 Then fname = MyProjectFilename.Substring(0, 5) + ".." + MyProjectFilename.Substring(fname.Length - 60)
                Dim temp As XRLabel = rb.addLine(SubReport.SECTION_TITLE_LEFT, 600, ReportContent.getBlock("StageSketch", "title"), SECTION_TITLE_FONT)
                temp.Borders = DevExpress.XtraPrinting.BorderSide.Bottom
                temp.BorderWidth = 2
                rb.addSpace(5)
                rb.addLines(0, ReportContent.getBlock("StageSketch", "text"), SECTION_TEXT_FONT)
                'print all stages
                Dim MyTempStage As Integer
                For MyTempStage = 0 To nStages
                    ' Stages without IncludeInReport get no image and no spacing.
                    If ds.Stages(MyTempStage).IncludeInReport = True Then
                        Dim cImage As Bitmap
                        ' Each stage gets its own 622 by 745 bitmap cleared to white, which then
                        ' becomes the report image.
                        cImage = New Bitmap(622, 745)
                        Dim gc As Graphics = Graphics.FromImage(cImage)
                        gc.Clear(Color.White)
                        ' Every global display flag is saved before the sketch-specific values are
                        ' forced, because the drawing routine reads these shared flags.
                        Dim currentShowSoilCF As Boolean = Show_Soil_CF
                        Dim currentShowXY As Boolean = Show_XY
                        Dim currentShowMinMax As Boolean = Show_MinMax
                        Dim currentShowEnvelopes As Boolean = Show_Envelopes
                        Dim currentShowAnalysisSummary As Boolean = Show_AnalysisSummary
                        Dim currentShowAllBuildings As Boolean = Show_AllBuildings
                        Dim currentShowDimensions As Boolean = Show_Dimensions
                        Dim currentShowSoilSpringParameters As Boolean = Show_SoilSpringParameters
                        Dim currentShowToeFS As Boolean = Show_ToeFS
                        Dim currentShowAssumptions As Boolean = Show_Assumptions
                        Dim currentShowReinforcement As Boolean = Show_Reinforcement
                        Dim currentShowSliceResults As Boolean = Show_SliceResults
                        Dim currentShowKpKaValues As Boolean = Show_KpKaValues
                        Dim currentShowWaterElevations As Boolean = Show_WaterElevations
                        Dim currentShowGlobalEnvelopes As Boolean = Show_GlobalEnvelopes
                        Dim currentShowRatioCombined As Boolean = Show_Ratio_Combined
                        Dim currentShowRatioMoment As Boolean = Show_Ratio_Moment
                        Dim currentShowRatioShear As Boolean = Show_Ratio_Shear
                        Dim currentAutoSoilKP As Boolean = Auto_SoilKP
                        Dim currentAutoSoilKPCaquot As Boolean = Auto_SoilKP_Caquot
                        Dim currentShowSpringNONLEVEL As Boolean = Show_SpringNONLEVEL
                        Dim currentShowSpringFiles As Boolean = Show_SpringFiles
                        Dim currentShowEuropeanBeamDimensions As Boolean = Show_EuropeanBeamDimensions
                        Dim currentShowInfoOnSide As Boolean = Show_InfoOnSide
                        Dim currentShowInfoOnSideInPrint As Boolean = Show_InfoOnSideInPrint
                        Dim currentShowWallRatiosAsDiagrams As Boolean = Show_WallRatiosAsDiagrams
                        Dim currentShowAxes As Boolean = ShowAxes
                        Dim currentShowGrid As Boolean = ShowGrid
                        ' For the sketch, only min/max and dimensions are turned on; every other
                        ' saved flag is turned off.
                        Show_Soil_CF = False
                        Show_XY = False
                        Show_MinMax = True
                        Show_Envelopes = False
                        Show_AnalysisSummary = False
                        Show_AllBuildings = False
                        Show_Dimensions = True
                        Show_SoilSpringParameters = False
                        Show_ToeFS = False
                        Show_Assumptions = False
                        Show_Reinforcement = False
                        Show_SliceResults = False
                        Show_KpKaValues = False
                        Show_WaterElevations = False
                        Show_GlobalEnvelopes = False
                        Show_Ratio_Combined = False
                        Show_Ratio_Moment = False
                        Show_Ratio_Shear = False
                        Auto_SoilKP = False
                        Auto_SoilKP_Caquot = False
                        Show_SpringNONLEVEL = False
                        Show_SpringFiles = False
                        Show_EuropeanBeamDimensions = False
                        Show_InfoOnSide = False
                        Show_InfoOnSideInPrint = False
                        Show_WallRatiosAsDiagrams = False
                        ShowAxes = False
                        ShowGrid = False

                        ' The Finally block restores the saved flags even if drawing throws, so
                        ' the interactive view keeps its settings; the exception still reaches the
                        ' outer Catch.
                        Try
                        ' The stage is drawn onto the bitmap through gc, using the global origin
                        ' XoGen and ZoGen moved by 50, and dsIndex and the stage index identify
                        ' what is drawn.
                        UpdateExcavationStages(ds, gc, 560, 775, ds.Stages(MyTempStage), ds.MyInfo, ds.GlobalXY, MyTempStage, XoGen, ZoGen - 50, ShowInfoOnSideInReports, ShowAssumptionsOnBottomReports, True, DrawMyResults, dsIndex)
                        gc.Dispose()
                        Finally
                        Show_Soil_CF = currentShowSoilCF
                        Show_XY = currentShowXY
                        Show_MinMax = currentShowMinMax
                        Show_Envelopes = currentShowEnvelopes
                        Show_AnalysisSummary = currentShowAnalysisSummary
                        Show_AllBuildings = currentShowAllBuildings
                        Show_Dimensions = currentShowDimensions
                        Show_SoilSpringParameters = currentShowSoilSpringParameters
                        Show_ToeFS = currentShowToeFS
                        Show_Assumptions = currentShowAssumptions
                        Show_Reinforcement = currentShowReinforcement
                        Show_SliceResults = currentShowSliceResults
                        Show_KpKaValues = currentShowKpKaValues
                        Show_WaterElevations = currentShowWaterElevations
                        Show_GlobalEnvelopes = currentShowGlobalEnvelopes
                        Show_Ratio_Combined = currentShowRatioCombined
                        Show_Ratio_Moment = currentShowRatioMoment
                        Show_Ratio_Shear = currentShowRatioShear
                        Auto_SoilKP = currentAutoSoilKP
                        Auto_SoilKP_Caquot = currentAutoSoilKPCaquot
                        Show_SpringNONLEVEL = currentShowSpringNONLEVEL
                        Show_SpringFiles = currentShowSpringFiles
                        Show_EuropeanBeamDimensions = currentShowEuropeanBeamDimensions
                        Show_InfoOnSide = currentShowInfoOnSide
                        Show_InfoOnSideInPrint = currentShowInfoOnSideInPrint
                        Show_WallRatiosAsDiagrams = currentShowWallRatiosAsDiagrams
                        ShowAxes = currentShowAxes
                        ShowGrid = currentShowGrid
                        End Try

                        ' With the info rectangle on, the sketch is framed with the section and
                        ' stage name, engineer, company, owner, version, shortened file name,
                        ' today's date and the logo; otherwise the plain bitmap is added.
                        If useInfoRectInSketches Then
                            rb.addImage(0, Utils.insertInfoRectangle(cImage, "DS: " & dsIndex & ", " & DesignSections(dsIndex).Stages(MyTempStage).Name, MODprojectInfo.GeneralInfo.Engineer, MODprojectInfo.GeneralInfo.Company,
                                                            Utils.infoRectOwner(), Utils.infoRectVersion(),
                                                            fname, System.DateTime.Now.ToShortDateString, ReportContent.getImage("StageSketch", "logo")))
                        Else
                            rb.addImage(0, cImage)
                        End If
                        ' SECTION_TITLE_LEFT is reused as the gap after each stage image.
                        rb.addSpace(SECTION_TITLE_LEFT)
                    End If
                Next
                ' The report holds one image per stage marked for the report, in stage order.
                Return rb.getReport
            Catch ex As Exception
                ' A failure in any stage drops the whole sketch section, including stages already
                ' drawn.
                Return Nothing
            End Try
        End Function

    End Class

End Module
