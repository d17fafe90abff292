Imports System.Drawing.Printing
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraPrinting
Imports System.Runtime.InteropServices.Marshal

Partial Module ModMain


    ''' <summary>
    ''' Applies the soil changes in SL to the spring parameters of MyW for every stage, in place.
    ''' Friction changes run first, then cohesion, then the drained/undrained flags, then the Su
    ''' strengths for clay, then the VAR 9 and VAR 8 strength overrides. Each later pass can
    ''' overwrite what an earlier one wrote, so the order of the passes matters.
    ''' </summary>
    Public Sub MODIFY_WALLsprings_Change(ByRef MyW As Wall, ByRef SL() As MOD_PARATIE.SOIL_CHANGE, ByRef ST() As Stage, ByRef MyU As Integer, ByRef MySoils() As Soil, ByRef MyI As MODprojectInfo.ProjectInformation)

        ' k, j and i are reused as loop counters across the passes. Every pass restarts them in
        ' its own For statement, so no value carries from one pass into the next.
        Dim k As Integer
        Dim j As Integer
        Dim i As Integer

        Dim m As Integer
        Dim d, m0, m1, m2, m3 As Integer
        Dim e As Integer
        ' ISCLAY_I and ISCLAY_J hold one flag per point, indices 0 to Nd, so Nd is the last point
        ' index rather than a count. They are filled from the soils of the SpLI and SpLJ springs
        ' only, and that same flag then governs the matching SpRI or SpRJ spring.
        Dim ISCLAY_I(MyW.Nd) As Boolean
        Dim ISCLAY_J(MyW.Nd) As Boolean


        ' Every pass edits MyW in place through ByRef, so an exception part way through leaves the
        ' wall holding the writes made before it.
        Try
            m2 = SL.GetUpperBound(0)
            ' An empty SL has an upper bound of -1, so the wall is left untouched when there is
            ' nothing to apply.
            If m2 < 0 Then Exit Sub
            ' The length of IsActive on the first spring sets the stage count. Every per-stage
            ' array below is sized to m3, so ST must hold at least m3 + 1 stages.
            m3 = MyW.SpLI(0).IsActive.GetUpperBound(0)
            ' XU holds one direction per stage: -1 when the left surface ends higher, 1 when the
            ' right surface starts higher, 0 when they are level. Every pass below chooses the
            ' side to write from XU at the stage being changed.
            Dim XU(m3) As Integer
            Dim v As Double
            Dim hu1 As Double
            Dim hu2 As Double
            Dim hu As Double
            ' Fe holds a spring angle while the other spring of the pair is written, so that the
            ' held angle can be put back afterwards.
            Dim Fe As Double
            ' Ifact is the scaled user strength of one VAR 9 or VAR 8 change. It is computed once
            ' per change and written unchanged to every matching spring and stage.
            Dim Ifact As Double
            Dim cf As Double = 1000
            Dim Su(,) As Double
            Dim Sv(,) As Double
            ' The Undrained flags decide the parameters of the SpL springs and the SuUndrained
            ' flags those of the SpR springs. All of them start False, which means drained.
            Dim UndrainedI(MyW.Nd, m3) As Boolean
            Dim UndrainedJ(MyW.Nd, m3) As Boolean
            ' The four flag arrays are filled by the stage-mode pass and the VAR 11/12 pass, then
            ' read by the Su pass and the VAR 9 and VAR 8 passes, so the strengths follow the
            ' flags as they stand after the overrides.
            Dim SuUndrainedI(MyW.Nd, m3) As Boolean
            Dim SuUndrainedJ(MyW.Nd, m3) As Boolean
            ' Every strength written by this routine (c, Su, and user values) is multiplied by
            ' ConvC. The value 1000 above never takes effect.
            cf = MyI.ConvC
            ' tUndrained carries the target flag of one VAR 11 or VAR 12 change: False for 11,
            ' True for 12. It is set at the top of each such change, so a value left from an
            ' earlier change is never used.
            Dim tUndrained As Boolean



            '------------------------------------------------------------
            'individua gli stages undrained
            '------------------------------------------------------------
            For k = 0 To m3

                ' Compares the last point of SurfaceL with the first point of SurfaceR for each
                ' stage. Both arrays must be non-empty.
                hu1 = ST(k).SurfaceL(ST(k).SurfaceL.GetUpperBound(0)).Y
                hu2 = ST(k).SurfaceR(0).Y
                ' For example, hu1 = -2 and hu2 = -6 puts the left side higher, so XU = -1. Equal
                ' heights give 0, which later changes both springs of a pair.
                If hu1 > hu2 Then
                    XU(k) = -1  'sInistra
                ElseIf hu1 < hu2 Then
                    XU(k) = 1   'desTra
                Else
                    XU(k) = 0
                End If

            Next k


            '------------------------------------------------------------
            ' verifica se i soil nel punto considerato sono undrained
            '------------------------------------------------------------
            For i = 0 To MyW.Nd

                ' nSOIL indexes MySoils directly. Every SpLI and SpLJ soil index must be valid, or
                ' the routine throws here, before any spring has been changed.
                ISCLAY_I(i) = MySoils(MyW.SpLI(i).nSOIL).IsClay
                ISCLAY_J(i) = MySoils(MyW.SpLJ(i).nSOIL).IsClay
            Next i


            '------------------------------------------------------------
            ' SOIL CHANGE
            '------------------------------------------------------------
            For j = 0 To m2


                '------------------------------------------------------------
                'FRICTION ANGLE
                '------------------------------------------------------------
                If SL(j).VAR = 4 Then


                    For i = 0 To MyW.Nd
                        If SL(j).IsAppliedToLayer Then
                            If Not SL(j).nLayer = MyW.SpLI(i).LayerIndex Then GoTo n1
                        Else
                            If Not SL(j).Soil_Index = MyW.SpLI(i).nSOIL Then GoTo n1
                        End If


                        ' The stage range is clamped to the last stage. If nACT is beyond it, the
                        ' loop runs zero times and nothing changes.
                        For m1 = SL(j).nACT To Math.Min(SL(j).nFIN, m3)


                            ' TYPE -1: a left shift (XU -1) changes only the SpL spring, a right
                            ' shift only the SpR spring. TYPE 1 does the reverse. TYPE 0, like XU
                            ' 0, changes both.
                            Select Case SL(j).TYPE
                                ' TYPE -1 chooses the written spring from XU of each stage. One
                                ' change can therefore write SpLI in one stage and SpRI in another
                                ' when the shift direction differs between stages.
                                Case -1
                                    '---------------------------------------------------------------------------
                                    'displacement reference ( -1 è referred to the left extension, 1 t right)
                                    '---------------------------------------------------------------------------
                                    Select Case XU(m1)
                                        Case -1
                                            'wall is shifting to the left : reference to the right
                                            Fe = MyW.SpRI(i).Fr(m1)
                                            ' VAL is in degrees and is stored in radians, e.g. 30
                                            ' becomes 0.5236. Saving and restoring SpRI leaves
                                            ' only SpLI changed.
                                            MyW.SpLI(i).Fr(m1) = SL(j).VAL * Math.PI / 180
                                            MyW.SpRI(i).Fr(m1) = Fe

                                        Case 0
                                            'no displacement 
                                            MyW.SpLI(i).Fr(m1) = SL(j).VAL * Math.PI / 180
                                            MyW.SpRI(i).Fr(m1) = SL(j).VAL * Math.PI / 180

                                        Case 1
                                            'wall is shifting to the right : reference to the left
                                            Fe = MyW.SpLI(i).Fr(m1)
                                            MyW.SpRI(i).Fr(m1) = SL(j).VAL * Math.PI / 180
                                            MyW.SpLI(i).Fr(m1) = Fe
                                    End Select

                                ' TYPE 0 ignores XU and writes both springs of the pair in every
                                ' stage of the range.
                                Case 0
                                    '---------------------------------------------------------------------------
                                    'YIELD: QUASI STATICALLY(FU) NO DISPLACEMENT
                                    '---------------------------------------------------------------------------
                                    MyW.SpLI(i).Fr(m1) = SL(j).VAL * Math.PI / 180
                                    MyW.SpRI(i).Fr(m1) = SL(j).VAL * Math.PI / 180

                                Case 1
                                    '---------------------------------------------------------------------------
                                    'SLEW
                                    '---------------------------------------------------------------------------
                                    If XU(m1) = -1 Then
                                        ' SLEW mirrors TYPE -1. On a left shift only the SpR
                                        ' spring receives the new angle.
                                        Fe = SL(j).VAL * Math.PI / 180
                                        v = MyW.SpLI(i).Fr(m1)
                                        MyW.SpRI(i).Fr(m1) = Fe
                                    ElseIf XU(m1) = 0 Then
                                        ' Under SLEW, level surfaces also write both springs.
                                        MyW.SpLI(i).Fr(m1) = SL(j).VAL * Math.PI / 180
                                        MyW.SpRI(i).Fr(m1) = SL(j).VAL * Math.PI / 180
                                    ElseIf XU(m1) = 1 Then
                                        ' On a right shift SLEW writes only SpLI, which is the
                                        ' reverse of what TYPE -1 does for the same shift.
                                        Fe = SL(j).VAL * Math.PI / 180
                                        v = MyW.SpRI(i).Fr(m1)
                                        MyW.SpLI(i).Fr(m1) = Fe

                                    End If

                            End Select


                        Next m1
n1:
                        ' The J pair is matched in the same way through SpLJ, and SpRJ follows the
                        ' match of SpLJ.
                        If SL(j).IsAppliedToLayer Then
                            ' A mismatch jumps to n2, the end of this point, so the next point is
                            ' tried.
                            If Not SL(j).nLayer = MyW.SpLJ(i).LayerIndex Then GoTo n2
                        Else
                            If Not SL(j).Soil_Index = MyW.SpLJ(i).nSOIL Then GoTo n2
                        End If


                        For m1 = SL(j).nACT To Math.Min(SL(j).nFIN, m3)

                            Select Case SL(j).TYPE
                                Case -1
                                    '---------------------------------------------------------------------------
                                    'displacement reference ( -1 è referred to the left extension, 1 t right)
                                    '---------------------------------------------------------------------------
                                    Select Case XU(m1)
                                        Case -1
                                            'wall is shifting to the left : reference to the right
                                            Fe = MyW.SpRJ(i).Fr(m1)
                                            MyW.SpLJ(i).Fr(m1) = SL(j).VAL * Math.PI / 180
                                            MyW.SpRJ(i).Fr(m1) = Fe

                                        ' Level surfaces give both J springs the new angle.
                                        Case 0
                                            'no displacement 
                                            MyW.SpLJ(i).Fr(m1) = SL(j).VAL * Math.PI / 180
                                            MyW.SpRJ(i).Fr(m1) = SL(j).VAL * Math.PI / 180
                                        Case 1
                                            'wall is shifting to the right : reference to the left
                                            Fe = MyW.SpLJ(i).Fr(m1)
                                            MyW.SpRJ(i).Fr(m1) = SL(j).VAL * Math.PI / 180
                                            MyW.SpLJ(i).Fr(m1) = Fe
                                    End Select

                                ' TYPE 0 writes both J springs whatever XU holds.
                                Case 0
                                    '---------------------------------------------------------------------------
                                    'YIELD QUASI STATICALLY(FU)
                                    '---------------------------------------------------------------------------

                                    MyW.SpLJ(i).Fr(m1) = SL(j).VAL * Math.PI / 180
                                    MyW.SpRJ(i).Fr(m1) = SL(j).VAL * Math.PI / 180

                                Case 1
                                    '---------------------------------------------------------------------------
                                    'SLEW
                                    '---------------------------------------------------------------------------

                                    Select Case XU(m1)
                                        ' Net effect: only SpRJ takes the new angle.
                                        Case -1
                                            Fe = MyW.SpLJ(i).Fr(m1)
                                            MyW.SpRJ(i).Fr(m1) = SL(j).VAL * Math.PI / 180
                                            MyW.SpLJ(i).Fr(m1) = Fe
                                            Fe = Fe

                                        Case 0
                                            MyW.SpLJ(i).Fr(m1) = SL(j).VAL * Math.PI / 180
                                            MyW.SpRJ(i).Fr(m1) = SL(j).VAL * Math.PI / 180

                                        Case 1
                                            ' On a right shift SLEW leaves only SpLJ with the new
                                            ' angle, restoring SpRJ from Fe.
                                            Fe = MyW.SpRJ(i).Fr(m1)
                                            MyW.SpLJ(i).Fr(m1) = SL(j).VAL * Math.PI / 180
                                            MyW.SpRJ(i).Fr(m1) = Fe

                                    End Select

                            End Select

                        Next m1
' n2 ends the work on this point. Every change is tried against every point, so several changes
' can write the same spring and stage, and the one that comes later in SL is the one that remains.
n2:
                    Next i

                End If
            Next j

            ' Cohesion changes run after all friction changes. VAL is scaled by ConvC, e.g. VAL 15
            ' with ConvC 1000 gives 15000.
            For j = 0 To m2

                '------------------------------------------------------------
                'COHESION
                '------------------------------------------------------------
                If SL(j).VAR = 3 Then

                    ' Cohesion changes are VAR 3. Unlike the friction pass, no value is saved and
                    ' restored here; the side that must keep its value is simply not written.
                    For i = 0 To MyW.Nd

                        ' The pair matching, stage clamping and side selection follow the same
                        ' rules as the friction pass.
                        If SL(j).IsAppliedToLayer Then
                            If Not SL(j).nLayer = MyW.SpLI(i).LayerIndex Then GoTo n3
                        Else
                            If Not SL(j).Soil_Index = MyW.SpLI(i).nSOIL Then GoTo n3
                        End If

                        ' For example, nACT 1 and nFIN 10 with m3 4 writes stages 1 to 4.
                        For m1 = SL(j).nACT To Math.Min(SL(j).nFIN, m3)
                            Select Case SL(j).TYPE
                                Case -1
                                    '---------------------------------------------------------------------------
                                    'displacement reference ( -1 è referred to the left extension, 1 t right)
                                    '---------------------------------------------------------------------------
                                    Select Case XU(m1)
                                        ' Only SpLI.c is written here. SpRI.c keeps its current
                                        ' value.
                                        Case -1
                                            'wall is shifting to the left : reference to the right

                                            MyW.SpLI(i).c(m1) = SL(j).VAL * cf

                                        Case 0
                                            'no displacement 
                                            MyW.SpLI(i).c(m1) = SL(j).VAL * cf
                                            MyW.SpRI(i).c(m1) = SL(j).VAL * cf

                                        ' Only SpRI.c is written here. SpLI.c keeps its current
                                        ' value.
                                        Case 1
                                            'wall is shifting to the right : reference to the left
                                            MyW.SpRI(i).c(m1) = SL(j).VAL * cf
                                    End Select

                                Case 0
                                    '---------------------------------------------------------------------------
                                    'YIELD QUASI STATIC 
                                    '---------------------------------------------------------------------------

                                    MyW.SpLI(i).c(m1) = SL(j).VAL * cf
                                    MyW.SpRI(i).c(m1) = SL(j).VAL * cf

                                Case 1
                                    '---------------------------------------------------------------------------
                                    'SLEW
                                    '---------------------------------------------------------------------------
                                    Select Case XU(m1)
                                        ' SLEW reverses the sides. A left shift writes only the
                                        ' SpR spring.
                                        Case -1
                                            MyW.SpRI(i).c(m1) = SL(j).VAL * cf
                                        Case 0
                                            MyW.SpLI(i).c(m1) = SL(j).VAL * cf
                                            MyW.SpRI(i).c(m1) = SL(j).VAL * cf
                                        ' On a right shift SLEW writes only SpLI, the reverse of
                                        ' TYPE -1.
                                        Case 1
                                            MyW.SpLI(i).c(m1) = SL(j).VAL * cf
                                    End Select

                            End Select

                        Next m1
n3:
                        ' The J pair is matched through SpLJ, and SpRJ is written on that match
                        ' even when its own soil differs.
                        If SL(j).IsAppliedToLayer Then
                            ' A mismatch jumps to n4, which ends this point.
                            If Not SL(j).nLayer = MyW.SpLJ(i).LayerIndex Then GoTo n4
                        Else
                            If Not SL(j).Soil_Index = MyW.SpLJ(i).nSOIL Then GoTo n4
                        End If

                        For m1 = SL(j).nACT To Math.Min(SL(j).nFIN, m3)
                            Select Case SL(j).TYPE
                                Case -1

                                    Select Case XU(m1)
                                        ' With TYPE -1, a left shift writes only SpLJ and a right
                                        ' shift only SpRJ.
                                        Case -1
                                            MyW.SpLJ(i).c(m1) = SL(j).VAL * cf
                                        Case 0
                                            MyW.SpLJ(i).c(m1) = SL(j).VAL * cf
                                            MyW.SpRJ(i).c(m1) = SL(j).VAL * cf
                                        Case 1
                                            MyW.SpRJ(i).c(m1) = SL(j).VAL * cf
                                    End Select

                                Case 0 'YIELD QUASI STATIC

                                    MyW.SpLJ(i).c(m1) = SL(j).VAL * cf
                                    MyW.SpRJ(i).c(m1) = SL(j).VAL * cf

                                ' With SLEW, a left shift writes only SpRJ and a right shift only
                                ' SpLJ.
                                Case 1 'SLEW

                                    Select Case XU(m1)
                                        Case -1
                                            MyW.SpRJ(i).c(m1) = SL(j).VAL * cf
                                        Case 0
                                            MyW.SpLJ(i).c(m1) = SL(j).VAL * cf
                                            MyW.SpRJ(i).c(m1) = SL(j).VAL * cf
                                        Case 1
                                            MyW.SpLJ(i).c(m1) = SL(j).VAL * cf
                                    End Select
                            End Select
                        Next m1
' For a pair whose SpL soil is not clay, the friction and cohesion written so far are final, since
' every later pass touches clay pairs only.
n4:
                    Next i

                End If
            Next j



            '------------------------------------------------------------
            'verifica se i soil nel punto considerato sono undrained
            '------------------------------------------------------------
            For k = 0 To ST.GetUpperBound(0)
                ' k runs over ST while the flag arrays stop at m3, so ST must not have more stages
                ' than the spring arrays.
                For i = 0 To MyW.Nd

                    If ISCLAY_I(i) Then
                        ' Mode 0 leaves both flags False. Non-clay points are never flagged in any
                        ' mode.
                        Select Case ST(k).UndrainedAnalysis
                            ' Any mode value other than 1 or 2 also falls through every Case and
                            ' leaves the flags False, since there is no Case Else.
                            Case 0 ' drained

                            Case 1 ' undrained with CU parameters
                                ' Mode 1 makes both springs of the pair undrained.
                                UndrainedI(i, k) = True
                                SuUndrainedI(i, k) = True

                            Case 2 ' undrained with CUR parameters
                                ' Mode 2 sets only the SpL flag, taken from the IsUndrained
                                ' setting of the SpLI soil. The SpR flag stays False, so the SpR
                                ' spring keeps its drained parameters.
                                UndrainedI(i, k) = MySoils(MyW.SpLI(i).nSOIL).IsUndrained

                        End Select
                    End If

                    ' The J flags follow the same rules, read from the SpLJ soil.
                    If ISCLAY_J(i) Then
                        Select Case ST(k).UndrainedAnalysis
                            Case 0 ' drained

                            Case 1 ' undrained with CU parameters
                                UndrainedJ(i, k) = True
                                SuUndrainedJ(i, k) = True
                            Case 2 ' undrained with CUR parameters
                                UndrainedJ(i, k) = MySoils(MyW.SpLJ(i).nSOIL).IsUndrained
                        End Select
                    End If
                Next i
            Next k


            '------------------------------------------------------------
            'undrained
            '------------------------------------------------------------
            For j = 0 To m2


                ' 11 forces drained and 12 forces undrained. This overrides the stage-level mode,
                ' but only for clay points and only for the stages in range.
                If SL(j).VAR = 11 Or SL(j).VAR = 12 Then
                    ' Matches on soil index against each SpL spring. The Else branch matches on
                    ' layer index instead.
                    If Not SL(j).IsAppliedToLayer Then
                        ' For example, a VAR 12 change with TYPE 0 on a stage in mode 2 also sets
                        ' SuUndrainedI True, so the SpR spring becomes undrained there, which mode
                        ' 2 alone never does.
                        If SL(j).VAR = 11 Then tUndrained = False
                        If SL(j).VAR = 12 Then tUndrained = True

                        ' Stages outside nACT to nFIN keep the flags set by the stage-level mode.
                        For m1 = SL(j).nACT To Math.Min(SL(j).nFIN, m3)
                            Select Case SL(j).TYPE
                                Case -1
                                    Select Case XU(m1)
                                        ' On a left shift only the SpL flag changes. The SpR flag
                                        ' keeps its stage-level value.
                                        Case -1 ' a sinistra
                                            For i = 0 To MyW.Nd
                                                If ISCLAY_I(i) And MyW.SpLI(i).nSOIL = SL(j).Soil_Index Then UndrainedI(i, m1) = tUndrained
                                                If ISCLAY_J(i) And MyW.SpLJ(i).nSOIL = SL(j).Soil_Index Then UndrainedJ(i, m1) = tUndrained
                                            Next i
                                        Case 0 ' no shift
                                            ' Level surfaces set both flags of each matching pair.
                                            For i = 0 To MyW.Nd
                                                If ISCLAY_I(i) And MyW.SpLI(i).nSOIL = SL(j).Soil_Index Then
                                                    UndrainedI(i, m1) = tUndrained
                                                    SuUndrainedI(i, m1) = tUndrained
                                                End If
                                                If ISCLAY_J(i) And MyW.SpLJ(i).nSOIL = SL(j).Soil_Index Then
                                                    UndrainedJ(i, m1) = tUndrained
                                                    SuUndrainedJ(i, m1) = tUndrained
                                                End If
                                            Next i
                                        ' On a right shift only the SpR (SuUndrained) flag
                                        ' changes.
                                        Case 1 '  a destra
                                            For i = 0 To MyW.Nd
                                                If ISCLAY_I(i) And MyW.SpLI(i).nSOIL = SL(j).Soil_Index Then SuUndrainedI(i, m1) = tUndrained
                                                If ISCLAY_J(i) And MyW.SpLJ(i).nSOIL = SL(j).Soil_Index Then SuUndrainedJ(i, m1) = tUndrained
                                            Next i
                                    End Select

                                ' TYPE 0 sets both flags of each matching pair whatever XU holds.
                                Case 0 ' quasi static
                                    For i = 0 To MyW.Nd
                                        If ISCLAY_I(i) And MyW.SpLI(i).nSOIL = SL(j).Soil_Index Then
                                            UndrainedI(i, m1) = tUndrained
                                            SuUndrainedI(i, m1) = tUndrained
                                        End If
                                        If ISCLAY_J(i) And MyW.SpLJ(i).nSOIL = SL(j).Soil_Index Then
                                            UndrainedJ(i, m1) = tUndrained
                                            SuUndrainedJ(i, m1) = tUndrained
                                        End If
                                    Next i

                                ' SLEW reverses the sides. A left shift changes only the SpR flag.
                                Case 1

                                    Select Case XU(m1)
                                        Case -1 ' a sinistra 
                                            For i = 0 To MyW.Nd
                                                If ISCLAY_I(i) And MyW.SpLI(i).nSOIL = SL(j).Soil_Index Then SuUndrainedI(i, m1) = tUndrained
                                                If ISCLAY_J(i) And MyW.SpLJ(i).nSOIL = SL(j).Soil_Index Then SuUndrainedJ(i, m1) = tUndrained
                                            Next i
                                        Case 0  'resta invariato
                                            For i = 0 To MyW.Nd
                                                If ISCLAY_I(i) And MyW.SpLI(i).nSOIL = SL(j).Soil_Index Then
                                                    UndrainedI(i, m1) = tUndrained
                                                    SuUndrainedI(i, m1) = tUndrained
                                                End If
                                                If ISCLAY_J(i) And MyW.SpLJ(i).nSOIL = SL(j).Soil_Index Then
                                                    UndrainedJ(i, m1) = tUndrained
                                                    SuUndrainedJ(i, m1) = tUndrained
                                                End If
                                            Next i

                                        Case 1 ' a destra
                                            For i = 0 To MyW.Nd
                                                ' On a right shift SLEW sets only the Undrained
                                                ' (SpL) flags, the reverse of TYPE -1.
                                                If ISCLAY_I(i) And MyW.SpLI(i).nSOIL = SL(j).Soil_Index Then UndrainedI(i, m1) = tUndrained
                                                If ISCLAY_J(i) And MyW.SpLJ(i).nSOIL = SL(j).Soil_Index Then UndrainedJ(i, m1) = tUndrained
                                            Next i
                                    End Select
                            End Select


                        Next m1

                    Else

                        ' For example, VAR 11 with TYPE 0 on a layer sets both flags False for the
                        ' clay points of that layer. Those springs then take the drained path in
                        ' the Su pass even when the stage is in mode 1.
                        If SL(j).VAR = 11 Then tUndrained = False
                        If SL(j).VAR = 12 Then tUndrained = True

                        ' Same side rules as the soil-index branch, with the match made on
                        ' LayerIndex.
                        For m1 = SL(j).nACT To Math.Min(SL(j).nFIN, m3)
                            Select Case SL(j).TYPE
                                Case -1
                                    Select Case XU(m1)
                                        Case -1 ' a sinistra
                                            For i = 0 To MyW.Nd
                                                ' Here too only clay points are flagged, so in a
                                                ' layer holding both clay and other soils only the
                                                ' clay points change.
                                                If ISCLAY_I(i) And MyW.SpLI(i).LayerIndex = SL(j).nLayer Then UndrainedI(i, m1) = tUndrained
                                                If ISCLAY_J(i) And MyW.SpLJ(i).LayerIndex = SL(j).nLayer Then UndrainedJ(i, m1) = tUndrained
                                            Next i
                                        Case 0 ' a sinistra e destra non shift
                                            For i = 0 To MyW.Nd
                                                If ISCLAY_I(i) And MyW.SpLI(i).LayerIndex = SL(j).nLayer Then
                                                    UndrainedI(i, m1) = tUndrained
                                                    SuUndrainedI(i, m1) = tUndrained
                                                End If
                                                If ISCLAY_J(i) And MyW.SpLJ(i).LayerIndex = SL(j).nLayer Then
                                                    UndrainedJ(i, m1) = tUndrained
                                                    SuUndrainedJ(i, m1) = tUndrained
                                                End If
                                            Next i
                                        Case 1 '  a destra
                                            For i = 0 To MyW.Nd
                                                If ISCLAY_I(i) And MyW.SpLI(i).LayerIndex = SL(j).nLayer Then SuUndrainedI(i, m1) = tUndrained
                                                If ISCLAY_J(i) And MyW.SpLJ(i).LayerIndex = SL(j).nLayer Then SuUndrainedJ(i, m1) = tUndrained
                                            Next i
                                    End Select

                                ' TYPE 0 sets both flags regardless of XU.
                                Case 0 ' quasi static

                                    For i = 0 To MyW.Nd
                                        If ISCLAY_I(i) And MyW.SpLI(i).LayerIndex = SL(j).nLayer Then
                                            UndrainedI(i, m1) = tUndrained
                                            SuUndrainedI(i, m1) = tUndrained
                                        End If
                                        If ISCLAY_J(i) And MyW.SpLJ(i).LayerIndex = SL(j).nLayer Then
                                            UndrainedJ(i, m1) = tUndrained
                                            SuUndrainedJ(i, m1) = tUndrained
                                        End If
                                    Next i

                                ' SLEW reverses the sides: a left shift sets only the SuUndrained
                                ' flags and a right shift only the Undrained flags.
                                Case 1

                                    Select Case XU(m1)
                                        Case -1 ' a sinistra
                                            For i = 0 To MyW.Nd
                                                If ISCLAY_I(i) And MyW.SpLI(i).LayerIndex = SL(j).nLayer Then SuUndrainedI(i, m1) = tUndrained
                                                If ISCLAY_J(i) And MyW.SpLJ(i).LayerIndex = SL(j).nLayer Then SuUndrainedJ(i, m1) = tUndrained
                                            Next i
                                        Case 0 ' a sinistra e destra non shift
                                            For i = 0 To MyW.Nd
                                                If ISCLAY_I(i) And MyW.SpLI(i).LayerIndex = SL(j).nLayer Then
                                                    UndrainedI(i, m1) = tUndrained
                                                    SuUndrainedI(i, m1) = tUndrained
                                                End If
                                                If ISCLAY_J(i) And MyW.SpLJ(i).LayerIndex = SL(j).nLayer Then
                                                    UndrainedJ(i, m1) = tUndrained
                                                    SuUndrainedJ(i, m1) = tUndrained
                                                End If
                                            Next i
                                        Case 1 ' a destra
                                            For i = 0 To MyW.Nd
                                                If ISCLAY_I(i) And MyW.SpLI(i).LayerIndex = SL(j).nLayer Then UndrainedI(i, m1) = tUndrained
                                                If ISCLAY_J(i) And MyW.SpLJ(i).LayerIndex = SL(j).nLayer Then UndrainedJ(i, m1) = tUndrained
                                            Next i
                                    End Select

                            End Select

                        Next m1


                    End If


                End If

            Next j


            '-----------------
            'Su STRENGTH
            '-----------------
            ReDim Su(MyW.Nd, m3)
            ReDim Sv(MyW.Nd, m3)
            ' This pass runs after the friction, cohesion and flag passes. It overwrites any user
            ' cohesion on undrained springs with Su.
            For k = 0 To m3
                ' Fu divides Su, FFr divides the tangent of the friction angle, and FC divides the
                ' drained cohesion. Each stays 1 when no code factor applies.
                Dim Fu As Double = 1
                Dim FFr As Double = 1
                Dim FC As Double = 1

                For i = 0 To MyW.Nd
                    ' The factors are reset for every node, so a code factor from one soil does
                    ' not carry over to the next node.
                    Fu = 1
                    FFr = 1
                    FC = 1

                    If ISCLAY_I(i) Then
                        ' Code factors apply only when the stage uses a soil code and the soil
                        ' takes part in variations. Otherwise every factor stays at 1.
                        If ST(k).SoilCode_Use And MySoils(MyW.SpLI(i).nSOIL).UseInVariation Then
                            ' SoilCodes is indexed by the code index and case of the stage, so
                            ' both must be valid whenever a stage sets SoilCode_Use and the soil
                            ' takes part in variations.
                            Fu = SoilCodes(ST(k).SoilCode_Index).S(ST(k).SoilCode_Case).F_Su
                            FC = SoilCodes(ST(k).SoilCode_Index).S(ST(k).SoilCode_Case).F_c
                        End If

                        ' For example, Su 40 with ConvC 1000 and F_Su 1.25 gives 32000. Without a
                        ' factor it gives 40000.
                        Su(i, k) = MySoils(MyW.SpLI(i).nSOIL).Su * cf / Fu


                        ' An undrained spring has zero friction and cohesion equal to Su.
                        If UndrainedI(i, k) Then
                            'PARAMETRI_STATI
                            MyW.SpLI(i).c(k) = Su(i, k)
                            MyW.SpLI(i).Fr(k) = 0

                        Else
                            'parametri_attrito
                            If MyW.SpLI(i).Fr(k) = 0 Then

                                If ST(k).SoilCode_Use And MySoils(MyW.SpLI(i).nSOIL).UseInVariation Then
                                    FFr = SoilCodes(ST(k).SoilCode_Index).S(ST(k).SoilCode_Case).F_Fr

                                    ' The code factor divides tan(phi), not phi. For example, 30
                                    ' degrees with F_Fr 1.25 gives atan(0.5774 / 1.25) = 24.79
                                    ' degrees.
                                    hu = Math.Atan(Math.Tan(MySoils(MyW.SpLI(i).nSOIL).FR * Math.PI / 180) / FFr)

                                Else
                                    ' Without a code factor the soil angle only changes units; for
                                    ' example, 30 degrees becomes 0.5236.
                                    hu = MySoils(MyW.SpLI(i).nSOIL).FR * Math.PI / 180
                                End If

                                MyW.SpLI(i).Fr(k) = hu
                                ' Cohesion is restored to the drained value only if it still
                                ' equals Su exactly. Any other cohesion, such as a user value, is
                                ' kept.
                                If MyW.SpLI(i).c(k) = Su(i, k) Then
                                    ' For example, c 10 with ConvC 1000 and F_c 1.25 gives 8000.
                                    ' The comparison is exact, so a cohesion that differs from Su
                                    ' only by rounding is kept.
                                    MyW.SpLI(i).c(k) = MySoils(MyW.SpLI(i).nSOIL).c * cf / FC
                                End If
                            End If
                        End If

                        ' FFr is only assigned when the SpRI soil uses the code, so it must be
                        ' reset here. Otherwise the factor of the SpLI soil would apply to SpRI.
                        FFr = 1
                        ' The SuUndrained flag drives the SpR spring, so under mode 2 SpRI always
                        ' takes this drained path.
                        If SuUndrainedI(i, k) Then
                            ' SpRI takes the Su of the SpLI soil, since Su is computed once per
                            ' point from SpLI.
                            MyW.SpRI(i).c(k) = Su(i, k)
                            MyW.SpRI(i).Fr(k) = 0
                        Else
                            'parametri_attrito
                            If MyW.SpRI(i).Fr(k) = 0 Then
                                ' This code check uses the soil of SpRI itself, unlike Fu and FC,
                                ' which were decided by the SpLI soil.
                                If ST(k).SoilCode_Use And MySoils(MyW.SpRI(i).nSOIL).UseInVariation Then
                                    FFr = SoilCodes(ST(k).SoilCode_Index).S(ST(k).SoilCode_Case).F_Fr
                                    hu = Math.Atan(Math.Tan(MySoils(MyW.SpRI(i).nSOIL).FR * Math.PI / 180) / FFr)
                                Else
                                    hu = MySoils(MyW.SpRI(i).nSOIL).FR * Math.PI / 180
                                End If

                                MyW.SpRI(i).Fr(k) = hu

                                If MyW.SpRI(i).c(k) = Su(i, k) Then
                                    ' FC comes from the code check of the SpLI soil but divides
                                    ' the c of the SpRI soil.
                                    MyW.SpRI(i).c(k) = MySoils(MyW.SpRI(i).nSOIL).c * cf / FC
                                End If
                            End If

                        End If
                    End If

                    ' The factors are reset again for the J pair.
                    Fu = 1
                    FFr = 1
                    FC = 1

                    ' The J pair follows the same steps, using Sv and the SpLJ soil.
                    If ISCLAY_J(i) Then
                        ' Fu and FC for the J pair come from the code check of the SpLJ soil.
                        If ST(k).SoilCode_Use And MySoils(MyW.SpLJ(i).nSOIL).UseInVariation Then
                            Fu = SoilCodes(ST(k).SoilCode_Index).S(ST(k).SoilCode_Case).F_Su
                            FC = SoilCodes(ST(k).SoilCode_Index).S(ST(k).SoilCode_Case).F_c
                        End If


                        ' Both springs of the J pair use the Su of the SpLJ soil.
                        Sv(i, k) = MySoils(MyW.SpLJ(i).nSOIL).Su * cf / Fu


                        ' An undrained SpLJ takes zero friction and Sv as its cohesion.
                        If UndrainedJ(i, k) Then
                            'parametri_attrito
                            MyW.SpLJ(i).c(k) = Sv(i, k)
                            MyW.SpLJ(i).Fr(k) = 0
                        Else
                            'parametri_attrito
                            If MyW.SpLJ(i).Fr(k) = 0 Then
                                If ST(k).SoilCode_Use And MySoils(MyW.SpLJ(i).nSOIL).UseInVariation Then
                                    FFr = SoilCodes(ST(k).SoilCode_Index).S(ST(k).SoilCode_Case).F_Fr
                                    hu = Math.Atan(Math.Tan(MySoils(MyW.SpLJ(i).nSOIL).FR * Math.PI / 180) / FFr)
                                Else
                                    hu = MySoils(MyW.SpLJ(i).nSOIL).FR * Math.PI / 180
                                End If


                                MyW.SpLJ(i).Fr(k) = hu

                                ' Cohesion returns to the drained value only when it equals Sv
                                ' exactly.
                                If MyW.SpLJ(i).c(k) = Sv(i, k) Then
                                    MyW.SpLJ(i).c(k) = MySoils(MyW.SpLJ(i).nSOIL).c * cf / FC
                                End If
                            End If
                        End If

                        ' FFr is reset so that a factor found for the SpLJ soil does not reach
                        ' SpRJ when the SpRJ soil does not use the code.
                        FFr = 1
                        ' SuUndrainedJ drives SpRJ. Under mode 2 it stays False unless a VAR 12
                        ' change set it, so SpRJ then takes the drained path.
                        If SuUndrainedJ(i, k) Then
                            MyW.SpRJ(i).c(k) = Sv(i, k)
                            MyW.SpRJ(i).Fr(k) = 0
                        Else
                            If MyW.SpRJ(i).Fr(k) = 0 Then
                                'parametri_attrito
                                If ST(k).SoilCode_Use And MySoils(MyW.SpRJ(i).nSOIL).UseInVariation Then
                                    FFr = SoilCodes(ST(k).SoilCode_Index).S(ST(k).SoilCode_Case).F_Fr
                                    hu = Math.Atan(Math.Tan(MySoils(MyW.SpRJ(i).nSOIL).FR * Math.PI / 180) / FFr)
                                Else
                                    hu = MySoils(MyW.SpRJ(i).nSOIL).FR * Math.PI / 180
                                End If

                                MyW.SpRJ(i).Fr(k) = hu
                                ' FC from the code check of the SpLJ soil divides the c of the
                                ' SpRJ soil.
                                If MyW.SpRJ(i).c(k) = Sv(i, k) Then MyW.SpRJ(i).c(k) = MySoils(MyW.SpRJ(i).nSOIL).c * cf / FC
                            End If
                        End If
                    End If
                Next i
            Next k


            '-----------------
            's
            '-----------------
            For j = 0 To m2
                ' The VAR 9 strength override runs after the Su pass. Otherwise the Su pass would
                ' replace it.
                If SL(j).VAR = 9 Then

                    ' The user value is scaled by ConvC only and is not divided by the code factor
                    ' F_Su.
                    Ifact = SL(j).VAL * cf
                    ' Stages are clamped to m3 as in the earlier passes. An nACT beyond m3 skips
                    ' the change.
                    For k = SL(j).nACT To Math.Min(SL(j).nFIN, m3)
                        ' Matching is always by soil index of the SpL spring, even for layer-based
                        ' changes. The pair's own undrained flags must also be set.
                        Select Case SL(j).TYPE
                            ' With TYPE -1, a left shift writes only the SpL springs, and only
                            ' where their Undrained flag is set.
                            Case -1
                                Select Case XU(k)
                                    Case -1
                                        For i = 0 To MyW.Nd
                                            If ISCLAY_I(i) And MyW.SpLI(i).nSOIL = SL(j).Soil_Index Then
                                                ' Only springs that are currently undrained take the
                                                ' new value. Drained springs keep their friction and
                                                ' cohesion.
                                                If UndrainedI(i, k) Then
                                                    MyW.SpLI(i).Fr(k) = 0
                                                    MyW.SpLI(i).c(k) = Ifact
                                                End If
                                            End If
                                            ' The J pair is matched the same way through SpLJ and
                                            ' gated by UndrainedJ.
                                            If ISCLAY_J(i) And MyW.SpLJ(i).nSOIL = SL(j).Soil_Index Then
                                                If UndrainedJ(i, k) Then
                                                    MyW.SpLJ(i).Fr(k) = 0
                                                    MyW.SpLJ(i).c(k) = Ifact
                                                End If
                                            End If
                                        Next i

                                    ' Level surfaces write each spring whose own flag is set: SpL
                                    ' springs by Undrained, SpR springs by SuUndrained.
                                    Case 0
                                        For i = 0 To MyW.Nd
                                            If ISCLAY_I(i) And MyW.SpLI(i).nSOIL = SL(j).Soil_Index Then
                                                If UndrainedI(i, k) Then
                                                    MyW.SpLI(i).Fr(k) = 0
                                                    MyW.SpLI(i).c(k) = Ifact
                                                End If
                                                ' Under mode 2 SuUndrainedI is False unless a VAR 12
                                                ' change set it, and in that case SpRI is not
                                                ' written here.
                                                If SuUndrainedI(i, k) Then
                                                    MyW.SpRI(i).Fr(k) = 0
                                                    MyW.SpRI(i).c(k) = Ifact
                                                End If
                                            End If

                                            If ISCLAY_J(i) And MyW.SpLJ(i).nSOIL = SL(j).Soil_Index Then
                                                If UndrainedJ(i, k) Then
                                                    MyW.SpLJ(i).Fr(k) = 0
                                                    MyW.SpLJ(i).c(k) = Ifact
                                                End If
                                                If SuUndrainedJ(i, k) Then
                                                    MyW.SpRJ(i).Fr(k) = 0
                                                    MyW.SpRJ(i).c(k) = Ifact
                                                End If
                                            End If
                                        Next i

                                    ' On a right shift only the SpR springs take the value.
                                    Case 1
                                        For i = 0 To MyW.Nd
                                            If ISCLAY_I(i) And MyW.SpLI(i).nSOIL = SL(j).Soil_Index Then
                                                If SuUndrainedI(i, k) Then
                                                    MyW.SpRI(i).Fr(k) = 0
                                                    MyW.SpRI(i).c(k) = Ifact
                                                End If
                                            End If

                                            If ISCLAY_J(i) And MyW.SpLJ(i).nSOIL = SL(j).Soil_Index Then
                                                If SuUndrainedJ(i, k) Then
                                                    MyW.SpRJ(i).Fr(k) = 0
                                                    MyW.SpRJ(i).c(k) = Ifact
                                                End If
                                            End If
                                        Next i
                                End Select

                            ' TYPE 0 writes every flagged spring of a matching pair regardless of
                            ' XU.
                            Case 0
                                For i = 0 To MyW.Nd
                                    If ISCLAY_I(i) And MyW.SpLI(i).nSOIL = SL(j).Soil_Index Then
                                        If UndrainedI(i, k) Then
                                            MyW.SpLI(i).Fr(k) = 0
                                            MyW.SpLI(i).c(k) = Ifact
                                        End If
                                        If SuUndrainedI(i, k) Then
                                            MyW.SpRI(i).Fr(k) = 0
                                            MyW.SpRI(i).c(k) = Ifact
                                        End If
                                    End If

                                    If ISCLAY_J(i) And MyW.SpLJ(i).nSOIL = SL(j).Soil_Index Then
                                        If UndrainedJ(i, k) Then
                                            MyW.SpLJ(i).Fr(k) = 0
                                            MyW.SpLJ(i).c(k) = Ifact
                                        End If
                                        If SuUndrainedJ(i, k) Then
                                            MyW.SpRJ(i).Fr(k) = 0
                                            MyW.SpRJ(i).c(k) = Ifact
                                        End If
                                    End If
                                Next i

                            ' SLEW reverses the sides. A left shift writes only the SpR springs.
                            Case 1
                                Select Case XU(k)
                                    Case -1
                                        For i = 0 To MyW.Nd
                                            If ISCLAY_I(i) And MyW.SpLI(i).nSOIL = SL(j).Soil_Index Then
                                                If SuUndrainedI(i, k) Then
                                                    MyW.SpRI(i).Fr(k) = 0
                                                    MyW.SpRI(i).c(k) = Ifact
                                                End If
                                            End If

                                            If ISCLAY_J(i) And MyW.SpLJ(i).nSOIL = SL(j).Soil_Index Then
                                                If SuUndrainedJ(i, k) Then
                                                    MyW.SpRJ(i).Fr(k) = 0
                                                    MyW.SpRJ(i).c(k) = Ifact
                                                End If
                                            End If
                                        Next i
                                    ' Under SLEW, level surfaces write both springs, each gated by
                                    ' its own flag.
                                    Case 0
                                        For i = 0 To MyW.Nd
                                            If ISCLAY_I(i) And MyW.SpLI(i).nSOIL = SL(j).Soil_Index Then
                                                If UndrainedI(i, k) Then
                                                    MyW.SpLI(i).Fr(k) = 0
                                                    MyW.SpLI(i).c(k) = Ifact
                                                End If
                                                If SuUndrainedI(i, k) Then
                                                    MyW.SpRI(i).Fr(k) = 0
                                                    MyW.SpRI(i).c(k) = Ifact
                                                End If
                                            End If

                                            If ISCLAY_J(i) And MyW.SpLJ(i).nSOIL = SL(j).Soil_Index Then
                                                If UndrainedJ(i, k) Then
                                                    MyW.SpLJ(i).Fr(k) = 0
                                                    MyW.SpLJ(i).c(k) = Ifact
                                                End If
                                                If SuUndrainedJ(i, k) Then
                                                    MyW.SpRJ(i).Fr(k) = 0
                                                    MyW.SpRJ(i).c(k) = Ifact
                                                End If
                                            End If
                                        Next i
                                    ' On a right shift SLEW writes only the SpL springs, the
                                    ' reverse of TYPE -1.
                                    Case 1
                                        For i = 0 To MyW.Nd
                                            If ISCLAY_I(i) And MyW.SpLI(i).nSOIL = SL(j).Soil_Index Then
                                                If UndrainedI(i, k) Then
                                                    MyW.SpLI(i).Fr(k) = 0
                                                    MyW.SpLI(i).c(k) = Ifact
                                                End If
                                            End If
                                            If ISCLAY_J(i) And MyW.SpLJ(i).nSOIL = SL(j).Soil_Index Then
                                                If UndrainedJ(i, k) Then
                                                    MyW.SpLJ(i).Fr(k) = 0
                                                    MyW.SpLJ(i).c(k) = Ifact
                                                End If
                                            End If
                                        Next i
                                End Select
                        End Select
                    Next k
                End If
            Next j

            '------------------------------------------------------------
            ' Su
            '------------------------------------------------------------

            For j = 0 To m2

                ' VAR 8 follows the same rules as VAR 9. It runs afterwards, so it wins where both
                ' target the same point and stage.
                If SL(j).VAR = 8 Then

                    ' This value is also scaled by ConvC only and is not divided by F_Su.
                    Ifact = SL(j).VAL * cf

                    ' For example, a VAR 9 change with VAL 20 and a VAR 8 change with VAL 30 on
                    ' the same soil and stage, with ConvC 1000, leave c at 30000 on each flagged
                    ' spring.
                    For k = SL(j).nACT To Math.Min(SL(j).nFIN, m3)
                        Select Case SL(j).TYPE
                            ' With TYPE -1, a left shift writes SpL springs gated by Undrained and
                            ' a right shift writes SpR springs gated by SuUndrained.
                            Case -1
                                Select Case XU(k)
                                    Case -1
                                        For i = 0 To MyW.Nd
                                            ' Matching is by the SpLI soil index, as in VAR 9.
                                            ' IsAppliedToLayer is not read in this pass.
                                            If ISCLAY_I(i) And MyW.SpLI(i).nSOIL = SL(j).Soil_Index Then
                                                If UndrainedI(i, k) Then
                                                    MyW.SpLI(i).Fr(k) = 0
                                                    MyW.SpLI(i).c(k) = Ifact
                                                End If
                                            End If

                                            If ISCLAY_J(i) And MyW.SpLJ(i).nSOIL = SL(j).Soil_Index Then
                                                If UndrainedJ(i, k) Then
                                                    MyW.SpLJ(i).Fr(k) = 0
                                                    MyW.SpLJ(i).c(k) = Ifact
                                                End If
                                            End If
                                        Next i
                                    ' Level surfaces write both springs of each matching pair
                                    ' where their own flag is set.
                                    Case 0
                                        For i = 0 To MyW.Nd
                                            If ISCLAY_I(i) And MyW.SpLI(i).nSOIL = SL(j).Soil_Index Then
                                                If UndrainedI(i, k) Then
                                                    MyW.SpLI(i).Fr(k) = 0
                                                    MyW.SpLI(i).c(k) = Ifact
                                                End If
                                                If SuUndrainedI(i, k) Then
                                                    MyW.SpRI(i).Fr(k) = 0
                                                    MyW.SpRI(i).c(k) = Ifact
                                                End If
                                            End If

                                            If ISCLAY_J(i) And MyW.SpLJ(i).nSOIL = SL(j).Soil_Index Then
                                                If UndrainedJ(i, k) Then
                                                    MyW.SpLJ(i).Fr(k) = 0
                                                    MyW.SpLJ(i).c(k) = Ifact
                                                End If
                                                If SuUndrainedJ(i, k) Then
                                                    MyW.SpRJ(i).Fr(k) = 0
                                                    MyW.SpRJ(i).c(k) = Ifact
                                                End If
                                            End If
                                        Next i

                                    Case 1
                                        For i = 0 To MyW.Nd
                                            If ISCLAY_I(i) And MyW.SpLI(i).nSOIL = SL(j).Soil_Index Then
                                                If SuUndrainedI(i, k) Then
                                                    MyW.SpRI(i).Fr(k) = 0
                                                    MyW.SpRI(i).c(k) = Ifact
                                                End If
                                            End If

                                            If ISCLAY_J(i) And MyW.SpLJ(i).nSOIL = SL(j).Soil_Index Then
                                                If SuUndrainedJ(i, k) Then
                                                    MyW.SpRJ(i).Fr(k) = 0
                                                    MyW.SpRJ(i).c(k) = Ifact
                                                End If
                                            End If
                                        Next i
                                End Select

                            ' TYPE 0 ignores XU and writes both flagged springs of each matching
                            ' pair.
                            Case 0
                                For i = 0 To MyW.Nd
                                    If ISCLAY_I(i) And MyW.SpLI(i).nSOIL = SL(j).Soil_Index Then
                                        If UndrainedI(i, k) Then
                                            MyW.SpLI(i).Fr(k) = 0
                                            MyW.SpLI(i).c(k) = Ifact
                                        End If
                                        If SuUndrainedI(i, k) Then
                                            MyW.SpRI(i).Fr(k) = 0
                                            MyW.SpRI(i).c(k) = Ifact
                                        End If
                                    End If

                                    If ISCLAY_J(i) And MyW.SpLJ(i).nSOIL = SL(j).Soil_Index Then
                                        If UndrainedJ(i, k) Then
                                            MyW.SpLJ(i).Fr(k) = 0
                                            MyW.SpLJ(i).c(k) = Ifact
                                        End If
                                        If SuUndrainedJ(i, k) Then
                                            MyW.SpRJ(i).Fr(k) = 0
                                            MyW.SpRJ(i).c(k) = Ifact
                                        End If
                                    End If
                                Next i

                            ' SLEW reverses the sides. A left shift writes only the SpR springs.
                            Case 1
                                Select Case XU(k)
                                    Case -1
                                        For i = 0 To MyW.Nd
                                            If ISCLAY_I(i) And MyW.SpLI(i).nSOIL = SL(j).Soil_Index Then
                                                If SuUndrainedI(i, k) Then
                                                    MyW.SpRI(i).Fr(k) = 0
                                                    MyW.SpRI(i).c(k) = Ifact
                                                End If
                                            End If

                                            If ISCLAY_J(i) And MyW.SpLJ(i).nSOIL = SL(j).Soil_Index Then
                                                If SuUndrainedJ(i, k) Then
                                                    MyW.SpRJ(i).Fr(k) = 0
                                                    MyW.SpRJ(i).c(k) = Ifact
                                                End If
                                            End If
                                        Next i
                                    ' Under SLEW, level surfaces write both springs, as TYPE 0
                                    ' does.
                                    Case 0
                                        For i = 0 To MyW.Nd
                                            If ISCLAY_I(i) And MyW.SpLI(i).nSOIL = SL(j).Soil_Index Then
                                                If UndrainedI(i, k) Then
                                                    MyW.SpLI(i).Fr(k) = 0
                                                    MyW.SpLI(i).c(k) = Ifact
                                                End If
                                                If SuUndrainedI(i, k) Then
                                                    MyW.SpRI(i).Fr(k) = 0
                                                    MyW.SpRI(i).c(k) = Ifact
                                                End If
                                            End If

                                            If ISCLAY_J(i) And MyW.SpLJ(i).nSOIL = SL(j).Soil_Index Then
                                                If UndrainedJ(i, k) Then
                                                    MyW.SpLJ(i).Fr(k) = 0
                                                    MyW.SpLJ(i).c(k) = Ifact
                                                End If
                                                If SuUndrainedJ(i, k) Then
                                                    MyW.SpRJ(i).Fr(k) = 0
                                                    MyW.SpRJ(i).c(k) = Ifact
                                                End If
                                            End If
                                        Next i
                                    ' On a right shift SLEW writes only the SpL springs, gated by
                                    ' the Undrained flags.
                                    Case 1
                                        For i = 0 To MyW.Nd
                                            If ISCLAY_I(i) And MyW.SpLI(i).nSOIL = SL(j).Soil_Index Then
                                                If UndrainedI(i, k) Then
                                                    MyW.SpLI(i).Fr(k) = 0
                                                    MyW.SpLI(i).c(k) = Ifact
                                                End If
                                            End If
                                            If ISCLAY_J(i) And MyW.SpLJ(i).nSOIL = SL(j).Soil_Index Then
                                                If UndrainedJ(i, k) Then
                                                    ' Zero friction with Ifact as cohesion is the same
                                                    ' pair of values the Su pass gives an undrained
                                                    ' spring, with the user value in place of Sv.
                                                    MyW.SpLJ(i).Fr(k) = 0

                                                    MyW.SpLJ(i).c(k) = Ifact

                                                End If
                                            End If
                                        Next i

                                End Select


                        End Select

                    Next k
                End If

            Next j

        Catch Ex As Exception
            ' Throw without an argument rethrows the caught exception with its original stack
            ' trace, so the caller receives the failure unchanged.
            Throw
        End Try



    End Sub


End Module
