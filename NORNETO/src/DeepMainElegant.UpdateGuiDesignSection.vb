' Copies the settings of one design section and one stage into the ribbon controls of the main
' form, so that the ribbon shows the model being edited. The single method sets a busy flag and
' suspends the elevation boxes, then works through the groups in turn: general data, a
' bounds-checked stage index, design codes, water mode, load combinations, earth pressure and
' friction modes, seismic options, problem type, soil code, drainage, thrust and support modes,
' and finally the custom-layer and result-axis options. Most numbered settings are shown by
' copying the image of the matching menu item onto a drop-down and joining the drop-down's Tag
' with a short label, in Italian when LangNumber is 1 and in English otherwise. Many reads sit in
' empty Try blocks, so a missing array entry leaves that control unchanged and the update goes on.
' The busy flag is set first and cleared last, so it brackets every control change made here.
Imports DEEPEX_CLOUD
Imports Elegant.Ui
Imports ZedGraph
Imports System.Math
Imports correlationControl
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraPrinting.Drawing
Imports CBios
Imports System.Management
Partial Public Class DeepMainElegant
    Inherits Form

#Region "Update GUI"

    ''' <summary>
    ''' Refreshes the ribbon from DS and S. Most stage-level options are read from DS.Stages(nS),
    ''' but the seismic, drive, resist, toe, basal, settlement and support-distribution options are
    ''' read from the separately passed S. The caller must therefore pass the stage that matches the
    ''' current stage of DS. DS is passed ByRef, and the method writes back to it: the clamped load
    ''' combination index is stored, and ThrustMode_ApplySettingsToDS receives DS.
    ''' </summary>
    Private Sub UpdateNewGUIdesignSection(ByRef DS As DesignSection, ByRef S As Stage)
        ' Raised for the whole refresh and lowered only by the last statement of the method. Code
        ' that reacts to control changes can read it to tell a programmatic update from a user
        ' edit. An exception thrown outside the Try blocks leaves it set.
        MyTabsAreUpdatingNow = True
        '===========
        'Update ribbon fields of the General Data tab (import from GUI DS and S)
        '===========
        '0. Turn off textbox event handlers to prevent triggering during updating process
        '===============================================================================
        RTXT_SurfaceEL_EL.BeginInit()
        ' The surface and water elevation boxes are put into initialization mode so that assigning
        ' their Value below does not act as a normal edit. Each call here is matched by an EndInit
        ' call near the end of the method, after every Value has been assigned.
        RTXT_SurfaceEL_Center.BeginInit()
        RTXT_SurfaceEL_R.BeginInit()
        RTXT_SurfaceEL_EL.BeginInit()
        RTXT_SurfaceEL_Center.BeginInit()
        RTXT_SurfaceEL_R.BeginInit()
        RTXT_Water_Center.BeginInit()
        RTXT_Water_Left.BeginInit()
        RTXT_Water_Right.BeginInit()
        '=============================
        '0 Check if user graphs are enabled:
        '==================================
        If EnableCustomUserGraphs Then
            ' This step only ever shows the user-graph group; it is never hidden here when the
            ' option is off.
            Group_UserGraphs.Visible = True
        End If
        '1. Update GENERAL INPUT (Help)
        '==============================
        'Check if wall was deleted in graphic environment this is done only for available versions given by the first index.
        Try
            ' Syncs the wall-usage control with the current wall array of the design section. Any
            ' failure is ignored, so the rest of the refresh still runs.
            UPDATE_CHK_UseWALL(DS.MyWall)
        Catch ex As Exception

        End Try
        'Update Unit System
        Try
            ' UnitSystem is stored 1-based, while the list items are 0-based. For example,
            ' UnitSystem = 2 shows the text of Items(1). A value of 0 or one past the list raises
            ' an exception, which is swallowed and leaves the text unchanged.
            listMeasurementUnits.Text = listMeasurementUnits.Items(DS.ProjectInfo.UnitSystem - 1).ToString
        Catch ex As Exception

        End Try
        'Update design section name.
        Try
            ' Shows the design section name in the section list. If this fails, the previous text
            ' stays.
            listDesignSections.Text = DS.Name
        Catch ex As Exception

        End Try
        'Update Current Stage Index....
        'need to check that it is within the bounds, otherwise set it equal to the last stage, if it does not exist at all set equal to zero.
        Dim nLastStage As Integer
        ' nS is the stage index used for every DS.Stages, DS.StagesR and DS.Water lookup below, so
        ' it must lie inside the stage array.
        Dim nS As Integer
        '
        Try
            ' StageCur is clamped into 0..upper bound. For example, StageCur = 7 with five stages
            ' (upper bound 4) gives Min(7,4) = 4, and StageCur = -1 gives Max(-1,0) = 0.
            nS = DS.StageCur
            nS = Min(nS, DS.Stages.GetUpperBound(0))
            nS = Max(nS, 0)
        Catch ex As Exception
            ' If the stage array is missing, GetUpperBound throws and the index falls back to the
            ' first stage.
            nS = 0
        End Try
        '
        '
        '1. Update Parameters
        '====================
        EnableSetCodeModeItems(UseCodeMode, CodeModeIndex)
        'Update SLOPE options
        If DS.SoilNails Is Nothing Then
            ' The slope-nail button group is shown only when the design section holds a soil-nail
            ' array.
            ButtonGroupSlopeNailsQ.Visible = False
        Else
            ButtonGroupSlopeNailsQ.Visible = True

        End If
        ' The Enabled state of RibbonGroup22 serves as the record of whether slope items are
        ' currently on. EnableSlopeStabItems is therefore called only when the wanted state
        ' differs from the current one, and never when they already agree.
        If EnableSlopeItems And Not RibbonGroup22.Enabled Then
            EnableSlopeStabItems(True)
        ElseIf Not EnableSlopeItems And RibbonGroup22.Enabled Then
            EnableSlopeStabItems(False)
        End If
        If EnableLimitedVersion Then
            ' In the limited version these groups are turned off. Nothing in this method turns
            ' them back on, so they stay off for the rest of the refresh.
            RibbonGroup17.Enabled = False
            RibbonGroup18.Enabled = False
            Group_GEO_OPT.Enabled = False
        End If
        'choose custom layer mode
        TOG_customLayers.Pressed = DS.UseCustomLineMode
        'Choose store intermediate slopes
        TOG_StoreIntermediateSurfaces.Pressed = DS.Stages(nS).OptionStoreIntermediateSlopes
        ' Drawing a custom layer line is allowed only while custom layer mode is on, matching the
        ' toggle just set.
        TOG_DrawCustomLayerLine.Enabled = DS.UseCustomLineMode
        ' These ribbon groups follow flags held in other modules, not data from the design
        ' section.
        RibbonGroup24.Visible = MOD_SlurryTrench.EnableTrench
        RibbonGroup_PileSettings.Visible = MOD_Piles.EnablePiles
        'Update DESIGN OPTIONS GROUP BOX
        EnableConventionalRibbons(DS.Stages(0).UseConventional, DS)
        ' The global thrust settings are applied to the design section for the current stage
        ' before the thrust and friction controls further down are laid out.
        MOD_DesignSections.ThrustMode_ApplySettingsToDS(DS, ThrustModeAuto, ThrustUserMode, Global_KaMethod, Global_KpMethod, True, nS)
        'Update ACTIVE MODELS GROUP BOX
        Try
            ' BoringIndex is 1-based for the list but indexes Borings directly. For example,
            ' BoringIndex = 1 selects list item 0 and shows the name of Borings(1).
            ListBoringDS.SelectedIndex = DS.BoringIndex - 1
            ListBoringDS.Text = Borings(DS.BoringIndex).Name
        Catch ex As Exception

        End Try
        Dim n As Integer
        Try
            ' The left ground elevation is taken from the last point of the left surface polyline.
            ' With four points, n = 3 and SurfaceL(3).Y is shown.
            n = DS.Stages(nS).SurfaceL.GetUpperBound(0)
            ' Rounding to three decimals keeps the box from showing long float tails. For example,
            ' 12.34567 is shown as 12.346.
            RTXT_SurfaceEL_EL.Value = Round(DS.Stages(nS).SurfaceL(n).Y, 3)
        Catch ex As Exception

        End Try
        Try
            ' Water(0).Z holds the left water level for each stage, and the current stage's value
            ' is shown.
            RTXT_Water_Left.Value = Round(DS.Water(0).Z(nS), 3)
        Catch ex As Exception

        End Try

        'Center wall level, if CenterLoadingLevel is used then set it accordingly
        If Not DS.UseRightWall Or DS.MyWall.GetUpperBound(0) = 0 Then
            ' This branch runs when the second wall is turned off, or when only one wall exists
            ' (upper bound 0) even if the flag is set. It offers "Add 2nd Wall" and hides the
            ' center controls.
            MNU_UseRightWall.Text = "Add 2nd Wall"
            If LangNumber = 1 Then MNU_UseRightWall.Text = "Agg 2a par"
            btnEditWall2.Enabled = False
            TOG_AddRightWallbeam.Visible = False
            MNU_UseRightWall.Pressed = False
            RTXT_SurfaceEL_Center.Enabled = False
            LAB_CenterEL.Visible = False
            RTXT_SurfaceEL_Center.Visible = False
            RTXT_Water_Center.Enabled = False
            RTXT_Water_Center.Visible = False
            LAB_W_C.Visible = False
            Try
                ' With a single wall, the right-hand box shows the first point of the right
                ' surface of the left-wall stage.
                RTXT_SurfaceEL_R.Value = Round(DS.Stages(nS).SurfaceR(0).Y, 3)
            Catch ex As Exception

            End Try
            Try
                ' With a single wall, the excavation-side water level Zexc of the first water
                ' table fills the right water box.
                RTXT_Water_Right.Value = Round(DS.Water(0).Zexc(nS), 3)
            Catch ex As Exception

            End Try
            ' Hiding Panel9 and collapsing Panel2 of the upper-left split container removes the
            ' second-wall area from the layout.
            Panel9.Visible = False
            SplitContainerUpperLeft.Panel2Collapsed = True
        ElseIf DS.UseRightWall Then
            MNU_UseRightWall.Text = "Del 2nd Wall"
            If LangNumber = 1 Then MNU_UseRightWall.Text = "Elim 2a par"
            btnEditWall2.Enabled = True
            ' Only Enabled is set here. Visibility of the wall-beam toggle is decided after the If
            ' block, from UseRightWall alone.
            TOG_AddRightWallbeam.Enabled = True
            MNU_UseRightWall.Pressed = True
            RTXT_SurfaceEL_Center.Enabled = True
            LAB_CenterEL.Visible = True
            RTXT_SurfaceEL_Center.Visible = True
            RTXT_Water_Center.Enabled = True
            RTXT_Water_Center.Visible = True
            LAB_W_C.Visible = True

            Try
                ' With two walls, the first point of SurfaceR of the left stage becomes the center
                ' elevation between the walls.
                RTXT_SurfaceEL_Center.Value = Round(DS.Stages(nS).SurfaceR(0).Y, 3)
            Catch ex As Exception

            End Try
            Try
                ' The right-most elevation comes from the stage array of the second wall, StagesR,
                ' at the same stage index.
                RTXT_SurfaceEL_R.Value = Round(DS.StagesR(nS).SurfaceR(0).Y, 3)
            Catch ex As Exception

            End Try
            Try
                ' The center water level reuses Water(0).Zexc, and the right level comes from the
                ' second water table, Water(1).
                RTXT_Water_Center.Value = Round(DS.Water(0).Zexc(nS), 3)
            Catch ex As Exception

            End Try
            Try
                RTXT_Water_Right.Value = Round(DS.Water(1).Zexc(nS), 3)
            Catch ex As Exception

            End Try


            ' The second-wall panel is shown again, undoing the collapse made in the single-wall
            ' branch.
            Panel9.Visible = True
            SplitContainerUpperLeft.Panel2Collapsed = False
        End If

        'Toggle left-right wall beam
        TOG_AddRightWallbeam.Visible = DS.UseRightWall
        'Water Mode
        Dim s1 As String
        ' The water mode drop-down copies the normal-state images of the chosen menu item, so the
        ' icon matches the mode.
        Try
            s1 = " "
            ' Modes 1 to 4 map to hydrostatic, simple flow, flownet and user. For any other value
            ' no image is changed, and the label ends with the single space that s1 was set to.
            Select Case DS.Water(0).Mode(nS)
                Case 1
                    RibbonDrop_WaterMode.LargeImages.SetImage(RibbonGroupState.Normal, RBTM_Water_Hydrostatic.LargeImages.GetImage(RibbonGroupState.Normal))
                    RibbonDrop_WaterMode.SmallImages.SetImage(RibbonGroupState.Normal, RBTM_Water_Hydrostatic.SmallImages.GetImage(RibbonGroupState.Normal))
                    If LangNumber = 1 Then s1 = "Idr." Else s1 = "Hyd."
                Case 2
                    RibbonDrop_WaterMode.LargeImages.SetImage(RibbonGroupState.Normal, RBTM_Water_SimpleFlow.LargeImages.GetImage(RibbonGroupState.Normal))
                    RibbonDrop_WaterMode.SmallImages.SetImage(RibbonGroupState.Normal, RBTM_Water_SimpleFlow.SmallImages.GetImage(RibbonGroupState.Normal))
                    If LangNumber = 1 Then s1 = "1D" Else s1 = "Simple"
                Case 3
                    RibbonDrop_WaterMode.LargeImages.SetImage(RibbonGroupState.Normal, RBTM_Water_Flownet.LargeImages.GetImage(RibbonGroupState.Normal))
                    RibbonDrop_WaterMode.SmallImages.SetImage(RibbonGroupState.Normal, RBTM_Water_Flownet.SmallImages.GetImage(RibbonGroupState.Normal))
                    If LangNumber = 1 Then s1 = "2D." Else s1 = "Flownet"
                Case 4
                    RibbonDrop_WaterMode.LargeImages.SetImage(RibbonGroupState.Normal, RBTM_Water_UserMode.LargeImages.GetImage(RibbonGroupState.Normal))
                    RibbonDrop_WaterMode.SmallImages.SetImage(RibbonGroupState.Normal, RBTM_Water_UserMode.SmallImages.GetImage(RibbonGroupState.Normal))
                    If LangNumber = 1 Then s1 = "Tab." Else s1 = "User"
            End Select
            ' The label is the Tag text, a space and the mode word. For example, mode 3 in English
            ' gives Tag & " Flownet".
            RibbonDrop_WaterMode.Text = RibbonDrop_WaterMode.Tag & " " & s1
            TOG_UseWaterLiner.Pressed = DS.Water(0).UseLining(nS)
        Catch ex As Exception

        End Try

        Try
            ' The upper bound of LoadCombinations is the largest valid combination index. An empty
            ' array gives -1, and a missing array throws into the Catch, which turns the load
            ' combination panel off.
            nLastStage = LoadCombinations.GetUpperBound(0)
            CHK_UseLC.Checked = DS.UseLoadCombination
            If DS.UseLoadCombination And nLastStage >= 0 Then
                ' The combo box is only enabled here, never disabled, when load combinations are
                ' used and at least one exists.
                CBX_LoadCombs.Enabled = True
            End If
            ' The stored index is capped at the last combination. For example, with three
            ' combinations (upper bound 2) and a stored index of 5, item 2 is selected.
            CBX_LoadCombs.SelectedIndex = Min(nLastStage, DS.LoadCombinationIndex)
            ' The capped index is written back to the design section, so a stale index is
            ' corrected in the model as well as in the display.
            DS.LoadCombinationIndex = Min(nLastStage, DS.LoadCombinationIndex)
        Catch ex As Exception
            CHK_UseLC.Checked = False
            PANEL_LoadComb.Enabled = False
            CBX_LoadCombs.Text = "None"
        End Try
        CHK_UseSoilBond.Checked = DS.UseSoilBonds
        CHK_Optimize_Supports.Checked = DS.Auto_Redesign_Supports
        CHK_Optimize_Wall.Checked = DS.Auto_Redesign_Wall
        'Design option for auto-tryout
        s1 = RTB_Base.Text
        Select Case DS.AutoTiebackMethod
            Case 0
                s1 = RTB_AutoItalian.Text
            Case 1
                s1 = RTB_AutoCanadian.Text
            Case 2
                s1 = RTB_AutoToRock.Text
            Case 3
                s1 = RTB_AutoToEL.Text
        End Select
        ' The automatic tieback drop-down shows its Tag, a space and the chosen method text.
        RDROP_AutoTB.Text = RDROP_AutoTB.Tag.ToString & " " & s1
        ' Numeric stage values are assigned to Text properties through implicit conversion to
        ' String.
        TXT_mElastic.Text = DS.Stages(nS).mElasticLoads
        ' The strip option is read from the first stage and not the current one.
        CHK_UseStripParatie.Checked = DS.Stages(0).STRIP_UseParatie
        TXT_ThetaLoads.Text = DS.Stages(nS).STRIP_BETA
        CHK_Schedule_Use.Checked = DS.Stages(nS).UseAutoSchedule
        CHK_Cost_Calc.Checked = DS.Stages(nS).UseCost
        RTXT_Wall_STR_FS.Text = DS.Stages(nS).FS_STR_Wall
        CHK_Use_WallFS.Checked = DS.Stages(nS).UseWallFS
        ' The toe settings come from the first DEEP_RED entry. The two toe boxes are enabled
        ' together with the auto-design check, so their values can be edited only while that
        ' option is on.
        RTXT_TOE_DL.Text = DS.DEEP_RED(0).Toe_DL
        TXT_ToeMinFS.Text = DS.DEEP_RED(0).Toe_FS
        RTXT_TOE_DL.Enabled = DS.DEEP_RED(0).Use_Toe_FS
        TXT_ToeMinFS.Enabled = DS.DEEP_RED(0).Use_Toe_FS
        CHK_Toe_AutoDesign.Checked = DS.DEEP_RED(0).Use_Toe_FS
        CHK_UseZcut.Checked = DS.Stages(nS).Use_Zcut
        TXT_Zcut.Text = DS.Stages(nS).Zcut
        ' The cut elevation box can be edited only when the cut option of the current stage is on.
        TXT_Zcut.Enabled = DS.Stages(nS).Use_Zcut
        CHK_UseParatieConventionalFS.Checked = DS.Stages(nS).PARATIE_UseConventionalFS
        CHK_CalculateGEOaxial.Checked = DS.Stages(nS).Calculate_AxialGEO

        Select Case DS.MySteelCode
            Case 0
                s1 = RBTM_ALL_ASD9.Text
            Case 1
                s1 = RBTM_ALLother_LRFD2000.Text
            Case 2
                s1 = RBTM_ALLother_LRFD2nd.Text
            Case 3
                s1 = RBTM_ALLother_AASHTO_ASD.Text
            Case 4
                s1 = RBTM_ALLother_AASHTO_ULT00.Text
            Case 5
                s1 = RBTM_ALL_EC3_2007.Text
            Case 6
                s1 = RBTM_ALL_LRFD13th.Text
            Case 7
                s1 = RBTM_ALL_Italian_UNI.Text
            Case 8
                s1 = RBTM_ALL_BS_Steel.Text
            Case 9
                s1 = RBTM_ALLother_EC3_1993.Text
        End Select
        Try
            ' The label is built from the SteelCodes table entry at MySteelCode, with no space
            ' after the Tag. An index outside the table leaves the old label in place.
            Me.RibbonDrop_SteelCode_Allow.Text = RibbonDrop_SteelCode_Allow.Tag.ToString & SteelCodes(DS.MySteelCode).Name
        Catch ex As Exception

        End Try
        Select Case DS.ConcCodeIndex
            Case 0
                s1 = RBTM_CONC_ACI2002.Text
            Case 1
                s1 = RBTM_CONC_ACI2008.Text
            Case 2
                s1 = RBTM_CONC_E207.Text
            Case 3
                s1 = RBTM_CONC_EC2_1993.Text
            Case 4
                s1 = RBTM_CONC_ITA2000_ULT.Text
            Case 5
                s1 = RBTM_CONC_ITA2000_ALL.Text
        End Select
        Try
            ' The concrete code label comes from ConcreteCodes at ConcCodeIndex in the same way.
            ' An index outside the table leaves the old label in place.
            RBTN_CONC_Code.Text = RBTN_CONC_Code.Tag.ToString & ConcreteCodes(DS.ConcCodeIndex).Name
        Catch ex As Exception

        End Try
        TOG_ConsiderServiceConc.Pressed = DS.UseServiceConcreteCodeIfApplicable
        BTN_DoNotPerformWallSTR.Pressed = DS.DoNotPerformStructuralDesign
        BTN_HighSeismicCriteria.Pressed = DS.ExamineHighSeismicReinfRequire

        ' SizeStandard 0 to 3 chooses the section-size label. For any other value, s1 still holds
        ' the text left by the code selection above.
        Select Case DS.SizeStandard
            Case 0
                If LangNumber = 1 Then
                    s1 = "Tutti (US, EUR)"
                Else
                    s1 = "All (US, EUR)"
                End If
            Case 1
                If LangNumber = 1 Then
                    s1 = "US"
                Else
                    s1 = "US Sizes"
                End If
            Case 2
                If LangNumber = 1 Then
                    s1 = "EUR"
                Else
                    s1 = "EUR Sizes"
                End If
            Case 3
                If LangNumber = 1 Then
                    s1 = "UB"
                Else
                    s1 = "UB System"
                End If
        End Select
        ' No space is placed between the Tag and the label here, unlike the drop-downs that add "
        ' ".
        RDROP_STR_Standard.Text = RDROP_STR_Standard.Tag.ToString & s1
        CHK_UseLongTerm.Checked = DS.Stages(nS).UseLongTermConditions
        TXT_CrackLongTerm.Text = DS.Crack_AllowWidth_LongTerm
        TXT_CrackShortTerm.Text = DS.Crack_AllowWidth_ShortTerm
        ' The cracking group is shown only when the selected concrete code enables cracking
        ' parameters and the service concrete option is on. Either one being false hides it. This
        ' ConcreteCodes lookup is not guarded.
        GROUP_Cracking.Visible = ConcreteCodes(DS.ConcCodeIndex).EnableCrackingParameters
        If Not DS.UseServiceConcreteCodeIfApplicable Then
            GROUP_Cracking.Visible = False
        End If

        ' nWINDEX picks which wall the axial and geotechnical tieback options belong to: 0 reads
        ' the left-wall stages, and 1 reads StagesR. Any other value leaves these controls as they
        ' were.
        If nWINDEX = 0 Then
            CHK_IncludeAxial.Checked = DS.Stages(nS).UseWallAxial
        ElseIf nWINDEX = 1 Then
            CHK_IncludeAxial.Checked = DS.StagesR(nS).UseWallAxial
        End If

        If nWINDEX = 0 Then
            CHK_Use_Custom_FS_TBGEO.Checked = DS.Stages(nS).Use_UserTiebackGEOFS
            TXT_Tieback_FS_Geo.Text = DS.Stages(nS).FS_TiebackGEO
            ' The custom geotechnical FS box can be edited only while the matching checkbox is on.
            TXT_Tieback_FS_Geo.Enabled = DS.Stages(nS).Use_UserTiebackGEOFS
        ElseIf nWINDEX = 1 Then
            CHK_Use_Custom_FS_TBGEO.Checked = DS.StagesR(nS).Use_UserTiebackGEOFS
            TXT_Tieback_FS_Geo.Text = DS.StagesR(nS).FS_TiebackGEO
            TXT_Tieback_FS_Geo.Enabled = DS.StagesR(nS).Use_UserTiebackGEOFS
        End If

        ' The structural tieback FS is always read from the left-wall stages, whatever nWINDEX is.
        CHK_Use_Custom_FS_TBSTR.Checked = DS.Stages(nS).Use_UserTiebackSTRFS
        TXT_Tieback_FS_STR.Text = DS.Stages(nS).FS_TiebackSTR

        'Update ANALYSIS OPTIONS GROUP BOX ===========
        Try
            ' The analysis type follows the two flags of the first stage: conventional only,
            ' springs only, or both. When neither flag is set, no branch runs and s1 keeps its
            ' earlier text.
            If DS.Stages(0).UseConventional And Not DS.Stages(0).UseSprings Then
                RibbonDrop_AnalysisType.SmallImages.SetImage(RibbonGroupState.Normal, RBTM_Analysis_Conventional.SmallImages.GetImage(RibbonGroupState.Normal))
                RibbonDrop_AnalysisType.LargeImages.SetImage(RibbonGroupState.Normal, RBTM_Analysis_Conventional.LargeImages.GetImage(RibbonGroupState.Normal))
                If LangNumber = 1 Then
                    s1 = "Eq.Limite"
                Else
                    s1 = "Limit equilibrium"
                End If
            End If
            If Not DS.Stages(0).UseConventional And DS.Stages(0).UseSprings Then
                RibbonDrop_AnalysisType.SmallImages.SetImage(RibbonGroupState.Normal, RBTM_Analysis_Paratie.SmallImages.GetImage(RibbonGroupState.Normal))
                RibbonDrop_AnalysisType.LargeImages.SetImage(RibbonGroupState.Normal, RBTM_Analysis_Paratie.LargeImages.GetImage(RibbonGroupState.Normal))
                If LangNumber = 1 Then
                    s1 = "NL"
                Else
                    s1 = "Elastoplastic"
                End If
            End If
            If DS.Stages(0).UseConventional And DS.Stages(0).UseSprings Then
                RibbonDrop_AnalysisType.SmallImages.SetImage(RibbonGroupState.Normal, RBTM_Analysis_Both.SmallImages.GetImage(RibbonGroupState.Normal))
                RibbonDrop_AnalysisType.LargeImages.SetImage(RibbonGroupState.Normal, RBTM_Analysis_Both.LargeImages.GetImage(RibbonGroupState.Normal))
                If LangNumber = 1 Then
                    s1 = "Eq.Limite+NL"
                Else
                    s1 = "LEM - Elastoplastic"
                End If
            End If
        Catch ex As Exception
        End Try

        ' This line sits outside the Try, so the label is rebuilt from the Tag even if an image
        ' copy above failed.
        s1 = RibbonDrop_AnalysisType.Tag.ToString & " " & s1
        RibbonDrop_AnalysisType.Text = s1
        Try
            ' DELTA of the first wall is shown together with the length unit label.
            TXT_DeltaZ.Text = DS.MyWall(0).DELTA
            LAB_L2.Text = DS.ProjectInfo.UnitL
        Catch ex As Exception

        End Try


        Try

            LAB_L5.Text = DS.ProjectInfo.UnitL

            ' These toe, basal, Clough and settlement toggles follow the stage object S that was
            ' passed in, not DS.Stages(nS).
            TOG_ToeFS_Rotation.Pressed = S.Use_FS_ROT
            TOG_ToeFS_Length.Pressed = S.Use_FS_Embed
            TOG_ToeFS_passive.Pressed = S.Use_FS_PAS
            TOG_BasalFS.Pressed = S.Calculate_BasalFS
            TOG_Clough.Pressed = S.Clough_Calculate
            TOG_CloughUseMod.Pressed = S.Clough_Factors
            TOG_Settle_Calc.Pressed = S.SETTL_Calc
            'Update slope stability options
            CHK_UseSlopeCode.Checked = DS.SlopeSR(0).UseCustomSoilCode
            s1 = ""
            ' The slope code label reads "User" when the stage uses multiple codes. Otherwise it
            ' reads "Name-CaseName" when a custom code is set, for example code "A" with case "B"
            ' gives "A-B", and "N/A" when no custom code is set.
            If Not DS.Stages(nS).UseMultipleCodes Then
                If DS.SlopeSR(0).UseCustomSoilCode Then
                    s1 = SoilCodes(DS.SlopeSR(0).SoilCode_Index).Name & "-"
                    s1 = s1 & SoilCodes(DS.SlopeSR(0).SoilCode_Index).S(DS.SlopeSR(0).SoilCode_Case).Name
                Else
                    s1 = "N/A"
                End If
            Else
                s1 = "User"
            End If
            CHK_Slope_Use.Checked = DS.Stages(nS).AnalyzeSlopeStability
            LAB_SlopeCode.Text = LAB_SlopeCode.Tag & s1
        Catch ex As Exception

        End Try
        '
        'Update SLOPE OPTIONS
        UpdateGUI_SlopeOptions(DS.SlopeSR(0))
        'Update Slope Characterization
        Select Case DS.Stages(nS).SlopeCharacterize
            ' Only the toggle that matches SlopeCharacterize is pressed here. Values outside 0 to
            ' 5 press none, and the other toggles are not cleared by this method.
            Case 0
                TOG_SLOPE_CHAR_0.Pressed = True
            Case 1
                TOG_SLOPE_CHAR_1.Pressed = True
            Case 2
                TOG_SLOPE_CHAR_2.Pressed = True
            Case 3
                TOG_SLOPE_CHAR_3.Pressed = True
            Case 4
                TOG_SLOPE_CHAR_4.Pressed = True
            Case 5
                TOG_SLOPE_CHAR_5.Pressed = True
        End Select

        Try
            ' With seismic analysis off, both coefficient boxes and the three seismic panels are
            ' turned off. The method branches below may turn panel EQ4 back on only when EQ_Use is
            ' set.
            If Not S.EQ_Use Then
                RTXT_EQ_Ax.Enabled = False
                RTXT_EQ_Az.Enabled = False

                RibbonGroupPanel_EQ2.Enabled = False
                RibbonGroupPanel_EQ3.Enabled = False
                RibbonGroupPanel_EQ4.Enabled = False

            Else
                RTXT_EQ_Ax.Enabled = True
                RTXT_EQ_Az.Enabled = True

                RibbonGroupPanel_EQ2.Enabled = True
                RibbonGroupPanel_EQ3.Enabled = True
                RibbonGroupPanel_EQ4.Enabled = True

            End If
            CHK_UseSeismic.Checked = S.EQ_Use
            RTXT_EQ_Ax.Value = S.EQ_ax
            ' The vertical coefficient box shows S.EQ_ay.
            RTXT_EQ_Az.Value = S.EQ_ay
            RTXT_EQ_B.Text = S.EQ_B
            CHK_EQ_FromHexc.Checked = S.EQ_Hexc
            s1 = ""
            ' The method label is chosen from EQ_Method only for a wall that is not rigid. A rigid
            ' wall always shows the Wood label, whatever the method number.
            If Not S.EQ_WallIsRigid Then
                ' Each case sets whether the B box and the excavation-height check can be edited.
                ' The B box is editable only for methods 0 and 1. No case handles 2, so method 2
                ' leaves the label empty and these controls unchanged.
                Select Case S.EQ_Method
                    Case 0
                        If LangNumber = 1 Then
                            s1 = "Semirigido"
                        Else
                            s1 = "Semirigid"
                        End If

                        RTXT_EQ_B.Enabled = True
                        CHK_EQ_FromHexc.Enabled = True
                        If S.EQ_Use Then RibbonGroupPanel_EQ4.Enabled = True
                    Case 1
                        If LangNumber = 1 Then
                            s1 = "Richards-shi"
                        Else
                            s1 = "Richards-shi"
                        End If
                        RTXT_EQ_B.Enabled = True
                        RTXT_EQ_B.Enabled = True
                        CHK_EQ_FromHexc.Enabled = True
                        If S.EQ_Use Then RibbonGroupPanel_EQ4.Enabled = True
                    Case 3
                        If LangNumber = 1 Then
                            s1 = "Utente"
                        Else
                            s1 = "User"
                        End If
                        RTXT_EQ_B.Enabled = False
                        RTXT_EQ_B.Enabled = False
                        CHK_EQ_FromHexc.Enabled = False
                        If S.EQ_Use Then RibbonGroupPanel_EQ4.Enabled = True
                    Case 4
                        If LangNumber = 1 Then
                            s1 = "Auto"
                        Else
                            s1 = "Wood, Auto"
                        End If

                        RTXT_EQ_B.Enabled = False
                        RTXT_EQ_B.Enabled = False
                        CHK_EQ_FromHexc.Enabled = True
                        If S.EQ_Use Then RibbonGroupPanel_EQ4.Enabled = True

                    Case 5
                        If LangNumber = 1 Then
                            s1 = "MO"
                        Else
                            s1 = "Mononobe-Okabe"
                        End If
                        RTXT_EQ_B.Enabled = False
                        RTXT_EQ_B.Enabled = False
                        CHK_EQ_FromHexc.Enabled = True
                        If S.EQ_Use Then RibbonGroupPanel_EQ4.Enabled = True

                    Case 6
                        If LangNumber = 1 Then
                            s1 = "Auto+Utente"
                        Else
                            s1 = "Wood, Manual"
                        End If
                        RTXT_EQ_B.Enabled = False
                        RTXT_EQ_B.Enabled = False
                        CHK_EQ_FromHexc.Enabled = True
                        If S.EQ_Use Then RibbonGroupPanel_EQ4.Enabled = True
                End Select
            Else
                If LangNumber = 1 Then
                    s1 = "Wood"
                Else
                    s1 = "Rigid (Wood)"
                End If

                RTXT_EQ_B.Enabled = False
                RTXT_EQ_B.Enabled = False
                CHK_EQ_FromHexc.Enabled = True
                If S.EQ_Use Then RibbonGroupPanel_EQ4.Enabled = True
            End If
            ' The method drop-down uses a fixed language prefix instead of its Tag.
            If LangNumber = 1 Then
                RibbonDrop_EQ_Method.Text = "Metodo: " & s1
            Else
                RibbonDrop_EQ_Method.Text = "Method: " & s1
            End If


            s1 = ""
            ' EQ_kFlag 1 means pervious and 0 means impervious. Any other value falls to the
            ' automatic EC8 label.
            If S.EQ_kFlag = 1 Then
                If LangNumber = 1 Then
                    s1 = "Permeabile"
                Else
                    s1 = "Pervious"
                End If
            ElseIf S.EQ_kFlag = 0 Then
                If LangNumber = 1 Then
                    s1 = "Impervio"
                Else
                    s1 = "Impervious"
                End If

            Else
                If LangNumber = 1 Then
                    s1 = "EC8"
                Else
                    s1 = "Auto EC8."
                End If
            End If
            RBTN_EQ_PAR_Water.Text = RBTN_EQ_PAR_Water.Tag.ToString() + " " & s1
        Catch ex As Exception

        End Try

        s1 = " "
        ' When the user has not chosen the driving side, the automatic toggle is pressed and the
        ' four problem-type toggles are released, so that exactly one toggle shows as pressed.
        If Not DS.UserDrivingSide Then
            If LangNumber = 1 Then
                s1 = "Auto"
            Else
                s1 = "Auto drive"
            End If
            TOG_ProblemType_0.Pressed = False
            TOG_ProblemType_1.Pressed = False
            TOG_ProblemType_2.Pressed = False
            TOG_ProblemType_3.Pressed = False
            TOG_ProblemType_Auto.Pressed = True
            DRP_ProblemType.SmallImages.SetImage(RibbonGroupState.Normal, TOG_ProblemType_Auto.SmallImages.GetImage(RibbonGroupState.Normal))
        Else
            ' ProblemType 0 to 3 presses its own toggle, releases the other four and copies that
            ' toggle's small image onto the drop-down. Other values change no toggle and leave the
            ' label as a single space.
            Select Case DS.ProblemType
                Case 0
                    If LangNumber = 1 Then
                        s1 = "Scavo centrale"
                    Else
                        s1 = "Facing walls"
                    End If

                    TOG_ProblemType_Auto.Pressed = False
                    TOG_ProblemType_1.Pressed = False
                    TOG_ProblemType_2.Pressed = False
                    TOG_ProblemType_3.Pressed = False
                    TOG_ProblemType_0.Pressed = True
                    DRP_ProblemType.SmallImages.SetImage(RibbonGroupState.Normal, TOG_ProblemType_0.SmallImages.GetImage(RibbonGroupState.Normal))
                Case 1
                    If LangNumber = 1 Then
                        s1 = "Cofferdam"
                    Else
                        s1 = "Bin type walls"
                    End If
                    TOG_ProblemType_Auto.Pressed = False
                    TOG_ProblemType_0.Pressed = False
                    TOG_ProblemType_2.Pressed = False
                    TOG_ProblemType_3.Pressed = False
                    TOG_ProblemType_1.Pressed = True
                    DRP_ProblemType.SmallImages.SetImage(RibbonGroupState.Normal, TOG_ProblemType_1.SmallImages.GetImage(RibbonGroupState.Normal))
                Case 2
                    If LangNumber = 1 Then
                        s1 = "Scavo sx"
                    Else
                        s1 = "Excavation left"
                    End If
                    TOG_ProblemType_Auto.Pressed = False
                    TOG_ProblemType_0.Pressed = False
                    TOG_ProblemType_1.Pressed = False
                    TOG_ProblemType_3.Pressed = False
                    TOG_ProblemType_2.Pressed = True
                    DRP_ProblemType.SmallImages.SetImage(RibbonGroupState.Normal, TOG_ProblemType_2.SmallImages.GetImage(RibbonGroupState.Normal))
                Case 3
                    If LangNumber = 1 Then
                        s1 = "Scavo dx"
                    Else
                        s1 = "Excavation right"
                    End If
                    TOG_ProblemType_Auto.Pressed = False
                    TOG_ProblemType_0.Pressed = False
                    TOG_ProblemType_1.Pressed = False
                    TOG_ProblemType_2.Pressed = False
                    TOG_ProblemType_3.Pressed = True
                    DRP_ProblemType.SmallImages.SetImage(RibbonGroupState.Normal, TOG_ProblemType_3.SmallImages.GetImage(RibbonGroupState.Normal))

            End Select
        End If
        ' The problem-type label is shown without a Tag prefix.
        DRP_ProblemType.Text = s1

        ' The group is turned on first, so that the soil code check below only ever needs to turn
        ' it off.
        RibbonGroup5.Enabled = True

        'Update soil code
        Try
            s1 = ""
            ' Without a soil code, the label reads "Service" and the wall FS box follows the
            ' checkbox state.
            If DS.Stages(nS).SoilCode_Use = False Then
                s1 = "Service"
                CHK_Use_WallFS.Enabled = True
                RTXT_Wall_STR_FS.Enabled = CHK_Use_WallFS.Checked
            Else
                If Not DS.Stages(nS).UseMultipleCodes Then
                    s1 = SoilCodes(DS.Stages(nS).SoilCode_Index).Name & "-"
                    s1 = s1 & SoilCodes(DS.Stages(nS).SoilCode_Index).S(DS.Stages(nS).SoilCode_Case).Name
                    ' When the selected code case defines its own wall FS, both wall FS controls
                    ' are locked. If it does not, their enabled state is not changed here.
                    If SoilCodes(DS.Stages(nS).SoilCode_Index).S(DS.Stages(nS).SoilCode_Case).UseWallFS Then
                        CHK_Use_WallFS.Enabled = False
                        RTXT_Wall_STR_FS.Enabled = False
                    End If
                    ' A code case that does not allow a user geotechnical FS turns off the group
                    ' enabled just above.
                    If Not SoilCodes(DS.Stages(nS).SoilCode_Index).S(DS.Stages(nS).SoilCode_Case).AllowFSgeoUSER Then
                        RibbonGroup5.Enabled = False
                    End If
                Else
                    s1 = "User"
                    If LangNumber = 1 Then s1 = "Utente"
                End If
            End If
            ' Multiple codes always end with the "User" label, even when no soil code is set,
            ' because this check runs after the branch above.
            If DS.Stages(nS).UseMultipleCodes Then
                s1 = "User"
                If LangNumber = 1 Then s1 = "Utente"

            End If
        Catch ex As Exception

        End Try

        ' The Tag is joined directly to the label with no space, outside the Try, so a failed
        ' lookup still gives Tag plus an empty label.
        s1 = LABEL_SOILCODE.Tag.ToString & s1
        LABEL_SOILCODE.Text = s1
        'Update drainage mode analysis
        Try
            s1 = ""
            ' UndrainedAnalysis 0, 1 and 2 choose drained, undrained or per-soil data. Other
            ' values keep the empty label and the old icon.
            Select Case DS.Stages(nS).UndrainedAnalysis
                Case 0
                    RibbonDrop_DrainedMode.SmallImages.SetImage(RibbonGroupState.Normal, RBTM_Drained_Drained.SmallImages.GetImage(RibbonGroupState.Normal))
                    RibbonDrop_DrainedMode.LargeImages.SetImage(RibbonGroupState.Normal, RBTM_Drained_Drained.LargeImages.GetImage(RibbonGroupState.Normal))
                    If LangNumber = 1 Then s1 = "Drenato" Else s1 = "Drained"
                Case 1
                    RibbonDrop_DrainedMode.SmallImages.SetImage(RibbonGroupState.Normal, RBTM_Drained_Undrained.SmallImages.GetImage(RibbonGroupState.Normal))
                    RibbonDrop_DrainedMode.LargeImages.SetImage(RibbonGroupState.Normal, RBTM_Drained_Undrained.LargeImages.GetImage(RibbonGroupState.Normal))
                    If LangNumber = 1 Then s1 = "Non drenato" Else s1 = "Undrained"
                Case 2
                    RibbonDrop_DrainedMode.SmallImages.SetImage(RibbonGroupState.Normal, RBTM_Drained_SelectUndrained.SmallImages.GetImage(RibbonGroupState.Normal))
                    RibbonDrop_DrainedMode.LargeImages.SetImage(RibbonGroupState.Normal, RBTM_Drained_SelectUndrained.LargeImages.GetImage(RibbonGroupState.Normal))
                    If LangNumber = 1 Then s1 = "Dati terreno" Else s1 = "Default"
            End Select
        Catch ex As Exception

        End Try
        RibbonDrop_DrainedMode.Text = RibbonDrop_DrainedMode.Tag.ToString() & " " & s1
        ' s1 is cleared, so a stage with no drive flag set gets an empty drive label.
        s1 = ""
        'D. SIMPLIFIED DRIVE MODE
        '===========================
        Try
            '
            'Active literature earth pressure
            If S.Drive_Ka Then
                ' The drive flags are tested in order Ka, Ko, Peck, FHWA, trapezoid, two-step and
                ' custom, and each one overwrites the image and label. If several are set, the
                ' last one wins: for example, Drive_Ka and Drive_Peck both true show Peck.
                RibbonDrop_Drive.SmallImages.SetImage(RibbonGroupState.Normal, RBTM_Drive_Ka.SmallImages.GetImage(RibbonGroupState.Normal))
                RibbonDrop_Drive.LargeImages.SetImage(RibbonGroupState.Normal, RBTM_Drive_Ka.LargeImages.GetImage(RibbonGroupState.Normal))
                If LangNumber = 1 Then
                    s1 = "Attiva"
                Else
                    s1 = "Active"
                End If
            End If

            If S.Drive_Ko Then
                RibbonDrop_Drive.SmallImages.SetImage(RibbonGroupState.Normal, RBTM_Drive_Ko.SmallImages.GetImage(RibbonGroupState.Normal))
                RibbonDrop_Drive.LargeImages.SetImage(RibbonGroupState.Normal, RBTM_Drive_Ko.LargeImages.GetImage(RibbonGroupState.Normal))
                If LangNumber = 1 Then
                    s1 = "Ko"
                Else
                    s1 = "At-rest"
                End If
            End If
            If S.Drive_Peck Then
                RibbonDrop_Drive.SmallImages.SetImage(RibbonGroupState.Normal, RBTM_Drive_Peck.SmallImages.GetImage(RibbonGroupState.Normal))
                RibbonDrop_Drive.LargeImages.SetImage(RibbonGroupState.Normal, RBTM_Drive_Peck.LargeImages.GetImage(RibbonGroupState.Normal))
                s1 = "Peck"
            End If
            If S.Drive_FHWA Then
                RibbonDrop_Drive.SmallImages.SetImage(RibbonGroupState.Normal, RBTM_Drive_FHWA.SmallImages.GetImage(RibbonGroupState.Normal))
                RibbonDrop_Drive.LargeImages.SetImage(RibbonGroupState.Normal, RBTM_Drive_FHWA.LargeImages.GetImage(RibbonGroupState.Normal))
                s1 = "FHWA"
            End If
            If S.Drive_KaTrapezoid Then
                RibbonDrop_Drive.SmallImages.SetImage(RibbonGroupState.Normal, RBTM_Drive_CustomTrap.SmallImages.GetImage(RibbonGroupState.Normal))
                RibbonDrop_Drive.LargeImages.SetImage(RibbonGroupState.Normal, RBTM_Drive_CustomTrap.LargeImages.GetImage(RibbonGroupState.Normal))
                s1 = "Trapezoid"
                If LangNumber = 1 Then s1 = "Trapezoidale"
            End If
            If S.Drive_TwoStep_Rect Then
                RibbonDrop_Drive.SmallImages.SetImage(RibbonGroupState.Normal, RBTM_Drive_TwoStep.SmallImages.GetImage(RibbonGroupState.Normal))
                RibbonDrop_Drive.LargeImages.SetImage(RibbonGroupState.Normal, RBTM_Drive_TwoStep.LargeImages.GetImage(RibbonGroupState.Normal))
                s1 = "2step Rect"
                If LangNumber = 1 Then s1 = "Rett. 2 step"
            End If
            If S.Drive_Custom Then
                RibbonDrop_Drive.SmallImages.SetImage(RibbonGroupState.Normal, RBTM_Drive_User.SmallImages.GetImage(RibbonGroupState.Normal))
                RibbonDrop_Drive.LargeImages.SetImage(RibbonGroupState.Normal, RBTM_Drive_User.LargeImages.GetImage(RibbonGroupState.Normal))
                s1 = "User"
                If LangNumber = 1 Then s1 = "Utente"
            End If
            RibbonDrop_Drive.Text = RibbonDrop_Drive.Tag.ToString & " " & s1
            s1 = ""

            ' The wall friction mode on the driving side is on or off per stage. When it is on,
            ' the label is Coulomb in both languages.
            If Not DS.Stages(nS).UseWallFRA Then
                RibbonDrop_Drive_FrictionMode.SmallImages.SetImage(RibbonGroupState.Normal, RBTM_DR_D_No.SmallImages.GetImage(RibbonGroupState.Normal))
                RibbonDrop_Drive_FrictionMode.LargeImages.SetImage(RibbonGroupState.Normal, RBTM_DR_D_No.LargeImages.GetImage(RibbonGroupState.Normal))
                s1 = "No friction"
                If LangNumber = 1 Then s1 = "No attrito"
            Else
                RibbonDrop_Drive_FrictionMode.SmallImages.SetImage(RibbonGroupState.Normal, RBTM_DR_D_Coulomb.SmallImages.GetImage(RibbonGroupState.Normal))
                RibbonDrop_Drive_FrictionMode.LargeImages.SetImage(RibbonGroupState.Normal, RBTM_DR_D_Coulomb.LargeImages.GetImage(RibbonGroupState.Normal))
                s1 = "Coulomb"
            End If
            RibbonDrop_Drive_FrictionMode.Text = RibbonDrop_Drive_FrictionMode.Tag.ToString & " " & s1
            TOG_OptimizeWedge.Pressed = S.UseWedgeOptimization
            ' DFrictionType 0 shows 0 and locks the box. Type 1 shows the percentage DFRP, and
            ' type 2 shows the fixed value DFR. Types 1 and 2 both leave the box editable.
            Select Case DS.MyWall(0).DFrictionType
                Case 0
                    RibbonDrop_Wall1_D.SmallImages.SetImage(RibbonGroupState.Normal, RBTM_WALL1_D_No.SmallImages.GetImage(RibbonGroupState.Normal))
                    RibbonDrop_Wall1_D.LargeImages.SetImage(RibbonGroupState.Normal, RBTM_WALL1_D_No.LargeImages.GetImage(RibbonGroupState.Normal))
                    RTXT_Wall1_D.Text = 0
                    RTXT_Wall1_D.Enabled = False
                Case 1
                    RibbonDrop_Wall1_D.SmallImages.SetImage(RibbonGroupState.Normal, RBTM_WALL1_D_PerCent.SmallImages.GetImage(RibbonGroupState.Normal))
                    RibbonDrop_Wall1_D.LargeImages.SetImage(RibbonGroupState.Normal, RBTM_WALL1_D_PerCent.LargeImages.GetImage(RibbonGroupState.Normal))
                    RTXT_Wall1_D.Text = DS.MyWall(0).DFRP
                    RTXT_Wall1_D.Enabled = True
                Case 2
                    RibbonDrop_Wall1_D.SmallImages.SetImage(RibbonGroupState.Normal, RBTM_WALL1_D_SetD.SmallImages.GetImage(RibbonGroupState.Normal))
                    RibbonDrop_Wall1_D.LargeImages.SetImage(RibbonGroupState.Normal, RBTM_WALL1_D_SetD.LargeImages.GetImage(RibbonGroupState.Normal))
                    RTXT_Wall1_D.Text = DS.MyWall(0).DFR
                    RTXT_Wall1_D.Enabled = True
            End Select

            'Toggles for include friction for clays
            TOG_FR_OnClays1.Pressed = DS.Stages(nS).IncludeWallFrictionForClays

            'Toggle slab design action options
            TOG_UseSimpleSpan.Pressed = DS.Stages(nS).UseSimpleSpanMoments

            ' The second-wall friction controls need both the flag and a second entry in MyWall,
            ' because MyWall(1) and StagesR are read. The panel is widened to fit them.
            If DS.UseRightWall And DS.MyWall.GetUpperBound(0) >= 1 Then
                RibbonDrop_Wall2_D.Visible = True
                RTXT_Wall2_D.Visible = True
                RibbonDrop_RES_FrictionMode2.Visible = True
                RibbonDrop_Drive_FrictionMode2.Visible = True
                Select Case DS.MyWall(1).DFrictionType
                    Case 0
                        RibbonDrop_Wall2_D.SmallImages.SetImage(RibbonGroupState.Normal, RBTM_WALL1_D_No.SmallImages.GetImage(RibbonGroupState.Normal))
                        RibbonDrop_Wall2_D.LargeImages.SetImage(RibbonGroupState.Normal, RBTM_WALL1_D_No.LargeImages.GetImage(RibbonGroupState.Normal))
                        RTXT_Wall2_D.Text = 0
                        RTXT_Wall2_D.Enabled = False
                    Case 1
                        RibbonDrop_Wall2_D.SmallImages.SetImage(RibbonGroupState.Normal, RBTM_WALL1_D_PerCent.SmallImages.GetImage(RibbonGroupState.Normal))
                        RibbonDrop_Wall2_D.LargeImages.SetImage(RibbonGroupState.Normal, RBTM_WALL1_D_PerCent.LargeImages.GetImage(RibbonGroupState.Normal))
                        RTXT_Wall2_D.Text = DS.MyWall(1).DFRP
                        RTXT_Wall2_D.Enabled = True
                    Case 2
                        RibbonDrop_Wall2_D.SmallImages.SetImage(RibbonGroupState.Normal, RBTM_WALL1_D_SetD.SmallImages.GetImage(RibbonGroupState.Normal))
                        RibbonDrop_Wall2_D.LargeImages.SetImage(RibbonGroupState.Normal, RBTM_WALL1_D_SetD.LargeImages.GetImage(RibbonGroupState.Normal))
                        RTXT_Wall2_D.Text = DS.MyWall(1).DFR
                        RTXT_Wall2_D.Enabled = True
                End Select
                s1 = ""
                If Not DS.StagesR(nS).UseWallFRA Then
                    RibbonDrop_Drive_FrictionMode2.SmallImages.SetImage(RibbonGroupState.Normal, RBTM_DR_D_No.SmallImages.GetImage(RibbonGroupState.Normal))
                    RibbonDrop_Drive_FrictionMode2.LargeImages.SetImage(RibbonGroupState.Normal, RBTM_DR_D_No.LargeImages.GetImage(RibbonGroupState.Normal))
                    s1 = "No friction"
                    If LangNumber = 1 Then s1 = "No attrito"
                Else
                    RibbonDrop_Drive_FrictionMode2.SmallImages.SetImage(RibbonGroupState.Normal, RBTM_DR_D_Coulomb.SmallImages.GetImage(RibbonGroupState.Normal))
                    RibbonDrop_Drive_FrictionMode2.LargeImages.SetImage(RibbonGroupState.Normal, RBTM_DR_D_Coulomb.LargeImages.GetImage(RibbonGroupState.Normal))
                    s1 = "Coulomb"
                End If
                RibbonDrop_Drive_FrictionMode2.Text = RibbonDrop_Drive_FrictionMode2.Tag.ToString & " " & s1
                ' The widths 305 and 200 size the friction panel for two walls or for one.
                RibbonGroupPanel_WallFriction.Width = 305
                TOG_FR_OnClays2.Pressed = DS.StagesR(nS).IncludeWallFrictionForClays
            Else
                RibbonDrop_Wall2_D.Visible = False
                RTXT_Wall2_D.Visible = False
                RibbonDrop_RES_FrictionMode2.Visible = False
                RibbonDrop_Drive_FrictionMode2.Visible = False
                RibbonGroupPanel_WallFriction.Width = 200
            End If
            'RES
            s1 = ""
            ' The resistance flags follow the same rule as the drive flags: when several are set,
            ' the last one in the order Kp, Ko, Ko custom, Kp multiplier sets the label.
            If S.Resist_Kp Then
                RibbonDrop_Resist.SmallImages.SetImage(RibbonGroupState.Normal, RBTM_RES_Kp.SmallImages.GetImage(RibbonGroupState.Normal))
                RibbonDrop_Resist.LargeImages.SetImage(RibbonGroupState.Normal, RBTM_RES_Kp.LargeImages.GetImage(RibbonGroupState.Normal))
                If LangNumber = 1 Then s1 = "Kp" Else s1 = "Passive"
            End If
            If S.Resist_Ko Then
                RibbonDrop_Resist.SmallImages.SetImage(RibbonGroupState.Normal, RBTM_RES_Ko.SmallImages.GetImage(RibbonGroupState.Normal))
                RibbonDrop_Resist.LargeImages.SetImage(RibbonGroupState.Normal, RBTM_RES_Ko.LargeImages.GetImage(RibbonGroupState.Normal))
                If LangNumber = 1 Then s1 = "Ko" Else s1 = "At-rest"
            End If
            If S.Resist_Ko_Custom Then
                RibbonDrop_Resist.SmallImages.SetImage(RibbonGroupState.Normal, RBTM_RES_KoMult.SmallImages.GetImage(RibbonGroupState.Normal))
                RibbonDrop_Resist.LargeImages.SetImage(RibbonGroupState.Normal, RBTM_RES_KoMult.LargeImages.GetImage(RibbonGroupState.Normal))
                If LangNumber = 1 Then s1 = "Ko x F" Else s1 = "At-rest x M"
            End If
            If S.Resist_KpMult Then
                RibbonDrop_Resist.SmallImages.SetImage(RibbonGroupState.Normal, RBTM_RES_KpDivide.SmallImages.GetImage(RibbonGroupState.Normal))
                RibbonDrop_Resist.LargeImages.SetImage(RibbonGroupState.Normal, RBTM_RES_KpDivide.LargeImages.GetImage(RibbonGroupState.Normal))
                If LangNumber = 1 Then s1 = "Kp/FS" Else s1 = "Passive/FS"
            End If
            RibbonDrop_Resist.Text = RibbonDrop_Resist.Tag.ToString & " " & s1
            s1 = ""
            ' Passive-side wall friction can be off, or on with a method: Caquot takes precedence
            ' over Lancellotta, and Coulomb is used when neither is set.
            If Not DS.Stages(nS).UseWallFRP Then
                RibbonDrop_RES_FrictionMode.SmallImages.SetImage(RibbonGroupState.Normal, RBTM_RES_D_Ignore.SmallImages.GetImage(RibbonGroupState.Normal))
                RibbonDrop_RES_FrictionMode.LargeImages.SetImage(RibbonGroupState.Normal, RBTM_RES_D_Ignore.LargeImages.GetImage(RibbonGroupState.Normal))
                s1 = "No friction"
                If LangNumber = 1 Then s1 = "No attrito"
            Else
                If DS.Stages(nS).Resist_UseCaquot Then
                    RibbonDrop_RES_FrictionMode.SmallImages.SetImage(RibbonGroupState.Normal, RBTM_RES_D_Caquot.SmallImages.GetImage(RibbonGroupState.Normal))
                    RibbonDrop_RES_FrictionMode.LargeImages.SetImage(RibbonGroupState.Normal, RBTM_RES_D_Caquot.LargeImages.GetImage(RibbonGroupState.Normal))
                    s1 = "Caquot"
                ElseIf DS.Stages(nS).Resist_UseLancellotta Then
                    RibbonDrop_RES_FrictionMode.SmallImages.SetImage(RibbonGroupState.Normal, RBTM_RED_D_Lancellotta.SmallImages.GetImage(RibbonGroupState.Normal))
                    RibbonDrop_RES_FrictionMode.LargeImages.SetImage(RibbonGroupState.Normal, RBTM_RED_D_Lancellotta.LargeImages.GetImage(RibbonGroupState.Normal))
                    s1 = "Lancellotta"
                Else
                    RibbonDrop_RES_FrictionMode.SmallImages.SetImage(RibbonGroupState.Normal, RBTM_RES_D_Coulomb.SmallImages.GetImage(RibbonGroupState.Normal))
                    RibbonDrop_RES_FrictionMode.LargeImages.SetImage(RibbonGroupState.Normal, RBTM_RES_D_Coulomb.LargeImages.GetImage(RibbonGroupState.Normal))
                    s1 = "Coulomb"
                End If
            End If
            RibbonDrop_RES_FrictionMode.Text = RibbonDrop_RES_FrictionMode.Tag.ToString & " " & s1
            TOG_KaC1.Pressed = DS.Stages(nS).UseWallKaC
            TOG_KpC1.Pressed = DS.Stages(nS).UseWallKpC
            ' An upper bound above 0 is the same two-wall condition used for the driving side.
            If DS.UseRightWall And DS.MyWall.GetUpperBound(0) > 0 Then
                s1 = ""
                If Not DS.StagesR(nS).UseWallFRP Then
                    RibbonDrop_RES_FrictionMode2.SmallImages.SetImage(RibbonGroupState.Normal, RBTM_RES_D_Ignore.SmallImages.GetImage(RibbonGroupState.Normal))
                    RibbonDrop_RES_FrictionMode2.LargeImages.SetImage(RibbonGroupState.Normal, RBTM_RES_D_Ignore.LargeImages.GetImage(RibbonGroupState.Normal))
                    s1 = "No friction"
                    If LangNumber = 1 Then s1 = "No attrito"
                Else
                    If DS.StagesR(nS).Resist_UseCaquot Then
                        RibbonDrop_RES_FrictionMode2.SmallImages.SetImage(RibbonGroupState.Normal, RBTM_RES_D_Caquot.SmallImages.GetImage(RibbonGroupState.Normal))
                        RibbonDrop_RES_FrictionMode2.LargeImages.SetImage(RibbonGroupState.Normal, RBTM_RES_D_Caquot.LargeImages.GetImage(RibbonGroupState.Normal))
                        s1 = "Caquot"

                    ElseIf DS.StagesR(nS).Resist_UseLancellotta Then
                        RibbonDrop_RES_FrictionMode2.SmallImages.SetImage(RibbonGroupState.Normal, RBTM_RED_D_Lancellotta.SmallImages.GetImage(RibbonGroupState.Normal))
                        RibbonDrop_RES_FrictionMode2.LargeImages.SetImage(RibbonGroupState.Normal, RBTM_RED_D_Lancellotta.LargeImages.GetImage(RibbonGroupState.Normal))
                        s1 = "Lancellotta"
                    Else
                        RibbonDrop_RES_FrictionMode2.SmallImages.SetImage(RibbonGroupState.Normal, RBTM_RES_D_Coulomb.SmallImages.GetImage(RibbonGroupState.Normal))
                        RibbonDrop_RES_FrictionMode2.LargeImages.SetImage(RibbonGroupState.Normal, RBTM_RES_D_Coulomb.LargeImages.GetImage(RibbonGroupState.Normal))
                        s1 = "Coulomb"

                    End If
                End If
                RibbonDrop_RES_FrictionMode2.Text = RibbonDrop_RES_FrictionMode2.Tag.ToString & " " & s1
                TOG_KaC2.Pressed = DS.StagesR(nS).UseWallKaC
                TOG_KpC2.Pressed = DS.StagesR(nS).UseWallKpC
            End If
        Catch ex As Exception

        End Try


        ' These defaults hold for automatic thrust mode: the left-wall friction controls are shown
        ' and the conventional friction drop-downs are hidden.
        Dim UseConventional As Boolean = False
        Dim ShowLeftWall As Boolean = True

        ' Manual mode 0 shows the conventional friction drop-downs unless the global Ka/Kp method
        ' is in use. Manual mode 1 hides the left-wall friction controls instead.
        If Not ThrustModeAuto Then
            Select Case ThrustUserMode
                Case 0
                    UseConventional = True
                    If Use_GlobalKaKpMethod Then UseConventional = False
                    BTN_ThrustOptions.LargeImages.SetImage(RibbonGroupState.Normal, BTN_Thrust_Man0.LargeImages.GetImage(RibbonGroupState.Normal))
                    BTN_ThrustOptions.SmallImages.SetImage(RibbonGroupState.Normal, BTN_Thrust_Man0.SmallImages.GetImage(RibbonGroupState.Normal))

                Case 1
                    ShowLeftWall = False
                    BTN_ThrustOptions.LargeImages.SetImage(RibbonGroupState.Normal, BTN_Thrust_Man1.LargeImages.GetImage(RibbonGroupState.Normal))
                    BTN_ThrustOptions.SmallImages.SetImage(RibbonGroupState.Normal, BTN_Thrust_Man1.SmallImages.GetImage(RibbonGroupState.Normal))
            End Select
        Else
            BTN_ThrustOptions.LargeImages.SetImage(RibbonGroupState.Normal, BTN_ThrustAuto.LargeImages.GetImage(RibbonGroupState.Normal))
            BTN_ThrustOptions.SmallImages.SetImage(RibbonGroupState.Normal, BTN_ThrustAuto.SmallImages.GetImage(RibbonGroupState.Normal))
        End If
        ' These visibility assignments run after the friction block, so they override whatever
        ' that block set for the same controls.
        RibbonDrop_Wall1_D.Visible = ShowLeftWall
        RTXT_Wall1_D.Visible = ShowLeftWall
        Separator5.Visible = ShowLeftWall


        ' The conventional friction drop-downs and their labels appear only when the thrust mode
        ' calls for them, which happens only in manual mode 0.
        TOG_UseActualKaKPinParatie.Visible = UseConventional
        RibbonDrop_Drive_FrictionMode.Visible = UseConventional
        RibbonDrop_RES_FrictionMode.Visible = UseConventional
        Label10.Visible = UseConventional
        Label15.Visible = UseConventional
        Separator63.Visible = UseConventional


        ' For two walls, the second-wall drop-downs follow the same thrust rules. This replaces
        ' the visibility set in the friction block above. With one wall, they stay hidden.
        If DS.UseRightWall Then
            RibbonDrop_Drive_FrictionMode2.Visible = UseConventional
            RibbonDrop_RES_FrictionMode2.Visible = UseConventional
            Separator4.Visible = ShowLeftWall
            RibbonDrop_Wall2_D.Visible = ShowLeftWall
            RTXT_Wall2_D.Visible = ShowLeftWall
        Else
            RibbonDrop_Drive_FrictionMode2.Visible = False
            RibbonDrop_RES_FrictionMode2.Visible = False
        End If

        'Beam distribution type
        Try
            s1 = ""
            ' The support model label shows beam distribution unless forces are distributed by
            ' tributary area.
            If Not S.Multi_DistributeF Then
                RibbonDrop_SupportModel.SmallImages.SetImage(RibbonGroupState.Normal, RBTM_SupportMode_Normal.SmallImages.GetImage(RibbonGroupState.Normal))
                RibbonDrop_SupportModel.LargeImages.SetImage(RibbonGroupState.Normal, RBTM_SupportMode_Normal.LargeImages.GetImage(RibbonGroupState.Normal))
                s1 = "Beam"
            Else
                RibbonDrop_SupportModel.SmallImages.SetImage(RibbonGroupState.Normal, RBTM_SupportMode_Trib.SmallImages.GetImage(RibbonGroupState.Normal))
                RibbonDrop_SupportModel.LargeImages.SetImage(RibbonGroupState.Normal, RBTM_SupportMode_Trib.LargeImages.GetImage(RibbonGroupState.Normal))
                s1 = "Tributary"
            End If
            RibbonDrop_SupportModel.Text = RibbonDrop_SupportModel.Tag.ToString & " " & s1
        Catch ex As Exception

        End Try
        Try
            ' Below-subgrade driving pressure shows active when forced, otherwise zero when that
            ' option is set, otherwise normal. The first true flag wins.
            If S.Drive_ForceKaBelowSubgrade Then
                RibbonDrop_DR_BelowSub.SmallImages.SetImage(RibbonGroupState.Normal, RBTM_DR_Below_Ka.SmallImages.GetImage(RibbonGroupState.Normal))
                RibbonDrop_DR_BelowSub.LargeImages.SetImage(RibbonGroupState.Normal, RBTM_DR_Below_Ka.LargeImages.GetImage(RibbonGroupState.Normal))
                s1 = "Active"
                If LangNumber = 1 Then s1 = "Attiva"
            ElseIf S.Drive_Zero_BelowSubgrade Then
                RibbonDrop_DR_BelowSub.SmallImages.SetImage(RibbonGroupState.Normal, RBTM_DR_Below_Zero.SmallImages.GetImage(RibbonGroupState.Normal))
                RibbonDrop_DR_BelowSub.LargeImages.SetImage(RibbonGroupState.Normal, RBTM_DR_Below_Zero.LargeImages.GetImage(RibbonGroupState.Normal))
                s1 = "Zero"
                If LangNumber = 1 Then s1 = "Zero"
            Else
                RibbonDrop_DR_BelowSub.SmallImages.SetImage(RibbonGroupState.Normal, RBTM_DR_Below_Normal.SmallImages.GetImage(RibbonGroupState.Normal))
                RibbonDrop_DR_BelowSub.LargeImages.SetImage(RibbonGroupState.Normal, RBTM_DR_Below_Normal.LargeImages.GetImage(RibbonGroupState.Normal))
                s1 = "Normal"
                If LangNumber = 1 Then s1 = "Normale"
            End If
            ' The Tag is joined to the label without a space.
            RibbonDrop_DR_BelowSub.Text = RibbonDrop_DR_BelowSub.Tag & s1
        Catch ex As Exception

        End Try
        Try
            s1 = ""
            ' The cantilever label shows free-earth or fixed-earth. When neither flag is set, the
            ' label is the Tag and a space.
            If S.FreeEarth Then
                RibbonDropDown_Cantilever.SmallImages.SetImage(RibbonGroupState.Normal, RBTM_CANT_Free.SmallImages.GetImage(RibbonGroupState.Normal))
                RibbonDropDown_Cantilever.LargeImages.SetImage(RibbonGroupState.Normal, RBTM_CANT_Free.LargeImages.GetImage(RibbonGroupState.Normal))
                s1 = "Free-earth"
                If LangNumber = 1 Then s1 = "Free-earth"
            ElseIf S.FixedEarth Then
                RibbonDropDown_Cantilever.SmallImages.SetImage(RibbonGroupState.Normal, RBTM_CANT_Fixed.SmallImages.GetImage(RibbonGroupState.Normal))
                RibbonDropDown_Cantilever.LargeImages.SetImage(RibbonGroupState.Normal, RBTM_CANT_Fixed.LargeImages.GetImage(RibbonGroupState.Normal))
                s1 = "Fixed-earth"
                If LangNumber = 1 Then s1 = "Fixed-earth"
            End If
            RibbonDropDown_Cantilever.Text = RibbonDropDown_Cantilever.Tag.ToString & " " & s1
        Catch ex As Exception

        End Try
        ' These Paratie-related toggles are read straight from design-section flags. Only the
        ' directory copy flag is guarded.
        TOG_UseActualKaKPinParatie.Pressed = DS.UseActualKpEquationsInParatie
        TOG_AdjustKoWithFR.Pressed = DS.Auto_SoikKo_Paratie
        TOG_AllowSlaveTension.Pressed = DS.OptionNoTension
        Try
            CHK_Paratie_CopyToDirectory.Checked = DS.CopyParatieDirectory
        Catch ex As Exception

        End Try


        ' These EndInit calls match the BeginInit calls at the start, and the elevation boxes
        ' leave initialization mode only after all their values have been assigned.
        RTXT_SurfaceEL_EL.EndInit()
        RTXT_SurfaceEL_Center.EndInit()
        RTXT_SurfaceEL_R.EndInit()
        RTXT_SurfaceEL_EL.EndInit()
        RTXT_SurfaceEL_Center.EndInit()
        RTXT_SurfaceEL_R.EndInit()
        RTXT_Water_Center.EndInit()
        RTXT_Water_Left.EndInit()
        RTXT_Water_Right.EndInit()
        ' The 1:1 zoom toggle mirrors whether the design section's global plot uses equal X and Y
        ' scales.
        If DS.GlobalXY.SameScales Then
            TOG_Zoom1to1.Pressed = True
        Else
            TOG_Zoom1to1.Pressed = False
        End If

        ' The second-wall menu is enabled at the end in every path that gets this far.
        MNU_UseRightWall.Enabled = True

        Try
            ' The custom-line table menu is shown only in custom layer mode. Only in that mode is
            ' the toggle for the stored table corner pressed.
            DROP_CF_Table.Visible = DS.UseCustomLineMode
            If DS.UseCustomLineMode Then 'Custom layers ON
                Select Case DS.CustomSoilLineTablePosition
                    Case CUSTOM_LINE.TopLeft
                        TOG_CF_TAB_0.Pressed = True
                    Case CUSTOM_LINE.TopRight
                        TOG_CF_TAB_1.Pressed = True
                    Case CUSTOM_LINE.BottomLeft
                        TOG_CF_TAB_2.Pressed = True
                    Case CUSTOM_LINE.BottomRight
                        TOG_CF_TAB_3.Pressed = True
                End Select
            End If
        Catch ex As Exception

        End Try

        ' The result axis offset is assigned even when the custom axis elevation is off, but the
        ' box is shown only when it is on.
        NUM_ResultAxesZ.Value = DS.CustomAxisElevationDifference
        TOG_CustomResultAxisPos.Pressed = DS.UseCustomResultAxisElevation
        NUM_ResultAxesZ.Visible = DS.UseCustomResultAxisElevation
        GRB_BatchOptions.Visible = Show_BatchOptions
        ' The result tabs are checked last, using the same clamped stage index, while the busy
        ' flag is still raised.
        ExamineResultTabItems(DS, nS)
        ' The busy flag is lowered only after every control, including the result tabs, has been
        ' refreshed.
        MyTabsAreUpdatingNow = False
    End Sub

#End Region


End Class
