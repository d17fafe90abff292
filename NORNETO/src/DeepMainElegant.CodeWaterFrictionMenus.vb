' Ribbon click handlers on the main form that switch analysis settings: the design code, drained
' or undrained soil behaviour, the water pressure mode, and friction on the walls, the drive side
' and the resisting side. Each handler follows the same pattern. It picks the option's parameters,
' then either hands them to a shared form routine (AnalisysCodeSelection, the DRAIN_, WAT_,
' DriveFriction or TLSTR_ routines) or writes them straight into DesignSections. It then rewrites
' the ribbon drop-down caption or images so they show the chosen option, and ends with
' refreshViews and often Invalidate. LangNumber 1 selects the Italian texts throughout. Handlers
' that change design-section data call ResetCalculatedDesignSection or ExamineAllLinks before
' redrawing.
Partial Public Class DeepMainElegant
    Inherits System.Windows.Forms.Form

#Region " Pushers "

    ''' <summary>
    ''' Selects design code 3 with multi index 4 and forced multi use, after asking the user whether
    ''' the conditions apply to all stages. The answer is passed on unchanged. strSoilCode is only
    ''' the suffix shown on the label afterwards.
    ''' </summary>
    Private Sub RBTM_SCODE_ITA5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBTM_SCODE_ITA5.Click
        'take parameters:
        Dim UseMultiDesignSection As Integer
        UseMultiDesignSection = 0
        Dim nDesignCodeUse As Integer
        nDesignCodeUse = 0
        Dim bForceUseMulti As Boolean
        bForceUseMulti = False
        Dim bForceReset As Boolean
        bForceReset = False

        Dim strSoilCode As String
        strSoilCode = "DM08-ITA: EQK-STR"

        '=================================================================================
        'NEW SECTION: first question to the user: Use multi or not?
        '=================================================================================

        Dim AskToUserRes As Integer
        Dim strWarning As String
        Dim strWarningTitle As String

        ' Default title for the English case; the Italian branch below replaces it, and the
        ' English branch keeps it.
        strWarningTitle = "Trench: Warning"

        If LangNumber = 1 Then
            strWarningTitle = "ParatiePlus: Avviso"
            strWarning = "Si desidera applicare queste condizioni a tutte le fasi?"
        Else
            strWarning = "Would you like to apply these conditions to all stages?"
        End If

        ' MsgBox returns its result as an Integer: 6 for Yes, 7 for No. The raw value goes into
        ' AskToUserRes and is handed to AnalisysCodeSelection, which decides how to use it.
        AskToUserRes = MsgBox(strWarning, MsgBoxStyle.YesNo, strWarningTitle)

        'set parameters:
        nDesignCodeUse = 3 'ITA5
        UseMultiDesignSection = 4 'ITA5
        ' Forced multi use with no reset; the user-table handler below passes the opposite pair.
        bForceUseMulti = True
        bForceReset = False

        'strange/crazy joke of the centurie... (needed for Elegant.Ui environment)
        RibbonDrop_SCODE.SmallImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, RBTM_SCODE_ITA5.SmallImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
        ' Copying the item's normal-state images onto the drop-down makes the closed ribbon button
        ' show the chosen code. The small image is copied on the line above and the large one
        ' here.
        RibbonDrop_SCODE.LargeImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, RBTM_SCODE_ITA5.LargeImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))

        '--------------------------------
        'CALL UPPER PROTOCOL OF ANALYSIS
        '--------------------------------
        Call AnalisysCodeSelection(nDesignCodeUse, UseMultiDesignSection, AskToUserRes, bForceUseMulti, bForceReset, nDesignSection)

        '--------------------------
        'Load the soil code name (here we can't refer to the Soil Code vector element X because we deal directly with pushing system)
        '--------------------------

        LABEL_SOILCODE.Text = LABEL_SOILCODE.Tag & strSoilCode

        'Denying the Result of the Design Section!
        Call ResetCalculatedDesignSection(DesignSections(nDesignSection), False)

        '--------------------------
        'REFRESH
        '--------------------------
        refreshViews()
        ' Invalidate after refreshViews queues a repaint of the form itself, so its own drawing
        ' picks up the new code.
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Switches the current design section to the user soil code table. Unlike the fixed code, no
    ''' question is asked: AskToUserRes is forced to 6 (Yes) and bForceReset is True. After
    ''' AnalisysCodeSelection, the selected user code index is written as the only active entry in
    ''' each stage's multi-code arrays.
    ''' </summary>
    Private Sub RBTM_SCODE_UseMulti_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBTM_SCODE_UseMulti.Click
        'take parameters:
        Dim UseMultiDesignSection As Integer
        UseMultiDesignSection = 0
        Dim nDesignCodeUse As Integer
        nDesignCodeUse = 0
        Dim bForceUseMulti As Boolean
        bForceUseMulti = False
        Dim bForceReset As Boolean
        bForceReset = False

        Dim strSoilCode As String
        strSoilCode = "User"

        Dim nMyScale As Integer
        'currently selected scale:
        ' note: get the value from present DS

        Dim AskToUserRes As Integer

        '=================================================================================
        'NEW SECTION: first question to the user: Use multi or not?
        '=================================================================================

        'set parameters:
        nMyScale = 2
        AskToUserRes = 6 'default, even if Use_Multi = TRUE (we are changing a personalized condition in a stage)
        bForceUseMulti = False
        ' A reset is requested while forced multi stays off; nDesignCodeUse and
        ' UseMultiDesignSection stay at 0 for this item.
        bForceReset = True

        'strange/crazy joke of the centurie... (needed for Elegant.Ui environment)
        RibbonDrop_SCODE.SmallImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, RBTM_SCODE_UseMulti.SmallImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
        ' Same image copy as the fixed-code handler, taken from this item so the drop-down shows
        ' the user table choice.
        RibbonDrop_SCODE.LargeImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, RBTM_SCODE_UseMulti.LargeImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))

        '--------------------------------
        'CALL UPPER PROTOCOL OF ANALYSIS
        '--------------------------------
        Call AnalisysCodeSelection(nDesignCodeUse, UseMultiDesignSection, AskToUserRes, bForceUseMulti, bForceReset, nDesignSection)

        '--------------------------
        'Load the soil code name (here we can't refer to the Soil Code vector element X because we deal directly with pushing system)
        '--------------------------

        LABEL_SOILCODE.Text = LABEL_SOILCODE.Tag & strSoilCode

        '--------------------------------------------------------------------------------------
        'NOW THIS SOIL CODE,...
        'it can be used in an Multi-environment and it has to be extended as the default One
        'to all the other stages...
        '--------------------------------------------------------------------------------------
        nMyScale = Return_CurrentUserSoilCode(DesignSections(nDesignSection))
        ' LastUserCode is the upper bound of UserSoilCodes, so each stage array gets one flag per
        ' user code. Example: with four user codes the bound is 3, and the arrays get indices 0 to
        ' 3.
        Dim LastUserCode As Integer = UserSoilCodes.GetUpperBound(0)
        Dim MyMarkStage As Integer
        ' Any exception, such as an empty Stages array, ends the loop quietly. Stages already
        ' visited keep their new arrays, and the reset and refresh below still run.
        Try
            ' For each stage, ReDim without Preserve clears both arrays to all False, so only the
            ' flag at nMyScale ends up True. Example: bound 3 and nMyScale 2 gives Mult_Codes
            ' False, False, True, False.
            For MyMarkStage = 0 To DesignSections(nDesignSection).Stages.GetUpperBound(0)
                'redim the Stage.Mult_Codes() array
                ReDim DesignSections(nDesignSection).Stages(MyMarkStage).Mult_Codes(LastUserCode)
                ' nMyScale must lie between 0 and LastUserCode, or the next line throws and the
                ' loop stops at that stage.
                ReDim DesignSections(nDesignSection).Stages(MyMarkStage).Mult_CodesIsIncluded(LastUserCode)
                'set the Tab codes
                DesignSections(nDesignSection).Stages(MyMarkStage).Mult_Codes(nMyScale) = True
                DesignSections(nDesignSection).Stages(MyMarkStage).Mult_CodesIsIncluded(nMyScale) = True

                ' StagesR is indexed with the same stage number and gets the same flags only when
                ' the section uses a right wall. If StagesR is shorter than Stages, the lookup
                ' raises and the Catch ends the loop.
                If DesignSections(nDesignSection).UseRightWall = True Then
                    'redim the StageR.Mult_Codes() array
                    ReDim DesignSections(nDesignSection).StagesR(MyMarkStage).Mult_Codes(LastUserCode)
                    ReDim DesignSections(nDesignSection).StagesR(MyMarkStage).Mult_CodesIsIncluded(LastUserCode)
                    'set the Tab codes
                    DesignSections(nDesignSection).StagesR(MyMarkStage).Mult_Codes(nMyScale) = True
                    DesignSections(nDesignSection).StagesR(MyMarkStage).Mult_CodesIsIncluded(nMyScale) = True
                End If
            Next
        Catch ex As Exception
            'no stages or different redim
        End Try

        'Denying the Result of the Design Section!
        Call ResetCalculatedDesignSection(DesignSections(nDesignSection), False)

        '--------------------------
        'REFRESH
        '--------------------------
        refreshViews()
        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' Handles both the ribbon edit button and the settings button. It builds the soil code summary
    ''' dialog for the current design section and disposes it at once. Any exception from that is
    ''' swallowed, and the views are refreshed and the form repainted either way.
    ''' </summary>
    Private Sub RBTN_SCODES_EDIT_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBTN_SCODES_EDIT.ButtonClick, BTN_CurrentSoilCodeSettings.Click

        Try
            Dim FrmSoilCodeDialog As New FRM_SoilCodeSummary(nDesignSection, False)
            FrmSoilCodeDialog.Dispose()
        Catch ex As Exception

        End Try
        'STEP 4: refresh UI

        refreshViews()
        Me.Invalidate()

    End Sub

    '--------------------------------
    ' new ribbon by Elegant
    '--------------------------------


    Private Sub RBTM_Drained_Drained_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBTM_Drained_Drained.Click
        ' Sets drained behaviour through the shared DRAIN_ routine, then shows the localised mode
        ' word after the drop-down's Tag. Example: a Tag of "Mode:" gives the caption "Mode:
        ' Drained". A failing refresh is swallowed.
        Dim strSLen As String
        If LangNumber = 1 Then
            strSLen = "Drenato"
        Else
            strSLen = "Drained"
        End If

        ' The shared routine runs first, so the caption changes only after it returns without
        ' raising.
        Call DRAIN_DrainedToolStripMenuItem1_Click()

        RibbonDrop_DrainedMode.Text = RibbonDrop_DrainedMode.Tag & " " & strSLen

        Try
            refreshViews()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Same flow as the drained item, calling the undrained routine and showing "Undrained" or "Non
    ''' drenato".
    ''' </summary>
    Private Sub RBTM_Drained_Undrained_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBTM_Drained_Undrained.Click
        Dim strSLen As String
        If LangNumber = 1 Then
            strSLen = "Non drenato"
        Else
            strSLen = "Undrained"
        End If

        Call DRAIN_UndrainedToolStripMenuItem_Click()

        RibbonDrop_DrainedMode.Text = RibbonDrop_DrainedMode.Tag & " " & strSLen

        Try
            refreshViews()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Same flow for the per-soil choice. The caption word is "Default" in English and "Dati
    ''' terreno" in Italian, so the two languages word this mode differently.
    ''' </summary>
    Private Sub RBTM_Drained_SelectUndrained_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBTM_Drained_SelectUndrained.Click
        Dim strSLen As String
        If LangNumber = 1 Then
            strSLen = "Dati terreno"
        Else
            strSLen = "Default"
        End If

        Call DRAIN_SelectedUndrainedToolStripMenuItem1_Click()


        RibbonDrop_DrainedMode.Text = RibbonDrop_DrainedMode.Tag & " " & strSLen


        Try
            refreshViews()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Applies hydrostatic water pressures through the shared WAT_ routine and shows a short tag,
    ''' "Hyd." or "Idr.". Here refreshViews is not wrapped in Try, so an exception from it reaches
    ''' the click event, unlike in the drained handlers.
    ''' </summary>
    Private Sub RBTM_Water_Hydrostatic_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBTM_Water_Hydrostatic.Click
        Call WAT_HydrostaticToolStripMenuItem1()

        If LangNumber = 1 Then
            RibbonDrop_WaterMode.Text = RibbonDrop_WaterMode.Tag & " " & "Idr."
        Else
            RibbonDrop_WaterMode.Text = RibbonDrop_WaterMode.Tag & " " & "Hyd."
        End If

        refreshViews()
    End Sub
    ''' <summary>
    ''' Simplified flow mode; the Italian caption shows "1D" where the English one shows "Simple".
    ''' </summary>
    Private Sub RBTM_Water_SimpleFlow_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBTM_Water_SimpleFlow.Click
        Call WAT_SimplifiedFlowToolStripMenuItem1()

        If LangNumber = 1 Then
            RibbonDrop_WaterMode.Text = RibbonDrop_WaterMode.Tag & " " & "1D"
        Else
            RibbonDrop_WaterMode.Text = RibbonDrop_WaterMode.Tag & " " & "Simple"
        End If

        refreshViews()
    End Sub
    ''' <summary>
    ''' Full flownet mode; the Italian caption is "2D" and the English one is "Flownet".
    ''' </summary>
    Private Sub RBTM_Water_Flownet_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBTM_Water_Flownet.Click
        Call WAT_FullFlownetToolStripMenuItem()

        If LangNumber = 1 Then
            RibbonDrop_WaterMode.Text = RibbonDrop_WaterMode.Tag & " " & "2D"
        Else
            RibbonDrop_WaterMode.Text = RibbonDrop_WaterMode.Tag & " " & "Flownet"
        End If

        refreshViews()
    End Sub
    ''' <summary>
    ''' User pressure mode; the Italian caption is "Tab." and the English one is "User".
    ''' </summary>
    Private Sub RBTM_Water_UserMode_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBTM_Water_UserMode.Click
        Call WAT_UserPressuresToolStripMenuItem()

        If LangNumber = 1 Then
            RibbonDrop_WaterMode.Text = RibbonDrop_WaterMode.Tag & " " & "Tab."
        Else
            RibbonDrop_WaterMode.Text = RibbonDrop_WaterMode.Tag & " " & "User"
        End If

        refreshViews()
    End Sub

    ''' <summary>
    ''' Turns off friction on the first wall, MyWall(0), by writing DFrictionType 0. The three
    ''' first-wall handlers differ only in the type code (0, 1, 2), the source of the value shown,
    ''' and whether the value box is enabled. In each, ExamineAllLinks runs after the type is
    ''' written and before refreshViews, so the redraw sees the data already spread to links.
    ''' </summary>
    Private Sub RBTM_WALL1_D_No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBTM_WALL1_D_No.Click
        Dim strValue As String = "0"
        'Wall: V1
        Dim bValue As Integer = 0
        'PARAMETER TO CONVERTED TO FUNCTION VALUE
        'WALL: Wall UP
        'VERY IMPORTANT: The procedure &MUST& be called for STAGES in the Stage Properties
        'you must Call SetWallPropertyD_STAGES NOT Call SetWallPropertyD_STRATI 
        Dim myCurrentUserDS As Integer
        myCurrentUserDS = nDesignSection
        ' All reads and writes below use the index returned by GetMyDSparent, not nDesignSection
        ' directly.
        myCurrentUserDS = GetMyDSparent(DesignSections, myCurrentUserDS) 'new function
        ' The "0" is only shown in the box; this handler stores no friction value, only the type.
        strValue = "0"

        'STEP 1

        RibbonDrop_Wall1_D.SmallImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, RBTM_WALL1_D_No.SmallImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
        RibbonDrop_Wall1_D.LargeImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, RBTM_WALL1_D_No.LargeImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
        ' The box is disabled for type 0; the other two types enable it.
        RTXT_Wall1_D.Enabled = False
        RTXT_Wall1_D.Text = strValue

        'type
        DesignSections(myCurrentUserDS).MyWall(0).DFrictionType = bValue

        'STEP 2: SPREAD TO LINKS
        Call ExamineAllLinks(myCurrentUserDS, DesignSections)

        'STEP 3: refresh UI
        refreshViews()

        'STEP 4: redraw
        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' Type 1 on the first wall: the box is enabled and filled from MyWall(0).DFRP. Only
    ''' DFrictionType is written here; nothing is read back from the box.
    ''' </summary>
    Private Sub RBTM_WALL1_D_PerCent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBTM_WALL1_D_PerCent.Click
        Dim strValue As String = "0"
        'Wall: V1
        Dim bValue As Integer = 1
        'PARAMETER TO CONVERTED TO FUNCTION VALUE
        'WALL: Wall UP
        'VERY IMPORTANT: The procedure &MUST& be called for STAGES in the Stage Properties
        'you must Call SetWallPropertyD_STAGES NOT Call SetWallPropertyD_STRATI 
        Dim myCurrentUserDS As Integer
        myCurrentUserDS = nDesignSection
        myCurrentUserDS = GetMyDSparent(DesignSections, myCurrentUserDS) 'new function

        'value
        strValue = DesignSections(myCurrentUserDS).MyWall(0).DFRP

        'STEP 1
        RibbonDrop_Wall1_D.SmallImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, RBTM_WALL1_D_PerCent.SmallImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
        RibbonDrop_Wall1_D.LargeImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, RBTM_WALL1_D_PerCent.LargeImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
        ' The box is enabled and loaded before the type is written, so it already holds the stored
        ' DFRP value when the change is spread to links.
        RTXT_Wall1_D.Enabled = True
        RTXT_Wall1_D.Text = strValue
        'type
        DesignSections(myCurrentUserDS).MyWall(0).DFrictionType = bValue

        'STEP 2: SPREAD TO LINKS
        Call ExamineAllLinks(myCurrentUserDS, DesignSections)

        'STEP 3: refresh UI
        refreshViews()

        'STEP 4: redraw
        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' Type 2 on the first wall. It works like the percent item, but the box shows DFR instead of
    ''' DFRP.
    ''' </summary>
    Private Sub RBTM_WALL1_D_SetD_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBTM_WALL1_D_SetD.Click
        Dim strValue As String = "0"
        'Wall: V1
        Dim bValue As Integer = 2
        'PARAMETER TO CONVERTED TO FUNCTION VALUE
        'WALL: Wall UP
        'VERY IMPORTANT: The procedure &MUST& be called for STAGES in the Stage Properties
        'you must Call SetWallPropertyD_STAGES NOT Call SetWallPropertyD_STRATI 
        Dim myCurrentUserDS As Integer
        myCurrentUserDS = nDesignSection
        myCurrentUserDS = GetMyDSparent(DesignSections, myCurrentUserDS) 'new function

        'value
        strValue = DesignSections(myCurrentUserDS).MyWall(0).DFR

        'STEP 1
        RibbonDrop_Wall1_D.SmallImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, RBTM_WALL1_D_SetD.SmallImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
        RibbonDrop_Wall1_D.LargeImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, RBTM_WALL1_D_SetD.LargeImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))

        RTXT_Wall1_D.Enabled = True
        RTXT_Wall1_D.Text = strValue

        'type
        DesignSections(myCurrentUserDS).MyWall(0).DFrictionType = bValue

        'STEP 2: SPREAD TO LINKS
        Call ExamineAllLinks(myCurrentUserDS, DesignSections)

        'STEP 3: refresh UI
        refreshViews()

        'STEP 4: redraw
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Drive-side friction off. The user is asked whether the change applies to all stages; Yes
    ''' sets bForceToAllStages, and any other answer leaves it False.
    ''' DriveFrictionToolStripButton14_Click then receives False as its first argument (the Coulomb
    ''' item passes True), 0, and that flag.
    ''' </summary>
    Private Sub RBTM_DR_D_No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBTM_DR_D_No.Click
        Dim strNoFriction As String = "No friction"
        ' Only the caption word is localised here; the question texts are chosen separately below.
        If LangNumber = 1 Then strNoFriction = "No attrito"

        Dim bForceToAllStages As Boolean = False
        Dim AskToUserRes As Microsoft.VisualBasic.MsgBoxResult
        Dim strAskToUserRes As String
        Dim strWarning As String

        ' The test is LangNumber <> 1, the reverse of the other handlers, but the result is the
        ' same: Italian texts for 1 and English otherwise.
        If LangNumber <> 1 Then
            strWarning = "Would you like to apply this change to all stages?"
            strAskToUserRes = "Warning: Apply to all stages?"
        Else
            strWarning = "Si desidera applicare la modifica a tutte le fasi?"
            strAskToUserRes = "ParatiePlus: Avviso"
        End If

        AskToUserRes = MsgBox(strWarning, MsgBoxStyle.YesNo, strAskToUserRes)
        ' Only MsgBoxResult.Yes sets the flag, so every other result counts as No.
        If AskToUserRes = MsgBoxResult.Yes Then
            bForceToAllStages = True
        End If

        Call DriveFrictionToolStripButton14_Click(False, 0, bForceToAllStages)
        RibbonDrop_Drive_FrictionMode.Text = RibbonDrop_Drive_FrictionMode.Tag & " " & strNoFriction


        Try
            refreshViews()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Drive-side Coulomb friction. It uses the same question and flow as the no-friction item but
    ''' passes True as the first argument. The caption word "Coulomb" is the same in both languages.
    ''' </summary>
    Private Sub RBTM_DR_D_Coulomb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBTM_DR_D_Coulomb.Click

        Dim strCoulomb As String = "Coulomb"
        Dim bForceToAllStages As Boolean = False
        Dim AskToUserRes As Microsoft.VisualBasic.MsgBoxResult
        Dim strAskToUserRes As String
        Dim strWarning As String

        If LangNumber <> 1 Then
            strWarning = "Would you like to apply this change to all stages?"
            strAskToUserRes = "Warning: Apply to all stages?"
        Else
            strWarning = "Si desidera applicare la modifica a tutte le fasi?"
            strAskToUserRes = "ParatiePlus: Avviso"
        End If

        AskToUserRes = MsgBox(strWarning, MsgBoxStyle.YesNo, strAskToUserRes)
        If AskToUserRes = MsgBoxResult.Yes Then
            bForceToAllStages = True
        End If

        Call DriveFrictionToolStripButton14_Click(True, 0, bForceToAllStages)
        RibbonDrop_Drive_FrictionMode.Text = RibbonDrop_Drive_FrictionMode.Tag & " " & strCoulomb

        Try
            refreshViews()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Resisting-side friction off. TLSTR_ResFriction_Click gets False, 0, False, and no all-stages
    ''' question is asked, unlike the drive side.
    ''' </summary>
    Private Sub RBTM_RES_D_Ignore_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBTM_RES_D_Ignore.Click
        Dim strNoFriction As String = "No friction"
        If LangNumber = 1 Then strNoFriction = "No attrito"

        Call TLSTR_ResFriction_Click(False, 0, False)
        RibbonDrop_RES_FrictionMode.Text = RibbonDrop_RES_FrictionMode.Tag & " " & strNoFriction

        Try
            refreshViews()
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Coulomb on the resisting side takes two calls: friction is switched on first, then
    ''' TLSTR_ResFrictionCaquot_Click is called with False as its first argument. bResFrictionState
    ''' is never set here, so it starts False. The same variable goes to both calls, so whatever it
    ''' holds after the first call is what the second receives.
    ''' </summary>
    Private Sub RBTM_RES_D_Coulomb_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBTM_RES_D_Coulomb.Click
        Dim strCoulomb As String = "Coulomb"
        Dim bResFrictionState As Boolean

        Call TLSTR_ResFriction_Click(True, 0, bResFrictionState)
        Call TLSTR_ResFrictionCaquot_Click(False, 0, False, bResFrictionState)

        RibbonDrop_RES_FrictionMode.Text = RibbonDrop_RES_FrictionMode.Tag & " " & strCoulomb

        Try
            refreshViews()
        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Caquot differs from Coulomb only in passing True to TLSTR_ResFrictionCaquot_Click; the same
    ''' two-call order applies.
    ''' </summary>
    Private Sub RBTM_RES_D_Caquot_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBTM_RES_D_Caquot.Click
        Dim strCaquot As String = "Caquot"
        Dim bResFrictionState As Boolean = False

        Call TLSTR_ResFriction_Click(True, 0, bResFrictionState)
        Call TLSTR_ResFrictionCaquot_Click(True, 0, False, bResFrictionState)

        RibbonDrop_RES_FrictionMode.Text = RibbonDrop_RES_FrictionMode.Tag & " " & strCaquot

        Try
            refreshViews()
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Lancellotta makes the same first call, then uses TLSTR_ResFrictionLancellotta_Click as its
    ''' second call instead of the Caquot routine. The caption goes to the same resisting-side
    ''' drop-down, and only this resisting-side handler also repaints the form.
    ''' </summary>
    Private Sub RBTM_RED_D_Lancellotta_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBTM_RED_D_Lancellotta.Click
        Dim strLancellotta As String = "Lancellotta"
        Dim bResFrictionState As Boolean

        Call TLSTR_ResFriction_Click(True, 0, bResFrictionState)
        Call TLSTR_ResFrictionLancellotta_Click(True, 0, False, bResFrictionState)

        RibbonDrop_RES_FrictionMode.Text = RibbonDrop_RES_FrictionMode.Tag & " " & strLancellotta

        Try
            refreshViews()
        Catch ex As Exception

        End Try

        Me.Invalidate()

    End Sub
    ''' <summary>
    ''' Friction off on the second wall, MyWall(1). It mirrors the first-wall handler, except that
    ''' the DFrictionType write sits in a Try. If that write raises, it is skipped silently, and the
    ''' links, refresh and repaint still run.
    ''' </summary>
    Private Sub RBTM_WALL2_D_No_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBTM_WALL2_D_No.Click
        Dim bValue As Integer
        Dim myCurrentUserDS As Integer
        myCurrentUserDS = nDesignSection
        myCurrentUserDS = GetMyDSparent(DesignSections, myCurrentUserDS) 'new function
        Dim strValue As String = "0"
        strValue = "0"

        'STEP 1 
        RibbonDrop_Wall2_D.SmallImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, RBTM_WALL2_D_No.SmallImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
        RibbonDrop_Wall2_D.LargeImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, RBTM_WALL2_D_No.LargeImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
        RTXT_Wall2_D.Enabled = False

        'value
        bValue = 0
        RTXT_Wall2_D.Text = strValue

        'type
        Try
            DesignSections(myCurrentUserDS).MyWall(1).DFrictionType = bValue
        Catch ex As Exception
        End Try

        'STEP 2: SPREAD TO LINKS
        Call ExamineAllLinks(myCurrentUserDS, DesignSections)


        'STEP 3: refresh UI
        refreshViews()

        'STEP 4: redraw
        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' Type 1 on the second wall, with the box filled from MyWall(1).DFRP. That read is outside the
    ''' Try, so an exception there stops the handler before any image or box changes.
    ''' </summary>
    Private Sub RBTM_WALL2_D_PerCent_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBTM_WALL2_D_PerCent.Click
        Dim strValue As String = "0"
        Dim bValue As Integer
        Dim myCurrentUserDS As Integer
        myCurrentUserDS = nDesignSection
        myCurrentUserDS = GetMyDSparent(DesignSections, myCurrentUserDS) 'new function

        'value
        strValue = DesignSections(myCurrentUserDS).MyWall(1).DFRP

        'STEP 1 
        RibbonDrop_Wall2_D.SmallImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, RBTM_WALL2_D_PerCent.SmallImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
        RibbonDrop_Wall2_D.LargeImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, RBTM_WALL2_D_PerCent.LargeImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
        RTXT_Wall2_D.Enabled = True


        'value
        bValue = 1
        RTXT_Wall2_D.Text = strValue

        'type
        Try
            DesignSections(myCurrentUserDS).MyWall(1).DFrictionType = bValue
        Catch ex As Exception
        End Try

        'STEP 2: SPREAD TO LINKS
        Call ExamineAllLinks(myCurrentUserDS, DesignSections)


        'STEP 3: refresh UI
        refreshViews()

        'STEP 4: redraw
        Me.Invalidate()
    End Sub
    ''' <summary>
    ''' Type 2 on the second wall, with the box filled from MyWall(1).DFR. As with the percent item,
    ''' an exception at this read stops the handler before the guarded write is reached.
    ''' </summary>
    Private Sub RBTM_WALL2_D_Set_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBTM_WALL2_D_Set.Click

        Dim strValue As String = "0"
        Dim bValue As Integer
        Dim myCurrentUserDS As Integer
        myCurrentUserDS = nDesignSection
        myCurrentUserDS = GetMyDSparent(DesignSections, myCurrentUserDS) 'new function

        'value
        strValue = DesignSections(myCurrentUserDS).MyWall(1).DFR

        'STEP 1 


        RibbonDrop_Wall2_D.SmallImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, RBTM_WALL2_D_Set.SmallImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
        RibbonDrop_Wall2_D.LargeImages.SetImage(Elegant.Ui.RibbonGroupState.Normal, RBTM_WALL2_D_Set.LargeImages.GetImage(Elegant.Ui.RibbonGroupState.Normal))
        RTXT_Wall2_D.Enabled = True

        'value
        bValue = 2
        RTXT_Wall2_D.Text = strValue

        'type
        Try
            DesignSections(myCurrentUserDS).MyWall(1).DFrictionType = bValue
        Catch ex As Exception

        End Try

        'STEP 2: SPREAD TO LINKS
        Call ExamineAllLinks(myCurrentUserDS, DesignSections)


        'STEP 3: refresh UI
        refreshViews()

        'STEP 4: redraw
        Me.Invalidate()
    End Sub

#End Region

End Class
