' Copies the settings chosen on the calculation form into a DesignSection's per-stage records and
' a few related globals, and keeps the driving-pressure option boxes enabled to match the selected
' method. GetCalcData first fixes which stages get the range-limited options, may switch the steel
' code to a strength design code with a wall safety factor of 1.0 after a Yes/No prompt, resizes
' and fills every stage's load-combination array from LC1, and rebuilds UserSoilCodes from SL1. It
' then writes the left-wall stages, the right-wall stages, or both, as EditRight and EditBoth
' decide, mirrors some values to the other side, and finishes with section-wide flags. The
' CheckedChanged handlers only change which inputs are editable, though the FHWA one may rewrite
' the multiplier text that GetCalcData later reads.
Partial Public Class FRM_Calculations
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' MyN is the stage used by the This-Stage option, EditRight and EditBoth pick the wall side or
    ''' sides to write, and DS is changed in place through ByRef. Numeric text boxes are converted
    ''' with CType, so non-numeric text throws partway through and leaves DS partly updated.
    ''' </summary>
    Private Sub GetCalcData(ByVal MyN As Integer, ByVal EditRight As Boolean, ByVal EditBoth As Boolean, ByRef DS As DesignSection)

        Dim i, p1, p2, j As Integer
        Dim msg As String
        Dim mret As Short
        ' A negative value means no override. It becomes 1.0 only when the user accepts one of the
        ' strength design code prompts, and every later use tests for a value above zero.
        Dim OverwriteFSwall As Double = -1

        ' p1..p2 is the inclusive stage range that gets the backfill-only options. All gives 0 to
        ' Nst, so DS.Stages must reach at least Nst; From/To with texts 2 and 4 writes stages 2, 3
        ' and 4. If no option is checked, both stay 0 and only stage 0 is written.
        If RB_PrestALL.Checked Then
            p1 = 0
            p2 = Nst
        End If
        If RB_PrestThisStage.Checked Then
            p1 = MyN
            p2 = MyN
        End If
        If RB_PrestFromTo.Checked Then
            p1 = CType(TXT_Pr1.Text, Integer)
            p2 = CType(TXT_Pr2.Text, Integer)
        End If

        'statistics
        DS.STAT_Use = CHK_Stat.Checked
        DS.STAT_nITER = CType(TXT_STAT_nIter.Text, Integer)
        DS.STAT_Confidence = CType(TXT_Confidence.Text, Double)
        DS.STAT_AutoSTRconfidence = CHK_STAT_AutoSTRConfidence.Checked
        ' Prompts only when steel code 0 is combined with statistics and auto confidence. A Yes
        ' sets code 2 and the 1.0 override, so the multiple-codes check below then sees code 2 and
        ' does not ask a second time.
        If DS.MySteelCode = 0 And DS.STAT_AutoSTRconfidence = True And DS.STAT_Use Then
            msg = "You are currently using an allowable stress wall design code" & ControlChars.CrLf
            msg = msg & "and statistical simulation. Would you like to use a Strength" & ControlChars.CrLf
            msg = msg & "Design Code such as LRFD 3rd and FS=1.0 on Wall Capacity?"
            mret = MsgBox(msg, MsgBoxStyle.YesNo, "DEEP: Suggestion")
            If mret = vbYes Then
                DS.MySteelCode = 2
                OverwriteFSwall = 1.0
            End If
        End If
        ' Same offer for multiple load codes. It is shown only while the code is still 0, which
        ' means the first prompt was either not shown or was answered No.
        If CHK_UseMultipleCodes.Checked Then
            If DS.MySteelCode = 0 Then
                msg = "You are currently using an allowable stress wall design code" & ControlChars.CrLf
                msg = msg & "and Strength Factor Design. Would you like to use a Strength" & ControlChars.CrLf
                msg = msg & "Design Code such as LRFD 3rd and FS=1.0 on Wall Capacity?"
                mret = MsgBox(msg, MsgBoxStyle.YesNo, "DEEP: Suggestion")
                If mret = vbYes Then
                    DS.MySteelCode = 2
                    OverwriteFSwall = 1.0
                End If
            End If
        End If
        ' Gives every stage's Mult_Codes the same upper bound as LC1, both in DS and in every
        ' section of DesignSections. Preserve keeps existing entries up to that bound, and
        ' right-wall arrays are resized only where UseRightWall is set.
        For i = 0 To DS.Stages.GetUpperBound(0)
            ReDim Preserve DS.Stages(i).Mult_Codes(LC1.GetUpperBound(0))
            If DS.UseRightWall Then
                ReDim Preserve DS.StagesR(i).Mult_Codes(LC1.GetUpperBound(0))
            End If
        Next
        For j = 0 To DesignSections.GetUpperBound(0)
            For i = 0 To DesignSections(j).Stages.GetUpperBound(0)
                ReDim Preserve DesignSections(j).Stages(i).Mult_Codes(LC1.GetUpperBound(0))
                If DesignSections(j).UseRightWall Then
                    ReDim Preserve DesignSections(j).StagesR(i).Mult_Codes(LC1.GetUpperBound(0))
                End If
            Next
        Next
        ' Copies the LC1 entries into each DS stage on both sides. This depends on the resizing
        ' above; without it, index j could fall outside Mult_Codes.
        For i = 0 To DS.Stages.GetUpperBound(0)
            For j = 0 To LC1.GetUpperBound(0)
                DS.Stages(i).Mult_Codes(j) = LC1(j)
            Next
            DS.Stages(i).UseMultipleCodes = CHK_UseMultipleCodes.Checked
            If DS.UseRightWall Then
                For j = 0 To LC1.GetUpperBound(0)
                    DS.StagesR(i).Mult_Codes(j) = LC1(j)
                Next
                DS.StagesR(i).UseMultipleCodes = CHK_UseMultipleCodes.Checked
            End If
        Next

        'change to a single soil case to avoid confusion later. The case could be modified in T_Soil_AtThisStage
        ReDim UserSoilCodes(SL1.GetUpperBound(0))
        ' The ReDim without Preserve discards the old UserSoilCodes. Each entry then keeps only
        ' the name and the first case S(0) of its SL1 item, however many cases SL1 holds.
        For i = 0 To SL1.GetUpperBound(0)
            ReDim Preserve UserSoilCodes(i).S(0)
            UserSoilCodes(i).Name = SL1(i).Name
            UserSoilCodes(i).S(0) = SL1(i).S(0)
        Next


        ' Left-wall block. It runs when EditRight is False or when EditBoth is True.
        If Not EditRight Or EditBoth Then

            'apply design data to all stages
            For i = 0 To DesignSections(nDesignSection).Stages.GetUpperBound(0)

                ' The loop bound comes from DesignSections(nDesignSection), but the writes go to
                ' DS.Stages, so DS must have at least that many stages. These analysis-method
                ' choices reach every stage, unlike the p1..p2 options below.
                DS.Stages(i).UseConventional = RB_Conventional.Checked

                DS.Stages(i).UseSprings = CHK_SoilSpring.Checked
                DS.Stages(i).UseFE = RB_FE.Checked


                DS.Stages(i).STRIP_UseParatie = CHK_STRIP_Paratie.Checked
                DS.Stages(i).STRIP_BETA = CType(TXT_STRIP_BETA.Text, Double)

            Next

            'apply only to backfill stages
            For i = p1 To p2
                ' Each button writes its own code, 0, 1 or 2. If none is checked, the stage keeps
                ' its previous UndrainedAnalysis.
                If RB_Undrain_0.Checked Then DS.Stages(i).UndrainedAnalysis = 0
                If RB_Undrain_1.Checked Then DS.Stages(i).UndrainedAnalysis = 1
                If RB_Undrain_2.Checked Then DS.Stages(i).UndrainedAnalysis = 2

                DS.Stages(i).Drive_Ka = RB_ActiveDrive.Checked
                DS.Stages(i).Drive_Ko = RB_AtRestDrive.Checked
                DS.Stages(i).Drive_Peck = RB_Peck.Checked

                DS.Stages(i).Drive_KaTrapezoid = RB_Ka_Trapezoid.Checked
                DS.Stages(i).Drive_TwoStep_Rect = RB_Drive_TwoStep.Checked
                DS.Stages(i).Drive_Custom = RB_DR_User.Checked

                ' The multiplier and triangle heights are stored even when the chosen method does
                ' not use them. The handlers below only disable these boxes and never clear them,
                ' so old values are still saved.
                DS.Stages(i).Drive_Ka_Mult = CType(TXT_KaTrapezoid.Text, Double)

                DS.Stages(i).Drive_Ka_Htri = CType(TXT_HtriangKa.Text, Double)
                DS.Stages(i).Drive_Ka_HtriBot = CType(TXT_HtriangBot.Text, Double)


                DS.Stages(i).Drive_TwoStep_RM1 = CType(TXT_Drive_TwoStep_RM1.Text, Double)
                DS.Stages(i).Drive_TwoStep_RM2 = CType(TXT_Drive_TwoStep_RM2.Text, Double)


                DS.Stages(i).Drive_Zero_BelowSubgrade = CHK_DR_ZeroBelowSub.Checked
                DS.Stages(i).Drive_ForceKaBelowSubgrade = CHK_DR_KaBelowSub.Checked

                DS.Stages(i).mClay = CType(TXT_mClays.Text, Double)

                DS.Stages(i).Drive_FHWA = RB_FHWA.Checked

                DS.Stages(i).Resist_Ko = RB_KoPass.Checked
                DS.Stages(i).Resist_Kp = RB_Passive.Checked
                DS.Stages(i).Resist_Ko_Custom = RB_KoPassCustom.Checked

                DS.Stages(i).Resist_Ko_M = CType(TXT_KoPass.Text, Double)

                DS.Stages(i).Resist_KpDIV = CType(TXT_KpDIV.Text, Double)
                DS.Stages(i).Resist_KpMult = RB_KpDIV.Checked

                DS.Stages(i).FixedEarth = RB_FixedEarth.Checked
                DS.Stages(i).FreeEarth = RB_FreeEarth.Checked

                DS.Stages(i).Multi_Auto = RB_AutoSupports.Checked
                DS.Stages(i).Multi_Fixed = RB_FixedSupports.Checked
                DS.Stages(i).Mutli_PreviousDx = CHK_PreviousDX.Checked

                DS.Stages(i).Multi_DistributeF = CHK_Distribute_SP_Force.Checked

                DS.Stages(i).UseWallFRA = CHK_UseWallFRA.Checked
                DS.Stages(i).UseWallFRP = CHK_UseWallFRP.Checked
                DS.Stages(i).UseWallAxial = CHK_WallAxial.Checked
                DS.Stages(i).UseWallFS = CHK_UseWallFS.Checked

                ' The typed wall factor is stored first and then replaced by 1.0 when the override
                ' is active, so a Yes answer above takes precedence over the text box for stages
                ' in p1..p2.
                DS.Stages(i).FS_STR_Wall = CType(TXT_FSwall.Text, Double)
                If OverwriteFSwall > 0 Then DS.Stages(i).FS_STR_Wall = OverwriteFSwall

                DS.Stages(i).AnalyzeSlopeStability = CHK_AnalyzeSlope.Checked
                ' With a right wall and at least two entries in MyWall, the right stage copies the
                ' left stage's slope and undrained choices so both sides agree.
                If DS.UseRightWall And DS.MyWall.GetUpperBound(0) > 0 Then  '9-15-06
                    DS.StagesR(i).AnalyzeSlopeStability = DS.Stages(i).AnalyzeSlopeStability
                    DS.StagesR(i).UndrainedAnalysis = DS.Stages(i).UndrainedAnalysis
                End If


                DS.Stages(i).EQ_Use = CHK_UseSeismic.Checked
                DS.Stages(i).EQ_ax = CType(TXT_ax.Text, Double)
                DS.Stages(i).EQ_ay = CType(TXT_ay.Text, Double)
                DS.Stages(i).EQ_B = CType(TXT_EQ_B.Text, Double)
                DS.Stages(i).EQ_CodeIndex = LST_EQ_BldgCode.SelectedIndex

                ' Method codes 0 to 3 come from four separate buttons. With none checked,
                ' EQ_Method is left unchanged.
                If RB_EQ_0.Checked Then DS.Stages(i).EQ_Method = 0
                If RB_EQ_1.Checked Then DS.Stages(i).EQ_Method = 1
                If RB_EQ_2.Checked Then DS.Stages(i).EQ_Method = 2
                If RB_EQ3.Checked Then DS.Stages(i).EQ_Method = 3

                DS.Stages(i).EQ_Hexc = CHK_EQ_Hexc.Checked
                DS.Stages(i).EQ_Utop = CType(TXT_EQ_Ptop.Text, Double)
                DS.Stages(i).EQ_Ubot = CType(TXT_EQ_Pbot.Text, Double)
                DS.Stages(i).EQ_Ztop = CType(TXT_EQ_Ztop.Text, Double)
                DS.Stages(i).EQ_Zbot = CType(TXT_EQ_Zbot.Text, Double)
                DS.Stages(i).EQ_Ru = CType(TXT_EQ_Ru.Text, Double)

                ' Pervious stores 1 and impervious stores 0. With neither checked, EQ_kFlag keeps
                ' its old value.
                If RB_EQ_Pervious.Checked Then
                    DS.Stages(i).EQ_kFlag = 1
                ElseIf RB_EQ_Impervious.Checked Then
                    DS.Stages(i).EQ_kFlag = 0
                End If

                DS.Stages(i).Use_FS_PAS = CHK_FS_PAS.Checked
                DS.Stages(i).Use_FS_ROT = CHK_FS_ROT.Checked
                DS.Stages(i).Use_FS_Embed = CHK_FS_Embed.Checked

                DS.Stages(i).Calculate_BasalFS = CHK_EstBasalFS.Checked

                '2-25-07
                DS.Stages(i).Clough_Calculate = CHK_EstClough.Checked
                DS.Stages(i).Clough_Factors = CHK_CloughFactors.Checked



                ' SelectedIndex is -1 when a combo box has no selection, and that value is stored
                ' as it is.
                DS.Stages(i).SoilCode_Use = CHK_UseSoilCode.Checked
                DS.Stages(i).SoilCode_Index = CBX_SoilCode.SelectedIndex
                DS.Stages(i).SoilCode_Case = CBX_SoilCodeCase.SelectedIndex

                DS.Stages(i).Resist_UseCaquot = CHK_Resist_Caquot.Checked


                ' Soil-code choices are mirrored to the right stage only under the same two-wall
                ' condition used for slope stability.
                If DS.UseRightWall And DS.MyWall.GetUpperBound(0) > 0 Then  '8-2-06
                    DS.StagesR(i).SoilCode_Use = DS.Stages(i).SoilCode_Use
                    DS.StagesR(i).SoilCode_Index = DS.Stages(i).SoilCode_Index
                    DS.StagesR(i).SoilCode_Case = DS.Stages(i).SoilCode_Case
                End If


                DS.Stages(i).SETTL_Calc = CHK_SETTL_Calc.Checked
                DS.Stages(i).SETTL_Spring_Clough = CHK_SETTL_SpringClough.Checked
                DS.Stages(i).Clough_Factors = CHK_CloughFactors.Checked
                DS.Stages(i).SETTL_nD = CType(TXT_SETTL_nD.Text, Integer)
                DS.Stages(i).SETTL_DcminF = CType(TXT_SETTL_DcminF.Text, Double)
                DS.Stages(i).SETTL_DsF = CType(TXT_SETTL_DsF.Text, Double)
                DS.Stages(i).SETTL_iFP = CType(TXT_SETTL_iFP.Text, Double)

                DS.Stages(i).mElasticLoads = CType(TXT_mElastic.Text, Double)


            Next
            ' mret, declared for message results, is reused here as the stage upper bound. The
            ' cost flag goes to every stage, not just to p1..p2.
            mret = DS.Stages.GetUpperBound(0)
            For i = 0 To mret


                DS.Stages(i).UseCost = CHK_EstimateCosts.Checked

                If DS.UseRightWall And DS.MyWall.GetUpperBound(0) > 0 Then  '8-2-06
                    DS.StagesR(i).UseCost = DS.Stages(i).UseCost
                End If
            Next

        End If

        ' Right-wall block, which mirrors the left one and runs after it when EditBoth is True. It
        ' indexes StagesR with the same i as Stages, so StagesR needs at least as many entries as
        ' Stages.
        If EditRight Or EditBoth Then

            'apply design data to all stages
            For i = 0 To DS.Stages.GetUpperBound(0)


                DS.StagesR(i).UseConventional = RB_Conventional.Checked


                DS.StagesR(i).UseSprings = CHK_SoilSpring.Checked
                DS.StagesR(i).UseFE = RB_FE.Checked


                DS.StagesR(i).STRIP_UseParatie = CHK_STRIP_Paratie.Checked
                DS.StagesR(i).STRIP_BETA = CType(TXT_STRIP_BETA.Text, Double)

            Next

            'apply only to backfill stages
            For i = p1 To p2

                If RB_Undrain_0.Checked Then DS.StagesR(i).UndrainedAnalysis = 0
                If RB_Undrain_1.Checked Then DS.StagesR(i).UndrainedAnalysis = 1
                If RB_Undrain_2.Checked Then DS.StagesR(i).UndrainedAnalysis = 2

                DS.StagesR(i).Drive_Ka = RB_ActiveDrive.Checked
                DS.StagesR(i).Drive_Ko = RB_AtRestDrive.Checked
                DS.StagesR(i).Drive_Peck = RB_Peck.Checked

                DS.StagesR(i).Drive_KaTrapezoid = RB_Ka_Trapezoid.Checked
                DS.StagesR(i).Drive_TwoStep_Rect = RB_Drive_TwoStep.Checked
                DS.StagesR(i).Drive_Custom = RB_DR_User.Checked

                DS.StagesR(i).Drive_Ka_Mult = CType(TXT_KaTrapezoid.Text, Double)

                DS.StagesR(i).Drive_Ka_Htri = CType(TXT_HtriangKa.Text, Double)
                DS.StagesR(i).Drive_Ka_HtriBot = CType(TXT_HtriangBot.Text, Double)
                DS.StagesR(i).Drive_TwoStep_RM1 = CType(TXT_Drive_TwoStep_RM1.Text, Double)
                DS.StagesR(i).Drive_TwoStep_RM2 = CType(TXT_Drive_TwoStep_RM2.Text, Double)


                DS.StagesR(i).Drive_Zero_BelowSubgrade = CHK_DR_ZeroBelowSub.Checked
                DS.StagesR(i).Drive_ForceKaBelowSubgrade = CHK_DR_KaBelowSub.Checked

                DS.StagesR(i).Resist_Ko = RB_KoPass.Checked
                DS.StagesR(i).Resist_Kp = RB_Passive.Checked
                DS.StagesR(i).Resist_Ko_Custom = RB_KoPassCustom.Checked

                DS.StagesR(i).Resist_Ko_M = CType(TXT_KoPass.Text, Double)

                DS.StagesR(i).Resist_KpDIV = CType(TXT_KpDIV.Text, Double)
                DS.StagesR(i).Resist_KpMult = RB_KpDIV.Checked

                DS.StagesR(i).mClay = CType(TXT_mClays.Text, Double)

                DS.StagesR(i).Drive_FHWA = RB_FHWA.Checked


                DS.StagesR(i).FixedEarth = RB_FixedEarth.Checked
                DS.StagesR(i).FreeEarth = RB_FreeEarth.Checked

                DS.StagesR(i).Multi_Auto = RB_AutoSupports.Checked
                DS.StagesR(i).Multi_Fixed = RB_FixedSupports.Checked
                DS.StagesR(i).Mutli_PreviousDx = CHK_PreviousDX.Checked

                DS.StagesR(i).Multi_DistributeF = CHK_Distribute_SP_Force.Checked

                DS.StagesR(i).UseWallFRA = CHK_UseWallFRA.Checked
                DS.StagesR(i).UseWallFRP = CHK_UseWallFRP.Checked
                DS.StagesR(i).UseWallAxial = CHK_WallAxial.Checked
                DS.StagesR(i).UseWallFS = CHK_UseWallFS.Checked

                ' Same override rule as on the left: 1.0 replaces the typed factor for the right
                ' stages in p1..p2.
                DS.StagesR(i).FS_STR_Wall = CType(TXT_FSwall.Text, Double)
                If OverwriteFSwall > 0 Then DS.StagesR(i).FS_STR_Wall = OverwriteFSwall
                DS.StagesR(i).AnalyzeSlopeStability = CHK_AnalyzeSlope.Checked
                ' Here the copy runs from right to left. When EditBoth is True, both sides were
                ' already filled from the same controls, so the copied values match.
                If DS.UseRightWall And DS.MyWall.GetUpperBound(0) > 0 Then  '9-15-06
                    DS.Stages(i).AnalyzeSlopeStability = DS.StagesR(i).AnalyzeSlopeStability
                    DS.Stages(i).UndrainedAnalysis = DS.StagesR(i).UndrainedAnalysis
                End If


                DS.StagesR(i).EQ_Use = CHK_UseSeismic.Checked
                DS.StagesR(i).EQ_ax = CType(TXT_ax.Text, Double)
                DS.StagesR(i).EQ_ay = CType(TXT_ay.Text, Double)
                DS.StagesR(i).EQ_B = CType(TXT_EQ_B.Text, Double)
                DS.StagesR(i).EQ_CodeIndex = LST_EQ_BldgCode.SelectedIndex

                If RB_EQ_0.Checked Then DS.StagesR(i).EQ_Method = 0
                If RB_EQ_1.Checked Then DS.StagesR(i).EQ_Method = 1
                If RB_EQ_2.Checked Then DS.StagesR(i).EQ_Method = 2
                If RB_EQ3.Checked Then DS.StagesR(i).EQ_Method = 3

                DS.StagesR(i).EQ_Hexc = CHK_EQ_Hexc.Checked
                DS.StagesR(i).EQ_Utop = CType(TXT_EQ_Ptop.Text, Double)
                DS.StagesR(i).EQ_Ubot = CType(TXT_EQ_Pbot.Text, Double)
                DS.StagesR(i).EQ_Ztop = CType(TXT_EQ_Ztop.Text, Double)
                DS.StagesR(i).EQ_Zbot = CType(TXT_EQ_Zbot.Text, Double)
                DS.StagesR(i).EQ_Ru = CType(TXT_EQ_Ru.Text, Double)

                If RB_EQ_Pervious.Checked Then
                    DS.StagesR(i).EQ_kFlag = 1
                ElseIf RB_EQ_Impervious.Checked Then
                    DS.StagesR(i).EQ_kFlag = 0
                End If

                DS.StagesR(i).Use_FS_PAS = CHK_FS_PAS.Checked
                DS.StagesR(i).Use_FS_ROT = CHK_FS_ROT.Checked
                DS.StagesR(i).Use_FS_Embed = CHK_FS_Embed.Checked

                DS.StagesR(i).Calculate_BasalFS = CHK_EstBasalFS.Checked

                '2-25-07
                DS.StagesR(i).Clough_Calculate = CHK_EstClough.Checked
                DS.StagesR(i).Clough_Factors = CHK_CloughFactors.Checked

                DS.StagesR(i).Resist_UseCaquot = CHK_Resist_Caquot.Checked
                ' Unlike the other right-side options, the Caquot flag is also written to the left
                ' stage, directly from the check box and without the two-wall condition.
                DS.Stages(i).Resist_UseCaquot = CHK_Resist_Caquot.Checked


                DS.StagesR(i).SoilCode_Use = CHK_UseSoilCode.Checked
                DS.StagesR(i).SoilCode_Index = CBX_SoilCode.SelectedIndex
                DS.StagesR(i).SoilCode_Case = CBX_SoilCodeCase.SelectedIndex

                ' These soil-code choices are copied to the left stage without any condition. The
                ' left block above copies them to the right only when there are two walls.
                DS.Stages(i).SoilCode_Use = DS.StagesR(i).SoilCode_Use
                DS.Stages(i).SoilCode_Index = DS.StagesR(i).SoilCode_Index
                DS.Stages(i).SoilCode_Case = DS.StagesR(i).SoilCode_Case

                DS.StagesR(i).SETTL_Calc = CHK_SETTL_Calc.Checked
                DS.StagesR(i).SETTL_Spring_Clough = CHK_SETTL_SpringClough.Checked
                DS.StagesR(i).Clough_Factors = CHK_CloughFactors.Checked

                DS.StagesR(i).SETTL_nD = CType(TXT_SETTL_nD.Text, Integer)
                DS.StagesR(i).SETTL_DcminF = CType(TXT_SETTL_DcminF.Text, Double)
                DS.StagesR(i).SETTL_DsF = CType(TXT_SETTL_DsF.Text, Double)
                DS.StagesR(i).SETTL_iFP = CType(TXT_SETTL_iFP.Text, Double)

                DS.StagesR(i).mElasticLoads = CType(TXT_mElastic.Text, Double)

            Next
            ' The cost flag again covers all stages. It is copied back to the left side only when
            ' there is a right wall and at least two walls.
            mret = DS.Stages.GetUpperBound(0)
            For i = 0 To mret
                DS.StagesR(i).UseCost = CHK_EstimateCosts.Checked

                If DS.UseRightWall And DS.MyWall.GetUpperBound(0) > 0 Then  '8-2-06
                    DS.Stages(i).UseCost = DS.StagesR(i).UseCost
                End If
            Next

        End If

        ' The p1..p2 loops put the 1.0 override only on the selected range. With multiple codes
        ' checked, it is spread to every stage on both sides. The Try catches any exception raised
        ' while walking StagesR and continues without reporting it.
        If CHK_UseMultipleCodes.Checked And OverwriteFSwall > 0 Then
            For i = 0 To DS.Stages.GetUpperBound(0)
                DS.Stages(i).FS_STR_Wall = OverwriteFSwall
            Next
            If DS.UseRightWall Then
                Try
                    For i = 0 To DS.StagesR.GetUpperBound(0)
                        DS.StagesR(i).FS_STR_Wall = OverwriteFSwall
                    Next
                Catch ex As Exception

                End Try
            End If
        End If

        ' Section-wide redesign flags follow. DEEP_RED must hold at least one element, because
        ' index 0 is written without a check.
        If CHK_Redesign_Supports.Checked Then
            DS.Auto_Redesign_Supports = True
        Else
            DS.Auto_Redesign_Supports = False
        End If
        If CHK_Redesign_Wall.Checked Then
            DS.Auto_Redesign_Wall = True
        Else
            DS.Auto_Redesign_Wall = False
        End If
        If CHK_RED_ToeFS.Checked Then
            DS.DEEP_RED(0).Use_Toe_FS = True
        Else
            DS.DEEP_RED(0).Use_Toe_FS = False
        End If
        ' The toe values are converted with CType like the other text boxes, so non-numeric text
        ' throws after the flags above have already been set.
        DS.DEEP_RED(0).Toe_FS = CType(TXT_RED_Toe_FS.Text, Double)
        DS.DEEP_RED(0).Toe_DL = CType(TXT_RED_Toe_DL.Text, Double)


        DS.ControlESP = CHK_ControlESP.Checked

        DS.UseSlopeFSforClough = CHK_UseSlopeFSbasal.Checked

        ' Called last so that the derived flag reflects the stage settings just stored. It is
        ' computed over all of DesignSections, not over DS alone.
        EnableSoilSpringParameters = Determine_ElasticParametersAreNeeded(DesignSections)

    End Sub

#Region "Design Sections"


    ''' <summary>
    ''' Trapezoid method enables the multiplier and both triangle heights, and disables the clay and
    ''' two-step inputs. Each handler acts only when its own button becomes checked, so the enable
    ''' states always follow the latest choice.
    ''' </summary>
    Private Sub RB_Ka_Trapezoid_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        ' sender is typed Object, so Checked is resolved at run time.
        If sender.Checked = True Then
            TXT_HtriangKa.Enabled = True
            TXT_HtriangBot.Enabled = True
            TXT_KaTrapezoid.Enabled = True
            TXT_mClays.Enabled = False
            TXT_Drive_TwoStep_RM1.Enabled = False
            TXT_Drive_TwoStep_RM2.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Peck method leaves only the clay factor editable.
    ''' </summary>
    Private Sub RB_Peck_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If sender.Checked = True Then
            TXT_HtriangKa.Enabled = False
            TXT_HtriangBot.Enabled = False
            TXT_KaTrapezoid.Enabled = False
            TXT_mClays.Enabled = True
            TXT_Drive_TwoStep_RM1.Enabled = False
            TXT_Drive_TwoStep_RM2.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' FHWA enables the multiplier and the clay factor and keeps both triangle heights and the
    ''' two-step inputs disabled.
    ''' </summary>
    Private Sub RB_FHWA_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

        If sender.Checked = True Then
            TXT_HtriangKa.Enabled = False
            TXT_HtriangBot.Enabled = False
            TXT_KaTrapezoid.Enabled = True
            TXT_mClays.Enabled = True
            TXT_Drive_TwoStep_RM1.Enabled = False
            TXT_Drive_TwoStep_RM2.Enabled = False


            ' A multiplier below 1.3 triggers the offer. For example, 1.0 shows the prompt, and
            ' Yes writes "1.3" into the box, which GetCalcData then stores as Drive_Ka_Mult.
            ' Non-numeric text makes CType throw here.
            If CType(TXT_KaTrapezoid.Text, Double) < 1.3 Then

                Dim msg As String
                Dim mret As Integer

                'FHWA
                msg = "When FHWA apparent pressures are used," & ControlChars.CrLf
                msg = msg & "FHWA recommends using at-least 1.3 multiplier. " & ControlChars.CrLf
                msg = msg & "for soldier pile and sheet pile walls. " & ControlChars.CrLf
                msg = msg & "Greater values should be used for greater deformation control." & ControlChars.CrLf
                msg = msg & "Would you like to use KaTrap = 1.3?"
                mret = MsgBox(msg, MsgBoxStyle.YesNo, "DEEP: Recommendation")
                If mret = vbYes Then 'Yes
                    Dim mult As Double = 1.3
                    TXT_KaTrapezoid.Text = CStr(mult)
                End If
            End If
        End If

    End Sub

    ''' <summary>
    ''' At-rest driving pressure needs none of the six inputs, so all of them are disabled.
    ''' </summary>
    Private Sub RB_AtRestDrive_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
        If sender.Checked = True Then
            TXT_HtriangKa.Enabled = False
            TXT_HtriangBot.Enabled = False
            TXT_KaTrapezoid.Enabled = False
            TXT_mClays.Enabled = False
            TXT_Drive_TwoStep_RM1.Enabled = False
            TXT_Drive_TwoStep_RM2.Enabled = False
        End If
    End Sub


#End Region


End Class
