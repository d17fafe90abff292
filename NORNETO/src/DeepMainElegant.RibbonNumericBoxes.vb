Partial Public Class DeepMainElegant

#Region "Numeric boxes of the ribbon"

    ''' <summary>
    ''' Asks whether a stage option is to be written to every stage, with the same texts as the
    ''' tieback FS box. Returns True on Yes.
    ''' </summary>
    Private Function AskApplyToAllStages() As Boolean
        ' The English question and title are the defaults; LangNumber 1 replaces both with the
        ' Italian texts, and any other value keeps the English ones.
        Dim tString As String = "Would you like to apply this change to all stages?"
        Dim tTitle As String = "Warning: Apply to all stages?"
        If LangNumber = 1 Then
            tTitle = "ParatiePlus: Avviso"
            tString = "Si desidera applicare la modifica a tutte le fasi?"
        End If
        ' Only a Yes answer gives True, so every caller treats No as "current stage only" and
        ' widens its stage range only on True.
        Return MsgBox(tString, MsgBoxStyle.YesNo, tTitle) = MsgBoxResult.Yes
    End Function

    ''' <summary>
    ''' Common Validating of the ribbon number boxes: the text must be a number. Non-numeric or
    ''' empty text keeps the focus in the box.
    ''' </summary>
    Private Sub RTXT_Number_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles _
        RTXT_SurfaceEL_EL.Validating, RTXT_SurfaceEL_R.Validating, RTXT_SurfaceEL_Center.Validating, TXT_Zcut.Validating
        ' The Double is never used afterwards; assigning the late-bound sender.Text to it is what
        ' forces the conversion, and a failed conversion lands in the Catch.
        Dim tempD As Double
        Try
            tempD = sender.Text
        Catch ex As Exception
            ' Cancelling the Validating event keeps the focus in the box, so its Validated handler
            ' does not run until the text converts.
            e.Cancel = True
        End Try
    End Sub

    ''' <summary>
    ''' Validating of the boxes that take a value of zero or more (seismic coefficients, wall
    ''' friction).
    ''' </summary>
    Private Sub RTXT_NonNegative_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles _
        RTXT_EQ_Ax.Validating, RTXT_EQ_Az.Validating, RTXT_EQ_B.Validating, RTXT_Wall1_D.Validating, RTXT_Wall2_D.Validating
        Dim tempD As Double
        Try
            ' The range check runs inside the same Try as the conversion, so an unconvertible text
            ' and a negative number both end in the Catch and cancel the edit; for example "-0.1"
            ' converts and then throws here.
            tempD = sender.Text
            If tempD < 0 Then Throw New Exception("Enter a value of zero or more")
        Catch ex As Exception
            e.Cancel = True
        End Try
    End Sub

    ''' <summary>
    ''' Validating of the boxes that take a value greater than zero (allowable crack widths).
    ''' </summary>
    Private Sub TXT_Positive_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles _
        TXT_CrackLongTerm.Validating, TXT_CrackShortTerm.Validating
        Dim tempD As Double
        Try
            tempD = sender.Text
            ' Zero is rejected as well as negatives, so "0" cancels the edit while "0.001" passes.
            If tempD <= 0 Then Throw New Exception("Enter a value greater than zero")
        Catch ex As Exception
            e.Cancel = True
        End Try
    End Sub

    ''' <summary>
    ''' The wall element size must be greater than zero and at most a fortieth of the wall
    ''' length, the same limit the wall form applies.
    ''' </summary>
    Private Sub TXT_DeltaZ_Validating(sender As Object, e As System.ComponentModel.CancelEventArgs) Handles TXT_DeltaZ.Validating
        Dim tempD As Double
        Try
            tempD = sender.Text
            If tempD <= 0 Then Throw New Exception("Enter a value greater than zero")
            ' The wall length is read from the parent section, the same section the Validated
            ' handler later writes DELTA to.
            Dim ds As Integer = GetMyDSparent(DesignSections, nDesignSection)
            Dim L As Double = DesignSections(ds).MyWall(0).L
            ' When L is not positive the L/40 limit is skipped and only the positive check
            ' applies. For example, with L = 20 the largest accepted size is 20 / 40 = 0.5, so 0.6
            ' is cancelled and 0.5 passes.
            If L > 0 And tempD > L / 40 Then Throw New Exception("The element size must not exceed L/40")
        Catch ex As Exception
            e.Cancel = True
        End Try
    End Sub

    '=========== Seismic coefficients (stage EQ_ax, EQ_ay, EQ_B) ===========

    ''' <summary>
    ''' Writes one seismic value of the stage shown. nWINDEX 0 writes Stages and 1 writes
    ''' StagesR, as UpdateNewGUIdesignSection reads them. Nothing is written, and nothing is asked,
    ''' when the value equals the stored one, so the Validated that follows ValueChanged is a no-op.
    ''' Which: 0 EQ_ax, 1 EQ_ay, 2 EQ_B.
    ''' </summary>
    Private Sub SetStageSeismicValue(ByVal Which As Integer, ByVal tempD As Double)
        ' While the tabs are being filled from data, ValueChanged fires for programmatic changes;
        ' this exit keeps those from being written back or from raising the question.
        If MyTabsAreUpdatingNow Then Exit Sub
        ' The brackets are needed because the language is case-insensitive, so iS would otherwise
        ' read as the Is keyword.
        Dim ds, [iS], j, j0, j1 As Integer
        Try
            ds = GetMyDSparent(DesignSections, nDesignSection)
            [iS] = DesignSections(nDesignSection).StageCur
            Dim ST As Stage
            ' ST is only read, to fetch the stored value for the comparison below; the writes go
            ' through DesignSections directly.
            If nWINDEX = 1 Then ST = DesignSections(ds).StagesR([iS]) Else ST = DesignSections(ds).Stages([iS])
            Dim tOld As Double
            ' A Which outside 0 to 2 leaves tOld at 0 and matches no case in the loop, so nothing
            ' is stored for it.
            Select Case Which
                Case 0
                    tOld = ST.EQ_ax
                Case 1
                    tOld = ST.EQ_ay
                Case 2
                    tOld = ST.EQ_B
            End Select
            ' This Exit Sub leaves the whole method, so the link check, view refresh and
            ' Invalidate at the end are skipped as well when the value is unchanged.
            If tOld = tempD Then Exit Sub

            j0 = [iS]
            j1 = [iS]
            ' The default range is the current stage alone. For example, with five stages and
            ' stage 2 shown, No writes stage 2 only and Yes writes stages 0 to 4.
            If AskApplyToAllStages() Then
                j0 = 0
                ' The upper bound is taken from Stages in both branches, and the StagesR loop
                ' below uses the same range.
                j1 = DesignSections(ds).Stages.GetUpperBound(0)
            End If
            For j = j0 To j1
                If nWINDEX = 1 Then
                    Select Case Which
                        Case 0
                            DesignSections(ds).StagesR(j).EQ_ax = tempD
                        Case 1
                            DesignSections(ds).StagesR(j).EQ_ay = tempD
                        Case 2
                            DesignSections(ds).StagesR(j).EQ_B = tempD
                    End Select
                Else
                    Select Case Which
                        Case 0
                            DesignSections(ds).Stages(j).EQ_ax = tempD
                        Case 1
                            DesignSections(ds).Stages(j).EQ_ay = tempD
                        Case 2
                            DesignSections(ds).Stages(j).EQ_B = tempD
                    End Select
                End If
            Next
            ' This is reached only after at least one stage was written, because an equal value
            ' exits above.
            ResetCalculatedDesignSection(DesignSections(ds), False)
            Try
                ' A failing tree update is swallowed here, so it does not route through the outer
                ' Catch.
                Update_GenTreeStageAssumptions(ds, [iS], DesignSections, TREE_ALL)
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
        ' These run after a write and after any exception, but not after the early exits above.
        ExamineAllLinks(ds, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

    Private Sub RTXT_EQ_Ax_Validated(sender As Object, e As EventArgs) Handles RTXT_EQ_Ax.Validated
        Try
            ' CDbl of the numeric Value is wrapped so a failed conversion simply stores nothing.
            SetStageSeismicValue(0, CDbl(RTXT_EQ_Ax.Value))
        Catch ex As Exception
        End Try
    End Sub

    Private Sub RTXT_EQ_Ax_ValueChanged(sender As Object, e As EventArgs) Handles RTXT_EQ_Ax.ValueChanged
        ' ValueChanged and Validated share the same path, so a spin or typed change is stored at
        ' once and the later Validated finds an equal value.
        RTXT_EQ_Ax_Validated(sender, e)
    End Sub

    Private Sub RTXT_EQ_Ax_KeyDown(sender As Object, e As KeyEventArgs) Handles RTXT_EQ_Ax.KeyDown
        Dim Ea As EventArgs
        Try
            ' Key value 13 is Enter. Ea is left as Nothing because the Validated handler does not
            ' read its e argument.
            If e.KeyValue = 13 Then RTXT_EQ_Ax_Validated(sender, Ea)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub RTXT_EQ_Az_Validated(sender As Object, e As EventArgs) Handles RTXT_EQ_Az.Validated
        Try
            SetStageSeismicValue(1, CDbl(RTXT_EQ_Az.Value))
        Catch ex As Exception
        End Try
    End Sub

    Private Sub RTXT_EQ_Az_ValueChanged(sender As Object, e As EventArgs) Handles RTXT_EQ_Az.ValueChanged
        RTXT_EQ_Az_Validated(sender, e)
    End Sub

    Private Sub RTXT_EQ_Az_KeyDown(sender As Object, e As KeyEventArgs) Handles RTXT_EQ_Az.KeyDown
        Dim Ea As EventArgs
        Try
            If e.KeyValue = 13 Then RTXT_EQ_Az_Validated(sender, Ea)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub RTXT_EQ_B_Validated(sender As Object, e As EventArgs) Handles RTXT_EQ_B.Validated
        Dim tempD As Double
        Try
            ' EQ_B is read from Text rather than Value, so it goes through the late-bound Double
            ' conversion.
            tempD = RTXT_EQ_B.Text
            ' Negatives become 0 here as a second guard behind RTXT_NonNegative_Validating; for
            ' example "-0.2" would be stored as 0.
            tempD = Math.Max(tempD, 0)
            SetStageSeismicValue(2, tempD)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub RTXT_EQ_B_KeyDown(sender As Object, e As KeyEventArgs) Handles RTXT_EQ_B.KeyDown
        Dim Ea As EventArgs
        Try
            If e.KeyValue = 13 Then RTXT_EQ_B_Validated(sender, Ea)
        Catch ex As Exception
        End Try
    End Sub

    '=========== Ground surface elevations ===========

    ' RTXT_SURFACE_L/C/R_Validated (the surface level itself) are in DeepMainElegant.ProjectFilesOptionWorkers.vb; the
    ' Validated events of the boxes are routed to them here.

    Private Sub RTXT_SurfaceEL_EL_Validated(sender As Object, e As EventArgs) Handles RTXT_SurfaceEL_EL.Validated
        ' The ribbon box only forwards; the level itself is written by RTXT_SURFACE_L_Validated.
        RTXT_SURFACE_L_Validated(sender, e)
    End Sub

    Private Sub RTXT_SurfaceEL_R_Validated(sender As Object, e As EventArgs) Handles RTXT_SurfaceEL_R.Validated
        RTXT_SURFACE_R_Validated(sender, e)
    End Sub

    Private Sub RTXT_SurfaceEL_EL_KeyDown(sender As Object, e As KeyEventArgs) Handles RTXT_SurfaceEL_EL.KeyDown
        Dim J As EventArgs
        Try
            If e.KeyValue = 13 Then
                ' Enter writes the level directly, without waiting for the box to lose focus.
                RTXT_SURFACE_L_Validated(sender, J)
                ' Enter moves through the boxes from left to right; the right and centre boxes
                ' send the focus back to the left one. Leaving a box this way can raise its
                ' Validated again, which writes the same value.
                RTXT_SurfaceEL_R.Focus()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub RTXT_SurfaceEL_Center_KeyDown(sender As Object, e As KeyEventArgs) Handles RTXT_SurfaceEL_Center.KeyDown
        Dim J As EventArgs
        Try
            If e.KeyValue = 13 Then
                ' The centre box is written through RTXT_SURFACE_C_Validated on Enter.
                RTXT_SURFACE_C_Validated(sender, J)
                RTXT_SurfaceEL_EL.Focus()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub RTXT_SurfaceEL_R_KeyDown(sender As Object, e As KeyEventArgs) Handles RTXT_SurfaceEL_R.KeyDown
        Dim J As EventArgs
        Try
            If e.KeyValue = 13 Then
                RTXT_SURFACE_R_Validated(sender, J)
                RTXT_SurfaceEL_EL.Focus()
            End If
        Catch ex As Exception
        End Try
    End Sub

    '=========== Toe redesign (DEEP_RED(0)) ===========

    Private Sub RTXT_TOE_DL_Validated(sender As Object, e As EventArgs) Handles RTXT_TOE_DL.Validated, RTXT_TOE_DL.LostFocus
        ' Validated and LostFocus both land here, so one edit can arrive twice; the equality test
        ' below makes the second call store nothing new.
        If MyTabsAreUpdatingNow Then Exit Sub
        Dim ds As Integer
        Dim tempD As Double
        Try
            ds = GetMyDSparent(DesignSections, nDesignSection)
            ' A non-numeric text throws here and is handled by the Catch, which shows the stored
            ' step again.
            tempD = RTXT_TOE_DL.Text
            ' The toe step is a length increment, so it cannot be negative.
            tempD = Math.Max(tempD, 0)
            If tempD <> DesignSections(ds).DEEP_RED(0).Toe_DL Then
                DesignSections(ds).DEEP_RED(0).Toe_DL = tempD
            End If
            ' The box is rewritten with the clamped value, so the user sees what was actually
            ' stored.
            RTXT_TOE_DL.Text = tempD
        Catch ex As Exception
            Try
                ' This inner Try covers the case where ds itself could not be found; the box then
                ' keeps its text.
                RTXT_TOE_DL.Text = DesignSections(ds).DEEP_RED(0).Toe_DL
            Catch ex2 As Exception
            End Try
        End Try
        ExamineAllLinks(ds, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

    Private Sub RTXT_TOE_DL_KeyDown(sender As Object, e As KeyEventArgs) Handles RTXT_TOE_DL.KeyDown
        Dim Ea As EventArgs
        Try
            If e.KeyValue = 13 Then RTXT_TOE_DL_Validated(sender, Ea)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TXT_ToeMinFS_Validated(sender As Object, e As EventArgs) Handles TXT_ToeMinFS.Validated, TXT_ToeMinFS.LostFocus
        If MyTabsAreUpdatingNow Then Exit Sub
        Dim ds As Integer
        Dim tempD As Double
        Try
            ds = GetMyDSparent(DesignSections, nDesignSection)
            tempD = TXT_ToeMinFS.Text
            ' Zero or negative factors jump to the Catch, which puts the stored factor back in the
            ' box.
            If tempD <= 0 Then Throw New Exception("FS must be greater than zero")
            If tempD <> DesignSections(ds).DEEP_RED(0).Toe_FS Then
                DesignSections(ds).DEEP_RED(0).Toe_FS = tempD
            End If
        Catch ex As Exception
            ' Invalid text is replaced by the stored factor.
            Try
                TXT_ToeMinFS.Text = DesignSections(ds).DEEP_RED(0).Toe_FS
            Catch ex2 As Exception
            End Try
        End Try
        ExamineAllLinks(ds, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

    Private Sub TXT_ToeMinFS_KeyDown(sender As Object, e As KeyEventArgs) Handles TXT_ToeMinFS.KeyDown
        Dim Ea As EventArgs
        Try
            If e.KeyValue = 13 Then TXT_ToeMinFS_Validated(sender, Ea)
        Catch ex As Exception
        End Try
    End Sub

    '=========== Wall friction values ===========

    ''' <summary>
    ''' Stores the friction value of wall nW: DFRP (per cent of the soil friction) for friction
    ''' type 1, DFR (angle) for type 2. Type 0 has no value and the box is locked.
    ''' </summary>
    Private Sub SetWallFrictionValue(ByVal nW As Integer, ByRef TB As Elegant.Ui.TextBox)
        ' The same tab-filling guard as the other boxes, so loading a section does not write
        ' friction values.
        If MyTabsAreUpdatingNow Then Exit Sub
        Dim ds As Integer
        Dim tempD As Double
        Try
            ds = GetMyDSparent(DesignSections, nDesignSection)
            ' A wall index beyond the section's walls, such as nW 1 on a single-wall section whose
            ' upper bound is 0, leaves at once and also skips the refresh at the end.
            If DesignSections(ds).MyWall.GetUpperBound(0) < nW Then Exit Sub
            tempD = TB.Text
            ' Negative values are clamped to 0 as a second guard behind
            ' RTXT_NonNegative_Validating.
            tempD = Math.Max(tempD, 0)
            ' Any friction type other than 1 or 2 matches no case, so the typed value is dropped
            ' without a write.
            Select Case DesignSections(ds).MyWall(nW).DFrictionType
                Case 1
                    If tempD <> DesignSections(ds).MyWall(nW).DFRP Then
                        DesignSections(ds).MyWall(nW).DFRP = tempD
                        ' ResetCalculatedDesignSection is called only when a stored value actually
                        ' changed.
                        ResetCalculatedDesignSection(DesignSections(ds), False)
                    End If
                Case 2
                    If tempD <> DesignSections(ds).MyWall(nW).DFR Then
                        DesignSections(ds).MyWall(nW).DFR = tempD
                        ResetCalculatedDesignSection(DesignSections(ds), False)
                    End If
            End Select
        Catch ex As Exception
            Try
                Select Case DesignSections(ds).MyWall(nW).DFrictionType
                    Case 1
                        ' On a failed conversion the box shows the stored value for the active
                        ' type, or 0 for any other type.
                        TB.Text = DesignSections(ds).MyWall(nW).DFRP
                    Case 2
                        TB.Text = DesignSections(ds).MyWall(nW).DFR
                    Case Else
                        TB.Text = 0
                End Select
            Catch ex2 As Exception
            End Try
        End Try
        ExamineAllLinks(ds, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

    Private Sub RTXT_Wall1_D_Validated(sender As Object, e As EventArgs) Handles RTXT_Wall1_D.Validated, RTXT_Wall1_D.LostFocus
        ' The first wall box maps to MyWall(0) and reacts to both Validated and LostFocus.
        SetWallFrictionValue(0, RTXT_Wall1_D)
    End Sub

    Private Sub RTXT_Wall1_D_KeyDown(sender As Object, e As KeyEventArgs) Handles RTXT_Wall1_D.KeyDown
        Dim Ea As EventArgs
        Try
            If e.KeyValue = 13 Then RTXT_Wall1_D_Validated(sender, Ea)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub RTXT_Wall2_D_Validated(sender As Object, e As EventArgs) Handles RTXT_Wall2_D.Validated
        ' The second wall box maps to MyWall(1) and reacts to Validated only.
        SetWallFrictionValue(1, RTXT_Wall2_D)
    End Sub

    Private Sub RTXT_Wall2_D_KeyDown(sender As Object, e As KeyEventArgs) Handles RTXT_Wall2_D.KeyDown
        Dim Ea As EventArgs
        Try
            If e.KeyValue = 13 Then RTXT_Wall2_D_Validated(sender, Ea)
        Catch ex As Exception
        End Try
    End Sub

    '=========== Wall structural FS and tieback geotechnical FS ===========

    ''' <summary>
    ''' Copy of the tieback structural FS box for Stages(iS).FS_STR_Wall, including the
    ''' all-stages question. With two walls StagesR gets the same value.
    ''' </summary>
    Private Sub RTXT_Wall_STR_FS_Validated(sender As Object, e As EventArgs) Handles RTXT_Wall_STR_FS.Validated, RTXT_Wall_STR_FS.LostFocus
        If MyTabsAreUpdatingNow Then Exit Sub
        Dim i, j, SS, SSe, tnS As Integer
        Dim tempP As Double
        Try
            i = GetMyDSparent(DesignSections, nDesignSection)
            tnS = DesignSections(nDesignSection).StageCur
            tempP = RTXT_Wall_STR_FS.Text
            ' The Throw is caught by the Catch of this same Try, which restores the stored
            ' left-wall factor.
            If tempP <= 0 Then Throw New Exception("FS must be greater than zero")
            ' Nothing changes when the value is the stored one, so LostFocus after Validated
            ' does not ask again.
            If tempP = DesignSections(i).Stages(tnS).FS_STR_Wall Then Exit Try
            SS = tnS
            SSe = tnS
            ' The all-stages range again runs from 0 to the Stages upper bound.
            If AskApplyToAllStages() Then
                SS = 0
                SSe = DesignSections(i).Stages.GetUpperBound(0)
            End If
            For j = SS To SSe
                DesignSections(i).Stages(j).FS_STR_Wall = tempP
                ' StagesR gets the same factor only when the section has more than one wall, using
                ' the same stage index j.
                If DesignSections(i).MyWall.GetUpperBound(0) > 0 Then DesignSections(i).StagesR(j).FS_STR_Wall = tempP
            Next j
            ResetCalculatedDesignSection(DesignSections(i), False)
        Catch ex As Exception
            Try
                ' The restored text always comes from the left-wall Stages entry of the current
                ' stage.
                RTXT_Wall_STR_FS.Text = DesignSections(i).Stages(tnS).FS_STR_Wall
            Catch ex2 As Exception
            End Try
        End Try
        ' The Exit Try above still reaches these calls, so an unchanged value also refreshes links
        ' and views.
        ExamineAllLinks(i, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

    Private Sub RTXT_Wall_STR_FS_KeyDown(sender As Object, e As KeyEventArgs) Handles RTXT_Wall_STR_FS.KeyDown
        Dim Ea As EventArgs
        Try
            If e.KeyValue = 13 Then RTXT_Wall_STR_FS_Validated(sender, Ea)
        Catch ex As Exception
        End Try
    End Sub

    ' TXT_TB_FS_GEO_Validated (TXT_Tieback_FS_Geo.Validated, .LostFocus) is in DeepMainElegant.ProjectFilesOptionWorkers.vb.

    '=========== Allowable crack widths ===========

    Private Sub TXT_CrackLongTerm_Validated(sender As Object, e As EventArgs) Handles TXT_CrackLongTerm.Validated
        If MyTabsAreUpdatingNow Then Exit Sub
        Dim ds As Integer
        Dim tempD As Double
        Try
            ds = GetMyDSparent(DesignSections, nDesignSection)
            tempD = TXT_CrackLongTerm.Text
            ' Zero or negative values write nothing here, and the typed text is left in the box
            ' rather than replaced.
            If tempD > 0 And tempD <> DesignSections(ds).Crack_AllowWidth_LongTerm Then
                DesignSections(ds).Crack_AllowWidth_LongTerm = tempD
                ResetCalculatedDesignSection(DesignSections(ds), False)
            End If
        Catch ex As Exception
        End Try
        ExamineAllLinks(ds, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

    Private Sub TXT_CrackLongTerm_KeyDown(sender As Object, e As KeyEventArgs) Handles TXT_CrackLongTerm.KeyDown
        Dim Ea As EventArgs
        Try
            If e.KeyValue = 13 Then TXT_CrackLongTerm_Validated(sender, Ea)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TXT_CrackShortTerm_Validated(sender As Object, e As EventArgs) Handles TXT_CrackShortTerm.Validated
        If MyTabsAreUpdatingNow Then Exit Sub
        Dim ds As Integer
        Dim tempD As Double
        Try
            ds = GetMyDSparent(DesignSections, nDesignSection)
            tempD = TXT_CrackShortTerm.Text
            ' The short-term width follows the same rule as the long-term one: positive and
            ' different from the stored value.
            If tempD > 0 And tempD <> DesignSections(ds).Crack_AllowWidth_ShortTerm Then
                DesignSections(ds).Crack_AllowWidth_ShortTerm = tempD
                ResetCalculatedDesignSection(DesignSections(ds), False)
            End If
        Catch ex As Exception
        End Try
        ExamineAllLinks(ds, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

    Private Sub TXT_CrackShortTerm_KeyDown(sender As Object, e As KeyEventArgs) Handles TXT_CrackShortTerm.KeyDown
        Dim Ea As EventArgs
        Try
            If e.KeyValue = 13 Then TXT_CrackShortTerm_Validated(sender, Ea)
        Catch ex As Exception
        End Try
    End Sub

    '=========== Wall element size and cut elevation ===========

    Private Sub TXT_DeltaZ_Validated(sender As Object, e As EventArgs) Handles TXT_DeltaZ.Validated, TXT_DeltaZ.LostFocus
        If MyTabsAreUpdatingNow Then Exit Sub
        Dim ds As Integer
        Dim tempD As Double
        Try
            ds = GetMyDSparent(DesignSections, nDesignSection)
            tempD = TXT_DeltaZ.Text
            ' Only the positive check is repeated here; the L/40 limit is applied by
            ' TXT_DeltaZ_Validating before this runs. The size is stored on the first wall only.
            If tempD > 0 And tempD <> DesignSections(ds).MyWall(0).DELTA Then
                DesignSections(ds).MyWall(0).DELTA = tempD
                ResetCalculatedDesignSection(DesignSections(ds), False)
            End If
        Catch ex As Exception
            Try
                ' A non-numeric text shows the stored element size again.
                TXT_DeltaZ.Text = DesignSections(ds).MyWall(0).DELTA
            Catch ex2 As Exception
            End Try
        End Try
        ExamineAllLinks(ds, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

    Private Sub TXT_DeltaZ_KeyDown(sender As Object, e As KeyEventArgs) Handles TXT_DeltaZ.KeyDown
        Dim Ea As EventArgs
        Try
            If e.KeyValue = 13 Then TXT_DeltaZ_Validated(sender, Ea)
        Catch ex As Exception
        End Try
    End Sub

    Private Sub TXT_Zcut_Validated(sender As Object, e As EventArgs) Handles TXT_Zcut.Validated, TXT_Zcut.LostFocus
        If MyTabsAreUpdatingNow Then Exit Sub
        Dim ds, [iS] As Integer
        Dim tempD As Double
        Try
            ds = GetMyDSparent(DesignSections, nDesignSection)
            [iS] = DesignSections(nDesignSection).StageCur
            tempD = TXT_Zcut.Text
            ' Zcut is written to the left-wall stage of the current stage only, without the
            ' all-stages question.
            If tempD <> DesignSections(ds).Stages([iS]).Zcut Then
                DesignSections(ds).Stages([iS]).Zcut = tempD
                ResetCalculatedDesignSection(DesignSections(ds), False)
                Try
                    ' The stage tree is refreshed only when the cut elevation actually changed.
                    Update_GenTreeStageAssumptions(ds, [iS], DesignSections, TREE_ALL)
                Catch ex As Exception
                End Try
            End If
        Catch ex As Exception
            Try
                TXT_Zcut.Text = DesignSections(ds).Stages([iS]).Zcut
            Catch ex2 As Exception
            End Try
        End Try
        ExamineAllLinks(ds, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

    Private Sub TXT_Zcut_KeyDown(sender As Object, e As KeyEventArgs) Handles TXT_Zcut.KeyDown
        Dim Ea As EventArgs
        Try
            If e.KeyValue = 13 Then TXT_Zcut_Validated(sender, Ea)
        Catch ex As Exception
        End Try
    End Sub

    '=========== Result axis elevation (display only) ===========

    Private Sub NUM_ResultAxesZ_Validated(sender As Object, e As EventArgs) Handles NUM_ResultAxesZ.Validated, NUM_ResultAxesZ.LostFocus, NUM_ResultAxesZ.ValueChanged
        If MyTabsAreUpdatingNow Then Exit Sub
        Try
            Dim ds As Integer = GetMyDSparent(DesignSections, nDesignSection)
            ' The numeric Value is used directly, so no text conversion can fail here.
            Dim tempD As Double = NUM_ResultAxesZ.Value
            If tempD <> DesignSections(ds).CustomAxisElevationDifference Then
                ' Unlike the other boxes, this one calls neither the reset nor the link check, and
                ' it calls Invalidate on nothing.
                DesignSections(ds).CustomAxisElevationDifference = tempD
                ' Only the drawing changes, so results are kept.
                refreshViews()
            End If
        Catch ex As Exception
        End Try
    End Sub

    Private Sub NUM_ResultAxesZ_KeyDown(sender As Object, e As KeyEventArgs) Handles NUM_ResultAxesZ.KeyDown
        Dim Ea As EventArgs
        Try
            ' Enter runs the same compare-and-store path, so pressing it on an unchanged value
            ' does nothing.
            If e.KeyValue = 13 Then NUM_ResultAxesZ_Validated(sender, Ea)
        Catch ex As Exception
        End Try
    End Sub

#End Region

End Class
