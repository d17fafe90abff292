' Builds and prints per-slice slope stability results, and computes the per-slice quantities
' behind them. Slice_Parameters_RTwal takes the surface nodes in S.xs/S.ys and sizes the node and
' slice arrays through Reset_SliceDimensions. It then fills node values (ground level, pore
' pressures, strength) and slice values (base angle, length, weight, water forces) from the stage,
' wall, groundwater and soil routines. PrintSlopeSliceResults and GenerateSlopeSliceTable read
' those same arrays over a node range nn1..nn2 into a string grid; the first draws it on a print
' page and the second hands it back to the caller. PrintSlopeSearchAssumptions prints the
' SlopeSearch settings as one text block, and Set_SliceRadii fills S.rs, which must already be
' sized by Reset_SliceDimensions.
Option Strict Off
Option Explicit On

Imports NORNETO.MODsoils
Imports NORNETO.ModMain
Imports NORNETO.MOD_DesignSections
Imports NORNETO.MOD_RT_WALL

Partial Module MOD_SlopeStabl
    'Fill Table with Critical Slice Results
    Function PrintSlopeSliceResults _
        (ByRef SL As SlopeSurface, ByRef SLP As SlopePoint, ByVal MyN As Int32, ByRef nn1 As Integer, ByRef nn2 As Integer,
         ByRef MyREP As PrintReport, ByVal MyXo As Integer, ByVal MyYo As Integer, ByRef ev As System.Drawing.Printing.PrintPageEventArgs,
         ByRef DS As DesignSection) As Integer
        Dim iRow, iCol As Integer
        ' Fifteen table columns; the Min with 16 below leaves this at 15, so the Nr column that
        ' GenerateSlopeSliceTable adds is not printed here.
        Dim MxC As Integer = 15 '# of columns
        Dim MxR As Integer '# of rows
        Dim SlopeTablesStartY As Integer

        Dim NcontrolRebar As New PointF
        Dim Nrebar As New PointF

        Dim TextHeightADJ As Integer = 14
        Dim Yo As Double = MyYo 'Starting Y
        Dim Xo As Double = MyXo
        Dim myFont As New Font("Arial", TextHeightADJ, FontStyle.Bold)
        Dim myPen As New Pen(Color.Black)

        Dim TextRectangle As Rectangle
        Dim ColumnWidth, RowHeight As Single
        Dim ColumnWidthInc2, RowHeightInc As Single
        Dim x1, x2, y1, y2 As Single
        Dim tX, tY As Integer
        Dim tstring As String
        Dim txtDefinition As String
        Dim txtDefinUnit As String
        Dim txtlabel As String
        Dim txtlabelUnit As String
        Dim myBrush As New SolidBrush(Color.Black)

        MxC = System.Math.Min(MxC, 16)

        ' One row per slice plus the two header rows: Wn has an index for every slice, so data
        ' rows 2 to Wn upper bound + 2 hold them all.
        MxR = SL.Wn.GetUpperBound(0) + 2


        ' The first index is the column and the second the row; row 0 holds labels, row 1 units
        ' and rows 2 onward data, while column 0 stays unused.
        Dim SlopeTable(MxC, MxR) As String
        Dim TabelColumnWidth(MxC) As Integer
        SlopeTable(1, 0) = "Node"
        SlopeTable(2, 0) = "x1"
        SlopeTable(3, 0) = "ys1"
        SlopeTable(4, 0) = "yt1"
        SlopeTable(5, 0) = "an"
        SlopeTable(6, 0) = "Fr"
        SlopeTable(7, 0) = "c"
        SlopeTable(8, 0) = "Wn"
        SlopeTable(9, 0) = "ubF"
        SlopeTable(10, 0) = "utF"
        SlopeTable(11, 0) = "tr"
        SlopeTable(12, 0) = "TnL"
        SlopeTable(13, 0) = "TnR"
        SlopeTable(14, 0) = "PnL"
        SlopeTable(15, 0) = "PnR"
        SlopeTable(1, 1) = " # "

        SlopeTable(5, 1) = "deg"
        SlopeTable(6, 1) = "deg"


        ' Unit system 1 labels in ft/ksf/k/ft and 2 in m/kPA/kN/m; any other value leaves these
        ' unit cells empty, and they later print as "N/CC".
        Select Case DS.MyInfo.UnitSystem
            Case 1
                For iCol = 2 To 4
                    SlopeTable(iCol, 1) = "ft"
                Next iCol
                SlopeTable(7, 1) = "ksf"
                For iCol = 8 To 15
                    SlopeTable(iCol, 1) = "k/ft"
                Next iCol
            Case 2
                For iCol = 2 To 4
                    SlopeTable(iCol, 1) = "m"
                Next iCol
                SlopeTable(7, 1) = "kPA"
                For iCol = 8 To 15
                    SlopeTable(iCol, 1) = "kN/m"
                Next iCol
        End Select

        iRow = 2
        Dim i, ii As Integer
        ii = 0
        ' Each node gives one row; TnR and PnR read Tn(i+1) and Pn(i+1), so nn2+1 must be within
        ' the node arrays. The angle goes from radians to degrees, e.g. an = 0.5236 prints 30.
        For i = nn1 To nn2
            ii = ii + 1
            ' Option Strict Off lets these numbers be stored into the string grid by implicit
            ' conversion.
            SlopeTable(1, iRow) = i
            SlopeTable(2, iRow) = Math.Round(SL.xs(i), 1)
            SlopeTable(3, iRow) = Math.Round(SL.ys(i), 1)
            SlopeTable(4, iRow) = Math.Round(SL.ytL(i), 1)
            SlopeTable(5, iRow) = Math.Round(SL.an(i) * 180 / Math.PI, 1)
            SlopeTable(6, iRow) = Math.Round(SL.fra(i), 1)
            SlopeTable(7, iRow) = Math.Round(SL.ca(i), 2)
            SlopeTable(8, iRow) = Math.Round(SL.Wn(i), 1)
            SlopeTable(9, iRow) = Math.Round(SL.UbF(i), 1)
            SlopeTable(10, iRow) = Math.Round(SL.UtF(i), 1)
            SlopeTable(11, iRow) = Math.Round(SL.Tr(i), 1)
            SlopeTable(12, iRow) = Math.Round(SL.Tn(i), 1)
            SlopeTable(13, iRow) = Math.Round(SL.Tn(i + 1), 1)
            SlopeTable(14, iRow) = Math.Round(SL.Pn(i), 1)
            SlopeTable(15, iRow) = Math.Round(SL.Pn(i + 1), 1)
            iRow = iRow + 1

            ' A page holds at most 51 data rows; nn2 is ByRef, so the caller gets back the last
            ' node printed, e.g. nn1 = 10 stops at i = 60 with nn2 = 60, and can continue from
            ' there.
            If ii = 51 Then
                nn2 = i
                Exit For
            End If
        Next i

        ' Every column is 45 units wide.
        TabelColumnWidth(1) = 45
        For iCol = 2 To MxC
            TabelColumnWidth(iCol) = 45
        Next iCol


        ' The last data row index is ii + 1, since data starts at row 2; the Min with 52 matches
        ' the 51-row cap.
        MxR = 1 + ii
        MxR = System.Math.Min(MxR, 52)
        ' Each font is disposed before the next one replaces it, so only one font object is live
        ' at a time.
        myFont.Dispose()
        myFont = New Font("Times New Roman", 12, FontStyle.Underline)

        Dim T50 As String = "Stage " & CStr(MyN) & ": Slope Stability Critical Slice Results, Rotation Point x= " & CStr(Math.Round(SLP.X, 2)) & " y= " & CStr(Math.Round(SLP.Y, 2)) & " FS= " & CStr(Math.Round(SLP.FSrot, 2))
        ev.Graphics.DrawString(T50, myFont, myBrush, Xo, Yo)
        Yo = Yo + 25

        ' Here iRow walks columns and iCol walks rows; any cell never written (Nothing compares
        ' equal to "") prints as "N/CC".
        For iRow = 1 To MxC
            For iCol = 0 To MxR
                If SlopeTable(iRow, iCol) = "" Then SlopeTable(iRow, iCol) = "N/CC"
            Next iCol
        Next iRow


        ' x2 advances by the previous column's width, and TabelColumnWidth(0) = 0 makes column 1
        ' start at Xo; column k starts at Xo + 45*(k-1).
        x1 = Xo
        x2 = x1
        TabelColumnWidth(0) = 0
        For iRow = 1 To MxC
            ColumnWidth = TabelColumnWidth(iRow)
            ' The header cell is 40 high, with the label drawn at +10 and the unit at +25.
            RowHeight = 40
            x2 = x2 + TabelColumnWidth(iRow - 1)
            x1 = x2
            y1 = Yo
            ev.Graphics.DrawRectangle(myPen, x1, y1, ColumnWidth, RowHeight)

            myFont.Dispose()
            myFont = New Font("Times New Roman", 8, FontStyle.Italic)
            ' Rough centring of about 2.5 units per character: "Node" in a 45-wide column starts
            ' near x1 + 22.5 - 10; tX is an Integer, so the position is rounded.
            tX = x1 + ColumnWidth / 2 - SlopeTable(iRow, 0).Length * 2.5
            ev.Graphics.DrawString(SlopeTable(iRow, 0), myFont, myBrush, tX, Yo + 10)

            myFont.Dispose()
            myFont = New Font("Times New Roman", 8, FontStyle.Regular)
            tX = x1 + ColumnWidth / 2 - SlopeTable(iRow, 1).Length * 2.5
            ev.Graphics.DrawString(SlopeTable(iRow, 1), myFont, myBrush, tX, Yo + 25)

            myFont.Dispose()
            myFont = New Font("Times New Roman", 6, FontStyle.Regular)

            For iCol = 2 To MxR
                ' Data rows are 15 high and stack below the header, so row iCol starts at y1 + 40
                ' + 15*(iCol - 2); the smaller 6-point font uses 3 units per character for
                ' centring.
                RowHeightInc = y1 + RowHeight + 15 * (iCol - 2)
                ev.Graphics.DrawRectangle(myPen, x1, RowHeightInc, ColumnWidth, 15)
                tX = x1 + ColumnWidth / 2 - SlopeTable(iRow, iCol).Length * 3
                ev.Graphics.DrawString(SlopeTable(iRow, iCol), myFont, myBrush, tX, RowHeightInc + 2)
            Next iCol
        Next iRow

        myFont.Dispose()
        myPen.Dispose()
        myBrush.Dispose()
        ' The return value is the vertical space used: RowHeight is 40 after the loop, so 51 rows
        ' (MxR = 52) give 40 + 20*52 = 1080.
        PrintSlopeSliceResults = RowHeight + 20 * MxR
    End Function


    ''' <summary>
    ''' Draws a title and then one multi-line paragraph describing the SlopeSearch settings;
    ''' RowHeightInc is never assigned, so the function always returns 200.
    ''' </summary>
    Function PrintSlopeSearchAssumptions _
        (ByRef S As SlopeSearch, ByRef MyREP As PrintReport, ByVal MyXo As Integer, ByVal MyYo As Integer, ByRef ev As System.Drawing.Printing.PrintPageEventArgs,
         ByRef DS As DesignSection) As Integer
        Dim iRow, iCol As Integer
        Dim MxC As Integer = 15 '# of columns
        Dim MxR As Integer '# of rows
        Dim SlopeTablesStartY As Integer

        Dim TextHeightADJ As Integer = 14
        Dim Yo As Double = MyYo 'Starting Y
        Dim Xo As Double = MyXo
        Dim myFont As New Font("Arial", TextHeightADJ, FontStyle.Bold)
        Dim myPen As New Pen(Color.Black)

        Dim TextRectangle As Rectangle
        Dim ColumnWidth, RowHeight As Single
        Dim ColumnWidthInc, RowHeightInc, LastColWidth As Single
        Dim x1, x2, y1, y2 As Single
        Dim tX, tY As Integer
        Dim tstring As String
        Dim txtDefinition As String
        Dim txtDefinUnit As String
        Dim txtlabel As String
        Dim txtlabelUnit As String
        Dim myBrush As New SolidBrush(Color.Black)

        Dim SlopeTable(MxC, MxR) As String
        Dim TabelColumnWidth(MxR) As Integer
        Dim u As String
        ' u is the length unit suffix; for a unit system other than 1 or 2 it stays Nothing and
        ' concatenates as empty text.
        Select Case DS.MyInfo.UnitSystem
            Case 1
                u = "ft"
            Case 2
                u = "m"
        End Select
        myFont = New Font("Times New Roman", 12, FontStyle.Underline)
        Dim tS As String = "Slope Stability Search Assumptions "
        ev.Graphics.DrawString(tS, myFont, myBrush, Xo, Yo)
        Yo = Yo + 25
        myFont = New Font("Times New Roman", 12, FontStyle.Regular)
        ' Lines are joined with vbCrLf so that the single DrawString call below renders every
        ' setting on its own line.
        tS = "Maximum number of Iterations= " & CStr(S.nIter) & "      Tolerance=" & CStr(S.TOL) & "%" & vbCrLf

        tS = tS & "Maximum slice width= " & CStr(System.Math.Round(S.DX, 3)) & " " & u & vbCrLf
        tS &= "Search Limits from top left corner of wall" & vbCrLf

        'Left= 77 ft, Right= 0 ft, Horizontal Intervals= 15
        'Top= 0 ft, Bottom= -162 ft, Vertical Intervals= 15

        tS = tS & "Left= " & CStr(S.xL) & " " & u & ", Right= " & CStr(S.xR) & " " & u & ", Horizontal Intervals= " & CStr(S.nX) & vbCrLf
        tS = tS & "Top= " & CStr(S.yT) & " " & u & ", Bottom= " & CStr(S.yB) & " " & u & ", Vertical Intervals= " & CStr(S.nY) & vbCrLf

        Dim Ts2 As String
        ' Ts2 is reused for every line, so an R_FinType, SUP_Type or VER_Type value with no
        ' matching case repeats the text of the previous setting.
        Select Case S.R_StartType
            Case 0
                Ts2 = "Radius search starts from bottom of wall + " & CStr(S.Rs_FromBot) & " " & u
            Case 1
                Ts2 = "Radius search starts from subgrade Elevation + " & CStr(S.Rs_FromSub) & " " & u
        End Select
        tS = tS & Ts2 & vbCrLf

        Select Case S.R_FinType
            Case 0
                Ts2 = "Search radius finishes at bottom of model"
            Case 1
                Ts2 = "Search radius finished to start radius + " & CStr(S.Rf_StrP) & " " & u
            Case 2
                Ts2 = "Search Radius finishes at Elevation " & CStr(S.Rf_EL) & " " & u
        End Select
        tS = tS & Ts2 & vbCrLf


        ' nR is printed as the number of radius intervals between the start and finish radii
        ' described above.
        tS = tS & CStr(S.nR) & " radii intervals are used" & vbCrLf
        If S.IncludeAct Then
            Ts2 = "Active angle limit of " & CStr(S.A_act) & " deg from vertical is used/"
        Else
            Ts2 = "Active angle limit is not used."
        End If
        tS = tS & Ts2 & vbCrLf
        If S.IncludePas Then
            Ts2 = "Passive angle limit of " & CStr(S.A_pas) & " deg from vertical is used/"
        Else
            Ts2 = "Passive angle limit is not used."
        End If
        tS = tS & Ts2 & vbCrLf
        Select Case S.SUP_Type
            Case 0
                Ts2 = "Support Reactions are included in slope stability."
            Case 1
                Ts2 = "Service Support Capacities are included in slope stability."
            Case 2
                Ts2 = "Ultimate Support Capacities are included in slope stability."
            Case 3
                Ts2 = "Support Reactions are IGNORED in slope stability."
        End Select
        tS = tS & Ts2 & vbCrLf
        ' UseWallVult is reported only when wall shear is included at all.
        If S.UseWallShear Then
            Ts2 = "Wall shear capacity is included for stability surfaces intersecting the wall (note: soldier pile wall=0)"
            If S.UseWallVult Then
                Ts2 = Ts2 & vbCrLf & "Ultimate wall shear capacity is used."
            End If
        Else
            Ts2 = "Wall shear capacity is not included in slope stability."
        End If
        tS = tS & Ts2 & vbCrLf
        ' Only the at-rest and active/passive cases use face intervals, so VER_Ndiv is printed
        ' only for types 1 and 2.
        Select Case S.VER_Type
            Case 0
                Ts2 = "Shear and lateral force on vertical start and end faces is ignored"
            Case 1
                Ts2 = "Shear and lateral force on vertical start and end faces is based on at-rest conditions" & vbCrLf &
                "Number of intervals on vertical start and end faces = " & S.VER_Ndiv
            Case 2
                Ts2 = "Shear and lateral force on vertical start and end faces is based on active/passive conditions" & vbCrLf &
                "Number of intervals on vertical start and end faces = " & S.VER_Ndiv
        End Select
        tS = tS & Ts2 & vbCrLf

        ev.Graphics.DrawString(tS, myFont, myBrush, Xo, Yo)

        PrintSlopeSearchAssumptions = RowHeightInc + 200
    End Function

    ''' <summary>
    ''' Fills TableS with the same grid as the printed table plus an Nr column and no 51-row cap;
    ''' the result value is never set, so it returns 0 and the output is TableS itself.
    ''' </summary>
    Function GenerateSlopeSliceTable _
        (ByRef TableS(,) As String, ByRef SL As SlopeSurface, ByRef SLP As SlopePoint, ByVal MyN As Int32, ByRef nn1 As Integer, ByRef nn2 As Integer, ByRef DS As DesignSection) As Integer
        Dim iRow, iCol As Integer
        Dim MxC As Integer = 16 '# of columns
        Dim MxR As Integer '# of rows


        MxC = System.Math.Min(MxC, 16)
        ' Rows 2 to MxR hold nodes nn1..nn2, e.g. nn1 = 0 and nn2 = 9 give MxR = 11 and ten data
        ' rows.
        MxR = System.Math.Min(SL.Wn.GetUpperBound(0), nn2 - nn1) + 2

        ' ReDim replaces the caller's array, since TableS is ByRef, so any earlier contents are
        ' lost.
        ReDim TableS(MxC, MxR)


        TableS(1, 0) = "Node"
        TableS(2, 0) = "x1"
        TableS(3, 0) = "ys1"
        TableS(4, 0) = "yt1"
        TableS(5, 0) = "an"
        TableS(6, 0) = "Fr"
        TableS(7, 0) = "c"
        TableS(8, 0) = "Wn"
        TableS(9, 0) = "ubF"
        TableS(10, 0) = "utF"
        TableS(11, 0) = "tr"
        ' Inserting Nr at column 12 shifts TnL, TnR, PnL and PnR one column right compared with
        ' the printed table.
        TableS(12, 0) = "Nr"
        TableS(13, 0) = "TnL"
        TableS(14, 0) = "TnR"
        TableS(15, 0) = "PnL"
        TableS(16, 0) = "PnR"
        TableS(1, 1) = " # "

        TableS(5, 1) = "deg"
        TableS(6, 1) = "deg"
        Select Case DS.MyInfo.UnitSystem
            Case 1
                For iCol = 2 To 4
                    TableS(iCol, 1) = "ft"
                Next iCol
                TableS(7, 1) = "ksf"
                For iCol = 8 To 16
                    TableS(iCol, 1) = "k/ft"
                Next iCol
            Case 2
                For iCol = 2 To 4
                    TableS(iCol, 1) = "m"
                Next iCol
                TableS(7, 1) = "kPA"
                For iCol = 8 To 16
                    TableS(iCol, 1) = "kN/m"
                Next iCol
        End Select


        iRow = 2
        Dim i, ii As Integer
        ii = 0
        ' nn2 is not changed here, unlike in PrintSlopeSliceResults.
        For i = nn1 To nn2
            ii = ii + 1
            TableS(1, iRow) = i
            TableS(2, iRow) = Math.Round(SL.xs(i), 1)
            TableS(3, iRow) = Math.Round(SL.ys(i), 1)
            TableS(4, iRow) = Math.Round(SL.ytL(i), 1)
            TableS(5, iRow) = Math.Round(SL.an(i) * 180 / Math.PI, 1)
            TableS(6, iRow) = Math.Round(SL.fra(i), 1)
            TableS(7, iRow) = Math.Round(SL.ca(i), 2)
            TableS(8, iRow) = Math.Round(SL.Wn(i), 1)
            TableS(9, iRow) = Math.Round(SL.UbF(i), 1)
            TableS(10, iRow) = Math.Round(SL.UtF(i), 1)
            TableS(11, iRow) = Math.Round(SL.Tr(i), 1)
            TableS(12, iRow) = Math.Round(SL.Nr(i), 1)
            TableS(13, iRow) = Math.Round(SL.Tn(i), 1)
            TableS(14, iRow) = Math.Round(SL.Tn(i + 1), 1)
            TableS(15, iRow) = Math.Round(SL.Pn(i), 1)
            TableS(16, iRow) = Math.Round(SL.Pn(i + 1), 1)
            iRow = iRow + 1
        Next i


        ' Any cell never written, such as unit cells for an unknown unit system, becomes "N/CC".
        For iRow = 1 To MxC
            For iCol = 0 To MxR
                If TableS(iRow, iCol) = "" Then TableS(iRow, iCol) = "N/CC"
            Next iCol
        Next iRow

    End Function
    ''' <summary>
    ''' Node arrays get indices 0..n1 and slice arrays 0..n; ReDim without Preserve resets every
    ''' value to zero. Slice_Parameters_RTwal passes n1 = last node index and n = n1 - 1, giving one
    ''' slice between each pair of adjacent nodes.
    ''' </summary>
    Public Sub Reset_SliceDimensions(ByRef S As SlopeSurface, ByVal n1 As Integer, n As Integer)

        ReDim S.c(n1)
        ReDim S.fr(n1)
        ReDim S.xt(n1)
        ReDim S.ytL(n1)
        ReDim S.ytR(n1)
        ReDim S.r(n1)
        ReDim S.ub(n1)
        ReDim S.ut(n1)
        ReDim S.st(n1)
        ReDim S.sve(n1)
        ReDim S.Pn(n1)
        ReDim S.Tn(n1)


        ReDim S.ca(n)
        ReDim S.fra(n)
        ReDim S.rs(n)
        ReDim S.an(n)
        ReDim S.Tr(n)
        ReDim S.TrSupU(n)
        ReDim S.Nr(n)
        ReDim S.Ln(n)
        ReDim S.Wn(n)
        ReDim S.PySUP(n)
        ReDim S.PxSUP(n)
        ReDim S.UbF(n)
        ReDim S.UtF(n)
        ReDim S.UlF(n)
        ReDim S.UlR(n)
        ReDim S.DT(n)
        ReDim S.DP(n)
        ReDim S.Qy(n)
        ReDim S.Qx(n)

    End Sub

    ''' <summary>
    ''' Each rs(i) is the distance from (xc, Yc) to the midpoint of slice i's base: nodes (0,0) and
    ''' (2,0) with centre (1,5) give midpoint (1,0) and rs = 5. S.rs must hold at least n entries.
    ''' </summary>
    Public Sub Set_SliceRadii(ByRef S As SlopeSurface, ByRef xc As Double, ByRef Yc As Double)
        Dim n, i As Integer
        Dim x1, y1 As Double

        n = S.xs.GetUpperBound(0)
        For i = 0 To n - 1
            x1 = (S.xs(i) + S.xs(i + 1)) / 2
            y1 = (S.ys(i) + S.ys(i + 1)) / 2

            S.rs(i) = System.Math.Sqrt((x1 - xc) ^ 2 + (y1 - Yc) ^ 2)
        Next i

    End Sub


    Public Sub Slice_Parameters_RTwal _
        (ByRef MyN As Int32, ByRef S As SlopeSurface, ByRef ST As Stage, ByRef MyW As Wall, ByRef GWT As GroundWater,
         ByRef MyB As Boring, ByRef SL As SlopeSearch, ByRef MyU As Integer, ByRef MySoils() As Soil, ByRef tempUserCode As General_SoilCode, ByRef DS As DesignSection, ByRef R As RT_Wall, ByRef UseCustomLineMode As Boolean, ByRef UseSlopeCodeB As Boolean)
        Dim i, n, NotSymetrical As Integer
        Dim MyS As Soil
        Dim u As Double
        Dim Conv_ft As Double 'Conversion from ft
        Dim Conv_psf As Double

        Dim GWTL1(), GWTL2() As Double

        ' These defaults hold for MyU = 1 and any MyU below 1; MyU of 2 or more uses the
        ' reciprocals of the project conversion factors.
        Conv_ft = 1000
        Conv_psf = 144

        Select Case MyU
            Case 1
                Conv_ft = 1000
            Case Is >= 2
                Conv_ft = 1 / DS.ProjectInfo.ConvG

                Conv_psf = 1 / DS.ProjectInfo.ConvE

        End Select

        Dim ix As Integer

        ix = -1

        n = S.xs.GetUpperBound(0)
        ' This is the index of the last slice, with slice i lying between nodes i and i+1.
        NotSymetrical = n - 1 'assume axially symmetry case with trailing points

        Reset_SliceDimensions(S, n, NotSymetrical)

        ReDim GWTL1(n)
        ReDim GWTL2(n)
        ' Node loop: the ground surface level and the top pore pressure (clamped at zero) at each
        ' node's x come first, then the base strength and the base pore pressure.
        For i = 0 To n
            S.xt(i) = S.xs(i)
            S.ytL(i) = Y_Surface(MyN, S.xs(i), ST, MyW, R)
            S.ytR(i) = S.ytL(i)
            S.ut(i) = System.Math.Max(Water_UatXYZ(MyN, GWT, MyW, ST, ST, S.xt(i), S.ytL(i), 0, MyU, DS.ProjectInfo, DS), 0)


            GWTL1(i) = Water_EL(MyN, GWT, S.xs(i), MyW.X)

            ' Detect_RT_Wall_POS gives -1 where no RT wall is at the node. Otherwise the base
            ' takes cohesion from MyW.Fc with no friction, instead of taking strength from the
            ' soil.
            ix = Detect_RT_Wall_POS(R, S.xs(i), S.ys(i))
            If ix = -1 Then 'RT Wall Not used in this Position
                MyS = SoilAt_XYZ(MyN, S.xs(i), S.ys(i), ST, MyB, MyW, MySoils, tempUserCode, False, DS, UseCustomLineMode, UseSlopeCodeB, False)
                S.c(i) = MyS.c / Conv_ft
                ' Friction is stored in radians.
                S.fr(i) = MyS.fr * Math.PI / 180
            Else
                S.c(i) = MyW.Fc * Conv_psf
                S.fr(i) = 0
            End If
            ' If the point-based pressure call throws, Water_U gives the pressure from the
            ' groundwater position instead.
            Try
                u = Water_UatXYZ(MyN, GWT, MyW, ST, ST, S.xs(i), S.ys(i), 0, MyU, DS.ProjectInfo, DS)
            Catch ex As Exception
                u = Water_U(MyN, GWT, S.xs(i), S.ys(i), MyW.X, MyU, DS.ProjectInfo, DS)
            End Try
            ' Negative pore pressures are clamped to zero, and the clamped value is kept in u.
            S.ub(i) = System.Math.Max(u, 0)
            u = S.ub(i)

            ' GWTL2 holds the SVE value at each node; the slice weight below is built from it.
            GWTL2(i) = SVE(MyN, S.xs(i), S.ys(i), GWTL1(i), 0, ST, MyB, MyW, False, MyU, MySoils, DS, R, UseCustomLineMode, tempUserCode, True) 'Here static at-rest line=True
        Next i

        ' Slice loop. an is the base angle from the x-axis, positive when the base falls left to
        ' right: (0,0) to (4,-3) gives atan(3/4) = 0.6435 rad. Equal x values make the Double
        ' division infinite, so the angle becomes ±π/2.
        For i = 0 To NotSymetrical
            'alpha -> Angle from X-Axis
            'x x+1
            'y y+1
            'alpha=atan((y-y1)/(x+1-x))

            S.an(i) = System.Math.Atan((S.ys(i) - S.ys(i + 1)) / (S.xs(i + 1) - S.xs(i)))
            ' Base length, e.g. 5 for the (0,0) to (4,-3) example.
            S.Ln(i) = System.Math.Sqrt(CDbl(S.xs(i + 1) - S.xs(i)) ^ 2 + (S.ys(i + 1) - S.ys(i)) ^ 2)
            S.UlF(i) = Water_LineF(MyN, GWT, MyW, ST, S.xs(i), S.ys(i), S.xs(i), S.ytL(i), 1, MyU, DS.ProjectInfo, DS)

            ' Trapezoid weight: the mean of the node SVE values times the horizontal width, e.g. 2
            ' and 4 over a width of 3 give 9.
            S.Wn(i) = (GWTL2(i) + GWTL2(i + 1)) * System.Math.Abs(S.xs(i + 1) - S.xs(i)) / 2

            ' Water forces on the base and top are the mean node pressure times the base length.
            S.UbF(i) = S.Ln(i) * (S.ub(i) + S.ub(i + 1)) / 2
            S.UtF(i) = S.Ln(i) * (S.ut(i) + S.ut(i + 1)) / 2
        Next i

        ' ybic and ytic start at zero and are set ByRef by the footing routines; any exception
        ' there is swallowed, so Qy_Slice receives whatever limits were reached.
        Dim ybic, ytic As Double

        Try
            Find_Ylimits_Footings(MyN, MyW, DS.Supports, Footings, ybic, ytic, SL)
        Catch ex As Exception
        End Try


        Try
            ' Only buildings active in stage MyN add footing limits, and each failure is skipped
            ' without stopping the loop.
            For i = 0 To Buildings.GetUpperBound(0)
                If Buildings(i).IsActive(MyN) Then
                    Try
                        Find_Ylimits_BuildingFootings(MyN, MyW, DS.Supports, Buildings(i).Foot, ybic, ytic, SL, True)
                    Catch ex As Exception
                    End Try
                End If
            Next
        Catch ex As Exception
        End Try

        Qy_Slice(MyN, ybic, ytic, S, ST, MyW, SL, DS, tempUserCode)

        ' A slice's right-side water force equals the next slice's left-side force.
        For i = 0 To NotSymetrical - 1
            S.UlR(i) = S.UlF(i + 1)
        Next

        ' After the loop i equals NotSymetrical (n = 5 gives a loop of 0..3 and exit with i = 4),
        ' so the last slice's right force is computed at the final node n.
        S.UlR(i) = Water_LineF(MyN, GWT, MyW, ST, S.xs(n), S.ys(n), S.xs(n), S.ytR(n), 1, MyU, DS.ProjectInfo, DS)

    End Sub

End Module
