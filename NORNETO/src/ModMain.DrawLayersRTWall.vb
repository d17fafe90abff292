' Fills the soil cross-section of one boring for a stage that contains a wall, painting each soil
' layer as filled polygons on the supplied Graphics. World coordinates become screen pixels
' through one offset, direction and scale formula taken from the graph settings. Three passes walk
' their geometry segment by segment: the left ground surface (for Retaining_wall_P walls, extended
' to meet the right surface), a flat strip across the wall top, and the right ground surface. A
' one-layer boring fills each segment down to the bottom elevation in one soil colour. A boring
' with more layers clips every layer band against every segment and fills the visible pieces, with
' optional uniform transparency and an optional stop before the right side.
Option Strict Off
Option Explicit On
Imports Ext = DevExpress.XtraEditors
Imports System.Math
Imports System.Drawing.Drawing2D
Partial Module ModMain

    ''' <summary>
    ''' Draws the layers of boring MyBindex between the surfaces of MyST and elevation BotEL. myXo
    ''' and MyYo are the pixels that the world origin values Xstar and Ystar land on, and MyG
    ''' supplies scales, axis ranges and reversal flags. MyW gives the wall's left x, width W and
    ''' top elevation, and R is read only for Retaining_wall_P walls. Layer data comes from the
    ''' shared ModBorings.Borings entry (Nlayers, EL, Layers) and colours from MODsoils.Soils.
    ''' </summary>
    Sub DrawLayers(ByRef g As Graphics, ByRef MyWidth As Integer, ByRef MyHeight As Integer, ByRef MyST As Stage, ByRef MyW As Wall,
                    ByRef MyG As MODgraphs.GraphSetting, ByRef MyI As MODprojectInfo.ProjectInformation, ByVal myXo As Integer, ByVal MyYo As Integer, ByRef MyBindex As Integer,
                    ByRef R As MOD_RT_WALL.RT_Wall, ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef DoNotDrawRightSideB As Boolean,
                    ByRef BotEL As Double)
        Dim Layer, SurfaceN As Integer
        Dim i, j As Integer
        Dim x1, y1, x2, y2 As Double
        Dim Ln As Integer
        Dim WeBot As Integer
        Dim Bindex As Integer
        Dim BotELL As Double
        ' Working copies of the boring index and bottom elevation; every later lookup and clamp
        ' reads these locals.
        Bindex = MyBindex
        BotELL = BotEL
        ' One GraphicsPath serves every polygon: consecutive AddLine calls join into one figure,
        ' FillPath closes it back to its first point, and Reset empties the path so the next
        ' polygon does not inherit old lines.
        Dim path As GraphicsPath = New GraphicsPath
        Dim ScaleX As Double = MyG.ScaleX
        Dim ScaleY As Double = MyG.ScaleY

        Dim Xdire, Ydire As Integer
        Dim Xstar, Ystar As Double
        ' A single brush is recoloured before each fill; its starting black is always overwritten
        ' before use.
        Dim SM As SolidBrush = New SolidBrush(System.Drawing.Color.Black)
        Dim myPen As Pen = New Pen(System.Drawing.Color.Red)
        myPen.Width = 3
        ' The Finally block disposes the path, brush and pen on every exit, including the Exit Sub
        ' taken when the right side is suppressed and any exception thrown by a lookup or a fill.
        Try
        ' set directions
        If MyG.ReverseX = True Then
            Xdire = -1
            Xstar = MyG.Xmax
        Else
            Xdire = 1
            Xstar = MyG.Xmin
        End If
        If MyG.ReverseY = True Then
            Ydire = -1
            Ystar = MyG.Ymax
        Else
            Ydire = 1
            Ystar = MyG.Ymin
        End If

        ' Screen coordinates are Integer. Under Option Strict Off each Double expression is
        ' converted implicitly, rounding to the nearest integer with halves going to the even
        ' value, and raising OverflowException when the result falls outside the Integer range.
        Dim SurfaceRN, SurfaceLN, j2, X3, Y3, X4, Y4, XP, Xv1, Ytop, Yv2, YbotL, YbotR As Integer
        Dim Xv2, WLayer, Ybase, Xbase As Double
        ' SurfaceL is a local array filled from the stage's left surface, so the ReDim Preserve
        ' calls below grow only this array and never resize MyST.SurfaceL.
        SurfaceLN = MyST.SurfaceL.GetUpperBound(0)
        Dim SurfaceL(SurfaceLN) As NORNETO.ModMain.Dpoint
        Dim ExtendWall As Boolean
        Dim Xvalues(), XP2, XF, YF As Double
        For i = 0 To SurfaceLN
            SurfaceL(i) = MyST.SurfaceL(i)
        Next i
        ' Transfer surfaces with new increased Nvalue
        If (MyW.WallType = WallTypes.Retaining_wall_P) Then
            ' The extension runs only when points 1 and 2 of R share one y and point 2 lies right
            ' of MyW.X. Otherwise only the joining point below is added.
            If R.y(1) = R.y(2) And R.x(2) > MyW.X Then
                ' Inter_ClosedPath_MultiYatX receives R's y and x arrays and the elevation of the
                ' last left point; only when it returns True are the values it placed in Xvalues
                ' used as extra points.
                ExtendWall = Inter_ClosedPath_MultiYatX(R.y, R.x, Xvalues, SurfaceL(SurfaceLN).Y, False)
                If ExtendWall = True Then
                    ' Values are appended in the order returned, not sorted, and only those left
                    ' of SurfaceR(0).X; each copies the previous point's elevation, which
                    ' therefore stays the original last left elevation. Example: last left point
                    ' (5, 10), Xvalues 7 and 12, SurfaceR(0).X 10: (7, 10) is added, 12 is
                    ' dropped, then (R.x(2), R.y(2)) and SurfaceR(0) follow.
                    For i = 0 To Xvalues.GetUpperBound(0)
                        If Xvalues(i) < MyST.SurfaceR(0).X Then
                            SurfaceLN = SurfaceLN + 1
                            ReDim Preserve SurfaceL(SurfaceLN)
                            SurfaceL(SurfaceLN).X = Xvalues(i)
                            SurfaceL(SurfaceLN).Y = SurfaceL(SurfaceLN - 1).Y
                        End If
                    Next i
                    ' Add extra point
                    SurfaceLN = SurfaceLN + 1
                    ReDim Preserve SurfaceL(SurfaceLN)
                    SurfaceL(SurfaceLN).X = R.x(2)
                    SurfaceL(SurfaceLN).Y = R.y(2)
                End If
            End If
            ' Whether or not the extension ran, every Retaining_wall_P case ends the left polyline
            ' on SurfaceR(0), joining it to the right surface.
            SurfaceLN = SurfaceLN + 1
            ReDim Preserve SurfaceL(SurfaceLN)
            SurfaceL(SurfaceLN) = MyST.SurfaceR(0)
        End If

        ' Screen y of the bottom elevation; every single-layer polygon is closed along this line.
        YbotL = MyYo + (BotELL - Ystar) * Ydire * ScaleY
        ' The layer count selects the branch: exactly 1 gives plain fills, more than 1 gives the
        ' clipped band passes, and 0 or less matches neither test, so nothing is drawn.
        Layer = ModBorings.Borings(Bindex).Nlayers
        If Layer = 1 Then
            ' Each left segment becomes a four-sided polygon: along the surface from point j to
            ' j+1, straight down to YbotL, back along the bottom and up to the start. In this
            ' branch the direction of x is not checked, so segments running leftward are filled
            ' too.
            For j = 0 To SurfaceLN - 1
                Layer = ModBorings.Borings(Bindex).Nlayers
                If Layer = 1 Then
                    ' Example with Xdire 1, Xmin 0, ScaleX 4 and myXo 30: a surface point at x
                    ' 12.5 maps to 30 + 12.5 * 4 = 80.
                    X3 = myXo + (SurfaceL(j).X - Xstar) * Xdire * ScaleX
                    Y3 = MyYo + (SurfaceL(j).Y - Ystar) * Ydire * ScaleY
                    X4 = myXo + (SurfaceL(j + 1).X - Xstar) * Xdire * ScaleX
                    Y4 = MyYo + (SurfaceL(j + 1).Y - Ystar) * Ydire * ScaleY
                    path.AddLine(X3, Y3, X4, Y4)
                    path.AddLine(X4, Y4, X4, YbotL)
                    path.AddLine(X4, YbotL, X3, YbotL)
                    path.AddLine(X3, YbotL, X3, Y3)
                    ' Soils is indexed by the soil number stored in the boring's Layers list for
                    ' this layer, not by the layer number itself.
                    SM.Color = MODsoils.Soils(ModBorings.Borings(Bindex).Layers(Layer)).Color
                    ' Transparency replaces only the alpha with TranLevel and keeps red, green and
                    ' blue; Color.FromArgb throws ArgumentException when TranLevel is outside 0 to
                    ' 255.
                    If ShowTransparentB = True Then
                        SM.Color = Color.FromArgb(TranLevel, CInt(SM.Color.R), CInt(SM.Color.G), CInt(SM.Color.B))
                    End If
                    g.FillPath(SM, path)
                    path.Reset()
                End If
            Next j
            ' After the segments, one rectangle covers the gap from the last left point to the
            ' wall's right edge MyW.X + MyW.W, down to YbotL. Its top reuses Y3, so it is flat at
            ' the last point's elevation; for Retaining_wall_P walls that last point is
            ' SurfaceR(0).
            If Layer = 1 Then
                X3 = myXo + (SurfaceL(SurfaceLN).X - Xstar) * Xdire * ScaleX
                Y3 = MyYo + (SurfaceL(SurfaceLN).Y - Ystar) * Ydire * ScaleY
                ' If the wall's right edge lies left of the last left point the rectangle is
                ' simply drawn mirrored; FillPath does not care about winding here.
                X4 = myXo + (MyW.X + MyW.W - Xstar) * Xdire * ScaleX
                Y4 = Y3
                path.AddLine(X3, Y3, X4, Y4)
                path.AddLine(X4, Y4, X4, YbotL)
                path.AddLine(X4, YbotL, X3, YbotL)
                path.AddLine(X3, YbotL, X3, Y3)
                SM.Color = MODsoils.Soils(ModBorings.Borings(Bindex).Layers(Layer)).Color
                If ShowTransparentB = True Then
                    SM.Color = Color.FromArgb(TranLevel, CInt(SM.Color.R), CInt(SM.Color.G), CInt(SM.Color.B))
                End If
                g.FillPath(SM, path)
                path.Reset()
            End If
            ' Returning here skips the whole right side; the Finally block still releases the
            ' drawing objects.
            If DoNotDrawRightSideB = True Then Exit Sub
            SurfaceRN = MyST.SurfaceR.GetUpperBound(0)
            ' set YbotL on right side
            YbotL = MyYo + (BotELL - Ystar) * Ydire * ScaleY
            ' The right surface is filled the same way as the left one, segment by segment down to
            ' YbotL, reading MyST.SurfaceR directly rather than a local copy.
            For j = 0 To SurfaceRN - 1
                Layer = ModBorings.Borings(Bindex).Nlayers
                If Layer = 1 Then
                    X3 = myXo + (MyST.SurfaceR(j).X - Xstar) * Xdire * ScaleX
                    Y3 = MyYo + (MyST.SurfaceR(j).Y - Ystar) * Ydire * ScaleY
                    X4 = myXo + (MyST.SurfaceR(j + 1).X - Xstar) * Xdire * ScaleX
                    Y4 = MyYo + (MyST.SurfaceR(j + 1).Y - Ystar) * Ydire * ScaleY
                    path.AddLine(X3, Y3, X4, Y4)
                    path.AddLine(X4, Y4, X4, YbotL)
                    path.AddLine(X4, YbotL, X3, YbotL)
                    path.AddLine(X3, YbotL, X3, Y3)
                    SM.Color = MODsoils.Soils(ModBorings.Borings(Bindex).Layers(Layer)).Color
                    If ShowTransparentB = True Then
                        SM.Color = Color.FromArgb(TranLevel, CInt(SM.Color.R), CInt(SM.Color.G), CInt(SM.Color.B))
                    End If
                    g.FillPath(SM, path)
                    path.Reset()
                End If
            Next j

        End If
        path.Reset()
        ' Multi-layer drawing: for each segment and each layer i, the band between the layer top
        ' Ybase and the layer bottom Xbase (both elevations) is clipped against the segment and
        ' each visible piece is filled. Cases are tested independently, so one layer can add more
        ' than one polygon for a segment.
        If Layer > 1 Then
            ' first Do left side
            ' ON Layer boundary
            SurfaceLN = SurfaceL.GetUpperBound(0)
            ' Each left segment runs from (x1, y1) to (x2, y2) in world units, with (X3, Y3) and
            ' (X4, Y4) as its screen ends.
            For j = 0 To SurfaceLN - 1
                x1 = SurfaceL(j).X
                x2 = SurfaceL(j + 1).X
                y1 = SurfaceL(j).Y
                y2 = SurfaceL(j + 1).Y
                X3 = myXo + (x1 - Xstar) * Xdire * ScaleX
                Y3 = MyYo + (y1 - Ystar) * Ydire * ScaleY
                X4 = myXo + (x2 - Xstar) * Xdire * ScaleX
                Y4 = MyYo + (y2 - Ystar) * Ydire * ScaleY
                ' Only segments whose x increases are drawn here; vertical steps and segments
                ' running back to the left add no polygons.
                If x1 < x2 Then
                    ' Traveling froM left To right
                    ' Along Layer
                    For i = 1 To Layer
                        ' Ybase is the top of layer i and Xbase its bottom, the next layer's top
                        ' or BotELL for the last layer; both are clamped up to BotELL. Example:
                        ' EL(1..3) = 12, 8, 3 with BotELL 5 gives bands 12 to 8, 8 to 5 and 5 to
                        ' 5, the last having no height.
                        Ybase = ModBorings.Borings(Bindex).EL(i)
                        Ybase = Max(Ybase, BotELL)
                        If i + 1 <= Layer Then
                            Xbase = ModBorings.Borings(Bindex).EL(i + 1)
                            Xbase = Max(Xbase, BotELL)
                        Else
                            Xbase = BotELL
                        End If
                        ' Band top and bottom in screen pixels; with Ydire -1 a higher elevation
                        ' gives a smaller value.
                        Ytop = MyYo + (Ybase - Ystar) * Ydire * ScaleY
                        YbotL = MyYo + (Xbase - Ystar) * Ydire * ScaleY
                        ' Band top at or below both segment ends: the surface never cuts into the
                        ' band, so the full rectangle between X3 and X4 from Ytop to YbotL is
                        ' filled.
                        If Ybase <= y1 And Ybase <= y2 Then
                            path.AddLine(X3, Ytop, X4, Ytop)
                            path.AddLine(X4, Ytop, X4, YbotL)
                            path.AddLine(X4, YbotL, X3, YbotL)
                            path.AddLine(X3, YbotL, X3, Ytop)
                            SM.Color = MODsoils.Soils(ModBorings.Borings(Bindex).Layers(i)).Color
                            If ShowTransparentB = True Then
                                SM.Color = Color.FromArgb(TranLevel, CInt(SM.Color.R), CInt(SM.Color.G), CInt(SM.Color.B))
                            End If
                            g.FillPath(SM, path)
                            path.Reset()
                        End If
                        ' Rising segment: the band is clipped where its top or bottom elevation
                        ' meets the segment. Find_VALinBetweenX is given that elevation plus both
                        ' end points, and its result, turned into a screen x, becomes the crossing
                        ' vertex, Xv1 for the top and XP for the bottom.
                        If y2 > y1 Then
                            ' Top crosses, bottom below y1: the polygon climbs the surface from
                            ' the start to the top crossing, runs along the band top to X4 and
                            ' closes round the bottom. Example: segment (0, 10) to (10, 20) with
                            ' band 15 to 5 takes its corner where the segment reaches 15.
                            If Ybase <= y2 And Ybase > y1 And Xbase < y1 Then
                                ' Over layer boundary line
                                Xv2 = Find_VALinBetweenX(Ybase, y1, x1, y2, x2)
                                Xv1 = myXo + (Xv2 - Xstar) * Xdire * ScaleX

                                path.AddLine(X3, Y3, Xv1, Ytop)
                                path.AddLine(Xv1, Ytop, X4, Ytop)
                                path.AddLine(X4, Ytop, X4, YbotL)
                                path.AddLine(X4, YbotL, X3, YbotL)
                                path.AddLine(X3, YbotL, X3, Ytop)
                                SM.Color = MODsoils.Soils(ModBorings.Borings(Bindex).Layers(i)).Color
                                If ShowTransparentB = True Then
                                    SM.Color = Color.FromArgb(TranLevel, CInt(SM.Color.R), CInt(SM.Color.G), CInt(SM.Color.B))
                                End If
                                g.FillPath(SM, path)
                                path.Reset()
                            End If
                            ' Both band edges cross the segment: a quadrilateral rises along the
                            ' surface from the bottom crossing XP to the top crossing Xv1, runs
                            ' along the top to X4, drops to YbotL and returns along the bottom.
                            ' Example: segment (0, 10) to (10, 20) with band 16 to 12.
                            If Ybase < y2 And Ybase > y1 And Xbase >= y1 And Xbase <= y2 Then
                                ' Two layer boundary lines
                                Xv2 = Find_VALinBetweenX(Ybase, y1, x1, y2, x2)
                                Xv1 = myXo + (Xv2 - Xstar) * Xdire * ScaleX
                                WLayer = Find_VALinBetweenX(Xbase, y1, x1, y2, x2)
                                XP = myXo + (WLayer - Xstar) * Xdire * ScaleX
                                path.AddLine(XP, YbotL, Xv1, Ytop)
                                path.AddLine(Xv1, Ytop, X4, Ytop)
                                path.AddLine(X4, Ytop, X4, YbotL)
                                path.AddLine(X4, YbotL, XP, YbotL)
                                SM.Color = MODsoils.Soils(ModBorings.Borings(Bindex).Layers(i)).Color
                                If ShowTransparentB = True Then
                                    SM.Color = Color.FromArgb(TranLevel, CInt(SM.Color.R), CInt(SM.Color.G), CInt(SM.Color.B))
                                End If

                                g.FillPath(SM, path)
                                path.Reset()
                            End If
                            ' Only the bottom crosses: the top is at or above y2, so the piece is
                            ' the triangle between the bottom crossing, the upper end (X4, Y4) and
                            ' the point below it at YbotL.
                            If Ybase >= y2 And Xbase >= y1 And Xbase < y2 Then
                                ' Over Layer bondary line
                                WLayer = Find_VALinBetweenX(Xbase, y1, x1, y2, x2)
                                XP = myXo + (WLayer - Xstar) * Xdire * ScaleX

                                path.AddLine(XP, YbotL, X4, Y4)
                                path.AddLine(X4, Y4, X4, YbotL)
                                path.AddLine(X4, YbotL, XP, YbotL)
                                SM.Color = MODsoils.Soils(ModBorings.Borings(Bindex).Layers(i)).Color
                                If ShowTransparentB = True Then
                                    SM.Color = Color.FromArgb(TranLevel, CInt(SM.Color.R), CInt(SM.Color.G), CInt(SM.Color.B))
                                End If
                                g.FillPath(SM, path)
                                path.Reset()
                            End If
                            ' If layer just found closes polJ is done
                            If (i = 1) Then
                                If Ybase >= y1 And Ybase < y2 Then
                                    ' Over layer boundary line
                                    Xv2 = Find_VALinBetweenX(Ybase, y1, x1, y2, x2)
                                    Xv1 = myXo + (Xv2 - Xstar) * Xdire * ScaleX

                                    path.AddLine(Xv1, Ytop, X4, Y4)
                                    path.AddLine(X4, Y4, X4, Ytop)
                                    path.AddLine(X4, Ytop, Xv1, Ytop)
                                    SM.Color = MODsoils.Soils(0).Color
                                    If ShowTransparentB = True Then
                                        SM.Color = Color.FromArgb(TranLevel, CInt(SM.Color.R), CInt(SM.Color.G), CInt(SM.Color.B))
                                    End If
                                    g.FillPath(SM, path)
                                    path.Reset()

                                End If
                            End If
                        End If
                        ' Band top above both ends and bottom at or below both: the surface cuts
                        ' across the whole band, so the polygon follows the segment itself down to
                        ' YbotL. A band whose bottom is above both ends matches no case and draws
                        ' nothing for this segment.
                        If Ybase > y1 And Ybase > y2 And Xbase <= y2 And Xbase <= y1 Then
                            ' All layer above Water surface
                            path.AddLine(X3, Y3, X4, Y4)
                            path.AddLine(X4, Y4, X4, YbotL)
                            path.AddLine(X4, YbotL, X3, YbotL)
                            path.AddLine(X3, YbotL, X3, Y3)
                            SM.Color = MODsoils.Soils(ModBorings.Borings(Bindex).Layers(i)).Color
                            If ShowTransparentB = True Then
                                SM.Color = Color.FromArgb(TranLevel, CInt(SM.Color.R), CInt(SM.Color.G), CInt(SM.Color.B))
                            End If
                            g.FillPath(SM, path)
                            path.Reset()
                        End If
                        ' Falling segment: the same three cut cases as the rising one, mirrored so
                        ' the higher end is at X3 and the crossings lie toward the left.
                        If y2 < y1 Then
                            ' Top crosses, bottom below y2: along the band top from X3 to the
                            ' crossing, down the surface to the lower end, then round the bottom
                            ' back to X3.
                            If Ybase <= y1 And Ybase > y2 And Xbase < y2 Then
                                ' Over layer boundary line
                                Xv2 = Find_VALinBetweenX(Ybase, y1, x1, y2, x2)
                                Xv1 = myXo + (Xv2 - Xstar) * Xdire * ScaleX
                                path.AddLine(X3, Ytop, Xv1, Ytop)
                                path.AddLine(Xv1, Ytop, X4, Y4)
                                path.AddLine(X4, Y4, X4, YbotL)
                                path.AddLine(X4, YbotL, X3, YbotL)
                                path.AddLine(X3, YbotL, X3, Ytop)
                                SM.Color = MODsoils.Soils(ModBorings.Borings(Bindex).Layers(i)).Color
                                If ShowTransparentB = True Then
                                    SM.Color = Color.FromArgb(TranLevel, CInt(SM.Color.R), CInt(SM.Color.G), CInt(SM.Color.B))
                                End If
                                g.FillPath(SM, path)
                                path.Reset()
                            End If
                            ' Both edges cross: along the band top from X3 to the top crossing,
                            ' down the surface to the bottom crossing, then back along the bottom
                            ' to X3.
                            If Ybase < y1 And Ybase > y2 And Xbase >= y2 And Xbase <= y1 Then
                                ' Two layer boundary lines
                                Xv2 = Find_VALinBetweenX(Ybase, y1, x1, y2, x2)
                                Xv1 = myXo + (Xv2 - Xstar) * Xdire * ScaleX
                                WLayer = Find_VALinBetweenX(Xbase, y1, x1, y2, x2)
                                XP = myXo + (WLayer - Xstar) * Xdire * ScaleX
                                path.AddLine(X3, Ytop, Xv1, Ytop)
                                path.AddLine(Xv1, Ytop, XP, YbotL)
                                path.AddLine(XP, YbotL, X3, YbotL)
                                path.AddLine(X3, YbotL, X3, Ytop)
                                SM.Color = MODsoils.Soils(ModBorings.Borings(Bindex).Layers(i)).Color
                                If ShowTransparentB = True Then
                                    SM.Color = Color.FromArgb(TranLevel, CInt(SM.Color.R), CInt(SM.Color.G), CInt(SM.Color.B))
                                End If
                                g.FillPath(SM, path)
                                path.Reset()
                            End If
                            ' Only the bottom crosses: the triangle between the higher end (X3,
                            ' Y3), the bottom crossing and the point below X3 at YbotL.
                            If Ybase >= y1 And Xbase >= y2 And Xbase < y1 Then
                                ' Over layer bondary line
                                WLayer = Find_VALinBetweenX(Xbase, y1, x1, y2, x2)
                                XP = myXo + (WLayer - Xstar) * Xdire * ScaleX
                                path.AddLine(X3, Y3, XP, YbotL)
                                path.AddLine(XP, YbotL, X3, YbotL)
                                path.AddLine(X3, YbotL, X3, Y3)
                                SM.Color = MODsoils.Soils(ModBorings.Borings(Bindex).Layers(i)).Color
                                If ShowTransparentB = True Then
                                    SM.Color = Color.FromArgb(TranLevel, CInt(SM.Color.R), CInt(SM.Color.G), CInt(SM.Color.B))
                                End If
                                g.FillPath(SM, path)
                                path.Reset()
                            End If
                            ' Layer 1 on a falling segment: the triangle left of the crossing,
                            ' between the surface and the layer top, takes the Soils(0) colour.
                            If (i = 1) Then
                                If Ybase >= y2 And Ybase < y1 Then
                                    ' Over layer boundary line
                                    Xv2 = Find_VALinBetweenX(Ybase, y1, x1, y2, x2)
                                    Xv1 = myXo + (Xv2 - Xstar) * Xdire * ScaleX

                                    path.AddLine(X3, Y3, Xv1, Ytop)
                                    path.AddLine(Xv1, Ytop, X3, Ytop)
                                    path.AddLine(X3, Ytop, X3, Y3)
                                    SM.Color = MODsoils.Soils(0).Color
                                    If ShowTransparentB = True Then
                                        SM.Color = Color.FromArgb(TranLevel, CInt(SM.Color.R), CInt(SM.Color.G), CInt(SM.Color.B))
                                    End If
                                    g.FillPath(SM, path)
                                    path.Reset()

                                End If
                            End If
                        End If
                        ' Layer 1 top below both ends: the whole strip between the segment and the
                        ' layer top is filled with the Soils(0) colour, on top of the band
                        ' rectangle already drawn by the first case for the same layer.
                        If Ybase < y1 And Ybase < y2 And i = 1 Then
                            ' Soil above water  but entirly above the GS
                            path.AddLine(X3, Y3, X4, Y4)
                            path.AddLine(X4, Y4, X4, Ytop)
                            path.AddLine(X4, Ytop, X3, Ytop)
                            path.AddLine(X3, Ytop, X3, Y3)
                            SM.Color = MODsoils.Soils(0).Color
                            If ShowTransparentB = True Then
                                SM.Color = Color.FromArgb(TranLevel, CInt(SM.Color.R), CInt(SM.Color.G), CInt(SM.Color.B))
                            End If
                            g.FillPath(SM, path)
                            path.Reset()
                        End If
                    Next i
                End If
            Next j
            ' Next Do top of wall at right side
            x1 = MyW.X
            x2 = MyW.X + MyW.W
            y1 = MyW.Top
            y2 = MyW.Top
            X3 = myXo + (x1 - Xstar) * Xdire * ScaleX
            Y3 = MyYo + (y1 - Ystar) * Ydire * ScaleY
            X4 = myXo + (x2 - Xstar) * Xdire * ScaleX
            Y4 = MyYo + (y2 - Ystar) * Ydire * ScaleY
            ' With y1 equal to y2 the rising and falling branches cannot fire, leaving the full
            ' rectangle, the full band down to its bottom, and for layer 1 the Soils(0) strip
            ' between wall top and layer top. A zero or negative wall width skips the strip
            ' entirely.
            If x1 < x2 Then
                ' Traveling froM left To right
                ' Along Layer
                For i = 1 To Layer
                    Ybase = ModBorings.Borings(Bindex).EL(i)
                    Ybase = Max(Ybase, BotELL)
                    If i + 1 <= Layer Then
                        Xbase = ModBorings.Borings(Bindex).EL(i + 1)
                        Xbase = Max(Xbase, BotELL)
                    Else
                        Xbase = BotELL
                    End If
                    Ytop = MyYo + (Ybase - Ystar) * Ydire * ScaleY
                    YbotL = MyYo + (Xbase - Ystar) * Ydire * ScaleY
                    ' Layer top at or below the wall top: the band fills the whole width of the
                    ' wall strip.
                    If Ybase <= y1 And Ybase <= y2 Then
                        path.AddLine(X3, Ytop, X4, Ytop)
                        path.AddLine(X4, Ytop, X4, YbotL)
                        path.AddLine(X4, YbotL, X3, YbotL)
                        path.AddLine(X3, YbotL, X3, Ytop)
                        SM.Color = MODsoils.Soils(ModBorings.Borings(Bindex).Layers(i)).Color
                        If ShowTransparentB = True Then
                            SM.Color = Color.FromArgb(TranLevel, CInt(SM.Color.R), CInt(SM.Color.G), CInt(SM.Color.B))
                        End If
                        g.FillPath(SM, path)
                        path.Reset()
                    End If
                    If y2 > y1 Then
                        If Ybase <= y2 And Ybase > y1 And Xbase < y1 Then
                            ' Over layer boundary line
                            Xv2 = Find_VALinBetweenX(Ybase, y1, x1, y2, x2)
                            Xv1 = myXo + (Xv2 - Xstar) * Xdire * ScaleX

                            path.AddLine(X3, Y3, Xv1, Ytop)
                            path.AddLine(Xv1, Ytop, X4, Ytop)
                            path.AddLine(X4, Ytop, X4, YbotL)
                            path.AddLine(X4, YbotL, X3, YbotL)
                            path.AddLine(X3, YbotL, X3, Ytop)
                            SM.Color = MODsoils.Soils(ModBorings.Borings(Bindex).Layers(i)).Color
                            If ShowTransparentB = True Then
                                SM.Color = Color.FromArgb(TranLevel, CInt(SM.Color.R), CInt(SM.Color.G), CInt(SM.Color.B))
                            End If
                            g.FillPath(SM, path)
                            path.Reset()
                        End If
                        If Ybase < y2 And Ybase > y1 And Xbase >= y1 And Xbase <= y2 Then
                            ' Two layer boundary lines
                            Xv2 = Find_VALinBetweenX(Ybase, y1, x1, y2, x2)
                            Xv1 = myXo + (Xv2 - Xstar) * Xdire * ScaleX
                            WLayer = Find_VALinBetweenX(Xbase, y1, x1, y2, x2)
                            XP = myXo + (WLayer - Xstar) * Xdire * ScaleX
                            path.AddLine(XP, YbotL, Xv1, Ytop)
                            path.AddLine(Xv1, Ytop, X4, Ytop)
                            path.AddLine(X4, Ytop, X4, YbotL)
                            path.AddLine(X4, YbotL, XP, YbotL)
                            SM.Color = MODsoils.Soils(ModBorings.Borings(Bindex).Layers(i)).Color
                            If ShowTransparentB = True Then
                                SM.Color = Color.FromArgb(TranLevel, CInt(SM.Color.R), CInt(SM.Color.G), CInt(SM.Color.B))
                            End If

                            g.FillPath(SM, path)
                            path.Reset()
                        End If
                        If Ybase >= y2 And Xbase >= y1 And Xbase < y2 Then
                            ' Over Layer bondary line
                            WLayer = Find_VALinBetweenX(Xbase, y1, x1, y2, x2)
                            XP = myXo + (WLayer - Xstar) * Xdire * ScaleX

                            path.AddLine(XP, YbotL, X4, Y4)
                            path.AddLine(X4, Y4, X4, YbotL)
                            path.AddLine(X4, YbotL, XP, YbotL)
                            SM.Color = MODsoils.Soils(ModBorings.Borings(Bindex).Layers(i)).Color
                            If ShowTransparentB = True Then
                                SM.Color = Color.FromArgb(TranLevel, CInt(SM.Color.R), CInt(SM.Color.G), CInt(SM.Color.B))
                            End If
                            g.FillPath(SM, path)
                            path.Reset()
                        End If
                        ' If layer just found closes polJ is done
                        If (i = 1) Then
                            If Ybase >= y1 And Ybase < y2 Then
                                ' Over layer boundary line
                                Xv2 = Find_VALinBetweenX(Ybase, y1, x1, y2, x2)
                                Xv1 = myXo + (Xv2 - Xstar) * Xdire * ScaleX

                                path.AddLine(Xv1, Ytop, X4, Y4)
                                path.AddLine(X4, Y4, X4, Ytop)
                                path.AddLine(X4, Ytop, Xv1, Ytop)
                                SM.Color = MODsoils.Soils(0).Color
                                If ShowTransparentB = True Then
                                    SM.Color = Color.FromArgb(TranLevel, CInt(SM.Color.R), CInt(SM.Color.G), CInt(SM.Color.B))
                                End If
                                g.FillPath(SM, path)
                                path.Reset()

                            End If
                        End If
                    End If
                    ' Layer top above the wall top and bottom at or below it: the fill runs from
                    ' the wall top down to the band bottom.
                    If Ybase > y1 And Ybase > y2 And Xbase <= y2 And Xbase <= y1 Then
                        ' All layer above Water surface
                        path.AddLine(X3, Y3, X4, Y4)
                        path.AddLine(X4, Y4, X4, YbotL)
                        path.AddLine(X4, YbotL, X3, YbotL)
                        path.AddLine(X3, YbotL, X3, Y3)
                        SM.Color = MODsoils.Soils(ModBorings.Borings(Bindex).Layers(i)).Color
                        If ShowTransparentB = True Then
                            SM.Color = Color.FromArgb(TranLevel, CInt(SM.Color.R), CInt(SM.Color.G), CInt(SM.Color.B))
                        End If
                        g.FillPath(SM, path)
                        path.Reset()
                    End If
                    If y2 < y1 Then
                        If Ybase <= y1 And Ybase > y2 And Xbase < y2 Then
                            ' Over layer boundary line
                            Xv2 = Find_VALinBetweenX(Ybase, y1, x1, y2, x2)
                            Xv1 = myXo + (Xv2 - Xstar) * Xdire * ScaleX
                            path.AddLine(X3, Ytop, Xv1, Ytop)
                            path.AddLine(Xv1, Ytop, X4, Y4)
                            path.AddLine(X4, Y4, X4, YbotL)
                            path.AddLine(X4, YbotL, X3, YbotL)
                            path.AddLine(X3, YbotL, X3, Ytop)
                            SM.Color = MODsoils.Soils(ModBorings.Borings(Bindex).Layers(i)).Color
                            If ShowTransparentB = True Then
                                SM.Color = Color.FromArgb(TranLevel, CInt(SM.Color.R), CInt(SM.Color.G), CInt(SM.Color.B))
                            End If
                            g.FillPath(SM, path)
                            path.Reset()
                        End If
                        If Ybase < y1 And Ybase > y2 And Xbase >= y2 And Xbase <= y1 Then
                            ' Two layer boundary lines
                            Xv2 = Find_VALinBetweenX(Ybase, y1, x1, y2, x2)
                            Xv1 = myXo + (Xv2 - Xstar) * Xdire * ScaleX
                            WLayer = Find_VALinBetweenX(Xbase, y1, x1, y2, x2)
                            XP = myXo + (WLayer - Xstar) * Xdire * ScaleX
                            path.AddLine(X3, Ytop, Xv1, Ytop)
                            path.AddLine(Xv1, Ytop, XP, YbotL)
                            path.AddLine(XP, YbotL, X3, YbotL)
                            path.AddLine(X3, YbotL, X3, Ytop)
                            SM.Color = MODsoils.Soils(ModBorings.Borings(Bindex).Layers(i)).Color
                            If ShowTransparentB = True Then
                                SM.Color = Color.FromArgb(TranLevel, CInt(SM.Color.R), CInt(SM.Color.G), CInt(SM.Color.B))
                            End If
                            g.FillPath(SM, path)
                            path.Reset()
                        End If
                        If Ybase >= y1 And Xbase >= y2 And Xbase < y1 Then
                            ' Over layer bondary line
                            WLayer = Find_VALinBetweenX(Xbase, y1, x1, y2, x2)
                            XP = myXo + (WLayer - Xstar) * Xdire * ScaleX
                            path.AddLine(X3, Y3, XP, YbotL)
                            path.AddLine(XP, YbotL, X3, YbotL)
                            path.AddLine(X3, YbotL, X3, Y3)
                            SM.Color = MODsoils.Soils(ModBorings.Borings(Bindex).Layers(i)).Color
                            If ShowTransparentB = True Then
                                SM.Color = Color.FromArgb(TranLevel, CInt(SM.Color.R), CInt(SM.Color.G), CInt(SM.Color.B))
                            End If
                            g.FillPath(SM, path)
                            path.Reset()
                        End If
                        If (i = 1) Then
                            If Ybase >= y2 And Ybase < y1 Then
                                ' Over layer boundary line
                                Xv2 = Find_VALinBetweenX(Ybase, y1, x1, y2, x2)
                                Xv1 = myXo + (Xv2 - Xstar) * Xdire * ScaleX

                                path.AddLine(X3, Y3, Xv1, Ytop)
                                path.AddLine(Xv1, Ytop, X3, Ytop)
                                path.AddLine(X3, Ytop, X3, Y3)
                                SM.Color = MODsoils.Soils(0).Color
                                If ShowTransparentB = True Then
                                    SM.Color = Color.FromArgb(TranLevel, CInt(SM.Color.R), CInt(SM.Color.G), CInt(SM.Color.B))
                                End If
                                g.FillPath(SM, path)
                                path.Reset()

                            End If
                        End If
                    End If
                    ' Layer 1 top below the wall top: the gap between them is filled with the
                    ' Soils(0) colour.
                    If Ybase < y1 And Ybase < y2 And i = 1 Then
                        ' Soil above water  but entirly above the GS
                        path.AddLine(X3, Y3, X4, Y4)
                        path.AddLine(X4, Y4, X4, Ytop)
                        path.AddLine(X4, Ytop, X3, Ytop)
                        path.AddLine(X3, Ytop, X3, Y3)
                        SM.Color = MODsoils.Soils(0).Color
                        If ShowTransparentB = True Then
                            SM.Color = Color.FromArgb(TranLevel, CInt(SM.Color.R), CInt(SM.Color.G), CInt(SM.Color.B))
                        End If
                        g.FillPath(SM, path)
                        path.Reset()
                    End If
                Next i
            End If
            ' Next RightSideD
            If DoNotDrawRightSideB = True Then Exit Sub
            SurfaceRN = MyST.SurfaceR.GetUpperBound(0)
            For j = 0 To SurfaceRN - 1
                x1 = MyST.SurfaceR(j).X
                x2 = MyST.SurfaceR(j + 1).X
                y1 = MyST.SurfaceR(j).Y
                y2 = MyST.SurfaceR(j + 1).Y
                X3 = myXo + (x1 - Xstar) * Xdire * ScaleX
                Y3 = MyYo + (y1 - Ystar) * Ydire * ScaleY
                X4 = myXo + (x2 - Xstar) * Xdire * ScaleX
                Y4 = MyYo + (y2 - Ystar) * Ydire * ScaleY
                ' The first right segment's left screen end is moved 3 pixels toward smaller
                ' screen x, widening every polygon built on that segment, including its rectangles
                ' and Soils(0) pieces.
                If j = 0 Then
                    X3 = X3 - 3
                End If
                ' Only segments with increasing x are drawn, using the same layer bands and cut
                ' cases as the left side.
                If x1 < x2 Then
                    ' Traveling froM left To right
                    ' Along Layer
                    For i = 1 To Layer
                        Ybase = ModBorings.Borings(Bindex).EL(i)
                        Ybase = Max(Ybase, BotELL)
                        If i + 1 <= Layer Then
                            Xbase = ModBorings.Borings(Bindex).EL(i + 1)
                            Xbase = Max(Xbase, BotELL)
                        Else
                            Xbase = BotELL
                        End If
                        Ytop = MyYo + (Ybase - Ystar) * Ydire * ScaleY
                        YbotL = MyYo + (Xbase - Ystar) * Ydire * ScaleY
                        ' Layer top at or below both ends: full rectangle under this right
                        ' segment.
                        If Ybase <= y1 And Ybase <= y2 Then
                            path.AddLine(X3, Ytop, X4, Ytop)
                            path.AddLine(X4, Ytop, X4, YbotL)
                            path.AddLine(X4, YbotL, X3, YbotL)
                            path.AddLine(X3, YbotL, X3, Ytop)
                            SM.Color = MODsoils.Soils(ModBorings.Borings(Bindex).Layers(i)).Color
                            If ShowTransparentB = True Then
                                SM.Color = Color.FromArgb(TranLevel, CInt(SM.Color.R), CInt(SM.Color.G), CInt(SM.Color.B))
                            End If
                            g.FillPath(SM, path)
                            path.Reset()
                        End If
                        ' Rising right segment: top crossing, both crossings, bottom crossing and
                        ' the layer 1 Soils(0) triangle, as on the left.
                        If y2 > y1 Then
                            If Ybase <= y2 And Ybase > y1 And Xbase < y1 Then
                                ' Over layer boundary line
                                Xv2 = Find_VALinBetweenX(Ybase, y1, x1, y2, x2)
                                Xv1 = myXo + (Xv2 - Xstar) * Xdire * ScaleX

                                path.AddLine(X3, Y3, Xv1, Ytop)
                                path.AddLine(Xv1, Ytop, X4, Ytop)
                                path.AddLine(X4, Ytop, X4, YbotL)
                                path.AddLine(X4, YbotL, X3, YbotL)
                                path.AddLine(X3, YbotL, X3, Ytop)
                                SM.Color = MODsoils.Soils(ModBorings.Borings(Bindex).Layers(i)).Color
                                If ShowTransparentB = True Then
                                    SM.Color = Color.FromArgb(TranLevel, CInt(SM.Color.R), CInt(SM.Color.G), CInt(SM.Color.B))
                                End If
                                g.FillPath(SM, path)
                                path.Reset()
                            End If
                            If Ybase < y2 And Ybase > y1 And Xbase >= y1 And Xbase <= y2 Then
                                ' Two layer boundary lines
                                Xv2 = Find_VALinBetweenX(Ybase, y1, x1, y2, x2)
                                Xv1 = myXo + (Xv2 - Xstar) * Xdire * ScaleX
                                WLayer = Find_VALinBetweenX(Xbase, y1, x1, y2, x2)
                                XP = myXo + (WLayer - Xstar) * Xdire * ScaleX
                                path.AddLine(XP, YbotL, Xv1, Ytop)
                                path.AddLine(Xv1, Ytop, X4, Ytop)
                                path.AddLine(X4, Ytop, X4, YbotL)
                                path.AddLine(X4, YbotL, XP, YbotL)
                                SM.Color = MODsoils.Soils(ModBorings.Borings(Bindex).Layers(i)).Color
                                If ShowTransparentB = True Then
                                    SM.Color = Color.FromArgb(TranLevel, CInt(SM.Color.R), CInt(SM.Color.G), CInt(SM.Color.B))
                                End If

                                g.FillPath(SM, path)
                                path.Reset()
                            End If
                            If Ybase >= y2 And Xbase >= y1 And Xbase < y2 Then
                                ' Over Layer bondary line
                                WLayer = Find_VALinBetweenX(Xbase, y1, x1, y2, x2)
                                XP = myXo + (WLayer - Xstar) * Xdire * ScaleX

                                path.AddLine(XP, YbotL, X4, Y4)
                                path.AddLine(X4, Y4, X4, YbotL)
                                path.AddLine(X4, YbotL, XP, YbotL)
                                SM.Color = MODsoils.Soils(ModBorings.Borings(Bindex).Layers(i)).Color
                                If ShowTransparentB = True Then
                                    SM.Color = Color.FromArgb(TranLevel, CInt(SM.Color.R), CInt(SM.Color.G), CInt(SM.Color.B))
                                End If
                                g.FillPath(SM, path)
                                path.Reset()
                            End If
                            ' If layer just found closes polJ is done
                            If (i = 1) Then
                                If Ybase >= y1 And Ybase < y2 Then
                                    ' Over layer boundary line
                                    Xv2 = Find_VALinBetweenX(Ybase, y1, x1, y2, x2)
                                    Xv1 = myXo + (Xv2 - Xstar) * Xdire * ScaleX

                                    path.AddLine(Xv1, Ytop, X4, Y4)
                                    path.AddLine(X4, Y4, X4, Ytop)
                                    path.AddLine(X4, Ytop, Xv1, Ytop)
                                    SM.Color = MODsoils.Soils(0).Color
                                    If ShowTransparentB = True Then
                                        SM.Color = Color.FromArgb(TranLevel, CInt(SM.Color.R), CInt(SM.Color.G), CInt(SM.Color.B))
                                    End If
                                    g.FillPath(SM, path)
                                    path.Reset()

                                End If
                            End If
                        End If
                        ' Band spanning both ends: the polygon follows the right surface down to
                        ' the band bottom.
                        If Ybase > y1 And Ybase > y2 And Xbase <= y2 And Xbase <= y1 Then
                            ' All layer above Water surface
                            path.AddLine(X3, Y3, X4, Y4)
                            path.AddLine(X4, Y4, X4, YbotL)
                            path.AddLine(X4, YbotL, X3, YbotL)
                            path.AddLine(X3, YbotL, X3, Y3)
                            SM.Color = MODsoils.Soils(ModBorings.Borings(Bindex).Layers(i)).Color
                            If ShowTransparentB = True Then
                                SM.Color = Color.FromArgb(TranLevel, CInt(SM.Color.R), CInt(SM.Color.G), CInt(SM.Color.B))
                            End If
                            g.FillPath(SM, path)
                            path.Reset()
                        End If
                        ' Falling right segment: the mirrored cut cases, with crossings toward the
                        ' higher left end.
                        If y2 < y1 Then
                            If Ybase <= y1 And Ybase > y2 And Xbase < y2 Then
                                ' Over layer boundary line
                                Xv2 = Find_VALinBetweenX(Ybase, y1, x1, y2, x2)
                                Xv1 = myXo + (Xv2 - Xstar) * Xdire * ScaleX
                                path.AddLine(X3, Ytop, Xv1, Ytop)
                                path.AddLine(Xv1, Ytop, X4, Y4)
                                path.AddLine(X4, Y4, X4, YbotL)
                                path.AddLine(X4, YbotL, X3, YbotL)
                                path.AddLine(X3, YbotL, X3, Ytop)
                                SM.Color = MODsoils.Soils(ModBorings.Borings(Bindex).Layers(i)).Color
                                If ShowTransparentB = True Then
                                    SM.Color = Color.FromArgb(TranLevel, CInt(SM.Color.R), CInt(SM.Color.G), CInt(SM.Color.B))
                                End If
                                g.FillPath(SM, path)
                                path.Reset()
                            End If
                            If Ybase < y1 And Ybase > y2 And Xbase >= y2 And Xbase <= y1 Then
                                ' Two layer boundary lines
                                Xv2 = Find_VALinBetweenX(Ybase, y1, x1, y2, x2)
                                Xv1 = myXo + (Xv2 - Xstar) * Xdire * ScaleX
                                WLayer = Find_VALinBetweenX(Xbase, y1, x1, y2, x2)
                                XP = myXo + (WLayer - Xstar) * Xdire * ScaleX
                                path.AddLine(X3, Ytop, Xv1, Ytop)
                                path.AddLine(Xv1, Ytop, XP, YbotL)
                                path.AddLine(XP, YbotL, X3, YbotL)
                                path.AddLine(X3, YbotL, X3, Ytop)
                                SM.Color = MODsoils.Soils(ModBorings.Borings(Bindex).Layers(i)).Color
                                If ShowTransparentB = True Then
                                    SM.Color = Color.FromArgb(TranLevel, CInt(SM.Color.R), CInt(SM.Color.G), CInt(SM.Color.B))
                                End If
                                g.FillPath(SM, path)
                                path.Reset()
                            End If
                            If Ybase >= y1 And Xbase >= y2 And Xbase < y1 Then
                                ' Over layer bondary line
                                WLayer = Find_VALinBetweenX(Xbase, y1, x1, y2, x2)
                                XP = myXo + (WLayer - Xstar) * Xdire * ScaleX
                                path.AddLine(X3, Y3, XP, YbotL)
                                path.AddLine(XP, YbotL, X3, YbotL)
                                path.AddLine(X3, YbotL, X3, Y3)
                                SM.Color = MODsoils.Soils(ModBorings.Borings(Bindex).Layers(i)).Color
                                If ShowTransparentB = True Then
                                    SM.Color = Color.FromArgb(TranLevel, CInt(SM.Color.R), CInt(SM.Color.G), CInt(SM.Color.B))
                                End If
                                g.FillPath(SM, path)
                                path.Reset()
                            End If
                            If (i = 1) Then
                                If Ybase >= y2 And Ybase < y1 Then
                                    ' Over layer boundary line
                                    Xv2 = Find_VALinBetweenX(Ybase, y1, x1, y2, x2)
                                    Xv1 = myXo + (Xv2 - Xstar) * Xdire * ScaleX

                                    path.AddLine(X3, Y3, Xv1, Ytop)
                                    path.AddLine(Xv1, Ytop, X3, Ytop)
                                    path.AddLine(X3, Ytop, X3, Y3)
                                    SM.Color = MODsoils.Soils(0).Color
                                    If ShowTransparentB = True Then
                                        SM.Color = Color.FromArgb(TranLevel, CInt(SM.Color.R), CInt(SM.Color.G), CInt(SM.Color.B))
                                    End If
                                    g.FillPath(SM, path)
                                    path.Reset()

                                End If
                            End If
                        End If
                        ' Layer 1 top below both ends: Soils(0) strip between the right surface
                        ' and the layer top.
                        If Ybase < y1 And Ybase < y2 And i = 1 Then
                            ' Soil above water  but entirly above the GS
                            path.AddLine(X3, Y3, X4, Y4)
                            path.AddLine(X4, Y4, X4, Ytop)
                            path.AddLine(X4, Ytop, X3, Ytop)
                            path.AddLine(X3, Ytop, X3, Y3)
                            SM.Color = MODsoils.Soils(0).Color
                            If ShowTransparentB = True Then
                                SM.Color = Color.FromArgb(TranLevel, CInt(SM.Color.R), CInt(SM.Color.G), CInt(SM.Color.B))
                            End If
                            g.FillPath(SM, path)
                            path.Reset()
                        End If
                    Next i
                End If
            Next j

        End If

        Finally
            ' Disposing releases the GDI+ resources held by the path, brush and pen whether the
            ' method finished, returned early or threw.
            path.Dispose()
            SM.Dispose()
            myPen.Dispose()
        End Try
    End Sub

End Module
