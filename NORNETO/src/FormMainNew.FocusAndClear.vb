Imports System.Math
Partial Public Class FormMainNew
    Inherits System.Windows.Forms.UserControl

    Public Sub ClearMe(ByRef target As Object)

        Dim g As Graphics = target.CreateGraphics
        g.Clear(Color.Yellow)
        g.Dispose()


    End Sub

    Public Sub GetMyFocus(ByVal Sender As Object, ByVal e As System.EventArgs) Handles Me.GotFocus
        '**************************************************************************************************
        'Get the focus on this form 
        'Called when: 1. Me Form is activated from mdi 2. Focus() command
        '**************************************************************************************************

        WhatCalledMe = "1: FormMain_New.vb . Me.GotFocus"

        Try
            DrawRoutines123()
        Catch ex As Exception
            Me.Dispose()
        End Try

        Try
            If nSectionCur <> nDesignSection Then
                nDesignSection = nSectionCur
                ParentForm.Invalidate()

            End If
        Catch ex As Exception

        End Try

        MTXT_Command.Focus()

    End Sub

    Public Sub Me_Focused(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Enter
        'it seems that Focused is superior to GotFocus, if the point is to transfer the command
        '  focus to the window's command bar

        Try
            WhatCalledMe = "1: FormMain_New.vb . Me.focused"
            ' nDesignSection is set before the parent repaint, so if ParentForm is Nothing the
            ' section still switches and the exception is swallowed.
            If nSectionCur <> nDesignSection Then
                nDesignSection = nSectionCur
                ParentForm.Invalidate()

            End If

            'sync the current stage being edited with the selected stage tab
            If DesignSections(nSectionCur).StageCur <> TBC_Stages.SelectedIndex Then
                ' Clamp to 0..last stage index. SelectedIndex 5 with a Stages upper bound of 3
                ' gives 3, and SelectedIndex -1 (no tab selected) gives 0 after the Max step.
                DesignSections(nSectionCur).StageCur = Min(TBC_Stages.SelectedIndex, DesignSections(nSectionCur).Stages.GetUpperBound(0))
                DesignSections(nSectionCur).StageCur = Max(DesignSections(nSectionCur).StageCur, 0)

                ParentForm.Invalidate()
            End If

        Catch ex As Exception

        End Try

        ' Focus moves to the command box last, even when the steps above failed, so typed commands
        ' land there.
        MTXT_Command.Focus()

    End Sub

End Class
