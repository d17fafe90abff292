' Builds a grid of strings that sums up one wall's analysis results node by node, for a single
' result index MyN, ready to be printed as a report table. Column 0 holds row labels, column 1 the
' unit text, and each column from 2 on holds one node. The rows are laid out twice: first a header
' pass writes labels and units, then a node loop writes values in exactly the same row order, so
' any row added or dropped must change both passes together. Units come from the project
' information, with a fixed ft/ksf/k-ft/in set when UnitSystem is 1. Optional local-envelope,
' global-envelope and seismic blocks add rows at the end.
Imports NORNETO.ModMain
Imports System.Drawing
Imports Microsoft.Office.Interop
Imports System

Imports DevExpress.XtraPrinting

Imports CBIOS4NET
Imports System.Management

Partial Module ModMain

    ''' <summary>
    ''' TableS is reallocated with ReDim (no Preserve), so anything the caller passes in is
    ''' discarded. MyN is the second index into every per-node result array of MyWW. The three
    ''' Include flags only append rows; they never change the rows before them.
    ''' </summary>
    Public Sub GenerateWallResultsTable(ByVal MyWW As Wall, ByVal MyN As Integer, ByRef TableS(,) As String, ByRef MyInfo As MODprojectInfo.ProjectInformation, ByVal ReportPerUlB As Boolean, ByVal IncludeLocalEnvelopeB As Boolean, ByVal IncludeGlobalEnvelope As Boolean, ByVal IncludeSeismicB As Boolean)

        Dim NRC As Integer = 12

        Dim NRT As Integer
        Dim MyNum As Integer

        Dim i As Integer, j As Integer, k As Integer

        Dim K1 As Single, K2 As Single, VL As Single, VR As Single, R As Single
        Dim Hii As Integer, VmaxLi As Integer, VmaxRi As Integer
        Dim MyStr As String, MyStrD As String, MyStra As String, MyStrb As String
        Dim MyBrush As System.Drawing.SolidBrush = New System.Drawing.SolidBrush(Color.Black)

        Dim MyDivider As Double = 1
        Dim MyVTxt As String = MyInfo.UnitL
        Dim MyVTxtF As String = MyInfo.UnitF

        Dim NumDec As Integer
        Dim [iN] As Integer

        ' NumDec adds decimals to the dx row only: dx is rounded to 2 + NumDec places, so it shows
        ' 4 decimals when UnitSystem is 6 and 2 otherwise.
        NumDec = 0
        If (MyInfo.UnitSystem = 6) Then NumDec = 2


        ' With ReportPerUlB set, moments, shears, axial forces, capacities and envelopes are
        ' divided by MyWW.S, and their units get a per-length suffix. For example, with UnitL "m"
        ' and UnitF "kN", moment units get "/m" appended and shear units read "(kN/m)". Pressures,
        ' elevations, dx and seismic rows are never divided.
        If ((ReportPerUlB = True)) Then
            'UI/L
            MyDivider = MyWW.S
            MyVTxt = "/" & MyVTxt
            MyVTxtF = MyVTxtF & "/" & MyInfo.UnitL
        Else
            ' Blanking MyVTxt leaves moment units with no suffix, while MyVTxtF stays equal to
            ' UnitF.
            MyVTxt = ""
        End If


        'Row number
        NRT = 0
        ' The fifteen single increments are the two label rows (wall/node and elevation) plus the
        ' fifteen fixed result rows, minus the two that the final +2 below supplies.
        NRT = NRT + 1   'Wall number
        NRT = NRT + 1   'EL
        NRT = NRT + 1
        NRT = NRT + 1
        NRT = NRT + 1
        NRT = NRT + 1
        NRT = NRT + 1
        NRT = NRT + 1
        NRT = NRT + 1
        NRT = NRT + 1
        NRT = NRT + 1
        NRT = NRT + 1
        NRT = NRT + 1
        NRT = NRT + 1
        NRT = NRT + 1
        ' Each enabled option adds exactly as many rows as its block writes below: 4 for local
        ' envelopes, 4 for global envelopes and 2 for seismic.
        If ((IncludeLocalEnvelopeB = True)) Then
            NRT = NRT + 1
            NRT = NRT + 1
            NRT = NRT + 1
            NRT = NRT + 1
        End If
        If ((IncludeGlobalEnvelope = True)) Then
            NRT = NRT + 1
            NRT = NRT + 1
            NRT = NRT + 1
            NRT = NRT + 1
        End If
        If ((IncludeSeismicB = True)) Then
            NRT = NRT + 2
        End If

        ' With no options set, the total is 17, which matches the last row index the header pass
        ' writes (rows 1 to 17). With all three options set it is 27, so the 30-row cap below is
        ' never reached by these counts.
        NRT = NRT + 2

        'Adjust for max 30 rows per table
        NRT = System.Math.Min(NRT, 30)


        'Column number
        NRC = Int(MyWW.Nd) + 1 + 1


        ' VB ReDim takes upper bounds, so rows run from 0 to NRT and columns from 0 to Nd+2. Row 0
        ' is never written and stays Nothing. For example, Nd = 10 gives 11 nodes in columns 2 to
        ' 12.
        ReDim TableS(NRT, NRC)


        'Column 1
        If (LangNumber = 1) Then
            ' LangNumber 1 selects the alternative label set, in which the top-left label is a
            ' single space instead of "Wall".
            TableS(1, 0) = " "
            TableS(2, 0) = "Z"
            TableS(1, 1) = "Nodo"
        Else
            TableS(1, 0) = "Wall"
            TableS(2, 0) = "EL"
            TableS(1, 1) = "Node"
        End If
        ' Column 1 of row 2 carries the elevation unit: feet for UnitSystem 1, otherwise the
        ' project length unit.
        Select Case MyInfo.UnitSystem
            Case 1 : TableS(2, 1) = "(ft)"
            Case Is >= 2 : TableS(2, 1) = "(" & MyInfo.UnitL & ")"
        End Select

        'Intestazione tabella resistenza
        Try

            'Swait
            i = 3
            ' The header rows start at row 3. The labels line up with the value rows only when
            ' UnitSystem is 1 or at least 2, because any other value skips these increments while
            ' the node loop always advances. An exception anywhere in this header pass is
            ' swallowed, which leaves the remaining labels unset.
            Select Case MyInfo.UnitSystem
                Case 1
                    If (LangNumber = 1) Then
                        MyStr = "Sht sx"
                    Else
                        MyStr = "Sht L"
                    End If
                    ' The Sht rows hold the values that the node loop computes as Shs plus U for
                    ' the same side.
                    TableS(i, 0) = MyStr
                    MyStra = "(ksf)"
                    TableS(i, 1) = MyStra
                    i = i + 1
                    If (LangNumber = 1) Then
                        TableS(i, 0) = "Sht dx"
                    Else
                        TableS(i, 0) = "Sht R"
                    End If
                    MyStrb = "(ksf)"
                    TableS(i, 1) = MyStrb
                    i = i + 1

                Case Is >= 2
                    If (LangNumber = 1) Then
                        MyStr = "Sht sx"
                    Else
                        MyStr = "Sht L"
                    End If
                    TableS(i, 0) = MyStr
                    ' Outside UnitSystem 1, every pressure row uses MyInfo.UnitS in parentheses.
                    MyStra = "(" & MyInfo.UnitS & ")"
                    TableS(i, 1) = MyStra
                    i = i + 1
                    If (LangNumber = 1) Then
                        TableS(i, 0) = "Sht dx"
                    Else
                        TableS(i, 0) = "Sht R"
                    End If
                    MyStrb = "(" & MyInfo.UnitS & ")"
                    TableS(i, 1) = MyStrb
                    i = i + 1

            End Select


            'Ss
            Select Case MyInfo.UnitSystem
                Case 1
                    If (LangNumber = 1) Then
                        MyStr = "Shs sx"
                    Else
                        MyStr = "Shs L"
                    End If
                    TableS(i, 0) = MyStr
                    MyStra = "(ksf)"
                    TableS(i, 1) = MyStra
                    i = i + 1
                    If (LangNumber = 1) Then
                        TableS(i, 0) = "Shs dx"
                    Else
                        TableS(i, 0) = "Shs R"
                    End If
                    MyStrb = "(ksf)"
                    TableS(i, 1) = MyStrb
                    i = i + 1

                Case Is >= 2
                    If (LangNumber = 1) Then
                        MyStr = "Shs sx"
                    Else
                        MyStr = "Shs L"
                    End If
                    TableS(i, 0) = MyStr
                    MyStra = "(" & MyInfo.UnitS & ")"
                    TableS(i, 1) = MyStra
                    i = i + 1
                    If (LangNumber = 1) Then
                        TableS(i, 0) = "Shs dx"
                    Else
                        TableS(i, 0) = "Shs R"
                    End If
                    MyStrb = "(" & MyInfo.UnitS & ")"
                    TableS(i, 1) = MyStrb
                    i = i + 1
            End Select

            'Sci
            Select Case MyInfo.UnitSystem
                Case 1
                    ' The q row is a single row with no left/right pair, matching the single
                    ' QpresI value written per node.
                    MyStr = "q"
                    TableS(i, 0) = MyStr
                    MyStra = "(ksf)"
                    TableS(i, 1) = MyStra
                    i = i + 1
                Case Is >= 2
                    MyStr = "q"
                    TableS(i, 0) = MyStr
                    MyStra = "(" & MyInfo.UnitS & ")"
                    TableS(i, 1) = MyStra
                    i = i + 1

            End Select

            'Sui
            Select Case MyInfo.UnitSystem
                Case 1
                    If (LangNumber = 1) Then
                        MyStr = "U sx"
                    Else
                        MyStr = "U L"
                    End If
                    TableS(i, 0) = MyStr
                    MyStra = "(ksf)"
                    TableS(i, 1) = MyStra
                    i = i + 1
                    If (LangNumber = 1) Then
                        TableS(i, 0) = "U dx"
                    Else
                        TableS(i, 0) = "U R"
                    End If
                    MyStrb = "(ksf)"
                    TableS(i, 1) = MyStrb
                    i = i + 1

                Case Is >= 2
                    If (LangNumber = 1) Then
                        MyStr = "U sx"
                    Else
                        MyStr = "U L"
                    End If
                    TableS(i, 0) = MyStr
                    MyStra = "(" & MyInfo.UnitS & ")"
                    TableS(i, 1) = MyStra
                    i = i + 1
                    If (LangNumber = 1) Then
                        TableS(i, 0) = "U dx"
                    Else
                        TableS(i, 0) = "U R"
                    End If
                    MyStrb = "(" & MyInfo.UnitS & ")"
                    TableS(i, 1) = MyStrb
                    i = i + 1

            End Select

            'M
            Select Case MyInfo.UnitSystem
                Case 1
                    MyStr = "M"
                    TableS(i, 0) = MyStr
                    ' For UnitSystem 1 with per-length reporting, this reads "k-ft/" followed by
                    ' UnitL. Without it, it reads just "k-ft".
                    TableS(i, 1) = "k-ft" & MyVTxt
                    i = i + 1
                Case Is >= 2
                    MyStr = "M"
                    TableS(i, 0) = MyStr
                    TableS(i, 1) = MyInfo.UnitM & MyVTxt
                    i = i + 1

            End Select

            'V
            Select Case MyInfo.UnitSystem
                Case 1
                    MyStr = "V"
                    TableS(i, 0) = MyStr
                    ' Both branches build the same shear unit, because MyVTxtF already includes
                    ' any per-length suffix.
                    TableS(i, 1) = "(" & MyVTxtF & ")"
                    i = i + 1
                Case Is >= 2
                    MyStr = "V"
                    TableS(i, 0) = MyStr
                    TableS(i, 1) = "(" & MyVTxtF & ")"
                    i = i + 1

            End Select

            'N
            MyStr = "N"
            TableS(i, 0) = MyStr
            ' The N unit is always UnitF/UnitL, whether or not ReportPerUlB is set, unlike the M
            ' and V units.
            TableS(i, 1) = "(" & MyInfo.UnitF & "/" & MyInfo.UnitL & ")"
            i = i + 1

            'dx
            Select Case MyInfo.UnitSystem
                Case 1
                    MyStr = "dx"
                    TableS(i, 0) = MyStr
                    ' Displacement uses inches under UnitSystem 1 and MyInfo.UnitD otherwise.
                    TableS(i, 1) = "(in)"
                    i = i + 1
                Case Is >= 2
                    MyStr = "dx"
                    TableS(i, 0) = MyStr
                    TableS(i, 1) = "(" & MyInfo.UnitD & ")"
                    i = i + 1

            End Select

            Select Case MyInfo.UnitSystem
                Case 1
                    'Mcap left
                    MyStr = "Mcap L"
                    TableS(i, 0) = MyStr
                    ' Capacity units follow the moment and shear units above, including the
                    ' per-length suffix.
                    TableS(i, 1) = "k-ft" & MyVTxt
                    i = i + 1
                    'Mcap right
                    MyStr = "Mcap R"
                    TableS(i, 0) = MyStr
                    TableS(i, 1) = "k-ft" & MyVTxt
                    i = i + 1
                Case Is >= 2
                    'Mcap left
                    MyStr = "Mcap L"
                    TableS(i, 0) = MyStr
                    TableS(i, 1) = MyInfo.UnitM & MyVTxt
                    i = i + 1
                    'Mcap right
                    MyStr = "Mcap R"
                    TableS(i, 0) = MyStr
                    TableS(i, 1) = MyInfo.UnitM & MyVTxt
                    i = i + 1
            End Select

            Select Case MyInfo.UnitSystem
                Case 1
                    'Vcap left
                    MyStr = "VcapL"
                    TableS(i, 0) = MyStr
                    TableS(i, 1) = "(" & MyVTxtF & ")"
                    i = i + 1
                    'Vcap right
                    MyStr = "VcapR"
                    TableS(i, 0) = MyStr
                    TableS(i, 1) = "(" & MyVTxtF & ")"
                    i = i + 1
                Case Is >= 2
                    'Vcap left
                    MyStr = "VcapL"
                    TableS(i, 0) = MyStr
                    TableS(i, 1) = "(" & MyVTxtF & ")"
                    i = i + 1
                    'Vcap right
                    MyStr = "VcapR"
                    TableS(i, 0) = MyStr
                    TableS(i, 1) = "(" & MyVTxtF & ")"
                    i = i + 1
            End Select



            'Local Envelope
            If ((IncludeLocalEnvelopeB = True)) Then
                'Menv(-)
                MyStr = "Menv(-)"
                ' Envelope units are written without parentheses, unlike the rows above.
                TableS(i, 0) = MyStr
                TableS(i, 1) = MyInfo.UnitM & MyVTxt
                i = i + 1

                'Menv(+)
                MyStr = "Menv(+)"
                TableS(i, 0) = MyStr
                TableS(i, 1) = MyInfo.UnitM & MyVTxt
                i = i + 1

                'Venv(-)
                MyStr = "Venv(-)"
                TableS(i, 0) = MyStr
                TableS(i, 1) = MyVTxtF
                i = i + 1

                'Venv(+)
                MyStr = "Venv(+)"
                TableS(i, 0) = MyStr
                TableS(i, 1) = MyVTxtF
                i = i + 1

            End If

            'Global Envelope
            If ((IncludeGlobalEnvelope = True)) Then
                'Menv(-)
                MyStr = "MenvGlobal(-)"
                TableS(i, 0) = MyStr
                TableS(i, 1) = MyInfo.UnitM & MyVTxt
                i = i + 1

                'Menv(+)
                MyStr = "MenvGlobal(+)"
                TableS(i, 0) = MyStr
                TableS(i, 1) = MyInfo.UnitM & MyVTxt
                i = i + 1

                'Venv(-)
                MyStr = "VenvGlobal(-)"
                TableS(i, 0) = MyStr
                TableS(i, 1) = MyVTxtF
                i = i + 1

                'Venv(+)
                MyStr = "VenvGlobal(+)"
                TableS(i, 0) = MyStr
                TableS(i, 1) = MyVTxtF
                i = i + 1

            End If

            'seismic load
            If ((IncludeSeismicB = True)) Then
                'EQi
                MyStr = "EQi"
                ' EQj is the last possible row, so i is not advanced after it.
                TableS(i, 0) = MyStr
                TableS(i, 1) = MyInfo.UnitS
                i = i + 1

                'EQj
                MyStr = "EQj"
                TableS(i, 0) = MyStr
                TableS(i, 1) = MyInfo.UnitS
            End If


            'Exit
            NRT = i - 1

        Catch ex As Exception

        End Try

        ' Node columns start at 2. The loop runs from node 0 to MyWW.Nd inclusive, which fills
        ' every column up to the ReDim bound.
        j = 2
        For [iN] = 0 To MyWW.Nd
            Try
                ' The integer node index is stored through an implicit string conversion. A
                ' failure here or in the elevation row shows "N/A", while the result rows below
                ' use "N/C".
                TableS(1, j) = [iN]
            Catch ex As Exception
                TableS(1, j) = "N/A"
            End Try

            'EL
            Try
                ' Elevations are rounded to 2 decimals and are never divided by MyDivider.
                TableS(2, j) = System.Math.Round(MyWW.EL([iN]), 2)
            Catch ex As Exception
                TableS(2, j) = "N/A"
            End Try

            'Swait
            i = 3
            Try
                ' Total pressure is the SpLI value plus the left water pressure, which are the
                ' same two quantities shown in the Shs L and U L rows. For example, 1.234 + 0.500
                ' gives 1.734. A failure in either lookup yields "N/C".
                MyStra = System.Math.Round(MyWW.SpLI([iN]).R(MyN) + MyWW.WpresL([iN], MyN), 3)
            Catch ex As Exception
                MyStra = "N/C"
            End Try
            TableS(i, j) = MyStra
            i = i + 1
            Try
                MyStrb = System.Math.Round(MyWW.SpRI([iN]).R(MyN) + MyWW.WpresR([iN], MyN), 3)
            Catch ex As Exception
                MyStrb = "N/C"
            End Try
            TableS(i, j) = MyStrb
            i = i + 1

            'Ss
            Try
                MyStra = System.Math.Round(MyWW.SpLI([iN]).R(MyN), 3)
            Catch ex As Exception
                MyStra = "N/C"
            End Try
            TableS(i, j) = MyStra
            i = i + 1
            Try
                ' Unlike the left side, this value is written straight into the table; the MyStra
                ' assignment in the Catch does not affect the table.
                TableS(i, j) = System.Math.Round(MyWW.SpRI([iN]).R(MyN), 3)
            Catch ex As Exception
                TableS(i, j) = "N/C"
                MyStra = "N/C"
            End Try
            i = i + 1

            'Sci
            Try
                ' q comes from QpresI, rounded to 3 decimals like the other pressure rows.
                MyStra = System.Math.Round(MyWW.QpresI([iN], MyN), 3)
            Catch ex As Exception
                MyStra = "N/C"
            End Try
            TableS(i, j) = MyStra
            i = i + 1

            'SujL
            Try
                TableS(i, j) = System.Math.Round(MyWW.WpresL([iN], MyN), 3)
            Catch ex As Exception
                TableS(i, j) = "N/C"
            End Try
            i = i + 1

            'SujR
            Try
                TableS(i, j) = System.Math.Round(MyWW.WpresR([iN], MyN), 3)
            Catch ex As Exception
                TableS(i, j) = "N/C"
            End Try
            i = i + 1

            'M
            Try
                ' The moment sign is flipped for display. For example, M = 25 with S = 2 and
                ' per-length reporting gives -12.5.
                TableS(i, j) = System.Math.Round(-MyWW.M([iN], MyN) / MyDivider, 2)
            Catch ex As Exception
                TableS(i, j) = "N/C"
            End Try
            i = i + 1

            'V
            Try
                ' Shear and axial force are both divided by MyDivider, so they become per-length
                ' values when ReportPerUlB is set.
                TableS(i, j) = System.Math.Round(MyWW.VI([iN], MyN) / MyDivider, 2)
            Catch ex As Exception
                TableS(i, j) = "N/C"
            End Try
            i = i + 1

            'N
            Try
                TableS(i, j) = System.Math.Round(MyWW.P([iN], MyN) / MyDivider, 2)
            Catch ex As Exception
                TableS(i, j) = "N/C"
            End Try
            i = i + 1

            'dx
            Try
                ' The extra precision from NumDec applies here only.
                TableS(i, j) = System.Math.Round(MyWW.dx([iN], MyN), 2 + NumDec)
            Catch ex As Exception
                TableS(i, j) = "N/C"
            End Try
            i = i + 1
            'Mcap left
            MyStr = "Mcap L"
            Try
                ' Capacities are scaled by MyDivider in the same way as M and V, so the demand and
                ' capacity rows stay comparable.
                TableS(i, j) = System.Math.Round(MyWW.MultL([iN], MyN) / MyDivider, 2)
            Catch ex As Exception
                TableS(i, j) = "N/C"
            End Try
            i = i + 1

            'Mcap right
            Try
                TableS(i, j) = System.Math.Round(MyWW.MultR([iN], MyN) / MyDivider, 2)
            Catch ex As Exception
                TableS(i, j) = "N/C"
            End Try
            i = i + 1

            'Vcap left
            Try
                TableS(i, j) = System.Math.Round(MyWW.VultL([iN], MyN) / MyDivider, 2)
            Catch ex As Exception
                TableS(i, j) = "N/C"
            End Try
            i = i + 1

            'Vcap right
            Try
                TableS(i, j) = System.Math.Round(MyWW.VultR([iN], MyN) / MyDivider, 2)
            Catch ex As Exception
                TableS(i, j) = "N/C"
            End Try
            i = i + 1

            'Local Envelope
            If ((IncludeLocalEnvelopeB = True)) Then
                'Menv(-)
                Try
                    ' The negative moment envelope row shows MenvP negated, and the positive row
                    ' shows MenvN as stored, matching the sign flip on M. For example, MenvP = 40
                    ' displays as -40.
                    TableS(i, j) = System.Math.Round(-MyWW.MenvP([iN]) / MyDivider, 2)
                Catch ex As Exception
                    TableS(i, j) = "N/C"
                End Try
                i = i + 1

                'Menv(+)
                Try
                    TableS(i, j) = System.Math.Round(MyWW.MenvN([iN]) / MyDivider, 2)
                Catch ex As Exception
                    TableS(i, j) = "N/C"
                End Try
                i = i + 1

                'Venv(-)
                Try
                    ' The negative shear envelope takes the smaller of the I-end and J-end values.
                    ' For example, -3.2 and -4.1 give -4.1.
                    TableS(i, j) = System.Math.Round(System.Math.Min(MyWW.VIenvN([iN]), MyWW.VJenvN([iN])) / MyDivider, 2)
                Catch ex As Exception
                    TableS(i, j) = "N/C"
                End Try
                i = i + 1
                'Venv(+)
                Try
                    ' The positive shear envelope takes the larger of the I-end and J-end positive
                    ' values.
                    TableS(i, j) = System.Math.Round(System.Math.Max(MyWW.VIenvP([iN]), MyWW.VJenvP([iN])) / MyDivider, 2)
                Catch ex As Exception
                    TableS(i, j) = "N/C"
                End Try
                i = i + 1

            End If

            'Global Envelope
            If ((IncludeGlobalEnvelope = True)) Then
                'Menv(-)
                Try
                    ' The global envelope rows follow the same sign and min/max pattern as the
                    ' local ones, but read the global arrays.
                    TableS(i, j) = System.Math.Round(-MyWW.MenvPglobal([iN]) / MyDivider, 2)
                Catch ex As Exception
                    TableS(i, j) = "N/C"
                End Try
                i = i + 1

                'Menv(+)
                Try
                    TableS(i, j) = System.Math.Round(MyWW.MenvNglobal([iN]) / MyDivider, 2)
                Catch ex As Exception
                    TableS(i, j) = "N/C"
                End Try
                i = i + 1

                'Venv(-)
                Try
                    TableS(i, j) = System.Math.Round(System.Math.Min(MyWW.VIenvGlobalN([iN]), MyWW.VJenvGlobalN([iN])) / MyDivider, 2)
                Catch ex As Exception
                    TableS(i, j) = "N/C"
                End Try
                i = i + 1
                'Venv(+)
                Try
                    TableS(i, j) = System.Math.Round(System.Math.Max(MyWW.VIenvGlobalP([iN]), MyWW.VJenvGlobalP([iN])) / MyDivider, 2)
                Catch ex As Exception
                    TableS(i, j) = "N/C"
                End Try
                i = i + 1

            End If

            'seismic load
            If ((IncludeSeismicB = True)) Then
                'EQi
                MyStr = "EQi"
                ' Seismic values have no Try, so a failing lookup here leaves the method with the
                ' exception instead of writing "N/C".
                TableS(i, j) = System.Math.Round(MyWW.EQI([iN], MyN), 3)
                i = i + 1
                'EQj
                MyStr = "EQj"
                TableS(i, j) = System.Math.Round(MyWW.EQJ([iN], MyN), 3)
                i = i + 1
            End If

            ' Advancing j moves the next node into the next column.
            j = j + 1
        Next [iN]
        MyBrush.Dispose()
    End Sub

End Module
