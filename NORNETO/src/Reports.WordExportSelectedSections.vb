' Builds a Word document out of report pieces. exportToWordSelDS first renders each selected
' section to its own numbered RTF file in a temporary folder. It then drives Word through
' late-bound COM calls to join those files in number order, add a page-number header, adjust each
' table and save to fileName. The counter RepCount links the two phases, because the merge reads
' back the numbers 0 to RepCount that the export wrote. The other functions ensure a default
' template exists and return quick-summary reports.
Option Strict Off
Option Explicit On

Imports DevExpress.XtraReports
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraPrinting

Partial Module Reports

#Region "19.03.2015. Word Export"

    ''' <summary>
    ''' Returns True once the merged document is saved. It returns False after showing any uncaught
    ''' error, and in that case it closes Word without saving if Word was already started. Pieces
    ''' are written in this order: cover page, template sections not tied to a design section,
    ''' trench graphs, and then each calculated, included design section. Each design section gets a
    ''' heading followed by its own pass over the template. None of the ByRef arguments are
    ''' reassigned here.
    ''' </summary>
    Public Function exportToWordSelDS(ByRef templ As ReportTemplate, ByRef fileName As String _
                            , ByRef OptionIncludeWallElementsB As Boolean) As Boolean
        ' Declared outside the Try so the outer Catch can still reach Word and quit it after a
        ' failure.
        Dim objWord As Object = Nothing
        Try

            ' Tries the logo one folder above the startup path and then under the startup path. It
            ' gives up quietly, leaving logoImage as Nothing, if neither file loads.
            Try
                If logoImage Is Nothing Then logoImage = Bitmap.FromFile(System.Windows.Forms.Application.StartupPath & "\..\Icons\logo.JPG")
            Catch ex As Exception
                Try
                    If logoImage Is Nothing Then logoImage = Bitmap.FromFile(System.Windows.Forms.Application.StartupPath & "\Icons\logo.JPG")
                Catch ex2 As Exception
                    logoImage = Nothing
                End Try
            End Try

            ' If the default logo under ParentDirectory loads, it replaces whatever the fallbacks
            ' above found. If it fails, the earlier result stays.
            Try
                Dim picname As String
                picname = ParentDirectory & "Report\Images\logoDefault.JPG"
                logoImage = Bitmap.FromFile(picname)
            Catch ex As Exception

            End Try

            ' The temp folder is built by plain string concatenation, so TemporaryFilesDirectory
            ' is joined directly to the leaf name on the next lines.
            Dim tempdirectory As String = Environment.GetFolderPath(Environment.SpecialFolder.MyDocuments).ToString
            tempdirectory = tempdirectory & "\" & TemporaryFilesDirectory

            Dim TempFileLocation As String
            ' Temp pieces take the leaf of fileName with ".doc" replaced by the piece number. For
            ' example, "Wall.doc" and piece 3 give "Wall3.rtf" in the temp folder.
            TempFileLocation = tempdirectory & IO.Path.GetFileName(fileName)

            ' RepCount is the number of the last piece written. It starts at 0 because the cover
            ' page is piece 0.
            Dim RepCount As Integer = 0

            ' Variable replacement is switched on only while building the cover page and the
            ' design-section headings. It is turned off for every ordinary section piece.
            ReportContent.enableVariableReplacement = True

            Dim rep As XtraReport
            ' The cover page is always exported, so piece 0 exists even when no later section
            ' produces anything.
            rep = SubReport.coverPage(-1)
            ' SingleFile mode produces one RTF per report, which Word's InsertFile can then bring
            ' in whole.
            rep.ExportOptions.Rtf.ExportMode = DevExpress.XtraPrinting.RtfExportMode.SingleFile
            rep.ExportToRtf(TempFileLocation.Replace(".doc", RepCount & ".rtf"))
            rep = Nothing

            'deal with sections not related to design section
            'these are places at the beginning of the report after the cover page
            'such as basics and units scope references codes etc

            Dim iMax As Integer = templ.sections.count() - 1

            ' Holds the piece numbers after which the merge adds a paragraph and a break. It
            ' starts with 0, so the cover page is always followed by one. For example, if
            ' design-section headings land on pieces 4 and 9, the list becomes {0, 4, 9}.
            Dim repcountsOfAddedSketches As ArrayList
            repcountsOfAddedSketches = New ArrayList
            repcountsOfAddedSketches.Add(0)

            ' First pass over the template, in template order. Codes that map to a builder here
            ' produce document-wide sections with no particular design section.
            For i As Integer = 0 To iMax
                ' Reset on every iteration because the per-section loop further down sets it back
                ' to True for headings.
                ReportContent.enableVariableReplacement = False
                ' rep is always Nothing on entry, because every export sets it back to Nothing. A
                ' code with no match, an empty case or a failed null guard therefore adds no piece
                ' and does not advance RepCount.
                Select Case templ.sections.getSection(i)
                    Case 59
                        ' Passes design section index 0. Here the flags are True, False, the
                        ' opposite of the per-section call, which passes False, True.
                        rep = SubReport.summaryPage(templ, 0, True, False, OptionIncludeWallElementsB)

                    Case 60
                        rep = SubReport.basicsAndUnits()
                    Case 61
                        rep = SubReport.scope()
                    Case 62
                        rep = SubReport.references()
                    Case 63
                        rep = SubReport.codes()
                    Case 64
                        rep = SubReport.generalAssumptions()
                    Case 65
                        rep = SubReport.designParameters()
                    Case 8
                        rep = SubReport.structuralMaterials
                    Case 12
                        rep = SubReport.struts
                    Case 13
                        rep = SubReport.slabs
                    Case 14
                        rep = SubReport.tiebacks
                    Case 71
                        rep = SubReport.Helicals()

                    Case 68
                        rep = SubReport.waleSectionsReport(WaleSections)

                    Case 9
                        rep = SubReport.wallSections(0, True)
                    Case 17
                        ' Sections that depend on optional collections are built only when that
                        ' collection has been created. Otherwise the code is skipped without
                        ' leaving a gap in the numbering.
                        If (Footings IsNot Nothing) Then
                            rep = SubReport.footings
                        End If
                    Case 20
                        If (PointLoads IsNot Nothing) Then
                            rep = SubReport.pointLoads()
                        End If
                    Case 21
                        If (UniformAreaSurcharges IsNot Nothing) Then
                            rep = SubReport.areaLoads
                        End If
                    Case 19
                        If (Vehicles IsNot Nothing) Then
                            rep = SubReport.vehicles()
                        End If
                    Case 18
                        If (Buildings IsNot Nothing) Then
                            rep = SubReport.buildings(templ)
                        End If
                    ' These codes are matched but deliberately produce nothing in the
                    ' document-wide pass, so they cannot fall through to any builder.
                    Case 10
                    Case 11
                    Case 15
                    Case 16
                    Case 66
                    Case 67
                    Case 69
                    Case 70

                End Select

                ' A piece number is used only when a report exists, which keeps the numbers
                ' contiguous. For example, pieces 0, 1 and 2 are followed by 3, never 4.
                If rep IsNot Nothing Then
                    RepCount = RepCount + 1
                    rep.ExportOptions.Rtf.ExportMode = DevExpress.XtraPrinting.RtfExportMode.SingleFile
                    rep.ExportToRtf(TempFileLocation.Replace(".doc", RepCount & ".rtf"))
                    rep = Nothing
                End If
            Next

            ' Insert support material in slurry trenches
            '--------------------------------------------------------------------------------------------------
            If SLcomb IsNot Nothing Then
                ' Each calculated trench combination contributes two pieces, an FS graph and then
                ' a critical-angle graph, each dated today. Uncalculated entries are skipped.
                Dim upperSL As Integer = SLcomb.GetUpperBound(0)
                For j = 0 To upperSL Step 1
                    If SLcomb(j).SLcombIsCalculated = True Then
                        ' Add FS vs elevation
                        rep = SubReport.InsertTrenchFS_ElevationGraphWithSection(SLcomb(j), j, Today())
                        ' The same export step as in the section loop. A builder that returns
                        ' Nothing simply adds no piece.
                        If rep IsNot Nothing Then
                            RepCount = RepCount + 1
                            rep.ExportOptions.Rtf.ExportMode = DevExpress.XtraPrinting.RtfExportMode.SingleFile
                            rep.ExportToRtf(TempFileLocation.Replace(".doc", RepCount & ".rtf"))
                            rep = Nothing
                        End If
                        ' Add critical angle vs elevation
                        rep = SubReport.InsertTrenchCriticalAngle_ElevationGraphWithSection(SLcomb(j), j, Today())
                        If rep IsNot Nothing Then
                            RepCount = RepCount + 1
                            rep.ExportOptions.Rtf.ExportMode = DevExpress.XtraPrinting.RtfExportMode.SingleFile
                            rep.ExportToRtf(TempFileLocation.Replace(".doc", RepCount & ".rtf"))
                            rep = Nothing
                        End If
                    End If
                Next
            End If
            '---------------------------------------------------------------------------------------------------
            'deal with sections related to individual design sections
            '------------------------------------------------------
            For ii = 0 To DesignSections.GetUpperBound(0)

                ' Design sections that are not calculated or not flagged for the report get no
                ' heading and no pieces at all.
                Dim currentSection As MOD_DesignSections.DesignSection = DesignSections(ii)
                If Not currentSection.IsCalculated Or Not currentSection.IncludeInReport Then
                    Continue For
                End If

                ' Set before the heading is built, so the heading and any builder that reads
                ' defaultDesignSectionIndex see this section's index.
                ReportContent.enableVariableReplacement = True
                ReportContent.defaultDesignSectionIndex = ii

                ' The heading is exported without a Nothing check, so dsHeading must return a
                ' report. Its number is recorded so the merge puts a break right after it.
                rep = SubReport.dsHeading(ii)
                RepCount = RepCount + 1
                repcountsOfAddedSketches.Add(RepCount)
                rep.ExportOptions.Rtf.ExportMode = DevExpress.XtraPrinting.RtfExportMode.SingleFile
                rep.ExportToRtf(TempFileLocation.Replace(".doc", RepCount & ".rtf"))
                rep = Nothing


                ' Second pass over the same template codes, now for design section ii. Several
                ' codes, such as 8, 12, 13, 14, 17 to 21, 68 and 71, also appeared in the first
                ' pass, so those sections are exported again after every included design section.
                For i = 0 To iMax
                    ReportContent.enableVariableReplacement = False
                    Select Case templ.sections.getSection(i)
                        Case 59
                            rep = SubReport.summaryPage(templ, ii, False, True, OptionIncludeWallElementsB)
                        Case 58
                            rep = SubReport.index(templ)
                        Case 66
                            rep = SubReport.seismic(ii)
                        Case 9
                            rep = SubReport.wallSections(ii, False)
                        Case 33
                            rep = SubReport.lineLoads(ii)
                        Case 34
                            rep = SubReport.surcharges(ii)
                        Case 76
                            rep = SubReport.MomentLoadsRep(ii)
                        Case 31
                            rep = SubReport.stageGraphs(templ, ii)
                        Case 72
                            rep = SubReport.surfaceSettlements(templ, ii)
                        Case 73
                            rep = SubReport.CloughDXH_Basal(templ, ii)
                        Case 74
                            rep = SubReport.CloughDX_Basal(templ, ii)
                        Case 41
                            ' Codes 41 to 46 all use shadingGraphs with the selector 0 to 5 in
                            ' code order. For example, code 43 passes 2.
                            rep = SubReport.shadingGraphs(0, ii)
                        Case 42
                            rep = SubReport.shadingGraphs(1, ii)
                        Case 43
                            rep = SubReport.shadingGraphs(2, ii)
                        Case 44
                            rep = SubReport.shadingGraphs(3, ii)
                        Case 45
                            rep = SubReport.shadingGraphs(4, ii)
                        Case 46
                            rep = SubReport.shadingGraphs(5, ii)
                        Case 35
                            rep = SubReport.prescribedConditions(ii)
                        Case 27
                            rep = SubReport.supportProperties(ii)
                        Case 37
                            ' Support-dependent results are built only when this design section
                            ' has supports. Soil-nail results further down follow the same rule
                            ' for SoilNails.
                            If (currentSection.Supports IsNot Nothing) Then
                                rep = SubReport.reactions(ii)
                            End If
                        Case 38
                            If (currentSection.Supports IsNot Nothing) Then
                                rep = SubReport.stressChecks(ii)
                            End If
                        Case 39
                            If (currentSection.Supports IsNot Nothing) Then
                                rep = SubReport.capacities(ii)
                            End If
                        Case 5
                            rep = SubReport.designCodes(ii)
                        Case 6
                            rep = SubReport.soilLayers
                        Case 7
                            rep = SubReport.soilTypes(ii)
                        Case 24
                            rep = SubReport.wallSections(ii, False)
                        ' Matched but produces nothing in the per-section pass.
                        Case 15
                        Case 25
                            rep = SubReport.stageSketches(ii)
                        Case 26
                            rep = SubReport.stageAssumptions(ii)
                        Case 30
                            rep = SubReport.detailResults(templ, ii)
                        Case 29
                            rep = SubReport.toeStability(ii)
                        Case 48
                            rep = SubReport.slopeAssumptions(ii)
                        Case 50
                            rep = SubReport.SlopedetailResults(templ, ii)
                        Case 67
                            If (currentSection.SoilNails IsNot Nothing) Then
                                rep = SubReport.SoilNaildetailResults(templ, ii)
                            End If
                        Case 70
                            If (currentSection.SoilNails IsNot Nothing) Then
                                rep = SubReport.SoilNaildetailResultsOneNail(templ, ii)
                            End If
                        Case 75
                            If (currentSection.SoilNails IsNot Nothing) Then
                                rep = SubReport.SoilNailResultGraphs(templ, ii)
                            End If

                        Case 49
                            rep = SubReport.stageSketchesSlope(ii)
                        Case 28
                            rep = SubReport.quickSummary(ii, True, True, templ)
                        Case 8
                            rep = SubReport.structuralMaterials()
                        Case 17
                            If (Footings IsNot Nothing) Then
                                rep = SubReport.footings()
                            End If
                        Case 20
                            If (PointLoads IsNot Nothing) Then
                                rep = SubReport.pointLoads
                            End If
                        Case 21
                            If (UniformAreaSurcharges IsNot Nothing) Then
                                rep = SubReport.areaLoads
                            End If
                        Case 19
                            If (Vehicles IsNot Nothing) Then
                                rep = SubReport.vehicles
                            End If
                        Case 18
                            If (Buildings IsNot Nothing) Then
                                rep = SubReport.buildings(templ)
                            End If
                        Case 12
                            rep = SubReport.struts()
                        Case 13
                            rep = SubReport.slabs()
                        Case 14
                            rep = SubReport.tiebacks()
                        Case 71
                            rep = SubReport.Helicals()
                        Case 68
                            rep = SubReport.waleSectionsReport(WaleSections)

                        Case 69
                            rep = SubReport.waleBeamsReport(currentSection, WaleSections)
                        ' Exports each calculated trench's detailed table directly inside the
                        ' case, as its own piece. This happens once for every included design
                        ' section that reaches this code.
                        Case 79
                            If SLcomb IsNot Nothing Then
                                Dim upperSL As Integer = SLcomb.GetUpperBound(0)

                                For j = 0 To upperSL Step 1
                                    If SLcomb(j).SLcombIsCalculated = True Then
                                        Dim reportDate As Date = Today
                                        rep = SubReport.InsertTrenchDetailedTable(SLcomb(j), j, reportDate)

                                        ' rep ends as Nothing after this inner export, so the
                                        ' shared export step below the Select does not write the
                                        ' last table a second time.
                                        If rep IsNot Nothing Then
                                            RepCount = RepCount + 1
                                            rep.ExportOptions.Rtf.ExportMode = DevExpress.XtraPrinting.RtfExportMode.SingleFile
                                            rep.ExportToRtf(TempFileLocation.Replace(".doc", RepCount & ".rtf"))
                                            rep = Nothing
                                        End If
                                    End If
                                Next
                            End If
                    End Select

                    ' The shared export step for the per-section pass. It follows the same
                    ' contiguous numbering rule as the first pass.
                    If rep IsNot Nothing Then
                        RepCount = RepCount + 1
                        rep.ExportOptions.Rtf.ExportMode = DevExpress.XtraPrinting.RtfExportMode.SingleFile
                        rep.ExportToRtf(TempFileLocation.Replace(".doc", RepCount & ".rtf"))
                        rep = Nothing
                    End If


                Next
            Next

            Dim objTypeWord As Object
            Dim objDoc As Object
            Dim objNewDoc As Object
            Dim objTable As Object
            Dim objTables As Object
            Dim intTableCount As Object
            Dim i2 As Integer

            ' Word is driven entirely by late binding through reflection. Property reads use
            ' GetProperty, and method calls use InvokeMethod.
            Dim objBindingAttr As System.Reflection.BindingFlags
            Dim objPropertyAttr As System.Reflection.BindingFlags
            objBindingAttr = Reflection.BindingFlags.InvokeMethod
            objPropertyAttr = Reflection.BindingFlags.GetProperty
            ' Word is started only after every piece exists on disk. An error before this point
            ' therefore leaves objWord as Nothing, and the Catch block then has nothing to quit.
            objWord = CreateObject("Word.Application")
            objDoc = objWord.GetType().InvokeMember("Documents", objBindingAttr Or objPropertyAttr, Nothing, objWord, Nothing)
            ' Documents.Add creates the empty document that all pieces are merged into.
            objNewDoc = objDoc.GetType().InvokeMember("Add", objBindingAttr Or objPropertyAttr, Nothing, objDoc, Nothing)

            Dim objRange As Object
            Dim objParagraphs As Object
            Dim objLastParagraph As Object
            Dim objInsertRange As Object

            ' Inserts pieces 0 through RepCount in number order. Each one goes into the range of
            ' the current last paragraph, so it lands at the end of what is already there.
            For i = 0 To RepCount
                ' If a piece fails, its error is shown and the loop moves on to the next number.
                ' The temp file for that piece is then left in place, because the Delete call
                ' comes after the insert.
                Try
                    objRange = objNewDoc.GetType().InvokeMember("Range", objBindingAttr, Nothing, objNewDoc, Nothing)
                    objParagraphs = objRange.GetType().InvokeMember("Paragraphs", objPropertyAttr, Nothing, objRange, Nothing)
                    objLastParagraph = objParagraphs.GetType().InvokeMember("Last", objPropertyAttr, Nothing, objParagraphs, Nothing)
                    objInsertRange = objLastParagraph.GetType().InvokeMember("Range", objPropertyAttr, Nothing, objLastParagraph, Nothing)
                    objInsertRange.GetType().InvokeMember("InsertFile", objBindingAttr, Nothing, objInsertRange, New Object() {TempFileLocation.Replace(".doc", i & ".rtf")})

                    ' After the cover page and each design-section heading, a new paragraph is
                    ' added first. The break then goes into that fresh last paragraph, so it
                    ' follows the inserted piece rather than splitting it.
                    If repcountsOfAddedSketches.Contains(i) Then
                        objRange = objNewDoc.GetType().InvokeMember("Range", objBindingAttr, Nothing, objNewDoc, Nothing)
                        objParagraphs = objRange.GetType().InvokeMember("Paragraphs", objPropertyAttr, Nothing, objRange, Nothing)
                        objParagraphs.GetType().InvokeMember("Add", objBindingAttr, Nothing, objParagraphs, Nothing)

                        objRange = objNewDoc.GetType().InvokeMember("Range", objBindingAttr, Nothing, objNewDoc, Nothing)
                        objParagraphs = objRange.GetType().InvokeMember("Paragraphs", objPropertyAttr, Nothing, objRange, Nothing)
                        objLastParagraph = objParagraphs.GetType().InvokeMember("Last", objPropertyAttr, Nothing, objParagraphs, Nothing)
                        objInsertRange = objLastParagraph.GetType().InvokeMember("Range", objPropertyAttr, Nothing, objLastParagraph, Nothing)
                        ' InsertBreak is called with no arguments, so Word inserts its default
                        ' break type.
                        objInsertRange.GetType().InvokeMember("InsertBreak", objBindingAttr, Nothing, objInsertRange, Nothing)
                    End If

                    ' Each temp piece is removed once it has been merged, so the folder holds only
                    ' pieces not yet processed.
                    System.IO.File.Delete(TempFileLocation.Replace(".doc", i & ".rtf"))
                Catch ex As Exception
                    MessageBox.Show(ex.ToString)
                End Try
            Next

            ' These are kept as Object so they can be passed straight into the late-bound argument
            ' arrays.
            Dim paragraphsAlignment As Object = Microsoft.Office.Interop.Word.WdParagraphAlignment.wdAlignParagraphRight
            Dim oFIELDNAME_1 As Object = Microsoft.Office.Interop.Word.WdFieldType.wdFieldPage
            Dim oFIELDNAME_2 As Object = Microsoft.Office.Interop.Word.WdFieldType.wdFieldNumPages

            ' A failure while building the header is shown but does not stop the export. The
            ' document is still adjusted and saved without a header.
            Try

                Dim arrArguments(0) As Object
                Dim arrParameters(1) As Object

                Dim objActiveWindow As Object = objWord.GetType().InvokeMember("ActiveWindow", objPropertyAttr, Nothing, objWord, Nothing)
                Dim objActivePane As Object = objActiveWindow.GetType().InvokeMember("ActivePane", objPropertyAttr, Nothing, objActiveWindow, Nothing)
                Dim objView As Object = objActivePane.GetType().InvokeMember("View", objPropertyAttr, Nothing, objActivePane, Nothing)

                ' Moving the view to the current page header makes the following Selection calls
                ' write into the header instead of the body.
                arrArguments(0) = Microsoft.Office.Interop.Word.WdSeekView.wdSeekCurrentPageHeader
                objView.GetType().InvokeMember("SeekView", Reflection.BindingFlags.SetProperty, Nothing, objView, arrArguments)

                Dim objPaneSelection As Object = objActivePane.GetType().InvokeMember("Selection", objPropertyAttr, Nothing, objActivePane, Nothing)
                Dim objSelParagraphs As Object = objActivePane.GetType().InvokeMember("Paragraphs", objPropertyAttr, Nothing, objPaneSelection, Nothing)

                ' Right-aligns the header paragraph before the fields are added.
                arrArguments(0) = paragraphsAlignment
                objSelParagraphs.GetType().InvokeMember("Alignment", Reflection.BindingFlags.SetProperty, Nothing, objSelParagraphs, arrArguments)

                Dim objSelection As Object
                Dim objSelRange As Object
                Dim objFields As Object

                ' The selection is read again before each step, because typing and adding fields
                ' move it. The sequence PAGE, " / ", NUMPAGES produces text such as "3 / 12".
                objSelection = objActiveWindow.GetType().InvokeMember("Selection", objPropertyAttr, Nothing, objActiveWindow, Nothing)
                objSelRange = objSelection.GetType().InvokeMember("Range", objBindingAttr Or objPropertyAttr, Nothing, objSelection, Nothing)
                objFields = objSelection.GetType().InvokeMember("Fields", objPropertyAttr, Nothing, objSelection, Nothing)
                arrParameters(0) = objSelRange
                arrParameters(1) = oFIELDNAME_1
                objFields.GetType().InvokeMember("Add", objBindingAttr, Nothing, objFields, arrParameters)

                objSelection = objActiveWindow.GetType().InvokeMember("Selection", objPropertyAttr, Nothing, objActiveWindow, Nothing)
                arrArguments(0) = " / "
                objSelection.GetType().InvokeMember("TypeText", objBindingAttr, Nothing, objSelection, arrArguments)

                objSelection = objActiveWindow.GetType().InvokeMember("Selection", objPropertyAttr, Nothing, objActiveWindow, Nothing)
                objSelRange = objSelection.GetType().InvokeMember("Range", objBindingAttr Or objPropertyAttr, Nothing, objSelection, Nothing)
                objFields = objSelection.GetType().InvokeMember("Fields", objPropertyAttr, Nothing, objSelection, Nothing)
                arrParameters(0) = objSelRange
                arrParameters(1) = oFIELDNAME_2
                objFields.GetType().InvokeMember("Add", objBindingAttr, Nothing, objFields, arrParameters)

            Catch ex As Exception
                MessageBox.Show(ex.ToString)
            End Try

            ' Word collections are 1-based, so the loop runs from 1 to Count and skips entirely
            ' when the document has no tables.
            objTables = objNewDoc.GetType().InvokeMember("Tables", objPropertyAttr, Nothing, objNewDoc, Nothing)
            intTableCount = objTables.GetType().InvokeMember("Count", objPropertyAttr, Nothing, objTables, Nothing)


            For i2 = 1 To intTableCount
                objTable = objTables.GetType().InvokeMember("Item", objBindingAttr, Nothing, objTables, New Object() {i2})
                ' Fits each table to the window width and lets it keep auto-fitting. Cell padding
                ' is 2 points on each side, and row height is set to automatic so rows shrink or
                ' grow with their content.
                objTable.GetType().InvokeMember("AutoFitBehavior", objBindingAttr, Nothing, objTable, New Object() {Microsoft.Office.Interop.Word.WdAutoFitBehavior.wdAutoFitWindow})
                objTable.GetType().InvokeMember("AllowAutoFit", Reflection.BindingFlags.SetProperty, Nothing, objTable, New Object() {True})
                objTable.GetType().InvokeMember("LeftPadding", Reflection.BindingFlags.SetProperty, Nothing, objTable, New Object() {2})
                objTable.GetType().InvokeMember("RightPadding", Reflection.BindingFlags.SetProperty, Nothing, objTable, New Object() {2})

                Dim objRows As Object = objTable.GetType().InvokeMember("Rows", objPropertyAttr, Nothing, objTable, Nothing)
                objRows.GetType().InvokeMember("HeightRule", Reflection.BindingFlags.SetProperty, Nothing, objRows, New Object() {Microsoft.Office.Interop.Word.WdRowHeightRule.wdRowHeightAuto})

            Next

            ' Saves under the caller's fileName and then quits Word, so nothing stays open after a
            ' successful run.
            objNewDoc.GetType().InvokeMember("SaveAs", objBindingAttr, Nothing, objNewDoc, New Object() {fileName})
            objWord.GetType().InvokeMember("Quit", objBindingAttr, Nothing, objWord, Nothing)

            Return True
        Catch ex As Exception
            ' This catches errors from any phase. It quits Word without saving, only if Word was
            ' started, and ignores a failure of Quit itself.
            MessageBox.Show(ex.ToString)
            If objWord IsNot Nothing Then
                Try
                    objWord.GetType().InvokeMember("Quit", Reflection.BindingFlags.InvokeMethod, Nothing, objWord, New Object() {Microsoft.Office.Interop.Word.WdSaveOptions.wdDoNotSaveChanges})
                Catch
                End Try
            End If
            Return False
        End Try
    End Function

#End Region

    ''' <summary>
    ''' Makes sure FRM_Reports.defaultTemplate exists before the all-design-section quick summary is
    ''' built. The result is whatever createReportQuickSummaryAllDS returns, including Nothing.
    ''' </summary>
    Public Function createQuickSummaryAllDSReport(ByRef rep As MOD_Reports.PrintReport) As XtraReport

        If FRM_Reports.defaultTemplate Is Nothing Then FRM_Reports.defaultTemplate = New ReportTemplate()
        Return createReportQuickSummaryAllDS()

    End Function

    ''' <summary>
    ''' Returns the quick summary across all design sections with single-file RTF export already
    ''' set. Any exception is swallowed and the function returns Nothing instead.
    ''' </summary>
    Public Function createReportQuickSummaryAllDS() As XtraReport
        Try


            Dim QuickSummReport As XtraReport
            QuickSummReport = SubReport.quickSummaryAllDS()
            QuickSummReport.ExportOptions.Rtf.ExportMode = DevExpress.XtraPrinting.RtfExportMode.SingleFile


            Return QuickSummReport
        Catch ex As Exception

        End Try
        Return Nothing
    End Function
    ''' <summary>
    ''' Ensures the default template exists, then delegates to createReportQuickSummary for design
    ''' section dsIndex. It passes withSketch through and always sets the third argument to True.
    ''' </summary>
    Public Function createQuickSummaryReport(ByVal dsIndex As Integer, ByRef rep As MOD_Reports.PrintReport, ByVal withSketch As Boolean) As XtraReport

        If FRM_Reports.defaultTemplate Is Nothing Then FRM_Reports.defaultTemplate = New ReportTemplate()
        Return createReportQuickSummary(dsIndex, withSketch, True)

    End Function



End Module
