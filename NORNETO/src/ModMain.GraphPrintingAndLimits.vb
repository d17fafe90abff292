' Prints wall result graphs for one stage onto a print page and works out the axis limits and grid
' steps for those graphs. PrintAGraph builds one series setting per selected graph and gets axis
' limits through SetGraphLIMSP. It then overrides axis direction, pens and minor ticks, and draws
' the axes. For each selected graph code it turns the wall's per-node arrays for stage MyN into
' point lists against elevation, then prints those series and the legend. SetGraphLIMS handles the
' same graph codes 0 to 7: it picks unit-dependent titles and grid steps, tracks the extremes of
' the plotted values, and rounds them outward to whole major steps.
Imports CBIOS4NET

Partial Module ModMain

#Region "PRINT GRAPHS"

    ''' <summary>
    ''' Draws every graph listed in GRI.IncludedGR on one shared set of axes for stage MyN, with
    ''' each graph plotting a wall quantity (X) against node elevation EL (Y), and ends with a
    ''' legend.
    ''' </summary>
    Public Function PrintAGraph(ByRef MyW As Wall, ByVal MyN As Integer, ByRef GRI As MOD_Reports.Graph_I, ByVal MyXo As Integer, ByVal MyYo As Integer, ByVal MyWidth As Integer, ByVal MyHeight As Integer, ByRef ev As System.Drawing.Printing.PrintPageEventArgs, ByRef DS As MOD_DesignSections.DesignSection)
        Dim X(MyW.Nd) As Double, Y(MyW.Nd) As Double
        Dim k As Integer, NG As Integer
        Dim GS As MODgraphs.GraphSetting
        Dim DSS() As MODgraphs.DataSeriesSettings
        Dim Xd(MyW.Nd * 2 + 2) As Double, Yd(MyW.Nd * 2 + 2) As Double, i As Integer
        ' Takes a local copy of the Show_MinMax setting that decides whether point values are
        ' labelled for each series.
        Dim ShowPointsValues As Boolean = Show_MinMax

        ' Moves the origin 50 units right; the shifted value is used for the axes, every series
        ' and the legend alike.
        MyXo = MyXo + 50
        ' At this point NG holds the upper bound of the selected-graph list, so DSS gets one entry
        ' per selected graph and DSS(k) stays paired with IncludedGR(k). NG is later reused as a
        ' node index, which is safe because DSS has already been sized.
        NG = GRI.IncludedGR.GetUpperBound(0)
        Try

            ReDim DSS(NG)
            ' k has not been assigned yet and still holds its default of 0.
            Call SetGraphDataSettings(k, DSS, MyN, GRI, DS)

            Call SetGraphLIMSP(MyW, MyN, GRI, GS, DS.MyInfo)
            ' These settings come after the limits call, so they take precedence over any values
            ' it put in GS for direction, axis pens and minor ticks.
            GS.ReverseX = False
            GS.ReverseY = True
            GS.XaxisPen = New System.Drawing.Pen(System.Drawing.Color.Black)
            GS.YaxisPen = New System.Drawing.Pen(System.Drawing.Color.Black)
            GS.XaxisPen.Width = 1
            GS.YaxisPen.Width = 1
            GS.UseMinorTickX = True
            GS.UseMinorTickY = True

            ' Axes are drawn once, before any series, so every selected graph shares the same
            ' scale in GS.
            Call PrintGraphAxes(True, MyXo, MyYo, MyWidth, MyHeight, GS, ev)

            ' Each selected graph code picks its own data. Pressure-like codes (0, 1, 2, 5 and 7)
            ' give two points per node at the same elevation, so the line steps sideways at each
            ' node.
            For k = 0 To GRI.IncludedGR.GetUpperBound(0)

                'PLOT                 
                Select Case GRI.IncludedGR(k)
                    Case 0 'PRESSURE ON WALL
                        ' For Nd = 3, i runs 0, 2, 4, 6, which gives NG = 0..3 and fills Xd/Yd
                        ' indices 0..7. Because i is always even, i / 2 is a whole number before
                        ' it is stored in the Integer NG.
                        For i = 0 To 2 * MyW.Nd Step 2
                            NG = i / 2
                            Xd(i) = -Math.Round((MyW.SpLI(NG).R(MyN) + MyW.WpresL(NG, MyN)), 3)
                            Yd(i) = MyW.EL(NG)
                            Xd(i + 1) = -Math.Round((MyW.SpLJ(NG).R(MyN) + MyW.WpresL(NG, MyN)), 3)
                            Yd(i + 1) = MyW.EL(NG)
                        Next
                        Call PrintDataSeries(True, MyXo, MyYo, MyWidth, MyHeight, DSS(k), GS, Xd, Yd, 2 * MyW.Nd, ev)
                        If ShowPointsValues = True Then
                            Call DrawDataSeries_ChangeValsP(ev, MyXo, MyYo, DSS(k), GS, Xd, Yd, 2 * MyW.Nd, 3, True, MyWidth, MyHeight)
                        End If

                        ' The same Xd/Yd buffers are refilled for the right side, so the left
                        ' series has to be printed before this loop overwrites it.
                        For i = 0 To 2 * MyW.Nd Step 2
                            NG = i / 2
                            Xd(i) = Math.Round((MyW.SpRI(NG).R(MyN) + MyW.WpresR(NG, MyN)), 3)
                            Yd(i) = MyW.EL(NG)
                            Xd(i + 1) = Math.Round((MyW.SpRJ(NG).R(MyN) + MyW.WpresR(NG, MyN)), 3)
                            Yd(i + 1) = MyW.EL(NG)
                        Next
                        Call PrintDataSeries(True, MyXo, MyYo, MyWidth, MyHeight, DSS(k), GS, Xd, Yd, 2 * MyW.Nd, ev)
                        If ShowPointsValues = True Then
                            Call DrawDataSeries_ChangeValsP(ev, MyXo, MyYo, DSS(k), GS, Xd, Yd, 2 * MyW.Nd, 3, True, MyWidth, MyHeight)
                        End If

                    ' Same two-sided layout as code 0, but using only the spring reactions with no
                    ' water-pressure term.
                    Case 1 'PRESSURE ON WALL WITHOUT WATER PRESSURE
                        For i = 0 To 2 * MyW.Nd Step 2
                            NG = i / 2
                            Xd(i) = -Math.Round((MyW.SpLI(NG).R(MyN)), 3)
                            Yd(i) = MyW.EL(NG)
                            Xd(i + 1) = -Math.Round((MyW.SpLJ(NG).R(MyN)), 3)
                            Yd(i + 1) = MyW.EL(NG)
                        Next
                        Call PrintDataSeries(True, MyXo, MyYo, MyWidth, MyHeight, DSS(k), GS, Xd, Yd, 2 * MyW.Nd, ev)
                        If ShowPointsValues = True Then
                            Call DrawDataSeries_ChangeValsP(ev, MyXo, MyYo, DSS(k), GS, Xd, Yd, 2 * MyW.Nd, 3, True, MyWidth, MyHeight)
                        End If

                        For i = 0 To 2 * MyW.Nd Step 2
                            NG = i / 2
                            Xd(i) = Math.Round((MyW.SpRI(NG).R(MyN)), 3)
                            Yd(i) = MyW.EL(NG)
                            Xd(i + 1) = Math.Round((MyW.SpRJ(NG).R(MyN)), 3)
                            Yd(i + 1) = MyW.EL(NG)
                        Next

                        Call PrintDataSeries(True, MyXo, MyYo, MyWidth, MyHeight, DSS(k), GS, Xd, Yd, 2 * MyW.Nd, ev)
                        If ShowPointsValues = True Then
                            Call DrawDataSeries_ChangeValsP(ev, MyXo, MyYo, DSS(k), GS, Xd, Yd, 2 * MyW.Nd, 3, True, MyWidth, MyHeight)
                        End If
                    ' Code 2 draws a single series from QpresI/QpresJ, negated so that it plots on
                    ' the same side as the left pressures.
                    Case 2 'SPRING OFFSET PRESSURE QPres
                        For i = 0 To 2 * MyW.Nd Step 2
                            NG = i / 2
                            Xd(i) = -Math.Round((MyW.QpresI(NG, MyN)), 3)
                            Yd(i) = MyW.EL(NG)
                            Xd(i + 1) = -Math.Round((MyW.QpresJ(NG, MyN)), 3)
                            Yd(i + 1) = MyW.EL(NG)
                        Next
                        Call PrintDataSeries(True, MyXo, MyYo, MyWidth, MyHeight, DSS(k), GS, Xd, Yd, 2 * MyW.Nd, ev)
                        If ShowPointsValues = True Then
                            Call DrawDataSeries_ChangeValsP(ev, MyXo, MyYo, DSS(k), GS, Xd, Yd, 2 * MyW.Nd, 3, True, MyWidth, MyHeight)
                        End If
                    ' Code 3 draws one point per node from X/Y, first with the left water pressure
                    ' negated, then with the right water pressure kept positive.
                    Case 3 'PRESSURE ON WATER ONLY
                        For NG = 0 To MyW.Nd
                            i = NG
                            X(NG) = -Math.Round((MyW.WpresL(i, MyN)), 3)
                            Y(NG) = MyW.EL(i)
                        Next
                        Call PrintDataSeries(True, MyXo, MyYo, MyWidth, MyHeight, DSS(k), GS, X, Y, MyW.Nd, ev)
                        If ShowPointsValues = True Then
                            Call DrawDataSeries_ChangeValsP(ev, MyXo, MyYo, DSS(k), GS, X, Y, 2 * MyW.Nd, 3, True, MyWidth, MyHeight)
                        End If

                        For NG = 0 To MyW.Nd
                            i = NG
                            X(NG) = Math.Round((MyW.WpresR(i, MyN)), 3)
                            Y(NG) = MyW.EL(i)
                        Next
                        Call PrintDataSeries(True, MyXo, MyYo, MyWidth, MyHeight, DSS(k), GS, X, Y, MyW.Nd, ev)
                        If ShowPointsValues = True Then
                            Call DrawDataSeries_ChangeValsP(ev, MyXo, MyYo, DSS(k), GS, X, Y, 2 * MyW.Nd, 1, True, MyWidth, MyHeight)
                        End If
                    ' Moment per node is divided by MyW.S, rounded to 2 decimals, and negated.
                    ' SetGraphLIMS uses the same -(M/S) form when it sizes this axis.
                    Case 4 'WALL BENDING MOMENT
                        For NG = 0 To MyW.Nd
                            i = NG
                            X(NG) = -Math.Round((MyW.M(i, MyN)) / MyW.S, 2)
                            Y(NG) = MyW.EL(i)
                        Next
                        Call PrintDataSeries(True, MyXo, MyYo, MyWidth, MyHeight, DSS(k), GS, X, Y, MyW.Nd, ev)
                        If ShowPointsValues = True Then
                            Call DrawDataSeries_ChangeValsP(ev, MyXo, MyYo, DSS(k), GS, X, Y, 2 * MyW.Nd, 1, True, MyWidth, MyHeight)
                        End If
                    ' Shear values are divided by MyW.S and not negated. Each node gives its VI
                    ' then its VJ value.
                    Case 5 'WALL SHEAR
                        For i = 0 To 2 * MyW.Nd Step 2
                            NG = i / 2
                            Xd(i) = Math.Round((MyW.VI(NG, MyN)) / MyW.S, 3)
                            Yd(i) = MyW.EL(NG)

                            Xd(i + 1) = Math.Round((MyW.VJ(NG, MyN)) / MyW.S, 3)
                            Yd(i + 1) = MyW.EL(NG)
                        Next
                        ' The last loop pass (i = 2*Nd) put VI at index 2*Nd. These two lines
                        ' overwrite that point with VJ of the last node at the last node's
                        ' elevation.
                        Yd(2 * MyW.Nd) = MyW.EL(MyW.Nd)
                        Xd(2 * MyW.Nd) = Math.Round((MyW.VJ(MyW.Nd, MyN)) / MyW.S, 3)

                        Call PrintDataSeries(True, MyXo, MyYo, MyWidth, MyHeight, DSS(k), GS, Xd, Yd, 2 * MyW.Nd, ev)
                        If ShowPointsValues = True Then
                            Call DrawDataSeries_ChangeValsP(ev, MyXo, MyYo, DSS(k), GS, Xd, Yd, 2 * MyW.Nd, 1, True, MyWidth, MyHeight)
                        End If
                    ' Displacement dx is plotted unscaled and unnegated, rounded to 2 decimals,
                    ' one point per node.
                    Case 6 'WALL DISPLACEMENTS
                        For NG = 0 To MyW.Nd
                            i = NG
                            X(NG) = Math.Round((MyW.dx(i, MyN)), 2)
                            Y(NG) = MyW.EL(i)
                        Next
                        Call PrintDataSeries(True, MyXo, MyYo, MyWidth, MyHeight, DSS(k), GS, X, Y, MyW.Nd, ev)
                        If ShowPointsValues = True Then
                            Call DrawDataSeries_ChangeValsP(ev, MyXo, MyYo, DSS(k), GS, X, Y, 2 * MyW.Nd, 2, True, MyWidth, MyHeight)
                        End If
                    ' Support reactions EQI/EQJ are negated, so positive reactions plot left of
                    ' zero, matching how SetGraphLIMS negates their extent.
                    Case 7 'SUPPORT REACTS
                        For i = 0 To 2 * MyW.Nd Step 2
                            NG = i / 2
                            Xd(i) = -Math.Round((MyW.EQI(NG, MyN)), 3)
                            Yd(i) = MyW.EL(NG)
                            Xd(i + 1) = -Math.Round((MyW.EQJ(NG, MyN)), 3)
                            Yd(i + 1) = MyW.EL(NG)
                        Next

                        Call PrintDataSeries(True, MyXo, MyYo, MyWidth, MyHeight, DSS(k), GS, Xd, Yd, 2 * MyW.Nd, ev)
                        If ShowPointsValues = True Then
                            Call DrawDataSeries_ChangeValsP(ev, MyXo, MyYo, DSS(k), GS, Xd, Yd, 2 * MyW.Nd, 3, True, MyWidth, MyHeight)
                        End If
                End Select
            Next

            ' The legend is printed after all series and covers every DSS entry.
            Call PrintLegend(True, MyXo, MyYo, MyWidth, MyHeight, GS, DSS, ev)

        Catch e As Exception
            ' Any failure shows the full exception text in a message box and ends the method.
            ' Anything already drawn on the page stays there.
            MsgBox(e.ToString)
        End Try
    End Function

    ''' <summary>
    ''' Fills GS with axis limits, grid steps, pens and titles for the graphs selected in GRI at
    ''' stage MyN. Values from all selected graphs are combined, so one axis range covers them all,
    ''' while the grid steps and title come from the last graph code handled.
    ''' </summary>
    Public Sub SetGraphLIMS(ByRef MyW As Wall, ByVal MyN As Integer, ByRef GRI As MOD_Reports.Graph_I, ByRef GS As MODgraphs.GraphSetting, ByRef MyInfo As MODprojectInfo.ProjectInformation)
        Dim k As Integer, NG As Integer
        Dim Vx As Double
        Dim Vy As Double
        ' Despite their names, vmaxX tracks the left (negative) extent and ends up as Xmin, while
        ' vminX tracks the right (positive) extent and ends up as Xmax. Both start at 0, so codes
        ' that only apply Math.Max keep zero inside the range.
        Dim vmaxX As Double = 0.0#
        Dim vminX As Double = 0.0#
        Dim i As Integer, Txt As String
        'SET LIMITS FOR Y AXIS
        GS.MajorGridY = 10
        GS.MinorGridY = 2

        ' The Y limits are rounded outward to multiples of 10, with one extra step added. For Top
        ' = 23: Int(2.3) = 2, so Ymax = 30. For Top − L = −17: Int(−1.7) = −2, so Ymin = −30. The
        ' unit-specific MajorGridY set further down does not change these limits.
        GS.Ymax = Int(MyW.Top / GS.MajorGridY) * GS.MajorGridY + GS.MajorGridY
        GS.Ymin = Int((MyW.Top - MyW.L) / GS.MajorGridY) * GS.MajorGridY - GS.MajorGridY

        For k = 0 To GRI.IncludedGR.GetUpperBound(0)

            'PLOT                 
            Select Case GRI.IncludedGR(k)
                Case 0 'PRESSURE ON WALL
                    Select Case MyInfo.UnitSystem
                        Case 1 'US
                            Txt = "Pressure (ksf)"
                            GS.MajorGridX = 0.5
                            GS.MinorGridX = 0.1
                        Case 2 'SI
                            Txt = "Pressure (kPa)"
                            GS.MajorGridX = 50
                            GS.MinorGridX = 10
                    End Select

                    ' For code 0, vmaxX becomes the largest left pressure (reaction plus water)
                    ' and vminX the largest right pressure. Both are positive magnitudes; vmaxX is
                    ' negated at the end to give the left limit.
                    For i = 0 To MyW.Nd
                        NG = i

                        Vx = MyW.SpLI(NG).R(MyN) + MyW.WpresL(NG, MyN)
                        vmaxX = Math.Max(Vx, vmaxX)

                        Vx = MyW.SpLJ(NG).R(MyN) + MyW.WpresL(NG, MyN)
                        vmaxX = Math.Max(Vx, vmaxX)

                        Vy = MyW.SpRI(NG).R(MyN) + MyW.WpresR(NG, MyN)
                        vminX = Math.Max(Vy, vminX)

                        Vy = MyW.SpRJ(NG).R(MyN) + MyW.WpresR(NG, MyN)
                        vminX = Math.Max(Vy, vminX)

                    Next

                Case 1 'PRESSURE ON WALL WITHOUT WATER PRESSURE
                    Select Case MyInfo.UnitSystem
                        Case 1 'US
                            Txt = "Pressure (ksf)"
                            GS.MajorGridX = 1
                            GS.MinorGridX = 0.25
                        Case 2 'SI
                            Txt = "Pressure (kPa)"
                            GS.MajorGridX = 50
                            GS.MinorGridX = 10
                    End Select

                    For i = 0 To MyW.Nd
                        NG = i
                        Vx = MyW.SpLI(NG).R(MyN)
                        vmaxX = Math.Max(Vx, vmaxX)

                        Vx = MyW.SpLJ(NG).R(MyN)
                        vmaxX = Math.Max(Vx, vmaxX)

                        Vy = MyW.SpRI(NG).R(MyN)
                        vminX = Math.Max(Vy, vminX)

                        Vy = MyW.SpRJ(NG).R(MyN)
                        vminX = Math.Max(Vy, vminX)

                    Next
                    vminX = vminX

                    ' When the left and right extents together exceed 8 (US) or 400 (SI), a
                    ' coarser grid is used. For example, a left maximum of 5 and a right maximum
                    ' of 4 in US units sum to 9, so the major step becomes 2 and the minor step
                    ' 0.5.
                    Select Case MyInfo.UnitSystem
                        Case 1 'US
                            If Math.Abs(vminX) + Math.Abs(vmaxX) > 8 Then
                                Txt = "Pressure (ksf)"
                                GS.MajorGridX = 2
                                GS.MinorGridX = 0.5
                            End If
                        Case 2 'SI
                            If Math.Abs(vminX) + Math.Abs(vmaxX) > 400 Then
                                Txt = "Pressure (kPa)"
                                GS.MajorGridX = 100
                                GS.MinorGridX = 25
                            End If
                    End Select

                Case 2 'SPRING OFFSET PRESSURE QPres
                    Select Case MyInfo.UnitSystem
                        Case 1 'US
                            Txt = "Pressure (ksf)"
                            GS.MajorGridX = 0.5
                            GS.MinorGridX = 0.1
                        Case 2 'SI
                            Txt = "Pressure (kPa)"
                            GS.MajorGridX = 50
                            GS.MinorGridX = 10
                    End Select

                    ' The left extent uses the largest |Q|, and the right extent uses the largest
                    ' −Q, matching the negated values PrintAGraph plots for code 2.
                    For i = 0 To MyW.Nd
                        NG = i
                        Vx = MyW.QpresI(NG, MyN)
                        Vy = MyW.QpresJ(NG, MyN)
                        vmaxX = Math.Max(Math.Abs(-Vx), vmaxX)
                        vmaxX = Math.Max(Math.Abs(-Vy), vmaxX)
                        vminX = Math.Max(-Vx, vminX)
                        vminX = Math.Max(-Vy, vminX)
                    Next
                    vminX = vminX
                    Select Case MyInfo.UnitSystem
                        Case 1 'US
                            If Math.Abs(vminX) + Math.Abs(vmaxX) > 8 Then
                                Txt = "Pressure (ksf)"
                                GS.MajorGridX = 2
                                GS.MinorGridX = 0.5
                            End If
                        Case 2 'SI
                            If Math.Abs(vminX) + Math.Abs(vmaxX) > 400 Then
                                Txt = "Pressure (kPa)"
                                GS.MajorGridX = 100
                                GS.MinorGridX = 25
                            End If
                    End Select
                Case 3 'PRESSURE ON WATER ONLY
                    Select Case MyInfo.UnitSystem
                        Case 1 'US
                            Txt = "Pressure (ksf)"
                            GS.MajorGridX = 0.5
                            GS.MinorGridX = 0.1
                        Case 2 'SI
                            Txt = "Pressure (kPa)"
                            GS.MajorGridX = 50
                            GS.MinorGridX = 10
                    End Select
                    ' For code 3, the left water pressure sets the left extent and the right water
                    ' pressure sets the right extent.
                    For i = 0 To MyW.Nd
                        NG = i
                        Vx = MyW.WpresL(NG, MyN)
                        vmaxX = Math.Max(Vx, vmaxX)
                        Vy = MyW.WpresR(NG, MyN)
                        vminX = Math.Max(Vy, vminX)
                    Next
                    vminX = vminX
                    Select Case MyInfo.UnitSystem
                        Case 1 'US
                            If Math.Abs(vminX) + Math.Abs(vmaxX) > 8 Then
                                Txt = "Pressure (ksf)"
                                GS.MajorGridX = 2
                                GS.MinorGridX = 0.5
                            End If
                        Case 2 'SI
                            If Math.Abs(vminX) + Math.Abs(vmaxX) > 400 Then
                                Txt = "Pressure (kPa)"
                                GS.MajorGridX = 100
                                GS.MinorGridX = 25
                            End If
                    End Select
                Case 4 'WALL BENDING MOMENT
                    Select Case MyInfo.UnitSystem
                        Case 1 'US
                            Txt = "Wall Bending Moment (k-ft/ft)"
                            GS.MajorGridX = 50
                            GS.MinorGridX = 10
                            For i = 0 To MyW.Nd
                                NG = i
                                ' Here vmaxX takes the most negative −(M/S) and vminX the most
                                ' positive, which is the same quantity PrintAGraph plots.
                                Vx = -(MyW.M(NG, MyN) / MyW.S)
                                vmaxX = Math.Min(Vx, vmaxX)
                                vminX = Math.Max(Vx, vminX)
                            Next
                            ' With Show_Envelopes on, the stage extremes are replaced by the
                            ' wall's MmaxN/MmaxP envelope divided by S. The axis then no longer
                            ' depends on MyN, and any extent gathered from earlier graphs is
                            ' dropped.
                            If Show_Envelopes = True Then
                                vmaxX = MyW.MmaxN / MyW.S
                                vminX = MyW.MmaxP / MyW.S
                            End If
                            If vminX > 400 Or vmaxX < -400 Then
                                GS.MajorGridX = 100
                                GS.MinorGridX = 50
                            End If
                        Case 2 'SI
                            Txt = "Wall Bending Moment (kN-m/m)"
                            GS.MajorGridX = 200
                            GS.MinorGridX = 25
                            For i = 0 To MyW.Nd
                                NG = i
                                Vx = -(MyW.M(NG, MyN) / MyW.S)
                                vmaxX = Math.Min(Vx, vmaxX)
                                vminX = Math.Max(Vx, vminX)
                            Next
                            If Show_Envelopes = True Then
                                vmaxX = MyW.MmaxN / MyW.S
                                vminX = MyW.MmaxP / MyW.S
                            End If
                            If vminX > 1000 Or vmaxX < -1000 Then
                                ' The SI major step becomes a fifth of the largest moment
                                ' magnitude and the minor step a tenth. For example, a peak of
                                ' 1500 gives steps of 300 and 150.
                                GS.MajorGridX = Math.Max(Math.Abs(vminX), Math.Abs(vmaxX)) / 5
                                GS.MinorGridX = Math.Max(Math.Abs(vminX), Math.Abs(vmaxX)) / 10
                            End If
                    End Select
                    GS.UseMinorGridX = True
                    vminX = vminX
                Case 5 'WALL SHEAR
                    Select Case MyInfo.UnitSystem
                        Case 1 'US
                            Txt = "Wall Shear (k/ft)"
                            GS.MajorGridX = 10
                            GS.MinorGridX = 5
                        Case 2 'SI
                            Txt = "Wall Shear (kN/m)"
                            GS.MajorGridX = 50
                            GS.MinorGridX = 10
                    End Select
                    ' Both VJ/S and VI/S at each node go into the most negative (vmaxX) and most
                    ' positive (vminX) extent, the same values PrintAGraph plots for code 5.
                    For i = 0 To MyW.Nd
                        NG = i
                        Vx = MyW.VJ(NG, MyN) / MyW.S
                        vmaxX = Math.Min(Vx, vmaxX)
                        vminX = Math.Max(Vx, vminX)
                        Vy = MyW.VI(NG, MyN) / MyW.S
                        vmaxX = Math.Min(Vy, vmaxX)
                        vminX = Math.Max(Vy, vminX)
                    Next
                    vminX = vminX
                Case 6 'WALL DISPLACEMENTS
                    Select Case MyInfo.UnitSystem
                        Case 1 'US
                            Txt = "Lateral Wall Deflection (inch)"
                            ' Both extents start at 2 (US) or 4 (SI), replacing anything gathered
                            ' from earlier graphs. This makes the right limit reach at least that
                            ' far, and it leaves vmaxX positive when every dx is above zero; the
                            ' sign flip after the loop then turns it negative. For US values where
                            ' dx ≥ 0.1 and the largest dx is below 2, vmaxX = 0.1 becomes −0.1, so
                            ' Xmin = −1 and Xmax = 3.
                            vmaxX = 2
                            vminX = 2
                            GS.MajorGridX = 1
                            GS.MinorGridX = 0.25
                            For i = 0 To MyW.Nd
                                NG = i
                                Vx = MyW.dx(NG, MyN)
                                vmaxX = Math.Min(Vx, vmaxX)
                                vminX = Math.Max(Vx, vminX)
                            Next
                            ' Deflections beyond ±10 inches, or ±20 cm below, switch to a coarser
                            ' grid.
                            If vminX > 10 Or vmaxX < -10 Then
                                GS.MajorGridX = 5
                                GS.MinorGridX = 1
                            End If
                        Case 2 'SI
                            Txt = "Lateral Wall Deflection (cm)"
                            vmaxX = 4
                            vminX = 4
                            GS.MajorGridX = 2
                            GS.MinorGridX = 0.5
                            For i = 0 To MyW.Nd
                                NG = i
                                Vx = MyW.dx(NG, MyN)
                                vmaxX = Math.Min(Vx, vmaxX)
                                vminX = Math.Max(Vx, vminX)
                            Next
                            If vminX > 20 Or vmaxX < -20 Then
                                GS.MajorGridX = 10
                                GS.MinorGridX = 2
                            End If
                    End Select
                Case 7 'SUPPORT REACTS
                    Select Case MyInfo.UnitSystem
                        Case 1 'US
                            Txt = "Pressure (ksf)"
                            GS.MajorGridX = 0.5
                            GS.MinorGridX = 0.1
                        Case 2 'SI
                            Txt = "Pressure (kPa)"
                            GS.MajorGridX = 50
                            GS.MinorGridX = 10
                    End Select
                    For i = 0 To MyW.Nd
                        NG = i
                        Vx = MyW.EQI(NG, MyN)
                        Vy = MyW.EQJ(NG, MyN)
                        vmaxX = Math.Max(Math.Abs(Vx), vmaxX)
                        vmaxX = Math.Max(Math.Abs(Vy), vmaxX)
                        vminX = Math.Max(-Vx, vminX)
                        vminX = Math.Max(-Vy, vminX)
                    Next
                    vminX = vminX
                    vmaxX = -vmaxX
                    Select Case MyInfo.UnitSystem
                        Case 1 'US
                            If Math.Abs(vminX) + Math.Abs(vmaxX) > 8 Then
                                Txt = "Pressure (ksf)"
                                GS.MajorGridX = 2
                                GS.MinorGridX = 0.5
                            End If
                        Case 2 'SI
                            If Math.Abs(vminX) + Math.Abs(vmaxX) > 400 Then
                                Txt = "Pressure (kPa)"
                                GS.MajorGridX = 100
                                GS.MinorGridX = 25
                            End If
                    End Select
                    vminX = vminX
            End Select
        Next

        ' Makes sure the left extent is on the negative side whether a case stored it as a
        ' positive magnitude or as a signed minimum.
        If vmaxX > 0 Then vmaxX = -vmaxX

        ' Both limits are rounded outward to whole major steps plus one more step, even when they
        ' already fall on a step. With MajorGridX = 0.5, vmaxX = −1.3 gives Int(2.6) = 2 and so
        ' −1.5, while vminX = 2.2 gives Int(4.4) = 4 and so 2.5; an exact 2.0 still becomes 2.5.
        vmaxX = -Int(Math.Abs(vmaxX / GS.MajorGridX)) * GS.MajorGridX - GS.MajorGridX
        vminX = Int(vminX / GS.MajorGridX) * GS.MajorGridX + GS.MajorGridX
        GS.Xmax = vminX
        GS.Xmin = vmaxX

        ' Y grid steps and the axis title depend only on the unit system (1 = US, 2 = SI). With
        ' any other value these and Txt stay unset.
        Select Case MyInfo.UnitSystem
            Case 1 'US
                GS.MajorGridY = 10
                GS.MinorGridY = 2
                GS.Ytitle = "Z(ft)"
            Case 2 'SI
                GS.MajorGridY = 2
                GS.MinorGridY = 1
                GS.Ytitle = "Z(m)"
        End Select

        ' Fixed styling applied for every graph code. It turns minor grids and ticks off,
        ' overwriting the UseMinorGridX = True set for moments; PrintAGraph turns minor ticks back
        ' on after its own limits call.
        GS.UseAutoScale = True
        GS.MajorGridPenX = New System.Drawing.Pen(System.Drawing.Color.DarkGray)
        GS.MajorGridPenX.Width = 1
        GS.MajorGridPenY = New System.Drawing.Pen(System.Drawing.Color.LightGray)
        GS.MajorGridPenY.Width = 1
        GS.MinorGridPenX = New System.Drawing.Pen(System.Drawing.Color.LightGray)
        GS.MinorGridPenX.Width = 1
        GS.MinorGridPenY = New System.Drawing.Pen(System.Drawing.Color.DarkGray)
        GS.MinorGridPenY.Width = 1
        GS.LegendLocate = MOD_GRAPHICS.LegendLocateE.DownRight
        GS.ShowLegend = True
        GS.TickSizeX = 10
        GS.TickSizeY = 10
        GS.UseMajorGridX = True
        GS.UseMajorGridY = True
        GS.UseMajorTickX = True
        GS.UseMajorTickY = True
        GS.UseMinorGridX = False
        GS.UseMinorGridY = False
        GS.UseMinorTickX = False
        GS.UseMinorTickY = False
        ' Txt comes from the last graph code handled. If no code or unit system matched, it is
        ' Nothing and the title ends after the colon.
        GS.Xtitle = "Stage " & MyN & ": " & Txt
    End Sub

#End Region

End Module
