' Derives active and passive earth-pressure coefficients for a wall stage. Each user-entered base
' coefficient is scaled by the ratio of a theory coefficient at the actual friction angle to the
' same theory at the base friction angle, or the theory value is used directly.
' Paratie_SetSoilKaKp handles one soil case and returns every result through ByRef parameters,
' including a readable calculation trace in tempSKP and tempSKA. Paratie_SetClayKaKpForStage runs
' it four times for a clay layer (critical-state and peak angles, uphill and downhill) and appends
' each trace to tempECHO.
Imports NORNETO.ModMain

Partial Module MOD_PARATIE
    ''' <summary>
    ''' The passive side is computed first, then the active side. The two sides share MyBK1, MyDFR
    ''' and localDFR, so the active block must reset them before use. MyDFR holds the theory
    ''' coefficient for the side being computed, not a friction angle.
    ''' </summary>
    Public Sub Paratie_SetSoilKaKp(ByRef MyW As Wall, ByRef ST As Stage, ByRef UseWallFRP As Boolean, ByRef UseWallFRA As Boolean, ByRef BETAsurface As Double, ByRef Ax As Double, ByRef Ay As Double, ByRef MyFR As Double, ByRef MyFRB As Double, ByRef MyKPB As Double, ByRef MyKAB As Double, ByRef MyKA As Double, ByRef MyKP As Double, ByRef MyDFRA As Double, ByRef MyDFRP As Double, ByRef tempSKP As String, ByRef tempSKA As String, ByRef UseActualEquationsB As Boolean, ByRef WarningSlopeExceedsFrictionB As Boolean, ByRef UsesSoilCodeB As Boolean, ByRef FS_RES As Double, ByRef FS_Drive As Double, ByRef MySpaceS As String, ByRef DES As String)

        Dim U As Double
        Dim MyBK1 As Double
        Dim MyBK2 As Double
        Dim MyDFR As Double
        Dim MyKACoulomb As Double
        Dim KpFunctionName As String
        Dim KaFunctionName As String
        Dim localDFR As Double

        ' U is the passive reduction factor and needs a nonzero FS_RES; for example, FS_RES 1.4
        ' gives U of about 0.714.
        U = 1 / FS_RES

        ' Rankine Ka at the base angle: for MyFRB 30 degrees, sin is 0.5, so (1-0.5)/(1+0.5) =
        ' 0.333.
        MyBK1 = (1 - Math.Sin((MyFRB * Math.PI / 180))) / (1 + Math.Sin((MyFRB * Math.PI / 180)))

        'SET KP Friction
        If UseWallFRP = False Then
            localDFR = 0
        Else
            ' fullSoilFriction treats DFRP as a percentage of MyFR, so DFRP 50 with MyFR 30 gives
            ' 15 degrees. Custom takes DFR as entered. A type matching no case leaves localDFR at
            ' its initial zero.
            Select Case MyW.DFrictionType
                Case WallFRICTION.noFriction
                    localDFR = 0
                Case WallFRICTION.fullSoilFriction
                    localDFR = MyW.DFRP * MyFR / 100
                Case WallFRICTION.Custom
                    localDFR = MyW.DFR
            End Select
        End If
        ' The global switch overrides both the flag and the wall setting.
        If ModMain.EnableWallFrictionAdjust = False Then localDFR = 0

        ' MyDFRP reports the passive wall friction angle actually used.
        MyDFRP = localDFR
        ' MyBK2 is the base passive coefficient at MyFRB with no friction or slope, from the same
        ' theory family as the flat case below. The ratio MyDFR/MyBK2 is therefore 1 when MyFR
        ' equals MyFRB and nothing else applies. tempSKP temporarily holds the label of this base
        ' function.
        If Auto_SoilKP_Caquot = False Then
            ' For 30 degrees this gives 1.5/0.5 = 3.0. At 90 degrees the denominator is zero, and
            ' Double division yields Infinity rather than an exception.
            MyBK2 = (1 + Math.Sin((MyFRB * Math.PI / 180))) / (1 - Math.Sin((MyFRB * Math.PI / 180)))
            tempSKP = GetKpString("Rankine_", MyFRB, 0, 0, 0, 0, True)
        Else
            If ST.Resist_CaquotEquation = True Then
                MyBK2 = Caquot_Kp(MyFRB, 0, 0, False, False)
                tempSKP = GetKpString("Caquot_EQ._", MyFRB, 0, 0, 0, 0, True)
            Else
                MyBK2 = Kp_ButteeTable(0, 0, MyFRB, False, True)
                tempSKP = GetKpString("Butee_", MyFRB, 0, 0, 0, 0, True)
            End If
        End If

        MyDFR = (1 + Math.Sin((MyFR * Math.PI / 180))) / (1 - Math.Sin((MyFR * Math.PI / 180)))
        ' Any nonzero wall friction, slope or seismic coefficient moves away from plain Rankine.
        ' Caquot (equation or Butee table) is checked first, then Lancellotta, else Coulomb. This
        ' choice reads ST.Resist_UseCaquot, while the flat branch and the base value read
        ' Auto_SoilKP_Caquot.
        If (localDFR <> 0) Or (BETAsurface <> 0) Or (Ax <> 0) Or (Ay <> 0) Then
            If ST.Resist_UseCaquot = True Then
                If ST.Resist_CaquotEquation = True Then
                    MyDFR = Caquot_Kp(MyFR, localDFR, BETAsurface, False, True)
                    KpFunctionName = GetKpString("Caquot_EQ._", MyFR, localDFR, BETAsurface, Ax, Ay, True)
                Else
                    MyDFR = Kp_ButteeTable(BETAsurface, localDFR, MyFR, False, True)
                    KpFunctionName = GetKpString("Butee_", MyFR, localDFR, BETAsurface, Ax, Ay, True)
                End If
            ElseIf ST.Resist_UseLancellotta = True Then
                MyDFR = Lancellota_Kp(MyFR, BETAsurface, localDFR, False, True, Ax, Ay)
                KpFunctionName = GetKpString("Lancellotta_", MyFR, localDFR, BETAsurface, Ax, Ay, True)
            Else
                MyDFR = Coulomb_Kp(MyFR, BETAsurface, 90, localDFR, False, True, Ax, Ay)
                KpFunctionName = GetKpString("Coulomb_", MyFR, localDFR, BETAsurface, Ax, Ay, True)
                MyKACoulomb = Coulomb_Ka(MyFR, 90, BETAsurface, localDFR, False, True)
            End If

            ' Rounding both values to 3 decimals makes a slope equal to the friction angle count
            ' as exceeding it. Abs makes downward slopes count too. The flag is only ever set to
            ' True, so the caller must clear it beforehand.
            If Math.Round(Math.Abs(BETAsurface), 3) >= Math.Round(MyFR, 3) Then
                WarningSlopeExceedsFrictionB = True
            End If
        Else
            If (Auto_SoilKP_Caquot = False) Then
                KpFunctionName = GetKpString("Rankine_", MyFR, 0, 0, 0, 0, True)
                MyDFR = (1 + Math.Sin((MyFR * Math.PI / 180))) / (1 - Math.Sin((MyFR * Math.PI / 180)))
            Else
                If ST.Resist_CaquotEquation = True Then
                    KpFunctionName = GetKpString("Caquot_EQ._", MyFR, 0, 0, 0, 0, True)
                    MyDFR = Caquot_Kp(MyFR, 0, 0, False, True)
                Else
                    KpFunctionName = GetKpString("Butee_", MyFR, 0, 0, 0, 0, True)
                    MyDFR = Kp_ButteeTable(0, 0, MyFR, False, True)
                End If
            End If
        End If

        ' Scaling example: MyKPB 3.2 with MyFR = MyFRB = 30 and no friction gives MyDFR = MyBK2 =
        ' 3, so MyKP = 3.2. With the soil code and FS_RES 1.4, MyKP becomes 3.2/1.4 ≈ 2.286.
        If UseActualEquationsB = False Then
            MyKP = MyKPB * MyDFR / MyBK2
            If UsesSoilCodeB Then
                MyKP = MyKP * U
                ' This line reads the base label still held in tempSKP before the string is
                ' replaced, so the two assignments must stay in this order.
                tempSKP = MySpaceS + "* Kp" & DES & "H= [Kp" & DES & "HBase /FS_Resist] x [" & KpFunctionName & "] / [" & tempSKP & "]=>" & vbCrLf
                tempSKP = tempSKP & MySpaceS & "* Kp" & DES & "H = [" & Math.Round(MyKPB, 3) & " /" & Math.Round(FS_RES, 3) & "] x " & Math.Round(MyDFR, 3) & "/" & Math.Round(MyBK2, 3) & " = " & Math.Round(MyKP, 3) & vbCrLf
            Else
                tempSKP = MySpaceS & "* Kp" & DES & "H= Kp" & DES & "HBase x  [" & KpFunctionName & "] / [" & tempSKP & "]=>" & vbCrLf
                tempSKP = tempSKP & MySpaceS & "* Kp" & DES & "H = " & Math.Round(MyKPB, 3) & " x " & Math.Round(MyDFR, 3) & " /" & Math.Round(MyBK2, 3) & " = " & Math.Round(MyKP, 3) & vbCrLf
            End If
        Else
            ' Actual-equations mode ignores MyKPB and MyBK2 and uses the theory value itself.
            MyKP = MyDFR
            If UsesSoilCodeB Then
                MyKP = MyKP * U
                tempSKP = MySpaceS & "* Kp" & DES & "H= [1/FS_Resist] x [" & KpFunctionName & "] =>" & vbCrLf
                tempSKP = tempSKP & "* Kp" & DES & "H = [1 /" & Math.Round(FS_RES, 3) & "] x [" & Math.Round(MyDFR, 3) & "] = " & Math.Round(MyKP, 3) & vbCrLf
            Else
                tempSKP = MySpaceS & "* Kp" & DES & "H= " & KpFunctionName & " = " & Math.Round(MyKP, 3) & vbCrLf
            End If
        End If

        ' Active wall friction is resolved the same way, and fullSoilFriction again uses the DFRP
        ' percentage.
        If UseWallFRA = False Then
            localDFR = 0
        Else
            Select Case MyW.DFrictionType
                Case WallFRICTION.noFriction
                    localDFR = 0
                Case WallFRICTION.fullSoilFriction
                    localDFR = MyW.DFRP * MyFR / 100
                Case WallFRICTION.Custom
                    localDFR = MyW.DFR
            End Select
        End If
        If ModMain.EnableWallFrictionAdjust = False Then localDFR = 0

        MyDFRA = localDFR
        ' The active base label and MyBK1 are always Rankine, whatever Auto_SoilKP_Caquot says.
        tempSKA = GetKaString("Rankine_", MyFRB, 0, 0, 0, 0, True)
        MyBK1 = (1 - Math.Sin((MyFRB * Math.PI / 180))) / (1 + Math.Sin((MyFRB * Math.PI / 180)))
        ' A level surface with no active friction flag gives Rankine; every other case uses
        ' Coulomb. Ax and Ay are not passed, so seismic coefficients have no effect on Ka. When
        ' UseWallFRA is True but friction resolves to zero on a level surface, the last branch
        ' runs Coulomb with zero friction and slope.
        If (UseWallFRA = False) And (BETAsurface = 0) Then
            KaFunctionName = GetKaString("Rankine_", MyFR, 0, 0, 0, 0, True)
            MyDFR = (1 - Math.Sin((MyFR * Math.PI / 180))) / (1 + Math.Sin((MyFR * Math.PI / 180)))
        ElseIf (BETAsurface <> 0) And localDFR = 0 Then
            KaFunctionName = GetKaString("Coulomb_", MyFR, 0, BETAsurface, 0, 0, True)
            MyDFR = Coulomb_Ka(MyFR, 90, BETAsurface, localDFR, False, True)
            If Math.Round(Math.Abs(BETAsurface), 3) >= Math.Round(MyFR, 3) Then
                WarningSlopeExceedsFrictionB = True
            End If
        Else
            KaFunctionName = GetKaString("Coulomb_", MyFR, localDFR, BETAsurface, 0, 0, True)
            MyDFR = Coulomb_Ka(MyFR, 90, BETAsurface, localDFR, False, True)
            If Math.Round(Math.Abs(BETAsurface), 3) >= Math.Round(MyFR, 3) Then
                WarningSlopeExceedsFrictionB = True
            End If
        End If
        ' The active side is multiplied by FS_Drive, whereas the passive side is divided by
        ' FS_RES. For example, MyKAB 0.333 with MyDFR = MyBK1 = 0.333 and FS_Drive 1.35 gives
        ' 0.45.
        If UseActualEquationsB = False Then
            If UsesSoilCodeB Then
                MyKA = MyKAB * MyDFR / MyBK1
                MyKA = MyKA * FS_Drive
                tempSKA = MySpaceS & "* Ka" & DES & "H= Ka" & DES & "HBase x FS_DriveEarth x [" & KaFunctionName & "] / [" & tempSKA & "]=> " & vbCrLf
                tempSKA = tempSKA & MySpaceS & "* Ka" & DES & "H = " & Math.Round(MyKAB, 3) & " x " & Math.Round(FS_Drive, 3) & " x " & Math.Round(MyDFR, 3) & "/" & Math.Round(MyBK1, 3) & " = " & Math.Round(MyKA, 3) & vbCrLf
            Else
                MyKA = MyKAB * MyDFR / MyBK1
                tempSKA = MySpaceS & "* Ka" & DES & "H= Ka" & DES & "HBase x [" & KaFunctionName & "] / [" & tempSKA & "]=> " & vbCrLf
                tempSKA = tempSKA & MySpaceS & "* Ka" & DES & "H = " & Math.Round(MyKAB, 3) & " x " & Math.Round(MyDFR, 3) & "/" & Math.Round(MyBK1, 3) & " = " & Math.Round(MyKA, 3) & vbCrLf
            End If
        Else
            If UsesSoilCodeB Then
                MyKA = MyDFR
                MyKA = MyKA * FS_Drive
                tempSKA = MySpaceS & "* Ka" & DES & "H=  FS_DriveEarth x [" & KaFunctionName & "] = " & Math.Round(FS_Drive, 3) & " x " & Math.Round(MyDFR, 3) & " = " & Math.Round(MyKA, 3) & vbCrLf
            Else
                MyKA = MyDFR
                tempSKA = MySpaceS & "* Ka" & DES & "H=  [" & KaFunctionName & "] = " & Math.Round(MyDFR, 3) & " = " & Math.Round(MyKA, 3) & vbCrLf
            End If
        End If

    End Sub
    ''' <summary>
    ''' For clay layers, the stage's wall-friction flags apply only when IncludeWallFrictionForClays
    ''' is set. Uphill runs pass the active flag for both sides, downhill runs pass the passive flag
    ''' for both, and Ax and Ay are zero throughout.
    ''' </summary>
    Public Sub Paratie_SetClayKaKpForStage(ByRef MyW As Wall, ByRef ST As Stage, ByRef BetaUphill As Double, ByRef BetaDownHill As Double,
                                ByRef FRcvB As Double, ByRef FRpkB As Double, ByRef FRcvD As Double, ByRef FRcvU As Double, ByRef FRpkD As Double, ByRef FRpkU As Double, ByRef KaCVB As Double, ByRef KpCVB As Double,
                                ByRef KaPkB As Double, ByRef KpPkB As Double, ByRef KaCvD As Double, ByRef KaCvU As Double, ByRef KpCvD As Double, ByRef KpCvU As Double, ByRef KaPkD As Double,
                                ByRef KaPkU As Double, ByRef KpPkD As Double, ByRef KpPkU As Double, ByRef OptionIncludeWallFriction As Boolean, ByRef UseActualEquationsB As Boolean, ByRef WarningSlopeExceedsB As Boolean, _
                                ByRef UseSoilCodeB As Boolean, ByRef FS_RES As Double, ByRef FS_DRIVE As Double, ByRef tempECHO As String, ByRef MySpaceS As String)

        Dim KaUp As Double
        Dim KpUp As Double
        Dim tempSKP As String
        Dim tempSKA As String
        Dim FULLWallFRACLAY As Boolean
        Dim FULLWallFRPCLAY As Boolean

        FULLWallFRACLAY = ST.UseWallFRA
        FULLWallFRPCLAY = ST.UseWallFRP
        If ST.IncludeWallFrictionForClays = False Then
            FULLWallFRACLAY = False
            FULLWallFRPCLAY = False
        End If

        tempECHO = tempECHO & MySpaceS & "* UPHILL KaCV and KpCV (Critical state friction angle for clay layer)." & vbCrLf
        ' FRcvU is the actual angle and FRcvB the base angle; the results land directly in KaCvU
        ' and KpCvU. KpUp and KaUp only receive the active and passive wall friction angles, and
        ' each call overwrites them. WarningSlopeExceedsB accumulates across all four calls.
        Paratie_SetSoilKaKp(MyW, ST, FULLWallFRACLAY, FULLWallFRACLAY, BetaUphill, 0, 0, FRcvU, FRcvB, KpCVB, KaCVB, KaCvU, KpCvU, KpUp, KaUp, tempSKP, tempSKA, UseActualEquationsB, WarningSlopeExceedsB, UseSoilCodeB, FS_RES, FS_DRIVE, MySpaceS, "CV.U")
        ' tempSKA is appended before tempSKP, so in the echo the active trace precedes the passive
        ' one.
        tempECHO = tempECHO & tempSKA & vbCrLf
        tempECHO = tempECHO & tempSKP & vbCrLf

        tempECHO = tempECHO & MySpaceS & "* UPHILL KaPK and KpPK (Peak friction angle for clay layer)." & vbCrLf
        ' These are the peak-angle results at the same uphill slope, written into KaPkU and KpPkU.
        Paratie_SetSoilKaKp(MyW, ST, FULLWallFRACLAY, FULLWallFRACLAY, BetaUphill, 0, 0, FRpkU, FRpkB, KpPkB, KaPkB, KaPkU, KpPkU, KpUp, KaUp, tempSKP, tempSKA, UseActualEquationsB, WarningSlopeExceedsB, UseSoilCodeB, FS_RES, FS_DRIVE, MySpaceS, "PK.U")
        tempECHO = tempECHO & tempSKA & vbCrLf
        tempECHO = tempECHO & tempSKP & vbCrLf

        tempECHO = tempECHO & MySpaceS & "* DOWNHILL KaCV and KpCV (Critical state friction angle for clay layer)." & vbCrLf
        ' The downhill side uses BetaDownHill and writes into KaCvD and KpCvD.
        Paratie_SetSoilKaKp(MyW, ST, FULLWallFRPCLAY, FULLWallFRPCLAY, BetaDownHill, 0, 0, FRcvD, FRcvB, KpCVB, KaCVB, KaCvD, KpCvD, KpUp, KaUp, tempSKP, tempSKA, UseActualEquationsB, WarningSlopeExceedsB, UseSoilCodeB, FS_RES, FS_DRIVE, MySpaceS, "CV.D")
        tempECHO = tempECHO & tempSKA & vbCrLf
        tempECHO = tempECHO & tempSKP & vbCrLf

        tempECHO = tempECHO & MySpaceS & "* DOWNHILL KaPK and KpPK (Peak friction angle for clay layer)." & vbCrLf
        ' Downhill peak results go to KaPkD and KpPkD, completing the four combinations.
        Paratie_SetSoilKaKp(MyW, ST, FULLWallFRPCLAY, FULLWallFRPCLAY, BetaDownHill, 0, 0, FRpkD, FRpkB, KpPkB, KaPkB, KaPkD, KpPkD, KpUp, KaUp, tempSKP, tempSKA, UseActualEquationsB, WarningSlopeExceedsB, UseSoilCodeB, FS_RES, FS_DRIVE, MySpaceS, "PK.D")
        tempECHO = tempECHO & tempSKA & vbCrLf
        tempECHO = tempECHO & tempSKP & vbCrLf
    End Sub
End Module
