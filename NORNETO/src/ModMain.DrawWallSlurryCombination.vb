' Draws one wall of a slurry-combination section in the axis-up view. It draws an open outline, an
' optional second pile at the pile offset, and then either longitudinal bars with stirrups or
' spirals, or a steel beam inside the wall. Model coordinates become pixels through MyG's scales,
' the Xo/Yo origin and Xmin/Ymax, and nothing is drawn unless MyG.ReverseY is set. In trench-only
' mode the wall is shown as a slurry-filled trench, with groundwater, ground surface and slurry
' marks read from the design section that SL points at. One pen and one brush are created at the
' start, recolored and resized as the steps go on, and disposed at the end.
Imports System.Drawing.Drawing2D

Partial Module ModMain

    ''' <summary>
    ''' MyN is the stage index. A negative value skips every per-stage check, so the outline, bars
    ''' and beam are drawn with no fill and no water marks. DSindex is used only to ask SL whether
    ''' it belongs to that design section and stage; the labels read DesignSections through
    ''' SL.DSindex instead.
    ''' </summary>
    Public Sub DrawMyWall_Slcomb(ByRef g As Graphics, ByRef MyWW As Wall, ByRef MyG As GraphSetting, _
                                  ByVal Xo As Double, ByVal Yo As Double, _
                                  ByRef ShowTransparentB As Boolean, _
                                  ByRef TranLevel1 As Integer, ByRef MyFont As Font, ByRef MyN As Integer, ByRef DSindex As Integer, ByRef SL As SlurryCombination)
        ' h is reused three times: as the last surface point index, as the pixel height of the
        ' slurry fill, and as the slab-section loop index. Its value does not carry over between
        ' those steps.
        Dim j, l, h As Integer
        Dim DressB As Boolean
        Dim Xp, Xp1, Xp2 As Double
        Dim wD As Integer
        Dim MyPen1 As New Pen(Color.Black)
        MyPen1.Width = 1.0F
        Dim sx, sy, sxp, syp, sxb, syb As Integer
        Dim sxm, sym, syw, symid As Integer
        Dim MyBrush As New SolidBrush(Color.Black)
        Dim MyBrush3 As New SolidBrush(Color.Black)
        Dim scaleX As Double = MyG.ScaleX
        Dim scaleY As Double = MyG.ScaleY
        ' With Resume Next, any failing statement is skipped and drawing carries on with the next
        ' one. For example, an index past the end of DesignSections, Water or SurfaceL loses only
        ' that label or mark, not the rest of the wall.
        On Error Resume Next
        If MyN >= 0 Then
            ' A wall that is inactive at this stage gets a dark gray dashed outline, and the old
            ' pen is disposed before it is replaced. The same check later skips the fill, the bars
            ' and the beam, leaving only the outline.
            If MyWW.IsActive(MyN) = False Then ''''''''''''''''''''''''''''''''''' not active wall '''''''''''''''''''''''''''''''''''''
                MyPen1.Dispose()
                MyPen1 = New Pen(Color.DarkGray, 1.0F)
                MyPen1.DashStyle = Drawing2D.DashStyle.Dash
            End If
        End If
        ' The alpha for transparent drawing is the larger of the global minimum and TranLevel1.
        ' Paper style overrides it to 150 and thickens the pen to 2.
        Dim ShowTransparentWalls As Double = Math.Max(ShowTransparentMinWalls, TranLevel1)
        If OptionDrawPaperStyle = True Then
            ShowTransparentWalls = 150
            MyPen1.Width = 2.0F
        End If

        ''''''''''''''''''''''''''''''''''''''''''''''
        '          WALL SECTION  '''''''''''''''''''''

        If MyG.ReverseY = True Then ''''''''' axis up
            '---------------- outline wall
            sy = CInt(Yo + (MyG.Ymax - MyWW.Top) * scaleY)
            ' syb is the pixel row of the wall bottom (Top - L). With Yo 50, Ymax 0, Top 0, L 10
            ' and scaleY 20, sy is 50, syb is 250 and the height syp is 200.
            syb = CInt(Yo + (MyG.Ymax - (MyWW.Top - MyWW.L)) * scaleY)
            sxp = CInt(Xo + (MyWW.X - MyG.Xmin) * scaleX)
            sxm = CInt(MyWW.W * scaleX)
            syp = CInt(MyWW.L * scaleY)
            ' The wall is kept at least 5 pixels wide on screen so thin walls stay visible; the
            ' height syp is not clamped.
            sxm = Math.Max(5, sxm)
            MyBrush.Color = Color.LightGray
            If ShowTransparentB = True Then
                ' Only the alpha changes and the RGB stays, so an inactive dashed gray pen becomes
                ' transparent gray.
                MyPen1.Color = Color.FromArgb(CInt(ShowTransparentWalls), CInt(MyPen1.Color.R), CInt(MyPen1.Color.G), CInt(MyPen1.Color.B))
                MyBrush.Color = Color.FromArgb(CInt(ShowTransparentWalls), CInt(MyBrush.Color.R), CInt(MyBrush.Color.G), CInt(MyBrush.Color.B))
            End If

            ' Only CIP and soldier pile walls that use a pile offset get a second pass (wD 1). sx
            ' is the left pixel of that offset pile, and DressB tells the loop below to draw it.
            If MyWW.WallType = ModWall.eWallType.CIP Or MyWW.WallType = ModWall.eWallType.SoldierPile Then
                If MyWW.UsePileOffset = True Then
                    DressB = True
                    wD = 1
                    sx = CInt(Xo + (MyWW.X + MyWW.PileOffset - MyG.Xmin) * scaleX)
                End If
            End If

            ''''''''''''''''''''''''''''' water
            If MyN >= 0 Then
                If MyWW.IsActive(MyN) Then
                    If Not EnableOnlyTrench Then
                        ' Outside trench-only mode the active wall is simply filled light gray,
                        ' made transparent above if requested.
                        g.FillRectangle(MyBrush, sxp, sy, sxm, syp)
                    Else
                        ' clear the water in slurry phase for better view
                        g.FillRectangle(Brushes.White, sxp, sy - 1, sxm, syp + 1)
                        ' After the white clear, which starts one pixel higher to erase the top
                        ' edge, the slurry uses a semi-transparent gray at alpha 100.
                        MyBrush.Color = Color.FromArgb(100, 200, 200, 200)
                        Dim TopWater As Double = MyWW.Top - MyWW.L
                        Dim BotWater As Double = MyWW.Top
                        ' Every water mark and label needs SL; without it the trench is left
                        ' white.
                        If SL IsNot Nothing Then
                            j = 0
                            TopWater = MyWW.Top - SL.Dslurry
                            ' Both levels are set to the slurry surface, Top minus Dslurry; with
                            ' Top 0 and Dslurry 1.5 that is -1.5.
                            BotWater = MyWW.Top - SL.Dslurry
                            If SL.BelongsToDSandStage(DSindex, MyN) Then
                                TopWater = Math.Max(TopWater, MyWW.Top - SL.Dslurry)
                                BotWater = Math.Min(BotWater, MyWW.Top - SL.Dslurry)
                            End If

                            ' The groundwater label uses the first water table of SL's design
                            ' section at stage MyN. It is right-aligned 3 pixels left of the wall
                            ' and placed 25 pixels below the water line.
                            Dim Lbl As String = "GWT. " & Math.Round(DesignSections(SL.DSindex).Water(0).Z(MyN), 3) & " " & MODprojectInfo.GeneralInfo.UnitL
                            Dim Datasize As Integer = CInt(g.MeasureString(Lbl, MyFont).Width)
                            syw = CInt(Yo + (MyG.Ymax - DesignSections(SL.DSindex).Water(0).Z(MyN)) * scaleY)
                            g.DrawString(Lbl, MyFont, Brushes.Black, CSng(sxp - 3 - Datasize), CSng(syw + 25))
                            Dim P3 As New Pen(Color.Brown, 3)
                            ' h is the last index of the stage's surface polyline. Its Y is marked
                            ' as the ground elevation with 3-pixel brown ticks reaching 30 pixels
                            ' out from each side of the wall, and labeled 15 pixels above,
                            ' right-aligned to the wall's left edge.
                            h = DesignSections(SL.DSindex).Stages(MyN).SurfaceL.GetUpperBound(0)
                            syw = CInt(Yo + (MyG.Ymax - DesignSections(SL.DSindex).Stages(MyN).SurfaceL(h).Y) * scaleY)
                            Lbl = "El. " & Math.Round(DesignSections(SL.DSindex).Stages(MyN).SurfaceL(h).Y, 3) & " " & MODprojectInfo.GeneralInfo.UnitL
                            Datasize = CInt(g.MeasureString(Lbl, MyFont).Width)
                            g.DrawLine(P3, sxp, syw, sxp - 30, syw)
                            g.DrawLine(P3, sxp + sxm, syw, sxp + sxm + 30, syw)
                            P3.Dispose()
                            g.DrawString(Lbl, MyFont, Brushes.Black, CSng(sxp - Datasize), CSng(syw - 15))
                            ' syw now becomes the pixel row of the slurry surface.
                            syw = CInt(Yo + (MyG.Ymax - TopWater) * scaleY)
                            ' The fill runs from the slurry surface down to the wall bottom syb;
                            ' with syw 80 and syb 250 the slurry band is 170 pixels tall.
                            h = syb - syw

                            g.FillRectangle(MyBrush, sxp, syw, sxm, h)
                            ' The slurry symbol sits at the trench center, with an orange-red line
                            ' inset 2 pixels from each wall side and the elevation centered 30
                            ' pixels above it.
                            MODwater.DrawWaterMark(g, CInt(sxp + sxm / 2), syw, False, 100, Color.OrangeRed)
                            g.DrawLine(Pens.OrangeRed, sxp + 2, syw, sxp + sxm - 2, syw)
                            Lbl = Math.Round(TopWater, 3) & " " & MODprojectInfo.GeneralInfo.UnitL
                            Datasize = CInt(g.MeasureString(Lbl, MyFont).Width)
                            g.DrawString(Lbl, MyFont, Brushes.Black, CSng(sxp + sxm / 2 - 0.5 * Datasize), CSng(syw - 30))
                            ' The groundwater mark is drawn outside the wall: a blue symbol 15
                            ' pixels left of it and a line from 2 to 30 pixels left of the left
                            ' edge.
                            syw = CInt(Yo + (MyG.Ymax - DesignSections(SL.DSindex).Water(0).Z(MyN)) * scaleY)
                            MODwater.DrawWaterMark(g, CInt(sxp - 15), syw, False, 100, Color.Blue)
                            g.DrawLine(Pens.Blue, sxp - 2, syw, sxp - 30, syw)
                        End If
                    End If

                End If
            End If
            ' Only the left, bottom and right sides are drawn; the top edge stays open.
            g.DrawLine(MyPen1, sxp, sy, sxp, syb)
            g.DrawLine(MyPen1, sxp, syb, sxp + sxm, syb)
            g.DrawLine(MyPen1, sxp + sxm, syb, sxp + sxm, sy)
            ''''''''''''''''''''''''''''''''''''''''
            ''   Ctop and Cbot are the concrete cover measured from the wall section surface

            Dim ReinforcedB, BeamsB, iReverseCoverB As Boolean
            BeamsB = False
            ReinforcedB = False
            iReverseCoverB = False
            ' CIP, slurry and soldier pile walls show a beam unless reinforcement is on, in which
            ' case they use the nonsymmetric (C-shape) bar layout. Generic walls always use the
            ' symmetric bar layout, retaining panels only show the beam, and diaphragm and
            ' soldier-like walls show neither.
            Select Case MyWW.WallType
                Case ModWall.eWallType.CIP
                    BeamsB = True
                    If MyWW.UseReinforcement = True Then BeamsB = False : ReinforcedB = True : iReverseCoverB = True
                Case ModWall.eWallType.diaphragm
                Case ModWall.eWallType.SlurryWall
                    BeamsB = True
                    If MyWW.UseReinforcement = True Then BeamsB = False : ReinforcedB = True : iReverseCoverB = True
                Case ModWall.eWallType.SoldierPile
                    BeamsB = True
                    If MyWW.UseReinforcement = True Then BeamsB = False : ReinforcedB = True : iReverseCoverB = True
                Case ModWall.eWallType.GenericType
                    ReinforcedB = True
                    iReverseCoverB = False
                Case ModWall.eWallType.RetainingPannel
                    BeamsB = True
                Case ModWall.eWallType.SoldierlikeSW
            End Select
            ' Trench-only mode hides the bars but still draws a beam when BeamsB is set.
            If EnableOnlyTrench Then ReinforcedB = False
            ' Covers, bar diameters, spacings and beam sizes are divided by UnitConv to get wall
            ' coordinate units. With the default 12, a cover of 3 becomes 0.25 and a spacing of 12
            ' becomes 1.
            Dim UnitConv As Double = 12
            If MODprojectInfo.GeneralInfo.UnitSystem >= 2 Then UnitConv = 1.0 / MODprojectInfo.GeneralInfo.ConvDX
            ' Top1 and Bottom1 hold the top and bottom elevation of each slab section, one slot
            ' per Diaphragm entry.
            Dim Ylast As Integer = MyWW.Diaphragm.GetUpperBound(0)
            Dim Top1(Ylast) As Double
            Dim Bottom1(Ylast) As Double
            ' The bar and beam steps change the width, brush color and pen width, so these are
            ' saved and the second pass restores them before drawing the offset pile. Pen color is
            ' not saved and keeps whatever gray the section loop left.
            Dim WallSxm As Integer = sxm
            Dim WallBrushColor As Color = MyBrush.Color
            Dim WallPenWidth As Single = MyPen1.Width
            ' wD is 0 unless the pile offset is used, so normally there is one pass. Xp is 0 on
            ' the first pass and PileOffset on the second, which shifts all bars and the beam onto
            ' the offset pile.
            For l = 0 To wD   '' draw both wall side
                If l = 1 And DressB = True Then
                    sxm = WallSxm : MyBrush.Color = WallBrushColor : MyPen1.Width = WallPenWidth
                    sxp = sx
                    Xp = MyWW.PileOffset
                    If MyN >= 0 Then
                        If MyWW.IsActive(MyN) Then
                            g.FillRectangle(MyBrush, sx, sy, sxm, syp)
                        End If
                    End If
                    ' The offset pile is filled only when active, but its outline is always drawn
                    ' before the inactive check skips the rest of the pass.
                    g.DrawRectangle(MyPen1, sx, sy, sxm, syp)
                End If

                If MyN >= 0 Then
                    If MyWW.IsActive(MyN) = False Then Continue For
                End If

                Dim RebarX, RebarY, RebarY1, Rd, Rcover1 As Double
                Dim iColor As Integer

                If ReinforcedB Then
                    If Not iReverseCoverB Then
                        ' Sections are split only when enabled and there is more than one
                        ' Diaphragm entry; otherwise Diaphragm(0) covers the whole wall.
                        If MyWW.UseMultipleSlabs = True And MyWW.Diaphragm.GetUpperBound(0) > 0 Then
                            ' Each section starts at the previous bottom and runs Lslabsection
                            ' down, clamped to the wall bottom, and the last one is forced to end
                            ' at the wall bottom. With Top 0, L 10 and lengths 4, 8, 3, section 0
                            ' is 0 to -4, section 1 is -4 to -10 after clamping, and section 2 is
                            ' -10 to -10 and is skipped as empty.
                            Top1(0) = MyWW.Top
                            Bottom1(0) = Top1(0) - MyWW.Lslabsection(0)
                            Bottom1(0) = Math.Max(Bottom1(0), MyWW.Top - MyWW.L)
                            Dim m As Integer
                            For m = 1 To Ylast
                                Top1(m) = Bottom1(m - 1)
                                Bottom1(m) = Top1(m) - MyWW.Lslabsection(m)
                                Bottom1(m) = Math.Max(Bottom1(m), MyWW.Top - MyWW.L)
                                If m = Ylast Then Bottom1(m) = MyWW.Top - MyWW.L
                            Next
                            For h = 0 To Ylast
                                If Bottom1(h) <> Top1(h) Then 'otherwise nothing to draw

                                    ' Left-face bars run bottom to top at X+Xp, and right-face
                                    ' bars run top to bottom at X+Xp+W. The two calls pass the
                                    ' section's first top cover with opposite signs, so each
                                    ' mirrors the other.
                                    For j = 0 To MyWW.Diaphragm(h).RTop.GetUpperBound(0)
                                        Draw_Reinforcement(g, MyG, MyWW.Diaphragm(h).RTop(j), MyWW.X + Xp, MyWW.X + Xp, Bottom1(h), Top1(h), MyWW.Diaphragm(h).Ctop(j), -MyWW.Diaphragm(h).Ctop(0), MyWW.Diaphragm(h).Ctop(0), CInt(Xo), CInt(Yo), MODprojectInfo.GeneralInfo.UnitSystem, MODprojectInfo.GeneralInfo)
                                    Next j
                                    For j = 0 To MyWW.Diaphragm(h).RBot.GetUpperBound(0)
                                        Draw_Reinforcement(g, MyG, MyWW.Diaphragm(h).RBot(j), MyWW.X + Xp + MyWW.W, MyWW.X + Xp + MyWW.W, Top1(h), Bottom1(h), MyWW.Diaphragm(h).Cbot(j), MyWW.Diaphragm(h).Ctop(0), -MyWW.Diaphragm(h).Ctop(0), CInt(Xo), CInt(Yo), MODprojectInfo.GeneralInfo.UnitSystem, MODprojectInfo.GeneralInfo)
                                    Next j
                                    'shear stirrups
                                    If MyWW.Diaphragm(h).Rv.Ast > 0.0 And MyWW.Diaphragm(h).Sv > 0.0 And MyWW.Diaphragm(h).Sh > 0.0 Then
                                        ' The stirrup ends sit inside each face by that face's
                                        ' cover minus its first longitudinal bar diameter,
                                        ' converted with UnitConv.
                                        Xp1 = MyWW.X + Xp + (MyWW.Diaphragm(h).Ctop(0) - MyWW.Diaphragm(h).RTop(0).D) / UnitConv
                                        Xp2 = MyWW.X + Xp + MyWW.W - (MyWW.Diaphragm(h).Cbot(0) - MyWW.Diaphragm(h).RBot(0).D) / UnitConv
                                        sxp = CInt(Xo + (Xp1 - MyG.Xmin) * scaleX)
                                        sxb = CInt(Xo + (Xp2 - MyG.Xmin) * scaleX)
                                        ' Rd first holds the stirrup diameter in pixels. Below
                                        ' half a pixel no stirrups are drawn; otherwise the pen is
                                        ' made at least 1 pixel wide.
                                        Rd = MyWW.Diaphragm(h).Rv.D * scaleY / UnitConv
                                        If Rd >= 0.5 Then
                                            MyPen1.Width = CSng(Math.Max(Rd, 1))
                                            RebarY1 = Top1(h)
                                            Rcover1 = Bottom1(h)
                                            ' Rd is then reused as a negative step, so stirrups go
                                            ' from the section top down to its bottom. With Sv 12,
                                            ' UnitConv 12 and a section from 0 to -4, lines are
                                            ' drawn at 0, -1, -2, -3 and -4.
                                            Rd = -MyWW.Diaphragm(h).Sv / UnitConv
                                            For RebarY = RebarY1 To Rcover1 Step Rd
                                                syb = CInt(Yo + (MyG.Ymax - RebarY) * scaleY)
                                                g.DrawLine(MyPen1, sxp, syb, sxb, syb)
                                            Next
                                        End If
                                    End If
                                End If

                                ' After each section the pen turns to gray level (h+1)*25, capped
                                ' at 255 and keeping its alpha, so the next section's stirrups are
                                ' lighter: 25 after section 0 and 50 after section 1. The stirrup
                                ' pen width also carries on.
                                iColor = (h + 1) * 25
                                iColor = Math.Min(iColor, 255)
                                MyPen1.Color = Color.FromArgb(CInt(MyPen1.Color.A), iColor, iColor, iColor)
                            Next
                        Else
                            ' In the single-section layout the Diaphragm(0) bars span the whole
                            ' wall. Here the left-face call negates each bar's own cover Ctop(j),
                            ' where the multi-section call uses Ctop(0).
                            For j = 0 To MyWW.Diaphragm(0).RTop.GetUpperBound(0)
                                Draw_Reinforcement(g, MyG, MyWW.Diaphragm(0).RTop(j), MyWW.X + Xp, MyWW.X + Xp, MyWW.Top - MyWW.L, MyWW.Top, MyWW.Diaphragm(0).Ctop(j), -MyWW.Diaphragm(0).Ctop(j), MyWW.Diaphragm(0).Ctop(0), CInt(Xo), CInt(Yo), MODprojectInfo.GeneralInfo.UnitSystem, MODprojectInfo.GeneralInfo)
                            Next j


                            For j = 0 To MyWW.Diaphragm(0).RBot.GetUpperBound(0)
                                Draw_Reinforcement(g, MyG, MyWW.Diaphragm(0).RBot(j), MyWW.X + Xp + MyWW.W, MyWW.X + Xp + MyWW.W, MyWW.Top, MyWW.Top - MyWW.L, MyWW.Diaphragm(0).Cbot(j), MyWW.Diaphragm(0).Ctop(0), -MyWW.Diaphragm(0).Ctop(0), CInt(Xo), CInt(Yo), MODprojectInfo.GeneralInfo.UnitSystem, MODprojectInfo.GeneralInfo)
                            Next j

                            'shear stirrups
                            If MyWW.Diaphragm(0).Rv.Ast > 0.0 And MyWW.Diaphragm(0).Sv > 0.0 And MyWW.Diaphragm(0).Sh > 0.0 Then
                                Xp1 = MyWW.X + Xp + (MyWW.Diaphragm(0).Ctop(0) - MyWW.Diaphragm(0).RTop(0).D) / UnitConv
                                Xp2 = MyWW.X + Xp + MyWW.W - (MyWW.Diaphragm(0).Cbot(0) - MyWW.Diaphragm(0).RBot(0).D) / UnitConv
                                sxp = CInt(Xo + (Xp1 - MyG.Xmin) * scaleX)
                                sxb = CInt(Xo + (Xp2 - MyG.Xmin) * scaleX)
                                Rd = MyWW.Diaphragm(0).Rv.D * scaleY / UnitConv
                                If Rd >= 0.5 Then
                                    MyPen1.Width = CSng(Math.Max(Rd, 1))
                                    ' Stirrups start half a spacing below the top. With Sv 12,
                                    ' UnitConv 12 and L 10 they fall at -0.5, -1.5 and so on down
                                    ' to -9.5, ten lines.
                                    RebarY1 = MyWW.Top - 0.5 * MyWW.Diaphragm(0).Sv / UnitConv
                                    Rcover1 = MyWW.Top - MyWW.L
                                    Rd = -MyWW.Diaphragm(0).Sv / UnitConv
                                    For RebarY = RebarY1 To Rcover1 Step Rd
                                        syb = CInt(Yo + (MyG.Ymax - RebarY) * scaleY)
                                        g.DrawLine(MyPen1, sxp, syb, sxb, syb)
                                    Next
                                End If
                            End If
                        End If
                    Else 'special case of nonsymmetric cover for C shape wall
                        ' As in the symmetric branch, the last section is stretched to the
                        ' wall bottom. With lengths 3,3 and L 10 the second section runs to -10.
                        If MyWW.UseMultipleSlabs = True And MyWW.Diaphragm.GetUpperBound(0) > 0 Then
                            ' Ylast is read again here and has the same value as when the arrays
                            ' were sized.
                            Ylast = MyWW.Diaphragm.GetUpperBound(0)
                            Top1(0) = MyWW.Top
                            Bottom1(0) = Top1(0) - MyWW.Lslabsection(0)
                            Bottom1(0) = Math.Max(Bottom1(0), MyWW.Top - MyWW.L)
                            Dim m As Integer
                            For m = 1 To Ylast
                                Top1(m) = Bottom1(m - 1)
                                Bottom1(m) = Top1(m) - MyWW.Lslabsection(m)
                                Bottom1(m) = Math.Max(Bottom1(m), MyWW.Top - MyWW.L)
                                If m = Ylast Then Bottom1(m) = MyWW.Top - MyWW.L
                            Next
                            For h = 0 To Ylast
                                If Bottom1(h) = Top1(h) Then Continue For 'nothing to draw
                                ' Both faces use RTop(0) and Ctop(0); RBot and Cbot are read only
                                ' to place the stirrup ends.
                                Draw_Reinforcement(g, MyG, MyWW.Diaphragm(h).RTop(0), MyWW.X + Xp, MyWW.X + Xp, Bottom1(h), Top1(h), MyWW.Diaphragm(h).Ctop(0), -MyWW.Diaphragm(h).Ctop(0), MyWW.Diaphragm(h).Ctop(0), CInt(Xo), CInt(Yo), MODprojectInfo.GeneralInfo.UnitSystem, MODprojectInfo.GeneralInfo)
                                Draw_Reinforcement(g, MyG, MyWW.Diaphragm(h).RTop(0), MyWW.X + Xp + MyWW.W, MyWW.X + Xp + MyWW.W, Top1(h), Bottom1(h), MyWW.Diaphragm(h).Ctop(0), MyWW.Diaphragm(h).Ctop(0), -MyWW.Diaphragm(h).Ctop(0), CInt(Xo), CInt(Yo), MODprojectInfo.GeneralInfo.UnitSystem, MODprojectInfo.GeneralInfo)
                                ' The inner bars are placed as if around a circle centered in the
                                ' wall, with radius equal to half the width less the cover. The
                                ' angle step is 2π/NRtop(0), only angles strictly between 0 and π
                                ' are used, and each is projected onto the x axis. With NRtop 8,
                                ' the angles π/4, π/2 and 3π/4 give bars at about center -0.71R,
                                ' center and center +0.71R, each running the full section height.
                                Rd = 2 * Math.PI / MyWW.Diaphragm(h).NRtop(0)
                                RebarX = MyWW.X + Xp + 0.5 * MyWW.W
                                Rcover1 = 0.5 * MyWW.W - MyWW.Diaphragm(h).Ctop(0) / UnitConv
                                For RebarY = Rd To Math.PI - Rd Step Rd
                                    Xp1 = RebarX - Rcover1 * Math.Cos(RebarY)
                                    Draw_Reinforcement(g, MyG, MyWW.Diaphragm(h).RTop(0), Xp1, Xp1, Bottom1(h), Top1(h), MyWW.Diaphragm(h).Ctop(0), -MyWW.Diaphragm(h).Ctop(0), MyWW.Diaphragm(h).Ctop(0), CInt(Xo), CInt(Yo), MODprojectInfo.GeneralInfo.UnitSystem, MODprojectInfo.GeneralInfo)

                                Next
                                If Not MyWW.Diaphragm(h).IsSpiral Then
                                    ' Non-spiral ties in the multi-section layout need only a
                                    ' spacing and a diameter; the single-section layout also
                                    ' requires Ast.
                                    If MyWW.Diaphragm(h).Sv > 0.0 And MyWW.Diaphragm(h).Rv.D > 0.0 Then
                                        Xp1 = MyWW.X + Xp + (MyWW.Diaphragm(h).Ctop(0) - MyWW.Diaphragm(h).RTop(0).D) / UnitConv
                                        Xp2 = MyWW.X + Xp + MyWW.W - (MyWW.Diaphragm(h).Cbot(0) - MyWW.Diaphragm(h).RBot(0).D) / UnitConv
                                        sxp = CInt(Xo + (Xp1 - MyG.Xmin) * scaleX)
                                        sxb = CInt(Xo + (Xp2 - MyG.Xmin) * scaleX)
                                        Rd = MyWW.Diaphragm(h).Rv.D * scaleY / UnitConv
                                        If Rd >= 0.5 Then
                                            MyPen1.Width = CSng(Math.Max(Rd, 1))
                                            RebarY1 = Top1(h)
                                            Rcover1 = Bottom1(h)
                                            Rd = -MyWW.Diaphragm(h).Sv / UnitConv
                                            For RebarY = RebarY1 To Rcover1 Step Rd
                                                syb = CInt(Yo + (MyG.Ymax - RebarY) * scaleY)
                                                g.DrawLine(MyPen1, sxp, syb, sxb, syb)
                                            Next
                                        End If
                                    End If
                                Else
                                    ' Continue For skips only this section's spiral; the
                                    ' remaining sections are still drawn.
                                    If MyWW.Diaphragm(h).Sv <= 0.0 Then Continue For
                                    ' The spiral is skipped when its diameter is under half a
                                    ' pixel, just as stirrups are.
                                    Rd = MyWW.Diaphragm(h).Rv.D * scaleY / UnitConv
                                    If Rd < 0.5 Then Continue For
                                    'spiral rebar
                                    Xp1 = MyWW.X + Xp + (MyWW.Diaphragm(h).Ctop(0) - MyWW.Diaphragm(h).RTop(0).D) / UnitConv
                                    Xp2 = MyWW.X + Xp + MyWW.W - (MyWW.Diaphragm(h).Cbot(0) - MyWW.Diaphragm(h).RBot(0).D) / UnitConv
                                    sxp = CInt(Xo + (Xp1 - MyG.Xmin) * scaleX)
                                    sxb = CInt(Xo + (Xp2 - MyG.Xmin) * scaleX)
                                    ' For spirals, Rcover1 is reused as half the pitch.
                                    Rcover1 = 0.5 * MyWW.Diaphragm(h).Sv / UnitConv
                                    ''''''''''''''''''''' LEFT AND RIGHT COVERING
                                    For RebarY = Top1(h) To Bottom1(h) Step -MyWW.Diaphragm(h).Sv / UnitConv
                                        syb = CInt(Yo + (MyG.Ymax - RebarY) * scaleY)
                                        symid = CInt(Yo + (MyG.Ymax - RebarY + Rcover1) * scaleY)
                                        sym = CInt(Yo + (MyG.Ymax - RebarY + 2 * Rcover1) * scaleY)
                                        g.DrawLine(MyPen1, sxp, syb, sxb, symid)
                                        g.DrawLine(MyPen1, sxb, symid, sxp, sym)
                                    Next
                                    ''''''''''''''''''''''''''''''

                                End If
                            Next
                            MyPen1.Color = Color.FromArgb(CInt(MyPen1.Color.A), CInt(MyPen1.Color.R), CInt(MyPen1.Color.G), CInt(MyPen1.Color.B))

                        Else

                            Draw_Reinforcement(g, MyG, MyWW.Diaphragm(0).RTop(0), MyWW.X + Xp, MyWW.X + Xp, MyWW.Top - MyWW.L, MyWW.Top, MyWW.Diaphragm(0).Ctop(0), -MyWW.Diaphragm(0).Ctop(0), MyWW.Diaphragm(0).Ctop(0), CInt(Xo), CInt(Yo), MODprojectInfo.GeneralInfo.UnitSystem, MODprojectInfo.GeneralInfo)
                            Draw_Reinforcement(g, MyG, MyWW.Diaphragm(0).RTop(0), MyWW.X + Xp + MyWW.W, MyWW.X + Xp + MyWW.W, MyWW.Top, MyWW.Top - MyWW.L, MyWW.Diaphragm(0).Ctop(0), MyWW.Diaphragm(0).Ctop(0), -MyWW.Diaphragm(0).Ctop(0), CInt(Xo), CInt(Yo), MODprojectInfo.GeneralInfo.UnitSystem, MODprojectInfo.GeneralInfo)
                            ' Same circular placement as the multi-section layout, but over the
                            ' whole wall height using Diaphragm(0).
                            Rd = 2 * Math.PI / MyWW.Diaphragm(0).NRtop(0)
                            RebarX = MyWW.X + Xp + 0.5 * MyWW.W
                            Rcover1 = 0.5 * MyWW.W - MyWW.Diaphragm(0).Ctop(0) / UnitConv
                            For RebarY = Rd To Math.PI - Rd Step Rd
                                Xp1 = RebarX - Rcover1 * Math.Cos(RebarY)
                                Draw_Reinforcement(g, MyG, MyWW.Diaphragm(0).RTop(0), Xp1, Xp1, MyWW.Top - MyWW.L, MyWW.Top, MyWW.Diaphragm(0).Ctop(0), -MyWW.Diaphragm(0).Ctop(0), MyWW.Diaphragm(0).Ctop(0), CInt(Xo), CInt(Yo), MODprojectInfo.GeneralInfo.UnitSystem, MODprojectInfo.GeneralInfo)
                            Next
                            If Not MyWW.Diaphragm(0).IsSpiral Then
                                'shear stirrups
                                If MyWW.Diaphragm(0).Sv > 0.0 And MyWW.Diaphragm(0).Rv.D > 0.0 And MyWW.Diaphragm(0).Rv.Ast > 0.0 Then
                                    Xp1 = MyWW.X + Xp + (MyWW.Diaphragm(0).Ctop(0) - MyWW.Diaphragm(0).RTop(0).D) / UnitConv
                                    Xp2 = MyWW.X + Xp + MyWW.W - (MyWW.Diaphragm(0).Cbot(0) - MyWW.Diaphragm(0).RBot(0).D) / UnitConv
                                    sxp = CInt(Xo + (Xp1 - MyG.Xmin) * scaleX)
                                    sxb = CInt(Xo + (Xp2 - MyG.Xmin) * scaleX)
                                    Rd = MyWW.Diaphragm(0).Rv.D * scaleY / UnitConv
                                    If Rd >= 0.5 Then
                                        MyPen1.Width = CSng(Math.Max(Rd, 1))
                                        ' As in the symmetric layout, ties start half a spacing
                                        ' below the top and step down by Sv/UnitConv to the wall
                                        ' bottom.
                                        RebarY1 = MyWW.Top - 0.5 * MyWW.Diaphragm(0).Sv / UnitConv
                                        Rcover1 = MyWW.Top - MyWW.L
                                        Rd = -MyWW.Diaphragm(0).Sv / UnitConv
                                        For RebarY = RebarY1 To Rcover1 Step Rd
                                            syb = CInt(Yo + (MyG.Ymax - RebarY) * scaleY)
                                            g.DrawLine(MyPen1, sxp, syb, sxb, syb)
                                        Next
                                    End If
                                End If
                            Else
                                ' Spirals in the single-section layout require spacing, diameter
                                ' and area. Each turn starts half a pitch below the top and uses
                                ' the same zigzag as the multi-section spiral.
                                If MyWW.Diaphragm(0).Sv > 0.0 AndAlso MyWW.Diaphragm(0).Rv.D > 0.0 AndAlso MyWW.Diaphragm(0).Rv.Ast > 0.0 Then
                                    Rd = MyWW.Diaphragm(0).Rv.D * scaleY / UnitConv
                                    If Rd >= 0.5 Then
                                        'spiral rebar
                                        Xp1 = MyWW.X + Xp + (MyWW.Diaphragm(0).Ctop(0) - MyWW.Diaphragm(0).RTop(0).D) / UnitConv
                                        Xp2 = MyWW.X + Xp + MyWW.W - (MyWW.Diaphragm(0).Cbot(0) - MyWW.Diaphragm(0).RBot(0).D) / UnitConv
                                        sxp = CInt(Xo + (Xp1 - MyG.Xmin) * scaleX)
                                        sxb = CInt(Xo + (Xp2 - MyG.Xmin) * scaleX)
                                        Rcover1 = 0.5 * MyWW.Diaphragm(0).Sv / UnitConv
                                        ''''''''''''''''''''' LEFT AND RIGHT COVERING
                                        For RebarY = MyWW.Top - 0.5 * MyWW.Diaphragm(0).Sv / UnitConv To MyWW.Top - MyWW.L Step -MyWW.Diaphragm(0).Sv / UnitConv
                                            syb = CInt(Yo + (MyG.Ymax - RebarY) * scaleY)
                                            symid = CInt(Yo + (MyG.Ymax - RebarY + Rcover1) * scaleY)
                                            sym = CInt(Yo + (MyG.Ymax - RebarY + 2 * Rcover1) * scaleY)
                                            g.DrawLine(MyPen1, sxp, syb, sxb, symid)
                                            g.DrawLine(MyPen1, sxb, symid, sxp, sym)
                                        Next
                                        ''''''''''''''''''''''''''''''
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If

                ' The beam is drawn on every pass that reaches here, whether or not bars were
                ' drawn, as long as BeamsB is set.
                If Not BeamsB Then Continue For
                ' The beam is centered in the wall. A crimson fill D wide spans the wall height,
                ' then a chocolate band starts tf inside it and is D - 2tf wide, leaving tf-wide
                ' crimson strips on each side. With D 12, tf 1, UnitConv 12 and scaleX 100, the
                ' outer fill is 100 pixels and the band starts about 8 pixels in and is about 83
                ' pixels wide.
                RebarX = MyWW.X + Xp + MyWW.W / 2
                Xp1 = RebarX - MyWW.Beam.D * 0.5 / UnitConv
                Xp2 = RebarX - (MyWW.Beam.D * 0.5 - MyWW.Beam.tf) / UnitConv
                sxm = CInt(MyWW.Beam.D * scaleX / UnitConv)
                sxp = CInt(Xo + (Xp1 - MyG.Xmin) * scaleX)
                MyBrush.Color = Color.Crimson
                If ShowTransparentB = True Then
                    MyBrush.Color = Color.FromArgb(CInt(ShowTransparentWalls), CInt(MyBrush.Color.R), CInt(MyBrush.Color.G), CInt(MyBrush.Color.B))
                End If
                ' Fills narrower than 3 pixels are skipped. The band also needs its left edge to
                ' lie right of the outer edge.
                If sxm > 2 Then g.FillRectangle(MyBrush, sxp, sy, sxm, syp)
                sxb = CInt(Xo + (Xp2 - MyG.Xmin) * scaleX)
                sxm = CInt((MyWW.Beam.D - 2 * MyWW.Beam.tf) * scaleX / UnitConv)
                If sxb > sxp And sxm > 2 Then
                    MyBrush.Color = Color.Chocolate
                    If ShowTransparentB = True Then
                        MyBrush.Color = Color.FromArgb(CInt(ShowTransparentWalls), CInt(MyBrush.Color.R), CInt(MyBrush.Color.G), CInt(MyBrush.Color.B))
                    End If
                    g.FillRectangle(MyBrush, sxb, sy, sxm, syp)
                End If
            Next
        End If
        ' The pen and brushes are disposed here; the surface-tick pen P3 was disposed right after
        ' use.
        MyPen1.Dispose()
        MyBrush.Dispose()
        MyBrush3.Dispose()
    End Sub

End Module
