' Builds DevExpress report fragments for buildings and line loads. buildings reads the shared
' building array, writes a titled section, and adds one subreport per building from building.
' building writes summary lines and, depending on the template's flags, nests wall, floor, column
' and footing subreports, with buildingFooting among them. Each builder function makes its own
' XtraReportBuilder and returns its report, or Nothing if any step throws. lineLoad skips the
' builder and places labels and a table on a header band by hand, tracking the vertical offset
' itself.
Imports DevExpress.XtraPrinting

Partial Module Reports
    Partial Public Class SubReport

        ''' <summary>
        ''' Writes the footing title, two lines of position, size and depth values, then a table
        ''' with one row per construction stage. If any step fails, it returns Nothing.
        ''' </summary>
        Private Shared Function buildingFooting(ByRef load As Footing, ByRef title As String) As DevExpress.XtraReports.UI.XtraReport
            Try

                Dim rb As New XtraReportBuilder


                rb.addLine(0, title, TABLE_TITLE_FONT)
                ' Dimensions are rounded to three decimals for display, so 1.23456 prints as
                ' 1.235. Every length is followed by the current length unit.
                rb.addLine(16, _
                    "x = " & Math.Round(load.x, 3) & " " & GeneralInfo.UnitL & ", " & _
                    "y = " & Math.Round(load.y, 3) & " " & GeneralInfo.UnitL & ", " & _
                    strings.SelectSingleNode("Str270").InnerText & " Bx = " & Math.Round(load.Bx, 3) & " " & GeneralInfo.UnitL & " By = " & Math.Round(load.By, 3) & " " & GeneralInfo.UnitL & ", " & _
                    lstr(271) & Math.Round(load.T, 3) & " " & GeneralInfo.UnitL & ", " & _
                    lstr(272) & Math.Round(load.L, 3) & " " & GeneralInfo.UnitL, _
                    SECTION_TEXT_FONT)

                ' nMin is printed as it is, without rounding, unlike the dimensions before it.
                rb.addLine(16, _
                    lstr(273) & "Dx = " & Math.Round(load.Dx, 3) & " " & GeneralInfo.UnitL & ", " & _
                    "Dy = " & Math.Round(load.Dy, 3) & " " & GeneralInfo.UnitL & ", " & _
                    "Dyw = " & Math.Round(load.Dyw, 3) & " " & GeneralInfo.UnitL & ", " & _
                    "nMin = " & load.nMin, _
                    SECTION_TEXT_FONT)

                'Add force table
                Dim columns As Integer() = {80, 80, 80, 80, 80, 80}
                Dim actString As String = lstr(263)
                Dim inactString As String = lstr(264)
                Dim table(,) As String
                ' The first index is the column and the second is the row. There are six columns
                ' and IsActive.Length + 2 rows: two header rows plus one row per stage. For
                ' example, 3 stages give row indices 0 to 4, which is 5 rows.
                ReDim table(5, load.IsActive.Length + 1)
                table(0, 0) = "Stage No" : table(1, 0) = "Elev." : table(2, 0) = "Active" : table(3, 0) = "Treat As" : table(4, 0) = "Average" : table(5, 0) = "Load"
                table(0, 1) = "" : table(1, 1) = "(" & GeneralInfo.UnitL & ")" : table(2, 1) = actString & "/" & inactString : table(3, 1) = "Point Load" : table(4, 1) = "Over Y" : table(5, 1) = "(" & GeneralInfo.UnitWL & ")"
                ' The stage count comes from IsActive alone. z, TreatAsPointLoad, AverageLoad and
                ' P need at least as many entries, or the index error sends the function to its
                ' Catch and it returns Nothing.
                For k As Integer = 0 To load.IsActive.GetUpperBound(0)
                    table(0, k + 2) = k.ToString 'Stage number
                    ' Numeric values are converted to strings implicitly and are not rounded,
                    ' unlike the header lines.
                    table(1, k + 2) = load.z(k) 'Elevation
                    table(2, k + 2) = IIf(load.IsActive(k), actString, inactString)
                    ' The point-load flag reuses the same two strings as the Active column rather
                    ' than strings of its own.
                    table(3, k + 2) = IIf(load.TreatAsPointLoad(k), actString, inactString)
                    table(4, k + 2) = load.AverageLoad(k)
                    table(5, k + 2) = load.P(k)
                Next
                rb.addTable(8, columns, table, BorderSide.All, SECTION_TEXT_FONT, 2, True)

                Return rb.getReport

            Catch ex As Exception
                ' Any exception gives Nothing instead of a partial report, and that includes a
                ' missing localized string node, because InnerText on a Nothing node throws.
                Return Nothing
            End Try
        End Function
        ''' <summary>
        ''' index is only used in the title. The five Boolean flags each switch one optional block
        ''' of nested subreports on or off. The sections are added in a fixed order: summary lines,
        ''' general walls, floors, columns, footings, individual walls.
        ''' </summary>
        Private Shared Function building(ByRef load As Building, ByVal index As Integer, ByVal showGeneralWallDetails As Boolean, ByVal showFloorDetails As Boolean, ByVal showColumnDetails As Boolean, ByVal showFootingDetails As Boolean, ByVal showWallDetails As Boolean) As DevExpress.XtraReports.UI.XtraReport
            Try
                Dim rb As New XtraReportBuilder

                rb.addLine(16, strings.SelectSingleNode("Str290").InnerText & index & ": " & load.Name, TABLE_TITLE_FONT)
                rb.addLine(0, strings.SelectSingleNode("Str291").InnerText & "X = " & load.X0 & " " & GeneralInfo.UnitL & ", Y = " & load.Y0 & " " & GeneralInfo.UnitL & ", " & strings.SelectSingleNode("Str292").InnerText & load.Xwidth & " " & GeneralInfo.UnitL & ", " & strings.SelectSingleNode("Str293").InnerText & load.Ywidth & " " & GeneralInfo.UnitL, SECTION_TEXT_FONT)
                rb.addLine(0, strings.SelectSingleNode("Str294").InnerText & load.nFloors & ", " & strings.SelectSingleNode("Str295").InnerText & load.nBasement, SECTION_TEXT_FONT)
                rb.addLine(0, strings.SelectSingleNode("Str296").InnerText & load.H & " " & GeneralInfo.UnitL & ", " & strings.SelectSingleNode("Str297").InnerText & load.Hb & " " & GeneralInfo.UnitL & ", " & strings.SelectSingleNode("Str298").InnerText & load.GradeEL & " " & GeneralInfo.UnitL, SECTION_TEXT_FONT)
                rb.addLine(0, strings.SelectSingleNode("Str299").InnerText & load.LL & " " & GeneralInfo.UnitF & ", " & strings.SelectSingleNode("Str300").InnerText & load.DL & " " & GeneralInfo.UnitF & ", " & strings.SelectSingleNode("Str301").InnerText & load.LLB & " " & GeneralInfo.UnitF & ", " & strings.SelectSingleNode("Str302").InnerText & load.DLB & " " & GeneralInfo.UnitF, SECTION_TEXT_FONT)
                rb.addLine(0, strings.SelectSingleNode("Str303").InnerText & load.nXcol & strings.SelectSingleNode("Str304").InnerText & load.nYcol, SECTION_TEXT_FONT)
                ' Footing sizes are printed only for buildings with grade beams.
                If load.HasGradeBeams Then
                    rb.addLine(0, strings.SelectSingleNode("Str305").InnerText & load.FootBx & " " & GeneralInfo.UnitL & ", " & _
                        strings.SelectSingleNode("Str36").InnerText & load.FootBy & " " & GeneralInfo.UnitL & ", " & _
                        strings.SelectSingleNode("Str307").InnerText & load.FootT & " " & GeneralInfo.UnitL & ", ", SECTION_TEXT_FONT)
                End If
                ' VB's IIf evaluates both branches before choosing one. So r, bx and by of ColSec
                ' are all read whichever shape applies, and only the chosen text is printed.
                rb.addLine(0, strings.SelectSingleNode("Str309").InnerText & load.ColDENS & " " & GeneralInfo.UnitDS & ", " & strings.SelectSingleNode("Str310").InnerText & IIf(load.ColSec.IsCircular, strings.SelectSingleNode("Str311").InnerText & load.ColSec.r & " " & GeneralInfo.UnitL, strings.SelectSingleNode("Str312").InnerText & load.ColSec.bx & " " & GeneralInfo.UnitL & ", " & strings.SelectSingleNode("Str313").InnerText & load.ColSec.by & " " & GeneralInfo.UnitL), SECTION_TEXT_FONT)

                If load.HasBeams Then
                    ' The beam line uses the same IIf pattern, so both the circular and
                    ' rectangular fields of BeamSec are read here as well.
                    rb.addLine(0, strings.SelectSingleNode("Str306").InnerText & load.BeamDENS & " " & GeneralInfo.UnitDS & ", " & _
                        strings.SelectSingleNode("Str308").InnerText & IIf(load.BeamSec.IsCircular, strings.SelectSingleNode("Str311").InnerText & load.BeamSec.r & " " & GeneralInfo.UnitL, _
                        strings.SelectSingleNode("Str312").InnerText & load.BeamSec.bx & " " & GeneralInfo.UnitL & ", " & strings.SelectSingleNode("Str313").InnerText & load.BeamSec.by & " " & GeneralInfo.UnitL), SECTION_TEXT_FONT)
                End If

                ' Each wall kind that the building has gets its own subreport from buildingWall,
                ' titled with its localized label.
                If showGeneralWallDetails Then
                    If load.HasBasementWalls Then
                        rb.addSubreport(0, buildingWall(load.BasementWall, lstr("Str328")))
                    End If
                    If load.HasExteriorWalls Then
                        rb.addSubreport(0, buildingWall(load.ExteriorWall, lstr("Str329")))
                    End If
                    If load.HasInteriorWalls Then
                        rb.addSubreport(0, buildingWall(load.InteriorWall, lstr("Str330")))
                    End If
                End If

                If showFloorDetails Then
                    rb.addSpace(10)
                    rb.addLine(0, lstr("Str339") & load.FloorT & " " & GeneralInfo.UnitL & ", " & _
                        lstr("Str340") & load.FloorTB & " " & GeneralInfo.UnitL & ", " & _
                        lstr("Str341") & load.FloorTBase & " " & GeneralInfo.UnitL, SECTION_TEXT_FONT)
                    ' The floor loops run from GetLowerBound to GetUpperBound in every dimension,
                    ' so they do not assume zero-based arrays. The last index varies fastest,
                    ' which sets the order of the floor subreports.
                    For i As Integer = load.Floors.GetLowerBound(0) To load.Floors.GetUpperBound(0)
                        For j As Integer = load.Floors.GetLowerBound(1) To load.Floors.GetUpperBound(1)
                            For k As Integer = load.Floors.GetLowerBound(2) To load.Floors.GetUpperBound(2)
                                rb.addSubreport(0, buildingFloor(load.Floors(i, j, k), lstr("Str338") & load.Floors(i, j, k).name))
                            Next
                        Next
                    Next
                End If

                If showColumnDetails Then
                    rb.addSpace(10)
                    rb.addLine(16, lstr("Str345"), TABLE_TITLE_FONT)
                    ' The columns use the same three-level traversal as the floors, under a
                    ' section heading of their own.
                    For i As Integer = load.Columns.GetLowerBound(0) To load.Columns.GetUpperBound(0)
                        For j As Integer = load.Columns.GetLowerBound(1) To load.Columns.GetUpperBound(1)
                            For k As Integer = load.Columns.GetLowerBound(2) To load.Columns.GetUpperBound(2)
                                rb.addSubreport(0, buildingColumn(load.Columns(i, j, k), lstr("Str344") & load.Columns(i, j, k).Name))
                            Next
                        Next
                    Next
                End If
                If showFootingDetails Then
                    rb.addSpace(10)
                    rb.addLine(16, lstr("Str348"), TABLE_TITLE_FONT)
                    ' Foot is two-dimensional. Each element is passed to buildingFooting with a
                    ' title that combines a localized prefix and the footing's name.
                    For i As Integer = load.Foot.GetLowerBound(0) To load.Foot.GetUpperBound(0)
                        For j As Integer = load.Foot.GetLowerBound(1) To load.Foot.GetUpperBound(1)
                            rb.addSubreport(0, buildingFooting(load.Foot(i, j), lstr("Str349") & load.Foot(i, j).Name))
                        Next
                    Next
                End If
                If showWallDetails Then
                    rb.addSpace(10)
                    rb.addLine(16, lstr("Str350"), TABLE_TITLE_FONT)
                    ' Individual walls are titled by their array position i, not by a name.
                    For i As Integer = load.Walls.GetLowerBound(0) To load.Walls.GetUpperBound(0)
                        rb.addSubreport(0, buildingWall(load.Walls(i), lstr("Str351") & i))
                    Next
                End If


                Return rb.getReport
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' This is the public entry point. It takes the five detail flags from the template and
        ''' forwards them unchanged to every building.
        ''' </summary>
        Public Shared Function buildings(ByRef templ As ReportTemplate) As DevExpress.XtraReports.UI.XtraReport
            Try
                Dim rb As New XtraReportBuilder

                ' The function reads the module-level building list directly. An empty array has
                ' an upper bound of -1, so only the title and text are produced. A Nothing array
                ' makes GetUpperBound throw, and the function returns Nothing.
                Dim load() As Building = MOD_Buildings.Buildings

                ' This addLine call takes a left offset and a width of 600. The returned label is
                ' kept so its border can be styled on the next lines.
                Dim l As DevExpress.XtraReports.UI.XRLabel = rb.addLine(SECTION_TITLE_LEFT, _
                       600, _
                       ReportContent.getBlock("Buildings", "title"), _
                       SECTION_TITLE_FONT)
                ' A two-unit bottom border underlines the section title.
                l.Borders = BorderSide.Bottom
                l.BorderWidth = 2.0
                rb.addSpace(4)

                ' Introductory text from ReportContent goes between the title and the per-building
                ' subreports.
                rb.addLines(0, ReportContent.getBlock("Buildings", "text"), SECTION_TEXT_FONT)

                For i As Integer = 0 To load.GetUpperBound(0)
                    rb.addSubreport(0, building(load(i), i, templ.showBldGeneralWallDetails, templ.showBldFloorDetails, templ.showBldColumnDetails, templ.showBldFootingDetails, templ.showBldWallDetails))
                Next

                Return rb.getReport
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' The report is built by hand: a single header band that starts at height 0, with controls
        ''' placed at explicit offsets.
        ''' </summary>
        Private Shared Function lineLoad(ByRef load As ModMain.LineLoad, ByVal index As Integer) As DevExpress.XtraReports.UI.XtraReport
            Try
                Dim report As New DevExpress.XtraReports.UI.XtraReport
                Dim b As New DevExpress.XtraReports.UI.ReportHeaderBand
                b.Height = 0

                'Insert block of text
                Dim s As Integer = 0
                Dim l As New DevExpress.XtraReports.UI.XRLabel
                l.Text = strings.SelectSingleNode("Str259").InnerText & index & ": X = " & load.X
                l.Top = s : l.Left = 16 : l.Height = 16 : l.Width = 500 : l.Font = TABLE_TITLE_FONT
                b.Controls.Add(l) : s += 16

                l = New DevExpress.XtraReports.UI.XRLabel
                ' The second line shows one of two localized texts, chosen by IsPerm.
                l.Text = IIf(load.IsPerm, strings.SelectSingleNode("Str260").InnerText, strings.SelectSingleNode("Str261").InnerText)
                l.Top = s : l.Left = 0 : l.Height = 14 : l.Width = 600 : l.Font = SECTION_TEXT_FONT
                b.Controls.Add(l) : s += 14

                ' The wall index line is added only for loads on a wall. The following table
                ' shifts up by 14 when it is left out.
                If load.IsOnWall Then
                    l = New DevExpress.XtraReports.UI.XRLabel
                    l.Text = strings.SelectSingleNode("Str262").InnerText & load.WallIndex
                    l.Top = s : l.Left = 0 : l.Height = 14 : l.Width = 600 : l.Font = SECTION_TEXT_FONT
                    b.Controls.Add(l) : s += 14
                End If

                'Add table for displaying load values
                Dim columns As Integer() = {80, 80, 70, 70, 70, 70}
                Dim actString As String = strings.SelectSingleNode("Str263").InnerText
                Dim inactString As String = strings.SelectSingleNode("Str264").InnerText
                Dim table(,) As String
                ' Same layout as the footing table: six columns, two header rows and one row per
                ' stage from IsActive.
                ReDim table(5, load.IsActive.Length + 1)
                table(0, 0) = "Stage No" : table(1, 0) = "Active" : table(2, 0) = "X" : table(3, 0) = "Z" : table(4, 0) = "Px" : table(5, 0) = "Py"
                table(0, 1) = "" : table(1, 1) = actString & "/" & inactString : table(2, 1) = "(" & GeneralInfo.UnitL & ")" : table(3, 1) = "(" & GeneralInfo.UnitL & ")" : table(4, 1) = "(" & GeneralInfo.UnitS & ")" : table(5, 1) = "(" & GeneralInfo.UnitS & ")"
                For k As Integer = 0 To load.IsActive.GetUpperBound(0)
                    table(0, k + 2) = k.ToString
                    table(1, k + 2) = IIf(load.IsActive(k), actString, inactString)
                    ' X is a single value, so every stage row repeats it. Z, Px and Pz are indexed
                    ' per stage.
                    table(2, k + 2) = load.X
                    table(3, k + 2) = load.Z(k)
                    table(4, k + 2) = load.Px(k)
                    table(5, k + 2) = load.Pz(k)
                Next
                ' The row count passed here, IsActive.Length + 2, matches the table array's second
                ' dimension, which covers both header rows.
                Dim xrt As DevExpress.XtraReports.UI.XRTable = Utils.createTable(load.IsActive.Length + 2, 8, columns, table, BorderSide.All, TABLE_FONT, Color.Black, TABLE_BACKCOLOR1, TABLE_BACKCOLOR2, 2, TABLE_HEAD_BACKCOLOR)
                ' Placing the table at s puts it directly below whichever labels were added above.
                xrt.Top = 0 + s : xrt.Left = 0
                b.Controls.Add(xrt)

                report.Bands.Add(b)

                Return report
            Catch ex As Exception
                Return Nothing
            End Try
        End Function


    End Class
End Module
