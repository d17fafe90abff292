' Builds DevExpress XtraReport documents for design sections by stacking generated sub reports
' into one detail band. createReportFromTemplate walks a ReportTemplate's section list twice. The
' first pass builds project-wide sections and the second builds sections tied to one design
' section. Each piece comes from SubReport and is placed through insertReport at a vertical offset
' that grows by 32 per piece. The quick summary and all-sections entry points share
' FRM_Reports.defaultTemplate and create it on first use, while the string overload loads its own
' template and hands it to the ReportTemplate overload.
Imports DevExpress.XtraReports.UI
Imports System.Math
Imports System.Drawing.Printing

Partial Module Reports

    ''' <summary>
    ''' Generator for quick summary report
    ''' </summary>
    ''' <param name="dsIndex">Design section index</param>
    ''' <returns>Report object</returns>
    Public Function createReportQuickSummary(ByVal dsIndex As Integer, ByVal withSketch As Boolean, ByVal withDiagrams As Boolean) As XtraReport
        ' Returns a quick summary report for one design section, or Nothing when that section has
        ' not been calculated or when any step throws.
        Dim report As XtraReport
        ' Creates the shared default template on first use so SubReport.quickSummary always
        ' receives one; later calls and the other entry points reuse the same instance.
        If FRM_Reports.defaultTemplate Is Nothing Then FRM_Reports.defaultTemplate = New ReportTemplate
        Try
            ' An index outside ModMain.DesignSections throws here, and the Catch below turns that
            ' into a Nothing result.
            Dim ds = ModMain.DesignSections(dsIndex)
            ' Reports are built only from calculated sections; an uncalculated one yields Nothing
            ' before any sub report is requested.
            If Not ds.IsCalculated Then Return Nothing
            report = SubReport.quickSummary(dsIndex, withSketch, withDiagrams, FRM_Reports.defaultTemplate)
            ' RTF export is set to the DevExpress SingleFile mode, the same setting
            ' createReportFromTemplate applies, so both kinds of report export alike.
            report.ExportOptions.Rtf.ExportMode = DevExpress.XtraPrinting.RtfExportMode.SingleFile
            Return report
        Catch ex As Exception
            ' Any failure reaches the caller only as Nothing; unlike createReportFromTemplate,
            ' nothing is written to the trace here.
            Return Nothing
        End Try
    End Function


    '##########################Core

    ''' <summary>
    ''' Creates a report to output
    ''' </summary>
    ''' <param name="rep">Provides options and object list</param>
    ''' <returns>Generated report</returns>
    Public Function createAllSectionsReport(ByRef rep As MOD_Reports.PrintReport, ByVal OptionIncludeWallElementsB As Boolean) As XtraReport
        ' The shared default template is created on first use and handed, with the wall elements
        ' flag, to createReportFromTemplateAllDS, whose result is returned unchanged.
        If FRM_Reports.defaultTemplate Is Nothing Then FRM_Reports.defaultTemplate = New ReportTemplate
        Return createReportFromTemplateAllDS(FRM_Reports.defaultTemplate, OptionIncludeWallElementsB)
    End Function

    ''' <summary>
    ''' Helper, inserts a report snippet to an existing report
    ''' </summary>
    ''' <param name="report">Report to insert to</param>
    ''' <param name="subReportSource">Sub report</param>
    ''' <param name="y">Vertical position to insert at</param>
    ''' <param name="pageBreakBefore">Inserts a page break before</param>
    ''' <param name="pageBreakAfter">Inserts a page break after</param>
    ''' <returns>Successful</returns>
    Public Function insertReport(ByRef report As XtraReport, ByRef subReportSource As XtraReport, ByVal y As Integer, Optional ByVal pageBreakBefore As Boolean = False, Optional ByVal pageBreakAfter As Boolean = False) As Boolean
        'Double check if detail section is there
        Dim db As DetailBand = report.Bands.GetBandByType(GetType(DetailBand))
        ' createReportFromTemplate adds its detail band before any insertion, so this branch only
        ' adds an empty band when the target report has none.
        If db Is Nothing Then
            db = New DetailBand
            report.Bands.Add(db)
        End If

        'Create sub report from source
        If db.Height < y + 8 Then db.Height = y + 8
        ' Each insertion reserves offsets y to y+8 in the detail band: an optional leading break
        ' at y+2, the subreport at y+4 and an optional trailing break at y+6, so their Top order
        ' is break, subreport, break. For example, y = 64 makes the band at least 72 high, with a
        ' leading break at 66 and the subreport at 68; the band never shrinks for a smaller y.
        Dim sr As New XRSubreport
        ' The source report becomes the subreport's content; only Top is set here, so left
        ' position and size stay at the control's defaults.
        sr.ReportSource = subReportSource
        sr.Top = y + 4
        db.Controls.Add(sr)

        'Add page breaks
        If pageBreakBefore Then
            ' Placed two units above the subreport so that, in Top order, the break comes before
            ' the inserted content.
            Dim pb As New XRPageBreak
            pb.Top = y + 2
            db.Controls.Add(pb)
        End If
        If pageBreakAfter Then
            ' The trailing break sits two units below the subreport's Top, still inside this
            ' insertion's slot, so the next slot at y+32 starts after it.
            Dim pb As New XRPageBreak
            pb.Top = y + 6
            db.Controls.Add(pb)
        End If
        ' Always returns True; the calls in this module do not read the result.
        Return True
    End Function

    ''' <summary>
    ''' Loads an existing template
    ''' </summary>
    ''' <param name="templ">Template source</param>
    ''' <param name="dsIndex">Design section index for the local data to be inserted</param>
    ''' <param name="OptionIncludeGlobal">Generates global data (projcet information etc.)</param>
    ''' <param name="OptionIncludeLocal">Generates local data (wall sections etc.)</param>
    Public Function createReportFromTemplate(ByRef templ As String, ByVal dsIndex As Integer, ByVal OptionIncludeGlobal As Boolean, ByVal OptionIncludeLocal As Boolean, ByVal OptionIncludeWallElementsB As Boolean) As XtraReport
        ' Errors from newTemp.load are caught here and give Nothing without logging; errors during
        ' generation are handled inside the ReportTemplate overload, which also returns Nothing.
        Try
            'Create template object
            Dim newTemp As New ReportTemplate
            ' A fresh template is built on each call, so loading here never alters
            ' FRM_Reports.defaultTemplate.
            newTemp.load(templ)

            'Create report from template
            Return createReportFromTemplate(newTemp, dsIndex, OptionIncludeGlobal, OptionIncludeLocal, OptionIncludeWallElementsB)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Creates a report from a template
    ''' </summary>
    ''' <param name="templ">Template source</param>
    ''' <param name="dsIndex">Design section index for the local data to be inserted</param>
    ''' <param name="OptionIncludeGlobal">Generates global data (projcet information etc.)</param>
    ''' <param name="OptionIncludeLocal">Generates local data (wall sections etc.)</param>
    Public Function createReportFromTemplate(ByRef templ As ReportTemplate, ByVal dsIndex As Integer, ByVal OptionIncludeGlobal As Boolean, ByVal OptionIncludeLocal As Boolean, ByVal OptionIncludeWallElementsB As Boolean) As XtraReport
        ' Builds the combined report from three parts. A page header holds page numbering, a
        ' report header holds the design section heading, and one detail band holds every sub
        ' report in template order, global sections before local ones. Returns Nothing when the
        ' section is uncalculated or any step throws, and exceptions are written to the trace.
        Try
            'We work on the design section, so we need to make sure we do it right
            Dim ds = ModMain.DesignSections(dsIndex)
            ' This check runs before the logo or the ReportContent settings are touched, so an
            ' uncalculated section leaves that shared state unchanged.
            If Not ds.IsCalculated Then Return Nothing

            'Create report logo
            Try
                ' logoImage is kept between calls; once it has loaded from either location, it is
                ' reused and no file is read again.
                If logoImage Is Nothing Then
                    ' The first attempt uses an Icons folder one level above the startup folder;
                    ' if that throws, the Catch tries an Icons folder inside the startup folder.
                    logoImage = Image.FromFile(System.Windows.Forms.Application.StartupPath & "\..\Icons\logo.JPG") 'For notes debugging, only for usual source deployment
                End If
            Catch ex As Exception
                Try
                    If logoImage Is Nothing Then
                        ' Second location, used only after the first attempt threw and only if no
                        ' logo has been loaded yet.
                        logoImage = Image.FromFile(System.Windows.Forms.Application.StartupPath & "\Icons\logo.JPG") 'For running the application
                    End If
                Catch ex2 As Exception
                    ' If neither file loads, the logo stays Nothing and report generation carries
                    ' on without it instead of failing.
                    logoImage = Nothing
                End Try
            End Try

            'Setup var replacement
            ReportContent.enableVariableReplacement = True
            ' The section index is stored in shared ReportContent state before any sub report is
            ' built, and it is still set after this function returns.
            ReportContent.defaultDesignSectionIndex = dsIndex

            'Create new report
            Dim report As New XtraReport()

            'Prepare bands
            report.Bands.Clear()
            Dim h As New PageHeaderBand
            ' The page header starts at zero height; it gets its page number control and is added
            ' to the report only after the global pass.
            h.Height = 0
            ' vPos is the running Top offset inside the detail band. Both passes share it, so
            ' local content continues below global content.
            Dim vPos As Integer = 0
            ' Template sections are read by position, so their order in the template is the order
            ' in which they appear in the report.
            Dim nsec As Integer = templ.sections.count
            ' Replacement is turned off again right after being enabled, and each loop iteration
            ' below resets it to False before its section is built.
            ReportContent.enableVariableReplacement = False

            'Create detail band (for report content)
            Dim d As New DetailBand
            ' The detail band starts at zero height, and insertReport grows it as slots are
            ' reserved.
            d.Height = 0
            ' Added before any insertion so that insertReport finds this band instead of creating
            ' its own.
            report.Bands.Add(d)

            'Create global data
            If OptionIncludeGlobal Then


                ' Global pass: project-wide sections are built once here, and this pass does not
                ' depend on dsIndex.
                For s As Integer = 0 To nsec - 1
                    ReportContent.enableVariableReplacement = False
                    ' Visual Basic cases do not fall through, so each empty Case label below
                    ' produces nothing in this pass; several of those sections, such as seismic
                    ' parameters or moment loads, are built in the local pass instead.
                    Select Case templ.sections.getSection(s)
                        Case REPORT_SECTION.SCOPE
                        Case REPORT_SECTION.BASICS_AND_UNITS
                        Case REPORT_SECTION.SLURRY_TRENCH
                        Case REPORT_SECTION.DIAGRAM
                        Case REPORT_SECTION.Seismic_Parameters
                        Case REPORT_SECTION.DetailedSoilNailResults
                        Case REPORT_SECTION.DetailedWaleBeamsECM11Results
                        Case REPORT_SECTION.SoilNaildetailResultsOneNail
                        Case REPORT_SECTION.Settlement_Contour_Plot
                        Case REPORT_SECTION.CloughDXH_Basal_FoS_ES
                        Case REPORT_SECTION.CloughDX_Basal_FoS_ES
                        Case REPORT_SECTION.DetailedSoilNailResultGraphs
                        Case REPORT_SECTION.MomentLoads
                        ' The global summary page is requested with index 0 and the flag pair
                        ' True, False; the local pass requests it again with dsIndex and False,
                        ' True.
                        Case REPORT_SECTION.SUMMARY_PAGE
                            'Summary page, always global
                            Dim sr As XtraReport = SubReport.summaryPage(templ, 0, True, False, OptionIncludeWallElementsB)
                            ' Every insertion in this pass has no page breaks and advances vPos by
                            ' 32, so the first piece starts at Top 4, the second at 36 and the
                            ' n-th at 32·(n−1)+4.
                            insertReport(report, sr, vPos, False, False)
                            vPos += 32
                        Case REPORT_SECTION.SECTION_BASICS_AND_UNITS
                            Dim sr As XtraReport = SubReport.basicsAndUnits()
                            insertReport(report, sr, vPos, False, False)
                            vPos += 32
                        Case REPORT_SECTION.SECTION_SCOPE
                            Dim sr As XtraReport = SubReport.scope()
                            insertReport(report, sr, vPos, False, False)
                            vPos += 32
                        Case REPORT_SECTION.SECTION_REFERENCES
                            Dim sr As XtraReport = SubReport.references()
                            insertReport(report, sr, vPos, False, False)
                            vPos += 32
                        Case REPORT_SECTION.SECTION_CODES
                            Dim sr As XtraReport = SubReport.codes()
                            insertReport(report, sr, vPos, False, False)
                            vPos += 32
                        Case REPORT_SECTION.SECTION_GENERAL_ASSUMPTIONS
                            Dim sr As XtraReport = SubReport.generalAssumptions()
                            insertReport(report, sr, vPos, False, False)
                            vPos += 32
                        Case REPORT_SECTION.SECTION_DESIGN_PARAMETERS
                            Dim sr As XtraReport = SubReport.designParameters()
                            insertReport(report, sr, vPos, False, False)
                            vPos += 32
                        Case REPORT_SECTION.MATERIALS
                            Dim sr As XtraReport = SubReport.structuralMaterials()
                            insertReport(report, sr, vPos, False, False)
                            vPos += 32
                        Case REPORT_SECTION.STRUTS
                            Dim sr As XtraReport = SubReport.struts()
                            insertReport(report, sr, vPos, False, False)
                            vPos += 32
                        Case REPORT_SECTION.SLABS
                            Dim sr As XtraReport = SubReport.slabs()
                            insertReport(report, sr, vPos, False, False)
                            vPos += 32
                        Case REPORT_SECTION.TIEBACKS
                            Dim sr As XtraReport = SubReport.tiebacks()
                            insertReport(report, sr, vPos, False, False)
                            vPos += 32
                        Case REPORT_SECTION.Helicals
                            Dim sr As XtraReport = SubReport.Helicals()
                            insertReport(report, sr, vPos, False, False)
                            vPos += 32
                        Case REPORT_SECTION.WALES
                            ' Wale sections come from the shared MOD_Wales.WaleSections collection
                            ' rather than from a design section.
                            Dim sr As XtraReport = SubReport.waleSectionsReport(MOD_Wales.WaleSections)
                            insertReport(report, sr, vPos, False, False)
                            vPos += 32
                        Case REPORT_SECTION.WALL_SECTIONS
                            ' Wall sections are listed here with index 0 and True; the local pass
                            ' uses dsIndex and False.
                            Dim sr As XtraReport = SubReport.wallSections(0, True)
                            insertReport(report, sr, vPos, False, False)
                            vPos += 32
                        ' Optional collections are checked for Nothing first; a missing collection
                        ' skips its section and leaves vPos unchanged, so no empty slot is left
                        ' behind.
                        Case REPORT_SECTION.FOOTINGS
                            'Make sure there are footings
                            If Not ModMain.Footings Is Nothing Then
                                Dim sr As XtraReport = SubReport.footings()
                                insertReport(report, sr, vPos, False, False)
                                vPos += 32
                            End If
                        Case REPORT_SECTION.POINT_LOADS
                            'Make sure there are point loads
                            If Not MOD_Surcharges.PointLoads Is Nothing Then
                                Dim sr As XtraReport = SubReport.pointLoads()
                                insertReport(report, sr, vPos, False, False)
                                vPos += 32
                            End If
                        Case REPORT_SECTION.AREA_LOADS
                            'Make sure there are area loads
                            If Not MOD_Surcharges.UniformAreaSurcharges Is Nothing Then
                                Dim sr As XtraReport = SubReport.areaLoads()
                                insertReport(report, sr, vPos, False, False)
                                vPos += 32
                            End If
                        Case REPORT_SECTION.VEHICLES
                            'Make sure there are vehicles
                            If Not MOD_Surcharges.Vehicles Is Nothing Then
                                Dim sr As XtraReport = SubReport.vehicles()
                                insertReport(report, sr, vPos, False, False)
                                vPos += 32
                            End If
                        Case REPORT_SECTION.BUILDINGS
                            'Make sure there are buildings
                            If Not MOD_Buildings.Buildings Is Nothing Then
                                ' Of the optional global sections, only buildings also receives
                                ' the template.
                                Dim sr As XtraReport = SubReport.buildings(templ)
                                insertReport(report, sr, vPos, False, False)
                                vPos += 32
                            End If
                        Case REPORT_SECTION.SLURRY_TRENCH_FS_HEADING
                            ' One sub report is built per calculated slurry trench combination,
                            ' with indices running from 0 to the upper bound of SLcomb.
                            ' Uncalculated combinations are skipped, and only inserted ones
                            ' advance vPos. With three combinations of which 0 and 2 are
                            ' calculated, two reports are added and vPos grows by 64.
                            If MOD_SlurryTrench.SLcomb IsNot Nothing Then
                                Dim n As Integer = MOD_SlurryTrench.SLcomb.GetUpperBound(0)
                                For comb As Integer = 0 To n
                                    If MOD_SlurryTrench.SLcomb(comb).SLcombIsCalculated Then
                                        ' The combination, its index and today's date are passed
                                        ' to the trench elevation graph builder.
                                        Dim sr As XtraReport = SubReport.InsertTrenchFS_ElevationGraphWithSection(MOD_SlurryTrench.SLcomb(comb), comb, Today)
                                        insertReport(report, sr, vPos, False, False)
                                        vPos += 32
                                    End If
                                Next comb
                            End If
                        ' Same per-combination loop as above, producing the critical angle graphs
                        ' instead.
                        Case REPORT_SECTION.SLURRY_TRENCH_CRITICAL_ANGLE_FS_HEADING
                            If MOD_SlurryTrench.SLcomb IsNot Nothing Then
                                Dim n As Integer = MOD_SlurryTrench.SLcomb.GetUpperBound(0)
                                For comb As Integer = 0 To n
                                    If MOD_SlurryTrench.SLcomb(comb).SLcombIsCalculated Then
                                        Dim sr As XtraReport = SubReport.InsertTrenchCriticalAngle_ElevationGraphWithSection(MOD_SlurryTrench.SLcomb(comb), comb, Today)
                                        insertReport(report, sr, vPos, False, False)
                                        vPos += 32
                                    End If
                                Next comb
                            End If
                        ' Sections not listed in this pass produce nothing and use no slot.
                        Case Else
                            'Section not supported
                    End Select
                Next s
            End If
            'page info
            Dim ph2 As New XRPageInfo
            ' Shows the page number in "page of total" form in the page header, spanning 580 to
            ' 644 across and 25 high from the top.
            ph2.Font = SubReport.TABLE_TITLE_FONT
            ph2.PageInfo = DevExpress.XtraPrinting.PageInfo.NumberOfTotal
            ph2.Left = 580
            ph2.Top = 0
            ph2.Width = 64
            ph2.Height = 25
            h.Controls.Add(ph2)
            ' The header band is added only now, after the global pass, and it is added whatever
            ' the include flags are.
            report.Bands.Add(h)

            'Create local data
            Dim rh As ReportHeaderBand = report.Bands.GetBandByType(GetType(ReportHeaderBand))
            ' The bands were cleared at the start, so a new report header is created at height 8
            ' here. It is then raised by 24 to a total of 32, even when local data is excluded.
            If rh Is Nothing Then
                rh = New ReportHeaderBand
                rh.Height = 8
                report.Bands.Add(rh)
            End If

            'Create heading
            rh.Height += 24
            report.Bands.Add(d)

            ' Local pass: sections for the chosen design section are appended to the same detail
            ' band, and its heading subreport goes into the report header.
            If OptionIncludeLocal Then

                '## Add "design section report" header
                Dim sub1 As New XRSubreport
                ' The heading subreport is added to the report header with only its source set, so
                ' it keeps its default position.
                sub1.ReportSource = SubReport.dsHeading(dsIndex)
                rh.Controls.Add(sub1)

                ' vPos carries on from the global pass; for example, after four global pieces vPos
                ' is 128 and the first local piece starts at Top 132.
                For s As Integer = 0 To nsec - 1
                    ReportContent.enableVariableReplacement = False
                    ' Again a template-ordered walk with no fall-through; SLURRY_TRENCH has an
                    ' empty Case and is skipped in this pass as well.
                    Select Case templ.sections.getSection(s)
                        Case REPORT_SECTION.SUMMARY_PAGE
                            'Summary page
                            Dim sr As XtraReport = SubReport.summaryPage(templ, dsIndex, False, True, OptionIncludeWallElementsB)
                            insertReport(report, sr, vPos, False, False)
                            vPos += 32
                        Case REPORT_SECTION.INDEX
                            Dim sr As XtraReport = SubReport.index(templ)
                            insertReport(report, sr, vPos, False, False)
                            vPos += 32
                        Case REPORT_SECTION.SOIL_LAYERS
                            Dim sr As XtraReport = SubReport.soilLayers()
                            insertReport(report, sr, vPos, False, False)
                            vPos += 32
                        Case REPORT_SECTION.SOIL_TYPES
                            Dim sr As XtraReport = SubReport.soilTypes(dsIndex)
                            insertReport(report, sr, vPos, False, False)
                            vPos += 32
                        Case REPORT_SECTION.SUPPORT_PROPERTIES
                            Dim sr As XtraReport = SubReport.supportProperties(dsIndex)
                            insertReport(report, sr, vPos, False, False)
                            vPos += 32
                        Case REPORT_SECTION.Seismic_Parameters
                            Dim sr As XtraReport = SubReport.seismic(dsIndex)
                            insertReport(report, sr, vPos, False, False)
                            vPos += 32
                        Case REPORT_SECTION.WALL_SECTIONS
                            Dim sr As XtraReport = SubReport.wallSections(dsIndex, False)
                            insertReport(report, sr, vPos, False, False)
                            vPos += 32
                        Case REPORT_SECTION.LINELOADS
                            Dim sr As XtraReport = SubReport.lineLoads(dsIndex)
                            insertReport(report, sr, vPos, False, False)
                            vPos += 32
                        Case REPORT_SECTION.SURCHARGES
                            Dim sr As XtraReport = SubReport.surcharges(dsIndex)
                            insertReport(report, sr, vPos, False, False)
                            vPos += 32
                        Case REPORT_SECTION.MomentLoads
                            Dim sr As XtraReport = SubReport.MomentLoadsRep(dsIndex)
                            insertReport(report, sr, vPos, False, False)
                            vPos += 32
                        Case REPORT_SECTION.STAGE_GRAPHS
                            Dim sr As XtraReport = SubReport.stageGraphs(templ, dsIndex)
                            insertReport(report, sr, vPos, False, False)
                            vPos += 32
                        Case REPORT_SECTION.Settlement_Contour_Plot
                            Dim sr As XtraReport = SubReport.surfaceSettlements(templ, dsIndex)
                            insertReport(report, sr, vPos, False, False)
                            vPos += 32
                        Case REPORT_SECTION.CloughDXH_Basal_FoS_ES
                            Dim sr As XtraReport = SubReport.CloughDXH_Basal(templ, dsIndex)
                            insertReport(report, sr, vPos, False, False)
                            vPos += 32
                        Case REPORT_SECTION.CloughDX_Basal_FoS_ES
                            Dim sr As XtraReport = SubReport.CloughDX_Basal(templ, dsIndex)
                            insertReport(report, sr, vPos, False, False)
                            vPos += 32
                        Case REPORT_SECTION.SHADING_GRAPHS_1
                            ' The six shading graph sections map to graph numbers 0 to 5 for the
                            ' same design section; for example, SHADING_GRAPHS_3 passes 2.
                            Dim sr As XtraReport = SubReport.shadingGraphs(0, dsIndex)
                            insertReport(report, sr, vPos, False, False)
                            vPos += 32
                        Case REPORT_SECTION.SHADING_GRAPHS_2
                            Dim sr As XtraReport = SubReport.shadingGraphs(1, dsIndex)
                            insertReport(report, sr, vPos, False, False)
                            vPos += 32
                        Case REPORT_SECTION.SHADING_GRAPHS_3
                            Dim sr As XtraReport = SubReport.shadingGraphs(2, dsIndex)
                            insertReport(report, sr, vPos, False, False)
                            vPos += 32
                        Case REPORT_SECTION.SHADING_GRAPHS_4
                            Dim sr As XtraReport = SubReport.shadingGraphs(3, dsIndex)
                            insertReport(report, sr, vPos, False, False)
                            vPos += 32
                        Case REPORT_SECTION.SHADING_GRAPHS_5
                            Dim sr As XtraReport = SubReport.shadingGraphs(4, dsIndex)
                            insertReport(report, sr, vPos, False, False)
                            vPos += 32
                        Case REPORT_SECTION.SHADING_GRAPHS_6
                            Dim sr As XtraReport = SubReport.shadingGraphs(5, dsIndex)
                            insertReport(report, sr, vPos, False, False)
                            vPos += 32
                        Case REPORT_SECTION.PRESCRIBED_CONDITIONS
                            Dim sr As XtraReport = SubReport.prescribedConditions(dsIndex)
                            insertReport(report, sr, vPos, False, False)
                            vPos += 32
                        Case REPORT_SECTION.REACTIONS
                            'Make sure there are supports
                            If ds.Supports IsNot Nothing Then
                                Dim sr As XtraReport = SubReport.reactions(dsIndex)
                                insertReport(report, sr, vPos, False, False)
                                vPos += 32
                            End If
                        Case REPORT_SECTION.STRESS_CHECKS
                            'Make sure there are supports
                            If ds.Supports IsNot Nothing Then
                                Dim sr As XtraReport = SubReport.stressChecks(dsIndex)
                                insertReport(report, sr, vPos, False, False)
                                vPos += 32
                            End If
                        Case REPORT_SECTION.CAPACITIES
                            'Make sure there are supports
                            If ds.Supports IsNot Nothing Then
                                Dim sr As XtraReport = SubReport.capacities(dsIndex)
                                insertReport(report, sr, vPos, False, False)
                                vPos += 32
                            End If
                        Case REPORT_SECTION.DESIGN_CODES
                            Dim sr As XtraReport = SubReport.designCodes(dsIndex)
                            insertReport(report, sr, vPos, False, False)
                            vPos += 32
                        Case REPORT_SECTION.DESIGN_SECTION
                            ' DESIGN_SECTION reuses the wall section builder with the same
                            ' arguments as WALL_SECTIONS in this pass.
                            Dim sr As XtraReport = SubReport.wallSections(dsIndex, False)
                            insertReport(report, sr, vPos, False, False)
                            vPos += 32
                        Case REPORT_SECTION.SLURRY_TRENCH
                        Case REPORT_SECTION.STAGE_SKETCH
                            Dim sr As XtraReport = SubReport.stageSketches(dsIndex)
                            insertReport(report, sr, vPos, False, False)
                            vPos += 32
                        Case REPORT_SECTION.STAGE_ASSUMPTIONS
                            Dim sr As XtraReport = SubReport.stageAssumptions(dsIndex)
                            insertReport(report, sr, vPos, False, False)
                            vPos += 32
                        Case REPORT_SECTION.DetailResults
                            Dim sr As XtraReport = SubReport.detailResults(templ, dsIndex)
                            insertReport(report, sr, vPos, False, False)
                            vPos += 32
                        Case REPORT_SECTION.TOE_STABILITY
                            Dim sr As XtraReport = SubReport.toeStability(dsIndex)
                            insertReport(report, sr, vPos, False, False)
                            vPos += 32
                        Case REPORT_SECTION.QUICK_SUMMARY
                            ' Inside a full report the quick summary always includes the sketch
                            ' and diagrams and uses the given template. createReportQuickSummary,
                            ' by contrast, takes both flags from its caller and uses the default
                            ' template.
                            Dim sr As XtraReport = SubReport.quickSummary(dsIndex, True, True, templ)
                            insertReport(report, sr, vPos, False, False)
                            vPos += 32
                        Case REPORT_SECTION.Slope_Assumptions
                            Dim sr As XtraReport = SubReport.slopeAssumptions(dsIndex)
                            ' Slope, soil nail and wale beam sections start with a page break,
                            ' which insertReport places at vPos+2, just above the subreport at
                            ' vPos+4.
                            insertReport(report, sr, vPos, True, False)
                            vPos += 32
                        Case REPORT_SECTION.STAGE_SKETCH_SLOPE
                            Dim sr As XtraReport = SubReport.stageSketchesSlope(dsIndex)
                            insertReport(report, sr, vPos, True, False)
                            vPos += 32
                        Case REPORT_SECTION.DetailedSlopeResults
                            Dim sr As XtraReport = SubReport.SlopedetailResults(templ, dsIndex)
                            insertReport(report, sr, vPos, True, False)
                            vPos += 32
                        Case REPORT_SECTION.DetailedSoilNailResults
                            ' The soil nail sections are built only when the design section has
                            ' soil nails; otherwise nothing is inserted and vPos is unchanged.
                            If ds.SoilNails IsNot Nothing Then
                                Dim sr As XtraReport = SubReport.SoilNaildetailResults(templ, dsIndex)
                                insertReport(report, sr, vPos, True, False)
                                vPos += 32
                            End If
                        Case REPORT_SECTION.DetailedSoilNailResultGraphs
                            If ds.SoilNails IsNot Nothing Then
                                Dim sr As XtraReport = SubReport.SoilNailResultGraphs(templ, dsIndex)
                                insertReport(report, sr, vPos, True, False)
                                vPos += 32
                            End If
                        Case REPORT_SECTION.SoilNaildetailResultsOneNail
                            If ds.SoilNails IsNot Nothing Then
                                Dim sr As XtraReport = SubReport.SoilNaildetailResultsOneNail(templ, dsIndex)
                                insertReport(report, sr, vPos, True, False)
                                vPos += 32
                            End If

                        Case REPORT_SECTION.DetailedWaleBeamsECM11Results
                            If ds.WaleBeams IsNot Nothing Then
                                ' Wale beam results combine this design section with the shared
                                ' wale sections and are built only when ds.WaleBeams is set.
                                Dim sr As XtraReport = SubReport.waleBeamsReport(ds, MOD_Wales.WaleSections)
                                insertReport(report, sr, vPos, True, False)
                                vPos += 32
                            End If
                        Case REPORT_SECTION.SLURRY_TRENCH_DETAILED_HEADING
                            ' Detailed trench tables follow the same loop as the global trench
                            ' graphs: only calculated combinations, no page break, and vPos
                            ' advanced once per inserted table.
                            If MOD_SlurryTrench.SLcomb IsNot Nothing Then
                                Dim n As Integer = MOD_SlurryTrench.SLcomb.GetUpperBound(0)
                                For comb As Integer = 0 To n
                                    If MOD_SlurryTrench.SLcomb(comb).SLcombIsCalculated Then
                                        Dim sr As XtraReport = SubReport.InsertTrenchDetailedTable(MOD_SlurryTrench.SLcomb(comb), comb, Today)
                                        insertReport(report, sr, vPos, False, False)
                                        vPos += 32
                                    End If
                                Next comb
                            End If
                        Case Else
                            'Section not supported
                    End Select
                Next s
            End If

            ' Same RTF SingleFile export setting as the quick summary report.
            report.ExportOptions.Rtf.ExportMode = DevExpress.XtraPrinting.RtfExportMode.SingleFile
            Return report

        Catch ex As Exception
            ' Unlike the other entry points, this one writes the failure to the trace before
            ' returning Nothing.
            System.Diagnostics.Trace.TraceError(ex.ToString())
            Return Nothing
        End Try
    End Function

End Module
