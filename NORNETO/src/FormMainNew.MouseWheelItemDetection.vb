' Mouse handling for the main drawing control: the wheel and middle-button drags shift and scale
' the Left/Right/Top/Bottom extents in the current design section's MyInfo, and ordinary moves
' redraw the preview of whichever add command is active. Hit testing gathers, for the cursor
' position held in Xcur and Zcur, the indices of supports, line loads, surcharges, footings, stage
' surface points, moment loads and prescribed loads into ByRef lists. DetectMultipleItems calls
' every collector and decides whether more than one item lies under the cursor. Detect_StageLine
' returns a surface segment index and side in the form Split_StageLine takes them to insert a new
' point. All of this reads and writes shared module state, chiefly DesignSections(nSectionCur),
' ClickIs and UserIsZooming.
Imports System.Drawing
Imports System.Drawing.Printing
Imports NORNETO.ModMain
Imports NORNETO.MOD_DesignSections
Imports DeepExCloud
Imports DeepCommandButtons

Partial Public Class FormMainNew
    Inherits UserControl


    ''' <summary>
    ''' Handles one wheel notch by choosing a scale factor from the sign of Delta, optionally
    ''' panning, then calling Zoom_InOut on the current section's extents and redrawing.
    ''' </summary>
    Public Sub Me_MouseRoller(sender As Object, e As MouseEventArgs) Handles Me.MouseWheel

        Dim delta As Integer
        Dim NewXm As Double
        Dim NewZm As Double
        Dim zoomX As Double
        Dim zoom As Double
        Dim ShiftX As Double
        Dim ShiftZ As Double

        Try
            delta = e.Delta             ' find out the direction of the rotation

            ' Negative Delta (wheel turned toward the user) gives 1.1 and positive gives 1/1.1,
            ' about 0.909, so one notch each way cancels out.
            Select Case delta
                Case Is < 0
                    zoom = 1.1         ' set zoom factor
                Case Is > 0
                    zoom = 1 / 1.1
                Case Else
                    ' do nothing
            End Select

            ' While ZoomMoveButton is active, the extents are moved before the zoom; the Else
            ' branch applies the same move only when the middle button is held during the wheel
            ' event.
            If DeepCommandManager.IsActive("ZoomMoveButton") Then
                ' Is in MOVE MODE

                NewXm = DesignSections(nSectionCur).MyInfo.Left
                zoomX = DesignSections(nSectionCur).MyInfo.Right
                NewZm = (NewXm + zoomX) / 2
                ' The shift is Xcur plus a quarter of the horizontal midpoint: with Left 0, Right
                ' 100 and Xcur 10 the midpoint is 50, the shift is 22.5, and the extents become
                ' 22.5 to 122.5, keeping their width.
                ShiftX = Xcur + 0.25 * NewZm
                DesignSections(nSectionCur).MyInfo.Left += ShiftX
                DesignSections(nSectionCur).MyInfo.Right += ShiftX

                NewXm = DesignSections(nSectionCur).MyInfo.Top
                zoomX = DesignSections(nSectionCur).MyInfo.Bottom
                NewZm = (NewXm + zoomX) / 2

                ' The vertical shift follows the same rule, using Zcur and the midpoint of Top and
                ' Bottom.
                ShiftZ = Zcur + 0.25 * NewZm
                DesignSections(nSectionCur).MyInfo.Top += ShiftZ
                DesignSections(nSectionCur).MyInfo.Bottom += ShiftZ

            Else

                ' ZOOM EXTENTS to MOUSE
                If e.Button = Windows.Forms.MouseButtons.Middle Then
                    NewXm = DesignSections(nSectionCur).MyInfo.Left
                    zoomX = DesignSections(nSectionCur).MyInfo.Right
                    NewZm = (NewXm + zoomX) / 2
                    ShiftX = Xcur + 0.25 * NewZm
                    DesignSections(nSectionCur).MyInfo.Left += ShiftX
                    DesignSections(nSectionCur).MyInfo.Right += ShiftX

                    NewXm = DesignSections(nSectionCur).MyInfo.Top
                    zoomX = DesignSections(nSectionCur).MyInfo.Bottom
                    NewZm = (NewXm + zoomX) / 2

                    ShiftZ = Zcur + 0.25 * NewZm
                    DesignSections(nSectionCur).MyInfo.Top += ShiftZ
                    DesignSections(nSectionCur).MyInfo.Bottom += ShiftZ

                End If
            End If


            ' The flag is raised before Zoom_InOut runs, so the zoom is applied after any shift
            ' made above, in both modes.
            UserIsZooming = True
            ' Is in ZOOM MODE
            Zoom_InOut(DesignSections(nSectionCur).MyInfo, zoom, DesignSections(nSectionCur))

        Catch ex As Exception

        End Try

        ' These two lines sit outside the Try, so the view is redrawn even when an exception in
        ' the zoom step was swallowed.
        WhatCalledMe = "1: FormMain_New.vb . Me.MouseWheel"
        DrawRoutines123()

    End Sub

    ''' <summary>
    ''' Runs on every mouse move: middle-button drags pan the view, and otherwise the active add
    ''' command decides whether a live redraw is needed.
    ''' </summary>
    Public Sub Me_MouseRollerDrag(sender As Object, e As MouseEventArgs) Handles Me.MouseMove
        Dim DX As Double
        Dim DZ As Double
        Dim ScX As Double
        Dim ScZ As Double

        ' ResetClicks is a one-shot request, honoured on the next move, to restart the click count
        ' of the active command at -1.
        If ResetClicks Then
            ClickIs = -1
            ResetClicks = False
        End If

        If e.Button = Windows.Forms.MouseButtons.Middle Then
            UserIsZooming = True

            ' ScX and ScZ are read here but the pan uses only the offsets computed below.
            ScX = DesignSections(nSectionCur).MyInfo.Left
            ScZ = DesignSections(nSectionCur).MyInfo.Right

            ' The offset is InitialX minus the current cursor X, added to both Left and Right so
            ' the width of the view is kept; with InitialX 12 and Xcur 10 the view moves by +2.
            DX = InitialX - Xcur
            DesignSections(nSectionCur).MyInfo.Left += DX
            DesignSections(nSectionCur).MyInfo.Right += DX

            ScX = DesignSections(nSectionCur).MyInfo.Top
            ScZ = DesignSections(nSectionCur).MyInfo.Bottom

            DZ = InitialZ - Zcur
            DesignSections(nSectionCur).MyInfo.Top += DZ
            DesignSections(nSectionCur).MyInfo.Bottom += DZ


            WhatCalledMe = "1: FormMain_New.vb . Me.MouseRollerDrag"
            DrawRoutines123()

            ' A pan returns here, so no add-command preview is drawn during a middle-button drag.
            Exit Sub
        End If

        ' For most two-click commands the preview is redrawn only after the first click (ClickIs =
        ' 1); point loads, surcharges, wall line loads, footings, prescribed loads and moments
        ' redraw on every move whatever ClickIs is.
        If DeepCommandManager.IsActive("PushAddLeftWall") Then
            If ClickIs = 1 Then DrawRoutines123() : Exit Sub

        ElseIf DeepCommandManager.IsActive("PushAddRightWall") Then
            If ClickIs = 1 Then DrawRoutines123() : Exit Sub

        ElseIf DeepCommandManager.IsActive("PushAddPointLoad") Then
            DrawRoutines123() : Exit Sub

        ElseIf DeepCommandManager.IsActive("PushAddSurcharge") Then
            DrawRoutines123() : Exit Sub

        ElseIf DeepCommandManager.IsActive("PushAddWallSurcharge") Then
            If ClickIs = 1 Then DrawRoutines123() : Exit Sub

        ElseIf DeepCommandManager.IsActive("PushAddTieback") Then
            If ClickIs = 1 Then DrawRoutines123() : Exit Sub

        ElseIf DeepCommandManager.IsActive("PushAddSoilNail") Then
            If ClickIs = 1 Then DrawRoutines123() : Exit Sub

        ElseIf DeepCommandManager.IsActive("PushAddStrut") Then
            If ClickIs = 1 Then DrawRoutines123() : Exit Sub

        ElseIf DeepCommandManager.IsActive("PushAddSlab") Then
            If ClickIs = 1 Then DrawRoutines123() : Exit Sub

        ElseIf DeepCommandManager.IsActive("PushAddRaker") Then
            If ClickIs = 1 Then DrawRoutines123() : Exit Sub

        ElseIf DeepCommandManager.IsActive("PushAddFixity") Then

            ' Fixity and spring commands place a temporary first point at the cursor while no
            ' click has been made yet (ClickIs 0 or -1), so it follows the mouse; they pass 4 and
            ' 5 respectively as the last argument.
            If ClickIs <= 0 Then
                Call TempSupport_AddFirstPoint(DesignSections(nSectionCur), DesignSections(nSectionCur).StageCur, False, False, 0, 4)
                DrawRoutines123()
                Exit Sub
            End If

        ElseIf DeepCommandManager.IsActive("PushAddSpring") Then

            If ClickIs <= 0 Then
                Call TempSupport_AddFirstPoint(DesignSections(nSectionCur), DesignSections(nSectionCur).StageCur, False, False, 0, 5)
                DrawRoutines123()
                Exit Sub
            End If

        ElseIf DeepCommandManager.IsActive("PushAddWallLineLoad") Then
            DrawRoutines123() : Exit Sub

        ElseIf DeepCommandManager.IsActive("PushAddFooting") Then
            DrawRoutines123() : Exit Sub

        ElseIf DeepCommandManager.IsActive("PushAddPrescribed") Then
            DrawRoutines123() : Exit Sub

        ElseIf DeepCommandManager.IsActive("PushAddMoment") Then
            DrawRoutines123() : Exit Sub


        ElseIf DeepCommandManager.IsActive("PushAddSlopeRect") Then
            If ClickIs = 1 Then DrawRoutines123() : Exit Sub


        ElseIf DeepCommandManager.IsActive("PushAddSlopeRadius") Then
            If ClickIs = 1 Then DrawRoutines123() : Exit Sub

        ElseIf DeepCommandManager.IsActive("PushAddSlopeRadiusSingle") Then
            ' This command redraws while ClickIs is still 0, unlike the other slope commands,
            ' which wait for 1.
            If ClickIs = 0 Then DrawRoutines123() : Exit Sub

        End If

    End Sub

    ''' <summary>
    ''' Fills eight ByRef index lists with items under the cursor in the current stage and returns
    ''' True when at least two of the first six lists' items are hit in total.
    ''' </summary>
    Function DetectMultipleItems(ByRef LST_PL() As Integer,
                                 ByRef LST_PR() As Integer,
                                ByRef LST_L() As Integer,
                                 ByRef LST_S() As Integer,
                                 ByRef LST_SP() As Integer,
                                 ByRef LST_F() As Integer,
                                  ByRef LST_ML() As Integer,
                                 ByRef LST_PRES() As Integer) As Boolean

        Dim i As Integer = -1
        Dim n1 As Integer = -1
        Dim n2 As Integer = -1
        Dim n3 As Integer = -1
        Dim n4 As Integer = -1
        Dim nPL As Integer = -1
        Dim nPR As Integer = -1
        Dim MultipleItems As Boolean = False
        Dim nCur As Integer

        ' The current stage index is read once and passed to the footing and stage-point
        ' detectors, so they test that stage only.
        nCur = DesignSections(nSectionCur).StageCur

        ' Each collector grows its list with ReDim Preserve only when it finds a hit, so a list
        ' that comes back with no hits is left exactly as it was passed in.
        Call DetectMultipleSupports(LST_SP)
        Call DetectMultipleLineLoads(LST_L)
        Call DetectMultipleSurcharges(LST_S)
        Call DetectFootings(LST_F, nCur, Xcur, Zcur, DesignSections(nSectionCur))
        Call DetectMultipleStagePointL(DesignSections(nSectionCur).Stages(nCur), Xcur, Zcur, LST_PL)
        Call DetectMultipleStagePointR(DesignSections(nSectionCur).Stages(nCur), Xcur, Zcur, LST_PR)
        Call DetectMultipleMomentLoads(LST_ML)
        Call DetectMultiplePrescribedLoads(LST_PRES)

        ' GetUpperBound on an array that is still Nothing throws; the empty Catch then leaves the
        ' upper bound at -1, one less than its number of hits, like any other list.
        Try
            n1 = LST_SP.GetUpperBound(0)
        Catch ex As Exception

        End Try

        Try
            n2 = LST_L.GetUpperBound(0)
        Catch ex As Exception

        End Try

        Try
            n3 = LST_S.GetUpperBound(0)
        Catch ex As Exception

        End Try

        Try
            n4 = LST_F.GetUpperBound(0)
        Catch ex As Exception

        End Try

        Try
            nPL = LST_PL.GetUpperBound(0)
        Catch ex As Exception

        End Try

        Try
            nPR = LST_PR.GetUpperBound(0)
        Catch ex As Exception

        End Try

        ' Each term is an upper bound, so adding one per list gives the total number of hits.
        ' One support plus one line load gives 2 and returns True, as do two supports.
        ' LST_ML and LST_PRES are filled for the caller but do not count here.
        i = n1 + n2 + n3 + n4 + nPL + nPR + 6


        If i < 2 Then
            MultipleItems = False
        Else
            MultipleItems = True
        End If

        DetectMultipleItems = MultipleItems

    End Function

    ''' <summary>
    ''' Collects into LST_SP the index of every support of the current section whose drawn line or
    ''' symbol passes within a vertical tolerance of the cursor.
    ''' </summary>
    Sub DetectMultipleSupports(ByRef LST_SP() As Integer)
        Dim i As Integer = -1
        Dim Ndim As Integer
        Dim n As Integer = -1
        Dim LenTot As Double

        Try
            ' A section with no Supports array leaves LST_SP untouched and ends the search.
            Ndim = DesignSections(nSectionCur).Supports.GetUpperBound(0)
        Catch ex As Exception

            Exit Sub
        End Try

        ' Xl = Left of Support
        ' Xr = right of Support
        ' ZL = Left of Support
        ' z2 = right of Support
        ' Yy = Coordinate of Click's Y for the matching X

        Dim Xm As Double
        Dim ZL As Double
        Dim ZR As Double
        Dim Xl As Double
        Dim Xr As Double

        Dim Slope As Double
        Dim Yy As Double
        Dim z2 As Double
        Dim Lfree As Double
        ' - - - - - - - - - - - - - - - - -
        Dim X1 As Double
        Dim Z1 As Double
        Dim X2 As Double
        Dim Z2p As Double
        Dim Angrad As Double
        Dim DeltaY As Double

        DeltaY = 0.5
        ' This first value is replaced for each support inside the loop below.
        If DesignSections(nSectionCur).MyInfo.UnitSystem >= 2 Then DeltaY = 0.15

        Dim SCx = DesignSections(nSectionCur).GlobalXY.ScaleX
        Dim SCy = DesignSections(nSectionCur).GlobalXY.ScaleY
        For i = 0 To Ndim
            ' The support runs from its anchor (X, Z) back along its angle by Lfix plus Lfree;
            ' with angle 30, length 10 and anchor (20, 5) the other end is about (11.34, 0).
            Angrad = DesignSections(nSectionCur).Supports(i).Angle * Math.PI / 180
            Lfree = (DesignSections(nSectionCur).Supports(i).Lfix + DesignSections(nSectionCur).Supports(i).Lfree)
            Xr = DesignSections(nSectionCur).Supports(i).X
            z2 = DesignSections(nSectionCur).Supports(i).Z
            Xl = Xr - Lfree * Math.Cos(Angrad)
            ZL = z2 - Lfree * Math.Sin(Angrad)

            ' This resets the tolerance for every support, so each Type case below starts from
            ' the tolerance of the unit system.
            DeltaY = If(DesignSections(nSectionCur).MyInfo.UnitSystem >= 2, 0.15, 0.5)
            Select Case DesignSections(nSectionCur).Supports(i).Type
                Case Is = 3
                    ' Type 3 keeps the line geometry but uses a band of 4 divided by ScaleY, so
                    ' its width in model units shrinks as the scale grows.
                    DeltaY = 4 / SCy

                Case Is = 4
                    ' Types 4 and 5 are tested as a box around the anchor instead of along the
                    ' line: 7.5 over ScaleX to each side for type 4, and 4 to the left and 7.5 to
                    ' the right for type 5.
                    Xl = DesignSections(nSectionCur).Supports(i).X - 7.5 / SCx
                    Xr = DesignSections(nSectionCur).Supports(i).X + 7.5 / SCx
                    DeltaY = 7.5 / SCy

                Case Is = 5
                    Xl = DesignSections(nSectionCur).Supports(i).X - 4 / SCx
                    Xr = DesignSections(nSectionCur).Supports(i).X + 7.5 / SCx
                    DeltaY = 7.5 / SCy
            End Select


            ' Swapping the ends keeps Xl at or below Xr, which the range test below relies on;
            ' angles past 90 degrees put the computed end to the right of the anchor.
            If Xr < Xl Then
                Xm = Xl
                Yy = ZL
                Xl = Xr
                ZL = z2
                Xr = Xm
                z2 = Yy
            End If

            If Xcur < Xl Or Xcur > Xr Then
                ' the X is NOT within Range.

            Else
                ' the X is within Range.
                Slope = 0
                ' A vertical line keeps a slope of 0, so it is tested only against the height of
                ' its left end after the swap.
                If Xl <> Xr Then Slope = (z2 - ZL) / (Xr - Xl)
                ' In the 30-degree example the slope is about 0.577, so a click at X 15.67 expects
                ' Z near 2.5 and counts as a hit between 2.0 and 3.0 with the 0.5 tolerance.
                Yy = ZL + Slope * (Xcur - Xl)

                If Zcur <= Yy + DeltaY And Zcur >= Yy - DeltaY Then
                    ' the point of the CLICK is on the Line
                    n = n + 1
                    ReDim Preserve LST_SP(n)
                    LST_SP(n) = i
                Else

                End If
            End If

        Next

    End Sub

    ''' <summary>
    ''' Collects into LST_S every surcharge hit at the cursor, using the surface, wall or plain
    ''' detector according to the surcharge's flags.
    ''' </summary>
    Sub DetectMultipleSurcharges(ByRef LST_S() As Integer)
        Dim Ndim As Integer
        Dim i As Integer
        Dim n As Integer = -1
        Dim j As Integer = -1
        Dim MyDetected As Boolean
        Dim nCur As Integer

        nCur = DesignSections(nSectionCur).StageCur

        Try
            Ndim = DesignSections(nSectionCur).Surcharges.GetUpperBound(0)
            For i = 0 To Ndim
                ' The surface test runs first; Continue For stops a surcharge flagged as both
                ' surface and on-wall from being listed twice.
                If DesignSections(nSectionCur).Surcharges(i).IsSurface Then
                    MyDetected = DetectSurfaceSurcharge(DesignSections(nSectionCur).Surcharges(i), nCur, Xcur, Zcur, DesignSections(nSectionCur))
                    If MyDetected Then
                        j = j + 1
                        ReDim Preserve LST_S(j)
                        LST_S(j) = i
                        Continue For
                    End If
                End If

                If DesignSections(nSectionCur).Surcharges(i).IsOnWall Then
                    MyDetected = DetectWallSurcharge(DesignSections(nSectionCur).Surcharges(i), nCur, Xcur, Zcur, DesignSections(nSectionCur))
                    If MyDetected Then
                        j = j + 1
                        ReDim Preserve LST_S(j)
                        LST_S(j) = i
                        Continue For
                    End If
                End If

                ' The plain test runs only for surcharges with neither flag, so a flagged
                ' surcharge that missed its own test is not retried here.
                If Not DesignSections(nSectionCur).Surcharges(i).IsOnWall And Not DesignSections(nSectionCur).Surcharges(i).IsSurface Then
                    MyDetected = DetectSurcharge(DesignSections(nSectionCur).Surcharges(i), nCur, Xcur, Zcur, DesignSections(nSectionCur))
                    If MyDetected Then
                        j = j + 1
                        ReDim Preserve LST_S(j)
                        LST_S(j) = i
                    Else

                    End If
                Else
                End If

            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Collects into LST_L the index of every line load that DetectLineLoad reports at the cursor
    ''' in the current stage; exceptions end the search and keep the earlier hits.
    ''' </summary>
    Sub DetectMultipleLineLoads(ByRef LST_L() As Integer)
        Dim Ndim As Integer
        Dim i As Integer
        Dim n As Integer = -1
        Dim j As Integer = -1
        Dim MyDetected As Boolean
        Dim nCur As Integer

        nCur = DesignSections(nSectionCur).StageCur
        Try
            Ndim = DesignSections(nSectionCur).LineLoads.GetUpperBound(0)
            For i = 0 To Ndim
                MyDetected = DetectLineLoad(DesignSections(nSectionCur).LineLoads(i), nCur, Xcur, Zcur, DesignSections(nSectionCur))
                If MyDetected Then
                    n = i
                    j = j + 1
                    ReDim Preserve LST_L(j)
                    LST_L(j) = i


                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Collects into LST_PL each left-surface point of the stage lying inside a square around (X,
    ''' Y) with half-width 1, or 0.3 when UnitSystem is 2 or more.
    ''' </summary>
    Private Sub DetectMultipleStagePointL(ByVal MyST As Stage, ByVal X As Double, ByVal Y As Double, ByRef LST_PL() As Integer)

        Dim DeltaY As Double = 1
        If DesignSections(nSectionCur).MyInfo.UnitSystem >= 2 Then DeltaY = 0.3
        Dim IDet As Integer = -1, i As Integer
        Dim n As Integer = -1

        For i = 0 To MyST.SurfaceL.GetUpperBound(0)
            ' With half-width 1, a point at (10, 5) is hit by a cursor at (10.6, 4.5) but missed
            ' at (11.2, 5).
            If Y >= MyST.SurfaceL(i).Y - DeltaY And Y <= MyST.SurfaceL(i).Y + DeltaY Then
                If X >= MyST.SurfaceL(i).X - DeltaY And X <= MyST.SurfaceL(i).X + DeltaY Then
                    n = n + 1
                    ReDim Preserve LST_PL(n)
                    LST_PL(n) = i

                End If
            End If
        Next


    End Sub

    ''' <summary>
    ''' Same square test as DetectMultipleStagePointL, applied to the right surface and filling
    ''' LST_PR.
    ''' </summary>
    Private Sub DetectMultipleStagePointR(ByVal MyST As Stage, ByVal X As Double, ByVal Y As Double, ByRef LST_PR() As Integer)

        Dim DeltaY As Double = 1
        Dim IDet As Integer = -1, i As Integer
        Dim n As Integer = -1

        If DesignSections(nSectionCur).MyInfo.UnitSystem >= 2 Then DeltaY = 0.3
        For i = 0 To MyST.SurfaceR.GetUpperBound(0)
            If Y >= MyST.SurfaceR(i).Y - DeltaY And Y <= MyST.SurfaceR(i).Y + DeltaY Then
                If X >= MyST.SurfaceR(i).X - DeltaY And X <= MyST.SurfaceR(i).X + DeltaY Then
                    n = n + 1
                    ReDim Preserve LST_PR(n)
                    LST_PR(n) = i
                End If
            End If
        Next


    End Sub

    ''' <summary>
    ''' Collects into the list every moment load that DetectMomentLoad reports at the cursor;
    ''' DetectMultipleItems stores the result but does not count it.
    ''' </summary>
    Sub DetectMultipleMomentLoads(ByRef LST_L() As Integer)
        Dim Ndim As Integer
        Dim i As Integer
        Dim n As Integer = -1
        Dim j As Integer = -1
        Dim MyDetected As Boolean
        Dim nCur As Integer

        nCur = DesignSections(nSectionCur).StageCur
        Try
            Ndim = DesignSections(nSectionCur).MomentLoads.GetUpperBound(0)
            For i = 0 To Ndim
                MyDetected = DetectMomentLoad(DesignSections(nSectionCur).MomentLoads(i), nCur, Xcur, Zcur, DesignSections(nSectionCur))
                If MyDetected Then
                    n = i
                    j = j + 1
                    ReDim Preserve LST_L(j)
                    LST_L(j) = i
                Else

                End If
            Next
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Collects into the list every prescribed load that DetectPrescribedLoad reports at the
    ''' cursor; like moment loads, it is filled for the caller only.
    ''' </summary>
    Sub DetectMultiplePrescribedLoads(ByRef LST_L() As Integer)
        Dim Ndim As Integer
        Dim i As Integer
        Dim n As Integer = -1
        Dim j As Integer = -1
        Dim MyDetected As Boolean
        Dim nCur As Integer

        nCur = DesignSections(nSectionCur).StageCur
        Try
            Ndim = DesignSections(nSectionCur).PrescribedLoads.GetUpperBound(0)
            For i = 0 To Ndim
                MyDetected = DetectPrescribedLoad(DesignSections(nSectionCur).PrescribedLoads(i), nCur, Xcur, Zcur, DesignSections(nSectionCur))
                If MyDetected Then
                    n = i
                    j = j + 1
                    ReDim Preserve LST_L(j)
                    LST_L(j) = i
                Else

                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Returns the index i of the first surface segment, between points i and i+1, that passes
    ''' under the cursor, or -1 when none does, and reports through IsAtLeft which surface it came
    ''' from.
    ''' </summary>
    Private Function Detect_StageLine(ByRef ST As Stage, ByRef IsAtLeft As Boolean, ByRef MyW As Wall) As Integer

        ' 1. add the coordinates along the soil surface.
        ' 2. add the coordinate on top of the wall, on the soil surface.

        ' X1 = Left of Line Segment
        ' X2 = right of Line Segment
        ' Z1 = Left of Line Segment
        ' Z2 = right of Line Segment
        ' Yy = Coordinate of Click's Y for the matching X

        Dim StageLineDetected As Integer = -1

        Dim Ndim As Integer
        Dim CosTHETAt As Double
        Dim X1 As Double
        Dim X2 As Double

        Dim Xm As Double
        Dim Z1 As Double
        Dim Z2 As Double
        Dim Slope As Double
        Dim Yy As Double
        Dim DeltaY As Double

        Dim Zm As Double
        DeltaY = 0.5
        If DesignSections(nSectionCur).MyInfo.UnitSystem >= 2 Then DeltaY = 0.15
        Dim i As Integer
        IsAtLeft = False

        Dim SCx = DesignSections(nSectionCur).GlobalXY.ScaleX
        Dim SCy = DesignSections(nSectionCur).GlobalXY.ScaleY
        ' if DeltaY is too little then it is very demanding and difficult to add stage point click..

        Zm = 2.5 / SCy
        DeltaY = Math.Max(DeltaY, Zm)


        ' The side is chosen by the wall's X, and a cursor exactly at the wall counts as left;
        ' only that side's surface is searched.
        If Xcur <= MyW.X Then
            ' inspect left wall
            Try
                Ndim = ST.SurfaceL.GetUpperBound(0)
            Catch ex As Exception
                ' A surface with no points skips the search and returns -1.
                GoTo SplitLineCOSs
            End Try


            ' The loop stops at Ndim - 1 because each pass reads point i+1; the first matching
            ' segment in array order wins through the jump below.
            For i = 0 To Ndim - 1
                CosTHETAt = Math.Atan((ST.SurfaceL(i + 1).Y - ST.SurfaceL(i).Y) /
                        (ST.SurfaceL(i + 1).X - ST.SurfaceL(i).X))
                X2 = ST.SurfaceL(i + 1).X
                Z2 = ST.SurfaceL(i + 1).Y
                X1 = ST.SurfaceL(i).X
                Z1 = ST.SurfaceL(i).Y
                ' Swapping the ends only for the test keeps the returned index pointing at the
                ' original segment, whatever the order of its points.
                If X2 < X1 Then
                    ' swap values so that X1 always < X2
                    Xm = X1
                    Yy = Z1
                    X1 = X2
                    Z1 = Z2
                    X2 = Xm
                    Z2 = Yy
                End If
                If Xcur < X1 Or Xcur > X2 Then
                    ' the X is NOT within Range.

                Else
                    ' the X is within Range.
                    Slope = 0
                    If X1 <> X2 Then Slope = (Z2 - Z1) / (X2 - X1)
                    Yy = Z1 + Slope * (Xcur - X1)

                    ' The click counts when Zcur lies within DeltaY of the height interpolated on
                    ' the segment at Xcur.
                    If Zcur <= Yy + DeltaY And Zcur >= Yy - DeltaY Then
                        ' the point of the CLICK is on the Line
                        StageLineDetected = i
                        IsAtLeft = True
                        GoTo SplitLineCOSs
                    End If
                End If
            Next i


        ElseIf Xcur > MyW.X Then
            ' inspect right wall
            Try
                ' The right surface follows the same rules as the left one above, with IsAtLeft
                ' set to False on a hit.
                Ndim = ST.SurfaceR.GetUpperBound(0)
            Catch ex As Exception
                GoTo SplitLineCOSs
            End Try


            For i = 0 To Ndim - 1
                CosTHETAt = Math.Atan((ST.SurfaceR(i + 1).Y - ST.SurfaceR(i).Y) /
                        (ST.SurfaceR(i + 1).X - ST.SurfaceR(i).X))
                X2 = ST.SurfaceR(i + 1).X
                Z2 = ST.SurfaceR(i + 1).Y
                X1 = ST.SurfaceR(i).X
                Z1 = ST.SurfaceR(i).Y
                If X2 < X1 Then
                    ' swap values so that X1 always < X2
                    Xm = X1
                    Yy = Z1
                    X1 = X2
                    Z1 = Z2
                    X2 = Xm
                    Z2 = Yy
                End If
                If Xcur < X1 Or Xcur > X2 Then
                    ' the X is NOT within Range.

                Else
                    ' the X is within Range.
                    Slope = 0
                    If X1 <> X2 Then Slope = (Z2 - Z1) / (X2 - X1)
                    Yy = Z1 + Slope * (Xcur - X1)

                    If Zcur <= Yy + DeltaY And Zcur >= Yy - DeltaY Then
                        ' the point of the CLICK is on the Line
                        StageLineDetected = i
                        IsAtLeft = False
                        GoTo SplitLineCOSs
                    End If
                End If
            Next i

        End If

SplitLineCOSs:

        Detect_StageLine = StageLineDetected
    End Function

    ''' <summary>
    ''' Inserts a new point at X, with the height given by Y_Surface, into segment nL of the chosen
    ''' surface, placing it at index nL+1 and shifting later points up by one.
    ''' </summary>
    Private Sub Split_StageLine(ByRef myN As Integer, ByRef X As Double, ByRef ST As Stage, ByRef nL As Integer, ByRef IsAtLeft As Boolean, ByRef MyW As Wall)
        Dim L As Integer
        Dim LS As Integer
        Dim i As Integer
        Dim n As Integer = nL + 1
        Dim Z As Double
        ' shift data to the right of a NEW LINE inserted into the end of the array.


        If IsAtLeft Then
            ' Nothing is inserted when X equals either end of the segment, so a click on an
            ' existing point does not duplicate it.
            If X = ST.SurfaceL(nL + 1).X Or X = ST.SurfaceL(nL).X Then Exit Sub
            Z = Y_Surface(myN, X, ST, MyW)
            L = ST.SurfaceL.GetUpperBound(0)
            ' With points 0 to 3 and nL 1, the array grows to 0 to 4, the loop copies point 3 to 4
            ' and point 2 to 3, and the new point lands at index 2.
            ReDim Preserve ST.SurfaceL(L + 1)
            ' The copy runs from the end downward so that each point is moved before it is
            ' overwritten; only X and Y are copied.
            For i = L To nL + 1 Step -1
                ST.SurfaceL(i + 1).X = ST.SurfaceL(i).X

                ST.SurfaceL(i + 1).Y = ST.SurfaceL(i).Y
            Next i
            ST.SurfaceL(n).X = X
            ST.SurfaceL(n).Y = Z

        End If

        ' This second If is reached after the left branch as well, but IsAtLeft does not change in
        ' between, so exactly one surface is altered.
        If Not IsAtLeft Then
            If X = ST.SurfaceR(nL + 1).X Or X = ST.SurfaceR(nL).X Then Exit Sub
            Z = Y_Surface(myN, X, ST, MyW)
            L = ST.SurfaceR.GetUpperBound(0)
            ReDim Preserve ST.SurfaceR(L + 1)
            For i = L To nL + 1 Step -1
                ST.SurfaceR(i + 1).X = ST.SurfaceR(i).X
                ST.SurfaceR(i + 1).Y = ST.SurfaceR(i).Y
            Next i
            ST.SurfaceR(n).X = X
            ST.SurfaceR(n).Y = Z

        End If

    End Sub

    ''' <summary>
    ''' Sorts left clicks: a double click raises UserDoubleClick unless a draw command button is
    ''' pushed, and a single click runs the tooltip detection.
    ''' </summary>
    Private Sub ME_Mouse_ToolTip(sender As Object, e As MouseEventArgs) Handles Me.MouseClick


        Try
            ' MouseClick reports the second click of a double click with Clicks = 2, so the
            ' single-click tooltip branch does not run for it.
            If e.Clicks = 2 And e.Button = Windows.Forms.MouseButtons.Left Then
                If Not DeepCommandManager.IsDrawButtonPushed() Then
                    UserDoubleClick = True
                End If
            End If
            If e.Button = Windows.Forms.MouseButtons.Left And e.Clicks = 1 Then
                DetectMouseIsOver_ToolTip()
            End If

        Catch ex As Exception

        End Try


    End Sub

End Class
