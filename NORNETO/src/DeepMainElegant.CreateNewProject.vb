' Resets the whole model to a one-section starting project and, unless told not to, opens it in a
' new tab of the main form. The method first sizes every per-section array to one element and
' fills it with defaults. It then rebuilds the wall, surfaces, stages, water, supports and
' materials in dependency order, and loads cost defaults from text files under ParentDirectory.
' When the unit system is 2 or higher, it overwrites the imperial geometry with a metric layout
' and regenerates stages and surface. Much of the state it resets is module-level (Borings,
' GeneralInfo, cost tables, load lists) and is shared with the rest of the form. Most steps sit in
' empty Try blocks, so a failing step is skipped silently and creation continues.
Imports Microsoft.VisualBasic.FileIO.FileSystem
#If USING_ELEGANT_UI = 1 Then
Imports Elegant.Ui
#End If
Imports System.Windows.Forms.DataVisualization
Imports System.Drawing.Drawing2D
Imports DEEPEX
Imports NORNETO.ModMain
Imports NORNETO.MOD_PARATIE_Manager
Imports NORNETO.MOD_SoilCodes
Imports NORNETO.FormCorrelations
Imports NORNETO.formCloud
Imports NORNETO.MOD_COST
Imports NORNETO.MOD_ProjectManagement
Imports NORNETO.MOD_Surcharges
Imports NORNETO.MOD_SoilNails
Imports NORNETO.MOD_MathStat
Imports System.Drawing.Imaging

Partial Public Class DeepMainElegant
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' DS is ByRef, so the caller's array is shrunk to one design section in place. When
    ''' SKIP_NEWmdiChild is True, only the data is reset and no tab, child form or list refresh is
    ''' created.
    ''' </summary>
    Private Sub CreateNewProject(ByRef DS() As DesignSection, ByVal SKIP_NEWmdiChild As Boolean, ByVal AllowCodeModeB As Boolean)
        Dim Unit As Integer
        Dim Com As String
        Dim i As Integer
        Dim k As Integer
        Dim UnitS As UnitConversion
        Dim MyDir2 As String
        Dim nt As Integer
        Dim Cur As MOD_COST.Currency

        ' The separator chosen here is only passed to the reader of the default cost options file,
        ' so older versions read comma-separated options.
        If MyVersion <= 5.14 Then Com = "," Else Com = "~"
        'Current set up

        ReDim Preserve DS(0)
        'Project settingss
        Unit = DS(0).ProjectInfo.UnitSystem
        ' The unit system of the existing section is kept across the reset; 0 is treated as 1.
        ' Because of this, Unit - 1 used below as an index into UnitConvert is never negative for
        ' a zero start.
        If Unit = 0 Then Unit = 1
        ResetProjectInfo(DS(0).MyInfo)
        DS(0).MyInfo.UnitSystem = Unit
        DS(0).UseCustomLineMode = False
        DS(0).OptionNoTension = True
        CustomUserGraphs = Nothing

        ' GeneralInfo receives a copy of the reset section info, so later calls that take
        ' GeneralInfo see the same unit system as DS(0).
        ResetProjectInfo(DS(0).ProjectInfo, Unit)
        ResetProjectInfo(DS(0).MyInfo, Unit)
        GeneralInfo = DS(0).MyInfo
        'Settings
        MOD_Reports.SetDefaultPrintReports(MyReports)
        SetNewUnitConversions(UnitConvert)
        DS(0).UseSoilBonds = True

        SetDefaultGlobal(DS(0).GlobalXY, DS(0).MyInfo)
        ' ProjectInfo is taken from MyInfo only after the default plot frame is built, so both
        ' records start identical.
        DS(0).ProjectInfo = DS(0).MyInfo
        DS(0).UseRightWall = False
        DS(0).UserDrivingSide = False
        DS(0).ProblemType = ProblemTypes.ESrm7
        DS(0).UseCustomResultAxisElevation = False
        DS(0).CustomAxisElevationDifference = 0.0
        'set graphical interface
        ReDim Preserve DS(0).SurfaceSettings(1)
        ReDim Preserve DS(0).WaterSettings(0)
        ReDim Preserve DS(0).LayerLineSettings(0)
        ' Surface style 0 draws black 2-pixel lines with cross markers; style 1 is a marker-less
        ' magenta line.
        DS(0).SurfaceSettings(0).MyPen = New System.Drawing.Pen(Drawing.Color.Black, 2)
        DS(0).SurfaceSettings(0).BackColor = Color.White
        DS(0).SurfaceSettings(0).ForeColor = Color.Black
        DS(0).SurfaceSettings(0).MarkSize = 5
        DS(0).SurfaceSettings(0).UseBackColor = True
        DS(0).SurfaceSettings(0).MarkStyle = DataVisualization.Charting.MarkerStyle.Cross

        DS(0).SurfaceSettings(1).BackColor = Color.White
        DS(0).SurfaceSettings(1).ForeColor = Color.Magenta
        DS(0).SurfaceSettings(1).MarkSize = 0
        DS(0).SurfaceSettings(1).UseBackColor = False
        DS(0).SurfaceSettings(1).MarkStyle = DataVisualization.Charting.MarkerStyle.None
        DS(0).SurfaceSettings(1).UseLine = True
        ' The pen is built from ForeColor, which must already be set; it therefore picks up
        ' Magenta, 4 pixels wide.
        DS(0).SurfaceSettings(1).MyPen = New Pen(DS(0).SurfaceSettings(1).ForeColor, 4)

        DS(0).WaterSettings(0).MyPen = New Pen(Drawing.Color.Blue, 2)
        DS(0).WaterSettings(0).BackColor = Color.White
        DS(0).WaterSettings(0).ForeColor = Color.Black
        DS(0).WaterSettings(0).MarkSize = 5
        DS(0).WaterSettings(0).UseBackColor = True
        DS(0).WaterSettings(0).MarkStyle = DataVisualization.Charting.MarkerStyle.Cross

        DS(0).LayerLineSettings(0).MyPen = New Pen(Drawing.Color.LightGray, 1)

        ' Layer boundaries are drawn as thin dashed light-gray lines, so they read as secondary to
        ' the ground surface.
        DS(0).LayerLineSettings(0).MyPen.DashStyle = Drawing2D.DashStyle.Dash
        DS(0).LayerLineSettings(0).BackColor = Color.White
        DS(0).LayerLineSettings(0).ForeColor = Color.Black
        DS(0).LayerLineSettings(0).MarkSize = 5
        DS(0).LayerLineSettings(0).UseBackColor = True
        DS(0).LayerLineSettings(0).MarkStyle = DataVisualization.Charting.MarkerStyle.Cross

        DS(0).UseActualKpEquationsInParatie = False
        DS(0).ControlESP = False
        DS(0).UseLoadCombination = False
        DS(0).LoadCombinationIndex = -1
        DS(0).PARATIE_Iterations = 40
        DS(0).DoNotPerformStructuralDesign = False
        DS(0).ExamineHighSeismicReinfRequire = False
        DS(0).IncludeInReport = True
        'Reset Everything Else
        Try
            ' Setting these arrays to Nothing discards the old project's entries; the SetDefault
            ' calls further down rebuild the ones a new project starts with.
            DS(0).Supports = Nothing
        Catch ex As Exception
        End Try
        Try
            DS(0).SoilNails = Nothing
        Catch ex As Exception
        End Try
        Try
            DS(0).WallElements = Nothing
        Catch ex As Exception
        End Try
        Try
            DS(0).PorePressureLines = Nothing
            DS(0).LayerLines = Nothing
        Catch ex As Exception
        End Try

        Try
            CPTlogs = Nothing
        Catch ex As Exception
        End Try
        Try
            DS(0).SoilReinforcements = Nothing
        Catch ex As Exception
        End Try
        Try
            DS(0).MSEwalls = Nothing


        Catch ex As Exception
        End Try
        ' Default materials are set for the kept unit system before the per-section material
        ' change list is cleared.
        SetDefaultMaterials(Unit)

        Try
            DS(0).MAT_Changes = Nothing
        Catch ex As Exception
        End Try
        Reset_PileSettings(DS(0).ProjectInfo.UnitSystem)

        ResetSoils(GeneralInfo)
        ModBorings.ResetBorings()

        ' Boring 1 is the boring the section points at through BoringIndex; the metric branch
        ' later moves it to X = -20.
        Borings(1).X = 50
        SetUpUSrebars(GeneralInfo.UnitSystem)
        SetUpMETRICrebars(Rebars, GeneralInfo.UnitSystem)

        Try
            MOD_Wales.SetDefaultWales(WaleSections)
        Catch ex As Exception
        End Try

        'Setup codes
        SetUpDesignCodes()
        Try
            Set_DefaultSoilCodes(SoilCodes)
        Catch ex As Exception
        End Try
        Try
            Reset_SoilCode(UserSoilCodes)
        Catch ex As Exception
        End Try
        Set_SteelDesign_Codes(SteelCodes)

        ' The wall arrays are cut to one slot each, so SetUpDefaultWall and Set_Default_RTwall
        ' have index 0 to fill.
        ReDim Preserve DS(0).MyWall(0)
        ReDim Preserve DS(0).MyWallIndex(0) : ReDim Preserve DS(0).MyRT_WallIndex(0) : ReDim Preserve DS(0).UseRT_Wall(0)
        ReDim Preserve DS(0).RT_Wal(0)
        'reset surfaces
        ReDim Preserve DS(0).Surfaces(0)
        ' Px and Pz are cut to one point together; the metric shift below indexes Pz by Px's
        ' bound, so both must stay the same length.
        ReDim Preserve DS(0).Surfaces(0).Px(0)
        ReDim Preserve DS(0).Surfaces(0).Pz(0)
        ReDim Preserve DS(0).DEEP_RED(0)

        Try
            DS(0).StagesR = Nothing
        Catch ex As Exception
        End Try
        'copy default wall
        SetUpDefaultWall(DS(0).MyWall(0), GeneralInfo, 0)
        ' The retaining-wall defaults are derived from MyWall(0), so the wall must be set up
        ' first.
        Set_Default_RTwall(DS(0).RT_Wal(0), DS(0).MyWall(0), DS(0).ProjectInfo)
        'Update surface
        DetermineSurface(DS(0).Surfaces(0), True, DS(0).MyWall(0), DS(0).GlobalXY, DS(0).MyInfo, Borings)
        ' Layers are computed over the whole Surfaces array only after surface 0 has been rebuilt
        ' from the new wall and borings.
        DetermineLayers(DS(0).Surfaces, True, DS(0).MyWall(0), DS(0).GlobalXY, DS(0).MyInfo, Borings)

        'Update Stages
        SetUpDefaultStages(DS(0).Stages, DS(0).Nstages, DS(0))

        ' Water must hold one entry before ResetWater fills it; supports follow the stages because
        ' they are sized from Nstages.
        ReDim Preserve DS(0).Water(0)
        ResetWater(DS(0).Water, DS(0), GeneralInfo)
        SetDefaultSupports(DS(0).Supports, DS(0).Nstages, DS(0))
        'Add materials
        SetDefaultTiebacks(GeneralInfo)
        SetDefaultSoilreinforcement(GeneralInfo, DS(0))
        SetDefaultStruts(GeneralInfo)
        SetDefaultSlabs(GeneralInfo)
        SetDefaultConcreteLagging(ConcreteLaggingSections, GeneralInfo)
        SetDefaultTimberLagging(TimberLaggingSections, GeneralInfo)
        SetDefaultSurcharges(DS(0))
        SetDefaultLineLoads(DS(0))
        CreateDefaultBearingPlates(GeneralInfo)
        'initialize reinforcemente top
        Try
            DS(0).SoilReinforcements = Nothing
        Catch ex As Exception
        End Try
        ' ReDim without Preserve drops any earlier slope-search entries and leaves one fresh slot
        ' for the defaults.
        ReDim DS(0).SlopeSR(0)
        DefaultSlopeSearch(DS(0).SlopeSR(0), DS(0))
        Try
            Footings = Nothing
        Catch ex As Exception
        End Try

        Try
            DS(0).MomentLoads = Nothing
        Catch ex As Exception
        End Try
        Reset_RedesignParameters(DS(0).DEEP_RED(0), DS(0).MyInfo)
        DS(0).BoringIndex = 1
        Try
            Buildings = Nothing
        Catch ex As Exception
        End Try
        Try
            SurchargeGrids = Nothing
        Catch ex As Exception
        End Try

        Try
            DS(0).PrescribedLoads = Nothing
        Catch ex As Exception
        End Try
        Try
            DS(0).Surcharges = Nothing
        Catch ex As Exception
        End Try
        Try
            DS(0).LineLoads = Nothing
        Catch ex As Exception
        End Try
        Try
            ReDim Preserve WallSections(0)
            WallSections = Nothing
        Catch ex As Exception
        End Try
        Try
            ReDim RT_WallSections(0)
        Catch ex As Exception
        End Try

        'Find conversion factor
        Try
            ' Any failure here is swallowed, and UnitS keeps its previous value; the cost
            ' conversion further down builds its own converter.
            UnitS = DetermineUnitConvertor(UnitConvert(0), UnitConvert(Unit - 1))
        Catch ex As Exception
        End Try
        ResetProjectInfo(GeneralInfo, Unit)
        'Settings
        SetDefaultConcreteCodes()
        SetDefault_HelicalAnchors(HelicalAnchors, Unit)
        Try
            ' The cost files are read from TXTdata under ParentDirectory. A read error is shown to
            ' the user, but project creation still goes on.
            MyDir2 = ParentDirectory + "TXTdata\DEFAULT_COST_OPTIONS.txt"
            MOD_COST.Open_Default_GeneralOPTIONS(DEEP_COST(0), MyDir2, Com)
        Catch ex As Exception
            MessageBox.Show(ex.ToString, "DEEP ERROR: COULD NOT OPEN DEFAULT COST OPTIONS DATABASE", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        nt = 1
        ' Since Unit is already at least 1 for zero or positive input, nt normally equals Unit.
        ' Example: Unit 2 gives nt = 2, and the cost table is loaded for that system.
        If Unit > 0 Then nt = Unit

        Try
            MyDir2 = ParentDirectory + "TXTdata\GEN_COST_TABLE_SHORT.csv"
            MOD_COST.Open_Default_GeneralCost(DEEP_COST(0), MyDir2, Cur, nt)
        Catch ex As Exception
            MessageBox.Show(ex.ToString, "DEEP ERROR: COULD NOT OPEN DEFAULT COST DATABASE", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
        ' Cost data is converted only when the table's unit index differs from GeneralInfo's
        ' system, which was reset to Unit just above.
        If nt <> GeneralInfo.UnitSystem Then
            UnitS = DetermineUnitConvertor(UnitConvert(nt), UnitConvert(GeneralInfo.UnitSystem - 1))
            ModifyUnits_Cost_Data(DEEP_COST(0), True, UnitS, GeneralInfo.UnitSystem)
        End If

        Try
            ' Stage dates are set from DS(0).Stages together with the module-level
            ' DesignSections(0), which is a separate reference from DS unless the caller passed
            ' that same array.
            Set_Default_Dates(DS(0).Stages, DesignSections(0))
        Catch ex As Exception
            MessageBox.Show(ex.ToString)
        End Try
        Try
            SetDefaultExpenses()
        Catch ex As Exception
        End Try
        Try
            SetDefaultConstructionTeam(DEEP_COST(0), TEAM, DS(0).ProjectInfo, DS(0))
        Catch ex As Exception
        End Try
        Try
            Buildings = Nothing
        Catch ex As Exception
        End Try
        Try
            PointLoads = Nothing
        Catch ex As Exception
        End Try
        Try
            UPDATE_CHK_UseWALL(DS(0).MyWall)
        Catch ex As Exception
        End Try

        Try
            ' Unit 2 or higher selects the metric branch. The section infos are reset to that
            ' system, and MyInfo is copied back from ProjectInfo so both match.
            If Unit >= 2 Then
                UnitS = DetermineUnitConvertor(UnitConvert(0), UnitConvert(Unit - 1))
                DS(0).ProjectInfo.UnitSystem = Unit
                DS(0).MyInfo.UnitSystem = Unit

                ResetProjectInfo(DS(0).ProjectInfo, Unit)

                DS(0).MyInfo = DS(0).ProjectInfo

            End If
        Catch ex As Exception

        End Try


        Try
            ' 0.5 is the default for imperial projects; the metric branch replaces it with 0.2.
            DS(0).MyWall(0).DELTA = 0.5
            If Unit >= 2 Then
                DS(0).GlobalXY.Ytitle = "Z" + ControlChars.NewLine + "(m)"
                DS(0).GlobalXY.Xtitle = "X (m)"
                DS(0).MyWall(0).Top = 0
                ' The first stage's left and right ground profiles are flattened to elevation 0.
                For k = 0 To DS(0).Stages(0).SurfaceL.GetUpperBound(0)
                    DS(0).Stages(0).SurfaceL(k).Y = 0
                Next

                For k = 0 To DS(0).Stages(0).SurfaceR.GetUpperBound(0)
                    DS(0).Stages(0).SurfaceR(k).Y = 0
                Next

                ' Every surface is shifted so the first point of surface 0 lands at elevation 0.
                ' Example: with Pz(0) = 100, a point at 95 becomes -5. nt is reused as the loop
                ' counter here; its cost-unit value is no longer needed.
                Dim ZrefSurface As Double = DS(0).Surfaces(0).Pz(0)
                For k = 0 To DS(0).Surfaces.GetUpperBound(0)

                    For nt = 0 To DS(0).Surfaces(k).Px.GetUpperBound(0)
                        DS(0).Surfaces(k).Pz(nt) += -ZrefSurface
                    Next
                Next


                DS(0).MyWall(0).WallType = WallTypes.Concrete
                DS(0).MyWall(0).L = 15
                DS(0).MyWall(0).W = 0.5
                DS(0).MyWall(0).S = 1.0
                DS(0).MyWall(0).Sact = 1.0
                DS(0).MyWall(0).Spass = 1.0
                DS(0).MyWall(0).DELTA = 0.2
                DS(0).MyWall(0).Diaphragm(0).Bf = 100
                DS(0).MyWall(0).Diaphragm(0).Bw = 100
                DS(0).MyWall(0).Diaphragm(0).D = 50
                ' Section area and moment of inertia are those of a rectangle, Bf × D and Bf × D³
                ' / 12. With Bf = 100 and D = 50, this gives A = 5000 and Ixx ≈ 1,041,666.7.
                DS(0).MyWall(0).Diaphragm(0).A = DS(0).MyWall(0).Diaphragm(0).Bf * DS(0).MyWall(0).Diaphragm(0).D
                DS(0).MyWall(0).Diaphragm(0).Ixx = DS(0).MyWall(0).Diaphragm(0).Bf * DS(0).MyWall(0).Diaphragm(0).D ^ 3 / 12
                DS(0).Stages(0).SurfaceL(0).X = -25

                ' The right profile runs from X = 0.5 out to 25 and the left starts at -25,
                ' matching the ±25 extents set next.
                DS(0).Stages(0).SurfaceR(DS(0).Stages(0).SurfaceR.GetUpperBound(0)).X = 25
                DS(0).Stages(0).SurfaceR(0).X = 0.5
                DS(0).ProjectInfo.Right = 25
                DS(0).ProjectInfo.Left = -25
                DS(0).ProjectInfo.Top = 10
                DS(0).ProjectInfo.Bottom = -30
                ' MyInfo is recopied after the extents change, so both info records describe the
                ' same metric frame.
                DS(0).MyInfo = DS(0).ProjectInfo
                ' The water level is put at -5 both outside and inside the excavation.
                DS(0).Water(0).Z(0) = -5
                DS(0).Water(0).Zexc(0) = -5
                Borings(1).Z = 0
                Borings(1).X = -20
                Borings(1).Y = 0
                ' Both listed elevations of boring 1 are set to 0, matching the ground surface
                ' that was just moved to 0.
                Borings(1).EL(0) = 0
                Borings(1).EL(1) = 0


            Else
                DS(0).GlobalXY.Ytitle = "Z" + ControlChars.NewLine + "(ft)"
                DS(0).GlobalXY.Xtitle = "X (ft)"
            End If

            ' The plot frame is rebuilt from defaults, then its axis limits are forced to the
            ' project extents. For metric this gives X from -25 to 25 and Z from -30 to 10.
            SetDefaultGlobal(DS(0).GlobalXY, DS(0).MyInfo)
            DS(0).GlobalXY.Xmax = DS(0).ProjectInfo.Right
            DS(0).GlobalXY.Xmin = DS(0).ProjectInfo.Left
            DS(0).GlobalXY.Ymax = DS(0).ProjectInfo.Top
            DS(0).GlobalXY.Ymin = DS(0).ProjectInfo.Bottom
            DS(0).GlobalXY.UseMinorTickY = True
            DS(0).GlobalXY.UseMinorTickX = True
            ' For integer Unit this matches the metric test above. Stages and surface 0 are
            ' regenerated so they reflect the new wall, borings and extents.
            If Unit > 1 Then
                SetUpDefaultStages(DS(0).Stages, DS(0).Nstages, DS(0))
                DetermineSurface(DS(0).Surfaces(0), True, DS(0).MyWall(0), DS(0).GlobalXY, DS(0).MyInfo, Borings)
            End If
        Catch ex As Exception
        End Try
        Try
            ' WallSections, cleared earlier, is refilled here from the global design sections
            ' together with RT_WallSections.
            DesignSections_WallsToWallSections(DesignSections, WallSections, RT_WallSections)
        Catch ex As Exception
        End Try
        ' The redesign parameters are reset a second time so they are based on MyInfo after the
        ' metric changes.
        Reset_RedesignParameters(DS(0).DEEP_RED(0), DS(0).MyInfo)
        'reset soil changes
        Try
            DS(0).Soil_Changes = Nothing
        Catch ex As Exception
        End Try
        'Update 3D
        Try
            SetDefault3D(DS(0))
        Catch ex As Exception
        End Try

        Try
            UniformAreaSurcharges = Nothing
        Catch ex As Exception
        End Try
        Try
            PointLoads = Nothing
        Catch ex As Exception
        End Try
        Try
            Vehicles = Nothing
        Catch ex As Exception
        End Try


        ' All three info records are reset once more to Unit, so that any change made by the
        ' default routines above does not leave them on a different system.
        GeneralInfo.UnitSystem = Unit
        ResetProjectInfo(GeneralInfo, Unit)
        ResetProjectInfo(DS(0).ProjectInfo, Unit)
        ResetProjectInfo(DS(0).MyInfo, Unit)

        Try
            OpenDefaultCompany(DS, False)
        Catch ex As Exception
        End Try

        Try
            SetUpUSrebars(Unit)
            SetUpMETRICrebars(Rebars, GeneralInfo.UnitSystem)
        Catch ex As Exception
        End Try
        Try
            ' A negative language number is clamped to 0 before the warnings are built.
            SetStandardWarnings(StandardWarnings, GeneralInfo.UnitSystem, UnitConvert, Math.Max(LangNumber, 0))
        Catch ex As Exception
        End Try
        'reset slurry trehnch
        ReDim Preserve SLcomb(0)
        ' i is never assigned in this method, so it is 0 and addresses the single slot left by the
        ' ReDim.
        SLcomb(i) = New SlurryCombination
        SLcomb(i).ResetSlurryCombination(SLcomb(i), DS(0), 0)

        ' This name becomes the caption of the new tab below.
        DS(0).Name = "Base model"
        If Not SKIP_NEWmdiChild Then
            'Set to main
            nDesignSection = 0
            ' The child form is tied to design section 0 through the index set just above.
            Dim newMDIChild As New FormMainNew(nDesignSection)
            Try
                Dim newtab1 As New TabPage(DS(nDesignSection).Name)
                newtab1.Controls.Add(newMDIChild)
                newMDIChild.Dock = DockStyle.Fill
                TabControlDesignSection.TabPages.Add(newtab1)
                TabControlDesignSection.SelectTab(newtab1)
                DesignSections(nDesignSection).TabContainer = newtab1
                ' tabFormHash maps the tab page to its child form, so the form can be found from
                ' the selected tab.
                tabFormHash.Add(newtab1, newMDIChild)


            Catch ex As Exception
                MessageBox.Show(ex.ToString, "Error!", MessageBoxButtons.OK, MessageBoxIcon.Error)
            End Try

            Try
                ' The load combinations are cleared before the combo box is rebuilt from them
                ' further down.
                LoadCombinations = Nothing
            Catch ex As Exception
            End Try
            'Reset basic arrays
            Try
                OpenDefaultCompany(DesignSections, False)
            Catch ex As Exception
            End Try

            Try
                ' Code-mode settings are pushed only when exactly one design section exists and
                ' code mode is on.
                If DesignSections.GetUpperBound(0) = 0 Then
                    If UseCodeMode = True Then
                        GeneralCodeModes(0).PassCodeSettings(DesignSections, True, GeneralCodeModes(CodeModeIndex))
                    End If
                End If
            Catch ex As Exception

            End Try

            Try
                ' Forces a repaint of the main form before the lists and tree are refreshed.
                Me.Update()
            Catch ex As Exception
            End Try

            Try
                UpdateLoadCombList(LoadCombinations, CBX_LoadCombs)
            Catch ex As Exception
            End Try

            Try
                Update_DesignSectionElegant(LST_Sections, listDesignSections, DS)
            Catch ex As Exception
            End Try
            Try
                ' The GUI is refreshed from the section's first stage, which the default stage
                ' setup created.
                UpdateNewGUIdesignSection(DS(0), DS(0).Stages(0))
            Catch ex As Exception
            End Try
            Try
                ' The project tree is redrawn last, after every list it reflects has been reset.
                Update_TreeALL(TREE_ALL, True, -1, True)
            Catch ex As Exception
            End Try
        End If
    End Sub

End Class
