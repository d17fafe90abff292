' Plans and draws a construction project's schedule and costs. SetDefaultExpenses fills the shared
' Expenses table with six cost categories. Set_Default_Dates chains stage dates so that each stage
' starts from the end of the stage before it. GenerateExpenseTracking and PassGeneneralExpensesTo
' flatten the per-category expense lists into one list; GenerateExpenseTracking then sorts it by
' date and builds daily and running totals. Draw_StageDurationBars takes its date range from the
' stages, and optionally from those totals, draws a timeline chart with month and year bands,
' weekend shading, a today marker and one bar per stage, and returns the range it used through DT1
' and DT2.
Partial Module MOD_ProjectManagement
    '################### MAIN PROGRAM ################################

    Public Expenses() As GeneralExpense
    Public ExpenseTrack As ExpenseTracking
    Public TEAM As ConstructionTeam
    ''' <summary>
    ''' Sets up six categories at indices 0 to 5, each holding exactly one placeholder entry dated
    ''' today with zero cost and quantity. ReDim Preserve keeps any existing categories, but their
    ''' entry lists are cut down to that one entry.
    ''' </summary>
    Sub SetDefaultExpenses()
        Dim i As Integer

        ReDim Preserve Expenses(5)
        For i = 0 To 5
            ' Cuts each category's entry list to one element, so any entries already recorded
            ' beyond the first are dropped before the fields are overwritten.
            ReDim Preserve Expenses(i).EXP(0)
            Expenses(i).EXP(0).OrderNo = " "
            Expenses(i).EXP(0).Name = " "
            Expenses(i).EXP(0).Edate = Today
            Expenses(i).EXP(0).Type = " "
            Expenses(i).EXP(0).Quantity = 0
            Expenses(i).EXP(0).Unit = "N/A"
            Expenses(i).EXP(0).Cost = 0
            Expenses(i).EXP(0).Contact = " "
            Expenses(i).EXP(0).ContactCompany = " "
            Expenses(i).EXP(0).ContactTel = " "
            Expenses(i).EXP(0).ContactEmail = " "
        Next i
        ' Names are fixed by index, so code that reads Expenses by position relies on this order.
        Expenses(0).EXP(0).Name = "General expense"
        Expenses(1).EXP(0).Name = "Wall expense"
        Expenses(2).EXP(0).Name = "Support expense"
        Expenses(3).EXP(0).Name = "Excavation expense"
        Expenses(4).EXP(0).Name = "Dewatering expense"
        Expenses(5).EXP(0).Name = "Other expense"
    End Sub
    Sub Set_StageTimes(ByRef MyN As Integer, ByRef ST() As Stage)
    End Sub
    ''' <summary>
    ''' Stage 0 starts today. Each later stage starts at the previous stage's end date minus its
    ''' overlap. End dates add the duration taken from DS.Stages(i), not the 30 written into ST, so
    ''' DS.Stages needs at least as many entries as ST.
    ''' </summary>
    Sub Set_Default_Dates(ByRef ST() As Stage, ByRef DS As DesignSection)
        Dim i, No As Integer
        Dim CurRow As Integer
        Dim MyDate As Date
        Dim UnitType As DateInterval = DateInterval.Day


        ' With a single stage the upper bound is 0 and only stage 0 gets dates.
        No = ST.GetUpperBound(0)
        ST(0).Stage_StartDate = Today
        ST(0).Stage_EndDate = ST(0).Stage_StartDate
        ST(0).Stage_Duration = 30
        ST(0).Stage_EndDate = DateAdd(DateInterval.Day, DS.Stages(0).Stage_Duration, ST(0).Stage_StartDate)
        ST(0).Stage_Overlap = 0
        If No > 0 Then
            For i = 1 To No
                ' Stage 1 starts exactly when stage 0 ends; every later stage overlaps its
                ' predecessor by 10 days.
                If i = 1 Then
                    ST(1).Stage_Overlap = 0
                Else
                    ST(i).Stage_Overlap = 10
                End If

                ST(i).Stage_StartDate = ST(i - 1).Stage_EndDate
                ' This replaces the start set on the line above. For example, if the previous
                ' stage ends on the 31st of a month and the overlap is 10, this stage starts on
                ' the 21st.
                ST(i).Stage_StartDate = DateAdd(DateInterval.Day, -ST(i).Stage_Overlap, ST(i - 1).Stage_EndDate)
                ST(i).Stage_Duration = 30
                ST(i).Stage_EndDate = DateAdd(DateInterval.Day, DS.Stages(i).Stage_Duration, ST(i).Stage_StartDate)
            Next i
        End If
    End Sub
    ''' <summary>
    ''' Maps a month number from 1 to 12 to its three-letter English abbreviation and returns
    ''' "ERROR" for any other value. The draw routine passes Date.Month, which is always in range.
    ''' </summary>
    Function ReturnMonthLetter(ByRef i As Integer) As String
        Dim Letter As String

        Letter = "ERROR"
        Select Case i
            Case 1
                Letter = "Jan"
            Case 2
                Letter = "Feb"
            Case 3
                Letter = "Mar"
            Case 4
                Letter = "Apr"
            Case 5
                Letter = "May"
            Case 6
                Letter = "Jun"
            Case 7
                Letter = "Jul"
            Case 8
                Letter = "Aug"
            Case 9
                Letter = "Sep"
            Case 10
                Letter = "Oct"
            Case 11
                Letter = "Nov"
            Case 12
                Letter = "Dec"
        End Select
        ReturnMonthLetter = Letter
    End Function
    Sub GenerateExpenseTracking(ByRef E As ExpenseTracking, ByRef EX() As GeneralExpense)


        'Used to rearrange all Expenses in order to sort accoroding to the timline

        Dim i, j, np, nt As Integer
        Dim NewEX As GeneralExpense
        Dim k, m As Integer, ntot As Integer
        Dim neach() As Integer
        Dim iac, ip As Integer
        Dim temp, temp2 As Expense
        Dim dt As Date, x As Double

        '#### For new GeneralExpense singe array store


        nt = EX.GetUpperBound(0)
        ' iac holds the last index of the growing flat array and ip the offset where the current
        ' category's entries begin. Categories with 1, 3 and 2 entries move iac from -1 to 0, 3
        ' and 5, and ip from 0 to 1, 4 and 6.
        ReDim neach(nt)
        iac = -1
        ip = 0
        For i = 0 To nt
            neach(i) = EX(i).EXP.GetUpperBound(0)
            iac += neach(i) + 1
            ReDim Preserve NewEX.EXP(iac)
            For j = 0 To neach(i)
                NewEX.EXP(ip + j) = EX(i).EXP(j)
            Next
            ip += neach(i) + 1
        Next i
        '
        'Sort accoding to the timeline
        ip = NewEX.EXP.GetUpperBound(0)
        ' Exchange sort into ascending Edate order. It swaps only when the earlier slot's date is
        ' strictly later, so entries with equal dates are never swapped directly with each other.
        For i = 0 To ip - 1
            For j = i + 1 To ip
                If NewEX.EXP(i).Edate > NewEX.EXP(j).Edate Then
                    temp = NewEX.EXP(i)
                    temp2 = NewEX.EXP(j)
                    NewEX.EXP(i) = temp2
                    NewEX.EXP(j) = temp

                End If
            Next
        Next

        'Store at the final table structure

        np = 0

        ' Resizing to one element discards any previous tracking data. The += on the next lines
        ' therefore starts from zero.
        ReDim E.Dates(0)
        ReDim E.DayCost(0)
        ReDim E.TotalCost(0)
        E.Dates(0) = NewEX.EXP(0).Edate
        E.DayCost(0) = NewEX.EXP(0).Cost
        E.TotalCost(0) += NewEX.EXP(0).Cost
        If ip >= 1 Then
            For i = 1 To ip
                ' A new row is opened only when the date is later than the last row's date.
                ' Because the list is sorted, entries on the same day add into one row. Costs of
                ' 100 and 50 on one day and 20 two days later give DayCost 150, 20 and TotalCost
                ' 150, 170.
                If NewEX.EXP(i).Edate > E.Dates(np) Then
                    np += 1
                    ReDim Preserve E.Dates(np)
                    ReDim Preserve E.DayCost(np)
                    ReDim Preserve E.TotalCost(np)
                    ' The running total carries the previous row forward before today's costs are
                    ' added.
                    E.TotalCost(np) = E.TotalCost(np - 1)
                End If
                E.Dates(np) = NewEX.EXP(i).Edate
                E.DayCost(np) += NewEX.EXP(i).Cost
                E.TotalCost(np) += NewEX.EXP(i).Cost
            Next
        End If

    End Sub
    ''' <summary>
    ''' Performs the same flattening as the first part of GenerateExpenseTracking, without sorting,
    ''' writing into GE.EXP. The last resize leaves GE.EXP exactly as long as the combined entry
    ''' count.
    ''' </summary>
    Sub PassGeneneralExpensesTo(ByRef EX() As GeneralExpense, ByRef GE As GeneralExpense)

        Dim i, j, nt As Integer
        Dim k, m As Integer, ntot As Integer
        Dim neach() As Integer
        Dim iac, ip As Integer


        '#### For new GeneralExpense singe array store


        nt = EX.GetUpperBound(0)
        ReDim neach(nt)
        iac = -1
        ip = 0
        For i = 0 To nt
            neach(i) = EX(i).EXP.GetUpperBound(0)
            iac += neach(i) + 1
            ReDim Preserve GE.EXP(iac)
            For j = 0 To neach(i)
                GE.EXP(ip + j) = EX(i).EXP(j)
            Next
            ip += neach(i) + 1
        Next i

    End Sub
    ''' <summary>
    ''' Writes one line of text with the stage's start date, end date and duration in days at Xloc,
    ''' Yloc. The dates use the current culture's format through string concatenation.
    ''' </summary>
    Sub Draw_StageTime(ByRef g As Graphics, ByRef ST As Stage, ByRef Xloc As Integer, ByRef Yloc As Integer)
        Dim myPen As New Pen(Color.Black)
        Dim myL, myR As Double
        Dim EL As Double
        Dim intEL As Integer
        Dim dh1, dh2 As Double
        Dim Title As String, Mystr As String

        myPen.Width = 1
        Dim myFont As New Font("Arial", 8, FontStyle.Regular)
        Dim myBrush As New SolidBrush(Color.Black)
        Dim myBrush0 As New SolidBrush(Color.Black)
        Dim mStr As String
        Dim SH As String
        Dim myW As Integer

        SH = DEEP_COST(0).CUR.DES
        Mystr = "Start Date= " & ST.Stage_StartDate & ", End Date= " & ST.Stage_EndDate & ", Duration= " & ST.Stage_Duration & " days"

        g.DrawString(Mystr, myFont, myBrush, Xloc, Yloc)

    End Sub
    ''' <summary>
    ''' Draws the chart through target.CreateGraphics, which is late bound, so target must expose
    ''' that method. A 100 px label column sits on the left. From top to bottom come a 20 px header,
    ''' one 20 px row per stage, a month band and a year band. Horizontal positions come from days
    ''' since D1 multiplied by ScVar.
    ''' </summary>
    Sub Draw_StageDurationBars(ByRef target As Object, ByRef ST() As Stage, ByRef EXPT As ExpenseTracking, ByRef IncludeExpenseTracking As Boolean, ByVal MyXo As Integer, ByVal MyYo As Integer, ByVal MyWidth As Integer, ByVal MyHeight As Integer, ByRef ShowDateBars As Boolean, ByRef DT1 As Date, ByRef DT2 As Date)
        Dim i, c, coulort, j, Xs, Ys, MyWd As Integer
        Dim g As Graphics = target.Creategraphics
        Dim n As Integer
        Dim nc, k, Xf, Yf, XL, ic, xanc, yanc As Integer
        Dim strX, strY As String
        Dim dh1, dh2 As Double

        n = ST.GetUpperBound(0)
        Dim myFont As New Font("Arial", 8, FontStyle.Regular)
        Dim myBrush As New SolidBrush(Color.OrangeRed)
        Dim myBrush0 As New SolidBrush(Color.Black)
        Dim mStr As String
        Dim DYr1, DYr2 As Integer
        Dim Y1, Y2 As Integer
        Dim ym1, ym2, z1, ScVar As Double
        Dim HeadPanelWid As Integer = 12
        Dim StagePanelHeight As Integer = 20
        Dim NewH As Integer
        Dim myPen As New Pen(Color.Black)
        myPen.Width = 1
        Dim xanchor, yanchor As Integer

        Dim myGraphicsPath As System.Drawing.Drawing2D.GraphicsPath = New System.Drawing.Drawing2D.GraphicsPath()

        Dim TopToBottom As Boolean = True

        Dim Ifirst, LastX, WdSpace As Integer
        Dim MyMarginBetweenDateBarAndStages As Boolean = False
        Dim MyMarginXo As Integer = 100
        Dim D1, D2, Dc1, Dc2, MYDate As Date, colors() As Color, Dc3 As Date
        ' The range runs from the 1st of the month holding stage 0's start to the 1st of the month
        ' after the last stage's end. It assumes stage 0 starts first and stage n ends last.
        If IncludeExpenseTracking = False Then

            'Check which date of the project is older
            D1 = ST(0).Stage_StartDate
            ' Subtracting Day - 1 days moves a date back to the 1st of its month.
            D1 = DateAdd(DateInterval.Day, -(ST(0).Stage_StartDate.Day - 1), D1)

            'Check which date of the project has the last end date
            D2 = ST(n).Stage_EndDate
            D2 = DateAdd(DateInterval.Day, -(ST(n).Stage_EndDate.Day - 1), D2)
            D2 = DateAdd(DateInterval.Month, 1, D2)
        Else
            ' When tracking is included, the first expense date can pull the start earlier. If
            ' reading EXPT.Dates throws, for instance because it was never filled, the stage date
            ' is used instead.
            Try
                Dc3 = ST(0).Stage_StartDate
                If EXPT.Dates(0) < Dc3 Then
                    Dc3 = EXPT.Dates(0)
                End If
            Catch ex As Exception
                Dc3 = ST(0).Stage_StartDate
            End Try
            D1 = Dc3
            D1 = DateAdd(DateInterval.Day, -(Dc3.Day - 1), D1)

            'Check which date of the project has the last end date -------------------------------------------------------
            Try
                Dc3 = ST(n).Stage_EndDate
                k = EXPT.Dates.GetUpperBound(0)
                ' The last tracking row holds the latest expense date, because
                ' GenerateExpenseTracking stores the rows in ascending date order.
                If EXPT.Dates(k) > Dc3 Then
                    Dc3 = EXPT.Dates(k)
                End If
            Catch ex As Exception
                Dc3 = ST(n).Stage_EndDate
            End Try
            D2 = Dc3

            'Check which date of the project has the last end date
            D2 = DateAdd(DateInterval.Day, -(Dc3.Day - 1), D2)
            D2 = DateAdd(DateInterval.Month, 1, D2)

        End If


        'Total days
        Try
            ' ScVar is pixels per day. With MyXo 0 and MyWidth 800, 700 px spread over a 153-day
            ' range gives about 4.58 px per day.
            ScVar = ((MyWidth - MyMarginXo) - MyXo) / (D2.ToOADate - D1.ToOADate)
        Catch ex As Exception
            ScVar = 1
        End Try

        'colors
        ReDim colors(1)
        colors(0) = Color.LightBlue
        colors(1) = Color.LightCyan

        ' NewH is the top of the year band. Ys, 20 px higher, is the top of the month band. Both
        ' move down by 20 px per stage.
        NewH = MyYo + HeadPanelWid + 20 + 20 + (n + 1) * 20
        Ys = NewH - 20

        Dc2 = D1
        Xs = MyXo + MyMarginXo
        coulort = 0

        'Draw months plus secondary time line (month sections)
        Do Until Dc2 >= D2
            Dc2 = DateAdd(DateInterval.Month, 1, Dc2)
            Xf = MyXo + MyMarginXo + (Dc2.ToOADate - D1.ToOADate) * ScVar

            myBrush.Color = colors(coulort)
            g.FillRectangle(myBrush, Xs, Ys, Xf - Xs, 20)
            Select Case coulort
                Case 0
                    coulort = 1
                Case 1
                    coulort = 0
            End Select
            Xs = Xf
        Loop
        'Draw yrs
        ic = D1.Year
        nc = D2.Year

        colors(0) = Color.LightGreen
        colors(1) = Color.LightSkyBlue
        ' When the whole range falls within one calendar year, the year band is filled in a single
        ' colour and no year text is drawn.
        If nc = ic Then
            Xs = MyXo + MyMarginXo
            Xf = Xs + (D2.ToOADate - D1.ToOADate) * ScVar
            myBrush.Color = colors(0)

            g.FillRectangle(myBrush, Xs, NewH, Xf - Xs, 20)
        Else
            Dc2 = D1
            Dc3 = D1
            coulort = 0

            ' Steps month by month. Whenever the step crosses into a new year, the segment from
            ' Dc3 up to that step is filled, outlined and labelled with the year it covers, and
            ' then Dc3 moves forward. The final segment, up to D2, is drawn after the loop.
            Do Until Dc2 >= D2
                Dc2 = DateAdd(DateInterval.Month, 1, Dc2)
                ic = Dc3.Year
                nc = Dc2.Year

                If nc > ic Then

                    myBrush.Color = colors(coulort)
                    Select Case coulort
                        Case 0
                            coulort = 1
                        Case 1
                            coulort = 0
                    End Select
                    Xs = MyXo + MyMarginXo + (Dc3.ToOADate - D1.ToOADate) * ScVar
                    WdSpace = (Dc2.ToOADate - Dc3.ToOADate) * ScVar
                    g.FillRectangle(myBrush, Xs, NewH, WdSpace, 20)
                    g.DrawRectangle(myPen, Xs, NewH, WdSpace, 20)

                    mStr = ic
                    ' Centres the text by estimating about 5 px per character.
                    XL = Xs + WdSpace / 2 - mStr.Length * 5 / 2
                    g.DrawString(mStr, myFont, myBrush0, XL, NewH + 5)
                    Dc3 = Dc2
                End If
            Loop
            myBrush.Color = colors(coulort)

            Xs = MyXo + MyMarginXo + (Dc3.ToOADate - D1.ToOADate) * ScVar
            WdSpace = (D2.ToOADate - Dc3.ToOADate) * ScVar
            g.FillRectangle(myBrush, Xs, NewH, WdSpace, 20)
            myPen.Color = Color.Blue
            g.DrawRectangle(myPen, Xs, NewH, WdSpace, 20)
            mStr = D2.Year
            XL = Xs + WdSpace / 2 - mStr.Length * 5 / 2
            g.DrawString(mStr, myFont, myBrush0, XL, NewH + 5)
        End If


        Dc2 = D1

        myPen.Color = Color.Blue
        ' Moves forward to the first Saturday on or after D1. DayOfWeek.ToString gives the enum
        ' name, which does not depend on the culture.
        mStr = Dc2.DayOfWeek.ToString
        Do Until mStr = "Saturday"
            Dc2 = DateAdd(DateInterval.Day, 1, Dc2)
            mStr = Dc2.DayOfWeek.ToString
        Loop

        MYDate = DateAdd(DateInterval.Day, 1, Dc2)
        myBrush.Color = Color.LightGray


        ' Shades each weekend with a strip two days wide, at least 1 px, from the top down to the
        ' month band. It repeats weekly until the Sunday after the current Saturday passes D2.
        Do Until MYDate > D2


            Xs = MyXo + MyMarginXo + (Dc2.ToOADate - D1.ToOADate) * ScVar
            Xf = System.Math.Max(2 * ScVar, 1)
            g.FillRectangle(myBrush, Xs, MyYo, Xf, Math.Abs(MyYo - Ys))
            Dc2 = DateAdd(DateInterval.Day, 7, Dc2)
            MYDate = DateAdd(DateInterval.Day, 1, Dc2)
        Loop

        ' Draws a blue vertical line at each month start across the full chart height, including
        ' one at D2.
        Dc2 = D1
        myPen.Color = Color.Blue
        Do Until Dc2 > D2
            Xs = MyXo + MyMarginXo + (Dc2.ToOADate - D1.ToOADate) * ScVar
            g.DrawLine(myPen, Xs, MyYo, Xs, NewH)
            Dc2 = DateAdd(DateInterval.Month, 1, Dc2)
        Loop

        Xs = MyXo + MyMarginXo
        Xf = Xs + (D2.ToOADate - D1.ToOADate) * ScVar


        myPen.Color = Color.Blue

        g.DrawLine(myPen, MyXo, MyYo, Xf, MyYo)
        g.DrawLine(myPen, MyXo, NewH, Xf, NewH)
        g.DrawLine(myPen, MyXo, Ys, Xf, Ys)


        mStr = "Month"
        Xs = MyXo + 5
        g.DrawString(mStr, myFont, myBrush0, Xs, Ys + 2)

        mStr = "Year"
        g.DrawString(mStr, myFont, myBrush0, Xs, Ys + 2 + 20)

        '#################################################

        If TopToBottom Then

            'Create a polygonal path ----------------------------
            Dim triSide As Integer = 10
            Dim triColor As Color = Color.Red
            Dim TodayPath As System.Drawing.Drawing2D.GraphicsPath = New System.Drawing.Drawing2D.GraphicsPath()

            ' The today marker is a triangle pointing up. Its tip is 15 px below the top of the
            ' year band and its base 10 px lower. The date text goes under the base, centred at
            ' about 3 px per character.
            If D1 <= Today And Today <= D2 Then
                TodayPath.StartFigure()
                Dim p1 As Integer = MyXo + MyMarginXo + (Today.ToOADate - D1.ToOADate) * ScVar
                Dim p2 As Integer = NewH - 5 + 20
                Dim p3 As Integer = p1 + triSide / 2
                Dim p4 As Integer = p2 + triSide
                Dim p5 As Integer = p1 - triSide / 2

                TodayPath.AddLine(p1, p2, p3, p4)
                TodayPath.AddLine(p3, p4, p5, p4)
                TodayPath.AddLine(p5, p4, p1, p2)

                TodayPath.CloseFigure()

                'Draw the polygonal path.
                myBrush.Color = triColor
                g.FillPath(myBrush, TodayPath)
                g.DrawPath(myPen, TodayPath)

                'Draw today's date
                mStr = Today
                g.DrawString(mStr, myFont, myBrush0, CInt(p1 - mStr.Length * 3), p4 + 2)

            End If
            TodayPath.Dispose()

        End If

        'Draw months
        '========================
        Dc2 = D1
        Do Until Dc2 >= D2
            mStr = ReturnMonthLetter(Dc2.Month)
            ' Below 0.85 px per day, only each month's first letter is drawn. Labels are placed 15
            ' days into the month.
            If ScVar < 0.85 Then
                mStr = mStr.Substring(0, 1)
            End If
            Xs = MyXo + MyMarginXo + (15 + (Dc2.ToOADate - D1.ToOADate)) * ScVar - (mStr.Length * 6 / 2)
            g.DrawString(mStr, myFont, myBrush0, Xs, Ys + 5)
            Dc2 = DateAdd(DateInterval.Month, 1, Dc2)

        Loop
        myPen.Color = Color.Black
        myBrush.Color = Color.OrangeRed
        ' Each bar's length comes from Stage_Duration × ScVar, not from its end date. The top edge
        ' runs from the start to XL, where the next stage's overlap begins, and then slants down
        ' to the end. With ScVar 4, duration 30 and overlap 10, the bar is 120 px long and slants
        ' over its last 40 px.
        Xs = MyXo + MyMarginXo + (ST(0).Stage_StartDate.ToOADate - D1.ToOADate) * ScVar
        Ys = MyYo + StagePanelHeight
        Yf = Ys
        Xf = Xs + ST(0).Stage_Duration * ScVar
        XL = Xf
        If n > 0 Then
            XL = Xs + (ST(0).Stage_Duration - ST(1).Stage_Overlap) * ScVar
            XL = System.Math.Max(Xs, XL)
        End If

        Y1 = Ys + HeadPanelWid
        Y2 = Y1
        ' For stage 0 the anchor equals the start, so its left side is vertical.
        xanchor = Xs

        Try

            myGraphicsPath.StartFigure()
            'Draw Main stage line
            myGraphicsPath.AddLine(Xs, Ys, XL, Yf)
            myGraphicsPath.AddLine(XL, Yf, Xf, Y1)
            myGraphicsPath.AddLine(Xf, Y1, xanchor, Y2)
            myGraphicsPath.AddLine(xanchor, Y2, Xs, Ys)
            myGraphicsPath.CloseFigure()

            g.FillPath(myBrush, myGraphicsPath)
            g.DrawPath(myPen, myGraphicsPath)

            strX = ST(0).Stage_StartDate
            XL = Xs
            g.DrawString(strX, myFont, myBrush0, XL, Ys - StagePanelHeight + 5)

            strY = ST(0).Stage_EndDate
            XL = Xf + 5
            g.DrawString(strY, myFont, myBrush0, XL, Ys + 2)

            If n > 0 Then
                For i = 1 To n
                    Ys += StagePanelHeight
                    Xs = MyXo + MyMarginXo + (ST(i).Stage_StartDate.ToOADate - D1.ToOADate) * ScVar
                    Yf = Ys

                    Xf = Xs + ST(i).Stage_Duration * ScVar

                    XL = Xf
                    If i < n Then
                        XL = Xs + (ST(i).Stage_Duration - ST(i + 1).Stage_Overlap) * ScVar
                        XL = Math.Max(XL, Xs)
                    End If
                    Y1 = Ys + HeadPanelWid
                    Y2 = Y1
                    ' The bottom edge begins where the previous stage ends, kept between this
                    ' stage's start and XL, so the left side slants across the overlap with the
                    ' stage before.
                    xanchor = MyXo + MyMarginXo + (ST(i - 1).Stage_EndDate.ToOADate - D1.ToOADate) * ScVar
                    xanchor = System.Math.Max(xanchor, Xs)
                    xanchor = System.Math.Min(xanchor, XL)


                    myGraphicsPath.Reset()
                    myGraphicsPath.StartFigure()

                    'Draw "fish shape bar graph"
                    myGraphicsPath.AddLine(Xs, Ys, XL, Yf)
                    myGraphicsPath.AddLine(XL, Yf, Xf, Y1)
                    myGraphicsPath.AddLine(Xf, Y1, xanchor, Y2)
                    myGraphicsPath.AddLine(xanchor, Y2, Xs, Ys)
                    myGraphicsPath.CloseFigure()

                    g.FillPath(myBrush, myGraphicsPath)
                    g.DrawPath(myPen, myGraphicsPath)

                    strX = ST(i).Stage_StartDate
                    ' The start date is drawn to the left of the bar, at about 5 px per character
                    ' plus an 8 px gap.
                    XL = Xs - 8 - strX.Length * 5
                    g.DrawString(strX, myFont, myBrush0, XL, Ys + 2)


                    strY = ST(i).Stage_EndDate

                    ' The last stage's end date goes below its bar, right-aligned to the bar's
                    ' end. Other stages show it to the right of the bar.
                    If i < n Then
                        XL = Xf + 5
                        g.DrawString(strY, myFont, myBrush0, XL, Ys + 2)
                    Else
                        XL = Xf - strY.Length * 5
                        g.DrawString(strY, myFont, myBrush0, XL, Y1 + 2)

                    End If

                Next i
            End If


            'Draw the limits
            myPen.Color = Color.Blue
            ' Outlines the left label column from the top of the chart down to the bottom of the
            ' year band.
            Yf = MyYo + StagePanelHeight + HeadPanelWid + StagePanelHeight + (n + 1) * StagePanelHeight + 20
            g.DrawRectangle(myPen, MyXo, MyYo, MyMarginXo, Yf - MyYo)
            '-----------------------------------------------------------------------------------------------------
            Ys = MyYo + StagePanelHeight
            Xf = (D2.ToOADate - D1.ToOADate) * ScVar + MyMarginXo + MyXo

            XL = MyXo + 5
            For i = 0 To n
                mStr = "Stage " & i
                Try
                    ' The label adds an elevation, the lower of the last left-surface point's Y
                    ' and the first right-surface point's Y, rounded to 2 decimals. If either
                    ' surface array is missing, the exception is swallowed and only "Stage i" is
                    ' shown.
                    c = ST(i).SurfaceL.GetUpperBound(0)
                    dh1 = ST(i).SurfaceL(c).Y
                    dh2 = ST(i).SurfaceR(0).Y


                    mStr = mStr & ", EL= " & System.Math.Round(System.Math.Min(dh1, dh2), 2)
                Catch

                End Try

                g.DrawString(mStr, myFont, myBrush0, XL, Ys + 2)

                If i < n Then
                    g.DrawLine(myPen, MyXo, Ys + 15, Xf, Ys + 15)
                End If
                Ys += StagePanelHeight
            Next

            ' DT1 and DT2 receive the range only when drawing finishes. On an exception a message
            ' box shows the error and they keep the caller's values.
            DT1 = D1
            DT2 = D2
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        myGraphicsPath.Dispose()
        myPen.Dispose()
        myBrush.Dispose()
        myBrush0.Dispose()
        myFont.Dispose()
        ' The Graphics object comes from CreateGraphics, so it is disposed here along with the
        ' pens, brushes and font.
        g.Dispose()


    End Sub
    ''' <summary>
    ''' Draws the same start, end and duration line as Draw_StageTime, but onto the print page's
    ''' Graphics at MyXo, MyYo.
    ''' </summary>
    Sub Draw_StageTimeP(ByRef target As Printing.PrintPageEventArgs, ByRef ST As Stage, ByVal MyXo As Integer, ByVal MyYo As Integer)
        Dim g As Graphics = target.Graphics
        Dim myPen As New Pen(Color.Black)
        Dim myL, myR As Double
        Dim EL As Double
        Dim intEL As Integer
        Dim dh1, dh2 As Double
        Dim Title As String, Mystr As String

        myPen.Width = 1
        Dim myFont As New Font("Arial", 8, FontStyle.Regular)
        Dim myBrush As New SolidBrush(Color.Black)
        Dim myBrush0 As New SolidBrush(Color.Black)
        Dim mStr As String
        Dim SH As String
        Dim myW As Integer

        SH = DEEP_COST(0).CUR.DES
        Mystr = "Start Date= " & ST.Stage_StartDate & ", End Date= " & ST.Stage_EndDate & ", Duration= " & ST.Stage_Duration & " days"

        g.DrawString(Mystr, myFont, myBrush, MyXo, MyYo)

    End Sub
End Module
