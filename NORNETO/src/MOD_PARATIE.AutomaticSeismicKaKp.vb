Partial Module MOD_PARATIE

    'VERTICAL STRESSES

    '******************************* NEW 2011.08.31, 2011.09.02
    Public Sub Paratie_CalculateClassicVerticalStresses(ByRef DS As DesignSection, ByRef MyW() As Wall, ByRef ST() As Stage, ByRef GWT As GroundWater, ByRef MyB As Boring, ByRef MySoils() As Soil, ByRef MyI As ProjectInformation, ByRef UserCodeIndex As Integer, ByRef UseCustomLineMode As Boolean)
        'Calculates Vertical effective stresses for all defined walls, including water pressures and vertical external loads
        'NOTE: Assumes water flowNet is already calculated if used
        'PORTING: checked on 02.00.00

        Dim MtempU As New General_SoilCode
        ' S needs slot 0 in place before each stage fills it, and later calls read S(0).
        ReDim MtempU.S(0)
        ' IndexW stays 0 for the whole first loop, so every MyW(IndexW) and DS.MyWall(IndexW) in
        ' that loop is the left wall. It changes only before the right-wall loop.
        Dim IndexW As Integer = 0

        'Calculate singolarly for each stage the stress on soil and wall
        For i As Integer = 0 To DS.Stages.GetUpperBound(0)

            ' The temporary user code is refreshed per stage before any pressure call, because
            ' both the water and the soil routines of stage i read it.
            Return_TempUserCode(i, DS, UserCodeIndex, MtempU)

            'Calculate Water Pressures:
            If DS.UseRightWall = False Then Calculate_WaterPressures(i, MyW(0), ST(i), GWT, MyB, MyI, MySoils, MtempU, DS, UseCustomLineMode) 'If too shallow, return zero pressures..

            ' With a right wall, a spline water mode goes to the two-wall routine for both walls
            ' at once. Any other mode computes only the left wall here, and the right wall gets
            ' its own pass later.
            If DS.UseRightWall = True Then

                If GWT.Mode(i) = GWT_FDIN.Spline Then
                    Calculate_WaterPressures_2WALLS(i, MyW, DS.Stages(i), DS.StagesR(i), DS.Water(0), DS.Water(1), MyB, IndexW, MyI, MySoils, MtempU, DS, UseCustomLineMode) 'does also the combined case - 2011.09.19
                    ' The right stage takes the left stage's flow-net flag, since the two-wall
                    ' routine solved one flow net for both sides.
                    DS.StagesR(i).FlowNetIsCalculated = DS.Stages(i).FlowNetIsCalculated
                Else
                    If GWT.Mode(i) <> GWT_FDIN.Spline Then Calculate_WaterPressures(i, MyW(IndexW), ST(i), GWT, MyB, MyI, MySoils, MtempU, DS, UseCustomLineMode)
                End If

            End If

            'Calculate Dead Loads Effective Vertical Stresses on Left/Right side:
            Calculate_VerticalStresses_Soil(i, MyW(IndexW), MyB, ST(i), GWT, MyI.UnitSystem, MySoils, DS.ProjectInfo, DS, IndexW, UseCustomLineMode, MtempU, True)

            'Add Springs Action
            ModMain.Activate_Springs(i, DS.MyWall(IndexW), ST(i), DS, IndexW) '20111119 - was DS.Stages(i), with UseInitialConditions=true resultant strain is assigned to initial, and then recalculated at each stage beginning

        Next


        ' The right wall is processed only after every left stage is finished, using StagesR and
        ' Water(1) instead of ST and GWT.
        If DS.UseRightWall = True Then
            IndexW = 1  'useful to use the temporary earth pressures..

            'Calculate singolarly for each stage the stress on soil and wall
            For i As Integer = 0 To DS.StagesR.GetUpperBound(0)

                ' MtempU was last filled for the final left stage, so it has to be refreshed again
                ' for each right stage.
                Return_TempUserCode(i, DS, UserCodeIndex, MtempU)

                'Calculate Water Pressures:
                If DS.Water(1).Mode(i) <> GWT_FDIN.Spline Then Calculate_WaterPressures(i, MyW(IndexW), DS.StagesR(i), DS.Water(1), MyB, MyI, MySoils, MtempU, DS, UseCustomLineMode)
                ' This runs even when the water pressures above were skipped for spline mode, so
                ' it relies on the pressures left by the two-wall call in the first loop. Keep the
                ' water step before the soil step.
                Calculate_VerticalStresses_Soil(i, MyW(IndexW), MyB, DS.StagesR(i), DS.Water(1), MyI.UnitSystem, MySoils, DS.ProjectInfo, DS, IndexW, UseCustomLineMode, MtempU, True)
                'Add Springs Action
                ModMain.Activate_Springs(i, DS.MyWall(IndexW), DS.StagesR(i), DS, IndexW)

            Next

        End If



    End Sub

    Public Sub Paratie_CopyWallVerticalAndWaterArrays(ByRef MyW As Wall, ByRef SVTL(,) As Double, ByRef SVTR(,) As Double, ByRef SVL(,) As Double, ByRef SVR(,) As Double, ByRef UL(,) As Double, ByRef UR(,) As Double, ByRef CopyToWallB As Boolean)
        'Copy Stage Wall Calculation results to the current MyW() Wall, if CopyToWallB = false, or the OPPOSITE, if CopyToWallB = True (to preserve the MyW() values, then restored!)

        If CopyToWallB = False Then
            Array_Copy(MyW.SvL, SVL, -1)
            Array_Copy(MyW.SvR, SVR, -1)
            Array_Copy(MyW.SvTL, SVTL, -1)
            Array_Copy(MyW.SvTR, SVTR, -1)

            Array_Copy(MyW.WpresL, UL, -1)
            Array_Copy(MyW.WpresR, UR, -1)

        Else

            ' This is the reverse of the branch above, with the same six pairs and the arguments
            ' swapped. If an array is added to one list, add it to the other too, or a save and
            ' restore round trip loses it.
            Array_Copy(SVL, MyW.SvL, -1)
            Array_Copy(SVR, MyW.SvR, -1)
            Array_Copy(SVTL, MyW.SvTL, -1)
            Array_Copy(SVTR, MyW.SvTR, -1)

            Array_Copy(UL, MyW.WpresL, -1)
            Array_Copy(UR, MyW.WpresR, -1)
        End If


    End Sub
    '*************************************************************************

    Public Function PARATIE_GenerateAutomaticEQ_KaKP_ChangeCommands(ByRef MyN As Integer, ByRef MyW As Wall, ByRef MyST As Stage, ByRef GWT As GroundWater, ByRef MyB As Boring, ByRef MySoils() As Soil, ByRef MyI As ProjectInformation, ByRef MyFRU(,) As Double, ByRef MyFRD(,) As Double, ByRef tempUserCode As General_SoilCode, ByRef DS As DesignSection, ByVal tempspace1 As String, ByRef Windex As Integer, ByRef UseCustomLineMode As Boolean) As String
        'Compile Change L commands for Seismic Ka & Kp, in case Automatic determination is used
        '2015.03.02
        Dim MyTT As String
        ' Change commands are indented twice as deep as the surrounding comment lines.
        Dim tempspace2 As String = tempspace1 + tempspace1
        Dim MyZZ As String

        'add EQ object
        If MyST.EQ_Use = True Then

            ' Commands are generated only for non-rigid walls and only for these two methods.
            ' Every other case returns Nothing rather than text.
            If MyST.EQ_WallIsRigid = False Then 'do not write for rigging walls 2015.03.07
                If MyST.EQ_Method = EQ_METHOD.Coulomb_External Or MyST.EQ_Method = EQ_METHOD.MakdisiSeed_Semplified Then


                    'Determine the FQ and FR to apply:

                    Dim FQuse As Double = 1.0


                    ' A single code with F_EQ = 0 disables the seismic commands for this stage,
                    ' and the function returns Nothing.
                    If DS.Stages(MyN).SoilCode_Use = True And DS.Stages(MyN).UseMultipleCodes = False Then
                        If SoilCodes(MyST.SoilCode_Index).S(MyST.SoilCode_Case).F_EQ = 0.0 Then Exit Function
                        FQuse = SoilCodes(MyST.SoilCode_Index).S(MyST.SoilCode_Case).F_EQ
                    End If


                    'IF MULTIPLE CODES:
                    If DS.Stages(MyN).UseMultipleCodes = True Then
                        ' Multiple codes take precedence over the single-code factor set above,
                        ' and they are read from the temporary user code that the caller supplies.
                        If tempUserCode.S(0).F_EQ = 0.0 Then Exit Function
                        FQuse = tempUserCode.S(0).F_EQ
                    End If

                    ' With no horizontal and no vertical acceleration there is nothing to
                    ' generate, so Nothing is returned.
                    If MyST.EQ_ax = 0.0 And MyST.EQ_ay = 0.0 Then Exit Function

                    ' The accelerations are scaled by the code factor. For example, EQ_ax 0.15
                    ' with F_EQ 1.2 gives Ax = 0.18.
                    Dim Ax As Double = MyST.EQ_ax * FQuse
                    Dim Az As Double = MyST.EQ_ay * FQuse

                    'Check Sliding direction for the slope angle of the upper stage (driving side..)
                    'CHECK Assuming that stage surface alpha variations OVER the UPHILL TALL SLOPE ARE SMOOTH for both sides!! 
                    'Therefore we assume the slope to be equal to the LAST SLOPE EXPERIENCED. here

                    'Define the stage surface inclination degree value (take into account water table variations). 
                    'as a control check it IS really strongly linear
                    Dim AlphaUphill As Double
                    Dim AlphaDownhill As Double


                    ' The same stage is passed twice to DrivingSide.
                    Dim DR_Side As Integer = DrivingSide(MyN, MyW, MyST, MyST, GWT, MyB, MyI.UnitSystem, MySoils, tempUserCode, DS, Windex, UseCustomLineMode) '2015.03.06

                    'A= x > is uphill, vice versa:
                    Dim AugmentedBoolA, AugmentedBoolB As Boolean

                    ' The uphill and downhill alphas are always read with opposite flags, and
                    ' DR_Side decides which side gets False.
                    If DR_Side > 0 Then 'ACTIVE
                        AugmentedBoolA = SingleStageSurfaceAlpha(AlphaUphill, MyST, False)  'modified by DRIVING SIDE CRITERION, 2015.03.06
                    Else
                        AugmentedBoolA = SingleStageSurfaceAlpha(AlphaUphill, MyST, True)  'modified by DRIVING SIDE CRITERION, 2015.03.06
                    End If

                    If DR_Side > 0 Then
                        AugmentedBoolB = SingleStageSurfaceAlpha(AlphaDownhill, MyST, True) 'modified by DRIVING SIDE CRITERION, 2015.03.06
                    Else
                        AugmentedBoolB = SingleStageSurfaceAlpha(AlphaDownhill, MyST, False)  'modified by DRIVING SIDE CRITERION, 2015.03.06
                    End If

                    'So, we return therefore the Ka and Kp for THAT ALPHA Orientation..



                    MyTT = vbCrLf + tempspace1 + "*EQ Automatic: Generate seismic Ka and Kp for uphill and downhill conditions for all layers. " + vbCrLf


                    'Return an array with all the Ka and Kp values. Follows the ST Mode for Kp.
                    Dim U_KaED() As Double, U_KaEW() As Double, U_KpED() As Double, U_KpEW() As Double
                    Dim D_KaED() As Double, D_KaEW() As Double, D_KpED() As Double, D_KpEW() As Double

                    'Returns data for all layers (be checked)
                    PARATIE_PrepareEQ_KaKp(MyN, MyW, MyST, GWT, MyB, MySoils, MyI, Ax, Az, AlphaUphill, AlphaDownhill, U_KaED, U_KaEW, U_KpED, U_KpEW, D_KaED, D_KaEW, D_KpED, D_KpEW, MyFRU, MyFRD, MyZZ, tempspace1)
                    ' MyZZ holds the echo text that PARATIE_PrepareEQ_KaKp appended while
                    ' computing the coefficients.
                    MyTT = MyTT + MyZZ + vbCrLf


                    'Create the CHANGE L command per layer:
                    For j As Integer = 1 To MyB.Layers.GetUpperBound(0)
                        MyZZ = tempspace2 & "Change L" & CStr(j) & " U-KAED " & CStr(U_KaED(j)) & vbCrLf ' All with Upstream resistance function! also for Downhill phase
                        MyTT = MyTT & MyZZ
                        MyZZ = tempspace2 & "Change L" & CStr(j) & " U-KAEW " & CStr(U_KaEW(j)) & vbCrLf ' All with Upstream resistance function! also for Downhill phase
                        MyTT = MyTT & MyZZ
                        MyZZ = tempspace2 & "Change L" & CStr(j) & " U-KPED " & CStr(U_KpED(j)) & vbCrLf ' All with Upstream resistance function! also for Downhill phase
                        MyTT = MyTT & MyZZ
                        MyZZ = tempspace2 & "Change L" & CStr(j) & " U-KPEW " & CStr(U_KpEW(j)) & vbCrLf ' All with Upstream resistance function! also for Downhill phase
                        MyTT = MyTT & MyZZ

                        MyZZ = tempspace2 & "Change L" & CStr(j) & " D-KAED " & CStr(D_KaED(j)) & vbCrLf ' All with Upstream resistance function! also for Downhill phase
                        MyTT = MyTT & MyZZ
                        MyZZ = tempspace2 & "Change L" & CStr(j) & " D-KAEW " & CStr(D_KaEW(j)) & vbCrLf ' All with Upstream resistance function! also for Downhill phase
                        MyTT = MyTT & MyZZ
                        MyZZ = tempspace2 & "Change L" & CStr(j) & " D-KPED " & CStr(D_KpED(j)) & vbCrLf ' All with Upstream resistance function! also for Downhill phase
                        MyTT = MyTT & MyZZ
                        MyZZ = tempspace2 & "Change L" & CStr(j) & " D-KPEW " & CStr(D_KpEW(j)) & vbCrLf ' All with Upstream resistance function! also for Downhill phase
                        MyTT = MyTT & MyZZ
                    Next


                    MyTT = MyTT + tempspace1 + "*End of EQ Automatic procedure determination of Ka & Kp" + vbCrLf

                End If

            End If
        End If

        PARATIE_GenerateAutomaticEQ_KaKP_ChangeCommands = MyTT
    End Function

    Public Sub PARATIE_PrepareEQ_KaKp(ByRef MyN As Integer, ByRef MyW As Wall, ByRef MyST As Stage, ByRef GWT As GroundWater, ByRef MyB As Boring, ByRef MySL() As Soil, ByRef MyI As ProjectInformation, ByRef Ax As Double, ByRef Az As Double, ByRef AlphaUphill As Double, ByRef AlphaDownhill As Double, ByRef U_KaED() As Double, ByRef U_KaEW() As Double, ByRef U_KpED() As Double, ByRef U_KpEW() As Double, ByRef D_KaED() As Double, ByRef D_KaEW() As Double, ByRef D_KpED() As Double, ByRef D_KpEW() As Double, ByRef MyFRU(,) As Double, ByRef MyFRD(,) As Double, ByRef echo As String, ByRef tempSpace As String)
        'Returns the seismic Ka and Kp arrays of all layers from the mobilized angles of friction in MyFRU and MyFRD
        '2015.03.02
        Dim iL As Integer = MyB.Layers.GetUpperBound(0)
        ' The arrays are replaced with fresh ones sized to the layer count. Index 0 stays 0 and is
        ' never written.
        ReDim U_KaED(iL)
        ReDim U_KaEW(iL)
        ReDim U_KpED(iL)
        ReDim U_KpEW(iL)
        ReDim D_KaED(iL)
        ReDim D_KaEW(iL)
        ReDim D_KpED(iL)
        ReDim D_KpEW(iL)

        Dim hL, i, j As Integer


        Dim UseLancellotta As Boolean = False
        ' Either the Lancellotta or the Caquot option switches on the same flag, and that flag
        ' reaches only the Kp calls.
        If MyST.Resist_UseLancellotta = True Or MyST.Resist_UseCaquot = True Then UseLancellotta = True 'in this case resistance to traslation



        Dim kFlak As Integer = MyST.EQ_kFlag


        ' This is 90 degrees in radians (about 1.5708), and it is the same for every layer.
        Dim beta As Double = 90.0 * Math.PI / 180.0

        'USE ORIIENTATION FOR THE ALPHA FOR AN UPHILL WALL (passive trust)

        Dim ApplyEcoeff As Boolean

        Dim Kx, sid As Double
        ' The water unit weight is taken once from GWT and used for all layers.
        sid = GWT.g

        For i = 1 To iL

            hL = i
            echo = echo & tempSpace & "*Prepare Seismic Ka-Kp for layer L" & CStr(i) & vbCrLf

            'Troviamo il peso spec anche per il modo SEED
            Kx = MySL(MyB.Layers(hL)).Kx
            ' Both unit-weight arguments take the layer's gt, so the two sides are never
            ' distinguished here.
            Dim RES_gsU As Double = MySL(MyB.Layers(hL)).gt
            Dim RES_gsD As Double = MySL(MyB.Layers(hL)).gt

            'TRIAL WEDGE FOR ACTIVE THRUST (Upstream)
            U_KaED(i) = Return_KaEQ(MyFRU(i, MyN), False, Kx, RES_gsU, RES_gsD, sid, MyW, MyST.UseWallFRA, Ax, Az, MyI, False, kFlak, beta, AlphaUphill, ApplyEcoeff, echo, tempSpace)
            U_KaEW(i) = Return_KaEQ(MyFRU(i, MyN), False, Kx, RES_gsU, RES_gsD, sid, MyW, MyST.UseWallFRA, Ax, Az, MyI, True, kFlak, beta, AlphaUphill, ApplyEcoeff, echo, tempSpace)

            'TRIAL WEDGE FOR PASSIVE THRUST (Upstream)
            U_KpED(i) = Return_KpEQ(MyFRU(i, MyN), False, Kx, RES_gsU, RES_gsD, sid, MyW, MyST.UseWallFRA, Ax, Az, MyI, False, kFlak, beta, AlphaUphill, ApplyEcoeff, UseLancellotta, echo, tempSpace)
            U_KpEW(i) = Return_KpEQ(MyFRU(i, MyN), False, Kx, RES_gsU, RES_gsD, sid, MyW, MyST.UseWallFRA, Ax, Az, MyI, True, kFlak, beta, AlphaUphill, ApplyEcoeff, UseLancellotta, echo, tempSpace)

            'TRIAL WEDGE FOR ACTIVE THRUST (Downhill)
            D_KaED(i) = Return_KaEQ(MyFRD(i, MyN), False, Kx, RES_gsU, RES_gsD, sid, MyW, MyST.UseWallFRA, Ax, Az, MyI, False, kFlak, beta, AlphaUphill, ApplyEcoeff, echo, tempSpace)
            D_KaEW(i) = Return_KaEQ(MyFRD(i, MyN), False, Kx, RES_gsU, RES_gsD, sid, MyW, MyST.UseWallFRA, Ax, Az, MyI, True, kFlak, beta, AlphaUphill, ApplyEcoeff, echo, tempSpace)

            'TRIAL WEDGE FOR PASSIVE THRUST (Downhill)
            D_KpED(i) = Return_KpEQ(MyFRD(i, MyN), False, Kx, RES_gsU, RES_gsD, sid, MyW, MyST.UseWallFRP, Ax, Az, MyI, False, kFlak, beta, AlphaDownhill, ApplyEcoeff, UseLancellotta, echo, tempSpace)
            D_KpEW(i) = Return_KpEQ(MyFRD(i, MyN), False, Kx, RES_gsU, RES_gsD, sid, MyW, MyST.UseWallFRP, Ax, Az, MyI, True, kFlak, beta, AlphaDownhill, ApplyEcoeff, UseLancellotta, echo, tempSpace)

        Next

    End Sub

    ''' <summary>
    ''' Returns True only when the coefficient arrays have been filled, and every early exit returns
    ''' False. Nothing is written out, and the echo text collected in Rint is discarded.
    ''' </summary>
    Public Function PARATIE_GenerateAutomaticEQ_KaKP_Comments(ByRef MyN As Integer, ByRef MyW As Wall, ByRef MyST As Stage, ByRef GWT As GroundWater, ByRef MyB As Boring, ByRef MySoils() As Soil, ByRef MyI As ProjectInformation, ByRef DS As DesignSection, ByVal tempspace1 As String, ByRef Windex As Integer, ByRef UseCustomLineMode As Boolean, ByRef U_KaED() As Double, ByRef U_KaEW() As Double, ByRef U_KpED() As Double, ByRef U_KpEW() As Double, ByRef D_KaED() As Double, ByRef D_KaEW() As Double, ByRef D_KpED() As Double, ByRef D_KpEW() As Double, ByRef DR_Side As Integer) As Boolean
        'Compile Comments before Seismic Ka & Kp, in case Automatic determination is used
        '2015.03.02

        Dim MyTT, Rint As String

        'add EQ object
        If MyST.EQ_Use = True Then
            Dim tempspace2 As String = tempspace1 + tempspace1

            If MyST.EQ_WallIsRigid = False Then
                If MyST.EQ_Method = EQ_METHOD.Coulomb_External Or MyST.EQ_Method = EQ_METHOD.MakdisiSeed_Semplified Then

                    ' This uses the same guard as the command generator, so the two functions
                    ' agree on when seismic values exist.
                    If MyST.EQ_ax = 0.0 And MyST.EQ_ay = 0.0 Then Exit Function

                    'Check layers (not for clays for the moment)


                    For k As Integer = 1 To MyB.Layers.GetUpperBound(0)
                        ' A single clay layer anywhere in the boring makes the function return
                        ' False, leaving the arrays untouched.
                        If MySoils(MyB.Layers(k)).IsClay = True Then
                            Exit Function 'at least one Clay, EQ not implemented yet..
                        End If
                    Next


                    'Determine the FQ and FR to apply:

                    Dim FQuse As Double = 1.0
                    Dim FRuse As Double = 1.0
                    ' Unlike the command generator, the user code is resolved here from DS and not
                    ' received from the caller.
                    Dim UserCodeIndex As Integer = Return_CurrentUserSoilCode(DS)

                    Dim MyTempUserCode As New General_SoilCode
                    Reset_SoilCode(MyTempUserCode)

                    Return_TempUserCode(MyN, DS, UserCodeIndex, MyTempUserCode)

                    If DS.Stages(MyN).SoilCode_Use = True And DS.Stages(MyN).UseMultipleCodes = False Then
                        If SoilCodes(DS.Stages(MyN).SoilCode_Index).S(DS.Stages(MyN).SoilCode_Case).F_EQ = 0.0 Then Exit Function
                        FQuse = SoilCodes(DS.Stages(MyN).SoilCode_Index).S(DS.Stages(MyN).SoilCode_Case).F_EQ
                        ' F_Fr is read only here. The command generator takes its friction angles
                        ' already prepared in MyFRU and MyFRD.
                        FRuse = SoilCodes(DS.Stages(MyN).SoilCode_Index).S(DS.Stages(MyN).SoilCode_Case).F_Fr
                    End If


                    'IF MULTIPLE CODES:
                    If DS.Stages(MyN).UseMultipleCodes = True Then
                        If MyTempUserCode.S(0).F_EQ = 0.0 Then Exit Function
                        FQuse = MyTempUserCode.S(0).F_EQ
                        FRuse = MyTempUserCode.S(0).F_Fr
                    End If


                    'Prepare the FR values
                    Dim j As Integer = MyB.Layers.GetUpperBound(0)

                    ' Only column MyN is filled. The other columns stay 0 but are never read,
                    ' because PARATIE_PrepareEQ_KaKp reads only column MyN.
                    Dim MYFR(,) As Double = New Double(j, MyN) {}

                    ' A factor of exactly 1 copies FR unchanged and avoids the rounding in the
                    ' reduced branch.
                    If FRuse = 1.0 Then
                        For k As Integer = 1 To j
                            MYFR(k, MyN) = MySoils(MyB.Layers(k)).FR
                        Next
                    Else
                        For k As Integer = 1 To j
                            ' The design angle is atan(tan(FR) / FRuse), converted back to degrees
                            ' and rounded to 3 decimals. For example, FR 30 with FRuse 1.25 gives
                            ' atan(0.46188), which is about 24.79.
                            MYFR(k, MyN) = Math.Round(Math.Atan(Math.Tan(MySoils(MyB.Layers(k)).FR * Math.PI / 180) / FRuse) * 180 / Math.PI, 3)
                        Next
                    End If


                    Dim Ax As Double = MyST.EQ_ax * FQuse
                    Dim Az As Double = MyST.EQ_ay * FQuse

                    'Check Sliding direction for the slope angle of the upper stage (driving side..)
                    'CHECK Assuming that stage surface alpha variations OVER the UPHILL TALL SLOPE ARE SMOOTH for both sides!! 
                    'Therefore we assume the slope to be equal to the LAST SLOPE EXPERIENCED. here

                    'Define the stage surface inclination degree value (take into account water table variations). 
                    'as a control check it IS really strongly linear
                    Dim AlphaUphill As Double
                    Dim AlphaDownhill As Double

                    'A= x > is uphill, vice versa:
                    Dim AugmentedBoolA, AugmentedBoolB As Boolean

                    ' DR_Side is supplied by the caller here rather than recomputed with
                    ' DrivingSide.
                    If DR_Side > 0 Then 'ACTIVE
                        AugmentedBoolA = SingleStageSurfaceAlpha(AlphaUphill, MyST, False)  'modified by DRIVING SIDE CRITERION, 2015.03.06
                    Else
                        AugmentedBoolA = SingleStageSurfaceAlpha(AlphaUphill, MyST, True)  'modified by DRIVING SIDE CRITERION, 2015.03.06
                    End If

                    If DR_Side > 0 Then
                        AugmentedBoolB = SingleStageSurfaceAlpha(AlphaDownhill, MyST, True) 'modified by DRIVING SIDE CRITERION, 2015.03.06
                    Else
                        AugmentedBoolB = SingleStageSurfaceAlpha(AlphaDownhill, MyST, False)  'modified by DRIVING SIDE CRITERION, 2015.03.06
                    End If

                    'So, we return therefore the Ka and Kp for THAT ALPHA Orientation..


                    MyTT = tempspace1 + "*EQ Automatic: Generate seismic Ka and Kp for uphill and downhill conditions for all layers. " + vbCrLf


                    'Return an array with all the Ka and Kp values. Follows the ST Mode for Kp.
                    PARATIE_PrepareEQ_KaKp(MyN, MyW, MyST, GWT, MyB, MySoils, MyI, Ax, Az, AlphaUphill, AlphaDownhill, U_KaED, U_KaEW, U_KpED, U_KpEW, D_KaED, D_KaEW, D_KpED, D_KpEW, MYFR, MYFR, Rint, tempspace1)

                    'And do not show/write them now.. this should be done for each Layer..

                    PARATIE_GenerateAutomaticEQ_KaKP_Comments = True

                End If

            End If
        End If

    End Function
    '****************************************


    Public Function SlaveElementsExist(ByRef DS As DesignSection) As Boolean
        'Test Slave elements..
        Dim tempL As Boolean = False

        ' MyWall is indexed without a Nothing check, so a section must always have at least one
        ' wall array. Supports and WallElements may be Nothing.
        For j = 0 To DS.MyWall.GetUpperBound(0)
            ' The first slave found ends the search, and later arrays are not inspected.
            If DS.MyWall(j).IsSlave = True Then tempL = True : GoTo early_Return
        Next

        'Check SUPPORTS
        If Not (DS.Supports Is Nothing) Then
            For j = 0 To DS.Supports.GetUpperBound(0)
                If DS.Supports(j).IsSlave = True Then tempL = True : GoTo early_Return
            Next
        End If

        'Check Wall Elements
        If Not (DS.WallElements Is Nothing) Then
            For j = 0 To DS.WallElements.GetUpperBound(0)
                ' Exit For lands on the same label as the GoTo jumps, because this is the last
                ' check.
                If DS.WallElements(j).IsSlave = True Then tempL = True : Exit For
            Next
        End If
early_Return:
        SlaveElementsExist = tempL
    End Function


End Module
