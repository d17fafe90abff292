' Three routines parse the fixed-column text results file "<tempDIR><jobname>.RAT" into the
' caller's two-dimensional arrays, indexed by member m (first dimension) and stage k (second
' dimension). Two of them stream the file through ReadFileLineAndResetN. The allowable-stress
' routine loads every line first and then indexes blocks by a running offset. Each member's block
' layout depends on whether its slab has shear reinforcement, and circular sections move one field
' from column 32 to column 19. All three use file number 25, read values that fail to parse as 100
' for ratios and 0 for capacities, and write outputs only for included, active entries.
Partial Module MOD_Caver
    Partial Public Class CaverConcrete


        ''' <summary>
        ''' Reads shear ratios (STRatioV, STRatio), shear capacity (CapVL/CapVR) and the shear value
        ''' VTOT for every member and stage, then derives AshearMin per slab from the collected VTOT
        ''' values. Array bounds come from STRatio, so STRatioV, CapVL, CapVR, DoNotIncludeB,
        ''' SlabIndex and IsActiveB must cover the same index ranges. An entry that is excluded or
        ''' inactive keeps whatever value the caller passed in.
        ''' </summary>
        Public Sub FILE_ReadDetailedRATfile_WallAllStages(ByRef tempDIR As String, ByRef jobname As String, ByRef STRatio(,) As Double, ByRef STRatioV(,) As Double, ByRef CapVL(,) As Double, ByRef CapVR(,) As Double, ByRef MyU As Integer, ByRef MemberHasShearReinforcement() As Boolean, ByRef AshearMin() As Double, ByRef SlabIndex() As Integer, ByRef DoNotIncludeB(,) As Boolean, ByRef IsActiveB() As Boolean, ByRef IsCircularB As Boolean)
            Dim i, bline, m, ii, k, s As Integer
            Dim pline As String
            Dim fline, fnline, tempstr, tempstr2 As String
            Dim SRFV1, SRFV2, SRFV3, SRFV4, SRFM1, SRFM2, SRFM3, SRFM4, VTOT As Double
            Dim UC As ModMain.UnitConversion
            Dim S1, S2 As Integer
            Dim UB1, UB2 As Integer
            Dim TEMP(,) As Object
            ' Start column of the 12-character capacity fields in the reinforced block; here one
            ' IsCircularB flag applies to every member and stage.
            Dim tempshift As Integer = 32
            Dim tempshiftV As Integer
            If IsCircularB = True Then tempshift = 19
            ' UC supplies the F, L and A factors that convert between the unit entry at index 1
            ' and the entry selected by MyU - 1.
            UC = DetermineUnitConvertor(ModMain.UnitConvert(1), ModMain.UnitConvert(MyU - 1))
            Dim SHIFTS1, SHIFTS2, SHIFTSA1, SHIFTSA2, SHIFTSB1, SHIFTSB2, bl As Integer
            UB1 = STRatio.GetUpperBound(0) : UB2 = STRatio.GetUpperBound(1)
            ' TEMP is an Object array, so any entry never written stays Nothing until the
            ' AshearMin pass reads it.
            ReDim TEMP(UB1, UB2)
            Try
                ' File number 25 is fixed, so this must not run while another caller holds number
                ' 25 open; if opening fails, the outer Catch skips all parsing.
                FileOpen(25, tempDIR & jobname & ".RAT", OpenMode.Input)
                Dim breakfor As Boolean = False
                bline = -1 'Line Counter

                SHIFTS1 = 4 : SHIFTS2 = 9
                SHIFTSA1 = 7 : SHIFTSA2 = 15
                S1 = 0 : S2 = 0
                bl = 1
                ' The first read comes before the loops and positions the reader ahead of the
                ' first member block.
                ReadFileLineAndResetN(pline, 25, i, 1) 'find correct 1st line
                For k = 0 To UB2
                    For m = 0 To UB1
                        ' The member's slab, not the member itself, decides which block layout
                        ' follows in the file.
                        ii = SlabIndex(m)
                        SRFM1 = 0.0#
                        SRFM2 = 0.0#
                        SRFM3 = 0.0#
                        SRFM4 = 0.0#
                        If MemberHasShearReinforcement(ii) = False Then
                            S1 = SHIFTS1
                            S2 = SHIFTS2
                        Else
                            S1 = SHIFTSA1
                            S2 = SHIFTSA2
                        End If
                        If MemberHasShearReinforcement(ii) = False Then
                            Try
                                ReadFileLineAndResetN(fnline, 25, i, 1)
                                ' The shear ratio sits in columns 16 to 23; a short line or
                                ' non-numeric text throws, and the Catch records a ratio of 100.
                                fline = fnline.Substring(16, 8)
                                SRFV1 = CDbl(fline)
                            Catch exV As Exception
                                SRFV1 = 100.0#
                            End Try

                            ' VB And evaluates both sides. Either condition failing skips the
                            ' store, but the line has already been consumed, so the file position
                            ' stays aligned.
                            If DoNotIncludeB(m, k) = False And IsActiveB(k) = True Then
                                STRatioV(m, k) = SRFV1
                            End If
                            Try
                                ReadFileLineAndResetN(fnline, 25, i)
                                ' Unshaded capacity field in columns 32 to 43; in this routine it
                                ' ignores IsCircularB.
                                fline = fnline.Substring(32, 12)
                                SRFM1 = CDbl(fline)
                            Catch ex As Exception
                                SRFM1 = 0.0#
                            End Try

                            If DoNotIncludeB(m, k) = False And IsActiveB(k) = True Then
                                ' Capacity is the parsed value times UC.F, divided by UC.L and by
                                ' 1000. For example, with F = 1 and L = 1, a parsed 2500 gives
                                ' 2.5. Left and right capacities are always set equal.
                                CapVL(m, k) = UC.F * SRFM1 / UC.L / 1000.0#
                                CapVR(m, k) = CapVL(m, k)
                            End If

                            Try
                                ' One line holds both the governing ratio (columns 16 to 23) and
                                ' the shear (columns 32 to 39). If either parse throws, SRFV2
                                ' becomes 100, even when the ratio itself parsed.
                                ReadFileLineAndResetN(fnline, 25, i)
                                fline = fnline.Substring(16, 8)
                                SRFV2 = CDbl(fline)
                                fline = fnline.Substring(32, 8) 'read shear: Kips/in
                                VTOT = CDbl(fline)
                                ' The shear is scaled by UC.A / UC.L before it is kept in TEMP for
                                ' the AshearMin pass.
                                VTOT = VTOT * UC.A / UC.L
                            Catch ex As Exception
                                SRFV2 = 100.0#
                            End Try

                            If DoNotIncludeB(m, k) = False And IsActiveB(k) = True Then
                                STRatio(m, k) = SRFV2
                                TEMP(m, k) = VTOT
                            End If

                            ' Called with a count of 4 to move past the rest of the unreinforced
                            ' block before the next member.
                            ReadFileLineAndResetN(fnline, 25, i, 4)
                        Else
                            Try
                                ' A reinforced block starts with a count of 2, then gives three
                                ' capacity values on consecutive lines at column tempshift.
                                ReadFileLineAndResetN(fnline, 25, i, 2)
                                fline = fnline.Substring(tempshift, 12)
                                SRFM2 = CDbl(fline)
                            Catch ex As Exception
                                SRFM2 = 0.0#
                            End Try

                            Try
                                ReadFileLineAndResetN(fnline, 25, i)
                                fline = fnline.Substring(tempshift, 12)
                                SRFM3 = CDbl(fline)
                            Catch ex As Exception
                                SRFM3 = 0.0#
                            End Try

                            Try
                                ReadFileLineAndResetN(fnline, 25, i)
                                fline = fnline.Substring(tempshift, 12)
                                SRFM4 = CDbl(fline)
                            Catch ex As Exception
                                SRFM4 = 0.0#
                            End Try

                            ' Governing capacity is Max(SRFM2, Min(SRFM3, SRFM4)). For example,
                            ' 40, 55 and 50 give Min = 50 and then Max(40, 50) = 50. A value that
                            ' failed to parse enters as 0.
                            SRFM1 = System.Math.Min(SRFM3, SRFM4)
                            SRFM1 = System.Math.Max(SRFM2, SRFM1)
                            If DoNotIncludeB(m, k) = False And IsActiveB(k) = True Then
                                CapVL(m, k) = UC.F * SRFM1 / UC.L / 1000.0#
                                CapVR(m, k) = CapVL(m, k)
                            End If
                            Try
                                ReadFileLineAndResetN(fnline, 25, i)
                                fline = fnline.Substring(16, 8)
                                SRFV1 = CDbl(fline)
                            Catch exV As Exception
                                SRFV1 = 100.0#
                            End Try

                            If DoNotIncludeB(m, k) = False And IsActiveB(k) = True Then
                                STRatioV(m, k) = SRFV1
                            End If
                            Try
                                ReadFileLineAndResetN(fnline, 25, i)
                                fline = fnline.Substring(16, 8)
                                SRFV2 = CDbl(fline)
                                fline = fnline.Substring(32, 8) 'read shear: Kips/in
                                VTOT = CDbl(fline)
                                VTOT = VTOT * UC.A / UC.L
                            Catch ex As Exception

                                SRFV2 = 100.0#
                            End Try

                            If DoNotIncludeB(m, k) = False And IsActiveB(k) = True Then
                                STRatio(m, k) = SRFV2
                                TEMP(m, k) = VTOT
                            End If
                            ' Called with a count of 7 to step over the remainder of the
                            ' reinforced block.
                            ReadFileLineAndResetN(fnline, 25, i, 7)
                        End If
                        ' bl grows by the block stride (9 plain, 15 reinforced), but the reads in
                        ' this routine are positioned only by the ReadFileLineAndResetN calls.
                        bl = bl + (S2)
                    Next
                Next
            Catch ex As Exception

            End Try

            ' Seeds AshearMin for each slab with the stage-0 shear of the first member on that
            ' slab with DoNotIncludeB(m, 0) False. A slab with no such member stays at -1.
            Dim iiMax As Integer = (MemberHasShearReinforcement.GetUpperBound(0))
            For ii = 0 To iiMax
                AshearMin(ii) = -1.0
                For m = 0 To UB1
                    If DoNotIncludeB(m, 0) = False Then
                        If SlabIndex(m) = ii Then
                            ' This check ignores IsActiveB(0). An unwritten TEMP entry is Nothing,
                            ' which CDbl converts to 0.
                            AshearMin(ii) = CDbl(TEMP(m, 0))
                            Exit For
                        End If
                    End If
                Next
            Next
            ' Lowers the seed to the minimum shear over every included, active member and stage,
            ' but only for reinforced slabs. Unreinforced slabs keep their seed, and a seed of -1
            ' survives unless a lower shear appears.
            Try
                For k = 0 To UB2
                    For m = 0 To UB1
                        ii = SlabIndex(m)
                        If DoNotIncludeB(m, k) = False And IsActiveB(k) = True Then
                            If MemberHasShearReinforcement(ii) Then AshearMin(ii) = System.Math.Min(AshearMin(ii), CDbl(TEMP(m, k)))
                        End If

                    Next
                Next
            Catch ex As Exception
            End Try

            Try
                ' Closing is wrapped so that a file that never opened does not raise here.
                FileClose(25)
            Catch ex As Exception
            End Try
        End Sub
        ''' <summary>
        ''' Fills STRatioFIC/STRatioFIS from the file and derives STRatioV from the wall's end
        ''' shears, MyW.VI and MyW.VJ, divided by the capacity parsed here. The whole file is read
        ''' into Lines first, so each field is addressed by offset from the block start bl rather
        ''' than by sequential reads.
        ''' </summary>
        Public Sub FILE_ReadDetailedRATfile_WallAllStagesAllowable(ByRef tempDIR As String, ByRef jobname As String, ByRef STRatioFIC(,) As Double, ByRef STRatioFIS(,) As Double, ByRef STRatio(,) As Double, ByRef CapVL(,) As Double, ByRef CapVR(,) As Double, ByRef MyU As Integer, ByRef MemberHasShearReinforcement() As Boolean, ByRef STRatioV(,) As Double, ByRef MyW As ModMain.Wall, ByRef SlabIndex() As Integer, ByRef DoNotIncludeB(,) As Boolean, ByRef IsActiveB() As Boolean, ByRef IsCircularB As Boolean)
            'ENV Check for Allowable Stresses No ENV
            Dim fulltext, tempstr, tempstr2 As String
            Dim Lines(), line As String
            Dim ii, bline, m, k, Index As Integer
            Dim SRFC1, SRFS1 As Double
            Dim SRFV1 As Double
            Dim SRFM1, SRFM2, SRFM3, SRFM4, SRFV2 As Double
            Dim UC As ModMain.UnitConversion
            Dim SHIFTS1, SHIFTS2 As Integer
            UC = DetermineUnitConvertor(ModMain.UnitConvert(1), ModMain.UnitConvert(MyU - 1))
            Dim tempshift As Integer = 32
            ' 32 is the normal start column of the reinforced capacity fields and 19 the circular
            ' one. The unreinforced field below stays at 32.
            If IsCircularB = True Then tempshift = 19
            Try
                FileOpen(25, tempDIR & jobname & ".RAT", OpenMode.Input)
                'count number of lines in file
                Dim breakfor As Boolean = False
                bline = -1
                ' Lines(bline) holds the last line. ReDim Preserve grows the array by one entry
                ' per line read.
                Do Until EOF(25)
                    line = LineInput(25)
                    fulltext = fulltext + line + vbCrLf
                    bline = bline + 1 'Line Counter
                    ReDim Preserve Lines(bline)
                    Lines(bline) = line
                Loop
                ' The file is closed right after loading; the later FileClose at EXITFILE
                ' tolerates this second close.
                FileClose(25)
                ' An empty file leaves Lines as Nothing, so the routine exits before any indexing.
                If bline < 0 Then GoTo EXITFILE
                Dim S1, S2 As Integer
                ' Loop bounds come from STRatioFIC; every other (m, k) array must be at least this
                ' large.
                Dim UB1 As Integer = STRatioFIC.GetUpperBound(0) : Dim UB2 As Integer = STRatioFIC.GetUpperBound(1)
                ' Offsets within a block: an unreinforced block is 7 lines, with its ratios at
                ' bl+3; a reinforced block is 11 lines, with its ratios at bl+5.
                SHIFTS1 = 3 : SHIFTS2 = _
                              7
                Dim SHIFTO1 As Integer = 5 : Dim SHIFTO2 As Integer = 11
                S1 = 0 : S2 = 0
                ' Lines(0) is skipped, so the first block begins at Lines(1). For example, a plain
                ' member at bl = 1 reads capacity from Lines(3) and ratios from Lines(4), and the
                ' next block starts at 8.
                Dim bl As Integer = 1
                For k = 0 To UB2
                    For m = 0 To UB1                    'along the beam
                        ii = SlabIndex(m)
                        If MemberHasShearReinforcement(ii) = False Then
                            S1 = SHIFTS1
                            S2 = SHIFTS2
                        Else
                            S1 = SHIFTO1
                            S2 = SHIFTO2
                        End If
                        SRFM1 = 0.0#
                        SRFM2 = 0.0#
                        SRFM3 = 0.0#
                        SRFM4 = 0.0#
                        If MemberHasShearReinforcement(ii) = False Then
                            Try
                                ' An index past the end of Lines throws inside this Try, so a
                                ' short file yields default values instead of aborting the loops.
                                tempstr = Lines(bl + 2).Substring(32, 12)
                                SRFM1 = CDbl(tempstr)
                            Catch exV As Exception
                                SRFM1 = 0.0#
                            End Try
                        Else
                            Try
                                tempstr = Lines(bl + 2).Substring(tempshift, 12)
                                SRFM2 = CDbl(tempstr)
                            Catch ex As Exception
                                SRFM2 = 0.0#
                            End Try
                            Try

                                tempstr = Lines(bl + 3).Substring(tempshift, 12)
                                SRFM3 = CDbl(tempstr)
                            Catch ex As Exception
                                SRFM3 = 0.0#
                            End Try
                            Try
                                tempstr = Lines(bl + 4).Substring(tempshift, 12)
                                SRFM4 = CDbl(tempstr)
                            Catch ex As Exception
                                SRFM4 = 0.0#
                            End Try
                            ' Same envelope as the strength routine: Max(SRFM2, Min(SRFM3,
                            ' SRFM4)), taken from Lines(bl+2), Lines(bl+3) and Lines(bl+4).
                            SRFM1 = System.Math.Min(SRFM3, SRFM4)
                            SRFM1 = System.Math.Max(SRFM2, SRFM1)
                        End If
                        If DoNotIncludeB(m, k) = False And IsActiveB(k) = True Then
                            CapVL(m, k) = UC.F * SRFM1 / UC.L / 1000.0#
                            CapVR(m, k) = CapVL(m, k)
                        End If


                        If DoNotIncludeB(m, k) = False And IsActiveB(k) = True Then
                            Try
                                ' The ratio is the larger absolute end shear divided by capacity.
                                ' For example, VI = -12, VJ = 8 and CapVR = 20 give 0.6. Zero
                                ' capacity, or any exception reading MyW, gives 100.
                                If CapVR(m, k) = 0.0# Then
                                    STRatioV(m, k) = 100.0#
                                Else
                                    STRatioV(m, k) = Math.Max(Math.Abs(MyW.VI(m, k)), Math.Abs(MyW.VJ(m, k))) / CapVR(m, k)
                                End If
                            Catch ex As Exception
                                STRatioV(m, k) = 100.0#

                            End Try
                        End If


                        Try
                            ' Columns 16 to 23 and 24 to 31 of the same line hold the two
                            ' allowable-stress ratios. If either parse fails, both are set to 100.
                            tempstr = Lines(bl + S1).Substring(16, 8)
                            SRFC1 = CDbl(tempstr)
                            tempstr2 = Lines(bl + S1).Substring(24, 8)
                            SRFS1 = CDbl(tempstr2)
                        Catch ex As Exception
                            SRFC1 = 100.0#
                            SRFS1 = 100.0#
                        End Try

                        If DoNotIncludeB(m, k) = False And IsActiveB(k) = True Then
                            STRatioFIC(m, k) = SRFC1
                            STRatioFIS(m, k) = SRFS1
                        End If
                        ' The stride must match the block length, or every later member reads the
                        ' wrong lines.
                        bl = bl + S2
                    Next '****************ALONG MEMBER
                Next
            Catch ex As Exception
            End Try
EXITFILE:
            ' Reached both normally and through the empty-file GoTo.
            Try
                FileClose(25)
            Catch ex As Exception
            End Try

        End Sub
        ''' <summary>
        ''' Same parsing as the all-stages strength routine, with two differences. The slab, and so
        ''' the block layout, is chosen per stage through SlabIndex(k), and IsCircularB is an array
        ''' giving each stage its own capacity column.
        ''' </summary>
        Public Sub FILE_ReadDetailedRATfile_WallElementAllStages(ByRef tempDIR As String, ByRef jobname As String, ByRef STRatio(,) As Double, ByRef STRatioV(,) As Double, ByRef CapVL(,) As Double, ByRef CapVR(,) As Double, ByRef MyU As Integer, ByRef MemberHasShearReinforcement() As Boolean, ByRef AshearMin() As Double, ByRef SlabIndex() As Integer, ByRef DoNotIncludeB(,) As Boolean, ByRef IsActiveB() As Boolean, ByRef IsCircularB() As Boolean)
            Dim i, bline, m, ii, k, s As Integer
            Dim pline As String
            Dim fline, fnline, tempstr, tempstr2 As String
            Dim SRFV1, SRFV2, SRFV3, SRFV4, SRFM1, SRFM2, SRFM3, SRFM4, VTOT As Double
            Dim UC As ModMain.UnitConversion
            Dim S1, S2 As Integer
            Dim UB1, UB2 As Integer
            Dim TEMP(,) As Object
            Dim tempshift As Integer = 32
            Dim tempshiftV As Integer
            UC = DetermineUnitConvertor(ModMain.UnitConvert(1), ModMain.UnitConvert(MyU - 1))
            Dim SHIFTS1, SHIFTS2, SHIFTSA1, SHIFTSA2, SHIFTSB1, SHIFTSB2, bl As Integer

            UB1 = STRatio.GetUpperBound(0) : UB2 = STRatio.GetUpperBound(1)
            ReDim TEMP(UB1, UB2)
            Try
                FileOpen(25, tempDIR & jobname & ".RAT", OpenMode.Input)
                Dim breakfor As Boolean = False
                bline = -1 'Line Counter

                SHIFTS1 = 4 : SHIFTS2 = 9
                SHIFTSA1 = 7 : SHIFTSA2 = 15
                S1 = 0 : S2 = 0
                bl = 1
                ReadFileLineAndResetN(pline, 25, i, 1) 'find correct 1st line
                For k = 0 To UB2
                    ' ii and tempshift are fixed for the whole stage, so every member m in stage k
                    ' uses the same layout and columns.
                    ii = SlabIndex(k)
                    ' Reset at each stage so that a circular stage does not carry column 19 into
                    ' the next stage.
                    tempshift = 32
                    If IsCircularB(k) = True Then
                        tempshift = 19
                    End If

                    For m = 0 To UB1
                        SRFM1 = 0.0#
                        SRFM2 = 0.0#
                        SRFM3 = 0.0#
                        SRFM4 = 0.0#
                        If MemberHasShearReinforcement(ii) = False Then
                            S1 = SHIFTS1
                            S2 = SHIFTS2
                        Else
                            S1 = SHIFTSA1
                            S2 = SHIFTSA2
                        End If
                        If MemberHasShearReinforcement(ii) = False Then
                            Try
                                ReadFileLineAndResetN(fnline, 25, i, 1)
                                fline = fnline.Substring(16, 8)
                                SRFV1 = CDbl(fline)
                            Catch exV As Exception
                                SRFV1 = 100.0#
                            End Try

                            If DoNotIncludeB(m, k) = False And IsActiveB(k) = True Then
                                STRatioV(m, k) = SRFV1
                            End If
                            Try
                                ReadFileLineAndResetN(fnline, 25, i)
                                ' Unlike the first routine, the unreinforced capacity here also
                                ' starts at tempshift.
                                fline = fnline.Substring(tempshift, 12)
                                SRFM1 = CDbl(fline)
                            Catch ex As Exception
                                SRFM1 = 0.0#
                            End Try

                            If DoNotIncludeB(m, k) = False And IsActiveB(k) = True Then
                                CapVL(m, k) = UC.F * SRFM1 / UC.L / 1000.0#
                                CapVR(m, k) = CapVL(m, k)
                            End If

                            Try
                                ReadFileLineAndResetN(fnline, 25, i)
                                fline = fnline.Substring(16, 8)
                                SRFV2 = CDbl(fline)
                                fline = fnline.Substring(32, 8) 'read shear: Kips/in
                                VTOT = CDbl(fline)
                                VTOT = VTOT * UC.A / UC.L
                            Catch ex As Exception
                                SRFV2 = 100.0#
                            End Try

                            If DoNotIncludeB(m, k) = False And IsActiveB(k) = True Then
                                STRatio(m, k) = SRFV2
                                TEMP(m, k) = VTOT
                            End If

                            ReadFileLineAndResetN(fnline, 25, i, 4)
                        Else
                            Try
                                ReadFileLineAndResetN(fnline, 25, i, 2)
                                fline = fnline.Substring(tempshift, 12)
                                SRFM2 = CDbl(fline)
                            Catch ex As Exception
                                SRFM2 = 0.0#
                            End Try

                            Try
                                ReadFileLineAndResetN(fnline, 25, i)
                                fline = fnline.Substring(tempshift, 12)
                                SRFM3 = CDbl(fline)
                            Catch ex As Exception
                                SRFM3 = 0.0#
                            End Try

                            Try
                                ReadFileLineAndResetN(fnline, 25, i)
                                fline = fnline.Substring(tempshift, 12)
                                SRFM4 = CDbl(fline)
                            Catch ex As Exception
                                SRFM4 = 0.0#
                            End Try

                            SRFM1 = System.Math.Min(SRFM3, SRFM4)
                            SRFM1 = System.Math.Max(SRFM2, SRFM1)
                            If DoNotIncludeB(m, k) = False And IsActiveB(k) = True Then
                                CapVL(m, k) = UC.F * SRFM1 / UC.L / 1000.0#
                                CapVR(m, k) = CapVL(m, k)
                            End If
                            Try
                                ReadFileLineAndResetN(fnline, 25, i)
                                fline = fnline.Substring(16, 8)
                                SRFV1 = CDbl(fline)
                            Catch exV As Exception
                                SRFV1 = 100.0#
                            End Try

                            If DoNotIncludeB(m, k) = False And IsActiveB(k) = True Then
                                STRatioV(m, k) = SRFV1
                            End If
                            Try
                                ReadFileLineAndResetN(fnline, 25, i)
                                fline = fnline.Substring(16, 8)
                                SRFV2 = CDbl(fline)
                                fline = fnline.Substring(32, 8) 'read shear: Kips/in
                                VTOT = CDbl(fline)
                                VTOT = VTOT * UC.A / UC.L
                            Catch ex As Exception

                                SRFV2 = 100.0#
                            End Try

                            If DoNotIncludeB(m, k) = False And IsActiveB(k) = True Then
                                STRatio(m, k) = SRFV2
                                TEMP(m, k) = VTOT
                            End If
                            ReadFileLineAndResetN(fnline, 25, i, 7)
                        End If
                        bl = bl + (S2)
                    Next
                Next
            Catch ex As Exception

            End Try

            ' The seed and minimum passes are the same as in the first routine. Here the slab is
            ' looked up as SlabIndex(m), with AshearMin indexed up to the bound of
            ' MemberHasShearReinforcement.
            Dim iiMax As Integer = (MemberHasShearReinforcement.GetUpperBound(0))
            For ii = 0 To iiMax
                AshearMin(ii) = -1.0
                For m = 0 To UB1
                    If DoNotIncludeB(m, 0) = False Then
                        If SlabIndex(m) = ii Then
                            AshearMin(ii) = CDbl(TEMP(m, 0))
                            Exit For
                        End If
                    End If
                Next
            Next
            ' A failure in this pass, such as an index out of range, silently ends the minimum
            ' search, leaving the remaining slabs at their seeds.
            Try
                For k = 0 To UB2
                    For m = 0 To UB1
                        ii = SlabIndex(m)
                        If DoNotIncludeB(m, k) = False And IsActiveB(k) = True Then
                            If MemberHasShearReinforcement(ii) Then AshearMin(ii) = System.Math.Min(AshearMin(ii), CDbl(TEMP(m, k)))
                        End If
                    Next
                Next
            Catch ex As Exception
            End Try

            ' Any error on close is ignored, including the case where the open never succeeded.
            Try
                FileClose(25)
            Catch ex As Exception
            End Try

        End Sub
    End Class


End Module
