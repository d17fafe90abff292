' Runs the conventional analysis for one construction stage of one wall. It first picks the
' driving side and places net water pressures. It then builds driving earth pressures by whichever
' stage option applies, adds impact from the neighbouring wall and any custom or below-subgrade
' adjustments, and builds resisting pressures the same way. Both pressure sets are scaled by the
' design-approach factors, and a solution is then chosen from the supports acting on the wall in
' the stage: cantilever, single support or multi-support beam analysis. Afterwards it
' post-processes MyW.dx values, axial loads and support design, and for wall type 7 the RT wall
' stress. State passes through the MyW arrays indexed by node and stage, the flags on MyST, and
' the shared EchoString buffer, which each step clears, lets a callee fill and writes to
' MyScratch.
Imports System.Net.Mail
Imports System.Math
Imports DEEPEX_DataSets.DataSet1
Imports D09_ManagerLink.ModuleWebAccess
Imports NORNETO.MOD_Seismic
Imports Microsoft.VisualBasic.DateAndTime
Imports NORNETO.MOD_Drive_Pressures
Imports NORNETO.MOD_Resisting_Pressures
Imports NORNETO.MOD_Cantilever_Solution
Imports NORNETO.MOD_FEM_Solution
Imports NORNETO.MODsoils
Imports NORNETO.MOD_OneD_Consolidate
Imports NORNETO.MOD_Load_Distribution
Imports NORNETO.MOD_Text
Imports NORNETO.MOD_True_Col
Imports NORNETO.MOD_Stage_Calc
Imports NORNETO.MOD_Water_Forces
Imports NORNETO.MOD_WallStress
Imports NORNETO.MOD_Report
Imports NORNETO.MOD_ME_CODES
Imports NORNETO.MOD_RT_WALL
Partial Module ModMain

    ''' <summary>
    ''' MyN is the stage index, used as the second index of the MyW result arrays. Windex picks the
    ''' left (0) or right (1) wall; the left wall passes MyST twice where the right wall passes
    ''' DS.Stages(MyN) as the second stage. When ImpactFromWallIndex is non-negative and differs
    ''' from Windex, it names the wall whose loads are imposed on this one. SoilCase1 selects the
    ''' tempUserCode.S entry for the wall factor and is also handed to the RT stress routine. TXT_Up
    ''' is typed Object, so its Text, Refresh and Update calls bind at run time and each is wrapped
    ''' in Try.
    ''' </summary>
    Sub Conventional_Method(ByVal MyN As Integer, ByRef MyW As Wall, ByRef MyST As Stage, ByRef MySP() As Support, ByVal MyGWTY As GroundWater, ByRef MyB As Boring, ByRef MyI As ProjectInformation, ByVal Windex As Integer, ByRef MySoils() As Soil, ByRef tempUserCode As General_SoilCode, ByRef DS As DesignSection, ByRef TXT_Up As Object, ByVal ImpactFromWallIndex As Integer, ByRef DS_Index As Integer, ByRef SoilCase1 As Integer, ByRef EchoString As String, ByRef UseCustomLineMode As Boolean)


        Dim ii As Integer
        Dim ij As Integer
        Dim WallMoves As Boolean
        Dim MessageDis As String
        Dim DrvPresAreCalculated As Boolean
        Dim ResPresAreCalculated As Boolean
        Dim DrvWedgeIsCalculated As Boolean
        Dim SupportCombine As Boolean
        Dim Fs_EarthDR As Double
        Dim F_DriveEarth As Double
        Dim Fs_EarthRES As Double
        Dim Fs_Water_RES As Double
        Dim Fs_Water_DRV As Double
        Dim WS_X1 As Double
        Dim iSupCount As Integer
        Dim WALL_X1 As Double
        Dim WALL_X2 As Double
        Dim WALL_Y1 As Double
        Dim WALL_Y2 As Double
        Dim WL_SurfaceInPic As Double
        Dim WALL_R1 As Double
        Dim WALL_R2 As Double
        Dim WALL_F As Double
        Dim RESIST_H1 As Double
        Dim RESIST_H2 As Double
        Dim RESIST_F1 As Double
        Dim RESIST_F2 As Double
        Dim DriveSoilCode As String
        Dim ResSoilCode As String
        Dim S_W As Double
        Dim iSupCountW As Integer
        Dim iSupCountE As Integer
        Dim WaterFf1 As Double
        Dim WaterFf2 As Double
        Dim ALPHA_DR_PHI As Double
        Dim RESIST_ALPHA_PHI As Double
        Dim DrvFe As Double
        Dim DrvFeq As Double
        Dim DrvFeqWater As Double
        Dim ResFe As Double
        Dim ResFeq As Double
        Dim H1_ForCalcInteractions As Double
        Dim H2_ForCalcInteractions As Double
        Dim F1_ForCalcInteractions As Double
        Dim F2_ForCalcInteractions As Double
        Dim BALANCED_DRIVING_SIDE As Integer
        Dim RES_Index_Conventional As Integer
        Dim WALL_X1_CC As Double
        Dim WALL_X2_CC As Double
        Dim WALL_Y1_CC As Double
        Dim WALL_Y2_CC As Double
        Dim WAll_Max_Y_CC As Double
        Dim WL_SurfaceInPic_CC As Double
        Dim WALL_R1_CC As Double
        Dim WALL_R2_CC As Double
        Dim WALL_F_CC As Double
        Dim RESIST_H1_CC As Double
        Dim RESIST_H2_CC As Double
        Dim RESIST_F1_CC As Double
        Dim RESIST_F2_CC As Double
        Dim Salpha As Double
        Dim i As Integer
        Dim dum_sing As Double
        Dim ALPHA_RES_PHI As Double
        Dim Impact_F As Double
        Dim b_is_zero As Boolean
        Dim Water_Lateral_Differential As Boolean
        Dim DispString As String
        Dim SupportDesignEcho As String
        Dim MovesUserSet As Boolean
        Dim MV_Set As Double
        Dim Wall_X1_DRV As Double
        Dim Wall_X2_DRV As Double
        Dim NResultantStress As Integer
        Dim iBeam As Integer
        Dim iElastic As ELASTIC_FOUNDATION_METHOD
        Dim SaveAxialLoads() As Double


        ' The stage header is written before the active-wall check, so an inactive stage still
        ' leaves a header in the scratch log and nothing else.
        Calc_Message = "Stage " & CStr(MyN) & " Calculations " & "****************************" & ControlChars.NewLine
        MyScratch.WriteMSG(ControlChars.NewLine & Chr(9) & Calc_Message)
        DispString = Chr(9) & Chr(9)
        ' Inactive walls return here, before any MyW or MyST value is changed for the stage.
        If MyST.WallIsActive = False Then Exit Sub ' Dont bother
        b_is_zero = False
        ' Wall factor precedence: 1.0 by default, replaced by the stage's FS_STR_Wall when
        ' UseWallFS is set, then replaced by the soil case's F_Wall when that case sets UseWallFS.
        ' When both are set, the soil case wins.
        Fs_EarthDR = 1.0#
        If MyST.UseWallFS = True Then Fs_EarthDR = MyST.FS_STR_Wall
        If tempUserCode.S(SoilCase1).UseWallFS = True Then Fs_EarthDR = tempUserCode.S(SoilCase1).F_Wall

        ' DrvPresAreCalculated and ResPresAreCalculated keep the Ka and Kp switches below from
        ' recomputing pressures that a single-angle branch already produced.
        DrvWedgeIsCalculated = False
        DrvPresAreCalculated = False
        ResPresAreCalculated = False
        ' The index pair is stored per stage before any pressure routine runs. Later steps read
        ' MyW.iExc(MyN) and MyW.iSur(MyN), for example the wedge calls, the two-step height and
        ' the embedment check.
        MyW.iExc(MyN) = Find_iExc(MyW, MyST)
        MyW.iSur(MyN) = Find_iSur(MyW, MyST)

        ' For Windex 1 without a right wall, or any other Windex, no call is made and
        ' BALANCED_DRIVING_SIDE keeps its zero default, which the next block resolves.
        If Windex = 0 Then
            BALANCED_DRIVING_SIDE = DrivingSide(MyN, MyW, MyST, MyST, MyGWTY, MyB, MyI.UnitSystem, MySoils, tempUserCode, DS, Windex, UseCustomLineMode)
        ElseIf Windex = 1 And DS.UseRightWall Then
            BALANCED_DRIVING_SIDE = DrivingSide(MyN, MyW, MyST, DS.Stages(MyN), MyGWTY, MyB, MyI.UnitSystem, MySoils, tempUserCode, DS, Windex, UseCustomLineMode)
        End If

        ' Zero means no side was chosen, and the default becomes -1 (left side drives). With a
        ' right wall, the left wall compares the first point of StagesR(MyN).SurfaceR with the
        ' first point of Stages(MyN).SurfaceL. The right wall compares the last points of
        ' Stages(MyN).SurfaceL and SurfaceR. In both cases the right side drives only when its Y
        ' is strictly higher. Example: last SurfaceL Y = 10.0 and last SurfaceR Y = 12.0 give 1,
        ' while equal values give -1.
        If BALANCED_DRIVING_SIDE = 0 Then
            BALANCED_DRIVING_SIDE = -1
            If DS.UseRightWall = True Then
                If Windex = 0 Then
                    If DS.StagesR(MyN).SurfaceR(0).Y <= DS.Stages(MyN).SurfaceL(0).Y Then
                        BALANCED_DRIVING_SIDE = -1
                    Else
                        BALANCED_DRIVING_SIDE = 1
                    End If
                ElseIf Windex = 1 Then
                    ii = DS.Stages(MyN).SurfaceL.GetUpperBound(0)
                    ij = DS.Stages(MyN).SurfaceR.GetUpperBound(0)
                    If DS.Stages(MyN).SurfaceL(ii).Y < DS.Stages(MyN).SurfaceR(ij).Y Then
                        BALANCED_DRIVING_SIDE = 1
                    Else
                        BALANCED_DRIVING_SIDE = -1
                    End If
                End If
            End If
        End If
        ' The resisting index takes the sign opposite the driving side. It is what every
        ' resisting-pressure routine and solution routine below receives.
        If BALANCED_DRIVING_SIDE = -1 Then RES_Index_Conventional = 1
        If BALANCED_DRIVING_SIDE = 1 Then RES_Index_Conventional = -1
        If BALANCED_DRIVING_SIDE = -1 Then MyScratch.WriteMSG(DispString & "Acting earth pressures are applied on the left side")
        If BALANCED_DRIVING_SIDE = -1 Then MyScratch.WriteMSG(DispString & "Resisting earth pressures are applied on the right side")
        If BALANCED_DRIVING_SIDE = 1 Then MyScratch.WriteMSG(DispString & "Acting earth pressures are applied on the right side")
        If BALANCED_DRIVING_SIDE = 1 Then MyScratch.WriteMSG(DispString & "Resisting earth pressures are applied on the left side")


        ' **********************************************************************
        ' This subroutine calculates the water pressures acting on the wall
        ' **********************************************************************
        MyST.DR_Side = BALANCED_DRIVING_SIDE
        ' The driving side has just been stored on MyST. Water placement works on
        ' DS.MyWall(Windex) with the water factors from entry 0 of tempUserCode.S, and any
        ' exception is swallowed so the stage continues.
        Try

            Place_NetWaterPressuresToWall(MyN, DS.MyWall(Windex), BALANCED_DRIVING_SIDE, tempUserCode.S(0).F_WaterDR, tempUserCode.S(0).F_WaterRES, MyST.UseNetWaterForceMethod)
        Catch ex As Exception

        End Try

        ' Calc_Message is rebuilt from scratch. TXT_Up gets the stage header plus the wedge-check
        ' line, while the scratch log gets only the wedge-check line.
        Calc_Message = "Stage " & CStr(MyN) & " Calculations ****************************" & ControlChars.NewLine
        Calc_Message += "Conventional: Driving Pressure Calculations Check if Wedge Solution must be used" & ControlChars.NewLine
        MyScratch.WriteMSG(DispString & "Conventional: Driving Pressure Calculations Check if Wedge Solution must be used")


        Try
            ' New text is prepended, so the latest message sits at the top of TXT_Up. The Try
            ' absorbs a TXT_Up that is Nothing or lacks these members, and the same pattern
            ' repeats for every progress message below.
            TXT_Up.Text = Calc_Message & TXT_Up.Text & ControlChars.NewLine
            TXT_Up.Refresh()
        Catch ex As Exception

        End Try

        ' Calculate additional Lateral Forces using earthquake forces acting onthe object

        MyST.EQ_FEQwater = 0
        ' Both seismic totals are reset each stage. When F_EQ is zero and the seismic routine is
        ' skipped, values from an earlier stage therefore cannot carry over.
        MyST.EQ_FEQsoil = 0
        ' An F_EQ of exactly 0.0 skips seismic pressures. Any other value runs
        ' Calculate_Seismic_Pres for the driving side with bApplyAmp False, BPreserveSign True and
        ' bReYIELDonly False.
        If tempUserCode.S(0).F_EQ = 0.0# Then
        Else
            ' Driving side earthquake:
            EchoString = ""
            Dim bApplyAmp As Boolean = False
            Dim BPreserveSign As Boolean = True
            Dim bReYIELDonly As Boolean = False
            Calculate_Seismic_Pres(MyN, BALANCED_DRIVING_SIDE, MyW, MyST, MyGWTY, DS.MyInfo, MyB, tempUserCode, bApplyAmp, EchoString, BPreserveSign, bReYIELDonly, DS, Windex, UseCustomLineMode, MySoils, DispString & Chr(9))

            ' EchoString is cleared before the call, filled by the callee, written to the scratch
            ' log and cleared again. Most calls below use the same buffer cycle.
            MyScratch.WriteMSG(EchoString)
            EchoString = ""

        End If

        ' SingleStageSurfaceAlpha sets ALPHA_DR_PHI and returns whether the wall moves. Its flag
        ' is True when the left side drives (any value of zero or less) and False when the right
        ' side drives. The resisting check further down passes the opposite flag for the same side
        ' value.
        If (BALANCED_DRIVING_SIDE > 0) Then
            WallMoves = SingleStageSurfaceAlpha(ALPHA_DR_PHI, MyST, False)
        Else
            WallMoves = SingleStageSurfaceAlpha(ALPHA_DR_PHI, MyST, True)
        End If

        ' Three paths follow. A moving wall with a nonzero angle uses the Ka equation with the
        ' single surface angle, unless a wedge is forced. A moving wall with a zero angle does
        ' nothing here and leaves the method switch below to set pressures. A wall that does not
        ' move goes to the wedge solution. The middle test is reached only when the angle is
        ' exactly zero, because any nonzero value took the first branch.
        If WallMoves And (ALPHA_DR_PHI <> 0.0#) Then
            ' A forced wedge applies only when a right wall exists, and only to the wall whose
            ' driving side is the center region. That is the right side driving on the left wall,
            ' or the left side driving on the right wall. Every other combination falls through to
            ' the Ka equation.
            If MyST.Wedge_ForceACT = True And DS.UseRightWall = True Then
                If BALANCED_DRIVING_SIDE = 1 And Windex = 0 Then
                    Calc_Message = "Wall: User forces driving wedge analysis on left wall (center region) stage" & CStr(MyN) & ControlChars.NewLine
                    Try

                        TXT_Up.Text = Calc_Message & TXT_Up.Text & ControlChars.NewLine
                        TXT_Up.Refresh()
                        MyScratch.WriteMSG(DispString & Calc_Message)
                    Catch ex As Exception

                    End Try
                    ' Jumps into the Else block below and skips setting DrvPresAreCalculated. The
                    ' method switch after the wedge therefore still runs, including Drive_Ka when
                    ' that flag is set.
                    GoTo CalcWedgeSolution
                ElseIf BALANCED_DRIVING_SIDE = -1 And Windex = 1 Then
                    Calc_Message = "Wall: User forces driving wedge analysis on right wall (center region) stage" & CStr(MyN) & ControlChars.NewLine
                    Try

                        TXT_Up.Text = Calc_Message & TXT_Up.Text & ControlChars.NewLine
                        TXT_Up.Refresh()
                        MyScratch.WriteMSG(DispString & Calc_Message)
                    Catch ex As Exception

                    End Try
                    GoTo CalcWedgeSolution
                End If
            End If

            Calc_Message = "Wall: Driving pressures with single surface angle and Ka equation stage" & CStr(MyN) & ControlChars.NewLine
            Try

                TXT_Up.Text = Calc_Message & TXT_Up.Text & ControlChars.NewLine
                TXT_Up.Refresh()
                MyScratch.WriteMSG(DispString & Calc_Message)
            Catch ex As Exception

            End Try
            ' Marks driving pressures as done so the Drive_Ka branch below is skipped. The later
            ' ElseIf options in that switch are still tested in order.
            DrvPresAreCalculated = True
            '************************************************************************
            If MyW.WallType = 7 And ImpactFromWallIndex < 0 Then
                Set_RT_Wall_Angles(DS.RT_Wal(Windex), MyW)
            End If

            ' Determine wall friction:
            EchoString = ""
            Drive_Ka_Alpha_DFR(MyN, MyW, MyST, BALANCED_DRIVING_SIDE, ALPHA_DR_PHI, 0, False, True, EchoString, DispString & Chr(9))
            MyScratch.WriteMSG(EchoString)
            EchoString = ""


            ' Examine if minimum pressures must be applied for clays on the driving side.
            EchoString = ""
            ' This path and the Drive_Ka branch pass True to the clay minimum check. The two-step
            ' and below-subgrade options pass False.
            Drive_ShMIN_Clays(MyN, MyW, BALANCED_DRIVING_SIDE, MyST, MyB, True, MySoils, tempUserCode, EchoString, DispString)
            MyScratch.WriteMSG(EchoString)
            EchoString = ""
        ElseIf WallMoves And (Round(ALPHA_DR_PHI, 3) = 0.0#) Then
        Else
' Reached when the wall does not move, or by a forced-wedge jump. The right wall again uses
' DS.Stages(MyN) as the second stage, and the boolean result is kept in DrvWedgeIsCalculated.
CalcWedgeSolution:
            If Windex = 0 Then
                Calc_Message = "Left wall: Driving pressures wedge solution under progress for stage " & CStr(MyN) & ControlChars.NewLine
                Try

                    TXT_Up.Text = Calc_Message & TXT_Up.Text & ControlChars.NewLine
                    TXT_Up.Refresh()
                    MyScratch.WriteMSG(DispString & Calc_Message)
                Catch ex As Exception

                End Try
                DrvWedgeIsCalculated = Check_Slope_Active_Solution(MyN, MyW, MyGWTY, 1.0#, MyST, MyST, BALANCED_DRIVING_SIDE, MyW.iExc(MyN), MyI.UnitSystem, MySoils, tempUserCode, DS, TXT_Up, UseCustomLineMode)
            ElseIf Windex = 1 And DS.UseRightWall Then
                Calc_Message = "Right wall: Driving pressures wedge solution under progress for stage " & CStr(MyN) & ControlChars.NewLine
                Try

                    TXT_Up.Text = Calc_Message & TXT_Up.Text & ControlChars.NewLine
                    TXT_Up.Refresh()
                    MyScratch.WriteMSG(DispString & Calc_Message)
                Catch ex As Exception

                End Try
                DrvWedgeIsCalculated = Check_Slope_Active_Solution(MyN, MyW, MyGWTY, 1.0#, MyST, DS.Stages(MyN), BALANCED_DRIVING_SIDE, MyW.iExc(MyN), MyI.UnitSystem, MySoils, tempUserCode, DS, TXT_Up, UseCustomLineMode)
            End If
        End If ' wall moves
        ' In this method switch, the first stage flag that holds, tested in this order, decides
        ' the driving pressures. Drive_Ka is skipped when the single-angle branch already produced
        ' pressures; in that case a later flag that is also True still runs.
        If MyST.Drive_Ka = True And DrvPresAreCalculated = False Then

            Calc_Message = "Stage " & CStr(MyN) & " Calculations " & ControlChars.NewLine
            Calc_Message += "Conventional: Active Driving Pressure Calculations" & ControlChars.NewLine
            Try

                TXT_Up.Text = Calc_Message & TXT_Up.Text & ControlChars.NewLine
                TXT_Up.Refresh()
                MyScratch.WriteMSG(DispString & "Conventional: Active Driving Pressure Calculations")
            Catch ex As Exception

            End Try
            Drive_Ka(MyN, MyW, BALANCED_DRIVING_SIDE)
            ' Non-RT walls recompute wall friction only when UseWallFRA is set. Type 7 walls
            ' always go through the _With_Bwall friction routine, after their RT angles are
            ' assigned.
            If MyW.WallType <> 7 Then   'MyW.WallType = 7 RT wall
                If MyST.UseWallFRA = True Then
                    EchoString = ""
                    Drive_ReCALC_WallFriction(MyN, BALANCED_DRIVING_SIDE, MyW, MyST, EchoString, DispString & Chr(9))
                    MyScratch.WriteMSG(EchoString)
                End If


            ElseIf MyW.WallType = 7 Then    ' Driving side for RT walls, these cases wall friction applied
                EchoString = ""
                ' Must first assign all wall friction force to the RT wall
                Set_RT_Wall_Angles(DS.RT_Wal(Windex), MyW)
                '-------------------------------------------
                Drive_ReCALC_WallFriction_With_Bwall(MyN, BALANCED_DRIVING_SIDE, MyW, MyST, False, True, EchoString, DispString & Chr(9))
                MyScratch.WriteMSG(EchoString)
                EchoString = ""
            End If

            ' Examine if minimum pressures must be applied for clays on the driving side.
            EchoString = ""
            Drive_ShMIN_Clays(MyN, MyW, BALANCED_DRIVING_SIDE, MyST, MyB, True, MySoils, tempUserCode, EchoString, DispString)

            MyScratch.WriteMSG(EchoString)
            EchoString = ""


        ElseIf MyST.Drive_Ko = True Then
' Reached from the Drive_Ko test, or by the jump from the trapezoid option when the trapezoid
' cannot apply.
CalcKo:
            MyScratch.WriteMSG(DispString & "* Driving earth pressures are set to at-rest (ko) for stage " & CStr(MyN))
            Drive_Ko(MyN, MyW, BALANCED_DRIVING_SIDE)

            EchoString = ""
            ' After at-rest pressures are set, RecheckSKo_ForWedgeSolution runs with the driving
            ' index. The resisting Ko options below make the same call with the resisting index.
            RecheckSKo_ForWedgeSolution(MyN, BALANCED_DRIVING_SIDE, MyW, MyST, EchoString, DispString)

            MyScratch.WriteMSG(EchoString)
            EchoString = ""

        ElseIf MyST.Drive_KaTrapezoid = True Then
            ' Drive Ka Trapezoid
            If MyST.SurfaceL(MyST.SurfaceL.GetUpperBound(0)).Y = MyST.SurfaceR(0).Y Then
                EchoString = ""
                MyScratch.WriteMSG(DispString & "* In this stage there is no excavation, Ka-Trapezoid method cannot be applied, solution automatically reverted to at-rest for stage " & CStr(MyN))
                GoTo CalcKo
            End If

            EchoString = ""
            Drive_Ka_Trap(MyN, MyW, BALANCED_DRIVING_SIDE, MyST.Drive_Ka_Mult, MyST.Drive_Ka_Htri, MyST.Drive_Ka_HtriBot, MyST.UseWallFRA, MyST, MyB, MySoils, tempUserCode, DrvPresAreCalculated, EchoString, DispString)
            MyScratch.WriteMSG(EchoString)
            EchoString = ""
        ElseIf MyST.Drive_Peck = True Then
            ' Use the Peck earth pressures on the driving side.
            EchoString = ""

            ' Peck pressures use the stage's mClay value and its Use50PerCentLimitStiffProfiles
            ' flag. No clay minimum check follows this option.
            Drive_Peck(MyN, MyW, BALANCED_DRIVING_SIDE, MyST.mClay, MyST.Use50PerCentLimitStiffProfiles, EchoString, DispString & Chr(9))
            MyScratch.WriteMSG(EchoString)
        ElseIf MyST.Drive_TwoStep_Rect = True Then
            ' Use Two step rectangular earth pressures on the driving side.
            WS_X1 = MyW.EL(MyW.iSur(MyN)) - MyW.EL(MyW.iExc(MyN))
            EchoString = ""

            Drive_TwoStep(MyN, BALANCED_DRIVING_SIDE, MyW, MyST, MyGWTY, WS_X1, EchoString, DispString)
            MyScratch.WriteMSG(EchoString)
            EchoString = ""


            ' Examine if minimum pressures must be applied for clays on the driving side.
            Drive_ShMIN_Clays(MyN, MyW, BALANCED_DRIVING_SIDE, MyST, MyB, False, MySoils, tempUserCode, EchoString, DispString)
            MyScratch.WriteMSG(EchoString)
            EchoString = ""
        ElseIf MyST.Drive_FHWA = True Then
            ' Search formula MYST.U_LAT
            Try
                ' FHWA pressures read the support list, project data and section data. Any
                ' exception is swallowed and the stage continues.
                FHWA_PRESSURES(MyN, DS, MyI, MyW, MyST, MyGWTY, MySP, MyB, MySoils, tempUserCode, Windex, DrvPresAreCalculated, UseCustomLineMode)
            Catch ex As Exception

            End Try
        End If

        If DS.UseRightWall = True Then
            ' Impact from the neighbouring wall applies only in two-wall sections, and only when
            ' ImpactFromWallIndex names the other wall. A negative index means no impact step.
            If ImpactFromWallIndex >= 0 And ImpactFromWallIndex <> Windex Then

                Calc_Message = "Stage " & CStr(MyN) & " Calculations " & "************" & ControlChars.NewLine
                Calc_Message = Calc_Message & "Calculating Impact from wall:" & CStr(ImpactFromWallIndex) & ": " & DS.MyWall(ImpactFromWallIndex).Name
                Calc_Message = Calc_Message & " on wall: " & CStr(Windex) & ": " & DS.MyWall(Windex).Name & ControlChars.NewLine
                Try
                    TXT_Up.Text = Calc_Message & TXT_Up.Text & ControlChars.NewLine
                    TXT_Up.Refresh()
                    MyScratch.WriteMSG(DispString & Calc_Message)
                Catch ex As Exception

                End Try


                EchoString = ""
                ' The impact factor always receives wall 0 with DS.Stages(MyN) and wall 1 with
                ' DS.StagesR(MyN), whichever wall is the source. b_is_zero starts False for each
                ' call of this routine.
                Impact_F = SteppedWalls_ImpactFactor(MyN, DS.MyWall(0), DS.MyWall(1), DS.Stages(MyN), DS.StagesR(MyN), b_is_zero, EchoString, DispString)

                If EchoString <> "" Then MyScratch.WriteMSG(EchoString)
                EchoString = ""


                ' The source wall's stage set follows its index: wall 0 uses DS.Stages(MyN) and
                ' wall 1 uses DS.StagesR(MyN). The receiving stage is always MyST.
                If ImpactFromWallIndex = 0 Then
                    SetImpactStresses_MyWToW2(MyN, DS.MyWall(ImpactFromWallIndex), DS.MyWall(Windex), DS.Stages(MyN), MyST, BALANCED_DRIVING_SIDE, Impact_F, EchoString, DispString)

                ElseIf ImpactFromWallIndex = 1 Then
                    SetImpactStresses_MyWToW2(MyN, DS.MyWall(ImpactFromWallIndex), DS.MyWall(Windex), DS.StagesR(MyN), MyST, BALANCED_DRIVING_SIDE, Impact_F, EchoString, DispString)
                End If
                If EchoString <> "" Then MyScratch.WriteMSG(EchoString)
                EchoString = ""
                ' A type 7 source wall also goes through CALC_RT_Wall_ImpactSurchargeBearing
                ' against this wall.
                If DS.MyWall(ImpactFromWallIndex).WallType = 7 Then
                    CALC_RT_Wall_ImpactSurchargeBearing(MyN, DS.RT_Wal(ImpactFromWallIndex), DS.MyWall(Windex), MyST, Windex, DS)
                End If


            End If
        End If

        ' UDL model
        If MyST.Drive_Custom = True Then Drive_Custom(MyN, BALANCED_DRIVING_SIDE, MyW, MyST)


        ' The custom model has just run, after the method and impact steps. Forcing Ka below
        ' subgrade is followed by the clay minimum check. If Drive_Zero_BelowSubgrade is also set,
        ' it runs afterwards, so the zero option is applied last.
        If MyST.Drive_ForceKaBelowSubgrade = True Then
            Drive_Ka_BelowSubgrade(MyN, BALANCED_DRIVING_SIDE, MyW)
            EchoString = ""

            Drive_ShMIN_Clays(MyN, MyW, BALANCED_DRIVING_SIDE, MyST, MyB, False, MySoils, tempUserCode, EchoString, DispString)
            MyScratch.WriteMSG(EchoString)
            EchoString = ""
        End If

        If MyST.Drive_Zero_BelowSubgrade = True Then
            Drive_Zero_BelowSubgrade(MyN, BALANCED_DRIVING_SIDE, MyW)
        End If

        ' **********************************************************************
        ' Begin with the Resisting side of the wall following the same flow
        ' chart that was used for the driving side.
        ' **********************************************************************
        ' Resisting forces (driving and resisting forces are taken into account in
        ' this iteration.
        ' Check to see if the wall will move based upon the wall friction angle and the soil
        ' properties.
        If BALANCED_DRIVING_SIDE > 0 Then
            ' On the resisting side, the surface-angle flag is the opposite of the driving call
            ' for the same side value, so the other side's surface is examined.
            WallMoves = SingleStageSurfaceAlpha(RESIST_ALPHA_PHI, MyST, True)
        Else
            WallMoves = SingleStageSurfaceAlpha(RESIST_ALPHA_PHI, MyST, False)
        End If

        ' Unlike the driving side, the single-angle Kp branch is also taken when MyST.EQ_Use is
        ' set, even with a zero angle. A moving wall with neither condition leaves the resisting
        ' switch below to set pressures. A wall that does not move goes to the passive wedge.
        If WallMoves = True Then
            If MyST.EQ_Use = True Or RESIST_ALPHA_PHI <> 0.0# Then
                If MyST.Wedge_ForcePAS = True And DS.UseRightWall = True Then
                    ' The forced passive wedge mirrors the active one: resisting index 1 on the
                    ' left wall, -1 on the right wall, and only when a right wall exists.
                    If RES_Index_Conventional = 1 And Windex = 0 Then
                        Calc_Message = "Wall: User forces passive wedge analysis on left wall (center region)" & CStr(MyN) & ControlChars.NewLine
                        Try

                            TXT_Up.Text = Calc_Message & TXT_Up.Text & ControlChars.NewLine
                            TXT_Up.Refresh()
                            MyScratch.WriteMSG(DispString & Calc_Message)
                        Catch ex As Exception

                        End Try
                        GoTo CalcResistingWedgeSolution
                    ElseIf RES_Index_Conventional = -1 And Windex = 1 Then
                        Calc_Message = "Wall: User forces passive wedge analysis on right wall (center region)" & CStr(MyN) & ControlChars.NewLine
                        Try

                            TXT_Up.Text = Calc_Message & TXT_Up.Text & ControlChars.NewLine
                            TXT_Up.Refresh()
                            MyScratch.WriteMSG(DispString & Calc_Message)
                        Catch ex As Exception

                        End Try
                        GoTo CalcResistingWedgeSolution
                    End If
                End If
                Calc_Message = "Wall: Resisting pressures with single surface angle and Kp equation." & CStr(MyN) & ControlChars.NewLine
                Try

                    TXT_Up.Text = Calc_Message & TXT_Up.Text & ControlChars.NewLine
                    TXT_Up.Refresh()
                    MyScratch.WriteMSG(DispString & Calc_Message)
                Catch ex As Exception

                End Try
                ResPresAreCalculated = True

                ' Hcase is 0 by default, 1 when Resist_UseCaquot is set and 2 when
                ' Resist_UseLancellotta is set. With both flags set it ends at 2, because that
                ' test runs last.
                Dim Hcase As Integer = 0
                If MyST.Resist_UseCaquot = True Then Hcase = 1
                If MyST.Resist_UseLancellotta = True Then Hcase = 2
                ' Here EchoString is seeded with a header before the call instead of being
                ' cleared.
                EchoString = vbNewLine & DispString & Chr(9) & "* Wall: Resisting pressures with single surface angle and Kp equation stage " & CStr(MyN) & ControlChars.NewLine
                Resist_Kp_Alpha_DFR(MyN, MyW, MyST, BALANCED_DRIVING_SIDE, RESIST_ALPHA_PHI, Hcase, False, True, EchoString, DispString & Chr(9), tempUserCode)
                MyScratch.WriteMSG(EchoString)
                EchoString = ""

            End If
        Else
            Calc_Message = "Stage " & CStr(MyN) & " Calculations " & "************" & ControlChars.NewLine
            Calc_Message += "Conventional: Resisting Pressure Calculations Check if Wedge Solution must be used" & ControlChars.NewLine
            Try

                TXT_Up.Text = Calc_Message & TXT_Up.Text & ControlChars.NewLine
                TXT_Up.Refresh()
            Catch ex As Exception

            End Try
            Calc_Message = "Conventional: Resisting Pressure Calculations Check if Wedge Solution must be used"
            MyScratch.WriteMSG(ControlChars.NewLine & Chr(9) & Calc_Message)
' Reached when the wall does not move, or by a forced-passive jump. The passive wedge calls
' receive RES_Index_Conventional, and the right wall again uses DS.Stages(MyN) as its second
' stage. Their results are not kept here.
CalcResistingWedgeSolution:
            If Windex = 0 Then
                Calc_Message = "Left wall: Resisting pressures wedge solution under progress for stage " & CStr(MyN) & ControlChars.NewLine
                Try
                    TXT_Up.Text = Calc_Message & TXT_Up.Text & ControlChars.NewLine
                    TXT_Up.Refresh()
                Catch ex As Exception

                End Try
                Check_Slope_Passive_Solution(MyN, MyW, MyGWTY, 5.0#, MyST, MyST, RES_Index_Conventional, MyW.iExc(MyN), MyI.UnitSystem, MySoils, tempUserCode, DS, UseCustomLineMode)
            ElseIf Windex = 1 And DS.UseRightWall Then
                Calc_Message = "Right wall: Resisting pressures wedge solution under progress for stage " & CStr(MyN) & ControlChars.NewLine
                Try

                    TXT_Up.Text = Calc_Message & TXT_Up.Text & ControlChars.NewLine
                    TXT_Up.Refresh()
                    MyScratch.WriteMSG(DispString & Calc_Message)
                Catch ex As Exception

                End Try
                Check_Slope_Passive_Solution(MyN, MyW, MyGWTY, 5.0#, MyST, DS.Stages(MyN), RES_Index_Conventional, MyW.iExc(MyN), MyI.UnitSystem, MySoils, tempUserCode, DS, UseCustomLineMode)
            End If
        End If

        ' **********************************************************************
        ' Establish the resisting conditions which contribute to the
        ' resisting forces against the wall
        ' Options include:
        '           Kp Active Conditions
        '           ko At Rest Conditions
        '           kp Multiplied Conditions
        '           Cross Over Zero
        ' **********************************************************************
        MyScratch.WriteMSG(Chr(13) & Chr(10) & DispString & "Conventional: Resisting pressure calculations")

        ' The resisting options are separate Ifs, not an ElseIf chain, so several can run in
        ' sequence, each acting on what the earlier ones left. Kp runs only when the single-angle
        ' branch has not already set pressures.
        If MyST.Resist_Kp = True And ResPresAreCalculated = False Then

            Calc_Message = "Stage " & CStr(MyN) & " Calculations " & ControlChars.NewLine
            Calc_Message += "Conventional: Passive Resisting Pressure Calculations" & ControlChars.NewLine
            Try

                TXT_Up.Text = Calc_Message & TXT_Up.Text & ControlChars.NewLine
                TXT_Up.SelectionStart = TXT_Up.Text.Length - 1
                TXT_Up.Update()
                TXT_Up.Refresh()
                MyScratch.WriteMSG(Chr(13) & Chr(10) & DispString & "Calculate resisting pressures with passive earth pressure theory initial with no wall friction")
            Catch ex As Exception

            End Try
            ' Passive pressures start without wall friction. Non-RT walls add friction only when
            ' UseWallFRP is set, and type 7 walls always go through the _With_Bwall variant.
            Resist_Kp(MyN, MyW, RES_Index_Conventional)
            If MyW.WallType <> 7 Then
                If MyST.UseWallFRP = True Then
                    EchoString = ""
                    Resist_ReCALC_WallFriction(MyN, RES_Index_Conventional, MyW, MyST, DispString & Chr(9), EchoString, tempUserCode)
                    MyScratch.WriteMSG(DispString & Chr(9) & "Passive earth pressures include wall friction when applicable.")
                    MyScratch.WriteMSG(EchoString)
                End If
            ElseIf MyW.WallType = 7 Then
                Resist_ReCALC_WallFriction_With_Bwall(MyN, RES_Index_Conventional, MyW, MyST)
                MyScratch.WriteMSG(DispString & Chr(9) & "Passive earth pressuresinclude wall friction when applicable, but also include the wall inclination for gravity walls.")
            End If
        End If
        If MyST.Resist_Ko = True Then
            MyScratch.WriteMSG(DispString & "Resisting earth pressures are calculated with at-rest coefficients.")
            ' A multiplier of 1.0 gives plain at-rest pressures. The custom option below calls the
            ' same routine with Resist_Ko_M instead.
            Resist_Ko(MyN, MyW, 1.0#, RES_Index_Conventional)

            RecheckSKo_ForWedgeSolution(MyN, RES_Index_Conventional, MyW, MyST, EchoString, DispString)
        End If
        If MyST.Resist_Ko_Custom = True Then
            MyScratch.WriteMSG(DispString & "Resisting earth pressures are calculated with at-rest coefficients times a multiplier Ko_m= " & CStr(MyST.Resist_Ko_M))
            Resist_Ko(MyN, MyW, MyST.Resist_Ko_M, RES_Index_Conventional)
            RecheckSKo_ForWedgeSolution(MyN, RES_Index_Conventional, MyW, MyST, EchoString, DispString)

        End If
        ' Per its message, this option divides passive pressures by Resist_KpDIV, so 2.0 halves
        ' them. Wall friction is re-added only when the single-angle branch has not already set
        ' pressures.
        If MyST.Resist_KpMult = True Then
            MyScratch.WriteMSG(DispString & "Resisting earth pressures are calculated from passive divided by a safety factor FS= " & CStr(MyST.Resist_KpDIV))
            Resist_KpDIV(MyN, MyW, RES_Index_Conventional, MyST.Resist_KpDIV)
            If MyW.WallType <> 7 And ResPresAreCalculated = False Then
                If MyST.UseWallFRP = True Then
                    EchoString = ""
                    MyScratch.WriteMSG(DispString & Chr(9) & "The passive pressures also include wall friction when applicable.")
                    Resist_ReCALC_WallFriction(MyN, RES_Index_Conventional, MyW, MyST, DispString & Chr(9), EchoString, tempUserCode)
                    MyScratch.WriteMSG(EchoString)
                End If

            ElseIf MyW.WallType = 7 And ResPresAreCalculated = False Then
                MyScratch.WriteMSG(DispString & Chr(9) & "The passive pressures also include wall friction and wall inclination when applicable (gravity walls).")
                Resist_ReCALC_WallFriction_With_Bwall(MyN, RES_Index_Conventional, MyW, MyST)
            End If
        End If
        MyScratch.WriteMSG(Chr(13) & Chr(10) & DispString & "Examine if minimum pressures must be applied for clays on the driving side.")
        ' The clay minimum check on this side runs for every stage, whatever resisting option was
        ' used.
        Resist_ShMIN_Clays(MyN, MyW, BALANCED_DRIVING_SIDE, MyST, MyB, False, MySoils, tempUserCode, DS, UseCustomLineMode)
        ' Examine if a maximum limiting pressure is used for resisting pressures

        If MyST.UseMaxPassivePressure = True Then
            MyScratch.WriteMSG(Chr(13) & Chr(10) & DispString & "User is using an upper limit to resisting pressures Ppassive.max= " & CStr(Round(MyST.PassiveMaxPressure, 3)) & MyI.UnitS)
            Resist_LimitMaxPressure(MyN, MyW, RES_Index_Conventional, MyST.PassiveMaxPressure)
        End If

        ' *********************************************************************************************************
        ' * Adjust stresses for all soil cases
        ' * This is a very important location in the code where the resisting loads are being scaled up or down to be consistent
        '*  with the design approach specified.
        ' *  Note for ASD based approaches on the driving side one needs to use a reduction factor for transforming working loads
        ' *  into ULS conditions.  This is done by the earth loads are scaled by 1.8 to be in the same range as LRFD axial loads for example.
        ' * Note for ASD based approaches on the resisting side no sacling factor is required.
        ' *  All coefficients are consistently developed for a single load factor to be applied to earth pressures, thus
        '*  all combinations are based on Check related to the same load factor.
        '*  The program results will not include the full overturning factor of safety at the calling tab as this value is included on the
        '*  resisiting pressures listed in the sheets.  However, on the driving side, the load factor (and safety factor) is included
        ' *  in the Driving shear tab stresses (Vj).  The LRFD is taking into account (2.5 for example for ASD in the loading is a
        ' * scaling factor to do the back calculations)
        '*
        '   ********************************************************************************************************

        F_DriveEarth = tempUserCode.S(0).F_DriveEarth
        ' The factors come from entry 0 of tempUserCode.S, not from SoilCase1. The resisting
        ' factor is the reciprocal of F_RES, so F_RES = 1.5 gives 0.667. Both water factors stay
        ' 1.0; per the messages, water is factored later in the beam analysis.
        Fs_EarthRES = 1 / tempUserCode.S(0).F_RES
        Fs_Water_RES = 1.0#
        Fs_Water_DRV = 1.0#
        ' A custom driving factor replaces F_DriveEarth only for the Ka and Ko driving options.
        ' Each then jumps to ApplyLoads so that only its own message is written. With any other
        ' driving option, the plain F_DriveEarth stays.
        If tempUserCode.S(0).UseCustomFS_DriveActive = True Then
            If MyST.Drive_Ka Then
                F_DriveEarth = tempUserCode.S(0).FS_DriveActive
                MessageDis = vbNewLine & DispString & "Base actions for soil are now multiplied by appropriate factors (in this case Code uses ACTIVE factor"
                MessageDis = MessageDis & DispString & Chr(9) & "m drive.earth.Active = " & CStr(F_DriveEarth) & ControlChars.NewLine
                MessageDis = MessageDis & DispString & Chr(9) & "m_Resisting earth= 1/Design approach F_RES = 1/" & CStr(tempUserCode.S(0).F_RES) & " = " & CStr(Round(Fs_EarthRES, 3)) & ControlChars.NewLine
                MessageDis = MessageDis & DispString & Chr(9) & "Note: water pressures are multiplied on the net water load within the beam analysis"
                MyScratch.WriteMSG(MessageDis)
                GoTo ApplyLoads
            ElseIf MyST.Drive_Ko = True Then
                F_DriveEarth = tempUserCode.S(0).FS_DriveAtRest
                MessageDis = vbNewLine & DispString & "Base actions for soil are now multiplied by appropriate factors (in this case Code uses At-rest factor"
                MessageDis = MessageDis & DispString & Chr(9) & "m drive.earth.Atrest = " & CStr(F_DriveEarth) & ControlChars.NewLine
                MessageDis = MessageDis & DispString & Chr(9) & "m_Resisting earth= 1/Design approach F_RES = 1/" & CStr(tempUserCode.S(0).F_RES) & " = " & CStr(Round(Fs_EarthRES, 3)) & ControlChars.NewLine
                MessageDis = MessageDis & DispString & Chr(9) & "Note: water pressures are multiplied on the net water load within the beam analysis"
                MyScratch.WriteMSG(MessageDis)
                GoTo ApplyLoads
            End If
        End If
        ' The generic message is written only when a factor differs from 1. For example,
        ' F_DriveEarth = 1.0 with F_RES = 1.0 prints nothing.
        If F_DriveEarth <> 1.0# Or Fs_EarthRES <> 1 Then
            MessageDis = vbNewLine & DispString & "Base actions for soil are now multiplied by appropriate factors"
            MessageDis = MessageDis & DispString & Chr(9) & "m drive.earth = " & CStr(F_DriveEarth) & ControlChars.NewLine
            MessageDis = MessageDis & DispString & Chr(9) & "m_Resisting earth= 1/Design approach F_RES = 1/" & CStr(tempUserCode.S(0).F_RES) & " = " & CStr(Round(Fs_EarthRES, 3)) & ControlChars.NewLine
            MessageDis = MessageDis & DispString & Chr(9) & "Note: water pressures are multiplied on the net water load within the beam analysis"
            MyScratch.WriteMSG(MessageDis)
        End If
ApplyLoads:
        ' Applies the driving, resisting and both water factors once, after every pressure step
        ' and before the solution routines.
        Conventional_ApplyActionToEarthPressures(MyW, MyN, BALANCED_DRIVING_SIDE, F_DriveEarth, Fs_EarthRES, Fs_Water_RES, Fs_Water_DRV)

        ' For type 7 walls, S, Sact, Spass and Swater on MyW are set to 1.0 after factoring,
        ' whatever they held before.
        If MyW.WallType = 7 Then
            If MyW.S = 0 Then
                MyW.S = 1.0#
                MyW.Sact = 1.0#
                MyW.Spass = 1.0#
            End If
            MyW.S = 1.0#
            MyW.Sact = 1.0#
            MyW.Spass = 1.0#
            MyW.Swater = 1.0#
        End If

        ' The same reset is applied to every type 7 wall in DS.MyWall. The empty Catch, per its
        ' comment, covers single-wall sections.
        Try
            For i = 0 To DS.MyWall.GetUpperBound(0)
                If DS.MyWall(i).WallType = 7 Then
                    If DS.MyWall(i).S = 0 Then
                        DS.MyWall(i).S = 1.0#
                        DS.MyWall(i).Sact = 1.0#
                        DS.MyWall(i).Spass = 1.0#
                        DS.MyWall(i).Swater = 1.0#
                    End If
                    DS.MyWall(i).S = 1.0#
                    DS.MyWall(i).Sact = 1.0#
                    DS.MyWall(i).Spass = 1.0#
                    DS.MyWall(i).Swater = 1.0#
                End If
            Next
        Catch     ' Single walls
        End Try
        ' Cantilever solution and line load to determine size of pile


        Try
            ' iSupCount ends as the number of supports minus one, so -1 means none. A single-wall
            ' section uses the array's upper bound. A two-wall section counts supports whose start
            ' or end wall index is Windex; three supports with two on this wall give 1. Stage
            ' activity is not checked here, and any exception also gives -1.
            If DS.UseRightWall = False Then
                iSupCount = MySP.GetUpperBound(0)
            Else
                iSupCount = -1
                For i = 0 To MySP.GetUpperBound(0)
                    If (MySP(i).WallIndex = Windex) Or (MySP(i).WallIndexEnd = Windex) Then iSupCount = iSupCount + 1
                Next
            End If
        Catch
            iSupCount = -1
        End Try
        '********************************************************
        Dim IS_PILE As Boolean = False
        Dim IS_TIEDOWN As Boolean = False
        ' With no supports at all, the stage is solved as a cantilever, with the right wall again
        ' passing DS.Stages(MyN).
        If iSupCount = -1 Then
            If Windex = 0 Then
                Cantilever_Conventional(MyN, MyW, MyST, MyST, MyGWTY, MyB, BALANCED_DRIVING_SIDE, RES_Index_Conventional, MyI.UnitSystem, Windex, MySoils, tempUserCode, DS, False, 1.0#, EchoString, TXT_Up, UseCustomLineMode, DispString)
            ElseIf Windex = 1 And DS.UseRightWall Then
                Cantilever_Conventional(MyN, MyW, MyST, DS.Stages(MyN), MyGWTY, MyB, BALANCED_DRIVING_SIDE, RES_Index_Conventional, MyI.UnitSystem, Windex, MySoils, tempUserCode, DS, False, 1.0#, EchoString, TXT_Up, UseCustomLineMode, DispString)
            End If


            ' For type 7 walls, nodes after RT_Istem up to Nd copy M and VI from node RT_Istem,
            ' and VJ also takes that VI value. Min keeps the start at or below Nd, and Max keeps
            ' the source index from going negative.
            If MyW.WallType = 7 Then
                For i = Min(MyW.RT_Istem + 1, MyW.Nd) To MyW.Nd
                    MyW.M(i, MyN) = MyW.M(Max(MyW.RT_Istem, 0), MyN)
                    MyW.VI(i, MyN) = MyW.VI(Max(MyW.RT_Istem, 0), MyN)
                    MyW.VJ(i, MyN) = MyW.VI(Max(MyW.RT_Istem, 0), MyN)
                Next i
            End If
        Else

            ' ********************************************************************************
            For i = 0 To MySP.GetUpperBound(0)
                If MySP(i).IsActive(MyN) = True Then
                    If (MySP(i).WallIndex = Windex) Or (MySP(i).WallIndexEnd = Windex) Then
                        If MyW.WallType = 7 Then
                            IS_PILE = SupportIsPile(MyN, DS.RT_Wal(Windex), Windex, MySP(i), False)
                            If IS_PILE = True Then
                                MySP(i).IsPile = True
                                Continue For
                            Else
                                MySP(i).IsPile = False
                            End If
                            IS_TIEDOWN = SupportIsTiedown(MyN, DS.RT_Wal(Windex), Windex, MySP(i), False)
                            If IS_TIEDOWN = True Then Continue For
                        End If
                        GoTo SKIP_CANTI
                    End If
                End If
            Next i

            ' No support acts on this wall in this stage
            MyW.VI(0, MyN) = 0.0#
            ' No qualifying support was found, so VI at node 0 is zeroed and the stage is solved
            ' as a cantilever.
            If Windex = 0 Then
                Cantilever_Conventional(MyN, MyW, MyST, MyST, MyGWTY, MyB, BALANCED_DRIVING_SIDE, RES_Index_Conventional, MyI.UnitSystem, Windex, MySoils, tempUserCode, DS, False, 1.0#, EchoString, TXT_Up, UseCustomLineMode, DispString)
            ElseIf Windex = 1 And DS.UseRightWall Then
                Cantilever_Conventional(MyN, MyW, MyST, DS.Stages(MyN), MyGWTY, MyB, BALANCED_DRIVING_SIDE, RES_Index_Conventional, MyI.UnitSystem, Windex, MySoils, tempUserCode, DS, False, 1.0#, EchoString, TXT_Up, UseCustomLineMode, DispString)
            End If

            ' ******************************************************************

            ' ******************************************************************
            If MyW.WallType = 7 Then
                ' Same stem copy as above, but without the Max guard, so RT_Istem is used directly
                ' as the source index.
                For i = Min(MyW.RT_Istem + 1, MyW.Nd) To MyW.Nd
                    MyW.M(i, MyN) = MyW.M(MyW.RT_Istem, MyN)
                    MyW.VI(i, MyN) = MyW.VI(MyW.RT_Istem, MyN)
                    MyW.VJ(i, MyN) = MyW.VI(MyW.RT_Istem, MyN)
                Next
            End If
            ' Jumps past the supported solutions to the post-processing.
            GoTo DIS_LINELOAD_MOMENTS


SKIP_CANTI:
            ' Counts supports with the same tests used by the search above, so at least one is
            ' counted whenever this label is reached.
            iSupCountW = 0 ' Water
            For i = 0 To MySP.GetUpperBound(0)
                If MySP(i).IsActive(MyN) = True Then
                    If (MySP(i).WallIndex = Windex) Or (MySP(i).WallIndexEnd = Windex) Then
                        If MyW.WallType = 7 Then
                            IS_PILE = SupportIsPile(MyN, DS.RT_Wal(Windex), Windex, MySP(i), False)
                            If IS_PILE = True Then Continue For
                            IS_TIEDOWN = SupportIsTiedown(MyN, DS.RT_Wal(Windex), Windex, MySP(i), False)
                            If IS_TIEDOWN = True Then Continue For
                        End If
                        iSupCountW = iSupCountW + 1
                    End If
                End If
            Next i

            ' With one support, non-RT walls use the first active support attached to this wall,
            ' at index iBeam. Type 7 walls go to the RT beam solution, which receives the whole
            ' support list and RT_Istem.
            If iSupCountW = 1 Then
                If MyW.WallType <> 7 Then
                    For i = 0 To MySP.GetUpperBound(0)
                        If MySP(i).IsActive(MyN) = True Then
                            If (MySP(i).WallIndex = Windex) Or (MySP(i).WallIndexEnd = Windex) Then
                                iBeam = i
                                Exit For
                            End If
                        End If
                    Next i
                    ' Single support present
                    Anch_Conventional(MyN, MyW, MySP(iBeam), MyST, MyGWTY, MyB, BALANCED_DRIVING_SIDE, RES_Index_Conventional, MyI.UnitSystem, Windex, DS, tempUserCode, 0, False, 1.0#, EchoString, DispString)
                ElseIf MyW.WallType = 7 Then      'RT wall type (Dipol beam solution)
                    FEM_Solution_Fixed_RT_wall(MyN, MyW, MyST, MySP, MyGWTY, MyB, BALANCED_DRIVING_SIDE, RES_Index_Conventional, MyW.RT_Istem, MyI.UnitSystem, Windex, DS, tempUserCode, 0, False, 1.0#, EchoString, DispString)
                End If
            End If
            ' With several supports, wall types below 7 are solved only when Multi_Fixed is set:
            ' by beam analysis, or by the simple-span version when UseSimpleSpanMoments is set.
            ' Type 7 uses the RT solution, and types above 7 match neither branch.
            If iSupCountW > 1 Then
                If MyW.WallType < 7 Then ' wall type < 7
                    If MyST.Multi_Fixed = True Then
                        EchoString = ""
                        If MyST.UseSimpleSpanMoments = False Then
                            MessageDis = vbNewLine & DispString & " Wall with multiple supports in stage " & CStr(MyN) & " analyzed with beam analysis"
                            FEM_Solution_Fixed(MyN, MyW, MyST, MySP, MyGWTY, MyB, BALANCED_DRIVING_SIDE, RES_Index_Conventional, MyI.UnitSystem, Windex, DS, tempUserCode, 0, False, 1.0#, EchoString, DispString)
                            ' Multi_DistributeF runs only after the full beam analysis, never
                            ' after the simple-span one, and its exceptions are swallowed.
                            If MyST.Multi_DistributeF = True Then
                                Try
                                    EchoString = ""
                                    Multi_DistributeF(MyN, MyST, MySP, MyW, MyGWTY, BALANCED_DRIVING_SIDE, DS.LineLoads, Windex, DS, MyB, tempUserCode, 0, False, 1.0#, EchoString, DispString)
                                    MyScratch.WriteMSG(EchoString)
                                Catch ex As Exception

                                End Try
                            End If

                        Else
                            MessageDis = vbNewLine & DispString & " Wall with multiple supports in stage " & CStr(MyN) & " analyzed with simple span beam analysis (very approximate method)"
                            FEM_Solution_Fixed_SimpleSpan(MyN, MyW, MyST, MySP, MyGWTY, MyB, BALANCED_DRIVING_SIDE, RES_Index_Conventional, MyI.UnitSystem, Windex, DS, tempUserCode, 0, False, 1.0#, EchoString, DispString)
                        End If
                        ' MessageDis holds the line set by whichever branch ran, and it is written
                        ' before the solver's echo.
                        MyScratch.WriteMSG(MessageDis)
                        MyScratch.WriteMSG(EchoString)
                        EchoString = ""
                    End If
                ElseIf MyW.WallType = 7 Then   'RT wall type (model as beam on elastic foundation)
                    FEM_Solution_Fixed_RT_wall(MyN, MyW, MyST, MySP, MyGWTY, MyB, BALANCED_DRIVING_SIDE, RES_Index_Conventional, MyW.RT_Istem, MyI.UnitSystem, Windex, DS, tempUserCode, 0, False, 1.0#, EchoString, DispString)
                End If ' end RT wall
            End If 'multiple fixed supports

            ' ******************************************************************

            ' *********************************************************************
        End If ' element 0 = -1 or complex wall case
DIS_LINELOAD_MOMENTS:
        '*************************************************************
        ' The Embedment Factor of Safety
        ' *************************************************************
        If MyW.WallType <> 7 Then
            ' The embedment check applies to non-RT walls only. When ToeFS is at least 1 and
            ' ReqToe is positive, ToeFSembed is MyW.EL at the iExc index minus WallBottomActive,
            ' divided by ReqToe, and ToeFS becomes the smaller of the two. Example: 90.0 - 78.0 =
            ' 12.0, and 12.0 / 10.0 = 1.2, so a ToeFS of 1.5 becomes 1.2. The ReqToe test keeps
            ' the division from running with zero. Otherwise ToeFSembed copies ToeFS.
            If MyST.Use_FS_Embed Then     ' Only valid for pile example
                If MyST.ToeFS >= 1 AndAlso MyST.ReqToe > 0 Then
                    ' Calculate the length on the passive side of the wall

                    Try
                        Dim LengthPassSide As Double = (MyW.EL(MyW.iExc(MyN)) - MyST.WallBottomActive)
                        MyST.ToeFSembed = LengthPassSide / MyST.ReqToe
                        MyST.ToeFS = Math.Min(MyST.ToeFSembed, MyST.ToeFS)
                    Catch ex As Exception

                    End Try
                Else
                    MyST.ToeFSembed = MyST.ToeFS
                End If
            End If
        End If


        ' *************************************************************
        If MyW.EL(0) > MyST.WallTopActive Then
            For i = 0 To MyW.Nd
                If MyW.EL(i) > MyST.WallTopActive Then
                    MyW.dx(i, MyN) = 0.0#
                End If
                If MyW.EL(i) <= MyST.WallTopActive Then Exit For
            Next
        End If

        ' *********************************************************************
        ' END INSERT FOR STAGE SOLUTION ***************************************
        ' *********************************************************************

        ' IMPORT OPTION TO ACCUMULATE WALL MOVEMENTs

        If MyN > 0 And MyST.Mutli_PreviousDx = True Then
            For i = 0 To MyW.Nd
                MyW.dx(i, MyN) = MyW.dx(i, MyN) + MyW.dx(i, MyN - 1)
            Next
        End If

        ' *********************************************************************
        ' axial forces from supports
        ReDim SaveAxialLoads(MyW.Nd)
        ' SaveAxialLoads holds one entry per node, 0 to Nd. Support axial loads overwrite MyW.P
        ' for this stage, then vertical surcharges and line loads run, each in its own Try so one
        ' failure does not stop the others. Those two calls receive nWINDEX rather than the Windex
        ' parameter. Without UseWallAxial, P is zeroed at every node.
        If MyST.UseWallAxial = True Then
            Try

                Calc_AxialWallLoadSupports(MyN, MyW, SaveAxialLoads, MySP, Windex)
                For i = 0 To MyW.Nd

                    MyW.P(i, MyN) = SaveAxialLoads(i)
                Next i
            Catch ex As Exception

            End Try

            '***************************************************************
            ' Axial forces from multi supports
            ' Axial forces from vertical loading on the wall
            Try

                PAXIAL_VerticalSurcharge(DS.Surcharges, MyN, MyW, nWINDEX)
            Catch

            End Try

            Try

                PAXIAL_VerticalLineLoads(DS.LineLoads, MyW, nWINDEX, MyN)
            Catch
            End Try

        Else
            For i = 0 To MyW.Nd
                MyW.P(i, MyN) = 0.0#
            Next
        End If

        If DS.DoNotPerformStructuralDesign = True Then
        End If
        ' Support design runs for every stage, whatever DoNotPerformStructuralDesign holds. Its
        ' echo is written only when non-empty, and exceptions are swallowed.
        Try
            SupportDesignEcho = ""
            Update_SupportDesign(MyN, MySP, MyW, MyB, MyI.UnitSystem, MySoils, tempUserCode, DS, DS_Index, UseCustomLineMode, False, SupportDesignEcho, DispString)

            If SupportDesignEcho <> "" Then
                MyScratch.WriteMSG(" ")
                MyScratch.WriteMSG(SupportDesignEcho & ControlChars.NewLine)
                SupportDesignEcho = ""
            End If
        Catch ex As Exception

        End Try
        '*************************************************************
        ' Core wall structural design
        '*************************************************************
        If MyW.WallType = 7 Then
            ' Type 7 walls get their stress calculation last, after support design, using the
            ' concrete code selected by DS.ConcCodeIndex.
            Calculate_RT_WallStress(DS.RT_Wal(Windex), MyW, MyN, MyST, BALANCED_DRIVING_SIDE, MyB, MyGWTY, MyI.UnitSystem, MySoils, DS, Windex, tempUserCode, SoilCase1, False, 1.0#, ConcreteCodes(DS.ConcCodeIndex), UseCustomLineMode, DS_Index)
        End If
    End Sub

End Module
