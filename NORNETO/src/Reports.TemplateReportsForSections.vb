' Builds printable DevExpress reports by rendering one report and then appending the rendered
' pages of others to it, so the caller receives a single page list whose RTF export is one file.
' createReportFromTemplateSelDS stacks the template's summary-type sections into one container
' after a cover page, then adds the pages of each calculated design section marked for the report.
' createReportFromTemplateAllDS starts from the summary plus the first calculated section and adds
' the stage pages of every calculated section. Both read shared project data (DesignSections,
' SLcomb and the load collections) and return Nothing if anything throws. The single-section and
' screen entry points create the shared default template in FRM_Reports on first use.
Partial Module Reports

    Public Function createReportFromTemplateSelDS(ByRef templ As ReportTemplate, ByVal OptionIncludeWallElementsB As Boolean) As DevExpress.XtraReports.UI.XtraReport
        Try

            ' Without design sections there is nothing to report, so no cover page is built
            ' either.
            If DesignSections Is Nothing Then
                Return Nothing
            End If

            'the front page of this report is always the cover page!

            Dim res As DevExpress.XtraReports.UI.XtraReport
            ' The cover page becomes the result document; every later page is appended to its page
            ' list.
            res = SubReport.coverPage()
            ' CreateDocument renders the report, which fills its Pages collection; the AddRange
            ' calls below rely on this.
            res.CreateDocument()

            Dim dsi As Integer

            Dim res2 As DevExpress.XtraReports.UI.XtraReport
            ' res2 is a container for all summary-type sections, rendered once and appended as a
            ' block after the cover.
            res2 = New DevExpress.XtraReports.UI.XtraReport
            res2.Bands.Clear()
            Dim detail As New DevExpress.XtraReports.UI.DetailBand
            ' The only band is an empty detail band of zero height, so the container adds no space
            ' of its own around the inserted subreports.
            detail.Height = 0
            res2.Bands.Add(detail)

            ' sby is the vertical offset handed to insertReport for the next subreport; each
            ' insertion moves it down by 32.
            Dim sby As Integer = 0
            Dim op As Integer = templ.sections.count

            ReportContent.enableVariableReplacement = False
            'now insert summary pages before the first design section
            For dsi = 0 To op - 1
                ' Reset on every pass, so each section starts with variable replacement off
                ' whatever an earlier subreport call left it at.
                ReportContent.enableVariableReplacement = False
                ' Sections are handled in template order, so the template decides the page order.
                ' The kinds listed with no body add nothing to the container here.
                Select Case templ.sections.getSection(dsi)
                    Case ReportTemplate.SectionsCollection.sectionToIndex.directives
                    Case ReportTemplate.SectionsCollection.sectionToIndex.results
                    Case ReportTemplate.SectionsCollection.sectionToIndex.combinations
                    Case ReportTemplate.SectionsCollection.sectionToIndex.slcombinations
                    Case ReportTemplate.SectionsCollection.sectionToIndex.slresults
                    Case ReportTemplate.SectionsCollection.sectionToIndex.anchors
                    Case ReportTemplate.SectionsCollection.sectionToIndex.backfillAnchors
                    Case ReportTemplate.SectionsCollection.sectionToIndex.anchorLoads
                    Case ReportTemplate.SectionsCollection.sectionToIndex.anchorbeams
                    Case ReportTemplate.SectionsCollection.sectionToIndex.anchorloadresults
                    Case ReportTemplate.SectionsCollection.sectionToIndex.wallLoadCasesList

                    Case ReportTemplate.SectionsCollection.sectionToIndex.summary
                        Dim res3 As DevExpress.XtraReports.UI.XtraReport
                        ' The summary is built with design section index 0; the last argument
                        ' passes on the caller's wall element option.
                        res3 = SubReport.summaryPage(templ, 0, True, False, OptionIncludeWallElementsB)
                        insertReport(res2, res3, sby)
                        sby += 32

                    Case ReportTemplate.SectionsCollection.sectionToIndex.basic
                        Dim res3 As DevExpress.XtraReports.UI.XtraReport
                        res3 = SubReport.basicsAndUnits
                        insertReport(res2, res3, sby)
                        sby += 32
                    Case ReportTemplate.SectionsCollection.sectionToIndex.scope
                        Dim res3 As DevExpress.XtraReports.UI.XtraReport
                        res3 = SubReport.scope()
                        insertReport(res2, res3, sby)
                        sby += 32
                    Case ReportTemplate.SectionsCollection.sectionToIndex.references
                        Dim res3 As DevExpress.XtraReports.UI.XtraReport
                        res3 = SubReport.references()
                        insertReport(res2, res3, sby)
                        sby += 32
                    Case ReportTemplate.SectionsCollection.sectionToIndex.codes
                        Dim res3 As DevExpress.XtraReports.UI.XtraReport
                        res3 = SubReport.codes()
                        insertReport(res2, res3, sby)
                        sby += 32
                    Case ReportTemplate.SectionsCollection.sectionToIndex.genAssumption
                        Dim res3 As DevExpress.XtraReports.UI.XtraReport
                        res3 = SubReport.generalAssumptions()
                        insertReport(res2, res3, sby)
                        sby += 32

                    Case ReportTemplate.SectionsCollection.sectionToIndex.parameters
                        Dim res3 As DevExpress.XtraReports.UI.XtraReport
                        res3 = SubReport.designParameters()
                        insertReport(res2, res3, sby)
                        sby += 32

                    Case ReportTemplate.SectionsCollection.sectionToIndex.materials
                        Dim res3 As DevExpress.XtraReports.UI.XtraReport
                        res3 = SubReport.structuralMaterials()
                        insertReport(res2, res3, sby)
                        sby += 32

                    Case ReportTemplate.SectionsCollection.sectionToIndex.struts
                        Dim res3 As DevExpress.XtraReports.UI.XtraReport
                        res3 = SubReport.struts()
                        insertReport(res2, res3, sby)
                        sby += 32

                    Case ReportTemplate.SectionsCollection.sectionToIndex.slabs
                        Dim res3 As DevExpress.XtraReports.UI.XtraReport
                        res3 = SubReport.slabs()
                        insertReport(res2, res3, sby)
                        sby += 32

                    Case ReportTemplate.SectionsCollection.sectionToIndex.tiebacks
                        Dim res3 As DevExpress.XtraReports.UI.XtraReport
                        res3 = SubReport.tiebacks()
                        insertReport(res2, res3, sby)
                        sby += 32

                    Case ReportTemplate.SectionsCollection.sectionToIndex.helicals
                        Dim res3 As DevExpress.XtraReports.UI.XtraReport
                        res3 = SubReport.helicals()
                        insertReport(res2, res3, sby)
                        sby += 32

                    Case ReportTemplate.SectionsCollection.sectionToIndex.wales
                        Dim res3 As DevExpress.XtraReports.UI.XtraReport
                        ' Wale pages are built from the shared WaleSections data.
                        res3 = SubReport.waleSectionsReport(WaleSections)
                        insertReport(res2, res3, sby)
                        sby += 32

                    Case ReportTemplate.SectionsCollection.sectionToIndex.wallSections
                        Dim res3 As DevExpress.XtraReports.UI.XtraReport
                        res3 = SubReport.wallSections()
                        insertReport(res2, res3, sby)
                        sby += 32

                    Case ReportTemplate.SectionsCollection.sectionToIndex.footings
                        ' This reads as (Footings Is Nothing) = False, so the page is added only
                        ' when footing data exists; the load and building cases below follow the
                        ' same rule.
                        If (Footings Is Nothing = False) Then
                            Dim res3 As DevExpress.XtraReports.UI.XtraReport
                            res3 = SubReport.footings()
                            insertReport(res2, res3, sby)
                            sby += 32
                        End If

                    Case ReportTemplate.SectionsCollection.sectionToIndex.pointLoads
                        If (PointLoads Is Nothing = False) Then
                            Dim res3 As DevExpress.XtraReports.UI.XtraReport
                            res3 = SubReport.pointLoads()
                            insertReport(res2, res3, sby)
                            sby += 32
                        End If

                    Case ReportTemplate.SectionsCollection.sectionToIndex.areaLoads
                        If (UniformAreaSurcharges Is Nothing = False) Then
                            Dim res3 As DevExpress.XtraReports.UI.XtraReport
                            res3 = SubReport.areaLoads()
                            insertReport(res2, res3, sby)
                            sby += 32
                        End If

                    Case ReportTemplate.SectionsCollection.sectionToIndex.vehicles
                        If (Vehicles Is Nothing = False) Then
                            Dim res3 As DevExpress.XtraReports.UI.XtraReport
                            res3 = SubReport.vehicles()
                            insertReport(res2, res3, sby)
                            sby += 32
                        End If

                    Case ReportTemplate.SectionsCollection.sectionToIndex.buildings
                        If (Buildings Is Nothing = False) Then
                            Dim res3 As DevExpress.XtraReports.UI.XtraReport
                            ' Unlike the other input pages, the building page receives the
                            ' template.
                            res3 = SubReport.buildings(templ)
                            insertReport(res2, res3, sby)
                            sby += 32
                        End If

                    Case ReportTemplate.SectionsCollection.sectionToIndex.trenchCutFaceElevation
                        'Loop Through All Slurry Trench Cases
                        If (SLcomb Is Nothing = False) Then
                            ' Each slurry trench combination gets its own elevation page, but only
                            ' once it has been calculated.
                            Dim UB As Integer = SLcomb.GetUpperBound(0)
                            Dim cmbCount As Integer
                            For cmbCount = 0 To UB
                                If (SLcomb(cmbCount).SLcombIsCalculated = True) Then
                                    ' The guard is per combination: if one page fails, its error
                                    ' is shown in a message box and the loop continues with the
                                    ' next combination.
                                    Try

                                        Dim rptA As DevExpress.XtraReports.UI.XtraReport
                                        ' Today is passed as the date for the page.
                                        rptA = SubReport.InsertTrenchFS_ElevationGraphWithSection(SLcomb(cmbCount), cmbCount, Today)
                                        insertReport(res2, rptA, sby)
                                        sby += 32

                                    Catch ex As Exception
                                        MsgBox(ex.ToString)
                                    End Try
                                End If
                            Next 'Case Combination

                        End If 'SLcomb Is Nothing = False Then
                    Case ReportTemplate.SectionsCollection.sectionToIndex.trenchCriticalFaceElevation
                        If (SLcomb Is Nothing = False) Then
                            Dim UB As Integer = SLcomb.GetUpperBound(0)
                            Dim cmbCount As Integer
                            ' This loop has no per-combination guard, so a failure here reaches
                            ' the outer Catch and the whole report comes back as Nothing.
                            For cmbCount = 0 To UB
                                If (SLcomb(cmbCount).SLcombIsCalculated = True) Then
                                    Dim rptA As DevExpress.XtraReports.UI.XtraReport
                                    rptA = SubReport.InsertTrenchCriticalAngle_ElevationGraphWithSection(SLcomb(cmbCount), cmbCount, Today)
                                    insertReport(res2, rptA, sby)
                                    sby += 32
                                End If
                            Next 'Case Combination
                        End If 'SLcomb Is Nothing = False Then
                End Select
            Next

            ' The container is rendered only after every section has been inserted, then its pages
            ' follow the cover.
            res2.CreateDocument()
            res.Pages.AddRange(res2.Pages)

            Dim uds As Integer = DesignSections.GetUpperBound(0)
            For dsi = 0 To uds

                ' Only sections that are both calculated and flagged IncludeInReport add pages;
                ' for example, with three sections where only the second qualifies, just its pages
                ' follow the summary block.
                If DesignSections(dsi).IsCalculated And DesignSections(dsi).IncludeInReport Then
                    'first create a template that does not have any summary or design section pages!
                    Dim resDS As DevExpress.XtraReports.UI.XtraReport
                    ' The flags False, True request the section's own pages without summary pages;
                    ' a Nothing result is skipped.
                    resDS = createReportFromTemplate(templ, dsi, False, True, OptionIncludeWallElementsB)
                    If (resDS Is Nothing = False) Then
                        resDS.CreateDocument()
                        res.Pages.AddRange(resDS.Pages)
                    End If
                End If
            Next

            ' The merged pages export to RTF as one file.
            res.ExportOptions.Rtf.ExportMode = DevExpress.XtraPrinting.RtfExportMode.SingleFile

            Return res

        Catch ex As Exception
            ' Errors are only traced; callers must handle a Nothing result.
            System.Diagnostics.Trace.TraceError(ex.ToString())
            Return Nothing
        End Try
    End Function

    '1. - SECTION
    Public Function createReportFromTemplateAllDS(ByRef templ As ReportTemplate, ByVal OptionIncludeWallElementsB As Boolean) As DevExpress.XtraReports.UI.XtraReport
        Try

            If DesignSections Is Nothing Then
                Return Nothing
            End If


            'first find the first calculated design section
            Dim res As DevExpress.XtraReports.UI.XtraReport
            Dim dsi As Integer
            res = Nothing
            dsi = 0
            ' Built first with section 0 and replaced by the first calculated section if one is
            ' found; if no section is calculated, this section 0 report is the one kept.
            res = createReportFromTemplate(templ, 0, True, False, OptionIncludeWallElementsB)
            Do While dsi <= DesignSections.GetUpperBound(0)
                ' The first calculated section is built with the flags True, False, which put the
                ' summary of loads and results at the front.
                If DesignSections(dsi).IsCalculated Then
                    'create a summary of loads/results and include the very first
                    'calculated design section!
                    res = createReportFromTemplate(templ, dsi, True, False, OptionIncludeWallElementsB)
                    ' dsi keeps the index of that section, and the steps below continue from it.
                    Exit Do
                End If
                dsi = dsi + 1
            Loop

            If res Is Nothing Then
                Return Nothing
            End If

            res.CreateDocument()
            '++++++++++++ CALL THE FUNCTION FOR ALL STAGES for OPTION 1 creates the grapgs that depend on design stage and all results
            Dim res2 As DevExpress.XtraReports.UI.XtraReport
            ' The same section is built again with the flags False, True, giving its
            ' stage-dependent pages, which follow the summary.
            res2 = createReportFromTemplate(templ, dsi, False, True, OptionIncludeWallElementsB)
            res2.CreateDocument()
            res.Pages.AddRange(res2.Pages)

            ' The remaining calculated sections add only their stage pages. Unlike the
            ' selected-sections builder, IncludeInReport is not checked here.
            For dsi = dsi + 1 To DesignSections.GetUpperBound(0)
                If DesignSections(dsi).IsCalculated Then
                    'first create a template that does not have any summary or design section pages!
                    res2 = createReportFromTemplate(templ, dsi, False, True, OptionIncludeWallElementsB)
                    If (res2 Is Nothing = False) Then
                        res2.CreateDocument()
                        res.Pages.AddRange(res2.Pages)
                    End If
                End If
            Next

            ' The merged pages export to RTF as one file.
            res.ExportOptions.Rtf.ExportMode = DevExpress.XtraPrinting.RtfExportMode.SingleFile

            Return res

        Catch ex As Exception
            System.Diagnostics.Trace.TraceError(ex.ToString())
            Return Nothing
        End Try
    End Function

    '2. - SPECIFIED ITEM
    Public Function createSectionReport(ByVal dsIndex As Integer, ByRef rep As PrintReport, ByVal OptionIncludeWallElementsB As Boolean) As DevExpress.XtraReports.UI.XtraReport
        ' The default template is shared through FRM_Reports and is created here on first use, so
        ' later calls reuse it.
        If FRM_Reports.defaultTemplate Is Nothing = True Then
            FRM_Reports.defaultTemplate = New ReportTemplate
        End If
        ' True, False gives the summary followed by the given design section's pages, using the
        ' default template.
        Return createReportFromTemplate(FRM_Reports.defaultTemplate, dsIndex, True, False, OptionIncludeWallElementsB)
    End Function
    '3. - CURRENT SCREEN
    '   - SPECIFIED component
    Public Function createCurrentScreenReport(ByVal dsIndex As Integer, ByVal stIndex As Integer, ByRef rep As PrintReport) As DevExpress.XtraReports.UI.XtraReport
        ' The default template is made to exist here too, although the quick summary below is
        ' built without it.
        If FRM_Reports.defaultTemplate Is Nothing = True Then
            FRM_Reports.defaultTemplate = New ReportTemplate
        End If
        ' The screen report is built from the design section index and the stage index alone.
        Return createReportQuickSummaryScreen(dsIndex, stIndex)
    End Function

    '2. - SELECTED DESIGN SECTION
    Public Function createReportQuickSummaryScreen(ByVal dsIndex As Integer, ByVal stIndex As Integer) As DevExpress.XtraReports.UI.XtraReport
        Try
            Dim res As DevExpress.XtraReports.UI.XtraReport
            ' The quick summary screen comes back as one subreport; no other pages are appended to
            ' it.
            res = SubReport.quickSummaryScreen(dsIndex, stIndex)
            res.ExportOptions.Rtf.ExportMode = DevExpress.XtraPrinting.RtfExportMode.SingleFile

            Return res

        Catch ex As Exception
            ' Unlike the template builders, this path returns Nothing without tracing the error.
            Return Nothing
        End Try
    End Function

End Module
