' Builds the clickable outlines used to pick graph items with the mouse: line segments, borings,
' groundwater levels, footings, prescribed loads and moments. Each generator converts model
' coordinates to pixels from the graph scales and a screen origin, fills a point array and loads
' it into a path. It also records the item's model anchor (ActualX/ActualY) and a screen Handle on
' the DetectionPath passed in. Most generators write the PTS array and GRP path of the current
' instance and reset GRP first, so each call replaces the earlier outline. The load and moment
' generators write DP.PTS and DP.GRP instead. GenerateFromGroundWaterTable needs
' GenerateFromWaterMark to fill part of PTS after PTS is sized and before the path is built.
Option Strict Off
Option Explicit On

Imports NORNETO.MOD_PARATIE

Partial Module MOD_NewDrawingFunctions

    Partial Class DetectionPath

        ''' <summary>
        ''' Outlines the segment (Xval1,Yval1)–(Xval2,Yval2) as a two-pixel band widened by
        ''' Offset_Path and stores it in this instance's PTS and GRP. The anchor and handle go to DP
        ''' and sit at the first end. Both Try blocks discard exceptions, so a failure leaves the
        ''' path in whatever state it had reached.
        ''' </summary>
        Public Sub GenerateFromLine(ByRef g As Graphics, ByRef MyD As DataSeriesSettings, ByRef MyG As GraphSetting, ByRef Xval1 As Double, _
                                    ByRef Yval1 As Double, ByRef Xval2 As Double, ByRef Yval2 As Double, ByRef Xo As Integer, ByRef Yo As Integer, _
                                    ByRef DP As DetectionPath)
            '
            Dim i As Integer, j As Integer

            Dim p As Double = MyG.ScaleX, q As Double = MyG.ScaleY
            '
            Dim I1 As Integer, I2 As Integer, J1 As Integer, J2 As Integer
            Dim iSTART As Double
            Dim jSTART As Double

            Dim tempstring As String
            Dim MyLStart As Double
            ' MyLStart keeps its default 0 when Xmin < 10, so log positions are then measured from
            ' log10 of 1. Example: Xmin = 100 gives MyLStart = 2, and Xval1 = 1000 lands one
            ' decade, i.e. p pixels, past Xo.
            If MyG.Xmin >= 10.0# Then
                MyLStart = Math.Log(MyG.Xmin, 10)
            End If
            Try

                ' A reversed axis is measured from its maximum with the sign flipped, so larger
                ' values move toward Xo. Example: Xmax = 10, Xval1 = 2, p = 5, Xo = 50 gives I1 =
                ' 50 + (2 − 10)·(−1)·5 = 90.
                If MyG.ReverseX = False Then
                    i = 1
                    iSTART = MyG.Xmin
                Else
                    i = -1
                    iSTART = MyG.Xmax
                End If
                ' The same rule applies vertically: unreversed Y grows with the pixel row from
                ' Ymin, and reversed Y is measured back from Ymax.
                If MyG.ReverseY = False Then
                    j = 1
                    jSTART = MyG.Ymin
                Else
                    j = -1
                    jSTART = MyG.Ymax
                End If

                ' The linear position is computed first and replaced when the axis is logarithmic.
                ' The log branch keeps the sign i but always subtracts the Xmin-based MyLStart.
                I1 = CInt(Xo + ((Xval1 - iSTART) * i) * p)
                If MyG.LogScaleX Then
                    I1 = CInt(Xo + ((Math.Log(Xval1, 10) - MyLStart) * i) * p)
                End If
                J1 = CInt(Yo + ((Yval1 - jSTART) * j) * q)

                ' The second end is placed like the first, by its offset from the axis start, added
                ' to Xo. On a log axis that offset is log10(Xval2) − MyLStart.
                I2 = CInt(Xo + (((Xval2 - iSTART) * i) * p))
                If MyG.LogScaleX Then
                    I2 = CInt(Xo + ((Math.Log(Xval2, 10) - MyLStart) * i) * p)
                End If
                J2 = CInt(Yo + ((Yval2 - jSTART) * j) * q)
                DP.ActualX = Xval1
                DP.ActualY = Yval1
                ' When the second end falls left of the first, both ends shift right by |I2|, so
                ' the span is kept. Example: I1 = 40, I2 = 10 become 50 and 20.
                If I2 < I1 Then
                    I1 += Math.Abs(I2)
                    I2 += Math.Abs(I2)
                End If
                ' Vertically both ends shift by |J2| plus 5 pixels, again keeping the difference
                ' J1 − J2.
                If J2 < J1 Then
                    J1 += Math.Abs(J2) + 5
                    J2 += Math.Abs(J2) + 5
                End If


                ' The handle is taken after the shifts above, so it follows the adjusted first
                ' end.
                DP.Handle.X = I1
                DP.Handle.Y = J1


                ' Four corners trace one pixel below the segment from I1 to I2, then one pixel
                ' above it back to I1.
                Dim xx(0 To 3) As Double, YY(0 To 3) As Double
                xx(0) = I1
                xx(1) = I2
                xx(2) = I2
                xx(3) = I1
                YY(0) = J1 + 1
                YY(1) = J2 + 1
                YY(2) = J2 - 1
                YY(3) = J1 - 1

                Try
                    Dim W As Double = 1.0#
                    ' The same arrays go in as input and output with width 1. The loop then rounds
                    ' them into PTS, reusing i, which no longer holds the axis sign.
                    Mod_Math.Offset_Path(xx, YY, xx, YY, W, True)
                    ReDim PTS(0 To 3)
                    For i = 0 To 3
                        PTS(i).X = CInt(xx(i))
                        PTS(i).Y = CInt(YY(i))
                    Next
                    ' Reset clears any earlier outline so the path holds only this segment.
                    GRP.Reset()
                    GRP.AddLines(PTS)
                Catch ex As Exception
                End Try


            Catch ex As Exception

            End Try
        End Sub

    End Class


    Partial Public Class DetectionPath
        'Multi Function CLASS: This NEW Class defines a "clickable" path for Manipulating graph items with the mouse...
        Public Sub GenerateFromBoringSection(ByRef g As Graphics, ByVal MyB As Boring, ByVal MyG As GraphSetting, ByVal MyN As Integer, _
                                             ByRef DS As DesignSection, ByRef Xo As Integer, ByRef Yo As Integer, ByRef DP As DetectionPath, _
                                             ByRef MyFont As Font, ByRef MyFontC As Font, ByVal ShowOnSideB As Boolean, ByRef PlaceAtRightIfApplicableB As Boolean)

            ' With ShowOnSideB False the outline is a column w = 10 pixels wide from the boring
            ' top EL(1) down to Ymin, capped by a label box above it. Otherwise it is a rectangle
            ' at the wall's ground surface, wide enough for the widest layer text. Rows are
            ' measured as Ymax minus elevation.
            Dim p As Double = MyG.ScaleX, q As Double = MyG.ScaleY
            Dim w As Integer = 10
            Dim tempmax As Double = Math.Max(MyB.Z, MyB.EL(1))


            If ShowOnSideB = False Then
                Dim XBOR As Integer, YBOR As Integer, YBORBOTTOM As Integer
                Dim sz As SizeF
                ' XBOR centres the column on MyB.X. Example: Xo = 40, X − Xmin = 3, p = 20 gives
                ' XBOR = 40 + 60 − 5 = 95, a column from 95 to 105 with the handle at 100.
                YBOR = CInt(Yo + ((MyG.Ymax - MyB.EL(1)) * q))
                YBORBOTTOM = CInt(Yo + ((MyG.Ymax - MyG.Ymin) * q))
                XBOR = CInt(Xo + ((MyB.X - MyG.Xmin) * p) - (w / 2))
                Dim W1 As Integer
                ' The X of the measured size converted to a point is the text width, so W1 is the
                ' name's width in pixels.
                W1 = CInt(g.MeasureString(MyB.Name, MyFont).ToPointF.X)
                sz = g.MeasureString(MyB.Name, MyFont)
                Dim TOPTEXT As Integer
                TOPTEXT = CInt(Yo + ((MyG.Ymax - MyB.EL(1)) * q)) '



                DP.ActualX = MyB.X
                DP.ActualY = MyB.EL(1)

                ' Eight points in order: column top-left, bottom-left, bottom-right, top-right,
                ' then label right at the top, label right raised, label left raised and label
                ' left at the top.
                ReDim PTS(7) '
                PTS(0).X = XBOR '
                PTS(1).X = PTS(0).X '
                PTS(2).X = XBOR + w
                PTS(3).X = PTS(2).X


                ' The label spans XBOR − W1/2 to XBOR + W1/2 + w, so it is centred on the column
                ' centre. Example: W1 = 40 gives 75 to 125 around 100.
                PTS(6).X = CInt(PTS(0).X - (W1 / 2))
                PTS(4).X = CInt(PTS(0).X + (W1 / 2) + (w))
                PTS(5).X = PTS(4).X


                PTS(7).X = PTS(6).X

                PTS(0).Y = YBOR 'TOP
                PTS(7).Y = PTS(0).Y
                ' TOPTEXT equals YBOR, so the label box rises 15 pixels above the boring top.
                PTS(6).Y = TOPTEXT - 15 '
                PTS(5).Y = PTS(6).Y
                PTS(4).Y = PTS(0).Y '
                PTS(3).Y = PTS(0).Y '

                DP.Handle.X = CInt(XBOR + (w / 2))
                DP.Handle.Y = YBOR
                ' Math.Max keeps the bottom from rising above the top. When EL(1) is below Ymin,
                ' both rows equal YBOR and the column has zero height.
                PTS(1).Y = CInt((Yo + ((MyG.Ymax - MyG.Ymin) * q)))
                PTS(1).Y = Math.Max(PTS(1).Y, PTS(0).Y)
                PTS(2).Y = PTS(1).Y

            Else
                Dim i As Integer, j As Integer
                Dim NL As Integer = MyB.Nlayers
                Dim iUSCS As Integer

                Dim c1 As Double, Fr1 As Double, tString1 As String

                ' The arrays are indexed by layer from 1 to NL; entry 0 is not filled.
                Dim LString(0 To NL) As String
                Dim LayerGTString(0 To NL) As String
                Dim LayerCstring(0 To NL) As String
                Dim C(0 To NL) As Double
                Dim Fr(0 To NL) As Double


                Dim XBOR As Integer, YBOR As Integer, YBORBOTTOM As Integer
                YBOR = CInt(Yo + ((MyG.Ymax - MyB.EL(1)) * q))
                YBORBOTTOM = CInt(Math.Abs(MyG.Ymax - MyG.Ymin) * q + Yo)
                ' The panel's left edge is the first point of stage 0's left surface and is not
                ' centred like the column branch.
                XBOR = CInt(Xo + ((DS.Stages(0).SurfaceL(0).X - MyG.Xmin) * p))
                '
                For i = 1 To NL
                    ' Defaults for any layer: c is rounded to an integer, Fr to two decimals and
                    ' the label is "c= ". Clay layers may override these below.
                    c1 = Math.Round(Soils(MyB.Layers(i)).c)
                    Fr1 = Math.Round(Soils(MyB.Layers(i)).FR, 2)
                    tString1 = "c= "
                    If Soils(MyB.Layers(i)).IsClay Then
                        '20.0.1.14
                        Select Case DS.Stages(MyN).UndrainedAnalysis
                            Case 0 'DRAINED
                                tString1 = "c'= "
                                c1 = Soils(MyB.Layers(i)).c
                                Fr1 = Soils(MyB.Layers(i)).FR
                            Case 1 'UNDRAINED
                                tString1 = "Su="
                                c1 = Soils(MyB.Layers(i)).Su
                                Fr1 = 0
                            Case 2 'UNDRAINED/DRAINED
                                tString1 = "c'= "
                                If Soils(MyB.Layers(i)).IsUndrained Then
                                    tString1 = "Su"
                                    c1 = Soils(MyB.Layers(i)).Su
                                    Fr1 = 0
                                End If
                        End Select
                    End If
                    LayerGTString(i) = "gt= " & CStr(Math.Round(Soils(MyB.Layers(i)).gt, 3)) & " " & DS.ProjectInfo.UnitDS
                    ' The cohesion line exists only when c1 > 0, and its width counts only then.
                    ' Likewise the friction width counts only when Fr1 > 0, so Su layers, where
                    ' Fr1 = 0, never widen the panel through their friction text.
                    If c1 > 0 Then
                        LayerCstring(i) = tString1 & CStr(Math.Round(c1, 1)) & " " & DS.ProjectInfo.UnitC
                    End If
                    LString(i) = "Fr= " & CStr(Math.Round(Fr1, 3)) & " deg"

                    ' w grows to the widest layer name, unit weight, cohesion or friction text,
                    ' and starts from 10.
                    w = CInt(Math.Max(w, g.MeasureString(MyB.LayerName(i), MyFont).Width))
                    w = CInt(Math.Max(w, g.MeasureString(LayerGTString(i), MyFontC).Width))
                    C(i) = c1
                    Fr(i) = Fr1
                    If c1 > 0 Then
                        w = CInt(Math.Max(w, g.MeasureString(LayerCstring(i), MyFontC).Width))
                    End If
                    If Fr1 > 0 Then
                        w = CInt(Math.Max(w, g.MeasureString(LString(i), MyFontC).Width))
                    End If
                Next

                ' Twenty pixels of padding are added. PlaceAtRightIfApplicableB moves the panel
                ' left by its full width so its right edge meets the surface point. Example: w =
                ' 80 becomes 100, and XBOR 300 spans 200 to 300.
                w += 20
                If PlaceAtRightIfApplicableB Then XBOR -= w
                If DS.UseRightWall = False Then
                    If DS.Stages(MyN).SurfaceL(DS.Stages(MyN).SurfaceL.GetUpperBound(0)).Y < DS.Stages(MyN).SurfaceR(0).Y Then
                    End If
                End If
                ' The rectangle runs top-left, bottom-left, bottom-right, top-right, with the
                ' bottom clamped by Math.Max as in the column branch.
                ReDim PTS(3)
                PTS(0).X = XBOR
                PTS(1).X = PTS(0).X
                PTS(2).X = XBOR + w
                PTS(3).X = PTS(2).X

                PTS(0).Y = YBOR
                PTS(1).Y = Math.Max(PTS(0).Y, YBORBOTTOM)
                PTS(2).Y = PTS(1).Y
                PTS(3).Y = PTS(0).Y


            End If

            ' CloseFigure joins the last point back to the first, so both shapes become closed
            ' outlines.
            GRP.Reset()
            GRP.AddLines(PTS)
            GRP.CloseFigure()
        End Sub

    End Class

    Partial Public Class DetectionPath
        ''' <summary>
        ''' Outlines a water level as an 11-point band with a drop marker at midspan. The left side
        ''' uses Z(MyStage) from the left limit to the wall face. The right side uses Zexc(MyStage)
        ''' from the wall's back face at X + W to Xmax, the second wall or XcR1.
        ''' GenerateFromWaterMark fills points 1–4 and 7–9; this method fills 0, 5, 6 and 10.
        ''' </summary>
        Public Sub GenerateFromGroundWaterTable(ByRef g As Graphics, ByVal MyWT As GroundWater, ByVal MyST As Stage, ByVal MyStage As Integer, _
                                                ByRef MyG As GraphSetting, ByRef MyI As ProjectInformation, ByRef myWL As Wall, _
                                                ByRef UseCustomXLIMs As Boolean, ByRef XcL1 As Double, ByRef XcR1 As Double, _
                                                ByRef Xo As Integer, ByRef Yo As Integer, _
                                                ByRef DP As DetectionPath, ByRef DrawRightSide As Boolean, ByRef Windex As Integer, ByRef DS As DesignSection)

            Dim X1 As Integer, X2 As Integer, Y1 As Integer, Y2 As Integer
            Dim hwSize As Integer = 8
            Dim wSize As Integer, hSize As Integer
            wSize = 20
            hSize = 8
            Dim MyPen As New Pen(Color.DimGray)
            Dim MySB As New SolidBrush(Color.LightBlue)
            Dim p As Double = MyG.ScaleX, q As Double = MyG.ScaleY
            Dim iSIGN As Integer, jSIGN As Integer
            Dim iSTART As Double, jSTART As Double
            Dim nPoints As Integer = 0
            iSIGN = 1
            iSTART = MyG.Xmin
            jSIGN = -1
            jSTART = MyG.Ymax
            MyPen.Width = 1
            MyPen.Color = Color.Blue
            ' PTS must have 11 entries before GenerateFromWaterMark writes into it.
            ReDim PTS(10)

            If DrawRightSide = False Then
                ' MyG.Xmin − iSTART is zero, so without custom limits X1 is simply Xo.
                X1 = CInt(Xo + (MyG.Xmin - iSTART) * iSIGN * p)
                X2 = CInt(Xo + (myWL.X - MyG.Xmin) * iSIGN * p)
                DP.ActualX = MyG.Xmin
                If UseCustomXLIMs Then
                    X1 = CInt(Xo + (XcL1 - iSTART) * iSIGN * p)
                    X2 = CInt(Xo + (myWL.X - iSTART) * iSIGN * p)
                    DP.ActualX = XcL1
                End If
                Y1 = CInt(Yo + (MyG.Ymax - MyWT.Z(MyStage)) * q)
                Y2 = Y1
                DP.ActualY = MyWT.Z(MyStage)
                ' A level above Top or below Bottom skips the band, so every point keeps its
                ' default value from the ReDim. On the left side the handle is still set; on the
                ' right side it is set only inside the range.
                If MyWT.Z(MyStage) > MyI.Top Or MyWT.Z(MyStage) < MyI.Bottom Then
                Else
                    ' The marker sits at the band's midpoint. Point order: left above, marker top
                    ' (1–4), right above, right below, marker bottom (7–9), left below.
                    GenerateFromWaterMark(g, CInt((X1 + X2) / 2), CInt((Y1 + Y2) / 2))
                    PTS(0).X = X1
                    PTS(0).Y = Y1 - 1
                    PTS(5).Y = Y1 - 1
                    PTS(5).X = X2
                    PTS(6).X = X2
                    PTS(6).Y = Y1 + 1
                    PTS(10).X = X1
                    PTS(10).Y = Y1 + 1
                End If
                DP.Handle.X = X1
                DP.Handle.Y = Y1
            Else
                X1 = CInt(Xo + (myWL.X + myWL.W - MyG.Xmin) * p)
                Y1 = CInt(Yo + (MyG.Ymax - MyWT.Zexc(MyStage)) * q)
                ' X2 reaches Xmax when there is no right wall or when drawing for wall index 1.
                ' When drawing for wall 0 with a right wall, X2 stops at the second wall's X.
                If DS.UseRightWall = False Or Windex = 1 Then
                    X2 = CInt(Xo + (MyG.Xmax - MyG.Xmin) * iSIGN * p)
                ElseIf Windex = 0 And DS.UseRightWall Then
                    X2 = CInt(Xo + (DS.MyWall(1).X - MyG.Xmin) * iSIGN * p)
                End If
                DP.ActualX = myWL.X + myWL.W
                If UseCustomXLIMs Then
                    ' Custom limits replace both ends, and the anchor moves to XcR1.
                    X1 = CInt(Xo + (XcL1 - iSTART) * iSIGN * p)
                    X2 = CInt(Xo + (XcR1 - iSTART) * iSIGN * p)
                    DP.ActualX = XcR1
                End If
                Y1 = CInt(Yo + (MyG.Ymax - MyWT.Zexc(MyStage)) * q)
                Y2 = Y1
                DP.ActualY = MyWT.Zexc(MyStage)
                If MyWT.Zexc(MyStage) > MyI.Top Or MyWT.Zexc(MyStage) < MyI.Bottom Then
                Else
                    GenerateFromWaterMark(g, CInt((X1 + X2) / 2), CInt((Y1 + Y2) / 2))
                    PTS(0).X = X1
                    PTS(0).Y = Y1 - 1
                    PTS(5).Y = Y1 - 1
                    PTS(5).X = X2
                    PTS(6).X = X2
                    PTS(6).Y = Y1 + 1
                    PTS(10).X = X1
                    PTS(10).Y = Y1 + 1
                    DP.Handle.X = X1
                    DP.Handle.Y = Y1
                End If
            End If

            ' Building the path last means the marker points written into PTS by
            ' GenerateFromWaterMark are included.
            GRP.Reset()
            GRP.AddLines(PTS)
            GRP.CloseFigure()
            MyPen.Dispose()
            MySB.Dispose()
        End Sub




        ''' <summary>
        ''' Draws nothing; it only fills PTS slots 1–4 and 7–9 around (MyX, MyY), so PTS must
        ''' already hold at least ten points. Example MyX = 100, MyY = 200: 1(99,199), 2(90,186),
        ''' 3(110,186), 4(101,199), 7(114,201), 8(100,207), 9(86,201).
        ''' </summary>
        Public Sub GenerateFromWaterMark(ByRef g As Graphics, ByVal MyX As Integer, ByVal MyY As Integer)
            '
            Dim MyPen As New Pen(Color.Blue)
            Dim MySB As New SolidBrush(Color.LightBlue)

            Dim hwSize As Integer = 4
            Dim wSize As Integer = 20
            Dim A As Integer
            Dim B As Integer
            Dim C As Integer
            Dim D As Integer

            A = CInt(MyX - wSize / 2)
            B = CInt(MyX + wSize / 2)
            ' C lies half the width plus hwSize above the centre: 10 + 4 = 14 pixels.
            C = CInt(MyY - (wSize / 2) - hwSize)
            D = C





            'Extra points for the drop symbol
            Dim E As Integer = MyY - hwSize
            '

            PTS(1).X = MyX - 1
            PTS(2).X = A
            PTS(3).X = B
            PTS(4).X = MyX + 1

            PTS(1).Y = MyY - 1
            PTS(2).Y = C
            PTS(3).Y = C
            PTS(4).Y = MyY - 1


            ' The lower points flare hwSize beyond the upper corners and meet 7 pixels below the
            ' centre.
            PTS(7).X = PTS(3).X + hwSize
            PTS(8).X = MyX
            PTS(9).X = PTS(2).X - hwSize

            PTS(7).Y = MyY + 1
            PTS(8).Y = MyY + 7
            PTS(9).Y = MyY + 1

            MyPen.Dispose()
            MySB.Dispose()
        End Sub

        Public Sub GenerateFromGroundWaterSurface(ByRef g As Graphics, ByVal MyWT As GroundWater, ByVal MyStage As Integer, _
                                                  ByRef MyG As GraphSetting, ByRef MyI As ProjectInformation, _
                                                  ByRef Xo As Integer, ByRef Yo As Integer, ByRef DP As DetectionPath, _
                                                  ByRef nDES As Integer)


            ' The custom surface of the given stage builds the outline itself, receiving the first
            ' water settings entry of design section nDES.
            MyWT.CustomSurface(MyStage).GenerateDetectionPaths(Xo, Yo, MyG, DP, DesignSections(nDES).WaterSettings(0), nDES, g)

        End Sub

        Public Sub GenerateFromSurfaceLine(ByRef g As Graphics, ByVal MySL As SurfaceLine, ByVal MyStage As Integer, _
                                           ByRef MyG As GraphSetting, ByRef MyI As ProjectInformation, _
                                           ByRef Xo As Integer, ByRef Yo As Integer, ByRef DP As DetectionPath, _
                                           ByRef nDES As Integer, ByRef MyD As DataSeriesSettings)

            ' The surface line builds its own outline with the given series settings.
            MySL.GenerateDetectionPaths(Xo, Yo, MyG, DP, MyD, nDES, g)

        End Sub


        ''' <summary>
        ''' Outlines a footing as a stem and slab, plus a label box above when a name or load is
        ''' shown. Points 0–7 run: stem top-left, stem bottom-left, slab top-left, slab bottom-left,
        ''' slab bottom-right, slab top-right, stem bottom-right, stem top-right.
        ''' </summary>
        Public Sub GenerateFromFooting(ByRef g As Graphics, ByRef SCLx As Double, ByRef SCLy As Double, ByRef F As Footing, ByRef MyG As GraphSetting,
                                       ByVal MyN As Integer, ByRef MyI As ProjectInformation,
                                       ByRef DRAW_NAME As Boolean,
                                       ByRef DRAW_LOAD As Boolean, _
                                       ByRef Xo As Integer, ByRef Yo As Integer, ByRef DP As DetectionPath)

            '
            Dim MyPen As New Pen(Color.Black)
            MyPen.Width = 1
            '
            Dim FontSample As New Font("Arial", 8, FontStyle.Regular)
            Dim X1 As Integer, X2 As Integer, X3 As Integer
            Dim Y1 As Integer, Y2 As Integer, Y3 As Integer
            Dim B3 As Integer


            '
            Dim tempstring As String
            Dim Templength As Double
            Dim winX1a As Integer
            Dim winY1a As Integer, winY1 As Integer, winY2a As Integer
            Dim winY1b As Integer
            Dim stSize As SizeF

            Dim FNamestring As String, FLoadstring As String


            Dim FWidth1 As Integer


            ' If measuring fails, FWidth1 keeps 0 or the name width. The load width only widens
            ' it.
            If DRAW_NAME Then
                Try
                    FNamestring = F.Name & "(3D)"
                    FWidth1 = g.MeasureString(FNamestring, FontSample).ToSize.Width
                Catch ex As Exception

                End Try
            End If
            If DRAW_LOAD Then
                Try
                    FLoadstring = CStr(Math.Round(F.P(MyN), 2))
                    FLoadstring &= " " & MyI.UnitF
                    FWidth1 = CInt(Math.Max(FWidth1, g.MeasureString(FLoadstring, FontSample).ToSize.Width))
                Catch ex As Exception

                End Try
            End If


            ' Templength is the footing width projected onto the section for an angle THETA in
            ' degrees. Example: Bx = 2, By = 1, THETA = 0 gives 2; THETA = 90 gives about 1.
            Templength = Math.Abs((F.Bx * Math.Cos(F.THETA * Math.PI / 180)) + (F.By * Math.Sin(F.THETA * Math.PI / 180)))

            B3 = 4
            ' The stem is 20% of the projected width in pixels, but at least 4. Example:
            ' Templength 2 at SCLx 50 gives 20 pixels.
            B3 = CInt(Math.Max(B3, (0.2 * Templength) * SCLx))

            Dim C2 As Integer

            C2 = CInt(Xo + ((F.x - MyG.Xmin) * SCLx)) 'Center of the footing at a level equal to the MyN stage footing level


            '9.0.2.15 Get screen locations
            X1 = CInt(C2 - (B3 / 2))

            ' The stem runs from elevation z + T + L (Y1) down to the slab top at z + T (Y2).
            Y1 = CInt(Yo + ((MyG.Ymax - (F.z(MyN) + F.T + F.L)) * SCLy))
            winY2a = CInt(F.L * SCLy)
            winY1 = Y1
            Y2 = CInt(Yo + ((MyG.Ymax - (F.z(MyN) + F.T)) * SCLy))
            '
            X2 = CInt(C2 - ((0.5 * Templength) * SCLx))
            winX1a = CInt(Templength * SCLx)
            winX1a = Math.Max(winX1a, 5)
            ' The slab is T scaled, at least 5 pixels tall, so a thin footing stays clickable.
            winY1a = CInt(Math.Max((F.T * SCLy), 5))
            Y3 = CInt(Y2 + winY1a)
            X3 = CInt(C2 + ((0.5 * Templength) * SCLx)) 'screenlocations stored for DETECTION PATHS!


            'Name and load things
            winY1 = Y1
            ' Each label line lifts the box top: 8 pixels for the load and 16 more for the name,
            ' so both together give 24.
            If DRAW_LOAD Then
                stSize = g.MeasureString(FLoadstring, FontSample)
                winY1 -= 8
            End If
            If DRAW_NAME Then
                stSize = g.MeasureString(FNamestring, FontSample)
                winY1 -= 16
            End If


            DP.ActualX = F.x
            DP.ActualY = F.z(MyN)

            ' The handle sits at the slab bottom centre, while the anchor is the footing's stage
            ' elevation z.
            DP.Handle.X = C2
            DP.Handle.Y = Y3
            ReDim PTS(7)
            PTS(0).X = X1
            PTS(1).X = X1
            PTS(2).X = X2
            PTS(3).X = X2
            PTS(4).X = X3
            PTS(5).X = X3
            PTS(6).X = CInt(X1 + B3)
            PTS(7).X = PTS(6).X


            PTS(0).Y = Y1
            PTS(1).Y = Y2
            PTS(2).Y = Y2
            PTS(3).Y = Y3
            PTS(4).Y = Y3
            PTS(5).Y = Y2
            PTS(6).Y = Y2
            PTS(7).Y = Y1


            If DRAW_LOAD Or DRAW_NAME Then
                ' Preserve keeps points 0–7. Points 8–11 extend the box from the stem top up to
                ' winY1, FWidth1 + 6 pixels wide and centred on C2.
                ReDim Preserve PTS(11)
                PTS(8).X = CInt(C2 + (0.5 * FWidth1) + 3)
                PTS(9).X = PTS(8).X
                PTS(10).X = CInt(C2 - (0.5 * FWidth1) - 3)
                PTS(11).X = PTS(10).X

                PTS(8).Y = PTS(7).Y
                PTS(9).Y = winY1
                PTS(10).Y = PTS(9).Y
                PTS(11).Y = PTS(8).Y
            End If
            FontSample.Dispose()
            MyPen.Dispose()
            '

            GRP.Reset()
            GRP.AddLines(PTS)
            GRP.CloseFigure()
        End Sub

        ''' <summary>
        ''' Builds the outline in DP.PTS and DP.GRP. Screen X is measured from MyI.Left and Y from
        ''' MyI.Top. iDIR 1 is a horizontal load, 2 a rotation and 3 a moment-like marker; any other
        ''' value only closes the existing figure.
        ''' </summary>
        Public Sub GenerateFromPrescribed(ByRef g As Graphics, ByRef P As PrescribedLoad, ByRef MyN As Integer, ByRef SCLX As Double, _
                                 ByRef SCLY As Double, ByRef Xo As Double, ByRef Zo As Double, ByRef MyI As ProjectInformation, ByRef SCLP As Double, _
                                          ByRef DP As DetectionPath)

            Dim C As Color = Color.Red
            Dim tempstring As String
            Dim MySym As DataSeriesSettings
            Dim MySB As New SolidBrush(Color.White)
            Dim FontSample As New Font("Arial", 10)
            Dim X1 As Integer, X2 As Integer, Y1 As Integer, Y2 As Integer

            MySym.AutoLine = False
            MySym.MarkStyle = 1
            MySym.MyPen = New Pen(Color.DarkGray)
            MySym.MyPen.Width = 2
            MySym.UseBackColor = True
            MySym.BackColor = Color.White
            MySym.ForeColor = Color.DarkGray
            X1 = CInt(Xo + SCLX * (P.X - MyI.Left))

            Y1 = CInt(Zo + (MyI.Top - P.Z) * SCLY)

            If P.iDIR = 1 Then
                DP.GRP.Reset()
                ReDim DP.PTS(0 To 5)
                Y2 = Y1
                ' The arrow length is 2·SCLP·VAL pixels, signed, so negative values point left.
                X2 = CInt(X1 + 2 * SCLP * P.VAL)

                'v8.4 Make compatible with display of inactive loads and moments
                tempstring = CStr(Math.Round(P.VAL, 2)) & " " & MyI.UnitD
                ' An inactive load gets a blank label, so the text box below measures a single
                ' space.
                If P.IsActive(MyN) = False Then
                    C = Color.DarkGray
                    tempstring = " "
                Else
                    MySym.MyPen.Color = Color.Red
                    If P.Type = 0 Then
                        tempstring = tempstring & " rel"
                    ElseIf P.Type = 1 Then
                        tempstring = tempstring & " abs"
                    End If
                End If
                Dim tX1 As Integer, tY1 As Integer
                tX1 = X1 - 4
                tY1 = Y1 - 3
                DP.PTS(0).X = tX1
                DP.PTS(0).Y = Y2

                DP.PTS(1).X = X1
                DP.PTS(1).Y = tY1 - 2
                Try
                    Dim sz As SizeF = g.MeasureString(tempstring, FontSample)

                    ' An active zero load gets a six-point box from the marker around the text,
                    ' one text height tall. An inactive zero load goes to the Else, where VAL > 0
                    ' fails, so it takes the leftward branch with a zero-length leader.
                    If P.VAL = 0 And P.IsActive(MyN) Then
                        DP.PTS(2).X = CInt((X2 + sz.Width + 2))
                        DP.PTS(2).Y = DP.PTS(1).Y

                        DP.PTS(3).X = DP.PTS(2).X
                        DP.PTS(3).Y = CInt(DP.PTS(2).Y + sz.Height)

                        DP.PTS(4).X = CInt((DP.PTS(1).X + (sz.Height / 2)))
                        DP.PTS(4).Y = DP.PTS(3).Y

                        DP.PTS(5).X = DP.PTS(1).X
                        DP.PTS(5).Y = DP.PTS(1).Y + 10
                        DP.GRP.AddLines(DP.PTS)



                    Else
                        ' DP.PTS grows to 14 entries, keeping points 0 and 1, and is passed to
                        ' GenerateFromLeader through DP before being appended after the diamond.
                        ReDim Preserve DP.PTS(0 To 13)

                        If P.VAL > 0 Then

                            DP.GenerateFromLeader(g, X2, Y2, Math.Abs(X2 - X1), 0, 5, 0, "", DP)
                            ' Four lines form a diamond of half-size 5 around the load point. Each
                            ' branch disposes its resources and exits early, so the final
                            ' CloseFigure never runs for arrow loads.
                            DP.GRP.AddLine(X1 + 5, Y2 - 1, X1, Y2 - 5)
                            DP.GRP.AddLine(X1, Y2 - 5, X1 - 5, Y2)
                            DP.GRP.AddLine(X1 - 5, Y2, X1, Y2 + 5)
                            DP.GRP.AddLine(X1, Y2 + 5, X1 + 5, Y2 + 1)
                            DP.GRP.AddLines(DP.PTS)
                            FontSample.Dispose()
                            MySB.Dispose()
                            MySym.MyPen.Dispose()
                            Exit Sub
                        Else
                            '
                            DP.GenerateFromLeader(g, X2, Y2, Math.Abs(X2 - X1), Math.PI, 5, 0, "", DP)
                            '

                            DP.GRP.AddLine(X1 - 5, Y2 - 1, X1, Y2 - 5)
                            DP.GRP.AddLine(X1, Y2 - 5, X1 + 5, Y2)
                            DP.GRP.AddLine(X1 + 5, Y2, X1, Y2 + 5)
                            DP.GRP.AddLine(X1, Y2 + 5, X1 - 5, Y2 + 1)


                            DP.GRP.AddLines(DP.PTS)
                            FontSample.Dispose()
                            MySB.Dispose()
                            MySym.MyPen.Dispose()
                            Exit Sub
                        End If

                    End If


                Catch ex As Exception
                    ' A measuring or path error is swallowed, and control falls through to the
                    ' final CloseFigure.
                    tempstring = tempstring
                End Try


            ElseIf P.iDIR = 2 Then
                ReDim DP.PTS(0 To 3)
                tempstring = CStr(Math.Round(P.VAL, 2)) & " deg."
                If P.IsActive(MyN) = False Then
                    tempstring = " "
                Else
                    If P.Type = 0 Then
                        tempstring = tempstring & " rel"
                    ElseIf P.Type = 1 Then
                        tempstring = tempstring & " abs"
                    End If
                End If
                '
                X2 = X1
                Y2 = Y1
                '
                Dim tX1 As Integer, tY1 As Integer
                ' Four marker points: (X1 − 4, Y1), (X1, Y1 − 4), (X1 + 4, Y1), (X1, Y1 + 3).
                tX1 = X1 - 3
                tY1 = Y1 - 3
                DP.PTS(0).X = tX1 - 1
                DP.PTS(0).Y = Y1
                DP.PTS(1).X = X1
                DP.PTS(1).Y = tY1 - 1
                DP.PTS(2).X = tX1 + 7
                DP.PTS(2).Y = DP.PTS(0).Y

                DP.PTS(3).X = DP.PTS(1).X
                DP.PTS(3).Y = DP.PTS(1).Y + 7

                ' Reset comes after the points are set but before they are added, clearing any
                ' earlier outline.
                DP.GRP.Reset()
                DP.GRP.AddLines(DP.PTS)
                ' The angle is converted from degrees and negated. Example: VAL = 30 gives about
                ' −0.5236 radians.
                GenerateFromLeaderAngle(DP.GRP, X1, Y1, 0, -P.VAL * Math.PI / 180, 2, 10, 20, tempstring, C)
                '
                DP.GRP.CloseFigure()
            ElseIf P.iDIR = 3 Then
                ' iDIR 3 uses the same marker as iDIR 2 without an angled leader, so its label
                ' text is not used in the path.
                tempstring = MyI.UnitM & "/" & MyI.UnitL

                ReDim DP.PTS(0 To 3)
                If P.IsActive(MyN) = False Then
                    tempstring = " "
                Else

                End If
                '
                X2 = X1
                Y2 = Y1
                '
                Dim tX1 As Integer, tY1 As Integer
                tX1 = X1 - 3
                tY1 = Y1 - 3
                DP.PTS(0).X = tX1 - 1
                DP.PTS(0).Y = Y1
                DP.PTS(1).X = X1
                DP.PTS(1).Y = tY1 - 1
                DP.PTS(2).X = tX1 + 7
                DP.PTS(2).Y = DP.PTS(0).Y

                DP.PTS(3).X = DP.PTS(1).X
                DP.PTS(3).Y = DP.PTS(1).Y + 7

                DP.GRP.Reset()
                DP.GRP.AddLines(DP.PTS)

            End If

            DP.GRP.CloseFigure()
            FontSample.Dispose()
            MySB.Dispose()
            MySym.MyPen.Dispose()
        End Sub

        Public Sub GenerateFromMoment(ByRef g As Graphics, ByRef P As MomentLoad, ByRef MyN As Integer, ByRef SCLX As Double, _
                                ByRef SCLY As Double, ByRef Xo As Double, ByRef Zo As Double, ByRef MyI As ProjectInformation, ByRef SCLP As Double, _
                                 ByRef DP As DetectionPath)

            Dim C As Color = Color.Red
            Dim tempstring As String
            Dim MySym As DataSeriesSettings
            Dim MySB As New SolidBrush(Color.White)
            Dim FontSample As New Font("Arial", 10)
            Dim X1 As Integer, X2 As Integer, Y1 As Integer, Y2 As Integer

            MySym.AutoLine = False
            MySym.MarkStyle = 1
            MySym.MyPen = New Pen(Color.DarkGray)
            MySym.MyPen.Width = 2
            MySym.UseBackColor = True
            MySym.BackColor = Color.White
            MySym.ForeColor = Color.DarkGray
            X1 = CInt(Xo + SCLX * (P.X - MyI.Left))
            ' The same Left/Top-based mapping as prescribed loads places the moment point.
            Y1 = CInt(Zo + (MyI.Top - P.Z) * SCLY)

            tempstring = MyI.UnitM & "/" & MyI.UnitL

            ' The marker matches the prescribed rotation marker; only the leader differs.
            ReDim DP.PTS(0 To 3)
            If P.IsActive(MyN) = False Then
                tempstring = " "
            Else
            End If
            '
            X2 = X1
            Y2 = Y1
            '
            Dim tX1 As Integer, tY1 As Integer
            tX1 = X1 - 3
            tY1 = Y1 - 3
            DP.PTS(0).X = tX1 - 1
            DP.PTS(0).Y = Y1
            DP.PTS(1).X = X1
            DP.PTS(1).Y = tY1 - 1
            DP.PTS(2).X = tX1 + 7
            DP.PTS(2).Y = DP.PTS(0).Y

            DP.PTS(3).X = DP.PTS(1).X
            DP.PTS(3).Y = DP.PTS(1).Y + 7

            DP.GRP.Reset()
            DP.GRP.AddLines(DP.PTS)
            ' A fixed angle of −π/4 is used, so the leader does not depend on the moment's value.
            GenerateFromLeaderAngle(DP.GRP, X1, Y1, 0, -Math.PI / 4, 2, 10, 20, tempstring, C)
            '
            DP.GRP.CloseFigure()
            FontSample.Dispose()
            MySB.Dispose()
            MySym.MyPen.Dispose()
        End Sub


    End Class
End Module
