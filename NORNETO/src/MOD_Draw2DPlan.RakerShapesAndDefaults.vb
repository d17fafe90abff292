' Draws plan-view symbols for rakers, rotated rectangles and disc-shaped sections, either onto a
' Graphics surface or into a GraphicsPath. It also hit-tests a plan click against building and
' standalone footings, and fills default node, perimeter and surface records. Every drawing
' routine maps model coordinates to pixels by offsetting from the view bounds in the GraphSetting
' and multiplying by its scale factors, with screen Y growing downward. The rectangle and disc
' routines first rotate their model points about their own centre with Rotate_CoordinatesMult. The
' default setters share the module-level NODES and WallPerimeters and must build the nodes first,
' since the perimeter segments refer to node indexes 0 to 3.
Imports System.Math
Imports NORNETO.MOD_Buildings
Imports NORNETO.MOD_DesignSections
Imports NORNETO.MODprojectInfo
Imports NORNETO.MOD_Struts
Imports NORNETO.MOD_Footings
Imports NORNETO.MODgraphs

Partial Module MOD_Draw2DPlan

    ''' <summary>
    ''' Draws one raker in plan at stage MyStage. When THETArad is anything but PI, the raker is a
    ''' horizontal bar from the support point to model X minus its plan length Lfree·cos(Angle).
    ''' Only when THETArad equals PI exactly does it hand off to DrawPlan_Beam with a node pair. The
    ''' pens and brush made here are disposed on both exits.
    ''' </summary>
    Public Sub DrawPlan_Raker(ByRef g As Graphics, ByRef MySP As Support, ByRef MyStrut As Strut, ByRef MyStage As Integer, _
                      ByVal Xo As Integer, ByVal Yo As Integer, ByRef Ycoord As Double, _
                      ByRef MyG As GraphSetting, ByRef MyI As ProjectInformation, ByRef DS As DesignSection, ByRef Xcoord As Double, ByRef THETArad As Double)

        Dim pnBL As New Pen(Color.DimGray), pnFL As New Pen(Color.DimGray)
        Dim i As Integer, a As Integer, j As Integer, b As Integer, c As Integer, d As Integer, e As Integer, k As Integer, m As Integer
        Dim FactorX As Double = MyG.ScaleX, FactorY As Double = MyG.ScaleY, x As Integer, y As Integer
        Dim Xfrom As Double, Yfrom As Double, Dx As Single, Dy As Single, s As String, Dxx As Double, Dyy As Double
        Dim BrS As New SolidBrush(Color.LightGray)

        ' x and y hold +1 or -1 so one formula serves normal and mirrored axes, and the origin
        ' switches to the opposite bound when an axis is reversed. Example: with ReverseX and Xmax
        ' 100, a model X of 90 lands 10·ScaleX pixels right of Xo.
        If Not MyG.ReverseX Then
            x = 1 : Xfrom = MyG.Xmin
        Else
            x = -1 : Xfrom = MyG.Xmax
        End If

        If Not MyG.ReverseY Then
            y = 1 : Yfrom = MyG.Ymin
        Else
            y = -1 : Yfrom = MyG.Ymax
        End If

        ' (d,e) is the support end in pixels and (b,c) the free end. Because c equals e, this
        ' branch always draws a horizontal bar. Example: X = 20, Lfree = 10, Angle = 60 puts the
        ' far end at model X 15.
        d = CInt(Xo + (MySP.X - Xfrom) * x * FactorX)
        e = CInt(Yo + (Ycoord - Yfrom) * y * FactorY)
        b = CInt(Xo + (MySP.X - (MySP.Lfree * Cos(MySP.Angle * PI / 180)) - Xfrom) * x * FactorX)
        c = e
        Dim Units As Double
        ' Units converts the section sizes W and H into model length units before pixel scaling.
        ' For any other UnitSystem value Units stays 0, which collapses the half-heights j and k
        ' to zero.
        Select Case MyI.UnitSystem
            Case Is = 1 : Units = MyO.in2ft
            Case Is = 2 : Units = MyO.cm2m
        End Select
        Dim W As Double, H As Double, MyBeam As MOD_SteelBeams.SteelBeam
        Dim perpAng As Double, NP1 As NODE, NP2 As NODE

        If THETArad <> PI Then
            ' W is the drawn bar width and H the spacing of the dashed inner lines. For a flat
            ' beam they are plate depth and depth minus both flanges; for other beams, flange
            ' width and web thickness; for a pipe, diameter and diameter minus both walls. A strut
            ' that is neither beam nor pipe leaves both at 0.
            If MyStrut.IsBeam Then
                If MyStrut.IsFlat Then
                    W = MyStrut.D : H = W - (2 * MyStrut.tf)
                Else
                    W = MyStrut.bf : H = MyStrut.tw
                End If
            ElseIf MyStrut.IsPipe Then
                W = MyStrut.D : H = W - (2 * MyStrut.tP)
            End If
            Dim GRP As New Drawing2D.GraphicsPath()
            pnBL.Color = Color.DimGray
            pnBL.DashStyle = Drawing2D.DashStyle.Dash
            If MySP.IsActive(MyStage) Then
                pnBL.DashStyle = Drawing2D.DashStyle.Solid
                pnFL.DashStyle = Drawing2D.DashStyle.Dash
                pnBL.Color = Color.Black
                pnFL.Color = Color.Black
                ' k is the half-width of the filled outline and j the half-spacing of the two
                ' dashed inner lines, both in pixels scaled by ScaleY. Example: W = 2, Units = 1,
                ' ScaleY = 10 gives k = 10.
                pnBL.Width = CSng(W)
                j = CInt((H * Units / 2) * MyG.ScaleY)
                k = CInt(W * Units / 2 * MyG.ScaleY)
                ' The four lines trace a closed rectangle from the support end to the free end and
                ' back, so FillPath and DrawPath cover the bar's full width.
                GRP.AddLine(d, (e - k), b, (e - k))
                GRP.AddLine(b, (e - k), b, (e + k))
                GRP.AddLine(b, (e + k), d, (e + k))
                GRP.AddLine(d, (e + k), d, (e - k))
                g.FillPath(BrS, GRP)
                g.DrawPath(pnBL, GRP)
                g.DrawLine(pnFL, d, e - j, b, c - j)
                g.DrawLine(pnFL, d, e + j, b, c + j)
                pnBL.Color = MyStrut.MyColor
            Else
                ' An inactive raker is a single dashed line along the axis. The pen is still at
                ' its starting width here, so Max holds it at 1 pixel.
                pnBL.Width = Math.Max(pnBL.Width - 2, 1)
                g.DrawLine(pnBL, d, e, b, c)
            End If
            ' An active raker gets a thin white centre line over the fill and, if custom unbraced
            ' lengths are used, tick marks along it.
            If MySP.IsActive(MyStage) Then
                '11-TICS
                pnBL.Width = 1
                pnBL.Color = Color.White
                g.DrawLine(pnBL, d, e, b, c)
                '11-UNBRACED LENGTH TICS
                If MySP.UseCustomUnbraced Then
                    pnBL.Color = Color.Green
                    pnBL.Width = 2
                    ' Tick spacing in pixels is the unbraced length times FactorX, floored at 1
                    ' both before and after scaling. It is signed to match the direction from d to
                    ' b, so the loops walk toward the free end. Example: LuV = 5, FactorX = 4 puts
                    ' ticks every 20 pixels, and LuH = 0 is treated as 1.
                    If b > d Then
                        Dxx = Max(Max(MySP.LuV, 1) * FactorX, 1) : Dyy = Max(Max(MySP.LuH, 1) * FactorX, 1)
                    Else
                        Dxx = -Max(Max(MySP.LuV, 1) * FactorX, 1) : Dyy = -Max(Max(MySP.LuH, 1) * FactorX, 1)
                    End If
                    ' LuV positions get short vertical strokes 2 to 6 pixels above and below the
                    ' axis, with Dx and Dy reused as the lower stroke's ends. LuH positions get
                    ' 4-pixel circles centred on the axis.
                    i = e - 6 : j = e - 2 : Dx = e + 2 : Dy = e + 6
                    For a = d To b Step Dxx
                        g.DrawLine(pnBL, a, i, a, j)
                        g.DrawLine(pnBL, a, Dx, a, Dy)
                    Next
                    For a = d To b Step Dyy
                        g.DrawEllipse(pnBL, a - 2, e - 2, 4, 4)
                    Next
                End If
            End If
            ' Labels the prestress as force per unit spacing, Prestress divided by S and rounded.
            ' The label is roughly centred over the bar midpoint by shifting 5 pixels per
            ' character and lifting it 12 pixels. It is painted with the same light-gray brush as
            ' the bar fill.
            If MySP.IsPrestressed(MyStage) Then
                Dim Font1 As New Font("Arial", 12, FontStyle.Bold)
                If DS.MyInfo.UnitSystem = eUnits.English Then
                    s = "p " & Math.Round(MySP.Prestress(MyStage) / MySP.S) & " k/ft"
                Else
                    s = "p " & Math.Round(MySP.Prestress(MyStage) / MySP.S) & " kN/m"
                End If
                Dx = CSng((d + b) / 2 - s.Length * 5) : j = CInt((e + c) / 2 - 12)
                g.DrawString(s, Font1, BrS, Dx, j)
                Font1.Dispose()
            End If

            ' Exiting here keeps the sloped-axis branch below from also drawing the same raker.
            GRP.Dispose() : pnBL.Dispose() : pnFL.Dispose() : BrS.Dispose()
            Exit Sub
        End If
        '
        'Beam Axis Has Slope
        '
        If MySP.IsActive(MyStage) Then

            ' Only active rakers are drawn on the sloped path; inactive ones produce nothing
            ' there.
            NP1.X = Xcoord : NP1.Y = Ycoord

            ' DrawPlan_Beam gets the pixel scale as its depth factor and that scale times Units as
            ' its brace factor, the same conversion the horizontal branch applies to section
            ' sizes.
            Dim DeepUnits As Double = MyG.ScaleX
            Dim BraceUnits As Double = DeepUnits * Units

            Call Pass_Strut_To_Beam(MyStrut, MyBeam)

            perpAng = MyStrut.Rotation

            ' NP2 lies along plan direction THETArad at the plan length Lfree·cos(Angle) from NP1.
            ' With THETArad = PI, the only value that reaches here, it sits at NP1.X minus that
            ' length.
            NP2.X = NP1.X + MySP.Lfree * Cos(THETArad) * Cos(MySP.Angle * PI / 180)
            NP2.Y = NP1.Y + MySP.Lfree * Sin(THETArad) * Cos(MySP.Angle * PI / 180)
            Call DrawPlan_Beam(g, MyBeam, Xo, Yo, MyG, DeepUnits, BraceUnits, NP1, NP2, perpAng, 0, False, 0, 0)
        End If
        pnBL.Dispose() : pnFL.Dispose() : BrS.Dispose()
    End Sub
    ''' <summary>
    ''' Fills and outlines a Width by Height rectangle centred at (Xc,Yc) and rotated by THETArad
    ''' about that centre. Nothing is drawn when the centre lies outside the view bounds, with Ymax
    ''' itself excluded, even if part of the rectangle would show. ReverseX and ReverseY are not
    ''' consulted: Xmin always maps to the left edge and Ymax to the top.
    ''' </summary>
    Public Sub DrawPlan_Rect(ByRef g As Graphics, ByRef Width As Double, ByRef Height As Double, _
                           ByRef Xc As Double, ByRef Yc As Double, ByRef THETArad As Double, ByRef MyG As GraphSetting, _
                           ByVal Xo As Double, ByVal Yo As Double, _
                           ByRef MyPen As Pen, ByRef MyB As Brush)

        Dim i As Integer


        If Xc > MyG.Xmax Then Exit Sub
        If Xc < MyG.Xmin Then Exit Sub
        If Yc >= MyG.Ymax Then Exit Sub
        If Yc < MyG.Ymin Then Exit Sub
        Dim FactorX As Double = MyG.ScaleX, FactorY As Double = MyG.ScaleY


        Dim Xa(3) As Double, Ya(3) As Double
        Dim Px(3) As Integer, Py(3) As Integer
        Dim GRP As New Drawing2D.GraphicsPath

        ' Corners run counter-clockwise from top-right. Example: Width 2, Height 1 and centre
        ' (5,5) give (6,5.5), (4,5.5), (4,4.5) and (6,4.5).
        Xa(0) = Xc + Width * 0.5
        Xa(1) = Xc - Width * 0.5
        Xa(2) = Xa(1)
        Xa(3) = Xa(0)
        Ya(0) = Yc + Height * 0.5
        Ya(1) = Ya(0)
        Ya(2) = Ya(0) - Height
        Ya(3) = Ya(2)
        'rotate 3D coordinates
        Call Rotate_CoordinatesMult(Xa, Ya, Xc, Yc, THETArad)

        'convert 3D to pixel coordinate
        For i = 0 To 3
            ' Screen Y grows downward, so Y is measured down from Ymax; a corner at Ymax lands on
            ' row Yo.
            Px(i) = CInt(Xo + (Xa(i) - MyG.Xmin) * FactorX)
            Py(i) = CInt(Yo + (MyG.Ymax - Ya(i)) * FactorY)
        Next
        'draw rectangular polygon
        GRP.AddLine(Px(3), Py(3), Px(0), Py(0))
        ' The closing edge from corner 3 to 0 is added first, then edges 0-1, 1-2 and 2-3, so the
        ' figure is one connected loop.
        For i = 1 To 3
            GRP.AddLine(Px(i - 1), Py(i - 1), Px(i), Py(i))
        Next
        g.FillPath(MyB, GRP)
        g.DrawPath(MyPen, GRP)
    End Sub
    ''' <summary>
    ''' Draws a disc of the given Diameter and thickness Thick resting on elevation Zc. It appears
    ''' as two 12-sided faces at Xc ± Thick/2 joined by rim lines, after both faces are turned about
    ''' (Xc,Yc) by THETArad in plan. Plan X goes to screen X and elevation to screen Y, so the
    ''' rotated Y values only decide which face is painted first. The visibility test checks Zc
    ''' against the vertical bounds.
    ''' </summary>
    Public Sub Draw_WheelSection(ByRef g As Graphics, ByRef Diameter As Double, ByRef Thick As Double, ByRef OpenDiam As Double, _
                                 ByRef Xc As Double, ByRef Yc As Double, ByRef Zc As Double, ByRef THETArad As Double, _
                                 ByRef MyG As GraphSetting, ByVal Xo As Double, ByVal Yo As Double, _
                                 ByRef MyPen As Pen, ByRef MyB As Brush)

        Dim i As Integer

        If Xc > MyG.Xmax Then Exit Sub
        If Xc < MyG.Xmin Then Exit Sub
        If Zc >= MyG.Ymax Then Exit Sub
        If Zc < MyG.Ymin Then Exit Sub
        Dim FactorX As Double = MyG.ScaleX, FactorY As Double = MyG.ScaleY

        Dim Xa() As Double, Ya() As Double
        Dim Xb() As Double, Yb() As Double, Zb() As Double
        Dim Px() As Integer, Py() As Integer, Pz() As Integer
        Dim Qx() As Integer, Qy() As Integer
        Dim GRP As New Drawing2D.GraphicsPath
        Dim GRP2 As New Drawing2D.GraphicsPath
        Dim R As Double = Diameter * 0.5
        ' na = 12 gives 30-degree steps. Points 0 and 12 coincide because the angle reaches 2π, so
        ' the 13 points already close the circle.
        Dim na As Integer = 12
        Dim PiDnT As Object = (PI * 2) / na
        Dim ii As Integer
        ReDim Preserve Xa(na), Ya(na), Xb(na), Yb(na), Zb(na), Px(na), Py(na), Qx(na), Qy(na), Pz(na)
        For i = 0 To na
            ' Each face circle lies in the Y-Z plane, with Y varying by cosine around Yc and Z by
            ' sine around Zc + R, so its lowest point touches Zc. Example: R = 1, Zc = 0 puts
            ' point 3 (90 degrees) at Z = 2 and point 9 at Z = 0.
            Xa(i) = Xc + (Thick * 0.5) : Ya(i) = Yc + R * Cos(PiDnT * i) : Zb(i) = Zc + R + R * Sin(PiDnT * i)
            Xb(i) = Xc - (Thick * 0.5) : Yb(i) = Yc + R * Cos(PiDnT * i)
        Next
        'rotate 3D coordinates
        Call Rotate_CoordinatesMult(Xa, Ya, Xc, Yc, THETArad)
        Call Rotate_CoordinatesMult(Xb, Yb, Xc, Yc, THETArad)


        'convert 3D to pixel coordinate
        For i = 0 To na
            Px(i) = CInt(Xo + (Xa(i) - MyG.Xmin) * FactorX)
            Qx(i) = CInt(Xo + (Xb(i) - MyG.Xmin) * FactorX)
            ' Both faces share the screen rows Py, since the plan rotation leaves elevation
            ' unchanged; only their screen X differs.
            Py(i) = CInt(Yo + (MyG.Ymax - Zb(i)) * FactorY)
        Next
        'draw rectangular polygon
        For i = 0 To na - 1
            ii = i + 1
            GRP.AddLine(Px(i), Py(i), Px(ii), Py(ii))
            GRP2.AddLine(Qx(i), Py(i), Qx(ii), Py(ii))
        Next
        i = na
        GRP.AddLine(Px(i), Py(i), Px(0), Py(0))
        GRP2.AddLine(Qx(i), Py(i), Qx(0), Py(0))
        ' Painter's order: the face whose first point has the larger rotated Y is filled first and
        ' the rim lines go over it. The other face is filled last, so it covers them.
        If Yb(0) > Ya(0) Then
            g.FillPath(MyB, GRP2)
            g.DrawPath(MyPen, GRP2)
            For i = 0 To na
                g.DrawLine(MyPen, Px(i), Py(i), Qx(i), Py(i))
            Next
            g.FillPath(MyB, GRP)
            g.DrawPath(MyPen, GRP)
        Else
            g.FillPath(MyB, GRP)
            g.DrawPath(MyPen, GRP)
            For i = 0 To na
                g.DrawLine(MyPen, Px(i), Py(i), Qx(i), Py(i))
            Next
            g.FillPath(MyB, GRP2)
            g.DrawPath(MyPen, GRP2)
        End If
    End Sub
    ''' <summary>
    ''' Appends the same rotated rectangle outline as DrawPlan_Rect to a caller-owned path instead
    ''' of painting it, and leaves the path unchanged when the centre is out of view. AddLine
    ''' continues the path's current open figure, so successive calls on one path are joined by
    ''' connecting lines unless the caller starts a new figure between them.
    ''' </summary>
    Public Sub PassDrawPlan_RectToGRP(ByRef GRP As Drawing2D.GraphicsPath, ByRef Width As Double, ByRef Height As Double, _
                           ByRef Xc As Double, ByRef Yc As Double, ByRef THETArad As Double, ByRef MyG As GraphSetting, _
                           ByVal Xo As Double, ByVal Yo As Double)

        Dim i As Integer


        If Xc > MyG.Xmax Then Exit Sub
        If Xc < MyG.Xmin Then Exit Sub
        If Yc >= MyG.Ymax Then Exit Sub
        If Yc < MyG.Ymin Then Exit Sub
        Dim FactorX As Double = MyG.ScaleX, FactorY As Double = MyG.ScaleY


        Dim Xa(3) As Double, Ya(3) As Double
        Dim Px(3) As Integer, Py(3) As Integer


        Xa(0) = Xc + Width * 0.5
        Xa(1) = Xc - Width * 0.5
        Xa(2) = Xa(1)
        Xa(3) = Xa(0)
        Ya(0) = Yc + Height * 0.5
        Ya(1) = Ya(0)
        Ya(2) = Ya(0) - Height
        Ya(3) = Ya(2)
        'rotate 3D coordinates
        Call Rotate_CoordinatesMult(Xa, Ya, Xc, Yc, THETArad)

        'convert 3D to pixel coordinate
        For i = 0 To 3
            Px(i) = CInt(Xo + (Xa(i) - MyG.Xmin) * FactorX)
            Py(i) = CInt(Yo + (MyG.Ymax - Ya(i)) * FactorY)
        Next
        'draw rectangular polygon
        GRP.AddLine(Px(3), Py(3), Px(0), Py(0))
        For i = 1 To 3
            GRP.AddLine(Px(i - 1), Py(i - 1), Px(i), Py(i))
        Next
    End Sub
    ''' <summary>
    ''' Builds the two face outlines of the same disc as Draw_WheelSection, each in its own
    ''' temporary path. Both are appended to grp with connect set to False so they stay separate
    ''' figures. Rim lines and face ordering are left to whoever paints grp.
    ''' </summary>
    Public Sub PassDraw_WheelSectionToGRP(ByRef grp As Drawing2D.GraphicsPath, ByRef Diameter As Double, ByRef Thick As Double, ByRef OpenDiam As Double, _
                             ByRef Xc As Double, ByRef Yc As Double, ByRef Zc As Double, ByRef THETArad As Double, _
                             ByRef MyG As GraphSetting, ByVal Xo As Double, ByVal Yo As Double)
        Dim i As Integer


        If Xc > MyG.Xmax Then Exit Sub
        If Xc < MyG.Xmin Then Exit Sub
        If Zc >= MyG.Ymax Then Exit Sub
        If Zc < MyG.Ymin Then Exit Sub
        Dim FactorX As Double = MyG.ScaleX, FactorY As Double = MyG.ScaleY

        Dim Xa() As Double, Ya() As Double
        Dim Xb() As Double, Yb() As Double, Zb() As Double
        Dim Px() As Integer, Py() As Integer, Pz() As Integer
        Dim Qx() As Integer, Qy() As Integer
        Dim Grp1 As New Drawing2D.GraphicsPath
        Dim Grp2 As New Drawing2D.GraphicsPath
        Dim R As Double = Diameter * 0.5
        Dim na As Integer = 12
        Dim PiDnT As Object = (PI * 2) / na
        Dim ii As Integer
        ReDim Preserve Xa(na), Ya(na), Xb(na), Yb(na), Zb(na), Px(na), Py(na), Qx(na), Qy(na), Pz(na)

        For i = 0 To na
            Xa(i) = Xc + (Thick * 0.5) : Ya(i) = Yc + R * Cos(PiDnT * i) : Zb(i) = Zc + R + R * Sin(PiDnT * i)
            Xb(i) = Xc - (Thick * 0.5) : Yb(i) = Yc + R * Cos(PiDnT * i)
        Next
        'rotate 3D coordinates
        Call Rotate_CoordinatesMult(Xa, Ya, Xc, Yc, THETArad)
        Call Rotate_CoordinatesMult(Xb, Yb, Xc, Yc, THETArad)


        'convert 3D to pixel coordinate
        For i = 0 To na
            Px(i) = CInt(Xo + (Xa(i) - MyG.Xmin) * FactorX)
            Qx(i) = CInt(Xo + (Xb(i) - MyG.Xmin) * FactorX)
            Py(i) = CInt(Yo + (MyG.Ymax - Zb(i)) * FactorY)
        Next
        'draw rectangular polygon
        For i = 0 To na - 1
            ii = i + 1
            Grp1.AddLine(Px(i), Py(i), Px(ii), Py(ii))
            Grp2.AddLine(Qx(i), Py(i), Qx(ii), Py(ii))
        Next
        i = na
        Grp1.AddLine(Px(i), Py(i), Px(0), Py(0))
        Grp2.AddLine(Qx(i), Py(i), Qx(0), Py(0))
        grp.AddPath(Grp1, False)
        grp.AddPath(Grp2, False)
    End Sub

    ''' <summary>
    ''' Hit-tests a plan click at (X,Y) for stage MyN. SEL_T ends as -1 for no hit, or 0 for a
    ''' footing in building SEL_N, with SEL_i and SEL_j from the building test. It is 1 for
    ''' standalone footing SEL_N, with SEL_i and SEL_j set to -1. Building footings are searched
    ''' first, so they win when both overlap.
    ''' </summary>
    Public Sub DetectPlan_MouseDown(ByRef MyN As Integer, ByRef X As Double, ByRef Y As Double, ByRef BLDG() As Building, ByRef myI As ProjectInformation, ByRef SEL_T As Integer, ByRef SEL_N As Integer, ByRef SEL_i As Integer, ByRef SEL_j As Integer, ByVal LaunchDialogs As Boolean, ByVal nSectionCur1 As Integer)
        Dim MyCapStr As String = "______", Ri As Integer, Rj As Integer, i As Integer, cDetected As Boolean
        ''
        ''DETECT A FOOTING?
        ''
        SEL_T = -1
        ' Whether a building is tested is read from the module-level Buildings array at the same
        ' index as BLDG. An exception in this loop abandons the remaining buildings and moves on
        ' to the standalone footings.
        Try
            For i = 0 To BLDG.GetUpperBound(0)
                If Buildings(i).IsActive(MyN) Then
                    cDetected = DetectPlan_BuildingFootings(MyN, X, Y, BLDG(i), Ri, Rj)
                    If cDetected Then
                        SEL_T = 0 : SEL_i = Ri : SEL_j = Rj : SEL_N = i : Exit Sub
                    End If
                End If
            Next
        Catch ex As Exception
            MyCapStr = "______"
        End Try
        ' An exception here ends the search silently, leaving SEL_T at -1.
        Try
            For i = 0 To Footings.GetUpperBound(0)
                cDetected = DetectPlan_Footing(Footings(i), X, Y, MyN)
                If cDetected Then
                    SEL_T = 1 : SEL_i = -1 : SEL_j = -1 : SEL_N = i : Exit Sub
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub
  
    ''' <summary>
    ''' Resets NN to four nodes at elevation Z0 forming a 30 by 30 square from (X0,Y0), each named N
    ''' plus its index.
    ''' </summary>
    Public Sub SetDefault_NODES(ByRef NN() As NODE, ByRef X0 As Double, ByRef Y0 As Double, ByVal Z0 As Double)
        ReDim NN(3)
        Dim i As Integer
        i = 0
        Do
            NN(i).IsSurface = False
            NN(i).Name = "N" & i
            NN(i).Index = i
            NN(i).X = X0
            NN(i).Y = Y0 + (i * 30)
            NN(i).Z = Z0
            i = i + 1
        Loop Until i > 3
        ' The loop stacked all four nodes along Y at 30 spacing; nodes 2 and 3 are now moved. With
        ' X0 = Y0 = 0 the result is (0,0), (0,30), (30,30), (30,0).
        NN(2).X = X0 + 30
        NN(2).Y = NN(1).Y
        NN(3).X = NN(2).X
        NN(3).Y = NN(0).Y
    End Sub
    ''' <summary>
    ''' Resets NN to four variable-elevation nodes on the rectangle from (X0,Y0) to (X1,Y1), in the
    ''' same corner order as SetDefault_NODES. Each node holds nS+1 elevations.
    ''' </summary>
    Public Sub SetDefault_NODES_VAR(ByRef NN() As NODE_VAR, ByRef X0 As Double, ByRef Y0 As Double, _
                                    ByRef Z0 As Double, ByRef X1 As Double, ByRef Y1 As Double, ByVal nS As Integer)
        ReDim NN(3)
        Dim i As Integer
        i = 0
        NN(i).Name = "NV" & i : NN(i).X = X0 : NN(i).Y = Y0 : ReDim NN(i).Z(nS)
        i = 1
        NN(i).Name = "NV" & i : NN(i).X = X0 : NN(i).Y = Y1 : ReDim NN(i).Z(nS)
        i = 2
        NN(i).Name = "NV" & i : NN(i).X = X1 : NN(i).Y = Y1 : ReDim NN(i).Z(nS)
        i = 3
        NN(i).Name = "NV" & i : NN(i).X = X1 : NN(i).Y = Y0 : ReDim NN(i).Z(nS)


        ' Every stage elevation starts at Z0. The loop runs its body before testing, so it expects
        ' nS to be at least 0.
        i = 0
        Do
            NN(0).Z(i) = Z0 : NN(1).Z(i) = Z0 : NN(2).Z(i) = Z0 : NN(3).Z(i) = Z0
            i = i + 1
        Loop Until i > nS
    End Sub
    ''' <summary>
    ''' Creates one perimeter whose four segments chain nodes 0-1-2-3 and back to 0, matching the
    ''' four nodes SetDefault_NODES makes. It is marked active for every stage of the first design
    ''' section, with UserActive left False.
    ''' </summary>
    Public Sub SetDefault_WallPerimeters(ByRef WP1() As WallPerimeter, ByRef NN() As NODE)
        ReDim WP1(0)
        WP1(0).Name = "Perimeter 0" : WP1(0).DS_Index = 0 : WP1(0).W_Index = 0
        ReDim WP1(0).SEGS(3)
        WP1(0).SEGS(0).Name = "WN1" : WP1(0).SEGS(0).ToeType = 0 : WP1(0).SEGS(0).N1 = 0 : WP1(0).SEGS(0).N2 = 1 : WP1(0).SEGS(0).L1 = 1 : WP1(0).SEGS(0).L2 = 1
        WP1(0).SEGS(1).Name = "WN1" : WP1(0).SEGS(1).ToeType = 0 : WP1(0).SEGS(1).N1 = 1 : WP1(0).SEGS(1).N2 = 2 : WP1(0).SEGS(1).L1 = 1 : WP1(0).SEGS(1).L2 = 1
        WP1(0).SEGS(2).Name = "WN2" : WP1(0).SEGS(2).ToeType = 0 : WP1(0).SEGS(2).N1 = 2 : WP1(0).SEGS(2).N2 = 3 : WP1(0).SEGS(2).L1 = 1 : WP1(0).SEGS(2).L2 = 1
        WP1(0).SEGS(3).Name = "WN4" : WP1(0).SEGS(3).ToeType = 0 : WP1(0).SEGS(3).N1 = 3 : WP1(0).SEGS(3).N2 = 0 : WP1(0).SEGS(3).L1 = 1 : WP1(0).SEGS(3).L2 = 1
        WP1(0).UserActive = False
        Dim k As Integer = 0, nk As Integer = DesignSections(0).Stages.GetUpperBound(0)
        ReDim WP1(0).IsActive(nk)
        For k = 0 To nk
            WP1(0).IsActive(k) = True
        Next
    End Sub
    ''' <summary>
    ''' Nodes must be built before the perimeter because its segments refer to node indexes 0 to 3.
    ''' The square is placed at the first wall's X, Y and Top.
    ''' </summary>
    Public Sub SetDefault_WallPerimeter_Nodes(ByRef DS As DesignSection)
        SetDefault_NODES(NODES, DS.MyWall(0).X, DS.MyWall(0).Y, DS.MyWall(0).Top)
        SetDefault_WallPerimeters(WallPerimeters, NODES)
    End Sub
    ''' <summary>
    ''' Makes a perimeter with one entry per node, entry i pointing at node i with zero offset, and
    ''' IsVAR True for these per-stage-elevation nodes. An NN with upper bound 3 yields entries 0 to
    ''' 3.
    ''' </summary>
    Public Sub SetDefault_PER(ByRef P As Perimeter3D, ByRef NN() As NODE_VAR)
        Dim i As Integer, n As Integer = NN.GetUpperBound(0)
        ReDim P.IsVAR(n), P.N1(n), P.OFF(n)
        For i = 0 To n
            P.Name = "Project Perimeter"
            P.IsVAR(i) = True
            P.N1(i) = i
            P.OFF(i) = 0
        Next
    End Sub
    ''' <summary>
    ''' Same layout as the NODE_VAR overload, but IsVAR is False because each entry refers to a
    ''' fixed-elevation node.
    ''' </summary>
    Public Sub SetDefault_PER(ByRef P As Perimeter3D, ByRef NN() As NODE)
        Dim i As Integer, n As Integer = NN.GetUpperBound(0)

        ReDim P.IsVAR(n), P.N1(n), P.OFF(n)
        For i = 0 To n
            P.Name = "Project Perimeter"
            P.IsVAR(i) = False
            P.N1(i) = i
            P.OFF(i) = 0
        Next
    End Sub
    ''' <summary>
    ''' Sets up the natural ground surface on perimeter 0, active in every stage. Each stage's Zuser
    ''' is the Y of the first point of that stage's left surface line. UserZ is False here, while
    ''' the excavation default sets it True.
    ''' </summary>
    Public Sub SetDefault_NaturalSurface(ByRef S As Surface3D, ByRef NN() As NODE_VAR, ByRef DS As DesignSection)
        S.Name = "Natural Surface"
        S.IsNatural = True
        S.MyColor = Color.Tan
        S.UsePerimeter = True
        S.iPER = 0
        ReDim S.IsActive(DS.Stages.GetUpperBound(0))
        ReDim S.Zuser(DS.Stages.GetUpperBound(0))
        S.UserZ = False
        Dim cs As Integer
        For cs = 0 To DS.Stages.GetUpperBound(0)
            S.IsActive(cs) = True
            S.Zuser(cs) = DS.Stages(cs).SurfaceL(0).Y
        Next
    End Sub
    ''' <summary>
    ''' Sets up an excavation surface on perimeter iPER, active in every stage, with UserZ True.
    ''' Each stage's elevation comes from the first point of the left or right surface line, as
    ''' chosen by getSide. For any other getSide, the Zuser entries keep the 0 that ReDim gives
    ''' them.
    ''' </summary>
    Public Sub SetDefault_ExcavationSurface(ByRef S As Surface3D, ByRef NV() As NODE_VAR, ByRef DS As DesignSection, ByRef NN() As NODE, ByRef PER As Perimeter3D, ByRef iPER As Integer, ByVal getSide As Integer)
        S.Name = "Natural Surface"
        S.IsNatural = True
        S.MyColor = Color.Khaki
        S.UsePerimeter = True
        S.iPER = iPER
        ReDim S.IsActive(DS.Stages.GetUpperBound(0))
        ReDim S.Zuser(DS.Stages.GetUpperBound(0))
        S.UserZ = True
        ' IsNatural was set above and is cleared here, so the result is flagged as an excavation
        ' despite its name text.
        S.IsNatural = False : S.IsExcavation = True
        Dim cs As Integer
        For cs = 0 To DS.Stages.GetUpperBound(0)
            S.IsActive(cs) = True
            If getSide = eSIDE.Left Then
                S.Zuser(cs) = DS.Stages(cs).SurfaceL(0).Y
            ElseIf getSide = eSIDE.Right Then
                S.Zuser(cs) = DS.Stages(cs).SurfaceR(0).Y
            End If
        Next
        ' Both node lists are cleared, and any exception from either assignment is ignored.
        Try : S.NFIX = Nothing : Catch ex As Exception : End Try
        Try : S.NVAR = Nothing : Catch ex As Exception : End Try
    End Sub


End Module
