' Builds DevExpress report chapters, each as an XtraReport assembled through its own
' XtraReportBuilder and returned by getReport(). CloughDX_Basal renders a diagram per wall
' off-screen through FRM_Diagrams, captures it to a bitmap and optionally frames it with an info
' rectangle. footings nests one footing subreport per entry of ModMain.Footings. The seismic table
' reads the stages of each wall side of a design section, and the remaining chapters lay out
' titled text and images taken from getBlock/getImage content keys. Each function catches every
' exception and returns Nothing, so callers must handle a Nothing report.
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraReports.UserDesigner
Imports NORNETO.Reports.Utils
Imports NORNETO.Reports.ReportContent
Imports NORNETO.MOD_DesignSections
Imports correlationControl
Imports NORNETO.Reports

Partial Module Reports

    Partial Public Class SubReport

#Region "DesignCalculations"

        ''' <summary>
        ''' Produces one image per wall of the design section, for the stage indexed by a. Each pass
        ''' adds graphs to a hidden FRM_Diagrams, sizes and repaints it, copies it into bm, whitens
        ''' the edges and appends the image followed by a 24-unit gap.
        ''' </summary>
        Public Shared Function CloughDX_Basal(ByRef templ As ReportTemplate, _
                                              ByVal dsIndex As Integer) As XtraReport

            Try

                Dim ReportBuilder As New XtraReportBuilder()
                Dim s As String = MyProjectFilename

                ' Shortens long project paths for the info rectangle to the first 5 characters,
                ' "..", and the last 60 characters. For example, a 100-character path becomes 5 +
                ' 2 + 60 = 67 characters. Paths of 60 characters or fewer pass through unchanged.
                If s.Length > 60 Then s = MyProjectFilename.Substring(0, 5) & ".." & MyProjectFilename.Substring(s.Length - 60)

                Dim ds As DesignSection = DesignSections(dsIndex)

                ' Same size as the graph set inside the loop, so the capture fills the whole
                ' bitmap. This single bitmap is redrawn on every wall pass.
                Dim bm As New Bitmap(620, 825)

                Dim nXR As XRLabel

                ' Stage index passed to addGraphs and used to pick the stage name shown in the
                ' info rectangle caption.
                Dim a As Integer = 0

                nXR = ReportBuilder.addLine(SECTION_TITLE_LEFT, 600, lstr(2343) & " Clough 1989 semiempirical method.", SECTION_TITLE_FONT)

                nXR.Borders = DevExpress.XtraPrinting.BorderSide.Bottom
                nXR.BorderWidth = 2
                Dim x As FRM_Diagrams

                Dim c As Integer = 0

                ' The form is created and configured but never shown. updateMainPanel and the
                ' initialized/ShowMyMarks flags are set before any graphs are added in the loop.
                x = New FRM_Diagrams(dsIndex)

                x.updateMainPanel(dsIndex)
                x.initialized = True
                x.ShowMyMarks = True

                ' Upper bound, not count: a single wall gives 0 and the loop still runs once, so
                ' there is one pass per wall.
                Dim nGraphsPerStage As Integer = ds.MyWall.GetUpperBound(0)

                For wi As Integer = 0 To nGraphsPerStage

                    x.addGraphs(x.graph, lstr(2300), lstr(2343), 1, dsIndex, a, wi)

                    ' The checkbox is changed while layout is suspended, and layout resumes before
                    ' the control is resized.
                    x.SuspendLayout()
                    x.graph.checkBox1.Checked = True
                    x.ResumeLayout()


                    ' The graph and its inner GraphControl get identical sizes, so the
                    ' DrawToBitmap rectangle matches both the control and bm.
                    x.graph.Width = 620
                    x.graph.Height = 825
                    x.graph.GraphControl.Width = x.graph.Width
                    x.graph.GraphControl.Height = x.graph.Height

                    ' Forces an immediate repaint of the form and the graph control, so the bitmap
                    ' captures the graphs just added rather than the previous drawing.
                    x.Invalidate()
                    x.Refresh()

                    x.graph.GraphControl.Invalidate()
                    x.graph.GraphControl.Refresh()
                    x.graph.GraphControl.Update()

                    x.graph.GraphControl.DrawToBitmap(bm, New Rectangle(0, 0, x.graph.GraphControl.Width, x.graph.GraphControl.Height))

                    Dim g1 As Graphics = Graphics.FromImage(bm)

                    ' Paints white strips over the captured border: 3 pixels at the top and left,
                    ' and from Height-2 (823) and Width-2 (618) to the bottom and right edges.
                    ' Oversized rectangles are clipped to the bitmap.
                    g1.FillRectangle(Brushes.White, 0, 0, x.graph.GraphControl.Width, 3)
                    g1.FillRectangle(Brushes.White, 0, 0, 3, x.graph.GraphControl.Height)

                    g1.FillRectangle(Brushes.White, 0, x.graph.GraphControl.Height - 2, x.graph.GraphControl.Width, x.graph.GraphControl.Height)
                    g1.FillRectangle(Brushes.White, x.graph.GraphControl.Width - 2, 0, x.graph.GraphControl.Width, x.graph.GraphControl.Height)
                    g1.Dispose()

                    If useInfoRectInGraphs = True Then

                        Dim imIR As Bitmap

                        ' With a right wall and more than one wall, pass 0 is captioned left wall
                        ' and pass 1 right wall. Passes with wi of 2 or more add no image on this
                        ' branch. Otherwise every pass is captioned left wall. And evaluates both
                        ' conditions.
                        If ds.UseRightWall = True And ds.MyWall.GetUpperBound(0) > 0 Then

                            If wi = 0 Then

                                imIR = Utils.insertInfoRectangle(bm, _
                                                                 "DS: " & dsIndex & " (left wall)" & vbNewLine & DesignSections(dsIndex).Stages(a).Name, _
                                                                 MODprojectInfo.GeneralInfo.Engineer, MODprojectInfo.GeneralInfo.Company, _
                                                                 Utils.infoRectOwner, Utils.infoRectVersion, s, Date.Now.ToShortDateString, _
                                                                 ReportContent.getImage("StageGraphs", "logo"))
                                ReportBuilder.addImage(0, imIR)

                            End If


                            If wi = 1 Then

                                imIR = Utils.insertInfoRectangle(bm, _
                                                                 "DS: " & dsIndex & " (right wall)" & vbNewLine & DesignSections(dsIndex).Stages(a).Name, _
                                                                 MODprojectInfo.GeneralInfo.Engineer, MODprojectInfo.GeneralInfo.Company, _
                                                                 Utils.infoRectOwner, Utils.infoRectVersion, s, Date.Now.ToShortDateString, _
                                                                 ReportContent.getImage("StageGraphs", "logo"))
                                ReportBuilder.addImage(0, imIR)


                            End If

                        Else

                            imIR = Utils.insertInfoRectangle(bm, _
                                                                 "DS: " & dsIndex & " (left wall)" & vbNewLine & DesignSections(dsIndex).Stages(a).Name, _
                                                                 MODprojectInfo.GeneralInfo.Engineer, MODprojectInfo.GeneralInfo.Company, _
                                                                 Utils.infoRectOwner, Utils.infoRectVersion, s, Date.Now.ToShortDateString, _
                                                                 ReportContent.getImage("StageGraphs", "logo"))
                            ReportBuilder.addImage(0, imIR)


                        End If

                    Else
                        ' Without the info rectangle the raw captured bitmap is added as is.
                        ReportBuilder.addImage(0, bm)
                    End If

                    ReportBuilder.addSpace(24)

                Next

                x.Dispose()

                Return ReportBuilder.getReport()

            Catch ex As Exception
                Return Nothing
            End Try

        End Function

#End Region


#Region "Chapters"

        ''' <summary>
        ''' Builds the subreport for one footing. It contains a title with the caller's index and
        ''' the footing name, two lines of geometry values rounded to 3 decimals with the length
        ''' unit, and a per-stage table.
        ''' </summary>
        Private Shared Function footing(ByRef load As MOD_Footings.Footing, ByVal index As Integer) As XtraReport

            Try

                Dim ReportBuilder As New XtraReportBuilder()
                ReportBuilder.addLine(16, strings.SelectSingleNode("Str269").InnerText & index & ": " & load.Name, TABLE_TITLE_FONT)

                ReportBuilder.addLine(0, "x = " & Math.Round(load.x, 3) & " " & GeneralInfo.UnitL _
                                & ", y = " & Math.Round(load.y, 3) & " " & GeneralInfo.UnitL _
                                & ", " & strings.SelectSingleNode("Str270").InnerText & " Bx = " & Math.Round(load.Bx, 3) & " " & GeneralInfo.UnitL _
                                & " By = " & Math.Round(load.By, 3) & " " & GeneralInfo.UnitL _
                                & ", " & strings.SelectSingleNode("Str271").InnerText & Math.Round(load.T, 3) & " " & GeneralInfo.UnitL _
                                & ", " & strings.SelectSingleNode("Str272").InnerText & Math.Round(load.L, 3) & " " & GeneralInfo.UnitL, SECTION_TEXT_FONT)

                ReportBuilder.addLine(0, strings.SelectSingleNode("Str273").InnerText & "Dx = " & Math.Round(load.Dx, 3) & " " & GeneralInfo.UnitL _
                                & ", Dy = " & Math.Round(load.Dy, 3) & " " & GeneralInfo.UnitL _
                                & ", Dyw = " & Math.Round(load.Dyw, 3) & " " & GeneralInfo.UnitL _
                                & ", nMin = " & load.nMin, SECTION_TEXT_FONT)

                ' Six columns of width 80, one per column of data.
                Dim w() As Integer = New Integer() {80, 80, 80, 80, 80, 80}

                Dim active As String = strings.SelectSingleNode("Str263").InnerText
                Dim notActive As String = strings.SelectSingleNode("Str264").InnerText

                ' Six columns by IsActive.Length + 2 rows: two header rows and one row per stage.
                ' For example, 3 stages give rows 0 to 4.
                Dim data(,) As String = New String(5, load.IsActive.Length + 1) {}

                data(0, 0) = "Stage No"
                data(1, 0) = "Elev."
                data(2, 0) = "Active"
                data(3, 0) = "Treat As"
                data(4, 0) = "Average"
                data(5, 0) = "Load"

                data(0, 1) = ""
                data(1, 1) = "(" & GeneralInfo.UnitL & ")"
                data(2, 1) = active & "/" & notActive
                data(3, 1) = "Point Load"
                data(4, 1) = "Over Y"
                data(5, 1) = "(" & GeneralInfo.UnitWL & ")"

                ' Stage rows start at row 2 below the headers. z, TreatAsPointLoad, AverageLoad
                ' and P are indexed by the same stage index, so each must have at least as many
                ' entries as IsActive.
                For i = 0 To load.IsActive.GetUpperBound(0)

                    data(0, i + 2) = i.ToString
                    data(1, i + 2) = load.z(i)
                    data(2, i + 2) = IIf(load.IsActive(i) = True, active, notActive)
                    ' The point-load flag reuses the active/not-active strings from Str263/Str264
                    ' rather than separate yes/no wording.
                    data(3, i + 2) = IIf(load.TreatAsPointLoad(i) = True, active, notActive)
                    data(4, i + 2) = load.AverageLoad(i)
                    data(5, i + 2) = load.P(i)

                Next

                ReportBuilder.addTable(0, w, data, DevExpress.XtraPrinting.BorderSide.All, SECTION_TEXT_FONT, 2, True)

                Return ReportBuilder.getReport()

            Catch ex As Exception
                Return Nothing
            End Try

        End Function

        ''' <summary>
        ''' Assembles the footings chapter: a bordered title, the intro text, then one nested
        ''' subreport per footing in array order, with each footing's zero-based position passed as
        ''' its displayed index.
        ''' </summary>
        Public Shared Function footings() As XtraReport

            Try

                Dim ReportBuilder As New XtraReportBuilder()

                Dim a() As MOD_Footings.Footing = ModMain.Footings

                Dim nXR As XRLabel

                nXR = ReportBuilder.addLine(SECTION_TITLE_LEFT, 600, getBlock("Footings", "title"), SECTION_TITLE_FONT)
                nXR.Borders = DevExpress.XtraPrinting.BorderSide.Bottom
                nXR.BorderWidth = 2

                ReportBuilder.addSpace(4)

                ReportBuilder.addLines(0, getBlock("Footings", "text"), SECTION_TEXT_FONT)

                ' An empty footing array still yields the title and text. If any footing subreport
                ' fails, that call returns Nothing and is passed straight to addSubreport.
                For i = 0 To a.GetUpperBound(0)

                    ReportBuilder.addSubreport(0, footing(a(i), i))

                Next

                Return ReportBuilder.getReport()

            Catch ex As Exception
                Return Nothing
            End Try

        End Function

        ''' <summary>
        ''' Lays out two titled subsections from the BasicUnits content. Each subsection has text,
        ''' an image, text and an image, in the fixed key order title_1, text_1, image_1, text_2,
        ''' image_2, then title_2, text_3, image_3, text_4, image_4.
        ''' </summary>
        Public Shared Function basicsAndUnits() As XtraReport

            Try

                Dim ReportBuilder As New XtraReportBuilder()

                Dim nXR As XRLabel

                nXR = ReportBuilder.addLine(SECTION_TITLE_LEFT, 600, getBlock("BasicUnits", "title_1"), SECTION_TITLE_FONT)
                nXR.Borders = DevExpress.XtraPrinting.BorderSide.Bottom
                nXR.BorderWidth = 2

                ReportBuilder.addSpace(4)

                ReportBuilder.addLines(0, getBlock("BasicUnits", "text_1"), SECTION_TEXT_FONT)

                ReportBuilder.addImage(0, getImage("BasicUnits", "image_1"))
                ReportBuilder.addLines(0, getBlock("BasicUnits", "text_2"), SECTION_TEXT_FONT)
                ReportBuilder.addImage(0, getImage("BasicUnits", "image_2"))

                ' The second subsection title repeats the same 2-unit bottom-border styling as the
                ' chapter title.
                nXR = ReportBuilder.addLine(SECTION_TITLE_LEFT, 600, getBlock("BasicUnits", "title_2"), SECTION_TITLE_FONT)
                nXR.Borders = DevExpress.XtraPrinting.BorderSide.Bottom
                nXR.BorderWidth = 2

                ReportBuilder.addSpace(4)

                ReportBuilder.addLines(0, getBlock("BasicUnits", "text_3"), SECTION_TEXT_FONT)

                ReportBuilder.addImage(0, getImage("BasicUnits", "image_3"))
                ReportBuilder.addLines(0, getBlock("BasicUnits", "text_4"), SECTION_TEXT_FONT)
                ReportBuilder.addImage(0, getImage("BasicUnits", "image_4"))

                Return ReportBuilder.getReport()

            Catch ex As Exception
                Return Nothing
            End Try

        End Function

        ''' <summary>
        ''' Title and one text block from the Codes content keys, using the same bordered-title
        ''' pattern as the other chapters.
        ''' </summary>
        Public Shared Function codes() As XtraReport

            Try

                Dim ReportBuilder As New XtraReportBuilder()

                Dim nXR As XRLabel

                nXR = ReportBuilder.addLine(SECTION_TITLE_LEFT, 600, getBlock("Codes", "title"), SECTION_TITLE_FONT)
                nXR.Borders = DevExpress.XtraPrinting.BorderSide.Bottom
                nXR.BorderWidth = 2

                ReportBuilder.addSpace(4)

                ReportBuilder.addLines(0, getBlock("Codes", "text"), SECTION_TEXT_FONT)


                Return ReportBuilder.getReport()

            Catch ex As Exception
                Return Nothing
            End Try

        End Function

        ''' <summary>
        ''' Title and one text block from the Scope content keys.
        ''' </summary>
        Public Shared Function scope() As XtraReport

            Try

                Dim ReportBuilder As New XtraReportBuilder()

                Dim nXR As XRLabel

                nXR = ReportBuilder.addLine(SECTION_TITLE_LEFT, 600, getBlock("Scope", "title"), SECTION_TITLE_FONT)
                nXR.Borders = DevExpress.XtraPrinting.BorderSide.Bottom
                nXR.BorderWidth = 2

                ReportBuilder.addSpace(4)

                ReportBuilder.addLines(0, getBlock("Scope", "text"), SECTION_TEXT_FONT)


                Return ReportBuilder.getReport()

            Catch ex As Exception
                Return Nothing
            End Try

        End Function

        ''' <summary>
        ''' Title and one text block from the References content keys.
        ''' </summary>
        Public Shared Function references() As XtraReport

            Try

                Dim ReportBuilder As New XtraReportBuilder()

                Dim nXR As XRLabel

                nXR = ReportBuilder.addLine(SECTION_TITLE_LEFT, 600, getBlock("References", "title"), SECTION_TITLE_FONT)
                nXR.Borders = DevExpress.XtraPrinting.BorderSide.Bottom
                nXR.BorderWidth = 2

                ReportBuilder.addSpace(4)

                ReportBuilder.addLines(0, getBlock("References", "text"), SECTION_TEXT_FONT)


                Return ReportBuilder.getReport()

            Catch ex As Exception
                Return Nothing
            End Try

        End Function

        ''' <summary>
        ''' Starts with a page break so this chapter always begins on a new page, before its title,
        ''' text and image.
        ''' </summary>
        Public Shared Function generalAssumptions() As XtraReport

            Try

                Dim ReportBuilder As New XtraReportBuilder()

                ReportBuilder.addPageBreak()

                Dim nXR As XRLabel

                nXR = ReportBuilder.addLine(SECTION_TITLE_LEFT, 600, getBlock("GeneralAssumptions", "title"), SECTION_TITLE_FONT)
                nXR.Borders = DevExpress.XtraPrinting.BorderSide.Bottom
                nXR.BorderWidth = 2

                ReportBuilder.addSpace(4)

                ReportBuilder.addLines(0, getBlock("GeneralAssumptions", "text"), SECTION_TEXT_FONT)

                ReportBuilder.addImage(0, getImage("GeneralAssumptions", "image"))


                Return ReportBuilder.getReport()

            Catch ex As Exception
                Return Nothing
            End Try

        End Function

        ''' <summary>
        ''' Adds the title, then the main text, then the legend text, all from the DesignParameters
        ''' content keys.
        ''' </summary>
        Public Shared Function designParameters() As XtraReport

            Try

                Dim ReportBuilder As New XtraReportBuilder()

                Dim nXR As XRLabel

                nXR = ReportBuilder.addLine(SECTION_TITLE_LEFT, 600, getBlock("DesignParameters", "title"), SECTION_TITLE_FONT)
                nXR.Borders = DevExpress.XtraPrinting.BorderSide.Bottom
                nXR.BorderWidth = 2

                ReportBuilder.addSpace(4)

                ReportBuilder.addLines(0, getBlock("DesignParameters", "text"), SECTION_TEXT_FONT)

                ReportBuilder.addLines(0, getBlock("DesignParameters", "legend"), SECTION_TEXT_FONT)



                Return ReportBuilder.getReport()

            Catch ex As Exception
                Return Nothing
            End Try

        End Function

        ''' <summary>
        ''' Adds the seismic chapter text, then one stage table for the left wall and, when
        ''' applicable, a second one built from the right-wall stages, and finally the legend once
        ''' after all tables.
        ''' </summary>
        Public Shared Function seismic(ByVal dsIndex As Integer) As XtraReport

            Try

                Dim ReportBuilder As New XtraReportBuilder()

                Dim nXR As XRLabel

                nXR = ReportBuilder.addLine(SECTION_TITLE_LEFT, 600, getBlock("Seismic", "title"), SECTION_TITLE_FONT)
                nXR.Borders = DevExpress.XtraPrinting.BorderSide.Bottom
                nXR.BorderWidth = 2

                ReportBuilder.addSpace(4)

                ReportBuilder.addLines(0, getBlock("Seismic", "text"), SECTION_TEXT_FONT)

                Dim ds As DesignSection = DesignSections(dsIndex)
                Dim wcount As Integer = 0

                ' wcount becomes 1, adding a second table from StagesR, only when UseRightWall is
                ' set and MyWall has at least one entry. Here the test is >= 0, whereas
                ' CloughDX_Basal checks > 0.
                If ds.UseRightWall And ds.MyWall.GetUpperBound(0) >= 0 Then wcount = 1

                For jSide = 0 To wcount
                    Dim stgs() As Stage

                    If jSide = 0 Then
                        stgs = ds.Stages
                    Else
                        stgs = ds.StagesR
                    End If

                    ' Seven column widths: six of 80 and a wider 100 for the building code name.
                    Dim w() As Integer = New Integer() {80, 80, 80, 80, 80, 80, 100}

                    ' Seven columns by stage count + 2 rows: two header rows and one row per
                    ' stage. For example, 4 stages give rows 0 to 5.
                    Dim data(,) As String = New String(6, stgs.GetUpperBound(0) + 2) {}

                    data(0, 0) = "Stage"
                    data(1, 0) = "Seismic g"
                    data(2, 0) = "Method"
                    data(3, 0) = "aX"
                    data(4, 0) = "aY"
                    data(5, 0) = "Beta"
                    data(6, 0) = "Building Code Used"

                    data(0, 1) = "Number"
                    data(1, 1) = "Used"
                    data(2, 1) = "Used"
                    data(3, 1) = "(g)"
                    data(4, 1) = "(g)"
                    data(5, 1) = ""
                    data(6, 1) = "(Name)"

                    For i = 0 To stgs.GetUpperBound(0)
                        data(0, i + 2) = i.ToString
                        If stgs(i).EQ_Use = True Then
                            data(1, i + 2) = "Yes"
                        Else
                            data(1, i + 2) = "No"
                        End If

                        ' EQ_Method values 0 to 3 map to method names. Any other value leaves that
                        ' cell unset.
                        Select Case stgs(i).EQ_Method
                            Case 0
                                data(2, i + 2) = "Semi-rigid wall with B"
                            Case 1
                                data(2, i + 2) = "Richards-Shi 1994"
                            Case 2
                                data(2, i + 2) = "Building Code"
                            Case 3
                                data(2, i + 2) = "User Specified"
                        End Select

                        ' Coefficients are rounded to 4 decimals. For example, 0.123456 appears as
                        ' 0.1235.
                        data(3, i + 2) = Math.Round(stgs(i).EQ_ax, 4).ToString
                        data(4, i + 2) = Math.Round(stgs(i).EQ_ay, 4).ToString
                        data(5, i + 2) = Math.Round(stgs(i).EQ_B, 4).ToString

                        ' A code name is shown only for method 2. EQ_CodeIndex values outside 0 to
                        ' 4 leave the cell unset, and every other method shows N/A.
                        If stgs(i).EQ_Method = 2 Then
                            Select Case stgs(i).EQ_CodeIndex
                                Case 0
                                    data(6, i + 2) = "California"
                                Case 1
                                    data(6, i + 2) = "Massachussetts"
                                Case 2
                                    data(6, i + 2) = "New York City"
                                Case 3
                                    data(6, i + 2) = "IBC 2004"
                                Case 4
                                    data(6, i + 2) = "AASHTO 2004"
                            End Select
                        Else
                            data(6, i + 2) = "N/A"
                        End If

                    Next

                    ReportBuilder.addSpace(4)
                    ' Both wall sides use the same table title lstr(394), so the two tables are
                    ' told apart only by their order.
                    ReportBuilder.addLine(16, lstr(394), TABLE_TITLE_FONT)
                    ReportBuilder.addTable(0, w, data, DevExpress.XtraPrinting.BorderSide.All, SECTION_TEXT_FONT, 2, True)

                Next

                ReportBuilder.addLines(0, getBlock("Seismic", "legend"), SECTION_TEXT_FONT)

                Return ReportBuilder.getReport()

            Catch ex As Exception
                Return Nothing
            End Try

        End Function

#End Region

    End Class

End Module
