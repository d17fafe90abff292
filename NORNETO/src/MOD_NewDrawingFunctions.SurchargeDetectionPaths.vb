' Builds closed pixel outlines around drawn items (soil reinforcement, nail facings, leader
' labels, surcharges, line loads and data points) and records on DP the world anchor (ActualX,
' ActualY) and, for several items, a pixel handle. Most methods map world values to pixels as Xo +
' (x − Xmin)·ScaleX and Yo + (Ymax − z)·ScaleY, so higher elevations appear higher on screen. Each
' then fills the point array PTS and replaces the path's previous content with Reset, AddLines and
' CloseFigure. GenerateFromSurcharge chooses the surface or general surcharge builder, and
' GenerateFromLineLoad passes its scaled load vector to GenerateFromLeader. Several methods
' swallow exceptions, so a failure before the Reset leaves the earlier outline in place.
Option Strict Off
Option Explicit On
Imports System
Imports System.Math
Imports System.Drawing.Graphics
Imports System.Drawing.Drawing2D
Partial Module MOD_NewDrawingFunctions


    Partial Class DetectionPath

        ''' <summary>
        ''' Builds an eight-point band around a reinforcement bar from its head (X, Z) to its tail
        ''' (X2, Z2). The band has half-width RR between the head and X22, and half-width DX from
        ''' X22 to the tail; the band is thicker when the bar is active in MyStage.
        ''' </summary>
        Public Sub GenerateFromSoilReinforcement(ByRef MySP As SoilReinforcement, ByRef MyTB As Tieback, ByVal MyStage As Integer, ByRef MyG As GraphSetting, ByRef MyI As ProjectInformation, ByRef DP As DetectionPath, ByRef Xo As Integer, ByRef Yo As Integer)

            Dim I As Integer
            Dim X11 As Integer
            Dim Y11 As Integer
            Dim X22 As Integer
            Dim Y22 As Integer

            Dim XH As Integer
            Dim YH As Integer
            Dim XT As Integer
            Dim YT As Integer


            Dim MyPEN As New Pen(Color.DimGray)
            Dim SCLx As Double
            Dim SCLy As Double


            SCLx = MyG.ScaleX
            SCLy = MyG.ScaleY


            ' The anchor is stored in world units, so callers can report the bar head without
            ' converting back from pixels.
            DP.ActualX = MySP.X
            DP.ActualY = MySP.Z
            X11 = CInt(Xo + ((MySP.X - MyG.Xmin) * SCLx))
            Y11 = CInt(Yo + ((MyG.Ymax - MySP.Z) * SCLy))

            X22 = CInt(Xo + ((MySP.X1 - MyG.Xmin) * SCLx))
            Y22 = CInt(Yo + ((MyG.Ymax - MySP.Z1) * SCLy))

            ' X22/Y22 are set to the head point, so the narrow RR section has zero length and the
            ' outline is in effect the wide band from head to tail.
            X22 = X11
            Y22 = Y11

            XT = CInt(Xo + ((MySP.X2 - MyG.Xmin) * SCLx))
            YT = CInt(Yo + ((MyG.Ymax - MySP.Z2) * SCLy))

            ' The handle is left at the pixel origin for reinforcement; only the anchor values are
            ' meaningful here.
            DP.Handle.X = 0
            DP.Handle.Y = 0


            Dim RR As Double
            Dim DX As Double

            RR = 2

            ' Band thickness comes from the pen width: 6 px when inactive; when active, the larger
            ' of 8 and the scaled fixed-length diameter, minus 2. Example: Dfix·ConvDX·ScaleX = 20
            ' gives max(8, 20) − 2 = 18.
            MyPEN.Width = 6
            If MySP.IsActive(MyStage) = True Then
                MyPEN.Width = 8
                MyPEN.Width = Math.Max(MyPEN.Width, (MyTB.Dfix * MyI.ConvDX * SCLx))
                MyPEN.Width = MyPEN.Width - 2
            End If

            ' Half the thickness plus a 2 px margin. With 18 this gives DX = 11, and with the
            ' inactive width of 6 it gives 5.
            DX = (MyPEN.Width) / 2 + 2

            ' The pen is reset to a 2 px grey; only its earlier width was needed, to derive DX.
            MyPEN.Width = 2
            MyPEN.Color = Color.DimGray
            Dim DHX As Integer
            Dim DHY As Integer
            Dim DLX As Integer
            Dim DLY As Integer

            ' Angle is in degrees. (sin, cos) is perpendicular to the bar's screen direction, so
            ' at 0° the offsets are purely vertical (DLY = DX) and at 90° purely horizontal (DLX =
            ' DX).
            DHX = CInt(RR * Math.Sin(MySP.Angle * Math.PI / 180))
            DLX = CInt(DX * Math.Sin(MySP.Angle * Math.PI / 180))
            DHY = CInt(RR * Math.Cos(MySP.Angle * Math.PI / 180))
            DLY = CInt(DX * Math.Cos(MySP.Angle * Math.PI / 180))

            ReDim PTS(7)

            ' Points 0–3 run along one side from head to tail and points 4–7 come back along the
            ' other side, so the figure closes without crossing itself.
            PTS(0).X = CInt(X11 - (DHX))
            PTS(1).X = CInt(X22 - (DHX))
            PTS(2).X = CInt(X22 - DLX)
            PTS(3).X = CInt(XT - DLX)

            PTS(4).X = CInt(XT + DLX)
            PTS(5).X = CInt(X22 + DLX)
            PTS(6).X = CInt(X22 + (DHX))
            PTS(7).X = CInt(X11 + (DHX))

            PTS(0).Y = CInt(Y11 - (DHY))
            PTS(1).Y = CInt(Y22 - (DHY))
            PTS(2).Y = CInt(Y22 - DLY)
            PTS(3).Y = CInt(YT - DLY)
            PTS(4).Y = CInt(YT + DLY)
            PTS(5).Y = CInt(Y22 + DLY)
            PTS(6).Y = CInt(Y22 + (DHY))
            PTS(7).Y = CInt(Y11 + (DHY))

            ' The outline replaces whatever GRP held before.
            GRP.Reset()
            GRP.AddLines(PTS)
            GRP.CloseFigure()

        End Sub

        ''' <summary>
        ''' Traces the facing's drawing polyline Ldraw into the facing's own DetectPath.GRP rather
        ''' than this object's path, converting each vertex to pixels and adding a segment per
        ''' consecutive pair.
        ''' </summary>
        Public Sub GenerateFromSoilNailFacing(ByRef MySP As SoilNailFacing, ByVal MyStage As Integer, ByRef MyG As GraphSetting, ByRef MyI As ProjectInformation, ByRef DP As DetectionPath, ByRef Xo As Integer, ByRef Yo As Integer)

            Dim i As Integer
            Dim N As Integer
            Dim X11 As Integer
            Dim Y11 As Integer
            Dim X22 As Integer
            Dim Y22 As Integer

            ' The anchor uses the first point of L, while the outline is built from Ldraw; the two
            ' arrays are read independently.
            DP.ActualX = MySP.L.PT(0).X
            DP.ActualY = MySP.L.PT(0).Y

            MySP.DetectPath.GRP.Reset()

            ' N is the last index. With a single vertex the loop does not run and only an empty
            ' figure is closed.
            N = MySP.Ldraw.PT.GetUpperBound(0)

            X11 = CInt(Xo + ((MySP.Ldraw.PT(0).X - MyG.Xmin) * MyG.ScaleX))
            Y11 = CInt(Yo + ((MyG.Ymax - MySP.Ldraw.PT(0).Y) * MyG.ScaleY))

            ' Each pass carries the previous end point forward, so the segments join into one
            ' continuous chain.
            For i = 1 To N

                X22 = CInt(Xo + ((MySP.Ldraw.PT(i).X - MyG.Xmin) * MyG.ScaleX))
                Y22 = CInt(Yo + ((MyG.Ymax - MySP.Ldraw.PT(i).Y) * MyG.ScaleY))


                MySP.DetectPath.GRP.AddLine(X11, Y11, X22, Y22)
                X11 = X22
                Y11 = Y22
            Next

            ' Closing joins the last vertex back to the first, so an open polyline encloses the
            ' area between itself and that chord.
            MySP.DetectPath.GRP.CloseFigure()

        End Sub

        ''' <summary>
        ''' Builds an eleven-point outline around a leader and its text label. The leader starts at
        ''' (x1, y1) pulled back by MyOffset and runs MyLength pixels back along THETA1, which is
        ''' used in radians. It has a tick of width MyTick at the start and a text box of the
        ''' measured size of MyText at the far end. g is used only to measure the text.
        ''' </summary>
        Public Sub GenerateFromLeader(ByRef g As System.Drawing.Graphics, ByVal x1 As Double, ByVal y1 As Double, _
                                      ByVal MyLength As Double, ByVal THETA1 As Double, _
                                      ByVal MyTick As Double, ByVal MyOffset As Double, ByVal MyText As String, ByRef DP As DetectionPath)
            Dim X As Double
            Dim Y As Double
            Dim x2 As Double
            Dim y2 As Double
            Dim x3 As Double
            Dim y3 As Double

            Dim xa As Double
            Dim ya As Double
            Dim xa2 As Double
            Dim ya2 As Double

            Dim P1 As Point
            Dim P2 As Point
            Dim P3 As Point
            Dim P4 As Point
            Dim Pa2 As Point
            Dim Pa As Point


            Dim bottomX As Double
            Dim bottomY As Double

            Dim v As New PointF
            Dim v2 As New PointF
            Dim I As Integer
            Dim DX As Double
            Dim sngSize As Integer = 8
            Dim MyFont As New Font("Arial", sngSize)
            Dim YY1 As Double

            ' YY1 is half the tick width and is used both across and along the leader for the
            ' arrow-end offsets.
            YY1 = MyTick / 2

            Try
                ' Moving against THETA1 puts (X, Y) MyOffset pixels behind the given point; an
                ' offset of 0 keeps it at (x1, y1).
                X = x1 - MyOffset * Math.Cos(THETA1)
                Y = y1 - MyOffset * Math.Sin(THETA1)

                ' cos(π/2 − θ) = sin θ, so (x2, y2) and (xa, ya) lie half a tick either side of
                ' (X, Y), perpendicular to the leader.
                x2 = X + YY1 * Math.Cos(Math.PI / 2 - THETA1)
                y2 = Y - YY1 * Math.Sin(Math.PI / 2 - THETA1)
                xa = X - YY1 * Math.Cos(Math.PI / 2 - THETA1)
                ya = Y + YY1 * Math.Sin(Math.PI / 2 - THETA1)

                ' Both side points are then stepped half a tick back along the leader, giving the
                ' rear corners of the tick.
                xa2 = x2 - YY1 * Math.Cos(THETA1)
                ya2 = y2 - YY1 * Math.Sin(THETA1)

                x3 = xa - YY1 * Math.Cos(THETA1)
                y3 = ya - YY1 * Math.Sin(THETA1)

                ' The far end of the leader, where the label box is placed.
                bottomX = X - MyLength * Math.Cos(THETA1)
                bottomY = Y - MyLength * Math.Sin(THETA1)


                P2.X = CInt(X)
                P2.Y = CInt(Y)
                P1.X = CInt(x2)
                P1.Y = CInt(y2)

                Pa.X = CInt(xa)
                Pa.Y = CInt(ya)
                Pa2.X = CInt(x3)
                Pa2.Y = CInt(y3)

                P3.X = CInt(xa2)
                P3.Y = CInt(ya2)
                P4.X = CInt(bottomX)
                P4.Y = CInt(bottomY)

                Dim MyEXT As Double
                Dim TextH As Double
                Dim BR As SizeF

                ' MyEXT is half the text width plus 2 px, and TextH is the full text height.
                BR = g.MeasureString(MyText, MyFont)
                MyEXT = BR.ToPointF.X * 0.5 + 2
                TextH = BR.ToPointF.Y

                Dim ZA As Double
                Dim ZB As Double
                Dim XS As Double
                Dim YS As Double
                Dim YZ As Double

                Dim X0 As Double
                Dim Y0 As Double
                Dim IDR As Integer
                ' The slope of the leader chooses the label placement; the vertical case is
                ' handled separately below, so this division is skipped when X equals bottomX.
                If X <> bottomX Then
                    ZA = (Y - bottomY) / (X - bottomX)
                    ' A shallow leader (|slope| < 1) gets a box beside its end. Example: (X, Y) =
                    ' (100, 50) and end (60, 40) give ZA = 0.25; since X > bottomX the box goes to
                    ' the left and IDR = 1 selects the vertical box shape below.
                    If ZA < 1 And ZA > -1 Then
                        If X > bottomX Then
                            X0 = bottomX - MyTick / 2 - MyEXT
                            Y0 = bottomY - TextH / 2
                            XS = bottomX + MyEXT
                            YS = bottomY + TextH * 2
                            IDR = 1
                        Else
                            X0 = bottomX + MyTick / 2
                            Y0 = bottomY - TextH / 2
                            XS = bottomX + MyEXT
                            YS = bottomY + TextH * 2

                        End If
                    End If
                    ' A steep leader, for example ZA = 10, puts the box centred on the end point
                    ' and above it; both branches compute the same position.
                    If Math.Abs(ZA) >= 1 Then
                        If Y >= bottomY Then
                            X0 = bottomX - MyEXT / 2
                            Y0 = bottomY - YY1 - TextH
                            XS = X0 + MyEXT
                            YS = YZ + TextH * 2
                        Else
                            X0 = bottomX - MyEXT / 2
                            Y0 = bottomY - YY1 - TextH
                            XS = X0 + MyEXT
                            YS = YZ + TextH * 2
                        End If
                    End If
                End If

                ' Comparing to two decimals treats a nearly vertical leader as vertical: the box
                ' sits above the end when the leader points up from it, and below otherwise.
                If Math.Round(X, 2) = Math.Round(bottomX, 2) Then
                    If Y >= bottomY Then
                        X0 = bottomX - MyEXT / 2
                        Y0 = bottomY - YY1 - TextH
                        XS = X0 + MyEXT
                        YS = YZ + TextH * 2
                    Else
                        X0 = bottomX - MyEXT / 2
                        Y0 = bottomY + YY1
                        XS = X0 + MyEXT
                        YS = YZ + TextH * 2
                    End If
                End If
                v.X = X0
                v.Y = Y0
                v2.X = XS
                v2.Y = YS

                ' XS is reused as the full text width plus 2 px, the box width for IDR = 1.
                XS = BR.ToPointF.X + 2

                ' Points 0–2 trace the tick side, 3–8 the label box, and 9–10 return along the
                ' other tick side.
                ReDim PTS(10)

                Dim DL As Double

                DL = 2

                ' DL = 2 px pads the outline slightly outside the drawn leader.
                PTS(0).X = CInt(P2.X + (DL * Math.Cos(THETA1)))
                PTS(0).Y = CInt(P2.Y + (DL * Math.Sin(THETA1)))


                ' (−sin θ, cos θ) is the perpendicular direction, so this point sits DL outside
                ' the rear tick corner.
                PTS(1).X = CInt(Pa2.X - (DL * Math.Sin(THETA1)))
                PTS(1).Y = CInt(Pa2.Y + (DL * Math.Cos(THETA1)))

                PTS(2).X = CInt(Pa2.X + (YY1 - 2) * Math.Sin(THETA1))
                PTS(2).Y = CInt(Pa2.Y - (YY1 - 2) * Math.Cos(THETA1))

                ' IDR is 1 only for a shallow leader whose end is left of its start; every other
                ' case uses the horizontal box shape of case 0.
                Select Case IDR
                    ' Box drawn upward from the end point's level: starts 5 px left of X0, rises
                    ' TextH + DL, spans twice MyEXT, then drops back beside the end.
                    Case 0
                        PTS(3).X = CInt(P4.X - (DL * Math.Sin(THETA1)))
                        PTS(3).Y = P4.Y
                        PTS(4).X = CInt(X0 - 5)
                        PTS(4).Y = PTS(3).Y
                        PTS(5).X = PTS(4).X
                        PTS(5).Y = CInt(PTS(4).Y - TextH - DL)
                        PTS(6).X = CInt(PTS(5).X + (2 * MyEXT))
                        PTS(6).Y = PTS(5).Y
                        PTS(7).X = PTS(6).X
                        PTS(7).Y = PTS(3).Y
                        PTS(8).X = CInt(P4.X + (DL * Math.Sin(THETA1)))
                        PTS(8).Y = PTS(3).Y

                    ' Box hanging to the left of the end point, from Y0 + TextH up to Y0, XS wide.
                    Case 1
                        PTS(3).X = P4.X
                        PTS(3).Y = CInt(P4.Y + (DL * Math.Cos(THETA1)))
                        PTS(4).X = PTS(3).X
                        PTS(4).Y = CInt(Y0 + TextH)
                        PTS(5).X = CInt(PTS(4).X - XS)
                        PTS(5).Y = PTS(4).Y

                        PTS(6).X = PTS(5).X
                        PTS(6).Y = CInt(Y0)
                        PTS(7).X = PTS(3).X
                        PTS(7).Y = PTS(6).Y
                        PTS(8).X = PTS(3).X
                        PTS(8).Y = CInt(P4.Y - (DL * Math.Cos(THETA1)))
                End Select


                ' Point 10 is DL outside the other rear tick corner, and point 9 steps half a tick
                ' inward so the figure closes back toward point 0.
                PTS(10).X = CInt(P3.X + (DL * Math.Sin(THETA1)))
                PTS(10).Y = CInt(P3.Y - (DL * Math.Cos(THETA1)))


                PTS(9).X = CInt(PTS(10).X - (YY1 * Math.Sin(THETA1)))
                PTS(9).Y = CInt(PTS(10).Y + (YY1 * Math.Cos(THETA1)))

                ' Any exception before this point leaves GRP unchanged, because the Reset is
                ' reached only after all points are computed.
                GRP.Reset()
                GRP.AddLines(PTS)
                GRP.CloseFigure()
            Catch ex As Exception
            End Try
            ' The font is created per call and released here, whether or not the outline was
            ' built.
            MyFont.Dispose()

        End Sub

        ''' <summary>
        ''' Routes to the surface or general surcharge builder by IsSurface. Exceptions from either
        ''' are discarded, so GRP keeps its previous outline if one fails before resetting it.
        ''' </summary>
        Public Sub GenerateFromSurcharge(ByRef MySU As Surcharge, ByRef ST() As Stage, ByVal MyStage As Integer, ByRef MyG As GraphSetting, ByRef MyI As ProjectInformation, ByVal SCLload As Double, ByRef Xo As Integer, ByRef Yo As Integer, ByRef DP As DetectionPath)
            Try
                If MySU.IsSurface = True Then
                    GenerateFromSurfaceSurcharge(MySU, ST, MyStage, MyG, MyI, SCLload, Xo, Yo, DP)
                Else
                    GenerateFromSurchargeGeneral(MySU, ST, MyStage, MyG, MyI, SCLload, Xo, Yo, DP)
                End If
            Catch ex As Exception

            End Try
        End Sub


        ''' <summary>
        ''' Builds a band polygon for a surface surcharge for stage MyStage. The base follows the
        ''' ground surface between X(0) and X(1), and the top is the base offset by the load vector
        ''' (qX, qZ) scaled by SCLload, with the load interpolated linearly along X.
        ''' </summary>
        Public Sub GenerateFromSurfaceSurcharge(ByRef MySU As Surcharge, ByRef ST() As Stage, ByVal MyStage As Integer, ByRef MyG As GraphSetting, ByRef MyI As ProjectInformation, ByVal SCLload As Double, ByRef Xo As Integer, ByRef Yo As Integer, ByRef DP As DetectionPath)

            Dim i As Integer
            Dim N As Integer


            Dim SCLx As Double
            Dim SCLy As Double


            SCLx = MyG.ScaleX
            SCLy = MyG.ScaleY

            Dim DIRX As Integer
            Dim DIRY As Integer
            Dim MXMIN As Double
            Dim MYMAX As Double
            Dim ICNTR As Integer
            ICNTR = 0

            DIRX = 1

            MXMIN = MyG.Xmin

            DIRY = -1
            MYMAX = MyG.Ymax


            Dim XB As Integer
            Dim YB As Integer
            Dim XT As Integer
            Dim YT As Integer


            XB = CInt(Xo + ((MySU.X(0) - MXMIN) * DIRX * SCLx))
            YB = CInt(Yo + ((MySU.Z(0, 0) - MYMAX) * DIRY * SCLy))

            Dim XX As Double
            Dim YY1 As Double
            Dim DTX As Double
            Dim DTY As Double


            Dim XP() As Integer
            Dim YP() As Integer
            Dim XPtx() As Integer
            Dim YPtx() As Integer

            Dim XT1() As Double = New Double(0) {}
            Dim YT1() As Double = New Double(0) {}
            Dim XT2() As Double = New Double(0) {}
            Dim YT2() As Double = New Double(0) {}

            ' When IsSurface is False nothing is built, and GRP and DP are left as they were.
            If (MySU.IsSurface = True) Then

                ' Entry 0 is the surcharge start point with its start load; surface vertices are
                ' appended after it and the end point last.
                XT1(0) = MySU.X(0)
                YT1(0) = MySU.Z(0, MyStage)
                XT2(0) = MySU.qX(0, MyStage)
                YT2(0) = MySU.qZ(0, MyStage)

                ' The left surface is used only for a surcharge at the left with a valid wall
                ' index; every other case follows the right surface.
                If ((MySU.IsAtLeft And MySU.WallIndex >= 0)) Then
                    N = ST(MyStage).SurfaceL.GetUpperBound(0)


                    ' DTX and DTY are the load gradients per world unit of X. Example: X from 0 to
                    ' 10 with qZ from 5 to 15 gives DTX = 1. If the computation fails, the load is
                    ' treated as constant.
                    Try
                        DTX = (MySU.qZ(1, MyStage) - MySU.qZ(0, MyStage)) / (MySU.X(1) - MySU.X(0))
                    Catch ex As Exception
                        DTX = 0
                    End Try
                    Try
                        DTY = (MySU.qX(1, MyStage) - MySU.qX(0, MyStage)) / (MySU.X(1) - MySU.X(0))
                    Catch ex As Exception
                        DTY = 0
                    End Try

                    ' Visits surface vertices 0 to N − 1; the vertex at index N is not read.
                    For i = 0 To N - 1
                        XX = ST(MyStage).SurfaceL(i).X
                        YY1 = ST(MyStage).SurfaceL(i).Y

                        ' Inclusive bounds mean a surface vertex exactly at X(0) or X(1) is added
                        ' as well, repeating that end point.
                        If XX >= MySU.X(0) And XX <= MySU.X(1) Then
                            ICNTR += 1
                            ReDim Preserve XT1(ICNTR)
                            ReDim Preserve YT1(ICNTR)
                            ReDim Preserve XT2(ICNTR)
                            ReDim Preserve YT2(ICNTR)
                            XT1(ICNTR) = XX
                            YT1(ICNTR) = YY1
                            ' Interpolated load at this vertex. With the example above, XX = 4
                            ' gives qZ = 5 + 1·4 = 9.
                            YT2(ICNTR) = MySU.qZ(0, MyStage) + (DTX * (XX - MySU.X(0)))
                            XT2(ICNTR) = MySU.qX(0, MyStage) + (DTY * (XX - MySU.X(0)))

                        End If
                    Next
                Else

                    N = ST(MyStage).SurfaceR.GetUpperBound(0)

                    Try
                        DTX = (MySU.qZ(1, MyStage) - MySU.qZ(0, MyStage)) / (MySU.X(1) - MySU.X(0))
                    Catch ex As Exception
                        DTX = 0
                    End Try
                    Try
                        DTY = (MySU.qX(1, MyStage) - MySU.qX(0, MyStage)) / (MySU.X(1) - MySU.X(0))
                    Catch ex As Exception
                        DTY = 0
                    End Try

                    For i = 0 To N - 1
                        XX = ST(MyStage).SurfaceR(i).X
                        YY1 = ST(MyStage).SurfaceR(i).Y


                        If XX >= MySU.X(0) And XX <= MySU.X(1) Then
                            ICNTR += 1
                            ReDim Preserve XT1(ICNTR)
                            ReDim Preserve YT1(ICNTR)
                            ReDim Preserve XT2(ICNTR)
                            ReDim Preserve YT2(ICNTR)
                            XT1(ICNTR) = XX
                            YT1(ICNTR) = YY1

                            YT2(ICNTR) = MySU.qZ(0, MyStage) + (DTX * (XX - MySU.X(0)))
                            XT2(ICNTR) = MySU.qX(0, MyStage) + (DTY * (XX - MySU.X(0)))

                        End If

                    Next
                End If


                ' The end point is always appended last, so even with no surface vertices in range
                ' the band has two base points.
                ICNTR += 1

                ReDim Preserve XT1(ICNTR)
                ReDim Preserve YT1(ICNTR)
                ReDim Preserve XT2(ICNTR)
                ReDim Preserve YT2(ICNTR)

                XT1(ICNTR) = MySU.X(1)
                YT1(ICNTR) = MySU.Z(1, MyStage)

                YT2(ICNTR) = MySU.qZ(1, MyStage)
                XT2(ICNTR) = MySU.qX(1, MyStage)

                ReDim XP(ICNTR)
                ReDim YP(ICNTR)
                ReDim XPtx(ICNTR)
                ReDim YPtx(ICNTR)


                For i = 0 To ICNTR
                    XP(i) = CInt(Xo + ((XT1(i) - MXMIN) * SCLx))
                    YP(i) = CInt(Yo + ((MYMAX - YT1(i)) * SCLy))

                    ' The load is subtracted in pixels, so a positive qZ draws the top upward and
                    ' a positive qX moves it left.
                    XPtx(i) = CInt(XP(i) - (XT2(i) * SCLload))
                    YPtx(i) = CInt(YP(i) - (YT2(i) * SCLload))

                    ' A zero load would give a zero-height band, so the top is lifted 2 px to keep
                    ' an area that can be hit.
                    If (XPtx(i) = XP(i) And YPtx(i) = YP(i)) Then
                        YPtx(i) = CInt(YP(i) - 2)
                    End If
                Next

                ' PTS holds 2·(ICNTR + 1) points: the base points forward, then the top points in
                ' reverse, so the outline goes out along the ground and back along the load line.
                ReDim PTS((ICNTR * 2) + 1)
                For i = 0 To ICNTR
                    PTS(i).X = XP(i)
                    PTS(i).Y = YP(i)
                Next

                ' Top point i goes to index 2·ICNTR + 1 − i. With ICNTR = 2, tops 2, 1 and 0 land
                ' at indices 3, 4 and 5.
                For i = ICNTR To 0 Step -1

                    PTS((ICNTR + ICNTR + 1) - i).X = XPtx(i)
                    PTS((ICNTR + ICNTR + 1) - i).Y = YPtx(i)
                Next
                GRP.Reset()

                GRP.AddLines(PTS)
                GRP.CloseFigure()

                ' The handle is the first base point in pixels; the anchor is the same point in
                ' world units.
                DP.Handle.X = XP(0)
                DP.Handle.Y = YP(0)
                DP.ActualX = MySU.X(0)
                DP.ActualY = MySU.Z(0, MyStage)
            End If


        End Sub


        ''' <summary>
        ''' Builds a four-point band for a surcharge given only by its two end points: base 0, base
        ''' 1, top 1, top 0. Tops are offset by the scaled load as in the surface case. DP's handle
        ''' and anchor are not updated here.
        ''' </summary>
        Public Sub GenerateFromSurchargeGeneral(ByRef MySU As Surcharge, ByRef ST() As Stage, ByVal MyStage As Integer, ByRef MyG As GraphSetting, ByRef MyI As ProjectInformation, ByVal SCLload As Double, ByRef Xo As Integer, ByRef Yo As Integer, ByRef DP As DetectionPath)

            Dim i As Integer
            Dim N As Integer


            Dim SCLx As Double
            Dim SCLy As Double


            SCLx = MyG.ScaleX
            SCLy = MyG.ScaleY

            Dim DIRX As Integer
            Dim DIRY As Integer
            Dim MXMIN As Double
            Dim MYMAX As Double

            Dim ICNTR As Integer

            ICNTR = 0

            DIRX = 1

            MXMIN = MyG.Xmin

            DIRY = -1
            MYMAX = MyG.Ymax

            Dim XB As Integer
            Dim YB As Integer
            Dim XT As Integer
            Dim YT As Integer


            XB = CInt(Xo + ((MySU.X(0) - MXMIN) * DIRX * SCLx))
            YB = CInt(Yo + ((MySU.Z(0, 0) - MYMAX) * DIRY * SCLy))

            Dim DX1 As Double
            Dim DZ1 As Double
            Dim DX2 As Double
            Dim DZ2 As Double

            If MySU.IsActive(MyStage) = False Then
            End If

            Dim XP() As Integer
            Dim YP() As Integer
            Dim XPtx() As Integer
            Dim YPtx() As Integer

            Dim XT1() As Double
            Dim YT1() As Double
            Dim XT2() As Double
            Dim YT2() As Double

            ' Arrays sized for two points; if the condition below is False their entries stay 0,
            ' and the band is built from world point (0, 0).
            ReDim XT1(1)
            ReDim YT1(1)
            ReDim XT2(1)
            ReDim YT2(1)

            ' Reached from GenerateFromSurcharge only when IsSurface is False, so that call always
            ' fills both end points.
            If MySU.IsOnWall = True Or MySU.IsSurface = False Then

                XT1(0) = MySU.X(0)
                YT1(0) = MySU.Z(0, MyStage)
                XT2(0) = MySU.qX(0, MyStage)
                YT2(0) = MySU.qZ(0, MyStage)

                N = ST(MyStage).SurfaceL.GetUpperBound(0)
                XT1(1) = MySU.X(1)
                YT1(1) = MySU.Z(1, MyStage)

                YT2(1) = MySU.qZ(1, MyStage)
                XT2(1) = MySU.qX(1, MyStage)

            End If

            ' ICNTR is fixed at 1 because only the two end points take part.
            ICNTR = 1


            ReDim XP(ICNTR)
            ReDim YP(ICNTR)
            ReDim XPtx(ICNTR)
            ReDim YPtx(ICNTR)


            ' Same pixel mapping and 2 px minimum height as the surface builder.
            For i = 0 To ICNTR
                XP(i) = CInt(Xo + ((XT1(i) - MXMIN) * SCLx))
                YP(i) = CInt(Yo + ((MYMAX - YT1(i)) * SCLy))

                XPtx(i) = CInt(XP(i) - (XT2(i) * SCLload))
                YPtx(i) = CInt(YP(i) - (YT2(i) * SCLload))

                If (XPtx(i) = XP(i) And YPtx(i) = YP(i)) Then
                    YPtx(i) = CInt(YP(i) - 2)
                End If
            Next

            ' Four points: bases at 0–1, tops at 3 and 2, traced in reverse so the figure does not
            ' cross itself.
            ReDim PTS((ICNTR * 2) + 1)
            For i = 0 To ICNTR
                PTS(i).X = XP(i)
                PTS(i).Y = YP(i)
            Next

            For i = ICNTR To 0 Step -1

                PTS((ICNTR + ICNTR + 1) - i).X = XPtx(i)
                PTS((ICNTR + ICNTR + 1) - i).Y = YPtx(i)
            Next
            ' The new band replaces any earlier outline in GRP.
            GRP.Reset()

            GRP.AddLines(PTS)
            GRP.CloseFigure()


        End Sub

        ''' <summary>
        ''' Builds the outline for a line load at (X, Z) in stage MyStage by treating the load as a
        ''' leader. Its length is the load magnitude times SCLLOAD, its direction is the angle of
        ''' (Px, Pz), and its label is the magnitude text. The outline is then built by
        ''' GenerateFromLeader.
        ''' </summary>
        Public Sub GenerateFromLineLoad(ByRef g As System.Drawing.Graphics, ByVal MyL As LineLoad, ByVal MyStage As Integer, ByRef MyG As GraphSetting, ByRef MyI As ProjectInformation, ByVal SCLLOAD As Double, ByRef Xo As Integer, ByRef Yo As Integer, ByRef DP As DetectionPath)
            Dim RR As Integer
            Dim SHAFTANGLEDisplay As Double
            Dim SCLy As Double
            Dim SCLx As Double
            Dim X11 As Integer
            Dim Y11 As Integer
            Dim SCL4 As Double
            Dim I As Integer
            Dim J As Integer
            Dim MyPEN As New Pen(Color.DimGray)
            Dim MyBRUSH As New SolidBrush(Color.Red)
            Dim MyText As String
            Dim SNGLOADSC As Integer


            SCL4 = SCLLOAD


            RR = 8


            SCLx = MyG.ScaleX
            SCLy = MyG.ScaleY
            Dim MyAngle As Double

            SNGLOADSC = 0
            MyPEN.Width = 1
            ' Base point of the load in pixels; it becomes both the leader start and the handle.
            X11 = CInt(Xo + ((MyL.X - MyG.Xmin) * SCLx))
            Y11 = CInt(Yo + ((MyG.Ymax - MyL.Z(MyStage)) * SCLy))

            MyPEN.Color = Color.Red

            Dim TotalLength As Double
            Dim YY As Double
            Dim XX As Double


            ' If the angle lookup throws, MyAngle keeps its default of 0.
            Try
                MyAngle = FindAnglefromX(MyL.Px(MyStage), MyL.Pz(MyStage), 0, 0)
            Catch ex As Exception

            End Try

            ' Magnitude rounded to three decimals. Example: Px = 3 and Pz = 4 give 5, a leader of
            ' 5·SCLLOAD pixels labelled "5".
            TotalLength = Math.Round(Math.Pow(Math.Pow(MyL.Px(MyStage), 2) + Math.Pow(MyL.Pz(MyStage), 2), 0.5), 3)

            DP.ActualX = MyL.X
            DP.ActualY = MyL.Z(MyStage)

            DP.Handle.X = X11
            DP.Handle.Y = Y11

            ' Tick width 8 and offset 0, so the leader starts exactly at the load point.
            GenerateFromLeader(g, X11, Y11, TotalLength * SCL4, MyAngle, RR, 0, CStr(TotalLength), DP)
            MyPEN.Dispose()
            MyBRUSH.Dispose()

        End Sub

        ''' <summary>
        ''' Builds a diamond outline around a plotted data point, extended with a text box when X or
        ''' Y values are shown. Unlike the other methods, it honours the graph's reverse and log-X
        ''' settings and measures Y from Ymin.
        ''' </summary>
        Public Sub GenerateFromPoint(ByRef g As Graphics, ByRef MyD As DataSeriesSettings, ByRef MyG As GraphSetting, ByRef Xval As Double, ByRef Yval As Double, ByRef Xo As Integer, ByRef Yo As Integer, ByRef DP As DetectionPath)


            Dim SCLx As Double
            Dim SCLy As Double


            SCLx = MyG.ScaleX
            SCLy = MyG.ScaleY
            Dim H As Integer
            Dim V As Integer

            Dim X As Integer
            Dim Y As Integer
            Dim X2 As Integer
            Dim Y2 As Integer

            Dim MyPEN As Pen

            Dim XMIN As Double
            Dim YMIN As Double
            Dim DIRY As Integer
            Dim DIRX As Integer
            Dim MyText As String

            Dim MyFont As New Font("Microsoft Sans Serif", 8, FontStyle.Regular)

            Dim LogMin As Double
            Dim b As New SolidBrush(Color.Black)

            ' LogMin is log10 of Xmin only when Xmin is at least 10; otherwise it stays 0 for the
            ' log mapping. Example: Xmin = 10 gives 1, so Xval = 100 maps to Xo + (2 − 1)·ScaleX.
            If MyG.Xmin >= 10 Then
                LogMin = Math.Log(MyG.Xmin, 10)
            End If

            Dim SHOWTEXT As Boolean

            SHOWTEXT = False
            X = MyD.MarkSize + 5
            Y = X

            Try
                ' A reversed axis measures from the maximum and flips the sign, so values still
                ' increase away from the chosen edge.
                If MyG.ReverseX = False Then
                    DIRX = 1
                    XMIN = MyG.Xmin
                Else
                    DIRX = -1
                    XMIN = MyG.Xmax
                End If

                If MyG.ReverseY = False Then
                    DIRY = 1
                    YMIN = MyG.Ymin
                Else
                    DIRY = -1
                    YMIN = MyG.Ymax
                End If

                MyPEN = MyD.MyPen


                X = CInt(Xo + ((Xval - XMIN) * DIRX * (SCLx)))
                If MyG.LogScaleX = True Then
                    X = CInt(Xo + ((Math.Log(Xval, 10) - LogMin) * DIRX * (SCLx)))

                End If

                ' Y uses Ymin with DIRY = 1 on a normal axis, so here screen Y grows with the
                ' value.
                Y = CInt(Yo + ((Yval - YMIN) * DIRY * (SCLy)))


                DP.ActualX = Xval
                DP.ActualY = Yval

                If MyD.ShowXvalues = True Or MyD.ShowYvalues = True Then SHOWTEXT = True

                If MyD.MarkStyle = 0 Then
                    X2 = X + 1
                    Y2 = Y + 1
                End If

                ' Label text: "(x,y)" when both values are shown, otherwise the single shown
                ' value, each rounded to two places.
                If MyD.ShowXvalues = True And MyD.ShowYvalues = True Then
                    MyText = "(" & Math.Round(Xval, 2) & "," & Math.Round(Yval, 2) & ")"
                Else
                    If MyD.ShowXvalues = False And MyD.ShowYvalues = True Then
                        MyText = Math.Round(Yval, 2)
                    Else
                        If MyD.ShowXvalues = True And MyD.ShowYvalues = False Then
                            MyText = Math.Round(Xval, 2).ToString
                        End If
                    End If
                End If

                DP.Handle.X = X
                DP.Handle.Y = Y

                ReDim PTS(3)
                ' LogMin is reused as the diamond half-size: MarkSize/2 + 1, never below 2.
                ' MarkSize 6 gives 4, and MarkSize 0 gives 2.
                LogMin = Math.Max((MyD.MarkSize / 2) + 1, 2)
                ' Diamond vertices in order: top, right, bottom, left.
                PTS(0).X = X
                PTS(1).X = CInt(X + LogMin)
                PTS(2).X = X
                PTS(3).X = CInt(X - LogMin)
                PTS(0).Y = CInt(Y - LogMin)
                PTS(1).Y = Y
                PTS(2).Y = CInt(Y + LogMin)
                PTS(3).Y = Y

                ' The label box starts at the top vertex, steps 20 px left, rises to Y − 15, spans
                ' the measured text width, and comes back down to the top vertex's level. With Y =
                ' 100 and half-size 4, its base is at 96 and its top at 85.
                If SHOWTEXT = True Then
                    ReDim Preserve PTS(8)

                    PTS(4).X = PTS(0).X
                    PTS(4).Y = PTS(0).Y

                    PTS(5).X = X - 20
                    PTS(5).Y = PTS(4).Y


                    Dim BSZ As SizeF

                    BSZ = g.MeasureString(MyText, MyFont)

                    PTS(6).X = PTS(5).X
                    PTS(6).Y = Y - 15

                    PTS(7).X = PTS(6).X + BSZ.ToPointF.X
                    PTS(7).Y = PTS(6).Y

                    PTS(8).X = PTS(7).X
                    PTS(8).Y = PTS(4).Y
                End If

                ' An exception anywhere above skips this step, leaving GRP unchanged; the font and
                ' brush are still released afterward.
                GRP.Reset()

                GRP.AddLines(PTS)
                GRP.CloseFigure()


            Catch ex As Exception
            End Try
            MyFont.Dispose()
            b.Dispose()

        End Sub

    End Class


End Module
