' Draws the plan view of 3D anchors, slabs and surfaces and works out plan widths and angles for
' wale segments. DrawPlan_3DAnchors picks a layout for each active anchor and passes single anchor
' lines to DrawPlan_3DAnchor or DrawPlan_3DAnchorfromLineSingle. DrawPlan_3DSlabs and
' DrawPlan_3Dsurfaces first check activation at the current stage. They then hand each perimeter
' polygon to DrawPlan_PerimeterSurface, which maps it to pixels and fills it.
' PassPerimeter3D_ToPoints turns a perimeter into coordinate arrays and closes the loop when the
' perimeter is not open. The three WaleSegment_ functions share one lookup from wall perimeter to
' design-section support to wale section.
Imports System.Math
Partial Module MOD_Draw2DPlan


    ''' <summary>
    ''' Handles each anchor in its own Try, so an error in one anchor skips only that anchor. An
    ''' anchor can follow one of three layouts. In the first, a row of strands is drawn between two
    ''' different perimeters. In the second, anchors are repeated along a wale or along each segment
    ''' of a wall perimeter. In any other case, one anchor is drawn at index 0.
    ''' </summary>
    Public Sub DrawPlan_3DAnchors(ByRef g As Graphics, ByRef MyN As Integer, ByRef MySP() As Anchor3D, ByRef MyTBS() As _
        Tieback, ByRef DS() As DesignSection, ByRef WP() As WallPerimeter, ByRef WS() As WaleSegment, _
        ByVal NN() As NODE, ByRef MyStage As Integer, ByRef Xo As Integer, ByRef Yo As Integer, ByRef MyG As MODgraphs.GraphSetting, _
        ByVal MyI As ProjectInformation, ByRef NV() As NODE_VAR)

        Dim idx As Integer
        Dim n, i, j, k, top1, bot1, top2, bot2, Sind, TBI, iWP, nd1, nd2 As Integer
        Dim LW1, LW2, XDIFF As Double
        Dim DB As MOD_Concrete.Rebar
        Dim ISOK As Boolean

        Dim N1, N2, N3, N4 As NODE

        Dim XX1, YY1, XX2, YY2, XX4, ZZ As Double()
        Dim XX1P, YY1P, XX2P, YY2P, ZZP As Double()



        Try
            n = MySP.GetUpperBound(0)

            For i = 0 To n

                ISOK = True

                ' Anchors that are inactive at stage MyN are skipped and never drawn.
                ISOK = GEN3D_SupportIsActive(MyN, MySP(i), WP, WS, DS)

                If ISOK = False Then Continue For

                Try


                    ' This paired-perimeter layout is used only when every nested test passes. If
                    ' any test fails, control falls through to the single-wale tests below.
                    If MySP(i).UseWale1 = True And MySP(i).UseWale2 = True And MySP(i).AutoGEN = True Then


                        If MySP(i).WS_Index1 <> MySP(i).WS_Index2 Then


                            If WS(MySP(i).WS_Index1).UseWallSegment = True And WS(MySP(i).WS_Index2).UseWallSegment = True Then


                                If WP(WS(MySP(i).WS_Index1).WP_Index).UsePerimeterOnly = True And WP(WS(MySP(i).WS_Index2).WP_Index).UsePerimeterOnly = True Then


                                    If WP(WS(MySP(i).WS_Index1).WP_Index).PER_Index <> WP(WS(MySP(i).WS_Index2).WP_Index).PER_Index Then


                                        ' Reads the two perimeters as point lists. ZZ and XX4 only
                                        ' receive the Z output here, and they are resized again
                                        ' further down.
                                        PassPerimeter3D_ToPoints(MyN, Perimeters3D(WP(WS(MySP(i).WS_Index1).WP_Index).PER_Index), NN, NV, XX1, YY1, ZZ)
                                        PassPerimeter3D_ToPoints(MyN, Perimeters3D(WP(WS(MySP(i).WS_Index2).WP_Index).PER_Index), NN, NV, XX2, YY2, XX4)

                                        iWP = WS(MySP(i).WS_Index1).WP_Index
                                        top1 = WP(iWP).DS_Index
                                        bot1 = WS(MySP(i).WS_Index1).SP_Index

                                        ' The drawn bar diameter is the strand diameter times the
                                        ' strand count. For example, a diameter of 0.6 with 4
                                        ' strands gives 2.4.
                                        DB.D = Tiebacks(MySP(i).TB_Index).Dstrand * Tiebacks(MySP(i).TB_Index).Nstrands


                                        ' The spacing comes from the design-section support. If
                                        ' that lookup throws, a spacing of 1 is used so the
                                        ' interval search can still run.
                                        Try
                                            XDIFF = DS(top1).Supports(bot1).S
                                        Catch ex As Exception
                                            XDIFF = 1
                                        End Try

                                        nd1 = XX1.GetUpperBound(0)
                                        nd2 = YY1.GetUpperBound(0)

                                        ' Both paths are split at the same spacing, starting from
                                        ' each anchor's own offset. Only the second call passes
                                        ' True.
                                        Find_PathIntervalPoints(XX1, YY1, MySP(i).Xoff1, XDIFF, XX1P, YY1P, ZZP, False)
                                        Find_PathIntervalPoints(XX2, YY2, MySP(i).Xoff2, XDIFF, XX2P, YY2P, ZZP, True)


                                        ReDim ZZ(XX1P.GetUpperBound(0))
                                        ReDim XX4(XX2P.GetUpperBound(0))

                                        ' Points are paired by index up to the shorter list. Extra
                                        ' points on the longer path get no line.
                                        top2 = Min(XX1P.GetUpperBound(0), XX2P.GetUpperBound(0))

                                        For n = 0 To top2
                                            ZZ(n) = WS(MySP(i).WS_Index1).Z
                                            XX4(n) = WS(MySP(i).WS_Index2).Z
                                            Draw_Reinforcement(g, MyG, DB, XX1P(n), XX2P(n), YY1P(n), YY2P(n), 0, 0, 0, Xo, Yo, MyI.UnitSystem, MyI)

                                        Next


                                        ' Skips the single-wale branches, so this anchor is not
                                        ' drawn a second time.
                                        Continue For
                                    End If
                                End If
                            End If
                        End If
                    End If


                    If MySP(i).UseWale1 = True And MySP(i).AutoGEN = True Then

                        If WS(MySP(i).WS_Index1).UseWallSegment = False Then

                            nd1 = WS(MySP(i).WS_Index1).N1
                            nd2 = WS(MySP(i).WS_Index1).N2

                            ' The usable wale length is the plan distance between the segment's
                            ' two nodes, minus the first anchor offset.
                            LW1 = Sqrt(((NN(nd2).X - NN(nd1).X) ^ 2) + ((NN(nd2).Y - NN(nd1).Y) ^ 2)) - MySP(i).Xoff1

                            iWP = WS(MySP(i).WS_Index1).WP_Index
                            top1 = WP(iWP).DS_Index

                            bot1 = WS(MySP(i).WS_Index1).SP_Index

                            ' Repeated anchors are used only for support type 0. Any other type,
                            ' or a missing support (index below 0), draws a single anchor at index
                            ' 0.
                            If bot1 >= 0 AndAlso DS(top1).Supports(bot1).Type = 0 Then
                                XDIFF = DS(top1).Supports(bot1).S
                                top2 = 0
                                ' Counts the anchors that fit inside the usable length. Assigning
                                ' to an Integer rounds the quotient. The check then keeps the last
                                ' offset strictly below LW1. For example, LW1 = 11 and spacing 3
                                ' give 3.67, which rounds to 4; 4 × 3 = 12 ≥ 11, so the top index
                                ' is 3. LW1 = 9 gives 3; 9 ≥ 9, so the top index is 2 and the
                                ' offsets are 0, 3 and 6.
                                top1 = LW1 / XDIFF
                                If top1 * XDIFF >= LW1 Then
                                    top1 = top1 - 1
                                End If

                                ' When the anchor also uses a second node on a second wale, the
                                ' count is capped so the anchors fit that wale's usable length
                                ' too.
                                If MySP(i).UseNode2 = True And MySP(i).UseWale2 = True Then

                                    nd1 = WS(MySP(i).WS_Index2).N1
                                    nd2 = WS(MySP(i).WS_Index2).N2

                                    LW2 = Sqrt(((NN(nd2).X - NN(nd1).X) ^ 2) + ((NN(nd2).Y - NN(nd1).Y) ^ 2)) - MySP(i).Xoff2

                                    bot2 = (LW2 / XDIFF) - 1
                                    top1 = Min(top1, bot2)

                                End If


                            Else
                                If bot1 >= 0 Then XDIFF = DS(top1).Supports(bot1).S
                                top2 = 0
                                top1 = 0
                            End If

                            ' Clamps both ends to at least 0, so index 0 is always drawn, even
                            ' when the length is shorter than one spacing.
                            top2 = Max(top2, 0)
                            top1 = Max(top1, 0)


                            TBI = MySP(i).TB_Index
                            For j = top2 To top1

                                DrawPlan_3DAnchor(g, MySP(i), MyTBS, DS, NN, j, WS, MyN, Xo, Yo, MyG, MyI)

                            Next

                        Else

                            ' Wall-segment wale: the same anchor count is repeated on every
                            ' segment of the wall perimeter, and each segment starts again at
                            ' Xoff1 from its own first node. An exception here stops the remaining
                            ' segments for this anchor only.
                            Try

                                Sind = MySP(i).WS_Index1
                                iWP = WS(Sind).WP_Index
                                k = WP(iWP).SEGS.GetUpperBound(0)

                                For idx = 0 To k

                                    nd1 = WP(iWP).SEGS(idx).N1
                                    nd2 = WP(iWP).SEGS(idx).N2

                                    ' Fixed nodes come from NN. Variable nodes take X and Y from
                                    ' NV and take Z from the wale segment's elevation.
                                    If WP(iWP).SEGS(idx).IsVar1 = False Then
                                        N1 = NN(nd1)
                                    Else
                                        N1.X = NV(nd1).X
                                        N1.Y = NV(nd1).Y
                                        N1.Z = WS(Sind).Z
                                    End If

                                    If WP(iWP).SEGS(idx).IsVar2 = False Then
                                        N2 = NN(nd2)
                                    Else
                                        N2.X = NV(nd2).X
                                        N2.Y = NV(nd2).Y
                                        N2.Z = WS(Sind).Z
                                    End If


                                    LW1 = Sqrt(((N2.X - N1.X) ^ 2) + ((N2.Y - N1.Y) ^ 2)) - MySP(i).Xoff1


                                    iWP = WS(Sind).WP_Index
                                    top1 = WP(iWP).DS_Index
                                    bot1 = WS(Sind).SP_Index


                                    If bot1 >= 0 AndAlso DS(top1).Supports(bot1).Type = 0 Then
                                        XDIFF = DS(top1).Supports(bot1).S
                                        top2 = 0
                                        top1 = LW1 / XDIFF

                                        If top1 * XDIFF >= LW1 Then
                                            top1 = top1 - 1
                                        End If


                                        If MySP(i).UseNode2 = True And MySP(i).UseWale2 = True Then


                                            nd1 = WS(MySP(i).WS_Index2).N1
                                            nd2 = WS(MySP(i).WS_Index2).N2

                                            ' Second-wale end nodes are resolved in the same fixed
                                            ' or variable way, using the second wale's elevation.
                                            If WS(MySP(i).WS_Index2).IsVar1 = False Then
                                                N3 = NN(nd1)
                                            Else
                                                N3.X = NV(nd1).X
                                                N3.Y = NV(nd1).Y
                                                N3.Z = WS(MySP(i).WS_Index2).Z
                                            End If

                                            If WS(MySP(i).WS_Index2).IsVar2 = False Then
                                                N4 = NN(nd2)
                                            Else
                                                N4.X = NV(nd2).X
                                                N4.Y = NV(nd2).Y
                                                N4.Z = WS(MySP(i).WS_Index2).Z
                                            End If

                                            LW2 = Sqrt(((N4.X - N3.X) ^ 2) + ((N4.Y - N3.Y) ^ 2)) - MySP(i).Xoff2

                                            bot2 = (LW2 / XDIFF) - 1
                                            top1 = Min(top1, bot2)

                                        End If


                                    Else
                                        If bot1 >= 0 Then XDIFF = DS(top1).Supports(bot1).S
                                        top2 = 0
                                        top1 = 0
                                    End If

                                    top2 = Max(top2, 0)
                                    top1 = Max(top1, 0)


                                    TBI = MySP(i).TB_Index
                                    For j = top2 To top1

                                        ' Draws using the resolved segment end points, so the node
                                        ' table is not read again inside that routine.
                                        DrawPlan_3DAnchorfromLineSingle(g, MySP(i), MyTBS, DS, N1, N2, j, WS, MyN, Xo, Yo, MyG, MyI)

                                    Next
                                Next

                            Catch ex As Exception


                            End Try
                        End If

                    Else

                        ' Anchors with no automatic wale layout are drawn once at index 0.
                        DrawPlan_3DAnchor(g, MySP(i), MyTBS, DS, NN, 0, WS, MyN, Xo, Yo, MyG, MyI)

                    End If

                Catch ex As Exception

                End Try

            Next

        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Draws one anchor in plan. The head sits Xoff1 + iOFF × spacing along the line from NN1
    ''' towards NN2. The tendon runs perpendicular to that line, turned by angleB degrees, and its
    ''' length is the horizontal projection of the free and fixed lengths.
    ''' </summary>
    Public Sub DrawPlan_3DAnchorfromLineSingle(ByRef g As Graphics, ByRef MySP As Anchor3D, ByRef MyTB() As Tieback, ByRef DS() As DesignSection, ByRef NN1 As NODE, ByRef NN2 As NODE, ByRef iOFF As Integer, ByRef WS() As WaleSegment, ByRef MyStage As Integer, ByRef Xo As Integer, ByRef Yo As Integer, ByRef MyG As MODgraphs.GraphSetting, ByVal MyI As ProjectInformation)

        Dim i, ANG, top2, SegLimit As Integer
        Dim X, Y As Double
        Dim bot1, top1, Sind, bot2, SW As Integer
        Dim p As New Pen(Color.DimGray)
        Dim BR1 As New SolidBrush(Color.Black)
        Dim XORIG, YORIG, SX, SY As Double
        Dim XReverse, YReverse As Integer
        Dim Vnorm, XDIFF, Z As Double

        Dim XX(2), YY(2) As Double



        ' Axis reversal makes world-to-pixel mapping measure from the maximum instead of the
        ' minimum and flips the direction. Pixel = Xo + (x − origin) × reverse × scale.
        If MyG.ReverseX = False Then
            XReverse = 1
            XORIG = MyG.Xmin
        Else
            XReverse = -1
            XORIG = MyG.Xmax
        End If
        If MyG.ReverseY = False Then
            YReverse = 1
            YORIG = MyG.Ymin
        Else
            YReverse = -1
            YORIG = MyG.Ymax
        End If

        SX = MyG.ScaleX
        SY = MyG.ScaleY
        XX(0) = NN1.X
        YY(0) = NN1.Y


        ' Vnorm is used with Cos and Sin to step from NN1 along the segment towards NN2.
        Vnorm = FindAnglefromX(NN2.X, NN2.Y, XX(0), YY(0))


        X = WS(MySP.WS_Index1).SP_Index
        top2 = WaleSegments(MySP.WS_Index1).WP_Index
        top1 = WallPerimeters(top2).DS_Index
        bot1 = WaleSegments(MySP.WS_Index1).SP_Index

        ' The spacing applies only to support type 0. For other types it is 0, so every iOFF puts
        ' the head at Xoff1.
        If bot1 >= 0 AndAlso DS(top1).Supports(bot1).Type = 0 Then
            XDIFF = DS(top1).Supports(bot1).S
        Else
            XDIFF = 0
        End If

        XX(0) += (MySP.Xoff1 + (iOFF * XDIFF)) * Cos(Vnorm)
        YY(0) += (MySP.Xoff1 + (iOFF * XDIFF)) * Sin(Vnorm)


        Vnorm = FindAnglefromX(NN2.X, NN2.Y, NN1.X, NN1.Y)


        ' Adds 90 degrees and then the anchor's angleB, turning the segment direction into the
        ' tendon direction in plan.
        Vnorm += 3.141592653589793 / 2
        Vnorm += MySP.angleB * 3.141592653589793 / 180


        top2 = WaleSegments(MySP.WS_Index1).WP_Index
        top1 = WallPerimeters(top2).DS_Index
        bot1 = WaleSegments(MySP.WS_Index1).SP_Index

        ' Inclination comes from a type-0 support's Angle, or else from the anchor's own angleZ.
        ' The plan projection then shortens the lengths by Cos(inclination). For example, 30°
        ' gives a factor of about 0.866.
        If bot1 >= 0 AndAlso DS(top1).Supports(bot1).Type = 0 Then
            Z = DS(top1).Supports(bot1).Angle
        Else
            Z = MySP.angleZ
        End If

        XX(1) = XX(0) + (Cos(Z * 3.141592653589793 / 180)) * MySP.Lfree * Cos(Vnorm)
        YY(1) = YY(0) + (Cos(Z * 3.141592653589793 / 180)) * MySP.Lfree * Sin(Vnorm)
        XX(2) = XX(0) + (Cos(Z * 3.141592653589793 / 180)) * (MySP.Lfree + MySP.Lfix) * Cos(Vnorm)
        YY(2) = YY(0) + (Cos(Z * 3.141592653589793 / 180)) * (MySP.Lfree + MySP.Lfix) * Sin(Vnorm)


        ' Reuses the integer locals as pixel coordinates. (top2, bot1) is the head, (SegLimit,
        ' bot2) is the end of the free length, and (ANG, SW) is the tendon tip.
        top2 = Xo + ((XX(0) - XORIG) * XReverse * SX)
        bot1 = Yo + ((YY(0) - YORIG) * YReverse * SY)

        SegLimit = Xo + ((XX(1) - XORIG) * XReverse * SX)
        bot2 = Yo + ((YY(1) - YORIG) * YReverse * SY)

        ANG = Xo + ((XX(2) - XORIG) * XReverse * SX)
        SW = Yo + ((YY(2) - YORIG) * YReverse * SY)


        p.DashStyle = Drawing2D.DashStyle.Solid
        p.Color = Color.Black
        ' TOP1 and top1 are the same variable, because Visual Basic names are not case-sensitive.
        ' It now holds the tieback index.
        TOP1 = MySP.TB_Index

        ' The bonded part is drawn only when the anchor has no second wale. A black line is drawn
        ' first, and the fix-colour line is drawn over it. The first width is capped at 1, so
        ' Max(width − 2, 6) always gives 6 for the overlay.
        If MySP.UseWale2 = False Then
            If MyI.UnitSystem = 1 Then
                p.Width = Min(MyTB(TOP1).Dfix * SX / 12, 1)
            Else
                p.Width = Min(1, MyTB(TOP1).Dfix * SX / 100)
            End If

            g.DrawLine(p, ANG, SW, SegLimit, bot2)

            p.Color = MyTB(TOP1).FixColor
            p.Width = Max(p.Width - 2, 6)
            g.DrawLine(p, ANG, SW, SegLimit, bot2)


        End If

        ' The strand line always runs from the tip back to the head. It is drawn last, so it sits
        ' on top of the bonded part.
        p.Width = 2
        p.Color = MyTB(TOP1).StrandColor
        g.DrawLine(p, ANG, SW, top2, bot1)
        p.Dispose()
        BR1.Dispose()


    End Sub


    ''' <summary>
    ''' Fills and outlines one perimeter polygon. Unlike the anchor routine, it uses the single
    ''' scale SCLP and always flips Y, measuring from Ymax downwards, so north points up on screen.
    ''' </summary>
    Public Sub DrawPlan_PerimeterSurface(ByRef g As Graphics, ByRef PER As Perimeter3D, ByRef NN() As NODE, ByRef NV() As NODE_VAR, ByRef MyG As MODgraphs.GraphSetting, ByRef MyI As ProjectInformation, ByRef Xo As Integer, ByRef Yo As Integer, ByRef SCLP As Double, ByRef MyColor As Color)

        Dim ptCount, i As Integer

        ptCount = PER.N1.GetUpperBound(0)

        Dim X(ptCount) As Double
        Dim Y(ptCount) As Double

        Dim path As New Drawing2D.GraphicsPath
        Dim path2 As New Drawing2D.GraphicsPath

        Dim X2(), Y2() As Integer


        Dim B As New SolidBrush(MyColor)

        Try

            ReDim X2(ptCount), Y2(ptCount)


            For i = 0 To ptCount
                ' Each point reads plan coordinates from NN, or from NV when it is flagged as
                ' variable.
                If PER.IsVAR(i) = False Then
                    X(i) = NN(PER.N1(i)).X
                    Y(i) = NN(PER.N1(i)).Y
                Else
                    X(i) = NV(PER.N1(i)).X
                    Y(i) = NV(PER.N1(i)).Y
                End If
            Next

            i = 0

            X2(i) = Xo + ((X(i) - MyG.Xmin) * SCLP)
            Y2(i) = Yo + ((MyG.Ymax - Y(i)) * SCLP)

            ' Pixel coordinates are rounded into Integer arrays. Consecutive points are joined,
            ' and a final edge closes the polygon back to the first point.
            For i = 1 To ptCount
                X2(i) = Xo + ((X(i) - MyG.Xmin) * SCLP)
                Y2(i) = Yo + ((MyG.Ymax - Y(i)) * SCLP)
                path.AddLine(X2(i - 1), Y2(i - 1), X2(i), Y2(i))
            Next
            path.AddLine(X2(ptCount), Y2(ptCount), X2(0), Y2(0))

            ' The fill is applied after the outline, so it covers the inner half of the black
            ' border.
            g.DrawPath(Pens.Black, path)
            g.FillPath(B, path)

        Catch ex As Exception

        End Try
        path.Dispose()
        path2.Dispose()
        B.Dispose()


    End Sub


    ''' <summary>
    ''' Runs from the last slab to the first, so lower-index slabs are painted last and end up on
    ''' top.
    ''' </summary>
    Public Sub DrawPlan_3DSlabs(ByRef g As Graphics, ByRef MyN As Integer, ByRef SL3() As Slab3D, ByRef NN() As NODE, ByRef NV() As NODE_VAR, ByRef PER() As Perimeter3D, ByRef SUR3D() As Surface3D, ByRef Xo As Integer, ByRef Yo As Integer, ByRef MyG As MODgraphs.GraphSetting, ByRef MyI As ProjectInformation, ByRef SCLP As Double)

        Dim j, i, DSindex, SLindex As Integer
        Dim ISOK As Boolean
        ISOK = False

        Dim SlabZ As Double
        Dim n As Integer

        Try

            j = SL3.GetUpperBound(0)

            For i = j To 0 Step -1

                ' Slabs without user activation take their state from the linked design-section
                ' support, or else from the linked surface. If neither link applies, ISOK stays
                ' True and the slab is always drawn.
                If SL3(i).UserActive = False Then

                    DSindex = SL3(i).DS_Index
                    SLindex = SL3(i).SL_Index
                    ISOK = True

                    If SL3(i).RelateToDS = True And SLindex >= 0 Then
                        ' The stage index is clamped to each IsActive array. A stage past the end
                        ' reuses the last stored state.
                        n = Min(MyN, DesignSections(DSindex).Supports(SLindex).IsActive.GetUpperBound(0))
                        ISOK = DesignSections(DSindex).Supports(SLindex).IsActive(n)
                        SlabZ = DesignSections(DSindex).Supports(SLindex).Z
                    Else
                        If SL3(i).ACT_SUR = True Then
                            n = Min(MyN, SUR3D(SL3(i).SUR_Index).IsActive.GetUpperBound(0))
                            ISOK = SUR3D(SL3(i).SUR_Index).IsActive(n)
                        End If
                    End If
                Else
                    ' User-activated slabs use their own IsActive array, clamped the same way.
                    n = Min(MyN, SL3(i).IsActive.GetUpperBound(0))
                    ISOK = SL3(i).IsActive(n)
                End If


                If ISOK = True Then

                    DrawPlan_3DSlab(g, SL3(i), NN, NV, PER, SUR3D, Xo, Yo, MyG, MyI, SCLP)

                End If

            Next

        Catch ex As Exception

        End Try


    End Sub

    Public Sub DrawPlan_3DSlab(ByRef g As Graphics, ByRef SL3 As Slab3D, ByRef NN() As NODE, ByRef NV() As NODE_VAR, ByRef PER() As Perimeter3D, ByRef SUR3D() As Surface3D, ByRef Xo As Integer, ByRef Yo As Integer, ByRef MyG As MODgraphs.GraphSetting, ByRef MyI As ProjectInformation, ByRef SCLP As Double)

        Try

            ' Bottom slabs draw their own perimeter. Single-layer top slabs draw the perimeter of
            ' their linked surface. Any other type draws nothing.
            Select Case SL3.Type
                Case eZoneType.Bottom 'Bottom


                    DrawPlan_PerimeterSurface(g, PER(SL3.PER_Index), NN, NV, MyG, MyI, Xo, Yo, SCLP, Color.LightGray)


                Case eZoneType.TopSingle 'Single Layer Surface


                    DrawPlan_PerimeterSurface(g, PER(SUR3D(SL3.SUR_Index).iPER), NN, NV, MyG, MyI, Xo, Yo, SCLP, Color.LightGray)


            End Select

        Catch ex As Exception

        End Try


    End Sub


    Public Sub DrawPlan_3DSurface(ByRef g As Graphics, ByRef S As Surface3D, ByRef NN() As NODE, ByRef NV() As NODE_VAR, ByRef PER() As Perimeter3D, ByRef Xo As Integer, ByRef Yo As Integer, ByRef MyG As MODgraphs.GraphSetting, ByRef MyI As ProjectInformation, ByRef SCLP As Double)

        Dim i, p As Integer

        Dim MYCOL As Color


        ' Natural and excavation surfaces are both filled in the surface's own colour, but only
        ' when they use a perimeter. The two tests exclude each other, so a surface is filled at
        ' most once.
        If S.IsNatural = True And S.IsExcavation = False Then
            If S.UsePerimeter = True Then

                MYCOL = S.MyColor
                DrawPlan_PerimeterSurface(g, PER(S.iPER), NN, NV, MyG, MyI, Xo, Yo, SCLP, MYCOL)
            End If
        End If

        If S.IsExcavation = True Then
            If S.UsePerimeter = True Then

                MYCOL = S.MyColor
                DrawPlan_PerimeterSurface(g, PER(S.iPER), NN, NV, MyG, MyI, Xo, Yo, SCLP, MYCOL)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Surfaces are drawn in index order, so later active surfaces cover earlier ones. The stage
    ''' index is clamped to each IsActive array.
    ''' </summary>
    Public Sub DrawPlan_3Dsurfaces(ByRef MyN As Integer, ByRef g As Graphics, ByRef NN() As NODE, ByRef NV() As NODE_VAR, ByRef PER() As Perimeter3D, ByRef SUR3D() As Surface3D, ByRef Xo As Integer, ByRef Yo As Integer, ByRef MyG As MODgraphs.GraphSetting, ByRef MyI As ProjectInformation, ByRef SCLP As Double)

        Dim j, i As Integer
        Dim ISOK As Boolean
        ISOK = False
        Dim n As Integer

        Try
            j = SUR3D.GetUpperBound(0)

            For i = 0 To j
                n = Min(MyN, SUR3D(i).IsActive.GetUpperBound(0))
                ISOK = SUR3D(i).IsActive(n)

                If ISOK = True Then
                    DrawPlan_3DSurface(g, SUR3D(i), NN, NV, PER, Xo, Yo, MyG, MyI, SCLP)
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns, untyped, the plan width that WaleSection_PlanWidth gives for the segment's wale
    ''' section. The angle starts at 90 with the flag off. For a type-0 support whose section is
    ''' auto-angled, the angle becomes 90 minus the support angle and the flag is set; for example,
    ''' a 15° support gives 75. Any failed lookup keeps the defaults.
    ''' </summary>
    Public Function WaleSegment_PlanWidth(ByRef W As WaleSegment, ByRef WS() As WaleSection, ByRef DS() As DesignSection, ByRef WP() As WallPerimeter)

        Dim ID1, ID2, ID3 As Integer
        Dim ANGzero As Boolean
        Dim ALL, RVall, ANGALL, ANGW As Double
        ANGALL = 90
        ANGzero = False
        Try
            ID1 = WP(W.WP_Index).DS_Index
            ID2 = W.SP_Index
            ID3 = W.WL_Index
            If DS(ID1).Supports(ID2).Type = 0 Then
                If WS(ID3).Auto_Angle = True Then
                    ANGALL = DS(ID1).Supports(ID2).Angle
                    ANGALL = 90 - ANGALL
                    ANGzero = True
                End If
            End If
        Catch ex As Exception

        End Try
        WaleSegment_PlanWidth = MOD_Wales.WaleSection_PlanWidth(WS(ID3), ANGALL, ANGzero)


    End Function
    ''' <summary>
    ''' Returns the wale azimuth. For a type-0 support, it is 90 minus the support angle when the
    ''' section is auto-angled, and the section's own Beta otherwise. For any other support type, or
    ''' a failed lookup, it is 90.
    ''' </summary>
    Public Function WaleSegment_AzAngle(ByRef W As WaleSegment, ByRef WS() As WaleSection, ByRef DS() As DesignSection, ByRef WP() As WallPerimeter)

        Dim ID1, ID2, ID3 As Integer
        Dim ANGzero As Boolean
        Dim ALL, RVall, ANGALL, ANGW As Double
        ANGALL = 90
        Try
            ID1 = WP(W.WP_Index).DS_Index
            ID2 = W.SP_Index
            ID3 = W.WL_Index
            If DS(ID1).Supports(ID2).Type = 0 Then
                If WS(ID3).Auto_Angle = True Then
                    ANGALL = DS(ID1).Supports(ID2).Angle
                    ANGALL = 90 - ANGALL
                    ANGzero = True
                Else
                    ANGALL = WS(ID3).Beta
                End If
            End If
        Catch ex As Exception

        End Try
        WaleSegment_AzAngle = ANGALL


    End Function
    ''' <summary>
    ''' Returns a header offset and sets AzHeader through the ByRef parameter. Both start from the
    ''' same auto-angle lookup as WaleSegment_PlanWidth.
    ''' </summary>
    Public Function WaleSegment_HeaderOffsetAndAngle(ByRef W As WaleSegment, ByRef WS() As WaleSection, ByRef DS() As DesignSection, ByRef WP() As WallPerimeter, ByRef AzHeader As Double) As Double

        Dim ID1, ID2, ID3 As Integer
        Dim ANGzero As Boolean
        Dim ALL, RVall, ANGALL, ANGW As Double
        ANGALL = 90
        AzHeader = 90
        Try
            ID1 = WP(W.WP_Index).DS_Index
            ID2 = W.SP_Index
            ID3 = W.WL_Index
            If DS(ID1).Supports(ID2).Type = 0 Then
                If WS(ID3).Auto_Angle = True Then
                    ANGALL = DS(ID1).Supports(ID2).Angle
                    ANGALL = 90 - ANGALL
                    ANGzero = True
                End If
            End If
        Catch ex As Exception

        End Try
        ALL = MOD_Wales.WaleSection_PlanWidth(WS(ID3), ANGALL, ANGzero)
        ' With an auto angle: a single type-0 beam gives a quarter of the plan width and takes the
        ' computed azimuth. A single type-1 beam keeps the full width with an azimuth of 90.
        ' Multiple beams of type 0 or 1 keep the full width and take the computed azimuth.
        If ANGzero = True Then
            Try
                If WS(ID3).UseMultipleBeams = False Then
                    If WS(ID3).Type = 0 Then
                        ALL = ALL * 0.25
                        AzHeader = ANGALL
                    End If
                    If WS(ID3).Type = 1 Then
                    End If
                Else
                    If WS(ID3).Type = 0 Then
                        AzHeader = ANGALL
                    End If
                    If WS(ID3).Type = 1 Then
                        AzHeader = ANGALL
                    End If
                End If
            Catch ex As Exception

            End Try
        Else
            ' Without an auto angle, the offset is a quarter of the plan width and AzHeader stays
            ' 90. For example, a width of 2.0 gives 0.5.
            ALL = ALL * 0.25
            ANGALL = 90
        End If
        WaleSegment_HeaderOffsetAndAngle = ALL

    End Function


    ''' <summary>
    ''' Fills XP, YP and ZP with the perimeter's points. Any error jumps to the end, leaving the
    ''' arrays as far as they were filled.
    ''' </summary>
    Public Sub PassPerimeter3D_ToPoints(ByRef MyN As Integer, ByRef PER As Perimeter3D, ByRef NN() As NODE, ByRef NV() As NODE_VAR, ByRef XP() As Double, ByRef YP() As Double, ByRef ZP() As Double)


        On Error GoTo L0

        Dim i, npts, n As Integer

        npts = PER.N1.GetUpperBound(0)

        ReDim Preserve XP(npts)
        ReDim Preserve YP(npts)
        ReDim Preserve ZP(npts)



        For i = 0 To npts
            ' Fixed nodes give X, Y and Z directly. Variable nodes give X and Y, plus the Z stored
            ' for stage MyN, clamped to the last stage available.
            If PER.IsVAR(i) = False Then
                XP(i) = NN(PER.N1(i)).X
                YP(i) = NN(PER.N1(i)).Y
                ZP(i) = NN(PER.N1(i)).Z
            Else
                n = Min(MyN, NV(PER.N1(i)).Z.GetUpperBound(0))
                XP(i) = NV(PER.N1(i)).X
                YP(i) = NV(PER.N1(i)).Y
                ZP(i) = NV(PER.N1(i)).Z(n)
            End If
        Next

        ' A closed perimeter gets its first point repeated at the end. For example, four points
        ' (upper bound 3) become five, and index 4 equals index 0.
        If PER.IsOpen = False Then

            ReDim Preserve XP(npts + 1)
            ReDim Preserve YP(npts + 1)
            ReDim Preserve ZP(npts + 1)

            XP(npts + 1) = XP(0)
            YP(npts + 1) = YP(0)
            ZP(npts + 1) = ZP(0)
        End If

L0:

    End Sub



End Module
