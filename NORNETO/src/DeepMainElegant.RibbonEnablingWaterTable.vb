' Manages the water-table inputs and which ribbon controls are enabled on the main form, and
' re-syncs the form after edits. The three water text boxes write the elevations they hold into
' the Water arrays of the parent design section for the current stage. The same value is then
' mirrored into the section index returned by CheckLinkedDS_Limitations, and the tree is
' refreshed. Each water handler ends with refreshViews and Me.Invalidate, which raises the form's
' Invalidated event. That handler saves the section list, rebuilds the tree when flagged, redraws
' the section GUI and reselects the boring. The enabling routines switch controls on the first
' stage's UseSprings, on calculation flags, or on whether the section is a parent.
Option Strict Off
Option Explicit On

Imports DevExpress.XtraReports
Imports System.Drawing.Printing
Imports System.Math
Imports System.ComponentModel
Imports DevExpress.XtraPrinting


Partial Public Class DeepMainElegant
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs on every invalidation of the form, including the one each water handler raises at its
    ''' end. Each step has its own Try, so one failure (for example no valid nDesignSection) does
    ''' not stop the later steps.
    ''' </summary>
    Private Sub Me_Invalidate(sender As Object, e As EventArgs) Handles Me.Invalidated
        ' SAVE ANY CHANGES TO SECTION LIST
        Dim i As Integer
        Try
            ' Saves edits made in the section list back into DesignSections before anything below
            ' reads from it.
            Call MOD_DesignSections.Update_DesignSectionElegant(LST_Sections, listDesignSections, DesignSections)
        Catch ex As Exception
        End Try

        ' Update current design section tree view
        Try
            ' The tree is rebuilt only when another routine has raised UpdateGenTreeNow. The flags
            ' are cleared afterwards so the next invalidation does not rebuild it again.
            If UpdateGenTreeNow = True Then
                Call Update_TreeALL(TREE_ALL, UpdateTreeAll, UpdateTreeItem, True)
                UpdateTreeItem = 0
                UpdateGenTreeNow = False
                UpdateTreeAll = False

                Call updateSectionListImages()
            End If
        Catch ex As Exception
        End Try

        ' ------------------------------------

        Try
            ' Takes the wall index from the selection, capped at the section's highest wall index.
            ' For example, selected index 1 with MyWall upper bound 0 gives 0. Any exception falls
            ' back to 0.
            i = CHK_UseWall.SelectedIndex
            i = Min(i, DesignSections(nDesignSection).MyWall.GetUpperBound(0))
        Catch ex As Exception
            i = 0
        End Try
        ' SelectedIndex is -1 when nothing is selected, and Max lifts it to 0.
        i = Max(i, 0)

        Try
            Dim n As Integer = DesignSections(nDesignSection).StageCur
            ' Index 0 draws the current stage from Stages and index 1 from StagesR. Other values
            ' draw nothing.
            If i = 0 Then
                UpdateNewGUIdesignSection(DesignSections(nDesignSection), DesignSections(nDesignSection).Stages(n))
            ElseIf i = 1 Then
                UpdateNewGUIdesignSection(DesignSections(nDesignSection), DesignSections(nDesignSection).StagesR(n))
            End If
        Catch ex As Exception
        End Try

        Try
            ' BoringIndex is stored one-based, so subtracting 1 gives the list position. A
            ' BoringIndex of 0 gives -1.
            Dim n As Integer = DesignSections(nDesignSection).BoringIndex - 1
            Call MOD_DesignSections.Update_BoringListElegant(ListBoringDS, Borings)
            ListBoringDS.SelectedIndex = n
        Catch ex As Exception
        End Try


        ' Gives focus back to the form after the redraw.
        Me.Focus()
    End Sub
    ''' <summary>
    ''' Switches the conventional-method groups and the spring toggles on tempB. The
    ''' toe-optimisation group is hidden whenever the first stage uses springs, even when tempB is
    ''' True. Only Stages(0).UseSprings decides the spring-related controls, so the first stage's
    ''' setting governs the whole section.
    ''' </summary>
    Private Sub EnableConventionalRibbons(ByVal tempB As Boolean, ByRef DS As DesignSection)
        ' CONVENTIONAL METHODS ACTIVATE OR DEACTIVATE BUTTONS
        RibbonGroup_Conventional_Methods.Enabled = tempB
        RibbonGroup_Conventional_WallEmbed.Visible = tempB
        RibbonGroup_Conventional_OptimizeToe.Enabled = tempB
        RibbonGroup_Conventional_OptimizeToe.Visible = tempB
        If DS.Stages(0).UseSprings = True Then RibbonGroup_Conventional_OptimizeToe.Visible = False
        RBTN_Results_WallFS.Enabled = True                                              ' wall FS are always shown

        ' turn off springs options
        TOG_KaC1.Visible = tempB
        TOG_KpC1.Visible = tempB
        TOG_KaC2.Visible = tempB
        TOG_KpC2.Visible = tempB

        ' ----------------------------------------------------
        ' TRENCH TYPE BUTTONS
        Dim tempB2 As Boolean = False
        ' tempB2 follows Stages(0).UseSprings. It drives the output button, the Zcut group and the
        ' strip checkbox, while the FS group stays hidden in every case.
        If DS.Stages(0).UseSprings = True Then tempB2 = True
        RBTN_PAR_ShowOutput.Enabled = tempB2
        RibbonGroup_Paratie_Zcut.Visible = tempB2
        RGROUP_PARATIE_FS.Visible = False
        CHK_UseStripParatie.Enabled = tempB2
        tempB2 = False
        If DS.Stages(0).UseSprings = True Then
            tempB2 = True
            Dim tempB3 As Boolean = DS.Stages(0).STRIP_UseParatie
        End If

        ' The theta-loads box is hidden in every case.
        TXT_ThetaLoads.Visible = False

        ' The input button, mesh delta box and separator are active only when the first stage uses
        ' springs.
        RBTN_PAR_ShowInput.Enabled = tempB2
        TXT_DeltaZ.Enabled = tempB2
        LabelMeshDelta.Visible = tempB2
        ButtonGroupMeshDeltaValue.Visible = tempB2
        SeparatorAnalysis.Visible = tempB2

        tempB2 = False
        ' The XYE output requires all three: springs in the first stage, the section calculated
        ' and the first stage calculated.
        If DS.Stages(0).UseSprings = True And DS.IsCalculated = True And DS.Stages(0).IsCalculated = True Then tempB2 = True
        RBTN_PAR_ShowXYE.Enabled = tempB2
        BTN_OpenScratch.Enabled = DS.IsCalculated
    End Sub
    ''' <summary>
    ''' Enables the result groups for stage iST. With springs in the first stage, "calculated" means
    ''' SpringIsCalculated of stage iST; otherwise it means IsCalculated.
    ''' </summary>
    Private Sub ExamineResultTabItems(ByRef DS As DesignSection, ByVal iST As Integer)

        ' -----------------------------------------------------------------
        ' CONVENTIONAL BASED METHODS
        Dim tempBconventional As Boolean = False
        Dim tempBseepage As Boolean = False

        ' A bad index no longer stops the method; execution continues with the next statement, so
        ' the ribbon assignments below still run.
        On Error Resume Next
        If DS.Stages(0).UseSprings Then
            tempBconventional = (DS.Stages(iST).SpringIsCalculated = True)
        Else
            tempBconventional = (DS.Stages(iST).IsCalculated = True)
        End If
        ' The soil-mass results need three conditions: the stage counts as calculated,
        ' Water(0).Mode for that stage equals 3, and the stage's FlowNetIsCalculated is set.
        If tempBconventional = True And DS.Water(0).Mode(iST) = 3 Then
            tempBseepage = DS.Stages(iST).FlowNetIsCalculated
        End If

        ' Torna attiva la par. grafica
        RibbonGroupDiagrams.Enabled = tempBconventional
        ' Torna attiva la par. risultati
        RibbonGroup38.Enabled = tempBconventional
        RibbonGroup36.Enabled = tempBconventional
        RibbonGroup3.Enabled = tempBconventional
        RBTN_Results_Moment.Enabled = tempBconventional
        RibbonGroup_Results_Stability.Enabled = tempBconventional
        RibbonGroup_Results_SoilMass.Enabled = tempBseepage
        BTN_OpenScratch.Enabled = DS.IsCalculated
        RibbonGroup_resultsTrench.Enabled = DS.IsCalculated
    End Sub
    ''' <summary>
    ''' Enables the editing groups only when CheckDSisParent reports that the section at DSindex is
    ''' a parent.
    ''' </summary>
    Private Sub EnableDisableParentChildTabs(ByRef DSindex As Integer)

        ' if tabs are unchanged then exit right away
        Dim tempB As Boolean = CheckDSisParent(DesignSections, DSindex)
        ' RibbonGroupPanel17 is set together with the rest below, so its current Enabled value
        ' stands for the whole set. If it already matches, nothing needs changing.
        If tempB = RibbonGroupPanel17.Enabled Then Exit Sub

        ToolStrip1.Enabled = tempB

        RibbonGroupPanel32.Enabled = tempB
        BTN_MoveModel.Enabled = tempB
        ' TASTI AGGIUNTA STRUTTURE E PUNTONI
        RibbonGroupPanel7.Enabled = tempB
        RibbonGroup16.Enabled = tempB
        ' TASTI AGGIUNTA CARICHI
        RibbonGroupPanel16.Enabled = tempB
        ' TASTI AGGIUNTA INTERFACCE
        RibbonGroupPanel17.Enabled = tempB
        RibbonGroupPanel18.Enabled = tempB
        '---
        RibbonGroupPanel25.Enabled = tempB
        RibbonGroup_AddWallBeams.Enabled = tempB
        '---------------------------
        RibbonGroupPanel20.Enabled = tempB
        RibbonGroupPanel22.Enabled = tempB
        RibbonGroup_SupportsTable.Enabled = tempB

        ' TASTI MODELLO GEOTECNICO E DIMENSIONE SCAVO
        RibbonGroupPanel_EQ1.Enabled = tempB
        RibbonGroupPanel_EQ2.Enabled = tempB
        RibbonGroupPanel_EQ3.Enabled = tempB
        RibbonGroupPanel_EQ4.Enabled = tempB

        RibbonDrop_AnalysisType.Enabled = tempB
        DRP_ProblemType.Enabled = tempB

        LabelMeshDelta.Visible = tempB
        TXT_DeltaZ.Visible = tempB

        LAB_L2.Visible = tempB
        RibbonGroup30.Enabled = tempB
        RibbonGroupPanel_WallFriction.Enabled = tempB
        ' The conventional-methods group is only forced off here, never on;
        ' EnableConventionalRibbons is what turns it back on.
        If tempB = False Then RibbonGroup_Conventional_Methods.Enabled = False
        RibbonGroupPanel24.Enabled = tempB

        RibbonTabPage10.Enabled = tempB
        RibbonGroup22.Visible = tempB
        RibbonGroup20.Enabled = tempB
        RibbonGroup48.Visible = tempB
        RibbonGroup21.Enabled = tempB
        ' TABS SLOPE STABILITY
        Ribbon_SlopeCalculate.Enabled = CHK_Slope_Use.Checked
        Ribbon_SLP_Draw.Visible = tempB

        ' TABS CRACKING
        GROUP_Cracking.Enabled = tempB
        RibbonGroup55.Enabled = tempB
        RibbonGroup_Conventional_OptimizeToe.Visible = tempB
    End Sub

    ''' <summary>
    ''' Handles both Validated and LostFocus, so a single edit can run this twice and write the same
    ''' value again.
    ''' </summary>
    Private Sub RTXT_gwt_L_Validated(sender As Object, e As EventArgs) Handles RTXT_Water_Left.Validated, RTXT_Water_Left.LostFocus
        ' change left water 
        If MyTabsAreUpdatingNow Then Exit Sub
        Dim tempI As Integer
        Dim tempI2 As Integer
        Dim iWall As Integer
        Dim tempJ As Integer = -1
        Dim K As Integer
        Dim tempB As Boolean

        Try
            tempI = nDesignSection
            ' The value is stored on the parent of the current section, while the stage index
            ' comes from the current section.
            tempI = GetMyDSparent(DesignSections, tempI)
            tempI2 = DesignSections(nDesignSection).StageCur
            iWall = 0
            iWall = CHK_UseWall.SelectedIndex
            iWall = Max(iWall, 0)       ' 0 = left wall
            If CHK_UseWall.Items.Count > 1 Then ' se considero anche il muro di destra
                If CHK_UseWall.GetItemCheckState(0) = CheckState.Checked And CHK_UseWall.GetItemCheckState(1) = CheckState.Checked Then iWall = 2
            End If

            ' The left box sets both Z and Zexc of Water(0) for the current stage to the same
            ' elevation.
            DesignSections(tempI).Water(0).Z(tempI2) = RTXT_Water_Left.Value
            DesignSections(tempI).Water(0).Zexc(tempI2) = RTXT_Water_Left.Value

            ' After the call, tempB is read as the signal that K is another section that must
            ' receive the same left elevation.
            K = CheckLinkedDS_Limitations(DesignSections, tempI, tempI2, 0, tempB, "RTXT_Water_Left.LostFocus", True, False)
            If tempB = True Then
                DesignSections(K).Water(0).Z(tempI2) = RTXT_Water_Left.Value
                ' In trench-only mode, the linked section's Zexc is kept equal to its Z.
                If EnableOnlyTrench Then
                    DesignSections(K).Water(0).Zexc(tempI2) = DesignSections(K).Water(0).Z(tempI2)
                End If
            End If

            Call Update_GenTreeStageAssumptions(tempI, tempI2, DesignSections, TREE_ALL)

        Catch ex As Exception
        End Try

        ' These calls sit outside the Try, so links are re-examined and views redrawn even when a
        ' step above failed.
        Call ExamineAllLinks(tempI, DesignSections)
        Call refreshViews()
        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' KeyValue 13 is the Enter key. It commits the left value through the Validated handler,
    ''' passing J as Nothing, then moves focus to the right box.
    ''' </summary>
    Private Sub RTXT_gwt_L_KeyPressed(sender As Object, e As KeyEventArgs) Handles RTXT_Water_Left.KeyDown
        ' change left water 
        Dim tempStr As String
        Dim J As EventArgs
        Try
            tempStr = e.KeyValue.ToString
            If tempStr = "13" Then
                Call RTXT_gwt_L_Validated(sender, J)
                RTXT_Water_Right.Focus()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' With more than one wall entry, the center value goes to Water(0).Zexc and also to
    ''' Water(1).Z, unless StagesR for the stage has UseDifferentCenterWaterEL set. Both Type values
    ''' are then set to 2. With a single entry, the parent section is left unchanged.
    ''' </summary>
    Private Sub RTXT_gwt_C_Validated(sender As Object, e As EventArgs) Handles RTXT_Water_Center.Validated, RTXT_Water_Center.LostFocus
        ' change center water 
        If MyTabsAreUpdatingNow Then Exit Sub
        Dim tempI As Integer
        Dim tempI2 As Integer
        Dim iWall As Integer
        Dim tempJ As Integer = -1
        Dim tempB As Boolean
        Dim K As Integer

        Try
            tempI = nDesignSection
            tempI = GetMyDSparent(DesignSections, tempI)
            tempI2 = DesignSections(nDesignSection).StageCur

            iWall = 0
            iWall = CHK_UseWall.SelectedIndex
            iWall = Max(iWall, 0)       ' 0 = left wall
            If CHK_UseWall.Items.Count > 1 Then ' se considero anche il muro di destra
                DesignSections(tempI).Water(0).Zexc(tempI2) = RTXT_Water_Center.Value
                If DesignSections(tempI).StagesR(tempI2).UseDifferentCenterWaterEL = False Then
                    DesignSections(tempI).Water(1).Z(tempI2) = RTXT_Water_Center.Value
                End If
                DesignSections(tempI).Water(0).Type(tempI2) = 2
                DesignSections(tempI).Water(1).Type(tempI2) = 2
            Else
            End If

            ' The linked section follows the same rule, but checks its own
            ' UseDifferentCenterWaterEL flag.
            K = CheckLinkedDS_Limitations(DesignSections, tempI, tempI2, 0, tempB, "RTXT_Water_Center.LostFocus", True, False)
            If tempB = True Then
                DesignSections(K).Water(0).Zexc(tempI2) = RTXT_Water_Center.Value
                If DesignSections(K).StagesR(tempI2).UseDifferentCenterWaterEL = False Then
                    DesignSections(K).Water(1).Z(tempI2) = RTXT_Water_Center.Value
                End If
                DesignSections(K).Water(0).Type(tempI2) = 2
                DesignSections(K).Water(1).Type(tempI2) = 2
            End If

            Call Update_GenTreeStageAssumptions(tempI, tempI2, DesignSections, TREE_ALL)

        Catch ex As Exception
        End Try

        Call ExamineAllLinks(tempI, DesignSections)
        Call refreshViews()
        Me.Invalidate()

    End Sub

    ''' <summary>
    ''' Enter commits the center value and moves focus to the left box.
    ''' </summary>
    Private Sub RTXT_gwt_C_KeyPressed(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles RTXT_Water_Center.KeyDown
        ' change center water 
        Dim tempStr As String
        Dim J As EventArgs
        Try
            tempStr = e.KeyValue.ToString
            If tempStr = "13" Then
                Call RTXT_gwt_C_Validated(sender, J)
                RTXT_Water_Left.Focus()
            End If
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' With two wall entries, the right value is stored in Water(1).Zexc. With one entry, it goes
    ''' to Water(0).Zexc and Water(0).Type is set to 2 for the stage.
    ''' </summary>
    Private Sub RTXT_gwt_R_Validated(sender As Object, e As EventArgs) Handles RTXT_Water_Right.Validated, RTXT_Water_Right.LostFocus
        ' change right water 
        If MyTabsAreUpdatingNow Then Exit Sub
        Dim tempI As Integer
        Dim tempI2 As Integer
        Dim iWall As Integer
        Dim tempJ As Integer = -1
        Dim tempB As Boolean
        Dim J As Integer

        Try
            tempI = nDesignSection
            tempI = GetMyDSparent(DesignSections, tempI)
            tempI2 = DesignSections(nDesignSection).StageCur
            iWall = 0
            iWall = CHK_UseWall.SelectedIndex
            iWall = Max(iWall, 0)       ' 0 = left wall
            If CHK_UseWall.Items.Count > 1 Then
                DesignSections(tempI).Water(1).Zexc(tempI2) = RTXT_Water_Right.Value
            Else
                DesignSections(tempI).Water(0).Zexc(tempI2) = RTXT_Water_Right.Value
                DesignSections(tempI).Water(0).Type(tempI2) = 2
            End If

            ' J holds the linked section index. The linked section receives the same value under
            ' the same one-or-two-entry rule as the parent.
            J = CheckLinkedDS_Limitations(DesignSections, tempI, tempI2, 0, tempB, "RTXT_Water_Right.LostFocus", True, False)
            If tempB = True Then
                If CHK_UseWall.Items.Count > 1 Then
                    DesignSections(J).Water(1).Zexc(tempI2) = RTXT_Water_Right.Value
                Else
                    DesignSections(J).Water(0).Zexc(tempI2) = RTXT_Water_Right.Value
                    DesignSections(J).Water(0).Type(tempI2) = 2
                End If
            End If

            Call Update_GenTreeStageAssumptions(tempI, tempI2, DesignSections, TREE_ALL)

        Catch ex As Exception
        End Try

        Call ExamineAllLinks(tempI, DesignSections)
        Call refreshViews()
        Me.Invalidate()

    End Sub
    ''' <summary>
    ''' Enter commits the right value and moves focus back to the left box.
    ''' </summary>
    Private Sub RTXT_gwt_R_KeyPressed(sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles RTXT_Water_Right.KeyDown
        ' change right water 
        Dim tempStr As String
        Dim J As EventArgs
        Try
            tempStr = e.KeyValue.ToString
            If tempStr = "13" Then
                Call RTXT_gwt_R_Validated(sender, J)
                RTXT_Water_Left.Focus()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Shared by all three water boxes. With Option Strict Off, assigning Text to a Double converts
    ''' implicitly and throws on non-numeric text. Cancel then keeps focus in the box, so Validated
    ''' is not raised.
    ''' </summary>
    Private Sub RTXT_gwt_L_Validating(sender As Object, e As CancelEventArgs) Handles _
    RTXT_Water_Left.Validating, RTXT_Water_Center.Validating, RTXT_Water_Right.Validating
        Dim tempD As Double
        Try
            tempD = sender.Text
        Catch ex As Exception
            e.Cancel = True
        End Try
    End Sub

    Private Sub TLSTR_WaterOpt_Click(sender As Object, e As EventArgs) Handles btnWater.ButtonClick
        Dim I, J, tempD, tempD2 As Double, K As Integer, tempB As Boolean
        tempB = False

        Try
            ' Reading Water(0).Z(0) probes whether the water arrays exist. Any exception sets
            ' tempB so they are built below.
            I = DesignSections(nDesignSection).Water(0).Z(0)
        Catch ex As Exception
            tempB = True
        End Try

        K = nDesignSection
        K = GetMyDSparent(DesignSections, K)

        Try

            If tempB Then
                ' Builds the arrays only when the current section is not the last one. The
                ' parent's Water array is sized like section 0's, its stage arrays are sized to
                ' the parent's stage count, and then each entry is copied from the last section.
                If nDesignSection < DesignSections.GetUpperBound(0) Then
                    tempD2 = DesignSections(0).Water.GetUpperBound(0)
                    ReDim DesignSections(K).Water(tempD2)
                    tempD = DesignSections(K).Stages.GetUpperBound(0)
                    For I = 0 To tempD
                        Call MODwater.Redim_WaterStages(DesignSections(K).Water(0), tempD)
                        If DesignSections(K).UseRightWall Then
                            Call MODwater.Redim_WaterStages(DesignSections(K).Water(1), tempD)
                        End If
                    Next
                    For J = 0 To tempD2
                        Call MODwater.CopyWater(DesignSections(DesignSections.GetUpperBound(0)).Water(J), DesignSections(K).Water(J), True, True)
                    Next
                End If
            End If

            ' Opens the water data dialog for the parent section at the current stage. When
            ' GetValues returns False the routine exits at once, without the GUI update,
            ' refreshViews or Invalidate below.
            With New WaterData(DesignSections(K).UseRightWall, nWINDEX, K, DesignSections(nDesignSection).StageCur, "TLSTR_Water")
                If Not (.GetValues) Then Exit Sub
                Call Update_GenTreeStageAssumptions(K, DesignSections(nDesignSection).StageCur, DesignSections, TREE_ALL)
            End With

        Catch ex As Exception
            ' Any failure while building the arrays or in the dialog is shown to the user.
            MsgBox(ex.ToString, , "Trench: Water Table Error - Water Does not Exist")
        End Try

        ' ----------------------------
        ' Update New layout
        Try : Call UpdateNewGUIdesignSection(DesignSections(K), DesignSections(K).Stages(DesignSections(nDesignSection).StageCur))
        Catch ex As Exception : End Try

        Call refreshViews()
        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' tempB is True only when the parent section has more than one wall and the selected wall
    ''' index is 1. It is passed to FRM_CustomUpress together with the current stage and the parent
    ''' index.
    ''' </summary>
    Private Sub RBTN_Water_DefineUserPress_Click(sender As Object, e As EventArgs) Handles RBTN_Water_DefineUserPress.Click
        Dim tempB As Boolean = False
        Dim DSindex, I As Integer
        DSindex = nDesignSection
        DSindex = GetMyDSparent(DesignSections, DSindex)
        If DesignSections(DSindex).MyWall.GetUpperBound(0) > 0 Then
            I = CHK_UseWall.SelectedIndex
            I = Max(I, 0)
            If I = 1 Then tempB = True
        End If


        Dim F As New FRM_CustomUpress(DesignSections(nDesignSection).StageCur, tempB, DSindex)
        Try
            ' The form is disposed straight after it is constructed, and any error while disposing
            ' is ignored.
            F.Dispose()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Applies command code 13 through Update_Calc_CommandNewDS to the parent section. The user is
    ''' first asked whether it should apply to all stages, and the answer is passed on as tempchk.
    ''' </summary>
    Private Sub WAT_HydrostaticToolStripMenuItem1()
        Dim tempI As Integer
        Dim tempJ As Integer = -1
        Dim tempI2 As Integer
        Dim iWall As Integer
        Dim ans As String
        Dim tempCap As String
        Dim tempchk As Boolean
        Try
            tempI = nDesignSection
            tempI = GetMyDSparent(DesignSections, tempI)
            tempI2 = DesignSections(nDesignSection).StageCur
            iWall = 0
            iWall = CHK_UseWall.SelectedIndex
            iWall = Max(iWall, 0)       ' 0 = left wall
            ans = "Would you like to apply this change to all stages?"
            tempCap = "Trench: Warning"
            ' LangNumber 1 switches the prompt and caption to Italian.
            If LangNumber = 1 Then
                ans = "Si desidera applicare la modifica a tutte le fasi? "
                tempCap = "ParatiePlus: Avviso"
            End If
            If MsgBox(ans, MsgBoxStyle.YesNo, tempCap) = MsgBoxResult.Yes Then tempchk = True
            ' iWall becomes 2 only when both wall entries are checked. It is used only when the
            ' parent has a single wall.
            If CHK_UseWall.Items.Count > 1 Then ' se considero anche il muro di destra
                If CHK_UseWall.GetItemCheckState(0) = CheckState.Checked And CHK_UseWall.GetItemCheckState(1) = CheckState.Checked Then iWall = 2
            End If

            tempJ = 13
            ' For a parent with more than one wall, the command runs once for each checked entry,
            ' passing wall index 0 or 1 explicitly.
            If DesignSections(tempI).MyWall.GetUpperBound(0) > 0 Then

                If CHK_UseWall.GetItemCheckState(0) = CheckState.Checked Then Call Update_Calc_CommandNewDS(DesignSections(tempI), tempI2, tempJ, True, 0, tempchk, False, 0, 0)
                If CHK_UseWall.GetItemCheckState(1) = CheckState.Checked Then Call Update_Calc_CommandNewDS(DesignSections(tempI), tempI2, tempJ, True, 1, tempchk, False, 1, 0)
            Else
                Call Update_Calc_CommandNewDS(DesignSections(tempI), tempI2, tempJ, True, iWall, tempchk, False, 0, 0)
            End If
            ' Copies the hydrostatic button's images onto the water-mode drop-down so that it
            ' shows the mode just chosen.
            RibbonDrop_WaterMode.SmallImages.SetImage(CType(0, Elegant.Ui.RibbonGroupState), RBTM_Water_Hydrostatic.SmallImages.GetImage(CType(0, Elegant.Ui.RibbonGroupState)))
            RibbonDrop_WaterMode.LargeImages.SetImage(CType(0, Elegant.Ui.RibbonGroupState), RBTM_Water_Hydrostatic.LargeImages.GetImage(CType(0, Elegant.Ui.RibbonGroupState)))

            Try
                Call Update_GenTreeStageAssumptions(tempI, tempI2, DesignSections, TREE_ALL)
            Catch ex As Exception
            End Try

        Catch ex As Exception
        End Try
        ' Runs even if the steps above failed, so links and views are always refreshed.
        Call ExamineAllLinks(tempI, DesignSections)
        Call refreshViews()
        Me.Invalidate()

    End Sub

End Class
