' Draws slope-stability results on a page or a Graphics surface: trial grid points marked with
' their rotational safety factor (FSrot), coloured safety-factor bands over the grid cells, and
' the slices of a slip surface with their values. The routines share no state. Each one rebuilds
' the same world-to-device mapping from the GraphSetting, and the print routines (suffix P) take
' their Graphics from the PrintPageEventArgs. The print routines other than
' Draw_SlopePointsFSShadesP can replace the stored scale with one fitted to MyWidth and MyHeight.
' Shading runs in two stages: Draw_SlopePointsFSShadesP picks band limits and builds one polygon
' per grid cell, and a shading routine clips that polygon to one band and fills it.
Option Strict Off
Option Explicit On
Imports System.Drawing.Color
Partial Module MOD_SlopeStabl

    ''' <summary>
    ''' Marks one slope point with an 8-pixel cross and, when a safety factor exists, labels it. It
    ''' draws on the Graphics it is given, so the caller owns that surface.
    ''' </summary>
    Public Sub Draw_SlopePointFS(ByRef g As System.Drawing.Graphics, ByRef Pw As SlopePoint, ByRef MyG As GraphSetting, ByVal MyI As ProjectInformation, ByVal Xo As Integer, ByVal Yo As Integer)
        Dim Psize As Integer = 8
        Dim ShowY As Integer = 20
        Dim Inc As Integer = 8
        Dim MyP As New System.Drawing.Pen(Drawing.Color.Black)
        Dim MyB As New System.Drawing.SolidBrush(Drawing.Color.Black)
        ' The stored scale is used as is, with no auto-scale step, so the caller's drawing area
        ' must match MyG.ScaleX and MyG.ScaleY.
        Dim ScaleX As Double = MyG.ScaleX
        Dim ScaleY As Double = MyG.ScaleY
        Dim Xd As Integer, Yd As Integer, Xwmin As Double, YWmin As Double, Sx As Single, Sy As Single
        Dim MyF As New System.Drawing.Font("Arial", 9, FontStyle.Bold)
        Dim FirstApexPoint As Integer = 0
        ' With ReverseX, x is measured back from Xmax and flipped. For example Xo=20, X=12.5,
        ' Xmax=50, ScaleX=10 gives 20 + (12.5-50)*-1*10 = 395.
        If MyG.ReverseX = False Then
            Xd = 1 : Xwmin = MyG.Xmin
        Else
            Xd = -1 : Xwmin = MyG.Xmax
        End If
        If MyG.ReverseY = False Then
            Yd = 1 : YWmin = MyG.Ymin
        Else
            Yd = -1 : YWmin = MyG.Ymax
        End If
        MyP.Width = 1

        Dim xp As Integer, yP As Integer
        ' Option Strict Off rounds the Double result into an Integer. Unreversed, Xo=20, X=12.5,
        ' Xmin=0, ScaleX=10 gives xp=145.
        xp = Xo + (Pw.X - Xwmin) * Xd * ScaleX
        ' Y is always measured down from Ymax whatever ReverseY says, so a larger Y lands higher
        ' on the page. Yo=30, Ymax=40, Y=25, ScaleY=10 gives yP=180.
        yP = Yo + (MyG.Ymax - Pw.Y) * ScaleY
        If Pw.FSrotExists Then
            MyP.Color = Drawing.Color.Red
        Else
            MyP.Color = Drawing.Color.Gray
        End If
        g.DrawLine(MyP, xp - 4, yP - 4, xp + 4, yP + 4)
        g.DrawLine(MyP, xp - 4, yP + 4, xp + 4, yP - 4)

        If Pw.FSrotExists Then
            Sx = xp + 2
            Sy = yP - 10
            ' The label shows FSrot rounded to 3 decimals, placed 2 px right of and 10 px above
            ' the cross centre.
            g.DrawString("FS= " & Math.Round(Pw.FSrot, 3), MyF, MyB, Sx, Sy)
        Else
            MyP.Color = Drawing.Color.Gray
        End If

        Dim xx1, xx2, yy1, yy2 As Double
        Dim IX1, IX2, IY1, IY2 As Integer
        ' Pen, brush and font are created per call, so they are released here before returning.
        MyP.Dispose() : MyB.Dispose() : MyF.Dispose()
    End Sub

    ''' <summary>
    ''' Shades safety-factor bands over the 2-D point grid Pw. It first finds the FSrot range, then
    ''' picks a band width and the band colours, and finally sends each grid cell's polygon and
    ''' every band to Draw_GridShadeP.
    ''' </summary>
    Public Sub Draw_SlopePointsFSShadesP(ByRef ev As System.Drawing.Printing.PrintPageEventArgs, ByRef myW As Wall, ByRef Pw(,) As SlopePoint, ByRef MyG As GraphSetting, ByVal MyI As ProjectInformation, ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyWidth As Integer, ByRef MyHeight As Integer, ByRef DS As DesignSection)
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim ColorLevel As Integer
        Dim HalfLevel As Integer
        Dim m As Integer
        Dim p As Integer
        Dim jj1 As Integer = Pw.GetUpperBound(0)
        Dim jj2 As Integer = Pw.GetUpperBound(1)
        Dim V1 As Double
        Dim V2 As Double
        Dim LineIv As Double = 0.1
        Dim nLevels As Double = 10
        Dim levI As Double
        Dim levF As Double
        Dim R1 As Double
        Dim dZ As Double = myW.L / myW.Nd
        R1 = dZ

        If DS.MyInfo.UnitSystem = UnitSystemType.International Then
            LineIv = 20
        End If
        V2 = -1E+10
        V1 = 1.0E+10

        Dim xP() As Double
        Dim yP() As Double
        Dim Val() As Double
        Dim xV(3) As Integer
        Dim yV(3) As Integer
        Dim n As Integer
        Dim MyColor As System.Drawing.Color

        ' Only points whose FSrotExists is set count toward the range. V1 and V2 start at ±1E10 so
        ' the first existing value replaces both.
        For m = 0 To jj1
            For j = 0 To jj2
                If Pw(m, j).FSrotExists Then
                    If Pw(m, j).FSrot > V2 Then V2 = Pw(m, j).FSrot
                    If Pw(m, j).FSrot < V1 Then V1 = Pw(m, j).FSrot
                End If
            Next
        Next

        ' The band width is a sixth of the range, capped at 0.1. For FS between 1.25 and 1.87 the
        ' sixth is about 0.103, so 0.1 is used. A zero range (all values equal) would give a zero
        ' step, so 0.1 is used instead.
        LineIv = Math.Min(0.1, (V2 - V1) / 6)
        If LineIv = 0 Then LineIv = 0.1
        ' Snaps the limits outward to whole bands and adds one spare band at each end. For example
        ' 1.25 becomes 1.2 - 0.1 = 1.1 and 1.87 becomes 1.8 + 0.1 = 1.9.
        V1 = Int(V1 / LineIv) * LineIv - LineIv
        V2 = Int(V2 / LineIv) * LineIv + LineIv
        ' p counts the band starts from V1 to V2. For 1.1 to 1.9 in steps of 0.1 that is about
        ' nine, depending on floating-point accumulation.
        p = 0 : For levI = V1 To V2 Step LineIv : p = p + 1 : Next
        ' nLevels is the colour step per band. It shrinks so that (p+1) steps fit within 255. With
        ' p=30, 300 > 255 gives nLevels = 255/31 ≈ 8.2.
        If nLevels * p > 255 Then nLevels = 255 / (p + 1)
        ' Each cell is the quad (m,j), (m,j+1), (m+1,j+1), (m+1,j). Its corners are visited in
        ' that order so the points form a closed ring.
        For j = 0 To jj2 - 1
            For m = 0 To jj1 - 1
                ' n restarts at -1 per cell. ReDim Preserve resizes xP, yP and Val to exactly the
                ' corners that have a safety factor, so data from the previous cell does not carry
                ' over.
                n = -1
                xV(0) = m : yV(0) = j
                xV(1) = m : yV(1) = j + 1
                xV(2) = m + 1 : yV(2) = j + 1
                xV(3) = m + 1 : yV(3) = j
                For i = 0 To 3
                    If Pw(xV(i), yV(i)).FSrotExists Then
                        n = n + 1
                        ReDim Preserve xP(n)
                        ReDim Preserve yP(n)
                        ReDim Preserve Val(n)
                        xP(n) = Pw(xV(i), yV(i)).X
                        yP(n) = Pw(xV(i), yV(i)).Y
                        Val(n) = Pw(xV(i), yV(i)).FSrot
                    End If
                Next
                ' At least three usable corners (n >= 2) are needed to form an area. Cells with
                ' fewer are left unshaded.
                If n >= 2 Then
                    For k = 0 To p
                        levI = V1 + k * LineIv : levF = levI + LineIv
                        ' Green and blue both drop by nLevels per band while red stays 255, so
                        ' higher FS bands are deeper red. With nLevels=10, k=0 gives (255,245,245)
                        ' and k=8 gives (255,165,165).
                        ColorLevel = 255 - (1 + k) * nLevels
                        If ColorLevel < 0 Then ColorLevel = 0
                        HalfLevel = nLevels * k / 2
                        MyColor = Color.FromArgb(255, ColorLevel, ColorLevel)
                        ' Band k covers [levI, levI + LineIv]. Because k runs 0 to p, p+1 bands
                        ' are sent per cell, and most fall outside the cell's values.
                        Draw_GridShadeP(ev, levI, levF, xP, yP, Val, Xo, Yo, MyG, MyColor, MyWidth, MyHeight)
                    Next
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Clips a closed polygon (xp, yp with a value Val at each vertex) to the value band IV1..IV2
    ''' and fills the result with MyColor. Each edge, including the closing edge from the last
    ''' vertex back to the first, adds exactly two points to P2 (x) and P3 (y): kept endpoints, or
    ''' band crossings from Find_InterValPoint.
    ''' </summary>
    Public Sub Draw_GridShadeFSP(ByRef ev As System.Drawing.Printing.PrintPageEventArgs, ByRef IV1 As Double, ByRef IV2 As Double, ByRef xp() As Double, ByRef yp() As Double, ByRef Val() As Double, ByVal Xo As Integer, ByVal yo As Integer, ByRef MyG As GraphSetting, ByRef MyColor As System.Drawing.Color, ByRef MyWidth As Integer, ByRef MyHeight As Integer)
        Dim MyB As System.Drawing.Brush
        ' nPoints is the last index, so the polygon has nPoints+1 vertices and as many edges.
        Dim nPoints As Integer = xp.GetUpperBound(0)
        Dim LowerLimit As Double, UpperLimit As Double
        Dim sA As Double, sB As Double, sC As Double
        ' Two points per edge over nPoints+1 edges needs 2*nPoints+2 slots, which is exactly this
        ' size. c tracks the last filled slot and starts at -1.
        Dim P2(nPoints * 2 + 1) As Double
        Dim V2(nPoints * 2 + 1) As Double
        Dim P3(nPoints * 2 + 1) As Double
        Dim n As Integer = 0, i As Integer
        LowerLimit = Math.Min(IV1, IV2)
        UpperLimit = Math.Max(IV1, IV2)
        Dim c As Integer = -1
        Dim ip2 As Integer
        Dim Vic As Double
        Dim Vip2 As Double
        Dim uz1 As Double, uz2 As Double
        Vic = Val(0) : Vip2 = Val(1)
        For i = 0 To nPoints - 1
            ip2 = i + 1
            Vic = Val(i) : Vip2 = Val(ip2)
            ' The branches compare against IV1 as the lower and IV2 as the upper bound, so callers
            ' must pass IV1 <= IV2. Edges wholly below or wholly above the band add nothing.
            If Vic < IV1 And Vip2 < IV1 Then
                Continue For
            End If
            If Vic > IV2 And Vip2 > IV2 Then
                Continue For
            ElseIf LowerLimit <= Vic And Vic <= UpperLimit And Vip2 >= LowerLimit And Vip2 <= UpperLimit Then
                P2(c + 1) = xp(i) : P3(c + 1) = yp(i)
                P2(c + 2) = xp(ip2) : P3(c + 2) = yp(ip2)
                c = c + 2
            ElseIf Vic <= IV1 And Vip2 >= IV1 And Vip2 <= IV2 Then
                uz1 = Find_InterValPoint(IV1, xp(i), yp(i), Val(i), xp(ip2), yp(ip2), Val(ip2), P2(c + 1), P3(c + 1))
                P2(c + 2) = xp(ip2) : P3(c + 2) = yp(ip2)
                c = c + 2
            ElseIf Vic <= IV1 And Vip2 >= IV2 Then
                uz1 = Find_InterValPoint(IV1, xp(i), yp(i), Val(i), xp(ip2), yp(ip2), Val(ip2), P2(c + 1), P3(c + 1))
                uz2 = Find_InterValPoint(IV2, xp(i), yp(i), Val(i), xp(ip2), yp(ip2), Val(ip2), P2(c + 2), P3(c + 2))
                c = c + 2
            ElseIf Vic > IV2 And Vip2 <= IV1 Then
                uz1 = Find_InterValPoint(IV2, xp(i), yp(i), Val(i), xp(ip2), yp(ip2), Val(ip2), P2(c + 1), P3(c + 1))
                uz2 = Find_InterValPoint(IV1, xp(i), yp(i), Val(i), xp(ip2), yp(ip2), Val(ip2), P2(c + 2), P3(c + 2))
                c = c + 2
            ElseIf Vic >= IV1 And Vic <= IV2 And Vip2 < IV1 Then
                P2(c + 1) = xp(i) : P3(c + 1) = yp(i)
                uz2 = Find_InterValPoint(IV1, xp(i), yp(i), Val(i), xp(ip2), yp(ip2), Val(ip2), P2(c + 2), P3(c + 2))
                c = c + 2
            ElseIf Vic >= IV1 And Vic <= IV2 And Vip2 > IV2 Then
                P2(c + 1) = xp(i) : P3(c + 1) = yp(i)
                uz2 = Find_InterValPoint(IV2, xp(i), yp(i), Val(i), xp(ip2), yp(ip2), Val(ip2), P2(c + 2), P3(c + 2))
                c = c + 2
            ElseIf Vic > IV2 And Vip2 >= IV1 And Vip2 <= IV2 Then
                uz1 = Find_InterValPoint(IV2, xp(i), yp(i), Val(i), xp(ip2), yp(ip2), Val(ip2), P2(c + 1), P3(c + 1))
                P2(c + 2) = xp(ip2) : P3(c + 2) = yp(ip2)
                c = c + 2
            Else
            End If
        Next i

        ' The closing edge runs from vertex nPoints back to 0. Its skip tests use <= and >=, so an
        ' edge with both ends exactly on the same bound adds nothing here.
        i = nPoints : ip2 = 0
        Vic = Val(i) : Vip2 = Val(ip2)
        If Vic <= IV1 And Vip2 <= IV1 Then
            GoTo NextSegment
        ElseIf Vic >= IV2 And Vip2 >= IV2 Then
            GoTo NextSegment
        ElseIf LowerLimit <= Vic And Vic <= UpperLimit And Vip2 >= LowerLimit And Vip2 <= UpperLimit Then
            P2(c + 1) = xp(i) : P3(c + 1) = yp(i)
            P2(c + 2) = xp(ip2) : P3(c + 2) = yp(ip2)
            c = c + 2
        ElseIf Vic <= IV1 And Vip2 >= IV1 And Vip2 <= IV2 Then
            uz1 = Find_InterValPoint(IV1, xp(i), yp(i), Val(i), xp(ip2), yp(ip2), Val(ip2), P2(c + 1), P3(c + 1))
            P2(c + 2) = xp(ip2) : P3(c + 2) = yp(ip2)
            c = c + 2
        ElseIf Vic <= IV1 And Vip2 >= IV2 Then
            uz1 = Find_InterValPoint(IV1, xp(i), yp(i), Val(i), xp(ip2), yp(ip2), Val(ip2), P2(c + 1), P3(c + 1))
            uz2 = Find_InterValPoint(IV2, xp(i), yp(i), Val(i), xp(ip2), yp(ip2), Val(ip2), P2(c + 2), P3(c + 2))
            c = c + 2
        ElseIf Vic > IV2 And Vip2 <= IV1 Then
            uz1 = Find_InterValPoint(IV2, xp(i), yp(i), Val(i), xp(ip2), yp(ip2), Val(ip2), P2(c + 1), P3(c + 1))
            uz2 = Find_InterValPoint(IV1, xp(i), yp(i), Val(i), xp(ip2), yp(ip2), Val(ip2), P2(c + 2), P3(c + 2))
            c = c + 2
        ElseIf Vic >= IV1 And Vic <= IV2 And Vip2 < IV1 Then
            P2(c + 1) = xp(i) : P3(c + 1) = yp(i)
            uz2 = Find_InterValPoint(IV1, xp(i), yp(i), Val(i), xp(ip2), yp(ip2), Val(ip2), P2(c + 2), P3(c + 2))
            c = c + 2
        ElseIf Vic >= IV1 And Vic <= IV2 And Vip2 > IV2 Then
            P2(c + 1) = xp(i) : P3(c + 1) = yp(i)
            uz2 = Find_InterValPoint(IV2, xp(i), yp(i), Val(i), xp(ip2), yp(ip2), Val(ip2), P2(c + 2), P3(c + 2))
            c = c + 2
        ElseIf Vic > IV2 And Vip2 >= IV1 And Vip2 <= IV2 Then
            uz1 = Find_InterValPoint(IV2, xp(i), yp(i), Val(i), xp(ip2), yp(ip2), Val(ip2), P2(c + 1), P3(c + 1))
            P2(c + 2) = xp(ip2) : P3(c + 2) = yp(ip2)
            c = c + 2
        Else
        End If
NextSegment:

        ' c stays -1 when no edge touched the band, and it moves only in steps of 2. So c <= 0
        ' means there is nothing to fill.
        If c <= 0 Then Exit Sub
        Dim MyP As New System.Drawing.Pen(Drawing.Color.Orange)
        MyP.Width = 1
        Dim ScaleX As Double = MyG.ScaleX
        Dim ScaleY As Double = MyG.ScaleY
        If MyG.UseAutoScale Then
            ' Auto-scale fits the world window to the page, keeping 40 px of horizontal and 50 px
            ' of vertical margin. For example MyWidth=640 and an x-range of 30 gives 600/30 = 20
            ' px per unit.
            ScaleX = (MyWidth - 40) / (Math.Abs(MyG.Xmax - MyG.Xmin)) : ScaleY = (MyHeight - 50) / (Math.Abs(MyG.Ymax - MyG.Ymin))
        End If
        Dim Xd As Integer, Yd As Integer, Xwmin As Double, YWmin As Double
        If MyG.ReverseX = False Then
            Xd = 1 : Xwmin = MyG.Xmin
        Else
            Xd = -1 : Xwmin = MyG.Xmax
        End If
        If MyG.ReverseY = False Then
            Yd = 1 : YWmin = MyG.Ymin
        Else
            Yd = -1 : YWmin = MyG.Ymax
        End If

        Dim vv1 As Integer, vv2 As Integer, vv3 As Integer, vv4 As Integer
        Dim GraphicsPath As New System.Drawing.Drawing2D.GraphicsPath
        Dim g As System.Drawing.Graphics = ev.Graphics
        MyP.Color = System.Drawing.Color.Pink
        If c >= 1 Then
            ' Joins the collected points in order into a path of straight segments, then closes it
            ' back to the first point so FillPath fills the clipped band. For a triangle with
            ' values 1.0, 1.5 and 2.0 and the band 1.2–1.4, the result is the quad of the two
            ' crossings on each sloping edge.
            vv1 = Xo + (P2(0) - Xwmin) * Xd * ScaleX : vv2 = yo + (MyG.Ymax - P3(0)) * ScaleY
            For i = 1 To c
                vv3 = Xo + (P2(i) - Xwmin) * Xd * ScaleX : vv4 = yo + (MyG.Ymax - P3(i)) * ScaleY
                GraphicsPath.AddLine(vv1, vv2, vv3, vv4)
                vv1 = vv3 : vv2 = vv4
            Next i
            vv1 = Xo + (P2(c) - Xwmin) * Xd * ScaleX : vv2 = yo + (MyG.Ymax - P3(c)) * ScaleY
            vv3 = Xo + (P2(0) - Xwmin) * Xd * ScaleX : vv4 = yo + (MyG.Ymax - P3(0)) * ScaleY
            GraphicsPath.AddLine(vv1, vv2, vv3, vv4)
            MyB = New System.Drawing.SolidBrush(MyColor)
            g.FillPath(MyB, GraphicsPath)
            MyB.Dispose()
        End If
        GraphicsPath.Dispose()
        MyP.Dispose()
    End Sub
    ''' <summary>
    ''' Marks every node of the grid Pw with a small cross: red with its FSrot rounded to 2 decimals
    ''' when a value exists, grey otherwise.
    ''' </summary>
    Public Sub Draw_SlopeFSGridP(ByRef ev As System.Drawing.Printing.PrintPageEventArgs, ByRef Pw(,) As SlopePoint, ByRef MyG As GraphSetting, ByVal MyI As ProjectInformation, ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyWidth As Integer, ByRef MyHeight As Integer)
        Dim g As System.Drawing.Graphics = ev.Graphics
        Dim i As Integer
        Dim j As Integer
        Dim Psize As Integer = 8
        Dim ShowY As Integer = 20
        Dim Inc As Integer = 8
        Dim MyP As New System.Drawing.Pen(Drawing.Color.OrangeRed)
        Dim MyB As New System.Drawing.SolidBrush(Drawing.Color.Black)
        Dim ScaleX As Double = MyG.ScaleX
        Dim ScaleY As Double = MyG.ScaleY
        Dim Xd As Integer, Yd As Integer, Xwmin As Double, YWmin As Double, Sx As Single, Sy As Single
        Dim MyF As New System.Drawing.Font("Arial", 6, FontStyle.Regular)
        Dim FirstApexPoint As Integer = 0
        If MyG.UseAutoScale Then
            ' Uses the same page-fitted scale as the other print routines, so the marks line up
            ' with the shading drawn with the same arguments.
            ScaleX = (MyWidth - 40) / (Math.Abs(MyG.Xmax - MyG.Xmin)) : ScaleY = (MyHeight - 50) / (Math.Abs(MyG.Ymax - MyG.Ymin))
        End If
        If MyG.ReverseX = False Then
            Xd = 1 : Xwmin = MyG.Xmin
        Else
            Xd = -1 : Xwmin = MyG.Xmax
        End If
        If MyG.ReverseY = False Then
            Yd = 1 : YWmin = MyG.Ymin
        Else
            Yd = -1 : YWmin = MyG.Ymax
        End If
        MyP.Width = 1


        For i = 0 To Pw.GetUpperBound(0)
            For j = 0 To Pw.GetUpperBound(1)
                Dim xp As Integer, yP As Integer
                xp = Xo + (Pw(i, j).X - Xwmin) * Xd * ScaleX
                yP = Yo + (MyG.Ymax - Pw(i, j).Y) * ScaleY
                If Pw(i, j).FSrotExists Then
                    MyP.Color = Drawing.Color.Red
                Else
                    MyP.Color = Drawing.Color.Gray
                End If
                ' The crosses here are ±2 px, half the size used for single points, so a dense
                ' grid stays readable.
                g.DrawLine(MyP, xp - 2, yP - 2, xp + 2, yP + 2)
                g.DrawLine(MyP, xp - 2, yP + 2, xp + 2, yP - 2)

                If Pw(i, j).FSrotExists Then
                    Sx = xp + 2
                    Sy = yP + 2
                    ' Option Strict Off converts the rounded Double to text. The 6-point label
                    ' sits 2 px right of and below the node.
                    g.DrawString(Math.Round(Pw(i, j).FSrot, 2), MyF, MyB, Sx, Sy)
                Else
                    MyP.Color = Drawing.Color.Gray
                End If
            Next

        Next
    End Sub

    ''' <summary>
    ''' For each slip-surface slice, draws a vertical line at the slice's left x from ys to ytL, and
    ''' prints Wn at the line's midpoint, Nr 15 px above the ys end and c 5 px below it.
    ''' </summary>
    Public Sub Draw_SlipSlicesP(ByRef ev As System.Drawing.Printing.PrintPageEventArgs, ByRef S As SlopeSurface, ByRef MyG As GraphSetting, ByVal Xo As Double, ByVal Yo As Double, ByRef MyWidth As Integer, ByRef MyHeight As Integer)
        Dim g As System.Drawing.Graphics = ev.Graphics
        Dim i As Integer, n As Integer
        Dim MyP As New System.Drawing.Pen(Drawing.Color.Black)
        MyP.Width = 2
        ' n is the last index of xs, so slices 0 to n-1 each use xs(i) and xs(i+1).
        n = S.xs.GetUpperBound(0)
        Dim x1 As Integer, x2 As Integer, Y1 As Integer, ym As Integer, y2 As Integer, slx As Integer, sly As Integer
        Dim MyF As New System.Drawing.Font("Arial", 7, FontStyle.Regular)
        Dim MyB As New System.Drawing.SolidBrush(Drawing.Color.Black)
        Dim MyB1 As New System.Drawing.SolidBrush(Drawing.Color.Black)
        Dim ScaleX As Double = MyG.ScaleX
        Dim ScaleY As Double = MyG.ScaleY

        If MyG.UseAutoScale Then
            ScaleX = (MyWidth - 40) / (Math.Abs(MyG.Xmax - MyG.Xmin)) : ScaleY = (MyHeight - 50) / (Math.Abs(MyG.Ymax - MyG.Ymin))
        End If
        Dim Xd As Integer, Yd As Integer, Xwmin As Double
        If MyG.ReverseX = False Then
            Xd = 1 : Xwmin = MyG.Xmin
        Else
            Xd = -1 : Xwmin = MyG.Xmax
        End If

        ' Slices are drawn only when ReverseY is set. Otherwise the routine draws nothing.
        If MyG.ReverseY Then
            For i = 0 To n - 1
                Y1 = Yo + (MyG.Ymax - S.ytL(i)) * ScaleY
                y2 = Yo + (MyG.Ymax - S.ys(i)) * ScaleY
                ' Xo and Yo are Doubles here, and each device coordinate is rounded to Integer on
                ' assignment.
                x1 = Xo + (S.xs(i) - Xwmin) * Xd * ScaleX
                x2 = Xo + (S.xs(i + 1) - Xwmin) * Xd * ScaleX
                g.DrawLine(MyP, x1, y2, x1, Y1)
                ' The midpoint is rounded to a whole pixel because ym is an Integer.
                ym = (y2 + Y1) / 2
                ' Any exception while drawing the three labels, such as an index past the end of
                ' Wn, Nr or c, is caught and ignored so the remaining slices still draw.
                Try
                    g.DrawString(Math.Round(S.Wn(i), 1), MyF, MyB, CSng(x1), CSng(ym))
                    g.DrawString(Math.Round(S.Nr(i), 1), MyF, MyB, CSng(x1), CSng(y2 - 15))
                    g.DrawString(Math.Round(S.c(i), 1), MyF, MyB, CSng(x1), CSng(y2 + 5))
                Catch ex As Exception
                End Try
            Next
        End If

    End Sub
    ''' <summary>
    ''' Print version of the single-point marker. It uses the page's Graphics and the optional
    ''' auto-scale, and draws its label in red instead of black.
    ''' </summary>
    Public Sub Draw_SlopePointFSP(ByRef ev As System.Drawing.Printing.PrintPageEventArgs, ByRef Pw As SlopePoint, ByRef MyG As GraphSetting, ByVal MyI As ProjectInformation, ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyWidth As Integer, ByRef MyHeight As Integer)
        Dim g As System.Drawing.Graphics = ev.Graphics
        Dim Psize As Integer = 8
        Dim ShowY As Integer = 20
        Dim Inc As Integer = 8
        Dim MyP As New System.Drawing.Pen(Drawing.Color.Red)
        Dim MyB As New System.Drawing.SolidBrush(Drawing.Color.Red)
        Dim ScaleX As Double = MyG.ScaleX
        Dim ScaleY As Double = MyG.ScaleY
        Dim Xd As Integer, Yd As Integer, Xwmin As Double, YWmin As Double, Sx As Single, Sy As Single
        Dim MyF As New System.Drawing.Font("Arial", 9, FontStyle.Bold)
        Dim FirstApexPoint As Integer = 0
        ' Auto-scaling here matches Draw_SlopeFSGridP and Draw_SlipSlicesP, so the highlighted
        ' point lands on the same spot as its grid node.
        If MyG.UseAutoScale Then
            ScaleX = (MyWidth - 40) / (Math.Abs(MyG.Xmax - MyG.Xmin)) : ScaleY = (MyHeight - 50) / (Math.Abs(MyG.Ymax - MyG.Ymin))
        End If
        If MyG.ReverseX = False Then
            Xd = 1 : Xwmin = MyG.Xmin
        Else
            Xd = -1 : Xwmin = MyG.Xmax
        End If
        If MyG.ReverseY = False Then
            Yd = 1 : YWmin = MyG.Ymin
        Else
            Yd = -1 : YWmin = MyG.Ymax
        End If
        MyP.Width = 1

        Dim xp As Integer, yP As Integer
        xp = Xo + (Pw.X - Xwmin) * Xd * ScaleX
        yP = Yo + (MyG.Ymax - Pw.Y) * ScaleY
        If Pw.FSrotExists Then
            MyP.Color = Drawing.Color.Red
        Else
            MyP.Color = Drawing.Color.Gray
        End If
        g.DrawLine(MyP, xp - 4, yP - 4, xp + 4, yP + 4)
        g.DrawLine(MyP, xp - 4, yP + 4, xp + 4, yP - 4)

        If Pw.FSrotExists Then
            Sx = xp + 2
            Sy = yP - 10
            ' The label shows FSrot to 3 decimals, 2 px right of and 10 px above the cross centre,
            ' in the red brush.
            g.DrawString("FS= " & Math.Round(Pw.FSrot, 3), MyF, MyB, Sx, Sy)
        Else
            MyP.Color = Drawing.Color.Gray
        End If


        Dim xx1, xx2, yy1, yy2 As Double
        Dim IX1, IX2, IY1, IY2 As Integer
    End Sub
End Module
