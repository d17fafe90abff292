' Fills the soil-layer areas of a retaining-wall section and prints a ground surface line onto a
' printed page. DrawLayersP maps model coordinates to page units with a linear transform built
' from GraphSetting. It then walks the left ground profile, the top of the wall and the right
' ground profile one segment at a time. For each segment it fills one polygon per soil layer of
' the selected boring, coloured from the module-level Soils table. DrawLayerSurfaceP copies a
' Surface's points into plain arrays and passes them to PrintDataSeries. Both routines draw on
' ev.Graphics, so they must run inside a print-page handler.
Imports NORNETO.WebTypes
Imports System.Math
Imports Microsoft.Office.Interop
Imports System.Management
Imports System
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports System.Security.Cryptography
Imports System.Runtime.InteropServices
Imports DeepExCloud.Server

Partial Module ModMain

#Region "Main Wall Graph Functions:  Layers, Stress Polygons"


    ''' <summary>
    ''' Paints soil bands for boring MyBindex below the stage's left surface, the wall's top span
    ''' and the right surface, down to MyI.Bottom. With a single layer each segment becomes one
    ''' colour quadrilateral reaching the bottom. With several layers every segment is cut into
    ''' bands between consecutive layer elevations. Each band is clipped against the ground line,
    ''' and where the surface sits above the first layer top that gap is filled with Soils(0). Fills
    ''' are painted in order, so a later fill covers an earlier one where they overlap.
    ''' </summary>
    Public Sub DrawLayersP(ByRef ev As System.Drawing.Printing.PrintPageEventArgs, ByRef MyST As Stage, ByRef MyW As Wall,
                                   ByRef MyG As GraphSetting, ByRef MyI As ProjectInformation,
                                   ByVal myXo As Integer, ByVal MyYo As Integer, ByVal MyHeight As Integer, ByVal Mywidth As Integer,
                                   ByRef MyBindex As Integer, ByRef R As RT_Wall)

        'DRAW THE LAYER IN eACH BORING (is case of more than one sample in each layer the layer is divide between te various samples
        'it must faced the case of layer that, may be, in 2 or more borings are divided in a different way

        Dim Rptx, Rpty As Integer
        Dim i, J, [iS], iL, k, iS1, iS2, ll As Integer
        Dim PTx, PTy, GW, Lo, Hi, Xa, Xb, Ya, Yb, X1, Ya1, X2, Yb2, Y2i, X2f, Y1i, W, X, Y As Double
        Dim uX1, uY1, uX2, uY2, x2r, y2r, uXa, uXb, uYa, uYb, uWlef, uWri, uX2w, X2i As Integer
        ' MyI.Bottom is the lowest elevation any fill reaches, and every layer elevation below it
        ' is raised to it, whatever the variable name suggests.
        Dim iB As Integer = MyBindex
        Dim GwEl As Double = MyI.Bottom
        Dim g As System.Drawing.Graphics = ev.Graphics
        Dim PathGraph As New GraphicsPath
        ' The fixed GraphSetting scales are used unless auto-scale is on, in which case they are
        ' recomputed from the page box.
        Dim Xscale As Double = MyG.ScaleX
        Dim Yscale As Double = MyG.ScaleY
        Dim iDir, jDir As Integer
        Dim Xo, Yo As Double
        Dim ABrush As New SolidBrush(Color.Black)
        Dim APen As New Pen(Color.Red)
        APen.Width = 3
        ' Auto-scale keeps a 40-unit horizontal and a 50-unit vertical margin. For example, Xmin
        ' 0, Xmax 20 and width 840 give Xscale = 800 / 20 = 40 page units per model unit.
        If MyG.UseAutoScale Then
            Xscale = (Mywidth - 40) / Math.Abs(MyG.Xmax - MyG.Xmin)
            Yscale = (MyHeight - 50) / Math.Abs(MyG.Ymax - MyG.Ymin)
        End If
        ' Every x mapping below is myXo + (X - Xo) * iDir * Xscale. With Xmin 0, Xmax 20, Xscale
        ' 40 and myXo 50, X = 5 prints at 250 normally, or at 50 + (5 - 20) * -1 * 40 = 650 when
        ' ReverseX flips the origin to Xmax.
        If MyG.ReverseX = False Then
            iDir = 1
            Xo = MyG.Xmin
        Else
            iDir = -1
            Xo = MyG.Xmax
        End If
        ' Same scheme for y. With Ymax 0, Yscale 50, MyYo 20 and ReverseY set, elevation -4 maps
        ' to 20 + (-4) * -1 * 50 = 220, so deeper points print lower on the page.
        If MyG.ReverseY = False Then
            jDir = 1
            Yo = MyG.Ymin
        Else
            jDir = -1
            Yo = MyG.Ymax
        End If

        'Draw Layer
        [iS] = MyST.SurfaceL.GetUpperBound(0)
        ' Copying into PL lets the wall type 7 points be appended with ReDim Preserve without
        ' resizing MyST.SurfaceL itself.
        Dim PL([iS]) As Dpoint
        For i = 0 To [iS]
            PL(i) = MyST.SurfaceL(i)
        Next i
        ' For wall type 7 the left profile is carried on through R points 3 and 2 and then the
        ' first right surface point, so the left pass fills across to the right side. Point 3 is
        ' added only when it is not higher than the last left point. Point 2 is added only when
        ' R.y(1) equals R.y(2) and R.x(2) is greater than MyW.X.
        If MyW.WallType = 7 Then
            If R.y(1) = R.y(2) And R.x(2) > MyW.X Then
                If R.y(3) <= PL([iS]).Y Then
                    [iS] += 1
                    ReDim Preserve PL([iS])
                    PL([iS]).X = R.x(3)
                    PL([iS]).Y = R.y(3)
                End If
                [iS] += 1
                ReDim Preserve PL([iS])
                PL([iS]).X = R.x(2)
                PL([iS]).Y = R.y(2)
            End If
            [iS] += 1
            ReDim Preserve PL([iS])
            PL([iS]) = MyST.SurfaceR(0)
        End If
        Dim Y2 As Integer 'graph coordinate 
        ' Page y of the bottom elevation. It is the lower edge of every fill in the single-layer
        ' branch, and it is reassigned per band in the multi-layer branch.
        Y2 = CInt(MyYo + (GwEl - Yo) * jDir * Yscale)
        ' If Nlayers is zero or negative, neither the single-layer nor the multi-layer branch runs
        ' and nothing is filled.
        iL = ModBorings.Borings(iB).Nlayers
        'lines graph coord
        If iL = 1 Then
            ' Single-layer case: each left-profile segment becomes a quadrilateral from the
            ' surface straight down to the bottom elevation.
            For i = 0 To [iS] - 1
                iL = ModBorings.Borings(iB).Nlayers
                If iL = 1 Then
                    uXa = CInt(myXo + (PL(i).X - Xo) * iDir * Xscale)
                    uYa = CInt(MyYo + (PL(i).Y - Yo) * jDir * Yscale)
                    uXb = CInt(myXo + (PL(i + 1).X - Xo) * iDir * Xscale)
                    uYb = CInt(MyYo + (PL(i + 1).Y - Yo) * jDir * Yscale)

                    ' Four connected lines: along the surface segment, down the right edge, back
                    ' along the bottom, and up the left edge. FillPath treats the figure as
                    ' closed.
                    PathGraph.AddLine(uXa, uYa, uXb, uYb)
                    PathGraph.AddLine(uXb, uYb, uXb, Y2)
                    PathGraph.AddLine(uXb, Y2, uXa, Y2)
                    PathGraph.AddLine(uXa, Y2, uXa, uYa)
                    ' The fill colour is looked up in Soils through the boring's soil index for
                    ' layer 1.
                    ABrush.Color = Soils(ModBorings.Borings(iB).Layers(iL)).Color
                    g.FillPath(ABrush, PathGraph)
                    PathGraph.Reset()
                End If
            Next
            If iL = 1 Then
                ' Horizontal strip from the last left-profile point to the wall's right edge
                ' (MyW.X + MyW.W), kept at that point's height and reaching the bottom. It covers
                ' the span across the wall top. For type 7, that last point is SurfaceR(0).
                uXa = CInt(myXo + (PL([iS]).X - Xo) * iDir * Xscale)
                uYa = CInt(MyYo + (PL([iS]).Y - Yo) * jDir * Yscale)
                uXb = CInt(myXo + (MyW.X + MyW.W - Xo) * iDir * Xscale)
                uYb = uYa
                PathGraph.AddLine(uXa, uYa, uXb, uYb)
                PathGraph.AddLine(uXb, uYb, uXb, Y2)
                PathGraph.AddLine(uXb, Y2, uXa, Y2)
                PathGraph.AddLine(uXa, Y2, uXa, uYa)
                ABrush.Color = Soils(ModBorings.Borings(iB).Layers(iL)).Color
                g.FillPath(ABrush, PathGraph)
                PathGraph.Reset()
            End If

            ' Same quadrilateral fill for each segment of the right surface, still down to the
            ' bottom elevation.
            [iS] = MyST.SurfaceR.GetUpperBound(0)
            Y2 = CInt(MyYo + (GwEl - Yo) * jDir * Yscale) 'graph coordinate 
            'lines graph coord
            For i = 0 To [iS] - 1
                iL = ModBorings.Borings(iB).Nlayers
                If iL = 1 Then
                    uXa = CInt(myXo + (MyST.SurfaceR(i).X - Xo) * iDir * Xscale)
                    uYa = CInt(MyYo + (MyST.SurfaceR(i).Y - Yo) * jDir * Yscale)
                    uXb = CInt(myXo + (MyST.SurfaceR(i + 1).X - Xo) * iDir * Xscale)
                    uYb = CInt(MyYo + (MyST.SurfaceR(i + 1).Y - Yo) * jDir * Yscale)
                    PathGraph.AddLine(uXa, uYa, uXb, uYb)
                    PathGraph.AddLine(uXb, uYb, uXb, Y2)
                    PathGraph.AddLine(uXb, Y2, uXa, Y2)
                    PathGraph.AddLine(uXa, Y2, uXa, uYa)
                    ABrush.Color = Soils(ModBorings.Borings(iB).Layers(iL)).Color
                    g.FillPath(ABrush, PathGraph)
                    PathGraph.Reset()
                End If
            Next i
        End If
        PathGraph.Reset()
        'More than 1 layer
        If iL > 1 Then
            ' Multi-layer case, left pass. The upper bound includes any points appended for wall
            ' type 7.
            [iS] = PL.GetUpperBound(0)
            For j = 0 To [iS] - 1
                Xa = PL(j).X
                Xb = PL(j + 1).X
                Ya = PL(j).Y
                Yb = PL(j + 1).Y
                uXa = CInt(myXo + (Xa - Xo) * iDir * Xscale)
                uYa = CInt(MyYo + (Ya - Yo) * jDir * Yscale)
                uXb = CInt(myXo + (Xb - Xo) * iDir * Xscale)
                uYb = CInt(MyYo + (Yb - Yo) * jDir * Yscale)
                ' Only segments running toward larger X are filled. Vertical or backward steps in
                ' the profile add no area.
                If Xa < Xb Then 'the same below method of intersecated line, if the points are lower, higher or equal 
                    For i = 1 To iL
                        ' Band i runs from EL(i) down to EL(i+1), or to the bottom for the last
                        ' layer, and both ends are raised to the bottom elevation. For example, EL
                        ' = 0, -3, -8 with bottom -6 gives bands 0 to -3, -3 to -6, and -6 to -6,
                        ' a zero-height band.
                        Hi = ModBorings.Borings(iB).EL(i)
                        Hi = Math.Max(Hi, GwEl)
                        If (i + 1) <= iL Then
                            Lo = ModBorings.Borings(iB).EL(i + 1)
                            Lo = Math.Max(Lo, GwEl)
                        Else
                            Lo = GwEl
                        End If
                        ' uY1 is the page y of the band top (Hi) and Y2 the page y of its bottom
                        ' (Lo). All band polygons below are built from these two rows plus the
                        ' segment ends.
                        uY1 = CInt(MyYo + (Hi - Yo) * jDir * Yscale)
                        Y2 = CInt(MyYo + (Lo - Yo) * jDir * Yscale)
                        ' Band top at or below both segment ends: the whole band lies under the
                        ' ground, so it is a plain rectangle from Hi to Lo across the segment.
                        If Hi <= Ya And Hi <= Yb Then
                            PathGraph.AddLine(uXa, uY1, uXb, uY1)
                            PathGraph.AddLine(uXb, uY1, uXb, Y2)
                            PathGraph.AddLine(uXb, Y2, uXa, Y2)
                            PathGraph.AddLine(uXa, Y2, uXa, uY1)
                            ABrush.Color = Soils(ModBorings.Borings(iB).Layers(i)).Color
                            g.FillPath(ABrush, PathGraph)
                            PathGraph.Reset()
                        End If
                        ' Rising segment (Yb > Ya). When both Hi and Lo lie above the whole
                        ' segment, none of the cases below match and the band is left unpainted.
                        If Yb > Ya Then
                            ' Ground crosses the band top but not its bottom. The x returned by
                            ' Find_VALinBetweenX for elevation Hi is mapped as the crossing point,
                            ' giving the sloped part up to Hi and the flat part at Hi. For
                            ' example, Ya = -2, Yb = 2, Hi = 0, Lo = -3 selects this case.
                            If Hi <= Yb And Hi > Ya And Lo < Ya Then
                                Y1i = Find_VALinBetweenX(Hi, Ya, Xa, Yb, Xb)
                                uX1 = CInt(myXo + (Y1i - Xo) * iDir * Xscale)
                                PathGraph.AddLine(uXa, uYa, uX1, uY1)
                                PathGraph.AddLine(uX1, uY1, uXb, uY1)
                                PathGraph.AddLine(uXb, uY1, uXb, Y2)
                                PathGraph.AddLine(uXb, Y2, uXa, Y2)
                                PathGraph.AddLine(uXa, Y2, uXa, uY1)
                                ABrush.Color = Soils(ModBorings.Borings(iB).Layers(i)).Color
                                g.FillPath(ABrush, PathGraph)
                                PathGraph.Reset()
                            End If
                            ' Ground crosses both band limits. The polygon starts at the crossing
                            ' at Lo, climbs the slope to the crossing at Hi, then runs flat to Xb
                            ' and back along Lo.
                            If Hi < Yb And Hi > Ya And Lo >= Ya And Lo <= Yb Then
                                Y1i = Find_VALinBetweenX(Hi, Ya, Xa, Yb, Xb)
                                uX1 = CInt(myXo + (Y1i - Xo) * iDir * Xscale)
                                Y2i = Find_VALinBetweenX(Lo, Ya, Xa, Yb, Xb)
                                X2i = CInt(myXo + (Y2i - Xo) * iDir * Xscale)
                                PathGraph.AddLine(X2i, Y2, uX1, uY1)
                                PathGraph.AddLine(uX1, uY1, uXb, uY1)
                                PathGraph.AddLine(uXb, uY1, uXb, Y2)
                                PathGraph.AddLine(uXb, Y2, X2i, Y2)
                                ABrush.Color = Soils(ModBorings.Borings(iB).Layers(i)).Color
                                g.FillPath(ABrush, PathGraph)
                                PathGraph.Reset()
                            End If
                            ' Band top at or above the right end and bottom crossed inside the
                            ' segment: only a triangle between the Lo crossing, the right surface
                            ' point and Lo lies under the ground.
                            If Hi >= Yb And Lo >= Ya And Lo < Yb Then
                                Y2i = Find_VALinBetweenX(Lo, Ya, Xa, Yb, Xb)
                                X2i = CInt(myXo + (Y2i - Xo) * iDir * Xscale)
                                PathGraph.AddLine(X2i, Y2, uXb, uYb)
                                PathGraph.AddLine(uXb, uYb, uXb, Y2)
                                PathGraph.AddLine(uXb, Y2, X2i, Y2)
                                ABrush.Color = Soils(ModBorings.Borings(iB).Layers(i)).Color
                                g.FillPath(ABrush, PathGraph)
                                PathGraph.Reset()
                            End If
                            'first layer
                            If i = 1 Then
                                ' For the first layer only, the wedge between the rising ground
                                ' and Hi, to the right of the crossing, is filled with Soils(0).
                                ' This shows ground that lies above the top of the boring's first
                                ' layer.
                                If Hi >= Ya And Hi < Yb Then
                                    Y1i = Find_VALinBetweenX(Hi, Ya, Xa, Yb, Xb)
                                    uX1 = CInt(myXo + (Y1i - Xo) * iDir * Xscale)
                                    PathGraph.AddLine(uX1, uY1, uXb, uYb)
                                    PathGraph.AddLine(uXb, uYb, uXb, uY1)
                                    PathGraph.AddLine(uXb, uY1, uX1, uY1)
                                    ABrush.Color = Soils(0).Color 'white
                                    g.FillPath(ABrush, PathGraph)
                                    PathGraph.Reset()
                                End If
                            End If
                        End If
                        ' Band straddles the whole segment: quadrilateral from the sloping surface
                        ' down to Lo. This holds for any slope, including a level one.
                        If Hi > Ya And Hi > Yb And Lo <= Yb And Lo <= Ya Then
                            PathGraph.AddLine(uXa, uYa, uXb, uYb)
                            PathGraph.AddLine(uXb, uYb, uXb, Y2)
                            PathGraph.AddLine(uXb, Y2, uXa, Y2)
                            PathGraph.AddLine(uXa, Y2, uXa, uYa)
                            ABrush.Color = Soils(ModBorings.Borings(iB).Layers(i)).Color
                            g.FillPath(ABrush, PathGraph)
                            PathGraph.Reset()
                        End If
                        ' Falling segment (Yb < Ya): mirror images of the rising cases, with the
                        ' sloped edge now on the left side of each polygon.
                        If Yb < Ya Then
                            ' Ground crosses the band top only. The flat part at Hi runs from Xa
                            ' to the crossing, then follows the surface down to Yb and drops to
                            ' Lo.
                            If Hi <= Ya And Hi > Yb And Lo < Yb Then
                                Y1i = Find_VALinBetweenX(Hi, Ya, Xa, Yb, Xb)
                                uX1 = CInt(myXo + (Y1i - Xo) * iDir * Xscale)
                                PathGraph.AddLine(uXa, uY1, uX1, uY1)
                                PathGraph.AddLine(uX1, uY1, uXb, uYb)
                                PathGraph.AddLine(uXb, uYb, uXb, Y2)
                                PathGraph.AddLine(uXb, Y2, uXa, Y2)
                                PathGraph.AddLine(uXa, Y2, uXa, uY1)
                                ABrush.Color = Soils(ModBorings.Borings(iB).Layers(i)).Color
                                g.FillPath(ABrush, PathGraph)
                                PathGraph.Reset()
                            End If
                            ' Both limits crossed. The polygon is flat at Hi from Xa to the Hi
                            ' crossing, follows the slope to the Lo crossing, and returns along
                            ' Lo.
                            If Hi < Ya And Hi > Yb And Lo >= Yb And Lo <= Ya Then
                                Y1i = Find_VALinBetweenX(Hi, Ya, Xa, Yb, Xb)
                                uX1 = CInt(myXo + (Y1i - Xo) * iDir * Xscale)
                                Y2i = Find_VALinBetweenX(Lo, Ya, Xa, Yb, Xb)
                                X2i = CInt(myXo + (Y2i - Xo) * iDir * Xscale)
                                PathGraph.AddLine(uXa, uY1, uX1, uY1)
                                PathGraph.AddLine(uX1, uY1, X2i, Y2)
                                PathGraph.AddLine(X2i, Y2, uXa, Y2)
                                PathGraph.AddLine(uXa, Y2, uXa, uY1)
                                ABrush.Color = Soils(ModBorings.Borings(iB).Layers(i)).Color
                                g.FillPath(ABrush, PathGraph)
                                PathGraph.Reset()
                            End If
                            ' Only the band bottom is crossed: a triangle at the left end between
                            ' the surface point, the Lo crossing and Lo.
                            If Hi >= Ya And Lo >= Yb And Lo < Ya Then
                                Y2i = Find_VALinBetweenX(Lo, Ya, Xa, Yb, Xb)
                                X2i = CInt(myXo + (Y2i - Xo) * iDir * Xscale)
                                PathGraph.AddLine(uXa, uYa, X2i, Y2)
                                PathGraph.AddLine(X2i, Y2, uXa, Y2)
                                PathGraph.AddLine(uXa, Y2, uXa, uYa)
                                ABrush.Color = Soils(ModBorings.Borings(iB).Layers(i)).Color
                                g.FillPath(ABrush, PathGraph)
                                PathGraph.Reset()
                            End If
                            'first layer
                            If i = 1 Then
                                ' For the first layer, the wedge above Hi near the higher left end
                                ' is filled with Soils(0).
                                If Hi >= Yb And Hi < Ya Then
                                    Y1i = Find_VALinBetweenX(Hi, Ya, Xa, Yb, Xb)
                                    uX1 = CInt(myXo + (Y1i - Xo) * iDir * Xscale)
                                    PathGraph.AddLine(uXa, uYa, uX1, uY1)
                                    PathGraph.AddLine(uX1, uY1, uXa, uY1)
                                    PathGraph.AddLine(uXa, uY1, uXa, uYa)
                                    ABrush.Color = Soils(0).Color 'White
                                    g.FillPath(ABrush, PathGraph)
                                    PathGraph.Reset()
                                End If

                            End If
                        End If
                        ' Ground above the first layer top along the whole segment: the area
                        ' between the surface and Hi gets Soils(0). Lower layers in this position
                        ' are covered by the band-below-segment case instead.
                        If Hi < Ya And Hi < Yb And i = 1 Then
                            PathGraph.AddLine(uXa, uYa, uXb, uYb)
                            PathGraph.AddLine(uXb, uYb, uXb, uY1)
                            PathGraph.AddLine(uXb, uY1, uXa, uY1)
                            PathGraph.AddLine(uXa, uY1, uXa, uYa)
                            ABrush.Color = Soils(0).Color 'White
                            g.FillPath(ABrush, PathGraph)
                            PathGraph.Reset()
                        End If
                    Next i
                End If
            Next j

            ' The wall's top is treated as one more level segment, from MyW.X to MyW.X + MyW.W at
            ' elevation MyW.Top. It runs through the same band cases so layers continue under the
            ' wall.
            Xa = MyW.X
            Xb = MyW.X + MyW.W
            Ya = MyW.Top
            Yb = MyW.Top
            uXa = CInt(myXo + (Xa - Xo) * iDir * Xscale)
            uYa = CInt(MyYo + (Ya - Yo) * jDir * Yscale)
            uXb = CInt(myXo + (Xb - Xo) * iDir * Xscale)
            uYb = CInt(MyYo + (Yb - Yo) * jDir * Yscale)
            ' The span is skipped when MyW.W is zero or negative.
            If Xa < Xb Then 'the same below method of intersecated line, if the points are lower, higher or equal 
                For i = 1 To iL
                    Hi = ModBorings.Borings(iB).EL(i)
                    Hi = Math.Max(Hi, GwEl)
                    If (i + 1) <= iL Then
                        Lo = ModBorings.Borings(iB).EL(i + 1)
                        Lo = Math.Max(Lo, GwEl)
                    Else
                        Lo = GwEl
                    End If
                    uY1 = CInt(MyYo + (Hi - Yo) * jDir * Yscale)
                    Y2 = CInt(MyYo + (Lo - Yo) * jDir * Yscale)
                    ' Since Ya and Yb are both MyW.Top, the outcome depends only on where Hi and
                    ' Lo sit against the wall top: a full rectangle, a quadrilateral down to Lo,
                    ' or the Soils(0) strip.
                    If Hi <= Ya And Hi <= Yb Then
                        PathGraph.AddLine(uXa, uY1, uXb, uY1)
                        PathGraph.AddLine(uXb, uY1, uXb, Y2)
                        PathGraph.AddLine(uXb, Y2, uXa, Y2)
                        PathGraph.AddLine(uXa, Y2, uXa, uY1)
                        ABrush.Color = Soils(ModBorings.Borings(iB).Layers(i)).Color
                        g.FillPath(ABrush, PathGraph)
                        PathGraph.Reset()
                    End If
                    If Yb > Ya Then
                        If Hi <= Yb And Hi > Ya And Lo < Ya Then
                            Y1i = Find_VALinBetweenX(Hi, Ya, Xa, Yb, Xb)
                            uX1 = CInt(myXo + (Y1i - Xo) * iDir * Xscale)
                            PathGraph.AddLine(uXa, uYa, uX1, uY1)
                            PathGraph.AddLine(uX1, uY1, uXb, uY1)
                            PathGraph.AddLine(uXb, uY1, uXb, Y2)
                            PathGraph.AddLine(uXb, Y2, uXa, Y2)
                            PathGraph.AddLine(uXa, Y2, uXa, uY1)
                            ABrush.Color = Soils(ModBorings.Borings(iB).Layers(i)).Color
                            g.FillPath(ABrush, PathGraph)
                            PathGraph.Reset()
                        End If
                        If Hi < Yb And Hi > Ya And Lo >= Ya And Lo <= Yb Then
                            Y1i = Find_VALinBetweenX(Hi, Ya, Xa, Yb, Xb)
                            uX1 = CInt(myXo + (Y1i - Xo) * iDir * Xscale)
                            Y2i = Find_VALinBetweenX(Lo, Ya, Xa, Yb, Xb)
                            X2i = CInt(myXo + (Y2i - Xo) * iDir * Xscale)
                            PathGraph.AddLine(X2i, Y2, uX1, uY1)
                            PathGraph.AddLine(uX1, uY1, uXb, uY1)
                            PathGraph.AddLine(uXb, uY1, uXb, Y2)
                            PathGraph.AddLine(uXb, Y2, X2i, Y2)
                            ABrush.Color = Soils(ModBorings.Borings(iB).Layers(i)).Color
                            g.FillPath(ABrush, PathGraph)
                            PathGraph.Reset()
                        End If
                        If Hi >= Yb And Lo >= Ya And Lo < Yb Then
                            Y2i = Find_VALinBetweenX(Lo, Ya, Xa, Yb, Xb)
                            X2i = CInt(myXo + (Y2i - Xo) * iDir * Xscale)
                            PathGraph.AddLine(X2i, Y2, uXb, uYb)
                            PathGraph.AddLine(uXb, uYb, uXb, Y2)
                            PathGraph.AddLine(uXb, Y2, X2i, Y2)
                            ABrush.Color = Soils(ModBorings.Borings(iB).Layers(i)).Color
                            g.FillPath(ABrush, PathGraph)
                            PathGraph.Reset()
                        End If
                        'first layer
                        If i = 1 Then
                            If Hi >= Ya And Hi < Yb Then
                                Y1i = Find_VALinBetweenX(Hi, Ya, Xa, Yb, Xb)
                                uX1 = CInt(myXo + (Y1i - Xo) * iDir * Xscale)
                                PathGraph.AddLine(uX1, uY1, uXb, uYb)
                                PathGraph.AddLine(uXb, uYb, uXb, uY1)
                                PathGraph.AddLine(uXb, uY1, uX1, uY1)
                                ABrush.Color = Soils(0).Color 'white
                                g.FillPath(ABrush, PathGraph)
                                PathGraph.Reset()
                            End If
                        End If
                    End If
                    ' Band top above the wall top and bottom at or below it: filled from the wall
                    ' top down to Lo.
                    If Hi > Ya And Hi > Yb And Lo <= Yb And Lo <= Ya Then
                        PathGraph.AddLine(uXa, uYa, uXb, uYb)
                        PathGraph.AddLine(uXb, uYb, uXb, Y2)
                        PathGraph.AddLine(uXb, Y2, uXa, Y2)
                        PathGraph.AddLine(uXa, Y2, uXa, uYa)
                        ABrush.Color = Soils(ModBorings.Borings(iB).Layers(i)).Color
                        g.FillPath(ABrush, PathGraph)
                        PathGraph.Reset()
                    End If
                    If Yb < Ya Then
                        If Hi <= Ya And Hi > Yb And Lo < Yb Then
                            Y1i = Find_VALinBetweenX(Hi, Ya, Xa, Yb, Xb)
                            uX1 = CInt(myXo + (Y1i - Xo) * iDir * Xscale)
                            PathGraph.AddLine(uXa, uY1, uX1, uY1)
                            PathGraph.AddLine(uX1, uY1, uXb, uYb)
                            PathGraph.AddLine(uXb, uYb, uXb, Y2)
                            PathGraph.AddLine(uXb, Y2, uXa, Y2)
                            PathGraph.AddLine(uXa, Y2, uXa, uY1)
                            ABrush.Color = Soils(ModBorings.Borings(iB).Layers(i)).Color
                            g.FillPath(ABrush, PathGraph)
                            PathGraph.Reset()
                        End If
                        If Hi < Ya And Hi > Yb And Lo >= Yb And Lo <= Ya Then
                            Y1i = Find_VALinBetweenX(Hi, Ya, Xa, Yb, Xb)
                            uX1 = CInt(myXo + (Y1i - Xo) * iDir * Xscale)
                            Y2i = Find_VALinBetweenX(Lo, Ya, Xa, Yb, Xb)
                            X2i = CInt(myXo + (Y2i - Xo) * iDir * Xscale)
                            PathGraph.AddLine(uXa, uY1, uX1, uY1)
                            PathGraph.AddLine(uX1, uY1, X2i, Y2)
                            PathGraph.AddLine(X2i, Y2, uXa, Y2)
                            PathGraph.AddLine(uXa, Y2, uXa, uY1)
                            ABrush.Color = Soils(ModBorings.Borings(iB).Layers(i)).Color
                            g.FillPath(ABrush, PathGraph)
                            PathGraph.Reset()
                        End If
                        If Hi >= Ya And Lo >= Yb And Lo < Ya Then
                            Y2i = Find_VALinBetweenX(Lo, Ya, Xa, Yb, Xb)
                            X2i = CInt(myXo + (Y2i - Xo) * iDir * Xscale)
                            PathGraph.AddLine(uXa, uYa, X2i, Y2)
                            PathGraph.AddLine(X2i, Y2, uXa, Y2)
                            PathGraph.AddLine(uXa, Y2, uXa, uYa)
                            ABrush.Color = Soils(ModBorings.Borings(iB).Layers(i)).Color
                            g.FillPath(ABrush, PathGraph)
                            PathGraph.Reset()
                        End If
                        'first layer
                        If i = 1 Then
                            If Hi >= Yb And Hi < Ya Then
                                Y1i = Find_VALinBetweenX(Hi, Ya, Xa, Yb, Xb)
                                uX1 = CInt(myXo + (Y1i - Xo) * iDir * Xscale)
                                PathGraph.AddLine(uXa, uYa, uX1, uY1)
                                PathGraph.AddLine(uX1, uY1, uXa, uY1)
                                PathGraph.AddLine(uXa, uY1, uXa, uYa)
                                ABrush.Color = Soils(0).Color 'White
                                g.FillPath(ABrush, PathGraph)
                                PathGraph.Reset()
                            End If
                        End If
                    End If
                    ' First layer top below the wall top: the strip between them gets Soils(0).
                    If Hi < Ya And Hi < Yb And i = 1 Then
                        PathGraph.AddLine(uXa, uYa, uXb, uYb)
                        PathGraph.AddLine(uXb, uYb, uXb, uY1)
                        PathGraph.AddLine(uXb, uY1, uXa, uY1)
                        PathGraph.AddLine(uXa, uY1, uXa, uYa)
                        ABrush.Color = Soils(0).Color 'White
                        g.FillPath(ABrush, PathGraph)
                        PathGraph.Reset()
                    End If
                Next i
            End If

            ' Right pass, applying the same band cases to each segment of MyST.SurfaceR.
            [iS] = MyST.SurfaceR.GetUpperBound(0)
            For j = 0 To [iS] - 1
                Xa = MyST.SurfaceR(j).X
                Xb = MyST.SurfaceR(j + 1).X
                Ya = MyST.SurfaceR(j).Y
                Yb = MyST.SurfaceR(j + 1).Y
                uXa = CInt(myXo + (Xa - Xo) * iDir * Xscale)
                uYa = CInt(MyYo + (Ya - Yo) * jDir * Yscale)
                uXb = CInt(myXo + (Xb - Xo) * iDir * Xscale)
                uYb = CInt(MyYo + (Yb - Yo) * jDir * Yscale)
                ' The first right-side strip starts 3 page units further left, so it overlaps the
                ' fill already drawn to its left.
                If (j = 0) Then
                    uXa = uXa - 3
                End If
                ' Case logic matches the left pass. Only the source points differ, and for j = 0
                ' the shifted left edge.
                If Xa < Xb Then 'the same above
                    For i = 1 To iL
                        Hi = ModBorings.Borings(iB).EL(i)
                        Hi = Math.Max(Hi, GwEl)
                        If (i + 1) <= iL Then
                            Lo = ModBorings.Borings(iB).EL(i + 1)
                            Lo = Math.Max(Lo, GwEl)
                        Else
                            Lo = GwEl
                        End If
                        uY1 = CInt(MyYo + (Hi - Yo) * jDir * Yscale)
                        Y2 = CInt(MyYo + (Lo - Yo) * jDir * Yscale)
                        ' Band fully under the surface segment: rectangle from Hi to Lo.
                        If Hi <= Ya And Hi <= Yb Then
                            PathGraph.AddLine(uXa, uY1, uXb, uY1)
                            PathGraph.AddLine(uXb, uY1, uXb, Y2)
                            PathGraph.AddLine(uXb, Y2, uXa, Y2)
                            PathGraph.AddLine(uXa, Y2, uXa, uY1)
                            ABrush.Color = Soils(ModBorings.Borings(iB).Layers(i)).Color
                            g.FillPath(ABrush, PathGraph)
                            PathGraph.Reset()
                        End If
                        If Yb > Ya Then
                            ' Rising ground crossing the band top only.
                            If Hi <= Yb And Hi > Ya And Lo < Ya Then
                                Y1i = Find_VALinBetweenX(Hi, Ya, Xa, Yb, Xb)
                                uX1 = CInt(myXo + (Y1i - Xo) * iDir * Xscale)
                                PathGraph.AddLine(uXa, uYa, uX1, uY1)
                                PathGraph.AddLine(uX1, uY1, uXb, uY1)
                                PathGraph.AddLine(uXb, uY1, uXb, Y2)
                                PathGraph.AddLine(uXb, Y2, uXa, Y2)
                                PathGraph.AddLine(uXa, Y2, uXa, uY1)
                                ABrush.Color = Soils(ModBorings.Borings(iB).Layers(i)).Color
                                g.FillPath(ABrush, PathGraph)
                                PathGraph.Reset()
                            End If
                            ' Rising ground crossing both band limits.
                            If Hi < Yb And Hi > Ya And Lo >= Ya And Lo <= Yb Then
                                Y1i = Find_VALinBetweenX(Hi, Ya, Xa, Yb, Xb)
                                uX1 = CInt(myXo + (Y1i - Xo) * iDir * Xscale)
                                Y2i = Find_VALinBetweenX(Lo, Ya, Xa, Yb, Xb)
                                X2i = CInt(myXo + (Y2i - Xo) * iDir * Xscale)
                                PathGraph.AddLine(X2i, Y2, uX1, uY1)
                                PathGraph.AddLine(uX1, uY1, uXb, uY1)
                                PathGraph.AddLine(uXb, uY1, uXb, Y2)
                                PathGraph.AddLine(uXb, Y2, X2i, Y2)
                                ABrush.Color = Soils(ModBorings.Borings(iB).Layers(i)).Color
                                g.FillPath(ABrush, PathGraph)
                                PathGraph.Reset()
                            End If
                            ' Rising ground crossing only the band bottom: triangle at the right
                            ' end.
                            If Hi >= Yb And Lo >= Ya And Lo < Yb Then
                                Y2i = Find_VALinBetweenX(Lo, Ya, Xa, Yb, Xb)
                                X2i = CInt(myXo + (Y2i - Xo) * iDir * Xscale)
                                PathGraph.AddLine(X2i, Y2, uXb, uYb)
                                PathGraph.AddLine(uXb, uYb, uXb, Y2)
                                PathGraph.AddLine(uXb, Y2, X2i, Y2)
                                ABrush.Color = Soils(ModBorings.Borings(iB).Layers(i)).Color
                                g.FillPath(ABrush, PathGraph)
                                PathGraph.Reset()
                            End If
                            'first layer
                            If i = 1 Then
                                ' First-layer gap above Hi on a rising right-side segment, filled
                                ' with Soils(0).
                                If Hi >= Ya And Hi < Yb Then
                                    Y1i = Find_VALinBetweenX(Hi, Ya, Xa, Yb, Xb)
                                    uX1 = CInt(myXo + (Y1i - Xo) * iDir * Xscale)
                                    PathGraph.AddLine(uX1, uY1, uXb, uYb)
                                    PathGraph.AddLine(uXb, uYb, uXb, uY1)
                                    PathGraph.AddLine(uXb, uY1, uX1, uY1)
                                    ABrush.Color = Soils(0).Color 'white
                                    g.FillPath(ABrush, PathGraph)
                                    PathGraph.Reset()
                                End If
                            End If
                        End If
                        ' Band spanning the whole segment: filled from the surface down to Lo.
                        If Hi > Ya And Hi > Yb And Lo <= Yb And Lo <= Ya Then
                            PathGraph.AddLine(uXa, uYa, uXb, uYb)
                            PathGraph.AddLine(uXb, uYb, uXb, Y2)
                            PathGraph.AddLine(uXb, Y2, uXa, Y2)
                            PathGraph.AddLine(uXa, Y2, uXa, uYa)
                            ABrush.Color = Soils(ModBorings.Borings(iB).Layers(i)).Color
                            g.FillPath(ABrush, PathGraph)
                            PathGraph.Reset()
                        End If
                        If Yb < Ya Then
                            ' Falling ground crossing the band top only.
                            If Hi <= Ya And Hi > Yb And Lo < Yb Then
                                Y1i = Find_VALinBetweenX(Hi, Ya, Xa, Yb, Xb)
                                uX1 = CInt(myXo + (Y1i - Xo) * iDir * Xscale)
                                PathGraph.AddLine(uXa, uY1, uX1, uY1)
                                PathGraph.AddLine(uX1, uY1, uXb, uYb)
                                PathGraph.AddLine(uXb, uYb, uXb, Y2)
                                PathGraph.AddLine(uXb, Y2, uXa, Y2)
                                PathGraph.AddLine(uXa, Y2, uXa, uY1)
                                ABrush.Color = Soils(ModBorings.Borings(iB).Layers(i)).Color
                                g.FillPath(ABrush, PathGraph)
                                PathGraph.Reset()
                            End If
                            ' Falling ground crossing both limits.
                            If Hi < Ya And Hi > Yb And Lo >= Yb And Lo <= Ya Then
                                Y1i = Find_VALinBetweenX(Hi, Ya, Xa, Yb, Xb)
                                uX1 = CInt(myXo + (Y1i - Xo) * iDir * Xscale)
                                Y2i = Find_VALinBetweenX(Lo, Ya, Xa, Yb, Xb)
                                X2i = CInt(myXo + (Y2i - Xo) * iDir * Xscale)
                                PathGraph.AddLine(uXa, uY1, uX1, uY1)
                                PathGraph.AddLine(uX1, uY1, X2i, Y2)
                                PathGraph.AddLine(X2i, Y2, uXa, Y2)
                                PathGraph.AddLine(uXa, Y2, uXa, uY1)
                                ABrush.Color = Soils(ModBorings.Borings(iB).Layers(i)).Color
                                g.FillPath(ABrush, PathGraph)
                                PathGraph.Reset()
                            End If
                            ' Falling ground crossing only the band bottom: triangle at the left
                            ' end.
                            If Hi >= Ya And Lo >= Yb And Lo < Ya Then
                                Y2i = Find_VALinBetweenX(Lo, Ya, Xa, Yb, Xb)
                                X2i = CInt(myXo + (Y2i - Xo) * iDir * Xscale)
                                PathGraph.AddLine(uXa, uYa, X2i, Y2)
                                PathGraph.AddLine(X2i, Y2, uXa, Y2)
                                PathGraph.AddLine(uXa, Y2, uXa, uYa)
                                ABrush.Color = Soils(ModBorings.Borings(iB).Layers(i)).Color
                                g.FillPath(ABrush, PathGraph)
                                PathGraph.Reset()
                            End If
                            'first layer
                            If i = 1 Then
                                ' First-layer gap above Hi on a falling right-side segment.
                                If Hi >= Yb And Hi < Ya Then
                                    Y1i = Find_VALinBetweenX(Hi, Ya, Xa, Yb, Xb)
                                    uX1 = CInt(myXo + (Y1i - Xo) * iDir * Xscale)
                                    PathGraph.AddLine(uXa, uYa, uX1, uY1)
                                    PathGraph.AddLine(uX1, uY1, uXa, uY1)
                                    PathGraph.AddLine(uXa, uY1, uXa, uYa)
                                    ABrush.Color = Soils(0).Color 'White
                                    g.FillPath(ABrush, PathGraph)
                                    PathGraph.Reset()
                                End If

                            End If
                        End If
                        ' Right-side ground above the first layer top everywhere on the segment:
                        ' Soils(0) fill down to Hi.
                        If Hi < Ya And Hi < Yb And i = 1 Then
                            PathGraph.AddLine(uXa, uYa, uXb, uYb)
                            PathGraph.AddLine(uXb, uYb, uXb, uY1)
                            PathGraph.AddLine(uXb, uY1, uXa, uY1)
                            PathGraph.AddLine(uXa, uY1, uXa, uYa)
                            ABrush.Color = Soils(0).Color 'White
                            g.FillPath(ABrush, PathGraph)
                            PathGraph.Reset()
                        End If
                    Next i
                End If
            Next j
        End If
        ' The path and brush are reused for every polygon through Reset and recolouring, so they
        ' are released only once, after all passes.
        PathGraph.Dispose()
        ABrush.Dispose()
        APen.Dispose()
    End Sub

    ''' <summary>
    ''' Prints the surface MyS as a data series, pairing each Px value with the Pz value at the same
    ''' index and handing the result to PrintDataSeries. The series uses the design section's first
    ''' surface setting and its GlobalXY setting.
    ''' </summary>
    Public Sub DrawLayerSurfaceP(ByRef ev As System.Drawing.Printing.PrintPageEventArgs, ByRef MyS As Surface, ByRef MyG As GraphSetting,
                                MyI As ProjectInformation, ByVal MyXo As Integer, ByVal MyYo As Integer, ByVal MyHeight As Integer, ByVal MyWidth As Integer,
                                ByRef DS As DesignSection)

        Dim i, iDs As Integer
        iDs = DS.StageCur
        ' The upper bound of Px sizes both arrays. Pz is read at the same indices, so it must have
        ' at least as many entries as Px.
        Dim ND As Integer = MyS.Px.GetUpperBound(0)
        Dim XX(ND), YY(ND) As Double
        For i = 0 To ND
            XX(i) = MyS.Px(i)
            YY(i) = MyS.Pz(i)
        Next i
        ' ND is passed as the last index, not a count, along with the page box and the print event
        ' for PrintDataSeries to draw on.
        PrintDataSeries(True, MyXo, MyYo, MyWidth, MyHeight, DS.SurfaceSettings(0), DS.GlobalXY, XX, YY, ND, ev)
    End Sub

#End Region

End Module
