' Fills the soil layers of one boring as coloured polygons on a Graphics surface, clipped to the
' ground profile left of the wall, along the wall top and right of the wall. Every model point is
' mapped as pixel = origin + (value − axis start) × direction × scale, where ReverseX and ReverseY
' flip the direction and pick Xmax or Ymax as the axis start. With a single layer, each surface
' segment becomes a quadrilateral reaching down to BotEL. With several layers, each segment is
' tested against each layer's top and bottom elevation, and only the part of that band lying under
' the surface is filled. One GraphicsPath and one brush are reused for every polygon, so each fill
' is followed by Reset, and the Finally block disposes them on the early Exit Sub paths as well.
Option Strict Off
Option Explicit On
Imports DevExpress.XtraReports.UI
Imports System.Drawing.Drawing2D
Imports System.Data.OleDb
Imports Microsoft.Win32.RegistryKey
Imports System.Management
Imports System.Reflection
Imports System.Net.Mail
Imports System.Drawing
Imports ZedGraph
Imports DevExpress.XtraPrinting.Native.WebClientUIControl
Partial Module ModMain
    ''' <summary>
    ''' MyBindex selects the boring whose Nlayers, Layers and EL drive every fill, and BotEL is the
    ''' elevation at which every fill stops. When ShowTransparentB is True, TranLevel replaces the
    ''' alpha of each fill colour. DoNotDrawRightSideB stops the drawing once the left profile and
    ''' the wall top are done.
    ''' </summary>
    Public Sub DrawLayers(ByRef g As Graphics, ByRef MyWidth As Integer, ByRef MyHeight As Integer, ByRef MyST As Stage, ByRef MyW As Wall, ByRef MyG As GraphSetting, ByRef MyI As ProjectInformation, myXo As Integer, MyYo As Integer, ByRef MyBindex As Integer, ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef DoNotDrawRightSideB As Boolean, ByRef BotEL As Double)
        'NOTE: BotEL is used to extend the model to the very top of the wall
        '    : This is required due to not perfect solution of GEOFEM to deal with overlapping layers
        'NOTE: fake point is added to right side so that layers on Wall.X can be drawn
        Dim j As Integer = MyBindex
        Dim BotEL2 As Double = BotEL
        Dim GPpile As New System.Drawing.Drawing2D.GraphicsPath
        ' Scale factors convert model units to pixels; under Option Strict Off the Double results
        ' are rounded implicitly when they are assigned to the Integer pixel variables below.
        Dim Myscx As Double = MyG.ScaleX
        Dim Myscy As Double = MyG.ScaleY
        Dim ix, iy As Integer 'Directions on X and Y axis
        Dim MyxMin, MyyMin As Double
        Dim MyBrush As New SolidBrush(Color.Black)
        Dim MyRedPen As New Pen(Color.Red)
        MyRedPen.Width = 3
        Try

        ' With ReverseX the axis starts at Xmax and ix is −1, so larger model X moves toward
        ' smaller pixel X. Example with Xmin 0, Xmax 100, scale 2 and origin 50: X = 30 maps to 50
        ' + 30·2 = 110 normally, and to 50 + (30 − 100)·(−1)·2 = 190 when reversed.
        If Not MyG.ReverseX Then
            ix = 1
            MyxMin = MyG.Xmin
        Else
            ix = -1
            MyxMin = MyG.Xmax
        End If
        ' The sign of iy together with ScaleY decides whether higher elevations go up or down on
        ' screen, so the case tests further down compare model elevations, never pixel rows.
        If Not MyG.ReverseY Then
            iy = 1
            MyyMin = MyG.Ymin
        Else
            iy = -1
            MyyMin = MyG.Ymax
        End If
        ' The Integer variables hold pixel positions and the M-suffixed Doubles hold model
        ' coordinates. YM1 and YM2 hold model X values despite their names, and X1AL and X2AL are
        ' the pixel X where a layer boundary crosses the surface.
        Dim X1, X2, Y1, Y2, Y3, ymax1 As Integer
        Dim X1M, X2M, Y1M, Y2M, Y3M, Z2 As Double, X1AL, X2AL As Integer, YM1, YM2, YM3 As Double, YMaxM1, YMaxM2 As Double, X1R, Y1R, X2R, Y2R As Integer, Xc, Yc As Double
        Dim MYxt As Double = 0
        ' The right edge of the wall is MyW.X + MyW.W, widened by PileOffset only when
        ' UsePileOffset is set and WallType is 0 or 3; in every other case MYxt stays 0.
        If MyW.UsePileOffset Then
            If MyW.WallType = 0 Or MyW.WallType = 3 Then MYxt = MyW.PileOffset
        End If
        Dim br, bsr, cr, ba, bb, bc, bm, bd, be, ja As Integer
        Dim Elx As Double
        Dim Pump As Integer
        ' SurfArrayL is a new array filled from MyST.SurfaceL, so appending the WallType 7 point
        ' below resizes only this working array and not the stage's own profile.
        br = MyST.SurfaceL.GetUpperBound(0)
        Dim SurfArrayL(br) As Dpoint
        For ja = 0 To br
            SurfArrayL(ja) = MyST.SurfaceL(ja)
        Next ja

        ' For WallType 7 the first right-profile point is appended, so the left loops also cover
        ' the gap up to SurfaceR(0). Example: left points at X 0 and 10 plus SurfaceR(0) at X 12
        ' give br = 2 and the segments 0–10 and 10–12.
        If MyW.WallType = 7 Then
            br = br + 1
            ReDim Preserve SurfArrayL(br)
            SurfArrayL(br) = MyST.SurfaceR(0)
        End If

        Dim MySurf As Double
        Dim ElSoil1, ElSoil2 As Double
        Dim MyPump As Integer

        ' ymax1 is the pixel row of BotEL and serves as the common bottom edge of every
        ' single-layer polygon.
        ymax1 = MyYo + (BotEL2 - MyyMin) * iy * Myscy
        ' bb is the boring's layer count. A value of 1 takes the simple branch and more than 1
        ' takes the clipped branch; 0 or less draws nothing, because neither branch runs.
        bb = ModBorings.Borings(j).Nlayers
        If bb = 1 Then
            ' The single-layer branch does not test the X order of segments, so every segment of
            ' the left profile is filled, including vertical steps.
            For ja = 0 To br - 1
                bb = ModBorings.Borings(j).Nlayers
                If bb = 1 Then

                    X1 = myXo + (SurfArrayL(ja).X - MyxMin) * ix * Myscx
                    Y1 = MyYo + (SurfArrayL(ja).Y - MyyMin) * iy * Myscy
                    X2 = myXo + (SurfArrayL(ja + 1).X - MyxMin) * ix * Myscx
                    Y2 = MyYo + (SurfArrayL(ja + 1).Y - MyyMin) * iy * Myscy

                    ' The polygon runs along the surface, down the right side to ymax1, back along
                    ' ymax1 and up the left side; FillPath closes it implicitly.
                    GPpile.AddLine(X1, Y1, X2, Y2)
                    GPpile.AddLine(X2, Y2, X2, ymax1)
                    GPpile.AddLine(X2, ymax1, X1, ymax1)
                    GPpile.AddLine(X1, ymax1, X1, Y1)
                    ' With one layer the colour is always Soils indexed by Layers(1), because bb
                    ' is 1 at this point.
                    MyBrush.Color = Soils(ModBorings.Borings(j).Layers(bb)).Color
                    ' Transparency keeps the RGB of the soil colour and swaps in TranLevel as
                    ' alpha; Color.FromArgb throws when TranLevel lies outside 0 to 255.
                    If ShowTransparentB = True Then
                        MyBrush.Color = Color.FromArgb(TranLevel, MyBrush.Color.R, MyBrush.Color.G, MyBrush.Color.B)
                    End If
                    g.FillPath(MyBrush, GPpile)
                    ' Reset empties the shared path; without it, the next AddLine calls would
                    ' append to this polygon and the earlier area would be filled again in the
                    ' next colour.
                    GPpile.Reset()
                End If

            Next ja
            ' A final rectangle runs from the last left-profile point, at that point's elevation,
            ' across to the wall's right edge plus MYxt, and down to BotEL.
            If bb = 1 Then
                X1 = myXo + (SurfArrayL(br).X - MyxMin) * ix * Myscx
                Y1 = MyYo + (SurfArrayL(br).Y - MyyMin) * iy * Myscy
                X2 = myXo + (MyW.X + MyW.W + MYxt - MyxMin) * ix * Myscx
                Y2 = Y1

                GPpile.AddLine(X1, Y1, X2, Y2)
                GPpile.AddLine(X2, Y2, X2, ymax1)
                GPpile.AddLine(X2, ymax1, X1, ymax1)
                GPpile.AddLine(X1, ymax1, X1, Y1)
                MyBrush.Color = Soils(ModBorings.Borings(j).Layers(bb)).Color
                If ShowTransparentB = True Then
                    MyBrush.Color = Color.FromArgb(TranLevel, MyBrush.Color.R, MyBrush.Color.G, MyBrush.Color.B)
                End If
                g.FillPath(MyBrush, GPpile)
                GPpile.Reset()

            End If

            ' Exit Sub still runs the Finally block, so the path, brush and pen are disposed on
            ' this path too.
            If DoNotDrawRightSideB = True Then
                Exit Sub
            End If
            ' The right profile gets the same quadrilaterals but no horizontal extension. ymax1 is
            ' recomputed from unchanged inputs, so it keeps the same row.
            bsr = MyST.SurfaceR.GetUpperBound(0)
            ymax1 = MyYo + (BotEL2 - MyyMin) * iy * Myscy
            For ja = 0 To bsr - 1
                bb = ModBorings.Borings(j).Nlayers
                If bb = 1 Then
                    X1 = myXo + (MyST.SurfaceR(ja).X - MyxMin) * ix * Myscx
                    Y1 = MyYo + (MyST.SurfaceR(ja).Y - MyyMin) * iy * Myscy
                    X2 = myXo + (MyST.SurfaceR(ja + 1).X - MyxMin) * ix * Myscx
                    Y2 = MyYo + (MyST.SurfaceR(ja + 1).Y - MyyMin) * iy * Myscy

                    GPpile.AddLine(X1, Y1, X2, Y2)
                    GPpile.AddLine(X2, Y2, X2, ymax1)
                    GPpile.AddLine(X2, ymax1, X1, ymax1)
                    GPpile.AddLine(X1, ymax1, X1, Y1)
                    MyBrush.Color = Soils(ModBorings.Borings(j).Layers(bb)).Color
                    If ShowTransparentB = True Then
                        MyBrush.Color = Color.FromArgb(TranLevel, MyBrush.Color.R, MyBrush.Color.G, MyBrush.Color.B)
                    End If
                    g.FillPath(MyBrush, GPpile)
                    GPpile.Reset()

                End If
            Next ja
            ' The single-layer case ends here, so the clipped branch below only ever sees bb
            ' greater than 1.
            Exit Sub

        End If
        GPpile.Reset()
        If bb > 1 Then

            ' br is read again from SurfArrayL, so the count includes the point appended for
            ' WallType 7.
            br = SurfArrayL.GetUpperBound(0)

            ' Y1M and Y2M are the model elevations of the segment ends, and ElSoil1 and ElSoil2
            ' are the top and bottom of the current layer band. Every case test compares these
            ' model values, while Y1R and Y2R are the matching pixel rows used for drawing.
            For ba = 0 To br - 1

                X1M = SurfArrayL(ba).X
                X2M = SurfArrayL(ba + 1).X
                Y1M = SurfArrayL(ba).Y
                Y2M = SurfArrayL(ba + 1).Y
                X1 = myXo + (X1M - MyxMin) * ix * Myscx
                Y1 = MyYo + (Y1M - MyyMin) * iy * Myscy
                X2 = myXo + (X2M - MyxMin) * ix * Myscx
                Y2 = MyYo + (Y2M - MyyMin) * iy * Myscy

                ' Only segments that advance toward larger model X are processed. Vertical steps
                ' (equal X) and backtracking segments are skipped entirely and leave their area
                ' unfilled.
                If X1M < X2M Then

                    ' Layer bm spans from EL(bm) down to EL(bm+1), and the last layer spans down
                    ' to BotEL2. Both limits are raised to at least BotEL2, so a layer wholly
                    ' below BotEL collapses to zero height. Example: EL = 8, 4, −3 with BotEL 0
                    ' gives the bands 8–4, 4–0 and 0–0.
                    For bm = 1 To bb
                        ElSoil1 = Borings(j).EL(bm)
                        ElSoil1 = Math.Max(ElSoil1, BotEL2)
                        If bm + 1 <= bb Then
                            ElSoil2 = Borings(j).EL(bm + 1)
                            ElSoil2 = Math.Max(ElSoil2, BotEL2)
                        Else
                            ElSoil2 = BotEL2
                        End If
                        Y1R = MyYo + (ElSoil1 - MyyMin) * iy * Myscy
                        Y2R = MyYo + (ElSoil2 - MyyMin) * iy * Myscy
                        ' Example: a flat segment at elevation 10 with EL = 8, 4 and BotEL 0 fills
                        ' 8–4 and then 4–0 here as rectangles, while the strip 10–8 is filled with
                        ' Soils(0) by the first-layer case at the end of the loop.
                        If ElSoil1 <= Y1M And ElSoil1 <= Y2M Then
                            'both points lower than soil layer
                            'fill rectangel below points
                            GPpile.AddLine(X1, Y1R, X2, Y1R)
                            GPpile.AddLine(X2, Y1R, X2, Y2R)
                            GPpile.AddLine(X2, Y2R, X1, Y2R)
                            GPpile.AddLine(X1, Y2R, X1, Y1R)
                            MyBrush.Color = Soils(Borings(j).Layers(bm)).Color
                            If ShowTransparentB = True Then
                                MyBrush.Color = Color.FromArgb(TranLevel, MyBrush.Color.R, MyBrush.Color.G, MyBrush.Color.B)
                            End If
                            g.FillPath(MyBrush, GPpile)
                            GPpile.Reset()
                        End If
                        ' On a rising segment the layer top or bottom can cut the surface between
                        ' the two ends, and the cases below choose the polygon by where ElSoil1
                        ' and ElSoil2 fall between Y1M and Y2M. A flat segment enters neither this
                        ' block nor the falling one.
                        If Y2M > Y1M Then
                            If ElSoil1 <= Y2M And ElSoil1 > Y1M And ElSoil2 < Y1M Then

                                ' YM1 is used as the model X at which the segment reaches ElSoil1;
                                ' for a straight segment from (0, 5) to (10, 15) and a top at 10,
                                ' that crossing lies at X 5.
                                YM1 = Mod_Math.Find_VALinBetweenX(ElSoil1, Y1M, X1M, Y2M, X2M)
                                X1AL = myXo + (YM1 - MyxMin) * ix * Myscx

                                ' Here the top cuts the segment and the bottom lies below both
                                ' ends. The upper edge follows the surface from (X1, Y1) up to the
                                ' crossing, then runs level at the layer top to X2, down to the
                                ' bottom row, and back to X1.
                                GPpile.AddLine(X1, Y1, X1AL, Y1R)
                                GPpile.AddLine(X1AL, Y1R, X2, Y1R)
                                GPpile.AddLine(X2, Y1R, X2, Y2R)
                                GPpile.AddLine(X2, Y2R, X1, Y2R)
                                GPpile.AddLine(X1, Y2R, X1, Y1R)
                                MyBrush.Color = Soils(Borings(j).Layers(bm)).Color
                                If ShowTransparentB = True Then
                                    MyBrush.Color = Color.FromArgb(TranLevel, MyBrush.Color.R, MyBrush.Color.G, MyBrush.Color.B)
                                End If
                                g.FillPath(MyBrush, GPpile)
                                GPpile.Reset()
                            End If
                            ' Here both boundaries cut the segment. The fill is the wedge from the
                            ' bottom crossing X2AL up the surface to the top crossing X1AL, level
                            ' to X2 and down to the bottom row, since X2AL lies left of X1AL on a
                            ' rising segment.
                            If ElSoil1 < Y2M And ElSoil1 > Y1M And ElSoil2 >= Y1M And ElSoil2 <= Y2M Then
                                YM1 = Mod_Math.Find_VALinBetweenX(ElSoil1, Y1M, X1M, Y2M, X2M)
                                X1AL = myXo + (YM1 - MyxMin) * ix * Myscx
                                YM2 = Mod_Math.Find_VALinBetweenX(ElSoil2, Y1M, X1M, Y2M, X2M)
                                X2AL = myXo + (YM2 - MyxMin) * ix * Myscx

                                GPpile.AddLine(X2AL, Y2R, X1AL, Y1R)
                                GPpile.AddLine(X1AL, Y1R, X2, Y1R)
                                GPpile.AddLine(X2, Y1R, X2, Y2R)
                                GPpile.AddLine(X2, Y2R, X2AL, Y2R)
                                MyBrush.Color = Soils(Borings(j).Layers(bm)).Color
                                If ShowTransparentB = True Then
                                    MyBrush.Color = Color.FromArgb(TranLevel, MyBrush.Color.R, MyBrush.Color.G, MyBrush.Color.B)
                                End If
                                g.FillPath(MyBrush, GPpile)
                                GPpile.Reset()
                            End If
                            ' Here the top lies above the right end and the bottom cuts the
                            ' segment, so only the triangle between the crossing X2AL, the surface
                            ' up to X2 and the bottom row at X2 lies under ground.
                            If ElSoil1 >= Y2M And ElSoil2 >= Y1M And ElSoil2 < Y2M Then
                                YM2 = Mod_Math.Find_VALinBetweenX(ElSoil2, Y1M, X1M, Y2M, X2M)
                                X2AL = myXo + (YM2 - MyxMin) * ix * Myscx
                                GPpile.AddLine(X2AL, Y2R, X2, Y2)
                                GPpile.AddLine(X2, Y2, X2, Y2R)
                                GPpile.AddLine(X2, Y2R, X2AL, Y2R)
                                MyBrush.Color = Soils(Borings(j).Layers(bm)).Color
                                If ShowTransparentB = True Then
                                    MyBrush.Color = Color.FromArgb(TranLevel, MyBrush.Color.R, MyBrush.Color.G, MyBrush.Color.B)
                                End If
                                g.FillPath(MyBrush, GPpile)
                                GPpile.Reset()
                            End If
                            ' For the first layer, the ground between the surface and the layer
                            ' top is filled with Soils(0). Here the surface rises past the top at
                            ' X1AL, so only the triangle from X1AL to X2 above the top row is
                            ' drawn.
                            If bm = 1 Then
                                If ElSoil1 >= Y1M And ElSoil1 < Y2M Then
                                    YM1 = Mod_Math.Find_VALinBetweenX(ElSoil1, Y1M, X1M, Y2M, X2M)
                                    X1AL = myXo + (YM1 - MyxMin) * ix * Myscx
                                    GPpile.AddLine(X1AL, Y1R, X2, Y2)
                                    GPpile.AddLine(X2, Y2, X2, Y1R)
                                    GPpile.AddLine(X2, Y1R, X1AL, Y1R)
                                    MyBrush.Color = Soils(0).Color
                                    If ShowTransparentB = True Then
                                        MyBrush.Color = Color.FromArgb(TranLevel, MyBrush.Color.R, MyBrush.Color.G, MyBrush.Color.B)
                                    End If
                                    g.FillPath(MyBrush, GPpile)
                                    GPpile.Reset()

                                End If
                            End If
                        End If

                        ' When the band top is above both ends and the bottom is at or below both,
                        ' the surface itself is the upper edge. This case applies to rising,
                        ' falling and flat segments alike.
                        If ElSoil1 > Y1M And ElSoil1 > Y2M And ElSoil2 <= Y2M And ElSoil2 <= Y1M Then
                            GPpile.AddLine(X1, Y1, X2, Y2)
                            GPpile.AddLine(X2, Y2, X2, Y2R)
                            GPpile.AddLine(X2, Y2R, X1, Y2R)
                            GPpile.AddLine(X1, Y2R, X1, Y1)
                            MyBrush.Color = Soils(Borings(j).Layers(bm)).Color
                            If ShowTransparentB = True Then
                                MyBrush.Color = Color.FromArgb(TranLevel, MyBrush.Color.R, MyBrush.Color.G, MyBrush.Color.B)
                            End If
                            g.FillPath(MyBrush, GPpile)
                            GPpile.Reset()
                        End If
                        ' Falling segments mirror the rising cases: the crossings are found in the
                        ' same way, but the part under ground now lies toward X1 instead of X2.
                        If Y2M < Y1M Then
                            ' Here the top cuts the segment and the bottom lies below both ends.
                            ' The fill runs level at the top from X1 to the crossing, down the
                            ' surface to X2, then drops to the bottom row and returns to X1.
                            If ElSoil1 <= Y1M And ElSoil1 > Y2M And ElSoil2 < Y2M Then
                                YM1 = Mod_Math.Find_VALinBetweenX(ElSoil1, Y1M, X1M, Y2M, X2M)
                                X1AL = myXo + (YM1 - MyxMin) * ix * Myscx
                                GPpile.AddLine(X1, Y1R, X1AL, Y1R)
                                GPpile.AddLine(X1AL, Y1R, X2, Y2)
                                GPpile.AddLine(X2, Y2, X2, Y2R)
                                GPpile.AddLine(X2, Y2R, X1, Y2R)
                                GPpile.AddLine(X1, Y2R, X1, Y1R)
                                MyBrush.Color = Soils(Borings(j).Layers(bm)).Color
                                If ShowTransparentB = True Then
                                    MyBrush.Color = Color.FromArgb(TranLevel, MyBrush.Color.R, MyBrush.Color.G, MyBrush.Color.B)
                                End If
                                g.FillPath(MyBrush, GPpile)
                                GPpile.Reset()
                            End If
                            ' Here both boundaries cut the segment. The wedge runs from X1 along
                            ' the top row to X1AL, down the surface to X2AL on the bottom row, and
                            ' back level to X1.
                            If ElSoil1 < Y1M And ElSoil1 > Y2M And ElSoil2 >= Y2M And ElSoil2 <= Y1M Then
                                YM1 = Mod_Math.Find_VALinBetweenX(ElSoil1, Y1M, X1M, Y2M, X2M)
                                X1AL = myXo + (YM1 - MyxMin) * ix * Myscx
                                YM2 = Mod_Math.Find_VALinBetweenX(ElSoil2, Y1M, X1M, Y2M, X2M)
                                X2AL = myXo + (YM2 - MyxMin) * ix * Myscx
                                GPpile.AddLine(X1, Y1R, X1AL, Y1R)
                                GPpile.AddLine(X1AL, Y1R, X2AL, Y2R)
                                GPpile.AddLine(X2AL, Y2R, X1, Y2R)
                                GPpile.AddLine(X1, Y2R, X1, Y1R)
                                MyBrush.Color = Soils(Borings(j).Layers(bm)).Color
                                If ShowTransparentB = True Then
                                    MyBrush.Color = Color.FromArgb(TranLevel, MyBrush.Color.R, MyBrush.Color.G, MyBrush.Color.B)
                                End If
                                g.FillPath(MyBrush, GPpile)
                                GPpile.Reset()
                            End If
                            ' Here the top lies above the left end and the bottom cuts the
                            ' segment, which leaves the triangle from the surface at X1 down to
                            ' the crossing X2AL and back along the bottom row.
                            If ElSoil1 >= Y1M And ElSoil2 >= Y2M And ElSoil2 < Y1M Then
                                YM2 = Mod_Math.Find_VALinBetweenX(ElSoil2, Y1M, X1M, Y2M, X2M)
                                X2AL = myXo + (YM2 - MyxMin) * ix * Myscx
                                GPpile.AddLine(X1, Y1, X2AL, Y2R)
                                GPpile.AddLine(X2AL, Y2R, X1, Y2R)
                                GPpile.AddLine(X1, Y2R, X1, Y1)
                                MyBrush.Color = Soils(Borings(j).Layers(bm)).Color
                                If ShowTransparentB = True Then
                                    MyBrush.Color = Color.FromArgb(TranLevel, MyBrush.Color.R, MyBrush.Color.G, MyBrush.Color.B)
                                End If
                                g.FillPath(MyBrush, GPpile)
                                GPpile.Reset()
                            End If
                            ' This is the first-layer Soils(0) fill for a falling segment: the
                            ' triangle from X1 between the surface and the top row, up to where
                            ' the surface drops below the layer top.
                            If bm = 1 Then
                                If ElSoil1 >= Y2M And ElSoil1 < Y1M Then
                                    YM1 = Mod_Math.Find_VALinBetweenX(ElSoil1, Y1M, X1M, Y2M, X2M)
                                    X1AL = myXo + (YM1 - MyxMin) * ix * Myscx
                                    GPpile.AddLine(X1, Y1, X1AL, Y1R)
                                    GPpile.AddLine(X1AL, Y1R, X1, Y1R)
                                    GPpile.AddLine(X1, Y1R, X1, Y1)
                                    MyBrush.Color = Soils(0).Color
                                    If ShowTransparentB = True Then
                                        MyBrush.Color = Color.FromArgb(TranLevel, MyBrush.Color.R, MyBrush.Color.G, MyBrush.Color.B)
                                    End If
                                    g.FillPath(MyBrush, GPpile)
                                    GPpile.Reset()
                                End If
                            End If
                        End If
                        ' When the first layer's top lies below both ends, the whole strip between
                        ' the segment and that top gets Soils(0); the deeper bands are drawn by
                        ' the rectangle case.
                        If ElSoil1 < Y1M And ElSoil1 < Y2M And bm = 1 Then
                            GPpile.AddLine(X1, Y1, X2, Y2)
                            GPpile.AddLine(X2, Y2, X2, Y1R)
                            GPpile.AddLine(X2, Y1R, X1, Y1R)
                            GPpile.AddLine(X1, Y1R, X1, Y1)
                            MyBrush.Color = Soils(0).Color
                            If ShowTransparentB = True Then
                                MyBrush.Color = Color.FromArgb(TranLevel, MyBrush.Color.R, MyBrush.Color.G, MyBrush.Color.B)
                            End If
                            g.FillPath(MyBrush, GPpile)
                            GPpile.Reset()
                        End If

                    Next bm
                End If
            Next ba

            ' The wall top is treated as one more segment, running level at MyW.Top from MyW.X to
            ' the right edge plus MYxt, and it passes through the same band tests as a left
            ' segment.
            X1M = MyW.X
            X2M = MyW.X + MyW.W + MYxt
            Y1M = MyW.Top
            Y2M = MyW.Top
            X1 = myXo + (X1M - MyxMin) * ix * Myscx
            Y1 = MyYo + (Y1M - MyyMin) * iy * Myscy
            X2 = myXo + (X2M - MyxMin) * ix * Myscx
            Y2 = MyYo + (Y2M - MyyMin) * iy * Myscy
            ' This check fails when the wall width plus MYxt is zero or negative, and the wall-top
            ' fill is then skipped.
            If X1M < X2M Then

                For bm = 1 To bb
                    ElSoil1 = Borings(j).EL(bm)
                    ElSoil1 = Math.Max(ElSoil1, BotEL2)
                    If bm + 1 <= bb Then
                        ElSoil2 = Borings(j).EL(bm + 1)
                        ElSoil2 = Math.Max(ElSoil2, BotEL2)
                    Else
                        ElSoil2 = BotEL2
                    End If
                    Y1R = MyYo + (ElSoil1 - MyyMin) * iy * Myscy
                    Y2R = MyYo + (ElSoil2 - MyyMin) * iy * Myscy
                    ' With Y1M equal to Y2M, a band is filled as a full rectangle when its top is
                    ' at or below the wall top. Example: wall top 12 with EL = 10, 6 and BotEL 0
                    ' fills 10–6 and 6–0 here, and 12–10 with Soils(0) further down.
                    If ElSoil1 <= Y1M And ElSoil1 <= Y2M Then
                        'both points lower than soil layer
                        'fill rectangel below points
                        GPpile.AddLine(X1, Y1R, X2, Y1R)
                        GPpile.AddLine(X2, Y1R, X2, Y2R)
                        GPpile.AddLine(X2, Y2R, X1, Y2R)
                        GPpile.AddLine(X1, Y2R, X1, Y1R)
                        MyBrush.Color = Soils(Borings(j).Layers(bm)).Color
                        If ShowTransparentB = True Then
                            MyBrush.Color = Color.FromArgb(TranLevel, MyBrush.Color.R, MyBrush.Color.G, MyBrush.Color.B)
                        End If
                        g.FillPath(MyBrush, GPpile)
                        GPpile.Reset()
                    End If
                    If Y2M > Y1M Then
                        If ElSoil1 <= Y2M And ElSoil1 > Y1M And ElSoil2 < Y1M Then

                            YM1 = Mod_Math.Find_VALinBetweenX(ElSoil1, Y1M, X1M, Y2M, X2M)
                            X1AL = myXo + (YM1 - MyxMin) * ix * Myscx

                            GPpile.AddLine(X1, Y1, X1AL, Y1R)
                            GPpile.AddLine(X1AL, Y1R, X2, Y1R)
                            GPpile.AddLine(X2, Y1R, X2, Y2R)
                            GPpile.AddLine(X2, Y2R, X1, Y2R)
                            GPpile.AddLine(X1, Y2R, X1, Y1R)
                            MyBrush.Color = Soils(Borings(j).Layers(bm)).Color
                            If ShowTransparentB = True Then
                                MyBrush.Color = Color.FromArgb(TranLevel, MyBrush.Color.R, MyBrush.Color.G, MyBrush.Color.B)
                            End If
                            g.FillPath(MyBrush, GPpile)
                            GPpile.Reset()
                        End If
                        If ElSoil1 < Y2M And ElSoil1 > Y1M And ElSoil2 >= Y1M And ElSoil2 <= Y2M Then
                            YM1 = Mod_Math.Find_VALinBetweenX(ElSoil1, Y1M, X1M, Y2M, X2M)
                            X1AL = myXo + (YM1 - MyxMin) * ix * Myscx
                            YM2 = Mod_Math.Find_VALinBetweenX(ElSoil2, Y1M, X1M, Y2M, X2M)
                            X2AL = myXo + (YM2 - MyxMin) * ix * Myscx

                            GPpile.AddLine(X2AL, Y2R, X1AL, Y1R)
                            GPpile.AddLine(X1AL, Y1R, X2, Y1R)
                            GPpile.AddLine(X2, Y1R, X2, Y2R)
                            GPpile.AddLine(X2, Y2R, X2AL, Y2R)
                            MyBrush.Color = Soils(Borings(j).Layers(bm)).Color
                            If ShowTransparentB = True Then
                                MyBrush.Color = Color.FromArgb(TranLevel, MyBrush.Color.R, MyBrush.Color.G, MyBrush.Color.B)
                            End If
                            g.FillPath(MyBrush, GPpile)
                            GPpile.Reset()
                        End If
                        If ElSoil1 >= Y2M And ElSoil2 >= Y1M And ElSoil2 < Y2M Then
                            YM2 = Mod_Math.Find_VALinBetweenX(ElSoil2, Y1M, X1M, Y2M, X2M)
                            X2AL = myXo + (YM2 - MyxMin) * ix * Myscx
                            GPpile.AddLine(X2AL, Y2R, X2, Y2)
                            GPpile.AddLine(X2, Y2, X2, Y2R)
                            GPpile.AddLine(X2, Y2R, X2AL, Y2R)
                            MyBrush.Color = Soils(Borings(j).Layers(bm)).Color
                            If ShowTransparentB = True Then
                                MyBrush.Color = Color.FromArgb(TranLevel, MyBrush.Color.R, MyBrush.Color.G, MyBrush.Color.B)
                            End If
                            g.FillPath(MyBrush, GPpile)
                            GPpile.Reset()
                        End If
                        If bm = 1 Then
                            If ElSoil1 >= Y1M And ElSoil1 < Y2M Then
                                YM1 = Mod_Math.Find_VALinBetweenX(ElSoil1, Y1M, X1M, Y2M, X2M)
                                X1AL = myXo + (YM1 - MyxMin) * ix * Myscx
                                GPpile.AddLine(X1AL, Y1R, X2, Y2)
                                GPpile.AddLine(X2, Y2, X2, Y1R)
                                GPpile.AddLine(X2, Y1R, X1AL, Y1R)
                                MyBrush.Color = Soils(0).Color
                                If ShowTransparentB = True Then
                                    MyBrush.Color = Color.FromArgb(TranLevel, MyBrush.Color.R, MyBrush.Color.G, MyBrush.Color.B)
                                End If
                                g.FillPath(MyBrush, GPpile)
                                GPpile.Reset()
                            End If
                        End If
                    End If

                    ' A band whose top lies above MyW.Top and whose bottom is at or below it is
                    ' filled only from the wall top row down to its bottom.
                    If ElSoil1 > Y1M And ElSoil1 > Y2M And ElSoil2 <= Y2M And ElSoil2 <= Y1M Then
                        GPpile.AddLine(X1, Y1, X2, Y2)
                        GPpile.AddLine(X2, Y2, X2, Y2R)
                        GPpile.AddLine(X2, Y2R, X1, Y2R)
                        GPpile.AddLine(X1, Y2R, X1, Y1)
                        MyBrush.Color = Soils(Borings(j).Layers(bm)).Color
                        If ShowTransparentB = True Then
                            MyBrush.Color = Color.FromArgb(TranLevel, MyBrush.Color.R, MyBrush.Color.G, MyBrush.Color.B)
                        End If
                        g.FillPath(MyBrush, GPpile)
                        GPpile.Reset()
                    End If
                    If Y2M < Y1M Then
                        If ElSoil1 <= Y1M And ElSoil1 > Y2M And ElSoil2 < Y2M Then
                            YM1 = Mod_Math.Find_VALinBetweenX(ElSoil1, Y1M, X1M, Y2M, X2M)
                            X1AL = myXo + (YM1 - MyxMin) * ix * Myscx
                            GPpile.AddLine(X1, Y1R, X1AL, Y1R)
                            GPpile.AddLine(X1AL, Y1R, X2, Y2)
                            GPpile.AddLine(X2, Y2, X2, Y2R)
                            GPpile.AddLine(X2, Y2R, X1, Y2R)
                            GPpile.AddLine(X1, Y2R, X1, Y1R)
                            MyBrush.Color = Soils(Borings(j).Layers(bm)).Color
                            If ShowTransparentB = True Then
                                MyBrush.Color = Color.FromArgb(TranLevel, MyBrush.Color.R, MyBrush.Color.G, MyBrush.Color.B)
                            End If
                            g.FillPath(MyBrush, GPpile)
                            GPpile.Reset()
                        End If
                        If ElSoil1 < Y1M And ElSoil1 > Y2M And ElSoil2 >= Y2M And ElSoil2 <= Y1M Then
                            YM1 = Mod_Math.Find_VALinBetweenX(ElSoil1, Y1M, X1M, Y2M, X2M)
                            X1AL = myXo + (YM1 - MyxMin) * ix * Myscx
                            YM2 = Mod_Math.Find_VALinBetweenX(ElSoil2, Y1M, X1M, Y2M, X2M)
                            X2AL = myXo + (YM2 - MyxMin) * ix * Myscx
                            GPpile.AddLine(X1, Y1R, X1AL, Y1R)
                            GPpile.AddLine(X1AL, Y1R, X2AL, Y2R)
                            GPpile.AddLine(X2AL, Y2R, X1, Y2R)
                            GPpile.AddLine(X1, Y2R, X1, Y1R)
                            MyBrush.Color = Soils(Borings(j).Layers(bm)).Color
                            If ShowTransparentB = True Then
                                MyBrush.Color = Color.FromArgb(TranLevel, MyBrush.Color.R, MyBrush.Color.G, MyBrush.Color.B)
                            End If
                            g.FillPath(MyBrush, GPpile)
                            GPpile.Reset()
                        End If
                        If ElSoil1 >= Y1M And ElSoil2 >= Y2M And ElSoil2 < Y1M Then
                            YM2 = Mod_Math.Find_VALinBetweenX(ElSoil2, Y1M, X1M, Y2M, X2M)
                            X2AL = myXo + (YM2 - MyxMin) * ix * Myscx
                            GPpile.AddLine(X1, Y1, X2AL, Y2R)
                            GPpile.AddLine(X2AL, Y2R, X1, Y2R)
                            GPpile.AddLine(X1, Y2R, X1, Y1)
                            MyBrush.Color = Soils(Borings(j).Layers(bm)).Color
                            If ShowTransparentB = True Then
                                MyBrush.Color = Color.FromArgb(TranLevel, MyBrush.Color.R, MyBrush.Color.G, MyBrush.Color.B)
                            End If
                            g.FillPath(MyBrush, GPpile)
                            GPpile.Reset()
                        End If
                        If bm = 1 Then
                            If ElSoil1 >= Y2M And ElSoil1 < Y1M Then
                                YM1 = Mod_Math.Find_VALinBetweenX(ElSoil1, Y1M, X1M, Y2M, X2M)
                                X1AL = myXo + (YM1 - MyxMin) * ix * Myscx
                                GPpile.AddLine(X1, Y1, X1AL, Y1R)
                                GPpile.AddLine(X1AL, Y1R, X1, Y1R)
                                GPpile.AddLine(X1, Y1R, X1, Y1)
                                MyBrush.Color = Soils(0).Color
                                If ShowTransparentB = True Then
                                    MyBrush.Color = Color.FromArgb(TranLevel, MyBrush.Color.R, MyBrush.Color.G, MyBrush.Color.B)
                                End If
                                g.FillPath(MyBrush, GPpile)
                                GPpile.Reset()
                            End If
                        End If
                    End If
                    ' For the first layer, when EL(1) lies below the wall top, the strip between
                    ' MyW.Top and EL(1) is filled with Soils(0).
                    If ElSoil1 < Y1M And ElSoil1 < Y2M And bm = 1 Then
                        GPpile.AddLine(X1, Y1, X2, Y2)
                        GPpile.AddLine(X2, Y2, X2, Y1R)
                        GPpile.AddLine(X2, Y1R, X1, Y1R)
                        GPpile.AddLine(X1, Y1R, X1, Y1)
                        MyBrush.Color = Soils(0).Color
                        If ShowTransparentB = True Then
                            MyBrush.Color = Color.FromArgb(TranLevel, MyBrush.Color.R, MyBrush.Color.G, MyBrush.Color.B)
                        End If
                        g.FillPath(MyBrush, GPpile)
                        GPpile.Reset()
                    End If

                Next bm
            End If
            ' The right profile runs through the same band tests over MyST.SurfaceR; the point
            ' appended to the left copy for WallType 7 does not take part here.
            If Not DoNotDrawRightSideB Then

                bsr = MyST.SurfaceR.GetUpperBound(0)

                ' Each cr is the segment from point cr to cr+1, so a right profile with a single
                ' point produces no fills.
                For cr = 0 To bsr - 1

                    X1M = MyST.SurfaceR(cr).X
                    X2M = MyST.SurfaceR(cr + 1).X
                    Y1M = MyST.SurfaceR(cr).Y
                    Y2M = MyST.SurfaceR(cr + 1).Y
                    X1 = myXo + (X1M - MyxMin) * ix * Myscx
                    Y1 = MyYo + (Y1M - MyyMin) * iy * Myscy
                    X2 = myXo + (X2M - MyxMin) * ix * Myscx
                    Y2 = MyYo + (Y2M - MyyMin) * iy * Myscy

                    ' The first right segment's left pixel edge moves 3 pixels toward smaller
                    ' screen X, so its fills overlap the pixels just before the profile's start;
                    ' with ReverseX that direction is toward larger model X. The crossings X1AL
                    ' and X2AL come from model values and do not move.
                    If cr = 0 Then
                        X1 = X1 - 3
                    End If
                    ' As on the left, a right segment that does not advance in model X is skipped
                    ' entirely.
                    If X1M < X2M Then

                        For bm = 1 To bb
                            ElSoil1 = Borings(j).EL(bm)
                            ElSoil1 = Math.Max(ElSoil1, BotEL2)
                            If bm + 1 <= bb Then
                                ElSoil2 = Borings(j).EL(bm + 1)
                                ElSoil2 = Math.Max(ElSoil2, BotEL2)
                            Else
                                ElSoil2 = BotEL2
                            End If
                            Y1R = MyYo + (ElSoil1 - MyyMin) * iy * Myscy
                            Y2R = MyYo + (ElSoil2 - MyyMin) * iy * Myscy
                            ' For the first right segment, X1 here already includes the 3-pixel
                            ' shift, so this rectangle is 3 pixels wider than the model segment.
                            If ElSoil1 <= Y1M And ElSoil1 <= Y2M Then
                                'both points lower than soil layer
                                'fill rectangel below points
                                GPpile.AddLine(X1, Y1R, X2, Y1R)
                                GPpile.AddLine(X2, Y1R, X2, Y2R)
                                GPpile.AddLine(X2, Y2R, X1, Y2R)
                                GPpile.AddLine(X1, Y2R, X1, Y1R)
                                MyBrush.Color = Soils(Borings(j).Layers(bm)).Color
                                If ShowTransparentB = True Then
                                    MyBrush.Color = Color.FromArgb(TranLevel, MyBrush.Color.R, MyBrush.Color.G, MyBrush.Color.B)
                                End If
                                g.FillPath(MyBrush, GPpile)
                                GPpile.Reset()
                            End If
                            ' Rising right segments use the same three crossing cases and the same
                            ' first-layer Soils(0) wedge as the left loop.
                            If Y2M > Y1M Then
                                If ElSoil1 <= Y2M And ElSoil1 > Y1M And ElSoil2 < Y1M Then

                                    YM1 = Mod_Math.Find_VALinBetweenX(ElSoil1, Y1M, X1M, Y2M, X2M)
                                    X1AL = myXo + (YM1 - MyxMin) * ix * Myscx

                                    GPpile.AddLine(X1, Y1, X1AL, Y1R)
                                    GPpile.AddLine(X1AL, Y1R, X2, Y1R)
                                    GPpile.AddLine(X2, Y1R, X2, Y2R)
                                    GPpile.AddLine(X2, Y2R, X1, Y2R)
                                    GPpile.AddLine(X1, Y2R, X1, Y1R)
                                    MyBrush.Color = Soils(Borings(j).Layers(bm)).Color
                                    If ShowTransparentB = True Then
                                        MyBrush.Color = Color.FromArgb(TranLevel, MyBrush.Color.R, MyBrush.Color.G, MyBrush.Color.B)
                                    End If
                                    g.FillPath(MyBrush, GPpile)
                                    GPpile.Reset()
                                End If
                                ' When both boundaries cut the segment, the wedge starts at
                                ' crossings computed from model values, so it is unaffected by the
                                ' cr = 0 shift.
                                If ElSoil1 < Y2M And ElSoil1 > Y1M And ElSoil2 >= Y1M And ElSoil2 <= Y2M Then
                                    YM1 = Mod_Math.Find_VALinBetweenX(ElSoil1, Y1M, X1M, Y2M, X2M)
                                    X1AL = myXo + (YM1 - MyxMin) * ix * Myscx
                                    YM2 = Mod_Math.Find_VALinBetweenX(ElSoil2, Y1M, X1M, Y2M, X2M)
                                    X2AL = myXo + (YM2 - MyxMin) * ix * Myscx

                                    GPpile.AddLine(X2AL, Y2R, X1AL, Y1R)
                                    GPpile.AddLine(X1AL, Y1R, X2, Y1R)
                                    GPpile.AddLine(X2, Y1R, X2, Y2R)
                                    GPpile.AddLine(X2, Y2R, X2AL, Y2R)
                                    MyBrush.Color = Soils(Borings(j).Layers(bm)).Color
                                    If ShowTransparentB = True Then
                                        MyBrush.Color = Color.FromArgb(TranLevel, MyBrush.Color.R, MyBrush.Color.G, MyBrush.Color.B)
                                    End If
                                    g.FillPath(MyBrush, GPpile)
                                    GPpile.Reset()
                                End If
                                ' This is the bottom-only crossing: the triangle between X2AL, the
                                ' surface at X2 and the bottom row.
                                If ElSoil1 >= Y2M And ElSoil2 >= Y1M And ElSoil2 < Y2M Then
                                    YM2 = Mod_Math.Find_VALinBetweenX(ElSoil2, Y1M, X1M, Y2M, X2M)
                                    X2AL = myXo + (YM2 - MyxMin) * ix * Myscx
                                    GPpile.AddLine(X2AL, Y2R, X2, Y2)
                                    GPpile.AddLine(X2, Y2, X2, Y2R)
                                    GPpile.AddLine(X2, Y2R, X2AL, Y2R)
                                    MyBrush.Color = Soils(Borings(j).Layers(bm)).Color
                                    If ShowTransparentB = True Then
                                        MyBrush.Color = Color.FromArgb(TranLevel, MyBrush.Color.R, MyBrush.Color.G, MyBrush.Color.B)
                                    End If
                                    g.FillPath(MyBrush, GPpile)
                                    GPpile.Reset()
                                End If
                                ' This first-layer Soils(0) triangle covers the ground above EL(1)
                                ' where the rising surface exceeds it.
                                If bm = 1 Then
                                    If ElSoil1 >= Y1M And ElSoil1 < Y2M Then
                                        YM1 = Mod_Math.Find_VALinBetweenX(ElSoil1, Y1M, X1M, Y2M, X2M)
                                        X1AL = myXo + (YM1 - MyxMin) * ix * Myscx
                                        GPpile.AddLine(X1AL, Y1R, X2, Y2)
                                        GPpile.AddLine(X2, Y2, X2, Y1R)
                                        GPpile.AddLine(X2, Y1R, X1AL, Y1R)
                                        MyBrush.Color = Soils(0).Color
                                        If ShowTransparentB = True Then
                                            MyBrush.Color = Color.FromArgb(TranLevel, MyBrush.Color.R, MyBrush.Color.G, MyBrush.Color.B)
                                        End If
                                        g.FillPath(MyBrush, GPpile)
                                        GPpile.Reset()

                                    End If
                                End If
                            End If

                            ' Example: a right segment from elevation 6 down to 4 with EL = 9, 2
                            ' and BotEL 0. Band 9–2 fills here from the surface down to 2, and
                            ' band 2–0 fills as a rectangle; none of the falling crossing cases
                            ' match either band.
                            If ElSoil1 > Y1M And ElSoil1 > Y2M And ElSoil2 <= Y2M And ElSoil2 <= Y1M Then
                                GPpile.AddLine(X1, Y1, X2, Y2)
                                GPpile.AddLine(X2, Y2, X2, Y2R)
                                GPpile.AddLine(X2, Y2R, X1, Y2R)
                                GPpile.AddLine(X1, Y2R, X1, Y1)
                                MyBrush.Color = Soils(Borings(j).Layers(bm)).Color
                                If ShowTransparentB = True Then
                                    MyBrush.Color = Color.FromArgb(TranLevel, MyBrush.Color.R, MyBrush.Color.G, MyBrush.Color.B)
                                End If
                                g.FillPath(MyBrush, GPpile)
                                GPpile.Reset()
                            End If
                            ' Falling right segments mirror the rising ones, with the under-ground
                            ' part lying toward X1.
                            If Y2M < Y1M Then
                                If ElSoil1 <= Y1M And ElSoil1 > Y2M And ElSoil2 < Y2M Then
                                    YM1 = Mod_Math.Find_VALinBetweenX(ElSoil1, Y1M, X1M, Y2M, X2M)
                                    X1AL = myXo + (YM1 - MyxMin) * ix * Myscx
                                    GPpile.AddLine(X1, Y1R, X1AL, Y1R)
                                    GPpile.AddLine(X1AL, Y1R, X2, Y2)
                                    GPpile.AddLine(X2, Y2, X2, Y2R)
                                    GPpile.AddLine(X2, Y2R, X1, Y2R)
                                    GPpile.AddLine(X1, Y2R, X1, Y1R)
                                    MyBrush.Color = Soils(Borings(j).Layers(bm)).Color
                                    If ShowTransparentB = True Then
                                        MyBrush.Color = Color.FromArgb(TranLevel, MyBrush.Color.R, MyBrush.Color.G, MyBrush.Color.B)
                                    End If
                                    g.FillPath(MyBrush, GPpile)
                                    GPpile.Reset()
                                End If
                                ' When both boundaries cut a falling segment, the quadrilateral
                                ' spans X1 to the two crossings.
                                If ElSoil1 < Y1M And ElSoil1 > Y2M And ElSoil2 >= Y2M And ElSoil2 <= Y1M Then
                                    YM1 = Mod_Math.Find_VALinBetweenX(ElSoil1, Y1M, X1M, Y2M, X2M)
                                    X1AL = myXo + (YM1 - MyxMin) * ix * Myscx
                                    YM2 = Mod_Math.Find_VALinBetweenX(ElSoil2, Y1M, X1M, Y2M, X2M)
                                    X2AL = myXo + (YM2 - MyxMin) * ix * Myscx
                                    GPpile.AddLine(X1, Y1R, X1AL, Y1R)
                                    GPpile.AddLine(X1AL, Y1R, X2AL, Y2R)
                                    GPpile.AddLine(X2AL, Y2R, X1, Y2R)
                                    GPpile.AddLine(X1, Y2R, X1, Y1R)
                                    MyBrush.Color = Soils(Borings(j).Layers(bm)).Color
                                    If ShowTransparentB = True Then
                                        MyBrush.Color = Color.FromArgb(TranLevel, MyBrush.Color.R, MyBrush.Color.G, MyBrush.Color.B)
                                    End If
                                    g.FillPath(MyBrush, GPpile)
                                    GPpile.Reset()
                                End If
                                ' This is the bottom-only crossing on a falling segment: the
                                ' triangle from the surface at X1 down to X2AL.
                                If ElSoil1 >= Y1M And ElSoil2 >= Y2M And ElSoil2 < Y1M Then
                                    YM2 = Mod_Math.Find_VALinBetweenX(ElSoil2, Y1M, X1M, Y2M, X2M)
                                    X2AL = myXo + (YM2 - MyxMin) * ix * Myscx
                                    GPpile.AddLine(X1, Y1, X2AL, Y2R)
                                    GPpile.AddLine(X2AL, Y2R, X1, Y2R)
                                    GPpile.AddLine(X1, Y2R, X1, Y1)
                                    MyBrush.Color = Soils(Borings(j).Layers(bm)).Color
                                    If ShowTransparentB = True Then
                                        MyBrush.Color = Color.FromArgb(TranLevel, MyBrush.Color.R, MyBrush.Color.G, MyBrush.Color.B)
                                    End If
                                    g.FillPath(MyBrush, GPpile)
                                    GPpile.Reset()
                                End If
                                ' This first-layer Soils(0) triangle covers the ground from X1 to
                                ' where the falling surface drops below EL(1).
                                If bm = 1 Then
                                    If ElSoil1 >= Y2M And ElSoil1 < Y1M Then
                                        YM1 = Mod_Math.Find_VALinBetweenX(ElSoil1, Y1M, X1M, Y2M, X2M)
                                        X1AL = myXo + (YM1 - MyxMin) * ix * Myscx
                                        GPpile.AddLine(X1, Y1, X1AL, Y1R)
                                        GPpile.AddLine(X1AL, Y1R, X1, Y1R)
                                        GPpile.AddLine(X1, Y1R, X1, Y1)
                                        MyBrush.Color = Soils(0).Color
                                        If ShowTransparentB = True Then
                                            MyBrush.Color = Color.FromArgb(TranLevel, MyBrush.Color.R, MyBrush.Color.G, MyBrush.Color.B)
                                        End If
                                        g.FillPath(MyBrush, GPpile)
                                        GPpile.Reset()
                                    End If
                                End If
                            End If
                            ' When the first layer's top lies below both ends, the whole strip
                            ' from the surface down to EL(1) uses Soils(0), including the 3-pixel
                            ' shift when cr is 0.
                            If ElSoil1 < Y1M And ElSoil1 < Y2M And bm = 1 Then
                                GPpile.AddLine(X1, Y1, X2, Y2)
                                GPpile.AddLine(X2, Y2, X2, Y1R)
                                GPpile.AddLine(X2, Y1R, X1, Y1R)
                                GPpile.AddLine(X1, Y1R, X1, Y1)
                                MyBrush.Color = Soils(0).Color
                                If ShowTransparentB = True Then
                                    MyBrush.Color = Color.FromArgb(TranLevel, MyBrush.Color.R, MyBrush.Color.G, MyBrush.Color.B)
                                End If
                                g.FillPath(MyBrush, GPpile)
                                GPpile.Reset()
                            End If

                        Next bm
                    End If

                Next cr

            End If 'DoNotDrawRightSide
        End If

        Finally
            ' Disposal runs after a normal return, after either Exit Sub and after an exception.
            GPpile.Dispose()
            MyBrush.Dispose()
            MyRedPen.Dispose()
        End Try
    End Sub


End Module
