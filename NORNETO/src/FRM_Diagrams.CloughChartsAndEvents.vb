' Redraws a diagram form whenever a list or drop-down changes, and plots stage stiffness against
' displacement on a logarithmic stiffness axis. Each handler follows the same pattern: refresh any
' dependent lists, clear the graph, then call addGraphs with the current diagram and type text.
' addClough takes one point from each qualifying stage. When asked, it sizes the axes and draws
' reference curves for factors of safety 1.1, 1.4 and 2.0 through addCloughFS, then adds the stage
' points as one red curve. The shared curveWidth field carries line width from addClough into
' addCloughFS and the stage curve.
Imports System.Math
Imports System.Windows.Forms

Partial Public Class FRM_Diagrams
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' initialized is set only after updateMainPanel, so listStages_ItemChecked ignores check
    ''' events raised before the form has finished loading.
    ''' </summary>
    Private Sub FRM_Diagrams_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        updateMainPanel(nSEC)
        initialized = True
    End Sub

    ''' <summary>
    ''' A new diagram changes which types and elements apply, so both lists are rebuilt before the
    ''' redraw.
    ''' </summary>
    Private Sub boxDiagram_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles boxDiagram.SelectedIndexChanged

        updateTypes()
        updateElements()
        clearGraph()
        addGraphs(graph, boxDiagram.Text, boxType.Text, 1.0)
    End Sub

    Private Sub boxType_SelectedIndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles boxType.SelectedIndexChanged

        ' The stage list is disabled for two of the types and for one diagram; the graph is
        ' redrawn either way.
        If boxType.Text = lstr(2308) Or boxType.Text = lstr(2309) Or boxDiagram.Text = lstr(2302) Then
            listStages.Enabled = False
        Else
            listStages.Enabled = True
        End If

        clearGraph()

        addGraphs(graph, boxDiagram.Text, boxType.Text, 1.0)
    End Sub

    Private Sub listStages_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles listStages.ItemChecked

        ' Check changes are copied into stCheck only after load; the redraw below runs regardless.
        If initialized Then stCheck(e.Item.Index) = e.Item.Checked

        clearGraph()
        addGraphs(graph, boxDiagram.Text, boxType.Text, 1.0)
    End Sub

    Private Sub listElements_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles listElements.ItemChecked
        clearGraph()
        addGraphs(graph, boxDiagram.Text, boxType.Text, 1.0)
    End Sub

    ''' <summary>
    ''' The section choice changes the available stages and elements, so stages and then elements
    ''' are refreshed before the graph is rebuilt.
    ''' </summary>
    Private Sub listDesignSections_ItemChecked(ByVal sender As Object, ByVal e As System.Windows.Forms.ItemCheckedEventArgs) Handles listDesignSections.ItemChecked

        updateStages()
        updateElements()
        clearGraph()
        addGraphs(graph, boxDiagram.Text, boxType.Text, 1.0)
    End Sub

    Private Sub graph_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles graph.MouseUp

        clearGraph()
        addGraphs(graph, boxDiagram.Text, boxType.Text, 1.0)
    End Sub

    ''' <summary>
    ''' The graph is cleared and rebuilt on every paint, not just when a selection changes.
    ''' </summary>
    Private Sub graph_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles graph.Paint

        clearGraph()
        addGraphs(graph, boxDiagram.Text, boxType.Text, 1.0)
    End Sub

    ''' <summary>
    ''' Keeps stages that are flagged for the Clough calculation, already calculated and have
    ''' positive EI_Stiff. Stiffness goes on the x axis; the y axis shows DX_CloughP when DrawDXP is
    ''' set, otherwise DX_Clough. With DrawMyAxes it also sets GR1's ranges, grids and titles and
    ''' draws the three reference curves; otherwise only the stage curve is added. MyInfo picks the
    ''' unit system for the axis title, while MyI supplies UnitD and the conversion used by the
    ''' reference curves.
    ''' </summary>
    Private Sub addClough(ByRef graph As correlationControl.CorrelationValuePicker, ByRef ST() As Stage, ByRef MyI As ProjectInformation, ByRef DrawDXP As Boolean, ByRef GR1 As GraphSetting, ByRef DrawMyAxes As Boolean, ByRef MyInfo As ProjectInformation)

        Dim i As Integer
        Dim k As Integer
        Dim coun As Integer
        Dim maxV As Double, maxD As Double
        Dim scaX As Double = GR1.ScaleX
        Dim scaY As Double = GR1.ScaleY
        Dim Cnt As Integer
        Dim X() As Double, XD() As Double, XD2() As Double
        Dim F() As Double
        Dim H As Double

        For k = 0 To ST.GetUpperBound(0)

            coun = ST(k).SurfaceL.GetUpperBound(0)
            ' H is the largest height difference across stages between the last point of SurfaceL
            ' and the first point of SurfaceR; addCloughFS uses it to turn percent ratios into
            ' lengths.
            H = Max(H, Abs(ST(k).SurfaceL(coun).Y - ST(k).SurfaceR(0).Y))
        Next

        Cnt = -1

        For i = 0 To ST.GetUpperBound(0)

            If ST(i).Clough_Calculate Then
                If ST(i).Clough_IsCalculated Then
                    If ST(i).EI_Stiff > 0 Then
                        ' Cnt is the last filled index, so it stays -1 when no stage qualifies.
                        Cnt += 1
                        ReDim Preserve X(Cnt)
                        ReDim Preserve XD(Cnt)
                        ReDim Preserve XD2(Cnt)
                        ReDim Preserve F(Cnt)
                        X(Cnt) = ST(i).DX_Clough
                        XD(Cnt) = ST(i).DX_CloughP
                        XD2(Cnt) = ST(i).EI_Stiff
                        F(Cnt) = ST(i).FS_Clouph
                    End If
                End If
            End If
        Next
        ' The log x axis is set even when there is nothing to plot.
        graph.GraphControl.GraphPane.XAxis.Type = ZedGraph.AxisType.Log

        If Cnt < 0 Then Exit Sub

        If DrawMyAxes Then
            DefaultSlurryFSGraphSettings(GR1, 0, Cnt)

            GR1.Xtitle = lstr(2048)
            With GR1
                .LogScaleX = True
                .ReverseY = True
                .UseMinorGridY = False
            End With
            maxV = XD2(0)
            If DrawDXP Then
                maxD = XD(0)
            Else
                maxD = X(0)
            End If

            For i = 0 To Cnt
                maxV = Max(maxV, XD2(i))
                If DrawDXP Then
                    maxD = Max(maxD, XD(i))
                Else
                    maxD = Max(X(i), maxD)
                End If
            Next
            GR1.Xmax = maxV
            GR1.Xmin = 0
            GR1.Ymin = 0

            If DrawDXP Then
                ' The largest percent is rounded down and one is added, with a floor of 1. For
                ' example, maxD 2.3 gives 3, which falls between 2 and 5 and so gets grids of 1
                ' and 0.2. maxD 0.4 gives 1, with grids of 0.1 and 0.05.
                GR1.Ymax = Int(maxD / 1) * 1 + 1
                GR1.Ymax = Max(GR1.Ymax, 1.0)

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
                Select Case MyInfo.UnitSystem
                    Case 1
                        GR1.Ytitle = "dx (in)"
                        GR1.MajorGridY = 1
                        GR1.MinorGridY = 0.25
                        If maxD > 10 Then
                            GR1.MajorGridY = 5
                            GR1.MinorGridY = 1
                        End If

                    Case Is >= 2
                        GR1.Ytitle = "dx" & " (" & MyI.UnitD & ")"
                        GR1.MajorGridY = 2
                        GR1.MinorGridY = 0.5
                        If maxD > 20 Then
                            GR1.MajorGridY = 10
                            GR1.MinorGridY = 2
                        End If
                End Select

                ' Ymax is the next major-grid step above maxD. In unit system 1 with maxD 12, the
                ' major grid is 5 and Int(2.4) is 2, so Ymax = 10 + 5 = 15.
                GR1.Ymax = Int(maxD / GR1.MajorGridY) * GR1.MajorGridY + GR1.MajorGridY
            End If

            GR1.Ymin = 0
            GR1.ReverseY = True

            If Not DrawDXP Then GR1.UseMinorGridY = True

            ' The Xmin of 0 set earlier is replaced by 10 for the log axis, and Xmax is raised to
            ' at least 10,000.
            GR1.Xmax = Max(GR1.Xmax, 1.0E+04)
            GR1.Xmin = 1.0E+01
        End If

        If DrawMyAxes Then

            ' FS 1.1 is drawn thickest and 2.0 thinnest; curveWidth is left at 1, which the stage
            ' curve then uses.
            curveWidth = 3

            addCloughFS(graph, GR1, 1.1, MyI, H, DrawDXP)

            curveWidth = 2

            addCloughFS(graph, GR1, 1.4, MyI, H, DrawDXP)

            curveWidth = 1

            addCloughFS(graph, GR1, 2.0, MyI, H, DrawDXP)

        End If

        If XD2(0) >= 0 Then
            If DrawDXP Then
                Dim c As correlationControl.GraphCurve
                ' The legend label shows only the first kept stage's factor of safety, though
                ' every kept stage is in the curve.
                c = New correlationControl.GraphCurve("FS " & Math.Round(F(0), 2), Color.Red, XD2, XD)
                c.Symbol = ZedGraph.SymbolType.Circle
                c.Width = CType(curveWidth, Single)
                graph.addCurve(c)

            Else
                Dim c As correlationControl.GraphCurve
                c = New correlationControl.GraphCurve("FS " & Math.Round(F(0), 2), Color.Red, XD2, X)
                c.Symbol = ZedGraph.SymbolType.Circle
                c.Width = CType(curveWidth, Single)
                graph.addCurve(c)
            End If
        End If

    End Sub

    ''' <summary>
    ''' Samples CloughEQ at the given factor of safety along the x axis, nine points per decade.
    ''' Points inside MyG's y range become one black curve. MyG needs Xmax, Ymin and Ymax already
    ''' set, as addClough does before calling.
    ''' </summary>
    Private Sub addCloughFS(ByRef graph As correlationControl.CorrelationValuePicker, ByRef MyG As GraphSetting, ByRef FS As Double, ByRef MyI As ProjectInformation, ByRef Htemp As Double, ByRef DrawDXP As Boolean)

        Dim j As Integer
        Dim X() As Double, Y() As Double
        Dim Xp As Double, Yp As Double
        Dim MyS As Double = 1
        Dim i As Integer
        Dim StartX As Integer
        Dim jump As Double = 1.0E+1

        If Not DrawDXP Then
            ' For absolute displacement, the percent value is scaled by Htemp/100 into a length,
            ' then by 12 in unit system 1 or by ConvLD otherwise; percent plots keep MyS at 1.
            MyS = Htemp / 100
            Select Case MyI.UnitSystem
                Case 1
                    MyS = MyS * 12
                Case Is >= 2
                    MyS = MyS * MyI.ConvLD
            End Select
        End If

        j = -1

        Xp = 10
        jump = 10
        StartX = 1

        If DrawDXP Then
            Select Case FS
                Case 1.4
                    ' When the percent axis tops out at 1, FS 1.4 and 1.1 get one extra first
                    ' point, at 43 and 202, added without the range check. Sampling then starts at
                    ' 50 and 300 instead of 10.
                    If MyG.Ymax = 1 Then
                        j += 1
                        Xp = 43
                        Yp = CloughEQ(Xp, FS) * MyS
                        ReDim Preserve X(j)
                        ReDim Preserve Y(j)
                        X(j) = Xp
                        Y(j) = Yp
                        Xp = 50
                        jump = 10
                        StartX = 5
                    End If
                Case 1.1
                    If MyG.Ymax = 1 Then
                        j += 1
                        Xp = 202
                        Yp = CloughEQ(Xp, FS) * MyS
                        ReDim Preserve X(j)
                        ReDim Preserve Y(j)
                        X(j) = Xp
                        Y(j) = Yp
                        Xp = 300
                        jump = 100
                        StartX = 3
                    End If
            End Select
        End If

        ' Tracing from Xp 10: the inner loop gives 10, 20, ..., 90. jump then becomes 100, giving
        ' 100 to 900, and so on, stopping once Xp exceeds Xmax. With StartX 5 the first decade
        ' gives only 50 to 90.
        Do While Xp <= MyG.Xmax
            For i = StartX To 9
                If Xp > MyG.Xmax Then Exit Do
                Yp = CloughEQ(Xp, FS) * MyS
                ' Out-of-range points are dropped rather than clipped, so the curve starts and
                ' ends at the last sampled points inside the plot.
                If Yp <= MyG.Ymax And Yp >= MyG.Ymin Then
                    j += 1
                    ReDim Preserve X(j)
                    ReDim Preserve Y(j)
                    X(j) = Xp
                    Y(j) = Yp
                End If
                Xp += jump
            Next
            jump = jump * 10
            StartX = 1
        Loop

        ' At least two points are needed for a line; with fewer, no curve is added.
        If j < 1 Then Exit Sub

        Dim cFS As correlationControl.GraphCurve
        cFS = New correlationControl.GraphCurve("FS " & Math.Round(FS, 2), Color.Black, X, Y)
        cFS.Width = curveWidth
        graph.addCurve(cFS)

    End Sub

    Private Sub InitFormLocale()
        MOD_Localization.InitFormLocale(Me)
    End Sub

End Class
