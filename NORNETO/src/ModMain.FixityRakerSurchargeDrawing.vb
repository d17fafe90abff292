' Draws supports, rakers and surcharges of a wall section onto a GDI+ Graphics surface for one
' construction stage. Each routine maps model coordinates to pixels the same way: pixel = origin +
' (value − axis start) × direction × scale. The axis start and a ±1 direction come from the
' GraphSetting reverse flags. Whether an item is active in the given stage picks its colours and
' dash style, and ShowTransparentB swaps each colour's alpha for TranLevel while keeping its RGB.
' DrawSurcharges routes each surcharge to the surface, wall or generic drawer, and DrawRaker calls
' SupportStressColor to tint a raker by its STR check result.
Imports CBIOS4NET
Imports System.Drawing.Drawing2D
Imports NORNETO.ModMain

Partial Module ModMain

    ''' <summary>
    ''' Draws a fixed support as two small filled bars on either side of a circle centred on the
    ''' support's screen point. Sizes are fixed pixels and do not scale: DX is the circle diameter,
    ''' DY is twice each bar's width and DZ is the bar height.
    ''' </summary>
    Public Sub DrawFixedSupport(ByRef g As Graphics, ByRef MySP As Support, ByVal MyStage As Integer, ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyG As GraphSetting, MyI As ProjectInformation, ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer)

        Dim ux As Integer
        Dim uy As Integer
        Dim X1 As Integer
        Dim Y1 As Integer
        Dim X2 As Integer
        Dim Y2 As Integer
        Dim W As Integer
        Dim H As Integer
        Dim x As Integer
        Dim y As Integer
        Dim DX As Integer = 8
        Dim DY As Integer = 18
        Dim DZ As Integer = 4
        Dim spen As New Pen(Color.DimGray)
        Dim brushh As New SolidBrush(Color.Red)
        Dim sx1 As Double = MyG.ScaleX
        Dim sy1 As Double = MyG.ScaleY
        Dim cx As Integer
        Dim cy As Integer
        Dim xmin As Double
        Dim ymin As Double

        ' When ReverseX is set, the axis starts at Xmax and cx is −1, so a larger X plots further
        ' left of Xo; ReverseY treats the vertical axis the same way.
        If MyG.ReverseX = False Then
            cx = 1
            xmin = MyG.Xmin
        Else
            cx = -1
            xmin = MyG.Xmax
        End If
        If MyG.ReverseY = False Then
            cy = 1
            ymin = MyG.Ymin
        Else
            cy = -1
            ymin = MyG.Ymax
        End If
        spen.Width = 1

        'display 3coord calculations:
        X1 = Xo + (MySP.X - xmin) * cx * sx1
        ' Worked example: Xo = 50, Xmin = 0, ScaleX = 20 and X = 3 give X1 = 110. With ReverseY,
        ' Ymax = 0, ScaleY = 20, Yo = 40 and Z = −2 give Y1 = 40 + (−2)(−1)(20) = 80. The Double
        ' result is rounded when it is assigned to Integer.
        Y1 = Yo + (MySP.Z - ymin) * cy * sy1

        spen.Color = Color.DarkBlue
        ' Active supports get a DarkBlue outline and a red fill; inactive ones are drawn entirely
        ' in DimGray.
        If MySP.IsActive(MyStage) = False Then
            spen.Color = Color.DimGray
            brushh.Color = Color.DimGray
        End If

        If ShowTransparentB Then
            ' Color.FromArgb keeps the RGB of the colour already chosen and puts TranLevel in as
            ' alpha, so it must run after the colour choice above.
            spen.Color = Color.FromArgb(TranLevel, CType(spen.Color.R, Integer), CType(spen.Color.G, Integer), CType(spen.Color.B, Integer))
            brushh.Color = Color.FromArgb(TranLevel, CType(brushh.Color.R, Integer), CType(brushh.Color.G, Integer), CType(brushh.Color.B, Integer))
        End If

        ' Left
        x = X1 - DY / 2 - DX / 2 - 1
        ' With DX = 8, DY = 18 and DZ = 4, the left bar starts 14 px left of centre and is 9 px
        ' wide and 4 px tall. It ends 5 px left of centre, which leaves it clear of the 8 px
        ' circle.
        y = Y1 - DZ / 2
        W = DY / 2
        H = DZ
        g.FillRectangle(brushh, x, y, W, H)
        g.DrawRectangle(spen, x, y, W, H)
        ' right
        x = X1 + DX / 2 + 1
        ' The right bar mirrors the left one: it starts 5 px right of centre and reuses the same W
        ' and H.
        y = Y1 - DZ / 2
        g.FillRectangle(brushh, x, y, W, H)
        g.DrawRectangle(spen, x, y, W, H)
        'centre
        X1 = X1 - DX / 2
        ' X1 and Y1 become the top-left corner of the DX-sized square that bounds the circle, so
        ' the circle is centred on the support point.
        Y1 = Y1 - DX / 2
        ' The centre is refilled white. Only the inactive branch below reapplies the transparency
        ' alpha, so an active support's white centre stays opaque while its pen keeps the alpha
        ' set earlier.
        brushh.Color = Color.White
        If MySP.IsActive(MyStage) = False Then
            spen.Color = Color.DimGray
            brushh.Color = Color.DimGray
            If ShowTransparentB Then
                spen.Color = Color.FromArgb(TranLevel, CType(spen.Color.R, Integer), CType(spen.Color.G, Integer), CType(spen.Color.B, Integer))
                brushh.Color = Color.FromArgb(TranLevel, CType(brushh.Color.R, Integer), CType(brushh.Color.G, Integer), CType(brushh.Color.B, Integer))
            End If
        End If

        g.FillEllipse(brushh, X1, Y1, DX, DX)
        g.DrawEllipse(spen, X1, Y1, DX, DX)

        spen.Dispose()
        brushh.Dispose()
    End Sub
    ''' <summary>
    ''' Draws a spring support as a zigzag turned to the support's angle, a circle at the support
    ''' point and, when the support is prestressed in the stage, a load-per-length label. Unlike the
    ''' fixed support, an inactive spring is stroked with a dashed pen.
    ''' </summary>
    Public Sub DrawSpringSupport(ByRef g As Graphics, ByVal MySP As Support, ByVal MyStage As Integer, ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyG As GraphSetting, MyI As ProjectInformation, ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer)

        Dim ux As Integer
        Dim uy As Integer
        Dim X1 As Integer
        Dim Y1 As Integer
        Dim X2 As Integer
        Dim Y2 As Integer
        Dim x As Integer
        Dim y As Integer
        Dim i As Integer
        Dim d As Double
        Dim Xa(), Ya() As Double
        Dim DX As Integer = 8
        Dim DY As Integer = 18
        Dim DZ As Integer = 4
        Dim spen As New Pen(Color.DimGray)
        Dim brushh As New SolidBrush(Color.Red)
        Dim sx1 As Double = MyG.ScaleX
        Dim sy1 As Double = MyG.ScaleY
        Dim cx As Integer
        Dim cy As Integer
        Dim xmin As Double
        Dim ymin As Double
        Dim ss As String
        Dim qX1 As Single
        Dim qY1 As Single
        Dim tmpGraphicsPath As New System.Drawing.Drawing2D.GraphicsPath


        If MyG.ReverseX = False Then
            cx = 1
            xmin = MyG.Xmin
        Else
            cx = -1
            xmin = MyG.Xmax
        End If
        If MyG.ReverseY = False Then
            cy = 1
            ymin = MyG.Ymin
        Else
            cy = -1
            ymin = MyG.Ymax
        End If
        spen.Width = 1

        'display 3coord calculations:
        X1 = Xo + (MySP.X - xmin) * cx * sx1
        Y1 = Yo + (MySP.Z - ymin) * cy * sy1

        spen.Color = Color.DarkBlue
        If MySP.IsActive(MyStage) = False Then
            spen.Color = Color.DimGray
            brushh.Color = Color.DimGray
            spen.DashStyle = Drawing2D.DashStyle.Dash
        End If
        If ShowTransparentB Then
            spen.Color = Color.FromArgb(TranLevel, CType(spen.Color.R, Integer), CType(spen.Color.G, Integer), CType(spen.Color.B, Integer))
            brushh.Color = Color.FromArgb(TranLevel, CType(brushh.Color.R, Integer), CType(brushh.Color.G, Integer), CType(brushh.Color.B, Integer))
        End If

        'draw spring
        ReDim Xa(6), Ya(6)
        ' The zigzag is built in pixels from the support point. With DZ = 4 the offsets are (0,0),
        ' (4,4), (8,−4), (12,4), (16,−4), (20,4) and (20,−4): five diagonal strokes followed by a
        ' vertical 8 px bar at the far end.
        Xa(0) = X1
        Ya(0) = Y1

        Xa(1) = Xa(0) + DZ
        Ya(1) = Ya(0) + DZ

        i = 2
        Xa(i) = Xa(i - 1) + DZ
        Ya(i) = Ya(i - 1) - 2 * DZ

        i = 3
        Xa(i) = Xa(i - 1) + DZ
        Ya(i) = Ya(i - 1) + 2 * DZ

        i = 4
        Xa(i) = Xa(i - 1) + DZ
        Ya(i) = Ya(i - 1) - 2 * DZ

        i = 5
        Xa(i) = Xa(i - 1) + DZ
        Ya(i) = Ya(i - 1) + 2 * DZ

        i = 6
        Xa(i) = Xa(i - 1)
        Ya(i) = Ya(i - 1) - 2 * DZ

        ' As built, the shape points toward +x, so an Angle of 180 degrees gives d = 0 and no
        ' rotation call. Any other angle passes all seven points to Rotate_CoordinatesMult, with
        ' the first point as pivot and d in radians; for example, Angle = 90 gives d = π/2.
        d = Math.PI - MySP.Angle * Math.PI / 180
        If d <> 0 Then Rotate_CoordinatesMult(Xa, Ya, Xa(0), Ya(0), d)

        'draw_coordinates:
        For i = 0 To 5
            ' Each pass joins point i to point i + 1, so seven points give six segments. These are
            ' collected in one path and stroked with a single DrawPath call.
            x = CInt(Xa(i))
            X2 = CInt(Xa(i + 1))
            y = CInt(Ya(i))
            Y2 = CInt(Ya(i + 1))
            tmpGraphicsPath.AddLine(x, y, X2, Y2)
        Next
        g.DrawPath(spen, tmpGraphicsPath)

        'centre
        X1 = X1 - DX / 2
        Y1 = Y1 - DX / 2
        brushh.Color = Color.White
        ' The dash set for an inactive spring is cleared here, so the circle outline is drawn
        ' solid in every case.
        spen.DashStyle = Drawing2D.DashStyle.Solid
        If MySP.IsActive(MyStage) = False Then
            spen.Color = Color.DimGray
            brushh.Color = Color.DimGray
            If ShowTransparentB Then
                spen.Color = Color.FromArgb(TranLevel, CType(spen.Color.R, Integer), CType(spen.Color.G, Integer), CType(spen.Color.B, Integer))
                brushh.Color = Color.FromArgb(TranLevel, CType(brushh.Color.R, Integer), CType(brushh.Color.G, Integer), CType(brushh.Color.B, Integer))
            End If
        End If

        g.FillEllipse(brushh, X1, Y1, DX, DX)
        g.DrawEllipse(spen, X1, Y1, DX, DX)

        If MySP.IsPrestressed(MyStage) Then
            Dim fnt As New Font("Arial", 12, FontStyle.Bold)
            ' The label shows the prestress divided by S, rounded to 2 decimals, followed by the
            ' force/length unit strings; for example, Prestress 150 and S 2.5 give "p 60". It sits
            ' 20 px right of the larger x of the first two rotated points and 10 px above the
            ' start point.
            ss = "p " & Math.Round(MySP.Prestress(MyStage) / MySP.S, 2) & MyI.UnitF & "/" & MyI.UnitL
            qX1 = Math.Max(Xa(0), Xa(1)) + 20
            qY1 = Ya(0) - 10
            brushh.Color = Color.Black
            If ShowTransparentB Then brushh.Color = Color.FromArgb(TranLevel, CType(brushh.Color.R, Integer), CType(brushh.Color.G, Integer), CType(brushh.Color.B, Integer))
            g.DrawString(ss, fnt, brushh, qX1, qY1)
            fnt.Dispose()

        End If

    End Sub
    ''' <summary>
    ''' Draws a raker from its face point back along its free length. When active it is a band whose
    ''' half-width follows the strut diameter; when inactive it is a dashed grey line. It then adds
    ''' the prestress label and, when enabled, an STR check value rotated to the raker's slope on
    ''' screen.
    ''' </summary>
    Public Sub DrawRaker(ByRef g As Graphics, ByRef MySP As Support, ByVal MyST As Strut, ByVal MyStage As Integer, ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyG As GraphSetting, MyI As ProjectInformation, ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef ShowStressCheckB As Boolean, ByRef ResultOptionB As Integer, ByRef MyFont As Font, ByRef DS As DesignSection)

        Dim uX As Integer
        Dim uY As Integer
        Dim X1, X2 As Integer
        Dim Y1 As Integer
        Dim Y2 As Integer
        Dim x As Integer, Y As Integer
        Dim qX As Single, qY As Single
        Dim ss As String
        Dim spen As New Pen(Color.DimGray)
        Dim Lw As Integer
        Dim brushh As New SolidBrush(Color.LightGray)
        Dim sx1 As Double = MyG.ScaleX
        Dim sy1 As Double = MyG.ScaleY
        Dim cx As Integer
        Dim cy As Integer
        Dim xmin As Double
        Dim ymin As Double
        Dim DD As Double = 12
        Dim XfacePrestress As Double
        Dim alpha As Double
        Dim lw0 As Integer

        ' DD divides the strut diameter in lw0 below. It is 12 unless the unit system's enum value
        ' is at or above Metric, in which case it is 100.
        If GeneralInfo.UnitSystem >= MODprojectInfo.ProjectInformation.enumUnitSystem.Metric Then DD = 100

        If MyG.ReverseX = False Then
            cx = 1
            xmin = MyG.Xmin
        Else
            cx = -1
            xmin = MyG.Xmax
        End If
        If MyG.ReverseY = False Then
            cy = 1
            ymin = MyG.Ymin
        Else
            cy = -1
            ymin = MyG.Ymax
        End If

        'display 3coord calculations:
        XfacePrestress = MySP.X

        ' When the support refers to a wale beam, the raker starts at that beam's tempXface. If
        ' the index is out of range or the lookup throws, the exception is swallowed and the
        ' support's own X is kept.
        Try
            If MySP.WaleBeamIndex >= 0 Then XfacePrestress = DS.WaleBeams(MySP.WaleBeamIndex).tempXface
        Catch ex As Exception

        End Try

        X1 = Xo + (XfacePrestress - xmin) * cx * sx1
        Y1 = Yo + (MySP.Z - ymin) * cy * sy1
        ' The far end lies Lfree back along the raker angle, with both components subtracted. For
        ' example, Angle = 30 and Lfree = 10 reduce X by 8.66 and Z by 5 in model units before
        ' scaling.
        X2 = Xo + (XfacePrestress - MySP.Lfree * Math.Cos(MySP.Angle * Math.PI / 180) - xmin) * cx * sx1
        Y2 = Yo + (MySP.Z - MySP.Lfree * Math.Sin(MySP.Angle * Math.PI / 180) - ymin) * cy * sy1

        alpha = (MySP.Angle) * Math.PI / 180
        x = X1
        Y = Y1
        Dim tmpGraphicsPath2 As New System.Drawing.Drawing2D.GraphicsPath

        ' Band half-width in pixels, never below 2. For example, D = 400, ScaleX = 5 and DD = 100
        ' give 0.5 × 400 × 5 / 100 = 10. The dashed line of an inactive raker uses this value as
        ' its pen width.
        lw0 = Math.Max(2, 0.5 * MyST.D * sx1 / DD)
        spen.Width = lw0
        spen.Color = Color.DimGray
        spen.DashStyle = Drawing2D.DashStyle.Dash
        If ShowTransparentB Then
            spen.Color = Color.FromArgb(TranLevel, CType(spen.Color.R, Integer), CType(spen.Color.G, Integer), CType(spen.Color.B, Integer))
            brushh.Color = Color.FromArgb(TranLevel, CType(brushh.Color.R, Integer), CType(brushh.Color.G, Integer), CType(brushh.Color.B, Integer))
        End If
        ' An active raker switches to a 1 px solid black outline and is drawn as a closed band
        ' about 2 × lw0 wide around its axis, filled with the brush.
        If MySP.IsActive(MyStage) Then
            spen.DashStyle = Drawing2D.DashStyle.Solid
            spen.Width = 1
            spen.Color = Color.Black

            If ShowTransparentB Then
                spen.Color = Color.FromArgb(TranLevel, CType(spen.Color.R, Integer), CType(spen.Color.G, Integer), CType(spen.Color.B, Integer))
            End If

            ' These are the defaults for the shallow case: Y and qY mark the upper edge at each
            ' end, lifted straight up by lw0 pixels.
            Y = CInt(Y1 - lw0)
            qY = CInt(Y2 - lw0)

            ' For steep rakers (60 to 120 degrees), both ends are shifted by ±lw0·sin(angle) in x
            ' and ±lw0·cos(angle) in y; at 90 degrees this is a pure horizontal shift of lw0.
            ' X1/Y1 and X2/Y2 are overwritten with one edge while x/Y and qX/qY hold the other.
            ' The tube line drawn afterwards therefore follows that edge.
            If MySP.Angle >= 60 And MySP.Angle <= 120 Then
                x = CInt(X1 + lw0 * Math.Sin(alpha))
                X1 = CInt(X1 - lw0 * Math.Sin(alpha))
                qX = X2 + lw0 * Math.Sin(alpha)
                X2 = CInt(X2 - lw0 * Math.Sin(alpha))
                Y = CInt(Y1 + lw0 * Math.Cos(alpha))
                Y1 = CInt(Y1 - lw0 * Math.Cos(alpha))
                qY = Y2 + lw0 * Math.Cos(alpha)
                Y2 = CInt(Y2 - lw0 * Math.Cos(alpha))
                tmpGraphicsPath2.AddLine(X1, Y1, X2, Y2)
                tmpGraphicsPath2.AddLine(X2, Y2, qX, qY)
                tmpGraphicsPath2.AddLine(qX, qY, x, Y)
                tmpGraphicsPath2.AddLine(x, Y, X1, Y1)
            Else
                ' A shallow raker gets a parallelogram with vertical ends. The path runs along the
                ' upper edge, down the far end, back along the lower edge and up the near end.
                tmpGraphicsPath2.AddLine(X1, Y, X2, qY)
                tmpGraphicsPath2.AddLine(X2, Y2 - lw0, X2, Y2 + lw0)
                tmpGraphicsPath2.AddLine(X2, Y2 + lw0, X1, Y1 + lw0)
                tmpGraphicsPath2.AddLine(X1, Y1 + lw0, X1, Y1 - lw0)
            End If
            ' With stress checking on, the fill is replaced by the STR colour for the chosen
            ' result option. Unlike the default LightGray fill, that colour does not get the
            ' TranLevel alpha.
            If ShowStressCheckB Then brushh.Color = SupportStressColor(MySP, MyStage, 1, ResultOptionB)
            g.FillPath(brushh, tmpGraphicsPath2)
            g.DrawPath(spen, tmpGraphicsPath2)
        End If
        'draw tube
        g.DrawLine(spen, X1, Y1, X2, Y2)
        ' The tube line above is drawn in every case with the current pen, so an inactive raker is
        ' only that dashed line. The prestress label uses the fill brush colour and is centred
        ' using an estimate of 5 px per character, 6 px above the midpoint of (x, Y) and (X2, Y2).
        If MySP.IsPrestressed(MyStage) Then
            ss = "p " & Math.Round(MySP.Prestress(MyStage) / MySP.S, 2) & MyI.UnitF & "/" & MyI.UnitL
            qX = CSng((x + X2) / 2 - ss.Length * 5)
            qY = CSng((Y + Y2) / 2 - 6)
            g.DrawString(ss, MyFont, brushh, qX, qY)
        End If

        Try
            ' Show_MinMax, Show_Envelopes and Show_GlobalEnvelopes are module-level flags. Later
            ' flags override earlier ones, so the global envelope wins when both envelope flags
            ' are set. The rounded Double becomes a string through implicit conversion.
            If MySP.IsActive(MyStage) And Show_MinMax Then
                ss = Math.Round(MySP.StressCheckSTR(MyStage), 3)
                If Show_Envelopes Then ss = Math.Round(MySP.StressCheckMaxSTR, 3)
                If Show_GlobalEnvelopes Then ss = Math.Round(MySP.StressCheckMaxSTRGlobal, 3)
                ss = "STR= " & ss
                qX = CSng((X1 + X2) / 2)
                qY = CSng((Y + Y2) / 2 + 6)
                ' The text angle is the raker's slope on screen, corrected for unequal scales.
                ' Equal ScaleX and ScaleY with Angle = 45 give −45 degrees; near 90 degrees the
                ' cosine is almost zero, so the result approaches −90. Any error in this block is
                ' swallowed and the rest of the raker stays drawn.
                DrawRotatedText(g, ss, -Math.Atan(Math.Sin(MySP.Angle * Math.PI / 180) * MyG.ScaleY / (Math.Cos(MySP.Angle * Math.PI / 180) * MyG.ScaleX)) * 180 / Math.PI, qX, qY, MyFont, brushh)
            End If
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Picks one stored check value of a support and turns it into a colour through
    ''' interpolatedColor. Type selects the family (0 general, 1 STR, 2 GEO); StressResultB selects
    ''' the source: 0 is the stage value at MyN, 1 the maximum and 2 the global maximum. Codes that
    ''' match no case leave StressResult at 0. If a lookup throws, the exception is swallowed and
    ''' the function ends without Return, which gives the caller the default Color value.
    ''' </summary>
    Public Function SupportStressColor(ByRef MySP As Support, ByRef MyN As Integer, ByRef [Type] As Integer, ByRef StressResultB As Integer) As Color
        Dim StressResult As Double
        Try
            Select Case [Type]
                Case 0
                    Select Case StressResultB
                        Case 0
                            StressResult = MySP.StressCheck(MyN)
                        Case 1
                            StressResult = MySP.StressCheckMax
                        Case 2
                            StressResult = MySP.StressCheckMaxGlobal
                    End Select
                Case 1 ' STR
                    Select Case StressResultB
                        Case 0
                            StressResult = MySP.StressCheckSTR(MyN)
                        Case 1
                            StressResult = MySP.StressCheckMaxSTR
                        Case 2
                            StressResult = MySP.StressCheckMaxSTRGlobal
                    End Select
                Case 2 ' GEO
                    Select Case StressResultB
                        Case 0
                            StressResult = MySP.StressCheckGEO(MyN)
                        Case 1
                            StressResult = MySP.StressCheckMaxGEO
                        Case 2
                            StressResult = MySP.StressCheckMaxGEOGlobal
                    End Select
            End Select
            Return interpolatedColor(StressResult)
        Catch ex As Exception

        End Try


    End Function
    ''' <summary>
    ''' Sends each surcharge to the drawer that matches its flags. Each one is wrapped in its own
    ''' Try, so a failing surcharge does not stop the rest. A surcharge flagged both surface and
    ''' on-wall is drawn by both drawers; one with neither flag goes to DrawSurcharge in red.
    ''' </summary>
    Public Sub DrawSurcharges(ByRef g As Graphics, ByVal MySUR() As Surcharge, ByRef ST() As Stage, ByRef STR() As Stage, ByVal MyStage As Integer, ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyG As GraphSetting, MyI As ProjectInformation, ByVal SCLLOAD As Double, ByRef DS As DesignSection, ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef MyFont As Font)

        Dim n As Integer
        Dim i As Integer

        ' GetUpperBound gives the last index, so the loop covers every element; an empty array has
        ' upper bound −1 and the loop runs no passes.
        n = MySUR.GetUpperBound(0)

        For i = 0 To n
            Try
                If MySUR(i).IsSurface Then
                    ' Without a right wall, surface profiles come from DS.Stages instead of the ST
                    ' argument. With a right wall, the surcharge's start X decides: left of wall 1
                    ' uses ST, otherwise STR. If the right wall is on but MyWall holds a single
                    ' entry, surface surcharges are skipped.
                    If DS.UseRightWall = False Then
                        DrawSurfaceSurcharge(g, MySUR(i), DS.Stages, MyStage, Xo, Yo, MyG, MyI, SCLLOAD, ShowTransparentB, TranLevel, MyFont)
                    ElseIf DS.UseRightWall = True And DS.MyWall.GetUpperBound(0) > 0 Then
                        If MySUR(i).X(0) < DS.MyWall(1).X Then
                            DrawSurfaceSurcharge(g, MySUR(i), ST, MyStage, Xo, Yo, MyG, MyI, SCLLOAD, ShowTransparentB, TranLevel, MyFont)
                        Else
                            DrawSurfaceSurcharge(g, MySUR(i), STR, MyStage, Xo, Yo, MyG, MyI, SCLLOAD, ShowTransparentB, TranLevel, MyFont)
                        End If
                    End If
                End If
                If MySUR(i).IsOnWall Then DrawWallSurcharge(g, MySUR(i), MyStage, Xo, Yo, MyG, MyI, SCLLOAD, ShowTransparentB, TranLevel, MyFont)
                If Not MySUR(i).IsSurface And Not MySUR(i).IsOnWall Then DrawSurcharge(g, MySUR(i), MyStage, Xo, Yo, MyG, MyI, SCLLOAD, ShowTransparentB, TranLevel, MyFont, Color.Red)
            Catch ex As Exception

            End Try
        Next

    End Sub
    ''' <summary>
    ''' Draws a surface surcharge for one stage as a load diagram that follows the ground profile
    ''' between its two end X values. Each profile vertex gets a labelled leader, and long spans
    ''' also get unlabelled leaders between vertices. Load components vary linearly in X between the
    ''' surcharge's two end values, and SCLload turns load into pixels.
    ''' </summary>
    Public Sub DrawSurfaceSurcharge(ByRef g As Graphics, ByVal MySU As Surcharge, ByRef ST() As Stage, ByVal MyStage As Integer, ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyG As GraphSetting, MyI As ProjectInformation, ByVal SCLload As Double, ByRef ShowTransparentB As Boolean, ByRef TranLevel As Integer, ByRef MyFont As Font)

        Dim uX As Integer
        Dim uY As Integer
        Dim X1, X2 As Integer
        Dim Y1 As Integer
        Dim Y2 As Integer
        Dim x As Integer, Y As Integer
        Dim spen As New Pen(Color.DimGray)
        Dim ltmp As Integer = 8
        Dim SCL As Double = SCLload
        Dim Len0 As Integer = 8
        Dim qX0 As Double
        Dim qY0 As Double
        Dim brushh As New SolidBrush(Color.Red)
        Dim sx1 As Double = MyG.ScaleX
        Dim sy1 As Double = MyG.ScaleY
        Dim cx As Integer
        Dim cy As Integer
        Dim xmin As Double
        Dim ymin As Double
        Dim nPoints As Integer = 0
        Dim i As Integer
        Dim xx As Double
        Dim ymax As Double
        Dim qZmax As Double
        Dim qy1 As Double
        Dim xmax As Double
        Dim da As Double
        Dim ang As Double
        Dim slope As Double
        Dim x0 As Double
        Dim y0 As Double
        Dim yy0 As Double
        Dim nbp As Integer
        Dim qZ0() As Double
        Dim qX0a() As Double
        Dim Xa() As Double
        Dim Za() As Double
        Dim dz0 As Double
        Dim qzh As Double
        Dim dx0 As Double
        Dim dxMin As Double

        If MyG.ReverseX = False Then
            cx = 1
            xmin = MyG.Xmin
        Else
            cx = -1
            xmin = MyG.Xmax
        End If
        If MyG.ReverseY = False Then
            cy = 1
            ymin = MyG.Ymin
        Else
            cy = -1
            ymin = MyG.Ymax
        End If
        spen.Width = 1

        'display 3coord calculations:
        x = Xo + (MySU.X(0) - xmin) * cx * sx1
        Y = Yo + (MySU.Z(0, 0) - ymin) * cy * sy1

        spen.Color = Color.Red
        If MySU.IsActive(MyStage) = False Then
            spen.Color = Color.DimGray
            brushh.Color = Color.DimGray
        End If

        If ShowTransparentB Then
            spen.Color = Color.FromArgb(TranLevel, CType(spen.Color.R, Integer), CType(spen.Color.G, Integer), CType(spen.Color.B, Integer))
            brushh.Color = Color.FromArgb(TranLevel, CType(brushh.Color.R, Integer), CType(brushh.Color.G, Integer), CType(brushh.Color.B, Integer))
        End If


        If MySU.IsSurface Then
            ' Xa and Za hold profile points in model units, while qX0a and qZ0 hold the load
            ' components at those points. Index 0 is the surcharge start, followed by the profile
            ' vertices inside the span, and the end point is appended after the scan.
            ReDim Xa(0), Za(0), qX0a(0), qZ0(0)
            Xa(0) = MySU.X(0)
            Za(0) = MySU.Z(0, MyStage)
            qX0a(0) = MySU.qX(0, MyStage)
            qZ0(0) = MySU.qZ(0, MyStage)
            ' Surcharges on the left that are tied to a wall follow the stage's left surface; all
            ' others follow the right surface.
            If MySU.IsAtLeft And MySU.WallIndex >= 0 Then
                nbp = ST(MyStage).SurfaceL.GetUpperBound(0)
                Try
                    ' Load gradient per unit of X between the two ends. If computing a gradient
                    ' throws, it is set to 0 and that load component stays at its start value.
                    da = (MySU.qZ(1, MyStage) - MySU.qZ(0, MyStage)) / (MySU.X(1) - MySU.X(0))
                Catch ex As Exception
                    da = 0
                End Try
                Try
                    dx0 = (MySU.qX(1, MyStage) - MySU.qX(0, MyStage)) / (MySU.X(1) - MySU.X(0))
                Catch ex As Exception
                    dx0 = 0
                End Try

                ' Scans profile indices 0 to nbp − 1. A point is kept when it lies within the
                ' span; the start is inclusive here but exclusive in the right-surface branch. For
                ' example, X(0) = 0, X(1) = 10 and qZ from 10 to 20 give da = 1, so a vertex at x0
                ' = 4 gets qZ = 14.
                For i = 0 To nbp - 1
                    x0 = ST(MyStage).SurfaceL(i).X
                    y0 = ST(MyStage).SurfaceL(i).Y
                    If x0 >= MySU.X(0) And x0 <= MySU.X(1) Then
                        nPoints = nPoints + 1
                        ' ReDim Preserve grows all four arrays together, which keeps their indices
                        ' aligned.
                        ReDim Preserve Xa(nPoints), Za(nPoints), qX0a(nPoints), qZ0(nPoints)
                        Xa(nPoints) = x0
                        Za(nPoints) = y0
                        qZ0(nPoints) = MySU.qZ(0, MyStage) + da * (x0 - MySU.X(0))
                        qX0a(nPoints) = MySU.qX(0, MyStage) + dx0 * (x0 - MySU.X(0))
                    End If
                Next
            Else

                nbp = ST(MyStage).SurfaceR.GetUpperBound(0)
                Try
                    da = (MySU.qZ(1, MyStage) - MySU.qZ(0, MyStage)) / (MySU.X(1) - MySU.X(0))
                Catch ex As Exception
                    da = 0
                End Try
                Try
                    dx0 = (MySU.qX(1, MyStage) - MySU.qX(0, MyStage)) / (MySU.X(1) - MySU.X(0))
                Catch ex As Exception
                    dx0 = 0
                End Try

                For i = 0 To nbp - 1
                    x0 = ST(MyStage).SurfaceR(i).X
                    y0 = ST(MyStage).SurfaceR(i).Y
                    If x0 > MySU.X(0) And x0 <= MySU.X(1) Then
                        nPoints = nPoints + 1
                        ReDim Preserve Xa(nPoints), Za(nPoints), qX0a(nPoints), qZ0(nPoints)
                        Xa(nPoints) = x0
                        Za(nPoints) = y0
                        qZ0(nPoints) = MySU.qZ(0, MyStage) + da * (x0 - MySU.X(0))
                        qX0a(nPoints) = MySU.qX(0, MyStage) + dx0 * (x0 - MySU.X(0))
                    End If
                Next
            End If
            ' The end point is appended with its stored Z and loads, so the list ends at index
            ' nPoints.
            nPoints = nPoints + 1
            ReDim Preserve Xa(nPoints), Za(nPoints), qX0a(nPoints), qZ0(nPoints)
            Xa(nPoints) = MySU.X(1)
            Za(nPoints) = MySU.Z(1, MyStage)
            qZ0(nPoints) = MySU.qZ(1, MyStage)
            qX0a(nPoints) = MySU.qX(1, MyStage)

            'draw_coordinates:
            X1 = CInt(Xo + (Xa(0) - xmin) * cx * sx1)
            ' X1/Y1 track the previous load tip and X2/Y2 the previous ground point. Both start at
            ' the first ground point, so the first pass draws the closing edge from the first tip
            ' down to the ground plus a zero-length base segment.
            Y1 = CInt(Yo + (Za(0) - ymin) * cy * sy1)
            X2 = X1
            Y2 = Y1

            ' Active surcharges use a 2 px solid red pen and inactive ones a 1 px dashed grey pen;
            ' the alpha is applied after this choice.
            If MySU.IsActive(MyStage) = True Then
                spen.Color = Color.Red
                spen.Width = 2
                spen.DashStyle = Drawing2D.DashStyle.Solid
            Else
                spen.Color = Color.DimGray
                spen.Width = 1
                spen.DashStyle = Drawing2D.DashStyle.Dash
            End If
            If ShowTransparentB Then
                spen.Color = Color.FromArgb(TranLevel, CType(spen.Color.R, Integer), CType(spen.Color.G, Integer), CType(spen.Color.B, Integer))
            End If

            For i = 0 To nPoints
                x = CInt(Xo + (Xa(i) - xmin) * cx * sx1)
                Y = CInt(Yo + (Za(i) - ymin) * cy * sy1)
                ' The tip sits opposite the load vector, scaled by SCL. For example, qX = 3, qZ =
                ' 4 and SCL = 10 place it 30 px left of the ground point and 40 px higher on
                ' screen.
                uX = CInt(x - qX0a(i) * SCL)
                uY = CInt(Y - qZ0(i) * SCL)

                ' The leader angle is π/2 − atan(qX/qZ), and its label is the load magnitude
                ' rounded to 3 decimals. For example, qX = 3 and qZ = 4 give a magnitude of 5 and
                ' atan(0.75) ≈ 0.644 rad.
                ang = Math.Atan(qX0a(i) / qZ0(i))
                x0 = Math.Round((qX0a(i) ^ 2 + qZ0(i) ^ 2) ^ 0.5, 3)
                DrawLeader(g, x, Y, x0 * SCL, Math.PI / 2 - ang, Len0, 0, x0, spen, MyFont)
                ' Joins this tip to the previous tip to form the load outline, and this ground
                ' point to the previous one to form the base. Both are then stored for the next
                ' pass.
                g.DrawLine(spen, uX, uY, X1, Y1)
                g.DrawLine(spen, x, Y, X2, Y2)
                X1 = uX
                Y1 = uY
                X2 = x
                Y2 = Y
            Next

            ' Intermediate arrows go only on segments wider than dxMin = 100 px, spaced dz0 = 50 /
            ' ScaleX model units apart. With ScaleX = 20, a span from 0 to 10 (200 px) gets arrows
            ' at 2.5, 5 and 7.5.
            dxMin = 100

            dz0 = Math.Abs(dxMin * 0.5 / sx1)
            'draw_arrows
            For i = 0 To nPoints - 1
                qzh = Math.Abs((Xa(i + 1) - Xa(i)) * cx * sx1)
                If qzh > dxMin Then
                    ' Ground height is interpolated along the segment. The load is interpolated
                    ' from the surcharge start with the same gradients used at the vertices, and
                    ' these leaders get a blank label.
                    slope = (Za(i + 1) - Za(i)) / (Xa(i + 1) - Xa(i))
                    For xx = Xa(i) + dz0 To Xa(i + 1) - dz0 Step dz0
                        yy0 = Za(i) + slope * (xx - Xa(i))
                        x = CInt(Xo + (xx - xmin) * cx * sx1)
                        Y = CInt(Yo + (yy0 - ymin) * cy * sy1)
                        qY0 = MySU.qZ(0, MyStage) + da * (xx - MySU.X(0))
                        qX0 = MySU.qX(0, MyStage) + dx0 * (xx - MySU.X(0))
                        uX = CInt(x - qX0 * SCL)
                        uY = CInt(Y - qY0 * SCL)
                        ang = Math.Atan(qX0 / qY0)
                        x0 = Math.Round((qX0 ^ 2 + qY0 ^ 2) ^ 0.5, 3)
                        DrawLeader(g, x, Y, x0 * SCL, Math.PI / 2 - ang, Len0, 0, " ", spen, MyFont)
                    Next
                End If
            Next

        End If

        ' Only surface surcharges draw anything; for any other surcharge this routine just creates
        ' and disposes its pen and brush.
        spen.Dispose()
        brushh.Dispose()
    End Sub

End Module
