' Paints the soil layers of one boring as filled bands beneath a ground profile made of a left
' surface, the wall's top and a right surface, and sets a detection rectangle over the whole plot.
' World coordinates map to pixels as (X - Xmin) * ScaleX across and (Ymax - Y) * ScaleY down, so
' higher elevations appear higher on screen. With one layer, each profile segment becomes a
' trapezoid filled down to the plot bottom. With several layers, each segment is split by the
' layer elevations into rectangles, trapezoids and triangles, chosen by where a layer's top and
' bottom fall against the segment's end heights. The detection path is filled before any drawing
' and passed to Generate_DetectionPathDrawCoordinates at the end.
Imports System.Drawing.Drawing2D
Partial Module MOD_NewDrawingFunctions
    ''' <summary>
    ''' Draws onto g for the boring at index MyBindex in ModBorings.Borings, using the colours in
    ''' Soils. The left profile comes from MyST.SurfaceL, which the wall outline R can extend, and
    ''' the right profile comes from MyST.SurfaceR. DP is overwritten, not added to.
    ''' </summary>
    Public Sub DrawLayers_SPRITE(ByRef g As Graphics, ByRef MyST As ModMain.Stage, ByRef MyW As Wall, ByRef MyG As GraphSetting, ByRef MyI As ProjectInformation, _
                          ByRef StartPixelX As Integer, ByRef StartPixelY As Integer, ByRef MyBindex As Integer, ByRef R As RT_Wall, ByRef DP As DetectionPath)

        ' SpriteX and SpriteY are never assigned in this method, so they keep the Integer default
        ' 0 and add no pixel offset to any point.
        Dim SpriteX, SpriteY As Integer
        Dim xx() As Double
        Dim j, i, si, nl As Integer
        Dim bi As Integer = MyBindex 'active boring index
        ' Plot bottom elevation: every layer boundary is clamped up to it, and no fill reaches
        ' below its pixel row.
        Dim bottom As Double = MyI.Bottom 'axes+- info

        '1.PLOT LAYERS IN SOIL SURFACE
        Dim GP As New GraphicsPath
        ' Pixels per world unit along each axis; every world-to-pixel conversion below multiplies
        ' by these.
        Dim sx As Double = MyG.ScaleX
        Dim sy As Double = MyG.ScaleY
        Dim k, m As Integer
        Dim x, y As Double
        Dim MySolidBrush As SolidBrush = New SolidBrush(Color.Black)
        Dim MyPen As New Pen(Color.Red)
        MyPen.Width = 3.0#

        ' k = 1 keeps x growing to the right, while m = -1 flips y so pixel rows grow as elevation
        ' falls, measured from the top-left world corner (Xmin, Ymax). Example: Ymax = 10, sy = 20
        ' and an elevation of 4 give (4 - 10) * -1 * 20 = 120 pixels down.
        k = 1 : x = MyG.Xmin : m = -1 : y = MyG.Ymax

        ' The detection path is a rectangle over the whole plot, held in pixels relative to its
        ' own top-left corner; that corner's world position goes in ActualX and ActualY.
        DP.Handle.X = 0
        DP.Handle.Y = 0

        DP.ActualX = MyG.Xmin
        DP.ActualY = MyG.Ymax

        ReDim DP.X(3)
        ReDim DP.Y(3)

        ' Corners run clockwise from the top-left: (0,0), (width,0), (width,height), (0,height).
        ' Example: Xmin = 0, Xmax = 30 and sx = 10 give a width of 300 pixels.
        DP.X(0) = 0
        DP.X(1) = CInt(sx * (MyG.Xmax - MyG.Xmin))
        DP.X(2) = DP.X(1)
        DP.X(3) = DP.X(0)

        DP.Y(0) = 0
        DP.Y(1) = 0
        DP.Y(2) = CInt(sy * (MyG.Ymax - MyG.Ymin))
        DP.Y(3) = DP.Y(2)

        ' MyDpoint is a separate array filled from the left surface, so the ReDim Preserve calls
        ' below resize only MyDpoint and leave MyST.SurfaceL at its own length.
        j = MyST.SurfaceL.GetUpperBound(0)
        Dim x1, x2, x3, x4, y1, y2, y3, y4 As Integer
        Dim xL, xR, yL, yR, xd1, xd2 As Double
        Dim MyDpoint(j) As Dpoint
        Dim foundX As Boolean
        Dim ym1, yp1 As Double
        For i = 0 To j
            MyDpoint(i) = MyST.SurfaceL(i)
        Next i

        ' For wall type 7 the left profile is extended to the right. If the outline's points 1 and
        ' 2 share an elevation and point 2 lies right of the wall's X, the outline is intersected
        ' at the elevation of the last left-surface point. Each hit left of the right surface's
        ' first x is appended at that elevation, then outline point 2 is appended. In every type 7
        ' case, the first right-surface point then closes the profile.
        If MyW.WallType = 7 Then
            If R.y(1) = R.y(2) And R.x(2) > MyW.X Then
                ' xx is filled by this call, and its entries are read only when the call returns
                ' True.
                foundX = Inter_ClosedPath_MultiYatX(R.y, R.x, xx, MyDpoint(j).Y, False)
                If foundX = True Then
                    For i = 0 To xx.GetUpperBound(0)
                        If xx(i) < MyST.SurfaceR(0).X Then
                            j = j + 1
                            ReDim Preserve MyDpoint(j)
                            ' Each appended point reuses the previous point's elevation, so these
                            ' additions form a flat run.
                            MyDpoint(j).X = xx(i) : MyDpoint(j).Y = MyDpoint(j - 1).Y
                        End If
                    Next i
                    j = j + 1
                    ReDim Preserve MyDpoint(j)
                    MyDpoint(j).X = R.x(2) : MyDpoint(j).Y = R.y(2)
                End If

            End If
            'FIND THE INTERSECTION OF THE WALL WITH THE AXES TO ADD TO THE SURFACE
            j = j + 1
            ReDim Preserve MyDpoint(j)
            MyDpoint(j) = MyST.SurfaceR(0)
        End If

        ' Pixel row of the plot bottom, where every one-layer fill ends.
        y4 = CInt(SpriteY + ((bottom - y) * m) * sy)
        ' The layer count picks the branch: 1 gives single-colour trapezoids and more than 1 gives
        ' the per-layer shapes below. A count of 0 or less draws no soil at all, only the
        ' detection path.
        nl = ModBorings.Borings(bi).Nlayers

        ' Each left-profile segment from point i to point i + 1 becomes a four-sided polygon:
        ' along the surface, down the right edge to the bottom row, back across, and up the left
        ' edge. Since nl is 1 here, every polygon takes the colour of Soils(Layers(1)).
        If nl = 1 Then 'ONE LAYR CASE

            For i = 0 To j - 1
                nl = ModBorings.Borings(bi).Nlayers
                If nl = 1 Then
                    x1 = CInt(SpriteX + ((MyDpoint(i).X - x) * k) * sx)
                    y1 = CInt(SpriteY + ((MyDpoint(i).Y - y) * m) * sy)
                    x2 = CInt(SpriteX + ((MyDpoint(i + 1).X - x) * k) * sx)
                    y2 = CInt(SpriteY + ((MyDpoint(i + 1).Y - y) * m) * sy)
                    GP.AddLine(x1, y1, x2, y2)
                    GP.AddLine(x2, y2, x2, y4)
                    GP.AddLine(x2, y4, x1, y4)
                    GP.AddLine(x1, y4, x1, y1)
                    MySolidBrush.Color = Soils(ModBorings.Borings(bi).Layers(nl)).Color
                    g.FillPath(MySolidBrush, GP)
                    ' Reset empties the figure, so the next segment starts a new polygon instead
                    ' of joining the one just filled.
                    GP.Reset()
                End If

            Next i
            ' After the last profile point, a flat strip at that point's elevation runs to the
            ' wall's right edge MyW.X + MyW.W and is filled the same way, covering the wall span.
            If nl = 1 Then
                x1 = CInt(SpriteX + ((MyDpoint(j).X - x) * k) * sx)
                y1 = CInt(SpriteY + ((MyDpoint(j).Y - y) * m) * sy)
                x2 = CInt(SpriteX + ((MyW.X + MyW.W - x) * k) * sx)
                y2 = y1
                GP.AddLine(x1, y1, x2, y2)
                GP.AddLine(x2, y2, x2, y4)
                GP.AddLine(x2, y4, x1, y4)
                GP.AddLine(x1, y4, x1, y1)
                MySolidBrush.Color = Soils(ModBorings.Borings(bi).Layers(nl)).Color
                g.FillPath(MySolidBrush, GP)
                GP.Reset()
            End If

            ' The right surface is filled segment by segment in the same way, down to the same
            ' bottom row.
            j = MyST.SurfaceR.GetUpperBound(0)
            y4 = CInt(SpriteY + ((bottom - y) * m) * sy)

            For i = 0 To j - 1
                nl = ModBorings.Borings(bi).Nlayers
                If nl = 1 Then
                    x1 = CInt(SpriteX + ((MyST.SurfaceR(i).X - x) * k) * sx)
                    y1 = CInt(SpriteY + ((MyST.SurfaceR(i).Y - y) * m) * sy)
                    x2 = CInt(SpriteX + ((MyST.SurfaceR(i + 1).X - x) * k) * sx)
                    y2 = CInt(SpriteY + ((MyST.SurfaceR(i + 1).Y - y) * m) * sy)
                    GP.AddLine(x1, y1, x2, y2)
                    GP.AddLine(x2, y2, x2, y4)
                    GP.AddLine(x2, y4, x1, y4)
                    GP.AddLine(x1, y4, x1, y1)
                    MySolidBrush.Color = Soils(ModBorings.Borings(bi).Layers(nl)).Color
                    g.FillPath(MySolidBrush, GP)
                    GP.Reset()
                End If

            Next i

        End If
        GP.Reset()

        ' Multi-layer branch. Within a segment, layer i is bounded above by EL(i) and below by
        ' EL(i + 1), or by the plot bottom for the last layer, with both values clamped up to
        ' bottom. Only segments whose x increases are drawn, so vertical or backward steps in the
        ' profile add nothing. Each test below fills its own polygon, in layer order, and later
        ' fills paint over earlier ones where they overlap.
        If nl > 1 Then
            j = MyDpoint.GetUpperBound(0)

            For si = 0 To j - 1 'BIG LOOP of surface
                ' xL, yL and xR, yR are the segment's world end points; x1, y1 and x2, y2 are the
                ' same points in pixels.
                xL = MyDpoint(si).X : xR = MyDpoint(si + 1).X : yL = MyDpoint(si).Y : yR = MyDpoint(si + 1).Y

                x1 = CInt(SpriteX + ((xL - x) * k) * sx)
                y1 = CInt(SpriteY + ((yL - y) * m) * sy)
                x2 = CInt(SpriteX + ((xR - x) * k) * sx)
                y2 = CInt(SpriteY + ((yR - y) * m) * sy)

                If xL < xR Then 'UP

                    ' Layer indices run from 1 to nl. EL and Layers are read at these positions,
                    ' and Layers(i) picks the entry of Soils whose colour fills layer i.
                    For i = 1 To nl

                        ' Example: with bottom = -10 and EL(i) = -12, ym1 is clamped to -10. A
                        ' layer lying wholly below the plot bottom therefore gets y3 equal to y4
                        ' and zero height.
                        ym1 = ModBorings.Borings(bi).EL(i)
                        ym1 = Math.Max(ym1, bottom)

                        If (i + 1 <= nl) Then
                            yp1 = ModBorings.Borings(bi).EL(i + 1)
                            yp1 = Math.Max(yp1, bottom)
                        Else
                            yp1 = bottom
                        End If

                        y3 = CInt(SpriteY + ((ym1 - y) * m) * sy)
                        y4 = CInt(SpriteY + ((yp1 - y) * m) * sy)

                        ' When the layer top lies at or below both segment ends, the layer spans
                        ' the full segment width, so a rectangle from row y3 to row y4 is filled.
                        If ym1 <= yL And ym1 <= yR Then
                            ' draws a parallepiped
                            GP.AddLine(x1, y3, x2, y3)
                            GP.AddLine(x2, y3, x2, y4)
                            GP.AddLine(x2, y4, x1, y4)
                            GP.AddLine(x1, y4, x1, y3)
                            MySolidBrush.Color = Soils(ModBorings.Borings(bi).Layers(i)).Color
                            g.FillPath(MySolidBrush, GP)
                            GP.Reset()
                        End If

                        ' Rising segment. Example: yL = 2, yR = 6, ym1 = 4 and yp1 = 1 fail the
                        ' rectangle test (4 > 2) and the full-crossing test (4 < 6), and match
                        ' case 1. There the surface meets the layer top inside the segment, at the
                        ' x that Find_VALinBetweenX returns from the segment's end points.
                        If yR > yL Then
                            ' CASE 1 SHAPE
                            If ym1 <= yR And ym1 > yL And yp1 < yL Then ' the case of 1 of the y of the layer is inside the slope
                                xd1 = Find_VALinBetweenX(ym1, yL, xL, yR, xR)
                                x3 = CInt(SpriteX + ((xd1 - x) * k) * sx)

                                ' The outline follows the surface from the left end to x3, runs
                                ' along the layer top to the right edge, then goes down to the
                                ' layer bottom and back left; FillPath closes the open figure when
                                ' filling.
                                GP.AddLine(x1, y1, x3, y3)
                                GP.AddLine(x3, y3, x2, y3)
                                GP.AddLine(x2, y3, x2, y4)
                                GP.AddLine(x2, y4, x1, y4)
                                GP.AddLine(x1, y4, x1, y3)
                                MySolidBrush.Color = Soils(ModBorings.Borings(bi).Layers(i)).Color
                                g.FillPath(MySolidBrush, GP)
                                GP.Reset()
                            End If
                            ' CASE 2 SHAPE

                            If ym1 < yR And ym1 > yL And yp1 >= yL And yp1 <= yR Then ' the case of 1 of the y of the layer is inside the slope
                                ' Case 2: the layer's top and bottom both lie within the segment's
                                ' height range. The surface is cut twice, at x3 where it reaches
                                ' the top and at x4 where it reaches the bottom, and the shape
                                ' runs up the surface between them and then across to the right
                                ' edge.
                                xd1 = Find_VALinBetweenX(ym1, yL, xL, yR, xR) : x3 = CInt(SpriteX + ((xd1 - x) * k) * sx)
                                xd2 = Find_VALinBetweenX(yp1, yL, xL, yR, xR) : x4 = CInt(SpriteX + ((xd2 - x) * k) * sx)

                                GP.AddLine(x4, y4, x3, y3)  'the possible 2 and three case
                                GP.AddLine(x3, y3, x2, y3)
                                GP.AddLine(x2, y3, x2, y4)
                                GP.AddLine(x2, y4, x4, y4)
                                MySolidBrush.Color = Soils(ModBorings.Borings(bi).Layers(i)).Color
                                g.FillPath(MySolidBrush, GP)
                                GP.Reset()
                            End If

                            ' CASE 5 SHAPE
                            If ym1 >= yR And yp1 >= yL And yp1 < yR Then ' the case of 1 of the y of the layer is inside the slope
                                ' Case 5: the layer top is at or above the right end and its
                                ' bottom is inside the range, so only the piece right of x4 and
                                ' under the surface belongs to this layer.
                                xd2 = Find_VALinBetweenX(yp1, yL, xL, yR, xR) : x4 = CInt(SpriteX + ((xd2 - x) * k) * sx)

                                GP.AddLine(x4, y4, x2, y2) : GP.AddLine(x2, y2, x2, y4) : GP.AddLine(x2, y4, x4, y4)

                                MySolidBrush.Color = Soils(ModBorings.Borings(bi).Layers(i)).Color
                                g.FillPath(MySolidBrush, GP)
                                GP.Reset()
                            End If
                            'case 7 shape is nothing
                            If i = 1 Then
                                ' For the top layer only, the wedge above the layer top and below
                                ' the surface, right of x3, is filled with Soils(0) rather than a
                                ' layer's soil.
                                If ym1 >= yL And ym1 < yR Then
                                    xd1 = Find_VALinBetweenX(ym1, yL, xL, yR, xR) : x3 = CInt(SpriteX + ((xd1 - x) * k) * sx)

                                    GP.AddLine(x3, y3, x2, y2) : GP.AddLine(x2, y2, x2, y3) : GP.AddLine(x2, y3, x3, y3) : MySolidBrush.Color = Soils(0).Color : g.FillPath(MySolidBrush, GP) : GP.Reset()
                                End If

                            End If

                        End If

                        ' The layer top is above both ends and its bottom is at or below both, so
                        ' the layer meets the surface across the whole segment: the fill follows
                        ' the surface and drops to row y4. On a flat segment, this test, the
                        ' rectangle test and the top-layer band are the only fills that can match.
                        If ym1 > yL And ym1 > yR And yp1 <= yR And yp1 <= yL Then ' the layer crosses the whole slope
                            GP.AddLine(x1, y1, x2, y2)
                            GP.AddLine(x2, y2, x2, y4)
                            GP.AddLine(x2, y4, x1, y4)
                            GP.AddLine(x1, y4, x1, y1)
                            MySolidBrush.Color = Soils(ModBorings.Borings(bi).Layers(i)).Color
                            g.FillPath(MySolidBrush, GP)
                            GP.Reset()
                        End If

                        ' Falling segment: the same cases mirrored, with the partial shapes
                        ' sitting on the left side of the segment.
                        If yR < yL Then
                            'case 1
                            If ym1 <= yL And ym1 > yR And yp1 < yR Then 'the case of 1 of the y of the layer is inside the slope
                                ' Case 1: the falling surface passes through the layer top at x3.
                                ' The fill runs along the top from the left edge to x3, down the
                                ' surface to the right end, and then down to the layer bottom.
                                xd1 = Find_VALinBetweenX(ym1, yL, xL, yR, xR) : x3 = CInt(SpriteX + ((xd1 - x) * k) * sx)

                                GP.AddLine(x1, y3, x3, y3) : GP.AddLine(x3, y3, x2, y2) : GP.AddLine(x2, y2, x2, y4) : GP.AddLine(x2, y4, x1, y4) : GP.AddLine(x1, y4, x1, y3)
                                MySolidBrush.Color = Soils(ModBorings.Borings(bi).Layers(i)).Color
                                g.FillPath(MySolidBrush, GP)
                                GP.Reset()

                            End If

                            ' case 2
                            If ym1 < yL And ym1 > yR And yp1 >= yR And yp1 <= yL Then  ' the case of 1 of the y of the layer is inside the slope
                                ' Case 2: both layer boundaries cut the falling surface, the top
                                ' at x3 and the bottom at x4.
                                xd1 = Find_VALinBetweenX(ym1, yL, xL, yR, xR)
                                x3 = CInt(SpriteX + ((xd1 - x) * k) * sx) 'current x
                                xd2 = Find_VALinBetweenX(yp1, yL, xL, yR, xR)
                                x4 = CInt(SpriteX + ((xd2 - x) * k) * sx) 'last x

                                GP.AddLine(x1, y3, x3, y3)
                                GP.AddLine(x3, y3, x4, y4)
                                GP.AddLine(x4, y4, x1, y4)
                                GP.AddLine(x1, y4, x1, y3)
                                MySolidBrush.Color = Soils(ModBorings.Borings(bi).Layers(i)).Color
                                g.FillPath(MySolidBrush, GP)
                                GP.Reset()
                            End If

                            'case 3
                            If ym1 >= yL And yp1 >= yR And yp1 < yL Then
                                ' Case 3: the layer top is at or above the left end and its bottom
                                ' is inside the range, so only the triangle under the surface,
                                ' left of x4, belongs to this layer.
                                xd2 = Find_VALinBetweenX(yp1, yL, xL, yR, xR) : x4 = CInt(SpriteX + ((xd2 - x) * k) * sx)
                                GP.AddLine(x1, y1, x4, y4) : GP.AddLine(x4, y4, x1, y4) : GP.AddLine(x1, y4, x1, y1) : MySolidBrush.Color = Soils(ModBorings.Borings(bi).Layers(i)).Color : g.FillPath(MySolidBrush, GP)
                                GP.Reset()

                            End If
                            'case 75
                            If i = 1 Then
                                ' For the top layer only, the wedge left of x3, between the
                                ' surface and the layer top, is filled with Soils(0).
                                If ym1 >= yR And ym1 < yL Then

                                    xd1 = Find_VALinBetweenX(ym1, yL, xL, yR, xR) : x3 = CInt(SpriteX + ((xd1 - x) * k) * sx)
                                    GP.AddLine(x1, y1, x3, y3) : GP.AddLine(x3, y3, x1, y3) : GP.AddLine(x1, y3, x1, y1) : MySolidBrush.Color = Soils(0).Color : g.FillPath(MySolidBrush, GP)
                                    GP.Reset()

                                End If

                            End If
                        End If

                        ' When the top layer's upper boundary lies below both segment ends, the
                        ' band between the surface and that boundary is filled with Soils(0)
                        ' across the whole segment.
                        If ym1 < yL And ym1 < yR And i = 1 Then
                            GP.AddLine(x1, y1, x2, y2) : GP.AddLine(x2, y2, x2, y3) : GP.AddLine(x2, y3, x1, y3) : GP.AddLine(x1, y3, x1, y1)
                            MySolidBrush.Color = Soils(0).Color
                            g.FillPath(MySolidBrush, GP)
                            GP.Reset()

                        End If

                    Next i
                End If

            Next si
            'this is the wall the bounding box
            xL = MyW.X : xR = MyW.X + MyW.W : yL = MyW.Top : yR = MyW.Top
            ' The wall's top span is a flat segment from MyW.X to MyW.X + MyW.W at elevation
            ' MyW.Top, run through the same layer tests. Because it is flat, only the rectangle,
            ' full-crossing and top-band fills can match, and a width of zero or less skips the
            ' span entirely.
            x1 = CInt(SpriteX + ((xL - x) * k) * sx) : y1 = CInt(SpriteY + ((yL - y) * m) * sy)
            x2 = CInt(SpriteX + ((xR - x) * k) * sx) : y2 = CInt(SpriteY + ((yR - y) * m) * sy)
            If xL < xR Then 'UP
                For i = 1 To nl
                    ym1 = ModBorings.Borings(bi).EL(i) : ym1 = Math.Max(ym1, bottom)
                    If (i + 1 <= nl) Then
                        yp1 = ModBorings.Borings(bi).EL(i + 1) : yp1 = Math.Max(yp1, bottom)
                    Else
                        yp1 = bottom
                    End If

                    y3 = CInt(SpriteY + ((ym1 - y) * m) * sy)
                    y4 = CInt(SpriteY + ((yp1 - y) * m) * sy)
                    If ym1 <= yL And ym1 <= yR Then ' draws a parallepiped
                        GP.AddLine(x1, y3, x2, y3) : GP.AddLine(x2, y3, x2, y4) : GP.AddLine(x2, y4, x1, y4) : GP.AddLine(x1, y4, x1, y3)
                        MySolidBrush.Color = Soils(ModBorings.Borings(bi).Layers(i)).Color : g.FillPath(MySolidBrush, GP) : GP.Reset()
                    End If

                    If yR > yL Then ' CASE 1 SHAPE
                        If ym1 <= yR And ym1 > yL And yp1 < yL Then ' the case of 1 of the y of the layer is inside the slope
                            xd1 = Find_VALinBetweenX(ym1, yL, xL, yR, xR) : x3 = CInt(SpriteX + ((xd1 - x) * k) * sx)
                            GP.AddLine(x1, y1, x3, y3) : GP.AddLine(x3, y3, x2, y3) : GP.AddLine(x2, y3, x2, y4) : GP.AddLine(x2, y4, x1, y4) : GP.AddLine(x1, y4, x1, y3) : MySolidBrush.Color = Soils(ModBorings.Borings(bi).Layers(i)).Color : g.FillPath(MySolidBrush, GP) : GP.Reset()
                        End If                                       ' CASE 2 SHAPE
                        If ym1 < yR And ym1 > yL And yp1 >= yL And yp1 <= yR Then
                            ' the case of 1 of the y of the layer is inside the slope
                            xd1 = Find_VALinBetweenX(ym1, yL, xL, yR, xR) : x3 = CInt(SpriteX + ((xd1 - x) * k) * sx)
                            xd2 = Find_VALinBetweenX(yp1, yL, xL, yR, xR) : x4 = CInt(SpriteX + ((xd2 - x) * k) * sx)
                            GP.AddLine(x4, y4, x3, y3) 'the possible 2 and three case
                            GP.AddLine(x3, y3, x2, y3) : GP.AddLine(x2, y3, x2, y4) : GP.AddLine(x2, y4, x4, y4) : MySolidBrush.Color = Soils(ModBorings.Borings(bi).Layers(i)).Color : g.FillPath(MySolidBrush, GP) : GP.Reset()
                        End If                                                  ' CASE 5 SHAPE
                        If ym1 >= yR And yp1 >= yL And yp1 < yR Then ' the case of 1 of the y of the layer is inside the slope
                            xd2 = Find_VALinBetweenX(yp1, yL, xL, yR, xR) : x4 = CInt(SpriteX + ((xd2 - x) * k) * sx)
                            GP.AddLine(x4, y4, x2, y2) : GP.AddLine(x2, y2, x2, y4) : GP.AddLine(x2, y4, x4, y4) : MySolidBrush.Color = Soils(ModBorings.Borings(bi).Layers(i)).Color : g.FillPath(MySolidBrush, GP) : GP.Reset()
                        End If                                       'case 7 shape is nothing
                        If i = 1 Then
                            If ym1 >= yL And ym1 < yR Then
                                xd1 = Find_VALinBetweenX(ym1, yL, xL, yR, xR) : x3 = CInt(SpriteX + ((xd1 - x) * k) * sx)
                                GP.AddLine(x3, y3, x2, y2) : GP.AddLine(x2, y2, x2, y3) : GP.AddLine(x2, y3, x3, y3) : MySolidBrush.Color = Soils(0).Color : g.FillPath(MySolidBrush, GP) : GP.Reset()
                            End If
                        End If
                    End If

                    If ym1 > yL And ym1 > yR And yp1 <= yR And yp1 <= yL Then ' the layer crosses the whole slope
                        GP.AddLine(x1, y1, x2, y2) : GP.AddLine(x2, y2, x2, y4) : GP.AddLine(x2, y4, x1, y4) : GP.AddLine(x1, y4, x1, y1)
                        MySolidBrush.Color = Soils(ModBorings.Borings(bi).Layers(i)).Color : g.FillPath(MySolidBrush, GP) : GP.Reset()
                    End If

                    If yR < yL Then
                        'case 1
                        If ym1 <= yL And ym1 > yR And yp1 < yR Then 'the case of 1 of the y of the layer is inside the slope
                            xd1 = Find_VALinBetweenX(ym1, yL, xL, yR, xR) : x3 = CInt(SpriteX + ((xd1 - x) * k) * sx)
                            GP.AddLine(x1, y3, x3, y3) : GP.AddLine(x3, y3, x2, y2) : GP.AddLine(x2, y2, x2, y4) : GP.AddLine(x2, y4, x1, y4) : GP.AddLine(x1, y4, x1, y3)
                            MySolidBrush.Color = Soils(ModBorings.Borings(bi).Layers(i)).Color : g.FillPath(MySolidBrush, GP) : GP.Reset()
                        End If
                        ' case 2
                        If ym1 < yL And ym1 > yR And yp1 >= yR And yp1 <= yL Then  ' the case of 1 of the y of the layer is inside the slope
                            xd1 = Find_VALinBetweenX(ym1, yL, xL, yR, xR)
                            x3 = CInt(SpriteX + ((xd1 - x) * k) * sx) 'current x
                            xd2 = Find_VALinBetweenX(yp1, yL, xL, yR, xR)
                            x4 = CInt(SpriteX + ((xd2 - x) * k) * sx) 'last x
                            GP.AddLine(x1, y3, x3, y3) : GP.AddLine(x3, y3, x4, y4) : GP.AddLine(x4, y4, x1, y4) : GP.AddLine(x1, y4, x1, y3) : MySolidBrush.Color = Soils(ModBorings.Borings(bi).Layers(i)).Color : g.FillPath(MySolidBrush, GP) : GP.Reset()
                        End If                     'case 3
                        If ym1 >= yL And yp1 >= yR And yp1 < yL Then
                            xd2 = Find_VALinBetweenX(yp1, yL, xL, yR, xR) : x4 = CInt(SpriteX + ((xd2 - x) * k) * sx)
                            GP.AddLine(x1, y1, x4, y4) : GP.AddLine(x4, y4, x1, y4) : GP.AddLine(x1, y4, x1, y1) : MySolidBrush.Color = Soils(ModBorings.Borings(bi).Layers(i)).Color : g.FillPath(MySolidBrush, GP) : GP.Reset()
                        End If                     'case 75
                        If i = 1 Then
                            If ym1 >= yR And ym1 < yL Then
                                xd1 = Find_VALinBetweenX(ym1, yL, xL, yR, xR) : x3 = CInt(SpriteX + ((xd1 - x) * k) * sx)
                                GP.AddLine(x1, y1, x3, y3) : GP.AddLine(x3, y3, x1, y3) : GP.AddLine(x1, y3, x1, y1) : MySolidBrush.Color = Soils(0).Color : g.FillPath(MySolidBrush, GP) : GP.Reset()
                            End If
                        End If
                    End If
                    If ym1 < yL And ym1 < yR And i = 1 Then
                        GP.AddLine(x1, y1, x2, y2) : GP.AddLine(x2, y2, x2, y3) : GP.AddLine(x2, y3, x1, y3) : GP.AddLine(x1, y3, x1, y1)
                        MySolidBrush.Color = Soils(0).Color : g.FillPath(MySolidBrush, GP) : GP.Reset()

                    End If

                Next i
            End If
            ' The right surface follows, with the same per-segment layer tests as the left
            ' profile.
            j = MyST.SurfaceR.GetUpperBound(0)

            For si = 0 To j - 1 'BIG LOOP of surface
                xL = MyST.SurfaceR(si).X : xR = MyST.SurfaceR(si + 1).X : yL = MyST.SurfaceR(si).Y : yR = MyST.SurfaceR(si + 1).Y
                x1 = CInt(SpriteX + ((xL - x) * k) * sx)
                y1 = CInt(SpriteY + ((yL - y) * m) * sy)
                x2 = CInt(SpriteX + ((xR - x) * k) * sx)
                y2 = CInt(SpriteY + ((yR - y) * m) * sy)
                ' The first right-surface segment is widened 3 pixels to the left, so its fills
                ' overlap the pixel columns just left of SurfaceR(0).
                If si = 0 Then
                    x1 = x1 - 3
                End If
                If xL < xR Then 'UP
                    For i = 1 To nl
                        ym1 = ModBorings.Borings(bi).EL(i) : ym1 = Math.Max(ym1, bottom)
                        If (i + 1 <= nl) Then
                            yp1 = ModBorings.Borings(bi).EL(i + 1) : yp1 = Math.Max(yp1, bottom)
                        Else : yp1 = bottom
                        End If

                        y3 = CInt(SpriteY + ((ym1 - y) * m) * sy)
                        y4 = CInt(SpriteY + ((yp1 - y) * m) * sy)
                        If ym1 <= yL And ym1 <= yR Then ' draws a parallepiped
                            GP.AddLine(x1, y3, x2, y3) : GP.AddLine(x2, y3, x2, y4) : GP.AddLine(x2, y4, x1, y4) : GP.AddLine(x1, y4, x1, y3)
                            MySolidBrush.Color = Soils(ModBorings.Borings(bi).Layers(i)).Color : g.FillPath(MySolidBrush, GP) : GP.Reset()
                        End If

                        If yR > yL Then ' CASE 1 SHAPE
                            If ym1 <= yR And ym1 > yL And yp1 < yL Then ' the case of 1 of the y of the layer is inside the slope
                                xd1 = Find_VALinBetweenX(ym1, yL, xL, yR, xR) : x3 = CInt(SpriteX + ((xd1 - x) * k) * sx)
                                GP.AddLine(x1, y1, x3, y3) : GP.AddLine(x3, y3, x2, y3) : GP.AddLine(x2, y3, x2, y4) : GP.AddLine(x2, y4, x1, y4) : GP.AddLine(x1, y4, x1, y3)
                                MySolidBrush.Color = Soils(ModBorings.Borings(bi).Layers(i)).Color : g.FillPath(MySolidBrush, GP) : GP.Reset()
                            End If                                  ' CASE 2 SHAPE

                            If ym1 < yR And ym1 > yL And yp1 >= yL And yp1 <= yR Then ' the case of 1 of the y of the layer is inside the slope
                                xd1 = Find_VALinBetweenX(ym1, yL, xL, yR, xR) : x3 = CInt(SpriteX + ((xd1 - x) * k) * sx)
                                xd2 = Find_VALinBetweenX(yp1, yL, xL, yR, xR) : x4 = CInt(SpriteX + ((xd2 - x) * k) * sx)
                                GP.AddLine(x4, y4, x3, y3) 'the possible 2 and three case
                                GP.AddLine(x3, y3, x2, y3) : GP.AddLine(x2, y3, x2, y4) : GP.AddLine(x2, y4, x4, y4)
                                MySolidBrush.Color = Soils(ModBorings.Borings(bi).Layers(i)).Color : g.FillPath(MySolidBrush, GP) : GP.Reset()
                            End If
                            ' CASE 5 SHAPE

                            If ym1 >= yR And yp1 >= yL And yp1 < yR Then ' the case of 1 of the y of the layer is inside the slope
                                xd2 = Find_VALinBetweenX(yp1, yL, xL, yR, xR) : x4 = CInt(SpriteX + ((xd2 - x) * k) * sx)
                                GP.AddLine(x4, y4, x2, y2) : GP.AddLine(x2, y2, x2, y4) : GP.AddLine(x2, y4, x4, y4) : MySolidBrush.Color = Soils(ModBorings.Borings(bi).Layers(i)).Color : g.FillPath(MySolidBrush, GP) : GP.Reset()
                            End If              'case 7 shape is nothing
                            If i = 1 Then
                                If ym1 >= yL And ym1 < yR Then
                                    xd1 = Find_VALinBetweenX(ym1, yL, xL, yR, xR) : x3 = CInt(SpriteX + ((xd1 - x) * k) * sx)
                                    GP.AddLine(x3, y3, x2, y2) : GP.AddLine(x2, y2, x2, y3) : GP.AddLine(x2, y3, x3, y3) : MySolidBrush.Color = Soils(0).Color : g.FillPath(MySolidBrush, GP) : GP.Reset()
                                End If
                            End If
                        End If

                        If ym1 > yL And ym1 > yR And yp1 <= yR And yp1 <= yL Then ' the layer crosses the whole slope
                            GP.AddLine(x1, y1, x2, y2) : GP.AddLine(x2, y2, x2, y4) : GP.AddLine(x2, y4, x1, y4) : GP.AddLine(x1, y4, x1, y1)
                            MySolidBrush.Color = Soils(ModBorings.Borings(bi).Layers(i)).Color : g.FillPath(MySolidBrush, GP) : GP.Reset()
                        End If

                        If yR < yL Then
                            'case 1
                            If ym1 <= yL And ym1 > yR And yp1 < yR Then 'the case of 1 of the y of the layer is inside the slope
                                xd1 = Find_VALinBetweenX(ym1, yL, xL, yR, xR) : x3 = CInt(SpriteX + ((xd1 - x) * k) * sx)
                                GP.AddLine(x1, y3, x3, y3) : GP.AddLine(x3, y3, x2, y2) : GP.AddLine(x2, y2, x2, y4) : GP.AddLine(x2, y4, x1, y4) : GP.AddLine(x1, y4, x1, y3)
                                MySolidBrush.Color = Soils(ModBorings.Borings(bi).Layers(i)).Color : g.FillPath(MySolidBrush, GP) : GP.Reset()
                            End If
                            ' case 2
                            If ym1 < yL And ym1 > yR And yp1 >= yR And yp1 <= yL Then  ' the case of 1 of the y of the layer is inside the slope
                                xd1 = Find_VALinBetweenX(ym1, yL, xL, yR, xR)
                                x3 = CInt(SpriteX + ((xd1 - x) * k) * sx) 'current x
                                xd2 = Find_VALinBetweenX(yp1, yL, xL, yR, xR)
                                x4 = CInt(SpriteX + ((xd2 - x) * k) * sx) 'last x
                                GP.AddLine(x1, y3, x3, y3) : GP.AddLine(x3, y3, x4, y4) : GP.AddLine(x4, y4, x1, y4) : GP.AddLine(x1, y4, x1, y3) : MySolidBrush.Color = Soils(ModBorings.Borings(bi).Layers(i)).Color : g.FillPath(MySolidBrush, GP) : GP.Reset()
                            End If                     'case 3
                            If ym1 >= yL And yp1 >= yR And yp1 < yL Then
                                xd2 = Find_VALinBetweenX(yp1, yL, xL, yR, xR) : x4 = CInt(SpriteX + ((xd2 - x) * k) * sx)
                                GP.AddLine(x1, y1, x4, y4) : GP.AddLine(x4, y4, x1, y4) : GP.AddLine(x1, y4, x1, y1) : MySolidBrush.Color = Soils(ModBorings.Borings(bi).Layers(i)).Color : g.FillPath(MySolidBrush, GP) : GP.Reset()
                            End If                     'case 75
                            If i = 1 Then
                                If ym1 >= yR And ym1 < yL Then
                                    xd1 = Find_VALinBetweenX(ym1, yL, xL, yR, xR) : x3 = CInt(SpriteX + ((xd1 - x) * k) * sx)
                                    GP.AddLine(x1, y1, x3, y3) : GP.AddLine(x3, y3, x1, y3) : GP.AddLine(x1, y3, x1, y1) : MySolidBrush.Color = Soils(0).Color : g.FillPath(MySolidBrush, GP) : GP.Reset()
                                End If
                            End If
                        End If
                        If ym1 < yL And ym1 < yR And i = 1 Then
                            GP.AddLine(x1, y1, x2, y2) : GP.AddLine(x2, y2, x2, y3) : GP.AddLine(x2, y3, x1, y3) : GP.AddLine(x1, y3, x1, y1)
                            MySolidBrush.Color = Soils(0).Color : g.FillPath(MySolidBrush, GP) : GP.Reset()
                        End If

                    Next i
                End If
            Next si
        End If ' nl>1

        ' Passes the detection rectangle built at the top, with the plot settings and start pixel
        ' position, to Generate_DetectionPathDrawCoordinates. This call runs on every path,
        ' including when no layer was drawn.
        Call Generate_DetectionPathDrawCoordinates(DP, MyG, StartPixelX, StartPixelY)

        ' Releases the GDI+ path, brush and pen created at the top of the method.
        GP.Dispose()
        MySolidBrush.Dispose()
        MyPen.Dispose()

    End Sub

End Module
