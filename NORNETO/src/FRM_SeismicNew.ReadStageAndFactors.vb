Partial Public Class FRM_SeismicNew
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Starts at -2 rather than -1 because SelectedIndex is -1 when nothing is selected, so the
    ''' first change event always passes the guard in LST_EQ_Code_SelectedIndexChanged, even with no
    ''' selection.
    ''' </summary>
    Dim LastCodeIndex As Integer = -2

    ''' <summary>
    ''' Reads the form into stage MyN: of the left wall (Stages), of the right wall (StagesR) when
    ''' EditRight, or of both walls when EditBoth.
    ''' </summary>
    Private Sub GetCalcData(ByVal MyN As Integer, ByVal EditRight As Boolean, ByVal EditBoth As Boolean, ByRef DS As DesignSection)
        ' In both-walls mode the left stage is written first. A failure on StagesR(MyN), such as a
        ' missing right-wall stage, is swallowed, and the left stage keeps its new values.
        If EditBoth Then
            GetStageEQ(DS.Stages(MyN))
            Try
                GetStageEQ(DS.StagesR(MyN))
            Catch ex As Exception
            End Try
        ElseIf EditRight Then
            GetStageEQ(DS.StagesR(MyN))
        Else
            GetStageEQ(DS.Stages(MyN))
        End If
    End Sub

    ''' <summary>
    ''' The reverse of Update_CalcForm.
    ''' </summary>
    Private Sub GetStageEQ(ByRef MyST As Stage)
        ' Each CDbl throws on non-numeric text. Fields assigned before the failing box keep their
        ' new values and later fields keep their old ones. The constructor's Try swallows the
        ' exception.
        MyST.EQ_Use = CH_UseEQ.Checked
        MyST.EQ_Utop = CDbl(TXT_EQ_Ptop.Text)
        MyST.EQ_Ubot = CDbl(TXT_EQ_Pbot.Text)
        MyST.EQ_Ztop = CDbl(TXT_EQ_Ztop.Text)
        MyST.EQ_Zbot = CDbl(TXT_EQ_Zbot.Text)
        MyST.EQ_Ru = CDbl(TXT_EQ_Ru.Text)
        ' If none of the three water buttons is checked, EQ_kFlag keeps its previous value.
        If RB_EQ_Pervious.Checked Then
            MyST.EQ_kFlag = 1
        ElseIf RB_EQ_Impervious.Checked Then
            MyST.EQ_kFlag = 0
        ElseIf RB_EQwatAuto.Checked Then
            MyST.EQ_kFlag = -1
        End If

        MyST.EQ_ax = CDbl(TXT_Ax.Text)
        MyST.EQ_ay = CDbl(TXT_Ay.Text)
        MyST.EQ_B = CDbl(TXT_EQ_B.Text)
        MyST.EQ_aHbase = CDbl(TXT_AxBase.Text)
        MyST.EQ_S = CDbl(TXT_EQ_S.Text)
        MyST.EQ_Gamma = CDbl(TXT_EQ_I.Text)
        MyST.EQ_R = CDbl(TXT_EQ_R.Text)
        MyST.EQ_St = CDbl(TXT_EQ_St.Text)
        MyST.EQ_DXallowDes = CDbl(TXT_EQ_Dx.Text)
        MyST.EQ_aMax = CDbl(TXT_aMax.Text)
        MyST.EQ_vMax = CDbl(TXT_Vmax.Text)
        MyST.EQ_VmaxByAmax = CDbl(TXT_VmaxByAmax.Text)

        MyST.EQ_Hexc = RB_EQtoHexc.Checked
        ' These are separate Ifs, not ElseIf. If several buttons were checked the last one wins,
        ' and if none is checked EQ_Method is unchanged. The R method below works the same way.
        If RB_Semirigid.Checked Then MyST.EQ_Method = 0
        If RB_RichardsShi.Checked Then MyST.EQ_Method = 1
        If RB_BuildingCode.Checked Then MyST.EQ_Method = 2
        If RB_User.Checked Then MyST.EQ_Method = 3
        If RB_WoodAutomatic.Checked Then MyST.EQ_Method = 4
        If RB_Mononobe_Okabe.Checked Then MyST.EQ_Method = 5
        If RB_WoodManual.Checked Then MyST.EQ_Method = 6

        MyST.EQ_UseCodeAx = CHK_EQ_UseCodeAx.Checked
        ' Math.Max turns "no selection" (-1) into 0. Update_CalcForm indexes LST_EQ_Code.Items
        ' with this value, so it must not be negative.
        MyST.EQ_CodeIndex = Math.Max(LST_EQ_Code.SelectedIndex, 0)
        MyST.EQ_SoilType = LST_EQ_SoilClass.Text
        MyST.EQ_WallIsRigid = RB_Wall_Rigid.Checked
        If RB_R_User.Checked Then MyST.EQ_Rmethod = 0
        If RB_R_BuildingCode.Checked Then MyST.EQ_Rmethod = 1
        If RB_R_LiaoWhitman.Checked Then MyST.EQ_Rmethod = 2
        If RB_R_RichardsElms.Checked Then MyST.EQ_Rmethod = 3

        MyST.EQ_UseCustomHwall = CHK_ItaManual.Checked
        ' Without a custom height EQ_Hwall is not written, so the stored value survives.
        If CHK_ItaManual.Checked Then MyST.EQ_Hwall = CDbl(TXT_Hwall.Text)
        MyST.EQ_ITA_alpha = CDbl(TXT_ITA_aFactor.Text)
        MyST.EQ_ITA_beta = CDbl(TXT_ITA_bFactor.Text)
        MyST.EQ_ITA_Us = CDbl(TXT_ITA_Us.Text)
        MyST.EQ_UseWallInertia = CHK_IncludeWallInertia.Checked
        MyST.EQ_Fo = CDbl(TXT_EQ_Fo.Text)
        MyST.EQ_HydroDynamic_UsePressures = CHK_EQ_HydroPressures.Checked
    End Sub

    ''' <summary>
    ''' Soil classes of a code. Item 0 stands for "no class"; the items after it are the class
    ''' letters (A to F; the Italian DM-08 code, index 1, has A to E) that MOD_Seismic reads.
    ''' </summary>
    Private Sub UpdateSoilTypeClassForCode(ByVal nCode As Integer, ByRef LST As Elegant.Ui.ComboBox)
        ' For example, nCode 1 gives six items ("-", A to E). Any other value, including -1, gives
        ' seven items with F.
        LST.Items.Clear()
        LST.Items.Add("-")
        LST.Items.AddRange(New Object() {"A", "B", "C", "D", "E"})
        If nCode <> 1 Then LST.Items.Add("F")
    End Sub

    '--------------------------------------------------------------- option menus
    Private Sub BTN_EQ_S_Click(sender As Object, e As System.EventArgs) Handles BTN_EQ_S.Click
        ' Each button drops its menu just below itself, aligned to its left edge (x 0, y = button
        ' height).
        CNTM_S.Show(BTN_EQ_S, 0, BTN_EQ_S.Height)
    End Sub

    Private Sub BTN_EQ_St_Click(sender As Object, e As System.EventArgs) Handles BTN_EQ_St.Click
        CNTM_Stopo.Show(BTN_EQ_St, 0, BTN_EQ_St.Height)
    End Sub

    Private Sub BTN_I_Click(sender As Object, e As System.EventArgs) Handles BTN_I.Click
        CNTM_Importance.Show(BTN_I, 0, BTN_I.Height)
    End Sub

    Private Sub BTN_aBase_Click(sender As Object, e As System.EventArgs) Handles BTN_aBase.Click
        CNTM_Abase.Show(BTN_aBase, 0, BTN_aBase.Height)
    End Sub

    Private Sub BTN_VmaxByAmax_Click(sender As Object, e As System.EventArgs) Handles BTN_VmaxByAmax.Click
        CNTM_VmaxByAmax.Show(BTN_VmaxByAmax, 0, BTN_VmaxByAmax.Height)
    End Sub

    Private Sub BTN_EQ_R_Click(sender As Object, e As System.EventArgs) Handles BTN_EQ_R.Click
        ContextMenuStrip1.Show(BTN_EQ_R, 0, BTN_EQ_R.Height)
    End Sub

    ''' <summary>
    ''' Every menu item carries its value in Tag and writes it into the box of its menu.
    ''' </summary>
    Private Sub S_Cat_Click(sender As Object, e As System.EventArgs) Handles S_CatA.Click, S_CatB.Click, S_CatC.Click, S_CatD.Click, S_CatE.Click, S_catF.Click
        ' sender is typed Object, so Tag is resolved at run time through late binding.
        TXT_EQ_S.Text = CStr(sender.Tag)
    End Sub

    Private Sub St_Click(sender As Object, e As System.EventArgs) Handles T1_St.Click, T2_St.Click, T3_St.Click, T4_St.Click
        TXT_EQ_St.Text = CStr(sender.Tag)
    End Sub

    Private Sub Importance_Click(sender As Object, e As System.EventArgs) Handles BuildingsCat1ToolStripMenuItem.Click, BuildingsCat214ToolStripMenuItem.Click, BuildingsCat310ToolStripMenuItem.Click, BridgesCat113ToolStripMenuItem.Click, BridgesCat210ToolStripMenuItem.Click
        TXT_EQ_I.Text = CStr(sender.Tag)
    End Sub

    Private Sub Zone_Click(sender As Object, e As System.EventArgs) Handles Zone1.Click, Zone2.Click, Zone3.Click, Zone4.Click, Zone5.Click
        TXT_AxBase.Text = CStr(sender.Tag)
    End Sub

    Private Sub Vmax_Click(sender As Object, e As System.EventArgs) Handles Vmax_Rock.Click, Vmax_Soil.Click
        TXT_VmaxByAmax.Text = CStr(sender.Tag)
    End Sub

    Private Sub SETR_To1_Click(sender As Object, e As System.EventArgs) Handles SETR_To1.Click
        TXT_EQ_R.Text = CStr(sender.Tag)
    End Sub

    ''' <summary>
    ''' EC8-5 Table 7.1: r = 2 when the admissible displacement is at least 300·α·S mm, 1.5 when at
    ''' least 200·α·S mm, otherwise 1 (α = design ground acceleration ratio, here A0·St·I).
    ''' </summary>
    Private Sub SETR_AdmitableDX_Click(sender As Object, e As System.EventArgs) Handles SETR_AdmitableDX.Click
        Try
            Dim MyU As Integer = MODprojectInfo.GeneralInfo.UnitSystem
            ' Dx is scaled by the ratio of the current unit system's Dx factor to that of entry 1,
            ' then multiplied by 10. Example: with A0 0.25, St 1, I 1 and S 1.2, aSf is 0.3 and
            ' the thresholds are 90 and 60, so Dmm 75 gives R 1.5.
            Dim Dmm As Double = CDbl(TXT_EQ_Dx.Text) * UnitConvert(MyU - 1).Dx / UnitConvert(1).Dx * 10.0#
            Dim aSf As Double = CDbl(TXT_AxBase.Text) * CDbl(TXT_EQ_St.Text) * CDbl(TXT_EQ_I.Text) * CDbl(TXT_EQ_S.Text)
            Dim R As Double = 1.0#
            If Dmm >= 300.0# * aSf Then
                R = 2.0#
            ElseIf Dmm >= 200.0# * aSf Then
                R = 1.5#
            End If
            ' Any unparsable box throws before this line, and the catch leaves the R box
            ' unchanged.
            TXT_EQ_R.Text = R
        Catch ex As Exception
        End Try
    End Sub

    Private Sub SetR_AdmitableDX_EQ_Click(sender As Object, e As System.EventArgs) Handles SetR_AdmitableDX_EQ.Click
        Try
            ' The result is rounded to three decimals. A parse failure leaves the R box as it was.
            TXT_EQ_R.Text = Math.Round(CDbl(MOD_Seismic.R_SeismicFromDallow(CDbl(TXT_EQ_Dx.Text), CDbl(TXT_EQ_S.Text), CDbl(TXT_AxBase.Text), MODprojectInfo.GeneralInfo.UnitSystem, CDbl(TXT_EQ_St.Text), CDbl(TXT_EQ_I.Text))), 3)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Recalculates R from the permissible displacement with the method of the RB_R_* buttons:
    ''' building code = EC8 equations, Liao-Whitman and Richards-Elms = the Newmark sliding-block
    ''' fits of MOD_Seismic (R = peak acceleration / yield acceleration). Amax and Vmax are shown.
    ''' </summary>
    Private Sub BTN_CalcRdisplacement_Click(sender As Object, e As System.EventArgs) Handles BTN_CalcRdisplacement.Click
        Try
            Dim MyU As Integer = MODprojectInfo.GeneralInfo.UnitSystem
            Dim Dx As Double = CDbl(TXT_EQ_Dx.Text)
            Dim S As Double = CDbl(TXT_EQ_S.Text)
            Dim St As Double = CDbl(TXT_EQ_St.Text)
            Dim I As Double = CDbl(TXT_EQ_I.Text)
            Dim A0 As Double = CDbl(TXT_AxBase.Text)
            Dim VbyA As Double = CDbl(TXT_VmaxByAmax.Text)
            ' The current R is read from the box and passed in. If the sliding-block branch
            ' produces ax ≤ 0, this value is shown again unchanged, only rounded.
            Dim R As Double = CDbl(TXT_EQ_R.Text)
            ' Amax and Vmax start at 0 and are shown after the Newmark call.
            Dim Amax, Vmax, ax As Double
            If RB_R_BuildingCode.Checked Then
                R = CDbl(MOD_Seismic.R_SeismicFromDallow(Dx, S, A0, MyU, St, I))
            ElseIf RB_R_LiaoWhitman.Checked Or RB_R_RichardsElms.Checked Then
                If RB_R_LiaoWhitman.Checked Then
                    ax = MOD_Seismic.Ax_FromLiaoWhitman_DxAllow(Dx, S, R, I, A0, VbyA, Amax, Vmax, MyU, St)
                Else
                    ax = MOD_Seismic.Ax_FromEC8_DxAllow(Dx, S, R, I, A0, VbyA, Amax, Vmax, MyU, St)
                End If
                TXT_aMax.Text = Math.Round(Amax, 3)
                TXT_Vmax.Text = Math.Round(Vmax, 3)
                ' Example: with A0 0.25, S 1.2, St 1 and I 1 the numerator is 0.3. ax 0.15 gives R
                ' 2, while ax 0.4 gives 0.75, which is clamped up to 1.
                If ax > 0 Then R = Math.Max(A0 * S * St * I / ax, 1.0#)
            Else
                ' User-defined R: nothing is recalculated and the box stays as typed.
                Exit Sub
            End If
            TXT_EQ_R.Text = Math.Round(R, 3)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Ax = A0·S·St·I / R; Ay keeps its ratio to Ax (as the DM-08 calculation does).
    ''' </summary>
    Private Sub BTN_ComputeAx_Click(sender As Object, e As System.EventArgs) Handles BTN_ComputeAx.Click
        Try
            Dim A_0 As Double = CDbl(TXT_AxBase.Text)
            Dim S As Double = CDbl(TXT_EQ_S.Text)
            Dim S_h As Double = CDbl(TXT_EQ_St.Text)
            Dim I As Double = CDbl(TXT_EQ_I.Text)
            Dim R As Double = CDbl(TXT_EQ_R.Text)
            Dim Ax As Double = CDbl(TXT_Ax.Text)
            Dim Ay As Double = CDbl(TXT_Ay.Text)
            Dim PercVert As Double = 1
            ' The vertical ratio is captured before Ax is overwritten. Example: Ax 0.2 and Ay 0.1
            ' give 0.5, so a new Ax of 0.3 gives Ay 0.15. With Ax 0 the ratio stays 1 and Ay
            ' becomes equal to Ax.
            If Ax <> 0 Then PercVert = Ay / Ax
            ' A zero or negative R is treated as 1, which avoids dividing by zero or flipping the
            ' sign.
            If R <= 0 Then R = 1
            Dim EQ_Value As Double = Math.Round(A_0 * S * S_h * I / R, 3)
            TXT_Ax.Text = EQ_Value
            TXT_Ay.Text = Math.Round(EQ_Value * PercVert, 3)
        Catch ex As Exception
        End Try
    End Sub

    '--------------------------------------------------------------- code options
    Private Sub LST_EQ_Code_SelectedIndexChanged(sender As Object, e As System.EventArgs) Handles LST_EQ_Code.SelectedIndexChanged, LST_EQ_Code.SelectedValueChanged
        ' Both SelectedIndexChanged and SelectedValueChanged land here. Comparing with
        ' LastCodeIndex stops the second event for the same selection from redoing the work.
        Dim n As Integer = LST_EQ_Code.SelectedIndex
        If n = LastCodeIndex Then Exit Sub
        LastCodeIndex = n
        ' While loading, the soil list is not rebuilt here because Update_CalcForm fills it itself
        ' before setting the class.
        If Not IsUpdatingB Then
            Dim SoilText As String = LST_EQ_SoilClass.Text
            UpdateSoilTypeClassForCode(n, LST_EQ_SoilClass)
            Try
                ' Restores the previous class into the rebuilt list. The Try ignores a failure,
                ' for example F after switching to index 1, whose list has no F.
                LST_EQ_SoilClass.Text = SoilText
            Catch ex As Exception
            End Try
        End If
        CodeOptionsChanged1(n)
        ' GRB_3C3 is enabled only for code index 1, the same index that drops class F.
        GRB_3C3.Enabled = (n = 1)
    End Sub

    Private Sub CHK_EQ_UseCodeAx_CheckedChanged(sender As Object, e As System.EventArgs) Handles CHK_EQ_UseCodeAx.CheckedChanged
        LST_EQ_Code.Enabled = CHK_EQ_UseCodeAx.Checked
        LST_EQ_SoilClass.Enabled = CHK_EQ_UseCodeAx.Checked
        ' SelectedIndex may be -1 here if no code is selected.
        If Not IsUpdatingB Then CodeOptionsChanged1(LST_EQ_Code.SelectedIndex)
    End Sub

    Private Sub CHK_ItaManual_CheckedChanged(sender As Object, e As System.EventArgs) Handles CHK_ItaManual.CheckedChanged
        TXT_Hwall.Enabled = CHK_ItaManual.Checked
    End Sub

    '--------------------------------------------------------------- R method (called with e = Nothing)
    Private Sub SetRmethodOptions(ByVal RB As Elegant.Ui.RadioButton)
        Dim UserR As Boolean = RB_R_User.Checked
        ' The R box and its option menu are editable only for the user and building-code methods.
        ' For the sliding-block fits, R comes from BTN_CalcRdisplacement.
        TXT_EQ_R.Enabled = UserR Or RB_R_BuildingCode.Checked
        BTN_EQ_R.Enabled = TXT_EQ_R.Enabled
        GRB_3C2.Enabled = Not UserR
        BTN_CalcRdisplacement.Enabled = Not UserR
        Dim MethodName As String = RB.Text
        ' Strips the 15-character prefix "R according to ", so the button text becomes its Tag
        ' followed by the bare method name. Captions without the prefix are appended whole.
        If MethodName.StartsWith("R according to ") Then MethodName = MethodName.Substring(15)
        BTN_CalcRdisplacement.Text = CStr(BTN_CalcRdisplacement.Tag) & MethodName
    End Sub

    ''' <summary>
    ''' Bound to both CheckedChanged and Click, so one click can run SetRmethodOptions twice. The
    ''' Checked guard skips the event fired for the button being cleared.
    ''' </summary>
    Private Sub RB_R_User_CheckedChanged(sender As Object, e As System.EventArgs) Handles RB_R_User.CheckedChanged, RB_R_User.Click
        If RB_R_User.Checked Then SetRmethodOptions(RB_R_User)
    End Sub

    Private Sub RB_R_BuildingCode_Click(sender As Object, e As System.EventArgs) Handles RB_R_BuildingCode.CheckedChanged, RB_R_BuildingCode.Click
        If RB_R_BuildingCode.Checked Then SetRmethodOptions(RB_R_BuildingCode)
    End Sub

    Private Sub RB_R_LiaoWhitman_CheckedChanged(sender As Object, e As System.EventArgs) Handles RB_R_LiaoWhitman.CheckedChanged, RB_R_LiaoWhitman.Click
        If RB_R_LiaoWhitman.Checked Then SetRmethodOptions(RB_R_LiaoWhitman)
    End Sub

    Private Sub RB_R_RichardsElms_CheckedChanged(sender As Object, e As System.EventArgs) Handles RB_R_RichardsElms.CheckedChanged, RB_R_RichardsElms.Click
        If RB_R_RichardsElms.Checked Then SetRmethodOptions(RB_R_RichardsElms)
    End Sub

    ''' <summary>
    ''' The R options (3.b, 3.c) concern flexible walls only.
    ''' </summary>
    Private Sub RB_Wall_CheckedChanged(sender As Object, e As System.EventArgs) Handles RB_Wall_Flexible.CheckedChanged, RB_Wall_Flexible.Click, RB_Wall_Rigid.CheckedChanged, RB_Wall_Rigid.Click
        ' Runs for both wall buttons on both events. A rigid wall disables both groups, and a
        ' flexible wall enables them regardless of the selected method.
        GRB3B.Enabled = RB_Wall_Flexible.Checked
        GRB3C.Enabled = RB_Wall_Flexible.Checked
    End Sub

End Class
