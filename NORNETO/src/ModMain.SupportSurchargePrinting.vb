Imports System.Math
Imports System.Runtime.InteropServices

Partial Module ModMain
    'In this module there are the reporter procedures
    'to draw the 2D graphs
    'the settings for 2D graphs are in MODgraphs module
    '
    Public Sub DrawFixedSupportP(ByRef ev As Printing.PrintPageEventArgs, _
                            ByVal MySP As Support, ByVal MyStage As Integer, _
                            ByVal Xo As Integer, ByVal Yo As Integer, _
                            ByRef MyG As GraphSetting, ByVal MyI As ProjectInformation, _
                            ByVal MyWidth As Integer, ByVal MyHeight As Integer)

        Dim MyGraph As Graphics = ev.Graphics
        ' This procedure draws a "Fixed Point" type support
        ' along the two Global axis (X,Z)
        Dim MyScaleX As Double
        Dim MyScaleY As Double
        Dim SignX As Integer
        Dim SignY As Integer
        Dim MinX As Double
        Dim MinY As Double
        Dim X As Integer
        Dim X0 As Integer
        Dim Y As Integer
        Dim Y0 As Integer
        Dim DimX As Integer
        Dim DimY As Integer
        Dim ux As Integer
        Dim uy As Integer
        Dim Radius As Integer = 8
        Dim Hsquare As Integer = 18
        Dim Vsquare As Integer = 4
        Dim MyPen As New Pen(Color.DimGray)
        Dim MyBrush As New SolidBrush(Color.Red)


        'Find the conversion factors
        MyScaleX = MyG.ScaleX
        MyScaleY = MyG.ScaleY
        If MyG.UseAutoScale Then
            ' Auto scale leaves a 40 px horizontal and 50 px vertical margin. A page 840 px wide
            ' over an X range of 20 gives 40 px per model unit. If Xmax equals Xmin the scale is
            ' infinite, and storing the pixel coordinates below in Integers then throws
            ' OverflowException.
            MyScaleX = (MyWidth - 40) / ABS(MyG.Xmax - MyG.Xmin)
            MyScaleY = (MyHeight - 50) / ABS(MyG.Ymax - MyG.Ymin)
        End If
        ' Reversing an axis measures from the opposite limit with a negative sign. With Xmin 0 and
        ' Xmax 20 reversed, X 5 lands (5 - 20) * -1 = 15 units right of Xo.
        If MyG.ReverseX = False Then
            SignX = +1
            MinX = MyG.Xmin
        Else
            SignX = -1
            MinX = MyG.Xmax
        End If
        If MyG.ReverseY = False Then
            SignY = +1
            MinY = MyG.Ymin
        Else
            SignY = -1
            MinY = MyG.Ymax
        End If

        'Thickness of Pen to draw boundaries
        MyPen.Width = 1.0F
        'Global coordinates of the JOINT (always same stage)
        X0 = Xo + (MySP.X - MinX) * SignX * MyScaleX
        ' global X0 coordinate of the JOINT
        Y0 = Yo + (MySP.Z - MinY) * SignY * MyScaleY
        ' global Y0 coordinate of the JOINT

        'PAINTS THE SUPPORT
        ' DRAW THE MARKER OF THE SUPPORT
        MyPen.Color = Color.DarkBlue ' same color for both X-Z direction
        If MySP.IsActive(MyStage) = False Then
            MyPen.Color = Color.DimGray
            MyBrush.Color = Color.DimGray
        End If

        ' DRAW SUPPORT in global X direction
        ux = X0 - (Hsquare / 2.0) - (Radius / 2.0) - 1.0
        uy = Y0 - Vsquare / 2.0
        DimX = Hsquare / 2.0
        DimY = Vsquare
        MyGraph.FillRectangle(MyBrush, ux, uy, DimX, DimY)
        MyGraph.DrawRectangle(MyPen, ux, uy, DimX, DimY)

        ' DRAW SUPPORT in global Z direction
        ux = X0 + (Radius / 2.0) + 1.0
        uy = Y0 - Vsquare / 2.0
        MyGraph.FillRectangle(MyBrush, ux, uy, DimX, DimY)
        MyGraph.DrawRectangle(MyPen, ux, uy, DimX, DimY)


        ' DRAWS THE "JOINT"
        X0 = X0 - Radius / 2.0
        Y0 = Y0 - Radius / 2.0
        ' An active joint is filled white; the red brush above is used only for the bars.
        MyBrush.Color = Color.White
        If MySP.IsActive(MyStage) = False Then
            MyPen.Color = Color.DimGray
            MyBrush.Color = Color.DimGray
        End If
        MyGraph.FillEllipse(MyBrush, X0, Y0, Radius, Radius)
        MyGraph.DrawEllipse(MyPen, X0, Y0, Radius, Radius)

        MyPen.Dispose()
        MyBrush.Dispose()
    End Sub
    Public Sub DrawSpringSupportP(ByRef ev As Printing.PrintPageEventArgs, _
                            ByVal MySP As Support, ByVal MyStage As Integer, _
                            ByVal Xo As Integer, ByVal Yo As Integer, _
                            ByRef MyG As GraphSetting, ByVal MyI As ProjectInformation, _
                            ByVal MyWidth As Integer, ByVal MyHeight As Integer)

        ' REPORTER VERSION
        ' This procedure draws a "Spring Support" type support
        ' along the Global Y axis, downward
        Dim MyGraph As Graphics = ev.Graphics
        Dim MyScaleX As Double
        Dim MyScaleY As Double
        Dim SignX As Integer
        Dim SignY As Integer
        Dim MinX As Double
        Dim MinY As Double
        Dim X As Integer
        Dim X0 As Integer
        Dim Y As Integer
        Dim Y0 As Integer
        Dim X1 As Integer
        Dim Y1 As Integer
        Dim X2 As Integer
        Dim Y2 As Integer
        Dim DimX As Integer
        Dim DimY As Integer
        Dim ux As Integer
        Dim uy As Integer
        Dim Radius As Integer = 8
        Dim Hsquare As Integer = 18
        Dim Vsquare As Integer = 4
        Dim MyPen As New Pen(Color.DimGray)
        Dim MyBrush As New SolidBrush(Color.Red)

        Dim VW, VH As Single
        Dim StrP As String

        'Find the conversion factors
        MyScaleX = MyG.ScaleX
        MyScaleY = MyG.ScaleY
        If MyG.UseAutoScale Then
            MyScaleX = (MyWidth - 40) / Abs(MyG.Xmax - MyG.Xmin)
            MyScaleY = (MyHeight - 50) / Abs(MyG.Ymax - MyG.Ymin)
        End If
        If MyG.ReverseX = False Then
            SignX = +1
            MinX = MyG.Xmin
        Else
            SignX = -1
            MinX = MyG.Xmax
        End If
        If MyG.ReverseY = False Then
            SignY = +1
            MinY = MyG.Ymin
        Else
            SignY = -1
            MinY = MyG.Ymax
        End If

        'Thickness of Pen to draw boundaries
        MyPen.Width = 1.0F

        'Global coordinates of the TOP of the SPRING (always same stage)
        X0 = Xo + (MySP.X - MinX) * SignX * MyScaleX
        ' global X coordinate of the Top of the SPRING
        Y0 = Yo + (MySP.Z - MinY) * SignY * MyScaleY
        ' global Y coordinate of the Top of the SPRING

        'PAINTS THE SUPPORT
        ' DRAW SPRING in global Y direction
        MyPen.Color = Color.DarkBlue
        If MySP.IsActive(MyStage) = False Then
            MyPen.Color = Color.DimGray
            MyBrush.Color = Color.DimGray
            MyPen.DashStyle = Drawing2D.DashStyle.Dash
        End If

        Dim MyPath As New Drawing2D.GraphicsPath()
        X1 = X0
        Y1 = Y0
        ' The zigzag runs rightward from the node in five 4 px steps, alternating 4 px below and
        ' above Y0. It ends in a vertical bar at X0 + 20, from Y0 + 4 to Y0 - 4.
        X2 = X1 + Vsquare
        Y2 = Y0 + Vsquare
        MyPath.AddLine(X1, Y1, X2, Y2)

        X1 = X2 + Vsquare
        Y1 = Y0 - Vsquare
        MyPath.AddLine(X2, Y2, X1, Y1)

        X2 = X1 + Vsquare
        Y2 = Y0 + Vsquare
        MyPath.AddLine(X1, Y1, X2, Y2)

        X1 = X2 + Vsquare
        Y1 = Y0 - Vsquare
        MyPath.AddLine(X2, Y2, X1, Y1)

        X2 = X1 + Vsquare
        Y2 = Y0 + Vsquare
        MyPath.AddLine(X1, Y1, X2, Y2)

        Y1 = Y0 - Vsquare
        MyPath.AddLine(X2, Y2, X2, Y1)

        MyGraph.DrawPath(MyPen, MyPath)
        MyPath.Dispose()

        ' DRAWS THE Top NODE of the spring
        X0 = X0 - Radius / 2.0
        Y0 = Y0 - Radius / 2.0
        MyBrush.Color = Color.White
        ' Resetting the dash here keeps the node outline solid even for an inactive spring.
        MyPen.DashStyle = Drawing2D.DashStyle.Solid
        If MySP.IsActive(MyStage) = False Then
            MyPen.Color = Color.DimGray
            MyBrush.Color = Color.DimGray
        End If
        MyGraph.FillEllipse(MyBrush, X0, Y0, Radius, Radius)
        MyGraph.DrawEllipse(MyPen, X0, Y0, Radius, Radius)

        ' The label is Prestress divided by S, rounded to a whole number: 300 over S 4 prints "p
        ' 75". UnitSystem 1 gets the k/ft label and any other value gets kN/m; the number itself
        ' is not converted.
        If MySP.IsPrestressed(MyStage) Then
            Dim MyFont As New Font("Arial", 12, FontStyle.Bold)
            If MyI.UnitSystem = 1 Then
                StrP = "p" & " " & Math.Round(MySP.Prestress(MyStage) / MySP.S) & " k/ft"
            Else
                StrP = "p" & " " & Math.Round(MySP.Prestress(MyStage) / MySP.S) & " kN/m"
            End If
            ' The label sits 2 px right of the closing bar and 10 px above its upper end (Y0 -
            ' 14).
            VW = X2 + 2
            VH = Y1 - 10
            MyBrush.Color = Color.Black
            MyGraph.DrawString(StrP, MyFont, MyBrush, VW, VH)
            MyFont.Dispose()
        End If

        MyPen.Dispose()
        MyBrush.Dispose()
    End Sub
    Public Sub DrawRakerP(ByRef ev As Printing.PrintPageEventArgs, _
                          ByVal MySP As Support, ByVal MyST As Strut, _
                          ByVal MyStage As Integer, _
                          ByVal Xo As Integer, ByVal Yo As Integer, _
                          ByRef MyG As GraphSetting, ByVal MyI As ProjectInformation, _
                          ByVal MyWidth As Integer, ByVal MyHeight As Integer)
        'REPORTER VERSION
        ' This procedure draws a "Raker Support" type support
        ' LFree property !!!!!
        Dim MyGraph As Graphics = ev.Graphics
        Dim MyScaleX As Double
        Dim MyScaleY As Double
        Dim SignX As Integer
        Dim SignY As Integer
        Dim MinX As Double
        Dim MinY As Double
        Dim X As Integer
        Dim X0 As Integer
        Dim Y As Integer
        Dim Y0 As Integer
        Dim X1 As Integer
        Dim Y1 As Integer
        Dim X2 As Integer
        Dim Y2 As Integer
        Dim DimX As Integer
        Dim DimY As Integer
        Dim ux As Integer
        Dim uy As Integer
        Dim Xf As Integer
        Dim Yf As Integer
        Dim dX As Integer
        Dim dY As Integer
        Dim Radius As Integer = 8
        Dim Hsquare As Integer = 18
        Dim Vsquare As Integer = 4
        Dim MyPen As New Pen(Color.DimGray)
        Dim xx, yy As Single
        Dim MyBrush As New SolidBrush(Color.LightGray)
        ' D is divided by MyScaleLD, which is 12 unless UnitSystem is 2 or more, in which case
        ' ConvLD is used.
        Dim MyScaleLD As Double = 12.0 / 1.0
        If MyI.UnitSystem >= 2 Then
            MyScaleLD = MyI.ConvLD
        End If
        'Find the conversion factors
        MyScaleX = MyG.ScaleX
        MyScaleY = MyG.ScaleY
        If MyG.UseAutoScale Then
            MyScaleX = (MyWidth - 40) / Abs(MyG.Xmax - MyG.Xmin)
            MyScaleY = (MyHeight - 50) / Abs(MyG.Ymax - MyG.Ymin)
        End If
        If MyG.ReverseX = False Then
            SignX = +1
            MinX = MyG.Xmin
        Else
            SignX = -1
            MinX = MyG.Xmax
        End If
        If MyG.ReverseY = False Then
            SignY = +1
            MinY = MyG.Ymin
        Else
            SignY = -1
            MinY = MyG.Ymax
        End If

        'Global coordinates of the TOP of the RAKER  (always same stage)
        X0 = Xo + (MySP.X - MinX) * SignX * MyScaleX
        ' global X coordinate of the Top of the RAKER
        Y0 = Yo + (MySP.Z - MinY) * SignY * MyScaleY
        ' global Y coordinate of the Top of the RAKER

        'Global coordinates of the BOTTOM of the RAKER ((always same stage))
        X = Xo + (MySP.X - MySP.Lfree * Cos(MySP.Angle * pi / 180.0) - MinX) * SignX * MyScaleX
        ' global X coordinate of the Bottom of the RAKER
        Y = Yo + (MySP.Z - MySP.Lfree * Sin(MySP.Angle * pi / 180.0) - MinY) * SignY * MyScaleY
        ' global Y coordinate of the Bottom of the RAKER
        Dim MyAngle As Double = MySP.Angle * pi / 180.0
        Xf = X0
        dY = Y0

        Dim MyPath As New Drawing2D.GraphicsPath()

        'raker thickness in pixels
        Dim MyThickness As Integer = Max(2.0, MyST.D * 0.5 * MyScaleX / MyScaleLD)
        MyPen.Width = MyThickness ' thickness for both direction
        'DRAW SUPPORT 
        '' line
        MyPen.Color = Color.DimGray
        MyPen.DashStyle = Drawing2D.DashStyle.Dash
        ' DRAW only the Raker LINE/clear Otherwise if not active
        If MySP.IsActive(MyStage) Then
            MyPen.DashStyle = Drawing2D.DashStyle.Solid
            MyPen.Color = Color.LightGray
            MyPen.Width = 1.0
            ' These are the default edges for the shallow case: both ends shifted MyThickness up
            ' on screen. The steep branch overwrites dY and yy.
            dY = Y0 - MyThickness
            yy = Y - MyThickness
            MyPen.Color = Color.Black
            ' DRAW LINE + RECTANGLE NODE (active stage)
            If MySP.Angle >= 60.0 And MySP.Angle <= 120.0 Then ' SECTION INCLINATION GREATER THEN 60° but less then 120°
                ' Xf/dY and xx/yy hold one edge at the top and bottom, while X0/Y0 and X/Y move to
                ' the other edge. The DrawLine after the If therefore traces that edge, not the
                ' axis.
                Xf = X0 + MyThickness * Sin(MyAngle)
                X0 = X0 - MyThickness * Sin(MyAngle)
                xx = X + MyThickness * Sin(MyAngle)
                X = X - MyThickness * Sin(MyAngle)

                dY = Y0 + MyThickness * Cos(MyAngle)
                Y0 = Y0 - MyThickness * Cos(MyAngle)
                yy = Y + MyThickness * Cos(MyAngle)
                Y = Y - MyThickness * Cos(MyAngle)

                MyPath.AddLine(X0, Y0, X, Y)
                MyPath.AddLine(X, Y, xx, yy)
                MyPath.AddLine(xx, yy, Xf, dY)
                MyPath.AddLine(Xf, dY, X0, Y0)
            Else
                MyPath.AddLine(X0, dY, X, yy)
                MyPath.AddLine(X, Y - MyThickness, X, Y + MyThickness)
                MyPath.AddLine(X, Y + MyThickness, X0, Y0 + MyThickness)
                MyPath.AddLine(X0, Y0 + MyThickness, X0, Y0 - MyThickness)
            End If

            ' The outline is filled light grey and drawn with the 1 px black pen set above.
            MyGraph.FillPath(MyBrush, MyPath)
            MyGraph.DrawPath(MyPen, MyPath)
        End If
        MyPath.Dispose()
        ' For an inactive raker the pen is still the dashed grey one at width MyThickness, so only
        ' this line is drawn.
        MyGraph.DrawLine(MyPen, X0, Y0, X, Y)
        
        If MySP.IsPrestressed(MyStage) Then
            Dim MyFont As New Font("Arial", 12, FontStyle.Bold)
            Dim StrP As String
            If MyI.UnitSystem = 1 Then
                StrP = "p" & " " & Math.Round(MySP.Prestress(MyStage) / MySP.S) & " k/ft"
            Else
                StrP = "p" & " " & Math.Round(MySP.Prestress(MyStage) / MySP.S) & " kN/m"
            End If

            ' The label is centred on the raker midpoint at about 5 px per character, and raised 6
            ' px for the 12 pt font.
            xx = (Xf + X) / 2.0 - StrP.Length * 5
            yy = (dY + Y) / 2.0 - 6.0
            MyGraph.DrawString(StrP, MyFont, MyBrush, xx, yy)
            MyFont.Dispose()
        End If
        MyPen.Dispose()
        MyBrush.Dispose()
    End Sub
    Public Sub DrawSurchargesP(ByRef target As Printing.PrintPageEventArgs, ByVal MySUR() As Surcharge, _
                 ByVal MyStage As Integer, _
                 ByVal Xo As Integer, ByVal Yo As Integer, _
                 ByRef MyG As GraphSetting, ByVal MyI As ProjectInformation, _
                 ByVal MyWidth As Integer, ByVal MyHeight As Integer, _
                 ByVal SCLLOAD As Double, ByRef DS As DesignSection)

        Dim Index As Integer
        Dim LimitIndex As Integer
        Try
            ' If the array is Nothing, GetUpperBound throws. LimitIndex 0 then makes MySUR(0)
            ' throw inside the loop, where the error is swallowed, so nothing is drawn. An empty
            ' array gives -1 and the loop does not run.
            LimitIndex = MySUR.GetUpperBound(0)
        Catch ex As Exception
            LimitIndex = 0
        End Try
        For Index = 0 To LimitIndex
            ' Each surcharge has its own Try, so a failing item skips only itself. The flags are
            ' tested independently: an item that is both IsSurface and IsOnWall is drawn by both
            ' routines.
            Try
                'REPORTER OK
                If MySUR(Index).IsSurface Then _
                    DrawSurfaceSurchargeP(target, MySUR(Index), _
                    MyStage, _
                    Xo, Yo, MyG, MyI, MyWidth, MyHeight, SCLLOAD, DS)
                If MySUR(Index).IsOnWall Then _
                    DrawWallSurchargeP(target, MySUR(Index), MyStage, _
                    Xo, Yo, MyG, MyI, MyWidth, MyHeight, SCLLOAD)
                ' Anything that is neither a surface nor an on-wall load is drawn as a
                ' concentrated load.
                If Not MySUR(Index).IsSurface And Not MySUR(Index).IsOnWall Then _
                    DrawSurchargeP(target, MySUR(Index), MyStage, _
                    Xo, Yo, MyG, MyI, MyWidth, MyHeight, SCLLOAD)

            Catch ex As Exception
            End Try
        Next

    End Sub
    '-------------------------------------------------------------------
    '*** OK
    Public Sub DrawSurfaceSurchargeP(ByRef target As Printing.PrintPageEventArgs, ByVal MySU As Surcharge, _
                                     ByVal MyStage As Integer, _
                                     ByVal Xo As Integer, ByVal Yo As Integer, _
                                     ByRef MyG As GraphSetting, ByVal MyI As ProjectInformation, _
                                     ByVal MyWidth As Integer, ByVal MyHeight As Integer, _
                                     ByVal SCLLOAD As Double, ByRef DS As DesignSection)

        ' draws a  surcharge LOAD with its Alpha angles
        Dim MyGraph As Graphics = target.Graphics
        Dim MyScaleX As Double
        Dim MyScaleY As Double
        Dim SignX As Integer
        Dim SignY As Integer
        Dim MinX As Double
        Dim MinY As Double
        Dim X As Integer
        Dim X0 As Integer
        Dim Y As Integer
        Dim Y0 As Integer
        Dim X1 As Integer
        Dim Y1 As Integer
        Dim X2 As Integer
        Dim Y2 As Integer
        Dim DimX As Integer
        Dim DimY As Integer
        Dim ux As Integer
        Dim uy As Integer
        Dim Xf As Integer
        Dim Yf As Integer
        Dim dX As Integer
        Dim dY As Integer
        Dim LimitIndex As Integer
        Dim SCLLOAD1 As Double = SCLLOAD ' set a scale for the load
        Dim N As Integer = 8 ' lenght of spike
        Dim Rx As Integer = 8 ' radius of surcharge
        Dim MyPen As New Pen(Color.DimGray)
        Dim MyBrush As New SolidBrush(Color.Red)


        'Find the conversion factors
        MyScaleX = MyG.ScaleX
        MyScaleY = MyG.ScaleY
        Dim nPoints As Integer = 0 ' number of points to draw the load
        If MyG.UseAutoScale Then
            MyScaleX = (MyWidth - 40) / Abs(MyG.Xmax - MyG.Xmin)
            MyScaleY = (MyHeight - 50) / Abs(MyG.Ymax - MyG.Ymin)
        End If

        If MyG.ReverseX = False Then
            SignX = +1
            MinX = MyG.Xmin
        Else
            SignX = -1
            MinX = MyG.Xmax
        End If
        If MyG.ReverseY = False Then
            SignY = +1
            MinY = MyG.Ymin
        Else
            SignY = -1
            MinY = MyG.Ymax
        End If

        'Thickness of Pen to draw boundaries
        MyPen.Width = 1.0F

        'DRAW THE LOAD
        ' only vertical load active in STAGE (y direction)
        'Global coordinates of the Beginning of the surface load
        X0 = Xo + (MySU.X(0) - MinX) * SignX * MyScaleX
        ' global X coordinate
        Y0 = Yo + (MySU.Z(0, 0) - MinY) * SignY * MyScaleY
        ' global Y coordinate
        ' DRAW THE LOAD if only active in STAGE 
        MyPen.Color = Color.Red
        If MySU.IsActive(MyStage) = False Then
            MyPen.Color = Color.DimGray
            MyBrush.Color = Color.DimGray
        End If


        ' Only surface loads are drawn here; other kinds leave the page unchanged.
        If MySU.IsSurface Then
            ' load on soil surface
            Dim k As Integer
            Dim Xsup As Double
            Dim Ysup As Double
            Dim m1 As Double
            Dim m2 As Double
            ' Point 0 is always the load start. Interior vertices follow, and the end point is
            ' appended last, so index nPoints is always the end.
            Dim SUPP_X(0) As Double
            Dim SUPP_Z(0) As Double
            Dim SUPP_qX(0) As Double
            Dim SUPP_qZ(0) As Double
            SUPP_X(0) = MySU.X(0)
            ' Start and end heights come from Z(,MyStage); X is the same for every stage.
            SUPP_Z(0) = MySU.Z(0, MyStage)
            SUPP_qX(0) = MySU.qX(0, MyStage)
            SUPP_qZ(0) = MySU.qZ(0, MyStage)

            If MySU.IsAtLeft Then ' the load is on the left soil surface
                LimitIndex = DS.Stages(MyStage).SurfaceL.GetUpperBound(0)
                Try
                    ' These are the slopes of the vertical and horizontal intensity per unit X,
                    ' used to interpolate at each profile vertex. If qZ goes from 10 to 20 over X
                    ' 0 to 5, m1 = 2, so a vertex at X 2 gets 14. Equal X(0) and X(1) raise no
                    ' error in Double division: the slope becomes infinite or NaN rather than
                    ' reaching the Catch.
                    m1 = (MySU.qZ(1, MyStage) - MySU.qZ(0, MyStage)) / (MySU.X(1) - MySU.X(0))
                Catch ex As Exception
                    m1 = 0.0
                End Try
                Try
                    m2 = (MySU.qX(1, MyStage) - MySU.qX(0, MyStage)) / (MySU.X(1) - MySU.X(0))
                Catch ex As Exception
                    m2 = 0.0
                End Try

                ' Only vertices inside [X(0), X(1)], ends included, are added, in the order they
                ' appear in SurfaceL. The loop stops at LimitIndex - 1, so the last profile vertex
                ' is never tested. A vertex exactly at X(0) or X(1) repeats the start or end
                ' point.
                For k = 0 To LimitIndex - 1 'it draws the surcharge between START-END
                    Xsup = DS.Stages(MyStage).SurfaceL(k).X
                    Ysup = DS.Stages(MyStage).SurfaceL(k).Y
                    If Xsup >= MySU.X(0) And Xsup <= MySU.X(1) Then
                        nPoints += 1
                        ReDim Preserve SUPP_X(nPoints)
                        ReDim Preserve SUPP_Z(nPoints)
                        ReDim Preserve SUPP_qX(nPoints)
                        ReDim Preserve SUPP_qZ(nPoints)
                        SUPP_X(nPoints) = Xsup
                        SUPP_Z(nPoints) = Ysup
                        SUPP_qZ(nPoints) = MySU.qZ(0, MyStage) + m1 * (Xsup - MySU.X(0))
                        SUPP_qX(nPoints) = MySU.qX(0, MyStage) + m2 * (Xsup - MySU.X(0))
                    End If
                Next
            Else
                'Global coordinates of the Beginning of the surface load
                LimitIndex = DS.Stages(MyStage).SurfaceR.GetUpperBound(0)
                Try
                    m1 = (MySU.qZ(1, MyStage) - MySU.qZ(0, MyStage)) / (MySU.X(1) - MySU.X(0))
                Catch ex As Exception
                    m1 = 0.0
                End Try
                Try
                    m2 = (MySU.qX(1, MyStage) - MySU.qX(0, MyStage)) / (MySU.X(1) - MySU.X(0))
                Catch ex As Exception
                    m2 = 0.0
                End Try

                For k = 0 To LimitIndex - 1 'it draws the surcharge between START-END
                    Xsup = DS.Stages(MyStage).SurfaceR(k).X
                    Ysup = DS.Stages(MyStage).SurfaceR(k).Y
                    If Xsup >= MySU.X(0) And Xsup <= MySU.X(1) Then
                        nPoints += 1
                        ReDim Preserve SUPP_X(nPoints)
                        ReDim Preserve SUPP_Z(nPoints)
                        ReDim Preserve SUPP_qX(nPoints)
                        ReDim Preserve SUPP_qZ(nPoints)
                        SUPP_X(nPoints) = Xsup
                        SUPP_Z(nPoints) = Ysup
                        SUPP_qZ(nPoints) = MySU.qZ(0, MyStage) + m1 * (Xsup - MySU.X(0))
                        SUPP_qX(nPoints) = MySU.qX(0, MyStage) + m2 * (Xsup - MySU.X(0))
                    End If
                Next
            End If
            ' last point
            nPoints += 1
            ReDim Preserve SUPP_X(nPoints)
            ReDim Preserve SUPP_Z(nPoints)
            ReDim Preserve SUPP_qX(nPoints)
            ReDim Preserve SUPP_qZ(nPoints)
            SUPP_X(nPoints) = MySU.X(1)
            SUPP_Z(nPoints) = MySU.Z(1, MyStage)
            SUPP_qZ(nPoints) = MySU.qZ(1, MyStage)
            SUPP_qX(nPoints) = MySU.qX(1, MyStage)

            'selects the first point
            X1 = Xo + (SUPP_X(0) - MinX) * SignX * MyScaleX
            ' global X coordinate
            Y1 = Yo + (SUPP_Z(0) - MinY) * SignY * MyScaleY
            ' global Y coordinate
            X = X1
            Y = Y1

            ' An active load is drawn solid red at 2 px, an inactive one dashed grey at 1 px. This
            ' overrides the colour set above.
            If MySU.IsActive(MyStage) = True Then
                MyPen.Color = Color.Red
                MyPen.Width = 2.0F
                MyPen.DashStyle = Drawing2D.DashStyle.Solid
            Else
                MyPen.Color = Color.DimGray
                MyPen.Width = 1.0F
                MyPen.DashStyle = Drawing2D.DashStyle.Dash
            End If

            For k = 0 To nPoints
                'Global coordinates of the surface load
                X0 = Xo + (SUPP_X(k) - MinX) * SignX * MyScaleX
                ' global X coordinate
                Y0 = Yo + (SUPP_Z(k) - MinY) * SignY * MyScaleY
                ' global Y coordinate
                dX = X0 - SUPP_qX(k) * SCLLOAD1 ' length of load
                dY = Y0 - SUPP_qZ(k) * SCLLOAD1
                'draws the load arrow
                m2 = Atan(SUPP_qX(k) / SUPP_qZ(k))
                ' This is the magnitude of the load vector, rounded to three decimals. qX 3 and qZ
                ' 4 give 5, so the arrow is 5 * SCLLOAD1 pixels long.
                Xsup = Math.Round((SUPP_qX(k) ^ 2 + SUPP_qZ(k) ^ 2) ^ 0.5, 3) ' Resultant
                DrawLeaderP(target, X0, Y0, Xsup * SCLLOAD1, pi / 2.0 - m2, N, 0.0, Xsup, MyPen, MyWidth, MyHeight)
                ' draws the "history" of loads 
                MyGraph.DrawLine(MyPen, dX, dY, X, Y) ' the line traght the surface
                ' On the first pass this line has zero length. After that it joins consecutive
                ' base points along the ground profile.
                MyGraph.DrawLine(MyPen, X0, Y0, X1, Y1) ' the line traght the loads arrows
                ' Keep this point's tail and base so the next pass can join to them.
                X = dX ' and assign the old point to previous
                Y = dY
                X1 = X0
                Y1 = Y0
            Next
        End If

        MyPen.Dispose()
        MyBrush.Dispose()
    End Sub
    '------------------------------------------------------------------------
    '*** OK
    Public Sub DrawSurchargeP(ByRef target As Printing.PrintPageEventArgs, ByVal MySU As Surcharge, _
       ByVal MyStage As Integer, _
       ByVal Xo As Integer, ByVal Yo As Integer, _
       ByRef MyG As GraphSetting, ByVal MyI As ProjectInformation, _
       ByVal MyWidth As Integer, ByVal MyHeight As Integer, ByVal SCLLOAD As Double)

        ' REPORTER VERSION
        'Draws a concentrated LOAD with its Alpha angles
        Dim Index As Integer
        Dim MyGraph As Graphics = target.Graphics
        Dim MyScaleX As Double
        Dim MyScaleY As Double
        Dim SignX As Integer
        Dim SignY As Integer
        Dim MinX As Double
        Dim MinY As Double
        Dim X As Integer
        Dim X0 As Integer
        Dim Y As Integer
        Dim Y0 As Integer
        Dim X1 As Integer
        Dim Y1 As Integer
        Dim X2 As Integer
        Dim Y2 As Integer
        Dim DimX As Integer
        Dim DimY As Integer
        Dim ux As Integer
        Dim uy As Integer
        Dim Xf As Integer
        Dim Yf As Integer
        Dim dX As Integer
        Dim dY As Integer
        Dim SCLLOAD1 As Double = SCLLOAD ' set a scale for the load
        Dim N As Integer = 8 ' lenght of spike
        Dim Rx As Integer = 8 ' radius of surcharge
        Dim MyPen As New Pen(Color.DimGray)
        Dim MyBrush As New SolidBrush(Color.Red)


        'Find the conversion factors
        MyScaleX = MyG.ScaleX
        MyScaleY = MyG.ScaleY
        Dim nPoints As Integer = 0 ' number of points to draw the load
        If MyG.UseAutoScale Then
            MyScaleX = (MyWidth - 40) / Abs(MyG.Xmax - MyG.Xmin)
            MyScaleY = (MyHeight - 50) / Abs(MyG.Ymax - MyG.Ymin)
        End If

        If MyG.ReverseX = False Then
            SignX = +1
            MinX = MyG.Xmin
        Else
            SignX = -1
            MinX = MyG.Xmax
        End If
        If MyG.ReverseY = False Then
            SignY = +1
            MinY = MyG.Ymin
        Else
            SignY = -1
            MinY = MyG.Ymax
        End If

        'Thickness of Pen to draw boundaries
        MyPen.Width = 1.0F

        'DRAW THE LOAD
        ' only vertical load active in STAGE (y direction)
        'Global coordinates of the Beginning of the surface load
        X0 = Xo + (MySU.X(0) - MinX) * SignX * MyScaleX
        ' global X coordinate
        Y0 = Yo + (MySU.Z(0, 0) - MinY) * SignY * MyScaleY
        ' global Y coordinate
        ' DRAW THE LOAD if only active in STAGE 
        MyPen.Color = Color.Red
        If MySU.IsActive(MyStage) = False Then
            MyPen.Color = Color.DimGray
            MyBrush.Color = Color.DimGray
        End If

        ' There are exactly two points, start and end, with no interpolation between them; both
        ' heights use the stage's Z.
        If Not MySU.IsSurface And Not MySU.IsOnWall Then
            'reporter ok
            ' concentrated load (also raker support at the end is loaded by CLOAD)
            Dim k As Integer
            Dim Xsup As Double
            Dim Ysup As Double
            Dim m1, m2 As Double

            Dim SUPP_X(1) As Double
            Dim SUPP_Z(1) As Double
            Dim SUPP_qX(1) As Double
            Dim SUPP_qZ(1) As Double
            SUPP_X(0) = MySU.X(0)
            SUPP_Z(0) = MySU.Z(0, MyStage)
            SUPP_qX(0) = MySU.qX(0, MyStage)
            SUPP_qZ(0) = MySU.qZ(0, MyStage)
            SUPP_X(1) = MySU.X(1)
            SUPP_Z(1) = MySU.Z(1, MyStage)
            SUPP_qZ(1) = MySU.qZ(1, MyStage)
            SUPP_qX(1) = MySU.qX(1, MyStage)

            'it draws the surcharge between START-END
            'selects the first point
            X1 = Xo + (SUPP_X(0) - MinX) * SignX * MyScaleX
            ' global X coordinate
            Y1 = Yo + (SUPP_Z(0) - MinY) * SignY * MyScaleY
            ' global Y coordinate
            X = X1
            Y = Y1

            If MySU.IsActive(MyStage) = True Then
                MyPen.Color = Color.Red
                MyPen.Width = 2.0F
                MyPen.DashStyle = Drawing2D.DashStyle.Solid
            Else
                MyPen.Color = Color.DimGray
                MyPen.Width = 1.0F
                MyPen.DashStyle = Drawing2D.DashStyle.Dash
            End If

            ' This uses the same arrow and outline steps as the surface loop, over the two end
            ' points only.
            For k = 0 To 1
                'Global coordinates of the surface load
                X0 = Xo + (SUPP_X(k) - MinX) * SignX * MyScaleX
                ' global X coordinate
                Y0 = Yo + (SUPP_Z(k) - MinY) * SignY * MyScaleY
                ' global Y coordinate
                dX = X0 - SUPP_qX(k) * SCLLOAD1 ' length of load
                dY = Y0 - SUPP_qZ(k) * SCLLOAD1
                'draws the "Load" arrow
                m2 = Atan(SUPP_qX(k) / SUPP_qZ(k))
                Xsup = Math.Round((SUPP_qX(k) ^ 2 + SUPP_qZ(k) ^ 2) ^ 0.5, 3) ' Resultant
                DrawLeaderP(target, X0, Y0, Xsup * SCLLOAD1, pi / 2.0 - m2, N, 0.0, Xsup, MyPen, MyWidth, MyHeight)
                ' draws the "history" of loads 
                MyGraph.DrawLine(MyPen, dX, dY, X, Y) ' the line traght the surface
                MyGraph.DrawLine(MyPen, X0, Y0, X1, Y1) ' the line traght the loads arrows
                X = dX ' and assign the old point to previous
                Y = dY
                X1 = X0
                Y1 = Y0
            Next
        End If

        MyPen.Dispose()
        MyBrush.Dispose()
    End Sub
    '------------------------------------------------------------------------
    '*** OK
    Public Sub DrawWallSurchargeP(ByRef target As Printing.PrintPageEventArgs, ByVal MySU As Surcharge, _
       ByVal MyStage As Integer, _
       ByVal Xo As Integer, ByVal Yo As Integer, _
       ByRef MyG As GraphSetting, ByVal MyI As ProjectInformation, _
       ByVal MyWidth As Integer, ByVal MyHeight As Integer, ByVal SCLLOAD As Double)

        ' REPORTER VERSION
        'Draws a concentrated LOAD with its Alpha angles
        Dim Index As Integer
        Dim MyGraph As Graphics = target.Graphics
        Dim MyScaleX As Double
        Dim MyScaleY As Double
        Dim SignX As Integer
        Dim SignY As Integer
        Dim MinX As Double
        Dim MinY As Double
        Dim X As Integer
        Dim X0 As Integer
        Dim Y As Integer
        Dim Y0 As Integer
        Dim X1 As Integer
        Dim Y1 As Integer
        Dim X2 As Integer
        Dim Y2 As Integer
        Dim DimX As Integer
        Dim DimY As Integer
        Dim ux As Integer
        Dim uy As Integer
        Dim Xf As Integer
        Dim Yf As Integer
        Dim dX As Integer
        Dim dY As Integer
        Dim SCLLOAD1 As Double = SCLLOAD ' set a scale for the load
        Dim N As Integer = 8 ' lenght of spike
        Dim Rx As Integer = 8 ' radius of surcharge
        Dim MyPen As New Pen(Color.DimGray)
        Dim MyBrush As New SolidBrush(Color.Red)


        'Find the conversion factors
        MyScaleX = MyG.ScaleX
        MyScaleY = MyG.ScaleY
        Dim nPoints As Integer = 0 ' number of points to draw the load
        If MyG.UseAutoScale Then
            MyScaleX = (MyWidth - 40) / Abs(MyG.Xmax - MyG.Xmin)
            MyScaleY = (MyHeight - 50) / Abs(MyG.Ymax - MyG.Ymin)
        End If

        If MyG.ReverseX = False Then
            SignX = +1
            MinX = MyG.Xmin
        Else
            SignX = -1
            MinX = MyG.Xmax
        End If
        If MyG.ReverseY = False Then
            SignY = +1
            MinY = MyG.Ymin
        Else
            SignY = -1
            MinY = MyG.Ymax
        End If

        'Thickness of Pen to draw boundaries
        MyPen.Width = 1.0F

        'DRAW THE LOAD
        ' only vertical load active in STAGE (y direction)
        'Global coordinates of the Beginning of the surface load
        X0 = Xo + (MySU.X(0) - MinX) * SignX * MyScaleX
        ' global X coordinate
        Y0 = Yo + (MySU.Z(0, 0) - MinY) * SignY * MyScaleY
        ' global Y coordinate
        ' DRAW THE LOAD if only active in STAGE 
        MyPen.Color = Color.Red
        If MySU.IsActive(MyStage) = False Then
            MyPen.Color = Color.DimGray
            MyBrush.Color = Color.DimGray
        End If

        If MySU.IsOnWall Then
            ' concentrated load (also raker support at the end is loaded by CLOAD)
            Dim k As Integer
            Dim Xsup As Double
            Dim Ysup As Double
            Dim m1, m2 As Double
            Dim SUPP_X(0) As Double
            Dim SUPP_Z(0) As Double
            Dim SUPP_qX(0) As Double
            Dim SUPP_qZ(0) As Double
            SUPP_X(0) = MySU.X(0)
            SUPP_Z(0) = MySU.Z(0, MyStage)
            SUPP_qX(0) = MySU.qX(0, MyStage)
            SUPP_qZ(0) = MySU.qZ(0, MyStage)
            ' A wall load always has exactly two points. ReDim Preserve grows the arrays from
            ' index 0 to 1 and keeps the start values.
            nPoints = 1
            'it draws the surcharge between START-END
            'selects the first point
            ReDim Preserve SUPP_X(nPoints)
            ReDim Preserve SUPP_Z(nPoints)
            ReDim Preserve SUPP_qX(nPoints)
            ReDim Preserve SUPP_qZ(nPoints)
            SUPP_X(nPoints) = MySU.X(1)
            SUPP_Z(nPoints) = MySU.Z(1, MyStage)
            SUPP_qZ(nPoints) = MySU.qZ(1, MyStage)
            SUPP_qX(nPoints) = MySU.qX(1, MyStage)
            X1 = Xo + (SUPP_X(0) - MinX) * SignX * MyScaleX
            ' global X coordinate
            Y1 = Yo + (SUPP_Z(0) - MinY) * SignY * MyScaleY
            ' global Y coordinate
            X = X1
            Y = Y1

            If MySU.IsActive(MyStage) = True Then
                MyPen.Color = Color.Red
                MyPen.Width = 2.0F
                MyPen.DashStyle = Drawing2D.DashStyle.Solid
            Else
                MyPen.Color = Color.DimGray
                MyPen.Width = 1.0F
                MyPen.DashStyle = Drawing2D.DashStyle.Dash
            End If

            For k = 0 To nPoints
                'Global coordinates of the surface load
                X0 = Xo + (SUPP_X(k) - MinX) * SignX * MyScaleX
                ' global X coordinate
                Y0 = Yo + (SUPP_Z(k) - MinY) * SignY * MyScaleY
                ' global Y coordinate
                dX = X0 - SUPP_qX(k) * SCLLOAD1 ' length of load
                dY = Y0 - SUPP_qZ(k) * SCLLOAD1
                'draws the load arrow
                m2 = Atan(SUPP_qX(k) / SUPP_qZ(k))
                Xsup = Math.Round((SUPP_qX(k) ^ 2 + SUPP_qZ(k) ^ 2) ^ 0.5, 3) ' Resultant
                DrawLeaderP(target, X0, Y0, Xsup * SCLLOAD1, pi / 2.0 - m2, N, 0.0, Xsup, MyPen, MyWidth, MyHeight)
                ' draws the "history" of loads 
                MyGraph.DrawLine(MyPen, dX, dY, X, Y) ' the line traght the surface
                MyGraph.DrawLine(MyPen, X0, Y0, X1, Y1) ' the line traght the loads arrows
                X = dX ' and assign the old point to previous
                Y = dY
                X1 = X0
                Y1 = Y0
            Next
        End If


        MyPen.Dispose()
        MyBrush.Dispose()
    End Sub
End Module
