Public Class MathTests

    Public Sub New()
        TestUi.Start()
    End Sub

    ' Linear interpolation as the slope and water code call it (x, x1, y1, x2, y2): inside the
    ' interval, beyond it (the line goes on), and with equal abscissae (no division by zero).
    <Fact>
    Public Sub Interpolation_InsideOutsideAndVerticalPair()
        Assert.Equal(15.0, Mod_Math.Find_VALinBetweenX(5, 0, 10, 10, 20), 9)
        Assert.Equal(25.0, Mod_Math.Find_VALinBetweenX(15, 0, 10, 10, 20), 9)
        Assert.Equal(10.0, Mod_Math.Find_VALinBetweenX(3, 4, 10, 4, 20), 9)
    End Sub

    ' ModMain.CompositeEnvelopesSlopeChecks reads bf(Index), bf(Index + 1) after the call, so the interval index must come
    ' back with the value; a value outside every interval must give False.
    <Fact>
    Public Sub ValueAtX_ReturnsIntervalIndex_AndFailsOutside()
        Dim X() As Double = {0, 1, 2, 4}
        Dim Y() As Double = {0, 1, 2, 0}
        Dim v As Double, idx As Integer = 0
        Assert.True(Mod_Math.Find_VALatX(X, Y, 3, v, idx))
        Assert.Equal(1.0, v, 9)
        Assert.Equal(2, idx)
        Assert.False(Mod_Math.Find_VALatX(X, Y, 5, v, idx))
    End Sub

    ' Calc_RT_Wall_SelfW takes Abs of the area because a clockwise outline gives a negative one;
    ' the centroid routine must still give the positive area and the right centroid.
    <Fact>
    Public Sub PolygonArea_SignFollowsWinding_CentroidAreaPositive()
        Dim Xcw() As Double = {0, 0, 2, 2}
        Dim Ycw() As Double = {0, 1, 1, 0}
        Assert.Equal(-2.0, Mod_Math.Region_Area(Xcw, Ycw, True), 9)
        Dim A, Xc, Yc As Double
        Mod_Math.Region_Area_Centroid(Xcw, Ycw, A, Xc, Yc)
        Assert.Equal(2.0, A, 9)
        Assert.Equal(1.0, Xc, 9)
        Assert.Equal(0.5, Yc, 9)
    End Sub

    ' Parallel segments have no crossing and must leave the output point alone; crossing ones
    ' give the point.
    <Fact>
    Public Sub SegmentIntersection_ParallelFalse_CrossingPoint()
        Dim xi As Double = -99, yi As Double = -99
        Assert.False(Mod_Math.LineSegmentsIntesect(0, 0, 1, 1, 0, 1, 1, 2, xi, yi))
        Assert.Equal(-99.0, xi)
        Assert.True(Mod_Math.LineSegmentsIntesect(0, 0, 2, 2, 0, 2, 2, 0, xi, yi))
        Assert.Equal(1.0, xi, 9)
        Assert.Equal(1.0, yi, 9)
    End Sub

    ' Worked example of MOD_SpringMethods: 40 d^2 + 250 d - 875 = 0 has roots 2.5 and -8.75;
    ' complex roots return False.
    <Fact>
    Public Sub Quadratic_WorkedExample_AndComplexRoots()
        Dim r1, r2 As Double
        Assert.True(Mod_Math.Solve_Quadratic(r1, r2, 40, 250, -875))
        Assert.Equal(2.5, Math.Max(r1, r2), 9)
        Assert.Equal(-8.75, Math.Min(r1, r2), 9)
        Assert.False(Mod_Math.Solve_Quadratic(r1, r2, 1, 0, 1))
    End Sub

    ' Anchor layout along a wale (MOD_Draw2DPlan.AnchorGeneration): length 10, offset 1, spacing 3 gives
    ' points at 1, 4, 7 and 10; an offset beyond the path gives none.
    <Fact>
    Public Sub PathIntervalPoints_WorkedExample_AndOffsetBeyondPath()
        Dim X() As Double = {0, 10}, Y() As Double = {0, 0}
        Dim Xp() As Double = Nothing, Yp() As Double = Nothing, Ap() As Double = Nothing
        Assert.True(Mod_Math.Find_PathIntervalPoints(X, Y, 1, 3, Xp, Yp, Ap))
        Assert.Equal(3, Xp.GetUpperBound(0))
        For k As Integer = 0 To 3
            Assert.Equal(1.0 + 3 * k, Xp(k), 9)
        Next
        Assert.Equal(0.0, Ap(0), 9)
        Assert.False(Mod_Math.Find_PathIntervalPoints(X, Y, 11, 3, Xp, Yp, Ap))
    End Sub

    ' Rotation is counter-clockwise for a positive angle, and FindAnglefromX gives 0..2 PI (the
    ' plan code tests "angle between 0 and PI" to tell the side).
    <Fact>
    Public Sub Rotation_CounterClockwise_AngleRangeFullCircle()
        Dim x As Double = 1, y As Double = 0
        Mod_Math.Rotate_Coordinates(x, y, 0, 0, Math.PI / 2)
        Assert.Equal(0.0, x, 9)
        Assert.Equal(1.0, y, 9)
        Assert.Equal(1.5 * Math.PI, Mod_Math.FindAnglefromX(0, -1, 0, 0), 9)
    End Sub

    ' Statistical runs: when every spring run failed, SL still holds its unused slots and the
    ' reduction must report failure (SpringHasFailed); a normal sample gives mean +- 1.645 sd.
    <Fact>
    Public Sub ConfidenceLevels_AllRunsFailed_AndNormalSample()
        Dim vmax, vmin As Double
        Dim SL() As Double = {1, 2, 3, 4, 5}
        Assert.True(Mod_Math.Calculate_ConfidenceLevels(SL, 0, 95, vmax, vmin))
        Dim sd As Double = Math.Sqrt(2.5)
        Assert.Equal(3 + 1.6448536 * sd, vmax, 5)
        Assert.Equal(3 - 1.6448536 * sd, vmin, 5)
        Dim Unused(4) As Double
        Assert.False(Mod_Math.Calculate_ConfidenceLevels(Unused, 5, 95, vmax, vmin))
    End Sub

    ' Cracked inertia of a secant pile wall: steel Ixx plus the parallel-axis term Ast*d^2 plus
    ' the compression block Beff*x^3/3. With Beff 3, D 4, bf = Tw 1 and n 1 the neutral axis is
    ' x = 4/3, so d = 2/3 and I = 10 + 9*4/9 + 64/27.
    <Fact>
    Public Sub SecantWallCrackedInertia_UsesDistanceSquared()
        Assert.Equal(14.0 + 64.0 / 27.0, CDbl(ModMain.ICrack_SecantWall(3, 4, 0.5, 1, 10, 9, 1, 1, 1)), 9)
    End Sub

End Class
