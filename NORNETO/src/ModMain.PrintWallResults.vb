' Prints one page of a wall's per-node results for one stage as a boxed table. PrintWallResults
' first fills a string grid. In that grid, row 0 holds column names, row 1 holds unit labels and
' each later row holds one node. The report's Detail codes choose the columns and the project's
' unit system chooses the labels. It then draws the title, the header cells and the data cells
' through the page's Graphics object. Paging goes through the ByRef nn2, which is cut back to the
' last node printed once 51 rows are reached, and the function returns a height worked out from
' the row count.
Imports System.Drawing.Printing

Partial Module ModMain
    ''' <summary>
    ''' MyN is the stage index into every result array, and nodes run from nn1 to nn2 in steps of
    ''' MyREP.nSTEP, drawn from the origin (MyXo, MyYo). nn2 is written back only when the row limit
    ''' stops the loop early, while nn1, MyREP and MyInfo are never assigned.
    ''' </summary>
    Function PrintWallResults(ByVal MyWW As ModMain.Wall, ByVal MyN As Integer, ByRef nn1 As Integer, ByRef nn2 As Integer, ByRef MyREP As MOD_Reports.PrintReport, ByVal MyXo As Integer, ByVal MyYo As Integer, ByRef ev As PrintPageEventArgs, ByRef MyInfo As MODprojectInfo.ProjectInformation) As Integer

        ' Column limit before the header pass; it stays 14 if header building throws, and the grid
        ' below is sized two columns beyond it.
        Dim NcolMax As Integer = 14
        Dim NrowMax As Integer
        Dim Ncolumn As Integer
        Dim ptF_T2, ptf_T3 As New PointF

        Dim RowH As Integer = 14
        Dim yPos As Double = MyYo
        Dim xPos As Double = MyXo
        Dim T_font As New Font("Arial", RowH, FontStyle.Bold)
        Dim Tpen As New Pen(Color.Black)
        Dim tRect As Rectangle
        Dim xTempR, yTempR, MyHincrR, MyVIncrR, yRowR As Single
        Dim cn As Integer
        Dim MyHincr As Double
        Dim MyVincr As Double
        Dim iRow As Integer
        Dim MyXpos As Integer
        Dim TitleText, MyTXT, MyStr1, MyStr2 As String
        Dim MySBrush As New SolidBrush(Color.Black)

        NcolMax = Math.Min(NcolMax, 14)
        ' Rows for every node at this step plus the two header rows; for example, Nd = 100 and
        ' nSTEP = 5 give 22, so the grid has row indexes 0 to 22.
        NrowMax = Int(MyWW.Nd / MyREP.nSTEP) + 2
        ' Ttable(column, row) holds every cell as text; column 0 is never filled, and columns 1
        ' and 2 are always node number and elevation.
        Dim Ttable(NcolMax + 2, NrowMax) As String
        ' Per-column drawing widths, indexed like the grid columns.
        Dim TxPos(NcolMax + 2) As Integer
        Ttable(1, 0) = "Wall" : Ttable(2, 0) = "EL"
        Ttable(1, 1) = "Node"
        ' Unit system 1 gives imperial labels and 2 gives metric ones; any other value leaves the
        ' unit cells empty, so they later print as N/CC.
        Select Case MyInfo.UnitSystem
            Case 1
                Ttable(2, 1) = "(ft)"
            Case 2
                Ttable(2, 1) = "(m)"
        End Select

        'create table headers-----------------------------------------------------
        Dim MyColIni, Myrowini As Integer

        ' A Detail array that is Nothing, or so many codes that Ncolumn runs past the grid, throws
        ' here; the catch keeps NcolMax at 14 with whatever headers were written so far.
        Try
            Myrowini = MyREP.Detail.GetUpperBound(0)

            ' Detail columns start at 3 and follow the order of the codes; codes 2, 4, 5 and 6 add
            ' one column, codes 0, 1, 3, 7 and 8 add a left/right pair, and any other code adds
            ' nothing.
            Ncolumn = 3

            For MyColIni = 0 To Myrowini
                Select Case MyREP.Detail(MyColIni)
                    Case 0
                        Select Case MyInfo.UnitSystem
                            Case 1
                                MyTXT = "Sht L" : Ttable(Ncolumn, 0) = MyTXT : Ttable(Ncolumn, 1) = "(ksf)" : Ncolumn += 1
                                Ttable(Ncolumn, 0) = "Sht R" : Ttable(Ncolumn, 1) = "(ksf)" : Ncolumn += 1
                            Case 2
                                MyTXT = "Sht L" : Ttable(Ncolumn, 0) = MyTXT : Ttable(Ncolumn, 1) = "(kPa)" : Ncolumn += 1
                                Ttable(Ncolumn, 0) = "Sht R" : Ttable(Ncolumn, 1) = "(kPa)" : Ncolumn += 1
                        End Select
                    Case 1
                        Select Case MyInfo.UnitSystem
                            Case 1
                                MyTXT = "Shs L" : Ttable(Ncolumn, 0) = MyTXT : Ttable(Ncolumn, 1) = "(ksf)" : Ncolumn += 1
                                Ttable(Ncolumn, 0) = "Shs R" : Ttable(Ncolumn, 1) = "(ksf)" : Ncolumn += 1
                            Case 2
                                MyTXT = "Shs L" : Ttable(Ncolumn, 0) = MyTXT : Ttable(Ncolumn, 1) = "(kPa)" : Ncolumn += 1
                                Ttable(Ncolumn, 0) = "Shs R" : Ttable(Ncolumn, 1) = "(kPa)" : Ncolumn += 1
                        End Select
                    Case 2
                        Select Case MyInfo.UnitSystem
                            Case 1
                                MyTXT = "q" : Ttable(Ncolumn, 0) = MyTXT : Ttable(Ncolumn, 1) = "(ksf)" : Ncolumn += 1
                            Case 2
                                MyTXT = "q" : Ttable(Ncolumn, 0) = MyTXT : Ttable(Ncolumn, 1) = "(kPa)" : Ncolumn += 1
                        End Select
                    Case 3
                        Select Case MyInfo.UnitSystem
                            Case 1
                                MyTXT = "U L" : Ttable(Ncolumn, 0) = MyTXT : Ttable(Ncolumn, 1) = "(ksf)" : Ncolumn += 1
                                Ttable(Ncolumn, 0) = "U R" : Ttable(Ncolumn, 1) = "(ksf)" : Ncolumn += 1
                            Case 2
                                MyTXT = "U L" : Ttable(Ncolumn, 0) = MyTXT : Ttable(Ncolumn, 1) = "(kPa)" : Ncolumn += 1
                                Ttable(Ncolumn, 0) = "U R" : Ttable(Ncolumn, 1) = "(kPa)" : Ncolumn += 1
                        End Select
                    Case 4
                        Select Case MyInfo.UnitSystem
                            Case 1
                                MyTXT = "M" : Ttable(Ncolumn, 0) = MyTXT : Ttable(Ncolumn, 1) = "k-ft/ft" : Ncolumn += 1
                            Case 2
                                MyTXT = "M" : Ttable(Ncolumn, 0) = MyTXT : Ttable(Ncolumn, 1) = "kN-m/m" : Ncolumn += 1
                        End Select
                    Case 5
                        Select Case MyInfo.UnitSystem
                            Case 1
                                MyTXT = "V" : Ttable(Ncolumn, 0) = MyTXT : Ttable(Ncolumn, 1) = "(k/ft)" : Ncolumn += 1
                            Case 2
                                MyTXT = "V" : Ttable(Ncolumn, 0) = MyTXT : Ttable(Ncolumn, 1) = "(kN/m)" : Ncolumn += 1
                        End Select
                    Case 6
                        Select Case MyInfo.UnitSystem
                            Case 1
                                MyTXT = "dx" : Ttable(Ncolumn, 0) = MyTXT : Ttable(Ncolumn, 1) = "(in)" : Ncolumn += 1
                            Case 2
                                MyTXT = "dx" : Ttable(Ncolumn, 0) = MyTXT : Ttable(Ncolumn, 1) = "(cm)" : Ncolumn += 1
                        End Select
                    Case 7
                        Select Case MyInfo.UnitSystem
                            Case 1
                                MyTXT = "Mcap L" : Ttable(Ncolumn, 0) = MyTXT : Ttable(Ncolumn, 1) = "k-ft/ft" : Ncolumn += 1
                                MyTXT = "Mcap R" : Ttable(Ncolumn, 0) = MyTXT : Ttable(Ncolumn, 1) = "k-ft/ft" : Ncolumn += 1
                            Case 2
                                MyTXT = "Mcap L" : Ttable(Ncolumn, 0) = MyTXT : Ttable(Ncolumn, 1) = "kN-m/m" : Ncolumn += 1
                                MyTXT = "Mcap R" : Ttable(Ncolumn, 0) = MyTXT : Ttable(Ncolumn, 1) = "kN-m/m" : Ncolumn += 1
                        End Select
                    Case 8
                        Select Case MyInfo.UnitSystem
                            Case 1
                                MyTXT = "VcapL" : Ttable(Ncolumn, 0) = MyTXT : Ttable(Ncolumn, 1) = "(k/ft)" : Ncolumn += 1
                                MyTXT = "VcapR" : Ttable(Ncolumn, 0) = MyTXT : Ttable(Ncolumn, 1) = "(k/ft)" : Ncolumn += 1
                            Case 2
                                MyTXT = "VcapL" : Ttable(Ncolumn, 0) = MyTXT : Ttable(Ncolumn, 1) = "(kN/m)" : Ncolumn += 1
                                MyTXT = "VcapR" : Ttable(Ncolumn, 0) = MyTXT : Ttable(Ncolumn, 1) = "(kN/m)" : Ncolumn += 1
                        End Select
                End Select
            Next MyColIni
            ' NcolMax becomes the last filled column; for example, codes {0, 4} fill columns 3 to
            ' 5 and give 5.
            NcolMax = Ncolumn - 1
        Catch ex As Exception
        End Try

        Dim MyI As Integer
        Dim MyX As Integer
        ' Data rows start at grid row 2, below the name and unit rows.
        Myrowini = 2

        ' Each node index MyI becomes one grid row, and iRow counts the rows made on this page.
        For MyI = nn1 To nn2 Step MyREP.nSTEP
            iRow += 1
            Try : Ttable(1, Myrowini) = MyI : Catch ex As Exception : Ttable(1, Myrowini) = "N/A" : End Try
            ' Numbers are stored through implicit string conversion, and elevation is rounded to 2
            ' decimals; a failed read prints N/A.
            Try : Ttable(2, Myrowini) = Math.Round(MyWW.EL(MyI), 2) : Catch ex As Exception : Ttable(2, Myrowini) = "N/A" : End Try
            Ncolumn = 3
            ' Data columns repeat the header pass's code order and column counts, so each value
            ' lands under its own heading.
            For MyColIni = 0 To MyREP.Detail.GetUpperBound(0)
                Select Case MyREP.Detail(MyColIni)
                    Case 0
                        Try
                            ' The left value is SpLI(MyI).R(MyN) plus WpresL at the same node and
                            ' stage, rounded to 3 decimals; any failure, such as a Nothing element
                            ' or an index past an array, prints N/C.
                            MyTXT = Math.Round(MyWW.SpLI(MyI).R(MyN) + MyWW.WpresL(MyI, MyN), 3)
                        Catch ex As Exception : MyTXT = "N/C"
                        End Try
                        Ttable(Ncolumn, Myrowini) = MyTXT : Ncolumn += 1
                        ' The right value is the same sum built from SpRI and WpresR.
                        Try : Ttable(Ncolumn, Myrowini) = Math.Round(MyWW.SpRI(MyI).R(MyN) + MyWW.WpresR(MyI, MyN), 3) : Catch ex As Exception : Ttable(Ncolumn, Myrowini) = "N/C" : End Try
                        Ncolumn += 1

                    Case 1
                        Try
                            ' Same as code 0 but without the WpresL/WpresR term.
                            MyTXT = Math.Round(MyWW.SpLI(MyI).R(MyN), 3)
                        Catch ex As Exception : MyTXT = "N/C"
                        End Try
                        Ttable(Ncolumn, Myrowini) = MyTXT : Ncolumn += 1
                        Try : Ttable(Ncolumn, Myrowini) = Math.Round(MyWW.SpRI(MyI).R(MyN), 3) : Catch ex As Exception : Ttable(Ncolumn, Myrowini) = "N/C" : MyTXT = "N/C" : End Try
                        Ncolumn += 1

                    Case 2
                        ' A single column from QpresI, rounded to 3 decimals.
                        Try : MyTXT = Math.Round(MyWW.QpresI(MyI, MyN), 3) : Catch ex As Exception : MyTXT = "N/C" : End Try
                        Ttable(Ncolumn, Myrowini) = MyTXT : Ncolumn += 1
                    Case 3
                        ' These two columns print WpresL and WpresR alone, the terms that code 0
                        ' adds to the SpLI/SpRI values.
                        Try : Ttable(Ncolumn, Myrowini) = Math.Round(MyWW.WpresL(MyI, MyN), 3) : Catch ex As Exception : Ttable(Ncolumn, Myrowini) = "N/C" : End Try
                        Ncolumn += 1
                        Try : Ttable(Ncolumn, Myrowini) = Math.Round(MyWW.WpresR(MyI, MyN), 3) : Catch ex As Exception : Ttable(Ncolumn, Myrowini) = "N/C" : End Try
                        Ncolumn += 1

                    Case 4
                        ' Moment, shear, dx and the two capacity pairs are rounded to 2 decimals
                        ' instead of 3.
                        Try : Ttable(Ncolumn, Myrowini) = Math.Round(MyWW.M(MyI, MyN), 2) : Catch ex As Exception : Ttable(Ncolumn, Myrowini) = "N/C" : End Try
                        Ncolumn += 1
                    Case 5
                        Try : Ttable(Ncolumn, Myrowini) = Math.Round(MyWW.VI(MyI, MyN), 2) : Catch ex As Exception : Ttable(Ncolumn, Myrowini) = "N/C" : End Try
                        Ncolumn += 1
                    Case 6
                        Try : Ttable(Ncolumn, Myrowini) = Math.Round(MyWW.dx(MyI, MyN), 2) : Catch ex As Exception : Ttable(Ncolumn, Myrowini) = "N/C" : End Try
                        Ncolumn += 1
                    Case 7
                        MyTXT = "Mcap L"
                        Try : Ttable(Ncolumn, Myrowini) = Math.Round(MyWW.MultL(MyI, MyN), 2) : Catch ex As Exception : Ttable(Ncolumn, Myrowini) = "N/C" : End Try
                        Ncolumn += 1
                        Try : Ttable(Ncolumn, Myrowini) = Math.Round(MyWW.MultR(MyI, MyN), 2) : Catch ex As Exception : Ttable(Ncolumn, Myrowini) = "N/C" : End Try
                        Ncolumn += 1
                    Case 8
                        Try
                            Ttable(Ncolumn, Myrowini) = Math.Round(MyWW.VultL(MyI, MyN), 2)
                        Catch ex As Exception : Ttable(Ncolumn, Myrowini) = "N/C"
                        End Try
                        Ncolumn += 1
                        Try
                            Ttable(Ncolumn, Myrowini) = Math.Round(MyWW.VultR(MyI, MyN), 2)
                        Catch ex As Exception : Ttable(Ncolumn, Myrowini) = "N/C"
                        End Try
                        Ncolumn += 1
                End Select
            Next MyColIni
            Myrowini += 1
            ' After the 51st row the loop stops and nn2 is set to this node, which shows the
            ' caller how far the page got; with fewer rows nn2 keeps the value passed in.
            If iRow = 51 Then
                nn2 = MyI
                Exit For
            End If
        Next MyI
        ' Column 1 (node number) is 35 wide and every other column is 50; TxPos(0) is set to 0
        ' further down so the running sum starts at the origin.
        TxPos(1) = 35

        For MyX = 2 To NcolMax
            TxPos(MyX) = 50
        Next

        ' The last data row index is iRow + 1 because data starts at row 2; the cap of 52 matches
        ' the 51-row limit.
        NrowMax = 1 + iRow
        NrowMax = Math.Min(NrowMax, 52)
        'draw table
        T_font.Dispose()
        T_font = New Font("Times New Roman", 12, FontStyle.Underline)
        TitleText = "Wall Results for wall: " & MyWW.Name & " Stage: " & MyN
        ev.Graphics.DrawString(TitleText, T_font, MySBrush, xPos, yPos)
        ' The title line takes 25 units above the table.
        yPos = yPos + 25
        For MyX = 1 To NcolMax
            For Myrowini = 0 To NrowMax
                ' In Visual Basic a Nothing string compares equal to "", so unset cells are caught
                ' here too; filling them keeps the .Length calls below from failing on Nothing.
                If Ttable(MyX, Myrowini) = "" Then
                    Ttable(MyX, Myrowini) = "N/CC"
                End If
            Next Myrowini
        Next MyX
        xTempR = xPos
        Dim iX As Integer = xPos
        TxPos(0) = 0
        ' Column left edges come from a running sum of earlier widths; from xPos = 50, for
        ' example, columns start at 50, 85, 135 and so on.
        For MyX = 1 To NcolMax
            MyHincrR = TxPos(MyX)
            ' Header boxes are 40 high, with the name drawn at +10 and the unit at +25.
            MyVIncrR = 40
            iX += TxPos(MyX - 1)
            xTempR = iX : yTempR = yPos
            ev.Graphics.DrawRectangle(Tpen, xTempR, yTempR, MyHincrR, MyVIncrR)

            T_font.Dispose()
            T_font = New Font("Times New Roman", 8, FontStyle.Italic)
            ' Text is centred by estimating 2.5 units per character; "Sht L" in a 50-wide column
            ' starts 25 - 12.5 = 12.5 in from the left edge.
            MyXpos = xTempR + MyHincrR / 2 - Ttable(MyX, 0).Length * 2.5
            ev.Graphics.DrawString(Ttable(MyX, 0), T_font, MySBrush, MyXpos, yPos + 10)
            T_font.Dispose()
            T_font = New Font("Times New Roman", 8, FontStyle.Regular)
            MyXpos = xTempR + MyHincrR / 2 - Ttable(MyX, 1).Length * 2.5
            ev.Graphics.DrawString(Ttable(MyX, 1), T_font, MySBrush, MyXpos, yPos + 25)
            T_font.Dispose()
            T_font = New Font("Times New Roman", 6, FontStyle.Regular)
            ' Each data row is a 15-high box at yTempR + 40 + 15 × (row - 2), and its 6-point text
            ' is centred at 3 units per character.
            For Myrowini = 2 To NrowMax
                yRowR = yTempR + MyVIncrR + (15 * (Myrowini - 2))
                ev.Graphics.DrawRectangle(Tpen, xTempR, yRowR, MyHincrR, 15)
                MyXpos = xTempR + MyHincrR / 2 - Ttable(MyX, Myrowini).Length * 3
                ev.Graphics.DrawString(Ttable(MyX, Myrowini), T_font, MySBrush, MyXpos, yRowR + 2)
            Next Myrowini

        Next MyX

        T_font.Dispose()
        Tpen.Dispose()
        MySBrush.Dispose()
        ' NcolMax is at least 2 here, so the column loop has run and MyVIncrR is 40; for example,
        ' 10 data rows give NrowMax = 11 and a result of 40 + 220 = 260.
        PrintWallResults = MyVIncrR + 20 * NrowMax

    End Function
End Module
