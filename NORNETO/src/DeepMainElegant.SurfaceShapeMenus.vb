' Holds the main form's ribbon handlers for the Surface and Change menus. Each Surface handler
' maps the selected design section to its main parent with GetMyDSparent and takes the stage from
' the selected section's StageCur. It then constructs an editing form and disposes it at once,
' reruns the stage checks, refreshes the stage tree, and writes water elevations of that stage
' into the ribbon text boxes. Each step has its own empty Try/Catch, so a failing step is skipped
' silently and the later steps still run. The Change handlers edit the parent's Soil_Changes,
' rebuild the whole tree and call ExamineAllLinks, while the last four handlers only pass an
' option code to AutoTBOptionClick.
Imports System.Windows.Forms


Imports System.Math

Imports System.Net.Mail
Imports System.Security.Cryptography
Imports System


Imports Microsoft.Office.Interop.Word

Imports System.Management

Partial Public Class DeepMainElegant
    Inherits System.Windows.Forms.Form

    Private Sub RBTM_Surface_LeftLevel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBTM_Surface_LeftLevel.Click
        ' The selected section may be a child, so the edits and checks below work on the parent
        ' index, while StageCur is still read from the selected section.
        Dim nMyParentIndex As Integer = nDesignSection
        nMyParentIndex = GetMyDSparent(DesignSections, nMyParentIndex) 'this is the main parent

        Dim WoS As Integer = 0 'doesn't matter here

        ' nStage stays 0 if reading StageCur throws inside the Try, so the tree update and text
        ' boxes below then work on stage 0.
        Dim n, nC, nR, nStage As Integer
        Try
            WoS = 0
            nStage = DesignSections(nDesignSection).StageCur
            ' Nothing shows the form after construction and it is disposed right away, so whatever
            ' it does happens while it is constructed; the second argument is -1 here and 1 in the
            ' right-level handler.
            Dim myForm As FRM_LEVEL = New FRM_LEVEL(nStage, -1, WoS, nMyParentIndex)
            Try
                myForm.Dispose()
            Catch ex As Exception

            End Try

            Try
                ' The water and loads recheck runs before the stage recheck, so Recheck_Stages
                ' sees the updated water data.
                Recheck_LoadsWaterAndOthers(DesignSections(nMyParentIndex), WoS)
            Catch ex As Exception

            End Try

            Try
                ' Recheck_Stages gets the parent's stage array, wall array and project info along
                ' with the section itself.
                Recheck_Stages(DesignSections(nMyParentIndex).Stages, DesignSections(nMyParentIndex).MyWall, DesignSections(nMyParentIndex).ProjectInfo, DesignSections(nMyParentIndex))
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try

        Try
            ' This runs outside the outer Try, so the tree is refreshed even when the form or the
            ' rechecks failed.
            Update_GenTreeStageAssumptions(nDesignSection, nStage, DesignSections, TREE_ALL)
        Catch ex As Exception

        End Try

        nStage = nStage

        Try
            ' Without a right wall there are two boxes, Z on the left and Zexc on the right; with
            ' a right wall, Water(0).Zexc goes to the center box and Water(1).Zexc to the right
            ' box. Only the Zexc values are rounded, e.g. 12.34567 shows as 12.346, and each
            ' Double reaches Text by implicit conversion.
            If DesignSections(nMyParentIndex).UseRightWall = False Then
                RTXT_Water_Left.Text = DesignSections(nMyParentIndex).Water(0).Z(nStage)
                RTXT_Water_Right.Text = Math.Round(DesignSections(nMyParentIndex).Water(0).Zexc(nStage), 3)
            Else
                RTXT_Water_Left.Text = DesignSections(nMyParentIndex).Water(0).Z(nStage)
                RTXT_Water_Center.Text = Math.Round(DesignSections(nMyParentIndex).Water(0).Zexc(nStage), 3)
                RTXT_Water_Right.Text = Math.Round(DesignSections(nMyParentIndex).Water(1).Zexc(nStage), 3)
            End If
        Catch ex As Exception

        End Try

        ' refreshViews updates the views first and Invalidate then repaints the main form with the
        ' new data.
        refreshViews()

        Invalidate() 'invalidates main

    End Sub
    Private Sub RBTM_Surface_RightLevel_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBTM_Surface_RightLevel.Click
        Dim nMyParentIndex As Integer = nDesignSection
        nMyParentIndex = GetMyDSparent(DesignSections, nMyParentIndex) 'this is the main parent

        Dim WoS As Integer = 0 'according to the changes from the ribbon menu
        Dim n, nC, nR, nStage As Integer
        ' Unlike the left-level handler, this read is outside any Try, so a failure here leaves
        ' the handler with an exception.
        nStage = DesignSections(nDesignSection).StageCur
        Dim nC2 As Integer

        Try
            ' The wall index comes from the CHK_UseWall selection and is clamped to 0..last MyWall
            ' index; with no selection (-1) it becomes 0, and an index of 3 with a MyWall upper
            ' bound of 1 becomes 1.
            WoS = CHK_UseWall.SelectedIndex
            WoS = Math.Min(WoS, DesignSections(nMyParentIndex).MyWall.GetUpperBound(0))
            WoS = Math.Max(0, WoS)

            Dim myForm As FRM_LEVEL = New FRM_LEVEL(nStage, 1, WoS, nMyParentIndex)
            Try
                myForm.Dispose()
            Catch ex As Exception

            End Try

            Try
                Recheck_LoadsWaterAndOthers(DesignSections(nMyParentIndex), WoS)
            Catch ex As Exception

            End Try

            Try
                If WoS = 0 Then
                    ' Only the first wall's groundwater is reset here, over stages 0 to the last
                    ' Stages index.
                    Set_GroundWaterEL(DesignSections(nMyParentIndex).Water(0), 0, DesignSections(nMyParentIndex).Stages.GetUpperBound(0), DesignSections(nMyParentIndex))
                End If
            Catch ex As Exception

            End Try

            ' The block needs a right wall and at least two Water entries, because it reads
            ' Water(1).
            If DesignSections(nMyParentIndex).UseRightWall = True And DesignSections(nMyParentIndex).Water.GetUpperBound(0) > 0 Then
                Try
                    ' Zw keeps Water(1).Zexc for every stage so the last loop can put those values
                    ' back after the edits below.
                    Dim Zw(DesignSections(nMyParentIndex).Stages.GetUpperBound(0)) As Double
                    For nC = 0 To DesignSections(nMyParentIndex).Stages.GetUpperBound(0)
                        Zw(nC) = DesignSections(nMyParentIndex).Water(1).Zexc(nC)
                    Next
                    If WoS = 1 Then
                        ' This range uses the StagesR upper bound, while the loops around it use
                        ' the Stages bound.
                        Set_GroundWaterEL(DesignSections(nMyParentIndex).Water(1), 0, DesignSections(nMyParentIndex).StagesR.GetUpperBound(0), DesignSections(nMyParentIndex))
                    End If
                    ' StagesR is indexed over the Stages range, so it needs at least as many
                    ' entries; if it has fewer, the Catch ends the block after partial copying and
                    ' the Zexc restore is skipped.
                    For nC = 0 To DesignSections(nMyParentIndex).Stages.GetUpperBound(0)
                        ' With the first wall, the center Z follows the left Zexc unless that
                        ' right stage asks for its own center level; e.g. Water(0).Zexc(2)=5.0
                        ' makes Water(1).Z(2)=5.0. With the second wall, the copy runs the other
                        ' way, into Water(0).Zexc.
                        If WoS = 0 Then
                            If DesignSections(nMyParentIndex).StagesR(nC).UseDifferentCenterWaterEL = False Then
                                DesignSections(nMyParentIndex).Water(1).Z(nC) = DesignSections(nMyParentIndex).Water(0).Zexc(nC)
                            End If
                        ElseIf WoS = 1 Then
                            DesignSections(nMyParentIndex).Water(0).Zexc(nC) = DesignSections(nMyParentIndex).Water(1).Z(nC)
                        End If
                    Next
                    ' This puts back the saved Water(1).Zexc, so anything Set_GroundWaterEL or the
                    ' form changed there does not last past this handler.
                    For nC = 0 To DesignSections(nMyParentIndex).Stages.GetUpperBound(0)
                        DesignSections(nMyParentIndex).Water(1).Zexc(nC) = Zw(nC)
                    Next
                Catch ex As Exception

                End Try
            End If

            Try
                ' The stage recheck comes after the water levels are synced, so it checks the
                ' final values.
                Recheck_Stages(DesignSections(nMyParentIndex).Stages, DesignSections(nMyParentIndex).MyWall, DesignSections(nMyParentIndex).ProjectInfo, DesignSections(nMyParentIndex))
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try

        Try
            ' Like the left-level handler, this passes the selected section index, while the other
            ' handlers pass the parent index.
            Update_GenTreeStageAssumptions(nDesignSection, nStage, DesignSections, TREE_ALL)
        Catch ex As Exception

        End Try

        nStage = nStage

        Try
            If DesignSections(nMyParentIndex).UseRightWall = False Then
                RTXT_Water_Left.Text = DesignSections(nMyParentIndex).Water(0).Z(nStage)
                RTXT_Water_Right.Text = Math.Round(DesignSections(nMyParentIndex).Water(0).Zexc(nStage), 3)
            Else
                RTXT_Water_Left.Text = DesignSections(nMyParentIndex).Water(0).Z(nStage)
                RTXT_Water_Center.Text = Math.Round(DesignSections(nMyParentIndex).Water(0).Zexc(nStage), 3)
                RTXT_Water_Right.Text = Math.Round(DesignSections(nMyParentIndex).Water(1).Zexc(nStage), 3)
            End If
        Catch ex As Exception

        End Try

        refreshViews()


        Invalidate() 'invalidates main
    End Sub


    ''' <summary>
    ''' Only the coordinate form runs here; no water or stage recheck follows it before the tree
    ''' update.
    ''' </summary>
    Private Sub RBTM_Surface_Table_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBTM_Surface_Table.Click
        Dim nMyParentIndex As Integer = nDesignSection
        nMyParentIndex = GetMyDSparent(DesignSections, nMyParentIndex) 'this is the main parent

        Dim WoS As Integer = 0 'doesn't matter here

        Dim n, nC, nR, nStage As Integer
        ' As in the other handlers, the stage read here is the one later used to fill the water
        ' boxes.
        nStage = DesignSections(nDesignSection).StageCur 'currently selected stage
        Try

            ' The current stage is passed both as the start stage and as the last argument, and
            ' the last Stages index bounds the range. This form is disposed right after it is built.
            Dim myForm As FRM_StageCoord = New FRM_StageCoord(nStage, nMyParentIndex, DesignSections(nMyParentIndex).Stages.GetUpperBound(0), nStage)
            Try
                myForm.Dispose()
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try


        ' A bare Catch is used, so any exception from the tree update is swallowed.
        Try
            Update_GenTreeStageAssumptions(nMyParentIndex, nStage, DesignSections, TREE_ALL)
        Catch

        End Try

        nStage = nStage

        Try
            If DesignSections(nMyParentIndex).UseRightWall = False Then
                RTXT_Water_Left.Text = DesignSections(nMyParentIndex).Water(0).Z(nStage)
                RTXT_Water_Right.Text = Math.Round(DesignSections(nMyParentIndex).Water(0).Zexc(nStage), 3)
            Else
                RTXT_Water_Left.Text = DesignSections(nMyParentIndex).Water(0).Z(nStage)
                RTXT_Water_Center.Text = Math.Round(DesignSections(nMyParentIndex).Water(0).Zexc(nStage), 3)
                RTXT_Water_Right.Text = Math.Round(DesignSections(nMyParentIndex).Water(1).Zexc(nStage), 3)
            End If
        Catch ex As Exception

        End Try

        refreshViews()

        Invalidate() 'invalidates main

    End Sub
    ''' <summary>
    ''' The left bench and left slope handlers always use wall 0 and do not read the CHK_UseWall
    ''' selection.
    ''' </summary>
    Private Sub RBTM_Surface_LeftBench_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBTM_Surface_LeftBench.Click
        Dim nMyParentIndex As Integer = nDesignSection
        nMyParentIndex = GetMyDSparent(DesignSections, nMyParentIndex) 'this is the main parent

        Dim WoS As Integer = 0 'according to the changes from the ribbon menu
        Dim n, nC, nR, nStage As Integer
        nStage = DesignSections(nDesignSection).StageCur 'currently selected stage
        Try
            WoS = 0 ' always on the left
            ' The first argument is True in both left handlers and False in both right handlers;
            ' the second is 2 in the bench handlers and 0 in the slope handlers.
            Dim myForm As FRM_Bench = New FRM_Bench(True, 2, nStage, WoS, nMyParentIndex)

            Try
                myForm.Dispose()
            Catch ex As Exception

            End Try

            Try
                ' The stages are rechecked after the form so later stage data takes the changed
                ' profile into account.
                Recheck_Stages(DesignSections(nMyParentIndex).Stages, DesignSections(nMyParentIndex).MyWall, DesignSections(nMyParentIndex).ProjectInfo, DesignSections(nMyParentIndex))
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try
        ' This sits outside the form's Try, so the tree refreshes even if building the form threw.
        Try
            Update_GenTreeStageAssumptions(nMyParentIndex, nStage, DesignSections, TREE_ALL)
        Catch

        End Try

        nStage = nStage

        Try
            If DesignSections(nMyParentIndex).UseRightWall = False Then
                RTXT_Water_Left.Text = DesignSections(nMyParentIndex).Water(0).Z(nStage)
                RTXT_Water_Right.Text = Math.Round(DesignSections(nMyParentIndex).Water(0).Zexc(nStage), 3)
            Else
                RTXT_Water_Left.Text = DesignSections(nMyParentIndex).Water(0).Z(nStage)
                RTXT_Water_Center.Text = Math.Round(DesignSections(nMyParentIndex).Water(0).Zexc(nStage), 3)
                RTXT_Water_Right.Text = Math.Round(DesignSections(nMyParentIndex).Water(1).Zexc(nStage), 3)
            End If
        Catch ex As Exception

        End Try

        refreshViews()

        Invalidate() 'invalidates main
    End Sub

    Private Sub RBTM_Surface_LeftSlope_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBTM_Surface_LeftSlope.Click
        Dim nMyParentIndex As Integer = nDesignSection
        nMyParentIndex = GetMyDSparent(DesignSections, nMyParentIndex) 'this is the main parent

        Dim WoS As Integer = 0 'according to the changes from the ribbon menu
        Dim n, nC, nR, nStage As Integer
        nStage = DesignSections(nDesignSection).StageCur 'currently selected stage
        Try
            WoS = 0 ' always on the left
            ' Same form as the left bench handler, with 0 instead of 2 as the second argument.
            Dim myForm As FRM_Bench = New FRM_Bench(True, 0, nStage, WoS, nMyParentIndex)

            Try
                myForm.Dispose()
            Catch ex As Exception

            End Try

            Try
                Recheck_Stages(DesignSections(nMyParentIndex).Stages, DesignSections(nMyParentIndex).MyWall, DesignSections(nMyParentIndex).ProjectInfo, DesignSections(nMyParentIndex))
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try

        Try
            Update_GenTreeStageAssumptions(nMyParentIndex, nStage, DesignSections, TREE_ALL)
        Catch

        End Try

        nStage = nStage

        Try
            If DesignSections(nMyParentIndex).UseRightWall = False Then
                RTXT_Water_Left.Text = DesignSections(nMyParentIndex).Water(0).Z(nStage)
                RTXT_Water_Right.Text = Math.Round(DesignSections(nMyParentIndex).Water(0).Zexc(nStage), 3)
            Else
                RTXT_Water_Left.Text = DesignSections(nMyParentIndex).Water(0).Z(nStage)
                RTXT_Water_Center.Text = Math.Round(DesignSections(nMyParentIndex).Water(0).Zexc(nStage), 3)
                RTXT_Water_Right.Text = Math.Round(DesignSections(nMyParentIndex).Water(1).Zexc(nStage), 3)
            End If
        Catch ex As Exception

        End Try

        refreshViews()

        Invalidate() 'invalidates main
    End Sub
    Private Sub RBTM_Surface_RightBench_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBTM_Surface_RightBench.Click
        Dim nMyParentIndex As Integer = nDesignSection
        nMyParentIndex = GetMyDSparent(DesignSections, nMyParentIndex) 'this is the main parent

        Dim WoS As Integer = 0 'according to the changes from the ribbon menu
        Dim n, nC, nR, nStage As Integer
        nStage = DesignSections(nDesignSection).StageCur 'currently selected stage
        Try
            ' The right-side wall index is the clamped CHK_UseWall selection, the same rule as in
            ' the right-level handler.
            WoS = CHK_UseWall.SelectedIndex 'according to the CHK_UseWall selection
            WoS = Math.Min(WoS, DesignSections(nMyParentIndex).MyWall.GetUpperBound(0))
            WoS = Math.Max(0, WoS)

            ' Unlike the right-slope handler, this one does not force wall 1 when a right wall is
            ' used.
            Dim myForm As FRM_Bench = New FRM_Bench(False, 2, nStage, WoS, nMyParentIndex)

            Try
                myForm.Dispose()
            Catch ex As Exception

            End Try

            Try
                Recheck_Stages(DesignSections(nMyParentIndex).Stages, DesignSections(nMyParentIndex).MyWall, DesignSections(nMyParentIndex).ProjectInfo, DesignSections(nMyParentIndex))
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try

        Try
            Update_GenTreeStageAssumptions(nMyParentIndex, nStage, DesignSections, TREE_ALL)
        Catch

        End Try

        nStage = nStage

        Try
            If DesignSections(nMyParentIndex).UseRightWall = False Then
                RTXT_Water_Left.Text = DesignSections(nMyParentIndex).Water(0).Z(nStage)
                RTXT_Water_Right.Text = Math.Round(DesignSections(nMyParentIndex).Water(0).Zexc(nStage), 3)
            Else
                RTXT_Water_Left.Text = DesignSections(nMyParentIndex).Water(0).Z(nStage)
                RTXT_Water_Center.Text = Math.Round(DesignSections(nMyParentIndex).Water(0).Zexc(nStage), 3)
                RTXT_Water_Right.Text = Math.Round(DesignSections(nMyParentIndex).Water(1).Zexc(nStage), 3)
            End If
        Catch ex As Exception

        End Try

        refreshViews()

        Invalidate() 'invalidates main
    End Sub


    Private Sub RBTM_Surface_RightSlope_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBTM_Surface_RightSlope.Click
        Dim nMyParentIndex As Integer = nDesignSection
        nMyParentIndex = GetMyDSparent(DesignSections, nMyParentIndex) 'this is the main parent

        Dim WoS As Integer = 0 'according to the changes from the ribbon menu
        Dim n, nC, nR, nStage As Integer
        nStage = DesignSections(nDesignSection).StageCur 'currently selected stage
        Try
            WoS = CHK_UseWall.SelectedIndex 'according to the CHK_UseWall selection
            WoS = Math.Min(WoS, DesignSections(nMyParentIndex).MyWall.GetUpperBound(0))
            WoS = Math.Max(0, WoS)
            ' With a right wall, the right slope is always edited on wall 1, whatever the combo
            ' selection is.
            If DesignSections(nMyParentIndex).UseRightWall = True Then
                WoS = 1
            End If

            Dim myForm As FRM_Bench = New FRM_Bench(False, 0, nStage, WoS, nMyParentIndex)

            Try
                myForm.Dispose()
            Catch ex As Exception

            End Try

            Try
                Recheck_Stages(DesignSections(nMyParentIndex).Stages, DesignSections(nMyParentIndex).MyWall, DesignSections(nMyParentIndex).ProjectInfo, DesignSections(nMyParentIndex))
            Catch ex As Exception

            End Try

        Catch ex As Exception

        End Try

        Try
            Update_GenTreeStageAssumptions(nMyParentIndex, nStage, DesignSections, TREE_ALL)
        Catch

        End Try

        nStage = nStage

        Try
            If DesignSections(nMyParentIndex).UseRightWall = False Then
                RTXT_Water_Left.Text = DesignSections(nMyParentIndex).Water(0).Z(nStage)
                RTXT_Water_Right.Text = Math.Round(DesignSections(nMyParentIndex).Water(0).Zexc(nStage), 3)
            Else
                RTXT_Water_Left.Text = DesignSections(nMyParentIndex).Water(0).Z(nStage)
                RTXT_Water_Center.Text = Math.Round(DesignSections(nMyParentIndex).Water(0).Zexc(nStage), 3)
                RTXT_Water_Right.Text = Math.Round(DesignSections(nMyParentIndex).Water(1).Zexc(nStage), 3)
            End If
        Catch ex As Exception

        End Try

        refreshViews()

        Invalidate() 'invalidates main
    End Sub

    ''' <summary>
    ''' Handles both the Add item and the drop-down's own button click, so both open the same
    ''' change-command form.
    ''' </summary>
    Private Sub RBTM_Change_Add_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBTM_Change_Add.Click, RibbonDrop_ChangeCommands.ButtonClick
        Dim nMyParentIndex As Integer = nDesignSection
        nMyParentIndex = GetMyDSparent(DesignSections, nMyParentIndex) 'this is the main parent

        Dim WoS As Integer = 0 'according to the changes from the ribbon menu
        Dim n, nC, nR, nStage As Integer
        nStage = DesignSections(nDesignSection).StageCur 'currently selected stage

        Try
            ' The form gets the parent index and current stage, with 0 as the first and last
            ' arguments.
            Dim myForm As FRM_ChangeCommand = New FRM_ChangeCommand(0, nMyParentIndex, nStage, 0)
            Try
                myForm.Dispose()
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
        Try
            ' The whole tree is rebuilt, because a new change can affect any node and not just
            ' this stage's branch.
            Update_TreeALL(TREE_ALL, False, 0, False)
        Catch ex As Exception

        End Try
        ' ExamineAllLinks is outside any Try, so its exceptions leave the handler before the views
        ' refresh.
        ExamineAllLinks(nMyParentIndex, DesignSections)

        refreshViews()

        Invalidate() 'invalidates main
    End Sub
    Private Sub RBTM_Change_EraseStageAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBTM_Change_EraseStageAll.Click
        Dim nMyParentIndex As Integer = nDesignSection
        nMyParentIndex = GetMyDSparent(DesignSections, nMyParentIndex) 'this is the main parent

        Dim WoS As Integer = 0 'according to the changes from the ribbon menu
        Dim n, nC, nR, nStage As Integer
        nStage = DesignSections(nDesignSection).StageCur 'currently selected stage

        Try
            Try
                ' If Soil_Changes is Nothing, GetUpperBound throws and the inner Catch skips the
                ' deletion; an empty array gives -1, so the If skips it too.
                nR = DesignSections(nMyParentIndex).Soil_Changes.GetUpperBound(0)
                If nR >= 0 Then
                    ' The loop walks backwards so each deletion by index only shifts entries
                    ' already visited; e.g. with four changes where 1 and 3 belong to this stage,
                    ' it deletes 3 and then 1, while a forward pass would skip one.
                    For n = nR To 0 Step -1
                        ' nACT is compared with the current stage, so only changes tied to this
                        ' stage are removed.
                        nC = DesignSections(nMyParentIndex).Soil_Changes(n).nACT
                        If nC = nStage Then
                            Delete_SoilChange(DesignSections(nMyParentIndex).Soil_Changes, n)
                        End If
                    Next
                End If
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try

        Try
            Update_TreeALL(TREE_ALL, False, 0, False)
        Catch ex As Exception
        End Try

        ExamineAllLinks(nMyParentIndex, DesignSections)

        refreshViews()

        Invalidate() 'invalidates main
    End Sub

    Private Sub RBTM_Change_EraseAll_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RBTM_Change_EraseAll.Click
        Dim nMyParentIndex As Integer = nDesignSection
        nMyParentIndex = GetMyDSparent(DesignSections, nMyParentIndex) 'this is the main parent

        Dim WoS As Integer = 0 'according to the changes from the ribbon menu
        Dim n, nC, nR, nStage As Integer

        Try
            Try
                ' Every soil change of the parent is dropped by clearing the array reference;
                ' after this, the stage-erase handler's GetUpperBound throws and is caught, so
                ' there is nothing to delete.
                DesignSections(nMyParentIndex).Soil_Changes = Nothing
            Catch ex As Exception

            End Try
        Catch ex As Exception

        End Try
        Try
            ' The tree is rebuilt even when the clear did not happen, so it always matches the
            ' current data.
            Update_TreeALL(TREE_ALL, False, 0, False)
        Catch ex As Exception
        End Try

        ' Links are examined again after the erase, and as in the other Change handlers no Try
        ' guards this call.
        ExamineAllLinks(nMyParentIndex, DesignSections)

        refreshViews()

        Invalidate() 'invalidates main
    End Sub
    ''' <summary>
    ''' These four handlers differ only in the code they pass, -1, 0, 1 or 2, and all the work is
    ''' done by AutoTBOptionClick.
    ''' </summary>
    Private Sub RTB_Base_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RTB_Base.Click
        AutoTBOptionClick(-1)
    End Sub
    Private Sub RTB_AutoItalian_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RTB_AutoItalian.Click
        AutoTBOptionClick(0)
    End Sub
    Private Sub RTB_AutoCanadian_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RTB_AutoCanadian.Click
        AutoTBOptionClick(1)
    End Sub
    Private Sub RTB_AutoToRock_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles RTB_AutoToRock.Click
        AutoTBOptionClick(2)
    End Sub

End Class
