' Draws stress diagrams for an RT_Wall onto a GDI+ Graphics surface: point markers and corner
' letters, then lateral, vertical and water-pressure profiles along each segment in R.RL. Each
' routine maps model coordinates to pixels the same way, x = Xo + (x - Xmin)*ScaleX and y = Yo +
' (Ymax - y)*ScaleY, so a larger model y appears higher on screen. Each routine returns without
' drawing when MyG.ReverseY is false. The stress routines take a load index MyN, which picks a
' column of the per-point arrays, and a factor SCLDraw that turns a stress into a pixel distance
' from the wall line. Arrows from each profile back to the wall are drawn by Draw_Arrow_FromTo.
Option Strict Off
Option Explicit On

Imports DevExpress.XtraReports.UI
Imports System.Drawing.Printing

Imports DEEPEX

Partial Module MOD_RT_WALL


    ''' <summary>
    ''' Marks every point of every segment when ShowType is 0 or 1, and letters the vertices when
    ''' ShowType is 0 or 2. Unlike the stress routines, it has no Try block, so an indexing error
    ''' reaches the caller.
    ''' </summary>
    Public Sub Draw_RT_WallPoints(ByRef g As Graphics, ByRef R As RT_Wall, ByRef MyG As GraphSetting, ByVal Xo As Double, ByVal Yo As Double, ByVal ShowType As Integer)
        Dim i, j, k, ip, jp, npni As Integer

        If Not MyG.ReverseY Then Exit Sub

        Dim p2 As Pen = New Pen(Color.Black)
        p2.Width = 1
        Dim xx, yy, xp, yp, XA, XB, YA, YB As Integer
        Dim StringFont As Font = New Font("Arial", 8, FontStyle.Regular)
        Dim StringBrush As SolidBrush = New SolidBrush(Color.Black)
        Dim StringBrushE As SolidBrush = New SolidBrush(Color.Black)
        Dim A As String

        Dim evalb As Double
        Dim Dir As Integer

        Dim ScaleX = MyG.ScaleX
        Dim ScaleY = MyG.ScaleY

        Dim XScal, YScal As Integer

        ' The upper bound is inclusive, and so is np for the points of a segment. np is therefore
        ' the last point index, not a count: np = 4 gives five marks.
        ip = R.RL.GetUpperBound(0)
        For i = 0 To ip
            npni = R.RL(i).np
            If ShowType = 0 Or ShowType = 1 Then
                For j = 0 To npni
                    ' Assigning a Double to an Integer rounds it. For example, Xo = 50, Xmin = 0,
                    ' ScaleX = 10 and xp = 2.53 give 75.3, which is stored as 75.
                    xx = Xo + (R.RL(i).xp(j) - MyG.Xmin) * ScaleX
                    yy = Yo + (MyG.Ymax - R.RL(i).yp(j)) * ScaleY
                    DrawSimpleMark(g, xx, yy, 1, False, 5)
                Next j
            End If
        Next i

        If ShowType = 0 Or ShowType = 2 Then
            ip = R.x.GetUpperBound(0)
            jp = R.RL.GetUpperBound(0)
            StringBrush.Color = Color.Red
            ' Vertex i gets the letter Chr(65 + i), so vertex 0 is "A" and vertex 1 is "B". The
            ' loop stops at ip - 1, so the last x/y entry gets no letter.
            For i = 0 To ip - 1
                xx = Xo + (R.x(i) - MyG.Xmin) * ScaleX
                yy = Yo + (MyG.Ymax - R.y(i)) * ScaleY
                A = Chr(65 + i)
                ' j is the segment before vertex i. Vertex 0 wraps to the last segment jp, and
                ' vertex ip - 1 is forced to use segment 0.
                j = i - 1
                If i = 0 Then j = jp
                If i = ip - 1 Then j = 0
                ' The label is pushed off the vertex along the mean of the first angles of
                ' segments i and j, by 5 px horizontally and 10 px vertically. Sin is subtracted
                ' because screen y grows downward. With both angles 0, the label sits 5 px to the
                ' right at the same height.
                xp = xx + 5 * Math.Cos((R.RL(i).an(0) + R.RL(j).an(0)) / 2)
                yp = yy - 10 * Math.Sin((R.RL(i).an(0) + R.RL(j).an(0)) / 2)
                g.DrawString(A, StringFont, StringBrush, xp, yp)
            Next i

        End If
        p2.Dispose() : StringFont.Dispose() : StringBrush.Dispose() : StringBrushE.Dispose()
    End Sub

    ''' <summary>
    ''' Draws the horizontal-stress profile of every segment for load MyN. Each point's profile
    ''' position is the wall point shifted left or right by |stress| * SCLDraw pixels, and arrows
    ''' point from the profile back to the wall. Any exception is swallowed, which leaves a partly
    ''' drawn diagram.
    ''' </summary>
    Public Sub Draw_LateralStresses_RT_Wall(ByRef g As Graphics, ByVal MyN As Integer, ByRef MyWW As Wall, ByRef R As RT_Wall, ByVal MyG As GraphSetting, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double)

        If Not MyG.ReverseY Then Exit Sub

        Dim p2 As Pen = New Pen(Color.Black)
        p2.Width = 1
        Dim xx, yy, xp, yp, XA, XB, YA, YB As Integer
        Dim StringFont As Font = New Font("Arial", 8, FontStyle.Regular)
        Dim StringBrush As SolidBrush = New SolidBrush(Color.Black)
        Dim StringBrushE As SolidBrush = New SolidBrush(Color.Black)
        Dim A As String
        Dim i, j As Integer
        Dim ScaleX = MyG.ScaleX
        Dim ScaleY = MyG.ScaleY
        Dim evalb As Double
        Dim Dir As Integer
        Dim XScal, YScal As Integer
        Dim nPTS, cpts2, cpts As Integer
        Dim XL, XC, YL, YC As Integer
        Dim xt, yt As Integer
        nPTS = 10

        YScal = Yo + (MyG.Ymax - MyWW.Top) * ScaleY
        XScal = Xo + (MyWW.X - MyG.Xmin) * ScaleX

        ' YC and XC are assigned twice, and only the later values (wall length and width in
        ' pixels, XC at least 5) are kept.
        YC = Yo + (MyG.Ymax - MyWW.L) * ScaleY
        XC = MyWW.W * ScaleX
        YC = MyWW.L * ScaleY
        XC = System.Math.Max(5, XC)

        Try
            XL = XScal : YL = YScal
            For i = 0 To R.RL.GetUpperBound(0)

                ' The sign of xDir at the segment's first point decides which array serves as
                ' start and end. When it is positive, the first point uses sxi and each loop point
                ' steps to sxj. The negative branch swaps the two arrays. A segment whose first
                ' xDir is 0 draws nothing.
                If R.RL(i).xDir(0) > 0 Then
                    j = 0
                    yp = Yo + (MyG.Ymax - R.RL(i).yp(j)) * ScaleY
                    ' Only the magnitude moves the line, and xDir supplies the side. Take a wall
                    ' pixel x of 200, sxi = -3.2, SCLDraw = 5 and xDir = 1: the result is 184, a
                    ' profile 16 px to the left. The sign of the stress shows only in the label
                    ' text.
                    xp = Xo + (R.RL(i).xp(j) - MyG.Xmin) * ScaleX - Math.Abs(R.RL(i).sxi(j, MyN)) * SCLDraw * R.RL(i).xDir(j)
                    cpts = 0

                    ' A point whose xDir is 0 gets no arrow and does not move xp/yp. The profile
                    ' line then runs straight from the last nonzero point to the next one.
                    If R.RL(i).xDir(j) <> 0 Then

                        xx = Xo + (R.RL(i).xp(j) - MyG.Xmin) * ScaleX
                        yy = yp
                        ' The arrow is horizontal, from the profile point to the wall point at the
                        ' same height. It is labelled with the stress rounded to 3 decimals.
                        Draw_Arrow_FromTo(g, xp, yp, xx, yy, CStr(Math.Round(R.RL(i).sxi(j, MyN), 3)), False, Color.Black, StringFont, StringBrushE)
                        ' When Show_MinMax is set, the value is also written at the profile end of
                        ' the arrow.
                        If Show_MinMax Then
                            A = CStr(Math.Round(R.RL(i).sxi(j, MyN), 3))
                            g.DrawString(A, StringFont, StringBrush, xp, yp)
                        End If

                    End If
                    ' At each point, a line joins the previous profile point to the sxj offset,
                    ' then a horizontal tick runs out to the sxi offset. The next line continues
                    ' from the sxj offset, not from the tick end.
                    For j = 1 To R.RL(i).np
                        If R.RL(i).xDir(j) <> 0 Then
                            cpts = cpts + 1
                            yy = Yo + (MyG.Ymax - R.RL(i).yp(j)) * ScaleY
                            xx = Xo + (R.RL(i).xp(j) - MyG.Xmin) * ScaleX - Math.Abs(R.RL(i).sxj(j, MyN)) * SCLDraw * R.RL(i).xDir(j)
                            g.DrawLine(p2, xp, yp, xx, yy)
                            XA = Xo + (R.RL(i).xp(j) - MyG.Xmin) * ScaleX - Math.Abs(R.RL(i).sxi(j, MyN)) * SCLDraw * R.RL(i).xDir(j)
                            g.DrawLine(p2, xx, yy, XA, yy)
                            xp = xx : yp = yy
                            ' cpts counts only points with nonzero xDir and resets after each
                            ' arrow, so every tenth drawn point gets one. For example, np = 25
                            ' with all directions nonzero gives arrows at j = 10 and 20, plus the
                            ' closing arrow at j = 25.
                            If cpts = nPTS Then
                                xx = Xo + (R.RL(i).xp(j) - MyG.Xmin) * ScaleX
                                yy = yp
                                Draw_Arrow_FromTo(g, xp, yp, xx, yy, CStr(Math.Round(R.RL(i).sxj(j, MyN), 3)), False, Color.Black, StringFont, StringBrushE)
                                cpts = 0
                            End If

                        End If

                    Next j
                    j = R.RL(i).np
                    ' xp/yp still hold the last profile point drawn in the loop, so the closing
                    ' arrow starts there.
                    If R.RL(i).xDir(j) <> 0 Then
                        xx = Xo + (R.RL(i).xp(j) - MyG.Xmin) * ScaleX
                        yy = yp
                        Draw_Arrow_FromTo(g, xp, yp, xx, yy, CStr(Math.Round(R.RL(i).sxj(j, MyN), 3)), False, Color.Black, StringFont, StringBrushE)
                        If Show_MinMax Then
                            A = CStr(Math.Round(R.RL(i).sxj(j, MyN), 3))
                            g.DrawString(A, StringFont, StringBrush, xp, yp)
                        End If
                    End If

                ElseIf R.RL(i).xDir(0) < 0 Then

                    j = 0
                    yp = Yo + (MyG.Ymax - R.RL(i).yp(j)) * ScaleY
                    xp = Xo + (R.RL(i).xp(j) - MyG.Xmin) * ScaleX - Math.Abs(R.RL(i).sxj(j, MyN)) * SCLDraw * R.RL(i).xDir(j)
                    cpts = 0

                    If R.RL(i).xDir(j) <> 0 Then

                        xx = Xo + (R.RL(i).xp(j) - MyG.Xmin) * ScaleX
                        yy = yp
                        Draw_Arrow_FromTo(g, xp, yp, xx, yy, CStr(Math.Round(R.RL(i).sxj(j, MyN), 3)), False, Color.Black, StringFont, StringBrushE)
                        If Show_MinMax Then
                            A = CStr(Math.Round(R.RL(i).sxj(j, MyN), 3))
                            g.DrawString(A, StringFont, StringBrush, xp, yp)
                        End If

                    End If
                    For j = 1 To R.RL(i).np
                        If R.RL(i).xDir(j) <> 0 Then
                            cpts = cpts + 1
                            yy = Yo + (MyG.Ymax - R.RL(i).yp(j)) * ScaleY
                            xx = Xo + (R.RL(i).xp(j) - MyG.Xmin) * ScaleX - Math.Abs(R.RL(i).sxi(j, MyN)) * SCLDraw * R.RL(i).xDir(j)
                            g.DrawLine(p2, xp, yp, xx, yy)
                            XA = Xo + (R.RL(i).xp(j) - MyG.Xmin) * ScaleX - Math.Abs(R.RL(i).sxj(j, MyN)) * SCLDraw * R.RL(i).xDir(j)
                            g.DrawLine(p2, xx, yy, XA, yy)
                            xp = xx : yp = yy
                            If cpts = nPTS Then
                                xx = Xo + (R.RL(i).xp(j) - MyG.Xmin) * ScaleX
                                yy = yp
                                Draw_Arrow_FromTo(g, xp, yp, xx, yy, CStr(Math.Round(R.RL(i).sxi(j, MyN), 3)), False, Color.Black, StringFont, StringBrushE)
                                cpts = 0
                            End If
                        End If
                    Next j
                    j = R.RL(i).np
                    If R.RL(i).xDir(j) <> 0 Then
                        xx = Xo + (R.RL(i).xp(j) - MyG.Xmin) * ScaleX
                        yy = yp
                        Draw_Arrow_FromTo(g, xp, yp, xx, yy, CStr(Math.Round(R.RL(i).sxi(j, MyN), 3)), False, Color.Black, StringFont, StringBrushE)
                        If Show_MinMax Then
                            A = CStr(Math.Round(R.RL(i).sxi(j, MyN), 3))
                            g.DrawString(A, StringFont, StringBrush, xp, yp)
                        End If
                    End If
                End If
            Next i

        Catch ex As Exception

        End Try
        ' Disposal comes after the Try block, so it also runs after an exception was swallowed.
        p2.Dispose() : StringFont.Dispose() : StringBrush.Dispose() : StringBrushE.Dispose()
    End Sub


    ''' <summary>
    ''' Draws the vertical-stress profile of every segment for load MyN. Each point is shifted up or
    ''' down by |sy| * SCLDraw pixels according to yDir, and vertical arrows point back to the wall.
    ''' </summary>
    Public Sub Draw_VerticalStresses_RT_Wall(ByRef g As Graphics, ByVal MyN As Integer, ByRef MyWW As Wall, ByRef R As RT_Wall, ByVal MyG As GraphSetting, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double)

        If Not MyG.ReverseY Then Exit Sub

        Dim p2 As Pen = New Pen(Color.Black)
        p2.Width = 1
        Dim xx, yy, xp, yp, XA, XB, YA, YB As Integer
        Dim StringFont As Font = New Font("Arial", 8, FontStyle.Regular)
        Dim StringBrush As SolidBrush = New SolidBrush(Color.Black)
        Dim StringBrushE As SolidBrush = New SolidBrush(Color.Black)
        Dim A As String
        Dim i, j As Integer
        Dim ScaleX = MyG.ScaleX
        Dim ScaleY = MyG.ScaleY
        Dim evalb As Double
        Dim Dir As Integer
        Dim XScal, YScal As Integer
        Dim nPTS, cpts2, cpts As Integer
        Dim XL, XC, YL, YC As Integer
        Dim xt, yt As Integer
        nPTS = 10


        YScal = Yo + (MyG.Ymax - MyWW.Top) * ScaleY
        XScal = Xo + (MyWW.X - MyG.Xmin) * ScaleX

        YC = Yo + (MyG.Ymax - MyWW.L) * ScaleY
        XC = MyWW.W * ScaleX
        YC = MyWW.L * ScaleY
        XC = System.Math.Max(5, XC)

        Try

            XL = XScal : YL = YScal
            For i = 0 To R.RL.GetUpperBound(0)
                j = 0
                ' Screen y grows downward, so yDir = 1 puts the profile below the wall point and
                ' -1 puts it above. For example, sy = 2, SCLDraw = 4 and yDir = -1 place it 8 px
                ' higher.
                yp = Yo + (MyG.Ymax - R.RL(i).yp(j)) * ScaleY + Math.Abs(R.RL(i).sy(j, MyN)) * SCLDraw * R.RL(i).yDir(j)
                xp = Xo + (R.RL(i).xp(j) - MyG.Xmin) * ScaleX
                cpts = 0

                If R.RL(i).yDir(j) <> 0 Then

                    xx = xp
                    yy = Yo + (MyG.Ymax - R.RL(i).yp(j)) * ScaleY
                    Draw_Arrow_FromTo(g, xp, yp, xx, yy, CStr(Math.Round(R.RL(i).sy(j, MyN), 3)), False, Color.Black, StringFont, StringBrushE)
                    ' The value is written only when it is nonzero after rounding to 3 decimals.
                    ' For yDir = -1, the text is raised 10 px so it sits above the profile.
                    If Math.Round(R.RL(i).sy(j, MyN), 3) <> 0 And Show_MinMax Then
                        A = CStr(Math.Round(R.RL(i).sy(j, MyN), 3))
                        yy = yp
                        If R.RL(i).yDir(j) = -1 Then yy = yp - 10
                        g.DrawString(A, StringFont, StringBrush, xx, yy)
                    End If
                End If
                ' Unlike the lateral profile, each point adds one line segment with no tick.
                ' Points with yDir 0 are bridged the same way.
                For j = 1 To R.RL(i).np
                    If R.RL(i).yDir(j) <> 0 Then
                        cpts = cpts + 1
                        yy = Yo + (MyG.Ymax - R.RL(i).yp(j)) * ScaleY + Math.Abs(R.RL(i).sy(j, MyN)) * SCLDraw * R.RL(i).yDir(j)
                        XA = Xo + (R.RL(i).xp(j) - MyG.Xmin) * ScaleX
                        g.DrawLine(p2, xp, yp, XA, yy)
                        xp = XA : yp = yy
                        ' The same tenth-point arrow rule as the lateral profile applies, counting
                        ' only points with nonzero yDir.
                        If cpts = nPTS Then
                            xx = XA
                            yy = Yo + (MyG.Ymax - R.RL(i).yp(j)) * ScaleY
                            Draw_Arrow_FromTo(g, xp, yp, xx, yy, CStr(Math.Round(R.RL(i).sy(j, MyN), 3)), False, Color.Black, StringFont, StringBrushE)
                            cpts = 0
                        End If
                    End If
                Next j
                j = R.RL(i).np
                If R.RL(i).yDir(j) <> 0 Then
                    ' The closing arrow reuses XA, the x position of the last point drawn in the
                    ' loop, together with that point's wall height.
                    xx = XA
                    yy = Yo + (MyG.Ymax - R.RL(i).yp(j)) * ScaleY
                    Draw_Arrow_FromTo(g, xp, yp, xx, yy, CStr(Math.Round(R.RL(i).sy(j, MyN), 3)), False, Color.Black, StringFont, StringBrushE)
                    If Math.Round(R.RL(i).sy(j, MyN), 3) <> 0 And Show_MinMax Then
                        A = CStr(Math.Round(R.RL(i).sy(j, MyN), 3))
                        yy = yp
                        If R.RL(i).yDir(j) = -1 Then yy = yp - 10
                        g.DrawString(A, StringFont, StringBrush, xx, yy)
                    End If
                End If
            Next i

        Catch ex As Exception

        End Try
        p2.Dispose() : StringFont.Dispose() : StringBrush.Dispose() : StringBrushE.Dispose()

    End Sub

    ''' <summary>
    ''' Draws the water-pressure profile of every segment for load MyN. Each point is offset by up *
    ''' SCLDraw pixels in a direction that stays fixed for the whole segment. Unlike the other
    ''' profiles, this one does not filter points by direction.
    ''' </summary>
    Public Sub Draw_WaterStresses_RT_Wall(ByRef g As Graphics, ByVal MyN As Integer, ByRef MyWW As Wall, ByRef R As RT_Wall, ByVal MyG As GraphSetting, ByVal SCLDraw As Double, ByVal Xo As Double, ByVal Yo As Double)
        Dim i, j As Integer
        Dim xx, yy, xp, yp, XA, XB, YA, YB As Integer
        Dim A As String

        Dim angXi, evalb As Double
        Dim Dir As Integer

        Dim ScaleX = MyG.ScaleX
        Dim ScaleY = MyG.ScaleY

        Dim XScal, YScal As Integer
        Dim nPTS, cpts As Integer
        Dim Xcoord, Ycoord As Integer
        nPTS = 10
        Dim nTot = R.RL.GetUpperBound(0)
        Dim XL, XC, YL, YC As Integer
        ' B_RT_Wall is evaluated once per segment and used below as an angle through Sin and Cos.
        ' This runs before the ReverseY check, so it happens even when nothing is drawn.
        Dim evalbB(nTot) As Double : For i = 0 To nTot : evalbB(i) = B_RT_Wall(R, i) : Next i
        Dim xt, yt As Integer

        If Not MyG.ReverseY Then Exit Sub

        Dim p2 As Pen = New Pen(Color.Black)
        p2.Width = 1
        Dim StringFont As Font = New Font("Arial", 8, FontStyle.Regular)
        Dim StringBrush As SolidBrush = New SolidBrush(Color.Blue)
        Dim StringBrushE As SolidBrush = New SolidBrush(Color.Black)

        YScal = Yo + (MyG.Ymax - MyWW.Top) * ScaleY
        XScal = Xo + (MyWW.X - MyG.Xmin) * ScaleX

        YC = Yo + (MyG.Ymax - MyWW.L) * ScaleY
        XC = MyWW.W * ScaleX
        YC = MyWW.L * ScaleY
        XC = System.Math.Max(5, XC)
        Try
            XL = XScal : YL = YScal
            For i = 0 To R.RL.GetUpperBound(0)
                j = 0
                ' There is no Abs here, so a negative up flips the profile to the other side of
                ' the wall. With evalb = 0 and RR = 20, the point lies 20 px left at the same
                ' height. With evalb = π/2, it lies 20 px higher.
                evalb = evalbB(i) : Dim RR = R.RL(i).up(j, MyN) * SCLDraw
                yp = Yo + (MyG.Ymax - R.RL(i).yp(j)) * ScaleY - RR * Math.Sin(evalb)
                xp = Xo + (R.RL(i).xp(j) - MyG.Xmin) * ScaleX - RR * Math.Cos(evalb)
                cpts = 0


                Xcoord = Xo + (R.RL(i).xp(j) - MyG.Xmin) * ScaleX
                Ycoord = Yo + (MyG.Ymax - R.RL(i).yp(j)) * ScaleY
                ' The first arrow is always drawn in blue, even when the pressure there is zero.
                Draw_Arrow_FromTo(g, xp, yp, Xcoord, Ycoord, CStr(Math.Round(R.RL(i).up(j, MyN), 3)), False, Color.Blue, StringFont, StringBrushE)


                ' Every point counts toward cpts, so arrows fall exactly on j = 10, 20, and so on.
                For j = 1 To R.RL(i).np : RR = R.RL(i).up(j, MyN) * SCLDraw
                    cpts = cpts + 1
                    yy = Yo + (MyG.Ymax - R.RL(i).yp(j)) * ScaleY - RR * Math.Sin(evalb)
                    xx = Xo + (R.RL(i).xp(j) - MyG.Xmin) * ScaleX - RR * Math.Cos(evalb)
                    g.DrawLine(p2, xp, yp, xx, yy)
                    xp = xx : yp = yy
                    If cpts = nPTS Then
                        Xcoord = Xo + (R.RL(i).xp(j) - MyG.Xmin) * ScaleX
                        Ycoord = Yo + (MyG.Ymax - R.RL(i).yp(j)) * ScaleY
                        Draw_Arrow_FromTo(g, xp, yp, Xcoord, Ycoord, CStr(Math.Round(R.RL(i).up(j, MyN), 3)), False, Color.Blue, StringFont, StringBrushE)
                        cpts = 0
                    End If
                Next j
                ' The closing arrow goes from the last profile point to the wall position of point
                ' np.
                j = R.RL(i).np
                Xcoord = Xo + (R.RL(i).xp(j) - MyG.Xmin) * ScaleX
                Ycoord = Yo + (MyG.Ymax - R.RL(i).yp(j)) * ScaleY
                Draw_Arrow_FromTo(g, xp, yp, Xcoord, Ycoord, CStr(Math.Round(R.RL(i).up(j, MyN), 3)), False, Color.Blue, StringFont, StringBrushE)

            Next i

        Catch ex As Exception

        End Try
        ' This disposal runs only on the path past the ReverseY check. The early Exit Sub at the
        ' top returns before any pen or brush is created.
        p2.Dispose() : StringFont.Dispose() : StringBrush.Dispose() : StringBrushE.Dispose()


    End Sub

End Module
