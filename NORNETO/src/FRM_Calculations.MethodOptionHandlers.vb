' Event handlers for the calculation options form that keep method-specific inputs enabled or
' disabled to match the selected radio buttons and checkboxes, and keep related checkboxes
' consistent with each other. Most radio handlers act only when their sender becomes checked and
' leave the unchecking case to whichever sibling becomes checked. Option Strict Off lets them read
' sender.Checked through late binding. Two buttons open dialogs. One edits custom pressures for
' the current design section. The other copies the soil-code lists SL1 and LC1 into parallel
' arrays, passes them to FRM_SoilCodes, and writes them back only when Accpt comes back True.
Option Strict Off
Option Explicit On
Partial Public Class FRM_Calculations
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Active drive pressure disables all six method-specific boxes, including both two-step
    ''' ratios; nothing is done when this option is unchecked.
    ''' </summary>
    Private Sub RB_ActiveDrive_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' Checked is resolved at run time, so sender must be a control that exposes a Checked
        ' property.
        If sender.Checked = True Then
            TXT_HtriangKa.Enabled = False
            TXT_HtriangBot.Enabled = False
            TXT_KaTrapezoid.Enabled = False
            TXT_mClays.Enabled = False
            TXT_Drive_TwoStep_RM1.Enabled = False
            TXT_Drive_TwoStep_RM2.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Two-step drive enables only the RM1 and RM2 ratio boxes; the triangle, trapezoid and clay
    ''' inputs stay disabled.
    ''' </summary>
    Private Sub RB_Drive_TwoStep_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB_Drive_TwoStep.CheckedChanged
        If sender.Checked = True Then
            TXT_HtriangKa.Enabled = False
            TXT_HtriangBot.Enabled = False
            TXT_KaTrapezoid.Enabled = False
            TXT_mClays.Enabled = False
            TXT_Drive_TwoStep_RM1.Enabled = True
            TXT_Drive_TwoStep_RM2.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' User-defined pressures disable the same six boxes as the active drive option.
    ''' </summary>
    Private Sub RB_DR_User_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB_DR_User.CheckedChanged
        If sender.Checked = True Then
            TXT_HtriangKa.Enabled = False
            TXT_HtriangBot.Enabled = False
            TXT_KaTrapezoid.Enabled = False
            TXT_mClays.Enabled = False

            TXT_Drive_TwoStep_RM1.Enabled = False
            TXT_Drive_TwoStep_RM2.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Zero-below and Ka-below are kept mutually exclusive. Unchecking the other box fires its
    ''' handler, which does nothing because it acts only on True, so the two handlers cannot loop.
    ''' </summary>
    Private Sub CHK_DR_ZeroBelowSub_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHK_DR_ZeroBelowSub.CheckedChanged
        If sender.checked = True Then
            CHK_DR_KaBelowSub.Checked = False
        End If
    End Sub


    Private Sub CHK_DR_KaBelowSub_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHK_DR_KaBelowSub.CheckedChanged
        If sender.checked = True Then
            CHK_DR_ZeroBelowSub.Checked = False

        End If
    End Sub
    ''' <summary>
    ''' Passive and default Ko both disable both custom inputs, so neither custom value is editable
    ''' under these options.
    ''' </summary>
    Private Sub RB_Passive_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If sender.Checked = True Then
            TXT_KoPass.Enabled = False
            TXT_KpDIV.Enabled = False
        End If
    End Sub

    Private Sub RB_KoPass_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If sender.Checked = True Then
            TXT_KoPass.Enabled = False
            TXT_KpDIV.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Custom Ko enables only its own value box and disables the Kp divisor box.
    ''' </summary>
    Private Sub RB_KoPassCustom_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        If sender.Checked = True Then
            TXT_KoPass.Enabled = True
            TXT_KpDIV.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Selecting the Kp divisor option enables only the divisor box.
    ''' </summary>
    Private Sub RB_KpDIV_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB_KpDIV.CheckedChanged
        If sender.Checked = True Then
            TXT_KoPass.Enabled = False
            TXT_KpDIV.Enabled = True
        End If
    End Sub

    ''' <summary>
    ''' Both seismic group boxes always follow the checkbox together.
    ''' </summary>
    Private Sub CHK_UseSeismic_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHK_UseSeismic.CheckedChanged
        If CHK_UseSeismic.Checked = True Then
            GRP_Seismic_2.Enabled = True
            GRB_Seismic_1.Enabled = True
        Else
            GRP_Seismic_2.Enabled = False
            GRB_Seismic_1.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' This also runs when RB_EQ_2 is unchecked, so the building-code list is disabled whenever
    ''' another earthquake option is taken.
    ''' </summary>
    Private Sub RB_EQ_2_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB_EQ_2.CheckedChanged
        If RB_EQ_2.Checked = True Then
            LST_EQ_BldgCode.Enabled = True
        Else
            LST_EQ_BldgCode.Enabled = False
        End If
    End Sub
    ''' <summary>
    ''' The picture box follows the rotation checkbox.
    ''' </summary>
    Private Sub CHK_FS_ROT_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHK_FS_ROT.CheckedChanged
        If CHK_FS_ROT.Checked = True Then
            PBX_FS_ROT.Enabled = True
        Else
            PBX_FS_ROT.Enabled = False
        End If
        ' At least one of the rotation and passive checks must stay on. Example: the user unchecks
        ' rotation while passive is off. Rotation is set back to True, which re-enters this
        ' handler with Checked True and re-enables the picture box.
        If CHK_FS_PAS.Checked = False Then
            If CHK_FS_ROT.Checked = False Then
                CHK_FS_ROT.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' This mirrors the rotation handler. Unchecking passive while rotation is off forces passive
    ''' back on.
    ''' </summary>
    Private Sub CHK_FS_PAS_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHK_FS_PAS.CheckedChanged
        If CHK_FS_PAS.Checked = True Then
            PBX_FS_PAS.Enabled = True
        Else
            PBX_FS_PAS.Enabled = False
        End If
        If CHK_FS_ROT.Checked = False Then
            If CHK_FS_PAS.Checked = False Then
                CHK_FS_PAS.Checked = True
            End If
        End If
    End Sub

    ''' <summary>
    ''' The toe dead-load and factor-of-safety boxes are editable only while the toe reduction is
    ''' checked.
    ''' </summary>
    Private Sub CHK_RED_ToeFS_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHK_RED_ToeFS.CheckedChanged
        If sender.checked = True Then
            TXT_RED_Toe_DL.Enabled = True
            TXT_RED_Toe_FS.Enabled = True
        Else
            TXT_RED_Toe_DL.Enabled = False
            TXT_RED_Toe_FS.Enabled = False
        End If
    End Sub

    Private Sub BTN_DR_UserDefine_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTN_DR_UserDefine.Click
        ' The dialog receives 1 when EditRight1 is True and 0 otherwise.
        Dim i As Integer = 0
        If EditRight1 = True Then
            i = 1
        End If
        ' The dialog is built for the current section's active stage and disposed as soon as its
        ' constructor returns.
        Dim FRM As New FRM_CustomPressures(DesignSections(nDesignSection).StageCur, nDesignSection, i)
        FRM.Dispose()
    End Sub

    ''' <summary>
    ''' Rebuilds the case list from the cases of the selected soil code and selects the first case.
    ''' </summary>
    Private Sub CBX_SoilCode_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CBX_SoilCode.SelectedIndexChanged

        Dim i As Integer
        Dim sc As Integer = CBX_SoilCode.SelectedIndex
        ' Failures are swallowed. A SelectedIndex of -1 makes SoilCodes(sc) throw. A code with an
        ' empty case array adds nothing, and then setting SelectedIndex to 0 throws. Either way,
        ' the case list is left cleared.
        Try
            CBX_SoilCodeCase.Items.Clear()
            For i = 0 To SoilCodes(sc).S.GetUpperBound(0)
                CBX_SoilCodeCase.Items.Add(SoilCodes(sc).S(i).Name)
            Next
            CBX_SoilCodeCase.SelectedIndex = 0
        Catch EX As Exception
            'Limits or something off
        End Try

    End Sub

    Private Sub CHK_EstClough_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHK_EstClough.CheckedChanged
        If CHK_EstClough.Checked = True Then
            CHK_CloughFactors.Enabled = True
        Else
            CHK_CloughFactors.Enabled = False
        End If
    End Sub
    Private Sub RB_EQ3_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles RB_EQ3.CheckedChanged
        If RB_EQ3.Checked = True Then
            GroupBox11.Enabled = True
        Else
            GroupBox11.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' The warning appears only when the box is turned on for a section whose stored STAT_Use is
    ''' still False. Loading a section that already uses it does not warn.
    ''' </summary>
    Private Sub CHK_Stat_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHK_Stat.CheckedChanged
        If CHK_Stat.Checked = True Then
            If DesignSections(nDesignSection).STAT_Use = False Then
                Dim STR As String = "Calculation time will be longer if Propabilistic Analysis is used."
                MsgBox(STR, MsgBoxStyle.OkOnly, "DEEP: Warning")
            End If
        End If
    End Sub

    ''' <summary>
    ''' Multiple codes and a single soil code are exclusive. Clearing CHK_UseSoilCode here fires its
    ''' handler, which acts only on True, so the two handlers do not loop.
    ''' </summary>
    Private Sub CHK_UseMultipleCodes_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHK_UseMultipleCodes.CheckedChanged
        If CHK_UseMultipleCodes.Checked = True Then
            CBX_SoilCode.Enabled = False
            CBX_SoilCodeCase.Enabled = False
            BTN_MultipleCodes.Enabled = True
            CHK_UseSoilCode.Checked = False
        Else
            CBX_SoilCode.Enabled = True
            CBX_SoilCodeCase.Enabled = True
            BTN_MultipleCodes.Enabled = False
        End If
    End Sub

    Private Sub BTN_MultipleCodes_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles BTN_MultipleCodes.Click
        Dim i As Integer
        Dim N As Integer
        ' The flags are copied into UseCode1 so the dialog edits a copy; LC1 changes only if the
        ' result is accepted.
        N = LC1.GetUpperBound(0)
        Dim UseCode1(N) As Boolean
        For i = 0 To N
            UseCode1(i) = LC1(i)
        Next
        ' All the factor arrays are sized from SL1, e.g. three soil entries give N = 2 and arrays
        ' of three elements.
        N = SL1.GetUpperBound(0)
        Dim SName1(N) As String
        Dim SCName1(N) As String
        Dim FR(N) As Double
        Dim C(N) As Double
        Dim SU(N) As Double
        Dim WA(N) As Double
        Dim AT(N) As Double
        Dim AP(N) As Double
        Dim LV(N) As Double
        Dim LP(N) As Double
        Dim EQ(N) As Double
        Dim gDSTAB(N) As Double
        Dim gSTAB(N) As Double
        Dim RES(N) As Double
        Dim DR(N) As Double
        Dim WaterDR(N) As Double
        Dim WaterRES(N) As Double
        Dim HYDgDST(N) As Double
        Dim HYDgSTAB(N) As Double
        Dim UseGlobalMultiplierInParatie(N) As Boolean
        Dim Accpt As Boolean = False

        For i = 0 To N
            SName1(i) = SL1(i).Name
            ' Only the first case S(0) of each entry is passed to the dialog.
            SCName1(i) = SL1(i).S(0).Name
            FR(i) = SL1(i).S(0).F_Fr
            C(i) = SL1(i).S(0).F_C
            SU(i) = SL1(i).S(0).F_Su
            WA(i) = SL1(i).S(0).F_Wall
            AT(i) = SL1(i).S(0).F_ANCH_T
            AP(i) = SL1(i).S(0).F_ANCH_P
            LV(i) = SL1(i).S(0).F_LV
            LP(i) = SL1(i).S(0).F_LP
            EQ(i) = SL1(i).S(0).F_EQ
            gDSTAB(i) = SL1(i).S(0).F_gDSTAB
            gSTAB(i) = SL1(i).S(0).F_gSTAB
            RES(i) = SL1(i).S(0).F_RES
            DR(i) = SL1(i).S(0).F_DriveEarth
            WaterDR(i) = SL1(i).S(0).F_WaterDR
            WaterRES(i) = SL1(i).S(0).F_WaterRES
            HYDgDST(i) = SL1(i).S(0).F_HYDgDST
            HYDgSTAB(i) = SL1(i).S(0).F_HYDgSTAB
            UseGlobalMultiplierInParatie(i) = SL1(i).S(0).UseGlobalMultiplierInParatie
        Next

        ' Arguments are positional and their order differs from the declarations (gSTAB before
        ' gDSTAB, DR near the end), so it must match the FRM_SoilCodes constructor exactly.
        Dim FR1 As New FRM_SoilCodes(UseCode1, SName1, SCName1, FR, C, SU, WA, AT, AP, LV, LP, EQ, Accpt, gSTAB, gDSTAB, RES, WaterDR, WaterRES, HYDgSTAB, HYDgDST, DR, UseGlobalMultiplierInParatie)
        If Accpt = True Then
            ' N is read again from SName1 so the rebuilt arrays match SName1's length after the
            ' dialog. The loop also indexes UseCode1 and every factor array with the same i, so
            ' each must be at least that long.
            N = SName1.GetUpperBound(0)
            ' ReDim without Preserve discards every previous entry, including any cases beyond
            ' S(0), so each rebuilt entry holds only the single case set below.
            ReDim SL1(N)
            ReDim LC1(N)
            For i = 0 To N
                ' Gives each rebuilt entry a one-element case array before its fields are filled.
                ReDim Preserve SL1(i).S(0)
                LC1(i) = UseCode1(i)
                SL1(i).Name = SName1(i)
                SL1(i).S(0).Name = SCName1(i)
                SL1(i).S(0).F_ANCH_P = AP(i)
                SL1(i).S(0).F_ANCH_T = AT(i)
                SL1(i).S(0).F_C = C(i)
                SL1(i).S(0).F_EQ = EQ(i)
                SL1(i).S(0).F_Fr = FR(i)
                SL1(i).S(0).F_LP = LP(i)
                SL1(i).S(0).F_LV = LV(i)
                SL1(i).S(0).F_Su = SU(i)
                SL1(i).S(0).F_Wall = WA(i)
                SL1(i).S(0).F_gDSTAB = gDSTAB(i)
                SL1(i).S(0).F_gSTAB = gSTAB(i)
                SL1(i).S(0).F_RES = RES(i)
                SL1(i).S(0).F_DriveEarth = DR(i)
                SL1(i).S(0).F_WaterDR = WaterDR(i)
                SL1(i).S(0).F_WaterRES = WaterRES(i)
                SL1(i).S(0).F_HYDgDST = HYDgDST(i)
                SL1(i).S(0).F_HYDgSTAB = HYDgSTAB(i)
                SL1(i).S(0).UseGlobalMultiplierInParatie = UseGlobalMultiplierInParatie(i)
            Next
        End If

        ' Any exception from disposing the dialog is ignored.
        Try
            FR1.Dispose()
        Catch
        End Try

    End Sub

    ''' <summary>
    ''' Checking a single soil code clears the multiple-codes option, whose handler then re-enables
    ''' both soil-code combo boxes.
    ''' </summary>
    Private Sub CHK_UseSoilCode_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHK_UseSoilCode.CheckedChanged
        If CHK_UseSoilCode.Checked = True Then
            CHK_UseMultipleCodes.Checked = False
        End If
    End Sub

    Private Sub Enable2008()
        ' When the flag is False, settlement calculation is unchecked and the option controls and
        ' group boxes below are locked.
        If Enable2008Parameters = False Then
            CHK_SETTL_Calc.Checked = False
            CHK_CloughFactors.Enabled = False
            CHK_UseMultipleCodes.Enabled = False
            CHK_Stat.Enabled = False
            GroupBox10.Enabled = False
            GroupBox13.Enabled = False
        End If
    End Sub

    Private Sub CHK_SoilSpring_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles CHK_SoilSpring.CheckedChanged
        ' If soil springs are off and conventional is not selected, conventional is forced on, so
        ' one of the two analysis modes is always active.
        If CHK_SoilSpring.Checked = False And RB_Conventional.Checked = False Then RB_Conventional.Checked = True
    End Sub

    Private Sub RB_Conventional_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs)
        ' The same rule is applied from the conventional option's side.
        If CHK_SoilSpring.Checked = False And RB_Conventional.Checked = False Then RB_Conventional.Checked = True
    End Sub

    Private Sub InitFormLocale()
        ' Localization is delegated to the shared module, which receives this form instance.
        Call MOD_Localization.InitFormLocale(Me)
    End Sub    'InitFormLocale

End Class
