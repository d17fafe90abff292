' Builds two DevExpress report parts for one design section, chosen by index into DesignSections:
' a quick summary and a table of design-code partial factors. quickSummary draws a stage sketch to
' a bitmap while it temporarily overrides shared drawing flags. It then appends summary, basal
' stability and support tables, and optionally a subreport of envelope graphs. designCodes writes
' a titled text block, a factor table per stage or per user code, and a legend. Both methods lay
' out content through an XtraReportBuilder and return its getReport result, or Nothing if any step
' throws, so callers must handle a missing report.
Partial Module Reports
    Partial Public Class SubReport
        Public Shared Function quickSummary(ByVal dsIndex As Integer, ByVal withSketch As Boolean, withDiagrams As Boolean, ByRef tempL As ReportTemplate) As DevExpress.XtraReports.UI.XtraReport
            Dim rep As New XtraReportBuilder()
            Try
                Dim desSec As DesignSection = DesignSections(dsIndex)
                ' UB is the last stage index, and the sketch shows that final stage.
                Dim UB As Integer = desSec.Stages.GetUpperBound(0)
                Dim filename As String = ModMain.MyProjectFilename
                ' Long project paths are shortened for the info rectangle to the first five
                ' characters, "..", and the last 60 characters; a 100-character path becomes
                ' characters 0 to 4, "..", then characters 40 to 99, 67 characters in all.
                If filename.Length > 60 Then
                    filename = ModMain.MyProjectFilename.Substring(0, 5) + ".." + ModMain.MyProjectFilename.Substring(filename.Length - 60)
                End If
                'sketch
                If withSketch = True Then
                    ' The bitmap is 600 by 400, but the page bounds passed to the drawing are 600
                    ' by 350.
                    Dim bmp As Bitmap = New Bitmap(600, 400)
                    Dim grafx1 As Graphics = Graphics.FromImage(bmp)
                    Dim PrintEventArgs1 As New Printing.PrintPageEventArgs(grafx1, New Rectangle(0, 0, 600, 350), New Rectangle(0, 0, 600, 350), Nothing)
                    ' The sketch changes shared display state: the envelope and Kp/Ka flags, the
                    ' DrawMyResults array and the section's autoscale flags. Their current values
                    ' are saved here so they can be put back after drawing, leaving the on-screen
                    ' view as it was.
                    Dim show_envelopes_old As Boolean = Show_Envelopes
                    Dim show_kp_old As Boolean = Show_KpKaValues
                    ' The array is copied element by element because DrawMyResults itself is
                    ' passed to the drawing routine; keeping only a reference would let any change
                    ' made during drawing survive the restore.
                    Dim drawValue As Boolean() = New Boolean(DrawMyResults.GetUpperBound(0)) {}
                    For i As Integer = 0 To DrawMyResults.GetUpperBound(0)
                        drawValue(i) = DrawMyResults(i)
                    Next
                    Dim useAutoscale_old As Boolean = desSec.GlobalXY.UseAutoScale
                    Dim useAutoscaleX_old As Boolean = desSec.GlobalXY.UseAutoScaleX
                    Dim useAutoscaleY_old As Boolean = desSec.GlobalXY.UseAutoScaleY
                    ' Autoscale is forced on for all axes so the sketch fits the bitmap whatever
                    ' zoom the user has set.
                    desSec.GlobalXY.UseAutoScale = True
                    desSec.GlobalXY.UseAutoScaleX = True
                    desSec.GlobalXY.UseAutoScaleY = True
                    Show_KpKaValues = False
                    ' Drawing errors are swallowed here so the restore steps below still run; the
                    ' report then holds whatever was drawn before the failure, possibly only the
                    ' white background.
                    Try
                        grafx1.Clear(Color.White)
                        If desSec.UseRightWall = False Then
                            ' Envelopes are turned on for a single wall and off when a right wall
                            ' is present; for KDP walls the current setting is kept. The two
                            ' drawing calls also differ in width, 580 against 570, and in one
                            ' boolean argument.
                            If desSec.MyWall(0).WallType <> cbiWallType.KDP Then Show_Envelopes = True
                            NORNETO.ModMain.PrintStageSketch(PrintEventArgs1, UB, desSec.Stages(UB), desSec.ProjectInfo, desSec.GlobalXY, 0, 50, 580, 350, True, False, desSec, ShowInfoOnSideInReports, ShowAssumptionsOnBottomReports, DrawMyResults, dsIndex)
                        Else
                            If desSec.MyWall(0).WallType <> cbiWallType.KDP Then Show_Envelopes = False
                            NORNETO.ModMain.PrintStageSketch(PrintEventArgs1, UB, desSec.Stages(UB), desSec.ProjectInfo, desSec.GlobalXY, 0, 50, 570, 350, False, False, desSec, ShowInfoOnSideInReports, ShowAssumptionsOnBottomReports, DrawMyResults, dsIndex)
                        End If
                    Catch ex As Exception
                    End Try
                    ' The restore sits after the inner Try, so it runs whether or not drawing
                    ' failed.
                    grafx1.Dispose()
                    Show_Envelopes = show_envelopes_old
                    Show_KpKaValues = show_kp_old
                    For i As Integer = 0 To DrawMyResults.GetUpperBound(0)
                        DrawMyResults(i) = drawValue(i)
                    Next
                    desSec.GlobalXY.UseAutoScale = useAutoscale_old
                    desSec.GlobalXY.UseAutoScaleX = useAutoscaleX_old
                    desSec.GlobalXY.UseAutoScaleY = useAutoscaleY_old

                    ' With the info rectangle enabled, a stamped copy is added instead of the
                    ' plain bitmap; it carries engineer, company, the shortened filename and
                    ' today's date.
                    If useInfoRectInSketches = True Then

                        Dim bmpWI As Bitmap = Utils.insertInfoRectangle(bmp, lstr(20), MODprojectInfo.GeneralInfo.Engineer, MODprojectInfo.GeneralInfo.Company, Utils.infoRectOwner, Utils.infoRectVersion, filename, DateTime.Now.ToShortDateString)
                        rep.addImage(0, bmpWI)

                    Else
                        rep.addImage(0, bmp)
                    End If
                End If
                'TABLES

                If MOD_SlurryTrench.EnableOnlyTrench = False Then
                    Dim genarr(,) As String
                    ' The call fills genarr, whose first index is the column and second the row,
                    ' which is why colWidth is sized from dimension 0.
                    Print_GenSummaryTableGR_new(genarr, desSec.Stages, desSec.MyWall, desSec.ReqWall, 0, 600, desSec)
                    ' The table is added only when it has at least two columns and at least two
                    ' rows.
                    If genarr.GetUpperBound(0) > 0 And genarr.GetUpperBound(1) > 0 Then
                        Dim colWidth(genarr.GetUpperBound(0)) As Integer
                        For j As Integer = 0 To genarr.GetUpperBound(0)
                            colWidth(j) = 60
                        Next
                        ' Columns 2 to 5 are set by index, so the summary needs at least six
                        ' columns; with fewer, the exception reaches the outer Catch and the
                        ' method returns Nothing.
                        colWidth(2) = 50 'stage S and W
                        colWidth(3) = 50
                        colWidth(4) = 80
                        colWidth(5) = 80
                        rep.addSpace(2)
                        rep.addLine(16, lstr(435), TABLE_TITLE_FONT)
                        rep.addTable(0, colWidth, genarr, DevExpress.XtraPrinting.BorderSide.All, TABLE_FONT, 2, True)
                    End If
                    ' KDP walls get no basal stability table.
                    If desSec.MyWall(0).WallType <> cbiWallType.KDP Then
                        Dim stabarr(,) As String
                        For k As Integer = 0 To desSec.Stages.GetUpperBound(0)
                            ' A table is built only when at least one stage has a basal or Clough
                            ' result; each call receives the whole stage array, not just stage k.
                            If desSec.Stages(k).FS_BasalIsCalculated Or desSec.Stages(k).Clough_IsCalculated Then
                                DrawBasalFSsummary_new(stabarr, 0, 0, desSec.Stages, desSec.ProjectInfo, " Wall: " + desSec.MyWall(0).Name)
                            End If
                        Next
                        ' stabarr stays Nothing when no stage qualified, so the Nothing test comes
                        ' first and AndAlso keeps the bound checks from running on it.
                        If stabarr IsNot Nothing AndAlso stabarr.GetUpperBound(0) > 0 AndAlso stabarr.GetUpperBound(1) > 0 Then
                            Dim colWidth(stabarr.GetUpperBound(0)) As Integer
                            For j As Integer = 0 To colWidth.GetUpperBound(0)
                                colWidth(j) = 95
                            Next
                            rep.addSpace(2)
                            rep.addLine(16, lstr(436) + desSec.MyWall(0).Name, TABLE_TITLE_FONT)

                            rep.addTable(0, colWidth, stabarr, DevExpress.XtraPrinting.BorderSide.All, TABLE_FONT, 2, True)
                        End If
                    End If
                    ' The right-wall table uses StagesR and wall 1. It needs both the right-wall
                    ' flag and a second entry in MyWall, since MyWall(1) is read.
                    If desSec.UseRightWall = True And desSec.MyWall.GetUpperBound(0) > 0 Then
                        Dim stabarrR(,) As String
                        If desSec.MyWall(1).WallType <> cbiWallType.KDP Then

                            For k As Integer = 0 To desSec.StagesR.GetUpperBound(0)
                                If desSec.StagesR(k).FS_BasalIsCalculated Or desSec.StagesR(k).Clough_IsCalculated Then
                                    DrawBasalFSsummary_new(stabarrR, 0, 0, desSec.StagesR, desSec.ProjectInfo, " Wall: " + desSec.MyWall(1).Name)
                                End If
                            Next
                        End If
                        ' The Nothing test also covers a KDP right wall, where the loop is skipped
                        ' and stabarrR is never assigned.
                        If stabarrR IsNot Nothing AndAlso stabarrR.GetUpperBound(0) > 0 AndAlso stabarrR.GetUpperBound(1) > 0 Then
                            Dim colWidth(stabarrR.GetUpperBound(0)) As Integer
                            For j As Integer = 0 To colWidth.GetUpperBound(0)
                                colWidth(j) = 95
                            Next
                            rep.addSpace(2)
                            rep.addLine(16, lstr(436) + desSec.MyWall(1).Name, TABLE_TITLE_FONT)
                            rep.addTable(0, colWidth, stabarrR, DevExpress.XtraPrinting.BorderSide.All, TABLE_FONT, 2, True)
                        End If
                    End If
                End If

                ' The support table is produced in every mode, trench-only included, whenever the
                ' supports array exists.
                If desSec.Supports IsNot Nothing Then
                    ' The first index holds the 13 columns and the second the rows: a header row,
                    ' a units row, then one row per support from index 2. With three supports the
                    ' upper bound is 2, so rows run 0 to 4.
                    Dim strutArr(12, 1 + desSec.Supports.GetUpperBound(0) + 1) As String

                    For k As Integer = 0 To desSec.Supports.GetUpperBound(0)
                        ' Numbers are rounded to two decimals and stored into the string array by
                        ' implicit conversion.
                        strutArr(0, 2 + k) = k
                        strutArr(1, 2 + k) = Math.Round(desSec.Supports(k).Z, 2)
                        strutArr(2, 2 + k) = Math.Round(desSec.Supports(k).X, 2)
                        'check if the strut is between the two walls
                        Dim index2 As Integer
                        ' A negative WallIndexEnd means the support bears on one wall only, named
                        ' by WallIndex; that index is used here without a range check.
                        index2 = desSec.Supports(k).WallIndexEnd
                        If index2 < 0 Then
                            strutArr(3, 2 + k) = " " + desSec.MyWall(desSec.Supports(k).WallIndex).Name
                        Else
                            ' A support whose start and end walls differ is listed as spanning
                            ' both walls. Equal indices fall through to the single wall's name, or
                            ' to a blank when WallIndex is out of range.
                            If desSec.Supports(k).WallIndex >= 0 And desSec.Supports(k).WallIndex <> desSec.Supports(k).WallIndexEnd Then
                                strutArr(3, 2 + k) = "Both walls"
                            Else
                                If desSec.Supports(k).WallIndex >= 0 And desSec.Supports(k).WallIndex <= desSec.MyWall.GetUpperBound(0) Then
                                    strutArr(3, 2 + k) = " " + desSec.MyWall(desSec.Supports(k).WallIndex).Name
                                Else
                                    strutArr(3, 2 + k) = " "
                                End If
                            End If
                        End If
                        strutArr(4, 2 + k) = Math.Round(desSec.Supports(k).Angle, 2)
                        strutArr(5, 2 + k) = Math.Round(desSec.Supports(k).S, 2)
                        strutArr(6, 2 + k) = Math.Round(desSec.Supports(k).Lfree, 2)
                        strutArr(7, 2 + k) = Math.Round(desSec.Supports(k).Lfix, 2)
                        strutArr(8, 2 + k) = Math.Round(desSec.Supports(k).Rmax, 2)
                        strutArr(9, 2 + k) = Math.Round(desSec.Supports(k).Rmin, 2)

                        ' Columns 10 and 11 give the reaction per unit of horizontal spacing S,
                        ' with units of force over length; for example, Rmax 120 with S 2.5 shows
                        ' 48.
                        strutArr(10, 2 + k) = Math.Round(desSec.Supports(k).Rmax / desSec.Supports(k).S, 2)
                        strutArr(11, 2 + k) = Math.Round(desSec.Supports(k).Rmin / desSec.Supports(k).S, 2)

                        ' The stress check value is shown only for support types 0 to 3; every
                        ' other type prints "N/A".
                        If desSec.Supports(k).Type >= 0 And desSec.Supports(k).Type <= 3 Then
                            strutArr(12, 2 + k) = Math.Round(desSec.Supports(k).StressCheckMax, 2)
                        Else
                            strutArr(12, 2 + k) = "N/A"
                        End If
                    Next
                    ' Rows 0 and 1 together form a two-line header, and row 1 carries unit labels
                    ' from the project settings.
                    strutArr(0, 0) = "Support"
                    strutArr(1, 0) = "Elev. Z"
                    strutArr(2, 0) = " X "
                    strutArr(3, 0) = "Supports"
                    strutArr(4, 0) = "Angle"
                    strutArr(5, 0) = "Space H"
                    strutArr(6, 0) = "Free L"
                    strutArr(7, 0) = "Fixed L"
                    strutArr(8, 0) = "R.Max"
                    strutArr(9, 0) = "R.Min"
                    strutArr(10, 0) = "R.Max"
                    strutArr(11, 0) = "R.Min"
                    strutArr(12, 0) = "STR"

                    strutArr(0, 1) = "Number"
                    strutArr(1, 1) = "(" + MODprojectInfo.GeneralInfo.UnitL + ")"
                    strutArr(2, 1) = "(" + MODprojectInfo.GeneralInfo.UnitL + ")"
                    strutArr(3, 1) = "Wall #"
                    strutArr(4, 1) = "(deg.)"
                    strutArr(5, 1) = "(" + MODprojectInfo.GeneralInfo.UnitL + ")"
                    strutArr(6, 1) = "(" + MODprojectInfo.GeneralInfo.UnitL + ")"
                    strutArr(7, 1) = "(" + MODprojectInfo.GeneralInfo.UnitL + ")"
                    strutArr(8, 1) = "(" + MODprojectInfo.GeneralInfo.UnitF + ")"
                    strutArr(9, 1) = "(" + MODprojectInfo.GeneralInfo.UnitF + ")"
                    strutArr(10, 1) = "(" + MODprojectInfo.GeneralInfo.UnitF + "/" + MODprojectInfo.GeneralInfo.UnitL + ")"
                    strutArr(11, 1) = "(" + MODprojectInfo.GeneralInfo.UnitF + "/" + MODprojectInfo.GeneralInfo.UnitL + ")"
                    strutArr(12, 1) = ""

                    If strutArr.GetUpperBound(0) > 0 And strutArr.GetUpperBound(1) > 0 Then
                        ' NC counts all rows, headers included, so each slice keeps the header,
                        ' the units and every support.
                        Dim NC As Integer = strutArr.GetUpperBound(1) + 1
                        Dim nColumn As Integer = 6
                        ' 13 columns are too wide for one table. Columns 0 to 6 go in the first
                        ' table and columns 7 to 12, after the support numbers, in the second.
                        Dim colWidth() As Integer
                        ReDim Preserve colWidth(nColumn)
                        For j As Integer = 0 To nColumn
                            colWidth(j) = 60
                        Next
                        ' The first two columns, support number and elevation, are wider than the
                        ' rest.
                        colWidth(0) = 80 'stage S and W
                        colWidth(1) = 80
                        Dim addarr As String(,)
                        addarr = Utils.getSubArray(strutArr, 0, 0, 7, NC)
                        rep.addTable(0, colWidth, addarr, DevExpress.XtraPrinting.BorderSide.All, TABLE_FONT, 2, True)

                        ' All seven columns of the second table share one width.
                        For j As Integer = 0 To nColumn
                            colWidth(j) = 80
                        Next

                        ' Starting at column 6 makes the seven-column slice end at column 12. Its
                        ' first column, a copy of column 6, is then overwritten with the support
                        ' numbers so rows can be matched across the two tables.
                        addarr = Utils.getSubArray(strutArr, 6, 0, 7, NC)
                        For j As Integer = 0 To NC - 1
                            addarr(0, j) = strutArr(0, j)
                        Next

                        rep.addTable(0, colWidth, addarr, DevExpress.XtraPrinting.BorderSide.All, TABLE_FONT, 2, True)
                    End If
                End If

                If MOD_SlurryTrench.EnableOnlyTrench = False Then
                    'graphs
                    If withDiagrams = True Then
                        rep.addPageBreak()
                        Dim repG As DevExpress.XtraReports.UI.XtraReport = EnvelopeGraphs(tempL, dsIndex)
                        rep.addSubreport(0, repG)
                    End If

                End If

                Return rep.getReport()
            Catch ex As Exception
                Return Nothing
            End Try
        End Function
        ''' <summary>
        ''' Returns the design approach part for section dsIndex: a title, text from ReportContent,
        ''' a table of partial factors and a legend. Any exception returns Nothing.
        ''' </summary>
        Public Shared Function designCodes(ByVal dsIndex As Integer) As DevExpress.XtraReports.UI.XtraReport
            Try
                Dim rep As New XtraReportBuilder()

                Dim desSec As DesignSection = DesignSections(dsIndex)

                Dim section As String = "DesignApproach"
                ' The title label gets a bottom border of width 2 across 600 units, drawn as an
                ' underline.
                Dim titleLabel As DevExpress.XtraReports.UI.XRLabel = rep.addLine(SubReport.SECTION_TITLE_LEFT, 600, ReportContent.getBlock(section, "title"), SubReport.SECTION_TITLE_FONT)
                titleLabel.Borders = DevExpress.XtraPrinting.BorderSide.Bottom
                titleLabel.BorderWidth = 2
                rep.addSpace(4)
                rep.addLines(0, ReportContent.getBlock(section, "text"), SubReport.SECTION_TEXT_FONT)

                Dim NC As Integer
                ' Only stage 0 decides the mode: with multiple codes the table has one row per
                ' user-defined code, otherwise one row per stage. NC is an upper bound, not a
                ' count.
                If desSec.Stages(0).UseMultipleCodes Then
                    NC = MOD_SoilCodes.UserSoilCodes.GetUpperBound(0)
                Else
                    NC = desSec.Stages.GetUpperBound(0)
                End If
                ' There are 19 columns: stage, code name, case name and 16 factors. The widths add
                ' up to 1010.
                Dim colWidth(18) As Integer
                colWidth(0) = 40
                colWidth(1) = 80
                colWidth(2) = 90
                colWidth(3) = 50
                colWidth(4) = 50
                colWidth(5) = 50
                colWidth(6) = 50
                colWidth(7) = 50
                colWidth(8) = 50
                colWidth(9) = 50
                colWidth(10) = 50
                colWidth(11) = 50
                colWidth(12) = 50
                colWidth(13) = 50
                colWidth(14) = 50
                colWidth(15) = 50
                colWidth(16) = 50
                colWidth(17) = 50
                colWidth(18) = 50

                ' Rows 0 and 1 hold header text split over two lines, so "F(tan" above "fr)" reads
                ' as F(tan fr). Data rows start at index 2, giving NC + 1 data rows.
                Dim arr(18, 1 + NC + 1) As String
                arr(0, 0) = "Stage"
                arr(1, 0) = "Design Code"
                arr(2, 0) = "Design Case"
                arr(3, 0) = "F(tan"
                arr(4, 0) = "F"
                arr(5, 0) = "F"
                arr(6, 0) = "F"
                arr(7, 0) = "F(perm"
                arr(8, 0) = "F(temp"
                arr(9, 0) = "F(perm"
                arr(10, 0) = "F(temp"
                arr(11, 0) = "F Earth"
                arr(12, 0) = "F Earth"
                arr(13, 0) = "F GWT"
                arr(14, 0) = "F GWT"
                arr(15, 0) = "F HYD"
                arr(16, 0) = "F HYD"
                arr(17, 0) = "F UPL"
                arr(18, 0) = "F UPL"
                arr(0, 1) = ""
                arr(1, 1) = "Name"
                arr(2, 1) = ""
                arr(3, 1) = "fr)"
                arr(4, 1) = "(c')"
                arr(5, 1) = "(Su)"
                arr(6, 1) = "(EQ)"
                arr(7, 1) = "load)"
                arr(8, 1) = "load)"
                arr(9, 1) = "sup)"
                arr(10, 1) = "sup)"
                arr(11, 1) = "(Dstab)"
                arr(12, 1) = "(stab)"
                arr(13, 1) = "(Dstab)"
                arr(14, 1) = "(stab)"
                arr(15, 1) = "(Dstab)"
                arr(16, 1) = "(stab)"
                arr(17, 1) = "(Dstab)"
                arr(18, 1) = "(stab)"
                ' In multiple-code mode each row is marked "ALL" for the stage and shows only case
                ' 0 of its user code; other cases of that code are not listed.
                If desSec.Stages(0).UseMultipleCodes = True Then
                    For k_usr As Integer = 0 To NC
                        arr(0, 2 + k_usr) = "ALL"
                        arr(1, 2 + k_usr) = MOD_SoilCodes.UserSoilCodes(k_usr).Name
                        arr(2, 2 + k_usr) = MOD_SoilCodes.UserSoilCodes(k_usr).S(0).Name
                        arr(3, 2 + k_usr) = Math.Round(MOD_SoilCodes.UserSoilCodes(k_usr).S(0).F_Fr, 2).ToString
                        arr(4, 2 + k_usr) = Math.Round(MOD_SoilCodes.UserSoilCodes(k_usr).S(0).F_C, 2).ToString
                        arr(5, 2 + k_usr) = Math.Round(MOD_SoilCodes.UserSoilCodes(k_usr).S(0).F_Su, 2).ToString
                        arr(6, 2 + k_usr) = Math.Round(MOD_SoilCodes.UserSoilCodes(k_usr).S(0).F_EQ, 2).ToString
                        arr(7, 2 + k_usr) = Math.Round(MOD_SoilCodes.UserSoilCodes(k_usr).S(0).F_LP, 2).ToString
                        arr(8, 2 + k_usr) = Math.Round(MOD_SoilCodes.UserSoilCodes(k_usr).S(0).F_LV, 2).ToString
                        arr(9, 2 + k_usr) = Math.Round(MOD_SoilCodes.UserSoilCodes(k_usr).S(0).F_ANCH_P, 2).ToString
                        arr(10, 2 + k_usr) = Math.Round(MOD_SoilCodes.UserSoilCodes(k_usr).S(0).F_ANCH_T, 2).ToString
                        arr(11, 2 + k_usr) = Math.Round(MOD_SoilCodes.UserSoilCodes(k_usr).S(0).F_DriveEarth, 2).ToString
                        arr(12, 2 + k_usr) = Math.Round(MOD_SoilCodes.UserSoilCodes(k_usr).S(0).F_RES, 2).ToString
                        arr(13, 2 + k_usr) = Math.Round(MOD_SoilCodes.UserSoilCodes(k_usr).S(0).F_WaterDR, 2).ToString
                        arr(14, 2 + k_usr) = Math.Round(MOD_SoilCodes.UserSoilCodes(k_usr).S(0).F_WaterRES, 2).ToString
                        arr(15, 2 + k_usr) = Math.Round(MOD_SoilCodes.UserSoilCodes(k_usr).S(0).F_HYDgDST, 2).ToString
                        arr(16, 2 + k_usr) = Math.Round(MOD_SoilCodes.UserSoilCodes(k_usr).S(0).F_HYDgSTAB, 2).ToString
                        arr(17, 2 + k_usr) = Math.Round(MOD_SoilCodes.UserSoilCodes(k_usr).S(0).F_gDSTAB, 2).ToString
                        arr(18, 2 + k_usr) = Math.Round(MOD_SoilCodes.UserSoilCodes(k_usr).S(0).F_gSTAB, 2).ToString
                    Next
                Else
                    For k As Integer = 0 To NC
                        ' The code and case indexes are read before SoilCode_Use is checked, but
                        ' they are used only when it is true.
                        Dim s As Integer = desSec.Stages(k).SoilCode_Index
                        Dim c As Integer = desSec.Stages(k).SoilCode_Case
                        If desSec.Stages(k).SoilCode_Use = True Then
                            arr(0, 2 + k) = k.ToString
                            arr(1, 2 + k) = MOD_SoilCodes.SoilCodes(s).Name
                            ' Every "Comb. " substring is removed from the case name before it
                            ' goes in the table.
                            arr(2, 2 + k) = MOD_SoilCodes.SoilCodes(s).S(c).Name.Replace("Comb. ", "")
                            arr(3, 2 + k) = Math.Round(MOD_SoilCodes.SoilCodes(s).S(c).F_Fr, 2).ToString
                            arr(4, 2 + k) = Math.Round(MOD_SoilCodes.SoilCodes(s).S(c).F_C, 2).ToString
                            arr(5, 2 + k) = Math.Round(MOD_SoilCodes.SoilCodes(s).S(c).F_Su, 2).ToString
                            arr(6, 2 + k) = Math.Round(MOD_SoilCodes.SoilCodes(s).S(c).F_EQ, 2).ToString
                            arr(7, 2 + k) = Math.Round(MOD_SoilCodes.SoilCodes(s).S(c).F_LP, 2).ToString
                            arr(8, 2 + k) = Math.Round(MOD_SoilCodes.SoilCodes(s).S(c).F_LV, 2).ToString
                            arr(9, 2 + k) = Math.Round(MOD_SoilCodes.SoilCodes(s).S(c).F_ANCH_P, 2).ToString
                            arr(10, 2 + k) = Math.Round(MOD_SoilCodes.SoilCodes(s).S(c).F_ANCH_T, 2).ToString
                            arr(11, 2 + k) = Math.Round(MOD_SoilCodes.SoilCodes(s).S(c).F_DriveEarth, 2).ToString
                            arr(12, 2 + k) = Math.Round(MOD_SoilCodes.SoilCodes(s).S(c).F_RES, 2).ToString
                            arr(13, 2 + k) = Math.Round(MOD_SoilCodes.SoilCodes(s).S(c).F_WaterDR, 2).ToString
                            arr(14, 2 + k) = Math.Round(MOD_SoilCodes.SoilCodes(s).S(c).F_WaterRES, 2).ToString
                            arr(15, 2 + k) = Math.Round(MOD_SoilCodes.SoilCodes(s).S(c).F_HYDgDST, 2).ToString
                            arr(16, 2 + k) = Math.Round(MOD_SoilCodes.SoilCodes(s).S(c).F_HYDgSTAB, 2).ToString
                            arr(17, 2 + k) = Math.Round(MOD_SoilCodes.SoilCodes(s).S(c).F_gDSTAB, 2).ToString
                            arr(18, 2 + k) = Math.Round(MOD_SoilCodes.SoilCodes(s).S(c).F_gSTAB, 2).ToString
                        Else
                            ' Stages that do not use a soil code show code 0, case 0, so every
                            ' stage still gets a row. Such rows look the same as stages set to
                            ' that code explicitly.
                            arr(0, 2 + k) = k.ToString
                            arr(1, 2 + k) = MOD_SoilCodes.SoilCodes(0).Name
                            arr(2, 2 + k) = MOD_SoilCodes.SoilCodes(0).S(0).Name
                            arr(3, 2 + k) = Math.Round(MOD_SoilCodes.SoilCodes(0).S(0).F_Fr, 2).ToString
                            arr(4, 2 + k) = Math.Round(MOD_SoilCodes.SoilCodes(0).S(0).F_C, 2).ToString
                            arr(5, 2 + k) = Math.Round(MOD_SoilCodes.SoilCodes(0).S(0).F_Su, 2).ToString
                            arr(6, 2 + k) = Math.Round(MOD_SoilCodes.SoilCodes(0).S(0).F_EQ, 2).ToString
                            arr(7, 2 + k) = Math.Round(MOD_SoilCodes.SoilCodes(0).S(0).F_LP, 2).ToString
                            arr(8, 2 + k) = Math.Round(MOD_SoilCodes.SoilCodes(0).S(0).F_LV, 2).ToString
                            arr(9, 2 + k) = Math.Round(MOD_SoilCodes.SoilCodes(0).S(0).F_ANCH_P, 2).ToString
                            arr(10, 2 + k) = Math.Round(MOD_SoilCodes.SoilCodes(0).S(0).F_ANCH_T, 2).ToString
                            arr(11, 2 + k) = Math.Round(MOD_SoilCodes.SoilCodes(0).S(0).F_DriveEarth, 2).ToString
                            arr(12, 2 + k) = Math.Round(MOD_SoilCodes.SoilCodes(0).S(0).F_RES, 2).ToString
                            arr(13, 2 + k) = Math.Round(MOD_SoilCodes.SoilCodes(0).S(0).F_WaterDR, 2).ToString
                            arr(14, 2 + k) = Math.Round(MOD_SoilCodes.SoilCodes(0).S(0).F_WaterRES, 2).ToString
                            arr(15, 2 + k) = Math.Round(MOD_SoilCodes.SoilCodes(0).S(0).F_HYDgDST, 2).ToString
                            arr(16, 2 + k) = Math.Round(MOD_SoilCodes.SoilCodes(0).S(0).F_HYDgSTAB, 2).ToString
                            arr(17, 2 + k) = Math.Round(MOD_SoilCodes.SoilCodes(0).S(0).F_gDSTAB, 2).ToString
                            arr(18, 2 + k) = Math.Round(MOD_SoilCodes.SoilCodes(0).S(0).F_gSTAB, 2).ToString
                        End If
                    Next
                End If
                rep.addSpace(4)
                ' The factor table is set in TABLE_FONT2, unlike the tables in quickSummary, which
                ' use TABLE_FONT.
                rep.addTable(0, colWidth, arr, DevExpress.XtraPrinting.BorderSide.All, TABLE_FONT2, 2, True)

                ' The legend block follows the table and comes from ReportContent under the same
                ' section key as the title and text.
                rep.addLines(0, ReportContent.getBlock(section, "legend"), SubReport.SECTION_TEXT_FONT)
                Return rep.getReport
            Catch ex As Exception
                Return Nothing
            End Try

        End Function

    End Class
End Module
