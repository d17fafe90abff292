''' <summary>
''' Graph settings (world limits, scales, axes, grids, pens, legend) and the drawing primitives that
''' every window, diagram and printed page goes through. World coordinates are turned into pixels as
''' X = Xo + (x - Xmin) * ScaleX (or Xo + (Xmax - x) * ScaleX when ReverseX) and
''' Y = Yo + (y - Ymin) * ScaleY (or Yo + (Ymax - y) * ScaleY when ReverseY, the usual elevation view).
''' </summary>
Module MODgraphs

    ''' <summary>
    ''' Pixel width kept free at the drawing edge for the boring labels.
    ''' </summary>
    Public Edge_LabelLength As Integer = 60

    ''' <summary>
    ''' The field separator used by DataSerriesSettingsToString, the same one the project file uses.
    ''' </summary>
    Private Const DSS_DIV As String = "~"

    Public Enum DSmarkStyle
        NO_MARKER = 0
        CIRCLE = 1
        SQUARE = 2
        TRIANGLE = 3
        DIAMOND = 4
        CROSS = 5
        X_CROSS = 6
        STAR = 7
    End Enum

    ''' <summary>Mark shapes under the names some callers use; the values are those of DSmarkStyle.</summary>
    Public Enum MarkType
        st_None = DSmarkStyle.NO_MARKER
        st_Circle = DSmarkStyle.CIRCLE
        st_Square = DSmarkStyle.SQUARE
        st_Triangle = DSmarkStyle.TRIANGLE
        st_Diamond = DSmarkStyle.DIAMOND
    End Enum

    ''' <summary>Symbol shapes; Etar (star) is the mark of the ground-surface points.</summary>
    Public Enum Symbol_Mine
        Etar = DSmarkStyle.STAR
    End Enum

    Public Enum MarkStyles
        NoMark = DSmarkStyle.NO_MARKER
    End Enum

    Public Enum GraphChartMarkerStyleEnum
        none = DSmarkStyle.NO_MARKER
    End Enum

    ''' <summary>How a result series is drawn next to the wall (DataSeriesSettings.CustomType).</summary>
    Public Enum DScustomType
        SIMPLE_LINE = 0
        FIVE_POINTS_AREA = 1
    End Enum

    Public Enum DSstackTypes
        STACKED_LEFT = 0
        STACKED_RIGHT = 1
    End Enum

    ''' <summary>
    ''' Result diagrams of wall elements. The values index ModMain.DrawResultsSettings, after the
    ''' 0-36 slots that parallel DrawMyResults.
    ''' </summary>
    Public Enum DIAGRAMtypes
        Shear_ENV = 37
        Axial = 38
        Strength_ratio = 39
        VultRatio_Diagram = 40
        MultRatio_Diagram = 41
    End Enum

    ''' <summary>
    ''' One drawing or graph area.
    ''' </summary>
    Public Structure GraphSetting
        Public Xmin As Double
        Public Xmax As Double
        Public Ymin As Double
        Public Ymax As Double
        Public ScaleX As Double
        Public ScaleY As Double
        Public ReverseX As Boolean
        Public ReverseY As Boolean
        Public LogScaleX As Boolean
        Public UseAutoScale As Boolean
        Public UseAutoScaleX As Boolean
        Public UseAutoScaleY As Boolean
        Public SameScales As Boolean
        Public MajorGridX As Double
        Public MinorGridX As Double
        Public MajorGridY As Double
        Public MinorGridY As Double
        Public UseMajorGridX As Boolean
        Public UseMinorGridX As Boolean
        Public UseMajorGridY As Boolean
        Public UseMinorGridY As Boolean
        Public UseMajorTickX As Boolean
        Public UseMinorTickX As Boolean
        Public UseMajorTickY As Boolean
        Public UseMinorTickY As Boolean
        Public TickSizeX As Integer
        Public TickSizeY As Integer
        Public TickSizeXmin As Integer
        Public TickSizeYmin As Integer
        Public MajorGridPenX As Pen
        Public MajorGridPenY As Pen
        Public MinorGridPenX As Pen
        Public MinorGridPenY As Pen
        Public XaxisPen As Pen
        Public YaxisPen As Pen
        Public Xtitle As String
        Public Ytitle As String
        ''' <summary>X value at which the vertical axis crosses the horizontal one (0: at Xmin).</summary>
        Public CrossX_Y As Integer
        ''' <summary>Y value at which the horizontal axis crosses the vertical one (0: at the bottom).</summary>
        Public CrossY_X As Integer
        Public ShowLegend As Boolean
        Public LegendLocate As Integer
        ''' <summary>When True, result diagrams start at CustomLocation.X instead of the wall line.</summary>
        Public CustomLocateZeroX As Boolean
        Public CustomLocation As Point

        ''' <summary>Pixel column of world x for a graph whose origin pixel is Xo.</summary>
        Public Function ToPixelX(ByVal Xo As Double, ByVal x As Double) As Double
            If LogScaleX Then
                If x <= 0 Or Xmin <= 0 Then Return Xo
                Return Xo + (Math.Log10(x) - Math.Log10(Xmin)) * ScaleX
            End If
            If ReverseX Then Return Xo + (Xmax - x) * ScaleX
            Return Xo + (x - Xmin) * ScaleX
        End Function

        ''' <summary>Pixel row of world y for a graph whose origin pixel is Yo.</summary>
        Public Function ToPixelY(ByVal Yo As Double, ByVal y As Double) As Double
            If ReverseY Then Return Yo + (Ymax - y) * ScaleY
            Return Yo + (y - Ymin) * ScaleY
        End Function

        ''' <summary>World x of pixel column px.</summary>
        Public Function ToWorldX(ByVal Xo As Double, ByVal px As Double) As Double
            If ReverseX Then Return Xmax - (px - Xo) / ScaleX
            Return Xmin + (px - Xo) / ScaleX
        End Function

        ''' <summary>World y of pixel row py.</summary>
        Public Function ToWorldY(ByVal Yo As Double, ByVal py As Double) As Double
            If ReverseY Then Return Ymax - (py - Yo) / ScaleY
            Return Ymin + (py - Yo) / ScaleY
        End Function
    End Structure

    ''' <summary>
    ''' How one data series is drawn.
    ''' </summary>
    Public Structure DataSeriesSettings
        Public Title As String
        Public ShortTitle As String
        Public MyPen As Pen
        Public MyFillBrush As SolidBrush
        Public ForeColor As Color
        Public BackColor As Color
        Public UseBackColor As Boolean
        Public MarkStyle As Integer
        Public MarkSize As Integer
        Public CustomType As Integer
        Public UseLine As Boolean
        Public AutoLine As Boolean
        Public FillSeries As Boolean
        Public ShowArrows As Boolean
        Public ArrowsPointOut As Boolean
        Public ShowXvalues As Boolean
        Public ShowYvalues As Boolean
        Public nData As Integer
    End Structure

    '==============================================================================================
    ' Settings
    '==============================================================================================

    ''' <summary>
    ''' Resets one series to a plain solid line of colour C, 1 px, no marks, no labels.
    ''' </summary>
    Public Sub DefaultSingleDataSeriesSettings(ByRef D As DataSeriesSettings, ByVal C As Color)
        D.Title = " "
        D.ShortTitle = " "
        D.ForeColor = C
        D.BackColor = Color.White
        D.UseBackColor = False
        D.MyPen = New Pen(C)
        D.MyPen.Width = 1
        D.MyFillBrush = New SolidBrush(Color.FromArgb(60, C))
        D.MarkStyle = DSmarkStyle.NO_MARKER
        D.MarkSize = 5
        D.CustomType = DScustomType.SIMPLE_LINE
        D.UseLine = True
        D.AutoLine = True
        D.FillSeries = False
        D.ShowArrows = False
        D.ArrowsPointOut = False
        D.ShowXvalues = False
        D.ShowYvalues = False
        D.nData = 0
    End Sub

    ''' <summary>
    ''' Resets every series of the array with colour C.
    ''' </summary>
    Public Sub DefaultDataSeriesSettings(ByRef D() As DataSeriesSettings, ByVal C As Color)
        If D Is Nothing Then ReDim D(0)
        For i As Integer = 0 To D.GetUpperBound(0)
            DefaultSingleDataSeriesSettings(D(i), C)
        Next
    End Sub

    ''' <summary>
    ''' Default graph of the slurry / Clough factor-of-safety charts: X is the stiffness or factor
    ''' (auto scaled), Y the elevation or displacement, black axes, gray grids. MyType 0 is the only
    ''' type the callers use; nData is the number of points to be plotted (used for the X grid).
    ''' </summary>
    Public Sub DefaultSlurryFSGraphSettings(ByRef GR As GraphSetting, ByVal MyType As Integer, ByRef nData As Integer)
        With GR
            .ReverseX = False
            .ReverseY = True
            .LogScaleX = False
            .UseAutoScale = True
            .UseAutoScaleX = True
            .UseAutoScaleY = True
            .XaxisPen = New Pen(Color.Black)
            .YaxisPen = New Pen(Color.Black)
            .MajorGridPenX = New Pen(Color.Gray)
            .MajorGridPenY = New Pen(Color.Gray)
            .MinorGridPenX = New Pen(Color.LightGray)
            .MinorGridPenY = New Pen(Color.LightGray)
            .MinorGridPenX.DashStyle = Drawing2D.DashStyle.Dot
            .MinorGridPenY.DashStyle = Drawing2D.DashStyle.Dot
            .UseMajorGridX = True
            .UseMajorGridY = True
            .UseMinorGridX = False
            .UseMinorGridY = False
            .UseMajorTickX = True
            .UseMajorTickY = True
            .UseMinorTickX = True
            .UseMinorTickY = True
            .TickSizeX = 6
            .TickSizeY = 6
            .TickSizeXmin = 3
            .TickSizeYmin = 3
            .ShowLegend = True
            .LegendLocate = 0
            .CrossX_Y = 0
            .CrossY_X = 0
            .Xmin = 0
            .Xmax = Math.Max(nData, 1)
            .MajorGridX = Math.Max(1, Math.Round(.Xmax / 10))
            .MinorGridX = .MajorGridX / 2
            .Ymin = 0
            .Ymax = 1
            .MajorGridY = 0.1
            .MinorGridY = 0.05
            If MyType = 0 Then
                .Xtitle = "FS"
                .Ytitle = "EL"
            End If
        End With
    End Sub

    ''' <summary>
    ''' Sets GR.ScaleX and GR.ScaleY so that the world box Xmin..Xmax, Ymin..Ymax fits between the
    ''' origin pixel (Xsp, Ysp) and the pixel (MyWidth, MyHeight). With SameScales both scales become
    ''' the smaller one (1:1 view).
    ''' </summary>
    Public Sub SetDrawingScales(ByRef GR As GraphSetting, ByVal MyWidth As Double, ByVal MyHeight As Double, ByVal Xsp As Double, ByVal Ysp As Double)
        Dim dx As Double = GR.Xmax - GR.Xmin
        Dim dy As Double = GR.Ymax - GR.Ymin
        If GR.LogScaleX And GR.Xmin > 0 And GR.Xmax > 0 Then dx = Math.Log10(GR.Xmax) - Math.Log10(GR.Xmin)
        GR.ScaleX = (MyWidth - Xsp) / dx
        GR.ScaleY = (MyHeight - Ysp) / dy
        If GR.SameScales Then
            Dim s As Double = Math.Min(GR.ScaleX, GR.ScaleY)
            GR.ScaleX = s
            GR.ScaleY = s
        End If
    End Sub

    ''' <summary>
    ''' True-scale drawing: 1 : UserScale on the device of g (metres for metric unit systems, feet
    ''' for the US one).
    ''' </summary>
    Public Sub SetDrawingScaleActual(ByRef g As Graphics, ByRef GR As GraphSetting, ByRef MyI As MODprojectInfo.ProjectInformation, ByRef UserScale As Double)
        If UserScale <= 0 Then Exit Sub
        Dim unitInches As Double
        If MyI.UnitSystem = 1 Then
            unitInches = 12.0#          'one foot
        Else
            unitInches = 1.0# / 0.0254  'one metre
        End If
        GR.ScaleX = g.DpiX * unitInches / UserScale
        GR.ScaleY = g.DpiY * unitInches / UserScale
    End Sub

    ''' <summary>Colour i of a fixed palette of well distinguishable colours.</summary>
    Public Function GetSystemColor(ByRef i As Integer) As Color
        Dim pal() As Color = {Color.Blue, Color.Red, Color.Green, Color.Magenta, Color.DarkOrange, Color.Cyan,
                              Color.Brown, Color.Purple, Color.Olive, Color.Teal, Color.Navy, Color.Maroon,
                              Color.DarkGreen, Color.Goldenrod, Color.DeepPink, Color.SteelBlue, Color.Gray, Color.Black}
        Dim k As Integer = i Mod (pal.Length)
        If k < 0 Then k += pal.Length
        Return pal(k)
    End Function

    Public Function DataSerriesSettingsToString(ByRef D As DataSeriesSettings) As String
        Dim s As String
        Dim penColor As Color = D.ForeColor
        Dim penWidth As Single = 1
        Dim penDash As Integer = 0
        If Not D.MyPen Is Nothing Then
            penColor = D.MyPen.Color : penWidth = D.MyPen.Width : penDash = D.MyPen.DashStyle
        End If
        Dim fillColor As Color = Color.White
        If Not D.MyFillBrush Is Nothing Then fillColor = D.MyFillBrush.Color
        Dim t As String = D.Title : If t = "" Then t = " "
        Dim st As String = D.ShortTitle : If st = "" Then st = " "
        s = t & DSS_DIV & st & DSS_DIV & penColor.ToArgb & DSS_DIV & penWidth & DSS_DIV & penDash & DSS_DIV
        s &= fillColor.ToArgb & DSS_DIV & D.ForeColor.ToArgb & DSS_DIV & D.BackColor.ToArgb & DSS_DIV & D.UseBackColor & DSS_DIV
        s &= D.MarkStyle & DSS_DIV & D.MarkSize & DSS_DIV & D.CustomType & DSS_DIV & D.UseLine & DSS_DIV & D.AutoLine & DSS_DIV
        s &= D.FillSeries & DSS_DIV & D.ShowArrows & DSS_DIV & D.ArrowsPointOut & DSS_DIV & D.ShowXvalues & DSS_DIV & D.ShowYvalues & vbCrLf
        Return s
    End Function

    ''' <summary>Reads what DataSerriesSettingsToString wrote, from position n1 of e.</summary>
    Public Sub DataSerriesSettingsFromString(ByRef e As String, ByRef D As DataSeriesSettings, ByRef DIVchar As String, ByRef n1 As Integer)
        D.Title = GetTextToCharNew(e, n1, DIVchar)
        D.ShortTitle = GetTextToCharNew(e, n1, DIVchar)
        D.MyPen = New Pen(Color.FromArgb(CInt(GetTextToCharNew(e, n1, DIVchar))))
        D.MyPen.Width = CSng(GetTextToCharNew(e, n1, DIVchar))
        D.MyPen.DashStyle = CInt(GetTextToCharNew(e, n1, DIVchar))
        D.MyFillBrush = New SolidBrush(Color.FromArgb(CInt(GetTextToCharNew(e, n1, DIVchar))))
        D.ForeColor = Color.FromArgb(CInt(GetTextToCharNew(e, n1, DIVchar)))
        D.BackColor = Color.FromArgb(CInt(GetTextToCharNew(e, n1, DIVchar)))
        D.UseBackColor = CBool(GetTextToCharNew(e, n1, DIVchar))
        D.MarkStyle = CInt(GetTextToCharNew(e, n1, DIVchar))
        D.MarkSize = CInt(GetTextToCharNew(e, n1, DIVchar))
        D.CustomType = CInt(GetTextToCharNew(e, n1, DIVchar))
        D.UseLine = CBool(GetTextToCharNew(e, n1, DIVchar))
        D.AutoLine = CBool(GetTextToCharNew(e, n1, DIVchar))
        D.FillSeries = CBool(GetTextToCharNew(e, n1, DIVchar))
        D.ShowArrows = CBool(GetTextToCharNew(e, n1, DIVchar))
        D.ArrowsPointOut = CBool(GetTextToCharNew(e, n1, DIVchar))
        D.ShowXvalues = CBool(GetTextToCharNew(e, n1, DIVchar))
        D.ShowYvalues = CBool(GetTextToCharNew(e, n1, vbCrLf))
    End Sub

    '==============================================================================================
    ' Small helpers
    '==============================================================================================

    Private Function SafePen(ByVal P As Pen, ByVal C As Color) As Pen
        If P Is Nothing Then Return New Pen(C)
        Return P
    End Function

    Private Function SeriesPen(ByRef D As DataSeriesSettings) As Pen
        If D.MyPen Is Nothing Then Return New Pen(If(D.ForeColor.IsEmpty, Color.Black, D.ForeColor))
        Return D.MyPen
    End Function

    Private Function AxisLabel(ByVal v As Double) As String
        Dim a As Double = Math.Abs(v)
        If a = 0 Then Return "0"
        If a >= 1000 Then Return Math.Round(v, 0).ToString
        If a >= 10 Then Return Math.Round(v, 1).ToString
        If a >= 0.1 Then Return Math.Round(v, 2).ToString
        Return Math.Round(v, 4).ToString
    End Function

    ''' <summary>Step for an axis with no grid step set: about ten divisions, 1-2-5 rounded.</summary>
    Private Function NiceStep(ByVal range As Double) As Double
        range = Math.Abs(range)
        If range <= 0 Or Double.IsNaN(range) Or Double.IsInfinity(range) Then Return 1
        Dim raw As Double = range / 10
        Dim p As Double = 10 ^ Math.Floor(Math.Log10(raw))
        Dim m As Double = raw / p
        If m <= 1 Then
            m = 1
        ElseIf m <= 2 Then
            m = 2
        ElseIf m <= 5 Then
            m = 5
        Else
            m = 10
        End If
        Return m * p
    End Function

    ''' <summary>Values k*stp that lie within [a, b].</summary>
    Private Function GridValues(ByVal a As Double, ByVal b As Double, ByVal stp As Double) As List(Of Double)
        Dim L As New List(Of Double)
        If stp <= 0 Then Return L
        Dim lo As Double = Math.Min(a, b), hi As Double = Math.Max(a, b)
        If (hi - lo) / stp > 2000 Then Return L
        Dim v As Double = Math.Ceiling(lo / stp - 0.000000001) * stp
        While v <= hi + stp * 0.000000001
            L.Add(v)
            v += stp
        End While
        Return L
    End Function

    ''' <summary>Arrow head with its tip at (x2, y2), for a shaft coming from (x1, y1).</summary>
    Private Sub DrawArrowHead(ByRef g As Graphics, ByVal P As Pen, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double, ByVal HeadSize As Double)
        Dim ang As Double = Math.Atan2(y2 - y1, x2 - x1)
        Dim a1 As Double = ang + Math.PI * 5 / 6
        Dim a2 As Double = ang - Math.PI * 5 / 6
        Dim pts() As PointF = {New PointF(CSng(x2), CSng(y2)),
                               New PointF(CSng(x2 + HeadSize * Math.Cos(a1)), CSng(y2 + HeadSize * Math.Sin(a1))),
                               New PointF(CSng(x2 + HeadSize * Math.Cos(a2)), CSng(y2 + HeadSize * Math.Sin(a2)))}
        Using br As New SolidBrush(P.Color)
            g.FillPolygon(br, pts)
        End Using
    End Sub

    '==============================================================================================
    ' Marks
    '==============================================================================================

    ''' <summary>
    ''' Mark of style D.MarkStyle and size D.MarkSize centred on (X, Y): outline in D.ForeColor, filled
    ''' with D.BackColor when D.UseBackColor.
    ''' </summary>
    Public Sub DrawMark(ByRef g As Graphics, ByVal X As Double, ByVal Y As Double, ByRef D As DataSeriesSettings)
        Dim s As Single = Math.Max(D.MarkSize, 1)
        Dim h As Single = s / 2
        Dim fc As Color = D.ForeColor
        If fc.IsEmpty Then fc = Color.Black
        Dim P As New Pen(fc)
        If Not D.MyPen Is Nothing Then P.Width = Math.Max(1, D.MyPen.Width / 2)
        Dim br As Brush = Nothing
        If D.UseBackColor Then br = New SolidBrush(D.BackColor)
        Dim xs As Single = CSng(X), ys As Single = CSng(Y)
        Select Case D.MarkStyle
            Case DSmarkStyle.NO_MARKER
            Case DSmarkStyle.CIRCLE
                If Not br Is Nothing Then g.FillEllipse(br, xs - h, ys - h, s, s)
                g.DrawEllipse(P, xs - h, ys - h, s, s)
            Case DSmarkStyle.SQUARE
                If Not br Is Nothing Then g.FillRectangle(br, xs - h, ys - h, s, s)
                g.DrawRectangle(P, xs - h, ys - h, s, s)
            Case DSmarkStyle.TRIANGLE
                Dim pts() As PointF = {New PointF(xs, ys - h), New PointF(xs + h, ys + h), New PointF(xs - h, ys + h)}
                If Not br Is Nothing Then g.FillPolygon(br, pts)
                g.DrawPolygon(P, pts)
            Case DSmarkStyle.DIAMOND
                Dim pts() As PointF = {New PointF(xs, ys - h), New PointF(xs + h, ys), New PointF(xs, ys + h), New PointF(xs - h, ys)}
                If Not br Is Nothing Then g.FillPolygon(br, pts)
                g.DrawPolygon(P, pts)
            Case DSmarkStyle.CROSS
                g.DrawLine(P, xs - h, ys, xs + h, ys)
                g.DrawLine(P, xs, ys - h, xs, ys + h)
            Case DSmarkStyle.X_CROSS
                g.DrawLine(P, xs - h, ys - h, xs + h, ys + h)
                g.DrawLine(P, xs - h, ys + h, xs + h, ys - h)
            Case Else
                ' star: five points
                Dim pts(9) As PointF
                For k As Integer = 0 To 9
                    Dim r As Single = If(k Mod 2 = 0, h, h / 2)
                    Dim a As Double = -Math.PI / 2 + k * Math.PI / 5
                    pts(k) = New PointF(CSng(xs + r * Math.Cos(a)), CSng(ys + r * Math.Sin(a)))
                Next
                If Not br Is Nothing Then g.FillPolygon(br, pts)
                g.DrawPolygon(P, pts)
        End Select
    End Sub

    ''' <summary>Printer twin of DrawMark; the Boolean, width and height are those of the page.</summary>
    Public Sub PrintMark(ByVal SetScales As Boolean, ByVal X As Double, ByVal Y As Double, ByVal MyWidth As Integer, ByVal MyHeight As Integer, ByRef D As DataSeriesSettings, ByRef ev As System.Drawing.Printing.PrintPageEventArgs)
        Dim g As Graphics = ev.Graphics
        DrawMark(g, X, Y, D)
    End Sub

    ''' <summary>
    ''' Small black mark of the given style (DSmarkStyle values) and size at (X, Y); Filled fills it.
    ''' </summary>
    Public Sub DrawSimpleMark(ByRef g As Graphics, ByVal X As Double, ByVal Y As Double, ByVal Style As Integer, ByVal Filled As Boolean, ByVal Size As Integer)
        Dim D As DataSeriesSettings
        DefaultSingleDataSeriesSettings(D, Color.Black)
        D.MarkStyle = Style
        D.MarkSize = Size
        D.UseBackColor = Filled
        D.BackColor = Color.Black
        DrawMark(g, X, Y, D)
    End Sub

    '==============================================================================================
    ' Leaders, arrows, dimensions, text
    '==============================================================================================

    ''' <summary>
    ''' Arrow whose head sits at (x1, y1), pulled back by MyOffset along THETA1, and whose tail runs
    ''' MyLength back along THETA1; MyTick is the head width. MyText is written at the tail (on a
    ''' white box when TextBackground). Screen twin of ModMain.DrawLeaderP.
    ''' </summary>
    Public Sub DrawLeader(ByRef g As Graphics, ByVal x1 As Double, ByVal y1 As Double, ByVal MyLength As Double,
                          ByVal THETA1 As Double, ByVal MyTick As Double, ByVal MyOffset As Double, ByVal MyText As String,
                          ByVal MyPen As Pen, ByVal MyFont As Font, Optional ByVal TextBackground As Boolean = False)
        Try
            If MyPen Is Nothing Then MyPen = Pens.Black
            Dim half As Double = MyTick / 2
            Dim XO As Double = x1 - MyOffset * Math.Cos(THETA1)
            Dim YO As Double = y1 - MyOffset * Math.Sin(THETA1)
            Dim X3 As Double = XO - MyLength * Math.Cos(THETA1)
            Dim Y3 As Double = YO - MyLength * Math.Sin(THETA1)
            ' the two barbs, half a tick across the shaft and half a tick back
            Dim Xb1 As Double = XO + half * Math.Sin(THETA1) - half * Math.Cos(THETA1)
            Dim Yb1 As Double = YO - half * Math.Cos(THETA1) - half * Math.Sin(THETA1)
            Dim Xb2 As Double = XO - half * Math.Sin(THETA1) - half * Math.Cos(THETA1)
            Dim Yb2 As Double = YO + half * Math.Cos(THETA1) - half * Math.Sin(THETA1)
            g.DrawLine(MyPen, CSng(XO), CSng(YO), CSng(X3), CSng(Y3))
            g.DrawLine(MyPen, CSng(XO), CSng(YO), CSng(Xb1), CSng(Yb1))
            g.DrawLine(MyPen, CSng(XO), CSng(YO), CSng(Xb2), CSng(Yb2))

            If MyText Is Nothing OrElse MyText.Trim = "" OrElse MyFont Is Nothing Then Exit Sub
            Dim SZ As SizeF = g.MeasureString(MyText, MyFont)
            Dim tx, ty As Double
            If Math.Abs(Math.Cos(THETA1)) > 0.995 Then
                ' horizontal shaft: text beside the tail, away from the head
                If XO > X3 Then tx = X3 - half - SZ.Width Else tx = X3 + half
                ty = Y3 - SZ.Height / 2
            Else
                tx = X3 - SZ.Width / 2
                If YO >= Y3 Then ty = Y3 - half - SZ.Height Else ty = Y3 + half
            End If
            If TextBackground Then g.FillRectangle(Brushes.White, CSng(tx), CSng(ty), SZ.Width, SZ.Height)
            Using br As New SolidBrush(MyPen.Color)
                g.DrawString(MyText, MyFont, br, CSng(tx), CSng(ty))
            End Using
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Angle marker centred on (x0, y0): an arc of radius MyOffset from THETA1 to THETA2 with a tick
    ''' (MyTick long) at each end and an arrow head at THETA2, MyText beyond the middle of the arc.
    ''' </summary>
    Public Sub DrawLeaderAngle(ByRef g As Graphics, ByVal x0 As Double, ByVal y0 As Double, ByVal THETA1 As Double, ByVal THETA2 As Double,
                               ByVal MyThickness As Integer, ByVal MyTick As Double, ByVal MyOffset As Double, ByVal MyText As String,
                               ByVal MyColor As Color, Optional ByVal MyFont As Font = Nothing)
        Try
            Dim PN As New Pen(MyColor)
            PN.Width = Math.Max(MyThickness, 1)
            Dim r As Double = Math.Max(MyOffset, 1)
            Dim a1 As Double = THETA1 * 180 / Math.PI
            Dim sweep As Double = (THETA2 - THETA1) * 180 / Math.PI
            If sweep <> 0 Then g.DrawArc(PN, CSng(x0 - r), CSng(y0 - r), CSng(2 * r), CSng(2 * r), CSng(a1), CSng(sweep))
            Dim h As Double = MyTick / 2
            For Each th As Double In New Double() {THETA1, THETA2}
                g.DrawLine(PN, CSng(x0 + (r - h) * Math.Cos(th)), CSng(y0 + (r - h) * Math.Sin(th)),
                           CSng(x0 + (r + h) * Math.Cos(th)), CSng(y0 + (r + h) * Math.Sin(th)))
            Next
            If sweep <> 0 Then
                ' head at THETA2, tangent to the arc in the sweep direction
                Dim sg As Double = Math.Sign(THETA2 - THETA1)
                Dim xe As Double = x0 + r * Math.Cos(THETA2), ye As Double = y0 + r * Math.Sin(THETA2)
                Dim xb As Double = xe + sg * Math.Sin(THETA2) * h, yb As Double = ye - sg * Math.Cos(THETA2) * h
                DrawArrowHead(g, PN, xb, yb, xe, ye, Math.Max(h, 4))
            End If
            If MyText Is Nothing OrElse MyText.Trim = "" Then Exit Sub
            If MyFont Is Nothing Then MyFont = New Font("Arial", 8)
            Dim tm As Double = (THETA1 + THETA2) / 2
            Dim SZ As SizeF = g.MeasureString(MyText, MyFont)
            Dim tx As Double = x0 + (r + MyTick) * Math.Cos(tm)
            Dim ty As Double = y0 + (r + MyTick) * Math.Sin(tm)
            If Math.Cos(tm) < 0 Then tx -= SZ.Width
            ty -= SZ.Height / 2
            Using br As New SolidBrush(MyColor)
                g.DrawString(MyText, MyFont, br, CSng(tx), CSng(ty))
            End Using
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Arrow from pixel (x1, y1) to pixel (x2, y2), head at (x2, y2), in colour C. MyText is written
    ''' at the start of the arrow with MyBrush, framed when DrawTextBox.
    ''' </summary>
    Public Sub Draw_Arrow_FromTo(ByRef g As Graphics, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double,
                                 ByVal MyText As String, ByVal DrawTextBox As Boolean, ByVal C As Color, ByVal MyFont As Font,
                                 ByVal MyBrush As Brush)
        Draw_ArrowCore(g, 1, 8, x1, y1, x2, y2, MyText, DrawTextBox, C, MyFont, MyBrush)
    End Sub

    ''' <summary>
    ''' Arrow from (x1, y1) to (x2, y2) with a pen MyWidth wide and a head HeadSize long (0: the
    ''' defaults 1 and 8). MyText is written at the start; DrawTextBox puts it on a framed white box.
    ''' </summary>
    Public Sub Draw_Arrow_FromToGR(ByRef g As Graphics, ByVal MyWidth As Integer, ByVal HeadSize As Integer, ByVal x1 As Double, ByVal y1 As Double,
                                   ByVal x2 As Double, ByVal y2 As Double, ByVal MyText As String, ByVal DrawTextBox As Boolean,
                                   ByVal C As Color, ByVal MyFont As Font)
        Draw_ArrowCore(g, If(MyWidth <= 0, 1, MyWidth), If(HeadSize <= 0, 8, HeadSize), x1, y1, x2, y2, MyText, DrawTextBox, C, MyFont, Nothing)
    End Sub

    Private Sub Draw_ArrowCore(ByRef g As Graphics, ByVal W As Single, ByVal Head As Double, ByVal x1 As Double, ByVal y1 As Double,
                               ByVal x2 As Double, ByVal y2 As Double, ByVal MyText As String, ByVal DrawTextBox As Boolean,
                               ByVal C As Color, ByVal MyFont As Font, ByVal MyBrush As Brush)
        Try
            Dim P As New Pen(C, W)
            Dim L As Double = Math.Sqrt((x2 - x1) ^ 2 + (y2 - y1) ^ 2)
            If L > 0 Then
                ' the shaft stops at the base of the head so a wide pen does not blunt the tip
                Dim f As Double = Math.Max(0, (L - Head * 0.8) / L)
                g.DrawLine(P, CSng(x1), CSng(y1), CSng(x1 + (x2 - x1) * f), CSng(y1 + (y2 - y1) * f))
                DrawArrowHead(g, P, x1, y1, x2, y2, Head)
            End If
            If MyText Is Nothing OrElse MyText.Trim = "" OrElse MyFont Is Nothing Then Exit Sub
            Dim SZ As SizeF = g.MeasureString(MyText, MyFont)
            Dim tx As Double = x1, ty As Double = y1 - SZ.Height / 2
            If x2 >= x1 Then tx = x1 - SZ.Width - 2 Else tx = x1 + 2
            If DrawTextBox Then
                g.FillRectangle(Brushes.White, CSng(tx), CSng(ty), SZ.Width, SZ.Height)
                g.DrawRectangle(P, CSng(tx), CSng(ty), SZ.Width, SZ.Height)
            End If
            If MyBrush Is Nothing Then MyBrush = New SolidBrush(C)
            g.DrawString(MyText, MyFont, MyBrush, CSng(tx), CSng(ty))
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Dimension line between pixels (x1, y1) and (x2, y2), drawn MyOffset pixels to one side
    ''' (Side -1 the other side), with extension lines, arrow heads at both ends and MyText at the
    ''' middle. When DP is given the outline is added to it (hit-testing) instead of being drawn.
    ''' </summary>
    Public Sub DrawDimension(ByRef g As Graphics, ByVal x1 As Double, ByVal y1 As Double, ByVal x2 As Double, ByVal y2 As Double,
                             ByVal MyOffset As Double, ByVal Side As Integer, ByVal MyText As String, ByVal C As Color,
                             ByVal MyFont As Font, Optional ByRef DP As Drawing2D.GraphicsPath = Nothing)
        Try
            Dim L As Double = Math.Sqrt((x2 - x1) ^ 2 + (y2 - y1) ^ 2)
            If L = 0 Then Exit Sub
            ' unit normal to the measured segment; side -1 flips it
            Dim nx As Double = -(y2 - y1) / L, ny As Double = (x2 - x1) / L
            If Side < 0 Then nx = -nx : ny = -ny
            Dim ax As Double = x1 + nx * MyOffset, ay As Double = y1 + ny * MyOffset
            Dim bx As Double = x2 + nx * MyOffset, by As Double = y2 + ny * MyOffset
            Dim ext As Double = 3
            If Not DP Is Nothing Then
                DP.AddLine(CSng(x1), CSng(y1), CSng(ax + nx * ext), CSng(ay + ny * ext))
                DP.AddLine(CSng(ax), CSng(ay), CSng(bx), CSng(by))
                DP.AddLine(CSng(bx + nx * ext), CSng(by + ny * ext), CSng(x2), CSng(y2))
                DP.CloseFigure()
                Exit Sub
            End If
            Dim P As New Pen(C)
            g.DrawLine(P, CSng(x1), CSng(y1), CSng(ax + nx * ext), CSng(ay + ny * ext))
            g.DrawLine(P, CSng(x2), CSng(y2), CSng(bx + nx * ext), CSng(by + ny * ext))
            g.DrawLine(P, CSng(ax), CSng(ay), CSng(bx), CSng(by))
            Dim head As Double = Math.Min(6, L / 3)
            DrawArrowHead(g, P, bx, by, ax, ay, head)
            DrawArrowHead(g, P, ax, ay, bx, by, head)
            If MyText Is Nothing OrElse MyText.Trim = "" OrElse MyFont Is Nothing Then Exit Sub
            Dim SZ As SizeF = g.MeasureString(MyText, MyFont)
            Dim mx As Double = (ax + bx) / 2 + nx * (SZ.Height / 2 + 1)
            Dim my As Double = (ay + by) / 2 + ny * (SZ.Height / 2 + 1)
            Dim ang As Double = Math.Atan2(by - ay, bx - ax) * 180 / Math.PI
            If ang > 90 Then ang -= 180
            If ang < -90 Then ang += 180
            Dim st As Drawing2D.GraphicsState = g.Save()
            g.TranslateTransform(CSng(mx), CSng(my))
            g.RotateTransform(CSng(ang))
            Using br As New SolidBrush(C)
                g.DrawString(MyText, MyFont, br, -SZ.Width / 2, -SZ.Height / 2)
            End Using
            g.Restore(st)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Angular dimension at the vertex (xc, yc) between the rays to (xa, ya) and (xb, yb): an arc of
    ''' radius MyRadius, ticks MyTick long, MyText MyTextOffset pixels beyond the arc. MyWidth is the
    ''' pen width.
    ''' </summary>
    Public Sub DrawDimensionAngle(ByRef g As Graphics, ByVal xa As Double, ByVal ya As Double, ByVal xc As Double, ByVal yc As Double,
                                  ByVal xb As Double, ByVal yb As Double, ByVal MyWidth As Integer, ByVal MyTick As Integer,
                                  ByVal MyRadius As Integer, ByVal MyText As String, ByVal C As Color)
        Dim t1 As Double = Math.Atan2(ya - yc, xa - xc)
        Dim t2 As Double = Math.Atan2(yb - yc, xb - xc)
        ' the smaller of the two angles between the rays
        If t2 - t1 > Math.PI Then t2 -= 2 * Math.PI
        If t1 - t2 > Math.PI Then t2 += 2 * Math.PI
        DrawLeaderAngle(g, xc, yc, t1, t2, MyWidth, MyTick, MyRadius, MyText, C, New Font("Arial", 8))
    End Sub

    ''' <summary>MyText drawn at (X, Y) rotated by Angle degrees (clockwise on screen).</summary>
    Public Sub DrawRotatedText(ByRef g As Graphics, ByVal MyText As String, ByVal Angle As Double, ByVal X As Single, ByVal Y As Single,
                               ByVal MyFont As Font, ByVal MyBrush As SolidBrush)
        Dim st As Drawing2D.GraphicsState = g.Save()
        Try
            g.TranslateTransform(X, Y)
            g.RotateTransform(CSng(Angle))
            g.DrawString(MyText, MyFont, MyBrush, 0, 0)
        Finally
            g.Restore(st)
        End Try
    End Sub

    ''' <summary>
    ''' MyText in the rectangle (X, Y, W, H), centred; a height of 0 is the text height. DrawFrame
    ''' draws the rectangle with MyPen; Align 0 centres, 1 aligns left, 2 right.
    ''' </summary>
    Public Sub DrawStringRectangle(ByRef g As Graphics, ByVal MyText As String, ByVal X As Integer, ByVal Y As Integer, ByVal H As Integer,
                                   ByVal W As Integer, ByVal Align As Integer, ByVal Margin As Integer, ByVal DrawFrame As Boolean,
                                   ByVal MyFont As Font, ByVal MyBrush As Brush, ByVal MyPen As Pen)
        Dim SZ As SizeF = g.MeasureString(MyText, MyFont)
        If H <= 0 Then H = CInt(SZ.Height)
        If W <= 0 Then W = CInt(SZ.Width)
        Dim R As New RectangleF(X + Margin, Y + Margin, W - 2 * Margin, H - 2 * Margin)
        Dim SF As New StringFormat
        SF.LineAlignment = StringAlignment.Center
        Select Case Align
            Case 1 : SF.Alignment = StringAlignment.Near
            Case 2 : SF.Alignment = StringAlignment.Far
            Case Else : SF.Alignment = StringAlignment.Center
        End Select
        If DrawFrame And Not MyPen Is Nothing Then g.DrawRectangle(MyPen, X, Y, W, H)
        g.DrawString(MyText, MyFont, MyBrush, R, SF)
    End Sub


    '==============================================================================================
    ' Axes
    '==============================================================================================

    ''' <summary>
    ''' Axes, grids, ticks, tick labels and titles of GR, origin pixel (Xo, Yo); the plot spans
    ''' (Xmax - Xmin) * ScaleX by (Ymax - Ymin) * ScaleY pixels.
    ''' </summary>
    Public Sub DrawGraphAxes(ByRef g As Graphics, ByVal Xo As Integer, ByVal Yo As Integer, ByRef GR As GraphSetting, ByVal MyFontTitle As Font, ByVal MyFont As Font)
        Dim W As Double = Math.Abs(GR.Xmax - GR.Xmin) * GR.ScaleX
        If GR.LogScaleX And GR.Xmin > 0 And GR.Xmax > 0 Then W = (Math.Log10(GR.Xmax) - Math.Log10(GR.Xmin)) * GR.ScaleX
        Dim H As Double = Math.Abs(GR.Ymax - GR.Ymin) * GR.ScaleY
        DrawAxesCore(g, Xo, Yo, W, H, GR, MyFontTitle, MyFont, True, True)
    End Sub

    ''' <summary>
    ''' Axes of GR over the box that starts at (Xo, Yo) and is MyWidth by MyHeight pixels (plan views:
    ''' the world scales of GR are kept, the axes follow the box edges).
    ''' </summary>
    Public Sub DrawGraphAxesGR(ByRef g As Graphics, ByVal MyWidth As Integer, ByVal MyHeight As Integer, ByVal Xo As Integer, ByVal Yo As Integer, ByRef GR As GraphSetting, ByVal MyFontTitle As Font, ByVal MyFont As Font)
        Dim G2 As GraphSetting = GR
        ' the world range shown by the box
        If GR.ScaleX > 0 Then
            If GR.ReverseX Then G2.Xmin = GR.Xmax - MyWidth / GR.ScaleX Else G2.Xmax = GR.Xmin + MyWidth / GR.ScaleX
        End If
        If GR.ScaleY > 0 Then
            If GR.ReverseY Then G2.Ymin = GR.Ymax - MyHeight / GR.ScaleY Else G2.Ymax = GR.Ymin + MyHeight / GR.ScaleY
        End If
        DrawAxesCore(g, Xo, Yo, MyWidth, MyHeight, G2, MyFontTitle, MyFont, True, True)
    End Sub

    ''' <summary>
    ''' Printer twin of DrawGraphAxes. SetScales first fits GR into the page box (SetDrawingScales with
    ''' MyWidth, MyHeight and the origin Xo, Yo); otherwise the scales of GR are used as they are.
    ''' </summary>
    Public Sub PrintGraphAxes(ByVal SetScales As Boolean, ByVal Xo As Integer, ByVal Yo As Integer, ByVal MyWidth As Integer, ByVal MyHeight As Integer, ByRef GR As GraphSetting, ByRef ev As System.Drawing.Printing.PrintPageEventArgs)
        If SetScales Then SetDrawingScales(GR, MyWidth, MyHeight, Xo, Yo)
        Dim f1 As New Font("Arial", 9, FontStyle.Bold)
        Dim f2 As New Font("Arial", 8)
        DrawGraphAxes(ev.Graphics, Xo, Yo, GR, f1, f2)
    End Sub

    ''' <summary>
    ''' Only the X axis of GR: a line from (Xo, Yo) (Xmax - Xmin) * ScaleX long with ticks, labels
    ''' and the X title below (the stacked result axes above the section).
    ''' </summary>
    Public Sub DrawXAxis(ByRef g As Graphics, ByVal Xo As Integer, ByVal Yo As Integer, ByRef GR As GraphSetting, ByVal MyFontTitle As Font, ByVal MyFont As Font)
        Dim W As Double = Math.Abs(GR.Xmax - GR.Xmin) * GR.ScaleX
        DrawAxisX(g, Xo, Yo, W, GR, MyFontTitle, MyFont, False, 0)
    End Sub

    ''' <summary>Printer twin of DrawXAxis.</summary>
    Public Sub DrawXAxisP(ByRef ev As System.Drawing.Printing.PrintPageEventArgs, ByVal Xo As Integer, ByVal Yo As Integer, ByRef GR As GraphSetting, ByVal MyWidth As Integer, ByVal MyHeight As Integer)
        Dim W As Double = Math.Abs(GR.Xmax - GR.Xmin) * GR.ScaleX
        DrawAxisX(ev.Graphics, Xo, Yo, W, GR, New Font("Arial", 8, FontStyle.Bold), New Font("Arial", 7), False, 0)
    End Sub

    ''' <summary>
    ''' Axes with a logarithmic X (decades from Xmin to Xmax). The scales are set from the box: X
    ''' pixels per decade over MyWidth - Xo - Xsp, Y over MyHeight - Yo - Ysp; they are stored in GR
    ''' and returned in ScX, ScY.
    ''' </summary>
    Public Sub DrawAxes_Xlog(ByRef g As Graphics, ByRef ScX As Double, ByRef ScY As Double, ByVal Xo As Integer, ByVal Yo As Integer, ByRef GR As GraphSetting, ByVal MyWidth As Integer, ByVal MyHeight As Integer, ByVal Xsp As Integer, ByVal Ysp As Integer)
        GR.LogScaleX = True
        If GR.Xmin <= 0 Then GR.Xmin = 1
        If GR.Xmax <= GR.Xmin Then GR.Xmax = GR.Xmin * 10
        ScX = (MyWidth - Xo - Xsp) / (Math.Log10(GR.Xmax) - Math.Log10(GR.Xmin))
        ScY = (MyHeight - Yo - Ysp) / (GR.Ymax - GR.Ymin)
        GR.ScaleX = ScX
        GR.ScaleY = ScY
        DrawGraphAxes(g, Xo, Yo, GR, New Font("Arial", 9, FontStyle.Bold), New Font("Arial", 8))
    End Sub

    Private Sub DrawAxesCore(ByRef g As Graphics, ByVal Xo As Double, ByVal Yo As Double, ByVal W As Double, ByVal H As Double, ByRef GR As GraphSetting,
                             ByVal MyFontTitle As Font, ByVal MyFont As Font, ByVal DoX As Boolean, ByVal DoY As Boolean)
        If MyFont Is Nothing Then MyFont = New Font("Arial", 8)
        If MyFontTitle Is Nothing Then MyFontTitle = MyFont
        Dim ypix As Double = Yo + H       ' the X axis runs along the bottom
        If GR.CrossY_X <> 0 Then ypix = GR.ToPixelY(Yo, GR.CrossY_X)
        Dim xpix As Double = Xo           ' the Y axis runs along the left side
        If GR.CrossX_Y <> 0 Then xpix = GR.ToPixelX(Xo, GR.CrossX_Y)
        ' grids first so that the axes sit on top of them
        Dim stpX As Double = If(GR.MajorGridX > 0, GR.MajorGridX, NiceStep(GR.Xmax - GR.Xmin))
        Dim stpY As Double = If(GR.MajorGridY > 0, GR.MajorGridY, NiceStep(GR.Ymax - GR.Ymin))
        If GR.UseMinorGridX And GR.MinorGridX > 0 And Not GR.LogScaleX Then
            For Each v As Double In GridValues(GR.Xmin, GR.Xmax, GR.MinorGridX)
                Dim px As Single = CSng(GR.ToPixelX(Xo, v))
                g.DrawLine(SafePen(GR.MinorGridPenX, Color.LightGray), px, CSng(Yo), px, CSng(Yo + H))
            Next
        End If
        If GR.UseMinorGridY And GR.MinorGridY > 0 Then
            For Each v As Double In GridValues(GR.Ymin, GR.Ymax, GR.MinorGridY)
                Dim py As Single = CSng(GR.ToPixelY(Yo, v))
                g.DrawLine(SafePen(GR.MinorGridPenY, Color.LightGray), CSng(Xo), py, CSng(Xo + W), py)
            Next
        End If
        If GR.UseMajorGridX Then
            For Each v As Double In XTickValues(GR, stpX)
                Dim px As Single = CSng(GR.ToPixelX(Xo, v))
                g.DrawLine(SafePen(GR.MajorGridPenX, Color.Gray), px, CSng(Yo), px, CSng(Yo + H))
            Next
        End If
        If GR.UseMajorGridY Then
            For Each v As Double In GridValues(GR.Ymin, GR.Ymax, stpY)
                Dim py As Single = CSng(GR.ToPixelY(Yo, v))
                g.DrawLine(SafePen(GR.MajorGridPenY, Color.Gray), CSng(Xo), py, CSng(Xo + W), py)
            Next
        End If
        If DoX Then DrawAxisX(g, Xo, ypix, W, GR, MyFontTitle, MyFont, True, H)
        If DoY Then
            Dim P As Pen = SafePen(GR.YaxisPen, Color.Black)
            g.DrawLine(P, CSng(xpix), CSng(Yo), CSng(xpix), CSng(Yo + H))
            Dim tk As Integer = If(GR.TickSizeY > 0, GR.TickSizeY, 5)
            Dim tkm As Integer = If(GR.TickSizeYmin > 0, GR.TickSizeYmin, Math.Max(tk \ 2, 2))
            If GR.UseMinorTickY And GR.MinorGridY > 0 Then
                For Each v As Double In GridValues(GR.Ymin, GR.Ymax, GR.MinorGridY)
                    Dim py As Single = CSng(GR.ToPixelY(Yo, v))
                    g.DrawLine(P, CSng(xpix - tkm), py, CSng(xpix), py)
                Next
            End If
            Dim maxW As Single = 0
            For Each v As Double In GridValues(GR.Ymin, GR.Ymax, stpY)
                Dim py As Single = CSng(GR.ToPixelY(Yo, v))
                If GR.UseMajorTickY Then g.DrawLine(P, CSng(xpix - tk), py, CSng(xpix), py)
                Dim s As String = AxisLabel(v)
                Dim SZ As SizeF = g.MeasureString(s, MyFont)
                maxW = Math.Max(maxW, SZ.Width)
                g.DrawString(s, MyFont, Brushes.Black, CSng(xpix - tk - 2 - SZ.Width), py - SZ.Height / 2)
            Next
            If Not GR.Ytitle Is Nothing AndAlso GR.Ytitle.Trim <> "" Then
                Dim SZ As SizeF = g.MeasureString(GR.Ytitle, MyFontTitle)
                Dim st As Drawing2D.GraphicsState = g.Save()
                g.TranslateTransform(CSng(xpix - tk - 4 - maxW - SZ.Height), CSng(Yo + H / 2 + SZ.Width / 2))
                g.RotateTransform(-90)
                g.DrawString(GR.Ytitle, MyFontTitle, Brushes.Black, 0, 0)
                g.Restore(st)
            End If
        End If
    End Sub

    Private Function XTickValues(ByRef GR As GraphSetting, ByVal stp As Double) As List(Of Double)
        If GR.LogScaleX And GR.Xmin > 0 And GR.Xmax > 0 Then
            Dim L As New List(Of Double)
            Dim d As Double = 10 ^ Math.Floor(Math.Log10(GR.Xmin))
            While d <= GR.Xmax * 1.000001
                If d >= GR.Xmin * 0.999999 Then L.Add(d)
                d *= 10
            End While
            Return L
        End If
        Return GridValues(GR.Xmin, GR.Xmax, stp)
    End Function

    Private Sub DrawAxisX(ByRef g As Graphics, ByVal Xo As Double, ByVal ypix As Double, ByVal W As Double, ByRef GR As GraphSetting,
                          ByVal MyFontTitle As Font, ByVal MyFont As Font, ByVal InGraph As Boolean, ByVal H As Double)
        If MyFont Is Nothing Then MyFont = New Font("Arial", 8)
        If MyFontTitle Is Nothing Then MyFontTitle = MyFont
        Dim P As Pen = SafePen(GR.XaxisPen, Color.Black)
        g.DrawLine(P, CSng(Xo), CSng(ypix), CSng(Xo + W), CSng(ypix))
        Dim tk As Integer = If(GR.TickSizeX > 0, GR.TickSizeX, 5)
        Dim tkm As Integer = If(GR.TickSizeXmin > 0, GR.TickSizeXmin, Math.Max(tk \ 2, 2))
        Dim stp As Double = If(GR.MajorGridX > 0, GR.MajorGridX, NiceStep(GR.Xmax - GR.Xmin))
        If GR.UseMinorTickX And GR.MinorGridX > 0 And Not GR.LogScaleX Then
            For Each v As Double In GridValues(GR.Xmin, GR.Xmax, GR.MinorGridX)
                Dim px As Single = CSng(GR.ToPixelX(Xo, v))
                g.DrawLine(P, px, CSng(ypix), px, CSng(ypix + tkm))
            Next
        End If
        Dim hText As Single = 0
        Dim lastRight As Single = Single.MinValue
        For Each v As Double In XTickValues(GR, stp)
            Dim px As Single = CSng(GR.ToPixelX(Xo, v))
            If GR.UseMajorTickX Then g.DrawLine(P, px, CSng(ypix), px, CSng(ypix + tk))
            Dim s As String = AxisLabel(v)
            Dim SZ As SizeF = g.MeasureString(s, MyFont)
            hText = Math.Max(hText, SZ.Height)
            ' labels that would overlap the previous one are left out
            If px - SZ.Width / 2 > lastRight + 2 Then
                g.DrawString(s, MyFont, Brushes.Black, px - SZ.Width / 2, CSng(ypix + tk + 1))
                lastRight = px + SZ.Width / 2
            End If
        Next
        If Not GR.Xtitle Is Nothing AndAlso GR.Xtitle.Trim <> "" Then
            Dim SZ As SizeF = g.MeasureString(GR.Xtitle, MyFontTitle)
            g.DrawString(GR.Xtitle, MyFontTitle, Brushes.Black, CSng(Xo + W / 2 - SZ.Width / 2), CSng(ypix + tk + 2 + hText))
        End If
    End Sub

    '==============================================================================================
    ' Data series
    '==============================================================================================

    Private Function GraphicsOf(ByVal target As Object) As Graphics
        If TypeOf target Is Graphics Then Return DirectCast(target, Graphics)
        If TypeOf target Is System.Drawing.Printing.PrintPageEventArgs Then Return DirectCast(target, System.Drawing.Printing.PrintPageEventArgs).Graphics
        If TypeOf target Is PaintEventArgs Then Return DirectCast(target, PaintEventArgs).Graphics
        ' a window passed as the target (the result diagram form) is drawn on directly
        If TypeOf target Is Control Then Return DirectCast(target, Control).CreateGraphics()
        Return Nothing
    End Function

    ''' <summary>
    ''' The polyline of points 0..n of X(), Y() (world) with the series settings D: line (when
    ''' D.UseLine or D.AutoLine), fill down to the X axis (D.FillSeries), marks and value labels.
    ''' target is a Graphics or a PrintPageEventArgs.
    ''' </summary>
    Public Sub DrawDataSeries(ByRef target As Object, ByVal Xo As Integer, ByVal Yo As Integer, ByRef D As DataSeriesSettings, ByRef GR As GraphSetting,
                              ByRef X() As Double, ByRef Y() As Double, ByVal n As Integer, ByVal MyFont As Font)
        Dim g As Graphics = GraphicsOf(target)
        If g Is Nothing Or X Is Nothing Or Y Is Nothing Then Exit Sub
        If n < 0 Or n > X.GetUpperBound(0) Then n = Math.Min(X.GetUpperBound(0), Y.GetUpperBound(0))
        Dim pts(n) As PointF
        For i As Integer = 0 To n
            pts(i) = New PointF(CSng(GR.ToPixelX(Xo, X(i))), CSng(GR.ToPixelY(Yo, Y(i))))
        Next
        DrawSeriesPoints(g, pts, X, Y, D, GR, Xo, Yo, MyFont, 1, 255)
    End Sub

    ''' <summary>Same for an array of Dpoint (ground surfaces, boring lines); n = -1 takes them all.</summary>
    Public Sub DrawDataSeries(ByRef g As Graphics, ByVal Xo As Integer, ByVal Yo As Integer, ByRef D As DataSeriesSettings, ByRef GR As GraphSetting,
                              ByRef PT() As Dpoint, ByVal n As Integer, ByVal MyFont As Font,
                              Optional ByVal PenFactor As Double = 1, Optional ByVal UseTransparent As Boolean = False, Optional ByVal TransparentLevel As Integer = 255)
        If PT Is Nothing Then Exit Sub
        If n < 0 Or n > PT.GetUpperBound(0) Then n = PT.GetUpperBound(0)
        If n < 0 Then Exit Sub
        Dim X(n) As Double, Y(n) As Double
        Dim pts(n) As PointF
        For i As Integer = 0 To n
            X(i) = PT(i).X : Y(i) = PT(i).Y
            pts(i) = New PointF(CSng(GR.ToPixelX(Xo, X(i))), CSng(GR.ToPixelY(Yo, Y(i))))
        Next
        DrawSeriesPoints(g, pts, X, Y, D, GR, Xo, Yo, MyFont, PenFactor, If(UseTransparent, Math.Max(0, Math.Min(255, TransparentLevel)), 255))
    End Sub

    ''' <summary>
    ''' Series in a graph box (Clough charts): the scales of GR are used; when they are not set yet
    ''' they are fitted to the box MyWidth x MyHeight with Xsp right and Ysp bottom margins.
    ''' </summary>
    Public Sub DrawDataSeriesGR(ByRef g As Graphics, ByVal MyWidth As Integer, ByVal MyHeight As Integer, ByVal Xo As Integer, ByVal Yo As Integer,
                                ByRef D As DataSeriesSettings, ByRef GR As GraphSetting, ByRef X() As Double, ByRef Y() As Double, ByVal n As Integer,
                                ByVal Xsp As Integer, ByVal Ysp As Integer, ByVal MyFont As Font)
        If GR.ScaleX = 0 Or GR.ScaleY = 0 Then SetDrawingScales(GR, MyWidth - Xsp, MyHeight - Ysp, Xo, Yo)
        DrawDataSeries(g, Xo, Yo, D, GR, X, Y, n, MyFont)
    End Sub

    ''' <summary>Printer twin of DrawDataSeries; SetScales as in PrintGraphAxes.</summary>
    Public Sub PrintDataSeries(ByVal SetScales As Boolean, ByVal Xo As Integer, ByVal Yo As Integer, ByVal MyWidth As Integer, ByVal MyHeight As Integer,
                               ByRef D As DataSeriesSettings, ByRef GR As GraphSetting, ByRef X() As Double, ByRef Y() As Double, ByVal n As Integer,
                               ByRef ev As System.Drawing.Printing.PrintPageEventArgs)
        If SetScales Then SetDrawingScales(GR, MyWidth, MyHeight, Xo, Yo)
        DrawDataSeries(ev, Xo, Yo, D, GR, X, Y, n, New Font("Arial", 7))
    End Sub

    ''' <summary>
    ''' Labels the points of a series where the value changes (the first point of every run of equal
    ''' values), rounded to iRound decimals.
    ''' </summary>
    Public Sub DrawDataSeries_ChangeVals(ByRef g As Graphics, ByVal Xo As Integer, ByVal Yo As Integer, ByRef D As DataSeriesSettings, ByRef GR As GraphSetting,
                                         ByRef X() As Double, ByRef Y() As Double, ByVal n As Integer, ByVal iRound As Integer, ByVal MyFont As Font)
        If X Is Nothing Or Y Is Nothing Then Exit Sub
        n = Math.Min(n, Math.Min(X.GetUpperBound(0), Y.GetUpperBound(0)))
        Dim br As New SolidBrush(If(D.ForeColor.IsEmpty, Color.Black, D.ForeColor))
        Dim lastY As Single = Single.MinValue
        For i As Integer = 0 To n
            If i = 0 OrElse Math.Round(X(i), iRound) <> Math.Round(X(i - 1), iRound) Then
                Dim px As Single = CSng(GR.ToPixelX(Xo, X(i))), py As Single = CSng(GR.ToPixelY(Yo, Y(i)))
                Dim s As String = Math.Round(X(i), iRound).ToString
                Dim SZ As SizeF = g.MeasureString(s, MyFont)
                If Math.Abs(py - lastY) >= SZ.Height Then
                    g.DrawString(s, MyFont, br, If(X(i) < 0, px - SZ.Width - 2, px + 2), py - SZ.Height / 2)
                    lastY = py
                End If
            End If
        Next
    End Sub

    ''' <summary>Printer twin of DrawDataSeries_ChangeVals; SetScales as in PrintGraphAxes.</summary>
    Public Sub DrawDataSeries_ChangeValsP(ByRef ev As System.Drawing.Printing.PrintPageEventArgs, ByVal Xo As Integer, ByVal Yo As Integer, ByRef D As DataSeriesSettings, ByRef GR As GraphSetting,
                                          ByRef X() As Double, ByRef Y() As Double, ByVal n As Integer, ByVal iRound As Integer, ByVal SetScales As Boolean,
                                          ByVal MyWidth As Integer, ByVal MyHeight As Integer)
        If SetScales Then SetDrawingScales(GR, MyWidth, MyHeight, Xo, Yo)
        DrawDataSeries_ChangeVals(ev.Graphics, Xo, Yo, D, GR, X, Y, n, iRound, New Font("Arial", 7))
    End Sub

    Private Sub DrawSeriesPoints(ByRef g As Graphics, ByRef pts() As PointF, ByRef X() As Double, ByRef Y() As Double, ByRef D As DataSeriesSettings,
                                 ByRef GR As GraphSetting, ByVal Xo As Double, ByVal Yo As Double, ByVal MyFont As Font,
                                 ByVal PenFactor As Double, ByVal Alpha As Integer)
        Dim n As Integer = pts.GetUpperBound(0)
        If n < 0 Then Exit Sub
        Dim basePen As Pen = SeriesPen(D)
        Dim P As Pen = CType(basePen.Clone, Pen)
        If PenFactor > 0 Then P.Width = CSng(basePen.Width * PenFactor)
        If Alpha < 255 Then P.Color = Color.FromArgb(Alpha, P.Color)
        If D.FillSeries And n >= 1 Then
            ' area between the series and the horizontal axis
            Dim yb As Single = CSng(GR.ToPixelY(Yo, Math.Max(GR.Ymin, Math.Min(GR.Ymax, 0))))
            Dim poly As New List(Of PointF)(pts)
            poly.Add(New PointF(pts(n).X, yb))
            poly.Add(New PointF(pts(0).X, yb))
            Dim fb As Color = If(D.MyFillBrush Is Nothing, Color.FromArgb(60, P.Color), D.MyFillBrush.Color)
            If Alpha < 255 Then fb = Color.FromArgb(Math.Min(fb.A, Alpha), fb)
            Using br As New SolidBrush(fb)
                g.FillPolygon(br, poly.ToArray)
            End Using
        End If
        If (D.UseLine Or D.AutoLine) And n >= 1 Then g.DrawLines(P, pts)
        If D.MarkStyle > 0 Then
            For i As Integer = 0 To n
                DrawMark(g, pts(i).X, pts(i).Y, D)
            Next
        End If
        If (D.ShowXvalues Or D.ShowYvalues) And Not MyFont Is Nothing Then
            Dim br As New SolidBrush(If(D.ForeColor.IsEmpty, Color.Black, D.ForeColor))
            For i As Integer = 0 To n
                Dim s As String
                If D.ShowXvalues And D.ShowYvalues Then
                    s = "(" & Math.Round(X(i), 2) & "," & Math.Round(Y(i), 2) & ")"
                ElseIf D.ShowYvalues Then
                    s = Math.Round(Y(i), 2).ToString
                Else
                    s = Math.Round(X(i), 2).ToString
                End If
                Dim SZ As SizeF = g.MeasureString(s, MyFont)
                If D.UseBackColor Then
                    Using bb As New SolidBrush(D.BackColor)
                        g.FillRectangle(bb, pts(i).X - SZ.Width / 2, pts(i).Y - SZ.Height - 2, SZ.Width, SZ.Height)
                    End Using
                End If
                g.DrawString(s, MyFont, br, pts(i).X - SZ.Width / 2, pts(i).Y - SZ.Height - 2)
            Next
        End If
    End Sub

    '==============================================================================================
    ' Legends
    '==============================================================================================

    ''' <summary>
    ''' Legend box of the series D(): one row per series with a line sample, its mark and its title.
    ''' (X, Y) is the top-left corner; AlignRight puts the box's right edge at X instead;
    ''' AlignBottom its bottom edge at Y. Only series i with Visible(i) (when given) are listed.
    ''' </summary>
    Private Sub LegendCore(ByRef g As Graphics, ByVal X As Double, ByVal Y As Double, ByRef D() As DataSeriesSettings, ByVal Visible() As Boolean,
                           ByVal AlignRight As Boolean, ByVal AlignBottom As Boolean, ByVal MyFont As Font, ByVal UseShort As Boolean)
        If D Is Nothing Then Exit Sub
        If MyFont Is Nothing Then MyFont = New Font("Arial", 8)
        Dim rows As New List(Of Integer)
        Dim wMax As Single = 0, hRow As Single = 0
        For i As Integer = 0 To D.GetUpperBound(0)
            If Not Visible Is Nothing Then
                If i > Visible.GetUpperBound(0) OrElse Not Visible(i) Then Continue For
            End If
            Dim t As String = If(UseShort AndAlso Not String.IsNullOrEmpty(D(i).ShortTitle), D(i).ShortTitle, D(i).Title)
            If t Is Nothing OrElse t.Trim = "" Then Continue For
            rows.Add(i)
            Dim SZ As SizeF = g.MeasureString(t, MyFont)
            wMax = Math.Max(wMax, SZ.Width)
            hRow = Math.Max(hRow, SZ.Height)
        Next
        If rows.Count = 0 Then Exit Sub
        Dim sample As Single = 30
        Dim bw As Single = sample + 12 + wMax, bh As Single = rows.Count * (hRow + 2) + 4
        Dim x0 As Single = CSng(If(AlignRight, X - bw, X))
        Dim y0 As Single = CSng(If(AlignBottom, Y - bh, Y))
        g.FillRectangle(Brushes.White, x0, y0, bw, bh)
        g.DrawRectangle(Pens.Black, x0, y0, bw, bh)
        Dim yy As Single = y0 + 3
        For Each i As Integer In rows
            Dim t As String = If(UseShort AndAlso Not String.IsNullOrEmpty(D(i).ShortTitle), D(i).ShortTitle, D(i).Title)
            Dim ym As Single = yy + hRow / 2
            g.DrawLine(SeriesPen(D(i)), x0 + 4, ym, x0 + 4 + sample, ym)
            If D(i).MarkStyle > 0 Then DrawMark(g, x0 + 4 + sample / 2, ym, D(i))
            g.DrawString(t, MyFont, Brushes.Black, x0 + 8 + sample, yy)
            yy += hRow + 2
        Next
    End Sub

    ''' <summary>Legend of the graph GR at (Xo, Yo): top right of the plot, or per GR.LegendLocate.</summary>
    Public Sub DrawLegend(ByRef g As Graphics, ByVal Xo As Integer, ByVal Yo As Integer, ByRef GR As GraphSetting, ByRef D() As DataSeriesSettings, ByVal MyWidth As Integer, ByVal MyHeight As Integer)
        Dim right As Double = Xo + Math.Abs(GR.Xmax - GR.Xmin) * GR.ScaleX
        Dim bottom As Double = Yo + Math.Abs(GR.Ymax - GR.Ymin) * GR.ScaleY
        Select Case GR.LegendLocate
            Case MOD_GRAPHICS.LegendLocateE.DownRight
                LegendCore(g, right - 10, bottom - 10, D, Nothing, True, True, Nothing, False)
            Case MOD_GRAPHICS.LegendLocateE.UpLeft
                LegendCore(g, Xo + 10, Yo + 10, D, Nothing, False, False, Nothing, False)
            Case MOD_GRAPHICS.LegendLocateE.DownLeft
                LegendCore(g, Xo + 10, bottom - 10, D, Nothing, False, True, Nothing, False)
            Case Else
                LegendCore(g, right - 10, Yo + 10, D, Nothing, True, False, Nothing, False)
        End Select
    End Sub

    ''' <summary>Legend with its top-left corner at the pixel (Xl, Yl).</summary>
    Public Sub DrawLegendAtXY(ByRef g As Graphics, ByVal Xo As Integer, ByVal Yo As Integer, ByRef GR As GraphSetting, ByRef D() As DataSeriesSettings, ByVal Xl As Integer, ByVal Yl As Integer)
        LegendCore(g, Xl, Yl, D, Nothing, False, False, Nothing, False)
    End Sub

    ''' <summary>Printer twin of DrawLegendAtXY.</summary>
    Public Sub DrawLegendAtXYP(ByRef ev As System.Drawing.Printing.PrintPageEventArgs, ByVal Xo As Integer, ByVal Yo As Integer, ByRef GR As GraphSetting, ByRef D() As DataSeriesSettings,
                               ByVal Xl As Integer, ByVal Yl As Integer, ByVal MyWidth As Integer, ByVal MyHeight As Integer)
        LegendCore(ev.Graphics, Xl, Yl, D, Nothing, False, False, New Font("Arial", 7), False)
    End Sub

    ''' <summary>
    ''' Legend of the result series shown: only D(i) with Visible(i). UseShortTitles lists the short
    ''' titles; AlignRight anchors the box's right edge at Xl; AlignBottom its bottom at Yl.
    ''' </summary>
    Public Sub DrawLegendAtXY_Custom(ByRef g As Graphics, ByVal Xo As Integer, ByVal Yo As Integer, ByRef GR As GraphSetting, ByRef D() As DataSeriesSettings,
                                     ByVal Xl As Integer, ByVal Yl As Integer, ByRef Visible() As Boolean, ByVal UseShortTitles As Boolean,
                                     ByVal AlignRight As Boolean, ByVal AlignBottom As Boolean, ByVal MyFont As Font)
        LegendCore(g, Xl, Yl, D, Visible, AlignRight, AlignBottom, MyFont, UseShortTitles)
    End Sub

    ''' <summary>Printer twin of DrawLegend; SetScales as in PrintGraphAxes.</summary>
    Public Sub PrintLegend(ByVal SetScales As Boolean, ByVal Xo As Integer, ByVal Yo As Integer, ByVal MyWidth As Integer, ByVal MyHeight As Integer,
                           ByRef GR As GraphSetting, ByRef D() As DataSeriesSettings, ByRef ev As System.Drawing.Printing.PrintPageEventArgs)
        If SetScales Then SetDrawingScales(GR, MyWidth, MyHeight, Xo, Yo)
        Dim right As Double = Xo + Math.Abs(GR.Xmax - GR.Xmin) * GR.ScaleX
        LegendCore(ev.Graphics, right - 10, Yo + 10, D, Nothing, True, False, New Font("Arial", 7), False)
    End Sub

    '==============================================================================================
    ' Tables (T(column, row))
    '==============================================================================================

    ''' <summary>
    ''' Draws the table T(column, row) and returns its height in pixels (title included). Rows
    ''' 0..HeaderRows-1 are headers (bold, shaded); rows up to LastRow are drawn (all rows when
    ''' LastRow does not lie after the headers or beyond the table). TableWidth 0 sizes the columns to
    ''' their text, otherwise they are spread over TableWidth. Anchor: 0 (X, Y) is the top-left corner,
    ''' 1 top-right, 2 bottom-right, 3 bottom-left.
    ''' </summary>
    Private Function TableCore(ByRef g As Graphics, ByVal DrawGrid As Boolean, ByVal HeaderRows As Integer, ByVal LastRow As Integer, ByVal LineWidth As Integer,
                               ByVal X As Double, ByVal Y As Double, ByRef T(,) As String, ByVal ShowTitle As Boolean, ByVal Title As String,
                               ByVal TableWidth As Integer, ByVal FontTitle As Font, ByVal FontCells As Font, ByVal BackColor As Color,
                               ByVal RowBrushes() As Brush, ByVal FontColor As Color, ByVal Anchor As Integer) As Integer
        If T Is Nothing Then Return 0
        Dim nC As Integer = T.GetUpperBound(0), nR As Integer = T.GetUpperBound(1)
        If LastRow >= HeaderRows And LastRow <= nR And LastRow > 0 Then nR = LastRow
        Dim FontHead As New Font(FontCells, FontStyle.Bold)
        Dim colW(nC) As Single
        Dim rowH As Single = 0
        For c As Integer = 0 To nC
            For r As Integer = 0 To nR
                Dim s As String = If(T(c, r), "")
                Dim SZ As SizeF = g.MeasureString(s, If(r < HeaderRows, FontHead, FontCells))
                colW(c) = Math.Max(colW(c), SZ.Width + 6)
                rowH = Math.Max(rowH, SZ.Height + 2)
            Next
        Next
        Dim sumW As Single = colW.Sum
        If TableWidth > 0 And sumW > 0 Then
            For c As Integer = 0 To nC
                colW(c) = colW(c) * TableWidth / sumW
            Next
            sumW = TableWidth
        End If
        Dim titleH As Single = 0
        If ShowTitle AndAlso Not String.IsNullOrEmpty(Title) Then titleH = g.MeasureString(Title, FontTitle).Height + 2
        Dim totH As Single = titleH + (nR + 1) * rowH
        Dim x0 As Single = CSng(X), y0 As Single = CSng(Y)
        If Anchor = 1 Or Anchor = 2 Then x0 -= sumW
        If Anchor = 2 Or Anchor = 3 Then y0 -= totH
        Dim txtBrush As New SolidBrush(If(FontColor.IsEmpty, Color.Black, FontColor))
        If titleH > 0 Then g.DrawString(Title, FontTitle, txtBrush, x0, y0)
        Dim yy As Single = y0 + titleH
        Dim P As New Pen(Color.Black, Math.Max(LineWidth, 1))
        For r As Integer = 0 To nR
            Dim xx As Single = x0
            Dim fillB As Brush = Nothing
            If Not RowBrushes Is Nothing AndAlso r <= RowBrushes.GetUpperBound(0) Then
                fillB = RowBrushes(r)
            ElseIf r < HeaderRows Then
                fillB = Brushes.Gainsboro
            ElseIf Not BackColor.IsEmpty Then
                fillB = New SolidBrush(BackColor)
            End If
            For c As Integer = 0 To nC
                Dim cell As New RectangleF(xx, yy, colW(c), rowH)
                If Not fillB Is Nothing Then g.FillRectangle(fillB, cell)
                If DrawGrid Then g.DrawRectangle(P, xx, yy, colW(c), rowH)
                Dim SF As New StringFormat
                SF.Alignment = If(c = 0, StringAlignment.Near, StringAlignment.Center)
                SF.LineAlignment = StringAlignment.Center
                SF.Trimming = StringTrimming.EllipsisCharacter
                g.DrawString(If(T(c, r), ""), If(r < HeaderRows, FontHead, FontCells), txtBrush, New RectangleF(xx + 2, yy, colW(c) - 4, rowH), SF)
                xx += colW(c)
            Next
            yy += rowH
        Next
        FontHead.Dispose()
        txtBrush.Dispose()
        P.Dispose()
        Return CInt(Math.Ceiling(totH))
    End Function

    ''' <summary>
    ''' Table T(column, row) on a Graphics at (X, Y). HeaderRows and LastRow as in TableCore;
    ''' LineWidth is the grid pen; FontSize is kept for the callers that build their fonts from it.
    ''' UseColors paints the cells: with BackColor, or with one brush per row (RowBrushes) and the
    ''' text in FontColor; Anchor places the table (0 top-left, 1 top-right, 2 bottom-right,
    ''' 3 bottom-left corner at X, Y).
    ''' </summary>
    Public Sub DrawTableGR(ByRef g As Graphics, ByVal DrawGrid As Boolean, ByVal HeaderRows As Integer, ByVal LastRow As Integer, ByVal LineWidth As Integer,
                           ByVal X As Integer, ByVal Y As Integer, ByRef T(,) As String, ByVal ShowTitle As Boolean, ByVal Title As String,
                           ByVal FontSize As Single, ByVal TableWidth As Integer, ByVal FontTitle As Font, ByVal FontCells As Font,
                           Optional ByVal UseColors As Boolean = False, Optional ByVal BackColor As Color = Nothing)
        TableCore(g, DrawGrid, HeaderRows, LastRow, LineWidth, X, Y, T, ShowTitle, Title, TableWidth, FontTitle, FontCells,
                  If(UseColors, BackColor, Color.Empty), Nothing, Color.Black, 0)
    End Sub

    Public Sub DrawTableGR(ByRef g As Graphics, ByVal DrawGrid As Boolean, ByVal HeaderRows As Integer, ByVal LastRow As Integer, ByVal LineWidth As Integer,
                           ByVal X As Integer, ByVal Y As Integer, ByRef T(,) As String, ByVal ShowTitle As Boolean, ByVal Title As String,
                           ByVal FontSize As Single, ByVal TableWidth As Integer, ByVal FontTitle As Font, ByVal FontCells As Font,
                           ByVal UseColors As Boolean, ByRef RowBrushes() As Brush, ByVal FontColor As Color, ByVal Anchor As Integer)
        TableCore(g, DrawGrid, HeaderRows, LastRow, LineWidth, X, Y, T, ShowTitle, Title, TableWidth, FontTitle, FontCells,
                  Color.Empty, If(UseColors, RowBrushes, Nothing), FontColor, Anchor)
    End Sub

    ''' <summary>
    ''' Printed table on the page of ev, Arial of FontSize points; returns the height used so the
    ''' caller can move down by it.
    ''' </summary>
    Public Function DrawTableP(ByRef ev As System.Drawing.Printing.PrintPageEventArgs, ByVal DrawGrid As Boolean, ByVal HeaderRows As Integer, ByVal LastRow As Integer,
                               ByVal LineWidth As Integer, ByVal X As Integer, ByVal Y As Integer, ByRef T(,) As String, ByVal ShowTitle As Boolean,
                               ByVal Title As String, ByVal FontSize As Single) As Integer
        If FontSize <= 0 Then FontSize = 8
        Dim fT As New Font("Arial", FontSize + 1, FontStyle.Bold)
        Dim fC As New Font("Arial", FontSize)
        Return TableCore(ev.Graphics, DrawGrid, HeaderRows, LastRow, LineWidth, X, Y, T, ShowTitle, Title, 0, fT, fC, Color.Empty, Nothing, Color.Black, 0)
    End Function

    ''' <summary>
    ''' Table with one header row at (X, Y) on a Graphics, a PrintPageEventArgs or a window (target).
    ''' </summary>
    Public Sub DrawTable(ByRef target As Object, ByVal X As Integer, ByVal Y As Integer, ByRef T(,) As String, ByRef ShowTitle As Boolean, ByVal Title As String, ByVal FontSize As Single)
        Dim g As Graphics = GraphicsOf(target)
        If g Is Nothing Then Exit Sub
        If FontSize <= 0 Then FontSize = 8
        Dim fT As New Font("Arial", FontSize + 1, FontStyle.Bold)
        Dim fC As New Font("Arial", FontSize)
        TableCore(g, True, 1, -1, 1, X, Y, T, ShowTitle, Title, 0, fT, fC, Color.Empty, Nothing, Color.Black, 0)
    End Sub

    '==============================================================================================
    ' Result diagrams along a wall
    '==============================================================================================

    ''' <summary>
    ''' Result diagram of one column of Data(node, column) along the wall: the value at EL(i) is
    ''' drawn Data(i) / S * SCLDraw pixels off the wall line (Xo + (Xwall - Xmin) * ScaleX, or
    ''' MyGS.CustomLocation.X when MyGS.CustomLocateZeroX); rows are Yo + (Ymax - EL) * ScaleY.
    ''' The column is MyN when Data has it, else 0 (callers pass a one-column copy or a diagram type).
    ''' CustomType 0 draws the line only, any other value also fills the area between the wall line
    ''' and the diagram with FillBrush. DrawValueLines adds a line from the wall to every point.
    ''' ShowMinMax writes the extreme values (divided by S, iRound decimals, UnitStr).
    ''' </summary>
    Public Sub Draw_NewSinglePointGraph(ByRef g As Graphics, ByVal MyN As Integer, ByRef Data(,) As Double, ByRef EL() As Double, ByVal S As Double,
                                        ByRef MyG As GraphSetting, ByRef D As DataSeriesSettings, ByVal SCLDraw As Double, ByVal Xwall As Double,
                                        ByVal Xo As Double, ByVal Yo As Double, ByVal ShowMinMax As Boolean, ByVal UnitStr As String,
                                        ByVal CustomType As Integer, ByVal FillBrush As SolidBrush, ByVal DrawValueLines As Boolean,
                                        ByRef MyGS As GraphSetting, ByVal iRound As Integer, ByVal MyFont As Font)
        Draw_NewSinglePointGraph(g, MyN, Data, EL, S, MyG, D, SCLDraw, Xwall, Xo, Yo, ShowMinMax, UnitStr, CustomType, FillBrush,
                                 DrawValueLines, MyGS, iRound, Nothing, Nothing, MyFont, False, Nothing)
    End Sub

    ''' <summary>
    ''' Same, with the capacities CapL(node, column) (negative side) and CapR (positive side): points
    ''' whose value exceeds the capacity of its side get a red mark. Nodes flagged in SkipNode(node,
    ''' column) are not checked; UseSprings leaves the check out altogether (spring supports carry
    ''' the surplus).
    ''' </summary>
    Public Sub Draw_NewSinglePointGraph(ByRef g As Graphics, ByVal MyN As Integer, ByRef Data(,) As Double, ByRef EL() As Double, ByVal S As Double,
                                        ByRef MyG As GraphSetting, ByRef D As DataSeriesSettings, ByVal SCLDraw As Double, ByVal Xwall As Double,
                                        ByVal Xo As Double, ByVal Yo As Double, ByVal ShowMinMax As Boolean, ByVal UnitStr As String,
                                        ByVal CustomType As Integer, ByVal FillBrush As SolidBrush, ByVal DrawValueLines As Boolean,
                                        ByRef MyGS As GraphSetting, ByVal iRound As Integer, ByVal CapL(,) As Double, ByVal CapR(,) As Double,
                                        ByVal MyFont As Font, Optional ByVal UseSprings As Boolean = False, Optional ByVal SkipNode(,) As Boolean = Nothing)
        Try
            If Data Is Nothing Or EL Is Nothing Then Exit Sub
            If S = 0 Then S = 1
            Dim col As Integer = If(MyN >= 0 And MyN <= Data.GetUpperBound(1), MyN, 0)
            Dim n As Integer = Math.Min(Data.GetUpperBound(0), EL.GetUpperBound(0))
            If n < 0 Then Exit Sub
            Dim X0 As Double = Xo + (Xwall - MyG.Xmin) * MyG.ScaleX
            If MyGS.CustomLocateZeroX Then X0 = MyGS.CustomLocation.X
            Dim pts(n) As PointF
            Dim iMax As Integer = 0, iMin As Integer = 0
            For i As Integer = 0 To n
                Dim v As Double = Data(i, col)
                pts(i) = New PointF(CSng(X0 + v / S * SCLDraw), CSng(Yo + (MyG.Ymax - EL(i)) * MyG.ScaleY))
                If v > Data(iMax, col) Then iMax = i
                If v < Data(iMin, col) Then iMin = i
            Next
            Dim P As Pen = SeriesPen(D)
            If CustomType <> DScustomType.SIMPLE_LINE Or D.FillSeries Then
                Dim poly As New List(Of PointF)
                poly.Add(New PointF(CSng(X0), pts(0).Y))
                poly.AddRange(pts)
                poly.Add(New PointF(CSng(X0), pts(n).Y))
                Dim br As Brush = If(FillBrush, If(D.MyFillBrush, New SolidBrush(Color.FromArgb(60, P.Color))))
                g.FillPolygon(br, poly.ToArray)
            End If
            If DrawValueLines Or D.ShowArrows Then
                For i As Integer = 0 To n
                    If pts(i).X = CSng(X0) Then Continue For
                    If D.ShowArrows Then
                        If D.ArrowsPointOut Then
                            DrawArrowHead(g, P, X0, pts(i).Y, pts(i).X, pts(i).Y, 5)
                        Else
                            DrawArrowHead(g, P, pts(i).X, pts(i).Y, X0, pts(i).Y, 5)
                        End If
                    End If
                    g.DrawLine(P, CSng(X0), pts(i).Y, pts(i).X, pts(i).Y)
                Next
            End If
            If D.UseLine Or CustomType = DScustomType.SIMPLE_LINE Then
                If n >= 1 Then g.DrawLines(P, pts)
                g.DrawLine(P, CSng(X0), pts(0).Y, pts(0).X, pts(0).Y)
                g.DrawLine(P, CSng(X0), pts(n).Y, pts(n).X, pts(n).Y)
            End If
            If D.MarkStyle > 0 Then
                For i As Integer = 0 To n
                    DrawMark(g, pts(i).X, pts(i).Y, D)
                Next
            End If
            ' capacity check
            If Not UseSprings And (Not CapL Is Nothing Or Not CapR Is Nothing) Then
                For i As Integer = 0 To n
                    If Not SkipNode Is Nothing Then
                        If i <= SkipNode.GetUpperBound(0) AndAlso SkipNode(i, Math.Min(col, SkipNode.GetUpperBound(1))) Then Continue For
                    End If
                    Dim v As Double = Data(i, col)
                    Dim cap(,) As Double = If(v < 0, CapL, CapR)
                    If cap Is Nothing OrElse i > cap.GetUpperBound(0) Then Continue For
                    Dim c As Double = cap(i, Math.Min(col, cap.GetUpperBound(1)))
                    If c > 0 And Math.Abs(v) > c Then g.FillEllipse(Brushes.Red, pts(i).X - 3, pts(i).Y - 3, 6, 6)
                Next
            End If
            If ShowMinMax And Not MyFont Is Nothing Then
                Dim br As New SolidBrush(If(D.ForeColor.IsEmpty, P.Color, D.ForeColor))
                For Each k As Integer In New Integer() {iMax, iMin}
                    Dim v As Double = Data(k, col)
                    If v = 0 Then Continue For
                    Dim s1 As String = Math.Round(v / S, Math.Max(iRound, 0)) & " " & UnitStr
                    Dim SZ As SizeF = g.MeasureString(s1, MyFont)
                    Dim tx As Single = If(pts(k).X >= X0, pts(k).X + 3, pts(k).X - SZ.Width - 3)
                    g.DrawString(s1, MyFont, br, tx, pts(k).Y - SZ.Height / 2)
                    If iMax = iMin Then Exit For
                Next
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>Draw_NewSinglePointGraph for a plain array of values V(node).</summary>
    Public Sub Draw_NewSingleArrayGraph(ByRef g As Graphics, ByRef V() As Double, ByRef EL() As Double, ByVal S As Double,
                                        ByRef MyG As GraphSetting, ByRef D As DataSeriesSettings, ByVal SCLDraw As Double, ByVal Xwall As Double,
                                        ByVal Xo As Double, ByVal Yo As Double, ByVal ShowMinMax As Boolean, ByVal UnitStr As String,
                                        ByVal CustomType As Integer, ByVal FillBrush As SolidBrush, ByVal DrawValueLines As Boolean,
                                        ByRef MyGS As GraphSetting, ByVal iRound As Integer, ByVal MyFont As Font)
        If V Is Nothing Then Exit Sub
        Dim Data(V.GetUpperBound(0), 0) As Double
        For i As Integer = 0 To V.GetUpperBound(0)
            Data(i, 0) = V(i)
        Next
        Draw_NewSinglePointGraph(g, 0, Data, EL, S, MyG, D, SCLDraw, Xwall, Xo, Yo, ShowMinMax, UnitStr, CustomType, FillBrush, DrawValueLines, MyGS, iRound, MyFont)
    End Sub

    ''' <summary>
    ''' Element diagram: element i runs from EL(i) with the value VI(i, MyN) to EL(i + 1) with
    ''' VJ(i, MyN) (end forces of beam elements), drawn as Draw_NewSinglePointGraph.
    ''' </summary>
    Public Sub Draw_NewDoublePointGraph(ByRef g As Graphics, ByVal MyN As Integer, ByRef VI(,) As Double, ByRef VJ(,) As Double, ByRef EL() As Double,
                                        ByVal S As Double, ByRef MyG As GraphSetting, ByRef D As DataSeriesSettings, ByVal SCLDraw As Double,
                                        ByVal Xwall As Double, ByVal Xo As Double, ByVal Yo As Double, ByVal ShowMinMax As Boolean, ByVal UnitStr As String,
                                        ByVal CustomType As Integer, ByVal FillBrush As SolidBrush, ByVal DrawValueLines As Boolean,
                                        ByRef MyGS As GraphSetting, ByVal iRound As Integer, ByVal MyFont As Font)
        If VI Is Nothing Or VJ Is Nothing Or EL Is Nothing Then Exit Sub
        Dim col As Integer = If(MyN >= 0 And MyN <= VI.GetUpperBound(1), MyN, 0)
        Dim nE As Integer = Math.Min(Math.Min(VI.GetUpperBound(0), VJ.GetUpperBound(0)), EL.GetUpperBound(0) - 1)
        If nE < 0 Then Exit Sub
        Dim Data(2 * nE + 1, 0) As Double
        Dim E2(2 * nE + 1) As Double
        For i As Integer = 0 To nE
            Data(2 * i, 0) = VI(i, col) : E2(2 * i) = EL(i)
            Data(2 * i + 1, 0) = VJ(i, col) : E2(2 * i + 1) = EL(i + 1)
        Next
        Draw_NewSinglePointGraph(g, 0, Data, E2, S, MyG, D, SCLDraw, Xwall, Xo, Yo, ShowMinMax, UnitStr, CustomType, FillBrush, DrawValueLines, MyGS, iRound, MyFont)
    End Sub

End Module
