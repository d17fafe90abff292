' Builds a two-dimensional string table of one wall's results, with one column per node and one
' row per quantity listed in the report's Detail codes. The first pass over Detail sizes the
' array. A second pass writes each quantity's label and unit into columns 0 and 1. A loop over the
' nodes then fills columns 2 onward in the same row order. Cells whose value cannot be read hold
' "N/A" or "N/C" instead of stopping the build.
Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports DeepExCloud
Partial Module ModMain

    ''' <summary>
    ''' Replaces the caller's TableS with a new array. Row 1 holds node numbers and row 2 holds
    ''' elevations, and rows from 3 hold the requested quantities. Column 0 has labels, column 1 has
    ''' units and column 2 + i has node i. MyN is the second index into every result array, so it
    ''' selects which set of results is reported.
    ''' </summary>
    Public Sub GenerateWallResultsTable(ByVal MyWW As Wall, ByVal MyN As Integer, ByRef TableS(,) As String, ByRef MyREP As MOD_Reports.PrintReport, ByRef MyInfo As MODprojectInfo.ProjectInformation, ByVal ReportPerUlB As Boolean)
        Dim BackBrush As New SolidBrush(Color.Black)
        Dim UnitLabel As String
        Dim NR As Integer = 12
        ' Left at 1 when values are reported unscaled, so the divisions below do not change them.
        Dim L_req As Double = 1
        Dim NC As Integer
        Dim CC As Integer
        Dim CCol As Integer
        Dim strTemp As String
        Dim xsl1 As Single
        Dim xsr1 As Single
        Dim xsl2 As Single
        Dim xsr2 As Single
        Dim M101 As Single
        Dim V101 As Double
        Dim D101 As Double

        UnitLabel = MyInfo.UnitL
        ' With ReportPerUlB set and MyWW.S = 8, a moment of 120 is reported as 15, and its unit
        ' gains a "/" plus the length unit. Without it, UnitLabel is empty and units carry no
        ' suffix.
        If ReportPerUlB Then
            L_req = MyWW.S
            UnitLabel = "/" & UnitLabel
        Else
            UnitLabel = ""
        End If
        Dim i As Integer
        Dim j As Integer
        ' Sizing pass. Codes 0, 1, 3, 7 and 8 each take two rows (left and right), and codes 2, 4,
        ' 5 and 6 each take one. These counts must stay equal to the rows written by both later
        ' passes, or cells go past the array bounds. Codes outside 0 to 8 are skipped in all three
        ' passes.
        For j = 0 To MyREP.Detail.GetUpperBound(0)
            Select Case MyREP.Detail(j)
                Case 0, 1, 3
                    CC = CC + 1
                    CC = CC + 1
                Case 8, 7
                    CC = CC + 1
                    CC = CC + 1
                Case 2, 4, 5, 6
                    CC = CC + 1
            End Select
        Next
        ' The three extra rows cover rows 0 to 2 ahead of the data. Example: Detail = {0, 4, 6}
        ' gives CC = 4 and NR = 7.
        NR = CC + 3
        ' ReDim bounds are inclusive, so a wall with Nd = 10 gets columns 0 to 12: label, unit,
        ' and nodes 0 to 10.
        NC = Int(MyWW.Nd) + 2
        ' Quantity rows run from 3 to CC + 2, so the last row, NR, stays empty.
        ReDim TableS(NR, NC)
        TableS(1, 0) = "Wall"
        TableS(2, 0) = "EL"
        TableS(1, 1) = "Node"
        ' Unit system 1 uses fixed imperial labels, and 2 or more uses the unit strings from
        ' MyInfo. Any other value leaves the unit cells unset here and in the header pass.
        Select Case MyInfo.UnitSystem
            Case 1
                TableS(2, 1) = "(ft)"
            Case Is >= 2
                TableS(2, 1) = "(" & MyInfo.UnitL & ")"
        End Select
        ' Any exception while writing the header cells is swallowed, and the node loop still runs.
        Try
            CCol = MyREP.Detail.GetUpperBound(0)
            ' Labels start on row 3, the same row the value pass starts on for each node.
            CC = 3
            For j = 0 To MyREP.Detail.GetUpperBound(0)
                Select Case MyREP.Detail(j)
                    Case 0
                        Select Case MyInfo.UnitSystem
                            Case 1
                                strTemp = "Sht L"
                                TableS(CC, 0) = strTemp
                                TableS(CC, 1) = "(ksf)"
                                CC = CC + 1
                                TableS(CC, 0) = "Sht R"
                                TableS(CC, 1) = "(ksf)"
                                CC = CC + 1
                            Case Is >= 2
                                strTemp = "Sht L"
                                TableS(CC, 0) = strTemp
                                TableS(CC, 1) = "(" & MyInfo.UnitS & ")"
                                CC = CC + 1
                                TableS(CC, 0) = "Sht R"
                                TableS(CC, 1) = "(" & MyInfo.UnitS & ")"
                                CC = CC + 1
                        End Select
                    ' Each two-row code writes its left row first and then its right row. The
                    ' value pass must keep the same order.
                    Case 1
                        Select Case MyInfo.UnitSystem
                            Case 1
                                strTemp = "Shs L"
                                TableS(CC, 0) = strTemp
                                TableS(CC, 1) = "(ksf)"
                                CC = CC + 1
                                TableS(CC, 0) = "Shs R"
                                TableS(CC, 1) = "(ksf)"
                                CC = CC + 1
                            Case Is >= 2
                                strTemp = "Shs L"
                                TableS(CC, 0) = strTemp
                                TableS(CC, 1) = "(" & MyInfo.UnitS & ")"
                                CC = CC + 1
                                TableS(CC, 0) = "Shs R"
                                TableS(CC, 1) = "(" & MyInfo.UnitS & ")"
                                CC = CC + 1
                        End Select
                    Case 2
                        Select Case MyInfo.UnitSystem
                            Case 1
                                strTemp = "q"
                                TableS(CC, 0) = strTemp
                                TableS(CC, 1) = "(ksf)"
                                CC = CC + 1
                            Case Is >= 2
                                strTemp = "q"
                                TableS(CC, 0) = strTemp
                                TableS(CC, 1) = "(" & MyInfo.UnitS & ")"
                                CC = CC + 1
                        End Select
                    Case 3
                        Select Case MyInfo.UnitSystem
                            Case 1
                                strTemp = "U L"
                                TableS(CC, 0) = strTemp
                                TableS(CC, 1) = "(ksf)"
                                CC = CC + 1
                                TableS(CC, 0) = "U R"
                                TableS(CC, 1) = "(ksf)"
                                CC = CC + 1
                            Case Is >= 2
                                strTemp = "U L"
                                TableS(CC, 0) = strTemp
                                TableS(CC, 1) = "(" & MyInfo.UnitS & ")"
                                CC = CC + 1
                                TableS(CC, 0) = "U R"
                                TableS(CC, 1) = "(" & MyInfo.UnitS & ")"
                                CC = CC + 1
                        End Select
                    Case 4
                        Select Case MyInfo.UnitSystem
                            Case 1
                                strTemp = "M"
                                TableS(CC, 0) = strTemp
                                ' UnitLabel is appended only to the moment, shear and capacity
                                ' units, matching the rows that the value pass divides by L_req.
                                TableS(CC, 1) = "k-ft" & UnitLabel
                                CC = CC + 1
                            Case Is >= 2
                                strTemp = "M"
                                TableS(CC, 0) = strTemp
                                TableS(CC, 1) = MyInfo.UnitM & UnitLabel
                                CC = CC + 1
                        End Select
                    Case 5
                        Select Case MyInfo.UnitSystem
                            Case 1
                                strTemp = "V"
                                TableS(CC, 0) = strTemp
                                TableS(CC, 1) = "(k" & UnitLabel & ")"
                                CC = CC + 1
                            Case Is >= 2
                                strTemp = "V"
                                TableS(CC, 0) = strTemp
                                TableS(CC, 1) = "(" & MyInfo.UnitF & UnitLabel & ")"
                                CC = CC + 1
                        End Select
                    Case 6
                        Select Case MyInfo.UnitSystem
                            Case 1
                                strTemp = "dx"
                                TableS(CC, 0) = strTemp
                                TableS(CC, 1) = "(in)"
                                CC = CC + 1
                            Case Is >= 2
                                strTemp = "dx"
                                TableS(CC, 0) = strTemp
                                TableS(CC, 1) = "(" & MyInfo.UnitD & ")"
                                CC = CC + 1
                        End Select
                    Case 7
                        Select Case MyInfo.UnitSystem
                            Case 1
                                strTemp = "Mcap L"
                                TableS(CC, 0) = strTemp
                                TableS(CC, 1) = "k-ft" & UnitLabel
                                CC = CC + 1
                                strTemp = "Mcap R"
                                TableS(CC, 0) = strTemp
                                TableS(CC, 1) = "k-ft" & UnitLabel
                                CC = CC + 1
                            Case Is >= 2
                                strTemp = "Mcap L"
                                TableS(CC, 0) = strTemp
                                TableS(CC, 1) = MyInfo.UnitM & UnitLabel
                                CC = CC + 1
                                strTemp = "Mcap R"
                                TableS(CC, 0) = strTemp
                                TableS(CC, 1) = MyInfo.UnitM & UnitLabel
                                CC = CC + 1
                        End Select
                    Case 8
                        Select Case MyInfo.UnitSystem
                            Case 1
                                strTemp = "VcapL"
                                TableS(CC, 0) = strTemp
                                TableS(CC, 1) = "(k" & UnitLabel & ")"
                                CC = CC + 1
                                strTemp = "VcapR"
                                TableS(CC, 0) = strTemp
                                TableS(CC, 1) = "(k" & UnitLabel & ")"
                                CC = CC + 1
                            Case Is >= 2
                                strTemp = "VcapL"
                                TableS(CC, 0) = strTemp
                                TableS(CC, 1) = "(" & MyInfo.UnitF & UnitLabel & ")"
                                CC = CC + 1
                                strTemp = "VcapR"
                                TableS(CC, 0) = strTemp
                                TableS(CC, 1) = "(" & MyInfo.UnitF & UnitLabel & ")"
                                CC = CC + 1
                        End Select
                End Select
            Next
            ' Written after the labels but not used later in this method.
            NR = CC - 1
        Catch ex As Exception
        End Try
        ' Node columns start after the label and unit columns.
        CCol = 2
        ' Runs for nodes 0 through Nd, which fills exactly the node columns sized by NC.
        For i = 0 To MyWW.Nd
            Try
                ' Option Strict Off lets the number be stored in the string cell by implicit
                ' conversion. Numeric cells below are converted the same way after rounding.
                TableS(1, CCol) = i
            Catch ex As Exception
                TableS(1, CCol) = "N/A"
            End Try
            Try
                ' Elevations are rounded to 2 decimals. An EL array shorter than the node count
                ' puts "N/A" in that column instead of raising an error.
                TableS(2, CCol) = Math.Round(MyWW.EL(i), 2)
            Catch ex As Exception
                TableS(2, CCol) = "N/A"
            End Try

            ' Resets to row 3 for each node, so each column's values line up with the labels
            ' written above.
            CC = 3
            For j = 0 To MyREP.Detail.GetUpperBound(0)
                Select Case MyREP.Detail(j)
                    Case 0
                        Try
                            ' Code 0 reports, per node, the sum of the values shown separately by
                            ' codes 1 and 3. For example, 1.2345 and 0.5 give 1.735 after rounding
                            ' to 3 decimals.
                            strTemp = Math.Round(MyWW.SpLI(i).R(MyN) + MyWW.WpresL(i, MyN), 3)
                        Catch ex As Exception
                            strTemp = "N/C"
                        End Try
                        ' The cell is written outside the Try, so a failed read leaves "N/C" from
                        ' the Catch rather than an earlier node's value.
                        TableS(CC, CCol) = strTemp
                        CC = CC + 1
                        Try
                            TableS(CC, CCol) = Math.Round(MyWW.SpRI(i).R(MyN) + MyWW.WpresR(i, MyN), 3)
                        Catch ex As Exception
                            TableS(CC, CCol) = "N/C"
                        End Try
                        CC = CC + 1
                    Case 1
                        Try
                            ' The same left and right values used in code 0, without the added
                            ' terms, rounded to 3 decimals.
                            strTemp = Math.Round(MyWW.SpLI(i).R(MyN), 3)
                        Catch ex As Exception
                            strTemp = "N/C"
                        End Try
                        TableS(CC, CCol) = strTemp
                        CC = CC + 1
                        Try
                            TableS(CC, CCol) = Math.Round(MyWW.SpRI(i).R(MyN), 3)
                        Catch ex As Exception
                            TableS(CC, CCol) = "N/C"
                            strTemp = "N/C"
                        End Try
                        CC = CC + 1
                    Case 2
                        Try
                            ' A single row per node, unscaled and rounded to 3 decimals.
                            strTemp = Math.Round(MyWW.QpresI(i, MyN), 3)
                        Catch ex As Exception
                            strTemp = "N/C"
                        End Try
                        TableS(CC, CCol) = strTemp
                        CC = CC + 1
                    Case 3
                        Try
                            ' The second terms of code 0's sums, shown on their own.
                            TableS(CC, CCol) = Math.Round(MyWW.WpresL(i, MyN), 3)
                        Catch ex As Exception
                            TableS(CC, CCol) = "N/C"
                        End Try
                        CC = CC + 1
                        Try
                            TableS(CC, CCol) = Math.Round(MyWW.WpresR(i, MyN), 3)
                        Catch ex As Exception
                            TableS(CC, CCol) = "N/C"
                        End Try
                        CC = CC + 1
                    Case 4
                        '************* bending moment
                        Try
                            ' The stored moment is negated before scaling. With M = 120 and L_req
                            ' = 8, the cell shows -15. With L_req = 1, it shows -120.
                            TableS(CC, CCol) = Math.Round(-MyWW.M(i, MyN) / L_req, 2)
                        Catch ex As Exception
                            TableS(CC, CCol) = "N/C"
                        End Try
                        CC = CC + 1
                    Case 5
                        Try
                            ' Shear is divided by L_req like the moment but keeps its sign. A zero
                            ' S gives infinity or NaN without an exception, so such cells do not
                            ' become "N/C".
                            TableS(CC, CCol) = Math.Round(MyWW.VI(i, MyN) / L_req, 2)
                        Catch ex As Exception
                            TableS(CC, CCol) = "N/C"
                        End Try
                        CC = CC + 1
                    Case 6
                        Try
                            ' Not divided by L_req, which matches its unit label having no
                            ' per-length suffix.
                            TableS(CC, CCol) = Math.Round(MyWW.dx(i, MyN), 2)
                        Catch ex As Exception
                            TableS(CC, CCol) = "N/C"
                        End Try
                        CC = CC + 1
                    Case 7
                        strTemp = "Mcap L"
                        Try
                            ' Left and right capacities are each divided by L_req and rounded to 2
                            ' decimals, in the same left-then-right order as the labels.
                            TableS(CC, CCol) = Math.Round(MyWW.MultL(i, MyN) / L_req, 2)
                        Catch ex As Exception
                            TableS(CC, CCol) = "N/C"
                        End Try
                        CC = CC + 1
                        Try
                            TableS(CC, CCol) = Math.Round(MyWW.MultR(i, MyN) / L_req, 2)
                        Catch ex As Exception
                            TableS(CC, CCol) = "N/C"
                        End Try
                        CC = CC + 1
                    Case 8
                        Try
                            ' Like code 7, but with the left and right arrays for shear capacity.
                            ' Each cell that fails is replaced by "N/C" on its own.
                            TableS(CC, CCol) = Math.Round(MyWW.VultL(i, MyN) / L_req, 2)
                        Catch ex As Exception
                            TableS(CC, CCol) = "N/C"
                        End Try
                        CC = CC + 1
                        Try
                            TableS(CC, CCol) = Math.Round(MyWW.VultR(i, MyN) / L_req, 2)
                        Catch ex As Exception
                            TableS(CC, CCol) = "N/C"
                        End Try
                        CC = CC + 1
                End Select
            Next
            ' Moves to the next node's column after all its rows are written.
            CCol = CCol + 1
        Next
        BackBrush.Dispose()
    End Sub


End Module
