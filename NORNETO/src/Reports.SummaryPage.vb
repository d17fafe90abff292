' Builds the Summary page of a report as a DevExpress XtraReport. It feeds an XtraReportBuilder a
' title, a run of bordered tables and an optional stage sketch, then returns the builder's report,
' or Nothing if any step throws. OptionIncludeGlobal adds tables covering every design section.
' OptionIncludeLocalDS adds a page break, a sketch of the last stage, a quickSummary subreport and
' detailed tables for the section at dsIndex. Every table block follows one order: a generator
' fills the shared tableData1 array (first index column, second index row), tableWidth is resized
' to its columns, Utils.addHeaderRow inserts header rows that are then labelled, and addTable
' renders the result. While the sketch is drawn, display settings in ModMain and the section's
' axis auto-scale flags are changed and then restored.
Partial Module Reports

    Partial Public Class SubReport

#Region "summaryPage"
        ''' <summary>
        ''' templ is used only when it is passed on to quickSummary. OptionIncludeWallElementsB is
        ''' forwarded to the extended-view generators and to the reinforcement generator. dsIndex is
        ''' raised to 0 if negative but has no upper clamp, so an index past the last design section
        ''' raises inside the outer Try and the function returns Nothing.
        ''' </summary>
        Shared Function summaryPage( _
        ByRef templ As ReportTemplate _
        , ByVal dsIndex As Integer _
        , ByVal OptionIncludeGlobal As Boolean _
        , ByVal OptionIncludeLocalDS As Boolean _
        , ByVal OptionIncludeWallElementsB As Boolean _
        ) As DevExpress.XtraReports.UI.XtraReport

            ' Pixel height of the sketch bitmap. It is taller than the 650-pixel page bounds given
            ' to PrintPageEventArgs below, so the bitmap keeps room under the drawn area.
            Const sketchHeight As Integer = 720

            ' Any exception not handled by one of the inner Try blocks abandons the whole page:
            ' control jumps to the final Catch, which returns Nothing rather than a partly built
            ' report.
            Try

                ' The builder lays out items in the order the add calls are made, so the order of
                ' the blocks below is the order they appear on the page; getReport at the end
                ' turns the accumulated items into the result.
                Dim repBuild As New XtraReportBuilder

                'summary ---------------------

                Dim line As DevExpress.XtraReports.UI.XRLabel
                ' Receives column slices of the wide force table, so each slice fits a page width
                ' as its own table.
                Dim tableData2(,) As String

                Dim pageTitle As String
                pageTitle = "Summary"

                'report title
                Dim currentProjectFilename As String
                ' The shortened file name is used only in the info rectangle drawn on the sketch.
                currentProjectFilename = ModMain.MyProjectFilename
                ' Names over 60 characters keep their first 5 characters, then "..", then their
                ' last 60. For example, a 100-character name becomes 5 + 2 + 60 = 67 characters,
                ' with the end of the path kept intact.
                If currentProjectFilename.Length > 60 Then
                    currentProjectFilename = ModMain.MyProjectFilename.Substring(0, 5) + ".." + _
                        ModMain.MyProjectFilename.Substring(currentProjectFilename.Length - 60)
                End If

                'ensure range of 0,(...,Ndesign-1)
                dsIndex = Math.Max(dsIndex, 0)

                ' The page break is inserted ahead of the title only when local section content is
                ' requested, so that content starts on a new page.
                If OptionIncludeLocalDS Then repBuild.addPageBreak()

                ' The page title line spans width 600 and gets a 2-unit bottom border, which draws
                ' a rule under the heading; its text comes from the "title" block for the page
                ' title.
                line = repBuild.addLine(SECTION_TITLE_LEFT, 600, _
                    ReportContent.getBlock(pageTitle, "title"), _
                    SECTION_TITLE_FONT)
                line.Borders = DevExpress.XtraPrinting.BorderSide.Bottom
                line.BorderWidth = 2

                ' The intro paragraph is the "text" block of the same page title, written below
                ' the heading after a small gap.
                repBuild.addSpace(4)
                repBuild.addLines(0, ReportContent.getBlock(pageTitle, "text"), _
                    SECTION_TEXT_FONT)

                Dim colCount As Integer : colCount = 0
                ' This stays Nothing until the first ReDim Preserve, which in Visual Basic
                ' allocates a new array when the variable is Nothing. Later blocks resize the same
                ' array rather than creating a new one.
                Dim tableWidth() As Integer : tableWidth = Nothing
                Dim tableData1(,) As String : tableData1 = Nothing

                ' This array is filled only by the soil properties block, as the second table that
                ' generator returns alongside tableData1.
                Dim tableData1wall(,) As String
                Dim tableWidthR() As Integer
                Dim colCountR As Integer

                'global elements geometry
                If OptionIncludeGlobal Then

                    ' The generator refills tableData1 with one column per quantity and one row
                    ' per design section. The column count is read before addHeaderRow, which adds
                    ' rows rather than columns, so the widths stay aligned.
                    Call MOD_DesignSections.CreateSummaryTableAllDesignSections(ModMain.DesignSections, tableData1)
                    colCount = tableData1.GetUpperBound(0)
                    ReDim Preserve tableWidth(colCount)
                    For n = 0 To colCount
                        tableWidth(n) = 160
                    Next
                    ' Column 0 (row labels) and the last column get 200, columns 1 to 3 get 130,
                    ' and any others keep 160. The table therefore needs at least four columns,
                    ' and the label lines below write up to column 7.
                    tableWidth(0) = 200 : tableWidth(1) = 130 : tableWidth(2) = 130 : tableWidth(3) = 130
                    tableWidth(tableWidth.GetUpperBound(0)) = 200

                    ' Two header rows are inserted: row 0 takes each column's name and row 1 takes
                    ' its unit or a second label line.
                    Utils.addHeaderRow(tableData1, 2)

                    ' Column 0 holds row labels, so both of its header cells are left blank.
                    tableData1(0, 0) = "" : tableData1(0, 1) = ""

                    ' Unit strings are built from GeneralInfo units, so the headers follow the
                    ' project's chosen unit system; for example, UnitF and UnitL give
                    ' "(UnitF/UnitL)".
                    tableData1(1, 0) = lstr(505) : tableData1(1, 1) = "(" & GeneralInfo.UnitM & "/" & GeneralInfo.UnitL & ")"
                    tableData1(2, 0) = lstr(506) : tableData1(2, 1) = "(" & GeneralInfo.UnitF & "/" & GeneralInfo.UnitL & ")"
                    tableData1(3, 0) = lstr(507) : tableData1(3, 1) = "(" & GeneralInfo.UnitD & ")"
                    tableData1(4, 0) = lstr(508) : tableData1(4, 1) = lstr(509) & " (" & GeneralInfo.UnitF & "/" & GeneralInfo.UnitL & ")"
                    tableData1(5, 0) = lstr(510) : tableData1(5, 1) = lstr(511)
                    tableData1(6, 0) = lstr(512) : tableData1(6, 1) = lstr(513)
                    tableData1(7, 0) = lstr(514) : tableData1(7, 1) = "" 'dswater

                    repBuild.addSpace(2)
                    repBuild.addLine(16, lstr(504), TABLE_TITLE_FONT)
                    repBuild.addTable(0, tableWidth, tableData1, _
                    DevExpress.XtraPrinting.BorderSide.Left Or
                     DevExpress.XtraPrinting.BorderSide.Bottom Or
                     DevExpress.XtraPrinting.BorderSide.Top Or
                     DevExpress.XtraPrinting.BorderSide.Right,
                    TABLE_FONT, 2, True)

                End If

                'global elements forces
                If OptionIncludeGlobal Then
                    ' The extended view refills tableData1 with many quantity columns for all
                    ' design sections. The wall-elements flag is passed through unchanged.
                    Call CreateSummaryTableAllDesignSectionsExtendedView(ModMain.DesignSections, tableData1, OptionIncludeWallElementsB)

                    Call Utils.addHeaderRow(tableData1, 2)

                    ' The row count is taken after the two header rows are inserted, so every
                    ' slice below copies both headers plus all data rows.
                    Dim firstRows As Integer : firstRows = tableData1.GetUpperBound(1) + 1

                    tableData1(0, 0) = "" : tableData1(0, 1) = ""
                    tableData1(1, 0) = lstr(519) : tableData1(1, 1) = ""
                    tableData1(2, 0) = lstr(520) : tableData1(2, 1) = "(" & GeneralInfo.UnitD & ")"
                    tableData1(3, 0) = lstr(521) : tableData1(3, 1) = "(" & GeneralInfo.UnitD & ")"
                    tableData1(4, 0) = lstr(522) : tableData1(4, 1) = "(" & GeneralInfo.UnitM & "/" & GeneralInfo.UnitL & ")"
                    tableData1(5, 0) = lstr(523) : tableData1(5, 1) = "(" & GeneralInfo.UnitM & ")"
                    tableData1(6, 0) = lstr(524) : tableData1(6, 1) = "(" & GeneralInfo.UnitF & "/" & GeneralInfo.UnitL & ")"
                    tableData1(7, 0) = lstr(525) : tableData1(7, 1) = "(" & GeneralInfo.UnitF & ")"
                    tableData1(8, 0) = lstr(526) : tableData1(8, 1) = lstr(527)
                    tableData1(9, 0) = lstr(528) : tableData1(9, 1) = lstr(529)
                    tableData1(10, 0) = lstr(530) : tableData1(10, 1) = lstr(531)
                    tableData1(11, 0) = lstr(532) : tableData1(11, 1) = lstr(533)
                    tableData1(12, 0) = lstr(534) : tableData1(12, 1) = lstr(535)
                    tableData1(13, 0) = lstr(536) : tableData1(13, 1) = lstr(537) & " (" & GeneralInfo.UnitF & "/" & GeneralInfo.UnitL & ")"
                    tableData1(SECTION_TEXT_HEIGHT, 0) = lstr(536) : tableData1(SECTION_TEXT_HEIGHT, 1) = lstr(537) & " (" & GeneralInfo.UnitF & ")"
                    tableData1(15, 0) = lstr(538) : tableData1(15, 1) = lstr(539)
                    tableData1(16, 0) = lstr(540) : tableData1(16, 1) = lstr(541)
                    tableData1(17, 0) = lstr(542) : tableData1(17, 1) = lstr(543)
                    tableData1(18, 0) = lstr(544) : tableData1(18, 1) = lstr(545)
                    tableData1(19, 0) = lstr(546) : tableData1(19, 1) = lstr(547)
                    tableData1(SECTION_TITLE_HEIGHT, 0) = lstr(548) : tableData1(SECTION_TITLE_HEIGHT, 1) = lstr(549)
                    tableData1(21, 0) = lstr(550) : tableData1(21, 1) = lstr(551)
                    tableData1(22, 0) = lstr(552) : tableData1(22, 1) = lstr(553)
                    tableData1(23, 0) = lstr(554) : tableData1(23, 1) = lstr(555)
                    tableData1(SECTION_TITLE_LEFT, 0) = lstr(556) : tableData1(SECTION_TITLE_LEFT, 1) = lstr(557)
                    tableData1(25, 0) = lstr(558) : tableData1(25, 1) = lstr(559)

                    ' These two header names are literal strings rather than lstr lookups, so they
                    ' are not localized.
                    tableData1(26, 0) = "Qflow" : tableData1(26, 1) = "(" & GeneralInfo.UnitL & "3/hr)"
                    tableData1(27, 0) = "FSslope" : tableData1(27, 1) = " "

                    repBuild.addSpace(2)
                    repBuild.addLine(16, lstr(517), TABLE_TITLE_FONT)

                    ' Six widths, indices 0 to 5, match the six columns taken by the first slice;
                    ' the label column and the column after it are widened to 180.
                    colCount = 5
                    ReDim Preserve tableWidth(colCount)
                    For n = 0 To colCount
                        tableWidth(n) = 100
                    Next
                    tableWidth(0) = 180 : tableWidth(1) = 180

                    ' The first slice takes columns 0 to 5 across all firstRows rows and renders
                    ' them as one table.
                    tableData2 = Utils.getSubArray(tableData1, 0, 0, 6, firstRows)

                    repBuild.addTable(0, tableWidth, tableData2, _
                        DevExpress.XtraPrinting.BorderSide.Left Or
                         DevExpress.XtraPrinting.BorderSide.Bottom Or
                         DevExpress.XtraPrinting.BorderSide.Top Or
                         DevExpress.XtraPrinting.BorderSide.Right,
                        TABLE_FONT, 2, True)

                    colCount = 6 : ReDim Preserve tableWidth(colCount)
                    For n = 0 To colCount
                        tableWidth(n) = 110
                    Next
                    tableWidth(0) = 200 : tableWidth(6) = 120

                    ' Each following slice starts at the column the previous slice ended on, here
                    ' column 5, and overwrites that first column with the row labels from column
                    ' 0. The result is that every slice is readable on its own and no data column
                    ' repeats.
                    tableData2 = Utils.getSubArray(tableData1, 5, 0, 7, firstRows)
                    For n = 0 To firstRows - 1
                        tableData2(0, n) = tableData1(0, n)
                    Next

                    repBuild.addTable(0, tableWidth, tableData2, _
                        DevExpress.XtraPrinting.BorderSide.Left Or
                         DevExpress.XtraPrinting.BorderSide.Bottom Or
                         DevExpress.XtraPrinting.BorderSide.Top Or
                         DevExpress.XtraPrinting.BorderSide.Right,
                        TABLE_FONT, 2, True)

                    colCount = 6 : ReDim Preserve tableWidth(colCount)
                    For n = 0 To colCount
                        tableWidth(n) = 220
                    Next
                    tableWidth(0) = 250

                    ' The third slice starts at column 11, the last column of the second slice (5
                    ' + 7 - 1), and takes seven columns, showing 12 to 17 next to the labels.
                    tableData2 = Utils.getSubArray(tableData1, 11, 0, 7, firstRows)
                    For n = 0 To firstRows - 1
                        tableData2(0, n) = tableData1(0, n)
                    Next
                    repBuild.addTable(0, tableWidth, tableData2, _
                         DevExpress.XtraPrinting.BorderSide.Left Or
                         DevExpress.XtraPrinting.BorderSide.Bottom Or
                         DevExpress.XtraPrinting.BorderSide.Top Or
                         DevExpress.XtraPrinting.BorderSide.Right,
                        TABLE_FONT, 2, True)

                    colCount = 7 : ReDim Preserve tableWidth(colCount)
                    For n = 0 To colCount
                        tableWidth(n) = 250
                    Next

                    ' The fourth slice starts at 17 and takes eight columns, so it needs an
                    ' eight-entry width array; colCount 7 gives indices 0 to 7.
                    tableData2 = Utils.getSubArray(tableData1, 17, 0, 8, firstRows)
                    For n = 0 To firstRows - 1
                        tableData2(0, n) = tableData1(0, n)
                    Next
                    repBuild.addTable(0, tableWidth, tableData2, _
                         DevExpress.XtraPrinting.BorderSide.Left Or
                         DevExpress.XtraPrinting.BorderSide.Bottom Or
                         DevExpress.XtraPrinting.BorderSide.Top Or
                         DevExpress.XtraPrinting.BorderSide.Right,
                        TABLE_FONT, 2, True)

                    colCount = 3 : ReDim Preserve tableWidth(colCount)
                    For n = 0 To colCount
                        tableWidth(n) = 250
                    Next

                    ' The last slice starts at the column labelled through SECTION_TITLE_LEFT
                    ' above and takes four columns, which covers the remaining headers up to
                    ' FSslope.
                    tableData2 = Utils.getSubArray(tableData1, SECTION_TITLE_LEFT, 0, 4, firstRows)
                    For n = 0 To firstRows - 1
                        tableData2(0, n) = tableData1(0, n)
                    Next
                    repBuild.addTable(0, tableWidth, tableData2, _
                         DevExpress.XtraPrinting.BorderSide.Left Or
                         DevExpress.XtraPrinting.BorderSide.Bottom Or
                         DevExpress.XtraPrinting.BorderSide.Top Or
                         DevExpress.XtraPrinting.BorderSide.Right,
                        TABLE_FONT, 2, True)

                End If

                'global safety factors
                If OptionIncludeGlobal Then
                    ' The global safety factor results are turned into strings in tableData1. The
                    ' columns are sized from that result before a single header row is added.
                    Call MOD_GlobalResults.GlobalResultSummary.PassResultsToString(MOD_GlobalResults.GlobalResultSummary, tableData1)
                    colCount = tableData1.GetUpperBound(0)
                    ReDim Preserve tableWidth(colCount)
                    For n = 0 To colCount
                        tableWidth(n) = 120
                    Next : tableWidth(0) = 200

                    ' With one header row, only row 0 gets labels. Columns 1 to 5 are labelled, so
                    ' the result must have at least six columns or the assignment throws and the
                    ' page becomes Nothing.
                    Utils.addHeaderRow(tableData1)
                    tableData1(0, 0) = ""
                    tableData1(1, 0) = lstr(464) : tableData1(2, 0) = lstr(465)
                    tableData1(3, 0) = lstr(466) : tableData1(4, 0) = lstr(467)
                    tableData1(5, 0) = lstr(468)
                    repBuild.addSpace(2)
                    repBuild.addLine(16, lstr(469), TABLE_TITLE_FONT) 'FS
                    repBuild.addTable(0, tableWidth, tableData1, _
                         DevExpress.XtraPrinting.BorderSide.Left Or
                         DevExpress.XtraPrinting.BorderSide.Bottom Or
                         DevExpress.XtraPrinting.BorderSide.Top Or
                         DevExpress.XtraPrinting.BorderSide.Right,
                        TABLE_FONT, 1, True)
                End If

                'support safety factors
                If OptionIncludeGlobal Then
                    ' Support safety factors use the same column labels and widths as the global
                    ' table; only the data source and the title differ.
                    Call MOD_GlobalResults.GlobalResultSummary.PassSupportResultsToString(MOD_GlobalResults.GlobalResultSummary, tableData1)
                    colCount = tableData1.GetUpperBound(0)
                    ReDim Preserve tableWidth(colCount)
                    For n = 0 To colCount
                        tableWidth(n) = 120
                    Next
                    Utils.addHeaderRow(tableData1)
                    tableWidth(0) = 200
                    tableData1(0, 0) = ""
                    tableData1(1, 0) = lstr(464) : tableData1(2, 0) = lstr(465)
                    tableData1(3, 0) = lstr(466) : tableData1(4, 0) = lstr(467)
                    tableData1(5, 0) = lstr(468)
                    repBuild.addSpace(2)
                    repBuild.addLine(16, lstr(470), TABLE_TITLE_FONT) 'FS
                    repBuild.addTable(0, tableWidth, tableData1, _
                         DevExpress.XtraPrinting.BorderSide.Left Or
                         DevExpress.XtraPrinting.BorderSide.Bottom Or
                         DevExpress.XtraPrinting.BorderSide.Top Or
                         DevExpress.XtraPrinting.BorderSide.Right,
                        TABLE_FONT, 1, True)
                End If

                'wall safety factors
                If OptionIncludeGlobal Then
                    ' Wall safety factors follow the same layout.
                    Call MOD_GlobalResults.GlobalResultSummary.PassWallResultsToString(MOD_GlobalResults.GlobalResultSummary, tableData1)
                    colCount = tableData1.GetUpperBound(0)
                    ReDim Preserve tableWidth(colCount)
                    For n = 0 To colCount
                        tableWidth(n) = 120
                    Next
                    tableWidth(0) = 200
                    Utils.addHeaderRow(tableData1)
                    tableData1(0, 0) = ""
                    tableData1(1, 0) = lstr(464) : tableData1(2, 0) = lstr(465)
                    tableData1(3, 0) = lstr(466) : tableData1(4, 0) = lstr(467)
                    tableData1(5, 0) = lstr(468)
                    ' This overrides the 200 set above, so the label column of the wall table ends
                    ' up 180 wide.
                    tableWidth(0) = 180
                    repBuild.addSpace(2)
                    repBuild.addLine(16, lstr(471), TABLE_TITLE_FONT) 'FS
                    repBuild.addTable(0, tableWidth, tableData1, _
                         DevExpress.XtraPrinting.BorderSide.Left Or
                        DevExpress.XtraPrinting.BorderSide.Bottom Or
                         DevExpress.XtraPrinting.BorderSide.Top Or
                         DevExpress.XtraPrinting.BorderSide.Right,
                        TABLE_FONT, 1, True)

                End If

                'wall stresses, each design section
                If OptionIncludeGlobal Then
                    ' Wall moment values are produced with one column per design section after
                    ' column 0. The fixed arguments 0, -1 and 0 are passed as they stand.
                    Call MOD_DesignSections.CreateSummaryTableWallMvsStage(ModMain.DesignSections, 0, -1, tableData1, 0)
                    colCount = tableData1.GetUpperBound(0)
                    ReDim Preserve tableWidth(colCount)
                    Utils.addHeaderRow(tableData1)
                    For n = 0 To colCount
                        tableWidth(n) = 120
                        If n >= 1 Then
                            ' Column n shows design section n-1, for example column 1 is "DS: 0".
                            ' The label goes into the header row added above; the stage rows follow it.
                            tableData1(n, 0) = "DS: " & (n - 1)
                        End If
                    Next
                    tableWidth(0) = 220
                    tableData1(0, 0) = lstr(475)
                    repBuild.addSpace(2)
                    repBuild.addLine(16, lstr(472), TABLE_TITLE_FONT)
                    repBuild.addTable(0, tableWidth, tableData1, _
                        DevExpress.XtraPrinting.BorderSide.Left Or DevExpress.XtraPrinting.BorderSide.Bottom _
                        Or DevExpress.XtraPrinting.BorderSide.Top Or DevExpress.XtraPrinting.BorderSide.Right, TABLE_FONT, 1, True)
                End If

                ' Wall shear values use the same per-section column labelling as the moment table
                ' above, with 130-wide data columns and a 200-wide label column.
                If OptionIncludeGlobal Then
                    Call MOD_DesignSections.CreateSummaryTableWallVvsStage(ModMain.DesignSections, 0, -1, tableData1, 0, True)
                    colCount = tableData1.GetUpperBound(0)
                    ReDim Preserve tableWidth(colCount)
                    Utils.addHeaderRow(tableData1)
                    For n = 0 To colCount
                        tableWidth(n) = 130
                        If n >= 1 Then
                            tableData1(n, 0) = "DS: " & (n - 1)
                        End If
                    Next
                    tableWidth(0) = 200
                    tableData1(0, 0) = lstr(475)
                    repBuild.addSpace(2)
                    repBuild.addLine(16, lstr(503), TABLE_TITLE_FONT)
                    repBuild.addTable(0, tableWidth, tableData1, _
                        DevExpress.XtraPrinting.BorderSide.Left Or DevExpress.XtraPrinting.BorderSide.Bottom _
                        Or DevExpress.XtraPrinting.BorderSide.Top Or DevExpress.XtraPrinting.BorderSide.Right, TABLE_FONT, 1, True)

                End If

                'global force supports
                If OptionIncludeGlobal Then
                    ' Support forces for all sections are built per stage, with columns labelled
                    ' by section the same way.
                    Call MOD_DesignSections.CreateSummaryTableSupportRLvsStage(ModMain.DesignSections, -1, tableData1, 0)
                    colCount = tableData1.GetUpperBound(0)
                    ReDim Preserve tableWidth(colCount)
                    Utils.addHeaderRow(tableData1)
                    For n = 0 To colCount
                        tableWidth(n) = 120
                        If n >= 1 Then
                            tableData1(n, 0) = "DS: " & (n - 1)
                        End If
                    Next
                    ' Column 1 is narrowed to 100. This needs at least two columns; with only
                    ' column 0 the index throws and the outer Catch returns Nothing.
                    tableWidth(0) = 280 : tableWidth(1) = 100
                    tableData1(0, 0) = lstr(475)
                    repBuild.addSpace(10)
                    repBuild.addLine(16, lstr(474), TABLE_TITLE_FONT) 'max support forces
                    repBuild.addTable(0, tableWidth, tableData1, _
                         DevExpress.XtraPrinting.BorderSide.Left Or
                         DevExpress.XtraPrinting.BorderSide.Bottom Or
                         DevExpress.XtraPrinting.BorderSide.Top Or
                         DevExpress.XtraPrinting.BorderSide.Right,
                         TABLE_FONT, 1, True)

                End If

                ' All remaining blocks work on this one section, chosen by the clamped dsIndex.
                Dim design As MOD_DesignSections.DesignSection

                Dim Ds_stage_list As Integer 'last stage index

                design = DesignSections(dsIndex)
                ' This is the last stage index, used below to sketch the final stage only.
                Ds_stage_list = design.Stages.GetUpperBound(0)

                'sketch of the last stage
                Dim separateReportForEachStageB As Boolean = True

                ' separateReportForEachStageB is fixed at True, so only OptionIncludeLocalDS
                ' decides whether the sketch and subreport are added.
                If separateReportForEachStageB And OptionIncludeLocalDS Then

                    ' The sketch is drawn off-screen: a Graphics on the bitmap is wrapped in
                    ' PrintPageEventArgs, so the same drawing routine used for printing draws into
                    ' the image.
                    Dim bm As New System.Drawing.Bitmap(600, sketchHeight)
                    Dim bmg As System.Drawing.Graphics = System.Drawing.Graphics.FromImage(bm)
                    Dim bmg_e As New System.Drawing.Printing.PrintPageEventArgs(bmg, New System.Drawing.Rectangle(0, 0, 600, 650), _
                                    New System.Drawing.Rectangle(0, 0, 600, 650), Nothing)

                    'backup display settings
                    Dim tempshow_envelopes As Boolean = Show_Envelopes
                    ' Show_Envelopes, Show_KpKaValues and every DrawMyResults entry are global
                    ' settings the sketch changes. They are copied here so the user's screen
                    ' settings can be put back after drawing.
                    Dim tempshow_KpKaValues As Boolean = Show_KpKaValues
                    Dim tempDrawMyResults() As Boolean
                    ReDim tempDrawMyResults(ModMain.DrawMyResults.GetUpperBound(0))
                    For i = 0 To ModMain.DrawMyResults.GetUpperBound(0)
                        tempDrawMyResults(i) = ModMain.DrawMyResults(i)
                    Next

                    ' The section's auto-scale flags are saved and then forced on, so the report
                    ' sketch fits its content whatever scale the user set.
                    Dim showGlobGlobAutoScaleB As Boolean = design.GlobalXY.UseAutoScale
                    Dim showGlobGlobAutoScaleXB As Boolean = design.GlobalXY.UseAutoScaleX
                    Dim showGlobGlobAutoScaleYB As Boolean = design.GlobalXY.UseAutoScaleY
                    design.GlobalXY.UseAutoScale = True
                    design.GlobalXY.UseAutoScaleX = True
                    design.GlobalXY.UseAutoScaleY = True
                    Show_KpKaValues = False

                    Try
                        ' Entry 8 of the result-drawing switches is forced on for the report
                        ' sketch only; the loop after drawing restores it.
                        ModMain.DrawMyResults(8) = True

                        ' The white fill gives the image an opaque background before the stage is
                        ' drawn onto it.
                        bmg.Clear(Color.White)

                        ' Without a right wall, envelopes are switched on and True is passed to
                        ' the drawing call; with a right wall, envelopes are switched off and
                        ' False is passed. For a geoWall first wall, Show_Envelopes keeps the
                        ' user's setting in both branches.
                        If design.UseRightWall = False Then

                            If design.MyWall(0).WallType <> ModMain.DinoWallType.geoWall Then
                                Show_Envelopes = True
                            End If
                            Call ModMain.PrintStageSketch(bmg_e, _
                                Ds_stage_list, _
                                design.Stages(Ds_stage_list), _
                                design.ProjectInfo, _
                                design.GlobalXY, _
                                0, 50, 580, 650, True, False, _
                                design, ModMain.ShowInfoOnSideInReports, _
                                ModMain.ShowAssumptionsOnBottomReports, _
                                ModMain.DrawMyResults, dsIndex)
                        Else
                            If design.MyWall(0).WallType <> ModMain.DinoWallType.geoWall Then
                                Show_Envelopes = False
                            End If
                            Call ModMain.PrintStageSketch(bmg_e, _
                                Ds_stage_list, _
                                design.Stages(Ds_stage_list), _
                                design.ProjectInfo, _
                                design.GlobalXY, _
                                0, 50, 580, 650, False, False, _
                                design, ModMain.ShowInfoOnSideInReports, _
                                ModMain.ShowAssumptionsOnBottomReports, _
                                ModMain.DrawMyResults, dsIndex)
                        End If

                    Catch ex As Exception

                    End Try

                    ' Only the Graphics is released here; the bitmap stays alive because it is
                    ' added to the report below.
                    bmg.Dispose()

                    'restore display settings and axis scale
                    Show_Envelopes = tempshow_envelopes
                    ' The restore runs after the inner Try, so the settings come back even when
                    ' drawing threw. A failure before that Try instead escapes to the outer Catch
                    ' with the settings still changed.
                    Show_KpKaValues = tempshow_KpKaValues
                    For i = 0 To ModMain.DrawMyResults.GetUpperBound(0)
                        ModMain.DrawMyResults(i) = tempDrawMyResults(i)
                    Next
                    design.GlobalXY.UseAutoScale = showGlobGlobAutoScaleB
                    design.GlobalXY.UseAutoScaleX = showGlobGlobAutoScaleXB
                    design.GlobalXY.UseAutoScaleY = showGlobGlobAutoScaleYB

                    ' With the info rectangle on, the image is decorated with a title string,
                    ' engineer, company, owner, version, the shortened project file name and
                    ' today's date in short format. Otherwise the plain bitmap is added.
                    If useInfoRectInSketches = True Then
                        repBuild.addImage(0, Utils.insertInfoRectangle(bm, lstr(SECTION_TITLE_HEIGHT), _
                         MODprojectInfo.GeneralInfo.Engineer, _
                                                  MODprojectInfo.GeneralInfo.Company, _
                            Utils.infoRectOwner(), Utils.infoRectVersion(), currentProjectFilename, _
                                Date.Now.ToShortDateString))
                    Else
                        repBuild.addImage(0, bm)
                    End If

                    'individual section summary
                    Try

                        ' A failure in the single-section summary is swallowed, so the page keeps
                        ' going without that subreport instead of returning Nothing.
                        repBuild.addSubreport(0, quickSummary(dsIndex, False, True, templ))

                    Catch ex As Exception

                    End Try

                End If

                'SINGLE DS DETAILED INPUT THROUGHOUT the stages--------------------
                If OptionIncludeLocalDS Then

                    ' Builds the same 28-column extended view as the global force table, but from
                    ' one section across its stages. Headers and column slicing repeat the global
                    ' block, with a different title and widths.
                    Call CreateSummaryTableAllDesignSectionsExtendedViewOneDS(DesignSections(dsIndex), tableData1, OptionIncludeWallElementsB)
                    Call Utils.addHeaderRow(tableData1, 2)

                    ' The row count is taken after the two header rows are added, so each slice
                    ' below includes both headers and every data row.
                    Dim firstRows As Integer : firstRows = tableData1.GetUpperBound(1) + 1

                    tableData1(0, 0) = "" : tableData1(0, 1) = ""
                    tableData1(1, 0) = lstr(519) : tableData1(1, 1) = ""
                    tableData1(2, 0) = lstr(520) : tableData1(2, 1) = "(" & GeneralInfo.UnitD & ")"
                    tableData1(3, 0) = lstr(521) : tableData1(3, 1) = "(" & GeneralInfo.UnitD & ")"
                    tableData1(4, 0) = lstr(522) : tableData1(4, 1) = "(" & GeneralInfo.UnitM & "/" & GeneralInfo.UnitL & ")"
                    tableData1(5, 0) = lstr(523) : tableData1(5, 1) = "(" & GeneralInfo.UnitM & ")"
                    tableData1(6, 0) = lstr(524) : tableData1(6, 1) = "(" & GeneralInfo.UnitF & "/" & GeneralInfo.UnitL & ")"
                    tableData1(7, 0) = lstr(525) : tableData1(7, 1) = "(" & GeneralInfo.UnitF & ")"
                    tableData1(8, 0) = lstr(526) : tableData1(8, 1) = lstr(527)
                    tableData1(9, 0) = lstr(528) : tableData1(9, 1) = lstr(529)
                    tableData1(10, 0) = lstr(530) : tableData1(10, 1) = lstr(531)
                    tableData1(11, 0) = lstr(532) : tableData1(11, 1) = lstr(533)
                    tableData1(12, 0) = lstr(534) : tableData1(12, 1) = lstr(535)
                    tableData1(13, 0) = lstr(536) : tableData1(13, 1) = lstr(537) & " (" & GeneralInfo.UnitF & "/" & GeneralInfo.UnitL & ")"
                    tableData1(SECTION_TEXT_HEIGHT, 0) = lstr(536) : tableData1(SECTION_TEXT_HEIGHT, 1) = lstr(537) & " (" & GeneralInfo.UnitF & ")"
                    tableData1(15, 0) = lstr(538) : tableData1(15, 1) = lstr(539)
                    tableData1(16, 0) = lstr(540) : tableData1(16, 1) = lstr(541)
                    tableData1(17, 0) = lstr(542) : tableData1(17, 1) = lstr(543)
                    tableData1(18, 0) = lstr(544) : tableData1(18, 1) = lstr(545)
                    tableData1(19, 0) = lstr(546) : tableData1(19, 1) = lstr(547)
                    tableData1(SECTION_TITLE_HEIGHT, 0) = lstr(548) : tableData1(SECTION_TITLE_HEIGHT, 1) = lstr(549)
                    tableData1(21, 0) = lstr(550) : tableData1(21, 1) = lstr(551)
                    tableData1(22, 0) = lstr(552) : tableData1(22, 1) = lstr(553)
                    tableData1(23, 0) = lstr(554) : tableData1(23, 1) = lstr(555)
                    tableData1(SECTION_TITLE_LEFT, 0) = lstr(556) : tableData1(SECTION_TITLE_LEFT, 1) = lstr(557)
                    tableData1(25, 0) = lstr(558) : tableData1(25, 1) = lstr(559)

                    tableData1(26, 0) = "Qflow" : tableData1(26, 1) = "(" & GeneralInfo.UnitL & "3/hr)"
                    tableData1(27, 0) = "FSslope" : tableData1(27, 1) = " "

                    repBuild.addSpace(5)
                    repBuild.addLine(16, lstr(518), TABLE_TITLE_FONT)

                    colCount = 5
                    ReDim Preserve tableWidth(colCount)
                    For n = 0 To colCount
                        tableWidth(n) = 100
                    Next
                    tableWidth(0) = 200 : tableWidth(1) = 200

                    ' The slices start at 0, 5, 11, 17 and the SECTION_TITLE_LEFT column, just as
                    ' in the global block; each later slice has its first column replaced by the
                    ' row labels.
                    tableData2 = Utils.getSubArray(tableData1, 0, 0, 6, firstRows)

                    repBuild.addTable(0, tableWidth, tableData2, _
                    DevExpress.XtraPrinting.BorderSide.Left Or
                     DevExpress.XtraPrinting.BorderSide.Bottom Or
                     DevExpress.XtraPrinting.BorderSide.Top Or
                     DevExpress.XtraPrinting.BorderSide.Right,
                    TABLE_FONT, 2, True)

                    colCount = 6 : ReDim Preserve tableWidth(colCount)
                    For n = 0 To colCount
                        tableWidth(n) = 110
                    Next
                    ' The last column of the second slice is set to 151 here, against 120 in the
                    ' global version.
                    tableWidth(0) = 200 : tableWidth(6) = 151

                    tableData2 = Utils.getSubArray(tableData1, 5, 0, 7, firstRows)
                    For n = 0 To firstRows - 1
                        tableData2(0, n) = tableData1(0, n)
                    Next

                    repBuild.addTable(0, tableWidth, tableData2, _
                        DevExpress.XtraPrinting.BorderSide.Left Or
                         DevExpress.XtraPrinting.BorderSide.Bottom Or
                         DevExpress.XtraPrinting.BorderSide.Top Or
                         DevExpress.XtraPrinting.BorderSide.Right,
                        TABLE_FONT, 2, True)

                    colCount = 6 : ReDim Preserve tableWidth(colCount)
                    For n = 0 To colCount
                        tableWidth(n) = 200
                    Next
                    tableWidth(0) = 200

                    tableData2 = Utils.getSubArray(tableData1, 11, 0, 7, firstRows)
                    For n = 0 To firstRows - 1
                        tableData2(0, n) = tableData1(0, n)
                    Next
                    repBuild.addTable(0, tableWidth, tableData2, _
                    DevExpress.XtraPrinting.BorderSide.Left Or
                     DevExpress.XtraPrinting.BorderSide.Bottom Or
                     DevExpress.XtraPrinting.BorderSide.Top Or
                     DevExpress.XtraPrinting.BorderSide.Right,
                    TABLE_FONT, 2, True)

                    colCount = 7 : ReDim Preserve tableWidth(colCount)
                    For n = 0 To colCount
                        tableWidth(n) = 200
                    Next
                    tableWidth(0) = 200

                    tableData2 = Utils.getSubArray(tableData1, 17, 0, 8, firstRows)
                    For n = 0 To firstRows - 1
                        tableData2(0, n) = tableData1(0, n)
                    Next
                    repBuild.addTable(0, tableWidth, tableData2, _
                    DevExpress.XtraPrinting.BorderSide.Left Or
                     DevExpress.XtraPrinting.BorderSide.Bottom Or
                     DevExpress.XtraPrinting.BorderSide.Top Or
                     DevExpress.XtraPrinting.BorderSide.Right,
                    TABLE_FONT, 2, True)

                    colCount = 3 : ReDim Preserve tableWidth(colCount)
                    For n = 0 To colCount
                        tableWidth(n) = 250
                    Next

                    tableData2 = Utils.getSubArray(tableData1, SECTION_TITLE_LEFT, 0, 4, firstRows)
                    For n = 0 To firstRows - 1
                        tableData2(0, n) = tableData1(0, n)
                    Next
                    repBuild.addTable(0, tableWidth, tableData2, _
                    DevExpress.XtraPrinting.BorderSide.Left Or
                     DevExpress.XtraPrinting.BorderSide.Bottom Or
                     DevExpress.XtraPrinting.BorderSide.Top Or
                     DevExpress.XtraPrinting.BorderSide.Right,
                    TABLE_FONT, 2, True)

                End If

                'support forces, all stages
                If OptionIncludeLocalDS Then
                    ' Support forces versus stage for this section, one column per support after
                    ' column 0. The True argument here and False in the next block select two
                    ' variants of the table from the same generator.
                    Call GenerateSupportRvsStageTable(DesignSections(dsIndex).Supports, DesignSections(dsIndex), tableData1, True)

                    colCount = tableData1.GetUpperBound(0)
                    ReDim Preserve tableWidth(colCount)
                    For n = 0 To colCount
                        tableWidth(n) = 200
                    Next

                    Utils.addHeaderRow(tableData1)
                    tableData1(0, 0) = " "
                    ' GetUpperBound(0) returns -1 for a table with no columns, so labelling is
                    ' skipped then. Column k is labelled with support k-1 and its elevation
                    ' rounded to 3 places; for example, Z = 12.34567 shows as 12.346.
                    If colCount >= 0 Then
                        Try
                            For k = 1 To colCount
                                tableData1(k, 0) = lstr(478) & _
                                (k - 1) & lstr(479) & _
                                Math.Round(DesignSections(dsIndex).Supports(k - 1).Z, 3) & _
                                ") " & _
                                GeneralInfo.UnitF & "/" & GeneralInfo.UnitL
                            Next
                        Catch ex As Exception
                            ' If a label cannot be built, for example because there are fewer
                            ' supports than columns, column 1's header is replaced with a fallback
                            ' string. Labels already written stay in place.
                            tableData1(1, 0) = lstr(480)
                        End Try
                    End If

                    repBuild.addSpace(2)
                    repBuild.addLine(16, lstr(473), TABLE_TITLE_FONT)
                    repBuild.addTable(0, tableWidth, tableData1, _
                    DevExpress.XtraPrinting.BorderSide.Left Or
                     DevExpress.XtraPrinting.BorderSide.Bottom Or
                     DevExpress.XtraPrinting.BorderSide.Top Or
                     DevExpress.XtraPrinting.BorderSide.Right,
                    TABLE_FONT, 1, False)
                End If

                If OptionIncludeLocalDS Then
                    ' The second support table has labels that also include the support's S value
                    ' rounded to 3 places, followed by the length unit.
                    Call GenerateSupportRvsStageTable(DesignSections(dsIndex).Supports, DesignSections(dsIndex), tableData1, False)

                    colCount = tableData1.GetUpperBound(0)
                    ReDim Preserve tableWidth(colCount)
                    For n = 0 To colCount
                        tableWidth(n) = 200
                    Next

                    Utils.addHeaderRow(tableData1)
                    tableData1(0, 0) = ""
                    If colCount >= 0 Then
                        Try
                            For k = 1 To colCount
                                tableData1(k, 0) = lstr(478) & _
                                (k - 1) & lstr(479) & _
                                Math.Round(DesignSections(dsIndex).Supports(k - 1).Z, 3) & _
                                ") " & _
                                GeneralInfo.UnitF & " at " & _
                                Math.Round(DesignSections(dsIndex).Supports(k - 1).S, 3) & _
                                " " & _
                                GeneralInfo.UnitL
                            Next
                        Catch ex As Exception
                            tableData1(1, 0) = lstr(480)
                        End Try
                    End If

                    repBuild.addSpace(2)
                    repBuild.addLine(16, lstr(476), TABLE_TITLE_FONT)

                    repBuild.addTable(0, tableWidth, tableData1, _
                    DevExpress.XtraPrinting.BorderSide.Left Or
                     DevExpress.XtraPrinting.BorderSide.Bottom Or
                     DevExpress.XtraPrinting.BorderSide.Top Or
                     DevExpress.XtraPrinting.BorderSide.Right,
                    TABLE_FONT, 1, True)

                End If

                'toe embedment
                If OptionIncludeLocalDS Then
                    ' Toe embedment results per stage. The widths below are set only for columns 0
                    ' to 6, so the table needs at least seven columns; any extra columns keep
                    ' widths carried over by ReDim Preserve, or 0 if they are new.
                    Call MOD_GlobalResults.GlobalResultSummary.GenerateToeFStable(DesignSections(dsIndex).Stages, tableData1)

                    colCount = tableData1.GetUpperBound(0)
                    ReDim Preserve tableWidth(colCount)

                    tableWidth(0) = 140
                    tableWidth(1) = 160
                    tableWidth(2) = 160
                    tableWidth(3) = 160
                    tableWidth(4) = 300
                    tableWidth(5) = 260
                    tableWidth(6) = 360

                    Utils.addHeaderRow(tableData1)

                    tableData1(0, 0) = ""

                    tableData1(1, 0) = lstr(482)
                    tableData1(2, 0) = lstr(483)
                    tableData1(3, 0) = lstr(484)
                    tableData1(4, 0) = lstr(485)
                    tableData1(5, 0) = lstr(486)
                    tableData1(6, 0) = lstr(487)

                    repBuild.addSpace(10)
                    repBuild.addLine(16, lstr(481), TABLE_TITLE_FONT)
                    repBuild.addTable(0, tableWidth, tableData1, _
                                        DevExpress.XtraPrinting.BorderSide.Left Or
                         DevExpress.XtraPrinting.BorderSide.Bottom Or
                         DevExpress.XtraPrinting.BorderSide.Top Or
                         DevExpress.XtraPrinting.BorderSide.Right,
                                        TABLE_FONT, 1, True)
                End If

                'Check constructibility
                If OptionIncludeLocalDS Then
                    ' Constructibility check per support and stage, with columns labelled by
                    ' support index and rounded elevation. The same fallback label is used if a
                    ' support is missing.
                    Call GenerateSupportCheckvsStageTable(DesignSections(dsIndex).Supports, DesignSections(dsIndex), tableData1)

                    colCount = tableData1.GetUpperBound(0)
                    ReDim Preserve tableWidth(colCount)
                    For n = 0 To colCount
                        tableWidth(n) = 200
                    Next

                    Utils.addHeaderRow(tableData1)
                    tableData1(0, 0) = ""
                    If colCount >= 0 Then
                        Try
                            For k = 1 To colCount
                                tableData1(k, 0) = lstr(489) & _
                                (k - 1) & "(EL= " & _
                                Math.Round(DesignSections(dsIndex).Supports(k - 1).Z, 3) & _
                                ")"
                            Next
                        Catch ex As Exception
                            tableData1(1, 0) = lstr(480)
                        End Try
                    End If

                    repBuild.addSpace(10)
                    repBuild.addLine(16, lstr(488), TABLE_TITLE_FONT)
                    repBuild.addTable(0, tableWidth, tableData1, _
                                        DevExpress.XtraPrinting.BorderSide.Left Or
                         DevExpress.XtraPrinting.BorderSide.Bottom Or
                         DevExpress.XtraPrinting.BorderSide.Top Or
                         DevExpress.XtraPrinting.BorderSide.Right,
                                        TABLE_FONT, 1, True)
                End If

                If OptionIncludeLocalDS Then

                    ' Toe resisting and driving results with two header rows. The eight fixed
                    ' widths require at least eight columns, indices 0 to 7.
                    Call MOD_GlobalResults.GlobalResultSummary.GenerateToeFSResistDriveTable(DesignSections(dsIndex).Stages, tableData1)

                    colCount = tableData1.GetUpperBound(0)
                    ReDim Preserve tableWidth(colCount)

                    tableWidth(0) = 100
                    tableWidth(1) = 180
                    tableWidth(2) = 160
                    tableWidth(3) = 210
                    tableWidth(4) = 220
                    tableWidth(5) = 160
                    tableWidth(6) = 115
                    tableWidth(7) = 115

                    Utils.addHeaderRow(tableData1, 2)

                    tableData1(0, 0) = "" : tableData1(0, 1) = ""
                    tableData1(1, 0) = lstr(491)
                    tableData1(1, 1) = lstr(492)
                    tableData1(2, 0) = lstr(493) : tableData1(2, 1) = lstr(494)
                    tableData1(3, 0) = lstr(495) : tableData1(3, 1) = lstr(496)
                    tableData1(4, 0) = lstr(497) : tableData1(4, 1) = lstr(498)
                    tableData1(5, 0) = lstr(499) : tableData1(5, 1) = lstr(500)
                    tableData1(6, 0) = lstr(501) : tableData1(6, 1) = ""
                    tableData1(7, 0) = lstr(502) : tableData1(7, 1) = ""

                    repBuild.addSpace(10)
                    repBuild.addLine(16, lstr(490), TABLE_TITLE_FONT)

                    repBuild.addTable(0, tableWidth, tableData1, _
                    DevExpress.XtraPrinting.BorderSide.Left Or
                     DevExpress.XtraPrinting.BorderSide.Bottom Or
                     DevExpress.XtraPrinting.BorderSide.Top Or
                     DevExpress.XtraPrinting.BorderSide.Right,
                    TABLE_FONT, 2, True)
                End If

                'soil properties
                Dim stage_side_index As Integer = 0
                ' stage_side_index is fixed at 0 just above, so the first branch runs, using
                ' Stages, wall 0 and water 0. The right-side branch with StagesR would run only if
                ' the index were 1.
                If OptionIncludeLocalDS Then
                    Dim dsLook4our As Integer
                    ' The soil code is read from the selected design section and passed on as the
                    ' last-but-one argument of the table generator.
                    dsLook4our = Return_CurrentUserSoilCode(design)
                    If stage_side_index = 0 Then
                        ' Errors while generating the soil tables are ignored, and the code below
                        ' then reads whatever tableData1 and tableData1wall hold.
                        Try
                            'Search for variables for materials summary table
                            Call GenerateStageAngleKaKpAssumptionsTable(tableData1, tableData1wall, _
                                DesignSections(dsIndex), _
                                DesignSections(dsIndex).Stages, Borings(DesignSections(dsIndex).BoringIndex), _
                                DesignSections(dsIndex).MyWall(stage_side_index), DesignSections(dsIndex).Water(stage_side_index), False, MODsoils.Soils, _
                                dsLook4our, 0)
                        Catch ex As Exception

                        End Try

                    ElseIf stage_side_index = 1 Then
                        Try
                            'Search for variables for materials summary table
                            Call GenerateStageAngleKaKpAssumptionsTable(tableData1, tableData1wall, _
                                DesignSections(dsIndex), _
                                DesignSections(dsIndex).StagesR, Borings(DesignSections(dsIndex).BoringIndex), _
                                DesignSections(dsIndex).MyWall(stage_side_index), DesignSections(dsIndex).Water(stage_side_index), False, MODsoils.Soils, _
                                dsLook4our, 1)
                        Catch ex As Exception

                        End Try

                    End If


                    ' Each soil table gets its own width array because the two generated tables
                    ' can differ in column count.
                    colCount = tableData1.GetUpperBound(0)
                    colCountR = tableData1wall.GetUpperBound(0)

                    ' Unlike the other blocks this ReDim has no Preserve, so both width arrays
                    ' start from zeros. Column 3 is widened to 300 and column 10 is given width 0,
                    ' so both tables need at least eleven columns.
                    ReDim tableWidth(colCount)
                    ReDim tableWidthR(colCountR)

                    For n = 0 To colCount
                        tableWidth(n) = 100
                    Next
                    tableWidth(3) = 300 : tableWidth(10) = 0
                    For n = 0 To colCountR
                        tableWidthR(n) = 100
                    Next
                    tableWidthR(3) = 300 : tableWidthR(10) = 0

                    ' Both tables get two header rows; only tableData1's headers are written, then
                    ' copied.
                    Utils.addHeaderRow(tableData1, 2)
                    Utils.addHeaderRow(tableData1wall, 2)
                    tableData1(0, 0) = ""
                    tableData1(0, 1) = ""
                    tableData1(1, 0) = lstr(562)
                    tableData1(1, 1) = ""
                    tableData1(2, 0) = lstr(563)
                    tableData1(2, 1) = ""
                    tableData1(3, 0) = lstr(564)
                    tableData1(3, 1) = ""
                    tableData1(4, 0) = lstr(565)
                    tableData1(4, 1) = lstr(566)
                    tableData1(5, 0) = lstr(567)
                    tableData1(5, 1) = lstr(568)
                    tableData1(6, 0) = lstr(569)
                    tableData1(6, 1) = "(" & GeneralInfo.UnitS & ")"
                    tableData1(7, 0) = lstr(570)
                    tableData1(7, 1) = "(" & GeneralInfo.UnitS & ")"
                    tableData1(8, 0) = lstr(571)
                    tableData1(8, 1) = lstr(572)
                    tableData1(9, 0) = lstr(573)
                    tableData1(9, 1) = lstr(574)
                    tableData1(10, 0) = lstr(575)
                    tableData1(10, 1) = ""

                    ' The left-side header labels for columns 0 to 10 are copied into both header
                    ' rows of the second table, so both soil tables show identical headings.
                    For i = 0 To 10
                        tableData1wall(i, 0) = tableData1(i, 0)
                        tableData1wall(i, 1) = tableData1(i, 1)

                    Next

                    repBuild.addSpace(10)
                    repBuild.addLine(16, lstr(560), TABLE_TITLE_FONT) 'Soil properties left side
                    repBuild.addTable(0, tableWidth, tableData1, _
                    DevExpress.XtraPrinting.BorderSide.Left Or
                     DevExpress.XtraPrinting.BorderSide.Bottom Or
                     DevExpress.XtraPrinting.BorderSide.Top Or
                     DevExpress.XtraPrinting.BorderSide.Right,
                    TABLE_FONT, 1, True)

                    repBuild.addSpace(10)
                    repBuild.addLine(16, lstr(561), TABLE_TITLE_FONT) 'Soil properties right side
                    ' The second table uses tableWidthR, sized from its own column count, rather
                    ' than the left table's widths.
                    repBuild.addTable(0, tableWidthR, tableData1wall, _
                     DevExpress.XtraPrinting.BorderSide.Left Or
                     DevExpress.XtraPrinting.BorderSide.Bottom Or
                     DevExpress.XtraPrinting.BorderSide.Top Or
                     DevExpress.XtraPrinting.BorderSide.Right,
                    TABLE_FONT, 1, True)
                End If

                'wall reinforcement
                If OptionIncludeLocalDS Then
                    ' Reinforcement summary for wall 0 of the section, including wall elements
                    ' when the flag is set.
                    Call GenerateWallReinforcementSummaryTable(DesignSections(dsIndex).MyWall(0), _
                        tableData1, GeneralInfo, OptionIncludeWallElementsB, 0, DesignSections(dsIndex).WallElements)

                    colCount = tableData1.GetUpperBound(0)
                    ReDim Preserve tableWidth(colCount)

                    'max elem name
                    tableWidth(0) = 230

                    Dim totlw As Integer : totlw = 300
                    ' With exactly two columns, column 0 keeps 230 and the single data column gets
                    ' 300.
                    If colCount = 1 Then
                        'unusually wide column
                        tableWidth(1) = totlw
                    Else
                        ' Otherwise 500 is shared equally, replacing column 0's 230 as well. For
                        ' example, colCount 4 gives 500 / 5 = 100 each, and colCount 2 gives
                        ' CInt(166.67) = 167.
                        totlw = CInt(500 / (colCount + 1))
                        For n = 0 To colCount
                            tableWidth(n) = totlw
                        Next
                    End If

                    ' Only the first two header cells are labelled: blank over the name column and
                    ' one string over column 1.
                    Utils.addHeaderRow(tableData1)
                    tableData1(0, 0) = ""
                    tableData1(1, 0) = lstr(516)

                    repBuild.addSpace(10)
                    repBuild.addLine(16, lstr(515), TABLE_TITLE_FONT)
                    repBuild.addTable(0, tableWidth, tableData1, _
                        DevExpress.XtraPrinting.BorderSide.Left Or
                         DevExpress.XtraPrinting.BorderSide.Bottom Or
                         DevExpress.XtraPrinting.BorderSide.Top Or
                         DevExpress.XtraPrinting.BorderSide.Right,
                         TABLE_FONT, 1, True)
                End If


                '---------------------

                Return repBuild.getReport

            Catch ex As Exception
                ' Callers get Nothing whenever any unhandled step fails, so they must check the
                ' result before using the report.
                Return Nothing
            End Try


        End Function
#End Region

    End Class

End Module
