' Condenses per-sample analysis results into per-stage statistics, and then into confidence-level
' values. CALC_StageStatistics is called once per sample index nI. For every stage it reduces the
' wall's nodal moment, displacement and shear arrays to extremes, copies the enabled factors of
' safety (or -1 when a check is off), and takes the peak settlement and the support reactions,
' storing all of it in that stage's STAT(nI) slot. CALC_ConfidenceLevels then walks the stages
' through CALC_StageConfidenceLevels. For each quantity it gathers one value per STAT slot into a
' list and passes it to Calculate_ConfidenceLevels, keeping the upper output for maxima and the
' lower output for minima and factors of safety. When a stage uses springs, samples flagged as
' spring failures are left out of those lists and counted instead.
Partial Module ModMain
    ''' <summary>
    ''' Fills slot nI of every stage's STAT array, so each stage's STAT must already reach index nI,
    ''' and each slot's Rmax/Rmin must reach every support index. Moments and shears are divided by
    ''' MyW.S before storage, and reactions by each support's own S.
    ''' </summary>
    Public Sub CALC_StageStatistics(ByRef ST() As Stage, ByRef MyW As Wall, ByRef SP() As Support, nI As Integer)
        Dim K As Integer
        Dim j As Integer
        Dim ua As Integer
        Dim ub As Integer
        Dim i As Integer
        Dim jMAX As Integer
        Dim MaxVal As Double
        Dim MinVal As Double

        ' A null support array makes GetUpperBound throw. jMAX = -1 then skips the support block,
        ' just as an empty array would.
        Try
            jMAX = SP.GetUpperBound(0)
        Catch ex As System.Exception
            jMAX = -1
        End Try

        For K = 0 To ST.GetUpperBound(0)
            'EI STATISTICAL DIFFERENTIATION
            '--------------------------------------------------------------------------------------------
            MaxVal = 0.0#
            ' Both extremes start at zero, so Mmax is never negative and Mmin never positive.
            ' Example with S = 2 and moments 10 and -30: -M/S gives -5 and 15, so Mmax = 15 and
            ' Mmin = -5. With moments -8 and -12, the values 4 and 6 give Mmax = 6, but Mmin stays
            ' 0.
            MinVal = 0.0#
            For j = 0 To MyW.M.GetUpperBound(0)
                MaxVal = Math.Max(-MyW.M(j, K) / MyW.S, MaxVal)
                MinVal = Math.Min(-MyW.M(j, K) / MyW.S, MinVal)
            Next j
            ST(K).STAT(nI).Mmax = MaxVal
            ST(K).STAT(nI).Mmin = MinVal
            If ST(K).UseSprings = True Then
            End If

            'DISPLACEMENTS
            '--------------------------------------------------------------------------------------------
            MaxVal = 0.0#
            MinVal = 0.0#
            ' The loop runs to the row bound of M, not of dx, so dx needs at least as many rows as
            ' M. The zero start again keeps Dmax >= 0 and Dmin <= 0.
            For j = 0 To MyW.M.GetUpperBound(0)
                MaxVal = Math.Max(MyW.dx(j, K), MaxVal)
                MinVal = Math.Min(MyW.dx(j, K), MinVal)
            Next j
            ST(K).STAT(nI).Dmax = MaxVal
            ST(K).STAT(nI).Dmin = MinVal

            'SHEAR FORCES
            '--------------------------------------------------------------------------------------------
            MaxVal = 0.0#
            MinVal = 0.0#
            ' MinVal is reused here to hold the largest |VI|/S, while MaxVal holds the largest
            ' |VJ|/S, and Vmax is the larger of the two. Example with S = 1, VJ of 3 and -8 and VI
            ' of -5: the loop gives 8 and 5, so Vmax = 8.
            For j = 0 To MyW.M.GetUpperBound(0)
                MaxVal = Math.Max(Math.Abs(MyW.VJ(j, K)) / MyW.S, MaxVal)
                MinVal = Math.Max(Math.Abs(MyW.VI(j, K)) / MyW.S, MinVal)
            Next j
            ST(K).STAT(nI).Vmax = Math.Max(MaxVal, MinVal)

            'CRITICAL FACTORS OF SAFETY
            '------------------------------------------------------------------------------------------
            If ST(K).Use_FS_Embed = True Then
                ST(K).STAT(nI).FSembed = ST(K).ToeFSembed
            Else
                ST(K).STAT(nI).FSembed = -1
            End If
            If ST(K).Use_FS_PAS = True Then
                ST(K).STAT(nI).FSpass = ST(K).ToeFSpas
            Else
                ST(K).STAT(nI).FSpass = -1
            End If

            If ST(K).Use_FS_ROT = True Then
                ST(K).STAT(nI).FSrot = ST(K).ToeFSrot
            Else
                ST(K).STAT(nI).FSrot = -1
            End If

            ' Basal and slope factors need both the request flag and the calculated flag. Slope
            ' also needs FSrotExists; otherwise -1 is stored.
            If ST(K).Calculate_BasalFS = True And ST(K).FS_BasalIsCalculated = True Then
                ST(K).STAT(nI).FSbasal = ST(K).FS_BasalStability
            Else
                ST(K).STAT(nI).FSbasal = -1
            End If

            If ST(K).SlopeStabIsCalculated = True And ST(K).AnalyzeSlopeStability = True Then
                If ST(K).SlopeS.FSrotExists = True Then
                    ST(K).STAT(nI).FSslope = ST(K).SlopeS.FSrot
                Else
                    ST(K).STAT(nI).FSslope = -1
                End If
            Else
                ST(K).STAT(nI).FSslope = -1
            End If

            'SETTLEMENTS
            '------------------------------------------------------------------------------------------
            If ST(K).SETTL_Calculated = True And ST(K).SETTL_Calc = True Then
                ST(K).STAT(nI).Dvmax = 0
                For i = 0 To ST(K).SETTL_dv.GetUpperBound(0)
                    ST(K).STAT(nI).Dvmax = Math.Max(ST(K).STAT(nI).Dvmax, ST(K).SETTL_dv(i))
                Next
            End If
            ' The five factors are logged for every stage of this sample, including any -1
            ' placeholders.
            MyScratch.WriteMSG("        Statistical Embedmened Factor of Safety: FSembed= " & ST(K).STAT(nI).FSembed)
            MyScratch.WriteMSG("        Statistical Passive Factor of Safety: FSpass= " & ST(K).STAT(nI).FSpass)
            MyScratch.WriteMSG("        Statistical Rotation Factor of Safety: FSrot= " & ST(K).STAT(nI).FSrot)
            MyScratch.WriteMSG("        Statistical Basal Factor of Safety: FSbas= " & ST(K).STAT(nI).FSbasal)
            MyScratch.WriteMSG("        Statistical Slope Factor of Safety: FSslope= " & ST(K).STAT(nI).FSslope)

            'SUPPORTS
            '------------------------------------------------------------------------------------------
            If jMAX >= 0 Then
                ' Rmax and Rmin are indexed by the support number j, so each STAT slot's arrays
                ' must reach jMAX.
                For j = 0 To jMAX
                    If SP(j).IsActive(K) = True Then
                        ' Each reaction extreme is taken against zero, so the slot's prior
                        ' contents do not take part. Only supports active at stage K are
                        ' updated; inactive ones keep their previous values.
                        ST(K).STAT(nI).Rmax(j) = Math.Max(0.0#, SP(j).Fx(K)) / SP(j).S
                        ' Example with Fx = -12 and S = 3: Rmax = 0 / 3 = 0 and Rmin = -12 / 3 =
                        ' -4. A reaction is therefore nonzero in at most one of the two arrays.
                        ST(K).STAT(nI).Rmin(j) = Math.Min(0.0#, SP(j).Fx(K)) / SP(j).S

                    End If
                Next j
            End If

            ' The spring outcome is recorded only when stage 0 uses springs, but then it is
            ' recorded for every stage. CALC_StageConfidenceLevels reads these flags to drop
            ' samples when the stage itself uses springs.
            If ST(0).UseSprings = True Then
                If ST(K).SpringIsCalculated = True Then
                    ST(K).STAT(nI).SpringHasFailed = False
                Else
                    ST(K).STAT(nI).SpringHasFailed = True
                End If
            End If
        Next K

    End Sub
    ''' <summary>
    ''' Turns the STAT samples of one stage into confidence values held in
    ''' STAT_ConfidenceParameters. MyN is this stage's index and is used only for support activity.
    ''' Every STAT slot up to its bound is read, so CALC_StageStatistics should have filled each one
    ''' first.
    ''' </summary>
    Public Sub CALC_StageConfidenceLevels(ByVal MyN As Integer, ByRef ST As Stage, ByRef MyW As Wall, ByRef SP() As Support, ByVal MyConf As Double, ByRef DS As DesignSection)
        Dim K As Integer
        Dim j As Integer
        Dim mI As Integer
        Dim jMAX As Integer
        Dim SL() As Double
        Dim ivalF As Integer
        Dim SkippedIndex As Integer
        Dim is_ok As Boolean
        Dim tmp_min As Double
        Dim tmp_max As Double
        Dim ua As Double
        Dim ub As Double
        ' SkippedIndex stays 0 throughout the no-springs branch, so every sample enters each list.
        SkippedIndex = 0

        mI = ST.STAT.GetUpperBound(0)
        ' The confidence reaction arrays are resized to the support count. If SP is null, the
        ' exception is swallowed and those arrays keep their earlier size.
        Try
            jMAX = SP.GetUpperBound(0)
            ReDim ST.STAT_ConfidenceParameters.Rmax(jMAX)
            ReDim ST.STAT_ConfidenceParameters.Rmin(jMAX)
        Catch ex As Exception
        End Try

        ' Without springs, SL holds exactly mI + 1 values, one per sample, and is refilled in
        ' place for each quantity.
        If ST.UseSprings = False Then
            ReDim SL(mI)
            For K = 0 To mI
                SL(K) = ST.STAT(K).Mmax
            Next
            ' Only the outcome of this Mmax call sets SpringHasFailed on the confidence
            ' parameters. The later calls overwrite is_ok without it being stored.
            is_ok = Calculate_ConfidenceLevels(SL, SkippedIndex, MyConf, tmp_max, tmp_min)
            If is_ok = False Then
                ST.STAT_ConfidenceParameters.SpringHasFailed = True
            Else
                ST.STAT_ConfidenceParameters.SpringHasFailed = False
            End If
            ' Maxima keep the upper output tmp_max, and minima the lower output tmp_min.
            ST.STAT_ConfidenceParameters.Mmax = tmp_max

            If ST.UseSprings = True Then
            End If
            For K = 0 To mI
                SL(K) = ST.STAT(K).Mmin
            Next
            is_ok = Calculate_ConfidenceLevels(SL, SkippedIndex, MyConf, tmp_max, tmp_min)
            ST.STAT_ConfidenceParameters.Mmin = tmp_min

            If ST.UseSprings = True Then
            End If
            For K = 0 To mI
                SL(K) = ST.STAT(K).Vmax
            Next
            is_ok = Calculate_ConfidenceLevels(SL, SkippedIndex, MyConf, tmp_max, tmp_min)
            ST.STAT_ConfidenceParameters.Vmax = tmp_max

            For K = 0 To mI
                SL(K) = ST.STAT(K).Dmax
            Next
            is_ok = Calculate_ConfidenceLevels(SL, SkippedIndex, MyConf, tmp_max, tmp_min)
            ST.STAT_ConfidenceParameters.Dmax = tmp_max

            For K = 0 To mI
                SL(K) = ST.STAT(K).Dmin
            Next
            is_ok = Calculate_ConfidenceLevels(SL, SkippedIndex, MyConf, tmp_max, tmp_min)
            ST.STAT_ConfidenceParameters.Dmin = tmp_min
            tmp_max = 0.0#
            tmp_min = 0.0#

            If ST.SETTL_Calculated = True And ST.SETTL_Calc = True Then
                For K = 0 To mI
                    SL(K) = ST.STAT(K).Dvmax
                Next
                is_ok = Calculate_ConfidenceLevels(SL, SkippedIndex, MyConf, tmp_max, tmp_min)
                ST.STAT_ConfidenceParameters.Dvmax = tmp_max
            End If

            ' Factors of safety keep tmp_min, like the minima. Each is computed only when the same
            ' stage flag that kept CALC_StageStatistics from writing -1 is on.
            If ST.Use_FS_Embed = True Then
                For K = 0 To mI
                    SL(K) = ST.STAT(K).FSembed
                Next
                is_ok = Calculate_ConfidenceLevels(SL, SkippedIndex, MyConf, tmp_max, tmp_min)
                ST.STAT_ConfidenceParameters.FSembed = tmp_min
            End If

            If ST.Use_FS_ROT = True Then
                For K = 0 To mI
                    SL(K) = ST.STAT(K).FSrot
                Next
                is_ok = Calculate_ConfidenceLevels(SL, SkippedIndex, MyConf, tmp_max, tmp_min)
                ST.STAT_ConfidenceParameters.FSrot = tmp_min
            End If

            If ST.Use_FS_PAS = True Then
                For K = 0 To mI
                    SL(K) = ST.STAT(K).FSpass
                Next
                is_ok = Calculate_ConfidenceLevels(SL, SkippedIndex, MyConf, tmp_max, tmp_min)
                ST.STAT_ConfidenceParameters.FSpass = tmp_min
            End If

            If ST.Calculate_BasalFS = True And ST.FS_BasalIsCalculated = True Then
                For K = 0 To mI
                    SL(K) = ST.STAT(K).FSbasal
                Next
                is_ok = Calculate_ConfidenceLevels(SL, SkippedIndex, MyConf, tmp_max, tmp_min)
                ST.STAT_ConfidenceParameters.FSbasal = tmp_min
            End If

            If ST.AnalyzeSlopeStability = True And ST.SlopeStabIsCalculated = True Then
                For K = 0 To mI
                    SL(K) = ST.STAT(K).FSslope
                Next
                is_ok = Calculate_ConfidenceLevels(SL, SkippedIndex, MyConf, tmp_max, tmp_min)
                ST.STAT_ConfidenceParameters.FSslope = tmp_min
            End If


            ' The support count comes from DS.Supports, so SP, each STAT slot's Rmax/Rmin and the
            ' confidence arrays must all reach that bound. A null array or an index past a bound
            ' ends the loop through the swallowed exception, leaving the remaining supports
            ' unchanged.
            Try
                jMAX = DS.Supports.GetUpperBound(0)
                For j = 0 To jMAX
                    ' Activity is checked at stage MyN, and supports inactive there keep their
                    ' earlier confidence values.
                    If SP(j).IsActive(MyN) = True Then
                        For K = 0 To mI
                            SL(K) = ST.STAT(K).Rmax(j)
                        Next
                        is_ok = Calculate_ConfidenceLevels(SL, SkippedIndex, MyConf, tmp_max, tmp_min)
                        ST.STAT_ConfidenceParameters.Rmax(j) = tmp_max

                        For K = 0 To mI
                            SL(K) = ST.STAT(K).Rmin(j)
                        Next
                        is_ok = Calculate_ConfidenceLevels(SL, SkippedIndex, MyConf, tmp_max, tmp_min)
                        ST.STAT_ConfidenceParameters.Rmin(j) = tmp_min
                    End If
                Next
            Catch ex As System.Exception
            End Try

        End If

        ' With springs, only samples whose SpringHasFailed flag is False enter SL, and the dropped
        ' ones are counted in SkippedIndex, which goes to Calculate_ConfidenceLevels with the
        ' list.
        If ST.UseSprings = True Then
            ReDim SL(mI)

            ' ivalF starts at -1, so the first kept sample lands at index 0, and ReDim Preserve
            ' grows SL to the kept count. Example: mI = 4 with samples 1 and 3 failed gives SL =
            ' {v0, v2, v4} and SkippedIndex = 2.
            ivalF = -1 : SkippedIndex = 0
            For K = 0 To mI
                If ST.STAT(K).SpringHasFailed = False Then
                    ivalF += 1
                    ReDim Preserve SL(ivalF)
                    SL(ivalF) = ST.STAT(K).Mmax
                Else
                    SkippedIndex += 1
                End If
            Next
            is_ok = Calculate_ConfidenceLevels(SL, SkippedIndex, MyConf, tmp_max, tmp_min)
            If is_ok = False Then
                ST.STAT_ConfidenceParameters.SpringHasFailed = True
            Else
                ST.STAT_ConfidenceParameters.SpringHasFailed = False
            End If
            ST.STAT_ConfidenceParameters.Mmax = tmp_max

            ' SkippedIndex is reset before every gather, so each call sees only its own count. The
            ' per-sample flags are the same for every quantity, so each list comes out the same
            ' length.
            ivalF = -1 : SkippedIndex = 0
            For K = 0 To mI
                If ST.STAT(K).SpringHasFailed = False Then
                    ivalF += 1
                    ReDim Preserve SL(ivalF)
                    SL(ivalF) = ST.STAT(K).Mmin
                Else
                    SkippedIndex += 1
                End If
            Next
            tmp_min = 0.0#
            tmp_max = 0.0#
            ' Unlike the no-springs branch, both outputs are zeroed before each call here.
            is_ok = Calculate_ConfidenceLevels(SL, SkippedIndex, MyConf, tmp_max, tmp_min)
            ST.STAT_ConfidenceParameters.Mmin = tmp_min

            ivalF = -1 : SkippedIndex = 0
            For K = 0 To mI
                If ST.STAT(K).SpringHasFailed = False Then
                    ivalF += 1
                    ReDim Preserve SL(ivalF)
                    SL(ivalF) = ST.STAT(K).Vmax
                Else
                    SkippedIndex += 1
                End If
            Next
            tmp_min = 0.0#
            tmp_max = 0.0#
            is_ok = Calculate_ConfidenceLevels(SL, SkippedIndex, MyConf, tmp_max, tmp_min)
            ST.STAT_ConfidenceParameters.Vmax = tmp_max

            ivalF = -1 : SkippedIndex = 0
            For K = 0 To mI
                If ST.STAT(K).SpringHasFailed = False Then
                    ivalF += 1
                    ReDim Preserve SL(ivalF)
                    SL(ivalF) = ST.STAT(K).Dmax
                Else
                    SkippedIndex += 1
                End If
            Next
            tmp_min = 0.0#
            tmp_max = 0.0#
            is_ok = Calculate_ConfidenceLevels(SL, SkippedIndex, MyConf, tmp_max, tmp_min)
            ST.STAT_ConfidenceParameters.Dmax = tmp_max

            ivalF = -1 : SkippedIndex = 0
            For K = 0 To mI
                If ST.STAT(K).SpringHasFailed = False Then
                    ivalF += 1
                    ReDim Preserve SL(ivalF)
                    SL(ivalF) = ST.STAT(K).Dmin
                Else
                    SkippedIndex += 1
                End If
            Next
            tmp_min = 0.0#
            tmp_max = 0.0#
            is_ok = Calculate_ConfidenceLevels(SL, SkippedIndex, MyConf, tmp_max, tmp_min)
            ST.STAT_ConfidenceParameters.Dmin = tmp_min

            ' Settlement and the factors of safety use the same flags as the no-springs branch,
            ' only with failed samples removed.
            If ST.SETTL_Calc = True And ST.SETTL_Calculated = True Then
                ivalF = -1 : SkippedIndex = 0
                For K = 0 To mI
                    If ST.STAT(K).SpringHasFailed = False Then
                        ivalF += 1
                        ReDim Preserve SL(ivalF)
                        SL(ivalF) = ST.STAT(K).Dvmax
                    Else
                        SkippedIndex += 1
                    End If
                Next
                tmp_min = 0.0#
                tmp_max = 0.0#
                is_ok = Calculate_ConfidenceLevels(SL, SkippedIndex, MyConf, tmp_max, tmp_min)
                ST.STAT_ConfidenceParameters.Dvmax = tmp_max
            End If

            If ST.Use_FS_Embed = True Then
                ivalF = -1 : SkippedIndex = 0
                For K = 0 To mI
                    If ST.STAT(K).SpringHasFailed = False Then
                        ivalF += 1
                        ReDim Preserve SL(ivalF)
                        SL(ivalF) = ST.STAT(K).FSembed
                    Else
                        SkippedIndex += 1
                    End If
                Next
                tmp_min = 0.0#
                tmp_max = 0.0#
                is_ok = Calculate_ConfidenceLevels(SL, SkippedIndex, MyConf, tmp_max, tmp_min)
                ST.STAT_ConfidenceParameters.FSembed = tmp_min
            End If

            If ST.Use_FS_ROT = True Then
                ivalF = -1 : SkippedIndex = 0
                For K = 0 To mI
                    If ST.STAT(K).SpringHasFailed = False Then
                        ivalF += 1
                        ReDim Preserve SL(ivalF)
                        SL(ivalF) = ST.STAT(K).FSrot
                    Else
                        SkippedIndex += 1
                    End If
                Next
                tmp_min = 0.0#
                tmp_max = 0.0#
                is_ok = Calculate_ConfidenceLevels(SL, SkippedIndex, MyConf, tmp_max, tmp_min)
                ST.STAT_ConfidenceParameters.FSrot = tmp_min
            End If

            If ST.Use_FS_PAS = True Then
                ivalF = -1 : SkippedIndex = 0
                For K = 0 To mI
                    If ST.STAT(K).SpringHasFailed = False Then
                        ivalF += 1
                        ReDim Preserve SL(ivalF)
                        SL(ivalF) = ST.STAT(K).FSpass
                    Else
                        SkippedIndex += 1
                    End If
                Next
                tmp_min = 0.0#
                tmp_max = 0.0#
                is_ok = Calculate_ConfidenceLevels(SL, SkippedIndex, MyConf, tmp_max, tmp_min)
                ST.STAT_ConfidenceParameters.FSpass = tmp_min
            End If

            If ST.Calculate_BasalFS = True And ST.FS_BasalIsCalculated = True Then
                ivalF = -1 : SkippedIndex = 0
                For K = 0 To mI
                    If ST.STAT(K).SpringHasFailed = False Then
                        ivalF += 1
                        ReDim Preserve SL(ivalF)
                        SL(ivalF) = ST.STAT(K).FSbasal
                    Else
                        SkippedIndex += 1
                    End If
                Next
                tmp_min = 0.0#
                tmp_max = 0.0#
                is_ok = Calculate_ConfidenceLevels(SL, SkippedIndex, MyConf, tmp_max, tmp_min)
                ST.STAT_ConfidenceParameters.FSbasal = tmp_min
            End If

            If ST.AnalyzeSlopeStability = True And ST.SlopeStabIsCalculated = True Then
                ivalF = -1 : SkippedIndex = 0
                For K = 0 To mI
                    If ST.STAT(K).SpringHasFailed = False Then
                        ivalF += 1
                        ReDim Preserve SL(ivalF)
                        SL(ivalF) = ST.STAT(K).FSslope
                    Else
                        SkippedIndex += 1
                    End If
                Next
                tmp_min = 0.0#
                tmp_max = 0.0#
                is_ok = Calculate_ConfidenceLevels(SL, SkippedIndex, MyConf, tmp_max, tmp_min)
                ST.STAT_ConfidenceParameters.FSslope = tmp_min
            End If

            Try
                ' The same bound rules as the no-springs support block apply. Any exception here
                ' also leaves the later supports untouched.
                jMAX = DS.Supports.GetUpperBound(0)
                For j = 0 To jMAX
                    If SP(j).IsActive(MyN) = True Then
                        ' Both reaction lists are regathered for each active support, each with
                        ' its own skip count.
                        ivalF = -1 : SkippedIndex = 0
                        For K = 0 To mI
                            If ST.STAT(K).SpringHasFailed = False Then
                                ivalF += 1
                                ReDim Preserve SL(ivalF)
                                SL(ivalF) = ST.STAT(K).Rmax(j)
                            Else
                                SkippedIndex += 1
                            End If
                        Next
                        tmp_min = 0.0#
                        tmp_max = 0.0#
                        is_ok = Calculate_ConfidenceLevels(SL, SkippedIndex, MyConf, tmp_max, tmp_min)
                        ST.STAT_ConfidenceParameters.Rmax(j) = tmp_max

                        ivalF = -1 : SkippedIndex = 0
                        For K = 0 To mI
                            If ST.STAT(K).SpringHasFailed = False Then
                                ivalF += 1
                                ReDim Preserve SL(ivalF)
                                SL(ivalF) = ST.STAT(K).Rmin(j)
                            Else
                                SkippedIndex += 1
                            End If
                        Next
                        tmp_min = 0.0#
                        tmp_max = 0.0#
                        is_ok = Calculate_ConfidenceLevels(SL, SkippedIndex, MyConf, tmp_max, tmp_min)
                        ST.STAT_ConfidenceParameters.Rmin(j) = tmp_min
                    End If
                Next
            Catch ex As System.Exception
            End Try

        End If

    End Sub
    ''' <summary>
    ''' Runs CALC_StageConfidenceLevels once per stage, passing the stage's position as MyN. ST(K)
    ''' is passed ByRef, so the results are written into that array element itself.
    ''' </summary>
    Public Sub CALC_ConfidenceLevels(ByRef ST() As Stage, ByRef MyW As Wall, ByRef SP() As Support, ByVal MyConf As Double, ByRef DS As DesignSection)
        Dim K As Integer
        Dim MaxStage As Integer
        MaxStage = ST.GetUpperBound(0)
        For K = 0 To MaxStage
            CALC_StageConfidenceLevels(K, ST(K), MyW, SP, MyConf, DS)
        Next
    End Sub
End Module
