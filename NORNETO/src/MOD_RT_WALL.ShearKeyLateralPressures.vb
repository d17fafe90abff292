' Computes horizontal earth pressures on the vertical faces of an RT_Wall's shear keys, and the
' net force a key must carry capped by the concrete shear capacity of the wall section there.
' Calculate_ShearKeyStresses fills each key line's sxi and sxj arrays for stage MyN.
' ShearKeyShearCapacity integrates those arrays together with the pore pressures in up, so it
' needs the stresses already set for the same stage and drive side. In both routines the integer
' DR_Side decides which key face resists and which drives. Calc_RT_Wal_Lateral_Pressures obtains
' that side for a stage from DrivingSide while a progress form is shown.
Partial Module MOD_RT_WALL
    ''' <summary>
    ''' Only lines flagged IsKey(0) whose first and last x match, meaning a vertical face, get a
    ''' stress, and each point gets the same value in sxi and sxj. A face lying on one x limit of
    ''' the wall body at the face's mid-height gets resisting pressure; a face on the other limit
    ''' gets driving pressure. DR_Side of zero or less and DR_Side above zero swap which limit is
    ''' which. A key line that matches neither limit is left untouched.
    ''' </summary>
    Public Sub Calculate_ShearKeyStresses(ByRef MyN As Integer, ByRef R As RT_Wall, ByRef ST As Stage, ByRef MySoils() As Soil, ByRef GWT As GroundWater, ByRef MyW As Wall, ByRef tempusercode As General_SoilCode, ByRef DR_Side As Integer, MyB As Boring, ByRef DS As DesignSection, ByRef MyU As Integer, ByRef UseCustomLineMode As Boolean)
        Dim i, j, k As Integer
        Dim SVEP, PHEAD, CASE_9, CASE_10, CASE_11, p1, p2, CASE_1, CASE_3, CASE_2, EL_chk, kp, PKEY, max_kp_val As Double
        Dim MySoil As Soil
        Dim CVT As Double = DS.ProjectInfo.ConvC
        Dim Tkx, Tky As Double
        ' The seismic coefficients reach only the Lancellotta and Coulomb passive coefficients
        ' below, and both stay 0 without EQ_Use. The horizontal coefficient is taken as an
        ' absolute value, so only its magnitude is passed on.
        Try
            Tkx = 0
            Tky = 0
            If ST.EQ_Use Then
                Tkx = Math.Abs(ST.EQ_ax)
                Tky = ST.EQ_ay
            End If
        Catch MyException As System.Exception
        End Try

        ' Any exception silently stops the loop, so the key lines not yet reached keep their
        ' previous sxi and sxj values.
        Try
            ' p1 and p2 are the body's edges, taken from R.x(0) and the width R.B. They serve only
            ' as the x at which soil is sampled for a resisting face.
            p1 = R.x(0)
            p2 = p1 + R.B
            For i = 0 To R.RL.GetUpperBound(0)
                If R.RL(i).IsKey(0) Then
                    If R.RL(i).xp(0) = R.RL(i).xp(R.RL(i).xp.GetUpperBound(0)) Then
                        j = R.RL(i).yp.GetUpperBound(0)
                        ' Mid-height of the face. Find_RT_Xlimits_AtEL returns the body's two x
                        ' limits at that elevation into CASE_9 and CASE_10, and the face x is then
                        ' compared with each limit.
                        EL_chk = 0.5 * (R.RL(i).yp(0) + R.RL(i).yp(j))
                        Find_RT_Xlimits_AtEL(R, EL_chk, CASE_9, CASE_10)

                        If DR_Side <= 0 Then
                            If R.RL(i).xp(0) = CASE_10 Then
                                ' Soil is sampled 0.01 outside the edge, so SVE and SoilAt_XYZ
                                ' read the ground beside the concrete rather than the key itself.
                                p2 += 0.01
                                If UseCustomLineMode = True Then
                                    ' In custom line mode, the equivalent boring at the sampling x
                                    ' is generated before SVE and SoilAt_XYZ read MyB and MySoils
                                    ' for each point.
                                    DS.LayerLines(0).GenerateEquivalentBoringAtX(MyN, p2, DS, MyB, MySoils)
                                End If

                                For k = 0 To j
                                    ' up holds the pore pressure for each point and stage. It goes
                                    ' into SVE with the point's elevation and the excavation-side
                                    ' level GWT.Zexc, and PHEAD is the vertical stress that SVE
                                    ' returns.
                                    SVEP = R.RL(i).up(k, MyN)
                                    PHEAD = SVE(MyN, p2, R.RL(i).yp(k), GWT.Zexc(MyN), SVEP, ST, MyB, MyW, True, MyU, MySoils, DS, R, False, tempusercode, False)
                                    MySoil = SoilAt_XYZ(MyN, p2, R.RL(i).yp(k), ST, MyB, MyW, MySoils, tempusercode, False, DS, False, False, False)

                                    ' kp starts as the at-rest value 1 − sin(FR), with FR in
                                    ' degrees. For example, FR 30 gives 0.5. It is replaced only
                                    ' when a passive option is on.
                                    kp = 1.0 - System.Math.Sin(MySoil.FR * Math.PI / 180.0)
                                    ' Cohesion is scaled by the project factor ConvC before it
                                    ' enters the pressure formulas.
                                    MySoil.c *= CVT
                                    If ST.Resist_Kp = True Or ST.Resist_KpMult = True Then
                                        PKEY = 0.0
                                        ' Wall friction angle in radians. Type 0 uses none. Type 1
                                        ' uses DFRP percent of the soil angle, so FR 30 with DFRP
                                        ' 50 gives 15°, about 0.262 rad. Type 2 uses the fixed
                                        ' angle DFR. Any other type, or UseWallFRP off, leaves 0.
                                        If ST.UseWallFRP = True Then
                                            Select Case MyW.DFrictionType
                                                Case 0
                                                    PKEY = 0.0
                                                Case 1
                                                    PKEY = MySoil.FR * MyW.DFRP / 100 * Math.PI / 180.0
                                                Case 2
                                                    PKEY = MyW.DFR * Math.PI / 180.0
                                            End Select
                                        End If
                                        'Caquot
                                        If ST.Resist_UseCaquot = True Then
                                            ' Resist_CaquotEquation chooses between the Caquot
                                            ' equation and the Butée table. Only the Lancellotta
                                            ' and Coulomb forms receive the seismic coefficients
                                            ' Tkx and Tky.
                                            If ST.Resist_CaquotEquation = True Then
                                                kp = Caquot_Kp(MySoil.FR * Math.PI / 180.0, PKEY, 0.0, True, True)
                                            Else
                                                kp = Kp_ButteeTable(0.0, PKEY, MySoil.FR * Math.PI / 180.0, True, True)
                                            End If
                                            'Lancellotta
                                        ElseIf ST.Resist_UseLancellotta = True Then
                                            kp = Lancellota_Kp(MySoil.FR * Math.PI / 180.0, 0.0, PKEY, True, True, Tkx, Tky)
                                            'Coulomb
                                        Else
                                            kp = Coulomb_Kp((MySoil.FR) * Math.PI / 180.0, 0.0, Math.PI / 2, PKEY, True, True, Tkx, Tky)
                                        End If

                                        ' Passive pressure with a cohesion term, floored at zero.
                                        ' PHEAD 100, kp 3 and c 10 give 100×3 + 2×10×√3 ≈ 334.6.
                                        ' With Resist_KpMult set and Resist_KpDIV of 2, the value
                                        ' becomes about 167.3.
                                        max_kp_val = System.Math.Max((PHEAD * kp + 2.0 * MySoil.c * Math.Sqrt(kp)), 0.0)
                                        If ST.Resist_KpMult = True Then
                                            max_kp_val *= 1.0 / ST.Resist_KpDIV
                                        End If
                                    End If
                                    ' The at-rest checks run after the passive block and overwrite
                                    ' its result. If a passive option is also set, kp here is the
                                    ' passive coefficient rather than 1 − sin(FR).
                                    If ST.Resist_Ko = True Then
                                        max_kp_val = PHEAD * kp
                                    End If
                                    ' Resist_Ko_Custom is applied last, so it takes precedence.
                                    ' For example, PHEAD 100, kp 0.5 and Resist_Ko_M 1.2 give 60.
                                    If ST.Resist_Ko_Custom = True Then
                                        max_kp_val = PHEAD * kp * ST.Resist_Ko_M
                                    End If
                                    ' ShearKeyShearCapacity reads sxi at each lower index and sxj
                                    ' at the next index, so both arrays are filled with the same
                                    ' value.
                                    R.RL(i).sxi(k, MyN) = max_kp_val
                                    R.RL(i).sxj(k, MyN) = max_kp_val
                                Next
                            ElseIf System.Math.Round(R.RL(i).xp(0), 3) = System.Math.Round(CASE_9, 3) Then
                                ' k selects the end with the higher elevation, which is the top of
                                ' the key face.
                                If R.RL(i).yp(0) < R.RL(i).yp(j) Then
                                    k = j
                                Else
                                    k = 0
                                End If
                                SVEP = R.RL(i).up(k, MyN)
                                If UseCustomLineMode = True Then
                                    DS.LayerLines(0).GenerateEquivalentBoringAtX(MyN, CASE_9, DS, MyB, MySoils)
                                End If
                                ' The vertical stress at the top of the face, read at the face x
                                ' on GWT.Z, is kept in CASE_3. It is subtracted at every point, so
                                ' driving pressure starts from zero at the top: a top value of 40
                                ' and a point value of 90 leave a PHEAD of 50.
                                PHEAD = SVE(MyN, CASE_9, System.Math.Max(R.RL(i).yp(0), R.RL(i).yp(j)), GWT.Z(MyN), SVEP, ST, MyB, MyW, True, MyU, MySoils, DS, R, False, tempusercode, True)

                                CASE_3 = PHEAD
                                For k = 0 To j
                                    SVEP = R.RL(i).up(k, MyN)
                                    PHEAD = SVE(MyN, CASE_9, R.RL(i).yp(k), GWT.Z(MyN), SVEP, ST, MyB, MyW, True, MyU, MySoils, DS, R, False, tempusercode, True)
                                    PHEAD -= CASE_3
                                    MySoil = SoilAt_XYZ(MyN, CASE_9, R.RL(i).yp(k), ST, MyB, MyW, MySoils, tempusercode, False, DS, False, False, False)
                                    MySoil.c *= CVT
                                    ' The driving coefficient is either at-rest 1 − sin(FR) or the
                                    ' Coulomb active value. The active value uses the same wall
                                    ' friction types, but they are switched on by UseWallFRA
                                    ' instead of UseWallFRP.
                                    If ST.Drive_Ko = True Then
                                        CASE_1 = 1.0 - System.Math.Sin(MySoil.FR * Math.PI / 180.0)
                                        max_kp_val = PHEAD * CASE_1
                                    Else
                                        PKEY = 0.0
                                        If ST.UseWallFRA = True Then
                                            Select Case MyW.DFrictionType
                                                Case 0
                                                    PKEY = 0.0
                                                Case 1
                                                    PKEY = MySoil.FR * MyW.DFRP / 100 * Math.PI / 180.0
                                                Case 2
                                                    PKEY = MyW.DFR * Math.PI / 180.0
                                            End Select
                                        End If
                                        CASE_1 = Coulomb_Ka((MySoil.FR) * Math.PI / 180.0, Math.PI / 2, 0, PKEY, False, True)
                                        ' Active pressure with a cohesion term, floored at zero.
                                        ' Ka 0.33, PHEAD 50 and c 0 give 16.5. With c 10 the
                                        ' result is 16.5 − 2×10×√0.33 ≈ 5.0, and any negative
                                        ' result becomes 0.
                                        max_kp_val = System.Math.Max(CASE_1 * PHEAD - 2.0 * MySoil.c * (Math.Sqrt(CASE_1)), 0.0)
                                    End If

                                    R.RL(i).sxi(k, MyN) = max_kp_val
                                    R.RL(i).sxj(k, MyN) = max_kp_val
                                Next
                            End If
                        Else
                            ' Mirror case for a drive side above zero. The face at CASE_9 resists
                            ' and is sampled 0.01 left of p1 on GWT.Z. The face at CASE_10 drives
                            ' and is referenced on GWT.Zexc. Both faces are matched by exact
                            ' comparison.
                            If R.RL(i).xp(0) = CASE_9 Then
                                p1 -= 0.01
                                If UseCustomLineMode = True Then
                                    DS.LayerLines(0).GenerateEquivalentBoringAtX(MyN, p1, DS, MyB, MySoils)
                                End If
                                For k = 0 To j
                                    SVEP = R.RL(i).up(k, MyN)
                                    PHEAD = SVE(MyN, p1, R.RL(i).yp(k), GWT.Z(MyN), SVEP, ST, MyB, MyW, True, MyU, MySoils, DS, R, False, tempusercode, False)
                                    MySoil = SoilAt_XYZ(MyN, p1, R.RL(i).yp(k), ST, MyB, MyW, MySoils, tempusercode, False, DS, False, False, False)
                                    kp = 1.0 - System.Math.Sin(MySoil.FR * Math.PI / 180.0)
                                    MySoil.c *= CVT

                                    If ST.Resist_Kp = True Or ST.Resist_KpMult = True Then
                                        PKEY = 0.0
                                        If ST.UseWallFRP = True Then
                                            Select Case MyW.DFrictionType
                                                Case 0
                                                    PKEY = 0.0
                                                Case 1
                                                    PKEY = MySoil.FR * MyW.DFRP / 100 * Math.PI / 180.0
                                                Case 2
                                                    PKEY = MyW.DFR * Math.PI / 180.0
                                            End Select
                                        End If

                                        If ST.Resist_UseCaquot = True Then
                                            If ST.Resist_CaquotEquation = True Then
                                                kp = Caquot_Kp(MySoil.FR * Math.PI / 180.0, PKEY, 0.0, True, True)
                                            Else
                                                kp = Kp_ButteeTable(0.0, PKEY, MySoil.FR * Math.PI / 180.0, True, True)
                                            End If
                                        ElseIf ST.Resist_UseLancellotta = True Then
                                            kp = Lancellota_Kp(MySoil.FR * Math.PI / 180.0, 0.0, PKEY, True, True, Tkx, Tky)
                                        Else
                                            kp = Coulomb_Kp((MySoil.FR) * Math.PI / 180.0, 0.0, Math.PI / 2, PKEY, True, True, Tkx, Tky)
                                        End If

                                        ' Same passive formula and KpDIV division as in the branch
                                        ' for a drive side of zero or less.
                                        max_kp_val = System.Math.Max((PHEAD * kp + 2.0 * MySoil.c * Math.Sqrt(kp)), 0.0)
                                        If ST.Resist_KpMult = True Then
                                            max_kp_val *= 1.0 / ST.Resist_KpDIV
                                        End If
                                    End If
                                    If ST.Resist_Ko = True Then
                                        max_kp_val = PHEAD * kp
                                    End If
                                    If ST.Resist_Ko_Custom = True Then
                                        max_kp_val = PHEAD * kp * ST.Resist_Ko_M
                                    End If
                                    R.RL(i).sxi(k, MyN) = max_kp_val
                                    R.RL(i).sxj(k, MyN) = max_kp_val
                                Next
                            ElseIf R.RL(i).xp(0) = CASE_10 Then
                                If R.RL(i).yp(0) < R.RL(i).yp(j) Then
                                    k = j
                                Else
                                    k = 0
                                End If
                                SVEP = R.RL(i).up(k, MyN)
                                If UseCustomLineMode = True Then
                                    DS.LayerLines(0).GenerateEquivalentBoringAtX(MyN, CASE_10, DS, MyB, MySoils)
                                End If

                                ' Same top-of-face subtraction as the other driving branch, but
                                ' with the excavation-side water level and SVE's last flag False.
                                PHEAD = SVE(MyN, CASE_10, System.Math.Max(R.RL(i).yp(0), R.RL(i).yp(j)), GWT.Zexc(MyN), SVEP, ST, MyB, MyW, True, MyU, MySoils, DS, R, False, tempusercode, False)
                                CASE_3 = PHEAD
                                For k = 0 To j
                                    SVEP = R.RL(i).up(k, MyN)
                                    PHEAD = SVE(MyN, CASE_10, R.RL(i).yp(k), GWT.Zexc(MyN), SVEP, ST, MyB, MyW, True, MyU, MySoils, DS, R, False, tempusercode, False)
                                    PHEAD -= CASE_3
                                    MySoil = SoilAt_XYZ(MyN, CASE_10, R.RL(i).yp(k), ST, MyB, MyW, MySoils, tempusercode, False, DS, False, False, False)
                                    MySoil.c *= CVT
                                    If ST.Drive_Ko = True Then
                                        CASE_1 = 1.0 - System.Math.Sin(MySoil.FR * Math.PI / 180.0)
                                        max_kp_val = PHEAD * CASE_1
                                    Else
                                        PKEY = 0.0
                                        If ST.UseWallFRA = True Then
                                            Select Case MyW.DFrictionType
                                                Case 0
                                                    PKEY = 0.0
                                                Case 1
                                                    PKEY = MySoil.FR * MyW.DFRP / 100 * Math.PI / 180.0
                                                Case 2
                                                    PKEY = MyW.DFR * Math.PI / 180.0
                                            End Select
                                        End If
                                        CASE_1 = Coulomb_Ka((MySoil.FR) * Math.PI / 180.0, Math.PI / 2, 0, PKEY, False, True)
                                        max_kp_val = System.Math.Max(CASE_1 * PHEAD - 2.0 * MySoil.c * (Math.Sqrt(CASE_1)), 0.0)
                                    End If
                                    R.RL(i).sxi(k, MyN) = max_kp_val
                                    R.RL(i).sxj(k, MyN) = max_kp_val
                                Next
                            End If
                        End If
                    End If
                End If
            Next

        Catch MyException As System.Exception

        End Try
    End Sub
    ''' <summary>
    ''' Returns the net horizontal force on the vertical key faces, capped by the concrete shear
    ''' capacity of the wall slab at the key. It reads sxi, sxj and up for stage MyN, which are set
    ''' by Calculate_ShearKeyStresses with the same DR_Side.
    ''' </summary>
    Public Function ShearKeyShearCapacity(ByRef MyN As Integer, ByRef R As RT_Wall, ByRef MyW As Wall, ByRef DR_Side As Integer, ByRef MyU As Integer, ByRef CC As ConcreteCode, ByRef OptionIncludeAxial As Boolean) As Double
        Dim i, j, k As Integer
        Dim res As Double
        Dim RTS As Slab
        Dim jump, p1, p2, p3, p4, Dw As Double
        Dim Z_end, EL_chk As Double
        Dim f_value As Double = CC.Fv
        Dim UCQ, uc, uS, uF As Double
        Dim UCe, uSc, uFc As Double

        Try
            ' The reinforcement layers of RTS are reset before RT_Wall_GetSlabAtZ fills in the
            ' section below.
            Call SlabResetReinforcementLayers(RTS, 0, 0)
            p1 = R.x(0)
            p2 = p1 + R.B
            For i = 0 To R.RL.GetUpperBound(0)
                If R.RL(i).IsKey(0) Then
                    j = R.RL(i).yp.GetUpperBound(0)
                    EL_chk = 0.5 * (R.RL(i).yp(0) + R.RL(i).yp(j))
                    ' p3 and p4 are the body's two x limits at the face's mid-height. The face x
                    ' decides which sum the face feeds.
                    Find_RT_Xlimits_AtEL(R, EL_chk, p3, p4)

                    If R.RL(i).xp(0) = R.RL(i).xp(R.RL(i).xp.GetUpperBound(0)) Then
                        ' Z_end keeps the mid-height of the last vertical key face seen, and the
                        ' slab section for the capacity check is taken there. It stays 0 when no
                        ' such face exists.
                        Z_end = EL_chk
                        For k = 0 To j - 1
                            jump = Math.Abs(R.RL(i).yp(k) - R.RL(i).yp(k + 1))
                            ' Each step adds 0.5 × step height × (pore pressure at both ends +
                            ' sxi(k) + sxj(k + 1)). For example, height 0.5, up 10 and 12, sxi = sxj =
                            ' 40 gives 0.5 × 0.5 × (10 + 12 + 40 + 40) = 25.5.
                            EL_chk = 0.5 * jump * (R.RL(i).up(k, MyN) + R.RL(i).up(k + 1, MyN) + R.RL(i).sxi(k, MyN) + R.RL(i).sxj(k + 1, MyN))
                            ' Faces are assigned by the same DR_Side rule as
                            ' Calculate_ShearKeyStresses. uS collects the face that received
                            ' resisting pressure and uc the face that received driving pressure. A
                            ' face matching neither limit adds nothing.
                            If DR_Side <= 0 Then
                                If R.RL(i).xp(0) = p4 Then
                                    uS += EL_chk
                                ElseIf R.RL(i).xp(0) = p3 Then
                                    uc += EL_chk
                                End If
                            Else
                                If R.RL(i).xp(0) = p3 Then
                                    uS += EL_chk
                                ElseIf R.RL(i).xp(0) = p4 Then
                                    uc += EL_chk
                                End If
                            End If
                        Next
                    End If
                End If
            Next
        Catch

        End Try
        ' res is the resisting force minus the driving force, so 120 and 30 give 90. If the first
        ' Try fails partway, the partial sums gathered so far are used.
        res = uS - uc
        UCQ = 1
        uSc = 1
        uFc = 1
        ' The unit factors default to 1, so values in base units pass through unchanged.
        Try
            Call RT_Wall_GetSlabAtZ(R, Z_end, RTS, MyU, MyW.Fc, MyW.FyRebar, MyW.Econc, MyW.Esteel)
            ' For MyU of 2 or more, the slab is converted from unit system MyU − 1 to system 0.
            ' The force factor F then scales the net force, and 1/F scales the code factor Fv.
            If MyU >= 2 Then
                Dim CRT As UnitConversion
                CRT = DetermineUnitConvertor(UnitConvert(MyU - 1), UnitConvert(0))
                Call ModifyUnits_Slab(RTS, CRT, False)
                UCQ = 1 / CRT.F
                uFc = CRT.F
                uSc = CRT.M
            End If
            f_value *= UCQ
            uF = 0
            Dim AddIncidentalBending As Double
            AddIncidentalBending = 0
            ' The magnitude of the net force, in the slab's units, goes to Vconc_Cap_Rect, with uF
            ' and AddIncidentalBending both at 0.
            uS = uFc * Math.Abs(res)
            AddIncidentalBending = 0
            uc = f_value * Vconc_Cap_Rect(RTS, uF, AddIncidentalBending, 0, uS, 0, OptionIncludeAxial, False)

            ' The result is the smaller of capacity and net force: a capacity of 70 against 90
            ' returns 70, and a capacity of 150 returns 90. If this Try fails, res stays equal to
            ' the net force.
            res = Math.Min(uc, res)
        Catch

        End Try

        Return res
    End Function
    ''' <summary>
    ''' Sets the stage's excavation and surcharge indices on the wall, finds the driving side with
    ''' DrivingSide, and builds the stage message while a progress form is open. The form is closed
    ''' before the method returns.
    ''' </summary>
    Public Sub Calc_RT_Wal_Lateral_Pressures(ByRef MyN As Integer, ByRef ST As Stage, ByRef MyW As Wall, ByRef R As RT_Wall, ByRef GWT As GroundWater, ByRef MyB As Boring, ByRef MyI As ProjectInformation, ByRef MySoils() As Soil, ByRef tempUserCode As General_SoilCode, ByRef DS As DesignSection, ByRef Windex As Integer, ByRef UseCustomLineMode As Boolean)
        Dim formupdate As New Calc_Update
        formupdate.Show()
        MyW.iExc(MyN) = Find_iExc(MyW, ST)
        MyW.iSur(MyN) = Find_iSur(MyW, ST)
        Dim DR_Side, DR_SIDE_USER As Integer
        DR_Side = DrivingSide(MyN, MyW, ST, ST, GWT, MyB, MyI.UnitSystem, MySoils, tempUserCode, DS, Windex, UseCustomLineMode)
        ' DR_SIDE_USER takes the opposite sign of DR_Side. Any other DR_Side value leaves it at 0.
        If DR_Side = -1 Then
            DR_SIDE_USER = 1
        End If
        If DR_Side = 1 Then : DR_SIDE_USER = -1 : End If
        Calc_Message = "Stage " & MyN & " Calculations " + vbNewLine
        Calc_Message = Calc_Message & "Conventional: Driving Pressure Calculations Slope Check"
        ' Refresh errors are ignored, so the form is always closed afterwards.
        Try
            formupdate.Refresh()
        Catch ex As System.Exception

        End Try
        formupdate.Close()
    End Sub
    ''' <summary>
    ''' Visits only lines not flagged IsAtBot(0) whose first and last points differ in elevation,
    ''' and steps through each of their points. Bottom lines and level lines are skipped.
    ''' </summary>
    Public Sub Set_RT_Wall_Lat_Stresses(ByRef MyN As Integer, ByVal DR_SIDE As Integer, ByRef ST As Stage, ByRef MyW As Wall, ByRef R As RT_Wall, ByRef GWT As GroundWater, ByRef MyB As Boring, ByRef MyI As ProjectInformation)
        Dim i, j, k As Integer

        For i = 0 To R.RL.GetUpperBound(0)
            If R.RL(i).IsAtBot(0) = False Then
                k = R.RL(i).xp.GetUpperBound(0)
                If (R.RL(i).yp(0) = R.RL(i).yp(k)) = False Then
                    For j = 0 To k
                        If DR_SIDE = -1 Then

                        ElseIf DR_SIDE = 1 Then

                        End If

                    Next
                End If
            End If
        Next
    End Sub
End Module
