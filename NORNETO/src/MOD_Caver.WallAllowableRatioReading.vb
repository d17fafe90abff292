' Reads fixed-width result blocks from a .RAT file in the temp directory and fills the caller's
' capacity, shear-ratio and reinforcement-ratio arrays in place, one block per member per wall.
' Two routines first load the whole file into a line array and address each block by an offset
' that advances by the block length, which depends on whether the member has shear reinforcement.
' The third reads the file in sequence through ReadFileLineAndResetN. All three use file number
' 25. FileOpen fails if that number is already open, and the outer Try then leaves every output
' untouched. Any field that cannot be read gets a fixed fallback value, so one bad field never
' stops the loop.
Option Strict Off
Option Explicit On

Imports System.Math
Imports DEVCOMP
Imports DEVGEOM
Imports DeepExCloud

Imports NORNETO.ModMain

Partial Module MOD_Caver
    Partial Public Class CaverConcrete


        ''' <summary>
        ''' Picks the block layout member by member: SlabIndex maps each first-dimension position to
        ''' a member number, and that number is looked up in MemberHasShearReinforcement. Blocks of
        ''' both lengths can therefore alternate in one file. The shear ratio is computed here from
        ''' MyW.VI and MyW.VJ rather than read from the file.
        ''' </summary>
        Sub ReadDetailedRATfile_WallAllStagesAllowable(ByRef tempDIR As String,
                                                     ByRef jobname As String,
                                                     ByRef STRatioFIC(,) As Double,
                                                     ByRef STRatioFIS(,) As Double,
                                                     ByRef STRatio(,) As Double,
                                                     ByRef CapVL(,) As Double,
                                                     ByRef CapVR(,) As Double,
                                                     ByRef MyU As Integer,
                                                     ByRef MemberHasShearReinforcement() As Boolean,
                                                     ByRef STRatioV(,) As Double,
                                                     ByRef MyW As ModMain.Wall,
                                                     ByRef SlabIndex() As Integer,
                                                     ByRef IsCircularB As Boolean)

            'reads the SAP *.RAT file
            Dim ResultLineIndex, SlabNumber As Integer
            Dim SpaceStr, buf As String
            Dim CapMuR As Double
            Dim CapMuL As Double
            Dim CapVI As Double
            Dim CapVJ As Double

            Dim RebarAbs, RebarAtop, RebarAbot As Double
            ' This runs outside the Try, so an index error from UnitConvert(MyU - 1) reaches the
            ' caller. MyU must be at least 1.
            Dim ThisUnit As UnitConversion = DetermineUnitConvertor(UnitConvert(1), UnitConvert(MyU - 1))
            Dim offsetLoc As Integer = 32

            ' The shifted column only applies to the three capacity fields of reinforced members.
            ' The unreinforced capacity read further down always uses column 32.
            If IsCircularB Then
                'offby1
                offsetLoc = 19
            End If

            Try
                'This opens the *.rat file data for all loading conditions and reads the results
                FileOpen(25, tempDIR & jobname & ".RAT", OpenMode.Input)

                Dim line, output As String
                Dim EOFREACHED As Boolean = False
                Dim NRlines As Integer = -1
                Dim alllines() As String

                ' Loading every line first lets each block be addressed by index. A block that
                ' runs past the last line makes alllines(...) throw inside that field's own Try,
                ' so the field gets its fallback value and the loop carries on.
                While EOF(25) = 0
                    line = LineInput(25)
                    output = output & line & vbNewLine
                    NRlines = NRlines + 1
                    ReDim Preserve alllines(NRlines)
                    alllines(NRlines) = line
                End While
                FileClose(25)
                ' An empty file leaves every output array exactly as the caller passed it.
                If NRlines < 0 Then
                    Exit Try
                End If

                Dim WallIndex, SlabIndexLoc, nLLIndex, LLoadIndex As Integer
                Dim SRWEstart, SRWEend, SRBSstart, SRBSend As Integer

                ' The number of blocks read comes from the bounds of STRatioFIC, not from the
                ' file. Every other output array must be at least this large in both dimensions.
                nLLIndex = STRatioFIC.GetUpperBound(0)
                Dim nwalls As Integer = STRatioFIC.GetUpperBound(1)
                SRWEstart = 3  'for SR.W start at 3 and SRW end at 3+WR
                SRWEend = 7  'SR.W end at 3+Wr
                SRBSstart = 5  'for SR.B start at 5 and SR.B end at 5+WR+BR
                SRBSend = 11  'SR.W end at 11
                Dim kwk, kbk, kstep As Integer
                ResultLineIndex = 0
                LLoadIndex = 0
                kwk = 1

                Dim SlabNumberNow As Integer  'This is the number of the box, wall, or column

                For WallIndex = 0 To nwalls
                    For SlabIndexLoc = 0 To nLLIndex
                        SlabNumberNow = SlabIndex(SlabIndexLoc)
                        ' MemberHasShearReinforcement must be long enough to be indexed by every
                        ' member number held in SlabIndex.
                        If MemberHasShearReinforcement(SlabNumberNow) = False Then
                            'read the result file
                            kbk = SRWEstart
                            kstep = SRWEend
                        Else
                            kbk = SRBSstart
                            kstep = SRBSend
                        End If

                        CapMuR = 0
                        CapMuL = 0
                        CapVI = 0
                        CapVJ = 0

                        If MemberHasShearReinforcement(SlabNumberNow) = False Then
                            'if it is not a wide beam
                            'do the wall compression check
                            Try
                                ' An unreinforced member has a single capacity field, columns 32
                                ' to 43 of the block's second line. A short line makes Substring
                                ' throw and a blank field makes CDbl throw; either way the
                                ' capacity becomes 0.
                                buf = alllines(kwk + 2).Substring(32, 12)
                                CapMuR = CDbl(buf)
                            Catch ex As Exception
                                CapMuR = 0.0
                            End Try
                        Else

                            Try
                                buf = alllines(kwk + 2).Substring(offsetLoc, 12)
                                CapMuL = CDbl(buf)

                            Catch ex As Exception
                                CapMuL = 0.0
                            End Try
                            Try
                                buf = alllines(kwk + 3).Substring(offsetLoc, 12)
                                CapVI = CDbl(buf)

                            Catch ex As Exception
                                CapVI = 0.0
                            End Try
                            Try
                                buf = alllines(kwk + 4).Substring(offsetLoc, 12)
                                CapVJ = CDbl(buf)

                            Catch ex As Exception
                                CapVJ = 0.0
                            End Try

                            ' Takes the smaller of the two end values, then lets the first field
                            ' raise it. Example: CapMuL 50, CapVI 80 and CapVJ 60 give Min 60,
                            ' then Max 60. With CapMuL 70 the result would be 70.
                            CapMuR = Min(CapVI, CapVJ)  'used a wide beam so I need to truncate
                            CapMuR = Max(CapMuL, CapMuR)

                        End If

                        ' The value is multiplied by ThisUnit.F and divided by ThisUnit.L and by
                        ' 1000. Example: with both factors 1, a file value of 2500 becomes 2.5.
                        ' Both sides receive the same capacity.
                        CapVL(SlabIndexLoc, WallIndex) = ThisUnit.F * CapMuR / ThisUnit.L / 1000.0
                        CapVR(SlabIndexLoc, WallIndex) = CapVL(SlabIndexLoc, WallIndex)

                        Try
                            ' Demand is the larger absolute end shear over capacity. VI -40, VJ 30
                            ' and capacity 0.5 give 80. A zero capacity is sent to the Catch and
                            ' gives 100, as do errors such as a missing shear array.
                            If CapVR(SlabIndexLoc, WallIndex) = 0.0 Then Throw New DivideByZeroException()
                            STRatioV(SlabIndexLoc, WallIndex) = Math.Max(Math.Abs(MyW.VI(SlabIndexLoc, WallIndex)), Math.Abs(MyW.VJ(SlabIndexLoc, WallIndex))) / CapVR(SlabIndexLoc, WallIndex)
                        Catch ex As Exception
                            STRatioV(SlabIndexLoc, WallIndex) = 100.0
                        End Try

                        'Reinforcement stress ratio in the compression zone
                        Try
                            ' Both rebar ratios come from one line, columns 16 to 23 and 24 to 31.
                            ' If either read fails, both ratios become 100.
                            buf = alllines(kwk + kbk).Substring(16, 8)
                            RebarAtop = CDbl(buf)
                            buf = alllines(kwk + kbk).Substring(24, 8)
                            RebarAbot = CDbl(buf)
                        Catch ex As Exception
                            RebarAtop = 100.0
                            RebarAbot = 100.0
                        End Try
                        STRatioFIC(SlabIndexLoc, WallIndex) = RebarAtop
                        STRatioFIS(SlabIndexLoc, WallIndex) = RebarAbot
                        ' The step must equal the block length just consumed. Otherwise every
                        ' later block is read from the wrong lines.
                        kwk = kwk + kstep
                    Next
                Next

            Catch ex As Exception
            End Try

            Try
                ' Closes the file when an exception skipped the earlier close. It is wrapped in
                ' its own Try so that closing an already closed number cannot raise.
                FileClose(25)
            Catch ex As Exception
            End Try

        End Sub
        ''' <summary>
        ''' Uses one shear-reinforcement flag for every member and reads the file line by line, so
        ''' block boundaries depend only on how many lines each branch consumes. Cells whose
        ''' DoNotIncludeB entry is True keep their old values, but their lines are still read, which
        ''' keeps later blocks aligned. For reinforced members it also returns the smallest
        ''' unit-converted steel value in AshearMin.
        ''' </summary>
        Sub FILE_ReadDetailedRATfile_WallAllStages(ByRef tempDIR As String,
                                                         ByRef jobname As String,
                                                         ByRef STRatio(,) As Double,
                                                         ByRef STRatioV(,) As Double,
                                                         ByRef CapVL(,) As Double,
                                                         ByRef CapVR(,) As Double,
                                                         ByRef MyU As Integer,
                                                         ByRef MemberHasShearReinforcement As Boolean,
                                                         ByRef AshearMin As Double,
                                                         ByRef DoNotIncludeB(,) As Boolean,
                                                         ByRef IsCircularB As Boolean)

            'This opens the *.rat file data for all loading conditions and reads the results
            Dim i, j, ResultLineIndex, LineRead As Integer
            Dim SpaceStr, HeaderLine, buf2 As String
            Dim CapMuR As Double
            Dim CapMuL As Double
            Dim CapVI As Double
            Dim CapVJ As Double
            Dim RebarAtop, RebarAbot As Double
            Dim ThisUnit As UnitConversion
            Dim jdx, idx As Integer
            Dim nwalls As Integer
            Dim nLLoads As Integer
            ' Declared as Object so that a cell never filled stays Nothing. The minimum search at
            ' the end relies on this to skip it.
            Dim ThisAshear(,) As Object
            Dim offsetLoc As Integer = 32

            If IsCircularB Then
                offsetLoc = 19
            End If
            ' Like the convertor in the first routine, this sits outside the Try, so a bad MyU
            ' reaches the caller.
            ThisUnit = DetermineUnitConvertor(UnitConvert(1), UnitConvert(MyU - 1))

            Dim Ashear As Double

            Try
                FileOpen(25, tempDIR & jobname & ".RAT", OpenMode.Input)
                Dim line, output As String
                Dim EOFREACHED As Boolean = False
                Dim AreaOfSteelStr As String

                Dim LoadCnt As Integer
                Dim StartWR, EndWR As Integer

                nLLoads = STRatio.GetUpperBound(0)
                nwalls = STRatio.GetUpperBound(1)
                ' The ReDim runs only after FileOpen succeeds. If the open fails, ThisAshear stays
                ' Nothing and AshearMin is left unchanged.
                ReDim ThisAshear(nLLoads, nwalls)

                StartWR = 7
                EndWR = 15
                If MemberHasShearReinforcement = False Then
                    StartWR = 4
                    EndWR = 9
                End If

                ' One header line is consumed before the first block.
                ReadFileLineAndResetN(HeaderLine, 25, LineRead, 1)

                ResultLineIndex = 0
                LoadCnt = 0
                Dim kwk As Integer
                kwk = 1
                For idx = 0 To nwalls
                    For jdx = 0 To nLLoads

                        CapMuR = 0
                        CapMuL = 0
                        CapVI = 0
                        CapVJ = 0

                        If MemberHasShearReinforcement = False Then
                            Try
                                ' Each block starts with a call that passes an explicit count: 1
                                ' here, 2 in the reinforced branch. Each block ends with a call
                                ' that passes 4 or 7. These counts, together with the plain reads
                                ' in between, are what keep the next block aligned with the file,
                                ' so any change to the block layout has to change them too.
                                ReadFileLineAndResetN(line, 25, LineRead, 1)
                                buf2 = line.Substring(16, 8)
                                Ashear = CDbl(buf2)
                            Catch ex As Exception
                                Ashear = 100.0
                            End Try

                            ' The value is read whether or not the cell is masked, so the file
                            ' position advances the same way for every cell.
                            If DoNotIncludeB(jdx, idx) = False Then
                                STRatioV(jdx, idx) = Ashear
                            End If

                            Try
                                ReadFileLineAndResetN(line, 25, LineRead)
                                buf2 = line.Substring(32, 12)
                                CapMuR = CDbl(buf2)
                            Catch ex As Exception
                                CapMuR = 0.0
                            End Try

                            If DoNotIncludeB(jdx, idx) = False Then
                                CapVL(jdx, idx) = ThisUnit.F * CapMuR / ThisUnit.L / 1000.0
                                CapVR(jdx, idx) = CapVL(jdx, idx)
                            End If

                            Try
                                ReadFileLineAndResetN(line, 25, LineRead)
                                buf2 = line.Substring(16, 8)
                                RebarAtop = CDbl(buf2)
                                buf2 = line.Substring(32, 8)
                                RebarAbot = CDbl(buf2)
                                ' The second field is multiplied by ThisUnit.A and divided by
                                ' ThisUnit.L before it is stored in ThisAshear. The first field is
                                ' stored unconverted in STRatio.
                                RebarAbot = (RebarAbot * ThisUnit.A) / ThisUnit.L

                            Catch ex As Exception
                                RebarAtop = 100.0
                            End Try
                            If DoNotIncludeB(jdx, idx) = False Then
                                STRatio(jdx, idx) = RebarAtop
                                ThisAshear(jdx, idx) = RebarAbot
                            End If
                            ' Consumes the rest of the unreinforced block.
                            ReadFileLineAndResetN(line, 25, LineRead, 4)
                        Else

                            Try
                                ReadFileLineAndResetN(line, 25, LineRead, 2)
                                ' For circular members the three capacity fields start at column
                                ' 19 instead of 32.
                                buf2 = line.Substring(offsetLoc, 12)
                                CapMuL = CDbl(buf2)
                            Catch ex As Exception
                                CapMuL = 0.0
                            End Try

                            Try
                                ReadFileLineAndResetN(line, 25, LineRead)
                                buf2 = line.Substring(offsetLoc, 12)
                                CapVI = CDbl(buf2)
                            Catch ex As Exception
                                CapVI = 0.0
                            End Try

                            Try
                                ReadFileLineAndResetN(line, 25, LineRead)
                                buf2 = line.Substring(offsetLoc, 12)
                                CapVJ = CDbl(buf2)
                            Catch ex As Exception
                                CapVJ = 0.0
                            End Try

                            ' Same combination as in the other routines: the larger of CapMuL and
                            ' the smaller end value.
                            CapMuR = Min(CapVI, CapVJ)  'used a wide beam so I need to truncate
                            CapMuR = Max(CapMuL, CapMuR)

                            If DoNotIncludeB(jdx, idx) = False Then
                                CapVL(jdx, idx) = ThisUnit.F * CapMuR / ThisUnit.L / 1000.0
                                CapVR(jdx, idx) = CapVL(jdx, idx)
                            End If

                            'Reinforcement stress ratio in the compression zone
                            Try
                                ReadFileLineAndResetN(line, 25, LineRead)
                                buf2 = line.Substring(16, 8)
                                Ashear = CDbl(buf2)
                            Catch ex As Exception
                                Ashear = 100.0
                            End Try
                            If DoNotIncludeB(jdx, idx) = False Then
                                STRatioV(jdx, idx) = Ashear
                            End If

                            Try
                                ReadFileLineAndResetN(line, 25, LineRead)
                                buf2 = line.Substring(16, 8)
                                RebarAtop = CDbl(buf2)
                                buf2 = line.Substring(32, 8)
                                RebarAbot = CDbl(buf2)
                                RebarAbot = (RebarAbot * ThisUnit.A) / ThisUnit.L
                            Catch ex As Exception
                                RebarAtop = 100.0
                                ' NaN marks a failed read, so the cell in ThisAshear keeps Nothing
                                ' and is left out of the minimum.
                                RebarAbot = Double.NaN
                            End Try
                            If DoNotIncludeB(jdx, idx) = False Then
                                STRatio(jdx, idx) = RebarAtop
                                If Not Double.IsNaN(RebarAbot) Then ThisAshear(jdx, idx) = RebarAbot
                            End If
                            ' Consumes the rest of the reinforced block.
                            ReadFileLineAndResetN(line, 25, LineRead, 7)
                        End If

                        kwk = kwk + EndWR
                    Next

                Next

            Catch ex As Exception
            End Try


            ' Only cells that are included and hold a value take part, and the first one found
            ' replaces the starting value. Example: values 3.2, 1.0 (masked) and 2.5 give 2.5. If
            ' no cell qualifies, AshearMin keeps whatever was converted from cell (0,0).
            If MemberHasShearReinforcement AndAlso ThisAshear IsNot Nothing Then
                AshearMin = ThisAshear(0, 0)
                Dim AshearFound As Boolean = False
                Try
                    For idx = 0 To nwalls
                        For jdx = 0 To nLLoads
                            If DoNotIncludeB(jdx, idx) = False AndAlso ThisAshear(jdx, idx) IsNot Nothing Then
                                If AshearFound Then
                                    AshearMin = Min(AshearMin, CDbl(ThisAshear(jdx, idx)))
                                Else
                                    AshearMin = CDbl(ThisAshear(jdx, idx))
                                    AshearFound = True
                                End If
                            End If
                        Next
                    Next
                Catch ex As Exception
                End Try
            Else
            End If
            Try
                FileClose(25)
            Catch ex As Exception
            End Try
        End Sub

        ''' <summary>
        ''' Same indexed reading as the first routine, but with one shear-reinforcement flag for all
        ''' members. It also takes a DoNotIncludeB mask: masked cells keep their capacity,
        ''' shear-ratio and rebar-ratio values, while kwk still advances past their blocks.
        ''' </summary>
        Sub FILE_ReadDetailedRATfile_WallAllStagesAllowable(ByRef tempDIR As String,
                                                     ByRef jobname As String,
                                                     ByRef STRatioFIC(,) As Double,
                                                     ByRef STRatioFIS(,) As Double,
                                                     ByRef STRatio(,) As Double,
                                                     ByRef CapVL(,) As Double,
                                                     ByRef CapVR(,) As Double,
                                                     ByRef MyU As Integer,
                                                     ByRef MemberHasShearReinforcement As Boolean,
                                                     ByRef STRatioV(,) As Double,
                                                     ByRef MyW As ModMain.Wall,
                                                     ByRef DoNotIncludeB(,) As Boolean,
                                                     ByRef IsCircularB As Boolean)

            'reads the SAP *.RAT file
            Dim ResultLineIndex, SlabNumber As Integer
            Dim SpaceStr, buf As String
            Dim CapMuR As Double
            Dim CapMuL As Double
            Dim CapVI As Double
            Dim CapVJ As Double

            Dim RebarAbs, RebarAtop, RebarAbot As Double
            Dim ThisUnit As UnitConversion = DetermineUnitConvertor(UnitConvert(1), UnitConvert(MyU - 1))
            Dim offsetLoc As Integer = 32
            If IsCircularB Then
                offsetLoc = 19
            End If

            Try
                'This opens the *.rat file data for all loading conditions and reads the results
                FileOpen(25, tempDIR & jobname & ".RAT", OpenMode.Input)

                Dim line, output As String
                Dim EOFREACHED As Boolean = False
                Dim NRlines As Integer = -1
                Dim alllines() As String

                While EOF(25) = 0
                    line = LineInput(25)
                    output = output & line & vbNewLine
                    NRlines = NRlines + 1
                    ReDim Preserve alllines(NRlines)
                    alllines(NRlines) = line
                End While
                FileClose(25)
                If NRlines < 0 Then
                    Exit Try
                End If

                Dim WallIndex, SlabIndexLoc, nLLIndex, LLoadIndex As Integer
                Dim SRWEstart, SRWEend As Integer

                nLLIndex = STRatioFIC.GetUpperBound(0)
                Dim nwalls As Integer = STRatioFIC.GetUpperBound(1)
                ' Reinforced blocks are 11 lines long, with rebar on the fifth line after kwk.
                ' Unreinforced blocks are 7 lines long, with rebar on the third.
                SRWEstart = 5
                SRWEend = 11
                If MemberHasShearReinforcement = False Then
                    SRWEstart = 3  'for SR.W start at 3 and SRW end at 3+WR
                    SRWEend = 7  'SR.W end at 3+Wr
                End If

                Dim kwk As Integer
                ResultLineIndex = 0
                LLoadIndex = 0
                kwk = 1

                For WallIndex = 0 To nwalls
                    For SlabIndexLoc = 0 To nLLIndex

                        CapMuR = 0
                        CapMuL = 0
                        CapVI = 0
                        CapVJ = 0
                        If MemberHasShearReinforcement = False Then
                            Try
                                buf = alllines(kwk + 2).Substring(32, 12)
                                CapMuR = CDbl(buf)
                            Catch ex As Exception
                                CapMuR = 0.0
                            End Try

                        Else

                            'write 1 are the primary results
                            Try
                                buf = alllines(kwk + 2).Substring(offsetLoc, 12)
                                CapMuL = CDbl(buf)

                            Catch ex As Exception
                                CapMuL = 0.0
                            End Try

                            Try
                                buf = alllines(kwk + 3).Substring(offsetLoc, 12)
                                CapVI = CDbl(buf)

                            Catch ex As Exception
                                CapVI = 0.0
                            End Try

                            Try
                                buf = alllines(kwk + 4).Substring(offsetLoc, 12)
                                CapVJ = CDbl(buf)

                            Catch ex As Exception
                                CapVJ = 0.0
                            End Try

                            CapMuR = Min(CapVI, CapVJ)  'used a wide beam so I need to truncate
                            CapMuR = Max(CapMuL, CapMuR)
                        End If

                        ' The capacity is still read for masked cells, but only included cells
                        ' receive it.
                        If DoNotIncludeB(SlabIndexLoc, WallIndex) = False Then
                            CapVL(SlabIndexLoc, WallIndex) = ThisUnit.F * CapMuR / ThisUnit.L / 1000.0
                            CapVR(SlabIndexLoc, WallIndex) = CapVL(SlabIndexLoc, WallIndex)
                        End If

                        ' A capacity left at zero by a failed read gives the 100 fallback.
                        If DoNotIncludeB(SlabIndexLoc, WallIndex) = False Then
                            Try
                                If CapVR(SlabIndexLoc, WallIndex) = 0.0 Then Throw New DivideByZeroException()
                                ' Example: VI 12, VJ -18 and a capacity of 6 give Max(12, 18) / 6
                                ' = 3.
                                STRatioV(SlabIndexLoc, WallIndex) = Math.Max(Math.Abs(MyW.VI(SlabIndexLoc, WallIndex)), Math.Abs(MyW.VJ(SlabIndexLoc, WallIndex))) / CapVR(SlabIndexLoc, WallIndex)
                            Catch ex As Exception
                                STRatioV(SlabIndexLoc, WallIndex) = 100.0
                            End Try
                        End If

                        'Reinforcement stress ratio in the compression zone
                        Try
                            ' SRWEstart is used here as the line offset of the rebar fields, and
                            ' SRWEend below as the block length.
                            buf = alllines(kwk + SRWEstart).Substring(16, 8)
                            RebarAtop = CDbl(buf)
                            buf = alllines(kwk + SRWEstart).Substring(24, 8)
                            RebarAbot = CDbl(buf)
                        Catch ex As Exception
                            RebarAtop = 100.0
                            RebarAbot = 100.0
                        End Try
                        If DoNotIncludeB(SlabIndexLoc, WallIndex) = False Then
                            STRatioFIC(SlabIndexLoc, WallIndex) = RebarAtop
                            STRatioFIS(SlabIndexLoc, WallIndex) = RebarAbot
                        End If

                        ' Advances by the full block length whether or not the cell is masked.
                        kwk = kwk + SRWEend
                    Next
                Next

            Catch ex As Exception
            End Try

            Try
                ' Closes the file when an exception skipped the earlier close. The Try absorbs any
                ' error from closing a number that is already closed.
                FileClose(25)
            Catch ex As Exception
            End Try


        End Sub

    End Class


End Module
