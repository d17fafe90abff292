' Builds DevExpress report parts for one design section: a capacity table for each qualifying
' support, and one sketch image for each stage that goes into the report. capacities walks
' DesignSections(dsIndex).Supports, puts a bordered title line first, and nests the report from
' capacity under it for each continuous or vertical-wall support. shadingGraphs temporarily
' rewrites the shared DrawMyResults flag array so that PrintStageSketch draws a single result
' layer. It renders each stage onto one reused bitmap and puts the original flags back in its
' Finally block. Any exception makes a function return Nothing instead of a partial report.
Imports System.Drawing.Printing
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraPrinting

Partial Module Reports

    Partial Public Class SubReport

        'This Function just returns a Subreport that handles the CAPACITY (Grunsudbaerevne) for one single support.
        'There is an additional function below that collects support capacities for an entire design section !
        'The input to that function would typically be on the form support(i).somthing(j), where i IS the support no, and j would typically be the stageNo
        Private Shared Function capacity(ByRef sp As ModMain.Support, ByVal index As Integer) As XtraReport
            Try
                Dim builder As New Reports.XtraReportBuilder()
                Dim cellWidths(3) As Integer
                cellWidths(0) = 80
                cellWidths(1) = 80
                cellWidths(2) = 80
                cellWidths(3) = 80

                ' The table holds four columns and Pall.Length + 2 rows: row 0 has the headers,
                ' row 1 the units, and each later row one loading. For example, three Pall entries
                ' give rows 0 to 4.
                Dim myTable(3, sp.Pall.Length + 1) As String
                myTable(0, 0) = "Stage No"
                myTable(1, 0) = "RCapMIN"
                myTable(2, 0) = "RCapSTR"
                myTable(3, 0) = "RCapGEO"

                ' The first column has no unit, so its unit cell is left empty, while the three
                ' capacity columns share the force unit.
                myTable(0, 1) = ""
                myTable(1, 1) = "(" & GeneralInfo.UnitF & ")"
                myTable(2, 1) = myTable(1, 1)
                myTable(3, 1) = myTable(1, 1)

                'Next, fill in all the loading values:
                For j = 0 To sp.Fx.GetUpperBound(0)         'j = loading symbol

                    ' Data rows start at 2 because rows 0 and 1 hold the headers, so loading j
                    ' lands in row j + 2.
                    myTable(0, j + 2) = j.ToString         'Loading Symbol
                    ' An inactive loading keeps its row and stage number, but shows "N/A" in place
                    ' of rounded capacities, so the rows stay aligned with the loading indices.
                    If sp.IsActive(j) Then
                        myTable(1, j + 2) = Math.Round(sp.Pall(j), 3).ToString
                        myTable(2, j + 2) = Math.Round(sp.PallSTR(j), 3).ToString
                        myTable(3, j + 2) = Math.Round(sp.PallGEO(j), 3).ToString
                    Else
                        myTable(1, j + 2) = "N/A"
                        myTable(2, j + 2) = "N/A"
                        myTable(3, j + 2) = "N/A"
                    End If
                Next

                ' The title joins two localized strings around index, which is the support's
                ' position in the section's Supports array as passed in by capacities.
                builder.addTable(0, lstr(438) & CStr(index) & lstr(440), cellWidths, myTable, BorderSide.All, SECTION_TEXT_FONT, 2, True)

                Return builder.getReport()
            Catch ex As Exception
                ' On any failure the caller receives Nothing rather than a half-built table.
                Return Nothing

            End Try
        End Function

        Public Shared Function capacities(ByVal dsIndex As Integer) As XtraReport
            Try
                Dim dsection As DesignSection = DesignSections(dsIndex)

                ' With no supports array there is nothing to list, so the function returns Nothing
                ' and not just an empty title.
                Dim sp() As Support = DesignSections(dsIndex).Supports
                If Not sp Is Nothing Then
                    Dim builder As New Reports.XtraReportBuilder
                    Dim label As XRLabel = builder.addLine(SECTION_TITLE_LEFT, lstr(375), SECTION_TITLE_FONT)
                    ' The bottom border under a 600-wide label underlines the section title.
                    label.Borders = BorderSide.Bottom : label.BorderWidth = 2 : label.Width = 600

                    For i = 0 To sp.GetUpperBound(0)
                        ' Only these four support types get a capacity table, and other types are
                        ' skipped without leaving a gap.
                        If sp(i).Type = SupportType.Continious_Without_Weirs Or sp(i).Type = SupportType.Continious_With_Vertical_Weirs Or sp(i).Type = SupportType.Continious_With_Horizon_Weirs Or sp(i).Type = SupportType.Vertical_Wall Then
                            ' Each qualifying support gets a space of 4 above its table, which
                            ' separates consecutive tables.
                            builder.addSpace(4)
                            builder.addSubreport(0, SubReport.capacity(sp(i), i))
                        End If
                    Next

                    Return builder.getReport
                Else
                    Return Nothing
                End If
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        Public Shared Function shadingGraphs(ByVal shading As Integer, ByVal dsIndex As Integer) As XtraReport

            Dim tmp As Boolean() = Nothing
            Try
                Dim builder As New Reports.XtraReportBuilder
                Dim dSection As DesignSection = DesignSections(dsIndex)
                Dim filename As String = MyProjectFilename
                ' Long paths are shortened to the first 5 characters, then "..", then the last 60.
                ' For example, an 80-character name keeps characters 0 to 4 and 20 to 79, giving
                ' 67 characters.
                If filename.Length > 60 Then filename = MyProjectFilename.Substring(0, 5) & ".." & MyProjectFilename.Substring(filename.Length - 60)

                ' A snapshot of every flag is taken before any change, so the Finally block can
                ' restore the global array whatever happens below.
                ReDim tmp(DrawMyResults.GetUpperBound(0))
                For i = 0 To DrawMyResults.GetUpperBound(0)
                    tmp(i) = DrawMyResults(i)
                Next

                'First clear everything and then draw only what is needed for one or all stages   
                DrawMyResults(HydResult.Grunsudbaerevne_) = False
                DrawMyResults(HydResult.Vandret_FL_Online) = False
                DrawMyResults(HydResult.Charts) = False
                DrawMyResults(HydResult.PoreTryks_Online) = False
                DrawMyResults(HydResult.VertikalAflastning_Online) = False
                DrawMyResults(HydResult.OptimeringAfGraensepaalWP) = False

                ' Exactly one of the six cleared layers is switched back on. A shading value
                ' outside 0 to 5 leaves all six off, so the sketches show none of these result
                ' layers.
                Select Case shading
                    Case 0
                        DrawMyResults(HydResult.Grunsudbaerevne_) = True
                    Case 1
                        DrawMyResults(HydResult.Vandret_FL_Online) = True
                    Case 2
                        DrawMyResults(HydResult.Charts) = True
                    Case 3
                        DrawMyResults(HydResult.OptimeringAfGraensepaalWP) = True
                    Case 4
                        DrawMyResults(HydResult.PoreTryks_Online) = True
                    Case 5
                        DrawMyResults(HydResult.VertikalAflastning_Online) = True
                End Select

                ' One bitmap and one Graphics object are reused for every stage and wrapped in
                ' PrintPageEventArgs, so PrintStageSketch can draw as if onto a printed page.
                Dim bm As New Bitmap(622, 325)
                Dim g As Graphics = Graphics.FromImage(bm)
                Dim e As New PrintPageEventArgs(g, New Rectangle(0, 0, 622, 350), _
                    New Rectangle(0, 0, 622, 350), Nothing)

                'The actual drawing of sketches goes here
                For stage = 0 To dSection.Stages.GetUpperBound(0)
                    ' A stage is drawn only when its flow net has been calculated and it is marked
                    ' for the report. Other stages add nothing, not even spacing.
                    If dSection.Stages(stage).FlowNetIsCalculated And dSection.Stages(stage).IncludeInReport = True Then
                        ' Clearing to white removes the previous stage's drawing from the shared
                        ' bitmap.
                        g.Clear(Color.White)

                        PrintStageSketch(e, stage, dSection.Stages(stage), dSection.ProjectInfo, dSection.GlobalXY, 10, 50, 560, 275, Show_Envelopes, True, dSection, ShowInfoOnSideInReports, ShowAssumptionsOnBottomReports, DrawMyResults, dsIndex)

                        ' The next line decides what title is to be inserted into the info-rectangle
                        ' Note that a lot of other text could be inserted as well, I just decided to 
                        ' display the DS + stage name
                        If useInfoRectInSketches Then
                            ' The info-rectangle caption names the design section and stage, and
                            ' stamps today's short date and the shortened filename.
                            builder.addImage(0, Utils.insertInfoRectangle(bm, "DS: " & dsIndex & ", Stage: " & stage, GeneralInfo.Engineer, GeneralInfo.Company, Utils.infoRectOwner, Utils.infoRectVersion, filename, Date.Now.ToShortDateString))
                        Else
                            builder.addImage(0, bm)
                        End If

                        builder.addSpace(10)
                    End If
                Next
                ' The Graphics object is disposed only after all stages are drawn.
                g.Dispose()

                Return builder.getReport
            Catch ex As Exception
                Return Nothing
            Finally
                ' tmp is still Nothing only when the failure came before the snapshot was taken.
                ' In that case the flags have not been changed and nothing is restored.
                If tmp IsNot Nothing Then
                    For i = 0 To DrawMyResults.GetUpperBound(0)
                        DrawMyResults(i) = tmp(i)   'Resetting original DrawMyResults()
                    Next
                End If
            End Try
        End Function

    End Class

End Module
