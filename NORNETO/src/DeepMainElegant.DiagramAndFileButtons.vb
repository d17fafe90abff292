' Event handlers for the main form's ribbon, design-section tabs, result-diagram buttons, ground
' and water elevation boxes, and file menu. Most editing handlers follow one path: resolve the
' selected design section (often its parent through GetMyDSparent), change a setting or open a
' dialog for the current stage, then call ExamineAllLinks on that section, refreshViews and
' Invalidate so the drawings match the data. They share form-level state: nDesignSection, the
' DesignSections array, each section's StageCur, and the flags IsCalculated and FileIsBeingOpened.
' Result-diagram buttons open a window only after the current stage and the form report a finished
' calculation. File buttons forward to project routines.
Imports correlationControl
Imports Deepex
Imports Elegant.Ui
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraReports.UI
Imports System.Collections.Generic
Imports DevExpress.Utils
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms.ButtonBase

Partial Public Class DeepMainElegant
    Inherits System.Windows.Forms.Form

#Region "Ribbon Click Events"

    ''' <summary>
    ''' Wired to DoubleClick even though the name says Click. The stage index comes from the
    ''' selected section's StageCur, but it indexes StagesR of the parent section ds. The options
    ''' dialog is built only when that stage has both UseWallFRP and Resist_UseCaquot set. Any error
    ''' is caught, so the link check and redraw below still run.
    ''' </summary>
    Private Sub RibbonDrop_RES2_FrictionMode_Click(sender As Object, e As EventArgs) Handles RibbonDrop_RES_FrictionMode2.DoubleClick
        Dim i As Integer = nDesignSection
        Dim ds As Integer = GetMyDSparent(DesignSections, i)
        Try

            Dim [iS] As Integer = DesignSections(nDesignSection).StageCur
            If DesignSections(ds).StagesR([iS]).UseWallFRP = True And DesignSections(ds).StagesR([iS]).Resist_UseCaquot = True Then

                Dim f As New FRM_QuickCalcOptions([iS], True, False, ds, calculationToPerform.FricAngle)

            End If
        Catch ex As Exception

        End Try
        ' Runs whether or not the dialog was opened, so the parent section's links are re-examined
        ' after any change the dialog made.
        ExamineAllLinks(ds, DesignSections)
        refreshViews()
        Invalidate()
    End Sub
    ''' <summary>
    ''' Only copies the toggle's pressed state into Show_KpKaValues and redraws. No ExamineAllLinks
    ''' call is made.
    ''' </summary>
    Private Sub TLB_ShowKaKp_Click(sender As Object, e As EventArgs) Handles TLB_ShowKaKp.Click
        Show_KpKaValues = TLB_ShowKaKp.Pressed
        refreshViews()
    End Sub

    ''' <summary>
    ''' A right click opens the tab context menu at the cursor. e.X and e.Y are relative to the tab
    ''' control, so they are converted to screen coordinates first.
    ''' </summary>
    Private Sub TabControlDesignSection_MouseUp(sender As Object, e As MouseEventArgs) Handles TabControlDesignSection.MouseUp
        If e.Button = Windows.Forms.MouseButtons.Right Then
            CNTM_Tab.Show(TabControlDesignSection.PointToScreen(New Point(e.X, e.Y)))
        ElseIf e.Button = Windows.Forms.MouseButtons.Left Then
            ' Skipped while a file is loading, so the panel is not rebuilt from sections that are
            ' only partly read.
            If FileIsBeingOpened = False Then
                Try
                    Dim ds, [iS] As Integer
                    ds = nDesignSection
                    [iS] = DesignSections(ds).StageCur
                    ' Rebuilds the option panels from the selected section and its current stage.
                    ' The sections list is then set to that one index, which keeps it in step with
                    ' the tab.
                    UpdateNewGUIdesignSection(DesignSections(ds), DesignSections(ds).Stages([iS]))
                    LST_Sections.SelectedIndices.Clear()
                    LST_Sections.SelectedIndices.Add(ds)
                Catch ex As Exception

                End Try
            End If
        End If

    End Sub


    ''' <summary>
    ''' Builds a FRM_LEVEL dialog for the current stage of the parent section and disposes it. It
    ''' then reloads the stage tree and the groundwater boxes from the parent section. Each step has
    ''' its own Try, so one failure does not stop the later steps.
    ''' </summary>
    Private Sub BTN_MoveModel_Click(sender As Object, e As EventArgs) Handles BTN_MoveModel.Click
        Dim ds As Integer = nDesignSection
        Dim dsparent As Integer = GetMyDSparent(DesignSections, ds)
        Dim IS1 As Integer
        Dim prevStage As Integer = 0
        Try
            Dim [iS] As Integer = DesignSections(nDesignSection).StageCur
            IS1 = [iS]
            Dim FRM1 As New FRM_LEVEL(IS1, 2, 0, dsparent)
            Try
                FRM1.Dispose()
            Catch ex As Exception

            End Try

            Try
                ' The tree is rebuilt for nDesignSection itself, not for the parent index used for
                ' the water values below.
                Update_GenTreeStageAssumptions(nDesignSection, IS1, DesignSections, TREE_ALL)
            Catch ex As Exception
            End Try

            Try
                ' Without a right wall only two water boxes are filled: the left one from
                ' Water(0).Z and the right one from Water(0).Zexc. With a right wall, the centre
                ' box takes Water(0).Zexc and the right box takes Water(1).Zexc. Excavation-side
                ' values are rounded to three decimals, so 12.34567 shows as 12.346; Z is written
                ' unrounded.
                If (DesignSections(dsparent).UseRightWall = False) Then
                    RTXT_Water_Left.Text = DesignSections(dsparent).Water(0).Z([iS])
                    RTXT_Water_Right.Text = Math.Round(DesignSections(dsparent).Water(0).Zexc([iS]), 3)

                Else
                    RTXT_Water_Left.Text = DesignSections(dsparent).Water(0).Z([iS])
                    RTXT_Water_Center.Text = Math.Round(DesignSections(dsparent).Water(0).Zexc([iS]), 3)
                    RTXT_Water_Right.Text = Math.Round(DesignSections(dsparent).Water(1).Zexc([iS]), 3)
                End If

            Catch ex As Exception

            End Try



        Catch ex As Exception

        End Try
        refreshViews()
        Invalidate()
    End Sub
    ''' <summary>
    ''' Items in the boring list are zero-based, but BoringIndex is stored one-based. Picking the
    ''' first item (SelectedIndex 0) gives BoringIndex 1. With no selection, SelectedIndex is -1,
    ''' which gives 0.
    ''' </summary>
    Private Sub ListBoringDS_UserChangeIndex(sender As Object, e As EventArgs) Handles ListBoringDS.SelectedIndexChanged
        Try
            Dim ds As Integer = GetMyDSparent(DesignSections, nDesignSection)
            Dim bOld As Integer = DesignSections(ds).BoringIndex
            Dim bNew As Integer = ListBoringDS.SelectedIndex + 1

            ' Links are re-examined and views redrawn only when the boring really changes.
            ' Re-selecting the same item does nothing.
            If (bOld <> bNew) Then

                DesignSections(ds).BoringIndex = bNew

                ExamineAllLinks(ds, DesignSections)
                refreshViews()
                Invalidate()
            End If
        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Shared by the ribbon drop and the soil-code label. It works on nDesignSection directly, not
    ''' on its parent.
    ''' </summary>
    Private Sub RibbonDrop_SCODE_DoubleClick(sender As Object, e As EventArgs) Handles RibbonDrop_SCODE.DoubleClick, LABEL_SOILCODE.DoubleClick

        ' Declared outside the Try so the second block can reuse it. If reading StageCur fails, iS
        ' keeps its default of 0 and the panel is rebuilt for stage 0.
        Dim [iS] As Integer
        Try
            [iS] = DesignSections(nDesignSection).StageCur
            Dim f As New FRM_QuickCalcOptions([iS], False, True, nDesignSection, calculationToPerform.SCode)
        Catch ex As Exception

        End Try

        Try
            UpdateNewGUIdesignSection(DesignSections(nDesignSection), DesignSections(nDesignSection).Stages([iS]))

        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' The pressed state is written to the parent section only when it differs from the stored
    ''' flag. The link check and redraw run every time, and also after an exception.
    ''' </summary>
    Private Sub TOG_UseActualKaKpInParatie_CheckedChanged(sender As Object, e As EventArgs) Handles TOG_UseActualKaKPinParatie.Click
        Dim ds As Integer
        Try
            ds = nDesignSection
            ds = GetMyDSparent(DesignSections, ds)
            Dim bNew As Boolean = TOG_UseActualKaKPinParatie.Pressed
            If (bNew <> DesignSections(ds).UseActualKpEquationsInParatie) Then
                DesignSections(ds).UseActualKpEquationsInParatie = bNew
            End If
        Catch ex As Exception

        End Try
        ExamineAllLinks(ds, DesignSections)
        refreshViews()
        Invalidate()
    End Sub
    ''' <summary>
    ''' Handles both Click and PressedChanged, so one toggle can run it twice. On the second pass
    ''' the stored value already matches, so the assignment is skipped, but ExamineAllLinks and the
    ''' redraw still repeat. Note that the pressed state is stored into OptionNoTension.
    ''' </summary>
    Private Sub TOG_SlaveTension_CheckedChanged(sender As Object, e As EventArgs) Handles TOG_AllowSlaveTension.Click, TOG_AllowSlaveTension.PressedChanged

        Dim ds As Integer
        Try
            ds = nDesignSection
            ds = GetMyDSparent(DesignSections, ds)
            Dim bNew As Boolean = TOG_AllowSlaveTension.Pressed
            If (bNew <> DesignSections(ds).OptionNoTension) Then
                DesignSections(ds).OptionNoTension = bNew
            End If
        Catch ex As Exception

        End Try
        ExamineAllLinks(ds, DesignSections)
        refreshViews()
        Invalidate()
    End Sub
    ''' <summary>
    ''' Opens the quick calculation options for the NL calculation and redraws afterwards, even if
    ''' opening them failed.
    ''' </summary>
    Private Sub SPL_AdvancedNLoptions_ButtonClick(sender As Object, e As EventArgs) Handles SPL_AdvancedNLoptions.ButtonClick
        Try
            RaiseQuickCalculationOptions(calculationToPerform.NL)
        Catch ex As Exception

        End Try
        refreshViews()
        Invalidate()
    End Sub
    ''' <summary>
    ''' The warnings form is created and disposed here. Focus then returns to the main form.
    ''' </summary>
    Private Sub RBTN_Showwarnings_click(sender As Object, e As EventArgs) Handles RBTN_ShowWarnings.Click
        Dim modifyg As Boolean = False
        Dim frm As New FRM_ShowWarnings(False, nDesignSection, modifyg)
        Try
            frm.Dispose()
            If modifyg = True Then
            End If


        Catch ex As Exception

        End Try
        Me.Focus()
    End Sub

    ''' <summary>
    ''' The selected combo index picks what CopySpriteDrawingToClipboard draws for the current
    ''' design section. The drawing is offset to origin (60, 80).
    ''' </summary>
    Private Sub CBX_DrawItemToGraphics_SelectedIndexChanged(sender As Object, e As EventArgs) Handles CBX_DrawItemToGraphics.SelectedIndexChanged

        Dim orgX As Integer = 60
        Dim orgY As Integer = 80

        Try
            CopySpriteDrawingToClipboard(CBX_DrawItemToGraphics.SelectedIndex, DesignSections(nDesignSection), orgX, orgY)
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' The page is removed from tabFormHash first, while SelectedTab still refers to the page being
    ''' closed. Disposing it takes it off the tab control, and after that SelectedTab would refer to
    ''' a different page.
    ''' </summary>
    Private Sub ToolStripMenuItem1_Click(sender As Object, e As EventArgs) Handles ToolStripMenuItem1.Click
        tabFormHash.Remove(TabControlDesignSection.SelectedTab)
        TabControlDesignSection.SelectedTab.Dispose()
    End Sub
    ''' <summary>
    ''' Ignored during file loading, when tabs are added before the section data is complete.
    ''' </summary>
    Private Sub TabControlDesignSection_SelectedIndexChanged(sender As Object, e As EventArgs) Handles TabControlDesignSection.SelectedIndexChanged

        If FileIsBeingOpened = True Then Exit Sub

        Try

            Dim tp As Integer = TabControlDesignSection.SelectedIndex
            Dim ds As Integer
            Dim [iS] As Integer

            ' Finds the section by matching the tab caption to the section Name; the first match
            ' wins. If no name matches, nDesignSection keeps its previous value and that section
            ' is shown. With no tab selected, tp is -1, TabPages(-1) throws, and the Catch leaves
            ' everything unchanged.
            For ds = 0 To DesignSections.GetUpperBound(0)
                If TabControlDesignSection.TabPages(tp).Text = DesignSections(ds).Name Then
                    nDesignSection = ds
                    Exit For
                End If
            Next

            ds = nDesignSection
            [iS] = DesignSections(ds).StageCur
            UpdateNewGUIdesignSection(DesignSections(ds), DesignSections(ds).Stages([iS]))

            LST_Sections.SelectedIndices.Clear()
            LST_Sections.SelectedIndices.Add(ds)

            refreshViews()
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Every result-diagram button checks two guards: the current stage's IsCalculated and the
    ''' form-level IsCalculated. Both must be True or nothing opens. The first argument of
    ''' FRM_ResultDiagram_new picks the diagram; here it is 0, and the shear button below passes 1.
    ''' </summary>
    Private Sub RibbonButtonForcesMoments_Click(sender As Object, e As EventArgs) Handles RibbonButtonForcesMoments.Click

        If DesignSections(nDesignSection).Stages(DesignSections(nDesignSection).StageCur).IsCalculated = False Then Exit Sub
        If IsCalculated = False Then Exit Sub

        Dim FRMAP As New FRM_ResultDiagram_new(0, nDesignSection, DesignSections(nDesignSection).StageCur, nWINDEX)
        FRMAP.Show()

    End Sub

    Private Sub RibbonButtonForcesShear_Click(sender As Object, e As EventArgs) Handles RibbonButtonForcesShear.Click
        If DesignSections(nDesignSection).Stages(DesignSections(nDesignSection).StageCur).IsCalculated = False Then Exit Sub
        If IsCalculated = False Then Exit Sub

        Dim FRMAP As New FRM_ResultDiagram_new(1, nDesignSection, DesignSections(nDesignSection).StageCur, nWINDEX)
        FRMAP.Show()

    End Sub
    ''' <summary>
    ''' Opens two independent windows, with diagram codes 0 and 1, for the same section, stage and
    ''' nWINDEX.
    ''' </summary>
    Private Sub RibbonButtonForcesAll_Click(sender As Object, e As EventArgs) Handles RibbonButtonForcesAll.Click
        If DesignSections(nDesignSection).Stages(DesignSections(nDesignSection).StageCur).IsCalculated = False Then Exit Sub
        If IsCalculated = False Then Exit Sub
        Dim FRMAP As New FRM_ResultDiagram_new(0, nDesignSection, DesignSections(nDesignSection).StageCur, nWINDEX)
        FRMAP.Show()

        Dim FRMAP2 As New FRM_ResultDiagram_new(1, nDesignSection, DesignSections(nDesignSection).StageCur, nWINDEX)
        FRMAP2.Show()
    End Sub
    ''' <summary>
    ''' Same guards as the force buttons, with diagram code 2.
    ''' </summary>
    Private Sub RibbonButtonPressureSoil_Click(sender As Object, e As EventArgs) Handles RibbonButtonPressureSoil.Click
        If DesignSections(nDesignSection).Stages(DesignSections(nDesignSection).StageCur).IsCalculated = False Then Exit Sub
        If IsCalculated = False Then Exit Sub
        Dim FRMAP As New FRM_ResultDiagram_new(2, nDesignSection, DesignSections(nDesignSection).StageCur, nWINDEX)
        FRMAP.Show()
    End Sub

    ''' <summary>
    ''' Same guards, with diagram code 3.
    ''' </summary>
    Private Sub RibbonButtonPressureWater_Click(sender As Object, e As EventArgs) Handles RibbonButtonPressureWater.Click
        If DesignSections(nDesignSection).Stages(DesignSections(nDesignSection).StageCur).IsCalculated = False Then Exit Sub
        If IsCalculated = False Then Exit Sub
        Dim FRMAP As New FRM_ResultDiagram_new(3, nDesignSection, DesignSections(nDesignSection).StageCur, nWINDEX)
        FRMAP.Show()
    End Sub
    ''' <summary>
    ''' Same guards, with diagram code 4.
    ''' </summary>
    Private Sub RibbonButtonPressureSurcharge_Click(sender As Object, e As EventArgs) Handles RibbonButtonPressureSurcharge.Click
        If DesignSections(nDesignSection).Stages(DesignSections(nDesignSection).StageCur).IsCalculated = False Then Exit Sub
        If IsCalculated = False Then Exit Sub
        Dim FRMAP As New FRM_ResultDiagram_new(4, nDesignSection, DesignSections(nDesignSection).StageCur, nWINDEX)
        FRMAP.Show()
    End Sub
    ''' <summary>
    ''' Same guards. The code here is 9, which is outside the sequence the other pressure buttons
    ''' use.
    ''' </summary>
    Private Sub RibbonButtonPressureSeismic_Click(sender As Object, e As EventArgs) Handles RibbonButtonPressureSeismic.Click
        If DesignSections(nDesignSection).Stages(DesignSections(nDesignSection).StageCur).IsCalculated = False Then Exit Sub
        If IsCalculated = False Then Exit Sub
        Dim FRMAP As New FRM_ResultDiagram_new(9, nDesignSection, DesignSections(nDesignSection).StageCur, nWINDEX)
        FRMAP.Show()
    End Sub
    ''' <summary>
    ''' Same guards, with diagram code 5.
    ''' </summary>
    Private Sub RibbonButtonPressureTotal_Click(sender As Object, e As EventArgs) Handles RibbonButtonPressureTotal.Click
        If DesignSections(nDesignSection).Stages(DesignSections(nDesignSection).StageCur).IsCalculated = False Then Exit Sub
        If IsCalculated = False Then Exit Sub
        Dim FRMAP As New FRM_ResultDiagram_new(5, nDesignSection, DesignSections(nDesignSection).StageCur, nWINDEX)
        FRMAP.Show()
    End Sub
    ''' <summary>
    ''' Same guards, with diagram code 6.
    ''' </summary>
    Private Sub RibbonButtonPressureAll_Click(sender As Object, e As EventArgs) Handles RibbonButtonPressureAll.Click
        If DesignSections(nDesignSection).Stages(DesignSections(nDesignSection).StageCur).IsCalculated = False Then Exit Sub
        If IsCalculated = False Then Exit Sub
        Dim FRMAP As New FRM_ResultDiagram_new(6, nDesignSection, DesignSections(nDesignSection).StageCur, nWINDEX)
        FRMAP.Show()
    End Sub
    ''' <summary>
    ''' Same guards, with diagram code 7.
    ''' </summary>
    Private Sub RibbonButtonDisplHorizontal_Click(sender As Object, e As EventArgs) Handles RibbonButtonDisplHorizontal.Click
        If DesignSections(nDesignSection).Stages(DesignSections(nDesignSection).StageCur).IsCalculated = False Then Exit Sub
        If IsCalculated = False Then Exit Sub

        Dim FRMAP As New FRM_ResultDiagram_new(7, nDesignSection, DesignSections(nDesignSection).StageCur, nWINDEX)
        FRMAP.Show()
    End Sub

    ''' <summary>
    ''' On top of the calculation guards, the current stage must have CostIsCalculated set. Code 8
    ''' is then opened twice: once in the older FRM_ResultDiagram, which takes only the section, and
    ''' once in FRM_ResultDiagram_new with stage and nWINDEX.
    ''' </summary>
    Private Sub RibbonButtonCostVsStage_Click(sender As Object, e As EventArgs) Handles RibbonButtonCostVsStage.Click
        If DesignSections(nDesignSection).Stages(DesignSections(nDesignSection).StageCur).IsCalculated = False Then Exit Sub
        If IsCalculated = False Then Exit Sub


        '-------------------------------------- Cost STuff
        If DesignSections(nDesignSection).Stages(DesignSections(nDesignSection).StageCur).CostIsCalculated = False Then Exit Sub
        Try
            ' CheckStageChild runs before the windows are created. Any failure in it is ignored
            ' and the diagrams still open.
            CheckStageChild()
        Catch ex As Exception

        End Try
        Dim FrmDiagram As New FRM_ResultDiagram(8, nDesignSection)
        FrmDiagram.Show()


        Dim FRMAP As New FRM_ResultDiagram_new(8, nDesignSection, DesignSections(nDesignSection).StageCur, nWINDEX)
        FRMAP.Show()
    End Sub

    ''' <summary>
    ''' Unlike the other cost buttons, this one checks no calculated flags before opening diagram
    ''' 14.
    ''' </summary>
    Private Sub RibbonButtonCostVsTime_Click(sender As Object, e As EventArgs) Handles RibbonButtonCostVsTime.Click

        Try
        Catch ex As Exception

        End Try
        Dim FrmDiagram As New FRM_ResultDiagram(14, nDesignSection)
        FrmDiagram.Show()

    End Sub

    ''' <summary>
    ''' All three flags are required: the stage's IsCalculated, the form's IsCalculated and the
    ''' stage's CostIsCalculated. Only the older diagram form opens, with code 10.
    ''' </summary>
    Private Sub RibbonButtonExcavationCost_Click(sender As Object, e As EventArgs) Handles RibbonButtonExcavationCost.Click
        If DesignSections(nDesignSection).Stages(DesignSections(nDesignSection).StageCur).IsCalculated = False Then Exit Sub
        If IsCalculated = False Then Exit Sub
        If DesignSections(nDesignSection).Stages(DesignSections(nDesignSection).StageCur).CostIsCalculated = False Then Exit Sub

        Dim FrmDiagram As New FRM_ResultDiagram(10, nDesignSection)
        FrmDiagram.Show()
    End Sub
    ''' <summary>
    ''' Same three guards, with code 11 in the older diagram form.
    ''' </summary>
    Private Sub RibbonButtonWallCost_Click(sender As Object, e As EventArgs) Handles RibbonButtonWallCost.Click
        If DesignSections(nDesignSection).Stages(DesignSections(nDesignSection).StageCur).IsCalculated = False Then Exit Sub
        If IsCalculated = False Then Exit Sub
        If DesignSections(nDesignSection).Stages(DesignSections(nDesignSection).StageCur).CostIsCalculated = False Then Exit Sub

        Dim FrmDiagram As New FRM_ResultDiagram(11, nDesignSection)
        FrmDiagram.Show()
    End Sub
    ''' <summary>
    ''' Same three guards. CheckStageChild runs first, then code 12 opens.
    ''' </summary>
    Private Sub RibbonButtonSupportCost_Click(sender As Object, e As EventArgs) Handles RibbonButtonSupportCost.Click
        If DesignSections(nDesignSection).Stages(DesignSections(nDesignSection).StageCur).IsCalculated = False Then Exit Sub
        If IsCalculated = False Then Exit Sub
        If DesignSections(nDesignSection).Stages(DesignSections(nDesignSection).StageCur).CostIsCalculated = False Then Exit Sub

        Try
            CheckStageChild()
        Catch ex As Exception

        End Try

        Dim FrmDiagram As New FRM_ResultDiagram(12, nDesignSection)
        FrmDiagram.Show()
    End Sub
    ''' <summary>
    ''' Same three guards, with code 13.
    ''' </summary>
    Private Sub RibbonButtonDewateringCost_Click(sender As Object, e As EventArgs) Handles RibbonButtonDewateringCost.Click
        If DesignSections(nDesignSection).Stages(DesignSections(nDesignSection).StageCur).IsCalculated = False Then Exit Sub
        If IsCalculated = False Then Exit Sub
        If DesignSections(nDesignSection).Stages(DesignSections(nDesignSection).StageCur).CostIsCalculated = False Then Exit Sub

        Dim FrmDiagram As New FRM_ResultDiagram(13, nDesignSection)
        FrmDiagram.Show()
    End Sub
    ''' <summary>
    ''' The Clough diagram opens if any stage of the section, not just the current one, has both
    ''' Clough_Calculate and Clough_IsCalculated set. For example, if only stage 2 of stages 0 to 4
    ''' qualifies, Count is 1 and the window opens. Otherwise a message box explains why nothing is
    ''' shown.
    ''' </summary>
    Private Sub RibbonButtonCloughDxHexc_Click(sender As Object, e As EventArgs) Handles RibbonButtonCloughDxHexc.Click
        If DesignSections(nDesignSection).Stages(DesignSections(nDesignSection).StageCur).IsCalculated = False Then Exit Sub
        If IsCalculated = False Then Exit Sub
        Dim KK As Integer
        ' Count starts at 0, the default for an Integer, and grows by one for each qualifying
        ' stage.
        Dim Count As Integer
        'check if Cloigh Analysis is done
        Dim dx As String
        Try
        Catch ex As Exception

        End Try
        For KK = 0 To DesignSections(nDesignSection).Stages.GetUpperBound(0)
            If DesignSections(nDesignSection).Stages(KK).Clough_IsCalculated = True And DesignSections(nDesignSection).Stages(KK).Clough_Calculate = True Then
                Count = Count + 1
            End If
        Next
        If Count > 0 Then
            Dim FrmDiagram As New FRM_ResultDiagram_new(15, nDesignSection, DesignSections(nDesignSection).StageCur, nWINDEX)
            FrmDiagram.Show()
        Else
            dx = "Parameters for Clough Analysis are not calculated." & vbCrLf
            dx = dx & "Graph can not be displayed."
            MsgBox(dx, , "Trench: Graph Can not be displayed")
        End If
    End Sub
    ''' <summary>
    ''' Same stage scan as the previous handler, but it runs CheckStageChild first and opens diagram
    ''' code 16 instead of 15.
    ''' </summary>
    Private Sub RibbonButtonCloughDx_Click(sender As Object, e As EventArgs) Handles RibbonButtonCloughDx.Click
        If DesignSections(nDesignSection).Stages(DesignSections(nDesignSection).StageCur).IsCalculated = False Then Exit Sub
        If IsCalculated = False Then Exit Sub
        Dim KK As Integer
        Dim Count As Integer
        'check if Cloigh Analysis is done
        Dim dx As String
        Try
            CheckStageChild()
        Catch ex As Exception

        End Try
        For KK = 0 To DesignSections(nDesignSection).Stages.GetUpperBound(0)
            If DesignSections(nDesignSection).Stages(KK).Clough_IsCalculated = True And DesignSections(nDesignSection).Stages(KK).Clough_Calculate = True Then
                Count = Count + 1
            End If
        Next
        If Count > 0 Then
            Dim FrmDiagram As New FRM_ResultDiagram_new(16, nDesignSection, DesignSections(nDesignSection).StageCur, nWINDEX)
            FrmDiagram.Show()
        Else
            dx = "Parameters for Clough Analysis are not calculated." & vbCrLf
            dx = dx & "Graph can not be displayed."
            MsgBox(dx, , "Trench: Graph Can not be displayed")
        End If
    End Sub
    ''' <summary>
    ''' Forwards to the sheet-wall results handler with the same sender and arguments.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs)
        RBTN_Results_Sht_Wall_Click(sender, e)
    End Sub

#End Region
#Region "RTXT Water Validate in leftOptionsPanel"

    ''' <summary>
    ''' Each elevation box re-runs its validation routine on every value change, not only when focus
    ''' leaves the box. The same sender and arguments are passed through.
    ''' </summary>
    Private Sub RTXT_SurfaceEL_Center_ValueChanged(sender As Object, e As EventArgs) Handles RTXT_SurfaceEL_Center.ValueChanged

        RTXT_SURFACE_C_Validated(sender, e)

    End Sub

    ''' <summary>
    ''' Left ground surface changes go to the left validator.
    ''' </summary>
    Private Sub RTXT_SurfaceEL_EL_ValueChanged(sender As Object, e As EventArgs) Handles RTXT_SurfaceEL_EL.ValueChanged

        RTXT_SURFACE_L_Validated(sender, e)

    End Sub

    ''' <summary>
    ''' After validating the right ground surface, focus moves to the right water box, so entry
    ''' continues into the groundwater value.
    ''' </summary>
    Private Sub RTXT_SurfaceEL_R_ValueChanged(sender As Object, e As EventArgs) Handles RTXT_SurfaceEL_R.ValueChanged

        RTXT_SURFACE_R_Validated(sender, e)
        RTXT_Water_Right.Focus()

    End Sub

    ''' <summary>
    ''' Left water level changes go to the left groundwater validator.
    ''' </summary>
    Private Sub RTXT_Water_Left_ValueChanged(sender As Object, e As EventArgs) Handles RTXT_Water_Left.ValueChanged

        RTXT_gwt_L_Validated(sender, e)

    End Sub

    ''' <summary>
    ''' The centre water box is filled only when a right wall is used, as the water-loading code
    ''' above shows.
    ''' </summary>
    Private Sub RTXT_Water_Center_ValueChanged(sender As Object, e As EventArgs) Handles RTXT_Water_Center.ValueChanged

        RTXT_gwt_C_Validated(sender, e)

    End Sub

    ''' <summary>
    ''' Right water level changes go to the right groundwater validator.
    ''' </summary>
    Private Sub RTXT_Water_Right_ValueChanged(sender As Object, e As EventArgs) Handles RTXT_Water_Right.ValueChanged

        RTXT_gwt_R_Validated(sender, e)


    End Sub


    ''' <summary>
    ''' Each file button only forwards to a project routine. Open and Save are each shared by three
    ''' controls through their Handles lists.
    ''' </summary>
    Private Sub ButtonNew_Click(sender As Object, e As EventArgs) Handles ButtonNew.Click
        NewProject()
    End Sub

    Private Sub ButtonOpen_Click(sender As Object, e As EventArgs) Handles ButtonOpen.Click, DropOpen.Click, BTN_Open2.Click
        OpenProject()
    End Sub

    Private Sub ButtonSave_Click(sender As Object, e As EventArgs) Handles ButtonSave.Click, DropSave.Click, BTN_Save2.Click
        SaveProject()
    End Sub

    Private Sub ButtonSaveAs_Click(sender As Object, e As EventArgs) Handles ButtonSaveAs_.Click
        SaveProjectAs()
    End Sub

    ''' <summary>
    ''' Both Save As version buttons forward to separate routines.
    ''' </summary>
    Private Sub SaveAsVersion2007_Click(sender As Object, e As EventArgs) Handles SaveAsVersion2007_.Click
        SaveProjectAsVersion2007()
    End Sub

    Private Sub SaveAsVersion2006_Click(sender As Object, e As EventArgs) Handles SaveAsVersion2006_.Click
        SaveProjectAsVersion2006()
    End Sub

    ''' <summary>
    ''' Runs the import routine for the external project format.
    ''' </summary>
    Private Sub ButtonImport_Click(sender As Object, e As EventArgs) Handles ButtonImport.Click

        ImportFromParatie7()

    End Sub

    Private Sub ButtonPrint_Click(sender As Object, e As EventArgs) Handles ButtonPrint.Click
        Print()
    End Sub

    Private Sub ApplicationMenu1_ExitButtonClick(sender As Object, e As EventArgs) Handles ApplicationMenu1.ExitButtonClick
    End Sub

    ''' <summary>
    ''' Same sequence as BTN_MoveModel. Here the stage index is read before any Try, so a bad
    ''' nDesignSection raises out of the handler instead of being caught.
    ''' </summary>
    Private Sub RBTM_Surface_Reset_Click(sender As Object, e As EventArgs) Handles RBTM_Surface_Reset.Click
        Dim DS As Integer = nDesignSection
        Dim dsparent As Integer = GetMyDSparent(DesignSections, DS)
        Dim prevStage As Integer = 0
        Dim [iS] As Integer = DesignSections(nDesignSection).StageCur
        Dim IS1 As Integer
        Try
            Dim FRM1 As New FRM_LEVEL([iS], 2, 0, dsparent)
            Try
                FRM1.Dispose()
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try

        Try
            Update_GenTreeStageAssumptions(nDesignSection, [iS], DesignSections, TREE_ALL)
        Catch ex As Exception
        End Try

        ' The water boxes are filled from the parent section, exactly as in BTN_MoveModel.
        ' Excavation-side levels are rounded to three decimals.
        IS1 = [iS]
        Try
            If (DesignSections(dsparent).UseRightWall = False) Then
                RTXT_Water_Left.Text = DesignSections(dsparent).Water(0).Z(IS1)
                RTXT_Water_Right.Text = Math.Round(DesignSections(dsparent).Water(0).Zexc(IS1), 3)

            Else
                RTXT_Water_Left.Text = DesignSections(dsparent).Water(0).Z(IS1)
                RTXT_Water_Center.Text = Math.Round(DesignSections(dsparent).Water(0).Zexc(IS1), 3)
                RTXT_Water_Right.Text = Math.Round(DesignSections(dsparent).Water(1).Zexc(IS1), 3)
            End If

        Catch ex As Exception

        End Try
        ' The redraw runs last so the views pick up the level and water values set above.
        refreshViews()
        Invalidate()
    End Sub

#End Region

End Class
