' Draws the current design section into an off-screen buffer and copies it to the control when it
' is painted or resized, keeping the stage tabs in step with the section's stages. Paint and
' Resize both route into DrawRoutines123, which builds a new buffer on each call. Paint and
' Invalidated also act on the shared ResetClicks flag, setting ClickIs back to -1 once and then
' clearing the flag.
Imports CBIOS4NET
Partial Public Class FormMainNew
    Inherits System.Windows.Forms.UserControl

    Private Sub Form_Paint(ByVal sender As Object, ByVal pe As System.Windows.Forms.PaintEventArgs) Handles Me.Paint

        If ResetClicks Then
            ClickIs = -1
            ResetClicks = False
        End If

        DrawRoutines123()

    End Sub

    Private Sub Form_validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Validated

    End Sub

    Private Sub Form_Invalidate(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Invalidated
        If ResetClicks Then
            ClickIs = -1
            ResetClicks = False
        End If


    End Sub

    Private Sub Form_Rezise(ByVal sender As Object, ByVal e As System.EventArgs) Handles Me.Resize

        ' At a height of 600 the snap toolbar top becomes 548, and the command box sits 3 pixels
        ' below the status strip's top.
        TLB_Snap.Top = Me.Height - 52
        MTXT_Command.Top = Me.StatusStrip1.Top + 3
        MTXT_Command.Width = Me.Width - 25

        Try
            DrawRoutines123()
        Catch ex As Exception
            ' Any failure while redrawing during a resize disposes the whole control.
            Me.Dispose()
        End Try

    End Sub

    Private myBufferTarget As Graphics

    Private Sub DrawRoutines123()


        ' A new buffer and target Graphics are made on each draw, so the buffer matches the
        ' current DisplayRectangle; the previous ones are disposed first.
        currentContext = BufferedGraphicsManager.Current
        If myBuffer IsNot Nothing Then myBuffer.Dispose()
        If myBufferTarget IsNot Nothing Then myBufferTarget.Dispose()
        myBufferTarget = Me.CreateGraphics
        myBuffer = currentContext.Allocate(myBufferTarget, Me.DisplayRectangle)
        Dim Grx As Graphics = myBuffer.Graphics



        Grx.Clear(Color.White)
        Try
            If Not UserIsDeletingStagesNow Then


                Dim tempMpintCur As Integer


                ' When the stage array's upper bound differs from the tab count minus one, the
                ' tabs are rebuilt and the remembered stage is reselected afterwards.
                If ModMain.DesignSections(nSectionCur).Stages.GetUpperBound(0) <> Me.TBC_Stages.TabPages.Count - 1 Then

                    'Remember current stage:
                    tempMpintCur = ModMain.DesignSections(nSectionCur).StageCur

                    Call Update_TBstages(ModMain.DesignSections(nSectionCur), TBC_Stages)

                    TBC_Stages.SelectedIndex = tempMpintCur

                    DrawProject(Grx, Me.Width - Xo, Me.Height - Zo - ZB_Tlb, nSectionCur)

                    Text = DesignSections(nSectionCur).Name
                    TLB_Snap.Top = Me.Height - 52

                Else
                    DrawProject(Grx, Me.Width - Xo, Me.Height - Zo - ZB_Tlb, nSectionCur)
                    Text = DesignSections(nSectionCur).Name

                End If

                Try
                    Call UpdateMyDetectionPaths(Xo, Zo, ModMain.DesignSections(nSectionCur).StageCur, myBuffer.Graphics, SCLLOAD, limYmin, limYmax, MyFontMedium, MyFontSmall, SCLlineLoad)
                Catch ex As Exception
                    MsgBox(ex.ToString)
                End Try

                DesignSections(nSectionCur).UpdateDetectionPathsNow = False
            End If


        Catch ex As Exception
            ' Returning here skips Render, so nothing drawn in this pass is shown.
            Exit Sub
        End Try

        If Not UserIsDeletingStagesNow Then
            If MTXT_Command.Top <> Me.StatusStrip1.Top + 3 Then
                MTXT_Command.Top = Me.StatusStrip1.Top + 3
            End If
        End If

        myBuffer.Render()
    End Sub


End Class
