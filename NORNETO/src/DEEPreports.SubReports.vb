' Builds DevExpress report pieces for slurry trench stability results, plus the helpers they rely
' on. Each SubReport function creates an XtraReportBuilder, adds either one composed image or a
' title line and a string table, and returns the builder's report, or Nothing on any failure. The
' graph sub-report draws onto a single bitmap in a fixed order (chart image, boring section, wall,
' input table), then Utils.insertInfoRectangle appends a title block. ReportContent keeps a shared
' cache of bracketed text blocks read from language-suffixed files under a Report folder, and can
' turn a block into an image. XtraReportBuilder tracks a running vertical position on one header
' band and can group controls in a keep-together panel.
Imports System.Drawing
Imports System.IO
Imports System.Collections.Generic
Imports System.Windows.Forms

Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraPrinting

Imports correlationControl

Partial Module Reports

    ''' <summary>
    ''' Additional class containing stand-alone sub-reports
    ''' Designed for inclusion in existing reports
    ''' </summary>
    Partial Public Class SubReport

        ''' <summary>
        ''' Renders one slurry combination as a single image sub-report: the critical-angle chart on
        ''' the right, with the boring section and wall on the left, and the combination's input
        ''' table, all on one 700 by 770 bitmap. Any exception returns Nothing, so callers must
        ''' check the result before adding it.
        ''' </summary>
        Public Shared Function InsertTrenchCriticalAngle_ElevationGraphWithSection(ByRef S As MOD_SlurryTrench.SlurryCombination, _
                                                                            ByRef MyIndex As Integer, _
                                                                            ByVal DrawDate As Date) As XtraReport
            'draws a graph of critical angle vs. elevation
            Dim builder As New XtraReportBuilder
            ' The chart image, section, wall and table are all drawn onto this bitmap through g.
            ' It is then passed to insertInfoRectangle, which copies it into a taller bitmap.
            Dim src As New Bitmap(700, 700 + 70)
            Dim g As Graphics = Graphics.FromImage(src)
            Dim ev As New System.Drawing.Printing.PrintPageEventArgs(g, New Rectangle(0, 0, 600, 350), New Rectangle(0, 0, 600, 350), Nothing)
            ' The picker control is used only to render an image here, and it is disposed in the
            ' Finally block together with g.
            Dim criticalAngleGraph As New CorrelationValuePicker
            Dim WallDraw As New MODgraphs.GraphSetting
            'Draw critical angles vs elevations

            Try
                'initialize graph parameters
                With criticalAngleGraph
                    .GraphTitle = "Trench stability: 2D & 3D critical angles, case " & MyIndex
                    .Height = 700
                    .Width = 400
                    .XAxisTitle = "Critical angle from vertical (degrees)"
                    .YAxisTitle = "Elevation (" & GeneralInfo.UnitL & ")"
                    ' The pane's chart rectangle and axis scales read further down come from this
                    ' graph control after it has been sized here.
                    .GraphControl.Height = 600
                    .GraphControl.Width = 400
                    .BorderStyle = BorderStyle.None
                End With

                'Initialize and read graph data from collection
                'Add Data
                Dim idx As Integer = MyIndex
                Dim NewCurveName As String
                ' Curves are added only for a calculated combination. Otherwise the chart is still
                ' rendered and returned, with no data on it.
                If S.SLcombIsCalculated = True Then
                    NewCurveName = "3D_Case " & idx
                    ' The 3D curve plots ThetaPanel against EL and the 2D curve below plots
                    ' ThetaPanel2 against the same EL, both in the combination's colour, so the
                    ' two are distinguished by their names.
                    Dim NewCurve As New GraphCurve(NewCurveName, S.MyColor, _
                                                                S.ThetaPanel, S.EL)

                    'apply specific styles
                    NewCurve.Width = 2.0F
                    NewCurve.ShowMarker = True
                    NewCurve.Symbol = idx

                    'add to control
                    criticalAngleGraph.addCurve(NewCurve)

                    NewCurveName = "2D_Case " & idx
                    ' A new GraphCurve is created for the 2D curve, so the width and marker
                    ' settings applied to the 3D curve above are not carried over to it.
                    NewCurve = New GraphCurve(NewCurveName, S.MyColor, _
                                                                     S.ThetaPanel2, S.EL)
                    criticalAngleGraph.addCurve(NewCurve)


                End If

                'X axis
                Dim stepX = Math.Max(criticalAngleGraph.GraphControl.GraphPane.XAxis.Scale.MajorStep, 0.5)
                ' Both steps are clamped from below: major at least 0.5 and minor at least 0.1
                ' degrees. For example, an automatic major step of 0.2 becomes 0.5, while 5 stays
                ' 5.
                Dim tickX = Math.Max(criticalAngleGraph.GraphControl.GraphPane.XAxis.Scale.MinorStep, 0.1)
                criticalAngleGraph.GraphControl.GraphPane.XAxis.Scale.MajorStep = stepX
                criticalAngleGraph.GraphControl.GraphPane.XAxis.Scale.MinorStep = tickX

                'Get basic graph object and remove outline
                criticalAngleGraph.GraphControl.GraphPane.Border.IsVisible = False
                ' The image is taken after the border is hidden and the steps are set, so the
                ' bitmap reflects them. The temporary image is disposed right after it is drawn.
                Dim CriticalAngleBmp As Image = criticalAngleGraph.GraphControl.GetImage()

                'Draw Critical angles vs elevation
                'On a bitmap
                g.Clear(Color.White)
                ' The chart is placed at x = 250, which leaves the left 250 pixels for the boring
                ' section and wall drawn next.
                g.DrawImage(CriticalAngleBmp, 250, 0)
                CriticalAngleBmp.Dispose()

                'Display wall graphics

                Dim tmpYmax As Double, tmpYmin As Double 'define maximum and minimum bottom and top boundaries on displayed wall

                ' The wall drawing reuses the chart's elevation range, so the section lines up
                ' with the graph's Y axis.
                tmpYmax = criticalAngleGraph.GraphControl.GraphPane.YAxis.Scale.Max
                tmpYmin = criticalAngleGraph.GraphControl.GraphPane.YAxis.Scale.Min


                ' Top is the pixel row of the axis maximum and Bottom that of the minimum, because
                ' screen Y grows downward. tmpMaxY is also passed below as the vertical origin for
                ' the section and the wall.
                Dim tmpMaxY As Single = criticalAngleGraph.GraphControl.GraphPane.Chart.Rect.Top
                Dim tmpMinY As Single = criticalAngleGraph.GraphControl.GraphPane.Chart.Rect.Bottom
                ' Gives pixels per elevation unit as chart height in pixels over the elevation
                ' range. For example, a rectangle from 40 to 540 with a Y axis from -10 to 10
                ' gives 500 / 20 = 25.
                Dim tmpScaleY As Double = Math.Abs(tmpMaxY - tmpMinY) / (tmpYmax - tmpYmin)

                'Set wall graphics parameters
                With WallDraw
                    .Ymax = tmpYmax
                    .Ymin = tmpYmin
                    ' For the boring section, the X range starts at the project's left coordinate
                    ' and spans 3 units at 25 pixels per unit, which is 75 pixels.
                    .Xmin = DesignSections(S.DSindex).ProjectInfo.Left
                    .Xmax = DesignSections(S.DSindex).ProjectInfo.Left + 3 'arbitrary wall dimension
                    .ScaleY = tmpScaleY
                    .ScaleX = 25 'to match large PDF graph scale

                    .ReverseY = True 'to plot elevation on inverted graph
                End With

                'Draw boring name and section (daylight from left) on the left of the wall
                DrawBoringSectionTableFormat(g, Borings(DesignSections(S.DSindex).BoringIndex), _
                                             WallDraw, 20, _
                                             tmpMaxY, S.MyStage, DesignSections(S.DSindex), _
                                             False, 0, MyFontMedium, MyFontSmall, False)

                'Change X coordinate system and draw wall
                With WallDraw
                    ' The X system is reset for the wall: it spans from the wall's first point to
                    ' the first stage's first right-surface point, scaled to 50 pixels. For
                    ' example, 0 to 10 gives 5 pixels per unit, and the wall is drawn at x = 175,
                    ' between the section at x = 20 and the chart at x = 250.
                    .Xmin = DesignSections(S.DSindex).MyWall(0).X
                    .Xmax = DesignSections(S.DSindex).Stages(0).SurfaceR(0).X
                    .ScaleX = 50 / (.Xmax - .Xmin)
                End With

                DrawMyWall_Slcomb(g, DesignSections(S.DSindex).MyWall(0), WallDraw, 175, tmpMaxY, False, 0, MyFontMedium, S.MyStage, S.DSindex, S)

                'Draw Wall data table
                Dim tmpTable(,) As String
                ' GenerateInputTable fills tmpTable by reference with the combination's input
                ' values, labelled with the case number. DrawTableGR then renders it onto the same
                ' bitmap.
                S.GenerateInputTable(tmpTable, "Case " & MyIndex)
                DrawTableGR(g, True, 0, 2, 2, SECTION_TITLE_HEIGHT, 600, tmpTable, True, "Stability combination data", _
                                     12, 700, MyFontLarge, MyFontLarge, True, Color.LightYellow)

                'BUILD THE XTRA REPORT
                With builder
                    ' The composed bitmap gets the title block appended, with the drawing date in
                    ' short date format, and is added at left 0 as the report's only content.
                    .addImage(0, Utils.insertInfoRectangle(src, "Critical wedge angles vs. elevation graph", GeneralInfo.Engineer, GeneralInfo.Company, Utils.infoRectOwner, Utils.infoRectVersion, MyProjectFilename, DrawDate.ToShortDateString))
                End With
                Return builder.getReport()
            Catch exc As Exception
                ' Any failure while drawing or building discards the partial report and yields
                ' Nothing. The Finally block still releases g and the graph control.
                Return Nothing
            Finally
                g.Dispose()
                criticalAngleGraph.Dispose()
            End Try
            
        End Function

        ''' <summary>
        ''' Builds a sub-report with a title line and the combination's detailed results table. It
        ''' returns Nothing both when the combination is not calculated and when any step fails.
        ''' </summary>
        Public Shared Function InsertTrenchDetailedTable(ByRef S As MOD_SlurryTrench.SlurryCombination, _
                                                                ByRef MyIndex As Integer, _
                                                                ByRef DrawDate As Date) As XtraReport
            'Draw table with detailed results including factors added for AASHTO design
            Dim builder As New XtraReportBuilder
            Dim TableTitle As String
            Dim OutputTable(,) As String
            Dim DColWidth() As Integer
            Dim R As Integer

            Try
                TableTitle = "Trench stability: 2D & 3D table results, case " & MyIndex
                If S.SLcombIsCalculated = True Then
                    ' GenerateFSTHtable fills OutputTable by reference. Its first dimension is
                    ' taken as the column count, so one width entry is created per column.
                    S.GenerateFSTHtable(S, OutputTable, True, False)
                    ReDim DColWidth(0 To UBound(OutputTable, 1))
                    ' Every column gets a fixed width of 50. For example, a table whose
                    ' first-dimension upper bound is 5 gets six widths totalling 300.
                    For R = 0 To UBound(DColWidth)
                        DColWidth(R) = 50
                    Next
                    With builder
                        .addLine(0, TableTitle, MyFontLarge)
                        .addTable(0, DColWidth, OutputTable, DevExpress.XtraPrinting.BorderSide.All, MyFontMedium, 1, True)
                    End With
                    'get the report content of report builder
                    Return builder.getReport
                Else
                    ' Throwing here sends an uncalculated combination through the same Catch as
                    ' real errors.
                    Throw New System.Exception
                End If
            Catch exc As Exception
                Return Nothing
            End Try

        End Function
    End Class

    ''' <summary>
    ''' Reads named text blocks from per-language text files and resolves image paths from them. All
    ''' members are shared, so every caller sees the same cache and settings.
    ''' </summary>
    Public Class ReportContent
        ''' <summary>
        ''' Cache keyed by the caller's file name. Each value maps a trimmed, bracketed header line
        ''' such as "[TITLE]" to the text that follows it.
        ''' </summary>
        Public Shared files As New Dictionary(Of String, Dictionary(Of String, String))
        ''' <summary>
        ''' When the start-up path ends in "bin", its last four characters ("\bin") are stripped so
        ''' files come from the parent's Report folder; for example, "C:\App\bin" gives
        ''' "C:\App\Report\". Any other start-up path gets "\Report\" appended directly.
        ''' </summary>
        Public Shared fileDir As String = IIf(Application.StartupPath.EndsWith("bin"), Application.StartupPath.Substring(0, Application.StartupPath.Length - 4), Application.StartupPath) & "\Report\"
        Public Shared imageDir As String = fileDir & "Images\"
        ''' <summary>
        ''' While True, getBlock rereads the file on every call, so edits to the text files show up
        ''' without restarting. Set it to False to keep the first loaded copy.
        ''' </summary>
        Public Shared reloadContentsEveryTime As Boolean = True
        ''' <summary>
        ''' When True, placeholders in each block are replaced once, at load time, using the default
        ''' design section and stage indices below.
        ''' </summary>
        Public Shared enableVariableReplacement As Boolean = False
        Public Shared defaultDesignSectionIndex As Integer = 0
        Public Shared defaultStageIndex As Integer = 0

        ''' <summary>
        ''' Loads the file when it is not cached or reloading is forced, then looks up the block by
        ''' wrapping the upper-cased name in brackets. loadFile stores headers exactly as written,
        ''' so only headers written in upper case in the file can be found. A missing file or block
        ''' returns an empty string.
        ''' </summary>
        Public Shared Function getBlock(ByRef fileName As String, ByRef blockName As String) As String
            If Not files.ContainsKey(fileName) Or reloadContentsEveryTime Then
                loadFile(fileName)
            End If
            If files.ContainsKey(fileName) Then
                Dim d As Dictionary(Of String, String) = files(fileName)
                If d.ContainsKey("[" & blockName.ToUpper & "]") Then
                    Return d("[" & blockName.ToUpper & "]")
                End If
            End If
            Return ""
        End Function

        ''' <summary>
        ''' Treats a block's text as an image path and tries these locations in order: as given,
        ''' under fileDir, under imageDir, then under fileDir's parent. Returns Nothing when the
        ''' block is empty, no candidate exists, or loading throws.
        ''' </summary>
        Public Shared Function getImage(ByRef fileName As String, ByRef blockName As String) As Bitmap
            Try
                Dim block As String = getBlock(fileName, blockName)
                If block Is Nothing Or block = "" Then
                    Return Nothing
                End If
                ' Both spellings of the report image prefix are rewritten to the "Report\Images\"
                ' folder. For example, "report/image/logo.png" becomes "Report\Images\logo.png".
                block = block.Replace("report/image/", "Report\Images\")
                block = block.Replace("report\image\", "Report\Images\")
                Dim absolute As String = block
                'Test variations of the path and image name
                If File.Exists(absolute) = False Then
                    absolute = fileDir & block
                End If
                ' Prefixing fileDir to a path that already starts with "Report\" doubles that
                ' folder. Here "...\Report\Report\Images\logo.png" collapses to
                ' "...\Report\Images\logo.png".
                absolute = absolute.Replace("Report\Report\", "Report\")
                If File.Exists(absolute) = False Then
                    absolute = imageDir & block
                End If

                If File.Exists(absolute) = False Then
                    absolute = fileDir & "..\" & block
                End If
                If File.Exists(absolute) Then
                    ' Image.FromFile keeps the file open for as long as the returned image lives,
                    ' so the caller owns the bitmap and should dispose it.
                    Return Image.FromFile(absolute)
                End If
                Return Nothing
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Parses one text file into the files cache. A line whose trimmed text starts with "[" and
        ''' ends with "]" opens a new block, and the following non-empty lines, joined with line
        ''' breaks, become its text until the next header. Lines before the first header are
        ''' dropped, and a missing file leaves the cache untouched.
        ''' </summary>
        Private Shared Sub loadFile(ByRef fileName As String)
            ' For example, fileName "help" with a language whose name begins "Eng" reads fileDir &
            ' "help_ENG.txt".
            Dim fullpath = fileDir & fileName & "_" & fileLang() & ".txt"
            Dim reader As StreamReader = Nothing
            If File.Exists(fullpath) Then
                Try
                    reader = New StreamReader(fullpath, System.Text.Encoding.Default)
                    Dim blocks As New Dictionary(Of String, String)
                    ' The old entry is replaced before parsing. A failure partway, such as a
                    ' duplicate header making blocks.Add throw, therefore leaves only the blocks
                    ' read up to that point in the cache.
                    If files.ContainsKey(fileName) Then
                        files.Remove(fileName)
                    End If
                    files.Add(fileName, blocks)
                    Dim currentLine As String, trimmedLine As String
                    Dim currentBlock As String = Nothing
                    Dim blockText As String = ""
                    Do Until reader.EndOfStream
                        currentLine = reader.ReadLine
                        trimmedLine = currentLine.Trim
                        If trimmedLine.StartsWith("[") And trimmedLine.EndsWith("]") Then
                            If currentBlock IsNot Nothing Then
                                If enableVariableReplacement Then
                                    blockText = replaceVariables(blockText)
                                End If
                                blocks.Add(currentBlock, blockText)
                                blockText = ""
                            End If
                            currentBlock = trimmedLine
                        Else
                            If currentLine <> "" Then
                                ' Only truly empty lines are skipped. Whitespace-only lines are
                                ' kept, and each kept line is stored untrimmed.
                                blockText = IIf(blockText = "", "", blockText & vbNewLine) & currentLine
                            End If
                        End If
                    Loop
                    ' The last block has no following header to close it, so it is stored after
                    ' the loop.
                    If currentBlock IsNot Nothing Then
                        If enableVariableReplacement Then
                            blockText = replaceVariables(blockText)
                        End If
                        blocks.Add(currentBlock, blockText)
                    End If
                Catch ex As Exception
                End Try
            End If
            Try
                reader.Close()
            Catch ex As Exception
            End Try
        End Sub

        Private Shared Function fileLang() As String
            ' Takes the first three letters of the current language name in upper case. A name
            ' shorter than three characters throws.
            Return CurrentLanguage.name.Substring(0, 3).ToUpper
        End Function

        Private Shared Function replaceVariables(ByRef text As String) As String
            Return replaceVariables(text, defaultDesignSectionIndex, defaultStageIndex)
        End Function

        Private Shared Function replaceVariables(ByRef text As String, ByVal designSectionIndex As Integer) As String
            Return replaceVariables(text, designSectionIndex, defaultStageIndex)
        End Function

        ''' <summary>
        ''' Replaces each listed {placeholder} with project data from the chosen design section, the
        ''' current clock, or the project file name; any other braces are left as they are. An index
        ''' outside DesignSections throws, and loadFile's Catch then drops the rest of that file.
        ''' </summary>
        Private Shared Function replaceVariables(ByVal text As String, ByVal designSectionIndex As Integer, ByVal stageIndex As Integer) As String
            text = text.Replace("{project_name}", DesignSections(designSectionIndex).ProjectInfo.Name)
            text = text.Replace("{company_name}", DesignSections(designSectionIndex).ProjectInfo.Company)
            text = text.Replace("{engineer_name}", DesignSections(designSectionIndex).ProjectInfo.Engineer)
            text = text.Replace("{file_number}", DesignSections(designSectionIndex).ProjectInfo.FileNumber)
            ' Time and date use the current culture's formats and are taken when the replacement
            ' runs, which is when the file is loaded.
            text = text.Replace("{current_time_stamp}", DateTime.Now.ToString)
            text = text.Replace("{current_date}", DateTime.Now.ToShortDateString)
            text = text.Replace("{design_section_number}", designSectionIndex.ToString)
            text = text.Replace("{design_section_name}", DesignSections(designSectionIndex).Name)
            text = text.Replace("{file_name_full}", MyProjectFilename)
            Try
                If MyProjectFilename = "" Or MyProjectFilename Is Nothing Then
                    text.Replace("{project_name}", "Untitled")
                Else
                    ' The bare file name is cut between the last slash of either kind and the last
                    ' dot. For example, "C:\jobs\site.trn" gives slash 7 and dot 12, so
                    ' Substring(8, 4) is "site".
                    Dim slash As Integer = Math.Max(MyProjectFilename.LastIndexOf("\"), MyProjectFilename.LastIndexOf("/"))
                    Dim dot As Integer = MyProjectFilename.LastIndexOf(".")
                    If slash > 0 Then
                        ' IIf evaluates both substrings, so a dot before the last slash, as in
                        ' "C:\my.dir\file", gives a negative length and throws; the Catch then
                        ' leaves text as it was at this step. A slash at index 0 fails slash > 0,
                        ' so the whole name is used.
                        text = text.Replace("{project_name}", IIf(dot > 0, MyProjectFilename.Substring(slash + 1, dot - slash - 1), MyProjectFilename.Substring(slash + 1)))
                    Else
                        text = text.Replace("{project_name}", MyProjectFilename)
                    End If
                End If
            Catch ex As Exception
            End Try
            Return text
        End Function

    End Class

    ''' <summary>
    ''' Shared helpers for report bitmaps, XML export, XtraReports tables and string grids.
    ''' </summary>
    Public Class Utils
        Public Shared Function infoRectOwner() As String
            Return "Northwind Geotech Ltd"
        End Function

        Public Shared Function infoRectVersion() As String
            Return "Trench 2024"
        End Function

        ''' <summary>
        ''' True only when ":\" starts at index 1, meaning a drive-letter path such as "C:\data".
        ''' UNC paths, "C:/data" and relative paths all return False.
        ''' </summary>
        Public Shared Function isAbsolutePath(ByRef path As String) As Boolean
            If path.IndexOf(":\") = 1 Then
                isAbsolutePath = True
            Else
                isAbsolutePath = False
            End If
        End Function

        ''' <summary>
        ''' Saves the bitmap as uncompressed BMP bytes in memory and writes them as one base64 run
        ''' at the writer's current position.
        ''' </summary>
        Public Shared Sub writeImageToXML(ByRef bmp As Bitmap, ByRef xml As Xml.XmlTextWriter)
            Dim ms As New System.IO.MemoryStream
            bmp.Save(ms, System.Drawing.Imaging.ImageFormat.Bmp)
            Dim byteArr As Byte() = ms.ToArray
            xml.WriteBase64(byteArr, 0, byteArr.Length)
            ms.Dispose()
        End Sub

        ''' <summary>
        ''' Supplies the shared logoImage as the logo argument.
        ''' </summary>
        Public Shared Function insertInfoRectangle(ByRef bmp As Bitmap, ByRef title As String, ByRef author As String, ByRef company As String, ByRef owner As String, ByRef version As String, ByRef fileName As String, ByRef time As String) As Bitmap
            Return insertInfoRectangle(bmp, title, author, company, owner, version, fileName, time, logoImage)
        End Function

        ''' <summary>
        ''' Returns a new bitmap 60 pixels taller than bmp, with bmp copied to the top and a
        ''' bordered title block in the added strip. A 700 by 770 source gives 700 by 830. bmp
        ''' itself is not disposed, and the caller owns the result.
        ''' </summary>
        Public Shared Function insertInfoRectangle(ByRef bmp As Bitmap, ByRef title As String, ByRef author As String, ByRef company As String, ByRef owner As String, ByRef version As String, ByRef fileName As String, ByRef time As String, ByRef logo As Bitmap) As Bitmap
            'Define sizes and locations
            Dim rw As Integer = 200 'logo rectangle length
            ' rh is used as a width: the right-hand column for owner, version and time starts at x
            ' = w - rh, which is 550 for a 700-wide image.
            Dim rh As Integer = 150
            Dim bh As Integer = 60 '"balk" height
            ' The file name row takes the bottom 20 pixels left of that column. The line at x = rw
            ' splits the 40 pixels above it into the author/company cell and the title cell.
            Dim bh2 As Integer = 20 'project Path height
            Dim w As Integer = bmp.Width
            Dim h As Integer = bmp.Height + bh


            Dim b As New Bitmap(w, h, Imaging.PixelFormat.Format32bppArgb)
            Dim g As Graphics = Graphics.FromImage(b)
            Dim pen As Pen = New Pen(Color.Black, 1)


            g.Clear(Color.White)
            g.DrawImage(bmp, 0, 0)
            'draw boundary rectangle (around general information section)
            g.DrawLine(pen, 1, 1, w - 1, 1)
            g.DrawLine(pen, 1, 1, 1, h - 1)
            g.DrawLine(pen, 1, h - 1, w - 1, h - 1)
            g.DrawLine(pen, w - 1, 1, w - 1, h - 1)
            'general info section top
            g.DrawLine(pen, 1, h - bh, w - 1, h - bh)
            'project path section
            g.DrawLine(pen, 1, h - bh2, w - rh, h - bh2)
            'title and info section divider 1
            g.DrawLine(pen, w - rh, h - CInt(bh * 0.666), w - 1, h - CInt(bh * 0.666))
            'title and info section divider 2
            g.DrawLine(pen, w - rh, h - CInt(bh * 0.333), w - 1, h - CInt(bh * 0.333))
            g.DrawLine(pen, rw, h - bh, rw, h - bh2)
            'logo section divider
            g.DrawLine(pen, w - rh, h - bh, w - rh, h - 1)
            'print author

            Dim f As New Font("Times New Roman", 9, FontStyle.Regular)
            g.DrawString(lstr(346) & author, f, Brushes.Black, 6, h - bh + 22)
            g.DrawString(lstr(347) & company, f, Brushes.Black, 6, h - bh + 2)
            g.DrawString(fileName, f, Brushes.Black, 6, h - bh2 + 2)

            Dim fs As New Font("Times New Roman", 7, FontStyle.Regular)
            ' CInt rounds bh * 0.666 to 40 and bh * 0.333 to 20, so the right column has three
            ' 20-pixel rows. Owner, version and time each sit 3 pixels below the top of their row.
            g.DrawString(owner, fs, Brushes.Black, w - rh + 5, h - bh + 3)
            g.DrawString(version, fs, Brushes.Black, w - rh + 5, h - CInt(bh * 0.666) + 3)
            g.DrawString(time, fs, Brushes.Black, w - rh + 5, h - CInt(bh * 0.333) + 3)

            Dim ft As New Font("Times New Roman", 10, FontStyle.Regular)
            ' The title is centred between x = rw and x = w - rh. For w = 700 the centre is 375,
            ' and half the measured title width is subtracted from it.
            g.DrawString(title, ft, Brushes.Black, CInt((rw + (w - rh)) / 2) - CInt(g.MeasureString(title, ft).Width / 2), h - bh + 8)
            ft.Dispose()
            fs.Dispose()
            f.Dispose()
            pen.Dispose()
            g.Dispose()

            Return b
        End Function

        ''' <summary>
        ''' Builds an XRTable of rowCount rows with one cell per column width, taking cell text from
        ''' data(col, row). data may be Nothing to get an empty grid. Any failure, such as data
        ''' smaller than the grid, returns Nothing.
        ''' </summary>
        Public Shared Function createTable(ByVal rowCount As Integer, ByVal rowHeight As Integer, ByRef columnWidths() As Integer, ByRef data(,) As String, ByVal borders As BorderSide, ByVal font As Font, ByRef foreColor As Color, ByRef backColor1 As Color, ByRef backColor2 As Color, ByVal headerRows As Integer, ByRef headerColor As Color) As XRTable
            Try
                ' Row height is raised to at least 1.2 times the font height. For example, a
                ' 15-pixel font lifts a requested 12 to 18.
                If rowHeight < font.Height * 1.2 Then
                    rowHeight = font.Height * 1.2
                End If
                Dim headerTotalLength As Integer = 0
                For i = columnWidths.GetLowerBound(0) To columnWidths.GetUpperBound(0)
                    headerTotalLength += columnWidths(i)
                Next
                Dim xrTable As New XRTable()
                xrTable.BeginInit()
                xrTable.Rows.Clear()
                xrTable.Borders = borders
                ' The size is set from the summed widths and the row count. Cells can neither grow
                ' nor shrink, so longer text does not enlarge a row.
                xrTable.Size = New Size(headerTotalLength, rowHeight * rowCount)

                For row = 0 To rowCount - 1
                    Dim header As New XRTableRow()
                    header.Cells.Clear()
                    header.Size = New Size(headerTotalLength, rowHeight)
                    header.CanGrow = False
                    header.CanShrink = False
                    For col = columnWidths.GetLowerBound(0) To columnWidths.GetUpperBound(0)

                        Dim cell As New XRTableCell()
                        cell.TextAlignment = TextAlignment.MiddleCenter
                        cell.Size = New Size(columnWidths(col), rowHeight)
                        cell.Font = font
                        cell.CanGrow = False
                        cell.CanShrink = False
                        cell.ForeColor = foreColor
                        ' Rows below headerRows get headerColor, and the rest alternate by (row +
                        ' headerRows) Mod 2. With one header row, row 1 gives 2 Mod 2 = 0 and
                        ' backColor1, and row 2 gives backColor2. The first data row always gets
                        ' backColor1.
                        If row < headerRows Then
                            cell.BackColor = headerColor
                        Else
                            If (row + headerRows) Mod 2 = 0 Then
                                cell.BackColor = backColor1
                            Else
                                cell.BackColor = backColor2
                            End If
                        End If
                        If data IsNot Nothing Then
                            cell.Text = data(col, row)
                        End If

                        header.Cells.Add(cell)
                    Next
                    xrTable.Rows.Add(header)
                Next
                xrTable.EndInit()
                Return xrTable
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''Adds rows to the top of the table, shifting data down.
        Public Shared Function addHeaderRow(ByRef table(,) As String)
            addHeaderRow(table, 1)
        End Function
        ''Adds rows to the top of the table, shifting data down.
        Public Shared Function addHeaderRow(ByRef table(,) As String, ByVal count As Integer)
            Try
                ' ReDim Preserve can grow only the last dimension, which is the row index, so rows
                ' are added at the bottom and the existing rows are copied down by count. Copying
                ' starts from the last row so no row is overwritten before it moves. The top rows
                ' keep their old text; with count 1, rows 0 and 1 both hold the old row 0.
                Dim uw As Integer = UBound(table, 1)
                Dim uh As Integer = UBound(table, 2)
                ReDim Preserve table(uw, uh + count)
                Dim dy As Integer
                For y = uh To 0 Step -1
                    dy = y + count
                    For x = 0 To uw
                        table(x, dy) = table(x, y)
                    Next
                Next
            Catch ex As Exception

            End Try
        End Function

        ''' <summary>
        ''' Copies a w by h block starting at column x, row y into a new zero-based array. For
        ''' example, x 1, y 2, w 2, h 3 reads columns 1 to 2 and rows 2 to 4. Any index outside the
        ''' table returns Nothing rather than a partial copy.
        ''' </summary>
        Public Shared Function getSubArray(ByRef table(,) As String, ByVal x As Integer, ByVal y As Integer, ByVal w As Integer, ByVal h As Integer) As String(,)
            Try
                Dim newArr(w - 1, h - 1) As String
                For sx = 0 To w - 1
                    For sy = 0 To h - 1
                        newArr(sx, sy) = table(sx + x, sy + y)
                    Next
                Next
                Return newArr
            Catch ex As Exception
                Return Nothing
            End Try
        End Function
    End Class

    Partial Public Class XtraReportBuilder

        ''' <summary>
        ''' One font instance is shared by all builders.
        ''' </summary>
        Private Shared defaultFont As Font = New Font("Times New Roman", 10, FontStyle.Regular)

        ''' <summary>
        ''' Starts with an empty report and one header band of zero height. position is the running
        ''' Y at which the next control is placed.
        ''' </summary>
        Public Sub New()
            report = New XtraReport()
            band = New ReportHeaderBand()
            band.Height = 0
            position = 0
            autoAdvance = True
        End Sub

        ''' <summary>
        ''' Replaces any bands on the report with the single band built so far, then adjusts widths
        ''' to pageWidth. Repeated calls return the same report object.
        ''' </summary>
        Public Function getReport() As XtraReport
            report.Bands.Clear()
            report.Bands.Add(band)
            adjustWidths(report, pageWidth)
            Return report
        End Function

        Public Function getBand() As Band
            Return band
        End Function

        Public Sub setAutoAdvance(ByVal advance As Boolean)
            autoAdvance = advance
        End Sub

        Public Function getAutoAdvance() As Boolean
            Return autoAdvance
        End Function

        ''' <summary>
        ''' A second call while a panel is open is ignored, so groups do not nest. The panel starts
        ''' at the current position and spans the page width.
        ''' </summary>
        Public Sub beginKeepTogether()
            If keepTogether Is Nothing Then
                keepTogether = New XRPanel()
                keepTogether.Left = 0
                keepTogether.Top = position
                keepTogether.Width = pageWidth
            End If
        End Sub

        ''' <summary>
        ''' The panel's height is the lowest bottom edge among its controls, computed with
        ''' calcHeight. The panel is added to the band only here.
        ''' </summary>
        Public Sub endKeepTogether()
            If keepTogether IsNot Nothing Then
                keepTogether.Height = 0
                For Each ctrl As XRControl In keepTogether.Controls
                    Dim ht As Integer = calcHeight(ctrl)
                    If keepTogether.Height < ctrl.Top + ht Then
                        keepTogether.Height = ctrl.Top + ht
                    End If
                Next
                band.Controls.Add(keepTogether)
                keepTogether = Nothing
            End If
        End Sub

        ''' <summary>
        ''' Moves the placement position down by pixels and returns the new position. A negative
        ''' value moves it up.
        ''' </summary>
        Public Function addSpace(ByVal pixels As Integer) As Integer
            position += pixels
            Return position
        End Function

        ''' <summary>
        ''' A Nothing subreport is ignored and returned unchanged. Otherwise the control starts at
        ''' zero height and takes the page width to the right of left.
        ''' </summary>
        Public Function addSubreport(ByVal left As Integer, ByRef subreport As XtraReport) As XtraReport
            If Not subreport Is Nothing Then
                Dim r As New XRSubreport()
                r.ReportSource = subreport
                r.Height = 0
                r.Width = pageWidth - left
                r.Top = position
                r.Left = left
                addControl(r)
                advance(1) 'minor offset added so the reports don't run together
            End If
            Return subreport
        End Function

        ''' <summary>
        ''' The break is placed at the current position.
        ''' </summary>
        Public Function addPageBreak() As XRPageBreak
            Dim pb As New XRPageBreak()
            pb.Top = position
            addControl(pb)
            advance(4) 'slightly longer advance to account for xrPageBreak's string size variances
            Return pb
        End Function

        ''' <summary>
        ''' Uses the page width remaining to the right of left as the label width.
        ''' </summary>
        Public Function addLine(left As Integer, ByRef text As String, ByRef font As Font) As XRLabel
            Return addLine(left, pageWidth - left, text, font)
        End Function

    End Class

End Module
