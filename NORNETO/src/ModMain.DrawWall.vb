' Draws one wall in an elevation view, but only when MyG.ReverseY is set: elevations become pixels
' as Yo + (Ymax − elevation)·ScaleY and X as Xo + (X − Xmin)·ScaleX. It draws the slurry trench
' and its outline, then either longitudinal and transverse reinforcement or a beam section inside
' the trench, chosen by wall type. Stage MyN decides whether the wall is drawn active (filled,
' solid outline, contents drawn) or inactive (dashed grey outline only). A negative MyN skips the
' stage check: the outline is solid and the contents are drawn, but the trench is not filled. In
' trench-only mode the trench shows slurry levels taken from SLcomb for design section DSindex
' instead of a plain fill. Pen colour, pen width and brush colour are shared by all steps, so
' later drawing uses whatever earlier steps left on them.
Partial Module ModMain


    Public Sub DrawMyWall(ByRef g As Drawing.Graphics, _
                          ByRef MyWW As Wall, _
                          ByRef MyG As GraphSetting, _
                          ByVal Xo As Double, _
                          ByVal Yo As Double, _
                          ByRef ShowTransparentB As Boolean, _
                          ByRef TranLevel1 As Integer, _
                          ByRef MyFont As Font, ByRef MyN As Integer, ByRef DSindex As Integer)
        ' Black and 1 pixel wide by default. It is replaced by a dashed grey pen for an inactive
        ' wall, and the reinforcement drawing later changes its colour and width.
        Dim myPen As New Pen(Drawing.Color.Black)

        myPen.Width = 1


        Dim ytop As Integer
        Dim ybot As Integer
        Dim xlft As Integer
        Dim xrgt As Integer
        Dim ylfet As Integer
        Dim yrgt As Integer
        Dim xcenter As Double
        Dim xLeftD As Double
        Dim xRightD As Double
        Dim Bwidth As Integer
        Dim Bheight As Integer
        Dim BarWidth As Double
        Dim AngleStep As Double
        Dim CircleCenter As Double
        Dim CircleRadius As Double
        Dim dDemiStep As Double
        Dim Item As Integer
        Dim xloop As Double
        Dim yloop As Double

        Dim SlurryBrush As New SolidBrush(Color.Black)
        Dim SysBrush As New SolidBrush(Color.Black)
        Dim ScaleX As Double
        Dim ScaleY As Double

        ScaleX = MyG.ScaleX
        ScaleY = MyG.ScaleY

        ' From here, any runtime error skips to the next statement instead of ending the drawing.
        ' Examples are an index past the end of a reinforcement array, or an alpha outside 0–255
        ' passed to Color.FromArgb.
        On Error Resume Next

        ' A wall not active in stage MyN is outlined with a dashed dark grey pen. Because such a
        ' wall skips all inner drawing, this pen draws only the trench outline and the second
        ' row's rectangle.
        If MyN >= 0 Then
            If Not (MyWW.IsActive(MyN)) Then
                myPen.Dispose()
                myPen = New Pen(Drawing.Color.DarkGray, 1)
                myPen.DashStyle = Drawing2D.DashStyle.Dash
            End If
        End If

        ' Alpha used when ShowTransparentB is set: the larger of the global minimum and the
        ' caller's level. For example, a minimum of 60 and a TranLevel1 of 40 give 60.
        Dim TrasparencyLevel As Double = Math.Max(ShowTransparentMinWalls, TranLevel1)

        ' Paper style forces alpha 150 and a 2-pixel pen, whatever the transparency settings are.
        If OptionDrawPaperStyle Then
            TrasparencyLevel = 150
            myPen.Width = 2
        End If

        'Slurry Trench
        If MyG.ReverseY Then
            ' Screen Y grows downward, so ytop (from the wall top) lies above ybot (from the toe
            ' at Top − L). For example, Ymax 10, Top 0, L 8, ScaleY 20 and Yo 0 give ytop 200 and
            ' ybot 360.
            ytop = Yo + (MyG.Ymax - MyWW.Top) * ScaleY
            ybot = Yo + (MyG.Ymax - (MyWW.Top - MyWW.L)) * ScaleY
            xlft = Xo + (MyWW.X - MyG.Xmin) * ScaleX
            Bwidth = MyWW.W * ScaleX
            Bheight = MyWW.L * ScaleY
            ' Keeps the trench at least 5 pixels wide so that thin walls stay visible; the height
            ' has no such floor.
            Bwidth = Math.Max(5, Bwidth)
            SlurryBrush.Color = Color.LightGray

            ' Applies the alpha to both the outline pen and the slurry fill and keeps their RGB
            ' values.
            If ShowTransparentB Then
                myPen.Color = Color.FromArgb(TrasparencyLevel, myPen.Color.R, myPen.Color.G, myPen.Color.B)
                SlurryBrush.Color = Color.FromArgb(TrasparencyLevel, SlurryBrush.Color.R, SlurryBrush.Color.G, SlurryBrush.Color.B)
            End If
            ' A second row at X + PileOffset is drawn only for wall type 0 or concrete piles with
            ' UsePileOffset set. XPile is that row's left edge in pixels, and LoopPile makes the
            ' row loop below run two passes instead of one.
            Dim IsPileWall As Boolean = False
            Dim LoopPile As Integer = 0
            Dim XPile As Integer = 0
            Dim PileOffset As Double
            If MyWW.WallType = 0 Or MyWW.WallType = enum_BoundaryElementType.btConcretePile Then
                If MyWW.UsePileOffset Then
                    IsPileWall = True
                    LoopPile = 1
                    XPile = Xo + (MyWW.X + MyWW.PileOffset - MyG.Xmin) * ScaleX
                End If
            End If

            ' The trench is filled only when a stage is given and the wall is active in it.
            If MyN >= 0 Then
                If MyWW.IsActive(MyN) Then
                    If Not EnableOnlyTrench Then
                        g.FillRectangle(SlurryBrush, xlft, ytop, Bwidth, Bheight)
                    Else
                        ' Trench-only mode clears the trench to white, one pixel higher so the top
                        ' edge is covered. It then paints slurry with a grey at alpha 100, so
                        ' where the two level fills below overlap, the band shows darker.
                        g.FillRectangle(Brushes.White, xlft, ytop - 1, Bwidth, Bheight + 1)
                        SlurryBrush.Color = Color.FromArgb(100, 200, 200, 200)

                        Dim SLworkingElevation As Double = MyWW.Top - MyWW.L
                        Dim SLworkingElevationBottom As Double = MyWW.Top

                        Dim IcurveI As Integer
                        ' The range is seeded from the first element that belongs to DSindex
                        ' and stage MyN; with none, no levels are drawn. SLworkingElevation ends
                        ' as the highest slurry level and SLworkingElevationBottom as the lowest.
                        If Not SLcomb Is Nothing Then
                            Dim SLfound As Boolean = False


                            For IcurveI = 0 To SLcomb.GetUpperBound(0)
                                If SLcomb(IcurveI).BelongsToDSandStage(DSindex, MyN) Then
                                    If Not SLfound Then
                                        SLworkingElevation = MyWW.Top - SLcomb(IcurveI).Dslurry
                                        SLworkingElevationBottom = MyWW.Top - SLcomb(IcurveI).Dslurry
                                        SLfound = True
                                    End If
                                    SLworkingElevation = Math.Max(SLworkingElevation, MyWW.Top - SLcomb(IcurveI).Dslurry)
                                    SLworkingElevationBottom = Math.Min(SLworkingElevationBottom, MyWW.Top - SLcomb(IcurveI).Dslurry)
                                End If
                            Next IcurveI


                            If SLfound Then
                            ' Highest slurry level: fills from it down to the toe and marks it on
                            ' the right of the trench. The mark is a water mark, a leader line and
                            ' the elevation rounded to 3 decimals; for example, Top 5 and Dslurry
                            ' 1.2 give El. 3.8.
                            Dim YLevel As Integer = Yo + (MyG.Ymax - SLworkingElevation) * ScaleY
                            Dim YLevelh As Integer = ybot - YLevel
                            g.FillRectangle(SlurryBrush, xlft, YLevel, Bwidth, YLevelh)
                            DrawWaterMark(g, xlft + Bwidth + 15, YLevel, False, 100, Color.OrangeRed)
                            g.DrawLine(Pens.OrangeRed, xlft + Bwidth - 2, YLevel, xlft + Bwidth + 30, YLevel)
                            g.DrawString("El. " & Math.Round(SLworkingElevation, 3) & " " & GeneralInfo.UnitL, MyFont, Brushes.Black, xlft + Bwidth + 33, YLevel - 6)


                            ' Lowest slurry level: this second fill covers only the band from this
                            ' level to the toe, so at alpha 100 that band is painted twice. Its
                            ' mark and label go on the left of the trench.
                            YLevel = Yo + (MyG.Ymax - SLworkingElevationBottom) * ScaleY
                            YLevelh = ybot - YLevel
                            g.FillRectangle(SlurryBrush, xlft, YLevel, Bwidth, YLevelh)
                            DrawWaterMark(g, xlft - 15, YLevel, False, 100, Color.OrangeRed)


                            g.DrawLine(Pens.OrangeRed, xlft - 30, YLevel, xlft + 2, YLevel)
                            Dim TextEl As String = "El. " & Math.Round(SLworkingElevationBottom, 3) & " " & GeneralInfo.UnitL
                            ' The label width is measured so the text ends 33 pixels left of the
                            ' trench. This mirrors the right-hand label, which starts 33 pixels
                            ' right of it.
                            Dim tSize As Integer = g.MeasureString(TextEl, MyFont).Width
                            g.DrawString(TextEl, MyFont, Brushes.Black, xlft - 33 - tSize, YLevel - 6)
                            End If
                        End If

                    End If

                End If
            End If

            ' Only the left, bottom and right edges are drawn, so the top of the trench stays
            ' open. The edges use myPen, so an inactive wall gets the dashed grey outline.
            g.DrawLine(myPen, xlft, ytop, xlft, ybot)
            g.DrawLine(myPen, xlft, ybot, xlft + Bwidth, ybot)
            g.DrawLine(myPen, xlft + Bwidth, ybot, xlft + Bwidth, ytop)


            Dim DrawConcretePanel As Boolean = False
            Dim DrawConcreteCasing As Boolean = False
            Dim DrawHorizReinfBars As Boolean = False

            ' Concrete pile, soil mixing and lysimeter walls get a beam section, or round-cage
            ' bars instead when UseReinforcement is set. Secant piles get rectangular-cage bars,
            ' and slurry walls get the beam section. Sheet piles, braces and any type not listed
            ' get nothing inside the trench.
            Select Case MyWW.WallType

                Case enum_BoundaryElementType.btConcretePile
                    DrawConcretePanel = True
                    If MyWW.UseReinforcement Then

                        DrawConcretePanel = False
                        DrawHorizReinfBars = True
                        DrawConcreteCasing = True
                    End If


                Case enum_BoundaryElementType.btSheetPile

                Case enum_BoundaryElementType.btSoilMixing
                    DrawConcretePanel = True
                    If MyWW.UseReinforcement Then

                        DrawConcretePanel = False
                        DrawHorizReinfBars = True
                        DrawConcreteCasing = True
                    End If

                Case enum_BoundaryElementType.btLysimeter
                    DrawConcretePanel = True
                    If MyWW.UseReinforcement Then

                        DrawConcretePanel = False
                        DrawHorizReinfBars = True
                        DrawConcreteCasing = True
                    End If

                Case enum_BoundaryElementType.btSecantPile
                    DrawHorizReinfBars = True
                    DrawConcreteCasing = False

                Case enum_BoundaryElementType.btSlurryWall
                    DrawConcretePanel = True

                Case enum_BoundaryElementType.btBrace

            End Select

            ' Trench-only mode never draws bars, but a beam section is still drawn when
            ' DrawConcretePanel is set.
            If EnableOnlyTrench Then DrawHorizReinfBars = False

            ' Divisor that turns bar diameters, covers, spacings and beam sizes into the wall's
            ' length units: 12 below SI, otherwise 1 / ConvDX.
            Dim factor As Double = 12
            If MODprojectInfo.GeneralInfo.UnitSystem >= enum_UnitSystem.SI Then
                factor = 1 / GeneralInfo.ConvDX
            End If

            Dim PannelNumber As Integer
            Dim Temp2 As Integer
            Dim NTempDiaphragm As Integer
            Dim LoopItop As Integer
            Dim iRb As Integer
            Dim TopArrayTemp() As Double
            Dim BotArrayTemp() As Double
            ' Top and bottom elevations for each section, one slot per Diaphragm entry; only the
            ' multi-section branches fill them.
            NTempDiaphragm = MyWW.Diaphragm.GetUpperBound(0)
            ReDim TopArrayTemp(NTempDiaphragm)
            ReDim BotArrayTemp(NTempDiaphragm)


            ' Pass 0 draws the main row at X, where PileOffset is still 0. Pass 1 runs only for
            ' pile-offset walls and draws everything again shifted by PileOffset.
            For PannelNumber = 0 To LoopPile
                If PannelNumber = 1 And IsPileWall Then
                    xlft = XPile
                    PileOffset = MyWW.PileOffset
                    ' Bwidth is rebuilt because pass 0's beam drawing overwrote it. The second row
                    ' is filled only for an active stage, but its outline is a full rectangle that
                    ' includes the top edge.
                    Bwidth = MyWW.W * ScaleX
                    Bwidth = Math.Max(5, Bwidth)
                    If MyN >= 0 Then
                        If MyWW.IsActive(MyN) Then
                            ' Uses the same light grey slurry colour as the first row.
                            SlurryBrush.Color = Color.LightGray
                            If ShowTransparentB Then
                                SlurryBrush.Color = Color.FromArgb(TrasparencyLevel, SlurryBrush.Color.R, SlurryBrush.Color.G, SlurryBrush.Color.B)
                            End If
                            g.FillRectangle(SlurryBrush, XPile, ytop, Bwidth, Bheight)
                        End If
                    End If
                    g.DrawRectangle(myPen, XPile, ytop, Bwidth, Bheight)
                End If
                ' For an inactive stage nothing inside the trench is drawn; a negative MyN skips
                ' this check.
                If MyN >= 0 Then
                    If Not MyWW.IsActive(MyN) Then Continue For
                End If

                If DrawHorizReinfBars Then

                    If Not DrawConcreteCasing Then

                        ' Rectangular cage. With multiple slabs and more than one Diaphragm entry,
                        ' the wall is cut into sections stacked from the top: each starts where
                        ' the previous one ended, none goes below the toe, and the last always
                        ' ends at the toe. For example, Top 0, L 10 and Lslabsection {4, 4, 4}
                        ' give 0..−4, −4..−8 and −8..−10, while {6, 6, 6} give 0..−6, −6..−10 and
                        ' an empty −10..−10.
                        If MyWW.UseMultipleSlabs And MyWW.Diaphragm.GetUpperBound(0) > 0 Then
                            TopArrayTemp(0) = MyWW.Top
                            BotArrayTemp(0) = TopArrayTemp(0) - MyWW.Lslabsection(0)
                            BotArrayTemp(0) = Math.Max(BotArrayTemp(0), MyWW.Top - MyWW.L)
                            For Item = 1 To NTempDiaphragm
                                TopArrayTemp(Item) = BotArrayTemp(Item - 1)
                                BotArrayTemp(Item) = TopArrayTemp(Item) - MyWW.Lslabsection(Item)
                                BotArrayTemp(Item) = Math.Max(BotArrayTemp(Item), MyWW.Top - MyWW.L)
                                If Item = NTempDiaphragm Then BotArrayTemp(Item) = MyWW.Top - MyWW.L
                            Next

                            For LoopItop = 0 To NTempDiaphragm
                                ' Empty sections, such as those clamped at the toe, draw nothing,
                                ' but the pen colour step below still runs for them.
                                If BotArrayTemp(LoopItop) <> TopArrayTemp(LoopItop) Then
                                    'Rebar materials
                                    For iRb = 0 To MyWW.Diaphragm(LoopItop).RTop.GetUpperBound(0)
                                        ' Each RTop layer is drawn on the left face from section
                                        ' bottom to top, and each RBot layer on the right face
                                        ' from top to bottom. The two faces receive the cover
                                        ' arguments with opposite signs.
                                        Draw_Reinforcement(g, MyG, MyWW.Diaphragm(LoopItop).RTop(iRb), MyWW.X + PileOffset, MyWW.X + PileOffset, BotArrayTemp(LoopItop), TopArrayTemp(LoopItop), MyWW.Diaphragm(LoopItop).Ctop(iRb), -MyWW.Diaphragm(LoopItop).Ctop(0), MyWW.Diaphragm(LoopItop).Ctop(0), Xo, Yo, MODprojectInfo.GeneralInfo.UnitSystem, MODprojectInfo.GeneralInfo)
                                    Next

                                    For iRb = 0 To MyWW.Diaphragm(LoopItop).RBot.GetUpperBound(0) 'Bottom
                                        Draw_Reinforcement(g, MyG, MyWW.Diaphragm(LoopItop).RBot(iRb), MyWW.X + PileOffset + MyWW.W, MyWW.X + PileOffset + MyWW.W, TopArrayTemp(LoopItop), BotArrayTemp(LoopItop), MyWW.Diaphragm(LoopItop).Cbot(iRb), MyWW.Diaphragm(LoopItop).Ctop(0), -MyWW.Diaphragm(LoopItop).Ctop(0), Xo, Yo, MODprojectInfo.GeneralInfo.UnitSystem, MODprojectInfo.GeneralInfo)
                                    Next

                                    ' Horizontal bars need a bar area and both spacings above
                                    ' zero. They run between the inner cage edges: the left face
                                    ' plus (Ctop(0) − RTop(0).D) / factor, and the right face
                                    ' minus (Cbot(0) − RBot(0).D) / factor.
                                    If MyWW.Diaphragm(LoopItop).Rv.Ast > 0 And MyWW.Diaphragm(LoopItop).Sv > 0 And MyWW.Diaphragm(LoopItop).Sh > 0 Then
                                        xcenter = MyWW.X + PileOffset + (MyWW.Diaphragm(LoopItop).Ctop(0) - MyWW.Diaphragm(LoopItop).RTop(0).D) / factor
                                        xRightD = MyWW.X + PileOffset + MyWW.W - (MyWW.Diaphragm(LoopItop).Cbot(0) - MyWW.Diaphragm(LoopItop).RBot(0).D) / factor
                                        xlft = Xo + (xcenter - MyG.Xmin) * ScaleX
                                        xrgt = Xo + (xRightD - MyG.Xmin) * ScaleX

                                        ' Bar thickness in pixels; for example, D 0.75, ScaleY 40
                                        ' and factor 12 give 2.5 pixels. Below half a pixel no
                                        ' bars are drawn; otherwise the pen is at least 1 pixel
                                        ' wide.
                                        BarWidth = MyWW.Diaphragm(LoopItop).Rv.D * ScaleY / factor
                                        If BarWidth >= 0.5 Then
                                            myPen.Width = Math.Max(BarWidth, 1)
                                            ' Draws one line per spacing of Sv / factor from the
                                            ' section top downward, stopping once past the section
                                            ' bottom.
                                            For yloop = TopArrayTemp(LoopItop) To BotArrayTemp(LoopItop) Step -MyWW.Diaphragm(LoopItop).Sv / factor
                                                ybot = Yo + (MyG.Ymax - yloop) * ScaleY
                                                g.DrawLine(myPen, xlft, ybot, xrgt, ybot)
                                            Next
                                        End If
                                    End If
                                End If
                                ' Greys the pen by 25 per section for the next one, keeping alpha.
                                ' Section 0 uses the original pen colour, section 1 grey 25 and
                                ' section 2 grey 50; from section 10 on the value is capped at
                                ' 255.
                                Temp2 = (LoopItop + 1) * 25
                                Temp2 = Math.Min(Temp2, 255)
                                myPen.Color = Color.FromArgb(myPen.Color.A, Temp2, Temp2, Temp2)
                            Next
                        Else
                            ' Single section: the same face bars over the full height, from Top −
                            ' L to Top, taken from Diaphragm(0) only.
                            For iRb = 0 To MyWW.Diaphragm(0).RTop.GetUpperBound(0)
                                Draw_Reinforcement(g, MyG, MyWW.Diaphragm(0).RTop(iRb), MyWW.X + PileOffset, MyWW.X + PileOffset, MyWW.Top - MyWW.L, MyWW.Top, MyWW.Diaphragm(0).Ctop(iRb), -MyWW.Diaphragm(0).Ctop(iRb), MyWW.Diaphragm(0).Ctop(0), Xo, Yo, MODprojectInfo.GeneralInfo.UnitSystem, MODprojectInfo.GeneralInfo)
                            Next

                            For iRb = 0 To MyWW.Diaphragm(0).RBot.GetUpperBound(0) 'Bottom
                                Draw_Reinforcement(g, MyG, MyWW.Diaphragm(0).RBot(iRb), MyWW.X + PileOffset + MyWW.W, MyWW.X + PileOffset + MyWW.W, MyWW.Top, MyWW.Top - MyWW.L, MyWW.Diaphragm(0).Cbot(iRb), MyWW.Diaphragm(0).Ctop(0), -MyWW.Diaphragm(0).Ctop(0), Xo, Yo, MODprojectInfo.GeneralInfo.UnitSystem, MODprojectInfo.GeneralInfo)
                            Next

                            If MyWW.Diaphragm(0).Rv.Ast > 0 And MyWW.Diaphragm(0).Sv > 0 And MyWW.Diaphragm(0).Sh > 0 Then 'So Ast >0 e' l'azzero per disattivare
                                xcenter = MyWW.X + PileOffset + (MyWW.Diaphragm(0).Ctop(0) - MyWW.Diaphragm(0).RTop(0).D) / factor
                                xRightD = MyWW.X + PileOffset + MyWW.W - (MyWW.Diaphragm(0).Cbot(0) - MyWW.Diaphragm(0).RBot(0).D) / factor
                                xlft = Xo + (xcenter - MyG.Xmin) * ScaleX
                                xrgt = Xo + (xRightD - MyG.Xmin) * ScaleX

                                BarWidth = MyWW.Diaphragm(0).Rv.D * ScaleY / factor
                                If BarWidth >= 0.5 Then
                                    myPen.Width = Math.Max(BarWidth, 1)
                                    ' Lines start half a spacing below the top. For example, Top
                                    ' 0, Sv / factor 0.5 and L 2 put lines at −0.25, −0.75, −1.25
                                    ' and −1.75.
                                    For yloop = (MyWW.Top - 0.5 * MyWW.Diaphragm(0).Sv / factor) To (MyWW.Top - MyWW.L) Step -MyWW.Diaphragm(0).Sv / factor
                                        ybot = Yo + (MyG.Ymax - yloop) * ScaleY
                                        g.DrawLine(myPen, xlft, ybot, xrgt, ybot)
                                    Next
                                End If
                            End If
                        End If


                    Else

                        ' Round cage with casing: the sections are split the same way as in the
                        ' rectangular branch.
                        If MyWW.UseMultipleSlabs And MyWW.Diaphragm.GetUpperBound(0) > 0 Then
                            NTempDiaphragm = MyWW.Diaphragm.GetUpperBound(0)
                            TopArrayTemp(0) = MyWW.Top
                            BotArrayTemp(0) = TopArrayTemp(0) - MyWW.Lslabsection(0)
                            BotArrayTemp(0) = Math.Max(BotArrayTemp(0), MyWW.Top - MyWW.L)
                            ' As in the rectangular case, the last section is forced to the wall
                            ' bottom.
                            For Item = 1 To NTempDiaphragm
                                TopArrayTemp(Item) = BotArrayTemp(Item - 1)
                                BotArrayTemp(Item) = TopArrayTemp(Item) - MyWW.Lslabsection(Item)
                                BotArrayTemp(Item) = Math.Max(BotArrayTemp(Item), MyWW.Top - MyWW.L)
                                If Item = NTempDiaphragm Then BotArrayTemp(Item) = MyWW.Top - MyWW.L
                            Next

                            For LoopItop = 0 To NTempDiaphragm
                                If BotArrayTemp(LoopItop) <> TopArrayTemp(LoopItop) Then

                                    ' Only the first layer, RTop(0), and its cover, Ctop(0), are
                                    ' used, and they are drawn on both faces of each section.
                                    Draw_Reinforcement(g, MyG, MyWW.Diaphragm(LoopItop).RTop(0), MyWW.X + PileOffset, MyWW.X + PileOffset, BotArrayTemp(LoopItop), TopArrayTemp(LoopItop), MyWW.Diaphragm(LoopItop).Ctop(0), -MyWW.Diaphragm(LoopItop).Ctop(0), MyWW.Diaphragm(LoopItop).Ctop(0), Xo, Yo, MODprojectInfo.GeneralInfo.UnitSystem, MODprojectInfo.GeneralInfo)
                                    Draw_Reinforcement(g, MyG, MyWW.Diaphragm(LoopItop).RTop(0), MyWW.X + PileOffset + MyWW.W, MyWW.X + PileOffset + MyWW.W, TopArrayTemp(LoopItop), BotArrayTemp(LoopItop), MyWW.Diaphragm(LoopItop).Ctop(0), MyWW.Diaphragm(LoopItop).Ctop(0), -MyWW.Diaphragm(LoopItop).Ctop(0), Xo, Yo, MODprojectInfo.GeneralInfo.UnitSystem, MODprojectInfo.GeneralInfo)

                                    ' Inner cage bars in elevation: NRtop(0) bars spaced 2π /
                                    ' NRtop(0) round a circle of radius W/2 − Ctop(0)/factor,
                                    ' projected to x = centre − r·cos(angle). The loop starts one
                                    ' step past angle 0 and stops one step before π, leaving those
                                    ' positions to the face bars. For example, NRtop(0) 8 gives a
                                    ' step of π/4, and the bar at π/2 falls on the wall centre.
                                    AngleStep = Math.PI * 2 / MyWW.Diaphragm(LoopItop).NRtop(0)
                                    CircleCenter = MyWW.X + PileOffset + MyWW.W / 2
                                    CircleRadius = MyWW.W / 2 - MyWW.Diaphragm(LoopItop).Ctop(0) / factor
                                    For xloop = AngleStep To Math.PI - AngleStep Step AngleStep
                                        xcenter = CircleCenter - CircleRadius * Math.Cos(xloop)
                                        Draw_Reinforcement(g, MyG, MyWW.Diaphragm(LoopItop).RTop(0), xcenter, xcenter, BotArrayTemp(LoopItop), TopArrayTemp(LoopItop), MyWW.Diaphragm(LoopItop).Ctop(0), -MyWW.Diaphragm(LoopItop).Ctop(0), MyWW.Diaphragm(LoopItop).Ctop(0), Xo, Yo, MODprojectInfo.GeneralInfo.UnitSystem, MODprojectInfo.GeneralInfo)
                                    Next

                                    ' Hoops are horizontal lines drawn from the section top and
                                    ' need both Sv and Rv.D above zero.
                                    If MyWW.Diaphragm(LoopItop).IsSpiral = False Then
                                        If MyWW.Diaphragm(LoopItop).Sv > 0 And MyWW.Diaphragm(LoopItop).Rv.D > 0 Then 'Trasverse Diagonal
                                            xcenter = MyWW.X + PileOffset + (MyWW.Diaphragm(LoopItop).Ctop(0) - MyWW.Diaphragm(LoopItop).RTop(0).D) / factor
                                            xRightD = MyWW.X + PileOffset + MyWW.W - (MyWW.Diaphragm(LoopItop).Cbot(0) - MyWW.Diaphragm(LoopItop).RBot(0).D) / factor
                                            xlft = Xo + (xcenter - MyG.Xmin) * ScaleX
                                            xrgt = Xo + (xRightD - MyG.Xmin) * ScaleX

                                            BarWidth = MyWW.Diaphragm(LoopItop).Rv.D * ScaleY / factor
                                            If BarWidth >= 0.5 Then
                                                myPen.Width = Math.Max(BarWidth, 1)
                                                For yloop = TopArrayTemp(LoopItop) To BotArrayTemp(LoopItop) Step -MyWW.Diaphragm(LoopItop).Sv / factor

                                                    ybot = Yo + (MyG.Ymax - yloop) * ScaleY
                                                    g.DrawLine(myPen, xlft, ybot, xrgt, ybot)
                                                Next
                                            End If


                                        End If
                                    Else 'Is a spiral
                                        ' In the multi-section spiral case a section with Sv <= 0
                                        ' or a bar under half a pixel draws no spiral, and drawing
                                        ' goes on with the next section of this row.
                                        If MyWW.Diaphragm(LoopItop).Sv <= 0 Then Continue For
                                        BarWidth = MyWW.Diaphragm(LoopItop).Rv.D * ScaleY / factor
                                        If BarWidth < 0.5 Then Continue For
                                        xcenter = MyWW.X + PileOffset + (MyWW.Diaphragm(LoopItop).Ctop(0) - MyWW.Diaphragm(LoopItop).RTop(0).D) / factor
                                        xRightD = MyWW.X + PileOffset + MyWW.W - (MyWW.Diaphragm(LoopItop).Cbot(0) - MyWW.Diaphragm(LoopItop).RBot(0).D) / factor
                                        xlft = Xo + (xcenter - MyG.Xmin) * ScaleX
                                        xrgt = Xo + (xRightD - MyG.Xmin) * ScaleX
                                        dDemiStep = 0.5 * MyWW.Diaphragm(LoopItop).Sv / factor
                                        For yloop = TopArrayTemp(LoopItop) To BotArrayTemp(LoopItop) Step -MyWW.Diaphragm(LoopItop).Sv / factor

                                            ybot = Yo + (MyG.Ymax - yloop) * ScaleY
                                            ' Spiral: each pitch of Sv / factor draws a V from the
                                            ' left edge at yloop to the right edge half a pitch
                                            ' lower and back to the left edge a full pitch lower.
                                            ' For example, pitch 1 starting at elevation 0 gives
                                            ' left 0, right −0.5, left −1. Adding the half or
                                            ' whole pitch to Ymax − yloop moves the point down the
                                            ' screen.
                                            ylfet = Yo + (MyG.Ymax - yloop + dDemiStep) * ScaleY
                                            yrgt = Yo + (MyG.Ymax - yloop + 2 * dDemiStep) * ScaleY

                                            ' The spiral branches never set the pen width, so
                                            ' these lines keep the width left by earlier drawing.
                                            g.DrawLine(myPen, xlft, ybot, xrgt, ylfet)
                                            g.DrawLine(myPen, xrgt, ylfet, xlft, yrgt)

                                        Next
                                    End If
                                End If

                                myPen.Color = Color.FromArgb(myPen.Color.A, myPen.Color.R, myPen.Color.G, myPen.Color.B)
                            Next
                        Else
                            ' Single round section: face bars and inner bars over the full height
                            ' from Diaphragm(0). Here hoops and the spiral also need Rv.Ast above
                            ' zero, and they start half a pitch below the top.
                            Draw_Reinforcement(g, MyG, MyWW.Diaphragm(0).RTop(0), MyWW.X + PileOffset, MyWW.X + PileOffset, MyWW.Top - MyWW.L, MyWW.Top, MyWW.Diaphragm(0).Ctop(0), -MyWW.Diaphragm(0).Ctop(0), MyWW.Diaphragm(0).Ctop(0), Xo, Yo, MODprojectInfo.GeneralInfo.UnitSystem, MODprojectInfo.GeneralInfo)
                            Draw_Reinforcement(g, MyG, MyWW.Diaphragm(0).RTop(0), MyWW.X + PileOffset + MyWW.W, MyWW.X + PileOffset + MyWW.W, MyWW.Top, MyWW.Top - MyWW.L, MyWW.Diaphragm(0).Ctop(0), MyWW.Diaphragm(0).Ctop(0), -MyWW.Diaphragm(0).Ctop(0), Xo, Yo, MODprojectInfo.GeneralInfo.UnitSystem, MODprojectInfo.GeneralInfo)

                            AngleStep = Math.PI * 2 / MyWW.Diaphragm(0).NRtop(0)
                            CircleCenter = MyWW.X + PileOffset + MyWW.W / 2
                            CircleRadius = MyWW.W / 2 - MyWW.Diaphragm(0).Ctop(0) / factor
                            For xloop = AngleStep To Math.PI - AngleStep Step AngleStep
                                xcenter = CircleCenter - CircleRadius * Math.Cos(xloop)
                                Draw_Reinforcement(g, MyG, MyWW.Diaphragm(0).RTop(0), xcenter, xcenter, MyWW.Top - MyWW.L, MyWW.Top, MyWW.Diaphragm(0).Ctop(0), -MyWW.Diaphragm(0).Ctop(0), MyWW.Diaphragm(0).Ctop(0), Xo, Yo, MODprojectInfo.GeneralInfo.UnitSystem, MODprojectInfo.GeneralInfo)
                            Next xloop

                            If MyWW.Diaphragm(0).IsSpiral = False Then
                                If MyWW.Diaphragm(0).Sv > 0 And MyWW.Diaphragm(0).Rv.D > 0 And MyWW.Diaphragm(0).Rv.Ast > 0 Then 'Trasverse Diagonal
                                    xcenter = MyWW.X + PileOffset + (MyWW.Diaphragm(0).Ctop(0) - MyWW.Diaphragm(0).RTop(0).D) / factor
                                    xRightD = MyWW.X + PileOffset + MyWW.W - (MyWW.Diaphragm(0).Cbot(0) - MyWW.Diaphragm(0).RBot(0).D) / factor
                                    xlft = Xo + (xcenter - MyG.Xmin) * ScaleX
                                    xrgt = Xo + (xRightD - MyG.Xmin) * ScaleX

                                    BarWidth = MyWW.Diaphragm(0).Rv.D * ScaleY / factor
                                    If BarWidth >= 0.5 Then
                                        myPen.Width = Math.Max(BarWidth, 1)
                                        For yloop = (MyWW.Top - 0.5 * MyWW.Diaphragm(0).Sv / factor) To (MyWW.Top - MyWW.L) Step -MyWW.Diaphragm(0).Sv / factor

                                            ybot = Yo + (MyG.Ymax - yloop) * ScaleY
                                            g.DrawLine(myPen, xlft, ybot, xrgt, ybot)
                                        Next


                                    End If
                                End If
                            Else 'Is a spiral
                                If MyWW.Diaphragm(0).Sv > 0 And MyWW.Diaphragm(0).Rv.D > 0 And MyWW.Diaphragm(0).Rv.Ast > 0 Then
                                    BarWidth = MyWW.Diaphragm(0).Rv.D * ScaleY / factor
                                    If BarWidth >= 0.5 Then
                                        xcenter = MyWW.X + PileOffset + (MyWW.Diaphragm(0).Ctop(0) - MyWW.Diaphragm(0).RTop(0).D) / factor
                                        xRightD = MyWW.X + PileOffset + MyWW.W - (MyWW.Diaphragm(0).Cbot(0) - MyWW.Diaphragm(0).RBot(0).D) / factor
                                        xlft = Xo + (xcenter - MyG.Xmin) * ScaleX
                                        xrgt = Xo + (xRightD - MyG.Xmin) * ScaleX
                                        dDemiStep = 0.5 * MyWW.Diaphragm(0).Sv / factor
                                        For yloop = (MyWW.Top - 0.5 * MyWW.Diaphragm(0).Sv / factor) To (MyWW.Top - MyWW.L) Step -MyWW.Diaphragm(0).Sv / factor

                                            ybot = Yo + (MyG.Ymax - yloop) * ScaleY
                                            ylfet = Yo + (MyG.Ymax - yloop + dDemiStep) * ScaleY
                                            yrgt = Yo + (MyG.Ymax - yloop + 2 * dDemiStep) * ScaleY
                                            g.DrawLine(myPen, xlft, ybot, xrgt, ylfet)
                                            g.DrawLine(myPen, xrgt, ylfet, xlft, yrgt)

                                        Next
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

                ' Only panel types reach the beam section; reinforcement types move on to the next
                ' row here.
                If Not DrawConcretePanel Then Continue For


                ' The outer rectangle has depth Beam.D, is centred on the wall and is filled
                ' crimson over the full wall height when wider than 2 pixels. The inner one starts
                ' Beam.tf inside its left edge, is D − 2·tf wide and is chocolate. For example, D
                ' 12, tf 1, factor 12 and ScaleX 60 give an outer width of 60 pixels from centre −
                ' 0.5 and an inner width of 50 pixels from centre − 5/12.
                xcenter = MyWW.X + PileOffset + MyWW.W / 2
                xLeftD = xcenter - MyWW.Beam.D / 2 / factor
                xRightD = xcenter - (MyWW.Beam.D / 2 - MyWW.Beam.tf) / factor


                Bwidth = MyWW.Beam.D * ScaleX / factor
                xlft = Xo + (xLeftD - MyG.Xmin) * ScaleX
                SlurryBrush.Color = Color.Crimson

                If ShowTransparentB Then
                    SlurryBrush.Color = Color.FromArgb(TrasparencyLevel, SlurryBrush.Color.R, SlurryBrush.Color.G, SlurryBrush.Color.B)
                End If
                If Bwidth > 2 Then
                    g.FillRectangle(SlurryBrush, xlft, ytop, Bwidth, Bheight)
                End If
                xrgt = Xo + (xRightD - MyG.Xmin) * ScaleX
                Bwidth = (MyWW.Beam.D - 2 * MyWW.Beam.tf) * ScaleX / factor
                ' The inner fill needs its left edge right of the outer one and a width over 2
                ' pixels.
                If xrgt > xlft And Bwidth > 2 Then
                    SlurryBrush.Color = Color.Chocolate
                    If ShowTransparentB Then
                        SlurryBrush.Color = Color.FromArgb(TrasparencyLevel, SlurryBrush.Color.R, SlurryBrush.Color.G, SlurryBrush.Color.B)
                    End If
                    g.FillRectangle(SlurryBrush, xrgt, ytop, Bwidth, Bheight)
                End If
            Next PannelNumber
        End If
        ' Only the pen and brushes created here are disposed; the stock Brushes.White and
        ' Pens.OrangeRed are shared and left alone.
        myPen.Dispose()
        SlurryBrush.Dispose()
        SysBrush.Dispose()
    End Sub

End Module
