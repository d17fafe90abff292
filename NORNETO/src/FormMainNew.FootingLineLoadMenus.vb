' Switches surcharges, footings and line loads on or off over a range of construction stages, then
' refreshes the design view, in response to menu and toolbar clicks. Surcharges and line loads are
' read from the parent design section found by GetMyDSparent. Footings come from the form-wide
' Footings array. Each switch handler calls an Activate routine with a start and end stage, raises
' tree-refresh flags, runs ExamineAllLinks or ResetALLDesignSections, invalidates the parent form
' and calls DrawRoutines123. The file also holds a snap toggle, a test readout of Rx_Active, a
' one-page print of a report graph, and a command that re-levels surface items after an elevation
' is set.
Imports System.Drawing.Printing

Partial Public Class FormMainNew
    Inherits System.Windows.Forms.UserControl

#Region " Temporary Functions"
#End Region

    Private Sub SUR_BeforeDeactivate_Click(sender As Object, e As EventArgs) Handles SUR_BeforeDeactivate.Click
        Dim nparent As Integer = MOD_DesignSections.GetMyDSparent(DesignSections, nSectionCur)
        ' Any error, including a bad index, is reported. The links check and the redraw below
        ' still run even if nothing was changed.
        Try
            ' The last two arguments give the stage range. Here it is 0 to the current stage, so
            ' StageCur = 3 covers stages 0 through 3. The other handlers pass (StageCur, StageCur)
            ' for one stage, (StageCur, Nstages) for "from" and (0, Nstages) for "all".
            ActivateSurcharge(DesignSections(nparent).Surcharges(CurrentSurcharge), False, 0, DesignSections(nSectionCur).StageCur)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

        UpdateGenTreeNow = True
        ' Links are examined on the parent index, which is the section whose surcharge list was
        ' just changed.
        ExamineAllLinks(nparent, DesignSections)
        Me.ParentForm.Invalidate()
        DrawRoutines123()
    End Sub

    Private Sub SUR_AllActivate_Click(sender As Object, e As EventArgs) Handles SUR_AllActivate.Click
        Dim nparent As Integer = MOD_DesignSections.GetMyDSparent(DesignSections, nSectionCur)
        ' A negative StageCur skips everything, including the redraw. The range runs from 0 to the
        ' parent's Nstages, so the current stage value plays no part in which stages change.
        If DesignSections(nSectionCur).StageCur >= 0 Then
            Try
                ' Errors here are dropped without a message, and the refresh below still runs.
                ActivateSurcharge(DesignSections(nparent).Surcharges(CurrentSurcharge), True, 0,
                                  DesignSections(nparent).Nstages)
            Catch ex As Exception

            End Try

            UpdateGenTreeNow = True
            ExamineAllLinks(nparent, DesignSections)
            Me.ParentForm.Invalidate()
            DrawRoutines123()
        End If
    End Sub

    Private Sub SUR_AllDeactivate_Click(sender As Object, e As EventArgs) Handles SUR_AllDeactivate.Click
        Dim nparent As Integer = MOD_DesignSections.GetMyDSparent(DesignSections, nSectionCur)
        ' This mirrors the all-activate handler with False, under the same guard and over the same
        ' full range.
        If DesignSections(nSectionCur).StageCur >= 0 Then
            Try
                ActivateSurcharge(DesignSections(nparent).Surcharges(CurrentSurcharge), False, 0,
                                  DesignSections(nparent).Nstages)
            Catch ex As Exception

            End Try

            UpdateGenTreeNow = True
            ExamineAllLinks(nparent, DesignSections)
            Me.ParentForm.Invalidate()
            DrawRoutines123()
        End If
    End Sub

#Region " Footing Controls - FORM1"

    Private Sub Foot_Activate_Click(sender As Object, e As EventArgs) Handles Foot_Activate.Click
        Try
            ' Footings are indexed in the Footings array rather than through a section, so no
            ' parent lookup is made. Start and end are both StageCur, so only the current stage
            ' changes.
            ActivateFootings(Footings(CurrentFooting), True, DesignSections(nSectionCur).StageCur,
                             DesignSections(nSectionCur).StageCur)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

        UpdateGenTreeNow = True
        ' The footing handlers rebuild every design section instead of examining links on one
        ' parent, which matches the Footings array not being held per section.
        ResetALLDesignSections(DesignSections)
        DrawRoutines123()
        Me.ParentForm.Invalidate()
    End Sub

    Private Sub Foot_Deactivate_Click(sender As Object, e As EventArgs) Handles Foot_Deactivate.Click
        Try
            ActivateFootings(Footings(CurrentFooting), False, DesignSections(nSectionCur).StageCur,
                             DesignSections(nSectionCur).StageCur)
        Catch ex As Exception

        End Try

        UpdateGenTreeNow = True
        ResetALLDesignSections(DesignSections)
        DrawRoutines123()
        Me.ParentForm.Invalidate()
    End Sub

    Private Sub Foot_Edit_Click(sender As Object, e As EventArgs) Handles Foot_Edit.Click
        Dim nparent As Integer = MOD_DesignSections.GetMyDSparent(DesignSections, nSectionCur)
        ' The refresh below runs as soon as this constructor returns. ListItem is not used again
        ' in this method.
        Dim ListItem = New FRM_Footing(1, CurrentFooting, DesignSections(nSectionCur).MyInfo.UnitSystem,
                                       DesignSections(nSectionCur).StageCur, False, -1, -1, -1, nparent)
        UpdateGenTreeNow = True
        ResetALLDesignSections(DesignSections)
        DrawRoutines123()
        Me.ParentForm.Invalidate()
    End Sub

    Private Sub Foot_FromActivate_Click(sender As Object, e As EventArgs) Handles Foot_FromActivate.Click
        Dim nparent As Integer = MOD_DesignSections.GetMyDSparent(DesignSections, nSectionCur)
        ' The from-stage footing commands need StageCur of at least 1, while the "all" commands
        ' accept 0. At stage 0 nothing changes and no redraw happens.
        If DesignSections(nSectionCur).StageCur >= 1 Then
            Try
                ' Example: StageCur = 2 and a parent Nstages of 6 give the range 2 to 6.
                ActivateFootings(Footings(CurrentFooting), True, DesignSections(nSectionCur).StageCur,
                                 DesignSections(nparent).Nstages)
            Catch ex As Exception

            End Try

            ResetALLDesignSections(DesignSections)
            UpdateGenTreeNow = True
            DrawRoutines123()
            Me.ParentForm.Invalidate()
        End If
    End Sub

    Private Sub Foot_FromDeactivate_Click(sender As Object, e As EventArgs) Handles Foot_FromDeactivate.Click
        Dim nparent As Integer = MOD_DesignSections.GetMyDSparent(DesignSections, nSectionCur)
        If DesignSections(nSectionCur).StageCur >= 1 Then
            Try
                ActivateFootings(Footings(CurrentFooting), False, DesignSections(nSectionCur).StageCur,
                                 DesignSections(nparent).Nstages)
            Catch ex As Exception

            End Try

            ResetALLDesignSections(DesignSections)
            UpdateGenTreeNow = True
            ' UpdateTreeAll is raised here and in the footing before-activate and all handlers,
            ' but not in the single-stage, before-deactivate or edit ones.
            UpdateTreeAll = True
            DrawRoutines123()
            Me.ParentForm.Invalidate()
        End If
    End Sub

    Private Sub Foot_BeforeActivate_Click(sender As Object, e As EventArgs) Handles Foot_BeforeActivate.Click
        Try
            ' The range starts at 0 whatever the current stage is, and the call runs without a
            ' stage guard.
            ActivateFootings(Footings(CurrentFooting), True, 0, DesignSections(nSectionCur).StageCur)
        Catch ex As Exception

        End Try

        ResetALLDesignSections(DesignSections)
        UpdateGenTreeNow = True
        UpdateTreeAll = True
        DrawRoutines123()
        Me.ParentForm.Invalidate()
    End Sub

    Private Sub Foot_BeforeDeactivate_Click(sender As Object, e As EventArgs) _
        Handles Foot_BeforeDeactivate.Click
        Try
            ActivateFootings(Footings(CurrentFooting), False, 0, DesignSections(nSectionCur).StageCur)
        Catch ex As Exception

        End Try

        ResetALLDesignSections(DesignSections)
        UpdateGenTreeNow = True
        DrawRoutines123()
        Me.ParentForm.Invalidate()
    End Sub

    Private Sub Foot_AllActivate_Click(sender As Object, e As EventArgs) Handles Foot_AllActivate.Click
        Dim nparent As Integer = MOD_DesignSections.GetMyDSparent(DesignSections, nSectionCur)
        If DesignSections(nSectionCur).StageCur >= 0 Then
            Try
                ActivateFootings(Footings(CurrentFooting), True, 0, DesignSections(nparent).Nstages)
            Catch ex As Exception

            End Try

            ResetALLDesignSections(DesignSections)
            UpdateGenTreeNow = True
            UpdateTreeAll = True
            DrawRoutines123()
            Me.ParentForm.Invalidate()
        End If
    End Sub

    Private Sub Foot_AllDeactivate_Click(sender As Object, e As EventArgs) Handles Foot_AllDeactivate.Click
        Dim nparent As Integer = MOD_DesignSections.GetMyDSparent(DesignSections, nSectionCur)
        If DesignSections(nSectionCur).StageCur >= 0 Then
            Try
                ActivateFootings(Footings(CurrentFooting), False, 0, DesignSections(nparent).Nstages)
            Catch ex As Exception

            End Try

            ResetALLDesignSections(DesignSections)
            UpdateGenTreeNow = True
            UpdateTreeAll = True
            DrawRoutines123()
            Me.ParentForm.Invalidate()
        End If
    End Sub

#End Region

    Private Sub LineL_Act_Click(sender As Object, e As EventArgs) Handles LineL_Act.Click
        Dim nparent As Integer = MOD_DesignSections.GetMyDSparent(DesignSections, nSectionCur)
        Try
            ' Line loads, like surcharges, are held on the parent section. The range is the
            ' current stage alone.
            ActivateLineLoad(DesignSections(nparent).LineLoads(CurrentLineLoad), True,
                             DesignSections(nSectionCur).StageCur, DesignSections(nSectionCur).StageCur)
        Catch ex As Exception

        End Try

        ' Links are re-examined before the flags and redraw, so the drawing sees the updated link
        ' state.
        ExamineAllLinks(nparent, DesignSections)
        UpdateGenTreeNow = True
        UpdateTreeItem = 0
        Me.ParentForm.Invalidate()
        DrawRoutines123()
    End Sub

    Private Sub LineL_Deact_Click(sender As Object, e As EventArgs) Handles LineL_Deact.Click
        Dim nparent As Integer = MOD_DesignSections.GetMyDSparent(DesignSections, nSectionCur)
        Try
            ActivateLineLoad(DesignSections(nparent).LineLoads(CurrentLineLoad), False,
                             DesignSections(nSectionCur).StageCur,
                             DesignSections(nSectionCur).StageCur)
        Catch ex As Exception

        End Try

        ExamineAllLinks(nparent, DesignSections)
        UpdateGenTreeNow = True
        UpdateTreeItem = 0
        Me.ParentForm.Invalidate()
        DrawRoutines123()
    End Sub

    Private Sub LineL_Edit_Click(sender As Object, e As EventArgs) Handles LineL_Edit.Click
        Dim nparent As Integer = MOD_DesignSections.GetMyDSparent(DesignSections, nSectionCur)
        ' The editor gets the line-load index, the current stage and the parent index. The refresh
        ' follows once the constructor returns.
        Dim ListItem = New FRM_EditLineLoad(CurrentLineLoad, DesignSections(nSectionCur).StageCur, nparent)
        UpdateGenTreeNow = True
        UpdateTreeItem = 0
        Me.ParentForm.Invalidate()
        DrawRoutines123()
    End Sub

    Private Sub LineL_fromAct_Click(sender As Object, e As EventArgs) Handles LineL_fromAct.Click
        Dim nparent As Integer = MOD_DesignSections.GetMyDSparent(DesignSections, nSectionCur)
        ' The from-stage line-load range ends at the current section's own Nstages, whereas the
        ' footing versions use the parent's. If the guard fails, the flags, links check and redraw
        ' still run.
        If DesignSections(nSectionCur).StageCur >= 0 Then
            Try
                ActivateLineLoad(DesignSections(nparent).LineLoads(CurrentLineLoad), True,
                                 DesignSections(nSectionCur).StageCur,
                                 DesignSections(nSectionCur).Nstages)
            Catch ex As Exception

            End Try
        End If
        UpdateGenTreeNow = True
        UpdateTreeItem = 0

        ExamineAllLinks(nparent, DesignSections)

        Me.ParentForm.Invalidate()
        DrawRoutines123()
    End Sub

    Private Sub LineL_fromDeact_Click(sender As Object, e As EventArgs) Handles LineL_fromDeact.Click
        Dim nparent As Integer = MOD_DesignSections.GetMyDSparent(DesignSections, nSectionCur)
        If DesignSections(nSectionCur).StageCur >= 0 Then
            Try
                ActivateLineLoad(DesignSections(nparent).LineLoads(CurrentLineLoad), False,
                                 DesignSections(nSectionCur).StageCur,
                                 DesignSections(nSectionCur).Nstages)
            Catch ex As Exception
            End Try
        End If

        ExamineAllLinks(nparent, DesignSections)
        UpdateGenTreeNow = True
        UpdateTreeItem = 0

        Me.ParentForm.Invalidate()
        DrawRoutines123()
    End Sub

    Private Sub LineL_beforeAct_Click(sender As Object, e As EventArgs) Handles LineL_beforeAct.Click
        Dim nparent As Integer = MOD_DesignSections.GetMyDSparent(DesignSections, nSectionCur)
        Try
            ' The range is 0 through the current stage, with no guard on StageCur.
            ActivateLineLoad(DesignSections(nparent).LineLoads(CurrentLineLoad), True, 0,
                             DesignSections(nSectionCur).StageCur)
        Catch ex As Exception
        End Try

        ExamineAllLinks(nparent, DesignSections)
        UpdateGenTreeNow = True
        UpdateTreeItem = 0

        Me.ParentForm.Invalidate()
        DrawRoutines123()
    End Sub

    Private Sub LineL_beforeDeact_Click(sender As Object, e As EventArgs) Handles LineL_beforeDeact.Click
        Dim nparent As Integer = MOD_DesignSections.GetMyDSparent(DesignSections, nSectionCur)
        Try
            ActivateLineLoad(DesignSections(nparent).LineLoads(CurrentLineLoad), False, 0,
                             DesignSections(nSectionCur).StageCur)
        Catch ex As Exception
        End Try

        ExamineAllLinks(nparent, DesignSections)
        UpdateGenTreeNow = True
        UpdateTreeItem = 0

        Me.ParentForm.Invalidate()
        DrawRoutines123()
    End Sub

    Private Sub LineL_AllAct_Click(sender As Object, e As EventArgs) Handles LineL_AllAct.Click
        Dim nparent As Integer = MOD_DesignSections.GetMyDSparent(DesignSections, nSectionCur)
        ' ExamineAllLinks runs only when the guard passes, but the flag and redraw always run.
        ' This pair does not reset UpdateTreeItem, unlike the other line-load handlers.
        If DesignSections(nSectionCur).StageCur >= 0 Then
            Try
                ActivateLineLoad(DesignSections(nparent).LineLoads(CurrentLineLoad), True, 0,
                                 DesignSections(nSectionCur).Nstages)
            Catch ex As Exception
            End Try

            ExamineAllLinks(nparent, DesignSections)
        End If

        UpdateGenTreeNow = True

        Me.ParentForm.Invalidate()
        DrawRoutines123()
    End Sub

    Private Sub LineL_AllDeact_Click(sender As Object, e As EventArgs) Handles LineL_AllDeact.Click
        Dim nparent As Integer = MOD_DesignSections.GetMyDSparent(DesignSections, nSectionCur)
        If DesignSections(nSectionCur).StageCur >= 0 Then
            Try
                ActivateLineLoad(DesignSections(nparent).LineLoads(CurrentLineLoad), False, 0,
                                 DesignSections(nSectionCur).Nstages)
            Catch ex As Exception
            End Try

            ExamineAllLinks(nparent, DesignSections)
        End If

        UpdateGenTreeNow = True

        Me.ParentForm.Invalidate()
        DrawRoutines123()
    End Sub

    Private Sub TLB_Snap_ButtonClick(sender As Object,
                                     e As ToolBarButtonClickEventArgs) Handles TLB_Snap.ButtonClick
        ' Only the button at index 0 changes state. SnapOn mirrors whether that button is pushed
        ' after the click.
        Select Case TLB_Snap.Buttons.IndexOf(e.Button)
            Case 0
                If e.Button.Pushed = True Then
                    SnapOn = True
                Else
                    SnapOn = False
                End If
            Case 1
        End Select
    End Sub

    Sub Check_GWT_Shade_Buttons(ByVal n As Integer)
        Dim n1 As Integer = 10
        Dim n2 As Integer = 15
        Dim g(19) As Integer       '' ALL BUTTONS.
        g(10) = 11
        g(11) = 12
        g(12) = 14
        g(13) = 15
        g(14) = 16
        g(15) = 17
    End Sub

    Public Sub BTN_TEST_Click(sender As Object, e As EventArgs) Handles BTN_TEST.Click
        ' The array size and HH are read before the Try, so a bad nSectionCur fails here without
        ' reaching the message box below.
        Dim aRA(DesignSections(nSectionCur).MyWall(0).Nd) As Double
        Dim g As System.Drawing.Graphics = CreateGraphics()
        Dim HH As Integer = DesignSections(nSectionCur).StageCur
        Try
            ' The text boxes are converted implicitly from String to Double. Text that is not a
            ' number throws, and the Catch shows the exception.
            Dim X1 As Double = VAL_1.Text
            Dim Y1 As Double = VAL_2.Text
            Dim Z1 As Double = VAL_3.Text
            Dim b1 As Integer = X1
            Dim b2 As Integer = Y1
            Dim b3 As Integer = Z1
            Dim jFix As Integer
            ' Rx_Active is evaluated at stage HH using X1 and Y1 from the boxes, Borings(1), the
            ' first user soil code set and the section's line mode. jFix is passed as its default
            ' of 0.
            Dim XX1 As Double = ModMain.Rx_Active(HH, DesignSections(nSectionCur).MyWall(0), DesignSections(nSectionCur).Water(0), -1, X1,
                                      DesignSections(nSectionCur).MyWall(0).X, Y1, DesignSections(nSectionCur).Stages(HH), DesignSections(nSectionCur).Stages(HH), Borings(1), 0, 1, 0,
                                      jFix, DesignSections(nSectionCur).ProjectInfo.UnitSystem, MODsoils.Soils, MOD_SoilCodes.UserSoilCodes(0), DesignSections(nSectionCur),
                                      DesignSections(nSectionCur).UseCustomLineMode)

            ' Example: X1 = 12.5 and XX1 = 3.14159 give the text "EL= 12.5  F= 3.142 k".
            TEST1.Text = "EL= " & X1 & "  F= " & Math.Round(XX1, 3) & " k"

        Catch ex As Exception
            MsgBox(ex.ToString)
        Finally
            ' The Graphics object is released whether or not the calculation throws.
            g.Dispose()
        End Try
    End Sub

    Sub PrintMy1()
        Dim pd As New PrintDocument
        ' Print raises PrintPage and routes it to PrintMyStage1 for the page.
        AddHandler pd.PrintPage, AddressOf Me.PrintMyStage1
        Try
            pd.Print()
        Finally
            ' The document is disposed even when Print throws. There is no Catch, so that
            ' exception still reaches the caller.
            pd.Dispose()
        End Try
    End Sub

    ''' <summary>
    ''' HasMorePages is never set and defaults to False, so exactly one page is produced.
    ''' </summary>
    Sub PrintMyStage1(ByVal sender As Object, ByVal ev As PrintPageEventArgs)

        Try

            ' Draws the first graph of the first report for the current stage, passing 100, 100,
            ' 600, 400 as the box and ev for the page graphics.
            PrintAGraph(DesignSections(nSectionCur).MyWall(0), DesignSections(nSectionCur).StageCur, MyReports(0).graph(0),
                        100, 100, 600, 400, ev, DesignSections(nSectionCur))

        Catch ex As Exception
            ' A drawing failure shows a message and leaves the page as drawn so far.
            MsgBox(ex.ToString)
        End Try
    End Sub

#Region "NEW"

    Private Sub MNU_SetLeftEL_Click(sender As Object, e As EventArgs) Handles MNU_SetLeftEL.Click
        Dim i1 As Integer = 0
        Dim n As Integer = DesignSections(nSectionCur).StageCur
        Dim np As Integer = MOD_DesignSections.GetMyDSparent(DesignSections, nSectionCur)
        ' The level form gets the current stage, -1, i1 = 0 and the parent index. It is disposed
        ' straight after construction, and any error from Dispose is ignored.
        Dim ListItem = New FRM_LEVEL(n, -1, i1, np)
        Try
            ListItem.Dispose()
        Catch ex As Exception
        End Try

        Try
            Dim Nu As Integer
            Dim i As Integer
            ' Each item group has its own Try, so a failure with line loads does not stop
            ' surcharges, footings, water or the stage recheck. GetUpperBound(0) on an empty array
            ' returns -1, so the loop then does nothing.
            Nu = DesignSections(np).LineLoads.GetUpperBound(0)
            For i = 0 To Nu
                ' Only items flagged IsSurface are re-adjusted against the parent's Stages,
                ' StagesR and wall. All other items keep their stored values.
                If DesignSections(np).LineLoads(i).IsSurface = True Then
                    AdjustSurfaceLineLoad(DesignSections(np).LineLoads(i), DesignSections(np).Stages,
                                          DesignSections(np).StagesR, DesignSections(np).MyWall, DesignSections(np))
                End If
            Next
        Catch ex As Exception
        End Try

        Try
            Dim Nu As Integer
            Dim i As Integer
            Nu = DesignSections(np).Surcharges.GetUpperBound(0)
            For i = 0 To Nu
                If DesignSections(np).Surcharges(i).IsSurface = True Then
                    AdjustSurfaceSurcharge(DesignSections(np).Surcharges(i), DesignSections(np).Stages,
                                           DesignSections(np).StagesR, DesignSections(np).MyWall, DesignSections(np))
                End If
            Next
        Catch ex As Exception
        End Try

        Try
            Dim Nu As Integer
            Dim i As Integer
            Nu = Footings.GetUpperBound(0)
            For i = 0 To Nu
                If Footings(i).IsSurface = True Then
                    ' Footings are adjusted using only Stages and MyWall. The loop covers the
                    ' whole shared Footings array, not just footings of this section.
                    AdjustFootingLevel(Footings(i), DesignSections(np).Stages, DesignSections(np).MyWall)
                End If
            Next
        Catch ex As Exception
        End Try

        Try
            ' Groundwater is set from stage 0 through the last index of the parent's Stages array,
            ' so every stored stage is covered.
            Set_GroundWaterEL(DesignSections(np).Water(0), 0, DesignSections(np).Stages.GetUpperBound(0),
                              DesignSections(np))
        Catch ex As Exception
        End Try

        Try
            ' This is the only step in the method whose failure is reported. It runs after all
            ' surface items and the water level have been adjusted.
            Recheck_Stages(DesignSections(np).Stages, DesignSections(np).MyWall, DesignSections(np).ProjectInfo,
                           DesignSections(np))
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

        ' Links are examined once, after every adjustment, so they see the final levels before the
        ' tree flags and redraw.
        ExamineAllLinks(np, DesignSections)

        UpdateGenTreeNow = True
        UpdateTreeItem = 0

        Me.ParentForm.Invalidate()

        DrawRoutines123()
    End Sub

#End Region

End Class
