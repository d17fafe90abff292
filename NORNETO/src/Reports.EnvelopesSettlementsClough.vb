' Builds three DevExpress sub-reports for the design section at dsIndex: envelope charts, one
' settlement chart per reported stage, and one chart per wall under a Clough title. Each method
' starts an XtraReportBuilder and adds a bordered title label. It then has FRM_Diagrams forms draw
' their graphs, forces the graph control to 620 by 825 pixels, repaints it, and copies it into a
' bitmap with DrawToBitmap. After whitening the bitmap's edges it appends it to the report, framed
' by Utils.insertInfoRectangle with project details when the global useInfoRectInGraphs is True.
' The capture comes last so the bitmap shows the graphs and size just set, and any exception makes
' a method return Nothing instead of a report.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports ZedGraph
Imports DevExpress.XtraPrinting

Partial Module Reports
    Partial Public Class SubReport

        ''' <summary>
        ''' Adds three passes (TabPageIndex 0 to 2), each giving a left-wall chart and, when the
        ''' section has a right wall, a second chart built on a fresh form.
        ''' </summary>
        Public Shared Function EnvelopeGraphs(ByRef templ As ReportTemplate, ByVal dsIndex As Integer) As DevExpress.XtraReports.UI.XtraReport
            Try

                Dim xr As New XtraReportBuilder
                ' Long project names are cut for the caption: a 100-character name becomes its
                ' first 5 characters, "..", then its last 60, giving 67 characters.
                Dim sProjectFilename As String = MyProjectFilename
                If sProjectFilename.Length > 60 Then
                    sProjectFilename = MyProjectFilename.Substring(0, 5) + ".." + MyProjectFilename.Substring(sProjectFilename.Length - 60)
                End If

                Dim DS As MOD_DesignSections.DesignSection = DesignSections(dsIndex)

                ' One bitmap is shared by every chart in this method, and each capture draws over
                ' it. It is 825 pixels high, the same as the graph control.
                Dim bmp As New Bitmap(620, 825)

                Dim tbtext As DevExpress.XtraReports.UI.XRLabel

                'Envelope of results
                tbtext = xr.addLine(SECTION_TITLE_LEFT, 600, "Envelope of results", SECTION_TITLE_FONT)
                tbtext.Borders = BorderSide.Bottom
                tbtext.BorderWidth = 2
                xr.addSpace(5)

                'Review envelope of results:
                xr.addLines(0, ReportContent.getBlock("StageGraphs", "text"), SECTION_TEXT_FONT)

                ' stageIndex is never changed in this method, so every IsActive call below
                ' receives the same value, -1.
                Dim stageIndex As Integer = -1
                For TabPageIndex As Integer = 0 To 2
                    Dim FRM As New FRM_Diagrams(dsIndex)
                    FRM.updateMainPanel(dsIndex)
                    FRM.initialized = True
                    FRM.ShowMyMarks = True
                    ' TabPageIndex selects the second label: 0 uses lstr(2308), 1 uses lstr(2309)
                    ' and 2 uses lstr(2320). The last argument is 0 here and 1 in the right-wall
                    ' block below.
                    If TabPageIndex = 0 Then FRM.addGraphsEnvelopeOnly(FRM.graph, lstr(2300), lstr(2308), 1, dsIndex, 0)
                    If TabPageIndex = 1 Then FRM.addGraphsEnvelopeOnly(FRM.graph, lstr(2300), lstr(2309), 1, dsIndex, 0)
                    If TabPageIndex = 2 Then FRM.addGraphsEnvelopeOnly(FRM.graph, lstr(2300), lstr(2320), 1, dsIndex, 0)
                    If Not DS.WallElements Is Nothing Then
                        For index As Integer = 0 To DS.WallElements.GetUpperBound(0)
                            ' Each active wall element adds one more set of graphs to the same
                            ' graph control, passing the element's index as the last argument.
                            ' Only passes 0 and 1 do this, so pass 2 gets no element graphs even
                            ' when elements are active.
                            If DS.WallElements(index).IsActive(stageIndex) = True Then

                                If TabPageIndex = 0 Then FRM.addGraphsEnvelopeOnly(FRM.graph, lstr(2350), lstr(2308), 1, dsIndex, index)
                                If TabPageIndex = 1 Then FRM.addGraphsEnvelopeOnly(FRM.graph, lstr(2350), lstr(2309), 1, dsIndex, index)
                            End If
                        Next
                    End If

                    FRM.SuspendLayout()
                    FRM.graph.checkBox1.Checked = True
                    FRM.ResumeLayout()
                    ' The graph control is sized to match bmp exactly, so the DrawToBitmap
                    ' rectangle below fills the whole bitmap and leaves no stale pixels from an
                    ' earlier capture.
                    FRM.graph.Width = 620
                    FRM.graph.Height = 825
                    FRM.graph.GraphControl.Width = FRM.graph.Width
                    FRM.graph.GraphControl.Height = FRM.graph.Height

                    ' Refresh invalidates and then repaints synchronously, and Update flushes any
                    ' pending paint, so the control shows the new graphs and size before
                    ' DrawToBitmap copies it.
                    FRM.Invalidate()
                    FRM.Refresh()
                    FRM.graph.GraphControl.Invalidate()
                    FRM.graph.GraphControl.Refresh()
                    FRM.graph.GraphControl.Update()

                    FRM.graph.GraphControl.DrawToBitmap(bmp, New Rectangle(0, 0, FRM.graph.GraphControl.Width, FRM.graph.GraphControl.Height))

                    Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bmp)
                    ' The four fills whiten the edges: rows 0 to 2 across the top, columns 0 to 2
                    ' down the left, and from y = 823 and x = 618 at the bottom and right. Parts
                    ' of those rectangles that run past the 620 by 825 bitmap are clipped.
                    g.FillRectangle(Drawing.Brushes.White, 0, 0, FRM.graph.GraphControl.Width, 3)
                    g.FillRectangle(Drawing.Brushes.White, 0, 0, 3, FRM.graph.GraphControl.Height)
                    g.FillRectangle(Drawing.Brushes.White, 0, FRM.graph.GraphControl.Height - 2, FRM.graph.GraphControl.Width, FRM.graph.GraphControl.Height)
                    g.FillRectangle(Drawing.Brushes.White, FRM.graph.GraphControl.Width - 2, 0, FRM.graph.GraphControl.Width, FRM.graph.GraphControl.Height)
                    g.Dispose()

                    ' Both inner branches pass the same "(left wall)" caption, so the first chart
                    ' of each pass carries that caption whether or not a right wall exists.
                    If useInfoRectInGraphs = True Then
                        If DS.UseRightWall = True And DS.MyWall.GetUpperBound(0) > 0 Then
                            xr.addImage(0, Utils.insertInfoRectangle(bmp,
                                                                "DS: " & CStr(dsIndex) & " (left wall)" & vbNewLine & "Envelope of results",
                                    MODprojectInfo.GeneralInfo.Engineer,
                                    MODprojectInfo.GeneralInfo.Company,
                                    Utils.infoRectOwner(),
                                    Utils.infoRectVersion(),
                                    sProjectFilename,
                                    System.DateTime.Now.ToShortDateString,
                                    ReportContent.getImage("StageGraphs", "logo")))
                        Else
                            xr.addImage(0, Utils.insertInfoRectangle(bmp,
                                                                "DS: " & CStr(dsIndex) & " (left wall)" & vbNewLine & "Envelope of results",
                                    MODprojectInfo.GeneralInfo.Engineer,
                                    MODprojectInfo.GeneralInfo.Company,
                                    Utils.infoRectOwner(),
                                    Utils.infoRectVersion(),
                                    sProjectFilename,
                                    System.DateTime.Now.ToShortDateString,
                                    ReportContent.getImage("StageGraphs", "logo")))
                        End If
                    Else
                        ' Without info rectangles, the raw capture is added with no caption.
                        xr.addImage(0, bmp)
                    End If

                    ' A gap of 2 follows the first chart of each pass, before the optional
                    ' right-wall chart.
                    xr.addSpace(2)
                    ' A right-wall chart needs UseRightWall to be True and MyWall to hold at least
                    ' two entries (upper bound above 0). VB's And evaluates both sides, so MyWall
                    ' must exist even when UseRightWall is False, or the call throws and the
                    ' method returns Nothing.
                    If DS.UseRightWall = True And DS.MyWall.GetUpperBound(0) > 0 Then
                        ' The left-wall form is disposed and a new one is built with last argument
                        ' 1. No wall-element graphs are added to this chart, and its caption says
                        ' "(right wall)".
                        FRM.Dispose()
                        FRM = New FRM_Diagrams(dsIndex)
                        FRM.updateMainPanel(dsIndex)
                        FRM.initialized = True
                        FRM.ShowMyMarks = True
                        If TabPageIndex = 0 Then FRM.addGraphsEnvelopeOnly(FRM.graph, lstr(2300), lstr(2308), 1, dsIndex, 1)
                        If TabPageIndex = 1 Then FRM.addGraphsEnvelopeOnly(FRM.graph, lstr(2300), lstr(2309), 1, dsIndex, 1)
                        If TabPageIndex = 2 Then FRM.addGraphsEnvelopeOnly(FRM.graph, lstr(2300), lstr(2320), 1, dsIndex, 1)

                        FRM.graph.checkBox1.Checked = True
                        FRM.graph.Width = 620
                        FRM.graph.Height = 825
                        FRM.graph.GraphControl.Width = FRM.graph.Width
                        FRM.graph.GraphControl.Height = FRM.graph.Height

                        FRM.Invalidate()
                        FRM.Refresh()
                        FRM.graph.GraphControl.Invalidate()
                        FRM.graph.GraphControl.Refresh()
                        FRM.graph.GraphControl.Update()

                        ' This capture draws over the left-wall image in bmp, and the same white
                        ' edge fills follow.
                        FRM.graph.GraphControl.DrawToBitmap(bmp, New Rectangle(0, 0, FRM.graph.GraphControl.Width, FRM.graph.GraphControl.Height))

                        Dim g2 As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bmp)
                        g2.FillRectangle(Drawing.Brushes.White, 0, 0, FRM.graph.GraphControl.Width, 3)
                        g2.FillRectangle(Drawing.Brushes.White, 0, 0, 3, FRM.graph.GraphControl.Height)
                        g2.FillRectangle(Drawing.Brushes.White, 0, FRM.graph.GraphControl.Height - 2, FRM.graph.GraphControl.Width, FRM.graph.GraphControl.Height)
                        g2.FillRectangle(Drawing.Brushes.White, FRM.graph.GraphControl.Width - 2, 0, FRM.graph.GraphControl.Width, FRM.graph.GraphControl.Height)
                        g2.Dispose()

                        If useInfoRectInGraphs = True Then
                            xr.addImage(0, Utils.insertInfoRectangle(bmp,
                                                                "DS: " & CStr(dsIndex) & " (right wall)" & vbNewLine & "Envelope of results",
                                    MODprojectInfo.GeneralInfo.Engineer,
                                    MODprojectInfo.GeneralInfo.Company,
                                    Utils.infoRectOwner(),
                                    Utils.infoRectVersion(),
                                    sProjectFilename,
                                    System.DateTime.Now.ToShortDateString,
                                    ReportContent.getImage("StageGraphs", "logo")))
                        Else
                            xr.addImage(0, bmp)
                        End If


                    End If
                    ' One form is disposed per pass, so each pass builds its graphs on a new
                    ' FRM_Diagrams.
                    FRM.Dispose()
                Next

                Return xr.getReport
            Catch ex As Exception
                ' Any failure discards the partly built report, and callers get Nothing.
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Adds one settlement chart for each stage whose IncludeInReport is set, in stage order,
        ''' all for wall 0. With no included stages the report holds only the title, and a Nothing
        ''' Stages array throws, which returns Nothing.
        ''' </summary>
        Public Shared Function surfaceSettlements(ByRef templ As ReportTemplate, ByVal dsIndex As Integer) As DevExpress.XtraReports.UI.XtraReport
            Try

                Dim xr As New XtraReportBuilder
                Dim sProjectFilename As String = MyProjectFilename
                If sProjectFilename.Length > 60 Then
                    sProjectFilename = MyProjectFilename.Substring(0, 5) + ".." + MyProjectFilename.Substring(sProjectFilename.Length - 60)
                End If

                Dim DS As MOD_DesignSections.DesignSection = DesignSections(dsIndex)

                Dim bmp As New Bitmap(620, 825)

                Dim tbtext As DevExpress.XtraReports.UI.XRLabel

                tbtext = xr.addLine(SECTION_TITLE_LEFT, 600, lstr(2322), SECTION_TITLE_FONT)
                tbtext.Borders = BorderSide.Bottom
                tbtext.BorderWidth = 2


                For stageIndex As Integer = 0 To DS.Stages.GetUpperBound(0)
                    If DS.Stages(stageIndex).IncludeInReport Then
                        ' Each included stage gets its own form, which is disposed at the end of
                        ' the iteration.
                        Dim FRM As New FRM_Diagrams(dsIndex)
                        FRM.updateMainPanel(dsIndex)
                        FRM.initialized = True
                        FRM.ShowMyMarks = True
                        ' The loop's stageIndex picks the stage to plot, and the last argument 0
                        ' keeps every chart on wall 0. No right-wall chart is made here.
                        FRM.addGraphs(FRM.graph, lstr(2300), lstr(2322), 1, dsIndex, stageIndex, 0)
                        FRM.SuspendLayout()
                        FRM.graph.checkBox1.Checked = True
                        FRM.ResumeLayout()
                        FRM.graph.Width = 620
                        FRM.graph.Height = 825
                        FRM.graph.GraphControl.Width = FRM.graph.Width
                        FRM.graph.GraphControl.Height = FRM.graph.Height

                        FRM.Invalidate()
                        FRM.Refresh()
                        FRM.graph.GraphControl.Invalidate()
                        FRM.graph.GraphControl.Refresh()
                        FRM.graph.GraphControl.Update()

                        ' Each stage's capture draws over the bitmap shared across the loop.
                        FRM.graph.GraphControl.DrawToBitmap(bmp, New Rectangle(0, 0, FRM.graph.GraphControl.Width, FRM.graph.GraphControl.Height))

                        Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bmp)
                        g.FillRectangle(Drawing.Brushes.White, 0, 0, FRM.graph.GraphControl.Width, 3)
                        g.FillRectangle(Drawing.Brushes.White, 0, 0, 3, FRM.graph.GraphControl.Height)
                        g.FillRectangle(Drawing.Brushes.White, 0, FRM.graph.GraphControl.Height - 2, FRM.graph.GraphControl.Width, FRM.graph.GraphControl.Height)
                        g.FillRectangle(Drawing.Brushes.White, FRM.graph.GraphControl.Width - 2, 0, FRM.graph.GraphControl.Width, FRM.graph.GraphControl.Height)
                        g.Dispose()

                        If useInfoRectInGraphs = True Then
                            ' Both branches build the same "(left wall)" caption with the current
                            ' stage's name.
                            If DS.UseRightWall = True And DS.MyWall.GetUpperBound(0) > 0 Then
                                xr.addImage(0, Utils.insertInfoRectangle(bmp,
                                                                    "DS: " & CStr(dsIndex) & " (left wall)" & vbNewLine & ModMain.DesignSections(dsIndex).Stages(stageIndex).Name,
                                        MODprojectInfo.GeneralInfo.Engineer,
                                        MODprojectInfo.GeneralInfo.Company,
                                        Utils.infoRectOwner(),
                                        Utils.infoRectVersion(),
                                        sProjectFilename,
                                        System.DateTime.Now.ToShortDateString,
                                        ReportContent.getImage("StageGraphs", "logo")))
                            Else
                                xr.addImage(0, Utils.insertInfoRectangle(bmp,
                                                                    "DS: " & CStr(dsIndex) & " (left wall)" & vbNewLine & ModMain.DesignSections(dsIndex).Stages(stageIndex).Name,
                                        MODprojectInfo.GeneralInfo.Engineer,
                                        MODprojectInfo.GeneralInfo.Company,
                                        Utils.infoRectOwner(),
                                        Utils.infoRectVersion(),
                                        sProjectFilename,
                                        System.DateTime.Now.ToShortDateString,
                                        ReportContent.getImage("StageGraphs", "logo")))
                            End If
                        Else
                            xr.addImage(0, bmp)
                        End If
                        ' The gap after each chart uses the SECTION_TITLE_LEFT value as its size.
                        xr.addSpace(SECTION_TITLE_LEFT)
                        FRM.Dispose()
                    End If
                Next

                Return xr.getReport
            Catch ex As Exception
                ' Any exception, including a bad dsIndex or missing stages, yields Nothing rather
                ' than a partial report.
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Adds one chart per entry of DS.MyWall, always for the first stage, using a single form
        ''' for every wall.
        ''' </summary>
        Public Shared Function CloughDXH_Basal(ByRef templ As ReportTemplate, ByVal dsIndex As Integer) As DevExpress.XtraReports.UI.XtraReport
            Try

                Dim xr As New XtraReportBuilder
                Dim sProjectFilename As String = MyProjectFilename
                If sProjectFilename.Length > 60 Then
                    sProjectFilename = MyProjectFilename.Substring(0, 5) + ".." + MyProjectFilename.Substring(sProjectFilename.Length - 60)
                End If

                Dim DS As MOD_DesignSections.DesignSection = DesignSections(dsIndex)

                Dim bmp As New Bitmap(620, 825)

                Dim tbtext As DevExpress.XtraReports.UI.XRLabel

                tbtext = xr.addLine(SECTION_TITLE_LEFT, 600, lstr(2342) & " Clough 1989 semiempirical method", SECTION_TITLE_FONT)
                tbtext.Borders = BorderSide.Bottom
                tbtext.BorderWidth = 2

                ' A single form serves all walls, so each addGraphs call in the loop works on the
                ' same graph control.
                Dim FRM As New FRM_Diagrams(dsIndex)
                FRM.updateMainPanel(dsIndex)
                FRM.initialized = True
                FRM.ShowMyMarks = True
                ' i stays 0, so every chart plots stage 0. The two-wall captions also read
                ' Stages(0).Name, which requires the section to have at least one stage.
                Dim i As Integer = 0
                ' Runs once per wall, from 0 to MyWall's upper bound. A Nothing MyWall throws, and
                ' the Catch returns Nothing.
                For iW As Integer = 0 To DS.MyWall.GetUpperBound(0)
                    FRM.addGraphs(FRM.graph, lstr(2300), lstr(2342), 1, dsIndex, i, iW)
                    FRM.SuspendLayout()
                    FRM.graph.checkBox1.Checked = True
                    FRM.ResumeLayout()
                    FRM.graph.Width = 620
                    FRM.graph.Height = 825
                    FRM.graph.GraphControl.Width = FRM.graph.Width
                    FRM.graph.GraphControl.Height = FRM.graph.Height

                    FRM.Invalidate()
                    FRM.Refresh()
                    FRM.graph.GraphControl.Invalidate()
                    FRM.graph.GraphControl.Refresh()
                    FRM.graph.GraphControl.Update()

                    FRM.graph.GraphControl.DrawToBitmap(bmp, New Rectangle(0, 0, FRM.graph.GraphControl.Width, FRM.graph.GraphControl.Height))

                    Dim g As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bmp)
                    g.FillRectangle(Drawing.Brushes.White, 0, 0, FRM.graph.GraphControl.Width, 3)
                    g.FillRectangle(Drawing.Brushes.White, 0, 0, 3, FRM.graph.GraphControl.Height)
                    g.FillRectangle(Drawing.Brushes.White, 0, FRM.graph.GraphControl.Height - 2, FRM.graph.GraphControl.Width, FRM.graph.GraphControl.Height)
                    g.FillRectangle(Drawing.Brushes.White, FRM.graph.GraphControl.Width - 2, 0, FRM.graph.GraphControl.Width, FRM.graph.GraphControl.Height)
                    g.Dispose()

                    If useInfoRectInGraphs = True Then
                        ' In the two-wall case the caption follows the wall index. An index above
                        ' 1 matches neither inner If, so with info rectangles on, such a wall is
                        ' captured but not added to the report.
                        If DS.UseRightWall = True And DS.MyWall.GetUpperBound(0) > 0 Then
                            If iW = 0 Then
                                xr.addImage(0, Utils.insertInfoRectangle(bmp,
                                                                "DS: " & CStr(dsIndex) & " (left wall)" & vbNewLine & ModMain.DesignSections(dsIndex).Stages(i).Name,
                                    MODprojectInfo.GeneralInfo.Engineer,
                                    MODprojectInfo.GeneralInfo.Company,
                                    Utils.infoRectOwner(),
                                    Utils.infoRectVersion(),
                                    sProjectFilename,
                                    System.DateTime.Now.ToShortDateString,
                                    ReportContent.getImage("StageGraphs", "logo")))
                            End If
                            If iW = 1 Then
                                xr.addImage(0, Utils.insertInfoRectangle(bmp,
                                                                "DS: " & CStr(dsIndex) & " (right wall)" & vbNewLine & ModMain.DesignSections(dsIndex).Stages(i).Name,
                                    MODprojectInfo.GeneralInfo.Engineer,
                                    MODprojectInfo.GeneralInfo.Company,
                                    Utils.infoRectOwner(),
                                    Utils.infoRectVersion(),
                                    sProjectFilename,
                                    System.DateTime.Now.ToShortDateString,
                                    ReportContent.getImage("StageGraphs", "logo")))
                            End If
                        Else
                            ' If the right wall is off or there is only one wall, every chart gets
                            ' the same "(left wall)" caption without a stage name.
                            xr.addImage(0, Utils.insertInfoRectangle(bmp,
                                                            "DS: " & CStr(dsIndex) & " (left wall)",
                                MODprojectInfo.GeneralInfo.Engineer,
                                MODprojectInfo.GeneralInfo.Company,
                                Utils.infoRectOwner(),
                                Utils.infoRectVersion(),
                                sProjectFilename,
                                System.DateTime.Now.ToShortDateString,
                                ReportContent.getImage("StageGraphs", "logo")))
                        End If
                    Else
                        ' Without info rectangles, every wall's capture is added, whatever its
                        ' index.
                        xr.addImage(0, bmp)
                    End If
                    xr.addSpace(SECTION_TITLE_LEFT)
                Next
                ' The shared form is disposed only after all walls are captured.
                FRM.Dispose()
                Return xr.getReport
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

    End Class


End Module
