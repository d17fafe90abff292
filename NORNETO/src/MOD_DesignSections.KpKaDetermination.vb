' Builds the per-layer passive (Kp) and active (Ka) earth-pressure notes shown for the left and
' right sides of a wall at one stage, as formatted strings with one entry per boring layer.
' Determine_KpKaWallNotes drives the work. In spring stages it first tries
' PARATIE_GenerateAutomaticEQ_KaKP_Comments and returns its rounded values at once; if that is not
' used, it calls PARATIE_SetLayerKpKaForStage for each layer. In other stages it reduces each
' layer's friction angle by the soil-code factor and calls Determine_KpStage and
' Determine_KaStage. Those two pick a surface slope per side, a wall friction angle and a formula
' for the coefficient. In spring stages they also scale the layer's spring coefficient by the
' ratio of that formula's result to the Rankine value. A positive DR_Side swaps the left and right
' values everywhere.
Option Strict Off
Option Explicit On

Imports NORNETO.ModMain

Partial Module MOD_DesignSections
    ''' <summary>
    ''' Returns True only when the automatic-equation path filled the notes. Each output array and
    ''' both warning arrays are reallocated here, so the caller's previous contents are discarded. A
    ''' note may hold a plain number, "Wedge", a "min. " prefix, a "(value)x factor" form or a
    ''' "value/F_RES" form.
    ''' </summary>
    Public Function Determine_KpKaWallNotes(ByRef MyN As Integer, ByRef ST As ModMain.Stage, ByRef MyW As ModMain.Wall, ByRef SL() As MODsoils.Soil, ByRef FStanFR As Double, ByRef MyB As ModBorings.Boring,
                                           ByRef tempKPLs() As String, ByRef tempKPRs() As String,
                                            ByRef tempKALs() As String, ByRef tempKARs() As String, ByRef DS As DesignSection, ByRef GWT As MODwater.GroundWater,
                                            ByRef WarningSlopeExceedsFRupB() As Boolean, ByRef WarningSlopeExceedsFRdownB() As Boolean, ByRef UseCustomLineMode As Boolean, ByRef DR_Side As Integer, ByRef STcode As ModMain.Stage, ByRef Windex As Integer) As Boolean

        ' Stays False unless the spring branch sets it, so the non-spring path always ends by
        ' returning False.
        Dim USEparatieAutoEq As Boolean

        Dim i As Integer, iTemp As Integer, ii As Integer, iCodes As Integer
        Dim VshearTemp As Double

        Dim LNS As Integer
        Dim SD As Boolean
        Dim OKL As Boolean, OKR As Boolean
        Dim KpL As Double, KpR As Double, KaL As Double, KaR As Double

        Dim TempVal As Double, TEMPval2 As Double

        Dim CalcMethod As String

        Dim UserFR As MOD_SoilCodes.General_SoilCode

        Dim KP_RatAtEnd As Double

        Dim NumSpringLayers As Integer = 0

        'per layer values for spring analysis
        Dim vLayer_IsClay() As Boolean, VminIsKp() As Boolean
        Dim vTopEarth() As Double, vBottomEarth() As Double
        Dim KpLBase() As Double, KpRBase() As Double, KaLBase() As Double, KaRBase() As Double
        Dim KpLRect() As Double, KpRRect() As Double, KaLRect() As Double
        Dim KpLFinal() As Double, KpRFinal() As Double, KaLFinal() As Double, KaRFinal() As Double
        Dim KoL() As Double, KoR() As Double
        Dim GlobalMultL() As Double, GlobalMultR() As Double
        Dim KpLClay() As Double, KpRClay() As Double, KaLClay() As Double, KaRClay() As Double
        Dim KpLDelta() As Double, KpRDelta() As Double
        Dim Kp_L_NopileRed() As Double, Kp_R_NoPileRed() As Double, KA_L_NopileRed() As Double, KA_R_NoPileRed() As Double
        Dim MinFR_L() As Double, MinFR_R() As Double
        Dim Kp_L_MINFR() As Double, Kp_R_MINFR() As Double, KA_L_MINFR() As Double, KA_R_MINFR() As Double
        Dim D_L_DriveRes() As Double, D_R_DriveRes() As Double
        Dim NoteKpL() As String, NoteKpR() As String, NoteKaL() As String, NoteKaR() As String
        Dim NoteKoL() As String, NoteKoR() As String, NoteMethod() As String

        'values from the automatic equations
        Dim KALsCustom() As Double, KPLsCustom() As Double
        Dim KALsCustomRect() As Double, KPLsCustomRect() As Double
        Dim KARsCustomRect() As Double, KPRsCustomRect() As Double
        Dim KARsCustom() As Double, KPRsCustom() As Double

        ' Soil-code multipliers. They are reset to 1 for each layer, and a value of 1 means no
        ' factoring for layers that use no code.
        Dim FR_Fg_KAKP As Double = 1
        Dim d_multFR As Double = 1
        Dim s_multES As Double = 1
        Dim s_multESR As Double = 1
        Dim d_multES As Double = 1

        Dim FirstSpoilterCode As Integer
        Dim FirstSpoilterCodeCase As Integer

        Dim IndexZZ As Integer
        ' UserFR needs one slot because the code copies the selected soil-code case into S(0) and
        ' passes it on to the Kp and spring routines.
        ReDim UserFR.S(0)

        Dim UsePatKaKp As Boolean = True

        With ST
            ' Spring use in the first stage of the design section turns this flag off before any
            ' layer is processed.
            If DS.Stages(0).UseSprings Then UsePatKaKp = False
            Try
                'Get highest layer count
                LNS = MyB.Layers.GetUpperBound(0) - 1
                MOD_SoilCodes.Reset_SoilCode(UserFR)

                ReDim tempKPLs(LNS)
                ReDim tempKPRs(LNS)

                ReDim tempKALs(LNS)
                ReDim tempKARs(LNS)

                ReDim WarningSlopeExceedsFRupB(LNS)
                ReDim WarningSlopeExceedsFRdownB(LNS)

                ' These per-layer work arrays are only allocated for spring stages, and only that
                ' branch reads or writes them.
                If .UseSprings Then
                    ReDim NoteKpL(LNS)
                    ReDim NoteKpR(LNS)
                    ReDim NoteKaL(LNS)
                    ReDim NoteKaR(LNS)
                    ReDim NoteKoL(LNS)
                    ReDim NoteKoR(LNS)
                    ReDim NoteMethod(LNS)

                    ReDim vLayer_IsClay(LNS)
                    ReDim VminIsKp(LNS)

                    ReDim vTopEarth(LNS)
                    ReDim vBottomEarth(LNS)

                    ReDim KpLBase(LNS)
                    ReDim KpRBase(LNS)
                    ReDim KaLBase(LNS)
                    ReDim KaRBase(LNS)

                    ReDim KpLRect(LNS)
                    ReDim KpRRect(LNS)
                    ReDim KaLRect(LNS)

                    ReDim KpLFinal(LNS)
                    ReDim KpRFinal(LNS)
                    ReDim KaLFinal(LNS)
                    ReDim KaRFinal(LNS)

                    ReDim KoL(LNS)
                    ReDim KoR(LNS)

                    ReDim GlobalMultL(LNS)
                    ReDim GlobalMultR(LNS)

                    ReDim KpLClay(LNS)
                    ReDim KpRClay(LNS)
                    ReDim KaLClay(LNS)
                    ReDim KaRClay(LNS)

                    ReDim Kp_L_NopileRed(LNS)
                    ReDim Kp_R_NoPileRed(LNS)
                    ReDim KA_L_NopileRed(LNS)
                    ReDim KA_R_NoPileRed(LNS)

                    ReDim KpLDelta(LNS)
                    ReDim MinFR_L(LNS)
                    ReDim KpRDelta(LNS)
                    ReDim MinFR_R(LNS)

                    ReDim Kp_R_MINFR(LNS)
                    ReDim KA_L_MINFR(LNS)

                    ReDim D_L_DriveRes(LNS)
                    ReDim D_R_DriveRes(LNS)

                    ReDim Kp_L_MINFR(LNS)
                    ReDim KA_R_MINFR(LNS)
                    ReDim Kp_L_MINFR(LNS)
                    ReDim KA_R_MINFR(LNS)

                    ' The automatic-equation arrays are indexed from 1, so below slot ii reads
                    ' index ii + 1.
                    USEparatieAutoEq = PARATIE_GenerateAutomaticEQ_KaKP_Comments(MyN, MyW, ST, GWT, MyB, Soils, DS.ProjectInfo, DS, CalcMethod, Windex, _
                                                                 UseCustomLineMode, KALsCustom, KPLsCustom, KALsCustomRect, KPLsCustomRect, KARsCustomRect, KPRsCustomRect, KARsCustom, _
                                                                 KPRsCustom, DR_Side)
                    If USEparatieAutoEq Then
                        Dim indexMod As Integer
                        ' DR_Side <= 0 keeps left as left; any positive value writes the
                        ' right-side values into the left notes and the left-side values into the
                        ' right notes.
                        If DR_Side <= 0 Then
                            For ii = 0 To LNS
                                indexMod = ii + 1
                                tempKALs(ii) = Math.Round(KALsCustom(indexMod), 3)
                                tempKPLs(ii) = Math.Round(KPLsCustom(indexMod), 3)

                                tempKARs(ii) = Math.Round(KARsCustom(indexMod), 3)
                                tempKPRs(ii) = Math.Round(KPRsCustom(indexMod), 3)
                            Next
                        Else
                            For ii = 0 To LNS
                                indexMod = ii + 1
                                tempKALs(ii) = Math.Round(KARsCustom(indexMod), 3)
                                tempKPLs(ii) = Math.Round(KPRsCustom(indexMod), 3)

                                tempKARs(ii) = Math.Round(KALsCustom(indexMod), 3)
                                tempKPRs(ii) = Math.Round(KPLsCustom(indexMod), 3)
                            Next
                        End If
                        ' The early return skips the per-layer loop, so no soil-code factoring or
                        ' Wedge checks apply to these values.
                        Return USEparatieAutoEq
                    End If

                End If

                ' The stage's soil-code index and case pick which SoilCodes entry supplies the
                ' factors when a single code is used.
                FirstSpoilterCode = STcode.SoilCode_Index
                FirstSpoilterCodeCase = STcode.SoilCode_Case


                For i = 1 To LNS + 1
                    iTemp = MyB.Layers(i)
                    ii = i - 1

                    ' The layer's friction angle is converted from degrees to radians. TempVal
                    ' keeps this unreduced, undrained-adjusted-free angle and is later passed as
                    ' the base angle.
                    VshearTemp = SL(iTemp).FR
                    VshearTemp *= 0.017453292519943295

                    'saved value
                    TempVal = VshearTemp
                    IndexZZ = -1
                    ' UndrainedAnalysis 0 keeps the clay's friction, 1 zeroes it for every clay,
                    ' and 2 zeroes it only for clays not marked drained.
                    If SL(iTemp).IsClay Then
                        Select Case .UndrainedAnalysis
                            Case 0
                                'nothing
                            Case 1
                                VshearTemp = 0.0#
                            Case 2
                                If Not SL(iTemp).IsDrained Then
                                    VshearTemp = 0.0#
                                End If
                        End Select
                    End If

                    ' Resetting here stops one layer's code factors from carrying over to a layer
                    ' that is not part of the variation.
                    FR_Fg_KAKP = 1
                    d_multFR = 1.0#
                    d_multES = 1.0#
                    SD = False

                    s_multESR = 1.0#
                    s_multES = 1.0#


                    CalcMethod = ""

                    'code 
                    If (SL(iTemp).UseInVariation = True And STcode.SoilCode_Use = True) And Not STcode.UseMultipleCodes Then
                        FR_Fg_KAKP = SoilCodes(FirstSpoilterCode).S(FirstSpoilterCodeCase).F_Fr
                        s_multESR = SoilCodes(FirstSpoilterCode).S(FirstSpoilterCodeCase).F_gDSTAB
                        s_multES = SoilCodes(FirstSpoilterCode).S(FirstSpoilterCodeCase).F_gSTAB
                        d_multES = SoilCodes(FirstSpoilterCode).S(FirstSpoilterCodeCase).F_DriveEarth


                        d_multFR = 1.0# / (SoilCodes(FirstSpoilterCode).S(FirstSpoilterCodeCase).F_RES)

                        UserFR.S(0) = SoilCodes(FirstSpoilterCode).S(FirstSpoilterCodeCase)
                        ' With DivideRatEnd in a spring stage, Kp is not divided here. F_RES is
                        ' kept instead and appended after a slash in the right-side passive note.
                        If .UseSprings Then
                            If SoilCodes(FirstSpoilterCode).S(FirstSpoilterCodeCase).DivideRatEnd Then
                                d_multFR = 1
                                KP_RatAtEnd = SoilCodes(FirstSpoilterCode).S(FirstSpoilterCodeCase).F_RES
                                SD = True
                            End If
                        End If
                    ElseIf (SL(iTemp).UseInVariation = True And STcode.UseMultipleCodes = True) Then
                        'apply
                        Dim UserCaseCount2 As Integer = UserSoilCodes.GetUpperBound(0)
                        For iCodes = 0 To UserCaseCount2
                            If ST.Mult_Codes(iCodes) Then
                                FR_Fg_KAKP = Math.Max(UserSoilCodes(iCodes).S(0).F_Fr, FR_Fg_KAKP)
                                s_multESR = UserSoilCodes(iCodes).S(0).F_gDSTAB
                                s_multES = UserSoilCodes(iCodes).S(0).F_gSTAB
                                d_multES = UserSoilCodes(iCodes).S(0).F_DriveEarth
                                TEMPval2 = (1.0# / (UserSoilCodes(iCodes).S(0).F_RES))
                                If TEMPval2 <= d_multFR Then
                                    d_multFR = TEMPval2
                                    UserFR.S(0) = UserSoilCodes(iCodes).S(0)
                                    'test multi code
                                    If UserSoilCodes(iCodes).S(0).DivideRatEnd And .UseSprings Then
                                        d_multFR = 1
                                        KP_RatAtEnd = UserSoilCodes(iCodes).S(0).F_RES
                                        SD = True
                                    End If

                                End If
                                ' IndexZZ starts at -1 and counts selected codes. The "min. "
                                ' prefix is added once a second code is selected (IndexZZ = 1).
                                IndexZZ = IndexZZ + 1
                            End If
                            If IndexZZ > 0 Then CalcMethod = "min. "
                        Next iCodes
                    End If

                    ' Spring stages delegate the layer to PARATIE_SetLayerKpKaForStage. The Final
                    ' and Clay arrays read below are formatted into the notes.
                    If .UseSprings Then
                        vLayer_IsClay(ii) = SL(iTemp).IsClay

                        UsePatKaKp = False
                        PARATIE_SetLayerKpKaForStage(MyN, MyB, i, SL, ST, MyW, NumSpringLayers, DS.ProjectInfo,
                                 UserFR, DS, GWT, vLayer_IsClay(ii), VminIsKp(ii), vTopEarth(ii), vBottomEarth(ii), KpLBase(ii), KpRBase(ii), KaLBase(ii), KaRBase(ii),
                                 KpLRect(ii), KpRRect(ii), KaLRect(ii), KpLFinal(ii), KpRFinal(ii), KaLFinal(ii), KaRFinal(ii), KoL(ii), KoR(ii),
                                 NoteKpL(ii), NoteKpR(ii), NoteKaL(ii), NoteKaR(ii), NoteKoL(ii), NoteKoR(ii), NoteMethod(ii),
                                 UserFR.S(0).UseGlobalMultiplierInParatie, GlobalMultL(ii), GlobalMultR(ii), DS.UseActualKpEquationsInParatie, UsePatKaKp,
                                 WarningSlopeExceedsFRupB(ii), WarningSlopeExceedsFRdownB(ii), UseCustomLineMode,
                                 KpLClay(ii), KpRClay(ii), KaLClay(ii), KaRClay(ii), KpLDelta(ii), KpRDelta(ii),
                                 Kp_L_NopileRed(ii), Kp_R_NoPileRed(ii), KA_L_NopileRed(ii), KA_R_NoPileRed(ii), MinFR_L(ii), MinFR_R(ii),
                                 Kp_L_MINFR(ii), Kp_R_MINFR(ii), KA_L_MINFR(ii), KA_R_MINFR(ii), D_L_DriveRes(ii), D_R_DriveRes(ii), vbTab, STcode, Windex)

                        ' With the global multiplier on, the active note reads as
                        ' "(Ka)xF_DriveEarth". With SD set, the passive note gets "/F_RES"
                        ' appended, for example "3.215/1.4".
                        If DR_Side <= 0 Then
                            If Not UserFR.S(0).UseGlobalMultiplierInParatie Then
                                tempKALs(ii) = CalcMethod & Math.Round(KaLFinal(ii), 3)
                            Else
                                tempKALs(ii) = CalcMethod & "(" & Math.Round(KaLFinal(ii), 3) & ")x" & Math.Round(UserFR.S(0).F_DriveEarth, 3)
                            End If
                            tempKPLs(ii) = CalcMethod & Math.Round(KpLFinal(ii), 3)
                            tempKARs(ii) = CalcMethod & Math.Round(KaRFinal(ii), 3)
                            tempKPRs(ii) = CalcMethod & Math.Round(KpRFinal(ii), 3)
                            If SD Then tempKPRs(ii) = CalcMethod & Math.Round(KpRFinal(ii), 3) & "/" & Math.Round(KP_RatAtEnd, 3)
                        Else
                            tempKPLs(ii) = CalcMethod & Math.Round(KpRFinal(ii), 3)
                            tempKALs(ii) = CalcMethod & Math.Round(KaRFinal(ii), 3)
                            If SD Then tempKPLs(ii) = CalcMethod & Math.Round(KpRFinal(ii), 3) & "/" & Math.Round(KP_RatAtEnd, 3)
                            tempKARs(ii) = CalcMethod & Math.Round(KaLFinal(ii), 3)
                            If Not UserFR.S(0).UseGlobalMultiplierInParatie Then
                                tempKARs(ii) = CalcMethod & Math.Round(KaLFinal(ii), 3)
                            Else
                                tempKARs(ii) = CalcMethod & "(" & Math.Round(KaLFinal(ii), 3) & ")x" & Math.Round(UserFR.S(0).F_DriveEarth, 3)
                            End If
                            tempKPRs(ii) = CalcMethod & Math.Round(KpLFinal(ii), 3)
                        End If

                        ' For clay layers the clay coefficients replace the notes just written,
                        ' following the same side and multiplier rules.
                        If vLayer_IsClay(ii) Then
                            If DR_Side <= 0 Then
                                If Not UserFR.S(0).UseGlobalMultiplierInParatie Then
                                    tempKALs(ii) = Math.Round(KaLClay(ii), 3)
                                Else
                                    tempKALs(ii) = CalcMethod & "(" & Math.Round(KaLClay(ii), 3) & ")x" & Math.Round(UserFR.S(0).F_DriveEarth, 3)
                                End If
                                tempKPLs(ii) = CalcMethod & Math.Round(KpLClay(ii), 3)
                                tempKARs(ii) = CalcMethod & Math.Round(KaRClay(ii), 3)
                                tempKPRs(ii) = CalcMethod & Math.Round(KpRClay(ii), 3)
                                If SD Then tempKPRs(ii) = tempKPRs(ii) & "/" & Math.Round(KP_RatAtEnd, 3)
                            Else
                                If Not UserFR.S(0).UseGlobalMultiplierInParatie Then
                                    tempKARs(ii) = CalcMethod & Math.Round(KaLFinal(ii), 3)
                                Else
                                    tempKARs(ii) = CalcMethod & "(" & Math.Round(KaLClay(ii), 3) & ")x" & Math.Round(UserFR.S(0).F_DriveEarth, 3)
                                End If
                                If Not UserFR.S(0).UseGlobalMultiplierInParatie Then tempKARs(ii) = CalcMethod & Math.Round(KaLClay(ii), 3)
                                tempKPLs(ii) = CalcMethod & Math.Round(KpRClay(ii), 3)
                                If SD Then tempKPLs(ii) = tempKPLs(ii) & "/" & Math.Round(KP_RatAtEnd, 3)
                                tempKALs(ii) = CalcMethod & Math.Round(KaRClay(ii), 3)
                                tempKPRs(ii) = CalcMethod & Math.Round(KpLClay(ii), 3)
                            End If
                        End If
                    Else

                        'new 4.0.2 'reduce Fr here as call has FR base
                        FStanFR = FR_Fg_KAKP

                        ' The friction angle is reduced through its tangent. For example, 30° with
                        ' a factor of 1.25 gives tan 0.577 / 1.25 = 0.462, which is about 24.8°.
                        ' FStanFR passes the factor back to the caller.
                        VshearTemp = Math.Atan(Math.Tan(VshearTemp) / FStanFR)
                        'end new 4.0.2

                        OKL = False : OKR = False

                        ' The angle is already in radians, so IsRad is True. When OKL or OKR comes
                        ' back False, that side's surface is not simple and the note reads "Wedge"
                        ' instead of a number.
                        Determine_KpStage(VshearTemp, True, ST, MyW, KpL, KpR, OKL, OKR, True, SL(iTemp).KpP, TempVal, UserFR)


                        If Not OKL Then

                            tempKPLs(ii) = CalcMethod & "Wedge"
                        Else
                            ' Only the passive notes are multiplied by the resistance factor
                            ' d_multFR. The active driving factor is shown as text instead.
                            tempKPLs(ii) = CalcMethod & Math.Round(KpL * d_multFR, 3)
                        End If

                        If Not OKR Then
                            tempKPRs(ii) = CalcMethod & "Wedge"
                        Else
                            tempKPRs(ii) = CalcMethod & Math.Round(KpR * d_multFR, 3)
                        End If

                        OKL = False : OKR = False
                        ' Ka uses the same reduced angle, with KaP as the spring coefficient and
                        ' TempVal as the base angle.
                        Determine_KaStage(VshearTemp, True, ST, MyW, KaL, KaR, OKL, OKR, True, SL(iTemp).KaP, TempVal)

                        If Not OKL Then
                            tempKALs(ii) = CalcMethod & "Wedge"
                        Else
                            ' When d_multES differs from 1, it is not multiplied in; it appears as
                            ' "(Ka)x factor" in the note.
                            If d_multES = 1.0# Then
                                tempKALs(ii) = CalcMethod & Math.Round(KaL, 3)
                            Else
                                tempKALs(ii) = "(" & CalcMethod & Math.Round(KaL, 3) & ")x " & Math.Round(d_multES, 3)
                            End If
                        End If

                        If Not OKR Then
                            tempKARs(ii) = "Wedge"
                        Else
                            If d_multES = 1.0# Then
                                tempKARs(ii) = CalcMethod & Math.Round(KaR, 3)
                            Else
                                tempKARs(ii) = "(" & CalcMethod & Math.Round(KaR, 3) & ")x " & Math.Round(d_multES, 3)
                            End If
                        End If

                    End If
                Next i
            Catch
            End Try
        End With
        ' Any exception inside the loop is swallowed. Entries not reached stay as ReDim left them.
        Return USEparatieAutoEq
    End Function
    ''' <summary>
    ''' Computes the horizontal-or-inclined passive coefficient for each side of the wall at a
    ''' stage. KpOKL and KpOKR report whether that side's surface allowed a closed-form value; if
    ''' not, the coefficient is left unchanged.
    ''' </summary>
    Public Sub Determine_KpStage(ByRef MyFR As Double, ByRef IsRad As Boolean, ByRef ST As ModMain.Stage, ByRef MyW As ModMain.Wall, ByRef KpLval As Double,
                          ByRef KpRval As Double, ByRef KpOKL As Boolean, ByRef KpOKR As Boolean,
                          ByRef GetToHorizontalB As Boolean, ByRef KpSprings As Double,
                          ByRef MyFRbase As Double, ByRef tempUserCode As MOD_SoilCodes.General_SoilCode)
        Dim Alpha_L_ActPressur As Double  'angle to the surface to left of wall
        Dim Alpha_R_ActPressur As Double  'angle to the surface to right of wall
        Dim USEsimpleR As Boolean, USEsimpleL As Boolean

        Dim UseLogSpiralKp As Boolean = False
        Dim UseLogSpiralKa As Boolean = False

        ' SingleStageSurfaceAlpha returns the surface angle for one side and whether that side
        ' counts as a simple surface.
        USEsimpleL = SingleStageSurfaceAlpha(Alpha_L_ActPressur, ST, True)
        USEsimpleR = SingleStageSurfaceAlpha(Alpha_R_ActPressur, ST, False)
        Dim FS As Double, KPspringsBASE As Double
        ' FS holds the base angle as it came in. It is used below only for the Rankine reference
        ' in spring stages.
        FS = MyFRbase
        Dim Kp_Soil_L_Resist As Double, Kp_Soil_R_Resist As Double

        Dim Del As Double, FR As Double

        Dim EQ_Kh As Double, EQ_Kv As Double

        FR = MyFR

        If Not IsRad Then
            FR *= 0.017453292519943295
            MyFRbase = MyFRbase * 0.017453292519943295
        End If

        ' When earthquake loading is on, the horizontal coefficient uses the magnitude of EQ_ax.
        ' Both coefficients are scaled by the code's F_EQ; otherwise both stay 0.
        If ST.EQ_Use Then
            EQ_Kh = Math.Abs(ST.EQ_ax)
            EQ_Kv = ST.EQ_ay

            EQ_Kh *= tempUserCode.S(0).F_EQ
            EQ_Kv *= tempUserCode.S(0).F_EQ
        End If

        ' DFrictionType 0 gives no wall friction, 1 gives a percentage of the soil angle, and 2
        ' gives a fixed angle in degrees. For example, DFRP = 50 with a 30° friction angle gives
        ' 15°.
        Select Case MyW.DFrictionType
            Case 0
            Case 1
                Del = MyW.DFRP * FR / 100.0#
            Case 2
                Del = MyW.DFR * Math.PI / 180.0#
        End Select

        ' A zero friction angle also forces zero wall friction. This happens, for example, for
        ' clays zeroed in undrained analysis.
        If FR = 0 Then Del = 0

        If Not ST.UseWallFRP Then
            Del = 0
        End If

        Dim LogSprial As Boolean

        ' The order of preference is Lancellota_Kp, then Caquot (as an equation or
        ' Kp_ButteeTable), then Coulomb_Kp as the default. Only the Lancellota and Coulomb paths
        ' take the earthquake coefficients.
        If USEsimpleL Then

            If ST.Resist_UseLancellotta Then
                LogSprial = True
                Kp_Soil_L_Resist = Lancellota_Kp(FR, Alpha_L_ActPressur, Del, LogSprial, GetToHorizontalB, EQ_Kh, EQ_Kv)
            ElseIf ST.Resist_UseCaquot Then
                If ST.Resist_CaquotEquation Then
                    Kp_Soil_L_Resist = Kp_CaquotKerisel(FR, Del, Alpha_L_ActPressur, True, GetToHorizontalB)
                Else
                    LogSprial = True
                    Dim IsKerisel As Boolean = True
                    Kp_Soil_L_Resist = Kp_ButteeTable(Alpha_L_ActPressur, Del, FR, LogSprial, IsKerisel)
                End If
            Else

                ' Coulomb_Kp receives a fixed angle of π/2 radians (90°) for this argument.
                Dim KA_Uval As Double = Math.PI / 2
                LogSprial = True
                Kp_Soil_L_Resist = Coulomb_Kp(FR, Alpha_L_ActPressur, KA_Uval, Del, LogSprial, GetToHorizontalB, EQ_Kh, EQ_Kv)

            End If
            KpLval = Kp_Soil_L_Resist
            KpOKL = True
        Else
            KpOKL = False
        End If

        If USEsimpleR Then
            If ST.Resist_UseLancellotta Then
                LogSprial = True
                Kp_Soil_R_Resist = Lancellota_Kp(FR, Alpha_R_ActPressur, Del, LogSprial, GetToHorizontalB, EQ_Kh, EQ_Kv)
            ElseIf ST.Resist_UseCaquot Then
                If ST.Resist_CaquotEquation Then
                    Kp_Soil_R_Resist = Kp_CaquotKerisel(FR, Del, Alpha_R_ActPressur, True, GetToHorizontalB)
                Else
                    LogSprial = True
                    Dim IsKerisel As Boolean = True
                    Kp_Soil_R_Resist = Kp_ButteeTable(Alpha_R_ActPressur, Del, FR, LogSprial, IsKerisel)
                End If
            Else
                Dim KA_Uval As Double = Math.PI / 2
                LogSprial = True
                Kp_Soil_R_Resist = Coulomb_Kp(FR, Alpha_R_ActPressur, KA_Uval, Del, LogSprial, GetToHorizontalB, EQ_Kh, EQ_Kv)

            End If
            KpRval = Kp_Soil_R_Resist
            KpOKR = True
        Else
            KpOKR = False
        End If

        ' In spring stages the layer's spring Kp is scaled by the chosen formula's ratio to
        ' Rankine_Kp at the base angle. For example, a spring Kp of 3 with a formula value of 4.5
        ' and a Rankine value of 3 gives 4.5. A non-simple side gets the spring value unscaled.
        If ST.UseSprings Then
            Dim KpSpr As Double = KpSprings

            KPspringsBASE = (Rankine_Kp(FS, True))

            If KpOKR Then KpRval = KpSpr * Kp_Soil_R_Resist / KPspringsBASE Else KpRval = KpSpr

            If KpOKL Then KpLval = KpSpr * Kp_Soil_L_Resist / KPspringsBASE Else KpLval = KpSpr
        End If
    End Sub
    ''' <summary>
    ''' Active counterpart of Determine_KpStage. It always uses Coulomb_Ka, ignores earthquake
    ''' loading, and gates wall friction with UseWallFRA instead of UseWallFRP.
    ''' </summary>
    Public Sub Determine_KaStage(ByRef MyFR As Double, ByRef IsRad As Boolean, ByRef ST As ModMain.Stage, ByRef MyW As ModMain.Wall, ByRef KaLval As Double,
                         ByRef KaRval As Double, ByRef KaOKL As Boolean, ByRef KaOKR As Boolean, ByRef GetToHorizontalB As Boolean, ByRef KaSprings As Double, ByRef MyFRbase As Double)
        Dim Alpha_L_ActPressur As Double  'angle to the surface to left of wall -for active presure usage
        Dim Alpha_R_ActPressur As Double  'angle to the surface to right of wall - for active presure usage
        Dim USEsimpleR As Boolean, USEsimpleL As Boolean

        USEsimpleL = SingleStageSurfaceAlpha(Alpha_L_ActPressur, ST, True)
        USEsimpleR = SingleStageSurfaceAlpha(Alpha_R_ActPressur, ST, False)
        Dim FS As Double, KPspringsBASE As Double
        FS = MyFRbase
        Dim KaL As Double, KaR As Double

        Dim Del As Double, FR As Double


        FR = MyFR

        ' Unlike the passive routine, FS is converted here too, so the Rankine reference angle is
        ' in radians whenever the input was in degrees.
        If Not IsRad Then
            FR *= 0.017453292519943295
            FS = FS * 0.017453292519943295
        End If


        Select Case MyW.DFrictionType
            Case 0
            Case 1
                Del = MyW.DFRP * FR / 100.0#
            Case 2
                Del = MyW.DFR * Math.PI / 180.0#
        End Select

        If Not ST.UseWallFRA Then
            Del = 0
        End If

        If USEsimpleL Then
            ' Coulomb_Ka receives a fixed angle of π/2 (90°) and this side's surface angle.
            KaL = Coulomb_Ka(FR, Math.PI / 2, Alpha_L_ActPressur, Del, True, GetToHorizontalB)
            KaLval = KaL
            KaOKL = True
        Else
            KaOKL = False
        End If

        If USEsimpleR Then
            KaR = Coulomb_Ka(FR, Math.PI / 2, Alpha_R_ActPressur, Del, True, GetToHorizontalB)
            KaRval = KaR
            KaOKR = True
        Else
            KaOKR = False
        End If

        ' The spring Ka is scaled by Coulomb_Ka / Rankine_Ka at the base angle. A side without a
        ' simple surface gets the spring value unscaled.
        If ST.UseSprings Then
            Dim KaSpr As Double = KaSprings
            Dim useKa As Boolean = True
            KPspringsBASE = (Rankine_Ka(FS, useKa))

            If KaOKR Then KaRval = KaSpr * KaR / KPspringsBASE Else KaRval = KaSpr

            If KaOKL Then KaLval = KaSpr * KaL / KPspringsBASE Else KaLval = KaSpr
        End If
    End Sub


End Module
