' Draws plan-view symbols for buildings and excavation supports onto a Graphics surface,
' converting metre coordinates to pixels from an origin, a scale and the graph window in
' GraphSetting. DrawPlan_Building draws either a grid of footings or a base slab, then hands each
' wall to DrawPlan_BuildingWall. DrawPlan_Supports repeats every support at its spacing S, either
' along Y or along a line at the section angle. It dispatches each copy by type to a drawing
' routine, looking up member data in the shared Tiebacks, Struts and Slabs arrays by the support's
' Index. DrawPlan_FixedSupport and DrawPlan_SpringSupport are two of those routines; inactive
' items in stage MyN are drawn in gray.
Option Strict Off
Option Explicit On

Imports System.Drawing.Drawing2D
Imports System.Math


Partial Module MOD_Draw2DPlan

    Public Sub DrawPlan_Building(ByRef g As Graphics, ByRef MyN As Integer, ByRef B As Building, ByRef MyG As GraphSetting, ByRef MyXo As Integer, ByRef MyYo As Integer, ByRef SCLP As Double, ByRef MyI As ProjectInformation, ByRef ShowLetters As Boolean, ByRef Xc As Double, ByRef Yc As Double)


        'Subroutine Description:
        'This subroutine draws a building in plan view.

        'Input Variables:
        '    g - Graphics
        '    B - Building to plot
        '    MyN - Project Stage Index
        '    MyG - GraphSetting
        '    MyXo, MyYo - Origins
        '    SCLP - Plan scale
        '    MyI - ProjectInformation

        Dim i, j As Integer

        ' A building gets either a footing grid or a base slab, never both; walls are drawn in
        ' either case afterwards.
        If B.UseBaseSlab = False Then

            'Create the footings
            Dim UB1, UB2 As Integer
            Dim myX, myY As Double
            ' Foot is a two-dimensional array, and every footing in it is tested, row by row.
            UB1 = UBound(B.Foot, 1)
            For i = 0 To UB1
                UB2 = UBound(B.Foot, 2)
                For j = 0 To UB2
                    myX = B.Foot(i, j).X      'm=meters
                    myY = B.Foot(i, j).Y      'm=meters
                    ' Both window bounds are inclusive, so a footing lying exactly on an edge of
                    ' the window is still drawn.
                    If myX >= MyG.Xmin And myX <= MyG.Xmax Then
                        If myY <= MyG.Ymax And myY >= MyG.Ymin Then
                            ' ShowLetters is passed twice, filling two separate parameters of
                            ' DrawPlan_Footing with the same flag.
                            DrawPlan_Footing(g, B.Foot(i, j), Color.LightGray, MyN, MyG, MyXo, MyYo, SCLP, ShowLetters, ShowLetters, MyI)
                        End If
                    End If
                Next j
            Next i

        Else

            'create the base slab
            UniformSurcharge_DrawPlan(g, B.BaseArea, MyN, MyG, MyXo, MyYo, Xc, Yc, 0.0, MyI)

        End If

        'Walls
        Try
            ' If Walls is Nothing or any wall draw throws, control jumps to the empty Catch;
            ' footings or slab are already drawn and no error reaches the caller.
            Dim UB As Integer = B.Walls.GetUpperBound(0)
            For i = 0 To UB
                ' Only walls with Load_K equal to zero are drawn here, always with a zero angle.
                If B.Walls(i).Load_K = 0 Then
                    MOD_Draw2DPlan.DrawPlan_BuildingWall(g, MyN, B.Walls(i), MyG, MyXo, MyYo, SCLP, MyI, 0.0)
                End If
            Next i
        Catch ex As Exception
        End Try

    End Sub

    Public Sub DrawPlan_BuildingWall(ByRef g As Graphics, ByRef MyN As Integer, ByRef B As BuildingWall, ByRef MyG As GraphSetting, ByRef MyXo As Integer, ByRef MyYo As Integer, ByRef SCLP As Double, ByRef MyI As ProjectInformation, ByRef THETA As Double)
        'Subroutine Description:
        'This subroutine draws a building wall in plan view.

        Dim i As Integer
        ' Elements 0 and 1 first hold the wall centreline ends; all four later become the corners
        ' of the wall outline.
        Dim myX(3), myY(3) As Double     'm=meters

        'get the coordinates
        If B.xb1 < MyG.Xmin Then Return
        If B.xb1 > MyG.Xmax Then Return
        If B.xb2 < MyG.Xmin Then Return
        If B.xb2 > MyG.Xmax Then Return
        If B.yb1 > MyG.Ymax Then Return
        If B.yb1 < MyG.Ymin Then Return
        If B.yb2 > MyG.Ymax Then Return
        If B.yb2 < MyG.Ymin Then Return

        'coordinates of the wall (meters)
        myX(0) = B.xb1
        myX(1) = B.xb2
        myY(0) = B.yb1
        myY(1) = B.yb2

        'Create the outline
        Dim L, Theta1 As Double
        L = Sqrt((myX(1) - myX(0)) ^ 2 + (myY(1) - myY(0)) ^ 2)
        ' Theta1 plus a quarter turn is taken as the direction perpendicular to the wall, along
        ' which the half thickness is offset.
        Theta1 = FindAnglefromX(myX(1), myY(1), myX(0), myY(0))
        Theta1 = Theta1 + PI / 2        'get perpendicular angle

        'meters
        myX(2) = myX(1) + 0.5 * B.T * Cos(Theta1)
        myX(3) = myX(0) + 0.5 * B.T * Cos(Theta1)
        myY(2) = myY(1) + 0.5 * B.T * Sin(Theta1)
        myY(3) = myY(0) + 0.5 * B.T * Sin(Theta1)

        'meters
        myX(1) = myX(1) - 0.5 * B.T * Cos(Theta1)
        myX(0) = myX(0) - 0.5 * B.T * Cos(Theta1)
        myY(1) = myY(1) - 0.5 * B.T * Sin(Theta1)
        myY(0) = myY(0) - 0.5 * B.T * Sin(Theta1)

        Dim myPoint(3) As Integer
        Dim myPointY(3) As Integer
        Dim gpth As GraphicsPath = New GraphicsPath
        Dim my_Pen1 As Pen = New Pen(Color.Black)
        Dim my_Brush As SolidBrush = New SolidBrush(B.MyColor)

        i = 0
        ' Screen Y grows downward, so Y is measured down from Ymax. With Xmin=0, Ymax=20, SCLP=10,
        ' MyXo=50, MyYo=30, point (3,5) maps to pixel (80,180); values are rounded on assignment
        ' to Integer.
        myPoint(i) = MyXo + SCLP * (myX(i) - MyG.Xmin)   'm
        myPointY(i) = MyYo + SCLP * (MyG.Ymax - myY(i))   'm

        For i = 1 To 3
            myPoint(i) = MyXo + SCLP * (myX(i) - MyG.Xmin)   'm
            myPointY(i) = MyYo + SCLP * (MyG.Ymax - myY(i))   'm
            ' Each pass joins the previous corner to the current one, giving edges 0-1, 1-2 and
            ' 2-3; CloseFigure then adds edge 3-0.
            gpth.AddLine(myPoint(i - 1), myPointY(i - 1), myPoint(i), myPointY(i))
        Next i
        gpth.CloseFigure()

        ' An active wall is filled with its own colour and outlined solid black; an inactive one
        ' gets no fill and a dashed gray outline.
        If B.IsActive(MyN) Then
            g.FillPath(my_Brush, gpth)
        End If
        If B.IsActive(MyN) = False Then
            my_Pen1.DashStyle = Drawing2D.DashStyle.Dash
            my_Pen1.Color = Color.Gray
        End If
        g.DrawPath(my_Pen1, gpth)
        gpth.Dispose()
        my_Pen1.Dispose()
        my_Brush.Dispose()


    End Sub

    Public Sub DrawPlan_Supports(ByRef g As Graphics, ByRef MyN As Integer, ByRef MySP() As Support, ByRef MyG As GraphSetting, ByRef MyI As ProjectInformation, ByRef MyXo As Integer, ByRef MyYo As Integer, ByRef SCLLOAD As Double, ByRef Ystart As Double, ByRef DS As DesignSection)

        'Subroutine Description:
        'This subroutine Draws the supports in the right Location

        Dim i As Integer
        Dim N As Integer
        Dim N1 As Integer
        Dim N2 As Integer
        Dim UB As Integer
        Dim PAR As Boolean


        UB = UBound(MySP)


        Dim Y As Double
        Dim j As Integer
        Dim jn1 As Integer
        Dim jn2 As Integer
        ' A zero section angle lays supports along the Y axis at X = MySP(i).X; any other angle
        ' uses the rotated layout in the Else branch.
        If DS.AngleFromY = 0 Then

            ' Supports are drawn from the last index down to 0, so lower-index supports paint over
            ' higher-index ones where they overlap.
            For i = UB To 0 Step -1 'start at the bottom
                'Find all Indexes

                'Find the highest and Lowest Coordinates
                N1 = (MyG.Ymin - Ystart) / MySP(i).S
                N2 = (MyG.Ymax - Ystart) / MySP(i).S

                jn1 = N1
                jn2 = N2
                For j = jn1 To jn2
                    Y = Ystart + MySP(i).S * j
                    ' Rounding can push a candidate just beyond the window, so each Y is checked
                    ' again before drawing.
                    If Y <= MyG.Ymax And Y >= MyG.Ymin Then
                        If MySP(i).IsActive(MyN) = True Then
                            Select Case MySP(i).Type
                                Case SupportType.Tieback
                                    ' Tiebacks, Struts and Slabs are looked up by the support's
                                    ' Index; rakers also read from Struts. PI is passed as the
                                    ' angle in this axis-aligned layout.
                                    DrawPlan_Tieback(g, MySP(i), Tiebacks(MySP(i).Index), MyN, MyXo, MyYo, Y, MyG, MyI, MySP(i).X, PI)
                                Case SupportType.Strut
                                    DrawPlan_Strut(g, MySP(i), Struts(MySP(i).Index), MyN, MyXo, MyYo, Y, MyG, MyI, DS, MySP(i).X, PI)
                                Case SupportType.Raker
                                    DrawPlan_Raker(g, MySP(i), Struts(MySP(i).Index), MyN, MyXo, MyYo, Y, MyG, MyI, DS, MySP(i).X, PI)
                                Case SupportType.FloorSlab
                                    DrawPlan_FloorSlab(g, MySP(i), Slabs(MySP(i).Index), MyN, MyXo, MyYo, Y, MyG, MyI, SCLLOAD, MySP(i).X, PI)
                                Case SupportType.FixedEarthSupport
                                    DrawPlan_FixedSupport(g, MySP(i), MyN, MyXo, MyYo, Y, MyG, MyI, MySP(i).X, PI)
                                Case SupportType.SpringSupport
                                    DrawPlan_SpringSupport(g, MySP(i), MyN, MyXo, MyYo, Y, MyG, MyI, DS, MySP(i).X, PI)
                            End Select
                        End If
                    End If
                Next j
            Next i

        Else

            Dim Theta As Double
            Dim myXmin, myXmax, myY1min, myY1max As Double
            Dim Xl, Yl, Xu, Yu As Double
            Dim Wxl, Wyl, Wxu, Wyu As Double
            Dim Xs, Ys As Double
            Dim arri, arrj, Warri, Warrj As Boolean
            Dim PARR As Boolean

            ' AngleFromY is in degrees; the quarter turn gives the direction along which support
            ' copies are stepped.
            Theta = DS.AngleFromY * PI / 180 + PI / 2 'RADIANS
            ' PAR gates drawing for supports on wall 0; when it is False those supports are
            ' skipped through HERE.
            PAR = ArrowBoxIntersect(DS.MyWall(0).X, DS.MyWall(0).Y, Theta, MyG.Xmin, MyG.Xmax, MyG.Ymax, MyG.Ymin, Xl, Yl, arri, Xu, Yu, arrj)
            ' PARR stays False unless a right wall is used and at least two walls exist, so
            ' supports with WallIndex 1 are otherwise skipped.
            If DS.UseRightWall = True And DS.MyWall.GetUpperBound(0) > 0 Then
                PARR = ArrowBoxIntersect(DS.MyWall(1).X, DS.MyWall(1).Y, Theta, MyG.Xmin, MyG.Xmax, MyG.Ymax, MyG.Ymin, Wxl, Wyl, Warri, Wxu, Wyu, Warrj)
            End If


            Dim X As Double
            Dim wangle As Double


            For i = UB To 0 Step -1 'START AT THE BOTTOM
                ' The active check is made once per support before any copies are placed, unlike
                ' the aligned branch which checks per copy.
                If MySP(i).IsActive(MyN) Then
                    'Find all Indexes
                    'FIND THE HIGHEST AND LOWEST COORDINATES
                    If MySP(i).WallIndex = 0 Then
                        If PAR = True Then
                            myXmin = Xu - Xl
                            myY1min = Yu - Yl
                            'coordinates to be tested
                            myXmax = Sqrt((Xu - DS.MyWall(0).X) ^ 2 + (Yu - DS.MyWall(0).Y) ^ 2) / MySP(i).S
                            myY1max = Sqrt((Xl - DS.MyWall(0).X) ^ 2 + (Yl - DS.MyWall(0).Y) ^ 2) / MySP(i).S

                            wangle = FindAnglefromX(Xu, Yu, DS.MyWall(0).X, DS.MyWall(0).Y)
                            ' A count is negated when FindAnglefromX gives an angle outside 0 to
                            ' PI, placing that end on the negative side, so counts 4 and 3 may
                            ' become 4 and -3.
                            If wangle >= 0 And wangle <= PI Then
                            Else
                                myXmax = myXmax * -1
                            End If


                            ' For wall 0 the copies are stepped from a base point moved by the
                            ' wall's W along Theta, while for wall 1 they start at the wall point
                            ' itself.
                            Xs = DS.MyWall(0).X + DS.MyWall(0).W * Cos(Theta)
                            Ys = DS.MyWall(0).Y + DS.MyWall(0).W * Sin(Theta)
                            wangle = FindAnglefromX(Xl, Yl, Xs, Ys)
                            If wangle >= 0 And wangle <= PI Then
                            Else
                                myY1max = myY1max * -1
                            End If

                            Xs = DS.MyWall(0).X + DS.MyWall(0).W * Cos(Theta)
                            Ys = DS.MyWall(0).Y + DS.MyWall(0).W * Sin(Theta)
                        Else
                            GoTo HERE
                        End If
                    ElseIf MySP(i).WallIndex = 1 Then

                        If PARR = True Then
                            myXmin = Wxu - Wxl
                            myY1min = Wyu - Wyl

                            'coordinates to be tested
                            myXmax = Sqrt((Wxu - DS.MyWall(1).X) ^ 2 + (Wyu - DS.MyWall(1).Y) ^ 2) / MySP(i).S
                            myY1max = Sqrt((Wxl - DS.MyWall(1).X) ^ 2 + (Wyl - DS.MyWall(1).Y) ^ 2) / MySP(i).S

                            wangle = FindAnglefromX(Wxu, Wyu, DS.MyWall(1).X, DS.MyWall(1).Y)
                            If wangle >= 0 And wangle <= PI Then
                            Else
                                myXmax = myXmax * -1
                            End If

                            wangle = FindAnglefromX(Wxl, Wyl, DS.MyWall(1).X, DS.MyWall(1).Y)
                            If wangle >= 0 And wangle <= PI Then
                            Else
                                myY1max = myY1max * -1
                            End If

                            Xs = DS.MyWall(1).X
                            Ys = DS.MyWall(1).Y
                        Else
                            GoTo HERE
                        End If
                    End If

                    ' All copies in this branch are drawn with the section angle plus a half turn,
                    ' in radians.
                    wangle = DS.AngleFromY * PI / 180 + PI
                    ' j is Integer, so the Double bounds are rounded to whole spacings; with
                    ' bounds -3 and 4, copies are placed at j = -3 through 4.
                    For j = Min(myY1max, myXmax) To Max(myXmax, myY1max)

                        ' Each copy sits j spacings from the base point along Theta; j = 2, S = 3
                        ' and Theta = PI/2 give (Xs, Ys + 6).
                        X = Xs + j * MySP(i).S * Cos(Theta)  'm
                        Y = Ys + j * MySP(i).S * Sin(Theta)  'm
                        Select Case MySP(i).Type
                            Case SupportType.Tieback
                                DrawPlan_Tieback(g, MySP(i), Tiebacks(MySP(i).Index), MyN, MyXo, MyYo, Y, MyG, _
                                                 MyI, X, wangle)
                            Case SupportType.Strut
                                DrawPlan_Strut(g, MySP(i), Struts(MySP(i).Index), MyN, MyXo, MyYo, Y, MyG, MyI, DS, X, wangle)
                            Case SupportType.Raker
                                DrawPlan_Raker(g, MySP(i), Struts(MySP(i).Index), MyN, MyXo, MyYo, Y, MyG, MyI, DS, X, wangle)
                            Case SupportType.FloorSlab
                                DrawPlan_FloorSlab(g, MySP(i), Slabs(MySP(i).Index), MyN, MyXo, MyYo, Y, MyG, MyI, SCLLOAD, X, wangle)
                            Case SupportType.FixedEarthSupport
                                DrawPlan_FixedSupport(g, MySP(i), MyN, MyXo, MyYo, Y, MyG, MyI, X, wangle)
                            Case SupportType.SpringSupport
                                DrawPlan_SpringSupport(g, MySP(i), MyN, MyXo, MyYo, Y, MyG, MyI, DS, X, wangle)
                        End Select

                    Next j
                End If
' Jump target for supports whose wall has no intersection result; it simply moves on to the next
' support.
HERE:
            Next i

        End If

    End Sub

    Public Sub DrawPlan_FixedSupport(ByRef g As Graphics, ByRef MySP As Support, ByRef MyStage As Integer, ByRef Xo As Integer, ByRef Yo As Integer, ByRef Ycoord As Double, ByRef MyG As GraphSetting, ByVal MyI As ProjectInformation, ByRef Xcoord As Double, ByRef THETArad As Double)

        Dim Xpos, Ypos, Xpos2, Ypos2 As Integer
        Dim width, Height, Rdeflectionline, Rwidth, Rheight As Integer

        ' The symbol is an 8 px circle between two 9 px by 4 px bars, with Rwidth halved to give
        ' each bar's width.
        Dim width1 As Integer = 8
        Rwidth = 18
        Rheight = 4

        Dim my_Pen1 As Pen = New Pen(Color.DimGray)
        Dim my_Brush1 As SolidBrush = New SolidBrush(Color.Red)


        Dim ScaleX As Double
        Dim ScaleY As Double
        ScaleX = MyG.ScaleX
        ScaleY = MyG.ScaleY

        'scale the geometry '2009
        Dim rXmin, rYmin As Double
        Dim rx As Integer
        Dim ry As Integer

        Dim MySPX As Double
        MySPX = MySP.X
        If THETArad <> PI Or THETArad <> 0 Then
            MySPX = Xcoord
        End If
        'get reversal values for x and y axes
        If MyG.ReverseX = False Then
            rx = 1     'times the multiplier, the measurement is postive and increasing the coordinate
            rXmin = MyG.Xmin
        Else
            rx = -1    'times the multiplier, the measurement is negative and decreases coordinate
            rXmin = MyG.Xmax
        End If
        If MyG.ReverseY = False Then
            ry = 1
            rYmin = MyG.Ymin
        Else
            ry = -1
            rYmin = MyG.Ymax
        End If

        'DRAW SUPPORT
        my_Pen1.Width = 1
        Xpos = Xo + (MySPX - rXmin) * rx * ScaleX  'pixels
        ' Unlike the building routines, Y here grows with pixel Y unless ReverseY is set.
        Ypos = Yo + (Ycoord - rYmin) * ry * ScaleY  'pixels
        my_Pen1.Color = Color.DarkBlue
        If MySP.IsActive(MyStage) = False Then
            my_Pen1.Color = Color.DimGray
            my_Brush1.Color = Color.DimGray
        End If
        'left bar
        Xpos2 = Xpos - Rwidth / 2 - width1 / 2 - 1
        Ypos2 = Ypos - Rheight / 2
        width = Rwidth / 2
        Height = Rheight

        g.FillRectangle(my_Brush1, Xpos2, Ypos2, width, Height)

        g.DrawRectangle(my_Pen1, Xpos2, Ypos2, width, Height)

        'right bar
        Xpos2 = Xpos + width1 / 2 + 1
        Ypos2 = Ypos - Rheight / 2
        g.FillRectangle(my_Brush1, Xpos2, Ypos2, width, Height)
        g.DrawRectangle(my_Pen1, Xpos2, Ypos2, width, Height)


        'center of support
        Xpos = Xpos - width1 / 2
        Ypos = Ypos - width1 / 2
        ' The circle is white when active; the stage check is repeated because the brush colour
        ' was just reset.
        my_Brush1.Color = Color.White
        If MySP.IsActive(MyStage) = False Then
            my_Pen1.Color = Color.DimGray
            my_Brush1.Color = Color.DimGray
        End If
        g.FillEllipse(my_Brush1, Xpos, Ypos, width1, width1)
        g.DrawEllipse(my_Pen1, Xpos, Ypos, width1, width1)
        my_Pen1.Dispose()
        my_Brush1.Dispose()


    End Sub

    Public Sub DrawPlan_SpringSupport(ByRef g As Graphics, ByRef MySP As Support, ByRef MyStage As Integer, ByRef Xo As Integer, ByRef Yo As Integer, ByRef Ycoord As Double, ByRef MyG As GraphSetting, ByRef MyI As ProjectInformation, ByRef DS As DesignSection, ByRef Xcoord As Double, ByRef THETArad As Double)

        Dim Xpos, Ypos, Xpos2, Ypos2 As Integer
        Dim width, Height, Rdeflectionline, Rwidth, Rheight As Integer

        Dim width1 As Integer = 8
        Rwidth = 18
        Rheight = 4
        Dim textheight As Integer = 20

        Dim my_Pen1 As Pen = New Pen(Color.DimGray)
        Dim my_Brush1 As SolidBrush = New SolidBrush(Color.Red)


        Dim ScaleX As Double
        Dim ScaleY As Double
        ScaleX = MyG.ScaleX
        ScaleY = MyG.ScaleY

        'scale the geometry '2009
        Dim rXmin, rYmin As Double
        Dim rx As Integer
        Dim ry As Integer

        Dim MySPX As Double
        MySPX = MySP.X
        If THETArad <> PI Or THETArad <> 0 Then
            MySPX = Xcoord
        End If

        'get reversal values for x and y axes
        If MyG.ReverseX = False Then
            rx = 1     'times the multiplier, the measurement is postive and increasing the coordinate
            rXmin = MyG.Xmin
        Else
            rx = -1    'times the multiplier, the measurement is negative and decreases coordinate
            rXmin = MyG.Xmax
        End If
        If MyG.ReverseY = False Then
            ry = 1
            rYmin = MyG.Ymin
        Else
            ry = -1
            rYmin = MyG.Ymax
        End If

        'DRAW SUPPORT
        Dim mytext As String
        Dim myfont As Font
        my_Pen1.Width = 1
        ' The same axis-reversal conversion as the fixed support gives the pixel point where the
        ' spring starts.
        Xpos = Xo + (MySPX - rXmin) * rx * ScaleX  'pixels
        Ypos = Yo + (Ycoord - rYmin) * ry * ScaleY  'pixels

        my_Pen1.Color = Color.DarkBlue
        If MySP.IsActive(MyStage) = False Then
            my_Pen1.Color = Color.DimGray
            my_Brush1.Color = Color.DimGray
            my_Pen1.DashStyle = Drawing2D.DashStyle.Dash
        End If

        'draw spring
        Dim gpth As GraphicsPath = New GraphicsPath
        Dim xt As Integer
        Dim yt As Integer
        ' The zigzag makes five 4 px steps right, alternating between Ypos+4 and Ypos-4, ending
        ' with a vertical stroke at Xpos+20 from Ypos+4 to Ypos-4. Xpos2 and yt keep that end
        ' point for the label.
        xt = Xpos
        yt = Ypos
        Xpos2 = xt + Rheight
        Ypos2 = Ypos + Rheight
        gpth.AddLine(xt, yt, Xpos2, Ypos2)
        xt = Xpos2 + Rheight
        yt = Ypos - Rheight
        gpth.AddLine(Xpos2, Ypos2, xt, yt)
        Xpos2 = xt + Rheight
        Ypos2 = Ypos + Rheight
        gpth.AddLine(xt, yt, Xpos2, Ypos2)
        xt = Xpos2 + Rheight
        yt = Ypos - Rheight
        gpth.AddLine(Xpos2, Ypos2, xt, yt)
        Xpos2 = xt + Rheight
        Ypos2 = Ypos + Rheight
        gpth.AddLine(xt, yt, Xpos2, Ypos2)
        yt = Ypos - Rheight
        gpth.AddLine(Xpos2, Ypos2, Xpos2, yt)
        g.DrawPath(my_Pen1, gpth)

        'center of support
        Xpos = Xpos - width1 / 2
        Ypos = Ypos - width1 / 2
        my_Brush1.Color = Color.White
        ' The dash style is reset so the centre circle is outlined solid even for an inactive
        ' spring; only its colour shows the stage.
        my_Pen1.DashStyle = Drawing2D.DashStyle.Solid
        If MySP.IsActive(MyStage) = False Then
            my_Pen1.Color = Color.DimGray
            my_Brush1.Color = Color.DimGray
        End If
        ' The circle is drawn after the zigzag, so it covers the start of the spring at Xpos,
        ' Ypos.
        g.FillEllipse(my_Brush1, Xpos, Ypos, width1, width1)
        g.DrawEllipse(my_Pen1, Xpos, Ypos, width1, width1)

        'draw prestress text
        If MySP.IsPrestressed(MyStage) Then
            myfont = New Font("Arial", 12, FontStyle.Bold)
            If DS.MyInfo.UnitSystem = Unit.English Then
                ' Prestress is divided by the spacing and rounded to a per-length value; 60 with S
                ' = 4 gives "p 15 k/ft" or "p 15 kN/m" depending on the unit system.
                mytext = "p " & System.Math.Round(MySP.Prestress(MyStage) / MySP.S) & " k/ft"
            Else
                mytext = "p " & System.Math.Round(MySP.Prestress(MyStage) / MySP.S) & " kN/m"
            End If
            ' The label starts 2 px right of the zigzag end and is raised half the text height
            ' above its top, at Ypos-14.
            Xpos = Xpos2 + 2
            Ypos = yt - textheight / 2
            my_Brush1.Color = Color.Black
            g.DrawString(mytext, myfont, my_Brush1, Xpos, Ypos)
            myfont.Dispose()
        End If
        gpth.Dispose()
        my_Pen1.Dispose()
        my_Brush1.Dispose()


    End Sub

End Module
