' Handlers on the main form that change per-stage water and analysis settings for the current
' design section. Each one maps the selected section to its parent with GetMyDSparent but reads
' the stage number from the selected section itself. It then chooses the walls from CHK_UseWall
' and writes either through Update_Calc_CommandNewDS (the water handlers) or straight into the
' parent's Stages and StagesR records. After that it calls ExamineAllLinks (ExamineAllLinksSlope
' for slope stability), refreshViews and Invalidate. Exceptions are swallowed by empty Catch
' blocks, and the trailing refresh runs even when the update failed part-way.
Option Strict Off
Option Explicit On

Imports DevExpress.XtraTab
Imports Elegant.Ui
Imports System.Xml.Serialization
Imports NORNETO.MODtranslation
Imports System.Math
Imports NORNETO.DeepPile_Vars
Imports NORNETO.ModBridgeRock
Imports System.Windows.Forms.TreeView
Imports NORNETO.MOD_DesignSections
Imports NORNETO.MODwater
Imports NORNETO.MODsoils
Imports DevExpress.XtraRichEdit.Model
Imports NORNETO.MOD_Deep_Excavation
Imports NORNETO.MOD_CumberlandF9
Imports NORNETO.nitools
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ToolBar
Imports System.Security.Cryptography
Imports DevExpress.Charts.Native
Imports DevExpress.XtraPrinting.Native.TemplatedText
Imports NORNETO.DEEPSOIL
Imports DevExpress.XtraRichEdit.Layout
Partial Public Class DeepMainElegant
    Inherits System.Windows.Forms.Form

#Region " Tab 11 Water Routines "
    ''' <summary>
    ''' Switches the current stage's water mode to command index 14 and shows that button's icon on
    ''' the water-mode ribbon drop-down. The user is asked whether the change should also reach
    ''' later stages.
    ''' </summary>
    Private Sub WAT_SimplifiedFlowToolStripMenuItem1()
        Dim nWallParent As Integer
        Try
            nWallParent = nDesignSection
            ' Data is written to the parent section, but sCurrStage on the next line comes from
            ' the selected section, so that stage index is used directly against the parent's
            ' stage arrays.
            nWallParent = GetMyDSparent(DesignSections, nWallParent)
            Dim sCurrStage As Integer = DesignSections(nDesignSection).StageCur
            Dim CurWall As Integer = 0
            CurWall = CHK_UseWall.SelectedIndex
            ' SelectedIndex is -1 when no wall row is selected, so Max turns -1 into 0 and the
            ' first wall is used by default.
            CurWall = Math.Max(CurWall, 0)
            Dim sMSG As String = "Would you like to apply this change to all stages?"
            Dim sMSG_Title As String = "Trench: Warning"
            ' Only LangNumber 1 switches the prompt to Italian; every other value keeps the
            ' English text.
            If LangNumber = 1 Then
                sMSG = "Si desidera applicare la modifica a tutte le fasi?"
                sMSG_Title = "ParatiePlus: Avviso"
            End If
            Dim FutureStages As Boolean = False
            ' Only an explicit Yes sets FutureStages. No, or closing the box, leaves it False, and
            ' it is passed as the sixth argument of each Update_Calc_CommandNewDS call.
            If MsgBox(sMSG, MsgBoxStyle.YesNo, sMSG_Title) = MsgBoxResult.Yes Then
                FutureStages = True
            End If
            ' The Count > 1 guard keeps GetItemCheckState(1) from being asked for on a one-item
            ' list. When both rows are checked, CurWall becomes 2; for example, rows 0 and 1
            ' checked gives 2 even if SelectedIndex was 1.
            If CHK_UseWall.Items.Count > 1 Then
                If CHK_UseWall.GetItemCheckState(0) = CheckState.Checked And CHK_UseWall.GetItemCheckState(1) = CheckState.Checked Then
                    CurWall = 2
                End If
            End If
            ' The three water-mode menu handlers differ only in this index (14, 15, 16) and in the
            ' ribbon button whose image they copy.
            Dim indx As Integer = 14

            ' An upper bound above 0 means MyWall holds at least two walls. Each checked row then
            ' gets its own call, with wall 0 or 1 in both the fifth and eighth arguments. CurWall,
            ' including the value 2, reaches the call only in the single-wall branch. If neither
            ' row is checked, nothing is written, but the refresh below still runs.
            If DesignSections(nWallParent).MyWall.GetUpperBound(0) > 0 Then
                'now check is to assign to both walls
                If CHK_UseWall.GetItemCheckState(0) = CheckState.Checked Then
                    Update_Calc_CommandNewDS(DesignSections(nWallParent), sCurrStage, indx, True, 0, FutureStages, False, 0, 0)
                End If
                If CHK_UseWall.GetItemCheckState(1) = CheckState.Checked Then
                    Update_Calc_CommandNewDS(DesignSections(nWallParent), sCurrStage, indx, True, 1, FutureStages, False, 1, 0)
                End If
            Else
                Update_Calc_CommandNewDS(DesignSections(nWallParent), sCurrStage, indx, True, CurWall, FutureStages, False, 0, 0)
            End If


            ' The drop-down shows the mode chosen last because the chosen button's normal-state
            ' images are copied onto it. This is skipped if an earlier step threw.
            RibbonDrop_WaterMode.SmallImages.SetImage(RibbonGroupState.Normal, RBTM_Water_SimpleFlow.SmallImages.GetImage(RibbonGroupState.Normal))
            RibbonDrop_WaterMode.LargeImages.SetImage(RibbonGroupState.Normal, RBTM_Water_SimpleFlow.LargeImages.GetImage(RibbonGroupState.Normal))

            ' A failure while rebuilding the stage-assumption tree is ignored, so the ribbon image
            ' already set stays in place.
            Try
                Update_GenTreeStageAssumptions(nWallParent, sCurrStage, DesignSections, TREE_ALL)
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
        ' This runs outside the Try. If GetMyDSparent threw, nWallParent still holds
        ' nDesignSection from the line before it, so links are examined for the selected section
        ' itself.
        ExamineAllLinks(nWallParent, DesignSections)
        refreshViews()
        Invalidate()
    End Sub
    ''' <summary>
    ''' Same flow as the simplified-flow handler, but it sends command index 15 and copies the
    ''' flownet button's images to the water-mode drop-down.
    ''' </summary>
    Private Sub WAT_FullFlownetToolStripMenuItem()
        Dim nWallParent As Integer
        Try
            nWallParent = nDesignSection
            nWallParent = GetMyDSparent(DesignSections, nWallParent)
            Dim sCurrStage As Integer = DesignSections(nDesignSection).StageCur
            Dim CurWall As Integer = 0
            CurWall = CHK_UseWall.SelectedIndex
            CurWall = Math.Max(CurWall, 0)
            Dim sMSG As String = "Would you like to apply this change to all stages?"
            Dim sMSG_Title As String = "Trench: Warning"
            If LangNumber = 1 Then
                sMSG = "Si desidera applicare la modifica a tutte le fasi?"
                sMSG_Title = "ParatiePlus: Avviso"
            End If
            Dim FutureStages As Boolean = False
            If MsgBox(sMSG, MsgBoxStyle.YesNo, sMSG_Title) = MsgBoxResult.Yes Then
                FutureStages = True
            End If
            If CHK_UseWall.Items.Count > 1 Then
                If CHK_UseWall.GetItemCheckState(0) = CheckState.Checked And CHK_UseWall.GetItemCheckState(1) = CheckState.Checked Then
                    CurWall = 2
                End If
            End If
            ' Index 15 is the only value that separates this command from the other two water-mode
            ' handlers.
            Dim indx As Integer = 15
            If DesignSections(nWallParent).MyWall.GetUpperBound(0) > 0 Then
                'now check is to assign to both walls
                If CHK_UseWall.GetItemCheckState(0) = CheckState.Checked Then
                    Update_Calc_CommandNewDS(DesignSections(nWallParent), sCurrStage, indx, True, 0, FutureStages, False, 0, 0)
                End If
                If CHK_UseWall.GetItemCheckState(1) = CheckState.Checked Then
                    Update_Calc_CommandNewDS(DesignSections(nWallParent), sCurrStage, indx, True, 1, FutureStages, False, 1, 0)
                End If
            Else
                Update_Calc_CommandNewDS(DesignSections(nWallParent), sCurrStage, indx, True, CurWall, FutureStages, False, 0, 0)
            End If

            ' Marks the flownet mode as active on the ribbon drop-down; the step runs only after
            ' the stage updates finish without error.
            RibbonDrop_WaterMode.SmallImages.SetImage(RibbonGroupState.Normal, RBTM_Water_Flownet.SmallImages.GetImage(RibbonGroupState.Normal))
            RibbonDrop_WaterMode.LargeImages.SetImage(RibbonGroupState.Normal, RBTM_Water_Flownet.LargeImages.GetImage(RibbonGroupState.Normal))

            Try
                Update_GenTreeStageAssumptions(nWallParent, sCurrStage, DesignSections, TREE_ALL)
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
        ExamineAllLinks(nWallParent, DesignSections)
        refreshViews()
        Invalidate()
    End Sub
    ''' <summary>
    ''' Same flow as the other water-mode handlers, but it sends command index 16 and copies the
    ''' user-mode button's images.
    ''' </summary>
    Private Sub WAT_UserPressuresToolStripMenuItem()
        Dim nWallParent As Integer
        Try
            nWallParent = nDesignSection
            nWallParent = GetMyDSparent(DesignSections, nWallParent)
            Dim sCurrStage As Integer = DesignSections(nDesignSection).StageCur
            Dim CurWall As Integer = 0
            CurWall = CHK_UseWall.SelectedIndex
            CurWall = Math.Max(CurWall, 0)
            Dim sMSG As String = "Would you like to apply this change to all stages?"
            Dim sMSG_Title As String = "Trench: Warning"
            If LangNumber = 1 Then
                sMSG = "Si desidera applicare la modifica a tutte le fasi?"
                sMSG_Title = "ParatiePlus: Avviso"
            End If
            Dim FutureStages As Boolean = False
            If MsgBox(sMSG, MsgBoxStyle.YesNo, sMSG_Title) = MsgBoxResult.Yes Then
                FutureStages = True
            End If
            If CHK_UseWall.Items.Count > 1 Then
                If CHK_UseWall.GetItemCheckState(0) = CheckState.Checked And CHK_UseWall.GetItemCheckState(1) = CheckState.Checked Then
                    CurWall = 2
                End If
            End If
            ' Index 16 selects the user-pressure water mode command in Update_Calc_CommandNewDS.
            Dim indx As Integer = 16
            If DesignSections(nWallParent).MyWall.GetUpperBound(0) > 0 Then
                'now check is to assign to both walls
                If CHK_UseWall.GetItemCheckState(0) = CheckState.Checked Then
                    Update_Calc_CommandNewDS(DesignSections(nWallParent), sCurrStage, indx, True, 0, FutureStages, False, 0, 0)
                End If
                If CHK_UseWall.GetItemCheckState(1) = CheckState.Checked Then
                    Update_Calc_CommandNewDS(DesignSections(nWallParent), sCurrStage, indx, True, 1, FutureStages, False, 1, 0)
                End If
            Else
                Update_Calc_CommandNewDS(DesignSections(nWallParent), sCurrStage, indx, True, CurWall, FutureStages, False, 0, 0)
            End If

            ' The user-mode icon replaces whichever water-mode icon the drop-down showed before.
            RibbonDrop_WaterMode.SmallImages.SetImage(RibbonGroupState.Normal, RBTM_Water_UserMode.SmallImages.GetImage(RibbonGroupState.Normal))
            RibbonDrop_WaterMode.LargeImages.SetImage(RibbonGroupState.Normal, RBTM_Water_UserMode.LargeImages.GetImage(RibbonGroupState.Normal))
            Try
                Update_GenTreeStageAssumptions(nWallParent, sCurrStage, DesignSections, TREE_ALL)
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
        ExamineAllLinks(nWallParent, DesignSections)
        refreshViews()
        Invalidate()
    End Sub
    ''' <summary>
    ''' Writes the liner flag MyVALB to the current stage through command index 35. There is no
    ''' prompt, and FutureStages is always False, so only the current stage changes. MyVALB is only
    ''' read here, although it is passed ByRef.
    ''' </summary>
    Private Sub WAT_UseWaterLiner(ByRef MyVALB As Boolean)
        Dim nWallParent As Integer
        Try
            nWallParent = nDesignSection
            nWallParent = GetMyDSparent(DesignSections, nWallParent)
            Dim sCurrStage As Integer = DesignSections(nDesignSection).StageCur
            Dim CurWall As Integer = 0
            CurWall = CHK_UseWall.SelectedIndex
            CurWall = Math.Max(CurWall, 0)
            ' Unlike the other handlers, any list with more than one row sets CurWall to 2
            ' whatever the check states are.
            If CHK_UseWall.Items.Count > 1 Then
                CurWall = 2
            End If
            Dim indx As Integer = 35
            ' With two walls, both walls always receive the flag. CHK_UseWall check states are not
            ' consulted in this branch.
            If DesignSections(nWallParent).MyWall.GetUpperBound(0) > 0 Then
                'now check is to assign to both walls
                Update_Calc_CommandNewDS(DesignSections(nWallParent), sCurrStage, indx, MyVALB, 0, False, False, 0, 0)
                Update_Calc_CommandNewDS(DesignSections(nWallParent), sCurrStage, indx, MyVALB, 1, False, False, 1, 0)
            Else
                Update_Calc_CommandNewDS(DesignSections(nWallParent), sCurrStage, indx, MyVALB, CurWall, False, False, 0, 0)
            End If
            ' Called after all Update_Calc_CommandNewDS writes, so it runs on the stage after the
            ' liner flag has been applied to every wall.
            Call Pass_LiningBooleansOnModel(DesignSections(nWallParent), sCurrStage)
            Try
                Update_GenTreeStageAssumptions(nWallParent, sCurrStage, DesignSections, TREE_ALL)
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
        ExamineAllLinks(nWallParent, DesignSections)
        refreshViews()
        Invalidate()
    End Sub
#End Region
#Region " Stage Analysis Routines "
    ''' <summary>
    ''' Sets AnalyzeSlopeStability for the current stage from the checkbox. With two walls, both
    ''' Stages and StagesR are set whatever rows are checked in CHK_UseWall.
    ''' </summary>
    Private Sub CHK_SlopeStab_CheckedChanged(sender As Object, e As EventArgs) Handles CHK_Slope_Use.Click
        Dim nWallParent As Integer
        Try
            nWallParent = nDesignSection
            nWallParent = GetMyDSparent(DesignSections, nWallParent)
            Dim sCurrStage As Integer = DesignSections(nDesignSection).StageCur
            Dim CurWall As Integer = 0
            CurWall = CHK_UseWall.SelectedIndex
            CurWall = Math.Max(CurWall, 0)
            If CHK_UseWall.Items.Count > 1 Then
                If CHK_UseWall.GetItemCheckState(0) = CheckState.Checked And CHK_UseWall.GetItemCheckState(1) = CheckState.Checked Then
                    CurWall = 2
                End If
            End If
            ' The handler runs on Click, so Checked is read after the checkbox has toggled and
            ' holds the new state.
            Dim myvalB As Boolean = CHK_Slope_Use.Checked
            If DesignSections(nWallParent).MyWall.GetUpperBound(0) > 0 Then
                DesignSections(nWallParent).Stages(sCurrStage).AnalyzeSlopeStability = myvalB
                DesignSections(nWallParent).StagesR(sCurrStage).AnalyzeSlopeStability = myvalB
            Else
                DesignSections(nWallParent).Stages(sCurrStage).AnalyzeSlopeStability = myvalB
            End If
        Catch ex As Exception

        End Try
        ' The slope variant of the link check is used here, unlike the other analysis toggles,
        ' which call ExamineAllLinks.
        ExamineAllLinksSlope(nWallParent, DesignSections)
        refreshViews()
        Invalidate()
    End Sub
    ''' <summary>
    ''' Copies the passive toe safety-factor toggle into Use_FS_PAS of the current stage. With two
    ''' walls, checked row 0 writes Stages and checked row 1 writes StagesR.
    ''' </summary>
    Private Sub CHK_FS_PAS_CheckedChanged(sender As Object, e As EventArgs) Handles TOG_ToeFS_passive.Click
        Dim nWallParent As Integer
        Try
            nWallParent = nDesignSection
            nWallParent = GetMyDSparent(DesignSections, nWallParent)
            Dim sCurrStage As Integer = DesignSections(nDesignSection).StageCur
            Dim CurWall As Integer = 0
            CurWall = CHK_UseWall.SelectedIndex
            CurWall = Math.Max(CurWall, 0)
            If CHK_UseWall.Items.Count > 1 Then
                If CHK_UseWall.GetItemCheckState(0) = CheckState.Checked And CHK_UseWall.GetItemCheckState(1) = CheckState.Checked Then
                    CurWall = 2
                End If
            End If

            ' Pressed is read inside the Click handler, so it reflects the state after the click.
            Dim myvalB As Boolean = TOG_ToeFS_passive.Pressed
            ' If neither row is checked with two walls, neither record changes, yet links are
            ' still re-examined and views refreshed.
            If DesignSections(nWallParent).MyWall.GetUpperBound(0) > 0 Then
                If CHK_UseWall.GetItemCheckState(0) = CheckState.Checked Then DesignSections(nWallParent).Stages(sCurrStage).Use_FS_PAS = myvalB
                If CHK_UseWall.GetItemCheckState(1) = CheckState.Checked Then DesignSections(nWallParent).StagesR(sCurrStage).Use_FS_PAS = myvalB
            Else
                DesignSections(nWallParent).Stages(sCurrStage).Use_FS_PAS = myvalB
            End If
        Catch ex As Exception

        End Try
        ExamineAllLinks(nWallParent, DesignSections)
        refreshViews()
        Invalidate()
    End Sub
    ''' <summary>
    ''' Same per-wall pattern as the passive toggle, applied to Use_FS_ROT from the rotation toggle.
    ''' </summary>
    Private Sub CHK_FS_ROT_CheckedChanged(sender As Object, e As EventArgs) Handles TOG_ToeFS_Rotation.Click
        Dim nWallParent As Integer
        Try
            nWallParent = nDesignSection
            nWallParent = GetMyDSparent(DesignSections, nWallParent)
            Dim sCurrStage As Integer = DesignSections(nDesignSection).StageCur
            Dim CurWall As Integer = 0
            CurWall = CHK_UseWall.SelectedIndex
            CurWall = Math.Max(CurWall, 0)
            If CHK_UseWall.Items.Count > 1 Then
                If CHK_UseWall.GetItemCheckState(0) = CheckState.Checked And CHK_UseWall.GetItemCheckState(1) = CheckState.Checked Then
                    CurWall = 2
                End If
            End If

            ' The value comes from TOG_ToeFS_Rotation.Pressed and is written only to the walls
            ' whose rows are checked.
            Dim myvalB As Boolean = TOG_ToeFS_Rotation.Pressed
            If DesignSections(nWallParent).MyWall.GetUpperBound(0) > 0 Then
                If CHK_UseWall.GetItemCheckState(0) = CheckState.Checked Then DesignSections(nWallParent).Stages(sCurrStage).Use_FS_ROT = myvalB
                If CHK_UseWall.GetItemCheckState(1) = CheckState.Checked Then DesignSections(nWallParent).StagesR(sCurrStage).Use_FS_ROT = myvalB
            Else
                DesignSections(nWallParent).Stages(sCurrStage).Use_FS_ROT = myvalB
            End If
        Catch ex As Exception

        End Try
        ExamineAllLinks(nWallParent, DesignSections)
        refreshViews()
        Invalidate()
    End Sub
    ''' <summary>
    ''' Same per-wall pattern, writing the embedment-length toggle into Use_FS_Embed of the current
    ''' stage.
    ''' </summary>
    Private Sub CHK_FS_Length_Click(sender As Object, e As EventArgs) Handles TOG_ToeFS_Length.Click
        Dim nWallParent As Integer
        Try

            nWallParent = nDesignSection
            nWallParent = GetMyDSparent(DesignSections, nWallParent)
            Dim sCurrStage As Integer = DesignSections(nDesignSection).StageCur
            Dim CurWall As Integer = 0
            CurWall = CHK_UseWall.SelectedIndex
            CurWall = Math.Max(CurWall, 0)
            If CHK_UseWall.Items.Count > 1 Then
                If CHK_UseWall.GetItemCheckState(0) = CheckState.Checked And CHK_UseWall.GetItemCheckState(1) = CheckState.Checked Then
                    CurWall = 2
                End If
            End If

            ' When MyWall has a single wall, the value always goes to Stages, and CHK_UseWall
            ' check states are ignored.
            Dim myvalB As Boolean = TOG_ToeFS_Length.Pressed
            If DesignSections(nWallParent).MyWall.GetUpperBound(0) > 0 Then
                If CHK_UseWall.GetItemCheckState(0) = CheckState.Checked Then DesignSections(nWallParent).Stages(sCurrStage).Use_FS_Embed = myvalB
                If CHK_UseWall.GetItemCheckState(1) = CheckState.Checked Then DesignSections(nWallParent).StagesR(sCurrStage).Use_FS_Embed = myvalB
            Else
                DesignSections(nWallParent).Stages(sCurrStage).Use_FS_Embed = myvalB
            End If
        Catch ex As Exception

        End Try
        ExamineAllLinks(nWallParent, DesignSections)
        refreshViews()
        Invalidate()
    End Sub
    ''' <summary>
    ''' Same per-wall pattern, writing the basal safety-factor toggle into Calculate_BasalFS.
    ''' </summary>
    Private Sub CHK_FS_Basal_Click(sender As Object, e As EventArgs) Handles TOG_BasalFS.Click
        Dim nWallParent As Integer
        Try
            nWallParent = nDesignSection
            nWallParent = GetMyDSparent(DesignSections, nWallParent)
            Dim sCurrStage As Integer = DesignSections(nDesignSection).StageCur
            Dim CurWall As Integer = 0
            CurWall = CHK_UseWall.SelectedIndex
            CurWall = Math.Max(CurWall, 0)
            If CHK_UseWall.Items.Count > 1 Then
                If CHK_UseWall.GetItemCheckState(0) = CheckState.Checked And CHK_UseWall.GetItemCheckState(1) = CheckState.Checked Then
                    CurWall = 2
                End If
            End If

            ' Row 0 maps to Stages and row 1 to StagesR; the same mapping is used by every
            ' per-wall toggle here.
            Dim myvalB As Boolean = TOG_BasalFS.Pressed
            If DesignSections(nWallParent).MyWall.GetUpperBound(0) > 0 Then
                If CHK_UseWall.GetItemCheckState(0) = CheckState.Checked Then DesignSections(nWallParent).Stages(sCurrStage).Calculate_BasalFS = myvalB
                If CHK_UseWall.GetItemCheckState(1) = CheckState.Checked Then DesignSections(nWallParent).StagesR(sCurrStage).Calculate_BasalFS = myvalB
            Else
                DesignSections(nWallParent).Stages(sCurrStage).Calculate_BasalFS = myvalB
            End If
        Catch ex As Exception

        End Try
        ExamineAllLinks(nWallParent, DesignSections)
        refreshViews()
        Invalidate()
    End Sub
    ''' <summary>
    ''' Same per-wall pattern, writing the TOG_Clough state into Clough_Calculate.
    ''' </summary>
    Private Sub CHK_Clough_Click(sender As Object, e As EventArgs) Handles TOG_Clough.Click
        Dim nWallParent As Integer
        Try
            nWallParent = nDesignSection
            nWallParent = GetMyDSparent(DesignSections, nWallParent)
            Dim sCurrStage As Integer = DesignSections(nDesignSection).StageCur
            Dim CurWall As Integer = 0
            CurWall = CHK_UseWall.SelectedIndex
            CurWall = Math.Max(CurWall, 0)
            If CHK_UseWall.Items.Count > 1 Then
                If CHK_UseWall.GetItemCheckState(0) = CheckState.Checked And CHK_UseWall.GetItemCheckState(1) = CheckState.Checked Then
                    CurWall = 2
                End If
            End If

            ' Only the current stage is changed; there is no prompt to carry the value to other
            ' stages.
            Dim myvalB As Boolean = TOG_Clough.Pressed
            If DesignSections(nWallParent).MyWall.GetUpperBound(0) > 0 Then
                If CHK_UseWall.GetItemCheckState(0) = CheckState.Checked Then DesignSections(nWallParent).Stages(sCurrStage).Clough_Calculate = myvalB
                If CHK_UseWall.GetItemCheckState(1) = CheckState.Checked Then DesignSections(nWallParent).StagesR(sCurrStage).Clough_Calculate = myvalB
            Else
                DesignSections(nWallParent).Stages(sCurrStage).Clough_Calculate = myvalB
            End If
        Catch ex As Exception

        End Try
        ExamineAllLinks(nWallParent, DesignSections)
        refreshViews()
        Invalidate()
    End Sub
    ''' <summary>
    ''' Builds FRM_QuickCalcOptions with the selected section's current stage, nDesignSection (not
    ''' the parent) and option code 19. Unlike the toggles, it does not re-examine links or refresh
    ''' views; it only invalidates the form.
    ''' </summary>
    Private Sub SPLT_Basal_ButtonClick(sender As Object, e As EventArgs) Handles SPLT_Basal.ButtonClick
        Try
            Dim sCurrStage As Integer = DesignSections(nDesignSection).StageCur
            Dim tmp As New FRM_QuickCalcOptions(sCurrStage, False, True, nDesignSection, 19)
        Catch ex As Exception

        End Try

        Invalidate()
    End Sub
    ''' <summary>
    ''' Writes TOG_CloughUseMod into Clough_Factors per checked wall.
    ''' </summary>
    Private Sub CHK_Clough_MOD_Click(sender As Object, e As EventArgs) Handles TOG_CloughUseMod.Click
        ' While MyTabsAreUpdatingNow is True, the handler returns before any stage write or
        ' refresh. Only this handler and the settlement toggle check that flag.
        If MyTabsAreUpdatingNow Then Exit Sub

        Dim nWallParent As Integer
        Try
            nWallParent = nDesignSection
            nWallParent = GetMyDSparent(DesignSections, nWallParent)

            Dim sCurrStage As Integer = DesignSections(nDesignSection).StageCur
            Dim CurWall As Integer = 0
            CurWall = CHK_UseWall.SelectedIndex
            CurWall = Math.Max(CurWall, 0)
            If CHK_UseWall.Items.Count > 1 Then
                If CHK_UseWall.GetItemCheckState(0) = CheckState.Checked And CHK_UseWall.GetItemCheckState(1) = CheckState.Checked Then
                    CurWall = 2
                End If
            End If

            ' Read after the click, so the stored value is the toggle's new pressed state.
            Dim myvalB As Boolean = TOG_CloughUseMod.Pressed
            If DesignSections(nWallParent).MyWall.GetUpperBound(0) > 0 Then
                If CHK_UseWall.GetItemCheckState(0) = CheckState.Checked Then DesignSections(nWallParent).Stages(sCurrStage).Clough_Factors = myvalB
                If CHK_UseWall.GetItemCheckState(1) = CheckState.Checked Then DesignSections(nWallParent).StagesR(sCurrStage).Clough_Factors = myvalB
            Else
                DesignSections(nWallParent).Stages(sCurrStage).Clough_Factors = myvalB
            End If
        Catch ex As Exception

        End Try

        ExamineAllLinks(nWallParent, DesignSections)
        refreshViews()
        Invalidate()
    End Sub
    ''' <summary>
    ''' Writes TOG_Settle_Calc into SETTL_Calc, but only when MyTabsAreUpdatingNow is False.
    ''' </summary>
    Private Sub CHK_Settlements_CheckedChanged(sender As Object, e As EventArgs) Handles TOG_Settle_Calc.Click
        If MyTabsAreUpdatingNow Then Exit Sub

        Dim nWallParent As Integer
        Try
            nWallParent = nDesignSection
            nWallParent = GetMyDSparent(DesignSections, nWallParent)

            Dim sCurrStage As Integer = DesignSections(nDesignSection).StageCur
            Dim CurWall As Integer = 0
            CurWall = CHK_UseWall.SelectedIndex
            CurWall = Math.Max(CurWall, 0)
            If CHK_UseWall.Items.Count > 1 Then
                If CHK_UseWall.GetItemCheckState(0) = CheckState.Checked And CHK_UseWall.GetItemCheckState(1) = CheckState.Checked Then
                    CurWall = 2
                End If
            End If

            Dim myvalB As Boolean = TOG_Settle_Calc.Pressed
            ' As with slope stability, two walls means both Stages and StagesR are set, whatever
            ' rows are checked in CHK_UseWall.
            If DesignSections(nWallParent).MyWall.GetUpperBound(0) > 0 Then
                DesignSections(nWallParent).Stages(sCurrStage).SETTL_Calc = myvalB
                DesignSections(nWallParent).StagesR(sCurrStage).SETTL_Calc = myvalB

            Else
                DesignSections(nWallParent).Stages(sCurrStage).SETTL_Calc = myvalB
            End If
        Catch ex As Exception

        End Try
        ExamineAllLinks(nWallParent, DesignSections)
        refreshViews()
        Invalidate()
    End Sub
    ''' <summary>
    ''' Opens the slope options form on the parent's first SlopeSR entry. The parent lookup sits
    ''' outside the Try, so an exception there leaves the handler before any refresh.
    ''' </summary>
    Private Sub RBTN_Slope_Options_Click(sender As Object, e As EventArgs) Handles RBTN_Slope_Options.Click
        Dim nWallParent As Integer = nDesignSection
        nWallParent = GetMyDSparent(DesignSections, nWallParent)
        Dim SlopeOptionsFRM As FRM_SlopeOptions
        Try
            SlopeOptionsFRM = New FRM_SlopeOptions(DesignSections(nWallParent).SlopeSR(0), nWallParent)
            ' Whether getmyvals returns True or False, control continues to the link check and
            ' refresh below.
            If SlopeOptionsFRM.getmyvals = False Then Exit Try
        Catch ex As Exception

        End Try

        ExamineAllLinks(nWallParent, DesignSections)
        refreshViews()
        Invalidate()
    End Sub
#End Region
End Class
