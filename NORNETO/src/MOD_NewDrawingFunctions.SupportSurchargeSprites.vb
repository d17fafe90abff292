' Draws the sprite images for floor slabs, inclined rakers, fixed supports and spring supports,
' and for surcharge loads, using GDI+ in a local pixel frame whose origin is near the sprite's
' top-left corner. Each support routine stores the support's model X and Z and a handle point in
' the DetectionPath, fills DP.X and DP.Y with an outline, and passes DP with the start pixels to
' Generate_DetectionPathDrawCoordinates as its last step. A support that is inactive at MyStage is
' drawn in dim gray or dashed. The floor slab builds a temporary two-point Surcharge for its line
' load and draws it with DrawSurcharge_AtXYpixels. DrawSurcharge_Sprite sends surface and other
' surcharges to separate drawing routines.
Partial Module MOD_NewDrawingFunctions

    ''' <summary>
    ''' Draws the slab as a rectangle lx = Lfree*ScaleX pixels long and Slaby pixels deep. When the
    ''' slab carries a line load, the rectangle is pushed down so the load arrows fit above it.
    ''' </summary>
    Public Sub DrawFloorSlab_SPRITE(ByRef g As Graphics, _
                               ByRef MySP As Support, _
                               MySlab As Slab, _
                               MyStage As Integer, _
                               ByRef MyG As GraphSetting, ByRef MyI As ProjectInformation, SCLLOAD As Double, ByRef DP As DetectionPath, ByRef StartPixelX As Int32, ByRef StartPixelY As Int32, ByRef MyFont As Font)

        Dim sx, lx, sy, i, j, y1, n, Slabx, Slaby As Integer
        Dim PreX As Integer
        Dim Myp As New Pen(Color.DimGray)
        Dim MySB As New SolidBrush(Color.DimGray)
        Dim ScaleX As Double = MyG.ScaleX
        Dim ScaleY As Double = MyG.ScaleY

        DP.ActualX = MySP.X
        DP.ActualY = MySP.Z

        ' Both branches give the same geometry; only the handle differs. An angled slab puts the
        ' handle at the left end (0), and a level slab puts it at the right end (lx).
        If MySP.Angle <> 0 Then
            sx = 0
            sy = 0
            lx = CInt(MySP.Lfree * ScaleX)
            DP.Handle.X = 0
        Else
            sx = 0
            sy = 0
            lx = CInt(MySP.Lfree * ScaleX)
            DP.Handle.X = lx
        End If
        ' The depth in pixels has a floor of 8, so thin slabs stay visible. For example, D 0.2
        ' with ConvDX 1 and ScaleY 20 gives 4 and is raised to 8, while D 1 gives 20.
        Slaby = CInt(Math.Max(8, MySlab.D * MyI.ConvDX * ScaleY))

        If Not MySP.IsActive(MyStage) Then sy += 3

        ' This leaves room for the load arrows, which rise wL*SCLLOAD pixels above sy, plus 10
        ' pixels of margin. For example, wL 5 and SCLLOAD 4 move the slab down 30 pixels. The
        ' Double result is converted back to the Integer sy.
        If MySP.IsActive(MyStage) And MySP.wL(MyStage) > 0 Then
            Dim TEMP_Double As Double
            TEMP_Double = (MySP.wL(MyStage) * SCLLOAD) + 10
            sy += TEMP_Double
        End If
        If MySP.UseCustomUnbraced Then sy += 3

        ' The handle's Y is the slab's top edge after all the vertical offsets have been added.
        DP.Handle.Y = sy

        Myp.Color = Color.DimGray
        Myp.DashStyle = Drawing.Drawing2D.DashStyle.Dash

        ' Only an active slab gets a filled rectangle. An inactive slab keeps the dashed gray pen
        ' for the thick line drawn further down.
        If MySP.IsActive(MyStage) Then
            Myp.DashStyle = Drawing.Drawing2D.DashStyle.Solid
            Myp.Color = Color.Black
            Myp.Width = 1
            MySB.Color = MySlab.MyColor
            g.FillRectangle(MySB, sx, sy, lx - sx, Slaby)
            g.DrawRectangle(Myp, sx, sy, lx - sx, Slaby)
        End If
        ' The four outline corners run top-left, top-right, bottom-right, bottom-left, with 1
        ' pixel of padding above and 2 below. Slabx still holds its default 0 here, the same as
        ' sx.
        DP.X = New Integer(3) {}
        DP.Y = New Integer(3) {}
        DP.X(0) = sx
        DP.X(1) = lx
        DP.X(2) = lx
        DP.X(3) = Slabx
        DP.Y(0) = sy - 1
        DP.Y(1) = sy - 1
        DP.Y(2) = sy + Slaby + 2
        DP.Y(3) = sy + Slaby + 2

        ' A Surcharge is built here only so that the shared arrow-drawing routine can draw the
        ' slab's load. Each array is resized so that index MyStage exists, and IsSurface is False
        ' so that routine takes its drawing branch.
        If MySP.IsActive(MyStage) And MySP.wL(MyStage) > 0 Then
            Dim MySUA As New Surcharge
            ReDim Preserve MySUA.IsActive(MyStage)
            ReDim Preserve MySUA.qX(1, MyStage)
            ReDim Preserve MySUA.qZ(1, MyStage)
            ReDim Preserve MySUA.Z(1, MyStage)
            ReDim Preserve MySUA.X(1)
            MySUA.IsSurface = False
            MySUA.IsActive(MyStage) = True
            MySUA.X(0) = MySP.X
            ' The second end lies the horizontal projection of Lfree away from X. For example,
            ' Lfree 4 at 0 degrees puts it 4 units above X.
            MySUA.X(1) = MySP.X + Math.Abs(Math.Cos((MySP.Angle * Math.PI) / 180) * MySP.Lfree)
            ' Both ends share this Z, so the load line is drawn horizontal (PosY(1) = 0 in the
            ' drawing routine). The offset equals 5 pixels expressed in model units.
            Try
                MySUA.Z(1, MyStage) = MySP.Z + (5 / ScaleY)
            Catch ex As Exception
                MySUA.Z(1, MyStage) = MySP.Z + 1
            End Try
            MySUA.Z(0, MyStage) = MySUA.Z(1, MyStage)

            ' With qX zero and qZ equal to wL at both ends, the load is a uniform vertical block
            ' of height wL*SCLLOAD pixels. This matches the space reserved above sy.
            MySUA.qX(0, MyStage) = 0
            MySUA.qX(1, MyStage) = 0
            MySUA.qZ(0, MyStage) = MySP.wL(MyStage)
            MySUA.qZ(1, MyStage) = MySP.wL(MyStage)

            ' sx and sy become the pixel origin of the load. Its far end lands PosX(1)*ScaleX to
            ' the right, which equals lx only for a level slab.
            DrawSurcharge_AtXYpixels(g, MySUA, MyStage, MyG, MyI, SCLLOAD, sx, sy, MyFont)
        End If

        ' An inactive slab is shown only as a 6-pixel dashed dim gray line along sy. The 3-pixel
        ' shift added to sy earlier keeps the upper half of this line inside the sprite.
        If Not MySP.IsActive(MyStage) Then
            Myp.Width = 6
            Myp.DashStyle = Drawing.Drawing2D.DashStyle.Dash
            g.DrawLine(Myp, sx, sy, lx, sy)
            'Draw dashed line
        End If

        Dim MyPath As New Drawing2D.GraphicsPath
        'Draw the floor dash array
        If MySP.IsActive(MyStage) Then
            Myp.Width = 1
            Myp.Color = Color.Black
            MySB.Color = Color.LightGray
            ' Triangle markers start 20 pixels in and repeat every 20 pixels while i is no more
            ' than lx - 10. For example, lx 100 gives markers at 20, 40, 60 and 80.
            i = sx + 20
            Dim Dir As Integer = 1
            While Not i > lx - 10
                ' Dir alternates between -1 and 1, starting at -1, so the triangles point up and
                ' down in turn. The base row moves with Dir, between sy + 3 and sy + 5.
                Dir = Dir / -1
                y1 = sy + 4 + 1 * Dir
                MyPath.AddLine(i, y1, i + 4, y1)
                MyPath.AddLine(i + 4, y1, i - 2, y1 + 3 * Dir)
                MyPath.AddLine(i - 2, y1 + 3 * Dir, i, y1)
                g.FillPath(MySB, MyPath)
                g.DrawPath(Myp, MyPath)
                ' The path is cleared after each marker. Otherwise the next FillPath and DrawPath
                ' would repaint every earlier triangle as well.
                MyPath.Reset()
                i += 20
            End While
        End If

        'Draw the custom unbraced flanges
        If MySP.UseCustomUnbraced Then
            Myp.Color = Color.Green
            Myp.Width = 2
            Dim SA As Integer
            Dim SB As Single
            Dim SC As Single
            Dim SD As Single
            Dim sdd As Double

            ' The tick spacing is LuV*ScaleX pixels, with LuV no less than 1. When lx is not
            ' greater than sx, sdd is negative, and the Max in the For step turns it into a
            ' 1-pixel step. For example, LuV 2 and ScaleX 15 on lx 100 give ticks at 0, 30, 60 and
            ' 90.
            If lx > sx Then
                sdd = Math.Max(MySP.LuV, 1) * ScaleX
            Else
                sdd = -MySP.LuV * ScaleX
            End If
            ' Each tick is two 4-pixel segments, one above and one below sy, with a 4-pixel gap
            ' where the slab edge runs.
            SA = sy - 6
            SB = sy - 2
            SC = sy + 2
            SD = sy + 6
            'Use the direction defined by the drawing
            For i = sx To lx Step CInt(Math.Max(sdd, 1))
                g.DrawLine(Myp, i, SA, i, SB)
                g.DrawLine(Myp, i, SC, i, SD)
            Next
        End If

        ' The label shows Prestress/S rounded to one decimal with force and length units, for
        ' example 100 / 3 gives "p 33.3". It is centred by assuming about 5 pixels per character
        ' and placed 12 pixels above the slab's mid-depth.
        If MySP.IsPrestressed(MyStage) And MySP.IsActive(MyStage) Then
            Dim MyS As String = "p " & Math.Round(MySP.Prestress(MyStage) / MySP.S, 1) & " " & MyI.UnitF & "/" & MyI.UnitL
            Dim TextX As Single = CSng(((sx + lx) / 2) - (MyS.Length * 5))
            Dim TextY As Single = CSng(((sy + (sy + Slaby)) / 2) - 12)
            MySB.Color = Color.Black
            g.DrawString(MyS, MyFont, MySB, TextX, TextY)
        End If

        Myp.Width = 2
        Myp.Color = Color.DimGray


        ' Only the pen, brush and path created in this method are disposed; g and MyFont belong to
        ' the caller.
        Myp.Dispose()
        MySB.Dispose()
        MyPath.Dispose()

        Generate_DetectionPathDrawCoordinates(DP, MyG, StartPixelX, StartPixelY)
    End Sub

    ''' <summary>
    ''' Draws an inclined strut of length Lfree at MySP.Angle degrees. The raw pixel offsets are w =
    ''' -Lfree*cos*ScaleX and h = Lfree*sin*ScaleY; for example, Lfree 2 at 45 degrees with both
    ''' scales 50 gives w -71 and h 71.
    ''' </summary>
    Public Sub DrawRaker_SPRITE(ByRef g As System.Drawing.Graphics, _
                           ByRef MySP As Support, _
                           MyST As Strut, _
                           MyStage As Integer, _
                           ByRef MyG As GraphSetting, ByRef MyI As ProjectInformation, ByRef DP As DetectionPath, ByRef StartPixelX As Int32, ByRef StartPixelY As Int32)

        Dim EndX As Int32
        Dim EndY As Int32
        Dim sx As Integer
        Dim sy As Integer
        Dim ex As Int32
        Dim EY As Int32
        Dim lx, ly, w, h As Integer
        Dim size, i As Integer
        Dim BHalf As Int32 'Half width of beam
        Dim Myp As New Pen(Color.DimGray)
        Dim DY, DX As Single

        Dim MySB As New SolidBrush(Color.LightGray)

        Dim ScaleX As Double = MyG.ScaleX
        Dim ScaleY As Double = MyG.ScaleY

        DP.ActualX = MySP.X
        DP.ActualY = MySP.Z
        sx = 0
        sy = 0
        w = CInt(-(MySP.Lfree * Math.Cos((MySP.Angle * Math.PI) / 180)) * ScaleX)
        h = CInt((MySP.Lfree * Math.Sin((MySP.Angle * Math.PI) / 180)) * ScaleY)

        Dim angle As Double = ((MySP.Angle * Math.PI) / 180)

        Dim MyPath As New Drawing2D.GraphicsPath

        ' size is the member's drawn thickness in pixels. It is at least 8 when active, using bf
        ' for flat sections and D for all others, and a fixed 6 when inactive.
        If MySP.IsActive(MyStage) Then
            size = 8
            If MyST.IsPipe Then
                size = CInt(Math.Max(size, (MyST.D * ScaleY * MyI.ConvDX)))
            ElseIf MyST.IsFlat Then
                size = CInt(Math.Max(size, (MyST.bf * ScaleY * MyI.ConvDX)))
            Else
                size = CInt(Math.Max(size, (MyST.D * ScaleY * MyI.ConvDX)))
            End If
        Else
            size = 6
        End If
        BHalf = CInt(Math.Max(2, 0.5 * size))

        EndX += BHalf
        EndY = EY + BHalf

        'Determine if the angle is such that we should reverse the line
        If sx > w Then
            sx = sx + (Math.Abs(w) + size)
            w = w + (Math.Abs(w) + size)
            DP.Handle.X = sx
        Else
            sx = sx + size
            w = w + size
            DP.Handle.X = sx
        End If
        lx = sx
        ' Both ends move down by size, and by a further 12 pixels when prestressed, to leave room
        ' for the label.
        h = h + size
        sy = sy + size
        If MySP.IsPrestressed(MyStage) Then
            sy = sy + 12
            h = h + 12
        End If
        ' h ends up below sy only when the sine term is negative, meaning the strut rises to the
        ' far end. In that case both ends move down by |h| + size, so all y values stay positive.
        If h < sy Then
            sy = sy + (Math.Abs(h) + size)
            h = h + (Math.Abs(h) + size)
            EndY = h
            DP.Handle.Y = sy
        Else
            DP.Handle.Y = sy
        End If

        DP.X = New Integer(3) {}
        DP.Y = New Integer(3) {}

        ' An inactive strut is drawn only by the dashed dim gray centre line further down, with
        ' width BHalf. An active strut uses a solid black 1-pixel outline.
        Myp.Width = BHalf
        Myp.Color = Color.DimGray
        Myp.DashStyle = Drawing.Drawing2D.DashStyle.Dash

        If MySP.IsActive(MyStage) Then
            Myp.DashStyle = Drawing.Drawing2D.DashStyle.Solid
            Myp.Color = Color.LightGray
            Myp.Width = 1
            Myp.Color = Color.Black
        End If

        Dim DYI As Integer
        Dim DXI As Int32
        ' The default outline offsets the centre line by BHalf up and down only, giving a
        ' parallelogram of vertical thickness 2*BHalf. This suits shallow angles.
        lx = sx
        ex = w
        EndX = w
        DX = lx

        ly = sy - BHalf
        EY = h - BHalf
        EndY = h + BHalf
        DY = sy + BHalf


        DYI = 1
        DXI = 0

        ' For steep struts, the corners are instead offset by BHalf*(sin, cos), which is
        ' perpendicular to the centre line when ScaleX equals ScaleY. At 90 degrees this gives x
        ' offsets of ±BHalf and no y offset. The padding becomes DXI 2 and DYI 0.
        If MySP.Angle >= 60 And MySP.Angle <= 120 Then
            EndX = CInt(w + (BHalf * Math.Sin(angle)))
            lx = CInt(sx - (BHalf * Math.Sin(angle)))
            DX = CSng(sx + (BHalf * Math.Sin(angle)))
            ex = CInt(w - (BHalf * Math.Sin(angle)))

            EndY = CInt(h + (BHalf * Math.Cos(angle)))
            ly = CInt(sy - (BHalf * Math.Cos(angle)))
            DY = CSng(sy + (BHalf * Math.Cos(angle)))
            EY = CInt(h - (BHalf * Math.Cos(angle)))
            DXI = CInt(2 * Math.Sin(angle))
            DYI = CInt(2 * Math.Cos(angle))
        End If

        ' The quadrilateral's corners run upper-start, upper-end, lower-end, lower-start, so the
        ' path closes back to its first corner.
        If MySP.IsActive(MyStage) Then
            'Draw beam as post
            MyPath.AddLine(lx, ly, ex, EY)
            MyPath.AddLine(ex, EY, EndX, EndY)
            MyPath.AddLine(EndX, EndY, DX, DY)
            MyPath.AddLine(DX, DY, lx, ly)
            g.FillPath(MySB, MyPath)
            g.DrawPath(Myp, MyPath)
        End If
        ' The centre line is drawn in every case; for an inactive strut it is the only visible
        ' part.
        g.DrawLine(Myp, sx, sy, w, h)
        ' The detection outline copies the drawn corners, widened by DXI and DYI. With the default
        ' padding this is 1 pixel above and below.
        DP.X(0) = lx + DXI
        DP.X(1) = ex - DXI
        DP.X(2) = EndX - DXI
        DP.X(3) = CInt(DX + DXI)
        DP.Y(0) = ly - DYI
        DP.Y(1) = EY - DYI
        DP.Y(2) = EndY + DYI
        DP.Y(3) = CInt(DY + DYI)

        ' The label is placed 6 pixels above the midpoint of the upper edge, rounded to two
        ' decimals and written without a space before the unit. The font is created and disposed
        ' here.
        If MySP.IsPrestressed(MyStage) And MySP.IsActive(MyStage) Then
            Dim MyF As New Font("Arial", CInt(12), FontStyle.Bold)
            Dim MyS As String = "p " & Math.Round(MySP.Prestress(MyStage) / MySP.S, 2) & MyI.UnitF & "/" & MyI.UnitL
            MySB.Color = Color.Black
            DX = CSng(((lx + ex) / 2) - (MyS.Length * 5))
            DY = CSng(((ly + EY) / 2) - 6)
            g.DrawString(MyS, MyF, MySB, DX, DY)
            MyF.Dispose()
        End If
        Generate_DetectionPathDrawCoordinates(DP, MyG, StartPixelX, StartPixelY)
    End Sub
    ''' <summary>
    ''' Draws two 9 x 4 pixel blocks either side of an 8-pixel circle. DimensionX = 9 + 2 + 4 = 15
    ''' and DimensionY = 8, so the handle sits at the circle's centre (15, 8).
    ''' </summary>
    Public Sub DrawFixedSupport_SPRITE(ByRef g As Graphics, _
                                   ByRef MySP As Support, _
                                    MyStage As Integer, _
                                   ByRef MyG As GraphSetting, ByRef MyI As ProjectInformation, ByRef DP As DetectionPath, ByRef StartPixelX As Int32, ByRef StartPixelY As Int32)
        Dim LengthX As Integer = 8
        Dim Widthx As Integer = 18
        Dim Widthy As Integer = 4
        Dim DimensionX As Integer
        Dim DimensionY As Integer
        Dim X1, X2, Y1, Y2, X3, Y3 As Integer
        Dim Myp As New Pen(Color.DimGray)
        Dim MySB As New SolidBrush(Color.Red)
        Dim ScaleX As Double = MyG.ScaleX
        Dim ScaleY As Double = MyG.ScaleY
        DP.ActualX = MySP.X
        DP.ActualY = MySP.Z
        Myp.Width = 1
        DimensionX = CInt((Widthx / 2) + 2 + (LengthX / 2))
        DimensionY = LengthX
        X1 = CInt((Widthx / 2) + 2 + (LengthX / 2))
        Y1 = CInt((Widthy / 2) + 2)
        DP.Handle.X = DimensionX
        DP.Handle.Y = DimensionY
        Myp.Color = Color.DarkBlue
        If Not MySP.IsActive(MyStage) Then
            Myp.Color = Color.DimGray
            MySB.Color = Color.DimGray
        End If
        ' The left block starts at X2 = 15 - 9 - 4 - 1 = 1 and Y2 = 8 - 2 = 6 and spans x 1 to 10.
        ' The right block, computed next, starts at 20 and spans 20 to 29, so XX2 is 30.
        X2 = DimensionX - (Widthx / 2) - (LengthX / 2) - 1
        Y2 = DimensionY - (Widthy / 2)
        X3 = CInt(Widthx / 2)
        Y3 = Widthy
        Dim XX As Integer = X2

        g.FillRectangle(MySB, X2, Y2, X3, Y3)
        g.DrawRectangle(Myp, X2, Y2, X3, Y3)
        X2 = DimensionX + (LengthX / 2) + 1
        Y2 = DimensionY - (Widthy / 2)
        Dim XX2 As Integer = X2 + (Widthx / 2) + 1
        g.FillRectangle(MySB, X2, Y2, X3, Y3)
        g.DrawRectangle(Myp, X2, Y2, X3, Y3)
        'Try to calculate all positions of support connection
        DP.X = New Integer(9) {}
        DP.Y = New Integer(9) {}
        ' These values place the circle's bounding box at (11, 4), so the 8-pixel circle spans x
        ' 11 to 19 and is centred on the handle.
        X1 = CInt(DimensionX - (LengthX / 2))
        Y1 = CInt(DimensionY - (LengthX / 2))

        'Setup the detection path data 
        'POS 3 TO POS 6 ARE USED TO DRAW THE GROUND LINES
        DP.X(0) = XX
        ' With the fixed sizes, X runs 1, 10, 15, 19, 30, 30, 19, 15, 10, 1 and Y runs 4, 4, 2, 4,
        ' 4, 12, 12, 14, 12, 12. The outline therefore bulges to y 2 above the circle and to y 14
        ' below it.
        DP.X(1) = CInt(XX + (Widthx / 2))
        DP.X(2) = DimensionX
        DP.X(3) = CInt(DimensionX + (LengthX / 2))
        DP.X(4) = XX2
        DP.X(5) = DP.X(4)
        DP.X(6) = DP.X(3)
        DP.X(7) = DP.X(2)
        DP.X(8) = DP.X(1)
        DP.X(9) = DP.X(0)

        DP.Y(0) = Y2 - 2
        DP.Y(1) = DP.Y(0)
        DP.Y(2) = CInt(DimensionY - 0.5 * LengthX - 2) 'used to draw the beam of the portal
        DP.Y(3) = DP.Y(0)
        DP.Y(4) = DP.Y(0)
        DP.Y(5) = DP.Y(0) + Widthy + 4 'Used to draw the ground line
        DP.Y(6) = DP.Y(5)
        DP.Y(7) = DP.Y(2) + LengthX + 4 ' Used to draw the portal of the wall
        DP.Y(8) = DP.Y(5)
        DP.Y(9) = DP.Y(5)
        'Draw the FIXITY as a hollow circle in the center
        MySB.Color = Color.White
        'checked for active
        If Not MySP.IsActive(MyStage) Then
            ' The gray check is repeated because the brush was just reset to white for the hollow
            ' circle.
            Myp.Color = Color.DimGray
            MySB.Color = Color.DimGray
        End If
        g.FillEllipse(MySB, X1, Y1, LengthX, LengthX)
        g.DrawEllipse(Myp, X1, Y1, LengthX, LengthX)
        Generate_DetectionPathDrawCoordinates(DP, MyG, StartPixelX, StartPixelY)
    End Sub
    ''' <summary>
    ''' Draws a six-segment zigzag spring rotated about its first point, with a circle at that
    ''' pivot. With the fixed sizes the pivot and handle are at (21, 14).
    ''' </summary>
    Public Sub DrawSpringSupport_SPRITE(ByRef g As Graphics, _
                                   ByRef MySP As Support, _
                                    MyStage As Integer, _
                                   ByRef MyG As GraphSetting, ByRef MyI As ProjectInformation, ByRef DP As DetectionPath, ByRef StartPixelX As Int32, ByRef StartPixelY As Int32)
        Dim LengthX As Integer = 8
        Dim Widthx As Integer = 18
        Dim Widthy As Integer = 4
        Dim X1, X2, Y1, Y2, All As Integer
        Dim Myp As New Pen(Color.DimGray)
        Dim MySB As New SolidBrush(Color.Red)
        Dim ScaleX As Double = MyG.ScaleX
        Dim ScaleY As Double = MyG.ScaleY
        Dim I As Integer

        DP.ActualX = MySP.X
        DP.ActualY = MySP.Z
        Myp.Width = 1
        X1 = CInt((Widthx / 2.0) + (LengthX / 2.0) + LengthX)
        Y1 = CInt((Widthy / 2.0) + (LengthX / 2.0) + LengthX)
        DP.Handle.X = X1
        DP.Handle.Y = Y1
        Myp.Color = Color.DarkBlue
        If Not MySP.IsActive(MyStage) Then
            Myp.Color = Color.DimGray
            MySB.Color = Color.DimGray
            Myp.DashStyle = Drawing.Drawing2D.DashStyle.Dash
        End If

        'Draw the spring basic outline
        Dim Y(6), X(6) As Double
        ' Before rotation, the points step 4 pixels right each time, and y swings by 8 between 10
        ' and 18: (21,14), (25,18), (29,10), (33,18), (37,10), (41,18), (41,10).
        X(0) = X1 : Y(0) = Y1
        X(1) = X(0) + Widthy : Y(1) = Y(0) + Widthy
        I = 2 : X(I) = X(I - 1) + Widthy : Y(I) = Y(I - 1) - (2 * Widthy)
        I = 3 : X(I) = X(I - 1) + Widthy : Y(I) = Y(I - 1) + (2 * Widthy)
        I = 4 : X(I) = X(I - 1) + Widthy : Y(I) = Y(I - 1) - (2 * Widthy)
        I = 5 : X(I) = X(I - 1) + Widthy : Y(I) = Y(I - 1) + (2 * Widthy)
        I = 6 : X(I) = X(I - 1) : Y(I) = Y(I - 1) - (2 * Widthy)
        ' The rotation angle is pi minus the support angle, so an Angle of 180 leaves the points
        ' unrotated and skips the call. The arrays are passed with X(0), Y(0) as the pivot.
        Dim RotationAngle As Double = Math.PI - (((MySP.Angle * Math.PI) / 180))
        If RotationAngle <> 0 Then Rotate_CoordinatesMult(X, Y, X(0), Y(0), RotationAngle)

        Dim Px1, Px2, Py1, Py2 As Integer
        Dim MyPath As New System.Drawing.Drawing2D.GraphicsPath
        'Draw the spring path from the rotated coordinates
        For I = 0 To 5
            Px1 = CInt(X(I))
            Px2 = CInt(X(I + 1))
            Py1 = CInt(Y(I))
            Py2 = CInt(Y(I + 1))
            MyPath.AddLine(Px1, Py1, Px2, Py2)
        Next
        g.DrawPath(Myp, MyPath)
        'Update detection path
        DP.X = New Integer(3) {}
        DP.Y = New Integer(3) {}

        ' Corners 0 and 3 sit Widthy either side of the pivot and LengthX/2 back along the spring,
        ' while corners 1 and 2 are the last two zigzag points. At a rotation of 0 this gives the
        ' rectangle (17,10), (41,10), (41,18), (17,18).
        DP.X(0) = CInt(X1 + (Widthy * Math.Sin(RotationAngle)) - ((LengthX / 2) * Math.Cos(RotationAngle)))
        DP.Y(0) = CInt(Y1 - (Widthy * Math.Cos(RotationAngle)) - ((LengthX / 2) * Math.Sin(RotationAngle)))

        DP.X(1) = CInt(X(6))
        DP.Y(1) = CInt(Y(6))

        DP.X(2) = CInt(X(5))
        DP.Y(2) = CInt(Y(5))

        DP.X(3) = CInt(X1 - (Widthy * Math.Sin(RotationAngle)) - ((LengthX / 2) * Math.Cos(RotationAngle)))
        DP.Y(3) = CInt(Y1 + (Widthy * Math.Cos(RotationAngle)) - ((LengthX / 2) * Math.Sin(RotationAngle)))

        'Draw the FIXITY as a hollow circle in the center
        'Draw from center
        X1 = CInt(X1 - (LengthX / 2))
        Y1 = CInt(Y1 - (LengthX / 2))
        MySB.Color = Color.White
        ' The dash style is reset so the pivot circle always has a solid outline, even for an
        ' inactive spring.
        Myp.DashStyle = Drawing.Drawing2D.DashStyle.Solid
        If Not MySP.IsActive(MyStage) Then
            Myp.Color = Color.DimGray
            MySB.Color = Color.DimGray
        End If
        g.FillEllipse(MySB, X1, Y1, LengthX, LengthX)
        g.DrawEllipse(Myp, X1, Y1, LengthX, LengthX)
        'Check if its prestressed and show if
        If MySP.IsPrestressed(MyStage) Then
            Dim MyF As New Font("Arial", CInt(12), FontStyle.Bold)
            Dim MyS As String = "p " & Math.Round(MySP.Prestress(MyStage) / MySP.S, 2) & MyI.UnitF & "/" & MyI.UnitL
            MySB.Color = Color.Black
            g.DrawString(MyS, MyF, MySB, X2, Y2)
            MyF.Dispose()
        End If

        Generate_DetectionPathDrawCoordinates(DP, MyG, StartPixelX, StartPixelY)
    End Sub
    ''' <summary>
    ''' Draws a two-ended linear load only when the surcharge is neither a surface nor on a wall.
    ''' End positions are taken relative to X(0) and Z(0) and scaled into pixels from (MyX, MyY).
    ''' </summary>
    Public Sub DrawSurcharge_AtXYpixels(ByRef g As Graphics, _
                                  MySU As Surcharge, _
                                  MyStage As Integer, _
                                  ByRef MyG As GraphSetting, ByRef MyI As ProjectInformation, SCLLoad As Double, ByRef MyX As Integer, ByRef MyY As Integer, ByRef MyFont As Font)

        Dim SURCHARGEVALUE As Double
        Dim DimensionX As Integer
        Dim ArrowLength As Integer = 8
        Dim ArrowPixels As Double
        ArrowPixels = SCLLoad
        Dim SpacingPixels As Integer = 8
        Dim X1 As Integer = 0
        Dim X2 As Integer = 0
        Dim Y1 As Integer = 0
        Dim Y2 As Integer = 0

        Dim SlopePreviousX, SlopePreviousY, SlopeCurrentX, SlopeCurrentY As Integer
        Dim Myp As New Pen(Color.DimGray)
        Dim MySB As New SolidBrush(Color.Red)
        Dim ScaleX As Double = MyG.ScaleX
        Dim ScaleY As Double = MyG.ScaleY
        Dim I As Integer = 0
        Myp.Width = 1
        X2 = 0
        Y2 = 0
        Myp.Color = Color.Red
        ' This colour is replaced below by the active or inactive pen settings inside the drawing
        ' branch.
        If Not MySU.IsActive(MyStage) Then
            Myp.Color = Color.DimGray
            MySB.Color = Color.DimGray
        End If

        If Not MySU.IsSurface And Not MySU.IsOnWall Then
            Dim Theta As Double
            Dim LoadAngle, LoadApplied As Double

            Dim PosX(1), PosY(1), Wx(1), Wz(1) As Double
            PosX(0) = 0
            PosY(0) = 0
            Wx(0) = MySU.qX(0, MyStage)
            Wz(0) = MySU.qZ(0, MyStage)
            PosX(1) = MySU.X(1) - MySU.X(0)
            PosY(1) = MySU.Z(1, MyStage) - MySU.Z(0, MyStage)
            Wz(1) = MySU.qZ(1, MyStage)
            Wx(1) = MySU.qX(1, MyStage)

            'Startpoints
            SlopePreviousX = CInt(MyX + (PosX(0) * ScaleX))
            SlopePreviousY = CInt(MyY + (PosY(0) * ScaleY))

            'set the previous
            SlopeCurrentX = SlopePreviousX
            SlopeCurrentY = SlopePreviousY

            'End points
            If MySU.IsActive(MyStage) Then
                Myp.Color = Color.Red
                Myp.Width = 2
                Myp.DashStyle = Drawing.Drawing2D.DashStyle.Solid
            Else
                Myp.Color = Color.DimGray
                Myp.Width = 1
                Myp.DashStyle = Drawing.Drawing2D.DashStyle.Dash
            End If

            For I = 0 To 1
                X1 = CInt(MyX + (PosX(I) * ScaleX))
                Y1 = CInt(MyY + (PosY(I) * ScaleY))
                ' Each arrow's tail is offset from its point by the load components times
                ' ArrowPixels, so a positive qZ places the tail above the point on screen.
                X2 = CInt(X1 - (Wx(I) * ArrowPixels))
                Y2 = CInt(Y1 - (Wz(I) * ArrowPixels))
                'ARROWS
                Theta = Math.Atan(Wx(I) / Wz(I))
                LoadApplied = Math.Round(System.Math.Pow(System.Math.Pow(Wx(I), 2) + System.Math.Pow(Wz(I), 2), 0.5), 3)
                MODgraphs.DrawLeader(g, X1, Y1, LoadApplied * ArrowPixels, (0.5 * Math.PI) - Theta, CInt(SpacingPixels), 0, CStr(LoadApplied), Myp, MyFont)

                'Previous leader line
                g.DrawLine(Myp, X2, Y2, SlopePreviousX, SlopePreviousY)
                g.DrawLine(Myp, X1, Y1, SlopeCurrentX, SlopeCurrentY)

                'Set The Current As The Previous
                SlopePreviousX = X2
                SlopePreviousY = Y2
                'Set the current
                SlopeCurrentX = X1
                SlopeCurrentY = Y1
            Next

        End If

    End Sub

    ''' <summary>
    ''' Surface surcharges go to one routine, which also receives the module font MyFontMedium, and
    ''' all others go to a second. Any exception is caught and ignored, so a failed surcharge simply
    ''' goes undrawn.
    ''' </summary>
    Public Sub DrawSurcharge_Sprite(ByRef g As Graphics, _
                                   MySU As Surcharge, _
                                    ByRef ST() As Stage, _
                                   MyStage As Integer, _
                                   ByRef MyG As GraphSetting, ByRef MyI As ProjectInformation, SCLload As Double, ByRef StartPixelX As Int32, ByRef StartPixelY As Int32, ByRef DP As DetectionPath)
        Try
            If MySU.IsSurface Then
                DrawSurfaceSurcharge_Sprite(g, MySU, ST, MyStage, MyG, MyI, SCLload, StartPixelX, StartPixelY, DP, MyFontMedium)
            Else
                DrawSurchargeGeneral_Sprite(g, MySU, ST, MyStage, MyG, MyI, SCLload, StartPixelX, StartPixelY, DP)
            End If
        Catch ex As Exception

        End Try
    End Sub

End Module
