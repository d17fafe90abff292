' Turns wall analysis results into report output: a text grid of envelope values for each wall
' node, and a printed stage caption followed by the drawing of that excavation stage. The table
' routine fills a column-by-row string array. Its first two rows hold headings and units, and each
' later row holds one node. Optional local and global envelope column groups sit one after the
' other. The sketch routine writes a caption on the print page, moves the caller's vertical origin
' down, and passes the page graphics and computed bounds to UpdateExcavationStages.
Partial Module ModMain

#Region "Tables"

    ''' <summary>
    ''' TableS is indexed (column, row) and is re-dimensioned here, so the caller's array is
    ''' replaced. Each value cell sits in its own Try, so a failing read yields "N/C" in that cell
    ''' only and the rest of the table is still filled.
    ''' </summary>
    Public Sub GenerateWallResultsEnvelopeTable(ByRef MyWW As Wall, ByVal MyN As Integer, ByRef TableS As String(,), ByRef MyInfo As ProjectInformation, ByVal ReportPerUlB As Boolean, ByVal IncludeLocalEnvelopeB As Boolean, ByVal IncludeGlobalEnvelope As Boolean)

        'Minimum number of columns in the table
        Dim MyCols As Integer = 13

        Dim MyRows As Integer
        Dim counter, counter2 As Integer

        Dim Ua As Double
        Dim Ub As Double

        Dim L1 As Single
        Dim F1 As Single
        Dim X1 As Single
        Dim Y1 As Single
        Dim Z1 As Single

        Dim i As Integer
        Dim j As Integer
        Dim k As Integer

        Dim Text As String

        Dim SuffixS As String

        Dim Utext As String
        Dim myv As String

        Dim TextBrush As New SolidBrush(Color.Black)

        ' When ReportPerUlB is set, moments and shears are divided by MyWW.S and their unit labels
        ' get "/" plus the length unit. For example, with S = 2.5 a value of 10 is reported as 4.
        ' Deflection columns are never divided. Otherwise Labeling is blanked, so moment units
        ' show just UnitM and shear units just UnitF.
        Dim Divider As Double = 1.0
        Dim Labeling As String = MyInfo.UnitL
        Dim LabelingF As String = MyInfo.UnitF
        If ReportPerUlB = True Then
            Divider = MyWW.S
            Labeling = "/" & Labeling
            LabelingF = LabelingF & "/" & MyInfo.UnitL
        Else
            Labeling = ""
        End If

        'Upgrade Number of columns based on the number of nodes of the wall
        MyCols = System.Math.Min(MyCols, 30)
        ' There is one row per node index 0 to Nd, placed after the heading row and the unit row.
        ' For example, Nd = 10 gives rows 0 to 12. With 13 as the upper column bound, columns 0 to
        ' 13 fit the node and elevation columns plus both six-column envelope groups.
        MyRows = CInt(Int(MyWW.Nd)) + 2
        ReDim TableS(MyCols, MyRows)

        'Write Labels
        TableS(0, 0) = "Wall"
        TableS(1, 0) = "EL"

        TableS(0, 1) = "Node"
        TableS(1, 1) = "(" & MyInfo.UnitL & ")"

        Try
            ' Value columns start at index 2 after the node and elevation columns. If only the
            ' global envelope is requested, its group starts at column 2. If neither group is
            ' requested, only columns 0 and 1 are filled.
            counter = 2
            If IncludeLocalEnvelopeB = True Then

                myv = "Menv(-)"
                TableS(counter, 0) = myv
                TableS(counter, 1) = MyInfo.UnitM & Labeling
                counter += 1

                myv = "Menv(+)"
                TableS(counter, 0) = myv
                TableS(counter, 1) = MyInfo.UnitM & Labeling
                counter += 1

                myv = "Venv(-)"
                TableS(counter, 0) = myv
                TableS(counter, 1) = LabelingF
                counter += 1

                myv = "Venv(+)"
                TableS(counter, 0) = myv
                TableS(counter, 1) = LabelingF
                counter += 1

                myv = "DXenv(-)"
                TableS(counter, 0) = myv
                TableS(counter, 1) = MyInfo.UnitL
                counter += 1

                myv = "DXenv(+)"
                TableS(counter, 0) = myv
                TableS(counter, 1) = MyInfo.UnitL
                counter += 1

            End If

            If IncludeGlobalEnvelope = True Then

                myv = "MenvGlobal(-)"
                TableS(counter, 0) = myv
                TableS(counter, 1) = MyInfo.UnitM & Labeling
                counter += 1

                myv = "MenvGlobal(+)"
                TableS(counter, 0) = myv
                TableS(counter, 1) = MyInfo.UnitM & Labeling
                counter += 1

                myv = "VenvGlobal(-)"
                TableS(counter, 0) = myv
                TableS(counter, 1) = LabelingF
                counter += 1

                myv = "VenvGlobal(+)"
                TableS(counter, 0) = myv
                TableS(counter, 1) = LabelingF
                counter += 1

                myv = "DXenvGlobal(-)"
                TableS(counter, 0) = myv
                TableS(counter, 1) = MyInfo.UnitL
                counter += 1

                myv = "DXenvGlobal(+)"
                TableS(counter, 0) = myv
                TableS(counter, 1) = MyInfo.UnitL
                counter += 1

            End If

            'set MyCols as it should be
            MyCols = counter - 1

        Catch ex As Exception
        End Try

        counter2 = 2
        ' Row counter2 runs two ahead of node index j. Inside each row, counter is reset to 2 so
        ' that the value columns line up with the headings written above.
        For j = 0 To MyWW.Nd

            Try
                TableS(0, counter2) = j
            Catch ex As Exception
                TableS(0, counter2) = "N/A"
            End Try

            Try
                ' Elevations are rounded to 2 decimals. Numeric results are stored in the string
                ' array through implicit conversion.
                TableS(1, counter2) = Math.Round(MyWW.EL(j), 2)
            Catch ex As Exception
                TableS(1, counter2) = "N/A"
            End Try

            counter = 2

            If IncludeLocalEnvelopeB = True Then

                Try
                    ' The "Menv(-)" column shows MenvP negated, and the next column shows MenvN as
                    ' it is. Both are scaled by Divider and rounded to 2 decimals.
                    TableS(counter, counter2) = Math.Round(-MyWW.MenvP(j) / Divider, 2)
                Catch ex As Exception
                    TableS(counter, counter2) = "N/C"
                End Try
                counter += 1

                Try
                    TableS(counter, counter2) = Math.Round(MyWW.MenvN(j) / Divider, 2)
                Catch ex As Exception
                    TableS(counter, counter2) = "N/C"
                End Try
                counter += 1

                Try
                    ' For each node, the negative shear is the smaller of the I-end and J-end
                    ' values, and the positive shear below is the larger. For example, I = -3 and
                    ' J = -5 give -5, and I = 4 and J = 6 give 6.
                    TableS(counter, counter2) = Math.Round(System.Math.Min(MyWW.VIenvN(j), MyWW.VJenvN(j)) / Divider, 2)
                Catch ex As Exception
                    TableS(counter, counter2) = "N/C"
                End Try
                counter += 1

                Try
                    TableS(counter, counter2) = Math.Round(System.Math.Max(MyWW.VIenvP(j), MyWW.VJenvP(j)) / Divider, 2)
                Catch ex As Exception
                    TableS(counter, counter2) = "N/C"
                End Try
                counter += 1

                Try
                    ' Deflections are not scaled and use the shared GeneralInfo.RoundDX for the
                    ' number of decimals, not the fixed 2 used for forces.
                    TableS(counter, counter2) = Math.Round(MyWW.DXenvN(j), GeneralInfo.RoundDX)
                Catch ex As Exception
                    TableS(counter, counter2) = "N/C"
                End Try
                counter += 1

                Try
                    TableS(counter, counter2) = Math.Round(MyWW.DXenvP(j), GeneralInfo.RoundDX)
                Catch ex As Exception
                    TableS(counter, counter2) = "N/C"
                End Try
                counter += 1
            End If

            If IncludeGlobalEnvelope = True Then

                Try
                    ' The global group follows the same sign, min/max and scaling rules as the
                    ' local group. Because counter keeps running, its columns come straight after
                    ' the local ones when both are included.
                    TableS(counter, counter2) = Math.Round(-MyWW.MenvPglobal(j) / Divider, 2)
                Catch ex As Exception
                    TableS(counter, counter2) = "N/C"
                End Try
                counter += 1

                Try
                    TableS(counter, counter2) = Math.Round(MyWW.MenvNglobal(j) / Divider, 2)
                Catch ex As Exception
                    TableS(counter, counter2) = "N/C"
                End Try
                counter += 1

                Try
                    TableS(counter, counter2) = Math.Round(System.Math.Min(MyWW.VIenvGlobalN(j), MyWW.VJenvGlobalN(j)) / Divider, 2)
                Catch ex As Exception
                    TableS(counter, counter2) = "N/C"
                End Try
                counter += 1

                Try
                    TableS(counter, counter2) = Math.Round(System.Math.Max(MyWW.VIenvGlobalP(j), MyWW.VJenvGlobalP(j)) / Divider, 2)
                Catch ex As Exception
                    TableS(counter, counter2) = "N/C"
                End Try
                counter += 1

                Try
                    TableS(counter, counter2) = Math.Round(MyWW.DXenvNglobal(j), GeneralInfo.RoundDX)
                Catch ex As Exception
                    TableS(counter, counter2) = "N/C"
                End Try
                counter += 1

                Try
                    TableS(counter, counter2) = Math.Round(MyWW.DXenvPglobal(j), GeneralInfo.RoundDX)
                Catch ex As Exception
                    TableS(counter, counter2) = "N/C"
                End Try
                counter += 1
            End If

            counter2 = counter2 + 1
        Next
        TextBrush.Dispose()
    End Sub


#End Region

#Region "Table Design Sections"

    Public Sub PrintStageSketch(ByRef MyF As System.Drawing.Printing.PrintPageEventArgs, ByVal MyN As Integer, ByRef MyS As Stage, ByRef MyI As ProjectInformation, ByRef MyG As GraphSetting, ByRef Xo As Integer, ByRef Zo As Integer, ByRef MyWidth As Integer, ByRef MyHeight As Integer, ByVal Show_Env As Boolean, ByVal Fill_Env As Boolean, ByRef DS As DesignSection, ByRef Show_InfoOnSideB As Boolean, ByVal Show_AssumtionsInBottomB As Boolean, ByRef MyDrawMyResults() As Boolean, ByRef DSindex As Integer)

        Dim MyFont As New Font("Arial", 10, FontStyle.Underline)
        Dim MyPen As New Pen(Color.Black)
        Dim MyRec As System.Drawing.Rectangle
        Dim EL2 As Double
        Dim ER2 As Double
        Dim X1 As Single
        Dim Y1 As Single
        Dim X2 As Single
        Dim Y2 As Single
        Dim counter As Integer
        Dim counter2 As Integer
        Dim i As Integer
        Dim MyText As String
        Dim E1S As String
        Dim E2S As String
        Dim PolyS As String
        Dim TextBrush As New SolidBrush(Color.Black)

        Dim x As Single
        Dim y As Single
        Dim myH As Single

        ' The caption is drawn 70 units right of and 30 units below the given origin. The brush,
        ' pen and font are disposed at once because nothing after the caption uses them.
        x = Xo + 70
        y = Zo + 30
        MyText = "Stage : " & MyN
        MyF.Graphics.DrawString(MyText, MyFont, TextBrush, x, y)
        TextBrush.Dispose()
        MyPen.Dispose()
        MyFont.Dispose()
        ' Zo is passed by reference, so the caller's origin also moves down 20. The bounds
        ' computed next use the shifted value.
        Zo = Zo + 20

        Dim XP2 As Integer
        Dim XP1 As Integer
        Dim YP2 As Integer
        Dim YP1 As Integer

        ' XP2 and YP2 are the far corner taken from the origin plus the width and height. XP1
        ' takes the shifted Zo and YP1 takes Xo plus 30. These are passed as YP1 then XP1.
        XP2 = Xo + MyWidth
        YP2 = Zo + MyHeight
        XP1 = Zo
        YP1 = Xo + 30

        ' All drawing of the stage itself happens in this call, using the same page graphics as
        ' the caption. The display flags and the results selection are forwarded unchanged, along
        ' with the literal True.
        UpdateExcavationStages(DS, MyF.Graphics, XP2, YP2, MyS, MyI, MyG, MyN, YP1, XP1, Show_InfoOnSideB, Show_AssumtionsInBottomB, True, MyDrawMyResults, DSindex)

    End Sub
#End Region

End Module
