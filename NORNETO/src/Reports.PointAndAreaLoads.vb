' Builds the report sections that list point loads and uniform area surcharges, stage by stage.
' pointLoads and areaLoads each use an XtraReportBuilder to add a bordered title and an
' explanatory text block. They then add one subreport per load, made by the matching private
' function. Each private function stacks labels in a single report header band, advancing a
' running top offset, and ends with a per-stage table from Reports.Utils.createTable. Captions
' come from the Reports.strings XML nodes and units from MODprojectInfo.GeneralInfo; any exception
' makes a function return Nothing instead of a partial report.
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraPrinting

Partial Module Reports

    Partial Public Class SubReport

        ' ----------------------------------------------
        ' Point Load - input
        ' ----------------------------------------------
        Private Shared Function pointLoad(ByRef load As MOD_Surcharges.PointLoad, ByVal index As Integer) As DevExpress.XtraReports.UI.XtraReport

            Dim reportHeader As DevExpress.XtraReports.UI.ReportHeaderBand
            Dim xrLabel As DevExpress.XtraReports.UI.XRLabel

            Dim top As Integer

            Try

                ' Assigning to the function name sets the value that the later Return hands back;
                ' the header band is the only band added to it.
                pointLoad = New DevExpress.XtraReports.UI.XtraReport
                reportHeader = New DevExpress.XtraReports.UI.ReportHeaderBand
                ' The band starts with zero height; each control gets an explicit Top taken from
                ' the running offset instead.
                reportHeader.Height = 0
                top = 0

                'name
                xrLabel = New DevExpress.XtraReports.UI.XRLabel()
                ' Caption prefix, then the zero-based index from the caller, then the name; the
                ' first load in the array reads as prefix & "0: " & name.
                xrLabel.Text = Reports.strings.SelectSingleNode("Str274").InnerText & CStr(index) & ": " & load.Name
                xrLabel.Top = top
                xrLabel.Left = 16
                xrLabel.Height = 16
                xrLabel.Width = 500
                xrLabel.Font = TABLE_TITLE_FONT
                reportHeader.Controls.Add(xrLabel)
                ' Advance by this label's fixed height of 16 so the next label sits directly below
                ' it.
                top = top + 16

                'type
                xrLabel = New DevExpress.XtraReports.UI.XRLabel()
                ' IIf evaluates both arguments, so both nodes are looked up every time; a missing
                ' node makes InnerText throw, and the Catch then returns Nothing.
                xrLabel.Text = IIf(load.IsPerm, Reports.strings.SelectSingleNode("Str260").InnerText, Reports.strings.SelectSingleNode("Str261").InnerText)
                xrLabel.Top = top
                xrLabel.Left = 0
                xrLabel.Height = SECTION_TEXT_HEIGHT
                xrLabel.Width = 600
                xrLabel.Font = SECTION_TEXT_FONT
                reportHeader.Controls.Add(xrLabel)
                top = top + SECTION_TEXT_HEIGHT

                'location
                xrLabel = New DevExpress.XtraReports.UI.XRLabel()
                ' A point load has a single plan position, so X and Y are printed once here rather
                ' than per stage.
                xrLabel.Text = "X = " & load.X & ", Y = " & load.Y
                xrLabel.Top = top
                xrLabel.Left = 0
                xrLabel.Height = SECTION_TEXT_HEIGHT
                xrLabel.Width = 600
                xrLabel.Font = SECTION_TEXT_FONT
                reportHeader.Controls.Add(xrLabel)
                top = top + SECTION_TEXT_HEIGHT

                'construction stages
                Dim ws(0 To 3) As Integer
                ' Column widths for stage number, active flag, elevation and Pz, in that order.
                ws(0) = 80
                ws(1) = 80
                ws(2) = 70
                ws(3) = 70

                Dim isActive As String = strings.SelectSingleNode("Str263").InnerText
                Dim isInactive As String = strings.SelectSingleNode("Str264").InnerText
                ' t is indexed (column, row): row 0 holds headers, row 1 holds units and rows 2
                ' onward hold one stage each. With 3 stages IsActive.Length is 3, so rows run
                ' 0..4, which is the 5 rows passed to createTable.
                Dim t(0 To 3, 0 To load.IsActive.Length + 1) As String
                t(0, 0) = "Stage No"
                t(1, 0) = "Active"
                t(2, 0) = "Elev."
                t(3, 0) = "Pz"

                t(0, 1) = ""
                ' The units row of the flag column shows both possible values, joined with a
                ' slash.
                t(1, 1) = isActive & "/" & isInactive
                t(2, 1) = "(" & MODprojectInfo.GeneralInfo.UnitL & ")"
                t(3, 1) = "(" & MODprojectInfo.GeneralInfo.UnitS & ")"

                ' Z and Pz are read at every IsActive index, so they must be at least as long; a
                ' shorter array throws and the whole subreport becomes Nothing.
                For n As Integer = 0 To load.IsActive.GetUpperBound(0)
                    t(0, n + 2) = n.ToString
                    t(1, n + 2) = IIf(load.IsActive(n), isActive, isInactive)
                    ' Numeric stage values go into the String array by implicit conversion.
                    t(2, n + 2) = load.Z(n)
                    t(3, n + 2) = load.Pz(n)
                Next

                ' The row count must equal the second dimension of t (Length + 2) so the header
                ' and unit rows are included.
                Dim table As DevExpress.XtraReports.UI.XRTable = Reports.Utils.createTable(load.IsActive.Length + 2, 8, ws,
                                                                                           t, BorderSide.All,
                                                                                           TABLE_FONT,
                                                                                           Color.Black, TABLE_BACKCOLOR1, TABLE_BACKCOLOR2, 2, TABLE_HEAD_BACKCOLOR)
                ' The table goes directly below the last label, at the accumulated offset.
                table.Top = 0 + top
                table.Left = 0
                reportHeader.Controls.Add(table)

                pointLoad.Bands.Add(reportHeader)

                Return pointLoad

            Catch ex As Exception

                Return Nothing

            End Try

        End Function

        ' ----------------------------------------------
        ' 3D Point Loads
        ' ----------------------------------------------
        Public Shared Function pointLoads() As DevExpress.XtraReports.UI.XtraReport

            Try

                ' The builder stacks the title, the text and each subreport in the order they are
                ' added.
                Dim report As XtraReportBuilder = New XtraReportBuilder
                Dim loads() As MOD_Surcharges.PointLoad = MOD_Surcharges.PointLoads

                'Report Title
                Dim titleLabel As DevExpress.XtraReports.UI.XRLabel = report.addLine(SECTION_TITLE_LEFT, 600,
                               ReportContent.getBlock("3DPointLoads", "title"),
                               SECTION_TITLE_FONT)
                ' Gives the section title a 2-unit bottom rule.
                titleLabel.Borders = BorderSide.Bottom
                titleLabel.BorderWidth = 2
                report.addSpace(4)

                'Report Textblock
                report.addLines(0,
                                ReportContent.getBlock("3DPointLoads", "text"),
                        SECTION_TEXT_FONT)

                ' Each index n is passed as the display number, so numbering starts at 0; an empty
                ' array adds no subreports and leaves only the title and text.
                For n As Integer = 0 To loads.GetUpperBound(0)
                    report.addSubreport(0, pointLoad(loads(n), n))
                Next

                Return report.getReport()

            Catch ex As Exception
                Return Nothing
            End Try

        End Function

        ' ----------------------------------------------
        ' Area load - input
        ' ----------------------------------------------
        Private Shared Function areaLoad(ByRef load As MOD_Surcharges.UniformAreaSurcharge,
                                         ByVal index As Integer) As DevExpress.XtraReports.UI.XtraReport

            Dim reportHeader As DevExpress.XtraReports.UI.ReportHeaderBand
            Dim xrLabel As DevExpress.XtraReports.UI.XRLabel

            Dim top As Integer

            Try

                areaLoad = New DevExpress.XtraReports.UI.XtraReport
                reportHeader = New DevExpress.XtraReports.UI.ReportHeaderBand
                reportHeader.Height = 0
                top = 0

                'name
                xrLabel = New DevExpress.XtraReports.UI.XRLabel()
                ' Same layout as pointLoad, but with its own caption prefix and no separate
                ' location line.
                xrLabel.Text = Reports.strings.SelectSingleNode("Str275").InnerText & CStr(index) & ": " & load.Name
                xrLabel.Top = top
                xrLabel.Left = 16
                xrLabel.Height = 16
                xrLabel.Width = 500
                xrLabel.Font = TABLE_TITLE_FONT
                reportHeader.Controls.Add(xrLabel)
                top = top + 16

                'type
                xrLabel = New DevExpress.XtraReports.UI.XRLabel()
                xrLabel.Text = IIf(load.IsPerm, Reports.strings.SelectSingleNode("Str260").InnerText, Reports.strings.SelectSingleNode("Str261").InnerText)
                xrLabel.Top = top
                xrLabel.Left = 0
                xrLabel.Height = SECTION_TEXT_HEIGHT
                xrLabel.Width = 600
                xrLabel.Font = SECTION_TEXT_FONT
                reportHeader.Controls.Add(xrLabel)
                top = top + SECTION_TEXT_HEIGHT

                'construction stages
                Dim ws(0 To 5) As Integer
                ws(0) = 80
                ws(1) = 80
                ws(2) = 80
                ws(3) = 80
                ws(4) = 80
                ws(5) = 80

                Dim isActive As String = strings.SelectSingleNode("Str263").InnerText
                Dim isInactive As String = strings.SelectSingleNode("Str264").InnerText
                ' An area surcharge stores X and Y per stage, so position is a table column here
                ' rather than a label.
                Dim t(0 To 5, 0 To load.IsActive.Length + 1) As String
                t(0, 0) = "Stage No"
                t(1, 0) = "Active"
                t(2, 0) = "Elev."
                t(3, 0) = "qZ"
                t(4, 0) = "X"
                t(5, 0) = "Y"

                t(0, 1) = ""
                t(1, 1) = isActive & "/" & isInactive
                t(2, 1) = "(" & MODprojectInfo.GeneralInfo.UnitL & ")"
                ' qZ uses the UnitS unit; elevation, X and Y all use the length unit UnitL.
                t(3, 1) = "(" & MODprojectInfo.GeneralInfo.UnitS & ")"
                t(4, 1) = "(" & MODprojectInfo.GeneralInfo.UnitL & ")"
                t(5, 1) = "(" & MODprojectInfo.GeneralInfo.UnitL & ")"

                ' Z, qZ, X and Y must each cover every IsActive index, or the exception turns this
                ' subreport into Nothing.
                For n As Integer = 0 To load.IsActive.GetUpperBound(0)
                    t(0, n + 2) = n.ToString
                    t(1, n + 2) = IIf(load.IsActive(n), isActive, isInactive)
                    t(2, n + 2) = load.Z(n)
                    t(3, n + 2) = load.qZ(n)
                    t(4, n + 2) = load.X(n)
                    t(5, n + 2) = load.Y(n)
                Next

                ' As in pointLoad, the row count is the stage count plus the header and unit rows.
                Dim table As DevExpress.XtraReports.UI.XRTable = Reports.Utils.createTable(load.IsActive.Length + 2, 8, ws,
                                                                                           t, BorderSide.All,
                                                                                           TABLE_FONT,
                                                                                           Color.Black, TABLE_BACKCOLOR1, TABLE_BACKCOLOR2, 2, TABLE_HEAD_BACKCOLOR)
                table.Top = 0 + top
                table.Left = 0
                reportHeader.Controls.Add(table)

                ' All of this load's labels and its table live in this one header band.
                areaLoad.Bands.Add(reportHeader)

                Return areaLoad

            Catch ex As Exception

                Return Nothing

            End Try

        End Function

        ' ----------------------------------------------
        ' Area Loads
        ' ----------------------------------------------
        Public Shared Function areaLoads() As DevExpress.XtraReports.UI.XtraReport

            Try

                ' Mirrors pointLoads, but iterates the uniform area surcharges and uses the
                ' AreaLoads content blocks.
                Dim report As XtraReportBuilder = New XtraReportBuilder
                Dim loads() As MOD_Surcharges.UniformAreaSurcharge = MOD_Surcharges.UniformAreaSurcharges

                'Report Title
                Dim titleLabel As DevExpress.XtraReports.UI.XRLabel = report.addLine(SECTION_TITLE_LEFT, 600,
                               ReportContent.getBlock("AreaLoads", "title"),
                               SECTION_TITLE_FONT)
                ' Same bottom rule under the title as in the point load section.
                titleLabel.Borders = BorderSide.Bottom
                titleLabel.BorderWidth = 2
                report.addSpace(4)

                'Report Textblock
                report.addLines(0,
                                ReportContent.getBlock("AreaLoads", "text"),
                        SECTION_TEXT_FONT)

                ' Zero-based display numbering, as for point loads; a failure anywhere in the
                ' builder calls returns Nothing for the whole section.
                For n As Integer = 0 To loads.GetUpperBound(0)
                    report.addSubreport(0, areaLoad(loads(n), n))
                Next

                Return report.getReport()

            Catch ex As Exception
                Return Nothing
            End Try

        End Function

    End Class

End Module
