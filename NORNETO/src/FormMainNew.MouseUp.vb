' Ends a mouse drag by moving the selected item of the parent design section to the cursor. The
' handler reads the selection globals SEL_T (item kind), SEL_i (item index) and SEL_j (handle or
' point), the cursor position Xcur/Zcur and the drag start Object_X/Object_Z. It writes the new
' position into footings, ground surface points, supports, line, moment or prescribed loads,
' surcharges, water tables or the boring. Most moves are held inside limits such as neighbouring
' surface points, a wall's horizontal span or a wall's active top and bottom for the current
' stage. Existing results are reset after confirmation, links are re-examined after a change, and
' the drawing is refreshed when a drag was in progress.
Partial Public Class FormMainNew
  Inherits System.Windows.Forms.UserControl

  ''' <summary>
  ''' Runs only while the PushSelect command is active and an item is selected. The stage index
  ''' comes from the current section nSectionCur, but every edit goes to the parent section
  ''' DesignSections(iparent) found by GetMyDSparent.
  ''' </summary>
  Public Sub Me_MouseUp(ByVal sender As Object, ByVal e As System.Windows.Forms.MouseEventArgs) Handles Me.MouseUp


    Dim i, iw, iwc, j As Integer
    Dim iStage As Integer = DesignSections(nSectionCur).StageCur
    Dim IsDifferent As Boolean
    Dim iparent As Integer = GetMyDSparent(DesignSections, iparent)
    ' Set before the command check, so it is recorded even when the handler returns at once.
    WhatCalledMe = "1: FormMain_New.vb . Me.MouseUp"
    If Not DeepCommandManager.IsActive("PushSelect") Then Return

    Try
      Dim message As String
      message = "Moving this item will reset all calculation results." + vbCrLf
      message += "Do you want to proceed?"
      ' SEL_T is -1 when nothing is selected; every path through this block ends by setting it
      ' back to -1, except when an exception is caught.
      If SEL_T >= 0 Then


        If IsCalculated Then
          ' MsgBox returns 1 for OK. On cancel the drag is dropped: selection and dragging flags
          ' are cleared and nothing is moved or redrawn. On OK the parent's stage results are
          ' reset before any item moves.
          Dim retCancel As Integer = MsgBox(message.ToString, MsgBoxStyle.OkCancel, "Trench: Warning Results will be reset.")
          If retCancel <> 1 Then 'Cancel
            SEL_T = -1
            Object_Dragging = False
            Return
          End If
          ResetCalculated(DesignSections(iparent).Stages, iStage, True)
        End If

        ' Each case writes the cursor into one kind of item. An Exit Select not inside a nested
        ' Select leaves this whole Select, so the case's trailing AdjustSurfaceLoads and
        ' IsDifferent = True are skipped and the item keeps its old values.
        Select Case SEL_T
          Case 1
            ' Footing: X always follows the cursor. A non-surface footing gets the same depth in
            ' every stage; a surface footing's depth is left to AdjustSurfaceLoads.
            Footings(SEL_i).x = Xcur
            If Footings(SEL_i).IsSurface = False Then
              For i = 0 To DesignSections(iparent).Stages.GetUpperBound(0)
                Footings(SEL_i).z(i) = Zcur
              Next i
            Else 'surface load
              AdjustSurfaceLoads(DesignSections(iparent))
            End If
            IsDifferent = True
          Case 2
            Dim TopWall, BotWall As Double
            ' Left ground surface: an interior point may move sideways only between its
            ' neighbours; e.g. with neighbours at X = 2 and X = 6, a drop at X = 7 exits with no
            ' change at all. The first point keeps its X and its depth is not bounded.
            If SEL_i > 0 And SEL_i < DesignSections(iparent).Stages(iStage).SurfaceL.GetUpperBound(0) Then
              If Xcur < DesignSections(iparent).Stages(iStage).SurfaceL(SEL_i - 1).X Or Xcur > DesignSections(iparent).Stages(iStage).SurfaceL(SEL_i + 1).X Then Exit Select
              DesignSections(iparent).Stages(iStage).SurfaceL(SEL_i).X = Xcur
              IsDifferent = True
            End If

            ' The last point keeps its X, and its new depth must lie within wall 0's active top
            ' and bottom for this stage.
            If SEL_i = DesignSections(iparent).Stages(iStage).SurfaceL.GetUpperBound(0) Then
              TopWall = ReturnActiveWallTop(DesignSections(iparent).MyWall(0), iStage, DesignSections(iparent), 0, True)
              BotWall = ReturnActiveWallBottom(DesignSections(iparent).MyWall(0), iStage, DesignSections(iparent), 0, True)
              If Zcur > TopWall Or Zcur < BotWall Then Exit Select
            End If
            DesignSections(iparent).Stages(iStage).SurfaceL(SEL_i).Y = Zcur

            AdjustSurfaceLoads(DesignSections(iparent))
            IsDifferent = True

          Case 3
            Dim TopWall, BotWall As Double
            ' Right ground surface follows the left case, except that point 0 is the one bounded
            ' by the wall range. With a right wall present, the point is copied into the left
            ' surface of StagesR so the two lists stay equal point by point.
            If SEL_i > 0 And SEL_i < DesignSections(iparent).Stages(iStage).SurfaceR.GetUpperBound(0) Then
              If Xcur < DesignSections(iparent).Stages(iStage).SurfaceR(SEL_i - 1).X Or Xcur > DesignSections(iparent).Stages(iStage).SurfaceR(SEL_i + 1).X Then Exit Select
              DesignSections(iparent).Stages(iStage).SurfaceR(SEL_i).X = Xcur
              If DesignSections(iparent).UseRightWall And DesignSections(iparent).MyWall.GetUpperBound(0) > 0 Then
                DesignSections(iparent).StagesR(iStage).SurfaceL(SEL_i).X = DesignSections(iparent).Stages(iStage).SurfaceR(SEL_i).X
                DesignSections(iparent).StagesR(iStage).SurfaceL(SEL_i).Y = DesignSections(iparent).Stages(iStage).SurfaceR(SEL_i).Y
              End If
            End If

            If SEL_i = 0 Then
              TopWall = ReturnActiveWallTop(DesignSections(iparent).MyWall(0), iStage, DesignSections(iparent), 0, True)
              BotWall = ReturnActiveWallBottom(DesignSections(iparent).MyWall(0), iStage, DesignSections(iparent), 0, True)
              If Zcur > TopWall Or Zcur < BotWall Then Exit Select
            End If
            DesignSections(iparent).Stages(iStage).SurfaceR(SEL_i).Y = Zcur
            ' Copies the depth again, because the copy above ran before Zcur was written.
            If DesignSections(iparent).UseRightWall And DesignSections(iparent).MyWall.GetUpperBound(0) > 0 Then DesignSections(iparent).StagesR(iStage).SurfaceL(SEL_i).Y = DesignSections(iparent).Stages(iStage).SurfaceR(SEL_i).Y

            AdjustSurfaceLoads(DesignSections(iparent))
            IsDifferent = True

          Case 4
            ' Supports: Zdiff is the vertical drag distance from the depth where the drag began. A
            ' support with WallIndexEnd = -1 is edited through handle SEL_j; the other branch
            ' handles one that ends at a wall.
            Dim Zdiff As Double = Zcur - Object_Z
            Dim TopWall, BotWall As Double
            If DesignSections(iparent).Supports(SEL_i).WallIndexEnd = -1 Then
              Select Case SEL_j
                Case -2 ' winche at surface
                  ' Handle -2 is the far end: dragging rotates and rescales the support about its
                  ' point (X, Z). Types 4 and 5, or a drop at the support's own X, leave it
                  ' unchanged.
                  If Xcur = DesignSections(iparent).Supports(SEL_i).X Then Exit Select 'no horizontal movement
                  If DesignSections(iparent).Supports(SEL_i).Type = 4 Or DesignSections(iparent).Supports(SEL_i).Type = 5 Then Exit Select
                  Dim Ldiff, Angle, Lnew As Double
                  ' Ldiff is the new total length from the support point to the cursor; Lfree and
                  ' Lfix are scaled by one factor so their ratio is kept, e.g. Lfree 6 and Lfix 4
                  ' (total 10) dragged to a length of 15 become 9 and 6. The angle from
                  ' FindAnglefromX is turned by pi and stored in degrees.
                  Ldiff = Math.Sqrt((Xcur - DesignSections(iparent).Supports(SEL_i).X) ^ 2 + (Zcur - DesignSections(iparent).Supports(SEL_i).Z) ^ 2)
                  Angle = FindAnglefromX(Xcur, Zcur, DesignSections(iparent).Supports(SEL_i).X, DesignSections(iparent).Supports(SEL_i).Z) - Math.PI
                  Angle = Angle * (180 / Math.PI)
                  Lnew = DesignSections(iparent).Supports(SEL_i).Lfree + DesignSections(iparent).Supports(SEL_i).Lfix
                  DesignSections(iparent).Supports(SEL_i).Lfree *= (Ldiff / Lnew)
                  DesignSections(iparent).Supports(SEL_i).Lfix *= (Ldiff / Lnew)
                  DesignSections(iparent).Supports(SEL_i).Angle = Angle
                  IsDifferent = True

                Case -1 'winche at free length
                  If DesignSections(iparent).Supports(SEL_i).Type = 4 Or DesignSections(iparent).Supports(SEL_i).Type = 5 Then Exit Select         'SOE and Internal Wall
                  Dim Ldiff, Angle, Lnew As Double
                  ' Handle -1 is the end of the free length. Ldiff is the free length's horizontal
                  ' projection with its sign flipped, and Angle is reused for the cursor's
                  ' horizontal offset, so Lfree is scaled until its projection reaches the cursor:
                  ' Lfree 5 at 180 degrees gives Ldiff 5, and a cursor 8 to the right gives Lfree
                  ' 8. A vertical support (Ldiff 0) is not rescaled.
                  Ldiff = -DesignSections(iparent).Supports(SEL_i).Lfree * Math.Cos(DesignSections(iparent).Supports(SEL_i).Angle * Math.PI / 180)
                  Angle = Xcur - DesignSections(iparent).Supports(SEL_i).X
                  If Ldiff <> 0 Then
                    DesignSections(iparent).Supports(SEL_i).Lfree = DesignSections(iparent).Supports(SEL_i).Lfree * Angle / Ldiff

                    ' A cursor on the other side yields a negative length; the support is turned
                    ' by 180 degrees, kept below 360, and the length made positive, e.g. -3 at 180
                    ' degrees becomes 3 at 0 degrees.
                    If DesignSections(iparent).Supports(SEL_i).Lfree < 0 Then
                      DesignSections(iparent).Supports(SEL_i).Angle += 180
                      If DesignSections(iparent).Supports(SEL_i).Angle >= 360 Then DesignSections(iparent).Supports(SEL_i).Angle -= 360
                      DesignSections(iparent).Supports(SEL_i).Lfree = Math.Abs(DesignSections(iparent).Supports(SEL_i).Lfree)
                    End If

                    Recheck_SupportLengths(DesignSections(iparent).Supports, DesignSections(iparent).MyWall, DesignSections(iparent).Stages, DesignSections(iparent).ProjectInfo, DesignSections(iparent))
                    ' After the recheck, a type 1 support from wall 0 that now reaches wall 1 is
                    ' attached to it: Lfree becomes the gap from wall 0's right face (X + W) to
                    ' wall 1's X, and WallIndexEnd records wall 1.
                    If DesignSections(iparent).Supports(SEL_i).Type = 1 And DesignSections(iparent).UseRightWall And DesignSections(iparent).Supports(SEL_i).WallIndex = 0 Then
                      iw = DetectWall(DesignSections(iparent), Xcur, Zcur, True, True, iStage) 'Looks for Intersection with Left Walls, if any
                      If iw = 1 Then
                        DesignSections(iparent).Supports(SEL_i).Lfree = DesignSections(iparent).MyWall(iw).X - DesignSections(iparent).MyWall(DesignSections(iparent).Supports(SEL_i).WallIndex).X - DesignSections(iparent).MyWall(DesignSections(iparent).Supports(SEL_i).WallIndex).W
                        DesignSections(iparent).Supports(SEL_i).WallIndexEnd = iw
                      End If
                    End If
                  End If
                  IsDifferent = True

                ' Handle 0 shifts the support by the drag distance, accepted only if the new depth
                ' stays within the active range of the support's own wall for this stage.
                Case 0 'move horizontal
                  Select Case DesignSections(iparent).Supports(SEL_i).WallIndex
                    Case 0
                      TopWall = ReturnActiveWallTop(DesignSections(iparent).MyWall(0), iStage, DesignSections(iparent), 0, True)
                      BotWall = ReturnActiveWallBottom(DesignSections(iparent).MyWall(0), iStage, DesignSections(iparent), 0, True)
                    Case 1
                      TopWall = ReturnActiveWallTop(DesignSections(iparent).MyWall(1), iStage, DesignSections(iparent), 1, True)
                      BotWall = ReturnActiveWallBottom(DesignSections(iparent).MyWall(1), iStage, DesignSections(iparent), 1, True)
                  End Select
                  If DesignSections(iparent).Supports(SEL_i).Z + Zdiff <= TopWall And DesignSections(iparent).Supports(SEL_i).Z + Zdiff >= BotWall Then
                    DesignSections(iparent).Supports(SEL_i).Z += Zdiff
                    IsDifferent = True
                  End If

                ' Handle 1 places the support at the cursor depth, under the same wall range
                ' check.
                Case 1
                  Select Case DesignSections(iparent).Supports(SEL_i).WallIndex
                    Case 0
                      TopWall = ReturnActiveWallTop(DesignSections(iparent).MyWall(0), iStage, DesignSections(iparent), 0, True)
                      BotWall = ReturnActiveWallBottom(DesignSections(iparent).MyWall(0), iStage, DesignSections(iparent), 0, True)
                    Case 1
                      TopWall = ReturnActiveWallTop(DesignSections(iparent).MyWall(1), iStage, DesignSections(iparent), 1, True)
                      BotWall = ReturnActiveWallBottom(DesignSections(iparent).MyWall(1), iStage, DesignSections(iparent), 1, True)
                  End Select
                  If Zcur <= TopWall And Zcur >= BotWall Then
                    DesignSections(iparent).Supports(SEL_i).Z = Zcur
                    IsDifferent = True
                  End If
              End Select

              ' Waler beams are re-examined only when a support actually moved.
              If IsDifferent Then ExamineWalerBeams(DesignSections(iparent))
            Else
              ' A support spanning both walls must stay within the overlap of both walls' active
              ' ranges, the lower top and the higher bottom; e.g. tops 0 and -1 with bottoms -10
              ' and -12 allow depths from -10 to -1.
              Dim T1, T2, B1, B2 As Double
              TopWall = ReturnActiveWallTop(DesignSections(iparent).MyWall(0), iStage, DesignSections(iparent), 0, True)
              BotWall = ReturnActiveWallBottom(DesignSections(iparent).MyWall(0), iStage, DesignSections(iparent), 0, True)
              T1 = TopWall : B1 = BotWall
              TopWall = ReturnActiveWallTop(DesignSections(iparent).MyWall(1), iStage, DesignSections(iparent), 1, True)
              BotWall = ReturnActiveWallBottom(DesignSections(iparent).MyWall(1), iStage, DesignSections(iparent), 1, True)
              T2 = TopWall : B2 = BotWall
              TopWall = Math.Min(T1, T2)
              BotWall = Math.Max(B1, B2)

              If Zcur <= TopWall And Zcur >= BotWall Then
                DesignSections(iparent).Supports(SEL_i).Z = Zcur
                IsDifferent = True
              End If
              If IsDifferent Then ExamineWalerBeams(DesignSections(iparent))
              SEL_T = -1
              SEL_i = -1
              SEL_j = -1
            End If

          Case 5
            Dim TopWall, BotWall As Double
            ' Line load: one off the wall moves sideways only to a point outside wall 0's width, X
            ' to X + W; otherwise it keeps its X.
            If Not DesignSections(iparent).LineLoads(SEL_i).IsOnWall Then
              If Xcur < DesignSections(iparent).MyWall(0).X Or Xcur > DesignSections(iparent).MyWall(0).X + DesignSections(iparent).MyWall(0).W Then
                DesignSections(iparent).LineLoads(SEL_i).X = Xcur
                IsDifferent = True
              End If
            End If
            ' Off-wall line loads take the cursor depth in every stage. On-wall ones are tested
            ' against their wall's range for the current stage, so the same test decides the write
            ' for every stage.
            For i = 0 To DesignSections(iparent).Stages.GetUpperBound(0)
              If Not DesignSections(iparent).LineLoads(SEL_i).IsOnWall Then
                DesignSections(iparent).LineLoads(SEL_i).Z(i) = Zcur
              Else
                Select Case DesignSections(iparent).LineLoads(SEL_i).WallIndex
                  Case 0
                    TopWall = ReturnActiveWallTop(DesignSections(iparent).MyWall(0), iStage, DesignSections(iparent), 0, True)
                    BotWall = ReturnActiveWallBottom(DesignSections(iparent).MyWall(0), iStage, DesignSections(iparent), 0, True)
                  Case 1
                    TopWall = ReturnActiveWallTop(DesignSections(iparent).MyWall(1), iStage, DesignSections(iparent), 1, True)
                    BotWall = ReturnActiveWallBottom(DesignSections(iparent).MyWall(1), iStage, DesignSections(iparent), 1, True)
                End Select
                If Zcur <= TopWall And Zcur >= BotWall Then
                  DesignSections(iparent).LineLoads(SEL_i).Z(i) = Zcur
                End If
              End If

            Next

            ' The case counts as a change even when the range checks rejected every write.
            AdjustSurfaceLoads(DesignSections(iparent))
            IsDifferent = True

          Case 6
            Dim TopWall, BotWall As Double
            If DesignSections(iparent).Surcharges(SEL_i).IsOnWall Then
              Select Case DesignSections(iparent).Surcharges(SEL_i).WallIndex
                Case 0
                  TopWall = ReturnActiveWallTop(DesignSections(iparent).MyWall(0), iStage, DesignSections(iparent), 0, True)
                  BotWall = ReturnActiveWallBottom(DesignSections(iparent).MyWall(0), iStage, DesignSections(iparent), 0, True)
                Case 1
                  TopWall = ReturnActiveWallTop(DesignSections(iparent).MyWall(1), iStage, DesignSections(iparent), 1, True)
                  BotWall = ReturnActiveWallBottom(DesignSections(iparent).MyWall(1), iStage, DesignSections(iparent), 1, True)
              End Select
              ' An on-wall surcharge is bounded by the active range of its own wall for this
              ' stage. The depth of point SEL_j is written for every stage.
              If Zcur <= TopWall And Zcur >= BotWall Then
                For i = 0 To DesignSections(iparent).Stages.GetUpperBound(0)
                  DesignSections(iparent).Surcharges(SEL_i).Z(SEL_j, i) = Zcur
                Next i
              End If

            Else 'Not on wall
              ' Off-wall surcharge point SEL_j must stay on the side of wall 0 where the drag
              ' began (Object_X); a drop across the wall, or a drag that began within the wall,
              ' leaves it unchanged.
              If DesignSections(iparent).UseRightWall = False Then
                If Object_X < DesignSections(iparent).MyWall(0).X Then
                  If Xcur < DesignSections(iparent).MyWall(0).X Then
                    DesignSections(iparent).Surcharges(SEL_i).X(SEL_j) = Xcur
                    For i = 0 To DesignSections(iparent).Stages.GetUpperBound(0)
                      DesignSections(iparent).Surcharges(SEL_i).Z(SEL_j, i) = Zcur
                    Next i
                    ' The two points are swapped when needed so that X(0) <= X(1), after the depth is
                    ' written, so the dragged point keeps it.
                    If DesignSections(iparent).Surcharges(SEL_i).X(1) < DesignSections(iparent).Surcharges(SEL_i).X(0) Then Swap_Surcharge_Points(DesignSections(iparent).Surcharges(SEL_i))
                  End If
                ElseIf Object_X > (DesignSections(iparent).MyWall(0).X + DesignSections(iparent).MyWall(0).W) Then
                  If Xcur > (DesignSections(iparent).MyWall(0).X + DesignSections(iparent).MyWall(0).W) Then
                    DesignSections(iparent).Surcharges(SEL_i).X(SEL_j) = Xcur
                    For i = 0 To DesignSections(iparent).Stages.GetUpperBound(0)
                      DesignSections(iparent).Surcharges(SEL_i).Z(SEL_j, i) = Zcur
                    Next i
                    If DesignSections(iparent).Surcharges(SEL_i).X(1) < DesignSections(iparent).Surcharges(SEL_i).X(0) Then Swap_Surcharge_Points(DesignSections(iparent).Surcharges(SEL_i))
                  End If
                End If
              Else
                ' With a right wall, a point that started inside the current stage's right surface
                ' span must stay inside it, and one further right must stay right of the first
                ' right surface point of StagesR; failing either exits the case and skips the load
                ' adjustment.
                If Object_X < DesignSections(iparent).MyWall(0).X Then
                  If Xcur < DesignSections(iparent).MyWall(0).X Then
                    DesignSections(iparent).Surcharges(SEL_i).X(SEL_j) = Xcur
                    For i = 0 To DesignSections(iparent).Stages.GetUpperBound(0)
                      DesignSections(iparent).Surcharges(SEL_i).Z(SEL_j, i) = Zcur
                    Next i
                    If DesignSections(iparent).Surcharges(SEL_i).X(1) < DesignSections(iparent).Surcharges(SEL_i).X(0) Then Swap_Surcharge_Points(DesignSections(iparent).Surcharges(SEL_i))
                  End If
                ElseIf DesignSections(iparent).Stages(iStage).SurfaceR(0).X < Object_X And Object_X < DesignSections(iparent).Stages(iStage).SurfaceR(DesignSections(iparent).Stages(iStage).SurfaceR.GetUpperBound(0)).X Then
                  If Xcur > DesignSections(iparent).Stages(iStage).SurfaceR(DesignSections(iparent).Stages(iStage).SurfaceR.GetUpperBound(0)).X Or Xcur < DesignSections(iparent).Stages(iStage).SurfaceR(0).X Then Exit Select
                  DesignSections(iparent).Surcharges(SEL_i).X(SEL_j) = Xcur
                  For i = 0 To DesignSections(iparent).Stages.GetUpperBound(0)
                    DesignSections(iparent).Surcharges(SEL_i).Z(SEL_j, i) = Zcur
                  Next i
                  If DesignSections(iparent).Surcharges(SEL_i).X(1) < DesignSections(iparent).Surcharges(SEL_i).X(0) Then Swap_Surcharge_Points(DesignSections(iparent).Surcharges(SEL_i))
                Else
                  If Xcur < DesignSections(iparent).StagesR(iStage).SurfaceR(0).X Then Exit Select
                  DesignSections(iparent).Surcharges(SEL_i).X(SEL_j) = Xcur
                  For i = 0 To DesignSections(iparent).Stages.GetUpperBound(0)
                    DesignSections(iparent).Surcharges(SEL_i).Z(SEL_j, i) = Zcur
                  Next i
                  If DesignSections(iparent).Surcharges(SEL_i).X(1) < DesignSections(iparent).Surcharges(SEL_i).X(0) Then Swap_Surcharge_Points(DesignSections(iparent).Surcharges(SEL_i))
                End If
              End If
            End If

            AdjustSurfaceLoads(DesignSections(iparent))
            IsDifferent = True

          Case 7 ' ground water
            ' Water: SEL_j < 0 drags a side's water level, SEL_j > 0 its excavation level, and
            ' SEL_j = 0 changes nothing. Only the current stage is written, and Type is set to 2
            ' in each entry touched.
            If SEL_j < 0 Then
              'change table for left wall
              If SEL_i = 0 Then
                DesignSections(iparent).Water(SEL_i).Z(iStage) = Zcur
                DesignSections(iparent).Water(SEL_i).Type(iStage) = 2
                IsDifferent = True

              ElseIf SEL_i = 1 Then 'Right
                DesignSections(iparent).Water(SEL_i).Z(iStage) = Zcur
                DesignSections(iparent).Water(SEL_i).Type(iStage) = 2
                IsDifferent = True
              End If

              ' Moving the right level (water 1) also sets water 0's excavation level to the same
              ' depth.
              If SEL_i = 1 Then
                DesignSections(iparent).Water(0).Zexc(iStage) = Zcur
                DesignSections(iparent).Water(0).Type(iStage) = 2
                IsDifferent = True
              End If

            ElseIf SEL_j > 0 Then 'change excavation table each stage
              DesignSections(iparent).Water(SEL_i).Zexc(iStage) = Zcur
              DesignSections(iparent).Water(SEL_i).Type(iStage) = 2
              IsDifferent = True

              ' With a right wall, moving water 0's excavation level also sets water 1's level,
              ' linking the two tables the same way as above.
              If DesignSections(iparent).Water.GetUpperBound(0) > 0 And DesignSections(iparent).UseRightWall And SEL_i = 0 Then
                DesignSections(iparent).Water(0).Zexc(iStage) = Zcur
                DesignSections(iparent).Water(0).Type(iStage) = 2
                DesignSections(iparent).Water(1).Z(iStage) = Zcur
                DesignSections(iparent).Water(1).Type(iStage) = 2
              End If

              If DesignSections(iparent).Water.GetUpperBound(0) > 0 And DesignSections(iparent).UseRightWall And SEL_i = 1 Then
                DesignSections(iparent).Water(0).Type(iStage) = 2
              End If
            End If

          Case 8 'boring
            ' Boring: only X moves; IsDifferent stays False, so links are not re-examined.
            Dim ibor As Integer = DesignSections(iparent).BoringIndex
            Borings(ibor).X = Xcur

          Case 9
            Dim TopWall, BotWall As Double
            ' Moment load: depth only, kept within its wall's active range for this stage; a
            ' rejected drop still counts as a change.
            Select Case DesignSections(iparent).MomentLoads(SEL_i).WallIndex
              Case 0
                TopWall = ReturnActiveWallTop(DesignSections(iparent).MyWall(0), iStage, DesignSections(iparent), 0, True)
                BotWall = ReturnActiveWallBottom(DesignSections(iparent).MyWall(0), iStage, DesignSections(iparent), 0, True)
              Case 1
                TopWall = ReturnActiveWallTop(DesignSections(iparent).MyWall(1), iStage, DesignSections(iparent), 1, True)
                BotWall = ReturnActiveWallBottom(DesignSections(iparent).MyWall(1), iStage, DesignSections(iparent), 1, True)
            End Select
            If Zcur <= TopWall And Zcur >= BotWall Then
              DesignSections(iparent).MomentLoads(SEL_i).Z = Zcur
            End If
            IsDifferent = True

          Case 10
            Dim TopWall, BotWall As Double
            ' Prescribed load: same depth rule as the moment load.
            Select Case DesignSections(iparent).PrescribedLoads(SEL_i).WallIndex
              Case 0
                TopWall = ReturnActiveWallTop(DesignSections(iparent).MyWall(0), iStage, DesignSections(iparent), 0, True)
                BotWall = ReturnActiveWallBottom(DesignSections(iparent).MyWall(0), iStage, DesignSections(iparent), 0, True)
              Case 1
                TopWall = ReturnActiveWallTop(DesignSections(iparent).MyWall(1), iStage, DesignSections(iparent), 1, True)
                BotWall = ReturnActiveWallBottom(DesignSections(iparent).MyWall(1), iStage, DesignSections(iparent), 1, True)
            End Select
            If Zcur <= TopWall And Zcur >= BotWall Then
              DesignSections(iparent).PrescribedLoads(SEL_i).Z = Zcur
            End If
            IsDifferent = True


        End Select

        ' Links are re-examined once, after any case that marked a change.
        If IsDifferent Then ExamineAllLinks(iparent, DesignSections)

        ' The drawing is refreshed only when a drag was in progress; clearing SEL_T afterwards
        ' makes the next mouse-up do nothing until a new item is selected.
        If Object_Dragging Then
          Object_Dragging = False
          DrawRoutines123()
        End If

        SEL_T = -1
      End If


    Catch ex As Exception
      i = i
      ' The full error text is shown; on this path the selection is not cleared.
      MsgBox(ex.ToString)
    End Try
  End Sub

End Class
