''' <summary>
''' Reads steel sheet pile sections from the '~'-separated text file TXTdata\SHEETPILESDATA.TXT
''' under ParentDirectory, converts them to and from a line-based record string, prints them as a
''' table, maps one onto a SteelBeam, and draws its cross-section. Every reader loads the whole file
''' into one buffer and steps a position through it with GetTextToChar. Each file line is one record
''' of fifteen fields: Designation, Manufacturer, Country, Shape, Interlock, HotRolled, then A, b,
''' W, h, Tf, Tw, Ixx, Sxx and Alpha. The readers open file number 1 and close it in Finally, so
''' only one of them can use the file at a time.
''' </summary>
Module MOD_SheetPiles


    Public Structure SheetPile
        ''' <summary>
        ''' The text fields come from the first six '~'-separated columns of a data line, in the
        ''' order Designation, Manufacturer, Country, Shape, Interlock, HotRolled.
        ''' </summary>
        Dim Designation As String
        Dim Manufacturer As String
        Dim Country As String
        Dim Shape As String
        Dim Interlock As String
        Dim HotRolled As String


        ''' <summary>
        ''' The numeric fields are filled from the file in the order A, b, W, h, Tf, Tw, Ixx, Sxx,
        ''' Alpha, which is not their declaration order here.
        ''' </summary>
        Dim A As Double
        Dim W As Double
        Dim b As Double
        Dim h As Double
        Dim Tw As Double
        Dim Tf As Double
        Dim Ixx As Double
        Dim Sxx As Double
        ''' <summary>
        ''' Draw_SheetPileSection reads Alpha in degrees, and StringToSheetPile sets it to 45 when a
        ''' record comes from a version before 8.121.
        ''' </summary>
        Dim Alpha As Double


    End Structure

    ''' <summary>
    ''' Adds the first field of every data line to the combo box, in file order, and skips the rest
    ''' of each line.
    ''' </summary>
    Public Sub PopulateSheetPileList(ByRef MyCBX As ComboBox)

        Dim PATHUX As String
        Dim FILENUMBER As Integer
        Dim POS1, POS2 As Integer
        Dim PATHU As String = ParentDirectory & "TXTdata\DATABASE_v3MOD.txt"
        Dim STRARR, T1 As String
        Dim No_FILES As Integer
        Dim N As Integer
        Dim I As Integer
        Dim L1 As Integer
        Dim TEXT As String
        Dim i1 As Integer
        Dim MyLine As String
        Dim TXTARR As String
        Dim POSA As Integer

        Try

            ' The file number is fixed at 1, and the Finally block closes that same number.
            FILENUMBER = 1
            PATHU = ParentDirectory
            PATHU = PATHU & "TXTdata\SHEETPILESDATA.TXT"

            FileOpen(FILENUMBER, PATHU, OpenMode.Input)


            ' Each line gets a CRLF appended, so every record, including the last, ends in CRLF,
            ' and No_FILES counts the lines read.
            Do While Not EOF(FILENUMBER)
                MyLine = LineInput(FILENUMBER)
                TEXT = TEXT & MyLine & vbCrLf
                No_FILES += 1
            Loop

            L1 = TEXT.Length()
            POS2 = 0

            For I = 1 To No_FILES

                ' The text up to the first '~' is the designation. For example, at POS2 = 0 a line
                ' starting "S1~" returns "S1", and the next step moves POS2 to 3, just past the
                ' tilde.
                TXTARR = GetTextToChar(TEXT, POS2, L1, "~", True)
                MyCBX.Items.Add(TXTARR)
                ' The +1 steps over the one-character '~' delimiter.
                POS2 += TXTARR.Length + 1
                TXTARR = GetTextToChar(TEXT, POS2, L1, vbCrLf, True)

                ' The +2 steps over the two-character CRLF, so POS2 lands on the first character
                ' of the next line.
                POS2 += TXTARR.Length + 2
            Next

        Catch ex As Exception

            ' The message is shown only when the failure came before any line was read, such as a
            ' missing file. Errors after that are dropped without notice.
            If No_FILES = 0 Then MsgBox("Steel Sheet Pile file SHEETPILEDATA.DATA not found." & PATHU)

        Finally

            FileClose(1)

        End Try

    End Sub

    ''' <summary>
    ''' Same as the standard ComboBox overload, but fills an Elegant.Ui.ComboBox.
    ''' </summary>
    Public Sub PopulateSheetPileList(ByRef MyCBX As Elegant.Ui.ComboBox)

        Dim PATHUX As String
        Dim FILENUMBER As Integer
        Dim POS1, POS2 As Integer
        Dim PATHU As String = ParentDirectory & "TXTdata\DATABASE_v3MOD.txt"
        Dim STRARR, T1 As String
        Dim No_FILES As Integer
        Dim N As Integer
        Dim I As Integer
        Dim L1 As Integer
        Dim TEXT As String
        Dim i1 As Integer
        Dim MyLine As String
        Dim TXTARR As String
        Dim POSA As Integer

        Try

            FILENUMBER = 1
            PATHU = ParentDirectory
            PATHU = PATHU & "TXTdata\SHEETPILESDATA.TXT"

            FileOpen(FILENUMBER, PATHU, OpenMode.Input)


            Do While Not EOF(FILENUMBER)
                MyLine = LineInput(FILENUMBER)
                TEXT = TEXT & MyLine & vbCrLf
                No_FILES += 1
            Loop

            L1 = TEXT.Length()
            POS2 = 0

            For I = 1 To No_FILES

                TXTARR = GetTextToChar(TEXT, POS2, L1, "~", True)
                MyCBX.Items.Add(TXTARR)
                POS2 += TXTARR.Length + 1
                TXTARR = GetTextToChar(TEXT, POS2, L1, vbCrLf, True)

                POS2 += TXTARR.Length + 2
            Next

        Catch ex As Exception

            If No_FILES = 0 Then MsgBox("Steel Sheet Pile file SHEETPILEDATA.DATA not found." & PATHU)

        Finally

            FileClose(1)

        End Try

    End Sub

    ''' <summary>
    ''' Looks up the first record whose designation equals MYDES, ignoring case, and copies all
    ''' fifteen fields into MyST. If no record matches, MyST keeps the values it came in with.
    ''' </summary>
    Public Sub GetSheetPileFromDatabase(ByVal MYDES As String, ByRef MyST As MOD_SheetPiles.SheetPile)

        Dim PATHUX As String
        Dim FILENUMBER As Integer
        Dim POS1, POS2 As Integer
        Dim PATHU As String = ParentDirectory & "TXTdata\DATABASE_v3MOD.txt"
        Dim STRARR, T1 As String
        Dim No_FILES As Integer
        Dim N As Integer
        Dim I As Integer
        Dim L1 As Integer
        Dim TEXT As String
        Dim i1 As Integer
        Dim MyLine As String
        Dim TXTARR As String
        Dim POSA As Integer

        Try

            FILENUMBER = 1
            PATHU = ParentDirectory
            PATHU = PATHU & "TXTdata\SHEETPILESDATA.TXT"

            FileOpen(FILENUMBER, PATHU, OpenMode.Input)


            Do While Not EOF(FILENUMBER)
                MyLine = LineInput(FILENUMBER)
                TEXT = TEXT & MyLine & vbCrLf
                No_FILES += 1
            Loop

            ' The whole buffer goes through Smart_DecimalStringReplace before the CDbl conversions
            ' below, so each number is read from its output.
            Smart_DecimalStringReplace(TEXT, ".")
            L1 = TEXT.Length()
            POS2 = 0


            For I = 1 To No_FILES

                TXTARR = GetTextToChar(TEXT, POS2, L1, "~", True)
                POS2 += TXTARR.Length + 1

                ' Both sides are upper-cased and compared with vbTextCompare, and Exit For ends
                ' the scan at the first match.
                If StrComp(MYDES.ToUpper, TXTARR.ToUpper, vbTextCompare) = 0 Then

                    MyST.Designation = TXTARR

                    ' The fields after the designation must be read in file order, because each
                    ' read starts where the previous one ended.
                    TXTARR = GetTextToChar(TEXT, POS2, L1, "~", True)
                    MyST.Manufacturer = TXTARR
                    POS2 += TXTARR.Length + 1

                    TXTARR = GetTextToChar(TEXT, POS2, L1, "~", True)
                    MyST.Country = TXTARR
                    POS2 += TXTARR.Length + 1

                    TXTARR = GetTextToChar(TEXT, POS2, L1, "~", True)
                    MyST.Shape = TXTARR
                    POS2 += TXTARR.Length + 1

                    TXTARR = GetTextToChar(TEXT, POS2, L1, "~", True)
                    MyST.Interlock = TXTARR
                    POS2 += TXTARR.Length + 1

                    TXTARR = GetTextToChar(TEXT, POS2, L1, "~", True)
                    MyST.HotRolled = TXTARR
                    POS2 += TXTARR.Length + 1

                    TXTARR = GetTextToChar(TEXT, POS2, L1, "~", True)
                    MyST.A = CDbl(TXTARR)
                    POS2 += TXTARR.Length + 1

                    TXTARR = GetTextToChar(TEXT, POS2, L1, "~", True)
                    MyST.b = CDbl(TXTARR)
                    POS2 += TXTARR.Length + 1

                    TXTARR = GetTextToChar(TEXT, POS2, L1, "~", True)
                    MyST.W = CDbl(TXTARR)
                    POS2 += TXTARR.Length + 1

                    TXTARR = GetTextToChar(TEXT, POS2, L1, "~", True)
                    MyST.h = CDbl(TXTARR)
                    POS2 += TXTARR.Length + 1

                    TXTARR = GetTextToChar(TEXT, POS2, L1, "~", True)
                    MyST.Tf = CDbl(TXTARR)
                    POS2 += TXTARR.Length + 1

                    TXTARR = GetTextToChar(TEXT, POS2, L1, "~", True)
                    MyST.Tw = CDbl(TXTARR)
                    POS2 += TXTARR.Length + 1

                    TXTARR = GetTextToChar(TEXT, POS2, L1, "~", True)
                    MyST.Ixx = CDbl(TXTARR)
                    POS2 += TXTARR.Length + 1

                    TXTARR = GetTextToChar(TEXT, POS2, L1, "~", True)
                    MyST.Sxx = CDbl(TXTARR)
                    POS2 += TXTARR.Length + 1

                    ' Alpha is the last field, so it ends at CRLF and not at '~'. Nothing reads
                    ' POS2 after the Exit For that follows.
                    TXTARR = GetTextToChar(TEXT, POS2, L1, vbCrLf, True)
                    MyST.Alpha = CDbl(TXTARR)
                    POS2 += TXTARR.Length + 1

                    Exit For

                End If

                ' A row that does not match skips to the end of its line, plus 2 for the CRLF.
                TXTARR = GetTextToChar(TEXT, POS2, L1, vbCrLf, True)

                POS2 += TXTARR.Length + 2
            Next

        Catch ex As Exception

            If No_FILES = 0 Then MsgBox("Steel Sheet Pile file SHEETPILEDATA.DATA not found." & PATHU)

        Finally

            FileClose(1)

        End Try

    End Sub

    ''' <summary>
    ''' Fills five parallel arrays, one entry per data line, with designation, manufacturer, h, A
    ''' and W. Entry k of every array comes from line k+1, and fields the arrays do not hold are
    ''' read only to move the position on.
    ''' </summary>
    Public Sub UpdateSheetPileListFromDatabase_ARRAY(ByRef BM_L() As String, ByRef BM_M() As String, ByRef BM_D() As Double, ByRef BM_A() As Double, ByRef BM_W() As Double)

        Dim PATHUX As String
        Dim FILENUMBER As Integer
        Dim POS1, POS2 As Integer
        Dim PATHU As String = ParentDirectory & "TXTdata\DATABASE_v3MOD.txt"
        Dim STRARR, T1 As String
        Dim No_FILES As Integer
        Dim N As Integer
        Dim I As Integer
        Dim L1 As Integer
        Dim TEXT As String
        Dim i1 As Integer
        Dim MyLine As String
        Dim TXTARR As String
        Dim POSA As Integer

        Try

            FILENUMBER = 1
            PATHU = ParentDirectory
            PATHU = PATHU & "TXTdata\SHEETPILESDATA.TXT"

            FileOpen(FILENUMBER, PATHU, OpenMode.Input)


            Do While Not EOF(FILENUMBER)
                MyLine = LineInput(FILENUMBER)
                TEXT = TEXT & MyLine & vbCrLf
                No_FILES += 1
            Loop

            L1 = TEXT.Length()

            Smart_DecimalStringReplace(TEXT, ".")

            POS2 = 0

            ' The arrays are sized to the line count, and Preserve keeps any old values at indices
            ' that still fit. An empty file gives No_FILES = 0, which makes every array
            ' zero-length.
            ReDim Preserve BM_L(No_FILES - 1)
            ReDim Preserve BM_M(No_FILES - 1)
            ReDim Preserve BM_D(No_FILES - 1)
            ReDim Preserve BM_A(No_FILES - 1)
            ReDim Preserve BM_W(No_FILES - 1)

            For I = 1 To No_FILES

                ' Column 1 goes to BM_L and column 2 to BM_M.
                TXTARR = GetTextToChar(TEXT, POS2, L1, "~", True)
                POS2 += TXTARR.Length + 1

                BM_L(I - 1) = TXTARR
                TXTARR = GetTextToChar(TEXT, POS2, L1, "~", True)

                BM_M(I - 1) = TXTARR
                POS2 += TXTARR.Length + 1

                TXTARR = GetTextToChar(TEXT, POS2, L1, "~", True)
                POS2 += TXTARR.Length + 1

                TXTARR = GetTextToChar(TEXT, POS2, L1, "~", True)
                POS2 += TXTARR.Length + 1

                TXTARR = GetTextToChar(TEXT, POS2, L1, "~", True)
                POS2 += TXTARR.Length + 1

                TXTARR = GetTextToChar(TEXT, POS2, L1, "~", True)
                POS2 += TXTARR.Length + 1

                ' Column 7 goes to BM_A. Column 8 (b) is skipped, column 9 goes to BM_W and column
                ' 10 (h) goes to BM_D.
                TXTARR = GetTextToChar(TEXT, POS2, L1, "~", True)
                BM_A(I - 1) = CDbl(TXTARR)
                POS2 += TXTARR.Length + 1

                TXTARR = GetTextToChar(TEXT, POS2, L1, "~", True)
                POS2 += TXTARR.Length + 1

                TXTARR = GetTextToChar(TEXT, POS2, L1, "~", True)
                BM_W(I - 1) = CDbl(TXTARR)
                POS2 += TXTARR.Length + 1

                TXTARR = GetTextToChar(TEXT, POS2, L1, "~", True)
                BM_D(I - 1) = CDbl(TXTARR)
                POS2 += TXTARR.Length + 1

                TXTARR = GetTextToChar(TEXT, POS2, L1, "~", True)
                POS2 += TXTARR.Length + 1

                TXTARR = GetTextToChar(TEXT, POS2, L1, "~", True)
                POS2 += TXTARR.Length + 1

                TXTARR = GetTextToChar(TEXT, POS2, L1, "~", True)
                POS2 += TXTARR.Length + 1

                TXTARR = GetTextToChar(TEXT, POS2, L1, "~", True)
                POS2 += TXTARR.Length + 1

                ' The fifteenth field ends at CRLF, so the position moves by 2 and not by 1.
                TXTARR = GetTextToChar(TEXT, POS2, L1, vbCrLf, True)
                POS2 += TXTARR.Length + 2
            Next

        Catch ex As Exception

            If No_FILES = 0 Then MsgBox("Steel Sheet Pile file SHEETPILEDATA.DATA not found." & PATHU)

        Finally

            FileClose(1)

        End Try

    End Sub

    ''' <summary>
    ''' Like the overload above, but keeps only the rows whose manufacturer equals ManufacturerName
    ''' when both are upper-cased, packs them at the front of the arrays, and then trims the arrays
    ''' to the number kept.
    ''' </summary>
    Public Sub UpdateSheetPileListFromDatabase_ARRAY(ByRef BM_L() As String, ByRef BM_M() As String, ByRef BM_D() As Double, ByRef BM_A() As Double, ByRef BM_W() As Double, ByRef ManufacturerName As String)

        Dim PATHUX As String
        Dim FILENUMBER As Integer
        Dim POS1, POS2 As Integer
        Dim PATHU As String = ParentDirectory & "TXTdata\DATABASE_v3MOD.txt"
        Dim STRARR, T1 As String
        Dim No_FILES As Integer
        Dim N As Integer
        Dim I As Integer
        Dim L1 As Integer
        Dim TEXT As String
        Dim i1 As Integer
        Dim MyLine As String
        Dim TXTARR As String
        Dim POSA As Integer

        Dim SecName, ManName As String
        Dim AREA, DEP, WEI As Double
        Dim COUNT As Integer
        Try

            FILENUMBER = 1
            PATHU = ParentDirectory
            PATHU = PATHU & "TXTdata\SHEETPILESDATA.TXT"

            FileOpen(FILENUMBER, PATHU, OpenMode.Input)


            Do While Not EOF(FILENUMBER)
                MyLine = LineInput(FILENUMBER)
                TEXT = TEXT & MyLine & vbCrLf
                No_FILES += 1
            Loop

            L1 = TEXT.Length()

            Smart_DecimalStringReplace(TEXT, ".")

            POS2 = 0

            ' Without Preserve, the arrays start fresh at full length, which is enough room for
            ' the case where every row matches.
            ReDim BM_L(No_FILES - 1)
            ReDim BM_M(No_FILES - 1)
            ReDim BM_D(No_FILES - 1)
            ReDim BM_A(No_FILES - 1)
            ReDim BM_W(No_FILES - 1)

            ' COUNT is the index of the last filled slot, so -1 means no rows have been kept yet.
            COUNT = -1

            For I = 1 To No_FILES

                ' The whole row is parsed into locals before the filter is checked, so the
                ' position moves past every row, kept or not.
                TXTARR = GetTextToChar(TEXT, POS2, L1, "~", True)
                POS2 += TXTARR.Length + 1

                SecName = TXTARR
                TXTARR = GetTextToChar(TEXT, POS2, L1, "~", True)

                ManName = TXTARR
                POS2 += TXTARR.Length + 1

                TXTARR = GetTextToChar(TEXT, POS2, L1, "~", True)
                POS2 += TXTARR.Length + 1

                TXTARR = GetTextToChar(TEXT, POS2, L1, "~", True)
                POS2 += TXTARR.Length + 1

                TXTARR = GetTextToChar(TEXT, POS2, L1, "~", True)
                POS2 += TXTARR.Length + 1

                TXTARR = GetTextToChar(TEXT, POS2, L1, "~", True)
                POS2 += TXTARR.Length + 1

                TXTARR = GetTextToChar(TEXT, POS2, L1, "~", True)
                AREA = CDbl(TXTARR)
                POS2 += TXTARR.Length + 1

                TXTARR = GetTextToChar(TEXT, POS2, L1, "~", True)
                POS2 += TXTARR.Length + 1

                TXTARR = GetTextToChar(TEXT, POS2, L1, "~", True)
                WEI = CDbl(TXTARR)
                POS2 += TXTARR.Length + 1

                TXTARR = GetTextToChar(TEXT, POS2, L1, "~", True)
                DEP = CDbl(TXTARR)
                POS2 += TXTARR.Length + 1

                TXTARR = GetTextToChar(TEXT, POS2, L1, "~", True)
                POS2 += TXTARR.Length + 1

                TXTARR = GetTextToChar(TEXT, POS2, L1, "~", True)
                POS2 += TXTARR.Length + 1

                TXTARR = GetTextToChar(TEXT, POS2, L1, "~", True)
                POS2 += TXTARR.Length + 1

                TXTARR = GetTextToChar(TEXT, POS2, L1, "~", True)
                POS2 += TXTARR.Length + 1

                TXTARR = GetTextToChar(TEXT, POS2, L1, vbCrLf, True)
                POS2 += TXTARR.Length + 2


                ' Matching happens only after the CRLF has been consumed, so POS2 is already at
                ' the next line whatever the result.
                If ManName.ToUpper = ManufacturerName.ToUpper Then

                    COUNT += 1

                    BM_A(COUNT) = AREA
                    BM_D(COUNT) = DEP
                    BM_L(COUNT) = SecName
                    BM_M(COUNT) = ManName
                    BM_W(COUNT) = WEI

                End If
            Next

            ' This trims each array to COUNT + 1 entries. For example, with 10 rows of which 3
            ' match, COUNT = 2 and each array keeps length 3. With no match, COUNT = -1 and each
            ' array becomes zero-length.
            ReDim Preserve BM_A(COUNT)
            ReDim Preserve BM_D(COUNT)
            ReDim Preserve BM_L(COUNT)
            ReDim Preserve BM_M(COUNT)
            ReDim Preserve BM_W(COUNT)

        Catch ex As Exception

            If No_FILES = 0 Then MsgBox("Steel Sheet Pile file SHEETPILEDATA.DATA not found." & PATHU)

        Finally

            FileClose(1)

        End Try

    End Sub

    ''' <summary>
    ''' Draws a titled table of the sections in S at (MyHDX, MyHDY) on the print page and returns
    ''' the y just below the last data row.
    ''' </summary>
    Public Function PrintSheetPile(ByRef S() As SheetPile, ByVal MyHDX As Integer, ByVal MyHDY As Integer, ByRef ev As System.Drawing.Printing.PrintPageEventArgs) As Integer


        ' MyADR is indexed (column 1..10, row). Row 0 holds the headers, row 1 the units, and rows
        ' 2..J+2 the sections S(0)..S(J).
        Dim MyADR(,) As String
        Dim TotalX, JJ As Integer
        Dim X, Y, dy, dx, data2 As Single
        Dim I, J, M As Integer
        Dim TEXTS As String
        Dim StartPoint, EndPoint As PointF
        StartPoint = New PointF
        EndPoint = New PointF
        Dim DOM As Integer = 14
        Dim MyF As Font = New Font("Arial", DOM, FontStyle.Bold)

        Dim MyP As Pen = New Pen(Color.Black)
        Dim MyRec As Rectangle
        Dim Cdx, Cdy As Double
        Dim MyS As New SolidBrush(Color.Black)
        ' J is the last index of S, so the table has J + 1 data rows.
        J = S.GetUpperBound(0)


        ReDim Preserve MyADR(10, J + 2)

        Dim GP(10) As Integer
        MyADR(1, 0) = "DES"
        MyADR(2, 0) = "Shape"
        MyADR(3, 0) = "W"
        MyADR(4, 0) = "A"
        MyADR(5, 0) = "h"
        MyADR(6, 0) = "t"
        MyADR(7, 0) = "b"
        MyADR(8, 0) = "s"
        MyADR(9, 0) = "Ixx"
        MyADR(10, 0) = "Sxx"

        ' The units row depends on the first design section's unit system: 1 uses inch-based
        ' labels, 2 uses metric labels, and any other value leaves the row unset.
        Select Case DesignSections(0).MyInfo.UnitSystem


            Case 1
                MyADR(1, 1) = ""
                MyADR(2, 1) = ""
                MyADR(3, 1) = "(plf)"
                MyADR(4, 1) = "(in^2/ft)"
                MyADR(5, 1) = "(in)"
                MyADR(6, 1) = "(in)"
                MyADR(7, 1) = "(in)"
                MyADR(8, 1) = "(in)"
                MyADR(9, 1) = "(in^4/ft)"
                MyADR(10, 1) = "(in^3/ft)"

            Case 2
                MyADR(1, 1) = ""
                MyADR(2, 1) = ""
                MyADR(3, 1) = "(kN/m)"
                MyADR(4, 1) = "(cm2/m)"
                MyADR(5, 1) = "(cm)"
                MyADR(6, 1) = "(cm)"
                MyADR(7, 1) = "(cm)"
                MyADR(8, 1) = "(cm)"
                MyADR(9, 1) = "(cm4/m)"
                MyADR(10, 1) = "(cm3/m)"


        End Select


        For M = 2 To J + 2

            MyADR(1, M) = S(M - 2).Designation
            MyADR(2, M) = S(M - 2).Shape
            ' Column "t" shows Tf and column "s" shows Tw. Each column is rounded to its own
            ' number of decimals.
            MyADR(3, M) = CStr(Math.Round(S(M - 2).W, 1))
            MyADR(4, M) = CStr(Math.Round(S(M - 2).A, 2))
            MyADR(5, M) = CStr(Math.Round(S(M - 2).h, 2))
            MyADR(6, M) = CStr(Math.Round(S(M - 2).Tf, 3))
            MyADR(7, M) = CStr(Math.Round(S(M - 2).b, 3))
            MyADR(8, M) = CStr(Math.Round(S(M - 2).Tw, 3))
            MyADR(9, M) = CStr(Math.Round(S(M - 2).Ixx, 0))
            MyADR(10, M) = CStr(Math.Round(S(M - 2).Sxx, 1))


        Next


        ' Column widths in page units: 80 for the designation, 60 for the shape, and 40 for each
        ' of the other eight.
        GP(1) = 80
        For I = 2 To 10
            GP(I) = 40
        Next

        GP(2) = 60

        MyF = New Font("Times New Roman", 12, FontStyle.Underline)
        TEXTS = "Table: Steel Sheet Pile Cross Sectional Properties"
        ev.Graphics.DrawString(TEXTS, MyF, MyS, MyHDX, MyHDY)

        MyHDY = MyHDY + 25


        ' TotalX adds the width of the column before, and GP(0) = 0 keeps column 1 at MyHDX.
        ' Columns 2, 3 and 4 therefore start at MyHDX + 80, + 140 and + 180.
        X = MyHDX
        TotalX = MyHDX
        GP(0) = 0


        For I = 1 To 10
            dx = GP(I)
            dy = 40
            TotalX = TotalX + GP(I - 1)
            X = TotalX
            Y = MyHDY


            ev.Graphics.DrawRectangle(MyP, X, Y, dx, dy)

            MyF = New Font("Times New Roman", 8, FontStyle.Italic)

            ' This centers the text by guessing 2.5 units per character. For "Ixx" in a 40-wide
            ' column at X = 100, 100 + 20 - 7.5 = 112.5, which is stored in the Integer JJ as 112.
            JJ = X + dx / 2 - MyADR(I, 0).Length * 2.5


            ev.Graphics.DrawString(MyADR(I, 0), MyF, MyS, JJ, MyHDY + 10)

            MyF = New Font("Times New Roman", 8, FontStyle.Regular)
            JJ = X + dx / 2 - MyADR(I, 1).Length * 2.5


            ev.Graphics.DrawString(MyADR(I, 1), MyF, MyS, JJ, MyHDY + 25)

            ' Data rows begin below the 40-high header box and are each 20 high.
            data2 = Y + dy
            For M = 2 To J + 2
                ev.Graphics.DrawRectangle(MyP, X, data2, dx, 20)
                JJ = (X + dx / 2) - (MyADR(I, M).Length * 3)
                ev.Graphics.DrawString(MyADR(I, M), MyF, MyS, JJ, data2 + 5)
                data2 = data2 + 20
            Next


        Next

        ' data2 is taken from the last column drawn. With n sections it equals MyHDY + 65 + 20n,
        ' where 65 is the 25 title offset plus the 40 header.
        PrintSheetPile = data2
    End Function

    ''' <summary>
    ''' Appends one section to e as four lines: the designation, the shape, the eight numbers A, b,
    ''' h, Ixx, Sxx, Tf, Tw and W each followed by DIVS, then Country, Manufacturer, HotRolled and
    ''' Interlock on the same line ending in CRLF. The Alpha line is added when MyVER is 8.121 or
    ''' later, which includes the default.
    ''' </summary>
    Public Sub SheetPileToString(ByRef e As String, ByRef S As SheetPile, ByRef DIVS As String, Optional ByVal MyVER As Double = Double.MaxValue)


        ' Empty text fields are replaced by a single space, so no field in the record is empty.
        ' Because S is ByRef, the caller's structure is changed as well.
        If S.Designation = "" Then

            S.Designation = " "

        End If

        e = e + S.Designation + vbCrLf

        If S.Shape = "" Then

            S.Shape = " "

        End If

        e = e + S.Shape + vbCrLf

        ' The numbers are joined with &, so they are written as their default string form.
        e = e & S.A & DIVS & S.b & DIVS & S.h & DIVS & S.Ixx & DIVS & S.Sxx & DIVS & S.Tf & DIVS & S.Tw & DIVS & S.W & DIVS

        If S.Country = "" Then

            S.Country = " "

        End If

        If S.Manufacturer = "" Then

            S.Manufacturer = " "

        End If

        If S.HotRolled = "" Then

            S.HotRolled = " "

        End If

        If S.Interlock = "" Then

            S.Interlock = " "

        End If


        e = e + S.Country + DIVS + S.Manufacturer + DIVS + S.HotRolled + DIVS + S.Interlock + vbCrLf

        ' The Alpha line is read from version 8.121 on.
        If MyVER >= 8.121 Then e = e & S.Alpha & vbCrLf

    End Sub

    ''' <summary>
    ''' Reads back, starting at index nST, a record laid out as SheetPileToString writes it, and
    ''' returns the index just past that record. That is where the next record starts.
    ''' </summary>
    Public Function StringToSheetPile(ByRef e As String, ByVal nST As Integer, ByRef S As SheetPile, ByRef DIVS As String, ByRef MyVER As Double) As Integer

        Dim Last As Integer = e.Length - 1
        Dim STX As String
        Dim MyPOS As Integer
        Dim lst As Integer

        MyPOS = nST


        ' Each step moves MyPOS by the field's length plus the delimiter: 2 for CRLF, and 1 for
        ' DIVS, which is taken to be one character.
        S.Designation = GetTextToChar(e, MyPOS, Last, vbCrLf, True)
        STX = S.Designation.ToString
        MyPOS = MyPOS + STX.Length + 2

        S.Shape = GetTextToChar(e, MyPOS, Last, vbCrLf, True)
        STX = S.Shape.ToString
        MyPOS = MyPOS + STX.Length + 2

        ' The returned text is converted to Double on assignment, and the step uses the length of
        ' the Double's ToString. So the step is only right when that string has the same length as
        ' the stored text, as it does for numbers written by SheetPileToString.
        S.A = GetTextToChar(e, MyPOS, Last, DIVS, True)
        STX = S.A.ToString
        MyPOS = MyPOS + STX.Length + 1

        S.b = GetTextToChar(e, MyPOS, Last, DIVS, True)
        STX = S.b.ToString
        MyPOS = MyPOS + STX.Length + 1


        S.h = GetTextToChar(e, MyPOS, Last, DIVS, True)
        STX = S.h.ToString
        MyPOS = MyPOS + STX.Length + 1

        S.Ixx = GetTextToChar(e, MyPOS, Last, DIVS, True)
        STX = S.Ixx.ToString
        MyPOS = MyPOS + STX.Length + 1

        S.Sxx = GetTextToChar(e, MyPOS, Last, DIVS, True)
        STX = S.Sxx.ToString
        MyPOS = MyPOS + STX.Length + 1

        S.Tf = GetTextToChar(e, MyPOS, Last, DIVS, True)
        STX = S.Tf.ToString
        MyPOS = MyPOS + STX.Length + 1

        Dim TX As String

        ' Tw keeps its raw text in TX, so the step uses the stored length itself.
        TX = GetTextToChar(e, MyPOS, Last, DIVS, True)
        S.Tw = CDbl(TX)
        STX = TX
        MyPOS = MyPOS + STX.Length + 1

        S.W = GetTextToChar(e, MyPOS, Last, DIVS, True)
        STX = S.W.ToString
        MyPOS = MyPOS + STX.Length + 1

        S.Country = GetTextToChar(e, MyPOS, Last, DIVS, True)
        STX = S.Country.ToString
        MyPOS = MyPOS + STX.Length + 1

        S.Manufacturer = GetTextToChar(e, MyPOS, Last, DIVS, True)
        STX = S.Manufacturer.ToString
        MyPOS = MyPOS + STX.Length + 1

        S.HotRolled = GetTextToChar(e, MyPOS, Last, DIVS, True)
        STX = S.HotRolled.ToString
        MyPOS = MyPOS + STX.Length + 1

        S.Interlock = GetTextToChar(e, MyPOS, Last, vbCrLf, True)
        STX = S.Interlock.ToString
        MyPOS = MyPOS + STX.Length + 2

        ' Records from before version 8.121 have no Alpha line, so Alpha falls back to 45 and
        ' MyPOS does not move.
        If MyVER >= 8.121 Then
            STX = GetTextToChar(e, MyPOS, Last, vbCrLf, True)
            S.Alpha = CDbl(STX)
            MyPOS = MyPOS + STX.Length + 2

        Else

            S.Alpha = 45

        End If

        Return MyPOS

    End Function

    ''' <summary>
    ''' Fills a SteelBeam from one sheet pile section. Section properties that are per unit width
    ''' are multiplied by Lz, and missing thicknesses are estimated from A.
    ''' </summary>
    Public Sub Transfer_Sheet_To_Beam(ByRef SH As SheetPile, ByRef BM As SteelBeam, ByRef Esteel As Double, ByRef Fy As Double, ByRef MyU As Integer, ByVal Lz As Double)

        ' TPL is the strip width used as the flange width: 12 in the first unit system, otherwise
        ' scaled from the UnitConvert table.
        Dim TPL As Double = 12
        'TAKE BM CONVERTS AND TRANSFER TO sheet conversions ..

        If MyU >= 2 Then TPL = 100 * UnitConvert(1).Dx / UnitConvert(MyU - 1).Dx
        'PER 1 m

        BM.IsPipe = True
        BM.IsCustom = False
        BM.IsBeam = False
        BM.A = SH.A * Lz
        ' When Tf is zero, the thickness is estimated as A / (1.5·TPL). For example, A = 20 and
        ' TPL = 12 give 20 / 18 ≈ 1.11.
        BM.bf = TPL

        BM.tf = SH.Tf

        If SH.Tf = 0 Then
            BM.tf = SH.A / (1.5 * TPL)

        End If
        BM.D = SH.h
        ' T is the depth less two flange thicknesses, using the estimate above when Tf is zero.
        BM.T = BM.D - 2 * BM.tf

        BM.tP = SH.Tf

        If SH.Tf = 0 Then
            BM.tP = SH.A / (1.5 * TPL)

        End If

        BM.E = Esteel


        BM.Ixx = SH.Ixx * Lz

        ' J is set again further down to the same value, 2·Ixx·Lz.
        BM.J = BM.Ixx * 2 * Lz

        BM.E = Esteel
        BM.IsComposite = False
        BM.W = 0
        ' Both axes get the same Sxx-based moduli, so the beam is treated as symmetric about both
        ' axes.
        BM.Zxx = SH.Sxx * Lz
        BM.Zyy = SH.Sxx * Lz
        BM.Fy = Fy
        BM.k = BM.tf
        ' Cw starts at 1e7 in the first unit system. For other systems it is scaled by the length
        ' ratio to the sixth power, since a warping constant has units of length^6.
        BM.Cw = 1000000 * 10

        If MyU >= 2 Then BM.Cw *= (UnitConvert(0).Dx / UnitConvert(MyU - 1).Dx) ^ 6


        Try

            ' rX = √(Ixx/A) uses the per-width values before any Lz scaling, and rY and rT copy
            ' it.
            BM.rX = Math.Sqrt(SH.Ixx / SH.A)
        Catch ex As Exception
            BM.rX = 0
        End Try

        BM.rY = BM.rX
        BM.rT = BM.rX
        BM.Sxx = SH.Sxx * Lz
        BM.Syy = SH.Sxx * Lz
        ' tf is set back to the raw SH.Tf here, so when Tf is zero the fallback thickness stays
        ' only in tP, k and T.
        BM.tf = SH.Tf
        BM.tw = SH.Tw

        ' tw uses the same A / (1.5·TPL) fallback when the section has no Tw.
        If BM.tw = 0 Then
            BM.tw = SH.A / (1.5 * TPL)

        End If

        BM.W = SH.W
        BM.J = 2 * BM.Ixx * Lz

    End Sub

    ''' <summary>
    ''' Draws one sheet pile cross-section with g at origin (Xo, Yo) and scale SCL, optionally
    ''' rotated by THETA degrees. It fills the outline with Fcolor and, for shapes other than "A",
    ''' fills a four-point region beside the inclined web with FcolorIn.
    ''' </summary>
    Public Sub Draw_SheetPileSection(ByRef g As Graphics, ByRef S As SheetPile, ByRef SCL As Double, ByRef Xo As Integer, ByRef Yo As Integer, ByRef DrawUP As Boolean, ByRef Fcolor As Color, ByRef FcolorIn As Color, ByRef THETA As Double)

        Dim XC0 As Double
        Dim YC0 As Double
        Dim XC1() As Double
        Dim YC1() As Double
        Dim Xpix() As Integer
        Dim Ypix() As Integer
        Dim XP, YP As Double
        Dim FONT1 As New Font("Arial", 10)
        Dim I, J As Integer
        Dim xw(), yw() As Double
        Dim Path1, Path2 As Drawing2D.GraphicsPath
        Dim MyPen As Pen
        Dim MyBrush As SolidBrush
        Dim MyBrush2 As SolidBrush


        ' DrawUP chooses between two outlines that are mirror images in x.
        If DrawUP = False Then

            Select Case S.Shape.ToUpper

                Case "A"

                    ' Shape "A" is a plain rectangle, Tf wide and b/2 high, centered on x = 0.
                    Dim CJ As Double

                    ReDim XC1(3)
                    ReDim YC1(3)

                    CJ = S.b

                    CJ = S.b / 2
                    XP = S.Tf / 2

                    XC1(0) = XP
                    XC1(1) = XP
                    XC1(2) = -XP
                    XC1(3) = -XP
                    YC1(0) = 0
                    YC1(1) = CJ
                    YC1(2) = CJ
                    YC1(3) = 0

                Case "U"

                    Dim CJ As Double

                    ' CJ is the height of each end flange, so the inclined web spans b - 2·CJ =
                    ' h·cos(Alpha) in y. For example, b = 60, h = 40 and Alpha = 60 give CJ = (60
                    ' - 20) / 2 = 20, and XP = 20.
                    CJ = (S.b - S.h * Math.Cos(S.Alpha * Math.PI / 180)) / 2
                    XP = S.h / 2

                    ReDim XC1(7)
                    ReDim YC1(7)

                    ' The eight points trace one zigzag: a flange at x = +XP from y = 0 to about
                    ' CJ, a web across to x = -XP, a flange up to y = b, then back down the other
                    ' side offset by Tf.
                    XC1(0) = XP
                    XC1(1) = XP
                    XC1(2) = -XP + S.Tf
                    XC1(3) = XC1(2)
                    XC1(4) = -XP
                    XC1(5) = -XP
                    XC1(6) = XP - S.Tf
                    XC1(7) = XC1(6)
                    YC1(0) = 0
                    YC1(1) = CJ + (S.Tf / 2)
                    YC1(2) = S.b - CJ + S.Tf / 2
                    YC1(3) = S.b
                    YC1(4) = S.b
                    YC1(5) = S.b - CJ - S.Tf / 2
                    YC1(6) = CJ - S.Tf / 2
                    YC1(7) = 0



                ' Any shape other than "A" or "U" is drawn with the same outline as "U".
                Case Else

                    ReDim XC1(7)
                    ReDim YC1(7)
                    Dim CJ As Double

                    CJ = (S.b - S.h * Math.Cos(S.Alpha * Math.PI / 180)) / 2
                    XP = S.h / 2

                    XC1(0) = XP
                    XC1(1) = XP
                    XC1(2) = -XP + S.Tf
                    XC1(3) = XC1(2)
                    XC1(4) = -XP
                    XC1(5) = -XP
                    XC1(6) = XP - S.Tf
                    XC1(7) = XC1(6)
                    YC1(0) = 0
                    YC1(1) = CJ + (S.Tf / 2)
                    YC1(2) = S.b - CJ + S.Tf / 2
                    YC1(3) = S.b
                    YC1(4) = S.b
                    YC1(5) = S.b - CJ - S.Tf / 2
                    YC1(6) = CJ - S.Tf / 2
                    YC1(7) = 0


            End Select

        Else


            Select Case S.Shape.ToUpper

                Case "A"

                    Dim CJ As Double

                    ReDim XC1(3)
                    ReDim YC1(3)

                    CJ = S.b

                    CJ = S.b / 2
                    XP = S.Tf / 2

                    XC1(0) = XP
                    XC1(1) = XP
                    XC1(2) = -XP
                    XC1(3) = -XP
                    YC1(0) = 0
                    YC1(1) = CJ
                    YC1(2) = CJ
                    YC1(3) = 0

                Case "U"

                    Dim CJ As Double

                    CJ = (S.b - S.h * Math.Cos(S.Alpha * Math.PI / 180)) / 2
                    XP = S.h / 2

                    ReDim XC1(7)
                    ReDim YC1(7)

                    ' In this mirrored outline, the lower flange is at x = -XP and the upper
                    ' flange at x = +XP.
                    XC1(0) = -XP + S.Tf
                    XC1(1) = XC1(0)
                    XC1(2) = XP
                    XC1(3) = XC1(2)
                    XC1(4) = XC1(3) - S.Tf
                    XC1(5) = XC1(4)
                    XC1(6) = -XP
                    XC1(7) = XC1(6)
                    YC1(0) = 0
                    YC1(1) = CJ - S.Tf / 2
                    YC1(2) = S.b - CJ - S.Tf / 2
                    YC1(3) = S.b
                    YC1(4) = S.b
                    YC1(5) = S.b - CJ + S.Tf / 2
                    YC1(6) = CJ + S.Tf / 2
                    YC1(7) = 0

                Case Else

                    ReDim XC1(7)
                    ReDim YC1(7)

                    Dim CJ As Double

                    CJ = (S.b - S.h * Math.Cos(S.Alpha * Math.PI / 180)) / 2
                    XP = S.h / 2

                    XC1(0) = -XP + S.Tf
                    XC1(1) = XC1(0)
                    XC1(2) = XP
                    XC1(3) = XC1(2)
                    XC1(4) = XC1(3) - S.Tf
                    XC1(5) = XC1(4)
                    XC1(6) = -XP
                    XC1(7) = XC1(6)
                    YC1(0) = 0
                    YC1(1) = CJ - S.Tf / 2
                    YC1(2) = S.b - CJ - S.Tf / 2
                    YC1(3) = S.b
                    YC1(4) = S.b
                    YC1(5) = S.b - CJ + S.Tf / 2
                    YC1(6) = CJ + S.Tf / 2
                    YC1(7) = 0

            End Select

        End If

        J = XC1.GetUpperBound(0)

        ReDim xw(3)
        ReDim yw(3)

        ' For DrawUP the inner region is bounded by the lower flange, the web and the base line y
        ' = YC1(0). Otherwise it is bounded by the web, the top of the upper flange and the line y
        ' = YC1(3). For "A", xw and yw stay zero and are never drawn.
        If DrawUP = True And S.Shape.ToUpper <> "A" Then
            xw(0) = XC1(0)
            xw(1) = XC1(1)
            xw(2) = XC1(2)
            xw(3) = XC1(2)

            yw(0) = YC1(0)
            yw(1) = YC1(1)
            yw(2) = YC1(2)
            yw(3) = YC1(0)
        ElseIf DrawUP = False And S.Shape.ToUpper <> "A" Then
            xw(0) = XC1(1)
            xw(1) = XC1(2)
            xw(2) = XC1(3)
            xw(3) = XC1(1)

            yw(0) = YC1(1)
            yw(1) = YC1(2)
            yw(2) = YC1(3)
            yw(3) = YC1(3)

        End If

        ' Both point sets are rotated by the same angle, converted to radians, using the same
        ' origin values.
        If (THETA <> 0) Then

            Dim RR As Double = THETA * Math.PI / 180
            Dim XX1 As Double = 0
            Dim YY1 As Double = 0

            Rotate_CoordinatesMult(XC1, YC1, XX1, YY1, RR)

            ' The origin values are reset before the second call, so the inner region is rotated
            ' exactly as the outline was.
            XX1 = 0
            YY1 = 0
            Rotate_CoordinatesMult(xw, yw, XX1, YY1, RR)

        End If

        Path1 = New Drawing2D.GraphicsPath

        Path2 = New Drawing2D.GraphicsPath



        MyPen = New Pen(Color.Black)

        MyBrush = New SolidBrush(Fcolor)

        MyBrush2 = New SolidBrush(FcolorIn)

        ' Xpix and Ypix hold 4 or 8 points, so they also have room for the four inner-region
        ' points that overwrite them later.
        ReDim Xpix(J)
        ReDim Ypix(J)

        I = 0

        ' Screen y grows downward, so section y is subtracted from Yo. The offset term is
        ' multiplied by zero, so section y = 0 lands on Yo.
        Xpix(I) = Xo + SCL * XC1(I)
        YC1(I) = YC1(I) - 0 * S.b / 2
        Ypix(I) = Yo - SCL * YC1(I)
        For I = 1 To J
            Xpix(I) = Xo + SCL * XC1(I)
            YC1(I) = YC1(I) - 0 * S.b / 2
            Ypix(I) = Yo - SCL * YC1(I)
            ' Each step adds the edge from the previous point, and CloseFigure adds the closing
            ' edge back to point 0.
            Path1.AddLine(Xpix(I - 1), Ypix(I - 1), Xpix(I), Ypix(I))

        Next


        If S.Shape.ToUpper <> "A" Then

            For I = 0 To 3
                Xpix(I) = Xo + SCL * xw(I)
                Ypix(I) = Yo - SCL * yw(I)

            Next

        End If

        If S.Shape.ToUpper <> "A" Then
            Path2.AddLine(Xpix(0), Ypix(0), Xpix(1), Ypix(1))
            Path2.AddLine(Xpix(1), Ypix(1), Xpix(2), Ypix(2))
            Path2.AddLine(Xpix(2), Ypix(2), Xpix(3), Ypix(3))
            Path2.AddLine(Xpix(3), Ypix(3), Xpix(0), Ypix(0))
            Path2.CloseFigure()

            ' The inner region is filled before the outline, so the outline's fill and border are
            ' painted over it.
            g.FillPath(MyBrush2, Path2)

        End If

        Path1.CloseFigure()

        g.FillPath(MyBrush, Path1)

        g.DrawPath(MyPen, Path1)

        ' The GDI objects created here are disposed before returning. The Graphics object g
        ' belongs to the caller and is left alone.
        MyPen.Dispose()
        MyBrush.Dispose()
        MyBrush2.Dispose()
        Path1.Dispose()
        Path2.Dispose()
        FONT1.Dispose()


    End Sub

End Module
