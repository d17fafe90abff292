' Draws the printed cost pages onto a print page: estimated cost components against stage number,
' the same components against construction days with stage duration bars and optional actual
' expenses, and a table of one stage's excavation costs. Both graph routines fill
' DataSeriesSettings entries and a GraphSetting. They take a rounded y-range from the last stage's
' total cost, then call PrintGraphAxes, PrintDataSeries once per series and DrawLegendAtXYP in
' that order, so the curves are drawn over the grid. The table routine fills a string grid, hands
' it to DrawTableP and moves MyYo down by the returned value. Title lines read the project name
' from GeneralInfo and the city and state from DEEP_COST(0).
Imports ZedGraph
Imports System.Math
Imports DEEPEX

Imports System.Security.Permissions

Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports Word = Microsoft.Office.Interop.Word


Partial Module MOD_COST

    '******************************************************************************
    '                                       PRINT Graphs                           '
    '******************************************************************************
    Sub Draw_TotalCostGraph_vs_STageP(ByRef target As Printing.PrintPageEventArgs, MyWidth As Integer, MyHeight As Integer, ByRef ST() As Stage, ByRef C As COST, ByRef MyXo As Integer, ByRef MyYo As Integer)

        Dim gr As Graphics = target.Graphics
        Dim i As Integer
        ' ns is the upper bound of ST, so there are ns+1 stages and points x = 0..ns.
        Dim ns As Integer = ST.GetUpperBound(0)
        Dim maxX, maxY As Double
        Dim kount As Integer
        ' y holds five series by row (0 total, 1 wall, 2 supports, 3 dewatering, 4 excavation),
        ' with the stage index as column.
        Dim x(ns), y(4, ns) As Double
        Dim dss() As DataSeriesSettings
        Dim myPen As Pen
        Dim GSt As GraphSetting
        Dim TotCostW As Integer
        Dim NN As Integer
        Dim QQ() As Double


        For i = 0 To ns
            x(i) = i
            y(0, i) = ST(i).Cost_S.C_Total
            y(1, i) = ST(i).Cost_S.Cwall
            ' maxY is only scratch here for summing the three support items; it is overwritten
            ' with the real y-limit before scaling.
            maxY = ST(i).Cost_S.Ctb
            maxY = maxY + ST(i).Cost_S.Cstruts
            maxY = maxY + ST(i).Cost_S.Cslabs
            y(2, i) = maxY      ' total support cost
            y(3, i) = ST(i).Cost_S.Cwtr_T
            y(4, i) = ST(i).Cost_S.CexcT
        Next i


        '   types of data series to be shown 

        ReDim dss(4)        '     dss(0)...dss(4)
        myPen = New Pen(Color.Black)
        myPen.Color = Color.Black
        myPen.Width = 1

        ' All five series share mark size 7, a black pen of width 2, y labels only and a yellow
        ' label background; MarkStyle = i gives each series its own marker.
        For i = 0 To 4
            dss(i).MarkSize = 7
            dss(i).MarkStyle = i
            dss(i).MyPen = New Pen(Color.Black)
            dss(i).nData = ns
            dss(i).MyPen.Width = 2
            dss(i).ShowYvalues = True
            dss(i).ShowXvalues = False
            dss(i).AutoLine = True
            dss(i).BackColor = Color.Yellow
            dss(i).UseBackColor = True


        Next i

        ' The total series gets a heavier pen so it stands out from its components.
        dss(0).MyPen.Width = 3
        dss(0).ForeColor = Color.Black
        dss(1).ForeColor = Color.Gray
        dss(2).ForeColor = Color.Red
        dss(3).ForeColor = Color.Blue
        dss(4).ForeColor = Color.Brown


        dss(0).Title = "Total stage cost"
        dss(1).Title = "Wall cost"
        dss(2).Title = "Total support cost"
        dss(3).Title = "Total dewatering cost"
        dss(4).Title = "Total excavation cost"


        dss(0).MyPen.Color = Color.Black

        dss(1).MyPen.Color = Color.Gray
        dss(2).MyPen.Color = Color.Red
        dss(3).MyPen.Color = Color.Blue
        dss(4).MyPen.Color = Color.Brown




        Try
            With GSt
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
                .MajorGridX = 1       ' Construction Stages
                .MinorGridPenX.Color = Color.LightGray
                .MinorGridPenY.Color = Color.LightGray
                .MinorGridX = 1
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
                ' The x-range runs one past the last stage index so the last point is not on the
                ' border, e.g. ns = 4 gives 0..5.
                .Xmax = ns + 1
                .Xmin = 0
                .Xtitle = "Stage Number"

                Try
                    ' The y-axis title is the currency description; if reading it throws, the
                    ' title becomes a blank.
                    .Ytitle = C.Cur.DES.ToString
                Catch ex As Exception
                    .Ytitle = " "
                End Try

                .Ymin = 0
                ' Provisional limit, the last stage's total truncated to a multiple of ten;
                ' replaced below whenever a scale is found.
                .Ymax = Int(y(0, ns) / 10) * 10

                ' chek y-max & choose y-scale
                maxY = y(0, ns)
                Dim Yscale As Double
                ' Yscale is the power of ten bracketing maxY, from 10 up to 10^7; a negative maxY
                ' or one above 10^8 leaves it at zero.
                If maxY >= 0 And maxY <= 100 Then Yscale = 10
                If maxY > 100 And maxY <= 1000 Then Yscale = 100
                If maxY > 1000 And maxY <= 10000 Then Yscale = 1000
                If maxY > 10000 And maxY <= 100000 Then Yscale = 10000
                If maxY > 100000 And maxY <= 1000000 Then Yscale = 100000
                If maxY > 1000000 And maxY <= 10000000 Then Yscale = 1000000
                If maxY > 10000000 And maxY <= 100000000 Then Yscale = 10000000

                If Yscale > 0 Then
                    ' Rounds up to the next scale step with one step of headroom, e.g. maxY = 4300
                    ' gives Yscale = 1000, Round(5.3) = 5, Ymax = 5000.
                    .Ymax = Round(maxY / Yscale + 1, 0) * Yscale
                    .MajorGridY = Yscale
                    .MinorGridY = Yscale / 2
                Else
                    ' Fallback when no bracket matched: ten major divisions over the truncated
                    ' Ymax.
                    .MajorGridY = .Ymax / 10
                    .MinorGridY = .MajorGridY / 2
                End If
                ' Keeps a nonzero y-range when the fallback path leaves Ymax at zero.
                If .Ymax = 0 Then .Ymax = 100

            End With

            Try    ' new Modified method - 5/07
                ' Axes go down before the series so curves overlay the grid; an exception here is
                ' swallowed and plotting continues.
                Call PrintGraphAxes(True, MyXo, MyYo, MyWidth, MyHeight, GSt, target)
            Catch ex As Exception
            End Try

            ' QQ is reused for each row because PrintDataSeries takes one-dimensional values.
            ReDim QQ(ns)
            For i = 0 To 4

                ' sepp values from array 
                For kount = 0 To ns
                    QQ(kount) = y(i, kount)
                Next kount

                ' print individual data series
                Call PrintDataSeries(True, MyXo, MyYo, MyWidth, MyHeight, dss(i), GSt, x, QQ, ns, target)
            Next i


            ' show legend
            With target
                ' The legend sits 20 units inside the graph origin on both axes.
                Call DrawLegendAtXYP(target, MyXo + 20, MyYo + 20, GSt, dss, MyXo + 20, MyYo + 20, MyWidth, MyHeight)

            End With 'target
            ' Print title and mark
            Dim tt As String = "COST ESTIMATION SUMMARY VS. EXCAVATION STAGE"
            Dim FZ As New Font("Arial", 14, FontStyle.Bold)
            Dim FZ2 As New Font("Arial", 10, FontStyle.Bold)
            Dim bbr As New SolidBrush(Color.Black)
            ' The title is centred roughly by taking 3.5 units per character off half the width,
            ' 80 units above the graph origin.
            gr.DrawString(tt, FZ, bbr, (MyWidth / 2 - tt.Length * 3.5), (MyYo - 80))


            tt = "PROJECT: " + GeneralInfo.Name
            tt = tt + " , City: " + DEEP_COST(0).CityCST.City
            tt = tt + " , State: " + DEEP_COST(0).StateDes

            gr.DrawString(tt, FZ2, bbr, (MyWidth / 2 - tt.Length * 2 + 40), (MyYo - 60))
            ' These disposals run only if nothing above threw, since the outer catch skips them.
            FZ.Dispose()
            FZ2.Dispose()
            bbr.Dispose()
            myPen.Dispose()

        Catch ex As Exception
        End Try

    End Sub
    '******************************************************************************
    '                                       PRINT Graphs                           '
    '******************************************************************************
    Sub Draw_TotalCostGraph_vs_TimeP(ByRef target As Printing.PrintPageEventArgs, MyWidth As Integer, MyHeight As Integer, ByRef ST() As Stage, ByRef EXPT As ExpenseTracking, ByRef C As COST, ShowExpenseTrack As Boolean, ByRef MyXo As Integer, ByRef MyYo As Integer)

        Dim gr As Graphics = target.Graphics
        Dim ii As Integer
        ' Here ns is the stage count, one more than the upper bound, because point 0 is an added
        ' start point.
        Dim ns As Integer = ST.GetUpperBound(0) + 1
        Dim j, n0 As Integer
        Dim maxY, maxX As Double
        Dim kount As Integer
        Dim x(ns), y(4, ns) As Double

        Dim Yo As Integer
        Dim Xshift As Integer = 60
        Dim SW, DHX As Integer
        Dim dss() As DataSeriesSettings
        Dim myPen As Pen
        Dim GSt As GraphSetting
        Dim TotCostW As Integer
        Dim NN As Integer
        Dim QQ() As Double
        Dim i As Integer
        ' Xo is an extra left offset added to MyXo for the axes, the series and the legend of this
        ' graph.
        Dim Xo As Integer = 100

        ' SET X-TIME DATES AND Y-VALUES FOR ALL DATA SERIES 
        ' 

        ' modified - 5/07

        ' center graphs between MyYo and MyYo - (DHX)
        DHX = ST.GetUpperBound(0) * 20 + 80

        ' The band for the stage duration bars grows 20 units per stage, e.g. five stages give DHX
        ' = 4*20+80 = 160, and Yo is the graph's lower limit above that band.
        Yo = MyHeight - MyYo - DHX

        ' The width is narrowed by Xshift (60) before both the bars and the cost graph use it.
        MyWidth = MyWidth + 0 - Xshift

        Dim cDate1, cDate2 As Date
        ' cDate1 and cDate2 are read after this call as the start and end of the time axis, and
        ' every x value is measured in days from cDate1.
        Call Draw_StageDurationBarsP(target, ST, EXPT, ShowExpenseTrack, MyXo, Yo, MyWidth, MyHeight, True, cDate1, cDate2)


        ' STORE Cost ARRAY
        ' 
        j = -1
        ' Point 0 is the first stage's start with all costs zero; OADate differences are in days.
        x(j + 1) = ST(0).Stage_StartDate.ToOADate - cDate1.ToOADate
        y(0, j + 1) = 0
        y(1, j + 1) = 0
        y(2, j + 1) = 0
        y(3, j + 1) = 0
        y(4, j + 1) = 0


        For j = 0 To ns - 1

            ' Point j+1 is stage j's end date, e.g. an end ten days after cDate1 gives x = 10.
            x(j + 1) = ST(j).Stage_EndDate.ToOADate - cDate1.ToOADate
            y(0, j + 1) = ST(j).Cost_S.C_Total
            y(1, j + 1) = ST(j).Cost_S.Cwall
            maxY = ST(j).Cost_S.Ctb
            maxY = maxY + ST(j).Cost_S.Cstruts
            maxY = maxY + ST(j).Cost_S.Cslabs
            y(2, j + 1) = maxY      ' total support cost
            y(3, j + 1) = ST(j).Cost_S.Cwtr_T
            y(4, j + 1) = ST(j).Cost_S.CexcT

        Next j


        For j = 1 To ns
            For i = 0 To 4
                ' Values above 100 are rounded to whole units, e.g. 1234.56 becomes 1235 while
                ' 85.3 stays as is; point 0 is skipped.
                If y(i, j) > 100.0 Then y(i, j) = Round(y(i, j), 0)
            Next i
        Next j


        ' SET ONLY STAGE (Y) VALUES TO A SMALLER ARRAY, THEN SET STAGE INFO (DATES)
        ' USE SUBROUTINE  SetGraphStageDates_And_Costs()
        ' 
        i = 0
        ' Each series is copied into its own value and time pair so SetGraphStageDates_And_Costs
        ' can rework it separately; n0 equals ns here.
        n0 = y.GetUpperBound(1)
        Dim Y_values(n0), X_Time(n0) As Double

        For j = 0 To n0
            Y_values(j) = y(i, j)
            X_Time(j) = x(j)
        Next j
        ' The final arrays are sized from X_Time after these calls, so the time points left in
        ' X_Time set the plotted point count.
        Call SetGraphStageDates_And_Costs(ST, cDate1, X_Time, Y_values)

        ' STORE Cwall  ARRAY
        ' 
        i = 1
        n0 = y.GetUpperBound(1)
        Dim Cwall_values(n0), Cwall_X_Time(n0) As Double

        For j = 0 To n0
            Cwall_values(j) = y(i, j)
            Cwall_X_Time(j) = x(j)
        Next j
        Call SetGraphStageDates_And_Costs(ST, cDate1, Cwall_X_Time, Cwall_values)


        ' STORE Csupports  ARRAY
        ' 
        i = 2
        n0 = y.GetUpperBound(1)
        Dim Csupports_values(n0), Csupports_X_Time(n0) As Double

        For j = 0 To n0
            Csupports_values(j) = y(i, j)
            Csupports_X_Time(j) = x(j)
        Next j
        Call SetGraphStageDates_And_Costs(ST, cDate1, Csupports_X_Time, Csupports_values)

        ' STORE Cwtr  ARRAY
        ' 
        i = 3
        n0 = y.GetUpperBound(1)
        Dim Cwtr_values(n0), Cwtr_X_Time(n0) As Double

        For j = 0 To n0
            Cwtr_values(j) = y(i, j)
            Cwtr_X_Time(j) = x(j)
        Next j
        Call SetGraphStageDates_And_Costs(ST, cDate1, Cwtr_X_Time, Cwtr_values)

        ' STORE CEXC  ARRAY
        ' 
        i = 4
        n0 = y.GetUpperBound(1)
        Dim CEXC_values(n0), CEXC_X_Time(n0) As Double

        For j = 0 To n0
            CEXC_values(j) = y(i, j)
            CEXC_X_Time(j) = x(j)
        Next j
        Call SetGraphStageDates_And_Costs(ST, cDate1, CEXC_X_Time, CEXC_values)

        '***************************************************************************************
        ' STORE COST ARRAYS FOR GRAPH
        n0 = X_Time.GetUpperBound(0)

        ' x and y are rebuilt at the new length; each value array is read up to X_Time's bound, so
        ' each must hold at least that many entries.
        ReDim x(n0)
        ReDim y(4, n0)

        For j = 0 To n0
            x(j) = X_Time(j)

            ' store values
            y(0, j) = Y_values(j)
            y(1, j) = Cwall_values(j)
            y(2, j) = Csupports_values(j)
            y(3, j) = Cwtr_values(j)
            y(4, j) = CEXC_values(j)
        Next j


        ' Plot stage costs VS. TIME
        ' 
        '   types of data series to be shown 
        ReDim dss(5)        '     dss(0)...dss(5)
        myPen = New Pen(Color.Black)
        myPen.Color = Color.Black
        myPen.Width = 1

        For j = 0 To 5
            dss(j).MarkSize = 7
            dss(j).MarkStyle = j
            dss(j).MyPen = New Pen(Color.Black)
            dss(j).nData = ns
            dss(j).MyPen.Width = 2
            dss(j).ShowYvalues = True
            dss(j).ShowXvalues = False
            dss(j).AutoLine = True
            dss(j).BackColor = Color.Yellow
            dss(j).UseBackColor = True

        Next j

        dss(0).MyPen.Width = 3
        dss(0).ForeColor = Color.Black
        dss(1).ForeColor = Color.Gray
        dss(2).ForeColor = Color.DarkGray
        dss(3).ForeColor = Color.Blue
        dss(4).ForeColor = Color.Brown
        dss(5).ForeColor = Color.Red

        dss(0).Title = "Est. Total stage cost"
        dss(1).Title = "Est. Wall cost"
        dss(2).Title = "Est. Total support cost"
        dss(3).Title = "Est. Total dewatering cost"
        dss(4).Title = "Est. Total excavation cost"
        ' The sixth series is only for actual expenses and is drawn only when ShowExpenseTrack is
        ' set.
        dss(5).Title = "Actual Expenses"

        dss(0).MyPen.Color = Color.Black
        dss(1).MyPen.Color = Color.Gray
        dss(2).MyPen.Color = Color.DarkGray
        dss(3).MyPen.Color = Color.Blue
        dss(4).MyPen.Color = Color.Brown
        dss(5).MyPen.Color = Color.Red
        ' Expenses get a heavy line without value labels, so they read as one continuous trace.
        dss(5).MyPen.Width = 3
        dss(5).ShowYvalues = False
        Dim ii2, ii3, kdel As Integer
        Dim AvLoad, AperLoad As Double
        Dim Xstep() As Double
        Dim Xmat As Integer





        '   types of data series to be shown 

        Try

            With GSt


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
                .MajorGridX = 1     ' time days
                .MinorGridPenX.Color = Color.LightGray
                .MinorGridPenY.Color = Color.LightGray
                .MinorGridX = 1
                .TickSizeX = 10
                .TickSizeY = 10
                .ShowLegend = True
                ' Autoscale is off because ScaleX and ScaleY are computed explicitly below.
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

                ' CONSTRUCTION DAYS

                .Xmax = cDate2.ToOADate - ST(0).Stage_StartDate.ToOADate
                .Xmin = cDate1.ToOADate - ST(0).Stage_StartDate.ToOADate
                .Xtitle = "Construction Days"


                Try

                    ' Spans of 100 days or more get 100-day major and 10-day minor grid lines;
                    ' shorter spans get 10 and 5.
                    If (cDate2.ToOADate - cDate1.ToOADate) >= 100 Then
                        .MajorGridX = 100
                        .MinorGridX = 10
                    Else
                        .MajorGridX = 10
                        .MinorGridX = 5
                    End If


                Catch ex As Exception
                End Try
                Try

                    .Ytitle = C.Cur.DES.ToString
                Catch ex As Exception
                    .Ytitle = " "
                End Try


                ' midified 08/11

                n0 = y.GetUpperBound(1)

                Try
                    If ShowExpenseTrack Then


                        ' kdel is the last expense index; its TotalCost is taken as the top
                        ' expense value, and the y-limit covers the greater of it and the final
                        ' estimated total.
                        kdel = EXPT.TotalCost.GetUpperBound(0)
                        maxY = EXPT.TotalCost(kdel)
                        .Ymin = 0
                        .Ymax = Int(Math.Max(y(0, n0), maxY) / 10) * 10
                        maxY = Math.Max(y(0, n0), maxY)


                    Else

                        .Ymin = 0
                        .Ymax = Int(y(0, n0) / 10) * 10
                        ' chek y-max & choose y-scale
                        maxY = y(0, n0)

                    End If


                Catch ex As Exception
                    ' If the expense arrays cannot be read, the range falls back to the estimated
                    ' total alone.
                    .Ymin = 0
                    .Ymax = Int(y(0, n0) / 10) * 10
                    ' chek y-max & choose y-scale
                    maxY = y(0, n0)

                End Try

                Dim Yscale As Double
                If maxY >= 0 And maxY <= 100 Then Yscale = 10
                If maxY > 100 And maxY <= 1000 Then Yscale = 100
                If maxY > 1000 And maxY <= 10000 Then Yscale = 1000
                If maxY > 10000 And maxY <= 100000 Then Yscale = 10000
                If maxY > 100000 And maxY <= 1000000 Then Yscale = 100000
                If maxY > 1000000 And maxY <= 10000000 Then Yscale = 1000000
                If maxY > 10000000 And maxY <= 100000000 Then Yscale = 10000000
                If Yscale > 0 Then
                    .Ymax = Round(maxY / Yscale + 1, 0) * Yscale
                    .MajorGridY = Yscale
                    .MinorGridY = Yscale / 2
                Else
                    .MajorGridY = .Ymax / 10
                    .MinorGridY = .MajorGridY / 2
                End If

                If .Ymax = 0 Then .Ymax = 100
                '  Define ScaleX  ScaleY
                '
                .ScaleX = (MyWidth - MyXo - Xo) / (cDate2.ToOADate - cDate1.ToOADate)
                ' Pixels per cost unit over the height between MyYo and the bar band, less a
                ' 20-unit margin.
                .ScaleY = (Yo - MyYo - 20) / (.Ymax - GSt.Ymin)

            End With

            ' modified 
            ' 
            Dim Xc As Integer = -x(0) * GSt.ScaleX
            Try
                ' The axes start at MyXo + Xo, matching the origin used for the series and the
                ' legend.
                Call PrintGraphAxes(False, MyXo + Xo, MyYo, MyWidth, MyHeight, GSt, target)
            Catch ex As Exception
            End Try
            Dim bbr2 As New SolidBrush(Color.White)
            Dim xc3 As Integer = (MyXo + Xo) + (GSt.Xmax - GSt.Xmin) * GSt.ScaleX + 5
            Dim xp1, yp1 As Integer

            Dim QX(n0) As Double
            dss(0).ShowYvalues = True
            dss(0).ShowXvalues = False


            For i = 0 To 4

                ' sepp values from array 
                For kount = 0 To n0
                    QX(kount) = y(i, kount)

                Next kount

                ' print individual data series
                Call PrintDataSeries(False, MyXo + Xo + Xc, MyYo, MyWidth, MyHeight, dss(i), GSt, x, QX, n0, target)
            Next i
            ' Draw actual expenses --------------------------------------------------------------------- x

            If ShowExpenseTrack Then


                ' modified  8/11
                ' 
                ReDim Xstep(kdel)
                ReDim QQ(kdel)
                For ii = 0 To kdel

                    ' Expense dates use the same cDate1 origin as the cost points, so both traces
                    ' share the time axis; costs are rounded to whole units.
                    Xstep(ii) = EXPT.Dates(ii).ToOADate - cDate1.ToOADate
                    QQ(ii) = Math.Round(EXPT.TotalCost(ii), 0)

                Next ii
                Call PrintDataSeries(False, MyXo + Xo + Xc, MyYo, MyWidth, MyHeight, dss(5), GSt, Xstep, QQ, kdel, target)


            End If

            ' show legend
            With target
                ' The legend is anchored 20 units inside the shifted origin.
                Call DrawLegendAtXYP(target, MyXo + Xo, MyYo, GSt, dss, MyXo + Xo + 20, MyYo + 20, MyWidth, MyHeight)


            End With

            ' Print title and mark
            Dim tt As String = "COST ESTIMATION SUMMARY VS. TIME"
            Dim FZ As New Font("Arial", 14, FontStyle.Bold)
            Dim FZ2 As New Font("Arial", 10, FontStyle.Bold)
            Dim bbr As New SolidBrush(Color.Black)
            ' The title is centred the same way as on the stage graph, 80 units above MyYo.
            gr.DrawString(tt, FZ, bbr, (MyWidth / 2 - tt.Length * 3.5), (MyYo - 80))

            tt = "PROJECT: " + GeneralInfo.Name
            tt = tt + " , City: " + DEEP_COST(0).CityCST.City
            tt = tt + " , State: " + DEEP_COST(0).StateDes

            gr.DrawString(tt, FZ2, bbr, (MyWidth / 2 - tt.Length * 2), (MyYo - 60))
            ' These disposals are skipped if anything above threw, as the outer catch does
            ' nothing.
            FZ.Dispose()
            FZ2.Dispose()
            bbr.Dispose()
            bbr2.Dispose()
            myPen.Dispose()


        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Builds a string grid of one stage's excavation costs and draws it at MyXo, MyYo.
    ''' </summary>
    Public Sub Draw_ExcavationCostTableP(ByRef target As Printing.PrintPageEventArgs, ByRef MyFontSize As Integer, MyWidth As Integer, MyHeight As Integer, ByRef MyN As Integer, ByRef SC As StageCost, ByRef C As COST, MyXo As Integer, ByRef MyYo As Integer, ByRef MyI As ProjectInformation)

        Dim i As Integer
        ' ss is indexed (column, row): seven columns from Item to Cumulative Cost and rows 0 to 8.
        Dim ss(6, 8), UnitString As String

        ' Any unit system other than English or SI leaves UnitString unset.
        Select Case MyI.UnitSystem

            Case UnitSys.English
                UnitString = "C.Y"
            Case UnitSys.SI
                UnitString = "m3"
        End Select


        Dim tt As String = "Excavation Costs" + " Stage " + CStr(MyN)




        ss(0, 0) = "Item"
        ss(1, 0) = "Unit"
        ss(2, 0) = "Quantity"
        ss(3, 0) = "Material"
        ss(4, 0) = "Labor"
        ss(5, 0) = "Total Stage"
        ss(6, 0) = "Cumulative Cost"


        i = 1
        ss(0, i) = "Description"
        ss(1, i) = " - "
        ss(2, i) = " "

        ' The four cost columns carry the currency description in their second header row.
        ss(3, i) = "Cost (" + C.Cur.DES + ")"

        ss(4, i) = "Cost (" + C.Cur.DES + ")"
        ss(5, i) = "Cost (" + C.Cur.DES + ")"
        ss(6, i) = "Cost (" + C.Cur.DES + ")"

        i = 2
        ss(0, i) = "Excavated Soil"
        ss(1, i) = UnitString
        ' Quantities and costs are rounded to one decimal, e.g. 12.345 becomes 12.3.
        ss(2, i) = CStr(Round(SC.Vexc_Soil, 1))

        ' Only backfilling has a material cost; for the other items the labor figure is repeated
        ' as the stage total.
        ss(3, i) = " - "
        ss(4, i) = CStr(Round(SC.Cexc_Soil, 1))
        ss(5, i) = CStr(Round(SC.Cexc_Soil, 1))
        ' The last column takes the T-suffixed field of each item rather than the stage figure.
        ss(6, i) = CStr(Round(SC.Cexc_SoilT, 1))

        i = 3
        ss(0, i) = "Excavated Rock"
        ss(1, i) = UnitString
        ss(2, i) = CStr(Round(SC.Vexc_Rock, 1))
        ss(3, i) = " - "
        ss(4, i) = CStr(Round(SC.Cexc_Rock, 1))
        ss(5, i) = CStr(Round(SC.Cexc_Rock, 1))
        ss(6, i) = CStr(Round(SC.Cexc_RockT, 1))

        i = 4
        ss(0, i) = "Backilling Soil"
        ss(1, i) = UnitString
        ss(2, i) = CStr(Round(SC.Vexc_Back, 1))
        ss(3, i) = CStr(Round(SC.Cexc_BackM, 1))
        ss(4, i) = CStr(Round(SC.Cexc_BackI, 1))
        ss(5, i) = CStr(Round(SC.Cexc_Back, 1))
        ss(6, i) = CStr(Round(SC.Cexc_BackT, 1))

        i = 5
        ss(0, i) = "Soil Compaction"
        ss(1, i) = UnitString
        ss(2, i) = CStr(Round(SC.Vexc_Comp, 1))
        ss(3, i) = " - "
        ss(4, i) = CStr(Round(SC.Cexc_Comp, 1))
        ss(5, i) = CStr(Round(SC.Cexc_Comp, 1))
        ss(6, i) = CStr(Round(SC.Cexc_CompT, 1))

        i = 6
        ss(0, i) = "Add. Cost for Contaminated Soil"
        ss(1, i) = UnitString
        ss(2, i) = CStr(Round(SC.Vexc_Cont, 1))
        ss(3, i) = " - "
        ss(4, i) = CStr(Round(SC.Cexc_Cont, 1))
        ss(5, i) = CStr(Round(SC.Cexc_Cont, 1))
        ss(6, i) = CStr(Round(SC.Cexc_ContT, 1))


        i = 7
        ss(0, i) = "Hauling Costs"
        ss(1, i) = UnitString
        ss(2, i) = CStr(Round(SC.Vexc_Haul, 1))
        ss(3, i) = " - "
        ss(4, i) = CStr(Round(SC.Cexc_Haul, 1))
        ss(5, i) = CStr(Round(SC.Cexc_Haul, 1))
        ss(6, i) = CStr(Round(SC.Cexc_HaulT, 1))

        ' i becomes 8, the last row ss allows.
        i = i + 1

        ss(0, i) = "Total Cost"
        ss(1, i) = " - "
        ss(2, i) = " - "
        ss(3, i) = " - "
        ss(4, i) = " - "
        ss(5, i) = CStr(Round(SC.Cexc, 1))
        ss(6, i) = CStr(Round(SC.CexcT, 1))



        ' Rows 0 through 8 are drawn with tt as caption; MyYo moves by the returned value so the
        ' caller can place the next item below the table.
        MyYo = MyYo + DrawTableP(target, True, 0, ss.GetUpperBound(1), 1, MyXo, MyYo, ss, True, tt, MyFontSize)
    End Sub


End Module
