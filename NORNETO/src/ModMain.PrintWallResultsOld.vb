Option Strict Off
Option Explicit On

Imports envDepCIMEX
Imports CLEDNA
Imports System.Math
Imports Microsoft.Office.Interop

Partial Module ModMain
    ''' <summary>
    ''' Fills a string table indexed (column, row), with rows 0 and 1 as headers and rows 2 onward
    ''' as sampled nodes, then draws it at (MyXo, MyYo). MyN selects the stage column in every
    ''' result array. Returns the height the caller should advance by.
    ''' </summary>
    Public Function PrintWallResultsOLD(ByVal MyWW As Wall, ByVal MyN As Integer, ByRef MyREP As PrintReport, ByVal MyXo As Integer, ByVal MyYo As Integer, ByRef ev As System.Drawing.Printing.PrintPageEventArgs, ByRef DS As DesignSection, ByRef MyInfo As ProjectInformation) As Integer
        'This function prints the yield results given a (XO, YO) coordinate
        'this sub creates a table and prints its values. 
        'A carriage control should be used to call this routine from MAIN.PRINTOUT
        'the points XO, YO are used to locate the starting point for the table, 
        'the table size depends on the number of elements, consider 
        'Columns= 7 elements for each side pressures, shear, moment, VcapL, VcapR
        'Rows= 201 points 11 stages top to bottom, shear cap LHS and RHS shear at right 

        Dim ncols As Integer = 12
        Dim nrows As Integer
        Dim mxPos, myPos As Single
        Dim myOrg, myEnd As PointF
        Dim i, j As Integer
        Dim X, Y As Double
        Dim prntFont As Font = New Font("Arial", 14, FontStyle.Bold)
        Dim mypen As New Pen(Color.Black)
        Dim rect1 As Rectangle
        Dim myCord As Integer
        Dim txt As String
        Dim mysolidbrush As New SolidBrush(Color.Black)
        Dim nc As Integer
        Dim RowC As Integer
        Dim Var As String
        Dim nOutP As Integer
        Dim j1 As Integer
        Dim th, rowPos As Single
        Dim W As Single
        Dim T As Integer
        Dim FN, fT As String
        Dim myXcell(), myTemp As Integer
        ncols = Min(ncols, 14)
        ' Two header rows plus one row per sampled node. With Nd = 200 and nSTEP = 10 this gives
        ' 20 + 2 = 22, and nodes 0, 10 … 200 fill rows 2 to 22. nSTEP must be positive: zero makes
        ' the quotient infinite and CInt throws.
        nrows = CInt(Int(MyWW.Nd / MyREP.nSTEP) + 2) 'calculates the number of rows
        ' The bound is at least 12 and allows two columns per Detail code, so column 0 is unused,
        ' columns 1 and 2 hold node and elevation, and the data columns start at 3.
        Dim mstring(Max(ncols, 2 + 2 * (MyREP.Detail.GetUpperBound(0) + 1)), nrows) As String ' this is the table

        ' This array holds column widths and is indexed up to ncols, so it takes the column bound
        ' of the table.
        ReDim myXcell(mstring.GetUpperBound(0))
        'declare the title of the table
        mstring(1, 0) = "Wall"
        mstring(2, 0) = "EL"
        mstring(1, 1) = "Node"
        ' A unit system other than English or metric leaves the unit cell blank, and it later
        ' prints as "N/CC".
        Select Case MyInfo.UnitSystem
            Case envDepCIMEX.UnitsSyst.English
                mstring(2, 1) = "(ft)"
            Case envDepCIMEX.UnitsSyst.metric
                mstring(2, 1) = "(m)"
        End Select
        Try
            ' An empty Detail array gives an upper bound of -1, so no data columns are added and
            ' ncols ends at 2.
            nOutP = MyREP.Detail.GetUpperBound(0)
            j = 3 'start with the third colunt of the title
            For i1 = 0 To nOutP ' loop for all the data to be printed 2 indicated ACTIVE RIGHT
                ' Each Detail code must add the same number of columns here as its branch in the
                ' data loop below, and in the same order, or values land under the wrong header.
                ' Codes outside 0 to 8 add no column.
                Select Case MyREP.Detail(i1)
                    ' Code 0 is the soil pressure plus the water pressure on each side. Code 1 is
                    ' soil only and code 3 is water only.
                    Case 0
                        Select Case MyInfo.UnitSystem
                            Case envDepCIMEX.UnitsSyst.English
                                Var = "Sht L"
                                mstring(j, 0) = Var
                                mstring(j, 1) = "(ksf)"
                                j = j + 1
                                mstring(j, 0) = "Sht R"
                                mstring(j, 1) = "(ksf)"
                                j = j + 1
                            Case envDepCIMEX.UnitsSyst.metric
                                Var = "Sht L"
                                mstring(j, 0) = Var
                                mstring(j, 1) = "(kPa)"
                                j = j + 1
                                mstring(j, 0) = "Sht R"
                                mstring(j, 1) = "(kPa)"
                                j = j + 1
                        End Select
                    Case 1
                        Select Case MyInfo.UnitSystem
                            Case envDepCIMEX.UnitsSyst.English
                                Var = "Shs L"
                                mstring(j, 0) = Var
                                mstring(j, 1) = "(ksf)"
                                j = j + 1
                                mstring(j, 0) = "Shs R"
                                mstring(j, 1) = "(ksf)"
                                j = j + 1
                            Case envDepCIMEX.UnitsSyst.metric
                                Var = "Shs L"
                                mstring(j, 0) = Var
                                mstring(j, 1) = "(kPa)"
                                j = j + 1
                                mstring(j, 0) = "Shs R"
                                mstring(j, 1) = "(kPa)"
                                j = j + 1
                        End Select
                    Case 2
                        Select Case MyInfo.UnitSystem
                            Case envDepCIMEX.UnitsSyst.English
                                Var = "q"
                                mstring(j, 0) = Var
                                mstring(j, 1) = "(ksf)"
                                j = j + 1
                            Case envDepCIMEX.UnitsSyst.metric
                                Var = "q"
                                mstring(j, 0) = Var
                                mstring(j, 1) = "(kPa)"
                                j = j + 1
                        End Select
                    Case 3
                        Select Case MyInfo.UnitSystem
                            Case envDepCIMEX.UnitsSyst.English
                                Var = "U L"
                                mstring(j, 0) = Var
                                mstring(j, 1) = "(ksf)"
                                j = j + 1
                                mstring(j, 0) = "U R"
                                mstring(j, 1) = "(ksf)"
                                j = j + 1
                            Case envDepCIMEX.UnitsSyst.metric
                                Var = "U L"
                                mstring(j, 0) = Var
                                mstring(j, 1) = "(kPa)"
                                j = j + 1
                                mstring(j, 0) = "U R"
                                mstring(j, 1) = "(kPa)"
                                j = j + 1
                        End Select
                    Case 4
                        Select Case MyInfo.UnitSystem
                            Case envDepCIMEX.UnitsSyst.English
                                Var = "M"
                                mstring(j, 0) = Var
                                mstring(j, 1) = "k-ft/ft"
                                j = j + 1
                            Case envDepCIMEX.UnitsSyst.metric
                                Var = "M"
                                mstring(j, 0) = Var
                                mstring(j, 1) = "kN-m/m"
                                j = j + 1
                        End Select
                    Case 5
                        Select Case MyInfo.UnitSystem
                            Case envDepCIMEX.UnitsSyst.English
                                Var = "V"
                                mstring(j, 0) = Var
                                mstring(j, 1) = "(k/ft)"
                                j = j + 1
                            Case envDepCIMEX.UnitsSyst.metric
                                Var = "V"
                                mstring(j, 0) = Var
                                mstring(j, 1) = "(kN/m)"
                                j = j + 1
                        End Select
                    Case 6
                        Select Case MyInfo.UnitSystem
                            Case envDepCIMEX.UnitsSyst.English
                                Var = "dx"
                                mstring(j, 0) = Var
                                mstring(j, 1) = "(in)"
                                j = j + 1
                            Case envDepCIMEX.UnitsSyst.metric
                                Var = "dx"
                                mstring(j, 0) = Var
                                mstring(j, 1) = "(cm)"
                                j = j + 1
                        End Select
                    Case 7
                        Select Case MyInfo.UnitSystem
                            Case envDepCIMEX.UnitsSyst.English
                                Var = "Mcap L"
                                mstring(j, 0) = Var
                                mstring(j, 1) = "k-ft/ft"
                                j = j + 1
                                Var = "Mcap R"
                                mstring(j, 0) = Var
                                mstring(j, 1) = "k-ft/ft"
                                j = j + 1
                            Case envDepCIMEX.UnitsSyst.metric
                                Var = "Mcap L"
                                mstring(j, 0) = Var
                                mstring(j, 1) = "kN-m/m"
                                j = j + 1
                                Var = "Mcap R"
                                mstring(j, 0) = Var
                                mstring(j, 1) = "kN-m/m"
                                j = j + 1
                        End Select
                    Case 8
                        Select Case MyInfo.UnitSystem
                            Case envDepCIMEX.UnitsSyst.English
                                Var = "VcapL"
                                mstring(j, 0) = Var
                                mstring(j, 1) = "(k/ft)"
                                j = j + 1
                                Var = "VcapR"
                                mstring(j, 0) = Var
                                mstring(j, 1) = "(k/ft)"
                                j = j + 1
                            Case envDepCIMEX.UnitsSyst.metric
                                Var = "VcapL"
                                mstring(j, 0) = Var
                                mstring(j, 1) = "(kN/m)"
                                j = j + 1
                                Var = "VcapR"
                                mstring(j, 0) = Var
                                mstring(j, 1) = "(kN/m)"
                                j = j + 1
                        End Select
                End Select
            Next i1
            ' ncols becomes the last header column filled. If the loop throws, ncols keeps its
            ' earlier value of 12.
            ncols = j - 1
        Catch ex As Exception
            ' The exception is only held locally, and the table is still drawn with whatever
            ' header columns were set before the failure.
            Dim ExVP As Exception = ex
        End Try
        ' Rows 0 and 1 already hold the header text and units.
        j = 2 'start to put the data in row 2
        ' Row j holds node i, with j = 2 + i / nSTEP. For nSTEP = 10, node 30 goes in row 5. Nodes
        ' past the last multiple of nSTEP below Nd are not printed.
        For i = 0 To MyWW.Nd Step MyREP.nSTEP
            Try
                mstring(1, j) = CStr(i)
            Catch ex As Exception
                Dim ExVP As Exception = ex
                mstring(1, j) = "N/A"
            End Try

            Try
                mstring(2, j) = CStr(Round(MyWW.EL(i), 2))
            Catch ex As Exception
                Dim ExVP As Exception = ex
                mstring(2, j) = "N/A"
            End Try
            j1 = 3 'start from this column
            Dim ndata As Integer = MyREP.Detail.GetUpperBound(0)
            For i1 = 0 To ndata ' loop for all the data 2 indicated ACTIVE RIGHT
                Select Case MyREP.Detail(i1)
                    Case 0
                        Try
                            ' Each cell is read inside its own Try so that a missing node or stage
                            ' prints "N/C" in that cell alone. The rest of the row still fills.
                            Var = CStr(Round(MyWW.SpLI(i).R(MyN) + MyWW.WpresL(i, MyN), 3))
                        Catch ex As Exception
                            Dim ExVP As Exception = ex
                            Var = "N/C"
                        End Try
                        mstring(j1, j) = Var
                        j1 = j1 + 1
                        Try
                            mstring(j1, j) = CStr(Round(MyWW.SpRI(i).R(MyN) + MyWW.WpresR(i, MyN), 3))
                        Catch ex As Exception
                            Dim ExVP As Exception = ex
                            mstring(j1, j) = "N/C"
                        End Try
                        j1 = j1 + 1
                    Case 1
                        Try
                            Var = CStr(Round(MyWW.SpLI(i).R(MyN), 3))
                        Catch ex As Exception
                            Dim ExVP As Exception = ex
                            Var = "N/C"
                        End Try
                        mstring(j1, j) = Var
                        j1 = j1 + 1
                        Try
                            mstring(j1, j) = CStr(Round(MyWW.SpRI(i).R(MyN), 3))
                        Catch ex As Exception
                            Dim ExVP As Exception = ex
                            mstring(j1, j) = "N/C"
                            Var = "N/C"
                        End Try
                        j1 = j1 + 1
                    Case 2
                        Try
                            Var = CStr(Round(MyWW.QpresI(i, MyN), 3))
                        Catch ex As Exception
                            Dim ExVP As Exception = ex
                            Var = "N/C"
                        End Try
                        mstring(j1, j) = Var
                        j1 = j1 + 1
                    Case 3
                        Try
                            mstring(j1, j) = CStr(Round(MyWW.WpresL(i, MyN), 3))
                        Catch ex As Exception
                            Dim ExVP As Exception = ex
                            mstring(j1, j) = "N/C"
                        End Try
                        j1 = j1 + 1
                        Try
                            mstring(j1, j) = CStr(Round(MyWW.WpresR(i, MyN), 3))
                        Catch ex As Exception
                            Dim ExVP As Exception = ex
                            mstring(j1, j) = "N/C"
                        End Try
                        j1 = j1 + 1
                    Case 4
                        Try
                            mstring(j1, j) = CStr(Round(MyWW.M(i, MyN), 2))
                        Catch ex As Exception
                            Dim ExVP As Exception = ex
                            mstring(j1, j) = "N/C"
                        End Try
                        j1 = j1 + 1
                    Case 5
                        Try
                            mstring(j1, j) = CStr(Round(MyWW.VI(i, MyN), 2))
                        Catch ex As Exception
                            Dim ExVP As Exception = ex
                            mstring(j1, j) = "N/C"
                        End Try
                        j1 = j1 + 1
                    Case 6
                        Try
                            mstring(j1, j) = CStr(Round(MyWW.dx(i, MyN), 2))
                        Catch ex As Exception
                            Dim ExVP As Exception = ex
                            mstring(j1, j) = "N/C"
                        End Try
                        j1 = j1 + 1
                    Case 7
                        Var = "Mcap L"
                        Try
                            mstring(j1, j) = CStr(Round(MyWW.MultL(i, MyN), 2))
                        Catch ex As Exception
                            Dim ExVP As Exception = ex
                            mstring(j1, j) = "N/C"
                        End Try
                        j1 = j1 + 1
                        Try
                            mstring(j1, j) = CStr(Round(MyWW.MultR(i, MyN), 2))
                        Catch ex As Exception
                            Dim ExVP As Exception = ex
                            mstring(j1, j) = "N/C"
                        End Try
                        j1 = j1 + 1
                    Case 8
                        Try
                            mstring(j1, j) = CStr(Round(MyWW.VultL(i, MyN), 2))
                        Catch ex As Exception
                            Dim ExVP As Exception = ex
                            mstring(j1, j) = "N/C"
                        End Try
                        j1 = j1 + 1
                        Try
                            mstring(j1, j) = CStr(Round(MyWW.VultR(i, MyN), 2))
                        Catch ex As Exception
                            Dim ExVP As Exception = ex
                            mstring(j1, j) = "N/C"
                        End Try
                        j1 = j1 + 1

                End Select

            Next i1
            j = j + 1
        Next i
        'Table DRAW (it draws the table for the data, row and column jPrintWallResults

        myXcell(1) = 50
        ' Column 1 (node) is 50 wide. The elevation and data columns are 55 wide.
        For i = 2 To ncols
            myXcell(i) = 55
        Next
        prntFont.Dispose()
        prntFont = New Font("Times New Roman", 12, FontStyle.Underline)
        txt = "Table: Wall Results for Stage: " + CStr(MyN)
        ev.Graphics.DrawString(txt, prntFont, mysolidbrush, myXo, myYo)
        ' The title line takes 25 units above the table.
        myYo = myYo + 25

        'this is to adjust the contents of the table, verify the empties cells and give them value
        For nc = 1 To ncols
            ' This also replaces Nothing, since Nothing = "" is True in VB. That keeps the .Length
            ' calls below from failing on unset cells. "N/CC" marks a cell no branch filled,
            ' unlike "N/C" (the value could not be read) and "N/A" (node or elevation failed).
            For RowC = 0 To nrows
                If mstring(nc, RowC) = "" Then
                    mstring(nc, RowC) = "N/CC"
                End If
            Next
        Next

        mxPos = CSng(myXo)
        myCord = CInt(myXo)

        'this is the length of table for each column
        myXcell(0) = 0 'some small length to identify the column of stage No

        'Draw the first two titles for the table (wall No and Stage No)
        For nc = 1 To ncols 'print for each column of the table
            'this part is to fix the values of the first column (to identify the stage number)

            W = myXcell(nc)       'the width of the cell to be printed
            th = 40             'the height of the cell to be printed
            ' myXcell(0) is 0, so column 1 starts at MyXo and each later column starts at MyXo
            ' plus the widths before it. With MyXo = 50, columns 1, 2 and 3 start at 50, 100 and
            ' 155.
            myCord = myCord + myXcell(nc - 1) 'this is for cummulative values of X
            mxPos = myCord      'this is the X position, fixed for Y position variable
            myPos = CSng(myYo)  'this is the Y position of the starting location to start printing data

            ev.Graphics.DrawRectangle(mypen, mxPos, myPos, W, th) 'this is the draw shape with the previous verified values
            'this is to print the contents of Stage No text
            prntFont.Dispose()
            prntFont = New Font("Times New Roman", 8, FontStyle.Italic)
            ' This is an approximate centring at 2.5 units per character. For "Node" in a 50-wide
            ' cell, T = x + 25 - 10 = x + 15.
            T = CInt(mxPos + W / 2 - mstring(nc, 0).Length * 2.5)
            ev.Graphics.DrawString(mstring(nc, 0), prntFont, mysolidbrush, T, CSng(myYo + 10))

            'print second RECTANGLE FOR EL in (ft)
            prntFont.Dispose()
            prntFont = New Font("Times New Roman", 8, FontStyle.Regular)
            T = CInt(mxPos + W / 2 - mstring(nc, 1).Length * 2.5)
            ev.Graphics.DrawString(mstring(nc, 1), prntFont, mysolidbrush, T, CSng(myYo + 25))

            'adjust the Font size for the values to be printed on the cells
            prntFont.Dispose()
            prntFont = New Font("Times New Roman", 6, FontStyle.Regular)
            For mrow = 2 To nrows
                ' Data rows begin below the 40-high header cell at 15 units each. Row 2 is at
                ' myPos + 40 and row 3 at myPos + 55.
                rowPos = myPos + th + 15 * (mrow - 2) 'this is the Y position of the row, below the title cell, 15 for each row
                ev.Graphics.DrawRectangle(mypen, mxPos, rowPos, W, 15) 'this is the draw shape for text
                ' Values use 3 units per character, wider than the header estimate, because these
                ' strings are numbers in a 6-point font.
                T = CInt(mxPos + W / 2 - mstring(nc, mrow).Length * 3) 'this formula is to center the string
                ev.Graphics.DrawString(mstring(nc, mrow), prntFont, mysolidbrush, T, rowPos + 2)
            Next mrow
        Next nc    'changes the column, printing the w
        ' The height returned counts 20 per row on top of the 40 header. For 22 rows this is 40 +
        ' 440 = 480.
        prntFont.Dispose()
        mypen.Dispose()
        mysolidbrush.Dispose()
        Return CInt(th + 20 * nrows)
    End Function

End Module
