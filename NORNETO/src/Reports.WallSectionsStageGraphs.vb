' Builds two report fragments for SubReport with the DevExpress XtraReports builder: a
' wall-section listing and a series of per-stage diagram images. wallSections writes an underlined
' heading and intro text, then one wallSection subreport per wall, and a legend at the end. The
' walls are either every entry of the global WallSections array, or the left wall and optional
' right wall of one design section. stageGraphs walks the included stages of one design section
' and every printable template entry. For each, it fills an FRM_Diagrams form with the curves its
' flags select and captures the graph control into one shared bitmap, which is added as an image,
' then does the same for the right wall when there is one. Both methods read global state
' (WallSections, DesignSections, MyProjectFilename, GeneralInfo, useInfoRectInGraphs) and return
' Nothing instead of throwing when any step fails.
Option Strict Off
Option Explicit On

Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraPrinting
Imports System.Drawing
Imports System.Drawing.Imaging

Partial Module Reports

    Partial Public Class SubReport

        'Drucken der Wandelemente und Gliederung


        Public Shared Function wallSections(Optional ByVal dsIndex As Integer = 0, Optional ByVal sections As Boolean = True) As XtraReport
            ' Any exception here, for example an out-of-range dsIndex on DesignSections, is
            ' swallowed and turned into Nothing, so callers must handle a null report.
            Try

                Dim reportBuilder As New XtraReportBuilder

                ' And binds tighter than Or, so this reads (sections And WallSections IsNot
                ' Nothing) Or Not sections: with sections False the test always passes, with
                ' sections True it passes only when the global WallSections array exists.
                If sections And ModMain.WallSections IsNot Nothing Or Not sections Then

                    ' The heading is 600 wide at SECTION_TITLE_LEFT and gets a 2-wide bottom
                    ' border, the same heading style stageGraphs uses.
                    Dim sectionTitleLine As XRLabel = reportBuilder.addLine(SECTION_TITLE_LEFT, 600, ReportContent.getBlock("WallSections", "title"), SECTION_TITLE_FONT)
                    sectionTitleLine.Borders = BorderSide.Bottom
                    sectionTitleLine.BorderWidth = 2

                    reportBuilder.addSpace(4)

                    reportBuilder.addLines(0, ReportContent.getBlock("WallSections", "text"), SECTION_TEXT_FONT)

                    ' True lists every global wall section; False lists only the walls of design
                    ' section dsIndex, so dsIndex is ignored in the first mode.
                    If sections Then
                        ' Bounds come from GetLowerBound/GetUpperBound, so the loop does not
                        ' assume a zero-based array; each subreport is followed by an 8-unit gap.
                        For i As Integer = ModMain.WallSections.GetLowerBound(0) To ModMain.WallSections.GetUpperBound(0)
                            'wallSection
                            reportBuilder.addSubreport(0, wallSection(ModMain.WallSections(i), nDesignSection, 0, False))
                            reportBuilder.addSpace(8)
                        Next
                    Else
                        'left wall
                        reportBuilder.addSubreport(0, wallSection(DesignSections(dsIndex).MyWall(0), dsIndex, 0, True))

                        ' MyWall(1) is read only when UseRightWall is set; the right wall is
                        ' passed with side argument 1, the left with 0, and the same 8-unit gap
                        ' separates them.
                        If DesignSections(dsIndex).UseRightWall Then
                            reportBuilder.addSpace(8)
                            reportBuilder.addSubreport(0, wallSection(DesignSections(dsIndex).MyWall(1), dsIndex, 1, True))
                        End If
                    End If

                    ' The legend is added once, after all subreports, in both modes.
                    reportBuilder.addLines(0, ReportContent.getBlock("WallSections", "legend"), SECTION_TEXT_FONT)

                Else
                    ' Reached only when sections is True and WallSections is Nothing.
                    Return Nothing
                End If

                Return reportBuilder.getReport

            Catch ex As Exception
                Return Nothing
            End Try

        End Function

        ''' <summary>
        ''' Returns one report holding a title, a text block and, for every included stage and every
        ''' template entry with print set, one image for the left wall plus one for the right wall
        ''' when present. templ supplies the entries and their graph flags; dsIndex selects the
        ''' design section.
        ''' </summary>
        Public Shared Function stageGraphs(ByRef templ As ReportTemplate, ByVal dsIndex As Integer) As XtraReport
            Try

                Dim reportBuilder As New XtraReportBuilder
                ' The project path is shortened for the info rectangle: past 60 characters it
                ' becomes the first 5 characters, "..", and the last 60, e.g. a 100-character path
                ' yields 5 + 2 + 60 = 67 characters.
                Dim sFullFilePath As String = MyProjectFilename
                If sFullFilePath.Length > 60 Then
                    sFullFilePath = (MyProjectFilename.Substring(0, 5) + ".." + MyProjectFilename.Substring((sFullFilePath.Length - 60)))
                End If


                ' myDS supplies stages, walls and wall elements; stage names are read again
                ' through DesignSections(dsIndex), the same object.
                Dim myDS As DesignSection = DesignSections(dsIndex)
                ' One bitmap, 620 x 825, is drawn into for every stage, every template entry and
                ' both walls. Each capture overwrites the pixels of the previous one.
                Dim myPic As New Bitmap(620, 825)

                'Titel
                Dim diagrammTitelLine As XRLabel = reportBuilder.addLine(SECTION_TITLE_LEFT, 600, ReportContent.getBlock("StageGraphs", "title"), SECTION_TITLE_FONT)
                diagrammTitelLine.Borders = BorderSide.Bottom
                diagrammTitelLine.BorderWidth = 2

                'Diagrammbeschreibung drucken
                reportBuilder.addLines(0, ReportContent.getBlock("StageGraphs", "text"), SECTION_TEXT_FONT)

                ' Stages are taken from index 0; a stage adds nothing, not even a heading, unless
                ' IncludeInReport is set.
                For stage_i As Integer = 0 To myDS.Stages.GetUpperBound(0)

                    Dim iWGraphCount As Integer = 0
                    Dim iPileGraphCount As Integer = 0

                    If myDS.Stages(stage_i).IncludeInReport = True Then

                        ' Each entry of the passed template with print set yields one page, or
                        ' two when the right wall is used.
                        For graph_i As Integer = 0 To templ.stageGraphs.GetUpperBound(0)
                            If templ.stageGraphs(graph_i).print = True Then

                                ' A new form is built for every printed template entry, with
                                ' constructor argument -1 here and dsIndex for the right wall. The
                                ' panel is updated for the section and initialized/ShowMyMarks are
                                ' set before any curve is added.
                                Dim diagram As New FRM_Diagrams(-1)

                                diagram.updateMainPanel(dsIndex)
                                diagram.initialized = True
                                diagram.ShowMyMarks = True

                                ' Counts the selected pressure plots (flags 7, 1, 2, 0, 3). When
                                ' more than one is drawn, each pressure block below replaces the
                                ' graph title with the combined pressure title and unit. The count
                                ' is reset per template entry.
                                Dim iGraphCount As Integer = 0
                                If templ.stageGraphs(graph_i).getGraph(7) Then iGraphCount += 1
                                If templ.stageGraphs(graph_i).getGraph(1) Then iGraphCount += 1
                                If templ.stageGraphs(graph_i).getGraph(2) Then iGraphCount += 1
                                If templ.stageGraphs(graph_i).getGraph(0) Then iGraphCount += 1
                                If templ.stageGraphs(graph_i).getGraph(3) Then iGraphCount += 1


                                ' Flags 8, 4, 9, 5 and 6 each add one whole-wall curve with last
                                ' argument 0; the right-wall block below repeats the same flags
                                ' with 1.
                                If templ.stageGraphs(graph_i).getGraph(8) Then
                                    diagram.addGraphs(diagram.graph, lstr(2300), lstr(2352), 1.0, dsIndex, stage_i, 0)
                                End If


                                If templ.stageGraphs(graph_i).getGraph(4) Then
                                    'Extremalwert der Verschiebung (2305) rechter wandteil
                                    diagram.addGraphs(diagram.graph, lstr(2300), lstr(2305), 1.0, dsIndex, stage_i, 0)
                                End If
                                If templ.stageGraphs(graph_i).getGraph(9) Then
                                    diagram.addGraphs(diagram.graph, lstr(2300), lstr(2353), 1.0, dsIndex, stage_i, 0)
                                End If

                                If templ.stageGraphs(graph_i).getGraph(5) Then
                                    'rødialement Verschiebung (2306) rechter Wandteil
                                    diagram.addGraphs(diagram.graph, lstr(2300), lstr(2306), 1.0, dsIndex, stage_i, 0)
                                End If
                                If templ.stageGraphs(graph_i).getGraph(6) Then
                                    'Momente rechter Wandteil
                                    diagram.addGraphs(diagram.graph, lstr(2300), lstr(2320), 1.0, dsIndex, stage_i, 0)
                                End If


                                ' The combined pressure title is rewritten after every selected
                                ' pressure curve, so the final title follows the last add. For
                                ' example, flags 7 and 2 give iGraphCount 2 and the title
                                ' lstr(2060) plus the unit in brackets; a single pressure flag
                                ' leaves the title alone.
                                If templ.stageGraphs(graph_i).getGraph(7) Then
                                    'Wasserdruck
                                    diagram.addGraphs(diagram.graph, lstr(2300), lstr(2314), 1.0, dsIndex, stage_i, 0)
                                    If iGraphCount > 1 Then diagram.graph.GraphTitle = lstr(2060) & " (" & GeneralInfo.UnitS & ")"
                                End If
                                If templ.stageGraphs(graph_i).getGraph(1) Then
                                    'Erddruck
                                    diagram.addGraphs(diagram.graph, lstr(2300), lstr(2311), 1.0, dsIndex, stage_i, 0)
                                    If iGraphCount > 1 Then diagram.graph.GraphTitle = lstr(2060) & " (" & GeneralInfo.UnitS & ")"
                                End If
                                If templ.stageGraphs(graph_i).getGraph(2) Then
                                    'Effektiv Druck
                                    diagram.addGraphs(diagram.graph, lstr(2300), lstr(2313), 1.0, dsIndex, stage_i, 0)
                                    If iGraphCount > 1 Then diagram.graph.GraphTitle = lstr(2060) & " (" & GeneralInfo.UnitS & ")"
                                End If
                                If templ.stageGraphs(graph_i).getGraph(0) Then
                                    'Totral Druck
                                    diagram.addGraphs(diagram.graph, lstr(2300), lstr(2318), 1.0, dsIndex, stage_i, 0)
                                    If iGraphCount > 1 Then diagram.graph.GraphTitle = lstr(2060) & " (" & GeneralInfo.UnitS & ")"
                                End If
                                If templ.stageGraphs(graph_i).getGraph(3) Then
                                    'Passive Druck
                                    diagram.addGraphs(diagram.graph, lstr(2300), lstr(2312), 1.0, dsIndex, stage_i, 0)
                                    If iGraphCount > 1 Then diagram.graph.GraphTitle = lstr(2060) & " (" & GeneralInfo.UnitS & ")"
                                End If


                                ' Per-element curves are drawn only on the left-wall diagram and
                                ' are skipped when WallElements is Nothing.
                                If Not myDS.WallElements Is Nothing Then

                                    'pile (single graphs)
                                    For pile As Integer = 0 To myDS.WallElements.GetUpperBound(0)
                                        ' Only elements active in this stage get curves; flags 4
                                        ' and 5 each add one with lstr(2350) as first text and the
                                        ' element index as last argument.
                                        If myDS.WallElements(pile).IsActive(stage_i) Then
                                            If templ.stageGraphs(graph_i).getGraph(4) Then
                                                'Extremalwert der Verschiebung (2305) rechter wandteil
                                                diagram.addGraphs(diagram.graph, lstr(2350), lstr(2305), 1.0, dsIndex, stage_i, pile)
                                            End If
                                            If templ.stageGraphs(graph_i).getGraph(5) Then
                                                'rødialement Verschiebung (2306) rechter Wandteil
                                                diagram.addGraphs(diagram.graph, lstr(2350), lstr(2306), 1.0, dsIndex, stage_i, pile)
                                            End If
                                        End If
                                    Next
                                End If

                                ' The checkbox is set between SuspendLayout and ResumeLayout so
                                ' the form lays out once after the change; the right-wall block
                                ' sets it without this pair.
                                diagram.SuspendLayout()
                                diagram.graph.checkBox1.Checked = True
                                diagram.ResumeLayout()

                                ' 620 x 825 matches the bitmap, so the capture rectangle below
                                ' covers the whole bitmap and nothing of the control is cut off.
                                diagram.graph.Width = 620
                                diagram.graph.Height = 825


                                diagram.graph.GraphControl.Width = diagram.graph.Width
                                diagram.graph.GraphControl.Height = diagram.graph.Height
                                ' Invalidate, Refresh and Update force the form and control to
                                ' repaint with the new size and curves before the capture, so
                                ' DrawToBitmap does not pick up an older paint.
                                diagram.Invalidate()
                                diagram.Refresh()
                                diagram.graph.GraphControl.Invalidate()
                                diagram.graph.GraphControl.Refresh()
                                diagram.graph.GraphControl.Update()
                                ' The control paints itself into the top-left of myPic at full
                                ' control size.
                                diagram.graph.GraphControl.DrawToBitmap(myPic, New Rectangle(0, 0, diagram.graph.GraphControl.Width, diagram.graph.GraphControl.Height))

                                'ganze Graphik weiß ausfüllen
                                Dim gr As Graphics = Graphics.FromImage(myPic)
                                ' With 620 x 825 the strips cover rows 0-2, columns 0-2, rows from
                                ' 823 and columns from 618. The last two pass full width or height
                                ' as size, so they run past the bitmap and are clipped by it.
                                gr.FillRectangle(Brushes.White, 0, 0, (diagram.graph.GraphControl.Width), 3)   ' oben  (waching bg to white)
                                gr.FillRectangle(Brushes.White, 0, 0, 3, (diagram.graph.GraphControl.Height))   ' links  (waching bg to white)
                                gr.FillRectangle(Brushes.White, 0, (diagram.graph.GraphControl.Height - 2), (diagram.graph.GraphControl.Width), (diagram.graph.GraphControl.Height))
                                gr.FillRectangle(Brushes.White, (diagram.graph.GraphControl.Width - 2), 0, (diagram.graph.GraphControl.Width), (diagram.graph.GraphControl.Height))
                                ' Disposing the Graphics releases its hold on myPic before the
                                ' bitmap is handed to the report.
                                gr.Dispose()

                                ' With useInfoRectInGraphs set, the capture goes through
                                ' Utils.insertInfoRectangle. It receives a label "DS: <index>
                                ' (left wall)" with the stage name on a second line, engineer,
                                ' company, owner, version, the shortened path, today's short date
                                ' and the logo image.
                                If useInfoRectInGraphs Then
                                    If myDS.UseRightWall And myDS.MyWall.GetUpperBound(0) > 0 Then
                                        reportBuilder.addImage(0, Utils.insertInfoRectangle(myPic, "DS: " & dsIndex & " (left wall)" &
                                                                vbNewLine & DesignSections(dsIndex).Stages(stage_i).Name, GeneralInfo.Engineer, GeneralInfo.Company, Utils.infoRectOwner(), Utils.infoRectVersion(), sFullFilePath, DateTime.Now.ToShortDateString, ReportContent.getImage("StageGraphs", "logo")))
                                    Else
                                        reportBuilder.addImage(0, Utils.insertInfoRectangle(myPic, "DS: " & dsIndex & " (left wall)" &
                                                                    vbNewLine & DesignSections(dsIndex).Stages(stage_i).Name, GeneralInfo.Engineer, GeneralInfo.Company, Utils.infoRectOwner(), Utils.infoRectVersion(), sFullFilePath, DateTime.Now.ToShortDateString, ReportContent.getImage("StageGraphs", "logo")))
                                    End If
                                Else
                                    ' Without the info rectangle, the bitmap itself is added.
                                    Call reportBuilder.addImage(0, myPic)
                                End If

                                ' SECTION_TITLE_LEFT is reused here as the height of the gap after
                                ' each image.
                                reportBuilder.addSpace(SECTION_TITLE_LEFT)

                                ' A right-wall page needs UseRightWall and at least two MyWall
                                ' entries. And evaluates both sides, so a null MyWall throws even
                                ' when UseRightWall is False, and the catch then returns Nothing
                                ' for the whole report.
                                If myDS.UseRightWall And myDS.MyWall.GetUpperBound(0) > 0 Then

                                    ' The left-wall form is disposed and replaced by a fresh one,
                                    ' so no left-wall curves carry over into the right-wall
                                    ' diagram.
                                    diagram.Dispose()
                                    diagram = New FRM_Diagrams(dsIndex)
                                    diagram.updateMainPanel(dsIndex)
                                    diagram.initialized = True
                                    diagram.ShowMyMarks = True

                                    ' The same whole-wall and pressure flags as the left wall,
                                    ' with last argument 1; per-element curves are not added here.
                                    If templ.stageGraphs(graph_i).getGraph(8) Then
                                        diagram.addGraphs(diagram.graph, lstr(2300), lstr(2352), 1.0, dsIndex, stage_i, 1)
                                    End If

                                    If templ.stageGraphs(graph_i).getGraph(4) Then
                                        'Extremalwert der Verschiebung (2305) rechter wandteil
                                        diagram.addGraphs(diagram.graph, lstr(2300), lstr(2305), 1.0, dsIndex, stage_i, 1)
                                    End If
                                    If templ.stageGraphs(graph_i).getGraph(9) Then
                                        diagram.addGraphs(diagram.graph, lstr(2300), lstr(2353), 1.0, dsIndex, stage_i, 1)
                                    End If

                                    If templ.stageGraphs(graph_i).getGraph(5) Then
                                        'rødialement Verschiebung (2306) rechter Wandteil
                                        diagram.addGraphs(diagram.graph, lstr(2300), lstr(2306), 1.0, dsIndex, stage_i, 1)
                                    End If
                                    If templ.stageGraphs(graph_i).getGraph(6) Then
                                        'Momente rechter Wandteil
                                        diagram.addGraphs(diagram.graph, lstr(2300), lstr(2320), 1.0, dsIndex, stage_i, 1)
                                    End If

                                    If templ.stageGraphs(graph_i).getGraph(7) Then
                                        'Wasserdruck
                                        diagram.addGraphs(diagram.graph, lstr(2300), lstr(2314), 1.0, dsIndex, stage_i, 1)
                                        If iGraphCount > 1 Then diagram.graph.GraphTitle = lstr(2060) & " (" & GeneralInfo.UnitS & ")"
                                    End If
                                    If templ.stageGraphs(graph_i).getGraph(1) Then
                                        'Erddruck
                                        diagram.addGraphs(diagram.graph, lstr(2300), lstr(2311), 1.0, dsIndex, stage_i, 1)
                                        If iGraphCount > 1 Then diagram.graph.GraphTitle = lstr(2060) & " (" & GeneralInfo.UnitS & ")"
                                    End If
                                    If templ.stageGraphs(graph_i).getGraph(2) Then
                                        'Effektiv Druck
                                        diagram.addGraphs(diagram.graph, lstr(2300), lstr(2313), 1.0, dsIndex, stage_i, 1)
                                        If iGraphCount > 1 Then diagram.graph.GraphTitle = lstr(2060) & " (" & GeneralInfo.UnitS & ")"
                                    End If
                                    If templ.stageGraphs(graph_i).getGraph(0) Then
                                        'Totral Druck
                                        diagram.addGraphs(diagram.graph, lstr(2300), lstr(2318), 1.0, dsIndex, stage_i, 1)
                                        If iGraphCount > 1 Then diagram.graph.GraphTitle = lstr(2060) & " (" & GeneralInfo.UnitS & ")"
                                    End If
                                    If templ.stageGraphs(graph_i).getGraph(3) Then
                                        'Passive Druck
                                        diagram.addGraphs(diagram.graph, lstr(2300), lstr(2312), 1.0, dsIndex, stage_i, 1)
                                        If iGraphCount > 1 Then diagram.graph.GraphTitle = lstr(2060) & " (" & GeneralInfo.UnitS & ")"
                                    End If

                                    ' Same sizing, repaint and capture sequence as the left wall,
                                    ' writing into the same bitmap.
                                    diagram.graph.checkBox1.Checked = True
                                    diagram.graph.Width = 620
                                    diagram.graph.Height = 825

                                    diagram.graph.GraphControl.Width = diagram.graph.Width
                                    diagram.graph.GraphControl.Height = diagram.graph.Height
                                    diagram.Invalidate()
                                    diagram.Refresh()
                                    diagram.graph.GraphControl.Invalidate()
                                    diagram.graph.GraphControl.Refresh()
                                    diagram.graph.GraphControl.Update()
                                    diagram.graph.GraphControl.DrawToBitmap(myPic, New Rectangle(0, 0, diagram.graph.GraphControl.Width, diagram.graph.GraphControl.Height))

                                    'ganze Graphik weiß ausfüllen
                                    gr = Graphics.FromImage(myPic)
                                    gr.FillRectangle(Brushes.White, 0, 0, (diagram.graph.GraphControl.Width), 3)   ' oben  (waching bg to white)
                                    gr.FillRectangle(Brushes.White, 0, 0, 3, (diagram.graph.GraphControl.Height))   ' links  (waching bg to white)
                                    gr.FillRectangle(Brushes.White, 0, (diagram.graph.GraphControl.Height - 2), (diagram.graph.GraphControl.Width), (diagram.graph.GraphControl.Height))
                                    gr.FillRectangle(Brushes.White, (diagram.graph.GraphControl.Width - 2), 0, (diagram.graph.GraphControl.Width), (diagram.graph.GraphControl.Height))
                                    gr.Dispose()

                                    ' Same info-rectangle arguments as for the left wall, but
                                    ' labelled right wall.
                                    If useInfoRectInGraphs Then
                                        reportBuilder.addImage(0, Utils.insertInfoRectangle(myPic, "DS: " & dsIndex & " (right wall)" & vbNewLine & DesignSections(dsIndex).Stages(stage_i).Name, GeneralInfo.Engineer, GeneralInfo.Company, Utils.infoRectOwner(), Utils.infoRectVersion(), sFullFilePath, DateTime.Now.ToShortDateString, ReportContent.getImage("StageGraphs", "logo")))
                                    Else
                                        reportBuilder.addImage(0, myPic)
                                    End If

                                    reportBuilder.addSpace(SECTION_TITLE_LEFT)

                                End If
                                ' Disposes whichever form is current: the left-wall form, or its
                                ' right-wall replacement.
                                diagram.Dispose()

                            End If
                        Next

                    End If


                Next

                ' If no stage is included or no template entry is printable, the report holds only
                ' the title and text.
                Return reportBuilder.getReport

            Catch ex As Exception
                ' A failure at any stage, entry or wall discards everything built so far and
                ' yields Nothing.
                Return Nothing
            End Try
        End Function

    End Class

End Module
