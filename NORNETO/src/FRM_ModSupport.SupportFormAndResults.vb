' Fills the support editing form from a ModMain.Support for one construction stage, shows that
' stage's computed results, and checks numbers typed into some of the fields. UpdateSupportForm
' copies input values into controls and enables or disables them by the support's Type code (0 to
' 5). UpdateResults shows only the result controls that apply to that Type and writes "N/A" into
' the rest. Both methods index per-stage arrays with CurStage and read the current design section
' through DesignSections(nSectionCur). Each Validating handler reports failures through
' ErrorProvider1 and cancels the focus change, and the matching Validated handler clears the
' message once the field passes.
Imports DEEPEX

Partial Public Class FRM_ModSupport
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Copies the support's inputs into the controls for stage CurStage. The order of steps
    ''' matters: the radio buttons are set from Type first, and the right-wall block further down
    ''' may then disable raker, spring and fixed and move a checked raker to strut, so that block
    ''' has to run after the Type switch.
    ''' </summary>
    Private Sub UpdateSupportForm(ByVal MySPT As ModMain.Support, ByVal CurStage As Integer)

        ' IsActive, TreatSlabAsPlug, AutoLength, wL, IsPrestressed, Prestress and ThermalE are
        ' per-stage arrays indexed by CurStage; the other members are single values for the whole
        ' support.
        Me.CHK_Active.Checked = MySPT.IsActive(CurStage)
        Dim MyF As Integer = MODprojectInfo.GeneralInfo.RoundF
        Dim MyM As Integer = MODprojectInfo.GeneralInfo.RoundM

        CHK_IsHelical.Visible = MOD_Helical.EnableHelicalAnchors
        CHK_IsHelical.Enabled = MOD_Helical.EnableHelicalAnchors

        Me.CHK_IsHelical.Checked = MySPT.IsHelicalAnchor
        Me.CHK_AllowTension.Checked = MySPT.AllowTension
        Me.CHK_IsSlave.Checked = MySPT.IsSlave
        Me.CHK_TreatAsBaseSlab.Checked = MySPT.TreatSlabAsPlug(CurStage)
        CHK_NonLinear.Checked = MySPT.UseElastoPlastic
        ' Type codes map onto the radio buttons: 0 tieback, 1 strut, 2 raker, 3 slab, 4 fixed, 5
        ' spring. Only a spring (5) enables the stiffness box TXT_K and the nonlinear checkbox,
        ' and a fixed support (4) leaves CBX_Index unchanged.
        Select Case MySPT.Type

            Case 0
                RB_Tieback.Checked = True
                Me.TXT_K.Enabled = False
                Me.CHK_NonLinear.Enabled = False
                Me.CBX_Index.SelectedIndex = MySPT.Index

            Case 1
                RB_Strut.Checked = True
                Me.TXT_K.Enabled = False
                Me.CHK_NonLinear.Enabled = False
                Me.CBX_Index.SelectedIndex = MySPT.Index

            Case 2
                RB_Raker.Checked = True
                RB_Raker.Enabled = True
                Me.TXT_K.Enabled = False
                Me.CHK_NonLinear.Enabled = False
                Me.CBX_Index.SelectedIndex = MySPT.Index

            Case 3
                RB_Slab.Checked = True
                Me.TXT_K.Enabled = False
                Me.CHK_NonLinear.Enabled = False
                Me.CBX_Index.SelectedIndex = MySPT.Index

            Case 4
                RB_Fixed.Checked = True
                TXT_K.Enabled = False
                Me.CHK_NonLinear.Enabled = False

            Case 5
                Me.RB_Spring.Checked = True
                Me.TXT_K.Enabled = True
                Me.CHK_NonLinear.Enabled = True
                ' For a spring, an Index outside the combo list makes the SelectedIndex setter
                ' throw; the catch clears the selection with -1 so the rest of the form still
                ' loads.
                Try
                    Me.CBX_Index.SelectedIndex = MySPT.Index
                Catch
                    Me.CBX_Index.SelectedIndex = -1

                End Try

        End Select
        ' Numeric members are assigned to Text through implicit conversion to strings.
        Me.TXT_Krot.Text = MySPT.kROT
        Me.TXT_K.Text = MySPT.kT
        Me.TXT_FSP_MAX.Text = MySPT.FSP_MAX
        Me.TXT_FSP_MIN.Text = MySPT.FSP_MIN


        Me.CHK_ELPL_UseMaterial.Checked = MySP.UseMaterialStiff
        Me.TXT_ELPL_Stiff.Text = MySPT.ELPL_stiff
        Me.CBX_MatType.SelectedIndex = MySPT.MatType
        Me.CBX_ELPL_MatIndex.SelectedIndex = MySPT.MatIndex

        ' IsPermanent maps onto a two-entry combo: index 1 when permanent, index 0 otherwise.
        If MySPT.IsPermanent Then
            Me.CBX_Permanent.SelectedIndex = 1
        Else
            Me.CBX_Permanent.SelectedIndex = 0
        End If

        Me.TXT_Lfix.Text = MySPT.Lfix
        Me.TXT_Lfree.Text = MySPT.Lfree
        Me.TXT_Rfix.Text = MySPT.Rfix
        Me.TXT_X.Text = MySPT.X
        Me.TXT_Z.Text = MySPT.Z
        Me.TXT_Angle.Text = MySPT.Angle
        Me.TXT_AngleB.Text = MySPT.AnglePlane
        Me.TXT_S.Text = MySPT.S
        Me.CHK_AutoLength.Checked = MySPT.AutoLength(CurStage)

        ' If wL is too short for CurStage, the read throws and the catch grows the array with
        ' ReDim Preserve so its upper bound is Nstages, keeping existing values, then shows 0. For
        ' example, with Nstages = 4 the array ends up with indices 0 to 4.
        Try
            Me.TXT_LLslab.Text = MySPT.wL(CurStage)
        Catch ex As Exception
            ReDim Preserve MySPT.wL(DesignSections(nSectionCur).Nstages)
            Me.TXT_LLslab.Text = "0"
        End Try

        Me.CHK_AdjustPrestress.Checked = MySPT.IsPrestressed(CurStage)
        Me.TXT_Prestress.Text = MySPT.Prestress(CurStage)

        ' The prestress stage range defaults to the whole section, from stage 1 to the last stage;
        ' with 4 stages the boxes show 1 and 4.
        If DesignSections(nSectionCur).Nstages >= 1 Then
            Me.TXT_Pr1.Text = 1
            Me.TXT_Pr2.Text = DesignSections(nSectionCur).Nstages
        End If

        ' The prestress box and the options group follow the IsPrestressed flag for this stage.
        If MySPT.IsPrestressed(CurStage) Then
            Me.TXT_Prestress.Enabled = True
            Me.GRB_PrestressOptions.Enabled = True
        Else
            Me.TXT_Prestress.Enabled = False
            Me.GRB_PrestressOptions.Enabled = False
        End If

        ' The options group is then set again from IsActive, so for the group the active flag
        ' decides the final state and overrides the prestress choice above; TXT_Prestress keeps
        ' its prestress-based state.
        If MySPT.IsActive(CurStage) = False Then
            Me.GRB_PrestressOptions.Enabled = False
            Me.GRB_PrestressOptions.Enabled = False
        End If
        If MySPT.IsActive(CurStage) = True Then
            Me.GRB_PrestressOptions.Enabled = True
            Me.GRB_PrestressOptions.Enabled = True
        End If

        'ENABLE IF NEEDED TO OVERRIDE...
        If MySPT.UseCustomUnbraced Then
            ' A custom unbraced length checks the box and unlocks both length boxes; otherwise the
            ' boxes are locked and the checkbox is left as it was.
            Me.CHK_UserUnbraced.Checked = True
            Me.TXT_LuH.Enabled = True
            Me.TXT_LuV.Enabled = True

        Else
            Me.TXT_LuH.Enabled = False
            Me.TXT_LuV.Enabled = False
        End If
        ' LuH and LuV are displayed even when their boxes are disabled.
        Me.TXT_LuH.Text = MySPT.LuH
        Me.TXT_LuV.Text = MySPT.LuV
        ' Unbraced-length options are enabled only for strut, raker and slab (Types 1 to 3);
        ' tieback, fixed and spring disable them.
        Select Case MySPT.Type
            Case 0 'Tieback
                Me.GRB_Unbraced.Enabled = False
                Me.CHK_UserUnbraced.Enabled = False
            Case 1 'Strut
                Me.GRB_Unbraced.Enabled = True
                Me.CHK_UserUnbraced.Enabled = True
            Case 2
                Me.GRB_Unbraced.Enabled = True
                Me.CHK_UserUnbraced.Enabled = True
            Case 3
                Me.GRB_Unbraced.Enabled = True
                Me.CHK_UserUnbraced.Enabled = True
            Case 4
                Me.GRB_Unbraced.Enabled = False
                Me.CHK_UserUnbraced.Enabled = False
            Case 5
                Me.GRB_Unbraced.Enabled = False
                Me.CHK_UserUnbraced.Enabled = False
        End Select
        ' When the section uses a right wall and both WallIndex and WallIndexEnd are zero or more,
        ' only tieback, strut and slab stay selectable, and a support currently shown as raker is
        ' switched to strut.
        If DesignSections(nSectionCur).UseRightWall Then
            If MySPT.WallIndex >= 0 And MySPT.WallIndexEnd >= 0 Then
                RB_Raker.Enabled = False
                RB_Spring.Enabled = False
                RB_Fixed.Enabled = False
                If RB_Raker.Checked = True Then
                    RB_Strut.Checked = True
                End If
            End If
        End If

        '''''UPDATE THERMAL EFFECT...
        Try
            ' If ThermalE is missing or too short, the box shows 0 instead of failing; unlike wL,
            ' the array is not resized here.
            Me.TXT_ThermalE.Text = MySPT.ThermalE(CurStage)
        Catch ex As Exception
            Me.TXT_ThermalE.Text = "0"
        End Try

        Me.SLAB_EffectI.Value = MySP.MomentEffective

    End Sub

    ''' <summary>
    ''' Shows results for CurStage only when ResultsExist is true for that stage; otherwise the
    ''' result controls keep their earlier contents. Errors anywhere in the block are swallowed, so
    ''' a failure partway leaves the fields before it updated and the later ones unchanged. The
    ''' MomentEffective slider and the status refresh run after the block in every case.
    ''' </summary>
    Private Sub UpdateResults(ByVal MySPT As ModMain.Support, ByVal CurStage As Integer)
        ' MyF and MyM are decimal places taken from the project settings, used for forces and
        ' moments respectively.
        Dim MyF As Integer = MODprojectInfo.GeneralInfo.RoundF
        Dim MyM As Integer = MODprojectInfo.GeneralInfo.RoundM

        Try

            If MySPT.ResultsExist(CurStage) Then

                Me.TXT_Paxial.Text = Math.Round(MySPT.Fx(CurStage), 1)
                ' Per-length values divide by the spacing S; for example, Fx = 100 with S = 5
                ' shows 20.
                Me.TXT_PaxialLF.Text = Math.Round(MySPT.Fx(CurStage) / MySPT.S, 1)
                Me.TXT_M.Text = Math.Round(MySPT.M(CurStage), 1)
                Me.TXT_Flat.Text = Math.Round(MySPT.Flat(CurStage), 1)
                Me.TXT_FlatLF.Text = Math.Round(MySPT.Flat(CurStage) / MySPT.S, 2)

                '''''HIDE THE LATERAL...
                Me.TXT_Flat.Visible = False
                ' The lateral-force, geotechnical safety factor and slab result controls are
                ' hidden first, and the Select below turns on only those that apply. Type 0 shows
                ' the geotechnical factor, Types 1 and 2 show biaxial moment capacities, a raker
                ' that is a pile also gets the lateral fields back, and Type 3 shows the slab tab
                ' with only the Mx pair.
                Me.TXT_FlatLF.Visible = False
                Me.Label9.Visible = False
                Me.Label15.Visible = False
                Me.LAB_FL2.Visible = False
                Me.LAB_F9.Visible = False

                Me.LAB_FSgeoUSED.Visible = False
                Me.LAB_FSgeo.Visible = False

                Me.TAB_SlabResults.Visible = False

                Select Case MySPT.Type
                    Case 0
                        Me.LAB_FSgeoUSED.Visible = True
                        Me.LAB_FSgeo.Visible = True

                    Case 1
                        Me.LAB_MxALL.Visible = True
                        Me.LAB_MyALL.Visible = True
                        Me.LAB_MxULT.Visible = True
                        Me.LAB_MyULT.Visible = True

                        Me.TXT_MxALL.Visible = True
                        Me.TXT_MyALL.Visible = True
                        Me.TXT_MxULT.Visible = True
                        Me.TXT_MyULT.Visible = True

                        Me.LAB_M2.Visible = True
                        Me.LAB_M3.Visible = True
                        Me.LAB_M4.Visible = True
                        Me.LAB_M5.Visible = True

                        Me.LAB_FS_STRused.Visible = True
                        Me.LAB_FS_STR.Visible = True

                    Case 2 'RAKER
                        Me.LAB_MxALL.Visible = True
                        Me.LAB_MyALL.Visible = True
                        Me.LAB_MxULT.Visible = True
                        Me.LAB_MyULT.Visible = True

                        Me.TXT_MxALL.Visible = True
                        Me.TXT_MyALL.Visible = True
                        Me.TXT_MxULT.Visible = True
                        Me.TXT_MyULT.Visible = True

                        Me.LAB_M2.Visible = True
                        Me.LAB_M3.Visible = True
                        Me.LAB_M4.Visible = True
                        Me.LAB_M5.Visible = True

                        Me.LAB_FS_STRused.Visible = True
                        Me.LAB_FS_STR.Visible = True

                        If MySPT.IsPile Then
                            Me.TXT_Flat.Visible = True
                            Me.TXT_FlatLF.Visible = True
                            Me.Label9.Visible = True
                            Me.Label15.Visible = True
                            Me.LAB_FL2.Visible = True
                            Me.LAB_F9.Visible = True
                        End If

                    Case 3
                        Me.LAB_MxULT.Visible = True
                        Me.LAB_MxALL.Visible = True
                        Me.TXT_MxALL.Visible = True
                        Me.TXT_MxULT.Visible = True
                        Me.LAB_M3.Visible = True
                        Me.LAB_M2.Visible = True
                        Me.LAB_FS_STRused.Visible = True
                        Me.LAB_FS_STR.Visible = True
                        Me.TAB_SlabResults.Visible = True
                        Me.LAB_MUC1.Visible = True
                        Me.TXT_MuC.Visible = True
                        Me.LAB_M12.Visible = True

                        ' Slab forces and capacities are shown to two decimals, and uBottom uses
                        ' the RoundA setting. A missing per-stage array ends this block silently,
                        ' leaving the remaining slab boxes unchanged.
                        Try
                            Me.TXT_ML.Text = Math.Round(MySPT.ML(CurStage), 2)
                            Me.TXT_MLfactored.Text = Math.Round(MySPT.MLfactored(CurStage), 2)
                            Me.TXT_MR.Text = Math.Round(MySPT.MR(CurStage), 2)
                            Me.TXT_MRfactored.Text = Math.Round(MySPT.MRfactored(CurStage), 2)
                            Me.TXT_VL.Text = Math.Round(MySPT.VL(CurStage), 2)
                            Me.TXT_VLdesign.Text = Math.Round(MySPT.VLfactored(CurStage), 2)
                            Me.TXT_VR.Text = Math.Round(MySPT.VR(CurStage), 2)
                            Me.TXT_VRdesign.Text = Math.Round(MySPT.VRfactored(CurStage), 2)
                            Me.TXT_MuC.Text = Math.Round(MySPT.MCFactored(CurStage), 2)
                            Me.TXT_VcapL.Text = Math.Round(MySPT.VultL(CurStage), 2)
                            Me.TXT_VCapR.Text = Math.Round(MySPT.VultR(CurStage), 2)
                            Me.Label19.Text = Math.Round(MySPT.MxULTtop(CurStage), 2)
                            Me.TXT_Ubotton.Text = Math.Round(MySPT.uBottom(CurStage), MODprojectInfo.GeneralInfo.RoundA)
                        Catch ex As Exception
                        End Try

                End Select

                Try
                    ' The ultimate safety factor is shown to three decimals for every Type; if it
                    ' cannot be read, the label keeps its old text.
                    Me.LAB_FS_STRused.Text = Math.Round(MySPT.FS_ULT(CurStage), 3)
                Catch ex As Exception
                End Try

                ' Fixed (4) and spring (5) supports have no capacity checks, so the Else branch
                ' shows only axial force and writes N/A into the capacity, moment and check
                ' fields.
                If (MySPT.Type <> 4) And (MySPT.Type <> 5) Then
                    Me.TXT_PallSTR.Text = Math.Round(MySPT.PallSTR(CurStage), MyF)
                    Me.TXT_PultSTR.Text = Math.Round(MySPT.PultSTR(CurStage), MyF)

                    Me.TXT_Pall.Text = Math.Round(MySPT.Pall(CurStage), MyF)
                    Me.TXT_Pult.Text = Math.Round(MySPT.Pult(CurStage), MyF)

                    ' Geotechnical capacity applies to tiebacks and to rakers that are piles; all
                    ' other types show N/A.
                    If MySPT.Type = 0 Then

                        Me.TXT_PallGEO.Text = Math.Round(MySPT.PallGEO(CurStage), MyF)
                        Me.TXT_PultGEO.Text = Math.Round(MySPT.PultGEO(CurStage), MyF)

                        ' The geotechnical safety factor text is updated only when WallIndexEnd is
                        ' negative; otherwise the label keeps its earlier text.
                        If (MySPT.WallIndexEnd < 0) Then

                            Try
                                Me.LAB_FSgeoUSED.Text = Math.Round(MySPT.FS_GEO(CurStage), 3)
                            Catch ex As Exception
                            End Try

                        End If

                    ElseIf MySPT.Type = 2 And MySPT.IsPile Then

                        Me.TXT_PallGEO.Text = Math.Round(MySPT.PallGEO(CurStage), MyF)
                        Me.TXT_PultGEO.Text = Math.Round(MySPT.PultGEO(CurStage), MyF)
                    Else
                        Me.TXT_PallGEO.Text = "N/A"
                        Me.TXT_PultGEO.Text = "N/A"
                    End If

                    ' Struts and rakers report moments about both axes. A slab reports only Mx,
                    ' and its My boxes show N/A.
                    If MySPT.Type = 1 Or MySPT.Type = 2 Then
                        Me.TXT_MxALL.Text = Math.Round(MySPT.MxALL(CurStage), MyM)
                        Me.TXT_MyALL.Text = Math.Round(MySPT.MyALL(CurStage), MyM)
                        Me.TXT_MxULT.Text = Math.Round(MySPT.MxULT(CurStage), MyM)
                        Me.TXT_MyULT.Text = Math.Round(MySPT.MyULT(CurStage), MyM)

                    ElseIf MySPT.Type = 3 Then
                        Me.TXT_MxULT.Text = Math.Round(MySPT.MxULT(CurStage), MyM)
                        Me.TXT_MxALL.Text = Math.Round(MySPT.MxALL(CurStage), MyM)
                        Me.TXT_MyALL.Text = "N/A"
                        Me.TXT_MyULT.Text = "N/A"
                    Else
                        Me.TXT_MxULT.Text = "N/A"
                        Me.TXT_MxALL.Text = "N/A"
                        Me.TXT_MyALL.Text = "N/A"
                        Me.TXT_MyULT.Text = "N/A"
                    End If

                    '''''STRESS CHECK...
                    Try
                        Me.TXT_StressCheck.Text = Math.Round(MySPT.StressCheck(CurStage), 3)
                    Catch ex As Exception
                    End Try

                Else
                    Me.TXT_Paxial.Text = Math.Round(MySPT.Fx(CurStage), 1)
                    Me.TXT_PaxialLF.Text = Math.Round(MySPT.Fx(CurStage) / MySPT.S, 1)

                    Me.TXT_PallSTR.Text = "N/A"
                    Me.TXT_PallGEO.Text = "N/A"
                    Me.TXT_PultSTR.Text = "N/A"
                    Me.TXT_PultGEO.Text = "N/A"
                    Me.TXT_StressCheck.Text = "N/A"
                    Me.TXT_Pall.Text = "N/A"
                    Me.TXT_Pult.Text = "N/A"
                    Me.TXT_MxULT.Text = "N/A"
                    Me.TXT_MxALL.Text = "N/A"
                    Me.TXT_MyALL.Text = "N/A"
                    Me.TXT_MyULT.Text = "N/A"
                    Me.LAB_FSgeoUSED.Text = "N/A"
                End If

                ' The calculation text boxes are overwritten only when this stage has a text, so a
                ' Nothing entry leaves the previous stage's text in place.
                If MySPT.CapGEOcalc(CurStage) IsNot Nothing Then
                    Me.TXT_GeoCalc.Text = MySPT.CapGEOcalc(CurStage)
                End If
                If MySPT.CapSTRcalc(CurStage) IsNot Nothing Then
                    Me.TXT_STR_Calc.Text = MySPT.CapSTRcalc(CurStage)
                End If

            End If

        Catch ex As Exception
        End Try

        ' This runs outside the result block, so the slider follows MomentEffective even when no
        ' results exist. Errors raised by UpdateStatusParatie are ignored.
        Me.SLAB_EffectI.Value = MySPT.MomentEffective
        Try
            UpdateStatusParatie()
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Signals failure by throwing an exception whose message is meant for the user; the Validating
    ''' handlers catch it and show it on the field. The sender is late-bound as Object, so any
    ''' control with a Text property works. Zero passes, because only negative values are rejected.
    ''' </summary>
    Private Sub ValidatePositiveNumber(ByVal sender As Object)

        ''''' This sub just confirms the field is populated by a positive number, else it returns an error to the user
        If sender.Text.Length = 0 Then
            Throw New Exception("This is a required field")
        End If

        Dim MyValue As String
        Dim bSuccess As Boolean

        MyValue = sender.Text
        bSuccess = IsNumeric(MyValue)

        If bSuccess = False Then
            Throw New Exception("Enter a numeric value")
        End If

        If bSuccess = True Then
            ' The text is converted to Double only after IsNumeric has accepted it, so this
            ' conversion does not fail.
            Dim isValid As Double = sender.Text
            If isValid < 0 Then
                Throw New Exception("Enter a positive value")
            End If
        End If

    End Sub
    ''' <summary>
    ''' Unlike ValidatePositiveNumber, an empty field is filled with "0" instead of raising an
    ''' error, and negative numbers are accepted.
    ''' </summary>
    Private Sub ValidateNumber(ByVal sender As Object)

        Dim MyValue As String
        Dim bSuccess As Boolean

        ''''' This sub just confirms the field holds a number, an empty field becomes 0
        If sender.Text.Length = 0 Then
            sender.Text = "0"
        Else
            MyValue = sender.Text
            bSuccess = IsNumeric(MyValue)

            If bSuccess = False Then
                Throw New Exception("Enter a numeric value")
            End If

        End If

    End Sub


#Region "VALIDATION"

    ''' <summary>
    ''' Validated fires only when Validating did not cancel, so clearing the message here removes a
    ''' stale error once the value is accepted.
    ''' </summary>
    Private Sub TXT_X_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_X.Validated

        Me.ErrorProvider1.SetError(sender, "")

    End Sub

    ''' <summary>
    ''' X must be numeric. For a retaining wall, Find_RT_Xlimits_AtEL is called with the elevation
    ''' from TXT_Z and the MyXmin and MyXmax limits. The range check applies only while TXT_X is
    ''' enabled and includes its bounds; with limits 0 and 10, an X of 12 shows "X must be between 0
    ''' &amp; 10" and keeps the focus on the field.
    ''' </summary>
    Private Sub TXT_X_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_X.Validating

        Try

            Call Me.ValidateNumber(sender)

            Dim MyValue As Double = sender.Text
            ' If TXT_Z does not hold a number, this conversion throws, and validation of X is
            ' cancelled with that conversion message.
            Dim MyEL As Double = Me.TXT_Z.Text

            '''''CHECK FOR LIMITS OF RETAINING WALL...
            If DesignSections(nSectionCur).MyWall(MySP.WallIndex).WallType = SoilType.RetainingWall Then
                MOD_RT_WALL.Find_RT_Xlimits_AtEL(DesignSections(nSectionCur).RT_Wal(MySP.WallIndex), MyEL, MyXmin, MyXmax)
            End If

            If TXT_X.Enabled Then
                If (MyValue < MyXmin) Or (MyValue > MyXmax) Then
                    Throw New Exception("X must be between " & Math.Round(MyXmin, 2) & " & " & Math.Round(MyXmax, 2))
                End If
            End If

        Catch ERR As Exception
            ' Setting Cancel keeps the focus on the field until the value passes.
            e.Cancel = True
            Me.ErrorProvider1.SetError(sender, ERR.Message)
        End Try

    End Sub


    Private Sub TXT_Z_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Z.Validated

        Me.ErrorProvider1.SetError(sender, "")

    End Sub

    ''' <summary>
    ''' Z must be numeric and, while its box is enabled, lie between MyZmin and MyZmax, bounds
    ''' included.
    ''' </summary>
    Private Sub TXT_Z_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_Z.Validating

        Try

            Call Me.ValidateNumber(sender)

            Dim MyValue As Double = sender.Text

            If TXT_Z.Enabled = True Then
                If (MyValue < MyZmin) Or (MyValue > MyZmax) Then
                    Throw New Exception("Zmust be between " & Math.Round(MyZmin, 2) & " & " & Math.Round(MyZmax, 2))
                End If
            End If

        Catch ERR As Exception
            e.Cancel = True
            Me.ErrorProvider1.SetError(sender, ERR.Message)
        End Try

    End Sub

    Private Sub TXT_S_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_S.Validated

        Me.ErrorProvider1.SetError(sender, "")

    End Sub

    ''' <summary>
    ''' S must be present, numeric and not negative. A spacing below the typical minimum then only
    ''' prompts: 5 ft for tiebacks and 10 ft for struts in English units, otherwise 1.5 m and 3 m.
    ''' Answering Yes replaces the text, and No keeps the value without an error; for example, a
    ''' metric strut with S = 2 prompts and becomes 3 on Yes.
    ''' </summary>
    Private Sub TXT_S_Validating(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles TXT_S.Validating

        Try

            Call Me.ValidatePositiveNumber(sender)
            Dim MyValue As Double = sender.Text
            Dim sMsg As String
            Dim iRet As Integer

            If DesignSections(nSectionCur).MyInfo.UnitSystem = UnitSystem.English Then
                If MyValue < 5 And Me.RB_Tieback.Checked Then

                    sMsg = "NOTE: Typical tieback spacing >= 5 ft " & vbCrLf
                    sMsg += "Do you want to use 5 ft?"

                    iRet = MsgBox(sMsg, MsgBoxStyle.YesNo)
                    If iRet = vbYes Then sender.Text = 5
                End If

                If MyValue < 10 And Me.RB_Strut.Checked Then

                    sMsg = "NOTE: Typical strut spacing >= 10 ft " & vbCrLf
                    sMsg += "Do you want to use 10 ft?"

                    iRet = MsgBox(sMsg, MsgBoxStyle.YesNo)
                    If iRet = vbYes Then sender.Text = 10
                End If
            Else
                If MyValue < 1.5 And Me.RB_Tieback.Checked Then

                    sMsg = "NOTE: Typical tieback spacing >= 1.5 m " & vbCrLf
                    sMsg += "Do you want to use 1.5?"

                    iRet = MsgBox(sMsg, MsgBoxStyle.YesNo)
                    If iRet = vbYes Then sender.Text = 1.5
                End If

                If MyValue < 3 And Me.RB_Strut.Checked Then

                    sMsg = "NOTE: Typical strut spacing >= 3 m" & vbCrLf
                    sMsg += "Do you want to use 3m?"

                    iRet = MsgBox(sMsg, MsgBoxStyle.YesNo)
                    If iRet = vbYes Then sender.Text = 3
                End If
            End If
        Catch ERR As Exception
            e.Cancel = True
            Me.ErrorProvider1.SetError(sender, ERR.Message)
        End Try

    End Sub
    ''' <summary>
    ''' Clears any error shown on the free-length box once its value is accepted.
    ''' </summary>
    Private Sub TXT_Lfree_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles TXT_Lfree.Validated

        Me.ErrorProvider1.SetError(sender, "")

    End Sub

#End Region

End Class
