' Derives the factored strengths and earth pressure coefficients that one layer of the boring
' contributes to one stage, returning base (B), uphill (U) and downhill (D) values through ByRef
' arguments plus report strings that spell out each formula. Clay layers take their own branch,
' which factors undrained strength or friction by the selected soil code and, outside conventional
' mode, hands off to Paratie_SetClayKaKpForStage before exiting. Other layers, and drained clays
' in conventional mode, factor friction and cohesion, then scale the soil's stored Kp and Ka by a
' theoretical ratio. The surface angles SU0 and DF_base steer which theory is called on each side.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Math
Partial Module MOD_PARATIE
    ''' <summary>
    ''' All results come back through ByRef arguments. iLayer indexes MyB.Layers, whose entry in
    ''' turn indexes MySoils, so both must be in range or the first soil lookup throws before any
    ''' Try block is reached. Suffix B marks a value copied from the soil record, U and D the two
    ''' sides of the wall. The cv and pk variants are filled only on the clay path. MySpaceS is the
    ''' indent put in front of most report lines, and SoilCodeIndex1 selects the user soil code when
    ''' a stage uses multiple codes.
    ''' </summary>
    Public Sub PARATIE_SetLayerKpKaForStage(ByRef MyN As Integer, ByRef MyB As ModBorings.Boring, ByRef iLayer As Integer, ByRef MySoils() As MODsoils.Soil, ByRef ST As ModMain.Stage, ByRef MyW As ModMain.Wall, ByVal SoilCodeIndex1 As Integer, ByRef MyI As MODprojectInfo.ProjectInformation, _
    ByRef tempUserCode As MOD_SoilCodes.General_SoilCode, ByRef DS As MOD_DesignSections.DesignSection, ByRef GWT As MODwater.GroundWater, ByRef IsClay As Boolean, ByRef IsUndrained As Boolean, _
    ByRef MyFRB As Double, ByRef MyFRU As Double, ByRef MyFRD As Double, ByRef MyCEB As Double, ByRef MyCEU As Double, ByRef MyCED As Double, ByRef MySUB As Double, ByRef MySUU As Double, ByRef MySUD As Double, _
    ByRef MyKPU As Double, ByRef MyKPD As Double, ByRef MyKAU As Double, ByRef MyKAD As Double, ByRef MyKPB As Double, ByRef MyKAB As Double, _
    ByRef tempSKpU As String, ByRef tempSKpD As String, ByRef tempSKaU As String, ByRef tempSKaD As String, ByRef tempSSu As String, ByRef tempSC As String, ByRef tempCodeString As String, ByRef UseStandardizedMethod As Boolean, ByRef MyDFRD As Double, ByRef MyDFRU As Double, _
    ByRef UseActualEquationsB As Boolean, ByRef RunInConventionalModeB As Boolean, ByRef WarningSlopeExceedsFrictionUpB As Boolean, ByRef WarningSlopeExceedsFrictionDownB As Boolean, ByRef UseCustomLineMode As Boolean, ByRef MyKPcvU As Double, ByRef MyKPcvD As Double, ByRef MyKAcvU As Double, ByRef MyKAcvD As Double, ByRef MyKPcvB As Double, ByRef MyKAcvB As Double, ByRef MyKpPKU As Double, ByRef MyKpPKD As Double, ByRef MyKaPKU As Double, ByRef MyKaPKD As Double, ByRef MyKpPKB As Double, ByRef MyKaPKB As Double, ByRef MyFRcvB As Double, ByRef MyFRcvU As Double, ByRef MyFRcvD As Double, ByRef MyFRpkB As Double, ByRef MyFRpkU As Double, ByRef MyFRpkD As Double, ByRef MySpaceS As String, ByRef STcodes As ModMain.Stage, ByRef Windex As Integer)
        Dim i As Integer, j As Integer
        Dim tempFR As Double
        Dim DF_base As Double
        Dim DR0, UR0, URF, DRP As Double
        Dim tempCal As Double
        Dim FSGlb As Double
        Dim tempKa1, tempFRa As Double
        Dim tempString, tempStringb, tempStringKa, tempStringKp As String
        Dim FSgeo As Double
        Dim FS_SU As Double
        Dim FS_FR As Double
        Dim FS_C As Double
        Dim FS_RES As Double
        Dim FS_gSTAB As Double
        Dim FS_LV As Double
        Dim FS_LP As Double
        Dim FS_EQ_Base As Double
        Dim FS_EQSU As Double
        Dim FS_EQLV As Double
        Dim FS_EQLP As Double
        Dim FS_ANCH_T As Double
        Dim FS_ANCH_P As Double
        Dim UseClayFRCV, UseClayFRPK As Boolean
        Dim tempSoilCodeCaseName As String, tempSoilCodeName As String
        Dim SoilCodeIndex2, SoilCodeIndex3, SoilCodeIndex4, SoilCodeIndex5, SoilCodeIndex6 As Integer
        Dim DeltaPHI, temp_Kp As Double
        Dim EQ_AX, EQ_AY As Double
        Dim RWall_E As Double
        Dim SU0 As Double
        Dim FS_CSU, FS_CKAP, FSsu_EQStart As Double
        Dim FRCV0, FR0, FRPK0 As Double
        Dim CE0 As Double
        Dim KP00, KP0CV, KPPK, KA00, KACV, KAPK As Double
        Dim Wind_SpaceN As Integer
        Dim BAring_KcFsSlid As String, Bearing_KpFsPass, tempFRSTRING As String
        Dim tempMsg As String
        Dim tempPressure As Double, TempBackUp As Double
        Dim tempADD, tempSELECTED, FreezeResetString, FreezeDescrString As String
        Dim UseClayQCF As Boolean
        Dim CodeString As String
        Dim Ad1, Ad2, PP4, TempA1, TempF1, TempA2, TempF2 As Double
        Dim SKpH, SKpV, SKaH, SKaV, TempSpace, SKpU, SKpD, SKaU, SKaD As String
        Dim F_WallMaterial As Double, F_WallInertia As Double
        Dim NewWarningMessage As String
        Dim tempIndex As Integer, tempCase As Integer, tempuse As Boolean, tempLayerMsg As String, EQ_Compute_KpKa As Boolean
        Dim DesignLineIndex As Integer
        Dim ListOfLayersThatReducedKpOnly As String
        Dim TempWidth(5) As Double, TempFS_Punch As Double
        Dim ThisLoadY1 As Double, ThisLoadQ1 As Double, MyFloritSum As Double, ldI As Integer, ThisD As Double, ThisDa As Double, SelectFOS_SHORT As Integer
        Dim TempFactorCU As Double, TempFactorMC As Double
        Dim TempuseSoilCode As Boolean
        Dim SingleSurfaceU As Boolean, SingleSurfaceD As Boolean
        '.......................................................................................
        'INITIALIZE
        '.......................................................................................
        SoilCodeIndex1 = Math.Max(SoilCodeIndex1, 0)
        ' tempCodeString is rebuilt on every call, seeded with the indent MySpaceS (or an empty
        ' string when that is Nothing), and soil-code lines are appended to it below; whatever the
        ' caller passed in is replaced.
        tempCodeString = MySpaceS
        If tempCodeString Is Nothing Then tempCodeString = ""
        ' Both slope warnings and both wall-friction outputs are reset first, so a call that never
        ' reaches the code setting them reports False or zero rather than whatever the caller's
        ' variables held.
        WarningSlopeExceedsFrictionDownB = False
        WarningSlopeExceedsFrictionUpB = False
        MyDFRD = 0
        MyDFRU = 0
        ' DriveSide stays 0 unless slope adjustment is on; the block that recomputes the uphill Kp
        ' and downhill Ka near the end runs only when it is non-zero.
        Dim DriveSide As Integer = 0
        DF_base = 0
        SU0 = 0
        ' With EnableSlopeAngleAdjust off, SU0 and DF_base stay 0 and SingleSurfaceU and
        ' SingleSurfaceD stay False, so the slope terms passed to the Kp and Ka calls below are
        ' zero and the wedge-angle search is skipped.
        If EnableSlopeAngleAdjust Then
            DriveSide = ModMain.DrivingSide(MyN, MyW, ST, ST, GWT, MyB, MyI.UnitSystem, MySoils, tempUserCode, DS, Windex, UseCustomLineMode)
            ' SU0 and DF_base are handed to SingleStageSurfaceAlpha to be filled in. The sign of
            ' DriveSide decides which one is read with the True flag: for DriveSide <= 0 SU0 gets
            ' True and DF_base gets False, and for a positive DriveSide the flags swap.
            If DriveSide <= 0 Then SingleSurfaceU = ModMain.SingleStageSurfaceAlpha(SU0, ST, True) Else SingleSurfaceU = ModMain.SingleStageSurfaceAlpha(SU0, ST, False)
            If DriveSide <= 0 Then SingleSurfaceD = ModMain.SingleStageSurfaceAlpha(DF_base, ST, False) Else SingleSurfaceD = ModMain.SingleStageSurfaceAlpha(DF_base, ST, True)
        End If
        ' The surface angles are treated as radians and converted to degrees, because every
        ' friction and slope angle handled below is in degrees; 0.1745 rad becomes about 10.0°,
        ' and a zero angle stays zero.
        SU0 = SU0 * 180 / PI
        DF_base = DF_base * 180 / PI
        tempFR = 0
        tempFRa = 0
        DR0 = 0
        UR0 = 0
        DRP = 1
        URF = 1
        ' Every factor of safety starts at 1 so that, when no soil code applies, the divisions and
        ' multiplications by them below leave the soil values unchanged.
        FSGlb = 1
        FSgeo = 1
        FS_FR = 1
        FS_C = 1
        FS_gSTAB = 1
        FS_RES = 1
        FS_SU = 1
        FS_LV = 1
        FS_LP = 1
        FS_EQ_Base = 1
        FS_EQSU = 1
        FS_ANCH_T = 1
        FS_ANCH_P = 1

        FS_CSU = 1
        FS_CKAP = 1

        RWall_E = 1000
        ' RWall_E takes MyI.ConvC and multiplies the soil's Su on the clay path and its c on the
        ' other path, so it sets the scale of MySUB and MyCEB.
        RWall_E = MyI.ConvC

        ' SoilCodeUsed records whether a standard or a user soil code changed this layer's values;
        ' it later decides whether FS_CSU and FS_EQSU enter Kp and Ka, and it is passed to the
        ' clay routine.
        Dim SoilCodeUsed As Boolean = False
        ' SoilCodeIndex2 and SoilCodeIndex3 pick the standard code and its case in SoilCodes;
        ' TempuseSoilCode must be True, together with the soil's UseInVariation flag and a
        ' single-code stage, for that standard code to apply.
        SoilCodeIndex2 = STcodes.SoilCode_Index
        SoilCodeIndex3 = STcodes.SoilCode_Case
        TempuseSoilCode = STcodes.SoilCode_Use
        '.......................................................................................
        If MySoils(MyB.Layers(iLayer)).IsClay Then
            ' Clay layer: the base undrained strength is scaled by RWall_E and rounded to 4
            ' places, and each B/U/D triple of Kp, Ka, cv and peak values starts equal to the soil
            ' record, rounded to 3 places. The peak Kp and Ka copy KpP and KaP, the same source as
            ' MyKPU and MyKAU.
            IsClay = True
            MySUB = System.Math.Round(MySoils(MyB.Layers(iLayer)).Su * RWall_E, 4)
            MySUU = MySUB
            MySUD = MySUB

            MyKPU = System.Math.Round(MySoils(MyB.Layers(iLayer)).KpP, 3)
            MyKPD = MyKPU
            MyKPB = MyKPU

            MyKAU = System.Math.Round(MySoils(MyB.Layers(iLayer)).KaP, 3)
            MyKAD = MyKAU
            MyKAB = MyKAU

            MyKPcvU = System.Math.Round(MySoils(MyB.Layers(iLayer)).KpCV, 3)
            MyKPcvD = MyKPcvU
            MyKPcvB = MyKPcvU

            MyKAcvU = System.Math.Round(MySoils(MyB.Layers(iLayer)).KaCV, 3)
            MyKAcvD = MyKAcvU
            MyKAcvB = MyKAcvU

            MyKpPKU = System.Math.Round(MySoils(MyB.Layers(iLayer)).KpP, 3)
            MyKpPKD = MyKpPKU
            MyKpPKB = MyKpPKU

            MyKaPKU = System.Math.Round(MySoils(MyB.Layers(iLayer)).KaP, 3)
            MyKaPKD = MyKaPKU
            MyKaPKB = MyKaPKU

            MyFRcvU = System.Math.Round(MySoils(MyB.Layers(iLayer)).FRcv, 3)
            MyFRcvD = MyFRcvU
            MyFRcvB = MyFRcvU

            MyFRpkU = System.Math.Round(MySoils(MyB.Layers(iLayer)).FRpeak, 3)
            MyFRpkD = MyFRpkU
            MyFRpkB = MyFRpkU
            SoilCodeUsed = False
            FS_SU = 1
            ' ST.UndrainedAnalysis picks the treatment: 0 keeps the clay drained, 1 treats it as
            ' undrained, 2 follows the soil's own IsUndrained flag. Any other value matches no
            ' case, which leaves IsUndrained as the caller passed it and applies no code factors.
            Select Case ST.UndrainedAnalysis
                Case 0
                    IsUndrained = False
                    SoilCodeUsed = False
                    ' In conventional mode a drained clay leaves this branch by the GoTo and runs
                    ' the friction and cohesion path before the Try block, like a non-clay layer;
                    ' IsClay stays True and the cv and peak values copied above are kept.
                    If RunInConventionalModeB Then GoTo 1
                    ' FRCV0 defaults to 1 so friction stays as copied when neither soil code
                    ' applies.
                    FRCV0 = 1
                    ' A standard code applies only when the stage's code flag is set, the soil
                    ' takes part in variation and the stage uses a single code; otherwise a user
                    ' code is tried, chosen by SoilCodeIndex1 and read from its first case S(0).
                    If TempuseSoilCode And MySoils(MyB.Layers(iLayer)).UseInVariation And STcodes.UseMultipleCodes = False Then
                        SoilCodeUsed = True
                        tempCodeString &= "*Standard Soil Code Used: " + SoilCodes(SoilCodeIndex2).Name + ", Case:" & SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).Name & vbCrLf
                        ' FRCV0 takes the code case's friction factor F_Fr and is applied to both
                        ' the cv and the peak angles.
                        FRCV0 = SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_Fr
                        ' Friction is factored on its tangent: phi_d = atan(tan(phi) / F_Fr). For
                        ' phi = 30° and F_Fr = 1.25, tan 30° = 0.577 becomes 0.462 and phi_d is
                        ' about 24.79°. Only the U and D values change; MyFRcvB and MyFRpkB keep
                        ' the soil's angles, and Su is not factored in this drained case.
                        MyFRcvU = System.Math.Round(ATan(Tan(MyFRcvB * PI / 180) / FRCV0) * 180 / PI, 3)
                        MyFRcvD = MyFRcvU
                        MyFRpkU = System.Math.Round(ATan(Tan(MyFRpkB * PI / 180) / FRCV0) * 180 / PI, 3)
                        MyFRpkD = MyFRpkU
                    ElseIf MySoils(MyB.Layers(iLayer)).UseInVariation And ST.UseMultipleCodes And ST.Mult_Codes(SoilCodeIndex1) Then
                        ' This user-code branch applies when the stage uses multiple codes and
                        ' ST.Mult_Codes flags code SoilCodeIndex1; the same tangent factoring
                        ' follows.
                        tempCodeString &= "*User Soil Code Used: " + UserSoilCodes(SoilCodeIndex1).Name & ", Case:" & UserSoilCodes(SoilCodeIndex1).S(0).Name & vbCrLf
                        FRCV0 = UserSoilCodes(SoilCodeIndex1).S(0).F_Fr
                        SoilCodeUsed = True
                        MyFRcvU = System.Math.Round(ATan(Tan(MyFRcvB * PI / 180) / FRCV0) * 180 / PI, 3)
                        MyFRcvD = MyFRcvU
                        MyFRpkU = System.Math.Round(ATan(Tan(MyFRpkB * PI / 180) / FRCV0) * 180 / PI, 3)
                        MyFRpkD = MyFRpkU
                    End If
                ' Every clay is undrained here. FS_SU divides Su on both sides, FS_EQSU (the
                ' drive-earth factor) further divides the uphill side, and FS_CSU further
                ' multiplies the downhill side, while the remaining factors are read only for the
                ' report.
                Case 1
                    '.....layer is undrained...update strength
                    IsUndrained = True
                    If TempuseSoilCode And MySoils(MyB.Layers(iLayer)).UseInVariation And STcodes.UseMultipleCodes = False Then
                        SoilCodeUsed = True
                        FS_SU = SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_Su
                        FS_EQSU = SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_DriveEarth
                        ' With the standardized method the drive-earth factor is not applied to
                        ' strength (FS_EQSU becomes 1); the report instead states that final wall
                        ' and support results are multiplied by it and shows the load factors
                        ' divided by it.
                        If UseStandardizedMethod Then FS_EQSU = 1
                        FRCV0 = SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_Fr
                        ' FS_CSU is stored as the reciprocal of F_RES so the downhill Su, cohesion
                        ' and Kp are multiplied by it: an F_RES of 1.25 gives 0.8.
                        FS_CSU = 1 / SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_RES
                        FS_gSTAB = SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_gSTAB
                        ' FS_CKAP holds F_RES itself; it appears in the report lines and is passed
                        ' to Paratie_SetClayKaKpForStage.
                        FS_CKAP = SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_RES
                        FS_LV = SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_LV
                        FS_LP = SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_LP
                        FS_EQ_Base = SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_EQ
                        FS_ANCH_T = SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_ANCH_T
                        FS_ANCH_P = SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_ANCH_P
                        tempCodeString &= "*Standard Soil Code Used: " + SoilCodes(SoilCodeIndex2).Name + ", Case:" & SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).Name & vbCrLf
                        tempCodeString &= MySpaceS & "*FS_Su = " & FS_SU & ", FS_DriveEarth= " & FS_EQSU & ", FS_gStab= " & FS_gSTAB & ", FS_RES= " & FS_CKAP & vbCrLf
                        tempCodeString &= MySpaceS & "*FS_LoadVar = " & FS_LV & ", FS_LoadPerm= " & FS_LP & ", FS Seismic= " & FS_EQ_Base & ", FS_AnchPerm= " & FS_ANCH_P & ", FS_AnchTemp= " & FS_ANCH_T & vbCrLf
                        If UseStandardizedMethod Then
                            tempCodeString &= MySpaceS + "*Final wall & support results to be multiplied by FS_DriveEarth Code= " & System.Math.Round(SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_DriveEarth, 3) & vbCrLf
                            tempCodeString &= MySpaceS & "*Loads standardized by FS_DriveEarthCode, used FS_LoadPerm= " & System.Math.Round(FS_LP / SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_DriveEarth, 3) & ", used FS_LoadVAR= " & System.Math.Round(FS_LV / SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_DriveEarth, 3) & vbCrLf
                        End If
                        ' DivideRatEnd sets FS_CKAP and FS_CSU back to 1, so the resisting factor
                        ' is left out of the strengths and coefficients set here; the report line
                        ' says it is kept for the passive factor-of-safety calculation.
                        If SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).DivideRatEnd Then
                            tempCodeString = tempCodeString + "*FSresist on Kp not included in standard analysis per code specification. FS = " & System.Math.Round(SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_RES, 3) & " will be included in FSpassive calculations only." & vbCrLf
                            FS_CKAP = 1
                            FS_CSU = 1
                        End If
                        ' Order matters: MySUD is copied after dividing by FS_SU but before the
                        ' drive-earth factor, then multiplied by FS_CSU. With Su = 50, F_Su = 1.4,
                        ' F_DriveEarth = 1.1 and F_RES = 1.2: 50/1.4 = 35.7143, uphill 35.7143/1.1
                        ' = 32.4675, downhill 35.7143/1.2 = 29.7619, each step rounded to 4
                        ' places.
                        MySUU = System.Math.Round(MySUU / FS_SU, 4)
                        MySUD = MySUU
                        MySUU = System.Math.Round(MySUU / FS_EQSU, 4)
                        MySUD = System.Math.Round(MySUD * FS_CSU, 4)
                        MyFRcvU = System.Math.Round(ATan(Tan(MyFRcvB * PI / 180) / FRCV0) * 180 / PI, 3)
                        MyFRcvD = MyFRcvU
                        MyFRpkU = System.Math.Round(ATan(Tan(MyFRpkB * PI / 180) / FRCV0) * 180 / PI, 3)
                        MyFRpkD = MyFRpkU
                        ' tempSSu holds two report lines with the uphill and downhill Su formulas
                        ' and the values just computed; it is set only in branches where Su was
                        ' factored.
                        tempSSu = "* SuUphill= Su_base / (FS_Su x FS_DriveEarth) = " & System.Math.Round(MySUB, 3) & "/(" & System.Math.Round(FS_SU, 3) & " x " & System.Math.Round(FS_EQSU, 3) & ") = " & System.Math.Round(MySUU, 3) & vbCrLf
                        tempSSu &= "* SuDown= Su_base   / (FS_Su x FS_RES)  = " & System.Math.Round(MySUB, 3) & "/(" & System.Math.Round(FS_SU, 3) & " x " & System.Math.Round(FS_CKAP, 3) & ") = " & System.Math.Round(MySUD, 3) & vbCrLf
                    ElseIf MySoils(MyB.Layers(iLayer)).UseInVariation And ST.UseMultipleCodes And STcodes.Mult_Codes(SoilCodeIndex1) Then
                        ' Same factoring as the standard-code branch above, but every factor comes
                        ' from the first case of the user code at SoilCodeIndex1.
                        SoilCodeUsed = True
                        FRCV0 = UserSoilCodes(SoilCodeIndex1).S(0).F_Fr
                        FS_SU = UserSoilCodes(SoilCodeIndex1).S(0).F_Su
                        FS_EQSU = UserSoilCodes(SoilCodeIndex1).S(0).F_DriveEarth
                        If UseStandardizedMethod Then FS_EQSU = 1
                        FS_CSU = 1 / UserSoilCodes(SoilCodeIndex1).S(0).F_RES
                        FS_gSTAB = UserSoilCodes(SoilCodeIndex1).S(0).F_gSTAB
                        FS_CKAP = UserSoilCodes(SoilCodeIndex1).S(0).F_RES
                        FS_LV = UserSoilCodes(SoilCodeIndex1).S(0).F_LV
                        FS_LP = UserSoilCodes(SoilCodeIndex1).S(0).F_LP
                        FS_EQ_Base = UserSoilCodes(SoilCodeIndex1).S(0).F_EQ
                        FS_ANCH_T = UserSoilCodes(SoilCodeIndex1).S(0).F_ANCH_T
                        FS_ANCH_P = UserSoilCodes(SoilCodeIndex1).S(0).F_ANCH_P
                        tempCodeString &= "*User Soil Code Used: " + UserSoilCodes(SoilCodeIndex1).Name + ", Case:" & UserSoilCodes(SoilCodeIndex1).S(0).Name & vbCrLf
                        tempCodeString &= MySpaceS & "*FS_Su = " & FS_SU & ", FS_DriveEarth= " & FS_EQSU & ", FS_gStab= " & FS_gSTAB & ", FS_RES= " & FS_CKAP & vbCrLf
                        tempCodeString &= MySpaceS & "*FS_Su = " & FS_SU & ", FS_DriveEarth= " & FS_EQSU & ", FS_gStab= " & FS_gSTAB & ", FS_RES= " & FS_CKAP & vbCrLf
                        tempCodeString &= MySpaceS & "*FS_LoadVar = " & FS_LV & ", FS_LoadPerm= " & FS_LP & ", FS Seismic= " & FS_EQ_Base & ", FS_AnchPerm= " & FS_ANCH_P & ", FS_AnchTemp= " & FS_ANCH_T & vbCrLf
                        If UseStandardizedMethod Then
                            tempCodeString &= MySpaceS + "*Final wall & support results to be multiplied by FS_DriveEarth Code= " & System.Math.Round(UserSoilCodes(SoilCodeIndex1).S(0).F_DriveEarth, 3) & vbCrLf
                            tempCodeString &= MySpaceS & "*Loads standardized by FS_DriveEarthCode, used FS_LoadPerm= " & System.Math.Round(FS_LP / UserSoilCodes(SoilCodeIndex1).S(0).F_DriveEarth, 3) & ", used FS_LoadVAR= " & System.Math.Round(FS_LV / UserSoilCodes(SoilCodeIndex1).S(0).F_DriveEarth, 3) & vbCrLf
                        End If
                        If UserSoilCodes(SoilCodeIndex1).S(0).DivideRatEnd Then
                            tempCodeString = tempCodeString + "*FSresist on Kp not included in standard analysis per code specification. FS = " & System.Math.Round(UserSoilCodes(SoilCodeIndex1).S(0).F_RES, 3) & " will be included in FSpassive calculations only." & vbCrLf
                            FS_CKAP = 1
                            FS_CSU = 1
                        End If
                        MySUU = System.Math.Round(MySUU / FS_SU, 4)
                        MySUD = MySUU
                        MySUU = System.Math.Round(MySUU / FS_EQSU, 4)
                        MySUD = System.Math.Round(MySUD * FS_CSU, 4)
                        MyFRcvU = System.Math.Round(ATan(Tan(MyFRcvB * PI / 180) / FRCV0) * 180 / PI, 3)
                        MyFRcvD = MyFRcvU
                        MyFRpkU = System.Math.Round(ATan(Tan(MyFRpkB * PI / 180) / FRCV0) * 180 / PI, 3)
                        MyFRpkD = MyFRpkU
                        tempSSu = "* SuUphill= Su_base / (FS_Su x FS_DriveEarth) = " & System.Math.Round(MySUB, 3) & "/(" & System.Math.Round(FS_SU, 3) & " x " & System.Math.Round(FS_CKAP, 3) & ") = " & System.Math.Round(MySUU, 3) & vbCrLf
                        tempSSu &= "* SuDown= Su_base   / (FS_Su x FS_RES)  = " & System.Math.Round(MySUB, 3) & "/(" & System.Math.Round(FS_SU, 3) & " x " & System.Math.Round(FS_CKAP, 3) & ") = " & System.Math.Round(MySUD, 3) & vbCrLf
                    End If
                ' Per-layer choice: a soil flagged IsUndrained gets the case-1 factoring;
                ' otherwise the code factors are still loaded and reported and friction is
                ' factored, but Su keeps its base value.
                Case 2
                    '.....layer is undrained...update strength
                    If MySoils(MyB.Layers(iLayer)).IsUndrained Then
                        ' The undrained sub-branch repeats the case-1 steps, with the same reports
                        ' and the same order of Su divisions.
                        IsUndrained = True
                        If TempuseSoilCode And MySoils(MyB.Layers(iLayer)).UseInVariation And ST.UseMultipleCodes = False Then
                            SoilCodeUsed = True
                            FRCV0 = SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_Fr
                            FS_SU = SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_Su
                            FS_EQSU = SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_DriveEarth
                            If UseStandardizedMethod Then FS_EQSU = 1
                            FS_CSU = 1 / SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_RES
                            FS_gSTAB = SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_gSTAB
                            FS_CKAP = SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_RES
                            FS_LV = SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_LV
                            FS_LP = SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_LP
                            FS_EQ_Base = SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_EQ
                            FS_ANCH_T = SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_ANCH_T
                            FS_ANCH_P = SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_ANCH_P
                            tempCodeString &= "*Standard Soil Code Used: " + SoilCodes(SoilCodeIndex2).Name + ", Case:" & SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).Name & vbCrLf
                            tempCodeString &= MySpaceS & "*FS_Su = " & FS_SU & ", FS_DriveEarth= " & FS_EQSU & ", FS_gStab= " & FS_gSTAB & ", FS_RES= " & FS_CKAP & vbCrLf
                            tempCodeString &= MySpaceS & "*FS_LoadVar = " & FS_LV & ", FS_LoadPerm= " & FS_LP & ", FS Seismic= " & FS_EQ_Base & ", FS_AnchPerm= " & FS_ANCH_P & ", FS_AnchTemp= " & FS_ANCH_T & vbCrLf
                            If UseStandardizedMethod Then
                                tempCodeString &= MySpaceS + "*Final wall & support results to be multiplied by FS_DriveEarth Code= " & System.Math.Round(SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_DriveEarth, 3) & vbCrLf
                                tempCodeString &= MySpaceS & "*Loads standardized by FS_DriveEarthCode, used FS_LoadPerm= " & System.Math.Round(FS_LP / SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_DriveEarth, 3) & ", used FS_LoadVAR= " & System.Math.Round(FS_LV / SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_DriveEarth, 3) & vbCrLf
                            End If
                            If SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).DivideRatEnd Then
                                tempCodeString = tempCodeString + "*FSresist on Kp not included in standard analysis per code specification. FS = " & System.Math.Round(SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_RES, 3) & " will be included in FSpassive calculations only." & vbCrLf
                                FS_CKAP = 1
                                FS_CSU = 1
                            End If
                            MySUU = System.Math.Round(MySUU / FS_SU, 4)
                            MySUD = MySUU
                            MySUU = System.Math.Round(MySUU / FS_EQSU, 4)
                            MySUD = System.Math.Round(MySUD * FS_CSU, 4)
                            MyFRcvU = System.Math.Round(ATan(Tan(MyFRcvB * PI / 180) / FRCV0) * 180 / PI, 3)
                            MyFRcvD = MyFRcvU
                            MyFRpkU = System.Math.Round(ATan(Tan(MyFRpkB * PI / 180) / FRCV0) * 180 / PI, 3)
                            MyFRpkD = MyFRpkU
                            tempSSu = "* SuUphill= Su_base / (FS_Su x FS_DriveEarth) = " & System.Math.Round(MySUB, 3) & "/(" & System.Math.Round(FS_SU, 3) & " x " & System.Math.Round(FS_EQSU, 3) & ") = " & System.Math.Round(MySUU, 3) & vbCrLf
                            tempSSu &= "* SuDown= Su_base   / (FS_Su x FS_RES)  = " & System.Math.Round(MySUB, 3) & "/(" & System.Math.Round(FS_SU, 3) & " x " & System.Math.Round(FS_CKAP, 3) & ") = " & System.Math.Round(MySUD, 3) & vbCrLf
                        ElseIf MySoils(MyB.Layers(iLayer)).UseInVariation And ST.UseMultipleCodes And STcodes.Mult_Codes(SoilCodeIndex1) Then
                            SoilCodeUsed = True
                            FRCV0 = UserSoilCodes(SoilCodeIndex1).S(0).F_Fr
                            FS_SU = UserSoilCodes(SoilCodeIndex1).S(0).F_Su
                            FS_EQSU = UserSoilCodes(SoilCodeIndex1).S(0).F_DriveEarth
                            If UseStandardizedMethod Then FS_EQSU = 1
                            FS_CSU = 1 / UserSoilCodes(SoilCodeIndex1).S(0).F_RES
                            FS_gSTAB = UserSoilCodes(SoilCodeIndex1).S(0).F_gSTAB
                            FS_CKAP = UserSoilCodes(SoilCodeIndex1).S(0).F_RES
                            FS_LV = UserSoilCodes(SoilCodeIndex1).S(0).F_LV
                            FS_LP = UserSoilCodes(SoilCodeIndex1).S(0).F_LP
                            FS_EQ_Base = UserSoilCodes(SoilCodeIndex1).S(0).F_EQ
                            FS_ANCH_T = UserSoilCodes(SoilCodeIndex1).S(0).F_ANCH_T
                            FS_ANCH_P = UserSoilCodes(SoilCodeIndex1).S(0).F_ANCH_P
                            tempCodeString &= "*User Soil Code Used: " + UserSoilCodes(SoilCodeIndex1).Name + ", Case:" & UserSoilCodes(SoilCodeIndex1).S(0).Name & vbCrLf
                            tempCodeString &= MySpaceS & "*FS_Su = " & FS_SU & ", FS_DriveEarth= " & FS_EQSU & ", FS_gStab= " & FS_gSTAB & ", FS_RES= " & FS_CKAP & vbCrLf
                            tempCodeString &= MySpaceS & "*FS_LoadVar = " & FS_LV & ", FS_LoadPerm= " & FS_LP & ", FS Seismic= " & FS_EQ_Base & ", FS_AnchPerm= " & FS_ANCH_P & ", FS_AnchTemp= " & FS_ANCH_T & vbCrLf
                            If UseStandardizedMethod Then
                                tempCodeString &= MySpaceS + "*Final wall & support results to be multiplied by FS_DriveEarth Code= " & System.Math.Round(UserSoilCodes(SoilCodeIndex1).S(0).F_DriveEarth, 3) & vbCrLf
                                tempCodeString &= MySpaceS & "*Loads standardized by FS_DriveEarthCode, used FS_LoadPerm= " & System.Math.Round(FS_LP / UserSoilCodes(SoilCodeIndex1).S(0).F_DriveEarth, 3) & ", used FS_LoadVAR= " & System.Math.Round(FS_LV / UserSoilCodes(SoilCodeIndex1).S(0).F_DriveEarth, 3) & vbCrLf
                            End If
                            If UserSoilCodes(SoilCodeIndex1).S(0).DivideRatEnd Then
                                tempCodeString = tempCodeString + "*FSresist on Kp not included in standard analysis per code specification. FS = " & System.Math.Round(UserSoilCodes(SoilCodeIndex1).S(0).F_RES, 3) & " will be included in FSpassive calculations only." & vbCrLf
                                FS_CKAP = 1
                                FS_CSU = 1
                            End If
                            MySUU = System.Math.Round(MySUU / FS_SU, 4)
                            MySUD = MySUU
                            MySUU = System.Math.Round(MySUU / FS_EQSU, 4)
                            MySUD = System.Math.Round(MySUD * FS_CSU, 4)
                            MyFRcvU = System.Math.Round(ATan(Tan(MyFRcvB * PI / 180) / FRCV0) * 180 / PI, 3)
                            MyFRcvD = MyFRcvU
                            MyFRpkU = System.Math.Round(ATan(Tan(MyFRpkB * PI / 180) / FRCV0) * 180 / PI, 3)
                            MyFRpkD = MyFRpkU
                            tempSSu = "* SuUphill= Su_base / (FS_Su x FS_DriveEarth) = " & System.Math.Round(MySUB, 3) & "/(" & System.Math.Round(FS_SU, 3) & " x " & System.Math.Round(FS_EQSU, 3) & ") = " & System.Math.Round(MySUU, 3) & vbCrLf
                            tempSSu &= "* SuDown= Su_base   / (FS_Su x FS_RES)  = " & System.Math.Round(MySUB, 3) & "/(" & System.Math.Round(FS_SU, 3) & " x " & System.Math.Round(FS_CKAP, 3) & ") = " & System.Math.Round(MySUD, 3) & vbCrLf
                        End If
                    Else
                        ' A drained layer under case 2 still loads and reports every code factor,
                        ' and FS_CKAP and FS_EQSU still reach the clay routine, but only the
                        ' friction angles are factored.
                        IsUndrained = False
                        If TempuseSoilCode And MySoils(MyB.Layers(iLayer)).UseInVariation And STcodes.UseMultipleCodes = False Then
                            SoilCodeUsed = True
                            FRCV0 = SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_Fr
                            FS_SU = SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_Su
                            FS_EQSU = SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_DriveEarth
                            If UseStandardizedMethod Then FS_EQSU = 1
                            FS_CSU = 1 / SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_RES
                            FS_gSTAB = SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_gSTAB
                            FS_CKAP = SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_RES
                            FS_LV = SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_LV
                            FS_LP = SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_LP
                            FS_EQ_Base = SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_EQ
                            FS_ANCH_T = SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_ANCH_T
                            FS_ANCH_P = SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_ANCH_P
                            tempCodeString &= "*Standard Soil Code Used: " + SoilCodes(SoilCodeIndex2).Name + ", Case:" & SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).Name & vbCrLf
                            tempCodeString &= MySpaceS & "*FS_Su = " & FS_SU & ", FS_DriveEarth= " & FS_EQSU & ", FS_gStab= " & FS_gSTAB & ", FS_RES= " & FS_CKAP & vbCrLf
                            tempCodeString &= MySpaceS & "*FS_LoadVar = " & FS_LV & ", FS_LoadPerm= " & FS_LP & ", FS Seismic= " & FS_EQ_Base & ", FS_AnchPerm= " & FS_ANCH_P & ", FS_AnchTemp= " & FS_ANCH_T & vbCrLf
                            If UseStandardizedMethod Then
                                tempCodeString &= MySpaceS + "*Final wall & support results to be multiplied by FS_DriveEarth Code= " & System.Math.Round(SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_DriveEarth, 3) & vbCrLf
                                tempCodeString &= MySpaceS & "*Loads standardized by FS_DriveEarthCode, used FS_LoadPerm= " & System.Math.Round(FS_LP / SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_DriveEarth, 3) & ", used FS_LoadVAR= " & System.Math.Round(FS_LV / SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_DriveEarth, 3) & vbCrLf
                            End If
                            If SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).DivideRatEnd Then
                                tempCodeString = tempCodeString + "*FSresist on Kp not included in standard analysis per code specification. FS = " & System.Math.Round(SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_RES, 3) & " will be included in FSpassive calculations only." & vbCrLf
                                FS_CKAP = 1
                                FS_CSU = 1
                            End If
                            ' The note records that Su stays at the base value even though FS_SU
                            ' was read; only the cv and peak friction angles below change.
                            tempCodeString = tempCodeString & MySpaceS & "* NOTE Su NOT ADJUSTED BECAUSE LAYER IS DRAINED IN THIS STAGE." & vbCrLf
                            MyFRcvU = System.Math.Round(ATan(Tan(MyFRcvB * PI / 180) / FRCV0) * 180 / PI, 3)
                            MyFRcvD = MyFRcvU
                            MyFRpkU = System.Math.Round(ATan(Tan(MyFRpkB * PI / 180) / FRCV0) * 180 / PI, 3)
                            MyFRpkD = MyFRpkU
                        ElseIf MySoils(MyB.Layers(iLayer)).UseInVariation And ST.UseMultipleCodes And STcodes.Mult_Codes(SoilCodeIndex1) Then
                            SoilCodeUsed = True
                            FRCV0 = UserSoilCodes(SoilCodeIndex1).S(0).F_Fr
                            FS_SU = UserSoilCodes(SoilCodeIndex1).S(0).F_Su
                            FS_EQSU = UserSoilCodes(SoilCodeIndex1).S(0).F_DriveEarth
                            If UseStandardizedMethod Then FS_EQSU = 1
                            FS_CSU = 1 / UserSoilCodes(SoilCodeIndex1).S(0).F_RES
                            FS_gSTAB = UserSoilCodes(SoilCodeIndex1).S(0).F_gSTAB
                            FS_CKAP = UserSoilCodes(SoilCodeIndex1).S(0).F_RES
                            FS_LV = UserSoilCodes(SoilCodeIndex1).S(0).F_LV
                            FS_LP = UserSoilCodes(SoilCodeIndex1).S(0).F_LP
                            FS_EQ_Base = UserSoilCodes(SoilCodeIndex1).S(0).F_EQ
                            FS_ANCH_T = UserSoilCodes(SoilCodeIndex1).S(0).F_ANCH_T
                            FS_ANCH_P = UserSoilCodes(SoilCodeIndex1).S(0).F_ANCH_P
                            tempCodeString &= "*User Soil Code Used: " + UserSoilCodes(SoilCodeIndex1).Name + ", Case:" & UserSoilCodes(SoilCodeIndex1).S(0).Name & vbCrLf
                            tempCodeString &= MySpaceS & "*FS_Su = " & FS_SU & ", FS_DriveEarth= " & FS_EQSU & ", FS_gStab= " & FS_gSTAB & ", FS_RES= " & FS_CKAP & vbCrLf
                            tempCodeString &= MySpaceS & "*FS_LoadVar = " & FS_LV & ", FS_LoadPerm= " & FS_LP & ", FS Seismic= " & FS_EQ_Base & ", FS_AnchPerm= " & FS_ANCH_P & ", FS_AnchTemp= " & FS_ANCH_T & vbCrLf
                            tempCodeString = tempCodeString & MySpaceS & "* NOTE Su NOT ADJUSTED BECAUSE LAYER IS DRAINED IN THIS STAGE." & vbCrLf
                            If UseStandardizedMethod Then
                                tempCodeString &= MySpaceS + "*Final wall & support results to be multiplied by FS_DriveEarth Code= " & System.Math.Round(UserSoilCodes(SoilCodeIndex1).S(0).F_DriveEarth, 3) & vbCrLf
                                tempCodeString &= MySpaceS & "*Loads standardized by FS_DriveEarthCode, used FS_LoadPerm= " & System.Math.Round(FS_LP / UserSoilCodes(SoilCodeIndex1).S(0).F_DriveEarth, 3) & ", used FS_LoadVAR= " & System.Math.Round(FS_LV / UserSoilCodes(SoilCodeIndex1).S(0).F_DriveEarth, 3) & vbCrLf
                            End If
                            If UserSoilCodes(SoilCodeIndex1).S(0).DivideRatEnd Then
                                tempCodeString = tempCodeString + "*FSresist on Kp not included in standard analysis per code specification. FS = " & System.Math.Round(UserSoilCodes(SoilCodeIndex1).S(0).F_RES, 3) & " will be included in FSpassive calculations only." & vbCrLf
                                FS_CKAP = 1
                                FS_CSU = 1
                            End If
                            MyFRcvU = System.Math.Round(ATan(Tan(MyFRcvB * PI / 180) / FRCV0) * 180 / PI, 3)
                            MyFRcvD = MyFRcvU
                            MyFRpkU = System.Math.Round(ATan(Tan(MyFRpkB * PI / 180) / FRCV0) * 180 / PI, 3)
                            MyFRpkD = MyFRpkU
                        End If
                    End If
            End Select
            ' Outside conventional mode the surface angles, the B, U and D friction angles and
            ' coefficients, FS_CKAP, FS_EQSU and the report string go to
            ' Paratie_SetClayKaKpForStage; in conventional mode that call is skipped and the
            ' coefficients stay at the rounded soil values copied above.
            If Not RunInConventionalModeB Then
                Call Paratie_SetClayKaKpForStage(MyW, ST, SU0, DF_base, MyFRcvB, MyFRpkB, MyFRcvD, MyFRcvU, MyFRpkD, MyFRpkU, MyKAcvB, MyKPcvB, MyKaPKB, MyKpPKB, MyKAcvD, MyKAcvU, MyKPcvD, MyKPcvU, MyKaPKD, MyKaPKU, MyKpPKD, MyKpPKU, ST.IncludeWallFrictionForClays, DS.UseActualKpEquationsInParatie, False, SoilCodeUsed, FS_CKAP, FS_EQSU, tempCodeString, MySpaceS)
            End If
            ' Reaching this line ends the call for a clay layer, so the 3-place rounding at the
            ' end of the method does not run for it, and MyFRB, MyFRU, MyFRD and the cohesion
            ' outputs are not written on this path.
            Exit Sub
        End If
1:
        ' Everything up to End Try sits in one Try block whose Catch does nothing: if any lookup
        ' or coefficient call throws, the remaining steps are skipped and the outputs keep
        ' whatever they held at that point; only the Ka and Kp rounding after the block then runs.
        Try
            ' Base friction is rounded to 3 places and copied to both sides; cohesion is scaled by
            ' RWall_E but not rounded. Kp and Ka start from the soil's stored KpP and KaP, which
            ' act as the base that the theoretical ratios scale below.
            MyFRB = System.Math.Round(MySoils(MyB.Layers(iLayer)).FR, 3)
            MyFRU = MyFRB
            MyFRD = MyFRB

            CE0 = MySoils(MyB.Layers(iLayer)).c * RWall_E
            MyCEB = CE0
            MyCEU = MyCEB
            MyCED = MyCEB
            MyKPU = System.Math.Round(MySoils(MyB.Layers(iLayer)).KpP, 3)
            MyKPD = MyKPU
            MyKPB = MyKPU

            MyKAU = System.Math.Round(MySoils(MyB.Layers(iLayer)).KaP, 3)
            MyKAD = MyKAU
            MyKAB = MyKAU

            FS_FR = 1
            FS_C = 1
            SKpU = ""
            SKaU = ""
            SKpD = ""
            SKaD = ""
            ' Seismic accelerations enter the Kp calls only when EnableEqKpChanges is on and the
            ' stage uses them, the horizontal one as an absolute value. Otherwise they stay 0,
            ' which lets the level, frictionless Rankine or Caquot path below be taken.
            If ModMain.EnableEqKpChanges Then
                If ST.EQ_Use = True Then
                    EQ_AX = Math.Abs(ST.EQ_ax)
                    EQ_AY = ST.EQ_ay
                End If
            Else
                EQ_AX = 0
                EQ_AY = 0
            End If
            ' Same eligibility test as on the clay path; here the code also supplies FS_FR and
            ' FS_C, which factor the friction angle and the cohesion.
            If TempuseSoilCode And MySoils(MyB.Layers(iLayer)).UseInVariation And STcodes.UseMultipleCodes = False Then
                SoilCodeUsed = True
                FS_EQSU = SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_DriveEarth
                If UseStandardizedMethod Then FS_EQSU = 1
                FS_CSU = 1 / SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_RES
                FS_gSTAB = SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_gSTAB
                FS_CKAP = SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_RES
                FS_FR = SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_Fr
                FS_C = SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_C
                FS_LV = SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_LV
                FS_LP = SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_LP
                FS_EQ_Base = SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_EQ
                FS_ANCH_T = SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_ANCH_T
                FS_ANCH_P = SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_ANCH_P

                ' The code's seismic factor F_EQ multiplies both accelerations before any Kp is
                ' computed; F_EQ = 1.2 turns ax = 0.15 into 0.18.
                EQ_AX = EQ_AX * SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_EQ
                EQ_AY = EQ_AY * SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_EQ

                tempCodeString &= "*Standard Soil Code Used: " + SoilCodes(SoilCodeIndex2).Name + ", Case:" & SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).Name & vbCrLf
                tempCodeString &= MySpaceS & "*FS_FR = " & FS_FR & ", FS_c'= " & FS_C & ", FS_DriveEarth= " & FS_EQSU & ", FS_gStab= " & FS_gSTAB & ", FS_RES= " & FS_CKAP & vbCrLf
                tempCodeString &= MySpaceS & "*FS_LoadVar = " & FS_LV & ", FS_LoadPerm= " & FS_LP & ", FS Seismic= " & FS_EQ_Base & ", FS_AnchPerm= " & FS_ANCH_P & ", FS_AnchTemp= " & FS_ANCH_T & vbCrLf
                If UseStandardizedMethod Then
                    tempCodeString &= MySpaceS + "*Final wall & support results to be multiplied by FS_DriveEarth Code= " & System.Math.Round(SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_DriveEarth, 3) & vbCrLf
                    tempCodeString &= MySpaceS & "*Loads standardized by FS_DriveEarthCode, used FS_LoadPerm= " & System.Math.Round(FS_LP / SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_DriveEarth, 3) & ", used FS_LoadVAR= " & System.Math.Round(FS_LV / SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_DriveEarth, 3) & vbCrLf
                End If
                If SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).DivideRatEnd Then
                    tempCodeString = tempCodeString + "*FSresist on Kp not included in standard analysis per code specification. FS = " & System.Math.Round(SoilCodes(SoilCodeIndex2).S(SoilCodeIndex3).F_RES, 3) & " will be included in FSpassive calculations only." & vbCrLf
                    FS_CKAP = 1
                    FS_CSU = 1
                End If
                ' TempBackUp keeps the unfactored friction angle (MyFRU still equals MyFRB here);
                ' it is the reference angle for KP00 and tempCal, whose ratios scale the stored Kp
                ' and Ka below.
                TempBackUp = MyFRU
                ' Same tangent factoring as for clays: phi = 35° with F_Fr = 1.25 gives tan 35° =
                ' 0.700, divided to 0.560, so about 29.26° on both sides.
                MyFRU = System.Math.Round(ATan(Tan(MyFRU * PI / 180) / FS_FR) * 180 / PI, 3)
                MyFRD = MyFRU

                ' Cohesion follows the Su scheme of the clay path: divide by FS_C, copy to the
                ' downhill side, then divide the uphill side by FS_EQSU and multiply the downhill
                ' side by FS_CSU. With c = 10, F_C = 1.25, F_DriveEarth = 1 and F_RES = 1.4 this
                ' gives 8 uphill and 5.7143 downhill.
                MyCEU = System.Math.Round(MyCEU / FS_C, 4)
                MyCED = MyCEU
                MyCEU = System.Math.Round(MyCEU / FS_EQSU, 4)
                MyCED = System.Math.Round(MyCED * FS_CSU, 4)
                tempSC = "* c'_Uphill= c_base / (FS_c x FS_DriveEarth) = " & System.Math.Round(MyCEB, 3) & "/(" & System.Math.Round(FS_C, 3) & " x " & System.Math.Round(FS_EQSU, 3) & ") = " & System.Math.Round(MyCEU, 3) & vbCrLf
                tempSC &= "* c'_Down= c_base  / (FS_c x FS_Res)  = " & System.Math.Round(MyCEB, 3) & "/(" & System.Math.Round(FS_C, 3) & " x " & System.Math.Round(FS_CKAP, 3) & ") = " & System.Math.Round(MyCED, 3) & vbCrLf
            ElseIf MySoils(MyB.Layers(iLayer)).UseInVariation And ST.UseMultipleCodes And STcodes.Mult_Codes(SoilCodeIndex1) Then
                ' User-code branch: the same steps as the standard-code branch, with every factor
                ' read from the first case of UserSoilCodes(SoilCodeIndex1).
                SoilCodeUsed = True
                FS_EQSU = UserSoilCodes(SoilCodeIndex1).S(0).F_DriveEarth
                If UseStandardizedMethod Then FS_EQSU = 1
                FS_CSU = 1 / UserSoilCodes(SoilCodeIndex1).S(0).F_RES
                FS_CKAP = UserSoilCodes(SoilCodeIndex1).S(0).F_RES
                FS_gSTAB = UserSoilCodes(SoilCodeIndex1).S(0).F_gSTAB
                FS_FR = UserSoilCodes(SoilCodeIndex1).S(0).F_Fr
                FS_C = UserSoilCodes(SoilCodeIndex1).S(0).F_C
                FS_LV = UserSoilCodes(SoilCodeIndex1).S(0).F_LV
                FS_LP = UserSoilCodes(SoilCodeIndex1).S(0).F_LP
                FS_EQ_Base = UserSoilCodes(SoilCodeIndex1).S(0).F_EQ
                FS_ANCH_T = UserSoilCodes(SoilCodeIndex1).S(0).F_ANCH_T
                FS_ANCH_P = UserSoilCodes(SoilCodeIndex1).S(0).F_ANCH_P

                EQ_AX = EQ_AX * UserSoilCodes(SoilCodeIndex1).S(0).F_EQ
                EQ_AY = EQ_AY * UserSoilCodes(SoilCodeIndex1).S(0).F_EQ
                tempCodeString &= "*User Soil Code Used: " + UserSoilCodes(SoilCodeIndex1).Name + ", Case:" & UserSoilCodes(SoilCodeIndex1).S(0).Name & vbCrLf
                tempCodeString &= MySpaceS & "*FS_FR = " & FS_FR & ", FS_c'= " & FS_C & ", FS_DriveEarth= " & FS_EQSU & ", FS_gStab= " & FS_gSTAB & ", FS_RES= " & FS_CKAP & vbCrLf
                tempCodeString &= MySpaceS & "*FS_LoadVar = " & FS_LV & ", FS_LoadPerm= " & FS_LP & ", FS Seismic= " & FS_EQ_Base & ", FS_AnchPerm= " & FS_ANCH_P & ", FS_AnchTemp= " & FS_ANCH_T & vbCrLf
                If UseStandardizedMethod Then
                    tempCodeString &= MySpaceS + "*Final wall & support results to be multiplied by FS_DriveEarth Code= " & System.Math.Round(UserSoilCodes(SoilCodeIndex1).S(0).F_DriveEarth, 3) & vbCrLf
                    tempCodeString &= MySpaceS & "*Loads standardized by FS_DriveEarthCode, used FS_LoadPerm= " & System.Math.Round(FS_LP / UserSoilCodes(SoilCodeIndex1).S(0).F_DriveEarth, 3) & ", used FS_LoadVAR= " & System.Math.Round(FS_LV / UserSoilCodes(SoilCodeIndex1).S(0).F_DriveEarth, 3) & vbCrLf
                End If
                If UserSoilCodes(SoilCodeIndex1).S(0).DivideRatEnd Then
                    tempCodeString = tempCodeString + "*FSresist on Kp not included in standard analysis per code specification. FS = " & System.Math.Round(UserSoilCodes(SoilCodeIndex1).S(0).F_RES, 3) & " will be included in FSpassive calculations only." & vbCrLf
                    FS_CKAP = 1
                    FS_CSU = 1
                End If
                TempBackUp = MyFRU
                MyFRU = System.Math.Round(ATan(Tan(MyFRU * PI / 180) / FS_FR) * 180 / PI, 3)
                MyFRD = MyFRU

                MyCEU = System.Math.Round(MyCEU / FS_C, 4)
                MyCED = MyCEU
                MyCEU = System.Math.Round(MyCEU / FS_EQSU, 4)
                MyCED = System.Math.Round(MyCED * FS_CSU, 4)
                tempSC = "* c'_Uphill= c_base / (FS_c x FS_DriveEarth) = " & System.Math.Round(MyCEB, 3) & "/(" & System.Math.Round(FS_C, 3) & " x " & System.Math.Round(FS_EQSU, 3) & ") = " & System.Math.Round(MyCEU, 3) & vbCrLf
                tempSC &= "* c'_Down= c_base / (FS_c x FS_Res) = " & System.Math.Round(MyCEB, 3) & "/(" & System.Math.Round(FS_C, 3) & " x " & System.Math.Round(FS_CKAP, 3) & ") = " & System.Math.Round(MyCED, 3) & vbCrLf
            Else
                ' Without a code, friction and cohesion keep the soil values on both sides, FS_CSU
                ' and FS_EQSU stay 1, and TempBackUp equals MyFRB, so the reference and design Kp
                ' and Ka below are taken at the same friction angle.
                SoilCodeUsed = False
                TempBackUp = MyFRB
            End If
            '................................................................
            '......FR
            If Not SingleSurfaceD And EnableSlopeAngleAdjust Then
                ' When slope adjustment is on but the resisting surface is not a single plane,
                ' DF_base is replaced by an average angle from Find_AverageWedgeAngle, called with
                ' the opposite sign of DriveSide and the factored downhill friction; the note is
                ' appended to tempSC after any cohesion lines.
                DF_base = Find_AverageWedgeAngle(MyN, ST, -DriveSide, MyW, MyFRD, iLayer, MyB, DS.ProjectInfo)
                tempSC &= "* Resisting side irregular surface: Program approximates average surface angle based on passive wedge at Friction+45/2, surface angle = " & System.Math.Round(DF_base, 3) & " deg" & vbCrLf
            End If
            ' Passive wall friction is zero unless the stage enables it. DFrictionType 1 takes a
            ' percentage of the factored friction (DFRP = 50 with phi = 24.79° gives 12.395°),
            ' type 2 takes the fixed angle DFR, and any other type leaves tempFRa at 0.
            ' EnableWallFrictionAdjust off forces 0 regardless of the stage.
            If ST.UseWallFRP = False Then
                tempFRa = 0
            Else
                Select Case MyW.DFrictionType
                    Case 0
                        tempFRa = 0
                    Case 1
                        tempFRa = MyW.DFRP * MyFRU / 100
                    Case 2
                        tempFRa = MyW.DFR
                End Select
            End If
            If ModMain.EnableWallFrictionAdjust = False Then tempFRa = 0
            ' MyDFRD reports the passive wall friction used for the downhill Kp.
            MyDFRD = tempFRa
            '................................................................
            '......kp
            If Not Auto_SoilKP_Caquot Then
                ' KP00 is the reference Kp at the unfactored friction with no wall friction, slope
                ' or seismic terms: Rankine (1 + sin phi)/(1 - sin phi) unless Auto_SoilKP_Caquot
                ' is set, in which case Resist_CaquotEquation chooses Caquot's equation or the
                ' Butee table. For phi = 30° Rankine gives 1.5/0.5 = 3.0.
                KP00 = (1 + Sin(TempBackUp * PI / 180)) / (1 - Sin(TempBackUp * PI / 180))
                SKpU = GetKpString("Rankine_", TempBackUp, 0, 0, 0, 0, True)
            Else
                If STcodes.Resist_CaquotEquation Then
                    KP00 = Caquot_Kp(TempBackUp, 0, 0, False, False)
                    SKpU = GetKpString("Caquot_EQ._", TempBackUp, 0, 0, 0, 0, True)
                Else
                    KP00 = Kp_ButteeTable(0, 0, TempBackUp, False, True)
                    SKpU = GetKpString("Butee_", TempBackUp, 0, 0, 0, 0, True)
                End If
            End If

            ' temp_Kp starts as Rankine at the factored friction; the general theories are called
            ' only when the wall friction, the downhill surface angle or a seismic term is
            ' non-zero.
            temp_Kp = (1 + Sin(MyFRU * PI / 180)) / (1 - Sin(MyFRU * PI / 180))
            If tempFRa <> 0 Or DF_base <> 0 Or EQ_AX <> 0 Or EQ_AY <> 0 Then
                ' The theory follows the code settings: Caquot (equation or table), then
                ' Lancellotta, otherwise Coulomb, each given the factored friction, passive wall
                ' friction and DF_base; Lancellotta and Coulomb also receive the seismic
                ' accelerations. SKpD records the theory and its inputs for the report.
                If STcodes.Resist_UseCaquot Then

                    If ST.Resist_CaquotEquation Then
                        temp_Kp = Caquot_Kp(MyFRU, tempFRa, DF_base, False, True)
                        SKpD = GetKpString("Caquot_EQ._", MyFRU, tempFRa, DF_base, EQ_AX, EQ_AY, True)
                    Else
                        temp_Kp = Kp_ButteeTable(DF_base, tempFRa, MyFRU, False, True)
                        SKpD = GetKpString("Butee_", MyFRU, tempFRa, DF_base, EQ_AX, EQ_AY, True)
                    End If

                ElseIf STcodes.Resist_UseLancellotta Then

                    temp_Kp = Lancellota_Kp(MyFRU, DF_base, tempFRa, False, True, EQ_AX, EQ_AY)
                    SKpD = GetKpString("Lancellotta_", MyFRU, tempFRa, DF_base, EQ_AX, EQ_AY, True)

                Else

                    temp_Kp = Coulomb_Kp(MyFRU, DF_base, 90, tempFRa, False, True, EQ_AX, EQ_AY)
                    SKpD = GetKpString("Coulomb_", MyFRU, tempFRa, DF_base, EQ_AX, EQ_AY, True)
                    tempKa1 = Coulomb_Ka(MyFRU, 90, DF_base, tempFRa, False, True)

                End If
                ' The downhill slope warning is raised when the rounded surface angle is at least
                ' the rounded factored friction, for example a 25° surface against 24.79°.
                If System.Math.Round(Math.Abs(DF_base), 3) >= System.Math.Round(MyFRU, 3) Then WarningSlopeExceedsFrictionDownB = True
            Else
                ' Without wall friction, slope or seismic terms the downhill Kp uses the same
                ' family of theory as KP00, only at the factored friction.
                If Not Auto_SoilKP_Caquot Then
                    SKpD = GetKpString("Rankine_", MyFRU, 0, 0, 0, 0, True)
                    temp_Kp = (1 + Sin(MyFRU * PI / 180)) / (1 - Sin(MyFRU * PI / 180))
                Else
                    If STcodes.Resist_CaquotEquation Then
                        SKpD = GetKpString("Caquot_EQ._", MyFRU, 0, 0, 0, 0, True)
                        temp_Kp = Caquot_Kp(MyFRU, 0, 0, False, True)
                    Else
                        SKpD = GetKpString("Butee_", MyFRU, 0, 0, 0, 0, True)
                        temp_Kp = Kp_ButteeTable(0, 0, MyFRU, False, True)
                    End If
                End If
            End If
            ' Unless actual equations are requested, the stored base Kp is scaled by temp_Kp /
            ' KP00. With base Kp 3.0 at 30° and friction factored to 24.79° (Rankine 2.444), the
            ' result is 3.0 × 2.444 / 3.0 = 2.444, and with a code F_RES of 1.2 it becomes 2.037.
            If UseActualEquationsB = False Then
                MyKPU = MyKPU * temp_Kp / KP00
                If SoilCodeUsed Then
                    MyKPU = MyKPU * FS_CSU
                    tempSKpD = "* KpDH= [KpHBase /FS_Resist] x [" & SKpD & "] / [" & SKpU & "]=>" & vbCrLf
                    tempSKpD &= "* KpDH = [" & System.Math.Round(MyKPB, 3) & " /" & System.Math.Round(FS_CKAP, 3) & "] x " & System.Math.Round(temp_Kp, 3) & "/" & System.Math.Round(KP00, 3) & " = " & System.Math.Round(MyKPU, 3) & vbCrLf
                Else
                    tempSKpD = "* KpDH= KpHBase x  [" & SKpD & "] / [" & SKpU & "]=>" & vbCrLf
                    tempSKpD &= "* KpDH = " & System.Math.Round(MyKPB, 3) & " x " & System.Math.Round(temp_Kp, 3) & " /" & System.Math.Round(KP00, 3) & " = " & System.Math.Round(MyKPU, 3) & vbCrLf
                End If
            Else
                ' With actual equations the theoretical value is used directly, so the soil's
                ' stored KpP reaches only MyKPB on this branch.
                MyKPU = temp_Kp
                If SoilCodeUsed Then
                    MyKPU = MyKPU * FS_CSU
                    tempSKpD = "* KpDH= [1/FS_Resist] x [" & SKpD & "] =>" & vbCrLf
                    tempSKpD &= "* KpDH = [1 /" & System.Math.Round(FS_CKAP, 3) & "] x [" & System.Math.Round(temp_Kp, 3) & "] = " & System.Math.Round(MyKPU, 3) & vbCrLf
                Else
                    tempSKpD = "* KpDH= " & SKpD & " = " & System.Math.Round(MyKPU, 3) & vbCrLf
                End If
            End If
            ' MyKPD takes this passive value; when DriveSide is 0 MyKPU keeps it as well,
            ' otherwise MyKPU is recomputed further down against the uphill surface.
            MyKPD = MyKPU
            '................................................................
            '......ka UPHILL
            If STcodes.UseWallFRA = False Then
                ' Active wall friction for the uphill Ka is chosen the same way as the passive
                ' one, but under the active flag UseWallFRA.
                tempFRa = 0
            Else
                Select Case MyW.DFrictionType
                    Case 0
                        tempFRa = 0
                    Case 1
                        tempFRa = MyW.DFRP * MyFRU / 100
                    Case 2
                        tempFRa = MyW.DFR
                End Select
            End If
            If ModMain.EnableWallFrictionAdjust = False Then tempFRa = 0

            ' tempCal is the Rankine Ka at the unfactored friction and is the denominator for
            ' scaling the stored Ka; for phi = 30° it is 0.5/1.5 = 0.333.
            SKaU = GetKaString("Rankine_", TempBackUp, 0, 0, 0, 0, True)
            tempCal = (1 - Sin(TempBackUp * PI / 180)) / (1 + Sin(TempBackUp * PI / 180)) '....calculation based on Ka rankine
            ' Level ground without active wall friction uses Rankine at the factored friction;
            ' otherwise Coulomb_Ka is called with the uphill angle SU0 and the active wall
            ' friction, the two Coulomb branches making the same call and differing only in the
            ' report string. The uphill warning is raised when the rounded SU0 reaches the rounded
            ' friction.
            If Not STcodes.UseWallFRA And SU0 = 0 Then
                SKaD = GetKaString("Rankine_", MyFRU, 0, 0, 0, 0, True)
                tempKa1 = (1 - Sin(MyFRD * PI / 180)) / (1 + Sin(MyFRD * PI / 180))
            Else
                If SU0 <> 0 And tempFRa = 0 Then
                    SKaD = GetKaString("Coulomb_", MyFRU, 0, SU0, 0, 0, True)
                    tempKa1 = Coulomb_Ka(MyFRU, 90, SU0, tempFRa, False, True)
                    If Math.Round(Math.Abs(SU0), 3) >= Math.Round(MyFRU, 3) Then WarningSlopeExceedsFrictionUpB = True
                Else
                    SKaD = GetKaString("Coulomb_", MyFRU, tempFRa, SU0, 0, 0, True)
                    tempKa1 = Coulomb_Ka(MyFRU, 90, SU0, tempFRa, False, True)
                    If Math.Round(Math.Abs(SU0), 3) >= Math.Round(MyFRU, 3) Then WarningSlopeExceedsFrictionUpB = True
                End If
            End If
            ' Ka is scaled like Kp, but the code factor is a multiplication by FS_EQSU rather than
            ' by FS_CSU; under the standardized method FS_EQSU is 1. With base Ka 0.333 at 30°,
            ' factored friction 24.79° (Rankine 0.409) and F_DriveEarth 1.1, the result is 0.333 ×
            ' 0.409 / 0.333 × 1.1 = 0.450. MyKAD is set equal to MyKAU here.
            If UseActualEquationsB = False Then
                If SoilCodeUsed = True Then
                    MyKAU = MyKAU * tempKa1 / tempCal
                    MyKAU = MyKAU * FS_EQSU

                    MyKAD = MyKAU
                    tempSKaU = "* KaUH= KaHBase x FS_DriveEarth x [" & SKaD & "] / [" & SKaU & "]=> " & vbCrLf
                    tempSKaU &= "* KaDH = " & System.Math.Round(MyKAB, 3) & " x " & System.Math.Round(FS_EQSU, 3) & " x " & System.Math.Round(tempKa1, 3) & "/" & System.Math.Round(tempCal, 3) & " = " & System.Math.Round(MyKAD, 3) & vbCrLf
                Else
                    MyKAU = MyKAU * tempKa1 / tempCal
                    MyKAD = MyKAU
                    tempSKaU = "* KaUH= KaHBase x [" & SKaD & "] / [" & SKaU & "]=> " & vbCrLf
                    tempSKaU &= "* KaUH = " & System.Math.Round(MyKAB, 3) & " x " & System.Math.Round(tempKa1, 3) & "/" & System.Math.Round(tempCal, 3) & " = " & System.Math.Round(MyKAD, 3) & vbCrLf
                End If
            Else
                If SoilCodeUsed = True Then
                    ' With actual equations the Rankine or Coulomb value is used as is, times
                    ' FS_EQSU when a code applies.
                    MyKAU = tempKa1
                    MyKAU = MyKAU * FS_EQSU
                    MyKAD = MyKAU
                    tempSKaU = "* KaUH=  FS_DriveEarth x [" & SKaD & "] = " & System.Math.Round(FS_EQSU, 3) & " x " & System.Math.Round(tempKa1, 3) & " = " & System.Math.Round(MyKAD, 3) & vbCrLf
                Else
                    MyKAU = tempKa1
                    MyKAD = MyKAU
                    tempSKaU = "* KaUH=  [" & SKaD & "] = " & System.Math.Round(tempKa1, 3) & " = " & System.Math.Round(MyKAD, 3) & vbCrLf
                End If
            End If
            '................................................................
            '......DOWNHILL
            '................................................................
            If DriveSide <> 0 Then
                ' With a non-zero DriveSide each side ends up with coefficients from its own
                ' surface: MyKPU is recomputed with SU0 and MyKAD with DF_base, while MyKPD
                ' (DF_base) and MyKAU (SU0) keep the values found above.
                If STcodes.UseWallFRP = False Then
                    tempFRa = 0
                Else
                    Select Case MyW.DFrictionType
                        Case 0
                            tempFRa = 0
                        Case 1
                            tempFRa = MyW.DFRP * MyFRU / 100
                        Case 2
                            tempFRa = MyW.DFR
                    End Select
                End If
                If ModMain.EnableWallFrictionAdjust = False Then tempFRa = 0
                ' MyDFRU returns the passive wall friction used on the uphill side.
                MyDFRU = tempFRa
                ' KP00 is recomputed from the same unfactored friction TempBackUp, so the uphill
                ' ratio has the same reference angle as the downhill one.
                If Not ModMain.Auto_SoilKP_Caquot Then
                    KP00 = (1 + Sin(TempBackUp * PI / 180)) / (1 - Sin(TempBackUp * PI / 180))
                Else
                    If STcodes.Resist_CaquotEquation Then
                        KP00 = Caquot_Kp(TempBackUp, 0, 0, False, True)
                    Else
                        KP00 = Kp_ButteeTable(0, 0, TempBackUp, False, True)
                    End If
                End If
                ' temp_Kp is reset to Rankine at the factored friction before the uphill theory is
                ' chosen, so nothing from the downhill calculation carries into it.
                temp_Kp = (1 + Sin(MyFRU * PI / 180)) / (1 - Sin(MyFRU * PI / 180))
                ' Same theory selection as for the downhill Kp, now with SU0 as the surface angle;
                ' a level uphill surface with no wall friction or seismic terms falls back to
                ' Rankine or Caquot at the factored friction.
                If tempFRa <> 0 Or SU0 <> 0 Or EQ_AX <> 0 Or EQ_AY <> 0 Then
                    If STcodes.Resist_UseCaquot Then

                        If STcodes.Resist_CaquotEquation Then
                            temp_Kp = Caquot_Kp(MyFRU, tempFRa, SU0, False, True)
                            SKpD = GetKpString("Caquot_EQ._", MyFRU, tempFRa, SU0, EQ_AX, EQ_AY, True)
                        Else
                            temp_Kp = Kp_ButteeTable(SU0, tempFRa, MyFRU, False, True)
                            SKpD = GetKpString("Butee_", MyFRU, tempFRa, SU0, EQ_AX, EQ_AY, True)
                        End If

                    ElseIf STcodes.Resist_UseLancellotta Then

                        temp_Kp = Lancellota_Kp(MyFRU, SU0, tempFRa, False, True, EQ_AX, EQ_AY)
                        SKpD = GetKpString("Lancellotta_", MyFRU, tempFRa, SU0, EQ_AX, EQ_AY, True)

                    Else

                        temp_Kp = Coulomb_Kp(MyFRU, SU0, 90, tempFRa, False, True, EQ_AX, EQ_AY)
                        SKpD = GetKpString("Coulomb_", MyFRU, tempFRa, SU0, EQ_AX, EQ_AY, True)
                        tempKa1 = Coulomb_Ka(MyFRU, 90, SU0, tempFRa, False, True)

                    End If
                Else
                    If Not ModMain.Auto_SoilKP_Caquot Then
                        SKpD = GetKpString("Rankine_", MyFRU, 0, 0, 0, 0, True)
                        temp_Kp = (1 + Sin(MyFRU * PI / 180)) / (1 - Sin(MyFRU * PI / 180))
                    Else
                        If STcodes.Resist_CaquotEquation Then
                            SKpD = GetKpString("Caquot_EQ._", MyFRU, 0, 0, 0, 0, True)
                            temp_Kp = Caquot_Kp(MyFRU, 0, 0, False, True)
                        Else
                            SKpD = GetKpString("Butee_", MyFRU, 0, 0, 0, 0, True)
                            temp_Kp = Kp_ButteeTable(0, 0, MyFRU, False, True)
                        End If
                    End If
                End If
                If UseActualEquationsB = False Then
                    ' MyKPB is used here rather than MyKPU because MyKPU still holds the downhill
                    ' result; scaling starts again from the stored base value, and FS_CSU applies
                    ' when a code is in use.
                    MyKPU = MyKPB * temp_Kp / KP00
                    If SoilCodeUsed Then
                        MyKPU = MyKPU * FS_CSU
                        tempSKpU = "* KpUH= [KpHBase x /FS_Resist] x [" & SKpD & "] / [" & SKpU & "]=>" & vbCrLf
                        tempSKpU &= "* KpUH = [" & System.Math.Round(MyKPB, 3) & " /" & System.Math.Round(FS_CKAP, 3) & "] x [" & System.Math.Round(temp_Kp, 3) & "/" & System.Math.Round(KP00, 3) & "] = " & System.Math.Round(MyKPU, 3) & vbCrLf
                    Else
                        tempSKpU = "* KpUH= KpHBase x  [" & SKpD & "] / [" & SKpU & "]=>" & vbCrLf
                        tempSKpU &= "* KpUH = " & System.Math.Round(MyKPB, 3) & " x " & System.Math.Round(temp_Kp, 3) & " /" & System.Math.Round(KP00, 3) & " = " & System.Math.Round(MyKPU, 3) & vbCrLf
                    End If
                Else
                    MyKPU = temp_Kp
                    If SoilCodeUsed Then
                        MyKPU = MyKPU * FS_CSU
                        tempSKpU = "* KpUH= [1/FS_Resist] x [" & SKpD & "] =>" & vbCrLf
                        tempSKpU &= "* KpUH = [1 /" & System.Math.Round(FS_CKAP, 3) & "] x [" & System.Math.Round(temp_Kp, 3) & "] = " & System.Math.Round(MyKPU, 3) & vbCrLf
                    Else
                        tempSKpU = "* KpUH= " & SKpD & " = " & System.Math.Round(MyKPU, 3) & vbCrLf
                    End If
                End If
                ' The friction chosen here uses the active flag and the downhill friction angle,
                ' and it feeds the downhill Ka calls below.
                If STcodes.UseWallFRA = False Then
                    ' MyFRD equals MyFRU on this path, so type 1 gives the same active friction
                    ' angle here as it did for the uphill Ka.
                    tempFRa = 0
                Else
                    Select Case MyW.DFrictionType
                        Case 0
                            tempFRa = 0
                        Case 1
                            tempFRa = MyW.DFRP * MyFRD / 100
                        Case 2
                            tempFRa = MyW.DFR
                    End Select
                End If
                If ModMain.EnableWallFrictionAdjust = False Then tempFRa = 0
                '....ka
                SKaU = GetKaString("Rankine_", TempBackUp, 0, 0, 0, 0, True)
                ' tempCal is recomputed from the unfactored friction, giving the same Rankine
                ' reference as for the uphill Ka.
                tempCal = (1 - Sin(TempBackUp * PI / 180)) / (1 + Sin(TempBackUp * PI / 180))
                ' Rankine applies only when active wall friction is off and DF_base is zero;
                ' otherwise Coulomb_Ka is called with DF_base and the downhill active wall
                ' friction, both Coulomb branches making the same call and differing only in the
                ' report string. The downhill warning compares the rounded DF_base magnitude with
                ' MyFRD.
                If Not STcodes.UseWallFRA And DF_base = 0 Then
                    SKaD = GetKaString("Rankine_", MyFRD, 0, 0, 0, 0, True)
                    tempKa1 = (1 - Sin(MyFRD * PI / 180)) / (1 + Sin(MyFRD * PI / 180))
                Else
                    If SU0 <> 0 And tempFRa = 0 Then
                        SKaD = GetKaString("Coulomb_", MyFRD, 0, DF_base, 0, 0, True)
                        tempKa1 = Coulomb_Ka(MyFRD, 90, DF_base, tempFRa, False, True)
                        If Math.Round(Math.Abs(DF_base), 3) >= MyFRD Then WarningSlopeExceedsFrictionDownB = True
                    Else
                        SKaD = GetKaString("Coulomb_", MyFRD, tempFRa, DF_base, 0, 0, True)
                        tempKa1 = Coulomb_Ka(MyFRD, 90, DF_base, tempFRa, False, True)
                        If Math.Round(Math.Abs(DF_base), 3) >= MyFRD Then WarningSlopeExceedsFrictionDownB = True
                    End If
                End If
                ' Downhill Ka is the stored base Ka times tempKa1 / tempCal, times FS_EQSU when a
                ' code applies; with actual equations tempKa1 is used directly. MyKAU keeps the
                ' uphill value computed earlier.
                If UseActualEquationsB = False Then
                    If SoilCodeUsed = True Then
                        MyKAD = MyKAB * tempKa1 / tempCal
                        MyKAD = MyKAD * FS_EQSU
                        tempSKaD = "* KaDH= KaHBase x FS_Drive x [" & SKaD & "] / [" & SKaU & "]=> " & vbCrLf
                        tempSKaD &= "* KaDH = " & System.Math.Round(MyKAB, 3) & " x " & System.Math.Round(FS_EQSU, 3) & " x " & System.Math.Round(tempKa1, 3) & "/" & System.Math.Round(tempCal, 3) & " = " & System.Math.Round(MyKAD, 3) & vbCrLf
                    Else
                        MyKAD = MyKAB * tempKa1 / tempCal
                        tempSKaD = "* KaDH= KaHBase x [" & SKaD & "] / [" & SKaU & "]=> " & vbCrLf
                        tempSKaD &= "* KaDH = " & System.Math.Round(MyKAB, 3) & " x " & System.Math.Round(tempKa1, 3) & "/" & System.Math.Round(tempCal, 3) & " = " & System.Math.Round(MyKAD, 3) & vbCrLf
                    End If
                Else
                    If SoilCodeUsed = True Then
                        MyKAD = tempKa1
                        MyKAD = MyKAD * FS_EQSU
                        tempSKaD = "* KaDH=  FS_Drive x [" & SKaD & "] = " & System.Math.Round(FS_EQSU, 3) & " x " & System.Math.Round(tempKa1, 3) & " = " & System.Math.Round(MyKAD, 3) & vbCrLf
                    Else
                        MyKAD = tempKa1
                        tempSKaD = "* KaDH=  [" & SKaD & "] = " & System.Math.Round(tempKa1, 3) & " = " & System.Math.Round(MyKAD, 3) & vbCrLf
                    End If
                End If
            End If

        Catch ex As Exception
        End Try
        ' Ka and Kp outputs are rounded to 3 places for every layer that reached the Try block,
        ' including after a caught exception; the friction and cohesion outputs are not rounded
        ' again here.
        MyKAB = System.Math.Round(MyKAB, 3)
        MyKAD = System.Math.Round(MyKAD, 3)
        MyKAU = System.Math.Round(MyKAU, 3)

        MyKPB = System.Math.Round(MyKPB, 3)
        MyKPD = System.Math.Round(MyKPD, 3)
        MyKPU = System.Math.Round(MyKPU, 3)
    End Sub

End Module
