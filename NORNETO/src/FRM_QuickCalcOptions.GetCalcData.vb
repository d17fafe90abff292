' Copies the settings of the currently selected option group on this form into one design
' section's per-stage records. OptionSelect1 picks a single group, and the stage range comes from
' the three RB_Prest radio buttons. The range is applied to the left stages (Stages), the right
' stages (StagesR) or both, depending on EditRight and EditBoth. Some groups write only
' section-wide fields and jump straight to the exit label, skipping every later block. Every value
' is read straight from control Text or Checked at call time, so the controls must already hold
' the wanted values when GetCalcData is called.
Partial Public Class FRM_QuickCalcOptions
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' MyN is the stage the form was opened for: it is the single stage in "this stage" mode and
    ''' the source stage when settlement options are copied. Most branches write through DS, but
    ''' options 7, 8 (loop bounds), 11 and 15 also read or write DesignSections(nDesignSection) or
    ''' DesignSections(nDES) directly, so those writes land in that array entry whatever DS refers
    ''' to. Text that CInt or CDbl cannot convert raises an exception here, and it is not caught
    ''' except inside the option 15 and right-side Try blocks.
    ''' </summary>
    Private Sub GetCalcData(ByVal MyN As Integer, ByVal EditRight As Boolean, ByVal EditBoth As Boolean, ByRef DS As DesignSection)

        Dim i As Integer
        ' If none of the three range radio buttons is checked, both bounds stay 0, so only stage 0
        ' is updated.
        Dim i1Stage As Integer
        Dim i2Stage As Integer
        Dim MyString As String
        Dim j As Integer
        Dim FSNumber As Short
        Dim ByValue As Double = -1

        '
        ' *** SET STAGE NUMBERS FOR DESIGN SECTION ANALYSIS
        '
        If RB_PrestAll.Checked = True Then
            ' The range runs from 0 through Nst inclusive, so the stage arrays must have at least
            ' Nst + 1 entries for the per-stage loops below to stay in bounds.
            i1Stage = 0 : i2Stage = Nst
        End If
        If RB_PrestThisStage.Checked = True Then
            ' The range is one stage; for example, MyN = 3 updates only index 3.
            i1Stage = MyN : i2Stage = MyN
        End If
        If RB_PrestFromTo.Checked = True Then
            ' Both ends are inclusive; entering 2 and 4 updates stages 2, 3 and 4 on each side
            ' being edited. If the first number is larger than the second, the For loops below run
            ' zero times.
            i1Stage = CInt(TXT_Pr1.Text) : i2Stage = CInt(TXT_Pr2.Text)
        End If
        '
        ' *** SAVE STATISTICS EQUATION PARAMETERS. 
        '
        If OptionSelect1 = 9 Then
            ' The statistics parameters are section-level values. Option 9 has no per-stage
            ' branch; it also sets UseActualKpEquationsInParatie at the very end of the method.
            DS.STAT_nITER = CInt(TXT_STAT_nIter.Text)
            DS.STAT_Confidence = CDbl(TXT_Confidence.Text)
            DS.STAT_AutoSTRconfidence = CHK_STAT_AutoSTRConfidence.Checked
        End If

        '
        ' *** IF STRIP OR DISCRETE, SAVE THE PARATIE USE FLAG. LOOP THROUGH ALL STAGES. 
        '
        If OptionSelect1 = 7 Or OptionSelect1 = 8 Then
            ' For strip and discrete loads, every stage gets the same paratie flag and beta,
            ' ignoring the selected range. The loop bound comes from
            ' DesignSections(nDesignSection) rather than from DS, so the two arrays are expected
            ' to have the same length. The range-dependent part of options 7 and 8 runs later,
            ' after the left-side block.
            For i = 0 To DesignSections(nDesignSection).Stages.GetUpperBound(0)
                DS.Stages(i).STRIP_UseParatie = CHK_STRIP_Paratie.Checked
                DS.Stages(i).STRIP_BETA = CDbl(TXT_STRIP_BETA.Text)
            Next
            ' Right-side stages are updated only when the section uses a right wall, with the same
            ' upper bound as the left loop.
            If DS.UseRightWall = True Then
                For i = 0 To DesignSections(nDesignSection).Stages.GetUpperBound(0)
                    DS.StagesR(i).STRIP_UseParatie = CHK_STRIP_Paratie.Checked
                    DS.StagesR(i).STRIP_BETA = CDbl(TXT_STRIP_BETA.Text)
                Next
            End If
        End If
        '
        ' *** SAVE PARATIE OPTIONS. UPDATE ALL STAGES. 
        '
        If OptionSelect1 = 11 Then
            ' The mesh value is stored on the section and also pushed into every wall segment's
            ' DELTA, so both agree after this call.
            DesignSections(nDesignSection).PARATIE_Mesh = CDbl(TXT_Delta.Text)
            For i = 0 To DesignSections(nDesignSection).MyWall.GetUpperBound(0)
                DesignSections(nDesignSection).MyWall(i).DELTA = CDbl(TXT_Delta.Text)
            Next
            ' CBool of a CheckState gives False only for Unchecked; Checked and Indeterminate both
            ' become True.
            DesignSections(nDesignSection).ControlESP = CBool(CHK_ControlESP.CheckState)
            DesignSections(nDesignSection).PARATIE_Iterations = CInt(TXT_Paratie_Niter.Text)
            DesignSections(nDesignSection).OptionSolveUntilStage = CHK_SolveUntilStage.Checked
            ' SelectedIndex is stored unchanged, so it is -1 when no entry is selected in the
            ' combo box.
            DesignSections(nDesignSection).OptionSolveUntilStageNumber = CBX_SolveUntilStage.SelectedIndex
            DesignSections(nDesignSection).UseActualKpEquationsInParatie = CHK_UseActualKaKp.Checked
            DS.UserDrivingSide = CHK_UserDrivingSide.Checked
            DS.ProblemType = CBX_ProblemType.SelectedIndex
            ' SelectedIndex is -1 with no selection; clamping stores problem type 0 in that case
            ' (-1 becomes 0, while 2 stays 2).
            DS.ProblemType = Math.Max(0, DS.ProblemType)
            ' The paratie options are section-wide, so the jump skips all per-stage left and right
            ' updates and the option 9 tail.
            GoTo OUT_FUNCTION
        End If
        '
        ' *** SAVE PARATIE+ OPTIONS
        '
        If OptionSelect1 = 20 Then
            DS.UserDrivingSide = CHK_UserDrivingSide.Checked
            DS.ProblemType = CBX_ProblemType.SelectedIndex
            DS.ProblemType = Math.Max(0, DS.ProblemType)
            ' Like option 11, this stores only the driving-side flag and problem type (clamped to
            ' at least 0) and then leaves without touching any stage.
            GoTo OUT_FUNCTION
        End If
        '
        ' *** CAQUOT EQUATION FOR Kp
        '
        If OptionSelect1 = 12 Then
            ' The Caquot flag is written over the selected range on both sides regardless of
            ' EditRight and EditBoth.
            For i = i1Stage To i2Stage
                DS.Stages(i).Resist_CaquotEquation = CHK_KpCaquotEquation.Checked
                If DS.UseRightWall = True Then
                    ' A failure on the right side, such as StagesR being shorter than the range,
                    ' is swallowed for that stage only, and the loop goes on to the next index.
                    Try
                        DS.StagesR(i).Resist_CaquotEquation = CHK_KpCaquotEquation.Checked
                    Catch ex As Exception
                    End Try
                End If
            Next
        End If
        '
        ' *** SOIL CODES
        '
        If OptionSelect1 = 15 Then
            ' The outer Try swallows any failure, so an exception partway through the loop leaves
            ' earlier stages updated and later ones unchanged, with no message.
            Try
                Dim UseMultiCodes As Boolean = RB_Code_Multi.Checked
                Dim UseOneCase As Boolean = RB_Code_OneCase.Checked
                Dim CodeCase As Integer = CBX_SoilCodeCase.SelectedIndex
                Dim CodeIndex As Integer = CBX_SoilCode.SelectedIndex
                ' Multiple codes cannot be limited to a stage range; the user must confirm that
                ' every stage will be changed.
                If UseMultiCodes = True Then
                    MyString = "Multiple codes will have to be applied to all stages." & vbCrLf
                    MyString &= "Do you want to proceed?"
                    ' Only Yes continues. No and Cancel both exit the method with nothing changed
                    ' for this option.
                    If MsgBox(MyString, MsgBoxStyle.YesNoCancel, "Warning: Apply to All Stages") = MsgBoxResult.Yes Then
                        i1Stage = 0
                        ' On Yes the range is widened to every stage of DesignSections(nDES); with
                        ' five stages that is 0 through 4, replacing any range chosen by the radio
                        ' buttons.
                        i2Stage = DesignSections(nDES).Stages.GetUpperBound(0)
                    Else
                        Exit Sub
                    End If
                End If
                ' This branch writes to DesignSections(nDES) directly rather than to DS, and the
                ' right side is updated whenever the section has a right wall, regardless of
                ' EditRight and EditBoth.
                For i = i1Stage To i2Stage
                    DesignSections(nDES).Stages(i).UseMultipleCodes = UseMultiCodes
                    DesignSections(nDES).Stages(i).SoilCode_Use = UseOneCase
                    ' The code index and case are written only in one-case mode, so switching
                    ' modes keeps each stage's earlier index and case.
                    If UseOneCase = True Then
                        DesignSections(nDES).Stages(i).SoilCode_Index = CodeIndex
                        DesignSections(nDES).Stages(i).SoilCode_Case = CodeCase
                    End If
                    ' The inner Try keeps a right-side failure on one stage from stopping the
                    ' left-side updates for the stages that follow.
                    Try
                        If DesignSections(nDES).UseRightWall = True Then
                            DesignSections(nDES).StagesR(i).UseMultipleCodes = UseMultiCodes
                            DesignSections(nDES).StagesR(i).SoilCode_Use = UseOneCase
                            If UseOneCase = True Then
                                DesignSections(nDES).StagesR(i).SoilCode_Index = CodeIndex
                                DesignSections(nDES).StagesR(i).SoilCode_Case = CodeCase
                            End If
                        End If
                    Catch ex As Exception
                    End Try
                Next
            Catch ex As Exception
            End Try
        End If
        '
        ' *** SLOPE STABILITY SOIL CODE
        '
        If OptionSelect1 = 18 Then
            Dim SlopeCodeCase As Integer = CBX_SoilCodeCase.SelectedIndex
            Dim SlopeCodeIndex As Integer = CBX_SoilCode.SelectedIndex
            ' The slope stability code is stored only on the first SlopeSR entry of
            ' DesignSections(nDES); stage range and side flags play no part.
            DesignSections(nDES).SlopeSR(0).SoilCode_Index = SlopeCodeIndex
            DesignSections(nDES).SlopeSR(0).SoilCode_Case = SlopeCodeCase
        End If

        '
        ' *** UPDATE CLOUGH & BASAL FS FLAGS
        '
        If OptionSelect1 = 19 Then
            ' The basal and Clough flags follow the selected range on the left side and, when a
            ' right wall exists, on the right side, regardless of EditRight and EditBoth.
            ' Right-side errors are swallowed per stage.
            For i = i1Stage To i2Stage
                DS.Stages(i).Calculate_BasalFS = CHK_BasalFS.Checked
                DS.Stages(i).Clough_Calculate = CHK_Clough.Checked
                If DS.UseRightWall = True Then
                    Try
                        DS.StagesR(i).Calculate_BasalFS = CHK_BasalFS.Checked
                        DS.StagesR(i).Clough_Calculate = CHK_Clough.Checked
                    Catch ex As Exception
                    End Try
                End If

            Next
        End If


        '
        ' *** TENSION CHECK
        '
        If OptionSelect1 = 22 Then
            ' The tension option is one section-level flag taken from CHK_AllowTension; the jump
            ' skips all per-stage work.
            DS.OptionNoTension = CHK_AllowTension.Checked
            GoTo OUT_FUNCTION
        End If
        '
        ' *** SAVE LEFT SIDE DATA
        '
        If EditRight = False Or EditBoth = True Then
            '
            ' *** LOOP OVER ALL STAGES
            '
            For i = i1Stage To i2Stage
                '
                ' *** ACTIVE DRIVING EARTH PRESSURE
                '
                If OptionSelect1 = 0 Then
                    ' The left-side block runs when EditRight is False, or when EditBoth is True.
                    ' Options 0 to 3 each set exactly one of the seven Drive_ flags to True and
                    ' clear the other six, so a stage always ends with a single driving pressure
                    ' method after any of them.
                    DS.Stages(i).Drive_Ka = False
                    DS.Stages(i).Drive_Ko = False
                    DS.Stages(i).Drive_Peck = False
                    DS.Stages(i).Drive_KaTrapezoid = True
                    DS.Stages(i).Drive_TwoStep_Rect = False
                    DS.Stages(i).Drive_Custom = False
                    DS.Stages(i).Drive_FHWA = False
                    ' The trapezoid multiplier and the two triangle heights are stored together
                    ' for each stage in the range.
                    DS.Stages(i).Drive_Ka_Mult = CDbl(TXT_KaTrapezoid.Text)
                    DS.Stages(i).Drive_Ka_Htri = CDbl(TXT_HtriangKa.Text)
                    DS.Stages(i).Drive_Ka_HtriBot = CDbl(TXT_HtriangBot.Text)
                End If
                '
                ' *** PECK DRIVING EARTH PRESSURE
                '
                If OptionSelect1 = 1 Then
                    DS.Stages(i).Drive_Ka = False
                    DS.Stages(i).Drive_Ko = False
                    DS.Stages(i).Drive_Peck = True
                    DS.Stages(i).Drive_KaTrapezoid = False
                    DS.Stages(i).Drive_TwoStep_Rect = False
                    DS.Stages(i).Drive_Custom = False
                    DS.Stages(i).Drive_FHWA = False
                    ' Peck mode also stores the clay factor and the 50 percent stiff profile
                    ' limit.
                    DS.Stages(i).mClay = CDbl(TXT_mClays.Text)
                    DS.Stages(i).Use50PerCentLimitStiffProfiles = CHK_Use50PercentLimit.Checked
                End If
                '
                ' *** FHWA COHESIONLESS EQUATION
                '
                If OptionSelect1 = 2 Then
                    DS.Stages(i).Drive_Ka = False
                    DS.Stages(i).Drive_Ko = False
                    DS.Stages(i).Drive_Peck = False
                    DS.Stages(i).Drive_KaTrapezoid = False
                    DS.Stages(i).Drive_TwoStep_Rect = False
                    DS.Stages(i).Drive_Custom = False
                    DS.Stages(i).Drive_FHWA = True
                    DS.Stages(i).mClay = CDbl(TXT_mClays.Text)
                    ' FHWA mode reads its multiplier from TXT_KaTrapezoid2, not from the trapezoid
                    ' box used by option 0, while mClay and the stiff limit share controls with
                    ' option 1.
                    DS.Stages(i).Drive_Ka_Mult = CDbl(TXT_KaTrapezoid2.Text)
                    DS.Stages(i).Use50PerCentLimitStiffProfiles = CHK_Use50PercentLimit.Checked

                End If
                '
                ' *** TWO-STEP DRIVING EARTH PRESSURE
                '
                If OptionSelect1 = 3 Then
                    DS.Stages(i).Drive_Ka = False
                    DS.Stages(i).Drive_Ko = False
                    DS.Stages(i).Drive_Peck = False
                    DS.Stages(i).Drive_KaTrapezoid = False
                    DS.Stages(i).Drive_TwoStep_Rect = True
                    DS.Stages(i).Drive_Custom = False
                    DS.Stages(i).Drive_FHWA = False
                    ' Two-step mode stores its two multipliers from their own text boxes.
                    DS.Stages(i).Drive_TwoStep_RM1 = CDbl(TXT_Drive_TwoStep_RM1.Text)
                    DS.Stages(i).Drive_TwoStep_RM2 = CDbl(TXT_Drive_TwoStep_RM2.Text)
                End If
                '
                ' *** PASSIVE RESISTANCE MULTIPLIER
                '
                If OptionSelect1 = 4 Then
                    ' Options 4 and 10 each select one of the four Resist_ modes and clear the
                    ' others; option 4 also stores the Kp divisor.
                    DS.Stages(i).Resist_Ko = False
                    DS.Stages(i).Resist_Kp = False
                    DS.Stages(i).Resist_Ko_Custom = False
                    DS.Stages(i).Resist_KpMult = True
                    DS.Stages(i).Resist_KpDIV = CDbl(TXT_KpDiv.Text)
                End If
                '
                ' *** PASSIVE RESISTANCE MULTIPLIER
                '
                If OptionSelect1 = 10 Then
                    ' Option 10 selects the custom Ko mode and stores its multiplier, clearing the
                    ' Kp multiplier mode set by option 4.
                    DS.Stages(i).Resist_Ko = False
                    DS.Stages(i).Resist_Kp = False
                    DS.Stages(i).Resist_Ko_Custom = True
                    DS.Stages(i).Resist_KpMult = False
                    DS.Stages(i).Resist_Ko_M = CDbl(TXT_KoPass.Text)
                End If
                '
                ' *** MODIFIED ELASTIC EQUATIONS
                '
                If OptionSelect1 = 5 Then
                    DS.Stages(i).EQ_Utop = CDbl(TXT_EQ_Ptop.Text)
                    DS.Stages(i).EQ_Ubot = CDbl(TXT_EQ_Pbot.Text)
                    DS.Stages(i).EQ_Ztop = CDbl(TXT_EQ_Ztop.Text)
                    DS.Stages(i).EQ_Zbot = CDbl(TXT_EQ_Zbot.Text)
                    ' Ru and the permeability flag are saved only when stage 0 uses springs;
                    ' otherwise these stages keep their old values.
                    If (DS.Stages(0).UseSprings = True) Then
                        DS.Stages(i).EQ_Ru = CDbl(TXT_EQ_Ru.Text)
                        ' A kFlag of 1 means pervious and 0 impervious. If neither radio button is
                        ' checked, the flag is left unchanged.
                        If RB_EQ_Pervious.Checked = True Then DS.Stages(i).EQ_kFlag = 1 Else If RB_EQ_Impervious.Checked = True Then DS.Stages(i).EQ_kFlag = 0
                    End If
                End If
                '
                ' *** UPDATE SETTLEMENT OPTIONS
                '
                If OptionSelect1 = 6 Then
                    ' SETTL_Calc is not read from a control; each stage in the range copies the
                    ' value already held by stage MyN, so stage MyN is the source for the whole
                    ' range.
                    DS.Stages(i).SETTL_Calc = DS.Stages(MyN).SETTL_Calc
                    DS.Stages(i).SETTL_Spring_Clough = CHK_SETTL_SpringClough.Checked
                    DS.Stages(i).SETTL_SupportsArePermanent = CHK_SupportsArePermanent.Checked
                    ' The remaining settlement values come from controls; SETTL_nD must be integer
                    ' text, while the others are parsed as Double.
                    DS.Stages(i).SETTL_nD = CInt(TXT_SETTL_nD.Text)
                    DS.Stages(i).SETTL_DcminF = CDbl(TXT_SETTL_DcminF.Text)
                    DS.Stages(i).SETTL_DsF = CDbl(TXT_SETTL_DsF.Text)
                    DS.Stages(i).SETTL_iFP = CDbl(TXT_SETTL_iFP.Text)
                    DS.Stages(i).SETTL_RAT_CANT = CDbl(SETTL_RAT_CANT.Text)
                    DS.Stages(i).SETTL_RAT_SUP_INPLACE = CDbl(SETTL_RAT_SUP_INPLACE.Text)
                    DS.Stages(i).SETTL_RAT_SUP_REMOVED = CDbl(SETTL_RAT_SUP_REMOVED.Text)
                End If
                '
                ' *** UPDATE Kp WITH CAOQUOT
                '
                If OptionSelect1 = 13 Then
                    ' All three flags are cleared first, so each radio choice starts from a known
                    ' state. Rankine, or no radio checked at all, leaves all three False.
                    DS.Stages(i).Resist_UseCaquot = False
                    DS.Stages(i).Resist_UseLancellotta = False
                    DS.Stages(i).UseWallFRP = False

                    ' Coulomb sets only wall friction; Lancellotta and Caquot also set wall
                    ' friction plus their own flag.
                    If RB_Kp_Rankine.Checked = True Then
                    ElseIf RB_Kp_Coulomb.Checked = True Then
                        DS.Stages(i).UseWallFRP = True
                    ElseIf RB_Kp_Lancelotta.Checked = True Then
                        DS.Stages(i).UseWallFRP = True
                        DS.Stages(i).Resist_UseLancellotta = True
                    ElseIf RB_KpCaquot.Checked = True Then
                        DS.Stages(i).UseWallFRP = True
                        DS.Stages(i).Resist_UseCaquot = True
                    End If

                End If
                '
                ' *** LIMIT PASSIVE PRESSURE
                '
                If OptionSelect1 = 16 Then
                    ' The cap value is stored even when the limit checkbox is cleared, so it is
                    ' kept for later use.
                    DS.Stages(i).UseMaxPassivePressure = CHK_LimitPassive.Checked
                    DS.Stages(i).PassiveMaxPressure = CDbl(TXT_PassiveMaxPressure.Text)
                End If
                '
                ' *** WEDGE ANALYSIS OPTIONS
                '
                If OptionSelect1 = 17 Then
                    ' The wedge force flags, the optimization flag and the four min/max bounds are
                    ' copied as entered, with no check that a minimum is below its maximum.
                    DS.Stages(i).Wedge_ForcePAS = CHK_ForceWedge.Checked
                    DS.Stages(i).Wedge_ForceACT = CHK_Wedge_ACT.Checked
                    DS.Stages(i).UseWedgeOptimization = CHK_OptimizeWedge.Checked
                    DS.Stages(i).Wedge_ACTmax = CDbl(TXT_WactMAX.Text)
                    DS.Stages(i).Wedge_ACTmin = CDbl(TXT_WactMIN.Text)
                    DS.Stages(i).Wedge_PASmax = CDbl(TXT_WpassMax.Text)
                    DS.Stages(i).Wedge_PASmin = CDbl(TXT_WpassMIN.Text)
                End If
                '
                ' *** TOE OPTIONS
                '
                If OptionSelect1 = 21 Then
                    ' The three toe flags are stored per stage with no link between them, so any
                    ' combination can be saved.
                    DS.Stages(i).Use_FS_PAS = CHK_Toe_UseFSpass.Checked
                    DS.Stages(i).Use_FS_ROT = CHK_Toe_UseFSrot.Checked
                    DS.Stages(i).Use_FS_Embed = CHK_Toe_UseLength.Checked
                End If

            Next 'i... calculation stages

        End If 'editright/editboth-false option.....

        ' This block runs whatever EditRight and EditBoth are, but it uses the selected range,
        ' while the earlier strip and discrete block covered every stage.
        If OptionSelect1 = 7 Or OptionSelect1 = 8 Then 'strip/discrete... find lateral earth pressure option...
            For i = i1Stage To i2Stage
                DS.Stages(i).mElasticLoads = CDbl(TXT_mElastic.Text)
                DS.Stages(i).UseElasticityRigidityEquations = CHK_UseWallRigidity.Checked
            Next
            ' The right-side elastic load values follow the same range, but only when the section
            ' uses a right wall.
            If DS.UseRightWall = True Then
                For i = i1Stage To i2Stage
                    DS.StagesR(i).mElasticLoads = CDbl(TXT_mElastic.Text)  ' elastic load calculation option...
                    DS.StagesR(i).UseElasticityRigidityEquations = CHK_UseWallRigidity.Checked
                Next
            End If
        End If
        '
        ' -------------------------------------------------------------------------------------------------------------
        ' *** EDITRIGHT OR EDITBOTH - RIGHT
        ' -------------------------------------------------------------------------------------------------------------
        '
        If EditRight = True Or EditBoth = True Then 'save right side data...
            '
            ' *** LOOP OVER ALL STAGES
            '
            For i = i1Stage To i2Stage
                '
                ' *** ACTIVE DRIVING EARTH PRESSURE
                '
                If OptionSelect1 = 0 Then
                    ' The right-side block runs when EditRight or EditBoth is True. It mirrors the
                    ' left block option by option on StagesR, without the Try guards used
                    ' elsewhere, so StagesR must cover the whole range.
                    DS.StagesR(i).Drive_Ka = False
                    DS.StagesR(i).Drive_Ko = False
                    DS.StagesR(i).Drive_Peck = False
                    DS.StagesR(i).Drive_KaTrapezoid = True
                    DS.StagesR(i).Drive_TwoStep_Rect = False
                    DS.StagesR(i).Drive_Custom = False
                    DS.StagesR(i).Drive_FHWA = False
                    DS.StagesR(i).Drive_Ka_Mult = CDbl(TXT_KaTrapezoid.Text)
                    DS.StagesR(i).Drive_Ka_Htri = CDbl(TXT_HtriangKa.Text)
                    DS.StagesR(i).Drive_Ka_HtriBot = CDbl(TXT_HtriangBot.Text)

                End If
                '
                ' *** PECK DRIVING EARTH PRESSURE
                '
                If OptionSelect1 = 1 Then
                    DS.StagesR(i).Drive_Ka = False
                    DS.StagesR(i).Drive_Ko = False
                    DS.StagesR(i).Drive_Peck = True
                    DS.StagesR(i).Drive_KaTrapezoid = False
                    DS.StagesR(i).Drive_TwoStep_Rect = False
                    DS.StagesR(i).Drive_Custom = False
                    DS.StagesR(i).Drive_FHWA = False
                    DS.StagesR(i).mClay = CDbl(TXT_mClays.Text)
                    DS.StagesR(i).Use50PerCentLimitStiffProfiles = CHK_Use50PercentLimit.Checked

                End If

                '
                ' *** FHWA COHESIONLESS EQUATION
                '
                If OptionSelect1 = 2 Then
                    DS.StagesR(i).Drive_Ka = False
                    DS.StagesR(i).Drive_Ko = False
                    DS.StagesR(i).Drive_Peck = False
                    DS.StagesR(i).Drive_KaTrapezoid = False
                    DS.StagesR(i).Drive_TwoStep_Rect = False
                    DS.StagesR(i).Drive_Custom = False
                    DS.StagesR(i).Drive_FHWA = True
                    DS.StagesR(i).mClay = CDbl(TXT_mClays.Text)
                    DS.StagesR(i).Drive_Ka_Mult = CDbl(TXT_KaTrapezoid2.Text)
                    DS.StagesR(i).Use50PerCentLimitStiffProfiles = CHK_Use50PercentLimit.Checked

                End If
                '
                ' *** TWO-STEP DRIVING EARTH PRESSURE
                '
                If OptionSelect1 = 3 Then
                    DS.StagesR(i).Drive_Ka = False
                    DS.StagesR(i).Drive_Ko = False
                    DS.StagesR(i).Drive_Peck = False
                    DS.StagesR(i).Drive_KaTrapezoid = False
                    DS.StagesR(i).Drive_TwoStep_Rect = True
                    DS.StagesR(i).Drive_Custom = False
                    DS.StagesR(i).Drive_FHWA = False
                    DS.StagesR(i).Drive_TwoStep_RM1 = CDbl(TXT_Drive_TwoStep_RM1.Text)
                    DS.StagesR(i).Drive_TwoStep_RM2 = CDbl(TXT_Drive_TwoStep_RM2.Text)
                End If
                '
                ' *** PASSIVE RESISTANCE MULTIPLIER
                '
                If OptionSelect1 = 4 Then
                    DS.StagesR(i).Resist_Ko = False
                    DS.StagesR(i).Resist_Kp = False
                    DS.StagesR(i).Resist_Ko_Custom = False
                    DS.StagesR(i).Resist_KpMult = True
                    DS.StagesR(i).Resist_KpDIV = CDbl(TXT_KpDiv.Text)
                End If
                '
                ' *** PASSIVE RESISTANCE MULTIPLIER
                '
                If OptionSelect1 = 10 Then
                    DS.StagesR(i).Resist_Ko = False
                    DS.StagesR(i).Resist_Kp = False
                    DS.StagesR(i).Resist_Ko_Custom = True
                    DS.StagesR(i).Resist_KpMult = False
                    DS.StagesR(i).Resist_Ko_M = CDbl(TXT_KoPass.Text)
                End If
                '
                ' *** MODIFIED ELASTIC EQUATIONS
                '
                If OptionSelect1 = 5 Then
                    DS.StagesR(i).EQ_Utop = CDbl(TXT_EQ_Ptop.Text)
                    DS.StagesR(i).EQ_Ubot = CDbl(TXT_EQ_Pbot.Text)
                    DS.StagesR(i).EQ_Ztop = CDbl(TXT_EQ_Ztop.Text)
                    DS.StagesR(i).EQ_Zbot = CDbl(TXT_EQ_Zbot.Text)
                    ' The spring test reads left stage 0 even on the right side, so right-side Ru
                    ' and kFlag depend on the left wall's spring setting.
                    If (DS.Stages(0).UseSprings = True) Then
                        DS.StagesR(i).EQ_Ru = CDbl(TXT_EQ_Ru.Text)
                        If RB_EQ_Pervious.Checked = True Then DS.StagesR(i).EQ_kFlag = 1 Else If RB_EQ_Impervious.Checked = True Then DS.StagesR(i).EQ_kFlag = 0
                    End If
                End If
                '
                ' *** SAVE SETTLEMENT OPTIONS
                '
                If OptionSelect1 = 6 Then
                    ' On the right side, the settlement calculation choice is copied from right
                    ' stage MyN, not from the left.
                    DS.StagesR(i).SETTL_Calc = DS.StagesR(MyN).SETTL_Calc
                    DS.StagesR(i).SETTL_Spring_Clough = CHK_SETTL_SpringClough.Checked
                    DS.StagesR(i).SETTL_SupportsArePermanent = CHK_SupportsArePermanent.Checked
                    DS.StagesR(i).SETTL_nD = CInt(TXT_SETTL_nD.Text)
                    DS.StagesR(i).SETTL_DcminF = CDbl(TXT_SETTL_DcminF.Text)
                    DS.StagesR(i).SETTL_DsF = CDbl(TXT_SETTL_DsF.Text)
                    DS.StagesR(i).SETTL_iFP = CDbl(TXT_SETTL_iFP.Text)
                    DS.StagesR(i).SETTL_RAT_CANT = CDbl(SETTL_RAT_CANT.Text)
                    DS.StagesR(i).SETTL_RAT_SUP_INPLACE = CDbl(SETTL_RAT_SUP_INPLACE.Text)
                    DS.StagesR(i).SETTL_RAT_SUP_REMOVED = CDbl(SETTL_RAT_SUP_REMOVED.Text)
                End If
                '
                ' *** UPDATE Kp WITH CAOQUOT
                '
                If OptionSelect1 = 13 Then
                    ' As on the left, the three flags are cleared before the radio choice sets
                    ' them, and Rankine leaves all three False.
                    DS.StagesR(i).Resist_UseCaquot = False
                    DS.StagesR(i).Resist_UseLancellotta = False
                    DS.StagesR(i).UseWallFRP = False

                    If RB_Kp_Rankine.Checked = True Then
                    ElseIf RB_Kp_Coulomb.Checked = True Then
                        DS.StagesR(i).UseWallFRP = True
                    ElseIf RB_Kp_Lancelotta.Checked = True Then
                        DS.StagesR(i).UseWallFRP = True
                        DS.StagesR(i).Resist_UseLancellotta = True
                    ElseIf RB_KpCaquot.Checked = True Then
                        DS.StagesR(i).UseWallFRP = True
                        DS.StagesR(i).Resist_UseCaquot = True
                    End If
                End If
                '
                ' *** LIMIT PASSIVE PRESSURE
                '
                If OptionSelect1 = 16 Then
                    DS.StagesR(i).UseMaxPassivePressure = CHK_LimitPassive.Checked
                    DS.StagesR(i).PassiveMaxPressure = CDbl(TXT_PassiveMaxPressure.Text)
                End If

                ' The right-side wedge options are copied from the same controls as the left, with
                ' the same bounds.
                If OptionSelect1 = 17 Then
                    DS.StagesR(i).Wedge_ForcePAS = CHK_ForceWedge.Checked
                    DS.StagesR(i).Wedge_ForceACT = CHK_Wedge_ACT.Checked
                    DS.StagesR(i).UseWedgeOptimization = CHK_OptimizeWedge.Checked
                    DS.StagesR(i).Wedge_ACTmax = CDbl(TXT_WactMAX.Text)
                    DS.StagesR(i).Wedge_ACTmin = CDbl(TXT_WactMIN.Text)
                    DS.StagesR(i).Wedge_PASmax = CDbl(TXT_WpassMax.Text)
                    DS.StagesR(i).Wedge_PASmin = CDbl(TXT_WpassMIN.Text)
                End If
                '
                ' *** TOE OPTIONS
                '
                If OptionSelect1 = 21 Then
                    DS.StagesR(i).Use_FS_PAS = CHK_Toe_UseFSpass.Checked
                    DS.StagesR(i).Use_FS_ROT = CHK_Toe_UseFSrot.Checked
                    DS.StagesR(i).Use_FS_Embed = CHK_Toe_UseLength.Checked
                End If
            Next
        End If
        '
        '   STATISTICS BASED KA/KP
        '
        If OptionSelect1 = 9 Then
            ' Option 9 finishes here by storing the Ka/Kp equation flag on DS, after the
            ' statistics parameters saved near the start.
            DS.UseActualKpEquationsInParatie = CHK_UseActualKaKp.Checked
        End If
        '
        '   OUT
        '
OUT_FUNCTION:
    End Sub

End Class
