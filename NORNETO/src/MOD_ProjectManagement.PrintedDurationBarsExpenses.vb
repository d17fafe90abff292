' Prints a Gantt-style stage chart and a general-expense table onto a print page, and converts
' lists of general expenses to and from tab-delimited text. The chart routine maps dates to x
' positions through a pixels-per-day scale over a month-aligned date range, and hands that range
' back through DT1 and DT2. The table routine fills a string grid and passes it to DrawTableP.
' Serialization writes an upper-bound line followed by one record per line. Reading walks the same
' text with a character cursor n that each parse step advances.
Imports System.Math
Imports WeifenLuo.WinFormsUI.Docking
Imports ZedGraph
Imports System.Drawing.Drawing2D
Imports DEEPLIBRARY_EXCEL
Imports DeepExCloud

Partial Module MOD_ProjectManagement

    ''' <summary>
    ''' Draws month and year bands, weekend shading, month grid lines, a today marker, one slanted
    ''' bar per stage and a left label column. Every x position is the left column's right edge
    ''' (MyXo + MyWid) plus the days since D1 times MyW. ST must hold at least one stage, because
    ''' ST(0) is always read.
    ''' </summary>
    Public Sub Draw_StageDurationBarsP(ByRef target As System.Drawing.Printing.PrintPageEventArgs,
                                     ByRef ST() As Stage,
                                     ByRef EXPT As ExpenseTracking,
                                     ByRef IncludeExpenseTracking As Boolean,
                                     ByVal MyXo As Integer,
                                     ByVal MyYo As Integer,
                                     ByVal MyWidth As Integer,
                                     ByVal MyHeight As Integer,
                                     ByRef ShowDateBars As Boolean,
                                     ByRef DT1 As Date,
                                     ByRef DT2 As Date)

        Dim g As Graphics = target.Graphics
        Dim ns As Integer = ST.GetUpperBound(0)
        Dim i, j, k, m, n, o, p, q, r, lx As Integer
        Dim Font1 As New Font("Arial", 8, FontStyle.Regular)
        Dim drawBrush1 As New SolidBrush(Drawing.Color.OrangeRed)
        Dim drawBrushBlack As New SolidBrush(Drawing.Color.Black)
        Dim myPoints As Point()
        Dim ss As String
        Dim du As Double
        Dim mm As Integer
        Dim MARply As Double
        Dim DTSTART As Double
        ' MyHmax is the bar height and CoOver the row pitch. The stage rows, the month band and
        ' the year band all step by this pitch.
        Dim MyHmax As Integer = 12
        Dim CoOver As Integer = 20
        Dim MyWid As Integer
        Dim DrawPen As New Pen(Drawing.Color.Black)
        DrawPen.Width = 1
        Dim ds As String
        Dim gHead As GraphicsPath = New GraphicsPath()
        Dim ZZ As String
        Dim BT As String
        Dim ET As String
        Dim MyX1, MyX2, MyX3, MyX4, MyL As Integer
        Dim PercCom As Double
        Dim MyFlag As Double
        Dim NSt As Integer
        Dim ShowLimitLine As Boolean = True
        Dim MaxAveLine As Boolean = False
        ' The left label column is 100 pixels wide, and the time axis begins to its right.
        MyWid = 100
        'first draw month day names
        Dim DT11, DT22, D1, D2, DTT22, DDT2, X1, X2, X3, X4 As Date
        Dim MyW As Double, MyW1 As Integer
        Dim MyColor(1) As Color
        Dim MyBr As Integer
        Dim DTT As Date
        ' D1 is set to the first day of the month of the earliest date. D2 is set to the first day
        ' of the month after the latest date, so both bounds fall on month starts.
        If IncludeExpenseTracking = False Then
            'make d1 the beginning of a month
            D1 = ST(0).Stage_StartDate
            ' Subtracting Day - 1 days rewinds to the 1st; for example, 17 March minus 16 days
            ' gives 1 March.
            D1 = DateAdd(DateInterval.Day, -(ST(0).Stage_StartDate.Day - 1), D1)
            'make d2 the end of a month
            D2 = ST(ns).Stage_EndDate
            D2 = DateAdd(DateInterval.Day, -(ST(ns).Stage_EndDate.Day - 1), D2)
            ' For example, a last end date of 20 June goes back to 1 June, then forward one month
            ' to 1 July.
            D2 = DateAdd(DateInterval.Month, 1, D2)
        Else
            ' Only the first and last entries of EXPT.Dates are compared with the stage dates. If
            ' Dates is missing or empty, the exception falls back to the stage dates.
            Try
                DTT = ST(0).Stage_StartDate
                If EXPT.Dates(0) < DTT Then DTT = EXPT.Dates(0)
            Catch ex As Exception
                DTT = ST(0).Stage_StartDate
            End Try
            D1 = DTT
            'make d1 the beginning of a month
            D1 = DateAdd(DateInterval.Day, -(DTT.Day - 1), D1)
            Try
                DTT = ST(ns).Stage_EndDate
                Dim n3 As Integer = EXPT.Dates.GetUpperBound(0)
                If EXPT.Dates(n3) > DTT Then DTT = EXPT.Dates(n3)
            Catch ex As Exception
                DTT = ST(ns).Stage_EndDate
            End Try
            D2 = DTT
            'make d2 the end of a month
            D2 = DateAdd(DateInterval.Day, -(DTT.Day - 1), D2)
            D2 = DateAdd(DateInterval.Month, 1, D2)
        End If

        Try
            ' MyW is pixels per day. For example, MyWidth 800, MyXo 50 and the column width 100
            ' over 59 days (1 Jan to 1 Mar) give 650 / 59 ≈ 11.0.
            MyW = (MyWidth - MyWid - MyXo) / (D2.ToOADate - D1.ToOADate)
        Catch ex As Exception
            MyW = 1
        End Try
        MyColor(0) = Drawing.Color.LightBlue
        MyColor(1) = Drawing.Color.LightCyan
        MyBr = 0
        ' j is the top of the year band, placed below the header row and one row per stage. lx, 20
        ' pixels higher, is the top of the month band.
        j = MyYo + CoOver + MyHmax + CoOver + (ns + 1) * CoOver
        lx = j - 20
        DT11 = D1
        i = MyXo + MyWid
        NSt = 0
        ' Alternating month stripes are drawn. Because D1 and D2 both fall on month starts, the
        ' loop ends exactly at D2.
        While DT11 < D2
            DT11 = DateAdd(DateInterval.Month, 1, DT11)
            k = MyXo + MyWid + (DT11.ToOADate - D1.ToOADate) * MyW
            drawBrush1.Color = MyColor(MyBr)
            g.FillRectangle(drawBrush1, i, lx, k - i, 20)
            Select Case MyBr
                Case 0
                    MyBr = 1
                Case 1
                    MyBr = 0
            End Select
            i = k
        End While
        NSt = D1.Year
        MyW1 = D2.Year
        MyColor(0) = Drawing.Color.LightGreen
        MyColor(1) = Drawing.Color.LightSkyBlue
        ' If the range stays within one calendar year, a single unlabelled year band covers the
        ' whole width.
        If NSt = MyW1 Then
            i = MyXo + MyWid
            k = i + (D2.ToOADate - D1.ToOADate) * MyW
            drawBrush1.Color = MyColor(0)
            g.FillRectangle(drawBrush1, i, j, k - i, 20)
        Else
            DT11 = D1
            DTT22 = DT11
            MyBr = 0
            While DT11 < D2
                DT11 = DateAdd(DateInterval.Month, 1, DT11)
                NSt = DTT22.Year
                MyW1 = DT11.Year
                ' When the year changes, the band from DTT22 to the new month is closed and
                ' labelled with the previous year. The label is centred by estimating 5 pixels per
                ' character.
                If MyW1 > NSt Then
                    drawBrush1.Color = MyColor(MyBr)
                    Select Case MyBr
                        Case 0
                            MyBr = 1
                        Case 1
                            MyBr = 0
                    End Select
                    i = MyXo + MyWid + (DTT22.ToOADate - D1.ToOADate) * MyW
                    MyL = (DT11.ToOADate - DTT22.ToOADate) * MyW
                    g.FillRectangle(drawBrush1, i, j, MyL, 20)
                    g.DrawRectangle(DrawPen, i, j, MyL, 20)
                    ZZ = NSt
                    m = i + (MyL / 2 - (ZZ.Length * 5 / 2))
                    g.DrawString(ZZ, Font1, drawBrushBlack, m, j + 5)
                    DTT22 = DT11
                End If
            End While
            ' The last year segment runs from the final year change to D2 and is labelled with
            ' D2's year.
            drawBrush1.Color = MyColor(MyBr)
            i = MyXo + MyWid + (DTT22.ToOADate - D1.ToOADate) * MyW
            MyL = (D2.ToOADate - DTT22.ToOADate) * MyW
            g.FillRectangle(drawBrush1, i, j, MyL, 20)
            DrawPen.Color = Color.Blue
            g.DrawRectangle(DrawPen, i, j, MyL, 20)
            ZZ = D2.Year
            m = i + (MyL / 2 - (ZZ.Length * 5 / 2))
            g.DrawString(ZZ, Font1, drawBrushBlack, m, j + 5)
        End If
        DT11 = D1
        DrawPen.Color = Color.Blue
        ZZ = DT11.DayOfWeek.ToString
        ' DayOfWeek.ToString returns the enum name, so this finds the first Saturday on or after
        ' D1.
        Do Until ZZ = "Saturday"
            DT11 = DateAdd(DateInterval.Day, 1, DT11)
            ZZ = DT11.DayOfWeek.ToString
        Loop
        DTT = DateAdd(DateInterval.Day, 1, DT11)
        drawBrush1.Color = Color.LightGray
        ' Each week, a two-day (Saturday and Sunday) strip at least 1 pixel wide is shaded from
        ' the chart top to the month band. This stops once that Sunday would fall after D2.
        While DTT <= D2
            i = MyXo + MyWid + (DT11.ToOADate - D1.ToOADate) * MyW
            k = Math.Max(2 * MyW, 1)
            g.FillRectangle(drawBrush1, i, MyYo, k, Math.Abs(MyYo - lx))
            DT11 = DateAdd(DateInterval.Day, 7, DT11)
            DTT = DateAdd(DateInterval.Day, 1, DT11)
        End While
        DT11 = D1
        DrawPen.Color = Color.Blue
        ' A vertical grid line is drawn at each month start, from the chart top down to the year
        ' band.
        While DT11 <= D2
            i = MyXo + MyWid + (DT11.ToOADate - D1.ToOADate) * MyW
            g.DrawLine(DrawPen, i, MyYo, i, j)
            DT11 = DateAdd(DateInterval.Month, 1, DT11)
        End While

        '-------------------------------------------
        i = MyXo + MyWid
        k = i + (D2.ToOADate - D1.ToOADate) * MyW
        DrawPen.Color = Color.Blue
        ' These horizontal lines run along the chart top, the top of the year band and the top of
        ' the month band.
        g.DrawLine(DrawPen, MyXo, MyYo, k, MyYo)
        g.DrawLine(DrawPen, MyXo, j, k, j)
        g.DrawLine(DrawPen, MyXo, lx, k, lx)

        '-------------------------------------------
        ds = "Month"
        p = MyXo + 5
        g.DrawString(ds, Font1, drawBrushBlack, p, lx + 2)
        ds = "Year"
        g.DrawString(ds, Font1, drawBrushBlack, p, lx + 2 + 20)
        '-------------------------------------------


        If ShowLimitLine = True Then
            Dim W As Integer = 10
            Dim clr As System.Drawing.Color = Color.Red
            Dim v1 As Integer
            Dim v2 As Integer
            Dim v3 As Integer
            Dim v4 As Integer
            Dim v5 As Integer
            Dim path0 As GraphicsPath = New GraphicsPath()
            ' The marker is drawn only when today lies inside the range. It is a 10-pixel-wide
            ' triangle with its apex at j + 15 inside the year band, with today's date printed
            ' below it.
            If (D1 <= Today) And (Today <= D2) Then
                path0.StartFigure()
                v1 = MyXo + MyWid + (Today.ToOADate - D1.ToOADate) * MyW
                v2 = j - 5 + 20
                v3 = v1 + W / 2
                v4 = v2 + W
                v5 = v1 - W / 2
                path0.AddLine(v1, v2, v3, v4)
                path0.AddLine(v3, v4, v5, v4)
                path0.AddLine(v5, v4, v1, v2)
                path0.CloseFigure()
                drawBrush1.Color = clr
                g.FillPath(drawBrush1, path0)
                g.DrawPath(DrawPen, path0)
                ZZ = Today
                g.DrawString(ZZ, Font1, drawBrushBlack, v1 - ZZ.Length * 3, v4 + 2)
            End If
            path0.Dispose()
        End If

        '-------------------------------------------

        'print months along the axes
        DT11 = D1
        Dim MyM As Integer
        While DT11 < D2
            MyM = DT11.Month
            ss = ReturnMonthLetter(MyM)
            ' Below 0.85 pixels per day a month is narrower than about 26 pixels, so only the
            ' first character of the name is kept.
            If MyW < 0.85 Then ss = ss.Substring(0, 1)
            ' Each label is centred near day 15 of its month, using an estimated 6 pixels per
            ' character.
            m = MyXo + MyWid + (15 + (DT11.ToOADate - D1.ToOADate)) * MyW - (ss.Length * 6 / 2)
            g.DrawString(ss, Font1, drawBrushBlack, m, lx + 5)
            DT11 = DateAdd(DateInterval.Month, 1, DT11)
        End While

        DrawPen.Color = Color.Black
        drawBrush1.Color = Color.OrangeRed
        ' The first stage bar is built the same way as the later ones, except that its bottom-left
        ' corner equals its start.
        i = MyXo + MyWid + (ST(0).Stage_StartDate.ToOADate - D1.ToOADate) * MyW
        n = MyYo + CoOver
        o = n
        k = i + ST(0).Stage_Duration * MyW
        m = k
        If ns > 0 Then
            ' The top edge stops where the next stage's overlap begins. For example, with duration
            ' 30, a next overlap of 5 and MyW 2, the top edge ends 50 pixels after the start and
            ' the bottom edge 60 pixels after it. Max keeps the top edge from running backwards.
            k = i + (ST(0).Stage_Duration - ST(1).Stage_Overlap) * MyW
            k = Math.Max(i, k)
        End If
        p = n + MyHmax
        q = p
        j = i
        Try
            gHead.StartFigure()
            ' The quadrilateral has its top from start to k, a slant down to the full end m, its
            ' bottom back to j, and it closes up to the start.
            gHead.AddLine(i, n, k, o) 'top line
            gHead.AddLine(k, o, m, p)
            gHead.AddLine(m, p, j, q)
            gHead.AddLine(j, q, i, n)
            gHead.CloseFigure()
            g.FillPath(drawBrush1, gHead)
            g.DrawPath(DrawPen, gHead)
            'print start end dates
            ss = CStr(ST(0).Stage_StartDate)
            p = i
            g.DrawString(ss, Font1, drawBrushBlack, p, n - CoOver + 5)
            ds = CStr(ST(0).Stage_EndDate)
            p = m + 5
            g.DrawString(ds, Font1, drawBrushBlack, p, n + 2)
            Dim SurfL As Double
            Dim SurfR As Double
            If ns > 0 Then
                ' Each later stage sits one row lower. Its bottom-left corner is the previous
                ' stage's end date, clamped between its own start and k, so the left edge slants
                ' across the overlap.
                For nx = 1 To ns
                    n = n + CoOver
                    i = MyXo + MyWid + (ST(nx).Stage_StartDate.ToOADate - D1.ToOADate) * MyW
                    o = n
                    k = i + ST(nx).Stage_Duration * MyW
                    m = k
                    If nx < ns Then
                        k = i + (ST(nx).Stage_Duration - ST(nx + 1).Stage_Overlap) * MyW
                        k = Math.Max(i, k)
                    End If
                    p = n + MyHmax
                    q = p
                    j = MyXo + MyWid + (ST(nx - 1).Stage_EndDate.ToOADate - D1.ToOADate) * MyW
                    j = Math.Max(j, i)
                    j = Math.Min(j, k)
                    ' Reset clears the previous stage's figure so that the same path object can be
                    ' reused.
                    gHead.Reset()
                    gHead.StartFigure()
                    gHead.AddLine(i, n, k, o) 'top line
                    gHead.AddLine(k, o, m, p)
                    gHead.AddLine(m, p, j, q)
                    gHead.AddLine(j, q, i, n)
                    gHead.CloseFigure()
                    g.FillPath(drawBrush1, gHead)
                    g.DrawPath(DrawPen, gHead)
                    'print start end dates
                    ss = ST(nx).Stage_StartDate
                    ' The start date is placed left of the bar, using an estimated 5 pixels per
                    ' character plus an 8-pixel gap.
                    p = i - 8 - ss.Length * 5
                    g.DrawString(ss, Font1, drawBrushBlack, p, n + 2)
                    ds = ST(nx).Stage_EndDate
                    ' The last stage's end date goes below its bar, right-aligned to the bar end,
                    ' while the others go to the right of the bar.
                    If nx < ns Then
                        p = m + 5
                        g.DrawString(ds, Font1, drawBrushBlack, p, n + 2)
                    Else
                        p = m - ds.Length * 5
                        g.DrawString(ds, Font1, drawBrushBlack, p, q + 2)
                    End If
                Next
            End If

            DrawPen.Color = Color.Blue
            ' lx is recomputed as the bottom of the year band, so the left column rectangle spans
            ' the full chart height.
            lx = MyYo + CoOver + MyHmax + CoOver + (ns + 1) * CoOver + 20
            g.DrawRectangle(DrawPen, MyXo, MyYo, MyWid, lx - MyYo) 'first column rectangle
            '-------------------------------------------
            'label stages
            '-------------------------------------------
            n = MyYo + CoOver
            k = (D2.ToOADate - D1.ToOADate) * MyW + MyWid + MyXo
            p = MyXo + 5
            For id = 0 To ns
                ss = "Stage " & CStr(id)
                Try
                    ' EL is the lower of the last SurfaceL point's Y and the first SurfaceR
                    ' point's Y, rounded to 2 places. If either surface is missing, the exception
                    ' is swallowed and only the stage name is printed.
                    NSt = ST(id).SurfaceL.GetUpperBound(0)
                    SurfL = ST(id).SurfaceL(NSt).Y
                    SurfR = ST(id).SurfaceR(0).Y
                    ss = ss & ", EL= " & CStr(Math.Round(Math.Min(SurfL, SurfR), 2))
                Catch ex As Exception

                End Try

                g.DrawString(ss, Font1, drawBrushBlack, p, n + 2)
                If id < ns Then
                    ' Separator lines are drawn between rows but not under the last stage.
                    g.DrawLine(DrawPen, MyXo, n + 15, k, n + 15)
                End If
                n = n + CoOver
            Next
            '-------------------------------------------
            DT1 = D1
            DT2 = D2
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
        gHead.Dispose()
        DrawPen.Dispose()
        drawBrushBlack.Dispose()
        drawBrush1.Dispose()
        Font1.Dispose()

    End Sub
    ''' <summary>
    ''' Prints a page of E.EXP as a table, starting at row nRow1, with a header row whose cost
    ''' column names the currency from C.CUR.DES.
    ''' </summary>
    Public Sub Draw_ExpenseTable(ByRef target As System.Drawing.Printing.PrintPageEventArgs,
                                 ByRef MyFontsize As Integer,
                                 ByRef E As GeneralExpense,
                                 ByRef C As COST, ByRef MyXo As Integer,
                                 ByRef MyYo As Integer,
                                 ByRef nRow1 As Integer, ByRef nMAX As Integer, ByRef nHeader As Integer)
        Dim i, j As Integer
        Dim nmx As Integer = 25
        Dim mr As String
        ' There are six columns. The row capacity nMAX + 10 exceeds the at most nMAX + 2 data rows
        ' plus the header.
        Dim MyData(5, nMAX + 10) As String
        Dim n2, nk As Integer
        n2 = E.EXP.GetUpperBound(0)
        ' The page ends nMAX + 1 rows after nRow1 or at the last expense, whichever comes first.
        ' For example, nRow1 0, nMAX 30 and 11 expenses give rows 0 to 10.
        nk = Math.Min(nRow1 + nMAX + 1, n2)
        j = 0
        MyData(0, j) = "Order"
        MyData(1, j) = "Date "
        MyData(2, j) = "Description"
        MyData(3, j) = "Quantity"
        MyData(4, j) = "Unit"
        MyData(5, j) = "Cost (" & C.CUR.DES & ")"

        ' Each field has its own Try, so an unreadable field leaves a blank cell, and an
        ' unreadable cost becomes 0, without losing the row.
        For i = nRow1 To nk
            j = i - nRow1 + 1
            Try
                MyData(0, j) = E.EXP(i).OrderNo
            Catch ex As Exception
                MyData(0, j) = " "
            End Try
            Try
                MyData(1, j) = E.EXP(i).Edate.ToShortDateString
            Catch ex As Exception
                MyData(1, j) = " "
            End Try
            Try
                MyData(2, j) = E.EXP(i).Name
                ' Descriptions are cut to 25 characters to keep the column narrow.
                If MyData(2, j).Length > nmx Then MyData(2, j) = MyData(2, j).Substring(0, nmx)
            Catch ex As Exception
                MyData(2, j) = " "
            End Try
            Try
                MyData(3, j) = E.EXP(i).Quantity
            Catch ex As Exception
                MyData(3, j) = " "
            End Try
            Try
                MyData(4, j) = E.EXP(i).Unit
            Catch ex As Exception
                MyData(4, j) = " "
            End Try
            Try
                MyData(5, j) = Math.Round(E.EXP(i).Cost, 2)
            Catch ex As Exception
                MyData(5, j) = 0
            End Try
        Next
        ' The grid is trimmed to the last filled row. If nRow1 is past the end, j stays 0 and only
        ' the header remains.
        ReDim Preserve MyData(5, j)
        mr = "List of general expenses"
        ' The full grid, from row 0 to its last row, is drawn with the title at MyXo, MyYo and the
        ' given font size.
        DrawTableP(target, True, 0, MyData.GetUpperBound(1), 1, MyXo, MyYo, MyData, True, mr, MyFontsize)


    End Sub
    ''' <summary>
    ''' Writes the list's upper bound on its own line, then each expense list in order through
    ''' GeneralExpenseToString.
    ''' </summary>
    Public Sub GeneralExpensesToString(ByRef GEE() As GeneralExpense, ByRef e As String, ByRef DIVS As String)
        Dim nj, nn, j As Integer
        Try
            ' For a Nothing array, GetUpperBound throws, so -1 is written and nothing follows. An
            ' empty array also yields -1.
            nn = GEE.GetUpperBound(0)
            e = e & CStr(nn) & vbNewLine
        Catch ex As Exception
            nn = -1
            e = e & CStr(nn) & vbNewLine
            Exit Sub
        End Try
        For j = 0 To nn
            Call GeneralExpenseToString(GEE(j), e, DIVS)
        Next

    End Sub

    ''' <summary>
    ''' Appends the item list's upper bound on one line, then one line per item with 11
    ''' tab-separated fields.
    ''' </summary>
    Public Sub GeneralExpenseToString(ByRef GE As GeneralExpense, ByRef e As String, ByRef DIVS As String)
        Dim nj, nn, i As Integer
        Dim W As String
        Dim W1 As Date
        Try
            ' If EXP is Nothing, the exception path writes -1 and no item lines follow.
            nn = GE.EXP.GetUpperBound(0)
            e = e & CStr(nn) & vbNewLine
        Catch ex As Exception
            nn = -1
            e = e & CStr(nn) & vbNewLine
            Exit Sub
        End Try

        ' The field order is OrderNo, date, Name, Type, Cost, Quantity, Unit, Contact,
        ' ContactCompany, ContactTel and ContactEmail. This order is the record layout.
        For i = 0 To nn
            Try
                W = GE.EXP(i).OrderNo
                ' Empty text becomes a single space so the field is not written empty between
                ' tabs.
                If W = "" Then W = " "
            Catch ex As Exception
                W = " "
            End Try
            e = e & W & Chr(9)
            Try
                W1 = GE.EXP(i).Edate
                W = CStr(W1)
            Catch ex As Exception
                ' If the date cannot be read, today's OLE Automation number is written instead of
                ' a date string.
                W = CStr(Today.ToOADate)
            End Try
            e = e & W & Chr(9)
            Try
                W = GE.EXP(i).Name
                If W = "" Then W = " "
            Catch ex As Exception
                W = " "
            End Try
            e = e & W & Chr(9)
            Try
                W = GE.EXP(i).Type
                If W = "" Then W = " "
            Catch ex As Exception
                W = " "
            End Try
            e = e & W & Chr(9)
            Try
                W = CStr(GE.EXP(i).Cost)
                If W = "" Then W = CStr(0)
            Catch ex As Exception
                W = CStr(0)
            End Try
            e = e & W & Chr(9)
            Try
                W = GE.EXP(i).Quantity
                If W = "" Then W = " "
            Catch ex As Exception
                W = " "
            End Try
            e = e & W & Chr(9)
            Try
                W = GE.EXP(i).Unit
            Catch ex As Exception
                W = " "
            End Try
            e = e & W & Chr(9)
            Try
                W = GE.EXP(i).Contact
            Catch ex As Exception
                W = " "
            End Try
            e = e & W & Chr(9)
            Try
                W = GE.EXP(i).ContactCompany
                If W = "" Then W = " "
            Catch ex As Exception
                W = " "
            End Try
            e = e & W & Chr(9)
            Try
                W = GE.EXP(i).ContactTel
                If W = "" Then W = " "
            Catch ex As Exception
                W = " "
            End Try
            e = e & W & Chr(9)
            Try
                W = GE.EXP(i).ContactEmail
                If W = "" Then W = " "
            Catch ex As Exception
                W = " "
            End Try
            ' The last field ends the record with a newline instead of a tab.
            e = e & W & vbNewLine
        Next

    End Sub


    ''' <summary>
    ''' Reads the format written by GeneralExpensesToString, starting at character position n. On
    ''' return, n points past everything consumed.
    ''' </summary>
    Public Sub StringToGeneralExpenses(ByRef GEE() As GeneralExpense, ByRef e As String, ByRef n As Integer, ByRef DIVS As String)
        Dim i As Integer
        ' The count line runs from n to the next newline and holds the upper bound, not the number
        ' of items.
        Dim nm As Integer = e.IndexOf(vbNewLine, n)
        Dim S As String = e.Substring(n, nm - n)
        Dim nj As Integer = CInt(S)
        If nj >= 0 Then
            ' An upper bound of -1 means no expenses, as written for a Nothing list. GEE is then
            ' Nothing again, and n is advanced past the count line.
            ReDim GEE(nj)
        Else
            GEE = Nothing
            n = n + S.Length + 2
            Exit Sub
        End If
        ' The extra 2 skips vbNewLine's carriage return and line feed. For example, "2" + CRLF at
        ' n 0 leaves n at 3 and sizes GEE for 3 items.
        n = n + S.Length + 2
        For i = 0 To nj
            ' Each call parses one expense list and moves n past it, so the lists must be read in
            ' the order they were written.
            Call StringToGeneralExpense(GEE(i), e, n, DIVS)
        Next
    End Sub


End Module
