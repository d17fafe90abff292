' Shows one design section's plan (or the whole project plan) on a double-buffered form and lets
' the user pick, drag, add, erase, activate and edit footings on it. Mouse pixels are turned into
' plan coordinates by inverting the drawing offset (MyXo, MyYo), the scale SCLP and the limits in
' myG. A selection is found through DetectPlan_MouseDown, which fills SEL_T, SEL_N, SEL_i and
' Sel_j. The mouse, menu and drop handlers then act on that selection. Every zoom, pan, stage-tab
' or label change ends in DrawRoutines123, which redraws the plan for iStage.
Imports NORNETO.ModMain
Imports NORNETO.MODgraphs
Imports NORNETO.MOD_Buildings
Imports NORNETO.MOD_Footings
Imports NORNETO.MODtext
Imports NORNETO.MODmathstring
Imports NORNETO.MOD_Draw2DPlan
Imports System.Runtime.InteropServices
Imports System.Drawing.Graphics
Imports System.Drawing.PrintingPermissionAttribute
Imports NORNETO.MODprojectInfo

Public Class FRM_DrawPlan

#Region "Declaration"
    ''' <summary>
    ''' Passed on to DrawPlan with SCLP; the shown code itself never changes it.
    ''' </summary>
    Dim SCL As Double
    ''' <summary>
    ''' Pixels per plan unit, used both for drawing and for every pixel-to-plan conversion in this
    ''' form; zoom handlers multiply or divide it.
    ''' </summary>
    Dim SCLP As Double
    Dim SCL1 As Double '-SCL-plans
    Dim myG As GraphSetting
    ''' <summary>
    ''' Pixel offset of the plot area from the form's left and top edges; subtracted from mouse
    ''' positions before dividing by SCLP.
    ''' </summary>
    Dim MyXo As Integer = 60
    Dim MyYo As Integer = 60
    ''' <summary>
    ''' Right and bottom margins; with MyXo and MyYo they are taken off the form size to get the
    ''' plot width and height.
    ''' </summary>
    Dim MyXsp As Integer = 40
    Dim MyYsp As Integer = 40
    ''' <summary>
    ''' Plan coordinates of the view centre; set from the first wall at start-up and moved by a
    ''' click in move mode.
    ''' </summary>
    Dim MyXc As Double
    Dim MyYc As Double
    Dim MyWidth As Integer
    Dim MyHeight As Integer

    ''' <summary>
    ''' Last zoom or pan command: 1 zoom in, 2 zoom out, 3 move mode, -1 move mode off; only the
    ''' value 3 changes behaviour (in Mouse_Click).
    ''' </summary>
    Dim TrackCommand As Integer
    Dim MouseCur As Point
    Dim ShowLetters As Boolean = True

    ''' <summary>
    ''' Current selection as filled by DetectPlan_MouseDown: SEL_T is -1 for nothing, 0 for a
    ''' building footing Buildings(SEL_N).Foot(SEL_i, Sel_j), and 1 for a stand-alone footing
    ''' Footings(SEL_N).
    ''' </summary>
    Dim SEL_T As Integer
    Dim SEL_N As Integer
    Dim SEL_i As Integer
    Dim Sel_j As Integer
    Dim Sel_Act As Integer

    Dim currentContext As BufferedGraphicsContext
    ''' <summary>
    ''' True between a left-button move over a selected item and the MouseUp that drops it; while
    ''' true, MouseDown skips detection.
    ''' </summary>
    Dim Object_Dragging As Boolean = False
    Dim Object_X, Object_Y As Integer
    Dim nSectionCur As Integer
    ''' <summary>
    ''' Stage index shown by the tabs and used for drawing; the click, edit and drop handlers use
    ''' DesignSections(nSectionCur).StageCur instead.
    ''' </summary>
    Dim iStage As Integer
    Dim IsProjectPlan As Boolean
#End Region

#Region "Section Drawing Form Creation"

    ''' <summary>
    ''' Builds no plan. It records the form and the items of both context menus under the XML node
    ''' that AddControlFormToXml returns, so nSectionCur and the graph settings stay unset.
    ''' </summary>
    Public Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement)
        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        InitFormLocale()
        Dim mynode As Xml.XmlElement = AddControlFormToXml(Me, xDoc, node)
        ' Only top-level items are enumerated here; any nested sub-items are left to
        ' RecurseToolMenuItemItemXml.
        For Each item As ToolStripMenuItem In CTNM_Right.Items
            RecurseToolMenuItemItemXml(item, xDoc, mynode)
        Next
        For Each item As ToolStripMenuItem In RightMenu.Items
            RecurseToolMenuItemItemXml(item, xDoc, mynode)
        Next

    End Sub
    'OPENS FORM AS A BUILDING PLAN
    Public Sub New(ByVal nSectionCur1 As Integer, ByVal IsProjectPlan1 As Boolean)
        Dim nStagesCurrent As Integer
        Dim Item As Integer
        ' This call is required by the Windows Form Designer.
        InitializeComponent()
        InitFormLocale()
        nSectionCur = nSectionCur1
        IsProjectPlan = IsProjectPlan1

        ' Centres the view at the horizontal middle of the section's first wall, level with that
        ' wall's Y.
        MyXc = DesignSections(nSectionCur).MyWall(0).X + DesignSections(nSectionCur).MyWall(0).W / 2
        MyYc = DesignSections(nSectionCur).MyWall(0).Y
        ' SCL1 keeps a copy of the starting scale; zooming changes only SCLP.
        SCLP = 10 '- Default plan scale for drawing dimensions
        SCL1 = SCLP
        'AUTO SET THE GRAPH SETTINGS
        myG.MinorGridPenY = New System.Drawing.Pen(System.Drawing.Color.Black)
        myG.MajorGridPenY = New System.Drawing.Pen(System.Drawing.Color.Black)
        myG.MinorGridPenX = New System.Drawing.Pen(System.Drawing.Color.Black)
        myG.MajorGridPenX = New System.Drawing.Pen(System.Drawing.Color.Black)
        myG.XaxisPen = New System.Drawing.Pen(System.Drawing.Color.Black)
        myG.YaxisPen = New System.Drawing.Pen(System.Drawing.Color.Black)

        myG.TickSizeX = 10
        myG.TickSizeXmin = 5
        myG.TickSizeY = 10
        myG.TickSizeYmin = 5

        myG.UseMajorTickX = True
        myG.UseMajorTickY = True
        ' Screen Y grows downward, so the Y axis is reversed; this matches the Ymax - (pixel
        ' offset) / SCLP conversion used in the mouse handlers.
        myG.ReverseY = True
        iStage = DesignSections(nSectionCur).StageCur
        ' One tab is added per stage. Tab k is labelled "Stage k+1" and maps to stage index k,
        ' because TBStages_IndexChanged copies the tab index straight into iStage.
        nStagesCurrent = DesignSections(nSectionCur).Stages.GetUpperBound(0)
        ' A project plan spans all sections, so the tab count comes from the largest stage count
        ' across the project rather than from this section.
        If (IsProjectPlan) Then nStagesCurrent = GEN3D_MaxNoOfStages()
        For Item = 1 To nStagesCurrent
            TBC_Stages.TabPages.Add("Stage " & Item)
        Next
        ' Selecting the tab raises SelectedIndexChanged, which sets iStage again and invalidates
        ' the form.
        TBC_Stages.SelectedIndex = iStage
    End Sub


#End Region

#Region "DETECT MOUSE POSITION TO SEE IF ITEM IS FOUND"
    Private Sub FRM_DrawPlan_MouseDown(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDown
        ' Pixel to plan conversion. For example, with Xmin 0, MyXo 60 and SCLP 10, a click at
        ' pixel X 160 gives (160 - 60) / 10 = 10. With Ymax 50, pixel Y 110 gives 50 - (110 - 60)
        ' / 10 = 45.
        Dim MyX As Double = myG.Xmin + (e.X - MyXo) / SCLP
        Dim MyY As Double = myG.Ymax - (e.Y - MyYo) / SCLP
        Try
            ' Detection runs only on a fresh left press, so SEL_T is still set when the later
            ' MouseClick handler runs an erase.
            If Object_Dragging = False And e.Button = Windows.Forms.MouseButtons.Left Then
                ' Detection here uses the displayed stage iStage and passes False as the tenth
                ' argument, whereas the click and double-click handlers pass True.
                DetectPlan_MouseDown(iStage, MyX, MyY, Buildings, DesignSections(nSectionCur).ProjectInfo, SEL_T, SEL_N, SEL_i, Sel_j, False, nSectionCur)
                If SEL_T >= 0 Then
                End If
            End If
        Catch ex As Exception
        End Try


    End Sub
    ''' <summary>
    ''' Every repaint, including those from Invalidate after a stage-tab change, redraws the whole
    ''' plan through the back buffer.
    ''' </summary>
    Private Sub FRM_DrawPlan_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Me.Paint
        DrawRoutines123()
    End Sub
    Private Sub TLB_Zoom_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

        TrackCommand = 1
        ' Each button press multiplies the scale by 1.25, so 10 becomes 12.5 and then 15.625; the
        ' view centre stays where it is.
        SCLP = SCLP * 1.25
        DrawRoutines123()
    End Sub
#End Region

#Region "DRAWING ROUTINES"
    ''' <summary>
    ''' Draws the full plan into an off-screen buffer sized to the form's display rectangle, then
    ''' copies it to the screen in one step, so partly drawn frames are not seen.
    ''' </summary>
    Private Sub DrawRoutines123()
        ' Width and height left for the plot after the origin offsets and margins; DrawPlan and
        ' Draw_ProjectPlan receive them as the plot size.
        MyWidth = Me.Width - MyXo - MyXsp
        MyHeight = Me.Height - MyYo - MyYsp
        currentContext = BufferedGraphicsManager.Current
        Dim formG As Graphics = Me.CreateGraphics
        Dim g1 As BufferedGraphics = currentContext.Allocate(formG, Me.DisplayRectangle)
        Dim G As Graphics = g1.Graphics
        G.Clear(Color.White)
        ' A section plan draws one section's wall, stages, water and supports for iStage. A
        ' project plan draws all sections, wall perimeters, footings and buildings together.
        If Not IsProjectPlan Then
            ' Drawing errors are swallowed, so a failed draw leaves a white or partial buffer
            ' instead of an error dialog.
            Try
                DrawPlan(G, myG, iStage, DesignSections(nSectionCur).MyWall(0),
                         Buildings, Footings, DesignSections(nSectionCur).Stages(iStage),
                         DesignSections(nSectionCur).Water(0), DesignSections(nSectionCur).Supports, MyXc, MyYc, SCLP, SCL,
                         DesignSections(nSectionCur).ProjectInfo, MyXo, MyYo, MyWidth, MyHeight, ShowLetters, ShowLetters, DesignSections(nSectionCur))
            Catch ex As Exception
            End Try
        Else
            Try
                Draw_ProjectPlan(G, iStage, WallPerimeters, DesignSections, Footings, Buildings, GeneralInfo, myG,
                                 MyHeight, MyWidth, MyXo, MyYo, MyXc, MyYc, SCLP, ShowLetters, ShowLetters)
            Catch ex As Exception
            End Try
        End If

        ' The buffer is rendered both to the graphics it was allocated for and to a new form
        ' graphics object, which is then disposed.
        g1.Render()
        Dim renderG As Graphics = Me.CreateGraphics
        g1.Render(renderG)
        renderG.Dispose()
        ' All three graphics objects are disposed on each call because a new buffer is allocated
        ' every time.
        g1.Dispose()
        formG.Dispose()
    End Sub
#End Region

#Region "MOUSE MANIPULATION ROUTINES"
    Private Sub TLB_Zoom_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TLB_ZoomIn.Click
        TrackCommand = 1
        SCLP = SCLP * 1.25
        DrawRoutines123()
    End Sub

    Private Sub BTN_ZoomOut_Click_1(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TLB_ZoomOut.Click
        TrackCommand = 2
        ' Dividing by the same factor undoes one zoom-in exactly, for example 12.5 / 1.25 = 10.
        SCLP = SCLP / 1.25
        DrawRoutines123()

    End Sub

    Private Sub TLB_Move_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TLB_Move.Click
        ' Toggles move mode. While checked, a click re-centres the view on the clicked point.
        If (TLB_Move.Checked = False) Then
            TLB_Move.Checked = True
            TrackCommand = 3
        Else
            TLB_Move.Checked = False
            TrackCommand = -1
        End If
    End Sub

    Public Sub Me_MouseRoller(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseWheel
        Dim mmy As Integer, mml As Integer
        Dim ma As Double
        Try
            mmy = e.Delta
            ' Only the sign of the wheel delta counts: one notch steps the scale by 10%, whatever
            ' the notch size.
            If (mmy > 0) Then
                TrackCommand = 1 '- ZOOM IN
                SCLP = SCLP * 1.1
                DrawRoutines123()
            ElseIf (mmy < 0) Then
                TrackCommand = 2 '- ZOOM OUT
                SCLP = SCLP / 1.1
                DrawRoutines123()
            End If
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Handles a completed click in three ways: a re-centre in move mode, then adding a footing
    ''' when PushAddFooting is set, or else an erase and the context menus.
    ''' </summary>
    Private Sub Mouse_Click(ByVal sender As System.Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseClick
        Dim I As Integer, J As Integer
        Dim Xp, Yp As Integer
        Dim X1, Y1 As Double
        Dim MaxStages As Integer
        Dim nStagesCur As Integer
        'Find the maximum stages
        For I = 0 To DesignSections.GetUpperBound(0)
            MaxStages = Math.Max(MaxStages, DesignSections(I).Stages.GetUpperBound(0))
        Next
        If TrackCommand = 3 Then
            Xp = e.X
            Yp = e.Y
            ' The clicked plan point becomes the new view centre, so the next draw puts it in the
            ' middle.
            MyXc = myG.Xmin + (Xp - MyXo) / SCLP
            MyYc = myG.Ymax - (Yp - MyYo) / SCLP
            DrawRoutines123()
        End If

        ' Kept as the anchor for context menus and for R_EDIT_Click, which detects again at this
        ' point.
        MouseCur.X = e.X
        MouseCur.Y = e.Y
        X1 = myG.Xmin + (e.X - MyXo) / SCLP
        Y1 = myG.Ymax - (e.Y - MyYo) / SCLP

        If PushAddFooting Then
            Try

                ' Grows Footings by one and builds the new footing at the end. If Footings is
                ' Nothing, GetUpperBound throws and the Catch block creates it instead.
                nStagesCur = Footings.GetUpperBound(0)
                nStagesCur += 1
                ReDim Preserve Footings(nStagesCur)
                ' Default_Footing gets the ground surface level at the clicked X for the current
                ' stage. The footing's y is then overwritten with the clicked plan Y.
                Dim TempY As Double = Y_Surface(DesignSections(nSectionCur).StageCur, X1, DesignSections(nSectionCur).Stages(DesignSections(nSectionCur).StageCur), DesignSections(nSectionCur).MyWall(0))

                Default_Footing(X1, TempY, Footings(nStagesCur), nStagesCur, DesignSections(nSectionCur).StageCur, DesignSections(nSectionCur).Stages, DesignSections(nSectionCur).MyInfo.UnitSystem, DesignSections(nSectionCur).MyWall(0), MaxStages)
                Footings(nStagesCur).y = Y1
            Catch ex As Exception
                ' When the array existed but building the footing failed, the added slot is
                ' trimmed off and the click ends without opening the footing form.
                If Footings IsNot Nothing Then
                    ReDim Preserve Footings(nStagesCur - 1)
                    Return
                End If
                ' Reached only when Footings was Nothing: a one-element array is created and the
                ' new footing goes at index 0.
                ReDim Preserve Footings(0)
                nStagesCur = 0
                Dim TempY As Double = Y_Surface(DesignSections(nSectionCur).StageCur, X1, DesignSections(nSectionCur).Stages(DesignSections(nSectionCur).StageCur), DesignSections(nSectionCur).MyWall(0))

                Default_Footing(X1, TempY, Footings(nStagesCur), nStagesCur, DesignSections(nSectionCur).StageCur, DesignSections(nSectionCur).Stages, DesignSections(nSectionCur).MyInfo.UnitSystem, DesignSections(nSectionCur).MyWall(0), MaxStages)
                Footings(nStagesCur).y = Y1
            End Try

            Try

                ' Opens the footing form for the newly added index on the current stage; the -1
                ' arguments go with the False that marks a stand-alone footing.
                Dim myFrm As New FRM_Footing(0, nStagesCur, DesignSections(nSectionCur).MyInfo.UnitSystem, DesignSections(nSectionCur).StageCur, False, -1, -1, -1, nSectionCur)
            Catch ex As Exception

            End Try

        Else
            Try
                If PushErase Then
                    ' SEL_T here still comes from the earlier MouseDown detection, because the
                    ' detection in this handler runs only after the erase branch.
                    Select Case SEL_T
                        Case 0
                            '- Start with the buildings
                        Case 1
                            Dim Asker As Integer
                            ' Style 4 is a Yes/No box and 6 is the Yes result, so the footing is
                            ' erased only on Yes. The handler then returns and skips detection and
                            ' menus.
                            Asker = MsgBox("Are you sure you want to erase this footing?", 4, "DEEP: Erase Item?")
                            If Asker = 6 Then
                                EraseFooting(Footings, SEL_N, DesignSections(nSectionCur).Stages, DesignSections(nSectionCur).MyWall(0), DesignSections(nSectionCur).StageCur)
                            End If
                            Return

                    End Select
                End If

            Catch
            End Try
            Try

                ' Detects again at the click point on the section's current stage and refreshes
                ' the selection fields before choosing a menu.
                DetectPlan_MouseDown(DesignSections(nSectionCur).StageCur, X1, Y1, Buildings, DesignSections(nSectionCur).ProjectInfo, SEL_T, SEL_N, SEL_i, Sel_j, True, nSectionCur)
                If SEL_T >= 0 And PushErase = False Then
                    ' A hit opens the item menu on a right-click or double-click; a right-click on
                    ' empty plan opens the general menu instead.
                    If e.Clicks = 2 Or e.Button = Windows.Forms.MouseButtons.Right Then
                        RightMenu.Show(Me, MouseCur)
                    End If
                End If
                If SEL_T < 0 And e.Button = Windows.Forms.MouseButtons.Right Then
                    CTNM_Right.Show(Me, MouseCur)
                End If
            Catch
            End Try

        End If

    End Sub
    ''' <summary>
    ''' Updates the coordinate readout and the hover label on each move, and starts a drag when the
    ''' left button is held over a selected item.
    ''' </summary>
    Private Sub Me_Move(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseMove
        Dim I As Integer
        Dim L1, K1 As Integer
        Dim OK As Boolean
        Dim ItemTracking As String = "______"
        Dim IX As String = " "

        Dim X1 As Double = myG.Xmin + (e.X - MyXo) / SCLP
        Dim Y1 As Double = myG.Ymax - (e.Y - MyYo) / SCLP

        'X & Y ONLY
        IX = "X, Y: " & Math.Round(X1, 2) & ", " & Math.Round(Y1, 2)
        TXT_XYCoord.Text = IX

        Try
            Try
                ' Building footings are tested before stand-alone footings, and only those active
                ' in the current stage. The first hit jumps past the remaining loops, so it wins.
                For I = 0 To Buildings.GetUpperBound(0)
                    If Buildings(I).IsActive(DesignSections(nSectionCur).StageCur) = True Then
                        OK = DetectPlan_BuildingFootings(DesignSections(nSectionCur).StageCur, X1, Y1, Buildings(I), L1, K1)
                        If OK = True Then
                            ItemTracking = "Bldg: " & Buildings(I).Name & ", Footing: " & Buildings(I).Foot(L1, K1).Name
                            GoTo NXT_FOOTING
                        End If
                    End If
                Next
            Catch ex As Exception
                ' If scanning the buildings throws, for example when Buildings is Nothing, the
                ' label is reset and the stand-alone footings are still checked.
                ItemTracking = "______"
            End Try

            Try
                For I = 0 To Footings.GetUpperBound(0)
                    If Footings(I).IsActive(DesignSections(nSectionCur).StageCur) = True Then
                        OK = DetectPlan_Footing(Footings(I), X1, Y1, DesignSections(nSectionCur).StageCur)
                        If OK = True Then
                            ItemTracking = "Footing :" & I & ", Name: " & Footings(I).Name
                            GoTo NXT_FOOTING
                        End If
                    End If
                Next

            Catch ex As Exception
            End Try

        Catch
        End Try

NXT_FOOTING:
        Try
            TLS_ItemTrack.Text = ItemTracking
        Catch
        End Try
        ' Any move with the left button down while something is selected starts a drag and shows
        ' PictureBox1 at the cursor; the drop itself is done in FRM_DrawPlan_MouseUp.
        If SEL_T >= 0 And e.Button = Windows.Forms.MouseButtons.Left Then
            Object_Dragging = True
            PictureBox1.Visible = True
            ' Object_X and Object_Y are Integer, so the plan coordinates are rounded when stored.
            Object_X = X1
            Object_Y = Y1
            PictureBox1.Left = e.X
            PictureBox1.Top = e.Y

        End If

    End Sub
    ''' <summary>
    ''' Handles double-clicks despite its name: it detects on the current stage and opens the item
    ''' menu when something is hit.
    ''' </summary>
    Private Sub Me_MouseDown(ByVal Sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseDoubleClick
        Dim MyX, MyY As Double
        MouseCur.X = e.X
        MouseCur.Y = e.Y
        MyX = myG.Xmin + (e.X - MyXo) / SCLP
        MyY = myG.Ymax - (e.Y - MyYo) / SCLP
        Try
            DetectPlan_MouseDown(DesignSections(nSectionCur).StageCur, MyX, MyY, Buildings, DesignSections(nSectionCur).ProjectInfo, SEL_T, SEL_N, SEL_i, Sel_j, True, nSectionCur)
            If SEL_T >= 0 Then
                RightMenu.Show(Me, MouseCur)
            End If
        Catch
        End Try
    End Sub
    Private Sub TSB_Letters_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TSB_Letters.Click
        ' Flips the label setting and the button's checked state together, then redraws; the same
        ' flag is passed for both label arguments of the draw routines.
        If TSB_Letters.Checked = True Then
            ShowLetters = False
            TSB_Letters.Checked = False
        Else
            ShowLetters = True
            TSB_Letters.Checked = True
        End If
        Try
            DrawRoutines123()
        Catch
        End Try

    End Sub

    Private Sub R_ACT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles R_ACT.Click
        Dim I As Integer
        ' Picking a menu entry ends any drag in progress.
        Object_Dragging = False
        Select Case SEL_T
            Case -1
                Return
            Case 0
                '-BUILDINGS
                Try
                    ' Activation is stored per stage, so the building footing is switched on only
                    ' for the section's current stage. Clearing ShortVersion marks the building as
                    ' changed.
                    Buildings(SEL_N).Foot(SEL_i, Sel_j).IsActive(DesignSections(nSectionCur).StageCur) = True
                    Buildings(SEL_N).ShortVersion = False
                Catch
                End Try
            ' Stand-alone footings have no action here.
            Case 1
                '- FOOTINGS
        End Select

    End Sub

    Private Sub R_DEACT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles R_DEACT.Click
        Dim I As Integer
        Object_Dragging = False
        Select Case SEL_T
            Case -1
                Return
            Case 0
                '-BUILDINGS
                Try
                    Buildings(SEL_N).Foot(SEL_i, Sel_j).IsActive(DesignSections(nSectionCur).StageCur) = False
                    Buildings(SEL_N).ShortVersion = False
                Catch
                End Try
            Case 1
                '- FOOTINGS
        End Select
    End Sub

    Private Sub R_EDIT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles R_EDIT.Click
        Dim MyX As Double, MyY As Double
        ' Detection is repeated at the last stored mouse point, so the edit targets what lay under
        ' the cursor when the menu opened, not any later selection.
        Try
            MyX = myG.Xmin + (MouseCur.X - MyXo) / SCLP
            MyY = myG.Ymax - (MouseCur.Y - MyYo) / SCLP
            Object_Dragging = False
            DetectPlan_MouseDown(DesignSections(nSectionCur).StageCur, MyX, MyY, Buildings, DesignSections(nSectionCur).ProjectInfo, SEL_T, SEL_N, SEL_i, Sel_j, False, nSectionCur)
            Select Case SEL_T
                Case 0
                    Try
                        ' For a building footing, the form gets the building and footing indices
                        ' and True; the stand-alone index argument is 0.
                        Dim FRMsetFOOT As New FRM_Footing(1, 0, GeneralInfo.UnitSystem, DesignSections(nSectionCur).StageCur, True, SEL_N, SEL_i, Sel_j, nSectionCur)
                        FRMsetFOOT.Dispose()
                    Catch
                    End Try

                Case 1
                    ' A stand-alone footing is edited only when a valid index was found; the
                    ' building indices are passed as -1.
                    If SEL_N >= 0 Then
                        Dim FRMsetFOOTindex As New FRM_Footing(1, SEL_N, GeneralInfo.UnitSystem, DesignSections(nSectionCur).StageCur, False, -1, -1, -1, nSectionCur)
                        Try
                            FRMsetFOOTindex.Dispose()
                        Catch
                        End Try
                    End If
            End Select
        Catch
        End Try
    End Sub

    ''' <summary>
    ''' Draws the plan into a bitmap the size of the whole form and puts it on the clipboard; unlike
    ''' the screen draw, it uses the section's current stage.
    ''' </summary>
    Private Sub CTNM_Copy_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CTNM_Copy.Click
        Dim Screen_W As Integer, Screen_H As Integer
        Screen_W = Me.Width
        Screen_H = Me.Height
        Dim bm As New Bitmap(Screen_W, Screen_H)
        Dim g As Graphics = Graphics.FromImage(bm)
        Try
            g.Clear(Color.White)
            DrawPlan(g, myG, DesignSections(nSectionCur).StageCur, DesignSections(nSectionCur).MyWall(0),
                       Buildings, Footings, DesignSections(nSectionCur).Stages(DesignSections(nSectionCur).StageCur),
                       DesignSections(nSectionCur).Water(0), DesignSections(nSectionCur).Supports, MyXc, MyYc, SCLP, SCL, DesignSections(nSectionCur).ProjectInfo, MyXo, MyYo, Screen_W, Screen_H, ShowLetters, ShowLetters, DesignSections(nSectionCur))

            ' Passing True keeps the copied data on the clipboard after the application exits.
            Clipboard.SetDataObject(bm, True)
            g.Dispose()
            bm.Dispose()
        Catch ex As Exception
            ' Unlike most handlers here, a failure is shown to the user in full.
            MsgBox(ex.ToString)
        End Try

    End Sub

    Private Sub TLR_Print_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TLR_Print.Click
        Try
            Dim PD1 As New System.Drawing.Printing.PrintDocument
            ' Each page is drawn by PrintDRplan; it never sets HasMorePages, so the job is one
            ' page.
            AddHandler PD1.PrintPage, AddressOf Me.PrintDRplan
            PD1.Print()
            PD1.Dispose()
        Catch
        End Try
    End Sub

    Private Sub PrintDRplan(ByVal sender As Object, ByVal ev As System.Drawing.Printing.PrintPageEventArgs)
        Dim myG1 As GraphSetting
        myG1 = New GraphSetting
        Dim ShowLabels As Integer = 0
        ' GlobalXY is read before drawing and written back at the end, so any change made to it
        ' while the page is drawn does not last.
        myG1 = DesignSections(nSectionCur).GlobalXY
        Dim G As Graphics = ev.Graphics
        Try
            ' The project header is printed at 60, 60 and the plan below it at 60, 220 in a 600 by
            ' 800 area; the view centre and SCLP still come from the screen view.
            PrintHeader(DesignSections(nSectionCur).ProjectInfo, 60, 60, ev, 1)
            DrawPlan(G, myG, DesignSections(nSectionCur).StageCur, DesignSections(nSectionCur).MyWall(0),
                     Buildings, Footings, DesignSections(nSectionCur).Stages(DesignSections(nSectionCur).StageCur),
                     DesignSections(nSectionCur).Water(0), DesignSections(nSectionCur).Supports, MyXc, MyYc, SCLP, SCL, DesignSections(nSectionCur).ProjectInfo, 60, 220, 600, 800, ShowLetters, ShowLetters, DesignSections(nSectionCur))
        Catch
        End Try

        DesignSections(nSectionCur).GlobalXY = myG1
    End Sub

#End Region

#Region "DETECT MOUSE UP"
    ''' <summary>
    ''' Drops a dragged item at the release point, first asking to discard calculated results when
    ''' there are any.
    ''' </summary>
    Private Sub FRM_DrawPlan_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp
        Dim LastX As Double, DCX As Double
        Dim LastY As Double, DCY As Double
        Dim MyX As Double, MyY As Double
        Dim MyMessage As String
        Dim I As Integer
        Dim K As Integer
        MouseCur.X = e.X
        MouseCur.Y = e.Y
        MyX = myG.Xmin + (e.X - MyXo) / SCLP
        MyY = myG.Ymax - (e.Y - MyYo) / SCLP
        Try

            If Object_Dragging Then
                Select Case SEL_T
                    Case 0
                        '- Buildings
                        LastX = Buildings(SEL_N).Foot(SEL_i, Sel_j).x
                        LastY = Buildings(SEL_N).Foot(SEL_i, Sel_j).y
                        If IsCalculated Then
                            MyMessage = "This action will reset all calculation results." & vbCrLf
                            MyMessage = MyMessage & "Do you want to proceed?"
                            Beep()
                            I = MsgBox(MyMessage, 4, "DEEP: WARNING")
                            ' Choosing No returns at once; in this building branch the drag flag
                            ' and PictureBox1 are not cleared here.
                            If (I <> 6) Then 'Cancel!
                                Return
                            Else
                                IsCalculated = False
                                '- call routine to reset results
                                ResetCalculated(DesignSections(nSectionCur).Stages, 0, True)
                                Buildings(SEL_N).Foot(SEL_i, Sel_j).x = MyX
                                Buildings(SEL_N).Foot(SEL_i, Sel_j).y = MyY
                            End If
                        End If

                        Buildings(SEL_N).Foot(SEL_i, Sel_j).x = MyX
                        Buildings(SEL_N).Foot(SEL_i, Sel_j).y = MyY
                        Buildings(SEL_N).ShortVersion = False

                        ' An exact comparison: any change in either coordinate counts as a move.
                        If LastX <> Buildings(SEL_N).Foot(SEL_i, Sel_j).x Or LastY <> Buildings(SEL_N).Foot(SEL_i, Sel_j).y Then
                            Try
                                '- Move building footing
                                MoveBuilding_Footing(Buildings(SEL_N), SEL_i, Sel_j)
                            Catch ex As Exception

                            End Try
                            Try
                                '- Ask if load has to be recalculated

                                MyMessage = "Building footing moved. Building loads should be recalculated." & vbCrLf
                                MyMessage = MyMessage & "Do you want to recalculate building loads (recommended)?" & vbCrLf
                                MyMessage = MyMessage & "Current footing load of " & Math.Round(Buildings(SEL_N).Foot(SEL_i, Sel_j).P(DesignSections(nSectionCur).StageCur), 2) & " will be changed."
                                I = MsgBox(MyMessage, 4, "DEEP: Recalculate building loads")
                                If I = 6 Then
                                    Try
                                        Dim ItemAdd As Boolean = True

                                        ' All stages' building loads are reset before any are
                                        ' recalculated. The new calculation passes ItemAdd True
                                        ' only for stage 0 and False for later stages, and the
                                        ' building matrix is then rebuilt.
                                        For K = 0 To DesignSections(nSectionCur).Stages.GetUpperBound(0)
                                            Reset_BuildingLoads(Buildings(SEL_N), K)
                                        Next
                                        For K = 0 To DesignSections(nSectionCur).Stages.GetUpperBound(0)
                                            If K > 0 Then
                                                ItemAdd = False
                                            End If
                                            CALC_BuildingLoads(Buildings(SEL_N), K, ItemAdd, DesignSections(nSectionCur).ProjectInfo)
                                        Next
                                        GenerateBuildingMat(Buildings(SEL_N), True)
                                    Catch ex As Exception
                                        K = K
                                    End Try
                                End If

                            Catch ex As Exception

                            End Try
                        End If

                    Case 1
                        If IsCalculated Then
                            MyMessage = "This action will reset all calculation results." & vbCrLf
                            MyMessage = MyMessage & "Do you want to proceed?"
                            Beep()
                            I = MsgBox(MyMessage, 4, "DEEP: WARNING")
                            ' On No, the drag state is cleared and the selection dropped, leaving
                            ' the footing where it was.
                            If (I <> 6) Then 'Cancel!
                                Object_Dragging = False
                                PictureBox1.Visible = False
                                SEL_T = -1
                                Return
                            Else
                                IsCalculated = False
                                '- call routine to reset results
                                ResetCalculated(DesignSections(nSectionCur).Stages, 0, True)
                            End If
                        End If
                        '- Footings
                        Footings(SEL_N).x = MyX
                        Footings(SEL_N).y = MyY

                End Select
                ' Ends the drag and clears the selection, so the next move does not start another
                ' drag until something is detected again.
                Object_Dragging = False
                PictureBox1.Visible = False

                SEL_T = -1
            End If
        Catch
        End Try

    End Sub
#End Region

#Region "Drag and Drop Objects"
    ''' <summary>
    ''' Draws a 75 by 75 red disc crossed by two white diagonals. White is made transparent through
    ''' the colour key, so only the red quarters show and the cross appears as gaps.
    ''' </summary>
    Private Sub Drag_OnPaint(ByRef g1 As Graphics)
        '- This creates a picture of the object to be dragged and dropped
        Dim bm As New Bitmap(75, 75)
        Dim g2 As Graphics
        g2 = Graphics.FromImage(bm)
        g2.Clear(Color.White)
        g2.FillEllipse(New SolidBrush(Color.Red), 0, 0, bm.Width, bm.Width)
        g2.DrawLine(New Pen(Color.White), 0, 0, bm.Width, bm.Width)
        g2.DrawLine(New Pen(Color.White), bm.Width, 0, 0, bm.Width)
        g2.Dispose()
        '- END creating picture of the object

        '- Transparency
        Dim aattributes As New System.Drawing.Imaging.ImageAttributes()
        ' Setting both key limits to white makes exactly pure white transparent, which includes
        ' the cleared background and the diagonal lines.
        aattributes.SetColorKey(Color.White, Color.White)
        Dim r1 As New Rectangle(0, 0, bm.Width, bm.Height)
        g1.DrawImage(bm, r1, 0, 0, bm.Width, bm.Height, GraphicsUnit.Pixel, aattributes)
        '- DONE TRANSPARENCY
    End Sub
#End Region

#Region "TAB STRIP NAVIGATION"
    ''' <summary>
    ''' Switching tabs changes only the displayed stage. Invalidate raises Paint, which redraws
    ''' through DrawRoutines123; the section's StageCur is left unchanged.
    ''' </summary>
    Public Sub TBStages_IndexChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles TBC_Stages.SelectedIndexChanged, TBC_Stages.TabIndexChanged
        Try
            Dim iCur As Integer = TBC_Stages.SelectedIndex
            ' SelectedIndex is -1 when no tab is selected, so the displayed stage is kept in that
            ' case.
            If iCur >= 0 Then
                iStage = iCur
                Me.Invalidate()
            End If
        Catch
        End Try
    End Sub
#End Region

#Region "Locale and search tools"
    ''' <summary>
    ''' Localizes the form and the top-level items of both context menus, passing the form's Name
    ''' for each item.
    ''' </summary>
    Private Sub InitFormLocale()
        MOD_Localization.InitFormLocale(Me)
        For Each item As ToolStripMenuItem In CTNM_Right.Items
            MOD_Localization.InitToolMenuItem(item, Name)
        Next
        For Each item As ToolStripMenuItem In RightMenu.Items
            MOD_Localization.InitToolMenuItem(item, Name)
        Next

    End Sub
#End Region
End Class
