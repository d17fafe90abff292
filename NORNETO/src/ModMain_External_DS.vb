' Draws stage-result graphics for a design section: "El." elevation labels beside the ends of the
' wall surfaces, and the result diagrams for one wall plotted against elevation, either on a
' Graphics surface or on a printed page. The two diagram routines follow the same steps. They set
' up limits and series styles from the wall and the graph selection, then draw the axes. For each
' selected graph code they copy the wall's node results for stage MyN into x/y arrays and pass
' them to the series drawer, and they draw the legend last. Left-side values are negated so they
' plot on the opposite side of the axis from right-side values. All three routines swallow
' exceptions, so an out-of-range index stops the drawing part-way without an error.
Imports NORNETO.MODgraphs
Imports NORNETO.MODprojectInfo
Imports NORNETO.MODsettings
Imports NORNETO.MOD_DesignSections

Partial Module ModMain

    ''' <summary>
    ''' Puts one elevation label at each relevant surface end for stage MyN, around the main wall
    ''' and, when a right wall is used, around the right-wall stage too. Screen position is x = Xo +
    ''' (X − Xmin)·ScaleX and y = Yo + (Ymax − Y)·ScaleY, so higher elevations appear higher on
    ''' screen, and each label is raised 15 px above its point.
    ''' </summary>
    Public Sub Draw_SurfaceEL_nextToWalls(ByRef g As Graphics, ByRef MyN As Integer, ByRef DS As DesignSection, ByRef MyG As GraphSetting, ByRef MyI As ProjectInformation, ByRef Xo As Integer, ByRef Yo As Integer)
        'draw surface EL text next to walls:
        Dim f As New Font("Arial", 7)
        Dim w As Integer
        Dim b1 As SolidBrush = New SolidBrush(Color.Black)
        Dim TXT As String
        Dim xxp, yyp As Integer
        Dim Lj As Double
        Dim Rj As Double
        Dim nrep As Integer
        Dim supL As Boolean
        Dim supR As Boolean
        Try
            ' The Boolean results, and the Lj/Rj values read after these calls, decide for each
            ' side whether the label stays at the wall end of the surface or moves to the other
            ' end.
            supL = SingleStageSurfaceAlpha(Lj, DS.Stages(MyN), True)
            supR = SingleStageSurfaceAlpha(Rj, DS.Stages(MyN), False)

            'LEFT:
            nrep = DS.Stages(MyN).SurfaceL.GetUpperBound(0)
            ' The left label uses the last point of SurfaceL. An empty array has an upper bound of
            ' −1, so this indexing throws into the silent Catch and no labels are drawn.
            TXT = "El. " & Math.Round(DS.Stages(MyN).SurfaceL(nrep).Y, 3) & " " & MyI.UnitL
            yyp = Yo + (MyG.Ymax - DS.Stages(MyN).SurfaceL(nrep).Y) * MyG.ScaleY - 15
            ' Right-aligned so the text ends 5 px left of the last left-surface point. For
            ' example, Xo=50, Xmin=−10, X=0, ScaleX=4 and text width 40 give xxp = 50 + 40 − 5 −
            ' 40 = 45.
            If supL = False Or Not Lj = 0 Then
                w = g.MeasureString(TXT, f).ToSize.Width
                xxp = Xo + (DS.Stages(MyN).SurfaceL(nrep).X - MyG.Xmin) * MyG.ScaleX - 5 - w
            Else
                ' Otherwise the label starts 15 px to the right of the first left-surface point.
                xxp = Xo + (DS.Stages(MyN).SurfaceL(0).X - MyG.Xmin) * MyG.ScaleX + 15
            End If
            g.DrawString(TXT, f, b1, xxp, yyp)
            'RIGHT:
            nrep = 0
            yyp = Yo + (MyG.Ymax - DS.Stages(MyN).SurfaceR(nrep).Y) * MyG.ScaleY - 15
            TXT = "El. " & Math.Round(DS.Stages(MyN).SurfaceR(nrep).Y, 3) & " " & MyI.UnitL
            If supR = False Then
                ' Starts 5 px to the right of the first right-surface point.
                xxp = Xo + (DS.Stages(MyN).SurfaceR(nrep).X - MyG.Xmin) * MyG.ScaleX + 5
            Else
                If Not Rj = 0 Then
                    xxp = Xo + (DS.Stages(MyN).SurfaceR(nrep).X - MyG.Xmin) * MyG.ScaleX + 5
                Else
                    ' Only the x position switches to the last right-surface point from here on.
                    nrep = DS.Stages(MyN).SurfaceR.GetUpperBound(0)
                    w = g.MeasureString(TXT, f).ToSize.Width
                    ' With no right wall, the text ends 5 px left of the last point. With a right
                    ' wall, X − 0.5·(X − X0) is the midpoint of the first and last right-surface X
                    ' values (first 10, last 30 gives 20), and the text ends 10 px left of it.
                    If DS.UseRightWall = False Then
                        xxp = Xo + (DS.Stages(MyN).SurfaceR(nrep).X - MyG.Xmin) * MyG.ScaleX - 5 - w
                    Else
                        xxp = Xo + (DS.Stages(MyN).SurfaceR(nrep).X - 0.5 * (DS.Stages(MyN).SurfaceR(nrep).X - DS.Stages(MyN).SurfaceR(0).X) - MyG.Xmin) * MyG.ScaleX - 10 - w
                    End If
                End If
            End If
            g.DrawString(TXT, f, b1, xxp, yyp)


            ' This block indexes StagesR(MyN), so StagesR needs at least MyN+1 entries whenever
            ' UseRightWall is True.
            If DS.UseRightWall = True Then
                'LEFT:
                If Not supR = True And Not Rj = 0 Then 'only draw if not conincident with right surf
                    nrep = DS.StagesR(MyN).SurfaceL.GetUpperBound(0)
                    yyp = Yo + (MyG.Ymax - DS.StagesR(MyN).SurfaceL(nrep).Y) * MyG.ScaleY - 15
                    TXT = "El. " & Math.Round(DS.StagesR(MyN).SurfaceL(nrep).Y, 3) & " " & MyI.UnitL
                    w = g.MeasureString(TXT, f).ToSize.Width
                    ' The measured width is not subtracted here, so the text starts 5 px left of
                    ' the right-wall stage's last left-surface point.
                    xxp = Xo + (DS.StagesR(MyN).SurfaceL(nrep).X - MyG.Xmin) * MyG.ScaleX - 5
                    g.DrawString(TXT, f, b1, xxp, yyp)
                End If

                'RIGHT:
                supR = SingleStageSurfaceAlpha(Rj, DS.StagesR(MyN), False)
                nrep = 0
                yyp = Yo + (MyG.Ymax - DS.StagesR(MyN).SurfaceR(nrep).Y) * MyG.ScaleY - 15
                TXT = "El. " & Math.Round(DS.StagesR(MyN).SurfaceR(nrep).Y, 3) & " " & MyI.UnitL
                ' The same rule as the main left side, mirrored: either 5 px right of the first
                ' point, or right-aligned 10 px left of the last point.
                If supR = False Or Not Rj = 0 Then
                    xxp = Xo + (DS.StagesR(MyN).SurfaceR(nrep).X - MyG.Xmin) * MyG.ScaleX + 5
                Else
                    nrep = DS.StagesR(MyN).SurfaceR.GetUpperBound(0)
                    w = g.MeasureString(TXT, f).ToSize.Width
                    xxp = Xo + (DS.StagesR(MyN).SurfaceR(nrep).X - MyG.Xmin) * MyG.ScaleX - 10 - w
                End If
                g.DrawString(TXT, f, b1, xxp, yyp)
            End If

        Catch ex As Exception
        End Try
        f.Dispose()
        b1.Dispose()
    End Sub

    ''' <summary>
    ''' A Function with no return value. It draws the diagrams selected in GRI for wall MyW at stage
    ''' MyN inside the area starting at (MyXo, MyYo), MyWidth by MyHeight. Xsp, Ysp and the fonts
    ''' are passed on to the scale, axis, series and legend helpers.
    ''' </summary>
    Public Function Draw_ResultGraph(ByRef g As Graphics, ByRef MyW As Wall, ByVal MyN As Integer, ByRef GRI As MOD_Reports.Graph_I, ByVal MyXo As Integer, ByVal MyYo As Integer, ByVal MyWidth As Integer, ByVal MyHeight As Integer, ByRef Xsp As Integer, ByRef Ysp As Integer, ByRef DS As DesignSection, ByRef MyFontTitle As Font, ByRef MyFont As Font)
        Dim i As Integer
        ' MyXo is ByVal, so the 50 px shift applies only inside this call.
        MyXo += 50
        Dim v1(MyW.Nd) As Double
        Dim v2(MyW.Nd) As Double
        Dim mf As GraphSetting
        Dim j, lastj As Integer
        Dim xa(MyW.Nd * 2 + 2) As Double
        Dim ya(MyW.Nd * 2 + 2) As Double
        ' lastj first sizes mygs to one series setting per IncludedGR entry. It is reused
        ' afterwards as the node index inside the loops.
        lastj = GRI.IncludedGR.GetUpperBound(0)
        Try
            Dim mygs(lastj) As DataSeriesSettings
            ' i is still 0 at this call.
            SetGraphDataSettings(i, mygs, MyN, GRI, DS)
            ' Fills mf first. The lines below then override axis direction, pens, legend position,
            ' tick and autoscale flags.
            SetGraphLIMS(MyW, MyN, GRI, mf, DS.MyInfo)
            mf.ReverseX = False
            mf.ReverseY = True

            mf.XaxisPen = New Pen(Color.Black)
            mf.YaxisPen = New Pen(Color.Black)
            mf.XaxisPen.Width = 1
            mf.YaxisPen.Width = 1
            mf.LegendLocate = 0
            mf.UseAutoScale = True
            mf.UseAutoScaleX = True
            mf.UseAutoScaleY = True
            mf.UseMinorTickX = True
            mf.UseMajorTickY = True
            ' Scales are set before DrawGraphAxes, which receives the same mf.
            SetDrawingScales(mf, MyWidth, MyHeight, Xsp, Ysp)
            'update Xtitle to show which wall below XaxisTitle 
            mf.Xtitle = mf.Xtitle & " for wall: " & MyW.Name
            DrawGraphAxes(g, MyXo, MyYo, mf, MyFontTitle, MyFont)

            ' Each IncludedGR entry is a graph code. Codes other than 0–7 draw nothing but still
            ' own a slot in mygs for the legend.
            For i = 0 To GRI.IncludedGR.GetUpperBound(0)
                Select Case GRI.IncludedGR(i)
                    Case 0

                        ' For each element, lastj = j/2 gives two points at the same elevation
                        ' EL(lastj): the I-end and J-end values. j is always even, so the floating
                        ' division is exact. For example, Nd=3 gives j=0,2,4,6, nodes 0..3 and
                        ' array indices 0..7.
                        For j = 0 To 2 * MyW.Nd Step 2
                            lastj = j / 2
                            ' The left value is negated. Code 0 adds WpresL to the SpLI/SpLJ
                            ' result, while code 1 below plots the R values alone.
                            xa(j) = -Math.Round(MyW.SpLI(lastj).R(MyN) + MyW.WpresL(lastj, MyN), 3)
                            ya(j) = MyW.EL(lastj)

                            xa(j + 1) = -Math.Round(MyW.SpLJ(lastj).R(MyN) + MyW.WpresL(lastj, MyN), 3)
                            ya(j + 1) = MyW.EL(lastj)
                        Next j

                        ' The same mygs(i) style is used for the left and right halves, so both
                        ' are drawn alike.
                        DrawDataSeries(g, MyXo, MyYo, mygs(i), mf, xa, ya, 2 * MyW.Nd, MyFont)
                        ' When Show_MinMax is True, the same arrays and point count are also
                        ' passed to DrawDataSeries_ChangeVals.
                        If Show_MinMax = True Then DrawDataSeries_ChangeVals(g, MyXo, MyYo, mygs(i), mf, xa, ya, 2 * MyW.Nd, 3, MyFont)

                        For j = 0 To 2 * MyW.Nd Step 2
                            lastj = j / 2
                            ' The right side is plotted positive, with WpresR added.
                            xa(j) = Math.Round(MyW.SpRI(lastj).R(MyN) + MyW.WpresR(lastj, MyN), 3)
                            ya(j) = MyW.EL(lastj)

                            xa(j + 1) = Math.Round(MyW.SpRJ(lastj).R(MyN) + MyW.WpresR(lastj, MyN), 3)
                            ya(j + 1) = MyW.EL(lastj)
                        Next j

                        DrawDataSeries(g, MyXo, MyYo, mygs(i), mf, xa, ya, 2 * MyW.Nd, MyFont)
                        If Show_MinMax = True Then DrawDataSeries_ChangeVals(g, MyXo, MyYo, mygs(i), mf, xa, ya, 2 * MyW.Nd, 3, MyFont)

                    ' Code 1 uses the same I/J pair layout as code 0 but without the WpresL/WpresR
                    ' term.
                    Case 1
                        For j = 0 To 2 * MyW.Nd Step 2
                            lastj = j / 2
                            xa(j) = -Math.Round(MyW.SpLI(lastj).R(MyN), 3)
                            ya(j) = MyW.EL(lastj)

                            xa(j + 1) = -Math.Round(MyW.SpLJ(lastj).R(MyN), 3)
                            ya(j + 1) = MyW.EL(lastj)
                        Next j

                        DrawDataSeries(g, MyXo, MyYo, mygs(i), mf, xa, ya, 2 * MyW.Nd, MyFont)
                        If Show_MinMax = True Then DrawDataSeries_ChangeVals(g, MyXo, MyYo, mygs(i), mf, xa, ya, 2 * MyW.Nd, 3, MyFont)

                        For j = 0 To 2 * MyW.Nd Step 2
                            lastj = j / 2
                            xa(j) = Math.Round(MyW.SpRI(lastj).R(MyN), 3)
                            ya(j) = MyW.EL(lastj)

                            xa(j + 1) = Math.Round(MyW.SpRJ(lastj).R(MyN), 3)
                            ya(j + 1) = MyW.EL(lastj)
                        Next j

                        DrawDataSeries(g, MyXo, MyYo, mygs(i), mf, xa, ya, 2 * MyW.Nd, MyFont)
                        If Show_MinMax = True Then DrawDataSeries_ChangeVals(g, MyXo, MyYo, mygs(i), mf, xa, ya, 2 * MyW.Nd, 3, MyFont)

                    ' Code 2 draws a single negated series from QpresI/QpresJ; it has no
                    ' right-hand counterpart.
                    Case 2
                        For j = 0 To 2 * MyW.Nd Step 2
                            lastj = j / 2
                            xa(j) = -Math.Round(MyW.QpresI(lastj, MyN), 3)
                            ya(j) = MyW.EL(lastj)

                            xa(j + 1) = -Math.Round(MyW.QpresJ(lastj, MyN), 3)
                            ya(j + 1) = MyW.EL(lastj)
                        Next j

                        DrawDataSeries(g, MyXo, MyYo, mygs(i), mf, xa, ya, 2 * MyW.Nd, MyFont)
                        If Show_MinMax = True Then DrawDataSeries_ChangeVals(g, MyXo, MyYo, mygs(i), mf, xa, ya, 2 * MyW.Nd, 3, MyFont)

                    Case 3
                        ' Code 3 has one point per node, so it uses the shorter v1/v2 arrays with
                        ' a count of Nd. The left side is negated and the right side is positive.
                        For j = 0 To MyW.Nd
                            lastj = j
                            v1(j) = -Math.Round(MyW.WpresL(lastj, MyN), 3)
                            v2(j) = MyW.EL(lastj)
                        Next j
                        DrawDataSeries(g, MyXo, MyYo, mygs(i), mf, v1, v2, MyW.Nd, MyFont)
                        If Show_MinMax = True Then DrawDataSeries_ChangeVals(g, MyXo, MyYo, mygs(i), mf, v1, v2, MyW.Nd, 3, MyFont)

                        For j = 0 To MyW.Nd
                            lastj = j
                            v1(j) = Math.Round(MyW.WpresR(lastj, MyN), 3)
                            v2(j) = MyW.EL(lastj)
                        Next j
                        DrawDataSeries(g, MyXo, MyYo, mygs(i), mf, v1, v2, MyW.Nd, MyFont)
                        If Show_MinMax = True Then DrawDataSeries_ChangeVals(g, MyXo, MyYo, mygs(i), mf, v1, v2, MyW.Nd, 3, MyFont)
                    Case 4 'moment diagram
                        For j = 0 To MyW.Nd
                            lastj = j
                            ' Divided by S and rounded to 2 places. If S is 0, Double division
                            ' gives Infinity or NaN rather than an exception, and Math.Round
                            ' passes that value through.
                            v1(j) = -Math.Round(MyW.M(lastj, MyN) / MyW.S, 2)
                            v2(j) = MyW.EL(lastj)
                        Next j
                        DrawDataSeries(g, MyXo, MyYo, mygs(i), mf, v1, v2, MyW.Nd, MyFont)
                        If Show_MinMax = True Then DrawDataSeries_ChangeVals(g, MyXo, MyYo, mygs(i), mf, v1, v2, MyW.Nd, 1, MyFont)

                    Case 5 'Shear force, V diagram
                        ' The loop stops at j = 2·Nd−2, covering elements 0..Nd−1 (indices
                        ' 0..2·Nd−1). Index 2·Nd is then filled from node Nd using VJ only. For
                        ' example, Nd=3 fills indices 0..5 from nodes 0..2, then index 6 from node
                        ' 3. Shear values are not negated.
                        For j = 0 To 2 * MyW.Nd - 2 Step 2
                            lastj = j / 2
                            xa(j) = Math.Round(MyW.VI(lastj, MyN) / MyW.S, 3)
                            ya(j) = MyW.EL(lastj)

                            xa(j + 1) = Math.Round(MyW.VJ(lastj, MyN) / MyW.S, 3)
                            ya(j + 1) = MyW.EL(lastj)
                        Next j
                        ya(2 * MyW.Nd) = MyW.EL(MyW.Nd)
                        xa(2 * MyW.Nd) = Math.Round(MyW.VJ(MyW.Nd, MyN) / MyW.S, 3)
                        DrawDataSeries(g, MyXo, MyYo, mygs(i), mf, xa, ya, 2 * MyW.Nd, MyFont)
                        If Show_MinMax = True Then DrawDataSeries_ChangeVals(g, MyXo, MyYo, mygs(i), mf, xa, ya, 2 * MyW.Nd, 1, MyFont)

                    Case 6
                        ' Code 6 plots dx per node, rounded to 2 places, without negation.
                        For j = 0 To MyW.Nd
                            lastj = j
                            v1(j) = Math.Round(MyW.dx(lastj, MyN), 2)
                            v2(j) = MyW.EL(lastj)
                        Next j
                        DrawDataSeries(g, MyXo, MyYo, mygs(i), mf, v1, v2, MyW.Nd, MyFont)
                        If Show_MinMax = True Then DrawDataSeries_ChangeVals(g, MyXo, MyYo, mygs(i), mf, v1, v2, MyW.Nd, 2, MyFont)
                    Case 7
                        ' Code 7 builds I/J pairs from EQI/EQJ, negated, as a single series.
                        For j = 0 To 2 * MyW.Nd Step 2
                            lastj = j / 2
                            xa(j) = -Math.Round(MyW.EQI(lastj, MyN), 3)
                            ya(j) = MyW.EL(lastj)

                            xa(j + 1) = -Math.Round(MyW.EQJ(lastj, MyN), 3)
                            ya(j + 1) = MyW.EL(lastj)
                        Next j

                        DrawDataSeries(g, MyXo, MyYo, mygs(i), mf, xa, ya, 2 * MyW.Nd, MyFont)
                        If Show_MinMax = True Then DrawDataSeries_ChangeVals(g, MyXo, MyYo, mygs(i), mf, xa, ya, 2 * MyW.Nd, 3, MyFont)

                End Select
            Next
            ' The legend is drawn last, with width MyWidth − Xsp. Its own Try means a legend
            ' failure is swallowed here.
            Try
                DrawLegend(g, MyXo, MyYo, mf, mygs, MyWidth - Xsp, MyHeight)
            Catch ex As Exception
            End Try


        Catch ex As Exception
        End Try

    End Function

    'The same function but PRINTING
    Public Function Draw_ResultGraphP(ByRef target As System.Drawing.Printing.PrintPageEventArgs, ByRef MyW As Wall, ByVal MyN As Integer, ByRef GRI As MOD_Reports.Graph_I, ByVal MyXo As Integer, ByVal MyYo As Integer, ByVal MyWidth As Integer, ByVal MyHeight As Integer, ByRef DS As DesignSection)
        ' Printing counterpart of Draw_ResultGraph, with the same graph codes and array layouts.
        ' Output goes to the print page through PrintGraphAxes, PrintDataSeries and PrintLegend,
        ' which take the area and target on every call; no SetDrawingScales step is made.
        Dim i As Integer
        MyXo += 50
        Dim v1(MyW.Nd) As Double
        Dim v2(MyW.Nd) As Double
        Dim mf As GraphSetting
        Dim j, lastj As Integer
        Dim xa(MyW.Nd * 2 + 2) As Double
        Dim ya(MyW.Nd * 2 + 2) As Double
        lastj = GRI.IncludedGR.GetUpperBound(0)
        Try
            Dim mygs(lastj) As DataSeriesSettings
            SetGraphDataSettings(i, mygs, MyN, GRI, DS)
            SetGraphLIMS(MyW, MyN, GRI, mf, DS.MyInfo)
            mf.ReverseX = False
            mf.ReverseY = True

            ' The wall name is appended before the axes are printed, using " Wall: " rather than
            ' the screen wording.
            mf.Xtitle += " Wall: " & MyW.Name


            mf.XaxisPen = New Pen(Color.Black)
            mf.YaxisPen = New Pen(Color.Black)
            mf.XaxisPen.Width = 1
            mf.YaxisPen.Width = 1
            mf.LegendLocate = 0
            mf.UseAutoScale = True
            mf.UseAutoScaleY = True
            mf.UseAutoScaleX = True
            mf.UseMinorTickX = True
            mf.UseMajorTickY = True
            ' The axes are printed before any series, using width and height passed directly.
            PrintGraphAxes(True, MyXo, MyYo, MyWidth, MyHeight, mf, target)

            For i = 0 To GRI.IncludedGR.GetUpperBound(0)
                Select Case GRI.IncludedGR(i)
                    Case 0

                        ' Same I/J pairs as the screen code 0: negated left values with WpresL
                        ' added, at each node's elevation.
                        For j = 0 To 2 * MyW.Nd Step 2
                            lastj = j / 2
                            xa(j) = -Math.Round(MyW.SpLI(lastj).R(MyN) + MyW.WpresL(lastj, MyN), 3)
                            ya(j) = MyW.EL(lastj)

                            xa(j + 1) = -Math.Round(MyW.SpLJ(lastj).R(MyN) + MyW.WpresL(lastj, MyN), 3)
                            ya(j + 1) = MyW.EL(lastj)
                        Next j

                        PrintDataSeries(True, MyXo, MyYo, MyWidth, MyHeight, mygs(i), mf, xa, ya, 2 * MyW.Nd, target)
                        ' Min/max labels use the printing variant, which also takes the page
                        ' target, area size and the same digit argument as on screen.
                        If Show_MinMax = True Then DrawDataSeries_ChangeValsP(target, MyXo, MyYo, mygs(i), mf, xa, ya, 2 * MyW.Nd, 3, True, MyWidth, MyHeight)

                        For j = 0 To 2 * MyW.Nd Step 2
                            lastj = j / 2
                            xa(j) = Math.Round(MyW.SpRI(lastj).R(MyN) + MyW.WpresR(lastj, MyN), 3)
                            ya(j) = MyW.EL(lastj)

                            xa(j + 1) = Math.Round(MyW.SpRJ(lastj).R(MyN) + MyW.WpresR(lastj, MyN), 3)
                            ya(j + 1) = MyW.EL(lastj)
                        Next j

                        PrintDataSeries(True, MyXo, MyYo, MyWidth, MyHeight, mygs(i), mf, xa, ya, 2 * MyW.Nd, target)
                        If Show_MinMax = True Then DrawDataSeries_ChangeValsP(target, MyXo, MyYo, mygs(i), mf, xa, ya, 2 * MyW.Nd, 3, True, MyWidth, MyHeight)

                    Case 1
                        For j = 0 To 2 * MyW.Nd Step 2
                            lastj = j / 2
                            xa(j) = -Math.Round(MyW.SpLI(lastj).R(MyN), 3)
                            ya(j) = MyW.EL(lastj)

                            xa(j + 1) = -Math.Round(MyW.SpLJ(lastj).R(MyN), 3)
                            ya(j + 1) = MyW.EL(lastj)
                        Next j

                        PrintDataSeries(True, MyXo, MyYo, MyWidth, MyHeight, mygs(i), mf, xa, ya, 2 * MyW.Nd, target)
                        If Show_MinMax = True Then DrawDataSeries_ChangeValsP(target, MyXo, MyYo, mygs(i), mf, xa, ya, 2 * MyW.Nd, 3, True, MyWidth, MyHeight)

                        For j = 0 To 2 * MyW.Nd Step 2
                            lastj = j / 2
                            xa(j) = Math.Round(MyW.SpRI(lastj).R(MyN), 3)
                            ya(j) = MyW.EL(lastj)

                            xa(j + 1) = Math.Round(MyW.SpRJ(lastj).R(MyN), 3)
                            ya(j + 1) = MyW.EL(lastj)
                        Next j

                        PrintDataSeries(True, MyXo, MyYo, MyWidth, MyHeight, mygs(i), mf, xa, ya, 2 * MyW.Nd, target)
                        If Show_MinMax = True Then DrawDataSeries_ChangeValsP(target, MyXo, MyYo, mygs(i), mf, xa, ya, 2 * MyW.Nd, 3, True, MyWidth, MyHeight)


                    Case 2
                        For j = 0 To 2 * MyW.Nd Step 2
                            lastj = j / 2
                            xa(j) = -Math.Round(MyW.QpresI(lastj, MyN), 3)
                            ya(j) = MyW.EL(lastj)

                            xa(j + 1) = -Math.Round(MyW.QpresJ(lastj, MyN), 3)
                            ya(j + 1) = MyW.EL(lastj)
                        Next j

                        PrintDataSeries(True, MyXo, MyYo, MyWidth, MyHeight, mygs(i), mf, xa, ya, 2 * MyW.Nd, target)
                        If Show_MinMax = True Then DrawDataSeries_ChangeValsP(target, MyXo, MyYo, mygs(i), mf, xa, ya, 2 * MyW.Nd, 3, True, MyWidth, MyHeight)


                    Case 3
                        ' One point per node again, so v1/v2 with a count of Nd.
                        For j = 0 To MyW.Nd
                            lastj = j
                            v1(j) = -Math.Round(MyW.WpresL(lastj, MyN), 3)
                            v2(j) = MyW.EL(lastj)
                        Next j
                        PrintDataSeries(True, MyXo, MyYo, MyWidth, MyHeight, mygs(i), mf, v1, v2, MyW.Nd, target)
                        If Show_MinMax = True Then DrawDataSeries_ChangeValsP(target, MyXo, MyYo, mygs(i), mf, v1, v2, MyW.Nd, 3, True, MyWidth, MyHeight)

                        For j = 0 To MyW.Nd
                            lastj = j
                            v1(j) = Math.Round(MyW.WpresR(lastj, MyN), 3)
                            v2(j) = MyW.EL(lastj)
                        Next j
                        PrintDataSeries(True, MyXo, MyYo, MyWidth, MyHeight, mygs(i), mf, v1, v2, MyW.Nd, target)
                        If Show_MinMax = True Then DrawDataSeries_ChangeValsP(target, MyXo, MyYo, mygs(i), mf, v1, v2, MyW.Nd, 3, True, MyWidth, MyHeight)
                    Case 4 'moment diagram
                        For j = 0 To MyW.Nd
                            lastj = j
                            ' Same moment scaling as on screen: divided by S, rounded to 2 places
                            ' and negated.
                            v1(j) = -Math.Round(MyW.M(lastj, MyN) / MyW.S, 2)
                            v2(j) = MyW.EL(lastj)
                        Next j
                        PrintDataSeries(True, MyXo, MyYo, MyWidth, MyHeight, mygs(i), mf, v1, v2, MyW.Nd, target)
                        If Show_MinMax = True Then DrawDataSeries_ChangeValsP(target, MyXo, MyYo, mygs(i), mf, v1, v2, MyW.Nd, 1, True, MyWidth, MyHeight)

                    Case 5 'Shear force, V diagram
                        ' Same split as on screen: elements 0..Nd−1 as pairs, then index 2·Nd from
                        ' node Nd.
                        For j = 0 To 2 * MyW.Nd - 2 Step 2
                            lastj = j / 2
                            xa(j) = Math.Round(MyW.VI(lastj, MyN) / MyW.S, 3)
                            ya(j) = MyW.EL(lastj)

                            xa(j + 1) = Math.Round(MyW.VJ(lastj, MyN) / MyW.S, 3)
                            ya(j + 1) = MyW.EL(lastj)
                        Next j
                        ya(2 * MyW.Nd) = MyW.EL(MyW.Nd)
                        xa(2 * MyW.Nd) = Math.Round(MyW.VJ(MyW.Nd, MyN) / MyW.S, 3)

                        PrintDataSeries(True, MyXo, MyYo, MyWidth, MyHeight, mygs(i), mf, xa, ya, 2 * MyW.Nd, target)
                        If Show_MinMax = True Then DrawDataSeries_ChangeValsP(target, MyXo, MyYo, mygs(i), mf, xa, ya, 2 * MyW.Nd, 1, True, MyWidth, MyHeight)
                    Case 6
                        For j = 0 To MyW.Nd
                            lastj = j
                            ' dx per node, not negated.
                            v1(j) = Math.Round(MyW.dx(lastj, MyN), 2)
                            v2(j) = MyW.EL(lastj)
                        Next j
                        PrintDataSeries(True, MyXo, MyYo, MyWidth, MyHeight, mygs(i), mf, v1, v2, MyW.Nd, target)
                        If Show_MinMax = True Then DrawDataSeries_ChangeValsP(target, MyXo, MyYo, mygs(i), mf, v1, v2, MyW.Nd, 2, True, MyWidth, MyHeight)

                    Case 7
                        For j = 0 To 2 * MyW.Nd Step 2
                            lastj = j / 2
                            xa(j) = -Math.Round(MyW.EQI(lastj, MyN), 3)
                            ya(j) = MyW.EL(lastj)

                            xa(j + 1) = -Math.Round(MyW.EQJ(lastj, MyN), 3)
                            ya(j + 1) = MyW.EL(lastj)
                        Next j

                        PrintDataSeries(True, MyXo, MyYo, MyWidth, MyHeight, mygs(i), mf, xa, ya, 2 * MyW.Nd, target)
                        If Show_MinMax = True Then DrawDataSeries_ChangeValsP(target, MyXo, MyYo, mygs(i), mf, xa, ya, 2 * MyW.Nd, 3, True, MyWidth, MyHeight)


                End Select


            Next

            Try
                ' The printed legend receives the full MyWidth, whereas the screen version
                ' subtracts Xsp.
                PrintLegend(True, MyXo, MyYo, MyWidth, MyHeight, mf, mygs, target)
            Catch ex As Exception
            End Try


        Catch ex As Exception
        End Try

    End Function

End Module
