' Paints a soil cross-section onto a Graphics surface: the ground under the left surface polyline,
' across the wall top and under the right surface polyline, down to the project bottom, coloured
' by the layers of one boring. World points become pixels with x growing from Xmin and y growing
' downward from Ymax, each scaled by the graph setting. A single-layer boring gets one colour per
' surface segment. A multi-layer boring has each left-to-right segment cut into per-layer
' polygons, with Find_VALinBetweenX placing where a layer boundary meets a sloping segment, and
' the strip between the surface and the first layer's top painted with Soils(0). The
' detection-path rectangle is set up first and is passed to Generate_DetectionPathDrawCoordinates
' after all fills.
Imports System.Drawing.Drawing2D

Partial Module MOD_NewDrawingFunctions
#Region "Modified Functions"

    ''' <summary>
    ''' Paints onto g and fills in DP, reading the shared Borings and Soils tables for the boring at
    ''' index MyBindex. MyST, MyW, MyG and MyI are only read here, even though every argument is
    ''' passed ByRef.
    ''' </summary>
    Public Sub DrawLayers_SPRITE(ByRef g As Graphics, ByRef MyST As Stage, ByRef MyW As Wall, ByRef MyG As GraphSetting,
                           ByRef MyI As ProjectInformation, ByRef StartPixelX As Integer, ByRef StartPixelY As Integer, ByRef MyBindex As Integer, ByRef DP As DetectionPath)

        Dim b, i, ILayer, j, Nlayers As Integer
        Dim BoringIdx As Integer = MyBindex 'boring
        ' ProjBottom is the lowest elevation painted. Every layer boundary below it is raised to
        ' it, and the last layer always ends there.
        Dim ProjBottom As Double = MyI.Bottom
        ' One GraphicsPath is reused for every polygon. Each FillPath is followed by Reset so the
        ' next polygon starts empty; without the Reset, every fill would also repaint all earlier
        ' outlines in the newer colour.
        Dim gp As New System.Drawing.Drawing2D.GraphicsPath
        Dim B1GScaleX, B1GScaleY As Double
        B1GScaleX = MyG.ScaleX
        B1GScaleY = MyG.ScaleY
        Dim XDirection As Integer
        Dim YDirection As Integer
        Dim StartValue, EndValue As Double
        ' A single brush is recoloured before each fill instead of a new brush being made per
        ' polygon.
        Dim p As New SolidBrush(Color.Black)
        Dim p1 As New Pen(Color.Red)
        p1.Width = 3
        ' Anti-aliasing is off, so neighbouring polygons meet on hard pixel edges instead of on
        ' blended seams.
        g.SmoothingMode = Drawing2D.SmoothingMode.None
        ' The detection path is anchored at the world point (Xmin, Ymax), the top-left corner of
        ' the plotted range, with a zero handle offset.
        DP.Handle.X = 0
        DP.Handle.Y = 0
        DP.ActualX = MyG.Xmin
        DP.ActualY = MyG.Ymax
        ' The four corners are pixel offsets from that anchor: (0,0), (W,0), (W,H), (0,H). For
        ' example, Xmin=0, Xmax=20 and ScaleX=10 give DP.X(1)=200, and Ymin=-5, Ymax=5 and
        ' ScaleY=8 give DP.Y(2)=80.
        ReDim DP.X(3)
        ReDim DP.Y(3)
        DP.X(0) = 0
        DP.X(1) = B1GScaleX * (MyG.Xmax - MyG.Xmin)
        DP.X(2) = DP.X(1)
        DP.X(3) = DP.X(0)
        DP.Y(0) = 0
        DP.Y(1) = 0
        DP.Y(2) = B1GScaleY * (MyG.Ymax - MyG.Ymin)
        DP.Y(3) = DP.Y(2)

        ' Every pixel below is computed as x = PL2 + (X - Xmin) * ScaleX and y = PL1 + (Ymax - Y)
        ' * ScaleY, since YDirection is -1. PL1 and PL2 are not assigned in this method, so they
        ' add 0. Example: Xmin=0, ScaleX=10, X=2.5 gives x=25; Ymax=100, ScaleY=5, Y=90 gives
        ' y=50. Storing into Integer variables rounds to whole pixels.
        XDirection = 1
        StartValue = MyG.Xmin
        YDirection = -1
        EndValue = MyG.Ymax

        Dim P2DX(,) As Integer 'used to draw polygons with one side vertical
        Dim tLTopEl, tLBotEl As Double
        Dim tXLeft, tXRight As Integer
        Dim P2DX_Way As Integer

        Dim P4DX(,) As Integer 'used to draw polygons with one side vertical
        Dim LTopEl, LBotEl As Double, LSoil, I1, I2 As Integer
        Dim XLeft, XRight As Integer
        Dim P4DX_Way As Integer
        Dim RightTopEl, RightBotEl As Integer

        '=================================================================================================
        'now create the profile of the layers, assigning a backgroud 
        '=================================================================================================
        Dim TopEl, BotEL As Double, BLayerTopEL, BLayerBotEL, PL2, PL1, PL1A, PL2A As Integer, x1, x2, y1, y2 As Integer
        Dim x1i, x2i, y1i, y2i As Double
        Dim TopEl1 As Double, BotEL1 As Double

        'left surface

        Dim Ntop As Integer = MyST.SurfaceL.GetUpperBound(0) 'To identify the wall of last coordinate
        ' MyST2 is a separate array holding the left surface points, so the extra point appended
        ' below does not resize MyST.SurfaceL.
        Dim MyST2(Ntop) As Dpoint
        For j = 0 To Ntop
            MyST2(j) = MyST.SurfaceL(j)
        Next
        ' For wall type 7 the first right-surface point is appended. The last left segment then
        ' runs into the right surface's start, and the left pass fills that span as well.
        If MyW.WallType = 7 Then
            Ntop = Ntop + 1
            ReDim Preserve MyST2(Ntop)
            MyST2(Ntop) = MyST.SurfaceR(0)
        End If
        '****************** From Top down the first layer   ***********************
        'find the layer in the center
        BLayerBotEL = PL1 + (ProjBottom - EndValue) * YDirection * B1GScaleY
        ' Nlayers picks the branch: 1 paints flat fills, more than 1 paints per-layer polygons.
        ' Zero or fewer layers paints nothing, and only DP is set up.
        Nlayers = Borings(BoringIdx).Nlayers
        If Nlayers = 1 Then 'anywhere you are
            ' Each left segment j to j+1 becomes a quadrilateral from the surface down to the
            ' project bottom. Unlike the multi-layer pass, segment direction is not checked here,
            ' so segments running right to left are filled too.
            For ILayer = 0 To Ntop - 1
                Nlayers = Borings(BoringIdx).Nlayers
                If Nlayers = 1 Then 'anywhere you are
                    'find the boring in the center, we get the elevations ath the center
                    x1 = PL2 + (MyST2(ILayer).X - StartValue) * XDirection * B1GScaleX
                    y1 = PL1 + (MyST2(ILayer).Y - EndValue) * YDirection * B1GScaleY
                    x2 = PL2 + (MyST2(ILayer + 1).X - StartValue) * XDirection * B1GScaleX
                    y2 = PL1 + (MyST2(ILayer + 1).Y - EndValue) * YDirection * B1GScaleY
                    ' The four lines trace the surface edge, the right side, the bottom and the
                    ' left side; FillPath closes the figure.
                    gp.AddLine(x1, y1, x2, y2)
                    gp.AddLine(x2, y2, x2, BLayerBotEL)
                    gp.AddLine(x2, BLayerBotEL, x1, BLayerBotEL)
                    gp.AddLine(x1, BLayerBotEL, x1, y1)
                    ' With one layer, Layers(Nlayers) is Layers(1): layer slots in a boring are
                    ' indexed from 1.
                    p.Color = Soils(Borings(BoringIdx).Layers(Nlayers)).Color
                    g.FillPath(p, gp)
                    gp.Reset()
                End If
            Next
            ' Closing piece from the last left point across to the wall's right edge, MyW.X +
            ' MyW.W. Its top stays level at that last point's height rather than at MyW.Top.
            If Nlayers = 1 Then 'end of wall on the right
                'find the boring in the center, we get the elevations ath the center
                x1 = PL2 + (MyST2(Ntop).X - StartValue) * XDirection * B1GScaleX
                y1 = PL1 + (MyST2(Ntop).Y - EndValue) * YDirection * B1GScaleY
                x2 = PL2 + (MyW.X + MyW.W - StartValue) * XDirection * B1GScaleX
                y2 = y1
                gp.AddLine(x1, y1, x2, y2)
                gp.AddLine(x2, y2, x2, BLayerBotEL)
                gp.AddLine(x2, BLayerBotEL, x1, BLayerBotEL)
                gp.AddLine(x1, BLayerBotEL, x1, y1)
                p.Color = Soils(Borings(BoringIdx).Layers(Nlayers)).Color
                g.FillPath(p, gp)
                gp.Reset()
            End If
            ' The right surface is read from MyST.SurfaceR directly, so it does not include the
            ' point appended to MyST2. BLayerBotEL is recomputed to the same project-bottom pixel.
            Ntop = MyST.SurfaceR.GetUpperBound(0) 'It must change the ntop by the right surface
            BLayerBotEL = PL1 + (ProjBottom - EndValue) * YDirection * B1GScaleY

            ' The same surface-to-bottom quadrilaterals as the left pass, walking SurfaceR segment
            ' by segment.
            For ILayer = 0 To Ntop - 1
                Nlayers = Borings(BoringIdx).Nlayers
                If Nlayers = 1 Then 'anywhere you are
                    'find the boring in the center, we get the elevations ath the center
                    x1 = PL2 + (MyST.SurfaceR(ILayer).X - StartValue) * XDirection * B1GScaleX
                    y1 = PL1 + (MyST.SurfaceR(ILayer).Y - EndValue) * YDirection * B1GScaleY
                    x2 = PL2 + (MyST.SurfaceR(ILayer + 1).X - StartValue) * XDirection * B1GScaleX
                    y2 = PL1 + (MyST.SurfaceR(ILayer + 1).Y - EndValue) * YDirection * B1GScaleY
                    gp.AddLine(x1, y1, x2, y2)
                    gp.AddLine(x2, y2, x2, BLayerBotEL)
                    gp.AddLine(x2, BLayerBotEL, x1, BLayerBotEL)
                    gp.AddLine(x1, BLayerBotEL, x1, y1)
                    p.Color = Soils(Borings(BoringIdx).Layers(Nlayers)).Color
                    g.FillPath(p, gp)
                    gp.Reset()
                End If
            Next
        End If
        gp.Reset()
        '****************** Continue with the lower layers at the left side ***********************

        If Nlayers > 1 Then
            '==============================Drawing at the left surface============================================
            'create the border of the wall to visualize everything
            Ntop = MyST2.GetUpperBound(0)

            ' Multi-layer left pass. For each segment, TopEl1 and BotEL1 are the x values of its
            ' start and end, and TopEl and BotEL are the elevations there. (x1,y1) and (x2,y2) are
            ' those two end points in pixels.
            For PL2A = 0 To Ntop - 1
                TopEl1 = MyST2(PL2A).X
                BotEL1 = MyST2(PL2A + 1).X
                TopEl = MyST2(PL2A).Y
                BotEL = MyST2(PL2A + 1).Y
                x1 = PL2 + (TopEl1 - StartValue) * XDirection * B1GScaleX 'upper left
                y1 = PL1 + (TopEl - EndValue) * YDirection * B1GScaleY
                x2 = PL2 + (BotEL1 - StartValue) * XDirection * B1GScaleX 'upper right
                y2 = PL1 + (BotEL - EndValue) * YDirection * B1GScaleY
                'start
                'left
                If TopEl1 < BotEL1 Then
                    ' Only segments whose end lies right of their start get here; vertical or
                    ' reversed segments get no fill. Each layer is the band from its own EL down
                    ' to the next layer's EL.
                    For ILayer = 1 To Nlayers
                        tLTopEl = Borings(BoringIdx).EL(ILayer)
                        ' Clamping example: EL=-12 with ProjBottom=-10 becomes -10. A layer with
                        ' both boundaries clamped has zero height, so it paints nothing visible.
                        tLTopEl = Math.Max(tLTopEl, ProjBottom) 'for the next layer at the same surface
                        If (ILayer + 1) <= Nlayers Then
                            tLBotEl = Borings(BoringIdx).EL(ILayer + 1)
                            tLBotEl = Math.Max(tLBotEl, ProjBottom) 'for the next layer at the same surface
                        Else
                            ' The last layer always reaches down to the project bottom.
                            tLBotEl = ProjBottom
                        End If

                        ' tXLeft and tXRight are pixel y values of the layer's top and bottom,
                        ' despite their names. A higher elevation gives a smaller pixel y.
                        tXLeft = PL1 + (tLTopEl - EndValue) * YDirection * B1GScaleY
                        tXRight = PL1 + (tLBotEl - EndValue) * YDirection * B1GScaleY
                        'draw only a triangle if this is the case
                        If tLTopEl <= TopEl And tLTopEl <= BotEL Then
                            ' Layer top at or below both segment ends: the band lies wholly under
                            ' the ground, so a full rectangle across the column x1..x2 is painted.
                            gp.AddLine(x1, tXLeft, x2, tXLeft)
                            gp.AddLine(x2, tXLeft, x2, tXRight)
                            gp.AddLine(x2, tXRight, x1, tXRight)
                            gp.AddLine(x1, tXRight, x1, tXLeft)
                            p.Color = Soils(Borings(BoringIdx).Layers(ILayer)).Color
                            g.FillPath(p, gp)
                            gp.Reset()
                        End If
                        'case 1
                        If BotEL > TopEl Then
                            'case a if the BL top is higher (LTopel) than highest point of the soil
                            If tLTopEl <= BotEL And tLTopEl > TopEl And tLBotEl < TopEl Then
                                ' The return value goes through the x mapping, so it is used as
                                ' the horizontal position on the segment at elevation tLTopEl.
                                ' Example: TopEl=10, BotEL=14, layer top 12 and bottom 8 select
                                ' this case. The outline runs up the surface from (x1,y1) to I1,
                                ' then along the layer top, the right side, the bottom and the
                                ' left side, and the fill closes back to (x1,y1).
                                LTopEl = Find_VALinBetweenX(tLTopEl, TopEl, TopEl1, BotEL, BotEL1)
                                I1 = PL2 + (LTopEl - StartValue) * XDirection * B1GScaleX
                                gp.AddLine(x1, y1, I1, tXLeft)
                                gp.AddLine(I1, tXLeft, x2, tXLeft)
                                gp.AddLine(x2, tXLeft, x2, tXRight)
                                gp.AddLine(x2, tXRight, x1, tXRight)
                                gp.AddLine(x1, tXRight, x1, tXLeft)
                                p.Color = Soils(Borings(BoringIdx).Layers(ILayer)).Color
                                g.FillPath(p, gp)
                                gp.Reset()
                            End If
                            'same but going to the other direction
                            If tLTopEl < BotEL And tLTopEl > TopEl And tLBotEl >= TopEl And tLBotEl <= BotEL Then
                                ' Both boundaries cross the rising segment, for example TopEl=10,
                                ' BotEL=14, top 13, bottom 11. The outline runs from I2 up the
                                ' surface to I1, across the layer top to x2, down the right side,
                                ' and back along the layer bottom.
                                LTopEl = Find_VALinBetweenX(tLTopEl, TopEl, TopEl1, BotEL, BotEL1)
                                I1 = PL2 + (LTopEl - StartValue) * XDirection * B1GScaleX
                                LBotEl = Find_VALinBetweenX(tLBotEl, TopEl, TopEl1, BotEL, BotEL1)
                                I2 = PL2 + (LBotEl - StartValue) * XDirection * B1GScaleX
                                gp.AddLine(I2, tXRight, I1, tXLeft)
                                gp.AddLine(I1, tXLeft, x2, tXLeft)
                                gp.AddLine(x2, tXLeft, x2, tXRight)
                                gp.AddLine(x2, tXRight, I2, tXRight)
                                p.Color = Soils(Borings(BoringIdx).Layers(ILayer)).Color
                                g.FillPath(p, gp)
                                gp.Reset()
                            End If
                            'end of the layer at the same level
                            If tLTopEl >= BotEL And tLBotEl >= TopEl And tLBotEl < BotEL Then
                                ' Layer top at or above the high right end, bottom crossing the
                                ' segment: a triangle under the surface from I2 up to (x2,y2) and
                                ' down the right side.
                                LBotEl = Find_VALinBetweenX(tLBotEl, TopEl, TopEl1, BotEL, BotEL1)
                                I2 = PL2 + (LBotEl - StartValue) * XDirection * B1GScaleX
                                gp.AddLine(I2, tXRight, x2, y2)
                                gp.AddLine(x2, y2, x2, tXRight)
                                gp.AddLine(x2, tXRight, I2, tXRight)
                                p.Color = Soils(Borings(BoringIdx).Layers(ILayer)).Color
                                g.FillPath(p, gp)
                                gp.Reset()
                            End If


                            'case B verify that the soil 1 or the first layer is only drawn once
                            If ILayer = 1 Then
                                If tLTopEl >= TopEl And tLTopEl < BotEL Then
                                    ' First layer only: where the rising surface climbs above the
                                    ' top of layer 1, the wedge between them is painted with
                                    ' Soils(0). The ILayer=1 test keeps it from being painted once
                                    ' per layer.
                                    LTopEl = Find_VALinBetweenX(tLTopEl, TopEl, TopEl1, BotEL, BotEL1)
                                    I1 = PL2 + (LTopEl - StartValue) * XDirection * B1GScaleX
                                    gp.AddLine(I1, tXLeft, x2, y2)
                                    gp.AddLine(x2, y2, x2, tXLeft)
                                    gp.AddLine(x2, tXLeft, I1, tXLeft)
                                    p.Color = Soils(0).Color 'white
                                    g.FillPath(p, gp)
                                    gp.Reset()
                                End If
                            End If
                        End If
                        'case 2
                        'upper left
                        If tLTopEl > TopEl And tLTopEl > BotEL And tLBotEl <= BotEL And tLBotEl <= TopEl Then
                            ' Layer top above both ends and bottom at or below both: the polygon
                            ' follows the whole surface segment down to the layer bottom. On a
                            ' level segment this is the only case that draws the surface edge.
                            gp.AddLine(x1, y1, x2, y2)
                            gp.AddLine(x2, y2, x2, tXRight)
                            gp.AddLine(x2, tXRight, x1, tXRight)
                            gp.AddLine(x1, tXRight, x1, y1)
                            p.Color = Soils(Borings(BoringIdx).Layers(ILayer)).Color
                            g.FillPath(p, gp)
                            gp.Reset()
                        End If
                        If BotEL < TopEl Then
                            If tLTopEl <= TopEl And tLTopEl > BotEL And tLBotEl < BotEL Then
                                'case lower part
                                LTopEl = Find_VALinBetweenX(tLTopEl, TopEl, TopEl1, BotEL, BotEL1)
                                I1 = PL2 + (LTopEl - StartValue) * XDirection * B1GScaleX
                                gp.AddLine(x1, tXLeft, I1, tXLeft)
                                gp.AddLine(I1, tXLeft, x2, y2)
                                gp.AddLine(x2, y2, x2, tXRight)
                                gp.AddLine(x2, tXRight, x1, tXRight)
                                gp.AddLine(x1, tXRight, x1, tXLeft)
                                p.Color = Soils(Borings(BoringIdx).Layers(ILayer)).Color
                                g.FillPath(p, gp)
                                gp.Reset()
                            End If
                            If tLTopEl < TopEl And tLTopEl > BotEL And tLBotEl >= BotEL And tLBotEl <= TopEl Then
                                'case lower part
                                'case lower part
                                LTopEl = Find_VALinBetweenX(tLTopEl, TopEl, TopEl1, BotEL, BotEL1)
                                ' Both boundaries cross the falling segment, for example TopEl=14,
                                ' BotEL=10, top 12, bottom 11. This gives a quadrilateral between
                                ' the left side and the surface, from I1 down to I2.
                                I1 = PL2 + (LTopEl - StartValue) * XDirection * B1GScaleX
                                LBotEl = Find_VALinBetweenX(tLBotEl, TopEl, TopEl1, BotEL, BotEL1)
                                I2 = PL2 + (LBotEl - StartValue) * XDirection * B1GScaleX
                                gp.AddLine(x1, tXLeft, I1, tXLeft)
                                gp.AddLine(I1, tXLeft, I2, tXRight)
                                gp.AddLine(I2, tXRight, x1, tXRight)
                                gp.AddLine(x1, tXRight, x1, tXLeft)
                                p.Color = Soils(Borings(BoringIdx).Layers(ILayer)).Color
                                g.FillPath(p, gp)
                                gp.Reset()
                            End If
                            If tLTopEl >= TopEl And tLBotEl >= BotEL And tLBotEl < TopEl Then
                                'left lower only
                                LBotEl = Find_VALinBetweenX(tLBotEl, TopEl, TopEl1, BotEL, BotEL1)
                                I2 = PL2 + (LBotEl - StartValue) * XDirection * B1GScaleX
                                gp.AddLine(x1, y1, I2, tXRight)
                                gp.AddLine(I2, tXRight, x1, tXRight)
                                gp.AddLine(x1, tXRight, x1, y1)
                                p.Color = Soils(Borings(BoringIdx).Layers(ILayer)).Color
                                g.FillPath(p, gp)
                                gp.Reset()
                            End If
                            If ILayer = 1 Then
                                If tLTopEl >= BotEL And tLTopEl < TopEl Then
                                    ' First layer only, falling segment: the wedge between the
                                    ' surface and layer 1's top on the left side gets Soils(0).
                                    LTopEl = Find_VALinBetweenX(tLTopEl, TopEl, TopEl1, BotEL, BotEL1)
                                    I1 = PL2 + (LTopEl - StartValue) * XDirection * B1GScaleX
                                    gp.AddLine(x1, y1, I1, tXLeft)
                                    gp.AddLine(I1, tXLeft, x1, tXLeft)
                                    gp.AddLine(x1, tXLeft, x1, y1)
                                    p.Color = Soils(0).Color 'white
                                    g.FillPath(p, gp)
                                    gp.Reset()
                                End If
                            End If
                        End If

                        If tLTopEl < TopEl And tLTopEl < BotEL And ILayer = 1 Then
                            ' First layer only, with layer 1's top below both ends: the whole
                            ' strip from the surface down to that top gets Soils(0). It sits
                            ' directly above the rectangle painted for layer 1, so the two do not
                            ' overlap.
                            gp.AddLine(x1, y1, x2, y2)
                            gp.AddLine(x2, y2, x2, tXLeft)
                            gp.AddLine(x2, tXLeft, x1, tXLeft)
                            gp.AddLine(x1, tXLeft, x1, y1)
                            p.Color = Soils(0).Color
                            g.FillPath(p, gp)
                            gp.Reset()
                        End If
                    Next
                End If
            Next
            '======================complete profile for left side================================================
            'constant width until the left surface
            TopEl1 = MyW.X
            ' Wall-top pass: one level segment at MyW.Top from MyW.X to MyW.X + MyW.W. Because
            ' TopEl equals BotEL, neither sloped branch can fire; only the full rectangle, case 2
            ' and the final Soils(0) strip can paint here.
            BotEL1 = MyW.X + MyW.W
            TopEl = MyW.Top
            BotEL = TopEl
            'Constant wall width
            x1 = PL2 + (TopEl1 - StartValue) * XDirection * B1GScaleX 'upper left
            y1 = PL1 + (TopEl - EndValue) * YDirection * B1GScaleY
            x2 = PL2 + (BotEL1 - StartValue) * XDirection * B1GScaleX 'upper right
            y2 = PL1 + (BotEL - EndValue) * YDirection * B1GScaleY
            'left
            If TopEl1 < BotEL1 Then
                ' Same per-layer band setup and case tests as the left pass, applied to the
                ' wall-top column.
                For ILayer = 1 To Nlayers
                    tLTopEl = Borings(BoringIdx).EL(ILayer)
                    tLTopEl = Math.Max(tLTopEl, ProjBottom) 'for the next layer at the same surface
                    If (ILayer + 1) <= Nlayers Then
                        tLBotEl = Borings(BoringIdx).EL(ILayer + 1)
                        tLBotEl = Math.Max(tLBotEl, ProjBottom) 'for the next layer at the same surface
                    Else
                        tLBotEl = ProjBottom
                    End If

                    tXLeft = PL1 + (tLTopEl - EndValue) * YDirection * B1GScaleY
                    tXRight = PL1 + (tLBotEl - EndValue) * YDirection * B1GScaleY
                    'draw only a triangle if this is the case
                    If tLTopEl <= TopEl And tLTopEl <= BotEL Then
                        gp.AddLine(x1, tXLeft, x2, tXLeft)
                        gp.AddLine(x2, tXLeft, x2, tXRight)
                        gp.AddLine(x2, tXRight, x1, tXRight)
                        gp.AddLine(x1, tXRight, x1, tXLeft)
                        p.Color = Soils(Borings(BoringIdx).Layers(ILayer)).Color
                        g.FillPath(p, gp)
                        gp.Reset()
                    End If
                    'case 1
                    If BotEL > TopEl Then
                        'case a if the BL top is higher (LTopel) than highest point of the soil
                        If tLTopEl <= BotEL And tLTopEl > TopEl And tLBotEl < TopEl Then
                            LTopEl = Find_VALinBetweenX(tLTopEl, TopEl, TopEl1, BotEL, BotEL1)
                            I1 = PL2 + (LTopEl - StartValue) * XDirection * B1GScaleX
                            gp.AddLine(x1, y1, I1, tXLeft)
                            gp.AddLine(I1, tXLeft, x2, tXLeft)
                            gp.AddLine(x2, tXLeft, x2, tXRight)
                            gp.AddLine(x2, tXRight, x1, tXRight)
                            gp.AddLine(x1, tXRight, x1, tXLeft)
                            p.Color = Soils(Borings(BoringIdx).Layers(ILayer)).Color
                            g.FillPath(p, gp)
                            gp.Reset()
                        End If
                        'same but going to the other direction
                        If tLTopEl < BotEL And tLTopEl > TopEl And tLBotEl >= TopEl And tLBotEl <= BotEL Then
                            LTopEl = Find_VALinBetweenX(tLTopEl, TopEl, TopEl1, BotEL, BotEL1)
                            I1 = PL2 + (LTopEl - StartValue) * XDirection * B1GScaleX
                            LBotEl = Find_VALinBetweenX(tLBotEl, TopEl, TopEl1, BotEL, BotEL1)
                            I2 = PL2 + (LBotEl - StartValue) * XDirection * B1GScaleX
                            gp.AddLine(I2, tXRight, I1, tXLeft)
                            gp.AddLine(I1, tXLeft, x2, tXLeft)
                            gp.AddLine(x2, tXLeft, x2, tXRight)
                            gp.AddLine(x2, tXRight, I2, tXRight)
                            p.Color = Soils(Borings(BoringIdx).Layers(ILayer)).Color
                            g.FillPath(p, gp)
                            gp.Reset()
                        End If
                        'end of the layer at the same level
                        If tLTopEl >= BotEL And tLBotEl >= TopEl And tLBotEl < BotEL Then
                            LBotEl = Find_VALinBetweenX(tLBotEl, TopEl, TopEl1, BotEL, BotEL1)
                            I2 = PL2 + (LBotEl - StartValue) * XDirection * B1GScaleX
                            gp.AddLine(I2, tXRight, x2, y2)
                            gp.AddLine(x2, y2, x2, tXRight)
                            gp.AddLine(x2, tXRight, I2, tXRight)
                            p.Color = Soils(Borings(BoringIdx).Layers(ILayer)).Color
                            g.FillPath(p, gp)
                            gp.Reset()
                        End If


                        'case B verify that the soil 1 or the first layer is only drawn once
                        If ILayer = 1 Then
                            If tLTopEl >= TopEl And tLTopEl < BotEL Then
                                LTopEl = Find_VALinBetweenX(tLTopEl, TopEl, TopEl1, BotEL, BotEL1)
                                I1 = PL2 + (LTopEl - StartValue) * XDirection * B1GScaleX
                                gp.AddLine(I1, tXLeft, x2, y2)
                                gp.AddLine(x2, y2, x2, tXLeft)
                                gp.AddLine(x2, tXLeft, I1, tXLeft)
                                p.Color = Soils(0).Color 'white
                                g.FillPath(p, gp)
                                gp.Reset()
                            End If
                        End If
                    End If
                    'case 2
                    'upper left
                    If tLTopEl > TopEl And tLTopEl > BotEL And tLBotEl <= BotEL And tLBotEl <= TopEl Then
                        gp.AddLine(x1, y1, x2, y2)
                        gp.AddLine(x2, y2, x2, tXRight)
                        gp.AddLine(x2, tXRight, x1, tXRight)
                        gp.AddLine(x1, tXRight, x1, y1)
                        p.Color = Soils(Borings(BoringIdx).Layers(ILayer)).Color
                        g.FillPath(p, gp)
                        gp.Reset()
                    End If
                    If BotEL < TopEl Then
                        If tLTopEl <= TopEl And tLTopEl > BotEL And tLBotEl < BotEL Then
                            'case lower part
                            LTopEl = Find_VALinBetweenX(tLTopEl, TopEl, TopEl1, BotEL, BotEL1)
                            I1 = PL2 + (LTopEl - StartValue) * XDirection * B1GScaleX
                            gp.AddLine(x1, tXLeft, I1, tXLeft)
                            gp.AddLine(I1, tXLeft, x2, y2)
                            gp.AddLine(x2, y2, x2, tXRight)
                            gp.AddLine(x2, tXRight, x1, tXRight)
                            gp.AddLine(x1, tXRight, x1, tXLeft)
                            p.Color = Soils(Borings(BoringIdx).Layers(ILayer)).Color
                            g.FillPath(p, gp)
                            gp.Reset()
                        End If
                        If tLTopEl < TopEl And tLTopEl > BotEL And tLBotEl >= BotEL And tLBotEl <= TopEl Then
                            'case lower part
                            'case lower part
                            LTopEl = Find_VALinBetweenX(tLTopEl, TopEl, TopEl1, BotEL, BotEL1)
                            I1 = PL2 + (LTopEl - StartValue) * XDirection * B1GScaleX
                            LBotEl = Find_VALinBetweenX(tLBotEl, TopEl, TopEl1, BotEL, BotEL1)
                            I2 = PL2 + (LBotEl - StartValue) * XDirection * B1GScaleX
                            gp.AddLine(x1, tXLeft, I1, tXLeft)
                            gp.AddLine(I1, tXLeft, I2, tXRight)
                            gp.AddLine(I2, tXRight, x1, tXRight)
                            gp.AddLine(x1, tXRight, x1, tXLeft)
                            p.Color = Soils(Borings(BoringIdx).Layers(ILayer)).Color
                            g.FillPath(p, gp)
                            gp.Reset()
                        End If
                        If tLTopEl >= TopEl And tLBotEl >= BotEL And tLBotEl < TopEl Then
                            'left lower only
                            LBotEl = Find_VALinBetweenX(tLBotEl, TopEl, TopEl1, BotEL, BotEL1)
                            I2 = PL2 + (LBotEl - StartValue) * XDirection * B1GScaleX
                            gp.AddLine(x1, y1, I2, tXRight)
                            gp.AddLine(I2, tXRight, x1, tXRight)
                            gp.AddLine(x1, tXRight, x1, y1)
                            p.Color = Soils(Borings(BoringIdx).Layers(ILayer)).Color
                            g.FillPath(p, gp)
                            gp.Reset()
                        End If
                        If ILayer = 1 Then
                            If tLTopEl >= BotEL And tLTopEl < TopEl Then
                                LTopEl = Find_VALinBetweenX(tLTopEl, TopEl, TopEl1, BotEL, BotEL1)
                                I1 = PL2 + (LTopEl - StartValue) * XDirection * B1GScaleX
                                gp.AddLine(x1, y1, I1, tXLeft)
                                gp.AddLine(I1, tXLeft, x1, tXLeft)
                                gp.AddLine(x1, tXLeft, x1, y1)
                                p.Color = Soils(0).Color 'white
                                g.FillPath(p, gp)
                                gp.Reset()
                            End If
                        End If
                    End If

                    If tLTopEl < TopEl And tLTopEl < BotEL And ILayer = 1 Then
                        gp.AddLine(x1, y1, x2, y2)
                        gp.AddLine(x2, y2, x2, tXLeft)
                        gp.AddLine(x2, tXLeft, x1, tXLeft)
                        gp.AddLine(x1, tXLeft, x1, y1)
                        p.Color = Soils(0).Color
                        g.FillPath(p, gp)
                        gp.Reset()
                    End If
                Next
            End If

            'end of it--------------
            '  continue the profile for the right side 
            '****************** Continue with the lower layers at the right side ***********************
            '****************** Continue with the lower layers at the right side ***********************
            Ntop = MyST.SurfaceR.GetUpperBound(0)
            ' Right-surface pass with the same per-layer cases, walking SurfaceR segment by
            ' segment.
            For PL1A = 0 To Ntop - 1
                TopEl1 = MyST.SurfaceR(PL1A).X
                BotEL1 = MyST.SurfaceR(PL1A + 1).X
                TopEl = MyST.SurfaceR(PL1A).Y
                BotEL = MyST.SurfaceR(PL1A + 1).Y

                'verify the coordinates of the four points
                x1 = PL2 + (TopEl1 - StartValue) * XDirection * B1GScaleX 'upper left
                y1 = PL1 + (TopEl - EndValue) * YDirection * B1GScaleY
                x2 = PL2 + (BotEL1 - StartValue) * XDirection * B1GScaleX 'upper right
                y2 = PL1 + (BotEL - EndValue) * YDirection * B1GScaleY

                ' The first right column is widened 3 pixels to the left, so it overlaps the
                ' column painted just before it.
                If PL1A = 0 Then
                    x1 = x1 - 3
                End If

                'left
                If TopEl1 < BotEL1 Then
                    ' Layer bands and case selection here match the left pass exactly; only the
                    ' segment source differs.
                    For ILayer = 1 To Nlayers
                        tLTopEl = Borings(BoringIdx).EL(ILayer)
                        tLTopEl = Math.Max(tLTopEl, ProjBottom) 'for the next layer at the same surface
                        If (ILayer + 1) <= Nlayers Then
                            tLBotEl = Borings(BoringIdx).EL(ILayer + 1)
                            tLBotEl = Math.Max(tLBotEl, ProjBottom) 'for the next layer at the same surface
                        Else
                            tLBotEl = ProjBottom
                        End If

                        tXLeft = PL1 + (tLTopEl - EndValue) * YDirection * B1GScaleY
                        tXRight = PL1 + (tLBotEl - EndValue) * YDirection * B1GScaleY
                        'draw only a triangle if this is the case
                        If tLTopEl <= TopEl And tLTopEl <= BotEL Then
                            gp.AddLine(x1, tXLeft, x2, tXLeft)
                            gp.AddLine(x2, tXLeft, x2, tXRight)
                            gp.AddLine(x2, tXRight, x1, tXRight)
                            gp.AddLine(x1, tXRight, x1, tXLeft)
                            p.Color = Soils(Borings(BoringIdx).Layers(ILayer)).Color
                            g.FillPath(p, gp)
                            gp.Reset()
                        End If
                        'case 1
                        If BotEL > TopEl Then
                            'case a if the BL top is higher (LTopel) than highest point of the soil
                            If tLTopEl <= BotEL And tLTopEl > TopEl And tLBotEl < TopEl Then
                                LTopEl = Find_VALinBetweenX(tLTopEl, TopEl, TopEl1, BotEL, BotEL1)
                                I1 = PL2 + (LTopEl - StartValue) * XDirection * B1GScaleX
                                gp.AddLine(x1, y1, I1, tXLeft)
                                gp.AddLine(I1, tXLeft, x2, tXLeft)
                                gp.AddLine(x2, tXLeft, x2, tXRight)
                                gp.AddLine(x2, tXRight, x1, tXRight)
                                gp.AddLine(x1, tXRight, x1, tXLeft)
                                p.Color = Soils(Borings(BoringIdx).Layers(ILayer)).Color
                                g.FillPath(p, gp)
                                gp.Reset()
                            End If
                            'same but going to the other direction
                            If tLTopEl < BotEL And tLTopEl > TopEl And tLBotEl >= TopEl And tLBotEl <= BotEL Then
                                LTopEl = Find_VALinBetweenX(tLTopEl, TopEl, TopEl1, BotEL, BotEL1)
                                I1 = PL2 + (LTopEl - StartValue) * XDirection * B1GScaleX
                                LBotEl = Find_VALinBetweenX(tLBotEl, TopEl, TopEl1, BotEL, BotEL1)
                                I2 = PL2 + (LBotEl - StartValue) * XDirection * B1GScaleX
                                gp.AddLine(I2, tXRight, I1, tXLeft)
                                gp.AddLine(I1, tXLeft, x2, tXLeft)
                                gp.AddLine(x2, tXLeft, x2, tXRight)
                                gp.AddLine(x2, tXRight, I2, tXRight)
                                p.Color = Soils(Borings(BoringIdx).Layers(ILayer)).Color
                                g.FillPath(p, gp)
                                gp.Reset()
                            End If
                            'end of the layer at the same level
                            If tLTopEl >= BotEL And tLBotEl >= TopEl And tLBotEl < BotEL Then
                                LBotEl = Find_VALinBetweenX(tLBotEl, TopEl, TopEl1, BotEL, BotEL1)
                                I2 = PL2 + (LBotEl - StartValue) * XDirection * B1GScaleX
                                gp.AddLine(I2, tXRight, x2, y2)
                                gp.AddLine(x2, y2, x2, tXRight)
                                gp.AddLine(x2, tXRight, I2, tXRight)
                                p.Color = Soils(Borings(BoringIdx).Layers(ILayer)).Color
                                g.FillPath(p, gp)
                                gp.Reset()
                            End If
                            'case B verify that the soil 1 or the first layer is only drawn once
                            If ILayer = 1 Then
                                If tLTopEl >= TopEl And tLTopEl < BotEL Then
                                    LTopEl = Find_VALinBetweenX(tLTopEl, TopEl, TopEl1, BotEL, BotEL1)
                                    I1 = PL2 + (LTopEl - StartValue) * XDirection * B1GScaleX
                                    gp.AddLine(I1, tXLeft, x2, y2)
                                    gp.AddLine(x2, y2, x2, tXLeft)
                                    gp.AddLine(x2, tXLeft, I1, tXLeft)
                                    p.Color = Soils(0).Color 'white
                                    g.FillPath(p, gp)
                                    gp.Reset()
                                End If
                            End If
                        End If
                        'case 2
                        'upper left
                        If tLTopEl > TopEl And tLTopEl > BotEL And tLBotEl <= BotEL And tLBotEl <= TopEl Then
                            gp.AddLine(x1, y1, x2, y2)
                            gp.AddLine(x2, y2, x2, tXRight)
                            gp.AddLine(x2, tXRight, x1, tXRight)
                            gp.AddLine(x1, tXRight, x1, y1)
                            p.Color = Soils(Borings(BoringIdx).Layers(ILayer)).Color
                            g.FillPath(p, gp)
                            gp.Reset()
                        End If
                        If BotEL < TopEl Then
                            If tLTopEl <= TopEl And tLTopEl > BotEL And tLBotEl < BotEL Then
                                'case lower part
                                LTopEl = Find_VALinBetweenX(tLTopEl, TopEl, TopEl1, BotEL, BotEL1)
                                I1 = PL2 + (LTopEl - StartValue) * XDirection * B1GScaleX
                                gp.AddLine(x1, tXLeft, I1, tXLeft)
                                gp.AddLine(I1, tXLeft, x2, y2)
                                gp.AddLine(x2, y2, x2, tXRight)
                                gp.AddLine(x2, tXRight, x1, tXRight)
                                gp.AddLine(x1, tXRight, x1, tXLeft)
                                p.Color = Soils(Borings(BoringIdx).Layers(ILayer)).Color
                                g.FillPath(p, gp)
                                gp.Reset()
                            End If
                            If tLTopEl < TopEl And tLTopEl > BotEL And tLBotEl >= BotEL And tLBotEl <= TopEl Then
                                'case lower part
                                'case lower part
                                LTopEl = Find_VALinBetweenX(tLTopEl, TopEl, TopEl1, BotEL, BotEL1)
                                I1 = PL2 + (LTopEl - StartValue) * XDirection * B1GScaleX
                                LBotEl = Find_VALinBetweenX(tLBotEl, TopEl, TopEl1, BotEL, BotEL1)
                                I2 = PL2 + (LBotEl - StartValue) * XDirection * B1GScaleX
                                gp.AddLine(x1, tXLeft, I1, tXLeft)
                                gp.AddLine(I1, tXLeft, I2, tXRight)
                                gp.AddLine(I2, tXRight, x1, tXRight)
                                gp.AddLine(x1, tXRight, x1, tXLeft)
                                p.Color = Soils(Borings(BoringIdx).Layers(ILayer)).Color
                                g.FillPath(p, gp)
                                gp.Reset()
                            End If
                            If tLTopEl >= TopEl And tLBotEl >= BotEL And tLBotEl < TopEl Then
                                'left lower only
                                LBotEl = Find_VALinBetweenX(tLBotEl, TopEl, TopEl1, BotEL, BotEL1)
                                I2 = PL2 + (LBotEl - StartValue) * XDirection * B1GScaleX
                                gp.AddLine(x1, y1, I2, tXRight)
                                gp.AddLine(I2, tXRight, x1, tXRight)
                                gp.AddLine(x1, tXRight, x1, y1)
                                p.Color = Soils(Borings(BoringIdx).Layers(ILayer)).Color
                                g.FillPath(p, gp)
                                gp.Reset()
                            End If
                            If ILayer = 1 Then
                                If tLTopEl >= BotEL And tLTopEl < TopEl Then
                                    LTopEl = Find_VALinBetweenX(tLTopEl, TopEl, TopEl1, BotEL, BotEL1)
                                    I1 = PL2 + (LTopEl - StartValue) * XDirection * B1GScaleX
                                    gp.AddLine(x1, y1, I1, tXLeft)
                                    gp.AddLine(I1, tXLeft, x1, tXLeft)
                                    gp.AddLine(x1, tXLeft, x1, y1)
                                    p.Color = Soils(0).Color 'white
                                    g.FillPath(p, gp)
                                    gp.Reset()
                                End If
                            End If
                        End If

                        If tLTopEl < TopEl And tLTopEl < BotEL And ILayer = 1 Then
                            gp.AddLine(x1, y1, x2, y2)
                            gp.AddLine(x2, y2, x2, tXLeft)
                            gp.AddLine(x2, tXLeft, x1, tXLeft)
                            gp.AddLine(x1, tXLeft, x1, y1)
                            p.Color = Soils(0).Color
                            g.FillPath(p, gp)
                            gp.Reset()
                        End If
                    Next
                End If
            Next
        End If
        ' After every fill, DP is handed on together with the start pixel offsets, using the
        ' anchor and corner offsets set at the top.
        Generate_DetectionPathDrawCoordinates(DP, MyG, StartPixelX, StartPixelY)
        ' Only the drawing objects created in this method are disposed. g belongs to the caller
        ' and stays open.
        gp.Dispose()
        p.Dispose()
        p1.Dispose()
    End Sub

#End Region
End Module
