' Works out what lies under the mouse cursor on the section drawing and shows a tooltip describing
' it, and holds the menu handlers that switch a support or surcharge on or off over a range of
' construction stages. DetectMouseIsOver_ToolTip tests, in order, left and right stage surface
' points, supports, buildings and walls, and stops at the first hit. A right-click on a support
' stores its index in CurrentSupport and opens SupportMenu, whose handlers then act on that
' support. Every handler resolves the parent design section with GetMyDSparent, edits its supports
' or surcharges, calls ExamineAllLinks and redraws; the surcharge handlers target CurrentSurcharge
' the same way.
Partial Public Class FormMainNew
    Inherits System.Windows.Forms.UserControl

    Public Sub DetectMouseIsOver_ToolTip()

        ' OutInfo collects the tooltip text and IsActive decides at label 9100 whether that text
        ' is shown or the tooltip is hidden.
        Dim OutInfo As String = ""
        Dim nWall2, nWall, nSupport As Integer
        Dim B As String
        Dim IsActive As Boolean
        'Also detect wall info

        Dim iRow As Integer

        ' The stage index always comes from the current section, even when nSec below resolves to
        ' its parent, so the parent's stage and support arrays are indexed with the child's
        ' StageCur.
        Dim StageTemp As Integer = DesignSections(nSectionCur).StageCur
        Dim nSec As Object = nSectionCur

        ' GetMyDSparent gives the parent section; a negative result falls back to the current
        ' section, and a calculated section always uses its own data.
        nSec = GetMyDSparent(DesignSections, nSec)
        If nSec < 0 Then nSec = nSectionCur
        If DesignSections(nSectionCur).IsCalculated Then nSec = nSectionCur
        Dim blnRetainingWall As Boolean = False

        'DETECT STAGE POINTS
        nWall2 = DetectStagePointL(DesignSections(nSec).Stages(StageTemp), Xcur, Zcur, DesignSections(nSec))
        ' Surface points are tested first, so a cursor on a stage point reports that point even if
        ' a support or wall lies under it too.
        If nWall2 >= 0 Then
            OutInfo = "Surface point L:" & CStr(nWall2)
            IsActive = True
        Else
            ' Reached only when no left surface point was hit.
            nWall2 = DetectStagePointR(DesignSections(nSec).Stages(StageTemp), Xcur, Zcur, DesignSections(nSec))
            If nWall2 >= 0 Then
                OutInfo = "Surface point R:" & CStr(nWall2)
                IsActive = True
            Else
                'Detect Main Wall
                If DesignSections(nSec).UseRightWall And DesignSections(nSec).MyWall.GetUpperBound(0) > 0 Then
                    nWall2 = DetectStagePointR(DesignSections(nSec).Stages(StageTemp), Xcur, Zcur, DesignSections(nSec))
                    If nWall2 >= 0 Then
                        OutInfo = "Right wall Surface point R:" & CStr(nWall2)
                        ' Jumps past all remaining detection; IsActive is left as it was.
                        GoTo 9100
                    End If
                End If

                'CHECK SECTION STAGE IF IT IS CALCULATED
                If (DesignSections(nSec).Stages(StageTemp).IsCalculated) Then
                    'Detect Support
                    nWall = DetectSupport(DesignSections(nSec), DesignSections(nSectionCur).GlobalXY, Xcur, Zcur)

                    ' A support was hit in a calculated stage; everything in this block ends with
                    ' the jump to 9100, so buildings and walls are not checked.
                    If nWall >= 0 Then
                        IsActive = True
                        ' Type 0 takes its name from Tiebacks, types 1 and 2 from Struts (rakers
                        ' get a prefix), type 3 from Slabs, and types 4 and 5 use fixed text.
                        Select Case DesignSections(nSec).Supports(nWall).Type
                            Case 0 : OutInfo = Tiebacks(DesignSections(nSec).Supports(nWall).Index).Name
                            Case 1 : OutInfo = Struts(DesignSections(nSec).Supports(nWall).Index).Name
                            Case 2 : OutInfo = "Raker " + Struts(DesignSections(nSec).Supports(nWall).Index).Name
                            Case 3 : OutInfo = Slabs(DesignSections(nSec).Supports(nWall).Index).Name
                            Case 4 : OutInfo = "Fixed Reaction"
                            Case 5 : OutInfo = "Spring Reaction"
                        End Select

                        'Write out Support Info
                        OutInfo = "Support " & CStr(nWall) & ": " & OutInfo

                        ' Forces are only reported for a support active in this stage; otherwise
                        ' the text just ends with " is inactive".
                        If DesignSections(nSec).Supports(nWall).IsActive(StageTemp) Then
                            ' Any exception while formatting stops further appending but keeps the
                            ' text already built, and the tooltip is still shown.
                            Try
                                Select Case DesignSections(nSec).MyInfo.UnitSystem
                                    Case Language.IMPERIAL
                                        B = " k"
                                        ' The reaction is also given per unit length by dividing
                                        ' by the support's S; for Fx = 24 and S = 10 this appends
                                        ' " R= 24 k = 2.4 klf".
                                        OutInfo = OutInfo + " R= " + CStr(Math.Round(DesignSections(nSec).Supports(nWall).Fx(StageTemp), 1)) + " k = " + CStr(Math.Round(DesignSections(nSec).Supports(nWall).Fx(StageTemp) / DesignSections(nSec).Supports(nWall).S, 2)) & " klf"
                                    Case Language.SI
                                        B = " kN"
                                        OutInfo = OutInfo + " R= " + CStr(Math.Round(DesignSections(nSec).Supports(nWall).Fx(StageTemp), 1)) + " kN = " + CStr(Math.Round(DesignSections(nSec).Supports(nWall).Fx(StageTemp) / DesignSections(nSec).Supports(nWall).S, 2)) & " kN/m"
                                End Select

                                ' Tiebacks get both geotechnical and structural capacities,
                                ' struts, rakers and slabs only the structural one; B carries the
                                ' unit suffix picked above, and fixed and spring reactions add
                                ' nothing.
                                Select Case DesignSections(nSec).Supports(nWall).Type
                                    Case 0  'if Tieback
                                        OutInfo = OutInfo + ControlChars.CrLf
                                        OutInfo = OutInfo + "PallGEO= " + CStr(Math.Round(DesignSections(nSec).Supports(nWall).PallGEO(StageTemp), 1)) + B + " , PallSTR= " + CStr(Math.Round(DesignSections(nSec).Supports(nWall).PallSTR(StageTemp), 1)) + B
                                        OutInfo = OutInfo + ControlChars.CrLf
                                        OutInfo = OutInfo + "Stress Check= " + CStr(Math.Round(DesignSections(nSec).Supports(nWall).StressCheck(StageTemp), 2))
                                    Case 1  'if Strut
                                        OutInfo = OutInfo + ControlChars.CrLf
                                        OutInfo = OutInfo + "PallSTR = " + CStr(Math.Round(DesignSections(nSec).Supports(nWall).PallSTR(StageTemp), 1)) + B
                                        OutInfo = OutInfo + ControlChars.CrLf
                                        OutInfo = OutInfo + "Stress Check= " + CStr(Math.Round(DesignSections(nSec).Supports(nWall).StressCheck(StageTemp), 2))
                                    Case 2  'if Raker
                                        OutInfo = OutInfo + ControlChars.CrLf
                                        OutInfo = OutInfo + "PallSTR = " + CStr(Math.Round(DesignSections(nSec).Supports(nWall).PallSTR(StageTemp), 1)) + B
                                        OutInfo = OutInfo + ControlChars.CrLf
                                        OutInfo = OutInfo + "Stress Check= " + CStr(Math.Round(DesignSections(nSec).Supports(nWall).StressCheck(StageTemp), 2))
                                    Case 3  'if Slab
                                        OutInfo = OutInfo + ControlChars.CrLf
                                        OutInfo = OutInfo + "PallSTR = " + CStr(Math.Round(DesignSections(nSec).Supports(nWall).PallSTR(StageTemp), 1)) + B
                                        OutInfo = OutInfo + ControlChars.CrLf
                                        OutInfo = OutInfo + "Stress Check= " + CStr(Math.Round(DesignSections(nSec).Supports(nWall).StressCheck(StageTemp), 2))
                                    Case 4  'if Fixed Reaction
                                    Case 5  'if Spring Reaction
                                End Select
                            Catch ex As Exception
                            End Try
                        Else
                            OutInfo = OutInfo & " is inactive"
                        End If

                        'DETECT IF USER MOUSE READ RIGHT CLICKED
                        If ButtonIsRight Then
                            CurrentSupport = nWall
                            SupportMenu.Show(Me, MouseCur)
                        End If

                        ' Constructing FRM_ModSupport is the whole edit action; UserDoubleClick is
                        ' cleared so the next mouse event does not open it again.
                        If UserDoubleClick And ButtonIsLeft Then
                            Dim FF = New FRM_ModSupport(nWall, StageTemp, nSectionCur, blnRetainingWall)
                            UserDoubleClick = False
                        End If
                        GoTo 9100
                    End If

                Else
                    'Detect Support
                    nWall = DetectSupport(DesignSections(nSec), DesignSections(nSectionCur).GlobalXY, Xcur, Zcur)
                    'Get Support Information
                    If UserDoubleClick And ButtonIsLeft Then
                        ' In an uncalculated stage no tooltip is built; the support lookup only
                        ' serves the double-click editor, and the jump after it means buildings
                        ' and walls are checked only in calculated stages where no support was
                        ' hit.
                        Dim FF = New FRM_ModSupport(nWall, StageTemp, nSectionCur, blnRetainingWall)
                        UserDoubleClick = False
                    End If
                    GoTo 9100
                End If

                ' DETECT BUILDINGS
                Try

                    ' A one-element array receives the index of the building found; the first
                    ' wall's Y is passed along with the cursor position.
                    Dim nBuilding(0) As Integer
                    ' IsActive takes the detection result directly, so a miss leaves it False for
                    ' the wall test below.
                    IsActive = DetectBuildings(StageTemp, Buildings, Xcur, Zcur, nBuilding, DesignSections(nSec).MyWall(0).Y)
                    If IsActive Then
                        'Write out Building Info
                        OutInfo = "Building: " + Buildings(nBuilding(0)).Name + ControlChars.CrLf
                        ' Building dimensions are rounded to one decimal, and the loads on the
                        ' following lines to three.
                        OutInfo = OutInfo + "Xwidth= " + CStr(Math.Round(Buildings(nBuilding(0)).Xwidth, 1)) & " , Ywidth= " & CStr(Math.Round(Buildings(nBuilding(0)).Ywidth, 1)) + ControlChars.CrLf
                        OutInfo = OutInfo + "Floor Live Load= " + CStr(Math.Round(Buildings(nBuilding(0)).LL, 3)) & " , Dead Load= " & CStr(Math.Round(Buildings(nBuilding(0)).DL, 3)) + ControlChars.CrLf
                        OutInfo = OutInfo + "Basement Live Load= " + CStr(Math.Round(Buildings(nBuilding(0)).LLB, 3)) & " , Dead Load= " & CStr(Math.Round(Buildings(nBuilding(0)).DLB, 3)) + ControlChars.CrLf
                        OutInfo = OutInfo + "Number of columns in X: " + CStr(Buildings(nBuilding(0)).nXcol) & " , Number of Columns in Y: " & CStr(Buildings(nBuilding(0)).nYcol) + ControlChars.CrLf
                        OutInfo = OutInfo + "Floor levels: " + CStr(Buildings(nBuilding(0)).nFloors) & " , Basement Levels: " & CStr(Buildings(nBuilding(0)).nBasement) + ControlChars.CrLf

                        If Buildings(nBuilding(0)).HasInteriorWalls Then
                        End If
                        If OutInfo = "" Then OutInfo = " "
                        ' A building hit skips the wall test.
                        GoTo 9100
                    End If
                Catch ex As Exception
                End Try

                ''''''''''''''''''''''''''''''''''''''''''' Detect Wall
                nWall = DetectWall(DesignSections(nSec), Xcur, Zcur, True, True, StageTemp)
                ' DetectWall returns -1 when no wall is under the cursor, which leaves OutInfo and
                ' IsActive untouched.
                Select Case nWall
                    Case -1 'Do nothing
                    Case Is >= 0
                        ' RETURN_WallString supplies the wall description in the section's unit
                        ' system, with line breaks between its parts.
                        OutInfo = "Wall ID: " + CStr(nWall) + ", " + RETURN_WallString(DesignSections(nSec).MyWall(nWall), ControlChars.CrLf, DesignSections(nSec).ProjectInfo.UnitSystem, DesignSections(nSec).ProjectInfo, True, DesignSections(nSec), StageTemp, nWall, False)
                        OutInfo = OutInfo + ControlChars.CrLf
                        IsActive = True

                        Try
                            ' Find_iAtEL picks the wall row at the cursor elevation; the moment is
                            ' shown with its sign flipped and also divided by the wall's S, so M =
                            ' -40 with S = 8 gives "M= 40 k-ft = 5 k-ft/ft".
                            iRow = Find_iAtEL(DesignSections(nSec).MyWall(nWall), Zcur)
                            Select Case DesignSections(nSec).MyInfo.UnitSystem
                                Case Language.IMPERIAL
                                    OutInfo = OutInfo + "M= " & CStr(Math.Round(-DesignSections(nSec).MyWall(nWall).M(iRow, StageTemp), 1)) + " k-ft = " & CStr(Math.Round(-DesignSections(nSec).MyWall(nWall).M(iRow, StageTemp) / DesignSections(nSec).MyWall(nWall).S, 2)) + " k-ft/ft"
                                Case Language.SI
                                    OutInfo = OutInfo + "M= " & CStr(Math.Round(-DesignSections(nSec).MyWall(nWall).M(iRow, StageTemp), 1)) + " kN-m = " & CStr(Math.Round(-DesignSections(nSec).MyWall(nWall).M(iRow, StageTemp) / DesignSections(nSec).MyWall(nWall).S, 2)) + " kN-m/m"
                            End Select
                        Catch Excep As Exception
                        End Try
                        ' CurrentWall is recorded only on a right-click, as CurrentSupport is
                        ' above.
                        If ButtonIsRight Then CurrentWall = nWall

                End Select
            End If
        End If
9100:

        'Write Message
        If IsActive Then
            ' SetToolTip keeps the text attached to the control, while Show places it 30 pixels
            ' below the cursor for 4000 ms.
            Try
                ToolTip1.SetToolTip(Me, OutInfo)
                ToolTip1.Show(OutInfo, Me, MouseCur.X, MouseCur.Y + 30, 4000)
                ToolTip1.Active = True
            Catch ex As Exception
            End Try
        Else
            Try
                ' Clearing the text as well as hiding stops the previous hit's tooltip from
                ' reappearing over empty space.
                ToolTip1.SetToolTip(Me, "")
                ToolTip1.Hide(Me)
            Catch ex As Exception
            End Try
        End If
    End Sub
#Region " Supports "

    ''' <summary>
    ''' Activates the selected support in the current stage only, since the start and end stage are
    ''' both StageCur; the support is taken from the parent section.
    ''' </summary>
    Private Sub ActivateSupport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ActivateSupport.Click
        Dim oNumber As Integer = GetMyDSparent(DesignSections, nSectionCur)
        ActivateSupportForStages(DesignSections(oNumber).Supports(CurrentSupport), True, False, DesignSections(nSectionCur).StageCur, DesignSections(nSectionCur).StageCur, DesignSections(oNumber).Nstages)
        ' Clearing IsCalculated marks results as stale after the support's activity changed.
        IsCalculated = False
        ' ExamineAllLinks runs on the parent index so linked sections pick up the change before
        ' the tree refresh flags are set.
        ExamineAllLinks(oNumber, DesignSections)
        UpdateGenTreeNow = True
        UpdateTreeAll = True
        ParentForm.Invalidate()
        ' ParentForm.Invalidate repaints the host form and DrawRoutines123 redraws the section
        ' itself.
        DrawRoutines123()
    End Sub

    ''' <summary>
    ''' Same as ActivateSupport_Click but switches the support off in the current stage only.
    ''' </summary>
    Private Sub DeactivateSupport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeactivateSupport.Click
        Dim oNumber As Integer = GetMyDSparent(DesignSections, nSectionCur)
        ActivateSupportForStages(DesignSections(oNumber).Supports(CurrentSupport), False, False, DesignSections(nSectionCur).StageCur, DesignSections(nSectionCur).StageCur, DesignSections(oNumber).Nstages)
        IsCalculated = False
        ExamineAllLinks(oNumber, DesignSections)
        UpdateGenTreeNow = True
        UpdateTreeAll = True
        ParentForm.Invalidate()
        DrawRoutines123()
    End Sub

    ''' <summary>
    ''' The range runs from the current stage to the parent's Nstages, so all later stages are
    ''' activated too.
    ''' </summary>
    Private Sub ActivateFromStage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ActivateFromStage.Click
        Dim oNumber As Integer = GetMyDSparent(DesignSections, nSectionCur)
        ActivateSupportForStages(DesignSections(oNumber).Supports(CurrentSupport), True, False, DesignSections(nSectionCur).StageCur, DesignSections(oNumber).Nstages, DesignSections(oNumber).Nstages)
        IsCalculated = False
        ExamineAllLinks(oNumber, DesignSections)
        UpdateGenTreeNow = True
        UpdateTreeAll = True
        ParentForm.Invalidate()
        DrawRoutines123()
    End Sub

    ''' <summary>
    ''' Switches the support off from the current stage through the last stage.
    ''' </summary>
    Private Sub DeactivateFromStage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeactivateFromStage.Click
        Dim oNumber As Integer = GetMyDSparent(DesignSections, nSectionCur)
        ActivateSupportForStages(DesignSections(oNumber).Supports(CurrentSupport), False, False, DesignSections(nSectionCur).StageCur, DesignSections(oNumber).Nstages, DesignSections(oNumber).Nstages)
        IsCalculated = False
        ExamineAllLinks(oNumber, DesignSections)
        UpdateGenTreeNow = True
        UpdateTreeAll = True
        ParentForm.Invalidate()
        DrawRoutines123()
    End Sub

    ''' <summary>
    ''' The range runs from stage 0 up to the current stage.
    ''' </summary>
    Private Sub ActivateBeforeStage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ActivateBeforeStage.Click
        Dim oNumber As Integer = GetMyDSparent(DesignSections, nSectionCur)
        ActivateSupportForStages(DesignSections(oNumber).Supports(CurrentSupport), True, False, 0, DesignSections(nSectionCur).StageCur, DesignSections(oNumber).Nstages)
        IsCalculated = False
        ExamineAllLinks(oNumber, DesignSections)
        UpdateGenTreeNow = True
        UpdateTreeAll = True
        ParentForm.Invalidate()
        DrawRoutines123()
    End Sub

    ''' <summary>
    ''' Switches the support off from stage 0 up to the current stage.
    ''' </summary>
    Private Sub DeactivateBeforeStage_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeactivateBeforeStage.Click
        Dim oNumber As Integer = GetMyDSparent(DesignSections, nSectionCur)
        ActivateSupportForStages(DesignSections(oNumber).Supports(CurrentSupport), False, False, 0, DesignSections(nSectionCur).StageCur, DesignSections(oNumber).Nstages)
        IsCalculated = False
        ExamineAllLinks(oNumber, DesignSections)
        UpdateGenTreeNow = True
        UpdateTreeAll = True
        ParentForm.Invalidate()
        DrawRoutines123()
    End Sub

    Private Sub ActivateAllStages_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles ActivateAllStages.Click
        Dim oNumber As Integer = GetMyDSparent(DesignSections, nSectionCur)
        ' With no valid current stage the support is left unchanged, but the tree flags and redraw
        ' still run.
        If DesignSections(nSectionCur).StageCur >= 0 Then
            ' Covers stage 0 through Nstages, i.e. every stage of the parent section.
            ActivateSupportForStages(DesignSections(oNumber).Supports(CurrentSupport), True, False, 0, DesignSections(oNumber).Nstages, DesignSections(oNumber).Nstages)
            IsCalculated = False
            ExamineAllLinks(oNumber, DesignSections)
        End If
        UpdateGenTreeNow = True
        UpdateTreeAll = True
        ParentForm.Invalidate()
        DrawRoutines123()
    End Sub

    Private Sub DeactivateAllStages_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles DeactivateAllStages.Click
        Dim oNumber As Integer = GetMyDSparent(DesignSections, nSectionCur)
        ' The same stage guard as ActivateAllStages_Click, switching the support off in every
        ' stage.
        If DesignSections(nSectionCur).StageCur >= 0 Then
            ActivateSupportForStages(DesignSections(oNumber).Supports(CurrentSupport), False, False, 0, DesignSections(oNumber).Nstages, DesignSections(oNumber).Nstages)
            IsCalculated = False
            ExamineAllLinks(oNumber, DesignSections)
        End If
        UpdateGenTreeNow = True
        UpdateTreeAll = True
        ParentForm.Invalidate()
        DrawRoutines123()
    End Sub

    Public Sub EditSupport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditSupport.Click
        Dim nS As Integer = GetMyDSparent(DesignSections, nSectionCur)

        ' Never assigned, so FRM_ModSupport always receives False here, as it does from the
        ' double-click path.
        Dim blnRetainingWall As Boolean
        Try
            ' The editor is given the current section index, not the parent index resolved above;
            ' a failure while it loads is reported in a message box instead of propagating.
            Dim FF = New FRM_ModSupport(CurrentSupport, DesignSections(nSectionCur).StageCur, nSectionCur, blnRetainingWall)
        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "Trench: ERROR LOADING SUPPORT MENU")
        End Try

        UpdateGenTreeNow = True
        UpdateTreeAll = True
        ParentForm.Invalidate()
        DrawRoutines123()
    End Sub

    Private Sub EditBoring_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles EditBoring.Click
        Dim nS As Integer = GetMyDSparent(DesignSections, nSectionCur)
        ' Opens the soil layer editor for the parent section's boring, centred on the cursor and
        ' shown modally.
        Dim FF As LayerData = New LayerData(DesignSections(nS).BoringIndex, nS, True)
        Try
            FF.Left = CInt(MouseCur.X - FF.Width / 2)
            FF.Top = CInt(MouseCur.Y - FF.Height / 2)
            FF.ShowDialog()
            ' If anything before Dispose throws, the catch skips it and the tree refresh and
            ' redraw still run.
            FF.Dispose()
        Catch ex As Exception
        End Try

        UpdateGenTreeNow = True
        ' Only tree item 1 is marked for refresh here, unlike the support handlers that refresh
        ' the whole tree.
        UpdateTreeItem = 1
        ParentForm.Invalidate()
        DrawRoutines123()
    End Sub

#End Region

#Region "Surcharge"

    Private Sub SUR_Activate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SUR_Activate.Click
        Dim oNumber As Integer = GetMyDSparent(DesignSections, nSectionCur)
        Try
            ' Activates the selected surcharge in the current stage only; an error is swallowed so
            ' the link check and redraw below still run.
            ActivateSurcharge(DesignSections(oNumber).Surcharges(CurrentSurcharge), True, DesignSections(nSectionCur).StageCur, DesignSections(nSectionCur).StageCur)
        Catch ex As Exception

        End Try
        ExamineAllLinks(oNumber, DesignSections)
        UpdateGenTreeNow = True
        ParentForm.Invalidate()
        DrawRoutines123()
    End Sub

    Private Sub SUR_Deactivate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SUR_Deactivate.Click
        Dim oNumber As Integer = GetMyDSparent(DesignSections, nSectionCur)
        Try
            ' Deactivates the surcharge in the current stage only.
            ActivateSurcharge(DesignSections(oNumber).Surcharges(CurrentSurcharge), False, DesignSections(nSectionCur).StageCur, DesignSections(nSectionCur).StageCur)
        Catch ex As Exception

        End Try
        ExamineAllLinks(oNumber, DesignSections)
        UpdateGenTreeNow = True
        ParentForm.Invalidate()
        DrawRoutines123()
    End Sub

    Private Sub SUR_Edit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SUR_Edit.Click
        Dim oNumber As Integer = GetMyDSparent(DesignSections, nSectionCur)
        ' The surface load editor receives the parent section index, while FRM_ModSupport receives
        ' the current one.
        Dim FF As New FRM_EditSurfaceLoad(CurrentSurcharge, DesignSections(nSectionCur).StageCur, oNumber)
        UpdateGenTreeNow = True
        ExamineAllLinks(oNumber, DesignSections)
        ParentForm.Invalidate()
        DrawRoutines123()
    End Sub

    Private Sub SUR_FromActivate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SUR_FromActivate.Click
        Dim oNumber As Integer = GetMyDSparent(DesignSections, nSectionCur)
        ' From the current stage through the last stage; the refresh below runs even when the
        ' stage is invalid.
        If DesignSections(nSectionCur).StageCur >= 0 Then
            Try
                ActivateSurcharge(DesignSections(oNumber).Surcharges(CurrentSurcharge), True, DesignSections(nSectionCur).StageCur, DesignSections(oNumber).Nstages)
            Catch ex As Exception

            End Try
        End If
        UpdateGenTreeNow = True
        ExamineAllLinks(oNumber, DesignSections)
        ParentForm.Invalidate()
        DrawRoutines123()
    End Sub

    Private Sub SUR_FromDeactivate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SUR_FromDeactivate.Click
        Dim oNumber As Integer = GetMyDSparent(DesignSections, nSectionCur)
        ' Here the refresh and redraw sit inside the stage guard, so with no valid stage nothing
        ' is redrawn.
        If DesignSections(nSectionCur).StageCur >= 0 Then
            Try
                ActivateSurcharge(DesignSections(oNumber).Surcharges(CurrentSurcharge), False, DesignSections(nSectionCur).StageCur, DesignSections(oNumber).Nstages)
            Catch ex As Exception

            End Try
            UpdateGenTreeNow = True
            ExamineAllLinks(oNumber, DesignSections)
            ParentForm.Invalidate()
            DrawRoutines123()
        End If
    End Sub

    Private Sub SUR_BeforeActivate_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SUR_BeforeActivate.Click

        Dim oNumber As Integer = GetMyDSparent(DesignSections, nSectionCur)
        Try
            ' Activates the surcharge from stage 0 up to the current stage; no guard is applied to
            ' StageCur here.
            ActivateSurcharge(DesignSections(oNumber).Surcharges(CurrentSurcharge), True, 0, DesignSections(nSectionCur).StageCur)
        Catch ex As Exception

        End Try
        UpdateGenTreeNow = True
        ExamineAllLinks(oNumber, DesignSections)
        ParentForm.Invalidate()
        DrawRoutines123()
    End Sub
#End Region


End Class
