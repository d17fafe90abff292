' Turns key presses in the command box into edits of the model. Enter reads the typed text as
' coordinates and, depending on which command button IsActive reports, adds a slope centre,
' surcharge, line load, support, footing or building to a design section. Escape resets the click
' state, and other keys go to plain text handling. Multi-point commands keep their progress
' between key presses in the shared ClickIs counter, the PointSelectX/PointSelectY slots 1 and 2,
' SEL_i and the Xcur/Zcur fields. The first accepted Enter records a start point and a later Enter
' builds the object. Every path ends in UpdateCurrentCommand.
Imports DeepEx

Imports Elegant.Ui

Partial Public Class FormMainNew
    Inherits System.Windows.Forms.UserControl

    ''' <summary>
    ''' Handles KeyPress for MTXT_Command, the control itself and TXT_EXECUTE, but coordinates are
    ''' always read from MTXT_Command whichever one raised the event. Most command blocks end with
    ''' GoTo EndCommand once a coordinate parses, so the later IsActive checks are skipped for that
    ''' key press.
    ''' </summary>
    Public Sub Key_Press(sender As Object, ex As System.Windows.Forms.KeyPressEventArgs) Handles MTXT_Command.KeyPress, Me.KeyPress, TXT_EXECUTE.KeyPress
        ' ExStage is the current stage of the current section. It is the stage passed to
        ' DetectWall and to every Add routine below.
        Dim ExStage As Integer = DesignSections(nSectionCur).StageCur
        Dim nStage As Integer
        Dim CoarseStageIndex As Integer
        Dim ReseteCommandBehavior As Boolean

        Dim tstStage As Integer
        ' nStage ends as the largest Stages upper bound over all sections. For example, sections
        ' with upper bounds 2 and 4 give 4. It starts at 0, so it is never negative, and only
        ' Default_Footing uses it.
        For tstStage = 0 To DesignSections.GetUpperBound(0)
            nStage = Math.Max(nStage, DesignSections(tstStage).Stages.GetUpperBound(0))
        Next
        ' Stays False unless the key turns out to be Enter.
        UpdateGenTreeNow = False
        Dim keyx As String = ex.KeyChar.ToString
        ' The character code is compared with Keys values; Escape (27), Enter (13) and Back (8)
        ' share their codes with the ASCII control characters these keys produce.
        Dim i As Integer = Asc(ex.KeyChar)

        ' Escape releases the tieback button and drops any half-entered multi-point command.
        ' Control then reaches EndCommand, so the text is cleared and the view redrawn.
        If i = Keys.Escape Then '27
            PushButton("PushAddTieback", False)
            ClickIs = 0
        Else
            ' Objects are added to the section returned by GetMyDSparent, while ExStage still
            ' comes from nSectionCur itself.
            CoarseStageIndex = GetMyDSparent(DesignSections, nSectionCur)
            ' Any key other than Enter skips all commands and goes to the text handling at EndJA.
            If i <> Keys.Enter Then GoTo EndJA
            If DesignSections(nSectionCur).IsCalculated Or (DesignSections(nSectionCur).Stages(ExStage).IsCalculated) Then ReseteCommandBehavior = True

            UpdateGenTreeNow = True

            Dim Txt As String = MTXT_Command.Text
            Dim Xcoord, Ycoord, Zcoord As Double
            Dim ret As Integer
            Dim Ans As Boolean
            ' The slope centre takes Xcur/Zcur as they currently stand; the typed text is not
            ' parsed for this command. Only the first SlopeSR entry is changed, and
            ' ResetAllCommand ends the command.
            If IsActive("PushAddSlopeCenter") Then

                DesignSections(CoarseStageIndex).SlopeSR(0).UseSingleCenter = True
                DesignSections(CoarseStageIndex).SlopeSR(0).UseExactCoordinates = True
                DesignSections(CoarseStageIndex).SlopeSR(0).Xc = Xcur
                DesignSections(CoarseStageIndex).SlopeSR(0).Yc = Zcur

                ExamineAllLinks(CoarseStageIndex, DesignSections)
                ResetAllCommand()
                ClickIs = 0
                GoTo EndCommand
            End If

            If IsActive("PushAddSurcharge") Then
                Txt = MTXT_Command.Text
                ' When parsing succeeds, the first value becomes Xcur and the second becomes the
                ' elevation Zcur. This mapping is repeated in every command below.
                Ans = TEXT_ToCoordinates(Txt, Xcoord, Ycoord, Zcoord, " ", False, True)
                If Ans = True Then
                    ClickIs += 1
                    ' The first surcharge point is accepted only where DetectWall returns a
                    ' negative value. A point on a wall resets ClickIs, so the next Enter starts
                    ' again.
                    If ClickIs = 1 Then
                        Xcur = Xcoord
                        Zcur = Ycoord
                        ret = DetectWall(DesignSections(CoarseStageIndex), Xcur, Zcur, True, True, ExStage)
                        If ret < 0 Then
                            PointSelectX(1) = Xcoord
                            PointSelectY(1) = Ycoord
                        Else
                            ClickIs = 0
                        End If
                        GoTo EndCommand
                    ElseIf ClickIs >= 2 Then
                        Xcur = Xcoord
                        Zcur = Ycoord
                        ret = DetectWall(DesignSections(CoarseStageIndex), Xcur, Zcur, True, True, ExStage)
                        ' The second point is accepted when it is off any wall, or when Xcur after
                        ' the DetectWall call equals the X of wall 0. The side checks below also
                        ' compare against wall 0 only.
                        If ret < 0 Or Xcur = DesignSections(CoarseStageIndex).MyWall(0).X Then
                            ' Both points must lie on the same side of wall 0. For example, with
                            ' the wall at X=0, a first point at 5 and a second at -3, the user is
                            ' told to pick the right side, and ClickIs stays at 2 or more.
                            If PointSelectX(1) > DesignSections(CoarseStageIndex).MyWall(0).X And Xcur < DesignSections(CoarseStageIndex).MyWall(0).X Then
                                MsgBox("Second surcharge point must be on right side of wall.")
                            ElseIf PointSelectX(1) < DesignSections(CoarseStageIndex).MyWall(0).X And Xcur > DesignSections(CoarseStageIndex).MyWall(0).X Then
                                MsgBox("Second surcharge point must be on left side of wall.")
                            Else
                                PointSelectX(2) = Xcoord
                                PointSelectY(2) = Ycoord
                                ' Stage results from ExStage onward are reset before the new
                                ' surcharge is stored.
                                ResetCalculated(DesignSections(CoarseStageIndex).Stages, ExStage, True)
                                Try
                                    ' The surcharge is added with the constants 1.0 and 0.0. Any
                                    ' exception is swallowed, and the links are examined either
                                    ' way.
                                    AddNewSurfaceSurcharge(DesignSections(CoarseStageIndex).Surcharges, PointSelectX(1), PointSelectY(1), PointSelectX(2), PointSelectY(2), 1.0, 0.0, CoarseStageIndex)
                                Catch ex1 As Exception

                                End Try
                                ExamineAllLinks(CoarseStageIndex, DesignSections)
                                ClickIs = 0
                                DrawRoutines123()
                            End If
                            GoTo EndCommand
                        End If
                    End If
                End If
            End If

            If IsActive("PushAddPointLoad") Then
                Txt = MTXT_Command.Text
                Ans = TEXT_ToCoordinates(Txt, Xcoord, Ycoord, Zcoord, " ", False, True)
                If Ans = True Then
                    ret = DetectWall(DesignSections(CoarseStageIndex), Xcur, Zcur, True, True, ExStage)
                    ClickIs += 1
                    ' A point load needs only one Enter. Its point must be off every wall,
                    ' otherwise ClickIs is reset.
                    If ClickIs = 1 Then
                        Xcur = Xcoord
                        Zcur = Ycoord
                        ret = DetectWall(DesignSections(CoarseStageIndex), Xcur, Zcur, True, True, ExStage)
                        If ret < 0 Then
                            PointSelectX(1) = Xcoord
                            PointSelectY(1) = Ycoord

                            ' If the first add throws, LineLoads is resized with RedimMyLineLoads
                            ' to the section's stage count, and the add is repeated with the flag
                            ' set to True. That second attempt is not guarded.
                            Try
                                AddNewSurfaceLineLoad(DesignSections(CoarseStageIndex).LineLoads, False, PointSelectX(1), PointSelectY(1), 1.0, 0.0, CoarseStageIndex)
                                ExamineAllLinks(CoarseStageIndex, DesignSections)
                                ClickIs = 0
                            Catch ex0 As Exception
                                ClickIs = 0
                                RedimMyLineLoads(DesignSections(CoarseStageIndex).LineLoads, DesignSections(CoarseStageIndex).Stages.GetUpperBound(0))
                                AddNewSurfaceLineLoad(DesignSections(CoarseStageIndex).LineLoads, True, PointSelectX(1), PointSelectY(1), 1.0, 0.0, CoarseStageIndex)
                                ExamineAllLinks(CoarseStageIndex, DesignSections)

                            End Try
                            GoTo EndCommand
                        Else
                            ClickIs = 0
                        End If

                    End If
                End If
            End If

            If IsActive("PushAddWallSurcharge") Then
                Txt = MTXT_Command.Text
                Ans = TEXT_ToCoordinates(Txt, Xcoord, Ycoord, Zcoord, " ", False, True)
                If Ans = True Then
                    ClickIs += 1
                    Xcur = Xcoord
                    Zcur = Ycoord

                    ' Both wall-surcharge points must hit a wall. X is taken from that wall's X
                    ' and Y from the typed elevation, so the surcharge runs along the wall face.
                    If ClickIs = 1 Then
                        ret = DetectWall(DesignSections(CoarseStageIndex), Xcur, Zcur, True, True, ExStage)
                        If ret >= 0 Then
                            PointSelectX(1) = DesignSections(CoarseStageIndex).MyWall(ret).X
                            PointSelectY(1) = Zcur
                        Else
                            ClickIs = 0
                        End If
                    ElseIf ClickIs >= 2 Then

                        ret = DetectWall(DesignSections(CoarseStageIndex), Xcur, Zcur, True, True, ExStage)
                        If ret >= 0 Then
                            PointSelectX(2) = DesignSections(CoarseStageIndex).MyWall(ret).X
                            PointSelectY(2) = Zcur
                            Try
                                AddNewWallSurcharge(DesignSections(CoarseStageIndex).Surcharges, False, PointSelectX(1), PointSelectY(1), PointSelectX(2), PointSelectY(2), 0.0, 1.0, CoarseStageIndex)
                                ' The newly appended surcharge is the last element, and it is
                                ' tagged with the wall index found on the second point.
                                DesignSections(CoarseStageIndex).Surcharges(DesignSections(CoarseStageIndex).Surcharges.GetUpperBound(0)).WallIndex = ret
                            Catch ex0 As Exception
                                ' On failure, Surcharges is resized by RedimMySurcharges and the
                                ' add is retried with True before the wall index is tagged.
                                RedimMySurcharges(DesignSections(CoarseStageIndex).Surcharges, DesignSections(CoarseStageIndex))
                                AddNewWallSurcharge(DesignSections(CoarseStageIndex).Surcharges, True, PointSelectX(1), PointSelectY(1), PointSelectX(2), PointSelectY(2), 0.0, 1.0, CoarseStageIndex)
                                DesignSections(CoarseStageIndex).Surcharges(DesignSections(CoarseStageIndex).Surcharges.GetUpperBound(0)).WallIndex = ret
                            End Try
                            ClickIs = 0
                            ExamineAllLinks(CoarseStageIndex, DesignSections)
                            DrawRoutines123()
                        End If

                    End If
                    ' This jump sits outside the ClickIs branches, so any parsed coordinate ends
                    ' the key press here, even when the point was rejected.
                    GoTo EndCommand
                End If

            End If

            If IsActive("PushAddWallLineLoad") Then
                Txt = MTXT_Command.Text
                Ans = TEXT_ToCoordinates(Txt, Xcoord, Ycoord, Zcoord, " ", False, True)
                If Ans = True Then
                    Xcur = Xcoord
                    Zcur = Ycoord
                    ret = DetectWall(DesignSections(CoarseStageIndex), Xcur, Zcur, True, True, ExStage)
                    ClickIs += 1
                    ' A wall line load takes one Enter on a wall. Its X is taken from that wall,
                    ' and the new last LineLoads element records the wall index.
                    If ClickIs = 1 Then
                        ret = DetectWall(DesignSections(CoarseStageIndex), Xcur, Zcur, True, True, ExStage)
                        If ret >= 0 Then
                            PointSelectX(1) = DesignSections(CoarseStageIndex).MyWall(ret).X
                            PointSelectY(1) = Zcur

                            Try
                                AddNewWallLineLoad(DesignSections(CoarseStageIndex).LineLoads, PointSelectX(1), PointSelectY(1), 0.0, 1.0, CoarseStageIndex)
                                DesignSections(CoarseStageIndex).LineLoads(DesignSections(CoarseStageIndex).LineLoads.GetUpperBound(0)).WallIndex = ret
                            Catch ex0 As Exception

                            End Try
                            ClickIs = 0
                            ExamineAllLinks(CoarseStageIndex, DesignSections)
                            GoTo EndCommand
                        Else
                            ClickIs = 0
                        End If
                    End If
                End If
            End If

            If IsActive("PushAddTieback") Then

                Txt = MTXT_Command.Text
                Ans = TEXT_ToCoordinates(Txt, Xcoord, Ycoord, Zcoord, " ", False, True)
                If Ans = True Then
                    Xcur = Xcoord
                    Zcur = Ycoord
                    ClickIs += 1
                    If ClickIs = 1 Then
                        ret = DetectWall(DesignSections(CoarseStageIndex), Xcur, Zcur, True, True, ExStage)
                        ' SEL_i is cleared first, so a rejected first point leaves no wall index
                        ' behind for the second step.
                        SEL_i = -1
                        If ret >= 0 Then
                            ' The tieback head sits at wall X plus thickness W, plus PileOffset
                            ' when WallType is 3 or WallType is 0 with UsePileOffset. For example,
                            ' X=0, W=0.6, offset 0.3 and type 3 give 0.9.
                            PointSelectX(1) = DesignSections(CoarseStageIndex).MyWall(ret).X + DesignSections(CoarseStageIndex).MyWall(ret).W
                            If ((DesignSections(CoarseStageIndex).MyWall(ret).UsePileOffset = True And DesignSections(CoarseStageIndex).MyWall(ret).WallType = 0) Or DesignSections(CoarseStageIndex).MyWall(ret).WallType = 3) Then
                                PointSelectX(1) += DesignSections(CoarseStageIndex).MyWall(ret).PileOffset

                            End If
                            PointSelectY(1) = Zcur
                            SEL_i = ret

                        Else
                            ClickIs = 0
                        End If

                    ElseIf ClickIs >= 2 Then
                        ret = DetectWall(DesignSections(CoarseStageIndex), Xcur, Zcur, True, True, ExStage)
                        ' The anchor end must be off every wall. If it lands on a wall, nothing is
                        ' added and ClickIs stays at 2 or more, so the next Enter retries the end
                        ' point.
                        If ret < 0 Then
                            PointSelectX(2) = Xcur
                            PointSelectY(2) = Zcur
                            Try
                                ' The tieback is created from the Tiebacks(0) template with the
                                ' constant 20. It is linked to the wall SEL_i on its head side and
                                ' to -1 on the other.
                                AddNewTieback(DesignSections(CoarseStageIndex).Supports, PointSelectX(1), PointSelectY(1), PointSelectX(2), PointSelectY(2), 20, Tiebacks(0), CoarseStageIndex, SEL_i, -1, ExStage)

                            Catch ex0 As Exception

                            End Try
                            ClickIs = 0
                            ExamineAllLinks(CoarseStageIndex, DesignSections)
                            DrawRoutines123()
                        End If

                    End If
                    GoTo EndCommand
                End If
            End If

            If IsActive("PushAddStrut") Then
                Txt = MTXT_Command.Text
                Ans = TEXT_ToCoordinates(Txt, Xcoord, Ycoord, Zcoord, " ", False, True)
                If Ans = True Then
                    Xcur = Xcoord
                    Zcur = Ycoord
                    ClickIs += 1
                    If ClickIs = 1 Then
                        ret = DetectWall(DesignSections(CoarseStageIndex), Xcur, Zcur, True, True, ExStage)
                        If ret >= 0 Then
                            PointSelectX(1) = DesignSections(CoarseStageIndex).MyWall(ret).X + DesignSections(CoarseStageIndex).MyWall(ret).W
                            If ((DesignSections(CoarseStageIndex).MyWall(ret).UsePileOffset = True And DesignSections(CoarseStageIndex).MyWall(ret).WallType = 0) Or DesignSections(CoarseStageIndex).MyWall(ret).WallType = 3) Then
                                PointSelectX(1) += DesignSections(CoarseStageIndex).MyWall(ret).PileOffset

                            End If

                            PointSelectY(1) = Zcur
                            SEL_i = ret
                        Else
                            ClickIs = 0
                        End If
                    ElseIf ClickIs >= 2 Then
                        ' A strut's second point is accepted anywhere. The DetectWall result,
                        ' whether a wall index or negative, is passed as the far-end wall.
                        ret = DetectWall(DesignSections(CoarseStageIndex), Xcur, Zcur, True, True, ExStage)
                        PointSelectX(2) = Xcur
                        ' The end Y is copied from the start, so every strut entered here is
                        ' horizontal whatever elevation was typed.
                        PointSelectY(2) = PointSelectY(1)
                        Try
                            AddNewStrut(DesignSections(CoarseStageIndex).Supports, False, PointSelectX(1), PointSelectY(1), PointSelectX(2), PointSelectY(2), 20, Struts(0), CoarseStageIndex, SEL_i, ret, ExStage)
                        Catch ex0 As Exception

                        End Try
                        ClickIs = 0
                        ExamineAllLinks(CoarseStageIndex, DesignSections)
                        DrawRoutines123()
                    End If
                    GoTo EndCommand
                End If
            End If

            If IsActive("PushAddRaker") Then
                Txt = MTXT_Command.Text
                Ans = TEXT_ToCoordinates(Txt, Xcoord, Ycoord, Zcoord, " ", False, True)
                If Ans = True Then
                    Xcur = Xcoord
                    Zcur = Ycoord
                    ClickIs += 1
                    If ClickIs = 1 Then
                        ret = DetectWall(DesignSections(CoarseStageIndex), Xcur, Zcur, True, True, ExStage)
                        If ret >= 0 Then
                            PointSelectX(1) = DesignSections(CoarseStageIndex).MyWall(ret).X + DesignSections(CoarseStageIndex).MyWall(ret).W
                            If ((DesignSections(CoarseStageIndex).MyWall(ret).UsePileOffset = True And DesignSections(CoarseStageIndex).MyWall(ret).WallType = 0) Or DesignSections(CoarseStageIndex).MyWall(ret).WallType = 3) Then
                                PointSelectX(1) += DesignSections(CoarseStageIndex).MyWall(ret).PileOffset

                            End If

                            PointSelectY(1) = Zcur
                            SEL_i = ret
                        Else
                            ClickIs = 0
                        End If
                    ElseIf ClickIs >= 2 Then
                        ret = DetectWall(DesignSections(CoarseStageIndex), Xcur, Zcur, True, True, ExStage)
                        If ret < 0 Then
                            PointSelectX(2) = Xcur
                            PointSelectY(2) = Zcur
                            Try
                                ' Rakers are built from the Struts(0) template and get only the
                                ' start wall index, not a far-end wall.
                                AddNewRaker(DesignSections(CoarseStageIndex).Supports, False, PointSelectX(1), PointSelectY(1), PointSelectX(2), PointSelectY(2), 20, Struts(0), CoarseStageIndex, SEL_i, ExStage)
                            Catch ex0 As Exception

                            End Try
                            ClickIs = 0
                            ExamineAllLinks(CoarseStageIndex, DesignSections)
                            DrawRoutines123()
                        End If

                    End If
                    GoTo EndCommand
                End If
            End If

            If IsActive("PushAddSlab") Then
                Txt = MTXT_Command.Text
                Ans = TEXT_ToCoordinates(Txt, Xcoord, Ycoord, Zcoord, " ", False, True)
                If Ans = True Then
                    Xcur = Xcoord
                    Zcur = Ycoord
                    ClickIs += 1
                    If ClickIs = 1 Then
                        ret = DetectWall(DesignSections(CoarseStageIndex), Xcur, Zcur, True, True, ExStage)
                        If ret >= 0 Then
                            PointSelectX(1) = DesignSections(CoarseStageIndex).MyWall(ret).X + DesignSections(CoarseStageIndex).MyWall(ret).W
                            If ((DesignSections(CoarseStageIndex).MyWall(ret).UsePileOffset = True And DesignSections(CoarseStageIndex).MyWall(ret).WallType = 0) Or DesignSections(CoarseStageIndex).MyWall(ret).WallType = 3) Then
                                PointSelectX(1) += DesignSections(CoarseStageIndex).MyWall(ret).PileOffset

                            End If
                            PointSelectY(1) = Zcur
                        Else
                            ClickIs = 0
                        End If
                    ElseIf ClickIs >= 2 Then
                        ret = DetectWall(DesignSections(CoarseStageIndex), Xcur, Zcur, True, True, ExStage)
                        If ret < 0 Then
                            PointSelectX(2) = Xcur
                            ' Slabs are also forced horizontal. No wall index is passed for a
                            ' slab.
                            PointSelectY(2) = PointSelectY(1)
                            Try
                                AddNewFloorSlab(DesignSections(CoarseStageIndex).Supports, False, PointSelectX(1), PointSelectY(1), PointSelectX(2), PointSelectY(2), 20, Slabs(0), CoarseStageIndex, ExStage)
                            Catch ex0 As Exception

                            End Try
                            ClickIs = 0
                            ExamineAllLinks(CoarseStageIndex, DesignSections)
                            DrawRoutines123()
                        End If
                    End If
                    GoTo EndCommand
                End If

            End If

            If IsActive("PushAddFixity") Then
                Txt = MTXT_Command.Text
                Ans = TEXT_ToCoordinates(Txt, Xcoord, Ycoord, Zcoord, " ", False, True)
                If Ans = True Then
                    Xcur = Xcoord
                    Zcur = Ycoord
                    ret = DetectWall(DesignSections(CoarseStageIndex), Xcur, Zcur, True, True, ExStage)
                    If ret >= 0 Then
                        ' Fixities and springs are placed at mid-thickness: X + W/2, plus the same
                        ' pile offset rule. For example, X=0 and W=0.6 give 0.3.
                        PointSelectX(1) = DesignSections(CoarseStageIndex).MyWall(ret).X + DesignSections(CoarseStageIndex).MyWall(ret).W / 2.0
                        If ((DesignSections(CoarseStageIndex).MyWall(ret).UsePileOffset = True And DesignSections(CoarseStageIndex).MyWall(ret).WallType = 0) Or DesignSections(CoarseStageIndex).MyWall(ret).WallType = 3) Then
                            PointSelectX(1) += DesignSections(CoarseStageIndex).MyWall(ret).PileOffset

                        End If


                        PointSelectY(1) = Zcur
                        Try
                            AddNewFixity(DesignSections(CoarseStageIndex).Supports, False, PointSelectX(1), PointSelectY(1), CoarseStageIndex, ExStage)
                        Catch ex0 As Exception

                        End Try
                        ' There is no jump to EndCommand here, so the remaining IsActive checks
                        ' still run; only the one that is active does anything.
                        ClickIs = 0
                        ExamineAllLinks(CoarseStageIndex, DesignSections)
                        DrawRoutines123()
                    End If

                End If
            End If

            If IsActive("PushAddSpring") Then
                Txt = MTXT_Command.Text
                Ans = TEXT_ToCoordinates(Txt, Xcoord, Ycoord, Zcoord, " ", False, True)
                If Ans = True Then
                    Xcur = Xcoord
                    Zcur = Ycoord
                    ret = DetectWall(DesignSections(CoarseStageIndex), Xcur, Zcur, True, True, ExStage)
                    If ret >= 0 Then
                        PointSelectX(1) = DesignSections(CoarseStageIndex).MyWall(ret).X + DesignSections(CoarseStageIndex).MyWall(ret).W / 2.0
                        If ((DesignSections(CoarseStageIndex).MyWall(ret).UsePileOffset = True And DesignSections(CoarseStageIndex).MyWall(ret).WallType = 0) Or DesignSections(CoarseStageIndex).MyWall(ret).WallType = 3) Then
                            PointSelectX(1) += DesignSections(CoarseStageIndex).MyWall(ret).PileOffset

                        End If


                        PointSelectY(1) = Zcur
                        Try
                            ' The spring is created at the mid-thickness point with the constant
                            ' 1000.
                            AddNewSpring(DesignSections(CoarseStageIndex).Supports, False, PointSelectX(1), PointSelectY(1), 1000, CoarseStageIndex, ExStage)
                        Catch ex0 As Exception

                        End Try
                        ClickIs = 0
                        ExamineAllLinks(CoarseStageIndex, DesignSections)
                        DrawRoutines123()
                        GoTo EndCommand
                    End If

                End If
            End If
            If IsActive("PushAddFooting") Then
                Dim tfooting As FRM_Footing
                Txt = MTXT_Command.Text
                ' The fourth argument is True here and for buildings, unlike the other commands.
                ' The third parsed value, Zcoord, later becomes the footing's Y.
                Ans = TEXT_ToCoordinates(Txt, Xcoord, Ycoord, Zcoord, " ", True, True)
                If Ans = True Then
                    Xcur = Xcoord
                    Zcur = Ycoord
                    ClickIs += 1
                    Dim YS As Double
                    Dim FootingIndex As Integer
                    Try

                        ' Footings grows by one slot. For example, an upper bound of 2 gives a new
                        ' footing at index 3, which Default_Footing fills using the surface level
                        ' YS at Xcur.
                        FootingIndex = Footings.GetUpperBound(0)
                        FootingIndex += 1
                        ReDim Preserve Footings(FootingIndex)
                        YS = Y_Surface(ExStage, Xcur, DesignSections(CoarseStageIndex).Stages(ExStage), DesignSections(CoarseStageIndex).MyWall(0))

                        Default_Footing(Xcur, YS, Footings(FootingIndex), FootingIndex, ExStage, DesignSections(CoarseStageIndex).Stages, DesignSections(CoarseStageIndex).MyInfo.UnitSystem, DesignSections(CoarseStageIndex).MyWall(0), nStage)
                        Footings(FootingIndex).Y = Zcoord
                    Catch ex1 As Exception
                        ' GetUpperBound on a Footings array that is Nothing throws, so this path
                        ' creates a one-slot array and fills slot 0 the same way.
                        If Footings Is Nothing Then
                            ReDim Preserve Footings(0)
                            FootingIndex = 0
                        End If
                        YS = Y_Surface(ExStage, Xcur, DesignSections(CoarseStageIndex).Stages(ExStage), DesignSections(CoarseStageIndex).MyWall(0))
                        Default_Footing(Xcur, YS, Footings(FootingIndex), FootingIndex, ExStage, DesignSections(CoarseStageIndex).Stages, DesignSections(CoarseStageIndex).MyInfo.UnitSystem, DesignSections(CoarseStageIndex).MyWall(0), nStage)
                        Footings(FootingIndex).Y = Zcoord
                    End Try
                    Try
                        ' FRM_Footing is given the new footing index. A failure to build it is
                        ' swallowed, and the command text is still cleared.
                        tfooting = New FRM_Footing(0, FootingIndex, DesignSections(CoarseStageIndex).MyInfo.UnitSystem, ExStage, False, -1, -1, -1, CoarseStageIndex)
                    Catch ex0 As Exception

                    End Try

                    GoTo EndCommand
                End If
            End If

            If IsActive("PushAddBuilding") Then
                Txt = MTXT_Command.Text
                Ans = TEXT_ToCoordinates(Txt, Xcoord, Ycoord, Zcoord, " ", True, True)
                If Ans = True Then
                    Xcur = Xcoord
                    Zcur = Ycoord
                    Try
                        ' A building is placed using the first and third typed values; the second
                        ' value only updates Zcur.
                        AddNewBuilding(Xcur, Zcoord, CoarseStageIndex)

                    Catch ex0 As Exception

                    End Try
                End If
            End If
        End If
EndCommand:
        ' Reached after Enter or Escape. It empties the command box and redraws, then skips the
        ' per-character handling.
        MTXT_Command.Text = ""
        DrawRoutines123()
        GoTo EndKey
EndJA:


        Dim Lun As Integer
        Dim TXT2 As String

        ' Backspace trims one character into TXT2. For example, "AB" gives Lun 1 and "A", a single
        ' character gives "", and empty text gives Lun -1, so neither branch runs.
        If i = Keys.Back Then 'Backspace on the keyboard
            Try
                TXT2 = MTXT_Command.Text
                Lun = TXT2.Length - 1

                If Lun > 0 Then
                    TXT2 = TXT2.Substring(0, Lun)
                ElseIf Lun = 0 Then
                    TXT2 = ""
                End If
            Catch ex1 As Exception

            End Try

        Else
            ' Any other key is copied into TXT2 as a one-character string.
            TXT2 = ex.KeyChar

            Try

            Catch ex1 As Exception

            End Try


        End If
EndKey:
        ' Every path, including Escape, Enter and ordinary keys, finishes here.
        UpdateCurrentCommand()
    End Sub

End Class
