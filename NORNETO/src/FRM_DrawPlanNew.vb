' Hosts an interactive plan view of one design section, or of the whole project, with zoom, pan,
' stage tabs, a hover readout, selection, dragging and context menus for footings and building
' footings. Every mouse handler converts pixels to plan units with the same formula built from
' MyXo, MyYo, SCLP and myG's Xmin and Ymax. DrawRoutines123 repaints through an off-screen buffer
' after any view change. Hit detection writes its result into the shared SEL_T, SEL_N, SEL_i and
' Sel_j fields, and MouseMove, MouseUp and the context-menu handlers read them later, so detection
' has to run before those handlers act. Commands active in DeepCommandManager switch clicks to
' adding footings, erasing, or collecting polygon points that the Enter key turns into an area
' surcharge.
Imports System.Math
Imports System
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Drawing.Drawing2D
Imports System.Windows.Forms
Imports VB = Microsoft.VisualBasic

Public Class FRM_DrawPlanNew
    ''' <summary>
    ''' SCLP is the screen scale in pixels per plan unit; every pixel-to-plan conversion divides by
    ''' it, and the zoom handlers multiply or divide it. SCL is only handed on to DrawPlan.
    ''' </summary>
    Dim SCL, SCLP, SCL1 As Double

    Dim myG As MODgraphs.GraphSetting
    ''' <summary>
    ''' Pixel offsets of the plot area's left and top edges; a click at e.X = MyXo maps to myG.Xmin,
    ''' and a click at e.Y = MyYo maps to myG.Ymax.
    ''' </summary>
    Dim MyXo As Integer = 60
    Dim MyYo As Integer = 60
    ''' <summary>
    ''' Right and bottom margins that DrawRoutines123 subtracts from the form size when it computes
    ''' MyWidth and MyHeight.
    ''' </summary>
    Dim MyXsp As Integer = 40
    Dim MyYsp As Integer = 40

    ''' <summary>
    ''' Plan-space centre of the view, handed to the drawing routines; panning and move-mode clicks
    ''' shift it.
    ''' </summary>
    Dim MyXc, MyYc As Double
    Dim MyWidth, MyHeight As Integer
    ''' <summary>
    ''' Set to 1 after a zoom in, 2 after a zoom out, 3 while the move toggle is on and -1 after it
    ''' is turned off; only the value 3 changes what a click does.
    ''' </summary>
    Dim TrackCommand As Integer
    ''' <summary>
    ''' Last pixel position from a click, double click or button release; the context menus open
    ''' here, and R_EDIT re-runs detection at this point.
    ''' </summary>
    Dim MouseCur As New Point

    'Drawing
    Dim ShowLetters As Boolean = True

    ''' <summary>
    ''' Selection written by DetectPlan_MouseDown. SEL_T is -1 for nothing, 0 for a building footing
    ''' indexed by SEL_N, SEL_i and Sel_j, and 1 for a standalone footing indexed by SEL_N into
    ''' Footings, which is how the Select blocks below treat these values.
    ''' </summary>
    Dim SEL_T, SEL_N As Integer
    Dim SEL_i, Sel_j As Integer
    Dim Sel_Act As Integer

    Dim currentContext As BufferedGraphicsContext ' Allows for the recording of drawn
    ''' <summary>
    ''' True from the first left-button move over a selection until the button is released; while it
    ''' is set, a mouse press does not start a new selection.
    ''' </summary>
    Dim Object_Dragging As Boolean = False
    Dim Object_X, Object_Y As Integer

    Dim nSectionCur As Integer
    Dim iStage As Integer
    Dim IsProjectPlan As Boolean

    ''' <summary>
    ''' Plan point under the cursor when the middle button went down; panning measures its
    ''' displacement from this point.
    ''' </summary>
    Dim InitialX As Double
    Dim InitialY As Double

    ''' <summary>
    ''' Plan coordinates of the cursor from the latest mouse move; they are used as the clicked
    ''' point for area loads and to place the preview footing.
    ''' </summary>
    Dim Xcur As Double
    Dim Ycur As Double
    Dim ClickIs As Integer

    ''' <summary>
    ''' Preview footing drawn at the cursor while footings are being added; TempFooting_Redim builds
    ''' it.
    ''' </summary>
    Dim tempFooting As MOD_Footings.Footing

    ''' <summary>
    ''' Vertices of the area-load polygon being clicked; MyClickIs holds the number collected so
    ''' far, which is also the next index to write.
    ''' </summary>
    Dim MyClickedX As Double()
    Dim MyClickedY As Double()
    Dim MyClickIs As Integer

    ''' <summary>
    ''' Centres the view on the middle of the first wall's width at the wall's Y and starts at 10
    ''' pixels per unit. It then sets black pens and tick sizes with Y reversed, and adds one tab
    ''' for each stage index from 1 to the upper bound. With an upper bound of 3, tabs Stage 1 to
    ''' Stage 3 sit at indices 0 to 2, and a tab's selected index is used directly as the stage
    ''' number.
    ''' </summary>
    Public Sub New(ByVal nSectionCur1 As Integer, _
                    ByVal IsProjectPlan1 As Boolean)
        MyBase.New()

        InitializeComponent()

        nSectionCur = nSectionCur1
        IsProjectPlan = IsProjectPlan1

        MyXc = (DesignSections(nSectionCur).MyWall(0).X + DesignSections(nSectionCur).MyWall(0).W / 2)
        MyYc = DesignSections(nSectionCur).MyWall(0).Y

        SCLP = 10
        SCL1 = SCLP

        myG.MinorGridPenY = New Pen(Color.Black)
        myG.MajorGridPenY = New Pen(Color.Black)
        myG.MinorGridPenX = New Pen(Color.Black)
        myG.MajorGridPenX = New Pen(Color.Black)
        myG.XaxisPen = New Pen(Color.Black)
        myG.YaxisPen = New Pen(Color.Black)

        myG.TickSizeX = 10
        myG.TickSizeXmin = 5
        myG.TickSizeY = 10
        myG.TickSizeYmin = 5
        myG.UseMajorTickX = True
        myG.UseMajorTickY = True
        myG.ReverseY = True

        iStage = DesignSections(nSectionCur).StageCur

        Dim nUpper As Integer = DesignSections(nSectionCur).Stages.GetUpperBound(0)
        ' The project plan spans all sections, so the tab count comes from the largest stage count
        ' in the project instead of from this section.
        If IsProjectPlan Then nUpper = GEN3D_MaxNoOfStages()

        For i As Integer = 1 To nUpper
            TBC_Stages.TabPages.Add("Stage " & i)
        Next
        ' If this changes the selected index, SelectedIndexChanged fires and TBStages_IndexChanged
        ' stores the same stage.
        TBC_Stages.SelectedIndex = iStage

    End Sub


    ''' <summary>
    ''' Records the middle-button anchor for panning. For a left press that is not part of a drag,
    ''' it runs hit detection so that the selection fields are ready when the following MouseMove
    ''' starts a drag.
    ''' </summary>
    Private Sub FRM_DrawPlan_MouseDown(sender As System.Object, e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDown
        Dim mouseX, mouseY As Double
        ' Pixel-to-plan conversion used throughout. With Xmin 0, MyXo 60 and SCLP 10, e.X = 160
        ' gives 0 + 100 / 10 = 10. Screen Y runs downward, so with Ymax 50, e.Y = 160 gives 50 -
        ' 10 = 40.
        mouseX = myG.Xmin + CDbl(e.X - MyXo) / SCLP
        mouseY = myG.Ymax - CDbl(e.Y - MyYo) / SCLP

        If e.Button = System.Windows.Forms.MouseButtons.Middle Then
            InitialX = mouseX
            InitialY = mouseY
        End If

        Try

            ' Detection here passes False as the tenth argument, while the click and double-click
            ' handlers pass True.
            If Not Object_Dragging And e.Button = System.Windows.Forms.MouseButtons.Left Then
                DetectPlan_MouseDown(iStage, mouseX, mouseY, Buildings, DesignSections(nSectionCur).ProjectInfo, SEL_T, SEL_N, SEL_i, Sel_j, False, nSectionCur)
            End If

        Catch ex As Exception
            '*** Error can occur if this Sub is called from main menu
        End Try

    End Sub


    ''' <summary>
    ''' Every repaint goes through the buffered redraw, including those queued by Invalidate after a
    ''' stage change.
    ''' </summary>
    Private Sub FRM_DrawPlan_Paint(sender As System.Object, e As System.Windows.Forms.PaintEventArgs) Handles MyBase.Paint
        DrawRoutines123()
    End Sub

    ''' <summary>
    ''' Same zoom-in step as TLB_Zoom_Click_1: the scale grows by a quarter, so 10 pixels per unit
    ''' becomes 12.5.
    ''' </summary>
    Private Sub TLB_Zoom_Click(sender As System.Object, e As System.EventArgs)
        TrackCommand = 1
        SCLP *= 1.25
        DrawRoutines123()

    End Sub
    ''' <summary>
    ''' Recomputes the plot size from the current form size. It then draws either the section plan
    ''' or the project plan, plus any command preview, into an off-screen buffer and copies the
    ''' buffer to the screen in one step, which avoids flicker.
    ''' </summary>
    Private Sub DrawRoutines123()

        ' With the default offsets, a form 900 pixels wide gives a plot width of 900 - 60 - 40 =
        ' 800.
        MyWidth = Me.Width - MyXo - MyXsp
        MyHeight = Me.Height - MyYo - MyYsp

        currentContext = BufferedGraphicsManager.Current

        ' Get a new drawing surface between graphics and screen
        Dim screenGraphics As Graphics = Me.CreateGraphics()
        Dim newBufferedGraphics As BufferedGraphics = currentContext.Allocate(screenGraphics, Me.DisplayRectangle)
        Dim g1 As Graphics = newBufferedGraphics.Graphics
        Try
        g1.Clear(Color.White)

        ' Drawing errors are swallowed, so a failing plan still lets the preview and the buffer
        ' render.
        If Not IsProjectPlan Then
            Try
                DrawPlan(g1, myG, iStage, DesignSections(nSectionCur).MyWall(0), Buildings, _
                        Footings, DesignSections(nSectionCur).Stages(iStage), _
                             DesignSections(nSectionCur).Water(0), DesignSections(nSectionCur).Supports, _
                            MyXc, MyYc, SCLP, SCL, DesignSections(nSectionCur).ProjectInfo, MyXo, MyYo, MyWidth, MyHeight, _
                             ShowLetters, ShowLetters, DesignSections(nSectionCur))

            Catch exep As Exception
            End Try

        Else
            Try
                Draw_ProjectPlan(g1, iStage, WallPerimeters, DesignSections, Footings, Buildings, GeneralInfo, myG, MyHeight, MyWidth, MyXo, MyYo, MyXc, MyYc, SCLP, ShowLetters, ShowLetters)
            Catch exep As Exception
            End Try

        End If

        ' Previews are drawn after the plan so they appear on top of it.
        DrawTemporaryItems(g1, DesignSections(nSectionCur), iStage, myG, MyXo, MyYo, 1, 1)

        ' make displayImage visible by rendering it on CreateGraphics()
        newBufferedGraphics.Render()
        Finally
        ' Finally releases the buffer and the screen Graphics even when drawing throws; the caller
        ' must dispose a Graphics obtained from CreateGraphics.
        newBufferedGraphics.Dispose()
        screenGraphics.Dispose()
        End Try

    End Sub

    Private Sub TLB_Zoom_Click_1(sender As System.Object, e As System.EventArgs) Handles TLB_ZoomIn.Click
        TrackCommand = 1
        SCLP *= 1.25
        DrawRoutines123()

    End Sub

    Private Sub BTN_ZoomOut_Click_1(sender As System.Object, e As System.EventArgs) Handles TLB_ZoomOut.Click
        TrackCommand = 2
        ' Dividing by the same factor undoes a zoom in, up to rounding: 12.5 / 1.25 = 10.
        SCLP /= 1.25
        DrawRoutines123()


    End Sub
    ''' <summary>
    ''' Toggles move mode; while it is on, a click recentres the view on the clicked point, as
    ''' handled in Mouse_Click.
    ''' </summary>
    Private Sub TLB_Move_Click(sender As System.Object, e As System.EventArgs) Handles TLB_Move.Click
        If Not TLB_Move.Checked Then
            TLB_Move.Checked = True
            TrackCommand = 3
        Else
            TLB_Move.Checked = False
            TrackCommand = -1
        End If

    End Sub

    ''' <summary>
    ''' Wheel zoom uses a finer factor of 1.1 per event: a scale of 10 becomes 11 on a forward step
    ''' and returns to 10 on a backward step. A zero delta does nothing.
    ''' </summary>
    Public Sub Me_MouseRoller(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseWheel
        Try
            Dim d As Integer = e.Delta
            If d > 0 Then
                TrackCommand = 1
                SCLP *= 1.1
                DrawRoutines123()
            ElseIf d < 0 Then
                TrackCommand = 2
                SCLP /= 1.1
                DrawRoutines123()
            End If
        Catch ex As Exception
        End Try
    End Sub


    ''' <summary>
    ''' Handles a completed click in one of several modes, tried in order: recentring in move mode,
    ''' adding a footing, erasing a standalone footing, collecting an area-load vertex, and
    ''' otherwise selecting an item and opening a context menu.
    ''' </summary>
    Private Sub Mouse_Click(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseClick

        Dim mouseX, mouseY As Double
        Dim A, j, k As Integer
        Dim MaxNoOfStages As Integer

        ' Find max number of stages
        For A = 0 To DesignSections.GetUpperBound(0)
            ' MaxNoOfStages ends as the largest stage upper bound over all sections and is passed
            ' to Default_Footing.
            MaxNoOfStages = Max(MaxNoOfStages, DesignSections(A).Stages.GetUpperBound(0))
        Next

        ' Move mode: the clicked point becomes the new view centre, and the view is redrawn before
        ' the rest of the handler runs.
        If TrackCommand = 3 Then
            j = e.X
            k = e.Y

            MyXc = myG.Xmin + CDbl(j - MyXo) / SCLP
            MyYc = myG.Ymax - CDbl(k - MyYo) / SCLP
            DrawRoutines123()

        End If

        MouseCur.X = e.X
        MouseCur.Y = e.Y

        mouseX = myG.Xmin + CDbl(e.X - MyXo) / SCLP
        mouseY = myG.Ymax - CDbl(e.Y - MyYo) / SCLP

        ' Add-footing mode grows Footings by one slot and fills it with a default footing at the
        ' clicked X, on the current stage's surface elevation. It then replaces the footing's plan
        ' Y with the clicked Y.
        If DeepCommandManager.IsActive("PushAddFooting") Then

            Dim i As Integer

            Try
                ' If Footings is Nothing, GetUpperBound throws, and the Catch below builds the
                ' first element instead.
                i = Footings.GetUpperBound(0)
                i = i + 1

                ReDim Preserve Footings(i)

                'Add new footing at click
                Dim Y As Double 'Y elevation on stage
                Y = Y_Surface(DesignSections(nSectionCur).StageCur, mouseX, DesignSections(nSectionCur).Stages(DesignSections(nSectionCur).StageCur), DesignSections(nSectionCur).MyWall(0))
                Default_Footing(mouseX, Y, Footings(i), i, DesignSections(nSectionCur).StageCur, DesignSections(nSectionCur).Stages, DesignSections(nSectionCur).MyInfo.UnitSystem, DesignSections(nSectionCur).MyWall(0), MaxNoOfStages)
                Footings(i).y = mouseY
            Catch ex As Exception
                ' When a failure happens with an existing array, the slot just added is dropped
                ' and the click is abandoned; only a missing array falls through to creating
                ' element 0.
                If Footings IsNot Nothing Then
                    ReDim Preserve Footings(i - 1)
                    Exit Sub
                End If
                ReDim Preserve Footings(0)
                i = 0
                Dim Y As Double 'Y elevation on stage
                Y = Y_Surface(DesignSections(nSectionCur).StageCur, mouseX, DesignSections(nSectionCur).Stages(DesignSections(nSectionCur).StageCur), DesignSections(nSectionCur).MyWall(0))
                Default_Footing(mouseX, Y, Footings(i), i, DesignSections(nSectionCur).StageCur, DesignSections(nSectionCur).Stages, DesignSections(nSectionCur).MyInfo.UnitSystem, DesignSections(nSectionCur).MyWall(0), MaxNoOfStages)
                Footings(i).y = mouseY
            End Try
            Try
                ' Opens the footing form in mode 0 for the new index, then ends the add-footing
                ' command so the next click behaves normally.
                Dim FRMfooting As New FRM_Footing(0, i, DesignSections(nSectionCur).MyInfo.UnitSystem, DesignSections(nSectionCur).StageCur, False, -1, -1, -1, nSectionCur)
                DeepCommandManager.ResetAllCommand()
            Catch ex As Exception
            End Try

        Else
            Try
                ' Erase acts on the selection left by the previous detection and handles only
                ' standalone footings (SEL_T = 1). The handler stops here whether or not the user
                ' confirms.
                If DeepCommandManager.IsActive("PushErase") Then
                    Select Case SEL_T
                        Case 1 'is footing
                            Dim ior As Integer = MsgBox("Are you sure you want to erase this footing?", MsgBoxStyle.YesNo, "DEEP: Erase Item?")
                            If ior = vbYes Then
                                EraseFooting(Footings, SEL_N, DesignSections(nSectionCur).Stages, DesignSections(nSectionCur).MyWall(0), DesignSections(nSectionCur).StageCur)
                            End If
                            Exit Sub
                    End Select
                End If
            Catch ex As Exception
            End Try

            Try
                ' Area-load mode: each click appends the cursor position from the last mouse move
                ' as a polygon vertex, and the Enter handler in MTXT_COMMAND_KD turns the points
                ' into a surcharge.
                If DeepCommandManager.IsActive("PushAddUniformAreaLoad") Then

                    ' The first vertex of a polygon switches on UseClickedXY.
                    If MyClickIs = 0 Then
                        UseClickedXY = True
                    End If

                    ' When MyClickIs is back at 0 after a finished polygon, ReDim Preserve to
                    ' index 0 cuts the arrays down to one slot, which discards the old vertices.
                    ReDim Preserve MyClickedX(MyClickIs)
                    ReDim Preserve MyClickedY(MyClickIs)

                    MyClickedX(MyClickIs) = Xcur
                    MyClickedY(MyClickIs) = Ycur

                    MyClickIs += 1

                    ' Marks the section for a bitmap refresh so the growing polygon is shown.
                    DesignSections(Me.nSectionCur).UpdateBitmapsNow = True

                    Exit Sub
                End If
            Catch ex As Exception

            End Try

            Try
                ' Default mode: selects the item under the cursor. A double click or right click
                ' on an item opens RightMenu, and a right click on empty space opens CTNM_Right.
                DetectPlan_MouseDown(DesignSections(nSectionCur).StageCur, mouseX, mouseY, Buildings, DesignSections(nSectionCur).ProjectInfo, SEL_T, SEL_N, SEL_i, Sel_j, True, nSectionCur)

                ' Erase mode suppresses the item menu.
                If SEL_T >= 0 And DeepCommandManager.IsActive("PushErase") = False Then
                    If e.Clicks = 2 Or e.Button = Windows.Forms.MouseButtons.Right Then
                        RightMenu.Show(Me, MouseCur)
                    End If
                End If

                If SEL_T < 0 And e.Button = Windows.Forms.MouseButtons.Right Then
                    CTNM_Right.Show(Me, MouseCur)
                End If
            Catch ex As Exception
            End Try

        End If
    End Sub

    ''' <summary>
    ''' Tracks the cursor for the coordinate readout and command previews, and pans while the middle
    ''' button is held. Otherwise it names the object under the cursor and starts a drag when the
    ''' left button is held over a selection.
    ''' </summary>
    Private Sub Me_Move(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseMove

        Dim BldgNo, BldgFoot As Integer
        Dim i, j As Integer
        Dim MyIsOK As Boolean
        Dim P As String
        Dim LastObject As String = "______"
        Dim tempStr As String = " "
        ' Keeps keyboard focus in the command box, so Enter reaches MTXT_COMMAND_KD while the
        ' mouse is over the plan.
        MTXT_Command.Focus()

        Dim mouseX, mouseY As Double
        mouseX = myG.Xmin + CDbl(e.X - MyXo) / SCLP
        mouseY = myG.Ymax - CDbl(e.Y - MyYo) / SCLP
        ' Stored for the area-load clicks and the footing preview, which read these values rather
        ' than the event coordinates.
        Xcur = mouseX
        Ycur = mouseY

        ' Coordinates are rounded to two decimals, so 10.456 shows as 10.46.
        tempStr = "X, Y: " & Round(mouseX, 2) & ", " & Round(mouseY, 2)

        TXT_XYCoord.Text = tempStr

        ' Panning: dX and dY are the plan distance between the MouseDown anchor and the current
        ' cursor. With InitialX 20 and the cursor at 18, dX = 2, so Xmin, Xmax and the centre all
        ' move by 2 units.
        If e.Button = Windows.Forms.MouseButtons.Middle Then
            Dim x2 As Double = myG.Xmin
            Dim y2 As Double
            Dim dX As Double
            Dim Y3, dY As Double
            dX = InitialX - mouseX
            myG.Xmin += dX
            myG.Xmax += dX

            x2 = myG.Ymax
            y2 = DesignSections(nSectionCur).MyInfo.Bottom

            dY = InitialY - mouseY

            WhatCalledMe = "1: FormMain_New.vb . Me.MouseRollerDrag"

            Dim j1, k1 As Integer

            j1 = e.X
            k1 = e.Y

            MyXc = MyXc + dX
            MyYc = MyYc + dY

            DrawRoutines123()

        Else
            ' Hover readout: building footings are tested before standalone footings, and items
            ' inactive in the current stage are skipped. The first hit jumps to a222, so it wins.
            Try
                Try

                    Dim nNo As Integer = Buildings.GetUpperBound(0)
                    Dim IsIn As Boolean

                    For i = 0 To nNo
                        If Buildings(i).IsActive(DesignSections(nSectionCur).StageCur) Then
                            IsIn = DetectPlan_BuildingFootings(DesignSections(nSectionCur).StageCur, mouseX, mouseY, Buildings(i), BldgNo, BldgFoot)
                            If IsIn Then
                                LastObject = "Bldg: " & Buildings(i).Name & ", Footing: " & Buildings(i).Foot(BldgNo, BldgFoot).Name
                                GoTo a222
                            End If
                        End If
                    Next i
                Catch ex As Exception
                    LastObject = "______"
                End Try

                Try

                    ' If Footings is Nothing this throws and the error is swallowed, which leaves
                    ' the placeholder text in the readout.
                    Dim nNo As Integer = Footings.GetUpperBound(0)
                    Dim IsIn As Boolean

                    For i = 0 To nNo
                        If Footings(i).IsActive(DesignSections(nSectionCur).StageCur) Then
                            IsIn = DetectPlan_Footing(Footings(i), mouseX, mouseY, DesignSections(nSectionCur).StageCur)
                            If IsIn Then
                                LastObject = "Footing :" & i & ", Name: " & Footings(i).Name
                                GoTo a222
                            End If
                        End If
                    Next i

                Catch ex As Exception

                End Try
            Catch ex As Exception
            End Try
a222:

            Try
                TLS_ItemTrack.Text = LastObject
            Catch ex As Exception
            End Try

            ' A left-button move over a selected item starts a drag. The picture-box marker
            ' follows the cursor in pixels, and MouseUp applies the drop.
            If SEL_T >= 0 And e.Button = Windows.Forms.MouseButtons.Left Then
                Object_Dragging = True
                PictureBox1.Visible = True
                Object_X = mouseX
                Object_Y = mouseY
                PictureBox1.Left = e.X
                PictureBox1.Top = e.Y
            End If

        End If

    End Sub

    ''' <summary>
    ''' A double click re-runs detection at the clicked point and opens the item menu when something
    ''' is hit.
    ''' </summary>
    Private Sub Me_MouseDown(ByVal Sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseDoubleClick
        MouseCur.X = e.X
        MouseCur.Y = e.Y
        Dim a, b As Double

        a = myG.Xmin + CDbl(e.X - MyXo) / SCLP
        b = myG.Ymax - CDbl(e.Y - MyYo) / SCLP

        Try
            DetectPlan_MouseDown(DesignSections(nSectionCur).StageCur, a, b, Buildings, DesignSections(nSectionCur).ProjectInfo, SEL_T, SEL_N, SEL_i, Sel_j, True, nSectionCur)
            If SEL_T >= 0 Then RightMenu.Show(Me, MouseCur)

        Catch ex As Exception
            '*** Error can occur if this Sub is called from main menu

        End Try

    End Sub

    ''' <summary>
    ''' Toggles the drawing of labels; ShowLetters is passed twice to the plan routines, so it
    ''' drives both label options at once.
    ''' </summary>
    Private Sub TSB_Letters_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TSB_Letters.Click

        If TSB_Letters.Checked Then
            ShowLetters = False
            TSB_Letters.Checked = False
        Else
            ShowLetters = True
            TSB_Letters.Checked = True
        End If

        Try
            DrawRoutines123()
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Activates the selected building footing for the current stage and clears ShortVersion on its
    ''' building; any other selection kind does nothing.
    ''' </summary>
    Private Sub R_ACT_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles R_ACT.Click
        Dim A, B As Double

        Object_Dragging = False

        Select Case SEL_T
            Case -1
                '*** idiot proofing
            Case 0  'is a footing

                Try
                    Buildings(SEL_N).Foot(SEL_i, Sel_j).IsActive(DesignSections(nSectionCur).StageCur) = True
                    Buildings(SEL_N).ShortVersion = False

                Catch ex As Exception
                End Try


            Case 1 'is an equipment

        End Select

    End Sub
    ''' <summary>
    ''' Mirror of R_ACT_Click that deactivates the selected building footing for the current stage.
    ''' </summary>
    Private Sub R_DEACT_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles R_DEACT.Click
        Dim A, B As Double

        Object_Dragging = False

        Select Case SEL_T
            Case -1
                '*** idiot proofing
            Case 0  'is a footing

                Try
                    Buildings(SEL_N).Foot(SEL_i, Sel_j).IsActive(DesignSections(nSectionCur).StageCur) = False
                    Buildings(SEL_N).ShortVersion = False
                Catch ex As Exception
                End Try

            Case 1 'is an equipment

        End Select

    End Sub
    ''' <summary>
    ''' Opens the edit form for the item at the point where the context menu was opened. It re-runs
    ''' detection at MouseCur, so the selection matches that point rather than any later mouse
    ''' movement.
    ''' </summary>
    Private Sub R_EDIT_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles R_EDIT.Click
        Dim A, B As Double

        Try

            A = myG.Xmin + CDbl(MouseCur.X - MyXo) / SCLP
            B = myG.Ymax - CDbl(MouseCur.Y - MyYo) / SCLP

            Object_Dragging = False
            DetectPlan_MouseDown(DesignSections(nSectionCur).StageCur, A, B, Buildings, DesignSections(nSectionCur).ProjectInfo, SEL_T, SEL_N, SEL_i, Sel_j, False, nSectionCur)

            Select Case SEL_T
                Case 0 ' is a footing
                    Dim frmG As FRM_Footing
                    Try
                        ' Mode 1 with True and the building, row and column indices edits a
                        ' building footing; the form is disposed as soon as its constructor
                        ' returns.
                        frmG = New FRM_Footing(1, 0, GeneralInfo.UnitSystem, DesignSections(nSectionCur).StageCur, True, SEL_N, SEL_i, Sel_j, nSectionCur)
                        frmG.Dispose()
                    Catch ex As Exception

                    End Try

                Case 1 'is a footing
                    ' A negative index means no standalone footing was found.
                    If SEL_N < 0 Then Exit Sub

                    Dim frm As New FRM_Footing(1, SEL_N, GeneralInfo.UnitSystem, DesignSections(nSectionCur).StageCur, False, -1, -1, -1, nSectionCur)
                    Try
                        frm.Dispose()
                    Catch ex As Exception
                    End Try

            End Select

        Catch ex As Exception

        End Try

    End Sub
    Private Sub CTNM_Copy_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles CTNM_Copy.Click
        Dim i, j As Integer

        Dim Width As Integer = Me.Width
        Dim Height As Integer = Me.Height

        ' Renders the stage shown, with the screen's plot area, into a separate bitmap of the full
        ' control size, so the copy does not depend on what is on screen.
        Dim image As New Bitmap(Width, Height)
        Dim Gx As Graphics = Graphics.FromImage(image)

        Try
            Gx.Clear(Color.White)
            ' Uses the same centre, scale and plot size as the screen, so the copy matches the
            ' current zoom and pan.
            If Not IsProjectPlan Then
                DrawPlan(Gx, myG, iStage, DesignSections(nSectionCur).MyWall(0), _
                    Buildings, Footings, DesignSections(nSectionCur).Stages(iStage), DesignSections(nSectionCur).Water(0), _
                    DesignSections(nSectionCur).Supports, _
                    MyXc, MyYc, SCLP, SCL, DesignSections(nSectionCur).ProjectInfo, MyXo, MyYo, MyWidth, MyHeight, ShowLetters, ShowLetters, DesignSections(nSectionCur))
            Else
                Draw_ProjectPlan(Gx, iStage, WallPerimeters, DesignSections, Footings, Buildings, GeneralInfo, myG, MyHeight, MyWidth, MyXo, MyYo, MyXc, MyYc, SCLP, ShowLetters, ShowLetters)
            End If

            ' With copy set to True, the data stays on the clipboard after the application exits.
            Clipboard.SetDataObject(image, True)
            Gx.Dispose()
            image.Dispose()

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

    End Sub
    ''' <summary>
    ''' Prints a single page; PrintDRplan draws it through the PrintPage event.
    ''' </summary>
    Private Sub TLR_Print_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles TLR_Print.Click
        Try
            Dim Doc As New System.Drawing.Printing.PrintDocument
            AddHandler Doc.PrintPage, AddressOf PrintDRplan
            Doc.Print()
            Doc.Dispose()
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Draws the project header at 60,60 and the plan below it in a fixed box 600 wide and 800
    ''' high, starting at 60,220. It uses the screen's current centre and scale.
    ''' </summary>
    Private Sub PrintDRplan(ByVal sender As Object, ByVal ev As System.Drawing.Printing.PrintPageEventArgs)

        Dim myGx As New MODgraphs.GraphSetting
        Dim i As New Integer
        Dim globe As MODgraphs.GraphSetting

        i = 0
        ' GlobalXY is saved here and written back after drawing, so any change the drawing
        ' routines make to it while printing does not persist.
        globe = DesignSections(nSectionCur).GlobalXY

        Dim g1 As Graphics = ev.Graphics
        Try
            PrintHeader(DesignSections(nSectionCur).ProjectInfo, 60, 60, ev, 1)
            If Not IsProjectPlan Then
                DrawPlan(g1, myG, iStage, DesignSections(nSectionCur).MyWall(0), _
                 Buildings, Footings, DesignSections(nSectionCur).Stages(iStage), DesignSections(nSectionCur).Water(0), _
                     DesignSections(nSectionCur).Supports, _
                MyXc, MyYc, SCLP, SCL, DesignSections(nSectionCur).ProjectInfo, 60, 220, 600, 800, ShowLetters, ShowLetters, DesignSections(nSectionCur))
            Else
                ' Draw_ProjectPlan takes height before width, so 800 and 600 match the 600 by 800
                ' box given to DrawPlan.
                Draw_ProjectPlan(g1, iStage, WallPerimeters, DesignSections, Footings, Buildings, GeneralInfo, myG, 800, 600, 60, 220, MyXc, MyYc, SCLP, ShowLetters, ShowLetters)
            End If

        Catch ex As Exception

        End Try

        DesignSections(nSectionCur).GlobalXY = globe
    End Sub

    ''' <summary>
    ''' Completes a drag by moving the selected building footing or standalone footing to the
    ''' release point, then clears the drag state. When results exist it asks first, because moving
    ''' resets them.
    ''' </summary>
    Private Sub FRM_DrawPlan_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles MyBase.MouseUp
        Dim defPatern As String
        Dim i, j As Integer
        Dim IorR, c, d As Double
        MouseCur.X = e.X
        MouseCur.Y = e.Y
        Dim mouseX, mouseY As Double
        mouseX = myG.Xmin + CDbl(e.X - MyXo) / SCLP
        mouseY = myG.Ymax - CDbl(e.Y - MyYo) / SCLP

        Try
            If Object_Dragging = True Then
                Select Case SEL_T
                    Case 0 'is a building footing

                        ' Old position, compared after the move to tell whether the footing
                        ' actually changed place.
                        c = Buildings(SEL_N).Foot(SEL_i, Sel_j).x
                        d = Buildings(SEL_N).Foot(SEL_i, Sel_j).y

                        ' Answering No leaves the footing where it was; the drag state is cleared after
                        ' the Select.
                        If IsCalculated Then
                            defPatern = "This action will reset all calculation results." & vbNewLine
                            defPatern += "Do you want to proceed?"
                            Beep()
                            i = MsgBox(defPatern, MsgBoxStyle.YesNo, "DEEP: WARNING")
                            If i <> vbYes Then Exit Select
                            IsCalculated = False
                            ResetCalculated(DesignSections(nSectionCur).Stages, 0, True)
                            Buildings(SEL_N).Foot(SEL_i, Sel_j).x = mouseX
                            Buildings(SEL_N).Foot(SEL_i, Sel_j).y = mouseY
                        End If
                        ' Reached when no results exist or after the user confirms the reset.
                        Buildings(SEL_N).Foot(SEL_i, Sel_j).x = mouseX
                        Buildings(SEL_N).Foot(SEL_i, Sel_j).y = mouseY
                        Buildings(SEL_N).ShortVersion = False

                        ' Only a real change of position triggers the geometry update and the
                        ' load-recalculation prompt; a release at the same point skips both.
                        If c <> Buildings(SEL_N).Foot(SEL_i, Sel_j).x Or d <> Buildings(SEL_N).Foot(SEL_i, Sel_j).y Then

                            Try
                                MoveBuilding_Footing(Buildings(SEL_N), SEL_i, Sel_j)
                            Catch ex As Exception
                            End Try

                            Try
                                defPatern = "Building footing moved. Building loads should be recalculated." & vbNewLine
                                defPatern = defPatern & "Do you want to recalculate building loads (recommended)?" & vbNewLine
                                defPatern = defPatern & "Current footing load of " & Round(Buildings(SEL_N).Foot(SEL_i, Sel_j).P(DesignSections(nSectionCur).StageCur), 2) & " will be changed."
                                i = MsgBox(defPatern, MsgBoxStyle.YesNo, "DEEP: Recalculate building loads")
                                If i = vbYes Then

                                    Dim nStage As Integer
                                    Try
                                        Dim YesReset As Boolean = True
                                        ' All stages are reset first, then recalculated in order,
                                        ' with YesReset true for stage 0 and false for every later
                                        ' stage. The building matrix is regenerated once, after
                                        ' all stages.
                                        For nStage = 0 To DesignSections(nSectionCur).Stages.GetUpperBound(0)
                                            Reset_BuildingLoads(Buildings(SEL_N), nStage)
                                        Next
                                        For nStage = 0 To DesignSections(nSectionCur).Stages.GetUpperBound(0)
                                            If nStage > 0 Then YesReset = False
                                            CALC_BuildingLoads(Buildings(SEL_N), nStage, YesReset, DesignSections(nSectionCur).ProjectInfo)
                                        Next
                                        GenerateBuildingMat(Buildings(SEL_N), True)
                                    Catch ex As Exception
                                        nStage = nStage
                                    End Try

                                End If

                            Catch ex As Exception
                            End Try

                        End If

                    ' A standalone footing takes the release point as its new x and y, after the
                    ' same reset confirmation.
                    Case 1 'is a footing

                        If IsCalculated Then
                            defPatern = "This action will reset all calculation results." & vbNewLine
                            defPatern += "Do you want to proceed?"
                            Beep()
                            i = MsgBox(defPatern, MsgBoxStyle.YesNo, "DEEP: WARNING")
                            If i <> vbYes Then Exit Select
                            IsCalculated = False
                            ResetCalculated(DesignSections(nSectionCur).Stages, 0, True)
                        End If

                        Footings(SEL_N).x = mouseX
                        Footings(SEL_N).y = mouseY

                End Select
                ' Runs after either case, including when the user declined, so the next mouse move
                ' starts with no selection.
                Object_Dragging = False
                PictureBox1.Visible = False
                SEL_T = -1

            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Builds a 75 by 75 marker, a red disc crossed by two white diagonals, and draws it with white
    ''' as the colour key. As a result, both its background and the two lines come out transparent.
    ''' </summary>
    Private Sub Drag_OnPaint(ByRef g1 As Graphics)

        '*** tank for now
        Dim bmp As New Bitmap(75, 75)
        Dim g As Graphics = Graphics.FromImage(bmp)
        g.Clear(Color.White)
        g.FillEllipse(New SolidBrush(Color.Red), 0, 0, bmp.Width, bmp.Width)
        g.DrawLine(New Pen(Color.White), 0, 0, bmp.Width, bmp.Width)
        g.DrawLine(New Pen(Color.White), bmp.Width, 0, 0, bmp.Width)
        g.Dispose()

        Dim imageAttr As New ImageAttributes
        imageAttr.SetColorKey(Color.White, Color.White)
        Dim rect As New Rectangle(0, 0, bmp.Width, bmp.Height)
        g1.DrawImage(bmp, rect, 0, 0, bmp.Width, bmp.Height, GraphicsUnit.Pixel, imageAttr)



    End Sub

    ''' <summary>
    ''' A negative index, meaning no tab is selected, is ignored. Invalidate queues a Paint, which
    ''' redraws the chosen stage.
    ''' </summary>
    Public Sub TBStages_IndexChanged(sender As Object, e As EventArgs) Handles _
        TBC_Stages.TabIndexChanged, TBC_Stages.SelectedIndexChanged
        Try
            Dim i As Integer = TBC_Stages.SelectedIndex
            If i < 0 Then
                'DO NOTHING
            Else
                iStage = i
                Me.Invalidate()
            End If
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Draws the preview for the current command: the ghost footing while adding footings, or the
    ''' clicked polygon while collecting area-load points.
    ''' </summary>
    Private Sub DrawTemporaryItems(ByRef g As Graphics, ByRef DS As DesignSection, ByRef MyN As Integer, MyG As GraphSetting, ByRef Xo As Integer, ByRef Yo As Integer, ByRef SCLLOAD As Double, ByRef SCLlineLOAD As Double)

        If DeepCommandManager.IsActive("PushAddFooting") Then
            Try
                TempFootingLoad_DrawPlan(g, DS, MyN, MyG, Xo, Yo, SCLlineLOAD)
            Catch ex As Exception
                ' If drawing the preview throws, the preview footing is rebuilt so that a later
                ' paint can draw it.
                TempFooting_Redim()
            End Try

        Else
            If DeepCommandManager.IsActive("PushAddUniformAreaLoad") Then
                DrawExcavate(g, MyClickedX, MyClickedY, MyN, MyXo, MyYo, MyG,
                             DesignSections(nSectionCur).MyInfo, DesignSections(nSectionCur), Color.Black)

            End If

        End If

    End Sub

    ''' <summary>
    ''' Rebuilds the preview footing as a default footing at the cursor X, on stage 0's first
    ''' surface elevation. Its number is the next index after the existing Footings, or 0 when there
    ''' are none.
    ''' </summary>
    Private Sub TempFooting_Redim()
        Dim MaxNoOfStages As Integer = DesignSections(nSectionCur).Stages.GetUpperBound(0)
        Dim W1, FootCount As Integer
        Dim Y As Double
        Dim i As Integer = DesignSections(nSectionCur).MyWall.GetUpperBound(0)

        Try
            FootCount = Footings.GetUpperBound(0)
        Catch ex As Exception
            FootCount = -1
        End Try

        FootCount = FootCount + 1

        Y = DesignSections(nSectionCur).Stages(0).SurfaceL(0).Y

        ' Without a right wall, the left-side stages and the first wall are used.
        If DesignSections(nSectionCur).UseRightWall = False Then
            Default_Footing(Xcur, Y, tempFooting, FootCount, 0, DesignSections(nSectionCur).Stages, _
                    GeneralInfo.UnitSystem, DesignSections(nSectionCur).MyWall(0), _
                    DesignSections(nSectionCur).Stages.GetUpperBound(0))
            Exit Sub
        End If

        ' With a right wall, the last wall's X splits the plan. Points at or left of it use Stages
        ' and MyWall(0); points to its right use StagesR and MyWall(1).
        If Xcur <= DesignSections(nSectionCur).MyWall(i).X Then
            '**** we are drawing on the LHS

            Default_Footing(Xcur, Y, tempFooting, FootCount, 0, DesignSections(nSectionCur).Stages, _
                     GeneralInfo.UnitSystem, DesignSections(nSectionCur).MyWall(0), _
                    DesignSections(nSectionCur).Stages.GetUpperBound(0))
            Exit Sub
        Else
            '**** we are drawing on the RHS
            Default_Footing(Xcur, Y, tempFooting, FootCount, 0, DesignSections(nSectionCur).StagesR, _
                     GeneralInfo.UnitSystem, DesignSections(nSectionCur).MyWall(1), _
                    DesignSections(nSectionCur).Stages.GetUpperBound(0))
            Exit Sub
        End If

    End Sub

    ''' <summary>
    ''' Moves the preview footing to the cursor and draws it in light grey at the graph's X scale.
    ''' </summary>
    Private Sub TempFootingLoad_DrawPlan(ByRef g As Graphics, ByRef DS As DesignSection, ByRef MyN As Integer, MyG As GraphSetting, ByRef Xo As Integer, ByRef Yo As Integer, ByRef SCLLOAD As Double)
        'SketchFooting cursor and show load
        tempFooting.x = Xcur
        tempFooting.y = Ycur
        DrawPlan_Footing(g, tempFooting, Color.LightGray, MyN, MyG, Xo, Yo, MyG.ScaleX, False, False, GeneralInfo)
    End Sub

    ''' <summary>
    ''' Handles keys in the command box. With the area-load command active, Enter turns the
    ''' collected vertices into a new uniform area surcharge on the current stage and ends the
    ''' command.
    ''' </summary>
    Public Sub MTXT_COMMAND_KD(sender As Object, ex As KeyEventArgs) Handles MTXT_Command.KeyDown

        Dim KC As Keys 'Keys cr
        Dim G1 As Graphics

        KC = ex.KeyData
        Dim KV As Integer
        Dim i, j As Integer
        Dim P, cr As String
        Dim LRF As Boolean

        Dim LoadMag As Double
        Dim LoadX, LoadY As Double
        Dim AreaNo As Integer

        Dim BldgNo As Integer
        Dim FootNo, MaxNoOfStages As Integer

        Dim MyPatern As String
        Dim M As System.Windows.Forms.MouseEventArgs
        Dim k As Integer

        For i = 0 To DesignSections.GetUpperBound(0)
            MaxNoOfStages = Max(MaxNoOfStages, DesignSections(i).Stages.GetUpperBound(0))
        Next

        cr = MTXT_Command.Text.ToUpper
        KV = ex.KeyValue

        k = DesignSections(nSectionCur).StageCur ' cSection has the current active stage

        Try
            ' Key code 46 is Delete; with an empty command line, the key is ignored.
            If KV = 46 And cr = "" Then Exit Sub 'delete line last
        Catch ex11 As Exception
        End Try

        If KV = 13 Then 'Enter key
            If DeepCommandManager.IsActive("PushAddUniformAreaLoad") Then

                If MyClickedX Is Nothing Then
                    j = -1
                Else
                    j = MyClickedX.GetUpperBound(0)
                End If

                ' j is the last vertex index, so j > 0 needs at least two clicked points; with
                ' fewer, the command ends without creating a surcharge.
                If j > 0 Then
                    ' A new surcharge is appended first and then shaped from the clicked points;
                    ' its index is the array's new upper bound.
                    UniformAreaSurcharge_Add(UniformAreaSurcharges, 0, New Double(0) {}, -20.0, 20.0)
                    Dim MyNewArea As Integer = UniformAreaSurcharges.GetUpperBound(0)
                    UniformAreaSurcharges(MyNewArea).GenerateFromPoints(DesignSections(Me.nSectionCur), _
                                                                           k, _
                                                                           Me.MyClickedX, _
                                                                           Me.MyClickedY, _
                                                                           1)

                    UpdateGenTreeNow = True
                    ' Opens the surcharge editor on the new entry and asks the general tree to
                    ' refresh its area-surcharge branch.
                    Dim frmEdit As New FRM_AreaSurcharge(MyNewArea, MyNewArea)

                    UpdateTreeItem = eTreeUpdate.General_AreaSurcharges
                    UpdateGenTreeNow = True
                End If

                ' Reset in every case, so the next area-load click starts a new polygon.
                MyClickIs = 0
                DeepCommandManager.ResetAllCommand()
                Me.Parent.Invalidate()
            End If
        End If

    End Sub

End Class
