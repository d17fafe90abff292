' Draws excavation-cost charts and a cost table. Draw_TotalCostGraph_vs_STage plots five cost
' series per stage against the stage index on a caller-supplied Graphics.
' Draw_TotalCostGraph_vs_Time first draws the stage duration bars, which yield the
' StartDate–EndDate window. It then turns stage end dates into day offsets, passes each series
' through SetGraphStageDates_And_Costs, and plots the series, with the tracked actual expenses
' added when asked. Both graphs fill a GraphSetting and DataSeriesSettings, choose the Y range
' from the last total by power-of-ten brackets, and release their pens through
' DisposeCostGraphPens. Draw_ExcavationCostTable fills a string grid of one stage's excavation
' costs and hands it to DrawTable.
Imports System.Drawing.Drawing2D
Imports NORNETO.Support_Beam_MOD
Imports NORNETO.MOD_VARIABLES
Imports NORNETO.ModCosts
Imports NORNETO.ModMain
Imports NORNETO.MOD_DrawBMPs
Imports NORNETO.MOD_COST
Imports NORNETO.MODprojectInfo
Imports NORNETO.MOD_DiaphramWalls
Imports NORNETO.MOD_ProjectManagement
Imports System.Math

Partial Module MOD_COST

    ''' <summary>
    ''' Plots total, wall, support, dewatering and excavation cost for each stage, with the stage
    ''' index as X. The Graphics belongs to the caller and is not disposed here.
    ''' </summary>
    Sub Draw_TotalCostGraph_vs_STage(ByRef g As Graphics, ByRef ST() As Stage, ByRef C As COST, ByRef MyWidth As Integer, ByRef MyHeight As Integer, ByRef MyXo As Integer, ByRef MyYo As Integer, ByRef Xsp As Integer, ByRef Ysp As Integer)


        Dim i As Integer
        ' nPoints is the upper bound, not the count, so every array below has one slot per stage
        ' (0..nPoints), and the same upper bound is passed as nData.
        Dim nPoints As Integer = ST.GetUpperBound(0)
        Dim xi As Double
        Dim Xp(nPoints) As Double
        Dim Yp(4, nPoints) As Double
        Dim AD() As DataSeriesSettings
        Dim BP As Pen
        Dim GS As GraphSetting

        'Read Cost
        For i = 0 To nPoints
            Xp(i) = i
            Yp(0, i) = ST(i).Cost_S.C_Total
            Yp(1, i) = ST(i).Cost_S.Cwall
            ' Support cost is the sum of three parts, e.g. Ctb 100 + Cstruts 50 + Cslabs 25 gives
            ' 175.
            xi = ST(i).Cost_S.Ctb
            xi = xi + ST(i).Cost_S.Cstruts
            xi = xi + ST(i).Cost_S.Cslabs
            Yp(2, i) = xi
            Yp(3, i) = ST(i).Cost_S.Cwtr_T
            Yp(4, i) = ST(i).Cost_S.CexcT
        Next

        ReDim AD(4)
        BP = New Pen(Color.Black)
        BP.Color = Color.Black
        BP.Width = 1

        For i = 0 To 4
            AD(i).MarkSize = 7
            ' Using the loop index as MarkStyle gives each of the five series a different marker.
            AD(i).MarkStyle = i
            ' Each series owns its own pen, and all five are disposed after drawing.
            AD(i).MyPen = New Pen(Color.Black) 'set for later use
            AD(i).nData = nPoints
            AD(i).MyPen.Width = 2
            AD(i).ShowYvalues = True
            AD(i).ShowXvalues = False
            AD(i).AutoLine = True
            AD(i).BackColor = Color.Yellow
            AD(i).UseBackColor = True
        Next i

        AD(0).MyPen.Width = 3
        AD(0).ForeColor = Color.Black
        AD(1).ForeColor = Color.Gray
        AD(2).ForeColor = Color.Red
        AD(3).ForeColor = Color.Blue
        AD(4).ForeColor = Color.Brown
        AD(0).Title = "Total stage cost"
        AD(1).Title = "Wall cost"
        AD(2).Title = "Total support cost"
        AD(3).Title = "Total dewatering cost"
        AD(4).Title = "Total excavation cost"

        AD(0).MyPen.Color = Color.Black
        AD(1).MyPen.Color = Color.Gray
        AD(2).MyPen.Color = Color.Red
        AD(3).MyPen.Color = Color.Blue
        AD(4).MyPen.Color = Color.Brown

        'Now Set for and Draw the Data Series

        With GS
            Dim xf As Double
            Try
                .ReverseY = True
                .ReverseX = False
                .CrossX_Y = 0
                .CrossY_X = 0
                .LegendLocate = 0
                .MajorGridPenX = New Pen(Color.Black)
                .MinorGridPenY = New Pen(Color.LightGray)
                .MajorGridPenY = New Pen(Color.Black)
                .MinorGridPenX = New Pen(Color.LightGray)
                .MajorGridPenX.Color = Color.DarkGray
                .MajorGridPenY.Color = Color.DarkGray
                .MajorGridX = 1.0
                .MinorGridPenX.Color = Color.LightGray
                .MinorGridPenY.Color = Color.LightGray
                .MinorGridX = 1.0
                .TickSizeX = 10
                .TickSizeY = 10
                .ShowLegend = True
                .UseAutoScale = True
                .UseMajorGridX = True
                .UseMajorGridY = True
                .UseMinorGridY = True
                .UseMinorTickY = False
                .UseMinorGridX = False

                .UseMinorTickY = False

                .XaxisPen = New Pen(Color.Black)
                .YaxisPen = New Pen(Color.Black)
                .XaxisPen.Color = Color.Black
                .YaxisPen.Color = Color.Black
                ' One extra unit past the last stage index leaves room for the final point and its
                ' label.
                .Xmax = nPoints + 1
                .Xmin = 0
                .Xtitle = "Stage Number"

                Try
                    ' A missing currency object drops into the Catch and leaves a blank Y title.
                    .Ytitle = C.CUR.DES.ToString
                Catch ex As Exception
                    .Ytitle = " "
                End Try


                .Ymin = 0
                ' This floor-to-tens value is kept only when the bracket tests below find no step,
                ' i.e. for a negative total or one above 100,000,000.
                .Ymax = Int(Yp(0, nPoints) / 10) * 10
                xi = Yp(0, nPoints)
                ' The last stage's total picks a power-of-ten step. For 4321 the step is 1000,
                ' Ymax = Round(4.321 + 1) × 1000 = 5000, the major grid is 1000 and the minor grid
                ' 500. Math.Round rounds halves to even, so 1500 gives Round(2.5) = 2 and Ymax
                ' 2000.
                If xi >= 0 And xi <= 100 Then xf = 10
                If xi > 100 And xi <= 1000 Then xf = 100
                If xi > 1000 And xi <= 10000 Then xf = 1000
                If xi > 10000 And xi <= 100000 Then xf = 10000
                If xi > 100000 And xi <= 1000000 Then xf = 100000
                If xi > 1000000 And xi <= 10000000 Then xf = 1000000
                If xi > 10000000 And xi <= 100000000 Then xf = 10000000
                If xf > 0 Then
                    .Ymax = Math.Round((xi / xf) + 1, 0) * xf
                    .MajorGridY = xf
                    .MinorGridY = xf / 2
                Else
                    .MajorGridY = .Ymax / 10
                    .MinorGridY = .MajorGridY / 2
                End If
                ' Guards an all-zero cost set so the Y range is never empty.
                If .Ymax = 0 Then .Ymax = 100

                Try
                    ' Scales are derived from the available width and height. A failure here is
                    ' swallowed and drawing goes on with whatever scales GS holds.
                    SetDrawingScales(GS, MyWidth, MyHeight, Xsp, Ysp)
                Catch ex As Exception

                End Try

                'Draw the axes
                Try
                    ' The same 120, 100 origin offset goes to the axes, each series and the
                    ' legend, so they stay aligned. Changing one without the others shifts the
                    ' curves off the grid.
                    DrawGraphAxes(g, 120, 100, GS, MyFontMedium, MyFontMedium)
                Catch ex As Exception

                End Try

                'Now Set for and Draw the Data Series

                Dim ySeries(nPoints) As Double
                ' ySeries is reused as a buffer: row j of Yp is copied into it before each series
                ' is drawn.
                For j = 0 To 4

                    For i = 0 To nPoints
                        ySeries(i) = Yp(j, i)
                    Next i
                    DrawDataSeries(g, 120, 100, AD(j), GS, Xp, ySeries, nPoints, MyFontMedium)
                Next j


                'Draw the Legend
                DrawLegend(g, 120, 100, GS, AD, MyWidth, MyHeight)

                Dim T As String
                Dim MyF As Font
                Dim MyF2 As Font
                Dim FB As SolidBrush
                T = "COST ESTIMATION SUMMARY VS. EXCAVATION STAGE"
                MyF = New Font("Arial", 14.0!, FontStyle.Bold)
                MyF2 = New Font("Arial", 10.0!, FontStyle.Bold)
                FB = New SolidBrush(Color.Black)
                ' Centres the title by shifting about 6 pixels per character. The 44-character
                ' title moves 264 pixels left of the midpoint.
                g.DrawString(T, MyF, FB, MyXo + (MyWidth / 2) - (T.Length * 6), 10.0!)
                T = "PROJECT: " & GeneralInfo.Name
                ' City and state always come from the first DEEP_COST entry.
                T = T & " , City: " & DEEP_COST(0).CityCST.City
                T = T & " , State: " & DEEP_COST(0).StateDes
                g.DrawString(T, MyF2, FB, MyXo + (MyWidth / 2) - (T.Length * 3.5), 30.0!)
                MyF.Dispose()
                MyF2.Dispose()
                FB.Dispose()

            Catch ex As Exception

            End Try

        End With

        ' Runs after the With block, outside the Try, so pens are released even if drawing failed
        ' partway. Nothing entries are skipped.
        DisposeCostGraphPens(BP, GS.MajorGridPenX, GS.MinorGridPenX, GS.MajorGridPenY, GS.MinorGridPenY, GS.XaxisPen, GS.YaxisPen)
        For i = 0 To 4
            DisposeCostGraphPens(AD(i).MyPen)
        Next i

    End Sub

    ''' <summary>
    ''' Disposes any number of pens in one call and ignores Nothing, so pens that were never created
    ''' do no harm.
    ''' </summary>
    Private Sub DisposeCostGraphPens(ByVal ParamArray pens() As Pen)
        For Each p As Pen In pens
            If p IsNot Nothing Then p.Dispose()
        Next
    End Sub

    ''' <summary>
    ''' Plots cumulative cost curves against construction days, optionally with actual expenses from
    ''' EXPT. It creates and disposes its own Graphics on the late-bound target, and needs target to
    ''' expose CreateGraphics, Width and Height.
    ''' </summary>
    Public Sub Draw_TotalCostGraph_vs_Time(ByRef target As Object, ByRef ST() As Stage, ByRef EXPT As ExpenseTracking, ByRef C As COST, ByVal ShowExpenseTrack As Boolean)

        Dim g As Graphics = target.creategraphics
        Dim maxWidth As Integer
        Dim MaxHeight As Integer
        Dim stageIndex As Integer 'Stages Looper
        ' StageCount is a true count, so Xp and Yp get StageCount + 1 slots: slot 0 is a zero-cost
        ' starting point and slots 1..StageCount are the stage ends.
        Dim StageCount As Integer = ST.GetUpperBound(0) + 1
        Dim i, j As Integer
        Dim xi As Double
        Dim Xp(StageCount) As Double
        Dim Yp(4, StageCount) As Double

        Dim maxHeightWithoutGraph As Integer
        Dim maxWidthWithoutGraph As Integer

        Dim xPos As Integer 'for the chart
        Dim yPos As Integer 'for the chart

        Dim Xoffset As Integer
        Dim RightMargin As Integer

        Dim StartDate As Date
        Dim EndDate As Date

        maxWidthWithoutGraph = 60
        maxHeightWithoutGraph = 80
        RightMargin = 100
        Xoffset = 60

        ' The graph width is the target width less a 60-pixel offset.
        maxWidth = target.Width + (-Xoffset)
        ' Height is reserved below the chart for the duration bars: 80 px, 20 px per stage after
        ' the first, and another 80 px. With 4 stages and a height of 700: 700 − (80 + 60 + 80) =
        ' 480.
        MaxHeight = target.Height - (maxHeightWithoutGraph + ((ST.GetUpperBound(0) * 20) + 80))

        'method set's the row height
        Draw_StageDurationBars(target, ST, EXPT, ShowExpenseTrack, maxWidthWithoutGraph, MaxHeight, maxWidth, target.Height, True, StartDate, EndDate)

        ' Starting at −1 makes stageIndex + 1 address slot 0 for the starting point.
        stageIndex = -1


        'Read Cost
        Xp(stageIndex + 1) = ST(0).Stage_StartDate.ToOADate - StartDate.ToOADate
        ' Every curve starts at zero cost at the first stage's start date.
        Yp(0, stageIndex + 1) = 0
        Yp(1, stageIndex + 1) = 0
        Yp(2, stageIndex + 1) = 0
        Yp(3, stageIndex + 1) = 0
        Yp(4, stageIndex + 1) = 0

        For stageIndex = 0 To StageCount - 1

            ' OADate differences are in days, so X is the number of days from StartDate to the end
            ' of each stage.
            Xp(stageIndex + 1) = ST(stageIndex).Stage_EndDate.ToOADate - StartDate.ToOADate

            Yp(0, stageIndex + 1) = ST(stageIndex).Cost_S.C_Total
            Yp(1, stageIndex + 1) = ST(stageIndex).Cost_S.Cwall
            xi = ST(stageIndex).Cost_S.Ctb
            xi = xi + ST(stageIndex).Cost_S.Cstruts
            xi = xi + ST(stageIndex).Cost_S.Cslabs
            Yp(2, stageIndex + 1) = xi
            Yp(3, stageIndex + 1) = ST(stageIndex).Cost_S.Cwtr_T
            Yp(4, stageIndex + 1) = ST(stageIndex).Cost_S.CexcT
        Next

        ' Values above 100 are rounded to whole units, e.g. 1234.56 becomes 1235. Values of 100 or
        ' less keep their decimals.
        For i = 1 To StageCount
            For j = 0 To 4
                If Yp(j, i) > 100 Then
                    Yp(j, i) = Math.Round(Yp(j, i), 0)
                End If
            Next
        Next


        ' Each of the five series gets its own date and cost arrays. All five go through
        ' SetGraphStageDates_And_Costs with the same ST and StartDate.
        j = 0
        'Set the values in an array for ease
        Dim SCT(Yp.GetUpperBound(1)) As Double
        Dim SDT(Yp.GetUpperBound(1)) As Double
        For i = 0 To Yp.GetUpperBound(1)
            SCT(i) = Yp(j, i)
            SDT(i) = Xp(i)
        Next
        Call SetGraphStageDates_And_Costs(ST, StartDate, SDT, SCT)

        j = 1
        'Set the values in an array for ease
        Dim SCTWall(Yp.GetUpperBound(1)) As Double
        Dim SDTWall(Yp.GetUpperBound(1)) As Double
        For i = 0 To Yp.GetUpperBound(1)
            SCTWall(i) = Yp(j, i)
            SDTWall(i) = Xp(i)
        Next
        Call SetGraphStageDates_And_Costs(ST, StartDate, SDTWall, SCTWall)


        j = 2
        'Set the values in an array for ease
        Dim SCTSupport(Yp.GetUpperBound(1)) As Double
        Dim SDTSupport(Yp.GetUpperBound(1)) As Double
        For i = 0 To Yp.GetUpperBound(1)
            SCTSupport(i) = Yp(j, i)
            SDTSupport(i) = Xp(i)
        Next
        Call SetGraphStageDates_And_Costs(ST, StartDate, SDTSupport, SCTSupport)

        j = 3
        'Set the values in an array for ease
        Dim SCTWtr(Yp.GetUpperBound(1)) As Double
        Dim SDTWtr(Yp.GetUpperBound(1)) As Double
        For i = 0 To Yp.GetUpperBound(1)
            SCTWtr(i) = Yp(j, i)
            SDTWtr(i) = Xp(i)
        Next
        Call SetGraphStageDates_And_Costs(ST, StartDate, SDTWtr, SCTWtr)


        j = 4
        'Set the values in an array for ease
        Dim SCTExcavation(Yp.GetUpperBound(1)) As Double
        Dim SDTExcavation(Yp.GetUpperBound(1)) As Double
        For i = 0 To Yp.GetUpperBound(1)
            SCTExcavation(i) = Yp(j, i)
            SDTExcavation(i) = Xp(i)
        Next
        Call SetGraphStageDates_And_Costs(ST, StartDate, SDTExcavation, SCTExcavation)

        'Reset ReSort the data so that date are in order.

        Dim arraySize As Integer = SDT.GetUpperBound(0)
        ' ReDim without Preserve clears Xp and Yp, which are rebuilt from the per-series arrays.
        ' Only SDT supplies X for all five series, and arraySize is read from SDT after its call.
        ReDim Xp(arraySize)
        ReDim Yp(4, arraySize)

        For i = 0 To arraySize
            Xp(i) = SDT(i) 'SDT contains the correct dats for all lines
            Yp(0, i) = SCT(i) 'Total stage cost
            Yp(1, i) = SCTWall(i) 'Wall cost
            Yp(2, i) = SCTSupport(i) 'Support cost
            Yp(3, i) = SCTWtr(i) 'Dewatering cost
            Yp(4, i) = SCTExcavation(i) 'Excavation cost
        Next


        ' Six settings entries: the five estimates at 0–4 and the actual-expense line at 5.
        Dim AD(5) As DataSeriesSettings
        Dim BP As New Pen(Color.Black)
        BP.Color = Color.Black
        BP.Width = 1

        For i = 0 To 5
            AD(i).MarkSize = 7
            AD(i).MarkStyle = i
            AD(i).MyPen = New Pen(Color.Black) 'set for later use
            AD(i).nData = StageCount
            AD(i).MyPen.Width = 2
            AD(i).ShowYvalues = True
            AD(i).ShowXvalues = False
            AD(i).AutoLine = True
            AD(i).BackColor = Color.Yellow
            AD(i).UseBackColor = True
        Next i

        AD(0).MyPen.Width = 3
        AD(0).ForeColor = Color.Black
        AD(1).ForeColor = Color.Gray
        AD(2).ForeColor = Color.DarkGray
        AD(3).ForeColor = Color.Blue
        AD(4).ForeColor = Color.Brown
        AD(5).ForeColor = Color.Red
        AD(0).Title = "Est. Total stage cost"
        AD(1).Title = "Est. Wall cost"
        AD(2).Title = "Est. Total support cost"
        AD(3).Title = "Est. Total dewatering cost"
        AD(4).Title = "Est. Total excavation cost"
        AD(5).Title = "Actual Expenses"

        AD(0).MyPen.Color = Color.Black
        AD(1).MyPen.Color = Color.Gray
        AD(2).MyPen.Color = Color.DarkGray
        AD(3).MyPen.Color = Color.Blue
        AD(4).MyPen.Color = Color.Brown
        AD(5).MyPen.Color = Color.Red

        'Allow specific stroke based upon the data ShowExpenseTracking
        AD(5).MyPen.Width = 3
        ' The expense line is drawn thicker and without value labels.
        AD(5).ShowYvalues = False

        'Determine
        Dim expectedCost As Double
        Dim MaxCostIndex As Integer
        Dim TotalCost As Double
        Dim GS As GraphSetting

        'Now Set for and Draw the Data Series

        With GS
            Dim xf As Double
            Try
                .ReverseY = True
                .ReverseX = False
                .CrossX_Y = 0
                .CrossY_X = 0
                .LegendLocate = 0
                .MajorGridPenX = New Pen(Color.Black)
                .MinorGridPenY = New Pen(Color.LightGray)
                .MajorGridPenY = New Pen(Color.Black)
                .MinorGridPenX = New Pen(Color.LightGray)
                .MajorGridPenX.Color = Color.DarkGray
                .MajorGridPenY.Color = Color.DarkGray
                .MajorGridX = 1.0
                .MinorGridPenX.Color = Color.LightGray
                .MinorGridPenY.Color = Color.LightGray
                .MinorGridX = 1.0
                .TickSizeX = 10
                .TickSizeY = 10
                .ShowLegend = True
                ' Auto scaling is off because ScaleX and ScaleY are set directly below instead of
                ' through SetDrawingScales.
                .UseAutoScale = False
                .UseMajorGridX = True
                .UseMajorGridY = True
                .UseMinorGridY = True
                .UseMinorTickY = False
                .UseMinorGridX = True

                .UseMinorTickY = True

                .XaxisPen = New Pen(Color.Black)
                .YaxisPen = New Pen(Color.Black)
                .XaxisPen.Color = Color.Black
                .YaxisPen.Color = Color.Black

                'Use the end of expense tracking for the final date on the graph
                .Xmax = EndDate.ToOADate - ST(0).Stage_StartDate.ToOADate
                ' Both axis limits are measured from the first stage's start date, while the data
                ' X values are measured from StartDate. xPos below makes up the difference.
                .Xmin = StartDate.ToOADate - ST(0).Stage_StartDate.ToOADate
                .Xtitle = "Construction Days"
                Try
                    ' A window of 100 days or more gets grid lines every 100 and 10 days, e.g. 240
                    ' days. A shorter window gets lines every 10 and 5 days.
                    If EndDate.ToOADate - StartDate.ToOADate >= 100 Then
                        .MajorGridX = 100
                        .MinorGridX = 10
                    Else
                        .MajorGridX = 10
                        .MinorGridX = 5
                    End If
                Catch ex As Exception
                End Try

                Try
                    .Ytitle = C.CUR.DES.ToString
                Catch ex As Exception
                    .Ytitle = " "
                End Try

                arraySize = Yp.GetUpperBound(1)
                Try

                    ' With tracking shown, the Y range must cover the larger of the last estimated
                    ' total and the last tracked total. For 80,000 and 95,000: xf = 95,000, step
                    ' 10,000, Ymax = Round(10.5) × 10,000 = 100,000. A missing or empty
                    ' EXPT.TotalCost throws and falls back to the estimate only.
                    If ShowExpenseTrack Then

                        'Determine the max
                        MaxCostIndex = EXPT.TotalCost.GetUpperBound(0)
                        expectedCost = EXPT.TotalCost(MaxCostIndex)
                        .Ymin = 0
                        .Ymax = Int(Max(Yp(0, arraySize), expectedCost) / 10) * 10
                        xf = Max(Yp(0, arraySize), expectedCost)
                    Else

                        .Ymin = 0
                        .Ymax = Int(Yp(0, arraySize) / 10) * 10
                        xf = Yp(0, arraySize)

                    End If

                Catch ex As Exception
                    .Ymin = 0
                    .Ymax = Int(Yp(0, arraySize) / 10) * 10
                    xf = Yp(0, arraySize)

                End Try

                ' TotalCost holds the grid step chosen from xf's bracket, using the same brackets
                ' as the stage graph.
                If xf >= 0 And xf <= 100 Then TotalCost = 10
                If xf > 100 And xf <= 1000 Then TotalCost = 100
                If xf > 1000 And xf <= 10000 Then TotalCost = 1000
                If xf > 10000 And xf <= 100000 Then TotalCost = 10000
                If xf > 100000 And xf <= 1000000 Then TotalCost = 100000
                If xf > 1000000 And xf <= 10000000 Then TotalCost = 1000000
                If xf > 10000000 And xf <= 100000000 Then TotalCost = 10000000

                If TotalCost > 0 Then
                    .Ymax = System.Math.Round((xf / TotalCost) + 1, 0) * TotalCost
                    .MajorGridY = TotalCost
                    .MinorGridY = TotalCost / 2
                Else
                    .MajorGridY = .Ymax / 10
                    .MinorGridY = .MajorGridY / 2
                End If
                If .Ymax = 0 Then .Ymax = 100

                ' Pixels per day are the plot width less both margins divided by the day span. For
                ' example, (1140 − 60 − 100) / 245 days = 4 px per day.
                .ScaleX = (maxWidth - maxWidthWithoutGraph - RightMargin) / (EndDate.ToOADate - StartDate.ToOADate)
                ' Pixels per currency unit: the chart height less the top offset and 20 px, over
                ' the Y range.
                .ScaleY = (MaxHeight - maxHeightWithoutGraph - 20) / (.Ymax - .Ymin)

                ' Converts the first X value, in days from StartDate, into a pixel shift added to
                ' each series origin. With Xp(0) = 5 and ScaleX = 4 it is −20.
                xPos = CInt(-Xp(0) * .ScaleX)

                'Draw the axes
                Try
                    DrawGraphAxes(g, maxWidthWithoutGraph + RightMargin, maxHeightWithoutGraph, GS, MyFontMedium, MyFontMedium)
                Catch ex As Exception

                End Try

                yPos = CInt(maxWidthWithoutGraph + RightMargin + (.Xmax - .Xmin) * .ScaleX + 5)

                arraySize = Yp.GetUpperBound(1)
                Dim ySeries(arraySize) As Double

                'Now Set for and Draw the Data Series
                For j = 0 To 4

                    For i = 0 To arraySize
                        ySeries(i) = Yp(j, i)
                    Next i
                    ' xPos is added only to the series origin. The axes and legend use the
                    ' unshifted origin.
                    DrawDataSeries(g, maxWidthWithoutGraph + RightMargin + xPos, maxHeightWithoutGraph, AD(j), GS, Xp, ySeries, arraySize, MyFontMedium)
                Next j


                If ShowExpenseTrack Then
                    Dim xExpenseDate(MaxCostIndex) As Double
                    Dim yExpenseAmount(MaxCostIndex) As Double

                    'set the values in an array for ease
                    For Index = 0 To MaxCostIndex
                        ' Expense dates use the same StartDate reference as the estimates, and
                        ' amounts are rounded to whole units.
                        xExpenseDate(Index) = EXPT.Dates(Index).ToOADate - StartDate.ToOADate
                        yExpenseAmount(Index) = Math.Round(EXPT.TotalCost(Index), 0)
                    Next
                    DrawDataSeries(g, maxWidthWithoutGraph + RightMargin + xPos, maxHeightWithoutGraph, AD(5), GS, xExpenseDate, yExpenseAmount, MaxCostIndex, MyFontMedium)
                End If


                'Draw the Legend
                If Not ShowExpenseTrack Then
                    ' When expenses are hidden, the sixth pen is disposed before ReDim Preserve
                    ' drops it, because the later dispose loop only reaches the bounds left in AD.
                    DisposeCostGraphPens(AD(5).MyPen)
                    ReDim Preserve AD(4)
                End If
                ' The legend is placed 20 px inside the plot origin, and only the entries still in
                ' AD appear.
                DrawLegendAtXY(g, maxWidthWithoutGraph + RightMargin, maxHeightWithoutGraph, GS, AD, maxWidthWithoutGraph + RightMargin + 20, maxHeightWithoutGraph + 20)

                Dim T As String
                Dim MyF As Font
                Dim MyF2 As Font
                Dim FB As SolidBrush
                T = "COST ESTIMATION SUMMARY VS. EXCAVATION STAGE"
                MyF = New Font("Arial", 14.0!, FontStyle.Bold)
                MyF2 = New Font("Arial", 10.0!, FontStyle.Bold)
                FB = New SolidBrush(Color.Black)
                ' Centred on the target width, using the same 6-pixels-per-character estimate.
                g.DrawString(T, MyF, FB, (target.Width / 2) - (T.Length * 6), 10.0!)
                T = "PROJECT: " & GeneralInfo.Name
                T = T & " , City: " & DEEP_COST(0).CityCST.City
                T = T & " , State: " & DEEP_COST(0).StateDes
                g.DrawString(T, MyF2, FB, (target.Width / 2) - (T.Length * 3.5), 30.0!)
                MyF.Dispose()
                MyF2.Dispose()
                FB.Dispose()

            Catch ex As Exception

            End Try

        End With

        DisposeCostGraphPens(BP, GS.MajorGridPenX, GS.MinorGridPenX, GS.MajorGridPenY, GS.MinorGridPenY, GS.XaxisPen, GS.YaxisPen)
        For i = 0 To AD.GetUpperBound(0)
            DisposeCostGraphPens(AD(i).MyPen)
        Next i
        ' The Graphics was created in this method, so it is released here.
        g.Dispose()

    End Sub


    ''' <summary>
    ''' Builds a 7-column, 9-row string table, indexed TB(column, row), for one stage: a header row,
    ''' a currency row, six cost items and a total row. Numbers are rounded to one decimal and
    ''' converted to text on assignment.
    ''' </summary>
    Sub Draw_ExcavationCostTable(ByRef target As Object,
                                 ByRef MyN As Integer,
                                 ByRef SC As StageCost,
                                 ByRef C As COST,
                                 ByVal MyXo As Integer,
                                 ByVal MyYo As Integer,
                                 ByRef MyI As ProjectInformation)

        Dim TB(6, 8) As String
        Dim m As Integer
        Dim MyCode As String
        Dim MyCap As String
        ' UnitSystem 1 gives cubic yards and 2 gives cubic metres. Any other value leaves MyCode
        ' Nothing in the unit column.
        Select Case MyI.UnitSystem
            Case 1
                MyCode = "C.Y"
            Case 2
                MyCode = "m3"
        End Select

        MyCap = "Excavation Costs Stage " & MyN
        TB(0, 0) = "Item"
        TB(1, 0) = "Unit"
        TB(2, 0) = "Quantity"
        TB(3, 0) = "Material"
        TB(4, 0) = "Labor"
        TB(5, 0) = "Total Stage"
        TB(6, 0) = "Cumulative Cost"

        m = 1

        TB(0, m) = "Description"
        TB(1, m) = " - "
        TB(2, m) = " "
        TB(3, m) = "Cost (" & C.CUR.DES & ")"
        TB(4, m) = "Cost (" & C.CUR.DES & ")"
        TB(5, m) = "Cost (" & C.CUR.DES & ")"
        TB(6, m) = "Cost (" & C.CUR.DES & ")"

        m = 2
        TB(0, m) = "Excavated Soil"
        TB(1, m) = MyCode
        ' Each item shows quantity, this stage's cost, and the running total from the field with
        ' the trailing T, e.g. 123.456 shows as "123.5".
        TB(2, m) = Math.Round(SC.Vexc_Soil, 1)
        TB(3, m) = " - "
        TB(4, m) = Math.Round(SC.Cexc_Soil, 1)
        TB(5, m) = Math.Round(SC.Cexc_Soil, 1)
        TB(6, m) = Math.Round(SC.Cexc_SoilT, 1)

        m = 3
        TB(0, m) = "Excavated Rock"
        TB(1, m) = MyCode
        TB(2, m) = Math.Round(SC.Vexc_Rock, 1)
        TB(3, m) = " - "
        TB(4, m) = Math.Round(SC.Cexc_Rock, 1)
        TB(5, m) = Math.Round(SC.Cexc_Rock, 1)
        TB(6, m) = Math.Round(SC.Cexc_RockT, 1)

        m = 4
        TB(0, m) = "Backilling Soil"
        TB(1, m) = MyCode
        TB(2, m) = Math.Round(SC.Vexc_Back, 1)
        ' Only backfilling splits material from labour. The other items put their whole cost under
        ' Labor.
        TB(3, m) = Math.Round(SC.Cexc_BackM, 1)
        TB(4, m) = Math.Round(SC.Cexc_BackI, 1)
        TB(5, m) = Math.Round(SC.Cexc_Back, 1)
        TB(6, m) = Math.Round(SC.Cexc_BackT, 1)

        m = 5
        TB(0, m) = "Soil Compaction"
        TB(1, m) = MyCode
        TB(2, m) = Math.Round(SC.Vexc_Comp, 1)
        TB(3, m) = " - "
        TB(4, m) = Math.Round(SC.Cexc_Comp, 1)
        TB(5, m) = Math.Round(SC.Cexc_Comp, 1)
        TB(6, m) = Math.Round(SC.Cexc_CompT, 1)

        m = 6
        TB(0, m) = "Add. Cost for Contaminated Soil"
        TB(1, m) = MyCode
        TB(2, m) = Math.Round(SC.Vexc_Cont, 1)
        TB(3, m) = " - "
        TB(4, m) = Math.Round(SC.Cexc_Cont, 1)
        TB(5, m) = Math.Round(SC.Cexc_Cont, 1)
        TB(6, m) = Math.Round(SC.Cexc_ContT, 1)

        m = 7
        TB(0, m) = "Hauling Costs"
        TB(1, m) = MyCode
        TB(2, m) = Math.Round(SC.Vexc_Haul, 1)
        TB(3, m) = " - "
        TB(4, m) = Math.Round(SC.Cexc_Haul, 1)
        TB(5, m) = Math.Round(SC.Cexc_Haul, 1)
        TB(6, m) = Math.Round(SC.Cexc_HaulT, 1)

        ' Incrementing from 7 puts the total in row 8, the last row TB allows.
        m = m + 1
        TB(0, m) = "Total Cost"
        TB(1, m) = " - "
        TB(2, m) = " - "
        TB(3, m) = " - "
        TB(4, m) = " - "
        TB(5, m) = Math.Round(SC.Cexc, 1)
        TB(6, m) = Math.Round(SC.CexcT, 1)

        ' The finished grid is drawn with its caption at the given origin on the target.
        DrawTable(target,
                  MyXo,
                  MyYo,
                  TB,
                  True,
                  MyCap, 10)
    End Sub


End Module
