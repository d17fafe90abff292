Partial Public Class DeepMainElegant

#Region "Check boxes of the ribbon"

    ''' <summary>
    ''' Reads one Boolean stage option by the name of its Stage field.
    ''' </summary>
    Private Function GetStageFlag(ByRef ST As Stage, ByVal FieldName As String) As Boolean
        ' The cases are the Stage field names spelled exactly. SetStageFlagValue keeps the same
        ' list, so a new option must be added to both, or it reads as False and is never written.
        Select Case FieldName
            Case "Calculate_AxialGEO"
                Return ST.Calculate_AxialGEO
            Case "Use_Zcut"
                Return ST.Use_Zcut
            Case "UseWallFS"
                Return ST.UseWallFS
            Case "UseWallAxial"
                Return ST.UseWallAxial
            Case "EQ_Hexc"
                Return ST.EQ_Hexc
            Case "UseSimpleSpanMoments"
                Return ST.UseSimpleSpanMoments
            Case "IncludeWallFrictionForClays"
                Return ST.IncludeWallFrictionForClays
        End Select
        ' A name that matches no case reads as False, whatever the stage holds.
        Return False
    End Function

    ''' <summary>
    ''' Writes one Boolean stage option by the name of its Stage field.
    ''' </summary>
    Private Sub SetStageFlagValue(ByRef ST As Stage, ByVal FieldName As String, ByVal tb As Boolean)
        ' ST is ByRef, so the caller's array element, such as Stages(j), is the one written. A
        ' name that matches no case leaves it unchanged.
        Select Case FieldName
            Case "Calculate_AxialGEO"
                ST.Calculate_AxialGEO = tb
            Case "Use_Zcut"
                ST.Use_Zcut = tb
            Case "UseWallFS"
                ST.UseWallFS = tb
            Case "UseWallAxial"
                ST.UseWallAxial = tb
            Case "EQ_Hexc"
                ST.EQ_Hexc = tb
            Case "UseSimpleSpanMoments"
                ST.UseSimpleSpanMoments = tb
            Case "IncludeWallFrictionForClays"
                ST.IncludeWallFrictionForClays = tb
        End Select
    End Sub

    ''' <summary>
    ''' Writes a Boolean stage option of the section shown (its parent holds the data). Side 0
    ''' writes Stages, 1 StagesR, 2 both (StagesR only when the section has two walls). Nothing is
    ''' written, and nothing asked, when the current stage already holds the value, so Click
    ''' followed by Validated writes once. Otherwise the user is asked whether every stage takes it.
    ''' </summary>
    Private Sub SetStageFlagFromRibbon(ByVal FieldName As String, ByVal tb As Boolean, ByVal Side As Integer, ByVal ResetResultsB As Boolean)
        ' While MyTabsAreUpdatingNow is set the call returns at once, so boxes filled from code do
        ' not write their values back into the stages.
        If MyTabsAreUpdatingNow Then Exit Sub
        Dim ds, [iS], j, j0, j1 As Integer
        Try
            ' Data is read and written on the parent section ds, but the stage index comes from
            ' the section shown, nDesignSection. The parent's Stages, and StagesR when used, must
            ' reach that index.
            ds = GetMyDSparent(DesignSections, nDesignSection)
            [iS] = DesignSections(nDesignSection).StageCur
            ' Two walls need UseRightWall and at least two entries in MyWall. With UseRightWall
            ' True but MyWall having upper bound 0, TwoWalls is False.
            Dim TwoWalls As Boolean = DesignSections(ds).UseRightWall And DesignSections(ds).MyWall.GetUpperBound(0) > 0
            ' Side 1 on a one-wall section leaves without writing or redrawing. Side 2 there falls
            ' through and writes Stages only.
            If Side = 1 And Not TwoWalls Then Exit Sub
            Dim tOld As Boolean
            ' Sides 0 and 2 compare against Stages alone. With Side 2, both walls are written only
            ' when the left wall's current stage differs from tb.
            If Side = 1 Then
                tOld = GetStageFlag(DesignSections(ds).StagesR([iS]), FieldName)
            Else
                tOld = GetStageFlag(DesignSections(ds).Stages([iS]), FieldName)
            End If
            ' Exit Sub leaves the whole method, so an unchanged value also skips the reset,
            ' ExamineAllLinks and the redraw at the end.
            If tOld = tb Then Exit Sub

            ' By default only the current stage is written. If the user agrees, the loop runs over
            ' every index of Stages, for example 0 to 4 when Stages has five entries, and StagesR
            ' is indexed with the same j.
            j0 = [iS]
            j1 = [iS]
            If AskApplyToAllStages() Then
                j0 = 0
                j1 = DesignSections(ds).Stages.GetUpperBound(0)
            End If
            For j = j0 To j1
                ' Sides 0 and 2 write the left wall; Sides 1 and 2 write the right wall only when
                ' TwoWalls holds.
                If Side = 0 Or Side = 2 Then SetStageFlagValue(DesignSections(ds).Stages(j), FieldName, tb)
                If (Side = 1 Or Side = 2) And TwoWalls Then SetStageFlagValue(DesignSections(ds).StagesR(j), FieldName, tb)
            Next
            ' Every caller in this file passes True, so results are cleared whenever a value is
            ' written.
            If ResetResultsB Then ResetCalculatedDesignSection(DesignSections(ds), False)
            ' A failure while rebuilding the assumptions tree is ignored, so the written values
            ' stay. Any other failure is caught by the outer Try.
            Try
                Update_GenTreeStageAssumptions(ds, [iS], DesignSections, TREE_ALL)
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
        ' These three calls run even after a caught exception, using whatever ds held by then.
        ExamineAllLinks(ds, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Runs an Update_Calc_CommandNewDS option on the parent section, as the custom tieback STR
    ''' check box does. AskStagesB asks whether every stage takes it (the stage-dependent options).
    ''' MySide -1 writes both walls when the section has two, as that check box does.
    ''' </summary>
    Private Sub RunCalcCommandFromRibbon(ByVal nC As Integer, ByVal tb As Boolean, ByVal AskStagesB As Boolean, ByVal WallNumber As Integer, ByVal ValueParameter As Integer, Optional ByVal MySide As Integer = -1)
        If MyTabsAreUpdatingNow Then Exit Sub
        Dim i, j As Integer
        Dim bApplyToAllStages As Boolean = False
        Try
            i = GetMyDSparent(DesignSections, nDesignSection)
            j = DesignSections(nDesignSection).StageCur
            ' Without AskStagesB the command gets False for all stages, as for options 19, 21 and
            ' 22 here.
            If AskStagesB Then bApplyToAllStages = AskApplyToAllStages()
            Dim NumWS As Integer = 0
            ' The default side is 0 for one wall and 2 when UseRightWall is set. Every caller in
            ' this file leaves MySide at -1, so the default applies.
            If DesignSections(i).UseRightWall Then NumWS = 2
            ' A side given by the caller (0 left, 1 right, 2 both) replaces the default.
            If MySide >= 0 Then NumWS = MySide
            ' j is the current stage of the section shown, while the command gets the parent
            ' section. This matches how SetStageFlagFromRibbon picks its stage.
            Update_Calc_CommandNewDS(DesignSections(i), j, nC, tb, NumWS, bApplyToAllStages, False, WallNumber, ValueParameter)
            ' Unlike SetStageFlagFromRibbon, this resets results on every call and makes no
            ' unchanged-value check. Callers that need one do it before calling.
            ResetCalculatedDesignSection(DesignSections(i), False)
            Try
                Update_GenTreeStageAssumptions(i, j, DesignSections, TREE_ALL)
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
        ExamineAllLinks(i, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

    Private Sub CHK_CalculateGEOaxial_Click(sender As Object, e As EventArgs) Handles CHK_CalculateGEOaxial.Click
        ' Handled on Click only, without Validated. Side 0 writes the left wall's Stages.
        SetStageFlagFromRibbon("Calculate_AxialGEO", CHK_CalculateGEOaxial.Checked, 0, True)
    End Sub

    ''' <summary>
    ''' Cost is one setting for all stages (option 21 writes every stage itself).
    ''' </summary>
    Private Sub CHK_Cost_Calc_Click(sender As Object, e As EventArgs) Handles CHK_Cost_Calc.Click, CHK_Cost_Calc.Validated
        If MyTabsAreUpdatingNow Then Exit Sub
        Try
            Dim ds As Integer = GetMyDSparent(DesignSections, nDesignSection)
            Dim [iS] As Integer = DesignSections(nDesignSection).StageCur
            ' The check compares the shown section's current stage within the parent. If the check
            ' itself throws, the catch lets the command run anyway.
            If DesignSections(ds).Stages([iS]).UseCost = CHK_Cost_Calc.Checked Then Exit Sub
        Catch ex As Exception
        End Try
        RunCalcCommandFromRibbon(21, CHK_Cost_Calc.Checked, False, 0, 0)
    End Sub

    Private Sub CHK_EQ_FromHexc_Click(sender As Object, e As EventArgs) Handles CHK_EQ_FromHexc.Click, CHK_EQ_FromHexc.Validated
        Dim Side As Integer = 0
        ' nWINDEX 1 targets the right wall (Side 1); any other value targets the left, for example
        ' nWINDEX 0 gives Side 0. On a one-wall section Side 1 writes nothing.
        If nWINDEX = 1 Then Side = 1
        SetStageFlagFromRibbon("EQ_Hexc", CHK_EQ_FromHexc.Checked, Side, True)
    End Sub

    Private Sub CHK_IncludeAxial_Click(sender As Object, e As EventArgs) Handles CHK_IncludeAxial.Click, CHK_IncludeAxial.Validated
        Dim Side As Integer = 0
        ' Same side rule as CHK_EQ_FromHexc_Click.
        If nWINDEX = 1 Then Side = 1
        SetStageFlagFromRibbon("UseWallAxial", CHK_IncludeAxial.Checked, Side, True)
    End Sub

    Private Sub CHK_Optimize_Supports_Click(sender As Object, e As EventArgs) Handles CHK_Optimize_Supports.Click, CHK_Optimize_Supports.Validated
        If MyTabsAreUpdatingNow Then Exit Sub
        Try
            Dim ds As Integer = GetMyDSparent(DesignSections, nDesignSection)
            ' Auto_Redesign_Supports is one flag of the parent section, not per stage, so the call
            ' below asks no stage question.
            If DesignSections(ds).Auto_Redesign_Supports = CHK_Optimize_Supports.Checked Then Exit Sub
        Catch ex As Exception
        End Try
        RunCalcCommandFromRibbon(19, CHK_Optimize_Supports.Checked, False, 0, 0)
    End Sub

    Private Sub CHK_Optimize_Wall_Click(sender As Object, e As EventArgs) Handles CHK_Optimize_Wall.Click, CHK_Optimize_Wall.Validated
        If MyTabsAreUpdatingNow Then Exit Sub
        Dim ds As Integer
        Try
            ds = GetMyDSparent(DesignSections, nDesignSection)
            If DesignSections(ds).Auto_Redesign_Wall = CHK_Optimize_Wall.Checked Then Exit Sub
            ' The flag is set directly on the parent rather than through a numbered command, then
            ' results are reset.
            DesignSections(ds).Auto_Redesign_Wall = CHK_Optimize_Wall.Checked
            ResetCalculatedDesignSection(DesignSections(ds), False)
        Catch ex As Exception
        End Try
        ExamineAllLinks(ds, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

    Private Sub CHK_Paratie_CopyToDirectory_Click(sender As Object, e As EventArgs) Handles CHK_Paratie_CopyToDirectory.Click, CHK_Paratie_CopyToDirectory.Validated
        If MyTabsAreUpdatingNow Then Exit Sub
        Dim ds As Integer
        Try
            ds = GetMyDSparent(DesignSections, nDesignSection)
            ' Only where the solver files are kept changes, so results stay valid.
            If DesignSections(ds).CopyParatieDirectory <> CHK_Paratie_CopyToDirectory.Checked Then
                DesignSections(ds).CopyParatieDirectory = CHK_Paratie_CopyToDirectory.Checked
            End If
        Catch ex As Exception
        End Try
        ' Only the links are examined here; there is no reset, redraw or Invalidate.
        ExamineAllLinks(ds, DesignSections)
    End Sub

    ''' <summary>
    ''' Option 22 writes the parent's current stage only, so no stage question is asked.
    ''' </summary>
    Private Sub CHK_Schedule_Use_Click(sender As Object, e As EventArgs) Handles CHK_Schedule_Use.Click, CHK_Schedule_Use.Validated
        If MyTabsAreUpdatingNow Then Exit Sub
        Try
            Dim ds As Integer = GetMyDSparent(DesignSections, nDesignSection)
            ' The check reads the parent's own StageCur, the stage option 22 writes, not the shown
            ' section's StageCur used by the other boxes.
            If DesignSections(ds).Stages(DesignSections(ds).StageCur).UseAutoSchedule = CHK_Schedule_Use.Checked Then Exit Sub
        Catch ex As Exception
        End Try
        RunCalcCommandFromRibbon(22, CHK_Schedule_Use.Checked, False, 0, 0)
    End Sub

    ''' <summary>
    ''' Soil nail pull-out from skin friction tests: an option of the slope search of the section
    ''' (SlopeSR(0)), the object UpdateGUI_SlopeOptions reads it from.
    ''' </summary>
    Private Sub CHK_SoilNailTestQskin_Click(sender As Object, e As EventArgs) Handles CHK_SoilNailTestQskin.Click
        If MyTabsAreUpdatingNow Then Exit Sub
        Dim ds As Integer
        Try
            ds = GetMyDSparent(DesignSections, nDesignSection)
            ' SlopeSR(0) must exist; if it does not, the catch skips the write. Results are reset
            ' with True here, unlike the False passed by the other boxes.
            If DesignSections(ds).SlopeSR(0).SoilNails_UseQskinTests <> CHK_SoilNailTestQskin.Checked Then
                DesignSections(ds).SlopeSR(0).SoilNails_UseQskinTests = CHK_SoilNailTestQskin.Checked
                ResetCalculatedDesignSection(DesignSections(ds), True)
            End If
        Catch ex As Exception
        End Try
        ExamineAllLinks(ds, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Enabling only; the value is written by the Click handler of the same box.
    ''' </summary>
    Private Sub CHK_Toe_AutoDesign_CheckedChanged(sender As Object, e As EventArgs) Handles CHK_Toe_AutoDesign.CheckedChanged
        RTXT_TOE_DL.Enabled = CHK_Toe_AutoDesign.Checked
        TXT_ToeMinFS.Enabled = CHK_Toe_AutoDesign.Checked
    End Sub

    Private Sub CHK_UseLC_CheckedChanged(sender As Object, e As EventArgs) Handles CHK_UseLC.CheckedChanged
        Dim tb As Boolean = CHK_UseLC.Checked
        Try
            ' An empty array has upper bound -1 and a Nothing array throws. Both leave the
            ' combination controls disabled even when the box is checked.
            If LoadCombinations.GetUpperBound(0) < 0 Then tb = False
        Catch ex As Exception
            tb = False
        End Try
        CBX_LoadCombs.Enabled = tb
        PANEL_LoadComb.Enabled = tb
    End Sub

    Private Sub CHK_UseLC_Click(sender As Object, e As EventArgs) Handles CHK_UseLC.Click
        If MyTabsAreUpdatingNow Then Exit Sub
        Dim ds As Integer
        Try
            ds = GetMyDSparent(DesignSections, nDesignSection)
            ' UseLoadCombination is one flag of the parent section. It is written, and results
            ' reset, only when it differs.
            If DesignSections(ds).UseLoadCombination <> CHK_UseLC.Checked Then
                DesignSections(ds).UseLoadCombination = CHK_UseLC.Checked
                ResetCalculatedDesignSection(DesignSections(ds), False)
            End If
        Catch ex As Exception
        End Try
        ExamineAllLinks(ds, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Replaces the load combinations with every permutation of unfavorable and favorable over
    ''' the loads of the section shown, and lists them in CBX_LoadCombs.
    ''' </summary>
    Private Sub BTN_GenerateLCpermutations_Click(sender As Object, e As EventArgs) Handles BTN_GenerateLCpermutations.Click
        Dim ds As Integer
        Try
            ds = GetMyDSparent(DesignSections, nDesignSection)
            ' The result goes into LoadCombinations, which is not indexed by section, while each
            ' section keeps only its LoadCombinationIndex.
            LoadCombinations = GenerateLoadCombinationPermutations(DesignSections(ds))
            ' A Nothing result still goes on: the list is refreshed from Nothing and the selection
            ' is set to -1.
            If LoadCombinations Is Nothing Then
                MsgBox("The section has no loads to combine.", MsgBoxStyle.OkOnly, "DEEP: Load combinations")
            End If
            UpdateLoadCombList(LoadCombinations, CBX_LoadCombs)
            ' Index 0 is the first permutation. It is stored even when there are none.
            DesignSections(ds).LoadCombinationIndex = 0
            CBX_LoadCombs.SelectedIndex = If(LoadCombinations Is Nothing, -1, 0)
            ' Calling the CheckedChanged handler reapplies the enabling rule, which disables the
            ' controls when the new list is empty.
            CHK_UseLC_CheckedChanged(sender, e)
            ResetCalculatedDesignSection(DesignSections(ds), False)
        Catch ex As Exception
        End Try
        ExamineAllLinks(ds, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

    ''' <summary>Lists the load combinations for editing the behaviour of every load.</summary>
    Private Sub BTN_ShowLoadCombinations_Click(sender As Object, e As EventArgs) Handles BTN_ShowLoadCombinations.Click
        Dim ds As Integer
        Try
            ds = GetMyDSparent(DesignSections, nDesignSection)
            Dim f As New FRM_LoadCombinations()
            UpdateLoadCombList(LoadCombinations, CBX_LoadCombs)
            ' Min clamps the stored index to the last item: index 3 with 2 items selects 1, and
            ' with no items it gives -1, which clears the selection.
            CBX_LoadCombs.SelectedIndex = Math.Min(DesignSections(ds).LoadCombinationIndex, CBX_LoadCombs.Items.Count - 1)
            ResetCalculatedDesignSection(DesignSections(ds), False)
        Catch ex As Exception
        End Try
        ExamineAllLinks(ds, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Earthquake on/off through option 17, then the seismic inputs follow the box as
    ''' UpdateNewGUIdesignSection sets them.
    ''' </summary>
    Private Sub CHK_UseSeismic_Click(sender As Object, e As EventArgs) Handles CHK_UseSeismic.Click, CHK_UseSeismic.Validated
        If MyTabsAreUpdatingNow Then Exit Sub
        Dim tb As Boolean = CHK_UseSeismic.Checked
        Try
            Dim ds As Integer = GetMyDSparent(DesignSections, nDesignSection)
            Dim [iS] As Integer = DesignSections(nDesignSection).StageCur
            ' An unchanged value exits here, which also skips the enabling lines below, so the
            ' seismic inputs keep whatever state they had.
            If DesignSections(ds).Stages([iS]).EQ_Use = tb Then Exit Sub
        Catch ex As Exception
        End Try
        ' AskStagesB is True, so the user may apply the earthquake setting to every stage.
        RunCalcCommandFromRibbon(17, tb, True, 0, 0)
        ' The inputs follow tb, the box value, even if the command failed inside
        ' RunCalcCommandFromRibbon.
        RTXT_EQ_Ax.Enabled = tb
        RTXT_EQ_Az.Enabled = tb
        RibbonGroupPanel_EQ2.Enabled = tb
        RibbonGroupPanel_EQ3.Enabled = tb
        RibbonGroupPanel_EQ4.Enabled = tb
    End Sub

    Private Sub CHK_UseSoilBond_Click(sender As Object, e As EventArgs) Handles CHK_UseSoilBond.Click, CHK_UseSoilBond.Validated
        If MyTabsAreUpdatingNow Then Exit Sub
        Dim ds As Integer
        Try
            ds = GetMyDSparent(DesignSections, nDesignSection)
            ' UseSoilBonds is one flag of the parent section; results are reset only when it
            ' changes.
            If DesignSections(ds).UseSoilBonds <> CHK_UseSoilBond.Checked Then
                DesignSections(ds).UseSoilBonds = CHK_UseSoilBond.Checked
                ResetCalculatedDesignSection(DesignSections(ds), False)
            End If
        Catch ex As Exception
        End Try
        ExamineAllLinks(ds, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

    Private Sub CHK_UseZcut_CheckedChanged(sender As Object, e As EventArgs) Handles CHK_UseZcut.CheckedChanged
        TXT_Zcut.Enabled = CHK_UseZcut.Checked
    End Sub

    Private Sub CHK_UseZcut_Click(sender As Object, e As EventArgs) Handles CHK_UseZcut.Click
        ' Use_Zcut is written for the left wall only (Side 0). Enabling TXT_Zcut is left to the
        ' CheckedChanged handler.
        SetStageFlagFromRibbon("Use_Zcut", CHK_UseZcut.Checked, 0, True)
    End Sub

    Private Sub CHK_Use_Custom_FS_TBGEO_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles CHK_Use_Custom_FS_TBGEO.CheckedChanged
        ' The custom geotechnical factor can be typed only while the custom option is checked.
        TXT_Tieback_FS_Geo.Enabled = CHK_Use_Custom_FS_TBGEO.Checked
    End Sub

    ''' <summary>
    ''' Twin of CHK_Use_Custom_FS_TBSTR_Click with option 31 (Use_UserTiebackGEOFS).
    ''' </summary>
    Private Sub CHK_Use_Custom_FS_TBGEO_Click(sender As Object, e As EventArgs) Handles CHK_Use_Custom_FS_TBGEO.Click
        If MyTabsAreUpdatingNow Then Exit Sub
        ' There is no unchanged-value check, so each click runs option 31, resets results and asks
        ' the stage question.
        RunCalcCommandFromRibbon(31, CHK_Use_Custom_FS_TBGEO.Checked, True, 0, 0)
    End Sub

    Private Sub CHK_Use_WallFS_CheckedChanged(sender As Object, e As EventArgs) Handles CHK_Use_WallFS.CheckedChanged
        RTXT_Wall_STR_FS.Enabled = CHK_Use_WallFS.Checked
    End Sub

    Private Sub CHK_Use_WallFS_Click(sender As Object, e As EventArgs) Handles CHK_Use_WallFS.Click
        ' Side 2 writes UseWallFS into Stages and, with two walls, into StagesR. The change test
        ' reads the left wall only.
        SetStageFlagFromRibbon("UseWallFS", CHK_Use_WallFS.Checked, 2, True)
    End Sub

#End Region

End Class
