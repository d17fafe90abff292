Partial Public Class DeepMainElegant

#Region "Toggle buttons that set analysis options"

    ''' <summary>
    ''' Stores the toggle as the parent section's Auto_SoikKo_Paratie flag. Unlike the stage-based
    ''' handlers below, it has no MyTabsAreUpdatingNow check.
    ''' </summary>
    Private Sub TOG_AdjustKoWithFR_Click(sender As Object, e As EventArgs) Handles TOG_AdjustKoWithFR.Click
        Dim ds As Integer
        Try
            ' Writes go to the parent section from GetMyDSparent, not to nDesignSection itself, so
            ' linked child sections inherit the change through ExamineAllLinks below.
            ds = GetMyDSparent(DesignSections, nDesignSection)
            Dim bNew As Boolean = TOG_AdjustKoWithFR.Pressed
            ' Written only when the toggle state differs from the stored flag.
            If (bNew <> DesignSections(ds).Auto_SoikKo_Paratie) Then
                DesignSections(ds).Auto_SoikKo_Paratie = bNew
                ' Clearing the calculated state only on a real change means clicking the toggle
                ' back and forth keeps results that still match the stored flag.
                ResetCalculatedDesignSection(DesignSections(ds), False)
            End If
        Catch ex As Exception
        End Try
        ' This runs after the Try block whether or not it failed. If GetMyDSparent threw, ds keeps
        ' its default of 0 and section 0 is examined.
        ExamineAllLinks(ds, DesignSections)
        refreshViews()
        Invalidate()
    End Sub

    ''' <summary>
    ''' Wall friction on clays of the first wall: Stages, as read back for TOG_FR_OnClays1.
    ''' </summary>
    Private Sub TOG_FR_OnClays1_Click(sender As Object, e As EventArgs) Handles TOG_FR_OnClays1.Click
        ' The third argument selects the wall, 0 for Stages and 1 for StagesR. The final True is
        ' passed the same way by every caller in this file.
        SetStageFlagFromRibbon("IncludeWallFrictionForClays", TOG_FR_OnClays1.Pressed, 0, True)
    End Sub

    ''' <summary>
    ''' Wall friction on clays of the second wall: StagesR, as read back for TOG_FR_OnClays2.
    ''' Option 36 is not used here, because it writes both walls together.
    ''' </summary>
    Private Sub TOG_FR_OnClays2_Click(sender As Object, e As EventArgs) Handles TOG_FR_OnClays2.Click
        SetStageFlagFromRibbon("IncludeWallFrictionForClays", TOG_FR_OnClays2.Pressed, 1, True)
    End Sub

    ''' <summary>
    ''' Slope characterization n (0 to 5) through option 37: the clicked toggle stays pressed
    ''' and the other five are released.
    ''' </summary>
    Private Sub SetSlopeCharacterization(ByVal n As Integer)
        ' The tabs may be refilled while MyTabsAreUpdatingNow is set. A click raised during that
        ' refill returns here before any toggle or option is written.
        If MyTabsAreUpdatingNow Then Exit Sub
        ' Each toggle is set from a comparison with n, so a value from 0 to 5 leaves exactly one
        ' pressed. Any other value leaves all six released, but option 37 still runs.
        TOG_SLOPE_CHAR_0.Pressed = (n = 0)
        TOG_SLOPE_CHAR_1.Pressed = (n = 1)
        TOG_SLOPE_CHAR_2.Pressed = (n = 2)
        TOG_SLOPE_CHAR_3.Pressed = (n = 3)
        TOG_SLOPE_CHAR_4.Pressed = (n = 4)
        TOG_SLOPE_CHAR_5.Pressed = (n = 5)
        ' The toggles change before the command runs. They show the new choice even if the
        ' calculation command does nothing.
        RunCalcCommandFromRibbon(37, True, True, 0, n)
    End Sub

    Private Sub TOG_SLOPE_CHAR_0_Click(sender As Object, e As EventArgs) Handles TOG_SLOPE_CHAR_0.Click
        SetSlopeCharacterization(0)
    End Sub

    Private Sub TOG_SLOPE_CHAR_1_Click(sender As Object, e As EventArgs) Handles TOG_SLOPE_CHAR_1.Click
        SetSlopeCharacterization(1)
    End Sub

    Private Sub TOG_SLOPE_CHAR_2_Click(sender As Object, e As EventArgs) Handles TOG_SLOPE_CHAR_2.Click
        SetSlopeCharacterization(2)
    End Sub

    Private Sub TOG_SLOPE_CHAR_3_Click(sender As Object, e As EventArgs) Handles TOG_SLOPE_CHAR_3.Click
        SetSlopeCharacterization(3)
    End Sub

    Private Sub TOG_SLOPE_CHAR_4_Click(sender As Object, e As EventArgs) Handles TOG_SLOPE_CHAR_4.Click
        SetSlopeCharacterization(4)
    End Sub

    Private Sub TOG_SLOPE_CHAR_5_Click(sender As Object, e As EventArgs) Handles TOG_SLOPE_CHAR_5.Click
        SetSlopeCharacterization(5)
    End Sub

    Private Sub TOG_UseSimpleSpan_Click(sender As Object, e As EventArgs) Handles TOG_UseSimpleSpan.Click
        ' The side argument 2 is the value GetRibbonWallSide returns when both walls are checked.
        ' Here it is fixed rather than read from CHK_UseWall.
        SetStageFlagFromRibbon("UseSimpleSpanMoments", TOG_UseSimpleSpan.Pressed, 2, True)
    End Sub

    Private Sub TOG_UseWaterLiner_Click(sender As Object, e As EventArgs) Handles TOG_UseWaterLiner.Click
        ' This uses the same refill guard as the other stage options. WAT_UseWaterLiner receives
        ' only the pressed state and does all the section work itself.
        If MyTabsAreUpdatingNow Then Exit Sub
        WAT_UseWaterLiner(TOG_UseWaterLiner.Pressed)
    End Sub

    ''' <summary>
    ''' Problem type n (0 to 3) chosen by the user, or -1 for the automatic driving side. The
    ''' toggles, icon and caption are set exactly as UpdateNewGUIdesignSection sets them.
    ''' </summary>
    Private Sub SetProblemTypeFromRibbon(ByVal n As Integer)
        If MyTabsAreUpdatingNow Then Exit Sub
        Dim ds As Integer
        Dim s1 As String = " "
        Try
            ds = GetMyDSparent(DesignSections, nDesignSection)
            ' For a negative n only UserDrivingSide is cleared and ProblemType keeps its last
            ' value. Switching back from Auto to a fixed type therefore always writes a fresh
            ' ProblemType.
            If n < 0 Then
                DesignSections(ds).UserDrivingSide = False
            Else
                DesignSections(ds).UserDrivingSide = True
                DesignSections(ds).ProblemType = n
            End If
            ' Results are reset even when the same problem type is chosen again, unlike the steel,
            ' concrete and size handlers, which compare first.
            ResetCalculatedDesignSection(DesignSections(ds), False)

            ' Example: n = -1 presses only TOG_ProblemType_Auto. n = 2 presses only
            ' TOG_ProblemType_2 and releases Auto.
            TOG_ProblemType_Auto.Pressed = (n < 0)
            TOG_ProblemType_0.Pressed = (n = 0)
            TOG_ProblemType_1.Pressed = (n = 1)
            TOG_ProblemType_2.Pressed = (n = 2)
            TOG_ProblemType_3.Pressed = (n = 3)
            ' The caption text and the drop-down icon are picked in one Select so they always
            ' match. LangNumber 1 picks the Italian caption and any other value the English one.
            Select Case n
                Case 0
                    If LangNumber = 1 Then s1 = "Scavo centrale" Else s1 = "Facing walls"
                    DRP_ProblemType.SmallImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, TOG_ProblemType_0.SmallImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
                Case 1
                    If LangNumber = 1 Then s1 = "Cofferdam" Else s1 = "Bin type walls"
                    DRP_ProblemType.SmallImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, TOG_ProblemType_1.SmallImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
                Case 2
                    If LangNumber = 1 Then s1 = "Scavo sx" Else s1 = "Excavation left"
                    DRP_ProblemType.SmallImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, TOG_ProblemType_2.SmallImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
                Case 3
                    If LangNumber = 1 Then s1 = "Scavo dx" Else s1 = "Excavation right"
                    DRP_ProblemType.SmallImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, TOG_ProblemType_3.SmallImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
                ' Case Else covers -1 and also any n above 3. Such an n would store ProblemType =
                ' n but display as the automatic choice.
                Case Else
                    If LangNumber = 1 Then s1 = "Auto" Else s1 = "Auto drive"
                    DRP_ProblemType.SmallImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, TOG_ProblemType_Auto.SmallImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
            End Select
            DRP_ProblemType.Text = s1
        Catch ex As Exception
        End Try
        ' The links and views are refreshed even if the Try failed partway, so the screen is
        ' redrawn from whatever state the section reached.
        ExamineAllLinks(ds, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

    Private Sub TOG_ProblemType_0_Click(sender As Object, e As EventArgs) Handles TOG_ProblemType_0.Click
        SetProblemTypeFromRibbon(0)
    End Sub

    Private Sub TOG_ProblemType_1_Click(sender As Object, e As EventArgs) Handles TOG_ProblemType_1.Click
        SetProblemTypeFromRibbon(1)
    End Sub

    Private Sub TOG_ProblemType_2_Click(sender As Object, e As EventArgs) Handles TOG_ProblemType_2.Click
        SetProblemTypeFromRibbon(2)
    End Sub

    Private Sub TOG_ProblemType_3_Click(sender As Object, e As EventArgs) Handles TOG_ProblemType_3.Click
        SetProblemTypeFromRibbon(3)
    End Sub

    Private Sub TOG_ProblemType_Auto_Click(sender As Object, e As EventArgs) Handles TOG_ProblemType_Auto.Click
        SetProblemTypeFromRibbon(-1)
    End Sub

    ''' <summary>
    ''' Corner of the custom soil line table. Only the drawing changes, so results are kept.
    ''' </summary>
    Private Sub SetCustomLineTablePosition(ByVal n As CUSTOM_LINE)
        Try
            ' The position enum is stored on the parent section. No ExamineAllLinks call follows,
            ' so linked sections are not re-examined for this drawing-only setting.
            Dim ds As Integer = GetMyDSparent(DesignSections, nDesignSection)
            DesignSections(ds).CustomSoilLineTablePosition = n
            ' The four toggles act as a radio group by comparing against the enum. A value outside
            ' the four corners would release all of them.
            TOG_CF_TAB_0.Pressed = (n = CUSTOM_LINE.TopLeft)
            TOG_CF_TAB_1.Pressed = (n = CUSTOM_LINE.TopRight)
            TOG_CF_TAB_2.Pressed = (n = CUSTOM_LINE.BottomLeft)
            TOG_CF_TAB_3.Pressed = (n = CUSTOM_LINE.BottomRight)
        Catch ex As Exception
        End Try
        ' Only the views are refreshed, and the form is not invalidated, which is enough for a
        ' table that lives in the drawing.
        refreshViews()
    End Sub

    Private Sub TOG_CF_TAB_0_Click(sender As Object, e As EventArgs) Handles TOG_CF_TAB_0.Click
        SetCustomLineTablePosition(CUSTOM_LINE.TopLeft)
    End Sub

    Private Sub TOG_CF_TAB_1_Click(sender As Object, e As EventArgs) Handles TOG_CF_TAB_1.Click
        SetCustomLineTablePosition(CUSTOM_LINE.TopRight)
    End Sub

    Private Sub TOG_CF_TAB_2_Click(sender As Object, e As EventArgs) Handles TOG_CF_TAB_2.Click
        SetCustomLineTablePosition(CUSTOM_LINE.BottomLeft)
    End Sub

    Private Sub TOG_CF_TAB_3_Click(sender As Object, e As EventArgs) Handles TOG_CF_TAB_3.Click
        SetCustomLineTablePosition(CUSTOM_LINE.BottomRight)
    End Sub

    Private Sub TOG_CustomResultAxisPos_Click(sender As Object, e As EventArgs) Handles TOG_CustomResultAxisPos.Click
        Try
            Dim ds As Integer = GetMyDSparent(DesignSections, nDesignSection)
            ' The flag is read again by the drawing code. NUM_ResultAxesZ below is the elevation
            ' input that goes with it.
            DesignSections(ds).UseCustomResultAxisElevation = TOG_CustomResultAxisPos.Pressed
        Catch ex As Exception
        End Try
        ' Visibility follows the toggle outside the Try, so the elevation box shows or hides even
        ' if writing the section flag failed.
        NUM_ResultAxesZ.Visible = TOG_CustomResultAxisPos.Pressed
        refreshViews()
    End Sub

    Private Sub TOG_Zoom1to1_Click(sender As Object, e As EventArgs) Handles TOG_Zoom1to1.Click
        Try
            Dim ds As Integer = GetMyDSparent(DesignSections, nDesignSection)
            ' SameScales lives on the section's GlobalXY view settings. It changes only drawing,
            ' so nothing is reset and links are not examined.
            DesignSections(ds).GlobalXY.SameScales = TOG_Zoom1to1.Pressed
        Catch ex As Exception
        End Try
        refreshViews()
        Invalidate()
    End Sub

#End Region

#Region "Drop-down items (one choice of a group)"

    ''' <summary>
    ''' The wall whose stages a ribbon option edits, as the Clough toggle reads it: the selected
    ''' wall of CHK_UseWall (0 or 1), or 2 when both walls are checked.
    ''' </summary>
    Private Function GetRibbonWallSide() As Integer
        ' The default of 0 is what the caller gets if reading CHK_UseWall throws.
        Dim CurWall As Integer = 0
        Try
            CurWall = CHK_UseWall.SelectedIndex
            ' SelectedIndex is -1 when nothing is selected. Clamping it sends such a case to the
            ' first wall, for example -1 becomes 0.
            CurWall = Math.Max(CurWall, 0)
            ' Checking the count first keeps GetItemCheckState(1) within range when only one wall
            ' is listed. With a single wall the result stays 0 or the selected index.
            If CHK_UseWall.Items.Count > 1 Then
                ' Both check states are read, and 2 overrides the selected index. For example, a
                ' selected index of 1 with both items checked returns 2.
                If CHK_UseWall.GetItemCheckState(0) = CheckState.Checked And CHK_UseWall.GetItemCheckState(1) = CheckState.Checked Then
                    CurWall = 2
                End If
            End If
        Catch ex As Exception
        End Try
        Return CurWall
    End Function

    ''' <summary>
    ''' Steel code n of the section. The caption is the Tag plus the code name, as
    ''' UpdateNewGUIdesignSection writes it.
    ''' </summary>
    Private Sub SetSteelCodeFromRibbon(ByVal n As Integer)
        Dim ds As Integer
        Try
            ds = GetMyDSparent(DesignSections, nDesignSection)
            ' Comparing first keeps results when the same code is picked again. The caption below
            ' is still rewritten each time.
            If DesignSections(ds).MySteelCode <> n Then
                DesignSections(ds).MySteelCode = n
                ResetCalculatedDesignSection(DesignSections(ds), False)
            End If
            ' The caption is the Tag text followed by the code name read from SteelCodes at index
            ' n. An n outside SteelCodes throws here and the caption is left as it was.
            Me.RibbonDrop_SteelCode_Allow.Text = RibbonDrop_SteelCode_Allow.Tag.ToString & SteelCodes(n).Name
        Catch ex As Exception
        End Try
        ' ds is read from the parent before the Try can fail, so links are examined for the
        ' section that was edited.
        ExamineAllLinks(ds, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

    Private Sub RBTM_ALL_ASD9_Click(sender As Object, e As EventArgs) Handles RBTM_ALL_ASD9.Click
        ' Each handler passes a fixed index into SteelCodes, not a name. Reordering that list
        ' changes which code each menu item selects.
        SetSteelCodeFromRibbon(0)
    End Sub

    Private Sub RBTM_ALLother_LRFD2000_Click(sender As Object, e As EventArgs) Handles RBTM_ALLother_LRFD2000.Click
        SetSteelCodeFromRibbon(1)
    End Sub

    Private Sub RBTM_ALLother_LRFD2nd_Click(sender As Object, e As EventArgs) Handles RBTM_ALLother_LRFD2nd.Click
        SetSteelCodeFromRibbon(2)
    End Sub

    Private Sub RBTM_ALLother_AASHTO_ASD_Click(sender As Object, e As EventArgs) Handles RBTM_ALLother_AASHTO_ASD.Click
        SetSteelCodeFromRibbon(3)
    End Sub

    Private Sub RBTM_ALLother_AASHTO_ULT00_Click(sender As Object, e As EventArgs) Handles RBTM_ALLother_AASHTO_ULT00.Click
        SetSteelCodeFromRibbon(4)
    End Sub

    Private Sub RBTM_ALL_EC3_2007_Click(sender As Object, e As EventArgs) Handles RBTM_ALL_EC3_2007.Click
        SetSteelCodeFromRibbon(5)
    End Sub

    Private Sub RBTM_ALL_LRFD13th_Click(sender As Object, e As EventArgs) Handles RBTM_ALL_LRFD13th.Click
        SetSteelCodeFromRibbon(6)
    End Sub

    Private Sub RBTM_ALL_Italian_UNI_Click(sender As Object, e As EventArgs) Handles RBTM_ALL_Italian_UNI.Click
        SetSteelCodeFromRibbon(7)
    End Sub

    Private Sub RBTM_ALL_BS_Steel_Click(sender As Object, e As EventArgs) Handles RBTM_ALL_BS_Steel.Click
        SetSteelCodeFromRibbon(8)
    End Sub

    Private Sub RBTM_ALLother_EC3_1993_Click(sender As Object, e As EventArgs) Handles RBTM_ALLother_EC3_1993.Click
        SetSteelCodeFromRibbon(9)
    End Sub

    ''' <summary>
    ''' NTC 2008 is entry 12 of the steel code list (MOD_SteelCodes), past the ten the caption
    ''' list of UpdateNewGUIdesignSection names.
    ''' </summary>
    Private Sub RBTM_ALL_NTC_2008_Click(sender As Object, e As EventArgs) Handles RBTM_ALL_NTC_2008.Click
        SetSteelCodeFromRibbon(12)
    End Sub

    ''' <summary>
    ''' Concrete code n of the section; the cracking group follows the new code.
    ''' </summary>
    Private Sub SetConcreteCodeFromRibbon(ByVal n As Integer)
        Dim ds As Integer
        Try
            ds = GetMyDSparent(DesignSections, nDesignSection)
            ' The comparison is the same as for the steel code: results are reset only when the
            ' index actually changes.
            If DesignSections(ds).ConcCodeIndex <> n Then
                DesignSections(ds).ConcCodeIndex = n
                ResetCalculatedDesignSection(DesignSections(ds), False)
            End If
            ' The caption comes from ConcreteCodes(n).Name, so it can never show a code other than
            ' the one stored.
            RBTN_CONC_Code.Text = RBTN_CONC_Code.Tag.ToString & ConcreteCodes(n).Name
            ' The cracking box is updated after the new index is stored, using the section's own
            ' UseServiceConcreteCodeIfApplicable flag, so its state follows the new code.
            EnableCrackingBox(ds, DesignSections(ds).UseServiceConcreteCodeIfApplicable)
        Catch ex As Exception
        End Try
        ExamineAllLinks(ds, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Indices 0 to 6 are positions in ConcreteCodes, matching ConcCodeIndex as stored on the
    ''' section.
    ''' </summary>
    Private Sub RBTM_CONC_ACI2002_Click(sender As Object, e As EventArgs) Handles RBTM_CONC_ACI2002.Click
        SetConcreteCodeFromRibbon(0)
    End Sub

    Private Sub RBTM_CONC_ACI2008_Click(sender As Object, e As EventArgs) Handles RBTM_CONC_ACI2008.Click
        SetConcreteCodeFromRibbon(1)
    End Sub

    Private Sub RBTM_CONC_E207_Click(sender As Object, e As EventArgs) Handles RBTM_CONC_E207.Click
        SetConcreteCodeFromRibbon(2)
    End Sub

    Private Sub RBTM_CONC_EC2_1993_Click(sender As Object, e As EventArgs) Handles RBTM_CONC_EC2_1993.Click
        SetConcreteCodeFromRibbon(3)
    End Sub

    Private Sub RBTM_CONC_ITA2000_ULT_Click(sender As Object, e As EventArgs) Handles RBTM_CONC_ITA2000_ULT.Click
        SetConcreteCodeFromRibbon(4)
    End Sub

    Private Sub RBTM_CONC_ITA2000_ALL_Click(sender As Object, e As EventArgs) Handles RBTM_CONC_ITA2000_ALL.Click
        SetConcreteCodeFromRibbon(5)
    End Sub

    ''' <summary>
    ''' NTC 2008 is entry 6 of the concrete code list (MOD_Concrete.CodeDefaultsSpacing).
    ''' </summary>
    Private Sub RBTM_CONC_NTC2008_Click(sender As Object, e As EventArgs) Handles RBTM_CONC_NTC2008.Click
        SetConcreteCodeFromRibbon(6)
    End Sub

    ''' <summary>
    ''' Section size list n (0 all, 1 US, 2 EUR, 3 UB), captions as UpdateNewGUIdesignSection.
    ''' </summary>
    Private Sub SetSizeStandardFromRibbon(ByVal n As Integer)
        Dim ds As Integer
        Dim s1 As String = ""
        Try
            ds = GetMyDSparent(DesignSections, nDesignSection)
            ' The stored SizeStandard is the number n itself, and the captions below only describe
            ' it.
            If DesignSections(ds).SizeStandard <> n Then
                DesignSections(ds).SizeStandard = n
                ResetCalculatedDesignSection(DesignSections(ds), False)
            End If
            ' An n outside 0 to 3 matches no Case, leaves s1 empty and shows the Tag text alone.
            Select Case n
                Case 0
                    If LangNumber = 1 Then s1 = "Tutti (US, EUR)" Else s1 = "All (US, EUR)"
                Case 1
                    If LangNumber = 1 Then s1 = "US" Else s1 = "US Sizes"
                Case 2
                    If LangNumber = 1 Then s1 = "EUR" Else s1 = "EUR Sizes"
                Case 3
                    If LangNumber = 1 Then s1 = "UB" Else s1 = "UB System"
            End Select
            ' Tag.ToString throws if the drop-down has no Tag. The catch then leaves the old
            ' caption in place.
            RDROP_STR_Standard.Text = RDROP_STR_Standard.Tag.ToString & s1
        Catch ex As Exception
        End Try
        ExamineAllLinks(ds, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

    Private Sub RBTM_STR_Standard_0_Click(sender As Object, e As EventArgs) Handles RBTM_STR_Standard_0.Click
        SetSizeStandardFromRibbon(0)
    End Sub

    Private Sub RBTM_STR_Standard_1_Click(sender As Object, e As EventArgs) Handles RBTM_STR_Standard_1.Click
        SetSizeStandardFromRibbon(1)
    End Sub

    Private Sub RBTM_STR_Standard_2_Click(sender As Object, e As EventArgs) Handles RBTM_STR_Standard_2.Click
        SetSizeStandardFromRibbon(2)
    End Sub

    Private Sub RBTM_STR_Standard_3_Click(sender As Object, e As EventArgs) Handles RBTM_STR_Standard_3.Click
        SetSizeStandardFromRibbon(3)
    End Sub

    ''' <summary>
    ''' Cantilever method: free earth (True) or fixed earth (False); the two exclude each other.
    ''' Written on the stages of the wall chosen in CHK_UseWall.
    ''' </summary>
    Private Sub SetCantileverModeFromRibbon(ByVal FreeB As Boolean)
        ' This is the same refill guard as the other ribbon edits that write stages.
        If MyTabsAreUpdatingNow Then Exit Sub
        Dim ds, [iS], j, j0, j1, Side As Integer
        Dim s1 As String
        Try
            ds = GetMyDSparent(DesignSections, nDesignSection)
            ' The current stage is read from nDesignSection, while the stages written belong to
            ' the parent ds. The index is assumed to be valid in both.
            [iS] = DesignSections(nDesignSection).StageCur
            Side = GetRibbonWallSide()
            ' A second wall counts only when UseRightWall is set and MyWall has more than one
            ' entry. Otherwise StagesR is never touched, even for Side 1 or 2.
            Dim TwoWalls As Boolean = DesignSections(ds).UseRightWall And DesignSections(ds).MyWall.GetUpperBound(0) > 0
            j0 = [iS]
            j1 = [iS]
            ' By default only the current stage changes. If AskApplyToAllStages returns True, the
            ' range becomes stage 0 to the last index of Stages.
            If AskApplyToAllStages() Then
                j0 = 0
                j1 = DesignSections(ds).Stages.GetUpperBound(0)
            End If
            ' StagesR is indexed with the same j as Stages, so with two walls it must have at
            ' least as many entries. Example: Side 2 and TwoWalls with stages 0 to 3 writes eight
            ' stage records.
            For j = j0 To j1
                If Side = 0 Or Side = 2 Then
                    ' The two flags are written as complements, so a stage is never left with both
                    ' free and fixed earth, or with neither.
                    DesignSections(ds).Stages(j).FreeEarth = FreeB
                    DesignSections(ds).Stages(j).FixedEarth = Not FreeB
                End If
                ' Example: Side 1 with a single wall writes nothing in the loop, yet results are
                ' still reset below.
                If (Side = 1 Or Side = 2) And TwoWalls Then
                    DesignSections(ds).StagesR(j).FreeEarth = FreeB
                    DesignSections(ds).StagesR(j).FixedEarth = Not FreeB
                End If
            Next
            ' Results are reset once after the loop rather than per stage. This happens even when
            ' no stage was written.
            ResetCalculatedDesignSection(DesignSections(ds), False)
            If FreeB Then
                RibbonDropDown_Cantilever.SmallImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, RBTM_CANT_Free.SmallImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
                RibbonDropDown_Cantilever.LargeImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, RBTM_CANT_Free.LargeImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
                s1 = "Free-earth"
            Else
                RibbonDropDown_Cantilever.SmallImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, RBTM_CANT_Fixed.SmallImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
                RibbonDropDown_Cantilever.LargeImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, RBTM_CANT_Fixed.LargeImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
                s1 = "Fixed-earth"
            End If
            ' The caption is the Tag, a space, then English text only, whatever LangNumber is.
            RibbonDropDown_Cantilever.Text = RibbonDropDown_Cantilever.Tag.ToString & " " & s1
            Try
                ' The stage-assumption tree is refreshed for the current stage [iS] only, even
                ' when every stage was changed.
                Update_GenTreeStageAssumptions(ds, [iS], DesignSections, TREE_ALL)
            Catch ex As Exception
            End Try
        Catch ex As Exception
        End Try
        ' Links and views are refreshed after both Try blocks, so they run even if the tree update
        ' or the stage edit failed.
        ExamineAllLinks(ds, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

    Private Sub RBTM_CANT_Free_Click(sender As Object, e As EventArgs) Handles RBTM_CANT_Free.Click
        SetCantileverModeFromRibbon(True)
    End Sub

    Private Sub RBTM_CANT_Fixed_Click(sender As Object, e As EventArgs) Handles RBTM_CANT_Fixed.Click
        SetCantileverModeFromRibbon(False)
    End Sub

    ''' <summary>
    ''' Driving pressure below subgrade through options 26 (normal), 27 (Ka) and 28 (zero); icon
    ''' and caption as UpdateNewGUIdesignSection.
    ''' </summary>
    Private Sub SetBelowSubgradeFromRibbon(ByVal nC As Integer, ByRef Item As Elegant.Ui.Button)
        Dim s1 As String = ""
        ' The calculation option runs first and outside the Try, so a failure while setting the
        ' icon or caption cannot undo the option.
        RunCalcCommandFromRibbon(nC, True, True, 0, 0, GetRibbonWallSide())
        Try
            RibbonDrop_DR_BelowSub.SmallImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, Item.SmallImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
            RibbonDrop_DR_BelowSub.LargeImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, Item.LargeImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
            ' Case Else covers 26 and any other number, so an unlisted option shows as Normal. For
            ' example, 27 with LangNumber 1 shows "Attiva", while 28 shows "Zero" in every
            ' language.
            Select Case nC
                Case 27
                    s1 = "Active"
                    If LangNumber = 1 Then s1 = "Attiva"
                Case 28
                    s1 = "Zero"
                Case Else
                    s1 = "Normal"
                    If LangNumber = 1 Then s1 = "Normale"
            End Select
            ' Tag is concatenated directly, without ToString or a separating space, unlike the
            ' steel and cantilever captions.
            RibbonDrop_DR_BelowSub.Text = RibbonDrop_DR_BelowSub.Tag & s1
        Catch ex As Exception
        End Try
    End Sub

    Private Sub RBTM_DR_Below_Normal_Click(sender As Object, e As EventArgs) Handles RBTM_DR_Below_Normal.Click
        SetBelowSubgradeFromRibbon(26, RBTM_DR_Below_Normal)
    End Sub

    Private Sub RBTM_DR_Below_Ka_Click(sender As Object, e As EventArgs) Handles RBTM_DR_Below_Ka.Click
        SetBelowSubgradeFromRibbon(27, RBTM_DR_Below_Ka)
    End Sub

    Private Sub RBTM_DR_Below_Zero_Click(sender As Object, e As EventArgs) Handles RBTM_DR_Below_Zero.Click
        SetBelowSubgradeFromRibbon(28, RBTM_DR_Below_Zero)
    End Sub

    ''' <summary>
    ''' Resistance as Kp divided by a factor (option 11, Resist_KpMult), the sibling of the Ko
    ''' multiple item.
    ''' </summary>
    Private Sub RBTM_RES_KpDivide_Click(sender As Object, e As EventArgs) Handles RBTM_RES_KpDivide.Click
        ' The wall side comes from CHK_UseWall at the moment of the click. Checking both walls
        ' sends 2.
        RunCalcCommandFromRibbon(11, True, True, 0, 0, GetRibbonWallSide())
        Dim myText As String
        If LangNumber = 1 Then
            myText = "Kp/FS"
        Else
            myText = "Passive/FS"
        End If
        Try
            RibbonDrop_Resist.SmallImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, RBTM_RES_KpDivide.SmallImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
            RibbonDrop_Resist.LargeImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, RBTM_RES_KpDivide.LargeImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
            ' A space separates Tag and text here, whereas the below-subgrade caption has none.
            RibbonDrop_Resist.Text = RibbonDrop_Resist.Tag & " " & myText
            ' The screen tip is replaced with fixed English text whichever language is active.
            RibbonDrop_Resist.ScreenTip.Text = "Double click."
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Support load distribution: beam (False) or tributary areas (True).
    ''' </summary>
    Private Sub SetSupportModeFromRibbon(ByVal TribB As Boolean)
        If MyTabsAreUpdatingNow Then Exit Sub
        Dim ds, [iS], j, j0, j1, Side As Integer
        Dim s1 As String
        Try
            ds = GetMyDSparent(DesignSections, nDesignSection)
            ' The stage index comes from the current section, as in the cantilever handler, and
            ' the same TwoWalls rule decides whether StagesR is written.
            [iS] = DesignSections(nDesignSection).StageCur
            Side = GetRibbonWallSide()
            Dim TwoWalls As Boolean = DesignSections(ds).UseRightWall And DesignSections(ds).MyWall.GetUpperBound(0) > 0
            j0 = [iS]
            j1 = [iS]
            If AskApplyToAllStages() Then
                j0 = 0
                j1 = DesignSections(ds).Stages.GetUpperBound(0)
            End If
            ' The range is either the current stage alone or every stage, depending on
            ' AskApplyToAllStages.
            For j = j0 To j1
                ' Only Multi_DistributeF changes. True selects tributary areas and False the beam
                ' model, for each wall covered by Side.
                If Side = 0 Or Side = 2 Then DesignSections(ds).Stages(j).Multi_DistributeF = TribB
                If (Side = 1 Or Side = 2) And TwoWalls Then DesignSections(ds).StagesR(j).Multi_DistributeF = TribB
            Next
            ' Results are reset once after the loop, even when Side and TwoWalls together write no
            ' stage.
            ResetCalculatedDesignSection(DesignSections(ds), False)
            If TribB Then
                RibbonDrop_SupportModel.SmallImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, RBTM_SupportMode_Trib.SmallImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
                RibbonDrop_SupportModel.LargeImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, RBTM_SupportMode_Trib.LargeImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
                s1 = "Tributary"
            Else
                RibbonDrop_SupportModel.SmallImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, RBTM_SupportMode_Normal.SmallImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
                RibbonDrop_SupportModel.LargeImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, RBTM_SupportMode_Normal.LargeImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
                s1 = "Beam"
            End If
            ' As with the cantilever caption, the text is English only and joined to the Tag with
            ' a space.
            RibbonDrop_SupportModel.Text = RibbonDrop_SupportModel.Tag.ToString & " " & s1
        Catch ex As Exception
        End Try
        ExamineAllLinks(ds, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

    Private Sub RBTM_SupportMode_Normal_Click(sender As Object, e As EventArgs) Handles RBTM_SupportMode_Normal.Click
        SetSupportModeFromRibbon(False)
    End Sub

    Private Sub RBTM_SupportMode_Trib_Click(sender As Object, e As EventArgs) Handles RBTM_SupportMode_Trib.Click
        SetSupportModeFromRibbon(True)
    End Sub

    Private Sub RBTM_LineLoads_Table_Click(sender As Object, e As EventArgs) Handles RBTM_LineLoads_Table.Click
        Try
            Dim [iS] As Integer = DesignSections(nDesignSection).StageCur
            ' The form receives the current stage and nDesignSection itself, not the parent. It is
            ' disposed on the next line, so any editing must complete within its constructor.
            Dim f As New FRM_LineLoads_Man([iS], nDesignSection)
            f.Dispose()
        Catch ex As Exception
        End Try
        ' Links are then examined from the parent of the current section, so line-load changes
        ' reach linked sections.
        ExamineAllLinks(GetMyDSparent(DesignSections, nDesignSection), DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

#End Region

#Region "Design code buttons"

    ''' <summary>
    ''' Generates one linked design section per case of soil code CodeIndex (indices of
    ''' Set_DefaultSoilCodes), then refreshes the section list and the tree as after adding a
    ''' section.
    ''' </summary>
    Private Sub GenerateSoilCodeSections(ByVal CodeIndex As Integer)
        Try
            ' Passing a local copy keeps nDesignSection unchanged even if the callee writes back
            ' to its argument.
            Dim nCur As Integer = nDesignSection
            GenerateAllSoilCodeCases(DesignSections, nCur, CodeIndex)
        Catch ex As Exception
        End Try
        ' Each step has its own Try, so a failed generation still refreshes the section list and
        ' the tree, and a failed list refresh still updates the tree.
        Try
            Update_DesignSectionElegant(LST_Sections, listDesignSections, DesignSections)
        Catch ex As Exception
        End Try
        Try
            Update_TreeALL(TREE_ALL, False, eTreeUpdate.General_DesignSections, True)
        Catch ex As Exception
        End Try
        ' This runs after all three blocks, whatever succeeded.
        refreshViews()
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Soil code 1 is "EC7, 1997", whose first cases are DA-1; "EC7, 2007" (code 2) has its own
    ''' button.
    ''' </summary>
    Private Sub BTN_SCODES_GEN_EUR_DA1_Click(sender As Object, e As EventArgs) Handles BTN_SCODES_GEN_EUR_DA1.Click
        GenerateSoilCodeSections(1)
    End Sub

    Private Sub BTN_SCODES_GEN_EUR07_Click(sender As Object, e As EventArgs) Handles BTN_SCODES_GEN_EUR07.Click
        GenerateSoilCodeSections(2)
    End Sub

    Private Sub BTN_SCODES_GEN_DM08_Click(sender As Object, e As EventArgs) Handles BTN_SCODES_GEN_DM08.Click
        GenerateSoilCodeSections(3)
    End Sub

    Private Sub BTN_SCODES_GEN_GR_Click(sender As Object, e As EventArgs) Handles BTN_SCODES_GEN_GR.Click
        GenerateSoilCodeSections(4)
    End Sub

    Private Sub BTN_SCODES_GEN_XP94_Click(sender As Object, e As EventArgs) Handles BTN_SCODES_GEN_XP94.Click
        GenerateSoilCodeSections(5)
    End Sub

    ''' <summary>
    ''' Declared as a toggle; it acts as a command, so it is released again.
    ''' </summary>
    Private Sub BTN_SCODES_GEN_DIN_Click(sender As Object, e As EventArgs) Handles BTN_SCODES_GEN_DIN.Click
        BTN_SCODES_GEN_DIN.Pressed = False
        GenerateSoilCodeSections(6)
    End Sub

    Private Sub BTN_SCODES_GEN_AASHTO2010_Click(sender As Object, e As EventArgs) Handles BTN_SCODES_GEN_AASHTO2010.Click
        GenerateSoilCodeSections(7)
    End Sub

    ''' <summary>
    ''' Applies structural code set GeneralType (index of GeneralCodeMode.SetDefault) to the parent
    ''' section, then shows it and resets the results.
    ''' </summary>
    Private Sub ApplyStructuralCodeSet(ByVal GeneralType As Integer)
        Dim ds As Integer
        Try
            ' The code set is applied to the parent section. Child sections see it through
            ' ExamineAllLinks below.
            ds = GetMyDSparent(DesignSections, nDesignSection)
            ' The last two arguments are fixed at True and -1 for every button in this group. Only
            ' GeneralType varies.
            PassStructuralCodeSettingsToDS(DesignSections(ds), GeneralType, True, -1)
            ResetCalculatedDesignSection(DesignSections(ds), False)
            ' The ribbon is filled from the parent's own Stages, indexed by the current section's
            ' StageCur. After the reset it shows the settings just applied.
            UpdateNewGUIdesignSection(DesignSections(ds), DesignSections(ds).Stages(DesignSections(nDesignSection).StageCur))
        Catch ex As Exception
        End Try
        ExamineAllLinks(ds, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

    Private Sub BTN_STRC_EUR_Click(sender As Object, e As EventArgs) Handles BTN_STRC_EUR.Click
        ApplyStructuralCodeSet(0)
    End Sub

    ''' <summary>
    ''' Set 5 is "Eurocode 2007 ... but with FS=1.5", the allowable-stress variant of set 0.
    ''' </summary>
    Private Sub BTN_STRC_EUR_ALLOW_Click(sender As Object, e As EventArgs) Handles BTN_STRC_EUR_ALLOW.Click
        ApplyStructuralCodeSet(5)
    End Sub

    Private Sub BTN_STRC_US_ALLOW_Click(sender As Object, e As EventArgs) Handles BTN_STRC_US_ALLOW.Click
        ApplyStructuralCodeSet(1)
    End Sub

    Private Sub BTN_STRC_US_LRFD_Click(sender As Object, e As EventArgs) Handles BTN_STRC_US_LRFD.Click
        ApplyStructuralCodeSet(2)
    End Sub

    Private Sub BTN_STRC_ITA_Click(sender As Object, e As EventArgs) Handles BTN_STRC_ITA.Click
        ApplyStructuralCodeSet(3)
    End Sub

    ''' <summary>
    ''' Set 4 is "USA - AASHTO 2010 5th edition bridge design manual".
    ''' </summary>
    Private Sub BTN_STRC_US_AASHTO_Click(sender As Object, e As EventArgs) Handles BTN_STRC_US_AASHTO.Click
        ApplyStructuralCodeSet(4)
    End Sub

    Private Sub BTN_CodeAdvanced_Click(sender As Object, e As EventArgs) Handles BTN_CodeAdvanced.Click
        Dim [iS] As Integer
        Try
            ' [iS] keeps 0 if reading StageCur throws, and the GUI update below then uses stage 0.
            [iS] = DesignSections(nDesignSection).StageCur
            ' The options form is created with the current stage, the current section and the
            ' fixed value 15. It is not disposed here.
            Dim f As New FRM_QuickCalcOptions([iS], False, True, nDesignSection, 15)
        Catch ex As Exception
        End Try
        ' The GUI is refilled from nDesignSection after the form so that the ribbon shows whatever
        ' options the form changed. Its own Try keeps a failure here from stopping the redraw.
        Try
            UpdateNewGUIdesignSection(DesignSections(nDesignSection), DesignSections(nDesignSection).Stages([iS]))
        Catch ex As Exception
        End Try
        refreshViews()
        Me.Invalidate()
    End Sub

#End Region

End Class
