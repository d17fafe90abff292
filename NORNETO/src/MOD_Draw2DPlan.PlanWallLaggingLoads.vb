' Draws top-down plan graphics of a retaining wall onto a GDI+ Graphics surface: single wall
' elements chosen by wall type, timber and concrete lagging panels, custom rectangular sections,
' circular rebar layouts, and bands for strip surcharges and line loads. Most routines build
' corner points in model units, rotate them by an angle in degrees or radians, map them to integer
' pixels from an origin and a scale, then fill and outline a GraphicsPath. DrawPlan_WallSingle
' dispatches by wall type to the section routines, and it is the caller of Draw_CIRCOLreinf for
' reinforced circular holes. Drawing objects are released through DisposeDrawObjects.
Imports System.Runtime.InteropServices
Imports NORNETO.MODgraphs
Imports NORNETO.MODprojectInfo
Imports NORNETO.ModMain
Imports NORNETO.MOD_Concrete
Imports NORNETO.Mod_Math
Imports NORNETO.MOD_Materials
Imports NORNETO.MOD_SheetPiles
Imports NORNETO.MOD_Slabs
Imports NORNETO.MOD_SteelBeams
Imports System.Drawing.Drawing2D
Imports NORNETO.MOD_Section
Imports NORNETO.MOD_DesignSections

Partial Module MOD_Draw2DPlan

#Region "Draw to form Sub 2D PLAN"
#Region "Wall 1d section"
    ''' <summary>
    ''' Draws one wall element centred on pixel (x1, y1), choosing the shape by MyW.WallType 0 to 6;
    ''' a type outside that range draws nothing. SCLP scales the element's own lengths (hole
    ''' diameter, spacing) to pixels, while SCL is handed to the beam, sheet pile, slab and rebar
    ''' routines. FcolorIn is used only for the sheet pile.
    ''' </summary>
    Public Sub DrawPlan_WallSingle(ByRef g As Graphics, ByRef MyW As Wall, ByRef THETA As Double, ByRef x1 As Integer, ByRef y1 As Integer, _
                                    ByRef UpperSection As Boolean, ByRef SCL As Double, ByRef SCLP As Double, ByRef FcolorIn As Color)
        Dim Fcolor As Color = Color.LightGray
        Dim Psoil As New SolidBrush(Fcolor)
        Dim B As New Pen(Color.Black)
        Dim a As Integer 'circle diam
        Dim x1c As Integer 'circle coord
        Dim y1c As Integer 'circle coord

        ' W converts beam depth and rebar sizes into the wall's length unit; 0.5/6.0 equals 1/12,
        ' so by default a beam depth of 24 becomes 2. For UnitSystem 2 and above the project
        ' factor ConvDX is used instead.
        Dim W As Double = 0.5 / 6.0  'length conversion (1.0 inch by default)
        If GeneralInfo.UnitSystem >= 2 Then W = GeneralInfo.ConvDX

        Select Case MyW.WallType
            Case 0
                'strauss pile wall
                If Not MyW.UseReinforcement Then
                    ' Both sides are rounded to two decimals so floating noise does not decide the
                    ' case; with MyW.W = 2.0 and a 24 beam depth at 1/12, 2.00 is not greater than
                    ' 2.00, so no soil circle is drawn and only the beam shows.
                    If Math.Round(MyW.W, 2) > Math.Round(MyW.Beam.D * W, 2) Then
                        ' The circle's bounding box starts half a diameter up and left of the
                        ' centre; the Double products are rounded to Integer on assignment.
                        x1c = x1 - MyW.W * 0.5 * SCLP
                        y1c = y1 - MyW.W * 0.5 * SCLP
                        a = MyW.W * SCLP
                        g.FillEllipse(Psoil, x1c, y1c, a, a)
                        g.DrawEllipse(B, x1c, y1c, a, a)
                    End If
                    ' Concrete-filled holes get a LightGray beam fill so the infill reads as
                    ' concrete; otherwise the beam is filled Khaki.
                    If Not MyW.FillWConcrete Then
                        'draw pile section
                        Draw_SteelBeamSection(MyW.Beam, THETA, g, SCL, x1, y1, Color.Black, Color.Khaki, MyW.UseDoubleChannel, MyW.ChannelOffset, False, Color.Black)
                    Else
                        Draw_SteelBeamSection(MyW.Beam, THETA, g, SCL, x1, y1, Color.Black, Color.LightGray, MyW.UseDoubleChannel, MyW.ChannelOffset, False, Color.Black)
                    End If
                End If
                ' Reinforced holes in this case always get the full circle, then the circular
                ' rebar layout unless plain concrete is chosen; any exception from the rebar
                ' drawing is swallowed so the circle still shows.
                If MyW.UseReinforcement Then
                    x1c = x1 - MyW.W * 0.5 * SCLP
                    y1c = y1 - MyW.W * 0.5 * SCLP
                    a = MyW.W * SCLP
                    g.FillEllipse(Psoil, x1c, y1c, a, a)
                    g.DrawEllipse(B, x1c, y1c, a, a)
                    Try
                        If Not MyW.UsePlainConcrete Then
                            Draw_CIRCOLreinf(g, x1, y1, MyW.Diaphragm(0), W, SCLP, SCL)
                        End If
                    Catch ex As Exception
                    End Try
                End If
            Case 1
                'sheetpile
                Draw_SheetPileSection(g, MyW.Sheet, SCL, x1, y1, UpperSection, Color.DarkGray, FcolorIn, THETA)
            Case 2
                'dw pipe
                x1c = x1 - MyW.W * 0.5 * SCLP
                y1c = y1 - MyW.W * 0.5 * SCLP
                a = MyW.W * SCLP
                g.FillEllipse(Psoil, x1c, y1c, a, a)
                g.DrawEllipse(B, x1c, y1c, a, a)


                'draw upper section
                If UpperSection Then

                    If Not MyW.UseReinforcement Then
                        'draw pile section
                        Draw_SteelBeamSection(MyW.Beam, THETA, g, SCL, x1, y1, Color.Black, Color.LightGray, MyW.UseDoubleChannel, MyW.ChannelOffset, False, Color.Black)
                    Else
                        Try
                            If Not MyW.UsePlainConcrete Then
                                Draw_CIRCOLreinf(g, x1, y1, MyW.Diaphragm(0), W, SCLP, SCL)
                            End If

                        Catch ex As Exception
                        End Try
                    End If
                End If
            Case 3
                'counterfort
                a = MyW.W * SCLP
                x1c = x1 - MyW.W * 0.5 * SCLP
                y1c = y1 - MyW.W * 0.5 * SCLP
                a = MyW.W * SCLP
                g.FillEllipse(Psoil, x1c, y1c, a, a)
                g.DrawEllipse(B, x1c, y1c, a, a)

                If Not MyW.UseReinforcement Then
                    'draw pile section
                    Draw_SteelBeamSection(MyW.Beam, THETA, g, SCL, x1, y1, Color.Black, Color.LightGray, MyW.UseDoubleChannel, MyW.ChannelOffset, False, Color.Black)
                Else
                    Try
                        If Not MyW.UsePlainConcrete Then
                            Draw_CIRCOLreinf(g, x1, y1, MyW.Diaphragm(0), W, SCLP, SCL)
                        End If

                    Catch ex As Exception
                    End Try
                End If
            Case 4
                'slab
                Draw_SlabSection(g, MyW.Diaphragm(0), -THETA, x1, y1, SCL, Fcolor)
            Case 5
                'pb lattice
                Dim i As Integer
                Dim X() As Double
                Dim Y() As Double
                Dim xi(3) As Integer
                Dim yi(3) As Integer
                Dim MyThick As Double 'thickness
                Dim MyL As Double 'spacing
                Dim MyGphPath As New GraphicsPath
                Dim THETAr As Double 'radiand

                ReDim X(3)
                ReDim Y(3)
                ReDim xi(3)
                ReDim yi(3)
                ' Lattice panel: a rectangle MyW.W wide across x and MyW.S deep in y, built in
                ' model units around the pile centre.
                X(0) = -MyW.W * 0.5
                X(1) = MyW.W * 0.5
                X(2) = X(1)
                X(3) = X(0)
                Y(0) = -MyW.S * 0.5
                Y(1) = Y(0)
                Y(2) = MyW.S * 0.5
                Y(3) = Y(2)

                ' Shifting every Y by -S/2 moves the rectangle to span -S to 0, so it lies wholly
                ' on one side of the pile centre; with S = 2, Y runs from -2 to 0.
                For i = 0 To 3
                    Y(i) += -MyW.S * 0.5
                Next

                'coordinates
                If THETA <> 0 Then
                    ' Degrees to radians; rotation is about the origin, which is the pile centre
                    ' before translation to pixels.
                    THETAr = THETA * Math.PI / 180
                    Rotate_CoordinatesMult(X, Y, 0, 0, THETAr)
                End If

                ' Screen Y grows downward, hence y1 minus Y while X is added to x1.
                xi(0) = x1 + X(0) * SCLP
                yi(0) = y1 - Y(0) * SCLP
                For i = 1 To 3
                    xi(i) = x1 + X(i) * SCLP
                    yi(i) = y1 - Y(i) * SCLP
                    ' Only three edges are added; FillPath closes the figure itself, and this
                    ' panel is filled without an outline.
                    MyGphPath.AddLine(xi(i - 1), yi(i - 1), xi(i), yi(i))
                Next
                'draw path
                g.FillPath(Psoil, MyGphPath)
                MyGphPath.Dispose()

                'draw beam section
                Draw_SteelBeamSection(MyW.Beam, THETA, g, SCL, x1, y1, Color.Black, Color.Empty, MyW.UseDoubleChannel, MyW.ChannelOffset, False, Color.Black)

            Case 6
                ' Custom sections receive SCLP, not SCL, as their scale and a fixed LightCoral
                ' fill.
                Draw_CustomSection(g, MyW, THETA, x1, y1, SCLP, Color.LightCoral)
        End Select
        ' Only the brush and pen are released here; the lattice case disposes its own path.
        DisposeDrawObjects(Psoil, B)

    End Sub
#End Region

#Region "Timber Lagging"
    ''' <summary>
    ''' Draws one timber lagging board as a hatched rectangle: face at x = Xc1, thickness T toward
    ''' smaller x, length L centred on Yc1. Model units become pixels through the window origin
    ''' (MyXo, MyYo), the GraphSetting's Xmin and Ymax, and SCLP.
    ''' </summary>
    Public Sub DrawPlan_TimberLagging(ByRef g As Graphics, ByRef MyG As GraphSetting, ByRef T As Double, ByRef Xc1 As Double, ByRef Yc1 As Double, _
                                ByRef L As Double, ByRef THETA As Double, ByRef MyXo As Integer, ByRef MyYo As Integer, ByRef Fcolor As Color, ByRef SCLP As Double)


        Dim fBrush As New System.Drawing.Drawing2D.HatchBrush _
                (System.Drawing.Drawing2D.HatchStyle.BackwardDiagonal, Fcolor, Color.Orange)

        Dim MyPen As New Pen(Color.Black)
        Dim MyGphPath As New GraphicsPath
        Dim THETAr As Double
        Dim xi(3) As Integer
        Dim yi(3) As Integer
        Dim i As Integer
        Dim X(3) As Double
        Dim Y(3) As Double
        Dim xc As Double
        Dim Yc As Double
        ' Corners run face-bottom, face-top, back-top, back-bottom; Xc1 = 10, T = 0.5, L = 6, Yc1
        ' = 0 give X 10, 10, 9.5, 9.5 and Y -3, 3, 3, -3.
        X(0) = Xc1
        X(1) = X(0)
        X(2) = Xc1 - T
        X(3) = X(2)

        Y(0) = Yc1 - L / 2
        Y(3) = Y(0)
        Y(1) = Yc1 + L / 2
        Y(2) = Y(1)

        ' The rotation centre is the board's midpoint, so turning the board keeps it centred where
        ' it was.
        xc = Xc1 - T / 2
        Yc = Yc1

        'coordinates
        If THETA <> 0 Then
            THETAr = THETA * Math.PI / 180
            Rotate_CoordinatesMult(X, Y, xc, Yc, THETAr)
        End If

        For i = 0 To 3
            ' Offsets from the window's left edge and from its top (Ymax), so larger model Y
            ' appears higher on screen.
            xi(i) = CInt(MyXo + (X(i) - MyG.Xmin) * SCLP)
            yi(i) = CInt(MyYo + (MyG.Ymax - Y(i)) * SCLP)
        Next
        'draw path
        MyGphPath.AddLine(xi(0), yi(0), xi(1), yi(1))
        MyGphPath.AddLine(xi(1), yi(1), xi(2), yi(2))
        MyGphPath.AddLine(xi(2), yi(2), xi(3), yi(3))
        MyGphPath.AddLine(xi(3), yi(3), xi(0), yi(0))

        ' Fill before outline so the black edge stays visible over the hatch.
        g.FillPath(fBrush, MyGphPath)
        g.DrawPath(MyPen, MyGphPath)
        DisposeDrawObjects(fBrush, MyPen, MyGphPath)

    End Sub
#End Region

#Region "Concrete Lagging"
    ''' <summary>
    ''' Draws a concrete lagging panel with a DottedDiamond hatch: a rectangle with the same corners
    ''' as the timber board when ArchAngle is 0, otherwise an arch outlined by 16 points.
    ''' </summary>
    Public Sub DrawPlan_ConcreteLagging(ByRef g As Graphics, ByRef MyG As GraphSetting, ByRef T As Double, ByRef Xc1 As Double, ByRef Yc1 As Double, _
                                ByRef L As Double, ByRef THETA As Double, ByRef MyXo As Integer, ByRef MyYo As Integer, ByRef Fcolor As Color, _
                                ByRef SCLP As Double, ByRef ArchAngle As Double)


        Dim fBrush As New System.Drawing.Drawing2D.HatchBrush _
                (System.Drawing.Drawing2D.HatchStyle.DottedDiamond, Fcolor, Color.LightGray)
        Dim MyPen As New Pen(Color.Black)
        Dim MyGphPath As New GraphicsPath
        Dim THETAr As Double
        Dim xi() As Integer
        Dim yi() As Integer
        Dim i As Integer
        Dim X() As Double
        Dim Y() As Double
        Dim xc As Double
        Dim Yc As Double
        If ArchAngle = 0 Then 'default straight concrete lagging
            ReDim xi(3)
            ReDim yi(3)
            ReDim X(3)
            ReDim Y(3)
            X(0) = Xc1
            X(1) = X(0)
            X(2) = Xc1 - T
            X(3) = X(2)

            Y(0) = Yc1 - L / 2
            Y(3) = Y(0)
            Y(1) = Yc1 + L / 2
            Y(2) = Y(1)

            xc = Xc1 - T / 2
            Yc = Yc1

            'coordinates
            If THETA <> 0 Then
                THETAr = THETA * Math.PI / 180
                Rotate_CoordinatesMult(X, Y, xc, Yc, THETAr)
            End If

            For i = 0 To 3
                xi(i) = CInt(MyXo + (X(i) - MyG.Xmin) * SCLP)
                yi(i) = CInt(MyYo + (MyG.Ymax - Y(i)) * SCLP)
            Next
            'draw path
            MyGphPath.AddLine(xi(0), yi(0), xi(1), yi(1))
            MyGphPath.AddLine(xi(1), yi(1), xi(2), yi(2))
            MyGphPath.AddLine(xi(2), yi(2), xi(3), yi(3))
            MyGphPath.AddLine(xi(3), yi(3), xi(0), yi(0))

            g.FillPath(fBrush, MyGphPath)
            g.DrawPath(MyPen, MyGphPath)


        Else 'arched lagging

            ReDim xi(15)
            ReDim yi(15)
            ReDim X(15)
            ReDim Y(15)
            Dim i_L As Double
            Dim Beta As Double
            Dim Theta_OC As Double
            Dim xoc As Double
            Dim yoc As Double
            Dim R As Double
            Dim deg_step As Double
            Dim angle As Double
            Dim alpha As Double
            ' ArchAngle is a half-angle in degrees: the chord of length L subtends 2·alpha at the
            ' arc centre.
            alpha = ArchAngle * Math.PI / 180

            X(0) = Xc1
            X(7) = X(0)
            ' The back ends sit on the same Y as the face ends, moved toward smaller x by
            ' T/cos(alpha).
            X(8) = Xc1 - T / Math.Cos(alpha)
            X(15) = X(8)


            Y(0) = Yc1 - L / 2
            Y(7) = Yc1 + L / 2
            Y(8) = Y(7)
            Y(15) = Y(0)
            ' Half the chord L/2 equals R·sin(alpha). With L = 6 and ArchAngle = 30, R = 3/0.5 = 6
            ' and the centre lies 6·cos30° ≈ 5.2 to the +x side of the face, so the arch bulges
            ' toward -x.
            R = 0.5 * L / Math.Sin(alpha)
            xoc = X(0) + R * Math.Cos(alpha)
            yoc = Yc1
            ' Seven equal steps from -alpha to +alpha; points 1 to 6 are the interior steps, and
            ' angles -alpha and +alpha reproduce the chord ends already set at indices 0 and 7.
            deg_step = (2 * alpha) / 7
            For i = 1 To 6
                angle = -alpha + i * deg_step
                X(i) = xoc - R * Math.Cos(angle)
                ' The inner arc uses +sin, so indices 0 to 7 climb from the bottom end to the top
                ' end.
                Y(i) = yoc + R * Math.Sin(angle)
                X(i + 8) = xoc - (R + T) * Math.Cos(angle)
                ' The outer arc of radius R+T uses -sin, so indices 8 to 15 run from the top back
                ' down, and the 16 points trace one outline without crossing.
                Y(i + 8) = yoc - (R + T) * Math.Sin(angle)
            Next
            ' The arch turns about the face chord's midpoint, not the thickness midpoint used in
            ' the straight case.
            xc = Xc1
            Yc = Yc1

            'coordinates
            If THETA <> 0 Then
                THETAr = THETA * Math.PI / 180
                Rotate_CoordinatesMult(X, Y, xc, Yc, THETAr)
            End If

            For i = 0 To X.GetUpperBound(0)
                xi(i) = CInt(MyXo + (X(i) - MyG.Xmin) * SCLP)
                yi(i) = CInt(MyYo + (MyG.Ymax - Y(i)) * SCLP)
            Next
            'draw path
            For i = 1 To X.GetUpperBound(0)
                MyGphPath.AddLine(xi(i - 1), yi(i - 1), xi(i), yi(i))
            Next
            MyGphPath.AddLine(xi(X.GetUpperBound(0)), yi(X.GetUpperBound(0)), xi(0), yi(0))

            g.FillPath(fBrush, MyGphPath)
            g.DrawPath(MyPen, MyGphPath)

        End If
    End Sub
#End Region

#Region "Draw Custom Section"
    ''' <summary>
    ''' Draws a custom section as a rectangle UserBeams(0).t wide and S.S deep, centred on pixel
    ''' (Xo, Yo), rotated about that centre and scaled by SCL pixels per unit.
    ''' </summary>
    Public Sub Draw_CustomSection(ByRef g As Graphics, ByRef S As Wall, ByRef THETA As Double, ByRef Xo As Integer, ByRef Yo As Integer, _
                                   ByRef SCL As Double, ByRef Fcolor As Color)


        Dim xs(3) As Integer
        Dim ys(3) As Integer
        Dim DYdr As Integer
        Dim DXdr As Integer
        Dim i As Integer

        Dim ix As Integer 'draw prev x coord
        Dim iy As Integer 'draw prev y coord

        Dim Width As Integer
        Dim H As Integer
        Dim MysolidBrush As New SolidBrush(Fcolor)
        Dim MyPen As New Pen(Color.Black)

        Dim MyGphPath As New GraphicsPath
        Dim THETAr As Double 'angle in radiand

        Dim x As Integer
        Dim y As Integer

        Dim ConvD As Double = 12 'inch
        If GeneralInfo.UnitSystem >= 2 Then ConvD = GeneralInfo.ConvLD

        Dim conv As Double = SCL / ConvD


        Dim X_UpperSec(3) As Double
        Dim Y_UpperSec(3) As Double
        Dim xc As Double
        Dim yc As Double


        X_UpperSec(0) = -0.5 * S.UserBeams(0).t
        X_UpperSec(1) = 0.5 * S.UserBeams(0).t
        X_UpperSec(2) = X_UpperSec(1)
        X_UpperSec(3) = X_UpperSec(0)

        Y_UpperSec(0) = -0.5 * S.S
        Y_UpperSec(1) = Y_UpperSec(0)
        Y_UpperSec(2) = 0.5 * S.S
        Y_UpperSec(3) = Y_UpperSec(2)

        'coordinates
        If THETA <> 0 Then
            THETAr = THETA * Math.PI / 180
            xc = 0
            yc = 0
            Rotate_CoordinatesMult(X_UpperSec, Y_UpperSec, xc, yc, THETAr)
        End If
        'section 0
        i = 0
        ' Y is added to Yo here, so model Y grows downward on screen, unlike the wall and lagging
        ' routines that subtract it.
        xs(i) = Xo + X_UpperSec(i) * SCL
        ys(i) = Yo + Y_UpperSec(i) * SCL

        Width = S.W * SCL
        H = S.S * SCL

        'next coordinates
        ix = xs(i)
        iy = ys(i)
        For i = 1 To 3
            xs(i) = Xo + X_UpperSec(i) * SCL
            ys(i) = Yo + Y_UpperSec(i) * SCL
            'draw line to neext point
            MyGphPath.AddLine(ix, iy, xs(i), ys(i))
            ix = xs(i)
            iy = ys(i)
        Next
        'clode path
        MyGphPath.AddLine(ix, iy, xs(0), ys(0))
        g.FillPath(MysolidBrush, MyGphPath)
        g.DrawPath(MyPen, MyGphPath)

    End Sub
#End Region

#Region "Draw 2D Plan Sruface Strip Surcharge"
    ''' <summary>
    ''' Draws a strip surcharge as a hatched band across the whole zoom window, labelled with its
    ''' name and its two intensities for index MyN. Its edges pass through S.X(0) and S.X(1), placed
    ''' at the first wall point's Y and passed through Rotate_Coordinates about that wall point with
    ''' THETArad; m sets the edges' slope.
    ''' </summary>
    Public Sub DrawPlan_StripSurcharge(ByRef g As Graphics, ByRef S As Surcharge, ByRef MyN As Integer, ByRef MyG As GraphSetting, ByRef MyXo As Integer, ByRef MyYo As Integer, ByRef Xc As Double, ByRef Yc As Double, _
                              ByRef THETArad As Double, ByRef MyI As ProjectInformation, ByRef DS As DesignSection)

        Dim Fbrush As New System.Drawing.Drawing2D.HatchBrush _
             (System.Drawing.Drawing2D.HatchStyle.DiagonalCross, Color.OrangeRed, Color.Khaki)
        Dim MyPen As New Pen(Color.Red)

        Dim xr() As Double
        Dim yr() As Double
        ReDim xr(3)
        ReDim yr(3)
        Dim xi() As Integer
        Dim yi() As Integer
        ReDim xi(3)
        ReDim yi(3)

        Dim MyFont As New Font("Verdana", 10, FontStyle.Bold)
        Dim MyBrush As New SolidBrush(Color.Black)

        Dim i As Integer
        Dim teststring As String = ""

        ' Inactive surcharges are drawn in gray; the first brush is disposed before being
        ' replaced, and the later BlanchedAlmond assignment is the text colour that takes effect.
        If S.IsActive(MyN) = False Then
            Fbrush.Dispose()
            Fbrush = New System.Drawing.Drawing2D.HatchBrush _
             (System.Drawing.Drawing2D.HatchStyle.DiagonalCross, Color.LightGray, Color.Khaki)
            MyBrush.Color = Color.Black
            MyPen.Color = Color.LightGray
            MyBrush.Color = Color.BlanchedAlmond
        End If

        Dim m As Double
        ' m is the tangent of the section's angle from the Y axis; with AngleFromY = 0, m is 0.
        m = Math.Tan(DS.AngleFromY * Math.PI / 180)
        'wall allign point
        Dim x1, y1 As Double
        Dim x2, y2 As Double
        x1 = S.X(0)
        y1 = DS.MyWall(0).Y
        y2 = DS.MyWall(0).Y
        x2 = S.X(1)
        'translate surcharge coordinates
        Rotate_Coordinates(x1, y1, DS.MyWall(0).X, DS.MyWall(0).Y, THETArad)
        Rotate_Coordinates(x2, y2, DS.MyWall(0).X, DS.MyWall(0).Y, THETArad)

        'id stripe is vertical on zoom window
        If Math.Abs(Math.Cos(THETArad)) < 0.1 Then
            xr(0) = MyG.Xmin
            xr(1) = MyG.Xmax
            xr(2) = MyG.Xmax
            xr(3) = MyG.Xmin
            yr(0) = y1 + (MyG.Xmin - x1) / m
            yr(1) = y1 + (MyG.Xmax - x1) / m
            yr(2) = y2 + (MyG.Xmax - x2) / m
            yr(3) = y2 + (MyG.Xmin - x2) / m
        Else
            ' With m = 0, xr is x1, x2, x2, x1 and yr is Ymin, Ymin, Ymax, Ymax: a band between
            ' the two strip positions over the full window height.
            xr(0) = x1 - (MyG.Ymin - y1) * m
            xr(1) = x2 - (MyG.Ymin - y2) * m
            xr(2) = x2 - (MyG.Ymax - y2) * m
            xr(3) = x1 - (MyG.Ymax - y1) * m

            yr(0) = MyG.Ymin
            yr(1) = MyG.Ymin
            yr(2) = MyG.Ymax
            yr(3) = MyG.Ymax
        End If

        'check for not in zoom 2D window
        If xr(0) <= MyG.Xmin And xr(1) <= MyG.Xmin Then DisposeDrawObjects(Fbrush, MyPen, MyFont, MyBrush) : Exit Sub
        If xr(0) >= MyG.Xmax And xr(1) >= MyG.Xmax Then DisposeDrawObjects(Fbrush, MyPen, MyFont, MyBrush) : Exit Sub

        'draw
        Dim MyGphPath As New GraphicsPath


        For i = 0 To 3
            ' The band uses the GraphSetting's ScaleX and ScaleY rather than a passed scale.
            xi(i) = CInt(MyXo + (xr(i) - MyG.Xmin) * MyG.ScaleX)
            yi(i) = CInt(MyYo + (MyG.Ymax - yr(i)) * MyG.ScaleY)
        Next
        'draw path
        MyGphPath.AddLine(xi(0), yi(0), xi(1), yi(1))
        MyGphPath.AddLine(xi(1), yi(1), xi(2), yi(2))
        MyGphPath.AddLine(xi(2), yi(2), xi(3), yi(3))
        MyGphPath.AddLine(xi(3), yi(3), xi(0), yi(0))

        g.FillPath(Fbrush, MyGphPath)
        g.DrawPath(MyPen, MyGphPath)

        'write title
        teststring = "Surcharge"
        ' The title sits 15 px below the midpoint of the edge through corners 2 and 3, shifted 40
        ' px left to roughly centre the text.
        g.DrawString(teststring, MyFont, MyBrush, CInt(0.5 * (xi(2) + xi(3)) - 40), yi(2) + 15)

        'write value q1 and q2
        teststring = Math.Round(S.qZ(0, MyN), 2) & " " & MyI.UnitS
        g.DrawString(teststring, MyFont, MyBrush, xi(3) - 20, yi(3) + 40)

        teststring = Math.Round(S.qZ(1, MyN), 2) & " " & MyI.UnitS
        g.DrawString(teststring, MyFont, MyBrush, xi(2) - 20, yi(2) + 40)
        DisposeDrawObjects(Fbrush, MyPen, MyFont, MyBrush, MyGphPath)


    End Sub
#End Region

#Region "Draw 2D Plan for Line Load"
    ''' <summary>
    ''' Draws a line load as a band 0.1 model units wide centred on S.X, built like the strip
    ''' surcharge and labelled with Pz(MyN) in force-per-length units. Unlike the strip surcharge,
    ''' it has no early exit for a band outside the window.
    ''' </summary>
    Public Sub DrawPlan_LineLoad(ByRef g As Graphics, ByRef S As LineLoad, ByRef MyN As Integer, ByRef MyG As GraphSetting, ByRef MyXo As Integer, ByRef MyYo As Integer, ByRef Xc As Double, ByRef Yc As Double, _
                             ByRef THETArad As Double, ByRef MyI As ProjectInformation, ByRef DS As DesignSection)

        Dim Fbrush As New System.Drawing.Drawing2D.HatchBrush _
             (System.Drawing.Drawing2D.HatchStyle.DiagonalCross, Color.OrangeRed, Color.Khaki)
        Dim MyPen As New Pen(Color.Red)

        Dim xr() As Double
        Dim yr() As Double
        ReDim xr(3)
        ReDim yr(3)
        Dim xi() As Integer
        Dim yi() As Integer
        ReDim xi(3)
        ReDim yi(3)

        Dim MyFont As New Font("Verdana", 10, FontStyle.Bold)
        Dim MyBrush As New SolidBrush(Color.Black)

        Dim i As Integer
        Dim teststring As String = ""

        If S.IsActive(MyN) = False Then
            Fbrush.Dispose()
            Fbrush = New System.Drawing.Drawing2D.HatchBrush _
             (System.Drawing.Drawing2D.HatchStyle.DiagonalCross, Color.LightGray, Color.Khaki)
            MyBrush.Color = Color.Black
            MyPen.Color = Color.LightGray
            MyBrush.Color = Color.BlanchedAlmond
        End If

        Dim m As Double
        m = Math.Tan(DS.AngleFromY * Math.PI / 180)
        'wall allign point
        Dim x1, y1 As Double
        Dim x2, y2 As Double
        ' The ±0.05 offsets give the single load position a visible width.
        x1 = S.X - 0.05
        y1 = DS.MyWall(0).Y
        y2 = DS.MyWall(0).Y
        x2 = S.X + 0.05
        'translate surcharge coordinates
        Rotate_Coordinates(x1, y1, DS.MyWall(0).X, DS.MyWall(0).Y, THETArad)
        Rotate_Coordinates(x2, y2, DS.MyWall(0).X, DS.MyWall(0).Y, THETArad)

        'id stripe is vertical on zoom window
        If Math.Abs(Math.Cos(THETArad)) < 0.1 Then
            xr(0) = MyG.Xmin
            xr(1) = MyG.Xmax
            xr(2) = MyG.Xmax
            xr(3) = MyG.Xmin
            yr(0) = y1 + (MyG.Xmin - x1) / m 'left coord
            yr(1) = y1 + (MyG.Xmax - x1) / m
            yr(2) = y2 + (MyG.Xmax - x2) / m
            yr(3) = y2 + (MyG.Xmin - x2) / m
        Else
            xr(0) = x1 - (MyG.Ymin - y1) * m
            xr(1) = x2 - (MyG.Ymin - y2) * m
            xr(2) = x2 - (MyG.Ymax - y2) * m
            xr(3) = x1 - (MyG.Ymax - y1) * m

            yr(0) = MyG.Ymin
            yr(1) = MyG.Ymin
            yr(2) = MyG.Ymax
            yr(3) = MyG.Ymax
        End If

        'draw
        Dim MyGphPath As New GraphicsPath

        For i = 0 To 3
            xi(i) = CInt(MyXo + (xr(i) - MyG.Xmin) * MyG.ScaleX)
            yi(i) = CInt(MyYo + (MyG.Ymax - yr(i)) * MyG.ScaleY)
        Next
        'draw path
        MyGphPath.AddLine(xi(0), yi(0), xi(1), yi(1))
        MyGphPath.AddLine(xi(1), yi(1), xi(2), yi(2))
        MyGphPath.AddLine(xi(2), yi(2), xi(3), yi(3))
        MyGphPath.AddLine(xi(3), yi(3), xi(0), yi(0))

        g.FillPath(Fbrush, MyGphPath)
        g.DrawPath(MyPen, MyGphPath)


        'write title
        teststring = "Line Load"
        g.DrawString(teststring, MyFont, MyBrush, CInt(0.5 * (xi(2) + xi(3)) - 40), yi(2) + 15)
        'write load value
        teststring = Math.Round(S.Pz(MyN), 2) & " " & MyI.UnitF & "/" & MyI.UnitL
        ' The value label goes 20 px left of corner 1 and 20 px above corner 0's height.
        g.DrawString(teststring, MyFont, MyBrush, xi(1) - 20, yi(0) - 20)
        DisposeDrawObjects(Fbrush, MyPen, MyFont, MyBrush, MyGphPath)


    End Sub
#End Region

#Region "Draw CIRCOL Rebar"
    ''' <summary>
    ''' Draws a circular rebar layout centred on pixel (Xc, Yc): one ring for the Rv bars when their
    ''' area is positive, then each RTop row of bars. Section sizes are multiplied by CONVD for
    ''' drawing units and by SCLP for pixels, while bar symbols use SCLR.
    ''' </summary>
    Public Sub Draw_CIRCOLreinf(ByRef g As Graphics, ByVal Xc As Integer, ByVal Yc As Integer, ByRef S As Slab, ByRef CONVD As Double, ByRef SCLP As Double, ByRef SCLR As Double)
        Dim nrebars As Integer  'number of rebars

        Dim i As Integer 'stepper
        Dim j As Integer 'stepper

        Dim x() As Double 'coordinates of each section
        Dim y() As Double 'coordinates of each section
        Dim NParRow As Integer
        Dim d As Double 'radius
        Dim Xic As Integer 'center coord
        Dim YiC As Integer 'center coord
        Dim DiamC As Integer  'pen width
        Dim DiamO As Integer  'circle diameter
        Dim myPen As Pen
        If S.Rv.Ast > 0 Then
            'draw vertical rebars
            DiamC = CInt(S.Rv.D * SCLP * CONVD)
            If DiamC > 0 Then
                ' Ring radius is the diameter less two covers plus the first top bar and Rv
                ' diameters, halved: D = 36, Ctop(0) = 3, bars 1 and 0.5 give 15.75, about 1.31 at
                ' CONVD = 1/12.
                d = (S.D - 2 * S.Ctop(0) + S.RTop(0).D + S.Rv.D) / 2
                DiamO = CInt((S.D - 2 * S.Ctop(0) + S.RTop(0).D + S.Rv.D))
                myPen = New Pen(Color.DarkGray, DiamC)
                ' The ring's bounding box is centred on (Xc, Yc), and DiamO is recomputed here in
                ' pixels.
                Xic = CInt(Xc - d * CONVD * SCLP)
                YiC = CInt(Yc - d * CONVD * SCLP)
                DiamO = CInt(2 * d * CONVD * SCLP)
                g.DrawArc(myPen, Xic, YiC, DiamO, DiamO, 0, 360)
                myPen.Dispose()
            End If

        End If

        For i = 0 To S.RTop.GetUpperBound(0)

            ' Each row has its own count NRtop(i) and cover Ctop(i), so rows can sit at different
            ' radii; D = 36 with Ctop = 3 gives d = 15.
            NParRow = CInt(S.NRtop(i))
            d = (S.D - 2 * S.Ctop(i)) / 2

            'plot shear rebars
            CONC_COL_DetRebarXY(x, y, NParRow, d)
            For j = 0 To x.GetUpperBound(0)
                ' x is subtracted and y added, mirroring the bar pattern relative to the model
                ' axes.
                Xic = CInt(Xc - x(j) * CONVD * SCLP)
                YiC = CInt(Yc + y(j) * CONVD * SCLP)
                ' A failure on one bar is swallowed so the remaining bars are still drawn.
                Try
                    Draw_Rebar(g, S.RTop(i), Xic, YiC, SCLR, Color.Black)
                Catch ex As Exception
                End Try
            Next
        Next


    End Sub

    ''' <summary>
    ''' Disposes any number of drawing objects in one call, skipping Nothing entries.
    ''' </summary>
    Private Sub DisposeDrawObjects(ByVal ParamArray items() As IDisposable)
        For Each item As IDisposable In items
            If item IsNot Nothing Then item.Dispose()
        Next
    End Sub
#End Region
#End Region


End Module
