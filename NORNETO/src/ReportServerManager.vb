' Builds DevExpress report sections from shared module data: per-stage detail tables for the walls
' of a design section, the soil table of that section's boring, and two property tables for the
' soils in use. Each function creates its own XtraReportBuilder and adds a heading label with a
' thick bottom border and intro text from ReportContent blocks. It then adds tables built as 2-D
' string arrays indexed (column, row) with a matching width array, adds a legend block, and
' returns builder.getReport. The functions read DesignSections, Borings, Soils and the GeneralInfo
' unit labels. Any exception is traced and Nothing is returned, so callers must handle a missing
' report.
Option Explicit On
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraPrinting

Partial Module Reports
    Partial Public Class SubReport

#Region "DETAILS-FUNCTIONS"

        'detail result
        Public Shared Function detailResults(ByRef templ As ReportTemplate, ByVal dsIndex As Integer) As XtraReport
            ' Returns one report holding a table for every included stage of the left wall and,
            ' when enabled, the right wall. The columns come from the detail flags in templ.
            Dim builder As New XtraReportBuilder
            Try
                Dim myds As DesignSection = DesignSections(dsIndex)
                Dim nWall As Integer = 0
                Dim maxStg As Integer = 0
                ' nWall is the last wall index visited by the loop below: 0 for the left wall
                ' only, 1 to add the right wall at MyWall(1).
                If myds.UseRightWall And myds.MyWall.GetUpperBound(0) >= 0 Then nWall = 1
                ' sk is the elevation stride for table rows; without useStep every node is listed.
                ' IIf evaluates both branches, so steps is read even when it is unused.
                Dim sk As Integer = CInt(IIf(templ.detailResults.useStep, templ.detailResults.steps, 1))


                ' The label is widened to 600 and given a 2-wide bottom border so the title reads
                ' as an underlined heading.
                Dim lbl As XRLabel = builder.addLine(SECTION_TITLE_LEFT, ReportContent.getBlock("DetailTables", "title"), SECTION_TITLE_FONT)
                lbl.Width = 600
                lbl.Borders = BorderSide.Bottom
                lbl.BorderWidth = 2
                builder.addSpace(4)
                builder.addLines(0, ReportContent.getBlock("DetailTables", "text"), SECTION_TEXT_FONT)

                ' Header rows and column layout are rebuilt for each wall, because the unit labels
                ' are the same but the row count depends on that wall's EL array.
                For i As Integer = 0 To nWall
                    Dim wall As Wall = myds.MyWall(i)
                    ' The stage count for the left wall comes from Stages and for the right wall
                    ' from StagesR.
                    If i = 0 Then
                        maxStg = myds.Stages.GetUpperBound(0)
                    Else
                        maxStg = myds.StagesR.GetUpperBound(0)
                    End If



                    'calculate number of column
                    Dim nCol As Integer = 1
                    If templ.detailResults.getDetail(0) Then nCol += 2
                    If templ.detailResults.getDetail(1) Then nCol += 2
                    If templ.detailResults.getDetail(2) Then nCol += 1
                    If templ.detailResults.getDetail(3) Then nCol += 2
                    If templ.detailResults.getDetail(4) Then nCol += 1
                    If templ.detailResults.getDetail(5) Then nCol += 1
                    If templ.detailResults.getDetail(6) Then nCol += 1
                    If templ.detailResults.getDetail(8) Then nCol += 2
                    If templ.detailResults.getDetail(9) Then nCol += 2

                    ' w has nCol+1 entries, one per column: 30 for the node column, 50 for
                    ' elevation, 40 for every result column.
                    Dim w(nCol) As Integer
                    w(0) = 30
                    w(1) = 50
                    For ii As Integer = 2 To nCol
                        If ii <= nCol Then
                            w(ii) = 40
                        End If
                    Next

                    ' Rows 0 and 1 are header and unit rows; data rows start at 2. Example: EL
                    ' upper bound 10 with sk = 3 gives CInt(3.33)+2 = 5, so rows 0..5, and nodes
                    ' 0, 3, 6 and 9 fill rows 2..5.
                    Dim d(nCol, CInt(wall.EL.GetUpperBound(0) / sk) + 2) As String
                    d(0, 0) = "Wall"
                    d(0, 1) = "Node"
                    d(1, 0) = "EL"
                    d(1, 1) = "(" + GeneralInfo.UnitL + ")"
                    ' w_col tracks the next free column; the header branches below must follow the
                    ' same flag order as the data branches so each value lands under its heading.
                    Dim w_col As Integer = 2
                    If templ.detailResults.getDetail(0) Then
                        d(w_col, 0) = "Sht L"
                        d(w_col, 1) = "(" + GeneralInfo.UnitS + ")"
                        w_col += 1
                        d(w_col, 0) = "Sht R"
                        d(w_col, 1) = "(" + GeneralInfo.UnitS + ")"
                        w_col += 1
                    End If
                    If templ.detailResults.getDetail(1) Then
                        d(w_col, 0) = "Shs L"
                        d(w_col, 1) = "(" + GeneralInfo.UnitS + ")"
                        w_col += 1
                        d(w_col, 0) = "Shs R"
                        d(w_col, 1) = "(" + GeneralInfo.UnitS + ")"
                        w_col += 1
                    End If
                    If templ.detailResults.getDetail(2) Then
                        d(w_col, 0) = "q"
                        d(w_col, 1) = "(" + GeneralInfo.UnitS + ")"
                        w_col += 1
                    End If
                    If templ.detailResults.getDetail(3) Then
                        d(w_col, 0) = "U L"
                        d(w_col, 1) = "(" + GeneralInfo.UnitS + ")"
                        w_col += 1
                        d(w_col, 0) = "U R"
                        d(w_col, 1) = "(" + GeneralInfo.UnitS + ")"
                        w_col += 1
                    End If
                    If templ.detailResults.getDetail(4) Then
                        d(w_col, 0) = "M"
                        d(w_col, 1) = "(" + GeneralInfo.UnitM + "/" + GeneralInfo.UnitL + ")"
                        w_col += 1
                    End If
                    If templ.detailResults.getDetail(5) Then
                        d(w_col, 0) = "V"
                        d(w_col, 1) = "(" + GeneralInfo.UnitWL + ")"
                        w_col += 1
                    End If
                    If templ.detailResults.getDetail(6) Then
                        d(w_col, 0) = "dx"
                        d(w_col, 1) = "(" + GeneralInfo.UnitD + ")"
                        w_col += 1
                    End If
                    If templ.detailResults.getDetail(8) Then
                        d(w_col, 0) = "Mcap L"
                        d(w_col, 1) = "(" + GeneralInfo.UnitM + "/" + GeneralInfo.UnitL + ")"
                        w_col += 1
                        d(w_col, 0) = "Mcap R"
                        d(w_col, 1) = "(" + GeneralInfo.UnitM + "/" + GeneralInfo.UnitL + ")"
                        w_col += 1
                    End If
                    If templ.detailResults.getDetail(9) Then
                        d(w_col, 0) = "VcapL"
                        d(w_col, 1) = "(" + GeneralInfo.UnitWL + ")"
                        w_col += 1
                        d(w_col, 0) = "VcapR"
                        d(w_col, 1) = "(" + GeneralInfo.UnitWL + ")"
                        w_col += 1
                    End If


                    ' Stages are filtered by the IncludeInReport flag on myds.Stages for both
                    ' walls. Each included stage gets its own titled table, reusing d: every data
                    ' row is rewritten for each stage, because the node stride is fixed per wall.
                    For istg As Integer = 0 To maxStg
                        If myds.Stages(istg).IncludeInReport Then
                            builder.addSpace(4)
                            builder.addLine(16, wall.Name & " Stage: " & istg, TABLE_TITLE_FONT)
                            ' Exit Function inside Try returns Nothing for the whole report, not
                            ' just for this wall, when the wall has fewer than two elevations.
                            If wall.EL.GetUpperBound(0) < 1 Then Exit Function
                            ' il is the table row being filled; it restarts at 2 for each stage so
                            ' the header rows are kept.
                            Dim il As Integer = 2
                            For j As Integer = 0 To wall.EL.GetUpperBound(0) Step sk
                                d(0, il) = j.ToString
                                d(1, il) = Math.Round(wall.EL(j), 2).ToString
                                ' Resetting w_col to 2 for each node restarts the column walk just
                                ' after node and elevation.
                                w_col = 2
                                If templ.detailResults.getDetail(0) Then
                                    ' This column is the sum of the SpLI stage value and the
                                    ' WpresL value at the same node and stage. The same two terms
                                    ' appear separately under flags 1 and 3.
                                    d(w_col, il) = Math.Round((wall.SpLI(j).R(istg) + wall.WpresL(j, istg)), 3).ToString
                                    w_col += 1
                                    d(w_col, il) = Math.Round((wall.SpRI(j).R(istg) + wall.WpresR(j, istg)), 3).ToString
                                    w_col += 1
                                End If
                                If templ.detailResults.getDetail(1) Then
                                    d(w_col, il) = Math.Round(wall.SpLI(j).R(istg), 3).ToString
                                    w_col += 1
                                    d(w_col, il) = Math.Round(wall.SpRI(j).R(istg), 3).ToString
                                    w_col += 1
                                End If

                                If templ.detailResults.getDetail(2) Then
                                    d(w_col, il) = Math.Round(wall.QpresI(j, istg), 3).ToString
                                    w_col += 1
                                End If
                                If templ.detailResults.getDetail(3) Then
                                    d(w_col, il) = Math.Round(wall.WpresL(j, istg), 3).ToString
                                    w_col += 1
                                    d(w_col, il) = Math.Round(wall.WpresR(j, istg), 3).ToString
                                    w_col += 1
                                End If
                                If templ.detailResults.getDetail(4) Then
                                    ' Moment, shear and the capacity columns below are divided by
                                    ' wall.S before rounding to 2 places, while pressures are
                                    ' rounded to 3 places without scaling.
                                    d(w_col, il) = Math.Round(wall.M(j, istg) / wall.S, 2).ToString
                                    w_col += 1
                                End If
                                If templ.detailResults.getDetail(5) Then
                                    d(w_col, il) = Math.Round(wall.VI(j, istg) / wall.S, 2).ToString
                                    w_col += 1
                                End If
                                If templ.detailResults.getDetail(6) Then
                                    d(w_col, il) = Math.Round(wall.dx(j, istg), 2).ToString
                                    w_col += 1
                                End If
                                If templ.detailResults.getDetail(8) Then
                                    d(w_col, il) = Math.Round(wall.MultL(j, istg) / wall.S, 2).ToString
                                    w_col += 1
                                    d(w_col, il) = Math.Round(wall.MultR(j, istg) / wall.S, 2).ToString
                                    w_col += 1
                                End If
                                If templ.detailResults.getDetail(9) Then
                                    d(w_col, il) = Math.Round(wall.VultL(j, istg) / wall.S, 2).ToString
                                    w_col += 1
                                    d(w_col, il) = Math.Round(wall.VultR(j, istg) / wall.S, 2).ToString
                                    w_col += 1
                                End If
                                il += 1
                            Next
                            ' One table is emitted per included stage after all its rows are
                            ' filled.
                            builder.addTable(0, w, d, BorderSide.All, TABLE_FONT, 2, False)
                        End If
                    Next
                Next

                ' The legend is added once after all walls and stages, not per table.
                builder.addLines(0, ReportContent.getBlock("DetailTables", "legend"), SECTION_TEXT_FONT)

                Return builder.getReport

            Catch ex As Exception
                ' Failures are only traced. The caller receives Nothing and no partial report.
                System.Diagnostics.Trace.TraceError(ex.ToString())
                Return Nothing
            End Try
        End Function


        ''' <summary>
        ''' Builds the soil-layer table of the single boring referenced by the design section, with
        ''' the boring's name and X, Y position as the table caption.
        ''' </summary>
        Public Shared Function soilTypes(ByVal dsIndex As Integer) As XtraReport
            Try
                Dim builder As New XtraReportBuilder
                Dim brLs() As Boring = Borings
                ' n is assigned here but not read afterwards.
                Dim n As Integer = brLs.GetUpperBound(0)

                Dim lbl As XRLabel = builder.addLine(SECTION_TITLE_LEFT, 600, ReportContent.getBlock("SoilTypes", "title"), SECTION_TITLE_FONT)
                lbl.Borders = BorderSide.Bottom
                lbl.BorderWidth = 2


                builder.addSpace(4)
                builder.addLines(0, ReportContent.getBlock("SoilTypes", "text"), SECTION_TEXT_FONT)

                ' The loop starts and ends at BoringIndex, so it runs exactly once, for the boring
                ' of this design section.
                For i As Integer = DesignSections(dsIndex).BoringIndex To DesignSections(dsIndex).BoringIndex
                    ' m is the last EL index. Row 0 holds the headers, and rows 1..m map directly
                    ' to layer indices 1..m, so index 0 of the boring arrays is never printed.
                    Dim m As Integer = brLs(i).EL.GetUpperBound(0)
                    Dim w(3) As Integer
                    w(0) = 80
                    w(1) = 80
                    w(2) = 60
                    w(3) = 60
                    ' Four columns (top elevation, layer name, OCR, Ko) by m+1 rows; with m = 3
                    ' the table has a header row and three layer rows.
                    Dim d(3, m) As String
                    d(0, 0) = "Top elev."
                    d(1, 0) = "Soil type"
                    d(2, 0) = "OCR"
                    d(3, 0) = "Ko"
                    For j As Integer = 1 To m
                        d(0, j) = Math.Round(brLs(i).EL(j), 2).ToString
                        d(1, j) = brLs(i).LayerName(j)
                        d(2, j) = Math.Round(brLs(i).OCR(j), 2).ToString
                        d(3, j) = Math.Round(brLs(i).Ko(j), 2).ToString
                    Next
                    ' The caption joins localized strings 376 and 377 with the boring name and
                    ' coordinates. The colour arguments style the table, including a LightCyan
                    ' fill.
                    Dim tbl As DevExpress.XtraReports.UI.XRTable = builder.addTable(0, lstr(376) + brLs(i).Name + ", " + lstr(377) + "(" + brLs(i).X.ToString + ", " + brLs(i).Y.ToString + ")", w, d, BorderSide.All, SECTION_TEXT_FONT, Drawing.Color.Black, Drawing.Color.White, Drawing.Color.White, 1, Drawing.Color.LightCyan, True)

                    ' Because this sits inside the single-pass loop, the legend follows the one
                    ' table.
                    builder.addLines(0, ReportContent.getBlock("SoilTypes", "legend"), SECTION_TEXT_FONT)
                Next

                Return builder.getReport
            Catch ex As Exception
                System.Diagnostics.Trace.TraceError(ex.ToString())
                Return Nothing
            End Try
        End Function


        ''' <summary>
        ''' Lists only soils that appear in some design section, split across two tables: strength
        ''' and stiffness properties first, then secondary parameters.
        ''' </summary>
        Public Shared Function soilLayers() As XtraReport
            Try
                Dim builder As New XtraReportBuilder
                ' This count is replaced below by the size of the used-soil list.
                Dim n As Integer = Soils.GetUpperBound(0)
                Dim lbl As XRLabel = builder.addLine(SECTION_TITLE_LEFT, 600, ReportContent.getBlock("SoilLayers", "title"), SECTION_TITLE_FONT)
                lbl.Borders = BorderSide.Bottom
                lbl.BorderWidth = 2

                builder.addSpace(4)
                builder.addLines(0, ReportContent.getBlock("SoilLayers", "text"), SECTION_TEXT_FONT)


                ' siL receives the Soils indices to report, and every later row looks up
                ' Soils(siL(j)). n becomes the last index of that list, so data rows run from 2 to
                ' n+2.
                Dim siL() As Integer : UsedSoilsInAllDesignSections(DesignSections, Borings, siL)
                n = siL.GetUpperBound(0)


                ' Seventeen column widths for the first table; column 16 holds no text and only
                ' shows the soil's colour.
                Dim w(16) As Integer
                w(0) = 65
                w(1) = 46
                w(2) = 46
                w(3) = 33
                w(4) = 33
                w(5) = 33
                w(6) = 33
                w(7) = 33
                w(8) = 43
                w(9) = 43
                w(10) = 33
                w(11) = 33
                w(12) = 33
                w(13) = 33
                w(14) = 30
                w(15) = 40
                w(16) = 32
                Dim d(16, n + 2) As String
                d(0, 0) = "Name"
                d(1, 0) = "g tot"
                d(2, 0) = "g dry"
                d(3, 0) = "Frict"
                d(4, 0) = "C'"
                d(5, 0) = "Su"
                d(6, 0) = "FRp"
                d(7, 0) = "FRcv"
                d(8, 0) = "Eload"
                d(9, 0) = "Eur"
                d(10, 0) = "kAp"
                d(11, 0) = "kPp"
                d(12, 0) = "kAcv"
                d(13, 0) = "kPcv"
                d(14, 0) = "Vary"
                d(15, 0) = "Spring"
                d(16, 0) = "Color"

                ' Row 1 carries units from GeneralInfo, or a short note such as NL or Model where
                ' no unit applies.
                d(0, 1) = " "
                d(1, 1) = "(" + GeneralInfo.UnitDS + ")"
                d(2, 1) = "(" + GeneralInfo.UnitDS + ")"
                d(3, 1) = "(deg)"
                d(4, 1) = "(" + GeneralInfo.UnitC + ")"
                d(5, 1) = "(" + GeneralInfo.UnitC + ")"
                d(6, 1) = "(deg)"
                d(7, 1) = "(deg)"
                d(8, 1) = "(" + GeneralInfo.UnitS + ")"
                d(9, 1) = "(" + GeneralInfo.UnitS + ")"
                d(10, 1) = "NL"
                d(11, 1) = "NL"
                d(12, 1) = "NL"
                d(13, 1) = "NL"
                d(14, 1) = ""
                d(15, 1) = "Model"
                d(16, 1) = ""
                For j As Integer = 0 To n
                    Dim ii As Integer = siL(j)
                    d(0, j + 2) = Soils(ii).Name
                    d(1, j + 2) = Math.Round(Soils(ii).gt, 2).ToString
                    d(2, j + 2) = Math.Round(Soils(ii).gd, 2).ToString
                    d(3, j + 2) = Math.Round(Soils(ii).FR, 2).ToString
                    d(4, j + 2) = Math.Round(Soils(ii).c, 2).ToString
                    ' Undrained strength and the peak and critical-state friction angles are
                    ' filled only for clay soils; other soils show N/A.
                    If Soils(ii).IsClay Then
                        d(5, j + 2) = Math.Round(Soils(ii).Su, 2).ToString
                        d(6, j + 2) = Math.Round(Soils(ii).FRpeak, 2).ToString
                        d(7, j + 2) = Math.Round(Soils(ii).FRcv, 2).ToString
                    Else
                        d(5, j + 2) = "N/A"
                        d(6, j + 2) = "N/A"
                        d(7, j + 2) = "N/A"
                    End If
                    d(8, j + 2) = Math.Round(Soils(ii).E, 2).ToString
                    d(9, j + 2) = Math.Round(Soils(ii).Eur, 2).ToString
                    d(10, j + 2) = Math.Round(Soils(ii).KaP, 2).ToString
                    d(11, j + 2) = Math.Round(Soils(ii).KpP, 2).ToString
                    If Soils(ii).IsClay Then
                        d(12, j + 2) = Math.Round(Soils(ii).KaCV, 2).ToString
                        d(13, j + 2) = Math.Round(Soils(ii).KpCV, 2).ToString
                    Else
                        d(12, j + 2) = "N/A"
                        d(13, j + 2) = "N/A"
                    End If
                    d(14, j + 2) = Soils(ii).UseInVariation.ToString
                    ' The spring model code maps to a short name. A code outside 0..3 leaves the
                    ' cell Nothing.
                    Select Case Soils(ii).Model
                        Case 0 : d(15, j + 2) = "Linear"
                        Case 1 : d(15, j + 2) = "EXP"
                        Case 2 : d(15, j + 2) = "SUB"
                        Case 3 : d(15, j + 2) = "SIMC"
                    End Select
                    d(16, j + 2) = ""
                Next
                builder.addSpace(4)
                ' The table is kept so cell colours can be set after it is created.
                Dim tbl As DevExpress.XtraReports.UI.XRTable = builder.addTable(0, w, d, BorderSide.All, TABLE_FONT, 2, True)
                ' Table row j corresponds to siL(j-2) because of the two header rows. Example: row
                ' 2 is colored with the first used soil's Color.
                For j As Integer = 2 To n + 2
                    tbl.Rows(j).Cells(16).BackColor = Soils(siL(j - 2)).Color
                Next
                builder.addSpace(2)


                ' The width array is cut to twelve columns for the second table. Every entry is
                ' then reassigned, so the preserved values are not relied on.
                ReDim Preserve w(11)
                w(0) = 65
                w(1) = 45
                w(2) = 45
                w(3) = 45
                w(4) = 45
                w(5) = 45
                w(6) = 45
                w(7) = 45
                w(8) = 45
                w(9) = 45
                w(10) = 45
                w(11) = 45

                ' ReDim without Preserve clears d, giving a fresh 12-column array with the same
                ' row count n+2.
                ReDim d(11, n + 2)
                d(0, 0) = "Name"
                d(1, 0) = "Poisson"
                d(2, 0) = "Min Ka"
                d(3, 0) = "Min sh"
                d(4, 0) = "ko.NC"
                d(5, 0) = "nOCR"
                d(6, 0) = "aH.EXP"
                d(7, 0) = "aV.EXP"
                d(8, 0) = "qSkin"
                d(9, 0) = "qNails"
                d(10, 0) = "kS.nails"
                d(11, 0) = "PL"
                d(0, 1) = " "
                d(1, 1) = "v"
                d(2, 1) = "(clays)"
                d(3, 1) = "(clays)"
                d(4, 1) = "-"
                d(5, 1) = "-"
                d(6, 1) = "(0 to 1)"
                d(7, 1) = "(0 to 1)"
                d(8, 1) = "(" + GeneralInfo.UnitC + ")"
                d(9, 1) = "(" + GeneralInfo.UnitC + ")"
                d(10, 1) = "(" + GeneralInfo.UnitF + "/" + GeneralInfo.UnitL + "3)"
                d(11, 1) = "(" + GeneralInfo.UnitE + ")"
                For j As Integer = 0 To n
                    Dim ii As Integer = siL(j)
                    d(0, j + 2) = Soils(ii).Name
                    d(1, j + 2) = Math.Round(Soils(ii).v, 2).ToString
                    ' Min Ka and Min sh apply to clays only; non-clay soils show a dash.
                    If Soils(ii).IsClay Then
                        d(2, j + 2) = Math.Round(Soils(ii).MinK, 3).ToString
                        d(3, j + 2) = Math.Round(Soils(ii).MinSh, 3).ToString
                    Else
                        d(2, j + 2) = "-"
                        d(3, j + 2) = "-"
                    End If
                    d(4, j + 2) = Math.Round(Soils(ii).KoNC, 3).ToString
                    d(5, j + 2) = Math.Round(Soils(ii).nOCR, 2).ToString
                    ' The aH/aV coefficients are shown only for Model 1, the EXP spring model
                    ' named in the first table.
                    If Soils(ii).Model = 1 Then
                        d(6, j + 2) = Math.Round(Soils(ii).Coefh, 3).ToString
                        d(7, j + 2) = Math.Round(Soils(ii).Coefv, 3).ToString
                    Else
                        d(6, j + 2) = "-"
                        d(7, j + 2) = "-"
                    End If
                    d(8, j + 2) = Math.Round(Soils(ii).Bond, 3).ToString
                    d(9, j + 2) = Math.Round(Soils(ii).BondNails, 3).ToString
                    d(10, j + 2) = Math.Round(Soils(ii).Ks_Nails, 2).ToString
                    ' A PL of zero or less is shown as a dash rather than a number.
                    If Soils(ii).PL > 0.0# Then
                        d(11, j + 2) = Math.Round(Soils(ii).PL, 2).ToString
                    Else
                        d(11, j + 2) = "-"
                    End If
                Next
                builder.addTable(0, w, d, BorderSide.All, TABLE_FONT, 2, True)
                builder.addSpace(2)
                ' The legend closes the section after both tables.
                builder.addLines(0, ReportContent.getBlock("SoilLayers", "legend"), SECTION_TEXT_FONT)

                Return builder.getReport
            Catch ex As Exception
                ' As in the other builders, an exception yields Nothing after being traced.
                System.Diagnostics.Trace.TraceError(ex.ToString())
                Return Nothing
            End Try
        End Function

#End Region

    End Class

End Module
