' Builds the DevExpress report pieces for the structural materials section, the cover page and
' each design-section heading. structuralMaterials writes a titled block of text, then asks
' structuralMaterial for one table subreport per material kind, and ends with a legend. Each table
' is a header table in a group header band over a value table in the detail band, both made by
' Utils.createTable from one list of column widths and two-dimensional string arrays. coverPage
' and dsHeading set shared ReportContent flags before any getBlock call, so the text they fetch
' comes from the chosen design section. Every public function returns Nothing if anything inside
' it throws.
Option Strict Off
Option Explicit On

Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraPrinting

Partial Module Reports

    Partial Class SubReport


        ''' <summary>
        ''' Builds one material table; materialType picks the columns (0 steel, 1 concrete, 2 rebar,
        ''' 3 user, 4 timber) and each material becomes one row. The result is Nothing when
        ''' materials is Nothing or when building the report throws.
        ''' </summary>
        Private Shared Function structuralMaterial(ByVal materialType As Integer, ByRef materials() As StructuralMaterial) As DevExpress.XtraReports.UI.XtraReport

            If materials Is Nothing Then Return Nothing

            Dim report As XtraReport = Nothing

            Try
                report = New XtraReport

                Dim detailBand As New DetailBand()
                detailBand.Height = 0
                Dim headerBand As New GroupHeaderBand()
                headerBand.Height = 0

                Dim xrHead As XRTable = Nothing
                Dim xrTable As XRTable = Nothing

                ' Arithmetic binds tighter than concatenation in VB, so the key is "Str" followed
                ' by materialType plus 100; for timber, 4 gives "Str104".
                Dim xrTableTitle As New XRLabel With {.Text = strings.SelectSingleNode("Str" & materialType + 100).InnerText _
                    , .Top = 0, .Left = 16, .Height = 16, .Width = 500, .Font = TABLE_TITLE_FONT}
                headerBand.Controls.Add(xrTableTitle)

                ' colHeads(c, 0) holds a column's label and colHeads(c, 1) its unit line, while
                ' colValues(c, r) holds column c of material r. The first index is the column in
                ' both, so each branch must keep widths, heads and values the same length and in
                ' the same order.
                Dim colWidths As Integer()
                Dim colHeads As String(,), colValues As String(,)

                Select Case materialType
                    Case 0  'steel

                        colWidths = New Integer() {100, 100, 100, 100, 100}

                        colHeads = New String(,) {{"Name", ""}, {"Strength Fy", "(" + MODprojectInfo.GeneralInfo.UnitFy + ")"}, {"Fu", "(" + MODprojectInfo.GeneralInfo.UnitFy + ")"}, {"Elastic E", "(" + MODprojectInfo.GeneralInfo.UnitFy + ")"}, {"Density g", "(" + MODprojectInfo.GeneralInfo.UnitDS + ")"}}

                        ' Numbers are assigned to String cells and, with Option Strict Off, are
                        ' converted implicitly using the current culture's number format.
                        colValues = New String(4, materials.Length - 1) {}
                        ' For arrays created the usual VB way the lower bound is 0, so row i
                        ' simply holds materials(i).
                        Dim arrayOffset As Integer = materials.GetLowerBound(0)
                        For i = 0 To materials.Length - 1
                            colValues(0, i + arrayOffset) = materials(i).Name
                            ' Only the first entry of the Ft and Fut arrays is shown.
                            colValues(1, i + arrayOffset) = materials(i).Ft(0)
                            colValues(2, i + arrayOffset) = materials(i).Fut(0)
                            colValues(3, i + arrayOffset) = materials(i).E
                            colValues(4, i + arrayOffset) = materials(i).g
                        Next

                    Case 1  'concrete

                        colWidths = New Integer() {100, 100, 100, 100, 100}

                        ' Concrete's column order (Fc, E, g, FcTP) differs from steel's, and the
                        ' values loop below follows this heading order one to one.
                        colHeads = New String(,) {{"Name", ""}, {"Strength Fc'", "(" + MODprojectInfo.GeneralInfo.UnitFy + ")"}, {"Elastic E", "(" + MODprojectInfo.GeneralInfo.UnitFy + ")"}, {"Density g", "(" + MODprojectInfo.GeneralInfo.UnitDS + ")"}, {"Tension Strength Ft", "(" + MODprojectInfo.GeneralInfo.UnitFy + ")"}}

                        colValues = New String(4, materials.Length - 1) {}
                        Dim arrayOffset As Integer = materials.GetLowerBound(0)
                        For i = 0 To materials.Length - 1
                            colValues(0, i + arrayOffset) = materials(i).Name
                            colValues(1, i + arrayOffset) = materials(i).Fc
                            colValues(2, i + arrayOffset) = materials(i).E
                            colValues(3, i + arrayOffset) = materials(i).g
                            colValues(4, i + arrayOffset) = materials(i).FcTP
                        Next

                    Case 2  'rebar

                        colWidths = New Integer() {100, 100, 100}

                        colHeads = New String(,) {{"Name", ""}, {"Strength Fy", "(" + MODprojectInfo.GeneralInfo.UnitFy + ")"}, {"Elastic E", "(" + MODprojectInfo.GeneralInfo.UnitFy + ")"}}

                        colValues = New String(2, materials.Length - 1) {}
                        Dim arrayOffset As Integer = materials.GetLowerBound(0)
                        For i = 0 To materials.Length - 1
                            colValues(0, i + arrayOffset) = materials(i).Name
                            ' The rebar column labelled Fy is filled from the Fb field.
                            colValues(1, i + arrayOffset) = materials(i).Fb
                            colValues(2, i + arrayOffset) = materials(i).E
                        Next

                    Case 3 'user
                        colWidths = New Integer() {100, 100}
                        colHeads = New String(,) {{"Name", ""}, {"Elastic E", "(" + MODprojectInfo.GeneralInfo.UnitFy + ")"}}
                        colValues = New String(1, materials.Length - 1) {}
                        Dim arrayOffset As Integer = materials.GetLowerBound(0)
                        For i = 0 To materials.Length - 1
                            colValues(0, i + arrayOffset) = materials(i).Name
                            colValues(1, i + arrayOffset) = materials(i).E
                        Next
                    Case 4  'timber

                        ' Timber has six columns and the widest layout, 640 units, where the other
                        ' kinds use 100 per column; E is placed last here.
                        colWidths = New Integer() {90, 140, 140, 140, 65, 65}

                        colHeads = New String(,) {{"Name", ""}, {"Ultimate Bending Srtength Fbu", "(" + MODprojectInfo.GeneralInfo.UnitFy + ")"}, {"Ultimate Tensile Strength Ftu", "(" + MODprojectInfo.GeneralInfo.UnitFy + ")"}, {"Ultimate Shear Strength Fvu", "(" + MODprojectInfo.GeneralInfo.UnitFy + ")"}, {"Density g", "(" + MODprojectInfo.GeneralInfo.UnitDS + ")"}, {"Elastic E", "(" + MODprojectInfo.GeneralInfo.UnitFy + ")"}}

                        colValues = New String(5, materials.Length - 1) {}
                        Dim arrayOffset As Integer = materials.GetLowerBound(0)
                        For i = 0 To materials.Length - 1
                            colValues(0, i + arrayOffset) = materials(i).Name
                            colValues(1, i + arrayOffset) = materials(i).Fb
                            colValues(2, i + arrayOffset) = materials(i).Ft(0)
                            colValues(3, i + arrayOffset) = materials(i).Fv
                            colValues(4, i + arrayOffset) = materials(i).g
                            colValues(5, i + arrayOffset) = materials(i).E
                        Next
                End Select

                ' Two rows match the second dimension of colHeads, giving a label row and a unit
                ' row.
                xrHead = Utils.createTable(2, 8, colWidths, colHeads _
                                           , BorderSide.Bottom Or BorderSide.Top Or BorderSide.Right Or BorderSide.Left _
                                           , TABLE_FONT, Color.Black _
                                           , TABLE_HEAD_BACKCOLOR, TABLE_HEAD_BACKCOLOR _
                                           , 2, TABLE_HEAD_BACKCOLOR)
                ' Placed at 16 so it sits just under the title label, which spans 0 to 16.
                xrHead.Top = 16
                xrHead.Left = 0
                xrHead.KeepTogether = True

                ' The value table has no top border, leaving the line between it and the header to
                ' the header table's bottom edge. It is placed at 0 because it lives in its own
                ' detail band.
                xrTable = Utils.createTable(materials.Length, 8, colWidths, colValues _
                                           , BorderSide.Bottom Or BorderSide.Left Or BorderSide.Right _
                                           , TABLE_FONT, Color.Black _
                                           , TABLE_BACKCOLOR1, TABLE_BACKCOLOR2 _
                                           , 0, TABLE_HEAD_BACKCOLOR)
                xrTable.Top = 0
                xrTable.Left = 0
                xrTable.KeepTogether = True


                headerBand.Controls.Add(xrHead)
                detailBand.Controls.Add(xrTable)
                report.Bands.Add(detailBand)
                report.Bands.Add(headerBand)
            Catch ex As Exception
                Return Nothing
            End Try
            Return report

        End Function

        ''' <summary>
        ''' Assembles the whole materials section: an underlined title, the section text, five
        ''' material subreports, a small gap and the legend. Timber (code 4) is added before user
        ''' materials (code 3), so the print order is not the code order.
        ''' </summary>
        Public Shared Function structuralMaterials() As DevExpress.XtraReports.UI.XtraReport

            Dim rb As Reports.XtraReportBuilder
            Try

                rb = New Reports.XtraReportBuilder()

                With rb
                    Dim r As XRLabel
                    r = .addLine(SECTION_TITLE_LEFT, 600, Reports.ReportContent.getBlock("StructuralMaterials", "title"), SECTION_TITLE_FONT)
                    r.Borders = BorderSide.Bottom
                    r.BorderWidth = 2
                    rb.addSpace(4)
                    .addLines(0, Reports.ReportContent.getBlock("StructuralMaterials", "text"), SECTION_TEXT_FONT)
                    ' A null material array yields a Nothing subreport, which is handed on to
                    ' addSubreport as is.
                    .addSubreport(0, structuralMaterial(0, Steel))
                    .addSubreport(0, structuralMaterial(1, Concrete))
                    .addSubreport(0, structuralMaterial(2, RebarSteel))
                    .addSubreport(0, structuralMaterial(4, Timber))
                    .addSubreport(0, structuralMaterial(3, UserMat))

                    rb.addSpace(4)

                    .addLines(0, Reports.ReportContent.getBlock("StructuralMaterials", "legend"), SECTION_TEXT_FONT)

                End With

                Return rb.getReport

            Catch ex As Exception
                Return Nothing
            End Try
        End Function


        ''' <summary>
        ''' Lays out a fixed cover page in the report header band at absolute positions: program
        ''' name, description, the section title, an image, details and text, then a page break.
        ''' </summary>
        Public Overloads Shared Function coverPage(Optional ByVal dsIndex As Integer = -1) As DevExpress.XtraReports.UI.XtraReport
            Dim rb As New Reports.XtraReportBuilder
            Const sv As String = "Cover"
            Try
                With rb
                    Dim s As DevExpress.XtraReports.UI.ReportHeaderBand = .getBand
                    s.Height = 0

                    ' These are shared settings and stay set after the call returns, so later
                    ' getBlock calls anywhere also use this section index and variable
                    ' replacement.
                    Reports.ReportContent.enableVariableReplacement = True
                    ' Negative indexes, including the default -1, clamp to 0; for example 3 stays
                    ' 3. With Option Strict Off the Object that IIf returns is converted back
                    ' implicitly.
                    Reports.ReportContent.defaultDesignSectionIndex = (IIf(dsIndex < 0, 0, dsIndex))


                    Dim r1 As XRLabel

                    r1 = New XRLabel With {.Text = "Trench 2024", .Multiline = True, .Font = New Drawing.Font("Times New Roman", 25, FontStyle.Bold Or FontStyle.Italic), .Left = 0, .Top = 110, .Width = rb.pageWidth, .Height = 30}
                    r1.CanGrow = True
                    r1.TextAlignment = TextAlignment.TopCenter
                    s.Controls.Add(r1)

                    r1 = New XRLabel With {.Text = "A program for analyzing the 2D & 3D stability of bentonite filled panels", .Font = New Drawing.Font("Times New Roman", 11, FontStyle.Regular), .Left = 75, .Top = 170, .Width = 475, .Height = 65}
                    r1.CanGrow = True
                    r1.TextAlignment = TextAlignment.TopCenter
                    s.Controls.Add(r1)

                    r1 = New XRLabel With {.Text = Reports.ReportContent.getBlock(sv, "title"), .Font = New Drawing.Font("Times New Roman", 11, FontStyle.Regular), .Left = 75, .Top = 250, .Width = 475, .Height = 42}
                    r1.CanGrow = True
                    r1.TextAlignment = TextAlignment.TopCenter
                    s.Controls.Add(r1)


                    Dim img As Bitmap = Reports.ReportContent.getImage(sv, "image")
                    ' The cover image comes from the Cover content block, and the shared logoImage
                    ' is used only when that lookup gives Nothing. The box sits at 280 with height
                    ' 120, so it ends at 400, just above the details label at 414.
                    Dim p As New XRPictureBox With {.Image = IIf(img Is Nothing, logoImage, img), .Left = 158, .Top = 280, .Width = 317, .Height = 120}
                    ' AutoSize lets the picture box take the image's own size rather than the
                    ' given 317 by 120, so a large image can overlap the labels below.
                    p.Sizing = ImageSizeMode.AutoSize
                    s.Controls.Add(p)

                    r1 = New XRLabel With {.Text = Reports.ReportContent.getBlock(sv, "details"), .Font = New Drawing.Font("Times New Roman", 12, FontStyle.Regular), .Left = 8, .Top = 414, .Width = rb.pageWidth, .Height = 24}
                    r1.CanGrow = True
                    r1.Multiline = True

                    s.Controls.Add(r1)
                    r1 = New XRLabel()
                    r1 = New XRLabel With {.Text = Reports.ReportContent.getBlock(sv, "text"), .Font = New Drawing.Font("Times New Roman", 9, FontStyle.Regular), .Left = 0, .Top = 532, .Width = rb.pageWidth, .Height = 50}
                    r1.CanGrow = True
                    r1.Multiline = True

                    s.Controls.Add(r1)
                    ' The break at 667 ends the cover so the next section starts on a fresh page.
                    Dim r2 As New XRPageBreak() With {.Top = 667}
                    s.Controls.Add(r2)

                End With
                Return rb.getReport
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Builds a title page for one design section: a large gap of 400 pushes the heading down
        ''' the page, the optional text follows, and a page break ends it.
        ''' </summary>
        Public Overloads Shared Function dsHeading(ByVal dsIndex As Integer) As DevExpress.XtraReports.UI.XtraReport
            Try
                ' This must run before the getBlock calls below, which read from the section
                ' selected here; a negative index clamps to 0, as in coverPage.
                Reports.ReportContent.enableVariableReplacement = True
                Reports.ReportContent.defaultDesignSectionIndex = (IIf(dsIndex < 0, 0, dsIndex))

                Dim rb As New Reports.XtraReportBuilder
                rb.addSpace(400)
                Dim r = rb.addLine(SECTION_TITLE_LEFT, 600, Reports.ReportContent.getBlock("Heading", "title"), New Drawing.Font("Times New Roman", 18, FontStyle.Bold Or FontStyle.Italic))
                r.Multiline = True
                r.CanGrow = True
                rb.addSpace(4)
                Dim s = Reports.ReportContent.getBlock("Heading", "text")
                ' A missing or empty text block adds no lines, so the heading is followed only by
                ' the spacing.
                If Not (s Is Nothing Or s = "") Then rb.addLines(0, s, SECTION_TEXT_FONT)

                rb.addSpace(80)
                rb.addPageBreak()
                Return rb.getReport
            Catch ex As Exception
                Return Nothing
            End Try
        End Function

    End Class
End Module
