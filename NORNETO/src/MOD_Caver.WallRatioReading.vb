' Reads the fixed-column text reports named tempDIR & jobname with a .COU or .RAT extension and
' copies the values for a wall into the caller's two-dimensional arrays. The arrays are filled
' first along their first dimension and then their second. Each method loads the whole report into
' a line array through file number 25, then walks it in fixed-size line groups and parses fixed
' character positions with CDbl. A value that fails to parse falls back to 100 for ratios and 0
' for capacities, moments and forces. Every error is swallowed: if the file cannot be read, the
' outputs keep whatever the caller passed in. Each method also closes file 25 again at its end, so
' a read that fails partway does not leave the number open for the next call.
Partial Module MOD_Caver

    Partial Public Class CaverConcrete

        '****************************************
        '***  95   READ DETAILED  DATA WALL FOR ALL STAGES
        '****************************************

        Public Sub ReadDetailedCOUTable_WallAllStages(ByRef tempDIR As String, ByRef jobname As String, ByRef MRL(,) As Double, ByRef MRR(,) As Double, ByRef PR(,) As Double)
            'TEMPDIR and JOBNAME for INPUT***
            'MRL, MRR, PR for OUTPUT
            Dim ConcreteCoutText As String
            ' Stays Nothing when the file has no lines, so TextLines.GetUpperBound below throws
            ' and the outer Catch leaves MRL, MRR and PR untouched.
            Dim TextLines() As String
            Dim i As Integer, n As Integer
            Dim j As Integer, k As Integer
            Dim strTemp As String, STR1 As String, STR2 As String, cStation As String
            Dim MLtemp As Double, MRtemp As Double, Ptemp As Double, PtempR As Double
            Dim st As String

            Try
                ' The path is a plain concatenation, so tempDIR must already end with a directory
                ' separator.
                FileOpen(25, tempDIR & jobname & ".COU", OpenMode.Input)
                Dim STR As String, FOUND_IT As Boolean = False
                n = -1
                Do While Not EOF(25)
                    STR = LineInput(25)
                    ConcreteCoutText = ConcreteCoutText & STR & vbCrLf
                    n = n + 1
                    ' The array grows by one element for each line read, so n ends as the last
                    ' index, or -1 when nothing was read.
                    ReDim Preserve TextLines(n)
                    TextLines(n) = STR
                Loop
                FileClose(25)
                ' find start of it from end
                ' Remember it is i+1 and i+2
                For i = TextLines.GetUpperBound(0) To 0 Step -1
                    Try
                        ' Substring throws on an empty line; the inner Catch skips that line and
                        ' the backward search goes on.
                        cStation = TextLines(i).Substring(0, 1)
                        ' Chr(12) is a form feed. Scanning from the end finds the last form feed,
                        ' so only the section after the final page break is read.
                        If cStation = Chr(12) Then
                            ' The data starts three lines below the form feed, and Exit For keeps
                            ' that value in i. For example, a form feed at index 10 makes the
                            ' first data line index 13.
                            i = i + 3
                            Exit For
                        End If
                    Catch ex As Exception
                    End Try
                Next i
                ' When no line starts with a form feed, the For loop runs out with i at -1, and
                ' nothing is written to the outputs.
                If i < 0 Then Exit Try
                '   GET DATA FOR LEFT AND RIGHT JUSTPUT TO SUMMARY DOC!
                Dim MYI As Integer = 0
                Dim JSTAT As Integer = 0
                For j = i To n Step 2
                    Try
                        '   LEFT
                        STR1 = TextLines(j).Substring(51, 8)
                        STR2 = TextLines(j).Substring(60, 8)
                        Ptemp = CDbl(STR1)
                        MLtemp = CDbl(STR2)
                        '   RIGHT
                        STR1 = TextLines(j + 1).Substring(51, 8)
                        STR2 = TextLines(j + 1).Substring(60, 8)
                        PtempR = CDbl(STR1)
                        MRtemp = CDbl(STR2)
                        ' The sign of the left moment decides the order. A positive value keeps
                        ' left in MRL and right in MRR; zero or negative swaps them. For example,
                        ' ML = -12 and MR = 30 gives MRL = 30 and MRR = 12. Both are stored as
                        ' magnitudes.
                        If MLtemp > 0 Then
                            MRL(MYI, JSTAT) = Math.Abs(MLtemp)
                            MRR(MYI, JSTAT) = Math.Abs(MRtemp)
                            ' Both branches store the negated left axial value.
                            PR(MYI, JSTAT) = -Ptemp
                        Else
                            MRL(MYI, JSTAT) = Math.Abs(MRtemp)
                            MRR(MYI, JSTAT) = Math.Abs(MLtemp)
                            PR(MYI, JSTAT) = -Ptemp
                        End If

                    Catch ex As Exception
                        ' A short line, a non-numeric field or a j+1 past n zeroes this slot. If
                        ' MYI or JSTAT is already outside the arrays, these assignments throw as
                        ' well, and the outer Catch ends the whole read.
                        MRL(MYI, JSTAT) = 0
                        MRR(MYI, JSTAT) = 0
                        PR(MYI, JSTAT) = 0
                    End Try
                    ' Slots fill the first dimension before moving to the next second-dimension
                    ' index. With an upper bound of 2, entries go to (0,0), (1,0), (2,0), (0,1)
                    ' and so on. The second dimension has no bound check of its own.
                    If MYI = MRL.GetUpperBound(0) Then
                        JSTAT = JSTAT + 1
                        MYI = 0
                    Else
                        MYI = MYI + 1
                    End If
                Next
            Catch ex As Exception
            End Try
            '
            '       READ CONCRETE COUT FILE
            '
            Try
                ' Closes file 25 in case an exception skipped the FileClose after the read loop.
                ' The inner Catch covers the case where it is already closed.
                FileClose(25)
            Catch ex As Exception
            End Try
        End Sub


        ''' <summary>
        ''' Reads the .RAT report. For each array position it fills STRatioV and STRatio with
        ''' ratios, CapVL and CapVR with a capacity, and keeps the converted area value in Ashear so
        ''' AshearMin can be set to its smallest value. MemberHasShearReinforcement selects the line
        ''' layout of each group.
        ''' </summary>
        Public Sub ReadDetailedRATfile_WallAllStages(ByRef tempDIR As String, ByRef jobname As String, ByRef STRatio(,) As Double, ByRef STRatioV(,) As Double, ByRef CapVL(,) As Double, ByRef CapVR(,) As Double, ByRef MyU As Integer, ByRef MemberHasShearReinforcement As Boolean, ByRef AshearMin As Double, ByRef IsCircularB As Boolean)
            Dim ConcreteratText As String
            Dim TextLines() As String
            'MID(row,col,Chars)    FOR  ONE INDEXING!
            Dim Myrow As Integer, n As Integer, Mycol As Integer, I1 As Integer
            Dim Myrowmax As Integer, Mycolmax As Integer
            Dim Ashear(,) As Object
            Dim k As Integer
            Dim STR1 As String
            Dim StrainTemp As Double, VCap As String, AshTemp As Double
            Dim AshLT As Double
            Dim LT1 As Double, RB1 As Double, LT2 As Double
            Dim st As String
            ' Built once from UnitConvert entries chosen by MyU. Its F, L and A members scale the
            ' parsed capacity and area values below.
            Dim Conv1 As UnitConversion = DetermineUnitConvertor(UnitConvert(1), UnitConvert(MyU - 1)) 'Capacity unit is N and Shear Reinforcement unit is mm^2

            '       READ CONCRETE RAT FILE FOR COMBINEDFLEXURE AND SHEAR
            '
            Try
                FileOpen(25, tempDIR & jobname & ".RAT", OpenMode.Input)
                Dim STR As String, FOUND_IT As Boolean = False
                n = -1
                Do While Not EOF(25)
                    STR = LineInput(25)
                    ConcreteratText = ConcreteratText & STR & vbCrLf
                    n = n + 1
                    ReDim Preserve TextLines(n)
                    TextLines(n) = STR
                Loop
                FileClose(25)
                '       GET DATA FOR COMBINED FLEXURE AND SHEAR
                If n >= 0 Then
                    ' GET DATA
                    Myrowmax = STRatio.GetUpperBound(0) 'row
                    Mycolmax = STRatio.GetUpperBound(1) 'col
                    ' Ashear is an Object array, so positions never read stay Nothing. The minimum
                    ' search can then tell them apart from values read as zero.
                    ReDim Ashear(Myrowmax, Mycolmax)
                    ' A group has 15 lines with the combined line at offset 7, or 9 lines with it
                    ' at offset 4 when the member has no shear reinforcement.
                    Dim Mystep As Integer = 7
                    Dim Mystep2 As Integer = 15
                    If MemberHasShearReinforcement = False Then
                        Mystep = 4
                        Mystep2 = 9

                    End If
                    Dim strTemp As String = TextLines(I1)
                    Dim K2 As Integer = 0, J2 As Integer = 0
                    I1 = 1
                    ' Column-major order: the file's groups run through every row of column 0
                    ' before column 1 begins.
                    For Mycol = 0 To Mycolmax
                        For Myrow = 0 To Myrowmax
                            If MemberHasShearReinforcement = False Then
                                Try
                                    ' Without reinforcement, the shear ratio is at offset 2 of the
                                    ' group, zero-based characters 16 to 23.
                                    strTemp = TextLines(I1 + 2).Substring(16, 8)
                                    StrainTemp = CDbl(strTemp)
                                Catch ex As Exception
                                    ' An unreadable ratio becomes 100.
                                    StrainTemp = 100
                                End Try
                                STRatioV(Myrow, Mycol) = StrainTemp
                            Else
                                Try
                                    ' With reinforcement, the shear ratio is at offset 6 of the
                                    ' group instead.
                                    strTemp = TextLines(I1 + 6).Substring(16, 8)
                                    StrainTemp = CDbl(strTemp)
                                Catch ex As Exception
                                    StrainTemp = 100
                                End Try
                                STRatioV(Myrow, Mycol) = StrainTemp

                            End If
                            AshLT = 0
                            LT1 = 0
                            RB1 = 0
                            LT2 = 0
                            If MemberHasShearReinforcement = False Then
                                Try
                                    ' Without reinforcement, a single capacity is read from offset
                                    ' 3, characters 32 to 43.
                                    strTemp = TextLines(I1 + 3).Substring(32, 12)
                                    AshLT = CDbl(strTemp)
                                Catch ex As Exception
                                    AshLT = 0
                                End Try
                            Else
                                Try
                                    strTemp = TextLines(I1 + 3).Substring(32, 12)
                                    LT1 = CDbl(strTemp)
                                Catch ex As Exception
                                    LT1 = 0
                                End Try
                                Try
                                    strTemp = TextLines(I1 + 4).Substring(32, 12)
                                    LT2 = CDbl(strTemp)
                                Catch ex As Exception
                                    LT2 = 0
                                End Try
                                Try
                                    strTemp = TextLines(I1 + 5).Substring(32, 12)
                                    RB1 = CDbl(strTemp)
                                Catch ex As Exception
                                    RB1 = 0
                                End Try
                                ' The result is the larger of LT1 and the smaller of LT2 and RB1.
                                ' For example, LT1 = 2, LT2 = 5 and RB1 = 3 give max(2, min(5, 3))
                                ' = 3. Any field that fails to parse counts as 0 here.
                                AshLT = Math.Min(LT2, RB1)
                                AshLT = Math.Max(LT1, AshLT)
                            End If
                            ' The value is multiplied by Conv1.F and divided by Conv1.L and by
                            ' 1000. With AshLT at 0 the capacity is 0.
                            CapVL(Myrow, Mycol) = Conv1.F * AshLT / Conv1.L / 1000 'in N
                            ' The right capacity is always a copy of the left one.
                            CapVR(Myrow, Mycol) = CapVL(Myrow, Mycol) 'in N
                            Try
                                ' Both fields come from the same line. Any failure there sets the
                                ' ratio to 100 and leaves Ashear Nothing, even when the first
                                ' field had already parsed.
                                strTemp = TextLines(I1 + Mystep).Substring(16, 8)
                                StrainTemp = CDbl(strTemp)
                                strTemp = TextLines(I1 + Mystep).Substring(32, 8)
                                AshTemp = CDbl(strTemp)
                                ' Scaled by Conv1.A / Conv1.L before it is stored, so AshearMin is
                                ' in the converted units.
                                AshTemp = AshTemp * Conv1.A / Conv1.L
                                Ashear(Myrow, Mycol) = AshTemp
                            Catch ex As Exception
                                StrainTemp = 100
                            End Try
                            STRatio(Myrow, Mycol) = StrainTemp
                            I1 = I1 + Mystep2

                        Next Myrow
                    Next Mycol
                Else
                End If
            Catch ex As Exception
            End Try
            '   PUT ASHEAR IN "AshEAR"
            If MemberHasShearReinforcement Then
                Try
                    ' If the file could not be read, Ashear is Nothing. The error is swallowed and
                    ' AshearMin keeps the caller's value. Entries never assigned are Nothing and
                    ' are skipped, so AshearMin also keeps the caller's value when none was read.
                    Dim Seeded As Boolean = Ashear(0, 0) IsNot Nothing
                    If Seeded Then AshearMin = CDbl(Ashear(0, 0))
                    For Mycol = 0 To Mycolmax
                        For Myrow = 0 To Myrowmax
                            If Ashear(Myrow, Mycol) IsNot Nothing Then
                                If Seeded Then
                                    AshearMin = Math.Min(AshearMin, CDbl(Ashear(Myrow, Mycol)))
                                Else
                                    AshearMin = CDbl(Ashear(Myrow, Mycol))
                                    Seeded = True
                                End If
                            End If
                        Next
                    Next
                Catch ex As Exception
                End Try
            Else
            End If
            '       READ CONCRETE RAT FILE FOR COMBINEDFLEXURE AND SHEAR
            '
            Try
                ' Closes file 25 in case an exception skipped the earlier FileClose.
                FileClose(25)
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Reads a .RAT report in a different layout. Capacity comes from the same fields as in the
        ''' reader above, but the shear ratio is computed here from MyW.VI and MyW.VJ and that
        ''' capacity. Two ratios from one line fill STRatioFIC and STRatioFIS.
        ''' </summary>
        Public Sub ReadDetailedRATfile_WallAllStagesAllowable(ByRef tempDIR As String, ByRef jobname As String, ByRef STRatioFIC(,) As Double, ByRef STRatioFIS(,) As Double, ByRef STRatio(,) As Double, ByRef CapVL(,) As Double, ByRef CapVR(,) As Double, ByRef MyU As Integer, ByRef MemberHasShearReinforcement As Boolean, ByRef STRatioV(,) As Double, ByRef MyW As Wall, ByRef IsCircularB As Boolean)
            Dim ConcreteratText As String
            Dim TextLines() As String
            'MID(row,col,Chars)    FOR  ONE INDEXING!
            Dim Myrow As Integer, n As Integer, Mycol As Integer, I1 As Integer
            Dim STR1 As String
            Dim StrainTemp As Double, VCap As String, AshTemp As Double, StraTemp2 As Double
            Dim AshLT As Double
            Dim LT1 As Double, RB1 As Double, LT2 As Double
            Dim st As String, strTemp As String
            Dim Conv1 As UnitConversion = DetermineUnitConvertor(UnitConvert(1), UnitConvert(MyU - 1)) 'Capacity unit is N and Shear Reinforcement unit is mm^2
            '       READ CONCRETE RAT FILE FOR COMBINEDFLEXURE AND SHEAR
            '
            Try
                FileOpen(25, tempDIR & jobname & ".RAT", OpenMode.Input)
                Dim STR As String, FOUND_IT As Boolean = False
                n = -1
                Do While Not EOF(25)
                    STR = LineInput(25)
                    ConcreteratText = ConcreteratText & STR & vbCrLf
                    n = n + 1
                    ReDim Preserve TextLines(n)
                    TextLines(n) = STR
                Loop
                FileClose(25)
                '       GET DATA FOR COMBINED FLEXURE AND SHEAR
                If n >= 0 Then
                    ' GET DATA
                    Dim Myrowmax As Integer = STRatioFIC.GetUpperBound(0) 'row
                    ' The loop bounds come from STRatioFIC, so the other output arrays and MyW.VI
                    ' and MyW.VJ must have at least these bounds.
                    Dim Mycolmax As Integer = STRatioFIC.GetUpperBound(1) 'col
                    ' A group has 11 lines with the ratio line at offset 5, or 7 lines with it at
                    ' offset 3 when the member has no shear reinforcement.
                    Dim Mystep As Integer = 5
                    Dim Mystep2 As Integer = 11
                    If MemberHasShearReinforcement = False Then
                        Mystep = 3
                        Mystep2 = 7
                    End If
                    Dim CMB As Integer = 1
                    Dim K2 As Integer = 0, J2 As Integer = 0
                    For Mycol = 0 To Mycolmax
                        For Myrow = 0 To Myrowmax

                            '   GET CAPACITY ONE LOCATION FOR CONCRETE, EACH LOCATION HAS SAME CAPACITY 
                            AshLT = 0
                            LT1 = 0
                            RB1 = 0
                            LT2 = 0
                            If MemberHasShearReinforcement = False Then
                                Try
                                    ' Without reinforcement, one capacity field is read from
                                    ' offset 2, characters 32 to 43.
                                    strTemp = TextLines(CMB + 2).Substring(32, 12)
                                    AshLT = CDbl(strTemp)
                                Catch ex As Exception
                                    AshLT = 0
                                End Try
                            Else
                                Try
                                    strTemp = TextLines(CMB + 2).Substring(32, 12)
                                    LT1 = CDbl(strTemp)
                                Catch ex As Exception
                                    LT1 = 0
                                End Try
                                Try
                                    strTemp = TextLines(CMB + 3).Substring(32, 12)
                                    LT2 = CDbl(strTemp)
                                Catch ex As Exception
                                    LT2 = 0
                                End Try
                                Try
                                    strTemp = TextLines(CMB + 4).Substring(32, 12)
                                    RB1 = CDbl(strTemp)
                                Catch ex As Exception
                                    RB1 = 0
                                End Try
                                ' Same rule as above: the larger of LT1 and the smaller of LT2 and
                                ' RB1, with unreadable fields counted as 0.
                                AshLT = Math.Min(LT2, RB1)
                                AshLT = Math.Max(LT1, AshLT)
                            End If
                            ' Uses the same scaling as the reader above; CapVR is a copy of CapVL.
                            CapVL(Myrow, Mycol) = Conv1.F * AshLT / Conv1.L / 1000 'in N
                            CapVR(Myrow, Mycol) = CapVL(Myrow, Mycol) 'in N
                            '   GET ACTION RATIO FOR CONCRETE SHEAR
                            Try
                                ' Double division does not throw, so a zero capacity is sent to
                                ' the Catch and gives 100, as an index error does.
                                If CapVR(Myrow, Mycol) = 0.0 Then Throw New DivideByZeroException()
                                ' The larger absolute value of the two ends is divided by the
                                ' capacity. For example, VI = -30, VJ = 20 and CapVR = 60 give 30
                                ' / 60 = 0.5.
                                STRatioV(Myrow, Mycol) = Math.Max(Math.Abs(MyW.VI(Myrow, Mycol)), Math.Abs(MyW.VJ(Myrow, Mycol))) / CapVR(Myrow, Mycol)
                            Catch ex As Exception
                                STRatioV(Myrow, Mycol) = 100
                            End Try

                            '           GET ACTION RATIO
                            Try
                                ' Two ratios sit side by side on one line, at characters 16 to 23
                                ' and 24 to 31.
                                strTemp = TextLines(CMB + Mystep).Substring(16, 8)
                                StrainTemp = CDbl(strTemp)
                                strTemp = TextLines(CMB + Mystep).Substring(24, 8)
                                StraTemp2 = CDbl(strTemp)
                            Catch ex As Exception
                                ' Both ratios become 100 together, even if the first one had
                                ' already parsed.
                                StrainTemp = 100
                                StraTemp2 = 100
                            End Try
                            STRatioFIC(Myrow, Mycol) = StrainTemp
                            ' The position in the group is fixed by Mystep, so a layout mismatch
                            ' shifts every later group and makes most values fall back to 100 or
                            ' 0.
                            STRatioFIS(Myrow, Mycol) = StraTemp2
                            '       JUMP TO NEXT GROUP OF TEXT LINES
                            CMB = CMB + Mystep2
                        Next Myrow

                    Next Mycol
                Else
                End If
            Catch ex As Exception
            End Try
            Try
                ' Closes file 25 in case an exception skipped the earlier FileClose.
                FileClose(25)
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Overload for walls whose rows belong to different members. SlabIndex maps each row to an
        ''' index into MemberHasShearReinforcement and AshearMin, and that member's setting chooses
        ''' the group layout for the row. AshearMin receives one minimum for each member.
        ''' </summary>
        Public Sub ReadDetailedRATfile_WallAllStages(ByRef tempDIR As String, ByRef jobname As String, ByRef STRatio(,) As Double, ByRef STRatioV(,) As Double, ByRef CapVL(,) As Double, ByRef CapVR(,) As Double, ByRef MyU As Integer, ByRef MemberHasShearReinforcement() As Boolean, ByRef AshearMin() As Double, ByRef SlabIndex() As Integer, ByRef IsCircularB As Boolean)
            Dim ConcreteratText As String
            Dim TextLines() As String
            'MID(row,col,Chars)    FOR  ONE INDEXING!
            Dim Myrow As Integer, n As Integer, Mycol As Integer, I1 As Integer, CirColAdd As Integer = 32
            Dim Myrowmax As Integer, Mycolmax As Integer
            Dim Ashear(,) As Object
            Dim k As Integer
            Dim STR1 As String
            Dim StrainTemp As Double, VCap As String, AshTemp As Double
            Dim AshLT As Double
            Dim LT1 As Double, RB1 As Double, LT2 As Double
            Dim st As String, Meindex As Integer
            Dim Conv1 As UnitConversion
            ' Only the reinforced capacity fields move with IsCircularB. The unreinforced field
            ' and the ratio fields keep fixed positions.
            If IsCircularB Then CirColAdd = 19
            Conv1 = DetermineUnitConvertor(UnitConvert(1), UnitConvert(MyU - 1)) 'Capacity unit is N and Shear Reinforcement unit is mm^2

            '       READ CONCRETE RAT FILE FOR COMBINEDFLEXURE AND SHEAR
            '
            Try
                FileOpen(25, tempDIR & jobname & ".RAT", OpenMode.Input)
                Dim STR As String, FOUND_IT As Boolean = False
                n = -1
                Do While Not EOF(25)
                    STR = LineInput(25)
                    ConcreteratText = ConcreteratText & STR & vbCrLf
                    n = n + 1
                    ReDim Preserve TextLines(n)
                    TextLines(n) = STR
                Loop
                FileClose(25)
                '       GET DATA FOR COMBINED FLEXURE AND SHEAR
                If n >= 0 Then
                    ' GET DATA
                    Myrowmax = STRatio.GetUpperBound(0) 'row
                    Mycolmax = STRatio.GetUpperBound(1) 'col
                    ' Unassigned entries stay Nothing here as well, which the per-member minimum
                    ' relies on.
                    ReDim Ashear(Myrowmax, Mycolmax)
                    Dim MystepNoShear As Integer = 4
                    Dim Mystep2NoShear As Integer = 9
                    Dim Mystep As Integer = 7
                    Dim Mystep2 As Integer = 15
                    Dim Mystep4 As Integer, Mystep5 As Integer

                    Dim strTemp As String = TextLines(I1)
                    Dim K2 As Integer = 0, J2 As Integer = 0
                    I1 = 1
                    For Mycol = 0 To Mycolmax
                        For Myrow = 0 To Myrowmax
                            'determine slab index to extract information
                            Meindex = SlabIndex(Myrow)
                            If MemberHasShearReinforcement(Meindex) = False Then
                                Mystep4 = MystepNoShear
                                Mystep5 = Mystep2NoShear
                            Else
                                Mystep4 = Mystep
                                Mystep5 = Mystep2
                            End If
                            If MemberHasShearReinforcement(Meindex) = False Then
                                Try
                                    strTemp = TextLines(I1 + 2).Substring(16, 8)
                                    StrainTemp = CDbl(strTemp)
                                Catch ex As Exception
                                    StrainTemp = 100
                                End Try
                                STRatioV(Myrow, Mycol) = StrainTemp
                            Else
                                Try
                                    strTemp = TextLines(I1 + 6).Substring(16, 8)
                                    StrainTemp = CDbl(strTemp)
                                Catch ex As Exception
                                    StrainTemp = 100
                                End Try
                                STRatioV(Myrow, Mycol) = StrainTemp

                            End If
                            AshLT = 0
                            LT1 = 0
                            RB1 = 0
                            LT2 = 0
                            If MemberHasShearReinforcement(Meindex) = False Then
                                Try
                                    ' For members without reinforcement this capacity field is
                                    ' always at character 32, whatever IsCircularB is.
                                    strTemp = TextLines(I1 + 3).Substring(32, 12)
                                    AshLT = CDbl(strTemp)
                                Catch ex As Exception
                                    AshLT = 0
                                End Try
                            Else
                                Try
                                    ' Circular sections shift these three fields to start at
                                    ' character 19.
                                    strTemp = TextLines(I1 + 3).Substring(CirColAdd, 12)
                                    LT1 = CDbl(strTemp)
                                Catch ex As Exception
                                    LT1 = 0
                                End Try
                                Try
                                    strTemp = TextLines(I1 + 4).Substring(CirColAdd, 12)
                                    LT2 = CDbl(strTemp)
                                Catch ex As Exception
                                    LT2 = 0
                                End Try
                                Try
                                    strTemp = TextLines(I1 + 5).Substring(CirColAdd, 12)
                                    RB1 = CDbl(strTemp)
                                Catch ex As Exception
                                    RB1 = 0
                                End Try
                                AshLT = Math.Min(LT2, RB1)
                                AshLT = Math.Max(LT1, AshLT)
                            End If
                            CapVL(Myrow, Mycol) = Conv1.F * AshLT / Conv1.L / 1000 'in N
                            CapVR(Myrow, Mycol) = CapVL(Myrow, Mycol) 'in N
                            Try
                                ' Both values come from the row's own offset. A failure on this
                                ' line gives a ratio of 100 and leaves Ashear Nothing.
                                strTemp = TextLines(I1 + Mystep4).Substring(16, 8)
                                StrainTemp = CDbl(strTemp)
                                strTemp = TextLines(I1 + Mystep4).Substring(32, 8)
                                AshTemp = CDbl(strTemp)
                                AshTemp = AshTemp * Conv1.A / Conv1.L
                                Ashear(Myrow, Mycol) = AshTemp
                            Catch ex As Exception
                                StrainTemp = 100
                            End Try
                            STRatio(Myrow, Mycol) = StrainTemp
                            ' Advances by the row's own group size: 15 or 9 lines.
                            I1 = I1 + Mystep5

                        Next Myrow
                    Next Mycol
                Else
                End If
            Catch ex As Exception
            End Try
            '   PUT ASHEAR IN "AshEAR"
            For Meindex = 0 To MemberHasShearReinforcement.GetUpperBound(0)
                ' -1 is kept by any member that no row maps to, and by every member when the file
                ' could not be read, because Ashear is then Nothing.
                AshearMin(Meindex) = -1
                For Myrow = 0 To Myrowmax
                    ' Stops at the first row mapped to this member. Members without reinforcement
                    ' keep this stage-0 value from the first row as their result.
                    If SlabIndex(Myrow) = Meindex Then
                        ' The seed is the member's first row at stage 0. Reinforced members are
                        ' seeded again below from their first entry that was read.
                        If Ashear IsNot Nothing Then AshearMin(Meindex) = CDbl(Ashear(Myrow, 0))
                        Exit For
                    End If
                Next

            Next Meindex
            Try
                ' One flag per member records whether a read value has replaced the first-pass
                ' seed.
                Dim Seeded(MemberHasShearReinforcement.GetUpperBound(0)) As Boolean
                For Mycol = 0 To Mycolmax
                    For Myrow = 0 To Myrowmax
                        Meindex = SlabIndex(Myrow)
                        ' AndAlso skips Ashear for members without reinforcement, so those members
                        ' never reach the Nothing check. When Ashear is Nothing, the first
                        ' reinforced row throws and the Catch keeps the first-pass values.
                        If MemberHasShearReinforcement(Meindex) AndAlso Ashear(Myrow, Mycol) IsNot Nothing Then
                            If Seeded(Meindex) Then
                                ' Each member's minimum is taken over every row mapped to it and
                                ' every column.
                                AshearMin(Meindex) = Math.Min(AshearMin(Meindex), CDbl(Ashear(Myrow, Mycol)))
                            Else
                                AshearMin(Meindex) = CDbl(Ashear(Myrow, Mycol))
                                Seeded(Meindex) = True
                            End If
                        End If
                    Next
                Next
            Catch ex As Exception
            End Try

            Try
                ' Closes file 25 in case an exception skipped the earlier FileClose.
                FileClose(25)
            Catch ex As Exception
            End Try
        End Sub

    End Class

End Module
