' Reads the `.RAT` result file named by `tempDIR` and `jobname`, which is laid out as fixed-width
' text, and copies its numbers into the caller's members. These are shear capacities and stress or
' ratio checks, for wall piers, slabs and supports, by stage. Most readers load the whole file
' into a line array and index it by block offsets. The plain slab reader instead pulls lines one
' after another through `ReadFileLineAndResetN`. Fields that cannot be parsed fall back to
' defaults rather than raising: ratios become 100 and capacities become 0. Each reader opens and
' closes file number 25 itself, so two of them must not run at once. The last two routines fill
' the wall's allowable moments stage by stage.
Imports CBIOS4NET
Partial Module MOD_Caver

    Partial Public Class CaverConcrete
        ''' <summary>
        ''' For each pier, and each stage within it, reads one block of lines starting at index
        ''' `SWR1` and fills the shear capacity, the shear ratio and the two stress ratios.
        ''' `STRatioFIC` sets both loop bounds, so every output array must have at least its shape.
        ''' The file must list each pier's stages one after another, in pier order.
        ''' </summary>
        Sub FILE_ReadDetailedRATfile_WallElementAllStagesAllowable(ByRef tempDIR As String, ByRef jobname As String, ByRef STRatioFIC(,) As Double, ByRef STRatioFIS(,) As Double, ByRef STRatio(,) As Double, ByRef CapVL(,) As Double, ByRef CapVR(,) As Double, ByRef MyU As Integer, ByRef MemberHasShearReinforcement() As Boolean, ByRef STRatioV(,) As Double, ByRef MyW As WallElement, ByRef SlabIndex() As Integer, ByRef IsCircularB() As Boolean)
            Dim it, kk, slabI, jt As Integer
            Dim str1, LineString() As String
            Dim str2, strFIS As String
            Dim rowst, rowbot As Double
            Dim Apunch, Vrod, TenseConcreteLimit, BottomDL As Double
            Dim myProps As UnitConversion
            ' Converts from unit system 1 to the caller's system; `MyU - 1` must be a valid index
            ' into `UnitConvert`.
            myProps = DetermineUnitConvertor(UnitConvert(1), UnitConvert(MyU - 1))
            Dim LengthSpace As Integer
            LengthSpace = 32 'dummy filler
            Try
                ' If the file cannot be opened, the outer `Catch` swallows the error and every
                ' output array keeps its incoming values.
                FileOpen(25, tempDIR & jobname & ".RAT", OpenMode.Input)
                Dim linstr As String
                Dim inwall As Boolean = False
                kk = -1
                Do Until EOF(25)
                    linstr = LineInput(25)
                    str1 = str1 + linstr + vbCrLf
                    kk += 1
                    ReDim Preserve LineString(kk)
                    LineString(kk) = linstr
                Loop
                FileClose(25)
                ' An empty file leaves every output untouched.
                If kk < 0 Then GoTo LinearOut

                Dim Index0, Index1, NumPiers As Integer
                ' Dimension 0 of the ratio arrays counts stages and dimension 1 counts piers; both
                ' bounds are inclusive upper bounds, not counts.
                Dim NumStages As Integer = STRatioFIC.GetUpperBound(0)
                NumPiers = STRatioFIC.GetUpperBound(1)
                Dim SWR1, rowS, FlVar As Integer
                ' Block layout without shear reinforcement: capacity at offset 2, ratios at offset
                ' 3, 7 lines per block. With shear reinforcement: three capacities at offsets 2–4,
                ' ratios at offset 5, 11 lines per block.
                Dim SWPier As Integer = 3 'start of each pier
                Dim FlVarHe As Integer = 7
                Dim SWRowV As Integer = 5
                Dim FlVarV As Integer = 11

                Index0 = 0
                Index1 = 0
                ' Index 0 is skipped, so the first block starts at line index 1 and the offsets
                ' accumulate across both loops. For example, without reinforcement the blocks
                ' start at 1, 8, 15 and so on.
                SWR1 = 1
                For it = 0 To NumPiers 'piers along wall
                    ' The reinforcement flag is looked up through `SlabIndex`, so each pier takes
                    ' the block size of its mapped member; a wrong mapping shifts every later
                    ' block.
                    jt = SlabIndex(it)
                    LengthSpace = 32 'dummy filler
                    ' Circular sections put the three reinforced capacity fields at column 19
                    ' instead of 32.
                    If IsCircularB(it) Then LengthSpace = 19
                    For slabI = 0 To NumStages 'one level/stage at a time
                        If MemberHasShearReinforcement(jt) = False Then
                            rowS = SWPier
                            FlVar = FlVarHe
                        Else
                            rowS = SWRowV
                            FlVar = FlVarV
                        End If
                        BottomDL = 0.0
                        TenseConcreteLimit = 0.0
                        Vrod = 0.0
                        Apunch = 0.0
                        If MemberHasShearReinforcement(jt) = False Then
                            Try
                                str2 = LineString(SWR1 + 2).Substring(32, 12)
                                ' A missing line or a non-numeric field gives zero capacity, which
                                ' later forces a shear ratio of 100.
                                BottomDL = CDbl(str2)
                            Catch ex As Exception
                                BottomDL = 0.0
                            End Try
                        Else
                            Try
                                str2 = LineString(SWR1 + 2).Substring(LengthSpace, 12)
                                TenseConcreteLimit = CDbl(str2)
                            Catch ex As Exception
                                TenseConcreteLimit = 0.0
                            End Try
                            Try
                                str2 = LineString(SWR1 + 3).Substring(LengthSpace, 12)
                                Vrod = CDbl(str2)
                            Catch ex As Exception
                                Vrod = 0.0
                            End Try
                            Try
                                str2 = LineString(SWR1 + 4).Substring(LengthSpace, 12)
                                Apunch = CDbl(str2)
                            Catch ex As Exception
                                Apunch = 0.0
                            End Try
                            ' The governing capacity is `max(TenseConcreteLimit, min(Vrod,
                            ' Apunch))`. With values 50, 80 and 60 it is 60; if
                            ' `TenseConcreteLimit` were 70 it would be 70.
                            BottomDL = Math.Min(Vrod, Apunch)
                            BottomDL = Math.Max(TenseConcreteLimit, BottomDL)
                        End If
                        ' The capacity is scaled by the force and length factors and divided by
                        ' 1000. Left and right capacities are always equal here.
                        CapVL(slabI, it) = myProps.F * BottomDL / myProps.L / 1000
                        CapVR(slabI, it) = CapVL(slabI, it)
                        Try
                            ' A zero capacity is routed into the `Catch` so the ratio becomes 100
                            ' instead of infinity or `NaN`.
                            If CapVR(slabI, it) = 0.0 Then Throw New DivideByZeroException()
                            ' The ratio uses the larger absolute end shear of the wall element for
                            ' that stage and pier.
                            STRatioV(slabI, it) = Math.Max(Math.Abs(MyW.VI(slabI, it)), Math.Abs(MyW.VJ(slabI, it))) / CapVR(slabI, it)
                        Catch
                            STRatioV(slabI, it) = 100.0
                        End Try
                        Try
                            ' Both stress ratios come from one line, in columns 16–23 and 24–31.
                            ' If either parse fails, both become 100.
                            str2 = LineString(SWR1 + rowS).Substring(16, 8)
                            rowst = CDbl(str2)
                            strFIS = LineString(SWR1 + rowS).Substring(24, 8)
                            rowbot = CDbl(strFIS)
                        Catch ex As Exception
                            rowst = 100.0
                            rowbot = 100.0
                        End Try
                        STRatioFIC(slabI, it) = rowst
                        STRatioFIS(slabI, it) = rowbot
                        ' Advances past the whole block, so a block size that does not match the
                        ' file shifts every later pier and stage.
                        SWR1 = SWR1 + FlVar
                    Next
                Next
            Catch
            End Try
LinearOut:
            Try
                ' The file is normally already closed by this point; this guarded close covers the
                ' early exit and the error paths.
                FileClose(25)
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Reads the slab blocks in file order through `ReadFileLineAndResetN` rather than by
        ''' index, so the sequence of calls inside each branch defines the layout. Adding or
        ''' dropping a call misaligns every later slab. With shear reinforcement it also returns the
        ''' smallest reinforcement area over all slabs in `AshearMin`.
        ''' </summary>
        Sub FILE_ReadDetailedRATfile_Slab(ByRef tempDIR As String, ByRef jobname As String, ByRef BC() As MOD_Concrete.Concrete_Check, ByRef MyU As Integer, ByRef MemberHasShearReinforcement As Boolean, ByRef AshearMin As Double)
            Dim it, jj, N As Integer
            Dim str1, LineString As String
            Dim str2 As String
            Dim rowst, stress_left, rowbot, rowmid2, capacity_left, rowmid, reinf_left As Double
            Dim myProps As UnitConversion
            ' `MyU - 1` must be a valid index into `UnitConvert`.
            myProps = DetermineUnitConvertor(UnitConvert(1), UnitConvert(MyU - 1))
            Dim INDEX, INDEX1, SWR1, num_slab, ColX As Integer
            Dim reinf_temp() As Double
            Try
                FileOpen(25, tempDIR & jobname & ".RAT", OpenMode.Input)
                Dim inwall As Boolean = False

                ' This is an inclusive upper bound, so the loop below runs `num_slab + 1` times.
                num_slab = BC.GetUpperBound(0) 'number of slabs
                SWR1 = 0
                ReDim reinf_temp(num_slab)
                Dim loadcase As Integer = 7
                Dim LineStep As Integer = 15
                If Not MemberHasShearReinforcement Then
                    loadcase = 4
                    LineStep = 9
                End If
                ' This call is made once before the slab loop, ahead of the first slab's lines.
                ReadFileLineAndResetN(LineString, 25, N, 1)
                INDEX = 0
                INDEX1 = 0
                ColX = 1
                For it = 0 To num_slab
                    rowmid = 0.0
                    capacity_left = 0.0
                    rowmid2 = 0.0
                    rowbot = 0.0
                    If Not MemberHasShearReinforcement Then
                        ' Without reinforcement, the first field read feeds both the vertical and
                        ' the X stress checks.
                        Try
                            ReadFileLineAndResetN(str2, 25, N, 1)
                            str1 = str2.Substring(16, 8)
                            stress_left = CDbl(str1)
                        Catch
                            stress_left = 100.0
                        End Try
                        BC(it).StressCheckV = stress_left
                        BC(it).StressCheckVX = stress_left
                        Try
                            ReadFileLineAndResetN(str2, 25, N)
                            str1 = str2.Substring(32, 12)
                            rowmid = CDbl(str1)
                        Catch
                            rowmid = 0.0
                        End Try
                        ' Converted the same way as the wall capacity: force factor over length
                        ' factor, divided by 1000.
                        BC(it).VcapX = myProps.F * rowmid / myProps.L / 1000
                        Try
                            ReadFileLineAndResetN(str2, 25, N)
                            str1 = str2.Substring(16, 8)
                            rowst = CDbl(str1)
                            ' The reinforcement area in columns 32–39 is converted by the
                            ' area-per-length factors. It is kept per slab so the minimum can be
                            ' taken after the loop.
                            str1 = str2.Substring(32, 8)
                            reinf_left = CDbl(str1)
                            reinf_left = reinf_left * myProps.A / myProps.L
                        Catch
                            rowst = 100.0
                        End Try
                        BC(it).StressCheck = rowst
                        reinf_temp(it) = reinf_left
                        ' This call is made after the slab's fields and before the next slab's
                        ' lines.
                        ReadFileLineAndResetN(str2, 25, N, 4)
                    Else
                        Try
                            ReadFileLineAndResetN(str2, 25, N, 2)
                            str1 = str2.Substring(32, 12)
                            capacity_left = CDbl(str1)
                        Catch
                            capacity_left = 0.0
                        End Try
                        Try
                            ReadFileLineAndResetN(str2, 25, N)
                            str1 = str2.Substring(32, 12)
                            rowmid2 = CDbl(str1)
                        Catch
                            rowmid2 = 0.0
                        End Try
                        Try
                            ReadFileLineAndResetN(str2, 25, N)
                            str1 = str2.Substring(32, 12)
                            rowbot = CDbl(str1)
                        Catch
                            rowbot = 0.0
                        End Try
                        ' Same governing rule as the wall reader: the larger of the first capacity
                        ' and the smaller of the other two. For example, 40, 90 and 70 give 70.
                        rowmid = Math.Min(rowmid2, rowbot)
                        rowmid = Math.Max(capacity_left, rowmid)
                        BC(it).VcapX = myProps.F * rowmid / myProps.L / 1000
                        Try
                            ReadFileLineAndResetN(str2, 25, N)
                            str1 = str2.Substring(16, 8)
                            stress_left = CDbl(str1)
                        Catch
                            stress_left = 100.0
                        End Try
                        BC(it).StressCheckVX = stress_left
                        Try
                            ReadFileLineAndResetN(str2, 25, N)
                            str1 = str2.Substring(16, 8)
                            rowst = CDbl(str1)
                            str1 = str2.Substring(32, 8)
                            reinf_left = CDbl(str1)
                            reinf_left = reinf_left * myProps.A / myProps.L
                        Catch
                            rowst = 100.0
                        End Try
                        BC(it).StressCheck = rowst
                        reinf_temp(it) = reinf_left
                        ' This trailing call is made before the next slab's block.
                        ReadFileLineAndResetN(str2, 25, N, 7)
                    End If
                    ColX = ColX + LineStep
                Next
            Catch
            End Try
            ' `AshearMin` is only assigned when the member has shear reinforcement; otherwise the
            ' caller's value is kept.
            If MemberHasShearReinforcement Then
                AshearMin = reinf_temp(0)
                Try
                    For jj = 0 To num_slab
                        ' Takes the minimum area over all slabs. An index error ends the scan
                        ' silently and keeps the minimum found so far.
                        AshearMin = Math.Min(AshearMin, reinf_temp(jj))
                    Next
                Catch
                End Try
            End If
            Try
                FileClose(25)
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Same block layout as the wall element reader, with one block per slab. The capacity
        ''' fields are always at column 32. The shear ratio is computed from each slab's load `Vx`
        ''' instead of being read from the file. `MyL` must have an entry for every index of `BC`.
        ''' </summary>
        Sub FILE_ReadDetailedRATfile_SlabAllowable(ByRef tempDIR As String, ByRef jobname As String, ByRef BC() As MOD_Concrete.Concrete_Check, ByRef MyU As Integer, ByRef MemberHasShearReinforcement As Boolean, ByRef MyL() As BeamLoad)
            Dim it, kk As Integer
            Dim str1, LineString() As String
            Dim str2, strFIS As String
            Dim FIC, FIS, rowbot, rowmid2, rowst, rowmid As Double
            Dim myProps As UnitConversion
            ' `MyU - 1` must be a valid index into `UnitConvert`.
            myProps = DetermineUnitConvertor(UnitConvert(1), UnitConvert(MyU - 1))
            Dim inwall As Boolean
            Dim SWR1, INDEX As Integer

            Try
                FileOpen(25, tempDIR & jobname & ".RAT", OpenMode.Input)
                inwall = False
                kk = -1
                Do Until EOF(25)
                    Dim linstr = LineInput(25)
                    str1 = str1 + linstr + vbCrLf
                    kk = kk + 1
                    ReDim Preserve LineString(kk)
                    LineString(kk) = linstr
                Loop
                FileClose(25)
                If kk < 0 Then GoTo LinearOut

                Dim num_slab = BC.GetUpperBound(0)
                Dim ColX, SWRow2, FlVar As Integer
                Dim SWRow1 As Integer = 3
                Dim FlVarHe As Integer = 7
                Dim SWRowV As Integer = 5
                Dim FlVarV As Integer = 11
                ' Blocks start at line index 1 and advance by 7 lines without reinforcement or 11
                ' lines with it.
                SWR1 = 0
                INDEX = 0
                ColX = 1
                For it = 0 To num_slab
                    If Not MemberHasShearReinforcement Then
                        SWRow2 = SWRow1
                        FlVar = FlVarHe
                    Else
                        SWRow2 = SWRowV
                        FlVar = FlVarV
                    End If

                    rowmid = 0.0
                    rowst = 0.0
                    rowmid2 = 0.0
                    rowbot = 0.0

                    If Not MemberHasShearReinforcement Then
                        Try
                            ' A failed parse gives zero capacity, which then yields a shear ratio
                            ' of 100.
                            str2 = LineString(ColX + 2).Substring(32, 12)
                            rowmid = CDbl(str2)
                        Catch
                            rowmid = 0.0
                        End Try
                    Else
                        Try
                            str2 = LineString(ColX + 2).Substring(32, 12)
                            rowst = CDbl(str2)
                        Catch
                            rowst = 0.0
                        End Try
                        Try
                            str2 = LineString(ColX + 3).Substring(32, 12)
                            rowmid2 = CDbl(str2)
                        Catch
                            rowmid2 = 0.0
                        End Try
                        Try
                            str2 = LineString(ColX + 4).Substring(32, 12)
                            rowbot = CDbl(str2)
                        Catch
                            rowbot = 0.0
                        End Try
                        ' Governing capacity is `max(rowst, min(rowmid2, rowbot))`, the same rule
                        ' as in the other readers.
                        rowmid = Math.Min(rowmid2, rowbot)
                        rowmid = Math.Max(rowst, rowmid)
                    End If
                    BC(it).VcapX = myProps.F * rowmid / myProps.L / 1000
                    Try
                        ' A zero capacity goes to the `Catch` so the ratio becomes 100.
                        If BC(it).VcapX = 0.0 Then Throw New DivideByZeroException()
                        BC(it).StressCheckVX = Math.Abs(MyL(it).Vx) / BC(it).VcapX
                    Catch
                        BC(it).StressCheckVX = 100.0
                    End Try
                    Try
                        ' Both stress ratios are read from the line at offset 3 or 5, in columns
                        ' 16–23 and 24–31; if either parse fails, both become 100.
                        str2 = LineString(ColX + SWRow2).Substring(16, 8)
                        FIC = CDbl(str2)
                        strFIS = LineString(ColX + SWRow2).Substring(24, 8)
                        FIS = CDbl(strFIS)
                    Catch
                        FIC = 100.0
                        FIS = 100.0
                    End Try
                    BC(it).FIC = FIC
                    BC(it).FIS = FIS

                    ' Moves `ColX` to the next slab's block; a block size that does not match the
                    ' file misaligns every slab after it.
                    ColX = ColX + FlVar
                Next
            Catch
            End Try
LinearOut:
            Try
                FileClose(25)
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Reads one support ratio from columns 16–23 of line index 5, the first block's offset 4.
        ''' It gives 100 if the field cannot be parsed and leaves `STRatio` unchanged if the file is
        ''' empty or cannot be opened.
        ''' </summary>
        Sub ReadDetailedRATfile_SupportOneStage(ByRef tempDIR As String, ByRef jobname As String, ByRef STRatio As Double)
            Dim kk As Integer
            Dim str1, LineString() As String
            Dim str2 As String
            Dim rowst As Double
            Dim linstr As String
            Dim inwall As Boolean

            Try
                FileOpen(25, tempDIR & jobname & ".RAT", OpenMode.Input)
                inwall = False
                kk = -1
                Do Until EOF(25)
                    linstr = LineInput(25)
                    str1 = str1 + linstr + vbCrLf
                    kk += 1
                    ReDim Preserve LineString(kk)
                    LineString(kk) = linstr
                Loop
                FileClose(25)
                If kk < 0 Then GoTo LinearOut

                Dim ColX As Integer = 0 + 1
                Try
                    ' Line index 5 is offset 4 within the block that starts at index 1.
                    str2 = LineString(ColX + 4).Substring(16, 8)
                    rowst = CDbl(str2)
                Catch
                    rowst = 100.0
                End Try
                STRatio = rowst
                ColX = ColX + 9
            Catch
            End Try
LinearOut:
            Try
                FileClose(25)
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Fills one ratio per stage of the support. Only active stages use a 9-line block, so the
        ''' file holds blocks for active stages alone. For example, `IsActive = {False, True, True}`
        ''' gives `{0, index 5, index 14}`.
        ''' </summary>
        Sub ReadDetailedRATfile_SupportAllStages(ByRef tempDIR As String, ByRef jobname As String, ByRef STRatio() As Double, ByRef MySP As Support)
            Dim jj, kk As Integer
            Dim str1, LineString() As String
            Dim str2 As String
            Dim rowst As Double
            Dim linstr As String
            Dim inwall As Boolean
            Try
                FileOpen(25, tempDIR & jobname & ".RAT", OpenMode.Input)
                inwall = False
                kk = -1
                Do Until EOF(25)
                    linstr = LineInput(25)
                    str1 = str1 + linstr + vbCrLf
                    kk += 1
                    ReDim Preserve LineString(kk)
                    LineString(kk) = linstr
                Loop
                FileClose(25)
                If kk < 0 Then GoTo LinearOut

                Dim ColX As Integer = 0 + 1
                ' `STRatio` must be at least as long as `IsActive`.
                For jj = 0 To MySP.IsActive.GetUpperBound(0)
                    rowst = 0.0
                    If MySP.IsActive(jj) Then
                        Try
                            str2 = LineString(ColX + 4).Substring(16, 8)
                            rowst = CDbl(str2)
                        Catch
                            rowst = 100.0
                        End Try
                        ' The offset advances only for active stages, which keeps the file blocks
                        ' aligned with the active stages.
                        ColX = ColX + 9
                    End If
                    ' An inactive stage gets 0, not the 100 used for a failed parse.
                    STRatio(jj) = rowst
                Next
            Catch
            End Try
LinearOut:
            Try
                FileClose(25)
            Catch
            End Try
        End Sub

        ''' <summary>
        ''' Recomputes allowable moments for every stage, that is, every column of `MultL`. The
        ''' extra `True` argument is passed only when the wall has more than one diaphragm and uses
        ''' multiple slabs. An exception stops the loop, leaving later stages unchanged.
        ''' </summary>
        Sub WallAllowableMoments_STRChecksAllStages(ByRef MyW As Wall)
            Dim ii As Integer
            If MyW.Diaphragm.GetUpperBound(0) > 0 And MyW.UseMultipleSlabs Then
                Try
                    For ii = 0 To MyW.MultL.GetUpperBound(1)
                        WallAllowableMoments_STRChecksStage(MyW, ii, True)
                    Next
                Catch
                End Try
            Else
                Try
                    For ii = 0 To MyW.MultL.GetUpperBound(1)
                        WallAllowableMoments_STRChecksStage(MyW, ii)
                    Next
                Catch
                End Try
            End If

        End Sub

        Sub WallAllowableMoments_STRChecksStage(ByRef MyW As Wall, ByRef iST As Integer)
            ' Declared as `Object` so they can be passed to
            ' `DetermineAllowableMomentsFromEnvelope`. If that first call fails they stay
            ' `Nothing`, which converts to 0 when assigned to `Double`.
            Dim CM, TM As Object
            Try
                ' The moments at zero axial load are computed once per stage and reused for every
                ' row whose `P` is exactly zero.
                Call DetermineAllowableMomentsFromEnvelope(MyW.Diaphragm(0), CM, TM, 0.0, True) ' use the first slab. Does not matter which slab as it is the same everywhere but the last stage
            Catch
            End Try
            Dim ii As Integer
            Dim ML, MR As Double
            Try
                ' Rows are dimension 0 of `MultL`; `iST` selects the stage column.
                For ii = 0 To MyW.MultL.GetUpperBound(0)
                    ' Flagged rows keep whatever `MultL` and `MultR` already hold.
                    If MyW.DoNotUseBaseWall(ii, iST) Then
                        'use previously set allowables
                    Else

                        If MyW.P(ii, iST) = 0.0 Then
                            ' At zero axial load the left allowable takes `TM` and the right takes
                            ' `CM`. This matches the argument order of the axial call below, where
                            ' `MR` sits in `CM`'s position and `ML` in `TM`'s.
                            ML = TM
                            MR = CM
                        Else
                            Try
                                ' Nonzero axial load needs its own envelope lookup, and the result
                                ' is written directly into `MR` and `ML`.
                                DetermineAllowableMomentsFromEnvelope(MyW.Diaphragm(0), MR, ML, MyW.P(ii, iST), True)
                            Catch
                                ' A failed lookup gives zero allowables for that row rather than
                                ' keeping the previous row's values.
                                ML = 0.0
                                MR = 0.0
                            End Try
                        End If
                        MyW.MultL(ii, iST) = ML
                        MyW.MultR(ii, iST) = MR
                    End If
                Next
            Catch
            End Try

        End Sub

    End Class

End Module
