' Links the slope-stability part of the ribbon to the design-section model. Click handlers find
' the parent design section with GetMyDSparent and write the chosen option into its slope search
' settings (SlopeSR) or its stage data. They then call ExamineAllLinksSlope or ExamineAllLinks,
' refreshViews and Invalidate so that dependent data and the drawing follow the change.
' UpdateGUI_SlopeOptions runs the other way: it reads a SlopeSearch and sets the pressed states
' and group icons to match. Display toggles only copy a pressed state into a shared Show_ flag and
' redraw.
Imports Elegant.Ui
Imports System.Drawing
Imports DevExpress.XtraPrinting
Imports DeepExCloud

Partial Public Class DeepMainElegant
    Inherits System.Windows.Forms.Form

#Region "Slope Stability Subroutines"

    ''' <summary>
    ''' The three radius buttons share this handler, and each button's Tag selects the mode. Tag 0
    ''' gives a single radius, 1 gives radii through points, and 2 gives an exact radius. Any other
    ''' tag leaves all three flags False. S is never assigned, so the entry written is SlopeSR(0).
    ''' bBlock is always False, so choosing any radius mode also switches off block analysis.
    ''' </summary>
    Private Sub BTN_SLP_RAD_Single_Click(sender As Object, e As EventArgs) Handles BTN_SLP_RAD_SINGLE.Click, BTN_SLP_RAD_2P.Click, BTN_SLP_RAD_2VAL.Click
        Dim nDS, S As Integer
        nDS = nDesignSection
        nDS = GetMyDSparent(DesignSections, nDS)

        Dim i, SS, bExact As Boolean
        Dim bBlock As Boolean = False

        Try

            ' Tag and the image properties are read through late binding on sender. A bad tag or a
            ' sender of another type throws here. The exception is swallowed, but the refresh
            ' calls after the Try still run.
            Select Case CInt(sender.Tag)           ' define radius type based on current selection
                Case Is = 0
                    bExact = False
                    i = True
                    SS = False
                Case Is = 1
                    i = False
                    bExact = False
                    SS = True
                Case Is = 2
                    i = False
                    bExact = True
                    SS = False
            End Select

            DesignSections(nDS).SlopeSR(S).UseRadiiPoints = SS
            DesignSections(nDS).SlopeSR(S).UseSingleRadius = i
            DesignSections(nDS).SlopeSR(S).UseExactRadius = bExact
            DesignSections(nDS).SlopeSR(S).UseBlockAnalysis = bBlock


            Me.BTN_SLP_RAD_OPT.DefaultLargeImage = sender.DefaultLargeImage        ' updates button's large view picture to selected image in group
            Me.BTN_SLP_RAD_OPT.DefaultSmallImage = sender.DefaultSmallImage        ' updates button's small group view picture to selected image

        Catch ex As Exception

        End Try


        ' Runs even when the update failed, so the views always show the current model state.
        ExamineAllLinksSlope(nDS, DesignSections)
        refreshViews()
        Me.Invalidate()


    End Sub

    ''' <summary>
    ''' Shared by the three analysis-method toggles. The tag is stored as SlopeSR(0).Type because S
    ''' stays at its default of zero. UpdateGUI_SlopeOptions maps Type 0 to Bishop, 1 to MP and 3 to
    ''' Spencer.
    ''' </summary>
    Private Sub BTN_SLP_BISHOP_Click(sender As Object, e As EventArgs) Handles TOG_SLP_ANAL_MP.Click, TOG_SLP_ANAL_SPENCER.Click, TOG_SLP_ANAL_BISHOP.Click

        Dim i, S As Integer
        Dim nDS As Integer = nDesignSection
        nDS = GetMyDSparent(DesignSections, nDS)

        Try
            i = sender.Tag      ' definition of analysis type from the button's tag

            ' Only tags 0 to 3 are stored; any other value leaves Type as it was. A tag that
            ' cannot convert to Integer throws and is caught, which also leaves Type unchanged.
            If (i >= 0 And i <= 3) Then
                DesignSections(nDS).SlopeSR(S).Type = i 'sets analysis type
            End If

        Catch ex As Exception

        End Try


        ExamineAllLinksSlope(nDS, DesignSections)
        refreshViews()
        Me.Invalidate()

    End Sub
#End Region
    ''' <summary>
    ''' Each display toggle below copies its pressed state into a shared Show_ flag that the drawing
    ''' code reads. It then calls refreshViews without touching the model or re-running the link
    ''' checks.
    ''' </summary>
    Private Sub RBTN_SlopeShowALL_PressedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles RBTN_SlopeShowALL.PressedChanged
        Show_IntermediateSliceResults = RBTN_SlopeShowALL.Pressed
        refreshViews()
    End Sub

    Private Sub TOG_SlopeArrows_PressedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TOG_SlopeArrows.PressedChanged
        Show_SlopeArrows = TOG_SlopeArrows.Pressed
        refreshViews()
    End Sub

    Private Sub TOG_SlopeShowNormal_PressedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TOG_SlopeShowNormal.PressedChanged
        Show_SlopeNormal = TOG_SlopeShowNormal.Pressed
        refreshViews()

    End Sub

    Private Sub TOG_SlopeShowWater_PressedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TOG_SlopeShowWater.PressedChanged
        Show_SlopeWater = TOG_SlopeShowWater.Pressed
        refreshViews()
    End Sub

    Private Sub TOG_SlopeShowShear_PressedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TOG_SlopeShowShear.PressedChanged
        Show_SlopeShear = TOG_SlopeShowShear.Pressed
        refreshViews()
    End Sub

    Private Sub TOG_SlopeShowSelected_PressedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TOG_SlopeShowSelected.PressedChanged
        Show_SlopeSelectedSlice = TOG_SlopeShowSelected.Pressed
        refreshViews()
    End Sub

    Private Sub TOG_SlopeShowSliceVals_PressedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TOG_SlopeShowSliceVals.PressedChanged
        Show_SlopeVALS = TOG_SlopeShowSliceVals.Pressed
        refreshViews()
    End Sub

    Private Sub TOG_SlopeShowInterslice_PressedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TOG_SlopeShowInterslice.PressedChanged
        Show_SlopeInterslice = TOG_SlopeShowInterslice.Pressed
        refreshViews()
    End Sub

    Private Sub TOG_SlopeShowCoord_PressedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles TOG_SlopeShowCoord.PressedChanged
        Show_SlopeCoordinates = TOG_SlopeShowCoord.Pressed
        refreshViews()
    End Sub

    ''' <summary>
    ''' Wired to Click despite its name. The store-intermediate option is saved on the parent
    ''' section's stage. The stage index comes from the child section's StageCur, so both sections
    ''' are assumed to share stage numbering.
    ''' </summary>
    Private Sub TOG_StoreIntermediateSurfaces_PressedChanged(sender As Object, e As EventArgs) Handles TOG_StoreIntermediateSurfaces.Click

        Dim S As Integer
        Dim nDS As Integer = nDesignSection
        nDS = GetMyDSparent(DesignSections, nDS)
        S = DesignSections(nDesignSection).StageCur

        Try
            DesignSections(nDS).Stages(S).OptionStoreIntermediateSlopes = TOG_StoreIntermediateSurfaces.Pressed
        Catch ex As Exception
        End Try

        ' Uses the general ExamineAllLinks rather than the slope-only version, because the option
        ' lives on the stage and not in SlopeSR.
        ExamineAllLinks(nDS, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Pushes a SlopeSearch back into the ribbon so the pressed states and group icons match the
    ''' model, for example after another design section is selected. It only writes to controls and
    ''' never changes S.
    ''' </summary>
    Private Sub UpdateGUI_SlopeOptions(ByRef S As SlopeSearch)

        Dim bTemp As Boolean = False
        Dim bTemp2 As Boolean = False
        Dim bTemp3 As Boolean = False

        ' A Type outside 0, 1 and 3 (for example 2) leaves all three toggles unpressed and keeps
        ' the previous group icon.
        Select Case S.Type
            Case Is = 0
                Me.BTN_SLP_ANALYSIS_OPT.DefaultLargeImage = Me.TOG_SLP_ANAL_BISHOP.DefaultLargeImage        ' updates button's large view picture to selected image in group
                Me.BTN_SLP_ANALYSIS_OPT.DefaultSmallImage = Me.TOG_SLP_ANAL_BISHOP.DefaultSmallImage        ' updates button's small group view picture to selected image
                bTemp = True
            Case Is = 1
                Me.BTN_SLP_ANALYSIS_OPT.DefaultLargeImage = Me.TOG_SLP_ANAL_MP.DefaultLargeImage        ' updates button's large view picture to selected image in group
                Me.BTN_SLP_ANALYSIS_OPT.DefaultSmallImage = Me.TOG_SLP_ANAL_MP.DefaultSmallImage        ' updates button's small group view picture to selected image
                bTemp2 = True
            Case Is = 3
                Me.BTN_SLP_ANALYSIS_OPT.DefaultLargeImage = Me.TOG_SLP_ANAL_SPENCER.DefaultLargeImage        ' updates button's large view picture to selected image in group
                Me.BTN_SLP_ANALYSIS_OPT.DefaultSmallImage = Me.TOG_SLP_ANAL_SPENCER.DefaultSmallImage        ' updates button's small group view picture to selected image
                bTemp3 = True
        End Select

        Me.TOG_SLP_ANAL_BISHOP.Pressed = bTemp
        Me.TOG_SLP_ANAL_MP.Pressed = bTemp2
        Me.TOG_SLP_ANAL_SPENCER.Pressed = bTemp3

        ' The surface icon is chosen by priority: user surface first, then block analysis, then a
        ' circular variant picked by the active and passive flags. For example, IncludeAct True
        ' with IncludePas False shows the CIRC_ACTW icon.
        If S.UseUserSurface Then
            Me.BTN_SlopeSurfaceType.DefaultLargeImage = Me.BTN_SLP_SUR_USER.DefaultLargeImage                        ' updates button's large view picture to selected image in group
            Me.BTN_SlopeSurfaceType.DefaultSmallImage = Me.BTN_SLP_SUR_USER.DefaultSmallImage

        ElseIf S.UseBlockAnalysis Then
            Me.BTN_SlopeSurfaceType.DefaultLargeImage = Me.BTN_SLP_SUR_BLOCK.DefaultLargeImage                        ' updates button's large view picture to selected image in group
            Me.BTN_SlopeSurfaceType.DefaultSmallImage = Me.BTN_SLP_SUR_BLOCK.DefaultSmallImage

        Else
            If S.IncludeAct = False And S.IncludePas = False Then
                Me.BTN_SlopeSurfaceType.DefaultLargeImage = Me.BTN_SLP_SUR_CIRCULAR.DefaultLargeImage                        ' updates button's large view picture to selected image in group
                Me.BTN_SlopeSurfaceType.DefaultSmallImage = Me.BTN_SLP_SUR_CIRCULAR.DefaultSmallImage
            ElseIf S.IncludeAct = True And S.IncludePas = True Then
                Me.BTN_SlopeSurfaceType.DefaultLargeImage = Me.BTN_SLP_SUR_CIRC_ACTPASW.DefaultLargeImage                        ' updates button's large view picture to selected image in group
                Me.BTN_SlopeSurfaceType.DefaultSmallImage = Me.BTN_SLP_SUR_CIRC_ACTPASW.DefaultSmallImage
            ElseIf S.IncludeAct = True And S.IncludePas = False Then
                Me.BTN_SlopeSurfaceType.DefaultLargeImage = Me.BTN_SLP_SUR_CIRC_ACTW.DefaultLargeImage                        ' updates button's large view picture to selected image in group
                Me.BTN_SlopeSurfaceType.DefaultSmallImage = Me.BTN_SLP_SUR_CIRC_ACTW.DefaultSmallImage
            Else
                Me.BTN_SlopeSurfaceType.DefaultLargeImage = Me.BTN_SLP_SUR_CIRC_PASW.DefaultLargeImage                        ' updates button's large view picture to selected image in group
                Me.BTN_SlopeSurfaceType.DefaultSmallImage = Me.BTN_SLP_SUR_CIRC_PASW.DefaultSmallImage
            End If


        End If

        ' UseExactCoordinates picks the absolute or the relative (_REL) icon set. UseSingleCenter
        ' then picks the point icon over the rectangle icon within that set.
        If S.UseExactCoordinates = True Then
            If S.UseSingleCenter = False Then
                Me.BTN_SLP_CENTER_OPT.DefaultLargeImage = Me.BTN_SLP_CENTER_RECT.DefaultLargeImage
                Me.BTN_SLP_CENTER_OPT.DefaultSmallImage = Me.BTN_SLP_CENTER_RECT.DefaultSmallImage
            Else
                Me.BTN_SLP_CENTER_OPT.DefaultLargeImage = Me.BTN_SLP_CENTER_PT.DefaultLargeImage
                Me.BTN_SLP_CENTER_OPT.DefaultSmallImage = Me.BTN_SLP_CENTER_PT.DefaultSmallImage
            End If

        Else

            If S.UseSingleCenter = False Then
                Me.BTN_SLP_CENTER_OPT.DefaultLargeImage = Me.BTN_SLP_CENTER_RECT_REL.DefaultLargeImage
                Me.BTN_SLP_CENTER_OPT.DefaultSmallImage = Me.BTN_SLP_CENTER_RECT_REL.DefaultSmallImage
            Else
                Me.BTN_SLP_CENTER_OPT.DefaultLargeImage = Me.BTN_SLP_CENTER_PT_REL.DefaultLargeImage
                Me.BTN_SLP_CENTER_OPT.DefaultSmallImage = Me.BTN_SLP_CENTER_PT_REL.DefaultSmallImage
            End If

        End If

        ' Single radius wins over radii points. Every other case falls to the 2VAL icon, including
        ' exact radius and the state where all flags are False.
        If S.UseSingleRadius Then
            Me.BTN_SLP_RAD_OPT.DefaultLargeImage = Me.BTN_SLP_RAD_SINGLE.DefaultLargeImage
            Me.BTN_SLP_RAD_OPT.DefaultSmallImage = Me.BTN_SLP_RAD_SINGLE.DefaultSmallImage
        ElseIf S.UseRadiiPoints Then
            Me.BTN_SLP_RAD_OPT.DefaultLargeImage = Me.BTN_SLP_RAD_2P.DefaultLargeImage
            Me.BTN_SLP_RAD_OPT.DefaultSmallImage = Me.BTN_SLP_RAD_2P.DefaultSmallImage
        Else
            Me.BTN_SLP_RAD_OPT.DefaultLargeImage = Me.BTN_SLP_RAD_2VAL.DefaultLargeImage
            Me.BTN_SLP_RAD_OPT.DefaultSmallImage = Me.BTN_SLP_RAD_2VAL.DefaultSmallImage
        End If
        Me.CHK_SoilNailTestQskin.Checked = S.SoilNails_UseQskinTests

    End Sub

    Private Sub CHK_Slope_Use_CheckedChanged(sender As Object, e As EventArgs) Handles CHK_Slope_Use.CheckedChanged
        Me.RibbonGroup48.Enabled = CHK_Slope_Use.Checked
        Me.Ribbon_SlopeCode.Enabled = CHK_Slope_Use.Checked
    End Sub


    Private Sub CHK_UseSlopeCode_CheckedChanged(sender As Object, e As EventArgs) Handles CHK_UseSlopeCode.CheckedChanged
        Me.BTN_SelectSlopeCode.Visible = CHK_UseSlopeCode.Checked
    End Sub

    ''' <summary>
    ''' Unlike most handlers here, this one writes to the section at nDesignSection itself, not its
    ''' parent. It then resets that section's calculated slope state through
    ''' ResetCalculatedDesignSectionSlope.
    ''' </summary>
    Private Sub CHK_UseSlopeCode_Click(sender As Object, e As EventArgs) Handles CHK_UseSlopeCode.Click
        Dim nDS As Integer = nDesignSection
        Try
            DesignSections(nDS).SlopeSR(0).UseCustomSoilCode = CHK_UseSlopeCode.Checked

        Catch ex As Exception

        End Try

        ResetCalculatedDesignSectionSlope(DesignSections(nDS))
        refreshViews()
        Me.Invalidate()
    End Sub


    Private Sub BTN_SelectSlopeCode_Click(sender As Object, e As EventArgs) Handles BTN_SelectSlopeCode.Click
        Dim nDS As Integer = nDesignSection
        Try
            ' The options form is only constructed here with the SELECT_SOIL_SLOPE keypad id and
            ' the current stage. The reset that follows runs right after construction, in this
            ' same Try.
            Dim temp As New FRM_QuickCalcOptions(DesignSections(nDesignSection).StageCur, False, True, nDS, KEYPAD_ID.SELECT_SOIL_SLOPE)

            ResetCalculatedDesignSectionSlope(DesignSections(nDS))
        Catch ex As Exception

        End Try
        refreshViews()
        Me.Invalidate()

    End Sub

    ''' <summary>
    ''' With a user-defined surface, this edits the last custom surface of the current stage.
    ''' Otherwise it opens the slope options form in a mode picked from the surface flags.
    ''' </summary>
    Private Sub BTN_SlopeSurfaceType_ButtonClick(sender As Object, e As EventArgs) Handles BTN_SlopeSurfaceType.ButtonClick

        Dim nDS As Integer
        Try
            nDS = nDesignSection
            Dim S As Integer
            Dim i As Integer = 2
            nDS = GetMyDSparent(DesignSections, nDS)

            If DesignSections(nDS).SlopeSR(0).UseUserSurface Then
                S = DesignSections(nDesignSection).StageCur

                Dim InCustomSurf As Boolean = Not DesignSections(nDS).Stages(S).CustomSlopeSurface Is Nothing

                If InCustomSurf Then
                    ' GetUpperBound(0) picks the last entry, so only the most recently drawn
                    ' custom surface is edited. For an array of three surfaces, icT is 2.
                    Dim icT As Integer = DesignSections(nDS).Stages(S).CustomSlopeSurface.GetUpperBound(0)

                    Dim TempIC = DesignSections(nDS).Stages(S).CustomSlopeSurface(icT)
                    Dim ICTemp As New FRM_EditSurfaceLine(TempIC, DesignSections(nDS), nDS, S)


                    ' Writes the possibly edited object back into the same slot once the edit form
                    ' has been constructed.
                    DesignSections(nDS).Stages(S).CustomSlopeSurface(icT) = TempIC


                    Dim FRMU As FRM_EditSurfaceLine = ICTemp
                Else
                    Dim sLanguage4, sCaption4 As String
                    sCaption4 = "Trench: Warning"
                    sLanguage4 = "A custom slope failure surface has not been defined for this stage. Please draw one failure surface for using this feature."

                    ' Only the caption is localized for LangNumber 1; the message text stays in
                    ' English.
                    If LangNumber = 1 Then                                               '' caption for warning message
                        sCaption4 = "ParatiePlus: Avviso"
                        sLanguage4 = "A custom slope failure surface has not been defined for this stage. Please draw one failure surface for using this feature."
                    End If
                    MsgBox(sLanguage4, , sCaption4)
                End If
            Else

                ' Mode 3 is used when block analysis is on or either active/passive flag is set;
                ' otherwise mode 2 is used. For example, IncludePas True alone gives i = 3.
                If DesignSections(nDS).SlopeSR(0).UseBlockAnalysis = True Then
                    i = 3
                Else
                    If DesignSections(nDS).SlopeSR(0).IncludeAct = True Or DesignSections(nDS).SlopeSR(0).IncludePas = True Then
                        i = 3
                    End If
                End If

                Dim Frmme As New FRM_SlopeOptions(DesignSections(nDS).SlopeSR(0), nDS, i)


                ' Exit Try jumps to the same refresh calls that the normal path reaches. The model
                ' is re-examined and redrawn whether or not getmyvals reports accepted values.
                If Frmme.getmyvals = False Then
                    Exit Try
                End If
            End If

        Catch ex As Exception

        End Try
        ExamineAllLinksSlope(nDS, DesignSections)
        refreshViews()
        Me.Invalidate()

    End Sub


    Private Sub BTN_SLP_CENTER_OPT_ButtonClick(sender As Object, e As EventArgs) Handles BTN_SLP_CENTER_OPT.ButtonClick

        Dim nDS As Integer
        Try
            nDS = nDesignSection
            Dim i As Integer = 2

            nDS = GetMyDSparent(DesignSections, nDS)

            ' The centre options open in mode 0 for a user surface and mode 2 otherwise. The block
            ' and active/passive cases get no separate mode here.
            If DesignSections(nDS).SlopeSR(0).UseUserSurface Then
                i = 0
            End If
            Dim Frmme As New FRM_SlopeOptions(DesignSections(nDS).SlopeSR(0), nDS, i)

            If Frmme.getmyvals = False Then
                Exit Try
            End If
        Catch ex As Exception

        End Try
        ExamineAllLinksSlope(nDS, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub


    Private Sub BTN_SLP_RAD_OPT_ButtonClick(sender As Object, e As EventArgs) Handles BTN_SLP_RAD_OPT.ButtonClick

        Dim nDS As Integer
        Try
            nDS = nDesignSection
            Dim i As Integer = 2
            nDS = GetMyDSparent(DesignSections, nDS)


            ' Picks the same mode as the surface-type button, except that a user surface gives
            ' mode 0. The result is 0 for a user surface, 3 for block analysis or any
            ' active/passive flag, and 2 otherwise.
            If DesignSections(nDS).SlopeSR(0).UseUserSurface Then
                i = 0
            Else
                If DesignSections(nDS).SlopeSR(0).UseBlockAnalysis = True Then
                    i = 3
                Else
                    If DesignSections(nDS).SlopeSR(0).IncludeAct = True Or DesignSections(nDS).SlopeSR(0).IncludePas = True Then
                        i = 3
                    End If
                End If
            End If
            Dim Frmme As New FRM_SlopeOptions(DesignSections(nDS).SlopeSR(0), nDS, i)

            If Frmme.getmyvals = False Then
                Exit Try
            End If
        Catch ex As Exception

        End Try
        ExamineAllLinksSlope(nDS, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Sets custom layer-line mode and enables the draw tool to match. If the section has no layer
    ''' lines yet, they are generated whether the mode was turned on or off.
    ''' </summary>
    Private Sub TOG_customLayers_Click(sender As Object, e As EventArgs) Handles TOG_customLayers.Click
        Dim nDS As Integer = nDesignSection
        nDS = GetMyDSparent(DesignSections, nDS)

        Try
            Dim Bol As Boolean = TOG_customLayers.Pressed
            DesignSections(nDS).UseCustomLineMode = Bol
            Me.TOG_DrawCustomLayerLine.Enabled = Bol

            If DesignSections(nDS).LayerLines Is Nothing Then
                GenerateSurfaceLines(DesignSections(nDS), 0)
            Else
                ' When the mode is switched off and lines exist, the first layer line checks the
                ' section's boring data against the custom layers.
                If Not Bol Then
                    DesignSections(nDS).LayerLines(0).CheckBoringWhenCustomLayerIsDeselected(DesignSections(nDS))
                End If

            End If

        Catch ex As Exception

        End Try


        ExamineAllLinks(nDS, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub

    ''' <summary>
    ''' Asks for confirmation before GenerateSurfaceLines replaces the custom layers. The prompt
    ''' names the section's boring. If the boring index is out of range, the message build throws,
    ''' nothing is regenerated, and the refresh still runs.
    ''' </summary>
    Private Sub BTN_ResetCustomLayers_Click(sender As Object, e As EventArgs) Handles BTN_ResetCustomLayers.Click
        Dim nDS As Integer = nDesignSection
        nDS = GetMyDSparent(DesignSections, nDS)

        Try
            Dim sLanguage, sCaption As String
            sCaption = "Trench: Warning"
            sLanguage = "This action will permanently erase the current custom defined layer data and replace with horizontal layers from boring : " & Borings(DesignSections(nDS).BoringIndex).Name & vbNewLine
            sLanguage += "Do you want to proceed?"
            If (MsgBox(sLanguage, MsgBoxStyle.YesNo, sCaption) = MsgBoxResult.Yes) Then
                GenerateSurfaceLines(DesignSections(nDS), 0)
            End If
        Catch ex As Exception

        End Try


        ExamineAllLinks(nDS, DesignSections)
        refreshViews()
        Me.Invalidate()
    End Sub


    Private Sub TOG_DrawCustomLayerLine_Click(sender As Object, e As EventArgs) Handles TOG_DrawCustomLayerLine.Click

        ' The draw mode is handled by the command manager. Its pressed state is passed along so
        ' the command can start or end.
        DeepCommandManager.PushButton("PushDrawCustomLayer", TOG_DrawCustomLayerLine.Pressed)

    End Sub

    ''' <summary>
    ''' The custom-layer editor opens only when custom line mode is on and layer lines exist.
    ''' Otherwise a localized warning is shown. This check reads nDesignSection directly, not the
    ''' parent section.
    ''' </summary>
    Private Sub BTN_CustomLayers_ButtonClick(sender As Object, e As EventArgs) Handles BTN_CustomLayers.ButtonClick

        Dim CanWeEditInputData As Boolean
        If DesignSections(nDesignSection).UseCustomLineMode = False Then
            CanWeEditInputData = False
        Else
            If DesignSections(nDesignSection).LayerLines Is Nothing Then
                CanWeEditInputData = False
            Else
                CanWeEditInputData = True
            End If
        End If

        If CanWeEditInputData Then
            Try

                Dim tempSC = DesignSections(nDesignSection).StageCur
                Dim tempFRM As New FRM_QuickCalcOptions(tempSC, False, True, nDesignSection, KEYPAD_ID.EDIT_CUSTOMLAYERS)

            Catch ex As Exception

            End Try

            Me.Invalidate()

        Else
            Dim SlopeText As String
            Dim SlopeCaption As String
            If LangNumber = 1 Then
                SlopeText = "Opzione non disponibile. Modalità personalizzata non selezionata o nessuna linea di definizione degli strati definita."
                SlopeCaption = "ParatiePlus: Avviso"
            Else
                SlopeText = "Custom layer lines are not available or custom layer line mode is not selected. Options not available."
                SlopeCaption = "Trench: Warning"
            End If
            MsgBox(SlopeText, , SlopeCaption) 'show warning message

        End If


    End Sub

    Private Sub btnAddUniformAreaLoad_Click(sender As Object, e As EventArgs) Handles btnAddUniformAreaLoad.Click
        ' The pressed state goes to the command manager first. The plan tab is only shown or
        ' created when the button is being pressed, not when it is released.
        DeepCommandManager.PushButton("PushAddUniformAreaLoad", btnAddUniformAreaLoad.Pressed)
        '' push the button and add the plan tab in tab control
        If btnAddUniformAreaLoad.Pressed = True Then ''check to see if the drawing tab is already present
            ' An existing plan tab is found by its caption text, so renaming the "Project Plan"
            ' tab would lead to a second one being created. When a match is found, GoTo skips the
            ' creation block.
            For Each T As TabPage In TabControlDesignSection.TabPages
                If T.Text = "Project Plan" Then     '' it is already present so focus on it and do not create it again
                    T.Focus()
                    GoTo PlanTabReady
                End If
            Next
            ''create project plan tab
            Dim panel1 As New FRM_DrawPlanNew(nDesignSection, False)
            Dim tabPage1 As New TabPage("Project Plan")
            tabPage1.Controls.Add(panel1)
            TabControlDesignSection.TabPages.Add(tabPage1)
            TabControlDesignSection.SelectTab(tabPage1)
            ' The new tab is recorded on the current design section as its TabContainer.
            DesignSections(nDesignSection).TabContainer = tabPage1
            panel1.Dock = DockStyle.Fill   ''fill the tab with the plan
PlanTabReady:
        End If
        Me.Invalidate()

    End Sub


#Region "Slope Stability Methods"

    ''' <summary>
    ''' Switches the whole slope-stability ribbon area on or off together. The result buttons get
    ''' both Visible and Enabled set from tempB, so a False value both hides and disables them.
    ''' </summary>
    Public Sub EnableSlopeStabItems(ByRef tempB As Boolean)
        Me.RibbonGroup22.Enabled = tempB
        Me.RibbonGroup48.Enabled = tempB

        Me.Ribbon_SlopeCode.Enabled = tempB
        Me.Ribbon_SLP_Draw.Enabled = tempB
        Me.RibbonGroup21.Enabled = tempB

        Me.RBTN_Results_Global.Visible = tempB
        Me.RBTN_Results_GlobalContours.Visible = tempB
        Me.RBTN_Results_GlobalSlices.Visible = tempB
        Me.RBTN_SlopeShowALL.Visible = tempB
        Me.DRP_SlopeOther.Visible = tempB


        Me.RBTN_Results_Global.Enabled = tempB
        Me.RBTN_Results_GlobalContours.Enabled = tempB
        Me.RBTN_Results_GlobalSlices.Enabled = tempB
        Me.RBTN_SlopeShowALL.Enabled = tempB
        Me.DRP_SlopeOther.Enabled = tempB


    End Sub

#End Region

End Class
