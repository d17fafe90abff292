' Tracks the mouse over the design canvas: the cursor reflects the active DeepCommandManager
' command, and the pixel position becomes rounded world X/Z for the current design section
' (nSectionCur). Those coordinates fill the status bar and are written to shared fields (Xcur,
' Zcur, MouseCur). Hover detection runs next, and then DrawRoutines123 redraws when a drawing
' command is active or something is under the mouse. Keyboard focus is kept on MTXT_Command. On
' entering the control, an IBeam cursor is shown while excavating.
Imports System.Math


Imports NORNETO.MOD_DesignSections


Partial Public Class FormMainNew
    Inherits System.Windows.Forms.UserControl


    Private Sub ME_MouseMOVE(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove

        WhatCalledMe = "1: FormMain_New.vb . Me.MouseMove"

        Try



            ' In PushSelect, a left-button move starts dragging only when SEL_T is zero or more; a
            ' move with no left button shows the hand cursor.
            If DeepCommandManager.IsActive("PushSelect") Then

                If e.Button = Windows.Forms.MouseButtons.Left Then
                    If SEL_T < 0 Then
                    Else
                        Object_Dragging = True
                        Me.Cursor = Cursors.NoMove2D
                    End If
                Else
                    Me.Cursor = Cursors.Hand
                End If
            Else
                Me.Cursor = Cursors.Default
            End If


            Xcur = e.X : Zcur = e.Y
            MouseCur.X = e.X : MouseCur.Y = e.Y


            ' Pixels map through the section's GlobalXY, with screen Y inverted. For example,
            ' e.X=150, Xo=50, ScaleX=10 and Xmin=0 give X=10; e.Y=300, Zo=100, ScaleY=10 and
            ' Ymax=30 give Z=(100-300)/10+30=10.
            Xcur = (Xcur - Xo) / DesignSections(nSectionCur).GlobalXY.ScaleX + DesignSections(nSectionCur).GlobalXY.Xmin
            Zcur = (Zo - Zcur) / DesignSections(nSectionCur).GlobalXY.ScaleY + DesignSections(nSectionCur).GlobalXY.Ymax

            ' X is clamped to the project's Left/Right, while Z is clamped to the view's
            ' Ymin/Ymax.
            If (Xcur < DesignSections(nSectionCur).ProjectInfo.Left) Then Xcur = DesignSections(nSectionCur).ProjectInfo.Left
            If (Xcur > DesignSections(nSectionCur).ProjectInfo.Right) Then Xcur = DesignSections(nSectionCur).ProjectInfo.Right


            If Zcur > DesignSections(nSectionCur).GlobalXY.Ymax Then Zcur = DesignSections(nSectionCur).GlobalXY.Ymax
            If Zcur < DesignSections(nSectionCur).GlobalXY.Ymin Then Zcur = DesignSections(nSectionCur).GlobalXY.Ymin

            ' Snapping happens after clamping. For example, X=10.37 with Snap=0.5 becomes
            ' Round(20.74)*0.5=10.5. Math.Round uses banker's rounding at exact midpoints.
            If SnapOn Then
                Xcur = Math.Round(Xcur / Snap, 0) * Snap
                Zcur = Math.Round(Zcur / Snap, 0) * Snap
            End If


            Xcur = Math.Round(Xcur, 2)
            Zcur = Math.Round(Zcur, 2)




            Dim sMSG As String, sTMP As String = "Stage: "

            If LangNumber = 1 Then sTMP = "Fase: "


            ' UBound gives the last index of Stages, not their count.
            STB.Panels(0).Text = sTMP & DesignSections(nSectionCur).StageCur & "/" & UBound(DesignSections(nSectionCur).Stages)
            STB.Panels(1).Text = "X: " & Xcur
            STB.Panels(2).Text = "Z: " & Zcur


            ' This shows the horizontal-to-vertical exaggeration. For example, ScaleX=10 and
            ' ScaleY=5 display "2H:1V".
            STB.Panels(6).Text = Math.Round(DesignSections(nSectionCur).GlobalXY.ScaleX / DesignSections(nSectionCur).GlobalXY.ScaleY, 2) & "H:1V"


            Dim bSt As Boolean = False

            bSt = CBool(DrawButtonsArePushed())
            ' Panel 3 is cleared only when no draw button is pushed.
            If bSt Then
            Else
                sMSG = ""
                STB.Panels(3).Text = ""

            End If

            UpdateCurrentCommand()

            Dim bFound As Boolean = False
            DetectMouseIsOver(nSectionCur, bFound)


            ' The first drawing commands redraw on every move. The nail and reinforcement commands
            ' redraw only after at least one click (ClickIs > 0).
            If DeepCommandManager.IsActive("PushExcavate") Then
                DrawRoutines123()

            ElseIf DeepCommandManager.IsActive("PushBackfill") Then
                DrawRoutines123()

            ElseIf DeepCommandManager.IsActive("PushDrawWater") Then
                DrawRoutines123()

            ElseIf DeepCommandManager.IsActive("PushDrawWaterPorePressureLine") Then
                DrawRoutines123()


            ElseIf DeepCommandManager.IsActive("PushDrawCustomLayer") Then
                DrawRoutines123()

            ElseIf DeepCommandManager.IsActive("PushDrawCustomSlope") Then
                DrawRoutines123()

            ElseIf DeepCommandManager.IsActive("PushAddSoilNailingFace") Then
                DrawRoutines123()

            ElseIf DeepCommandManager.IsActive("PushAddMSEWall") Then
                DrawRoutines123()
            ElseIf DeepCommandManager.IsActive("PushAddSlopeCenter") Then
                DrawRoutines123()

            ElseIf DeepCommandManager.IsActive("PushAddSoilNailGroup") AndAlso ClickIs > 0 Then
                DrawRoutines123()
            ElseIf DeepCommandManager.IsActive("PushAddSoilReinforcement") AndAlso ClickIs > 0 Then
                DrawRoutines123()
            ElseIf DeepCommandManager.IsActive("PushAddSoilReinforcementGroup") AndAlso ClickIs > 0 Then
                DrawRoutines123()


            ElseIf DeepCommandManager.IsActive("PushAddMSEWall") AndAlso ClickIs > 0 Then
                DrawRoutines123()

            ElseIf bFound Then
                DrawRoutines123()
            End If

            ' Focus is set only when missing, so typed commands keep reaching MTXT_Command.
            If MTXT_Command.Focused Then
            Else
                MTXT_Command.Focus()
            End If


        Catch ex As Exception

        End Try
    End Sub

    Public Sub Me_MouseEnter(sender As Object, e As System.EventArgs) Handles Me.MouseEnter
        WhatCalledMe = "1: FormMain_New.vb . Me.MouseEnter"

        ' Cursor.Current is set around Show so the IBeam appears while excavating.
        If DeepCommandManager.IsActive("PushExcavate") Then
            Cursor.Current = Cursors.IBeam
            Cursor.Show()
            Cursor.Current = Cursors.IBeam
        End If

    End Sub


    Public Sub Me_MouseLeave(sender As Object, e As System.EventArgs) Handles Me.MouseLeave

    End Sub

End Class
