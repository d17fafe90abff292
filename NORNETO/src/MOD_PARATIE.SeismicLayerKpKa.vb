' Derives, for one boring layer in one excavation stage, the strength values and lateral earth
' pressure coefficients used on each side of a retaining wall, and returns every result through
' ByRef arguments along with report text showing how each value was obtained. Clay layers first
' get their undrained shear strength, optionally reduced by a standard or user soil code, and
' return early unless the stage runs no undrained analysis. Drained layers get friction and
' cohesion factored by the selected code. They also get a reference Kp and Ka from the unfactored
' friction, and slope-, wall-friction- and seismic-aware coefficients from Caquot, Lancellotta or
' Coulomb routines. Final coefficients are either those computed values or the stored base values
' scaled by their ratio to the reference, then multiplied by the code's drive or resistance
' factor.
Imports System.Math
Imports NORNETO.ModMain
Imports NORNETO.ModBorings
Imports NORNETO.MODprojectInfo
Imports NORNETO.MODsoils
Imports NORNETO.MOD_SoilCodes

Partial Module MOD_PARATIE
    ''' <summary>
    ''' Suffix B holds the values stored on the soil at the boring, U the uphill side and D the
    ''' downhill side, matching the labels in the report strings. The soil record is reached as
    ''' MySoils(MyB.Layers(iLayer)). The stage ST supplies the analysis mode, the code selection and
    ''' the method flags. The slope angles arrive in radians. MyN, GWT, DS and tempUserCode are only
    ''' passed on to DrivingSide. SoilCodeIndex1 picks a user soil code only when the stage uses one
    ''' code per layer.
    ''' </summary>
    Public Sub PARATIE_SetLayerKpKaForStage(ByRef MyN As Integer, ByRef MyB As Boring, _
                                            ByRef iLayer As Integer, ByRef MySoils() As Soil, ByRef ST As Stage, _
                                            ByRef MyW As Wall, ByVal SoilCodeIndex1 As Integer, ByRef MyI As ProjectInformation, _
                                            ByRef tempUserCode As NORNETO.MOD_SoilCodes.General_SoilCode, ByRef DS As MOD_DesignSections.DesignSection, _
                                            ByRef GWT As MODwater.GroundWater, _
                                            ByRef IsClay As Boolean, ByRef IsUndrained As Boolean, _
                                            ByRef MyFRB As Double, ByRef MyFRU As Double, ByRef MyFRD As Double, _
                                            ByRef MyCEB As Double, ByRef MyCEU As Double, ByRef MyCED As Double, _
                                            ByRef MySUB As Double, ByRef MySUU As Double, ByRef MySUD As Double, _
                                            ByRef MyKPU As Double, ByRef MyKPD As Double, ByRef MyKAU As Double, ByRef MyKAD As Double, _
                                            ByRef MyKPB As Double, ByRef MyKAB As Double, ByRef tempSKpU As String, ByRef tempSKpD As String, _
                                            ByRef tempSKaU As String, ByRef tempSKaD As String, ByRef tempSSu As String, ByRef tempSC As String, _
                                            ByRef tempCodeString As String, ByRef UseStandardizedMethod As Boolean, ByRef MyDFRD As Double, ByRef MyDFRU As Double, _
                                            ByRef UseActualEquationsB As Boolean, ByRef RunInConventionalModeB As Boolean, ByRef WarningSlopeExceedsFrictionUpB As Boolean, ByRef WarningSlopeExceedsFrictionDownB As Boolean, _
                                            ByRef UseCustomLineMode As Boolean, ByRef MyKPcvU As Double, ByRef MyKPcvD As Double, ByRef MyKAcvU As Double, ByRef MyKAcvD As Double, ByRef MyKPcvB As Double, ByRef MyKAcvB As Double, _
                                            ByRef MyKpPKU As Double, ByRef MyKpPKD As Double, ByRef MyKaPKU As Double, ByRef MyKaPKD As Double, ByRef MyKpPKB As Double, ByRef MyKaPKB As Double, _
                                            ByRef BetaUphill As Double, ByRef BetaDownHill As Double, _
                                            ByRef UseSingleAlphaDR As Boolean, ByRef USeSingleAlphaR As Boolean, ByRef UseWallFRA As Boolean, ByRef UseWallFRP As Boolean, _
                                            ByRef EQ_Use As Boolean, ByRef AxVAL As Double, ByRef AyVAL As Double)

        'Accounts for standard soil codes and user defined soil codes, and for seismic coefficients
        If SoilCodeIndex1 < 0 Then SoilCodeIndex1 = 0
        ' A negative code index is clamped to 0 just above, so the lookups in ST.Mult_Codes and
        ' UserSoilCodes never use a negative index; being ByVal, the clamp stays local. Clearing
        ' the report string, both slope warnings and both wall-friction outputs here means a layer
        ' that exits early reports no code, no warning and zero wall friction, rather than values
        ' left from an earlier call.
        tempCodeString = ""
        WarningSlopeExceedsFrictionDownB = False
        WarningSlopeExceedsFrictionUpB = False
        MyDFRD = 0
        MyDFRU = 0
        'SET DEFAULTS
        Dim MyKPEQU, MyKPEQD As Double

        ' Code factors on friction (F_Fr) and cohesion (F_C). They are set to 1 before any code is
        ' read, so with no code the divisions below leave the design friction and cohesion equal
        ' to the base values.
        Dim MyFR_Link_KP, MySu_Link_KP As Double
        ' tempC and tempC1 hold the reference Kp and Ka computed from the unfactored friction
        ' temp1. In ratio mode they are the denominators, so every ratio-mode coefficient scales
        ' inversely with them.
        Dim tempC, tempC1, tempC2, temp1 As Double
        ' The D-suffixed strings name the reference method and the U-suffixed strings name the
        ' adjusted method; both are inserted into the report formulas.
        Dim MySKPU, MySKPD, MySKAU, MySKAD As String
        ' Side factors: MyFSSU divides uphill strength and multiplies Ka, while MyFSsD is 1/F_RES
        ' and multiplies downhill strength and Kp. Both default to 1 so that a layer without a
        ' code is left unfactored.
        Dim MyFSSU, MyFSsD As Double
        MyFSSU = 1
        MyFSsD = 1
        ' The remaining code factors are only copied into the report string, and print as 1 when
        ' no code applies. Seismic scaling reads F_EQ from the code directly rather than from
        ' MyFSEQ.
        Dim MyFSRES, MyFSgSTAB, MyFSLV, MyFSLP, MyFSEQ, MyFSANCHT, MyFSANCHP As Double
        MyFSRES = 1
        MyFSgSTAB = 1
        MyFSLV = 1
        MyFSLP = 1
        MyFSEQ = 1
        MyFSANCHT = 1
        MyFSANCHP = 1
        ' Su and c are multiplied by the project's conversion factor. The initial 1000 is replaced
        ' at once by MyI.ConvC, so only ConvC affects the result.
        Dim UnitScaleFactor As Double = 1000
        UnitScaleFactor = MyI.ConvC
        'UNDRAINED------------------------------------------------------------------------
        Dim UseCodesB As Boolean = False
        ' Clay layers load their undrained values for every side first. B, U and D start equal,
        ' and only Su is later split by the code factors. Su is rounded to 4 decimals and
        ' coefficients to 3, using the default .NET midpoint-to-even rounding.
        If MySoils(MyB.Layers(iLayer)).IsClay Then

            IsClay = True

            MySUB = System.Math.Round(MySoils(MyB.Layers(iLayer)).Su * UnitScaleFactor, 4)
            MySUU = MySUB : MySUD = MySUB
            MyKPU = Math.Round(MySoils(MyB.Layers(iLayer)).KpP, 3)
            MyKPD = MyKPU : MyKPB = MyKPU
            MyKAU = Math.Round(MySoils(MyB.Layers(iLayer)).KaP, 3)
            MyKAD = MyKAU : MyKAB = MyKAU
            MyKPcvU = Math.Round(MySoils(MyB.Layers(iLayer)).KpCV, 3)    'Caquot Kp
            MyKPcvD = MyKPcvU
            MyKPcvB = MyKPcvU
            MyKAcvU = Math.Round(MySoils(MyB.Layers(iLayer)).KaCV, 3)    'Caquot Ka
            MyKAcvD = MyKAcvU : MyKAcvB = MyKAcvU
            ' KpP and KaP feed both the base outputs and the PK outputs, so on the clay path those
            ' two sets are always equal.
            MyKpPKU = Math.Round(MySoils(MyB.Layers(iLayer)).KpP, 3)
            MyKpPKD = MyKpPKU
            MyKpPKB = MyKpPKU
            MyKaPKU = Math.Round(MySoils(MyB.Layers(iLayer)).KaP, 3)
            MyKaPKD = MyKaPKU
            MyKaPKB = MyKaPKU

            ' Factor applied to Su by the selected code. It stays 1 when no code matches, so Su is
            ' then reported unreduced.
            Dim FS_SuT As Double = 1
            ' Mode 0 treats the clay as drained, mode 1 makes every clay layer undrained, and mode
            ' 2 makes a layer undrained only when its soil record is flagged IsUndrained. Any
            ' other value matches no case, leaves IsUndrained untouched and leads straight to the
            ' exit after this block.
            Select Case ST.UndrainedAnalysis
                Case 0 'not undrained
                    IsUndrained = False
                    ' Outside conventional mode, a drained clay needs nothing beyond the base
                    ' values loaded above, so the method returns here. In conventional mode it
                    ' continues into the drained calculation.
                    If Not RunInConventionalModeB Then
                        Exit Sub
                    End If

                Case 1 'simplified undrained analysis
                    IsUndrained = True

                    ' A single standard code applies when the stage enables codes, the layer takes
                    ' part in variation and the stage does not use one code per layer. The
                    ' user-code branch below is the alternative. When neither holds, every factor
                    ' stays 1, Su is left at the base value on both sides, and tempSSu is not
                    ' rewritten.
                    If ST.SoilCode_Use And
                        MySoils(MyB.Layers(iLayer)).UseInVariation And
                        Not ST.UseMultipleCodes Then

                        FS_SuT = SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).F_Su

                        ' Under the standardized method the drive factor is not applied to
                        ' strength. It is reported instead as a multiplier on the final wall and
                        ' support results.
                        MyFSSU = SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).F_DriveEarth : If UseStandardizedMethod Then MyFSSU = 1

                        ' MyFSsD is the reciprocal of the resistance factor, so downhill values
                        ' are multiplied rather than divided. A zero F_RES gives an infinite
                        ' Double rather than an exception.
                        MyFSsD = 1 / SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).F_RES
                        MyFSgSTAB = SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).F_gSTAB
                        MyFSRES = SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).F_RES
                        MyFSLV = SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).F_LV
                        MyFSLP = SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).F_LP
                        MyFSEQ = SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).F_EQ
                        MyFSANCHT = SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).F_ANCH_T
                        MyFSANCHP = SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).F_ANCH_P

                        ' The report string is rebuilt from scratch here, replacing the value
                        ' cleared at entry.
                        tempCodeString = "*Standard Soil Code Used: " & SoilCodes(ST.SoilCode_Index).Name &
                          ", Case:" & SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).Name & vbCrLf
                        tempCodeString = tempCodeString & "*FS_Su = " & FS_SuT & ", FS_DriveEarth= " &
                            MyFSSU & ", FS_gStab= " & MyFSgSTAB & ", FS_RES= " & MyFSRES & vbCrLf
                        tempCodeString = tempCodeString & "*FS_LoadVar = " & MyFSLV & ", FS_LoadPerm= " &
                            MyFSLP & ", FS Seismic= " & MyFSEQ & ", FS_AnchPerm= " & MyFSANCHP & ", FS_AnchTemp= " & MyFSANCHT & vbCrLf

                        'With Standardized Method
                        If UseStandardizedMethod Then
                            tempCodeString = tempCodeString & "*Final wall & support results to be multiplied by FS_DriveEarth Code= " & Math.Round(SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).F_DriveEarth, 3) & vbCrLf
                            ' The reported load factors are the code's permanent and variable load
                            ' factors divided by the drive factor; for example, F_LP 1.3 with
                            ' F_DriveEarth 1.3 reports 1.0.
                            tempCodeString = tempCodeString & "*Loads standardized by FS_DriveEarthCode, used FS_LoadPerm= " & Math.Round(MyFSLP / SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).F_DriveEarth, 3) & ", used FS_LoadVAR= " & Math.Round(MyFSLV / SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).F_DriveEarth, 3) & vbCrLf
                        End If


                        ' When the code defers the resistance factor, it is neutralized for Su and
                        ' only noted in the report. MyFSRES is reset as well, so the SuDown report
                        ' line prints 1 as its divisor.
                        If SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).DivideRatEnd Then
                            tempCodeString = tempCodeString & "*FSresist on Kp not included in standard analysis per code specification. FS = " & Math.Round(SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).F_RES, 3) & " will be included in FSpassive calculations only." & vbCrLf
                            MyFSRES = 1
                            MyFSsD = 1
                        End If

                        ' Su is first divided by F_Su and then split by side: uphill is divided by
                        ' the drive factor and downhill is multiplied by 1/F_RES, with each step
                        ' rounded to 4 decimals. For example, Su 50 with F_Su 1.25, F_DriveEarth
                        ' 1.0 and F_RES 1.1 gives 50/1.25 = 40, uphill 40/1.0 = 40 and downhill 40
                        ' x 0.9091 = 36.3636.
                        MySUU = Math.Round(MySUU / FS_SuT, 4) : MySUD = MySUU
                        MySUU = Math.Round(MySUU / MyFSSU, 4)
                        MySUD = Math.Round(MySUD * MyFSsD, 4)
                        ' The report lines print each piece rounded to 3 decimals, so they can
                        ' differ in the last digit from the stored 4-decimal results.
                        tempSSu = "* SuUphill= Su_base / (FS_Su x FS_DriveEarth) = " & Math.Round(MySUB, 3) & "/(" & Math.Round(FS_SuT, 3) & " x " & Math.Round(MyFSSU, 3) & ") = " & Math.Round(MySUU, 3) & vbCrLf
                        tempSSu = tempSSu & "* SuDown= Su_base   / (FS_Su x FS_RES)  = " & Math.Round(MySUB, 3) & "/(" & Math.Round(FS_SuT, 3) & " x " & Math.Round(MyFSRES, 3) & ") = " & Math.Round(MySUD, 3) & vbCrLf

                    ElseIf MySoils(MyB.Layers(iLayer)).UseInVariation And
                ST.UseMultipleCodes And ST.Mult_Codes(SoilCodeIndex1) Then

                        'multiple codes: SoilCodeIndex1
                        FS_SuT = UserSoilCodes(SoilCodeIndex1).S(0).F_Su

                        ' User codes always use their first case, S(0); SoilCodeIndex1 only
                        ' selects which code.
                        MyFSSU = UserSoilCodes(SoilCodeIndex1).S(0).F_DriveEarth : If UseStandardizedMethod Then MyFSSU = 1
                        MyFSsD = 1 / UserSoilCodes(SoilCodeIndex1).S(0).F_RES
                        MyFSRES = UserSoilCodes(SoilCodeIndex1).S(0).F_RES
                        MyFSgSTAB = UserSoilCodes(SoilCodeIndex1).S(0).F_gSTAB
                        MyFSLV = UserSoilCodes(SoilCodeIndex1).S(0).F_LV
                        MyFSLP = UserSoilCodes(SoilCodeIndex1).S(0).F_LP
                        MyFSEQ = UserSoilCodes(SoilCodeIndex1).S(0).F_EQ
                        MyFSANCHT = UserSoilCodes(SoilCodeIndex1).S(0).F_ANCH_T
                        MyFSANCHP = UserSoilCodes(SoilCodeIndex1).S(0).F_ANCH_P

                        tempCodeString = "*User Soil Code Used: " & UserSoilCodes(SoilCodeIndex1).Name &
                          ", Case:" & UserSoilCodes(SoilCodeIndex1).S(0).Name & vbCrLf
                        tempCodeString = tempCodeString & "*FS_Su = " & FS_SuT & ", FS_DriveEarth= " &
                            MyFSSU & ", FS_gStab= " & MyFSgSTAB & ", FS_RES= " & MyFSRES & vbCrLf
                        tempCodeString = tempCodeString & "*FS_Su = " & FS_SuT & ", FS_DriveEarth= " &
                            MyFSSU & ", FS_gStab= " & MyFSgSTAB & ", FS_RES= " & MyFSRES & vbCrLf
                        tempCodeString = tempCodeString & "*FS_LoadVar = " & MyFSLV & ", FS_LoadPerm= " & MyFSLP & ", FS Seismic= " & MyFSEQ & ", FS_AnchPerm= " & MyFSANCHP & ", FS_AnchTemp= " & MyFSANCHT & vbCrLf

                        'With Standardized Method
                        If UseStandardizedMethod Then
                            tempCodeString = tempCodeString & "*Final wall & support results to be multiplied by FS_DriveEarth Code= " & Math.Round(UserSoilCodes(SoilCodeIndex1).S(0).F_DriveEarth, 3) & vbCrLf
                            tempCodeString = tempCodeString & "*Loads standardized by FS_DriveEarthCode, used FS_LoadPerm= " & Math.Round(MyFSLP / UserSoilCodes(SoilCodeIndex1).S(0).F_DriveEarth, 3) & ", used FS_LoadVAR= " & Math.Round(MyFSLV / UserSoilCodes(SoilCodeIndex1).S(0).F_DriveEarth, 3) & vbCrLf
                        End If

                        If UserSoilCodes(SoilCodeIndex1).S(0).DivideRatEnd Then
                            tempCodeString = tempCodeString & "*FSresist on Kp not included in standard analysis per code specification. FS = " & Math.Round(UserSoilCodes(SoilCodeIndex1).S(0).F_RES, 3) & " will be included in FSpassive calculations only." & vbCrLf
                            MyFSRES = 1
                            MyFSsD = 1
                        End If

                        ' This is the same Su split as the standard-code branch, now using the
                        ' user code's factors.
                        MySUU = Math.Round(MySUU / FS_SuT, 4) : MySUD = MySUU
                        MySUU = Math.Round(MySUU / MyFSSU, 4)
                        MySUD = Math.Round(MySUD * MyFSsD, 4)
                        tempSSu = "* SuUphill= Su_base / (FS_Su x FS_DriveEarth) = " & Math.Round(MySUB, 3) & "/(" & Math.Round(FS_SuT, 3) & " x " & Math.Round(MyFSSU, 3) & ") = " & Math.Round(MySUU, 3) & vbCrLf
                        tempSSu = tempSSu & "* SuDown= Su_base   / (FS_Su x FS_RES)  = " & Math.Round(MySUB, 3) & "/(" & Math.Round(FS_SuT, 3) & " x " & Math.Round(MyFSRES, 3) & ") = " & Math.Round(MySUD, 3) & vbCrLf

                    End If

                Case 2 'realistic undrained analysis
                    ' Realistic mode treats the layer as undrained only when the soil record says
                    ' so. Otherwise the layer is flagged drained but still exits after the Select,
                    ' because the stage mode is nonzero, so its drained values are never computed
                    ' here.
                    If MySoils(MyB.Layers(iLayer)).IsUndrained Then
                        IsUndrained = True

                        If ST.SoilCode_Use And
                                        MySoils(MyB.Layers(iLayer)).UseInVariation And
                                        Not ST.UseMultipleCodes Then

                            ' This is the same standard-code factoring as in simplified mode.
                            FS_SuT = SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).F_Su

                            MyFSSU = SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).F_DriveEarth : If UseStandardizedMethod Then MyFSSU = 1

                            MyFSsD = 1 / SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).F_RES
                            MyFSgSTAB = SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).F_gSTAB
                            MyFSRES = SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).F_RES
                            MyFSLV = SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).F_LV
                            MyFSLP = SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).F_LP
                            MyFSEQ = SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).F_EQ
                            MyFSANCHT = SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).F_ANCH_T
                            MyFSANCHP = SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).F_ANCH_P

                            tempCodeString = "*Standard Soil Code Used: " & SoilCodes(ST.SoilCode_Index).Name &
                              ", Case:" & SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).Name & vbCrLf
                            tempCodeString = tempCodeString & "*FS_Su = " & FS_SuT & ", FS_DriveEarth= " &
                                MyFSSU & ", FS_gStab= " & MyFSgSTAB & ", FS_RES= " & MyFSRES & vbCrLf
                            tempCodeString = tempCodeString & "*FS_LoadVar = " & MyFSLV & ", FS_LoadPerm= " &
                                MyFSLP & ", FS Seismic= " & MyFSEQ & ", FS_AnchPerm= " & MyFSANCHP & ", FS_AnchTemp= " & MyFSANCHT & vbCrLf

                            'With Standardized Method
                            If UseStandardizedMethod Then
                                tempCodeString = tempCodeString & "*Final wall & support results to be multiplied by FS_DriveEarth Code= " & Math.Round(SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).F_DriveEarth, 3) & vbCrLf
                                tempCodeString = tempCodeString & "*Loads standardized by FS_DriveEarthCode, used FS_LoadPerm= " & Math.Round(MyFSLP / SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).F_DriveEarth, 3) & ", used FS_LoadVAR= " & Math.Round(MyFSLV / SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).F_DriveEarth, 3) & vbCrLf
                            End If


                            If SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).DivideRatEnd Then
                                tempCodeString = tempCodeString & "*FSresist on Kp not included in standard analysis per code specification. FS = " & Math.Round(SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).F_RES, 3) & " will be included in FSpassive calculations only." & vbCrLf
                                MyFSRES = 1
                                MyFSsD = 1
                            End If

                            ' Same Su split as above; for example, with F_Su 1.0, Su 50 and F_RES
                            ' 1.25, uphill stays 50 and downhill becomes 40.
                            MySUU = Math.Round(MySUU / FS_SuT, 4) : MySUD = MySUU
                            MySUU = Math.Round(MySUU / MyFSSU, 4)
                            MySUD = Math.Round(MySUD * MyFSsD, 4)
                            tempSSu = "* SuUphill= Su_base / (FS_Su x FS_DriveEarth) = " & Math.Round(MySUB, 3) & "/(" & Math.Round(FS_SuT, 3) & " x " & Math.Round(MyFSSU, 3) & ") = " & Math.Round(MySUU, 3) & vbCrLf
                            tempSSu = tempSSu & "* SuDown= Su_base   / (FS_Su x FS_RES)  = " & Math.Round(MySUB, 3) & "/(" & Math.Round(FS_SuT, 3) & " x " & Math.Round(MyFSRES, 3) & ") = " & Math.Round(MySUD, 3) & vbCrLf

                        ElseIf MySoils(MyB.Layers(iLayer)).UseInVariation And
                             ST.UseMultipleCodes And ST.Mult_Codes(SoilCodeIndex1) Then

                            'multiple codes: SoilCodeIndex1
                            FS_SuT = UserSoilCodes(SoilCodeIndex1).S(0).F_Su

                            MyFSSU = UserSoilCodes(SoilCodeIndex1).S(0).F_DriveEarth : If UseStandardizedMethod Then MyFSSU = 1
                            MyFSsD = 1 / UserSoilCodes(SoilCodeIndex1).S(0).F_RES
                            MyFSRES = UserSoilCodes(SoilCodeIndex1).S(0).F_RES
                            MyFSgSTAB = UserSoilCodes(SoilCodeIndex1).S(0).F_gSTAB
                            MyFSLV = UserSoilCodes(SoilCodeIndex1).S(0).F_LV
                            MyFSLP = UserSoilCodes(SoilCodeIndex1).S(0).F_LP
                            MyFSEQ = UserSoilCodes(SoilCodeIndex1).S(0).F_EQ
                            MyFSANCHT = UserSoilCodes(SoilCodeIndex1).S(0).F_ANCH_T
                            MyFSANCHP = UserSoilCodes(SoilCodeIndex1).S(0).F_ANCH_P

                            tempCodeString = "*User Soil Code Used: " & UserSoilCodes(SoilCodeIndex1).Name &
                              ", Case:" & UserSoilCodes(SoilCodeIndex1).S(0).Name & vbCrLf
                            tempCodeString = tempCodeString & "*FS_Su = " & FS_SuT & ", FS_DriveEarth= " &
                                MyFSSU & ", FS_gStab= " & MyFSgSTAB & ", FS_RES= " & MyFSRES & vbCrLf
                            tempCodeString = tempCodeString & "*FS_LoadVar = " & MyFSLV & ", FS_LoadPerm= " &
                                MyFSLP & ", FS Seismic= " & MyFSEQ & ", FS_AnchPerm= " & MyFSANCHP & ", FS_AnchTemp= " & MyFSANCHT & vbCrLf

                            'With Standardized Method
                            If UseStandardizedMethod Then
                                tempCodeString = tempCodeString & "*Final wall & support results to be multiplied by FS_DriveEarth Code= " & Math.Round(UserSoilCodes(SoilCodeIndex1).S(0).F_DriveEarth, 3) & vbCrLf
                                tempCodeString = tempCodeString & "*Loads standardized by FS_DriveEarthCode, used FS_LoadPerm= " & Math.Round(MyFSLP / UserSoilCodes(SoilCodeIndex1).S(0).F_DriveEarth, 3) & ", used FS_LoadVAR= " & Math.Round(MyFSLV / UserSoilCodes(SoilCodeIndex1).S(0).F_DriveEarth, 3) & vbCrLf
                            End If

                            If UserSoilCodes(SoilCodeIndex1).S(0).DivideRatEnd Then
                                tempCodeString = tempCodeString & "*FSresist on Kp not included in standard analysis per code specification. FS = " & Math.Round(UserSoilCodes(SoilCodeIndex1).S(0).F_RES, 3) & " will be included in FSpassive calculations only." & vbCrLf
                                MyFSRES = 1
                                MyFSsD = 1
                            End If

                            ' This is the user-code Su split, with factors taken from the selected
                            ' user code's first case.
                            MySUU = Math.Round(MySUU / FS_SuT, 4) : MySUD = MySUU
                            MySUU = Math.Round(MySUU / MyFSSU, 4)
                            MySUD = Math.Round(MySUD * MyFSsD, 4)
                            tempSSu = "* SuUphill= Su_base / (FS_Su x FS_DriveEarth) = " & Math.Round(MySUB, 3) & "/(" & Math.Round(FS_SuT, 3) & " x " & Math.Round(MyFSSU, 3) & ") = " & Math.Round(MySUU, 3) & vbCrLf
                            tempSSu = tempSSu & "* SuDown= Su_base   / (FS_Su x FS_RES)  = " & Math.Round(MySUB, 3) & "/(" & Math.Round(FS_SuT, 3) & " x " & Math.Round(MyFSRES, 3) & ") = " & Math.Round(MySUD, 3) & vbCrLf

                        End If

                    Else
                        IsUndrained = False
                    End If
            End Select

            'only the conventional mode without undrained analysis goes on with the drained calculation
            If ST.UndrainedAnalysis <> 0 Then Exit Sub

        End If

        'DRAINED-------------------------------------------
        Try

            ' This drained path is reached by non-clay layers and by clay layers under stage mode
            ' 0 in conventional mode. Any exception inside the Try is discarded: outputs keep
            ' whatever was assigned before the failure and still pass through the final rounding.
            MyFRB = Math.Round(MySoils(MyB.Layers(iLayer)).FR, 3) 'friction angle at boring
            MyFRU = MyFRB : MyFRD = MyFRB
            ' Cohesion is scaled to project units but not rounded here, so MyCEB keeps full
            ' precision, whereas friction is rounded to 3 decimals.
            MyCEB = MySoils(MyB.Layers(iLayer)).c * UnitScaleFactor 'cohesion at boring
            MyCEU = MyCEB : MyCED = MyCEB
            ' These are the layer's stored Kp and Ka. In ratio mode they are scaled by the method
            ' ratio below, and MyKPB and MyKAB remain the base values for the second side.
            MyKPU = Math.Round(MySoils(MyB.Layers(iLayer)).KpP, 3)
            MyKPD = MyKPU : MyKPB = MyKPU
            MyKAU = Math.Round(MySoils(MyB.Layers(iLayer)).KaP, 3)
            MyKAD = MyKAU : MyKAB = MyKAU


            'SoilCode Multipliers....
            MyFR_Link_KP = 1 : MySu_Link_KP = 1
            MySKPD = "" : MySKAD = "" : MySKPU = ""

            Dim KsPass As Integer
            ' Only whether the result is nonzero matters here. A nonzero value makes the last
            ' block compute a separate uphill Kp and downhill Ka; zero leaves uphill and downhill
            ' Kp equal, and the same for Ka.
            KsPass = DrivingSide(MyN, MyW, ST, ST, GWT, MyB, MyI.UnitSystem, MySoils, tempUserCode, DS, 0, UseCustomLineMode)

            ' The slope angles are converted in place, so after this call the caller's ByRef
            ' variables hold degrees. The clay early exits return before this line and leave them
            ' in radians.
            BetaUphill = BetaUphill * (180 / PI)
            BetaDownHill = BetaDownHill * (180 / PI)

            'seismic coefficients
            Dim Eq_AxL As Double
            Dim Eq_AyL As Double
            ' Seismic coefficients enter only when the module-level switch is on and the stage
            ' requests them. The horizontal value is taken as a magnitude and the vertical one
            ' keeps its sign. If the switch is on but EQ_Use is false, both stay at the 0 a Double
            ' local starts with.
            If EnableEqKpChanges Then
                If EQ_Use = True Then
                    Eq_AxL = Abs(AxVAL)
                    Eq_AyL = AyVAL
                End If
            Else
                Eq_AxL = 0 : Eq_AyL = 0
            End If

            ' The code is chosen by the same rule as in the undrained branch. Besides the strength
            ' factors, this branch records that a code is in use, which adds the drive and
            ' resistance factors to every coefficient below.
            If ST.SoilCode_Use And
                MySoils(MyB.Layers(iLayer)).UseInVariation And
                Not ST.UseMultipleCodes Then

                'Standard soil code
                UseCodesB = True
                MyFSSU = SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).F_DriveEarth : If UseStandardizedMethod Then MyFSSU = 1
                MyFSsD = 1 / SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).F_RES
                MyFSgSTAB = SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).F_gSTAB
                MyFSRES = SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).F_RES
                MyFR_Link_KP = SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).F_Fr
                MySu_Link_KP = SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).F_C
                MyFSLV = SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).F_LV
                MyFSLP = SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).F_LP
                MyFSEQ = SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).F_EQ
                MyFSANCHT = SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).F_ANCH_T
                MyFSANCHP = SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).F_ANCH_P
                ' Both seismic coefficients are scaled by the code's seismic factor; for example,
                ' Ax 0.15 with F_EQ 1.2 becomes 0.18, and a zero coefficient stays zero.
                Eq_AxL *= SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).F_EQ
                Eq_AyL *= SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).F_EQ
                tempCodeString = "*Standard Soil Code Used: " & SoilCodes(ST.SoilCode_Index).Name &
                        ", Case:" & SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).Name & vbCrLf
                tempCodeString = tempCodeString & "*FS_FR = " & MyFR_Link_KP & ", FS_c'= " & MySu_Link_KP & ", FS_DriveEarth= " &
                  MyFSSU & ", FS_gStab= " & MyFSgSTAB & ", FS_RES= " & MyFSRES & vbCrLf
                tempCodeString = tempCodeString & "*FS_LoadVar = " & MyFSLV & ", FS_LoadPerm= " &
                  MyFSLP & ", FS Seismic= " & MyFSEQ & ", FS_AnchPerm= " & MyFSANCHP & ", FS_AnchTemp= " & MyFSANCHT & vbCrLf

                'With Standardized Method
                If UseStandardizedMethod Then
                    tempCodeString = tempCodeString & "*Final wall & support results to be multiplied by FS_DriveEarth Code= " & Math.Round(SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).F_DriveEarth, 3) & vbCrLf
                    tempCodeString = tempCodeString & "*Loads standardized by FS_DriveEarthCode, used FS_LoadPerm= " & Math.Round(MyFSLP / SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).F_DriveEarth, 3) & ", used FS_LoadVAR= " & Math.Round(MyFSLV / SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).F_DriveEarth, 3) & vbCrLf
                End If


                If SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).DivideRatEnd Then
                    tempCodeString = tempCodeString & "*FSresist on Kp not included in standard analysis per code specification. FS = " & Math.Round(SoilCodes(ST.SoilCode_Index).S(ST.SoilCode_Case).F_RES, 3) & " will be included in FSpassive calculations only." & vbCrLf
                    MyFSRES = 1
                    MyFSsD = 1
                End If

                'Refers to drained input and directly affects effective strength.
                temp1 = MyFRU
                ' temp1 keeps the unfactored angle for the reference coefficients. The design
                ' angle applies the factor to tan: for 30 degrees and F_Fr 1.25, tan 30 = 0.5774,
                ' divided by 1.25 gives 0.4619, and atan gives 24.791 degrees. Both sides share
                ' this angle, and only cohesion differs by side.
                MyFRU = Math.Round(Math.Atan(Math.Tan(MyFRU * PI / 180) / MyFR_Link_KP) * 180 / PI, 3) : MyFRD = MyFRU

                ' Cohesion follows the Su pattern: it is divided by F_C, then the uphill value is
                ' divided by the drive factor and the downhill value is multiplied by 1/F_RES. For
                ' c 10 with F_C 1.25, drive 1.0 and F_RES 1.1 this gives 8, uphill 8 and downhill
                ' 7.2727.
                MyCEU = Math.Round(MyCEU / MySu_Link_KP, 4) : MyCED = MyCEU
                MyCEU = Math.Round(MyCEU / MyFSSU, 4)
                MyCED = Math.Round(MyCED * MyFSsD, 4)
                tempSC = "* c'_Uphill= c_base / (FS_c x FS_DriveEarth) = " & Math.Round(MyCEB, 3) & "/(" & Math.Round(MySu_Link_KP, 3) & " x " & Math.Round(MyFSSU, 3) & ") = " & Math.Round(MyCEU, 3) & vbCrLf
                tempSC = tempSC & "* c'_Down= c_base  / (FS_c x FS_Res)  = " & Math.Round(MyCEB, 3) & "/(" & Math.Round(MySu_Link_KP, 3) & " x " & Math.Round(MyFSRES, 3) & ") = " & Math.Round(MyCED, 3) & vbCrLf

            ElseIf MySoils(MyB.Layers(iLayer)).UseInVariation And
        ST.UseMultipleCodes And ST.Mult_Codes(SoilCodeIndex1) Then
                ' The user code's first case gets the same factoring as the standard-code branch,
                ' including the seismic scaling.
                UseCodesB = True

                'multiple codes: SoilCodeIndex1
                MyFSSU = UserSoilCodes(SoilCodeIndex1).S(0).F_DriveEarth : If UseStandardizedMethod Then MyFSSU = 1
                MyFSsD = 1 / UserSoilCodes(SoilCodeIndex1).S(0).F_RES
                MyFSRES = UserSoilCodes(SoilCodeIndex1).S(0).F_RES
                MyFSgSTAB = UserSoilCodes(SoilCodeIndex1).S(0).F_gSTAB
                MyFR_Link_KP = UserSoilCodes(SoilCodeIndex1).S(0).F_Fr
                MySu_Link_KP = UserSoilCodes(SoilCodeIndex1).S(0).F_C

                MyFSLV = UserSoilCodes(SoilCodeIndex1).S(0).F_LV
                MyFSLP = UserSoilCodes(SoilCodeIndex1).S(0).F_LP
                MyFSEQ = UserSoilCodes(SoilCodeIndex1).S(0).F_EQ
                MyFSANCHT = UserSoilCodes(SoilCodeIndex1).S(0).F_ANCH_T
                MyFSANCHP = UserSoilCodes(SoilCodeIndex1).S(0).F_ANCH_P
                Eq_AxL *= UserSoilCodes(SoilCodeIndex1).S(0).F_EQ
                Eq_AyL *= UserSoilCodes(SoilCodeIndex1).S(0).F_EQ
                tempCodeString = "*User Soil Code Used: " & UserSoilCodes(SoilCodeIndex1).Name &
                  ", Case:" & UserSoilCodes(SoilCodeIndex1).S(0).Name & vbCrLf
                tempCodeString = tempCodeString & "*FS_FR = " & MyFR_Link_KP & ", FS_c'= " & MySu_Link_KP & ", FS_DriveEarth= " &
                  MyFSSU & ", FS_gStab= " & MyFSgSTAB & ", FS_RES= " & MyFSRES & vbCrLf
                tempCodeString = tempCodeString & "*FS_LoadVar = " & MyFSLV & ", FS_LoadPerm= " &
                  MyFSLP & ", FS Seismic= " & MyFSEQ & ", FS_AnchPerm= " & MyFSANCHP & ", FS_AnchTemp= " & MyFSANCHT & vbCrLf

                If UseStandardizedMethod Then
                    tempCodeString = tempCodeString & "*Final wall & support results to be multiplied by FS_DriveEarth Code= " & Math.Round(UserSoilCodes(SoilCodeIndex1).S(0).F_DriveEarth, 3) & vbCrLf
                    tempCodeString = tempCodeString & "*Loads standardized by FS_DriveEarthCode, used FS_LoadPerm= " & Math.Round(MyFSLP / UserSoilCodes(SoilCodeIndex1).S(0).F_DriveEarth, 3) & ", used FS_LoadVAR= " & Math.Round(MyFSLV / UserSoilCodes(SoilCodeIndex1).S(0).F_DriveEarth, 3) & vbCrLf
                End If

                If UserSoilCodes(SoilCodeIndex1).S(0).DivideRatEnd Then
                    tempCodeString = tempCodeString & "*FSresist on Kp not included in standard analysis per code specification. FS = " & Math.Round(UserSoilCodes(SoilCodeIndex1).S(0).F_RES, 3) & " will be included in FSpassive calculations only." & vbCrLf
                    MyFSRES = 1
                    MyFSsD = 1
                End If

                temp1 = MyFRU
                MyFRU = Math.Round(Math.Atan(Math.Tan(MyFRU * PI / 180) / MyFR_Link_KP) * 180 / PI, 3) : MyFRD = MyFRU

                MyCEU = Math.Round(MyCEU / MySu_Link_KP, 4) : MyCED = MyCEU
                MyCEU = Math.Round(MyCEU / MyFSSU, 4)
                MyCED = Math.Round(MyCED * MyFSsD, 4)

                tempSC = "* c'_Uphill= c_base / (FS_c x FS_DriveEarth) = " & Math.Round(MyCEB, 3) & "/(" & Math.Round(MySu_Link_KP, 3) & " x " & Math.Round(MyFSSU, 3) & ") = " & Math.Round(MyCEU, 3) & vbCrLf
                tempSC = tempSC & "* c'_Down= c_base / (FS_c x FS_Res) = " & Math.Round(MyCEB, 3) & "/(" & Math.Round(MySu_Link_KP, 3) & " x " & Math.Round(MyFSRES, 3) & ") = " & Math.Round(MyCED, 3) & vbCrLf

            Else
                ' With no code, every factor stays 1, the design friction equals the base angle,
                ' and tempSC keeps whatever the caller passed in.
                UseCodesB = False
                temp1 = MyFRB

            End If

            ' WallDFR is recomputed before each of the four coefficients. Passive sides use the
            ' UseWallFRP switch and active sides use UseWallFRA, and the module switch
            ' EnableWallFrictionAdjust forces 0 in every case.
            Dim WallDFR As Double
            '----------------- KP ----------------
            If Not UseWallFRP Then
                WallDFR = 0
            Else
                ' Type 1 takes DFRP as a percentage of the design friction; for example, DFRP 50
                ' with 24.791 degrees gives 12.3955 degrees. Type 2 uses the fixed angle DFR. A
                ' type with no matching case keeps the prior value, which at this point is the 0
                ' from the declaration.
                Select Case MyW.DFrictionType
                    Case 0
                        WallDFR = 0
                    Case 1 'DFRP
                        WallDFR = MyW.DFRP * MyFRU / 100
                    Case 2 'DFR
                        WallDFR = MyW.DFR
                End Select
            End If
            If Not EnableWallFrictionAdjust Then
                WallDFR = 0
            End If
            ' Reported wall friction for the downhill passive side.
            MyDFRD = WallDFR
            ' The reference Kp uses the unfactored angle with no slope and no wall friction. It is
            ' Rankine (1+sin)/(1-sin), for example 3.0 at 30 degrees, unless automatic Caquot is
            ' enabled, in which case the Caquot equation or the table is used.
            If Not Auto_SoilKP_Caquot Then
                tempC = (1 + Sin(temp1 * PI / 180)) / (1 - Sin(temp1 * PI / 180))
                MySKPD = GetKpString("Rankine_", temp1, 0, 0, 0, 0, True)
            Else
                If ST.Resist_CaquotEquation Then
                    tempC = Caquot_Kp(temp1, 0, 0, False, False)
                    MySKPD = GetKpString("Caquot_EQ._", temp1, 0, 0, 0, 0, True)
                Else
                    tempC = Kp_ButteeTable(0, 0, temp1, False, True)
                    MySKPD = GetKpString("Butee_", temp1, 0, 0, 0, 0, True)
                End If

            End If


            ' Downhill passive Kp from the design friction, with Rankine as the default. Any
            ' slope, wall friction or seismic coefficient switches to the stage's chosen method:
            ' the Caquot equation or table, Lancellotta, or otherwise Coulomb for a vertical wall
            ' (90). Only the Lancellotta and Coulomb calls take the seismic coefficients as
            ' arguments; the Caquot calls show them only in the report string.
            MyKpEqU = (1 + Sin(MyFRU * PI / 180)) / (1 - Sin(MyFRU * PI / 180))
            If WallDFR <> 0 Or BetaDownHill <> 0 Or Eq_AxL <> 0 Or Eq_AyL <> 0 Then
                If ST.Resist_UseCaquot Then
                    If ST.Resist_CaquotEquation Then
                        MyKpEqU = Caquot_Kp(MyFRU, WallDFR, BetaDownHill, False, True)
                        MySKPU = GetKpString("Caquot_EQ._", MyFRU, WallDFR, BetaDownHill, Eq_AxL, Eq_AyL, True)
                    Else
                        MyKpEqU = Kp_ButteeTable(BetaDownHill, WallDFR, MyFRU, False, True)
                        MySKPU = GetKpString("Butee_", MyFRU, WallDFR, BetaDownHill, Eq_AxL, Eq_AyL, True)
                    End If
                ElseIf ST.Resist_UseLancellotta Then
                    MyKpEqU = Lancellota_Kp(MyFRU, BetaDownHill, WallDFR, False, True, Eq_AxL, Eq_AyL)
                    MySKPU = GetKpString("Lancellotta_", MyFRU, WallDFR, BetaDownHill, Eq_AxL, Eq_AyL, True)
                Else
                    MyKpEqU = Coulomb_Kp(MyFRU, BetaDownHill, 90, WallDFR, False, True, Eq_AxL, Eq_AyL)
                    MySKPU = GetKpString("Coulomb_", MyFRU, WallDFR, BetaDownHill, Eq_AxL, Eq_AyL, True)
                    tempC2 = Coulomb_Ka(MyFRU, 90, BetaDownHill, WallDFR, False, True)
                End If
                ' The downhill warning is raised when the slope magnitude, rounded to 3 decimals,
                ' reaches the design friction angle; for example, 25 degrees against 24.791.
                If Round(Abs(BetaDownHill), 3) >= Round(MyFRU, 3) Then WarningSlopeExceedsFrictionDownB = True
            Else
                ' Without slope, wall friction or seismic input, this uses the same method family
                ' as the reference, so in ratio mode the ratio reflects only the friction
                ' factoring.
                If Not Auto_SoilKP_Caquot Then
                    MySKPU = GetKpString("Rankine_", MyFRU, 0, 0, 0, 0, True)
                    MyKpEqU = (1 + Sin(MyFRU * PI / 180)) / (1 - Sin(MyFRU * PI / 180))
                Else
                    If ST.Resist_CaquotEquation Then
                        MySKPU = GetKpString("Caquot_EQ._", MyFRU, 0, 0, 0, 0, True)
                        MyKpEqU = Caquot_Kp(MyFRU, 0, 0, False, True)
                    Else
                        MySKPU = GetKpString("Butee_", MyFRU, 0, 0, 0, 0, True)
                        MyKpEqU = Kp_ButteeTable(0, 0, MyFRU, False, True)
                    End If

                End If
            End If
            '--------MyKPU & MyKPD..................
            If Not UseActualEquationsB Then
                'RATIO WITH base Kp
                MyKPU = MyKPU * MyKpEqU / tempC
                ' Ratio mode rescales the stored base Kp by new/reference, since MyKPU still
                ' equals MyKPB at this point. For example, base 3.2 with 2.444 / 3.0 gives 2.607,
                ' and with a code it is multiplied by 1/F_RES: 2.607 x 0.9091 = 2.370.
                If UseCodesB Then
                    MyKPU *= MyFSsD
                    tempSKpD = "* KpDH= [KpHBase /FS_Resist] x [" & MySKpU & "] / [" & MySKpD & "]=>" & vbCrLf
                    tempSKpD = tempSKpD & "* KpDH = [" & Round(MyKPB, 3) & " /" & Round(MyFSRES, 3) & "] x " & Round(MyKpEqU, 3) & "/" & Round(tempC, 3) & " = " & Round(MyKPU, 3) & vbCrLf
                Else
                    tempSKpD = "* KpDH= KpHBase x  [" & MySKpU & "] / [" & MySKpD & "]=>" & vbCrLf
                    tempSKpD = tempSKpD & "* KpDH = " & Round(MyKPB, 3) & " x " & Round(MyKpEqU, 3) & " /" & Round(tempC, 3) & " = " & Round(MyKPU, 3) & vbCrLf
                End If
            Else
                ' Actual-equations mode takes the computed coefficient directly and ignores the
                ' stored base value.
                MyKPU = MyKpEqU
                If UseCodesB Then
                    MyKPU *= MyFSsD
                    tempSKpD = "* KpDH= [1/FS_Resist] x [" & MySKpU & "] =>" & vbCrLf
                    tempSKpD = tempSKpD & "* KpDH = [1 /" & Round(MyFSRES, 3) & "] x [" & Round(MyKpEqU, 3) & "] = " & Round(MyKPU, 3) & vbCrLf
                Else
                    tempSKpD = "* KpDH= " & MySKpU & " = " & Round(MyKPU, 3) & vbCrLf
                End If

            End If
            ' The downhill passive Kp is fixed here. MyKPU is recomputed by the last block only
            ' when the driving-side result is nonzero; otherwise both sides keep this value.
            MyKPD = MyKPU
            '----------------- KA ----------------
            If Not UseWallFRA Then
                WallDFR = 0
            Else
                Select Case MyW.DFrictionType
                    Case 0
                        WallDFR = 0
                    Case 1 'DFRP
                        WallDFR = MyW.DFRP * MyFRU / 100
                    Case 2 'DFR
                        WallDFR = MyW.DFR
                End Select
            End If
            ' The active coefficients use the active-side wall-friction switch, and DFRP is again
            ' a percentage of the design friction.
            If Not EnableWallFrictionAdjust Then WallDFR = 0
            ' The reference Ka from the unfactored angle is always Rankine, (1-sin)/(1+sin), for
            ' example 0.333 at 30 degrees, whatever the automatic Caquot setting.
            MySKAD = GetKaString("Rankine_", temp1, 0, 0, 0, 0, True)
            tempC1 = (1 - Sin(temp1 * PI / 180)) / (1 + Sin(temp1 * PI / 180))

            ' MyKpEqU is reused here to hold the uphill active Ka. Rankine applies only when
            ' active wall friction is off and the uphill slope is zero. A slope with zero wall
            ' friction uses Coulomb with the slope only, and anything else uses Coulomb with both.
            ' No Ka call takes the seismic coefficients.
            If Not UseWallFRA And BetaUphill = 0 Then
                MySKAU = GetKaString("Rankine_", MyFRU, 0, 0, 0, 0, True)
                MyKpEqU = (1 - Sin(MyFRD * PI / 180)) / (1 + Sin(MyFRD * PI / 180))
            ElseIf BetaUphill <> 0 And WallDFR = 0 Then
                MySKAU = GetKaString("Coulomb_", MyFRU, 0, BetaUphill, 0, 0, True)
                MyKpEqU = Coulomb_Ka(MyFRU, 90, BetaUphill, WallDFR, False, True)
                If Round(Abs(BetaUphill), 3) >= Round(MyFRU, 3) Then WarningSlopeExceedsFrictionUpB = True
            Else
                MySKAU = GetKaString("Coulomb_", MyFRU, WallDFR, BetaUphill, 0, 0, True)
                MyKpEqU = Coulomb_Ka(MyFRU, 90, BetaUphill, WallDFR, False, True)
                If Round(Abs(BetaUphill), 3) >= Round(MyFRU, 3) Then WarningSlopeExceedsFrictionUpB = True
            End If


            ' Ratio-mode Ka is base x new/reference, multiplied by the drive factor when a code
            ' applies. For example, base 0.33 with 0.409 / 0.333 gives 0.405. Uphill and downhill
            ' active start out equal.
            If Not UseActualEquationsB Then 'just ratio
                If UseCodesB Then
                    MyKAU = MyKAU * MyKpEqU / tempC1
                    MyKAU = MyKAU * MyFSSU
                    MyKAD = MyKAU
                    tempSKaU = "* KaUH= KaHBase x FS_DriveEarth x [" & MySKAU & "] / [" & MySKAD & "]=> " & vbCrLf
                    tempSKaU = tempSKaU & "* KaDH = " & Round(MyKaB, 3) & " x " & Round(MyFSSU, 3) & " x " & Round(MyKpEqU, 3) & "/" & Round(tempC1, 3) & " = " & Round(MyKaD, 3) & vbCrLf
                Else
                    MyKAU = MyKAU * MyKpEqU / tempC1
                    MyKAD = MyKAU
                    tempSKaU = "* KaUH= KaHBase x [" & MySKAU & "] / [" & MySKAD & "]=> " & vbCrLf
                    tempSKaU = tempSKaU & "* KaUH = " & Round(MyKaB, 3) & " x " & Round(MyKpEqU, 3) & "/" & Round(tempC1, 3) & " = " & Round(MyKaD, 3) & vbCrLf
                End If
            Else
                ' Actual-equations mode uses the computed Ka, multiplied by the drive factor when
                ' a code applies.
                If UseCodesB Then
                    MyKAU = MyKpEqU
                    MyKAU = MyKAU * MyFSSU
                    MyKAD = MyKAU
                    tempSKaU = "* KaUH=  FS_DriveEarth x [" & MySKAU & "] = " & Round(MyFSSU, 3) & " x " & Round(MyKpEqU, 3) & " = " & Round(MyKaD, 3) & vbCrLf
                Else
                    MyKAU = MyKpEqU
                    MyKAD = MyKAU
                    tempSKaU = "* KaUH=  [" & MySKAU & "] = " & Round(MyKpEqU, 3) & " = " & Round(MyKaD, 3) & vbCrLf
                End If

            End If

            '-----------------------------------------------------
            'UPHILL PASSIVE SIDE EQUILIBRIUM
            '-----------------------------------------------------

            If KsPass <> 0 Then
                ' This block runs only for a nonzero driving-side result. It recomputes the uphill
                ' passive Kp with the uphill slope and the downhill active Ka with the downhill
                ' slope, leaving MyKPD and MyKAU as set above.
                If Not UseWallFRP Then
                    WallDFR = 0
                Else
                    Select Case MyW.DFrictionType
                        Case 0
                            WallDFR = 0
                        Case 1 'DFRP
                            WallDFR = MyW.DFRP * MyFRU / 100
                        Case 2 'DFR
                            WallDFR = MyW.DFR
                    End Select
                End If
                If Not EnableWallFrictionAdjust Then
                    WallDFR = 0
                End If
                ' Reported wall friction for the uphill passive side.
                MyDFRU = WallDFR
                '----------------- KP ----------------
                If Not Auto_SoilKP_Caquot Then
                    ' The reference Kp is recomputed from temp1 with the same method selection as
                    ' the downhill reference.
                    tempC = (1 + Sin(temp1 * PI / 180)) / (1 - Sin(temp1 * PI / 180))
                Else
                    If ST.Resist_CaquotEquation Then
                        tempC = Caquot_Kp(temp1, 0, 0, False, True)
                    Else
                        tempC = Kp_ButteeTable(0, 0, temp1, False, True)
                    End If
                End If

                ' The method selection matches the downhill passive side but uses the uphill
                ' slope; this side sets no slope warning.
                MyKPEQU = (1 + Sin(MyFRU * PI / 180)) / (1 - Sin(MyFRU * PI / 180))
                If WallDFR <> 0 Or BetaUphill <> 0 Or Eq_AxL <> 0 Or Eq_AyL <> 0 Then
                    If ST.Resist_UseCaquot Then
                        If ST.Resist_CaquotEquation Then
                            MyKPEQU = Caquot_Kp(MyFRU, WallDFR, BetaUphill, False, True)
                            MySKPU = GetKpString("Caquot_EQ._", MyFRU, WallDFR, BetaUphill, Eq_AxL, Eq_AyL, True)
                        Else
                            MyKPEQU = Kp_ButteeTable(BetaUphill, WallDFR, MyFRU, False, True)
                            MySKPU = GetKpString("Butee_", MyFRU, WallDFR, BetaUphill, Eq_AxL, Eq_AyL, True)
                        End If
                    ElseIf ST.Resist_UseLancellotta Then
                        MyKPEQU = Lancellota_Kp(MyFRU, BetaUphill, WallDFR, False, True, Eq_AxL, Eq_AyL)
                        MySKPU = GetKpString("Lancellotta_", MyFRU, WallDFR, BetaUphill, Eq_AxL, Eq_AyL, True)
                    Else
                        MyKPEQU = Coulomb_Kp(MyFRU, BetaUphill, 90, WallDFR, False, True, Eq_AxL, Eq_AyL)
                        MySKPU = GetKpString("Coulomb_", MyFRU, WallDFR, BetaUphill, Eq_AxL, Eq_AyL, True)
                        tempC2 = Coulomb_Ka(MyFRU, 90, BetaUphill, WallDFR, False, True)
                    End If
                Else
                    If Not Auto_SoilKP_Caquot Then
                        MySKPU = GetKpString("Rankine_", MyFRU, 0, 0, 0, 0, True)
                        MyKPEQU = (1 + Sin(MyFRU * PI / 180)) / (1 - Sin(MyFRU * PI / 180))
                    Else
                        If ST.Resist_CaquotEquation Then
                            MySKPU = GetKpString("Caquot_EQ._", MyFRU, 0, 0, 0, 0, True)
                            MyKPEQU = Caquot_Kp(MyFRU, 0, 0, False, True)
                        Else
                            MySKPU = GetKpString("Butee_", MyFRU, 0, 0, 0, 0, True)
                            MyKPEQU = Kp_ButteeTable(0, 0, MyFRU, False, True)
                        End If
                    End If
                End If
                '--------MyKPU..................
                If Not UseActualEquationsB Then
                    'RATIO WITH base Kp
                    MyKPU = MyKPB * MyKPEQU / tempC

                    ' Ratio mode starts from MyKPB explicitly because MyKPU already holds the
                    ' downhill result, and under a code it is again multiplied by 1/F_RES.
                    If UseCodesB Then
                        MyKPU = MyKPU * MyFSsD
                        tempSKpU = "* KpUH= [KpHBase x /FS_Resist] x [" & MySKpU & "] / [" & MySKpD & "]=>" & vbCrLf
                        tempSKpU = tempSKpU & "* KpUH = [" & Round(MyKPB, 3) & " /" & Round(MyFSRES, 3) & "] x [" & Round(MyKPEQU, 3) & "/" & Round(tempC, 3) & "] = " & Round(MyKPU, 3) & vbCrLf
                    Else
                        tempSKpU = "* KpUH= KpHBase x  [" & MySKpU & "] / [" & MySKpD & "]=>" & vbCrLf
                        tempSKpU = tempSKpU & "* KpUH = " & Round(MyKPB, 3) & " x " & Round(MyKPEQU, 3) & " /" & Round(tempC, 3) & " = " & Round(MyKPU, 3) & vbCrLf
                    End If
                Else
                    MyKPU = MyKPEQU
                    If UseCodesB Then
                        MyKPU *= MyFSsD
                        tempSKpU = "* KpUH= [1/FS_Resist] x [" & MySKpU & "] =>" & vbCrLf
                        tempSKpU = tempSKpU & "* KpUH = [1 /" & Round(MyFSRES, 3) & "] x [" & Round(MyKPEQU, 3) & "] = " & Round(MyKPU, 3) & vbCrLf
                    Else
                        tempSKpU = "* KpUH= " & MySKpU & " = " & Round(MyKPU, 3) & vbCrLf
                    End If
                End If

                '----------------- KA ----------------
                If Not UseWallFRA Then
                    WallDFR = 0
                Else
                    Select Case MyW.DFrictionType
                        Case 0
                            WallDFR = 0
                        Case 1 'DFRP
                            ' Downhill active wall friction is a percentage of MyFRD, which equals
                            ' MyFRU because both sides share one design angle.
                            WallDFR = MyW.DFRP * MyFRD / 100
                        Case 2 'DFR
                            WallDFR = MyW.DFR
                    End Select
                End If
                If Not EnableWallFrictionAdjust Then WallDFR = 0
                MySKAD = GetKaString("Rankine_", temp1, 0, 0, 0, 0, True)
                tempC1 = (1 - Sin(temp1 * PI / 180)) / (1 + Sin(temp1 * PI / 180))

                ' The downhill Ka uses the downhill slope. The two Coulomb branches make the same
                ' call and differ only in the report string.
                If Not UseWallFRA And BetaDownHill = 0 Then
                    MySKAU = GetKaString("Rankine_", MyFRD, 0, 0, 0, 0, True)
                    MyKPEQD = (1 - Sin(MyFRD * PI / 180)) / (1 + Sin(MyFRD * PI / 180))
                ElseIf BetaUphill <> 0 And WallDFR = 0 Then
                    MySKAU = GetKaString("Coulomb_", MyFRD, 0, BetaDownHill, 0, 0, True)
                    MyKPEQD = Coulomb_Ka(MyFRD, 90, BetaDownHill, WallDFR, False, True)
                    ' The slope is rounded before the comparison but MyFRD is not, and this check
                    ' can set the downhill warning even when the passive check did not.
                    If Round(Abs(BetaDownHill), 3) >= MyFRD Then WarningSlopeExceedsFrictionDownB = True
                Else
                    MySKAU = GetKaString("Coulomb_", MyFRD, WallDFR, BetaDownHill, 0, 0, True)
                    MyKPEQD = Coulomb_Ka(MyFRD, 90, BetaDownHill, WallDFR, False, True)
                    If Round(Abs(BetaDownHill), 3) >= MyFRD Then WarningSlopeExceedsFrictionDownB = True
                End If


                If Not UseActualEquationsB Then 'just ratio
                    If UseCodesB Then
                        ' The downhill Ka is derived from MyKAB, so it does not depend on the
                        ' uphill Ka above; the drive factor applies when a code is in use.
                        MyKAD = MyKAB * MyKpEqD / tempC1
                        MyKAD = MyKAD * MyFSSU
                        tempSKaD = "* KaDH= KaHBase x FS_Drive x [" & MySKAU & "] / [" & MySKAD & "]=> " & vbCrLf
                        tempSKaD = tempSKaD & "* KaDH = " & Round(MyKAB, 3) & " x " & Round(MyFSSU, 3) & " x " & Round(MyKPEQD, 3) & "/" & Round(tempC1, 3) & " = " & Round(MyKAD, 3) & vbCrLf

                    Else
                        MyKAD = MyKAB * MyKpEqD / tempC1
                        tempSKaD = "* KaDH= KaHBase x [" & MySKAU & "] / [" & MySKAD & "]=> " & vbCrLf
                        tempSKaD = tempSKaD & "* KaDH = " & Round(MyKAB, 3) & " x " & Round(MyKPEQD, 3) & "/" & Round(tempC1, 3) & " = " & Round(MyKAD, 3) & vbCrLf

                    End If
                Else
                    If UseCodesB Then
                        MyKAD = MyKpEqD
                        MyKAD = MyKAD * MyFSSU
                        tempSKaD = "* KaDH=  FS_Drive x [" & MySKAU & "] = " & Round(MyFSSU, 3) & " x " & Round(MyKPEQD, 3) & " = " & Round(MyKAD, 3) & vbCrLf
                    Else
                        MyKAD = MyKpEqD
                        tempSKaD = "* KaDH=  [" & MySKAU & "] = " & Round(MyKPEQD, 3) & " = " & Round(MyKAD, 3) & vbCrLf

                    End If
                End If
            End If


            '-------------------------------------------------
        Catch ex As Exception
        End Try

        ' The six coefficients are rounded to 3 decimals after the drained path, including when an
        ' exception ended it. The clay early exits skip this step, but their values were already
        ' rounded when loaded.
        MyKaB = Math.Round(MyKaB, 3)
        MyKaD = Math.Round(MyKaD, 3)
        MyKaU = Math.Round(MyKaU, 3)
        MyKpB = Math.Round(MyKpB, 3)
        MyKpD = Math.Round(MyKpD, 3)
        MyKpU = Math.Round(MyKpU, 3)
    End Sub


End Module
