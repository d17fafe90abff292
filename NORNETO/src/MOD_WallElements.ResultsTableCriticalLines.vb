' Builds report text for wall elements: a per-node results grid for one stage, lists of elements
' with shear reinforcement checks, per-stage shear reinforcement rows, and the extreme moment or
' shear used to scale a plotted line. GenerateResultsTable writes row labels and unit strings in
' columns 0 and 1, then one column per node, so both passes must advance the row counter through
' the same rows in the same order. ReturnWallElementArraysWithShearR calls ExamineIfShearRchecked
' on each element to choose which ones to list. The two Return_Critical routines fold values into
' a caller-seeded ByRef accumulator instead of returning a fresh result.
Imports System.Drawing.Drawing2D
Imports Elegant.Ui
Imports DEEP.clsCorrelationControl
Imports CBIOS


Partial Module MOD_WallElements
    Partial Public Class WallElement

        'shear reinforcement 

        '
        Public Sub GenerateResultsTable(MyWW As MOD_WallElements.WallElement, ByVal MyN As Integer,
                                   ByRef TableS(,) As String,
                                   ByRef MyInfo As MODprojectInfo.ProjectInformation,
                                   ReportPerUlB As Boolean,
                                   IncludeLocalEnvelopeB As Boolean,
                                   IncludeGlobalEnvelope As Boolean,
                                   ByRef WSEC() As Wall)
            ' Starting estimate only; it is replaced below by the label rows needed plus two
            ' header rows.
            Dim RowMax As Integer = 12
            'compute the  number of columns
            Dim ColMax As Integer
            Dim CV As Integer ' column in this table, defined as IJ for rows ij in the original document
            Dim RJ As Double ' as U in virtual working 
            Dim MyS As String
            Dim RV As Integer ' row variable
            Dim MyBrush1 As New SolidBrush(Color.Black)
            ' Divisor for every numeric cell; it stays 1 unless results are reported per unit
            ' length.
            Dim Multip As Double = 1.0# ' default here
            Dim TS1, TS2, TS3, TS4, TS5 As Single
            Dim um1, ui, uj As Integer
            Dim Tmp1, Tmp2, Tmp3 As String
            Dim IJ As Integer
            Dim RowTemp As Integer
            Dim ColTemp As Integer
            ' Unit suffixes are built once here and appended to the label cells. When
            ' per-unit-length output is on, moments read as "<moment unit>/<length>" and forces as
            ' "<force>/<length>".
            Dim UnitLabelAddon As String = MyInfo.UnitL
            Dim UnitFabelAddon As String = MyInfo.UnitF
            Dim JJ As Integer
            ' Highest node index of this element; the grid gets one data column per node from 0 to
            ' this bound.
            Dim UMax As Integer = MyWW.EL.GetUpperBound(0)
            ' Per-unit-length mode divides by the S value of the section assigned to stage MyN.
            ' For example, S = 2 and MI = -10 turn a cell into 5.
            If ReportPerUlB = True Then
                Multip = WSEC(MyWW.WallProperty(MyN)).S
                UnitLabelAddon = "/" & UnitLabelAddon
                UnitFabelAddon = UnitFabelAddon & "/" & MyInfo.UnitL
            Else
                ' Without per-unit-length mode, the length suffix for moments is dropped, while
                ' UnitFabelAddon keeps the plain force unit.
                UnitLabelAddon = ""
            End If
            'compute number of rows required- from desired output
            RV = 9
            ' Nine result rows are always present (MI, MJ, VI, VJ, Mcap L/R, Vcap L/R, N). Each
            ' envelope option adds four rows, giving 9, 13 or 17.
            If IncludeLocalEnvelopeB Then
                RV = RV + 1
                RV = RV + 1
                RV = RV + 1
                RV = RV + 1
            End If
            If IncludeGlobalEnvelope Then
                RV = RV + 1
                RV = RV + 1
                RV = RV + 1
                RV = RV + 1
            End If
            ' The two extra rows hold the "Wall/Node" and "EL/units" headers in rows 1 and 2. Row
            ' 0 is never written. With both envelopes, RV = 17 and the table runs to row 19.
            RowMax = RV + 2
            ' Caps the height at 30 rows. The computed maximum of 19 stays below this cap.
            RowMax = Math.Min(RowMax, 30)
            ' Column 0 holds labels, column 1 holds units, and nodes 0..UMax fill columns
            ' 2..UMax+2.
            ColMax = Int(UMax) + 2
            ' ReDim discards any previous contents of the caller's array, so the caller gets a
            ' freshly sized grid on each call.
            ReDim TableS(RowMax, ColMax)
            'fill the table
            TableS(1, 0) = "Wall"
            ' Row 2 lists node elevations from MyWW.EL under this header. The unit cell next to it
            ' depends on the unit system.
            TableS(2, 0) = "EL"
            TableS(1, 1) = "Node"
            '

            '
            Select Case MyInfo.UnitSystem
                ' Unit system 1 uses fixed foot and kip-foot labels. Values of 2 or more take
                ' their strings from the project information. Any other value leaves these unit
                ' cells empty.
                Case 1
                    TableS(2, 1) = "(ft)"
                Case Is >= 2
                    TableS(2, 1) = "(" + MyInfo.UnitL + ")"
            End Select

            '
            Try
                ' Label rows begin at row 3. The data loop below restarts at the same row and must
                ' write its values in the same order.
                RV = 3 ' starting row
                Select Case MyInfo.UnitSystem
                    Case 1
                        MyS = "MI"
                        TableS(RV, 0) = MyS
                        ' Each of these Select blocks writes a label only for unit system 1 or for
                        ' 2 and above. For any other value, RV does not advance and the later
                        ' labels shift upward.
                        TableS(RV, 1) = "k-ft" & UnitLabelAddon
                        RV = RV + 1
                    Case Is >= 2
                        MyS = "MI"
                        TableS(RV, 0) = MyS
                        TableS(RV, 1) = MyInfo.UnitM & UnitLabelAddon
                        RV = RV + 1
                End Select

                ' get the data for all nodes in this table
                Select Case MyInfo.UnitSystem
                    Case 1
                        MyS = "MJ"
                        TableS(RV, 0) = MyS 'row variable
                        TableS(RV, 1) = "k-ft" & UnitLabelAddon
                        RV = RV + 1
                    Case Is >= 2
                        MyS = "MJ"
                        TableS(RV, 0) = MyS 'row variable
                        TableS(RV, 1) = MyInfo.UnitM & UnitLabelAddon
                        RV = RV + 1
                End Select

                '
                Select Case MyInfo.UnitSystem
                    Case 1
                        MyS = "VI"
                        TableS(RV, 0) = MyS
                        ' Shear and capacity force units are shown in parentheses, the same as the
                        ' axial row below.
                        TableS(RV, 1) = "(" + UnitFabelAddon + ")"
                        RV = RV + 1
                    Case Is >= 2
                        MyS = "VI"
                        TableS(RV, 0) = MyS
                        TableS(RV, 1) = "(" + UnitFabelAddon + ")"
                        RV = RV + 1
                End Select

                '
                Select Case MyInfo.UnitSystem
                    Case 1
                        MyS = "VJ"
                        TableS(RV, 0) = MyS
                        TableS(RV, 1) = "(" + UnitFabelAddon + ")"
                        RV = RV + 1
                    Case Is >= 2
                        MyS = "VJ"
                        TableS(RV, 0) = MyS
                        TableS(RV, 1) = "(" + UnitFabelAddon + ")"
                        RV = RV + 1
                End Select

                '

                Select Case MyInfo.UnitSystem
                    Case 1
                        MyS = "Mcap L"
                        TableS(RV, 0) = MyS
                        TableS(RV, 1) = "k-ft" & UnitLabelAddon
                        RV = RV + 1
                        '
                        MyS = "Mcap R"
                        TableS(RV, 0) = MyS
                        TableS(RV, 1) = "k-ft" & UnitLabelAddon
                        RV = RV + 1
                    Case Is >= 2
                        MyS = "Mcap L"
                        TableS(RV, 0) = MyS 'row variable
                        TableS(RV, 1) = MyInfo.UnitM & UnitLabelAddon
                        RV = RV + 1
                        MyS = "Mcap R"
                        TableS(RV, 0) = MyS
                        TableS(RV, 1) = MyInfo.UnitM & UnitLabelAddon
                        RV = RV + 1
                End Select

                '
                Select Case MyInfo.UnitSystem
                    Case 1
                        MyS = "VcapL"
                        TableS(RV, 0) = MyS
                        TableS(RV, 1) = "(" + UnitFabelAddon + ")"
                        RV = RV + 1
                        '
                        MyS = "VcapR"
                        TableS(RV, 0) = MyS
                        TableS(RV, 1) = "(" + UnitFabelAddon + ")"
                        RV = RV + 1
                    Case Is >= 2
                        MyS = "VcapL"
                        TableS(RV, 0) = MyS
                        TableS(RV, 1) = "(" + UnitFabelAddon + ")"
                        RV = RV + 1
                        '
                        MyS = "VcapR"
                        TableS(RV, 0) = MyS
                        TableS(RV, 1) = "(" + UnitFabelAddon + ")"
                        RV = RV + 1
                End Select

                '
                TableS(RV, 0) = "N"
                ' The axial force row ends the always-present rows. With unit system 1 or higher
                ' it lands in row 11, and any envelope rows follow it.
                TableS(RV, 1) = "(" + UnitFabelAddon + ")"
                RV = RV + 1
                ' add envelopes if required
                If IncludeLocalEnvelopeB = True Then
                    ' The local envelope adds four rows in this fixed order: moment negative,
                    ' moment positive, shear negative, shear positive. The data loop fills them in
                    ' the same order.
                    MyS = "Menv(-)"
                    TableS(RV, 0) = MyS
                    TableS(RV, 1) = MyInfo.UnitM + UnitLabelAddon
                    RV = RV + 1
                    '
                    MyS = "Menv(+)"
                    TableS(RV, 0) = MyS
                    TableS(RV, 1) = MyInfo.UnitM + UnitLabelAddon
                    RV = RV + 1
                    '
                    MyS = "Venv(-)"
                    TableS(RV, 0) = MyS
                    ' The envelope shear rows show the force unit without the parentheses used by
                    ' the VI/VJ rows.
                    TableS(RV, 1) = UnitFabelAddon
                    RV = RV + 1
                    '
                    MyS = "Venv(+)"
                    TableS(RV, 0) = MyS
                    TableS(RV, 1) = UnitFabelAddon
                    RV = RV + 1
                End If
                '
                If IncludeGlobalEnvelope = True Then
                    '

                    MyS = "MenvGlobal(-)"
                    TableS(RV, 0) = MyS
                    TableS(RV, 1) = MyInfo.UnitM + UnitLabelAddon

                    RV = RV + 1
                    '
                    MyS = "MenvGlobal(+)"
                    TableS(RV, 0) = MyS
                    TableS(RV, 1) = MyInfo.UnitM + UnitLabelAddon

                    RV = RV + 1
                    '
                    MyS = "VenvGlobal(-)"
                    TableS(RV, 0) = MyS
                    TableS(RV, 1) = UnitFabelAddon

                    RV = RV + 1
                    '
                    MyS = "VenvGlobal(+)"
                    TableS(RV, 0) = MyS
                    TableS(RV, 1) = UnitFabelAddon
                    RV = RV + 1

                End If
                ' Records the last row actually labelled. If an exception stops the labelling
                ' above, the catch below ignores it and the table keeps its allocated size.
                RowMax = RV - 1

            Catch ex As Exception

            End Try

            'prepare table
            CV = 2
            ' One pass per node. CV moves one column to the right each time and RV restarts at row
            ' 3 for every column.
            For JJ = 0 To UMax ' each EL for each W
                Try
                    ' Header row 1 shows the zero-based node index, not a stored node number.
                    TableS(1, CV) = CStr(JJ) ' node number
                    '
                Catch ex As Exception
                    TableS(1, CV) = "N/A"
                End Try
                '
                Try
                    ' Elevation is rounded to two decimals and is not divided by Multip.
                    TableS(2, CV) = CStr(Math.Round(MyWW.EL(JJ), 2))
                Catch ex As Exception
                    TableS(2, CV) = "N/A"
                End Try

                '
                RV = 3
                Try
                    ' Each cell has its own Try, so one bad index (for example, MyN beyond the
                    ' stored stages) turns only that cell into "N/C" and the rest of the column
                    ' still fills. The end moments MI and MJ are shown with their sign reversed.
                    TableS(RV, CV) = CStr(Math.Round(-MyWW.MI(JJ, MyN) / Multip, 2))
                Catch ex As Exception
                    TableS(RV, CV) = "N/C"
                End Try
                RV = RV + 1
                Try
                    ' Same sign reversal as MI. For example, MJ = 12.345 with Multip 1 shows as
                    ' -12.35.
                    TableS(RV, CV) = CStr(Math.Round(-MyWW.MJ(JJ, MyN) / Multip, 2))
                Catch ex As Exception
                    TableS(RV, CV) = "N/C"
                End Try
                RV = RV + 1
                '
                Try
                    ' End shears are shown with their stored sign, divided and rounded the same
                    ' way as the moments.
                    TableS(RV, CV) = CStr(Math.Round(MyWW.VI(JJ, MyN) / Multip, 2))
                Catch ex As Exception
                    TableS(RV, CV) = "N/C"
                End Try
                RV = RV + 1
                '
                Try
                    TableS(RV, CV) = CStr(Math.Round(MyWW.VJ(JJ, MyN) / Multip, 2))
                Catch ex As Exception
                    TableS(RV, CV) = "N/C"
                End Try
                RV = RV + 1
                'mcap
                MyS = "Mcap L"

                Try
                    ' The left and right moment capacities for node JJ at stage MyN fill the "Mcap
                    ' L" and "Mcap R" rows.
                    TableS(RV, CV) = CStr(Math.Round(MyWW.MultL(JJ, MyN) / Multip, 2))
                Catch ex As Exception
                    TableS(RV, CV) = "N/C"
                End Try
                RV = RV + 1
                '
                Try
                    TableS(RV, CV) = CStr(Math.Round(MyWW.MultR(JJ, MyN) / Multip, 2))
                Catch ex As Exception
                    TableS(RV, CV) = "N/C"
                End Try
                RV = RV + 1
                '
                Try
                    TableS(RV, CV) = CStr(Math.Round(MyWW.VultL(JJ, MyN) / Multip, 2))
                Catch ex As Exception
                    TableS(RV, CV) = "N/C"
                End Try
                RV = RV + 1
                '
                Try
                    TableS(RV, CV) = CStr(Math.Round(MyWW.VultR(JJ, MyN) / Multip, 2))
                Catch ex As Exception
                    TableS(RV, CV) = "N/C"
                End Try
                RV = RV + 1
                'Axial load
                Try
                    ' The axial force uses the same per-length divisor as the moments and shears.
                    TableS(RV, CV) = CStr(Math.Round(MyWW.P(JJ, MyN) / Multip, 2))
                Catch ex As Exception
                    TableS(RV, CV) = "N/C"
                End Try
                RV = RV + 1
                'add an envelope if required
                If IncludeLocalEnvelopeB = True Then
                    Try
                        ' The positive moment envelope goes into the "Menv(-)" row with its sign
                        ' reversed, which matches the reversal applied to MI and MJ.
                        TableS(RV, CV) = CStr(Math.Round(-MyWW.MenvP(JJ) / Multip, 2))
                    Catch ex As Exception
                        TableS(RV, CV) = "N/C"
                    End Try
                    RV = RV + 1
                    '
                    Try
                        ' The negative moment envelope fills "Menv(+)" without a sign change.
                        TableS(RV, CV) = CStr(Math.Round(MyWW.MenvN(JJ) / Multip, 2))
                    Catch ex As Exception
                        TableS(RV, CV) = "N/C"
                    End Try
                    RV = RV + 1
                    '
                    Try
                        ' The negative shear envelope row takes the smaller of the I-end and J-end
                        ' values. For example, -3 and -5 give -5.
                        TableS(RV, CV) = CStr(Math.Round(Math.Min(MyWW.VIenvN(JJ), MyWW.VJenvN(JJ)) / Multip, 2))
                    Catch ex As Exception
                        TableS(RV, CV) = "N/C"
                    End Try
                    RV = RV + 1
                    '
                    Try
                        ' The positive shear envelope row takes the larger of the two end values.
                        TableS(RV, CV) = CStr(Math.Round(Math.Max(MyWW.VIenvP(JJ), MyWW.VJenvP(JJ)) / Multip, 2))
                    Catch ex As Exception
                        TableS(RV, CV) = "N/C"
                    End Try
                    RV = RV + 1
                End If
                '
                If IncludeGlobalEnvelope = True Then
                    Try
                        ' The global envelopes use the same order, sign handling and end-picking
                        ' as the local envelope rows above.
                        TableS(RV, CV) = CStr(Math.Round(-MyWW.MenvPglobal(JJ) / Multip, 2))
                    Catch ex As Exception
                        TableS(RV, CV) = "N/C"
                    End Try
                    RV = RV + 1
                    '
                    Try
                        TableS(RV, CV) = CStr(Math.Round(MyWW.MenvNglobal(JJ) / Multip, 2))
                    Catch ex As Exception
                        TableS(RV, CV) = "N/C"
                    End Try
                    RV = RV + 1
                    '
                    Try
                        ' The smaller of the two end values from the global negative shear
                        ' envelope is used.
                        TableS(RV, CV) = CStr(Math.Round(Math.Min(MyWW.VIenvGlobalN(JJ), MyWW.VJenvGlobalN(JJ)) / Multip, 2))
                    Catch ex As Exception
                        TableS(RV, CV) = "N/C"
                    End Try
                    RV = RV + 1
                    '
                    Try
                        TableS(RV, CV) = CStr(Math.Round(Math.Max(MyWW.VIenvGlobalP(JJ), MyWW.VJenvGlobalP(JJ)) / Multip, 2))
                    Catch ex As Exception
                        TableS(RV, CV) = "N/C"
                    End Try
                    RV = RV + 1
                End If
                ' Moves to the next node column. After the loop, CV equals UMax + 3.
                CV = CV + 1
            Next JJ
            '
            MyBrush1.Dispose()
        End Sub
        'Care must be used when using this function - where the wall index may be changed
        Public Sub ReturnWallElementArraysWithShearR(ByRef WEL() As MOD_WallElements.WallElement, ByRef Windex As Integer, ByRef iWEL() As Integer)
            Dim iW As Integer
            Dim WInd, iWc As Integer
            ' Scans every element in WEL and keeps those that belong to wall Windex.
            WInd = WEL.GetUpperBound(0)
            ' The counter starts at -1, so the first match is stored at index 0. If nothing
            ' matches, iWEL is never resized and keeps whatever the caller passed in.
            iWc = -1 'default
            For iW = 0 To WInd
                ' look at this wall
                If WEL(iW).WallIndex = Windex Then
                    ' now look at every stage in this wall
                    If WEL(iW).ExamineIfShearRchecked() = True Then
                        ' The array grows by one per match and keeps earlier entries. For example,
                        ' matches at elements 1 and 3 give iWEL = {1, 3}.
                        iWc = iWc + 1
                        ' ReDim Preserve reallocates on every match, which is linear in the number
                        ' of matches.
                        ReDim Preserve iWEL(iWc)
                        iWEL(iWc) = iW ' the index of this wall element
                    End If
                End If
            Next iW
        End Sub
        '
        Public Function ExamineIfShearRchecked() As Boolean
            'do any of the wall element stages need shear reinforcement, so examine that
            Dim iA As Integer
            ' Returns False when no stage is both active and flagged, including when every stage
            ' is inactive.
            ExamineIfShearRchecked = False
            ' Stages are counted by the bounds of IsActive. Shear_ReinforcementIsChecked must have
            ' at least as many entries.
            For iA = 0 To IsActive.GetUpperBound(0)
                ' A stage counts only when it is both active and flagged. The loop stops at the
                ' first such stage.
                If Shear_ReinforcementIsChecked(iA) = True And IsActive(iA) = True Then
                    ExamineIfShearRchecked = True
                    Exit For
                End If
            Next
        End Function

        '
        Public Sub PassShearReinforcementToTable(ByRef S(,) As String, ByRef MyW As MOD_WallElements.WallElement, ByRef iX As Integer, WSEC() As Wall, iW As Integer)
            ' Rounded numbers are assigned to these string variables, which relies on implicit
            ' conversion from Double to String.
            Dim tmp1, tmp2, tmp3, tmp4 As String
            Dim iC As Integer
            Dim iBS, Iag, Iac As Integer
            Dim MyArea As Double
            Dim IsSpaceOK, IsShearOK, IsSizeOK As Boolean
            '

            IsSpaceOK = True
            ' These flags start True. Once a stage fails a check, the flag stays False for every
            ' later stage, which forces full detail output for the rest of the element.
            IsShearOK = True
            IsSizeOK = True

            '
            MyArea = -1.0#
            ' MyArea holds a running maximum across stages, starting below any real area. Iag and
            ' Iac count passes of the spacing and size checks, starting at -1 so the first pass
            ' brings them to 0.
            Iag = -1
            Iac = -1

            '
            For iBS = 0 To MyW.IsActive.GetUpperBound(0)
                ' for each stage
                If iBS > 0 Then iX = iX + 1
                ' Each stage gets its own row, and all eleven columns (0 to 10) are preset to
                ' "N/A". Skipped stages and suppressed columns therefore still show a full row. iX
                ' is ByRef, so the caller ends up holding the last row used.
                For iC = 0 To 10
                    S(iX, iC) = "N/A"
                Next iC

                ' Inactive stages keep their row of "N/A" cells and are not examined.
                If MyW.IsActive(iBS) = False Then
                    Continue For
                End If
                '
                If MyW.Shear_ReinforcementIsChecked(iBS) = False Then
                    ' Stages without the shear reinforcement flag are left as "N/A" the same way.
                    Continue For
                End If


                '
                iC = 0
                '
                S(iX, 0) = "Element " + CStr(iW) + ", concrete, stage " + CStr(iBS)
                ' Column 1 marks the stage as examined. Columns 2 to 5 are kept for the spacing
                ' detail.
                iC = iC + 1
                '
                tmp1 = "Examined."
                S(iX, iC) = tmp1
                '
                'spacing OK
                If MyW.Shear_MeetsSpacing(iBS) = True Then
                    tmp1 = "OK: Code requirements satisfied"
                    ' Iag counts the stages that meet the spacing requirement.
                    Iag = Iag + 1
                Else
                    tmp1 = "Warning: Code req. not satisfied"
                    IsSpaceOK = False
                End If
                'output three values  - only if isspaceok is false
                If Iag <= 0 Or IsSpaceOK = False Then
                    ' Spacing detail is written while Iag is at most 0 (no passing stage yet, or
                    ' only this first one) or after any failure. Columns 2 to 5 hold the status,
                    ' the section Sv, then the max and min spacing, each rounded to 3 places. For
                    ' example, two passing stages in a row: the first writes the detail and the
                    ' second leaves N/A.
                    tmp4 = Math.Round(WSEC(MyW.WallProperty(iBS)).Diaphragm(0).Sv, 3)
                    tmp2 = Math.Round(MyW.Shear_MaxSpaceV(iBS), 3)
                    tmp3 = Math.Round(MyW.Shear_MinSpaceV(iBS), 3)
                    iC = iC + 1
                    S(iX, iC) = tmp1
                    iC = iC + 1
                    S(iX, iC) = tmp4
                    iC = iC + 1
                    S(iX, iC) = tmp2
                    iC = iC + 1
                    S(iX, iC) = tmp3
                Else
                    ' Skips the four spacing columns so the area columns always start at column 6.
                    iC = iC + 4
                End If
                ' The layout from here on is fixed: column 6 is the minimum area, 7 is the
                ' provided area, 8 is the minimum-area status, and 9 and 10 are the size status
                ' and size values.
                iC = iC + 1

                '
                If MyW.Shear_MinShearAreaCode(iBS) >= 0.0# Then
                    ' Negative code areas are ignored. The maximum carries over to later stages,
                    ' so a stage with a negative code area still shows the largest earlier value.
                    ' For example, 0.2 at stage 0 and -1 at stage 1 gives 0.2 in both rows.
                    MyArea = Math.Max(MyArea, MyW.Shear_MinShearAreaCode(iBS))
                Else
                End If
                '
                ' if greater than zero then area is specified OR the minarea is assigned zero by default assignment
                If MyArea >= 0.0# Then
                    ' Shown to 5 decimals. "N/A" text appears only while no stage so far has had a
                    ' nonnegative code area.
                    tmp1 = Math.Round(MyArea, 5)
                Else
                    tmp1 = "Min Shear Reinforcement N/A"
                End If


                S(iX, iC) = tmp1
                '
                iC = iC + 1
                ' A negative provided area shows as "N/A" instead of a number.
                If MyW.Shear_ShearAreaProvided(iBS) >= 0.0# Then
                    tmp1 = Math.Round(MyW.Shear_ShearAreaProvided(iBS), 5)
                Else
                    tmp1 = "N/A"
                End If
                S(iX, iC) = tmp1
                '
                iC = iC + 1
                '
                If MyW.Shear_MinShearAreaCode(iBS) >= 0.0# Then
                    ' The pass or fail message is given only when this stage itself has a
                    ' nonnegative code area, even if MyArea carries a value from an earlier stage.
                    If MyW.Shear_MeetsMinArea(iBS) = True Then
                        tmp1 = "OK: Min code shear reinf. met"
                    Else
                        tmp1 = "Warning: Min code shear reinforcement not met"
                    End If
                Else
                    tmp1 = "Min Shear Reinforcement N/A"
                End If
                S(iX, iC) = tmp1

                'SIZE
                If MyW.Shear_MinSize(iBS) >= 0.0# Then
                    ' as meeting min size reinforcing this will be true
                    If MyW.Shear_MeetsMinSize(iBS) = True Then
                        tmp2 = "OK: Meets min size req."
                        If Iac <= 0 Then
                            ' Column 10 reads "bar diameter/ minimum size", taken from the first
                            ' diaphragm of the stage's section and both rounded to 5 places. For a
                            ' passing stage it is built only while Iac is still -1 or 0.
                            tmp3 = Math.Round(WSEC(MyW.WallProperty(iBS)).Diaphragm(0).Rv.D, 5) & "/ " & Math.Round(MyW.Shear_MinSize(iBS), 5)
                        End If
                    Else
                        tmp2 = "Warning: Does not meet min size req."
                        IsSizeOK = False
                        tmp3 = Math.Round(WSEC(MyW.WallProperty(iBS)).Diaphragm(0).Rv.D, 5) & "/ " & Math.Round(MyW.Shear_MinSize(iBS), 5)
                    End If
                    ' Iac counts the stages where the size check applies, whether they pass or
                    ' fail. Stages with a negative minimum size do not count.
                    Iac = Iac + 1
                Else
                    tmp2 = "Check not required or N/A"
                    tmp3 = "Check not required or N/A"
                End If

                '
                If Iac <= 0 Or IsSizeOK = False Then
                    ' Size columns 9 and 10 are written for the first applicable stage and after
                    ' any size failure. Otherwise they keep "N/A".
                    iC = iC + 1
                    S(iX, iC) = tmp2
                    iC = iC + 1
                    S(iX, iC) = tmp3
                End If



            Next iBS
            '
        End Sub

        '
        Public Sub Return_CriticalMomentLine(ByRef MyVAL As Double, ByRef W() As MOD_WallElements.WallElement, ByRef MyN As Integer, ByRef OptionAllStagesB As Boolean, ByRef Windex As Integer, ByRef ValueType As Integer,
                                             ByRef OptionShow_Envelopes As Boolean,
                                             ByRef Option_ShowGlobalEnvelopes As Boolean, ByRef Option_ShowCapacity As Boolean,
                                             ByRef OptionActualValues As Boolean)
            ' option all stages -T/F, a particular node or a particular stage
            Dim ni, ij As Integer ' wall and stage-index
            ' The stage range is a single stage MyN unless all stages are requested.
            Dim nIBeg, nIEnd As Integer
            Dim Multip As Double
            ' MyVAL is read and updated, never reset, so the caller's starting value acts as a
            ' seed. Calling this again for more walls widens the same result.
            nIBeg = MyN
            nIEnd = MyN
            ' In all-stages mode the range is taken from the stage count of W(0), and that range
            ' is used for every element in the wall.
            If OptionAllStagesB = True Then
                'min - out of all the stages
                nIBeg = 0
                ' Each element with WallIndex = Windex is scanned over the chosen stages. Inactive
                ' stages are skipped.
                nIEnd = W(0).IsActive.GetUpperBound(0)
            End If
            'valuetype :  0=from min to max line ,-1 = smallest line, 1 = largest line
            Select Case ValueType

                ' ValueType -1 keeps the most negative value. 0 keeps the largest absolute value,
                ' 1 keeps the largest signed value, and any other value leaves MyVAL unchanged.
                Case -1 ' SMALLEST in the LINE
                    For ni = 0 To W.GetUpperBound(0)
                        If W(ni).WallIndex = Windex Then
                            For ij = nIBeg To nIEnd
                                If W(ni).IsActive(ij) = True Then
                                    ' Values are divided by the S value of each stage's section,
                                    ' the same per-unit scaling used in the results table, unless
                                    ' actual values are requested.
                                    Multip = WallSections(W(ni).WallProperty(ij)).S
                                    If OptionActualValues = True Then Multip = 1.0#
                                    ' The envelope terms are not indexed by stage, so the same
                                    ' envelope value is compared once per active stage, divided by
                                    ' that stage's S.
                                    MyVAL = Math.Min(W(ni).MminST(ij) / Multip, MyVAL)
                                    If OptionShow_Envelopes = True Then
                                        MyVAL = Math.Min(MyVAL, W(ni).MmaxN / Multip)
                                    End If
                                    If Option_ShowGlobalEnvelopes = True Then
                                        MyVAL = Math.Min(MyVAL, W(ni).MmaxNglobal / Multip)
                                    End If
                                    If Option_ShowCapacity = True Then
                                        ' Capacity enters with its sign reversed so it can pull
                                        ' the minimum down. Only entry 0 of the right capacity is
                                        ' used for each stage.
                                        MyVAL = Math.Min(MyVAL, -W(ni).MultR(0, ij) / Multip) 'Return the smallest - thus the negative of the larger capacity along the whole stage
                                    End If
                                End If
                            Next
                        End If
                    Next
                ' Both stage extremes and both envelope sides are compared as magnitudes. For
                ' example, MminST = -40 and MmaxST = 25 with S = 2 give max(20, 12.5, MyVAL).
                Case 0 '  from MIN to MAX
                    For ni = 0 To W.GetUpperBound(0)
                        If W(ni).WallIndex = Windex Then
                            For ij = nIBeg To nIEnd
                                If W(ni).IsActive(ij) = True Then
                                    Multip = WallSections(W(ni).WallProperty(ij)).S
                                    If OptionActualValues = True Then Multip = 1.0#
                                    ' Math.Abs makes a negative minimum count by its size, so the
                                    ' result is the half-range a symmetric plot axis would need.
                                    MyVAL = Math.Max(Math.Abs(W(ni).MminST(ij)) / Multip, MyVAL)
                                    MyVAL = Math.Max(Math.Abs(W(ni).MmaxST(ij)) / Multip, MyVAL)
                                    If OptionShow_Envelopes = True Then
                                        ' The positive envelope is compared as stored, and the
                                        ' negative envelope is compared by its magnitude.
                                        MyVAL = Math.Max(MyVAL, W(ni).MmaxP / Multip)
                                        MyVAL = Math.Max(MyVAL, Math.Abs(W(ni).MmaxN) / Multip)
                                    End If
                                    If Option_ShowGlobalEnvelopes = True Then
                                        MyVAL = Math.Max(MyVAL, W(ni).MmaxPglobal / Multip)
                                        MyVAL = Math.Max(MyVAL, Math.Abs(W(ni).MmaxNglobal) / Multip)

                                    End If
                                    If Option_ShowCapacity = True Then
                                        ' Capacities are compared as stored, without Abs, using
                                        ' entry 0 of both the right and left arrays.
                                        MyVAL = Math.Max(MyVAL, W(ni).MultR(0, ij) / Multip)
                                        MyVAL = Math.Max(MyVAL, W(ni).MultL(0, ij) / Multip)
                                    End If
                                End If
                            Next
                        End If
                    Next

                ' Only positive-side quantities take part: the stage maximum, the positive
                ' envelopes and the left capacity.
                Case 1 ' LARGEST  IN THE LINE
                    For ni = 0 To W.GetUpperBound(0)
                        If W(ni).WallIndex = Windex Then
                            For ij = nIBeg To nIEnd
                                If W(ni).IsActive(ij) = True Then
                                    Multip = WallSections(W(ni).WallProperty(ij)).S
                                    If OptionActualValues = True Then Multip = 1.0#
                                    ' A stage maximum that is negative can still raise MyVAL if
                                    ' the seed was lower.
                                    MyVAL = Math.Max(W(ni).MmaxST(ij) / Multip, MyVAL)
                                    If OptionShow_Envelopes = True Then
                                        MyVAL = Math.Max(MyVAL, W(ni).MmaxP / Multip)
                                    End If
                                    If Option_ShowGlobalEnvelopes = True Then
                                        MyVAL = Math.Max(MyVAL, W(ni).MmaxPglobal / Multip)
                                    End If
                                    If Option_ShowCapacity = True Then
                                        ' Only the left capacity at entry 0 is used here. The
                                        ' negative-side case uses the right capacity.
                                        MyVAL = Math.Max(MyVAL, W(ni).MultL(0, ij) / Multip)
                                    End If
                                End If
                            Next
                        End If
                    Next
            End Select
            '
        End Sub
        ''' <summary>
        ''' Mirrors Return_CriticalMomentLine with shear quantities: the same stage range, divisor
        ''' and ValueType meanings, and the same seeded ByRef accumulator.
        ''' </summary>
        Public Sub Return_CriticalShearLine(ByRef MyVAL As Double, ByRef W() As MOD_WallElements.WallElement, ByRef MyN As Integer, ByRef OptionAllStagesB As Boolean, ByRef Windex As Integer, ByRef ValueType As Integer,
                                             ByRef OptionShow_Envelopes As Boolean,
                                             ByRef Option_ShowGlobalEnvelopes As Boolean, ByRef Option_ShowCapacity As Boolean,
                                             ByRef OptionActualValues As Boolean)
            ' option all stages -T/F, a particular node or a particular stage
            Dim ni, ij As Integer ' wall and stage-index
            Dim nIBeg, nIEnd As Integer
            Dim Multip As Double
            ' A single stage MyN is the default. The all-stages option below replaces it with the
            ' full range taken from W(0).
            nIBeg = MyN
            nIEnd = MyN
            If OptionAllStagesB = True Then
                'min - out of all the stages
                nIBeg = 0
                ' Same as the moment routine: every element in the wall is scanned over W(0)'s
                ' stage range.
                nIEnd = W(0).IsActive.GetUpperBound(0)
            End If
            'valuetype :  0=from min to max line ,-1 = smallest line, 1 = largest line
            Select Case ValueType

                Case -1 ' SMALLEST in the LINE
                    For ni = 0 To W.GetUpperBound(0)
                        If W(ni).WallIndex = Windex Then
                            For ij = nIBeg To nIEnd
                                If W(ni).IsActive(ij) = True Then
                                    ' Section S is read from ModMain.WallSections and replaced by
                                    ' 1 when actual values are requested.
                                    Multip = ModMain.WallSections(W(ni).WallProperty(ij)).S
                                    If OptionActualValues = True Then Multip = 1.0#
                                    MyVAL = Math.Min(W(ni).VminST(ij) / Multip, MyVAL)
                                    If OptionShow_Envelopes = True Then
                                        MyVAL = Math.Min(MyVAL, W(ni).VmaxN / Multip)
                                    End If
                                    If Option_ShowGlobalEnvelopes = True Then
                                        ' On the negative side, the global envelope term is
                                        ' VminGlobal, compared with its stored sign.
                                        MyVAL = Math.Min(MyVAL, W(ni).VminGlobal / Multip)
                                    End If
                                    ' Whether capacity is included is decided by
                                    ' ModMain.Show_CapacityV in all three cases, so the
                                    ' Option_ShowCapacity argument has no effect in this routine.
                                    ' Capacity enters negated from entry 0 of VultL.
                                    If ModMain.Show_CapacityV = True Then
                                        MyVAL = Math.Min(MyVAL, -W(ni).VultL(0, ij) / Multip)
                                    End If
                                End If
                            Next
                        End If
                    Next
                ' As with moments, the result is the largest magnitude among the stage extremes,
                ' envelopes and capacities.
                Case 0 '  from MIN to MAX
                    For ni = 0 To W.GetUpperBound(0)
                        If W(ni).WallIndex = Windex Then
                            For ij = nIBeg To nIEnd
                                If W(ni).IsActive(ij) = True Then
                                    Multip = ModMain.WallSections(W(ni).WallProperty(ij)).S
                                    If OptionActualValues = True Then Multip = 1.0#

                                    MyVAL = Math.Max(Math.Abs(W(ni).VminST(ij)) / Multip, MyVAL)
                                    MyVAL = Math.Max(Math.Abs(W(ni).VmaxST(ij)) / Multip, MyVAL)
                                    ' In this case and the next, the envelope switches are the
                                    ' ModMain globals, not the ByRef option arguments. Only the
                                    ' negative-side case reads the arguments.
                                    If ModMain.Show_Envelopes = True Then
                                        MyVAL = Math.Max(MyVAL, W(ni).VmaxP / Multip)
                                        MyVAL = Math.Max(MyVAL, Math.Abs(W(ni).VmaxN) / Multip)
                                    End If

                                    '
                                    If ModMain.Show_GlobalEnvelopes = True Then
                                        MyVAL = Math.Max(MyVAL, W(ni).VmaxGlobal / Multip)
                                        MyVAL = Math.Max(MyVAL, Math.Abs(W(ni).VminGlobal) / Multip)

                                    End If
                                    If ModMain.Show_CapacityV = True Then
                                        ' Both the left and right shear capacities at entry 0 are
                                        ' compared as stored.
                                        MyVAL = Math.Max(MyVAL, W(ni).VultL(0, ij) / Multip)
                                        MyVAL = Math.Max(MyVAL, W(ni).VultR(0, ij) / Multip)
                                    End If

                                End If
                            Next
                        End If
                    Next

                ' The largest signed shear among the stage maximum, positive envelopes and right
                ' capacity.
                Case 1 ' LARGEST  IN THE LINE
                    For ni = 0 To W.GetUpperBound(0)
                        If W(ni).WallIndex = Windex Then
                            For ij = nIBeg To nIEnd
                                If W(ni).IsActive(ij) = True Then
                                    Multip = ModMain.WallSections(W(ni).WallProperty(ij)).S
                                    If OptionActualValues = True Then Multip = 1.0#
                                    ' VmaxST for the stage is compared signed against the seeded
                                    ' MyVAL after division by S.
                                    MyVAL = Math.Max(W(ni).VmaxST(ij) / Multip, MyVAL)
                                    If ModMain.Show_Envelopes = True Then
                                        MyVAL = Math.Max(MyVAL, W(ni).VmaxP / Multip)
                                    End If
                                    If ModMain.Show_GlobalEnvelopes = True Then
                                        MyVAL = Math.Max(MyVAL, W(ni).VmaxGlobal / Multip)
                                    End If
                                    ' Only the right capacity at entry 0 joins the positive-side
                                    ' comparison.
                                    If ModMain.Show_CapacityV = True Then
                                        MyVAL = Math.Max(MyVAL, W(ni).VultR(0, ij) / Multip)
                                    End If

                                End If
                            Next
                        End If
                    Next
            End Select
            '
        End Sub
    End Class
End Module
