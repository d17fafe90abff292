' Draws the plan view of the design section onto a Graphics surface, in layers. Plan_Scales runs
' first and sets the visible world window and scale in MyG. Every later routine reads MyG to map
' world coordinates to pixels. DrawPlan_Ground then paints the ground and groundwater background
' split along the wall line, and it hands its right-side fill colour back through the ByRef Foutln
' argument, which the wall drawing then uses. Supports, walls, loads, footings, buildings,
' vehicles, surcharge grids and axes follow in that order, so each later layer is painted over the
' earlier ones.
Imports System.Math
Imports NORNETO.MOD_Wales
Imports NORNETO.MODsupports
Imports NORNETO.MOD_Surcharges

Partial Module MOD_Draw2DPlan

    ''' <summary>
    ''' Public module-level arrays of model entities. Each one is a single shared copy for the whole
    ''' program, so code that resizes or refills one changes what every other reader sees.
    ''' </summary>
    Public NODES() As NODE
    Public NODES_VAR() As NODE_VAR
    Public WallPerimeters() As WallPerimeter
    Public WaleSegments() As WaleSegment
    Public Struts3D() As Strut3D
    Public Anchors3D() As Anchor3D
    Public Perimeters3D() As Perimeter3D
    Public Surfaces3D() As Surface3D
    Public Slabs3D() As Slab3D

    ''' <summary>
    ''' Sets the view window from the centre (Xc, Yc) and the pixels-per-unit scale SCLP, then
    ''' paints each layer in back-to-front order. SCL is ByRef and is recalculated here, so the
    ''' caller gets the reduced scale back. Most layers sit in their own Try block, so one that
    ''' throws is skipped and the remaining layers are still drawn.
    ''' </summary>
    Public Sub DrawPlan(ByRef g As System.Drawing.Graphics, ByRef MyG As MODgraphs.GraphSetting,
                        ByRef MyN As Integer,
                        ByRef MyW As Wall, ByRef B() As Building, ByRef F() As Footing,
                        ByRef ST As Stage, ByRef GWT As GroundWater, ByRef MySP() As Support,
                         ByRef Xc As Double, ByRef Yc As Double, ByRef SCLP As Double, ByRef SCL As Double,
                         ByRef MyI As ProjectInformation, ByRef MyXo As Integer, ByRef MyYo As Integer,
                         ByRef MyWidth As Integer, ByRef MyHeight As Integer,
                         ByRef ShowLoads As Boolean, ByRef ShowName As Boolean,
                         ByRef DS As DesignSection)

        Dim xcel As Double
        ' Must run before any drawing, because every routine below takes MyG.Xmin, Ymax, ScaleX
        ' and ScaleY from this call.
        Plan_Scales(MyG, Xc, Yc, SCLP, MyWidth, MyHeight)
        Dim ymappedY As Double, newx As Double, WallAngle As Double
        Dim ANGRD As Double
        Dim Foutln As System.Drawing.Color = Color.Empty
        ' SCL is SCLP divided by 12 in imperial units and by 100 in SI units. For SCLP = 20 it
        ' becomes 1.667 or 0.2. Any other unit system leaves SCL as passed in.
        Select Case MyI.UnitSystem
            Case UNIT_SYSTEM.IMPERIAL_UNITS
                SCL = SCLP / 12
            Case UNIT_SYSTEM.SI_UNITS
                SCL = SCLP / 100
        End Select

        ' Ground is painted first because it fills the whole plot rectangle and would hide
        ' anything drawn before it. Foutln starts as Color.Empty and comes back holding the
        ' right-side fill colour, which the wall calls below reuse.
        DrawPlan_Ground(MyN, g, Color.Tan, MyG, ST, GWT, MyXo, MyYo, MyWidth, MyHeight, Foutln, DS)

        ' Any exception raised while drawing supports is discarded and drawing continues. The same
        ' pattern guards each Try block below.
        Try
            DrawPlan_Supports(g, MyN, MySP, MyG, MyI, MyXo, MyYo, 10, MyW.Y, DS)
        Catch ex As Exception

        End Try

        '  moved here in case ground is above bottom of diaphragm wall
        '   do not know if this is the best way to do it!!!!
        DrawPlan_WallALL(g, MyW, MyG, SCLP, SCL, MyYo, MyXo, Foutln, MyI, DS.AngleFromY, 0,
                          MyW.X, MyW.Y, True, 1, 1, MyFontMedium)


        ' A second wall is drawn only when the section uses one and MyWall holds at least two
        ' entries (upper bound greater than 0).
        If DS.UseRightWall And DS.MyWall.GetUpperBound(0) > 0 Then
            ANGRD = 0
            xcel = DS.MyWall(1).X
            ymappedY = DS.MyWall(1).Y
            ' With a rotated wall, the second wall is positioned from the first wall's point.
            ' ANGRD carries the X distance between the two walls, for example 12 - 2 = 10 for
            ' walls at X = 2 and X = 12. Without rotation, ANGRD stays 0 and the second wall's own
            ' X and Y are used.
            If DS.AngleFromY <> 0 Then
                ANGRD = DS.MyWall(1).X - DS.MyWall(0).X
                xcel = DS.MyWall(0).X
                ymappedY = DS.MyWall(0).Y
            End If
            ' The second wall is skipped when its X lies to the right of the visible window.
            If DS.MyWall(1).X <= MyG.Xmax Then
                DrawPlan_WallALL(g, DS.MyWall(1), MyG, SCLP, SCL, MyYo, MyXo, Foutln, MyI, DS.AngleFromY, ANGRD,
                  xcel, ymappedY, True, 1, 1, MyFontMedium)
            End If
        End If

        'Current Group Surcharges
        Try
            ' Converts the section's angle from degrees to radians, for example 30° to 0.5236.
            If DS.AngleFromY <> 0 Then
                WallAngle = DS.AngleFromY * PI / 180.0#
            Else
                WallAngle = 0.0#
            End If
            ' Only surcharges flagged IsSurface appear in plan. The others are left out of this
            ' view.
            For i = 0 To DS.Surcharges.GetUpperBound(0)
                If DS.Surcharges(i).IsSurface Then
                    DrawPlan_StripSurcharge(g, DS.Surcharges(i), MyN, MyG, MyXo, MyYo, Xc, Yc, WallAngle, MyI, DS)
                End If
            Next i
        Catch ex As Exception

        End Try

        'Current Group LineLoads
        Try
            If DS.AngleFromY <> 0 Then
                WallAngle = DS.AngleFromY * PI / 180.0#
            Else
                WallAngle = 0.0#
            End If
            For i = 0 To DS.LineLoads.GetUpperBound(0)
                If DS.LineLoads(i).IsSurface Then
                    DrawPlan_LineLoad(g, DS.LineLoads(i), MyN, MyG, MyXo, MyYo, Xc, Yc, WallAngle, MyI, DS)
                End If
            Next i
        Catch ex As Exception

        End Try

        'Uniform Loads
        Try
            ' The uniform loads reuse the WallAngle value left by the line-load block above. They
            ' are drawn for every entry, whatever its IsSurface flag.
            For i = 0 To UniformAreaSurcharges.GetUpperBound(0)
                UniformSurcharge_DrawPlan(g, UniformAreaSurcharges(i), MyN, MyG, MyXo, MyYo, Xc, Yc, WallAngle, MyI)
            Next
        Catch ex As Exception

        End Try



        Try
            For I = 0 To F.GetUpperBound(0)
                newx = F(I).x
                ymappedY = F(I).y
                ' A footing is drawn only when its reference point lies inside the window on both
                ' axes. A footing whose point is just outside is not drawn, even if part of it
                ' would be visible.
                If newx >= MyG.Xmin And newx <= MyG.Xmax Then
                    If ymappedY <= MyG.Ymax And ymappedY >= MyG.Ymin Then
                        DrawPlan_Footing(g, F(I), Color.LightGray, MyN, MyG, MyXo, MyYo, SCLP, ShowLoads, ShowName, MyI)
                    End If
                End If
            Next
        Catch ex As Exception

        End Try

        Try
            ' Buildings are passed on without a window check, so any clipping is left to
            ' DrawPlan_Building.
            For i = 0 To B.GetUpperBound(0)
                DrawPlan_Building(g, MyN, B(i), MyG, MyXo, MyYo, SCLP, MyI, ShowName, Xc, Yc)
            Next
        Catch ex As Exception

        End Try

        'Pointloads
        Pointloads_DrawPlan(MyN, PointLoads, g, MyG, MyXo, MyYo, Xc, Yc, DS.AngleFromY, MyI)

        Try
            DrawPlan_Vehicles(g, Vehicles, MyN, MyG, MyXo, MyYo, Xc, Yc, MyI)
        Catch ex As Exception

        End Try


        Try
            ' Surcharge grids exist only as calculation results, so they are shown only once the
            ' current stage is marked IsCalculated.
            If DS.Stages(DS.StageCur).IsCalculated Then
                Draw_SurchargeGrids(g, 0, SurchargeGrids, MyN, MyG, MyI, MyXo, MyYo)
            End If
        Catch ex As Exception

        End Try

        Try
            ' Axes are drawn last so that the tick marks and labels stay on top of every filled
            ' layer.
            DrawGraphAxesGR(g, MyWidth, MyHeight, MyXo, MyYo, MyG, MyFontMedium, MyFontMedium)
        Catch ex As Exception

        End Try


    End Sub
    ''' <summary>
    ''' Centres a window of MyWidth × MyHeight pixels on (Xc, Yc). For example, 800 × 600 px at SCLP
    ''' = 20 gives a 40 × 30 world span. With Xc = 10 and Yc = 5, that is X from -10 to 30 and Y
    ''' from -10 to 20. SCLP must be nonzero.
    ''' </summary>
    Public Sub Plan_Scales(ByRef MyG As MODgraphs.GraphSetting, ByRef Xc As Double, ByRef Yc As Double, ByRef SCLP As Double, ByRef MyWidth As Integer, ByRef MyHeight As Integer)
        Dim WW As Double, HH As Double
        WW = (MyWidth / SCLP)
        HH = (MyHeight / SCLP)
        MyG.Xmax = Xc + WW / 2.0#
        MyG.Xmin = MyG.Xmax - WW
        MyG.Ymin = Yc - HH / 2.0#
        MyG.Ymax = MyG.Ymin + HH

        ' The major grid is a tenth of each span (4 and 3 in the example above). The minor grid,
        ' set below, is half of that.
        MyG.MajorGridX = (MyG.Xmax - MyG.Xmin) / 10
        MyG.MajorGridY = (MyG.Ymax - MyG.Ymin) / 10
        MyG.UseMajorTickY = True
        MyG.UseMajorTickX = True

        MyG.Ytitle = "Y"
        MyG.Xtitle = "X"
        ' Both axes share SCLP, so the plan is drawn without distortion and angles keep their true
        ' size on screen.
        MyG.ScaleX = SCLP
        MyG.ScaleY = SCLP

        MyG.MinorGridX = MyG.MajorGridX / 2
        MyG.MinorGridY = MyG.MajorGridY / 2
    End Sub
    ''' <summary>
    ''' Paints the background either side of the wall line. The two sides get different colours, and
    ''' a side turns blue where the groundwater level is above the ground surface on that side. When
    ''' the section angle is zero the split is a vertical pixel line. Otherwise it is a polygon
    ''' clipped against the window.
    ''' </summary>
    Public Sub DrawPlan_Ground(ByRef MyN As Integer, ByRef g As System.Drawing.Graphics, ByRef Fcolor As System.Drawing.Color, ByRef MyG As MODgraphs.GraphSetting, ByRef ST As Stage, ByRef GWT As GroundWater, ByRef MyXo As Integer, ByRef MyYo As Integer, ByRef MyWidth As Integer, ByRef Myheight As Integer, ByRef FcolorIn As System.Drawing.Color, ByRef DS As DesignSection)
        'NOTE:  In this routine X represents the Y in elevation i.e. the user measure,,,,,
        '     Y is the Z elevation AND W represents the width of strut

        Dim Pbr As New System.Drawing.SolidBrush(Fcolor)
        Dim ByForeW As Integer
        Dim I As Integer, j As Integer, CNT As Integer, X As Integer, Y As Integer, ZS As Double
        Dim PP(5) As Double, WW(5) As Double, ppx(5) As Double, www(5) As Double, zw As Double
        Dim WallAngle As Double, ZW1 As Double, ZW2 As Double
        Dim ANGRD As Double
        Dim B1 As Boolean
        Dim SIDE As Integer, ITYPE As Integer, ICNT As Integer
        Dim path As New System.Drawing.Drawing2D.GraphicsPath
        Dim WXDT As Double, WHDT As Double
        Dim XCL As Integer, XCR As Integer, YCL As Integer, YCR As Integer
        ' FcolorIn is ByRef. It is forced to Khaki on entry and may be changed below, and the
        ' caller receives whatever value it holds at the end.
        FcolorIn = System.Drawing.Color.Khaki
        Dim PbrH As New System.Drawing.SolidBrush(FcolorIn)

        ' The whole area is first filled with Fcolor, so any part that is not overdrawn keeps that
        ' colour.
        g.FillRectangle(Pbr, MyXo, MyYo, MyWidth, Myheight)

        ' ICNT is the last index of the left surface. The level compared against the right side is
        ' therefore the last left point against the first right point.
        ICNT = ST.SurfaceL.GetUpperBound(0)

        ANGRD = DS.AngleFromY

        WallAngle = ANGRD * PI / 180.0#
        ' With no rotation, the split is a vertical line at the first right-surface X. Everything
        ' to the left gets Pbr and everything to the right gets PbrH.
        If ANGRD = 0 Then
            ' Example: with Xmin = -10, ScaleX = 20 and SurfaceR(0).X = 0, X is 200 px. A surface
            ' left of the window would give a negative width, so it is clamped to 0.
            X = (ST.SurfaceR(0).X - MyG.Xmin) * MyG.ScaleX
            X = Max(X, 0)
            XCL = MyXo + X
            ' The side with the lower ground surface is shown in Khaki and the higher side in
            ' Fcolor. When the two levels are equal, both sides use Fcolor.
            If ST.SurfaceR(0).Y > ST.SurfaceL(ICNT).Y Then
                Pbr.Color = PbrH.Color    'g.Color = MyFcolor
                PbrH.Color = Fcolor
                FcolorIn = PbrH.Color
            ElseIf ST.SurfaceR(0).Y = ST.SurfaceL(ICNT).Y Then
                PbrH.Color = Fcolor
                FcolorIn = Fcolor
            Else
            End If

            ' The left strip turns blue when the water level Z for stage MyN is above the left
            ' surface. Otherwise it keeps the colour chosen above.
            If GWT.Z(MyN) <= ST.SurfaceL(ICNT).Y Then
                g.FillRectangle(Pbr, MyXo, MyYo, X, Myheight)
            Else
                Pbr.Color = Color.Blue
                g.FillRectangle(Pbr, MyXo, MyYo, X, Myheight)
            End If
            ' The right side is compared against Zexc rather than Z. FcolorIn is set to Blue as
            ' well, so the caller also sees the water colour.
            If GWT.Zexc(MyN) <= ST.SurfaceR(0).Y Then
                g.FillRectangle(PbrH, XCL, MyYo, MyWidth - X, Myheight)
            Else
                Dim MyHatchBrush As New System.Drawing.Drawing2D.HatchBrush(System.Drawing.Drawing2D.HatchStyle.DiagonalCross,
         Color.Blue, FcolorIn)
                MyHatchBrush.Dispose()
                PbrH.Color = Color.Blue
                FcolorIn = Color.Blue
                g.FillRectangle(PbrH, XCL, MyYo, MyWidth - X, Myheight)
            End If
            ' The strip beyond the second wall is repainted only when that wall's X lies within
            ' [Xmin, Xmax).
            If DS.UseRightWall And DS.MyWall.GetUpperBound(0) > 0 Then
                If DS.MyWall(1).X >= MyG.Xmin And DS.MyWall(1).X < MyG.Xmax Then
                    ' The strip starts at the wall's far face (X + W/2). For example, X = 12, W =
                    ' 1, Xmin = -10 and ScaleX = 20 give XCL = MyXo + 450, and with Xmax = 30 the
                    ' strip is 350 px wide.
                    XCL = MyXo + (DS.MyWall(1).X + (DS.MyWall(1).W / 2.0#) - MyG.Xmin) * MyG.ScaleX
                    X = (MyG.Xmax - (DS.MyWall(1).X + DS.MyWall(1).W / 2.0#)) * MyG.ScaleX
                    ' The strip is blue when the second wall's water level is above its excavation
                    ' surface. Otherwise it is Fcolor when that surface is higher than the main
                    ' stage surface, and FcolorIn when it is not.
                    If DS.Water(1).Zexc(MyN) > DS.StagesR(MyN).SurfaceR(0).Y Then
                        PbrH.Color = Color.Blue
                        g.FillRectangle(PbrH, XCL, MyYo, X, Myheight)
                    Else
                        If DS.StagesR(MyN).SurfaceR(0).Y > DS.Stages(MyN).SurfaceR(0).Y Then
                            PbrH.Color = Fcolor
                        Else
                            PbrH.Color = FcolorIn
                        End If
                        g.FillRectangle(PbrH, XCL, MyYo, X, Myheight)
                    End If
                End If
            End If
        Else
            ' The rotated case uses the same colour choices as the unrotated case. The difference
            ' is that the fill shapes come from intersecting a rotated line with the window.
            If ST.SurfaceR(0).Y > ST.SurfaceL(ICNT).Y Then
                Pbr.Color = PbrH.Color    'g.Color = MyFcolor
                PbrH.Color = Fcolor
                FcolorIn = PbrH.Color
            ElseIf ST.SurfaceR(0).Y = ST.SurfaceL(ICNT).Y Then
                PbrH.Color = Fcolor
                FcolorIn = Fcolor
            Else
            End If

            If GWT.Z(MyN) <= ST.SurfaceL(ICNT).Y Then
            Else
                Pbr.Color = Color.Blue
                g.FillRectangle(Pbr, MyXo, MyYo, X, Myheight)
            End If
            ' Only the brush colour changes here. The right-side fill happens later, when the
            ' whole window is painted with PbrH.
            If GWT.Zexc(MyN) <= ST.SurfaceR(0).Y Then
            Else
                PbrH.Color = Color.Blue
                FcolorIn = Color.Blue
            End If
            ' The start point is moved along the wall direction by the wall width W from the first
            ' wall's (X, Y). zw keeps the unrotated angle for the second wall below.
            ZW1 = DS.MyWall(0).X + (DS.MyWall(0).W * Cos(WallAngle))
            ZW2 = DS.MyWall(0).Y + (DS.MyWall(0).W * Sin(WallAngle))
            zw = WallAngle
            ' The split line is drawn at right angles to the wall direction, which is why 90° is
            ' added.
            WallAngle = WallAngle + PI / 2.0#
            ' When B1 is True, the outputs are two points stored in PP/WW slots 0 and 1, plus SIDE
            ' and ITYPE, which choose the window corners that close the polygon.
            B1 = ArrowBoxIntersect(ZW1, ZW2, WallAngle, MyG.Xmin, MyG.Xmax, MyG.Ymax, MyG.Ymin, PP(0), WW(0), SIDE, PP(1), WW(1), ITYPE)

            'set up new path for polygon
            If B1 Then
                ' For each combination of SIDE and ITYPE, window corners are appended after the
                ' two intersection points, and CNT is set to the index of the last vertex. A
                ' combination that is not listed leaves CNT at its earlier value of 0, and nothing
                ' is filled.
                Select Case SIDE
                    Case 0      ' Top
                        Select Case ITYPE
                            Case 1      'PG - DIAG UP RIGHT , RIGHT SIDE WATER
                                PP(2) = MyG.Xmin
                                WW(2) = MyG.Ymax
                                CNT = 2
                            Case 2      'DIAG DOWN LEFT
                                PP(2) = MyG.Xmin
                                WW(2) = MyG.Ymin
                                PP(3) = MyG.Xmin
                                WW(3) = MyG.Ymax
                                CNT = 3
                            Case 3      ' DIAG UP LEFT - LEFT SIDE IS WATER
                                PP(2) = MyG.Xmax
                                WW(2) = MyG.Ymin
                                PP(3) = MyG.Xmin
                                WW(3) = MyG.Ymin
                                PP(4) = MyG.Xmin
                                WW(4) = MyG.Ymax
                                CNT = 4
                        End Select
                    Case 1          'RIGHT
                        Select Case ITYPE
                            Case 0      'PG - DIAG  DOWN LEFT , Right SIDE IS WATER
                                PP(2) = MyG.Xmax
                                WW(2) = MyG.Ymax
                                PP(3) = MyG.Xmax
                                WW(3) = MyG.Ymin
                                PP(4) = MyG.Xmin
                                WW(4) = MyG.Ymin
                                CNT = 4
                            Case 2      'DIAG DOWN LEFT
                                PP(2) = MyG.Xmin
                                WW(2) = MyG.Ymin
                                CNT = 2
                            Case 3      ' DIAG UP LEFT - LEFT SID IS WATER
                                PP(2) = MyG.Xmax
                                WW(2) = MyG.Ymin
                                PP(3) = MyG.Xmin
                                WW(3) = MyG.Ymin
                                CNT = 3
                        End Select
                    Case 2      ' Bottom
                        Select Case ITYPE
                            Case 0      'PG RIGHT
                                PP(2) = MyG.Xmax
                                WW(2) = MyG.Ymax
                                PP(3) = MyG.Xmax
                                WW(3) = MyG.Ymin
                                CNT = 3
                            Case 1      'DIAG LEFT
                                PP(2) = MyG.Xmin
                                WW(2) = MyG.Ymax
                                PP(3) = MyG.Xmax
                                WW(3) = MyG.Ymax
                                PP(4) = MyG.Xmin
                                WW(4) = MyG.Ymin
                                CNT = 4
                            Case 3      '  DIAG UP RIGHT
                                PP(2) = MyG.Xmax
                                WW(2) = MyG.Ymin
                                CNT = 2
                        End Select
                    Case 3          'LEFT
                        Select Case ITYPE
                            Case 0      '  DIAG UP RIGHT
                                PP(2) = MyG.Xmax
                                WW(2) = MyG.Ymax
                                CNT = 2
                            Case 1      'DIAG TOP
                                PP(2) = MyG.Xmin
                                WW(2) = MyG.Ymax
                                PP(3) = MyG.Xmax
                                WW(3) = MyG.Ymax
                                CNT = 3
                            Case 2      'PG LEFT
                                PP(2) = MyG.Xmin
                                WW(2) = MyG.Ymin
                                PP(3) = MyG.Xmin
                                WW(3) = MyG.Ymax
                                PP(4) = MyG.Xmax
                                WW(4) = MyG.Ymax
                                CNT = 4
                        End Select
                End Select
                ' The whole window is filled with the right-side brush first. The left-side
                ' polygon is then painted over it, so whatever lies outside the polygon keeps
                ' PbrH.
                X = (MyG.Xmax - MyG.Xmin) * MyG.ScaleX
                Y = (MyG.Ymax - MyG.Ymin) * MyG.ScaleY
                g.FillRectangle(PbrH, MyXo, MyYo, X, Y)

                ' The edges run from vertex J to J+1, and a final edge from vertex CNT back to
                ' vertex 0 closes the polygon. Y is flipped against Ymax, so with Ymax = 20 and
                ' ScaleY = 20, a world Y of 15 lands 100 px below MyYo.
                If CNT >= 1 Then
                    For J = 0 To CNT - 1
                        XCL = MyXo + (PP(J) - MyG.Xmin) * MyG.ScaleX
                        YCL = MyYo + (MyG.Ymax - WW(J)) * MyG.ScaleY
                        XCR = MyXo + (PP(J + 1) - MyG.Xmin) * MyG.ScaleX
                        YCR = MyYo + (MyG.Ymax - WW(J + 1)) * MyG.ScaleY
                        path.AddLine(XCL, YCL, XCR, YCR)
                    Next
                    J = CNT
                    XCL = MyXo + (PP(J) - MyG.Xmin) * MyG.ScaleX
                    YCL = MyYo + (MyG.Ymax - WW(J)) * MyG.ScaleY
                    XCR = MyXo + (PP(0) - MyG.Xmin) * MyG.ScaleX
                    YCR = MyYo + (MyG.Ymax - WW(0)) * MyG.ScaleY
                    path.AddLine(XCL, YCL, XCR, YCR)
                    g.FillPath(Pbr, path)
                End If


            End If
            'not implemented - fill on ground ET for more than 1 line segment
            If DS.UseRightWall Then
                ' The brush colour for beyond the second wall follows the same rule as in the
                ' unrotated case.
                If DS.UseRightWall And DS.MyWall.GetUpperBound(0) > 0 Then
                    If DS.Water(1).Zexc(MyN) > DS.StagesR(MyN).SurfaceR(0).Y Then
                        PbrH.Color = Color.Blue
                    Else
                        If DS.StagesR(MyN).SurfaceR(0).Y > DS.Stages(MyN).SurfaceR(0).Y Then
                            PbrH.Color = Fcolor
                        Else
                            PbrH.Color = FcolorIn
                        End If
                    End If
                End If
                ' Adding another 180° points the split line the opposite way, so the polygon
                ' covers the area on the far side of the second wall.
                WallAngle = WallAngle + PI
                ' CNT starts at -1, so a SIDE and ITYPE combination that is not listed fails the
                ' CNT >= 1 check, and nothing is filled.
                CNT = -1
                ' The second wall's point lies along the wall direction zw, at a distance equal to
                ' the X difference between the two walls, measured from the first wall. DrawPlan
                ' uses the same spacing when it places that wall.
                WXDT = DS.MyWall(0).X + (DS.MyWall(1).X - DS.MyWall(0).X) * Cos(zw)
                WHDT = DS.MyWall(0).Y + (DS.MyWall(1).X - DS.MyWall(0).X) * Sin(zw)
                B1 = ArrowBoxIntersect(WXDT, WHDT, WallAngle, MyG.Xmin, MyG.Xmax, MyG.Ymax, MyG.Ymin, PP(0), WW(0), SIDE, PP(1), WW(1), ITYPE)

                'set up new path for polygon
                If B1 Then
                    Select Case SIDE
                        Case 0      ' Top
                            Select Case ITYPE
                                Case 1      'PG - DIAG UP RIGHT , RIGHT SIDE WATER
                                    PP(2) = MyG.Xmin
                                    WW(2) = MyG.Ymax
                                    CNT = 2
                                Case 2      'DIAG DOWN LEFT
                                    PP(2) = MyG.Xmin
                                    WW(2) = MyG.Ymin
                                    PP(3) = MyG.Xmin
                                    WW(3) = MyG.Ymax
                                    CNT = 3
                                Case 3      ' DIAG UP LEFT - LEFT SIDE IS WATER
                                    PP(2) = MyG.Xmax
                                    WW(2) = MyG.Ymin
                                    PP(3) = MyG.Xmin
                                    WW(3) = MyG.Ymin
                                    PP(4) = MyG.Xmin
                                    WW(4) = MyG.Ymax
                                    CNT = 4
                            End Select
                        Case 1          'RIGHT
                            Select Case ITYPE
                                Case 0      'PG - DIAG  DOWN LEFT , Right SIDE IS WATER
                                    PP(2) = MyG.Xmax
                                    WW(2) = MyG.Ymax
                                    PP(3) = MyG.Xmax
                                    WW(3) = MyG.Ymin
                                    PP(4) = MyG.Xmin
                                    WW(4) = MyG.Ymin
                                    CNT = 4
                                Case 2      'DIAG DOWN LEFT
                                    PP(2) = MyG.Xmin
                                    WW(2) = MyG.Ymin
                                    CNT = 2
                                Case 3      ' DIAG UP LEFT - LEFT SID IS WATER
                                    PP(2) = MyG.Xmax
                                    WW(2) = MyG.Ymin
                                    PP(3) = MyG.Xmin
                                    WW(3) = MyG.Ymin
                                    CNT = 3
                            End Select
                        Case 2      ' Bottom
                            Select Case ITYPE
                                Case 0      'PG RIGHT
                                    PP(2) = MyG.Xmax
                                    WW(2) = MyG.Ymax
                                    PP(3) = MyG.Xmax
                                    WW(3) = MyG.Ymin
                                    CNT = 3
                                Case 1      'DIAG LEFT
                                    PP(2) = MyG.Xmin
                                    WW(2) = MyG.Ymax
                                    PP(3) = MyG.Xmax
                                    WW(3) = MyG.Ymax
                                    PP(4) = MyG.Xmin
                                    WW(4) = MyG.Ymin
                                    CNT = 4
                                Case 3      '  DIAG UP RIGHT
                                    PP(2) = MyG.Xmax
                                    WW(2) = MyG.Ymin
                                    CNT = 2
                            End Select
                        Case 3          'LEFT
                            Select Case ITYPE
                                Case 0      '  DIAG UP RIGHT
                                    PP(2) = MyG.Xmax
                                    WW(2) = MyG.Ymax
                                    CNT = 2
                                Case 1      'DIAG TOP
                                    PP(2) = MyG.Xmin
                                    WW(2) = MyG.Ymax
                                    PP(3) = MyG.Xmax
                                    WW(3) = MyG.Ymax
                                    CNT = 3
                                Case 2      'PG LEFT
                                    PP(2) = MyG.Xmin
                                    WW(2) = MyG.Ymin
                                    PP(3) = MyG.Xmin
                                    WW(3) = MyG.Ymax
                                    PP(4) = MyG.Xmax
                                    WW(4) = MyG.Ymax
                                    CNT = 4
                            End Select
                    End Select
                    ' The path still holds the first polygon, so it is cleared before the second
                    ' one is built.
                    path.Reset()
                    If CNT >= 1 Then
                        For J = 0 To CNT - 1
                            XCL = MyXo + (PP(J) - MyG.Xmin) * MyG.ScaleX
                            YCL = MyYo + (MyG.Ymax - WW(J)) * MyG.ScaleY
                            XCR = MyXo + (PP(J + 1) - MyG.Xmin) * MyG.ScaleX
                            YCR = MyYo + (MyG.Ymax - WW(J + 1)) * MyG.ScaleY
                            path.AddLine(XCL, YCL, XCR, YCR)
                        Next
                        J = CNT
                        XCL = MyXo + (PP(J) - MyG.Xmin) * MyG.ScaleX
                        YCL = MyYo + (MyG.Ymax - WW(J)) * MyG.ScaleY
                        XCR = MyXo + (PP(0) - MyG.Xmin) * MyG.ScaleX
                        YCR = MyYo + (MyG.Ymax - WW(0)) * MyG.ScaleY
                        path.AddLine(XCL, YCL, XCR, YCR)
                        ' Only the polygon beyond the second wall is filled here. There is no
                        ' full-window fill first, so the rest of the plan keeps its earlier
                        ' colours.
                        g.FillPath(PbrH, path)
                    End If

                End If
            End If
        End If

        ' The path and both brushes are created in this routine and released here.
        path.Dispose()
        PbrH.Dispose()
        Pbr.Dispose()
    End Sub


End Module
