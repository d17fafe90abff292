' Reconciles the items attached to a wall with that wall's new geometry after the wall is
' redefined in design section nSectionCur. It first finds the wall's full vertical extent over
' every stage, and for a two-wall section the extent of the opposite wall too. It then walks the
' supports, surcharges, line loads, moment loads and prescribed loads, erasing any that now fall
' outside that extent, either after a Yes/No prompt or automatically when prompting is off. The
' items that remain are shifted by the wall's horizontal move from XwallInitial. Afterwards it
' realigns the stage soil surfaces with the wall face, repositions wall elements, refreshes wale
' beam support coordinates and rechecks support lengths, with each phase in its own Try so a
' failure in one still lets later phases run.
Partial Module MOD_DesignSections
    '******************************************************
    '*****CHECK ON STRUCTURAL ELEMENT DEFINITION DURING****
    '*****DEFINITION OF WALL                             ****
    '******************************************************
    Public Sub ExamineWallItems(ByVal MyW1 As Wall, ByVal nW As Integer, ByRef nSectionCur As Integer, ByRef XwallInitial As Double, ByVal PromtForWarnings As Boolean, ByRef GetValues As Boolean)
        Dim Ind, i, j, Ans As Integer
        Dim UseStageTop, UseStageTopR As Boolean
        Dim MyMsg As String
        Dim cap As String
        Dim ContinueExam As Boolean
        ' Start from the wall's own span, from its top down to top minus length; the stage loop
        ' below can only widen it. Example: Top 0 and L 12 give a range from -12 to 0.
        Dim CurrentWallTop As Double = MyW1.Top
        Dim CurrentWallBot As Double = MyW1.Top - MyW1.L
        Dim CurrentWallTopR As Double
        Dim CurrentWallBotR As Double
        Dim TempTopWall As Double
        Dim TempBottomWall As Double
        Dim TempTopRightWall As Double
        Dim TempBottomRightWall As Double
        Dim rCount As Double
        ' The range is the union over all stages: the top takes the maximum and the bottom the
        ' minimum of each stage's active wall. An exception keeps whatever range was reached so
        ' far.
        Try
            Ind = DesignSections(nSectionCur).Stages.GetUpperBound(0)
            i = 0
            Do While i <= Ind
                TempTopWall = ReturnActiveWallTop(MyW1, i, DesignSections(nSectionCur), nW, UseStageTop)
                TempBottomWall = ReturnActiveWallBottom(MyW1, i, DesignSections(nSectionCur), nW, UseStageTop)
                CurrentWallTop = Math.Max(CurrentWallTop, TempTopWall)
                CurrentWallBot = Math.Min(CurrentWallBot, TempBottomWall)
                i = i + 1
            Loop
        Catch ex1 As Exception
        End Try
        'EXAMINE NEW CONFIGURATION FOR ANY STRUCTURAL ELEMENTS
        If DesignSections(nSectionCur).UseRightWall Then
            ' rCount picks the opposite wall: index 1 when wall 0 is being edited and index 0 when
            ' wall 1 is, so the R range always describes the wall not being edited.
            rCount = 1.0#
            If nW = 1 Then
                rCount = 0
            End If
            CurrentWallTopR = DesignSections(nSectionCur).MyWall(rCount).Top
            CurrentWallBotR = DesignSections(nSectionCur).MyWall(rCount).Top - DesignSections(nSectionCur).MyWall(rCount).L
            ' Same union over the right-side stage list for the opposite wall; these values feed
            ' only the two-wall support check below.
            For i = 0 To DesignSections(nSectionCur).StagesR.GetUpperBound(0)
                TempTopRightWall = ReturnActiveWallTop(DesignSections(nSectionCur).MyWall(rCount), i, DesignSections(nSectionCur), rCount, UseStageTop)
                TempBottomRightWall = ReturnActiveWallBottom(DesignSections(nSectionCur).MyWall(rCount), i, DesignSections(nSectionCur), rCount, UseStageTop)
                CurrentWallTopR = Math.Max(CurrentWallTopR, TempTopRightWall)
                CurrentWallBotR = Math.Min(CurrentWallBotR, TempBottomRightWall)
            Next
        End If
        Try
            ' Erasing shifts array indices and shrinks the upper bound, so after every erasure the
            ' For is left and the scan restarts from index 0. The Do loop ends only after a pass
            ' with no erasure, and an item refused earlier is asked about again on each restart.
            ContinueExam = True
            Do While ContinueExam
                ContinueExam = False
                Ans = DesignSections(nSectionCur).Supports.GetUpperBound(0)
                For j = 0 To Ans
                    ' Supports tied to this wall alone have WallIndexEnd -1 and must lie within
                    ' the wall's range; a Z above CurrentWallTop or below CurrentWallBot triggers
                    ' erasure.
                    If DesignSections(nSectionCur).Supports(j).WallIndex = nW And DesignSections(nSectionCur).Supports(j).WallIndexEnd = -1 Then
                        If DesignSections(nSectionCur).Supports(j).Z > CurrentWallTop Or DesignSections(nSectionCur).Supports(j).Z < CurrentWallBot Then
                            MyMsg = "WARNING: THIS ACTION WILL ERASE SUPPORT " & j & vbCrLf
                            MyMsg = MyMsg & "DO YOU WANT TO PROCEED?"
                            If PromtForWarnings = True Then
                                ' MsgBox returns 6 for Yes and 7 for No; with prompting off, 6 is
                                ' forced so the item is erased without asking.
                                Ind = CInt(MsgBox(MyMsg, MsgBoxStyle.YesNo))
                            Else
                                Ind = 6
                            End If
                            Select Case Ind
                                Case 6 'yes
                                    Erase_Support(j, DesignSections(nSectionCur).Supports, DesignSections(nSectionCur), True)
                                    ContinueExam = True
                                    Exit For
                                Case 7 'no
                                    ' Refusing keeps the support and moves on. GetValues is only
                                    ' ever cleared here, never set to True, so the caller learns
                                    ' that an out-of-range item was kept.
                                    GetValues = False
                            End Select 'SUPPORT
                        End If
                    End If
                    ' Supports connecting two different walls are checked for any wall pair, not
                    ' just nW, against the overlap of both ranges: the lower of the two tops and
                    ' the higher of the two bottoms. The two branches never both apply to one
                    ' support, since one needs WallIndexEnd -1 and the other 0 or more.
                    If DesignSections(nSectionCur).Supports(j).WallIndex >= 0 And DesignSections(nSectionCur).Supports(j).WallIndexEnd >= 0 And DesignSections(nSectionCur).Supports(j).WallIndex <> DesignSections(nSectionCur).Supports(j).WallIndexEnd Then
                        If DesignSections(nSectionCur).Supports(j).Z > Math.Min(CurrentWallTop, CurrentWallTopR) Or DesignSections(nSectionCur).Supports(j).Z < Math.Max(CurrentWallBot, CurrentWallBotR) Then
                            MyMsg = "WARNING: THIS ACTION WILL ERASE SUPPORT " & j & vbCrLf
                            MyMsg = MyMsg & "DO YOU WANT TO PROCEED?"
                            If PromtForWarnings = True Then
                                Ind = CInt(MsgBox(MyMsg, MsgBoxStyle.YesNo))
                            Else
                                Ind = 6
                            End If
                            Select Case Ind
                                Case 6 'yes
                                    Erase_Support(j, DesignSections(nSectionCur).Supports, DesignSections(nSectionCur), True)
                                    ContinueExam = True
                                    Exit For
                                Case 7 'no
                                    GetValues = False
                            End Select 'SUPPORT
                        End If
                    End If
                Next
            Loop

            ' Items on this wall follow it horizontally by adding the wall's shift to their X.
            ' Example: XwallInitial 2.0, new X 2.5 and support X 2.3 give a support X of 2.8. Only
            ' supports whose start wall is nW move.
            If (MyW1.X - XwallInitial) <> 0 Then

                For j = 0 To DesignSections(nSectionCur).Supports.GetUpperBound(0)
                    If DesignSections(nSectionCur).Supports(j).WallIndex = nW Then
                        DesignSections(nSectionCur).Supports(j).X = DesignSections(nSectionCur).Supports(j).X + (MyW1.X - XwallInitial)
                    End If
                Next
            End If
        Catch ex As Exception
            ' Jumping to the next label only skips the rest of this block; each later block runs
            ' either way.
            GoTo a4
        End Try
a4:
        Try
            ContinueExam = True
            Do While ContinueExam
                ContinueExam = False
                Ans = DesignSections(nSectionCur).Surcharges.GetUpperBound(0)
                For j = 0 To Ans
                    If DesignSections(nSectionCur).Surcharges(j).IsOnWall And DesignSections(nSectionCur).Surcharges(j).WallIndex = nW Then
                        ' A surcharge is out of range when its first Z row lies above the wall top
                        ' or its second row lies below the wall bottom.
                        If DesignSections(nSectionCur).Surcharges(j).Z(0, 0) > CurrentWallTop Or DesignSections(nSectionCur).Surcharges(j).Z(1, 0) < CurrentWallBot Then
                            MyMsg = "WARNING: THIS ACTION WILL ERASE SURCHARGE " & j & vbCrLf
                            MyMsg = MyMsg & "DO YOU WANT TO PROCEED?"
                            If PromtForWarnings = True Then
                                Ind = CInt(MsgBox(MyMsg, MsgBoxStyle.YesNo))
                            Else
                                Ind = 6
                            End If
                            Select Case Ind
                                Case 6 'yes
                                    Erase_Surcharge(j, DesignSections(nSectionCur).Surcharges)
                                    ContinueExam = True
                                    Exit For
                                Case 7 'no
                                    GetValues = False
                            End Select 'surcharge
                        End If
                    End If
                Next
            Loop
            ' Both X ends of an on-wall surcharge move by the wall shift; with no shift the
            ' addition leaves them unchanged.
            For j = 0 To DesignSections(nSectionCur).Surcharges.GetUpperBound(0)
                If DesignSections(nSectionCur).Surcharges(j).IsOnWall And DesignSections(nSectionCur).Surcharges(j).WallIndex = nW Then
                    DesignSections(nSectionCur).Surcharges(j).X(0) = DesignSections(nSectionCur).Surcharges(j).X(0) + (MyW1.X - XwallInitial)
                    DesignSections(nSectionCur).Surcharges(j).X(1) = DesignSections(nSectionCur).Surcharges(j).X(1) + (MyW1.X - XwallInitial)
                End If
            Next
        Catch ex As Exception
            GoTo a5
        End Try
a5:
        Try
            ContinueExam = True
            Do While ContinueExam
                ContinueExam = False
                Ans = DesignSections(nSectionCur).LineLoads.GetUpperBound(0)
                For j = 0 To Ans
                    If DesignSections(nSectionCur).LineLoads(j).IsOnWall And DesignSections(nSectionCur).LineLoads(j).WallIndex = nW Then
                        ' A line load is located by the single elevation Z(0), which is compared
                        ' against both ends of the range.
                        If DesignSections(nSectionCur).LineLoads(j).Z(0) > CurrentWallTop Or DesignSections(nSectionCur).LineLoads(j).Z(0) < CurrentWallBot Then
                            MyMsg = "WARNING: THIS ACTION WILL ERASE LINE LOAD " & j & vbCrLf
                            MyMsg = MyMsg & "DO YOU WANT TO PROCEED?"
                            If PromtForWarnings = True Then
                                Ind = CInt(MsgBox(MyMsg, MsgBoxStyle.YesNo))
                            Else
                                Ind = 6
                            End If
                            Select Case Ind
                                Case 6 'yes
                                    Erase_LineLoad(j, DesignSections(nSectionCur).LineLoads)
                                    ContinueExam = True
                                    Exit For
                                Case 7 'no
                                    GetValues = False
                            End Select 'LINE LOAD
                        End If
                    End If
                Next
            Loop
            For j = 0 To DesignSections(nSectionCur).LineLoads.GetUpperBound(0)
                If DesignSections(nSectionCur).LineLoads(j).IsOnWall And DesignSections(nSectionCur).LineLoads(j).WallIndex = nW Then
                    DesignSections(nSectionCur).LineLoads(j).X = DesignSections(nSectionCur).LineLoads(j).X + (MyW1.X - XwallInitial)
                End If
            Next
        Catch ex As Exception
            GoTo a6
        End Try
a6:
        Try
            ContinueExam = True
            Do While ContinueExam
                ContinueExam = False
                Ans = DesignSections(nSectionCur).MomentLoads.GetUpperBound(0)
                For j = 0 To Ans
                    ' Moment loads and prescribed loads are matched by WallIndex alone, with no
                    ' IsOnWall flag, and each kind is removed through its own deletion routine.
                    If DesignSections(nSectionCur).MomentLoads(j).WallIndex = nW Then
                        If DesignSections(nSectionCur).MomentLoads(j).Z > CurrentWallTop Or DesignSections(nSectionCur).MomentLoads(j).Z < CurrentWallBot Then
                            MyMsg = "WARNING: THIS ACTION WILL ERASE LINE LOAD " & j & vbCrLf
                            MyMsg = MyMsg & "DO YOU WANT TO PROCEED?"
                            If PromtForWarnings = True Then
                                Ind = CInt(MsgBox(MyMsg, MsgBoxStyle.YesNo))
                            Else
                                Ind = 6
                            End If
                            Select Case Ind
                                Case 6 'yes
                                    DesignSections(nSectionCur).MomentLoads(j).DeleteMomentLoad(DesignSections(nSectionCur).MomentLoads, j)
                                    ContinueExam = True
                                    Exit For
                                Case 7 'no
                                    GetValues = False
                            End Select 'MomentLoad
                        End If
                    End If
                Next
            Loop
            For j = 0 To DesignSections(nSectionCur).MomentLoads.GetUpperBound(0)
                If DesignSections(nSectionCur).MomentLoads(j).WallIndex = nW Then
                    DesignSections(nSectionCur).MomentLoads(j).X = DesignSections(nSectionCur).MomentLoads(j).X + (MyW1.X - XwallInitial)
                End If
            Next
        Catch ex As Exception
            GoTo a7
        End Try
a7:
        Try
            ContinueExam = True
            Do While ContinueExam
                ContinueExam = False
                Ans = DesignSections(nSectionCur).PrescribedLoads.GetUpperBound(0)
                For j = 0 To Ans
                    If DesignSections(nSectionCur).PrescribedLoads(j).WallIndex = nW Then
                        If DesignSections(nSectionCur).PrescribedLoads(j).Z > CurrentWallTop Or DesignSections(nSectionCur).PrescribedLoads(j).Z < CurrentWallBot Then
                            MyMsg = "WARNING: THIS ACTION WILL ERASE PRESCRIBED LOAD " & j & vbCrLf
                            MyMsg = MyMsg & "DO YOU WANT TO PROCEED?"
                            If PromtForWarnings = True Then
                                Ind = CInt(MsgBox(MyMsg, MsgBoxStyle.YesNo))
                            Else
                                Ind = 6
                            End If
                            Select Case Ind
                                Case 6 'yes
                                    Delete_PrescribedLoad(DesignSections(nSectionCur).PrescribedLoads, j)
                                    ContinueExam = True
                                    Exit For
                                Case 7 'no
                                    GetValues = False
                            End Select
                        End If 'PRESCRIBED LOAD
                    End If
                Next
            Loop
            For j = 0 To DesignSections(nSectionCur).PrescribedLoads.GetUpperBound(0)
                If DesignSections(nSectionCur).PrescribedLoads(j).WallIndex = nW Then
                    DesignSections(nSectionCur).PrescribedLoads(j).X = DesignSections(nSectionCur).PrescribedLoads(j).X + (MyW1.X - XwallInitial)
                End If
            Next
        Catch ex As Exception
            GoTo a8
        End Try
a8:
        ' For wall type 6 this message is shown whatever PromtForWarnings says; LangNumber 1
        ' selects the alternate-language text and caption.
        If MyW1.WallType = 6 Then
            MyMsg = "For conventional analysis only first user beam is used." & vbCrLf
            MyMsg = MyMsg & "For Spring Analysis, ALL beams are used."
            cap = "DeepXcav: Warning"
            If LangNumber = 1 Then
                MyMsg = "Nell' analisi all'equilibrio limite viene utilizzato solo il primo tratto di paratia " & vbCrLf
                MyMsg = MyMsg & "Nell' analisi NL vengono usati tutti i tratti."
                cap = "Paratie Plus: Avviso"
            End If
            MsgBox(MyMsg, MsgBoxStyle.OkOnly, cap)
        End If
        'recheck soil geometry.......
        If MyW1.WallType <> 7 Then
            Try
                Select Case nW
                    Case 0 '  LEFT
                        For i = 0 To DesignSections(nSectionCur).Stages.GetUpperBound(0)
                            ' For the left wall, each stage's right surface starts at the wall's
                            ' right face. In a two-wall section, the right-wall stage's left
                            ' surface is set to the same X so both sides meet.
                            DesignSections(nSectionCur).Stages(i).SurfaceR(0).X = MyW1.X + MyW1.W
                            If DesignSections(nSectionCur).UseRightWall Then
                                DesignSections(nSectionCur).StagesR(i).SurfaceL(0).X = DesignSections(nSectionCur).Stages(i).SurfaceR(0).X
                            End If
                        Next
                    Case 1 '  RIGHT
                        ' This loop takes its bound from Stages while writing StagesR, so StagesR
                        ' needs at least as many entries; otherwise the exception jumps to a9.
                        For i = 0 To DesignSections(nSectionCur).Stages.GetUpperBound(0)
                            ' And binds tighter than Or, so the offset is always added for type 3
                            ' and for type 0 only when UsePileOffset is set. Example: X 10, W 0.6
                            ' and offset 0.2 give 10.8 instead of 10.6.
                            If MyW1.UsePileOffset = True And MyW1.WallType = 0 Or MyW1.WallType = 3 Then
                                DesignSections(nSectionCur).StagesR(i).SurfaceR(0).X = MyW1.X + MyW1.W + MyW1.PileOffset
                            Else
                                DesignSections(nSectionCur).StagesR(i).SurfaceR(0).X = MyW1.X + MyW1.W
                            End If
                        Next
                End Select
            Catch ex As Exception
                GoTo a9
            End Try
        End If
a9:
        Try
            For j = 0 To DesignSections(nSectionCur).WallElements.GetUpperBound(0)
                If DesignSections(nSectionCur).WallElements(j).WallIndex = nW Then
                    ' Wall elements on this wall re-examine their position against the section's
                    ' stored wall nW rather than MyW1, using the module-level WallSections.
                    DesignSections(nSectionCur).WallElements(j).ExaminePosition(DesignSections(nSectionCur).MyWall(nW), WallSections)
                End If
            Next
        Catch ex As Exception
            GoTo a10
        End Try
a10: 'wale system
        Try
            For j = 0 To DesignSections(nSectionCur).WaleBeams.GetUpperBound(0)
                ' Every wale beam re-reads support coordinates because supports may have been
                ' erased or shifted above; an exception on one beam stops the loop for the rest.
                DesignSections(nSectionCur).WaleBeams(j).PassSupportCoordinates(DesignSections(nSectionCur), 0, WaleSections, j)
            Next
        Catch ex As Exception
            GoTo FINE2
        End Try
FINE2:
        Try
            ' Support lengths are rechecked last, after the erasures, shifts and surface changes,
            ' and any error here is ignored.
            Recheck_SupportLengths(DesignSections(nSectionCur).Supports, DesignSections(nSectionCur).MyWall, DesignSections(nSectionCur).Stages, DesignSections(nSectionCur).ProjectInfo, DesignSections(nSectionCur))
        Catch ex As Exception
        End Try
    End Sub
End Module
