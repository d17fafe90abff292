' Draws analysis results for walls of type RT_Wall and sets up the result axes above them, in
' screen pixels on a System.Drawing Graphics. Draw_VerticalQy_RT_Wall turns each row of R.RL into
' a red polyline of qy values offset from the point positions, with labelled arrows.
' Set_RT_Wall_ResultScale works out a pixels-per-unit factor from the room around the wall.
' B_RT_Wall returns an angle in radians for one row. Draw_MyXaxis_RT_Wall fills one GraphSetting
' per active result type, calling Set_RT_Wall_ResultScale for wall type 7, then draws the axes
' stacked above the wall. All of them read module-level flags such as DrawMyResults, LangNumber
' and Show_Envelopes.
Option Strict Off
Option Explicit On
Imports System.Math
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraPrinting.Control

Partial Module MOD_RT_WALL

    ''' <summary>
    ''' Maps model coordinates to pixels as x = Xo + (x - Xmin)*ScaleX and y = Yo + (Ymax -
    ''' y)*ScaleY. Each result point is then moved vertically by |qy|*SCLDraw*yDir, so only the sign
    ''' of yDir picks the side of the offset. Points with yDir 0 are skipped. Nothing is drawn
    ''' unless MyG.ReverseY is True, but the pen, brushes and font are disposed either way.
    ''' </summary>
    Public Sub Draw_VerticalQy_RT_Wall(ByRef g As System.Drawing.Graphics, _
                                        ByVal MyN As Integer, _
                                        ByRef MyWW As Wall, _
                                        ByRef R As RT_Wall, _
                                        ByVal MyG As GraphSetting, _
                                        ByVal SCLDraw As Double, _
                                        ByVal Xo As Double, ByVal Yo As Double)

        '************************************************************
        'This Sub disegna il diagramma delle Qy
        'applicate agli elementi, a partire 
        'dai risultati ottenuti nel RISOLUTORE
        '************************************************************
        Dim jj As Integer
        Dim k As Integer, k1 As Integer
        ' ERe sets how often an arrow is drawn along a row: every tenth plotted point. ERi counts
        ' the points plotted since the last arrow.
        Dim ERe As Integer = 10, ERi As Integer
        Dim XR As Double
        Dim YR As Double
        Dim X_Origin_A As Integer, Y_Origin_A As Integer
        Dim X_Origin_B As Integer, Y_Origin_B As Integer
        Dim X_EndPoint_A As Integer, Y_EndPoint_A As Integer
        Dim X_EndPoint_B As Integer, Y_EndPoint_B As Integer
        Dim myArrow As System.Drawing.Pen
        ' A red pen one pixel wide draws the polyline segments between consecutive plotted points.
        myArrow = New System.Drawing.Pen(System.Drawing.Color.Red)
        myArrow.Width = 1
        Dim MySign As Integer
        Dim Xp_E As Integer, Yp_E As Integer
        Dim Xp_I As Integer, Yp_I As Integer
        Dim X_Prec As Integer, Y_Prec As Integer
        Dim X_Act As Integer, Y_Act As Integer
        Dim i_Tirante As Integer
        Dim W As Integer
        Dim jIndex As Integer
        Dim hj As Integer
        Dim MyFont As System.Drawing.Font
        Dim MyBrush As System.Drawing.SolidBrush
        Dim MyBrushArrow As System.Drawing.SolidBrush
        Dim MyArrowLength As Integer
        Dim MyValue As Double
        Dim MyDeci As Integer
        Dim XEL As Double
        Dim YEL As Double
        Dim XAxisPos As Integer
        Dim L_Wall As Integer
        Dim H_Wall As Integer
        Dim d_origin As Integer, h_origin As Integer
        Dim dEL As Integer, hEL As Integer
        Dim di As Integer, hi As Integer
        Dim MyScaleXA As Double
        Dim MyScaleYA As Double
        Dim MyScaleXB As Double
        Dim MyScaleYB As Double
        'special case for RIGID WALL 
        Dim MyWidth As Integer
        Dim MyHeight As Integer
        'End special case

        MyBrush = New System.Drawing.SolidBrush(Drawing.Color.Red)
        MyBrushArrow = New System.Drawing.SolidBrush(Drawing.Color.Red)
        MyFont = New System.Drawing.Font("Arial", 8, Drawing.FontStyle.Regular)

        ' Both the A and B scale pairs take the same values from MyG.
        MyScaleXA = MyG.ScaleX
        MyScaleYA = MyG.ScaleY
        MyScaleXB = MyG.ScaleX
        MyScaleYB = MyG.ScaleY
        ' All drawing happens inside this branch, so a graph with ReverseY False gets no qy
        ' diagram.
        If MyG.ReverseY Then
            ' The wall top and the wall X are mapped into pixels with the same formula used for
            ' the result points.
            h_origin = Yo + (MyG.Ymax - MyWW.Top) * MyScaleYA 'in basso a sinistra
            d_origin = Xo + (MyWW.X - MyG.Xmin) * MyScaleXA 'in basso a sinistra

            hi = Yo + (MyG.Ymax - MyWW.L) * MyScaleYA 'hi: in alto a sinistra
            di = d_origin

            MyWidth = MyWW.W * MyScaleXA
            L_Wall = MyWW.L * MyScaleYA

            ' The wall width in pixels is kept at 5 or more. For example, W = 0.3 at ScaleX 10
            ' gives 3, which becomes 5.
            MyWidth = Max(5, MyWidth)

            ' Any exception, for example an index beyond the bounds of xp, yp, qy or yDir, ends
            ' all remaining drawing silently. Disposal after End Try still runs.
            Try
                Xp_E = d_origin
                Yp_E = h_origin
                ' Each element of R.RL is drawn as its own polyline, from index 0 up to np.
                For jIndex = 0 To R.RL.GetUpperBound(0)
                    jj = 0

                    ' Worked example: Yo 50, Ymax 10, yp 4, ScaleY 20 gives a base of 50 + 6*20 =
                    ' 170. Then qy -2.5, SCLDraw 4 and yDir -1 give 170 + 2.5*4*(-1) = 160. The
                    ' result is assigned to an Integer, so it is rounded to a whole pixel.
                    Yp_E = Yo + (MyG.Ymax - R.RL(jIndex).yp(jj)) * MyScaleYA + Abs(R.RL(jIndex).qy(jj, MyN)) * SCLDraw * R.RL(jIndex).yDir(jj)
                    Xp_E = Xo + (R.RL(jIndex).xp(jj) - MyG.Xmin) * MyScaleXA

                    ERi = 0
                    ' For point 0 the arrow runs from the offset point back to the unoffset point
                    ' at the same x. Its label is qy rounded to 3 decimals.
                    If R.RL(jIndex).yDir(jj) <> 0 Then
                        Xp_I = Xp_E
                        Yp_I = Yo + (MyG.Ymax - R.RL(jIndex).yp(jj)) * MyScaleYA
                        Call Draw_Arrow_FromTo(g, _
                                           Xp_E, Yp_E, _
                                           Xp_I, Yp_I, _
                                           Math.Round(R.RL(jIndex).qy(jj, MyN), 3), _
                                           False, _
                                        System.Drawing.Color.Red, _
                                        MyFont, _
                                        MyBrushArrow)
                    End If

                    ' Xp_E/Yp_E always hold the last plotted point. Points with yDir 0 are passed
                    ' over, so the line runs straight across them to the next nonzero point.
                    For jj = 1 To R.RL(jIndex).np
                        If R.RL(jIndex).yDir(jj) <> 0 Then
                            ERi = ERi + 1
                            Y_Act = Yo + (MyG.Ymax - R.RL(jIndex).yp(jj)) * MyScaleYA + Abs(R.RL(jIndex).qy(jj, MyN)) * SCLDraw * R.RL(jIndex).yDir(jj)
                            X_Act = Xo + (R.RL(jIndex).xp(jj) - MyG.Xmin) * MyScaleXA
                            g.DrawLine(myArrow, Xp_E, Yp_E, X_Act, Y_Act)

                            Xp_E = X_Act
                            Yp_E = Y_Act
                            ' With all points plotted, arrows fall at points 10, 20 and so on. The
                            ' counter restarts after each arrow.
                            If ERi = ERe Then
                                Xp_I = Xp_E
                                Yp_I = Yo + (MyG.Ymax - R.RL(jIndex).yp(jj)) * MyScaleYA
                                Call Draw_Arrow_FromTo(g, _
                                                       Xp_E, Yp_E, _
                                                       Xp_I, Yp_I, _
                                                       Math.Round(R.RL(jIndex).qy(jj, MyN), 3), _
                                                       False, _
                                                       System.Drawing.Color.Red, _
                                                       MyFont, _
                                                       MyBrushArrow)

                                ERi = 0
                            End If
                        End If
                    Next jj
                    ' The last point np also gets an arrow when its yDir is nonzero. X_Act is then
                    ' that point's x, because it was the last one plotted in the loop.
                    jj = R.RL(jIndex).np
                    If R.RL(jIndex).yDir(jj) <> 0 Then
                        Xp_I = X_Act
                        Yp_I = Yo + (MyG.Ymax - R.RL(jIndex).yp(jj)) * MyScaleYA
                        Call Draw_Arrow_FromTo(g, _
                                               Xp_E, Yp_E, _
                                               Xp_I, Yp_I, _
                                               Math.Round(R.RL(jIndex).qy(jj, MyN), 3), _
                                               False, _
                                               System.Drawing.Color.Red, _
                                               MyFont, _
                                               MyBrushArrow)
                    End If
                Next jIndex
            Catch ex As Exception

            End Try
        End If
        ' Releases the GDI objects created above on both the ReverseY and the non-ReverseY path.
        myArrow.Dispose()
        MyBrush.Dispose()
        MyBrushArrow.Dispose()
        MyFont.Dispose()
    End Sub
    ''' <summary>
    ''' Gives a pixels-per-unit factor for result diagrams. It takes the smaller of two values: half
    ''' the horizontal room outside the wall divided by the largest stress/displacement value, and
    ''' half the vertical room above or below it divided by the largest sy value. ValMax is set
    ''' ByRef to the larger of the two maxima. Any exception makes the function return 1 and leaves
    ''' ValMax unchanged.
    ''' </summary>
    Public Function Set_RT_Wall_ResultScale(ByRef MyN As Integer, _
                                            ByRef R As RT_Wall, _
                                            ByRef ST As Stage, _
                                            ByRef MyGS As GraphSetting, _
                                            ByRef MyI As ProjectInformation, _
                                            ByRef ValMax As Double) As Double
        '*************************************************************************
        'Lo scopo della Sub è visualizzare correttamente i risultati osservando
        'che supporti e arpioni posti alle estremità del diaframma, possono avere
        'meno di 1.5 metri di spazio disponibile nelle aree ESTERNE alla paratia
        '*************************************************************************
        Dim jIndex As Integer
        Dim k1 As Integer
        Dim YP_EL_Max As Object, YF_EL_Max As Object
        Dim MaxScaleN As Double
        Dim N_Ordinate As Integer
        Dim MaxScale As Double
        Dim MaxScaleV As Double
        Dim MyScaleX As Double
        Dim MyScaleY As Double
        Dim FreeSpace As Double
        Dim MyMargin As Double
        Dim RTw_x0 As Double
        Dim RTw_B As Double
        Dim RTw_y0 As Double
        Dim RTw_H As Double
        Try
            MyScaleX = MyGS.ScaleX
            MyScaleY = MyGS.ScaleY
            MaxScaleN = 1
            ' Only half of the free space is used for the diagrams.
            MyMargin = 0.5

            N_Ordinate = R.RL.GetUpperBound(0)
            'N. Elementi
            RTw_x0 = R.x(0)
            RTw_B = R.x(0) + R.B
            RTw_y0 = R.y(0)
            RTw_H = RTw_y0 + R.H

            ' For each element, only the first entry and the last one (index k1, taken from xp's
            ' upper bound) of sxi, sxj, sy and up are compared. Values are compared with their
            ' sign, not their absolute value. sxi, sxj and up feed YP_EL_Max, while sy feeds
            ' YF_EL_Max.
            For jIndex = 0 To N_Ordinate
                k1 = R.RL(jIndex).xp.GetUpperBound(0)
                YP_EL_Max = Max(R.RL(jIndex).sxi(0, MyN), YP_EL_Max)
                YP_EL_Max = Max(YP_EL_Max, R.RL(jIndex).sxi(k1, MyN))
                YP_EL_Max = Max(R.RL(jIndex).sxj(0, MyN), YP_EL_Max)
                YP_EL_Max = Max(YP_EL_Max, R.RL(jIndex).sxj(k1, MyN))

                YF_EL_Max = Max(R.RL(jIndex).sy(0, MyN), YF_EL_Max)
                YF_EL_Max = Max(YF_EL_Max, R.RL(jIndex).sy(k1, MyN))

                YP_EL_Max = Max(R.RL(jIndex).up(0, MyN), YP_EL_Max)
                YP_EL_Max = Max(YP_EL_Max, R.RL(jIndex).up(k1, MyN))
            Next jIndex

            'RECUPERO SPAZIO ESTERNO SUPPORTI
            FreeSpace = RTw_x0 - Max(ST.SurfaceL(0).X, MyI.Left)
            ' The horizontal room is the smaller of the left gap and the right gap. The left gap
            ' is from the larger of the first left surface X and MyI.Left up to the wall. The
            ' right gap is from the wall's right edge up to the smaller of the last right surface
            ' X and MyI.Right. Example: x0 5, surface 0, Left -2 gives 5. Right surface 20, Right
            ' 25, B edge 13 gives 7. Taking 5, with ScaleX 10 and margin 0.5, gives 25 px.
            FreeSpace = Min(FreeSpace, Min(ST.SurfaceR(ST.SurfaceR.GetUpperBound(0)).X, MyI.Right) - RTw_B)
            FreeSpace = FreeSpace * MyScaleX * MyMargin

            ' The vertical room is the smaller of the space from the wall top to MyI.Top and the
            ' space from MyI.Bottom to the wall base, converted to pixels and halved.
            MaxScale = Min(MyI.Top - RTw_H, RTw_y0 - MyI.Bottom)
            MaxScale = MaxScale * MyScaleY * MyMargin

            ' Dividing pixel room by the maximum result gives pixels per result unit. Example: 25
            ' px / 12.5 = 2.
            FreeSpace = FreeSpace / YP_EL_Max
            MaxScale = MaxScale / YF_EL_Max

            ValMax = Max(YF_EL_Max, YP_EL_Max)

            ' Using the tighter of the two factors keeps the diagrams inside the available space
            ' in both directions.
            Return Min(FreeSpace, MaxScale)
        Catch ex As Exception
            Return 1
        End Try
    End Function

    ''' <summary>
    ''' Returns an angle in radians for the line from the first to the last point of row nL. The
    ''' choice depends on which boundary value from Find_RT_Ylimits_AtX and Find_RT_Xlimits_AtEL the
    ''' row midpoint matches exactly. If no case matches, B stays 0.
    ''' </summary>
    Public Function B_RT_Wall(ByRef R As RT_Wall, ByVal nL As Integer) As Double
        Dim x_P1, y_P1 As Double
        Dim x_P2, y_P2 As Double
        Dim N_Ordinate As Integer

        Dim B As Double
        Dim y_Muro_EL0, y_Muro_EL1 As Double
        Dim x_Muro_EL0, x_Muro_EL1 As Double
        Dim Xmin_Muro, Xmax_Muro As Double
        Dim m As Double
        Dim u As Double
        Dim t As Double

        N_Ordinate = R.RL(nL).xp.GetUpperBound(0)


        x_P1 = R.RL(nL).xp(0) : y_P1 = R.RL(nL).yp(0)
        x_P2 = R.RL(nL).xp(N_Ordinate) : y_P2 = R.RL(nL).yp(N_Ordinate)

        ' The midpoint of the row's end points is the value compared with the limits returned by
        ' the two calls below.
        x_Muro_EL0 = (R.RL(nL).xp(0) + R.RL(nL).xp(N_Ordinate)) / 2
        y_Muro_EL0 = (R.RL(nL).yp(0) + R.RL(nL).yp(N_Ordinate)) / 2

        Call Find_RT_Ylimits_AtX(R, x_Muro_EL0, Xmin_Muro, Xmax_Muro)
        Call Find_RT_Xlimits_AtEL(R, y_Muro_EL0, y_Muro_EL1, x_Muro_EL1)

        ' A horizontal row whose midpoint y equals Xmin_Muro gives PI/2 and returns at once.
        If y_Muro_EL0 = Xmin_Muro And y_P1 = y_P2 Then
            B = PI / 2 : GoTo fine
        End If
        ' This case does not jump to fine, so the vertical and sloped branches below still run and
        ' can replace 3*PI/2.
        If y_Muro_EL0 = Xmax_Muro And y_P1 = y_P2 Then
            B = 3 * PI / 2
        End If

        ' A vertical row gives 0 when the midpoint x equals y_Muro_EL1, and PI when it equals
        ' x_Muro_EL1.
        If x_P1 = x_P2 Then
            If x_Muro_EL0 = y_Muro_EL1 Then
                B = 0 : GoTo fine
            End If
            If x_Muro_EL0 = x_Muro_EL1 Then
                B = PI : GoTo fine
            End If
        End If

        ' The end points are swapped so that P2 is the higher one, which makes y_P2 - y_P1
        ' non-negative in the divisions below.
        If y_P2 < y_P1 Then
            u = x_P2
            t = y_P2
            x_P2 = x_P1
            y_P2 = y_P1
            x_P1 = u
            y_P1 = t
        End If

        ' Example: P1 (0,0) and P2 (1,1) give Atan(1) = PI/4. For (1,0) to (0,1), Atan(-1) =
        ' -PI/4, and 2*PI is added to give 7*PI/4.
        If x_Muro_EL0 = y_Muro_EL1 Then
            B = Math.Atan((x_P2 - x_P1) / (y_P2 - y_P1))
            If x_P2 < x_P1 Then
                B = B + 2 * PI : GoTo fine
            End If
        End If

        ' Here the x difference is reversed. For (1,0) to (0,1), Atan(1) = PI/4, and since x_P2 <
        ' x_P1 the result becomes PI - PI/4 = 3*PI/4.
        If x_Muro_EL0 = x_Muro_EL1 Then
            B = Math.Atan((x_P1 - x_P2) / (y_P2 - y_P1))
            If x_P2 < x_P1 Then
                B = PI - B
            End If
        End If
fine:
        Return B

    End Function

    ''' <summary>
    ''' Builds MyG(i) for each active result axis: pressures (type 0), moments (1), shears (2) and
    ''' displacements (3). Ranges are gathered over one wall, or over all walls when CheckALL is
    ''' set. Each range is rounded outward to whole major grid steps, and the step is doubled until
    ''' there are no more than 10 steps. The pixel scale is fitted to the space on each side of the
    ''' wall. The axes are then drawn stacked upward from the wall top.
    ''' </summary>
    Public Sub Draw_MyXaxis_RT_Wall(ByRef g As System.Drawing.Graphics, _
                                    ByVal MyN As Integer, _
                                    ByRef MyW() As Wall, ByRef MyG() As GraphSetting, _
                                    ByVal MyGS As GraphSetting, _
                                    ByRef AxType() As Integer, _
                                    ByVal Xo As Integer, _
                                    ByVal Yo As Integer, _
                                    ByVal CheckALL As Boolean, _
                                    ByVal Windex As Integer, _
                                    ByRef MyInfo As ProjectInformation, _
                                    ByRef DS As DesignSection, _
                                    ByRef MyFontTitle As System.Drawing.Font, _
                                    ByRef MyFont As System.Drawing.Font)
        'YEL or X axis of EL ...

        'None, IPN, UPN, double IPN, double UPN, RT. ANGULAR, RT. RETTANGOLARE, TUBOLARE.

        Dim i, jj As Integer
        Dim k As Integer, k1 As Integer
        Dim XR As Double
        Dim YR As Double
        Dim X_Origin_A As Integer, Y_Origin_A As Integer
        Dim X_Origin_B As Integer, Y_Origin_B As Integer
        Dim X_EndPoint_A As Integer, Y_EndPoint_A As Integer
        Dim X_EndPoint_B As Integer, Y_EndPoint_B As Integer
        Dim myArrow As System.Drawing.Pen
        Dim MySign As Integer
        Dim Xp_E As Integer, Yp_E As Integer
        Dim Xp_I As Integer, Yp_I As Integer
        Dim X_Prec As Integer, Y_Prec As Integer
        Dim X_Act As Integer, Y_Act As Integer
        Dim i_Tirante As Integer
        Dim W As Integer, W1 As Integer, W2 As Integer
        Dim Windex1, Windex2 As Integer
        Dim Iax As Integer
        Dim MyMinimumX, MyMaximumX As Double
        Dim XEL As Double, YEL As Double
        Dim D_YEL As Integer, H_YEL As Integer
        Dim MaxYEL As Double
        Dim MyLanguageY As String
        Dim XEL_Max As Integer, XEL_Min As Integer
        Dim XAxisPos As Integer
        Dim MyX As Double, MyY As Double
        Dim MyMgX As Double, MyMgY As Double
        Dim ScaleMg As Double
        Dim MyScaleX As Double
        Dim MyScaleY As Double
        Dim myLr As Double
        Dim myRr As Double
        Dim Point1_X As Integer, Point1_Y As Integer
        Dim Point2_X As Integer, Point2_Y As Integer
        Dim Point3_X As Integer, Point3_Y As Integer
        Dim Point4_X As Integer, Point4_Y As Integer
        Dim H_Wall As Integer
        Dim myBrush As System.Drawing.SolidBrush
        Dim X_Max As Integer

        Windex1 = Windex
        Windex2 = Windex

        myBrush = New System.Drawing.SolidBrush(Drawing.Color.Black)
        Dim LenghtMin, MagFactor As Double
        LenghtMin = 3.6
        MagFactor = 1.5
        MyY = 0
        MyMgY = 0
        MyScaleX = MyGS.ScaleX
        MyScaleY = MyGS.ScaleY
        ' Point1 is the pixel position of the selected wall's X and Top. Each axis is placed so
        ' that its zero falls at Point1_X.
        Point1_X = Xo + (MyW(Windex).X - MyGS.Xmin) * MyScaleX
        Point1_Y = Yo + (MyGS.Ymax - MyW(Windex).Top) * MyScaleY
        ' X_Max is the right pixel edge of the drawing. With CheckALL and more than one wall,
        ' window 0 is capped at two thirds of the way from wall 0 to wall 1.
        X_Max = Xo + (MyGS.Xmax - MyGS.Xmin) * MyScaleX
        If CheckALL Then
            'stringo under method_draw: IF ALL RESULTS FOLLOW IN EACH WINDOWS:

            If MyW.GetUpperBound(0) > 0 Then
                Select Case Windex2
                    Case 0
                        X_Max = Min(X_Max, Xo + (MyW(0).X + (MyW(1).X - MyW(0).X) * (2 / 3) - MyGS.Xmin) * MyScaleX)
                    Case 1
                End Select
            End If
        End If
        'END SPECIAL DRAW_MAIN CASE****************************************

        iax = -1 'there is no axes
        ' Any of flags 0, 1, 2, 6, 7 or 23 makes the shared pressure axis (type 0) the first axis.
        If DrawMyResults(0) = True Then iax = 0 'Stratigraphy
        If DrawMyResults(1) = True Then iax = 0 'PassiveWall
        If DrawMyResults(2) = True Then iax = 0 'Elastic Line
        If DrawMyResults(6) = True Then iax = 0 'reg pressures
        If DrawMyResults(7) = True Then iax = 0 'net pressures
        If DrawMyResults(23) = True Then iax = 0 'net pressures
        If iax >= 0 Then
            ReDim Preserve AxType(iax)
            AxType(iax) = 0
        End If
        ' Flags 8, 9 and 10 each add an axis of type 1, 2 or 3. Example: flags 0 and 9 set give
        ' AxType = {0, 2} and iax = 1.
        For i = 8 To 10
            If DrawMyResults(i) = True And i <> 23 Then
                iax = iax + 1
                ReDim Preserve AxType(iax)
                AxType(iax) = i - 7
            End If
        Next
        ' GraphDrawn marks axes already visited. Defaults, titles and pens are set only on the
        ' first wall, and ranges keep growing over later walls.
        Dim GraphDrawn() As Boolean
        ReDim GraphDrawn(iax)
        For i = 0 To iax
            GraphDrawn(i) = False
        Next

        ' The ByVal Windex parameter is reused below as the wall loop variable, with bounds set
        ' here.
        If CheckALL Then
            Windex1 = 0
            Windex2 = MyW.GetUpperBound(0)
        Else
            Windex1 = Windex
            Windex2 = Windex
        End If
        If iax >= 0 Then
            ' MyG is resized to one GraphSetting per axis, keeping existing entries.
            ReDim Preserve MyG(iax)
            For i = 0 To iax
                For Windex = Windex1 To Windex2
                    Select Case AxType(i)
                        Case 0 'Draw pressures on wall************************************************
                            If GraphDrawn(i) = False Then 'i axis never used before

                                ' These seed values set the smallest range the axis can have. Unit
                                ' systems other than 1 and 2 keep whatever values are already
                                ' present.
                                Select Case MyInfo.UnitSystem
                                    Case 1
                                        MyMinimumX = 1
                                        MyMaximumX = 1

                                        MyG(i).MajorGridX = 1
                                        MyG(i).MinorGridX = 0.25
                                        MyLanguageY = "(ksf)" 'Assign Y axis Title

                                    Case 2
                                        MyMinimumX = 10
                                        MyMaximumX = 10
                                        MyG(i).MajorGridX = 50
                                        MyG(i).MinorGridX = 10
                                        MyLanguageY = "(" & MyInfo.UnitS & ")" 'Assign Y axis Title
                                End Select
                                ' LangNumber 1 selects the Italian title; any other value selects
                                ' English.
                                If LangNumber <> 1 Then
                                    MyLanguageY = "Pressures " & MyLanguageY
                                Else
                                    MyLanguageY = "Pressioni " & MyLanguageY
                                End If
                            End If
                            ' For pressures, MyMinimumX collects the largest left-side value as a
                            ' magnitude. It is turned negative at the rounding step below, so left
                            ' values plot to the left of the wall.
                            For jj = 0 To MyW(Windex).Nd
                                If DrawMyResults(0) = True Then
                                    myX = MyW(Windex).SpLI(jj).R(MyN)
                                    MyMinimumX = Max(myX, MyMinimumX) 'la MINIMA deve tener conto del segno
                                    myX = MyW(Windex).SpLJ(jj).R(MyN)
                                    MyMinimumX = Max(myX, MyMinimumX) 'la MINIMA deve tener conto del segno
                                    myX = MyW(Windex).SpRI(jj).R(MyN)
                                    MyMaximumX = Max(myX, MyMaximumX)
                                    myX = MyW(Windex).SpRJ(jj).R(MyN)
                                    MyMaximumX = Max(myX, MyMaximumX)
                                End If

                                If DrawMyResults(1) = True Then
                                    myX = MyW(Windex).SvTL(jj, MyN)
                                    MyMinimumX = Max(myX, MyMinimumX) 'la MINIMA deve tener conto del segno

                                    myX = MyW(Windex).SvTR(jj, MyN)
                                    MyMaximumX = Max(myX, MyMaximumX)
                                End If
                                If DrawMyResults(2) = True Then
                                    myX = MyW(Windex).SvL(jj, MyN)
                                    MyMinimumX = Max(myX, MyMinimumX) 'la MINIMA deve tener conto del segno

                                    myX = MyW(Windex).SvR(jj, MyN)
                                    MyMaximumX = Max(myX, MyMaximumX)
                                End If
                                If DrawMyResults(6) = True Then
                                    myX = MyW(Windex).WpresL(jj, MyN)
                                    MyMinimumX = Max(myX, MyMinimumX) 'la MINIMA deve tener conto del segno

                                    myX = MyW(Windex).WpresR(jj, MyN)
                                    MyMaximumX = Max(myX, MyMaximumX)
                                End If

                                If DrawMyResults(7) = True Then
                                    MyX = MyW(Windex).QpresI(jj, MyN)
                                    myY = MyW(Windex).QpresJ(jj, MyN)
                                    ' Abs(-x) is |x|, so both net-pressure ends widen the left
                                    ' magnitude.
                                    MyMinimumX = Max(Abs(-MyX), MyMinimumX) 'la MINIMA deve tener conto del segno
                                    MyMinimumX = Max(Abs(-MyY), MyMinimumX) 'la MINIMA deve tener conto del segno

                                    MyMaximumX = Max(MyX, MyMaximumX)
                                    MyMaximumX = Max(MyY, MyMaximumX)
                                End If
                                If DrawMyResults(23) = True Then
                                    MyX = MyW(Windex).EQI(jj, MyN)
                                    myY = MyW(Windex).EQJ(jj, MyN)
                                    MyMinimumX = Max(Abs(-MyX), MyMinimumX) 'la MINIMA deve tener conto del segno
                                    MyMinimumX = Max(Abs(-MyY), MyMinimumX) 'la MINIMA deve tener conto del segno

                                    MyMaximumX = Max(MyX, MyMaximumX)
                                    MyMaximumX = Max(MyY, MyMaximumX)
                                End If
                            Next

                            ' For wall type 7, myLr gets the result-scale factor and MyMaximumX is
                            ' replaced by its ValMax, making the range symmetric. Wall 0 uses
                            ' Stages and the other walls use StagesR.
                            If DS.MyWall(Windex).WallType = 7 Then
                                If Windex = 0 Then
                                    myLr = Set_RT_Wall_ResultScale(MyN, DS.RT_Wal(Windex), DS.Stages(MyN), MyGS, MyInfo, MyMaximumX)
                                Else
                                    myLr = Set_RT_Wall_ResultScale(MyN, DS.RT_Wal(Windex), DS.StagesR(MyN), MyGS, MyInfo, MyMaximumX)
                                End If
                                MyMinimumX = -MyMaximumX
                            End If

                        Case 1 'Draw moments ***********************************************************
                            If GraphDrawn(i) = False Then 'i axis never used before
                                Select Case MyInfo.UnitSystem
                                    Case 1
                                        MyMinimumX = 10
                                        MyMaximumX = 10
                                        MyLanguageY = "(k-ft/ft)" 'Assign Y axis Title
                                        MyG(i).MajorGridX = 50
                                        MyG(i).MinorGridX = 10
                                    Case 2
                                        MyMinimumX = 100
                                        MyMaximumX = 25
                                        MyLanguageY = "(" & MyInfo.UnitM & "/" & MyInfo.UnitL & ")" 'Assign Y axis Title
                                        MyG(i).MajorGridX = 50
                                        MyG(i).MinorGridX = 10
                                End Select
                                If LangNumber <> 1 Then
                                    MyLanguageY = "Moment " & MyLanguageY
                                Else
                                    MyLanguageY = "Momento " & MyLanguageY
                                End If
                            End If

                            MyG(i).UseMinorGridX = True
                            For jj = 0 To MyW(Windex).Nd ' jj mi indica ele
                                ' Moments are divided by S and negated. MultL is negated for the
                                ' left limit, while MultR widens the right limit.
                                myX = -MyW(Windex).M(jj, MyN) / MyW(Windex).S 'MyW(Windex).M(jj, MyN)=0 at the end
                                MyMinimumX = Min(myX, MyMinimumX) 'la MINIMA deve tener conto del segno
                                MyMinimumX = Min(MyMinimumX, -MyW(Windex).MultL(jj, MyN) / MyW(Windex).S) 'la MINIMA deve tener conto del segno
                                MyMaximumX = Max(myX, MyMaximumX)
                                MyMaximumX = Max(MyMaximumX, MyW(Windex).MultR(jj, MyN) / MyW(Windex).S)
                            Next
                            ' With envelopes shown, the envelope extremes replace the node-based
                            ' range entirely.
                            If Show_Envelopes = True Then
                                MyMinimumX = MyW(Windex).MmaxN / MyW(Windex).S 'la MINIMA deve tener conto del segno
                                MyMaximumX = MyW(Windex).MmaxP / MyW(Windex).S
                            End If

                        Case 2 'Draw shears *************************************************************
                            If GraphDrawn(i) = False Then 'i axis never used before
                                Select Case MyInfo.UnitSystem
                                    Case 1
                                        MyMinimumX = 10
                                        MyMaximumX = 10
                                        MyLanguageY = "(k/ft)" 'Assign Y axis Title
                                        MyG(i).MajorGridX = 10
                                        MyG(i).MinorGridX = 5
                                    Case 2
                                        MyMinimumX = 50
                                        MyMaximumX = 10
                                        MyLanguageY = "(" & MyInfo.UnitF & "/" & MyInfo.UnitL & ")" 'Assign Y axis Title
                                        MyG(i).MajorGridX = 50
                                        MyG(i).MinorGridX = 10
                                End Select
                                If LangNumber <> 1 Then
                                    MyLanguageY = "Shear " & MyLanguageY
                                Else
                                    MyLanguageY = "Taglio " & MyLanguageY
                                End If
                            End If
                            ' Shear ranges use only the stage extremes VmaxST and VminST divided
                            ' by S, plus the optional envelopes.
                            myX = MyW(Windex).VmaxST(MyN) / MyW(Windex).S
                            MyMinimumX = Min(myX, MyMinimumX) 'la MINIMA deve tener conto del segno
                            MyMaximumX = Max(myX, MyMaximumX)
                            myY = MyW(Windex).VminST(MyN) / MyW(Windex).S
                            MyMinimumX = Min(myY, MyMinimumX) 'la MINIMA deve tener conto del segno
                            MyMaximumX = Max(myY, MyMaximumX)
                            If Show_Envelopes = True Then
                                MyMaximumX = Max(MyMaximumX, MyW(Windex).VmaxP / MyW(Windex).S)
                                MyMinimumX = Min(MyMinimumX, MyW(Windex).VmaxN / MyW(Windex).S)
                            End If
                            If Show_GlobalEnvelopes = True Then
                                MyMaximumX = Max(MyMaximumX, MyW(Windex).VmaxGlobal / MyW(Windex).S)
                                MyMinimumX = Min(MyMinimumX, MyW(Windex).VminGlobal / MyW(Windex).S)
                            End If
                            ' Capacity entries that are NaN are skipped, so stages without a
                            ' capacity value do not affect the range.
                            If Show_CapacityV = True Then
                                For jj = 0 To MyW(Windex).VultL.GetUpperBound(0)
                                    If Double.IsNaN(MyW(Windex).VultL(jj, MyN)) = False Then
                                        MyMinimumX = Min(MyMinimumX, -MyW(Windex).VultL(jj, MyN) / MyW(Windex).S)
                                        MyMaximumX = Max(myX, MyMaximumX)
                                        MyMaximumX = Max(MyMaximumX, MyW(Windex).VultR(jj, MyN) / MyW(Windex).S)
                                    End If
                                Next jj
                            End If

                        Case 3 'Draw Displacements**************************************************************
                            If GraphDrawn(i) = False Then 'i axis never used before

                                Select Case MyInfo.UnitSystem
                                    Case 1
                                        MyMinimumX = 1
                                        MyMaximumX = 1
                                        MyLanguageY = "(inch)" 'Assign Y axis Title
                                        MyG(i).MajorGridX = 1
                                        MyG(i).MinorGridX = 0.25
                                    Case 2
                                        MyMinimumX = 2
                                        MyMaximumX = 0.5
                                        MyLanguageY = "(cm)" 'Assign Y axis Title
                                        MyG(i).MajorGridX = 2
                                        MyG(i).MinorGridX = 0.5
                                End Select
                            End If
                            For jj = 0 To MyW(Windex).dx.GetUpperBound(0)
                                myX = MyW(Windex).dx(jj, MyN)
                                MyMinimumX = Min(myX, MyMinimumX) 'la MINIMA deve tener conto del segno
                                MyMaximumX = Max(myX, MyMaximumX)
                            Next jj
                            ' Large displacements get a coarser grid. Above 30 the second test
                            ' overrides the first.
                            If Math.Abs(MyMinimumX) > 10 Or Math.Abs(MyMaximumX) > 10 Then
                                MyG(i).MajorGridX = 10
                                MyG(i).MinorGridX = 1
                            End If
                            If Math.Abs(MyMinimumX) > 30 Or Math.Abs(MyMaximumX) > 30 Then
                                MyG(i).MajorGridX = 30
                                MyG(i).MinorGridX = 5
                            End If
                    End Select


                    ' Rounding outward example with MajorGridX 5: a minimum of 7.3 becomes -7.3,
                    ' -Int(1.46)*5 = -5 is not equal to it, so it becomes -10. A maximum of 12
                    ' gives Int(2.4)*5 = 10, which becomes 15. Exact multiples stay as they are.
                    If MyMinimumX > 0 Then MyMinimumX = -MyMinimumX
                    If -Int(Math.Abs(MyMinimumX / MyG(i).MajorGridX)) * MyG(i).MajorGridX <> MyMinimumX Then
                        MyMinimumX = -Int(Math.Abs(MyMinimumX / MyG(i).MajorGridX)) * MyG(i).MajorGridX - MyG(i).MajorGridX
                    Else
                        MyMinimumX = -Int(Math.Abs(MyMinimumX / MyG(i).MajorGridX)) * MyG(i).MajorGridX
                    End If

                    If Int(MyMaximumX / MyG(i).MajorGridX) * MyG(i).MajorGridX <> MyMaximumX Then
                        MyMaximumX = Int(MyMaximumX / MyG(i).MajorGridX) * MyG(i).MajorGridX + MyG(i).MajorGridX
                    Else
                        MyMaximumX = Int(MyMaximumX / MyG(i).MajorGridX) * MyG(i).MajorGridX
                    End If
                    ' Example: min -60, max 50, grid 10 gives 11 steps. Doubling to 20 gives -60
                    ' and 60, which is 6 steps, and the loop stops. The minor grid doubles along
                    ' with the major grid.
                    If (MyMaximumX - MyMinimumX) / MyG(i).MajorGridX > 10 Then
                        Do While (MyMaximumX - MyMinimumX) / MyG(i).MajorGridX > 10
                            MyG(i).MajorGridX = MyG(i).MajorGridX * 2
                            MyG(i).MinorGridX = MyG(i).MinorGridX * 2
                            If -Int(Math.Abs(MyMinimumX / MyG(i).MajorGridX)) * MyG(i).MajorGridX <> MyMinimumX Then
                                MyMinimumX = -Int(Math.Abs(MyMinimumX / MyG(i).MajorGridX)) * MyG(i).MajorGridX - MyG(i).MajorGridX
                            Else
                                MyMinimumX = -Int(Math.Abs(MyMinimumX / MyG(i).MajorGridX)) * MyG(i).MajorGridX
                            End If

                            If Int(MyMaximumX / MyG(i).MajorGridX) * MyG(i).MajorGridX <> MyMaximumX Then
                                MyMaximumX = Int(MyMaximumX / MyG(i).MajorGridX) * MyG(i).MajorGridX + MyG(i).MajorGridX
                            Else
                                MyMaximumX = Int(MyMaximumX / MyG(i).MajorGridX) * MyG(i).MajorGridX
                            End If
                        Loop
                    End If
                    MyG(i).Xmax = MyMaximumX
                    MyG(i).Xmin = MyMinimumX
                    ' The Y grid and title depend only on the unit system. Y spacing is shared by
                    ' all axes.
                    Select Case MyInfo.UnitSystem
                        Case 1
                            MyG(i).MajorGridY = 10
                            MyG(i).MinorGridY = 2
                            MyG(i).Ytitle = "Z(ft)"
                        Case 2
                            MyG(i).MajorGridY = 2
                            MyG(i).MinorGridY = 0.5
                            MyG(i).Ytitle = "Z(m)"
                    End Select
                    ' Pens are created only on the first visit to each axis.
                    If GraphDrawn(i) = False Then
                        MyG(i).XaxisPen = New System.Drawing.Pen(System.Drawing.Color.Black)
                        MyG(i).XaxisPen.Width = 1
                        MyG(i).UseAutoScale = False
                        MyG(i).MajorGridPenX = New System.Drawing.Pen(System.Drawing.Color.DarkGray)
                        MyG(i).MajorGridPenX.Width = 1
                        MyG(i).MajorGridPenY = New System.Drawing.Pen(System.Drawing.Color.LightGray)
                        MyG(i).MajorGridPenY.Width = 1

                        MyG(i).MinorGridPenX = New System.Drawing.Pen(System.Drawing.Color.LightGray)
                        MyG(i).MinorGridPenX.Width = 1
                        MyG(i).MinorGridPenY = New System.Drawing.Pen(System.Drawing.Color.DarkGray)
                        MyG(i).MinorGridPenY.Width = 1
                    End If
                    MyG(i).LegendLocate = 3
                    MyG(i).ShowLegend = True

                    MyG(i).TickSizeX = 8
                    MyG(i).TickSizeY = 10
                    MyG(i).UseMajorGridX = True ' ha senso quando manipoli + grafici...
                    MyG(i).UseMajorGridY = True
                    MyG(i).UseMajorTickX = True
                    MyG(i).UseMajorTickY = True
                    ' This sets the minor X grid off for every axis, including the moment axis
                    ' that was set True above.
                    MyG(i).UseMinorGridX = False
                    MyG(i).UseMinorGridY = False
                    MyG(i).UseMinorTickX = True
                    MyG(i).UseMinorTickY = False
                    MyG(i).Xtitle = MyLanguageY

                    ' The Y scale and range are copied from MyGS so every axis lines up vertically
                    ' with the main drawing.
                    MyG(i).ScaleY = MyScaleY
                    MyG(i).UseAutoScale = False
                    MyG(i).ReverseX = False
                    MyG(i).Ymax = MyGS.Ymax
                    MyG(i).Ymin = MyGS.Ymin
                    Try
                        ' Pixels per unit are found separately for the left side (up to Xo) and
                        ' the right side (up to X_Max). Example: Point1_X 300, Xo 50, min -10
                        ' gives 25. X_Max 800, max 20 gives 25. ScaleX = 25*0.75 = 18.75.
                        MyX = (Point1_X - Xo) / (Math.Abs(MyMinimumX))
                        myY = (X_Max - Point1_X) / (Math.Abs(MyMaximumX))
                    Catch ex As Exception
                        MyX = 10
                        myY = 10
                    End Try
                    MyG(i).ScaleX = Min(MyX, myY) * 0.75
                    ' The pressure axis is also capped at myLr when it is positive. myLr is 0
                    ' unless a wall of type 7 was processed, and it keeps the last computed value.
                    If AxType(i) = 0 AndAlso myLr > 0 Then
                        MyG(i).ScaleX = Min(MyG(i).ScaleX, myLr)
                    End If
                    GraphDrawn(i) = True
                Next Windex

                ' The range is cleared before the next axis, which reseeds it on its first visit.
                MyMinimumX = 0
                MyMaximumX = 0
            Next i
        End If
        ' The first axis sits 20 px above the wall top and each following axis 50 px higher. The
        ' left end Point2_X = Point1_X - |Xmin|*ScaleX puts the axis zero at Point1_X.
        Point1_Y = Point1_Y - 20
        For i = 0 To iax
            Point2_X = Point1_X - Math.Abs(MyG(i).Xmin) * MyG(i).ScaleX
            Call DrawXAxis(g, Point2_X, Point1_Y, MyG(i), MyFontTitle, MyFont)
            Point1_Y = Point1_Y - 50
        Next i
        ' The black brush is disposed. The pens stored in MyG stay alive with the GraphSetting
        ' entries.
        myBrush.Dispose()
    End Sub

End Module
