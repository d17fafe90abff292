' Builds two DevExpress sub-reports, each through an XtraReportBuilder that collects lines, tables
' and images and hands back the finished report from getReport. WaleBeamReport describes one wale
' beam as text, adds a property table for its BEAM or SLAB wale section and a 200x200 sketch of
' that section, then adds the beam's results table. InsertTrenchFS_ElevationGraphWithSection draws
' a safety-factor-versus-elevation graph into a 700x770 bitmap. It then draws a boring log and
' wall sketch onto the same bitmap, using the graph's vertical scale so they line up, and adds a
' data table and title block. Both functions read shared globals such as DesignSections, Borings
' and GeneralInfo, and return Nothing if any exception reaches their outer handler.
Imports DevExpress.XtraReports.UI, DevExpress.XtraReports.Parameters, DevExpress.XtraReports
Imports DevExpress.XtraPrinting, DevExpress.XtraPrinting.Native, DevExpress.XtraPrinting.Control
Imports System.Windows.Forms
Imports System.Security.Permissions
Imports System.Drawing.Imaging

Partial Module Reports

    Partial Public Class SubReport

        ''' <summary>
        ''' The wale section is passed ByRef, so replacing a blank beam name with a space below
        ''' changes the caller's section as well. Any index below that is out of range, such as the
        ''' support index or a material index, throws into the outer Catch, and the whole report
        ''' comes back as Nothing.
        ''' </summary>
        Public Shared Function WaleBeamReport(ByRef W As MOD_WaleBeams.WaleBeam, ByRef MyW As MOD_Wales.WaleSection, ByRef DS As MOD_DesignSections.DesignSection) As XtraReport
            Dim X As New XtraReportBuilder
            ' Declared before the Try and set to Nothing so that Finally disposes it only if it
            ' was created.
            Dim g As Graphics = Nothing
            Try
                X.addLine(SECTION_TITLE_LEFT, lstr(3207) & W.Name, SECTION_TITLE_FONT)
                X.addSpace(1)
                Dim bmp As New Bitmap(200, 200, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
                g = Graphics.FromImage(bmp)
                Dim mystring As String = ""

                ' Only wall index 0 or 1 gets a label; any other value leaves the text empty, so
                ' the line starts directly with ", X=".
                Select Case W.Wallindex
                    Case 0 : mystring = lstr(3208)
                    Case 1 : mystring = lstr(3209)
                End Select
                mystring += ", X= " & Math.Round(W.x, 3) & " " & GeneralInfo.UnitL & ", Z= " & Math.Round(W.z, 3) & " " & GeneralInfo.UnitL
                X.addLines(0, mystring, SECTION_TEXT_FONT)
                ' Looks up the support spacing from the design section using the beam's support
                ' index.
                mystring = lstr(3210) & W.Supportindex & lstr(3211) & DS.Supports(W.Supportindex).S & " " & GeneralInfo.UnitL
                X.addLines(0, mystring, SECTION_TEXT_FONT)
                mystring = lstr(3212) & Math.Round(W.Angle, 2) & " deg"
                X.addLines(0, mystring, SECTION_TEXT_FONT)
                If W.IsPointLoad = True Then mystring = lstr(3213) Else mystring = lstr(3214)
                mystring += lstr(3215) & W.BaseType
                X.addLines(0, mystring, SECTION_TEXT_FONT)
                mystring = lstr(3216)
                ' Unbraced-length types 0 to 2 each add their own label and the rounded length;
                ' any other type prints only the leading text, with no length.
                Select Case W.TypeUnbracedY
                    Case 0 : mystring = mystring & lstr(3217) & Math.Round(W.LunbracedY, 3) & " " & GeneralInfo.UnitL
                    Case 1 : mystring = mystring & lstr(3218) & Math.Round(W.LunbracedY, 3) & " " & GeneralInfo.UnitL
                    Case 2 : mystring = mystring & lstr(3219) & Math.Round(W.LunbracedY, 3) & " " & GeneralInfo.UnitL
                End Select
                X.addLines(0, mystring, SECTION_TEXT_FONT)

                mystring = ""
                ' Axial load option: 0 shows only a label, 1 a percentage and 2 a user force in
                ' force units; any other value prints an empty line.
                Select Case W.Ntype
                    Case 0 : mystring = lstr(3220)
                    Case 1 : mystring = lstr(3221) & Math.Round(W.Npercent, 3) & "%"
                    Case 2 : mystring = lstr(3222) & Math.Round(W.Nuser, 3) & " " & GeneralInfo.UnitF
                End Select
                X.addLines(0, mystring, SECTION_TEXT_FONT)
                X.addLines(0, " ", SECTION_TEXT_FONT)
                X.addLines(0, lstr(3223) & MyW.Name, SECTION_TEXT_FONT)
                ' Only BEAM and SLAB sections get a property table; any other type gets neither a
                ' table nor the drawing bounds set further down.
                Select Case MyW.Type
                    Case MOD_Wales.WaleSectionType.BEAM
                        If MyW.UseMultipleBeams = True Then
                            mystring = lstr(3224) & MyW.nBeams & lstr(3225) & Math.Round(MyW.Cclear, GeneralInfo.RoundDX) & " " & GeneralInfo.UnitD
                            X.addLines(0, mystring, SECTION_TEXT_FONT)
                        End If
                        If MyW.IsChannel = True Then
                            mystring = lstr(3226)
                            X.addLines(0, mystring, SECTION_TEXT_FONT)
                        End If
                        ' The 18 widths match the 18 columns of titles. The first index of titles
                        ' is the column and the second is the row: row 0 holds names, row 1 units
                        ' and row 2 the section's values.
                        Dim widths() As Integer = {45, 62, 35, 35, 30, 30, 35, 35, 35, 35, 35, 35, 35, 35, 35, 30, 30, 35}
                        Dim titles(17, 2) As String
                        titles(0, 0) = "Name" : titles(1, 0) = "Section" : titles(2, 0) = "W" : titles(3, 0) = "A"
                        titles(4, 0) = "D" : titles(5, 0) = "tw tP" : titles(6, 0) = "bf" : titles(7, 0) = "tf"
                        titles(8, 0) = "K" : titles(9, 0) = "Ixx" : titles(10, 0) = "Sxx" : titles(11, 0) = "rX"
                        titles(12, 0) = "Iyy" : titles(13, 0) = "Syy" : titles(14, 0) = "rY" : titles(15, 0) = "rT"
                        titles(16, 0) = "Cw" : titles(17, 0) = "fy"
                        titles(0, 1) = "" : titles(1, 1) = "" : titles(2, 1) = "(" & GeneralInfo.UnitWL & ")" : titles(3, 1) = "(" & GeneralInfo.UnitA & ")"
                        titles(4, 1) = "(" & GeneralInfo.UnitD & ")" : titles(5, 1) = "(" & GeneralInfo.UnitD & ")" : titles(6, 1) = "(" & GeneralInfo.UnitD & ")" : titles(7, 1) = "(" & GeneralInfo.UnitD & ")"
                        titles(8, 1) = "(" & GeneralInfo.UnitD & ")" : titles(9, 1) = "(" & GeneralInfo.UnitI & ")" : titles(10, 1) = "(" & GeneralInfo.UnitSxx & ")" : titles(11, 1) = "(" & GeneralInfo.UnitD & ")"
                        titles(12, 1) = "(" & GeneralInfo.UnitI & ")" : titles(13, 1) = "(" & GeneralInfo.UnitSxx & ")" : titles(14, 1) = "(" & GeneralInfo.UnitD & ")" : titles(15, 1) = "(" & GeneralInfo.UnitD & ")"
                        ' Cw gets the length unit with a 6 appended, so a length unit "in" shows
                        ' as "(in6)".
                        titles(16, 1) = "(" & GeneralInfo.UnitD & "6)" : titles(17, 1) = "(" & GeneralInfo.UnitFy & ")"
                        Dim i As Integer = 0
                        ' A blank name becomes a single space, so the first cell is never empty.
                        If MyW.BM.Name = "" Then MyW.BM.Name = " "
                        titles(0, i + 2) = MyW.BM.Name : titles(1, i + 2) = MyW.BM.Section
                        titles(2, i + 2) = Math.Round(MyW.BM.W, 1).ToString : titles(3, i + 2) = Math.Round(MyW.BM.A, 2).ToString : titles(4, i + 2) = Math.Round(MyW.BM.D, 1).ToString : titles(5, i + 2) = Math.Round(MyW.BM.tw, 3).ToString
                        titles(6, i + 2) = Math.Round(MyW.BM.bf, 3).ToString : titles(7, i + 2) = Math.Round(MyW.BM.tf, 3).ToString : titles(8, i + 2) = Math.Round(MyW.BM.k, 3).ToString : titles(9, i + 2) = Math.Round(MyW.BM.Ixx, 0).ToString
                        titles(10, i + 2) = Math.Round(MyW.BM.Sxx, 1).ToString : titles(11, i + 2) = Math.Round(MyW.BM.rX, 2).ToString : titles(12, i + 2) = Math.Round(MyW.BM.Iyy, 0).ToString : titles(13, i + 2) = Math.Round(MyW.BM.Syy, 1).ToString
                        ' fy comes from the first Ft entry of the selected steel material, and the
                        ' rounded Double is converted to String when it is stored.
                        titles(14, i + 2) = Math.Round(MyW.BM.rY, 2).ToString : titles(15, i + 2) = Math.Round(MyW.BM.rT, 2).ToString : titles(16, i + 2) = Math.Round(MyW.BM.Cw, 1).ToString : titles(17, i + 2) = Math.Round(Steel(MyW.SteelMatIndex).Ft(0), 1)
                        X.addTable(0, widths, titles, BorderSide.All, SECTION_TEXT_FONT, 2, True)
                    Case MOD_Wales.WaleSectionType.SLAB
                        ' Slab heading: a label 600 wide with a 2-point bottom border, then 4
                        ' units of space before the slab text block.
                        Dim L As XRLabel = X.addLine(SECTION_TITLE_LEFT, 600, ReportContent.getBlock("Slabs", "title"), SECTION_TITLE_FONT)
                        L.Borders = BorderSide.Bottom : L.BorderWidth = 2 : X.addSpace(4)
                        X.addLines(0, ReportContent.getBlock("Slabs", "text"), SECTION_TEXT_FONT)
                        ' Twelve widths for the twelve slab columns; the AsTop and AsBot columns
                        ' are wider because they hold a bar count plus a bar name.
                        Dim widths() As Integer = {50, 40, 40, 40, 40, 40, 40, 80, 80, 40, 40, 40}
                        Dim titles(11, 2) As String
                        titles(0, 0) = "Shape" : titles(1, 0) = "Fy" : titles(2, 0) = "Fc'" : titles(3, 0) = "D" : titles(4, 0) = "B" : titles(5, 0) = "Ctop" : titles(6, 0) = "Cbot"
                        titles(7, 0) = "AsTop" : titles(8, 0) = "AsBot" : titles(9, 0) = "Ashear" : titles(10, 0) = "Sh" : titles(11, 0) = "Sv"
                        titles(0, 1) = "" : titles(1, 1) = "(" & GeneralInfo.UnitFy & ")" : titles(2, 1) = "(" & GeneralInfo.UnitFy & ")" : titles(3, 1) = "(" & GeneralInfo.UnitD & ")" : titles(4, 1) = "(" & GeneralInfo.UnitD & ")"
                        titles(5, 1) = "(" & GeneralInfo.UnitD & ")" : titles(6, 1) = "(" & GeneralInfo.UnitD & ")" : titles(7, 1) = "(" & GeneralInfo.UnitA & ")" : titles(8, 1) = "(" & GeneralInfo.UnitA & ")"
                        titles(9, 1) = "(" & GeneralInfo.UnitA & ")" : titles(10, 1) = "(" & GeneralInfo.UnitD & ")" : titles(11, 1) = "(" & GeneralInfo.UnitD & ")"
                        Dim i As Integer = 0
                        titles(0, i + 2) = "Rect"
                        titles(1, i + 2) = Math.Round(RebarSteel(MyW.RebarMatIndex).Ft(0), 1) : titles(2, i + 2) = Math.Round(Concrete(MyW.ConcMatIndex).Fc, 1) : titles(3, i + 2) = Math.Round(MyW.SL.D, 1).ToString : titles(4, i + 2) = Math.Round(MyW.SL.Bf, 1).ToString
                        ' Only the first top and bottom reinforcement layers (index 0) are
                        ' reported, each as its bar count followed by the bar name.
                        titles(5, i + 2) = Math.Round(MyW.SL.Ctop(0), 1).ToString : titles(6, i + 2) = Math.Round(MyW.SL.Cbot(0), 1).ToString : titles(7, i + 2) = MyW.SL.NRtop(0) & lstr(3227) & MyW.SL.RTop(0).Name
                        titles(8, i + 2) = MyW.SL.NRbot(0) & lstr(3227) & MyW.SL.RBot(0).Name
                        ' A shear bar with no name shows fallback text instead of an empty cell.
                        If MyW.SL.Rv.Name <> "" Then titles(9, i + 2) = MyW.SL.Rv.Name Else titles(9, i + 2) = lstr(3228)
                        titles(10, i + 2) = Math.Round(MyW.SL.Sh, 1).ToString : titles(11, i + 2) = Math.Round(MyW.SL.Sv, 1).ToString
                        X.addTable(0, widths, titles, BorderSide.All, SECTION_TEXT_FONT, 2, True)
                End Select

                Dim PP As New Pen(Color.Black, 1)

                ' A fresh WaleBeam is drawn instead of W, so the sketch shows only the section
                ' shape at W's angle, not W's own stored position.
                Dim WW As New MOD_WaleBeams.WaleBeam : WW.ResetInputStages(0) : WW.IsActive(0) = True
                WW.Angle = W.Angle
                ' Failures while drawing are swallowed here, so the report is still built, just
                ' without the image.
                Try
                    g.Clear(Color.White)

                    Dim MS As Double
                    ' The beam count is raised to at least 1, so a zero count still produces a
                    ' non-zero drawing height.
                    Dim NBeam As Integer = MyW.nBeams : If NBeam < 1 Then NBeam = 1
                    Dim P As MODprojectInfo.ProjectInformation
                    P.UnitSystem = GeneralInfo.UnitSystem
                    Select Case MyW.Type
                        Case MOD_Wales.WaleSectionType.BEAM
                            ' The bounds are ±D horizontally, with the total flange width of all
                            ' beams centred vertically, in converted units. For example, D=12,
                            ' bf=8, 2 beams and ConvDX=1 give Left -12, Right 12, Top 8, Bottom
                            ' -8.
                            P.Left = -1 * MyW.BM.D * GeneralInfo.ConvDX : P.Right = +1 * MyW.BM.D * GeneralInfo.ConvDX
                            P.Top = NBeam * MyW.BM.bf * GeneralInfo.ConvDX / 2
                            P.Bottom = -NBeam * MyW.BM.bf * GeneralInfo.ConvDX / 2
                        Case MOD_Wales.WaleSectionType.SLAB
                            P.Left = -1 * MyW.SL.D * GeneralInfo.ConvDX : P.Right = +1 * MyW.SL.D * GeneralInfo.ConvDX
                            P.Top = NBeam * MyW.SL.Bf * GeneralInfo.ConvDX / 2
                            P.Bottom = -NBeam * MyW.SL.Bf * GeneralInfo.ConvDX / 2
                            ' Slab sections are always sketched at angle 0, whatever the beam
                            ' angle is.
                            WW.Angle = 0
                    End Select
                    ' With the example bounds, scaleX = 200/24 ≈ 8.33 and scaleY = 200/16 = 12.5.
                    ' The smaller value is then used for both axes, so the whole section fits the
                    ' square bitmap without distortion.
                    Dim scaleX As Double = bmp.Width / (P.Right - P.Left) : Dim scaleY As Double = bmp.Height / (P.Top - P.Bottom)
                    Dim GS As New MODgraphs.GraphSetting
                    If scaleY < scaleX Then scaleX = scaleY
                    Plan_Scales(GS, WW.x, WW.z, scaleX, bmp.Width, bmp.Height)
                    ' MS is the chosen pixel scale multiplied by the unit conversion factor; both
                    ' it and the raw scale are passed to Draw.
                    MS = scaleX * GeneralInfo.ConvDX
                    WW.Draw(g, GS, MS, scaleX, 0, 0, MyW, DesignSections(0), 0, False, False, False)
                    X.addImage(0, bmp)
                Catch ex As Exception
                End Try
                X.addLines(0, " ", SECTION_TEXT_FONT)
                X.addLines(0, lstr(3229), SECTION_TEXT_FONT)

                Dim resultable(,) As String
                ' CreateResultsTable fills resultable; its first dimension gives the column count,
                ' and every column is made 50 wide.
                W.CreateResultsTable(resultable, WaleSections)
                Dim widths2(resultable.GetUpperBound(0)) As Integer
                For i As Integer = 0 To resultable.GetUpperBound(0)
                    widths2(i) = 50
                Next
                X.addTable(0, widths2, resultable, BorderSide.All, TABLE_FONT, 0, True)
                WaleBeamReport = X.getReport
            Catch ex As Exception
                ' Callers must handle a Nothing report when any step above fails.
                WaleBeamReport = Nothing
            Finally
                If g IsNot Nothing Then g.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' MyIndex labels the graph title, the curve names, the curve marker symbol and the data
        ''' table. DrawDate is printed as a short date in the title block.
        ''' </summary>
        Public Shared Function InsertTrenchFS_ElevationGraphWithSection(ByRef S As MOD_SlurryTrench.SlurryCombination, ByRef MyIndex As Integer, DrawDate As Date) As XtraReport
            Dim X As New XtraReportBuilder
            ' The bitmap layout: the graph image goes at x=250, the boring log at x=20, the wall
            ' sketch at x=175, the summary text at y=620 and the table at y=650.
            Dim B As New Bitmap(700, 770)
            Dim g As Graphics = Graphics.FromImage(B)
            Dim GraphRect As New System.Drawing.Rectangle
            GraphRect.Width = 600
            GraphRect.Height = 350
            Dim evtArgs As New System.Drawing.Printing.PrintPageEventArgs(g, GraphRect, GraphRect, Nothing)
            ' The graph control is built in code only to render an image of the chart; it is never
            ' shown.
            Dim grCtrl As New correlationControl.CorrelationValuePicker
            Try
                grCtrl.GraphTitle = "Trench stability: 2D & 3D safety factors, case " & MyIndex
                grCtrl.Height = 700 : grCtrl.Width = 400
                grCtrl.GraphControl.Height = 600 : grCtrl.GraphControl.Width = 400
                grCtrl.BorderStyle = BorderStyle.None
                grCtrl.XAxisTitle = "Computed safety factor"
                grCtrl.YAxisTitle = "Elevation (" & GeneralInfo.UnitL & ")"
                Dim caseIndex As Integer = MyIndex
                Dim T As String
                ' Curves are added only for a calculated combination; otherwise the graph is
                ' empty, but the boring, wall and table are still drawn.
                If S.SLcombIsCalculated Then
                    T = "3D_Case " & caseIndex
                    ' Safety factors go on X and elevations (EL) on Y. The 3D curve is drawn 2
                    ' wide with markers whose symbol is the case index; both curves use the
                    ' combination's colour.
                    Dim GC As New correlationControl.GraphCurve(T, S.MyColor, S.FSpanel, S.EL)
                    GC.Width = 2 : GC.ShowMarker = True : GC.Symbol = caseIndex
                    grCtrl.addCurve(GC)
                    T = "2D_Case " & caseIndex
                    GC = New correlationControl.GraphCurve(T, S.MyColor, S.FSsimpleWedge, S.EL)
                    grCtrl.addCurve(GC)
                End If
                ' Tick steps are raised to at least 0.5 (major) and 0.1 (minor); for example, an
                ' automatic major step of 0.2 becomes 0.5, which keeps axis labels from crowding.
                Dim majorX As Double = Math.Max(grCtrl.GraphControl.GraphPane.XAxis.Scale.MajorStep, 0.5)
                Dim minorX As Double = Math.Max(grCtrl.GraphControl.GraphPane.XAxis.Scale.MinorStep, 0.1)
                grCtrl.GraphControl.GraphPane.XAxis.Scale.MajorStep = majorX : grCtrl.GraphControl.GraphPane.XAxis.Scale.MinorStep = minorX

                grCtrl.GraphControl.GraphPane.Border.IsVisible = False
                ' The chart rectangle coordinates read below are relative to this image, which is
                ' why the image and the text are offset by 250 in x.
                Dim img As Image = grCtrl.GraphControl.GetImage
                g.Clear(Color.White)
                g.DrawImage(img, 250, 0)
                Dim yValMax As Double = grCtrl.GraphControl.GraphPane.YAxis.Scale.Max
                Dim yValMin As Double = grCtrl.GraphControl.GraphPane.YAxis.Scale.Min
                Dim Top As Single = grCtrl.GraphControl.GraphPane.Chart.Rect.Top
                Dim Bottom As Single = grCtrl.GraphControl.GraphPane.Chart.Rect.Bottom
                ' Pixels per elevation unit. For example, a chart rect from 40 to 540 (500 px)
                ' over a Y range from -50 to 0 gives 10 px per unit. Passing this scale and the
                ' same Top lines the boring log and wall up with the graph's Y axis.
                Dim ScaleY As Double = Math.Abs(Top - Bottom) / (yValMax - yValMin)
                Dim GR As New MODgraphs.GraphSetting
                GR.Ymax = yValMax : GR.Ymin = yValMin
                ' The boring column spans 3 units from the project's left edge at 25 px per unit,
                ' which makes it 75 px wide.
                GR.Xmin = DesignSections(S.DSindex).ProjectInfo.Left : GR.Xmax = DesignSections(S.DSindex).ProjectInfo.Left + 3
                GR.ScaleY = ScaleY : GR.ScaleX = 25
                ' ReverseY is set because elevation increases upward while pixel Y increases
                ' downward.
                GR.ReverseY = True
                DrawBoringSectionTableFormat(g, Borings(DesignSections(S.DSindex).BoringIndex), GR, 20, Top, S.MyStage, DesignSections(S.DSindex), False, 0, MyFontMedium, MyFontSmall, False)
                ' The wall sketch spans from the wall's X to the first right-surface point of
                ' stage 0, scaled so that span is 50 px wide.
                GR.Xmin = DesignSections(S.DSindex).MyWall(0).X : GR.Xmax = DesignSections(S.DSindex).Stages(0).SurfaceR(0).X
                GR.ScaleX = 50 / (GR.Xmax - GR.Xmin)
                DrawMyWall_Slcomb(g, DesignSections(S.DSindex).MyWall(0), GR, 175, Top, False, 0, MyFontMedium, S.MyStage, S.DSindex, S)
                ' The last element of EL is taken as maximum depth, and the same index is used
                ' into both safety-factor arrays, so those arrays must be at least as long as EL.
                T = "At max. depth: FS_3D= " & Math.Round(S.FSpanel(S.EL.GetUpperBound(0)), 3) & ", FS_2D= " & Math.Round(S.FSsimpleWedge(S.EL.GetUpperBound(0)), 3)
                g.DrawString(T, MyFontLarge, Brushes.Black, 250 + grCtrl.GraphControl.GraphPane.Chart.Rect.Left, 620)
                Dim Table(,) As String
                ' GenerateInputTable fills Table, labelled with the case number.
                S.GenerateInputTable(Table, "Case " & MyIndex)
                DrawTableGR(g, True, 0, 2, 2, SECTION_TITLE_HEIGHT, 650, Table, True, "Stability combination data", 12, 700, MyFontLarge, MyFontLarge, True, Color.LightYellow)
                ' The finished bitmap is wrapped with a title block carrying engineer, company,
                ' owner, version, project file name and date before being added to the report.
                X.addImage(0, Reports.Utils.insertInfoRectangle(B, "Panel stability vs. Elevation", GeneralInfo.Engineer, GeneralInfo.Company, Reports.Utils.infoRectOwner, Reports.Utils.infoRectVersion, MyProjectFilename, DrawDate.ToShortDateString))
                InsertTrenchFS_ElevationGraphWithSection = X.getReport
            Catch ex As Exception
                InsertTrenchFS_ElevationGraphWithSection = Nothing
            Finally
                ' The Graphics is created before the Try, so it always exists here and is always
                ' disposed.
                g.Dispose()
            End Try
        End Function


    End Class


End Module
