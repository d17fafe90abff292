' Reconfigures a support-editing dialog whenever the user picks one of four support kinds: raker,
' slab, fixed or spring. The raker and slab handlers refill the index combo from the matching
' global array. Every handler sets a default X from the current wall of design section
' nSectionCur, then toggles controls through the shared helpers ShowStrutSlabBoxes, EnableGRBoxes
' and DisableNotApplicableItemsForTwoWalls. The handlers read the form-level MySP, MySPIndex and
' nSectionCur, so these must hold valid values before a radio button changes. OK and Cancel set a
' dialog result and hide the form rather than closing it.
Option Strict Off
Option Explicit On

Partial Public Class FRM_ModSupport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' CheckedChanged fires on both check and uncheck; the raker handler acts only when its button
    ''' becomes checked.
    ''' </summary>
    Sub RB_Raker_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RB_Raker.CheckedChanged
        Dim I As Integer

        If RB_Raker.Checked Then
            Me.CBX_Index.Items.Clear()

            Try
                ' If Struts is Nothing this call throws, and the Catch below unchecks the raker
                ' button so the dialog does not stay in a half-configured raker state.
                Dim u As Integer = ModMain.Struts.GetUpperBound(0)
                For I = 0 To u
                    Me.CBX_Index.Items.Add(ModMain.Struts(I).Name)
                Next I
                ' An index beyond the last strut falls back to the first entry; for example with
                ' three struts (u = 2) and MySPIndex = 5 the combo selects item 0.
                If (MySPIndex > u) Then
                    Me.CBX_Index.SelectedIndex = 0    'usando CBX_Index.AddItem "1"  il codice falliva
                Else
                    Me.CBX_Index.SelectedIndex = MySPIndex
                End If
                ShowStrutSlabBoxes(False, False, False, False)
                EnableGRBoxes(False)
                ' Rakers start at the far face of the wall, X + W; with X = 0 and W = 0.8 the box
                ' shows 0.8. The Double is put into Text through an implicit conversion that
                ' Option Strict Off permits.
                TXT_X.Text = DesignSections(nSectionCur).MyWall(MySP.WallIndex).X + DesignSections(nSectionCur).MyWall(MySP.WallIndex).W
                TXT_Lfix.Enabled = False
                TXT_Lfree.Enabled = True
                Me.CBX_Index.Enabled = True
                Me.CHK_NonLinear.Enabled = False
                TXT_Angle.Enabled = True
                TXT_LLslab.Enabled = False
                GRB_Unbraced.Enabled = True
                Me.Label21.Visible = True
                Me.TXT_LuH.Visible = True
                Me.LAB_L9.Visible = True
                Me.CHK_UserUnbraced.Enabled = True
                TXT_LLslab.Enabled = False
                TXT_K.Enabled = False
                Me.RBTN_EditSection.Enabled = True
                GRB_PrestressOptions.Enabled = True
                LAB_Rfix1.Visible = False
                LAB_Rfix2.Visible = False
                TXT_Rfix.Visible = False
                SLAB_EffectI.Enabled = False
                DRP_MomentConnect.Enabled = SLAB_EffectI.Enabled

                Me.GroupBox1.Enabled = False
                ' Type 2 is the raker code: the Lfix row is hidden, and with a right wall the
                ' angle and free-length boxes stay enabled.
                DisableNotApplicableItemsForTwoWalls(2, MySP)
                CHK_AutoLength.Visible = False
            Catch ex As Exception
                ' Unchecking raises CheckedChanged again with Checked False, and that pass does
                ' nothing here.
                Me.RB_Raker.Checked = False

            End Try

        End If
    End Sub
    ''' <summary>
    ''' The base-slab checkbox follows RB_Slab on both check and uncheck, so leaving slab mode hides
    ''' it.
    ''' </summary>
    Sub RB_Slab_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RB_Slab.CheckedChanged
        Dim U, UU As Integer
        Dim ShowRfix As Boolean
        Dim ShowAdjustPre As Boolean
        ShowRfix = False
        ShowAdjustPre = True
        Me.CHK_TreatAsBaseSlab.Enabled = RB_Slab.Checked
        Me.CHK_TreatAsBaseSlab.Visible = RB_Slab.Checked
        If RB_Slab.Checked Then
            Me.CBX_Index.Items.Clear()
            Try
                U = ModMain.Slabs.GetUpperBound(0)
                For UU = 0 To U
                    Me.CBX_Index.Items.Add(ModMain.Slabs(UU).Name)
                Next UU
                If (MySPIndex > U) Then
                    Me.CBX_Index.SelectedIndex = 0    'usando CBX_Index.AddItem "1"  il codice falliva
                Else
                    Me.CBX_Index.SelectedIndex = MySPIndex
                End If
                ShowStrutSlabBoxes(True, True, True, False)
                EnableGRBoxes(False)
                TXT_X.Text = DesignSections(nSectionCur).MyWall(MySP.WallIndex).X + DesignSections(nSectionCur).MyWall(MySP.WallIndex).W
                TXT_Lfix.Enabled = False
                TXT_Lfree.Enabled = True
                Me.CBX_Index.Enabled = True
                Me.CHK_NonLinear.Enabled = False
                TXT_Angle.Enabled = False
                TXT_LLslab.Enabled = True
                GRB_Unbraced.Enabled = True
                Me.Label21.Visible = False
                Me.TXT_LuH.Visible = False
                Me.LAB_L9.Visible = False
                Me.CHK_UserUnbraced.Enabled = True
                TXT_LLslab.Enabled = True
                TXT_K.Enabled = False
                Me.RBTN_EditSection.Enabled = True
                Me.SLAB_EffectI.Enabled = False
                DRP_MomentConnect.Enabled = SLAB_EffectI.Enabled

                ' Both wall indices non-negative means the slab connects two walls: prestress
                ' options are disabled, and the effective-inertia and moment-connection controls
                ' appear only when the first stage uses springs.
                If MySP.WallIndex >= 0 And MySP.WallIndexEnd >= 0 Then
                    GRB_PrestressOptions.Enabled = False
                    If DesignSections(nSectionCur).Stages(0).UseSprings Then
                        SLAB_EffectI.Enabled = True
                        DRP_MomentConnect.Enabled = SLAB_EffectI.Enabled
                        Me.SLAB_EffectI.Visible = True
                        DRP_MomentConnect.Visible = True
                    Else
                        Me.SLAB_EffectI.Visible = False
                        DRP_MomentConnect.Visible = False
                    End If
                Else
                    GRB_PrestressOptions.Enabled = True
                End If

                ' Rfix is shown only with springs in stage 0, and then either when there is no
                ' right wall or when the support at MySPindexNew has no end wall.
                If DesignSections(nSectionCur).Stages(0).UseSprings Then
                    If DesignSections(nSectionCur).UseRightWall = False Then
                        ShowRfix = True
                    Else
                        If DesignSections(nSectionCur).Supports(MySPindexNew).WallIndexEnd < 0 Then ShowRfix = True
                    End If
                End If
                LAB_Rfix1.Visible = ShowRfix
                LAB_Rfix2.Visible = ShowRfix
                TXT_Rfix.Visible = ShowRfix
                DisableNotApplicableItemsForTwoWalls(3, MySP)
                CHK_AutoLength.Visible = True
                ' A slab spanning two different walls gets its length from the walls, so
                ' auto-length is hidden; the GroupBox1 group is enabled here only with springs.
                If DesignSections(nSectionCur).UseRightWall Then
                    If (MySP.WallIndexEnd >= 0) And MySP.WallIndex >= 0 And MySP.WallIndex <> MySP.WallIndexEnd Then
                        CHK_AutoLength.Visible = False
                        If DesignSections(nSectionCur).Stages(0).UseSprings Then
                            GroupBox1.Enabled = True
                        End If
                    End If
                End If

                ' If an exception is raised before this point, ShowAdjustPre keeps its initial
                ' True and the prestress adjustment controls stay visible.
                If DesignSections(nSectionCur).Supports(MySPindexNew).WallIndexEnd < 0 Then ShowAdjustPre = True Else ShowAdjustPre = False
            Catch ex As Exception
                Me.RB_Slab.Checked = False
            End Try
            ' These two lines run after the Try even when it failed, so slab mode always hides the
            ' permanent combo and locks the angle.
            Me.CBX_Permanent.Visible = False
            Me.TXT_Angle.Enabled = False
        Else
            ' Leaving slab mode restores the permanent combo and the prestress adjustment
            ' controls.
            ShowAdjustPre = True
            Me.CBX_Permanent.Visible = True
        End If
        Me.CHK_AdjustPrestress.Visible = ShowAdjustPre
        Me.TXT_Prestress.Visible = ShowAdjustPre
        Me.LAB_F8.Visible = ShowAdjustPre

    End Sub
    ''' <summary>
    ''' Fixed supports have no catalogue entry, so the index combo is not refilled and stays
    ''' disabled.
    ''' </summary>
    Sub RB_Fixed_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RB_Fixed.CheckedChanged
        If RB_Fixed.Checked Then
            'valori di default
            EnableGRBoxes(True)
            CBX_Index.Enabled = False
            CBX_Index.Enabled = False

            ' Fixed and spring supports default to the wall centreline, X + W / 2; with X = 0 and
            ' W = 0.8 this gives 0.4.
            TXT_X.Text = DesignSections(nSectionCur).MyWall(MySP.WallIndex).X + DesignSections(nSectionCur).MyWall(MySP.WallIndex).W / 2
            TXT_Angle.Enabled = False
            TXT_LLslab.Enabled = False
            GRB_Unbraced.Enabled = False

            CHK_UserUnbraced.Checked = False
            Me.CHK_UserUnbraced.Enabled = False
            TXT_LLslab.Enabled = False
            TXT_Z.Enabled = True

            Me.RBTN_EditSection.Enabled = False
            GRB_PrestressOptions.Enabled = False

            LAB_Rfix1.Visible = False
            LAB_Rfix2.Visible = False
            TXT_Rfix.Visible = False

            SLAB_EffectI.Enabled = False
            DRP_MomentConnect.Enabled = SLAB_EffectI.Enabled

            CHK_AutoLength.Visible = False
            GroupBox1.Enabled = False

            ' Type 4 is the fixed code, which hides the Lfix row.
            DisableNotApplicableItemsForTwoWalls(4, MySP)
            ShowStrutSlabBoxes(False, False, False, False)
        End If
    End Sub
    ''' <summary>
    ''' The spring handler also handles unchecking, which disables the nonlinear controls, and both
    ''' paths end by setting the ELPL visibility.
    ''' </summary>
    Sub RB_Spring_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles RB_Spring.CheckedChanged
        Dim U, UU As Integer
        Dim ShowELPL As Boolean
        ShowELPL = False
        If RB_Spring.Checked Then
            'valori di default
            EnableGRBoxes(True)
            TXT_K.Enabled = True
            CHK_NonLinear.Enabled = True

            U = ModMain.Springs.GetUpperBound(0)
            Me.CBX_Index.Items.Clear()

            SLAB_EffectI.Enabled = False
            DRP_MomentConnect.Enabled = SLAB_EffectI.Enabled
            Try
                TXT_X.Text = DesignSections(nSectionCur).MyWall(MySP.WallIndex).X + DesignSections(nSectionCur).MyWall(MySP.WallIndex).W / 2

                CHK_NonLinear.Enabled = True
                ' Nonlinear springs take force limits instead of a rotational stiffness. The ELPL
                ' material controls appear only when the use-material option is also checked, and
                ' prestress options open only in this case.
                If CHK_NonLinear.Checked Then
                    TXT_FSP_MAX.Enabled = True
                    TXT_FSP_MIN.Enabled = True
                    TXT_Krot.Enabled = False
                    If CHK_ELPL_UseMaterial.Checked Then
                        ShowELPL = True
                    Else
                        ShowELPL = False
                    End If
                    GRB_PrestressOptions.Enabled = True
                Else
                    TXT_FSP_MAX.Enabled = False
                    TXT_FSP_MIN.Enabled = False
                    TXT_Krot.Enabled = True
                    ShowELPL = False
                    GRB_PrestressOptions.Enabled = False
                End If
                ShowStrutSlabBoxes(False, False, False, True)
                Me.GroupBox1.Enabled = False
                TXT_Lfix.Enabled = False
                TXT_LLslab.Enabled = False
                GRB_Unbraced.Enabled = False

                CHK_UserUnbraced.Checked = False
                Me.CHK_UserUnbraced.Enabled = False
                TXT_LLslab.Enabled = False
                Me.RBTN_EditSection.Enabled = False

                LAB_Rfix1.Visible = False
                LAB_Rfix2.Visible = False
                TXT_Rfix.Visible = False
                CHK_AutoLength.Visible = False

                ' The nonlinear option is shown only when the first stage of the section uses
                ' springs.
                CHK_NonLinear.Visible = DesignSections(nSectionCur).Stages(0).UseSprings

            Catch ex As Exception
                ' The Catch re-runs the X default; if the wall index itself caused the failure,
                ' this line throws again.
                TXT_X.Text = DesignSections(nSectionCur).MyWall(MySP.WallIndex).X + DesignSections(nSectionCur).MyWall(MySP.WallIndex).W / 2
                CBX_Index.Enabled = False

            End Try
            TXT_Angle.Enabled = True
            TXT_S.Enabled = True
            ' Prestress options finally follow the nonlinear checkbox, overriding
            ' EnableGRBoxes(True), which had disabled them.
            GRB_PrestressOptions.Enabled = CHK_NonLinear.Checked
            Me.GRB_PrestressOptions.Enabled = CHK_NonLinear.Checked
            ' Type 5 is the spring code, which hides the Lfix row.
            DisableNotApplicableItemsForTwoWalls(5, MySP)

        Else
            CHK_NonLinear.Enabled = False
            CHK_NonLinear.Visible = False
            TXT_Krot.Enabled = False
            TXT_FSP_MAX.Enabled = False
            TXT_FSP_MIN.Enabled = False
            ShowELPL = False
        End If
        ' Reached from both branches, so unchecking the spring button hides every ELPL control.
        Me.LAB_ELPL1.Visible = ShowELPL
        Me.LAB_ELPL2.Visible = ShowELPL
        LAB_ELPL3.Visible = ShowELPL
        LAB_ELPL4.Visible = ShowELPL
        Me.CBX_ELPL_MatIndex.Visible = ShowELPL
        CBX_MatType.Visible = ShowELPL
        TXT_ELPL_Stiff.Visible = ShowELPL
        ' The spring group box is shown only while the spring button is checked.
        Me.EfgGroupBox7.Visible = RB_Spring.Checked
    End Sub
    ''' <summary>
    ''' True (fixed or spring) disables GRB_4, GRB_5, TXT_S and prestress options, but GRB_5 is
    ''' re-enabled when the spring button is checked. False (raker, slab) enables them all. The
    ''' combo, GRB_3 and TXT_Z are enabled in every case.
    ''' </summary>
    Private Sub EnableGRBoxes(ByVal IsFixedOrSpring As Boolean)
        Dim Enb As Boolean
        Enb = True
        If IsFixedOrSpring Then Enb = False
        CBX_Index.Enabled = True
        Try
            GRB_3.Enabled = True

            TXT_Z.Enabled = True
        Catch ex As Exception

        End Try

        GRB_4.Enabled = Enb
        GRB_5.Enabled = Enb
        TXT_S.Enabled = Enb
        GRB_PrestressOptions.Enabled = Enb
        If RB_Spring.Checked Then
            GRB_5.Enabled = True
        End If
        If IsFixedOrSpring Then
            GRB_PrestressOptions.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Each group's visibility and enablement are set to the same flag, so a hidden group is never
    ''' left enabled.
    ''' </summary>
    Sub ShowStrutSlabBoxes(ByVal ShowUnbracedB As Boolean, ByVal ShowLoadB As Boolean, ByVal ShowThermalB As Boolean, ByVal ShowSpringB As Boolean)
        GRB_Unbraced.Visible = ShowUnbracedB
        EfgGroupBox12.Visible = ShowLoadB
        Me.GroupBox1.Visible = ShowThermalB
        EfgGroupBox7.Visible = ShowSpringB
        GRB_Unbraced.Enabled = ShowUnbracedB
        EfgGroupBox12.Enabled = ShowLoadB
        Me.GroupBox1.Enabled = ShowThermalB
        EfgGroupBox7.Enabled = ShowSpringB
    End Sub
    ''' <summary>
    ''' Unbraced lengths can be edited only while the user override is checked.
    ''' </summary>
    Private Sub CHK_UserUnbraced_CheckedChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles CHK_UserUnbraced.CheckedChanged
        If CHK_UserUnbraced.Checked Then
            TXT_LuH.Enabled = True
            TXT_LuV.Enabled = True
        Else
            TXT_LuH.Enabled = False
            TXT_LuV.Enabled = False
        End If
    End Sub

    ''' <summary>
    ''' Type codes used by the handlers are 2 raker, 3 slab, 4 fixed, 5 spring. With a right wall, a
    ''' slab where WallIndex = 0 and WallIndexEnd = 1 disables angle and free length; with
    ''' WallIndexEnd = -1 both stay enabled. The call must follow the handler's own TXT_Angle and
    ''' TXT_Lfree settings because it overwrites them.
    ''' </summary>
    Private Sub DisableNotApplicableItemsForTwoWalls(ByVal Type As Integer, ByVal MySP As ModMain.Support)
        Dim EN1, EN2, EN3 As Boolean
        EN1 = True 'lfix
        If DesignSections(nSectionCur).UseRightWall Then
            EN2 = True
            EN3 = True
            Select Case Type
                Case 0
                    ' All three assignments after Then belong to the single-line If, so they apply
                    ' only when the support ends on a different wall.
                    If MySP.WallIndexEnd >= 0 And MySP.WallIndexEnd <> MySP.WallIndex Then EN2 = False : EN3 = False : EN1 = False
                Case 1
                    If MySP.WallIndexEnd >= 0 And MySP.WallIndexEnd <> MySP.WallIndex Then EN2 = False : EN3 = False : EN1 = False
                    EN1 = False
                Case 2
                    EN1 = False
                Case 3
                    EN1 = False
                    If MySP.WallIndexEnd >= 0 And MySP.WallIndexEnd <> MySP.WallIndex Then EN2 = False : EN3 = False
                Case 4, 5
                    EN1 = False

            End Select
            TXT_Angle.Enabled = EN2
            TXT_Lfree.Enabled = EN3
        Else
            ' Without a right wall only the Lfix row changes; the angle and free-length boxes keep
            ' what the handler set.
            Select Case Type
                Case 2, 4, 5
                    EN1 = False
            End Select
        End If
        TXT_Lfix.Visible = EN1
        Label5.Visible = EN1
        LAB_L6.Visible = EN1
    End Sub

    ''' <summary>
    ''' When results already exist, the user is asked to confirm; LangNumber 1 selects the Italian
    ''' message text.
    ''' </summary>
    Private Sub BTNOk_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BTNOk.Click
        Dim messageText As [String]
        Dim Response As MsgBoxResult
        Dim msgBoxMode As MsgBoxStyle
        Dim languageText As [String]

        If ModMain.IsCalculated Then
            messageText = "This action will reset project results." & vbCrLf
            messageText = messageText & "Do you want to proceed?"
            languageText = "DeepXcav: Warning"
            If ModMain.LangNumber = 1 Then
                languageText = "ParatiePlus: Avviso"
                messageText = "Questa azione cancellerà i risultati dell' analisi precedente." & vbCrLf
                messageText = messageText & "Si desidera procedere?"
            End If

            msgBoxMode = MsgBoxStyle.OkCancel
            Response = MsgBox(messageText, msgBoxMode, languageText)
            ' The response affects only GetValues; the bitmap refresh, the OK result and the hide
            ' below follow on either answer.
            If Response = vbOK Then
                GetValues = True
            End If
        Else
            GetValues = True
        End If
        ' Bitmaps are refreshed for the current section before the dialog hides.
        NORNETO.MOD_DesignSections.UpdateBitmapsNow(ModMain.DesignSections, False, nSectionCur)
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Hide()
    End Sub

    ''' <summary>
    ''' Cancel leaves GetValues unchanged and hides the form with a Cancel result.
    ''' </summary>
    Private Sub BTNCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles BTNCancel.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.Hide()
    End Sub

End Class
