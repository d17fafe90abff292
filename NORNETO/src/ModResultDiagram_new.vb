' Fills a CorrelationValuePicker chart with curves drawn from a wall and from the excavation
' stages. There are three kinds of chart: per-node result profiles of one wall for the step
' selected by MyN, Clough displacement points against stiffness with reference safety-factor
' curves, and cost totals per stage. Each routine builds Double arrays from the passed structures,
' wraps each series in a GraphCurve, adds it with addCurve and sets the chart titles.
' Draw_Clough_new settles GR1's limits before calling DrawCloughFS_new, which reads GR1's Xmax,
' Ymax and Ymin to decide which reference points to keep. Drawing steps sit in Try blocks with
' empty handlers, so a failure leaves whatever curves were already added.
Option Strict Off
Option Explicit On
Imports correlationControl
Module ModResultDiagram_new

    ''' <summary>
    ''' Adds one curve per code in GRI.IncludedGR (codes 0 to 7; any other code adds nothing), each
    ''' pairing a wall quantity for step MyN with the EL entry of its node. Two-sided series store
    ''' the left side negated and in reverse node order ahead of the right side, so the points run
    ''' along one side and back along the other. Any exception ends the loop, and curves already
    ''' added stay on the chart.
    ''' </summary>
    Public Sub Draw_ResultGraph_new(ByRef graph As CorrelationValuePicker, ByRef MyW As ModMain.Wall, ByVal MyN As Integer, ByRef GRI As MOD_Reports.Graph_I, ByVal MyXo As Integer, ByVal MyYo As Integer, ByVal MyWidth As Integer, ByVal MyHeight As Integer, ByRef Xsp As Integer, ByRef Ysp As Integer, ByRef DS As MOD_DesignSections.DesignSection)
        ' MyXo is ByVal, so adding 50 does not change the caller's value.
        MyXo = MyXo + 50
        ' M and Z hold Nd + 1 entries because the moment case reads nodes 0 through Nd inclusive.
        Dim M(MyW.Nd) As Double
        Dim Z(MyW.Nd) As Double
        Dim i As Integer
        Dim GS As MODgraphs.GraphSetting
        Dim NS As Integer
        Dim j As Integer
        Dim xdisp(MyW.Nd * 2 + 2) As Double
        Dim ydisp(MyW.Nd * 2 + 2) As Double

        ' NS first holds the upper bound of IncludedGR to size dseries, then is reused as the node
        ' index inside each case.
        NS = GRI.IncludedGR.GetUpperBound(0)
        Try
            Dim dseries(NS) As MODgraphs.DataSeriesSettings
            ' i is still zero when it is passed here.
            Call ModMain.SetGraphDataSettings(i, dseries, MyN, GRI, DS)
            Call ModMain.SetGraphLIMS(MyW, MyN, GRI, GS, DS.MyInfo)

            GS.ReverseX = False
            GS.ReverseY = True

            GS.XaxisPen = New Pen(System.Drawing.Color.Black)
            GS.YaxisPen = New Pen(System.Drawing.Color.Black)

            GS.XaxisPen.Width = 1
            GS.YaxisPen.Width = 1
            GS.LegendLocate = 0
            GS.UseAutoScale = True
            GS.UseAutoScaleX = True
            GS.UseAutoScaleY = True
            GS.UseMinorTickX = True
            GS.UseMajorTickY = True

            Call MODgraphs.SetDrawingScales(GS, MyWidth, MyHeight, Xsp, Ysp)
            ' The wall name is appended to Xtitle, which every case then uses as the chart's
            ' GraphTitle while XAxisTitle is blanked.
            GS.Xtitle = GS.Xtitle & " for wall: " & MyW.Name
            For i = 0 To GRI.IncludedGR.GetUpperBound(0)

                Select Case GRI.IncludedGR(i)
                    Case 0 'Displacement
                        Dim dstrings(MyW.Nd * 4 - 1) As Double
                        Dim weights(MyW.Nd * 4 - 1) As Double
                        Dim wCount As Integer
                        Dim CurveDisp As GraphCurve
                        wCount = MyW.Nd * 2
                        ' j steps 0, 2, ..., 2Nd-2, so NS = j / 2 walks nodes 0 to Nd-1; j is
                        ' even, so the division is exact before it lands in the Integer.
                        For j = 0 To 2 * MyW.Nd - 2 Step 2 'um = every 2
                            NS = j / 2
                            ' Left values are SpLI or SpLJ plus WpresL, negated and written from
                            ' the middle downward: with Nd = 3, node 0 fills index 5 (I) and 4
                            ' (J), and node 2 fills 1 and 0, so index 0 is the J point of the last
                            ' node.
                            dstrings(wCount - j - 1) = (-1) * Math.Round(MyW.SpLI(NS).R(MyN) + MyW.WpresL(NS, MyN), 3)
                            weights(wCount - j - 1) = MyW.EL(NS)
                            dstrings(wCount - j - 2) = (-1) * Math.Round(MyW.SpLJ(NS).R(MyN) + MyW.WpresL(NS, MyN), 3)
                            weights(wCount - j - 2) = MyW.EL(NS)
                        Next j
                        For j = 0 To 2 * MyW.Nd - 2 Step 2
                            NS = j / 2
                            ' Right values keep their sign and run upward from the middle: with Nd
                            ' = 3, node 0 fills 6 (I) and 7 (J), and node 2 fills 10 and 11.
                            dstrings(wCount + j) = Math.Round(MyW.SpRI(NS).R(MyN) + MyW.WpresR(NS, MyN), 3)
                            weights(wCount + j) = MyW.EL(NS)
                            dstrings(wCount + j + 1) = Math.Round(MyW.SpRJ(NS).R(MyN) + MyW.WpresR(NS, MyN), 3)
                            weights(wCount + j + 1) = MyW.EL(NS)
                        Next j
                        ' In index order the curve runs over the left nodes from last to first,
                        ' then over the right nodes from first to last.
                        CurveDisp = New GraphCurve("Sht", Color.Black, dstrings, weights)
                        graph.addCurve(CurveDisp)
                        graph.XAxisTitle = ""
                        graph.YAxisTitle = GS.Ytitle
                        graph.GraphTitle = GS.Xtitle
                    Case 1 'Shear
                        Dim dstrings(MyW.Nd * 4 - 1) As Double
                        Dim weights(MyW.Nd * 4 - 1) As Double
                        Dim wCount As Integer
                        Dim CurveDisp As GraphCurve
                        wCount = MyW.Nd * 2
                        ' Same layout as case 0 but without the WpresL and WpresR terms; wCount -
                        ' 2 equals 2Nd - 2.
                        For j = 0 To wCount - 2 Step 2
                            NS = j / 2
                            dstrings(wCount - j - 1) = (-1) * Math.Round(MyW.SpLI(NS).R(MyN), 3)
                            weights(wCount - j - 1) = MyW.EL(NS)
                            dstrings(wCount - j - 2) = (-1) * Math.Round(MyW.SpLJ(NS).R(MyN), 3)
                            weights(wCount - j - 2) = MyW.EL(NS)
                        Next j
                        For j = 0 To wCount - 2 Step 2
                            NS = j / 2
                            dstrings(wCount + j) = Math.Round(MyW.SpRI(NS).R(MyN), 3)
                            weights(wCount + j) = MyW.EL(NS)
                            dstrings(wCount + j + 1) = Math.Round(MyW.SpRJ(NS).R(MyN), 3)
                            weights(wCount + j + 1) = MyW.EL(NS)
                        Next j
                        dstrings(wCount - 1) = dstrings(wCount - 3)
                        weights(wCount - 1) = weights(wCount - 3)

                        dstrings(wCount - 2) = dstrings(wCount - 3)
                        weights(wCount - 2) = weights(wCount - 3)

                        dstrings(wCount) = dstrings(wCount + 2)
                        weights(wCount) = weights(wCount + 2)
                        dstrings(wCount + 1) = dstrings(wCount + 2)
                        weights(wCount + 1) = weights(wCount + 2)
                        CurveDisp = New GraphCurve("Sh", Color.Blue, dstrings, weights)
                        graph.addCurve(CurveDisp)
                        graph.XAxisTitle = ""
                        graph.YAxisTitle = GS.Ytitle
                        graph.GraphTitle = GS.Xtitle

                    Case 2 'Stresses
                        Dim dstrings(MyW.Nd * 2 - 1) As Double
                        Dim weights(MyW.Nd * 2 - 1) As Double
                        Dim CurveDisp As GraphCurve
                        For j = 0 To 2 * MyW.Nd - 2 Step 2 'um = every 2
                            NS = j / 2
                            dstrings(j) = (-1) * Math.Round(MyW.QpresI(NS, MyN), 3)
                            weights(j) = MyW.EL(NS)
                            dstrings(j + 1) = (-1) * Math.Round(MyW.QpresJ(NS, MyN), 3)
                            weights(j + 1) = MyW.EL(NS)
                        Next j
                        CurveDisp = New GraphCurve("q", Color.Red, dstrings, weights)
                        graph.addCurve(CurveDisp)
                        graph.XAxisTitle = ""
                        graph.YAxisTitle = GS.Ytitle
                        graph.GraphTitle = GS.Xtitle
                    Case 3 'U
                        ' One entry per node and side: WpresL negated and in reverse node order
                        ' fills the first Nd slots, then WpresR in node order; with Nd = 3, left
                        ' node 0 lands at index 2 and right node 0 at index 3.
                        Dim dstrings(MyW.Nd * 2 - 1) As Double
                        Dim weights(MyW.Nd * 2 - 1) As Double
                        Dim CurveDisp As GraphCurve
                        For j = 0 To MyW.Nd - 1
                            dstrings(MyW.Nd - j - 1) = (-1) * Math.Round(MyW.WpresL(j, MyN), 3)
                            weights(MyW.Nd - j - 1) = MyW.EL(j)
                        Next j
                        For j = 0 To MyW.Nd - 1
                            dstrings(MyW.Nd + j) = Math.Round(MyW.WpresR(j, MyN), 3)
                            weights(MyW.Nd + j) = MyW.EL(j)
                        Next j
                        CurveDisp = New GraphCurve("U", Color.DarkGray, dstrings, weights)
                        graph.addCurve(CurveDisp)
                        graph.XAxisTitle = ""
                        graph.YAxisTitle = GS.Ytitle
                        graph.GraphTitle = GS.Xtitle

                    Case 4 'M
                        ' Runs to Nd inclusive, one point more than the per-node cases, reading
                        ' MyW.M and EL at index Nd; each moment is divided by MyW.S, negated and
                        ' rounded to two decimals.
                        For j = 0 To MyW.Nd
                            NS = j
                            M(j) = (-1) * Math.Round(MyW.M(NS, MyN) / MyW.S, 2)
                            Z(j) = MyW.EL(NS)
                        Next j
                        ' The legend text comes from dseries(0) rather than a fixed name, as in
                        ' cases 5 and 6.
                        Dim CurveM As GraphCurve = New GraphCurve(dseries(0).Title, Color.DarkViolet, M, Z)
                        graph.addCurve(CurveM)
                        graph.XAxisTitle = ""
                        graph.YAxisTitle = GS.Ytitle
                        graph.GraphTitle = GS.Xtitle
                    Case 5 'V
                        Dim Vstring(MyW.Nd * 2 - 1) As Double
                        Dim Zstring(MyW.Nd * 2 - 1) As Double
                        Dim wCount As Integer
                        Dim CurveV As GraphCurve
                        wCount = MyW.Nd * 2
                        For j = 0 To 2 * MyW.Nd - 2 Step 2 'um = every 2
                            NS = j / 2
                            Vstring(j) = Math.Round(MyW.VI(NS, MyN) / MyW.S, 3)
                            Zstring(j) = MyW.EL(NS)
                            Vstring(j + 1) = Math.Round(MyW.VJ(NS, MyN) / MyW.S, 3)
                            Zstring(j + 1) = MyW.EL(NS)
                        Next j
                        CurveV = New GraphCurve(dseries(0).Title, Color.DarkViolet, Vstring, Zstring)
                        graph.addCurve(CurveV)
                        graph.XAxisTitle = ""
                        graph.YAxisTitle = GS.Ytitle
                        graph.GraphTitle = GS.Xtitle
                    Case 6 'dx
                        Dim Xstring(MyW.Nd - 1) As Double
                        Dim Zstring(MyW.Nd - 1) As Double
                        ' One point per node, rounded to two decimals and kept with its sign.
                        For j = 0 To MyW.Nd - 1
                            NS = j
                            Xstring(j) = Math.Round(MyW.dx(NS, MyN), 2)
                            Zstring(j) = MyW.EL(NS)
                        Next j
                        Dim CurveX As GraphCurve = New GraphCurve(dseries(0).Title, Color.DarkViolet, Xstring, Zstring)
                        graph.addCurve(CurveX)
                        graph.XAxisTitle = ""
                        graph.YAxisTitle = GS.Ytitle
                        graph.GraphTitle = GS.Xtitle
                    Case 7 'EQ
                        Dim Xstring(MyW.Nd * 2 - 1) As Double
                        Dim Zstring(MyW.Nd * 2 - 1) As Double
                        Dim wCount As Integer
                        Dim CurveEQ As GraphCurve
                        wCount = MyW.Nd * 2
                        For j = 0 To 2 * MyW.Nd - 2 Step 2
                            NS = j / 2
                            Xstring(j) = (-1) * Math.Round(MyW.EQI(NS, MyN), 3)
                            Zstring(j) = MyW.EL(NS)
                            Xstring(j + 1) = (-1) * Math.Round(MyW.EQJ(NS, MyN), 3)
                            Zstring(j + 1) = MyW.EL(NS)
                        Next j
                        CurveEQ = New GraphCurve("EQ", Color.Orange, Xstring, Zstring)
                        graph.addCurve(CurveEQ)

                        graph.XAxisTitle = ""
                        graph.YAxisTitle = GS.Ytitle
                        graph.GraphTitle = GS.Xtitle
                End Select
            Next i
        Catch SS As Exception

        End Try
    End Sub


    ''' <summary>
    ''' Plots each stage that has a computed Clough result and a positive EI_Stiff as a point of
    ''' displacement against stiffness on a log X axis, with DrawDXP choosing Dx/H percent or a
    ''' length. When DrawMyAxes is True it also fixes GR1's limits and grid, then draws reference
    ''' curves for safety factors 1.1, 1.4 and 2.0 through DrawCloughFS_new. The title branch tests
    ''' MyInfo.UnitSystem, while the unit label comes from MyI.UnitD.
    ''' </summary>
    Public Sub Draw_Clough_new(ByRef graph As CorrelationValuePicker, ByVal MyXo As Integer, ByVal MyYo As Integer, ByRef mywidth As Integer, ByRef myheight As Integer, ByRef ST() As ModMain.Stage, ByRef MyI As MODprojectInfo.ProjectInformation, ByRef DrawDXP As Boolean, ByRef GR1 As MODgraphs.GraphSetting, ByRef DrawMyAxes As Boolean, ByRef myBackCol As System.Drawing.Color, ByRef MyInfo As MODprojectInfo.ProjectInformation)
        Dim i As Integer
        Dim j As Integer
        Dim stCount As Integer
        Dim MyDS As MODgraphs.DataSeriesSettings
        Dim mDX As Double
        Dim mDY As Double

        Dim XscaleS As Double = GR1.ScaleX
        Dim YscaleS As Double = GR1.ScaleY


        Dim XCloughDisp() As Double
        Dim DXCLOUGH() As Double
        Dim Kstiff() As Double
        Dim FScloughZ() As Double
        Dim maxdp As Double

        '
        '  store sum fs data from sts
        '
        Dim MX As Integer
        ' maxdp keeps the largest absolute Y difference between SurfaceL and SurfaceR over all
        ' stages; j is still zero here, so each stage compares the first entry of each list. It is
        ' later passed as Htemp to turn percent into a length.
        For i = 0 To ST.GetUpperBound(0)
            MX = ST(i).SurfaceL.GetUpperBound(0)
            maxdp = Math.Max(maxdp, Math.Abs(ST(i).SurfaceL(j).Y - ST(i).SurfaceR(0).Y))
        Next i

        ' stCount counts kept stages from -1, so it stays -1 and nothing is plotted when no stage
        ' qualifies; each kept stage grows the four parallel arrays by one with ReDim Preserve, so
        ' index k refers to the same stage in all of them.
        stCount = -1
        For i = 0 To ST.GetUpperBound(0)
            If ST(i).Clough_Calculate = True Then
                If ST(i).Clough_IsCalculated = True Then
                    If ST(i).EI_Stiff > 0 Then
                        stCount += 1
                        ReDim Preserve XCloughDisp(stCount)
                        ReDim Preserve DXCLOUGH(stCount)
                        ReDim Preserve Kstiff(stCount)
                        ReDim Preserve FScloughZ(stCount)

                        XCloughDisp(stCount) = ST(i).DX_Clough
                        DXCLOUGH(stCount) = ST(i).DX_CloughP
                        Kstiff(stCount) = ST(i).EI_Stiff
                        FScloughZ(stCount) = ST(i).FS_Clouph
                    End If
                End If
            End If
        Next i

        ' Titles and the log X axis are set even when no stage qualifies.
        If DrawDXP = True Then
            graph.YAxisTitle = "Dx/H (%)"
        Else
            If MyInfo.UnitSystem = 1 Then ' inches
                graph.YAxisTitle = "dx (in)"
            Else
                graph.YAxisTitle = "dx (" & MyI.UnitD & ")"
            End If
        End If
        graph.XAxisTitle = "System Stiffness"

        graph.GraphTitle = "Predicted Displacements vs System Stiffness (Clough 1989)"
        ' Switches the underlying ZedGraph pane's X axis to logarithmic, matching the decade
        ' sampling in DrawCloughFS_new.
        CType(graph.GraphControl.GraphPane.XAxis, ZedGraph.Axis).Type = ZedGraph.AxisType.Log

        If stCount >= 0 Then
            '
            ' draw current data
            ' 
            Dim tc As System.Drawing.Color
            tc = Color.Black
            Call MODgraphs.DefaultSingleDataSeriesSettings(MyDS, tc)
            If DrawMyAxes = True Then

                Call MODgraphs.DefaultSlurryFSGraphSettings(GR1, 0, stCount)
                GR1.Xtitle = "System Stiffness"
                GR1.LogScaleX = True
                GR1.ReverseY = True
                GR1.UseMinorGridY = False
                ' Seeds the maxima with the first kept stage, then takes the largest stiffness and
                ' the largest displacement in the chosen form.
                mDX = Kstiff(0)
                If DrawDXP = True Then
                    mDY = DXCLOUGH(0)
                Else
                    mDY = XCloughDisp(0)
                End If
                For i = 0 To stCount
                    mDX = Math.Max(mDX, Kstiff(i))
                    If DrawDXP = True Then
                        mDY = Math.Max(mDY, DXCLOUGH(i))
                    Else
                        mDY = Math.Max(XCloughDisp(i), mDY)
                    End If
                Next i

                GR1.Xmax = mDX
                GR1.Xmin = 0
                GR1.Ymin = 0
                If DrawDXP = True Then
                    ' Percent mode rounds up to the next whole percent with a floor of 1: mDY =
                    ' 2.3 gives Ymax 3 and grid 1 and 0.2, mDY = 6.2 gives 7 and grid 1 and 0.5,
                    ' and mDY = 0.4 gives Ymax 1, the value DrawCloughFS_new tests to add its
                    ' fixed points.
                    GR1.Ymax = Int(mDY / 1) * 1 + 1
                    GR1.Ymax = Math.Max(GR1.Ymax, 1)
                    GR1.Ytitle = "Dx/H (%)"
                    GR1.MajorGridY = 0.1
                    GR1.MinorGridY = 0.05
                    If GR1.Ymax > 5 Then
                        GR1.MajorGridY = 1
                        GR1.MinorGridY = 0.5
                    End If
                    If GR1.Ymax < 5 And GR1.Ymax > 2 Then
                        GR1.MajorGridY = 1
                        GR1.MinorGridY = 0.2
                    End If
                Else
                    ' Length mode picks the grid from the unit system and the size of mDY; a
                    ' UnitSystem below 1 matches no case and leaves GR1's grid as it was.
                    Select Case MyInfo.UnitSystem
                        Case 1 ' inches
                            GR1.Ytitle = "dx (in)"
                            GR1.MajorGridY = 1
                            GR1.MinorGridY = 0.25
                            If mDY > 10 Then
                                GR1.MajorGridY = 5
                                GR1.MinorGridY = 1
                            End If
                        Case Is >= 2
                            GR1.Ytitle = "dx (" & MyI.UnitD & ")"
                            GR1.MajorGridY = 2
                            GR1.MinorGridY = 0.5
                            If mDY > 20 Then
                                GR1.MajorGridY = 10
                                GR1.MinorGridY = 2
                            End If
                    End Select
                    ' Ymax is the next major grid line above mDY: inches with mDY = 7.3 give 8,
                    ' and other units with mDY = 23 give Int(2.3) * 10 + 10 = 30.
                    GR1.Ymax = Int(mDY / GR1.MajorGridY) * GR1.MajorGridY + GR1.MajorGridY

                End If
                GR1.Ymin = 0
                GR1.MajorGridPenX = System.Drawing.Pens.Black
                GR1.MinorGridPenX = System.Drawing.Pens.Gray
                GR1.MinorGridPenY = System.Drawing.Pens.Gray
                GR1.MajorGridPenY = System.Drawing.Pens.Black
                GR1.UseMajorGridX = True
                GR1.UseMinorGridX = True
                GR1.UseMajorGridY = True
                GR1.UseMinorGridY = False
                GR1.UseAutoScaleX = True
                GR1.UseAutoScaleY = True
                GR1.ReverseY = True
                GR1.YaxisPen = System.Drawing.Pens.Black
                GR1.XaxisPen = System.Drawing.Pens.Black
                If DrawDXP = False Then
                    GR1.UseMinorGridY = True
                End If
                ' Widens the X range to at least 10 to 10000, so the reference curves are sampled
                ' over at least three decades whatever the stage stiffnesses.
                GR1.Xmax = Math.Max(GR1.Xmax, 10000)
                GR1.Xmin = 10
            End If
            '
            ' draw graph   
            If DrawMyAxes = True Then
                Try
                    ' Each safety factor runs in its own Try, so one failing curve does not stop
                    ' the others; maxdp goes in as Htemp.
                    Call DrawCloughFS_new(graph, mywidth, myheight, GR1, 1.1, MyI, maxdp, DrawDXP, MyXo, MyYo, 40, 120)
                Catch ex As Exception

                End Try
                Try
                    Call DrawCloughFS_new(graph, mywidth, myheight, GR1, 1.4, MyI, maxdp, DrawDXP, MyXo, MyYo, 40, 120)
                Catch ex As Exception
                End Try
                Try
                    Call DrawCloughFS_new(graph, mywidth, myheight, GR1, 2.0, MyI, maxdp, DrawDXP, MyXo, MyYo, 40, 120)
                Catch ex As Exception
                End Try
            End If
            Try
                ' EI_Stiff > 0 was required when collecting, so Kstiff(0) is positive whenever
                ' stCount >= 0; every kept stage becomes a point, but the legend shows only the FS
                ' of the first kept stage.
                If Kstiff(0) >= 0 Then
                    If DrawDXP = True Then
                        Dim mycurve As New correlationControl.GraphCurve("FS " & Math.Round(FScloughZ(0), 2), System.Drawing.Color.Red, Kstiff, DXCLOUGH)
                        mycurve.Symbol = ZedGraph.SymbolType.Circle
                        graph.addCurve(mycurve)
                    Else
                        Dim mycurve As New correlationControl.GraphCurve("FS " & Math.Round(FScloughZ(0), 2), System.Drawing.Color.Red, Kstiff, XCloughDisp)
                        mycurve.Symbol = ZedGraph.SymbolType.Circle
                        graph.addCurve(mycurve)

                    End If

                End If
            Catch ex As Exception
            End Try

        End If

    End Sub


    ''' <summary>
    ''' Builds one reference curve for safety factor FS by sampling CloughEQ at stiffness 10, 20,
    ''' ..., 90, 100, 200, ... up to MyG.Xmax, nine points per decade. Only results that, once
    ''' scaled, lie within MyG.Ymin to MyG.Ymax are kept. Results stay in percent unless DrawDXP is
    ''' False, when they are scaled by Htemp / 100 and a unit factor, and the curve is added only if
    ''' it has two or more points.
    ''' </summary>
    Public Sub DrawCloughFS_new(ByRef graph As CorrelationValuePicker, ByRef MyWidth As Integer, ByRef MyHeight As Integer, ByRef MyG As MODgraphs.GraphSetting, ByRef FS As Double, ByRef MyI As MODprojectInfo.ProjectInformation, ByRef Htemp As Double, ByRef DrawDXP As Boolean, ByRef MyXo As Integer, ByRef MyYo As Integer, ByRef Xsp As Integer, ByRef Ysp As Integer)
        Dim DY() As Double
        Dim K() As Double
        Dim dystring As Double
        Dim Kstring As Double
        Dim j As Integer, incr As Double
        Dim ydisptrans As Double
        Dim lim As Integer
        Dim k1 As Integer, k2 As Integer
        Dim istart As Integer

        incr = 10
        ydisptrans = 1 ' no transformation
        ' In length mode with Htemp = 40 and UnitSystem 1, ydisptrans = 40 / 100 * 12 = 4.8 per
        ' percent; UnitSystem 2 or more uses MyI.ConvLD in place of 12, and below 1 no unit factor
        ' applies.
        If DrawDXP = False Then
            ydisptrans = Htemp / 100       ' transform % to in 
            Select Case MyI.UnitSystem
                Case 1
                    ydisptrans = ydisptrans * 12
                Case Is >= 2
                    ydisptrans = ydisptrans * MyI.ConvLD
            End Select
        End If

        lim = -1
        Kstring = 10
        incr = 10
        istart = 1
        ' When the percent axis tops out at 1, FS 1.4 and 1.1 get one fixed first point, at 43 and
        ' 202, and sampling then starts at 50 and 300 instead of 10. These fixed points skip the
        ' Ymin to Ymax test.
        If DrawDXP = True Then
            ' Select Case compares FS exactly, which matches because Draw_Clough_new passes the
            ' literals 1.1 and 1.4.
            Select Case FS
                Case Is = 1.4
                    If MyG.Ymax = 1 Then ' fs 1.4 used for these
                        lim += 1
                        Kstring = 43
                        dystring = CloughEQ(Kstring, FS) * ydisptrans
                        ReDim Preserve K(lim)
                        ReDim Preserve DY(lim)
                        K(lim) = Kstring
                        DY(lim) = dystring
                        Kstring = 50
                        incr = 10
                        ' istart 5 with incr 10 continues 50, 60, 70, 80, 90 and then reaches 100
                        ' for the next decade.
                        istart = 5
                    End If
                Case Is = 1.1
                    If MyG.Ymax = 1 Then
                        lim += 1
                        Kstring = 202
                        dystring = CloughEQ(Kstring, FS) * ydisptrans
                        ReDim Preserve K(lim)
                        ReDim Preserve DY(lim)
                        K(lim) = Kstring
                        DY(lim) = dystring
                        Kstring = 300
                        incr = 100
                        ' istart 3 with incr 100 continues 300 to 900, then reaches 1000 with incr
                        ' 1000.
                        istart = 3
                    End If
            End Select
        End If

        ' Each pass covers one decade: nine steps of incr from istart, then incr grows tenfold;
        ' from 10 the passes give 10 to 90, 100 to 900 and 1000 to 9000.
        While Kstring <= MyG.Xmax

            For j = istart To 9
                ' Exit While leaves both loops at once when the next stiffness passes Xmax.
                If Kstring > MyG.Xmax Then
                    Exit While
                End If
                dystring = CloughEQ(Kstring, FS) * ydisptrans
                ' Points outside the Y range are skipped but sampling continues, so a curve can
                ' begin part way along the X axis.
                If dystring <= MyG.Ymax And dystring >= MyG.Ymin Then
                    lim += 1
                    ReDim Preserve K(lim)
                    ReDim Preserve DY(lim)
                    K(lim) = Kstring
                    DY(lim) = dystring
                End If
                Kstring = Kstring + incr
            Next j
            incr = incr * 10
            istart = 1
        End While
        Try

            ' lim is the last filled index, so lim >= 1 means at least two points.
            If lim >= 1 Then
                Dim mycurve As New correlationControl.GraphCurve("FS " & Math.Round(FS, 2), Color.Black, K, DY)
                graph.addCurve(mycurve)
            End If
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Plots five cost totals against stage index, one curve each: total, wall, supports (Ctb plus
    ''' Cstruts plus Cslabs), dewatering and excavation. The Y scale is sized from the last stage's
    ''' total cost only.
    ''' </summary>
    Public Sub Draw_TotalCostGraph_vs_STage_new(ByRef graph As CorrelationValuePicker, ByRef ST() As ModMain.Stage, ByRef C As MOD_COST.COST, ByRef MyWidth As Integer, ByRef MyHeight As Integer, ByRef MyXo As Integer, ByRef MyYo As Integer, ByRef Xsp As Integer, ByRef Ysp As Integer)
        Const ns As Integer = 4
        ' ni is the last stage index, so each per-stage array holds ni + 1 entries and the X
        ' values run 0 to ni.
        Dim ni As Integer = ST.GetUpperBound(0)
        Dim i As Integer, dbl As Double
        Dim dii(ni) As Double
        Dim yii(4, ni) As Double

        For i = 0 To ni      'Get outputs
            dii(i) = i
            yii(0, i) = ST(i).Cost_S.C_Total
            yii(1, i) = ST(i).Cost_S.Cwall
            dbl = ST(i).Cost_S.Ctb
            dbl += ST(i).Cost_S.Cstruts
            dbl += ST(i).Cost_S.Cslabs
            yii(2, i) = dbl
            yii(3, i) = ST(i).Cost_S.Cwtr_T
            yii(4, i) = ST(i).Cost_S.CexcT
        Next i

        Dim MyDS(ns) As MODgraphs.DataSeriesSettings
        Dim mypen As New Pen(Color.Black)
        mypen.Color = Color.Black
        mypen.Width = 1
        ' Index i of MyDS matches row i of yii; the curves below take their legend text and colour
        ' from Title and ForeColor.
        For i = 0 To ns
            MyDS(i).MarkSize = 7
            MyDS(i).MarkStyle = i
            MyDS(i).MyPen = New Pen(Color.Black)
            MyDS(i).nData = ni

            MyDS(i).MyPen.Width = 2
            MyDS(i).ShowYvalues = True
            MyDS(i).ShowXvalues = False
            MyDS(i).AutoLine = True
            MyDS(i).BackColor = Color.Yellow
            MyDS(i).UseBackColor = True
        Next
        MyDS(0).MyPen.Width = 3
        MyDS(0).ForeColor = Color.Black
        MyDS(1).ForeColor = Color.Gray
        MyDS(2).ForeColor = Color.Red
        MyDS(3).ForeColor = Color.Blue
        MyDS(4).ForeColor = Color.Brown

        MyDS(0).Title = "Total stage cost"
        MyDS(1).Title = "Wall cost"
        MyDS(2).Title = "Total support cost"
        MyDS(3).Title = "Total dewatering cost"
        MyDS(4).Title = "Total excavation cost"

        MyDS(0).MyPen.Color = Color.Black
        MyDS(1).MyPen.Color = Color.Gray
        MyDS(2).MyPen.Color = Color.Red
        MyDS(3).MyPen.Color = Color.Blue
        MyDS(4).MyPen.Color = Color.Brown
        Dim incr As Double
        Dim j As Integer
        Try
            Dim Gset As MODgraphs.GraphSetting

            Gset.ReverseY = True
            Gset.ReverseX = False

            Gset.CrossX_Y = 0
            Gset.CrossY_X = 0
            Gset.LegendLocate = 0
            Gset.MajorGridPenX = New Pen(Color.Black)
            Gset.MinorGridPenY = New Pen(Color.LightGray)
            Gset.MajorGridPenY = New Pen(Color.Black)
            Gset.MinorGridPenX = New Pen(Color.LightGray)
            Gset.MajorGridPenX.Color = Color.DarkGray
            Gset.MajorGridPenY.Color = Color.DarkGray
            Gset.MajorGridX = 1
            Gset.MinorGridPenX.Color = Color.LightGray
            Gset.MinorGridPenY.Color = Color.LightGray
            Gset.MinorGridX = 1
            Gset.TickSizeX = 10
            Gset.TickSizeY = 10
            Gset.ShowLegend = True
            Gset.UseAutoScale = True
            Gset.UseMajorGridX = True
            Gset.UseMajorGridY = True
            Gset.UseMinorGridY = True
            Gset.UseMinorTickY = False
            Gset.UseMinorGridX = False
            Gset.UseMinorTickY = False
            Gset.XaxisPen = New Pen(Color.Black)
            Gset.YaxisPen = New Pen(Color.Black)
            Gset.XaxisPen.Color = Color.Black
            Gset.YaxisPen.Color = Color.Black
            Gset.Xmax = ni + 1
            Gset.Xmin = 0
            Gset.Xtitle = "Stage Number"
            ' Falls back to a blank title if reading C.CUR.DES throws, for example when a member
            ' on that path is Nothing.
            Try
                Gset.Ytitle = C.CUR.DES.ToString
            Catch ex As Exception
                Gset.Ytitle = " "
            End Try
            Gset.Ymin = 0

            ' Provisional top: the last total rounded down to a multiple of 10; it stands only
            ' when no decade below matches.
            Gset.Ymax = Int(yii(0, ni) / 10) * 10

            dbl = yii(0, ni)
            ' incr is the power of ten for the last total's decade, from 10 up to 10,000,000;
            ' totals below 0 or above 100,000,000 leave it at 0.
            If dbl >= 0 And dbl <= 100 Then incr = 10
            If dbl > 100 And dbl <= 1000 Then incr = 100
            If dbl > 1000 And dbl <= 10000 Then incr = 1000
            If dbl > 10000 And dbl <= 100000 Then incr = 10000
            If dbl > 100000 And dbl <= 1000000 Then incr = 100000
            If dbl > 1000000 And dbl <= 10000000 Then incr = 1000000
            If dbl > 10000000 And dbl <= 100000000 Then incr = 10000000

            If incr > 0 Then
                ' Math.Round rounds halves to even, so a total of 3500 gives Round(4.5) = 4 and
                ' Ymax 4000, while 3700 gives 5 and Ymax 5000.
                Gset.Ymax = (Math.Round(dbl / incr + 1, 0)) * incr
                Gset.MajorGridY = incr
                Gset.MinorGridY = incr / 2
            Else
                ' With no decade match, the grid is a tenth of the provisional Ymax.
                Gset.MajorGridY = (Gset.Ymax / 10)
                Gset.MinorGridY = (Gset.MajorGridY / 2)
            End If
            ' A zero top is replaced by 100 so the axis keeps a range.
            If Gset.Ymax = 0 Then Gset.Ymax = 100
            Try
                ' A failure in scaling is ignored and the curves are still added.
                Call MODgraphs.SetDrawingScales(Gset, MyWidth, MyHeight, Xsp, Ysp)
            Catch ex As Exception
            End Try
            ' yvs is refilled from row j of yii before each curve is built, and dii gives all five
            ' curves the same X values.
            Dim yvs(ni) As Double
            For j = 0 To 4
                For i = 0 To ni
                    yvs(i) = yii(j, i)
                Next
                Dim mycurve As New correlationControl.GraphCurve(MyDS(j).Title, MyDS(j).ForeColor, dii, yvs)
                graph.addCurve(mycurve)
            Next
            ' The chart's Y axis title is a dollar sign whatever Ytitle was read into Gset.
            graph.GraphTitle = "COST ESTIMATION SUMMARY VS. EXCAVATION STAGE"
            graph.XAxisTitle = "Stage Number"
            graph.YAxisTitle = "$"
        Catch ex As Exception

        End Try
    End Sub

End Module
