' Draws a printed groundwater pressure contour map as filled colour bands and writes or reads a
' groundwater record as delimited text. DrawGWTshadesUP finds the value range of the active grid
' points and splits it into equal bands. It locates the wall's grid columns and tip row, then
' shades each grid cell left of, below and right of the wall. Each cell goes to Draw_GridShadeP
' once per band, which clips the cell to that band's value range and fills the result on the page.
' WaterToString and StringToWater use the same field order and the same version thresholds, so
' text written at a given version reads back at that version.
Option Strict Off
Option Explicit On

Imports System.Drawing.Printing
Imports Microsoft.VisualBasic.DateAndTime

Partial Module MODwater
    ''' <summary>
    ''' Skips the cells inside the wall (columns p1 to p2-1 above row p4) and draws a colour legend
    ''' at the top right of the graph.
    ''' </summary>
    Public Sub DrawGWTshadesUP(ByRef target As PrintPageEventArgs, ByRef myW As ModMain.Wall, ByRef Pw(,) As GroundWaterPoint,
    ByRef MyG As MODgraphs.GraphSetting, ByVal MyI As MODprojectInfo.ProjectInformation, ByVal Xo As Integer,
    ByVal Yo As Integer, ByVal MyWidth As Integer, ByVal MyHeight As Integer, ByRef DS As MOD_DesignSections.DesignSection)

        Dim i As Integer, il As Integer, k As Integer, dftdn As Integer, upheaval As Integer, j As Integer, cnt As Integer
        Dim im As Integer = Pw.GetUpperBound(0), jm As Integer = Pw.GetUpperBound(1)
        Dim U1 As Double, U2 As Double, SMN As Double, Zmn As Double
        ' ShadeStep is the value width of one band (0.5 for unit system 1). pMax is how far the
        ' green channel drops per band.
        Dim ShadeStep As Double = 0.5, pMax As Double = 10.0
        ' tw is the wall length divided by Nd, and serves as the tolerance when an exact grid
        ' coordinate match fails.
        Dim tw As Double = myW.L / myW.Nd
        Dim sp As Double

        'Pile offset
        If myW.UsePileOffset = True And myW.WallType = 0 Or myW.WallType = 3 Then sp = myW.PileOffset

        If DS.MyInfo.UnitSystem = 2 Then ShadeStep = 20
        ' Other unit systems convert 20 through the UnitConvert table and round to a whole step.
        If DS.MyInfo.UnitSystem > 2 Then ShadeStep = Math.Round(20.0 / ModMain.UnitConvert(DS.MyInfo.UnitSystem - 1).S, 0)

        'Define the Grid Range
        Zmn = -10000000000.0#
        SMN = 10000000000.0#
        Dim p1 As Integer, p2 As Integer, p4 As Integer
        Dim xp() As Double, yp() As Double, Values() As Double
        Dim Z() As Integer, TT() As Integer
        Dim f As Integer
        Dim MyC As Color
        Dim S As String
        Dim RTx As Integer

        For i = 0 To im
            For j = 0 To jm
                If Pw(i, j).IsActive = True Then
                    If Pw(i, j).U > Zmn Then Zmn = Pw(i, j).U
                    If Pw(i, j).U < SMN Then SMN = Pw(i, j).U
                End If
            Next j
        Next i
        ' Both bounds snap to multiples of ShadeStep with one extra step of margin: U from 1.2 to
        ' 3.7 with step 0.5 gives SMN = 0.5 and Zmn = 4.0.
        SMN = Int(SMN / ShadeStep) * ShadeStep - ShadeStep
        Zmn = Int(Zmn / ShadeStep) * ShadeStep + ShadeStep

        ' cnt ends as the index of the last band: 0.5 to 4.0 in steps of 0.5 is 8 values, so cnt =
        ' 7.
        cnt = -1
        For U1 = SMN To Zmn Step ShadeStep
            cnt = cnt + 1
        Next U1
        ' Keeps the last band's green at or above 0: with cnt = 30, 10 * 30 = 300 exceeds 255, so
        ' pMax becomes 8.5.
        If pMax * cnt > 255 Then pMax = 255 / cnt

        'Find the wall columns
        For i = 0 To im
            ' Coordinates are compared after rounding to two decimals; when several columns match,
            ' the last one wins.
            If Math.Round(Pw(i, 0).X, 2) = Math.Round(myW.X, 2) Then p1 = i
            If Math.Round(Pw(i, 0).X, 2) = Math.Round(myW.X + (myW.W + sp), 2) Then p2 = i
        Next i
        ' A p1 of 0 triggers the tolerance search, so a wall truly at column 0 is also searched
        ' again. The first column within ±tw wins.
        If p1 = 0 Then
            For i = 0 To im
                If Pw(i, 0).X >= myW.X - tw And Pw(i, 0).X <= myW.X + tw Then
                    p1 = i
                    Exit For
                End If
            Next i
        End If
        If p2 = 0 Then
            For i = 0 To im
                If Pw(i, 0).X >= myW.X + (myW.W + sp) - tw And Pw(i, 0).X <= myW.X + (myW.W + sp) + tw Then
                    p2 = i
                    Exit For
                End If
            Next i
        End If
        For j = 0 To jm
            ' p4 is the row at the wall tip depth (Top - L), found by exact match first and then
            ' within ±tw.
            If Pw(p1, j).Y = myW.Top - myW.L Then p4 = j
        Next j
        If p4 = 0 Then
            For j = 0 To jm
                If DS.MyInfo.UnitSystem = 1 Then
                    If Pw(p1, j).Y >= myW.Top - myW.L - tw And Pw(p1, j).Y <= myW.Top - myW.L + tw Then
                        p4 = j
                        Exit For
                    End If
                Else
                    If Pw(p1, j).Y >= myW.Top - myW.L - tw And Pw(p1, j).Y <= myW.Top - myW.L + tw Then
                        p4 = j
                        Exit For
                    End If
                End If
            Next j
        End If

        ' Z and TT hold the column and row of the four cell corners.
        Z = New Integer(3) {}
        TT = New Integer(3) {}

        'Left of the wall
        For j = 0 To jm - 1
            For i = 0 To (p1 - 1)
                f = -1
                ' Corners go (i,j), (i,j+1), (i+1,j+1), (i+1,j), walking around the cell so
                ' consecutive points form its edges.
                Z(0) = i
                TT(0) = j
                Z(1) = i
                TT(1) = j + 1
                Z(2) = i + 1
                TT(2) = j + 1
                Z(3) = i + 1
                TT(3) = j
                For il = 0 To 3
                    ' Inactive corners are dropped, and ReDim Preserve leaves xp, yp and Values
                    ' exactly f+1 long, giving a triangle when one corner is missing.
                    If Pw(Z(il), TT(il)).IsActive = True Then
                        f += 1
                        ReDim Preserve xp(f)
                        ReDim Preserve yp(f)
                        ReDim Preserve Values(f)
                        xp(f) = Pw(Z(il), TT(il)).X
                        yp(f) = Pw(Z(il), TT(il)).Y
                        Values(f) = Pw(Z(il), TT(il)).U
                    End If
                Next il
                ' At least three active corners are needed to form an area; otherwise the cell is
                ' left blank.
                If f >= 2 Then
                    For k = 0 To cnt
                        U1 = SMN + k * ShadeStep
                        U2 = U1 + ShadeStep
                        ' Band k runs from SMN + k*ShadeStep upward. Its colour is red pMax*k/2,
                        ' green 255 - k*pMax and blue 255, so k = 7 with pMax 10 gives (35, 185,
                        ' 255).
                        dftdn = CInt(255 - k * pMax)
                        upheaval = CInt(pMax * k / 2)
                        MyC = Color.FromArgb(upheaval, dftdn, 255)
                        Draw_GridShadeP(target, U1, U2, xp, yp, Values, Xo, Yo, MyG, MyC, MyWidth, MyHeight)
                    Next k
                End If
            Next i
        Next j

        'Below the wall
        For j = p4 To jm - 1
            ' Below the wall only rows from the tip row p4 down are shaded, between the wall's two
            ' columns.
            For i = p1 To (p2 - 1)
                f = -1
                Z(0) = i
                TT(0) = j
                Z(1) = i
                TT(1) = j + 1
                Z(2) = i + 1
                TT(2) = j + 1
                Z(3) = i + 1
                TT(3) = j
                For il = 0 To 3
                    If Pw(Z(il), TT(il)).IsActive = True Then
                        f += 1
                        ReDim Preserve xp(f)
                        ReDim Preserve yp(f)
                        ReDim Preserve Values(f)
                        xp(f) = Pw(Z(il), TT(il)).X
                        yp(f) = Pw(Z(il), TT(il)).Y
                        Values(f) = Pw(Z(il), TT(il)).U
                    End If
                Next il
                If f >= 2 Then
                    For k = 0 To cnt
                        U1 = SMN + k * ShadeStep
                        U2 = U1 + ShadeStep
                        dftdn = CInt(255 - k * pMax)
                        upheaval = CInt(pMax * k / 2)
                        MyC = Color.FromArgb(upheaval, dftdn, 255)
                        Draw_GridShadeP(target, U1, U2, xp, yp, Values, Xo, Yo, MyG, MyC, MyWidth, MyHeight)
                    Next k
                End If
            Next i
        Next j

        'Right of the wall
        For j = 0 To jm - 1
            ' The right region starts at the wall's right column p2 and runs to the last cell
            ' column.
            For i = p2 To im - 1
                f = -1
                Z(0) = i
                TT(0) = j
                Z(1) = i
                TT(1) = j + 1
                Z(2) = i + 1
                TT(2) = j + 1
                Z(3) = i + 1
                TT(3) = j
                For il = 0 To 3
                    If Pw(Z(il), TT(il)).IsActive = True Then
                        f += 1
                        ReDim Preserve xp(f)
                        ReDim Preserve yp(f)
                        ReDim Preserve Values(f)
                        xp(f) = Pw(Z(il), TT(il)).X
                        yp(f) = Pw(Z(il), TT(il)).Y
                        Values(f) = Pw(Z(il), TT(il)).U
                    End If
                Next il
                If f >= 2 Then
                    For k = 0 To cnt
                        U1 = SMN + k * ShadeStep
                        U2 = U1 + ShadeStep
                        dftdn = CInt(255 - k * pMax)
                        upheaval = CInt(pMax * k / 2)
                        MyC = Color.FromArgb(upheaval, dftdn, 255)
                        Draw_GridShadeP(target, U1, U2, xp, yp, Values, Xo, Yo, MyG, MyC, MyWidth, MyHeight)
                    Next k
                End If
            Next i
        Next j

        'Show the RT
        S = "u"
        ' The label suffix comes from ProjectInfo's unit system; systems other than 1 and 2 get no
        ' unit text.
        Select Case DS.ProjectInfo.UnitSystem
            Case 1
                S += " (ksf)"
            Case 2
                S += " (kPa)"
        End Select
        ' The legend's x sits 100 pixels left of the graph's right edge in ScaleX units.
        RTx = CInt(Xo + (MyG.Xmax - MyG.Xmin) * MyG.ScaleX - 100)
        Try
            ' U1 and U2 are the red and green of the top band, passed with 255 for the bottom
            ' band's green and blue. Any exception from drawing the legend is ignored.
            U1 = pMax * cnt / 2
            U2 = 255 - cnt * pMax
            DrawShadeMeasure(target.Graphics, RTx, Yo + 30, 15, 130, SMN, Zmn, cnt, S, 7, 0, U1, 255, U2, 255, 255)
        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Clips a polygon with a value at each vertex to the value range IV1..IV2 and fills the
    ''' clipped area. The case tests assume IV1 is not above IV2.
    ''' </summary>
    Public Sub Draw_GridShadeP(ByRef target As PrintPageEventArgs, ByRef IV1 As Double, ByRef IV2 As Double, ByRef xp() As Double, ByRef yp() As Double,
    ByRef Val() As Double, ByVal Xo As Integer, ByVal yo As Integer, ByRef MyG As MODgraphs.GraphSetting, ByRef MyColor As Color,
    ByVal MyWidth As Integer, ByVal MyHeight As Integer)

        Dim vMin As Double, vMax As Double
        Dim nUp As Integer = xp.GetUpperBound(0)
        Dim v1 As Double, v2 As Double
        ' Each edge adds at most two points, so 2*(nUp+1) slots cover every edge including the
        ' closing one. np is the index of the last stored point.
        Dim Xc(nUp * 2 + 1) As Double
        Dim Yc(nUp * 2 + 1) As Double
        vMin = Math.Min(IV1, IV2)
        vMax = Math.Max(IV1, IV2)
        Dim i1 As Integer, i2 As Integer
        Dim np As Integer = -1
        Dim MyBrush As SolidBrush
        Dim MyPen As Pen
        Dim scX As Double, scY As Double
        Dim sx As Integer, sy As Integer
        Dim x0 As Double, y0 As Double
        Dim xa As Integer, ya As Integer, xb As Integer, yb As Integer
        Dim MyPath As System.Drawing.Drawing2D.GraphicsPath
        Dim g As Graphics

        ' Edges run vertex i1 to i1+1; the edge from the last vertex back to the first is handled
        ' after the loop.
        For i1 = 0 To nUp - 1
            i2 = i1 + 1
            v1 = Val(i1)
            v2 = Val(i2)
            ' An edge lying wholly below or wholly above the band adds nothing.
            If v1 < IV1 And v2 < IV1 Then Continue For
            If v1 > IV2 And v2 > IV2 Then Continue For
            ' An edge with both ends inside the band adds both vertices. For band 1..2, an edge
            ' with values 1.5 to 1.8 adds both endpoints.
            If vMin <= v1 And v1 <= vMax And v2 >= vMin And v2 <= vMax Then
                Xc(np + 1) = xp(i1)
                Yc(np + 1) = yp(i1)
                Xc(np + 2) = xp(i2)
                Yc(np + 2) = yp(i2)
                np = np + 2
            ElseIf v1 <= IV1 And v2 >= IV1 And v2 <= IV2 Then
                ' Find_InterValPoint gets the level, both endpoints with their values and the
                ' output slots. Here the edge rises into the band, so the IV1 crossing comes
                ' first, then the inside vertex.
                Mod_Math.Find_InterValPoint(IV1, xp(i1), yp(i1), Val(i1), xp(i2), yp(i2), Val(i2), Xc(np + 1), Yc(np + 1))
                Xc(np + 2) = xp(i2)
                Yc(np + 2) = yp(i2)
                np = np + 2
            ElseIf v1 <= IV1 And v2 >= IV2 Then
                ' An edge rising through the whole band, such as 0.5 to 2.5 for band 1..2, adds
                ' the crossings at IV1 and IV2 in that order.
                Mod_Math.Find_InterValPoint(IV1, xp(i1), yp(i1), Val(i1), xp(i2), yp(i2), Val(i2), Xc(np + 1), Yc(np + 1))
                Mod_Math.Find_InterValPoint(IV2, xp(i1), yp(i1), Val(i1), xp(i2), yp(i2), Val(i2), Xc(np + 2), Yc(np + 2))
                np = np + 2
            ElseIf v1 > IV2 And v2 <= IV1 Then
                ' An edge falling through the band adds IV2 first, so points keep their order
                ' along the walk.
                Mod_Math.Find_InterValPoint(IV2, xp(i1), yp(i1), Val(i1), xp(i2), yp(i2), Val(i2), Xc(np + 1), Yc(np + 1))
                Mod_Math.Find_InterValPoint(IV1, xp(i1), yp(i1), Val(i1), xp(i2), yp(i2), Val(i2), Xc(np + 2), Yc(np + 2))
                np = np + 2
            ElseIf v1 >= IV1 And v1 <= IV2 And v2 < IV1 Then
                Xc(np + 1) = xp(i1)
                Yc(np + 1) = yp(i1)
                Mod_Math.Find_InterValPoint(IV1, xp(i1), yp(i1), Val(i1), xp(i2), yp(i2), Val(i2), Xc(np + 2), Yc(np + 2))
                np = np + 2
            ElseIf v1 >= IV1 And v1 <= IV2 And v2 > IV2 Then
                Xc(np + 1) = xp(i1)
                Yc(np + 1) = yp(i1)
                Mod_Math.Find_InterValPoint(IV2, xp(i1), yp(i1), Val(i1), xp(i2), yp(i2), Val(i2), Xc(np + 2), Yc(np + 2))
                np = np + 2
            ElseIf v1 > IV2 And v2 >= IV1 And v2 <= IV2 Then
                Mod_Math.Find_InterValPoint(IV2, xp(i1), yp(i1), Val(i1), xp(i2), yp(i2), Val(i2), Xc(np + 1), Yc(np + 1))
                Xc(np + 2) = xp(i2)
                Yc(np + 2) = yp(i2)
                np = np + 2
            End If
        Next i1

        'Closing edge
        i1 = nUp
        ' The closing edge joins the last vertex to the first, using the same cases as the loop.
        i2 = 0
        v1 = Val(i1)
        v2 = Val(i2)
        ' The closing edge is skipped when both its ends are at or below IV1, or both at or above
        ' IV2.
        If Not (v1 <= IV1 And v2 <= IV1) And Not (v1 >= IV2 And v2 >= IV2) Then
            If vMin <= v1 And v1 <= vMax And v2 >= vMin And v2 <= vMax Then
                Xc(np + 1) = xp(i1)
                Yc(np + 1) = yp(i1)
                Xc(np + 2) = xp(i2)
                Yc(np + 2) = yp(i2)
                np = np + 2
            ElseIf v1 <= IV1 And v2 >= IV1 And v2 <= IV2 Then
                Mod_Math.Find_InterValPoint(IV1, xp(i1), yp(i1), Val(i1), xp(i2), yp(i2), Val(i2), Xc(np + 1), Yc(np + 1))
                Xc(np + 2) = xp(i2)
                Yc(np + 2) = yp(i2)
                np = np + 2
            ElseIf v1 <= IV1 And v2 >= IV2 Then
                Mod_Math.Find_InterValPoint(IV1, xp(i1), yp(i1), Val(i1), xp(i2), yp(i2), Val(i2), Xc(np + 1), Yc(np + 1))
                Mod_Math.Find_InterValPoint(IV2, xp(i1), yp(i1), Val(i1), xp(i2), yp(i2), Val(i2), Xc(np + 2), Yc(np + 2))
                np = np + 2
            ElseIf v1 > IV2 And v2 <= IV1 Then
                Mod_Math.Find_InterValPoint(IV2, xp(i1), yp(i1), Val(i1), xp(i2), yp(i2), Val(i2), Xc(np + 1), Yc(np + 1))
                Mod_Math.Find_InterValPoint(IV1, xp(i1), yp(i1), Val(i1), xp(i2), yp(i2), Val(i2), Xc(np + 2), Yc(np + 2))
                np = np + 2
            ElseIf v1 >= IV1 And v1 <= IV2 And v2 < IV1 Then
                Xc(np + 1) = xp(i1)
                Yc(np + 1) = yp(i1)
                Mod_Math.Find_InterValPoint(IV1, xp(i1), yp(i1), Val(i1), xp(i2), yp(i2), Val(i2), Xc(np + 2), Yc(np + 2))
                np = np + 2
            ElseIf v1 >= IV1 And v1 <= IV2 And v2 > IV2 Then
                Xc(np + 1) = xp(i1)
                Yc(np + 1) = yp(i1)
                Mod_Math.Find_InterValPoint(IV2, xp(i1), yp(i1), Val(i1), xp(i2), yp(i2), Val(i2), Xc(np + 2), Yc(np + 2))
                np = np + 2
            ElseIf v1 > IV2 And v2 >= IV1 And v2 <= IV2 Then
                Mod_Math.Find_InterValPoint(IV2, xp(i1), yp(i1), Val(i1), xp(i2), yp(i2), Val(i2), Xc(np + 1), Yc(np + 1))
                Xc(np + 2) = xp(i2)
                Yc(np + 2) = yp(i2)
                np = np + 2
            End If
        End If

        ' Nothing is drawn when no point, or only one, was kept.
        If np <= 0 Then Exit Sub

        MyBrush = New SolidBrush(Color.Blue)
        MyPen = New Pen(Color.Orange)
        MyPen.Width = 1
        scX = MyG.ScaleX
        scY = MyG.ScaleY
        ' With auto scale, the scale fits the data into the page area less 40 pixels across and 50
        ' down: width 840 over an x span of 20 gives 40 pixels per unit.
        If MyG.UseAutoScale = True Then
            scX = (MyWidth - 40) / Math.Abs(MyG.Xmax - MyG.Xmin)
            scY = (MyHeight - 50) / Math.Abs(MyG.Ymax - MyG.Ymin)
        End If
        ' Reversing x flips the sign and measures from Xmax instead of Xmin.
        If MyG.ReverseX = False Then
            sx = 1
            x0 = MyG.Xmin
        Else
            sx = -1
            x0 = MyG.Xmax
        End If
        If MyG.ReverseY = False Then
            sy = 1
            y0 = MyG.Ymin
        Else
            sy = -1
            y0 = MyG.Ymax
        End If

        MyPath = New System.Drawing.Drawing2D.GraphicsPath
        g = target.Graphics
        MyBrush.Color = MyColor
        MyPen.Color = Color.Pink
        If np >= 1 Then
            ' x maps to Xo + (x - x0)*sx*scX and y to yo + (Ymax - y)*scY, so larger y is higher
            ' on the page. With Xo 50, x0 0, scale 10 and x = 3, xb = 80.
            xa = CInt(Xo + (Xc(0) - x0) * sx * scX)
            ya = CInt(yo + (MyG.Ymax - Yc(0)) * scY)
            For i1 = 1 To np
                xb = CInt(Xo + (Xc(i1) - x0) * sx * scX)
                yb = CInt(yo + (MyG.Ymax - Yc(i1)) * scY)
                MyPath.AddLine(xa, ya, xb, yb)
                xa = xb
                ya = yb
            Next i1
            ' This last segment joins the last point back to the first, closing the path before
            ' the fill.
            xa = CInt(Xo + (Xc(np) - x0) * sx * scX)
            ya = CInt(yo + (MyG.Ymax - Yc(np)) * scY)
            xb = CInt(Xo + (Xc(0) - x0) * sx * scX)
            yb = CInt(yo + (MyG.Ymax - Yc(0)) * scY)
            MyPath.AddLine(xa, ya, xb, yb)
            ' Only the fill is drawn, in the band colour set above; no outline is stroked.
            g.FillPath(MyBrush, MyPath)
        End If
        MyPath.Dispose()
        MyBrush.Dispose()
        MyPen.Dispose()
    End Sub

    ''' <summary>
    ''' Appends one groundwater record to e. Because W is ByRef, missing arrays and surface lines
    ''' are created on the caller's object as a side effect.
    ''' </summary>
    Public Sub WaterToString(ByRef e As String, ByRef W As GroundWater, ByRef DIVS As String, ByRef MyVER As Double)
        e = e & W.g & DIVS & W.Vary & vbCrLf
        Dim i As Integer
        Dim n As Integer = W.Mode.GetUpperBound(0)
        ' n is the upper bound of Mode, so n+1 entries follow, and every per-entry array is
        ' indexed 0 to n.
        e = e & n & vbCrLf
        e = e & W.X & DIVS & W.Y & vbCrLf
        ' Arrays absent in the object are created with n+1 False entries, so the loop can write
        ' them.
        If W.ConstantHead Is Nothing Then W.ConstantHead = New Boolean(n) {}
        If W.UsePorePressureLines Is Nothing Then W.UsePorePressureLines = New Boolean(n) {}
        If W.UpdatePressures Is Nothing Then W.UpdatePressures = New Boolean(n) {}
        Dim SurfText As String
        If W.CustomSurface Is Nothing Then
            ReDim Preserve W.CustomSurface(n)
        End If
        For i = 0 To n
            ' Numbers and Booleans are written in the current culture's text form, and CDbl and
            ' CBool read them back the same way.
            ' Fields and lines are written only for the versions StringToWater reads them in.
            e = e & W.Dexc(i) & DIVS & W.Mode(i) & DIVS & W.Type(i) & DIVS
            If MyVER >= 8.117 Then e = e & W.UseLining(i) & DIVS
            If MyVER >= 8.168 Then e = e & W.UpdatePressures(i) & DIVS
            e = e & W.Z(i) & DIVS & W.Zexc(i) & vbCrLf
            ' A missing surface line is replaced with a new one, so ToString below always has an
            ' object to call.
            If W.CustomSurface(i) Is Nothing Then W.CustomSurface(i) = New ModBorings.SurfaceLine
            If MyVER >= 8.17 Then
                e = e & W.UseCustomSurface(i) & vbCrLf
                SurfText = W.CustomSurface(i).ToString(DIVS, MyVER)
                e = e & SurfText
            End If
            If MyVER >= 8.176 Then e = e & W.ConstantHead(i) & vbCrLf
            If MyVER >= 8.177 Then e = e & W.UsePorePressureLines(i) & vbCrLf
        Next i
    End Sub

    ''' <summary>
    ''' Reads a record written by WaterToString, starting at character nST of e, and returns the
    ''' position just after the record for the next reader.
    ''' </summary>
    Public Function StringToWater(ByRef e As String, ByVal nST As Integer, ByRef W As GroundWater, ByRef DIVS As String, ByRef MyVER As Double) As Integer
        Dim tmp As String, s As String
        Dim eL As Object = e.Length - 1
        Dim i As Integer
        Dim pos As Integer = nST
        ' Each read takes the text up to the delimiter. pos then moves past it by one for DIVS and
        ' two for vbCrLf, so DIVS is expected to be one character long.
        W.g = GetTextToChar(e, pos, eL, DIVS, True)
        tmp = W.g.ToString
        ' The move relies on W.g.ToString giving back as many characters as the token read.
        pos = pos + tmp.Length + 1
        W.Vary = GetTextToChar(e, pos, eL, vbCrLf, True)
        tmp = W.Vary.ToString
        pos = pos + tmp.Length + 2
        s = GetTextToChar(e, pos, eL, vbCrLf, True)
        ' n is the last index, matching the count line written by WaterToString.
        Dim n As Integer = CInt(s)
        tmp = s.ToString
        pos = pos + tmp.Length + 2
        s = GetTextToChar(e, pos, eL, DIVS, True)
        W.X = CDbl(s)
        tmp = s.ToString
        pos = pos + tmp.Length + 1
        s = GetTextToChar(e, pos, eL, vbCrLf, True)
        W.Y = CDbl(s)
        tmp = s.ToString
        pos = pos + tmp.Length + 2
        ' These arrays are resized to n+1 and every entry is overwritten below. The next four are
        ' made new.
        ReDim Preserve W.Dexc(n)
        ReDim Preserve W.Type(n)
        ReDim Preserve W.Z(n)
        ReDim Preserve W.Zexc(n)
        ReDim Preserve W.Mode(n)
        ReDim Preserve W.UseLining(n)
        ReDim Preserve W.UpdatePressures(n)
        W.ConstantHead = New Boolean(n) {}
        W.CustomSurface = New ModBorings.SurfaceLine(n) {}
        W.UseCustomSurface = New Boolean(n) {}
        W.UsePorePressureLines = New Boolean(n) {}
        For i = 0 To n
            tmp = GetTextToChar(e, pos, eL, DIVS, True)
            W.Dexc(i) = CDbl(tmp)
            pos = pos + tmp.Length + 1
            tmp = GetTextToChar(e, pos, eL, DIVS, True)
            W.Mode(i) = CInt(tmp)
            pos = pos + tmp.Length + 1
            tmp = GetTextToChar(e, pos, eL, DIVS, True)
            W.Type(i) = CInt(tmp)
            pos = pos + tmp.Length + 1
            If MyVER >= 8.117 Then
                tmp = GetTextToChar(e, pos, eL, DIVS, True)
                W.UseLining(i) = CBool(tmp)
                pos = pos + tmp.Length + 1
            Else
                W.UseLining(i) = False
            End If
            If MyVER >= 8.168 Then
                tmp = GetTextToChar(e, pos, eL, DIVS, True)
                W.UpdatePressures(i) = CBool(tmp)
                pos = pos + tmp.Length + 1
            Else
                W.UpdatePressures(i) = False
            End If
            ' For records older than 9.051, an entry without lining always has UpdatePressures set
            ' True, whatever was stored.
            If Not W.UseLining(i) And MyVER < 9.051 Then W.UpdatePressures(i) = True
            tmp = GetTextToChar(e, pos, eL, DIVS, True)
            W.Z(i) = CDbl(tmp)
            pos = pos + tmp.Length + 1
            tmp = GetTextToChar(e, pos, eL, vbCrLf, True)
            W.Zexc(i) = CDbl(tmp)
            pos = pos + tmp.Length + 2
            ' Every entry gets a fresh surface line, so pre-8.17 records still have a non-Nothing
            ' surface.
            W.CustomSurface(i) = New ModBorings.SurfaceLine
            If MyVER >= 8.17 Then
                tmp = GetTextToChar(e, pos, eL, vbCrLf, True)
                W.UseCustomSurface(i) = CBool(tmp)
                pos = pos + tmp.Length + 2
                ' FromString is handed pos by reference, and the next field is read from the
                ' position it leaves.
                W.CustomSurface(i).FromString(e, DIVS, pos, MyVER)
            End If
            If MyVER >= 8.176 Then
                tmp = GetTextToChar(e, pos, eL, vbCrLf, True)
                W.ConstantHead(i) = CBool(tmp)
                pos = pos + tmp.Length + 2
            Else
                W.ConstantHead(i) = False
            End If
            If MyVER >= 8.177 Then
                tmp = GetTextToChar(e, pos, eL, vbCrLf, True)
                W.UsePorePressureLines(i) = CBool(tmp)
                pos = pos + tmp.Length + 2
            Else
                W.UsePorePressureLines(i) = False
            End If
        Next i
        ' For a record read from nST = 0, the returned pos is the index of the first character
        ' after its last vbCrLf.
        Return pos
    End Function
End Module
