' Draws wall result diagrams, excavation outlines and stage dimension annotations onto a GDI+
' Graphics, mapping model coordinates to pixels as origin + (x - left) * ScaleX and origin + (top
' - z) * ScaleY, so higher elevations plot higher on screen. Each Draw_Wall* and
' Draw_HydraulicGradient routine copies one per-node result column for stage MyN into an (n, 0)
' array and hands it to Draw_NewSinglePointGraph with a DrawResultsSettings entry. All of those
' diagram routines draw only when MyG.ReverseY is set. Draw_StageDimensions dimensions the exposed
' height, embedded length, spacings between active supports, support angles and an optional right
' wall length.
Option Strict Off
Option Explicit On

Imports System.Math
Imports System.Drawing.Drawing2D

Partial Module ModMain



    ''' <summary>
    ''' Plots geotechnical axial capacity along the wall for stage MyN: compression values stay
    ''' positive and tension values are negated, so the two plot on opposite sides of the axis.
    ''' Nominal curves use DrawResultsSettings(33) and design (_DES) curves use (34), so a tension
    ''' curve shares the style of its matching compression curve. Nothing is drawn when ReverseY is
    ''' false.
    ''' </summary>
    Sub Draw_WallAxialGeoCap(ByRef g As Graphics, MyN As Integer, ByRef MyWW As Wall, MyG As MODgraphs.GraphSetting, SCLDraw As Double, Xo As Double, Yo As Double, ByRef ShowStressC As Boolean, ByRef MyGS As MODgraphs.GraphSetting, ByRef MyFont As Font)
        Dim MyBrush As New SolidBrush(Color.Blue)
        Dim k As Integer
        Dim N As Integer
        Dim MyUnits As String
        Dim Stps As Integer = 1

        If MyG.ReverseY Then

            MyUnits = GeneralInfo.UnitF & "/" & GeneralInfo.UnitL
            ' Row count comes from P's first dimension, so the four capacity tables must have at
            ' least N + 1 rows in their first dimension for this stage.
            N = MyWW.P.GetUpperBound(0)

            Dim MyDataC(N, 0) As Double
            Dim MyDataC_DES(N, 0) As Double
            Dim MyDataT(N, 0) As Double
            Dim MyDataT_DES(N, 0) As Double


            For k = 0 To N
                MyDataC(k, 0) = MyWW.PaxialCapCompressionGEO(k, MyN)
                MyDataC_DES(k, 0) = MyWW.PaxialCapCompressionGEO_DES(k, MyN)
                ' A tension capacity of 120 becomes -120 here, which places it on the side
                ' opposite to a compression capacity of 120.
                MyDataT(k, 0) = -MyWW.PaxialCapTensionGEO(k, MyN)
                MyDataT_DES(k, 0) = -MyWW.PaxialCapTensionGEO_DES(k, MyN)
            Next

            Draw_NewSinglePointGraph(g, 0, MyDataC, MyWW.EL, MyWW.S, MyG, DrawResultsSettings(33), SCLDraw, MyWW.X, Xo, Yo, Show_MinMax, MyUnits, DrawResultsSettings(33).CustomType, DrawResultsSettings(33).MyFillBrush, False, MyGS, Stps, MyFont)
            Draw_NewSinglePointGraph(g, 0, MyDataC_DES, MyWW.EL, MyWW.S, MyG, DrawResultsSettings(34), SCLDraw, MyWW.X, Xo, Yo, Show_MinMax, MyUnits, DrawResultsSettings(34).CustomType, DrawResultsSettings(34).MyFillBrush, False, MyGS, Stps, MyFont)

            Draw_NewSinglePointGraph(g, 0, MyDataT, MyWW.EL, MyWW.S, MyG, DrawResultsSettings(33), SCLDraw, MyWW.X, Xo, Yo, Show_MinMax, MyUnits, DrawResultsSettings(33).CustomType, DrawResultsSettings(33).MyFillBrush, False, MyGS, Stps, MyFont)
            Draw_NewSinglePointGraph(g, 0, MyDataT_DES, MyWW.EL, MyWW.S, MyG, DrawResultsSettings(34), SCLDraw, MyWW.X, Xo, Yo, Show_MinMax, MyUnits, DrawResultsSettings(34).CustomType, DrawResultsSettings(34).MyFillBrush, False, MyGS, Stps, MyFont)
        End If
    End Sub

    ''' <summary>
    ''' Plots left and right hydraulic gradients along the wall. The left curve is drawn with
    ''' -SCLDraw, so it mirrors onto the other side of the wall line from the right curve. Units are
    ''' length over length, a ratio. Stps is 3 here, against 1 in the capacity plot.
    ''' </summary>
    Sub Draw_HydraulicGradient(ByRef g As Graphics, MyN As Integer, ByRef MyWW As Wall, MyG As MODgraphs.GraphSetting, SCLDraw As Double, Xo As Double, Yo As Double, ByRef MyGS As MODgraphs.GraphSetting, ByRef MyFont As Font)
        Dim MyPen As New Pen(Color.LightBlue)
        MyPen.Width = 2

        Dim MyBrush As New SolidBrush(Color.Black)
        Dim MyBrush1 As New SolidBrush(Color.Black)

        Dim MySclX As Double = MyG.ScaleX
        Dim MySclY As Double = MyG.ScaleY
        Dim k As Integer
        Dim MyUnits As String

        Dim Stps As Integer

        If MyG.ReverseY Then

            MyUnits = GeneralInfo.UnitL & "/" & GeneralInfo.UnitL
            Stps = 3

            ' One buffer serves both sides; each loop rewrites every row before its draw call, so
            ' left values never reach the right curve.
            Dim MyData(MyWW.M.GetUpperBound(0), 0) As Double


            For k = 0 To MyWW.M.GetUpperBound(0)
                MyData(k, 0) = MyWW.iHydL(k, MyN)
            Next
            ' The line style comes from setting 29, the fill from setting 6, and the custom type
            ' is fixed at 2 for both sides.
            Draw_NewSinglePointGraph(g, 0, MyData, MyWW.EL, 1, MyG, DrawResultsSettings(29), -SCLDraw, MyWW.X, Xo, Yo, Show_MinMax, MyUnits, 2, DrawResultsSettings(6).MyFillBrush, False, MyGS, Stps, MyFont)

            For k = 0 To MyWW.M.GetUpperBound(0)
                MyData(k, 0) = MyWW.iHydR(k, MyN)
            Next
            Draw_NewSinglePointGraph(g, 0, MyData, MyWW.EL, 1, MyG, DrawResultsSettings(29), SCLDraw, MyWW.X, Xo, Yo, Show_MinMax, MyUnits, 2, DrawResultsSettings(6).MyFillBrush, False, MyGS, Stps, MyFont)

        End If


    End Sub

    ''' <summary>
    ''' Plots the combined stress check ratio for stage MyN with line settings 30, custom type from
    ''' 28 and fill from 8, the same pairing the shear and moment ratio diagrams use.
    ''' </summary>
    Sub Draw_WallCombinedRatioDiagram(ByRef g As Graphics, MyN As Integer, ByRef MyWW As Wall, MyG As MODgraphs.GraphSetting, SCLDraw As Double, Xo As Double, Yo As Double, ByRef ShowStressC As Boolean, ByRef MyGS As MODgraphs.GraphSetting, ByRef MyFont As Font)
        Dim MyPen As New Pen(Color.Black)
        MyPen.Width = 2

        Dim MyBrush As New SolidBrush(Color.Black)
        Dim MyBrush1 As New SolidBrush(Color.Black)

        Dim MySclX As Double = MyG.ScaleX
        Dim MySclY As Double = MyG.ScaleY
        Dim k As Integer
        Dim N As Integer
        Dim MyUnits As String
        Dim Jmax As Double, Jmin As Double, M1 As Integer, N1 As Integer
        Dim MyLab As String
        Dim MyBrushT As New SolidBrush(Color.Blue)
        Dim MyFg As Boolean, FlipD As Boolean = Nothing
        Dim Extr1, Extr2, UserExtra As Double
        Dim Stps As Integer = 3

        If MyG.ReverseY Then
            Dim MyData(,) As Double

            If Show_MinMax Then
                N1 = 0
                M1 = 0
                For k = 0 To MyWW.M.GetUpperBound(0)
                    If MyWW.DoNotUseBaseWall(k, MyN) Then GoTo Skip
                    If MyWW.StressCheck(k, MyN) > Jmax Then
                        N1 = k
                    End If
                    If MyWW.StressCheck(k, MyN) < Jmin Then
                        M1 = k
                    End If
Skip:
                Next
            End If

            MyLab = " "
            ' ReDim zero-fills the buffer, so nodes flagged DoNotUseBaseWall are skipped by the
            ' loop below and plot at zero rather than at a stale value.
            ReDim MyData(MyWW.StressCheck.GetUpperBound(0), 0)

            For k = 0 To MyWW.P.GetUpperBound(0)
                If MyWW.DoNotUseBaseWall(k, MyN) Then GoTo skip2
                MyData(k, 0) = MyWW.StressCheck(k, MyN)
skip2:
            Next

            Draw_NewSinglePointGraph(g, 0, MyData, MyWW.EL, 1, MyG, DrawResultsSettings(30), SCLDraw, MyWW.X, Xo, Yo, Show_MinMax, MyLab, DrawResultsSettings(28).CustomType, DrawResultsSettings(8).MyFillBrush, False, MyGS, Stps, MyFont)

        End If
        ' The pens and brushes made at the top are disposed here on both the drawn and the
        ' not-drawn path.
        MyPen.Dispose() : MyBrush.Dispose() : MyBrush1.Dispose() : MyBrushT.Dispose()
    End Sub

    ''' <summary>
    ''' Same flow as the combined ratio diagram, but reads StressCheckV and draws with line settings
    ''' 32; nodes flagged DoNotUseBaseWall stay at the zero set by ReDim.
    ''' </summary>
    Sub Draw_WallShearRatioDiagram(ByRef g As Graphics, MyN As Integer, ByRef MyWW As Wall, MyG As MODgraphs.GraphSetting, SCLDraw As Double, Xo As Double, Yo As Double, ByRef ShowStressC As Boolean, ByRef MyGS As MODgraphs.GraphSetting, ByRef MyFont As Font)
        Dim MyPen As New Pen(Color.Black)
        MyPen.Width = 2

        Dim MyBrush As New SolidBrush(Color.Black)
        Dim MyBrush1 As New SolidBrush(Color.Black)

        Dim MySclX As Double = MyG.ScaleX
        Dim MySclY As Double = MyG.ScaleY
        Dim k As Integer
        Dim N As Integer
        Dim MyUnits As String
        Dim Jmax As Double, Jmin As Double, M1 As Integer, N1 As Integer
        Dim MyLab As String
        Dim MyBrushT As New SolidBrush(Color.Blue)
        Dim MyFg As Boolean, FlipD As Boolean = Nothing
        Dim Extr1, Extr2, UserExtra As Double
        Dim Stps As Integer = 3

        If MyG.ReverseY Then
            Dim MyData(,) As Double

            If Show_MinMax Then
                N1 = 0
                M1 = 0
                For k = 0 To MyWW.StressCheckV.GetUpperBound(0)
                    If MyWW.StressCheckV(k, MyN) > Jmax Then
                        N1 = k
                    End If
                    If MyWW.StressCheckV(k, MyN) < Jmin Then
                        M1 = k
                    End If
                Next
            End If

            MyLab = " "
            ReDim MyData(MyWW.StressCheckV.GetUpperBound(0), 0)

            For k = 0 To MyWW.StressCheckV.GetUpperBound(0)
                If MyWW.DoNotUseBaseWall(k, MyN) Then GoTo skip2
                MyData(k, 0) = MyWW.StressCheckV(k, MyN)

skip2:
            Next

            Draw_NewSinglePointGraph(g, 0, MyData, MyWW.EL, 1, MyG, DrawResultsSettings(32), SCLDraw, MyWW.X, Xo, Yo, Show_MinMax, MyLab, DrawResultsSettings(28).CustomType, DrawResultsSettings(8).MyFillBrush, False, MyGS, Stps, MyFont)

        End If
        MyPen.Dispose() : MyBrush.Dispose() : MyBrush1.Dispose() : MyBrushT.Dispose()
    End Sub

    ''' <summary>
    ''' Same flow as the combined ratio diagram, but reads StressCheckM and draws with line settings
    ''' 31; excluded nodes again plot at zero.
    ''' </summary>
    Sub Draw_WallMomentRatioDiagram(ByRef g As Graphics, MyN As Integer, ByRef MyWW As Wall, MyG As MODgraphs.GraphSetting, SCLDraw As Double, Xo As Double, Yo As Double, ByRef ShowStressC As Boolean, ByRef MyGS As MODgraphs.GraphSetting, ByRef MyFont As Font)
        Dim MyPen As New Pen(Color.Black)
        MyPen.Width = 2

        Dim MyBrush As New SolidBrush(Color.Black)
        Dim MyBrush1 As New SolidBrush(Color.Black)

        Dim MySclX As Double = MyG.ScaleX
        Dim MySclY As Double = MyG.ScaleY
        Dim k As Integer
        Dim N As Integer
        Dim MyUnits As String
        Dim Jmax As Double, Jmin As Double, M1 As Integer, N1 As Integer
        Dim MyLab As String
        Dim MyBrushT As New SolidBrush(Color.Blue)
        Dim MyFg As Boolean, FlipD As Boolean = Nothing
        Dim Extr1, Extr2, UserExtra As Double
        Dim Stps As Integer = 3

        If MyG.ReverseY Then
            Dim MyData(,) As Double

            If Show_MinMax Then
                N1 = 0
                M1 = 0
                For k = 0 To MyWW.M.GetUpperBound(0)
                    If MyWW.DoNotUseBaseWall(k, MyN) Then GoTo Skip
                    If MyWW.StressCheckM(k, MyN) > Jmax Then
                        N1 = k
                    End If
                    If MyWW.StressCheckM(k, MyN) < Jmin Then
                        M1 = k
                    End If
Skip:
                Next
            End If

            MyLab = " "
            ReDim MyData(MyWW.StressCheckM.GetUpperBound(0), 0)

            For k = 0 To MyWW.M.GetUpperBound(0)
                If MyWW.DoNotUseBaseWall(k, MyN) Then GoTo skip2
                MyData(k, 0) = MyWW.StressCheckM(k, MyN)

skip2:
            Next

            Draw_NewSinglePointGraph(g, 0, MyData, MyWW.EL, 1, MyG, DrawResultsSettings(31), SCLDraw, MyWW.X, Xo, Yo, Show_MinMax, MyLab, DrawResultsSettings(28).CustomType, DrawResultsSettings(8).MyFillBrush, False, MyGS, Stps, MyFont)

        End If
        MyPen.Dispose() : MyBrush.Dispose() : MyBrush1.Dispose() : MyBrushT.Dispose()
    End Sub

    ''' <summary>
    ''' Draws an excavation outline as a dashed polyline through paired MyXP/MyYP points and places
    ''' a surface mark on every point. The two arrays are indexed together, so MyYP needs at least
    ''' as many entries as MyXP. Any exception is swallowed, which can leave a partly drawn outline,
    ''' but the disposals after the Try still run.
    ''' </summary>
    Sub DrawExcavate(ByRef g As Graphics, ByRef MyXP() As Double, ByRef MyYP() As Double, MyStage As Integer, Xo As Integer, Yo As Integer, ByRef MyG As MODgraphs.GraphSetting, MyI As ProjectInformation, ByRef DS As DesignSection, ByRef MyPenColor As Color)
        Dim k As Integer
        Dim N As Integer

        Dim MyPen As New Pen(MyPenColor)
        MyPen.Width = 1
        MyPen.DashStyle = Drawing2D.DashStyle.Dash
        Dim MyFont As New Font("Arial", 8, FontStyle.Regular)
        Dim MyBrush As New SolidBrush(Color.Black)
        Dim MyBrush1 As New SolidBrush(Color.Black)

        Dim MySclX As Double = MyG.ScaleX
        Dim MySclY As Double = MyG.ScaleY
        Dim iX1, iX2, iY1, iY2 As Integer

        Try
            N = MyXP.GetUpperBound(0)
            If MyG.ReverseY Then
                ' At least two points are needed for a segment; a single point still gets its mark
                ' in the next block.
                If N >= 1 Then

                    ' The first point primes the previous-point pair, and each pass draws from the
                    ' previous point to the current one and then shifts. For example, three points
                    ' give two segments: 0 to 1, then 1 to 2.
                    iY2 = Yo + (MyG.Ymax - MyYP(0)) * MySclY
                    iX2 = Xo + (MyXP(0) - MyG.Xmin) * MySclX
                    For k = 1 To N
                        iY1 = Yo + (MyG.Ymax - MyYP(k)) * MySclY
                        iX1 = Xo + (MyXP(k) - MyG.Xmin) * MySclX
                        g.DrawLine(MyPen, iX2, iY2, iX1, iY1)
                        iX2 = iX1
                        iY2 = iY1
                    Next
                Else


                End If
                If N >= 0 Then
                    For k = 0 To N
                        iY2 = Yo + (MyG.Ymax - MyYP(k)) * MySclY
                        iX2 = Xo + (MyXP(k) - MyG.Xmin) * MySclX
                        ' Every mark uses the first surface setting of the design section,
                        ' whatever the stage.
                        DrawMark(g, iX2, iY2, DS.SurfaceSettings(0))
                    Next
                End If
            End If

        Catch ex As Exception

        End Try
        MyPen.Dispose() : MyFont.Dispose() : MyBrush.Dispose() : MyBrush1.Dispose()

    End Sub


    ''' <summary>
    ''' OffY is the model X of the dimension column. By default it is the last right-surface point.
    ''' When the first right-surface point is higher than the last left-surface point, it moves to
    ''' the first left-surface point plus a fixed pixel gap converted to model units. For example,
    ''' with ScaleX of 10 pixels per unit, 50 pixels becomes 5 units.
    ''' </summary>
    Sub Draw_StageDimensions(ByRef g As Graphics, ByRef MyN As Integer, ByRef MyF As Font, ByRef MyG As MODgraphs.GraphSetting, ByRef MyW As Wall, ByRef ST As Stage, ByRef SP() As Support, ByRef Xo As Integer, ByRef Zo As Integer, ByRef MyI As ProjectInformation, ByRef DS As DesignSection, ByRef MyFont As Font)
        Dim MyBrush As New SolidBrush(Color.Black)
        Dim iX2, iX1, iY2, iY1, iX3, iY3 As Integer
        Dim MySz As Single
        Dim MyStr As String
        Dim N, k, M As Integer
        Dim Zd() As Double
        Dim OffX As Integer = -1
        Dim OffY As Double = ST.SurfaceR(ST.SurfaceR.GetUpperBound(0)).X
        If ST.SurfaceR(0).Y > ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).Y Then
            OffX = 1
            OffY = ST.SurfaceL(0).X

            If ShowBoringOnSide Then
                OffY += 70 / MyG.ScaleX
            Else
                OffY += 50 / MyG.ScaleX
            End If
        End If

        ' With a right wall, the column is pulled 60% of the way from the right surface start
        ' toward the wall. For example, OffY 20, SurfaceR(0).X 10 and wall X 8 give (20 - 10) *
        ' 0.6 + 8 = 14.
        If DS.UseRightWall Then OffY = (OffY - ST.SurfaceR(0).X) * 0.6 + MyW.X

        Dim MyOFFSET As Double = MyW.Top
        ' The exposed height runs from the wall top down to the lower of the two surfaces next to
        ' the wall. For example, top 0 with surfaces at -4 and -6 gives 0 - (-6) = 6. A negative
        ' result means the wall top is below that surface, so every dimension except the right
        ' wall length is skipped.
        MyOFFSET = MyW.Top - Min(ST.SurfaceL(ST.SurfaceL.GetUpperBound(0)).Y, ST.SurfaceR(0).Y)
        If MyOFFSET < 0 Then GoTo NNext
        ' MyW.X + (-MyW.X + OffY) reduces to OffY, so both wall dimensions sit in the column
        ' chosen above.
        iX1 = Xo + (MyW.X + (-MyW.X + OffY) - MyI.Left) * MyG.ScaleX
        iY2 = Zo + (MyI.Top - MyW.Top) * MyG.ScaleY
        iY1 = Zo + (MyI.Top - (MyW.Top - MyOFFSET)) * MyG.ScaleY

        MyStr = Math.Round(MyOFFSET, 2) & " " & MyI.UnitL

        ' A zero exposed height draws no dimension.
        If MyOFFSET > 0 Then DrawDimension(g, iX1, iY1, iX1, iY2, 10, 0, MyStr, Color.Red, MyFont)

        ' The embedded length runs from the excavation level to the wall tip at Top - L. For
        ' example, L 15 with an exposed height of 6 gives 9.
        iX1 = Xo + (MyW.X + (-MyW.X + OffY) - MyI.Left) * MyG.ScaleX
        iY1 = Zo + (MyI.Top - (MyW.Top - MyW.L)) * MyG.ScaleY
        iY2 = Zo + (MyI.Top - (MyW.Top - MyOFFSET)) * MyG.ScaleY

        MyStr = Math.Round(MyW.L - MyOFFSET, 2) & " " & MyI.UnitL

        If Not iY1 = iY2 Then DrawDimension(g, iX1, iY1, iX1, iY2, 10, 0, MyStr, Color.Red, MyFont)

        ' The width of the embedded-length label plus 20 pixels shifts the support spacing column
        ' left of the wall dimensions so the labels do not overlap.
        MySz = g.MeasureString(MyStr, MyFont, 100).ToSize.Width + 20
        ' Zd starts with the wall top, then gains each support active in stage MyN whose WallIndex
        ' or WallIndexEnd is 0 and whose Z lies inclusively between the top and the excavation
        ' level. N counts those supports.
        ReDim Preserve Zd(0)
        Zd(0) = MyW.Top
        For k = 0 To SP.GetUpperBound(0)
            If SP(k).WallIndex = 0 Or SP(k).WallIndexEnd = 0 Then
                If SP(k).IsActive(MyN) Then
                    If SP(k).Z <= MyW.Top And SP(k).Z >= MyW.Top - MyOFFSET Then
                        N += 1
                        ReDim Preserve Zd(N)
                        Zd(N) = SP(k).Z
                    End If
                End If
            End If
        Next

        ' The exchange sort orders the levels from highest to lowest, and then the excavation
        ' level is appended last. For example, top 0, supports at -4 and -2, and excavation at -6
        ' become 0, -2, -4, -6, which gives three dimensions of 2 each. Pairs with equal levels,
        ' such as a support at the top, are skipped by the strict comparison.
        If N > 0 Then
            For k = 0 To N - 1
                For M = k + 1 To N
                    If Zd(k) < Zd(M) Then
                        SwapValues(Zd(k), Zd(M))
                    End If
                Next
            Next
            N += 1
            ReDim Preserve Zd(N)
            Zd(N) = MyW.Top - MyOFFSET
            iX1 = Xo + (OffY - MyI.Left) * MyG.ScaleX - MySz
            For k = 0 To N - 1
                If Zd(k) > Zd(k + 1) Then
                    iY2 = Zo + (MyI.Top - Zd(k)) * MyG.ScaleY
                    iY1 = Zo + (MyI.Top - Zd(k + 1)) * MyG.ScaleY
                    MyStr = Math.Round(Zd(k) - Zd(k + 1), 2) & " " & MyI.UnitL
                    DrawDimension(g, iX1, iY1, iX1, iY2, 10, 0, MyStr, Color.Red, MyFont)
                End If
            Next
            ' Angle dimensions are drawn only when at least one support was found above. Within
            ' this loop, supports are filtered by activity and type, not by wall index or
            ' elevation.
            For k = 0 To SP.GetUpperBound(0)
                If SP(k).IsActive(MyN) Then
                    If (SP(k).Type = SUPPORT_TYPE.HYBRID_ELEMENT_TYPE) Then
                        ' Horizontal hybrid supports (0 or 180 degrees) get no angle. The inclined
                        ' ray ends at 60 pixels along the support direction, with its vertical
                        ' part scaled by ScaleY / ScaleX; for 30 degrees and equal scales that is
                        ' about 52 pixels left and 30 pixels down. Below 90 degrees the horizontal
                        ' reference ray points left and the label is the angle itself.
                        If Not SP(k).Angle = 180 And Not SP(k).Angle = 0 Then
                            If SP(k).Angle < 90 Then
                                iX1 = Xo + (SP(k).X - MyI.Left) * MyG.ScaleX
                                iY2 = Zo + (MyI.Top - SP(k).Z) * MyG.ScaleY
                                iX2 = iX1 - 60 * Cos(SP(k).Angle * PI / 180)
                                iX3 = iX1 - 60
                                iY1 = iY2
                                iY3 = iY2 + 60 * Sin(SP(k).Angle * PI / 180) * MyG.ScaleY / MyG.ScaleX
                                MyStr = Math.Round(SP(k).Angle, 2) & " deg"
                                DrawDimensionAngle(g, iX1, iY2, iX3, iY1, iX2, iY3, 1, 10, 40, MyStr, Color.Red)
                            Else
                                ' From 90 degrees upward the reference ray points right, the label
                                ' is 180 minus the angle, and the reference and inclined points
                                ' are passed in swapped order.
                                iX1 = Xo + (SP(k).X - MyI.Left) * MyG.ScaleX
                                iY2 = Zo + (MyI.Top - SP(k).Z) * MyG.ScaleY
                                iX2 = iX1 - 60 * Cos(SP(k).Angle * PI / 180)
                                iX3 = iX1 + 60
                                iY1 = iY2
                                iY3 = iY2 + 60 * Sin(SP(k).Angle * PI / 180) * MyG.ScaleY / MyG.ScaleX
                                MyStr = Math.Round(180 - SP(k).Angle, 2) & " deg"
                                DrawDimensionAngle(g, iX1, iY2, iX2, iY3, iX3, iY1, 1, 10, 40, MyStr, Color.Red)
                            End If
                        End If
                    ElseIf (SP(k).Type = SUPPORT_TYPE.WELL_ELEMENT_TYPE) Then
                        ' Well supports use the same ray geometry without the 0/180 exclusion. The
                        ' reference direction is chosen only after the label, and the argument
                        ' order stays the same for both directions.
                        iX1 = Xo + (SP(k).X - MyI.Left) * MyG.ScaleX
                        iY2 = Zo + (MyI.Top - SP(k).Z) * MyG.ScaleY
                        iX2 = iX1 - 60 * Cos(SP(k).Angle * PI / 180)
                        iX3 = iX1 + 60
                        iY1 = iY2
                        iY3 = iY2 + 60 * Sin(SP(k).Angle * PI / 180) * MyG.ScaleY / MyG.ScaleX
                        If SP(k).Angle < 90 Then
                            MyStr = Math.Round(SP(k).Angle, 2) & " deg"
                            iX3 = iX1 - 60
                        Else
                            MyStr = Math.Round(180 - SP(k).Angle, 2) & " deg"
                        End If
                        DrawDimensionAngle(g, iX1, iY2, iX3, iY1, iX2, iY3, 1, 10, 40, MyStr, Color.Red)
                    End If
                End If
            Next
        End If
' Reached either after the wall and support dimensions or directly when the exposed height is
' negative, so the right wall length is dimensioned in both cases.
NNext:
        If DS.UseRightWall Then
            k = DS.StagesR(MyN).SurfaceR.GetUpperBound(0)
            OffX = 1
            ' Here OffY is reused as a pixel X rather than a model X: the last right-surface point
            ' of the stage is mapped with MyG.Xmin, then shifted 70 pixels left.
            OffY = Xo + (DS.StagesR(MyN).SurfaceR(k).X - MyG.Xmin) * MyG.ScaleX
            OffY -= 70

            ' The dimension spans the full length of wall 1 from top to tip, and it is skipped
            ' when both ends land on the same pixel row.
            iY1 = Zo + (MyI.Top - (DS.MyWall(1).Top - DS.MyWall(1).L)) * MyG.ScaleY
            iY2 = Zo + (MyI.Top - DS.MyWall(1).Top) * MyG.ScaleY

            MyStr = Round(DS.MyWall(1).L, 2) & " " & MyI.UnitL
            If Not iY1 = iY2 Then DrawDimension(g, OffY, iY1, OffY, iY2, 10, 0, MyStr, Color.Red, MyFont)

        End If

    End Sub


End Module
