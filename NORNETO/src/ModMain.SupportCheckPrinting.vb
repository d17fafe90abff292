' Draws three ruled summary tables onto a print page: support stress checks per stage, support
' structural and geotechnical capacities per stage and support, and toe and slope stability
' results per stage. Each function first fills a two-dimensional string grid PText. Its first
' index is the printed column and its second index the printed row, with indices 0 and 1 as the
' two header lines and index 2 onward as body cells. A drawing pass then walks the columns left to
' right, drawing a 40-unit header box and 20-unit body boxes with roughly centred text, and
' returns a height derived from the row count. Values that cannot be read print as N/A, N/C or
' FAIL instead of stopping the page.
Option Strict Off
Option Explicit On

Partial Module ModMain


    ''' <summary>
    ''' Lays out supports across the page and stages down it. Printed column 1 holds labels and each
    ''' later column one support; its body rows give type, then name or stiffness, then one
    ''' stress-check ratio per stage from MyN1 to MyN2.
    ''' </summary>
    Public Function PrintSupportChecks(ByVal MySP() As Support, ByVal MyN1 As Integer, ByVal MyN2 As Integer,
                                       ByVal MyXo As Integer, ByVal MyYo As Integer, ByRef ev As System.Drawing.Printing.PrintPageEventArgs,
                                       ByRef MyInfo As ProjectInformation) As Integer
        ' Second index 2 is the type row, 3 the name row, and 4 onward one row per stage; for MyN1
        ' = 2 and MyN2 = 5, MaxCol is 7, and indices 4 to 7 hold stages 2 to 5.
        Dim MaxCol As Integer = (MyN2 - MyN1) + 4
        Dim MaxRow As Integer = MySP.GetUpperBound(0) + 2
        Dim i, j, N As Integer
        Dim MyPoint, MyPoint2 As New PointF
        Dim MyTextSize As Integer = 14
        Dim YO As Double = MyYo
        Dim XO As Double = MyXo
        Dim MyFont As New Font("Arial", MyTextSize, FontStyle.Bold)
        Dim myPen As New Pen(Drawing.Color.Black)
        Dim Box1, Box2, Box3, Box4 As Rectangle
        Dim MyWidth, MyHeight, MyWidthC, MyHeightC As Single
        Dim Left, Top, RowTop As Single
        Dim iWidth, iHeight, iLeft, iTop As Integer
        Dim PrintText As String
        Dim myBrush As New SolidBrush(Color.Black)
        ' One printed column per support plus the label column; the cap at 14 means supports past
        ' index 12 are not printed.
        MaxRow = Math.Min(MaxRow, 14)
        Dim PText(MaxRow, MaxCol) As String
        Dim LText As String
        Dim L, m2 As Integer
        ' TextHeight holds each printed column's width, indexed like the first PText index; index
        ' 0 is later set to 0 as the offset before the first column.
        Dim TextHeight() As Integer = New Integer(MaxRow) {}
        PText(1, 0) = "Support->"
        PText(1, 2) = "Type.  ->"
        PText(1, 3) = "Stage"
        ' Only unit systems 1 and 2 set the elevation label.
        Select Case MyInfo.UnitSystem
            Case 1 : PText(1, 1) = "Elev.ft->"
            Case 2 : PText(1, 1) = "Elev.m->"
        End Select
        For i = 2 To MaxRow
            N = i - 2
            PText(i, 0) = CStr(N)
            PText(i, 1) = CStr(Math.Round(MySP(N).Z, 2))
            ' LText fills the type row and PrintText the row below it: a name looked up by Index
            ' in the matching global table, a blank for rakers and fixed supports, or the spring
            ' stiffness Kx with units.
            Select Case MySP(N).Type
                Case 0 : LText = "Tieb." : PrintText = Tiebacks(MySP(N).Index).Name
                Case 1 : LText = "Strut" : PrintText = Struts(MySP(N).Index).Name
                Case 2 : LText = "Raker" : PrintText = " "
                Case 3 : LText = "Slab" : PrintText = Slabs(MySP(N).Index).Name
                Case 4 : LText = "Fixed" : PrintText = " "
                Case 5 : LText = "Spring"
                    Select Case MyInfo.UnitSystem
                        Case 1 : PrintText = CStr(Math.Round(MySP(N).Kx, 2)) & " k/in"
                        Case 2 : PrintText = CStr(Math.Round(MySP(N).Kx, 2)) & " kN/cm"
                    End Select
            End Select
            PText(i, 2) = LText
            PText(i, 3) = PrintText
        Next
        ' Printed row index i maps to stage L = MyN1 + i - 4, and the stage number also goes into
        ' the label column.
        For i = 4 To MaxCol
            L = MyN1 + i - 4
            PText(1, i) = CStr(L)
            For m2 = 2 To MaxRow
                N = m2 - 2
                ' A stage where the support is inactive, or where StressCheck throws, prints N/A
                ' rather than stopping the page.
                If MySP(N).IsActive(L) Then
                    Try : PText(m2, i) = CStr(Math.Round(MySP(N).StressCheck(L), 3))
                    Catch ex As Exception : PText(m2, i) = "N/A"
                    End Try
                Else
                    PText(m2, i) = "N/A"
                End If
            Next
        Next
        ' The label column is 80 wide, and each support column is 55.
        TextHeight(1) = 80
        For j = 2 To MaxRow : TextHeight(j) = 55 : Next
        MyFont.Dispose() : MyFont = New Font("Times New Roman", 12, FontStyle.Underline)
        PrintText = "Table: Summary of Support Stress Checks"
        ev.Graphics.DrawString(PrintText, MyFont, myBrush, XO, YO)
        YO = YO + 25
        Left = XO : iLeft = XO
        TextHeight(0) = 0
        ' iLeft accumulates the previous column's width, so column j starts at XO plus the widths
        ' of columns 1 to j-1; with widths 80 and 55, column 3 starts at XO + 135.
        For j = 1 To MaxRow
            MyWidth = TextHeight(j) : MyHeight = 40
            iLeft += TextHeight(j - 1)
            Left = iLeft : Top = YO
            ev.Graphics.DrawRectangle(myPen, Left, Top, MyWidth, MyHeight)
            MyFont.Dispose() : MyFont = New Font("Times New Roman", 8, FontStyle.Italic)
            ' Text is roughly centred by subtracting 2.5 units per character in the header and 3
            ' in the body from the column midpoint; a 55-wide column at 100 with the
            ' five-character 0.853 gives 127.5 - 15 = 112.5.
            iWidth = ((Left + (MyWidth / 2)) - (PText(j, 0).Length * 2.5))
            ev.Graphics.DrawString(PText(j, 0), MyFont, myBrush, iWidth, YO + 10)
            MyFont.Dispose() : MyFont = New Font("Times New Roman", 8, FontStyle.Regular)
            iWidth = ((Left + (MyWidth / 2)) - (PText(j, 1).Length * 2.5))
            ev.Graphics.DrawString(PText(j, 1), MyFont, myBrush, iWidth, YO + 25)
            For m2 = 2 To MaxCol
                ' Body row m2 sits below the 40-unit header at 20 units per row, so index 2 is at
                ' Top + 40 and index 4 at Top + 80.
                RowTop = Top + MyHeight + (20 * (m2 - 2))
                ev.Graphics.DrawRectangle(myPen, Left, RowTop, MyWidth, 20)
                iWidth = CInt((Left + (MyWidth / 2)) - (PText(j, m2).Length * 3))
                ev.Graphics.DrawString(PText(j, m2), MyFont, myBrush, iWidth, RowTop + 5)
            Next
        Next

        MyFont.Dispose() : myPen.Dispose() : myBrush.Dispose()
        ' MyHeight is 40 from the drawing loop, so the result is 40 + 20 * MaxCol; for MaxCol 7
        ' that is 180.
        PrintSupportChecks = CInt((MyHeight + (20 * MaxCol)))
    End Function
    ''' <summary>
    ''' The grid here runs the other way from the stress-check table: twelve printed columns, one
    ''' per quantity, and one body row per stage-support pair, with stages outer and supports inner.
    ''' </summary>
    Public Function PrintSupportCapacities(ByVal MySP() As Support, ByVal MyN1 As Integer, ByVal MyN2 As Integer,
                                           ByVal MyXo As Integer, ByVal MyYo As Integer, ByRef ev As System.Drawing.Printing.PrintPageEventArgs,
                                           ByRef MyInfo As ProjectInformation) As Integer
        ' Stages 1 to 3 with four supports give 3 * 4 + 1 = 13, so body rows use indices 2 to 13.
        Dim MaxCol As Integer = ((MyN2 - MyN1) + 1) * (MySP.GetUpperBound(0) + 1) + 1
        Dim MaxRow As Integer = 12
        Dim i, j, N As Integer
        Dim MyPoint, MyPoint2 As New PointF
        Dim MyTextSize As Integer = 14
        Dim YO As Double = MyYo
        Dim XO As Double = MyXo
        Dim MyFont As New Font("Arial", MyTextSize, FontStyle.Bold)
        Dim myPen As New Pen(Drawing.Color.Black)
        Dim Box1, Box2, Box3, Box4 As Rectangle
        Dim MyWidth, MyHeight, MyWidthC, MyHeightC As Single
        Dim Left, Top, RowTop As Single
        Dim iWidth, iHeight, iLeft, iTop As Integer
        Dim PrintText As String
        Dim myBrush As New SolidBrush(Color.Black)
        ' MaxRow is already 12, so the cap leaves it unchanged.
        MaxRow = Math.Min(MaxRow, 14)
        Dim PText(MaxRow, MaxCol) As String
        Dim L, m2 As Integer
        Dim TextHeight() As Integer = New Integer(MaxRow) {}
        Dim m1 As Integer
        PText(1, 0) = "Stage"
        PText(2, 0) = "Support"
        PText(3, 0) = "EL. "
        PText(4, 0) = "Stress"
        PText(5, 0) = "Pall"
        PText(6, 0) = "Pult"
        PText(7, 0) = "PallGEO"
        PText(8, 0) = "PultGEO"
        PText(9, 0) = "PallSTR"
        PText(10, 0) = "PultSTR"
        PText(11, 0) = "LuV"
        PText(12, 0) = "LuH"
        Select Case MyInfo.UnitSystem
            Case 1 : PText(1, 1) = "No." : PText(2, 1) = "No." : PText(3, 1) = "(ft)" : PText(4, 1) = "Check"
                PText(5, 1) = "(k)" : PText(6, 1) = "(k)" : PText(7, 1) = "(k)" : PText(8, 1) = "(k)" : PText(9, 1) = "(k)" : PText(10, 1) = "(k)" : PText(11, 1) = "(ft)" : PText(12, 1) = "(ft)"
            Case 2 : PText(1, 1) = "No." : PText(2, 1) = "No." : PText(3, 1) = "(m)" : PText(4, 1) = "Check"
                PText(5, 1) = "(kN)" : PText(6, 1) = "(kN)" : PText(7, 1) = "(kN)" : PText(8, 1) = "(kN)" : PText(9, 1) = "(kN)" : PText(10, 1) = "(kN)" : PText(11, 1) = "(m)" : PText(12, 1) = "(m)"
        End Select
        ' i is incremented before each use, so the first pair lands at body index 2.
        i = 1
        For m1 = MyN1 To MyN2
            For N = 0 To MySP.GetUpperBound(0)
                i += 1
                PText(1, i) = CStr(m1)
                PText(2, i) = CStr(N)
                ' The elevation is printed unrounded, unlike the other values.
                PText(3, i) = CStr(MySP(N).Z)
                If MySP(N).IsActive(m1) Then
                    Try : PText(4, i) = CStr(Math.Round(MySP(N).StressCheck(m1), 3))
                    Catch ex As Exception : PText(4, i) = "N/A"
                    End Try
                    Try : PText(5, i) = CStr(Math.Round(MySP(N).Pall(m1), 2))
                    Catch ex As Exception : PText(5, i) = "N/A"
                    End Try
                    Try : PText(6, i) = CStr(Math.Round(MySP(N).Pult(m1), 2))
                    Catch ex As Exception : PText(6, i) = "N/A"
                    End Try
                    ' Geotechnical capacities are read only for type 0 supports, and outside any
                    ' Try.
                    If MySP(N).Type = 0 Then
                        PText(7, i) = CStr(Math.Round(MySP(N).PallGEO(m1), 2))
                        PText(8, i) = CStr(Math.Round(MySP(N).PultGEO(m1), 2))
                    Else
                        PText(7, i) = "N/A"
                        PText(8, i) = "N/A"
                    End If
                    ' PallSTR and PultSTR share one Try, so a throw from PultSTR also replaces an
                    ' already written PallSTR with N/A.
                    Try
                        PText(9, i) = CStr(Math.Round(MySP(N).PallSTR(m1), 2))
                        PText(10, i) = CStr(Math.Round(MySP(N).PultSTR(m1), 2))
                    Catch ex As Exception
                        PText(9, i) = "N/A"
                        PText(10, i) = "N/A"

                    End Try
                    ' Unbraced lengths print only when custom values are in use.
                    If MySP(N).UseCustomUnbraced Then
                        PText(11, i) = CStr(Math.Round(MySP(N).LuV, 2))
                        PText(12, i) = CStr(Math.Round(MySP(N).LuH, 2))
                    Else
                        PText(11, i) = "N/A"
                        PText(12, i) = "N/A"
                    End If
                Else
                    PText(4, i) = "N/A"
                    PText(5, i) = "N/A"
                    PText(6, i) = "N/A"
                    PText(7, i) = "N/A"
                    PText(8, i) = "N/A"
                    PText(9, i) = "N/A"
                    PText(10, i) = "N/A"
                    PText(11, i) = "N/A"
                    PText(12, i) = "N/A"

                End If
            Next
        Next
        ' All twelve columns are 45 wide.
        TextHeight(1) = 45
        For j = 2 To MaxRow : TextHeight(j) = 45 : Next
        MyFont.Dispose() : MyFont = New Font("Times New Roman", 12, FontStyle.Underline)
        PrintText = "Table: Summary of Support Structural & Geotechnical Capacities"
        ev.Graphics.DrawString(PrintText, MyFont, myBrush, XO, YO)
        YO = YO + 25
        Left = XO : iLeft = XO
        TextHeight(0) = 0
        For j = 1 To MaxRow
            MyWidth = TextHeight(j) : MyHeight = 40
            iLeft += TextHeight(j - 1)
            Left = iLeft : Top = YO
            ev.Graphics.DrawRectangle(myPen, Left, Top, MyWidth, MyHeight)
            MyFont.Dispose() : MyFont = New Font("Times New Roman", 8, FontStyle.Italic)
            iWidth = ((Left + (MyWidth / 2)) - (PText(j, 0).Length * 2.5))
            ev.Graphics.DrawString(PText(j, 0), MyFont, myBrush, iWidth, YO + 10)
            MyFont.Dispose() : MyFont = New Font("Times New Roman", 8, FontStyle.Regular)
            iWidth = ((Left + (MyWidth / 2)) - (PText(j, 1).Length * 2.5))
            ev.Graphics.DrawString(PText(j, 1), MyFont, myBrush, iWidth, YO + 25)
            For m2 = 2 To MaxCol
                RowTop = Top + MyHeight + (20 * (m2 - 2))
                ev.Graphics.DrawRectangle(myPen, Left, RowTop, MyWidth, 20)
                iWidth = CInt((Left + (MyWidth / 2)) - (PText(j, m2).Length * 3))
                ev.Graphics.DrawString(PText(j, m2), MyFont, myBrush, iWidth, RowTop + 5)
            Next
        Next
        MyFont.Dispose() : myPen.Dispose() : myBrush.Dispose()
        ' With 13 as MaxCol, this returns 40 + 260 = 300.
        PrintSupportCapacities = CInt((MyHeight + (20 * MaxCol)))
    End Function

    ''' <summary>
    ''' Prints one body row per stage with the toe embedment result and the critical slope stability
    ''' circle, across seven printed columns, each 80 wide.
    ''' </summary>
    Public Function Print_ToeSlopeFS(ByVal MyST() As Stage, ByVal MyXo As Integer, ByVal MyYo As Integer, ByRef ev As System.Drawing.Printing.PrintPageEventArgs, ByRef DS As DesignSection) As Integer
        ' Body indices 2 to MaxRow map to stages 0 onward, so MaxRow is the stage count plus 1.
        Dim MaxRow As Integer = MyST.GetUpperBound(0) + 2
        Dim i, j, N As Integer
        Dim MyPoint, MyPoint2 As New System.Drawing.PointF
        Dim MyTextSize As Integer = 14
        Dim YO As Double = MyYo
        Dim XO As Double = MyXo
        Dim MyFont As New System.Drawing.Font("Arial", MyTextSize, System.Drawing.FontStyle.Bold)
        Dim myPen As New System.Drawing.Pen(System.Drawing.Color.Black)
        Dim Box1, Box2, Box3, Box4 As Rectangle
        Dim MyWidth, MyHeight, MyWidthC, MyHeightC As Single
        Dim Left, Top, RowTop As Single
        Dim iWidth, iHeight, iLeft, iTop As Integer
        Dim PrintText As String
        Dim myBrush As New System.Drawing.SolidBrush(System.Drawing.Color.Black)
        ' The second dimension follows the stages here, and the first dimension of 8 covers
        ' printed columns 1 to 7.
        Dim PText(8, MaxRow) As String
        Dim LText As String
        Dim L, m2 As Integer
        Dim TextHeight(8) As Integer
        PText(1, 0) = "Stage"
        PText(2, 0) = "Toe FS"
        PText(3, 0) = "FS 1.0 Embed"
        PText(4, 0) = "FS 1.0 EL"
        PText(5, 0) = "Slope"
        PText(6, 0) = "Xcenter"
        PText(7, 0) = "ELcenter"

        PText(1, 1) = "  "
        PText(2, 1) = "  "
        ' Units come from the global GeneralInfo, not from a passed project information object.
        If GeneralInfo.UnitSystem = 1 Then
            PText(3, 1) = "(ft)"
            PText(4, 1) = "(ft)"
            PText(5, 1) = " FS "
            PText(6, 1) = "(ft)"
            PText(7, 1) = "(ft)"
        Else
            PText(3, 1) = "(m)"
            PText(4, 1) = "(m)"
            PText(5, 1) = " FS "
            PText(6, 1) = "(m)"
            PText(7, 1) = "(m)"
        End If
        For i = 2 To MaxRow
            N = i - 2
            PText(1, i) = "Stage " & CStr(i - 2)
            PText(2, i) = CStr(Math.Round(MyST(N).ToeFS, 2))
            ' Embedment depth and its elevation print only when the stage has not failed and ToeFS
            ' is at least 1.0; any exception while reading them, including the wall lookup, prints
            ' N/C.
            Try
                If Not MyST(N).HasFailed Then
                    If MyST(N).ToeFS >= 1.0 Then
                        PText(3, i) = CStr(Math.Round(MyST(N).ReqToe, 2))
                        ' The elevation is the wall elevation at this stage's excavation index
                        ' minus the required toe; 100 minus 12.3 gives 87.7.
                        PText(4, i) = CStr(Math.Round(DS.MyWall(0).EL(DS.MyWall(0).iExc(N)) - MyST(N).ReqToe, 2))
                    Else
                        PText(3, i) = "FAIL"
                        PText(4, i) = "FAIL"
                    End If
                Else
                    PText(3, i) = "FAIL"
                    PText(4, i) = "FAIL"
                End If
            Catch ex As Exception
                PText(3, i) = "N/C"
                PText(4, i) = "N/C"
            End Try
            ' The slope FS and the circle centre print only when slope stability was calculated
            ' for the stage.
            If MyST(N).SlopeStabIsCalculated Then
                PText(5, i) = CStr(Math.Round(MyST(N).SLPcrit.FSrot, 2))
                PText(6, i) = CStr(Math.Round(MyST(N).SLPcrit.X, 2))
                PText(7, i) = CStr(Math.Round(MyST(N).SLPcrit.Y, 2))
            Else
                PText(5, i) = "N/C" : PText(6, i) = "N/C"
                PText(7, i) = "N/C"
            End If
        Next

        TextHeight(1) = 80
        TextHeight(2) = 80
        For j = 3 To 7 : TextHeight(j) = 80 : Next
        MyFont.Dispose() : MyFont = New System.Drawing.Font("Times New Roman", 12, System.Drawing.FontStyle.Underline)
        PrintText = "Table: Summary of Toe Stability and Slope Stability Analyses"
        ev.Graphics.DrawString(PrintText, MyFont, myBrush, XO, YO)
        YO = YO + 25
        Left = XO : iLeft = XO
        TextHeight(0) = 0
        For j = 1 To 7
            MyWidth = TextHeight(j) : MyHeight = 40
            iLeft += TextHeight(j - 1)
            Left = iLeft : Top = YO
            ev.Graphics.DrawRectangle(myPen, Left, Top, MyWidth, MyHeight)
            MyFont.Dispose() : MyFont = New System.Drawing.Font("Times New Roman", 8, System.Drawing.FontStyle.Italic)
            iWidth = ((Left + (MyWidth / 2)) - (PText(j, 0).Length * 2.5))
            ev.Graphics.DrawString(PText(j, 0), MyFont, myBrush, iWidth, YO + 10)
            MyFont.Dispose() : MyFont = New System.Drawing.Font("Times New Roman", 8, System.Drawing.FontStyle.Regular)
            iWidth = ((Left + (MyWidth / 2)) - (PText(j, 1).Length * 2.5))
            ev.Graphics.DrawString(PText(j, 1), MyFont, myBrush, iWidth, YO + 25)
            For m2 = 2 To MaxRow
                RowTop = Top + MyHeight + (20 * (m2 - 2))
                ev.Graphics.DrawRectangle(myPen, Left, RowTop, MyWidth, 20)
                iWidth = ((Left + (MyWidth / 2)) - (PText(j, m2).Length * 3))
                ev.Graphics.DrawString(PText(j, m2), MyFont, myBrush, iWidth, RowTop + 5)
            Next
        Next
        MyFont.Dispose() : MyFont = New System.Drawing.Font("Times New Roman", 10, System.Drawing.FontStyle.Regular)
        PrintText = "Notations: A) Toe FS reports embedment FS. For multiple supports taking moments of all pressures below" & vbNewLine
        PrintText += "lowest support levels. Then FS = MSdrive/MSresist" & vbNewLine
        PrintText += "Slope Stability Results: Critical Circle Center Xcenter, ELcenter"
        ' The notes start 30 units below the top of the last body cell drawn.
        YO = RowTop + 30
        ev.Graphics.DrawString(PrintText, MyFont, myBrush, XO, YO)
        YO = YO + 50
        MyFont.Dispose() : myPen.Dispose() : myBrush.Dispose()
        ' Five stages give MaxRow 6, so this returns 40 + 120 + 70 = 230.
        Print_ToeSlopeFS = CInt((MyHeight + (20 * MaxRow) + 70))
    End Function

End Module
