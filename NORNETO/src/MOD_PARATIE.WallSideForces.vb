' Estimates how far the resisting side of a wall is mobilized at one stage, and integrates soil,
' surcharge, water and EQ pressures and Sv values along the wall's nodes. FSpassive_Mobilized
' copies the wall and rebuilds the resisting-side pressures on the copy. It does this by a
' single-surface Kp route, a wedge check or conventional Kp with wall friction. It then compares
' the copy's force with the actual wall's force, both taken from SoilForceOnWallSide. The
' side-force functions share one pattern: bound a node range, optionally cut it at an elevation
' through Find_iAtEL, and add trapezoids of half the elevation drop times the sum of end values.
' MySide <= 0 selects the left side, and MyN selects the stage entry of every array, so those
' arrays must already hold values for that stage.
Option Strict Off
Option Explicit On

Imports System
Imports System.Math

Imports VB = Microsoft.VisualBasic

Partial Module MOD_PARATIE

    ''' <summary>
    ''' Returns the resisting-side force recomputed on a copy of the wall divided by the force on
    ''' MyWactual, rounded to three decimals. Both forces are handed back through FXavailable and
    ''' FXmobilized. It returns -1 when both are zero and 0 when only the recomputed force is zero.
    ''' Progress text is prepended to TXT_Up and trace text is appended to tempECHO. All spring and
    ''' pressure setup is done on the copy MyW, and MyWactual is only read for its force.
    ''' </summary>
    Function FSpassive_Mobilized(ByRef MyN As Integer, ByRef ST As Stage, _
                                 ByRef MyWactual As Wall, ByRef Windex As Integer, _
                                 ByRef MyI As ProjectInformation, ByRef DS As DesignSection, _
                                 ByRef MyGWTY As GroundWater, ByRef MySoils() As Soil, _
                                 ByRef MyB As Boring, ByRef tempUserCode As General_SoilCode, _
                                 ByRef TXT_Up As Object, ByRef FXavailable As Double, _
                                 ByRef FXmobilized As Double, ByRef UseCustomLineMode As Boolean, _
                                 ByRef MySpaceS As String, ByRef tempECHO As String) As Double

        Dim I As Integer
        Dim DV1 As Integer
        Dim MIn As Integer
        Dim iLastStage As Integer
        Dim DV2 As Double
        Dim MyW As Wall
        Dim MyGAMMAw As Double
        Dim DXoldUsed As Boolean
        Dim MyBENCH As Boolean
        Dim ShortCircuit_NOW As Boolean
        Dim MyAway As Boolean
        Dim tempDone As Boolean
        Dim MyMaximumPassiveLimit As Double
        Dim MyM As Double
        Dim MyStart As Double

        Dim MyFmobilized As Double
        Dim iStart As Integer
        Dim I11 As Boolean
        Dim I12 As Boolean
        Dim I13 As Boolean
        Dim I14 As Boolean
        Dim I15 As Boolean
        Dim I16 As Boolean
        Dim i17 As Integer
        Dim i18 As Boolean
        Dim i19 As Boolean
        Dim i20 As Boolean

        ' -1 is the default result and is also the result kept when both forces come out zero.
        FSpassive_Mobilized = -1
        iLastStage = DS.Stages.GetUpperBound(0)

        Try

            ' The copy keeps the recomputation away from MyWactual; if copying throws, the error
            ' is shown and work continues on whatever MyW holds.
            CopyWall(MyWactual, MyW, iLastStage, True, True, True, True, True, DS, False, 0, True, True, True, Windex, False)

        Catch ex As Exception
            MsgBox(ex.ToString())
        End Try

        ' Except for soldier-pile walls, BL and BR are resized to the bound of M, and nodes 0..Nd
        ' are set to Asin(1), which is pi/2 radians (90 degrees).
        If MyW.WallType <> WallTypeEnum.SolderPile Then
            ReDim MyW.BL(MyW.M.GetUpperBound(0))
            ReDim MyW.BR(MyW.M.GetUpperBound(0))

            For I = 0 To MyW.Nd
                MyW.BL(I) = Asin(1)
                MyW.BR(I) = Asin(1)
            Next I
        End If

        ' These four calls run in this order on the copy: activate springs, give them strengths
        ' for this one stage, then run SV_Springs and SetUp_SPRpressures on the prepared springs.
        Activate_Springs(MyN, MyW, ST, DS, Windex)

        SetUp_SoilSpringStrengthsOneStage(MyN, MyB, MyW, ST, MyGWTY, MySoils, tempUserCode, DS, Windex, UseCustomLineMode)

        SV_Springs(MyN, MyW)
        SetUp_SPRpressures(MyN, MyW, ST)

        DXoldUsed = False
        MyBENCH = False
        ShortCircuit_NOW = False

        ' iExc and iSur for this stage are stored on the copy before the wedge check reads
        ' MyW.iExc(MyN).
        MyW.iExc(MyN) = Find_iExc(MyW, ST)
        MyW.iSur(MyN) = Find_iSur(MyW, ST)
        ' The left wall (Windex 0) passes ST as both stage arguments, while the right wall passes
        ' DS.Stages(MyN) as the second. For Windex 1 without DS.UseRightWall, DrivingSide is not
        ' called and DV1 keeps its default 0.
        If Windex = 0 Then

            DV1 = DrivingSide(MyN, MyW, ST, _
                              ST, MyGWTY, MyB, _
                              MyI.UnitSystem, MySoils, tempUserCode, DS, Windex, UseCustomLineMode)

        ElseIf Windex = 1 And DS.UseRightWall = True Then

            DV1 = DrivingSide(MyN, MyW, ST, _
                              DS.Stages(MyN), MyGWTY, MyB, _
                              MyI.UnitSystem, MySoils, tempUserCode, DS, Windex, UseCustomLineMode)
        End If

        ' A zero DV1 becomes -1, and MIn takes the opposite sign, so the force is taken on the
        ' non-driving side. DV1 -1 gives MIn 1, which reads the right springs in
        ' SoilForceOnWallSide; DV1 1 gives MIn -1, which reads the left springs.
        If DV1 = 0 Then DV1 = -1
        If DV1 = -1 Then MIn = 1
        If DV1 = 1 Then MIn = -1

        ' SingleStageSurfaceAlpha gets True only for a positive DV1 and fills
        ' MyMaximumPassiveLimit. Its Boolean result chooses between the single-surface route and
        ' the wedge check.
        If DV1 <= 0 Then
            tempDone = SingleStageSurfaceAlpha(MyMaximumPassiveLimit, ST, False)
        Else
            tempDone = SingleStageSurfaceAlpha(MyMaximumPassiveLimit, ST, True)
        End If

        ' The single-surface Kp route runs only when the surface check succeeded and either the
        ' limit is nonzero or ST.EQ_Use is set. Otherwise ShortCircuit_NOW stays False and only
        ' the conventional route below runs, with no wedge check.
        If tempDone Then
            If MyMaximumPassiveLimit <> 0 Or ST.EQ_Use Then

                Calc_Message = "Wall: Resisting pressures with single surface angle and Kp equation." & _
                                CStr(MyN) & Chr(13) & Chr(10)

                ' TXT_Up is late-bound, so any UI failure is swallowed to keep the calculation
                ' going. New text is placed in front, so the latest message shows first.
                Try
                    TXT_Up.Text = Calc_Message & TXT_Up.Text & vbCrLf
                    TXT_Up.Refresh()
                Catch ex As Exception

                End Try

                ShortCircuit_NOW = True

                ' iStart picks the Kp variant: 0 by default, 1 for Caquot and 2 for Lancellotta.
                ' Lancellotta wins when both flags are set because it is checked last.
                iStart = 0
                If ST.Resist_UseCaquot = True Then iStart = 1
                If ST.Resist_UseLancellotta Then iStart = 2

                tempECHO = tempECHO & MySpaceS & "* Wall: Resisting pressures with single surface angle and Kp equation stage " & CStr(MyN) & Chr(13) & Chr(10)

                Resist_Kp_Alpha_DFR(MyN, MyW, ST, DV1, _
                          MyMaximumPassiveLimit, iStart, _
                         False, True, tempECHO, MySpaceS, tempUserCode)
            End If
        Else

            Calc_Message = "Stage " & CStr(MyN) & " Calculations " & "************" & Chr(13) & Chr(10)
            Calc_Message = Calc_Message & _
                       "Conventional: Resisting Pressure Calculations Check if Wedge Solution must be used" & Chr(13) & Chr(10)
            Try
                TXT_Up.Text = Calc_Message & TXT_Up.Text & vbCrLf
                TXT_Up.Refresh()
            Catch ex As Exception

            End Try

            ' The wedge check runs on the copy with the constant 5, the resisting sign MIn and the
            ' stored iExc. As in DrivingSide, the right wall passes DS.Stages(MyN) as the second
            ' stage.
            If Windex = 0 Then


                Calc_Message = "Left wall: Resisting pressures wedge solution under progress for stage " & CStr(MyN) & Chr(13) & Chr(10)
                Try
                    TXT_Up.Text = Calc_Message & TXT_Up.Text & vbCrLf
                    TXT_Up.Refresh()
                Catch ex As Exception

                End Try

                Check_Slope_Passive_Solution(MyN, MyW, MyGWTY, 5, ST, ST, MIn, _
                                         MyW.iExc(MyN), MyI.UnitSystem, MySoils, tempUserCode, DS, UseCustomLineMode)
            ElseIf Windex = 1 And DS.UseRightWall = True Then

                Calc_Message = "Right wall: Resisting pressures wedge solution under progress for stage " & CStr(MyN) & Chr(13) & Chr(10)
                Try
                    TXT_Up.Text = Calc_Message & TXT_Up.Text & vbCrLf
                    TXT_Up.Refresh()
                Catch ex As Exception

                End Try

                Check_Slope_Passive_Solution(MyN, MyW, MyGWTY, 5, ST, DS.Stages(MyN), _
                                            MIn, MyW.iExc(MyN), MyI.UnitSystem, MySoils, tempUserCode, DS, UseCustomLineMode)
            End If
        End If

        ' Conventional route, taken whenever the single-surface route did not run. It applies
        ' Resist_Kp to MyW for side MIn, then a wall-friction recalculation chosen by wall type.
        If Not ShortCircuit_NOW Then


            Calc_Message = "Stage " & CStr(MyN) & " Calculations " & Chr(13) & Chr(10)
            Calc_Message = Calc_Message & _
                       "Conventional: Passive Resisting Pressure Calculations" & Chr(13) & Chr(10)
            Try
                TXT_Up.Text = Calc_Message & TXT_Up.Text & vbCrLf
                TXT_Up.SelectionStart = TXT_Up.Text.Length - 1
                TXT_Up.Update()
                TXT_Up.Refresh()
            Catch ex As Exception

            End Try

            ' Other wall types get the friction recalculation only when ST.UseWallFRP is True.
            ' Soldier-pile walls always get Resist_ReCALC_WallFriction_With_Bwall.
            Resist_Kp(MyN, MyW, MIn)
            If MyW.WallType <> WallTypeEnum.SolderPile Then
                If ST.UseWallFRP = True Then
                    Resist_ReCALC_WallFriction(MyN, MIn, MyW, ST, _
                                          MySpaceS, tempECHO, tempUserCode)
                End If
            ElseIf MyW.WallType = WallTypeEnum.SolderPile Then
                Resist_ReCALC_WallFriction_With_Bwall(MyN, MIn, MyW, ST)
            End If
        End If

        ' The outputs are reset first, so a call never leaves values from an earlier call.
        FXmobilized = 0
        FXavailable = 0

        Dim tempFav As Double
        Dim tempFm As Double

        ' Both forces integrate side MIn over all segments down to ST.WallBottomActive, the first
        ' on the recomputed copy and the second on the actual wall. A thrown error counts as zero
        ' force.
        Try
            tempFav = SoilForceOnWallSide(MyW, MyN, 0, 100, True, MIn, True, ST.WallBottomActive)
        Catch ex As Exception
            tempFav = 0
        End Try

        Try
            tempFm = SoilForceOnWallSide(MyWactual, MyN, 0, 100, True, MIn, True, ST.WallBottomActive)
        Catch ex As Exception
            tempFm = 0
        End Try


        ' Example: tempFav 150 and tempFm 100 give 1.5, with FXavailable 150 and FXmobilized 100.
        ' tempFav 0 and tempFm 80 give 0, with FXavailable left at 0.
        If tempFav = 0 And tempFm = 0 Then
            FSpassive_Mobilized = -1
        ElseIf tempFm <> 0 And tempFav = 0 Then
            FSpassive_Mobilized = 0
            FXmobilized = tempFm
        Else
            FSpassive_Mobilized = Round(tempFav / tempFm, 3)
            FXmobilized = tempFm
            FXavailable = tempFav
        End If

    End Function
    Function SoilForceOnWallSide(ByRef MyW As Wall, ByRef MyN As Integer, _
                                 ByRef i0 As Integer, ByRef iEnd As Integer, _
                                 ByRef DoALL As Boolean, ByRef MySide As Integer, _
                                 ByRef UseELlimit As Boolean, ByRef ELlimit As Double) As Double
        'This function is used to calculate the soil force on a wall side between stating and ending wall segment i0 and iend
        'The user can calculate the force for each side for all wall segmants or up to a given elevation (ELlimit)

        Dim I As Integer, MyI_Start As Integer, MyI_End As Integer
        Dim MyIend As Integer
        Dim iELlimit As Integer

        Try

            ' The last node index comes from SpLI; an index past the end of EL or the right-side
            ' arrays throws, and the function returns 0.
            MyIend = MyW.SpLI.GetUpperBound(0)

            'Make sure that user selection of i0 and iend do not exceed wall limits
            MyI_Start = Min(i0, MyIend)
            ' The start ends up at least 0, and the end is held between the start and the last
            ' node. DoALL then resets the end to the last node.
            MyI_Start = Max(i0, 0)
            MyI_End = iEnd
            MyI_End = Min(MyI_End, MyIend)
            MyI_End = Max(MyI_End, MyI_Start)
            If DoALL Then MyI_End = MyIend

            If Not UseELlimit Then


                If MySide <= 0 Then
                    For I = MyI_Start To MyI_End - 1
                        ' When the end equals the start, the loop is empty and the force is 0.
                        SoilForceOnWallSide = SoilForceOnWallSide + _
                        0.5 * (MyW.EL(I) - MyW.EL(I + 1)) * _
                                   ((MyW.SpLJ(I).R(MyN) + MyW.SpLI(I + 1).R(MyN)))

                    Next I
                Else
                    For I = MyI_Start To MyI_End - 1
                        SoilForceOnWallSide = SoilForceOnWallSide + _
                        0.5 * (MyW.EL(I) - MyW.EL(I + 1)) * _
                                   ((MyW.SpRJ(I).R(MyN) + MyW.SpRI(I + 1).R(MyN)))
                    Next I
                End If
            Else

                ' With an elevation limit, a positive node index from Find_iAtEL, capped at the
                ' last node, replaces the end, so the sum stops at that node. An index of 0 or
                ' less keeps the end chosen above.
                iELlimit = Find_iAtEL(MyW, ELlimit)

                If iELlimit > 0 Then
                    MyI_End = Max(iELlimit, 0)
                    MyI_End = Min(iELlimit, MyIend)
                End If

                If MySide <= 0 Then
                    For I = MyI_Start To MyI_End - 1
                        SoilForceOnWallSide = SoilForceOnWallSide + _
                        0.5 * (MyW.EL(I) - MyW.EL(I + 1)) * _
                                   ((MyW.SpLJ(I).R(MyN) + MyW.SpLI(I + 1).R(MyN)))

                    Next I
                Else
                    For I = MyI_Start To MyI_End - 1
                        SoilForceOnWallSide = SoilForceOnWallSide + _
                        0.5 * (MyW.EL(I) - MyW.EL(I + 1)) * _
                                   ((MyW.SpRJ(I).R(MyN) + MyW.SpRI(I + 1).R(MyN)))
                    Next I
                End If
            End If

        Catch ex As Exception
            SoilForceOnWallSide = 0
        End Try

    End Function
    ''' <summary>
    ''' Integrates surcharge the same way, but from the signed QpresJ/QpresI arrays: the left side
    ''' keeps only positive values and the right side only negative ones, as magnitudes. Example:
    ''' QpresJ 4 and QpresI -2 over a drop of 1 give 0.5*1*(4+0) = 2 on the left and 0.5*1*|0-2| = 1
    ''' on the right.
    ''' </summary>
    Function SurchargeForceOnWallSide(ByRef MyW As Wall, ByRef MyN As Integer, _
                                 ByRef i0 As Integer, ByRef iEnd As Integer, _
                                 ByRef DoALL As Boolean, ByRef MySide As Integer, _
                                 ByRef UseELlimit As Boolean, ByRef ELlimit As Double) As Double
        'This function is used to calculate the surcharge force on a wall side between stating and ending wall segment i0 and iend
        'The user can calculate the force for each side for all wall segmants or up to a given elevation (ELlimit)

        Dim I As Integer, MyI_Start As Integer, MyI_End As Integer
        Dim MyIend As Integer
        Dim iELlimit As Integer

        Try

            MyIend = MyW.SpLI.GetUpperBound(0)

            'Make sure that user selection of i0 and iend do not exceed wall limits
            MyI_Start = Min(i0, MyIend)
            MyI_Start = Max(i0, 0)
            MyI_End = iEnd
            MyI_End = Min(MyI_End, MyIend)
            MyI_End = Max(MyI_End, MyI_Start)
            If DoALL Then MyI_End = MyIend

            If Not UseELlimit Then


                If MySide <= 0 Then
                    For I = MyI_Start To MyI_End - 1
                        SurchargeForceOnWallSide = SurchargeForceOnWallSide + _
                        0.5 * (MyW.EL(I) - MyW.EL(I + 1)) * _
                                   ((Max(MyW.QpresJ(I, MyN), 0) + Max(MyW.QpresI(I + 1, MyN), 0)))

                    Next I
                Else
                    For I = MyI_Start To MyI_End - 1
                        ' Min(...,0) drops positive values, and Abs turns the sum of negative
                        ' values into a positive force.
                        SurchargeForceOnWallSide = SurchargeForceOnWallSide + _
                        0.5 * (MyW.EL(I) - MyW.EL(I + 1)) * _
                        Abs(Min(MyW.QpresJ(I, MyN), 0) + Min(MyW.QpresI(I + 1, MyN), 0))
                    Next I
                End If
            Else

                iELlimit = Find_iAtEL(MyW, ELlimit)

                If iELlimit > 0 Then
                    MyI_End = Max(iELlimit, 0)
                    MyI_End = Min(iELlimit, MyIend)
                End If

                If MySide <= 0 Then
                    For I = MyI_Start To MyI_End - 1
                        SurchargeForceOnWallSide = SurchargeForceOnWallSide + _
                        0.5 * (MyW.EL(I) - MyW.EL(I + 1)) * _
                                   ((Max(MyW.QpresJ(I, MyN), 0) + Max(MyW.QpresI(I + 1, MyN), 0)))

                    Next I
                Else
                    For I = MyI_Start To MyI_End - 1
                        SurchargeForceOnWallSide = SurchargeForceOnWallSide + _
                        0.5 * (MyW.EL(I) - MyW.EL(I + 1)) * _
                        Abs(Min(MyW.QpresJ(I, MyN), 0) + Min(MyW.QpresI(I + 1, MyN), 0))
                    Next I
                End If
            End If

        Catch ex As Exception
            SurchargeForceOnWallSide = 0
        End Try

    End Function

    ''' <summary>
    ''' Water pressure is read from separate WpresL and WpresR arrays, indexed by node and stage,
    ''' and summed as stored with no sign filter, so negative entries reduce the total. The
    ''' surcharge and EQ versions split one signed array instead.
    ''' </summary>
    Function WaterForceOnWallSide(ByRef MyW As Wall, ByRef MyN As Integer, _
                                 ByRef i0 As Integer, ByRef iEnd As Integer, _
                                 ByRef DoALL As Boolean, ByRef MySide As Integer, _
                                 ByRef UseELlimit As Boolean, ByRef ELlimit As Double) As Double
        'This function is used to calculate the water force on a wall side between stating and ending wall segment i0 and iend
        'The user can calculate the force for each side for all wall segmants or up to a given elevation (ELlimit)

        Dim I As Integer, MyI_Start As Integer, MyI_End As Integer
        Dim MyIend As Integer
        Dim iELlimit As Integer

        Try

            MyIend = MyW.SpLI.GetUpperBound(0)

            'Make sure that user selection of i0 and iend do not exceed wall limits
            MyI_Start = Min(i0, MyIend)
            MyI_Start = Max(i0, 0)
            MyI_End = iEnd
            MyI_End = Min(MyI_End, MyIend)
            MyI_End = Max(MyI_End, MyI_Start)
            If DoALL Then MyI_End = MyIend

            If Not UseELlimit Then


                If MySide <= 0 Then
                    For I = MyI_Start To MyI_End - 1
                        WaterForceOnWallSide = WaterForceOnWallSide + _
                        0.5 * (MyW.EL(I) - MyW.EL(I + 1)) * _
                                   ((MyW.WpresL(I, MyN) + MyW.WpresL(I + 1, MyN)))

                    Next I
                Else
                    For I = MyI_Start To MyI_End - 1
                        WaterForceOnWallSide = WaterForceOnWallSide + _
                        0.5 * (MyW.EL(I) - MyW.EL(I + 1)) * _
                                   ((MyW.WpresR(I, MyN) + MyW.WpresR(I + 1, MyN)))
                    Next I
                End If
            Else

                iELlimit = Find_iAtEL(MyW, ELlimit)

                If iELlimit > 0 Then
                    MyI_End = Max(iELlimit, 0)
                    MyI_End = Min(iELlimit, MyIend)
                End If
                If MySide <= 0 Then
                    For I = MyI_Start To MyI_End - 1
                        WaterForceOnWallSide = WaterForceOnWallSide + _
                        0.5 * (MyW.EL(I) - MyW.EL(I + 1)) * _
                                   ((MyW.WpresL(I, MyN) + MyW.WpresL(I + 1, MyN)))

                    Next I
                Else
                    For I = MyI_Start To MyI_End - 1
                        WaterForceOnWallSide = WaterForceOnWallSide + _
                        0.5 * (MyW.EL(I) - MyW.EL(I + 1)) * _
                                   ((MyW.WpresR(I, MyN) + MyW.WpresR(I + 1, MyN)))

                    Next I
                End If
            End If

        Catch ex As Exception
            WaterForceOnWallSide = 0
        End Try

    End Function
    ''' <summary>
    ''' Follows the same sign split as SurchargeForceOnWallSide: positive EQJ/EQI values load the
    ''' left side and negative values load the right side, as magnitudes.
    ''' </summary>
    Function EQForceOnWallSide(ByRef MyW As Wall, ByRef MyN As Integer, _
                             ByRef i0 As Integer, ByRef iEnd As Integer, _
                             ByRef DoALL As Boolean, ByRef MySide As Integer, _
                             ByRef UseELlimit As Boolean, ByRef ELlimit As Double) As Double
        'This function is used to calculate the equalization force on a wall side between stating and ending wall segment i0 and iend
        'The user can calculate the force for each side for all wall segmants or up to a given elevation (ELlimit)

        Dim I As Integer, MyI_Start As Integer, MyI_End As Integer
        Dim MyIend As Integer
        Dim iELlimit As Integer

        Try

            MyIend = MyW.SpLI.GetUpperBound(0)

            'Make sure that user selection of i0 and iend do not exceed wall limits
            MyI_Start = Min(i0, MyIend)
            MyI_Start = Max(i0, 0)
            MyI_End = iEnd
            MyI_End = Min(MyI_End, MyIend)
            MyI_End = Max(MyI_End, MyI_Start)
            If DoALL Then MyI_End = MyIend

            If Not UseELlimit Then


                If MySide <= 0 Then
                    For I = MyI_Start To MyI_End - 1
                        EQForceOnWallSide = EQForceOnWallSide + _
                        0.5 * (MyW.EL(I) - MyW.EL(I + 1)) * _
                                 ((Max(MyW.EQJ(I, MyN), 0) + Max(MyW.EQI(I + 1, MyN), 0)))

                    Next I
                Else
                    For I = MyI_Start To MyI_End - 1
                        EQForceOnWallSide = EQForceOnWallSide + _
                        0.5 * (MyW.EL(I) - MyW.EL(I + 1)) * _
                        Abs(Min(MyW.EQJ(I, MyN), 0) + Min(MyW.EQI(I + 1, MyN), 0))
                    Next I
                End If
            Else


                iELlimit = Find_iAtEL(MyW, ELlimit)

                If iELlimit > 0 Then
                    MyI_End = Max(iELlimit, 0)
                    MyI_End = Min(iELlimit, MyIend)
                End If

                If MySide <= 0 Then
                    For I = MyI_Start To MyI_End - 1
                        EQForceOnWallSide = EQForceOnWallSide + _
                        0.5 * (MyW.EL(I) - MyW.EL(I + 1)) * _
                        ((Max(MyW.EQJ(I, MyN), 0) + Max(MyW.EQI(I + 1, MyN), 0)))
                    Next I
                Else
                    For I = MyI_Start To MyI_End - 1
                        EQForceOnWallSide = EQForceOnWallSide + _
                        0.5 * (MyW.EL(I) - MyW.EL(I + 1)) * _
                        Abs(Min(MyW.EQJ(I, MyN), 0) + Min(MyW.EQI(I + 1, MyN), 0))
                    Next I
                End If
            End If

        Catch ex As Exception
            EQForceOnWallSide = 0
        End Try

    End Function

    ''' <summary>
    ''' Returns DXF divided by the product DH*AveSVE1, floored at MinVal; the fallback of 1 from the
    ''' catch also passes through that floor. Example: DXF 30, DH 5 and AveSVE1 20 give 0.3, and
    ''' with MinVal 0.4 the result is 0.4.
    ''' </summary>
    Function CalcEquivalentK(ByRef DXF As Double, ByRef DH As Double, _
                             ByRef AveSVE1 As Double, ByRef MinVal As Double) As Double


        Try
            CalcEquivalentK = (DXF) / (DH * AveSVE1)
        Catch ex As Exception
            CalcEquivalentK = 1
        End Try
        CalcEquivalentK = Max(CalcEquivalentK, MinVal)
    End Function

    ''' <summary>
    ''' Returns the elevation-weighted mean of Sv over the node range rather than a force. Each loop
    ''' adds the drop times the sum of end values without the 0.5; the total is then divided by the
    ''' whole elevation span and halved. Example: EL 10 to 8 with Sv 40 and 60 sums 2*100 = 200,
    ''' divides by 2 to get 100, and halves to 50.
    ''' </summary>
    Function AverageSoilVerticalForceOnWallSide(ByRef MyW As Wall, ByRef MyN As Integer, _
                                 ByRef i0 As Integer, ByRef iEnd As Integer, _
                                 ByRef DoALL As Boolean, ByRef MySide As Integer, _
                                 ByRef UseELlimit As Boolean, ByRef ELlimit As Double) As Double
        'This function is used to calculate the average vertical soil force on a wall side between stating and ending wall segment i0 and iend
        'The user can calculate the force for each side for all wall segmants or up to a given elevation (ELlimit)

        Dim I As Integer, MyI_Start As Integer, MyI_End As Integer
        Dim MyIend As Integer
        Dim iELlimit As Integer

        Try

            MyIend = MyW.SpLI.GetUpperBound(0)

            'Make sure that user selection of i0 and iend do not exceed wall limits
            MyI_Start = Min(i0, MyIend)
            MyI_Start = Max(i0, 0)
            MyI_End = iEnd
            MyI_End = Min(MyI_End, MyIend)
            MyI_End = Max(MyI_End, MyI_Start)
            If DoALL Then MyI_End = MyIend

            If Not UseELlimit Then


                If MySide <= 0 Then
                    For I = MyI_Start To MyI_End - 1
                        AverageSoilVerticalForceOnWallSide = AverageSoilVerticalForceOnWallSide + _
                        (MyW.EL(I) - MyW.EL(I + 1)) * _
                                   ((MyW.SpLJ(I).Sv(MyN) + MyW.SpLI(I + 1).Sv(MyN)))

                    Next I
                Else
                    For I = MyI_Start To MyI_End - 1
                        AverageSoilVerticalForceOnWallSide = AverageSoilVerticalForceOnWallSide + _
                        (MyW.EL(I) - MyW.EL(I + 1)) * _
                                   ((MyW.SpRJ(I).Sv(MyN) + MyW.SpRI(I + 1).Sv(MyN)))
                    Next I
                End If
            Else

                iELlimit = Find_iAtEL(MyW, ELlimit)

                If iELlimit > 0 Then
                    MyI_End = Max(iELlimit, 0)
                    MyI_End = Min(iELlimit, MyIend)
                End If

                If MySide <= 0 Then
                    For I = MyI_Start To MyI_End - 1
                        AverageSoilVerticalForceOnWallSide = AverageSoilVerticalForceOnWallSide + _
                        (MyW.EL(I) - MyW.EL(I + 1)) * _
                                   ((MyW.SpLJ(I).Sv(MyN) + MyW.SpLI(I + 1).Sv(MyN)))

                    Next I
                Else
                    For I = MyI_Start To MyI_End - 1
                        AverageSoilVerticalForceOnWallSide = AverageSoilVerticalForceOnWallSide + _
                        (MyW.EL(I) - MyW.EL(I + 1)) * _
                                   ((MyW.SpRJ(I).Sv(MyN) + MyW.SpRI(I + 1).Sv(MyN)))

                    Next I
                End If
            End If

        Catch ex As Exception
            AverageSoilVerticalForceOnWallSide = 0
        End Try

        ' The division sits outside the Try and uses the end index after any elevation cut. When
        ' start equals end, the loops added nothing and the result stays 0.
        If MyI_Start <> MyI_End Then AverageSoilVerticalForceOnWallSide /= MyW.EL(MyI_Start) - MyW.EL(MyI_End)
        AverageSoilVerticalForceOnWallSide *= 0.5

    End Function
End Module
