' Paints the soil beneath a wall section onto a printed page as filled polygons, one colour per
' soil. The left ground profile, the strip across the top of the wall and the right ground profile
' are each cut into straight segments. Each segment is filled from the ground line down to the
' project's bottom elevation. With one layer each segment gets a single fill; with several layers
' the fill is clipped against every layer band. World coordinates pass through one shared
' scale/offset/flip transform, and one path and one brush are reused for every fill.
Partial Module ModMain

    ''' <summary>
    ''' Fills every region directly, with no return value: for each ground segment and each soil
    ''' band it builds a closed GraphicsPath on ev.Graphics and fills it with the soil's colour.
    ''' Inputs are the stage's SurfaceL and SurfaceR point arrays, the wall's X, W and Top, the
    ''' graph extents and flip flags, the project's Bottom elevation, and boring MyBindex's layer
    ''' count, layer elevations EL(1..n) and soil indices Layers(1..n). Later fills paint over
    ''' earlier ones, so the order of the branches decides which colour is visible where regions
    ''' touch.
    ''' </summary>
    Public Sub DrawLayersP(ByRef ev As System.Drawing.Printing.PrintPageEventArgs, ByRef MyST As Stage, ByRef MyW As Wall, ByRef MyG As GraphSetting, ByRef MyI As ProjectInformation, ByVal myXo As Integer, ByVal MyYo As Integer, ByVal MyHeight As Integer, ByVal Mywidth As Integer, ByRef MyBindex As Integer)
        Dim i As Integer
        Dim ii As Integer
        Dim j, k, L, LL, M, MM As Integer
        Dim PP As Integer
        ' Local copy of the boring index; every Borings(...) lookup below uses BB, so all layers
        ' come from this one boring.
        Dim BB As Integer = MyBindex
        ' Bottom elevation of the section. Every fill stops here, and layer elevations below it
        ' are raised to it, so nothing is drawn under this line.
        Dim Plato As Double = MyI.Bottom
        Dim myG1 As System.Drawing.Graphics = ev.Graphics
        ' One path is reused for every polygon: lines are added, the path is filled, then it is
        ' Reset. Skipping a Reset would make the next FillPath repaint the previous polygon in the
        ' new colour.
        Dim P1 As System.Drawing.Drawing2D.GraphicsPath = New System.Drawing.Drawing2D.GraphicsPath()
        Dim ScaleX As Double = MyG.ScaleX
        Dim ScaleY As Double = MyG.ScaleY
        Dim VerK As Integer
        Dim VerVerK As Integer
        Dim Myxmin As Double
        Dim Myymin As Double
        ' One brush is reused and recoloured before each FillPath. The starting black is always
        ' overwritten before the brush is first used.
        Dim Br As New System.Drawing.SolidBrush(Drawing.Color.Black)
        Dim PenAxisPGConsolidometr As New System.Drawing.Pen(Drawing.Color.Red)
        PenAxisPGConsolidometr.Width = 3
        Try

        ' Auto scale fits the X and Y extents into the printable box, less a 40-unit horizontal
        ' and a 50-unit vertical margin. For example, Mywidth 840 with Xmin 0 and Xmax 20 gives
        ' (840-40)/20 = 40 units per metre. The extents must differ, or the division has a zero
        ' divisor. Without auto scale, the stored ScaleX and ScaleY are used as they are.
        If MyG.UseAutoScale = True Then
            ScaleX = (Mywidth - 40) / Math.Abs(MyG.Xmax - MyG.Xmin)
            ScaleY = (MyHeight - 50) / Math.Abs(MyG.Ymax - MyG.Ymin)
        End If

        ' Every X below is mapped as myXo + (X - Myxmin) * VerK * ScaleX. Unflipped, with myXo 50,
        ' Xmin 0, ScaleX 40 and X 12.5, this gives 550. Flipped, Myxmin becomes Xmax 20 and VerK
        ' is -1, so 50 + (12.5-20)*(-1)*40 = 350, and larger X values move toward the origin.
        If MyG.ReverseX = False Then
            VerK = 1
            Myxmin = MyG.Xmin
        Else
            VerK = -1
            Myxmin = MyG.Xmax
        End If

        ' Y uses the same form with VerVerK. Unflipped, a higher elevation gives a larger device
        ' Y, which is lower on the page because GDI+ Y grows downward. Flipped, with MyYo 60, Ymax
        ' 30, ScaleY 10 and elevation 25: 60 + (25-30)*(-1)*10 = 110.
        If MyG.ReverseY = False Then
            VerVerK = 1
            Myymin = MyG.Ymin
        Else
            VerVerK = -1
            Myymin = MyG.Ymax
        End If


        ' SurfaceL holds L+1 points, which form L segments (i, i+1). With a single point, no left
        ' segment is drawn, and the strip to the wall edge starts from point 0.
        L = MyST.SurfaceL.GetUpperBound(0)

        Dim xM1 As Integer
        Dim yM1 As Integer
        Dim xM2 As Integer
        Dim yM2 As Integer
        Dim xM3 As Integer
        Dim yM3 As Integer
        Dim xM4 As Integer
        Dim yM4 As Integer
        Dim VERmy As Integer

        Dim XX1 As Double
        Dim XX2 As Double
        Dim YY1 As Double
        Dim YY2 As Double
        Dim YY As Double
        Dim XX As Double
        Dim YYP1 As Double
        Dim YYP2 As Double
        Dim XXP1 As Integer
        Dim XXP2 As Integer
        Dim YPerIntonLeft As Double
        Dim YPerIntonRight As Double
        Dim YYY As Double

        ' Device Y of the bottom line, used as the lower edge of every single-layer fill.
        ' Assigning a Double to an Integer rounds to the nearest whole device unit.
        VERmy = (myYo + (Plato - Myymin) * VerVerK * ScaleY)
        ' The layer count chooses the drawing mode: exactly 1 uses plain ground-to-bottom fills,
        ' more than 1 uses the banded fills below, and 0 or fewer draws nothing.
        PP = ModBorings.Borings(BB).Nlayers

        ' With one layer, elevations are ignored. Each segment becomes a trapezoid from the ground
        ' line straight down to the bottom, all in the colour of Layers(1).
        If PP = 1 Then
            For i = 0 To L - 1        'left wall
                PP = ModBorings.Borings(BB).Nlayers
                If PP = 1 Then
                    ' Both ends of the segment are mapped to device space. For a segment from (0,
                    ' 10) to (2, 12), with origin 50/60, minimums 0 and scales 40/10, the ends are
                    ' (50, 160) and (130, 180).
                    xM1 = (myXo + (MyST.SurfaceL(i).X - Myxmin) * VerK * ScaleX)
                    yM1 = (MyYo + (MyST.SurfaceL(i).Y - Myymin) * VerVerK * ScaleY)
                    xM2 = (myXo + (MyST.SurfaceL(i + 1).X - Myxmin) * VerK * ScaleX)
                    yM2 = (MyYo + (MyST.SurfaceL(i + 1).Y - Myymin) * VerVerK * ScaleY)
                    ' The four lines run along the ground, down the right edge to the bottom, back
                    ' along the bottom, and up the left edge. The closed outline is the area under
                    ' the segment.
                    P1.AddLine(xM1, yM1, xM2, yM2)
                    P1.AddLine(xM2, yM2, xM2, VERmy)
                    P1.AddLine(xM2, VERmy, xM1, VERmy)
                    P1.AddLine(xM1, VERmy, xM1, yM1)

                    ' PP is 1 here, so this is the soil of the only layer. Soils is indexed by the
                    ' boring's soil index, and that index must lie within the Soils array.
                    Br.Color = Soils(Borings(BB).Layers(PP)).Color
                    myG1.FillPath(Br, P1)
                    P1.Reset()
                End If
            Next i
            ' Extends the fill horizontally from the last left-profile point to the wall's far
            ' edge (X + W) at that point's height. This covers the ground between the left profile
            ' and the wall, down to the bottom.
            If PP = 1 Then
                xM1 = (myXo + (MyST.SurfaceL(L).X - Myxmin) * VerK * ScaleX)
                yM1 = (MyYo + (MyST.SurfaceL(L).Y - Myymin) * VerVerK * ScaleY)
                ' The right edge is the wall's far side, and yM2 repeats yM1, so the top of this
                ' rectangle is flat at the last profile height.
                xM2 = (myXo + (MyW.X + MyW.W - Myxmin) * VerK * ScaleX)
                yM2 = yM1
                P1.AddLine(xM1, yM1, xM2, yM2)
                P1.AddLine(xM2, yM2, xM2, VERmy)
                P1.AddLine(xM2, VERmy, xM1, VERmy)
                P1.AddLine(xM1, VERmy, xM1, yM1)

                Br.Color = Soils(Borings(BB).Layers(PP)).Color
                myG1.FillPath(Br, P1)
                P1.Reset()
            End If


            ' The right profile gets the same trapezoid fills as the left. Its first point is not
            ' joined to the wall strip, so any gap between them stays unfilled in this mode.
            L = MyST.SurfaceR.GetUpperBound(0)
            VERmy = (myYo + (Plato - Myymin) * VerVerK * ScaleY)

            For i = 0 To L - 1
                PP = ModBorings.Borings(BB).Nlayers

                If PP = 1 Then
                    xM1 = (myXo + (MyST.SurfaceR(i).X - Myxmin) * VerK * ScaleX)
                    yM1 = (MyYo + (MyST.SurfaceR(i).Y - Myymin) * VerVerK * ScaleY)

                    xM2 = (myXo + (MyST.SurfaceR(i + 1).X - Myxmin) * VerK * ScaleX)
                    yM2 = (MyYo + (MyST.SurfaceR(i + 1).Y - Myymin) * VerVerK * ScaleY)
                    P1.AddLine(xM1, yM1, xM2, yM2)
                    P1.AddLine(xM2, yM2, xM2, VERmy)
                    P1.AddLine(xM2, VERmy, xM1, VERmy)
                    P1.AddLine(xM1, VERmy, xM1, yM1)

                    Br.Color = Soils(Borings(BB).Layers(PP)).Color
                    myG1.FillPath(Br, P1)
                    P1.Reset()
                End If
            Next i
        End If
        ' Clears the shared path before the banded mode. Every fill above already ended with a
        ' Reset, so this only matters when PP is not 1.
        P1.Reset()
        ' Banded mode. Each ground segment is intersected with every layer band [EL(k+1), EL(k)].
        ' Each band draws only the part of itself that lies under the segment. Ground above the
        ' first layer's top is drawn in Soils(0) colour instead of a boring layer.
        If PP > 1 Then
            L = MyST.SurfaceL.GetUpperBound(0)
            ' Left profile, one segment at a time. Each segment is compared against every layer in
            ' world units before it is mapped.
            For j = 0 To L - 1
                XX1 = MyST.SurfaceL(j).X
                XX2 = MyST.SurfaceL(j + 1).X
                YY1 = MyST.SurfaceL(j).Y
                YY2 = MyST.SurfaceL(j + 1).Y
                XM1 = (myXo + (XX1 - Myxmin) * VerK * ScaleX)
                yM1 = (MyYo + (YY1 - Myymin) * VerVerK * ScaleY)
                xM2 = (myXo + (XX2 - Myxmin) * VerK * ScaleX)
                yM2 = (MyYo + (YY2 - Myymin) * VerVerK * ScaleY)
                ' Only segments whose X increases are drawn. Vertical or backward segments (XX1 >=
                ' XX2) get no fill in this mode.
                If XX1 < XX2 Then
                    ' Layers are 1-based and taken as ordered downward: layer k spans from EL(k)
                    ' at its top to EL(k+1), or to the bottom for the last layer.
                    For k = 1 To PP
                        YYP1 = Borings(BB).EL(k)
                        ' Clamping to the bottom means a layer lying wholly below the bottom has
                        ' zero height and fills nothing. A layer crossing the bottom is cut off at
                        ' it.
                        YYP1 = Math.Max(YYP1, Plato)
                        ' The last layer has no EL(k+1), so its lower edge is the bottom line
                        ' itself.
                        If k + 1 <= PP Then
                            YYP2 = Borings(BB).EL(k + 1)
                            YYP2 = Math.Max(YYP2, Plato)
                        Else
                            YYP2 = Plato
                        End If
                        yM3 = (MyYo + (YYP1 - Myymin) * VerVerK * ScaleY)
                        yM4 = (MyYo + (YYP2 - Myymin) * VerVerK * ScaleY)

                        ' The band's top is at or below both segment ends, so the whole band lies
                        ' under the ground here. It is filled as a full-width rectangle between
                        ' yM3 and yM4.
                        If YYP1 <= YY1 And YYP1 <= YY2 Then
                            P1.AddLine(XM1, yM3, xM2, yM3)
                            P1.AddLine(xM2, yM3, xM2, yM4)
                            P1.AddLine(xM2, yM4, XM1, yM4)
                            P1.AddLine(XM1, yM4, XM1, yM3)
                            Br.Color = Soils(Borings(BB).Layers(k)).Color
                            myG1.FillPath(Br, P1)
                            P1.Reset()
                        End If

                        ' Rising segment (right end higher). The layer top or bottom may cut the
                        ' ground line somewhere between XX1 and XX2, and each cut needs the X of
                        ' the crossing.
                        If YY2 > YY1 Then
                            ' The top crosses the ground but the bottom lies below the left end.
                            ' The fill follows the ground from the left end up to the crossing,
                            ' runs flat along the top to the right edge, and then drops down the
                            ' band.
                            If YYP1 <= YY2 And YYP1 > YY1 And YYP2 < YY1 Then
                                ' Find_VALinBetweenX is given the elevation and both segment ends.
                                ' Its result is passed through the X transform, so it serves as
                                ' the world X where the segment reaches that elevation.
                                YPerIntonLeft = Mod_Math.Find_VALinBetweenX(YYP1, YY1, XX1, YY2, XX2)
                                XXP1 = (myXo + (YPerIntonLeft - Myxmin) * VerK * ScaleX)
                                P1.AddLine(XM1, yM1, XXP1, yM3)
                                P1.AddLine(XXP1, yM3, xM2, yM3)
                                P1.AddLine(xM2, yM3, xM2, yM4)
                                P1.AddLine(xM2, yM4, XM1, yM4)
                                P1.AddLine(XM1, yM4, XM1, yM3)
                                Br.Color = Soils(Borings(BB).Layers(k)).Color
                                myG1.FillPath(Br, P1)
                                P1.Reset()
                            End If

                            ' Both the top and the bottom of the band cross this rising segment.
                            ' The fill is the quadrilateral between the two crossings and the
                            ' right edge, with its sloped side along the ground.
                            If YYP1 < YY2 And YYP1 > YY1 And YYP2 >= YY1 And YYP2 <= YY2 Then
                                YPerIntonLeft = Mod_Math.Find_VALinBetweenX(YYP1, YY1, XX1, YY2, XX2)
                                XXP1 = (myXo + (YPerIntonLeft - Myxmin) * VerK * ScaleX)
                                YPerIntonRight = Mod_Math.Find_VALinBetweenX(YYP2, YY1, XX1, YY2, XX2)
                                XXP2 = (myXo + (YPerIntonRight - Myxmin) * VerK * ScaleX)
                                P1.AddLine(XXP2, yM4, XXP1, yM3)
                                P1.AddLine(XXP1, yM3, xM2, yM3)
                                P1.AddLine(xM2, yM3, xM2, yM4)
                                P1.AddLine(xM2, yM4, XXP2, yM4)
                                Br.Color = Soils(Borings(BB).Layers(k)).Color
                                myG1.FillPath(Br, P1)
                                P1.Reset()
                            End If

                            ' Only the bottom crosses the segment, and the top is at or above the
                            ' right end. What remains under the ground is the triangle between the
                            ' bottom crossing, the right ground point and the right edge at the
                            ' bottom.
                            If YYP1 >= YY2 And YYP2 >= YY1 And YYP2 < YY2 Then
                                YPerIntonRight = Mod_Math.Find_VALinBetweenX(YYP2, YY1, XX1, YY2, XX2)
                                XXP2 = (myXo + (YPerIntonRight - Myxmin) * VerK * ScaleX)

                                P1.AddLine(XXP2, yM4, xM2, yM2)
                                P1.AddLine(xM2, yM2, xM2, yM4)
                                P1.AddLine(xM2, yM4, XXP2, yM4)
                                Br.Color = Soils(Borings(BB).Layers(k)).Color
                                myG1.FillPath(Br, P1)
                                P1.Reset()
                            End If
                            '__________________________________first layer of sand
                            If k = 1 Then
                                ' Above the first layer, the ground between the segment and the
                                ' layer-1 top is filled with Soils(0). This is the triangle from
                                ' the top's crossing up to the right ground point.
                                If YYP1 >= YY1 And YYP1 < YY2 Then
                                    YPerIntonLeft = Mod_Math.Find_VALinBetweenX(YYP1, YY1, XX1, YY2, XX2)
                                    XXP1 = (myXo + (YPerIntonLeft - Myxmin) * VerK * ScaleX)
                                    P1.AddLine(XXP1, yM3, xM2, yM2)
                                    P1.AddLine(xM2, yM2, xM2, yM3)
                                    P1.AddLine(xM2, yM3, XXP1, yM3)
                                    Br.Color = Soils(0).Color
                                    myG1.FillPath(Br, P1)
                                    P1.Reset()
                                End If
                            End If
                        End If

                        ' The band fully contains the segment's height range: its top is above
                        ' both ends and its bottom is at or below both. The fill runs from the
                        ' sloped ground line down to the band bottom. It holds for rising, falling
                        ' or flat segments.
                        If YYP1 > YY1 And YYP1 > YY2 And YYP2 <= YY2 And YYP2 <= YY1 Then
                            P1.AddLine(XM1, yM1, xM2, yM2)
                            P1.AddLine(xM2, yM2, xM2, yM4)
                            P1.AddLine(xM2, yM4, XM1, yM4)
                            P1.AddLine(XM1, yM4, XM1, yM1)
                            Br.Color = Soils(Borings(BB).Layers(k)).Color
                            myG1.FillPath(Br, P1)
                            P1.Reset()
                        End If

                        ' Falling segment (left end higher). These are mirror images of the rising
                        ' cases, with the crossings measured from the left edge.
                        If YY2 < YY1 Then
                            ' The top crosses the ground and the bottom lies below the right end.
                            ' The fill is flat from the left edge to the crossing, follows the
                            ' ground down to the right end, and then closes along the band bottom.
                            If YYP1 <= YY1 And YYP1 > YY2 And YYP2 < YY2 Then
                                YPerIntonLeft = Mod_Math.Find_VALinBetweenX(YYP1, YY1, XX1, YY2, XX2)
                                XXP1 = (myXo + (YPerIntonLeft - Myxmin) * VerK * ScaleX)
                                P1.AddLine(XM1, yM3, XXP1, yM3)
                                P1.AddLine(XXP1, yM3, xM2, yM2)
                                P1.AddLine(xM2, yM2, xM2, yM4)
                                P1.AddLine(xM2, yM4, XM1, yM4)
                                P1.AddLine(XM1, yM4, XM1, yM3)
                                Br.Color = Soils(Borings(BB).Layers(k)).Color
                                myG1.FillPath(Br, P1)
                                P1.Reset()
                            End If

                            ' Both the top and the bottom cross the falling segment. The fill is
                            ' the quadrilateral on the left edge, bounded by the two crossings
                            ' along the ground.
                            If YYP1 < YY1 And YYP1 > YY2 And YYP2 >= YY2 And YYP2 <= YY1 Then
                                YPerIntonLeft = Mod_Math.Find_VALinBetweenX(YYP1, YY1, XX1, YY2, XX2)
                                XXP1 = (myXo + (YPerIntonLeft - Myxmin) * VerK * ScaleX)

                                YPerIntonRight = Mod_Math.Find_VALinBetweenX(YYP2, YY1, XX1, YY2, XX2)
                                XXP2 = (myXo + (YPerIntonRight - Myxmin) * VerK * ScaleX)
                                P1.AddLine(XM1, yM3, XXP1, yM3)
                                P1.AddLine(XXP1, yM3, XXP2, yM4)
                                P1.AddLine(XXP2, yM4, XM1, yM4)
                                P1.AddLine(XM1, yM4, XM1, yM3)
                                Br.Color = Soils(Borings(BB).Layers(k)).Color
                                myG1.FillPath(Br, P1)
                                P1.Reset()
                            End If

                            ' Only the bottom crosses, and the top is at or above the left end.
                            ' The fill is the triangle between the left ground point, the bottom
                            ' crossing and the left edge at the bottom.
                            If YYP1 >= YY1 And YYP2 >= YY2 And YYP2 < YY1 Then
                                YPerIntonRight = Mod_Math.Find_VALinBetweenX(YYP2, YY1, XX1, YY2, XX2)
                                XXP2 = (myXo + (YPerIntonRight - Myxmin) * VerK * ScaleX)
                                P1.AddLine(XM1, yM1, XXP2, yM4)
                                P1.AddLine(XXP2, yM4, XM1, yM4)
                                P1.AddLine(XM1, yM4, XM1, yM1)

                                Br.Color = Soils(Borings(BB).Layers(k)).Color
                                myG1.FillPath(Br, P1)
                                P1.Reset()
                            End If
                            '__________________________first layer of sand
                            If k = 1 Then
                                ' Soils(0) fill for a falling segment: the triangle between the
                                ' left ground point, the first layer's top crossing and the left
                                ' edge at that top.
                                If YYP1 >= YY2 And YYP1 < YY1 Then
                                    YPerIntonLeft = Mod_Math.Find_VALinBetweenX(YYP1, YY1, XX1, YY2, XX2)
                                    XXP1 = (myXo + (YPerIntonLeft - Myxmin) * VerK * ScaleX)
                                    P1.AddLine(XM1, yM1, XXP1, yM3)
                                    P1.AddLine(XXP1, yM3, XM1, yM3)
                                    P1.AddLine(XM1, yM3, XM1, yM1)
                                    Br.Color = Soils(0).Color
                                    myG1.FillPath(Br, P1)
                                    P1.Reset()
                                End If
                            End If

                        End If

                        ' The first layer's top lies below both ends. The strip between the sloped
                        ' ground and that top is filled with Soils(0). This is checked once per
                        ' segment, because k = 1 only once.
                        If YYP1 < YY1 And YYP1 < YY2 And k = 1 Then
                            P1.AddLine(XM1, yM1, xM2, yM2)
                            P1.AddLine(xM2, yM2, xM2, yM3)
                            P1.AddLine(xM2, yM3, XM1, yM3)
                            P1.AddLine(XM1, yM3, XM1, yM1)
                            Br.Color = Soils(0).Color
                            myG1.FillPath(Br, P1)
                            P1.Reset()
                        End If

                    Next k
                End If
            Next j
            'here we draw the wall /width
            XX1 = MyW.X
            ' The wall top is treated as one more flat segment at MyW.Top, spanning X to X+W. It
            ' runs through the same band logic, so the soil layers continue across the wall.
            XX2 = MyW.X + MyW.W
            YY1 = MyW.Top
            YY2 = MyW.Top
            XM1 = (myXo + (XX1 - Myxmin) * VerK * ScaleX)
            yM1 = (MyYo + (YY1 - Myymin) * VerVerK * ScaleY)
            xM2 = (myXo + (XX2 - Myxmin) * VerK * ScaleX)
            yM2 = (MyYo + (YY2 - Myymin) * VerVerK * ScaleY)
            ' Needs a positive wall width. With W <= 0, nothing is drawn across the wall.
            If XX1 < XX2 Then
                For k = 1 To PP
                    YYP1 = Borings(BB).EL(k)
                    YYP1 = Math.Max(YYP1, Plato)
                    If k + 1 <= PP Then
                        YYP2 = Borings(BB).EL(k + 1)
                        YYP2 = Math.Max(YYP2, Plato)
                    Else
                        YYP2 = Plato
                    End If
                    yM3 = (MyYo + (YYP1 - Myymin) * VerVerK * ScaleY)
                    yM4 = (MyYo + (YYP2 - Myymin) * VerVerK * ScaleY)

                    If YYP1 <= YY1 And YYP1 <= YY2 Then
                        P1.AddLine(XM1, yM3, xM2, yM3)
                        P1.AddLine(xM2, yM3, xM2, yM4)
                        P1.AddLine(xM2, yM4, XM1, yM4)
                        P1.AddLine(XM1, yM4, XM1, yM3)

                        Br.Color = Soils(Borings(BB).Layers(k)).Color
                        myG1.FillPath(Br, P1)
                        P1.Reset()
                    End If

                    ' With YY1 equal to YY2, neither the rising nor the falling branch can match
                    ' for the wall. Only the full-band, band-above and Soils(0) strip cases below
                    ' can fill here.
                    If YY2 > YY1 Then
                        If YYP1 <= YY2 And YYP1 > YY1 And YYP2 < YY1 Then
                            YPerIntonLeft = Mod_Math.Find_VALinBetweenX(YYP1, YY1, XX1, YY2, XX2)
                            XXP1 = (myXo + (YPerIntonLeft - Myxmin) * VerK * ScaleX)
                            P1.AddLine(XM1, yM1, XXP1, yM3)
                            P1.AddLine(XXP1, yM3, xM2, yM3)
                            P1.AddLine(xM2, yM3, xM2, yM4)
                            P1.AddLine(xM2, yM4, XM1, yM4)
                            P1.AddLine(XM1, yM4, XM1, yM3)
                            Br.Color = Soils(Borings(BB).Layers(k)).Color
                            myG1.FillPath(Br, P1)
                            P1.Reset()
                        End If

                        If YYP1 < YY2 And YYP1 > YY1 And YYP2 >= YY1 And YYP2 <= YY2 Then
                            YPerIntonLeft = Mod_Math.Find_VALinBetweenX(YYP1, YY1, XX1, YY2, XX2)
                            XXP1 = (myXo + (YPerIntonLeft - Myxmin) * VerK * ScaleX)
                            YPerIntonRight = Mod_Math.Find_VALinBetweenX(YYP2, YY1, XX1, YY2, XX2)
                            XXP2 = (myXo + (YPerIntonRight - Myxmin) * VerK * ScaleX)
                            P1.AddLine(XXP2, yM4, XXP1, yM3)
                            P1.AddLine(XXP1, yM3, xM2, yM3)
                            P1.AddLine(xM2, yM3, xM2, yM4)
                            P1.AddLine(xM2, yM4, XXP2, yM4)
                            Br.Color = Soils(Borings(BB).Layers(k)).Color
                            myG1.FillPath(Br, P1)
                            P1.Reset()
                        End If

                        If YYP1 >= YY2 And YYP2 >= YY1 And YYP2 < YY2 Then
                            YPerIntonRight = Mod_Math.Find_VALinBetweenX(YYP2, YY1, XX1, YY2, XX2)
                            XXP2 = (myXo + (YPerIntonRight - Myxmin) * VerK * ScaleX)

                            P1.AddLine(XXP2, yM4, xM2, yM2)
                            P1.AddLine(xM2, yM2, xM2, yM4)
                            P1.AddLine(xM2, yM4, XXP2, yM4)
                            Br.Color = Soils(Borings(BB).Layers(k)).Color
                            myG1.FillPath(Br, P1)
                            P1.Reset()
                        End If
                        '___________________first layer!!
                        If k = 1 Then
                            If YYP1 >= YY1 And YYP1 < YY2 Then
                                YPerIntonLeft = Mod_Math.Find_VALinBetweenX(YYP1, YY1, XX1, YY2, XX2)
                                XXP1 = (myXo + (YPerIntonLeft - Myxmin) * VerK * ScaleX)
                                P1.AddLine(XXP1, yM3, xM2, yM2)
                                P1.AddLine(xM2, yM2, xM2, yM3)
                                P1.AddLine(xM2, yM3, XXP1, yM3)
                                Br.Color = Soils(0).Color
                                myG1.FillPath(Br, P1)
                                P1.Reset()
                            End If
                        End If
                    End If

                    ' The band straddles the wall top. It is filled from the wall top down to the
                    ' band bottom.
                    If YYP1 > YY1 And YYP1 > YY2 And YYP2 <= YY2 And YYP2 <= YY1 Then
                        P1.AddLine(XM1, yM1, xM2, yM2)
                        P1.AddLine(xM2, yM2, xM2, yM4)
                        P1.AddLine(xM2, yM4, XM1, yM4)
                        P1.AddLine(XM1, yM4, XM1, yM1)

                        Br.Color = Soils(Borings(BB).Layers(k)).Color
                        myG1.FillPath(Br, P1)
                        P1.Reset()
                    End If

                    If YY2 < YY1 Then
                        If YYP1 <= YY1 And YYP1 > YY2 And YYP2 < YY2 Then
                            YPerIntonLeft = Mod_Math.Find_VALinBetweenX(YYP1, YY1, XX1, YY2, XX2)
                            XXP1 = (myXo + (YPerIntonLeft - Myxmin) * VerK * ScaleX)
                            P1.AddLine(XM1, yM3, XXP1, yM3)
                            P1.AddLine(XXP1, yM3, xM2, yM2)
                            P1.AddLine(xM2, yM2, xM2, yM4)
                            P1.AddLine(xM2, yM4, XM1, yM4)
                            P1.AddLine(XM1, yM4, XM1, yM3)
                            Br.Color = Soils(Borings(BB).Layers(k)).Color
                            myG1.FillPath(Br, P1)
                            P1.Reset()
                        End If

                        If YYP1 < YY1 And YYP1 > YY2 And YYP2 >= YY2 And YYP2 <= YY1 Then
                            YPerIntonLeft = Mod_Math.Find_VALinBetweenX(YYP1, YY1, XX1, YY2, XX2)
                            XXP1 = (myXo + (YPerIntonLeft - Myxmin) * VerK * ScaleX)

                            YPerIntonRight = Mod_Math.Find_VALinBetweenX(YYP2, YY1, XX1, YY2, XX2)
                            XXP2 = (myXo + (YPerIntonRight - Myxmin) * VerK * ScaleX)
                            P1.AddLine(XM1, yM3, XXP1, yM3)
                            P1.AddLine(XXP1, yM3, XXP2, yM4)
                            P1.AddLine(XXP2, yM4, XM1, yM4)
                            P1.AddLine(XM1, yM4, XM1, yM3)
                            Br.Color = Soils(Borings(BB).Layers(k)).Color
                            myG1.FillPath(Br, P1)
                            P1.Reset()
                        End If

                        If YYP1 >= YY1 And YYP2 >= YY2 And YYP2 < YY1 Then
                            YPerIntonRight = Mod_Math.Find_VALinBetweenX(YYP2, YY1, XX1, YY2, XX2)
                            XXP2 = (myXo + (YPerIntonRight - Myxmin) * VerK * ScaleX)
                            P1.AddLine(XM1, yM1, XXP2, yM4)
                            P1.AddLine(XXP2, yM4, XM1, yM4)
                            P1.AddLine(XM1, yM4, XM1, yM1)
                            Br.Color = Soils(Borings(BB).Layers(k)).Color
                            myG1.FillPath(Br, P1)
                            P1.Reset()
                        End If

                        '___________________first layer!!
                        If k = 1 Then
                            If YYP1 >= YY2 And YYP1 < YY1 Then
                                YPerIntonLeft = Mod_Math.Find_VALinBetweenX(YYP1, YY1, XX1, YY2, XX2)
                                XXP1 = (myXo + (YPerIntonLeft - Myxmin) * VerK * ScaleX)
                                P1.AddLine(XM1, yM1, XXP1, yM3)
                                P1.AddLine(XXP1, yM3, XM1, yM3)
                                P1.AddLine(XM1, yM3, XM1, yM1)
                                Br.Color = Soils(0).Color
                                myG1.FillPath(Br, P1)
                                P1.Reset()

                            End If
                        End If
                    End If

                    ' Soils(0) fills the space between the wall top and the first layer when that
                    ' layer starts below the wall top.
                    If YYP1 < YY1 And YYP1 < YY2 And k = 1 Then
                        P1.AddLine(XM1, yM1, xM2, yM2)
                        P1.AddLine(xM2, yM2, xM2, yM3)
                        P1.AddLine(xM2, yM3, XM1, yM3)
                        P1.AddLine(XM1, yM3, XM1, yM1)
                        Br.Color = Soils(0).Color
                        myG1.FillPath(Br, P1)
                        P1.Reset()
                    End If
                Next k
            End If

            '__________________RIGHT WALL____________________

            L = MyST.SurfaceR.GetUpperBound(0)
            ' Right profile, handled exactly like the left. It uses the same world-unit tests and
            ' reads the same boring's layers.
            For j = 0 To L - 1
                XX1 = MyST.SurfaceR(j).X
                XX2 = MyST.SurfaceR(j + 1).X
                YY1 = MyST.SurfaceR(j).Y
                YY2 = MyST.SurfaceR(j + 1).Y
                XM1 = (myXo + (XX1 - Myxmin) * VerK * ScaleX)
                yM1 = (MyYo + (YY1 - Myymin) * VerVerK * ScaleY)
                xM2 = (myXo + (XX2 - Myxmin) * VerK * ScaleX)
                yM2 = (MyYo + (YY2 - Myymin) * VerVerK * ScaleY)
                ' The first right segment's left edge is moved 3 device units toward smaller X.
                ' Its fills then overlap the wall strip instead of leaving a hairline after
                ' rounding. This applies only to fills that use XM1.
                If j = 0 Then XM1 = XM1 - 3
                ' As on the left, only segments whose X increases are filled.
                If XX1 < XX2 Then
                    For k = 1 To PP
                        YYP1 = Borings(BB).EL(k)
                        YYP1 = Math.Max(YYP1, Plato)
                        If k + 1 <= PP Then
                            YYP2 = Borings(BB).EL(k + 1)
                            YYP2 = Math.Max(YYP2, Plato)
                        Else
                            YYP2 = Plato
                        End If
                        yM3 = (MyYo + (YYP1 - Myymin) * VerVerK * ScaleY)
                        yM4 = (MyYo + (YYP2 - Myymin) * VerVerK * ScaleY)

                        ' Full-width band under the ground, as in the left-profile case.
                        If YYP1 <= YY1 And YYP1 <= YY2 Then
                            P1.AddLine(XM1, yM3, xM2, yM3)
                            P1.AddLine(xM2, yM3, xM2, yM4)
                            P1.AddLine(xM2, yM4, XM1, yM4)
                            P1.AddLine(XM1, yM4, XM1, yM3)
                            Br.Color = Soils(Borings(BB).Layers(k)).Color
                            myG1.FillPath(Br, P1)
                            P1.Reset()
                        End If

                        ' Rising right-profile segment: the same crossing cases as on the left,
                        ' using Find_VALinBetweenX for the cut X values.
                        If YY2 > YY1 Then
                            If YYP1 <= YY2 And YYP1 > YY1 And YYP2 < YY1 Then
                                YPerIntonLeft = Mod_Math.Find_VALinBetweenX(YYP1, YY1, XX1, YY2, XX2)
                                XXP1 = (myXo + (YPerIntonLeft - Myxmin) * VerK * ScaleX)
                                P1.AddLine(XM1, yM1, XXP1, yM3)
                                P1.AddLine(XXP1, yM3, xM2, yM3)
                                P1.AddLine(xM2, yM3, xM2, yM4)
                                P1.AddLine(xM2, yM4, XM1, yM4)
                                P1.AddLine(XM1, yM4, XM1, yM3)
                                Br.Color = Soils(Borings(BB).Layers(k)).Color
                                myG1.FillPath(Br, P1)
                                P1.Reset()
                            End If

                            If YYP1 < YY2 And YYP1 > YY1 And YYP2 >= YY1 And YYP2 <= YY2 Then
                                YPerIntonLeft = Mod_Math.Find_VALinBetweenX(YYP1, YY1, XX1, YY2, XX2)
                                XXP1 = (myXo + (YPerIntonLeft - Myxmin) * VerK * ScaleX)
                                YPerIntonRight = Mod_Math.Find_VALinBetweenX(YYP2, YY1, XX1, YY2, XX2)
                                XXP2 = (myXo + (YPerIntonRight - Myxmin) * VerK * ScaleX)
                                P1.AddLine(XXP2, yM4, XXP1, yM3)
                                P1.AddLine(XXP1, yM3, xM2, yM3)
                                P1.AddLine(xM2, yM3, xM2, yM4)
                                P1.AddLine(xM2, yM4, XXP2, yM4)
                                Br.Color = Soils(Borings(BB).Layers(k)).Color
                                myG1.FillPath(Br, P1)
                                P1.Reset()
                            End If

                            If YYP1 >= YY2 And YYP2 >= YY1 And YYP2 < YY2 Then
                                YPerIntonRight = Mod_Math.Find_VALinBetweenX(YYP2, YY1, XX1, YY2, XX2)
                                XXP2 = (myXo + (YPerIntonRight - Myxmin) * VerK * ScaleX)

                                P1.AddLine(XXP2, yM4, xM2, yM2)
                                P1.AddLine(xM2, yM2, xM2, yM4)
                                P1.AddLine(xM2, yM4, XXP2, yM4)
                                Br.Color = Soils(Borings(BB).Layers(k)).Color
                                myG1.FillPath(Br, P1)
                                P1.Reset()
                            End If

                            '__________________________first layer of sand
                            If k = 1 Then
                                If YYP1 >= YY1 And YYP1 < YY2 Then
                                    YPerIntonLeft = Mod_Math.Find_VALinBetweenX(YYP1, YY1, XX1, YY2, XX2)
                                    XXP1 = (myXo + (YPerIntonLeft - Myxmin) * VerK * ScaleX)
                                    P1.AddLine(XXP1, yM3, xM2, yM2)
                                    P1.AddLine(xM2, yM2, xM2, yM3)
                                    P1.AddLine(xM2, yM3, XXP1, yM3)
                                    Br.Color = Soils(0).Color
                                    myG1.FillPath(Br, P1)
                                    P1.Reset()
                                End If
                            End If
                        End If

                        ' The band contains the segment's whole height range, so the fill runs
                        ' from the ground line down to the band bottom.
                        If YYP1 > YY1 And YYP1 > YY2 And YYP2 <= YY2 And YYP2 <= YY1 Then
                            P1.AddLine(XM1, yM1, xM2, yM2)
                            P1.AddLine(xM2, yM2, xM2, yM4)
                            P1.AddLine(xM2, yM4, XM1, yM4)
                            P1.AddLine(XM1, yM4, XM1, yM1)
                            Br.Color = Soils(Borings(BB).Layers(k)).Color
                            myG1.FillPath(Br, P1)
                            P1.Reset()
                        End If

                        ' Falling right-profile segment, mirroring the rising cases.
                        If YY2 < YY1 Then
                            If YYP1 <= YY1 And YYP1 > YY2 And YYP2 < YY2 Then
                                YPerIntonLeft = Mod_Math.Find_VALinBetweenX(YYP1, YY1, XX1, YY2, XX2)
                                XXP1 = (myXo + (YPerIntonLeft - Myxmin) * VerK * ScaleX)
                                P1.AddLine(XM1, yM3, XXP1, yM3)
                                P1.AddLine(XXP1, yM3, xM2, yM2)
                                P1.AddLine(xM2, yM2, xM2, yM4)
                                P1.AddLine(xM2, yM4, XM1, yM4)
                                P1.AddLine(XM1, yM4, XM1, yM3)
                                Br.Color = Soils(Borings(BB).Layers(k)).Color
                                myG1.FillPath(Br, P1)
                                P1.Reset()
                            End If

                            If YYP1 < YY1 And YYP1 > YY2 And YYP2 >= YY2 And YYP2 <= YY1 Then
                                YPerIntonLeft = Mod_Math.Find_VALinBetweenX(YYP1, YY1, XX1, YY2, XX2)
                                XXP1 = (myXo + (YPerIntonLeft - Myxmin) * VerK * ScaleX)

                                YPerIntonRight = Mod_Math.Find_VALinBetweenX(YYP2, YY1, XX1, YY2, XX2)
                                XXP2 = (myXo + (YPerIntonRight - Myxmin) * VerK * ScaleX)
                                P1.AddLine(XM1, yM3, XXP1, yM3)
                                P1.AddLine(XXP1, yM3, XXP2, yM4)
                                P1.AddLine(XXP2, yM4, XM1, yM4)
                                P1.AddLine(XM1, yM4, XM1, yM3)
                                Br.Color = Soils(Borings(BB).Layers(k)).Color
                                myG1.FillPath(Br, P1)
                                P1.Reset()
                            End If

                            If YYP1 >= YY1 And YYP2 >= YY2 And YYP2 < YY1 Then
                                YPerIntonRight = Mod_Math.Find_VALinBetweenX(YYP2, YY1, XX1, YY2, XX2)
                                XXP2 = (myXo + (YPerIntonRight - Myxmin) * VerK * ScaleX)
                                P1.AddLine(XM1, yM1, XXP2, yM4)
                                P1.AddLine(XXP2, yM4, XM1, yM4)
                                P1.AddLine(XM1, yM4, XM1, yM1)

                                Br.Color = Soils(Borings(BB).Layers(k)).Color
                                myG1.FillPath(Br, P1)
                                P1.Reset()
                            End If
                            '__________________________first layer of sand
                            If k = 1 Then
                                If YYP1 >= YY2 And YYP1 < YY1 Then
                                    YPerIntonLeft = Mod_Math.Find_VALinBetweenX(YYP1, YY1, XX1, YY2, XX2)
                                    XXP1 = (myXo + (YPerIntonLeft - Myxmin) * VerK * ScaleX)
                                    P1.AddLine(XM1, yM1, XXP1, yM3)
                                    P1.AddLine(XXP1, yM3, XM1, yM3)
                                    P1.AddLine(XM1, yM3, XM1, yM1)
                                    Br.Color = Soils(0).Color
                                    myG1.FillPath(Br, P1)
                                    P1.Reset()
                                End If
                            End If
                        End If

                        ' Soils(0) strip between the right ground line and a first layer that
                        ' starts below both ends.
                        If YYP1 < YY1 And YYP1 < YY2 And k = 1 Then
                            P1.AddLine(XM1, yM1, xM2, yM2)
                            P1.AddLine(xM2, yM2, xM2, yM3)
                            P1.AddLine(xM2, yM3, XM1, yM3)
                            P1.AddLine(XM1, yM3, XM1, yM1)
                            Br.Color = Soils(0).Color
                            myG1.FillPath(Br, P1)
                            P1.Reset()
                        End If
                    Next k
                End If
            Next j
        End If
        Finally
            ' The path, brush and pen are released even if a lookup or fill throws partway
            ' through.
            P1.Dispose()
            Br.Dispose()
            PenAxisPGConsolidometr.Dispose()
        End Try
    End Sub
End Module
