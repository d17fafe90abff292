' Builds one report section for a single wall: a title line, a scaled sketch of the wall, text
' lines on its type, geometry, materials and friction, then a property table chosen by WallType.
' For multi-slab reinforced concrete walls it adds a reinforcement table with one row per bar
' level. Everything is appended in order to one XtraReportBuilder, and getReport turns the result
' into the returned XtraReport. If any step outside the sketch block throws, the function returns
' Nothing instead. The sketch step temporarily overwrites the caller's wall coordinates, which is
' why the wall is passed ByRef and restored afterwards. Every table is held as a width array plus
' a two-dimensional string array, indexed column first and row second; rows 0 and 1 hold the
' header and unit text.
Option Strict Off
Option Explicit On

Imports DevExpress.XtraPrinting
Imports DevExpress.XtraReports.UI

Partial Module Reports

    Partial Public Class SubReport


        ''' <summary>
        ''' Returns the report for one wall, or Nothing on failure. wlIndex appears in the title,
        ''' and dsIndex only selects the wall index printed on the physical-object line. Unit
        ''' system, project units and design codes are always read from
        ''' DesignSections(nDesignSection), not from dsIndex. isPhysicalObject adds the elevation,
        ''' friction and design-code lines. When it is False, the first column of the property table
        ''' is removed, except for sheet piles.
        ''' </summary>
        Private Shared Function wallSection(ByRef wall As Wall, ByVal dsIndex As Integer, ByVal wlIndex As Integer, ByVal isPhysicalObject As Boolean) As XtraReport

            Dim rep As XtraReport
            ' One builder collects every line, image and table in the order they are added, so the
            ' order of the calls below is the page order of the section.
            Dim rb As XtraReportBuilder = New XtraReportBuilder

            Try
                '-------------------------Row #3-----------------------Name of the file
                Dim dispFilename As String
                ' Long project paths are shortened for the info rectangle to the first 5
                ' characters, "..", and the last 60. For example, a 100-character path becomes 67
                ' characters that keep the drive prefix and the file name end. At that point
                ' dispFilename still equals MyProjectFilename, so both lengths are the same.
                dispFilename = MyProjectFilename
                If dispFilename.Length > 60 Then
                    dispFilename = MyProjectFilename.Substring(0, 5) + ".." + MyProjectFilename.Substring(dispFilename.Length - 60)
                End If
                '-------------------------Row #4-----------------------Table title
                rb.addLine(16, lstr(200) & wlIndex & ": " & wall.Name, TABLE_TITLE_FONT)
                '------------------------------------------------------------------------------------------------------------sketch
                Dim bm As Bitmap
                Dim gr As Graphics
                ' gs is handed to Plan_Scales and then to the plan drawing call, so it carries the
                ' sheet scaling between the two.
                Dim gs As MODgraphs.GraphSetting

                ' The sketch is drawn into this fixed 622 × 350 pixel ARGB bitmap, and the scale
                ' below is fitted to these two sizes.
                bm = New Bitmap(622, 350, System.Drawing.Imaging.PixelFormat.Format32bppArgb) 'was 430,610
                gr = Graphics.FromImage(bm)

                Dim myPen As New Pen(Color.Black, 1)
                ' Only fn15 is passed to the drawing routine; the other pen and fonts are created
                ' and disposed with it.
                Dim fn10 As New Font("Verdana", 7)
                Dim fn15 As New Font("Verdana", 9)
                Dim fn20 As New Font("Verdana", 11)

                ' The section-modulus column headers default to Sxx and Syy, and language 1 swaps
                ' them for other labels. Both the steel table and the sheet pile table use these
                ' two variables.
                Dim Sxx As String = "Sxx"
                Dim Syy As String = "Syy"
                If LangNumber = 1 Then
                    Sxx = "Wel.x"
                    Syy = "Wel.y"
                End If

                ' These hold the wall's real position so it can be written back after the
                ' temporary move made for drawing.
                Dim xSh, ySh As Double      'sheet coordinates
                '----------------layoutSketch0
                Dim pCenterSheet As MyPointF
                ' proj is a local structure used only to describe the drawing window. Only its
                ' UnitSystem and extents are set here before it is passed to the plan routine and
                ' later read for unit labels.
                Dim proj As MODprojectInfo.ProjectInformation
                Try
                    xSh = wall.X
                    ySh = wall.Y

                    ' The drawing window is set relative to the wall's own size: 1.5 W to the
                    ' left, 2.5 W to the right, and 1.25 S above and below. For example, W 10 and
                    ' S 20 give a window 40 wide and 50 tall.
                    proj.UnitSystem = MODprojectInfo.GeneralInfo.UnitSystem

                    proj.Left = -wall.W * 1.5
                    proj.Right = wall.W * 2.5
                    proj.Top = wall.S * 1.25
                    proj.Bottom = -wall.S * 1.25

                    ' For sheet pile walls (type 1), the vertical window is widened to at least
                    ' 1.25 times the pile width Sheet.b, converted by ConvDX. This only applies
                    ' when that is larger than the span based on S.
                    If wall.WallType = 1 Then
                        proj.Top = Math.Max(proj.Top, wall.Sheet.b * 1.25 * MODprojectInfo.GeneralInfo.ConvDX)
                        proj.Bottom = Math.Min(proj.Bottom, -wall.Sheet.b * 1.25 * MODprojectInfo.GeneralInfo.ConvDX)
                    End If

                    gr.Clear(Color.White)
                    ' The pixel-per-unit scale is computed on each axis, and the smaller one is
                    ' kept so the whole window fits in both directions. With the 40 × 50 window
                    ' above, ScalX is 622/40 = 15.55 and ScalY is 350/50 = 7, so Scal is 7, and
                    ' the drawing fills the height but not the width.
                    Dim ScalX As Double = bm.Width / (proj.Right - proj.Left)
                    Dim ScalY As Double = bm.Height / (proj.Top - proj.Bottom)
                    Dim Scal As Double
                    If ScalY < ScalX Then
                        Scal = ScalY
                    Else
                        Scal = ScalX
                    End If

                    Dim cxSheet, cySheet, h, w As Double

                    ' Plan_Scales receives gs with the chosen scale and the bitmap size, and
                    ' gs.Xmin is read after this call to place the wall horizontally.
                    Plan_Scales(gs, cxSheet, cySheet, Scal, bm.Width, bm.Height)

                    ' sf is the chosen scale multiplied by ConvDX, and it is passed to the plan
                    ' routine next to Scal.
                    Dim sf As Double = Scal * MODprojectInfo.GeneralInfo.ConvDX

                    ' The wall is moved to a fixed drawing position only for the plot call: X 0
                    ' and Y -10 × S, so S 2 gives Y -20. These are writes to the caller's wall, so
                    ' the coordinates saved in xSh and ySh are written back after the Try, which
                    ' swallows every exception.
                    wall.X = 0
                    wall.Y = -10 * wall.S
                    Dim xo As Double
                    ' The horizontal offset is the absolute distance from gs.Xmin to the wall's
                    ' mid-width and is passed negated. For example, Xmin −15 and W 10 give |−15 +
                    ' 5| = 10, so the offset is −10.
                    xo = Math.Abs(gs.Xmin + 0.5 * wall.W)

                    ' The drawing routine reads the wall with its temporary X and Y, so the writes
                    ' above must come before this call and the restore must come after it.
                    MOD_Draw2DPlan.DrawPlan_WallALL(gr, wall, gs, Scal, sf, 0, 0, Color.White, proj, 0, -xo, h, w, False, 0, 0, fn15)


                    ' The bitmap is either framed by an info rectangle or added as is. The
                    ' rectangle carries engineer, company, owner and version text, the shortened
                    ' file name, and today's short date string.
                    If useInfoRectInSketches Then
                        rb.addImage(0, Reports.Utils.insertInfoRectangle(bm, "Wall sketch", GeneralInfo.Engineer, GeneralInfo.Company, Reports.Utils.infoRectOwner(), Reports.Utils.infoRectVersion(), dispFilename, DateTime.Now.ToShortDateString))
                    Else
                        rb.addImage(0, bm)
                    End If

                Catch exc As Exception
                End Try
                ' The restore sits outside the inner Try, so it runs both after a normal draw and
                ' after a swallowed exception, and the caller gets its wall back at its original
                ' position.
                wall.X = xSh
                wall.Y = ySh
                ' The drawing objects are released here, after the image has been added to the
                ' builder.
                gr.Dispose()
                myPen.Dispose()
                fn10.Dispose()
                fn15.Dispose()
                fn20.Dispose()


                ' For a physical object, this line names the wall section that the design section
                ' maps the wall to. DesignSections(dsIndex).MyWallIndex(wlIndex) is used both as
                ' the printed number and as the index into WallSections.
                If isPhysicalObject Then rb.addLine(0, lstr(105) & DesignSections(dsIndex).MyWallIndex(wlIndex) & ": " & ModMain.WallSections(DesignSections(dsIndex).MyWallIndex(wlIndex)).Name, SECTION_TEXT_FONT)
                '-------------------------------------------------Work Sheet--------------------------------------

                '--------------------------Row #5-----------------------section data text
                Dim rb1 As DevExpress.XtraReports.UI.XRLabel
                rb1 = New XRLabel
                ' The type description is built from localized XML string nodes: the common prefix
                ' Str201 plus one node for the wall type. Types 0 and 3 share the Str203/Str204
                ' reinforcement suffixes, while type 2 has its own pair, Str207/Str208. A suffix
                ' is added only when UseReinforcement is set, and UsePlainConcrete picks the
                ' second one of the pair. A WallType outside 0 to 7 leaves only the prefix.
                Dim s As String = strings.SelectSingleNode("Str201").InnerText
                Select Case wall.WallType
                    Case 0
                        s = s + strings.SelectSingleNode("Str202").InnerText
                        If wall.UseReinforcement Then
                            If Not wall.UsePlainConcrete Then
                                s = s + strings.SelectSingleNode("Str203").InnerText
                            Else
                                s = s + strings.SelectSingleNode("Str204").InnerText
                            End If
                        End If
                    Case 1
                        s = s + strings.SelectSingleNode("Str205").InnerText
                    Case 2
                        s = s + strings.SelectSingleNode("Str206").InnerText
                        If wall.UseReinforcement Then
                            If Not wall.UsePlainConcrete Then
                                s = s + strings.SelectSingleNode("Str207").InnerText
                            Else
                                s = s + strings.SelectSingleNode("Str208").InnerText
                            End If
                        End If
                    Case 3
                        s = s + strings.SelectSingleNode("Str209").InnerText
                        If wall.UseReinforcement Then
                            If Not wall.UsePlainConcrete Then
                                s = s + strings.SelectSingleNode("Str203").InnerText
                            Else
                                s = s + strings.SelectSingleNode("Str204").InnerText
                            End If
                        End If
                    Case 4
                        s = s + strings.SelectSingleNode("Str210").InnerText
                    Case 5
                        s = s + strings.SelectSingleNode("Str211").InnerText
                    Case 6
                        s = s + strings.SelectSingleNode("Str212").InnerText
                    Case 7
                        s = s + strings.SelectSingleNode("Str213").InnerText
                End Select
                ' The description is written as one line, before any numeric data.
                rb.addLine(0, s, SECTION_TEXT_FONT)

                ' Unit system 1 uses hard-coded ft and ksi labels. Any other value takes the
                ' length and stress labels from proj, and the beam list switches to m, MPa and
                ' cm4.
                If DesignSections(nDesignSection).MyInfo.UnitSystem = 1 Then
                    ' The bottom elevation is printed as Top minus L, rounded to two decimals. For
                    ' example, Top 100 and L 35.456 print 64.54 ft.
                    If isPhysicalObject Then rb.addLine(0, lstr(214) & wall.Top & " ft   " & lstr(215) & Math.Round(wall.Top - wall.L, 2) & " ft", SECTION_TEXT_FONT)

                    ' Each of these lines pairs two or more wall values with their lstr labels, in
                    ' the same order in both unit branches.
                    rb.addLine(0, lstr(216) & wall.S & " ft   " & lstr(217) & wall.W & " ft", SECTION_TEXT_FONT)
                    rb.addLine(0, lstr(218) & wall.Spass & " ft   " & lstr(219) & wall.Sact & " ft", SECTION_TEXT_FONT)
                    rb.addLine(0, lstr(220) & wall.Fc & " ksi   " & lstr(221) & wall.FyRebar & " ksi   " &
                                lstr(222) & wall.Econc & " ksi   " & lstr(223) & wall.FcTP & lstr(224), SECTION_TEXT_FONT)
                    rb.addLine(0, lstr(225) & wall.FySteel & " ksi   " & lstr(226) & wall.Esteel & " ksi", SECTION_TEXT_FONT)

                    ' Type 6 walls list their user-defined beams as a single multi-line entry, one
                    ' line per beam ending in CRLF, followed by the closing Str233 text.
                    If wall.WallType = 6 Then

                        s = ""
                        For i As Integer = 0 To wall.UserBeams.GetUpperBound(0)
                            s = s & strings.SelectSingleNode("Str227").InnerText & CStr(i) & strings.SelectSingleNode("Str228").InnerText & Math.Round(wall.UserBeams(i).Ztop, 3) & " ft, " & strings.SelectSingleNode("Str229").InnerText & Math.Round(wall.UserBeams(i).E, 3) & " ksi, " &
                                        strings.SelectSingleNode("Str230").InnerText & Math.Round(wall.UserBeams(i).I, 3) & "in4, " & strings.SelectSingleNode("Str231").InnerText & wall.UserBeams(i).ERC1 & ", " & strings.SelectSingleNode("Str232").InnerText & wall.UserBeams(i).ERC2 & vbCrLf 'REV69
                        Next
                        s = s + strings.SelectSingleNode("Str233").InnerText
                        rb.addLine(0, s, SECTION_TEXT_FONT)
                    End If
                Else
                    ' This is the metric counterpart of the elevation line above, with the same
                    ' Top − L rounding but labelled in m.
                    If isPhysicalObject Then rb.addLine(0, lstr(214) & wall.Top & " m   " & lstr(215) & Math.Round(wall.Top - wall.L, 2) & " m", SECTION_TEXT_FONT)

                    ' Here the unit text comes from proj.UnitL and proj.UnitFy rather than
                    ' literals, but the values and labels match the imperial branch one for one.
                    rb.addLine(0, lstr(216) & wall.S & " " & proj.UnitL & "   " & lstr(217) & wall.W & " " & proj.UnitL, SECTION_TEXT_FONT)
                    rb.addLine(0, lstr(218) & wall.Spass & " " & proj.UnitL & "   " & lstr(219) & wall.Sact & " " & proj.UnitL, SECTION_TEXT_FONT)
                    rb.addLine(0, lstr(220) & wall.Fc & " " & proj.UnitFy & "    " & lstr(221) & wall.FyRebar & " " & proj.UnitFy & "   " &
                                lstr(222) & wall.Econc & " " & proj.UnitFy & "    " & lstr(223) & wall.FcTP & lstr(224), SECTION_TEXT_FONT)
                    rb.addLine(0, lstr(225) & wall.FySteel & " " & proj.UnitFy & "    " & lstr(226) & wall.Esteel & " " & proj.UnitFy, SECTION_TEXT_FONT)

                    ' The type 6 beam list is repeated here with metric labels, and the loop
                    ' follows the same rules as in the imperial branch.
                    If wall.WallType = 6 Then

                        s = ""
                        For i As Integer = 0 To wall.UserBeams.GetUpperBound(0)
                            s = s & strings.SelectSingleNode("Str227").InnerText & CStr(i) & strings.SelectSingleNode("Str228").InnerText & Math.Round(wall.UserBeams(i).Ztop, 3) & " m, " & strings.SelectSingleNode("Str229").InnerText & Math.Round(wall.UserBeams(i).E, 3) & " MPa, " &
                                        strings.SelectSingleNode("Str230").InnerText & Math.Round(wall.UserBeams(i).I, 3) & "cm4, " & strings.SelectSingleNode("Str231").InnerText & wall.UserBeams(i).ERC1 & ", " & strings.SelectSingleNode("Str232").InnerText & wall.UserBeams(i).ERC2 & vbCrLf 'REV69
                        Next
                        s = s + strings.SelectSingleNode("Str233").InnerText
                        rb.addLine(0, s, SECTION_TEXT_FONT)
                    End If

                End If

                ' The friction line depends on DFrictionType. Type 0 adds fixed text, type 1 adds
                ' DFRP followed by "%", and type 2 adds DFR between Str237 and Str238. Any other
                ' value prints only the Str234 prefix.
                If isPhysicalObject Then
                    s = strings.SelectSingleNode("Str234").InnerText
                    If wall.DFrictionType = 0 Then
                        s = s + strings.SelectSingleNode("Str235").InnerText
                    ElseIf wall.DFrictionType = 1 Then
                        s = s & strings.SelectSingleNode("Str236").InnerText & CStr(wall.DFRP) & "%"
                    ElseIf wall.DFrictionType = 2 Then
                        s = s & strings.SelectSingleNode("Str237").InnerText & CStr(wall.DFR) & strings.SelectSingleNode("Str238").InnerText
                    End If
                    rb.addLine(0, s, SECTION_TEXT_FONT)
                End If

                ' For a physical object, the steel and concrete code names are looked up through
                ' the indices stored on the current design section, followed by one more fixed
                ' line.
                If isPhysicalObject Then
                    rb.addLine(0, lstr(239) + SteelCodes(DesignSections(nDesignSection).MySteelCode).Name, SECTION_TEXT_FONT)
                    rb.addLine(0, lstr(240) + ConcreteCodes(DesignSections(nDesignSection).ConcCodeIndex).Name, SECTION_TEXT_FONT)
                    rb.addLine(0, lstr(241), SECTION_TEXT_FONT)
                End If

                ' This is called once, after the title, sketch and text lines and before any table
                ' is added.
                rb.endKeepTogether()

                ' Both start as Nothing. A branch below fills them only when it builds a property
                ' table, so a wall type that fills neither gets no property table, as type 6 does.
                Dim colWidth() As Integer = Nothing, strTable(,) As String = Nothing
                ' Types 0, 2 and 3 share one branch. Without reinforcement they get the 18-column
                ' steel beam table. With reinforcement and not plain concrete, they get
                ' descriptive lines for the first diaphragm. Plain concrete gets a single caption
                ' only.
                If wall.WallType = 0 Or wall.WallType = 2 Or wall.WallType = 3 Then
                    Select Case wall.WallType
                        Case 0
                            s = strings.SelectSingleNode("Str242").InnerText
                        Case 2
                            s = strings.SelectSingleNode("Str243").InnerText
                        Case 3
                            s = strings.SelectSingleNode("Str244").InnerText
                    End Select
                    rb.addLine(0, s, SECTION_TEXT_FONT)
                    ' An unreinforced wall of these types is described by its steel beam, so the
                    ' table layout below is the same one used for type 5.
                    If Not wall.UseReinforcement Then

                        '-------------------------caption------------
                        rb.addLine(16, lstr(246), TABLE_TITLE_FONT)

                        '-------------------------------------
                        ReDim colWidth(0 To 17)
                        ' The first column, holding the name, is 80 wide, and the 17 property
                        ' columns are 40 each. The array length must match the first dimension of
                        ' strTable (18 columns).
                        colWidth(0) = 80
                        colWidth(1) = 40
                        colWidth(2) = 40
                        colWidth(3) = 40
                        colWidth(4) = 40
                        colWidth(5) = 40
                        colWidth(6) = 40
                        colWidth(7) = 40
                        colWidth(8) = 40
                        colWidth(9) = 40
                        colWidth(10) = 40
                        colWidth(11) = 40
                        colWidth(12) = 40
                        colWidth(13) = 40
                        colWidth(14) = 40
                        colWidth(15) = 40
                        colWidth(16) = 40
                        colWidth(17) = 40

                        '-------------------------------------
                        ReDim strTable(0 To 17, 0 To 2)
                        ' Row 0 holds the column headers. Columns 10 and 13 take the
                        ' language-dependent modulus labels chosen earlier.
                        strTable(0, 0) = "Name"
                        strTable(1, 0) = "Section"
                        strTable(2, 0) = "W"
                        strTable(3, 0) = "A"
                        strTable(4, 0) = "D"
                        strTable(5, 0) = "tw or tP"
                        strTable(6, 0) = "bf"
                        strTable(7, 0) = "tf"
                        strTable(8, 0) = "k"
                        strTable(9, 0) = "Ixx"
                        strTable(10, 0) = Sxx
                        strTable(11, 0) = "rX"
                        strTable(12, 0) = "Iyy"
                        strTable(13, 0) = Syy
                        strTable(14, 0) = "rY"
                        strTable(15, 0) = "rT"
                        strTable(16, 0) = "Cw"
                        strTable(17, 0) = "fy"

                        ' Row 1 holds the units. Unit system 1 uses fixed imperial labels, and
                        ' other systems build them from the project's UnitWDL, UnitD and UnitFy.
                        If DesignSections(nDesignSection).MyInfo.UnitSystem = 1 Then

                            strTable(0, 1) = ""
                            strTable(1, 1) = ""
                            strTable(2, 1) = "(plf)"
                            strTable(3, 1) = "(in^2)"
                            strTable(4, 1) = "(in)"
                            strTable(5, 1) = "(in)"
                            strTable(6, 1) = "(in)"
                            strTable(7, 1) = "(in)"
                            strTable(8, 1) = "(in)"
                            strTable(9, 1) = "(in^4)"
                            strTable(10, 1) = "(in^3)"
                            strTable(11, 1) = "(in)"

                            strTable(12, 1) = "(in^4)"
                            strTable(13, 1) = "(in^3)"
                            strTable(14, 1) = "(in)"
                            strTable(15, 1) = "(in)"

                            strTable(16, 1) = "(in^6)"
                            strTable(17, 1) = "(ksi)"
                        Else
                            ' The metric labels append the power as a plain digit, so UnitD "mm"
                            ' gives "(mm4)" for the inertia columns.
                            strTable(0, 1) = ""
                            strTable(1, 1) = ""
                            strTable(2, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitWDL + ")"
                            strTable(3, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitD + "2)"
                            strTable(4, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitD + ")"
                            strTable(5, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitD + ")"
                            strTable(6, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitD + ")"
                            strTable(7, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitD + ")"
                            strTable(8, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitD + ")"
                            strTable(9, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitD + "4)"

                            strTable(10, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitD + "3)"
                            strTable(11, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitD + ")"

                            strTable(12, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitD + "4)"
                            strTable(13, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitD + "3)"
                            strTable(14, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitD + ")"
                            strTable(15, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitD + ")"

                            strTable(16, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitD + "6)"
                            strTable(17, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitFy + ")"
                        End If

                        '#1-------------------------C-----------------------
                        Dim pit As SteelBeam = wall.Beam
                        ' Row 2 is the single data row, taken from wall.Beam. Each property is
                        ' rounded to the places shown, from 0 for Ixx and Iyy up to 3 for the
                        ' thicknesses and k.
                        strTable(0, 2) = pit.Name
                        strTable(1, 2) = pit.Section
                        strTable(2, 2) = Math.Round(pit.W, 1).ToString
                        strTable(3, 2) = Math.Round(pit.A, 2).ToString
                        strTable(4, 2) = Math.Round(pit.D, 1).ToString
                        strTable(5, 2) = Math.Round(pit.tw, 3).ToString
                        strTable(6, 2) = Math.Round(pit.bf, 3).ToString
                        strTable(7, 2) = Math.Round(pit.tf, 3).ToString
                        strTable(8, 2) = Math.Round(pit.k, 3).ToString
                        strTable(9, 2) = Math.Round(pit.Ixx, 0).ToString
                        strTable(10, 2) = Math.Round(pit.Sxx, 1).ToString
                        strTable(11, 2) = Math.Round(pit.rX, 2).ToString
                        strTable(12, 2) = Math.Round(pit.Iyy, 0).ToString
                        strTable(13, 2) = Math.Round(pit.Syy, 1).ToString
                        strTable(14, 2) = Math.Round(pit.rY, 2).ToString
                        strTable(15, 2) = Math.Round(pit.rT, 2).ToString
                        strTable(16, 2) = Math.Round(pit.Cw, 1).ToString
                        strTable(17, 2) = Math.Round(pit.Fy, 1).ToString

                    ElseIf Not wall.UsePlainConcrete Then


                        ' The section shape text is picked from the first diaphragm's flags,
                        ' checked in the order IsRect, then IsTbeam, with a third label for
                        ' anything else.
                        Dim sect As String = ""
                        If wall.Diaphragm(0).IsRect Then
                            sect = lstr(580)
                        ElseIf wall.Diaphragm(0).IsTbeam Then
                            sect = lstr(444)
                        Else
                            sect = lstr(445)
                        End If
                        '-------------------------caption------------
                        rb.addLine(0, lstr(442) + sect, SECTION_TEXT_FONT)

                        rb.addLine(0, lstr(446), SECTION_TEXT_FONT)
                        ' The second level of detail, indented by 8, gives D, A and Ixx of the
                        ' first diaphragm, labelled with the GeneralInfo units rather than the
                        ' design-section units.
                        rb.addLine(8, lstr(452) & wall.Diaphragm(0).D & " " & GeneralInfo.UnitD & ", " & lstr(454) & wall.Diaphragm(0).A & " " & GeneralInfo.UnitA & ", " & lstr(455) & wall.Diaphragm(0).Ixx & " " & GeneralInfo.UnitI, SECTION_TEXT_FONT)
                        rb.addLine(0, lstr(456), SECTION_TEXT_FONT)
                        ' Only the first bar level of the top steel is shown here: NRtop(0),
                        ' RTop(0), AsTop(0) and Ctop(0). Any further levels are shown only in the
                        ' multi-slab table.
                        rb.addLine(8, lstr(447) & wall.Diaphragm(0).NRtop(0) & lstr(449) & wall.Diaphragm(0).RTop(0).Name & lstr(450) & wall.Diaphragm(0).AsTop(0) & " " & GeneralInfo.UnitA & lstr(457) & wall.Diaphragm(0).Ctop(0) & " " & GeneralInfo.UnitD, SECTION_TEXT_FONT)
                        rb.addLine(0, lstr(459), SECTION_TEXT_FONT)
                        ' The shear line shows the vertical bar's name and area, Rv.Ast, and its
                        ' spacing Sv.
                        rb.addLine(8, lstr(460) & wall.Diaphragm(0).Rv.Name & lstr(461) & wall.Diaphragm(0).Rv.Ast & " " & GeneralInfo.UnitA & lstr(462) & wall.Diaphragm(0).Sv & " " & GeneralInfo.UnitD, SECTION_TEXT_FONT)
                    Else
                        '-------------------------caption------------
                        rb.addLine(0, lstr(441), SECTION_TEXT_FONT)
                    End If
                ElseIf wall.WallType = 5 Then

                    '-------------------------caption------------
                    rb.addLine(0, lstr(245), SECTION_TEXT_FONT)
                    ' Type 5 builds the same 18 by 3 steel beam table as unreinforced types 0, 2
                    ' and 3. Only the extra lstr(245) caption before the title differs.
                    rb.addLine(16, lstr(246), TABLE_TITLE_FONT)

                    '-------------------------------------
                    ReDim colWidth(0 To 17)
                    ' The widths match the steel layout above, with 80 for the name and 40 for
                    ' each property column.
                    colWidth(0) = 80
                    colWidth(1) = 40
                    colWidth(2) = 40
                    colWidth(3) = 40
                    colWidth(4) = 40
                    colWidth(5) = 40
                    colWidth(6) = 40
                    colWidth(7) = 40
                    colWidth(8) = 40
                    colWidth(9) = 40
                    colWidth(10) = 40
                    colWidth(11) = 40
                    colWidth(12) = 40
                    colWidth(13) = 40
                    colWidth(14) = 40
                    colWidth(15) = 40
                    colWidth(16) = 40
                    colWidth(17) = 40

                    '-------------------------------------
                    ReDim strTable(0 To 17, 0 To 2)
                    strTable(0, 0) = "Name"
                    strTable(1, 0) = "Section"
                    strTable(2, 0) = "W"
                    strTable(3, 0) = "A"
                    strTable(4, 0) = "D"
                    strTable(5, 0) = "tw or tP"
                    strTable(6, 0) = "bf"
                    strTable(7, 0) = "tf"
                    strTable(8, 0) = "k"
                    strTable(9, 0) = "Ixx"
                    strTable(10, 0) = Sxx
                    strTable(11, 0) = "rX"
                    strTable(12, 0) = "Iyy"
                    strTable(13, 0) = Syy
                    strTable(14, 0) = "rY"
                    strTable(15, 0) = "rT"
                    strTable(16, 0) = "Cw"
                    strTable(17, 0) = "fy"

                    ' The unit row follows the same two branches as the steel table above.
                    If DesignSections(nDesignSection).MyInfo.UnitSystem = 1 Then

                        strTable(0, 1) = ""
                        strTable(1, 1) = ""
                        strTable(2, 1) = "(plf)"
                        strTable(3, 1) = "(in^2)"
                        strTable(4, 1) = "(in)"
                        strTable(5, 1) = "(in)"
                        strTable(6, 1) = "(in)"
                        strTable(7, 1) = "(in)"
                        strTable(8, 1) = "(in)"
                        strTable(9, 1) = "(in^4)"
                        strTable(10, 1) = "(in^3)"
                        strTable(11, 1) = "(in)"

                        strTable(12, 1) = "(in^4)"
                        strTable(13, 1) = "(in^3)"
                        strTable(14, 1) = "(in)"
                        strTable(15, 1) = "(in)"

                        strTable(16, 1) = "(in^6)"
                        strTable(17, 1) = "(ksi)"
                    Else
                        strTable(0, 1) = ""
                        strTable(1, 1) = ""
                        strTable(2, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitWDL + ")"
                        strTable(3, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitD + "2)"
                        strTable(4, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitD + ")"
                        strTable(5, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitD + ")"
                        strTable(6, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitD + ")"
                        strTable(7, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitD + ")"
                        strTable(8, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitD + ")"
                        strTable(9, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitD + "4)"

                        strTable(10, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitD + "3)"
                        strTable(11, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitD + ")"

                        strTable(12, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitD + "4)"
                        strTable(13, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitD + "3)"
                        strTable(14, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitD + ")"
                        strTable(15, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitD + ")"

                        strTable(16, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitD + "6)"
                        strTable(17, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitFy + ")"
                    End If

                    '#1-------------------------C-----------------------
                    Dim pit As SteelBeam = wall.Beam
                    ' The data row copies wall.Beam with the same rounding as the earlier steel
                    ' table.
                    strTable(0, 2) = pit.Name
                    strTable(1, 2) = pit.Section
                    strTable(2, 2) = Math.Round(pit.W, 1).ToString
                    strTable(3, 2) = Math.Round(pit.A, 2).ToString
                    strTable(4, 2) = Math.Round(pit.D, 1).ToString
                    strTable(5, 2) = Math.Round(pit.tw, 3).ToString
                    strTable(6, 2) = Math.Round(pit.bf, 3).ToString
                    strTable(7, 2) = Math.Round(pit.tf, 3).ToString
                    strTable(8, 2) = Math.Round(pit.k, 3).ToString
                    strTable(9, 2) = Math.Round(pit.Ixx, 0).ToString
                    strTable(10, 2) = Math.Round(pit.Sxx, 1).ToString
                    strTable(11, 2) = Math.Round(pit.rX, 2).ToString
                    strTable(12, 2) = Math.Round(pit.Iyy, 0).ToString
                    strTable(13, 2) = Math.Round(pit.Syy, 1).ToString
                    strTable(14, 2) = Math.Round(pit.rY, 2).ToString
                    strTable(15, 2) = Math.Round(pit.rT, 2).ToString
                    strTable(16, 2) = Math.Round(pit.Cw, 1).ToString
                    strTable(17, 2) = Math.Round(pit.Fy, 1).ToString

                ElseIf wall.WallType = 1 Then

                    '-------------------------Row #5-----------------------caption
                    rb.addLine(0, lstr(247), SECTION_TEXT_FONT)
                    ' Sheet pile walls (type 1) get a 10-column table with one data row from
                    ' wall.Sheet.
                    rb.addLine(16, lstr(248), TABLE_TITLE_FONT)

                    '-------------------------------------
                    ReDim colWidth(0 To 9)
                    ' The designation column is 80 wide and the nine property columns are 60 each.
                    colWidth(0) = 80
                    colWidth(1) = 60
                    colWidth(2) = 60
                    colWidth(3) = 60
                    colWidth(4) = 60
                    colWidth(5) = 60
                    colWidth(6) = 60
                    colWidth(7) = 60
                    colWidth(8) = 60
                    colWidth(9) = 60

                    '-------------------------------------
                    ReDim strTable(0 To 9, 0 To 2)
                    ' The headers describe a per-unit-length section: area, inertia and modulus
                    ' are given per ft or per m in the unit row.
                    strTable(0, 0) = "DES"
                    strTable(1, 0) = "Shape"
                    strTable(2, 0) = "W"
                    strTable(3, 0) = "A"
                    strTable(4, 0) = "h"
                    strTable(5, 0) = "t"
                    strTable(6, 0) = "b"
                    strTable(7, 0) = "s"
                    strTable(8, 0) = "Ixx"
                    strTable(9, 0) = Sxx

                    ' Unit system 1 labels area, inertia and modulus per foot, and the other
                    ' branch labels them per metre with UnitD.
                    If DesignSections(nDesignSection).MyInfo.UnitSystem = 1 Then

                        strTable(0, 1) = ""
                        strTable(1, 1) = ""
                        strTable(2, 1) = "(plf)"
                        strTable(3, 1) = "(in^2/ft)"
                        strTable(4, 1) = "(in)"
                        strTable(5, 1) = "(in)"
                        strTable(6, 1) = "(in)"
                        strTable(7, 1) = "(in)"
                        strTable(8, 1) = "(in^4/ft)"
                        strTable(9, 1) = "(in^3/ft)"
                    Else
                        strTable(0, 1) = ""
                        strTable(1, 1) = ""
                        strTable(2, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitWDL + ")"
                        strTable(3, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitD + "2/m)"
                        strTable(4, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitD + ")"
                        strTable(5, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitD + ")"
                        strTable(6, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitD + ")"
                        strTable(7, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitD + ")"
                        strTable(8, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitD + "4/m)"
                        strTable(9, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitD + "3/m)"
                    End If

                    '#1-------------------------C-----------------------
                    Dim pit As SheetPile = wall.Sheet
                    ' The "t" column is filled from Tf and the "s" column from Tw. Height h is
                    ' rounded to 2 decimals and the thicknesses to 3.
                    strTable(0, 2) = pit.Designation
                    strTable(1, 2) = pit.Shape
                    strTable(2, 2) = Math.Round(pit.W, 1).ToString
                    strTable(3, 2) = Math.Round(pit.A, 2).ToString
                    strTable(4, 2) = Math.Round(pit.h, 2).ToString
                    strTable(5, 2) = Math.Round(pit.Tf, 3).ToString
                    strTable(6, 2) = Math.Round(pit.b, 3).ToString
                    strTable(7, 2) = Math.Round(pit.Tw, 3).ToString
                    strTable(8, 2) = Math.Round(pit.Ixx, 0).ToString
                    strTable(9, 2) = Math.Round(pit.Sxx, 1).ToString

                ElseIf wall.WallType = 4 Then
                    '-------------------------caption------------
                    rb.addLine(0, lstr(249), SECTION_TEXT_FONT)
                    ' Type 4 gets one table row per diaphragm slab, with 15 columns.
                    rb.addLine(16, lstr(250), TABLE_TITLE_FONT)

                    '-------------------------------------
                    ReDim colWidth(0 To 14)
                    colWidth(0) = 80
                    colWidth(1) = 40
                    colWidth(2) = 40
                    colWidth(3) = 40
                    colWidth(4) = 40
                    colWidth(5) = 40
                    colWidth(6) = 40
                    colWidth(7) = 40
                    colWidth(8) = 40
                    colWidth(9) = 40
                    colWidth(10) = 40
                    colWidth(11) = 40
                    colWidth(12) = 40
                    colWidth(13) = 40
                    colWidth(14) = 40

                    '-------------------------------------
                    ReDim strTable(0 To 14, 0 To wall.Diaphragm.GetUpperBound(0) + 2)
                    ' The table has 15 columns, while the rows run from 0 to the diaphragm upper
                    ' bound + 2. Three slabs, for example, give rows 0 to 4: the header, the units
                    ' and three data rows.
                    strTable(0, 0) = "Name"
                    strTable(1, 0) = "Shape"
                    strTable(2, 0) = "Fy"
                    strTable(3, 0) = "Fc'"
                    strTable(4, 0) = "D"
                    strTable(5, 0) = "B"
                    strTable(6, 0) = "Bw"
                    strTable(7, 0) = "tf"
                    strTable(8, 0) = "Ctop"
                    strTable(9, 0) = "Cbot"
                    strTable(10, 0) = "AsTop"
                    strTable(11, 0) = "AsBot"
                    strTable(12, 0) = "A"
                    strTable(13, 0) = "Pmax"
                    strTable(14, 0) = "Mmax"

                    ' Stresses share one unit, with ksi for unit system 1 or UnitFy otherwise.
                    ' Force and moment use k and k-ft, or the project's UnitF and UnitM.
                    If DesignSections(nDesignSection).MyInfo.UnitSystem = 1 Then

                        strTable(0, 1) = ""
                        strTable(1, 1) = ""
                        strTable(2, 1) = "(ksi)"
                        strTable(3, 1) = "(ksi)"
                        strTable(4, 1) = "(in)"
                        strTable(5, 1) = "(in)"
                        strTable(6, 1) = "(in)"
                        strTable(7, 1) = "(in)"
                        strTable(8, 1) = "(in)"
                        strTable(9, 1) = "(in)"

                        strTable(10, 1) = "(in2)"
                        strTable(11, 1) = "(in2)"
                        strTable(12, 1) = "(in2)"
                        strTable(13, 1) = "(k)"
                        strTable(14, 1) = "(k-ft)"
                    Else
                        strTable(0, 1) = ""
                        strTable(1, 1) = ""
                        strTable(2, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitFy + ")"
                        strTable(3, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitFy + ")"
                        strTable(4, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitD + ")"
                        strTable(5, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitD + ")"
                        strTable(6, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitD + ")"
                        strTable(7, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitD + ")"
                        strTable(8, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitD + ")"
                        strTable(9, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitD + ")"

                        strTable(10, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitD + "2)"
                        strTable(11, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitD + "2)"
                        strTable(12, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitD + "2)"
                        strTable(13, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitF + ")"
                        strTable(14, 1) = "(" + DesignSections(nDesignSection).ProjectInfo.UnitM + ")"
                    End If

                    '#1-------------------------slabs-----------------------
                    For i As Integer = 2 To wall.Diaphragm.GetUpperBound(0) + 2
                        ' Data row i shows diaphragm i − 2, so row 2 is the first slab.
                        Dim rti As Slab = wall.Diaphragm(i - 2)
                        strTable(0, i) = rti.Name
                        ' The shape checks run in sequence, so a later true flag overwrites an
                        ' earlier one and IsRect wins if several are set. If no flag is set, the
                        ' cell stays Nothing.
                        If rti.IsCustom Then strTable(1, i) = "Custom"
                        If rti.IsTbeam Then strTable(1, i) = "T-beam"
                        If rti.IsRect Then strTable(1, i) = "Rect"
                        strTable(2, i) = Math.Round(rti.Fy, 1).ToString
                        strTable(3, i) = Math.Round(rti.Fc, 1).ToString
                        strTable(4, i) = Math.Round(rti.D, 1).ToString
                        strTable(5, i) = Math.Round(rti.Bf, 1).ToString
                        ' Web width and flange thickness are only meaningful for T-beams. Every
                        ' other shape prints N/A in both columns.
                        If rti.IsTbeam Then
                            strTable(6, i) = Math.Round(rti.Bw, 2).ToString
                            strTable(7, i) = Math.Round(rti.Tf, 2).ToString
                        Else
                            strTable(6, i) = "N/A"
                            strTable(7, i) = "N/A"
                        End If

                        ' Only the first bar level of top and bottom steel appears here, and all
                        ' four values are rounded to 1 decimal.
                        strTable(8, i) = Math.Round(rti.Ctop(0), 1).ToString
                        strTable(9, i) = Math.Round(rti.Cbot(0), 1).ToString
                        strTable(10, i) = Math.Round(rti.AsTop(0), 1).ToString
                        strTable(11, i) = Math.Round(rti.AsBot(0), 1).ToString
                        strTable(12, i) = Math.Round(rti.A, 1).ToString
                        ' The Pmax column is filled from the slab's Fmax.
                        strTable(13, i) = Math.Round(rti.Fmax, 1).ToString
                        strTable(14, i) = Math.Round(rti.Mmax, 1).ToString
                    Next
                ElseIf wall.WallType = 6 Then
                End If

                ' A table is added only if one of the branches above filled colWidth.
                If colWidth IsNot Nothing Then
                    ' When the wall is not a physical object, the leading name column is removed
                    ' from the table. Sheet piles (type 1) keep their designation column either
                    ' way.
                    If Not isPhysicalObject And Not wall.WallType = 1 Then
                        '--------------------remove first element in tables------------------------
                        Dim colWidth1(0 To colWidth.GetUpperBound(0) - 1) As Integer
                        ' The copy keeps every row but has one column fewer. For example, 18
                        ' widths become 17, and new column i takes old column i + 1.
                        Dim strTable1(0 To strTable.GetUpperBound(0) - 1, 0 To strTable.GetUpperBound(1)) As String
                        For i As Integer = 0 To colWidth1.GetUpperBound(0)
                            colWidth1(i) = colWidth(i + 1)
                            For j As Integer = 0 To strTable1.GetUpperBound(1)
                                strTable1(i, j) = strTable(i + 1, j)
                            Next
                        Next
                        ' Both arrays are replaced together, so the width count still matches the
                        ' table's first dimension when passed to addTable.
                        colWidth = colWidth1
                        strTable = strTable1
                        '--------------------------------end removal------------------------------------
                    End If
                    '-----REV 30--------------
                    rb.addTable(0, colWidth, strTable, BorderSide.All, TABLE_FONT, 2, True)
                End If

                '--------------------slabs section--------------------------------
                If Not wall.UseMultipleSlabs Then
                ElseIf wall.WallType = 0 Or wall.WallType = 2 Or wall.WallType = 3 Then

                    ' Types 0, 2 and 3 get a bar-level table only when they are reinforced and not
                    ' plain concrete. Otherwise nothing further is added for them.
                    If wall.UseReinforcement And Not wall.UsePlainConcrete Then
                        '#1-------------------------slabs-----------------------

                        '------------------------------------------------------
                        Dim numslb As Integer = 0
                        ' numlevels is declared here but is not read anywhere in the shown code.
                        Dim numlevels As Integer, il As Integer, iirmax As Integer
                        Dim rowct As Integer = -1
                        ' Inside this branch UseMultipleSlabs is already true, so numslb is always
                        ' the diaphragm upper bound and the loop covers every slab.
                        If wall.UseMultipleSlabs Then numslb = wall.Diaphragm.GetUpperBound(0)
                        ' rowct starts at −1 and grows by the number of top bar levels of each
                        ' slab. Two slabs with 3 and 2 levels, for example, give −1 + 3 + 2 = 4.
                        For il = 0 To numslb
                            iirmax = wall.Diaphragm(il).Ctop.GetUpperBound(0)
                            rowct = rowct + 1 + iirmax
                        Next
                        ' Sizing the rows to rowct + 2 leaves room for the two header rows plus
                        ' one row per bar level. With rowct 4 that means rows 0 to 6, which is 7
                        ' rows.
                        ReDim strTable(0 To 7, 0 To rowct + 2)
                        ReDim colWidth(0 To 7)

                        colWidth(0) = 40
                        colWidth(1) = 60
                        colWidth(2) = 60
                        colWidth(3) = 60
                        colWidth(4) = 60
                        colWidth(5) = 60
                        colWidth(6) = 60
                        colWidth(7) = 60

                        ' Row 0 holds the headers and row 1 the units. The units come from
                        ' GeneralInfo here, not from the design section.
                        strTable(0, 0) = "L"
                        strTable(1, 0) = "Number"
                        strTable(2, 0) = "c"
                        strTable(3, 0) = "Bar"
                        strTable(4, 0) = "Asteel"
                        strTable(5, 0) = "Shear Bar"
                        strTable(6, 0) = "Shear space"
                        strTable(7, 0) = "Shear Area"

                        strTable(0, 1) = "(" + GeneralInfo.UnitL + ")"
                        strTable(1, 1) = "Bars"
                        strTable(2, 1) = "(" + GeneralInfo.UnitD + ")"
                        strTable(3, 1) = "Size"
                        strTable(4, 1) = "(" + GeneralInfo.UnitA + ")"
                        strTable(5, 1) = "Designation"
                        strTable(6, 1) = "vert.(" + GeneralInfo.UnitD + ")"
                        strTable(7, 1) = "(" + GeneralInfo.UnitA + ")"

                        ' rowct is reused as the current row. It is incremented before each write,
                        ' so the first data row is row 2.
                        rowct = 1
                        For il = 0 To numslb
                            iirmax = wall.Diaphragm(il).Ctop.GetUpperBound(0)
                            For iir As Integer = 0 To iirmax
                                rowct = rowct + 1
                                '#2-------------------shear reinforcement
                                If iir = 0 Then
                                    ' Only the first row of each slab carries the slab length,
                                    ' rounded to 3 decimals, and the shear data. Option Strict Off
                                    ' lets the rounded Double be stored straight into the string
                                    ' cell.
                                    strTable(0, rowct) = Math.Round(wall.Lslabsection(il), 3)
                                    ' A shear bar area of zero or less means no shear steel, and
                                    ' the three shear columns show N/A.
                                    If wall.Diaphragm(il).Rv.Ast > 0 Then
                                        strTable(5, rowct) = wall.Diaphragm(il).Rv.Name
                                        strTable(6, rowct) = Math.Round(wall.Diaphragm(il).Sv, 3).ToString
                                        strTable(7, rowct) = Math.Round(wall.Diaphragm(il).Rv.Ast, 6).ToString
                                    Else
                                        strTable(5, rowct) = "N/A"
                                        strTable(6, rowct) = "N/A"
                                        strTable(7, rowct) = "N/A"
                                    End If
                                Else
                                    ' Later rows of the same slab leave the length and shear
                                    ' columns as a blank space, so the slab reads as one group of
                                    ' rows.
                                    strTable(0, rowct) = " "
                                    strTable(5, rowct) = " "
                                    strTable(6, rowct) = " "
                                    strTable(7, rowct) = " "
                                End If
                                ' Every row shows one top bar level: the count, the cover c
                                ' rounded to 3, the bar name, and its area rounded to 6 decimals.
                                strTable(1, rowct) = wall.Diaphragm(il).NRtop(iir).ToString
                                strTable(2, rowct) = Math.Round(wall.Diaphragm(il).Ctop(iir), 3).ToString
                                strTable(3, rowct) = wall.Diaphragm(il).RTop(iir).Name
                                strTable(4, rowct) = Math.Round(wall.Diaphragm(il).RTop(iir).Ast, 6).ToString
                            Next
                        Next
                        ' This table is added after the property table, using the same border,
                        ' font and options.
                        rb.addTable(0, colWidth, strTable, BorderSide.All, TABLE_FONT, 2, True)  '-----REV 30--------------
                        '#2-------------------------bottom-----------------------
                    End If
                ElseIf wall.WallType = 4 Then
                    ' Type 4 gets a two-sided bar table. The left bars come from the top arrays
                    ' and the right bars from the bottom arrays.
                    If wall.UseReinforcement And Not wall.UsePlainConcrete Then
                        '#1-------------------------slabs-----------------------

                        '-------------------------caption------------

                        Dim numslb As Integer = 0
                        Dim numlevels As Integer, il As Integer, iirmax As Integer, iirmax1 As Integer, iirmax2 As Integer
                        Dim rowct As Integer = -1
                        ' If UseMultipleSlabs were false, numslb would stay 0 and only the first
                        ' slab would be listed. Within this branch it is always true.
                        If wall.UseMultipleSlabs Then
                            numslb = wall.Diaphragm.GetUpperBound(0)

                        End If
                        ' Each slab needs as many rows as its longer side. With 3 top levels and 1
                        ' bottom level, for example, it takes 3 rows.
                        For il = 0 To numslb
                            iirmax = Math.Max(wall.Diaphragm(il).Ctop.GetUpperBound(0), wall.Diaphragm(il).Cbot.GetUpperBound(0))
                            rowct = rowct + 1 + iirmax
                        Next

                        ' The table has 12 columns and rows for the two headers plus every counted
                        ' level, laid out the same way as the single-sided table.
                        ReDim strTable(0 To 11, 0 To rowct + 2)
                        ReDim colWidth(0 To 11)

                        colWidth(0) = 40
                        colWidth(1) = 55
                        colWidth(2) = 55
                        colWidth(3) = 55
                        colWidth(4) = 55
                        colWidth(5) = 55
                        colWidth(6) = 55
                        colWidth(7) = 55
                        colWidth(8) = 55
                        colWidth(9) = 55
                        colWidth(10) = 55
                        colWidth(11) = 55

                        ' The row-0 headers split into left bars (columns 1 to 4), right bars
                        ' (columns 5 to 8) and shear (columns 9 to 11).
                        strTable(0, 0) = "L"
                        strTable(1, 0) = "Number"
                        strTable(2, 0) = "c.Left"
                        strTable(3, 0) = "Bar.L"
                        strTable(4, 0) = "Ast.L"
                        strTable(5, 0) = "Number"
                        strTable(6, 0) = "c.Right"
                        strTable(7, 0) = "Bar.R"
                        strTable(8, 0) = "Ast.R"
                        strTable(9, 0) = "Shear Bar"
                        strTable(10, 0) = "Shear space"
                        strTable(11, 0) = "Shear Area"

                        strTable(0, 1) = "(" + GeneralInfo.UnitL + ")"
                        strTable(1, 1) = "Bars L"
                        strTable(2, 1) = "(" + GeneralInfo.UnitD + ")"
                        strTable(3, 1) = "Size L"
                        strTable(4, 1) = "(" + GeneralInfo.UnitA + ")"
                        strTable(5, 1) = "Bars R"
                        strTable(6, 1) = "(" + GeneralInfo.UnitD + ")"
                        strTable(7, 1) = "Size R"
                        strTable(8, 1) = "(" + GeneralInfo.UnitA + ")"
                        strTable(9, 1) = "Des."
                        strTable(10, 1) = "V/H. " + GeneralInfo.UnitD
                        strTable(11, 1) = "(" + GeneralInfo.UnitA + ")"

                        ' rowct restarts at 1 and is incremented before each write, as in the
                        ' single-sided table.
                        rowct = 1
                        Dim iirmax3 As Integer
                        For il = 0 To numslb
                            iirmax1 = wall.Diaphragm(il).Ctop.GetUpperBound(0)
                            iirmax2 = wall.Diaphragm(il).Cbot.GetUpperBound(0)
                            ' iirmax1 and iirmax2 are kept separately so that each side can stop
                            ' at its own last level while the row loop runs to the longer one.
                            iirmax = Math.Max(iirmax1, iirmax2)
                            For iir As Integer = 0 To iirmax
                                rowct = rowct + 1
                                '#2-------------------shear reinforcement
                                If iir = 0 Then
                                    strTable(0, rowct) = Math.Round(wall.Lslabsection(il), 3)
                                    If wall.Diaphragm(il).Rv.Ast > 0 Then
                                        strTable(9, rowct) = wall.Diaphragm(il).Rv.Name
                                        ' The spacing cell joins the vertical and horizontal
                                        ' spacings, each rounded to 3 decimals. For example, Sv 12
                                        ' and Sh 18 print "12/18".
                                        strTable(10, rowct) = Math.Round(wall.Diaphragm(il).Sv, 3).ToString + "/" + Math.Round(wall.Diaphragm(il).Sh, 3).ToString
                                        strTable(11, rowct) = Math.Round(wall.Diaphragm(il).Rv.Ast, 6).ToString
                                    Else
                                        strTable(9, rowct) = "N/A"
                                        strTable(10, rowct) = "N/A"
                                        strTable(11, rowct) = "N/A"
                                    End If
                                Else
                                    strTable(0, rowct) = " "
                                    strTable(9, rowct) = " "
                                    strTable(10, rowct) = " "
                                    strTable(11, rowct) = " "
                                End If
                                ' Rows past the last top level get blank left-side cells, so a
                                ' slab with 3 top and 1 bottom level shows its right bars on the
                                ' first row only.
                                If iir <= iirmax1 Then
                                    strTable(1, rowct) = wall.Diaphragm(il).NRtop(iir).ToString
                                    strTable(2, rowct) = Math.Round(wall.Diaphragm(il).Ctop(iir), 3).ToString
                                    strTable(3, rowct) = wall.Diaphragm(il).RTop(iir).Name
                                    strTable(4, rowct) = Math.Round(wall.Diaphragm(il).RTop(iir).Ast, 6).ToString
                                Else
                                    strTable(1, rowct) = " "
                                    strTable(2, rowct) = " "
                                    strTable(3, rowct) = " "
                                    strTable(4, rowct) = " "
                                End If
                                ' The right side uses NRbot, Cbot and RBot under the same blanking
                                ' rule as the left side.
                                If iir <= iirmax2 Then
                                    strTable(5, rowct) = wall.Diaphragm(il).NRbot(iir).ToString
                                    strTable(6, rowct) = Math.Round(wall.Diaphragm(il).Cbot(iir), 3).ToString
                                    strTable(7, rowct) = wall.Diaphragm(il).RBot(iir).Name
                                    strTable(8, rowct) = Math.Round(wall.Diaphragm(il).RBot(iir).Ast, 6).ToString
                                Else
                                    strTable(5, rowct) = " "
                                    strTable(6, rowct) = " "
                                    strTable(7, rowct) = " "
                                    strTable(8, rowct) = " "
                                End If
                            Next

                        Next
                        ' The two-sided table is added with the same builder options as the other
                        ' tables.
                        rb.addTable(0, colWidth, strTable, BorderSide.All, TABLE_FONT, 2, True)  '-----REV 30--------------
                        '#2-------------------------bottom-----------------------
                    End If
                End If

                ' The report is built from the builder only after all lines and tables have been
                ' added. Any exception before this point skips it and returns Nothing.
                rep = rb.getReport
            Catch exc As Exception
                rep = Nothing
            End Try
            ' Callers receive either the complete section or Nothing, never a partly built report.
            Return rep
        End Function

    End Class

End Module
