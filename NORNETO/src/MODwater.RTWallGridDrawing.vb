' Draws groundwater-grid overlays on a GDI+ Graphics surface, using one world-to-pixel mapping
' taken from a GraphSetting. Draw_GridShade clips a closed polygon of valued vertices to the band
' between two levels and fills what remains. The other two routines mark grid nodes whose
' Detect_RT_Wall_POS result equals a given code: one covers the whole grid, and the other covers a
' single node and its eight neighbours and returns text describing the neighbours that test
' positive. Every routine maps X as Xo + (X - XMin) * ScaleX, or from XMax with a negated factor
' when the axis is reversed, and Y as Yo + (YMax - Y) * ScaleY. Each routine creates and disposes
' its own pens, brushes, fonts and paths and keeps no state between calls.
Imports System.Math
Imports System
Imports System.String
Imports System.Drawing


Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.FileIO
Imports Microsoft.VisualBasic.FileIO.FileSystem

Imports ZedGraph


Partial Module MODwater


''' <summary>
''' Walks the closed polygon edge by edge (vertex i to i+1, then the last vertex back to 0). For
''' each edge it keeps the part whose values lie within IV1..IV2 and appends exactly two points for
''' that edge to X/Y. It then fills the polygon those points form in Mycolor. xp, yp and Val are
''' parallel arrays and need at least two entries.
''' </summary>
Public Sub Draw_GridShade(ByRef g As Graphics,
                          ByRef IV1 As Double,
                          ByRef IV2 As Double,
                          ByRef xp() As Double,
                          ByRef yp() As Double,
                          ByRef Val() As Double,
                          ByVal Xo As Integer,
                          ByVal yo As Integer,
                          ByRef MyG As MODgraphs.GraphSetting,
                          ByRef Mycolor As Color)


    ' mn is the last index, so the polygon has mn+1 vertices and mn+1 edges, counting the closing
    ' one.
    Dim mn As Integer = xp.GetUpperBound(0)


    Dim n As Integer
    Dim q As Integer
    Dim i As Integer


    Dim By1, By2 As Double

    ' Each edge adds at most two points, so 2(mn+1) slots suffice. With mn = 3 (four vertices),
    ' four edges give at most eight points, indices 0 to 7, which is mn*2+1.
    Dim X() As Double = New Double(mn * 2 + 1) {}
    Dim V() As Double = New Double(mn * 2 + 1) {}
    Dim Y() As Double = New Double(mn * 2 + 1) {}

    Dim qq As Integer
    Dim xg1, xg2 As Double
    Dim v1, v2 As Double

    qq = 0

    ' By1/By2 put the limits in order for the fully-inside test. The remaining branches compare
    ' against IV1 and IV2 directly, which assumes IV1 <= IV2.
    By1 = System.Math.Min(IV1, IV2)
    By2 = System.Math.Max(IV1, IV2)

    ' n is the index of the last point written. Starting at -1 makes the first contributing edge
    ' fill slots 0 and 1; after k contributing edges, n = 2k - 1.
    n = -1

    v1 = Val(0)
    v2 = Val(1)
    Dim YY1, YY2 As Double

    For i = 0 To mn - 1 Step 1
        q = i + 1

        xg1 = Val(i)
        xg2 = Val(q)

        ' The branch decides how the edge meets the band. With IV1 = 10 and IV2 = 20: values 5 and
        ' 15 give the crossing at 10 and then vertex q; 5 and 25 give crossings at 10 then 20; 25
        ' and 5 give 20 then 10, so points follow the edge's direction. Edges lying wholly below
        ' or wholly above add nothing.
        If (xg1 < IV1 And xg2 < IV1) Then

        ElseIf (xg1 > IV2 And xg2 > IV2) Then

        ElseIf (xg1 >= By1) And (xg1 <= By2) And (xg2 >= By1) And (xg2 <= By2) Then
            X(n + 1) = xp(i)
            Y(n + 1) = yp(i)

            X(n + 2) = xp(q)
            Y(n + 2) = yp(q)
            n = n + 2

        ElseIf (xg1 <= IV1) And (xg2 >= IV1) And (xg2 <= IV2) Then
            ' Find_InterValPoint receives the level, both end points with their values, and the
            ' slot X(n+1), Y(n+1) that holds this edge's first point. n advances by two in every
            ' contributing branch.
            YY1 = Find_InterValPoint(IV1, xp(i), yp(i), Val(i), xp(q), yp(q), Val(q), X(n + 1), Y(n + 1))
            X(n + 2) = xp(q)
            Y(n + 2) = yp(q)
            n = n + 2
        ElseIf (xg1 <= IV1) And (xg2 >= IV2) Then

            YY1 = Find_InterValPoint(IV1, xp(i), yp(i), Val(i), xp(q), yp(q), Val(q), X(n + 1), Y(n + 1))
            YY2 = Find_InterValPoint(IV2, xp(i), yp(i), Val(i), xp(q), yp(q), Val(q), X(n + 2), Y(n + 2))

            n = n + 2

        ElseIf (xg1 > IV2) And (xg2 <= IV1) Then

            YY1 = Find_InterValPoint(IV2, xp(i), yp(i), Val(i), xp(q), yp(q), Val(q), X(n + 1), Y(n + 1))
            YY2 = Find_InterValPoint(IV1, xp(i), yp(i), Val(i), xp(q), yp(q), Val(q), X(n + 2), Y(n + 2))

            n = n + 2

        ElseIf (xg1 >= IV1) And (xg1 <= IV2) And (xg2 < IV1) Then
            X(n + 1) = xp(i)
            Y(n + 1) = yp(i)

            YY2 = Find_InterValPoint(IV1, xp(i), yp(i), Val(i), xp(q), yp(q), Val(q), X(n + 2), Y(n + 2))

            n = n + 2

        ElseIf (xg1 >= IV1) And (xg1 <= IV2) And (xg2 > IV2) Then
            X(n + 1) = xp(i)
            Y(n + 1) = yp(i)
            YY2 = Find_InterValPoint(IV2, xp(i), yp(i), Val(i), xp(q), yp(q), Val(q), X(n + 2), Y(n + 2))
            n = n + 2
        ElseIf (xg1 > IV2) And (xg2 >= IV1) And (xg2 <= IV2) Then

            YY1 = Find_InterValPoint(IV2, xp(i), yp(i), Val(i), xp(q), yp(q), Val(q), X(n + 1), Y(n + 1))
            X(n + 2) = xp(q)
            Y(n + 2) = yp(q)
            n = n + 2
        Else

        End If
    Next i

    ' The closing edge, from the last vertex back to vertex 0, uses the same case table. Its first
    ' two tests use <= and >=, though, so an edge whose two ends both sit exactly on IV1 (or both
    ' on IV2) is skipped here, while the loop adds such an edge as inside.
    i = mn
    q = 0

    xg1 = Val(i)
    xg2 = Val(q)

    If (xg1 <= IV1) And (xg2 <= IV1) Then


    ElseIf (xg1 >= IV2) And (xg2 >= IV2) Then

    ElseIf (xg1 >= By1) And (xg1 <= By2) And (xg2 >= By1) And (xg2 <= By2) Then

        X(n + 1) = xp(i)
        Y(n + 1) = yp(i)
        X(n + 2) = xp(q)
        Y(n + 2) = yp(q)
        n = n + 2

    ElseIf (xg1 <= IV1) And (xg2 >= IV1) And (xg2 <= IV2) Then
        YY1 = Find_InterValPoint(IV1, xp(i), yp(i), Val(i), xp(q), yp(q), Val(q), X(n + 1), Y(n + 1))
        X(n + 2) = xp(q)
        Y(n + 2) = yp(q)
        n = n + 2
    ElseIf (xg1 <= IV1) And (xg2 >= IV2) Then

        YY1 = Find_InterValPoint(IV1, xp(i), yp(i), Val(i), xp(q), yp(q), Val(q), X(n + 1), Y(n + 1))
        YY2 = Find_InterValPoint(IV2, xp(i), yp(i), Val(i), xp(q), yp(q), Val(q), X(n + 2), Y(n + 2))

        n = n + 2

    ElseIf (xg1 > IV2) And (xg2 <= IV1) Then

        YY1 = Find_InterValPoint(IV2, xp(i), yp(i), Val(i), xp(q), yp(q), Val(q), X(n + 1), Y(n + 1))
        YY2 = Find_InterValPoint(IV1, xp(i), yp(i), Val(i), xp(q), yp(q), Val(q), X(n + 2), Y(n + 2))

        n = n + 2

    ElseIf (xg1 >= IV1) And (xg1 <= IV2) And (xg2 < IV1) Then
        X(n + 1) = xp(i)
        Y(n + 1) = yp(i)

        YY2 = Find_InterValPoint(IV1, xp(i), yp(i), Val(i), xp(q), yp(q), Val(q), X(n + 2), Y(n + 2))

        n = n + 2

    ElseIf (xg1 >= IV1) And (xg1 <= IV2) And (xg2 > IV2) Then
        X(n + 1) = xp(i)
        Y(n + 1) = yp(i)
        YY2 = Find_InterValPoint(IV2, xp(i), yp(i), Val(i), xp(q), yp(q), Val(q), X(n + 2), Y(n + 2))
        n = n + 2
    ElseIf (xg1 > IV2) And (xg2 >= IV1) And (xg2 <= IV2) Then

        YY1 = Find_InterValPoint(IV2, xp(i), yp(i), Val(i), xp(q), yp(q), Val(q), X(n + 1), Y(n + 1))
        X(n + 2) = xp(q)
        Y(n + 2) = yp(q)
        n = n + 2
    Else

    End If


    ' n only grows by two from -1, so it reaches here as -1 (no edge touched the band) or as an
    ' odd number of at least 1.
    If n <= 0 Then Exit Sub

    Dim MySB As New SolidBrush(Color.Blue)
    Dim Mypen As New System.Drawing.Pen(Color.Orange)
    Mypen.Width = 1
    Dim ScaleX, ScaleY As Double

    ScaleX = MyG.ScaleX
    ScaleY = MyG.ScaleY

    ' With ReverseX the reference becomes XMax and the factor flips sign. For example, with XMin
    ' 0, XMax 100, ScaleX 2, Xo 50 and X = 10, the normal result is 50 + 20 = 70 and the reversed
    ' one is 50 + 180 = 230.
    Dim mMx As Integer, mXx As Double
    If MyG.ReverseX = False Then
        mMx = 1
        mXx = MyG.XMin
    Else
        mMx = -1
        mXx = MyG.XMax
    End If

    Dim mMy As Integer, mXy As Double
    If MyG.ReverseY = False Then
        mMy = 1
        mXy = MyG.YMin
    Else
        mMy = -1
        mXy = MyG.YMax
    End If

    Dim X1, Y1 As Integer
    Dim x2, y2 As Integer

    Dim MYpath As New System.Drawing.Drawing2D.GraphicsPath
    MySB.Color = Mycolor
    Mypen.Color = Color.Pink

    If n >= 1 Then
        ' Y always uses YMax - Y, so larger values plot higher on screen. Assigning the Double
        ' result to an Integer rounds to the nearest whole pixel, with ties going to even.
        X1 = Xo + (X(0) - mXx) * mMx * ScaleX
        Y1 = yo + (MyG.YMax - Y(0)) * ScaleY

        ' Segments 0→1→…→n are added in order, and the segment n→0 added after the loop closes the
        ' figure before it is filled.
        For i = 1 To n
            x2 = Xo + (X(i) - mXx) * mMx * ScaleX
            y2 = yo + (MyG.YMax - Y(i)) * ScaleY

            MYpath.AddLine(X1, Y1, x2, y2)

            X1 = x2
            Y1 = y2
        Next i

        X1 = Xo + (X(n) - mXx) * mMx * ScaleX
        Y1 = yo + (MyG.YMax - Y(n)) * ScaleY

        x2 = Xo + (X(0) - mXx) * mMx * ScaleX
        y2 = yo + (MyG.YMax - Y(0)) * ScaleY

        MYpath.AddLine(X1, Y1, x2, y2)
        g.FillPath(MySB, MYpath)
    End If
    ' The path, pen and brush belong to this call and are released here.
    MYpath.Dispose()
    Mypen.Dispose()
    MySB.Dispose()

End Sub


''' <summary>
''' Scans every node of Pw and draws only those whose Detect_RT_Wall_POS value equals MyVAL. Each
''' matching node gets an X mark coloured by IsActive and an "i, j" label. Its neighbour in the next
''' j column gets a smaller cross.
''' </summary>
Public Sub DrawGroundWaterGrid_RT_Wal_POS(ByRef g As Graphics,
                                          ByRef Pw(,) As GroundWaterPoint,
                                          ByRef R As MOD_RT_WALL.RT_Wall,
                                          ByRef MyG As MODgraphs.GraphSetting,
                                          ByVal MyI As MODprojectInfo.ProjectInformation,
                                          ByVal Xo As Integer,
                                          ByVal Yo As Integer,
                                          ByVal MyVAL As Integer
                                          )

    Dim i, j, k As Integer
    Dim X, Y As Integer
    Dim n As Integer
    Dim x1, y1 As Integer
    Dim x2, y2 As Integer
    Dim x3, y3 As Integer
    Dim x4, y4 As Integer
    Dim x5, y5 As Integer
    Dim x6, y6 As Integer

    Dim r3 As Integer = 8
    Dim r2 As Integer = 20
    Dim r1 As Integer = 8

    Dim P As New System.Drawing.Pen(System.Drawing.Color.OrangeRed)
    Dim sB As New SolidBrush(Color.Red)
    Dim ScaleX, ScaleY As Double

    ScaleX = MyG.ScaleX
    ScaleY = MyG.ScaleY

    Dim mMx As Integer, mXx As Double
    Dim mMy As Integer, mXy As Double

    If MyG.ReverseX = False Then
        mMx = 1
        mXx = MyG.XMin
    Else
        mMx = -1
        mXx = MyG.XMax
    End If


    If MyG.ReverseY = False Then
        mMy = 1
        mXy = MyG.YMin
    Else
        mMy = -1
        mXy = MyG.YMax
    End If

    P.Width = 1
    Dim MyFont As New System.Drawing.Font("Arial", 6, FontStyle.Regular)
    Dim TX, TY As Single

    n = 0

    Dim Rx, Ry, Sx, Sy As Double
    Dim Velo As Integer
    Dim MyString As String

    For i = 0 To Pw.GetUpperBound(0) Step 1
        For j = 0 To Pw.GetUpperBound(1) Step 1
            ' Detect_RT_Wall_POS runs once per node at its world X, Y, and only an exact match
            ' with MyVAL is drawn. A 50 by 40 grid therefore means 2000 calls per draw.
            Velo = Detect_RT_Wall_POS(R, Pw(i, j).X, Pw(i, j).Y)

            If Velo = MyVAL Then

                x1 = Xo + (Pw(i, j).X - mXx) * mMx * ScaleX
                y1 = Yo + (MyG.YMax - Pw(i, j).Y) * ScaleY

                If Pw(i, j).IsActive = True Then
                    P.Color = Color.Red
                Else
                    P.Color = Color.Gray
                End If

                ' Two diagonals of ±2 px form a 5-by-5 px X centred on the node: red when active,
                ' gray otherwise.
                g.DrawLine(P, x1 - 2, y1 - 2, x1 + 2, y1 + 2)
                g.DrawLine(P, x1 - 2, y1 + 2, x1 + 2, y1 - 2)

                ' X and x are the same variable, because VB names ignore case; here it holds the
                ' node's n. When n > 0, Fr must have at least n+1 entries, since the loop reads
                ' Fr(0) through Fr(n). It also needs two entries for the final read, which leaves
                ' Rx equal to Fr(1).
                x = Pw(i, j).n
                Rx = 0
                If x > 0 Then
                    For k = 0 To x Step 1

                        Rx += Pw(i, j).Fr(k)
                    Next k
                    Rx = Pw(i, j).Fr(1)

                End If

                ' The label reads like "3, 7" and is drawn 2 px right of and below the node in 6
                ' pt Arial with the red brush.
                MyString = i & "," & " " & j
                TX = x1 + 2
                TY = y1 + 2
                g.DrawString(MyString, MyFont, sB, TX, TY)
                '////////////////////////////////////////////////////////////////////////////////////

                If j < Pw.GetUpperBound(1) Then
                ' x and y are reused as indices of the neighbour node. Its cross spans 3 px
                ' horizontally and 7 px vertically.
                x = i : y = j + 1
                ' A matching node in the last j column has no Pw(i, j+1), so no neighbour is
                ' marked there. The neighbour's colour follows the centre node's
                ' IsActive, not its own.
                x1 = Xo + (Pw(x, y).X - mXx) * mMx * ScaleX
                y1 = Yo + (MyG.YMax - Pw(x, y).Y) * ScaleY
                If Pw(i, j).IsActive = True Then
                    P.Color = Color.LightYellow
                Else
                    P.Color = Color.HotPink
                End If

                g.DrawLine(P, x1 - 1, y1 - 3, x1 + 1, y1 + 3)
                g.DrawLine(P, x1 - 1, y1 + 3, x1 + 1, y1 - 3)
                End If

            End If
        Next j

    Next i

    ' The font, brush and pen are created per call and released here.
    MyFont.Dispose()
    sB.Dispose()
    P.Dispose()
End Sub

''' <summary>
''' Works on the single node (i, j). If its Detect_RT_Wall_POS value equals MyVAL, it draws that
''' node and its label, then marks all eight neighbours. Each neighbour whose own detector value is
''' positive is drawn red and described in the returned text.
''' </summary>
Public Function DrawGroundWaterGrid_RT_Wal_NODE(ByRef g As Graphics,
                                          ByRef Pw(,) As GroundWaterPoint,
                                          ByRef R As MOD_RT_WALL.RT_Wall,
                                          ByRef MyG As MODgraphs.GraphSetting,
                                          ByVal MyI As MODprojectInfo.ProjectInformation,
                                          ByVal Xo As Integer,
                                          ByVal Yo As Integer,
                                          ByVal MyVAL As Integer,
                                          ByVal i As Integer, ByVal j As Integer) As String

    Dim k As Integer
    Dim X, Y As Integer
    Dim n As Integer
    Dim x1, y1 As Integer
    Dim x2, y2 As Integer
    Dim x3, y3 As Integer
    Dim x4, y4 As Integer
    Dim x5, y5 As Integer
    Dim x6, y6 As Integer

    Dim r3 As Integer = 8
    Dim r2 As Integer = 20
    Dim r1 As Integer = 8

    Dim P As New System.Drawing.Pen(System.Drawing.Color.OrangeRed)
    Dim sB As New SolidBrush(Color.Red)
    Dim ScaleX, ScaleY As Double

    ScaleX = MyG.ScaleX
    ScaleY = MyG.ScaleY

    Dim mMx As Integer, mXx As Double
    Dim mMy As Integer, mXy As Double


    If MyG.ReverseX = False Then
        mMx = 1
        mXx = MyG.XMin
    Else
        mMx = -1
        mXx = MyG.XMax
    End If

    If MyG.ReverseY = False Then
        mMy = 1
        mXy = MyG.YMin
    Else
        mMy = -1
        mXy = MyG.YMax
    End If


    P.Width = 1
    Dim MyFont As New System.Drawing.Font("Arial", 6, FontStyle.Regular)
    Dim TX, TY As Single

    n = 0

    Dim Rx, Ry, Sx, Sy As Double
    Dim Velo As Integer
    Dim MyString As String
    Dim MyInfo As String = " "
    'E1==========================

    Velo = Detect_RT_Wall_POS(R, Pw(i, j).X, Pw(i, j).Y)

    ' On no match, nothing is drawn and the function returns " ".
    If Velo = MyVAL Then
        x1 = Xo + (Pw(i, j).X - mXx) * mMx * ScaleX
        y1 = Yo + (MyG.YMax - Pw(i, j).Y) * ScaleY

        If Pw(i, j).IsActive = True Then
            P.Color = Color.Red
        Else
            P.Color = Color.Gray
        End If
        g.DrawLine(P, x1 - 2, y1 - 2, x1 + 2, y1 + 2)
        g.DrawLine(P, x1 - 2, y1 + 2, x1 + 2, y1 - 2)

        ' n first holds the node's count for the Fr loop, which needs Fr(0) through Fr(n) and
        ' Fr(1). It is reused below for each neighbour's detector result.
        n = Pw(i, j).n
        Rx = 0
        If n > 0 Then
            For k = 0 To n Step 1
                Rx += Pw(i, j).Fr(k)
            Next k
            Rx = Pw(i, j).Fr(1)

        End If

        ' The node label matches the one drawn by the whole-grid routine: "i, j" offset 2 px.
        MyString = i & "," & " " & j
        TX = x1 + 2
        TY = y1 + 2
        g.DrawString(MyString, MyFont, sB, TX, TY)

        '////////////////////////////////////////////////////////////////////////////////////
        'IJP0
        x = i - 1 : y = j

        ' Every neighbour index i±1, j±1 is read without a bounds check. i and j must therefore
        ' lie between 1 and one less than the upper bounds of Pw, or the array access throws
        ' IndexOutOfRangeException.
        x1 = Xo + (Pw(x, y).X - mXx) * mMx * ScaleX
        y1 = Yo + (MyG.YMax - Pw(x, y).Y) * ScaleY
        If Pw(i, j).IsActive = True Then
            P.Color = Color.LightGreen
        Else
            P.Color = Color.HotPink
        End If
        '==============================================
        n = Detect_RT_Wall_POS(R, Pw(x, y).X, Pw(x, y).Y)
        ' This first neighbour assigns MyInfo rather than appending to it, so the initial " " is
        ' dropped when (i-1, j) tests positive. A line reads like "i= 2, j= 5x,y) = 12.35, 4.1"
        ' followed by CRLF. Math.Round rounds halves to even.
        If n > 0 Then
            MyInfo = "i= " & x & ", j= " & y & "x,y) = " & Math.Round(Pw(x, y).X, 2) & ", " & Math.Round(Pw(x, y).Y, 2) & vbCrLf
            P.Color = Color.Red
        End If

        ' The four side neighbours get plus-shaped crosses of ±3 px. A positive detector result
        ' overrides the colour chosen from the centre's IsActive.
        g.DrawLine(P, x1 - 3, y1, x1 + 3, y1)
        g.DrawLine(P, x1, y1 + 3, x1, y1 - 3)
        '////////////////////////////////////////////////////////////////////////////////////////////////
        'IJm0
        x = i : y = j + 1
        x1 = Xo + (Pw(x, y).X - mXx) * mMx * ScaleX
        y1 = Yo + (MyG.YMax - Pw(x, y).Y) * ScaleY
        If Pw(i, j).IsActive = True Then
            P.Color = Color.Yellow
        Else
            P.Color = Color.HotPink
        End If
        '==============================================
        n = Detect_RT_Wall_POS(R, Pw(x, y).X, Pw(x, y).Y)
        If n > 0 Then
            ' Later neighbours append their lines, so the text lists positive neighbours in the
            ' order (i-1,j), (i,j+1), (i+1,j), (i,j-1), then the four diagonals.
            MyInfo = MyInfo & "i= " & x & ", j= " & y & "x,y) = " & Math.Round(Pw(x, y).X, 2) & ", " & Math.Round(Pw(x, y).Y, 2) & vbCrLf
            P.Color = Color.Red
        End If

        g.DrawLine(P, x1 - 3, y1, x1 + 3, y1)
        g.DrawLine(P, x1, y1 + 3, x1, y1 - 3)
        '////////////////////////////////////////////////////////////////////////////////////////////////
        'IJp0
        x = i + 1 : y = j
        x1 = Xo + (Pw(x, y).X - mXx) * mMx * ScaleX
        y1 = Yo + (MyG.YMax - Pw(x, y).Y) * ScaleY
        If Pw(i, j).IsActive = True Then
            P.Color = Color.Purple
        Else
            P.Color = Color.HotPink
        End If
        '==============================================
        n = Detect_RT_Wall_POS(R, Pw(x, y).X, Pw(x, y).Y)
        If n > 0 Then
            MyInfo = MyInfo & "i= " & x & ", j= " & y & "x,y) = " & Math.Round(Pw(x, y).X, 2) & ", " & Math.Round(Pw(x, y).Y, 2) & vbCrLf
            P.Color = Color.Red
        End If

        g.DrawLine(P, x1 - 3, y1, x1 + 3, y1)
        g.DrawLine(P, x1, y1 + 3, x1, y1 - 3)

        'IJm1
        x = i : y = j - 1
        x1 = Xo + (Pw(x, y).X - mXx) * mMx * ScaleX
        y1 = Yo + (MyG.YMax - Pw(x, y).Y) * ScaleY
        If Pw(i, j).IsActive = True Then
            P.Color = Color.LightYellow
        Else
            P.Color = Color.HotPink
        End If
        '==============================================
        n = Detect_RT_Wall_POS(R, Pw(x, y).X, Pw(x, y).Y)
        If n > 0 Then
            MyInfo = MyInfo & "i= " & x & ", j= " & y & "x,y) = " & Math.Round(Pw(x, y).X, 2) & ", " & Math.Round(Pw(x, y).Y, 2) & vbCrLf
            P.Color = Color.Red
        End If

        g.DrawLine(P, x1 - 3, y1, x1 + 3, y1)
        g.DrawLine(P, x1, y1 + 3, x1, y1 - 3)




        '///////////////////////////////////////////////////////////////////////////////////
        x = i - 1 : y = j - 1
        ' The diagonal neighbours get a flattened X, 7 px wide and 3 px tall, to tell them apart
        ' from the side crosses.
        x1 = Xo + (Pw(x, y).X - mXx) * mMx * ScaleX
        y1 = Yo + (MyG.YMax - Pw(x, y).Y) * ScaleY
        If Pw(i, j).IsActive = True Then
            P.Color = Color.LightYellow
        Else
            P.Color = Color.HotPink
        End If
        '====================
        n = Detect_RT_Wall_POS(R, Pw(x, y).X, Pw(x, y).Y)
        If n > 0 Then
            MyInfo = MyInfo & "i= " & x & ", j= " & y & "x,y) = " & Math.Round(Pw(x, y).X, 2) & ", " & Math.Round(Pw(x, y).Y, 2) & vbCrLf
            P.Color = Color.Red
        End If

        g.DrawLine(P, x1 - 3, y1 - 1, x1 + 3, y1 + 1)
        g.DrawLine(P, x1 - 3, y1 + 1, x1 + 3, y1 - 1)

        '//////////////////////////////////////////////////////////////////
        x = i + 1 : y = j - 1
        x1 = Xo + (Pw(x, y).X - mXx) * mMx * ScaleX
        y1 = Yo + (MyG.YMax - Pw(x, y).Y) * ScaleY
        If Pw(i, j).IsActive = True Then
            P.Color = Color.LightYellow
        Else
            P.Color = Color.HotPink
        End If
        '==================
        n = Detect_RT_Wall_POS(R, Pw(x, y).X, Pw(x, y).Y)
        If n > 0 Then
            MyInfo = MyInfo & "i= " & x & ", j= " & y & "x,y) = " & Math.Round(Pw(x, y).X, 2) & ", " & Math.Round(Pw(x, y).Y, 2) & vbCrLf
            P.Color = Color.Red
        End If
        If n > 0 Then P.Color = Color.Red
        g.DrawLine(P, x1 - 3, y1 - 1, x1 + 3, y1 + 1)
        g.DrawLine(P, x1 - 3, y1 + 1, x1 + 3, y1 - 1)
        '///////////////////////////////////////////////////////////////////////////////////////
        'P4
        x = i - 1 : y = j + 1
        x1 = Xo + (Pw(x, y).X - mXx) * mMx * ScaleX
        y1 = Yo + (MyG.YMax - Pw(x, y).Y) * ScaleY
        If Pw(i, j).IsActive = True Then
            P.Color = Color.LightYellow
        Else
            P.Color = Color.HotPink
        End If
        '==================
        n = Detect_RT_Wall_POS(R, Pw(x, y).X, Pw(x, y).Y)
        If n > 0 Then
            MyInfo = MyInfo & "i= " & x & ", j= " & y & "x,y) = " & Math.Round(Pw(x, y).X, 2) & ", " & Math.Round(Pw(x, y).Y, 2) & vbCrLf
            P.Color = Color.Red
        End If
        g.DrawLine(P, x1 - 3, y1 - 1, x1 + 3, y1 + 1)
        g.DrawLine(P, x1 - 3, y1 + 1, x1 + 3, y1 - 1)
        '//////////////////////////////////////////////////////////////////
        'P1

        x = i + 1 : y = j + 1
        ' The last diagonal, (i+1, j+1), also requires j below the upper bound of the second
        ' dimension.
        x1 = Xo + (Pw(x, y).X - mXx) * mMx * ScaleX
        y1 = Yo + (MyG.YMax - Pw(x, y).Y) * ScaleY
        If Pw(i, j).IsActive = True Then
            P.Color = Color.LightYellow
        Else
            P.Color = Color.HotPink
        End If
        '==================
        n = Detect_RT_Wall_POS(R, Pw(x, y).X, Pw(x, y).Y)
        If n > 0 Then
            MyInfo = MyInfo & "i= " & x & ", j= " & y & "x,y) = " & Math.Round(Pw(x, y).X, 2) & ", " & Math.Round(Pw(x, y).Y, 2) & vbCrLf
            P.Color = Color.Red
        End If
        g.DrawLine(P, x1 - 3, y1 - 1, x1 + 3, y1 + 1)
        g.DrawLine(P, x1 - 3, y1 + 1, x1 + 3, y1 - 1)

    End If

    MyFont.Dispose()
    sB.Dispose()
    P.Dispose()
    ' MyInfo holds only the lines for neighbours whose Detect_RT_Wall_POS value is above zero.
    ' With a match but no such neighbour, it is still " ".
    Return MyInfo
End Function

End Module
