Partial Public Class FormMainNew

    ''' <summary>
    ''' Kind of the item under the mouse (CurrentItemType). The first eleven values are the item
    ''' codes of Handle_ItemContextCommand (MOD_DetectItems.ItemContextCommands.vb): 0 point load/surcharge,
    ''' 1 vehicle, 2 area surcharge, 3 soil nail, 4 wall element, 5 wall, 6 nail facing, 7 soil
    ''' reinforcement, 8 moment load, 9 MSE wall, 10 prescribed; the line items follow.
    ''' </summary>
    Private Enum UniqueObjectType As Integer
        PointLoad = 0
        Vehicle = 1
        AreaSurcharge = 2
        SoilNail = 3
        Welement = 4
        Wall = 5
        SoilnailFacing = 6
        SoilReinforcement = 7
        MomentLoad = 8
        MSEwall = 9
        Prescribed = 10
        SurfaceLayerLine = 11
        CustomSurface = 12
        PPline = 13
    End Enum

    ''' <summary>
    ''' Model-tree groups for UpdateTreeItem. Water levels belong to the design section, so a
    ''' water change rebuilds the design-section group (0).
    ''' </summary>
    Private Enum UniqueTreeNodeText As Integer
        Water = 0
    End Enum

    ''' <summary>Last key typed in the command box: KeyC the key value, KeyD the key data.</summary>
    Private Structure KeyState
        Public KeyC As Integer
        Public KeyD As Keys
    End Structure

    Private Key As KeyState

    ''' <summary>
    ''' Mouse button pressed on the drawing. The right button opens the context menu of the item
    ''' under the mouse. The left button with a drawing command active enters the point under the
    ''' mouse as if its coordinates were typed in the command box, so clicks and typed
    ''' coordinates go through the same placement code. Called with e = Nothing for the Delete
    ''' key: the context menu of the item under the mouse is opened.
    ''' </summary>
    Private Sub Me_MouseDown(ByVal sender As Object, ByVal e As MouseEventArgs) Handles Me.MouseDown
        If e Is Nothing Then
            If UserIsPressingDeleteB Then
                UserIsPressingDeleteB = False
                ButtonIsLeft = False
                ButtonIsRight = True
                Dim bFoundD As Boolean
                Try
                    DetectMouseIsOver(nSectionCur, bFoundD)
                Catch ex As Exception
                End Try
                ButtonIsRight = False
            End If
            Exit Sub
        End If

        MouseCur = e.Location
        ButtonIsLeft = (e.Button = MouseButtons.Left)
        ButtonIsRight = (e.Button = MouseButtons.Right)

        If ButtonIsRight Then
            Dim bFound As Boolean
            Try
                DetectMouseIsOver(nSectionCur, bFound)
            Catch ex As Exception
            End Try
            Exit Sub
        End If

        If ButtonIsLeft And DeepCommandManager.IsDrawButtonPushed() And Not DeepCommandManager.IsActive("PushSelect") Then
            ' Same order as typing and pressing Enter in the command box: KeyDown places the point,
            ' KeyPress then sees an empty box (so the point is used once) and only takes the slope
            ' centre from the cursor. Footings and buildings read "x z y": the click is at y = 0.
            MTXT_Command.Text = Xcur.ToString(Globalization.CultureInfo.InvariantCulture) & " " & Zcur.ToString(Globalization.CultureInfo.InvariantCulture)
            If DeepCommandManager.IsActive("PushAddFooting") Or DeepCommandManager.IsActive("PushAddBuilding") Then MTXT_Command.Text &= " 0"
            MTXT_COMMAND_KD(MTXT_Command, New KeyEventArgs(Keys.Enter))
            MTXT_Command.Text = ""
            Key_Press(MTXT_Command, New KeyPressEventArgs(ChrW(Keys.Enter)))
        End If
    End Sub

    ''' <summary>Rebuilds the click regions of the items drawn in this view for stage MyN.</summary>
    Private Sub UpdateMyDetectionPaths(ByRef MyXo As Integer, ByRef MyZo As Integer, ByRef MyN As Integer, ByRef g As Graphics, ByRef MySCLLOAD As Double,
                                       ByRef MylimYmin As Double, ByRef MylimYmax As Double, ByRef MyFont As Font, ByRef MyFontC As Font, ByRef MySCLlineLoad As Double)
        Dim nParent As Integer = GetMyDSparent(DesignSections, nSectionCur)
        UpdateDetectionPaths(DesignSections(nParent), nSectionCur, DesignSections(nSectionCur).GlobalXY, MyXo, MyZo, MyN, g, MySCLLOAD,
                             MylimYmin, MylimYmax, MyFont, MyFontC, MySCLlineLoad, DesignSections(nSectionCur).MyInfo)
    End Sub

    ''' <summary>
    ''' Draws the support being placed (fixity or spring, set up by TempSupport_AddFirstPoint)
    ''' at the cursor, half transparent, before it is added to the section.
    ''' </summary>
    Private Sub DrawTemporaryItems(ByRef g As Graphics, ByRef DS As DesignSection, ByRef MyN As Integer, ByRef MyG As GraphSetting, ByRef MyXo As Integer, ByRef MyZo As Integer,
                                   ByRef MySCLLOAD As Double, ByRef MySCLlineLoad As Double)
        If DeepCommandManager.IsActive("PushAddFixity") Or DeepCommandManager.IsActive("PushAddSpring") Then
            If ClickIs <= 0 And TempSupport.wL IsNot Nothing Then
                DrawSupport(g, TempSupport, MyG, DS.MyInfo, MyXo, MyZo, MySCLLOAD, MyN, True, 50, False, 0, MyFontSmall, DS)
            End If
        End If
    End Sub

    ''' <summary>
    ''' Sets up the temporary support of type SupportType (4 fixity, 5 spring) at the cursor with
    ''' the defaults a new one gets (AddNewFixity / AddNewSpring), for drawing while it is placed.
    ''' </summary>
    Private Sub TempSupport_AddFirstPoint(ByRef DS As DesignSection, ByRef MyN As Integer, ByVal FirstSupport As Boolean, ByVal KeepCurrent As Boolean,
                                          ByVal EA As Integer, ByVal SupportType As Integer)
        If KeepCurrent And TempSupport.wL IsNot Nothing And TempSupport.Type = SupportType Then
            TempSupport.X = Xcur
            TempSupport.Z = Zcur
            Exit Sub
        End If
        Dim Temp(-1) As Support
        Select Case SupportType
            Case 4
                AddNewFixity(Temp, FirstSupport, Xcur, Zcur, nSectionCur, MyN)
            Case 5
                AddNewSpring(Temp, FirstSupport, Xcur, Zcur, EA, nSectionCur, MyN)
            Case Else
                Exit Sub
        End Select
        TempSupport = Temp(0)
    End Sub

    ''' <summary>
    ''' After a wall of section nDS was changed from the drawing (e.g. its type in the wall dialog):
    ''' results that no longer match are reset, the stages are re-checked against the walls and the
    ''' surface loads follow the surface again. CalledFrom is kept for the debugging trace.
    ''' </summary>
    Private Sub ExamineResultConditionsAndItems(ByRef nDS As Integer, ByRef nWall As Integer, ByRef nStage As Integer, ByVal CalledFrom As String)
        WhatCalledMe = CalledFrom
        Dim AnyCalculated As Boolean = DesignSections(nDS).IsCalculated
        For i As Integer = 0 To DesignSections(nDS).Stages.GetUpperBound(0)
            If DesignSections(nDS).Stages(i).IsCalculated Then AnyCalculated = True
        Next
        If AnyCalculated Then ResetCalculated(DesignSections(nDS).Stages, 0, True)
        Try
            Recheck_Stages(DesignSections(nDS).Stages, DesignSections(nDS).MyWall, DesignSections(nDS).ProjectInfo, DesignSections(nDS))
        Catch ex As Exception
        End Try
        Try
            AdjustSurfaceLoads(DesignSections(nDS))
        Catch ex As Exception
        End Try
        DesignSections(nDS).UpdateBitmapsNow = True
        DesignSections(nDS).UpdateDetectionPathsNow = True
    End Sub

    ''' <summary>
    ''' Rubber-band line of the active drawing command: from the last point entered (ClickedX/Y)
    ''' to the cursor, in the pixel frame of MyG with origin (MyXo, MyZo).
    ''' </summary>
    Private Sub TempLineDraw(ByRef g As Graphics, ByRef MyG As GraphSetting, ByRef MyXo As Integer, ByRef MyZo As Integer, ByRef MyPen As Pen)
        If ClickedX Is Nothing Or ClickedY Is Nothing Then Exit Sub
        Dim n As Integer = Math.Min(ClickIs - 1, Math.Min(ClickedX.GetUpperBound(0), ClickedY.GetUpperBound(0)))
        If n < 0 Then Exit Sub
        Dim x1 As Single = CSng(MyXo + (ClickedX(n) - MyG.Xmin) * MyG.ScaleX)
        Dim y1 As Single = CSng(MyZo + (MyG.Ymax - ClickedY(n)) * MyG.ScaleY)
        Dim x2 As Single = CSng(MyXo + (Xcur - MyG.Xmin) * MyG.ScaleX)
        Dim y2 As Single = CSng(MyZo + (MyG.Ymax - Zcur) * MyG.ScaleY)
        g.DrawLine(MyPen, x1, y1, x2, y2)
    End Sub

End Class
