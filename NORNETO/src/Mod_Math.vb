''' <summary>
''' Geometry, interpolation, statistics and array helpers shared by the whole program.
''' Angles are in radians unless a routine says otherwise. Points are (x, y) in the section
''' plane (y or z up) or in plan (x, y).
''' </summary>
Module Mod_Math

    '=====================================================================================
    ' INTERPOLATION
    '=====================================================================================

    ''' <summary>
    ''' Linear interpolation: the value at X on the straight line through (X1, Y1) and (X2, Y2).
    ''' X outside the interval extrapolates along the same line. Equal abscissae return Y1.
    ''' Example: X 5 between (0, 10) and (10, 20) gives 15.
    ''' </summary>
    Public Function Find_VALinBetweenX(ByVal X As Double, ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double) As Double
        If X2 = X1 Then Return Y1
        Return Y1 + (Y2 - Y1) * (X - X1) / (X2 - X1)
    End Function

    ''' <summary>
    ''' Same as the five-argument form with the two ends given as points (X is the abscissa).
    ''' </summary>
    Public Function Find_VALinBetweenX(ByVal X As Double, ByVal P1 As Dpoint, ByVal P2 As Dpoint) As Double
        Return Find_VALinBetweenX(X, P1.X, P1.Y, P2.X, P2.Y)
    End Function

    ''' <summary>
    ''' On the segment (X1, Y1)-(X2, Y2), whose end values are V1 and V2, finds the point where the
    ''' linearly varying value equals IV. The point is written to Xout, Yout and its X is returned.
    ''' Equal end values give the first end point.
    ''' </summary>
    Public Function Find_InterValPoint(ByVal IV As Double, ByVal X1 As Double, ByVal Y1 As Double, ByVal V1 As Double,
                                       ByVal X2 As Double, ByVal Y2 As Double, ByVal V2 As Double,
                                       ByRef Xout As Double, ByRef Yout As Double) As Double
        Dim t As Double = 0.0
        If V2 <> V1 Then t = (IV - V1) / (V2 - V1)
        Xout = X1 + t * (X2 - X1)
        Yout = Y1 + t * (Y2 - Y1)
        Return Xout
    End Function

    '=====================================================================================
    ' ROTATION AND ANGLES
    '=====================================================================================

    ''' <summary>
    ''' Rotates the point (X, Y) in place about (Xc, Yc) by THETA radians, counter-clockwise for a
    ''' positive angle. Example: (1, 0) about (0, 0) by PI/2 becomes (0, 1).
    ''' </summary>
    Public Sub Rotate_Coordinates(ByRef X As Double, ByRef Y As Double, ByVal Xc As Double, ByVal Yc As Double, ByVal THETA As Double)
        Dim c As Double = Math.Cos(THETA)
        Dim s As Double = Math.Sin(THETA)
        Dim dx As Double = X - Xc
        Dim dy As Double = Y - Yc
        X = Xc + dx * c - dy * s
        Y = Yc + dx * s + dy * c
    End Sub

    ''' <summary>
    ''' Rotates every point of the arrays X(), Y() in place about (Xc, Yc) by THETA radians
    ''' (counter-clockwise for a positive angle). The centre is read once before any point moves,
    ''' so it may be an element of the arrays.
    ''' </summary>
    Public Sub Rotate_CoordinatesMult(ByRef X() As Double, ByRef Y() As Double, ByVal Xc As Double, ByVal Yc As Double, ByVal THETA As Double)
        If X Is Nothing OrElse Y Is Nothing Then Exit Sub
        Dim n As Integer = Math.Min(X.GetUpperBound(0), Y.GetUpperBound(0))
        For i As Integer = 0 To n
            Rotate_Coordinates(X(i), Y(i), Xc, Yc, THETA)
        Next
    End Sub

    ''' <summary>
    ''' Angle from the X axis of the direction from (Xo, Yo) to (X, Y), in radians from 0 to
    ''' 2 PI (counter-clockwise). Example: (0, 1) from (0, 0) gives PI/2; (0, -1) gives 3 PI/2.
    ''' Coincident points give 0.
    ''' </summary>
    Public Function FindAnglefromX(ByVal X As Double, ByVal Y As Double, ByVal Xo As Double, ByVal Yo As Double) As Double
        Dim dx As Double = X - Xo
        Dim dy As Double = Y - Yo
        If dx = 0.0 And dy = 0.0 Then Return 0.0
        Dim a As Double = Math.Atan2(dy, dx)
        If a < 0.0 Then a += 2.0 * Math.PI
        Return a
    End Function

    ''' <summary>
    ''' Angle (radians, 0 to PI) at the vertex (X1, Y1) between the directions to (X2, Y2) and to
    ''' (X3, Y3). Example: (0, 0), (1, 0), (0, 1) give PI/2.
    ''' </summary>
    Public Function FindAngle_From3Points(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal X3 As Double, ByVal Y3 As Double) As Double
        Dim ax As Double = X2 - X1, ay As Double = Y2 - Y1
        Dim bx As Double = X3 - X1, by As Double = Y3 - Y1
        If (ax = 0 And ay = 0) Or (bx = 0 And by = 0) Then Return 0.0
        Return Math.Abs(Math.Atan2(ax * by - ay * bx, ax * bx + ay * by))
    End Function

    ''' <summary>Distance between (X1, Y1) and (X2, Y2).</summary>
    Public Function LineLength(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double) As Double
        Return Math.Sqrt((X2 - X1) ^ 2 + (Y2 - Y1) ^ 2)
    End Function

    '=====================================================================================
    ' LINES AND SEGMENTS
    '=====================================================================================

    ''' <summary>
    ''' Intersection of the segments (X1, Y1)-(X2, Y2) and (X3, Y3)-(X4, Y4). Returns True when they
    ''' cross or touch (end points included) and writes the point to Xint, Yint. Parallel or
    ''' collinear segments and zero-length segments return False and leave Xint, Yint unchanged.
    ''' </summary>
    Public Function LineSegmentsIntesect(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double,
                                         ByVal X3 As Double, ByVal Y3 As Double, ByVal X4 As Double, ByVal Y4 As Double,
                                         ByRef Xint As Double, ByRef Yint As Double) As Boolean
        Const EPS As Double = 0.000000001
        Dim d1x As Double = X2 - X1, d1y As Double = Y2 - Y1
        Dim d2x As Double = X4 - X3, d2y As Double = Y4 - Y3
        Dim den As Double = d1x * d2y - d1y * d2x
        If den = 0.0 Then Return False
        Dim t As Double = ((X3 - X1) * d2y - (Y3 - Y1) * d2x) / den
        Dim u As Double = ((X3 - X1) * d1y - (Y3 - Y1) * d1x) / den
        If t < -EPS Or t > 1.0 + EPS Or u < -EPS Or u > 1.0 + EPS Then Return False
        Xint = X1 + t * d1x
        Yint = Y1 + t * d1y
        Return True
    End Function

    ''' <summary>Same as the ten-argument form with the segment ends given as points.</summary>
    Public Function LineSegmentsIntesect(ByVal P1 As Dpoint, ByVal P2 As Dpoint, ByVal P3 As Dpoint, ByVal P4 As Dpoint,
                                         ByRef Xint As Double, ByRef Yint As Double) As Boolean
        Return LineSegmentsIntesect(P1.X, P1.Y, P2.X, P2.Y, P3.X, P3.Y, P4.X, P4.Y, Xint, Yint)
    End Function

    ''' <summary>
    ''' Intersection of the infinite line through (X0, Y0) with slope m (dy/dx) and the segment
    ''' (X1, Y1)-(X2, Y2). Returns True if the crossing lies on the segment (ends included) and
    ''' writes it to Xint, Yint. A segment parallel to the line returns False.
    ''' </summary>
    Public Function LinesIntersect(ByVal X0 As Double, ByVal Y0 As Double, ByVal m As Double,
                                   ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double,
                                   ByRef Xint As Double, ByRef Yint As Double) As Boolean
        Const EPS As Double = 0.000000001
        ' Points on the segment: P = P1 + t (P2 - P1); on the line: y - Y0 = m (x - X0).
        Dim dx As Double = X2 - X1, dy As Double = Y2 - Y1
        Dim den As Double = dy - m * dx
        If den = 0.0 Then Return False
        Dim t As Double = (m * (X1 - X0) - (Y1 - Y0)) / den
        If t < -EPS Or t > 1.0 + EPS Then Return False
        Xint = X1 + t * dx
        Yint = Y1 + t * dy
        Return True
    End Function

    ''' <summary>
    ''' Intersection of two infinite lines: line 1 through (X1, Y1) with slope m1, or vertical at
    ''' X1 when Vertical1 is True; line 2 through (X2, Y2) with slope m2. Writes the point to
    ''' Xint, Yint; returns False for parallel lines.
    ''' </summary>
    Public Function LinesInfiniteIntersect(ByVal X1 As Double, ByVal Y1 As Double, ByVal m1 As Double, ByVal Vertical1 As Boolean,
                                           ByVal X2 As Double, ByVal Y2 As Double, ByVal m2 As Double,
                                           ByRef Xint As Double, ByRef Yint As Double) As Boolean
        If Vertical1 Then
            Xint = X1
            Yint = Y2 + m2 * (X1 - X2)
            Return True
        End If
        If m1 = m2 Then Return False
        Xint = (Y2 - Y1 + m1 * X1 - m2 * X2) / (m1 - m2)
        Yint = Y1 + m1 * (Xint - X1)
        Return True
    End Function

    '=====================================================================================
    ' ROOTS, FITS AND CIRCLES
    '=====================================================================================

    ''' <summary>
    ''' Real roots of A x^2 + B x + C = 0 in X1 and X2 (X1 the one with +sqrt). Returns False when
    ''' the roots are complex or the equation is degenerate. A = 0 solves the linear equation and
    ''' returns its root in both. Example: A 40, B 250, C -875 give 2.5 and -8.75.
    ''' </summary>
    Public Function Solve_Quadratic(ByRef X1 As Double, ByRef X2 As Double, ByVal A As Double, ByVal B As Double, ByVal C As Double) As Boolean
        If A = 0.0 Then
            If B = 0.0 Then Return False
            X1 = -C / B
            X2 = X1
            Return True
        End If
        Dim D As Double = B * B - 4.0 * A * C
        If D < 0.0 Then Return False
        Dim sq As Double = Math.Sqrt(D)
        X1 = (-B + sq) / (2.0 * A)
        X2 = (-B - sq) / (2.0 * A)
        Return True
    End Function

    ''' <summary>
    ''' Parabola y = A x^2 + B x + C through the three points (X1, Y1), (X2, Y2), (X3, Y3).
    ''' Coincident abscissae leave A, B, C at 0.
    ''' </summary>
    Public Sub QUADRATIC_Fit(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByVal X3 As Double, ByVal Y3 As Double,
                             ByRef A As Double, ByRef B As Double, ByRef C As Double)
        Dim den As Double = (X1 - X2) * (X1 - X3) * (X2 - X3)
        If den = 0.0 Then
            A = 0.0 : B = 0.0 : C = 0.0
            Exit Sub
        End If
        A = (X3 * (Y2 - Y1) + X2 * (Y1 - Y3) + X1 * (Y3 - Y2)) / den
        B = (X3 * X3 * (Y1 - Y2) + X2 * X2 * (Y3 - Y1) + X1 * X1 * (Y2 - Y3)) / den
        C = (X2 * X3 * (X2 - X3) * Y1 + X3 * X1 * (X3 - X1) * Y2 + X1 * X2 * (X1 - X2) * Y3) / den
    End Sub

    ''' <summary>
    ''' Circle through three points: radius R and centre (Xc, Yc). Collinear points give R = 0 and
    ''' the centre at the first point.
    ''' </summary>
    Public Sub CIRCLE_FindRadiusAndCenterFrom3Points(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double,
                                                     ByVal X3 As Double, ByVal Y3 As Double, ByRef R As Double, ByRef Xc As Double, ByRef Yc As Double)
        Dim D As Double = 2.0 * (X1 * (Y2 - Y3) + X2 * (Y3 - Y1) + X3 * (Y1 - Y2))
        If D = 0.0 Then
            R = 0.0 : Xc = X1 : Yc = Y1
            Exit Sub
        End If
        Dim s1 As Double = X1 * X1 + Y1 * Y1
        Dim s2 As Double = X2 * X2 + Y2 * Y2
        Dim s3 As Double = X3 * X3 + Y3 * Y3
        Xc = (s1 * (Y2 - Y3) + s2 * (Y3 - Y1) + s3 * (Y1 - Y2)) / D
        Yc = (s1 * (X3 - X2) + s2 * (X1 - X3) + s3 * (X2 - X1)) / D
        R = Math.Sqrt((X1 - Xc) ^ 2 + (Y1 - Yc) ^ 2)
    End Sub

    ''' <summary>True for an even number.</summary>
    Public Function IsEven(ByVal N As Integer) As Boolean
        Return (N Mod 2) = 0
    End Function

    '=====================================================================================
    ' CLOSED PATHS (POLYGONS)
    '=====================================================================================

    ''' <summary>
    ''' Crossings of the closed path X(), Y() (the last point joins the first) with the vertical
    ''' line at Xline, in ascending order in the rebuilt Yout(). Every edge whose x range includes
    ''' Xline (ends included) gives one value, and a vertical edge on the line gives both its
    ''' ends; so with KeepRepeats a line through a vertex lists it once per edge, without it
    ''' equal values are listed once. Returns False when the line misses the path.
    ''' </summary>
    Public Function Inter_ClosedPath_MultiYatX(ByVal X() As Double, ByVal Y() As Double, ByRef Yout() As Double, ByVal Xline As Double, ByVal KeepRepeats As Boolean) As Boolean
        If X Is Nothing OrElse Y Is Nothing Then Return False
        Dim n As Integer = Math.Min(X.GetUpperBound(0), Y.GetUpperBound(0))
        If n < 1 Then Return False
        Dim L As New List(Of Double)
        Dim j As Integer
        For i As Integer = 0 To n
            j = If(i = n, 0, i + 1)
            If i = n AndAlso X(i) = X(0) AndAlso Y(i) = Y(0) Then Exit For
            Dim xa As Double = X(i), xb As Double = X(j)
            If Xline < Math.Min(xa, xb) Or Xline > Math.Max(xa, xb) Then Continue For
            If xa = xb Then
                L.Add(Y(i))
                L.Add(Y(j))
            Else
                L.Add(Y(i) + (Y(j) - Y(i)) * (Xline - xa) / (xb - xa))
            End If
        Next
        If L.Count = 0 Then Return False
        L.Sort()
        If Not KeepRepeats Then L = L.Distinct().ToList()
        Yout = L.ToArray()
        Return True
    End Function

    ''' <summary>
    ''' Where the vertical line at Xline cuts the closed path X(), Y(): Ytop is the highest and
    ''' Ybot the lowest crossing. Returns False when the line misses the path.
    ''' </summary>
    Public Function Inter_ClosedPath_X(ByVal X() As Double, ByVal Y() As Double, ByRef Ytop As Double, ByRef Ybot As Double, ByVal Xline As Double) As Boolean
        Dim V() As Double = Nothing
        If Not Inter_ClosedPath_MultiYatX(X, Y, V, Xline, True) Then Return False
        Ybot = V(0)
        Ytop = V(V.GetUpperBound(0))
        Return True
    End Function

    ''' <summary>
    ''' Where the horizontal line at Yline cuts the closed path X(), Y(): Xleft is the smallest and
    ''' Xright the largest crossing. Returns False when the line misses the path.
    ''' </summary>
    Public Function Inter_ClosedPath_Y(ByVal X() As Double, ByVal Y() As Double, ByRef Xleft As Double, ByRef Xright As Double, ByVal Yline As Double) As Boolean
        Dim V() As Double = Nothing
        If Not Inter_ClosedPath_MultiYatX(Y, X, V, Yline, True) Then Return False
        Xleft = V(0)
        Xright = V(V.GetUpperBound(0))
        Return True
    End Function

    ''' <summary>
    ''' Classifies a point that lies on the outline of a re-entrant (concave) closed path, that is
    ''' at a level where the horizontal line crosses the outline more than twice, so that the
    ''' extreme limits alone cannot classify it. Codes as Detect_RT_Wall_POS: 1 on a level edge
    ''' with the section below it, 5 on a level edge with the section above it, 7 on a face with
    ''' the section to its right, 3 on a face with the section to its left. Returns 0 otherwise.
    ''' </summary>
    Public Function Inter_ClosePath_ReEntrant(ByVal X() As Double, ByVal Y() As Double, ByVal Xp As Double, ByVal Yp As Double) As Integer
        If X Is Nothing OrElse Y Is Nothing Then Return 0
        Dim V() As Double = Nothing
        If Not Inter_ClosedPath_MultiYatX(Y, X, V, Yp, True) Then Return 0
        ' distinct crossings at this level
        Dim nDistinct As Integer = 1
        For k As Integer = 1 To V.GetUpperBound(0)
            If V(k) <> V(k - 1) Then nDistinct += 1
        Next
        If nDistinct <= 2 Then Return 0
        Dim n As Integer = Math.Min(X.GetUpperBound(0), Y.GetUpperBound(0))
        ' winding: positive area = counter-clockwise, the section lies left of each edge
        Dim ccw As Boolean = Region_Area(X, Y, True) > 0
        Dim j As Integer
        For i As Integer = 0 To n
            j = If(i = n, 0, i + 1)
            Dim dx As Double = X(j) - X(i), dy As Double = Y(j) - Y(i)
            If dx = 0 And dy = 0 Then Continue For
            ' on the edge?
            Dim cross As Double = dx * (Yp - Y(i)) - dy * (Xp - X(i))
            If Math.Abs(cross) > 0.000000001 * (Math.Abs(dx) + Math.Abs(dy)) Then Continue For
            If Xp < Math.Min(X(i), X(j)) Or Xp > Math.Max(X(i), X(j)) Then Continue For
            If Yp < Math.Min(Y(i), Y(j)) Or Yp > Math.Max(Y(i), Y(j)) Then Continue For
            ' inward normal (left of the edge for a counter-clockwise path)
            Dim nx As Double = -dy, ny As Double = dx
            If Not ccw Then nx = -nx : ny = -ny
            If Math.Abs(ny) >= Math.Abs(nx) Then
                Return If(ny < 0, 1, 5)
            Else
                Return If(nx > 0, 7, 3)
            End If
        Next
        Return 0
    End Function

    ''' <summary>
    ''' Signed area of the polygon X(), Y() (positive when the points run counter-clockwise). The
    ''' last point joins the first when IsClosed is True; a path whose last point repeats the first
    ''' gives the same area either way. Example: the unit square (0,0),(1,0),(1,1),(0,1) gives 1.
    ''' </summary>
    Public Function Region_Area(ByVal X() As Double, ByVal Y() As Double, ByVal IsClosed As Boolean) As Double
        If X Is Nothing OrElse Y Is Nothing Then Return 0.0
        Dim n As Integer = Math.Min(X.GetUpperBound(0), Y.GetUpperBound(0))
        If n < 2 Then Return 0.0
        Dim A As Double = 0.0
        For i As Integer = 0 To n - 1
            A += X(i) * Y(i + 1) - X(i + 1) * Y(i)
        Next
        ' the closing edge: always needed for an area; zero when the last point repeats the first
        A += X(n) * Y(0) - X(0) * Y(n)
        Return A / 2.0
    End Function

    ''' <summary>
    ''' Area (returned positive in Area) and centroid (Xc, Yc) of the polygon X(), Y(). A zero
    ''' area leaves the centroid at the mean of the points.
    ''' </summary>
    Public Sub Region_Area_Centroid(ByVal X() As Double, ByVal Y() As Double, ByRef Area As Double, ByRef Xc As Double, ByRef Yc As Double)
        If X Is Nothing OrElse Y Is Nothing Then Exit Sub
        Dim n As Integer = Math.Min(X.GetUpperBound(0), Y.GetUpperBound(0))
        Dim A As Double = 0.0, Cx As Double = 0.0, Cy As Double = 0.0, f As Double
        Dim j As Integer
        For i As Integer = 0 To n
            j = If(i = n, 0, i + 1)
            f = X(i) * Y(j) - X(j) * Y(i)
            A += f
            Cx += (X(i) + X(j)) * f
            Cy += (Y(i) + Y(j)) * f
        Next
        A /= 2.0
        If A = 0.0 Then
            Xc = 0.0 : Yc = 0.0
            For i As Integer = 0 To n
                Xc += X(i) / (n + 1) : Yc += Y(i) / (n + 1)
            Next
            Area = 0.0
            Exit Sub
        End If
        Xc = Cx / (6.0 * A)
        Yc = Cy / (6.0 * A)
        Area = Math.Abs(A)
    End Sub

    ''' <summary>
    ''' Perimeter of the path X(), Y(); the edge from the last point back to the first counts when
    ''' IsClosed is True. With UseEdge(), edge i (from point i to the next) counts only when
    ''' UseEdge(i) is True; a missing entry counts as used.
    ''' </summary>
    Public Function Region_Perimeter(ByVal X() As Double, ByVal Y() As Double, ByVal IsClosed As Boolean, ByVal UseEdge() As Boolean) As Double
        If X Is Nothing OrElse Y Is Nothing Then Return 0.0
        Dim n As Integer = Math.Min(X.GetUpperBound(0), Y.GetUpperBound(0))
        Dim P As Double = 0.0
        Dim last As Integer = If(IsClosed, n, n - 1)
        Dim j As Integer
        For i As Integer = 0 To last
            If UseEdge IsNot Nothing AndAlso i <= UseEdge.GetUpperBound(0) AndAlso Not UseEdge(i) Then Continue For
            j = If(i = n, 0, i + 1)
            P += Math.Sqrt((X(j) - X(i)) ^ 2 + (Y(j) - Y(i)) ^ 2)
        Next
        Return P
    End Function

    ''' <summary>
    ''' First crossing of the ray from (X0, Y0) in the direction THETA (radians from the X axis)
    ''' with the closed path X(), Y(). The crossing nearest to the start along the ray is written
    ''' to Xi, Yi. Returns False when the ray misses the path.
    ''' </summary>
    Public Function Path_Vector_Intesect(ByVal X() As Double, ByVal Y() As Double, ByRef Xi As Double, ByRef Yi As Double,
                                         ByVal THETA As Double, ByVal X0 As Double, ByVal Y0 As Double) As Boolean
        If X Is Nothing OrElse Y Is Nothing Then Return False
        Dim n As Integer = Math.Min(X.GetUpperBound(0), Y.GetUpperBound(0))
        Dim ux As Double = Math.Cos(THETA), uy As Double = Math.Sin(THETA)
        Dim best As Double = Double.MaxValue
        Dim found As Boolean = False
        Dim j As Integer
        For i As Integer = 0 To n
            j = If(i = n, 0, i + 1)
            Dim ex As Double = X(j) - X(i), ey As Double = Y(j) - Y(i)
            Dim den As Double = ux * ey - uy * ex
            If den = 0.0 Then Continue For
            ' ray: P0 + t u ; edge: Pi + s e
            Dim t As Double = ((X(i) - X0) * ey - (Y(i) - Y0) * ex) / den
            Dim s As Double = ((X(i) - X0) * uy - (Y(i) - Y0) * ux) / den
            If t < 0.0 Or s < -0.000000001 Or s > 1.000000001 Then Continue For
            If t < best Then
                best = t
                found = True
            End If
        Next
        If found Then
            Xi = X0 + best * ux
            Yi = Y0 + best * uy
        End If
        Return found
    End Function

    '=====================================================================================
    ' PATHS (POLYLINES)
    '=====================================================================================

    ''' <summary>
    ''' Value of the polyline X(), Y() at Xv, interpolated in the first interval, searched from
    ''' index Istart onwards and then from the start, whose ends bracket Xv (in either order).
    ''' Yv receives the value and Istart the index of the interval's first point. Returns False
    ''' when no interval contains Xv; Yv and Istart are then left unchanged.
    ''' </summary>
    Public Function Find_VALatX(ByVal X() As Double, ByVal Y() As Double, ByVal Xv As Double, ByRef Yv As Double, ByRef Istart As Integer) As Boolean
        If X Is Nothing OrElse Y Is Nothing Then Return False
        Dim n As Integer = Math.Min(X.GetUpperBound(0), Y.GetUpperBound(0))
        Dim i0 As Integer = Math.Max(0, Math.Min(Istart, n))
        If n = 0 Then
            If X(0) = Xv Then Yv = Y(0) : Istart = 0 : Return True
            Return False
        End If
        For pass As Integer = 0 To 1
            Dim a As Integer = If(pass = 0, i0, 0)
            Dim b As Integer = If(pass = 0, n - 1, i0 - 1)
            For i As Integer = a To b
                If Xv >= Math.Min(X(i), X(i + 1)) And Xv <= Math.Max(X(i), X(i + 1)) Then
                    Yv = Find_VALinBetweenX(Xv, X(i), Y(i), X(i + 1), Y(i + 1))
                    Istart = i
                    Return True
                End If
            Next
        Next
        Return False
    End Function

    ''' <summary>
    ''' Same as the five-argument form, reading the values from column Col of the table V(,)
    ''' (V(i, Col) belongs to X(i)).
    ''' </summary>
    Public Function Find_VALatX(ByVal X() As Double, ByVal V(,) As Double, ByVal Col As Integer, ByVal Xv As Double, ByRef Yv As Double, ByRef Istart As Integer) As Boolean
        If X Is Nothing OrElse V Is Nothing Then Return False
        Dim n As Integer = Math.Min(X.GetUpperBound(0), V.GetUpperBound(0))
        If n < 0 Then Return False
        Dim Y(n) As Double
        For i As Integer = 0 To n
            Y(i) = V(i, Col)
        Next
        Return Find_VALatX(X, Y, Xv, Yv, Istart)
    End Function

    ''' <summary>
    ''' Elevation Yout of the path X(), Y() at Xv, and in Iout the index of the point that starts
    ''' the segment containing Xv. Beyond the ends the end elevation is taken, with Iout 0 before
    ''' the first point and the last segment's start after the last.
    ''' </summary>
    Public Sub Find_Path_surfaceY_at_x(ByVal X() As Double, ByVal Y() As Double, ByVal Xv As Double, ByRef Yout As Double, ByRef Iout As Integer)
        If X Is Nothing OrElse Y Is Nothing Then Exit Sub
        Dim n As Integer = Math.Min(X.GetUpperBound(0), Y.GetUpperBound(0))
        If n = 0 Then Yout = Y(0) : Iout = 0 : Exit Sub
        Dim idx As Integer = 0
        If Find_VALatX(X, Y, Xv, Yout, idx) Then
            Iout = idx
            Exit Sub
        End If
        ' outside: the end nearer to Xv
        If Math.Abs(Xv - X(0)) <= Math.Abs(Xv - X(n)) Then
            Yout = Y(0) : Iout = 0
        Else
            Yout = Y(n) : Iout = n - 1
        End If
    End Sub

    ''' <summary>
    ''' Inserts into the path X(), Y() a point at abscissa Xv on every segment that Xv crosses
    ''' strictly between its ends (Y interpolated). Nothing is inserted where a vertex already
    ''' sits at Xv.
    ''' </summary>
    Public Sub Path_Insert_Xintersect(ByRef X() As Double, ByRef Y() As Double, ByVal Xv As Double)
        If X Is Nothing OrElse Y Is Nothing Then Exit Sub
        Dim i As Integer = 0
        Do While i < Math.Min(X.GetUpperBound(0), Y.GetUpperBound(0))
            If (X(i) < Xv And Xv < X(i + 1)) Or (X(i) > Xv And Xv > X(i + 1)) Then
                Dim yv As Double = Find_VALinBetweenX(Xv, X(i), Y(i), X(i + 1), Y(i + 1))
                Array_InsertPoint(X, Xv, i + 1)
                Array_InsertPoint(Y, yv, i + 1)
                i += 1
            End If
            i += 1
        Loop
    End Sub

    ''' <summary>
    ''' True when every point of X(), Y() lies on the straight line through (X1, Y1) and (X2, Y2):
    ''' the distance of each point from the line, rounded to NDecimals, must be zero.
    ''' </summary>
    Public Function PointsBelongToLine(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double,
                                       ByVal X() As Double, ByVal Y() As Double, ByVal NDecimals As Integer) As Boolean
        If X Is Nothing OrElse Y Is Nothing Then Return False
        Dim L As Double = Math.Sqrt((X2 - X1) ^ 2 + (Y2 - Y1) ^ 2)
        Dim n As Integer = Math.Min(X.GetUpperBound(0), Y.GetUpperBound(0))
        Dim d As Double
        For i As Integer = 0 To n
            If L = 0.0 Then
                d = Math.Sqrt((X(i) - X1) ^ 2 + (Y(i) - Y1) ^ 2)
            Else
                d = ((X2 - X1) * (Y(i) - Y1) - (Y2 - Y1) * (X(i) - X1)) / L
            End If
            If Math.Round(d, NDecimals) <> 0.0 Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Offsets the path X(), Y() by Dist (positive to the left of the direction of travel) into
    ''' Xo(), Yo(); the output may be the input arrays. Inner vertices move to the crossing of the
    ''' two offset edges (or along the normal where the edges are parallel). An open path's end
    ''' points move along the normal of their edge; a closed path (IsOpen False) treats its first
    ''' and last points as inner vertices.
    ''' </summary>
    Public Sub Offset_Path(ByVal X() As Double, ByVal Y() As Double, ByRef Xo() As Double, ByRef Yo() As Double, ByVal Dist As Double, ByVal IsOpen As Boolean)
        If X Is Nothing OrElse Y Is Nothing Then Exit Sub
        Dim n As Integer = Math.Min(X.GetUpperBound(0), Y.GetUpperBound(0))
        Dim Xs(n) As Double, Ys(n) As Double
        If n = 0 Then
            Xs(0) = X(0) : Ys(0) = Y(0)
            Xo = Xs : Yo = Ys
            Exit Sub
        End If
        ' a closed path may repeat its first point at the end
        Dim repeats As Boolean = (X(n) = X(0) And Y(n) = Y(0))
        Dim last As Integer = If(repeats, n - 1, n)
        Dim closed As Boolean = (Not IsOpen) And last >= 2
        For i As Integer = 0 To last
            Dim ip As Integer = i - 1, inx As Integer = i + 1
            If closed Then
                If ip < 0 Then ip = last
                If inx > last Then inx = 0
            End If
            Dim hasPrev As Boolean = ip >= 0
            Dim hasNext As Boolean = inx <= last
            Dim n1x, n1y, n2x, n2y As Double
            If hasPrev Then EdgeNormal(X(ip), Y(ip), X(i), Y(i), n1x, n1y)
            If hasNext Then EdgeNormal(X(i), Y(i), X(inx), Y(inx), n2x, n2y)
            If Not hasPrev Then n1x = n2x : n1y = n2y
            If Not hasNext Then n2x = n1x : n2y = n1y
            ' miter: the vertex moves by Dist * (n1 + n2) / (1 + n1.n2)
            Dim dotp As Double = n1x * n2x + n1y * n2y
            If 1.0 + dotp < 0.000001 Then
                Xs(i) = X(i) + Dist * n2x
                Ys(i) = Y(i) + Dist * n2y
            Else
                Xs(i) = X(i) + Dist * (n1x + n2x) / (1.0 + dotp)
                Ys(i) = Y(i) + Dist * (n1y + n2y) / (1.0 + dotp)
            End If
        Next
        If repeats Then Xs(n) = Xs(0) : Ys(n) = Ys(0)
        Xo = Xs
        Yo = Ys
    End Sub

    ''' <summary>Unit normal to the left of the edge (X1, Y1)->(X2, Y2); zero for a null edge.</summary>
    Private Sub EdgeNormal(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double, ByRef Nx As Double, ByRef Ny As Double)
        Dim L As Double = Math.Sqrt((X2 - X1) ^ 2 + (Y2 - Y1) ^ 2)
        If L = 0.0 Then
            Nx = 0.0 : Ny = 0.0
        Else
            Nx = -(Y2 - Y1) / L
            Ny = (X2 - X1) / L
        End If
    End Sub

    ''' <summary>
    ''' Points along the polyline X(), Y() at the spacing S, starting at the distance Offset from
    ''' the first point and going on while they are on the path (from the last point towards the
    ''' first when Reverse is True). Example: a path of length 10, Offset 1 and S 3 gives points at
    ''' 1, 4, 7 and 10. Xp(), Yp() receive the points and Ap() the direction of travel at each
    ''' point (radians from the X axis). Returns False, leaving the outputs unchanged, when the
    ''' path is shorter than the offset. A spacing of zero or less gives the single point at the
    ''' offset.
    ''' </summary>
    Public Function Find_PathIntervalPoints(ByVal X() As Double, ByVal Y() As Double, ByVal Offset As Double, ByVal S As Double,
                                            ByRef Xp() As Double, ByRef Yp() As Double, ByRef Ap() As Double,
                                            Optional ByVal Reverse As Boolean = False) As Boolean
        If X Is Nothing OrElse Y Is Nothing Then Return False
        Dim n As Integer = Math.Min(X.GetUpperBound(0), Y.GetUpperBound(0))
        If n < 1 Then Return False
        Dim PX(n) As Double, PY(n) As Double
        For i As Integer = 0 To n
            PX(i) = If(Reverse, X(n - i), X(i))
            PY(i) = If(Reverse, Y(n - i), Y(i))
        Next
        Dim Lseg(n - 1) As Double, Ltot As Double = 0.0
        For i As Integer = 0 To n - 1
            Lseg(i) = Math.Sqrt((PX(i + 1) - PX(i)) ^ 2 + (PY(i + 1) - PY(i)) ^ 2)
            Ltot += Lseg(i)
        Next
        Dim Dend As Double = Ltot
        If Offset > Dend + 0.000001 Then Return False
        Dim LX As New List(Of Double), LY As New List(Of Double), LA As New List(Of Double)
        Dim d As Double = Offset
        Dim iseg As Integer = 0, Lstart As Double = 0.0
        Do
            Do While iseg < n - 1 AndAlso d > Lstart + Lseg(iseg)
                Lstart += Lseg(iseg)
                iseg += 1
            Loop
            Dim t As Double = If(Lseg(iseg) > 0, (d - Lstart) / Lseg(iseg), 0.0)
            LX.Add(PX(iseg) + t * (PX(iseg + 1) - PX(iseg)))
            LY.Add(PY(iseg) + t * (PY(iseg + 1) - PY(iseg)))
            LA.Add(FindAnglefromX(PX(iseg + 1), PY(iseg + 1), PX(iseg), PY(iseg)))
            If S <= 0.0 Then Exit Do
            d += S
        Loop While d <= Dend + 0.000001
        Xp = LX.ToArray()
        Yp = LY.ToArray()
        Ap = LA.ToArray()
        Return True
    End Function

    ''' <summary>
    ''' The point at the distance Dist from (X1, Y1, Z1) along the segment towards (X2, Y2, Z2),
    ''' written to Xo, Yo, Zo. A null segment gives the first point.
    ''' </summary>
    Public Sub Find_PointSegmentFromOffset(ByVal X1 As Double, ByVal Y1 As Double, ByVal Z1 As Double,
                                           ByVal X2 As Double, ByVal Y2 As Double, ByVal Z2 As Double, ByVal Dist As Double,
                                           ByRef Xo As Double, ByRef Yo As Double, ByRef Zo As Double)
        Dim L As Double = Math.Sqrt((X2 - X1) ^ 2 + (Y2 - Y1) ^ 2 + (Z2 - Z1) ^ 2)
        If L = 0.0 Then
            Xo = X1 : Yo = Y1 : Zo = Z1
            Exit Sub
        End If
        Dim t As Double = Dist / L
        Xo = X1 + t * (X2 - X1)
        Yo = Y1 + t * (Y2 - Y1)
        Zo = Z1 + t * (Z2 - Z1)
    End Sub

    ''' <summary>
    ''' Area (returned) of the closed path X(), Y() clipped to the box between the abscissae Xa and
    ''' Xb (either order) and the elevations Ymax and Ymin.
    ''' </summary>
    Public Function Path_Area_WithinBoundaries(ByVal X() As Double, ByVal Y() As Double, ByVal Xa As Double, ByVal Xb As Double, ByVal Ymax As Double, ByVal Ymin As Double) As Double
        Dim Xm, Ym As Double
        Return Path_Area_WithinBoundaries(X, Y, Xa, Xb, Ymax, Ymin, Xm, Ym)
    End Function

    ''' <summary>
    ''' As the six-argument form; also writes the centroid of the clipped area to Xm, Ym.
    ''' </summary>
    Public Function Path_Area_WithinBoundaries(ByVal X() As Double, ByVal Y() As Double, ByVal Xa As Double, ByVal Xb As Double, ByVal Ymax As Double, ByVal Ymin As Double,
                                               ByRef Xm As Double, ByRef Ym As Double) As Double
        If X Is Nothing OrElse Y Is Nothing Then Return 0.0
        Dim n As Integer = Math.Min(X.GetUpperBound(0), Y.GetUpperBound(0))
        Dim PX As New List(Of Double), PY As New List(Of Double)
        For i As Integer = 0 To n
            PX.Add(X(i)) : PY.Add(Y(i))
        Next
        Dim x1 As Double = Math.Min(Xa, Xb), x2 As Double = Math.Max(Xa, Xb)
        Dim y1 As Double = Math.Min(Ymin, Ymax), y2 As Double = Math.Max(Ymin, Ymax)
        ' Sutherland-Hodgman clipping against the four sides of the box
        For side As Integer = 0 To 3
            If PX.Count = 0 Then Exit For
            Dim QX As New List(Of Double), QY As New List(Of Double)
            For i As Integer = 0 To PX.Count - 1
                Dim j As Integer = (i + 1) Mod PX.Count
                Dim inI As Boolean = ClipInside(side, PX(i), PY(i), x1, x2, y1, y2)
                Dim inJ As Boolean = ClipInside(side, PX(j), PY(j), x1, x2, y1, y2)
                If inI Then QX.Add(PX(i)) : QY.Add(PY(i))
                If inI <> inJ Then
                    Dim c As Double = If(side = 0, x1, If(side = 1, x2, If(side = 2, y1, y2)))
                    Dim t As Double
                    If side <= 1 Then
                        t = (c - PX(i)) / (PX(j) - PX(i))
                    Else
                        t = (c - PY(i)) / (PY(j) - PY(i))
                    End If
                    QX.Add(PX(i) + t * (PX(j) - PX(i)))
                    QY.Add(PY(i) + t * (PY(j) - PY(i)))
                End If
            Next
            PX = QX : PY = QY
        Next
        If PX.Count < 3 Then Return 0.0
        Dim A As Double
        Region_Area_Centroid(PX.ToArray(), PY.ToArray(), A, Xm, Ym)
        Return A
    End Function

    Private Function ClipInside(ByVal side As Integer, ByVal x As Double, ByVal y As Double, ByVal x1 As Double, ByVal x2 As Double, ByVal y1 As Double, ByVal y2 As Double) As Boolean
        Select Case side
            Case 0 : Return x >= x1
            Case 1 : Return x <= x2
            Case 2 : Return y >= y1
            Case Else : Return y <= y2
        End Select
    End Function

    ''' <summary>
    ''' Where the infinite line through (X0, Y0) in the direction THETA (radians) leaves the view
    ''' box Xmin..Xmax, Ymin..Ymax. (X1, Y1) is the exit behind the point (direction THETA + PI)
    ''' and (X2, Y2) the exit ahead of it; Side1 and Side2 tell the box side of each exit:
    ''' 0 top, 1 left, 2 bottom, 3 right. Returns False when the line misses the box.
    ''' </summary>
    Public Function ArrowBoxIntersect(ByVal X0 As Double, ByVal Y0 As Double, ByVal THETA As Double,
                                      ByVal Xmin As Double, ByVal Xmax As Double, ByVal Ymax As Double, ByVal Ymin As Double,
                                      ByRef X1 As Double, ByRef Y1 As Double, ByRef Side1 As Integer,
                                      ByRef X2 As Double, ByRef Y2 As Double, ByRef Side2 As Integer) As Boolean
        Const EPS As Double = 0.000000001
        Dim ux As Double = Math.Cos(THETA), uy As Double = Math.Sin(THETA)
        If Math.Abs(ux) < EPS Then ux = 0.0
        If Math.Abs(uy) < EPS Then uy = 0.0
        Dim tMin As Double = Double.MaxValue, tMax As Double = -Double.MaxValue
        Dim sMin As Integer = -1, sMax As Integer = -1
        Dim t, px, py As Double
        ' side 0 top (y = Ymax), 2 bottom (y = Ymin)
        If uy <> 0.0 Then
            For Each sd As Integer In New Integer() {0, 2}
                Dim yy As Double = If(sd = 0, Ymax, Ymin)
                t = (yy - Y0) / uy
                px = X0 + t * ux
                If px >= Xmin - EPS And px <= Xmax + EPS Then
                    If t < tMin Then tMin = t : sMin = sd
                    If t > tMax Then tMax = t : sMax = sd
                End If
            Next
        End If
        ' side 1 left (x = Xmin), 3 right (x = Xmax)
        If ux <> 0.0 Then
            For Each sd As Integer In New Integer() {1, 3}
                Dim xx As Double = If(sd = 1, Xmin, Xmax)
                t = (xx - X0) / ux
                py = Y0 + t * uy
                If py >= Ymin - EPS And py <= Ymax + EPS Then
                    If t < tMin Then tMin = t : sMin = sd
                    If t > tMax Then tMax = t : sMax = sd
                End If
            Next
        End If
        If sMin < 0 Or sMax < 0 Or tMax - tMin <= EPS Then Return False
        X1 = X0 + tMin * ux : Y1 = Y0 + tMin * uy : Side1 = sMin
        X2 = X0 + tMax * ux : Y2 = Y0 + tMax * uy : Side2 = sMax
        Return True
    End Function

    '=====================================================================================
    ' CIRCLES
    '=====================================================================================

    ''' <summary>
    ''' Crossings of the segment (X1, Y1)-(X2, Y2) with the circle of centre (Xc, Yc) and radius R,
    ''' in order along the segment from its first point. Xi(), Yi() receive the points and Ang()
    ''' their angle about the centre (radians from the X axis, 0 to 2 PI). With InfiniteLine the
    ''' whole line through the two points is used. Returns False when there is no crossing.
    ''' </summary>
    Public Function Circle_InterLine(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double,
                                     ByVal Xc As Double, ByVal Yc As Double, ByVal R As Double,
                                     ByRef Xi() As Double, ByRef Yi() As Double, ByRef Ang() As Double, ByVal InfiniteLine As Boolean) As Boolean
        Const EPS As Double = 0.000000001
        Dim dx As Double = X2 - X1, dy As Double = Y2 - Y1
        Dim a As Double = dx * dx + dy * dy
        If a = 0.0 Then Return False
        Dim fx As Double = X1 - Xc, fy As Double = Y1 - Yc
        Dim b As Double = 2.0 * (fx * dx + fy * dy)
        Dim c As Double = fx * fx + fy * fy - R * R
        Dim disc As Double = b * b - 4.0 * a * c
        If disc < 0.0 Then Return False
        Dim sq As Double = Math.Sqrt(disc)
        Dim ts As New List(Of Double)
        For Each t As Double In New Double() {(-b - sq) / (2.0 * a), (-b + sq) / (2.0 * a)}
            If InfiniteLine OrElse (t >= -EPS And t <= 1.0 + EPS) Then
                If ts.Count = 0 OrElse t <> ts(0) Then ts.Add(t)
            End If
        Next
        If ts.Count = 0 Then Return False
        ReDim Xi(ts.Count - 1), Yi(ts.Count - 1), Ang(ts.Count - 1)
        For k As Integer = 0 To ts.Count - 1
            Xi(k) = X1 + ts(k) * dx
            Yi(k) = Y1 + ts(k) * dy
            Ang(k) = FindAnglefromX(Xi(k), Yi(k), Xc, Yc)
        Next
        Return True
    End Function

    ''' <summary>
    ''' First crossing, along the segment from (X1, Y1), of the segment with the circle: the point
    ''' goes to Xi, Yi and its angle about the centre (radians from the X axis) to Ang.
    ''' </summary>
    Public Function Circle_InterLine(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Y2 As Double,
                                     ByVal Xc As Double, ByVal Yc As Double, ByVal R As Double,
                                     ByRef Xi As Double, ByRef Yi As Double, ByRef Ang As Double) As Boolean
        Dim XX() As Double = Nothing, YY() As Double = Nothing, AA() As Double = Nothing
        If Not Circle_InterLine(X1, Y1, X2, Y2, Xc, Yc, R, XX, YY, AA, False) Then Return False
        Xi = XX(0) : Yi = YY(0) : Ang = AA(0)
        Return True
    End Function

    ''' <summary>
    ''' Half the area of one circle of diameter D that lies within the distance H of its centre
    ''' line: doubled, the concrete area of one pile of a row at spacing 2 H (the part beyond the
    ''' half-spacing belongs to the neighbour). H at or beyond the radius gives half the circle.
    ''' </summary>
    Public Function Area_InteresectingCircles(ByVal D As Double, ByVal H As Double) As Double
        Dim R As Double = D / 2.0
        If R <= 0.0 Then Return 0.0
        Dim hh As Double = Math.Min(Math.Abs(H), R)
        Return hh * Math.Sqrt(R * R - hh * hh) + R * R * Math.Asin(hh / R)
    End Function

    ''' <summary>
    ''' Section of one secant pile of diameter D in a row at spacing S (S below D cuts the circle
    ''' at the two planes S/2 from its centre): area A, width B of the cut faces (0 when the piles
    ''' do not overlap) and moment of inertia I about the wall axis (the centre line along the
    ''' row).
    ''' </summary>
    Public Sub SecantCirclesProperties(ByVal D As Double, ByVal S As Double, ByRef A As Double, ByRef B As Double, ByRef I As Double)
        Dim R As Double = D / 2.0
        If R <= 0.0 Then A = 0.0 : B = 0.0 : I = 0.0 : Exit Sub
        Dim h As Double = Math.Min(Math.Abs(S) / 2.0, R)
        A = 2.0 * Area_InteresectingCircles(D, h)
        ' the cut faces are the chords at x = +-h, of length 2 sqrt(R^2 - h^2)
        B = 2.0 * Math.Sqrt(R * R - h * h)
        ' I about the row axis: integral of y^2 over |x| <= h inside the circle,
        ' = 2 * integral(0..h) of (2/3)(R^2 - x^2)^(3/2) dx
        Dim th As Double = Math.Asin(h / R)
        ' integral(0..h) (R^2 - x^2)^(3/2) dx with x = R sin(t): R^4 * integral(0..th) cos^4 t dt
        Dim cos4 As Double = 3.0 * th / 8.0 + Math.Sin(2.0 * th) / 4.0 + Math.Sin(4.0 * th) / 32.0
        I = 2.0 * (2.0 / 3.0) * R ^ 4 * cos4
    End Sub

    '=====================================================================================
    ' LOAD CENTROIDS AND WEDGES
    '=====================================================================================

    ''' <summary>
    ''' Distance of the centroid of a trapezoid of length L and end ordinates Q1 (at the start) and
    ''' Q2 (at the end), measured from the start: L (Q1 + 2 Q2) / (3 (Q1 + Q2)). Example: L 3 with
    ''' Q1 0 and Q2 10 gives 2; equal ordinates give L/2, and so does Q1 + Q2 = 0.
    ''' </summary>
    Public Function TrapezoidRight_Center(ByVal L As Double, ByVal Q1 As Double, ByVal Q2 As Double) As Double
        If Q1 + Q2 = 0.0 Then Return L / 2.0
        Return L * (Q1 + 2.0 * Q2) / (3.0 * (Q1 + Q2))
    End Function

    ''' <summary>
    ''' Centroid (Xc, Yc) of a load acting along the line from (X1, Y1) to (X2, Y2) whose intensity
    ''' varies linearly from Q1 at the first point to Q2 at the second. Returns False, leaving the
    ''' outputs unchanged, when Q1 + Q2 = 0.
    ''' </summary>
    Public Function Find_Centroid_TrapezoidVals(ByVal X1 As Double, ByVal Y1 As Double, ByVal X2 As Double, ByVal Q1 As Double,
                                                ByVal Y2 As Double, ByVal Q2 As Double, ByRef Xc As Double, ByRef Yc As Double) As Boolean
        If Q1 + Q2 = 0.0 Then Return False
        Dim t As Double = (Q1 + 2.0 * Q2) / (3.0 * (Q1 + Q2))
        Xc = X1 + t * (X2 - X1)
        Yc = Y1 + t * (Y2 - Y1)
        Return True
    End Function

    ''' <summary>
    ''' Ratio of the area of the wedge behind a vertical face, bounded by a plane rising at THETA
    ''' from the horizontal and a ground surface inclined at ALPHA, to the area of the same wedge
    ''' under level ground: tan(THETA) / (tan(THETA) - tan(ALPHA)). Example: THETA PI/4 and ALPHA
    ''' 0 give 1.
    ''' </summary>
    Public Function TriangleAreaRatioWithBhorizontal(ByVal THETA As Double, ByVal ALPHA As Double) As Double
        Dim tt As Double = Math.Tan(THETA)
        Return tt / (tt - Math.Tan(ALPHA))
    End Function

    ''' <summary>
    ''' Weighted average of X() with the weights A(): Xavg = sum(A X) / sum(A). Returns False when
    ''' the weights add up to zero.
    ''' </summary>
    Public Function AverageXA(ByVal A() As Double, ByVal X() As Double, ByRef Xavg As Double) As Boolean
        If A Is Nothing OrElse X Is Nothing Then Return False
        Dim n As Integer = Math.Min(A.GetUpperBound(0), X.GetUpperBound(0))
        Dim SA As Double = 0.0, SAX As Double = 0.0
        For i As Integer = 0 To n
            SA += A(i)
            SAX += A(i) * X(i)
        Next
        If SA = 0.0 Then Return False
        Xavg = SAX / SA
        Return True
    End Function

    ''' <summary>
    ''' Second moment of the group of "areas" A() at the positions X() about Xc: sum(A (X - Xc)^2).
    ''' </summary>
    Public Function MomentInertia_Agroup(ByVal A() As Double, ByVal X() As Double, ByVal Xc As Double) As Double
        If A Is Nothing OrElse X Is Nothing Then Return 0.0
        Dim n As Integer = Math.Min(A.GetUpperBound(0), X.GetUpperBound(0))
        Dim I As Double = 0.0
        For k As Integer = 0 To n
            I += A(k) * (X(k) - Xc) ^ 2
        Next
        Return I
    End Function

    ''' <summary>
    ''' Root of C3 x^3 + C2 x^2 + C1 x + C0 = 0 between Xa and Xb by bisection, to within Tol.
    ''' Found is True when the ends bracket a root (a sign change); otherwise it is False and Xa
    ''' is returned.
    ''' </summary>
    Public Function CUBIC_Bisect(ByVal Xa As Double, ByVal Xb As Double, ByVal Tol As Double,
                                 ByVal C3 As Double, ByVal C2 As Double, ByVal C1 As Double, ByVal C0 As Double, ByRef Found As Boolean) As Double
        Dim fa As Double = ((C3 * Xa + C2) * Xa + C1) * Xa + C0
        Dim fb As Double = ((C3 * Xb + C2) * Xb + C1) * Xb + C0
        Found = False
        If fa = 0.0 Then Found = True : Return Xa
        If fb = 0.0 Then Found = True : Return Xb
        If Math.Sign(fa) = Math.Sign(fb) Then Return Xa
        If Tol <= 0.0 Then Tol = Math.Abs(Xb - Xa) * 0.000000000001
        Dim xm As Double = Xa
        For it As Integer = 0 To 200
            xm = 0.5 * (Xa + Xb)
            Dim fm As Double = ((C3 * xm + C2) * xm + C1) * xm + C0
            If fm = 0.0 Then Exit For
            If Math.Sign(fm) = Math.Sign(fa) Then
                Xa = xm : fa = fm
            Else
                Xb = xm
            End If
            If Math.Abs(Xb - Xa) <= Tol Then
                xm = 0.5 * (Xa + Xb)
                Exit For
            End If
        Next
        Found = True
        Return xm
    End Function

    '=====================================================================================
    ' STATISTICS
    '=====================================================================================

    ''' <summary>Standard normal probability density.</summary>
    Private Function NormalPDF(ByVal z As Double) As Double
        Return Math.Exp(-0.5 * z * z) / Math.Sqrt(2.0 * Math.PI)
    End Function

    ''' <summary>
    ''' Area under the normal density of mean Mean and standard deviation Sigma between Xa and Xb,
    ''' by Simpson's rule with N intervals (raised to an even number). Example: Mean 0, Sigma 1
    ''' from 0 to 1 gives 0.3413.
    ''' </summary>
    Public Function NORMAL_Integrate(ByVal Mean As Double, ByVal Xa As Double, ByVal Xb As Double, ByVal Sigma As Double, ByVal N As Integer) As Double
        If Sigma <= 0.0 Then
            Return If(Mean >= Math.Min(Xa, Xb) And Mean <= Math.Max(Xa, Xb), Math.Sign(Xb - Xa), 0.0)
        End If
        If N < 2 Then N = 2
        If N Mod 2 = 1 Then N += 1
        Dim h As Double = (Xb - Xa) / N
        Dim S As Double = NormalPDF((Xa - Mean) / Sigma) + NormalPDF((Xb - Mean) / Sigma)
        For k As Integer = 1 To N - 1
            S += If(k Mod 2 = 1, 4.0, 2.0) * NormalPDF((Xa + k * h - Mean) / Sigma)
        Next
        Return S * h / 3.0 / Sigma
    End Function

    ''' <summary>
    ''' Standard normal quantile: the z whose lower-tail probability is P (0 &lt; P &lt; 1), by the
    ''' rational approximation of P. J. Acklam (relative error about 1e-9). Example: 0.95 gives
    ''' 1.6449.
    ''' </summary>
    Private Function NormalQuantile(ByVal P As Double) As Double
        Dim a() As Double = {-39.696830286653757, 220.9460984245205, -275.92851044696869, 138.357751867269, -30.66479806614716, 2.5066282774592392}
        Dim b() As Double = {-54.476098798224058, 161.58583685804089, -155.69897985988661, 66.80131188771972, -13.280681552885721}
        Dim c() As Double = {-0.0077848940024302926, -0.32239645804113648, -2.4007582771618381, -2.5497325393437338, 4.3746641414649678, 2.9381639826987831}
        Dim d() As Double = {0.0077846957090414622, 0.32246712907003983, 2.445134137142996, 3.7544086619074162}
        Const PLOW As Double = 0.02425
        Dim q, r As Double
        If P <= 0.0 Then Return Double.NegativeInfinity
        If P >= 1.0 Then Return Double.PositiveInfinity
        If P < PLOW Then
            q = Math.Sqrt(-2.0 * Math.Log(P))
            Return (((((c(0) * q + c(1)) * q + c(2)) * q + c(3)) * q + c(4)) * q + c(5)) / ((((d(0) * q + d(1)) * q + d(2)) * q + d(3)) * q + 1.0)
        ElseIf P <= 1.0 - PLOW Then
            q = P - 0.5
            r = q * q
            Return (((((a(0) * r + a(1)) * r + a(2)) * r + a(3)) * r + a(4)) * r + a(5)) * q / (((((b(0) * r + b(1)) * r + b(2)) * r + b(3)) * r + b(4)) * r + 1.0)
        Else
            q = Math.Sqrt(-2.0 * Math.Log(1.0 - P))
            Return -(((((c(0) * q + c(1)) * q + c(2)) * q + c(3)) * q + c(4)) * q + c(5)) / ((((d(0) * q + d(1)) * q + d(2)) * q + d(3)) * q + 1.0)
        End If
    End Function

    ''' <summary>
    ''' Confidence limits of the sample SL(): with the sample mean m and standard deviation s
    ''' (n - 1), Vmax = m + z s and Vmin = m - z s, z being the one-sided normal quantile of the
    ''' confidence level Conf (in percent, e.g. 95 gives z = 1.645; a value of 1 or less is taken
    ''' as a fraction). SkippedRuns is the number of runs left out of SL (failed runs) and is not
    ''' changed. Returns False, with both limits set to the only value or to 0, when SL has fewer
    ''' than two values; also False (limits still computed) when the failed runs are at least as
    ''' many as the values in SL, which includes the case where every run failed and SL still
    ''' holds its unused slots.
    ''' </summary>
    Public Function Calculate_ConfidenceLevels(ByVal SL() As Double, ByRef SkippedRuns As Integer, ByVal Conf As Double, ByRef Vmax As Double, ByRef Vmin As Double) As Boolean
        If SL Is Nothing OrElse SL.Length = 0 Then
            Vmax = 0.0 : Vmin = 0.0
            Return False
        End If
        Dim n As Integer = SL.Length
        If n < 2 Then
            Vmax = SL(0) : Vmin = SL(0)
            Return False
        End If
        Dim m As Double = 0.0
        For Each v As Double In SL
            m += v
        Next
        m /= n
        Dim s2 As Double = 0.0
        For Each v As Double In SL
            s2 += (v - m) ^ 2
        Next
        Dim s As Double = Math.Sqrt(s2 / (n - 1))
        Dim P As Double = If(Conf > 1.0, Conf / 100.0, Conf)
        Dim z As Double = NormalQuantile(P)
        Vmax = m + z * s
        Vmin = m - z * s
        Return SkippedRuns < n
    End Function

    Private ReadOnly GaussRandom As New System.Random()

    ''' <summary>
    ''' A random value from the normal distribution of mean Mean and standard deviation SD (Box-
    ''' Muller). With Limited, values outside Vmin..Vmax are drawn again (up to 100 times) and
    ''' finally clipped to the limits. SD of 0 or less returns the mean.
    ''' </summary>
    Public Function GetGausse(ByVal Mean As Double, ByVal SD As Double, ByVal Limited As Boolean, ByVal Vmin As Double, ByVal Vmax As Double) As Double
        If SD <= 0.0 Then Return Mean
        Dim lo As Double = Math.Min(Vmin, Vmax), hi As Double = Math.Max(Vmin, Vmax)
        Dim v As Double = Mean
        For attempt As Integer = 1 To 100
            Dim u1 As Double = 1.0 - GaussRandom.NextDouble()
            Dim u2 As Double = GaussRandom.NextDouble()
            v = Mean + SD * Math.Sqrt(-2.0 * Math.Log(u1)) * Math.Cos(2.0 * Math.PI * u2)
            If Not Limited OrElse (v >= lo And v <= hi) Then Return v
        Next
        Return Math.Max(lo, Math.Min(hi, v))
    End Function

    '=====================================================================================
    ' PLAN NODES AND PLANES (3-D PLAN)
    '=====================================================================================

    ''' <summary>
    ''' Offsets the node path NodesIn() in the XY plane by Dist (positive to the left of the
    ''' direction of travel) into NodesOut(), which may be the same array. Z and the other node
    ''' fields are kept. IsClosed treats the last node as joined to the first.
    ''' </summary>
    Public Sub Offset_NodePathXYplane(ByVal NodesIn() As MOD_Draw2DPlan.NODE, ByRef NodesOut() As MOD_Draw2DPlan.NODE, ByVal Dist As Double, ByVal IsClosed As Boolean)
        If NodesIn Is Nothing Then Exit Sub
        Dim n As Integer = NodesIn.GetUpperBound(0)
        Dim X(n) As Double, Y(n) As Double
        For i As Integer = 0 To n
            X(i) = NodesIn(i).X
            Y(i) = NodesIn(i).Y
        Next
        Offset_Path(X, Y, X, Y, Dist, Not IsClosed)
        Dim R(n) As MOD_Draw2DPlan.NODE
        For i As Integer = 0 To n
            R(i) = NodesIn(i)
            R(i).X = X(i)
            R(i).Y = Y(i)
        Next
        NodesOut = R
    End Sub

    ''' <summary>
    ''' A node at the distance L from N0 along the plan bearing AngleXY (radians from the X axis)
    ''' inclined by AngleZ (radians) from the horizontal, going down when Downward is True and up
    ''' otherwise. Example: L 10, AngleZ 30 degrees, Downward: 8.66 in plan and 5 lower. The
    ''' other fields are copied from N0.
    ''' </summary>
    Public Function Return_NodeFromPolarRotation(ByVal N0 As MOD_Draw2DPlan.NODE, ByVal L As Double, ByVal AngleXY As Double, ByVal AngleZ As Double, ByVal Downward As Boolean) As MOD_Draw2DPlan.NODE
        Dim N As MOD_Draw2DPlan.NODE = N0
        Dim Lp As Double = L * Math.Cos(AngleZ)
        N.X = N0.X + Lp * Math.Cos(AngleXY)
        N.Y = N0.Y + Lp * Math.Sin(AngleXY)
        N.Z = N0.Z + If(Downward, -1.0, 1.0) * L * Math.Sin(AngleZ)
        Return N
    End Function

    ''' <summary>
    ''' Moves the node N by the distance Dist along the plan bearing AngleXYdeg (degrees from the
    ''' X axis) inclined by AngleZdeg (degrees, positive upwards) from the horizontal.
    ''' </summary>
    Public Sub OffSetNode(ByRef N As MOD_Draw2DPlan.NODE, ByVal Dist As Double, ByVal AngleXYdeg As Double, ByVal AngleZdeg As Double)
        Dim axy As Double = AngleXYdeg * Math.PI / 180.0
        Dim az As Double = AngleZdeg * Math.PI / 180.0
        N.X += Dist * Math.Cos(az) * Math.Cos(axy)
        N.Y += Dist * Math.Cos(az) * Math.Sin(axy)
        N.Z += Dist * Math.Sin(az)
    End Sub

    ''' <summary>
    ''' A plane in space: a point (x, y, z) on it and its normal (i, j, k). Used as a cutting plane
    ''' of 3-D strut and wale members.
    ''' </summary>
    Public Class Plane
        Public Name As String = ""
        Public x As Double
        Public y As Double
        Public z As Double
        Public i As Double
        Public j As Double
        Public k As Double

        Public Sub New()
        End Sub

        ''' <summary>
        ''' The vertical plane through the nodes N1 and N2: the point is N1 and the normal is
        ''' horizontal, to the left of the plan direction N1->N2. Coincident nodes in plan leave
        ''' the normal at 0.
        ''' </summary>
        Public Sub SetVerticalFromTwoPoints(ByVal N1 As MOD_Draw2DPlan.NODE, ByVal N2 As MOD_Draw2DPlan.NODE)
            x = N1.X : y = N1.Y : z = N1.Z
            Dim L As Double = Math.Sqrt((N2.X - N1.X) ^ 2 + (N2.Y - N1.Y) ^ 2)
            If L = 0.0 Then
                i = 0.0 : j = 0.0 : k = 0.0
            Else
                i = -(N2.Y - N1.Y) / L
                j = (N2.X - N1.X) / L
                k = 0.0
            End If
        End Sub

        ''' <summary>Moves the plane by Dist along its normal.</summary>
        Public Sub ParallelOffset(ByVal Dist As Double)
            Dim L As Double = Math.Sqrt(i * i + j * j + k * k)
            If L = 0.0 Then Exit Sub
            x += Dist * i / L
            y += Dist * j / L
            z += Dist * k / L
        End Sub
    End Class

    '=====================================================================================
    ' ARRAYS
    '=====================================================================================

    ''' <summary>Exchanges the values of A and B.</summary>
    Public Sub SwapValues(Of T)(ByRef A As T, ByRef B As T)
        Dim tmp As T = A
        A = B
        B = tmp
    End Sub

    ''' <summary>
    ''' Removes element Index from the array A and shrinks it by one. Removing the only element
    ''' leaves A as Nothing. An index outside the array changes nothing.
    ''' </summary>
    Public Sub Array_RemoveItem(Of T)(ByRef A() As T, ByVal Index As Integer)
        If A Is Nothing Then Exit Sub
        Dim n As Integer = A.GetUpperBound(0)
        If Index < 0 Or Index > n Then Exit Sub
        If n = 0 Then
            A = Nothing
            Exit Sub
        End If
        For i As Integer = Index To n - 1
            A(i) = A(i + 1)
        Next
        ReDim Preserve A(n - 1)
    End Sub

    ''' <summary>
    ''' Removes from A the elements whose indexes are listed in Indexes() (any order, repeats
    ''' ignored). Removing all leaves A as Nothing.
    ''' </summary>
    Public Sub Array_RemoveItems(Of T)(ByRef A() As T, ByVal Indexes() As Integer)
        If A Is Nothing OrElse Indexes Is Nothing Then Exit Sub
        Dim drop As New HashSet(Of Integer)(Indexes)
        Dim L As New List(Of T)
        For i As Integer = 0 To A.GetUpperBound(0)
            If Not drop.Contains(i) Then L.Add(A(i))
        Next
        A = If(L.Count = 0, Nothing, L.ToArray())
    End Sub

    ''' <summary>
    ''' Removes the leading elements 0 to LastIndex of A (none when LastIndex is negative).
    ''' </summary>
    Public Sub Array_RemoveItems(Of T)(ByRef A() As T, ByVal LastIndex As Integer)
        If A Is Nothing OrElse LastIndex < 0 Then Exit Sub
        Dim n As Integer = A.GetUpperBound(0)
        If LastIndex >= n Then
            A = Nothing
            Exit Sub
        End If
        Dim R(n - LastIndex - 1) As T
        System.Array.Copy(A, LastIndex + 1, R, 0, n - LastIndex)
        A = R
    End Sub

    ''' <summary>
    ''' Inserts Value at Index in the array A, moving the following elements up by one. An index
    ''' past the end appends; a Nothing array becomes a one-element array.
    ''' </summary>
    Public Sub Array_InsertPoint(Of T)(ByRef A() As T, ByVal Value As T, ByVal Index As Integer)
        If A Is Nothing Then
            ReDim A(0)
            A(0) = Value
            Exit Sub
        End If
        Dim n As Integer = A.GetUpperBound(0)
        If Index > n + 1 Then Index = n + 1
        If Index < 0 Then Index = 0
        ReDim Preserve A(n + 1)
        For i As Integer = n + 1 To Index + 1 Step -1
            A(i) = A(i - 1)
        Next
        A(Index) = Value
    End Sub

    ''' <summary>
    ''' Inserts Value into the ascending array A at its place in the order and returns its index.
    ''' A value already present is not inserted again; its index is returned.
    ''' </summary>
    Public Function Array_InsertSequenceValue(ByRef A() As Double, ByVal Value As Double) As Integer
        If A Is Nothing Then
            ReDim A(0)
            A(0) = Value
            Return 0
        End If
        Dim n As Integer = A.GetUpperBound(0)
        Dim idx As Integer = n + 1
        For i As Integer = 0 To n
            If A(i) = Value Then Return i
            If A(i) > Value Then
                idx = i
                Exit For
            End If
        Next
        Array_InsertPoint(A, Value, idx)
        Return idx
    End Function

    ''' <summary>
    ''' Copies the array A into B, B being resized to rows 0 to LastRow (all of A when LastRow is
    ''' negative); rows beyond A are left at their default. A Nothing source gives Nothing.
    ''' </summary>
    Public Sub Array_Copy(Of T)(ByVal A() As T, ByRef B() As T, ByVal LastRow As Integer)
        If A Is Nothing Then
            B = Nothing
            Exit Sub
        End If
        If LastRow < 0 Then LastRow = A.GetUpperBound(0)
        Dim R(LastRow) As T
        For i As Integer = 0 To Math.Min(LastRow, A.GetUpperBound(0))
            R(i) = A(i)
        Next
        B = R
    End Sub

    ''' <summary>Two-dimensional form: the rows are the first index; all columns are copied.</summary>
    Public Sub Array_Copy(Of T)(ByVal A(,) As T, ByRef B(,) As T, ByVal LastRow As Integer)
        If A Is Nothing Then
            B = Nothing
            Exit Sub
        End If
        If LastRow < 0 Then LastRow = A.GetUpperBound(0)
        Dim nc As Integer = A.GetUpperBound(1)
        Dim R(LastRow, nc) As T
        For i As Integer = 0 To Math.Min(LastRow, A.GetUpperBound(0))
            For j As Integer = 0 To nc
                R(i, j) = A(i, j)
            Next
        Next
        B = R
    End Sub

    ''' <summary>
    ''' Writes the one-dimensional row Row() into column Index of the table T(,) (T(k, Index) =
    ''' Row(k)), up to the smaller of the two lengths.
    ''' </summary>
    Public Sub Array_TransferSingleRowToDoubleArray(ByVal Row() As String, ByRef T(,) As String, ByVal Index As Integer)
        If Row Is Nothing OrElse T Is Nothing Then Exit Sub
        For k As Integer = 0 To Math.Min(Row.GetUpperBound(0), T.GetUpperBound(0))
            T(k, Index) = Row(k)
        Next
    End Sub

    ''' <summary>
    ''' Removes repeated values from A, keeping the first of each in order, and returns the new
    ''' upper bound (-1 for an empty array).
    ''' </summary>
    Public Function Array_removeDuplicates(ByRef A() As Integer) As Integer
        If A Is Nothing Then Return -1
        A = A.Distinct().ToArray()
        Return A.GetUpperBound(0)
    End Function

    ''' <summary>Point form: points with equal X and Y are duplicates.</summary>
    Public Function Array_removeDuplicates(ByRef A() As Dpoint) As Integer
        If A Is Nothing Then Return -1
        Dim L As New List(Of Dpoint)
        For Each p As Dpoint In A
            Dim dup As Boolean = False
            For Each q As Dpoint In L
                If q.X = p.X And q.Y = p.Y Then dup = True : Exit For
            Next
            If Not dup Then L.Add(p)
        Next
        A = L.ToArray()
        Return A.GetUpperBound(0)
    End Function

    ''' <summary>Largest value of A (0 for an empty array).</summary>
    Public Function Array_FindMax(ByVal A() As Double) As Double
        If A Is Nothing OrElse A.Length = 0 Then Return 0.0
        Return A.Max()
    End Function

    ''' <summary>Smallest value of A (0 for an empty array).</summary>
    Public Function Array_FindMin(ByVal A() As Double) As Double
        If A Is Nothing OrElse A.Length = 0 Then Return 0.0
        Return A.Min()
    End Function

    ''' <summary>Largest and smallest value of A in Amax and Amin (unchanged for an empty array).</summary>
    Public Sub FindMaxMinOfArray(ByVal A() As Integer, ByRef Amax As Integer, ByRef Amin As Integer)
        If A Is Nothing OrElse A.Length = 0 Then Exit Sub
        Amax = A.Max()
        Amin = A.Min()
    End Sub

    ''' <summary>Sorts A in place, descending when Descending is True, else ascending.</summary>
    Public Sub Array_Sort(ByRef A() As Double, ByVal Descending As Boolean)
        If A Is Nothing Then Exit Sub
        System.Array.Sort(A)
        If Descending Then System.Array.Reverse(A)
    End Sub

    '=====================================================================================
    ' STRINGS
    '=====================================================================================

    ''' <summary>
    ''' Reads a field of S: from position Start (0-based), skips NSkip occurrences of SkipChar and
    ''' returns the text from there up to the next EndChar (or the end of S). PosOut receives the
    ''' position of that EndChar (or the length of S). Example: "a|b|c|" from 0 skipping 2 "|"
    ''' up to "|" gives "c". Fewer than NSkip separators give "" with PosOut at the length of S.
    ''' </summary>
    Public Function GetString_SkipChar(ByVal S As String, ByVal Start As Integer, ByVal SkipChar As String, ByVal EndChar As String,
                                       ByVal NSkip As Integer, ByRef PosOut As Integer) As String
        If S Is Nothing Then PosOut = 0 : Return ""
        Dim p As Integer = Math.Max(0, Start)
        For k As Integer = 1 To NSkip
            Dim f As Integer = S.IndexOf(SkipChar, p, StringComparison.Ordinal)
            If f < 0 Then
                PosOut = S.Length
                Return ""
            End If
            p = f + SkipChar.Length
        Next
        Dim e As Integer = If(p < S.Length, S.IndexOf(EndChar, p, StringComparison.Ordinal), -1)
        If e < 0 Then e = S.Length
        PosOut = e
        Return S.Substring(p, e - p)
    End Function

End Module
