' Draws slope-stability diagnostics: the force polygon for one slice onto a graph control, and,
' onto a GDI+ Graphics, the search regions, user-defined surfaces and the anchor for the
' assumptions text. All Graphics routines map a world point to pixels as Xo + (x - Xmin) * ScaleX
' and Yo + (Ymax - y) * ScaleY, so world elevation rises while screen y grows downward.
' DrawSlopeGrid and DrawSlopeCriticalAssumptions build the same rotated search rectangle with
' identical code, so a change to one must be copied to the other. Pixel values assigned to Integer
' variables are rounded by the implicit Double-to-Integer conversion.
Partial Module MOD_SlopeStabl
    ''' <summary>
    ''' Chains the forces acting on slice nI head to tail, one GraphCurve per force, so a balanced
    ''' slice closes back near the origin; right-side interslice terms use index nI + 1 and
    ''' left-side terms use nI.
    ''' </summary>
    Public Sub GenerateSliceForcePolygon(ByRef graph As correlationControl.CorrelationValuePicker, ByRef S As SlopeSurface, ByRef nI As Integer)
        Dim x(1) As Double, Y(1) As Double, L0 As correlationControl.GraphCurve, F As Double, beta As Double, ind As Integer
        Dim strUf As String = " " & MODprojectInfo.GeneralInfo.UnitF & "/" & MODprojectInfo.GeneralInfo.UnitL
        ' Angle of the slice's top line, from its right top point to its left top point; it sets
        ' the direction of the top water force below.
        beta = Mod_Math.FindAnglefromX(S.xt(nI + 1), S.ytR(nI + 1), S.xt(nI), S.ytL(nI))
        F = S.an(nI)

        ' The weight is drawn from (0, Wn) down to the origin, and every later segment starts
        ' where the previous one ended; for example, Wn = 100 and PySUP = 20 give (0,100)->(0,0),
        ' then (0,0)->(0,-20).
        x(0) = 0
        Y(0) = S.Wn(nI)

        x(1) = 0
        Y(1) = 0

        L0 = New correlationControl.GraphCurve("Weight= " & Math.Round(S.Wn(nI), 3) & strUf, Color.Violet, x, Y)
        graph.addCurve(L0)

        ' Optional forces are drawn only when nonzero; a zero force adds no curve and leaves the
        ' running end point where it was.
        If S.PySUP(nI) <> 0 Then
            'Vertical Support forces
            x(0) = x(1)
            Y(0) = Y(1)
            x(1) = x(0)
            Y(1) = Y(0) - S.PySUP(nI)
            L0 = New correlationControl.GraphCurve("Support force Y at slice base= " & Math.Round(S.PySUP(nI), 3) & strUf, Color.Violet, x, Y)
            graph.addCurve(L0)
        End If

        If S.PxSUP(nI) <> 0 Then
            'Horizontal Support forces
            x(0) = x(1)
            Y(0) = Y(1)
            x(1) = x(0) - S.PxSUP(nI)
            Y(1) = Y(0)
            L0 = New correlationControl.GraphCurve("Support Fx at slice base= " & Math.Round(S.PxSUP(nI), 3) & strUf, Color.Violet, x, Y)
            graph.addCurve(L0)
        End If

        If S.UtF(nI) <> 0 Then
            'surface water forces
            x(0) = x(1)
            Y(0) = Y(1)
            ' The top water force is split with sin and cos of beta, so it acts along the top
            ' line's normal rather than straight down.
            x(1) = x(0) - S.UtF(nI) * Math.Sin(beta)
            Y(1) = Y(0) - S.UtF(nI) * Math.Cos(beta)
            L0 = New correlationControl.GraphCurve("Top water force= " & Math.Round(S.UtF(nI), 3) & strUf, Color.Blue, x, Y)
            graph.addCurve(L0)
        End If

        If S.UlR(nI) <> 0 Then
            'lateral water force
            x(0) = x(1)
            Y(0) = Y(1)
            x(1) = x(1) - S.UlR(nI)
            Y(1) = Y(0)
            L0 = New correlationControl.GraphCurve("Right hor. water force= " & Math.Round(S.UlR(nI), 3) & strUf, Color.LightBlue, x, Y)
            graph.addCurve(L0)
        End If


        ' Right-side interslice forces are subtracted and left-side ones are added, so forces on
        ' the two faces of the slice point in opposite directions.
        If S.Pn(nI + 1) <> 0 Then
            'right lateral force
            x(0) = x(1)
            Y(0) = Y(1)
            x(1) = x(0) - S.Pn(nI + 1)
            Y(1) = Y(0)
            L0 = New correlationControl.GraphCurve("Right hor. Interslice force= " & Math.Round(S.Pn(nI + 1), 3) & strUf, Color.BurlyWood, x, Y)
            graph.addCurve(L0)
        End If

        If S.Tn(nI + 1) <> 0 Then
            'right vertical shears
            x(0) = x(1)
            Y(0) = Y(1)
            x(1) = x(0)
            Y(1) = Y(0) - S.Tn(nI + 1)
            L0 = New correlationControl.GraphCurve("Right vertical Interslice Shear= " & Math.Round(S.Tn(nI + 1), 3) & strUf, Color.BurlyWood, x, Y)
            graph.addCurve(L0)
        End If

        'Bottom Normal Reaction Force
        x(0) = x(1)
        Y(0) = Y(1)
        x(1) = x(0) + S.Nr(nI) * Math.Sin(S.an(nI))
        Y(1) = Y(0) + S.Nr(nI) * Math.Cos(S.an(nI))
        L0 = New correlationControl.GraphCurve("Normal slice reaction= " & Math.Round(S.Nr(nI), 3) & strUf, Color.Brown, x, Y)
        graph.addCurve(L0)

        If S.UlF(nI) <> 0 Then
            'left hor. water force
            x(0) = x(1)
            Y(0) = Y(1)
            x(1) = x(0) + S.UlF(nI)
            Y(1) = Y(0)
            L0 = New correlationControl.GraphCurve("Left hor. water force= " & Math.Round(S.UlF(nI), 3) & strUf, Color.Cyan, x, Y)
            graph.addCurve(L0)
        End If

        If S.Pn(nI) <> 0 Then
            'left hor. Interslice force
            x(0) = x(1)
            Y(0) = Y(1)
            x(1) = x(0) + S.Pn(nI)
            Y(1) = Y(0)
            L0 = New correlationControl.GraphCurve("Left hor. Interslice force= " & Math.Round(S.Pn(nI), 3) & strUf, Color.Brown, x, Y)
            graph.addCurve(L0)
        End If

        If S.Tn(nI) <> 0 Then
            'left vertical shears
            x(0) = x(1)
            Y(0) = Y(1)
            x(1) = x(0)
            Y(1) = Y(0) + S.Tn(nI)
            L0 = New correlationControl.GraphCurve("Left vertical Interslice Shear= " & Math.Round(S.Tn(nI), 3) & strUf, Color.BurlyWood, x, Y)
            graph.addCurve(L0)
        End If

        'Bottom mobilized shear forces
        x(0) = x(1)
        Y(0) = Y(1)
        ' Abs makes the horizontal direction depend only on DR_Side, while the vertical part keeps
        ' the sign of Tr * sin(F) * DR_Side; the segment is drawn even when Tr is zero.
        x(1) = x(0) + Math.Abs(S.Tr(nI) * Math.Cos(F)) * S.DR_Side
        Y(1) = Y(0) - S.Tr(nI) * Math.Sin(F) * S.DR_Side
        L0 = New correlationControl.GraphCurve("Bottom mobilized shear= " & Math.Round(S.Tr(nI), 3), Color.Red, x, Y)
        graph.addCurve(L0)

        'Bottom water force
        If S.UbF(nI) > 0 Then
            x(0) = x(1)
            Y(0) = Y(1)
            x(1) = x(0) + S.UbF(nI) * Math.Sin(F)
            Y(1) = Y(0) + S.UbF(nI) * Math.Cos(F)
            L0 = New correlationControl.GraphCurve("Bottom water force= " & Math.Round(S.UbF(nI), 3) & strUf, Color.Blue, x, Y)
            graph.addCurve(L0)
        End If

        'Surcharges on top of slice
        If S.Qy(nI) <> 0 Then
            x(0) = x(1)
            Y(0) = Y(1)
            x(1) = x(0)
            Y(1) = Y(0) - S.Qy(nI)
            L0 = New correlationControl.GraphCurve("Surcharge Z= " & Math.Round(S.Qy(nI), 3) & strUf, Color.Orange, x, Y)
            graph.addCurve(L0)
        End If

        If S.Qx(nI) <> 0 Then
            x(0) = x(1)
            Y(0) = Y(1)
            x(1) = x(0) + S.Qx(nI)
            Y(1) = Y(0)
            L0 = New correlationControl.GraphCurve("Surcharge X= " & Math.Round(S.Qx(nI), 3) & strUf, Color.Orange, x, Y)
            graph.addCurve(L0)
        End If

        'vertical Forces on ends of slice due to interslice phenomenon
        If S.DP(nI) <> 0 Then
            x(0) = x(1)
            Y(0) = Y(1)
            ' This segment ends on x = 0, so it runs horizontally back to the vertical axis; its
            ' length is the horizontal gap left, and DP only decides whether it is drawn and what
            ' the label shows.
            x(1) = 0
            Y(1) = Y(0)
            L0 = New correlationControl.GraphCurve("Delta Fx on Vertical ends= " & Math.Round(S.DP(nI), 3) & strUf, Color.Green, x, Y)
            graph.addCurve(L0)
        End If

        graph.XAxisTitle = "Horizontal Force" & strUf
        graph.YAxisTitle = "Vertical Force" & strUf
        ' F is shown in degrees, e.g. 0.5 rad becomes 28.65 deg.
        graph.GraphTitle = "Slope Stability Slice " & nI & ": Force Polygon, bot angle= " & Math.Round(F * 180 / Math.PI, 2) & "deg."

    End Sub
    ''' <summary>
    ''' Draws the search area for slip centres: a rotated rectangle outline with light grey nX by nY
    ''' grid lines, or a plus-shaped marker at one corner when a user surface or single centre is
    ''' used, plus optional coordinate labels or assumptions text.
    ''' </summary>
    Public Sub DrawSlopeGrid(ByRef g As System.Drawing.Graphics, ByRef SL As SlopeSearch, ByRef MyG As MODgraphs.GraphSetting, MyI As MODprojectInfo.ProjectInformation, ByVal Xo As Integer,
                             ByVal Yo As Integer, ByRef DS As MOD_DesignSections.DesignSection, ByRef Windex As Integer, ByRef OptionShowCoord As Boolean, ByRef MyFont As Font, ByRef ShowSlopeAssumptionsB As Boolean, ByRef MyN As Integer)
        Dim MyPen As New Pen(Color.DarkBlue, 1.0!), P(3) As Double, Q(3) As Double, X(3) As Integer, Y(3) As Integer, i As Integer, r As Integer,
            StepX As Integer, StepY As Integer, BeginX As Integer, BeginY As Integer, x0 As Integer, y0 As Integer, XL As Double, YT As Double, xR As Double, ZB As Double,
            H As Double, W As Double, ss As String, SP As Integer, INCRCT As Integer, rx As Double, DY As Double, slo As Double, Ly As Double, XStep As Double, YStep As Double
        Dim ScaleXc As Double = MyG.ScaleX
        Dim ScaleYc As Double = MyG.ScaleY
        Dim alpha As Double, D As Double
        Dim CC As SlopePoint
        ' In relative mode the corners are offsets from the selected wall's X and Top, and W and H
        ' are the diagonal D resolved along the rotated axes through alpha.
        If Not SL.UseExactCoordinates Then
            XL = DS.MyWall(Windex).X + SL.xL
            xR = DS.MyWall(Windex).X + SL.xR
            YT = DS.MyWall(Windex).Top + SL.yT
            ZB = DS.MyWall(Windex).Top + SL.yB
            alpha = Mod_Math.FindAnglefromX(xR, ZB, XL, YT)
            alpha = alpha - Math.PI * 1.5 + SL.Rotation * Math.PI / 180
            D = System.Math.Sqrt((xR - XL) ^ 2 + (ZB - YT) ^ 2)
            W = D * Math.Sin(alpha)
            H = -D * Math.Cos(alpha)
        Else
            XL = SL.Xc
            xR = XL + SL.DXX
            YT = SL.Yc
            ZB = YT + SL.DZZ
            H = ZB - YT
            W = xR - XL
        End If

        ' Corners run 0 top-left, 1 top-right, 2 bottom-right, 3 bottom-left before rotation; H is
        ' added to YT, so a negative H places corners 2 and 3 below the top edge.
        P(0) = XL
        Q(0) = YT
        P(1) = XL + W
        Q(1) = Q(0)
        P(2) = P(1)
        Q(2) = YT + H
        P(3) = P(0)
        Q(3) = YT + H
        ' The rotation uses corner 0 as its pivot, so P(0), Q(0) are passed in as the centre of
        ' rotation.
        slo = -SL.Rotation * Math.PI / 180
        Rotate_CoordinatesMult(P, Q, P(0), Q(0), slo)
        i = 0

        Dim gp As New System.Drawing.Drawing2D.GraphicsPath()


        If Not SL.UseUserSurface AndAlso Not SL.UseSingleCenter Then
            X(i) = Xo + (P(i) - MyG.Xmin) * ScaleXc
            Y(i) = Yo + (MyG.Ymax - Q(i)) * ScaleYc
            For i = 1 To 3
                X(i) = Xo + (P(i) - MyG.Xmin) * ScaleXc
                Y(i) = Yo + (MyG.Ymax - Q(i)) * ScaleYc
                ' Only three edges go into the path; CloseAllFigures later adds the edge from
                ' corner 3 back to corner 0.
                gp.AddLine(X(i - 1), Y(i - 1), X(i), Y(i))
            Next

            ' DY and Ly hold the pixel step of one cell along edge 0->1; each interior line runs
            ' from that edge to the matching point on edge 3->2.
            DY = (X(1) - X(0)) / SL.nX
            Ly = (Y(1) - Y(0)) / SL.nX
            H = System.Math.Sqrt(DY ^ 2 + Ly ^ 2)

            ' Grid lines are skipped when a cell is 4 pixels or less across, so a dense grid does
            ' not fill the rectangle; e.g. a 40-pixel edge with nX = 10 gives spacing 4 and no
            ' lines.
            If H > 4 Then
                For r = 1 To SL.nX - 1
                    BeginX = X(0) + DY * r
                    BeginY = Y(0) + Ly * r
                    x0 = X(3) + DY * r
                    y0 = Y(3) + Ly * r
                    g.DrawLine(Pens.LightGray, BeginX, BeginY, x0, y0)
                Next
            End If

            DY = (X(3) - X(0)) / SL.nY
            Ly = (Y(3) - Y(0)) / SL.nY
            H = System.Math.Sqrt(DY ^ 2 + Ly ^ 2)

            If H > 4 Then
                For r = 1 To SL.nY - 1
                    BeginX = X(0) + DY * r
                    BeginY = Y(0) + Ly * r
                    x0 = X(1) + DY * r
                    y0 = Y(1) + Ly * r
                    g.DrawLine(Pens.LightGray, BeginX, BeginY, x0, y0)
                Next
            End If
            If OptionShowCoord Then
                i = 0
                ' Corner 0 is labelled to its left, shifted by the measured text width plus 10
                ' pixels; corner 2 is labelled to its right.
                ss = "(" & System.Math.Round(P(i), 3) & ", " & System.Math.Round(Q(i), 3) & ")"
                SP = g.MeasureString(ss, MyFont, 100).ToSize.Width
                SP = SP + 10
                g.DrawString(ss, MyFont, Brushes.Black, X(i) - SP, Y(i) - 5)

                i = 2
                ss = "(" & System.Math.Round(P(i), 3) & ", " & System.Math.Round(Q(i), 3) & ")"
                g.DrawString(ss, MyFont, Brushes.Black, X(i) + 10, Y(i) - 5)
            End If
        Else
            'User wants to draw a number of endpoint limits for only center of slip surfaces (all radii drawn at each center)
            r = 5
            ' Twelve points trace a plus sign centred on corner 0, with arms reaching r = 5 pixels
            ' and 1 pixel to each side of the centre line.
            Dim Pts(11) As Point ' Initialize an array of points.
            x0 = Xo + (P(i) - MyG.Xmin) * ScaleXc
            y0 = Yo + (MyG.Ymax - Q(i)) * ScaleYc
            Pts(0).X = x0 - 1
            Pts(0).Y = y0 - 1

            Pts(1).X = x0 - 1
            Pts(1).Y = y0 - r
            Pts(2).X = x0 + 1
            Pts(2).Y = Pts(1).Y
            Pts(3).X = Pts(2).X
            Pts(3).Y = Pts(0).Y

            Pts(4).X = x0 + r
            Pts(4).Y = Pts(3).Y
            Pts(5).X = Pts(4).X
            Pts(5).Y = y0 + 1
            Pts(6).X = Pts(2).X
            Pts(6).Y = Pts(5).Y
            Pts(7).X = Pts(2).X
            Pts(7).Y = y0 + r
            Pts(8).X = Pts(0).X
            Pts(8).Y = Pts(7).Y
            Pts(9).X = Pts(0).X
            Pts(9).Y = y0 + 1

            Pts(10).X = x0 - r
            Pts(10).Y = Pts(9).Y
            Pts(11).X = Pts(10).X
            Pts(11).Y = Pts(0).Y

            gp.AddLines(Pts)


            ' When the assumptions text is requested, it replaces the coordinate label.
            If OptionShowCoord And Not ShowSlopeAssumptionsB Then
                i = 0
                ss = "(" & System.Math.Round(P(i), 3) & ", " & System.Math.Round(Q(i), 3) & ")"
                SP = g.MeasureString(ss, MyFont, 100).ToSize.Width
                SP = SP + 10
                g.DrawString(ss, MyFont, Brushes.Black, x0 - SP, y0)
            ElseIf ShowSlopeAssumptionsB Then
                ' XL, YT equal corner 0 because corner 0 is the rotation pivot; the text is placed
                ' 20 pixels right of and above the marker.
                CC.X = XL
                CC.Y = YT
                x0 = x0 + 20
                y0 = y0 - 20
                DrawSlopeGeneralAssumptionsBase(g, CC, SL, MyG, MyFont, x0, y0, DS, MyN)

            End If
        End If

        gp.CloseAllFigures()


        ' The outline is drawn after the grid lines, so it stays on top of them.
        g.DrawPath(MyPen, gp)
        gp.Dispose()
        MyPen.Dispose()

    End Sub
    ''' <summary>
    ''' Draws the range of trial radii as a dimension line with nR + 1 dots, from the start point to
    ''' the finish point below a centre (L, Z) taken from the search settings.
    ''' </summary>
    Public Sub DrawSlopeCircleRegion(ByRef g As System.Drawing.Graphics, ByRef SL As SlopeSearch, ByRef MyN As Integer, ByRef MyG As MODgraphs.GraphSetting, MyI As MODprojectInfo.ProjectInformation, ByVal Xo As Integer,
                             ByVal Yo As Integer, ByRef DS As MOD_DesignSections.DesignSection, ByRef Windex As Integer, ByRef MyFont As Font, ByRef OptionShowCoord As Boolean)
        Dim L As Double, Z As Double, r As Double, rSmall As Double, SmallX As Double, SmallY As Double, bigX As Double, BigY As Double
        If Not SL.UseExactCoordinates Then
            L = DS.MyWall(Windex).X + SL.xL
            Z = DS.MyWall(Windex).Top + SL.yT
        Else
            L = SL.Xc
            Z = SL.Yc
        End If
        Dim DX As Double, DY As Double, xStep As Double, yStep As Double

        ' As the names stand, (SmallX, bigX) is the world x, y of the start point and (SmallY,
        ' BigY) the world x, y of the finish point.
        If SL.UseRadiiPoints Then
            rSmall = System.Math.Sqrt((SL.RPstart.X - L) ^ 2 + (SL.RPstart.Y - Z) ^ 2)
            r = System.Math.Sqrt((SL.RPfinish.X - L) ^ 2 + (SL.RPfinish.Y - Z) ^ 2)
            yStep = (r - rSmall) / SL.nR
            SmallX = SL.RPstart.X
            bigX = SL.RPstart.Y
            SmallY = SL.RPfinish.X
            BigY = SL.RPfinish.Y
        Else
            ' Start type 0 places the start point below the wall Top by L plus Rs_FromBot, and
            ' type 1 below the elevation EL at iExc(MyN) by Rs_FromSub; both sit at the wall's X.
            If (Not SL.UseSingleRadius) And (Not SL.UseExactRadius) Then
                Select Case SL.R_StartType
                    Case 0
                        rSmall = System.Math.Sqrt((L - DS.MyWall(Windex).X) ^ 2 + (Z - (DS.MyWall(Windex).Top - DS.MyWall(Windex).L - SL.Rs_FromBot)) ^ 2)
                        SmallX = DS.MyWall(Windex).X
                        bigX = DS.MyWall(Windex).Top - DS.MyWall(Windex).L - SL.Rs_FromBot
                    Case 1
                        rSmall = System.Math.Sqrt((L - DS.MyWall(Windex).X) ^ 2 + (Z - (DS.MyWall(Windex).EL(DS.MyWall(Windex).iExc(MyN)) - SL.Rs_FromSub)) ^ 2)
                        SmallX = DS.MyWall(Windex).X
                        bigX = DS.MyWall(Windex).EL(DS.MyWall(Windex).iExc(MyN)) - SL.Rs_FromSub
                End Select
                Select Case SL.R_FinType
                    Case 0
                        r = System.Math.Sqrt((L - DS.MyWall(Windex).X) ^ 2 + (Z - DS.ProjectInfo.Bottom) ^ 2)
                        BigY = DS.ProjectInfo.Bottom
                    Case 1
                        ' Finish type 1 extends the start radius by Rf_StrP and moves the finish
                        ' point down by the same amount from the start elevation.
                        r = rSmall + SL.Rf_StrP
                        BigY = bigX - SL.Rf_StrP
                    Case 2
                        r = System.Math.Sqrt((L - DS.MyWall(Windex).X) ^ 2 + (Z - SL.Rf_EL) ^ 2)
                        BigY = SL.Rf_EL
                End Select
                yStep = (r - rSmall) / SL.nR
                ' Outside radii-point mode the finish point is put on the same x as the start
                ' point.
                SmallY = SmallX
            Else
                ' With exact radii both points lie straight below the centre; with a single radius
                ' both points coincide at Z - rSingle.
                If SL.UseExactRadius Then
                    rSmall = SL.R_Start
                    r = SL.R_Fin
                    SmallX = L
                    bigX = Z - rSmall
                    SmallY = L
                    BigY = Z - r
                    yStep = (r - rSmall) / SL.nR
                Else
                    rSmall = SL.rSingle
                    yStep = 0.0#
                    SmallX = L
                    bigX = Z - rSmall
                    SmallY = L
                    BigY = Z - rSmall
                End If
            End If
        End If

        Dim MyPen2 As New Pen(Color.DarkGreen, 1.0!)
        Dim i As Integer


        ' The labels are built from world values first, because the same variables are overwritten
        ' with pixel values next.
        Dim str1 As String = "(" & Math.Round(SmallX, 3) & ", " & Math.Round(bigX, 3) & ")"
        Dim str2 As String = "(" & Math.Round(SmallY, 3) & ", " & Math.Round(BigY, 3) & ")"


        SmallX = Xo + (SmallX - MyG.Xmin) * MyG.ScaleX
        SmallY = Xo + (SmallY - MyG.Xmin) * MyG.ScaleX

        bigX = Yo + (MyG.Ymax - bigX) * MyG.ScaleY
        BigY = Yo + (MyG.Ymax - BigY) * MyG.ScaleY

        MODgraphs.DrawDimension(g, SmallX, bigX, SmallY, BigY, 10, 0, " ", Color.DarkGreen, MyFontSmall)




        DX = (SmallY - SmallX)
        DY = (BigY - bigX)
        Dim x0 As Integer, y0 As Integer
        ' Dots are placed at both ends and every step between; e.g. nR = 4 from pixel y 50 to 130
        ' puts dots at 50, 70, 90, 110 and 130, each shifted by 1 to centre the 2-pixel ellipse.
        For i = 0 To SL.nR
            x0 = SmallX + i * DX / SL.nR - 1
            y0 = bigX + i * DY / SL.nR - 1
            g.DrawEllipse(MyPen2, x0, y0, 2, 2)
        Next

        If OptionShowCoord Then
            g.DrawString(str1, MyFont, Brushes.Black, SmallX + 5, bigX)
            g.DrawString(str2, MyFont, Brushes.Black, SmallY + 5, BigY)
        End If
        MyPen2.Dispose()




    End Sub
    ''' <summary>
    ''' Draws the block search segment between BL_PT1 and BL_PT2 as a dimension line with division
    ''' dots and optional end labels.
    ''' </summary>
    Public Sub DrawSlopeBlockRegion(ByRef g As System.Drawing.Graphics, ByRef SL As SlopeSearch, ByRef MyN As Integer, ByRef MyG As MODgraphs.GraphSetting, MyI As MODprojectInfo.ProjectInformation, ByVal Xo As Integer,
                             ByVal Yo As Integer, ByRef DS As MOD_DesignSections.DesignSection, ByRef Windex As Integer, ByRef MyFont As Font, ByRef OptionShowCoord As Boolean)
        Dim smallX As Double = SL.BL_PT1.X
        Dim SmallY As Double = SL.BL_PT1.Y
        Dim bigX As Double = SL.BL_PT2.X
        Dim BigY As Double = SL.BL_PT2.Y

        Dim MyPen As New Pen(Color.DarkGreen, 1.0!)

        smallX = Xo + (smallX - MyG.Xmin) * MyG.ScaleX
        bigX = Xo + (bigX - MyG.Xmin) * MyG.ScaleX

        SmallY = Yo + (MyG.Ymax - SmallY) * MyG.ScaleY
        BigY = Yo + (MyG.Ymax - BigY) * MyG.ScaleY

        MODgraphs.DrawDimension(g, smallX, SmallY, bigX, BigY, 10, 0, " ", Color.DarkGreen, MyFontSmall)
        Dim xstep As Double = bigX - smallX, ystep As Double = BigY - SmallY
        Dim i As Integer
        ' Only interior division points are marked, so BL_Ndiv = 4 gives 3 dots at 1/4, 1/2 and
        ' 3/4 of the segment, and BL_Ndiv of 1 or less gives none.
        If SL.BL_Ndiv > 1 Then
            Dim x0 As Integer, y0 As Integer

            For i = 1 To SL.BL_Ndiv - 1
                x0 = smallX + i * xstep / SL.BL_Ndiv - 1
                y0 = SmallY + i * ystep / SL.BL_Ndiv - 1
                g.DrawEllipse(MyPen, x0, y0, 2, 2)
            Next
        End If

        If OptionShowCoord Then
            Dim str1 As String = "(" & Math.Round(SL.BL_PT1.X, 3) & ", " & Math.Round(SL.BL_PT1.Y, 3) & ")"
            Dim d As Integer = g.MeasureString(str1, MyFont, 100).ToSize.Width
            d = d + 10
            ' The first point's label sits to its left by its measured width plus 10 pixels, and
            ' the second point's label sits to its right, so the two do not cover the line.
            g.DrawString(str1, MyFont, Brushes.Black, smallX - d, SmallY + 5)
            str1 = "(" & Math.Round(SL.BL_PT2.X, 3) & ", " & Math.Round(SL.BL_PT2.Y, 3) & ")"
            g.DrawString(str1, MyFont, Brushes.Black, bigX + 5, BigY + 5)
        End If
        MyPen.Dispose()
    End Sub
    ''' <summary>
    ''' Draws the stage's user-defined slip surfaces as dashed red lines, but only when the stage
    ''' analyses slope stability, the first search region uses user surfaces, and the surface array
    ''' exists.
    ''' </summary>
    Public Sub DrawCustomSlopeSurfaces(ByRef g As System.Drawing.Graphics, ByRef DS As MOD_DesignSections.DesignSection, ByRef MyN As Integer, ByRef MyG As MODgraphs.GraphSetting, MyI As MODprojectInfo.ProjectInformation, ByVal Xo As Integer,
                               ByVal Yo As Integer)
        If Not DS.Stages(MyN).AnalyzeSlopeStability Then
            Exit Sub
        Else
            If Not DS.SlopeSR(0).UseUserSurface Then
                Exit Sub
            End If
            If DS.Stages(MyN).CustomSlopeSurface Is Nothing Then
                Exit Sub
            End If
        End If
        ' Any error, such as one surface failing to draw, is ignored and the loop continues with
        ' the next statement.
        On Error Resume Next

        Dim nSurf As Integer = DS.Stages(MyN).CustomSlopeSurface.GetUpperBound(0), k As Integer
        Dim MyPen As New Pen(Color.Red, 1.0!)
        MyPen.DashStyle = Drawing2D.DashStyle.Dash

        For k = 0 To nSurf
            DS.Stages(MyN).CustomSlopeSurface(k).Draw(g, Xo, Yo, MyG, MyPen)
        Next
        MyPen.Dispose()
    End Sub
    ''' <summary>
    ''' Works out a screen anchor for the critical assumptions text from the search rectangle, then
    ''' hands drawing to DrawSlopeCriticalAssumptionsBase; any error jumps to L1 and ends the
    ''' routine without drawing.
    ''' </summary>
    Public Sub DrawSlopeCriticalAssumptions(ByRef g As System.Drawing.Graphics, ByRef SLP As SlopePoint, ByRef SL As SlopeSearch, ByRef SF As SlidingSurface, ByRef DS As MOD_DesignSections.DesignSection, ByRef Windex As Integer, ByRef MyG As MODgraphs.GraphSetting, ByRef MyFont As Font, ByRef Xo As Integer, ByRef Yo As Integer, ByRef MyN As Integer)

        On Error GoTo L1
        Dim P(3) As Double, Q(3) As Double, X(3) As Integer, Y(3) As Integer, i As Integer, r As Integer, SP As Integer,
            StepX As Integer, StepY As Integer, BeginX As Integer, BeginY As Integer, x0 As Integer, y0 As Integer, XL As Double, YT As Double, xR As Double, ZB As Double,
             H As Double, W As Double, ss As String, INCRCT As Integer, rx As Double, DY As Double, slo As Double, Ly As Double, XStep As Double, YStep As Double
        Dim MyPen As New Pen(Color.DarkBlue, 1.0!)
        Dim ScaleXc As Double = MyG.ScaleX
        Dim ScaleYc As Double = MyG.ScaleY
        Dim alpha As Double, D As Double

        ' Same rectangle construction as DrawSlopeGrid; both must give the same corners so that
        ' the text lines up with the drawn grid.
        If Not SL.UseExactCoordinates Then
            XL = DS.MyWall(Windex).X + SL.xL
            xR = DS.MyWall(Windex).X + SL.xR
            YT = DS.MyWall(Windex).Top + SL.yT
            ZB = DS.MyWall(Windex).Top + SL.yB
            alpha = Mod_Math.FindAnglefromX(xR, ZB, XL, YT)
            alpha = alpha - Math.PI * 1.5 + SL.Rotation * Math.PI / 180
            D = System.Math.Sqrt((xR - XL) ^ 2 + (ZB - YT) ^ 2)
            W = D * Math.Sin(alpha)
            H = -D * Math.Cos(alpha)
        Else
            XL = SL.Xc
            xR = XL + SL.DXX
            YT = SL.Yc
            ZB = YT + SL.DZZ
            H = ZB - YT
            W = xR - XL
        End If

        P(0) = XL
        Q(0) = YT
        P(1) = XL + W
        Q(1) = Q(0)
        P(2) = P(1)
        Q(2) = YT + H
        P(3) = P(0)
        Q(3) = YT + H
        slo = -SL.Rotation * Math.PI / 180
        Rotate_CoordinatesMult(P, Q, P(0), Q(0), slo)

        i = 0

        ' For user surfaces no anchor is computed, so StepX and StepY keep their Integer default
        ' of 0.
        If SL.UseUserSurface Then
        Else
            If Not SL.UseSingleCenter Then


                X(i) = Xo + (P(i) - MyG.Xmin) * ScaleXc
                Y(i) = Yo + (MyG.Ymax - Q(i)) * ScaleYc
                ' The anchor takes the rightmost corner x and the topmost screen y (the smallest
                ' value) over all four corners, then moves 25 pixels right, placing the text
                ' beside the grid's upper right.
                StepX = X(i)
                StepY = Y(i)
                For i = 1 To 3
                    X(i) = Xo + (P(i) - MyG.Xmin) * ScaleXc
                    Y(i) = Yo + (MyG.Ymax - Q(i)) * ScaleYc
                    StepX = System.Math.Max(StepX, X(i))
                    StepY = System.Math.Min(Y(i), StepY)
                Next
                StepX = StepX + 25

            Else
                'User wants to draw a number of endpoint limits for only center of slip surfaces (all radii drawn at each center)
                StepX = Xo + (P(i) - MyG.Xmin) * ScaleXc
                ' For a single centre the text starts at corner 0, 10 pixels lower on screen.
                StepY = Yo + (MyG.Ymax - Q(i)) * ScaleYc + 10
            End If
        End If

        DrawSlopeCriticalAssumptionsBase(g, SLP, SL, SF, MyG, MyFont, StepX, StepY, DS, MyN)


L1:
    End Sub

End Module
