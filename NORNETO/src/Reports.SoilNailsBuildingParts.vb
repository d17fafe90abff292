' Builds DevExpress subreports for one design section's soil nails and for single building parts
' (floors, walls, columns). Each is a separate XtraReport assembled line by line through an
' XtraReportBuilder. The soil nail text report walks every nail and writes its geometry, tieback
' data and a result table. The graph report renders one force envelope graph per active nail per
' eligible stage into a bitmap and adds it as an image. The floor and column builders add a
' per-stage table with a heading row and a unit row, and every function returns Nothing instead of
' a report when any exception occurs.
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraPrinting.BrickExporters
Imports DevExpress.Utils.Drawing
Imports DevExpress.Utils


Partial Module Reports

    Partial Class SubReport

        ''' <summary>
        ''' Writes a text subreport for the design section at dsIndex in DesignSections: a ruled
        ''' title, the section name, then for each soil nail its position, angle, free and fixed
        ''' lengths, tieback type, fixing diameter, strands and a result table. When the section has
        ''' no soil nails, a single message line is written instead. Any exception, such as a
        ''' failing index lookup, makes the whole function return Nothing rather than a partial
        ''' report.
        ''' </summary>
        Public Shared Function SoilNaildetailResultsOneNail(ByRef templ As ReportTemplate, ByVal dsIndex As Integer) As DevExpress.XtraReports.UI.XtraReport

            Dim reportBuilder As New XtraReportBuilder
            Dim line As String
            Dim ds As DesignSection
            Dim S0, S1, S2, j As Integer
            Dim unit_ As String
            Dim lineLabel As XRLabel
            Try
                ds = DesignSections(dsIndex)
                S0 = 0
                S1 = ds.Stages.GetUpperBound(0)
                If ds.UseRightWall And ds.MyWall.GetUpperBound(0) >= 0 Then S0 = 1
                S2 = CType(IIf(templ.detailResults.useStep, templ.detailResults.steps, 1), Integer)
                unit_ = " " + ds.ProjectInfo.UnitL
                '============ print Soil nails ===============================
                lineLabel = reportBuilder.addLine(SECTION_TITLE_LEFT, 600, ReportContent.getBlock("SoilNails", "title"), SECTION_TITLE_FONT)
                ' The label is widened to 600 and given a 2-unit bottom border so the title reads
                ' as a rule across the page.
                lineLabel.Width = 600
                lineLabel.Borders = BorderSide.Bottom
                lineLabel.BorderWidth = 2
                reportBuilder.addSpace(4)
                line = lstr(&HC23S) + ds.Name
                reportBuilder.addLines(SECTION_TITLE_LEFT, line, SECTION_TITLE_FONT)
                If ds.SoilNails Is Nothing Then
                    line = lstr(&HC24S)
                    reportBuilder.addLines(SECTION_TITLE_LEFT, line, SECTION_TITLE_FONT)
                Else
                    Dim nailCaption As String
                    Dim xx As SoilNail
                    Dim table(,) As String
                    Dim i As Integer
                    Dim width() As Integer
                    xx = New SoilNail(0, 0, 0, 0, 1, 1, 0)
                    ' i is 0-based and is printed as such, so the first nail appears as number 0.
                    For i = 0 To ds.SoilNails.GetUpperBound(0)
                        '------------------------- soil nail name --------------------------
                        reportBuilder.addSpace(4)
                        reportBuilder.addLine(0, lstr(&HC25S) + CStr(i) + ", " + ds.SoilNails(i).Name, SECTION_TITLE_FONT)
                        ' Coordinates and angle are rounded to 3 decimals, e.g. X = 2.34567 prints
                        ' as 2.346 followed by the section's length unit.
                        nailCaption = lstr(&HC26S) + CStr(Math.Round(ds.SoilNails(i).X, 3)) + unit_ + _
                        ", z= " + CStr(Math.Round(ds.SoilNails(i).Z, 3)) + unit_ + _
                        lstr(&HC27S) + CStr(Math.Round(ds.SoilNails(i).Angle, 3)) + " deg"
                        reportBuilder.addLines(0, nailCaption, SECTION_TEXT_FONT)
                        '-------------------------- lengths ----------------------------
                        nailCaption = lstr(&HC28S) + CStr(Math.Round(ds.SoilNails(i).Lfree, 3)) + unit_ + _
                        ", Lfix= " + CStr(Math.Round(ds.SoilNails(i).Lfix, 3)) + unit_
                        reportBuilder.addLines(0, nailCaption, SECTION_TEXT_FONT)
                        '-------------------------- Type of Tieback ----------------------------
                        reportBuilder.addLines(0, lstr(&HC29S) + CStr(ds.SoilNails(i).TiebackIndex) + lstr(&HC2AS) + ModMain.Tiebacks(ds.SoilNails(i).TiebackIndex).Name, SECTION_TEXT_FONT)
                        reportBuilder.addLines(0, lstr(&HC2BS) + CStr(ModMain.Tiebacks(ds.SoilNails(i).TiebackIndex).Dfix) + " " + ds.ProjectInfo.UnitD, SECTION_TEXT_FONT)
                        '-------------------------- Strands ------------------------------
                        reportBuilder.addLines(0, lstr(&HC2CS) + CStr(ModMain.Tiebacks(ds.SoilNails(i).TiebackIndex).Nstrands) + lstr(&HC2DS), SECTION_TEXT_FONT)
                        ' Diameters are rounded to the project's RoundDX decimals rather than the
                        ' fixed 3 used for positions and lengths.
                        nailCaption = lstr(&HC2ES) + CStr(Math.Round(ModMain.Tiebacks(ds.SoilNails(i).TiebackIndex).Dstrand, ds.ProjectInfo.RoundDX)) + " " + ds.ProjectInfo.UnitD
                        ' The internal diameter is appended only when positive, so a zero value
                        ' leaves the line with the strand diameter alone.
                        If ModMain.Tiebacks(ds.SoilNails(i).TiebackIndex).Dinternal > 0.0# Then
                            nailCaption = nailCaption + lstr(&HC2FS) + CStr(Math.Round(ModMain.Tiebacks(ds.SoilNails(i).TiebackIndex).Dinternal, ds.ProjectInfo.RoundDX)) + " " + ds.ProjectInfo.UnitD
                        End If
                        reportBuilder.addLines(0, nailCaption, SECTION_TEXT_FONT)
                        '-------------------------- Soil nail table ------------------------------
                        ds.SoilNails(i).GenerateResultTable(table, True, ds.ProjectInfo, ds)
                        ' One width per entry of the table's first dimension, which holds columns
                        ' as in the floor and column tables below. The first column gets 130 for
                        ' its labels and every other gets 40; five columns give 130, 40, 40, 40,
                        ' 40.
                        ReDim width(table.GetUpperBound(0))
                        For j = 0 To width.GetUpperBound(0)
                            width(j) = 40
                        Next
                        width(0) = 130
                        reportBuilder.addTable(0, width, table, DevExpress.XtraPrinting.BorderSide.All, TABLE_FONT, 2, False)
                        reportBuilder.addSpace(2)
                    Next i
                End If
                Return reportBuilder.getReport
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        '******************************************************************
        '* Intended function: create the soil nail result graphs for
        '* a selected design section.
        '*
        '* Date : 23-05-2011
        '******************************************************************
        Public Shared Function SoilNailResultGraphs(ByRef templ As ReportTemplate, ByVal dsIndex As Integer) As DevExpress.XtraReports.UI.XtraReport

            ' Produces an image-only subreport: for every stage that is included in the report,
            ' has slope stability analysed and already calculated, one envelope graph is drawn for
            ' each soil nail active in that stage.
            Dim reportBuilder As XtraReportBuilder
            Dim ds As DesignSection
            Dim figure As System.Drawing.Bitmap
            Dim myName As String
            Dim caption As String
            Dim lineLabel As DevExpress.XtraReports.UI.XRLabel
            Dim a1, a2, StageMAX, stageIndex As Integer
            Try

                ' Throwing here routes a section without soil nails to the catch, so the caller
                ' gets Nothing instead of a report holding only a title.
                If DesignSections(dsIndex).SoilNails Is Nothing Then Throw New System.Exception()
                reportBuilder = New XtraReportBuilder
                myName = MyProjectFilename
                ' Long project paths are shortened for the info rectangle to the first 5
                ' characters, "..", and the last 60; a 100-character path becomes characters 0–4,
                ' "..", and characters 40–99, 67 characters in all.
                If myName.Length > 60 Then
                    myName = MyProjectFilename.Substring(0, 5) + ".." + MyProjectFilename.Substring(myName.Length - 60)
                End If

                ds = DesignSections(dsIndex)
                ' One 620 by 385 bitmap, matching the graph control size set below, is drawn into
                ' again for every graph and passed to addImage each time.
                figure = New Bitmap(620, 385)

                lineLabel = reportBuilder.addLine(SECTION_TITLE_LEFT, 600, "Soil nail result graphs.", SECTION_TITLE_FONT)
                lineLabel.Borders = BorderSide.Bottom
                lineLabel.BorderWidth = 2
                reportBuilder.addSpace(5)

                a1 = -1
                a2 = -1
                ' StageMAX starts at -1 and is raised once per added figure, so it stays negative
                ' only when no graph was produced.
                StageMAX = -1
                '---------------------------------------------------------------
                '----- Find out the total number of figures to be displayed ----
                a2 = DesignSections(dsIndex).SoilNails.GetUpperBound(0)
                For stageIndex = 0 To DesignSections(dsIndex).Stages.GetUpperBound(0)
                    If Not DesignSections(dsIndex).Stages(stageIndex).IncludeInReport Then Continue For
                    If Not DesignSections(dsIndex).Stages(stageIndex).AnalyzeSlopeStability Then Continue For
                    If Not DesignSections(dsIndex).Stages(stageIndex).SlopeStabIsCalculated Then Continue For
                    ' a2 is the last nail index; nails are visited in order inside each stage, so
                    ' images appear grouped by stage, then by nail.
                    For a1 = 0 To a2
                        If DesignSections(dsIndex).SoilNails(a1).IsActive(stageIndex) Then
                            '------------------ initialize a graph form -------------------------
                            caption = "Soil nail " & CStr(a1) + ", Z=" + CStr(Math.Round(DesignSections(dsIndex).SoilNails(a1).Z, 3)) + " " + MODprojectInfo.GeneralInfo.UnitL + ", Angle= " & CStr(Math.Round(DesignSections(dsIndex).SoilNails(a1).Angle, 3)) & " deg"
                            ' A graph control is created off-screen only to render this nail's
                            ' force envelope; its size is forced to the bitmap size so
                            ' DrawToBitmap captures the whole plot.
                            Dim graf As New correlationControl.CorrelationValuePicker(caption, "Position along nail (" & MODprojectInfo.GeneralInfo.UnitL & ")", "Force (" & MODprojectInfo.GeneralInfo.UnitF & ")")
                            graf.ResumeLayout()
                            graf.Width = 620
                            graf.Height = 385
                            graf.GraphControl.Width = graf.Width
                            graf.GraphControl.Height = graf.Height
                            ' Fills the graph with the nail's envelope curves for this stage
                            ' before it is redrawn.
                            DesignSections(dsIndex).SoilNails(a1).GenerateEnvelopeGraphs(graf, stageIndex, False)
                            ' The invalidate, refresh and update calls make the off-screen control
                            ' paint before DrawToBitmap copies it.
                            graf.Invalidate()
                            graf.Refresh()
                            graf.GraphControl.Invalidate()
                            graf.GraphControl.Refresh()
                            graf.GraphControl.Update()
                            graf.GraphControl.DrawToBitmap(figure, New System.Drawing.Rectangle(0, 0, graf.GraphControl.Width, graf.GraphControl.Height))
                            Dim g As Graphics = Graphics.FromImage(figure)
                            ' White strips over the outer 2–3 pixels on each side hide the
                            ' control's frame in the captured image; rectangles that run past the
                            ' bitmap edge are clipped by GDI+.
                            g.FillRectangle(Brushes.White, 0, 0, graf.GraphControl.Width, 3) 'top
                            g.FillRectangle(Brushes.White, 0, 0, 3, graf.GraphControl.Height) 'left
                            g.FillRectangle(Brushes.White, 0, graf.GraphControl.Height - 2, graf.GraphControl.Width, graf.GraphControl.Height) 'bottom
                            g.FillRectangle(Brushes.White, graf.Width - 2, 0, graf.GraphControl.Width, graf.GraphControl.Height) 'right
                            ' The Graphics and the graph control are disposed on every pass, since
                            ' a new control is created per nail.
                            g.Dispose()
                            graf.Dispose()
                            ' With the info rectangle enabled, the image is wrapped with section,
                            ' stage and nail numbers plus the project's engineer and company, the
                            ' shortened file name, today's date and a logo.
                            If useInfoRectInGraphs Then
                                reportBuilder.addImage(0, Utils.insertInfoRectangle(figure, "DS: " & CStr(dsIndex) & " Stage: " & CStr(stageIndex) & vbCrLf & "Soil nail " & CStr(a1) & " results", MODprojectInfo.GeneralInfo.Engineer, MODprojectInfo.GeneralInfo.Company, Utils.infoRectOwner, Utils.infoRectVersion, myName, DateTime.Now.ToShortDateString, ReportContent.getImage("StageGraphs", "logo")))
                            Else
                                reportBuilder.addImage(0, figure)
                            End If
                            StageMAX = StageMAX + 1
                            reportBuilder.addSpace(6)
                        End If
                    Next a1
                Next
                ' No qualifying stage or no active nail means no figures; throwing sends this case
                ' to the catch so Nothing is returned.
                If StageMAX < 0 Then Throw New System.Exception()
                Return reportBuilder.getReport

            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Writes one floor: a title, a summary line with its type label, level number, elevation Z
        ''' and thickness T, then a per-stage table of activity, loads and weights. Type values 0, 1
        ''' and 2 each select their own label.
        ''' </summary>
        Private Shared Function buildingFloor(ByRef floor As Floor, ByRef title As String) As XtraReport
            Dim typeString As String
            Try
                Dim reportBuilder As New XtraReportBuilder()
                If floor.Type = 0 Then
                    typeString = lstr("Str335")
                ElseIf floor.Type = 1 Then
                    typeString = lstr("Str336")
                ElseIf floor.Type = 2 Then
                    typeString = lstr("Str337")
                End If
                reportBuilder.addLine(0, title, TABLE_TITLE_FONT)
                reportBuilder.addLine(16, lstr("Str331") + typeString + ", " +
                                       lstr("Str332") + CStr(floor.Level_N) + ", " + lstr("Str333") + CStr(floor.Z) + " " + MODprojectInfo.GeneralInfo.UnitL + ", " + lstr("Str334") + CStr(floor.T) + " " + MODprojectInfo.GeneralInfo.UnitL,
                                       SECTION_TEXT_FONT)
                '----------- results table -----------------------
                Dim tableWidths() As Integer = {70, 70, 70, 70, 70, 70, 80}
                Dim activeString As String
                Dim passiveString As String
                activeString = lstr("Str263")
                passiveString = lstr("Str264")
                ' The table is indexed (column, row): 7 columns and IsActive.Length + 2 rows, with
                ' row 0 for headings, row 1 for units and one row per stage after that. With 3
                ' stages it is table(6, 4), rows 2–4 holding stages 0–2.
                Dim table(6, floor.IsActive.Length + 1) As String
                table(0, 0) = "Stage No"
                table(1, 0) = "Active"
                table(2, 0) = "LLoad"
                table(3, 0) = "DLoad"
                table(4, 0) = "LLWeight"
                table(5, 0) = "DLWeight"
                table(6, 0) = "Total Weight"
                table(0, 1) = ""
                table(1, 1) = activeString + "/" + passiveString
                table(2, 1) = "(" & MODprojectInfo.GeneralInfo.UnitF & ")"
                table(3, 1) = "(" & MODprojectInfo.GeneralInfo.UnitF & ")"
                table(4, 1) = "(" & MODprojectInfo.GeneralInfo.UnitF & ")"
                table(5, 1) = "(" & MODprojectInfo.GeneralInfo.UnitF & ")"
                table(6, 1) = "(" & MODprojectInfo.GeneralInfo.UnitF & ")"

                ' LL, DL, WLL, WDL and W are read with the same stage index as IsActive, so each
                ' must have at least as many entries; a shorter array throws and the function
                ' returns Nothing.
                For i As Integer = 0 To floor.IsActive.GetUpperBound(0)
                    table(0, 2 + i) = i.ToString()
                    table(1, 2 + i) = CType(IIf(floor.IsActive(i), activeString, passiveString), String)
                    table(2, 2 + i) = Math.Round(floor.LL(i), 3).ToString()
                    table(3, 2 + i) = Math.Round(floor.DL(i), 3).ToString()
                    table(4, 2 + i) = Math.Round(floor.WLL(i), 3).ToString()
                    table(5, 2 + i) = Math.Round(floor.WDL(i), 3).ToString()
                    table(6, 2 + i) = Math.Round(floor.W(i), 3).ToString()
                Next
                ' Column widths total 6 × 70 + 80 = 500, the wider last column holding the total
                ' weight.
                reportBuilder.addTable(8,
                                       tableWidths, table, DevExpress.XtraPrinting.BorderSide.All, SECTION_TEXT_FONT, 2, True)
                Return reportBuilder.getReport()
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Writes one building wall as text only: title, a type label (Type 0 to 3 each pick one)
        ''' with percent open, the two base points and base elevation, height, thickness, weight and
        ''' density, then its material description.
        ''' </summary>
        Private Shared Function buildingWall(ByRef wall As BuildingWall, ByRef title As String) As XtraReport
            Dim typeString As String
            Try
                Dim reportBuilder As New XtraReportBuilder()
                If wall.Type = 0 Then
                    typeString = lstr("Str322")
                ElseIf wall.Type = 1 Then
                    typeString = lstr("Str323")
                ElseIf wall.Type = 2 Then
                    typeString = lstr("Str324")
                ElseIf wall.Type = 3 Then
                    typeString = lstr("Str325")
                End If

                reportBuilder.addLine(0, title, TABLE_TITLE_FONT)
                reportBuilder.addLine(16, lstr("Str314") + typeString + _
                                       ", " + lstr("Str315") + CStr(wall.PERcentOpen) + " %",
                                       SECTION_TEXT_FONT)
                ' Base point coordinates are rounded to 2 decimals, while elevation and dimensions
                ' use 3.
                reportBuilder.addLine(16, lstr("Str316") + "(" + CStr(Math.Round(wall.xb1, 2)) + ", " + CStr(Math.Round(wall.yb1, 2)) + "), (" + _
                                      CStr(Math.Round(wall.xb2, 2)) + ", " + CStr(Math.Round(wall.yb2, 2)) + "), " + _
                                      lstr("Str317") + CStr(Math.Round(wall.zb, 3)) + " " + MODprojectInfo.GeneralInfo.UnitL,
                                      SECTION_TEXT_FONT)
                reportBuilder.addLine(16, lstr("Str318") + CStr(Math.Round(wall.H, 3)) + " " + MODprojectInfo.GeneralInfo.UnitL + ", " + _
                                      lstr("Str319") + CStr(Math.Round(wall.T, 3)) + " " + MODprojectInfo.GeneralInfo.UnitL + ", " + _
                                      lstr("Str320") + CStr(Math.Round(wall.W, 3)) + " " + MODprojectInfo.GeneralInfo.UnitF + ", " + _
                                      lstr("Str321") + CStr(Math.Round(wall.DENS, 3)) + " " + MODprojectInfo.GeneralInfo.UnitDS,
                                      SECTION_TEXT_FONT)
                reportBuilder.addLine(16, structuralMaterialString(wall.MAT),
                                       SECTION_TEXT_FONT)
                Return reportBuilder.getReport()
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Writes one building column: title, top and bottom points with X, Y and Z rounded to 3
        ''' decimals, its material, then a per-stage table of activity and the Pt and Pb forces.
        ''' </summary>
        Private Shared Function buildingColumn(ByRef col As BuildingColumn, ByRef title As String) As XtraReport
            Try
                Dim reportBuilder As New XtraReportBuilder()
                reportBuilder.addLine(0, title, TABLE_TITLE_FONT)
                reportBuilder.addLine(16, lstr("Str342") + "(" + CStr(Math.Round(col.Xt, 3)) + ", " + CStr(Math.Round(col.Yt, 3)) + ", " + CStr(Math.Round(col.Zt, 3)) + "), " + _
                                      lstr("Str343") + "(" + CStr(Math.Round(col.Xb, 3)) + ", " + CStr(Math.Round(col.Yb, 3)) + ", " + CStr(Math.Round(col.Zb, 3)) + ")",
                                       SECTION_TEXT_FONT)
                reportBuilder.addLine(16, structuralMaterialString(col.MAT),
                                       SECTION_TEXT_FONT)
                Dim tableWidths() As Integer = {80, 80, 80, 80}
                Dim activeString As String
                Dim passiveString As String
                activeString = lstr("Str263")
                passiveString = lstr("Str264")
                ' Same (column, row) layout as the floor table: 4 columns, a heading row, a unit
                ' row, then one row per entry of IsActive, so Pt and Pb must be at least that
                ' long.
                Dim table(3, col.IsActive.Length + 1) As String
                table(0, 0) = "Stage No"
                table(1, 0) = "Active"
                table(2, 0) = "Pt"
                table(3, 0) = "Pb"
                table(0, 1) = ""
                table(1, 1) = activeString + "/" + passiveString
                table(2, 1) = "(" & MODprojectInfo.GeneralInfo.UnitF & ")"
                table(3, 1) = "(" & MODprojectInfo.GeneralInfo.UnitF & ")"

                For i As Integer = 0 To col.IsActive.GetUpperBound(0)
                    table(0, 2 + i) = i.ToString()
                    table(1, 2 + i) = CType(IIf(col.IsActive(i), activeString, passiveString), String)
                    table(2, 2 + i) = CStr(Math.Round(col.Pt(i), 3))
                    table(3, 2 + i) = CStr(Math.Round(col.Pb(i), 3))
                Next
                ' Four columns of 80 give a 320-wide table, indented by 8 like the floor table.
                reportBuilder.addTable(8,
                                       tableWidths, table, DevExpress.XtraPrinting.BorderSide.All, SECTION_TEXT_FONT, 2, True)
                Return reportBuilder.getReport()
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

    End Class ' SubReport

End Module
