' Builds GraphicsPath outlines in screen pixels for items shown on a cross-section: an angular
' dimension arc with an arrowhead, uniform surcharge blocks, point-load leaders, building
' rectangles, vehicle bodies with wheels, and sliding-surface slices. Each method turns model
' coordinates into pixels by offsetting from the plot origin and multiplying by the graph scale.
' The surcharge and point-load methods honour ReverseX and ReverseY; the others map elevation as
' Ymax minus z, so higher ground is drawn higher on screen. Most methods clear DP.GRP first and
' return early, leaving it empty, when the item lies outside the graph or the section range. The
' sliding-surface method instead gives every slice its own new DetectionPath.
Partial Module MOD_NewDrawingFunctions

    Partial Public Class DetectionPath

        ''' <summary>
        ''' Adds to g a polyline arc of radius MyOffset around (x0, y0), running from THETA1 to
        ''' THETA2 in 5 degree chords, plus a two-line arrowhead at the THETA2 end. Angles are in
        ''' radians. MyText is not added to the path.
        ''' </summary>
        Public Sub GenerateFromLeaderAngle(ByRef g As Drawing2D.GraphicsPath, ByVal x0 As Double, ByVal y0 As Double, ByVal THETA1 As Double, ByVal THETA2 As Double, ByVal MyThickness As Integer, ByVal MyTick As Double, ByVal MyOffset As Double, ByVal MyText As String, ByVal MyColor As System.Drawing.Color)

            Dim tical_spacing_angle As Double = 5 / 180 * Math.PI ' 5 degrees spacing in radians
            Dim i As Double
            Dim Pt(9) As Point
            Dim THETA As Double
            Dim halfTick As Double
            Dim xt1 As Double, yt1 As Double
            Dim xt2 As Double, yt2 As Double
            Dim X_1 As Double, X_2 As Double, X_3 As Double, X_4 As Double
            Dim Y_1 As Double, Y_2 As Double, Y_3 As Double, Y_4 As Double
            Dim Xe1 As Double, Ye1 As Double, Xe2 As Double, Ye2 As Double
            Dim Xe3 As Double, Ye3 As Double, Xe4 As Double, Ye4 As Double

            halfTick = MyTick / 2
            ' Gives halfTick the sign of the sweep direction, so the tick geometry mirrors when
            ' the arc runs clockwise; for example, MyTick = 8, THETA1 = 1 and THETA2 = 0 give
            ' halfTick = -4.
            halfTick = halfTick * (THETA2 - THETA1) / Math.Abs(THETA2 - THETA1)

            '************************************************************************
            'COMPUTE THE COORDINATES OF EDGES OF THE ENDS OF TICK 1 AND TICK 2
            '************************************************************************
            'Tick 1
            xt1 = x0 + MyOffset * Math.Cos(THETA1)
            yt1 = y0 + MyOffset * Math.Sin(THETA1)
            'Tick 2
            xt2 = x0 + MyOffset * Math.Cos(THETA2)
            yt2 = y0 + MyOffset * Math.Sin(THETA2)

            ' Any exception is swallowed, so g may be left holding only part of the arc.
            Try

                THETA = (THETA1 + THETA2) / 2
                i = THETA1

                Dim PN As New Pen(Color.Black)
                PN.Width = MyThickness
                PN.Color = MyColor
                PN.DashStyle = Drawing2D.DashStyle.Solid
                PN.Dispose()


                ' Drawing Tick1

                xt1 = x0 + MyOffset * Math.Cos(THETA1)
                yt1 = y0 + MyOffset * Math.Sin(THETA1)

                ' The inner (MyOffset - halfTick) and outer (MyOffset + halfTick) points lie on
                ' the THETA1 ray, straddling the arc at that end.
                X_1 = x0 + (MyOffset - halfTick) * Math.Cos(THETA1)
                Y_1 = y0 + (MyOffset - halfTick) * Math.Sin(THETA1)

                ' Moves each tick-1 point perpendicular to its ray by halfTick, along (-sin, cos),
                ' which points forward along the sweep.
                Xe1 = X_1 - halfTick * Math.Sin(THETA1)
                Ye1 = Y_1 + halfTick * Math.Cos(THETA1)

                X_2 = x0 + (MyOffset + halfTick) * Math.Cos(THETA1)
                Y_2 = y0 + (MyOffset + halfTick) * Math.Sin(THETA1)

                Xe2 = X_2 - halfTick * Math.Sin(THETA1)
                Ye2 = Y_2 + halfTick * Math.Cos(THETA1)


                ' Drawing Tick 2

                xt2 = x0 + MyOffset * Math.Cos(THETA2)
                yt2 = y0 + MyOffset * Math.Sin(THETA2)

                X_3 = x0 + (MyOffset - halfTick) * Math.Cos(THETA2)
                Y_3 = y0 + (MyOffset - halfTick) * Math.Sin(THETA2)

                ' At the THETA2 end the perpendicular shift has the opposite sign, along (sin,
                ' -cos), pulling the points back along the arc so they form the barbs of an
                ' arrowhead pointing at THETA2.
                Xe3 = X_3 + halfTick * Math.Sin(THETA2)
                Ye3 = Y_3 - halfTick * Math.Cos(THETA2)

                X_4 = x0 + (MyOffset + halfTick) * Math.Cos(THETA2)
                Y_4 = y0 + (MyOffset + halfTick) * Math.Sin(THETA2)

                Xe4 = X_4 + halfTick * Math.Sin(THETA2)
                Ye4 = Y_4 - halfTick * Math.Cos(THETA2)

                ' The step takes the sweep's sign so the For loop below walks toward THETA2 in
                ' either direction. The loop stops one step short of THETA2, and each pass adds
                ' the chord from i to i + step.
                tical_spacing_angle = tical_spacing_angle * (THETA2 - THETA1) / Math.Abs(THETA2 - THETA1)
                ' Draw the arc
                For i = THETA1 To THETA2 - tical_spacing_angle Step tical_spacing_angle
                    ' Compute the start and end points of each small arc segment
                    Pt(0).X = x0 + MyOffset * Math.Cos(i)
                    Pt(0).Y = y0 + MyOffset * Math.Sin(i)
                    Pt(1).X = x0 + MyOffset * Math.Cos(i + tical_spacing_angle)
                    Pt(1).Y = y0 + MyOffset * Math.Sin(i + tical_spacing_angle)
                    ' Pt holds integer Points, so each chord end is rounded to a whole pixel when
                    ' it is assigned.
                    g.AddLine(Pt(0), Pt(1))


                Next

                ' Adds a closing chord that ends exactly at THETA2 when the span is not a whole
                ' number of steps. For THETA1 = 0 and THETA2 = 12 degrees, the loop covers 0 to 10
                ' degrees and this chord then spans 7 to 12 degrees.
                Pt(0).X = x0 + MyOffset * Math.Cos(THETA2 - tical_spacing_angle)
                Pt(0).Y = y0 + MyOffset * Math.Sin(THETA2 - tical_spacing_angle)
                Pt(1).X = x0 + MyOffset * Math.Cos(THETA2)
                Pt(1).Y = y0 + MyOffset * Math.Sin(THETA2)
                g.AddLine(Pt(0), Pt(1))

                ' Of the points gathered here, only the tick-2 apex Pt(5) and its two barbs Pt(7)
                ' and Pt(9) are joined into the path below.
                Pt(0).X = xt1 : Pt(0).Y = yt1

                Pt(1).X = X_1 : Pt(1).Y = Y_1
                Pt(2).X = Xe1 : Pt(2).Y = Ye1

                Pt(3).X = X_2 : Pt(3).Y = Y_2
                Pt(4).X = Xe2 : Pt(4).Y = Ye2


                Pt(5).X = xt2 : Pt(5).Y = yt2

                Pt(6).X = X_3 : Pt(6).Y = Y_3
                Pt(7).X = Xe3 : Pt(7).Y = Ye3

                Pt(8).X = X_4 : Pt(8).Y = Y_4
                Pt(9).X = Xe4 : Pt(9).Y = Ye4

                ' Joins the arc end point to the inner barb and to the outer barb, giving a
                ' V-shaped arrowhead.
                g.AddLine(Pt(5), Pt(7))
                g.AddLine(Pt(5), Pt(9))

            Catch ex As Exception

            End Try


        End Sub

        ''' <summary>
        ''' Outlines a uniform surcharge as one rectangle per pair of crossing values on the section
        ''' line Yint. Each rectangle sits at the surcharge elevation, with a height equal to the
        ''' rounded load times SCLload in pixels.
        ''' </summary>
        Public Sub GenerateFromUniformSurcharge(ByRef MyN1 As Integer, ByRef MySU As UniformAreaSurcharge, ByRef Yint As Double, ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyG As GraphSetting, ByVal MyI As ProjectInformation, ByVal SCLload As Double, ByRef DP As DetectionPath)

            'This routine draws a uniform surcharge load on the excavation/tunnel cross section.
            'MyG              GRAPH PARAMETERS
            'MySU.X           X COORDINATES OF UNIFORM SURCHARGE POLYNOMS [I]
            'MySU.Y           Y COORDINATES OF UNIFORM SURCHARGE POLYNOMS [J]
            'MySU.Z           ELEVATION OF UNIFORM SURCHARGE
            'MySU.qZ          VALUE OF THE UNIFORM SURCHARGE
            'Xo,Yo            ORIGIN OF PLOT IN TERMS OF SCREEN COORIDNATES
            '********************************************************

            Dim i As Integer, iZ As Integer, iX As Integer, recordsnumber As Integer
            Dim Xs1 As Integer, Xs2 As Integer, Ys1 As Integer, Ys2 As Integer
            Dim xoffset As Integer, yoffset As Integer
            Dim spacing_x As Double, spacing_y As Double
            Dim fact As Double = SCLload
            Dim scaleX As Double = MyG.ScaleX
            Dim scaleY As Double = MyG.ScaleY
            Dim Iq As Integer = 0
            Dim TrackPoint As Boolean
            Dim n As Integer
            Dim q As Double, qsh As Double
            Dim NDATA As Integer
            Dim X() As Double, Y() As Double, Yt() As Double

            ' Clamps the stage index to the last entry that IsActive holds, so later stages reuse
            ' the final stage's data.
            iZ = Math.Min(MyN1, MySU.IsActive.GetUpperBound(0))
            Try
                recordsnumber = MySU.X.GetUpperBound(0)
                ' Copies the polygon with one extra slot, repeating the first vertex at the end so
                ' the ring is explicitly closed before the intersection call.
                ReDim X(recordsnumber + 1)
                ReDim Y(recordsnumber + 1)
                For n = 0 To recordsnumber
                    X(n) = MySU.X(n)
                    Y(n) = MySU.Y(n)
                Next
                X(recordsnumber + 1) = MySU.X(0)
                Y(recordsnumber + 1) = MySU.Y(0)

                ' Passes the Y array before the X array. The values returned in Yt are used below,
                ' two at a time, as horizontal plot coordinates.
                TrackPoint = Inter_ClosedPath_MultiYatX(Y, X, Yt, Yint, True)
                If TrackPoint = True Then
                    ' When the first two crossing values coincide, the first one is dropped so the
                    ' remaining values pair up as entry and exit.
                    If Yt(0) = Yt(1) Then Call Array_RemoveItem(Yt, 0)
                End If
            Catch ex As Exception
            End Try

            ' The reset comes after the Try block. If copying or intersecting throws, TrackPoint
            ' stays False and the method leaves DP.GRP reset and empty.
            DP.GRP.Reset()

            If TrackPoint = False Then Exit Sub
            If Yt.GetUpperBound(0) < 1 Then Exit Sub
            ' The surcharge elevation must satisfy Ymin <= Z < Ymax; an elevation equal to Ymax is
            ' not drawn.
            If MySU.Z(iZ) >= MyG.Ymax Or MySU.Z(iZ) < MyG.Ymin Then Exit Sub

            recordsnumber = Yt.GetUpperBound(0)
            ' Skips the surcharge only when both the first and the last crossing values lie beyond
            ' the same horizontal graph limit.
            If Yt(0) <= MyG.Xmin And Yt(recordsnumber) <= MyG.Xmin Then Exit Sub
            If Yt(0) >= MyG.Xmax And Yt(recordsnumber) >= MyG.Xmax Then Exit Sub

            ' With a reversed axis, measuring from the opposite limit and negating the offset
            ' mirrors the plot.
            If Not MyG.ReverseX Then
                xoffset = 1
                spacing_x = MyG.Xmin
            Else
                xoffset = -1
                spacing_x = MyG.Xmax
            End If
            If Not MyG.ReverseY Then
                yoffset = 1
                spacing_y = MyG.Ymin
            Else
                yoffset = -1
                spacing_y = MyG.Ymax
            End If

            ' For example, Xo = 50, Yt(0) = 3, Xmin = -10 and scaleX = 20 give 50 + 13 * 20 = 310.
            ' With ReverseX and Xmax = 30, the result is 50 + (3 - 30) * -1 * 20 = 590.
            Xs1 = Xo + (Yt(0) - spacing_x) * xoffset * scaleX
            Ys1 = Yo + (MySU.Z(iZ) - spacing_y) * yoffset * scaleY

            q = Math.Round(MySU.qZ(iZ), 3)
            ' The load is rounded to three decimals before scaling. For example, qZ = 12.3456 and
            ' fact = 2 give qsh = 24.692.
            qsh = Math.Round(MySU.qZ(iZ), 3) * fact

            ' The load block rises upward on screen from the surcharge line. With Ys1 = 400 and
            ' qsh = 24.692, Ys2 becomes 375.308, which is stored as the Integer 375.
            Ys2 = Ys1 - qsh

            ' Reuses iZ as a step-of-two counter. Each pair Yt(k), Yt(k+1) bounds one rectangle,
            ' traced top, right side, bottom, then left side.
            For iZ = 0 To Yt.GetUpperBound(0) Step 2
                Xs1 = Xo + (Yt(iZ) - spacing_x) * xoffset * scaleX
                Xs2 = Xo + (Yt(iZ + 1) - spacing_x) * xoffset * scaleX
                DP.GRP.AddLine(Xs1, Ys2, Xs2, Ys2)
                DP.GRP.AddLine(Xs2, Ys2, Xs2, Ys1)
                DP.GRP.AddLine(Xs2, Ys1, Xs1, Ys1)
                DP.GRP.AddLine(Xs1, Ys1, Xs1, Ys2)
            Next

        End Sub

        ''' <summary>
        ''' Places a point load at its plan X and elevation, then asks DP.GenerateFromLeader to
        ''' build a leader for it. The leader length is the rounded load times SCLLOAD.
        ''' </summary>
        Public Sub GenerateFromPointLoad2D(ByRef g As System.Drawing.Graphics, ByRef MyL As PointLoad, ByRef MyN1 As Integer, ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyG As GraphSetting, ByVal SCLLOAD As Double, ByRef Ymin As Double, ByRef Ymax As Double, ByRef DP As DetectionPath)

            'This routine draws the point load in 2D
            'MyL          Type PointLoad
            ' MyL.X       X Coordinate of the point load
            ' MyL.Y       Y Coordinate of the point load
            ' MyL.Z       Elevation of the point load
            ' MyL.Pz      Value of the point load
            ' MyL.THETA   Direction of the point load
            'MyG          GRAPH PARAMETERS
            'SCLLOAD:     Scale of loads (loads scale in Kpa/in)
            'Xo, Yo       Origin of the plot (U.L. corner)
            '********************************************************

            Dim i As Integer, iZ As Integer, iX As Integer
            Dim Xs1 As Integer, Ys1 As Integer
            Dim fact As Double = SCLLOAD
            Dim D As Integer = 8
            Dim scaleX As Double = MyG.ScaleX
            Dim scaleY As Double = MyG.ScaleY
            Dim MyStr_Coef As String
            Dim Xstartdraw As Double, Ystartdraw As Double
            Dim xoffset As Integer, yoffset As Integer, spacing_x As Double, spacing_y As Double
            Dim q As Double

            iZ = Math.Min(MyN1, MyL.IsActive.GetUpperBound(0))

            ' The load is skipped when its section coordinate lies outside [Ymin, Ymax] or its
            ' position lies outside the graph. All three range checks here include their bounds.
            If MyL.Y < Ymin Or MyL.Y > Ymax Then Exit Sub
            If MyL.X < MyG.Xmin Or MyL.X > MyG.Xmax Then Exit Sub
            If MyL.Z(iZ) > MyG.Ymax Or MyL.Z(iZ) < MyG.Ymin Then Exit Sub


            If Not MyG.ReverseX Then
                xoffset = 1
                spacing_x = MyG.Xmin
            Else
                xoffset = -1
                spacing_x = MyG.Xmax
            End If
            If Not MyG.ReverseY Then
                yoffset = 1
                spacing_y = MyG.Ymin
            Else
                yoffset = -1
                spacing_y = MyG.Ymax
            End If

            ' Uses the same reversal-aware mapping as the surcharge method, so both kinds of load
            ' line up on reversed plots.
            Xs1 = Xo + (MyL.X - spacing_x) * xoffset * scaleX
            Ys1 = Yo + (MyL.Z(iZ) - spacing_y) * yoffset * scaleY

            q = 0
            q = Math.Round(MyL.Pz(iZ), 3)
            ' The label is the load rounded to three decimals, followed by the force unit and the
            ' suffix " (3D)".
            MyStr_Coef = q & " " & GeneralInfo.UnitF & " (3D)"

            ' Passes a quarter turn (pi / 2 radians) as the angle, 8 as D, and 0 as the following
            ' argument, with DP supplied as the target.
            DP.GenerateFromLeader(g, Xs1, Ys1, q * fact, 0.25 * 2 * Math.PI, D, 0, MyStr_Coef, DP)

        End Sub

        ''' <summary>
        ''' Outlines a building as a rectangle in the section. It spans horizontally from X0 -
        ''' Xwidth to X0 and vertically from GradeEL - Hb up to GradeEL + H.
        ''' </summary>
        Public Sub GenerateFromBuilding(ByRef B As Building, ByRef MyN As Integer, ByRef Y As Double, ByRef Xo As Integer, ByRef Yo As Integer, ByRef MyG As GraphSetting, ByRef DP As DetectionPath)


            DP.GRP.Reset()

            Dim Xb1 As Double = B.X0 - B.Xwidth
            Dim Xb2 As Double = B.X0
            Dim Yb1 As Double = B.GradeEL - B.Hb
            Dim Yb2 As Double = B.GradeEL + B.H
            Dim x00 As Double = B.X0
            Dim DEG2RAD As Double = B.THETA * Math.PI / 180
            ' Widens the building's plan footprint by 1.25 into a window around Y0. With Xwidth =
            ' 10, THETA = 0 and Y0 = 100, the half width is 12.5 and the window runs from 87.5 to
            ' 112.5.
            Dim X_min As Double = B.Y0 - 1.25 * (B.Xwidth * Math.Sin(DEG2RAD) + B.Xwidth * Math.Cos(DEG2RAD))
            Dim X_max As Double = B.Y0 + 1.25 * (B.Xwidth * Math.Sin(DEG2RAD) + B.Xwidth * Math.Cos(DEG2RAD))
            ' The building is drawn unless both window bounds lie strictly on the same side of the
            ' section coordinate Y, so a section exactly on a bound still draws it.
            If X_min < Y And X_max < Y Then Exit Sub
            If X_min > Y And X_max > Y Then Exit Sub


            Dim Xi_s As Integer, Xi_e As Integer
            Dim Y1_int As Integer, Y2_int As Integer

            ' Uses the fixed orientation (x - Xmin) and (Ymax - y) with no reversal, so the base
            ' Yb1 maps to the larger pixel row Y1_int.
            Xi_s = Xo + (Xb1 - MyG.Xmin) * MyG.ScaleX
            Xi_e = Xo + (x00 - MyG.Xmin) * MyG.ScaleX
            Y1_int = Yo + (MyG.Ymax - Yb1) * MyG.ScaleY
            Y2_int = Yo + (MyG.Ymax - Yb2) * MyG.ScaleY

            ' Adds the four sides to GRP in order: base, right side, top, then left side.
            GRP.AddLine(Xi_s, Y1_int, Xi_e, Y1_int)
            GRP.AddLine(Xi_e, Y1_int, Xi_e, Y2_int)
            GRP.AddLine(Xi_e, Y2_int, Xi_s, Y2_int)
            GRP.AddLine(Xi_s, Y2_int, Xi_s, Y1_int)


        End Sub

        ''' <summary>
        ''' Outlines a vehicle in section. It first checks that the rotated plan footprint overlaps
        ''' [Ymin, Ymax], then draws a body box for each known type, then an axle bar and wheel
        ''' sections for each axle, and finally closes the figure.
        ''' </summary>
        Public Sub GenerateFromVehicle(ByRef g As System.Drawing.Graphics, ByRef S As Vehicle, ByRef MyN As Integer, ByRef MyG As GraphSetting, ByRef MyXo As Integer, ByRef MyYo As Integer, ByRef MyI As ProjectInformation, ByRef DP As DetectionPath, ByRef Ymin As Double, ByRef Ymax As Double)

            'This routine draws the vieicle at the s-section
            'S                     Vehicle object
            'MyG                   GRAPH PARAMETERS
            'MyI                   PROJECT INFO (NOT USED)
            'MyXo, MyYo            ORIGIN OF THE PLOT IN SCREEN COORDINATES
            '********************************************************

            Dim i As Integer
            ' Clamps the stage index to the stages that IsActive holds, so every S.X, S.Y, S.Z,
            ' S.THETA and wheel array lookup below uses the same stage.
            Dim MyN1 As Integer = Math.Min(MyN, S.IsActive.GetUpperBound(0))
            Dim Xi(3) As Integer, Yi(3) As Integer
            Dim Xint As Integer, YintF As Integer, YintB As Integer
            Dim XVinb(3) As Double, YVinb(3) As Double, Yins As Double, XV As Double, YVf As Double, YVb As Double
            Dim X_Min As Integer, X_Max As Integer
            Dim DEG2RAD As Double, Txt_Min As Double, Txt_Max As Double
            Dim D1 As Double, Txt4_1 As Double, Txt4_2 As Double
            Dim _YT As Double, _YF As Double
            Dim idx As Integer


            DP.GRP.Reset()

            ' ****************************************************************
            ' DRAW THE TRACTOR FRONT POIRINT
            ' ****************************************************************

            XVinb(0) = S.X(MyN1) + S.Width * 0.5
            YVinb(0) = S.Y(MyN1) + S.Lstart
            XVinb(1) = S.X(MyN1) - S.Width * 0.5
            YVinb(1) = YVinb(0)
            D1 = 0
            ' The footprint runs from Y + Lstart back to Y - D1 - Lend, where D1 is the sum of the
            ' axle offsets. For example, Y = 0, Lstart = 2, offsets 3 and 4, and Lend = 1 give a
            ' range from 2 down to -8.
            For i = 0 To S.AxleOffset.GetUpperBound(0)
                D1 += S.AxleOffset(i)
            Next i
            YVinb(2) = YVinb(0) - D1 - S.Lstart - S.Lend
            YVinb(3) = YVinb(2)
            XVinb(2) = XVinb(1)
            XVinb(3) = XVinb(0)
            DEG2RAD = S.THETA(MyN1) * Math.PI / 180
            ' Rotates the corners about the vehicle point (X, Y) only for a nonzero heading.
            If DEG2RAD <> 0 Then
                Call Rotate_CoordinatesMult(XVinb, YVinb, S.X(MyN1), S.Y(MyN1), DEG2RAD)
            End If
            Txt4_1 = Array_FindMax(YVinb)
            Txt4_2 = Array_FindMin(YVinb)
            ' Leaves the reset path empty when the footprint lies wholly beyond Ymax or wholly
            ' before Ymin. With the example above and Ymin = 5, the maximum of 2 is below 5, so
            ' the method returns.
            If Txt4_2 > Ymax Then Exit Sub
            If Txt4_1 < Ymin Then Exit Sub


            ' Types 0 and 2 draw one body box over the full footprint. Type 1 draws a shorter
            ' front body and adds a rear unit for some headings. Any other type gets wheels only.
            Select Case S.Type
                Case 0 ' TRACTOR

                    ' Re-creates the corner arrays because the range check above may already have
                    ' rotated them.
                    ReDim Xi(3), Yi(3), XVinb(3), YVinb(3)
                    XVinb(0) = S.X(MyN1) + S.Width * 0.5
                    YVinb(0) = S.Y(MyN1) + S.Lstart
                    XVinb(1) = S.X(MyN1) - S.Width * 0.5
                    YVinb(1) = YVinb(0)
                    D1 = 0
                    For i = 0 To S.AxleOffset.GetUpperBound(0)
                        D1 += S.AxleOffset(i)
                    Next i
                    YVinb(2) = YVinb(0) - D1 - S.Lstart - S.Lend
                    YVinb(3) = YVinb(2)
                    XVinb(2) = XVinb(1)
                    XVinb(3) = XVinb(0)
                    ' The box bottom sits at 0.35 wheel diameters above the vehicle elevation Z,
                    ' and its top sits at Z + Height.
                    YVf = S.Z(MyN1) + 0.35 * S.WheelDiameter
                    YVb = S.Z(MyN1) + S.Height
                    DEG2RAD = S.THETA(MyN1) * Math.PI / 180
                    Call Rotate_CoordinatesMult(XVinb, YVinb, S.X(MyN1), S.Y(MyN1), DEG2RAD)
                    ' The box width on screen is the X extent of the rotated footprint, so a
                    ' turned vehicle appears wider in section.
                    Txt_Min = Array_FindMin(XVinb)
                    Txt_Max = Array_FindMax(XVinb)
                    X_Min = MyXo + (Txt_Min - MyG.Xmin) * MyG.ScaleX
                    X_Max = MyXo + (Txt_Max - MyG.Xmin) * MyG.ScaleX
                    For i = 0 To 3
                        Xi(i) = MyXo + (XVinb(i) - MyG.Xmin) * MyG.ScaleX
                    Next i
                    ' Elevation is mapped as Ymax - z, so the top edge Yi(1) gets the smaller
                    ' pixel row.
                    Yi(0) = MyYo + (MyG.Ymax - YVf) * MyG.ScaleY
                    Yi(1) = MyYo + (MyG.Ymax - YVb) * MyG.ScaleY


                    ' Adds the bottom, right side and top edges, then a final segment from (X_Min,
                    ' Yi(0)) to itself.
                    DP.GRP.AddLine(X_Min, Yi(0), X_Max, Yi(0))
                    DP.GRP.AddLine(X_Max, Yi(0), X_Max, Yi(1))
                    DP.GRP.AddLine(X_Max, Yi(1), X_Min, Yi(1))
                    DP.GRP.AddLine(X_Min, Yi(0), X_Min, Yi(0))

                ' Uses the same footprint logic as type 0, but the body length is Lfront measured
                ' back from Y + Lstart.
                Case 1 '  LOADER
                    ReDim Xi(3), Yi(3), XVinb(3), YVinb(3)
                    XVinb(0) = S.X(MyN1) + S.Width * 0.5
                    YVinb(0) = S.Y(MyN1) + S.Lstart
                    XVinb(1) = S.X(MyN1) - S.Width * 0.5
                    YVinb(1) = YVinb(0)
                    YVinb(2) = YVinb(0) - S.Lfront
                    YVinb(3) = YVinb(2)
                    XVinb(2) = XVinb(1)
                    XVinb(3) = XVinb(0)
                    YVf = S.Z(MyN1) + 0.35 * S.WheelDiameter
                    YVb = S.Z(MyN1) + S.Height
                    DEG2RAD = S.THETA(MyN1) * Math.PI / 180
                    If DEG2RAD <> 0 Then
                        Call Rotate_CoordinatesMult(XVinb, YVinb, S.X(MyN1), S.Y(MyN1), DEG2RAD)
                    End If
                    Txt_Min = Array_FindMin(XVinb)
                    Txt_Max = Array_FindMax(XVinb)
                    X_Min = MyXo + (Txt_Min - MyG.Xmin) * MyG.ScaleX
                    X_Max = MyXo + (Txt_Max - MyG.Xmin) * MyG.ScaleX
                    For i = 0 To 3
                        Xi(i) = MyXo + (XVinb(i) - MyG.Xmin) * MyG.ScaleX
                    Next i
                    Yi(0) = MyYo + (MyG.Ymax - YVf) * MyG.ScaleY
                    Yi(1) = MyYo + (MyG.Ymax - YVb) * MyG.ScaleY


                    DP.GRP.AddLine(X_Min, Yi(0), X_Max, Yi(0))
                    DP.GRP.AddLine(X_Max, Yi(0), X_Max, Yi(1))
                    DP.GRP.AddLine(X_Max, Yi(1), X_Min, Yi(1))
                    DP.GRP.AddLine(X_Min, Yi(0), X_Min, Yi(0))
                    ' The rear unit is not drawn when the heading is exactly 0 or 180 degrees.
                    If S.THETA(MyN1) = 0 Or S.THETA(MyN1) = 180 Then
                        ' SKIP DRAWING THE TRACTOR
                    Else
                        ' DRAW THE TRACTOR
                        D1 = 0
                        For i = 0 To S.AxleOffset.GetUpperBound(0)
                            D1 += S.AxleOffset(i)
                        Next i

                        XVinb(0) = S.X(MyN1) + S.Width * 0.5
                        ' The rear unit spans Ltract, ending at Y - D1 - Lend, the same rear end
                        ' as the full footprint. It is rotated about the same vehicle point.
                        YVinb(0) = S.Y(MyN1) - D1 + S.Ltract - S.Lend
                        XVinb(1) = S.X(MyN1) - S.Width * 0.5
                        YVinb(1) = YVinb(0)
                        YVinb(2) = S.Y(MyN1) - D1 - S.Lend
                        YVinb(3) = YVinb(2)
                        XVinb(2) = XVinb(1)
                        XVinb(3) = XVinb(0)
                        YVf = S.Z(MyN1) + 0.35 * S.WheelDiameter
                        YVb = S.Z(MyN1) + S.Height
                        DEG2RAD = S.THETA(MyN1) * Math.PI / 180
                        If DEG2RAD <> 0 Then
                            Call Rotate_CoordinatesMult(XVinb, YVinb, S.X(MyN1), S.Y(MyN1), DEG2RAD)
                        End If
                        Txt_Min = Array_FindMin(XVinb)
                        Txt_Max = Array_FindMax(XVinb)
                        X_Min = MyXo + (Txt_Min - MyG.Xmin) * MyG.ScaleX
                        X_Max = MyXo + (Txt_Max - MyG.Xmin) * MyG.ScaleX
                        For i = 0 To 3
                            Xi(i) = MyXo + (XVinb(i) - MyG.Xmin) * MyG.ScaleX
                        Next i
                        Yi(0) = MyYo + (MyG.Ymax - YVf) * MyG.ScaleY
                        Yi(1) = MyYo + (MyG.Ymax - YVb) * MyG.ScaleY


                        DP.GRP.AddLine(X_Min, Yi(0), X_Max, Yi(0))
                        DP.GRP.AddLine(X_Max, Yi(0), X_Max, Yi(1))
                        DP.GRP.AddLine(X_Max, Yi(1), X_Min, Yi(1))
                        DP.GRP.AddLine(X_Min, Yi(0), X_Min, Yi(0))

                    End If

                ' Uses the same box as type 0, over the full footprint.
                Case 2 '  BACKHOE SHOVEL
                    ReDim Xi(3), Yi(3), XVinb(3), YVinb(3)
                    XVinb(0) = S.X(MyN1) + S.Width * 0.5
                    YVinb(0) = S.Y(MyN1) + S.Lstart
                    XVinb(1) = S.X(MyN1) - S.Width * 0.5
                    YVinb(1) = YVinb(0)
                    D1 = 0
                    For i = 0 To S.AxleOffset.GetUpperBound(0)
                        D1 += S.AxleOffset(i)
                    Next i
                    YVinb(2) = YVinb(0) - D1 - S.Lstart - S.Lend
                    YVinb(3) = YVinb(2)
                    XVinb(2) = XVinb(1)
                    XVinb(3) = XVinb(0)
                    YVf = S.Z(MyN1) + 0.35 * S.WheelDiameter
                    YVb = S.Z(MyN1) + S.Height
                    DEG2RAD = S.THETA(MyN1) * Math.PI / 180
                    Call Rotate_CoordinatesMult(XVinb, YVinb, S.X(MyN1), S.Y(MyN1), DEG2RAD)
                    Txt_Min = Array_FindMin(XVinb)
                    Txt_Max = Array_FindMax(XVinb)
                    X_Min = MyXo + (Txt_Min - MyG.Xmin) * MyG.ScaleX
                    X_Max = MyXo + (Txt_Max - MyG.Xmin) * MyG.ScaleX
                    For i = 0 To 3
                        Xi(i) = MyXo + (XVinb(i) - MyG.Xmin) * MyG.ScaleX
                    Next i
                    Yi(0) = MyYo + (MyG.Ymax - YVf) * MyG.ScaleY
                    Yi(1) = MyYo + (MyG.Ymax - YVb) * MyG.ScaleY
                    DP.GRP.AddLine(X_Min, Yi(0), X_Max, Yi(0))
                    DP.GRP.AddLine(X_Max, Yi(0), X_Max, Yi(1))
                    DP.GRP.AddLine(X_Max, Yi(1), X_Min, Yi(1))
                    DP.GRP.AddLine(X_Min, Yi(0), X_Min, Yi(0))

            End Select

            ' DRAW THE WHEELS

            DEG2RAD = S.THETA(MyN1) * Math.PI / 180

            ' For each axle, an axle bar is added first, then one wheel section per wheel
            ' position: two positions for a single axle, four for a tandem one.
            For i = 0 To S.AxleOffset.GetUpperBound(0)
                If S.IsTandem(i) = False Then
                    ' The bar is AxleWidth wide and 0.1 wheel diameters high. It is centred midway
                    ' between the two wheel X positions at half a wheel diameter above the first
                    ' wheel's elevation.
                    Call PassDrawPlan_RectToGRP(DP.GRP, S.AxleWidth(i), S.WheelDiameter * 0.1, 0.5 * (S.xA(i, 0, MyN1) + S.xA(i, 1, MyN1)), S.zA(i, 0, MyN1) + 0.5 * S.WheelDiameter, 0, MyG, MyXo, MyYo)


                    ' Each wheel section is passed the diameter, the thickness, 0.65 of the
                    ' diameter, the wheel's plan and elevation position, and the heading.
                    Call PassDraw_WheelSectionToGRP(DP.GRP, S.WheelDiameter, S.WheelThick, 0.65 * S.WheelDiameter, S.xA(i, 0, MyN1), S.yA(i, 0, MyN1), S.zA(i, 0, MyN1), DEG2RAD, MyG, MyXo, MyYo)
                    Call PassDraw_WheelSectionToGRP(DP.GRP, S.WheelDiameter, S.WheelThick, 0.65 * S.WheelDiameter, S.xA(i, 1, MyN1), S.yA(i, 1, MyN1), S.zA(i, 1, MyN1), DEG2RAD, MyG, MyXo, MyYo)

                Else
                    ' A tandem axle splits each wheel into two, offset by 0.6 WheelThick along the
                    ' heading direction in plan. With THETA = 0 and WheelThick = 0.5, the X
                    ' offsets are +0.3 and -0.3.
                    XVinb(0) = S.xA(i, 0, MyN1) + 0.6 * S.WheelThick * Math.Cos(DEG2RAD) : YVinb(0) = S.yA(i, 0, MyN1) + 0.6 * S.WheelThick * Math.Sin(DEG2RAD)
                    XVinb(1) = S.xA(i, 0, MyN1) - 0.6 * S.WheelThick * Math.Cos(DEG2RAD) : YVinb(1) = S.yA(i, 0, MyN1) - 0.6 * S.WheelThick * Math.Sin(DEG2RAD)
                    XVinb(2) = S.xA(i, 1, MyN1) + 0.6 * S.WheelThick * Math.Cos(DEG2RAD) : YVinb(2) = S.yA(i, 1, MyN1) + 0.6 * S.WheelThick * Math.Sin(DEG2RAD)
                    XVinb(3) = S.xA(i, 1, MyN1) - 0.6 * S.WheelThick * Math.Cos(DEG2RAD) : YVinb(3) = S.yA(i, 1, MyN1) - 0.6 * S.WheelThick * Math.Sin(DEG2RAD)

                    Call PassDrawPlan_RectToGRP(DP.GRP, S.AxleWidth(i), S.WheelDiameter * 0.1, 0.5 * (S.xA(i, 0, MyN1) + S.xA(i, 1, MyN1)), S.zA(i, 0, MyN1) + 0.5 * S.WheelDiameter, 0, MyG, MyXo, MyYo)

                    For idx = 0 To 3
                        ' All four tandem wheels use the first wheel's elevation zA(i, 0).
                        Call PassDraw_WheelSectionToGRP(DP.GRP, S.WheelDiameter, S.WheelThick, 0.65 * S.WheelDiameter, XVinb(idx), YVinb(idx), S.zA(i, 0, MyN1), DEG2RAD, MyG, MyXo, MyYo)
                    Next idx

                End If


            Next i

            ' Close Figure
            DP.GRP.CloseFigure()

        End Sub

        ''' <summary>
        ''' Builds a separate closed quadrilateral DetectionPath for each slice of the sliding
        ''' surface and stores it on that slice.
        ''' </summary>
        Public Sub GenerateFromSlopeSurface(ByRef MyS As SlidingSurface, ByRef MyN1 As Integer, ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyG As GraphSetting, ByRef DS_Index As Integer)

            Dim iz As Integer, iy As Integer, iX As Integer
            Dim Xs1 As Integer, Ys1 As Integer, Xs2 As Integer, Ys2 As Integer
            Dim Xs3 As Integer, Ys3 As Integer, Xs4 As Integer, Ys4 As Integer
            Dim Xt1 As Integer, Yt1 As Integer, Xt2 As Integer, Yt2 As Integer
            Dim iSLice As Integer
            Try

                ' An empty Slices array has an upper bound of -1, so the loop does not run.
                iSLice = MyS.Slices.GetUpperBound(0)
                For iz = 0 To iSLice

                    ' Each slice gets a new DetectionPath tagged with DS_Index, the
                    ' sliding-surface type and the stage MyN1, replacing any earlier path on that
                    ' slice.
                    MyS.Slices(iz).DetectPath = New DetectionPath(DS_Index, NORNETO.DetectionTool.DetectableType.slidingSurface, 0, MyN1)

                    ' Uses the fixed (x - Xmin) and (Ymax - z) mapping. Ys1 and Ys2 are the base
                    ' ends, and Ys3 and Ys4 are the top ends at ZT2 and ZT1.
                    Xs1 = Xo + (MyS.Slices(iz).Xs1 - MyG.Xmin) * MyG.ScaleX
                    Xs2 = Xo + (MyS.Slices(iz).Xs2 - MyG.Xmin) * MyG.ScaleX
                    Ys1 = Yo + (MyG.Ymax - MyS.Slices(iz).Zs1) * MyG.ScaleY
                    Ys2 = Yo + (MyG.Ymax - MyS.Slices(iz).Zs2) * MyG.ScaleY
                    Ys3 = Yo + (MyG.Ymax - MyS.Slices(iz).ZT2) * MyG.ScaleY
                    Ys4 = Yo + (MyG.Ymax - MyS.Slices(iz).ZT1) * MyG.ScaleY
                    MyS.Slices(iz).DetectPath.GRP = New Drawing2D.GraphicsPath
                    MyS.Slices(iz).DetectPath.GRP.Reset()
                    ' Traces the base, up the right side, then across the top to the left.
                    ' CloseFigure then adds the left side.
                    MyS.Slices(iz).DetectPath.GRP.AddLine(Xs1, Ys1, Xs2, Ys2)
                    MyS.Slices(iz).DetectPath.GRP.AddLine(Xs2, Ys2, Xs2, Ys3)
                    MyS.Slices(iz).DetectPath.GRP.AddLine(Xs2, Ys3, Xs1, Ys4)
                    MyS.Slices(iz).DetectPath.GRP.CloseFigure()
                    ' Records the slice's own position in Slices as the path index.
                    MyS.Slices(iz).DetectPath.Index = iz

                Next iz

            Catch ex As Exception

                ' Exceptions are swallowed, so slices processed before a failure keep their new
                ' paths and later slices keep their old ones.
                Try


                Catch exx As Exception

                End Try
            End Try

        End Sub

    End Class


End Module
