' Handles the design canvas's right-click menus: ground-level edits, benches and slopes, wall
' type, building activation and editing, change-command dialogs, a screen copy to the clipboard,
' and a support-reaction statistics graph. Each handler resolves the parent design section with
' GetMyDSparent and edits that section's data, while the stage always comes from
' DesignSections(nSectionCur).StageCur. The real edit is handed to an object created with New. The
' handler then re-derives dependent data in a fixed order (loads, surcharges, footings,
' groundwater, stage checks, links), sets the shared UpdateGenTreeNow, UpdateTreeItem and
' UpdateTreeAll flags, and repaints. Most follow-up steps sit in their own Try with an empty
' Catch, so one failing step does not stop the later ones.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Runtime.InteropServices

Imports Microsoft.VisualBasic.FileIO
Imports System
Imports System.Drawing.Text
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraReports.Parameters
Imports System.Drawing.Printing
Imports ZedGraph

Partial Public Class FormMainNew
    Inherits System.Windows.Forms.UserControl

#Region "Right Click Grid Context Menu"
    ''' <summary>
    ''' Sets the ground level on the right side. The rest of the handler then moves surface loads,
    ''' surcharges, footings and groundwater so they follow the new surface. Finally it rechecks
    ''' stages and links and redraws.
    ''' </summary>
    Private Sub MNU_SetRightEL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MNU_SetRightEL.Click
        '********************************************************************************************************************************
        'SET RIGHT WALL GROUND LEVEL...
        '********************************************************************************************************************************
        Dim nWall As Integer = 0

        ' Edits go to the parent section's walls, stages and loads; only the stage index is read
        ' from the current section.
        Dim nSectionParent As Integer = GetMyDSparent(DesignSections, nSectionCur)

        ' nWall becomes 1 only when a second wall exists and the cursor Xcur lies past that wall's
        ' right face (X + W). For example, with MyWall(1).X = 40 and W = 2, an Xcur of 45 gives 42
        ' < 45, so nWall = 1. The nested If keeps MyWall(1) from being read when MyWall has a
        ' single entry.
        If DesignSections(nSectionParent).UseRightWall And DesignSections(nSectionParent).MyWall.GetUpperBound(0) > 0 Then
            If DesignSections(nSectionParent).MyWall(1).X + DesignSections(nSectionParent).MyWall(1).W < Xcur Then
                nWall = 1 'SKIP RIGHT WALL... LEVEL ITS SURFACE TYPES
            End If
        End If

        ' FRM_LEVEL is built with 1 as its second argument; MenuItem5_Click passes 0 and
        ' MNU_ResetGlb_Level_Click passes 2. Only Dispose follows the construction, so any level
        ' change has to be finished when the constructor returns, because every later step reads
        ' the stages it left behind.
        Dim FRM_SETLEVELdlg As New FRM_LEVEL(DesignSections(nSectionCur).StageCur, 1, nWall, nSectionParent)
        Try
            FRM_SETLEVELdlg.Dispose()
        Catch ex As Exception

        End Try

        Dim I As Integer

        'KEEP SURFACE LINE LOADS WITH THE WALL...
        Try
            ' Surface line loads are re-placed only after the level change, because
            ' AdjustSurfaceLineLoad reads the updated Stages and StagesR.
            For I = 0 To DesignSections(nSectionParent).LineLoads.GetUpperBound(0)
                If DesignSections(nSectionParent).LineLoads(I).IsSurface Then
                    AdjustSurfaceLineLoad(DesignSections(nSectionParent).LineLoads(I), DesignSections(nSectionParent).Stages, DesignSections(nSectionParent).StagesR, DesignSections(nSectionParent).MyWall, DesignSections(nSectionParent))
                End If
            Next
        Catch ex As Exception
        End Try

        'KEEP SURFACE SURCHARGES WITH THE WALL...
        Try
            For I = 0 To DesignSections(nSectionParent).Surcharges.GetUpperBound(0)
                If DesignSections(nSectionParent).Surcharges(I).IsSurface Then
                    AdjustSurfaceSurcharge(DesignSections(nSectionParent).Surcharges(I), DesignSections(nSectionParent).Stages, DesignSections(nSectionParent).StagesR, DesignSections(nSectionParent).MyWall, DesignSections(nSectionParent))
                End If
            Next
        Catch ex As Exception
        End Try

        'ADJUST FOOTING ELEVATIONS ... KEEP FOOTING EL RELATIVE TO GROUND ON SURFACE IN SAME RELATIVE POSITION...
        Try
            ' Footings is a shared array, not a member of the section. It is still adjusted
            ' against the parent section's Stages and MyWall, and only entries flagged IsSurface
            ' are touched.
            For I = 0 To Footings.GetUpperBound(0)
                If Footings(I).IsSurface Then
                    AdjustFootingLevel(Footings(I), DesignSections(nSectionParent).Stages, DesignSections(nSectionParent).MyWall)
                End If
            Next I
        Catch ex As Exception
        End Try

        Try
            ' The left-side groundwater record is reset only when the edit was not on the far side
            ' of the right wall.
            If nWall = 0 Then
                Set_GroundWaterEL(DesignSections(nSectionParent).Water(0), 0, DesignSections(nSectionParent).Stages.GetUpperBound(0), DesignSections(nSectionParent))
            End If
        Catch ex As Exception
        End Try


        ' This block runs only when a right wall is in use and a second water record exists. The
        ' loops run to Stages' upper bound, so Water(1).Zexc, Water(1).Z and StagesR need at least
        ' that many entries. Otherwise the index error is caught and the rest of the block is
        ' skipped.
        If DesignSections(nSectionParent).UseRightWall And DesignSections(nSectionParent).Water.GetUpperBound(0) > 0 Then
            Try

                Dim I3 As Integer
                ' Water(1).Zexc is saved here so it can be put back after Set_GroundWaterEL and
                ' the syncing below. In the end only Water(1).Z and Water(0).Zexc are changed by
                ' this block.
                Dim TempZexc(DesignSections(nSectionParent).Stages.GetUpperBound(0)) As Double
                For I3 = 0 To DesignSections(nSectionParent).Stages.GetUpperBound(0)
                    TempZexc(I3) = DesignSections(nSectionParent).Water(1).Zexc(I3)
                Next

                If nWall = 1 Then
                    Set_GroundWaterEL(DesignSections(nSectionParent).Water(1), 0, DesignSections(nSectionParent).StagesR.GetUpperBound(0), DesignSections(nSectionParent))
                End If

                ' For a left-side edit, the second record's Z copies the first record's Zexc
                ' unless that StagesR entry has UseDifferentCenterWaterEL set. For a right-side
                ' edit, the copy runs the other way, from Water(1).Z into Water(0).Zexc.
                For I3 = 0 To DesignSections(nSectionParent).Stages.GetUpperBound(0)
                    If nWall = 0 Then
                        If Not (DesignSections(nSectionParent).StagesR(I3).UseDifferentCenterWaterEL) Then
                            DesignSections(nSectionParent).Water(1).Z(I3) = DesignSections(nSectionParent).Water(0).Zexc(I3)
                        End If
                    ElseIf nWall = 1 Then
                        DesignSections(nSectionParent).Water(0).Zexc(I3) = DesignSections(nSectionParent).Water(1).Z(I3)
                    End If
                Next

                For I3 = 0 To DesignSections(nSectionParent).Stages.GetUpperBound(0)
                    DesignSections(nSectionParent).Water(1).Zexc(I3) = TempZexc(I3)
                Next
            Catch ex As Exception
            End Try
        End If
        Try
            ' Stages are rechecked only after the surface, loads and water are all updated, so the
            ' check sees the final geometry.
            Recheck_Stages(DesignSections(nSectionParent).Stages, DesignSections(nSectionParent).MyWall, DesignSections(nSectionParent).ProjectInfo, DesignSections(nSectionParent))
        Catch ex As Exception
        End Try


        Dim nPoints As Integer
        Dim XN, NX As Double
        Dim J As Integer

        nPoints = DesignSections(nSectionParent).Stages(0).SurfaceR.GetUpperBound(0)
        For J = 0 To nPoints
            XN = DesignSections(nSectionParent).Stages(0).SurfaceR(J).Y
        Next J

        ' Links are re-examined from the parent section after the edit, so sections tied to it can
        ' pick up the change.
        ExamineAllLinks(nSectionParent, DesignSections)

        ' The tree flags are set before Invalidate and DrawRoutines123 so they are already in
        ' place when those run.
        UpdateGenTreeNow = True
        UpdateTreeItem = 0
        Me.ParentForm.Invalidate()
        DrawRoutines123()
    End Sub

    ''' <summary>
    ''' Sets the general ground level, always as a left-side edit (nWall = 0). After that, the same
    ''' load, surcharge and footing steps run as in MNU_SetRightEL_Click.
    ''' </summary>
    Private Sub MenuItem5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem5.Click
        '********************************************************************************************************************************
        'SET GROUND LEVEL...
        '********************************************************************************************************************************

        Dim nSectionParent As Integer = GetMyDSparent(DesignSections, nSectionCur)

        Dim nWall As Integer = 0
        nWall = 0
        Dim FRM_SETLEVELdlg As New FRM_LEVEL(DesignSections(nSectionCur).StageCur, 0, nWall, nSectionParent)
        Try
            FRM_SETLEVELdlg.Dispose()
        Catch ex As Exception

        End Try

        Dim I As Integer

        'KEEP SURFACE LINE LOADS WITH THE WALL...
        Try
            For I = 0 To DesignSections(nSectionParent).LineLoads.GetUpperBound(0)
                If DesignSections(nSectionParent).LineLoads(I).IsSurface Then
                    AdjustSurfaceLineLoad(DesignSections(nSectionParent).LineLoads(I), DesignSections(nSectionParent).Stages, DesignSections(nSectionParent).StagesR, DesignSections(nSectionParent).MyWall, DesignSections(nSectionParent))
                End If
            Next
        Catch ex As Exception
        End Try

        'KEEP SURFACE SURCHARGES WITH THE WALL...
        Try
            For I = 0 To DesignSections(nSectionParent).Surcharges.GetUpperBound(0)
                If DesignSections(nSectionParent).Surcharges(I).IsSurface Then
                    AdjustSurfaceSurcharge(DesignSections(nSectionParent).Surcharges(I), DesignSections(nSectionParent).Stages, DesignSections(nSectionParent).StagesR, DesignSections(nSectionParent).MyWall, DesignSections(nSectionParent))
                End If
            Next
        Catch ex As Exception
        End Try

        'ADJUST FOOTING ELEVATIONS ... KEEP FOOTING EL RELATIVE TO GROUND ON SURFACE IN SAME RELATIVE POSITION...
        Try
            For I = 0 To Footings.GetUpperBound(0)
                If Footings(I).IsSurface Then
                    AdjustFootingLevel(Footings(I), DesignSections(nSectionParent).Stages, DesignSections(nSectionParent).MyWall)
                End If
            Next I
        Catch ex As Exception
        End Try

        Try
            ' Unlike the right-side handler, both groundwater records are reset here whenever they
            ' exist. Water(1) is reset over StagesR's range, with no copying between the records.
            Set_GroundWaterEL(DesignSections(nSectionParent).Water(0), 0, DesignSections(nSectionParent).Stages.GetUpperBound(0), DesignSections(nSectionParent))
        Catch ex As Exception
        End Try


        If DesignSections(nSectionParent).UseRightWall And DesignSections(nSectionParent).Water.GetUpperBound(0) > 0 Then
            Try
                Set_GroundWaterEL(DesignSections(nSectionParent).Water(1), 0, DesignSections(nSectionParent).StagesR.GetUpperBound(0), DesignSections(nSectionParent))
            Catch ex As Exception
            End Try
        End If

        Dim nPoints As Integer
        Dim XN, NX As Double
        Dim J As Integer

        nPoints = DesignSections(nSectionParent).Stages(0).SurfaceR.GetUpperBound(0)
        For J = 0 To nPoints
            XN = DesignSections(nSectionParent).Stages(0).SurfaceR(J).Y
        Next J

        Try
                ' Here the stage recheck runs after the groundwater reset, while the right-side
                ' handler rechecks after its water syncing. In both handlers the recheck comes
                ' after the water update.
                Recheck_Stages(DesignSections(nSectionParent).Stages, DesignSections(nSectionParent).MyWall, DesignSections(nSectionParent).ProjectInfo, DesignSections(nSectionParent))
        Catch ex As Exception
        End Try



        ExamineAllLinks(nSectionParent, DesignSections)


        UpdateGenTreeNow = True
        UpdateTreeItem = 0
        Me.ParentForm.Invalidate()
        DrawRoutines123()
    End Sub

    ''' <summary>
    ''' Builds FRM_LEVEL with 2 as its second argument and then only redraws. No loads, surcharges,
    ''' footings or groundwater are re-placed afterwards, and the FRM_LEVEL object is not disposed
    ''' here.
    ''' </summary>
    Private Sub MNU_ResetGlb_Level_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MNU_ResetGlb_Level.Click
        '********************************************************************************************************************************
        'RESET LEVEL...
        '********************************************************************************************************************************

        Dim nSectionParent As Integer = GetMyDSparent(DesignSections, nSectionCur)

        Dim FRM_SETLEVELdlg As New FRM_LEVEL(DesignSections(nSectionCur).StageCur, 2, 0, nSectionParent)

        UpdateGenTreeNow = True
        UpdateTreeItem = 0
        Me.ParentForm.Invalidate()
        DrawRoutines123()

    End Sub

    ''' <summary>
    ''' Changes the wall type through FRM_QuickWall. Dependent items and links are re-examined only
    ''' when the dialog reports a change.
    ''' </summary>
    Private Sub MenuItem9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MenuItem9.Click

        Try
            Dim nSectionParent As Integer = GetMyDSparent(DesignSections, nSectionCur)
            Dim ChangedType As Boolean
            ' ChangedType starts False and can only become True through the constructor's
            ' argument. If the constructor throws, the follow-up checks are skipped, but the
            ' redraw below still runs.
            Dim QWallDlg As New FRM_QuickWall(nSectionParent, CurrentWall, ChangedType, False)
            If ChangedType Then 'CHANGE WALL DIALOG HAS BEEN COMPLETED... TIME TO CHECK ITEMS... FOOTINGS... ETC... MOMENT ARMS
                ' The current stage and a fixed text label are passed with the parent section and
                ' CurrentWall so dependent items are examined for this edit.
                ExamineResultConditionsAndItems(nSectionParent, CurrentWall, DesignSections(nSectionCur).StageCur, "Right click on wall")
                ExamineAllLinks(nSectionParent, DesignSections)
            End If
        Catch Err As Exception
        End Try

        UpdateGenTreeNow = True
        UpdateTreeItem = 0
        ' UpdateTreeAll is set True here, unlike the level handlers, which leave it untouched.
        UpdateTreeAll = True
        Me.ParentForm.Invalidate()
        DrawRoutines123()

    End Sub

    ''' <summary>
    ''' Adds a bench on the left side through FRM_Bench, always against the first wall (nWall = 0).
    ''' It then rechecks stages and repaints synchronously with Refresh. Unlike the level handlers,
    ''' it does not re-place loads or call DrawRoutines123.
    ''' </summary>
    Private Sub MNU_LeftBench_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MNU_LeftBench.Click
        Dim nWall As Integer = 0

        Dim nSectionParent As Integer = GetMyDSparent(DesignSections, nSectionCur)
        ' FRM_Bench's first argument is True for left-side handlers and False for right-side ones.
        ' The second argument is 2 for benches and 0 for slopes.
        Dim BenchTypeDlg As New FRM_Bench(True, 2, DesignSections(nSectionCur).StageCur, nWall, nSectionParent)
        Try
            Recheck_Stages(DesignSections(nSectionParent).Stages, DesignSections(nSectionParent).MyWall, DesignSections(nSectionParent).ProjectInfo, DesignSections(nSectionParent))
        Catch ex As Exception
        End Try
        Me.Refresh()

        UpdateGenTreeNow = True
        UpdateTreeItem = 0
        UpdateTreeAll = True
        Me.ParentForm.Invalidate()

    End Sub

    Private Sub MNU_RightBench_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MNU_RightBench.Click
        ' nWall is not initialised explicitly, so it starts at the Integer default of 0.
        Dim nWall As Integer

        Dim nSectionParent As Integer = GetMyDSparent(DesignSections, nSectionCur)
        If DesignSections(nSectionParent).UseRightWall And DesignSections(nSectionParent).MyWall.GetUpperBound(0) > 0 Then
            ' The bench side is chosen by the right wall's left face (X), while
            ' MNU_SetRightEL_Click uses X + W. So a cursor inside the wall's width counts as the
            ' far side here but not there.
            If Xcur > DesignSections(nSectionParent).MyWall(1).X Then
                nWall = 1
            End If
        End If

        Dim BenchTypeDlg As New FRM_Bench(False, 2, DesignSections(nSectionCur).StageCur, nWall, nSectionParent)
        Try
            Recheck_Stages(DesignSections(nSectionParent).Stages, DesignSections(nSectionParent).MyWall, DesignSections(nSectionParent).ProjectInfo, DesignSections(nSectionParent))
        Catch ex As Exception
        End Try
        Me.Refresh()

        UpdateGenTreeNow = True
        UpdateTreeItem = 0
        UpdateTreeAll = True
        Me.ParentForm.Invalidate()
    End Sub

    ''' <summary>
    ''' Adds a slope on the left side. It matches MNU_LeftBench_Click except for FRM_Bench's second
    ''' argument.
    ''' </summary>
    Private Sub MNU_LeftSlope_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MNU_LeftSlope.Click
        Dim nWall As Integer = 0

        Dim nSectionParent As Integer = GetMyDSparent(DesignSections, nSectionCur)
        Dim BenchTypeDlg As New FRM_Bench(True, 0, DesignSections(nSectionCur).StageCur, nWall, nSectionParent)
        Try
            Recheck_Stages(DesignSections(nSectionParent).Stages, DesignSections(nSectionParent).MyWall, DesignSections(nSectionParent).ProjectInfo, DesignSections(nSectionParent))
        Catch ex As Exception
        End Try
        Me.Refresh()

        UpdateGenTreeNow = True
        UpdateTreeItem = 0
        UpdateTreeAll = True
        Me.ParentForm.Invalidate()


    End Sub

    ''' <summary>
    ''' Adds a slope on the right side. It uses the same wall-side test as MNU_RightBench_Click.
    ''' </summary>
    Private Sub MNU_RightSlope_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MNU_RightSlope.Click
        Dim nWall As Integer

        Dim nSectionParent As Integer = GetMyDSparent(DesignSections, nSectionCur)
        If DesignSections(nSectionParent).UseRightWall And DesignSections(nSectionParent).MyWall.GetUpperBound(0) > 0 Then
            If Xcur > DesignSections(nSectionParent).MyWall(1).X Then
                nWall = 1
            End If
        End If

        Dim BenchTypeDlg As New FRM_Bench(False, 0, DesignSections(nSectionCur).StageCur, nWall, nSectionParent)
        Try
            Recheck_Stages(DesignSections(nSectionParent).Stages, DesignSections(nSectionParent).MyWall, DesignSections(nSectionParent).ProjectInfo, DesignSections(nSectionParent))
        Catch ex As Exception
        End Try

        Me.Refresh()

        UpdateGenTreeNow = True
        UpdateTreeItem = 0
        UpdateTreeAll = True
        Me.ParentForm.Invalidate()
    End Sub

    ''' <summary>
    ''' Marks CurrentBuilding active for the current stage only, since IsActive is indexed per
    ''' stage. All design sections are then reset so every section sees the change, and the control
    ''' is repainted.
    ''' </summary>
    Private Sub BLDG_ACT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BLDG_ACT.Click

        Try

            Buildings(CurrentBuilding).IsActive(DesignSections(nSectionCur).StageCur) = True

            ResetALLDesignSections(DesignSections)
            Dim replyPaint As PaintEventArgs
            Me.InvokePaint(Me, replyPaint)
            BuildingMenu.Hide()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Mirrors BLDG_ACT_Click, but clears the stage flag and hides the menu before repainting
    ''' instead of after.
    ''' </summary>
    Private Sub BLDG_DEACT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BLDG_DEACT.Click

        Try

            Buildings(CurrentBuilding).IsActive(DesignSections(nSectionCur).StageCur) = False

            ResetALLDesignSections(DesignSections)
            BuildingMenu.Hide()
            Dim replyPaint As PaintEventArgs
            Me.InvokePaint(Me, replyPaint)
        Catch ex As Exception

        End Try

    End Sub

    Private Sub BLDG_EDIT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles BLDG_EDIT.Click
        Try
            ' The edit runs only when a building is selected and the Buildings array has at least
            ' one entry. Otherwise the handler returns before any flag or repaint changes.
            If CurrentBuilding >= 0 And Buildings.GetUpperBound(0) >= 0 Then
            Else
                Exit Sub
            End If

            Dim nSectionParent As Integer = GetMyDSparent(DesignSections, nSectionCur)
            Dim BuildingDlg As New FRM_BuildingWiz(CurrentBuilding, False, 0, 0, nSectionParent)
            UpdateGenTreeNow = True
            UpdateTreeAll = False
            ' UpdateTreeItem is set to 8 with UpdateTreeAll False, while the other handlers use 0.
            UpdateTreeItem = 8
            Try
                BuildingMenu.Hide()
                BuildingDlg.Dispose()
            Catch Err As Exception
            End Try
        Catch ex As Exception
        End Try
        Dim replyPaint As PaintEventArgs
        ' The repaint sits outside the outer Try, so it still runs when the building dialog step
        ' throws.
        Try
            Me.InvokePaint(Me, replyPaint)
        Catch ex As Exception

        End Try

        Me.Parent.Invalidate()

    End Sub

    ''' <summary>
    ''' Renders the current section's current stage into an off-screen bitmap and puts it on the
    ''' clipboard.
    ''' </summary>
    Private Sub MNU_CopyScreen_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MNU_CopyScreen.Click

        Dim SWidth As Integer = Me.Width
        ' The height is the control height minus ZoGen plus 100.
        Dim SHeight As Integer = Me.Height - ZoGen + 100

        Dim ScreenBMP As New Bitmap(SWidth, SHeight)
        Dim ScreenImage As Graphics = Graphics.FromImage(ScreenBMP)

        Try
            ' A new Bitmap starts fully transparent, so it is cleared to white to give the copied
            ' image an opaque background.
            ScreenImage.Clear(Color.White)

            Dim nSectionParent As Integer = GetMyDSparent(DesignSections, nSectionCur)
            ' Drawing uses nSectionCur rather than the parent index. It draws into SWidth - 60 of
            ' width, with 60 also passed beside XoGen.
            UpdateExcavationStages(
                                           DesignSections(nSectionCur), ScreenImage, SWidth - 60, SHeight,
                                           DesignSections(nSectionCur).Stages(DesignSections(nSectionCur).StageCur), DesignSections(nSectionCur).MyInfo, DesignSections(nSectionCur).GlobalXY, DesignSections(nSectionCur).StageCur, XoGen, 60, Show_InfoOnSide, False, True, DrawMyResults, nSectionCur
                                   )
            ' Passing True asks the clipboard to keep the image after the application exits.
            Clipboard.SetDataObject(ScreenBMP, True)

            ScreenImage.Dispose()
            ScreenBMP.Dispose()

        Catch Err As Exception
            ' Any drawing or clipboard error is shown to the user as the exception text.
            MsgBox(Err.ToString)
        End Try
    End Sub

#End Region
#Region "Right Click Menu Change ANY Command changes to other DS"

    ''' <summary>
    ''' Each handler in this region creates FRM_ChangeCommand for the parent section and current
    ''' stage with -2 as its last argument. The handlers differ only in the first argument: 0, 4, 3,
    ''' 8, 9 or 10.
    ''' </summary>
    Private Sub MNU_Change_Any_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles MNU_Change_Any.Click
        Dim nSectionParent As Integer = GetMyDSparent(DesignSections, nSectionCur)
        Dim GotChangedAddAnyDlg As New FRM_ChangeCommand(0, nSectionParent, DesignSections(nSectionCur).StageCur, -2)
        Me.Invalidate()

        UpdateGenTreeNow = True
        UpdateTreeItem = 0
        UpdateTreeAll = True
        Me.ParentForm.Invalidate()
    End Sub

    Private Sub MNU_Change_FR_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MNU_Change_FR.Click
        Dim nSectionParent As Integer = GetMyDSparent(DesignSections, nSectionCur)
        Dim GotChangedAddFrDlg As New FRM_ChangeCommand(4, nSectionParent, DesignSections(nSectionCur).StageCur, -2)
        Me.Invalidate()

        UpdateGenTreeNow = True
        UpdateTreeItem = 0
        UpdateTreeAll = True
        Me.ParentForm.Invalidate()
    End Sub

    Private Sub MNU_Change_c_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MNU_Change_c.Click
        Dim nSectionParent As Integer = GetMyDSparent(DesignSections, nSectionCur)
        Dim GotChangedAddCDlg As New FRM_ChangeCommand(3, nSectionParent, DesignSections(nSectionCur).StageCur, -2)
        Me.Invalidate()

        UpdateGenTreeNow = True
        UpdateTreeItem = 0
        UpdateTreeAll = True
        Me.ParentForm.Invalidate()
    End Sub

    Private Sub MNU_Change_Su_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MNU_Change_Su.Click
        Dim nSectionParent As Integer = GetMyDSparent(DesignSections, nSectionCur)
        Dim GotChangedAddNewDlg As New FRM_ChangeCommand(8, nSectionParent, DesignSections(nSectionCur).StageCur, -2)
        Me.Invalidate()

        UpdateGenTreeNow = True
        UpdateTreeItem = 0
        UpdateTreeAll = True
        Me.ParentForm.Invalidate()
    End Sub

    Private Sub MNU_Change_Eu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MNU_Change_Eu.Click
        Dim nSectionParent As Integer = GetMyDSparent(DesignSections, nSectionCur)
        Dim GotChangedAddSuDlg As New FRM_ChangeCommand(9, nSectionParent, DesignSections(nSectionCur).StageCur, -2)
        Me.Invalidate()

        UpdateGenTreeNow = True
        UpdateTreeItem = 0
        UpdateTreeAll = True
        Me.ParentForm.Invalidate()
    End Sub

    Private Sub MNU_Change_Kwu_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MNU_Change_Kwu.Click
        Dim nSectionParent As Integer = GetMyDSparent(DesignSections, nSectionCur)
        Dim GotChangedAddkwuDlg As New FRM_ChangeCommand(10, nSectionParent, DesignSections(nSectionCur).StageCur, -2)
        Me.Invalidate()

        UpdateGenTreeNow = True
        UpdateTreeItem = 0
        UpdateTreeAll = True
        Me.ParentForm.Invalidate()
    End Sub

#End Region
#Region "Support Menu Show Results Record Dialog"

    Private Sub MNU_Rstat_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MNU_Rstat.Click
    End Sub

    ''' <summary>
    ''' MNU_Rstat is shown only after a calculation and only when the current section has STAT_Use
    ''' set. In every other case it is hidden.
    ''' </summary>
    Private Sub MNU_Supp_Show(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SupportMenu.Popup
        If IsCalculated Then
            If DesignSections(nSectionCur).STAT_Use Then
                Me.MNU_Rstat.Visible = True
            Else
                Me.MNU_Rstat.Visible = False
            End If
        Else
            Me.MNU_Rstat.Visible = False
        End If
    End Sub


    ''' <summary>
    ''' Builds a per-iteration envelope of the current support's reaction magnitude and opens it as
    ''' a statistics graph. It returns early if nothing is calculated or the parent section has
    ''' STAT_Use off.
    ''' </summary>
    Private Sub MNU_Rstat_ALL_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MNU_Rstat_ALL.Click
        If Not (IsCalculated) Then
            Exit Sub
        End If
        Dim nSectionParent As Integer = GetMyDSparent(DesignSections, nSectionCur)
        If Not (DesignSections(nSectionParent).STAT_Use) Then
            Exit Sub
        End If

        Dim I As Integer
        Dim nIterations As Integer = DesignSections(nSectionParent).STAT_nITER
        ' The iteration count actually used is the upper bound of the first stage's STAT array,
        ' replacing STAT_nITER.
        nIterations = DesignSections(nSectionParent).Stages(0).STAT.GetUpperBound(0)
        Dim ITERcount As Integer = -1

        Dim StageCount As Integer
        ' ITERs starts with nIterations + 1 zeroed slots. This is one slot per iteration for the
        ' non-spring case below.
        Dim ITERs(nIterations) As Double

        Dim ss_label As String = "Support " & CurrentSupport & ": All Stages Max. Support Reaction"
        Dim ss_base As Double = DesignSections(nSectionParent).Supports(CurrentSupport).S
        ' UnitSystem 1 appends k/ft and 2 appends kN/m; any other value leaves the label without
        ' units.
        Select Case DesignSections(nSectionParent).ProjectInfo.UnitSystem
            Case 1 '"English"
                ss_label = ss_label & " (k/ft)"
            Case 2 '"Metric"
                ss_label = ss_label & " (kN/m)"
        End Select

        Dim StageIterCount As Integer = -1
        Dim FailCount As Integer = 0

        ' With springs, each active stage's non-failed iteration gets its own slot. The first
        ' ReDim Preserve shrinks ITERs to a single slot and later ones grow it by one. For
        ' example, two active stages with three iterations each and one failure give five values.
        ' If every iteration fails, the original zeroed array is passed on.
        If DesignSections(nSectionParent).Stages(0).UseSprings Then 'SPRINGS FAILED UNLINK SUPPORTS AND CONSIDER EACH ITER A NEW JOB...
            For StageCount = 0 To DesignSections(nSectionParent).Stages.GetUpperBound(0) Step 1
                If DesignSections(nSectionParent).Supports(CurrentSupport).IsActive(StageCount) Then
                    For I = 0 To nIterations Step 1
                        If Not (DesignSections(nSectionCur).Stages(StageCount).STAT(I).SpringHasFailed) Then

                            StageIterCount = StageIterCount + 1
                            ReDim Preserve ITERs(StageIterCount)
                            ' Each slot holds the larger of |Rmax| and |Rmin| for the current
                            ' support. Because the values are magnitudes, comparing against the
                            ' initial 0 is harmless.
                            ITERs(StageIterCount) = Math.Max(Math.Abs(DesignSections(nSectionCur).Stages(StageCount).STAT(I).Rmax(CurrentSupport)), ITERs(StageIterCount))
                            ITERs(StageIterCount) = Math.Max(Math.Abs(DesignSections(nSectionCur).Stages(StageCount).STAT(I).Rmin(CurrentSupport)), ITERs(StageIterCount))
                        Else
                            ' Failures are counted only in stage 0, and only if the support is
                            ' active there.
                            If StageCount = 0 Then
                                FailCount = FailCount + 1
                            End If
                        End If
                    Next
                End If
            Next
            If FailCount > 0 Then
                ' The percentage is measured against stage 0's iteration count. One failure in
                ' three iterations gives Math.Round(100 / 3, 1) = 33.3.
                ss_label = ss_label & vbCrLf & " Note: " & Math.Round((FailCount * 100) / (nIterations + 1), 1) & " %Model Failure, Results Not Included"
            End If

        Else
            ' Without springs, ITERs(I) becomes the envelope over all stages for iteration I, and
            ' support activity is not checked. For example, stage reactions (12, -15) and (10, -8)
            ' give ITERs(I) = 15.
            For StageCount = 0 To DesignSections(nSectionCur).Stages.GetUpperBound(0)
                For I = 0 To nIterations

                    ITERs(I) = Math.Max(Math.Abs(DesignSections(nSectionCur).Stages(StageCount).STAT(I).Rmax(CurrentSupport)), ITERs(I))
                    ITERs(I) = Math.Max(Math.Abs(DesignSections(nSectionCur).Stages(StageCount).STAT(I).Rmin(CurrentSupport)), ITERs(I))

                Next
            Next
        End If

        Dim HaveConfParameters As Boolean = False
        Dim HaveConfResults As Boolean = False
        Dim nSupport As Integer
        Dim ConfRMax As Double
        Dim ConfRMin As Double
        nSupport = CurrentSupport
        ' ConfRMax collects the largest |Rmax| over the stages. ConfRMin is seeded from stage 0
        ' and keeps the most negative signed Rmin.
        For StageCount = 0 To DesignSections(nSectionCur).Stages.GetUpperBound(0)
            ConfRMax = Math.Max(ConfRMax, Math.Abs(DesignSections(nSectionCur).Stages(StageCount).STAT_ConfidenceParameters.Rmax(nSupport)))
            ConfRMin = If(StageCount = 0, DesignSections(nSectionCur).Stages(StageCount).STAT_ConfidenceParameters.Rmin(nSupport), Math.Min(ConfRMin, DesignSections(nSectionCur).Stages(StageCount).STAT_ConfidenceParameters.Rmin(nSupport)))
        Next
        ' Confidence parameters count as available when the current stage's confidence run did not
        ' report a spring failure. HaveConfResults is never set, so it stays False.
        If Not (DesignSections(nSectionCur).Stages(DesignSections(nSectionCur).StageCur).STAT_ConfidenceParameters.SpringHasFailed) Then
            HaveConfParameters = True
        End If
        ' ConfRMax becomes the larger magnitude, while ConfRMin stays signed. For example, a stage
        ' Rmax of 20 and Rmin of -30 give ConfRMax 30 and ConfRMin -30.
        ConfRMax = Math.Max(Math.Abs(ConfRMax), Math.Abs(ConfRMin))

        ' The graph receives the unit system of the current section and the collected values,
        ' together with the label and confidence bounds.
        Dim RMainStatGraphMenu_Dlg As New FRM_StatisticsGraph(1, DesignSections(nSectionCur).ProjectInfo.UnitSystem, ITERs, 5, 12, ss_label, ConfRMin, ConfRMax, HaveConfResults, HaveConfParameters)

        Try

            ' The graph is opened with Show rather than a modal call, so the handler returns while
            ' it stays open. Any error from Show is ignored.
            RMainStatGraphMenu_Dlg.Show()
        Catch Err As Exception

        End Try

    End Sub

#End Region


End Class
