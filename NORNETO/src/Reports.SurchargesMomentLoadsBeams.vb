' Builds DevExpress XtraReport sections for a design section's line loads, surcharges and moment
' loads, plus a table of steel strut properties. Each public section function uses
' XtraReportBuilder to draw an underlined title and text blocks from ReportContent. It then
' appends one subreport per load, made by a private per-load function. That function stacks labels
' in a single header band above a grid built by createTable. Loads come from DesignSections at the
' given index, struts from ModMain.Struts, localized words from the shared strings XML and units
' from GeneralInfo. Every function catches any exception and returns Nothing instead of a partial
' report.
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraReports.UI

Imports System.Math
Imports NORNETO.Reports.Utils
Imports NORNETO.Reports.XtraReportBuilder

Partial Module Reports

    Partial Public Class SubReport


        ''' <summary>
        ''' Assembles the line-load section for design section dsIndex: title, introductory text,
        ''' one lineLoad subreport per load with its zero-based index, then the legend. An
        ''' out-of-range dsIndex or a Nothing LineLoads array throws inside the Try, so the whole
        ''' section comes back as Nothing.
        ''' </summary>
        Public Shared Function lineLoads(ByVal dsIndex As Integer) As XtraReport
            Try
                Dim ReportBuilder As New XtraReportBuilder

                Dim loads = DesignSections(dsIndex).LineLoads

                'Line Loads
                With ReportBuilder.addLine(SECTION_TITLE_LEFT, 600, ReportContent.getBlock("LineLoads", "title"), SECTION_TITLE_FONT)
                    ' Underlines the title with a bottom border of width 2; the same title styling
                    ' is repeated in every section function here.
                    .Borders = BorderSide.Bottom
                    .BorderWidth = 2
                End With
                ReportBuilder.addSpace(4)
                ReportBuilder.addLines(0, ReportContent.getBlock("LineLoads", "text"), SECTION_TEXT_FONT)

                ' GetUpperBound(0) of an empty array is -1, so no subreports are added but the
                ' text and legend still are.
                For k As Integer = 0 To loads.GetUpperBound(0)
                    ReportBuilder.addSubreport(0, lineLoad(loads(k), k))
                Next

                ReportBuilder.addLines(0, ReportContent.getBlock("LineLoads", "legend"), SECTION_TEXT_FONT)

                Return ReportBuilder.getReport
            Catch ex As Exception
                Return Nothing
            End Try
        End Function


        ''' <summary>
        ''' Builds a standalone report for one surcharge: a title with its index and both X
        ''' positions, a permanence line, an optional wall line, and a per-stage table. Everything
        ''' sits in one ReportHeaderBand, placed by a running vertical offset.
        ''' </summary>
        Private Shared Function surcharge(ByRef load As Surcharge, ByVal index As Integer) As XtraReport
            Try
                Dim report = New XtraReport
                Dim band As New ReportHeaderBand
                ' Height starts at zero; the band's contents are placed by the absolute Top values
                ' set below.
                band.Height = 0

                Dim vOffset As Integer = 0


                'NAME AND TYPE
                Dim textfield1 As XRLabel = New XRLabel
                ' Title is the Str265 text, the index, then both end X coordinates; VB
                ' concatenation formats the numbers with the current culture.
                textfield1.Text = strings.SelectSingleNode("Str265").InnerText & index & ": X1 = " & load.X(0) & ", X2 = " & load.X(1)
                textfield1.Top = vOffset
                textfield1.Left = 16
                textfield1.Height = 16
                textfield1.Width = 500
                textfield1.Font = TABLE_TITLE_FONT

                band.Controls.Add(textfield1)
                ' The title label is 16 high, so the next row starts 16 below it; later rows
                ' advance by SECTION_TEXT_HEIGHT instead.
                vOffset = vOffset + 16

                textfield1 = New XRLabel
                ' IIf evaluates both node lookups before choosing, so Str266 and Str267 must both
                ' exist; otherwise InnerText on a Nothing node throws and this surcharge yields
                ' Nothing.
                textfield1.Text = IIf(load.IsPerm, strings.SelectSingleNode("Str266").InnerText, strings.SelectSingleNode("Str267").InnerText)
                textfield1.Top = vOffset
                textfield1.Left = 0
                textfield1.Height = SECTION_TEXT_HEIGHT
                textfield1.Width = 600
                textfield1.Font = SECTION_TEXT_FONT

                band.Controls.Add(textfield1)
                vOffset = vOffset + SECTION_TEXT_HEIGHT


                ' The wall line appears only for surcharges on a wall; when it is skipped, vOffset
                ' is not advanced and the table sits one text row higher.
                If load.IsOnWall Then
                    textfield1 = New XRLabel
                    textfield1.Text = strings.SelectSingleNode("Str268").InnerText & load.WallIndex
                    textfield1.Top = vOffset
                    textfield1.Left = 0
                    textfield1.Height = SECTION_TEXT_HEIGHT
                    textfield1.Width = 600
                    textfield1.Font = SECTION_TEXT_FONT

                    band.Controls.Add(textfield1)
                    vOffset = vOffset + SECTION_TEXT_HEIGHT
                End If


                ' Ten column widths totalling 620, one for each column of table2.
                Dim width(9) As Integer
                width(0) = 70
                width(1) = 70
                width(2) = 60
                width(3) = 60
                width(4) = 60
                width(5) = 60
                width(6) = 60
                width(7) = 60
                width(8) = 60
                width(9) = 60

                Dim strActive As String = strings.SelectSingleNode("Str263").InnerText
                Dim strInactive As String = strings.SelectSingleNode("Str264").InnerText

                ' First index is the column (10 columns), second the row: row 0 holds headers, row
                ' 1 units, and later rows one per stage. For example, IsActive of length 3 gives
                ' rows 0 to 4, with stage j in row j + 2.
                Dim table2(9, load.IsActive.Length + 1) As String

                table2(0, 0) = "Stage No"
                table2(1, 0) = "Active"
                table2(2, 0) = "X1"
                table2(3, 0) = "Z1"
                table2(4, 0) = "qX1"
                table2(5, 0) = "qZ1"
                table2(6, 0) = "X2"
                table2(7, 0) = "Z2"
                table2(8, 0) = "qX2"
                table2(9, 0) = "qZ2"

                table2(0, 1) = ""
                ' Unit row: the Active column shows both state words, coordinate columns use UnitL
                ' and the q columns UnitS.
                table2(1, 1) = strActive & "/" & strInactive
                table2(2, 1) = "(" & GeneralInfo.UnitL & ")"
                table2(3, 1) = "(" & GeneralInfo.UnitL & ")"
                table2(4, 1) = "(" & GeneralInfo.UnitS & ")"
                table2(5, 1) = "(" & GeneralInfo.UnitS & ")"
                table2(6, 1) = "(" & GeneralInfo.UnitL & ")"
                table2(7, 1) = "(" & GeneralInfo.UnitL & ")"
                table2(8, 1) = "(" & GeneralInfo.UnitS & ")"
                table2(9, 1) = "(" & GeneralInfo.UnitS & ")"

                ' The stage count comes from IsActive. Z, qX and qZ are indexed (end, stage) and
                ' must hold at least that many stages, or an index error turns this surcharge into
                ' Nothing. X has no stage index, so X1 and X2 repeat on every row.
                For j As Integer = 0 To load.IsActive.GetUpperBound(0)

                    table2(0, j + 2) = j.ToString
                    table2(1, j + 2) = IIf(load.IsActive(j), strActive, strInactive)
                    table2(2, j + 2) = load.X(0)
                    table2(3, j + 2) = load.Z(0, j)
                    table2(4, j + 2) = load.qX(0, j)
                    table2(5, j + 2) = load.qZ(0, j)
                    table2(6, j + 2) = load.X(1)
                    table2(7, j + 2) = load.Z(1, j)
                    table2(8, j + 2) = load.qX(1, j)
                    table2(9, j + 2) = load.qZ(1, j)
                Next

                ' Row count is the stage count plus the two header rows, matching table2's second
                ' dimension.
                Dim table2XR As XRTable = createTable(load.IsActive.Length + 2, 8, width, table2, BorderSide.All, TABLE_FONT, System.Drawing.Color.Black, TABLE_BACKCOLOR1, TABLE_BACKCOLOR2, 2, TABLE_HEAD_BACKCOLOR)


                ' The table starts just below the last label, however many label rows were added.
                table2XR.Top = 0 + vOffset
                table2XR.Left = 0

                band.Controls.Add(table2XR)

                report.Bands.Add(band)

                Return report

            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Same layout as lineLoads, using the SurchargeLoads content blocks and one surcharge
        ''' subreport per entry of the design section's Surcharges array.
        ''' </summary>
        Public Shared Function surcharges(ByVal dsIndex As Integer) As XtraReport
            Try
                Dim loads = DesignSections(dsIndex).Surcharges

                'Surcharge
                Dim ReportBuilder As New XtraReportBuilder
                With ReportBuilder.addLine(SECTION_TITLE_LEFT, 600, ReportContent.getBlock("SurchargeLoads", "title"), SECTION_TITLE_FONT)
                    .Borders = BorderSide.Bottom
                    .BorderWidth = 2
                End With
                ReportBuilder.addSpace(4)

                ReportBuilder.addLines(0, ReportContent.getBlock("SurchargeLoads", "text"), SECTION_TEXT_FONT)

                For k As Integer = 0 To loads.GetUpperBound(0)
                    ReportBuilder.addSubreport(0, surcharge(loads(k), k))
                Next

                ReportBuilder.addLines(0, ReportContent.getBlock("SurchargeLoads", "legend"), SECTION_TEXT_FONT)

                Return ReportBuilder.getReport

            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Moment-load section: a literal title with no ReportContent text or legend, then one
        ''' MomentLoadRep subreport per moment load.
        ''' </summary>
        Public Shared Function MomentLoadsRep(ByVal dsIndex As Integer) As XtraReport
            Try
                ' A missing MomentLoads array is turned into an exception so the Catch returns
                ' Nothing and no title-only section is produced.
                If DesignSections(dsIndex).MomentLoads Is Nothing Then Throw New Exception

                Dim report As New XtraReportBuilder
                With report.addLine(SECTION_TITLE_LEFT, 600, "Moment loads", SECTION_TITLE_FONT)
                    .Borders = BorderSide.Bottom
                    .BorderWidth = 2
                End With

                For t As Integer = 0 To DesignSections(dsIndex).MomentLoads.GetUpperBound(0)
                    report.addSubreport(0, MomentLoadRep(DesignSections(dsIndex).MomentLoads(t), t))
                Next

                Return report.getReport
            Catch ex As Exception
                Return Nothing
            End Try
        End Function
        ''' <summary>
        ''' Per-load report for a moment load, built like surcharge. It holds a title with index,
        ''' name and Z, a permanence line, a wall line, then a four-column stage table.
        ''' </summary>
        Private Shared Function MomentLoadRep(ByRef load As MomentLoad, ByVal index As Integer) As XtraReport
            Try

                Dim report = New XtraReport
                Dim band As New ReportHeaderBand
                band.Height = 0

                Dim vOffset As Integer = 0

                'NAME AND TYPE
                Dim textfield1 As XRLabel = New XRLabel
                ' Z is followed directly by UnitL with no space between them.
                textfield1.Text = strings.SelectSingleNode("Str265").InnerText & index & ", name: " & load.name & ", Z = " & load.Z & GeneralInfo.UnitL
                textfield1.Top = vOffset
                textfield1.Left = 16
                textfield1.Height = 16
                textfield1.Width = 500
                textfield1.Font = TABLE_TITLE_FONT

                band.Controls.Add(textfield1)

                vOffset = vOffset + 16

                textfield1 = New XRLabel
                textfield1.Text = IIf(load.IsPerm, strings.SelectSingleNode("Str266").InnerText, strings.SelectSingleNode("Str267").InnerText)
                textfield1.Top = vOffset
                textfield1.Left = 0
                textfield1.Height = SECTION_TEXT_HEIGHT
                textfield1.Width = 600
                textfield1.Font = SECTION_TEXT_FONT

                band.Controls.Add(textfield1)

                vOffset = vOffset + SECTION_TEXT_HEIGHT


                ' Unlike surcharge, the wall line is always added, so the table always starts two
                ' text rows below the title.
                textfield1 = New XRLabel
                textfield1.Text = strings.SelectSingleNode("Str268").InnerText & load.WallIndex
                textfield1.Top = vOffset
                textfield1.Left = 0
                textfield1.Height = SECTION_TEXT_HEIGHT
                textfield1.Width = 600
                textfield1.Font = SECTION_TEXT_FONT

                band.Controls.Add(textfield1)

                vOffset = vOffset + SECTION_TEXT_HEIGHT

                ' Four widths totalling 260, for the Stage No, Active, M and Favorable columns.
                Dim width(3) As Integer
                width(0) = 70
                width(1) = 70
                width(2) = 60
                width(3) = 60

                Dim strActive As String = strings.SelectSingleNode("Str263").InnerText
                Dim strInactive As String = strings.SelectSingleNode("Str264").InnerText
                Dim table2(3, load.IsActive.Length + 1) As String

                table2(0, 0) = "Stage No"
                table2(1, 0) = "Active"
                table2(2, 0) = "M"
                table2(3, 0) = "Favorable"

                table2(0, 1) = ""
                table2(1, 1) = strActive & "/" & strInactive
                ' M's unit is shown as UnitM per UnitL.
                table2(2, 1) = "(" & GeneralInfo.UnitM & "/" & GeneralInfo.UnitL & ")"
                table2(3, 1) = strActive & "/" & strInactive

                ' M and IsFavorable are indexed by stage alongside IsActive and must be at least
                ' as long. The Favorable column reuses the active/inactive words rather than its
                ' own strings.
                For j As Integer = 0 To load.IsActive.GetUpperBound(0)
                    table2(0, j + 2) = j.ToString
                    table2(1, j + 2) = IIf(load.IsActive(j), strActive, strInactive)
                    table2(2, j + 2) = load.M(j)
                    table2(3, j + 2) = IIf(load.IsFavorable(j), strActive, strInactive)
                Next

                Dim table2XR As XRTable = createTable(load.IsActive.Length + 2, 8, width, table2, BorderSide.All, TABLE_FONT, System.Drawing.Color.Black, TABLE_BACKCOLOR1, TABLE_BACKCOLOR2, 2, TABLE_HEAD_BACKCOLOR)

                table2XR.Top = 0 + vOffset
                table2XR.Left = 0

                band.Controls.Add(table2XR)

                report.Bands.Add(band)

                Return report

            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Builds the strut table from ModMain.Struts, independent of any design section. Each
        ''' strut fills row j + 2, with columns chosen by its kind. Beams and custom sections get
        ''' every property. Pipes get wall thickness tP and leave bf, tf, K and Cw blank.
        ''' </summary>
        Public Shared Function SteelBeams() As XtraReport
            Dim report As New XtraReportBuilder
            Try
                ' Despite the name, this is simply the upper bound of Struts; every strut gets a
                ' row, whatever its state.
                Dim lastActiveIndex = ModMain.Struts.GetUpperBound(0)

                With report.addLine(SECTION_TITLE_LEFT, 600, ReportContent.getBlock("Struts", "title"), SECTION_TITLE_FONT)
                    .Borders = BorderSide.Bottom
                    .BorderWidth = 2
                End With
                report.addSpace(4)
                report.addLines(0, ReportContent.getBlock("Struts", "text"), SECTION_TEXT_FONT)

                ' Eighteen widths summing to 647, one per column of dataStruts.
                Dim width(17) As Integer
                width(0) = 45
                width(1) = 62
                width(2) = 35
                width(3) = 35
                width(4) = 30
                width(5) = 30
                width(6) = 35
                width(7) = 35
                width(8) = 35
                width(9) = 35
                width(10) = 35
                width(11) = 35
                width(12) = 35
                width(13) = 35
                width(14) = 35
                width(15) = 30
                width(16) = 30
                width(17) = 35


                ' Columns first, rows second: two header rows plus one per strut, e.g. 4 struts
                ' (upper bound 3) give rows 0 to 5.
                Dim dataStruts(17, lastActiveIndex + 2) As String

                dataStruts(0, 0) = "Name"
                dataStruts(1, 0) = "Section"
                dataStruts(2, 0) = "W"
                dataStruts(3, 0) = "A"
                dataStruts(4, 0) = "D"
                dataStruts(5, 0) = "tw tP"
                dataStruts(6, 0) = "bf"
                dataStruts(7, 0) = "tf"
                dataStruts(8, 0) = "K"
                dataStruts(9, 0) = "Ixx"
                dataStruts(10, 0) = "Sxx"
                dataStruts(11, 0) = "rX"
                dataStruts(12, 0) = "Iyy"
                dataStruts(13, 0) = "Syy"
                dataStruts(14, 0) = "rY"
                dataStruts(15, 0) = "rT"
                dataStruts(16, 0) = "Cw"
                dataStruts(17, 0) = "fy"

                dataStruts(0, 1) = ""
                dataStruts(1, 1) = ""
                dataStruts(2, 1) = "(" & GeneralInfo.UnitWL & ")"
                dataStruts(3, 1) = "(" & GeneralInfo.UnitA & ")"
                dataStruts(4, 1) = "(" & GeneralInfo.UnitD & ")"
                dataStruts(5, 1) = "(" & GeneralInfo.UnitD & ")"
                dataStruts(6, 1) = "(" & GeneralInfo.UnitD & ")"
                dataStruts(7, 1) = "(" & GeneralInfo.UnitD & ")"
                dataStruts(8, 1) = "(" & GeneralInfo.UnitD & ")"
                dataStruts(9, 1) = "(" & GeneralInfo.UnitI & ")"
                dataStruts(10, 1) = "(" & GeneralInfo.UnitSxx & ")"
                dataStruts(11, 1) = "(" & GeneralInfo.UnitD & ")"
                dataStruts(12, 1) = "(" & GeneralInfo.UnitI & ")"
                dataStruts(13, 1) = "(" & GeneralInfo.UnitSxx & ")"
                dataStruts(14, 1) = "(" & GeneralInfo.UnitD & ")"
                dataStruts(15, 1) = "(" & GeneralInfo.UnitD & ")"
                ' The Cw unit label is the length unit followed by 6, i.e. that unit to the sixth
                ' power.
                dataStruts(16, 1) = "(" & GeneralInfo.UnitD & "6)"
                dataStruts(17, 1) = "(" & GeneralInfo.UnitFy & ")"

                For j As Integer = 0 To lastActiveIndex
                    ' Or evaluates both flags. The beam test comes before the pipe test, so a
                    ' strut flagged as both beam and pipe is printed as a beam.
                    If ModMain.Struts(j).IsBeam Or ModMain.Struts(j).IsCustom Then

                        dataStruts(0, j + 2) = ModMain.Struts(j).Name
                        dataStruts(1, j + 2) = ModMain.Struts(j).Section
                        ' Math.Round uses banker's rounding by default, e.g. a W of 12.25 rounded
                        ' to 1 place gives 12.2. ToString then formats with the current culture.
                        dataStruts(2, j + 2) = Math.Round(ModMain.Struts(j).W, 1).ToString
                        dataStruts(3, j + 2) = Math.Round(ModMain.Struts(j).A, 2).ToString
                        dataStruts(4, j + 2) = Math.Round(ModMain.Struts(j).D, 1).ToString
                        dataStruts(5, j + 2) = Math.Round(ModMain.Struts(j).tw, 3).ToString
                        dataStruts(6, j + 2) = Math.Round(ModMain.Struts(j).bf, 3).ToString
                        dataStruts(7, j + 2) = Math.Round(ModMain.Struts(j).tf, 3).ToString
                        dataStruts(8, j + 2) = Math.Round(ModMain.Struts(j).k, 3).ToString
                        dataStruts(9, j + 2) = Math.Round(ModMain.Struts(j).Ixx, 0).ToString
                        dataStruts(10, j + 2) = Math.Round(ModMain.Struts(j).Sxx, 1).ToString
                        dataStruts(11, j + 2) = Math.Round(ModMain.Struts(j).rX, 2).ToString
                        dataStruts(12, j + 2) = Math.Round(ModMain.Struts(j).Iyy, 0).ToString
                        dataStruts(13, j + 2) = Math.Round(ModMain.Struts(j).Syy, 1).ToString
                        dataStruts(14, j + 2) = Math.Round(ModMain.Struts(j).rY, 2).ToString
                        dataStruts(15, j + 2) = Math.Round(ModMain.Struts(j).rT, 2).ToString
                        dataStruts(16, j + 2) = Math.Round(ModMain.Struts(j).Cw, 1).ToString
                        dataStruts(17, j + 2) = Math.Round(ModMain.Struts(j).Fy, 1).ToString

                    ElseIf ModMain.Struts(j).IsPipe Then

                        dataStruts(0, j + 2) = ModMain.Struts(j).Name
                        dataStruts(1, j + 2) = ModMain.Struts(j).Section
                        dataStruts(2, j + 2) = Math.Round(ModMain.Struts(j).W, 1).ToString
                        dataStruts(3, j + 2) = Math.Round(ModMain.Struts(j).A, 2).ToString
                        dataStruts(4, j + 2) = Math.Round(ModMain.Struts(j).D, 1).ToString
                        ' Pipes put tP in the shared "tw tP" column that beams fill with tw.
                        dataStruts(5, j + 2) = Math.Round(ModMain.Struts(j).tP, 3).ToString
                        dataStruts(6, j + 2) = ""
                        dataStruts(7, j + 2) = ""
                        dataStruts(8, j + 2) = ""
                        dataStruts(9, j + 2) = Math.Round(ModMain.Struts(j).Ixx, 0).ToString
                        dataStruts(10, j + 2) = Math.Round(ModMain.Struts(j).Sxx, 1).ToString
                        dataStruts(11, j + 2) = Math.Round(ModMain.Struts(j).rX, 2).ToString
                        dataStruts(12, j + 2) = Math.Round(ModMain.Struts(j).Iyy, 0).ToString
                        dataStruts(13, j + 2) = Math.Round(ModMain.Struts(j).Syy, 1).ToString
                        dataStruts(14, j + 2) = Math.Round(ModMain.Struts(j).rY, 2).ToString
                        dataStruts(15, j + 2) = Math.Round(ModMain.Struts(j).rT, 2).ToString
                        dataStruts(16, j + 2) = ""
                        dataStruts(17, j + 2) = Math.Round(ModMain.Struts(j).Fy, 1).ToString

                    Else
                        ' For any other strut kind, property columns 2 to 17 are set to empty
                        ' strings.
                        For i As Integer = 2 To 17
                            dataStruts(i, j + 2) = ""
                        Next
                    End If
                Next

                report.addTable(0, width, dataStruts, BorderSide.All, SECTION_TEXT_FONT, 2, True)

                ' The legend follows the table, as in the other sections.
                report.addLines(0, ReportContent.getBlock("Struts", "legend"), SECTION_TEXT_FONT)

                Return report.getReport

            Catch ex As Exception
                Return Nothing
            End Try
        End Function

    End Class 'SUB_REPORT

End Module
