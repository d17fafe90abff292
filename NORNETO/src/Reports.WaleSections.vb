' Builds DevExpress report sections that describe wale sections and wale beams. waleSectionsReport
' gets from MOD_Wales the indices of the wale sections used by the design sections. It then embeds
' one WaleSectionReport subreport per index between a title block and a legend. WaleSectionReport
' writes a property table whose layout depends on the section's Type, then draws a 200x200 sketch
' through a temporary WaleBeam and appends it as an image. waleBeamsReport pairs each wale beam of
' one design section with the WaleSection at the beam's Index. Each function returns Nothing
' instead of throwing, so callers must test the result.
Imports NORNETO.Reports
Imports NORNETO.MODprojectInfo
Imports NORNETO.ModMain
Imports NORNETO.Languages_Form
Imports NORNETO.ModProjects
Partial Module Reports

    Partial Public Class SubReport

        'Title
        'Text

        Public Shared Function waleSectionsReport(ByRef WLS() As MOD_Wales.WaleSection) As DevExpress.XtraReports.UI.XtraReport
            ' Any exception in here is caught below and turns the whole result into Nothing. That
            ' includes the one thrown on a failed lookup and an out-of-range index into WLS.
            Try

                Dim rep As New XtraReportBuilder

                Dim W As Integer
                Dim i As Integer
                ' A missing WLS array yields Nothing rather than an empty section, so no page
                ' break or title is emitted.
                If Not WLS Is Nothing Then
                    Dim WaleArray() As Integer
                    ' The call fills WaleArray with indices into WLS. A False return is turned
                    ' into an exception, so the caller gets Nothing instead of a partial report.
                    Dim ret As Boolean = MOD_Wales.UsedWaleSectionsInAllDesignSections(ModMain.DesignSections, WaleArray)
                    If ret = False Then Throw New Exception()

                    ' W is the upper bound, so the loop below runs inclusively. A one-element
                    ' WaleArray gives W = 0 and exactly one subreport.
                    W = WaleArray.GetUpperBound(0)
                    rep.addPageBreak()
                    ' The title label gets a 2-unit bottom border, which underlines the section
                    ' heading.
                    Dim line1 As DevExpress.XtraReports.UI.XRLabel = rep.addLine(SECTION_TITLE_LEFT, 600, ReportContent.getBlock("WallSections", "title"), SECTION_TITLE_FONT)
                    line1.Borders = DevExpress.XtraPrinting.BorderSide.Bottom
                    line1.BorderWidth = 2
                    rep.addSpace(4)
                    rep.addLines(0, ReportContent.getBlock("WallSections", "text"), SECTION_TEXT_FONT)
                    For W2 As Integer = 0 To W
                        ' Only the WLS entries listed in WaleArray are reported, in that order.
                        ' For example, WaleArray = {2, 5} renders WLS(2) and then WLS(5) and skips
                        ' the rest.
                        i = WaleArray(W2)
                        rep.addSubreport(0, WaleSectionReport(WLS(i)))
                        rep.addSpace(8)
                        ' A page break follows every subreport, including the last one, so the
                        ' legend always starts on a fresh page.
                        rep.addPageBreak()

                    Next

                    rep.addLines(0, ReportContent.getBlock("WallSections", "legend"), SECTION_TEXT_FONT)
                Else
                    Return Nothing
                End If
                Return rep.getReport()
            Catch er As Exception
                Return Nothing
            End Try
        End Function

        ''' <summary>
        ''' Returns the subreport for one wale section: a title line, optional notes, a one-row
        ''' property table and a scaled sketch. g is declared outside the Try so that the Finally
        ''' block can dispose it on every path.
        ''' </summary>
        Public Shared Function WaleSectionReport(ByRef MyW As MOD_Wales.WaleSection) As DevExpress.XtraReports.UI.XtraReport

            Dim rep As New XtraReportBuilder
            Dim g As Graphics = Nothing
            Try


                rep.addLine(SECTION_TITLE_LEFT, lstr(3200) + MyW.Name, SECTION_TITLE_FONT)
                rep.addSpace(1)
                ' Sections with Auto_Angle set get one extra note line under the title.
                If MyW.Auto_Angle Then
                    rep.addLines(0, lstr(3201), SECTION_TEXT_FONT)
                End If

                ' The sketch is drawn into this fixed 200x200 bitmap. The scale factors computed
                ' later make the section fit inside it.
                Dim ImgDraw As New Bitmap(200, 200, System.Drawing.Imaging.PixelFormat.Format32bppArgb)
                g = Graphics.FromImage(ImgDraw)

                ' Type picks the table layout: 0 reads the BM data with a Steel material, 1 reads
                ' the SL data with rebar steel and concrete. Any other value adds no table.
                Select Case MyW.Type

                    Case 0
                        'si può anche non usare una funzione per disegnare le sezioni ma durante la scrittura della relazione si potrebbero sostituire le immagini corrispondenti alle sezioni con quelle preparate on the fly...
                        If MyW.UseMultipleBeams = True Then
                            rep.addLines(0, lstr(3202) & MyW.nBeams & lstr(3203) & Math.Round(MyW.Cclear, GeneralInfo.RoundDX) & " " & GeneralInfo.UnitD, SECTION_TEXT_FONT)
                        End If
                        If MyW.IsChannel Then
                            rep.addLines(0, lstr(3204), SECTION_TEXT_FONT)
                        End If

                        ' One width per table column. The count (18) must match the first
                        ' dimension of t, or the table and widths disagree.
                        Dim w(17) As Integer
                        w(0) = 45
                        w(1) = 62
                        w(2) = 35
                        w(3) = 35
                        w(4) = 30
                        w(5) = 30
                        w(6) = 35
                        w(7) = 35
                        w(8) = 35
                        w(9) = 35
                        w(10) = 35
                        w(11) = 35
                        w(12) = 35
                        w(13) = 35
                        w(14) = 35
                        w(15) = 30
                        w(16) = 30
                        w(17) = 35

                        ' t is indexed (column, row). Row 0 holds headers, row 1 holds units in
                        ' parentheses, and row 2 holds the values. With d fixed at 0 only one data
                        ' row is filled.
                        Dim t(17, 2) As String
                        t(0, 0) = "Name"
                        t(1, 0) = "Section"
                        t(2, 0) = "W"
                        t(3, 0) = "A"
                        t(4, 0) = "D"
                        t(5, 0) = "tw tP"
                        t(6, 0) = "bf"
                        t(7, 0) = "tf"
                        t(8, 0) = "K"
                        t(9, 0) = "Ixx"
                        t(10, 0) = "Sxx"
                        t(11, 0) = "rX"
                        t(12, 0) = "Iyy"
                        t(13, 0) = "Syy"
                        t(14, 0) = "rY"
                        t(15, 0) = "rT"
                        t(16, 0) = "Cw"
                        t(17, 0) = "fy"

                        t(0, 1) = ""
                        t(1, 1) = ""
                        t(2, 1) = "(" & GeneralInfo.UnitWL & ")"
                        t(3, 1) = "(" & GeneralInfo.UnitA & ")"
                        t(4, 1) = "(" & GeneralInfo.UnitD & ")"
                        t(5, 1) = "(" & GeneralInfo.UnitD & ")"
                        t(6, 1) = "(" & GeneralInfo.UnitD & ")"
                        t(7, 1) = "(" & GeneralInfo.UnitD & ")"
                        t(8, 1) = "(" & GeneralInfo.UnitD & ")"
                        t(9, 1) = "(" & GeneralInfo.UnitI & ")"
                        t(10, 1) = "(" & GeneralInfo.UnitSxx & ")"
                        t(11, 1) = "(" & GeneralInfo.UnitD & ")"
                        t(12, 1) = "(" & GeneralInfo.UnitI & ")"
                        t(13, 1) = "(" & GeneralInfo.UnitSxx & ")"
                        t(14, 1) = "(" & GeneralInfo.UnitD & ")"
                        t(15, 1) = "(" & GeneralInfo.UnitD & ")"
                        ' The Cw unit is UnitD with a literal 6 appended. If UnitD is "mm", the
                        ' header reads "(mm6)".
                        t(16, 1) = "(" & GeneralInfo.UnitD & "6)"
                        t(17, 1) = "(" & GeneralInfo.UnitFy & ")"

                        'da 2 a X sono le sezioni sovrapposte alla principale
                        Dim d As Integer = 0


                        ' An empty name is replaced by a single space. Because the assignment goes
                        ' into MyW.BM itself, the change persists in the caller's section.
                        If MyW.BM.Name = "" Then MyW.BM.Name = " "
                        t(0, d + 2) = MyW.BM.Name
                        t(1, d + 2) = MyW.BM.Section
                        ' Each column uses its own rounding: W keeps 1 decimal, A 2, the plate
                        ' thicknesses 3, and Ixx and Iyy none. A W of 12.345 therefore shows as
                        ' 12.3.
                        t(2, d + 2) = Math.Round(MyW.BM.W, 1).ToString
                        t(3, d + 2) = Math.Round(MyW.BM.A, 2).ToString
                        t(4, d + 2) = Math.Round(MyW.BM.D, 1).ToString
                        t(5, d + 2) = Math.Round(MyW.BM.tw, 3).ToString
                        t(6, d + 2) = Math.Round(MyW.BM.bf, 3).ToString
                        t(7, d + 2) = Math.Round(MyW.BM.tf, 3).ToString
                        t(8, d + 2) = Math.Round(MyW.BM.k, 3).ToString
                        t(9, d + 2) = Math.Round(MyW.BM.Ixx, 0).ToString
                        t(10, d + 2) = Math.Round(MyW.BM.Sxx, 1).ToString
                        t(11, d + 2) = Math.Round(MyW.BM.rX, 2).ToString
                        t(12, d + 2) = Math.Round(MyW.BM.Iyy, 0).ToString
                        t(13, d + 2) = Math.Round(MyW.BM.Syy, 1).ToString
                        t(14, d + 2) = Math.Round(MyW.BM.rY, 2).ToString
                        t(15, d + 2) = Math.Round(MyW.BM.rT, 2).ToString
                        t(16, d + 2) = Math.Round(MyW.BM.Cw, 1).ToString
                        ' fy comes from the first Ft entry of the Steel material selected by
                        ' SteelMatIndex, not from BM. The rounded Double is converted implicitly
                        ' to String.
                        t(17, d + 2) = Math.Round(Steel(MyW.SteelMatIndex).Ft(0), 1)


                        rep.addTable(0, w, t, DevExpress.XtraPrinting.BorderSide.Top + DevExpress.XtraPrinting.BorderSide.Left + DevExpress.XtraPrinting.BorderSide.Right + DevExpress.XtraPrinting.BorderSide.Bottom, SECTION_TEXT_FONT, 2, True)

                    Case 1

                        ' The Slabs title and text blocks are repeated inside each Type 1
                        ' subreport, not once for the whole section list.
                        Dim Line1 As DevExpress.XtraReports.UI.XRLabel = rep.addLine(SECTION_TITLE_LEFT, 600, ReportContent.getBlock("Slabs", "title"), SECTION_TITLE_FONT)
                        Line1.Borders = DevExpress.XtraPrinting.BorderSide.Bottom
                        Line1.BorderWidth = 2
                        rep.addSpace(4)

                        rep.addLines(0, ReportContent.getBlock("Slabs", "text"), SECTION_TEXT_FONT)

                        ' Twelve widths for the twelve columns of t(11, 2). The two rebar columns
                        ' get double width for their combined count and name text.
                        Dim w(11) As Integer
                        w(0) = 50
                        w(1) = 40
                        w(2) = 40
                        w(3) = 40
                        w(4) = 40
                        w(5) = 40
                        w(6) = 40
                        w(7) = 80
                        w(8) = 80
                        w(9) = 40
                        w(10) = 40
                        w(11) = 40


                        Dim t(11, 2) As String
                        t(0, 0) = "Shape"
                        t(1, 0) = "Fy"
                        t(2, 0) = "Fc'"
                        t(3, 0) = "D"
                        t(4, 0) = "B"
                        t(5, 0) = "Ctop"
                        t(6, 0) = "Cbot"
                        t(7, 0) = "AsTop"
                        t(8, 0) = "AsBot"
                        t(9, 0) = "Ashear"
                        t(10, 0) = "Sh"
                        t(11, 0) = "Sv"


                        t(0, 1) = ""
                        t(1, 1) = "(" & GeneralInfo.UnitFy & ")"
                        t(2, 1) = "(" & GeneralInfo.UnitFy & ")"
                        t(3, 1) = "(" & GeneralInfo.UnitD & ")"
                        t(4, 1) = "(" & GeneralInfo.UnitD & ")"
                        t(5, 1) = "(" & GeneralInfo.UnitD & ")"
                        t(6, 1) = "(" & GeneralInfo.UnitD & ")"
                        t(7, 1) = "(" & GeneralInfo.UnitA & ")"
                        t(8, 1) = "(" & GeneralInfo.UnitA & ")"
                        t(9, 1) = "(" & GeneralInfo.UnitA & ")"
                        t(10, 1) = "(" & GeneralInfo.UnitD & ")"
                        t(11, 1) = "(" & GeneralInfo.UnitD & ")"

                        'da 2 a X sono le sezioni sovrapposte alla principale
                        Dim d As Integer = 0

                        t(0, d + 2) = "Rect"
                        ' Fy and Fc' come from the material tables selected by RebarMatIndex and
                        ' ConcMatIndex. Only layer 0 of the cover and rebar arrays is reported.
                        t(1, d + 2) = Math.Round(RebarSteel(MyW.RebarMatIndex).Ft(0), 1)
                        t(2, d + 2) = Math.Round(Concrete(MyW.ConcMatIndex).Fc, 1)
                        t(3, d + 2) = Math.Round(MyW.SL.D, 1).ToString
                        t(4, d + 2) = Math.Round(MyW.SL.Bf, 1).ToString

                        t(5, d + 2) = Math.Round(MyW.SL.Ctop(0), 1).ToString

                        t(6, d + 2) = Math.Round(MyW.SL.Cbot(0), 1).ToString
                        ' Combines the bar count, the lstr(3205) text and the bar name into one
                        ' cell, for example 4 followed by that text and the name.
                        t(7, d + 2) = CStr(MyW.SL.NRtop(0)) & lstr(3205) & MyW.SL.RTop(0).Name
                        t(8, d + 2) = CStr(MyW.SL.NRbot(0)) & lstr(3205) & MyW.SL.RBot(0).Name
                        ' When the shear rebar has no name, the lstr(3206) text is shown instead
                        ' of an empty cell.
                        If MyW.SL.Rv.Name <> "" Then
                            t(9, d + 2) = MyW.SL.Rv.Name
                        Else
                            t(9, d + 2) = lstr(3206)
                        End If
                        t(10, d + 2) = Math.Round(MyW.SL.Sh, 1).ToString
                        t(11, d + 2) = Math.Round(MyW.SL.Sv, 1).ToString

                        rep.addTable(0, w, t, DevExpress.XtraPrinting.BorderSide.Top + DevExpress.XtraPrinting.BorderSide.Left + DevExpress.XtraPrinting.BorderSide.Right + DevExpress.XtraPrinting.BorderSide.Bottom, SECTION_TEXT_FONT, 2, True)

                        rep.addLines(0, ReportContent.getBlock("Slabs", "legend"), SECTION_TEXT_FONT)
                End Select

                Dim PENna As Pen = New Pen(Color.Black, 1)
                ' A throwaway WaleBeam serves only to draw the section. Stage 0 is reset and
                ' activated, and Angle is 20 unless Type 1 sets it to 0 below.
                Dim W2 As MOD_WaleBeams.WaleBeam = New MOD_WaleBeams.WaleBeam
                W2.ResetInputStages(0)
                W2.IsActive(0) = True
                W2.Angle = 20
                Dim scale As MODgraphs.GraphSetting, ScaleUori, ScaleVert As Double
                ' Drawing failures are swallowed here, so the subreport is still returned with its
                ' table but without the image.
                Try
                    g.Clear(Color.White)

                    Dim nBeams As Integer = MyW.nBeams
                    ' nBeams is clamped to at least 1. A section with nBeams = 0 would otherwise
                    ' give zero vertical extent and an infinite vertical scale.
                    nBeams = Math.Max(nBeams, 1)
                    Dim DRAP As MODprojectInfo.ProjectInformation
                    ' DRAP serves only as a drawing extent. Apart from UnitSystem, just its four
                    ' bounds are set below.
                    DRAP.UnitSystem = MODprojectInfo.GeneralInfo.UnitSystem

                    Select Case MyW.Type
                        'si pu anche non usare una funzione per disegnare le sezioni ma durante la scrittura della relazione si potrebbero sostituire le immagini corrispondenti alle sezioni con quelle preparate on the fly...
                        Case 0
                            ' The width spans -D to +D and the height spans nBeams*bf centered on
                            ' zero, both converted by ConvDX. For example, D = 0.5, bf = 0.2,
                            ' nBeams = 2 and ConvDX = 1 give a width of 1.0 and a height of 0.4.
                            DRAP.Left = -1 * MyW.BM.D * MODprojectInfo.GeneralInfo.ConvDX
                            DRAP.Right = 1 * MyW.BM.D * MODprojectInfo.GeneralInfo.ConvDX
                            DRAP.Top = nBeams * MyW.BM.bf * MODprojectInfo.GeneralInfo.ConvDX / 2
                            DRAP.Bottom = -nBeams * MyW.BM.bf * MODprojectInfo.GeneralInfo.ConvDX / 2
                        Case 1
                            DRAP.Left = -1 * MyW.SL.D * MODprojectInfo.GeneralInfo.ConvDX
                            DRAP.Right = 1 * MyW.SL.D * MODprojectInfo.GeneralInfo.ConvDX
                            DRAP.Top = nBeams * MyW.SL.Bf * MODprojectInfo.GeneralInfo.ConvDX / 2
                            DRAP.Bottom = -nBeams * MyW.SL.Bf * MODprojectInfo.GeneralInfo.ConvDX / 2
                            W2.Angle = 0
                    End Select

                    ' With the example above, ScaleUori = 200/1.0 = 200 and ScaleVert = 200/0.4 =
                    ' 500. The smaller value, 200, is kept so the sketch fits both ways.
                    ScaleUori = ImgDraw.Width / (DRAP.Right - DRAP.Left) 'pixel per m
                    ScaleVert = ImgDraw.Height / (DRAP.Top - DRAP.Bottom) 'pixel per m
                    If ScaleVert < ScaleUori Then ScaleUori = ScaleVert


                    ' Plan_Scales fills scale from the beam's x and z, the chosen pixel scale and
                    ' the bitmap size. W2.Draw relies on that.
                    MOD_Draw2DPlan.Plan_Scales(scale, W2.x, W2.z, ScaleUori, ImgDraw.Width, ImgDraw.Height)

                    ' ScaleLin multiplies the pixel scale by ConvDX. With ConvDX = 1 in the
                    ' example it stays 200.
                    Dim ScaleLin As Double = ScaleUori * MODprojectInfo.GeneralInfo.ConvDX 'dato che lo schema ha misure che si scalano assieme a quelle grafiche
                    ' The drawing always receives DesignSections(0), whichever design section uses
                    ' this wale section.
                    W2.Draw(g, scale, ScaleLin, ScaleUori, CInt(0), CInt(0), MyW, DesignSections(0), CInt(0), CBool(False), CBool(False), CBool(False))
                    ' The image is added only after Draw returns. A failed draw therefore leaves
                    ' no blank picture in the report.
                    rep.addImage(0, ImgDraw)
                Catch ex11 As Exception

                End Try
                PENna.Dispose()

                Return rep.getReport()
            Catch er As Exception
                Return Nothing
            Finally
                ' The Graphics object is disposed on success, on failure and on the early Nothing
                ' return alike.
                If g IsNot Nothing Then g.Dispose()
            End Try
        End Function

        ''' <summary>
        ''' Lists the wale beams of a single design section, with the same title, text, subreport
        ''' and legend layout as waleSectionsReport. Each beam is matched to a WLS entry by its
        ''' Index.
        ''' </summary>
        Public Shared Function waleBeamsReport(ByRef DS As MOD_DesignSections.DesignSection, ByRef WLS() As MOD_Wales.WaleSection) As DevExpress.XtraReports.UI.XtraReport
            Try
                Dim rep As New XtraReportBuilder
                ' A design section without wale beams yields Nothing, so no empty page or title
                ' appears.
                If Not DS.WaleBeams Is Nothing Then
                    rep.addPageBreak()
                    Dim line1 As DevExpress.XtraReports.UI.XRLabel = rep.addLine(SECTION_TITLE_LEFT, 600, ReportContent.getBlock("WaleBeams", "title"), SECTION_TITLE_FONT)
                    line1.Borders = DevExpress.XtraPrinting.BorderSide.Bottom
                    line1.BorderWidth = 2
                    rep.addSpace(4)
                    rep.addLines(0, ReportContent.getBlock("WaleBeams", "text"), SECTION_TEXT_FONT)
                    Dim w As Integer
                    For w = 0 To DS.WaleBeams.GetUpperBound(0)
                        ' DS.WaleBeams(w).Index selects the matching WaleSection in WLS. An index
                        ' outside WLS throws, and the catch below turns the whole report into
                        ' Nothing.
                        rep.addSubreport(0, WaleBeamReport(DS.WaleBeams(w), WLS(DS.WaleBeams(w).Index), DS))
                        rep.addSpace(8)
                        ' As with the sections, a page break follows every beam, so the legend
                        ' lands on its own page.
                        rep.addPageBreak()
                    Next
                    rep.addLines(0, ReportContent.getBlock("WaleBeams", "legend"), SECTION_TEXT_FONT)
                Else
                    Return Nothing
                End If
                Return rep.getReport()
            Catch er As Exception
                Return Nothing
            End Try
        End Function

    End Class

End Module
