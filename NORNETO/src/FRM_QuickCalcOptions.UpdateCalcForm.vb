' Sets up the quick-calculation options dialog for one analysis option, chosen by the module-level
' OptionSelect1, and checks numeric text boxes. Update_CalcForm first works out which option group
' box or boxes to show, and sets two flags: CAns and PRAns. It then moves the visible group to the
' slot of the trapezoid group and copies values from the stage MyST and from DesignSections(nDES)
' into the controls. CAns is applied last, so it decides whether the prestress controls and
' EfgGroupBox2 end up enabled. ValidatePositiveNumber and ValidateNumber report bad input by
' throwing exceptions whose messages are meant for the user.
Partial Public Class FRM_QuickCalcOptions
    Inherits System.Windows.Forms.Form

#Region "Form_OptionsWindow"
    Private Sub Update_CalcForm(MyST As Stage, nDES As Integer, MyN As Integer)
        Dim i As Integer
        ' IsT has 19 entries, indices 0 to 18, one per option group box, and each entry drives
        ' both Enabled and Visible of its group. CAns starts True, so the prestress controls stay
        ' enabled unless a case clears it. PRAns only ever forces RB_PrestAll on.
        Dim IsT As Boolean() = New Boolean(18) {}
        Dim CAns As Boolean = True
        Dim PRAns As Boolean = False

        ' New Boolean arrays already default to False in VB, so this loop restates that default
        ' before one case sets its entries.
        For i = 0 To IsT.GetUpperBound(0)
            IsT(i) = False
        Next i

        ' Several option values share a group: 1 and 2 show the Peck/FHWA group, 3 and 10 the
        ' passive FS group, 5 and 14 the user EQ group, 11 and 20 the Paratie group, and 15 and 18
        ' the soil code group. A value outside 0 to 23 matches no case, so every IsT entry stays
        ' False and no option group is shown.
        Select Case OptionSelect1
            Case 0
                IsT(0) = True
            Case 1
                IsT(1) = True
            Case 2
                IsT(1) = True
            Case 3
                IsT(2) = True
            Case 4
                IsT(3) = True
            Case 5
                IsT(4) = True
            Case 6
                IsT(5) = True
            ' Options 7 and 8 show both elastic groups, which sit together inside GRB_7_8. They
            ' force all stages and clear CAns, which later disables the prestress controls.
            Case 7, 8
                IsT(6) = True
                IsT(7) = True
                PRAns = True
                IsT(7) = True
                CAns = False
            Case 9
                IsT(8) = True
            Case 10
                IsT(3) = True
            Case 11, 20
                ' This setting does not last, because EfgGroupBox2.Enabled is reassigned further
                ' down and finally set from CAns, which this case makes False.
                EfgGroupBox2.Enabled = False
                CAns = False
                RB_PrestAll.Checked = True
                IsT(9) = True
            Case 12
                IsT(10) = True
            Case 13
                IsT(11) = True
            Case 14
                IsT(4) = True
            Case 15
                IsT(12) = True
                PRAns = True
            Case 16
                IsT(13) = True
            Case 17 'WEDGE
                IsT(14) = True
                RB_PrestAll.Checked = True
            ' Option 18 reuses the soil code group for slope stability, titled by LangNumber (1
            ' gives the Italian text). It hides the "no code" choice and the stage-range inputs,
            ' so only one code case and all stages can be chosen.
            Case 18
                IsT(12) = True
                PRAns = True
                If LangNumber = 1 Then
                    EfgGroup13_SCODES.Text = "Approcci normativi"
                Else
                    EfgGroup13_SCODES.Text = "Slope stability Design Approach"
                End If
                RB_Code_No.Visible = False
                RB_Code_OneCase.Checked = True

                RB_PrestFromTo.Visible = False
                RB_PrestThisStage.Visible = False
                TXT_Pr1.Visible = False
                TXT_Pr2.Visible = False
                Label17.Visible = False
            Case 19
                IsT(15) = True
            Case 21
                IsT(16) = True
            Case 22
                IsT(17) = True
                PRAns = True
                CAns = False
            Case 23
                IsT(18) = True
                PRAns = True
                CAns = False
                ' Lists each layer line as "index: soil name". For an empty LayerLines array the
                ' loop does not run, and setting SelectedIndex to 0 on the empty list throws. That
                ' exception, like a bad soil index, lands in the Catch, which disables the combo.
                Try
                    For i = 0 To DesignSections(nDES).LayerLines.GetUpperBound(0)
                        CBX_LayerLines.Items.Add(CStr(i) + ": " + Soils(DesignSections(nDES).LayerLines(i).Index).Name)
                    Next
                    CBX_LayerLines.Enabled = True
                    CBX_LayerLines.SelectedIndex = 0
                Catch ex As Exception
                    CBX_LayerLines.Enabled = False
                End Try
        End Select
        ' A False PRAns leaves RB_PrestAll as it was; it never unchecks it.
        If PRAns = True Then RB_PrestAll.Checked = PRAns
        EfgGroup0_TrapezoidPressureOptions.Enabled = IsT(0)
        EfgGroup0_TrapezoidPressureOptions.Visible = IsT(0)
        EfgGroup1_PeckFHWA.Enabled = IsT(1)
        EfgGroup1_PeckFHWA.Visible = IsT(1)
        ' Every group is placed at the trapezoid group's location, so they all share one slot and
        ' only the visible one is seen there. The two elastic groups are not moved themselves;
        ' their container GRB_7_8 is moved instead.
        EfgGroup1_PeckFHWA.Location = EfgGroup0_TrapezoidPressureOptions.Location

        EfgGroup3_TwoStepPress.Enabled = IsT(2)
        EfgGroup3_TwoStepPress.Visible = IsT(2)
        EfgGroup3_TwoStepPress.Location = EfgGroup0_TrapezoidPressureOptions.Location

        EfgGroup4_PassiveFS.Enabled = IsT(3)
        EfgGroup4_PassiveFS.Visible = IsT(3)
        EfgGroup4_PassiveFS.Location = EfgGroup0_TrapezoidPressureOptions.Location

        EfgGroup5_UserEQ.Enabled = IsT(4)
        EfgGroup5_UserEQ.Visible = IsT(4)
        EfgGroup5_UserEQ.Location = EfgGroup0_TrapezoidPressureOptions.Location

        EfgGroup6_Settlement.Enabled = IsT(5)
        EfgGroup6_Settlement.Visible = IsT(5)
        EfgGroup6_Settlement.Location = EfgGroup0_TrapezoidPressureOptions.Location
        ' The settlement group is taller than the others, so EfgGroupBox2 and the OK/Cancel
        ' buttons are pushed below it with 5-pixel gaps, and the form is resized to end 50 pixels
        ' below the buttons.
        If IsT(5) = True Then
            EfgGroupBox2.Top = EfgGroup6_Settlement.Location.Y + EfgGroup6_Settlement.Height + 5
            RBTN_OK_.Top = EfgGroupBox2.Top + EfgGroupBox2.Height + 5
            RBTN_Cancel_.Top = RBTN_OK_.Top
            Me.Height = RBTN_Cancel_.Top + RBTN_Cancel_.Height + 50

        End If
        EfgGroup7_ElasticM.Enabled = IsT(6)
        EfgGroup7_ElasticM.Visible = IsT(6)


        EfgGroup8_ParatieElastic.Enabled = IsT(7)
        EfgGroup8_ParatieElastic.Visible = IsT(7)
        GRB_7_8.Visible = IsT(6)
        GRB_7_8.Location = EfgGroup0_TrapezoidPressureOptions.Location

        EfgGroup9_StatisticalOpt.Enabled = IsT(8)
        EfgGroup9_StatisticalOpt.Visible = IsT(8)
        EfgGroup9_StatisticalOpt.Location = EfgGroup0_TrapezoidPressureOptions.Location

        EfgGroup10_Paratie.Enabled = IsT(9)
        EfgGroup10_Paratie.Visible = IsT(9)
        EfgGroup10_Paratie.Location = EfgGroup0_TrapezoidPressureOptions.Location
        ' Appends to whatever the label already holds, so each call on the same form adds another
        ' " (unit)" suffix.
        LAB_Delta.Text = LAB_Delta.Text + " (" + GeneralInfo.UnitL + ")"
        EfgGroupBox2.Enabled = False
        ' For the Paratie group the box and buttons move 10 pixels below it, but the form height
        ' is left unchanged here.
        If IsT(9) = True Then

            EfgGroupBox2.Top = EfgGroup10_Paratie.Top + 10 + EfgGroup10_Paratie.Height
            RBTN_OK_.Top = EfgGroupBox2.Top + EfgGroupBox2.Height + 10
            RBTN_Cancel_.Top = RBTN_OK_.Top
        End If


        EfgGroup11_Caquot.Enabled = IsT(10)
        EfgGroup11_Caquot.Visible = IsT(10)
        EfgGroup11_Caquot.Location = EfgGroup0_TrapezoidPressureOptions.Location

        EfgGroup12_Kp.Enabled = IsT(11)
        EfgGroup12_Kp.Visible = IsT(11)
        EfgGroup12_Kp.Location = EfgGroup0_TrapezoidPressureOptions.Location

        EfgGroup13_SCODES.Enabled = IsT(12)
        EfgGroup13_SCODES.Visible = IsT(12)
        EfgGroup13_SCODES.Location = EfgGroup0_TrapezoidPressureOptions.Location


        EFGgroup14_PassiveLimit.Enabled = IsT(13)
        EFGgroup14_PassiveLimit.Visible = IsT(13)
        EFGgroup14_PassiveLimit.Location = EfgGroup0_TrapezoidPressureOptions.Location

        GRB_15_Wedge.Enabled = IsT(14)
        GRB_15_Wedge.Visible = IsT(14)
        GRB_15_Wedge.Location = EfgGroup0_TrapezoidPressureOptions.Location

        Group_Basal.Enabled = IsT(15)
        Group_Basal.Visible = IsT(15)
        Group_Basal.Location = EfgGroup0_TrapezoidPressureOptions.Location

        GRB16_ToeFS.Enabled = IsT(16)
        GRB16_ToeFS.Visible = IsT(16)
        GRB16_ToeFS.Location = EfgGroup0_TrapezoidPressureOptions.Location

        GRB17_AdvancedNL.Enabled = IsT(17)
        GRB17_AdvancedNL.Visible = IsT(17)
        GRB17_AdvancedNL.Location = EfgGroup0_TrapezoidPressureOptions.Location

        GRB18.Enabled = IsT(18)
        GRB18.Visible = IsT(18)
        GRB18.Location = EfgGroup0_TrapezoidPressureOptions.Location



        ' These statistical and Paratie values are loaded whatever option is shown, so hidden
        ' controls still carry the section's current settings.
        TXT_STAT_nIter.Text = DesignSections(nDES).STAT_nITER
        TXT_Confidence.Text = DesignSections(nDES).STAT_Confidence
        CHK_STAT_AutoSTRConfidence.Checked = DesignSections(nDES).STAT_AutoSTRconfidence
        TXT_Paratie_Niter.Text = DesignSections(nDES).PARATIE_Iterations
        TXT_Delta.Text = DesignSections(nDES).PARATIE_Mesh
        CHK_ControlESP.Checked = DesignSections(nDES).ControlESP

        ' The drive flags are applied in this order, and a later flag overrides an earlier one.
        ' For example, if Drive_KaTrapezoid and Drive_Peck are both set, the Peck block disables
        ' the three trapezoid boxes again.
        If MyST.Drive_Ka = True Then
            TXT_KaTrapezoid.Enabled = False
            TXT_HtriangKa.Enabled = False
            TXT_HtriangBot.Enabled = False
        End If
        If MyST.Drive_Ko = True Then
            TXT_KaTrapezoid.Enabled = False
            TXT_HtriangKa.Enabled = False
            TXT_HtriangBot.Enabled = False
        End If
        If MyST.Drive_KaTrapezoid = True Then
            TXT_KaTrapezoid.Enabled = True
            TXT_HtriangKa.Enabled = True
            TXT_HtriangBot.Enabled = True
        End If

        If MyST.Drive_TwoStep_Rect = True Then
            TXT_KaTrapezoid.Enabled = False
            TXT_HtriangKa.Enabled = False
            TXT_HtriangBot.Enabled = False
        End If
        If MyST.Drive_Peck = True Then
            TXT_KaTrapezoid.Enabled = False
            TXT_mClays.Enabled = True
            TXT_HtriangKa.Enabled = False
            TXT_HtriangBot.Enabled = False

            Label5.Visible = False
            TXT_KaTrapezoid2.Visible = False
        End If
        If MyST.Drive_Custom = True Then
            TXT_KaTrapezoid.Enabled = False
            TXT_HtriangKa.Enabled = False
            TXT_HtriangBot.Enabled = False
        End If
        ' FHWA retitles the shared Peck/FHWA group, hides the triangle-height inputs and their
        ' labels, and shows the FHWA note instead.
        If MyST.Drive_FHWA Then
            EfgGroup1_PeckFHWA.Text = "FHWA - Pressure Options"
            TXT_mClays.Enabled = True
            TXT_KaTrapezoid2.Enabled = True
            TXT_HtriangKa.Enabled = False
            TXT_HtriangBot.Enabled = False

            TXT_HtriangKa.Visible = False
            TXT_HtriangBot.Visible = False
            Label2.Visible = False
            Label3.Visible = False
            LAB_FHWAnote.Visible = True

        End If
        ' Both Ka multiplier boxes show the same stage value, whichever of them is visible.
        TXT_KaTrapezoid.Text = MyST.Drive_Ka_Mult
        TXT_KaTrapezoid2.Text = MyST.Drive_Ka_Mult
        TXT_mClays.Text = MyST.mClay
        TXT_HtriangKa.Text = MyST.Drive_Ka_Htri
        TXT_HtriangBot.Text = MyST.Drive_Ka_HtriBot

        TXT_Drive_TwoStep_RM1.Text = MyST.Drive_TwoStep_RM1
        TXT_Drive_TwoStep_RM2.Text = MyST.Drive_TwoStep_RM2
        CHK_Use50PercentLimit.Checked = MyST.Use50PerCentLimitStiffProfiles


        If MyST.Drive_Zero_BelowSubgrade Then
        End If
        If MyST.Drive_ForceKaBelowSubgrade Then
        End If
        If MyST.Resist_Ko Then
        End If
        If MyST.Resist_Ko Then
        End If
        ' Resist_Ko_Custom and Resist_KpMult switch between the Ko multiplier input and the Kp
        ' divisor input. If both are set, the Kp block runs second and its layout wins.
        If MyST.Resist_Ko_Custom Then

            TXT_KoPass.Enabled = True
            TXT_KpDiv.Enabled = False

            TXT_KoPass.Visible = True
            TXT_KpDiv.Visible = False
            LAB_KoMult.Visible = True
            LAB_KpFS.Visible = False

            TXT_KoPass.Text = MyST.Resist_Ko_M

        End If
        If MyST.Resist_KpMult Then

            TXT_KoPass.Enabled = False
            TXT_KpDiv.Enabled = True

            TXT_KoPass.Visible = False
            TXT_KpDiv.Visible = True
            LAB_KoMult.Visible = False
            LAB_KpFS.Visible = True

            TXT_KpDiv.Text = MyST.Resist_KpDIV
        End If
        If MyST.FixedEarth Then
        End If
        If MyST.FreeEarth Then
        End If

        If MyST.Multi_Auto = True Then
        End If
        If MyST.Multi_Fixed = True Then
        End If
        If MyST.Mutli_PreviousDx Then
        End If
        If MyST.Multi_DistributeF Then
        End If


        TXT_EQ_Ptop.Text = MyST.EQ_Utop
        TXT_EQ_Pbot.Text = MyST.EQ_Ubot
        TXT_EQ_Ztop.Text = MyST.EQ_Ztop
        TXT_EQ_Zbot.Text = MyST.EQ_Zbot
        TXT_EQ_Ru.Text = MyST.EQ_Ru

        ' An EQ_kFlag other than 0 or 1 leaves both permeability radio buttons unchanged.
        If MyST.EQ_kFlag = 1 Then
            RB_EQ_Pervious.Checked = True
        ElseIf MyST.EQ_kFlag = 0 Then
            RB_EQ_Impervious.Checked = True
        End If
        ' For option 5 the excess pore pressure inputs are shown only when the section's first
        ' stage, Stages(0), uses springs.
        If OptionSelect1 = 5 Then

            LAB_EQ_BEF2.Visible = DesignSections(nDES).Stages(0).UseSprings
            LAB_EQ_ExcessRu.Visible = DesignSections(nDES).Stages(0).UseSprings
            TXT_EQ_Ru.Visible = DesignSections(nDES).Stages(0).UseSprings
            RB_EQ_Impervious.Visible = DesignSections(nDES).Stages(0).UseSprings
            RB_EQ_Pervious.Visible = DesignSections(nDES).Stages(0).UseSprings
            EfgGroup5_UserEQ.Text = "Elastoplastic Seismic Options"
            If LangNumber = 1 Then EfgGroup5_UserEQ.Text = "Opzioni Sismiche Elastoplastiche"
        End If
        If OptionSelect1 = 12 Then
            CHK_KpCaquotEquation.Checked = MyST.Resist_CaquotEquation
        End If
        ' Without wall friction (UseWallFRP False) only Rankine is selected. With friction, Caquot
        ' takes precedence over Lancellotta, and Coulomb is the fallback when neither is set.
        If OptionSelect1 = 13 Then
            If MyST.UseWallFRP = False Then

                RB_Kp_Rankine.Checked = True

            Else

                If MyST.Resist_UseCaquot Then
                    RB_KpCaquot.Checked = True
                ElseIf MyST.Resist_UseLancellotta Then
                    RB_Kp_Lancelotta.Checked = True
                Else
                    RB_Kp_Coulomb.Checked = True
                End If
            End If
        End If

        ' The stage list is filled as "index: name". A stored stage number outside the list makes
        ' the SelectedIndex assignment throw, and the empty Catch then leaves the list filled with
        ' no stored selection applied.
        If OptionSelect1 = 11 Then
            TXT_Delta.Text = DesignSections(nDES).PARATIE_Mesh
            TXT_Paratie_Niter.Text = DesignSections(nDES).PARATIE_Iterations
            CHK_SolveUntilStage.Checked = DesignSections(nDES).OptionSolveUntilStage
            Try
                For i = 0 To DesignSections(nDES).Stages.GetUpperBound(0)
                    CBX_SolveUntilStage.Items.Add(CStr(i) + ": " + DesignSections(nDES).Stages(i).Name)
                Next
                CBX_SolveUntilStage.SelectedIndex = DesignSections(nDES).OptionSolveUntilStageNumber
            Catch ex As Exception
            End Try
            Try
                CHK_UserDrivingSide.Checked = DesignSections(nDES).UserDrivingSide
                ' ProblemType is used as an index into the combo's items. If it is out of range
                ' the lookup throws, and the SelectedIndex line after it is skipped as well.
                CBX_ProblemType.Text = CBX_ProblemType.Items.Item(DesignSections(nDES).ProblemType).ToString
                CBX_ProblemType.SelectedIndex = DesignSections(nDES).ProblemType
            Catch ex As Exception
            End Try
        End If

        ' Soil code names are appended to CBX_SoilCode each time this runs. The radio choice
        ' follows a precedence: multiple codes first, then a single code when SoilCode_Use is set,
        ' otherwise none.
        If OptionSelect1 = 15 Then
            For i = 0 To SoilCodes.GetUpperBound(0)
                CBX_SoilCode.Items.Add(SoilCodes(i).Name)
            Next
            CBX_SoilCode.SelectedIndex = 0

            CBX_SoilCode.SelectedIndex = MyST.SoilCode_Index
            CBX_SoilCodeCase.SelectedIndex = MyST.SoilCode_Case
            If MyST.UseMultipleCodes Then
                RB_Code_Multi.Checked = True
            Else
                If MyST.SoilCode_Use Then
                    RB_Code_OneCase.Checked = True
                Else
                    RB_Code_No.Checked = True
                End If
            End If

        End If

        ' Slope stability takes its code index and case from the section's first slope record,
        ' SlopeSR(0), not from the stage, and hides the multiple-code choice.
        If OptionSelect1 = 18 Then
            For i = 0 To SoilCodes.GetUpperBound(0)
                CBX_SoilCode.Items.Add(SoilCodes(i).Name)
            Next
            CBX_SoilCode.SelectedIndex = 0
            CBX_SoilCode.SelectedIndex = DesignSections(nDES).SlopeSR(0).SoilCode_Index
            CBX_SoilCodeCase.SelectedIndex = DesignSections(nDES).SlopeSR(0).SoilCode_Case
            RB_Code_Multi.Visible = False
        End If

        ' Loaded for every option, not only for the Paratie ones.
        CHK_UseActualKaKp.Checked = DesignSections(nDES).UseActualKpEquationsInParatie

        If OptionSelect1 = 16 Then

            CHK_LimitPassive.Checked = MyST.UseMaxPassivePressure
            TXT_PassiveMaxPressure.Text = MyST.PassiveMaxPressure

        End If
        If OptionSelect1 = 17 Then

            CHK_ForceWedge.Checked = MyST.Wedge_ForcePAS
            CHK_Wedge_ACT.Checked = MyST.Wedge_ForceACT
            CHK_OptimizeWedge.Checked = MyST.UseWedgeOptimization

            TXT_WactMAX.Text = MyST.Wedge_ACTmax

            TXT_WactMIN.Text = MyST.Wedge_ACTmin
            TXT_WpassMax.Text = MyST.Wedge_PASmax

            TXT_WpassMIN.Text = MyST.Wedge_PASmin
        End If

        If OptionSelect1 = 19 Then
            CHK_BasalFS.Checked = MyST.Calculate_BasalFS
            CHK_Clough.Checked = MyST.Clough_Calculate
        End If

        ' Option 20 reuses the Paratie group as a panel for choosing excavation sides. It hides
        ' the mesh, iteration, stage and K-equation controls and leaves only the driving-side
        ' check and the problem type.
        If OptionSelect1 = 20 Then

            EfgGroup10_Paratie.Text = "Select excavation sides"
            If LangNumber = 1 Then EfgGroup10_Paratie.Text = "Tipologia problema - Opzioni"
            TXT_Delta.Visible = False
            TXT_Paratie_Niter.Visible = False
            CHK_SolveUntilStage.Visible = False
            Label13.Visible = False
            Label17.Visible = False
            Label15.Visible = False
            LAB_Delta.Visible = False
            CHK_ControlESP.Visible = False
            CHK_UseActualKaKp.Visible = False
            CBX_SolveUntilStage.Visible = False
            Try
                CHK_UserDrivingSide.Checked = DesignSections(nDES).UserDrivingSide
                CBX_ProblemType.Text = CBX_ProblemType.Items.Item(DesignSections(nDES).ProblemType).ToString
                CBX_ProblemType.SelectedIndex = DesignSections(nDES).ProblemType
            Catch ex As Exception
            End Try
        End If

        If OptionSelect1 = 21 Then

            CHK_Toe_UseFSpass.Checked = MyST.Use_FS_PAS
            CHK_Toe_UseFSrot.Checked = MyST.Use_FS_ROT
            CHK_Toe_UseLength.Checked = MyST.Use_FS_Embed

        End If

        If OptionSelect1 = 22 Then

            ' The check box takes OptionNoTension exactly as stored, with no inversion.
            CHK_AllowTension.Checked = DesignSections(nDES).OptionNoTension

        End If

        ' Settlement, strip and elastic-load values are filled for every option, whichever group
        ' is visible.
        CHK_SETTL_SpringClough.Checked = MyST.SETTL_Spring_Clough
        CHK_SupportsArePermanent.Checked = MyST.SETTL_SupportsArePermanent
        TXT_SETTL_nD.Text = MyST.SETTL_nD
        TXT_SETTL_DcminF.Text = MyST.SETTL_DcminF
        TXT_SETTL_DsF.Text = MyST.SETTL_DsF
        TXT_SETTL_iFP.Text = MyST.SETTL_iFP
        SETTL_RAT_CANT.Text = MyST.SETTL_RAT_CANT
        SETTL_RAT_SUP_INPLACE.Text = MyST.SETTL_RAT_SUP_INPLACE
        SETTL_RAT_SUP_REMOVED.Text = MyST.SETTL_RAT_SUP_REMOVED

        CHK_STRIP_Paratie.Checked = MyST.STRIP_UseParatie
        TXT_STRIP_BETA.Text = MyST.STRIP_BETA

        TXT_mElastic.Text = MyST.mElasticLoads

        CHK_UseWallRigidity.Checked = MyST.UseElasticityRigidityEquations
        ' Applied last, so CAns overrides every earlier Enabled setting of these controls. Options
        ' 7, 8, 11, 20, 22 and 23 leave them disabled, and all other options leave them enabled.
        RB_PrestAll.Enabled = CAns
        RB_PrestFromTo.Enabled = CAns
        TXT_Pr1.Enabled = CAns
        TXT_Pr2.Enabled = CAns
        EfgGroupBox2.Enabled = CAns

    End Sub
#Region "Validate Format"

    ''' <summary>
    ''' Checks run in order: empty text gives "This is a required field", non-numeric text gives
    ''' "Enter a numeric value", and a value below zero gives "Enter a positive value". Zero passes.
    ''' A single space has length 1 and fails IsNumeric, so it gets the numeric message rather than
    ''' the required one. sender is late-bound, so its Text is resolved at run time.
    ''' </summary>
    Private Sub ValidatePositiveNumber(sender As Object)
        If (sender.Text.Length = 0) Then
            Throw New Exception("This is a required field")
        Else
            Dim Result As Double
            Dim Value As String = sender.Text
            Dim isnum As Boolean = IsNumeric(Value)
            If Not isnum Then
                Throw New Exception("Enter a numeric value")
            Else
                If isnum Then

                    ' CDbl converts the text without rounding, so any value below zero fails the
                    ' sign test.
                    Result = CDbl(sender.Text)
                    If Result < 0 Then
                        Throw New Exception("Enter a positive value")
                    End If
                End If
            End If
        End If
    End Sub

    ''' <summary>
    ''' Unlike ValidatePositiveNumber, empty input is accepted: the box is filled with "0". Negative
    ''' numbers pass. Only non-numeric text throws, and the caller must handle that exception.
    ''' </summary>
    Private Sub ValidateNumber(sender As Object)
        If (sender.Text.Length = 0) Then

            sender.Text = "0"
        Else
            Dim Value As String = sender.Text
            Dim isnum As Boolean = IsNumeric(Value)
            If Not isnum Then
                Throw New Exception("Enter a numeric value")
            End If
        End If
    End Sub
#End Region
#End Region
End Class
