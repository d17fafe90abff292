' Prepares axis and series settings for the stage-by-stage wall report graphs, where depth Z runs
' up the vertical axis and the plotted quantity runs across it. SetGraphLIMSP fills a GraphSetting
' for one wall and stage. It scans every selected graph type, pools their extremes into one
' horizontal range and rounds that range out to grid steps. SetGraphDataSettings gives each
' selected type's series its title code, pen and marker, indexed in the same order as
' Graph_I.IncludedGR, so both routines should be given the same Graph_I. SetGraphScaleY turns the
' Y limits already stored in the GraphSetting into a pixel scale, so it has to run after
' SetGraphLIMSP. Option Strict Off lets the late-bound target.Height call and the implicit
' Double-to-Integer conversions compile.
Option Strict Off
Option Explicit On
Imports Elegant.Ui

Imports System.Drawing.Printing
Imports DEVEXP = DevExpress.XtraPrinting
Imports DEV = DevExpress.XtraReports.UI



Partial Module ModMain

#Region " REPORT GRAPHICS "

#Region " wall reports "

#End Region

#Region " set graph settings "

    ''' <summary>
    ''' Fills GS for wall MyW at stage MyN, where MyN is the column read from the wall's per-stage
    ''' arrays. Extremes from all included graph types accumulate in the shared MyXmin and MyXmax,
    ''' so the final range covers every curve. Grid steps and the quantity title come from whichever
    ''' included type sets them last in IncludedGR order.
    ''' </summary>
    Public Sub SetGraphLIMSP(ByRef MyW As ModMain.Wall, ByVal MyN As Integer, ByRef GRI As MOD_Reports.Graph_I, ByRef GS As MODgraphs.GraphSetting, ByRef MyInfo As MODprojectInfo.ProjectInformation)
        Dim i, j As Integer
        Dim MyXmin, MyXmax As Double
        Dim MyPV As Double
        Dim MyYtitle As String
        With GS
            .MajorGridY = 10
            .MinorGridY = 2
            ' Y limits are rounded out to multiples of 10, with one extra step past each end. For
            ' example, Top 100 and L 35 give Ymax = 110 and Ymin = Int(65/10)*10 - 10 = 50. This
            ' grid of 10 applies to both unit systems because the Y grid is only reset per unit
            ' system after the loop.
            .Ymax = Int(MyW.Top / .MajorGridY) * .MajorGridY + .MajorGridY
            .Ymin = Int((MyW.Top - MyW.L) / .MajorGridY) * .MajorGridY - .MajorGridY
            ' Both extremes start at 0, so the horizontal range reaches the zero axis unless a
            ' later override replaces them.
            MyXmax = 0
            MyXmin = 0
            For i = 0 To GRI.IncludedGR.GetUpperBound(0)
                Select Case GRI.IncludedGR(i)
                    Case 0 'earth pressure
                        Select Case MyInfo.UnitSystem
                            Case 1 'english
                                MyYtitle = "Pressure (ksf)"
                                .MajorGridX = 1
                                .MinorGridX = 0.25
                            Case 2 'metric
                                MyYtitle = "Pressure (kPa)"
                                .MajorGridX = 100
                                .MinorGridX = 25
                        End Select

                        ' Left-side pressure (SpLI and SpLJ plus WpresL) is kept as the largest
                        ' value in MyXmin and made negative after the loop. Left pressures
                        ' therefore extend the left half of the axis, and right-side values (SpRI,
                        ' SpRJ plus WpresR) extend the right half.
                        For j = 0 To MyW.Nd
                            MyPV = MyW.SpLI(j).R(MyN) + MyW.WpresL(j, MyN)
                            MyXmin = Math.Max(MyPV, MyXmin)
                            MyPV = MyW.SpLJ(j).R(MyN) + MyW.WpresL(j, MyN)
                            MyXmin = Math.Max(MyPV, MyXmin)
                            MyPV = MyW.SpRI(j).R(MyN) + MyW.WpresR(j, MyN)
                            MyXmax = Math.Max(MyPV, MyXmax)
                            MyPV = MyW.SpRJ(j).R(MyN) + MyW.WpresR(j, MyN)
                            MyXmax = Math.Max(MyPV, MyXmax)
                        Next j
                        j = MyW.Nd
                        MyXmax = MyXmax
                        Select Case MyInfo.UnitSystem
                            Case 1 'english
                                ' When the two sides together span more than 8 ksf, the grid step
                                ' doubles to 2 with minor steps of 0.5. For example, left 5 and
                                ' right 4 ksf sum to 9 and switch to the wider grid.
                                If Math.Abs(MyXmax) + Math.Abs(MyXmin) > 8 Then
                                    MyYtitle = "Pressure (ksf)"
                                    .MajorGridX = 2
                                    .MinorGridX = 0.5
                                End If
                            Case 2 'metric
                                ' This is the metric counterpart: a combined span above 800 kPa
                                ' moves the grid from 100/25 to 200/50.
                                If Math.Abs(MyXmax) + Math.Abs(MyXmin) > 800 Then
                                    MyYtitle = "Pressure (kPa)"
                                    .MajorGridX = 200
                                    .MinorGridX = 50
                                End If
                        End Select
                    Case 1 'water pressure
                        Select Case MyInfo.UnitSystem
                            Case 1 'english
                                MyYtitle = "Pressure (ksf)"
                                .MajorGridX = 1
                                .MinorGridX = 0.25
                            Case 2 'metric
                                MyYtitle = "Pressure (kPa)"
                                .MajorGridX = 100
                                .MinorGridX = 25
                        End Select

                        ' This is the same left/right scan as earth pressure, but on the Sp values
                        ' alone, without the WpresL/WpresR terms added.
                        For j = 0 To MyW.Nd
                            MyPV = MyW.SpLI(j).R(MyN)
                            MyXmin = Math.Max(MyPV, MyXmin)
                            MyPV = MyW.SpLJ(j).R(MyN)
                            MyXmin = Math.Max(MyPV, MyXmin)
                            MyPV = MyW.SpRI(j).R(MyN)
                            MyXmax = Math.Max(MyPV, MyXmax)
                            MyPV = MyW.SpRJ(j).R(MyN)
                            MyXmax = Math.Max(MyPV, MyXmax)
                        Next j
                        MyXmax = MyXmax
                        Select Case MyInfo.UnitSystem
                            Case 1 'english
                                If Math.Abs(MyXmax) + Math.Abs(MyXmin) > 8 Then
                                    MyYtitle = "Pressure (ksf)"
                                    .MajorGridX = 2
                                    .MinorGridX = 0.5
                                End If
                            Case 2 'metric
                                If Math.Abs(MyXmax) + Math.Abs(MyXmin) > 800 Then
                                    MyYtitle = "Pressure (kPa)"
                                    .MajorGridX = 200
                                    .MinorGridX = 50
                                End If
                        End Select
                    Case 2 'surcharge
                        Select Case MyInfo.UnitSystem
                            Case 1 'english
                                MyYtitle = "Pressure (ksf)"
                                .MajorGridX = 1
                                .MinorGridX = 0.25
                            Case 2 'metric
                                MyYtitle = "Pressure (kPa)"
                                .MajorGridX = 100
                                .MinorGridX = 25
                        End Select

                        ' Both the QpresI and QpresJ values at each node feed the extremes, so the
                        ' range fits whichever is larger.
                        For j = 0 To MyW.Nd
                            MyPV = MyW.QpresI(j, MyN)
                            Dim MyPV2 As Double = MyW.QpresJ(j, MyN)
                            ' Surcharge magnitudes set the left extent and the negated values, as
                            ' plotted, set the right extent.
                            MyXmin = Math.Max(Math.Abs(-MyPV), MyXmin)
                            MyXmin = Math.Max(Math.Abs(-MyPV2), MyXmin)
                            MyXmax = Math.Max(-MyPV, MyXmax)
                            MyXmax = Math.Max(-MyPV2, MyXmax)
                        Next j
                        MyXmax = MyXmax
                        Select Case MyInfo.UnitSystem
                            Case 1 'english
                                If Math.Abs(MyXmax) + Math.Abs(MyXmin) > 8 Then
                                    MyYtitle = "Pressure (ksf)"
                                    .MajorGridX = 2
                                    .MinorGridX = 0.5
                                End If
                            Case 2 'metric
                                If Math.Abs(MyXmax) + Math.Abs(MyXmin) > 800 Then
                                    MyYtitle = "Pressure (kPa)"
                                    .MajorGridX = 200
                                    .MinorGridX = 50
                                End If
                        End Select
                    Case 3 'net water pressure
                        Select Case MyInfo.UnitSystem
                            Case 1 'english
                                MyYtitle = "Pressure (ksf)"
                                .MajorGridX = 1
                                .MinorGridX = 0.25
                            Case 2 'metric
                                MyYtitle = "Pressure (kPa)"
                                .MajorGridX = 100
                                .MinorGridX = 25
                        End Select

                        For j = 0 To MyW.Nd
                            ' Net water pressure takes its left extent from WpresL and its right
                            ' extent from WpresR, at every node from 0 to Nd.
                            MyPV = MyW.WpresL(j, MyN)
                            MyXmin = Math.Max(MyPV, MyXmin)
                            MyPV = MyW.WpresR(j, MyN)
                            MyXmax = Math.Max(MyPV, MyXmax)
                        Next j
                        MyXmax = MyXmax
                        Select Case MyInfo.UnitSystem
                            Case 1 'english
                                If Math.Abs(MyXmax) + Math.Abs(MyXmin) > 8 Then
                                    MyYtitle = "Pressure (ksf)"
                                    .MajorGridX = 2
                                    .MinorGridX = 0.5
                                End If
                            Case 2 'metric
                                If Math.Abs(MyXmax) + Math.Abs(MyXmin) > 800 Then
                                    MyYtitle = "Pressure (kPa)"
                                    .MajorGridX = 200
                                    .MinorGridX = 50
                                End If
                        End Select
                    Case 4 'wall moment
                        Select Case MyInfo.UnitSystem
                            Case 1 'english
                                MyYtitle = "Wall Bending Moment (k-ft/ft)"
                                .MajorGridX = 50
                                .MinorGridX = 10
                                For j = 0 To MyW.Nd
                                    ' Moments are plotted with their sign flipped and divided by
                                    ' S. Both minimum and maximum are tracked because the curve
                                    ' can cross zero.
                                    MyPV = -(MyW.M(j, MyN) / MyW.S)
                                    MyXmin = Math.Min(MyPV, MyXmin)
                                    MyXmax = Math.Max(MyPV, MyXmax)
                                Next j

                                ' With envelopes shown, the extremes gathered so far, including
                                ' any from earlier types, are replaced by MmaxN/S and MmaxP/S. The
                                ' axis then fits the envelope rather than this stage's curve.
                                If Show_Envelopes = True Then
                                    MyXmin = MyW.MmaxN / MyW.S
                                    MyXmax = MyW.MmaxP / MyW.S
                                End If

                                ' Beyond ±400 k-ft/ft the grid widens from 50/10 to 100/50.
                                If MyXmax > 400 Or MyXmin < -400 Then
                                    .MajorGridX = 100
                                    .MinorGridX = 50
                                End If
                            Case 2 'metric
                                MyYtitle = "Wall Bending Moment (kN-m/m)"
                                .MajorGridX = 200
                                .MinorGridX = 25
                                For j = 0 To MyW.Nd
                                    MyPV = -(MyW.M(j, MyN) / MyW.S)
                                    MyXmin = Math.Min(MyPV, MyXmin)
                                    MyXmax = Math.Max(MyPV, MyXmax)
                                Next j

                                If Show_Envelopes = True Then
                                    MyXmin = MyW.MmaxN / MyW.S
                                    MyXmax = MyW.MmaxP / MyW.S
                                End If

                                If MyXmax > 1000 Or MyXmin < -1000 Then
                                    ' Beyond ±1000 kN-m/m, the step scales with the data to give
                                    ' about five major steps per side. For example, a largest
                                    ' magnitude of 1500 gives major 300 and minor 150.
                                    .MajorGridX = Math.Max(Math.Abs(MyXmax), Math.Abs(MyXmin)) / 5
                                    .MinorGridX = Math.Max(Math.Abs(MyXmax), Math.Abs(MyXmin)) / 10
                                End If
                        End Select
                        ' The common settings after the loop set UseMinorGridX back to False, so
                        ' this value does not reach the graph.
                        .UseMinorGridX = True
                        MyXmax = MyXmax
                    Case 5 'wall shear
                        Select Case MyInfo.UnitSystem
                            Case 1 'english
                                MyYtitle = "Wall Shear (k/ft)"
                                .MajorGridX = 10
                                .MinorGridX = 5
                            Case 2 'metric
                                MyYtitle = "Wall Shear (kN/m)"
                                .MajorGridX = 50
                                .MinorGridX = 10
                        End Select

                        For j = 0 To MyW.Nd
                            ' Shear is divided by S at both the VJ and VI entries of each node,
                            ' and both signs are tracked.
                            MyPV = (MyW.VJ(j, MyN)) / MyW.S
                            MyXmin = Math.Min(MyPV, MyXmin)
                            MyXmax = Math.Max(MyPV, MyXmax)
                            MyPV = (MyW.VI(j, MyN)) / MyW.S
                            MyXmin = Math.Min(MyPV, MyXmin)
                            MyXmax = Math.Max(MyPV, MyXmax)
                        Next j
                        MyXmax = MyXmax
                    Case 6 'wall deflection
                        Select Case MyInfo.UnitSystem
                            Case 1 'english
                                MyYtitle = "Lateral Wall Deflection (inch)"
                                ' Deflection resets both extremes to 2 in, discarding anything
                                ' gathered from earlier types. For example, dx from -0.5 to 1.2
                                ' leaves Xmin -0.5 and Xmax 2, which the final rounding turns into
                                ' -1 and 3. If every dx is positive, Xmin stays positive and is
                                ' flipped negative after the loop.
                                MyXmin = 2
                                MyXmax = 2
                                .MajorGridX = 1
                                .MinorGridX = 0.25
                                For j = 0 To MyW.Nd
                                    MyPV = MyW.dx(j, MyN)
                                    MyXmin = Math.Min(MyPV, MyXmin)
                                    MyXmax = Math.Max(MyPV, MyXmax)
                                Next j
                                ' Past ±10 in the grid widens from 1/0.25 to 5/1.
                                If MyXmax > 10 Or MyXmin < -10 Then
                                    .MajorGridX = 5
                                    .MinorGridX = 1
                                End If
                            Case 2 'metric
                                MyYtitle = "Lateral Wall Deflection (cm)"
                                ' The metric case starts from 4 cm with a 2/0.5 grid and widens to
                                ' 10/2 past ±20 cm.
                                MyXmin = 4
                                MyXmax = 4
                                .MajorGridX = 2
                                .MinorGridX = 0.5
                                For j = 0 To MyW.Nd
                                    MyPV = MyW.dx(j, MyN)
                                    MyXmin = Math.Min(MyPV, MyXmin)
                                    MyXmax = Math.Max(MyPV, MyXmax)
                                Next j
                                If MyXmax > 20 Or MyXmin < -20 Then
                                    .MajorGridX = 10
                                    .MinorGridX = 2
                                End If
                        End Select
                    Case 7 'seismic pressure
                        Select Case MyInfo.UnitSystem
                            Case 1 'english
                                MyYtitle = "Pressure (ksf)"
                                .MajorGridX = 1
                                .MinorGridX = 0.25
                            Case 2 'metric
                                MyYtitle = "Pressure (kPa)"
                                .MajorGridX = 100
                                .MinorGridX = 25
                        End Select

                        For j = 0 To MyW.Nd
                            Dim MyPV1, MyPV2 As Double
                            MyPV1 = MyW.EQI(j, MyN)
                            MyPV2 = MyW.EQJ(j, MyN)
                            ' This scan matches the surcharge one: magnitudes of EQI and EQJ set
                            ' the left extent, and their negated values set the right extent.
                            MyXmin = Math.Max(Math.Abs(MyPV1), MyXmin)
                            MyXmin = Math.Max(Math.Abs(MyPV2), MyXmin)
                            MyXmax = Math.Max(-MyPV1, MyXmax)
                            MyXmax = Math.Max(-MyPV2, MyXmax)
                        Next j
                        MyXmax = MyXmax
                        ' Negating here makes MyXmin non-positive, so the later positive check
                        ' leaves it as is.
                        MyXmin = -MyXmin
                        Select Case MyInfo.UnitSystem
                            Case 1 'english
                                If Math.Abs(MyXmax) + Math.Abs(MyXmin) > 8 Then
                                    MyYtitle = "Pressure (ksf)"
                                    .MajorGridX = 2
                                    .MinorGridX = 0.5
                                End If
                            Case 2 'metric
                                If Math.Abs(MyXmax) + Math.Abs(MyXmin) > 800 Then
                                    MyYtitle = "Pressure (kPa)"
                                    .MajorGridX = 200
                                    .MinorGridX = 50
                                End If
                        End Select

                        MyXmax = MyXmax
                End Select

            Next i
            'MyXmin
            If MyXmin > 0 Then MyXmin = -MyXmin
            ' Both ends are rounded outward to whole major steps plus one extra step, even when
            ' already on a step. With a major step of 1, Xmin -3.4 becomes -4, Xmax 5.2 becomes 6,
            ' and Xmax 6 becomes 7. Int floors, so a negative Xmax such as -2.5 becomes -3 + 1 =
            ' -2.
            MyXmin = -Int(Math.Abs(MyXmin / .MajorGridX)) * .MajorGridX - .MajorGridX
            MyXmax = ((Int(MyXmax / .MajorGridX)) * .MajorGridX) + .MajorGridX
            .Xmax = MyXmax
            .Xmin = MyXmin

            ' The Y grid is reset per unit system only after the Y limits were computed with a
            ' step of 10. Metric depth therefore gets a 4/1 grid over limits that are multiples of
            ' 10.
            Select Case MyInfo.UnitSystem
                Case 1 'english
                    .MajorGridY = 10
                    .MinorGridY = 5
                    .Ytitle = "Z(ft)"
                Case 2 'metric
                    .MajorGridY = 4
                    .MinorGridY = 1
                    .Ytitle = "Z(m)"
            End Select

            .UseAutoScale = True
            ' Fresh Pen objects are created on each call: dark gray for X major lines and light
            ' gray for Y major lines.
            .MajorGridPenX = New Pen(Color.DarkGray)
            .MajorGridPenX.Width = 1
            .MajorGridPenY = New Pen(Color.LightGray)
            .MajorGridPenY.Width = 1

            .MinorGridPenX = New Pen(Color.LightGray)
            .MinorGridPenX.Width = 1
            .MinorGridPenY = New Pen(Color.DarkGray)
            .MinorGridPenY.Width = 1
            .LegendLocate = 3
            .ShowLegend = True
            .TickSizeX = 10
            .TickSizeY = 10


            .UseMajorGridX = True
            .UseMajorGridY = True
            .UseMajorTickX = True
            .UseMajorTickY = True

            ' Minor grids and ticks are switched off for every graph type, which overrides the
            ' moment case's earlier setting.
            .UseMinorGridX = False
            .UseMinorGridY = False
            .UseMinorTickX = False
            .UseMinorTickY = False


            ' The quantity title goes on the horizontal axis because Ytitle holds depth. For
            ' example, stage 3 moments in English units read "Stage 3: Wall Bending Moment
            ' (k-ft/ft)".
            .Xtitle = "Stage " & MyN & ": " & MyYtitle
        End With

    End Sub

    ''' <summary>
    ''' Configures MyD2D(i) for each entry i of IncludedGR, so MyD2D must have at least as many
    ''' elements as IncludedGR. From DS, only the node count of its first wall is read.
    ''' </summary>
    Public Sub SetGraphDataSettings(ByVal MyI As Integer, ByRef MyD2D() As MODgraphs.DataSeriesSettings, ByVal MyN As Integer, ByRef GRI As MOD_Reports.Graph_I, ByRef DS As MOD_DesignSections.DesignSection)
        Dim i, II As Integer
        Dim MyGraph As String
        With DS

            For i = 0 To GRI.IncludedGR.GetUpperBound(0)
                II = (GRI.IncludedGR(i))
                ' Short title codes identify each series in the legend: Sht, Sh, q, U, M, V, dx
                ' and EQ for types 0 to 7.
                Select Case GRI.IncludedGR(i)
                    Case 0 'Earth Pressure
                        MyGraph = "Sht"
                    Case 1 'Water Pressure
                        MyGraph = "Sh"
                    Case 2 'Surcharge Pressure
                        MyGraph = "q"
                    Case 3 'Net Water Pressure
                        MyGraph = "U"
                    Case 4 'Wall Moment
                        MyGraph = "M"
                    Case 5 'Wall Shear
                        MyGraph = "V"
                    Case 6 'Wall Deflection
                        MyGraph = "dx"
                    Case 7 'Seismic Pressure
                        MyGraph = "EQ"
                End Select
                MyD2D(i).Title = MyGraph
                MyD2D(i).MyPen = New Pen(Color.Black)
                ' Each type 0 to 7 has a fixed pen colour, so the same quantity looks alike across
                ' stages. Types above 7 take a stage-dependent colour from GetSystemColor(MyN).
                Select Case GRI.IncludedGR(i)
                    Case 0
                        MyD2D(i).MyPen.Color = Color.Black
                    Case 1
                        MyD2D(i).MyPen.Color = Color.Blue
                    Case 2
                        MyD2D(i).MyPen.Color = Color.Red
                    Case 3
                        MyD2D(i).MyPen.Color = Color.Gray
                    Case 4
                        MyD2D(i).MyPen.Color = Color.Brown
                    Case 5
                        MyD2D(i).MyPen.Color = Color.Orange
                    Case 6
                        MyD2D(i).MyPen.Color = Color.PaleVioletRed
                    Case 7
                        MyD2D(i).MyPen.Color = Color.DarkGoldenrod
                    Case Is > 7
                        MyD2D(i).MyPen.Color = GetSystemColor(MyN)
                End Select
                MyD2D(i).MyPen.Width = 2
                MyD2D(i).MyPen.DashStyle = Drawing2D.DashStyle.Solid
                ' Every series gets the node count of DS.MyWall(0), whichever graph type it holds.
                MyD2D(i).nData = DS.MyWall(0).Nd

                MyD2D(i).AutoLine = True
                MyD2D(i).UseLine = True
                ' The marker style equals the type index for types 0 to 5. For types above 5 it is
                ' drawn at random from 0 to 5, since Rnd returns values from 0 up to but not
                ' including 1. Those markers can therefore differ between calls.
                If GRI.IncludedGR(i) > 5 Then II = Int(6 * Rnd())
                MyD2D(i).MarkStyle = II
                MyD2D(i).MarkSize = 5
                MyD2D(i).UseBackColor = False
                MyD2D(i).BackColor = Color.White
                ' ForeColor follows the stage number rather than the graph type.
                MyD2D(i).ForeColor = GetSystemColor(MyN)
                '-----turn off labels form values
                MyD2D(i).ShowXvalues = False
                MyD2D(i).ShowYvalues = False
            Next i
        End With
    End Sub

#End Region

#Region " set y axis scale "

    ''' <summary>
    ''' Sets the vertical scale in pixels per unit of depth from the Y limits already stored in GS
    ''' by SetGraphLIMSP.
    ''' </summary>
    Public Sub SetGraphScaleY(ByRef target As Object, ByRef GS As MODgraphs.GraphSetting, ByVal Xo As Integer, ByVal Yo As Integer, ByRef MyInfo As MODprojectInfo.ProjectInformation)
        Dim MyScaleX As Double
        With GS
            ' The usable height is the target's height minus offset Yo and a 50-pixel margin,
            ' divided by the Y span. For example, Height 600, Yo 50, Ymax 110 and Ymin 50 give
            ' 500/60 ≈ 8.33. Because target is late-bound, it only needs a Height member at run
            ' time.
            MyScaleX = ((target.Height - Yo) - 50) / Math.Abs(.Ymax - .Ymin)

            .ScaleY = MyScaleX 'yscale used
        End With

    End Sub

#End Region


#End Region

End Module
