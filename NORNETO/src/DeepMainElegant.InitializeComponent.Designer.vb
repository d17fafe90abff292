Partial Public Class DeepMainElegant

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim TreeNode1 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Steel")
        Dim TreeNode2 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Concrete")
        Dim TreeNode3 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Rebar steel")
        Dim TreeNode4 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("User materials")
        Dim TreeNode5 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Timber")
        Dim TreeNode6 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Tiebacks", 6, 6)
        Dim TreeNode7 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Struts", 8, 8)
        Dim TreeNode8 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Deadmen", 7, 7)
        Dim TreeNode9 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Helical anchors")
        Dim TreeNode10 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Wales", 9, 9)
        Dim TreeNode11 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Timber lagging", 0, 0)
        Dim TreeNode12 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Concrete lagging", 0, 0)
        Dim TreeNode13 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Area surcharges")
        Dim TreeNode14 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Point loads")
        Dim TreeNode15 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Vehicles")
        Dim TreeNode16 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Surcharge grids")
        Dim TreeNode17 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Nodes")
        Dim TreeNode18 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Extra nodes")
        Dim TreeNode19 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Perimeters")
        Dim TreeNode20 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Surfaces")
        Dim TreeNode21 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Wall perimeters")
        Dim TreeNode22 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Wale segments")
        Dim TreeNode23 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Anchors")
        Dim TreeNode24 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Struts")
        Dim TreeNode25 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Slabs")
        Dim TreeNode26 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Design sections", 5, 5)
        Dim TreeNode27 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Soils")
        Dim TreeNode28 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Borings")
        Dim TreeNode29 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Materials", New System.Windows.Forms.TreeNode() {TreeNode1, TreeNode2, TreeNode3, TreeNode4, TreeNode5})
        Dim TreeNode30 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Wall sections")
        Dim TreeNode31 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Supports", New System.Windows.Forms.TreeNode() {TreeNode6, TreeNode7, TreeNode8, TreeNode9, TreeNode10, TreeNode11, TreeNode12})
        Dim TreeNode32 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Footings", 10, 10)
        Dim TreeNode33 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Buildings", 11, 11)
        Dim TreeNode34 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("Surcharges", New System.Windows.Forms.TreeNode() {TreeNode13, TreeNode14, TreeNode15, TreeNode16})
        Dim TreeNode35 As System.Windows.Forms.TreeNode = New System.Windows.Forms.TreeNode("3D items", New System.Windows.Forms.TreeNode() {TreeNode17, TreeNode18, TreeNode19, TreeNode20, TreeNode21, TreeNode22, TreeNode23, TreeNode24, TreeNode25})
        Me.components = New System.ComponentModel.Container()
        Me.Ribbon1 = New Elegant.Ui.Ribbon()
        Me.RibbonTabPage6 = New Elegant.Ui.RibbonTabPage()
        Me.RibbonTabPage1 = New Elegant.Ui.RibbonTabPage()
        Me.panelInfo = New Elegant.Ui.RibbonGroup()
        Me.RibbonTabPage2 = New Elegant.Ui.RibbonTabPage()
        Me.RibbonTabPage3 = New Elegant.Ui.RibbonTabPage()
        Me.RibbonTabPage4 = New Elegant.Ui.RibbonTabPage()
        Me.RibbonTabPage5 = New Elegant.Ui.RibbonTabPage()
        Me.formFrameSkinner = New Elegant.Ui.FormFrameSkinner(Me.components)
        Me.RibbonGroupPanel19 = New Elegant.Ui.RibbonGroup()
        Me.panelLocale = New Elegant.Ui.RibbonGroup()
        Me.RibbonGroupPanel32 = New Elegant.Ui.RibbonGroup()
        Me.RibbonGroupPanel1 = New Elegant.Ui.RibbonGroup()
        Me.RibbonTabPage7 = New Elegant.Ui.RibbonTabPage()
        Me.RibbonTabPage8 = New Elegant.Ui.RibbonTabPage()
        Me.RibbonTabPage9 = New Elegant.Ui.RibbonTabPage()
        Me.RibbonTabPage10 = New Elegant.Ui.RibbonTabPage()
        Me.RibbonTabPage11 = New Elegant.Ui.RibbonTabPage()
        Me.RibbonTabPage12 = New Elegant.Ui.RibbonTabPage()
        Me.RibbonTabPage13 = New Elegant.Ui.RibbonTabPage()
        Me.btnProjectInfo = New Elegant.Ui.Button()
        Me.BTN_MoveModel = New Elegant.Ui.Button()
        Me.btnDesignSectionInfo = New Elegant.Ui.Button()
        Me.Separator1 = New Elegant.Ui.Separator()
        Me.listDesignSections = New Elegant.Ui.ComboBox()
        Me.btnEditSection = New Elegant.Ui.Button()
        Me.RibbonGroup_ACT = New Elegant.Ui.RibbonGroup()
        Me.RibbonGroup7 = New Elegant.Ui.RibbonGroup()
        Me.btnDesignSectionView = New Elegant.Ui.Button()
        Me.btnDesignSectionAdd = New Elegant.Ui.Button()
        Me.btnDeleteSection = New Elegant.Ui.Button()
        Me.RibbonGroup8 = New Elegant.Ui.RibbonGroup()
        Me.RibbonGroup9 = New Elegant.Ui.RibbonGroup()
        Me.RibbonGroup10 = New Elegant.Ui.RibbonGroup()
        Me.RibbonGroup11 = New Elegant.Ui.RibbonGroup()
        Me.RibbonGroup12 = New Elegant.Ui.RibbonGroup()
        Me.RibbonGroup13 = New Elegant.Ui.RibbonGroup()
        Me.Label18 = New Elegant.Ui.Label()
        Me.RBTN_Wizard = New Elegant.Ui.Button()
        Me.RBTN_Wizard3D = New Elegant.Ui.Button()
        Me.btnSettings = New Elegant.Ui.Button()
        Me.RBTN_Activate = New Elegant.Ui.Button()
        Me.Button1 = New Elegant.Ui.Button()
        Me.RibbonGroupPanel7 = New Elegant.Ui.RibbonGroup()
        Me.RibbonGroupPanel17 = New Elegant.Ui.RibbonGroup()
        Me.RibbonGroup16 = New Elegant.Ui.RibbonGroup()
        Me.RibbonGroupPanel16 = New Elegant.Ui.RibbonGroup()
        Me.RibbonGroupPanel18 = New Elegant.Ui.RibbonGroup()
        Me.RibbonGroupPanel25 = New Elegant.Ui.RibbonGroup()
        Me.btnSoilTypes = New Elegant.Ui.Button()
        Me.btnBorings = New Elegant.Ui.Button()
        Me.btnWalls = New Elegant.Ui.Button()
        Me.btnAnchors = New Elegant.Ui.Button()
        Me.btnSlabs = New Elegant.Ui.Button()
        Me.btnStruts = New Elegant.Ui.Button()
        Me.RBTN_StatisticalSoilParam = New Elegant.Ui.Button()
        Me.RibbonGroupPanel22 = New Elegant.Ui.RibbonGroup()
        Me.btnToolSurcharge = New Elegant.Ui.ToggleButton()
        Me.btnAddWallSurcharge = New Elegant.Ui.ToggleButton()
        Me.BTN_PrescribedConditions = New Elegant.Ui.ToggleButton()
        Me.btnToolPointLoad = New Elegant.Ui.ToggleButton()
        Me.btnAddWallLineLoad = New Elegant.Ui.ToggleButton()
        Me.RibbonGroupPanel20 = New Elegant.Ui.RibbonGroup()
        Me.RibbonGroup_SupportsTable = New Elegant.Ui.RibbonGroup()
        Me.RibbonGroupPanel21 = New Elegant.Ui.RibbonGroup()
        Me.Separator2 = New Elegant.Ui.Separator()
        Me.RBTM_LineLoads_Table = New Elegant.Ui.Button()
        Me.RBTN_StripLoads_Table = New Elegant.Ui.Button()
        Me.btnToolAddBldg = New Elegant.Ui.ToggleButton()
        Me.btnToolAddFooting = New Elegant.Ui.ToggleButton()
        Me.RBTN_FootingTable = New Elegant.Ui.Button()
        Me.btnAddTieback = New Elegant.Ui.ToggleButton()
        Me.btnAddRaker = New Elegant.Ui.ToggleButton()
        Me.btnAddFixity = New Elegant.Ui.ToggleButton()
        Me.btnAddStrut = New Elegant.Ui.ToggleButton()
        Me.btnAddSlab = New Elegant.Ui.ToggleButton()
        Me.btnAddSpring = New Elegant.Ui.ToggleButton()
        Me.RBTN_SupportsTable = New Elegant.Ui.Button()
        Me.Separator3 = New Elegant.Ui.Separator()
        Me.CHK_UseSoilBond = New Elegant.Ui.CheckBox()
        Me.RDROP_AutoTB = New Elegant.Ui.DropDown()
        Me.RibbonGroupPanel_EQ1 = New Elegant.Ui.RibbonGroup()
        Me.CHK_UseSeismic = New Elegant.Ui.CheckBox()
        Me.RibbonGroupPanel_EQ2 = New Elegant.Ui.RibbonGroup()
        Me.RibbonGroupPanel_EQ3 = New Elegant.Ui.RibbonGroup()
        Me.RibbonGroupPanel_EQ4 = New Elegant.Ui.RibbonGroup()
        Me.RBTN_ElasticLoadOoptions = New Elegant.Ui.Button()
        Me.Label4 = New Elegant.Ui.Label()
        Me.Label7 = New Elegant.Ui.Label()
        Me.Label5 = New Elegant.Ui.Label()
        Me.Label6 = New Elegant.Ui.Label()
        Me.RibbonDrop_EQ_Method = New Elegant.Ui.DropDown()
        Me.RibbonButton6 = New Elegant.Ui.ToggleButton()
        Me.CHK_EQ_FromHexc = New Elegant.Ui.CheckBox()
        Me.RTXT_EQ_B = New Elegant.Ui.TextBox()
        Me.RBTN_EQ_PAR_Water = New Elegant.Ui.DropDown()
        Me.RBTN_EQ_EditParatie = New Elegant.Ui.Button()
        Me.RibbonGroup28 = New Elegant.Ui.RibbonGroup()
        Me.RibbonGroup29 = New Elegant.Ui.RibbonGroup()
        Me.RibbonGroup30 = New Elegant.Ui.RibbonGroup()
        Me.RibbonGroupPanel_WallFriction = New Elegant.Ui.RibbonGroup()
        Me.RibbonGroup_Conventional_Methods = New Elegant.Ui.RibbonGroup()
        Me.RibbonGroupPanel24 = New Elegant.Ui.RibbonGroup()
        Me.TXT_DeltaZ = New Elegant.Ui.TextBox()
        Me.RibbonDrop_SCODE = New Elegant.Ui.DropDown()
        Me.LabelDummy6 = New Elegant.Ui.Label()
        Me.Label10 = New Elegant.Ui.Label()
        Me.Label15 = New Elegant.Ui.Label()
        Me.Separator5 = New Elegant.Ui.Separator()
        Me.RibbonDrop_Wall1_D = New Elegant.Ui.DropDown()
        Me.RibbonDrop_Drive_FrictionMode = New Elegant.Ui.DropDown()
        Me.RibbonDrop_RES_FrictionMode = New Elegant.Ui.DropDown()
        Me.RTXT_Wall1_D = New Elegant.Ui.TextBox()
        Me.Separator4 = New Elegant.Ui.Separator()
        Me.RibbonDrop_Wall2_D = New Elegant.Ui.DropDown()
        Me.RibbonDrop_Drive_FrictionMode2 = New Elegant.Ui.DropDown()
        Me.RibbonDrop_RES_FrictionMode2 = New Elegant.Ui.DropDown()
        Me.RTXT_Wall2_D = New Elegant.Ui.TextBox()
        Me.RibbonDrop_SupportModel = New Elegant.Ui.DropDown()
        Me.RibbonDropDown_Cantilever = New Elegant.Ui.DropDown()
        Me.RibbonDrop_DR_BelowSub = New Elegant.Ui.DropDown()
        Me.RBTN_StageMethods = New Elegant.Ui.Button()
        Me.RibbonGroup_Results_Stability = New Elegant.Ui.RibbonGroup()
        Me.RBTN_Results_WallFS = New Elegant.Ui.ToggleButton()
        Me.RBTN_Results_Global = New Elegant.Ui.ToggleButton()
        Me.RBTN_Results_GlobalContours = New Elegant.Ui.ToggleButton()
        Me.RBTN_Results_GlobalSlices = New Elegant.Ui.ToggleButton()
        Me.RBTN_Results_Moment = New Elegant.Ui.RibbonGroup()
        Me.RBTN_Results_WallM = New Elegant.Ui.ToggleButton()
        Me.RBTN_Results_Shear = New Elegant.Ui.ToggleButton()
        Me.RBTN_Results_Displacement = New Elegant.Ui.ToggleButton()
        Me.RBTN_Results_SupportR = New Elegant.Ui.ToggleButton()
        Me.RibbonGroup36 = New Elegant.Ui.RibbonGroup()
        Me.RBTN_Results_Sht_Wall = New Elegant.Ui.ToggleButton()
        Me.RBTN_Results_Svt_Wall = New Elegant.Ui.ToggleButton()
        Me.RBTN_Results_Sve_Wall = New Elegant.Ui.ToggleButton()
        Me.RBTN_Results_q = New Elegant.Ui.ToggleButton()
        Me.RBTN_Results_EQ = New Elegant.Ui.ToggleButton()
        Me.RBTN_Results_Uwall = New Elegant.Ui.ToggleButton()
        Me.RibbonGroup_Results_SoilMass = New Elegant.Ui.RibbonGroup()
        Me.RBTN_Results_Ucontours = New Elegant.Ui.ToggleButton()
        Me.RBTN_Results_Whead = New Elegant.Ui.ToggleButton()
        Me.RBTN_Results_WaterGrid = New Elegant.Ui.ToggleButton()
        Me.RBTN_Results_UpliftFS = New Elegant.Ui.ToggleButton()
        Me.RBTN_Results_SVTcontours = New Elegant.Ui.ToggleButton()
        Me.RBTN_Results_SveContours = New Elegant.Ui.ToggleButton()
        Me.RibbonGroup38 = New Elegant.Ui.RibbonGroup()
        Me.RBTN_Results_ShowMinMax = New Elegant.Ui.ToggleButton()
        Me.RBTN_Results_Envelope = New Elegant.Ui.ToggleButton()
        Me.RibbonGroup39 = New Elegant.Ui.RibbonGroup()
        Me.RibbonButtonCloughDxHexc = New Elegant.Ui.Button()
        Me.RibbonButtonCloughDx = New Elegant.Ui.Button()
        Me.RibbonGroup40 = New Elegant.Ui.RibbonGroup()
        Me.RibbonButtonCostVsStage = New Elegant.Ui.Button()
        Me.RibbonButtonExcavationCost = New Elegant.Ui.Button()
        Me.RibbonButtonSupportCost = New Elegant.Ui.Button()
        Me.RibbonButtonCostVsTime = New Elegant.Ui.Button()
        Me.RibbonButtonWallCost = New Elegant.Ui.Button()
        Me.RibbonButtonDewateringCost = New Elegant.Ui.Button()
        Me.RibbonGroup41 = New Elegant.Ui.RibbonGroup()
        Me.RibbonButtonDisplHorizontal = New Elegant.Ui.Button()
        Me.RibbonButtonDisplVertical = New Elegant.Ui.Button()
        Me.RibbonGroup42 = New Elegant.Ui.RibbonGroup()
        Me.RibbonButtonForcesMoments = New Elegant.Ui.Button()
        Me.RibbonButtonForcesShear = New Elegant.Ui.Button()
        Me.RibbonButtonForcesAll = New Elegant.Ui.Button()
        Me.RibbonGroup43 = New Elegant.Ui.RibbonGroup()
        Me.RibbonButtonPressureSoil = New Elegant.Ui.Button()
        Me.RibbonButtonPressureSurcharge = New Elegant.Ui.Button()
        Me.RibbonButtonPressureTotal = New Elegant.Ui.Button()
        Me.RibbonButtonPressureWater = New Elegant.Ui.Button()
        Me.RibbonButtonPressureSeismic = New Elegant.Ui.Button()
        Me.RibbonButtonPressureAll = New Elegant.Ui.Button()
        Me.RibbonGroup44 = New Elegant.Ui.RibbonGroup()
        Me.RibbonGroup45 = New Elegant.Ui.RibbonGroup()
        Me.RBTN_ShowWarnings = New Elegant.Ui.Button()
        Me.RBTN_ShowSummaryALL = New Elegant.Ui.Button()
        Me.RBTN_ShowSummary = New Elegant.Ui.Button()
        Me.RibbonGroup46 = New Elegant.Ui.RibbonGroup()
        Me.RBTN_Print_Screen = New Elegant.Ui.Button()
        Me.RibbonGroupBefRawData = New Elegant.Ui.RibbonGroup()
        Me.RBTN_PAR_ShowInput = New Elegant.Ui.Button()
        Me.RBTN_PAR_ShowOutput = New Elegant.Ui.Button()
        Me.RBTN_PAR_ShowXYE = New Elegant.Ui.Button()
        Me.CHK_Paratie_CopyToDirectory = New Elegant.Ui.CheckBox()
        Me.RibbonGroup_Conventional_WallEmbed = New Elegant.Ui.RibbonGroup()
        Me.RibbonGroup_Paratie_Zcut = New Elegant.Ui.RibbonGroup()
        Me.RibbonGroup_Conventional_Basal = New Elegant.Ui.RibbonGroup()
        Me.RibbonGroup53 = New Elegant.Ui.RibbonGroup()
        Me.CHK_UseZcut = New Elegant.Ui.CheckBox()
        Me.TXT_Zcut = New Elegant.Ui.TextBox()
        Me.RibbonGroup54 = New Elegant.Ui.RibbonGroup()
        Me.RibbonGroup55 = New Elegant.Ui.RibbonGroup()
        Me.RibbonGroup56 = New Elegant.Ui.RibbonGroup()
        Me.RibbonGroup_Conventional_OptimizeToe = New Elegant.Ui.RibbonGroup()
        Me.RibbonGroup58 = New Elegant.Ui.RibbonGroup()
        Me.RibbonGroup59 = New Elegant.Ui.RibbonGroup()
        Me.RibbonGroup60 = New Elegant.Ui.RibbonGroup()
        Me.RibbonDrop_SteelCode_Allow = New Elegant.Ui.DropDown()
        Me.RDROP_STR_Standard = New Elegant.Ui.DropDown()
        Me.RBTN_CONC_Code = New Elegant.Ui.DropDown()
        Me.CHK_Use_WallFS = New Elegant.Ui.CheckBox()
        Me.CHK_IncludeAxial = New Elegant.Ui.CheckBox()
        Me.RTXT_Wall_STR_FS = New Elegant.Ui.TextBox()
        Me.RBTN_OptimizeOptions = New Elegant.Ui.Button()
        Me.CHK_Optimize_Supports = New Elegant.Ui.CheckBox()
        Me.CHK_Optimize_Wall = New Elegant.Ui.CheckBox()
        Me.CHK_Toe_AutoDesign = New Elegant.Ui.CheckBox()
        Me.TXT_ToeMinFS = New Elegant.Ui.TextBox()
        Me.RTXT_TOE_DL = New Elegant.Ui.TextBox()
        Me.RibbonGroup61 = New Elegant.Ui.RibbonGroup()
        Me.btnGRID = New Elegant.Ui.ToggleButton()
        Me.btnAxesOnOff = New Elegant.Ui.ToggleButton()
        Me.btnSNAP = New Elegant.Ui.ToggleButton()
        Me.btnSnapOption = New Elegant.Ui.Button()
        Me.RibbonGroup62 = New Elegant.Ui.RibbonGroup()
        Me.ToolBarButton45N = New Elegant.Ui.Button()
        Me.ToolBarButton46N = New Elegant.Ui.Button()
        Me.ToolBarButton47N = New Elegant.Ui.ToggleButton()
        Me.ToolBarButton48N = New Elegant.Ui.Button()
        Me.RibbonGroup63 = New Elegant.Ui.RibbonGroup()
        Me.ToolBarButton45NN = New Elegant.Ui.ToggleButton()
        Me.ToolBarButton46NN = New Elegant.Ui.ToggleButton()
        Me.ToolBarButton47NN = New Elegant.Ui.ToggleButton()
        Me.TLB_ShowAssumptions = New Elegant.Ui.ToggleButton()
        Me.TLB_ShowKaKp = New Elegant.Ui.ToggleButton()
        Me.RibbonGroup64 = New Elegant.Ui.RibbonGroup()
        Me.TLSTR_TopView = New Elegant.Ui.Button()
        Me.TLSTR_2Dplan = New Elegant.Ui.Button()
        Me.TLSTR_3D = New Elegant.Ui.Button()
        Me.RibbonGroup65 = New Elegant.Ui.RibbonGroup()
        Me.Label19 = New Elegant.Ui.Label()
        Me.CBX_DrawItemToGraphics = New Elegant.Ui.ComboBox()
        Me.RibbonGroup66 = New Elegant.Ui.RibbonGroup()
        Me.MNU_Gen3D = New Elegant.Ui.Button()
        Me.RBTN_CostOptions = New Elegant.Ui.Button()
        Me.CHK_Cost_Calc = New Elegant.Ui.CheckBox()
        Me.CHK_Schedule_Use = New Elegant.Ui.CheckBox()
        Me.RBTN_Crews = New Elegant.Ui.Button()
        Me.RBTN_StageTimes = New Elegant.Ui.Button()
        Me.RBTN_Expenses = New Elegant.Ui.Button()
        Me.ListBoringDS = New Elegant.Ui.ComboBox()
        Me.RBTN_EditBoring2 = New Elegant.Ui.Button()
        Me.editEditWall1 = New Elegant.Ui.Button()
        Me.MNU_UseRightWall = New Elegant.Ui.ToggleButton()
        Me.btnEditWall2 = New Elegant.Ui.Button()
        Me.RTXT_SurfaceEL_EL = New Elegant.Ui.NumericUpDown()
        Me.RTXT_SurfaceEL_Center = New Elegant.Ui.NumericUpDown()
        Me.RTXT_SurfaceEL_R = New Elegant.Ui.NumericUpDown()
        Me.Separator6 = New Elegant.Ui.Separator()
        Me.RibbonDrop_SurfaceOptions = New Elegant.Ui.DropDown()
        Me.RTXT_Water_Left = New Elegant.Ui.NumericUpDown()
        Me.RTXT_Water_Center = New Elegant.Ui.NumericUpDown()
        Me.RTXT_Water_Right = New Elegant.Ui.NumericUpDown()
        Me.BTN_Stage_Add = New Elegant.Ui.Button()
        Me.BTN_Stage_Delete = New Elegant.Ui.Button()
        Me.BTN_Stage_Insert = New Elegant.Ui.Button()
        Me.BTN_Stage_Copy = New Elegant.Ui.Button()
        Me.BTN_Stage_Paste = New Elegant.Ui.Button()
        Me.Label1 = New Elegant.Ui.Label()
        Me.Separator8 = New Elegant.Ui.Separator()
        Me.RibbonDrop_DrainedMode = New Elegant.Ui.DropDown()
        Me.RibbonDrop_WaterMode = New Elegant.Ui.DropDown()
        Me._PanelMain = New System.Windows.Forms.Panel()
        Me.SplitContainerMain = New System.Windows.Forms.SplitContainer()
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip()
        Me.Tool_select = New System.Windows.Forms.ToolStripButton()
        Me.Tool_Erase = New System.Windows.Forms.ToolStripButton()
        Me.Tool_Split = New System.Windows.Forms.ToolStripButton()
        Me.Tool_Tieback = New System.Windows.Forms.ToolStripButton()
        Me.Tool_Strut = New System.Windows.Forms.ToolStripButton()
        Me.Tool_Raker = New System.Windows.Forms.ToolStripButton()
        Me.Tool_Slab = New System.Windows.Forms.ToolStripButton()
        Me.Tool_FixedSupport = New System.Windows.Forms.ToolStripButton()
        Me.Tool_Spring = New System.Windows.Forms.ToolStripButton()
        Me.Tool_Surcharge = New System.Windows.Forms.ToolStripButton()
        Me.Tool_PointLoad = New System.Windows.Forms.ToolStripButton()
        Me.Tool_AddWallSurcharge = New System.Windows.Forms.ToolStripButton()
        Me.Tool_AddWallLineLoad = New System.Windows.Forms.ToolStripButton()
        Me.Tool_DrawLine = New System.Windows.Forms.ToolStripButton()
        Me.Tool_Footing = New System.Windows.Forms.ToolStripButton()
        Me.Tool_AddBldg = New System.Windows.Forms.ToolStripButton()
        Me.Tool_Excavate = New System.Windows.Forms.ToolStripButton()
        Me.Tool_Backfill = New System.Windows.Forms.ToolStripButton()
        Me.Tool_AutoDesign = New System.Windows.Forms.ToolStripButton()
        Me.SplitContainerLeft = New System.Windows.Forms.SplitContainer()
        Me.SplitContainerUpperLeft = New System.Windows.Forms.SplitContainer()
        Me.TREE_ALL = New System.Windows.Forms.TreeView()
        Me.SplitContainerCenter = New System.Windows.Forms.SplitContainer()
        Me.TabControlDesignSection = New System.Windows.Forms.TabControl()
        Me.ApplicationMenu1 = New Elegant.Ui.ApplicationMenu()
        Me.ButtonNew = New Elegant.Ui.Button()
        Me.ButtonOpen = New Elegant.Ui.Button()
        Me.ButtonSave = New Elegant.Ui.Button()
        Me.ButtonImport = New Elegant.Ui.Button()
        Me.ButtonPrint = New Elegant.Ui.Button()
        Me.Panel4 = New Elegant.Ui.Panel()
        Me.ButtonGroup1 = New Elegant.Ui.ButtonGroup()
        Me.TabControl4 = New System.Windows.Forms.TabControl()
        Me.TabPage15 = New System.Windows.Forms.TabPage()
        Me.TXT_Anal_PRG = New System.Windows.Forms.TextBox()
        Me.TabPage16 = New System.Windows.Forms.TabPage()
        Me.TXT_CalgMSG = New System.Windows.Forms.TextBox()
        Me.RBTN_Show_CF = New Elegant.Ui.ToggleButton()
        Me.RBTN_Show_Dim = New Elegant.Ui.ToggleButton()
        Me.RBTN_Show_Assumptions = New Elegant.Ui.ToggleButton()
        Me.RBTN_ShowXY = New Elegant.Ui.ToggleButton()
        Me.btnAxesOn2 = New Elegant.Ui.ToggleButton()
        Me.RBTN_Snap = New Elegant.Ui.ToggleButton()
        Me.RBTN_ZoomIn = New Elegant.Ui.Button()
        Me.RBTN_ZoomOut = New Elegant.Ui.Button()
        Me.RBTN_ZoomAll = New Elegant.Ui.Button()
        Me.ButtonGroup2 = New Elegant.Ui.ButtonGroup()
        Me.btnCalcSelected = New Elegant.Ui.Button()
        Me.btnCalcAll = New Elegant.Ui.Button()
        Me.LabelCalculate = New Elegant.Ui.Label()
        Me.CNTM_Tab = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.CNTM_Right = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CNTM_R_Add = New System.Windows.Forms.ToolStripMenuItem()
        Me.CNTM_R_Del = New System.Windows.Forms.ToolStripMenuItem()
        Me.CNTM_R_Act = New System.Windows.Forms.ToolStripMenuItem()
        Me.CNTM_R_Deact = New System.Windows.Forms.ToolStripMenuItem()
        Me.SaveFileDialog1 = New System.Windows.Forms.SaveFileDialog()
        Me.IMGL_DrawParatie = New System.Windows.Forms.ImageList(Me.components)
        Me.CNTM_Sections = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MNU_Sections_Edit = New System.Windows.Forms.ToolStripMenuItem()
        Me.MNU_Section_Add = New System.Windows.Forms.ToolStripMenuItem()
        Me.MNU_Section_DEL = New System.Windows.Forms.ToolStripMenuItem()
        Me.MNU_Section_VIEW = New System.Windows.Forms.ToolStripMenuItem()
        Me.IMGL_InfoParatie = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.PrintDialog1 = New System.Windows.Forms.PrintDialog()
        Me.PrintDocument1 = New System.Drawing.Printing.PrintDocument()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.SaveFileDialog2 = New System.Windows.Forms.SaveFileDialog()
        Me.PopupMenu1 = New Elegant.Ui.PopupMenu()
        Me.RBTM_EQ_Semirigid = New Elegant.Ui.Button()
        Me.RBTM__EQ_RichardsShi = New Elegant.Ui.Button()
        Me.RBTM_EQ_WoodAuto = New Elegant.Ui.Button()
        Me.RBTM_EQ_User = New Elegant.Ui.Button()
        Me.PopupMenu2 = New Elegant.Ui.PopupMenu()
        Me.RBTM_EQ_PAR_Pervious = New Elegant.Ui.Button()
        Me.RBTM_EQ_PAR_Impervious = New Elegant.Ui.Button()
        Me.PopupMenu3 = New Elegant.Ui.PopupMenu()
        Me.RBTM_Analysis_Conventional = New Elegant.Ui.Button()
        Me.RBTM_Analysis_Paratie = New Elegant.Ui.Button()
        Me.PopupMenu6 = New Elegant.Ui.PopupMenu()
        Me.RBTM_Drained_Drained = New Elegant.Ui.Button()
        Me.RBTM_Drained_Undrained = New Elegant.Ui.Button()
        Me.RBTM_Drained_SelectUndrained = New Elegant.Ui.Button()
        Me.PopupMenu7 = New Elegant.Ui.PopupMenu()
        Me.RBTM_Water_Hydrostatic = New Elegant.Ui.Button()
        Me.RBTM_Water_SimpleFlow = New Elegant.Ui.Button()
        Me.RBTM_Water_Flownet = New Elegant.Ui.Button()
        Me.RBTM_Water_UserMode = New Elegant.Ui.Button()
        Me.PopupMenu8 = New Elegant.Ui.PopupMenu()
        Me.RBTM_DR_D_No = New Elegant.Ui.Button()
        Me.RBTM_DR_D_Coulomb = New Elegant.Ui.Button()
        Me.PopupMenu9 = New Elegant.Ui.PopupMenu()
        Me.RBTM_RES_D_Ignore = New Elegant.Ui.Button()
        Me.RBTM_RES_D_Coulomb = New Elegant.Ui.Button()
        Me.RBTM_RES_D_Caquot = New Elegant.Ui.Button()
        Me.RBTM_RED_D_Lancellotta = New Elegant.Ui.Button()
        Me.PopupMenu10 = New Elegant.Ui.PopupMenu()
        Me.RBTM_DR_D_No2 = New Elegant.Ui.Button()
        Me.RBTM_DR_D_Coulomb2 = New Elegant.Ui.Button()
        Me.PopupMenu11 = New Elegant.Ui.PopupMenu()
        Me.RBTM_RES_D_Ignore2 = New Elegant.Ui.Button()
        Me.RBTM_RES_D_Columb2 = New Elegant.Ui.Button()
        Me.RBTM_RES_D_Caquot2 = New Elegant.Ui.Button()
        Me.RBTM_RES_D_Lancellotta2 = New Elegant.Ui.Button()
        Me.PopupMenu12 = New Elegant.Ui.PopupMenu()
        Me.RBTM_Drive_Ka = New Elegant.Ui.Button()
        Me.RBTM_Drive_Ko = New Elegant.Ui.Button()
        Me.RBTM_Drive_Peck = New Elegant.Ui.Button()
        Me.RBTM_Drive_CustomTrap = New Elegant.Ui.Button()
        Me.RBTM_Drive_FHWA = New Elegant.Ui.Button()
        Me.RBTM_Drive_TwoStep = New Elegant.Ui.Button()
        Me.RBTM_Drive_User = New Elegant.Ui.Button()
        Me.PopupMenu13 = New Elegant.Ui.PopupMenu()
        Me.RBTM_SupportMode_Normal = New Elegant.Ui.Button()
        Me.RBTM_SupportMode_Trib = New Elegant.Ui.Button()
        Me.PopupMenu14 = New Elegant.Ui.PopupMenu()
        Me.RBTM_CANT_Free = New Elegant.Ui.Button()
        Me.RBTM_CANT_Fixed = New Elegant.Ui.Button()
        Me.PopupMenu15 = New Elegant.Ui.PopupMenu()
        Me.RBTM_DR_Below_Normal = New Elegant.Ui.Button()
        Me.RBTM_DR_Below_Zero = New Elegant.Ui.Button()
        Me.RBTM_DR_Below_Ka = New Elegant.Ui.Button()
        Me.PopupMenu16 = New Elegant.Ui.PopupMenu()
        Me.RBTM_RES_Kp = New Elegant.Ui.Button()
        Me.RBTM_RES_Ko = New Elegant.Ui.Button()
        Me.RBTM_RES_KoMult = New Elegant.Ui.Button()
        Me.RBTM_RES_KpDivide = New Elegant.Ui.Button()
        Me.RBTM_Analysis_Both = New Elegant.Ui.Button()
        Me.PopupMenu17 = New Elegant.Ui.PopupMenu()
        Me.RBTM_WALL1_D_No = New Elegant.Ui.Button()
        Me.RBTM_WALL1_D_PerCent = New Elegant.Ui.Button()
        Me.RBTM_WALL1_D_SetD = New Elegant.Ui.Button()
        Me.PopupMenu18 = New Elegant.Ui.PopupMenu()
        Me.RBTM_WALL2_D_No = New Elegant.Ui.Button()
        Me.RBTM_WALL2_D_PerCent = New Elegant.Ui.Button()
        Me.RBTM_WALL2_D_Set = New Elegant.Ui.Button()
        Me.PopupMenu19 = New Elegant.Ui.PopupMenu()
        Me.RBTM_Change_Add = New Elegant.Ui.Button()
        Me.RBTM_Change_EraseStageAll = New Elegant.Ui.Button()
        Me.RBTM_Change_EraseAll = New Elegant.Ui.Button()
        Me.PopupMenu20 = New Elegant.Ui.PopupMenu()
        Me.RBTM_ALL_EC3_2007 = New Elegant.Ui.Button()
        Me.RBTM_ALL_ASD9 = New Elegant.Ui.Button()
        Me.RBTM_ALL_LRFD13th = New Elegant.Ui.Button()
        Me.RBTM_ALL_Italian_UNI = New Elegant.Ui.Button()
        Me.RBTM_ALL_BS_Steel = New Elegant.Ui.Button()
        Me.RBTM_ALL_Other = New Elegant.Ui.Button()
        Me.PopupMenu21 = New Elegant.Ui.PopupMenu()
        Me.RBTM_CONC_E207 = New Elegant.Ui.Button()
        Me.RBTM_CONC_ACI2008 = New Elegant.Ui.Button()
        Me.RBTM_CONC_EC2_1993 = New Elegant.Ui.Button()
        Me.RBTM_CONC_ACI2002 = New Elegant.Ui.Button()
        Me.listMeasurementUnits = New Elegant.Ui.ComboBox()
        Me.listLanguages = New Elegant.Ui.ComboBox()
        Me.PopupMenu22 = New Elegant.Ui.PopupMenu()
        Me.RBTM_Surface_Reset = New Elegant.Ui.Button()
        Me.RBTM_Surface_LeftLevel = New Elegant.Ui.Button()
        Me.RBTM_Surface_RightLevel = New Elegant.Ui.Button()
        Me.RBTM_Surface_Table = New Elegant.Ui.Button()
        Me.RBTM_Surface_LeftBench = New Elegant.Ui.Button()
        Me.RBTM_Surface_LeftSlope = New Elegant.Ui.Button()
        Me.RBTM_Surface_RightBench = New Elegant.Ui.Button()
        Me.RBTM_Surface_RightSlope = New Elegant.Ui.Button()
        Me.RBTM_ALLother_EC3_1993 = New Elegant.Ui.Button()
        Me.RBTM_ALLother_LRFD2nd = New Elegant.Ui.Button()
        Me.RBTM_ALLother_LRFD2000 = New Elegant.Ui.Button()
        Me.RBTM_ALLother_AASHTO_ASD = New Elegant.Ui.Button()
        Me.RBTM_ALLother_AASHTO_ULT00 = New Elegant.Ui.Button()
        Me.Separator12 = New Elegant.Ui.Separator()
        Me.CHK_UseWall = New System.Windows.Forms.CheckedListBox()
        Me.PopupMenu23 = New Elegant.Ui.PopupMenu()
        Me.RTB_Base = New Elegant.Ui.Button()
        Me.RTB_AutoItalian = New Elegant.Ui.Button()
        Me.RTB_AutoCanadian = New Elegant.Ui.Button()
        Me.RTB_AutoToRock = New Elegant.Ui.Button()
        Me.RTB_AutoToEL = New Elegant.Ui.Button()
        Me.LAB_L2 = New Elegant.Ui.Label()
        Me.LAB_L5 = New Elegant.Ui.Label()
        Me.RibbonGroupPanel46 = New Elegant.Ui.RibbonGroup()
        Me.RBTN_Results_Cost = New Elegant.Ui.ToggleButton()
        Me.RBTN_Results_Time = New Elegant.Ui.ToggleButton()
        Me.RBTN_Results_Tables = New Elegant.Ui.ToggleButton()
        Me.PopupMenu24 = New Elegant.Ui.PopupMenu()
        Me.RBTM_STR_Standard_0 = New Elegant.Ui.Button()
        Me.RBTM_STR_Standard_1 = New Elegant.Ui.Button()
        Me.RBTM_STR_Standard_2 = New Elegant.Ui.Button()
        Me.Panel7 = New Elegant.Ui.Panel()
        Me.LAB_W_R = New Elegant.Ui.Label()
        Me.LAB_W_C = New Elegant.Ui.Label()
        Me.LAB_W_L = New Elegant.Ui.Label()
        Me.Panel8 = New Elegant.Ui.Panel()
        Me.Label2 = New Elegant.Ui.Label()
        Me.LAB_CenterEL = New Elegant.Ui.Label()
        Me.Label8 = New Elegant.Ui.Label()
        Me.RBTN_Results_Settlement = New Elegant.Ui.ToggleButton()
        Me.RibbonGroup1 = New Elegant.Ui.RibbonGroup()
        Me.RDROP_Legend = New Elegant.Ui.DropDown()
        Me.MNU_DIS_MOM_SHEAR = New Elegant.Ui.DropDown()
        Me.MNU_DIS_PRESSURES = New Elegant.Ui.DropDown()
        Me.RDROP_DisplayResults = New Elegant.Ui.DropDown()
        Me.PopupMenu25 = New Elegant.Ui.PopupMenu()
        Me.PopupMenu26 = New Elegant.Ui.PopupMenu()
        Me.MNU_LegendOn = New Elegant.Ui.Button()
        Me.MNU_LegendOff = New Elegant.Ui.Button()
        Me.MNU_DIS_M_Lines = New Elegant.Ui.Button()
        Me.MNU_DIS_M_Shade = New Elegant.Ui.Button()
        Me.PopupMenu27 = New Elegant.Ui.PopupMenu()
        Me.MNU_DIS_PRESS_Lines = New Elegant.Ui.Button()
        Me.MNU_DIS_PRESS_LinesArrows = New Elegant.Ui.Button()
        Me.MNU_DIS_PRESS_Fill_Arrows = New Elegant.Ui.Button()
        Me.MNU_DIS_PRESS_Fill = New Elegant.Ui.Button()
        Me.PopupMenu28 = New Elegant.Ui.PopupMenu()
        Me.MNU_DIS_LeftRight = New Elegant.Ui.Button()
        Me.MNU_DIS_Left = New Elegant.Ui.Button()
        Me.MNU_DIS_Right = New Elegant.Ui.Button()
        Me.MNU_DIS_Over = New Elegant.Ui.Button()
        Me.ButtonGroup3 = New Elegant.Ui.ButtonGroup()
        Me.ButtonGroup4 = New Elegant.Ui.ButtonGroup()
        Me.ButtonGroupSeismAx = New Elegant.Ui.ButtonGroup()
        Me.ButtonGroupSeismicAz = New Elegant.Ui.ButtonGroup()
        Me.ButtonGroup5 = New Elegant.Ui.ButtonGroup()
        Me.LabelConventionalSeismic = New Elegant.Ui.Label()
        Me.LabelMeshDelta = New Elegant.Ui.Label()
        Me.ButtonGroup6 = New Elegant.Ui.ButtonGroup()
        Me.LabelCopyFileInWD = New Elegant.Ui.Label()
        Me.ButtonGroup7 = New Elegant.Ui.ButtonGroup()
        Me.LabelCalculateCosts = New Elegant.Ui.Label()
        Me.ButtonGroup8 = New Elegant.Ui.ButtonGroup()
        Me.LabelEstimateProjSch = New Elegant.Ui.Label()
        Me.ButtonGroupWallEmb = New Elegant.Ui.ButtonGroup()
        Me.LabelOptimizeWallEmb = New Elegant.Ui.Label()
        Me.ButtonGroupBEFStability = New Elegant.Ui.ButtonGroup()
        Me.SeparatorAnalysis = New Elegant.Ui.Separator()
        Me.ButtonGroupMeshDeltaValue = New Elegant.Ui.ButtonGroup()
        Me.DropDown1 = New Elegant.Ui.DropDown()
        Me.ApplicationMenuRightPanePopupMenu1 = New Elegant.Ui.ApplicationMenuRightPanePopupMenu()
        Me.ButtonSaveAs_ = New Elegant.Ui.Button()
        Me.SaveAsVersion2007_ = New Elegant.Ui.Button()
        Me.SaveAsVersion2006_ = New Elegant.Ui.Button()
        Me.RibbonDrop_Drive = New Elegant.Ui.SplitButton()
        Me.RibbonDrop_Resist = New Elegant.Ui.SplitButton()
        Me.RibbonDrop_AnalysisType = New Elegant.Ui.SplitButton()
        Me.ScreenTip1 = New Elegant.Ui.ScreenTip()
        Me.RibbonGroup2 = New Elegant.Ui.RibbonGroup()
        Me.BTN_ShowTransparent = New Elegant.Ui.ToggleButton()
        Me.Panel1 = New Elegant.Ui.Panel()
        Me.Transparent_HScrollBar1 = New Elegant.Ui.VerticalScrollBar()
        Me.Panel2 = New Elegant.Ui.Panel()
        Me.LABEL_SOILCODE = New Elegant.Ui.Label()
        Me.RBTN_SCODES_EDIT = New Elegant.Ui.SplitButton()
        Me.Panel3 = New Elegant.Ui.Panel()
        Me.RTXT_EQ_Ax = New Elegant.Ui.NumericUpDown()
        Me.RTXT_EQ_Az = New Elegant.Ui.NumericUpDown()
        Me.Panel5 = New Elegant.Ui.Panel()
        Me.RBTN_Results_GlobalEnv = New Elegant.Ui.ToggleButton()
        Me.RBTN_Results_STR = New Elegant.Ui.ToggleButton()
        Me.RBTN_Results_WaterNet = New Elegant.Ui.ToggleButton()
        Me.RBTN_Results_Wlineload = New Elegant.Ui.ToggleButton()
        Me.LST_Sections = New System.Windows.Forms.ListView()
        Me.SectionImages = New System.Windows.Forms.ImageList(Me.components)
        Me.RibbonGroupDiagrams = New Elegant.Ui.RibbonGroup()
        Me.RBTN_ShowDiagrams = New Elegant.Ui.Button()
        Me.MNU_DIS_M_Gradient = New Elegant.Ui.Button()
        Me.Panel9 = New System.Windows.Forms.Panel()
        Me.Separator13 = New Elegant.Ui.Separator()
        Me.Separator14 = New Elegant.Ui.Separator()
        Me.RBTM_CONC_ITA2000_ULT = New Elegant.Ui.Button()
        Me.RBTM_CONC_ITA2000_ALL = New Elegant.Ui.Button()
        Me.RibbonGroup3 = New Elegant.Ui.RibbonGroup()
        Me.TOG_RAT_COMB = New Elegant.Ui.ToggleButton()
        Me.TOG_RAT_Moment = New Elegant.Ui.ToggleButton()
        Me.TOG_RAT_Shear = New Elegant.Ui.ToggleButton()
        Me.ContextMenuExtenderProvider1 = New Elegant.Ui.ContextMenuExtenderProvider(Me.components)
        Me.SPLT_Reports = New Elegant.Ui.SplitButton()
        Me.PopupMenu30 = New Elegant.Ui.PopupMenu()
        Me.BTN_REP_Options = New Elegant.Ui.Button()
        Me.BTN_REP_PrintSummary = New Elegant.Ui.Button()
        Me.BTN_REP_Print_Current = New Elegant.Ui.Button()
        Me.BTN_REP_Print_AllDS = New Elegant.Ui.Button()
        Me.BTN_REP_Print_DSreportALL = New Elegant.Ui.Button()
        Me.BTN_REP_Print_DSreport = New Elegant.Ui.Button()
        Me.BTN_REP_Print_QuickSummary = New Elegant.Ui.Button()
        Me.BTN_REP_FullOptions = New Elegant.Ui.Button()
        Me.Separator15 = New Elegant.Ui.Separator()
        Me.MNU_Sections_AddAsNew = New System.Windows.Forms.ToolStripMenuItem()
        Me.RBTM_EQ_WoodManual = New Elegant.Ui.ToggleButton()
        Me.Separator16 = New Elegant.Ui.Separator()
        Me.RBTM_EQ_Mononobe = New Elegant.Ui.Button()
        Me.Separator17 = New Elegant.Ui.Separator()
        Me.Separator18 = New Elegant.Ui.Separator()
        Me.Separator19 = New Elegant.Ui.Separator()
        Me.RBTM_EQ_Rigid = New Elegant.Ui.Button()
        Me.RibbonGroup4 = New Elegant.Ui.RibbonGroup()
        Me.SPLT_LoadComb = New Elegant.Ui.SplitButton()
        Me.PANEL_LoadComb = New Elegant.Ui.Panel()
        Me.CHK_UseLC = New Elegant.Ui.CheckBox()
        Me.CBX_LoadCombs = New Elegant.Ui.ComboBox()
        Me.Label3 = New Elegant.Ui.Label()
        Me.PopupMenu31 = New Elegant.Ui.PopupMenu()
        Me.BTN_ShowLoadCombinations = New Elegant.Ui.Button()
        Me.Separator23 = New Elegant.Ui.Separator()
        Me.BTN_GenerateLCpermutations = New Elegant.Ui.Button()
        Me.Separator24 = New Elegant.Ui.Separator()
        Me.BTN_GenerateAllDS = New Elegant.Ui.Button()
        Me.DROP_STR_CODES = New Elegant.Ui.DropDown()
        Me.PopupMenu32 = New Elegant.Ui.PopupMenu()
        Me.BTN_STRC_US_ALLOW = New Elegant.Ui.Button()
        Me.BTN_STRC_US_LRFD = New Elegant.Ui.Button()
        Me.BTN_STRC_EUR = New Elegant.Ui.Button()
        Me.Separator25 = New Elegant.Ui.Separator()
        Me.Separator26 = New Elegant.Ui.Separator()
        Me.BTN_CodeAdvanced = New Elegant.Ui.Button()
        Me.RibbonTabPage14 = New Elegant.Ui.RibbonTabPage()
        Me.TOG_BoringSide = New Elegant.Ui.ToggleButton()
        Me.RibbonGroup5 = New Elegant.Ui.RibbonGroup()
        Me.CHK_Use_Custom_FS_TBGEO = New Elegant.Ui.CheckBox()
        Me.TXT_Tieback_FS_Geo = New Elegant.Ui.TextBox()
        Me.TOG_ShowMcap = New Elegant.Ui.ToggleButton()
        Me.TOG_ShowVcap = New Elegant.Ui.ToggleButton()
        Me.Separator27 = New Elegant.Ui.Separator()
        Me.TOG_ConsiderServiceConc = New Elegant.Ui.ToggleButton()
        Me.RBTN_Results_Axial = New Elegant.Ui.ToggleButton()
        Me.BTN_RecalculateKaKp = New Elegant.Ui.Button()
        Me.RBTN_Results_iHYD = New Elegant.Ui.ToggleButton()
        Me.BTN_STRC_ITA = New Elegant.Ui.Button()
        Me.Separator28 = New Elegant.Ui.Separator()
        Me.TOG_CodesShowIndividual = New Elegant.Ui.ToggleButton()
        Me.Separator29 = New Elegant.Ui.Separator()
        Me.TOG_DisplayRatiosAsDiagrams = New Elegant.Ui.ToggleButton()
        Me.RBTM_ALL_NTC_2008 = New Elegant.Ui.Button()
        Me.Separator30 = New Elegant.Ui.Separator()
        Me.Separator31 = New Elegant.Ui.Separator()
        Me.RBTM_CONC_NTC2008 = New Elegant.Ui.Button()
        Me.Separator32 = New Elegant.Ui.Separator()
        Me.autosaveTimer = New System.Windows.Forms.Timer(Me.components)
        Me.RBTM_EQ_PAR_Auto = New Elegant.Ui.Button()
        Me.ColumnHeader1 = New System.Windows.Forms.ColumnHeader()
        Me.BTN_CloseProgram = New Elegant.Ui.Button()
        Me.RibbonGroup6 = New Elegant.Ui.RibbonGroup()
        Me.BTN_WhatIsNew = New Elegant.Ui.Button()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.recentDocumentControl = New Elegant.Ui.RecentDocumentsControl()
        Me.BTN_EditMaxPassivePressureLimit = New Elegant.Ui.Button()
        Me.Separator33 = New Elegant.Ui.Separator()
        Me.BTN_DoNotPerformWallSTR = New Elegant.Ui.ToggleButton()
        Me.Separator34 = New Elegant.Ui.Separator()
        Me.BTN_HighSeismicCriteria = New Elegant.Ui.ToggleButton()
        Me.RGROUP_PARATIE_FS = New Elegant.Ui.RibbonGroup()
        Me.CHK_UseParatieConventionalFS = New Elegant.Ui.CheckBox()
        Me.BTN_recentFiles = New Elegant.Ui.DropDown()
        Me.RecentFilesPopup = New Elegant.Ui.ApplicationMenuRightPanePopupMenu()
        Me.BTN_AddMomentLoad = New Elegant.Ui.ToggleButton()
        Me.BTN_OpenHelpManual = New Elegant.Ui.Button()
        Me.RibbonGroup14 = New Elegant.Ui.RibbonGroup()
        Me.Button2 = New Elegant.Ui.Button()
        Me.Button3 = New Elegant.Ui.Button()
        Me.GROUP_Cracking = New Elegant.Ui.RibbonGroup()
        Me.CHK_UseLongTerm = New Elegant.Ui.CheckBox()
        Me.TXT_CrackLongTerm = New Elegant.Ui.TextBox()
        Me.TXT_CrackShortTerm = New Elegant.Ui.TextBox()
        Me.TimerCav = New System.Windows.Forms.Timer(Me.components)
        Me.Separator35 = New Elegant.Ui.Separator()
        Me.TOG_OptimizeWedge = New Elegant.Ui.ToggleButton()
        Me.Separator36 = New Elegant.Ui.Separator()
        Me.TOG_KaC1 = New Elegant.Ui.ToggleButton()
        Me.TOG_KpC1 = New Elegant.Ui.ToggleButton()
        Me.Separator37 = New Elegant.Ui.Separator()
        Me.TOG_KaC2 = New Elegant.Ui.ToggleButton()
        Me.TOG_KpC2 = New Elegant.Ui.ToggleButton()
        Me.Separator38 = New Elegant.Ui.Separator()
        Me.CHK_UseStripParatie = New Elegant.Ui.CheckBox()
        Me.TXT_mElastic = New Elegant.Ui.TextBox()
        Me.BTN_OpenDocs = New Elegant.Ui.Button()
        Me.RibbonGroup15 = New Elegant.Ui.RibbonGroup()
        Me.BTN_OpenExamplesClassic = New Elegant.Ui.Button()
        Me.BTN_OpenExamplesNL = New Elegant.Ui.Button()
        Me.BTN_Helical = New Elegant.Ui.Button()
        Me.ButtonGroup11 = New Elegant.Ui.ButtonGroup()
        Me.CHK_IgnoreComments = New Elegant.Ui.CheckBox()
        Me.LAB_CommentsParatie = New Elegant.Ui.Label()
        Me.BTN_OpenTheoryMan = New Elegant.Ui.Button()
        Me.RibbonTabPageOptimize = New Elegant.Ui.RibbonTabPage()
        Me.RibbonGroup17 = New Elegant.Ui.RibbonGroup()
        Me.BTN_DES_Support = New Elegant.Ui.ToggleButton()
        Me.Tool_DES_Support = New System.Windows.Forms.ToolStripButton()
        Me.RibbonGroup18 = New Elegant.Ui.RibbonGroup()
        Me.BTN_Redesign_Options = New Elegant.Ui.Button()
        Me.RibbonGroup_AddWallBeams = New Elegant.Ui.RibbonGroup()
        Me.TOG_AddLeftWallBeam = New Elegant.Ui.ToggleButton()
        Me.TOG_AddRightWallbeam = New Elegant.Ui.ToggleButton()
        Me.BTN_WedgeOptions = New Elegant.Ui.Button()
        Me.Separator43 = New Elegant.Ui.Separator()
        Me.BTN_CustomLayers = New Elegant.Ui.SplitButton()
        Me.PopupMenu37 = New Elegant.Ui.PopupMenu()
        Me.TOG_customLayers = New Elegant.Ui.ToggleButton()
        Me.BTN_ResetCustomLayers = New Elegant.Ui.Button()
        Me.TOG_DrawCustomLayerLine = New Elegant.Ui.ToggleButton()
        Me.RBTN_SlopeShowALL = New Elegant.Ui.ToggleButton()
        Me.DRP_SlopeOther = New Elegant.Ui.DropDown()
        Me.PopupMenu38 = New Elegant.Ui.PopupMenu()
        Me.TOG_SlopeArrows = New Elegant.Ui.ToggleButton()
        Me.TOG_SlopeShowNormal = New Elegant.Ui.ToggleButton()
        Me.TOG_SlopeShowWater = New Elegant.Ui.ToggleButton()
        Me.TOG_SlopeShowShear = New Elegant.Ui.ToggleButton()
        Me.TOG_SlopeShowSelected = New Elegant.Ui.ToggleButton()
        Me.TOG_SlopeShowSliceVals = New Elegant.Ui.ToggleButton()
        Me.TOG_SlopeShowInterslice = New Elegant.Ui.ToggleButton()
        Me.TOG_SlopeShowCoord = New Elegant.Ui.ToggleButton()
        Me.Group_GEO_OPT = New Elegant.Ui.RibbonGroup()
        Me.TOG_AutoDes_GEO_TB = New Elegant.Ui.ToggleButton()
        Me.TOG_AutoDesignWall = New Elegant.Ui.ToggleButton()
        Me.RibbonGroup19 = New Elegant.Ui.RibbonGroup()
        Me.btnAddWaleBeam = New Elegant.Ui.ToggleButton()
        Me.RibbonSlope = New Elegant.Ui.RibbonTabPage()
        Me.RibbonGroup48 = New Elegant.Ui.RibbonGroup()
        Me.ButtonGroup10 = New Elegant.Ui.ButtonGroup()
        Me.CHK_Slope_Use = New Elegant.Ui.CheckBox()
        Me.LabelPerformGlobalStability = New Elegant.Ui.Label()
        Me.RBTN_Slope_Options = New Elegant.Ui.Button()
        Me.Separator42 = New Elegant.Ui.Separator()
        Me.BTN_SLP_ANALYSIS_OPT = New Elegant.Ui.SplitButton()
        Me.Separator39 = New Elegant.Ui.Separator()
        Me.BTN_SlopeSurfaceType = New Elegant.Ui.SplitButton()
        Me.BTN_SLP_CENTER_OPT = New Elegant.Ui.SplitButton()
        Me.BTN_SLP_RAD_OPT = New Elegant.Ui.SplitButton()
        Me.Separator40 = New Elegant.Ui.Separator()
        Me.TOG_SLOPE_Rsingle = New Elegant.Ui.ToggleButton()
        Me.TOG_SLOPE_RADIUS_2P = New Elegant.Ui.ToggleButton()
        Me.TOG_SLOPE_RECT = New Elegant.Ui.ToggleButton()
        Me.TOG_DrawUserSlope = New Elegant.Ui.ToggleButton()
        Me.RBTM_SCODE_UseMulti = New Elegant.Ui.Button()
        Me.Separator21 = New Elegant.Ui.Separator()
        Me.BTN_CurrentSoilCodeSettings = New Elegant.Ui.Button()
        Me.PopupMenu29 = New Elegant.Ui.PopupMenu()
        Me.BTN_SCODES_GEN_EUR07 = New Elegant.Ui.Button()
        Me.Separator22 = New Elegant.Ui.Separator()
        Me.BTN_SCODES_GEN_DM08 = New Elegant.Ui.Button()
        Me.btnAddUniformAreaLoad = New Elegant.Ui.ToggleButton()
        Me.RibbonGroup21 = New Elegant.Ui.RibbonGroup()
        Me.PopupMenu39 = New Elegant.Ui.PopupMenu()
        Me.BTN_NailsIncludeShear = New Elegant.Ui.Button()
        Me.BTN_NailsIgnoreShear = New Elegant.Ui.Button()
        Me.Separator46 = New Elegant.Ui.Separator()
        Me.BTN_SoilNails_External = New Elegant.Ui.Button()
        Me.BTN_SoilNails_Internal = New Elegant.Ui.Button()
        Me.BTN_TableSoilNails = New Elegant.Ui.SplitButton()
        Me.Separator47 = New Elegant.Ui.Separator()
        Me.BTN_RepositionNails = New Elegant.Ui.Button()
        Me.btnAddNail = New Elegant.Ui.ToggleButton()
        Me.btnAddNailGroup = New Elegant.Ui.ToggleButton()
        Me.Separator48 = New Elegant.Ui.Separator()
        Me.BTN_NailsActivate = New Elegant.Ui.Button()
        Me.BTN_NailsDeactivate = New Elegant.Ui.Button()
        Me.Separator49 = New Elegant.Ui.Separator()
        Me.BTN_NailsErase = New Elegant.Ui.Button()
        Me.RibbonGroup22 = New Elegant.Ui.RibbonGroup()
        Me.BTN_ImportDXF = New Elegant.Ui.SplitButton()
        Me.BTN_CPT = New Elegant.Ui.SplitButton()
        Me.PopupMenu40 = New Elegant.Ui.PopupMenu()
        Me.BTN_ImportGeologismiki = New Elegant.Ui.Button()
        Me.BTN_ExtractCPTtoBorings = New Elegant.Ui.Button()
        Me.Button4 = New Elegant.Ui.Button()
        Me.Separator50 = New Elegant.Ui.Separator()
        Me.RibbonGroup23 = New Elegant.Ui.RibbonGroup()
        Me.DropSave = New Elegant.Ui.DropDown()
        Me.PopupMenu41 = New Elegant.Ui.PopupMenu()
        Me.DropOpen = New Elegant.Ui.DropDown()
        Me.PopupMenu42 = New Elegant.Ui.PopupMenu()
        Me.BTN_Save2 = New Elegant.Ui.Button()
        Me.BTN_Open2 = New Elegant.Ui.Button()
        Me.SPL_AdvancedNLoptions = New Elegant.Ui.SplitButton()
        Me.PopupMenu43 = New Elegant.Ui.PopupMenu()
        Me.TOG_AdjustKoWithFR = New Elegant.Ui.ToggleButton()
        Me.TOG_UseActualKaKPinParatie = New Elegant.Ui.ToggleButton()
        Me.Separator51 = New Elegant.Ui.Separator()
        Me.TOG_AllowSlaveTension = New Elegant.Ui.ToggleButton()
        Me.Ribbon_SlopeCalculate = New Elegant.Ui.RibbonGroup()
        Me.BTN_SlopeCalculate = New Elegant.Ui.Button()
        Me.Separator52 = New Elegant.Ui.Separator()
        Me.btnWater = New Elegant.Ui.SplitButton()
        Me.PopupMenu44 = New Elegant.Ui.PopupMenu()
        Me.TOG_DrawGWT = New Elegant.Ui.ToggleButton()
        Me.TOG_DrawPorePressureLine = New Elegant.Ui.ToggleButton()
        Me.Separator53 = New Elegant.Ui.Separator()
        Me.RBTN_Water_DefineUserPress = New Elegant.Ui.Button()
        Me.Separator54 = New Elegant.Ui.Separator()
        Me.TOG_UseWaterLiner = New Elegant.Ui.ToggleButton()
        Me.BTN_IntegrityCheck = New Elegant.Ui.Button()
        Me.Separator55 = New Elegant.Ui.Separator()
        Me.TOG_FR_OnClays1 = New Elegant.Ui.ToggleButton()
        Me.Separator56 = New Elegant.Ui.Separator()
        Me.TOG_FR_OnClays2 = New Elegant.Ui.ToggleButton()
        Me.DROP_CF_Table = New Elegant.Ui.DropDown()
        Me.PopupMenu4 = New Elegant.Ui.PopupMenu()
        Me.TOG_CF_TAB_0 = New Elegant.Ui.ToggleButton()
        Me.TOG_CF_TAB_1 = New Elegant.Ui.ToggleButton()
        Me.TOG_CF_TAB_2 = New Elegant.Ui.ToggleButton()
        Me.TOG_CF_TAB_3 = New Elegant.Ui.ToggleButton()
        Me.Separator57 = New Elegant.Ui.Separator()
        Me.TOG_CustomResultAxisPos = New Elegant.Ui.ToggleButton()
        Me.NUM_ResultAxesZ = New Elegant.Ui.NumericUpDown()
        Me.Ribbon_Scracth = New Elegant.Ui.RibbonGroup()
        Me.BTN_OpenScratch = New Elegant.Ui.Button()
        Me.Separator58 = New Elegant.Ui.Separator()
        Me.BTN_SCODES_GEN_XP94 = New Elegant.Ui.Button()
        Me.Separator59 = New Elegant.Ui.Separator()
        Me.BTN_SCODES_GEN_GR = New Elegant.Ui.Button()
        Me.Separator60 = New Elegant.Ui.Separator()
        Me.BTN_SCODES_GEN_DIN = New Elegant.Ui.ToggleButton()
        Me.Separator61 = New Elegant.Ui.Separator()
        Me.BTN_SCODES_GEN_AASHTO2010 = New Elegant.Ui.Button()
        Me.Separator62 = New Elegant.Ui.Separator()
        Me.BTN_STRC_US_AASHTO = New Elegant.Ui.Button()
        Me.Separator_SlopeType = New Elegant.Ui.Separator()
        Me.TOG_SLOPE_CHAR_0 = New Elegant.Ui.ToggleButton()
        Me.TOG_SLOPE_CHAR_1 = New Elegant.Ui.ToggleButton()
        Me.TOG_SLOPE_CHAR_2 = New Elegant.Ui.ToggleButton()
        Me.TOG_SLOPE_CHAR_3 = New Elegant.Ui.ToggleButton()
        Me.TOG_SLOPE_CHAR_4 = New Elegant.Ui.ToggleButton()
        Me.TOG_SLOPE_CHAR_5 = New Elegant.Ui.ToggleButton()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.btnMoveUp = New Elegant.Ui.Button()
        Me.btnMoveDown = New Elegant.Ui.Button()
        Me.buttonAddBlankDS = New Elegant.Ui.Button()
        Me.BTN_VisitPellavia = New Elegant.Ui.Button()
        Me.TXT_ThetaLoads = New Elegant.Ui.TextBox()
        Me.ColumnHeader2 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader3 = New System.Windows.Forms.ColumnHeader()
        Me.ColumnHeader4 = New System.Windows.Forms.ColumnHeader()
        Me.RBTM_SCODE_ITA5 = New Elegant.Ui.Button()
        Me.RibbonGroup24 = New Elegant.Ui.RibbonGroup()
        Me.SPLT_Trench = New Elegant.Ui.SplitButton()
        Me.BTN_AnalyzeTrench = New Elegant.Ui.Button()
        Me.PopupMenu45 = New Elegant.Ui.PopupMenu()
        Me.BTN_TrenchResults = New Elegant.Ui.Button()
        Me.BTN_Trench_TableResults = New Elegant.Ui.Button()
        Me.BTN_SaveAsVersion2011_1 = New Elegant.Ui.Button()
        Me.SPLT_SoilReinforcement = New Elegant.Ui.SplitButton()
        Me.PopupMenu46 = New Elegant.Ui.PopupMenu()
        Me.BTN_SteelStrips = New Elegant.Ui.Button()
        Me.BTN_Geogrids = New Elegant.Ui.Button()
        Me.BTN_Geotextiles = New Elegant.Ui.Button()
        Me.RibbonTabPageMSE = New Elegant.Ui.RibbonTabPage()
        Me.RibbonGroup25 = New Elegant.Ui.RibbonGroup()
        Me.SplitButton1 = New Elegant.Ui.SplitButton()
        Me.TOG_Draw_SoilReinforcement = New Elegant.Ui.ToggleButton()
        Me.TOG_DrawSoilReinforcementGroup = New Elegant.Ui.ToggleButton()
        Me.btnDrawSoilNailFace = New Elegant.Ui.ToggleButton()
        Me.PopupMenu47 = New Elegant.Ui.PopupMenu()
        Me.BTN_SoilR_PositionOnSurface = New Elegant.Ui.Button()
        Me.BTN_SoilR_EraseAll = New Elegant.Ui.Button()
        Me.RibbonGroupMSE = New Elegant.Ui.RibbonGroup()
        Me.Tog_AddMSE = New Elegant.Ui.ToggleButton()
        Me.SPLT_MSE_Options = New Elegant.Ui.SplitButton()
        Me.PopupMenu48 = New Elegant.Ui.PopupMenu()
        Me.BTN_EraseMSEwalls = New Elegant.Ui.Button()
        Me.BTN_Tutorials = New Elegant.Ui.Button()
        Me.GRB_BatchOptions = New Elegant.Ui.RibbonGroup()
        Me.BTN_PerformBatchTesting = New Elegant.Ui.Button()
        Me.BTN_CompareBatchFiles = New Elegant.Ui.Button()
        Me.BTN_ThrustOptions = New Elegant.Ui.Button()
        Me.Separator63 = New Elegant.Ui.Separator()
        Me.Separator64 = New Elegant.Ui.Separator()
        Me.btnToolExcavate2 = New Elegant.Ui.ToggleButton()
        Me.btnToolBackfill2 = New Elegant.Ui.ToggleButton()
        Me.Separator45 = New Elegant.Ui.Separator()
        Me.DRP_ThrustMode = New Elegant.Ui.DropDown()
        Me.PopupMenu49 = New Elegant.Ui.PopupMenu()
        Me.BTN_ThrustAuto = New Elegant.Ui.Button()
        Me.BTN_Thrust_Man0 = New Elegant.Ui.Button()
        Me.BTN_Thrust_Man1 = New Elegant.Ui.Button()
        Me.SPLT_Materials = New Elegant.Ui.SplitButton()
        Me.PopupMenu50 = New Elegant.Ui.PopupMenu()
        Me.btnMaterialConcrete = New Elegant.Ui.Button()
        Me.btnReinforcementSteel = New Elegant.Ui.Button()
        Me.btnSteel = New Elegant.Ui.Button()
        Me.Separator65 = New Elegant.Ui.Separator()
        Me.btnMaterialUser = New Elegant.Ui.Button()
        Me.btnMaterialTimber = New Elegant.Ui.Button()
        Me.DRP_ProblemType = New Elegant.Ui.DropDown()
        Me.PopupMenu51 = New Elegant.Ui.PopupMenu()
        Me.TOG_ProblemType_Auto = New Elegant.Ui.ToggleButton()
        Me.TOG_ProblemType_0 = New Elegant.Ui.ToggleButton()
        Me.TOG_ProblemType_1 = New Elegant.Ui.ToggleButton()
        Me.TOG_ProblemType_3 = New Elegant.Ui.ToggleButton()
        Me.Separator66 = New Elegant.Ui.Separator()
        Me.BTN_LinkDS = New Elegant.Ui.Button()
        Me.TOG_ProblemType_2 = New Elegant.Ui.ToggleButton()
        Me.BTN_STR_MatChange2 = New Elegant.Ui.SplitButton()
        Me.PopupMenu52 = New Elegant.Ui.PopupMenu()
        Me.BTN_Edit_STRmatChanges = New Elegant.Ui.Button()
        Me.BTN_STRmatChange_Erase = New Elegant.Ui.Button()
        Me.BTN_STRmatChange_EraseAll = New Elegant.Ui.Button()
        Me.SPLT_ToeFS = New Elegant.Ui.SplitButton()
        Me.PopupMenu53 = New Elegant.Ui.PopupMenu()
        Me.TOG_ToeFS_passive = New Elegant.Ui.ToggleButton()
        Me.TOG_ToeFS_Rotation = New Elegant.Ui.ToggleButton()
        Me.TOG_ToeFS_Length = New Elegant.Ui.ToggleButton()
        Me.SPLT_Basal = New Elegant.Ui.SplitButton()
        Me.PopupMenu54 = New Elegant.Ui.PopupMenu()
        Me.TOG_BasalFS = New Elegant.Ui.ToggleButton()
        Me.TOG_Clough = New Elegant.Ui.ToggleButton()
        Me.SPLT_Settlements = New Elegant.Ui.SplitButton()
        Me.PopupMenu55 = New Elegant.Ui.PopupMenu()
        Me.TOG_Settle_Calc = New Elegant.Ui.ToggleButton()
        Me.TOG_CloughUseMod = New Elegant.Ui.ToggleButton()
        Me.BTN_PerformBatchTestingWithSave = New Elegant.Ui.Button()
        Me.BTN_BatchForm = New Elegant.Ui.Button()
        Me.TOG_Zoom1to1 = New Elegant.Ui.ToggleButton()
        Me.TOG_SLP_ANAL_BISHOP = New Elegant.Ui.ToggleButton()
        Me.Separator67 = New Elegant.Ui.Separator()
        Me.Separator68 = New Elegant.Ui.Separator()
        Me.BTN_STRC_EUR_ALLOW = New Elegant.Ui.Button()
        Me.BTN_SCODES_GEN_EUR_DA1 = New Elegant.Ui.Button()
        Me.Separator69 = New Elegant.Ui.Separator()
        Me.Separator70 = New Elegant.Ui.Separator()
        Me.CHK_Use_Custom_FS_TBSTR = New Elegant.Ui.CheckBox()
        Me.TXT_Tieback_FS_STR = New Elegant.Ui.TextBox()
        Me.RibbonGroup_PileSettings = New Elegant.Ui.RibbonGroup()
        Me.BTN_PileSettings = New Elegant.Ui.Button()
        Me.CHK_CalculateGEOaxial = New Elegant.Ui.CheckBox()
        Me.Separator71 = New Elegant.Ui.Separator()
        Me.TOG_UseSimpleSpan = New Elegant.Ui.ToggleButton()
        Me.Separator72 = New Elegant.Ui.Separator()
        Me.CHK_SoilNailTestQskin = New Elegant.Ui.CheckBox()
        Me.LAB_SoilNailTestQskin = New Elegant.Ui.Label()
        Me.ButtonGroupSlopeNailsQ = New Elegant.Ui.ButtonGroup()
        Me.Panel10 = New Elegant.Ui.Panel()
        Me.RibbonDrop_ChangeCommands = New Elegant.Ui.SplitButton()
        Me.Group_UserGraphs = New Elegant.Ui.RibbonGroup()
        Me.BTN_UserGraphs = New Elegant.Ui.Button()
        Me.RBTM_STR_Standard_3 = New Elegant.Ui.Button()
        Me.RibbonGroup_resultsTrench = New Elegant.Ui.RibbonGroup()
        Me.TOG_FS3D = New Elegant.Ui.ToggleButton()
        Me.TOG_FS2D = New Elegant.Ui.ToggleButton()
        Me.TOG_SLURRY_FS_TABLES = New Elegant.Ui.ToggleButton()
        Me.TOG_SlopeDrawBlockPTS = New Elegant.Ui.ToggleButton()
        Me.TOG_Slope_PickCenter = New Elegant.Ui.ToggleButton()
        Me.PopupMenu33 = New Elegant.Ui.PopupMenu()
        Me.TOG_SLP_ANAL_MP = New Elegant.Ui.ToggleButton()
        Me.TOG_SLP_ANAL_SPENCER = New Elegant.Ui.ToggleButton()
        Me.TOG_StoreIntermediateSurfaces = New Elegant.Ui.ToggleButton()
        Me.Separator41 = New Elegant.Ui.Separator()
        Me.PopupMenu34 = New Elegant.Ui.PopupMenu()
        Me.BTN_SLP_CENTER_RECT = New Elegant.Ui.Button()
        Me.PopupMenu35 = New Elegant.Ui.PopupMenu()
        Me.BTN_SLP_SUR_CIRCULAR = New Elegant.Ui.Button()
        Me.BTN_SLP_SUR_CIRC_ACTW = New Elegant.Ui.Button()
        Me.BTN_SLP_SUR_CIRC_PASW = New Elegant.Ui.ToggleButton()
        Me.BTN_SLP_SUR_CIRC_ACTPASW = New Elegant.Ui.Button()
        Me.Button6 = New Elegant.Ui.Button()
        Me.BTN_SLP_SUR_USER = New Elegant.Ui.Button()
        Me.BTN_SLP_CENTER_PT = New Elegant.Ui.Button()
        Me.Separator44 = New Elegant.Ui.Separator()
        Me.BTN_SLP_CENTER_RECT_REL = New Elegant.Ui.ToggleButton()
        Me.BTN_SLP_CENTER_PT_REL = New Elegant.Ui.Button()
        Me.PopupMenu36 = New Elegant.Ui.PopupMenu()
        Me.BTN_SLP_RAD_SINGLE = New Elegant.Ui.Button()
        Me.BTN_SLP_RAD_2P = New Elegant.Ui.Button()
        Me.BTN_SLP_RAD_2VAL = New Elegant.Ui.Button()
        Me.Ribbon_SLP_Draw = New Elegant.Ui.RibbonGroup()
        Me.BTN_SLP_SUR_BLOCK = New Elegant.Ui.Button()
        Me.RibbonGroup20 = New Elegant.Ui.RibbonGroup()
        Me.Ribbon_SlopeCode = New Elegant.Ui.RibbonGroup()
        Me.Panel11 = New Elegant.Ui.Panel()
        Me.LAB_SlopeCode = New Elegant.Ui.Label()
        Me.ButtonGroup12 = New Elegant.Ui.ButtonGroup()
        Me.CHK_UseSlopeCode = New Elegant.Ui.CheckBox()
        Me.Label12 = New Elegant.Ui.Label()
        Me.Separator7 = New Elegant.Ui.Separator()
        Me.BTN_SelectSlopeCode = New Elegant.Ui.Button()
        Me.PopupMenu5 = New Elegant.Ui.PopupMenu()
        Me.RBTM_SCODE_None = New Elegant.Ui.Button()
        Me.Separator9 = New Elegant.Ui.Separator()
        Me.BTN_SelectSoilCode = New Elegant.Ui.Button()
        Me.Separator20 = New Elegant.Ui.Separator()
        Me.RBTM_SCODE_EUR1 = New Elegant.Ui.Button()
        Me.RBTM_SCODE_EUR2 = New Elegant.Ui.Button()
        Me.Separator10 = New Elegant.Ui.Separator()
        Me.RBTM_SCODE_ITA1 = New Elegant.Ui.Button()
        Me.RBTM_SCODE_ITA2 = New Elegant.Ui.Button()
        Me.RBTM_SCODE_ITA3 = New Elegant.Ui.Button()
        Me.Separator11 = New Elegant.Ui.Separator()
        Me.AddAsNewSectionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CopySectionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PasteSectionToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        CType(Me.RTXT_SurfaceEL_EL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RTXT_SurfaceEL_Center, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RTXT_SurfaceEL_R, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RTXT_Water_Left, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RTXT_Water_Center, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RTXT_Water_Right, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainerMain, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainerLeft, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainerUpperLeft, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.SplitContainerCenter, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ApplicationMenu1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu6, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu7, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu8, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu9, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu10, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu11, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu12, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu13, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu14, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu15, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu16, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu17, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu18, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu19, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu20, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu21, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu22, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu23, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu24, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu25, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu26, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu27, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu28, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ApplicationMenuRightPanePopupMenu1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RTXT_EQ_Ax, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RTXT_EQ_Az, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu30, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu31, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu32, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.RecentFilesPopup, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu37, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu38, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu29, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu39, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu40, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu41, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu42, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu43, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu44, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu4, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NUM_ResultAxesZ, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu45, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu46, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu47, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu48, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu49, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu50, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu51, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu52, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu53, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu54, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu55, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu33, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu34, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu35, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu36, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PopupMenu5, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainerMain.Panel1.SuspendLayout()
        Me.SplitContainerMain.Panel2.SuspendLayout()
        Me.SplitContainerMain.SuspendLayout()
        Me.SplitContainerLeft.Panel1.SuspendLayout()
        Me.SplitContainerLeft.Panel2.SuspendLayout()
        Me.SplitContainerLeft.SuspendLayout()
        Me.SplitContainerUpperLeft.Panel1.SuspendLayout()
        Me.SplitContainerUpperLeft.Panel2.SuspendLayout()
        Me.SplitContainerUpperLeft.SuspendLayout()
        Me.SplitContainerCenter.Panel1.SuspendLayout()
        Me.SplitContainerCenter.Panel2.SuspendLayout()
        Me.SplitContainerCenter.SuspendLayout()
        Me.Ribbon1.SuspendLayout()
        Me.RibbonTabPage6.SuspendLayout()
        Me.RibbonTabPage1.SuspendLayout()
        Me.panelInfo.SuspendLayout()
        Me.RibbonTabPage2.SuspendLayout()
        Me.RibbonTabPage3.SuspendLayout()
        Me.RibbonTabPage4.SuspendLayout()
        Me.RibbonTabPage5.SuspendLayout()
        Me.RibbonGroupPanel19.SuspendLayout()
        Me.panelLocale.SuspendLayout()
        Me.RibbonGroupPanel32.SuspendLayout()
        Me.RibbonGroupPanel1.SuspendLayout()
        Me.RibbonTabPage7.SuspendLayout()
        Me.RibbonTabPage8.SuspendLayout()
        Me.RibbonTabPage9.SuspendLayout()
        Me.RibbonTabPage10.SuspendLayout()
        Me.RibbonTabPage11.SuspendLayout()
        Me.RibbonTabPage12.SuspendLayout()
        Me.RibbonTabPage13.SuspendLayout()
        Me.RibbonGroup_ACT.SuspendLayout()
        Me.RibbonGroup7.SuspendLayout()
        Me.RibbonGroup8.SuspendLayout()
        Me.RibbonGroup9.SuspendLayout()
        Me.RibbonGroup10.SuspendLayout()
        Me.RibbonGroup11.SuspendLayout()
        Me.RibbonGroup12.SuspendLayout()
        Me.RibbonGroup13.SuspendLayout()
        Me.RibbonGroupPanel7.SuspendLayout()
        Me.RibbonGroupPanel17.SuspendLayout()
        Me.RibbonGroup16.SuspendLayout()
        Me.RibbonGroupPanel16.SuspendLayout()
        Me.RibbonGroupPanel18.SuspendLayout()
        Me.RibbonGroupPanel25.SuspendLayout()
        Me.RibbonGroupPanel22.SuspendLayout()
        Me.RibbonGroupPanel20.SuspendLayout()
        Me.RibbonGroup_SupportsTable.SuspendLayout()
        Me.RibbonGroupPanel21.SuspendLayout()
        Me.RibbonGroupPanel_EQ1.SuspendLayout()
        Me.RibbonGroupPanel_EQ2.SuspendLayout()
        Me.RibbonGroupPanel_EQ3.SuspendLayout()
        Me.RibbonGroupPanel_EQ4.SuspendLayout()
        Me.RibbonGroup28.SuspendLayout()
        Me.RibbonGroup29.SuspendLayout()
        Me.RibbonGroup30.SuspendLayout()
        Me.RibbonGroupPanel_WallFriction.SuspendLayout()
        Me.RibbonGroup_Conventional_Methods.SuspendLayout()
        Me.RibbonGroupPanel24.SuspendLayout()
        Me.RibbonGroup_Results_Stability.SuspendLayout()
        Me.RBTN_Results_Moment.SuspendLayout()
        Me.RibbonGroup36.SuspendLayout()
        Me.RibbonGroup_Results_SoilMass.SuspendLayout()
        Me.RibbonGroup38.SuspendLayout()
        Me.RibbonGroup39.SuspendLayout()
        Me.RibbonGroup40.SuspendLayout()
        Me.RibbonGroup41.SuspendLayout()
        Me.RibbonGroup42.SuspendLayout()
        Me.RibbonGroup43.SuspendLayout()
        Me.RibbonGroup44.SuspendLayout()
        Me.RibbonGroup45.SuspendLayout()
        Me.RibbonGroup46.SuspendLayout()
        Me.RibbonGroupBefRawData.SuspendLayout()
        Me.RibbonGroup_Conventional_WallEmbed.SuspendLayout()
        Me.RibbonGroup_Paratie_Zcut.SuspendLayout()
        Me.RibbonGroup_Conventional_Basal.SuspendLayout()
        Me.RibbonGroup53.SuspendLayout()
        Me.RibbonGroup54.SuspendLayout()
        Me.RibbonGroup55.SuspendLayout()
        Me.RibbonGroup56.SuspendLayout()
        Me.RibbonGroup_Conventional_OptimizeToe.SuspendLayout()
        Me.RibbonGroup58.SuspendLayout()
        Me.RibbonGroup59.SuspendLayout()
        Me.RibbonGroup60.SuspendLayout()
        Me.RibbonGroup61.SuspendLayout()
        Me.RibbonGroup62.SuspendLayout()
        Me.RibbonGroup63.SuspendLayout()
        Me.RibbonGroup64.SuspendLayout()
        Me.RibbonGroup65.SuspendLayout()
        Me.RibbonGroup66.SuspendLayout()
        Me._PanelMain.SuspendLayout()
        Me.ToolStrip1.SuspendLayout()
        Me.TabControlDesignSection.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.ButtonGroup1.SuspendLayout()
        Me.TabControl4.SuspendLayout()
        Me.TabPage15.SuspendLayout()
        Me.TabPage16.SuspendLayout()
        Me.ButtonGroup2.SuspendLayout()
        Me.CNTM_Tab.SuspendLayout()
        Me.CNTM_Right.SuspendLayout()
        Me.CNTM_Sections.SuspendLayout()
        Me.RibbonGroupPanel46.SuspendLayout()
        Me.Panel7.SuspendLayout()
        Me.Panel8.SuspendLayout()
        Me.RibbonGroup1.SuspendLayout()
        Me.ButtonGroup3.SuspendLayout()
        Me.ButtonGroup4.SuspendLayout()
        Me.ButtonGroupSeismAx.SuspendLayout()
        Me.ButtonGroupSeismicAz.SuspendLayout()
        Me.ButtonGroup5.SuspendLayout()
        Me.ButtonGroup6.SuspendLayout()
        Me.ButtonGroup7.SuspendLayout()
        Me.ButtonGroup8.SuspendLayout()
        Me.ButtonGroupWallEmb.SuspendLayout()
        Me.ButtonGroupBEFStability.SuspendLayout()
        Me.ButtonGroupMeshDeltaValue.SuspendLayout()
        Me.RibbonGroup2.SuspendLayout()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.RibbonGroupDiagrams.SuspendLayout()
        Me.Panel9.SuspendLayout()
        Me.RibbonGroup3.SuspendLayout()
        Me.RibbonGroup4.SuspendLayout()
        Me.PANEL_LoadComb.SuspendLayout()
        Me.RibbonTabPage14.SuspendLayout()
        Me.RibbonGroup5.SuspendLayout()
        Me.RibbonGroup6.SuspendLayout()
        Me.RGROUP_PARATIE_FS.SuspendLayout()
        Me.RibbonGroup14.SuspendLayout()
        Me.GROUP_Cracking.SuspendLayout()
        Me.RibbonGroup15.SuspendLayout()
        Me.ButtonGroup11.SuspendLayout()
        Me.RibbonTabPageOptimize.SuspendLayout()
        Me.RibbonGroup17.SuspendLayout()
        Me.RibbonGroup18.SuspendLayout()
        Me.RibbonGroup_AddWallBeams.SuspendLayout()
        Me.Group_GEO_OPT.SuspendLayout()
        Me.RibbonGroup19.SuspendLayout()
        Me.RibbonSlope.SuspendLayout()
        Me.RibbonGroup48.SuspendLayout()
        Me.ButtonGroup10.SuspendLayout()
        Me.RibbonGroup21.SuspendLayout()
        Me.RibbonGroup22.SuspendLayout()
        Me.RibbonGroup23.SuspendLayout()
        Me.Ribbon_SlopeCalculate.SuspendLayout()
        Me.Ribbon_Scracth.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.RibbonGroup24.SuspendLayout()
        Me.RibbonTabPageMSE.SuspendLayout()
        Me.RibbonGroup25.SuspendLayout()
        Me.RibbonGroupMSE.SuspendLayout()
        Me.GRB_BatchOptions.SuspendLayout()
        Me.RibbonGroup_PileSettings.SuspendLayout()
        Me.ButtonGroupSlopeNailsQ.SuspendLayout()
        Me.Panel10.SuspendLayout()
        Me.Group_UserGraphs.SuspendLayout()
        Me.RibbonGroup_resultsTrench.SuspendLayout()
        Me.Ribbon_SLP_Draw.SuspendLayout()
        Me.RibbonGroup20.SuspendLayout()
        Me.Ribbon_SlopeCode.SuspendLayout()
        Me.Panel11.SuspendLayout()
        Me.ButtonGroup12.SuspendLayout()
        Me.SuspendLayout()
        '
        'Ribbon1
        '
        Me.Ribbon1.Controls.Add(Me.ApplicationMenu1)
        Me.Ribbon1.Controls.Add(Me.RibbonTabPage1)
        Me.Ribbon1.Controls.Add(Me.RibbonTabPage2)
        Me.Ribbon1.Controls.Add(Me.RibbonTabPage10)
        Me.Ribbon1.Controls.Add(Me.RibbonTabPage3)
        Me.Ribbon1.Controls.Add(Me.RibbonTabPage4)
        Me.Ribbon1.Controls.Add(Me.RibbonTabPage5)
        Me.Ribbon1.Controls.Add(Me.RibbonTabPage6)
        Me.Ribbon1.Controls.Add(Me.RibbonTabPage7)
        Me.Ribbon1.Controls.Add(Me.RibbonTabPageOptimize)
        Me.Ribbon1.Controls.Add(Me.RibbonSlope)
        Me.Ribbon1.Controls.Add(Me.RibbonTabPageMSE)
        Me.Ribbon1.Controls.Add(Me.RibbonTabPage8)
        Me.Ribbon1.Controls.Add(Me.RibbonTabPage11)
        Me.Ribbon1.Controls.Add(Me.RibbonTabPage12)
        Me.Ribbon1.Controls.Add(Me.RibbonTabPage13)
        Me.Ribbon1.Controls.Add(Me.RibbonTabPage9)
        Me.Ribbon1.Controls.Add(Me.RibbonTabPage14)
        Me.Ribbon1.CurrentTabPage = Me.RibbonTabPage1
        Me.Ribbon1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Ribbon1.Id = "Ribbon1"
        Me.Ribbon1.Location = New System.Drawing.Point(0, 0)
        Me.Ribbon1.Name = "Ribbon1"
        Me.Ribbon1.Size = New System.Drawing.Size(1264, 140)
        Me.Ribbon1.TabIndex = 1
        Me.Ribbon1.TabStop = False
        '
        'ApplicationMenu1
        '
        Me.ApplicationMenu1.Id = "ApplicationMenu1"
        Me.ApplicationMenu1.Items.AddRange(New System.Windows.Forms.Control() {Me.ButtonNew, Me.ButtonOpen, Me.ButtonSave, Me.DropDown1, Me.ButtonImport, Me.ButtonPrint, Me.BTN_recentFiles, Me.BTN_CloseProgram})
        Me.ApplicationMenu1.Name = "ApplicationMenu1"
        '
        'ButtonNew
        '
        Me.ButtonNew.Id = "ButtonNew"
        Me.ButtonNew.Name = "ButtonNew"
        Me.ButtonNew.Size = New System.Drawing.Size(200, 26)
        Me.ButtonNew.Text = "New"
        '
        'ButtonOpen
        '
        Me.ButtonOpen.Id = "ButtonOpen"
        Me.ButtonOpen.Name = "ButtonOpen"
        Me.ButtonOpen.Size = New System.Drawing.Size(200, 26)
        Me.ButtonOpen.Text = "Open..."
        '
        'ButtonSave
        '
        Me.ButtonSave.Id = "ButtonSave"
        Me.ButtonSave.Name = "ButtonSave"
        Me.ButtonSave.Size = New System.Drawing.Size(200, 26)
        Me.ButtonSave.Text = "Save"
        '
        'DropDown1
        '
        Me.DropDown1.Id = "DropDown1"
        Me.DropDown1.Name = "DropDown1"
        Me.DropDown1.Size = New System.Drawing.Size(200, 26)
        Me.DropDown1.Text = "Save As"
        '
        'ButtonImport
        '
        Me.ButtonImport.Id = "ButtonImport"
        Me.ButtonImport.Name = "ButtonImport"
        Me.ButtonImport.Size = New System.Drawing.Size(200, 26)
        Me.ButtonImport.Text = "Import..."
        '
        'ButtonPrint
        '
        Me.ButtonPrint.Id = "ButtonPrint"
        Me.ButtonPrint.Name = "ButtonPrint"
        Me.ButtonPrint.Size = New System.Drawing.Size(200, 26)
        Me.ButtonPrint.Text = "Print..."
        '
        'BTN_recentFiles
        '
        Me.BTN_recentFiles.Id = "BTN_recentFiles"
        Me.BTN_recentFiles.Name = "BTN_recentFiles"
        Me.BTN_recentFiles.Size = New System.Drawing.Size(200, 26)
        Me.BTN_recentFiles.Text = "Recent Files"
        '
        'BTN_CloseProgram
        '
        Me.BTN_CloseProgram.Id = "BTN_CloseProgram"
        Me.BTN_CloseProgram.Name = "BTN_CloseProgram"
        Me.BTN_CloseProgram.Size = New System.Drawing.Size(200, 26)
        Me.BTN_CloseProgram.Text = "Close Program"
        '
        'recentDocumentControl
        '
        Me.recentDocumentControl.Id = "recentDocumentControl"
        Me.recentDocumentControl.Name = "recentDocumentControl"
        Me.recentDocumentControl.Size = New System.Drawing.Size(300, 250)
        Me.recentDocumentControl.TabIndex = 0
        Me.recentDocumentControl.Text = "Recent Documents"
        '
        'PopupMenu1
        '
        Me.PopupMenu1.Id = "PopupMenu1"
        Me.PopupMenu1.Items.AddRange(New System.Windows.Forms.Control() {Me.RBTM_EQ_Mononobe, Me.RBTM_EQ_Rigid, Me.RBTM_EQ_Semirigid, Me.RBTM__EQ_RichardsShi, Me.Separator16, Me.RBTM_EQ_WoodAuto, Me.RBTM_EQ_WoodManual, Me.Separator17, Me.RBTM_EQ_User})
        Me.PopupMenu1.Name = "PopupMenu1"
        '
        'RBTM_EQ_Mononobe
        '
        Me.RBTM_EQ_Mononobe.Id = "RBTM_EQ_Mononobe"
        Me.RBTM_EQ_Mononobe.Name = "RBTM_EQ_Mononobe"
        Me.RBTM_EQ_Mononobe.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_EQ_Mononobe.TabIndex = 0
        Me.RBTM_EQ_Mononobe.Text = "Mononobe-Okabe"
        '
        'RBTM_EQ_Rigid
        '
        Me.RBTM_EQ_Rigid.Id = "RBTM_EQ_Rigid"
        Me.RBTM_EQ_Rigid.Name = "RBTM_EQ_Rigid"
        Me.RBTM_EQ_Rigid.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_EQ_Rigid.TabIndex = 1
        Me.RBTM_EQ_Rigid.Text = "Rigid Wall"
        '
        'RBTM_EQ_Semirigid
        '
        Me.RBTM_EQ_Semirigid.Id = "RBTM_EQ_Semirigid"
        Me.RBTM_EQ_Semirigid.Name = "RBTM_EQ_Semirigid"
        Me.RBTM_EQ_Semirigid.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_EQ_Semirigid.TabIndex = 2
        Me.RBTM_EQ_Semirigid.Text = "Semi-rigid Wall"
        '
        'RBTM__EQ_RichardsShi
        '
        Me.RBTM__EQ_RichardsShi.Id = "RBTM__EQ_RichardsShi"
        Me.RBTM__EQ_RichardsShi.Name = "RBTM__EQ_RichardsShi"
        Me.RBTM__EQ_RichardsShi.Size = New System.Drawing.Size(140, 22)
        Me.RBTM__EQ_RichardsShi.TabIndex = 3
        Me.RBTM__EQ_RichardsShi.Text = "Richards-Shi"
        '
        'Separator16
        '
        Me.Separator16.Id = "Separator16"
        Me.Separator16.Name = "Separator16"
        Me.Separator16.Size = New System.Drawing.Size(140, 6)
        Me.Separator16.TabIndex = 4
        Me.Separator16.Orientation = Elegant.Ui.SeparatorOrientation.Horizontal
        '
        'RBTM_EQ_WoodAuto
        '
        Me.RBTM_EQ_WoodAuto.Id = "RBTM_EQ_WoodAuto"
        Me.RBTM_EQ_WoodAuto.Name = "RBTM_EQ_WoodAuto"
        Me.RBTM_EQ_WoodAuto.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_EQ_WoodAuto.TabIndex = 5
        Me.RBTM_EQ_WoodAuto.Text = "Wood (auto)"
        '
        'RBTM_EQ_WoodManual
        '
        Me.RBTM_EQ_WoodManual.Id = "RBTM_EQ_WoodManual"
        Me.RBTM_EQ_WoodManual.Name = "RBTM_EQ_WoodManual"
        Me.RBTM_EQ_WoodManual.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_EQ_WoodManual.TabIndex = 6
        Me.RBTM_EQ_WoodManual.Text = "Wood (manual)"
        '
        'Separator17
        '
        Me.Separator17.Id = "Separator17"
        Me.Separator17.Name = "Separator17"
        Me.Separator17.Size = New System.Drawing.Size(140, 6)
        Me.Separator17.TabIndex = 7
        Me.Separator17.Orientation = Elegant.Ui.SeparatorOrientation.Horizontal
        '
        'RBTM_EQ_User
        '
        Me.RBTM_EQ_User.Id = "RBTM_EQ_User"
        Me.RBTM_EQ_User.Name = "RBTM_EQ_User"
        Me.RBTM_EQ_User.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_EQ_User.TabIndex = 8
        Me.RBTM_EQ_User.Text = "User"
        '
        'PopupMenu2
        '
        Me.PopupMenu2.Id = "PopupMenu2"
        Me.PopupMenu2.Items.AddRange(New System.Windows.Forms.Control() {Me.RBTM_EQ_PAR_Pervious, Me.RBTM_EQ_PAR_Impervious, Me.RBTM_EQ_PAR_Auto})
        Me.PopupMenu2.Name = "PopupMenu2"
        '
        'RBTM_EQ_PAR_Pervious
        '
        Me.RBTM_EQ_PAR_Pervious.Id = "RBTM_EQ_PAR_Pervious"
        Me.RBTM_EQ_PAR_Pervious.Name = "RBTM_EQ_PAR_Pervious"
        Me.RBTM_EQ_PAR_Pervious.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_EQ_PAR_Pervious.TabIndex = 0
        Me.RBTM_EQ_PAR_Pervious.Text = "Pervious"
        '
        'RBTM_EQ_PAR_Impervious
        '
        Me.RBTM_EQ_PAR_Impervious.Id = "RBTM_EQ_PAR_Impervious"
        Me.RBTM_EQ_PAR_Impervious.Name = "RBTM_EQ_PAR_Impervious"
        Me.RBTM_EQ_PAR_Impervious.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_EQ_PAR_Impervious.TabIndex = 1
        Me.RBTM_EQ_PAR_Impervious.Text = "Impervious"
        '
        'RBTM_EQ_PAR_Auto
        '
        Me.RBTM_EQ_PAR_Auto.Id = "RBTM_EQ_PAR_Auto"
        Me.RBTM_EQ_PAR_Auto.Name = "RBTM_EQ_PAR_Auto"
        Me.RBTM_EQ_PAR_Auto.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_EQ_PAR_Auto.TabIndex = 2
        Me.RBTM_EQ_PAR_Auto.Text = "Automatic"
        '
        'PopupMenu3
        '
        Me.PopupMenu3.Id = "PopupMenu3"
        Me.PopupMenu3.Items.AddRange(New System.Windows.Forms.Control() {Me.RBTM_Analysis_Conventional, Me.RBTM_Analysis_Paratie, Me.RBTM_Analysis_Both})
        Me.PopupMenu3.Name = "PopupMenu3"
        '
        'RBTM_Analysis_Conventional
        '
        Me.RBTM_Analysis_Conventional.Id = "RBTM_Analysis_Conventional"
        Me.RBTM_Analysis_Conventional.Name = "RBTM_Analysis_Conventional"
        Me.RBTM_Analysis_Conventional.Size = New System.Drawing.Size(153, 22)
        Me.RBTM_Analysis_Conventional.TabIndex = 0
        Me.RBTM_Analysis_Conventional.Text = "Conventional"
        '
        'RBTM_Analysis_Paratie
        '
        Me.RBTM_Analysis_Paratie.Id = "RBTM_Analysis_Paratie"
        Me.RBTM_Analysis_Paratie.Name = "RBTM_Analysis_Paratie"
        Me.RBTM_Analysis_Paratie.Size = New System.Drawing.Size(153, 22)
        Me.RBTM_Analysis_Paratie.TabIndex = 1
        Me.RBTM_Analysis_Paratie.Text = "Paratie (nonlinear)"
        '
        'RBTM_Analysis_Both
        '
        Me.RBTM_Analysis_Both.Id = "RBTM_Analysis_Both"
        Me.RBTM_Analysis_Both.Name = "RBTM_Analysis_Both"
        Me.RBTM_Analysis_Both.Size = New System.Drawing.Size(153, 22)
        Me.RBTM_Analysis_Both.TabIndex = 2
        Me.RBTM_Analysis_Both.Text = "Both"
        '
        'PopupMenu4
        '
        Me.PopupMenu4.Id = "PopupMenu4"
        Me.PopupMenu4.Items.AddRange(New System.Windows.Forms.Control() {Me.TOG_CF_TAB_0, Me.TOG_CF_TAB_1, Me.TOG_CF_TAB_2, Me.TOG_CF_TAB_3})
        Me.PopupMenu4.Name = "PopupMenu4"
        '
        'TOG_CF_TAB_0
        '
        Me.TOG_CF_TAB_0.Id = "TOG_CF_TAB_0"
        Me.TOG_CF_TAB_0.Name = "TOG_CF_TAB_0"
        Me.TOG_CF_TAB_0.RadioGroupName = "CF_TAB"
        Me.TOG_CF_TAB_0.Size = New System.Drawing.Size(140, 22)
        Me.TOG_CF_TAB_0.TabIndex = 0
        Me.TOG_CF_TAB_0.Text = "Top Left"
        '
        'TOG_CF_TAB_1
        '
        Me.TOG_CF_TAB_1.Id = "TOG_CF_TAB_1"
        Me.TOG_CF_TAB_1.Name = "TOG_CF_TAB_1"
        Me.TOG_CF_TAB_1.RadioGroupName = "CF_TAB"
        Me.TOG_CF_TAB_1.Size = New System.Drawing.Size(140, 22)
        Me.TOG_CF_TAB_1.TabIndex = 1
        Me.TOG_CF_TAB_1.Text = "Top Right"
        '
        'TOG_CF_TAB_2
        '
        Me.TOG_CF_TAB_2.Id = "TOG_CF_TAB_2"
        Me.TOG_CF_TAB_2.Name = "TOG_CF_TAB_2"
        Me.TOG_CF_TAB_2.RadioGroupName = "CF_TAB"
        Me.TOG_CF_TAB_2.Size = New System.Drawing.Size(140, 22)
        Me.TOG_CF_TAB_2.TabIndex = 2
        Me.TOG_CF_TAB_2.Text = "Bottom Left"
        '
        'TOG_CF_TAB_3
        '
        Me.TOG_CF_TAB_3.Id = "TOG_CF_TAB_3"
        Me.TOG_CF_TAB_3.Name = "TOG_CF_TAB_3"
        Me.TOG_CF_TAB_3.RadioGroupName = "CF_TAB"
        Me.TOG_CF_TAB_3.Size = New System.Drawing.Size(140, 22)
        Me.TOG_CF_TAB_3.TabIndex = 3
        Me.TOG_CF_TAB_3.Text = "Bottom Right"
        '
        'PopupMenu5
        '
        Me.PopupMenu5.Id = "PopupMenu5"
        Me.PopupMenu5.Items.AddRange(New System.Windows.Forms.Control() {Me.RBTM_SCODE_None, Me.Separator9, Me.RBTM_SCODE_EUR1, Me.RBTM_SCODE_EUR2, Me.Separator10, Me.RBTM_SCODE_ITA1, Me.RBTM_SCODE_ITA2, Me.RBTM_SCODE_ITA3, Me.RBTM_SCODE_ITA5, Me.Separator11, Me.RBTM_SCODE_UseMulti, Me.Separator20, Me.BTN_SelectSoilCode, Me.Separator21, Me.BTN_CurrentSoilCodeSettings})
        Me.PopupMenu5.Name = "PopupMenu5"
        '
        'RBTM_SCODE_None
        '
        Me.RBTM_SCODE_None.Id = "RBTM_SCODE_None"
        Me.RBTM_SCODE_None.Name = "RBTM_SCODE_None"
        Me.RBTM_SCODE_None.Size = New System.Drawing.Size(166, 22)
        Me.RBTM_SCODE_None.TabIndex = 0
        Me.RBTM_SCODE_None.Text = "No Code"
        '
        'Separator9
        '
        Me.Separator9.Id = "Separator9"
        Me.Separator9.Name = "Separator9"
        Me.Separator9.Size = New System.Drawing.Size(166, 6)
        Me.Separator9.TabIndex = 1
        Me.Separator9.Orientation = Elegant.Ui.SeparatorOrientation.Horizontal
        '
        'RBTM_SCODE_EUR1
        '
        Me.RBTM_SCODE_EUR1.Id = "RBTM_SCODE_EUR1"
        Me.RBTM_SCODE_EUR1.Name = "RBTM_SCODE_EUR1"
        Me.RBTM_SCODE_EUR1.Size = New System.Drawing.Size(166, 22)
        Me.RBTM_SCODE_EUR1.TabIndex = 2
        Me.RBTM_SCODE_EUR1.Text = "Eurocode 7 (DA1)"
        '
        'RBTM_SCODE_EUR2
        '
        Me.RBTM_SCODE_EUR2.Id = "RBTM_SCODE_EUR2"
        Me.RBTM_SCODE_EUR2.Name = "RBTM_SCODE_EUR2"
        Me.RBTM_SCODE_EUR2.Size = New System.Drawing.Size(166, 22)
        Me.RBTM_SCODE_EUR2.TabIndex = 3
        Me.RBTM_SCODE_EUR2.Text = "Eurocode 7 (DA2)"
        '
        'Separator10
        '
        Me.Separator10.Id = "Separator10"
        Me.Separator10.Name = "Separator10"
        Me.Separator10.Size = New System.Drawing.Size(166, 6)
        Me.Separator10.TabIndex = 4
        Me.Separator10.Orientation = Elegant.Ui.SeparatorOrientation.Horizontal
        '
        'RBTM_SCODE_ITA1
        '
        Me.RBTM_SCODE_ITA1.Id = "RBTM_SCODE_ITA1"
        Me.RBTM_SCODE_ITA1.Name = "RBTM_SCODE_ITA1"
        Me.RBTM_SCODE_ITA1.Size = New System.Drawing.Size(166, 22)
        Me.RBTM_SCODE_ITA1.TabIndex = 5
        Me.RBTM_SCODE_ITA1.Text = "NTC 2008 (A1)"
        '
        'RBTM_SCODE_ITA2
        '
        Me.RBTM_SCODE_ITA2.Id = "RBTM_SCODE_ITA2"
        Me.RBTM_SCODE_ITA2.Name = "RBTM_SCODE_ITA2"
        Me.RBTM_SCODE_ITA2.Size = New System.Drawing.Size(166, 22)
        Me.RBTM_SCODE_ITA2.TabIndex = 6
        Me.RBTM_SCODE_ITA2.Text = "NTC 2008 (A2)"
        '
        'RBTM_SCODE_ITA3
        '
        Me.RBTM_SCODE_ITA3.Id = "RBTM_SCODE_ITA3"
        Me.RBTM_SCODE_ITA3.Name = "RBTM_SCODE_ITA3"
        Me.RBTM_SCODE_ITA3.Size = New System.Drawing.Size(166, 22)
        Me.RBTM_SCODE_ITA3.TabIndex = 7
        Me.RBTM_SCODE_ITA3.Text = "NTC 2008 (A3)"
        '
        'RBTM_SCODE_ITA5
        '
        Me.RBTM_SCODE_ITA5.Id = "RBTM_SCODE_ITA5"
        Me.RBTM_SCODE_ITA5.Name = "RBTM_SCODE_ITA5"
        Me.RBTM_SCODE_ITA5.Size = New System.Drawing.Size(166, 22)
        Me.RBTM_SCODE_ITA5.TabIndex = 8
        Me.RBTM_SCODE_ITA5.Text = "NTC 2018"
        '
        'Separator11
        '
        Me.Separator11.Id = "Separator11"
        Me.Separator11.Name = "Separator11"
        Me.Separator11.Size = New System.Drawing.Size(166, 6)
        Me.Separator11.TabIndex = 9
        Me.Separator11.Orientation = Elegant.Ui.SeparatorOrientation.Horizontal
        '
        'RBTM_SCODE_UseMulti
        '
        Me.RBTM_SCODE_UseMulti.Id = "RBTM_SCODE_UseMulti"
        Me.RBTM_SCODE_UseMulti.Name = "RBTM_SCODE_UseMulti"
        Me.RBTM_SCODE_UseMulti.Size = New System.Drawing.Size(166, 22)
        Me.RBTM_SCODE_UseMulti.TabIndex = 10
        Me.RBTM_SCODE_UseMulti.Text = "Multiple Codes"
        '
        'Separator20
        '
        Me.Separator20.Id = "Separator20"
        Me.Separator20.Name = "Separator20"
        Me.Separator20.Size = New System.Drawing.Size(166, 6)
        Me.Separator20.TabIndex = 11
        Me.Separator20.Orientation = Elegant.Ui.SeparatorOrientation.Horizontal
        '
        'BTN_SelectSoilCode
        '
        Me.BTN_SelectSoilCode.Id = "BTN_SelectSoilCode"
        Me.BTN_SelectSoilCode.Name = "BTN_SelectSoilCode"
        Me.BTN_SelectSoilCode.Size = New System.Drawing.Size(166, 22)
        Me.BTN_SelectSoilCode.TabIndex = 12
        Me.BTN_SelectSoilCode.Text = "Select Code..."
        '
        'Separator21
        '
        Me.Separator21.Id = "Separator21"
        Me.Separator21.Name = "Separator21"
        Me.Separator21.Size = New System.Drawing.Size(166, 6)
        Me.Separator21.TabIndex = 13
        Me.Separator21.Orientation = Elegant.Ui.SeparatorOrientation.Horizontal
        '
        'BTN_CurrentSoilCodeSettings
        '
        Me.BTN_CurrentSoilCodeSettings.Id = "BTN_CurrentSoilCodeSettings"
        Me.BTN_CurrentSoilCodeSettings.Name = "BTN_CurrentSoilCodeSettings"
        Me.BTN_CurrentSoilCodeSettings.Size = New System.Drawing.Size(166, 22)
        Me.BTN_CurrentSoilCodeSettings.TabIndex = 14
        Me.BTN_CurrentSoilCodeSettings.Text = "Current Code Settings"
        '
        'PopupMenu6
        '
        Me.PopupMenu6.Id = "PopupMenu6"
        Me.PopupMenu6.Items.AddRange(New System.Windows.Forms.Control() {Me.RBTM_Drained_Drained, Me.RBTM_Drained_Undrained, Me.RBTM_Drained_SelectUndrained})
        Me.PopupMenu6.Name = "PopupMenu6"
        '
        'RBTM_Drained_Drained
        '
        Me.RBTM_Drained_Drained.Id = "RBTM_Drained_Drained"
        Me.RBTM_Drained_Drained.Name = "RBTM_Drained_Drained"
        Me.RBTM_Drained_Drained.Size = New System.Drawing.Size(147, 22)
        Me.RBTM_Drained_Drained.TabIndex = 0
        Me.RBTM_Drained_Drained.Text = "Drained"
        '
        'RBTM_Drained_Undrained
        '
        Me.RBTM_Drained_Undrained.Id = "RBTM_Drained_Undrained"
        Me.RBTM_Drained_Undrained.Name = "RBTM_Drained_Undrained"
        Me.RBTM_Drained_Undrained.Size = New System.Drawing.Size(147, 22)
        Me.RBTM_Drained_Undrained.TabIndex = 1
        Me.RBTM_Drained_Undrained.Text = "Undrained"
        '
        'RBTM_Drained_SelectUndrained
        '
        Me.RBTM_Drained_SelectUndrained.Id = "RBTM_Drained_SelectUndrained"
        Me.RBTM_Drained_SelectUndrained.Name = "RBTM_Drained_SelectUndrained"
        Me.RBTM_Drained_SelectUndrained.Size = New System.Drawing.Size(147, 22)
        Me.RBTM_Drained_SelectUndrained.TabIndex = 2
        Me.RBTM_Drained_SelectUndrained.Text = "Selected Undrained"
        '
        'PopupMenu7
        '
        Me.PopupMenu7.Id = "PopupMenu7"
        Me.PopupMenu7.Items.AddRange(New System.Windows.Forms.Control() {Me.RBTM_Water_Hydrostatic, Me.RBTM_Water_SimpleFlow, Me.RBTM_Water_Flownet, Me.RBTM_Water_UserMode})
        Me.PopupMenu7.Name = "PopupMenu7"
        '
        'RBTM_Water_Hydrostatic
        '
        Me.RBTM_Water_Hydrostatic.Id = "RBTM_Water_Hydrostatic"
        Me.RBTM_Water_Hydrostatic.Name = "RBTM_Water_Hydrostatic"
        Me.RBTM_Water_Hydrostatic.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_Water_Hydrostatic.TabIndex = 0
        Me.RBTM_Water_Hydrostatic.Text = "Hydrostatic"
        '
        'RBTM_Water_SimpleFlow
        '
        Me.RBTM_Water_SimpleFlow.Id = "RBTM_Water_SimpleFlow"
        Me.RBTM_Water_SimpleFlow.Name = "RBTM_Water_SimpleFlow"
        Me.RBTM_Water_SimpleFlow.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_Water_SimpleFlow.TabIndex = 1
        Me.RBTM_Water_SimpleFlow.Text = "Simplified Flow"
        '
        'RBTM_Water_Flownet
        '
        Me.RBTM_Water_Flownet.Id = "RBTM_Water_Flownet"
        Me.RBTM_Water_Flownet.Name = "RBTM_Water_Flownet"
        Me.RBTM_Water_Flownet.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_Water_Flownet.TabIndex = 2
        Me.RBTM_Water_Flownet.Text = "Flow Net"
        '
        'RBTM_Water_UserMode
        '
        Me.RBTM_Water_UserMode.Id = "RBTM_Water_UserMode"
        Me.RBTM_Water_UserMode.Name = "RBTM_Water_UserMode"
        Me.RBTM_Water_UserMode.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_Water_UserMode.TabIndex = 3
        Me.RBTM_Water_UserMode.Text = "User Pressures"
        '
        'PopupMenu8
        '
        Me.PopupMenu8.Id = "PopupMenu8"
        Me.PopupMenu8.Items.AddRange(New System.Windows.Forms.Control() {Me.RBTM_DR_D_No, Me.RBTM_DR_D_Coulomb})
        Me.PopupMenu8.Name = "PopupMenu8"
        '
        'RBTM_DR_D_No
        '
        Me.RBTM_DR_D_No.Id = "RBTM_DR_D_No"
        Me.RBTM_DR_D_No.Name = "RBTM_DR_D_No"
        Me.RBTM_DR_D_No.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_DR_D_No.TabIndex = 0
        Me.RBTM_DR_D_No.Text = "No Friction"
        '
        'RBTM_DR_D_Coulomb
        '
        Me.RBTM_DR_D_Coulomb.Id = "RBTM_DR_D_Coulomb"
        Me.RBTM_DR_D_Coulomb.Name = "RBTM_DR_D_Coulomb"
        Me.RBTM_DR_D_Coulomb.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_DR_D_Coulomb.TabIndex = 1
        Me.RBTM_DR_D_Coulomb.Text = "Coulomb"
        '
        'PopupMenu9
        '
        Me.PopupMenu9.Id = "PopupMenu9"
        Me.PopupMenu9.Items.AddRange(New System.Windows.Forms.Control() {Me.RBTM_RES_D_Ignore, Me.RBTM_RES_D_Coulomb, Me.RBTM_RES_D_Caquot, Me.RBTM_RED_D_Lancellotta})
        Me.PopupMenu9.Name = "PopupMenu9"
        '
        'RBTM_RES_D_Ignore
        '
        Me.RBTM_RES_D_Ignore.Id = "RBTM_RES_D_Ignore"
        Me.RBTM_RES_D_Ignore.Name = "RBTM_RES_D_Ignore"
        Me.RBTM_RES_D_Ignore.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_RES_D_Ignore.TabIndex = 0
        Me.RBTM_RES_D_Ignore.Text = "No Friction"
        '
        'RBTM_RES_D_Coulomb
        '
        Me.RBTM_RES_D_Coulomb.Id = "RBTM_RES_D_Coulomb"
        Me.RBTM_RES_D_Coulomb.Name = "RBTM_RES_D_Coulomb"
        Me.RBTM_RES_D_Coulomb.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_RES_D_Coulomb.TabIndex = 1
        Me.RBTM_RES_D_Coulomb.Text = "Coulomb"
        '
        'RBTM_RES_D_Caquot
        '
        Me.RBTM_RES_D_Caquot.Id = "RBTM_RES_D_Caquot"
        Me.RBTM_RES_D_Caquot.Name = "RBTM_RES_D_Caquot"
        Me.RBTM_RES_D_Caquot.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_RES_D_Caquot.TabIndex = 2
        Me.RBTM_RES_D_Caquot.Text = "Caquot"
        '
        'RBTM_RED_D_Lancellotta
        '
        Me.RBTM_RED_D_Lancellotta.Id = "RBTM_RED_D_Lancellotta"
        Me.RBTM_RED_D_Lancellotta.Name = "RBTM_RED_D_Lancellotta"
        Me.RBTM_RED_D_Lancellotta.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_RED_D_Lancellotta.TabIndex = 3
        Me.RBTM_RED_D_Lancellotta.Text = "Lancellotta"
        '
        'PopupMenu10
        '
        Me.PopupMenu10.Id = "PopupMenu10"
        Me.PopupMenu10.Items.AddRange(New System.Windows.Forms.Control() {Me.RBTM_DR_D_No2, Me.RBTM_DR_D_Coulomb2})
        Me.PopupMenu10.Name = "PopupMenu10"
        '
        'RBTM_DR_D_No2
        '
        Me.RBTM_DR_D_No2.Id = "RBTM_DR_D_No2"
        Me.RBTM_DR_D_No2.Name = "RBTM_DR_D_No2"
        Me.RBTM_DR_D_No2.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_DR_D_No2.TabIndex = 0
        Me.RBTM_DR_D_No2.Text = "No Friction"
        '
        'RBTM_DR_D_Coulomb2
        '
        Me.RBTM_DR_D_Coulomb2.Id = "RBTM_DR_D_Coulomb2"
        Me.RBTM_DR_D_Coulomb2.Name = "RBTM_DR_D_Coulomb2"
        Me.RBTM_DR_D_Coulomb2.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_DR_D_Coulomb2.TabIndex = 1
        Me.RBTM_DR_D_Coulomb2.Text = "Coulomb"
        '
        'PopupMenu11
        '
        Me.PopupMenu11.Id = "PopupMenu11"
        Me.PopupMenu11.Items.AddRange(New System.Windows.Forms.Control() {Me.RBTM_RES_D_Ignore2, Me.RBTM_RES_D_Columb2, Me.RBTM_RES_D_Caquot2, Me.RBTM_RES_D_Lancellotta2})
        Me.PopupMenu11.Name = "PopupMenu11"
        '
        'RBTM_RES_D_Ignore2
        '
        Me.RBTM_RES_D_Ignore2.Id = "RBTM_RES_D_Ignore2"
        Me.RBTM_RES_D_Ignore2.Name = "RBTM_RES_D_Ignore2"
        Me.RBTM_RES_D_Ignore2.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_RES_D_Ignore2.TabIndex = 0
        Me.RBTM_RES_D_Ignore2.Text = "No Friction"
        '
        'RBTM_RES_D_Columb2
        '
        Me.RBTM_RES_D_Columb2.Id = "RBTM_RES_D_Columb2"
        Me.RBTM_RES_D_Columb2.Name = "RBTM_RES_D_Columb2"
        Me.RBTM_RES_D_Columb2.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_RES_D_Columb2.TabIndex = 1
        Me.RBTM_RES_D_Columb2.Text = "Coulomb"
        '
        'RBTM_RES_D_Caquot2
        '
        Me.RBTM_RES_D_Caquot2.Id = "RBTM_RES_D_Caquot2"
        Me.RBTM_RES_D_Caquot2.Name = "RBTM_RES_D_Caquot2"
        Me.RBTM_RES_D_Caquot2.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_RES_D_Caquot2.TabIndex = 2
        Me.RBTM_RES_D_Caquot2.Text = "Caquot"
        '
        'RBTM_RES_D_Lancellotta2
        '
        Me.RBTM_RES_D_Lancellotta2.Id = "RBTM_RES_D_Lancellotta2"
        Me.RBTM_RES_D_Lancellotta2.Name = "RBTM_RES_D_Lancellotta2"
        Me.RBTM_RES_D_Lancellotta2.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_RES_D_Lancellotta2.TabIndex = 3
        Me.RBTM_RES_D_Lancellotta2.Text = "Lancellotta"
        '
        'PopupMenu12
        '
        Me.PopupMenu12.Id = "PopupMenu12"
        Me.PopupMenu12.Items.AddRange(New System.Windows.Forms.Control() {Me.RBTM_Drive_Ka, Me.RBTM_Drive_Ko, Me.RBTM_Drive_Peck, Me.RBTM_Drive_CustomTrap, Me.RBTM_Drive_FHWA, Me.RBTM_Drive_TwoStep, Me.RBTM_Drive_User})
        Me.PopupMenu12.Name = "PopupMenu12"
        '
        'RBTM_Drive_Ka
        '
        Me.RBTM_Drive_Ka.Id = "RBTM_Drive_Ka"
        Me.RBTM_Drive_Ka.Name = "RBTM_Drive_Ka"
        Me.RBTM_Drive_Ka.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_Drive_Ka.TabIndex = 0
        Me.RBTM_Drive_Ka.Text = "Active"
        '
        'RBTM_Drive_Ko
        '
        Me.RBTM_Drive_Ko.Id = "RBTM_Drive_Ko"
        Me.RBTM_Drive_Ko.Name = "RBTM_Drive_Ko"
        Me.RBTM_Drive_Ko.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_Drive_Ko.TabIndex = 1
        Me.RBTM_Drive_Ko.Text = "At Rest"
        '
        'RBTM_Drive_Peck
        '
        Me.RBTM_Drive_Peck.Id = "RBTM_Drive_Peck"
        Me.RBTM_Drive_Peck.Name = "RBTM_Drive_Peck"
        Me.RBTM_Drive_Peck.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_Drive_Peck.TabIndex = 2
        Me.RBTM_Drive_Peck.Text = "Peck"
        '
        'RBTM_Drive_CustomTrap
        '
        Me.RBTM_Drive_CustomTrap.Id = "RBTM_Drive_CustomTrap"
        Me.RBTM_Drive_CustomTrap.Name = "RBTM_Drive_CustomTrap"
        Me.RBTM_Drive_CustomTrap.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_Drive_CustomTrap.TabIndex = 3
        Me.RBTM_Drive_CustomTrap.Text = "Trapezoidal"
        '
        'RBTM_Drive_FHWA
        '
        Me.RBTM_Drive_FHWA.Id = "RBTM_Drive_FHWA"
        Me.RBTM_Drive_FHWA.Name = "RBTM_Drive_FHWA"
        Me.RBTM_Drive_FHWA.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_Drive_FHWA.TabIndex = 4
        Me.RBTM_Drive_FHWA.Text = "FHWA"
        '
        'RBTM_Drive_TwoStep
        '
        Me.RBTM_Drive_TwoStep.Id = "RBTM_Drive_TwoStep"
        Me.RBTM_Drive_TwoStep.Name = "RBTM_Drive_TwoStep"
        Me.RBTM_Drive_TwoStep.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_Drive_TwoStep.TabIndex = 5
        Me.RBTM_Drive_TwoStep.Text = "Two Step"
        '
        'RBTM_Drive_User
        '
        Me.RBTM_Drive_User.Id = "RBTM_Drive_User"
        Me.RBTM_Drive_User.Name = "RBTM_Drive_User"
        Me.RBTM_Drive_User.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_Drive_User.TabIndex = 6
        Me.RBTM_Drive_User.Text = "User"
        '
        'PopupMenu13
        '
        Me.PopupMenu13.Id = "PopupMenu13"
        Me.PopupMenu13.Items.AddRange(New System.Windows.Forms.Control() {Me.RBTM_SupportMode_Normal, Me.RBTM_SupportMode_Trib})
        Me.PopupMenu13.Name = "PopupMenu13"
        '
        'RBTM_SupportMode_Normal
        '
        Me.RBTM_SupportMode_Normal.Id = "RBTM_SupportMode_Normal"
        Me.RBTM_SupportMode_Normal.Name = "RBTM_SupportMode_Normal"
        Me.RBTM_SupportMode_Normal.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_SupportMode_Normal.TabIndex = 0
        Me.RBTM_SupportMode_Normal.Text = "Normal"
        '
        'RBTM_SupportMode_Trib
        '
        Me.RBTM_SupportMode_Trib.Id = "RBTM_SupportMode_Trib"
        Me.RBTM_SupportMode_Trib.Name = "RBTM_SupportMode_Trib"
        Me.RBTM_SupportMode_Trib.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_SupportMode_Trib.TabIndex = 1
        Me.RBTM_SupportMode_Trib.Text = "Tributary Area"
        '
        'PopupMenu14
        '
        Me.PopupMenu14.Id = "PopupMenu14"
        Me.PopupMenu14.Items.AddRange(New System.Windows.Forms.Control() {Me.RBTM_CANT_Free, Me.RBTM_CANT_Fixed})
        Me.PopupMenu14.Name = "PopupMenu14"
        '
        'RBTM_CANT_Free
        '
        Me.RBTM_CANT_Free.Id = "RBTM_CANT_Free"
        Me.RBTM_CANT_Free.Name = "RBTM_CANT_Free"
        Me.RBTM_CANT_Free.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_CANT_Free.TabIndex = 0
        Me.RBTM_CANT_Free.Text = "Free"
        '
        'RBTM_CANT_Fixed
        '
        Me.RBTM_CANT_Fixed.Id = "RBTM_CANT_Fixed"
        Me.RBTM_CANT_Fixed.Name = "RBTM_CANT_Fixed"
        Me.RBTM_CANT_Fixed.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_CANT_Fixed.TabIndex = 1
        Me.RBTM_CANT_Fixed.Text = "Fixed"
        '
        'PopupMenu15
        '
        Me.PopupMenu15.Id = "PopupMenu15"
        Me.PopupMenu15.Items.AddRange(New System.Windows.Forms.Control() {Me.RBTM_DR_Below_Normal, Me.RBTM_DR_Below_Zero, Me.RBTM_DR_Below_Ka})
        Me.PopupMenu15.Name = "PopupMenu15"
        '
        'RBTM_DR_Below_Normal
        '
        Me.RBTM_DR_Below_Normal.Id = "RBTM_DR_Below_Normal"
        Me.RBTM_DR_Below_Normal.Name = "RBTM_DR_Below_Normal"
        Me.RBTM_DR_Below_Normal.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_DR_Below_Normal.TabIndex = 0
        Me.RBTM_DR_Below_Normal.Text = "Normal"
        '
        'RBTM_DR_Below_Zero
        '
        Me.RBTM_DR_Below_Zero.Id = "RBTM_DR_Below_Zero"
        Me.RBTM_DR_Below_Zero.Name = "RBTM_DR_Below_Zero"
        Me.RBTM_DR_Below_Zero.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_DR_Below_Zero.TabIndex = 1
        Me.RBTM_DR_Below_Zero.Text = "Zero"
        '
        'RBTM_DR_Below_Ka
        '
        Me.RBTM_DR_Below_Ka.Id = "RBTM_DR_Below_Ka"
        Me.RBTM_DR_Below_Ka.Name = "RBTM_DR_Below_Ka"
        Me.RBTM_DR_Below_Ka.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_DR_Below_Ka.TabIndex = 2
        Me.RBTM_DR_Below_Ka.Text = "Active"
        '
        'PopupMenu16
        '
        Me.PopupMenu16.Id = "PopupMenu16"
        Me.PopupMenu16.Items.AddRange(New System.Windows.Forms.Control() {Me.RBTM_RES_Kp, Me.RBTM_RES_Ko, Me.RBTM_RES_KoMult, Me.RBTM_RES_KpDivide})
        Me.PopupMenu16.Name = "PopupMenu16"
        '
        'RBTM_RES_Kp
        '
        Me.RBTM_RES_Kp.Id = "RBTM_RES_Kp"
        Me.RBTM_RES_Kp.Name = "RBTM_RES_Kp"
        Me.RBTM_RES_Kp.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_RES_Kp.TabIndex = 0
        Me.RBTM_RES_Kp.Text = "Passive"
        '
        'RBTM_RES_Ko
        '
        Me.RBTM_RES_Ko.Id = "RBTM_RES_Ko"
        Me.RBTM_RES_Ko.Name = "RBTM_RES_Ko"
        Me.RBTM_RES_Ko.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_RES_Ko.TabIndex = 1
        Me.RBTM_RES_Ko.Text = "At Rest"
        '
        'RBTM_RES_KoMult
        '
        Me.RBTM_RES_KoMult.Id = "RBTM_RES_KoMult"
        Me.RBTM_RES_KoMult.Name = "RBTM_RES_KoMult"
        Me.RBTM_RES_KoMult.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_RES_KoMult.TabIndex = 2
        Me.RBTM_RES_KoMult.Text = "Ko Multiplier"
        '
        'RBTM_RES_KpDivide
        '
        Me.RBTM_RES_KpDivide.Id = "RBTM_RES_KpDivide"
        Me.RBTM_RES_KpDivide.Name = "RBTM_RES_KpDivide"
        Me.RBTM_RES_KpDivide.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_RES_KpDivide.TabIndex = 3
        Me.RBTM_RES_KpDivide.Text = "Kp / FS"
        '
        'PopupMenu17
        '
        Me.PopupMenu17.Id = "PopupMenu17"
        Me.PopupMenu17.Items.AddRange(New System.Windows.Forms.Control() {Me.RBTM_WALL1_D_No, Me.RBTM_WALL1_D_PerCent, Me.RBTM_WALL1_D_SetD})
        Me.PopupMenu17.Name = "PopupMenu17"
        '
        'RBTM_WALL1_D_No
        '
        Me.RBTM_WALL1_D_No.Id = "RBTM_WALL1_D_No"
        Me.RBTM_WALL1_D_No.Name = "RBTM_WALL1_D_No"
        Me.RBTM_WALL1_D_No.Size = New System.Drawing.Size(184, 22)
        Me.RBTM_WALL1_D_No.TabIndex = 0
        Me.RBTM_WALL1_D_No.Text = "No Friction"
        '
        'RBTM_WALL1_D_PerCent
        '
        Me.RBTM_WALL1_D_PerCent.Id = "RBTM_WALL1_D_PerCent"
        Me.RBTM_WALL1_D_PerCent.Name = "RBTM_WALL1_D_PerCent"
        Me.RBTM_WALL1_D_PerCent.Size = New System.Drawing.Size(184, 22)
        Me.RBTM_WALL1_D_PerCent.TabIndex = 1
        Me.RBTM_WALL1_D_PerCent.Text = "Percent of Soil Friction"
        '
        'RBTM_WALL1_D_SetD
        '
        Me.RBTM_WALL1_D_SetD.Id = "RBTM_WALL1_D_SetD"
        Me.RBTM_WALL1_D_SetD.Name = "RBTM_WALL1_D_SetD"
        Me.RBTM_WALL1_D_SetD.Size = New System.Drawing.Size(184, 22)
        Me.RBTM_WALL1_D_SetD.TabIndex = 2
        Me.RBTM_WALL1_D_SetD.Text = "Set Angle"
        '
        'PopupMenu18
        '
        Me.PopupMenu18.Id = "PopupMenu18"
        Me.PopupMenu18.Items.AddRange(New System.Windows.Forms.Control() {Me.RBTM_WALL2_D_No, Me.RBTM_WALL2_D_PerCent, Me.RBTM_WALL2_D_Set})
        Me.PopupMenu18.Name = "PopupMenu18"
        '
        'RBTM_WALL2_D_No
        '
        Me.RBTM_WALL2_D_No.Id = "RBTM_WALL2_D_No"
        Me.RBTM_WALL2_D_No.Name = "RBTM_WALL2_D_No"
        Me.RBTM_WALL2_D_No.Size = New System.Drawing.Size(184, 22)
        Me.RBTM_WALL2_D_No.TabIndex = 0
        Me.RBTM_WALL2_D_No.Text = "No Friction"
        '
        'RBTM_WALL2_D_PerCent
        '
        Me.RBTM_WALL2_D_PerCent.Id = "RBTM_WALL2_D_PerCent"
        Me.RBTM_WALL2_D_PerCent.Name = "RBTM_WALL2_D_PerCent"
        Me.RBTM_WALL2_D_PerCent.Size = New System.Drawing.Size(184, 22)
        Me.RBTM_WALL2_D_PerCent.TabIndex = 1
        Me.RBTM_WALL2_D_PerCent.Text = "Percent of Soil Friction"
        '
        'RBTM_WALL2_D_Set
        '
        Me.RBTM_WALL2_D_Set.Id = "RBTM_WALL2_D_Set"
        Me.RBTM_WALL2_D_Set.Name = "RBTM_WALL2_D_Set"
        Me.RBTM_WALL2_D_Set.Size = New System.Drawing.Size(184, 22)
        Me.RBTM_WALL2_D_Set.TabIndex = 2
        Me.RBTM_WALL2_D_Set.Text = "Set Angle"
        '
        'PopupMenu19
        '
        Me.PopupMenu19.Id = "PopupMenu19"
        Me.PopupMenu19.Items.AddRange(New System.Windows.Forms.Control() {Me.RBTM_Change_Add, Me.RBTM_Change_EraseStageAll, Me.RBTM_Change_EraseAll})
        Me.PopupMenu19.Name = "PopupMenu19"
        '
        'RBTM_Change_Add
        '
        Me.RBTM_Change_Add.Id = "RBTM_Change_Add"
        Me.RBTM_Change_Add.Name = "RBTM_Change_Add"
        Me.RBTM_Change_Add.Size = New System.Drawing.Size(153, 22)
        Me.RBTM_Change_Add.TabIndex = 0
        Me.RBTM_Change_Add.Text = "Add Change"
        '
        'RBTM_Change_EraseStageAll
        '
        Me.RBTM_Change_EraseStageAll.Id = "RBTM_Change_EraseStageAll"
        Me.RBTM_Change_EraseStageAll.Name = "RBTM_Change_EraseStageAll"
        Me.RBTM_Change_EraseStageAll.Size = New System.Drawing.Size(153, 22)
        Me.RBTM_Change_EraseStageAll.TabIndex = 1
        Me.RBTM_Change_EraseStageAll.Text = "Erase Stage Changes"
        '
        'RBTM_Change_EraseAll
        '
        Me.RBTM_Change_EraseAll.Id = "RBTM_Change_EraseAll"
        Me.RBTM_Change_EraseAll.Name = "RBTM_Change_EraseAll"
        Me.RBTM_Change_EraseAll.Size = New System.Drawing.Size(153, 22)
        Me.RBTM_Change_EraseAll.TabIndex = 2
        Me.RBTM_Change_EraseAll.Text = "Erase All Changes"
        '
        'PopupMenu20
        '
        Me.PopupMenu20.Id = "PopupMenu20"
        Me.PopupMenu20.Items.AddRange(New System.Windows.Forms.Control() {Me.RBTM_ALL_EC3_2007, Me.RBTM_ALL_ASD9, Me.RBTM_ALL_LRFD13th, Me.RBTM_ALL_Italian_UNI, Me.RBTM_ALL_NTC_2008, Me.RBTM_ALL_BS_Steel, Me.Separator12, Me.RBTM_ALL_Other, Me.RBTM_ALLother_EC3_1993, Me.RBTM_ALLother_LRFD2nd, Me.RBTM_ALLother_LRFD2000, Me.RBTM_ALLother_AASHTO_ASD, Me.RBTM_ALLother_AASHTO_ULT00})
        Me.PopupMenu20.Name = "PopupMenu20"
        '
        'RBTM_ALL_EC3_2007
        '
        Me.RBTM_ALL_EC3_2007.Id = "RBTM_ALL_EC3_2007"
        Me.RBTM_ALL_EC3_2007.Name = "RBTM_ALL_EC3_2007"
        Me.RBTM_ALL_EC3_2007.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_ALL_EC3_2007.TabIndex = 0
        Me.RBTM_ALL_EC3_2007.Text = "EC3 2007"
        '
        'RBTM_ALL_ASD9
        '
        Me.RBTM_ALL_ASD9.Id = "RBTM_ALL_ASD9"
        Me.RBTM_ALL_ASD9.Name = "RBTM_ALL_ASD9"
        Me.RBTM_ALL_ASD9.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_ALL_ASD9.TabIndex = 1
        Me.RBTM_ALL_ASD9.Text = "AISC ASD 9th"
        '
        'RBTM_ALL_LRFD13th
        '
        Me.RBTM_ALL_LRFD13th.Id = "RBTM_ALL_LRFD13th"
        Me.RBTM_ALL_LRFD13th.Name = "RBTM_ALL_LRFD13th"
        Me.RBTM_ALL_LRFD13th.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_ALL_LRFD13th.TabIndex = 2
        Me.RBTM_ALL_LRFD13th.Text = "AISC LRFD 13th"
        '
        'RBTM_ALL_Italian_UNI
        '
        Me.RBTM_ALL_Italian_UNI.Id = "RBTM_ALL_Italian_UNI"
        Me.RBTM_ALL_Italian_UNI.Name = "RBTM_ALL_Italian_UNI"
        Me.RBTM_ALL_Italian_UNI.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_ALL_Italian_UNI.TabIndex = 3
        Me.RBTM_ALL_Italian_UNI.Text = "Italian UNI"
        '
        'RBTM_ALL_NTC_2008
        '
        Me.RBTM_ALL_NTC_2008.Id = "RBTM_ALL_NTC_2008"
        Me.RBTM_ALL_NTC_2008.Name = "RBTM_ALL_NTC_2008"
        Me.RBTM_ALL_NTC_2008.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_ALL_NTC_2008.TabIndex = 4
        Me.RBTM_ALL_NTC_2008.Text = "NTC 2008"
        '
        'RBTM_ALL_BS_Steel
        '
        Me.RBTM_ALL_BS_Steel.Id = "RBTM_ALL_BS_Steel"
        Me.RBTM_ALL_BS_Steel.Name = "RBTM_ALL_BS_Steel"
        Me.RBTM_ALL_BS_Steel.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_ALL_BS_Steel.TabIndex = 5
        Me.RBTM_ALL_BS_Steel.Text = "BS Steel"
        '
        'Separator12
        '
        Me.Separator12.Id = "Separator12"
        Me.Separator12.Name = "Separator12"
        Me.Separator12.Size = New System.Drawing.Size(140, 6)
        Me.Separator12.TabIndex = 6
        Me.Separator12.Orientation = Elegant.Ui.SeparatorOrientation.Horizontal
        '
        'RBTM_ALL_Other
        '
        Me.RBTM_ALL_Other.Id = "RBTM_ALL_Other"
        Me.RBTM_ALL_Other.Name = "RBTM_ALL_Other"
        Me.RBTM_ALL_Other.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_ALL_Other.TabIndex = 7
        Me.RBTM_ALL_Other.Text = "Other Codes"
        '
        'RBTM_ALLother_EC3_1993
        '
        Me.RBTM_ALLother_EC3_1993.Id = "RBTM_ALLother_EC3_1993"
        Me.RBTM_ALLother_EC3_1993.Name = "RBTM_ALLother_EC3_1993"
        Me.RBTM_ALLother_EC3_1993.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_ALLother_EC3_1993.TabIndex = 8
        Me.RBTM_ALLother_EC3_1993.Text = "EC3 1993"
        '
        'RBTM_ALLother_LRFD2nd
        '
        Me.RBTM_ALLother_LRFD2nd.Id = "RBTM_ALLother_LRFD2nd"
        Me.RBTM_ALLother_LRFD2nd.Name = "RBTM_ALLother_LRFD2nd"
        Me.RBTM_ALLother_LRFD2nd.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_ALLother_LRFD2nd.TabIndex = 9
        Me.RBTM_ALLother_LRFD2nd.Text = "LRFD 2nd"
        '
        'RBTM_ALLother_LRFD2000
        '
        Me.RBTM_ALLother_LRFD2000.Id = "RBTM_ALLother_LRFD2000"
        Me.RBTM_ALLother_LRFD2000.Name = "RBTM_ALLother_LRFD2000"
        Me.RBTM_ALLother_LRFD2000.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_ALLother_LRFD2000.TabIndex = 10
        Me.RBTM_ALLother_LRFD2000.Text = "LRFD 2000"
        '
        'RBTM_ALLother_AASHTO_ASD
        '
        Me.RBTM_ALLother_AASHTO_ASD.Id = "RBTM_ALLother_AASHTO_ASD"
        Me.RBTM_ALLother_AASHTO_ASD.Name = "RBTM_ALLother_AASHTO_ASD"
        Me.RBTM_ALLother_AASHTO_ASD.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_ALLother_AASHTO_ASD.TabIndex = 11
        Me.RBTM_ALLother_AASHTO_ASD.Text = "AASHTO ASD"
        '
        'RBTM_ALLother_AASHTO_ULT00
        '
        Me.RBTM_ALLother_AASHTO_ULT00.Id = "RBTM_ALLother_AASHTO_ULT00"
        Me.RBTM_ALLother_AASHTO_ULT00.Name = "RBTM_ALLother_AASHTO_ULT00"
        Me.RBTM_ALLother_AASHTO_ULT00.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_ALLother_AASHTO_ULT00.TabIndex = 12
        Me.RBTM_ALLother_AASHTO_ULT00.Text = "AASHTO Ultimate"
        '
        'PopupMenu21
        '
        Me.PopupMenu21.Id = "PopupMenu21"
        Me.PopupMenu21.Items.AddRange(New System.Windows.Forms.Control() {Me.RBTM_CONC_E207, Me.RBTM_CONC_ACI2008, Me.RBTM_CONC_ACI2002, Me.RBTM_CONC_EC2_1993, Me.Separator13, Me.RBTM_CONC_ITA2000_ULT, Me.RBTM_CONC_ITA2000_ALL, Me.RBTM_CONC_NTC2008})
        Me.PopupMenu21.Name = "PopupMenu21"
        '
        'RBTM_CONC_E207
        '
        Me.RBTM_CONC_E207.Id = "RBTM_CONC_E207"
        Me.RBTM_CONC_E207.Name = "RBTM_CONC_E207"
        Me.RBTM_CONC_E207.Size = New System.Drawing.Size(153, 22)
        Me.RBTM_CONC_E207.TabIndex = 0
        Me.RBTM_CONC_E207.Text = "E 207"
        '
        'RBTM_CONC_ACI2008
        '
        Me.RBTM_CONC_ACI2008.Id = "RBTM_CONC_ACI2008"
        Me.RBTM_CONC_ACI2008.Name = "RBTM_CONC_ACI2008"
        Me.RBTM_CONC_ACI2008.Size = New System.Drawing.Size(153, 22)
        Me.RBTM_CONC_ACI2008.TabIndex = 1
        Me.RBTM_CONC_ACI2008.Text = "ACI 2008"
        '
        'RBTM_CONC_ACI2002
        '
        Me.RBTM_CONC_ACI2002.Id = "RBTM_CONC_ACI2002"
        Me.RBTM_CONC_ACI2002.Name = "RBTM_CONC_ACI2002"
        Me.RBTM_CONC_ACI2002.Size = New System.Drawing.Size(153, 22)
        Me.RBTM_CONC_ACI2002.TabIndex = 2
        Me.RBTM_CONC_ACI2002.Text = "ACI 2002"
        '
        'RBTM_CONC_EC2_1993
        '
        Me.RBTM_CONC_EC2_1993.Id = "RBTM_CONC_EC2_1993"
        Me.RBTM_CONC_EC2_1993.Name = "RBTM_CONC_EC2_1993"
        Me.RBTM_CONC_EC2_1993.Size = New System.Drawing.Size(153, 22)
        Me.RBTM_CONC_EC2_1993.TabIndex = 3
        Me.RBTM_CONC_EC2_1993.Text = "EC2 1993"
        '
        'Separator13
        '
        Me.Separator13.Id = "Separator13"
        Me.Separator13.Name = "Separator13"
        Me.Separator13.Size = New System.Drawing.Size(153, 6)
        Me.Separator13.TabIndex = 4
        Me.Separator13.Orientation = Elegant.Ui.SeparatorOrientation.Horizontal
        '
        'RBTM_CONC_ITA2000_ULT
        '
        Me.RBTM_CONC_ITA2000_ULT.Id = "RBTM_CONC_ITA2000_ULT"
        Me.RBTM_CONC_ITA2000_ULT.Name = "RBTM_CONC_ITA2000_ULT"
        Me.RBTM_CONC_ITA2000_ULT.Size = New System.Drawing.Size(153, 22)
        Me.RBTM_CONC_ITA2000_ULT.TabIndex = 5
        Me.RBTM_CONC_ITA2000_ULT.Text = "Italian (ultimate)"
        '
        'RBTM_CONC_ITA2000_ALL
        '
        Me.RBTM_CONC_ITA2000_ALL.Id = "RBTM_CONC_ITA2000_ALL"
        Me.RBTM_CONC_ITA2000_ALL.Name = "RBTM_CONC_ITA2000_ALL"
        Me.RBTM_CONC_ITA2000_ALL.Size = New System.Drawing.Size(153, 22)
        Me.RBTM_CONC_ITA2000_ALL.TabIndex = 6
        Me.RBTM_CONC_ITA2000_ALL.Text = "Italian (allowable)"
        '
        'RBTM_CONC_NTC2008
        '
        Me.RBTM_CONC_NTC2008.Id = "RBTM_CONC_NTC2008"
        Me.RBTM_CONC_NTC2008.Name = "RBTM_CONC_NTC2008"
        Me.RBTM_CONC_NTC2008.Size = New System.Drawing.Size(153, 22)
        Me.RBTM_CONC_NTC2008.TabIndex = 7
        Me.RBTM_CONC_NTC2008.Text = "NTC 2008"
        '
        'PopupMenu22
        '
        Me.PopupMenu22.Id = "PopupMenu22"
        Me.PopupMenu22.Items.AddRange(New System.Windows.Forms.Control() {Me.RBTM_Surface_Reset, Me.RBTM_Surface_Table, Me.Separator14, Me.RBTM_Surface_LeftLevel, Me.RBTM_Surface_LeftSlope, Me.RBTM_Surface_LeftBench, Me.Separator15, Me.RBTM_Surface_RightLevel, Me.RBTM_Surface_RightSlope, Me.RBTM_Surface_RightBench})
        Me.PopupMenu22.Name = "PopupMenu22"
        '
        'RBTM_Surface_Reset
        '
        Me.RBTM_Surface_Reset.Id = "RBTM_Surface_Reset"
        Me.RBTM_Surface_Reset.Name = "RBTM_Surface_Reset"
        Me.RBTM_Surface_Reset.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_Surface_Reset.TabIndex = 0
        Me.RBTM_Surface_Reset.Text = "Reset Surface"
        '
        'RBTM_Surface_Table
        '
        Me.RBTM_Surface_Table.Id = "RBTM_Surface_Table"
        Me.RBTM_Surface_Table.Name = "RBTM_Surface_Table"
        Me.RBTM_Surface_Table.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_Surface_Table.TabIndex = 1
        Me.RBTM_Surface_Table.Text = "Surface Table"
        '
        'Separator14
        '
        Me.Separator14.Id = "Separator14"
        Me.Separator14.Name = "Separator14"
        Me.Separator14.Size = New System.Drawing.Size(140, 6)
        Me.Separator14.TabIndex = 2
        Me.Separator14.Orientation = Elegant.Ui.SeparatorOrientation.Horizontal
        '
        'RBTM_Surface_LeftLevel
        '
        Me.RBTM_Surface_LeftLevel.Id = "RBTM_Surface_LeftLevel"
        Me.RBTM_Surface_LeftLevel.Name = "RBTM_Surface_LeftLevel"
        Me.RBTM_Surface_LeftLevel.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_Surface_LeftLevel.TabIndex = 3
        Me.RBTM_Surface_LeftLevel.Text = "Left Level"
        '
        'RBTM_Surface_LeftSlope
        '
        Me.RBTM_Surface_LeftSlope.Id = "RBTM_Surface_LeftSlope"
        Me.RBTM_Surface_LeftSlope.Name = "RBTM_Surface_LeftSlope"
        Me.RBTM_Surface_LeftSlope.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_Surface_LeftSlope.TabIndex = 4
        Me.RBTM_Surface_LeftSlope.Text = "Left Slope"
        '
        'RBTM_Surface_LeftBench
        '
        Me.RBTM_Surface_LeftBench.Id = "RBTM_Surface_LeftBench"
        Me.RBTM_Surface_LeftBench.Name = "RBTM_Surface_LeftBench"
        Me.RBTM_Surface_LeftBench.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_Surface_LeftBench.TabIndex = 5
        Me.RBTM_Surface_LeftBench.Text = "Left Bench"
        '
        'Separator15
        '
        Me.Separator15.Id = "Separator15"
        Me.Separator15.Name = "Separator15"
        Me.Separator15.Size = New System.Drawing.Size(140, 6)
        Me.Separator15.TabIndex = 6
        Me.Separator15.Orientation = Elegant.Ui.SeparatorOrientation.Horizontal
        '
        'RBTM_Surface_RightLevel
        '
        Me.RBTM_Surface_RightLevel.Id = "RBTM_Surface_RightLevel"
        Me.RBTM_Surface_RightLevel.Name = "RBTM_Surface_RightLevel"
        Me.RBTM_Surface_RightLevel.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_Surface_RightLevel.TabIndex = 7
        Me.RBTM_Surface_RightLevel.Text = "Right Level"
        '
        'RBTM_Surface_RightSlope
        '
        Me.RBTM_Surface_RightSlope.Id = "RBTM_Surface_RightSlope"
        Me.RBTM_Surface_RightSlope.Name = "RBTM_Surface_RightSlope"
        Me.RBTM_Surface_RightSlope.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_Surface_RightSlope.TabIndex = 8
        Me.RBTM_Surface_RightSlope.Text = "Right Slope"
        '
        'RBTM_Surface_RightBench
        '
        Me.RBTM_Surface_RightBench.Id = "RBTM_Surface_RightBench"
        Me.RBTM_Surface_RightBench.Name = "RBTM_Surface_RightBench"
        Me.RBTM_Surface_RightBench.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_Surface_RightBench.TabIndex = 9
        Me.RBTM_Surface_RightBench.Text = "Right Bench"
        '
        'PopupMenu23
        '
        Me.PopupMenu23.Id = "PopupMenu23"
        Me.PopupMenu23.Items.AddRange(New System.Windows.Forms.Control() {Me.RTB_Base, Me.RTB_AutoItalian, Me.RTB_AutoCanadian, Me.RTB_AutoToRock, Me.RTB_AutoToEL})
        Me.PopupMenu23.Name = "PopupMenu23"
        '
        'RTB_Base
        '
        Me.RTB_Base.Id = "RTB_Base"
        Me.RTB_Base.Name = "RTB_Base"
        Me.RTB_Base.Size = New System.Drawing.Size(140, 22)
        Me.RTB_Base.TabIndex = 0
        Me.RTB_Base.Text = "Standard"
        '
        'RTB_AutoItalian
        '
        Me.RTB_AutoItalian.Id = "RTB_AutoItalian"
        Me.RTB_AutoItalian.Name = "RTB_AutoItalian"
        Me.RTB_AutoItalian.Size = New System.Drawing.Size(140, 22)
        Me.RTB_AutoItalian.TabIndex = 1
        Me.RTB_AutoItalian.Text = "Italian Method"
        '
        'RTB_AutoCanadian
        '
        Me.RTB_AutoCanadian.Id = "RTB_AutoCanadian"
        Me.RTB_AutoCanadian.Name = "RTB_AutoCanadian"
        Me.RTB_AutoCanadian.Size = New System.Drawing.Size(140, 22)
        Me.RTB_AutoCanadian.TabIndex = 2
        Me.RTB_AutoCanadian.Text = "Canadian Method"
        '
        'RTB_AutoToRock
        '
        Me.RTB_AutoToRock.Id = "RTB_AutoToRock"
        Me.RTB_AutoToRock.Name = "RTB_AutoToRock"
        Me.RTB_AutoToRock.Size = New System.Drawing.Size(140, 22)
        Me.RTB_AutoToRock.TabIndex = 3
        Me.RTB_AutoToRock.Text = "To Rock"
        '
        'RTB_AutoToEL
        '
        Me.RTB_AutoToEL.Id = "RTB_AutoToEL"
        Me.RTB_AutoToEL.Name = "RTB_AutoToEL"
        Me.RTB_AutoToEL.Size = New System.Drawing.Size(140, 22)
        Me.RTB_AutoToEL.TabIndex = 4
        Me.RTB_AutoToEL.Text = "To Elevation"
        '
        'PopupMenu24
        '
        Me.PopupMenu24.Id = "PopupMenu24"
        Me.PopupMenu24.Items.AddRange(New System.Windows.Forms.Control() {Me.RBTM_STR_Standard_0, Me.RBTM_STR_Standard_1, Me.RBTM_STR_Standard_2, Me.RBTM_STR_Standard_3})
        Me.PopupMenu24.Name = "PopupMenu24"
        '
        'RBTM_STR_Standard_0
        '
        Me.RBTM_STR_Standard_0.Id = "RBTM_STR_Standard_0"
        Me.RBTM_STR_Standard_0.Name = "RBTM_STR_Standard_0"
        Me.RBTM_STR_Standard_0.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_STR_Standard_0.TabIndex = 0
        Me.RBTM_STR_Standard_0.Text = "Standard"
        '
        'RBTM_STR_Standard_1
        '
        Me.RBTM_STR_Standard_1.Id = "RBTM_STR_Standard_1"
        Me.RBTM_STR_Standard_1.Name = "RBTM_STR_Standard_1"
        Me.RBTM_STR_Standard_1.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_STR_Standard_1.TabIndex = 1
        Me.RBTM_STR_Standard_1.Text = "Standard 1"
        '
        'RBTM_STR_Standard_2
        '
        Me.RBTM_STR_Standard_2.Id = "RBTM_STR_Standard_2"
        Me.RBTM_STR_Standard_2.Name = "RBTM_STR_Standard_2"
        Me.RBTM_STR_Standard_2.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_STR_Standard_2.TabIndex = 2
        Me.RBTM_STR_Standard_2.Text = "Standard 2"
        '
        'RBTM_STR_Standard_3
        '
        Me.RBTM_STR_Standard_3.Id = "RBTM_STR_Standard_3"
        Me.RBTM_STR_Standard_3.Name = "RBTM_STR_Standard_3"
        Me.RBTM_STR_Standard_3.Size = New System.Drawing.Size(140, 22)
        Me.RBTM_STR_Standard_3.TabIndex = 3
        Me.RBTM_STR_Standard_3.Text = "Standard 3"
        '
        'PopupMenu25
        '
        Me.PopupMenu25.Id = "PopupMenu25"
        Me.PopupMenu25.Items.AddRange(New System.Windows.Forms.Control() {Me.MNU_LegendOn, Me.MNU_LegendOff})
        Me.PopupMenu25.Name = "PopupMenu25"
        '
        'MNU_LegendOn
        '
        Me.MNU_LegendOn.Id = "MNU_LegendOn"
        Me.MNU_LegendOn.Name = "MNU_LegendOn"
        Me.MNU_LegendOn.Size = New System.Drawing.Size(140, 22)
        Me.MNU_LegendOn.TabIndex = 0
        Me.MNU_LegendOn.Text = "Legend On"
        '
        'MNU_LegendOff
        '
        Me.MNU_LegendOff.Id = "MNU_LegendOff"
        Me.MNU_LegendOff.Name = "MNU_LegendOff"
        Me.MNU_LegendOff.Size = New System.Drawing.Size(140, 22)
        Me.MNU_LegendOff.TabIndex = 1
        Me.MNU_LegendOff.Text = "Legend Off"
        '
        'PopupMenu26
        '
        Me.PopupMenu26.Id = "PopupMenu26"
        Me.PopupMenu26.Items.AddRange(New System.Windows.Forms.Control() {Me.MNU_DIS_M_Lines, Me.MNU_DIS_M_Shade, Me.MNU_DIS_M_Gradient})
        Me.PopupMenu26.Name = "PopupMenu26"
        '
        'MNU_DIS_M_Lines
        '
        Me.MNU_DIS_M_Lines.Id = "MNU_DIS_M_Lines"
        Me.MNU_DIS_M_Lines.Name = "MNU_DIS_M_Lines"
        Me.MNU_DIS_M_Lines.Size = New System.Drawing.Size(140, 22)
        Me.MNU_DIS_M_Lines.TabIndex = 0
        Me.MNU_DIS_M_Lines.Text = "Lines"
        '
        'MNU_DIS_M_Shade
        '
        Me.MNU_DIS_M_Shade.Id = "MNU_DIS_M_Shade"
        Me.MNU_DIS_M_Shade.Name = "MNU_DIS_M_Shade"
        Me.MNU_DIS_M_Shade.Size = New System.Drawing.Size(140, 22)
        Me.MNU_DIS_M_Shade.TabIndex = 1
        Me.MNU_DIS_M_Shade.Text = "Shaded"
        '
        'MNU_DIS_M_Gradient
        '
        Me.MNU_DIS_M_Gradient.Id = "MNU_DIS_M_Gradient"
        Me.MNU_DIS_M_Gradient.Name = "MNU_DIS_M_Gradient"
        Me.MNU_DIS_M_Gradient.Size = New System.Drawing.Size(140, 22)
        Me.MNU_DIS_M_Gradient.TabIndex = 2
        Me.MNU_DIS_M_Gradient.Text = "Gradient"
        '
        'PopupMenu27
        '
        Me.PopupMenu27.Id = "PopupMenu27"
        Me.PopupMenu27.Items.AddRange(New System.Windows.Forms.Control() {Me.MNU_DIS_PRESS_Lines, Me.MNU_DIS_PRESS_LinesArrows, Me.MNU_DIS_PRESS_Fill_Arrows, Me.MNU_DIS_PRESS_Fill})
        Me.PopupMenu27.Name = "PopupMenu27"
        '
        'MNU_DIS_PRESS_Lines
        '
        Me.MNU_DIS_PRESS_Lines.Id = "MNU_DIS_PRESS_Lines"
        Me.MNU_DIS_PRESS_Lines.Name = "MNU_DIS_PRESS_Lines"
        Me.MNU_DIS_PRESS_Lines.Size = New System.Drawing.Size(140, 22)
        Me.MNU_DIS_PRESS_Lines.TabIndex = 0
        Me.MNU_DIS_PRESS_Lines.Text = "Lines"
        '
        'MNU_DIS_PRESS_LinesArrows
        '
        Me.MNU_DIS_PRESS_LinesArrows.Id = "MNU_DIS_PRESS_LinesArrows"
        Me.MNU_DIS_PRESS_LinesArrows.Name = "MNU_DIS_PRESS_LinesArrows"
        Me.MNU_DIS_PRESS_LinesArrows.Size = New System.Drawing.Size(140, 22)
        Me.MNU_DIS_PRESS_LinesArrows.TabIndex = 1
        Me.MNU_DIS_PRESS_LinesArrows.Text = "Lines and Arrows"
        '
        'MNU_DIS_PRESS_Fill_Arrows
        '
        Me.MNU_DIS_PRESS_Fill_Arrows.Id = "MNU_DIS_PRESS_Fill_Arrows"
        Me.MNU_DIS_PRESS_Fill_Arrows.Name = "MNU_DIS_PRESS_Fill_Arrows"
        Me.MNU_DIS_PRESS_Fill_Arrows.Size = New System.Drawing.Size(140, 22)
        Me.MNU_DIS_PRESS_Fill_Arrows.TabIndex = 2
        Me.MNU_DIS_PRESS_Fill_Arrows.Text = "Fill and Arrows"
        '
        'MNU_DIS_PRESS_Fill
        '
        Me.MNU_DIS_PRESS_Fill.Id = "MNU_DIS_PRESS_Fill"
        Me.MNU_DIS_PRESS_Fill.Name = "MNU_DIS_PRESS_Fill"
        Me.MNU_DIS_PRESS_Fill.Size = New System.Drawing.Size(140, 22)
        Me.MNU_DIS_PRESS_Fill.TabIndex = 3
        Me.MNU_DIS_PRESS_Fill.Text = "Fill"
        '
        'PopupMenu28
        '
        Me.PopupMenu28.Id = "PopupMenu28"
        Me.PopupMenu28.Items.AddRange(New System.Windows.Forms.Control() {Me.MNU_DIS_LeftRight, Me.MNU_DIS_Left, Me.MNU_DIS_Right, Me.MNU_DIS_Over})
        Me.PopupMenu28.Name = "PopupMenu28"
        '
        'MNU_DIS_LeftRight
        '
        Me.MNU_DIS_LeftRight.Id = "MNU_DIS_LeftRight"
        Me.MNU_DIS_LeftRight.Name = "MNU_DIS_LeftRight"
        Me.MNU_DIS_LeftRight.Size = New System.Drawing.Size(140, 22)
        Me.MNU_DIS_LeftRight.TabIndex = 0
        Me.MNU_DIS_LeftRight.Text = "Left and Right"
        '
        'MNU_DIS_Left
        '
        Me.MNU_DIS_Left.Id = "MNU_DIS_Left"
        Me.MNU_DIS_Left.Name = "MNU_DIS_Left"
        Me.MNU_DIS_Left.Size = New System.Drawing.Size(140, 22)
        Me.MNU_DIS_Left.TabIndex = 1
        Me.MNU_DIS_Left.Text = "Left"
        '
        'MNU_DIS_Right
        '
        Me.MNU_DIS_Right.Id = "MNU_DIS_Right"
        Me.MNU_DIS_Right.Name = "MNU_DIS_Right"
        Me.MNU_DIS_Right.Size = New System.Drawing.Size(140, 22)
        Me.MNU_DIS_Right.TabIndex = 2
        Me.MNU_DIS_Right.Text = "Right"
        '
        'MNU_DIS_Over
        '
        Me.MNU_DIS_Over.Id = "MNU_DIS_Over"
        Me.MNU_DIS_Over.Name = "MNU_DIS_Over"
        Me.MNU_DIS_Over.Size = New System.Drawing.Size(140, 22)
        Me.MNU_DIS_Over.TabIndex = 3
        Me.MNU_DIS_Over.Text = "Overlap"
        '
        'PopupMenu29
        '
        Me.PopupMenu29.Id = "PopupMenu29"
        Me.PopupMenu29.Items.AddRange(New System.Windows.Forms.Control() {Me.BTN_SCODES_GEN_EUR07, Me.BTN_SCODES_GEN_EUR_DA1, Me.Separator22, Me.BTN_SCODES_GEN_DM08, Me.Separator58, Me.BTN_SCODES_GEN_XP94, Me.Separator59, Me.BTN_SCODES_GEN_GR, Me.Separator60, Me.BTN_SCODES_GEN_DIN, Me.Separator61, Me.BTN_SCODES_GEN_AASHTO2010})
        Me.PopupMenu29.Name = "PopupMenu29"
        '
        'BTN_SCODES_GEN_EUR07
        '
        Me.BTN_SCODES_GEN_EUR07.Id = "BTN_SCODES_GEN_EUR07"
        Me.BTN_SCODES_GEN_EUR07.Name = "BTN_SCODES_GEN_EUR07"
        Me.BTN_SCODES_GEN_EUR07.Size = New System.Drawing.Size(140, 22)
        Me.BTN_SCODES_GEN_EUR07.TabIndex = 0
        Me.BTN_SCODES_GEN_EUR07.Text = "Eurocode 7"
        '
        'BTN_SCODES_GEN_EUR_DA1
        '
        Me.BTN_SCODES_GEN_EUR_DA1.Id = "BTN_SCODES_GEN_EUR_DA1"
        Me.BTN_SCODES_GEN_EUR_DA1.Name = "BTN_SCODES_GEN_EUR_DA1"
        Me.BTN_SCODES_GEN_EUR_DA1.Size = New System.Drawing.Size(140, 22)
        Me.BTN_SCODES_GEN_EUR_DA1.TabIndex = 1
        Me.BTN_SCODES_GEN_EUR_DA1.Text = "Eurocode 7 DA1"
        '
        'Separator22
        '
        Me.Separator22.Id = "Separator22"
        Me.Separator22.Name = "Separator22"
        Me.Separator22.Size = New System.Drawing.Size(140, 6)
        Me.Separator22.TabIndex = 2
        Me.Separator22.Orientation = Elegant.Ui.SeparatorOrientation.Horizontal
        '
        'BTN_SCODES_GEN_DM08
        '
        Me.BTN_SCODES_GEN_DM08.Id = "BTN_SCODES_GEN_DM08"
        Me.BTN_SCODES_GEN_DM08.Name = "BTN_SCODES_GEN_DM08"
        Me.BTN_SCODES_GEN_DM08.Size = New System.Drawing.Size(140, 22)
        Me.BTN_SCODES_GEN_DM08.TabIndex = 3
        Me.BTN_SCODES_GEN_DM08.Text = "DM 2008"
        '
        'Separator58
        '
        Me.Separator58.Id = "Separator58"
        Me.Separator58.Name = "Separator58"
        Me.Separator58.Size = New System.Drawing.Size(140, 6)
        Me.Separator58.TabIndex = 4
        Me.Separator58.Orientation = Elegant.Ui.SeparatorOrientation.Horizontal
        '
        'BTN_SCODES_GEN_XP94
        '
        Me.BTN_SCODES_GEN_XP94.Id = "BTN_SCODES_GEN_XP94"
        Me.BTN_SCODES_GEN_XP94.Name = "BTN_SCODES_GEN_XP94"
        Me.BTN_SCODES_GEN_XP94.Size = New System.Drawing.Size(140, 22)
        Me.BTN_SCODES_GEN_XP94.TabIndex = 5
        Me.BTN_SCODES_GEN_XP94.Text = "XP P94"
        '
        'Separator59
        '
        Me.Separator59.Id = "Separator59"
        Me.Separator59.Name = "Separator59"
        Me.Separator59.Size = New System.Drawing.Size(140, 6)
        Me.Separator59.TabIndex = 6
        Me.Separator59.Orientation = Elegant.Ui.SeparatorOrientation.Horizontal
        '
        'BTN_SCODES_GEN_GR
        '
        Me.BTN_SCODES_GEN_GR.Id = "BTN_SCODES_GEN_GR"
        Me.BTN_SCODES_GEN_GR.Name = "BTN_SCODES_GEN_GR"
        Me.BTN_SCODES_GEN_GR.Size = New System.Drawing.Size(140, 22)
        Me.BTN_SCODES_GEN_GR.TabIndex = 7
        Me.BTN_SCODES_GEN_GR.Text = "Greek Code"
        '
        'Separator60
        '
        Me.Separator60.Id = "Separator60"
        Me.Separator60.Name = "Separator60"
        Me.Separator60.Size = New System.Drawing.Size(140, 6)
        Me.Separator60.TabIndex = 8
        Me.Separator60.Orientation = Elegant.Ui.SeparatorOrientation.Horizontal
        '
        'BTN_SCODES_GEN_DIN
        '
        Me.BTN_SCODES_GEN_DIN.Id = "BTN_SCODES_GEN_DIN"
        Me.BTN_SCODES_GEN_DIN.Name = "BTN_SCODES_GEN_DIN"
        Me.BTN_SCODES_GEN_DIN.Size = New System.Drawing.Size(140, 22)
        Me.BTN_SCODES_GEN_DIN.TabIndex = 9
        Me.BTN_SCODES_GEN_DIN.Text = "DIN"
        '
        'Separator61
        '
        Me.Separator61.Id = "Separator61"
        Me.Separator61.Name = "Separator61"
        Me.Separator61.Size = New System.Drawing.Size(140, 6)
        Me.Separator61.TabIndex = 10
        Me.Separator61.Orientation = Elegant.Ui.SeparatorOrientation.Horizontal
        '
        'BTN_SCODES_GEN_AASHTO2010
        '
        Me.BTN_SCODES_GEN_AASHTO2010.Id = "BTN_SCODES_GEN_AASHTO2010"
        Me.BTN_SCODES_GEN_AASHTO2010.Name = "BTN_SCODES_GEN_AASHTO2010"
        Me.BTN_SCODES_GEN_AASHTO2010.Size = New System.Drawing.Size(140, 22)
        Me.BTN_SCODES_GEN_AASHTO2010.TabIndex = 11
        Me.BTN_SCODES_GEN_AASHTO2010.Text = "AASHTO 2010"
        '
        'PopupMenu30
        '
        Me.PopupMenu30.Id = "PopupMenu30"
        Me.PopupMenu30.Items.AddRange(New System.Windows.Forms.Control() {Me.BTN_REP_Options, Me.BTN_REP_FullOptions, Me.Separator18, Me.BTN_REP_Print_Current, Me.BTN_REP_Print_AllDS, Me.BTN_REP_Print_DSreport, Me.BTN_REP_Print_DSreportALL, Me.Separator19, Me.BTN_REP_PrintSummary, Me.BTN_REP_Print_QuickSummary})
        Me.PopupMenu30.Name = "PopupMenu30"
        '
        'BTN_REP_Options
        '
        Me.BTN_REP_Options.Id = "BTN_REP_Options"
        Me.BTN_REP_Options.Name = "BTN_REP_Options"
        Me.BTN_REP_Options.Size = New System.Drawing.Size(160, 22)
        Me.BTN_REP_Options.TabIndex = 0
        Me.BTN_REP_Options.Text = "Report Options"
        '
        'BTN_REP_FullOptions
        '
        Me.BTN_REP_FullOptions.Id = "BTN_REP_FullOptions"
        Me.BTN_REP_FullOptions.Name = "BTN_REP_FullOptions"
        Me.BTN_REP_FullOptions.Size = New System.Drawing.Size(160, 22)
        Me.BTN_REP_FullOptions.TabIndex = 1
        Me.BTN_REP_FullOptions.Text = "Full Options"
        '
        'Separator18
        '
        Me.Separator18.Id = "Separator18"
        Me.Separator18.Name = "Separator18"
        Me.Separator18.Size = New System.Drawing.Size(160, 6)
        Me.Separator18.TabIndex = 2
        Me.Separator18.Orientation = Elegant.Ui.SeparatorOrientation.Horizontal
        '
        'BTN_REP_Print_Current
        '
        Me.BTN_REP_Print_Current.Id = "BTN_REP_Print_Current"
        Me.BTN_REP_Print_Current.Name = "BTN_REP_Print_Current"
        Me.BTN_REP_Print_Current.Size = New System.Drawing.Size(160, 22)
        Me.BTN_REP_Print_Current.TabIndex = 3
        Me.BTN_REP_Print_Current.Text = "Current Section"
        '
        'BTN_REP_Print_AllDS
        '
        Me.BTN_REP_Print_AllDS.Id = "BTN_REP_Print_AllDS"
        Me.BTN_REP_Print_AllDS.Name = "BTN_REP_Print_AllDS"
        Me.BTN_REP_Print_AllDS.Size = New System.Drawing.Size(160, 22)
        Me.BTN_REP_Print_AllDS.TabIndex = 4
        Me.BTN_REP_Print_AllDS.Text = "All Sections"
        '
        'BTN_REP_Print_DSreport
        '
        Me.BTN_REP_Print_DSreport.Id = "BTN_REP_Print_DSreport"
        Me.BTN_REP_Print_DSreport.Name = "BTN_REP_Print_DSreport"
        Me.BTN_REP_Print_DSreport.Size = New System.Drawing.Size(160, 22)
        Me.BTN_REP_Print_DSreport.TabIndex = 5
        Me.BTN_REP_Print_DSreport.Text = "Section Report"
        '
        'BTN_REP_Print_DSreportALL
        '
        Me.BTN_REP_Print_DSreportALL.Id = "BTN_REP_Print_DSreportALL"
        Me.BTN_REP_Print_DSreportALL.Name = "BTN_REP_Print_DSreportALL"
        Me.BTN_REP_Print_DSreportALL.Size = New System.Drawing.Size(160, 22)
        Me.BTN_REP_Print_DSreportALL.TabIndex = 6
        Me.BTN_REP_Print_DSreportALL.Text = "Section Report (all)"
        '
        'Separator19
        '
        Me.Separator19.Id = "Separator19"
        Me.Separator19.Name = "Separator19"
        Me.Separator19.Size = New System.Drawing.Size(160, 6)
        Me.Separator19.TabIndex = 7
        Me.Separator19.Orientation = Elegant.Ui.SeparatorOrientation.Horizontal
        '
        'BTN_REP_PrintSummary
        '
        Me.BTN_REP_PrintSummary.Id = "BTN_REP_PrintSummary"
        Me.BTN_REP_PrintSummary.Name = "BTN_REP_PrintSummary"
        Me.BTN_REP_PrintSummary.Size = New System.Drawing.Size(160, 22)
        Me.BTN_REP_PrintSummary.TabIndex = 8
        Me.BTN_REP_PrintSummary.Text = "Summary"
        '
        'BTN_REP_Print_QuickSummary
        '
        Me.BTN_REP_Print_QuickSummary.Id = "BTN_REP_Print_QuickSummary"
        Me.BTN_REP_Print_QuickSummary.Name = "BTN_REP_Print_QuickSummary"
        Me.BTN_REP_Print_QuickSummary.Size = New System.Drawing.Size(160, 22)
        Me.BTN_REP_Print_QuickSummary.TabIndex = 9
        Me.BTN_REP_Print_QuickSummary.Text = "Quick Summary"
        '
        'PopupMenu31
        '
        Me.PopupMenu31.Id = "PopupMenu31"
        Me.PopupMenu31.Items.AddRange(New System.Windows.Forms.Control() {Me.BTN_ShowLoadCombinations, Me.Separator23, Me.BTN_GenerateLCpermutations, Me.Separator24, Me.BTN_GenerateAllDS})
        Me.PopupMenu31.Name = "PopupMenu31"
        '
        'BTN_ShowLoadCombinations
        '
        Me.BTN_ShowLoadCombinations.Id = "BTN_ShowLoadCombinations"
        Me.BTN_ShowLoadCombinations.Name = "BTN_ShowLoadCombinations"
        Me.BTN_ShowLoadCombinations.Size = New System.Drawing.Size(172, 22)
        Me.BTN_ShowLoadCombinations.TabIndex = 0
        Me.BTN_ShowLoadCombinations.Text = "Show Load Combinations"
        '
        'Separator23
        '
        Me.Separator23.Id = "Separator23"
        Me.Separator23.Name = "Separator23"
        Me.Separator23.Size = New System.Drawing.Size(172, 6)
        Me.Separator23.TabIndex = 1
        Me.Separator23.Orientation = Elegant.Ui.SeparatorOrientation.Horizontal
        '
        'BTN_GenerateLCpermutations
        '
        Me.BTN_GenerateLCpermutations.Id = "BTN_GenerateLCpermutations"
        Me.BTN_GenerateLCpermutations.Name = "BTN_GenerateLCpermutations"
        Me.BTN_GenerateLCpermutations.Size = New System.Drawing.Size(172, 22)
        Me.BTN_GenerateLCpermutations.TabIndex = 2
        Me.BTN_GenerateLCpermutations.Text = "Generate Permutations"
        '
        'Separator24
        '
        Me.Separator24.Id = "Separator24"
        Me.Separator24.Name = "Separator24"
        Me.Separator24.Size = New System.Drawing.Size(172, 6)
        Me.Separator24.TabIndex = 3
        Me.Separator24.Orientation = Elegant.Ui.SeparatorOrientation.Horizontal
        '
        'BTN_GenerateAllDS
        '
        Me.BTN_GenerateAllDS.Id = "BTN_GenerateAllDS"
        Me.BTN_GenerateAllDS.Name = "BTN_GenerateAllDS"
        Me.BTN_GenerateAllDS.Size = New System.Drawing.Size(172, 22)
        Me.BTN_GenerateAllDS.TabIndex = 4
        Me.BTN_GenerateAllDS.Text = "Generate All Sections"
        '
        'PopupMenu32
        '
        Me.PopupMenu32.Id = "PopupMenu32"
        Me.PopupMenu32.Items.AddRange(New System.Windows.Forms.Control() {Me.BTN_STRC_US_ALLOW, Me.BTN_STRC_US_LRFD, Me.BTN_STRC_US_AASHTO, Me.Separator25, Me.BTN_STRC_EUR, Me.BTN_STRC_EUR_ALLOW, Me.Separator26, Me.BTN_STRC_ITA, Me.Separator62, Me.BTN_CodeAdvanced})
        Me.PopupMenu32.Name = "PopupMenu32"
        '
        'BTN_STRC_US_ALLOW
        '
        Me.BTN_STRC_US_ALLOW.Id = "BTN_STRC_US_ALLOW"
        Me.BTN_STRC_US_ALLOW.Name = "BTN_STRC_US_ALLOW"
        Me.BTN_STRC_US_ALLOW.Size = New System.Drawing.Size(166, 22)
        Me.BTN_STRC_US_ALLOW.TabIndex = 0
        Me.BTN_STRC_US_ALLOW.Text = "US Allowable"
        '
        'BTN_STRC_US_LRFD
        '
        Me.BTN_STRC_US_LRFD.Id = "BTN_STRC_US_LRFD"
        Me.BTN_STRC_US_LRFD.Name = "BTN_STRC_US_LRFD"
        Me.BTN_STRC_US_LRFD.Size = New System.Drawing.Size(166, 22)
        Me.BTN_STRC_US_LRFD.TabIndex = 1
        Me.BTN_STRC_US_LRFD.Text = "US LRFD"
        '
        'BTN_STRC_US_AASHTO
        '
        Me.BTN_STRC_US_AASHTO.Id = "BTN_STRC_US_AASHTO"
        Me.BTN_STRC_US_AASHTO.Name = "BTN_STRC_US_AASHTO"
        Me.BTN_STRC_US_AASHTO.Size = New System.Drawing.Size(166, 22)
        Me.BTN_STRC_US_AASHTO.TabIndex = 2
        Me.BTN_STRC_US_AASHTO.Text = "US AASHTO"
        '
        'Separator25
        '
        Me.Separator25.Id = "Separator25"
        Me.Separator25.Name = "Separator25"
        Me.Separator25.Size = New System.Drawing.Size(166, 6)
        Me.Separator25.TabIndex = 3
        Me.Separator25.Orientation = Elegant.Ui.SeparatorOrientation.Horizontal
        '
        'BTN_STRC_EUR
        '
        Me.BTN_STRC_EUR.Id = "BTN_STRC_EUR"
        Me.BTN_STRC_EUR.Name = "BTN_STRC_EUR"
        Me.BTN_STRC_EUR.Size = New System.Drawing.Size(166, 22)
        Me.BTN_STRC_EUR.TabIndex = 4
        Me.BTN_STRC_EUR.Text = "Eurocodes"
        '
        'BTN_STRC_EUR_ALLOW
        '
        Me.BTN_STRC_EUR_ALLOW.Id = "BTN_STRC_EUR_ALLOW"
        Me.BTN_STRC_EUR_ALLOW.Name = "BTN_STRC_EUR_ALLOW"
        Me.BTN_STRC_EUR_ALLOW.Size = New System.Drawing.Size(166, 22)
        Me.BTN_STRC_EUR_ALLOW.TabIndex = 5
        Me.BTN_STRC_EUR_ALLOW.Text = "Eurocodes (allowable)"
        '
        'Separator26
        '
        Me.Separator26.Id = "Separator26"
        Me.Separator26.Name = "Separator26"
        Me.Separator26.Size = New System.Drawing.Size(166, 6)
        Me.Separator26.TabIndex = 6
        Me.Separator26.Orientation = Elegant.Ui.SeparatorOrientation.Horizontal
        '
        'BTN_STRC_ITA
        '
        Me.BTN_STRC_ITA.Id = "BTN_STRC_ITA"
        Me.BTN_STRC_ITA.Name = "BTN_STRC_ITA"
        Me.BTN_STRC_ITA.Size = New System.Drawing.Size(166, 22)
        Me.BTN_STRC_ITA.TabIndex = 7
        Me.BTN_STRC_ITA.Text = "Italian Codes"
        '
        'Separator62
        '
        Me.Separator62.Id = "Separator62"
        Me.Separator62.Name = "Separator62"
        Me.Separator62.Size = New System.Drawing.Size(166, 6)
        Me.Separator62.TabIndex = 8
        Me.Separator62.Orientation = Elegant.Ui.SeparatorOrientation.Horizontal
        '
        'BTN_CodeAdvanced
        '
        Me.BTN_CodeAdvanced.Id = "BTN_CodeAdvanced"
        Me.BTN_CodeAdvanced.Name = "BTN_CodeAdvanced"
        Me.BTN_CodeAdvanced.Size = New System.Drawing.Size(166, 22)
        Me.BTN_CodeAdvanced.TabIndex = 9
        Me.BTN_CodeAdvanced.Text = "Advanced..."
        '
        'PopupMenu33
        '
        Me.PopupMenu33.Id = "PopupMenu33"
        Me.PopupMenu33.Items.AddRange(New System.Windows.Forms.Control() {Me.TOG_SLP_ANAL_BISHOP, Me.TOG_SLP_ANAL_MP, Me.TOG_SLP_ANAL_SPENCER, Me.Separator41, Me.TOG_StoreIntermediateSurfaces})
        Me.PopupMenu33.Name = "PopupMenu33"
        '
        'TOG_SLP_ANAL_BISHOP
        '
        Me.TOG_SLP_ANAL_BISHOP.Id = "TOG_SLP_ANAL_BISHOP"
        Me.TOG_SLP_ANAL_BISHOP.Name = "TOG_SLP_ANAL_BISHOP"
        Me.TOG_SLP_ANAL_BISHOP.RadioGroupName = "SlopeAnalysis"
        Me.TOG_SLP_ANAL_BISHOP.Size = New System.Drawing.Size(141, 22)
        Me.TOG_SLP_ANAL_BISHOP.TabIndex = 0
        Me.TOG_SLP_ANAL_BISHOP.Tag = 0
        Me.TOG_SLP_ANAL_BISHOP.Text = "Bishop"
        '
        'TOG_SLP_ANAL_MP
        '
        Me.TOG_SLP_ANAL_MP.Id = "TOG_SLP_ANAL_MP"
        Me.TOG_SLP_ANAL_MP.Name = "TOG_SLP_ANAL_MP"
        Me.TOG_SLP_ANAL_MP.RadioGroupName = "SlopeAnalysis"
        Me.TOG_SLP_ANAL_MP.Size = New System.Drawing.Size(141, 22)
        Me.TOG_SLP_ANAL_MP.TabIndex = 1
        Me.TOG_SLP_ANAL_MP.Tag = 1
        Me.TOG_SLP_ANAL_MP.Text = "Morgenstern-Price"
        '
        'TOG_SLP_ANAL_SPENCER
        '
        Me.TOG_SLP_ANAL_SPENCER.Id = "TOG_SLP_ANAL_SPENCER"
        Me.TOG_SLP_ANAL_SPENCER.Name = "TOG_SLP_ANAL_SPENCER"
        Me.TOG_SLP_ANAL_SPENCER.RadioGroupName = "SlopeAnalysis"
        Me.TOG_SLP_ANAL_SPENCER.Size = New System.Drawing.Size(141, 22)
        Me.TOG_SLP_ANAL_SPENCER.TabIndex = 2
        Me.TOG_SLP_ANAL_SPENCER.Tag = 3
        Me.TOG_SLP_ANAL_SPENCER.Text = "Spencer"
        '
        'Separator41
        '
        Me.Separator41.Id = "Separator41"
        Me.Separator41.Name = "Separator41"
        Me.Separator41.Size = New System.Drawing.Size(141, 6)
        Me.Separator41.TabIndex = 3
        Me.Separator41.Orientation = Elegant.Ui.SeparatorOrientation.Horizontal
        '
        'TOG_StoreIntermediateSurfaces
        '
        Me.TOG_StoreIntermediateSurfaces.Id = "TOG_StoreIntermediateSurfaces"
        Me.TOG_StoreIntermediateSurfaces.Name = "TOG_StoreIntermediateSurfaces"
        Me.TOG_StoreIntermediateSurfaces.Size = New System.Drawing.Size(141, 22)
        Me.TOG_StoreIntermediateSurfaces.TabIndex = 4
        Me.TOG_StoreIntermediateSurfaces.Text = "Store Surfaces"
        '
        'PopupMenu34
        '
        Me.PopupMenu34.Id = "PopupMenu34"
        Me.PopupMenu34.Items.AddRange(New System.Windows.Forms.Control() {Me.BTN_SLP_CENTER_RECT, Me.BTN_SLP_CENTER_PT, Me.Separator44, Me.BTN_SLP_CENTER_RECT_REL, Me.BTN_SLP_CENTER_PT_REL})
        Me.PopupMenu34.Name = "PopupMenu34"
        '
        'BTN_SLP_CENTER_RECT
        '
        Me.BTN_SLP_CENTER_RECT.Id = "BTN_SLP_CENTER_RECT"
        Me.BTN_SLP_CENTER_RECT.Name = "BTN_SLP_CENTER_RECT"
        Me.BTN_SLP_CENTER_RECT.Size = New System.Drawing.Size(140, 22)
        Me.BTN_SLP_CENTER_RECT.TabIndex = 0
        Me.BTN_SLP_CENTER_RECT.Tag = 0
        Me.BTN_SLP_CENTER_RECT.Text = "Grid (exact)"
        '
        'BTN_SLP_CENTER_PT
        '
        Me.BTN_SLP_CENTER_PT.Id = "BTN_SLP_CENTER_PT"
        Me.BTN_SLP_CENTER_PT.Name = "BTN_SLP_CENTER_PT"
        Me.BTN_SLP_CENTER_PT.Size = New System.Drawing.Size(140, 22)
        Me.BTN_SLP_CENTER_PT.TabIndex = 1
        Me.BTN_SLP_CENTER_PT.Tag = 1
        Me.BTN_SLP_CENTER_PT.Text = "Point (exact)"
        '
        'Separator44
        '
        Me.Separator44.Id = "Separator44"
        Me.Separator44.Name = "Separator44"
        Me.Separator44.Size = New System.Drawing.Size(140, 6)
        Me.Separator44.TabIndex = 2
        Me.Separator44.Orientation = Elegant.Ui.SeparatorOrientation.Horizontal
        '
        'BTN_SLP_CENTER_RECT_REL
        '
        Me.BTN_SLP_CENTER_RECT_REL.Id = "BTN_SLP_CENTER_RECT_REL"
        Me.BTN_SLP_CENTER_RECT_REL.Name = "BTN_SLP_CENTER_RECT_REL"
        Me.BTN_SLP_CENTER_RECT_REL.Size = New System.Drawing.Size(140, 22)
        Me.BTN_SLP_CENTER_RECT_REL.TabIndex = 3
        Me.BTN_SLP_CENTER_RECT_REL.Tag = 2
        Me.BTN_SLP_CENTER_RECT_REL.Text = "Grid (relative)"
        '
        'BTN_SLP_CENTER_PT_REL
        '
        Me.BTN_SLP_CENTER_PT_REL.Id = "BTN_SLP_CENTER_PT_REL"
        Me.BTN_SLP_CENTER_PT_REL.Name = "BTN_SLP_CENTER_PT_REL"
        Me.BTN_SLP_CENTER_PT_REL.Size = New System.Drawing.Size(140, 22)
        Me.BTN_SLP_CENTER_PT_REL.TabIndex = 4
        Me.BTN_SLP_CENTER_PT_REL.Tag = 3
        Me.BTN_SLP_CENTER_PT_REL.Text = "Point (relative)"
        '
        'PopupMenu35
        '
        Me.PopupMenu35.Id = "PopupMenu35"
        Me.PopupMenu35.Items.AddRange(New System.Windows.Forms.Control() {Me.BTN_SLP_SUR_CIRCULAR, Me.BTN_SLP_SUR_CIRC_ACTW, Me.BTN_SLP_SUR_CIRC_PASW, Me.BTN_SLP_SUR_CIRC_ACTPASW, Me.BTN_SLP_SUR_BLOCK, Me.BTN_SLP_SUR_USER})
        Me.PopupMenu35.Name = "PopupMenu35"
        '
        'BTN_SLP_SUR_CIRCULAR
        '
        Me.BTN_SLP_SUR_CIRCULAR.Id = "BTN_SLP_SUR_CIRCULAR"
        Me.BTN_SLP_SUR_CIRCULAR.Name = "BTN_SLP_SUR_CIRCULAR"
        Me.BTN_SLP_SUR_CIRCULAR.Size = New System.Drawing.Size(184, 22)
        Me.BTN_SLP_SUR_CIRCULAR.TabIndex = 0
        Me.BTN_SLP_SUR_CIRCULAR.Tag = 0
        Me.BTN_SLP_SUR_CIRCULAR.Text = "Circular"
        '
        'BTN_SLP_SUR_CIRC_ACTW
        '
        Me.BTN_SLP_SUR_CIRC_ACTW.Id = "BTN_SLP_SUR_CIRC_ACTW"
        Me.BTN_SLP_SUR_CIRC_ACTW.Name = "BTN_SLP_SUR_CIRC_ACTW"
        Me.BTN_SLP_SUR_CIRC_ACTW.Size = New System.Drawing.Size(184, 22)
        Me.BTN_SLP_SUR_CIRC_ACTW.TabIndex = 1
        Me.BTN_SLP_SUR_CIRC_ACTW.Tag = 1
        Me.BTN_SLP_SUR_CIRC_ACTW.Text = "Circular + Active Wedge"
        '
        'BTN_SLP_SUR_CIRC_PASW
        '
        Me.BTN_SLP_SUR_CIRC_PASW.Id = "BTN_SLP_SUR_CIRC_PASW"
        Me.BTN_SLP_SUR_CIRC_PASW.Name = "BTN_SLP_SUR_CIRC_PASW"
        Me.BTN_SLP_SUR_CIRC_PASW.Size = New System.Drawing.Size(184, 22)
        Me.BTN_SLP_SUR_CIRC_PASW.TabIndex = 2
        Me.BTN_SLP_SUR_CIRC_PASW.Tag = 2
        Me.BTN_SLP_SUR_CIRC_PASW.Text = "Circular + Passive Wedge"
        '
        'BTN_SLP_SUR_CIRC_ACTPASW
        '
        Me.BTN_SLP_SUR_CIRC_ACTPASW.Id = "BTN_SLP_SUR_CIRC_ACTPASW"
        Me.BTN_SLP_SUR_CIRC_ACTPASW.Name = "BTN_SLP_SUR_CIRC_ACTPASW"
        Me.BTN_SLP_SUR_CIRC_ACTPASW.Size = New System.Drawing.Size(184, 22)
        Me.BTN_SLP_SUR_CIRC_ACTPASW.TabIndex = 3
        Me.BTN_SLP_SUR_CIRC_ACTPASW.Tag = 3
        Me.BTN_SLP_SUR_CIRC_ACTPASW.Text = "Circular + Both Wedges"
        '
        'BTN_SLP_SUR_BLOCK
        '
        Me.BTN_SLP_SUR_BLOCK.Id = "BTN_SLP_SUR_BLOCK"
        Me.BTN_SLP_SUR_BLOCK.Name = "BTN_SLP_SUR_BLOCK"
        Me.BTN_SLP_SUR_BLOCK.Size = New System.Drawing.Size(184, 22)
        Me.BTN_SLP_SUR_BLOCK.TabIndex = 4
        Me.BTN_SLP_SUR_BLOCK.Tag = 4
        Me.BTN_SLP_SUR_BLOCK.Text = "Block"
        '
        'BTN_SLP_SUR_USER
        '
        Me.BTN_SLP_SUR_USER.Id = "BTN_SLP_SUR_USER"
        Me.BTN_SLP_SUR_USER.Name = "BTN_SLP_SUR_USER"
        Me.BTN_SLP_SUR_USER.Size = New System.Drawing.Size(184, 22)
        Me.BTN_SLP_SUR_USER.TabIndex = 5
        Me.BTN_SLP_SUR_USER.Tag = 5
        Me.BTN_SLP_SUR_USER.Text = "User Surface"
        '
        'PopupMenu36
        '
        Me.PopupMenu36.Id = "PopupMenu36"
        Me.PopupMenu36.Items.AddRange(New System.Windows.Forms.Control() {Me.BTN_SLP_RAD_SINGLE, Me.BTN_SLP_RAD_2P, Me.BTN_SLP_RAD_2VAL})
        Me.PopupMenu36.Name = "PopupMenu36"
        '
        'BTN_SLP_RAD_SINGLE
        '
        Me.BTN_SLP_RAD_SINGLE.Id = "BTN_SLP_RAD_SINGLE"
        Me.BTN_SLP_RAD_SINGLE.Name = "BTN_SLP_RAD_SINGLE"
        Me.BTN_SLP_RAD_SINGLE.Size = New System.Drawing.Size(140, 22)
        Me.BTN_SLP_RAD_SINGLE.TabIndex = 0
        Me.BTN_SLP_RAD_SINGLE.Tag = 0
        Me.BTN_SLP_RAD_SINGLE.Text = "Single Radius"
        '
        'BTN_SLP_RAD_2P
        '
        Me.BTN_SLP_RAD_2P.Id = "BTN_SLP_RAD_2P"
        Me.BTN_SLP_RAD_2P.Name = "BTN_SLP_RAD_2P"
        Me.BTN_SLP_RAD_2P.Size = New System.Drawing.Size(140, 22)
        Me.BTN_SLP_RAD_2P.TabIndex = 1
        Me.BTN_SLP_RAD_2P.Tag = 1
        Me.BTN_SLP_RAD_2P.Text = "Radius Points"
        '
        'BTN_SLP_RAD_2VAL
        '
        Me.BTN_SLP_RAD_2VAL.Id = "BTN_SLP_RAD_2VAL"
        Me.BTN_SLP_RAD_2VAL.Name = "BTN_SLP_RAD_2VAL"
        Me.BTN_SLP_RAD_2VAL.Size = New System.Drawing.Size(140, 22)
        Me.BTN_SLP_RAD_2VAL.TabIndex = 2
        Me.BTN_SLP_RAD_2VAL.Tag = 2
        Me.BTN_SLP_RAD_2VAL.Text = "Exact Radius"
        '
        'PopupMenu37
        '
        Me.PopupMenu37.Id = "PopupMenu37"
        Me.PopupMenu37.Items.AddRange(New System.Windows.Forms.Control() {Me.TOG_customLayers, Me.TOG_DrawCustomLayerLine, Me.Separator43, Me.BTN_ResetCustomLayers})
        Me.PopupMenu37.Name = "PopupMenu37"
        '
        'TOG_customLayers
        '
        Me.TOG_customLayers.Id = "TOG_customLayers"
        Me.TOG_customLayers.Name = "TOG_customLayers"
        Me.TOG_customLayers.Size = New System.Drawing.Size(141, 22)
        Me.TOG_customLayers.TabIndex = 0
        Me.TOG_customLayers.Text = "Use Custom Layers"
        '
        'TOG_DrawCustomLayerLine
        '
        Me.TOG_DrawCustomLayerLine.Id = "TOG_DrawCustomLayerLine"
        Me.TOG_DrawCustomLayerLine.Name = "TOG_DrawCustomLayerLine"
        Me.TOG_DrawCustomLayerLine.Size = New System.Drawing.Size(141, 22)
        Me.TOG_DrawCustomLayerLine.TabIndex = 1
        Me.TOG_DrawCustomLayerLine.Text = "Draw Layer Line"
        '
        'Separator43
        '
        Me.Separator43.Id = "Separator43"
        Me.Separator43.Name = "Separator43"
        Me.Separator43.Size = New System.Drawing.Size(141, 6)
        Me.Separator43.TabIndex = 2
        Me.Separator43.Orientation = Elegant.Ui.SeparatorOrientation.Horizontal
        '
        'BTN_ResetCustomLayers
        '
        Me.BTN_ResetCustomLayers.Id = "BTN_ResetCustomLayers"
        Me.BTN_ResetCustomLayers.Name = "BTN_ResetCustomLayers"
        Me.BTN_ResetCustomLayers.Size = New System.Drawing.Size(141, 22)
        Me.BTN_ResetCustomLayers.TabIndex = 3
        Me.BTN_ResetCustomLayers.Text = "Reset Layers"
        '
        'PopupMenu38
        '
        Me.PopupMenu38.Id = "PopupMenu38"
        Me.PopupMenu38.Items.AddRange(New System.Windows.Forms.Control() {Me.TOG_SlopeArrows, Me.TOG_SlopeShowNormal, Me.TOG_SlopeShowWater, Me.TOG_SlopeShowShear, Me.TOG_SlopeShowSelected, Me.TOG_SlopeShowSliceVals, Me.TOG_SlopeShowInterslice, Me.TOG_SlopeShowCoord})
        Me.PopupMenu38.Name = "PopupMenu38"
        '
        'TOG_SlopeArrows
        '
        Me.TOG_SlopeArrows.Id = "TOG_SlopeArrows"
        Me.TOG_SlopeArrows.Name = "TOG_SlopeArrows"
        Me.TOG_SlopeArrows.Size = New System.Drawing.Size(141, 22)
        Me.TOG_SlopeArrows.TabIndex = 0
        Me.TOG_SlopeArrows.Text = "Arrows"
        '
        'TOG_SlopeShowNormal
        '
        Me.TOG_SlopeShowNormal.Id = "TOG_SlopeShowNormal"
        Me.TOG_SlopeShowNormal.Name = "TOG_SlopeShowNormal"
        Me.TOG_SlopeShowNormal.Size = New System.Drawing.Size(141, 22)
        Me.TOG_SlopeShowNormal.TabIndex = 1
        Me.TOG_SlopeShowNormal.Text = "Normal Forces"
        '
        'TOG_SlopeShowWater
        '
        Me.TOG_SlopeShowWater.Id = "TOG_SlopeShowWater"
        Me.TOG_SlopeShowWater.Name = "TOG_SlopeShowWater"
        Me.TOG_SlopeShowWater.Size = New System.Drawing.Size(141, 22)
        Me.TOG_SlopeShowWater.TabIndex = 2
        Me.TOG_SlopeShowWater.Text = "Water"
        '
        'TOG_SlopeShowShear
        '
        Me.TOG_SlopeShowShear.Id = "TOG_SlopeShowShear"
        Me.TOG_SlopeShowShear.Name = "TOG_SlopeShowShear"
        Me.TOG_SlopeShowShear.Size = New System.Drawing.Size(141, 22)
        Me.TOG_SlopeShowShear.TabIndex = 3
        Me.TOG_SlopeShowShear.Text = "Shear"
        '
        'TOG_SlopeShowSelected
        '
        Me.TOG_SlopeShowSelected.Id = "TOG_SlopeShowSelected"
        Me.TOG_SlopeShowSelected.Name = "TOG_SlopeShowSelected"
        Me.TOG_SlopeShowSelected.Size = New System.Drawing.Size(141, 22)
        Me.TOG_SlopeShowSelected.TabIndex = 4
        Me.TOG_SlopeShowSelected.Text = "Selected Slice"
        '
        'TOG_SlopeShowSliceVals
        '
        Me.TOG_SlopeShowSliceVals.Id = "TOG_SlopeShowSliceVals"
        Me.TOG_SlopeShowSliceVals.Name = "TOG_SlopeShowSliceVals"
        Me.TOG_SlopeShowSliceVals.Size = New System.Drawing.Size(141, 22)
        Me.TOG_SlopeShowSliceVals.TabIndex = 5
        Me.TOG_SlopeShowSliceVals.Text = "Slice Values"
        '
        'TOG_SlopeShowInterslice
        '
        Me.TOG_SlopeShowInterslice.Id = "TOG_SlopeShowInterslice"
        Me.TOG_SlopeShowInterslice.Name = "TOG_SlopeShowInterslice"
        Me.TOG_SlopeShowInterslice.Size = New System.Drawing.Size(141, 22)
        Me.TOG_SlopeShowInterslice.TabIndex = 6
        Me.TOG_SlopeShowInterslice.Text = "Interslice Forces"
        '
        'TOG_SlopeShowCoord
        '
        Me.TOG_SlopeShowCoord.Id = "TOG_SlopeShowCoord"
        Me.TOG_SlopeShowCoord.Name = "TOG_SlopeShowCoord"
        Me.TOG_SlopeShowCoord.Size = New System.Drawing.Size(141, 22)
        Me.TOG_SlopeShowCoord.TabIndex = 7
        Me.TOG_SlopeShowCoord.Text = "Coordinates"
        '
        'PopupMenu39
        '
        Me.PopupMenu39.Id = "PopupMenu39"
        Me.PopupMenu39.Items.AddRange(New System.Windows.Forms.Control() {Me.BTN_NailsIncludeShear, Me.BTN_NailsIgnoreShear, Me.Separator46, Me.BTN_SoilNails_External, Me.BTN_SoilNails_Internal})
        Me.PopupMenu39.Name = "PopupMenu39"
        '
        'BTN_NailsIncludeShear
        '
        Me.BTN_NailsIncludeShear.Id = "BTN_NailsIncludeShear"
        Me.BTN_NailsIncludeShear.Name = "BTN_NailsIncludeShear"
        Me.BTN_NailsIncludeShear.Size = New System.Drawing.Size(140, 22)
        Me.BTN_NailsIncludeShear.TabIndex = 0
        Me.BTN_NailsIncludeShear.Text = "Include Shear"
        '
        'BTN_NailsIgnoreShear
        '
        Me.BTN_NailsIgnoreShear.Id = "BTN_NailsIgnoreShear"
        Me.BTN_NailsIgnoreShear.Name = "BTN_NailsIgnoreShear"
        Me.BTN_NailsIgnoreShear.Size = New System.Drawing.Size(140, 22)
        Me.BTN_NailsIgnoreShear.TabIndex = 1
        Me.BTN_NailsIgnoreShear.Text = "Ignore Shear"
        '
        'Separator46
        '
        Me.Separator46.Id = "Separator46"
        Me.Separator46.Name = "Separator46"
        Me.Separator46.Size = New System.Drawing.Size(140, 6)
        Me.Separator46.TabIndex = 2
        Me.Separator46.Orientation = Elegant.Ui.SeparatorOrientation.Horizontal
        '
        'BTN_SoilNails_External
        '
        Me.BTN_SoilNails_External.Id = "BTN_SoilNails_External"
        Me.BTN_SoilNails_External.Name = "BTN_SoilNails_External"
        Me.BTN_SoilNails_External.Size = New System.Drawing.Size(140, 22)
        Me.BTN_SoilNails_External.TabIndex = 3
        Me.BTN_SoilNails_External.Text = "External"
        '
        'BTN_SoilNails_Internal
        '
        Me.BTN_SoilNails_Internal.Id = "BTN_SoilNails_Internal"
        Me.BTN_SoilNails_Internal.Name = "BTN_SoilNails_Internal"
        Me.BTN_SoilNails_Internal.Size = New System.Drawing.Size(140, 22)
        Me.BTN_SoilNails_Internal.TabIndex = 4
        Me.BTN_SoilNails_Internal.Text = "Internal"
        '
        'PopupMenu40
        '
        Me.PopupMenu40.Id = "PopupMenu40"
        Me.PopupMenu40.Items.AddRange(New System.Windows.Forms.Control() {Me.BTN_ImportGeologismiki, Me.BTN_ExtractCPTtoBorings})
        Me.PopupMenu40.Name = "PopupMenu40"
        '
        'BTN_ImportGeologismiki
        '
        Me.BTN_ImportGeologismiki.Id = "BTN_ImportGeologismiki"
        Me.BTN_ImportGeologismiki.Name = "BTN_ImportGeologismiki"
        Me.BTN_ImportGeologismiki.Size = New System.Drawing.Size(153, 22)
        Me.BTN_ImportGeologismiki.TabIndex = 0
        Me.BTN_ImportGeologismiki.Text = "Import Geologismiki"
        '
        'BTN_ExtractCPTtoBorings
        '
        Me.BTN_ExtractCPTtoBorings.Id = "BTN_ExtractCPTtoBorings"
        Me.BTN_ExtractCPTtoBorings.Name = "BTN_ExtractCPTtoBorings"
        Me.BTN_ExtractCPTtoBorings.Size = New System.Drawing.Size(153, 22)
        Me.BTN_ExtractCPTtoBorings.TabIndex = 1
        Me.BTN_ExtractCPTtoBorings.Text = "CPT to Borings"
        '
        'PopupMenu41
        '
        Me.PopupMenu41.Id = "PopupMenu41"
        Me.PopupMenu41.Items.AddRange(New System.Windows.Forms.Control() {Me.BTN_Save2})
        Me.PopupMenu41.Name = "PopupMenu41"
        '
        'BTN_Save2
        '
        Me.BTN_Save2.Id = "BTN_Save2"
        Me.BTN_Save2.Name = "BTN_Save2"
        Me.BTN_Save2.Size = New System.Drawing.Size(140, 22)
        Me.BTN_Save2.TabIndex = 0
        Me.BTN_Save2.Text = "Save project"
        '
        'PopupMenu42
        '
        Me.PopupMenu42.Id = "PopupMenu42"
        Me.PopupMenu42.Items.AddRange(New System.Windows.Forms.Control() {Me.BTN_Open2})
        Me.PopupMenu42.Name = "PopupMenu42"
        '
        'BTN_Open2
        '
        Me.BTN_Open2.Id = "BTN_Open2"
        Me.BTN_Open2.Name = "BTN_Open2"
        Me.BTN_Open2.Size = New System.Drawing.Size(140, 22)
        Me.BTN_Open2.TabIndex = 0
        Me.BTN_Open2.Text = "Open project..."
        '
        'PopupMenu43
        '
        Me.PopupMenu43.Id = "PopupMenu43"
        Me.PopupMenu43.Items.AddRange(New System.Windows.Forms.Control() {Me.TOG_AdjustKoWithFR, Me.TOG_UseActualKaKPinParatie, Me.Separator51, Me.TOG_AllowSlaveTension})
        Me.PopupMenu43.Name = "PopupMenu43"
        '
        'TOG_AdjustKoWithFR
        '
        Me.TOG_AdjustKoWithFR.Id = "TOG_AdjustKoWithFR"
        Me.TOG_AdjustKoWithFR.Name = "TOG_AdjustKoWithFR"
        Me.TOG_AdjustKoWithFR.Size = New System.Drawing.Size(178, 22)
        Me.TOG_AdjustKoWithFR.TabIndex = 0
        Me.TOG_AdjustKoWithFR.Text = "Adjust Ko with Friction"
        '
        'TOG_UseActualKaKPinParatie
        '
        Me.TOG_UseActualKaKPinParatie.Id = "TOG_UseActualKaKPinParatie"
        Me.TOG_UseActualKaKPinParatie.Name = "TOG_UseActualKaKPinParatie"
        Me.TOG_UseActualKaKPinParatie.Size = New System.Drawing.Size(178, 22)
        Me.TOG_UseActualKaKPinParatie.TabIndex = 1
        Me.TOG_UseActualKaKPinParatie.Text = "Use Actual Ka/Kp"
        '
        'Separator51
        '
        Me.Separator51.Id = "Separator51"
        Me.Separator51.Name = "Separator51"
        Me.Separator51.Size = New System.Drawing.Size(178, 6)
        Me.Separator51.TabIndex = 2
        Me.Separator51.Orientation = Elegant.Ui.SeparatorOrientation.Horizontal
        '
        'TOG_AllowSlaveTension
        '
        Me.TOG_AllowSlaveTension.Id = "TOG_AllowSlaveTension"
        Me.TOG_AllowSlaveTension.Name = "TOG_AllowSlaveTension"
        Me.TOG_AllowSlaveTension.Size = New System.Drawing.Size(178, 22)
        Me.TOG_AllowSlaveTension.TabIndex = 3
        Me.TOG_AllowSlaveTension.Text = "Allow Slave Tension"
        '
        'PopupMenu44
        '
        Me.PopupMenu44.Id = "PopupMenu44"
        Me.PopupMenu44.Items.AddRange(New System.Windows.Forms.Control() {Me.TOG_DrawGWT, Me.TOG_DrawPorePressureLine, Me.Separator53, Me.RBTN_Water_DefineUserPress, Me.Separator54, Me.TOG_UseWaterLiner})
        Me.PopupMenu44.Name = "PopupMenu44"
        '
        'TOG_DrawGWT
        '
        Me.TOG_DrawGWT.Id = "TOG_DrawGWT"
        Me.TOG_DrawGWT.Name = "TOG_DrawGWT"
        Me.TOG_DrawGWT.Size = New System.Drawing.Size(178, 22)
        Me.TOG_DrawGWT.TabIndex = 0
        Me.TOG_DrawGWT.Text = "Draw Water Table"
        '
        'TOG_DrawPorePressureLine
        '
        Me.TOG_DrawPorePressureLine.Id = "TOG_DrawPorePressureLine"
        Me.TOG_DrawPorePressureLine.Name = "TOG_DrawPorePressureLine"
        Me.TOG_DrawPorePressureLine.Size = New System.Drawing.Size(178, 22)
        Me.TOG_DrawPorePressureLine.TabIndex = 1
        Me.TOG_DrawPorePressureLine.Text = "Draw Pore Pressure Line"
        '
        'Separator53
        '
        Me.Separator53.Id = "Separator53"
        Me.Separator53.Name = "Separator53"
        Me.Separator53.Size = New System.Drawing.Size(178, 6)
        Me.Separator53.TabIndex = 2
        Me.Separator53.Orientation = Elegant.Ui.SeparatorOrientation.Horizontal
        '
        'RBTN_Water_DefineUserPress
        '
        Me.RBTN_Water_DefineUserPress.Id = "RBTN_Water_DefineUserPress"
        Me.RBTN_Water_DefineUserPress.Name = "RBTN_Water_DefineUserPress"
        Me.RBTN_Water_DefineUserPress.Size = New System.Drawing.Size(178, 22)
        Me.RBTN_Water_DefineUserPress.TabIndex = 3
        Me.RBTN_Water_DefineUserPress.Text = "User Water Pressures"
        '
        'Separator54
        '
        Me.Separator54.Id = "Separator54"
        Me.Separator54.Name = "Separator54"
        Me.Separator54.Size = New System.Drawing.Size(178, 6)
        Me.Separator54.TabIndex = 4
        Me.Separator54.Orientation = Elegant.Ui.SeparatorOrientation.Horizontal
        '
        'TOG_UseWaterLiner
        '
        Me.TOG_UseWaterLiner.Id = "TOG_UseWaterLiner"
        Me.TOG_UseWaterLiner.Name = "TOG_UseWaterLiner"
        Me.TOG_UseWaterLiner.Size = New System.Drawing.Size(178, 22)
        Me.TOG_UseWaterLiner.TabIndex = 5
        Me.TOG_UseWaterLiner.Text = "Wall Liner"
        '
        'PopupMenu45
        '
        Me.PopupMenu45.Id = "PopupMenu45"
        Me.PopupMenu45.Items.AddRange(New System.Windows.Forms.Control() {Me.BTN_TrenchResults, Me.BTN_Trench_TableResults})
        Me.PopupMenu45.Name = "PopupMenu45"
        '
        'BTN_TrenchResults
        '
        Me.BTN_TrenchResults.Id = "BTN_TrenchResults"
        Me.BTN_TrenchResults.Name = "BTN_TrenchResults"
        Me.BTN_TrenchResults.Size = New System.Drawing.Size(140, 22)
        Me.BTN_TrenchResults.TabIndex = 0
        Me.BTN_TrenchResults.Text = "Trench Results"
        '
        'BTN_Trench_TableResults
        '
        Me.BTN_Trench_TableResults.Id = "BTN_Trench_TableResults"
        Me.BTN_Trench_TableResults.Name = "BTN_Trench_TableResults"
        Me.BTN_Trench_TableResults.Size = New System.Drawing.Size(140, 22)
        Me.BTN_Trench_TableResults.TabIndex = 1
        Me.BTN_Trench_TableResults.Text = "Trench Tables"
        '
        'PopupMenu46
        '
        Me.PopupMenu46.Id = "PopupMenu46"
        Me.PopupMenu46.Items.AddRange(New System.Windows.Forms.Control() {Me.BTN_SteelStrips, Me.BTN_Geogrids, Me.BTN_Geotextiles})
        Me.PopupMenu46.Name = "PopupMenu46"
        '
        'BTN_SteelStrips
        '
        Me.BTN_SteelStrips.Id = "BTN_SteelStrips"
        Me.BTN_SteelStrips.Name = "BTN_SteelStrips"
        Me.BTN_SteelStrips.Size = New System.Drawing.Size(140, 22)
        Me.BTN_SteelStrips.TabIndex = 0
        Me.BTN_SteelStrips.Text = "Steel Strips"
        '
        'BTN_Geogrids
        '
        Me.BTN_Geogrids.Id = "BTN_Geogrids"
        Me.BTN_Geogrids.Name = "BTN_Geogrids"
        Me.BTN_Geogrids.Size = New System.Drawing.Size(140, 22)
        Me.BTN_Geogrids.TabIndex = 1
        Me.BTN_Geogrids.Text = "Geogrids"
        '
        'BTN_Geotextiles
        '
        Me.BTN_Geotextiles.Id = "BTN_Geotextiles"
        Me.BTN_Geotextiles.Name = "BTN_Geotextiles"
        Me.BTN_Geotextiles.Size = New System.Drawing.Size(140, 22)
        Me.BTN_Geotextiles.TabIndex = 2
        Me.BTN_Geotextiles.Text = "Geotextiles"
        '
        'PopupMenu47
        '
        Me.PopupMenu47.Id = "PopupMenu47"
        Me.PopupMenu47.Items.AddRange(New System.Windows.Forms.Control() {Me.BTN_SoilR_PositionOnSurface, Me.BTN_SoilR_EraseAll})
        Me.PopupMenu47.Name = "PopupMenu47"
        '
        'BTN_SoilR_PositionOnSurface
        '
        Me.BTN_SoilR_PositionOnSurface.Id = "BTN_SoilR_PositionOnSurface"
        Me.BTN_SoilR_PositionOnSurface.Name = "BTN_SoilR_PositionOnSurface"
        Me.BTN_SoilR_PositionOnSurface.Size = New System.Drawing.Size(153, 22)
        Me.BTN_SoilR_PositionOnSurface.TabIndex = 0
        Me.BTN_SoilR_PositionOnSurface.Text = "Position on Surface"
        '
        'BTN_SoilR_EraseAll
        '
        Me.BTN_SoilR_EraseAll.Id = "BTN_SoilR_EraseAll"
        Me.BTN_SoilR_EraseAll.Name = "BTN_SoilR_EraseAll"
        Me.BTN_SoilR_EraseAll.Size = New System.Drawing.Size(153, 22)
        Me.BTN_SoilR_EraseAll.TabIndex = 1
        Me.BTN_SoilR_EraseAll.Text = "Erase All"
        '
        'PopupMenu48
        '
        Me.PopupMenu48.Id = "PopupMenu48"
        Me.PopupMenu48.Items.AddRange(New System.Windows.Forms.Control() {Me.BTN_EraseMSEwalls})
        Me.PopupMenu48.Name = "PopupMenu48"
        '
        'BTN_EraseMSEwalls
        '
        Me.BTN_EraseMSEwalls.Id = "BTN_EraseMSEwalls"
        Me.BTN_EraseMSEwalls.Name = "BTN_EraseMSEwalls"
        Me.BTN_EraseMSEwalls.Size = New System.Drawing.Size(140, 22)
        Me.BTN_EraseMSEwalls.TabIndex = 0
        Me.BTN_EraseMSEwalls.Text = "Erase MSE Walls"
        '
        'PopupMenu49
        '
        Me.PopupMenu49.Id = "PopupMenu49"
        Me.PopupMenu49.Items.AddRange(New System.Windows.Forms.Control() {Me.BTN_ThrustAuto, Me.BTN_Thrust_Man0, Me.BTN_Thrust_Man1})
        Me.PopupMenu49.Name = "PopupMenu49"
        '
        'BTN_ThrustAuto
        '
        Me.BTN_ThrustAuto.Id = "BTN_ThrustAuto"
        Me.BTN_ThrustAuto.Name = "BTN_ThrustAuto"
        Me.BTN_ThrustAuto.Size = New System.Drawing.Size(140, 22)
        Me.BTN_ThrustAuto.TabIndex = 0
        Me.BTN_ThrustAuto.Text = "Automatic"
        '
        'BTN_Thrust_Man0
        '
        Me.BTN_Thrust_Man0.Id = "BTN_Thrust_Man0"
        Me.BTN_Thrust_Man0.Name = "BTN_Thrust_Man0"
        Me.BTN_Thrust_Man0.Size = New System.Drawing.Size(140, 22)
        Me.BTN_Thrust_Man0.TabIndex = 1
        Me.BTN_Thrust_Man0.Text = "Left Wall"
        '
        'BTN_Thrust_Man1
        '
        Me.BTN_Thrust_Man1.Id = "BTN_Thrust_Man1"
        Me.BTN_Thrust_Man1.Name = "BTN_Thrust_Man1"
        Me.BTN_Thrust_Man1.Size = New System.Drawing.Size(140, 22)
        Me.BTN_Thrust_Man1.TabIndex = 2
        Me.BTN_Thrust_Man1.Text = "Right Wall"
        '
        'PopupMenu50
        '
        Me.PopupMenu50.Id = "PopupMenu50"
        Me.PopupMenu50.Items.AddRange(New System.Windows.Forms.Control() {Me.btnMaterialConcrete, Me.btnReinforcementSteel, Me.btnSteel, Me.Separator65, Me.btnMaterialUser, Me.btnMaterialTimber})
        Me.PopupMenu50.Name = "PopupMenu50"
        '
        'btnMaterialConcrete
        '
        Me.btnMaterialConcrete.Id = "btnMaterialConcrete"
        Me.btnMaterialConcrete.Name = "btnMaterialConcrete"
        Me.btnMaterialConcrete.Size = New System.Drawing.Size(141, 22)
        Me.btnMaterialConcrete.TabIndex = 0
        Me.btnMaterialConcrete.Text = "Concrete"
        '
        'btnReinforcementSteel
        '
        Me.btnReinforcementSteel.Id = "btnReinforcementSteel"
        Me.btnReinforcementSteel.Name = "btnReinforcementSteel"
        Me.btnReinforcementSteel.Size = New System.Drawing.Size(141, 22)
        Me.btnReinforcementSteel.TabIndex = 1
        Me.btnReinforcementSteel.Text = "Reinforcing Steel"
        '
        'btnSteel
        '
        Me.btnSteel.Id = "btnSteel"
        Me.btnSteel.Name = "btnSteel"
        Me.btnSteel.Size = New System.Drawing.Size(141, 22)
        Me.btnSteel.TabIndex = 2
        Me.btnSteel.Text = "Structural Steel"
        '
        'Separator65
        '
        Me.Separator65.Id = "Separator65"
        Me.Separator65.Name = "Separator65"
        Me.Separator65.Size = New System.Drawing.Size(141, 6)
        Me.Separator65.TabIndex = 3
        Me.Separator65.Orientation = Elegant.Ui.SeparatorOrientation.Horizontal
        '
        'btnMaterialUser
        '
        Me.btnMaterialUser.Id = "btnMaterialUser"
        Me.btnMaterialUser.Name = "btnMaterialUser"
        Me.btnMaterialUser.Size = New System.Drawing.Size(141, 22)
        Me.btnMaterialUser.TabIndex = 4
        Me.btnMaterialUser.Text = "User Materials"
        '
        'btnMaterialTimber
        '
        Me.btnMaterialTimber.Id = "btnMaterialTimber"
        Me.btnMaterialTimber.Name = "btnMaterialTimber"
        Me.btnMaterialTimber.Size = New System.Drawing.Size(141, 22)
        Me.btnMaterialTimber.TabIndex = 5
        Me.btnMaterialTimber.Text = "Timber"
        '
        'PopupMenu51
        '
        Me.PopupMenu51.Id = "PopupMenu51"
        Me.PopupMenu51.Items.AddRange(New System.Windows.Forms.Control() {Me.TOG_ProblemType_Auto, Me.Separator66, Me.TOG_ProblemType_0, Me.TOG_ProblemType_1, Me.TOG_ProblemType_2, Me.TOG_ProblemType_3})
        Me.PopupMenu51.Name = "PopupMenu51"
        '
        'TOG_ProblemType_Auto
        '
        Me.TOG_ProblemType_Auto.Id = "TOG_ProblemType_Auto"
        Me.TOG_ProblemType_Auto.Name = "TOG_ProblemType_Auto"
        Me.TOG_ProblemType_Auto.RadioGroupName = "ProblemType"
        Me.TOG_ProblemType_Auto.Size = New System.Drawing.Size(141, 22)
        Me.TOG_ProblemType_Auto.TabIndex = 0
        Me.TOG_ProblemType_Auto.Text = "Automatic"
        '
        'Separator66
        '
        Me.Separator66.Id = "Separator66"
        Me.Separator66.Name = "Separator66"
        Me.Separator66.Size = New System.Drawing.Size(141, 6)
        Me.Separator66.TabIndex = 1
        Me.Separator66.Orientation = Elegant.Ui.SeparatorOrientation.Horizontal
        '
        'TOG_ProblemType_0
        '
        Me.TOG_ProblemType_0.Id = "TOG_ProblemType_0"
        Me.TOG_ProblemType_0.Name = "TOG_ProblemType_0"
        Me.TOG_ProblemType_0.RadioGroupName = "ProblemType"
        Me.TOG_ProblemType_0.Size = New System.Drawing.Size(141, 22)
        Me.TOG_ProblemType_0.TabIndex = 2
        Me.TOG_ProblemType_0.Text = "Cantilever"
        '
        'TOG_ProblemType_1
        '
        Me.TOG_ProblemType_1.Id = "TOG_ProblemType_1"
        Me.TOG_ProblemType_1.Name = "TOG_ProblemType_1"
        Me.TOG_ProblemType_1.RadioGroupName = "ProblemType"
        Me.TOG_ProblemType_1.Size = New System.Drawing.Size(141, 22)
        Me.TOG_ProblemType_1.TabIndex = 3
        Me.TOG_ProblemType_1.Text = "Single Support"
        '
        'TOG_ProblemType_2
        '
        Me.TOG_ProblemType_2.Id = "TOG_ProblemType_2"
        Me.TOG_ProblemType_2.Name = "TOG_ProblemType_2"
        Me.TOG_ProblemType_2.RadioGroupName = "ProblemType"
        Me.TOG_ProblemType_2.Size = New System.Drawing.Size(141, 22)
        Me.TOG_ProblemType_2.TabIndex = 4
        Me.TOG_ProblemType_2.Text = "Multiple Supports"
        '
        'TOG_ProblemType_3
        '
        Me.TOG_ProblemType_3.Id = "TOG_ProblemType_3"
        Me.TOG_ProblemType_3.Name = "TOG_ProblemType_3"
        Me.TOG_ProblemType_3.RadioGroupName = "ProblemType"
        Me.TOG_ProblemType_3.Size = New System.Drawing.Size(141, 22)
        Me.TOG_ProblemType_3.TabIndex = 5
        Me.TOG_ProblemType_3.Text = "Other"
        '
        'PopupMenu52
        '
        Me.PopupMenu52.Id = "PopupMenu52"
        Me.PopupMenu52.Items.AddRange(New System.Windows.Forms.Control() {Me.BTN_Edit_STRmatChanges, Me.BTN_STRmatChange_Erase, Me.BTN_STRmatChange_EraseAll})
        Me.PopupMenu52.Name = "PopupMenu52"
        '
        'BTN_Edit_STRmatChanges
        '
        Me.BTN_Edit_STRmatChanges.Id = "BTN_Edit_STRmatChanges"
        Me.BTN_Edit_STRmatChanges.Name = "BTN_Edit_STRmatChanges"
        Me.BTN_Edit_STRmatChanges.Size = New System.Drawing.Size(166, 22)
        Me.BTN_Edit_STRmatChanges.TabIndex = 0
        Me.BTN_Edit_STRmatChanges.Text = "Edit Material Changes"
        '
        'BTN_STRmatChange_Erase
        '
        Me.BTN_STRmatChange_Erase.Id = "BTN_STRmatChange_Erase"
        Me.BTN_STRmatChange_Erase.Name = "BTN_STRmatChange_Erase"
        Me.BTN_STRmatChange_Erase.Size = New System.Drawing.Size(166, 22)
        Me.BTN_STRmatChange_Erase.TabIndex = 1
        Me.BTN_STRmatChange_Erase.Text = "Erase Stage Changes"
        '
        'BTN_STRmatChange_EraseAll
        '
        Me.BTN_STRmatChange_EraseAll.Id = "BTN_STRmatChange_EraseAll"
        Me.BTN_STRmatChange_EraseAll.Name = "BTN_STRmatChange_EraseAll"
        Me.BTN_STRmatChange_EraseAll.Size = New System.Drawing.Size(166, 22)
        Me.BTN_STRmatChange_EraseAll.TabIndex = 2
        Me.BTN_STRmatChange_EraseAll.Text = "Erase All Changes"
        '
        'PopupMenu53
        '
        Me.PopupMenu53.Id = "PopupMenu53"
        Me.PopupMenu53.Items.AddRange(New System.Windows.Forms.Control() {Me.TOG_ToeFS_passive, Me.TOG_ToeFS_Rotation, Me.TOG_ToeFS_Length})
        Me.PopupMenu53.Name = "PopupMenu53"
        '
        'TOG_ToeFS_passive
        '
        Me.TOG_ToeFS_passive.Id = "TOG_ToeFS_passive"
        Me.TOG_ToeFS_passive.Name = "TOG_ToeFS_passive"
        Me.TOG_ToeFS_passive.Size = New System.Drawing.Size(140, 22)
        Me.TOG_ToeFS_passive.TabIndex = 0
        Me.TOG_ToeFS_passive.Text = "Passive FS"
        '
        'TOG_ToeFS_Rotation
        '
        Me.TOG_ToeFS_Rotation.Id = "TOG_ToeFS_Rotation"
        Me.TOG_ToeFS_Rotation.Name = "TOG_ToeFS_Rotation"
        Me.TOG_ToeFS_Rotation.Size = New System.Drawing.Size(140, 22)
        Me.TOG_ToeFS_Rotation.TabIndex = 1
        Me.TOG_ToeFS_Rotation.Text = "Rotation FS"
        '
        'TOG_ToeFS_Length
        '
        Me.TOG_ToeFS_Length.Id = "TOG_ToeFS_Length"
        Me.TOG_ToeFS_Length.Name = "TOG_ToeFS_Length"
        Me.TOG_ToeFS_Length.Size = New System.Drawing.Size(140, 22)
        Me.TOG_ToeFS_Length.TabIndex = 2
        Me.TOG_ToeFS_Length.Text = "Length FS"
        '
        'PopupMenu54
        '
        Me.PopupMenu54.Id = "PopupMenu54"
        Me.PopupMenu54.Items.AddRange(New System.Windows.Forms.Control() {Me.TOG_BasalFS, Me.TOG_Clough})
        Me.PopupMenu54.Name = "PopupMenu54"
        '
        'TOG_BasalFS
        '
        Me.TOG_BasalFS.Id = "TOG_BasalFS"
        Me.TOG_BasalFS.Name = "TOG_BasalFS"
        Me.TOG_BasalFS.Size = New System.Drawing.Size(140, 22)
        Me.TOG_BasalFS.TabIndex = 0
        Me.TOG_BasalFS.Text = "Basal FS"
        '
        'TOG_Clough
        '
        Me.TOG_Clough.Id = "TOG_Clough"
        Me.TOG_Clough.Name = "TOG_Clough"
        Me.TOG_Clough.Size = New System.Drawing.Size(140, 22)
        Me.TOG_Clough.TabIndex = 1
        Me.TOG_Clough.Text = "Clough"
        '
        'PopupMenu55
        '
        Me.PopupMenu55.Id = "PopupMenu55"
        Me.PopupMenu55.Items.AddRange(New System.Windows.Forms.Control() {Me.TOG_Settle_Calc, Me.TOG_CloughUseMod})
        Me.PopupMenu55.Name = "PopupMenu55"
        '
        'TOG_Settle_Calc
        '
        Me.TOG_Settle_Calc.Id = "TOG_Settle_Calc"
        Me.TOG_Settle_Calc.Name = "TOG_Settle_Calc"
        Me.TOG_Settle_Calc.Size = New System.Drawing.Size(166, 22)
        Me.TOG_Settle_Calc.TabIndex = 0
        Me.TOG_Settle_Calc.Text = "Calculate Settlements"
        '
        'TOG_CloughUseMod
        '
        Me.TOG_CloughUseMod.Id = "TOG_CloughUseMod"
        Me.TOG_CloughUseMod.Name = "TOG_CloughUseMod"
        Me.TOG_CloughUseMod.Size = New System.Drawing.Size(166, 22)
        Me.TOG_CloughUseMod.TabIndex = 1
        Me.TOG_CloughUseMod.Text = "Modified Clough"
        '
        'ApplicationMenuRightPanePopupMenu1
        '
        Me.ApplicationMenuRightPanePopupMenu1.Id = "ApplicationMenuRightPanePopupMenu1"
        Me.ApplicationMenuRightPanePopupMenu1.Items.AddRange(New System.Windows.Forms.Control() {Me.ButtonSaveAs_, Me.SaveAsVersion2007_, Me.SaveAsVersion2006_, Me.BTN_SaveAsVersion2011_1})
        Me.ApplicationMenuRightPanePopupMenu1.Name = "ApplicationMenuRightPanePopupMenu1"
        Me.ApplicationMenuRightPanePopupMenu1.PlacementMode = Elegant.Ui.PopupPlacementMode.Right
        '
        'ButtonSaveAs_
        '
        Me.ButtonSaveAs_.Id = "ButtonSaveAs_"
        Me.ButtonSaveAs_.Name = "ButtonSaveAs_"
        Me.ButtonSaveAs_.Size = New System.Drawing.Size(160, 22)
        Me.ButtonSaveAs_.TabIndex = 0
        Me.ButtonSaveAs_.Text = "Save As..."
        '
        'SaveAsVersion2007_
        '
        Me.SaveAsVersion2007_.Id = "SaveAsVersion2007_"
        Me.SaveAsVersion2007_.Name = "SaveAsVersion2007_"
        Me.SaveAsVersion2007_.Size = New System.Drawing.Size(160, 22)
        Me.SaveAsVersion2007_.TabIndex = 1
        Me.SaveAsVersion2007_.Text = "Save As Version 2007"
        '
        'SaveAsVersion2006_
        '
        Me.SaveAsVersion2006_.Id = "SaveAsVersion2006_"
        Me.SaveAsVersion2006_.Name = "SaveAsVersion2006_"
        Me.SaveAsVersion2006_.Size = New System.Drawing.Size(160, 22)
        Me.SaveAsVersion2006_.TabIndex = 2
        Me.SaveAsVersion2006_.Text = "Save As Version 2006"
        '
        'BTN_SaveAsVersion2011_1
        '
        Me.BTN_SaveAsVersion2011_1.Id = "BTN_SaveAsVersion2011_1"
        Me.BTN_SaveAsVersion2011_1.Name = "BTN_SaveAsVersion2011_1"
        Me.BTN_SaveAsVersion2011_1.Size = New System.Drawing.Size(160, 22)
        Me.BTN_SaveAsVersion2011_1.TabIndex = 3
        Me.BTN_SaveAsVersion2011_1.Text = "Save As Version 2011"
        '
        'RecentFilesPopup
        '
        Me.RecentFilesPopup.Id = "RecentFilesPopup"
        Me.RecentFilesPopup.Name = "RecentFilesPopup"
        Me.RecentFilesPopup.PlacementMode = Elegant.Ui.PopupPlacementMode.Right
        Me.RecentFilesPopup.Size = New System.Drawing.Size(300, 24)
        '
        'RibbonTabPage1
        '
        Me.RibbonTabPage1.Controls.Add(Me.RibbonGroup23)
        Me.RibbonTabPage1.Controls.Add(Me.RibbonGroup_ACT)
        Me.RibbonTabPage1.Controls.Add(Me.RibbonGroup29)
        Me.RibbonTabPage1.Controls.Add(Me.RibbonGroup13)
        Me.RibbonTabPage1.Controls.Add(Me.RibbonGroupPanel32)
        Me.RibbonTabPage1.Controls.Add(Me.panelInfo)
        Me.RibbonTabPage1.Controls.Add(Me.RibbonGroup7)
        Me.RibbonTabPage1.Id = "RibbonTabPage1"
        Me.RibbonTabPage1.Name = "RibbonTabPage1"
        Me.RibbonTabPage1.TabIndex = 0
        Me.RibbonTabPage1.Text = "Home"
        '
        'RibbonGroup23
        '
        Me.RibbonGroup23.Controls.Add(Me.DropOpen)
        Me.RibbonGroup23.Controls.Add(Me.DropSave)
        Me.RibbonGroup23.Id = "RibbonGroup23"
        Me.RibbonGroup23.Location = New System.Drawing.Point(3, 2)
        Me.RibbonGroup23.Name = "RibbonGroup23"
        Me.RibbonGroup23.Size = New System.Drawing.Size(124, 112)
        Me.RibbonGroup23.TabIndex = 0
        Me.RibbonGroup23.Text = "File"
        '
        'DropOpen
        '
        Me.DropOpen.Id = "DropOpen"
        Me.DropOpen.Location = New System.Drawing.Point(4, 4)
        Me.DropOpen.Name = "DropOpen"
        Me.DropOpen.Size = New System.Drawing.Size(56, 72)
        Me.DropOpen.TabIndex = 0
        Me.DropOpen.Text = "Open"
        Me.DropOpen.Popup = Me.PopupMenu42
        '
        'DropSave
        '
        Me.DropSave.Id = "DropSave"
        Me.DropSave.Location = New System.Drawing.Point(62, 4)
        Me.DropSave.Name = "DropSave"
        Me.DropSave.Size = New System.Drawing.Size(56, 72)
        Me.DropSave.TabIndex = 1
        Me.DropSave.Text = "Save"
        Me.DropSave.Popup = Me.PopupMenu41
        '
        'RibbonGroup_ACT
        '
        Me.RibbonGroup_ACT.Controls.Add(Me.listDesignSections)
        Me.RibbonGroup_ACT.Controls.Add(Me.btnEditSection)
        Me.RibbonGroup_ACT.Controls.Add(Me.Separator1)
        Me.RibbonGroup_ACT.Controls.Add(Me.btnDesignSectionView)
        Me.RibbonGroup_ACT.Id = "RibbonGroup_ACT"
        Me.RibbonGroup_ACT.Location = New System.Drawing.Point(130, 2)
        Me.RibbonGroup_ACT.Name = "RibbonGroup_ACT"
        Me.RibbonGroup_ACT.Size = New System.Drawing.Size(264, 112)
        Me.RibbonGroup_ACT.TabIndex = 1
        Me.RibbonGroup_ACT.Text = "Design Sections"
        '
        'listDesignSections
        '
        Me.listDesignSections.Id = "listDesignSections"
        Me.listDesignSections.Location = New System.Drawing.Point(4, 4)
        Me.listDesignSections.Name = "listDesignSections"
        Me.listDesignSections.Size = New System.Drawing.Size(150, 22)
        Me.listDesignSections.TabIndex = 0
        Me.listDesignSections.TextEditorWidth = 150
        '
        'btnEditSection
        '
        Me.btnEditSection.Id = "btnEditSection"
        Me.btnEditSection.Location = New System.Drawing.Point(4, 28)
        Me.btnEditSection.Name = "btnEditSection"
        Me.btnEditSection.Size = New System.Drawing.Size(94, 22)
        Me.btnEditSection.TabIndex = 1
        Me.btnEditSection.Text = "Edit Section"
        '
        'Separator1
        '
        Me.Separator1.Id = "Separator1"
        Me.Separator1.Location = New System.Drawing.Point(156, 4)
        Me.Separator1.Name = "Separator1"
        Me.Separator1.Size = New System.Drawing.Size(6, 70)
        Me.Separator1.TabIndex = 2
        '
        'btnDesignSectionView
        '
        Me.btnDesignSectionView.Id = "btnDesignSectionView"
        Me.btnDesignSectionView.Location = New System.Drawing.Point(164, 4)
        Me.btnDesignSectionView.Name = "btnDesignSectionView"
        Me.btnDesignSectionView.Size = New System.Drawing.Size(94, 22)
        Me.btnDesignSectionView.TabIndex = 3
        Me.btnDesignSectionView.Text = "View Section"
        '
        'RibbonGroup29
        '
        Me.RibbonGroup29.Controls.Add(Me.btnDesignSectionAdd)
        Me.RibbonGroup29.Controls.Add(Me.btnDeleteSection)
        Me.RibbonGroup29.Controls.Add(Me.Separator67)
        Me.RibbonGroup29.Controls.Add(Me.BTN_LinkDS)
        Me.RibbonGroup29.Id = "RibbonGroup29"
        Me.RibbonGroup29.Location = New System.Drawing.Point(397, 2)
        Me.RibbonGroup29.Name = "RibbonGroup29"
        Me.RibbonGroup29.Size = New System.Drawing.Size(226, 112)
        Me.RibbonGroup29.TabIndex = 2
        Me.RibbonGroup29.Text = "Add / Remove"
        '
        'btnDesignSectionAdd
        '
        Me.btnDesignSectionAdd.Id = "btnDesignSectionAdd"
        Me.btnDesignSectionAdd.Location = New System.Drawing.Point(4, 4)
        Me.btnDesignSectionAdd.Name = "btnDesignSectionAdd"
        Me.btnDesignSectionAdd.Size = New System.Drawing.Size(88, 22)
        Me.btnDesignSectionAdd.TabIndex = 0
        Me.btnDesignSectionAdd.Text = "Add Section"
        '
        'btnDeleteSection
        '
        Me.btnDeleteSection.Id = "btnDeleteSection"
        Me.btnDeleteSection.Location = New System.Drawing.Point(4, 28)
        Me.btnDeleteSection.Name = "btnDeleteSection"
        Me.btnDeleteSection.Size = New System.Drawing.Size(106, 22)
        Me.btnDeleteSection.TabIndex = 1
        Me.btnDeleteSection.Text = "Delete Section"
        '
        'Separator67
        '
        Me.Separator67.Id = "Separator67"
        Me.Separator67.Location = New System.Drawing.Point(112, 4)
        Me.Separator67.Name = "Separator67"
        Me.Separator67.Size = New System.Drawing.Size(6, 70)
        Me.Separator67.TabIndex = 2
        '
        'BTN_LinkDS
        '
        Me.BTN_LinkDS.Id = "BTN_LinkDS"
        Me.BTN_LinkDS.Location = New System.Drawing.Point(120, 4)
        Me.BTN_LinkDS.Name = "BTN_LinkDS"
        Me.BTN_LinkDS.Size = New System.Drawing.Size(100, 22)
        Me.BTN_LinkDS.TabIndex = 3
        Me.BTN_LinkDS.Text = "Link Sections"
        '
        'RibbonGroup13
        '
        Me.RibbonGroup13.Controls.Add(Me.RBTN_Wizard)
        Me.RibbonGroup13.Controls.Add(Me.RBTN_Wizard3D)
        Me.RibbonGroup13.Controls.Add(Me.Label18)
        Me.RibbonGroup13.Id = "RibbonGroup13"
        Me.RibbonGroup13.Location = New System.Drawing.Point(626, 2)
        Me.RibbonGroup13.Name = "RibbonGroup13"
        Me.RibbonGroup13.Size = New System.Drawing.Size(125, 112)
        Me.RibbonGroup13.TabIndex = 3
        Me.RibbonGroup13.Text = "Wizards"
        '
        'RBTN_Wizard
        '
        Me.RBTN_Wizard.Id = "RBTN_Wizard"
        Me.RBTN_Wizard.Location = New System.Drawing.Point(4, 4)
        Me.RBTN_Wizard.Name = "RBTN_Wizard"
        Me.RBTN_Wizard.Size = New System.Drawing.Size(57, 22)
        Me.RBTN_Wizard.TabIndex = 0
        Me.RBTN_Wizard.Text = "Wizard"
        '
        'RBTN_Wizard3D
        '
        Me.RBTN_Wizard3D.Id = "RBTN_Wizard3D"
        Me.RBTN_Wizard3D.Location = New System.Drawing.Point(4, 28)
        Me.RBTN_Wizard3D.Name = "RBTN_Wizard3D"
        Me.RBTN_Wizard3D.Size = New System.Drawing.Size(75, 22)
        Me.RBTN_Wizard3D.TabIndex = 1
        Me.RBTN_Wizard3D.Text = "3D Wizard"
        '
        'Label18
        '
        Me.Label18.Id = "Label18"
        Me.Label18.Location = New System.Drawing.Point(4, 52)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(115, 20)
        Me.Label18.TabIndex = 2
        Me.Label18.Text = "Start a new model"
        '
        'RibbonGroupPanel32
        '
        Me.RibbonGroupPanel32.Controls.Add(Me.BTN_MoveModel)
        Me.RibbonGroupPanel32.Controls.Add(Me.RBTN_StatisticalSoilParam)
        Me.RibbonGroupPanel32.Id = "RibbonGroupPanel32"
        Me.RibbonGroupPanel32.Location = New System.Drawing.Point(754, 2)
        Me.RibbonGroupPanel32.Name = "RibbonGroupPanel32"
        Me.RibbonGroupPanel32.Size = New System.Drawing.Size(281, 112)
        Me.RibbonGroupPanel32.TabIndex = 4
        Me.RibbonGroupPanel32.Text = "Model"
        '
        'BTN_MoveModel
        '
        Me.BTN_MoveModel.Id = "BTN_MoveModel"
        Me.BTN_MoveModel.Location = New System.Drawing.Point(4, 4)
        Me.BTN_MoveModel.Name = "BTN_MoveModel"
        Me.BTN_MoveModel.Size = New System.Drawing.Size(82, 72)
        Me.BTN_MoveModel.TabIndex = 0
        Me.BTN_MoveModel.Text = "Move Model"
        '
        'RBTN_StatisticalSoilParam
        '
        Me.RBTN_StatisticalSoilParam.Id = "RBTN_StatisticalSoilParam"
        Me.RBTN_StatisticalSoilParam.Location = New System.Drawing.Point(88, 4)
        Me.RBTN_StatisticalSoilParam.Name = "RBTN_StatisticalSoilParam"
        Me.RBTN_StatisticalSoilParam.Size = New System.Drawing.Size(187, 72)
        Me.RBTN_StatisticalSoilParam.TabIndex = 1
        Me.RBTN_StatisticalSoilParam.Text = "Statistical Soil Parameters"
        '
        'panelInfo
        '
        Me.panelInfo.Controls.Add(Me.btnProjectInfo)
        Me.panelInfo.Controls.Add(Me.btnDesignSectionInfo)
        Me.panelInfo.Id = "panelInfo"
        Me.panelInfo.Location = New System.Drawing.Point(1038, 2)
        Me.panelInfo.Name = "panelInfo"
        Me.panelInfo.Size = New System.Drawing.Size(200, 112)
        Me.panelInfo.TabIndex = 5
        Me.panelInfo.Text = "Info"
        '
        'btnProjectInfo
        '
        Me.btnProjectInfo.Id = "btnProjectInfo"
        Me.btnProjectInfo.Location = New System.Drawing.Point(4, 4)
        Me.btnProjectInfo.Name = "btnProjectInfo"
        Me.btnProjectInfo.Size = New System.Drawing.Size(94, 72)
        Me.btnProjectInfo.TabIndex = 0
        Me.btnProjectInfo.Text = "Project Info"
        '
        'btnDesignSectionInfo
        '
        Me.btnDesignSectionInfo.Id = "btnDesignSectionInfo"
        Me.btnDesignSectionInfo.Location = New System.Drawing.Point(100, 4)
        Me.btnDesignSectionInfo.Name = "btnDesignSectionInfo"
        Me.btnDesignSectionInfo.Size = New System.Drawing.Size(94, 72)
        Me.btnDesignSectionInfo.TabIndex = 1
        Me.btnDesignSectionInfo.Text = "Section Info"
        '
        'RibbonGroup7
        '
        Me.RibbonGroup7.Controls.Add(Me.Button1)
        Me.RibbonGroup7.Controls.Add(Me.Button4)
        Me.RibbonGroup7.Controls.Add(Me.Button6)
        Me.RibbonGroup7.Controls.Add(Me.BTN_PerformBatchTestingWithSave)
        Me.RibbonGroup7.Id = "RibbonGroup7"
        Me.RibbonGroup7.Location = New System.Drawing.Point(1241, 2)
        Me.RibbonGroup7.Name = "RibbonGroup7"
        Me.RibbonGroup7.Size = New System.Drawing.Size(206, 112)
        Me.RibbonGroup7.TabIndex = 6
        Me.RibbonGroup7.Text = "Developer"
        '
        'Button1
        '
        Me.Button1.Id = "Button1"
        Me.Button1.Location = New System.Drawing.Point(4, 4)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(57, 22)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Test 1"
        '
        'Button4
        '
        Me.Button4.Id = "Button4"
        Me.Button4.Location = New System.Drawing.Point(4, 28)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(57, 22)
        Me.Button4.TabIndex = 1
        Me.Button4.Text = "Test 2"
        '
        'Button6
        '
        Me.Button6.Id = "Button6"
        Me.Button6.Location = New System.Drawing.Point(4, 52)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(57, 22)
        Me.Button6.TabIndex = 2
        Me.Button6.Text = "Test 3"
        '
        'BTN_PerformBatchTestingWithSave
        '
        Me.BTN_PerformBatchTestingWithSave.Id = "BTN_PerformBatchTestingWithSave"
        Me.BTN_PerformBatchTestingWithSave.Location = New System.Drawing.Point(63, 4)
        Me.BTN_PerformBatchTestingWithSave.Name = "BTN_PerformBatchTestingWithSave"
        Me.BTN_PerformBatchTestingWithSave.Size = New System.Drawing.Size(137, 22)
        Me.BTN_PerformBatchTestingWithSave.TabIndex = 3
        Me.BTN_PerformBatchTestingWithSave.Text = "Batch Test and Save"
        '
        'RibbonTabPage2
        '
        Me.RibbonTabPage2.Controls.Add(Me.RibbonGroupPanel25)
        Me.RibbonTabPage2.Controls.Add(Me.RibbonGroupPanel1)
        Me.RibbonTabPage2.Controls.Add(Me.RibbonGroupPanel19)
        Me.RibbonTabPage2.Controls.Add(Me.RibbonGroup_AddWallBeams)
        Me.RibbonTabPage2.Controls.Add(Me.RibbonGroupPanel17)
        Me.RibbonTabPage2.Controls.Add(Me.RibbonGroupPanel18)
        Me.RibbonTabPage2.Id = "RibbonTabPage2"
        Me.RibbonTabPage2.Name = "RibbonTabPage2"
        Me.RibbonTabPage2.TabIndex = 1
        Me.RibbonTabPage2.Text = "Soils and Walls"
        '
        'RibbonGroupPanel25
        '
        Me.RibbonGroupPanel25.Controls.Add(Me.btnSoilTypes)
        Me.RibbonGroupPanel25.Controls.Add(Me.btnBorings)
        Me.RibbonGroupPanel25.Controls.Add(Me.SPLT_Materials)
        Me.RibbonGroupPanel25.Controls.Add(Me.btnWalls)
        Me.RibbonGroupPanel25.Controls.Add(Me.btnAnchors)
        Me.RibbonGroupPanel25.Controls.Add(Me.btnStruts)
        Me.RibbonGroupPanel25.Controls.Add(Me.btnSlabs)
        Me.RibbonGroupPanel25.Id = "RibbonGroupPanel25"
        Me.RibbonGroupPanel25.Location = New System.Drawing.Point(3, 2)
        Me.RibbonGroupPanel25.Name = "RibbonGroupPanel25"
        Me.RibbonGroupPanel25.Size = New System.Drawing.Size(310, 112)
        Me.RibbonGroupPanel25.TabIndex = 0
        Me.RibbonGroupPanel25.Text = "Data"
        '
        'btnSoilTypes
        '
        Me.btnSoilTypes.Id = "btnSoilTypes"
        Me.btnSoilTypes.Location = New System.Drawing.Point(4, 4)
        Me.btnSoilTypes.Name = "btnSoilTypes"
        Me.btnSoilTypes.Size = New System.Drawing.Size(82, 22)
        Me.btnSoilTypes.TabIndex = 0
        Me.btnSoilTypes.Text = "Soil Types"
        '
        'btnBorings
        '
        Me.btnBorings.Id = "btnBorings"
        Me.btnBorings.Location = New System.Drawing.Point(4, 28)
        Me.btnBorings.Name = "btnBorings"
        Me.btnBorings.Size = New System.Drawing.Size(63, 22)
        Me.btnBorings.TabIndex = 1
        Me.btnBorings.Text = "Borings"
        '
        'SPLT_Materials
        '
        Me.SPLT_Materials.Id = "SPLT_Materials"
        Me.SPLT_Materials.Location = New System.Drawing.Point(4, 52)
        Me.SPLT_Materials.Name = "SPLT_Materials"
        Me.SPLT_Materials.Size = New System.Drawing.Size(83, 22)
        Me.SPLT_Materials.TabIndex = 2
        Me.SPLT_Materials.Text = "Materials"
        Me.SPLT_Materials.Popup = Me.PopupMenu50
        '
        'btnWalls
        '
        Me.btnWalls.Id = "btnWalls"
        Me.btnWalls.Location = New System.Drawing.Point(89, 4)
        Me.btnWalls.Name = "btnWalls"
        Me.btnWalls.Size = New System.Drawing.Size(100, 22)
        Me.btnWalls.TabIndex = 3
        Me.btnWalls.Text = "Wall Sections"
        '
        'btnAnchors
        '
        Me.btnAnchors.Id = "btnAnchors"
        Me.btnAnchors.Location = New System.Drawing.Point(89, 28)
        Me.btnAnchors.Name = "btnAnchors"
        Me.btnAnchors.Size = New System.Drawing.Size(113, 22)
        Me.btnAnchors.TabIndex = 4
        Me.btnAnchors.Text = "Anchor Sections"
        '
        'btnStruts
        '
        Me.btnStruts.Id = "btnStruts"
        Me.btnStruts.Location = New System.Drawing.Point(89, 52)
        Me.btnStruts.Name = "btnStruts"
        Me.btnStruts.Size = New System.Drawing.Size(106, 22)
        Me.btnStruts.TabIndex = 5
        Me.btnStruts.Text = "Strut Sections"
        '
        'btnSlabs
        '
        Me.btnSlabs.Id = "btnSlabs"
        Me.btnSlabs.Location = New System.Drawing.Point(204, 4)
        Me.btnSlabs.Name = "btnSlabs"
        Me.btnSlabs.Size = New System.Drawing.Size(100, 22)
        Me.btnSlabs.TabIndex = 6
        Me.btnSlabs.Text = "Slab Sections"
        '
        'RibbonGroupPanel1
        '
        Me.RibbonGroupPanel1.Controls.Add(Me.ListBoringDS)
        Me.RibbonGroupPanel1.Controls.Add(Me.RBTN_EditBoring2)
        Me.RibbonGroupPanel1.Controls.Add(Me.TOG_BoringSide)
        Me.RibbonGroupPanel1.Controls.Add(Me.BTN_CPT)
        Me.RibbonGroupPanel1.Controls.Add(Me.BTN_ImportDXF)
        Me.RibbonGroupPanel1.Id = "RibbonGroupPanel1"
        Me.RibbonGroupPanel1.Location = New System.Drawing.Point(316, 2)
        Me.RibbonGroupPanel1.Name = "RibbonGroupPanel1"
        Me.RibbonGroupPanel1.Size = New System.Drawing.Size(301, 112)
        Me.RibbonGroupPanel1.TabIndex = 1
        Me.RibbonGroupPanel1.Text = "Boring"
        '
        'ListBoringDS
        '
        Me.ListBoringDS.Id = "ListBoringDS"
        Me.ListBoringDS.Location = New System.Drawing.Point(4, 4)
        Me.ListBoringDS.Name = "ListBoringDS"
        Me.ListBoringDS.Size = New System.Drawing.Size(199, 22)
        Me.ListBoringDS.TabIndex = 0
        Me.ListBoringDS.LabelText = "Boring:"
        Me.ListBoringDS.TextEditorWidth = 150
        '
        'RBTN_EditBoring2
        '
        Me.RBTN_EditBoring2.Id = "RBTN_EditBoring2"
        Me.RBTN_EditBoring2.Location = New System.Drawing.Point(4, 28)
        Me.RBTN_EditBoring2.Name = "RBTN_EditBoring2"
        Me.RBTN_EditBoring2.Size = New System.Drawing.Size(88, 22)
        Me.RBTN_EditBoring2.TabIndex = 1
        Me.RBTN_EditBoring2.Text = "Edit Boring"
        '
        'TOG_BoringSide
        '
        Me.TOG_BoringSide.Id = "TOG_BoringSide"
        Me.TOG_BoringSide.Location = New System.Drawing.Point(4, 52)
        Me.TOG_BoringSide.Name = "TOG_BoringSide"
        Me.TOG_BoringSide.Size = New System.Drawing.Size(88, 22)
        Me.TOG_BoringSide.TabIndex = 2
        Me.TOG_BoringSide.Text = "Boring Side"
        '
        'BTN_CPT
        '
        Me.BTN_CPT.Id = "BTN_CPT"
        Me.BTN_CPT.Location = New System.Drawing.Point(205, 4)
        Me.BTN_CPT.Name = "BTN_CPT"
        Me.BTN_CPT.Size = New System.Drawing.Size(48, 22)
        Me.BTN_CPT.TabIndex = 3
        Me.BTN_CPT.Text = "CPT"
        Me.BTN_CPT.Popup = Me.PopupMenu40
        '
        'BTN_ImportDXF
        '
        Me.BTN_ImportDXF.Id = "BTN_ImportDXF"
        Me.BTN_ImportDXF.Location = New System.Drawing.Point(205, 28)
        Me.BTN_ImportDXF.Name = "BTN_ImportDXF"
        Me.BTN_ImportDXF.Size = New System.Drawing.Size(90, 22)
        Me.BTN_ImportDXF.TabIndex = 4
        Me.BTN_ImportDXF.Text = "Import DXF"
        '
        'RibbonGroupPanel19
        '
        Me.RibbonGroupPanel19.Controls.Add(Me.editEditWall1)
        Me.RibbonGroupPanel19.Controls.Add(Me.MNU_UseRightWall)
        Me.RibbonGroupPanel19.Controls.Add(Me.btnEditWall2)
        Me.RibbonGroupPanel19.Controls.Add(Me.BTN_STR_MatChange2)
        Me.RibbonGroupPanel19.Id = "RibbonGroupPanel19"
        Me.RibbonGroupPanel19.Location = New System.Drawing.Point(620, 2)
        Me.RibbonGroupPanel19.Name = "RibbonGroupPanel19"
        Me.RibbonGroupPanel19.Size = New System.Drawing.Size(233, 112)
        Me.RibbonGroupPanel19.TabIndex = 2
        Me.RibbonGroupPanel19.Text = "Walls"
        '
        'editEditWall1
        '
        Me.editEditWall1.Id = "editEditWall1"
        Me.editEditWall1.Location = New System.Drawing.Point(4, 4)
        Me.editEditWall1.Name = "editEditWall1"
        Me.editEditWall1.Size = New System.Drawing.Size(88, 22)
        Me.editEditWall1.TabIndex = 0
        Me.editEditWall1.Text = "Edit Wall 1"
        '
        'MNU_UseRightWall
        '
        Me.MNU_UseRightWall.Id = "MNU_UseRightWall"
        Me.MNU_UseRightWall.Location = New System.Drawing.Point(4, 28)
        Me.MNU_UseRightWall.Name = "MNU_UseRightWall"
        Me.MNU_UseRightWall.Size = New System.Drawing.Size(94, 22)
        Me.MNU_UseRightWall.TabIndex = 1
        Me.MNU_UseRightWall.Text = "Add 2nd Wall"
        '
        'btnEditWall2
        '
        Me.btnEditWall2.Id = "btnEditWall2"
        Me.btnEditWall2.Location = New System.Drawing.Point(4, 52)
        Me.btnEditWall2.Name = "btnEditWall2"
        Me.btnEditWall2.Size = New System.Drawing.Size(88, 22)
        Me.btnEditWall2.TabIndex = 2
        Me.btnEditWall2.Text = "Edit Wall 2"
        '
        'BTN_STR_MatChange2
        '
        Me.BTN_STR_MatChange2.Id = "BTN_STR_MatChange2"
        Me.BTN_STR_MatChange2.Location = New System.Drawing.Point(100, 4)
        Me.BTN_STR_MatChange2.Name = "BTN_STR_MatChange2"
        Me.BTN_STR_MatChange2.Size = New System.Drawing.Size(127, 22)
        Me.BTN_STR_MatChange2.TabIndex = 3
        Me.BTN_STR_MatChange2.Text = "Material Changes"
        Me.BTN_STR_MatChange2.Popup = Me.PopupMenu52
        '
        'RibbonGroup_AddWallBeams
        '
        Me.RibbonGroup_AddWallBeams.Controls.Add(Me.TOG_AddLeftWallBeam)
        Me.RibbonGroup_AddWallBeams.Controls.Add(Me.TOG_AddRightWallbeam)
        Me.RibbonGroup_AddWallBeams.Controls.Add(Me.btnAddWaleBeam)
        Me.RibbonGroup_AddWallBeams.Id = "RibbonGroup_AddWallBeams"
        Me.RibbonGroup_AddWallBeams.Location = New System.Drawing.Point(856, 2)
        Me.RibbonGroup_AddWallBeams.Name = "RibbonGroup_AddWallBeams"
        Me.RibbonGroup_AddWallBeams.Size = New System.Drawing.Size(123, 112)
        Me.RibbonGroup_AddWallBeams.TabIndex = 3
        Me.RibbonGroup_AddWallBeams.Text = "Wall Beams"
        '
        'TOG_AddLeftWallBeam
        '
        Me.TOG_AddLeftWallBeam.Id = "TOG_AddLeftWallBeam"
        Me.TOG_AddLeftWallBeam.Location = New System.Drawing.Point(4, 4)
        Me.TOG_AddLeftWallBeam.Name = "TOG_AddLeftWallBeam"
        Me.TOG_AddLeftWallBeam.Size = New System.Drawing.Size(106, 22)
        Me.TOG_AddLeftWallBeam.TabIndex = 0
        Me.TOG_AddLeftWallBeam.Text = "Left Wall Beam"
        '
        'TOG_AddRightWallbeam
        '
        Me.TOG_AddRightWallbeam.Id = "TOG_AddRightWallbeam"
        Me.TOG_AddRightWallbeam.Location = New System.Drawing.Point(4, 28)
        Me.TOG_AddRightWallbeam.Name = "TOG_AddRightWallbeam"
        Me.TOG_AddRightWallbeam.Size = New System.Drawing.Size(113, 22)
        Me.TOG_AddRightWallbeam.TabIndex = 1
        Me.TOG_AddRightWallbeam.Text = "Right Wall Beam"
        '
        'btnAddWaleBeam
        '
        Me.btnAddWaleBeam.Id = "btnAddWaleBeam"
        Me.btnAddWaleBeam.Location = New System.Drawing.Point(4, 52)
        Me.btnAddWaleBeam.Name = "btnAddWaleBeam"
        Me.btnAddWaleBeam.Size = New System.Drawing.Size(75, 22)
        Me.btnAddWaleBeam.TabIndex = 2
        Me.btnAddWaleBeam.Text = "Wale Beam"
        '
        'RibbonGroupPanel17
        '
        Me.RibbonGroupPanel17.Controls.Add(Me.Panel8)
        Me.RibbonGroupPanel17.Controls.Add(Me.RibbonDrop_SurfaceOptions)
        Me.RibbonGroupPanel17.Id = "RibbonGroupPanel17"
        Me.RibbonGroupPanel17.Location = New System.Drawing.Point(982, 2)
        Me.RibbonGroupPanel17.Name = "RibbonGroupPanel17"
        Me.RibbonGroupPanel17.Size = New System.Drawing.Size(198, 112)
        Me.RibbonGroupPanel17.TabIndex = 4
        Me.RibbonGroupPanel17.Text = "Surface"
        '
        'Panel8
        '
        Me.Panel8.Controls.Add(Me.Label2)
        Me.Panel8.Controls.Add(Me.RTXT_SurfaceEL_EL)
        Me.Panel8.Controls.Add(Me.LAB_CenterEL)
        Me.Panel8.Controls.Add(Me.RTXT_SurfaceEL_Center)
        Me.Panel8.Controls.Add(Me.Label8)
        Me.Panel8.Controls.Add(Me.RTXT_SurfaceEL_R)
        Me.Panel8.Id = "Panel8"
        Me.Panel8.Location = New System.Drawing.Point(4, 4)
        Me.Panel8.Name = "Panel8"
        Me.Panel8.Size = New System.Drawing.Size(115, 74)
        Me.Panel8.TabIndex = 0
        Me.Panel8.UseVisualThemeForBackground = True
        '
        'Label2
        '
        Me.Label2.Id = "Label2"
        Me.Label2.Location = New System.Drawing.Point(1, 1)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(34, 20)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Left"
        '
        'RTXT_SurfaceEL_EL
        '
        Me.RTXT_SurfaceEL_EL.Id = "RTXT_SurfaceEL_EL"
        Me.RTXT_SurfaceEL_EL.Location = New System.Drawing.Point(37, 1)
        Me.RTXT_SurfaceEL_EL.Name = "RTXT_SurfaceEL_EL"
        Me.RTXT_SurfaceEL_EL.Size = New System.Drawing.Size(62, 22)
        Me.RTXT_SurfaceEL_EL.TabIndex = 1
        Me.RTXT_SurfaceEL_EL.TextEditorWidth = 62
        '
        'LAB_CenterEL
        '
        Me.LAB_CenterEL.Id = "LAB_CenterEL"
        Me.LAB_CenterEL.Location = New System.Drawing.Point(1, 25)
        Me.LAB_CenterEL.Name = "LAB_CenterEL"
        Me.LAB_CenterEL.Size = New System.Drawing.Size(47, 20)
        Me.LAB_CenterEL.TabIndex = 2
        Me.LAB_CenterEL.Text = "Center"
        '
        'RTXT_SurfaceEL_Center
        '
        Me.RTXT_SurfaceEL_Center.Id = "RTXT_SurfaceEL_Center"
        Me.RTXT_SurfaceEL_Center.Location = New System.Drawing.Point(50, 25)
        Me.RTXT_SurfaceEL_Center.Name = "RTXT_SurfaceEL_Center"
        Me.RTXT_SurfaceEL_Center.Size = New System.Drawing.Size(62, 22)
        Me.RTXT_SurfaceEL_Center.TabIndex = 3
        Me.RTXT_SurfaceEL_Center.TextEditorWidth = 62
        '
        'Label8
        '
        Me.Label8.Id = "Label8"
        Me.Label8.Location = New System.Drawing.Point(1, 49)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(41, 20)
        Me.Label8.TabIndex = 4
        Me.Label8.Text = "Right"
        '
        'RTXT_SurfaceEL_R
        '
        Me.RTXT_SurfaceEL_R.Id = "RTXT_SurfaceEL_R"
        Me.RTXT_SurfaceEL_R.Location = New System.Drawing.Point(44, 49)
        Me.RTXT_SurfaceEL_R.Name = "RTXT_SurfaceEL_R"
        Me.RTXT_SurfaceEL_R.Size = New System.Drawing.Size(62, 22)
        Me.RTXT_SurfaceEL_R.TabIndex = 5
        Me.RTXT_SurfaceEL_R.TextEditorWidth = 62
        '
        'RibbonDrop_SurfaceOptions
        '
        Me.RibbonDrop_SurfaceOptions.Id = "RibbonDrop_SurfaceOptions"
        Me.RibbonDrop_SurfaceOptions.Location = New System.Drawing.Point(121, 4)
        Me.RibbonDrop_SurfaceOptions.Name = "RibbonDrop_SurfaceOptions"
        Me.RibbonDrop_SurfaceOptions.Size = New System.Drawing.Size(71, 22)
        Me.RibbonDrop_SurfaceOptions.TabIndex = 1
        Me.RibbonDrop_SurfaceOptions.Text = "Surface"
        Me.RibbonDrop_SurfaceOptions.Popup = Me.PopupMenu22
        '
        'RibbonGroupPanel18
        '
        Me.RibbonGroupPanel18.Controls.Add(Me.Panel7)
        Me.RibbonGroupPanel18.Controls.Add(Me.Separator6)
        Me.RibbonGroupPanel18.Controls.Add(Me.btnWater)
        Me.RibbonGroupPanel18.Controls.Add(Me.RibbonDrop_WaterMode)
        Me.RibbonGroupPanel18.Controls.Add(Me.RibbonDrop_DrainedMode)
        Me.RibbonGroupPanel18.Controls.Add(Me.Separator8)
        Me.RibbonGroupPanel18.Controls.Add(Me.Label1)
        Me.RibbonGroupPanel18.Id = "RibbonGroupPanel18"
        Me.RibbonGroupPanel18.Location = New System.Drawing.Point(1183, 2)
        Me.RibbonGroupPanel18.Name = "RibbonGroupPanel18"
        Me.RibbonGroupPanel18.Size = New System.Drawing.Size(374, 112)
        Me.RibbonGroupPanel18.TabIndex = 5
        Me.RibbonGroupPanel18.Text = "Water"
        '
        'Panel7
        '
        Me.Panel7.Controls.Add(Me.LAB_W_L)
        Me.Panel7.Controls.Add(Me.RTXT_Water_Left)
        Me.Panel7.Controls.Add(Me.LAB_W_C)
        Me.Panel7.Controls.Add(Me.RTXT_Water_Center)
        Me.Panel7.Controls.Add(Me.LAB_W_R)
        Me.Panel7.Controls.Add(Me.RTXT_Water_Right)
        Me.Panel7.Id = "Panel7"
        Me.Panel7.Location = New System.Drawing.Point(4, 4)
        Me.Panel7.Name = "Panel7"
        Me.Panel7.Size = New System.Drawing.Size(115, 74)
        Me.Panel7.TabIndex = 0
        Me.Panel7.UseVisualThemeForBackground = True
        '
        'LAB_W_L
        '
        Me.LAB_W_L.Id = "LAB_W_L"
        Me.LAB_W_L.Location = New System.Drawing.Point(1, 1)
        Me.LAB_W_L.Name = "LAB_W_L"
        Me.LAB_W_L.Size = New System.Drawing.Size(34, 20)
        Me.LAB_W_L.TabIndex = 0
        Me.LAB_W_L.Text = "Left"
        '
        'RTXT_Water_Left
        '
        Me.RTXT_Water_Left.Id = "RTXT_Water_Left"
        Me.RTXT_Water_Left.Location = New System.Drawing.Point(37, 1)
        Me.RTXT_Water_Left.Name = "RTXT_Water_Left"
        Me.RTXT_Water_Left.Size = New System.Drawing.Size(62, 22)
        Me.RTXT_Water_Left.TabIndex = 1
        Me.RTXT_Water_Left.TextEditorWidth = 62
        '
        'LAB_W_C
        '
        Me.LAB_W_C.Id = "LAB_W_C"
        Me.LAB_W_C.Location = New System.Drawing.Point(1, 25)
        Me.LAB_W_C.Name = "LAB_W_C"
        Me.LAB_W_C.Size = New System.Drawing.Size(47, 20)
        Me.LAB_W_C.TabIndex = 2
        Me.LAB_W_C.Text = "Center"
        '
        'RTXT_Water_Center
        '
        Me.RTXT_Water_Center.Id = "RTXT_Water_Center"
        Me.RTXT_Water_Center.Location = New System.Drawing.Point(50, 25)
        Me.RTXT_Water_Center.Name = "RTXT_Water_Center"
        Me.RTXT_Water_Center.Size = New System.Drawing.Size(62, 22)
        Me.RTXT_Water_Center.TabIndex = 3
        Me.RTXT_Water_Center.TextEditorWidth = 62
        '
        'LAB_W_R
        '
        Me.LAB_W_R.Id = "LAB_W_R"
        Me.LAB_W_R.Location = New System.Drawing.Point(1, 49)
        Me.LAB_W_R.Name = "LAB_W_R"
        Me.LAB_W_R.Size = New System.Drawing.Size(41, 20)
        Me.LAB_W_R.TabIndex = 4
        Me.LAB_W_R.Text = "Right"
        '
        'RTXT_Water_Right
        '
        Me.RTXT_Water_Right.Id = "RTXT_Water_Right"
        Me.RTXT_Water_Right.Location = New System.Drawing.Point(44, 49)
        Me.RTXT_Water_Right.Name = "RTXT_Water_Right"
        Me.RTXT_Water_Right.Size = New System.Drawing.Size(62, 22)
        Me.RTXT_Water_Right.TabIndex = 5
        Me.RTXT_Water_Right.TextEditorWidth = 62
        '
        'Separator6
        '
        Me.Separator6.Id = "Separator6"
        Me.Separator6.Location = New System.Drawing.Point(121, 4)
        Me.Separator6.Name = "Separator6"
        Me.Separator6.Size = New System.Drawing.Size(6, 70)
        Me.Separator6.TabIndex = 1
        '
        'btnWater
        '
        Me.btnWater.Id = "btnWater"
        Me.btnWater.Location = New System.Drawing.Point(129, 4)
        Me.btnWater.Name = "btnWater"
        Me.btnWater.Size = New System.Drawing.Size(59, 22)
        Me.btnWater.TabIndex = 2
        Me.btnWater.Text = "Water"
        Me.btnWater.Popup = Me.PopupMenu44
        '
        'RibbonDrop_WaterMode
        '
        Me.RibbonDrop_WaterMode.Id = "RibbonDrop_WaterMode"
        Me.RibbonDrop_WaterMode.Location = New System.Drawing.Point(129, 28)
        Me.RibbonDrop_WaterMode.Name = "RibbonDrop_WaterMode"
        Me.RibbonDrop_WaterMode.Size = New System.Drawing.Size(145, 22)
        Me.RibbonDrop_WaterMode.TabIndex = 3
        Me.RibbonDrop_WaterMode.Tag = "Water:"
        Me.RibbonDrop_WaterMode.Text = "Water:"
        Me.RibbonDrop_WaterMode.Popup = Me.PopupMenu7
        '
        'RibbonDrop_DrainedMode
        '
        Me.RibbonDrop_DrainedMode.Id = "RibbonDrop_DrainedMode"
        Me.RibbonDrop_DrainedMode.Location = New System.Drawing.Point(129, 52)
        Me.RibbonDrop_DrainedMode.Name = "RibbonDrop_DrainedMode"
        Me.RibbonDrop_DrainedMode.Size = New System.Drawing.Size(145, 22)
        Me.RibbonDrop_DrainedMode.TabIndex = 4
        Me.RibbonDrop_DrainedMode.Tag = "Clays:"
        Me.RibbonDrop_DrainedMode.Text = "Clays:"
        Me.RibbonDrop_DrainedMode.Popup = Me.PopupMenu6
        '
        'Separator8
        '
        Me.Separator8.Id = "Separator8"
        Me.Separator8.Location = New System.Drawing.Point(276, 4)
        Me.Separator8.Name = "Separator8"
        Me.Separator8.Size = New System.Drawing.Size(6, 70)
        Me.Separator8.TabIndex = 5
        '
        'Label1
        '
        Me.Label1.Id = "Label1"
        Me.Label1.Location = New System.Drawing.Point(284, 4)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(84, 20)
        Me.Label1.TabIndex = 6
        Me.Label1.Text = "Water levels"
        '
        'RibbonTabPage10
        '
        Me.RibbonTabPage10.Controls.Add(Me.RibbonGroup16)
        Me.RibbonTabPage10.Controls.Add(Me.RibbonGroupPanel7)
        Me.RibbonTabPage10.Controls.Add(Me.RibbonGroupPanel20)
        Me.RibbonTabPage10.Controls.Add(Me.RibbonGroup_SupportsTable)
        Me.RibbonTabPage10.Id = "RibbonTabPage10"
        Me.RibbonTabPage10.Name = "RibbonTabPage10"
        Me.RibbonTabPage10.TabIndex = 2
        Me.RibbonTabPage10.Text = "Construction Stages"
        '
        'RibbonGroup16
        '
        Me.RibbonGroup16.Controls.Add(Me.BTN_Stage_Add)
        Me.RibbonGroup16.Controls.Add(Me.BTN_Stage_Insert)
        Me.RibbonGroup16.Controls.Add(Me.BTN_Stage_Delete)
        Me.RibbonGroup16.Controls.Add(Me.BTN_Stage_Copy)
        Me.RibbonGroup16.Controls.Add(Me.BTN_Stage_Paste)
        Me.RibbonGroup16.Controls.Add(Me.RibbonDrop_ChangeCommands)
        Me.RibbonGroup16.Id = "RibbonGroup16"
        Me.RibbonGroup16.Location = New System.Drawing.Point(3, 2)
        Me.RibbonGroup16.Name = "RibbonGroup16"
        Me.RibbonGroup16.Size = New System.Drawing.Size(194, 112)
        Me.RibbonGroup16.TabIndex = 0
        Me.RibbonGroup16.Text = "Stages"
        '
        'BTN_Stage_Add
        '
        Me.BTN_Stage_Add.Id = "BTN_Stage_Add"
        Me.BTN_Stage_Add.Location = New System.Drawing.Point(4, 4)
        Me.BTN_Stage_Add.Name = "BTN_Stage_Add"
        Me.BTN_Stage_Add.Size = New System.Drawing.Size(75, 22)
        Me.BTN_Stage_Add.TabIndex = 0
        Me.BTN_Stage_Add.Text = "Add Stage"
        '
        'BTN_Stage_Insert
        '
        Me.BTN_Stage_Insert.Id = "BTN_Stage_Insert"
        Me.BTN_Stage_Insert.Location = New System.Drawing.Point(4, 28)
        Me.BTN_Stage_Insert.Name = "BTN_Stage_Insert"
        Me.BTN_Stage_Insert.Size = New System.Drawing.Size(94, 22)
        Me.BTN_Stage_Insert.TabIndex = 1
        Me.BTN_Stage_Insert.Text = "Insert Stage"
        '
        'BTN_Stage_Delete
        '
        Me.BTN_Stage_Delete.Id = "BTN_Stage_Delete"
        Me.BTN_Stage_Delete.Location = New System.Drawing.Point(4, 52)
        Me.BTN_Stage_Delete.Name = "BTN_Stage_Delete"
        Me.BTN_Stage_Delete.Size = New System.Drawing.Size(94, 22)
        Me.BTN_Stage_Delete.TabIndex = 2
        Me.BTN_Stage_Delete.Text = "Delete Stage"
        '
        'BTN_Stage_Copy
        '
        Me.BTN_Stage_Copy.Id = "BTN_Stage_Copy"
        Me.BTN_Stage_Copy.Location = New System.Drawing.Point(100, 4)
        Me.BTN_Stage_Copy.Name = "BTN_Stage_Copy"
        Me.BTN_Stage_Copy.Size = New System.Drawing.Size(82, 22)
        Me.BTN_Stage_Copy.TabIndex = 3
        Me.BTN_Stage_Copy.Text = "Copy Stage"
        '
        'BTN_Stage_Paste
        '
        Me.BTN_Stage_Paste.Id = "BTN_Stage_Paste"
        Me.BTN_Stage_Paste.Location = New System.Drawing.Point(100, 28)
        Me.BTN_Stage_Paste.Name = "BTN_Stage_Paste"
        Me.BTN_Stage_Paste.Size = New System.Drawing.Size(88, 22)
        Me.BTN_Stage_Paste.TabIndex = 4
        Me.BTN_Stage_Paste.Text = "Paste Stage"
        '
        'RibbonDrop_ChangeCommands
        '
        Me.RibbonDrop_ChangeCommands.Id = "RibbonDrop_ChangeCommands"
        Me.RibbonDrop_ChangeCommands.Location = New System.Drawing.Point(100, 52)
        Me.RibbonDrop_ChangeCommands.Name = "RibbonDrop_ChangeCommands"
        Me.RibbonDrop_ChangeCommands.Size = New System.Drawing.Size(71, 22)
        Me.RibbonDrop_ChangeCommands.TabIndex = 5
        Me.RibbonDrop_ChangeCommands.Text = "Changes"
        Me.RibbonDrop_ChangeCommands.Popup = Me.PopupMenu19
        '
        'RibbonGroupPanel7
        '
        Me.RibbonGroupPanel7.Controls.Add(Me.btnToolExcavate2)
        Me.RibbonGroupPanel7.Controls.Add(Me.btnToolBackfill2)
        Me.RibbonGroupPanel7.Controls.Add(Me.BTN_PrescribedConditions)
        Me.RibbonGroupPanel7.Id = "RibbonGroupPanel7"
        Me.RibbonGroupPanel7.Location = New System.Drawing.Point(200, 2)
        Me.RibbonGroupPanel7.Name = "RibbonGroupPanel7"
        Me.RibbonGroupPanel7.Size = New System.Drawing.Size(160, 112)
        Me.RibbonGroupPanel7.TabIndex = 1
        Me.RibbonGroupPanel7.Text = "Excavation"
        '
        'btnToolExcavate2
        '
        Me.btnToolExcavate2.Id = "btnToolExcavate2"
        Me.btnToolExcavate2.Location = New System.Drawing.Point(4, 4)
        Me.btnToolExcavate2.Name = "btnToolExcavate2"
        Me.btnToolExcavate2.Size = New System.Drawing.Size(69, 22)
        Me.btnToolExcavate2.TabIndex = 0
        Me.btnToolExcavate2.Text = "Excavate"
        '
        'btnToolBackfill2
        '
        Me.btnToolBackfill2.Id = "btnToolBackfill2"
        Me.btnToolBackfill2.Location = New System.Drawing.Point(4, 28)
        Me.btnToolBackfill2.Name = "btnToolBackfill2"
        Me.btnToolBackfill2.Size = New System.Drawing.Size(69, 22)
        Me.btnToolBackfill2.TabIndex = 1
        Me.btnToolBackfill2.Text = "Backfill"
        '
        'BTN_PrescribedConditions
        '
        Me.BTN_PrescribedConditions.Id = "BTN_PrescribedConditions"
        Me.BTN_PrescribedConditions.Location = New System.Drawing.Point(4, 52)
        Me.BTN_PrescribedConditions.Name = "BTN_PrescribedConditions"
        Me.BTN_PrescribedConditions.Size = New System.Drawing.Size(150, 22)
        Me.BTN_PrescribedConditions.TabIndex = 2
        Me.BTN_PrescribedConditions.Text = "Prescribed Conditions"
        '
        'RibbonGroupPanel20
        '
        Me.RibbonGroupPanel20.Controls.Add(Me.btnAddTieback)
        Me.RibbonGroupPanel20.Controls.Add(Me.btnAddStrut)
        Me.RibbonGroupPanel20.Controls.Add(Me.btnAddRaker)
        Me.RibbonGroupPanel20.Controls.Add(Me.btnAddSlab)
        Me.RibbonGroupPanel20.Controls.Add(Me.btnAddFixity)
        Me.RibbonGroupPanel20.Controls.Add(Me.btnAddSpring)
        Me.RibbonGroupPanel20.Controls.Add(Me.Separator2)
        Me.RibbonGroupPanel20.Controls.Add(Me.CHK_UseSoilBond)
        Me.RibbonGroupPanel20.Controls.Add(Me.RDROP_AutoTB)
        Me.RibbonGroupPanel20.Id = "RibbonGroupPanel20"
        Me.RibbonGroupPanel20.Location = New System.Drawing.Point(363, 2)
        Me.RibbonGroupPanel20.Name = "RibbonGroupPanel20"
        Me.RibbonGroupPanel20.Size = New System.Drawing.Size(299, 112)
        Me.RibbonGroupPanel20.TabIndex = 2
        Me.RibbonGroupPanel20.Text = "Supports"
        '
        'btnAddTieback
        '
        Me.btnAddTieback.Id = "btnAddTieback"
        Me.btnAddTieback.Location = New System.Drawing.Point(4, 4)
        Me.btnAddTieback.Name = "btnAddTieback"
        Me.btnAddTieback.Size = New System.Drawing.Size(63, 22)
        Me.btnAddTieback.TabIndex = 0
        Me.btnAddTieback.Text = "Tieback"
        '
        'btnAddStrut
        '
        Me.btnAddStrut.Id = "btnAddStrut"
        Me.btnAddStrut.Location = New System.Drawing.Point(4, 28)
        Me.btnAddStrut.Name = "btnAddStrut"
        Me.btnAddStrut.Size = New System.Drawing.Size(51, 22)
        Me.btnAddStrut.TabIndex = 1
        Me.btnAddStrut.Text = "Strut"
        '
        'btnAddRaker
        '
        Me.btnAddRaker.Id = "btnAddRaker"
        Me.btnAddRaker.Location = New System.Drawing.Point(4, 52)
        Me.btnAddRaker.Name = "btnAddRaker"
        Me.btnAddRaker.Size = New System.Drawing.Size(51, 22)
        Me.btnAddRaker.TabIndex = 2
        Me.btnAddRaker.Text = "Raker"
        '
        'btnAddSlab
        '
        Me.btnAddSlab.Id = "btnAddSlab"
        Me.btnAddSlab.Location = New System.Drawing.Point(69, 4)
        Me.btnAddSlab.Name = "btnAddSlab"
        Me.btnAddSlab.Size = New System.Drawing.Size(48, 22)
        Me.btnAddSlab.TabIndex = 3
        Me.btnAddSlab.Text = "Slab"
        '
        'btnAddFixity
        '
        Me.btnAddFixity.Id = "btnAddFixity"
        Me.btnAddFixity.Location = New System.Drawing.Point(69, 28)
        Me.btnAddFixity.Name = "btnAddFixity"
        Me.btnAddFixity.Size = New System.Drawing.Size(57, 22)
        Me.btnAddFixity.TabIndex = 4
        Me.btnAddFixity.Text = "Fixity"
        '
        'btnAddSpring
        '
        Me.btnAddSpring.Id = "btnAddSpring"
        Me.btnAddSpring.Location = New System.Drawing.Point(69, 52)
        Me.btnAddSpring.Name = "btnAddSpring"
        Me.btnAddSpring.Size = New System.Drawing.Size(57, 22)
        Me.btnAddSpring.TabIndex = 5
        Me.btnAddSpring.Text = "Spring"
        '
        'Separator2
        '
        Me.Separator2.Id = "Separator2"
        Me.Separator2.Location = New System.Drawing.Point(128, 4)
        Me.Separator2.Name = "Separator2"
        Me.Separator2.Size = New System.Drawing.Size(6, 70)
        Me.Separator2.TabIndex = 6
        '
        'CHK_UseSoilBond
        '
        Me.CHK_UseSoilBond.Id = "CHK_UseSoilBond"
        Me.CHK_UseSoilBond.Location = New System.Drawing.Point(136, 4)
        Me.CHK_UseSoilBond.Name = "CHK_UseSoilBond"
        Me.CHK_UseSoilBond.Size = New System.Drawing.Size(108, 20)
        Me.CHK_UseSoilBond.TabIndex = 7
        Me.CHK_UseSoilBond.Text = "Use Soil Bond"
        '
        'RDROP_AutoTB
        '
        Me.RDROP_AutoTB.Id = "RDROP_AutoTB"
        Me.RDROP_AutoTB.Location = New System.Drawing.Point(136, 28)
        Me.RDROP_AutoTB.Name = "RDROP_AutoTB"
        Me.RDROP_AutoTB.Size = New System.Drawing.Size(157, 22)
        Me.RDROP_AutoTB.TabIndex = 8
        Me.RDROP_AutoTB.Tag = "Tieback:"
        Me.RDROP_AutoTB.Text = "Tieback:"
        Me.RDROP_AutoTB.Popup = Me.PopupMenu23
        '
        'RibbonGroup_SupportsTable
        '
        Me.RibbonGroup_SupportsTable.Controls.Add(Me.RBTN_SupportsTable)
        Me.RibbonGroup_SupportsTable.Controls.Add(Me.RBTM_LineLoads_Table)
        Me.RibbonGroup_SupportsTable.Controls.Add(Me.RBTN_StripLoads_Table)
        Me.RibbonGroup_SupportsTable.Controls.Add(Me.RBTN_FootingTable)
        Me.RibbonGroup_SupportsTable.Id = "RibbonGroup_SupportsTable"
        Me.RibbonGroup_SupportsTable.Location = New System.Drawing.Point(665, 2)
        Me.RibbonGroup_SupportsTable.Name = "RibbonGroup_SupportsTable"
        Me.RibbonGroup_SupportsTable.Size = New System.Drawing.Size(243, 112)
        Me.RibbonGroup_SupportsTable.TabIndex = 3
        Me.RibbonGroup_SupportsTable.Text = "Tables"
        '
        'RBTN_SupportsTable
        '
        Me.RBTN_SupportsTable.Id = "RBTN_SupportsTable"
        Me.RBTN_SupportsTable.Location = New System.Drawing.Point(4, 4)
        Me.RBTN_SupportsTable.Name = "RBTN_SupportsTable"
        Me.RBTN_SupportsTable.Size = New System.Drawing.Size(106, 22)
        Me.RBTN_SupportsTable.TabIndex = 0
        Me.RBTN_SupportsTable.Text = "Supports Table"
        '
        'RBTM_LineLoads_Table
        '
        Me.RBTM_LineLoads_Table.Id = "RBTM_LineLoads_Table"
        Me.RBTM_LineLoads_Table.Location = New System.Drawing.Point(4, 28)
        Me.RBTM_LineLoads_Table.Name = "RBTM_LineLoads_Table"
        Me.RBTM_LineLoads_Table.Size = New System.Drawing.Size(119, 22)
        Me.RBTM_LineLoads_Table.TabIndex = 1
        Me.RBTM_LineLoads_Table.Text = "Line Loads Table"
        '
        'RBTN_StripLoads_Table
        '
        Me.RBTN_StripLoads_Table.Id = "RBTN_StripLoads_Table"
        Me.RBTN_StripLoads_Table.Location = New System.Drawing.Point(4, 52)
        Me.RBTN_StripLoads_Table.Name = "RBTN_StripLoads_Table"
        Me.RBTN_StripLoads_Table.Size = New System.Drawing.Size(125, 22)
        Me.RBTN_StripLoads_Table.TabIndex = 2
        Me.RBTN_StripLoads_Table.Text = "Strip Loads Table"
        '
        'RBTN_FootingTable
        '
        Me.RBTN_FootingTable.Id = "RBTN_FootingTable"
        Me.RBTN_FootingTable.Location = New System.Drawing.Point(131, 4)
        Me.RBTN_FootingTable.Name = "RBTN_FootingTable"
        Me.RBTN_FootingTable.Size = New System.Drawing.Size(106, 22)
        Me.RBTN_FootingTable.TabIndex = 3
        Me.RBTN_FootingTable.Text = "Footings Table"
        '
        'RibbonTabPage3
        '
        Me.RibbonTabPage3.Controls.Add(Me.RibbonGroupPanel16)
        Me.RibbonTabPage3.Controls.Add(Me.RibbonGroupPanel22)
        Me.RibbonTabPage3.Controls.Add(Me.RibbonGroup4)
        Me.RibbonTabPage3.Controls.Add(Me.RibbonGroupPanel21)
        Me.RibbonTabPage3.Controls.Add(Me.RibbonGroup10)
        Me.RibbonTabPage3.Id = "RibbonTabPage3"
        Me.RibbonTabPage3.Name = "RibbonTabPage3"
        Me.RibbonTabPage3.TabIndex = 3
        Me.RibbonTabPage3.Text = "Loads"
        '
        'RibbonGroupPanel16
        '
        Me.RibbonGroupPanel16.Controls.Add(Me.btnToolSurcharge)
        Me.RibbonGroupPanel16.Controls.Add(Me.btnToolPointLoad)
        Me.RibbonGroupPanel16.Controls.Add(Me.btnAddUniformAreaLoad)
        Me.RibbonGroupPanel16.Controls.Add(Me.btnAddWallSurcharge)
        Me.RibbonGroupPanel16.Controls.Add(Me.btnAddWallLineLoad)
        Me.RibbonGroupPanel16.Controls.Add(Me.BTN_AddMomentLoad)
        Me.RibbonGroupPanel16.Id = "RibbonGroupPanel16"
        Me.RibbonGroupPanel16.Location = New System.Drawing.Point(3, 2)
        Me.RibbonGroupPanel16.Name = "RibbonGroupPanel16"
        Me.RibbonGroupPanel16.Size = New System.Drawing.Size(200, 112)
        Me.RibbonGroupPanel16.TabIndex = 0
        Me.RibbonGroupPanel16.Text = "Loads"
        '
        'btnToolSurcharge
        '
        Me.btnToolSurcharge.Id = "btnToolSurcharge"
        Me.btnToolSurcharge.Location = New System.Drawing.Point(4, 4)
        Me.btnToolSurcharge.Name = "btnToolSurcharge"
        Me.btnToolSurcharge.Size = New System.Drawing.Size(75, 22)
        Me.btnToolSurcharge.TabIndex = 0
        Me.btnToolSurcharge.Text = "Surcharge"
        '
        'btnToolPointLoad
        '
        Me.btnToolPointLoad.Id = "btnToolPointLoad"
        Me.btnToolPointLoad.Location = New System.Drawing.Point(4, 28)
        Me.btnToolPointLoad.Name = "btnToolPointLoad"
        Me.btnToolPointLoad.Size = New System.Drawing.Size(82, 22)
        Me.btnToolPointLoad.TabIndex = 1
        Me.btnToolPointLoad.Text = "Point Load"
        '
        'btnAddUniformAreaLoad
        '
        Me.btnAddUniformAreaLoad.Id = "btnAddUniformAreaLoad"
        Me.btnAddUniformAreaLoad.Location = New System.Drawing.Point(4, 52)
        Me.btnAddUniformAreaLoad.Name = "btnAddUniformAreaLoad"
        Me.btnAddUniformAreaLoad.Size = New System.Drawing.Size(75, 22)
        Me.btnAddUniformAreaLoad.TabIndex = 2
        Me.btnAddUniformAreaLoad.Text = "Area Load"
        '
        'btnAddWallSurcharge
        '
        Me.btnAddWallSurcharge.Id = "btnAddWallSurcharge"
        Me.btnAddWallSurcharge.Location = New System.Drawing.Point(88, 4)
        Me.btnAddWallSurcharge.Name = "btnAddWallSurcharge"
        Me.btnAddWallSurcharge.Size = New System.Drawing.Size(106, 22)
        Me.btnAddWallSurcharge.TabIndex = 3
        Me.btnAddWallSurcharge.Text = "Wall Surcharge"
        '
        'btnAddWallLineLoad
        '
        Me.btnAddWallLineLoad.Id = "btnAddWallLineLoad"
        Me.btnAddWallLineLoad.Location = New System.Drawing.Point(88, 28)
        Me.btnAddWallLineLoad.Name = "btnAddWallLineLoad"
        Me.btnAddWallLineLoad.Size = New System.Drawing.Size(106, 22)
        Me.btnAddWallLineLoad.TabIndex = 4
        Me.btnAddWallLineLoad.Text = "Wall Line Load"
        '
        'BTN_AddMomentLoad
        '
        Me.BTN_AddMomentLoad.Id = "BTN_AddMomentLoad"
        Me.BTN_AddMomentLoad.Location = New System.Drawing.Point(88, 52)
        Me.BTN_AddMomentLoad.Name = "BTN_AddMomentLoad"
        Me.BTN_AddMomentLoad.Size = New System.Drawing.Size(88, 22)
        Me.BTN_AddMomentLoad.TabIndex = 5
        Me.BTN_AddMomentLoad.Text = "Moment Load"
        '
        'RibbonGroupPanel22
        '
        Me.RibbonGroupPanel22.Controls.Add(Me.btnToolAddBldg)
        Me.RibbonGroupPanel22.Controls.Add(Me.btnToolAddFooting)
        Me.RibbonGroupPanel22.Id = "RibbonGroupPanel22"
        Me.RibbonGroupPanel22.Location = New System.Drawing.Point(206, 2)
        Me.RibbonGroupPanel22.Name = "RibbonGroupPanel22"
        Me.RibbonGroupPanel22.Size = New System.Drawing.Size(144, 112)
        Me.RibbonGroupPanel22.TabIndex = 1
        Me.RibbonGroupPanel22.Text = "Buildings"
        '
        'btnToolAddBldg
        '
        Me.btnToolAddBldg.Id = "btnToolAddBldg"
        Me.btnToolAddBldg.Location = New System.Drawing.Point(4, 4)
        Me.btnToolAddBldg.Name = "btnToolAddBldg"
        Me.btnToolAddBldg.Size = New System.Drawing.Size(69, 72)
        Me.btnToolAddBldg.TabIndex = 0
        Me.btnToolAddBldg.Text = "Building"
        '
        'btnToolAddFooting
        '
        Me.btnToolAddFooting.Id = "btnToolAddFooting"
        Me.btnToolAddFooting.Location = New System.Drawing.Point(75, 4)
        Me.btnToolAddFooting.Name = "btnToolAddFooting"
        Me.btnToolAddFooting.Size = New System.Drawing.Size(63, 72)
        Me.btnToolAddFooting.TabIndex = 1
        Me.btnToolAddFooting.Text = "Footing"
        '
        'RibbonGroup4
        '
        Me.RibbonGroup4.Controls.Add(Me.SPLT_LoadComb)
        Me.RibbonGroup4.Controls.Add(Me.PANEL_LoadComb)
        Me.RibbonGroup4.Id = "RibbonGroup4"
        Me.RibbonGroup4.Location = New System.Drawing.Point(353, 2)
        Me.RibbonGroup4.Name = "RibbonGroup4"
        Me.RibbonGroup4.Size = New System.Drawing.Size(385, 112)
        Me.RibbonGroup4.TabIndex = 2
        Me.RibbonGroup4.Text = "Load Combinations"
        '
        'SPLT_LoadComb
        '
        Me.SPLT_LoadComb.Id = "SPLT_LoadComb"
        Me.SPLT_LoadComb.Location = New System.Drawing.Point(4, 4)
        Me.SPLT_LoadComb.Name = "SPLT_LoadComb"
        Me.SPLT_LoadComb.Size = New System.Drawing.Size(133, 22)
        Me.SPLT_LoadComb.TabIndex = 0
        Me.SPLT_LoadComb.Text = "Load Combinations"
        Me.SPLT_LoadComb.Popup = Me.PopupMenu31
        '
        'PANEL_LoadComb
        '
        Me.PANEL_LoadComb.Controls.Add(Me.CHK_UseLC)
        Me.PANEL_LoadComb.Controls.Add(Me.Label3)
        Me.PANEL_LoadComb.Controls.Add(Me.CBX_LoadCombs)
        Me.PANEL_LoadComb.Id = "PANEL_LoadComb"
        Me.PANEL_LoadComb.Location = New System.Drawing.Point(139, 4)
        Me.PANEL_LoadComb.Name = "PANEL_LoadComb"
        Me.PANEL_LoadComb.Size = New System.Drawing.Size(240, 48)
        Me.PANEL_LoadComb.TabIndex = 1
        Me.PANEL_LoadComb.UseVisualThemeForBackground = True
        '
        'CHK_UseLC
        '
        Me.CHK_UseLC.Id = "CHK_UseLC"
        Me.CHK_UseLC.Location = New System.Drawing.Point(1, 1)
        Me.CHK_UseLC.Name = "CHK_UseLC"
        Me.CHK_UseLC.Size = New System.Drawing.Size(46, 20)
        Me.CHK_UseLC.TabIndex = 0
        Me.CHK_UseLC.Text = "Use"
        '
        'Label3
        '
        Me.Label3.Id = "Label3"
        Me.Label3.Location = New System.Drawing.Point(1, 23)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(84, 20)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Combination:"
        '
        'CBX_LoadCombs
        '
        Me.CBX_LoadCombs.Id = "CBX_LoadCombs"
        Me.CBX_LoadCombs.Location = New System.Drawing.Point(87, 23)
        Me.CBX_LoadCombs.Name = "CBX_LoadCombs"
        Me.CBX_LoadCombs.Size = New System.Drawing.Size(150, 22)
        Me.CBX_LoadCombs.TabIndex = 2
        Me.CBX_LoadCombs.TextEditorWidth = 150
        '
        'RibbonGroupPanel21
        '
        Me.RibbonGroupPanel21.Controls.Add(Me.RBTN_ElasticLoadOoptions)
        Me.RibbonGroupPanel21.Controls.Add(Me.Separator3)
        Me.RibbonGroupPanel21.Id = "RibbonGroupPanel21"
        Me.RibbonGroupPanel21.Location = New System.Drawing.Point(741, 2)
        Me.RibbonGroupPanel21.Name = "RibbonGroupPanel21"
        Me.RibbonGroupPanel21.Size = New System.Drawing.Size(162, 112)
        Me.RibbonGroupPanel21.TabIndex = 3
        Me.RibbonGroupPanel21.Text = "Elastic Loads"
        '
        'RBTN_ElasticLoadOoptions
        '
        Me.RBTN_ElasticLoadOoptions.Id = "RBTN_ElasticLoadOoptions"
        Me.RBTN_ElasticLoadOoptions.Location = New System.Drawing.Point(4, 4)
        Me.RBTN_ElasticLoadOoptions.Name = "RBTN_ElasticLoadOoptions"
        Me.RBTN_ElasticLoadOoptions.Size = New System.Drawing.Size(144, 72)
        Me.RBTN_ElasticLoadOoptions.TabIndex = 0
        Me.RBTN_ElasticLoadOoptions.Text = "Elastic Load Options"
        '
        'Separator3
        '
        Me.Separator3.Id = "Separator3"
        Me.Separator3.Location = New System.Drawing.Point(150, 4)
        Me.Separator3.Name = "Separator3"
        Me.Separator3.Size = New System.Drawing.Size(6, 70)
        Me.Separator3.TabIndex = 1
        '
        'RibbonGroup10
        '
        Me.RibbonGroup10.Controls.Add(Me.CHK_UseStripParatie)
        Me.RibbonGroup10.Controls.Add(Me.Panel10)
        Me.RibbonGroup10.Id = "RibbonGroup10"
        Me.RibbonGroup10.Location = New System.Drawing.Point(906, 2)
        Me.RibbonGroup10.Name = "RibbonGroup10"
        Me.RibbonGroup10.Size = New System.Drawing.Size(273, 112)
        Me.RibbonGroup10.TabIndex = 4
        Me.RibbonGroup10.Text = "Strip Loads"
        '
        'CHK_UseStripParatie
        '
        Me.CHK_UseStripParatie.Id = "CHK_UseStripParatie"
        Me.CHK_UseStripParatie.Location = New System.Drawing.Point(4, 4)
        Me.CHK_UseStripParatie.Name = "CHK_UseStripParatie"
        Me.CHK_UseStripParatie.Size = New System.Drawing.Size(158, 20)
        Me.CHK_UseStripParatie.TabIndex = 0
        Me.CHK_UseStripParatie.Text = "Strip Loads (Paratie)"
        '
        'Panel10
        '
        Me.Panel10.Controls.Add(Me.TXT_ThetaLoads)
        Me.Panel10.Controls.Add(Me.TXT_mElastic)
        Me.Panel10.Id = "Panel10"
        Me.Panel10.Location = New System.Drawing.Point(164, 4)
        Me.Panel10.Name = "Panel10"
        Me.Panel10.Size = New System.Drawing.Size(103, 50)
        Me.Panel10.TabIndex = 1
        Me.Panel10.UseVisualThemeForBackground = True
        '
        'TXT_ThetaLoads
        '
        Me.TXT_ThetaLoads.Id = "TXT_ThetaLoads"
        Me.TXT_ThetaLoads.Location = New System.Drawing.Point(1, 1)
        Me.TXT_ThetaLoads.Name = "TXT_ThetaLoads"
        Me.TXT_ThetaLoads.Size = New System.Drawing.Size(99, 22)
        Me.TXT_ThetaLoads.TabIndex = 0
        Me.TXT_ThetaLoads.LabelText = "Beta:"
        Me.TXT_ThetaLoads.TextEditorWidth = 62
        '
        'TXT_mElastic
        '
        Me.TXT_mElastic.Id = "TXT_mElastic"
        Me.TXT_mElastic.Location = New System.Drawing.Point(1, 25)
        Me.TXT_mElastic.Name = "TXT_mElastic"
        Me.TXT_mElastic.Size = New System.Drawing.Size(80, 22)
        Me.TXT_mElastic.TabIndex = 1
        Me.TXT_mElastic.LabelText = "m:"
        Me.TXT_mElastic.TextEditorWidth = 62
        '
        'RibbonTabPage4
        '
        Me.RibbonTabPage4.Controls.Add(Me.RibbonGroupPanel_EQ1)
        Me.RibbonTabPage4.Controls.Add(Me.RibbonGroupPanel_EQ2)
        Me.RibbonTabPage4.Controls.Add(Me.RibbonGroupPanel_EQ3)
        Me.RibbonTabPage4.Controls.Add(Me.RibbonGroupPanel_EQ4)
        Me.RibbonTabPage4.Id = "RibbonTabPage4"
        Me.RibbonTabPage4.Name = "RibbonTabPage4"
        Me.RibbonTabPage4.TabIndex = 4
        Me.RibbonTabPage4.Text = "Seismic"
        '
        'RibbonGroupPanel_EQ1
        '
        Me.RibbonGroupPanel_EQ1.Controls.Add(Me.ButtonGroup5)
        Me.RibbonGroupPanel_EQ1.Controls.Add(Me.CHK_EQ_FromHexc)
        Me.RibbonGroupPanel_EQ1.Id = "RibbonGroupPanel_EQ1"
        Me.RibbonGroupPanel_EQ1.Location = New System.Drawing.Point(3, 2)
        Me.RibbonGroupPanel_EQ1.Name = "RibbonGroupPanel_EQ1"
        Me.RibbonGroupPanel_EQ1.Size = New System.Drawing.Size(93, 112)
        Me.RibbonGroupPanel_EQ1.TabIndex = 0
        Me.RibbonGroupPanel_EQ1.Text = "Seismic"
        '
        'ButtonGroup5
        '
        Me.ButtonGroup5.Controls.Add(Me.CHK_UseSeismic)
        Me.ButtonGroup5.Controls.Add(Me.LabelConventionalSeismic)
        Me.ButtonGroup5.Id = "ButtonGroup5"
        Me.ButtonGroup5.Location = New System.Drawing.Point(4, 4)
        Me.ButtonGroup5.Name = "ButtonGroup5"
        Me.ButtonGroup5.Size = New System.Drawing.Size(73, 22)
        Me.ButtonGroup5.TabIndex = 0
        '
        'CHK_UseSeismic
        '
        Me.CHK_UseSeismic.Id = "CHK_UseSeismic"
        Me.CHK_UseSeismic.Location = New System.Drawing.Point(1, 1)
        Me.CHK_UseSeismic.Name = "CHK_UseSeismic"
        Me.CHK_UseSeismic.Size = New System.Drawing.Size(18, 20)
        Me.CHK_UseSeismic.TabIndex = 0
        Me.CHK_UseSeismic.Text = ""
        '
        'LabelConventionalSeismic
        '
        Me.LabelConventionalSeismic.Id = "LabelConventionalSeismic"
        Me.LabelConventionalSeismic.Location = New System.Drawing.Point(19, 1)
        Me.LabelConventionalSeismic.Name = "LabelConventionalSeismic"
        Me.LabelConventionalSeismic.Size = New System.Drawing.Size(53, 20)
        Me.LabelConventionalSeismic.TabIndex = 1
        Me.LabelConventionalSeismic.Text = "Seismic"
        '
        'CHK_EQ_FromHexc
        '
        Me.CHK_EQ_FromHexc.Id = "CHK_EQ_FromHexc"
        Me.CHK_EQ_FromHexc.Location = New System.Drawing.Point(4, 28)
        Me.CHK_EQ_FromHexc.Name = "CHK_EQ_FromHexc"
        Me.CHK_EQ_FromHexc.Size = New System.Drawing.Size(83, 20)
        Me.CHK_EQ_FromHexc.TabIndex = 1
        Me.CHK_EQ_FromHexc.Text = "From Hexc"
        '
        'RibbonGroupPanel_EQ2
        '
        Me.RibbonGroupPanel_EQ2.Controls.Add(Me.RibbonDrop_EQ_Method)
        Me.RibbonGroupPanel_EQ2.Controls.Add(Me.RibbonButton6)
        Me.RibbonGroupPanel_EQ2.Id = "RibbonGroupPanel_EQ2"
        Me.RibbonGroupPanel_EQ2.Location = New System.Drawing.Point(99, 2)
        Me.RibbonGroupPanel_EQ2.Name = "RibbonGroupPanel_EQ2"
        Me.RibbonGroupPanel_EQ2.Size = New System.Drawing.Size(238, 112)
        Me.RibbonGroupPanel_EQ2.TabIndex = 1
        Me.RibbonGroupPanel_EQ2.Text = "Method"
        '
        'RibbonDrop_EQ_Method
        '
        Me.RibbonDrop_EQ_Method.Id = "RibbonDrop_EQ_Method"
        Me.RibbonDrop_EQ_Method.Location = New System.Drawing.Point(4, 4)
        Me.RibbonDrop_EQ_Method.Name = "RibbonDrop_EQ_Method"
        Me.RibbonDrop_EQ_Method.Size = New System.Drawing.Size(163, 72)
        Me.RibbonDrop_EQ_Method.TabIndex = 0
        Me.RibbonDrop_EQ_Method.Tag = "Seismic: "
        Me.RibbonDrop_EQ_Method.Text = "Seismic: "
        Me.RibbonDrop_EQ_Method.Popup = Me.PopupMenu1
        '
        'RibbonButton6
        '
        Me.RibbonButton6.Id = "RibbonButton6"
        Me.RibbonButton6.Location = New System.Drawing.Point(169, 4)
        Me.RibbonButton6.Name = "RibbonButton6"
        Me.RibbonButton6.Size = New System.Drawing.Size(63, 72)
        Me.RibbonButton6.TabIndex = 1
        Me.RibbonButton6.Text = "Options"
        '
        'RibbonGroupPanel_EQ3
        '
        Me.RibbonGroupPanel_EQ3.Controls.Add(Me.Panel3)
        Me.RibbonGroupPanel_EQ3.Id = "RibbonGroupPanel_EQ3"
        Me.RibbonGroupPanel_EQ3.Location = New System.Drawing.Point(340, 2)
        Me.RibbonGroupPanel_EQ3.Name = "RibbonGroupPanel_EQ3"
        Me.RibbonGroupPanel_EQ3.Size = New System.Drawing.Size(106, 112)
        Me.RibbonGroupPanel_EQ3.TabIndex = 2
        Me.RibbonGroupPanel_EQ3.Text = "Accelerations"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.ButtonGroupSeismAx)
        Me.Panel3.Controls.Add(Me.ButtonGroupSeismicAz)
        Me.Panel3.Id = "Panel3"
        Me.Panel3.Location = New System.Drawing.Point(4, 4)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(96, 54)
        Me.Panel3.TabIndex = 0
        Me.Panel3.UseVisualThemeForBackground = True
        '
        'ButtonGroupSeismAx
        '
        Me.ButtonGroupSeismAx.Controls.Add(Me.Label4)
        Me.ButtonGroupSeismAx.Controls.Add(Me.RTXT_EQ_Ax)
        Me.ButtonGroupSeismAx.Id = "ButtonGroupSeismAx"
        Me.ButtonGroupSeismAx.Location = New System.Drawing.Point(1, 1)
        Me.ButtonGroupSeismAx.Name = "ButtonGroupSeismAx"
        Me.ButtonGroupSeismAx.Size = New System.Drawing.Size(92, 24)
        Me.ButtonGroupSeismAx.TabIndex = 0
        '
        'Label4
        '
        Me.Label4.Id = "Label4"
        Me.Label4.Location = New System.Drawing.Point(1, 1)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(28, 20)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "Ax:"
        '
        'RTXT_EQ_Ax
        '
        Me.RTXT_EQ_Ax.Id = "RTXT_EQ_Ax"
        Me.RTXT_EQ_Ax.Location = New System.Drawing.Point(29, 1)
        Me.RTXT_EQ_Ax.Name = "RTXT_EQ_Ax"
        Me.RTXT_EQ_Ax.Size = New System.Drawing.Size(62, 22)
        Me.RTXT_EQ_Ax.TabIndex = 1
        Me.RTXT_EQ_Ax.TextEditorWidth = 62
        '
        'ButtonGroupSeismicAz
        '
        Me.ButtonGroupSeismicAz.Controls.Add(Me.Label5)
        Me.ButtonGroupSeismicAz.Controls.Add(Me.RTXT_EQ_Az)
        Me.ButtonGroupSeismicAz.Id = "ButtonGroupSeismicAz"
        Me.ButtonGroupSeismicAz.Location = New System.Drawing.Point(1, 27)
        Me.ButtonGroupSeismicAz.Name = "ButtonGroupSeismicAz"
        Me.ButtonGroupSeismicAz.Size = New System.Drawing.Size(92, 24)
        Me.ButtonGroupSeismicAz.TabIndex = 1
        '
        'Label5
        '
        Me.Label5.Id = "Label5"
        Me.Label5.Location = New System.Drawing.Point(1, 1)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(28, 20)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Az:"
        '
        'RTXT_EQ_Az
        '
        Me.RTXT_EQ_Az.Id = "RTXT_EQ_Az"
        Me.RTXT_EQ_Az.Location = New System.Drawing.Point(29, 1)
        Me.RTXT_EQ_Az.Name = "RTXT_EQ_Az"
        Me.RTXT_EQ_Az.Size = New System.Drawing.Size(62, 22)
        Me.RTXT_EQ_Az.TabIndex = 1
        Me.RTXT_EQ_Az.TextEditorWidth = 62
        '
        'RibbonGroupPanel_EQ4
        '
        Me.RibbonGroupPanel_EQ4.Controls.Add(Me.Panel5)
        Me.RibbonGroupPanel_EQ4.Controls.Add(Me.RBTN_EQ_EditParatie)
        Me.RibbonGroupPanel_EQ4.Id = "RibbonGroupPanel_EQ4"
        Me.RibbonGroupPanel_EQ4.Location = New System.Drawing.Point(449, 2)
        Me.RibbonGroupPanel_EQ4.Name = "RibbonGroupPanel_EQ4"
        Me.RibbonGroupPanel_EQ4.Size = New System.Drawing.Size(323, 112)
        Me.RibbonGroupPanel_EQ4.TabIndex = 3
        Me.RibbonGroupPanel_EQ4.Text = "Water and Paratie"
        '
        'Panel5
        '
        Me.Panel5.Controls.Add(Me.Label6)
        Me.Panel5.Controls.Add(Me.RTXT_EQ_B)
        Me.Panel5.Controls.Add(Me.Label7)
        Me.Panel5.Controls.Add(Me.RBTN_EQ_PAR_Water)
        Me.Panel5.Id = "Panel5"
        Me.Panel5.Location = New System.Drawing.Point(4, 4)
        Me.Panel5.Name = "Panel5"
        Me.Panel5.Size = New System.Drawing.Size(198, 50)
        Me.Panel5.TabIndex = 0
        Me.Panel5.UseVisualThemeForBackground = True
        '
        'Label6
        '
        Me.Label6.Id = "Label6"
        Me.Label6.Location = New System.Drawing.Point(1, 1)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(22, 20)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "B:"
        '
        'RTXT_EQ_B
        '
        Me.RTXT_EQ_B.Id = "RTXT_EQ_B"
        Me.RTXT_EQ_B.Location = New System.Drawing.Point(25, 1)
        Me.RTXT_EQ_B.Name = "RTXT_EQ_B"
        Me.RTXT_EQ_B.Size = New System.Drawing.Size(62, 22)
        Me.RTXT_EQ_B.TabIndex = 1
        Me.RTXT_EQ_B.TextEditorWidth = 62
        '
        'Label7
        '
        Me.Label7.Id = "Label7"
        Me.Label7.Location = New System.Drawing.Point(1, 25)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(47, 20)
        Me.Label7.TabIndex = 2
        Me.Label7.Text = "Water:"
        '
        'RBTN_EQ_PAR_Water
        '
        Me.RBTN_EQ_PAR_Water.Id = "RBTN_EQ_PAR_Water"
        Me.RBTN_EQ_PAR_Water.Location = New System.Drawing.Point(50, 25)
        Me.RBTN_EQ_PAR_Water.Name = "RBTN_EQ_PAR_Water"
        Me.RBTN_EQ_PAR_Water.Size = New System.Drawing.Size(145, 22)
        Me.RBTN_EQ_PAR_Water.TabIndex = 3
        Me.RBTN_EQ_PAR_Water.Tag = "Water:"
        Me.RBTN_EQ_PAR_Water.Text = "Water:"
        Me.RBTN_EQ_PAR_Water.Popup = Me.PopupMenu2
        '
        'RBTN_EQ_EditParatie
        '
        Me.RBTN_EQ_EditParatie.Id = "RBTN_EQ_EditParatie"
        Me.RBTN_EQ_EditParatie.Location = New System.Drawing.Point(204, 4)
        Me.RBTN_EQ_EditParatie.Name = "RBTN_EQ_EditParatie"
        Me.RBTN_EQ_EditParatie.Size = New System.Drawing.Size(113, 22)
        Me.RBTN_EQ_EditParatie.TabIndex = 1
        Me.RBTN_EQ_EditParatie.Text = "Paratie Seismic"
        '
        'RibbonTabPage5
        '
        Me.RibbonTabPage5.Controls.Add(Me.RibbonGroup30)
        Me.RibbonTabPage5.Controls.Add(Me.RibbonGroup_Conventional_Methods)
        Me.RibbonTabPage5.Controls.Add(Me.RibbonGroupPanel_WallFriction)
        Me.RibbonTabPage5.Controls.Add(Me.RibbonGroupPanel24)
        Me.RibbonTabPage5.Controls.Add(Me.RibbonGroup28)
        Me.RibbonTabPage5.Controls.Add(Me.RibbonGroup9)
        Me.RibbonTabPage5.Id = "RibbonTabPage5"
        Me.RibbonTabPage5.Name = "RibbonTabPage5"
        Me.RibbonTabPage5.TabIndex = 5
        Me.RibbonTabPage5.Text = "Analysis Methods"
        '
        'RibbonGroup30
        '
        Me.RibbonGroup30.Controls.Add(Me.RibbonDrop_AnalysisType)
        Me.RibbonGroup30.Controls.Add(Me.DRP_ProblemType)
        Me.RibbonGroup30.Controls.Add(Me.SPL_AdvancedNLoptions)
        Me.RibbonGroup30.Controls.Add(Me.SeparatorAnalysis)
        Me.RibbonGroup30.Controls.Add(Me.LabelMeshDelta)
        Me.RibbonGroup30.Controls.Add(Me.ButtonGroupMeshDeltaValue)
        Me.RibbonGroup30.Id = "RibbonGroup30"
        Me.RibbonGroup30.Location = New System.Drawing.Point(3, 2)
        Me.RibbonGroup30.Name = "RibbonGroup30"
        Me.RibbonGroup30.Size = New System.Drawing.Size(263, 112)
        Me.RibbonGroup30.TabIndex = 0
        Me.RibbonGroup30.Text = "Analysis"
        '
        'RibbonDrop_AnalysisType
        '
        Me.RibbonDrop_AnalysisType.Id = "RibbonDrop_AnalysisType"
        Me.RibbonDrop_AnalysisType.Location = New System.Drawing.Point(4, 4)
        Me.RibbonDrop_AnalysisType.Name = "RibbonDrop_AnalysisType"
        Me.RibbonDrop_AnalysisType.Size = New System.Drawing.Size(163, 22)
        Me.RibbonDrop_AnalysisType.TabIndex = 0
        Me.RibbonDrop_AnalysisType.Tag = "Analysis:"
        Me.RibbonDrop_AnalysisType.Text = "Analysis:"
        Me.RibbonDrop_AnalysisType.Popup = Me.PopupMenu3
        '
        'DRP_ProblemType
        '
        Me.DRP_ProblemType.Id = "DRP_ProblemType"
        Me.DRP_ProblemType.Location = New System.Drawing.Point(4, 28)
        Me.DRP_ProblemType.Name = "DRP_ProblemType"
        Me.DRP_ProblemType.Size = New System.Drawing.Size(102, 22)
        Me.DRP_ProblemType.TabIndex = 1
        Me.DRP_ProblemType.Text = "Problem Type"
        Me.DRP_ProblemType.Popup = Me.PopupMenu51
        '
        'SPL_AdvancedNLoptions
        '
        Me.SPL_AdvancedNLoptions.Id = "SPL_AdvancedNLoptions"
        Me.SPL_AdvancedNLoptions.Location = New System.Drawing.Point(4, 52)
        Me.SPL_AdvancedNLoptions.Name = "SPL_AdvancedNLoptions"
        Me.SPL_AdvancedNLoptions.Size = New System.Drawing.Size(77, 22)
        Me.SPL_AdvancedNLoptions.TabIndex = 2
        Me.SPL_AdvancedNLoptions.Text = "Advanced"
        Me.SPL_AdvancedNLoptions.Popup = Me.PopupMenu43
        '
        'SeparatorAnalysis
        '
        Me.SeparatorAnalysis.Id = "SeparatorAnalysis"
        Me.SeparatorAnalysis.Location = New System.Drawing.Point(169, 4)
        Me.SeparatorAnalysis.Name = "SeparatorAnalysis"
        Me.SeparatorAnalysis.Size = New System.Drawing.Size(6, 70)
        Me.SeparatorAnalysis.TabIndex = 3
        '
        'LabelMeshDelta
        '
        Me.LabelMeshDelta.Id = "LabelMeshDelta"
        Me.LabelMeshDelta.Location = New System.Drawing.Point(177, 4)
        Me.LabelMeshDelta.Name = "LabelMeshDelta"
        Me.LabelMeshDelta.Size = New System.Drawing.Size(41, 20)
        Me.LabelMeshDelta.TabIndex = 4
        Me.LabelMeshDelta.Text = "Mesh:"
        '
        'ButtonGroupMeshDeltaValue
        '
        Me.ButtonGroupMeshDeltaValue.Controls.Add(Me.TXT_DeltaZ)
        Me.ButtonGroupMeshDeltaValue.Controls.Add(Me.LAB_L2)
        Me.ButtonGroupMeshDeltaValue.Id = "ButtonGroupMeshDeltaValue"
        Me.ButtonGroupMeshDeltaValue.Location = New System.Drawing.Point(177, 28)
        Me.ButtonGroupMeshDeltaValue.Name = "ButtonGroupMeshDeltaValue"
        Me.ButtonGroupMeshDeltaValue.Size = New System.Drawing.Size(80, 24)
        Me.ButtonGroupMeshDeltaValue.TabIndex = 5
        '
        'TXT_DeltaZ
        '
        Me.TXT_DeltaZ.Id = "TXT_DeltaZ"
        Me.TXT_DeltaZ.Location = New System.Drawing.Point(1, 1)
        Me.TXT_DeltaZ.Name = "TXT_DeltaZ"
        Me.TXT_DeltaZ.Size = New System.Drawing.Size(62, 22)
        Me.TXT_DeltaZ.TabIndex = 0
        Me.TXT_DeltaZ.TextEditorWidth = 62
        '
        'LAB_L2
        '
        Me.LAB_L2.Id = "LAB_L2"
        Me.LAB_L2.Location = New System.Drawing.Point(63, 1)
        Me.LAB_L2.Name = "LAB_L2"
        Me.LAB_L2.Size = New System.Drawing.Size(16, 20)
        Me.LAB_L2.TabIndex = 1
        Me.LAB_L2.Text = "m"
        '
        'RibbonGroup_Conventional_Methods
        '
        Me.RibbonGroup_Conventional_Methods.Controls.Add(Me.RibbonDrop_Drive)
        Me.RibbonGroup_Conventional_Methods.Controls.Add(Me.RibbonDrop_Resist)
        Me.RibbonGroup_Conventional_Methods.Controls.Add(Me.BTN_ThrustOptions)
        Me.RibbonGroup_Conventional_Methods.Controls.Add(Me.DRP_ThrustMode)
        Me.RibbonGroup_Conventional_Methods.Controls.Add(Me.Separator45)
        Me.RibbonGroup_Conventional_Methods.Controls.Add(Me.TOG_KaC1)
        Me.RibbonGroup_Conventional_Methods.Controls.Add(Me.TOG_KpC1)
        Me.RibbonGroup_Conventional_Methods.Controls.Add(Me.Separator37)
        Me.RibbonGroup_Conventional_Methods.Controls.Add(Me.TOG_KaC2)
        Me.RibbonGroup_Conventional_Methods.Controls.Add(Me.TOG_KpC2)
        Me.RibbonGroup_Conventional_Methods.Controls.Add(Me.Separator38)
        Me.RibbonGroup_Conventional_Methods.Id = "RibbonGroup_Conventional_Methods"
        Me.RibbonGroup_Conventional_Methods.Location = New System.Drawing.Point(269, 2)
        Me.RibbonGroup_Conventional_Methods.Name = "RibbonGroup_Conventional_Methods"
        Me.RibbonGroup_Conventional_Methods.Size = New System.Drawing.Size(437, 112)
        Me.RibbonGroup_Conventional_Methods.TabIndex = 1
        Me.RibbonGroup_Conventional_Methods.Text = "Earth Pressures"
        '
        'RibbonDrop_Drive
        '
        Me.RibbonDrop_Drive.Id = "RibbonDrop_Drive"
        Me.RibbonDrop_Drive.Location = New System.Drawing.Point(4, 4)
        Me.RibbonDrop_Drive.Name = "RibbonDrop_Drive"
        Me.RibbonDrop_Drive.Size = New System.Drawing.Size(145, 22)
        Me.RibbonDrop_Drive.TabIndex = 0
        Me.RibbonDrop_Drive.Tag = "Drive:"
        Me.RibbonDrop_Drive.Text = "Drive:"
        Me.RibbonDrop_Drive.Popup = Me.PopupMenu12
        '
        'RibbonDrop_Resist
        '
        Me.RibbonDrop_Resist.Id = "RibbonDrop_Resist"
        Me.RibbonDrop_Resist.Location = New System.Drawing.Point(4, 28)
        Me.RibbonDrop_Resist.Name = "RibbonDrop_Resist"
        Me.RibbonDrop_Resist.Size = New System.Drawing.Size(151, 22)
        Me.RibbonDrop_Resist.TabIndex = 1
        Me.RibbonDrop_Resist.Tag = "Resist:"
        Me.RibbonDrop_Resist.Text = "Resist:"
        Me.RibbonDrop_Resist.Popup = Me.PopupMenu16
        '
        'BTN_ThrustOptions
        '
        Me.BTN_ThrustOptions.Id = "BTN_ThrustOptions"
        Me.BTN_ThrustOptions.Location = New System.Drawing.Point(4, 52)
        Me.BTN_ThrustOptions.Name = "BTN_ThrustOptions"
        Me.BTN_ThrustOptions.Size = New System.Drawing.Size(57, 22)
        Me.BTN_ThrustOptions.TabIndex = 2
        Me.BTN_ThrustOptions.Text = "Thrust"
        '
        'DRP_ThrustMode
        '
        Me.DRP_ThrustMode.Id = "DRP_ThrustMode"
        Me.DRP_ThrustMode.Location = New System.Drawing.Point(157, 4)
        Me.DRP_ThrustMode.Name = "DRP_ThrustMode"
        Me.DRP_ThrustMode.Size = New System.Drawing.Size(96, 22)
        Me.DRP_ThrustMode.TabIndex = 3
        Me.DRP_ThrustMode.Text = "Thrust Mode"
        Me.DRP_ThrustMode.Popup = Me.PopupMenu49
        '
        'Separator45
        '
        Me.Separator45.Id = "Separator45"
        Me.Separator45.Location = New System.Drawing.Point(255, 4)
        Me.Separator45.Name = "Separator45"
        Me.Separator45.Size = New System.Drawing.Size(6, 70)
        Me.Separator45.TabIndex = 4
        '
        'TOG_KaC1
        '
        Me.TOG_KaC1.Id = "TOG_KaC1"
        Me.TOG_KaC1.Location = New System.Drawing.Point(263, 4)
        Me.TOG_KaC1.Name = "TOG_KaC1"
        Me.TOG_KaC1.Size = New System.Drawing.Size(75, 22)
        Me.TOG_KaC1.TabIndex = 5
        Me.TOG_KaC1.Text = "Ka Wall 1"
        '
        'TOG_KpC1
        '
        Me.TOG_KpC1.Id = "TOG_KpC1"
        Me.TOG_KpC1.Location = New System.Drawing.Point(263, 28)
        Me.TOG_KpC1.Name = "TOG_KpC1"
        Me.TOG_KpC1.Size = New System.Drawing.Size(75, 22)
        Me.TOG_KpC1.TabIndex = 6
        Me.TOG_KpC1.Text = "Kp Wall 1"
        '
        'Separator37
        '
        Me.Separator37.Id = "Separator37"
        Me.Separator37.Location = New System.Drawing.Point(340, 4)
        Me.Separator37.Name = "Separator37"
        Me.Separator37.Size = New System.Drawing.Size(6, 70)
        Me.Separator37.TabIndex = 7
        '
        'TOG_KaC2
        '
        Me.TOG_KaC2.Id = "TOG_KaC2"
        Me.TOG_KaC2.Location = New System.Drawing.Point(348, 4)
        Me.TOG_KaC2.Name = "TOG_KaC2"
        Me.TOG_KaC2.Size = New System.Drawing.Size(75, 22)
        Me.TOG_KaC2.TabIndex = 8
        Me.TOG_KaC2.Text = "Ka Wall 2"
        '
        'TOG_KpC2
        '
        Me.TOG_KpC2.Id = "TOG_KpC2"
        Me.TOG_KpC2.Location = New System.Drawing.Point(348, 28)
        Me.TOG_KpC2.Name = "TOG_KpC2"
        Me.TOG_KpC2.Size = New System.Drawing.Size(75, 22)
        Me.TOG_KpC2.TabIndex = 9
        Me.TOG_KpC2.Text = "Kp Wall 2"
        '
        'Separator38
        '
        Me.Separator38.Id = "Separator38"
        Me.Separator38.Location = New System.Drawing.Point(425, 4)
        Me.Separator38.Name = "Separator38"
        Me.Separator38.Size = New System.Drawing.Size(6, 70)
        Me.Separator38.TabIndex = 10
        '
        'RibbonGroupPanel_WallFriction
        '
        Me.RibbonGroupPanel_WallFriction.Controls.Add(Me.Label10)
        Me.RibbonGroupPanel_WallFriction.Controls.Add(Me.Label15)
        Me.RibbonGroupPanel_WallFriction.Controls.Add(Me.LabelDummy6)
        Me.RibbonGroupPanel_WallFriction.Controls.Add(Me.RibbonDrop_Drive_FrictionMode)
        Me.RibbonGroupPanel_WallFriction.Controls.Add(Me.RibbonDrop_RES_FrictionMode)
        Me.RibbonGroupPanel_WallFriction.Controls.Add(Me.RibbonDrop_Wall1_D)
        Me.RibbonGroupPanel_WallFriction.Controls.Add(Me.Separator63)
        Me.RibbonGroupPanel_WallFriction.Controls.Add(Me.RTXT_Wall1_D)
        Me.RibbonGroupPanel_WallFriction.Controls.Add(Me.Separator5)
        Me.RibbonGroupPanel_WallFriction.Controls.Add(Me.RibbonDrop_Drive_FrictionMode2)
        Me.RibbonGroupPanel_WallFriction.Controls.Add(Me.RibbonDrop_RES_FrictionMode2)
        Me.RibbonGroupPanel_WallFriction.Controls.Add(Me.RibbonDrop_Wall2_D)
        Me.RibbonGroupPanel_WallFriction.Controls.Add(Me.Separator4)
        Me.RibbonGroupPanel_WallFriction.Controls.Add(Me.RTXT_Wall2_D)
        Me.RibbonGroupPanel_WallFriction.Id = "RibbonGroupPanel_WallFriction"
        Me.RibbonGroupPanel_WallFriction.Location = New System.Drawing.Point(709, 2)
        Me.RibbonGroupPanel_WallFriction.Name = "RibbonGroupPanel_WallFriction"
        Me.RibbonGroupPanel_WallFriction.Size = New System.Drawing.Size(368, 112)
        Me.RibbonGroupPanel_WallFriction.TabIndex = 2
        Me.RibbonGroupPanel_WallFriction.Text = "Wall Friction"
        '
        'Label10
        '
        Me.Label10.Id = "Label10"
        Me.Label10.Location = New System.Drawing.Point(4, 4)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(42, 22)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "Drive:"
        '
        'Label15
        '
        Me.Label15.Id = "Label15"
        Me.Label15.Location = New System.Drawing.Point(4, 28)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(42, 22)
        Me.Label15.TabIndex = 1
        Me.Label15.Text = "Resist:"
        '
        'LabelDummy6
        '
        Me.LabelDummy6.Id = "LabelDummy6"
        Me.LabelDummy6.Location = New System.Drawing.Point(4, 52)
        Me.LabelDummy6.Name = "LabelDummy6"
        Me.LabelDummy6.Size = New System.Drawing.Size(42, 22)
        Me.LabelDummy6.TabIndex = 2
        Me.LabelDummy6.Text = "Wall:"
        '
        'RibbonDrop_Drive_FrictionMode
        '
        Me.RibbonDrop_Drive_FrictionMode.Id = "RibbonDrop_Drive_FrictionMode"
        Me.RibbonDrop_Drive_FrictionMode.Location = New System.Drawing.Point(48, 4)
        Me.RibbonDrop_Drive_FrictionMode.Name = "RibbonDrop_Drive_FrictionMode"
        Me.RibbonDrop_Drive_FrictionMode.Size = New System.Drawing.Size(92, 22)
        Me.RibbonDrop_Drive_FrictionMode.TabIndex = 3
        Me.RibbonDrop_Drive_FrictionMode.Tag = "Drive friction:"
        Me.RibbonDrop_Drive_FrictionMode.Text = "Drive friction:"
        Me.RibbonDrop_Drive_FrictionMode.Popup = Me.PopupMenu8
        '
        'RibbonDrop_RES_FrictionMode
        '
        Me.RibbonDrop_RES_FrictionMode.Id = "RibbonDrop_RES_FrictionMode"
        Me.RibbonDrop_RES_FrictionMode.Location = New System.Drawing.Point(48, 28)
        Me.RibbonDrop_RES_FrictionMode.Name = "RibbonDrop_RES_FrictionMode"
        Me.RibbonDrop_RES_FrictionMode.Size = New System.Drawing.Size(92, 22)
        Me.RibbonDrop_RES_FrictionMode.TabIndex = 4
        Me.RibbonDrop_RES_FrictionMode.Tag = "Resist friction:"
        Me.RibbonDrop_RES_FrictionMode.Text = "Resist friction:"
        Me.RibbonDrop_RES_FrictionMode.Popup = Me.PopupMenu9
        '
        'RibbonDrop_Wall1_D
        '
        Me.RibbonDrop_Wall1_D.Id = "RibbonDrop_Wall1_D"
        Me.RibbonDrop_Wall1_D.Location = New System.Drawing.Point(48, 52)
        Me.RibbonDrop_Wall1_D.Name = "RibbonDrop_Wall1_D"
        Me.RibbonDrop_Wall1_D.Size = New System.Drawing.Size(92, 22)
        Me.RibbonDrop_Wall1_D.TabIndex = 5
        Me.RibbonDrop_Wall1_D.Text = "Wall 1:"
        Me.RibbonDrop_Wall1_D.Popup = Me.PopupMenu17
        '
        'Separator63
        '
        Me.Separator63.Id = "Separator63"
        Me.Separator63.Location = New System.Drawing.Point(142, 4)
        Me.Separator63.Name = "Separator63"
        Me.Separator63.Size = New System.Drawing.Size(6, 70)
        Me.Separator63.TabIndex = 6
        '
        'RTXT_Wall1_D
        '
        Me.RTXT_Wall1_D.Id = "RTXT_Wall1_D"
        Me.RTXT_Wall1_D.Location = New System.Drawing.Point(150, 4)
        Me.RTXT_Wall1_D.Name = "RTXT_Wall1_D"
        Me.RTXT_Wall1_D.Size = New System.Drawing.Size(50, 22)
        Me.RTXT_Wall1_D.TabIndex = 7
        Me.RTXT_Wall1_D.TextEditorWidth = 62
        '
        'Separator5
        '
        Me.Separator5.Id = "Separator5"
        Me.Separator5.Location = New System.Drawing.Point(202, 4)
        Me.Separator5.Name = "Separator5"
        Me.Separator5.Size = New System.Drawing.Size(6, 70)
        Me.Separator5.TabIndex = 8
        '
        'RibbonDrop_Drive_FrictionMode2
        '
        Me.RibbonDrop_Drive_FrictionMode2.Id = "RibbonDrop_Drive_FrictionMode2"
        Me.RibbonDrop_Drive_FrictionMode2.Location = New System.Drawing.Point(210, 4)
        Me.RibbonDrop_Drive_FrictionMode2.Name = "RibbonDrop_Drive_FrictionMode2"
        Me.RibbonDrop_Drive_FrictionMode2.Size = New System.Drawing.Size(92, 22)
        Me.RibbonDrop_Drive_FrictionMode2.TabIndex = 9
        Me.RibbonDrop_Drive_FrictionMode2.Tag = "Drive friction:"
        Me.RibbonDrop_Drive_FrictionMode2.Text = "Drive friction:"
        Me.RibbonDrop_Drive_FrictionMode2.Popup = Me.PopupMenu10
        '
        'RibbonDrop_RES_FrictionMode2
        '
        Me.RibbonDrop_RES_FrictionMode2.Id = "RibbonDrop_RES_FrictionMode2"
        Me.RibbonDrop_RES_FrictionMode2.Location = New System.Drawing.Point(210, 28)
        Me.RibbonDrop_RES_FrictionMode2.Name = "RibbonDrop_RES_FrictionMode2"
        Me.RibbonDrop_RES_FrictionMode2.Size = New System.Drawing.Size(92, 22)
        Me.RibbonDrop_RES_FrictionMode2.TabIndex = 10
        Me.RibbonDrop_RES_FrictionMode2.Tag = "Resist friction:"
        Me.RibbonDrop_RES_FrictionMode2.Text = "Resist friction:"
        Me.RibbonDrop_RES_FrictionMode2.Popup = Me.PopupMenu11
        '
        'RibbonDrop_Wall2_D
        '
        Me.RibbonDrop_Wall2_D.Id = "RibbonDrop_Wall2_D"
        Me.RibbonDrop_Wall2_D.Location = New System.Drawing.Point(210, 52)
        Me.RibbonDrop_Wall2_D.Name = "RibbonDrop_Wall2_D"
        Me.RibbonDrop_Wall2_D.Size = New System.Drawing.Size(92, 22)
        Me.RibbonDrop_Wall2_D.TabIndex = 11
        Me.RibbonDrop_Wall2_D.Text = "Wall 2:"
        Me.RibbonDrop_Wall2_D.Popup = Me.PopupMenu18
        '
        'Separator4
        '
        Me.Separator4.Id = "Separator4"
        Me.Separator4.Location = New System.Drawing.Point(304, 4)
        Me.Separator4.Name = "Separator4"
        Me.Separator4.Size = New System.Drawing.Size(6, 70)
        Me.Separator4.TabIndex = 12
        '
        'RTXT_Wall2_D
        '
        Me.RTXT_Wall2_D.Id = "RTXT_Wall2_D"
        Me.RTXT_Wall2_D.Location = New System.Drawing.Point(312, 4)
        Me.RTXT_Wall2_D.Name = "RTXT_Wall2_D"
        Me.RTXT_Wall2_D.Size = New System.Drawing.Size(50, 22)
        Me.RTXT_Wall2_D.TabIndex = 13
        Me.RTXT_Wall2_D.TextEditorWidth = 62
        '
        'RibbonGroupPanel24
        '
        Me.RibbonGroupPanel24.Controls.Add(Me.RibbonDrop_SupportModel)
        Me.RibbonGroupPanel24.Controls.Add(Me.RibbonDropDown_Cantilever)
        Me.RibbonGroupPanel24.Controls.Add(Me.RibbonDrop_DR_BelowSub)
        Me.RibbonGroupPanel24.Controls.Add(Me.RBTN_StageMethods)
        Me.RibbonGroupPanel24.Controls.Add(Me.Separator64)
        Me.RibbonGroupPanel24.Id = "RibbonGroupPanel24"
        Me.RibbonGroupPanel24.Location = New System.Drawing.Point(1080, 2)
        Me.RibbonGroupPanel24.Name = "RibbonGroupPanel24"
        Me.RibbonGroupPanel24.Size = New System.Drawing.Size(321, 112)
        Me.RibbonGroupPanel24.TabIndex = 3
        Me.RibbonGroupPanel24.Text = "Options"
        '
        'RibbonDrop_SupportModel
        '
        Me.RibbonDrop_SupportModel.Id = "RibbonDrop_SupportModel"
        Me.RibbonDrop_SupportModel.Location = New System.Drawing.Point(4, 4)
        Me.RibbonDrop_SupportModel.Name = "RibbonDrop_SupportModel"
        Me.RibbonDrop_SupportModel.Size = New System.Drawing.Size(163, 22)
        Me.RibbonDrop_SupportModel.TabIndex = 0
        Me.RibbonDrop_SupportModel.Tag = "Supports:"
        Me.RibbonDrop_SupportModel.Text = "Supports:"
        Me.RibbonDrop_SupportModel.Popup = Me.PopupMenu13
        '
        'RibbonDropDown_Cantilever
        '
        Me.RibbonDropDown_Cantilever.Id = "RibbonDropDown_Cantilever"
        Me.RibbonDropDown_Cantilever.Location = New System.Drawing.Point(4, 28)
        Me.RibbonDropDown_Cantilever.Name = "RibbonDropDown_Cantilever"
        Me.RibbonDropDown_Cantilever.Size = New System.Drawing.Size(176, 22)
        Me.RibbonDropDown_Cantilever.TabIndex = 1
        Me.RibbonDropDown_Cantilever.Tag = "Cantilever:"
        Me.RibbonDropDown_Cantilever.Text = "Cantilever:"
        Me.RibbonDropDown_Cantilever.Popup = Me.PopupMenu14
        '
        'RibbonDrop_DR_BelowSub
        '
        Me.RibbonDrop_DR_BelowSub.Id = "RibbonDrop_DR_BelowSub"
        Me.RibbonDrop_DR_BelowSub.Location = New System.Drawing.Point(4, 52)
        Me.RibbonDrop_DR_BelowSub.Name = "RibbonDrop_DR_BelowSub"
        Me.RibbonDrop_DR_BelowSub.Size = New System.Drawing.Size(201, 22)
        Me.RibbonDrop_DR_BelowSub.TabIndex = 2
        Me.RibbonDrop_DR_BelowSub.Tag = "Below subgrade: "
        Me.RibbonDrop_DR_BelowSub.Text = "Below subgrade: "
        Me.RibbonDrop_DR_BelowSub.Popup = Me.PopupMenu15
        '
        'RBTN_StageMethods
        '
        Me.RBTN_StageMethods.Id = "RBTN_StageMethods"
        Me.RBTN_StageMethods.Location = New System.Drawing.Point(207, 4)
        Me.RBTN_StageMethods.Name = "RBTN_StageMethods"
        Me.RBTN_StageMethods.Size = New System.Drawing.Size(100, 22)
        Me.RBTN_StageMethods.TabIndex = 3
        Me.RBTN_StageMethods.Text = "Stage Methods"
        '
        'Separator64
        '
        Me.Separator64.Id = "Separator64"
        Me.Separator64.Location = New System.Drawing.Point(309, 4)
        Me.Separator64.Name = "Separator64"
        Me.Separator64.Size = New System.Drawing.Size(6, 70)
        Me.Separator64.TabIndex = 4
        '
        'RibbonGroup28
        '
        Me.RibbonGroup28.Controls.Add(Me.Panel2)
        Me.RibbonGroup28.Controls.Add(Me.RBTN_SCODES_EDIT)
        Me.RibbonGroup28.Id = "RibbonGroup28"
        Me.RibbonGroup28.Location = New System.Drawing.Point(1404, 2)
        Me.RibbonGroup28.Name = "RibbonGroup28"
        Me.RibbonGroup28.Size = New System.Drawing.Size(253, 112)
        Me.RibbonGroup28.TabIndex = 4
        Me.RibbonGroup28.Text = "Soil Code"
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.LABEL_SOILCODE)
        Me.Panel2.Controls.Add(Me.RibbonDrop_SCODE)
        Me.Panel2.Id = "Panel2"
        Me.Panel2.Location = New System.Drawing.Point(4, 4)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(243, 26)
        Me.Panel2.TabIndex = 0
        Me.Panel2.UseVisualThemeForBackground = True
        '
        'LABEL_SOILCODE
        '
        Me.LABEL_SOILCODE.Id = "LABEL_SOILCODE"
        Me.LABEL_SOILCODE.Location = New System.Drawing.Point(1, 1)
        Me.LABEL_SOILCODE.Name = "LABEL_SOILCODE"
        Me.LABEL_SOILCODE.Size = New System.Drawing.Size(147, 20)
        Me.LABEL_SOILCODE.TabIndex = 0
        Me.LABEL_SOILCODE.Tag = "Code: "
        Me.LABEL_SOILCODE.Text = "Code: "
        '
        'RibbonDrop_SCODE
        '
        Me.RibbonDrop_SCODE.Id = "RibbonDrop_SCODE"
        Me.RibbonDrop_SCODE.Location = New System.Drawing.Point(150, 1)
        Me.RibbonDrop_SCODE.Name = "RibbonDrop_SCODE"
        Me.RibbonDrop_SCODE.Size = New System.Drawing.Size(90, 22)
        Me.RibbonDrop_SCODE.TabIndex = 1
        Me.RibbonDrop_SCODE.Text = "Soil Codes"
        Me.RibbonDrop_SCODE.Popup = Me.PopupMenu5
        '
        'RBTN_SCODES_EDIT
        '
        Me.RBTN_SCODES_EDIT.Id = "RBTN_SCODES_EDIT"
        Me.RBTN_SCODES_EDIT.Location = New System.Drawing.Point(4, 28)
        Me.RBTN_SCODES_EDIT.Name = "RBTN_SCODES_EDIT"
        Me.RBTN_SCODES_EDIT.Size = New System.Drawing.Size(90, 22)
        Me.RBTN_SCODES_EDIT.TabIndex = 1
        Me.RBTN_SCODES_EDIT.Text = "Edit Codes"
        Me.RBTN_SCODES_EDIT.Popup = Me.PopupMenu29
        '
        'RibbonGroup9
        '
        Me.RibbonGroup9.Controls.Add(Me.TOG_FR_OnClays1)
        Me.RibbonGroup9.Controls.Add(Me.Separator55)
        Me.RibbonGroup9.Controls.Add(Me.TOG_FR_OnClays2)
        Me.RibbonGroup9.Controls.Add(Me.Separator56)
        Me.RibbonGroup9.Id = "RibbonGroup9"
        Me.RibbonGroup9.Location = New System.Drawing.Point(1660, 2)
        Me.RibbonGroup9.Name = "RibbonGroup9"
        Me.RibbonGroup9.Size = New System.Drawing.Size(390, 112)
        Me.RibbonGroup9.TabIndex = 5
        Me.RibbonGroup9.Text = "Clays"
        '
        'TOG_FR_OnClays1
        '
        Me.TOG_FR_OnClays1.Id = "TOG_FR_OnClays1"
        Me.TOG_FR_OnClays1.Location = New System.Drawing.Point(4, 4)
        Me.TOG_FR_OnClays1.Name = "TOG_FR_OnClays1"
        Me.TOG_FR_OnClays1.Size = New System.Drawing.Size(181, 72)
        Me.TOG_FR_OnClays1.TabIndex = 0
        Me.TOG_FR_OnClays1.Text = "Friction on Clays (Wall 1)"
        '
        'Separator55
        '
        Me.Separator55.Id = "Separator55"
        Me.Separator55.Location = New System.Drawing.Point(187, 4)
        Me.Separator55.Name = "Separator55"
        Me.Separator55.Size = New System.Drawing.Size(6, 70)
        Me.Separator55.TabIndex = 1
        '
        'TOG_FR_OnClays2
        '
        Me.TOG_FR_OnClays2.Id = "TOG_FR_OnClays2"
        Me.TOG_FR_OnClays2.Location = New System.Drawing.Point(195, 4)
        Me.TOG_FR_OnClays2.Name = "TOG_FR_OnClays2"
        Me.TOG_FR_OnClays2.Size = New System.Drawing.Size(181, 72)
        Me.TOG_FR_OnClays2.TabIndex = 2
        Me.TOG_FR_OnClays2.Text = "Friction on Clays (Wall 2)"
        '
        'Separator56
        '
        Me.Separator56.Id = "Separator56"
        Me.Separator56.Location = New System.Drawing.Point(378, 4)
        Me.Separator56.Name = "Separator56"
        Me.Separator56.Size = New System.Drawing.Size(6, 70)
        Me.Separator56.TabIndex = 3
        '
        'RibbonTabPage6
        '
        Me.RibbonTabPage6.Controls.Add(Me.RibbonGroup_Conventional_WallEmbed)
        Me.RibbonTabPage6.Controls.Add(Me.RibbonGroup_Conventional_OptimizeToe)
        Me.RibbonTabPage6.Controls.Add(Me.RibbonGroup_Conventional_Basal)
        Me.RibbonTabPage6.Controls.Add(Me.RibbonGroup_Paratie_Zcut)
        Me.RibbonTabPage6.Controls.Add(Me.RGROUP_PARATIE_FS)
        Me.RibbonTabPage6.Controls.Add(Me.RibbonGroup53)
        Me.RibbonTabPage6.Controls.Add(Me.Ribbon_Scracth)
        Me.RibbonTabPage6.Controls.Add(Me.RibbonGroup24)
        Me.RibbonTabPage6.Controls.Add(Me.RibbonGroup_PileSettings)
        Me.RibbonTabPage6.Controls.Add(Me.RibbonGroup11)
        Me.RibbonTabPage6.Controls.Add(Me.RibbonGroup55)
        Me.RibbonTabPage6.Id = "RibbonTabPage6"
        Me.RibbonTabPage6.Name = "RibbonTabPage6"
        Me.RibbonTabPage6.TabIndex = 6
        Me.RibbonTabPage6.Text = "Analysis"
        '
        'RibbonGroup_Conventional_WallEmbed
        '
        Me.RibbonGroup_Conventional_WallEmbed.Controls.Add(Me.ButtonGroupWallEmb)
        Me.RibbonGroup_Conventional_WallEmbed.Controls.Add(Me.TXT_ToeMinFS)
        Me.RibbonGroup_Conventional_WallEmbed.Controls.Add(Me.RTXT_TOE_DL)
        Me.RibbonGroup_Conventional_WallEmbed.Controls.Add(Me.LAB_L5)
        Me.RibbonGroup_Conventional_WallEmbed.Id = "RibbonGroup_Conventional_WallEmbed"
        Me.RibbonGroup_Conventional_WallEmbed.Location = New System.Drawing.Point(3, 2)
        Me.RibbonGroup_Conventional_WallEmbed.Name = "RibbonGroup_Conventional_WallEmbed"
        Me.RibbonGroup_Conventional_WallEmbed.Size = New System.Drawing.Size(169, 112)
        Me.RibbonGroup_Conventional_WallEmbed.TabIndex = 0
        Me.RibbonGroup_Conventional_WallEmbed.Text = "Wall Embedment"
        '
        'ButtonGroupWallEmb
        '
        Me.ButtonGroupWallEmb.Controls.Add(Me.CHK_Toe_AutoDesign)
        Me.ButtonGroupWallEmb.Controls.Add(Me.LabelOptimizeWallEmb)
        Me.ButtonGroupWallEmb.Id = "ButtonGroupWallEmb"
        Me.ButtonGroupWallEmb.Location = New System.Drawing.Point(4, 4)
        Me.ButtonGroupWallEmb.Name = "ButtonGroupWallEmb"
        Me.ButtonGroupWallEmb.Size = New System.Drawing.Size(141, 22)
        Me.ButtonGroupWallEmb.TabIndex = 0
        '
        'CHK_Toe_AutoDesign
        '
        Me.CHK_Toe_AutoDesign.Id = "CHK_Toe_AutoDesign"
        Me.CHK_Toe_AutoDesign.Location = New System.Drawing.Point(1, 1)
        Me.CHK_Toe_AutoDesign.Name = "CHK_Toe_AutoDesign"
        Me.CHK_Toe_AutoDesign.Size = New System.Drawing.Size(18, 20)
        Me.CHK_Toe_AutoDesign.TabIndex = 0
        Me.CHK_Toe_AutoDesign.Text = ""
        '
        'LabelOptimizeWallEmb
        '
        Me.LabelOptimizeWallEmb.Id = "LabelOptimizeWallEmb"
        Me.LabelOptimizeWallEmb.Location = New System.Drawing.Point(19, 1)
        Me.LabelOptimizeWallEmb.Name = "LabelOptimizeWallEmb"
        Me.LabelOptimizeWallEmb.Size = New System.Drawing.Size(121, 20)
        Me.LabelOptimizeWallEmb.TabIndex = 1
        Me.LabelOptimizeWallEmb.Text = "Optimize Embedment"
        '
        'TXT_ToeMinFS
        '
        Me.TXT_ToeMinFS.Id = "TXT_ToeMinFS"
        Me.TXT_ToeMinFS.Location = New System.Drawing.Point(4, 28)
        Me.TXT_ToeMinFS.Name = "TXT_ToeMinFS"
        Me.TXT_ToeMinFS.Size = New System.Drawing.Size(111, 22)
        Me.TXT_ToeMinFS.TabIndex = 1
        Me.TXT_ToeMinFS.LabelText = "Min FS:"
        Me.TXT_ToeMinFS.TextEditorWidth = 62
        '
        'RTXT_TOE_DL
        '
        Me.RTXT_TOE_DL.Id = "RTXT_TOE_DL"
        Me.RTXT_TOE_DL.Location = New System.Drawing.Point(4, 52)
        Me.RTXT_TOE_DL.Name = "RTXT_TOE_DL"
        Me.RTXT_TOE_DL.Size = New System.Drawing.Size(86, 22)
        Me.RTXT_TOE_DL.TabIndex = 2
        Me.RTXT_TOE_DL.LabelText = "DL:"
        Me.RTXT_TOE_DL.TextEditorWidth = 62
        '
        'LAB_L5
        '
        Me.LAB_L5.Id = "LAB_L5"
        Me.LAB_L5.Location = New System.Drawing.Point(147, 4)
        Me.LAB_L5.Name = "LAB_L5"
        Me.LAB_L5.Size = New System.Drawing.Size(16, 20)
        Me.LAB_L5.TabIndex = 3
        Me.LAB_L5.Text = "m"
        '
        'RibbonGroup_Conventional_OptimizeToe
        '
        Me.RibbonGroup_Conventional_OptimizeToe.Controls.Add(Me.SPLT_ToeFS)
        Me.RibbonGroup_Conventional_OptimizeToe.Id = "RibbonGroup_Conventional_OptimizeToe"
        Me.RibbonGroup_Conventional_OptimizeToe.Location = New System.Drawing.Point(175, 2)
        Me.RibbonGroup_Conventional_OptimizeToe.Name = "RibbonGroup_Conventional_OptimizeToe"
        Me.RibbonGroup_Conventional_OptimizeToe.Size = New System.Drawing.Size(75, 112)
        Me.RibbonGroup_Conventional_OptimizeToe.TabIndex = 1
        Me.RibbonGroup_Conventional_OptimizeToe.Text = "Toe FS"
        '
        'SPLT_ToeFS
        '
        Me.SPLT_ToeFS.Id = "SPLT_ToeFS"
        Me.SPLT_ToeFS.Location = New System.Drawing.Point(4, 4)
        Me.SPLT_ToeFS.Name = "SPLT_ToeFS"
        Me.SPLT_ToeFS.Size = New System.Drawing.Size(65, 72)
        Me.SPLT_ToeFS.TabIndex = 0
        Me.SPLT_ToeFS.Text = "Toe FS"
        Me.SPLT_ToeFS.Popup = Me.PopupMenu53
        '
        'RibbonGroup_Conventional_Basal
        '
        Me.RibbonGroup_Conventional_Basal.Controls.Add(Me.SPLT_Basal)
        Me.RibbonGroup_Conventional_Basal.Controls.Add(Me.SPLT_Settlements)
        Me.RibbonGroup_Conventional_Basal.Id = "RibbonGroup_Conventional_Basal"
        Me.RibbonGroup_Conventional_Basal.Location = New System.Drawing.Point(253, 2)
        Me.RibbonGroup_Conventional_Basal.Name = "RibbonGroup_Conventional_Basal"
        Me.RibbonGroup_Conventional_Basal.Size = New System.Drawing.Size(167, 112)
        Me.RibbonGroup_Conventional_Basal.TabIndex = 2
        Me.RibbonGroup_Conventional_Basal.Text = "Basal / Settlements"
        '
        'SPLT_Basal
        '
        Me.SPLT_Basal.Id = "SPLT_Basal"
        Me.SPLT_Basal.Location = New System.Drawing.Point(4, 4)
        Me.SPLT_Basal.Name = "SPLT_Basal"
        Me.SPLT_Basal.Size = New System.Drawing.Size(59, 72)
        Me.SPLT_Basal.TabIndex = 0
        Me.SPLT_Basal.Text = "Basal"
        Me.SPLT_Basal.Popup = Me.PopupMenu54
        '
        'SPLT_Settlements
        '
        Me.SPLT_Settlements.Id = "SPLT_Settlements"
        Me.SPLT_Settlements.Location = New System.Drawing.Point(65, 4)
        Me.SPLT_Settlements.Name = "SPLT_Settlements"
        Me.SPLT_Settlements.Size = New System.Drawing.Size(96, 72)
        Me.SPLT_Settlements.TabIndex = 1
        Me.SPLT_Settlements.Text = "Settlements"
        Me.SPLT_Settlements.Popup = Me.PopupMenu55
        '
        'RibbonGroup_Paratie_Zcut
        '
        Me.RibbonGroup_Paratie_Zcut.Controls.Add(Me.CHK_UseZcut)
        Me.RibbonGroup_Paratie_Zcut.Controls.Add(Me.TXT_Zcut)
        Me.RibbonGroup_Paratie_Zcut.Id = "RibbonGroup_Paratie_Zcut"
        Me.RibbonGroup_Paratie_Zcut.Location = New System.Drawing.Point(423, 2)
        Me.RibbonGroup_Paratie_Zcut.Name = "RibbonGroup_Paratie_Zcut"
        Me.RibbonGroup_Paratie_Zcut.Size = New System.Drawing.Size(93, 112)
        Me.RibbonGroup_Paratie_Zcut.TabIndex = 3
        Me.RibbonGroup_Paratie_Zcut.Text = "Z cut"
        '
        'CHK_UseZcut
        '
        Me.CHK_UseZcut.Id = "CHK_UseZcut"
        Me.CHK_UseZcut.Location = New System.Drawing.Point(4, 4)
        Me.CHK_UseZcut.Name = "CHK_UseZcut"
        Me.CHK_UseZcut.Size = New System.Drawing.Size(83, 20)
        Me.CHK_UseZcut.TabIndex = 0
        Me.CHK_UseZcut.Text = "Use Z cut"
        '
        'TXT_Zcut
        '
        Me.TXT_Zcut.Id = "TXT_Zcut"
        Me.TXT_Zcut.Location = New System.Drawing.Point(4, 28)
        Me.TXT_Zcut.Name = "TXT_Zcut"
        Me.TXT_Zcut.Size = New System.Drawing.Size(80, 22)
        Me.TXT_Zcut.TabIndex = 1
        Me.TXT_Zcut.LabelText = "Z:"
        Me.TXT_Zcut.TextEditorWidth = 62
        '
        'RGROUP_PARATIE_FS
        '
        Me.RGROUP_PARATIE_FS.Controls.Add(Me.ButtonGroupBEFStability)
        Me.RGROUP_PARATIE_FS.Id = "RGROUP_PARATIE_FS"
        Me.RGROUP_PARATIE_FS.Location = New System.Drawing.Point(519, 2)
        Me.RGROUP_PARATIE_FS.Name = "RGROUP_PARATIE_FS"
        Me.RGROUP_PARATIE_FS.Size = New System.Drawing.Size(133, 112)
        Me.RGROUP_PARATIE_FS.TabIndex = 4
        Me.RGROUP_PARATIE_FS.Text = "Paratie FS"
        '
        'ButtonGroupBEFStability
        '
        Me.ButtonGroupBEFStability.Controls.Add(Me.CHK_UseParatieConventionalFS)
        Me.ButtonGroupBEFStability.Id = "ButtonGroupBEFStability"
        Me.ButtonGroupBEFStability.Location = New System.Drawing.Point(4, 4)
        Me.ButtonGroupBEFStability.Name = "ButtonGroupBEFStability"
        Me.ButtonGroupBEFStability.Size = New System.Drawing.Size(123, 22)
        Me.ButtonGroupBEFStability.TabIndex = 0
        '
        'CHK_UseParatieConventionalFS
        '
        Me.CHK_UseParatieConventionalFS.Id = "CHK_UseParatieConventionalFS"
        Me.CHK_UseParatieConventionalFS.Location = New System.Drawing.Point(1, 1)
        Me.CHK_UseParatieConventionalFS.Name = "CHK_UseParatieConventionalFS"
        Me.CHK_UseParatieConventionalFS.Size = New System.Drawing.Size(121, 20)
        Me.CHK_UseParatieConventionalFS.TabIndex = 0
        Me.CHK_UseParatieConventionalFS.Text = "Conventional FS"
        '
        'RibbonGroup53
        '
        Me.RibbonGroup53.Controls.Add(Me.ButtonGroup6)
        Me.RibbonGroup53.Controls.Add(Me.ButtonGroup11)
        Me.RibbonGroup53.Id = "RibbonGroup53"
        Me.RibbonGroup53.Location = New System.Drawing.Point(655, 2)
        Me.RibbonGroup53.Name = "RibbonGroup53"
        Me.RibbonGroup53.Size = New System.Drawing.Size(133, 112)
        Me.RibbonGroup53.TabIndex = 5
        Me.RibbonGroup53.Text = "Paratie"
        '
        'ButtonGroup6
        '
        Me.ButtonGroup6.Controls.Add(Me.CHK_Paratie_CopyToDirectory)
        Me.ButtonGroup6.Controls.Add(Me.LabelCopyFileInWD)
        Me.ButtonGroup6.Id = "ButtonGroup6"
        Me.ButtonGroup6.Location = New System.Drawing.Point(4, 4)
        Me.ButtonGroup6.Name = "ButtonGroup6"
        Me.ButtonGroup6.Size = New System.Drawing.Size(92, 22)
        Me.ButtonGroup6.TabIndex = 0
        '
        'CHK_Paratie_CopyToDirectory
        '
        Me.CHK_Paratie_CopyToDirectory.Id = "CHK_Paratie_CopyToDirectory"
        Me.CHK_Paratie_CopyToDirectory.Location = New System.Drawing.Point(1, 1)
        Me.CHK_Paratie_CopyToDirectory.Name = "CHK_Paratie_CopyToDirectory"
        Me.CHK_Paratie_CopyToDirectory.Size = New System.Drawing.Size(18, 20)
        Me.CHK_Paratie_CopyToDirectory.TabIndex = 0
        Me.CHK_Paratie_CopyToDirectory.Text = ""
        '
        'LabelCopyFileInWD
        '
        Me.LabelCopyFileInWD.Id = "LabelCopyFileInWD"
        Me.LabelCopyFileInWD.Location = New System.Drawing.Point(19, 1)
        Me.LabelCopyFileInWD.Name = "LabelCopyFileInWD"
        Me.LabelCopyFileInWD.Size = New System.Drawing.Size(72, 20)
        Me.LabelCopyFileInWD.TabIndex = 1
        Me.LabelCopyFileInWD.Text = "Copy Files"
        '
        'ButtonGroup11
        '
        Me.ButtonGroup11.Controls.Add(Me.CHK_IgnoreComments)
        Me.ButtonGroup11.Controls.Add(Me.LAB_CommentsParatie)
        Me.ButtonGroup11.Id = "ButtonGroup11"
        Me.ButtonGroup11.Location = New System.Drawing.Point(4, 28)
        Me.ButtonGroup11.Name = "ButtonGroup11"
        Me.ButtonGroup11.Size = New System.Drawing.Size(123, 22)
        Me.ButtonGroup11.TabIndex = 1
        '
        'CHK_IgnoreComments
        '
        Me.CHK_IgnoreComments.Id = "CHK_IgnoreComments"
        Me.CHK_IgnoreComments.Location = New System.Drawing.Point(1, 1)
        Me.CHK_IgnoreComments.Name = "CHK_IgnoreComments"
        Me.CHK_IgnoreComments.Size = New System.Drawing.Size(18, 20)
        Me.CHK_IgnoreComments.TabIndex = 0
        Me.CHK_IgnoreComments.Text = ""
        '
        'LAB_CommentsParatie
        '
        Me.LAB_CommentsParatie.Id = "LAB_CommentsParatie"
        Me.LAB_CommentsParatie.Location = New System.Drawing.Point(19, 1)
        Me.LAB_CommentsParatie.Name = "LAB_CommentsParatie"
        Me.LAB_CommentsParatie.Size = New System.Drawing.Size(103, 20)
        Me.LAB_CommentsParatie.TabIndex = 1
        Me.LAB_CommentsParatie.Text = "Ignore Comments"
        '
        'Ribbon_Scracth
        '
        Me.Ribbon_Scracth.Controls.Add(Me.BTN_OpenScratch)
        Me.Ribbon_Scracth.Id = "Ribbon_Scracth"
        Me.Ribbon_Scracth.Location = New System.Drawing.Point(791, 2)
        Me.Ribbon_Scracth.Name = "Ribbon_Scracth"
        Me.Ribbon_Scracth.Size = New System.Drawing.Size(104, 112)
        Me.Ribbon_Scracth.TabIndex = 6
        Me.Ribbon_Scracth.Text = "Scratch"
        '
        'BTN_OpenScratch
        '
        Me.BTN_OpenScratch.Id = "BTN_OpenScratch"
        Me.BTN_OpenScratch.Location = New System.Drawing.Point(4, 4)
        Me.BTN_OpenScratch.Name = "BTN_OpenScratch"
        Me.BTN_OpenScratch.Size = New System.Drawing.Size(94, 72)
        Me.BTN_OpenScratch.TabIndex = 0
        Me.BTN_OpenScratch.Text = "Open Scratch"
        '
        'RibbonGroup24
        '
        Me.RibbonGroup24.Controls.Add(Me.SPLT_Trench)
        Me.RibbonGroup24.Controls.Add(Me.BTN_AnalyzeTrench)
        Me.RibbonGroup24.Id = "RibbonGroup24"
        Me.RibbonGroup24.Location = New System.Drawing.Point(898, 2)
        Me.RibbonGroup24.Name = "RibbonGroup24"
        Me.RibbonGroup24.Size = New System.Drawing.Size(183, 112)
        Me.RibbonGroup24.TabIndex = 7
        Me.RibbonGroup24.Text = "Slurry Trench"
        '
        'SPLT_Trench
        '
        Me.SPLT_Trench.Id = "SPLT_Trench"
        Me.SPLT_Trench.Location = New System.Drawing.Point(4, 4)
        Me.SPLT_Trench.Name = "SPLT_Trench"
        Me.SPLT_Trench.Size = New System.Drawing.Size(65, 72)
        Me.SPLT_Trench.TabIndex = 0
        Me.SPLT_Trench.Text = "Trench"
        Me.SPLT_Trench.Popup = Me.PopupMenu45
        '
        'BTN_AnalyzeTrench
        '
        Me.BTN_AnalyzeTrench.Id = "BTN_AnalyzeTrench"
        Me.BTN_AnalyzeTrench.Location = New System.Drawing.Point(71, 4)
        Me.BTN_AnalyzeTrench.Name = "BTN_AnalyzeTrench"
        Me.BTN_AnalyzeTrench.Size = New System.Drawing.Size(106, 72)
        Me.BTN_AnalyzeTrench.TabIndex = 1
        Me.BTN_AnalyzeTrench.Text = "Analyze Trench"
        '
        'RibbonGroup_PileSettings
        '
        Me.RibbonGroup_PileSettings.Controls.Add(Me.BTN_PileSettings)
        Me.RibbonGroup_PileSettings.Controls.Add(Me.CHK_CalculateGEOaxial)
        Me.RibbonGroup_PileSettings.Controls.Add(Me.Separator71)
        Me.RibbonGroup_PileSettings.Controls.Add(Me.TOG_UseSimpleSpan)
        Me.RibbonGroup_PileSettings.Controls.Add(Me.Separator72)
        Me.RibbonGroup_PileSettings.Id = "RibbonGroup_PileSettings"
        Me.RibbonGroup_PileSettings.Location = New System.Drawing.Point(1084, 2)
        Me.RibbonGroup_PileSettings.Name = "RibbonGroup_PileSettings"
        Me.RibbonGroup_PileSettings.Size = New System.Drawing.Size(255, 112)
        Me.RibbonGroup_PileSettings.TabIndex = 8
        Me.RibbonGroup_PileSettings.Text = "Piles"
        '
        'BTN_PileSettings
        '
        Me.BTN_PileSettings.Id = "BTN_PileSettings"
        Me.BTN_PileSettings.Location = New System.Drawing.Point(4, 4)
        Me.BTN_PileSettings.Name = "BTN_PileSettings"
        Me.BTN_PileSettings.Size = New System.Drawing.Size(100, 22)
        Me.BTN_PileSettings.TabIndex = 0
        Me.BTN_PileSettings.Text = "Pile Settings"
        '
        'CHK_CalculateGEOaxial
        '
        Me.CHK_CalculateGEOaxial.Id = "CHK_CalculateGEOaxial"
        Me.CHK_CalculateGEOaxial.Location = New System.Drawing.Point(4, 28)
        Me.CHK_CalculateGEOaxial.Name = "CHK_CalculateGEOaxial"
        Me.CHK_CalculateGEOaxial.Size = New System.Drawing.Size(139, 20)
        Me.CHK_CalculateGEOaxial.TabIndex = 1
        Me.CHK_CalculateGEOaxial.Text = "Geotechnical Axial"
        '
        'Separator71
        '
        Me.Separator71.Id = "Separator71"
        Me.Separator71.Location = New System.Drawing.Point(145, 4)
        Me.Separator71.Name = "Separator71"
        Me.Separator71.Size = New System.Drawing.Size(6, 70)
        Me.Separator71.TabIndex = 2
        '
        'TOG_UseSimpleSpan
        '
        Me.TOG_UseSimpleSpan.Id = "TOG_UseSimpleSpan"
        Me.TOG_UseSimpleSpan.Location = New System.Drawing.Point(153, 4)
        Me.TOG_UseSimpleSpan.Name = "TOG_UseSimpleSpan"
        Me.TOG_UseSimpleSpan.Size = New System.Drawing.Size(88, 22)
        Me.TOG_UseSimpleSpan.TabIndex = 3
        Me.TOG_UseSimpleSpan.Text = "Simple Span"
        '
        'Separator72
        '
        Me.Separator72.Id = "Separator72"
        Me.Separator72.Location = New System.Drawing.Point(243, 4)
        Me.Separator72.Name = "Separator72"
        Me.Separator72.Size = New System.Drawing.Size(6, 70)
        Me.Separator72.TabIndex = 4
        '
        'RibbonGroup11
        '
        Me.RibbonGroup11.Controls.Add(Me.BTN_IntegrityCheck)
        Me.RibbonGroup11.Id = "RibbonGroup11"
        Me.RibbonGroup11.Location = New System.Drawing.Point(1342, 2)
        Me.RibbonGroup11.Name = "RibbonGroup11"
        Me.RibbonGroup11.Size = New System.Drawing.Size(123, 112)
        Me.RibbonGroup11.TabIndex = 9
        Me.RibbonGroup11.Text = "Check"
        '
        'BTN_IntegrityCheck
        '
        Me.BTN_IntegrityCheck.Id = "BTN_IntegrityCheck"
        Me.BTN_IntegrityCheck.Location = New System.Drawing.Point(4, 4)
        Me.BTN_IntegrityCheck.Name = "BTN_IntegrityCheck"
        Me.BTN_IntegrityCheck.Size = New System.Drawing.Size(113, 72)
        Me.BTN_IntegrityCheck.TabIndex = 0
        Me.BTN_IntegrityCheck.Text = "Integrity Check"
        '
        'RibbonGroup55
        '
        Me.RibbonGroup55.Controls.Add(Me.Panel4)
        Me.RibbonGroup55.Id = "RibbonGroup55"
        Me.RibbonGroup55.Location = New System.Drawing.Point(1468, 2)
        Me.RibbonGroup55.Name = "RibbonGroup55"
        Me.RibbonGroup55.Size = New System.Drawing.Size(114, 112)
        Me.RibbonGroup55.TabIndex = 10
        Me.RibbonGroup55.Text = "Calculate"
        '
        'Panel4
        '
        Me.Panel4.Controls.Add(Me.btnCalcSelected)
        Me.Panel4.Controls.Add(Me.btnCalcAll)
        Me.Panel4.Controls.Add(Me.LabelCalculate)
        Me.Panel4.Id = "Panel4"
        Me.Panel4.Location = New System.Drawing.Point(4, 4)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(104, 72)
        Me.Panel4.TabIndex = 0
        Me.Panel4.UseVisualThemeForBackground = True
        '
        'btnCalcSelected
        '
        Me.btnCalcSelected.Id = "btnCalcSelected"
        Me.btnCalcSelected.Location = New System.Drawing.Point(1, 1)
        Me.btnCalcSelected.Name = "btnCalcSelected"
        Me.btnCalcSelected.Size = New System.Drawing.Size(75, 22)
        Me.btnCalcSelected.TabIndex = 0
        Me.btnCalcSelected.Text = "Calculate"
        '
        'btnCalcAll
        '
        Me.btnCalcAll.Id = "btnCalcAll"
        Me.btnCalcAll.Location = New System.Drawing.Point(1, 25)
        Me.btnCalcAll.Name = "btnCalcAll"
        Me.btnCalcAll.Size = New System.Drawing.Size(100, 22)
        Me.btnCalcAll.TabIndex = 1
        Me.btnCalcAll.Text = "Calculate All"
        '
        'LabelCalculate
        '
        Me.LabelCalculate.Id = "LabelCalculate"
        Me.LabelCalculate.Location = New System.Drawing.Point(1, 49)
        Me.LabelCalculate.Name = "LabelCalculate"
        Me.LabelCalculate.Size = New System.Drawing.Size(59, 20)
        Me.LabelCalculate.TabIndex = 2
        Me.LabelCalculate.Text = "Analysis"
        '
        'RibbonTabPage7
        '
        Me.RibbonTabPage7.Controls.Add(Me.RibbonGroup60)
        Me.RibbonTabPage7.Controls.Add(Me.RibbonGroup54)
        Me.RibbonTabPage7.Controls.Add(Me.RibbonGroup58)
        Me.RibbonTabPage7.Controls.Add(Me.RibbonGroup5)
        Me.RibbonTabPage7.Controls.Add(Me.GROUP_Cracking)
        Me.RibbonTabPage7.Controls.Add(Me.RibbonGroup59)
        Me.RibbonTabPage7.Id = "RibbonTabPage7"
        Me.RibbonTabPage7.Name = "RibbonTabPage7"
        Me.RibbonTabPage7.TabIndex = 7
        Me.RibbonTabPage7.Text = "Structural Design"
        '
        'RibbonGroup60
        '
        Me.RibbonGroup60.Controls.Add(Me.RibbonDrop_SteelCode_Allow)
        Me.RibbonGroup60.Controls.Add(Me.RDROP_STR_Standard)
        Me.RibbonGroup60.Controls.Add(Me.RBTN_CONC_Code)
        Me.RibbonGroup60.Id = "RibbonGroup60"
        Me.RibbonGroup60.Location = New System.Drawing.Point(3, 2)
        Me.RibbonGroup60.Name = "RibbonGroup60"
        Me.RibbonGroup60.Size = New System.Drawing.Size(180, 112)
        Me.RibbonGroup60.TabIndex = 0
        Me.RibbonGroup60.Text = "Design Codes"
        '
        'RibbonDrop_SteelCode_Allow
        '
        Me.RibbonDrop_SteelCode_Allow.Id = "RibbonDrop_SteelCode_Allow"
        Me.RibbonDrop_SteelCode_Allow.Location = New System.Drawing.Point(4, 4)
        Me.RibbonDrop_SteelCode_Allow.Name = "RibbonDrop_SteelCode_Allow"
        Me.RibbonDrop_SteelCode_Allow.Size = New System.Drawing.Size(151, 22)
        Me.RibbonDrop_SteelCode_Allow.TabIndex = 0
        Me.RibbonDrop_SteelCode_Allow.Tag = "Steel: "
        Me.RibbonDrop_SteelCode_Allow.Text = "Steel: "
        Me.RibbonDrop_SteelCode_Allow.Popup = Me.PopupMenu20
        '
        'RDROP_STR_Standard
        '
        Me.RDROP_STR_Standard.Id = "RDROP_STR_Standard"
        Me.RDROP_STR_Standard.Location = New System.Drawing.Point(4, 28)
        Me.RDROP_STR_Standard.Name = "RDROP_STR_Standard"
        Me.RDROP_STR_Standard.Size = New System.Drawing.Size(170, 22)
        Me.RDROP_STR_Standard.TabIndex = 1
        Me.RDROP_STR_Standard.Tag = "Standard: "
        Me.RDROP_STR_Standard.Text = "Standard: "
        Me.RDROP_STR_Standard.Popup = Me.PopupMenu24
        '
        'RBTN_CONC_Code
        '
        Me.RBTN_CONC_Code.Id = "RBTN_CONC_Code"
        Me.RBTN_CONC_Code.Location = New System.Drawing.Point(4, 52)
        Me.RBTN_CONC_Code.Name = "RBTN_CONC_Code"
        Me.RBTN_CONC_Code.Size = New System.Drawing.Size(170, 22)
        Me.RBTN_CONC_Code.TabIndex = 2
        Me.RBTN_CONC_Code.Tag = "Concrete: "
        Me.RBTN_CONC_Code.Text = "Concrete: "
        Me.RBTN_CONC_Code.Popup = Me.PopupMenu21
        '
        'RibbonGroup54
        '
        Me.RibbonGroup54.Controls.Add(Me.DROP_STR_CODES)
        Me.RibbonGroup54.Controls.Add(Me.BTN_EditMaxPassivePressureLimit)
        Me.RibbonGroup54.Controls.Add(Me.Separator33)
        Me.RibbonGroup54.Controls.Add(Me.BTN_DoNotPerformWallSTR)
        Me.RibbonGroup54.Controls.Add(Me.Separator34)
        Me.RibbonGroup54.Controls.Add(Me.BTN_HighSeismicCriteria)
        Me.RibbonGroup54.Id = "RibbonGroup54"
        Me.RibbonGroup54.Location = New System.Drawing.Point(186, 2)
        Me.RibbonGroup54.Name = "RibbonGroup54"
        Me.RibbonGroup54.Size = New System.Drawing.Size(437, 112)
        Me.RibbonGroup54.TabIndex = 1
        Me.RibbonGroup54.Text = "Code Settings"
        '
        'DROP_STR_CODES
        '
        Me.DROP_STR_CODES.Id = "DROP_STR_CODES"
        Me.DROP_STR_CODES.Location = New System.Drawing.Point(4, 4)
        Me.DROP_STR_CODES.Name = "DROP_STR_CODES"
        Me.DROP_STR_CODES.Size = New System.Drawing.Size(127, 22)
        Me.DROP_STR_CODES.TabIndex = 0
        Me.DROP_STR_CODES.Text = "Structural Codes"
        Me.DROP_STR_CODES.Popup = Me.PopupMenu32
        '
        'BTN_EditMaxPassivePressureLimit
        '
        Me.BTN_EditMaxPassivePressureLimit.Id = "BTN_EditMaxPassivePressureLimit"
        Me.BTN_EditMaxPassivePressureLimit.Location = New System.Drawing.Point(4, 28)
        Me.BTN_EditMaxPassivePressureLimit.Name = "BTN_EditMaxPassivePressureLimit"
        Me.BTN_EditMaxPassivePressureLimit.Size = New System.Drawing.Size(144, 22)
        Me.BTN_EditMaxPassivePressureLimit.TabIndex = 1
        Me.BTN_EditMaxPassivePressureLimit.Text = "Max Passive Pressure"
        '
        'Separator33
        '
        Me.Separator33.Id = "Separator33"
        Me.Separator33.Location = New System.Drawing.Point(150, 4)
        Me.Separator33.Name = "Separator33"
        Me.Separator33.Size = New System.Drawing.Size(6, 70)
        Me.Separator33.TabIndex = 2
        '
        'BTN_DoNotPerformWallSTR
        '
        Me.BTN_DoNotPerformWallSTR.Id = "BTN_DoNotPerformWallSTR"
        Me.BTN_DoNotPerformWallSTR.Location = New System.Drawing.Point(158, 4)
        Me.BTN_DoNotPerformWallSTR.Name = "BTN_DoNotPerformWallSTR"
        Me.BTN_DoNotPerformWallSTR.Size = New System.Drawing.Size(113, 22)
        Me.BTN_DoNotPerformWallSTR.TabIndex = 3
        Me.BTN_DoNotPerformWallSTR.Text = "Skip Wall Check"
        '
        'Separator34
        '
        Me.Separator34.Id = "Separator34"
        Me.Separator34.Location = New System.Drawing.Point(273, 4)
        Me.Separator34.Name = "Separator34"
        Me.Separator34.Size = New System.Drawing.Size(6, 70)
        Me.Separator34.TabIndex = 4
        '
        'BTN_HighSeismicCriteria
        '
        Me.BTN_HighSeismicCriteria.Id = "BTN_HighSeismicCriteria"
        Me.BTN_HighSeismicCriteria.Location = New System.Drawing.Point(281, 4)
        Me.BTN_HighSeismicCriteria.Name = "BTN_HighSeismicCriteria"
        Me.BTN_HighSeismicCriteria.Size = New System.Drawing.Size(150, 22)
        Me.BTN_HighSeismicCriteria.TabIndex = 5
        Me.BTN_HighSeismicCriteria.Text = "High Seismic Criteria"
        '
        'RibbonGroup58
        '
        Me.RibbonGroup58.Controls.Add(Me.CHK_Use_WallFS)
        Me.RibbonGroup58.Controls.Add(Me.CHK_IncludeAxial)
        Me.RibbonGroup58.Controls.Add(Me.Separator69)
        Me.RibbonGroup58.Controls.Add(Me.RTXT_Wall_STR_FS)
        Me.RibbonGroup58.Id = "RibbonGroup58"
        Me.RibbonGroup58.Location = New System.Drawing.Point(626, 2)
        Me.RibbonGroup58.Name = "RibbonGroup58"
        Me.RibbonGroup58.Size = New System.Drawing.Size(214, 112)
        Me.RibbonGroup58.TabIndex = 2
        Me.RibbonGroup58.Text = "Wall"
        '
        'CHK_Use_WallFS
        '
        Me.CHK_Use_WallFS.Id = "CHK_Use_WallFS"
        Me.CHK_Use_WallFS.Location = New System.Drawing.Point(4, 4)
        Me.CHK_Use_WallFS.Name = "CHK_Use_WallFS"
        Me.CHK_Use_WallFS.Size = New System.Drawing.Size(71, 20)
        Me.CHK_Use_WallFS.TabIndex = 0
        Me.CHK_Use_WallFS.Text = "Wall FS"
        '
        'CHK_IncludeAxial
        '
        Me.CHK_IncludeAxial.Id = "CHK_IncludeAxial"
        Me.CHK_IncludeAxial.Location = New System.Drawing.Point(4, 28)
        Me.CHK_IncludeAxial.Name = "CHK_IncludeAxial"
        Me.CHK_IncludeAxial.Size = New System.Drawing.Size(108, 20)
        Me.CHK_IncludeAxial.TabIndex = 1
        Me.CHK_IncludeAxial.Text = "Include Axial"
        '
        'Separator69
        '
        Me.Separator69.Id = "Separator69"
        Me.Separator69.Location = New System.Drawing.Point(114, 4)
        Me.Separator69.Name = "Separator69"
        Me.Separator69.Size = New System.Drawing.Size(6, 70)
        Me.Separator69.TabIndex = 2
        '
        'RTXT_Wall_STR_FS
        '
        Me.RTXT_Wall_STR_FS.Id = "RTXT_Wall_STR_FS"
        Me.RTXT_Wall_STR_FS.Location = New System.Drawing.Point(122, 4)
        Me.RTXT_Wall_STR_FS.Name = "RTXT_Wall_STR_FS"
        Me.RTXT_Wall_STR_FS.Size = New System.Drawing.Size(86, 22)
        Me.RTXT_Wall_STR_FS.TabIndex = 3
        Me.RTXT_Wall_STR_FS.LabelText = "FS:"
        Me.RTXT_Wall_STR_FS.TextEditorWidth = 62
        '
        'RibbonGroup5
        '
        Me.RibbonGroup5.Controls.Add(Me.CHK_Use_Custom_FS_TBGEO)
        Me.RibbonGroup5.Controls.Add(Me.TXT_Tieback_FS_Geo)
        Me.RibbonGroup5.Controls.Add(Me.CHK_Use_Custom_FS_TBSTR)
        Me.RibbonGroup5.Controls.Add(Me.TXT_Tieback_FS_STR)
        Me.RibbonGroup5.Controls.Add(Me.Separator27)
        Me.RibbonGroup5.Controls.Add(Me.TOG_ConsiderServiceConc)
        Me.RibbonGroup5.Controls.Add(Me.BTN_RecalculateKaKp)
        Me.RibbonGroup5.Controls.Add(Me.Separator35)
        Me.RibbonGroup5.Id = "RibbonGroup5"
        Me.RibbonGroup5.Location = New System.Drawing.Point(843, 2)
        Me.RibbonGroup5.Name = "RibbonGroup5"
        Me.RibbonGroup5.Size = New System.Drawing.Size(355, 112)
        Me.RibbonGroup5.TabIndex = 3
        Me.RibbonGroup5.Text = "Supports"
        '
        'CHK_Use_Custom_FS_TBGEO
        '
        Me.CHK_Use_Custom_FS_TBGEO.Id = "CHK_Use_Custom_FS_TBGEO"
        Me.CHK_Use_Custom_FS_TBGEO.Location = New System.Drawing.Point(4, 4)
        Me.CHK_Use_Custom_FS_TBGEO.Name = "CHK_Use_Custom_FS_TBGEO"
        Me.CHK_Use_Custom_FS_TBGEO.Size = New System.Drawing.Size(114, 20)
        Me.CHK_Use_Custom_FS_TBGEO.TabIndex = 0
        Me.CHK_Use_Custom_FS_TBGEO.Text = "Tieback GEO FS"
        '
        'TXT_Tieback_FS_Geo
        '
        Me.TXT_Tieback_FS_Geo.Id = "TXT_Tieback_FS_Geo"
        Me.TXT_Tieback_FS_Geo.Location = New System.Drawing.Point(4, 28)
        Me.TXT_Tieback_FS_Geo.Name = "TXT_Tieback_FS_Geo"
        Me.TXT_Tieback_FS_Geo.Size = New System.Drawing.Size(86, 22)
        Me.TXT_Tieback_FS_Geo.TabIndex = 1
        Me.TXT_Tieback_FS_Geo.LabelText = "FS:"
        Me.TXT_Tieback_FS_Geo.TextEditorWidth = 62
        '
        'CHK_Use_Custom_FS_TBSTR
        '
        Me.CHK_Use_Custom_FS_TBSTR.Id = "CHK_Use_Custom_FS_TBSTR"
        Me.CHK_Use_Custom_FS_TBSTR.Location = New System.Drawing.Point(4, 52)
        Me.CHK_Use_Custom_FS_TBSTR.Name = "CHK_Use_Custom_FS_TBSTR"
        Me.CHK_Use_Custom_FS_TBSTR.Size = New System.Drawing.Size(114, 20)
        Me.CHK_Use_Custom_FS_TBSTR.TabIndex = 2
        Me.CHK_Use_Custom_FS_TBSTR.Text = "Tieback STR FS"
        '
        'TXT_Tieback_FS_STR
        '
        Me.TXT_Tieback_FS_STR.Id = "TXT_Tieback_FS_STR"
        Me.TXT_Tieback_FS_STR.Location = New System.Drawing.Point(120, 4)
        Me.TXT_Tieback_FS_STR.Name = "TXT_Tieback_FS_STR"
        Me.TXT_Tieback_FS_STR.Size = New System.Drawing.Size(86, 22)
        Me.TXT_Tieback_FS_STR.TabIndex = 3
        Me.TXT_Tieback_FS_STR.LabelText = "FS:"
        Me.TXT_Tieback_FS_STR.TextEditorWidth = 62
        '
        'Separator27
        '
        Me.Separator27.Id = "Separator27"
        Me.Separator27.Location = New System.Drawing.Point(208, 4)
        Me.Separator27.Name = "Separator27"
        Me.Separator27.Size = New System.Drawing.Size(6, 70)
        Me.Separator27.TabIndex = 4
        '
        'TOG_ConsiderServiceConc
        '
        Me.TOG_ConsiderServiceConc.Id = "TOG_ConsiderServiceConc"
        Me.TOG_ConsiderServiceConc.Location = New System.Drawing.Point(216, 4)
        Me.TOG_ConsiderServiceConc.Name = "TOG_ConsiderServiceConc"
        Me.TOG_ConsiderServiceConc.Size = New System.Drawing.Size(119, 22)
        Me.TOG_ConsiderServiceConc.TabIndex = 5
        Me.TOG_ConsiderServiceConc.Text = "Service Concrete"
        '
        'BTN_RecalculateKaKp
        '
        Me.BTN_RecalculateKaKp.Id = "BTN_RecalculateKaKp"
        Me.BTN_RecalculateKaKp.Location = New System.Drawing.Point(216, 28)
        Me.BTN_RecalculateKaKp.Name = "BTN_RecalculateKaKp"
        Me.BTN_RecalculateKaKp.Size = New System.Drawing.Size(125, 22)
        Me.BTN_RecalculateKaKp.TabIndex = 6
        Me.BTN_RecalculateKaKp.Text = "Recalculate Ka/Kp"
        '
        'Separator35
        '
        Me.Separator35.Id = "Separator35"
        Me.Separator35.Location = New System.Drawing.Point(343, 4)
        Me.Separator35.Name = "Separator35"
        Me.Separator35.Size = New System.Drawing.Size(6, 70)
        Me.Separator35.TabIndex = 7
        '
        'GROUP_Cracking
        '
        Me.GROUP_Cracking.Controls.Add(Me.CHK_UseLongTerm)
        Me.GROUP_Cracking.Controls.Add(Me.Separator36)
        Me.GROUP_Cracking.Controls.Add(Me.TXT_CrackLongTerm)
        Me.GROUP_Cracking.Controls.Add(Me.TXT_CrackShortTerm)
        Me.GROUP_Cracking.Id = "GROUP_Cracking"
        Me.GROUP_Cracking.Location = New System.Drawing.Point(1201, 2)
        Me.GROUP_Cracking.Name = "GROUP_Cracking"
        Me.GROUP_Cracking.Size = New System.Drawing.Size(239, 112)
        Me.GROUP_Cracking.TabIndex = 4
        Me.GROUP_Cracking.Text = "Cracking"
        '
        'CHK_UseLongTerm
        '
        Me.CHK_UseLongTerm.Id = "CHK_UseLongTerm"
        Me.CHK_UseLongTerm.Location = New System.Drawing.Point(4, 4)
        Me.CHK_UseLongTerm.Name = "CHK_UseLongTerm"
        Me.CHK_UseLongTerm.Size = New System.Drawing.Size(83, 20)
        Me.CHK_UseLongTerm.TabIndex = 0
        Me.CHK_UseLongTerm.Text = "Long Term"
        '
        'Separator36
        '
        Me.Separator36.Id = "Separator36"
        Me.Separator36.Location = New System.Drawing.Point(89, 4)
        Me.Separator36.Name = "Separator36"
        Me.Separator36.Size = New System.Drawing.Size(6, 70)
        Me.Separator36.TabIndex = 1
        '
        'TXT_CrackLongTerm
        '
        Me.TXT_CrackLongTerm.Id = "TXT_CrackLongTerm"
        Me.TXT_CrackLongTerm.Location = New System.Drawing.Point(97, 4)
        Me.TXT_CrackLongTerm.Name = "TXT_CrackLongTerm"
        Me.TXT_CrackLongTerm.Size = New System.Drawing.Size(130, 22)
        Me.TXT_CrackLongTerm.TabIndex = 2
        Me.TXT_CrackLongTerm.LabelText = "Long term:"
        Me.TXT_CrackLongTerm.TextEditorWidth = 62
        '
        'TXT_CrackShortTerm
        '
        Me.TXT_CrackShortTerm.Id = "TXT_CrackShortTerm"
        Me.TXT_CrackShortTerm.Location = New System.Drawing.Point(97, 28)
        Me.TXT_CrackShortTerm.Name = "TXT_CrackShortTerm"
        Me.TXT_CrackShortTerm.Size = New System.Drawing.Size(136, 22)
        Me.TXT_CrackShortTerm.TabIndex = 3
        Me.TXT_CrackShortTerm.LabelText = "Short term:"
        Me.TXT_CrackShortTerm.TextEditorWidth = 62
        '
        'RibbonGroup59
        '
        Me.RibbonGroup59.Controls.Add(Me.RBTN_OptimizeOptions)
        Me.RibbonGroup59.Controls.Add(Me.Separator70)
        Me.RibbonGroup59.Controls.Add(Me.CHK_Optimize_Supports)
        Me.RibbonGroup59.Controls.Add(Me.CHK_Optimize_Wall)
        Me.RibbonGroup59.Id = "RibbonGroup59"
        Me.RibbonGroup59.Location = New System.Drawing.Point(1443, 2)
        Me.RibbonGroup59.Name = "RibbonGroup59"
        Me.RibbonGroup59.Size = New System.Drawing.Size(160, 112)
        Me.RibbonGroup59.TabIndex = 5
        Me.RibbonGroup59.Text = "Optimize"
        '
        'RBTN_OptimizeOptions
        '
        Me.RBTN_OptimizeOptions.Id = "RBTN_OptimizeOptions"
        Me.RBTN_OptimizeOptions.Location = New System.Drawing.Point(4, 4)
        Me.RBTN_OptimizeOptions.Name = "RBTN_OptimizeOptions"
        Me.RBTN_OptimizeOptions.Size = New System.Drawing.Size(63, 22)
        Me.RBTN_OptimizeOptions.TabIndex = 0
        Me.RBTN_OptimizeOptions.Text = "Options"
        '
        'Separator70
        '
        Me.Separator70.Id = "Separator70"
        Me.Separator70.Location = New System.Drawing.Point(69, 4)
        Me.Separator70.Name = "Separator70"
        Me.Separator70.Size = New System.Drawing.Size(6, 70)
        Me.Separator70.TabIndex = 1
        '
        'CHK_Optimize_Supports
        '
        Me.CHK_Optimize_Supports.Id = "CHK_Optimize_Supports"
        Me.CHK_Optimize_Supports.Location = New System.Drawing.Point(77, 4)
        Me.CHK_Optimize_Supports.Name = "CHK_Optimize_Supports"
        Me.CHK_Optimize_Supports.Size = New System.Drawing.Size(77, 20)
        Me.CHK_Optimize_Supports.TabIndex = 2
        Me.CHK_Optimize_Supports.Text = "Supports"
        '
        'CHK_Optimize_Wall
        '
        Me.CHK_Optimize_Wall.Id = "CHK_Optimize_Wall"
        Me.CHK_Optimize_Wall.Location = New System.Drawing.Point(77, 28)
        Me.CHK_Optimize_Wall.Name = "CHK_Optimize_Wall"
        Me.CHK_Optimize_Wall.Size = New System.Drawing.Size(52, 20)
        Me.CHK_Optimize_Wall.TabIndex = 3
        Me.CHK_Optimize_Wall.Text = "Wall"
        '
        'RibbonTabPageOptimize
        '
        Me.RibbonTabPageOptimize.Controls.Add(Me.RibbonGroup17)
        Me.RibbonTabPageOptimize.Controls.Add(Me.RibbonGroup18)
        Me.RibbonTabPageOptimize.Controls.Add(Me.Group_GEO_OPT)
        Me.RibbonTabPageOptimize.Controls.Add(Me.RibbonGroup19)
        Me.RibbonTabPageOptimize.Id = "RibbonTabPageOptimize"
        Me.RibbonTabPageOptimize.Name = "RibbonTabPageOptimize"
        Me.RibbonTabPageOptimize.TabIndex = 8
        Me.RibbonTabPageOptimize.Text = "Optimize"
        '
        'RibbonGroup17
        '
        Me.RibbonGroup17.Controls.Add(Me.BTN_DES_Support)
        Me.RibbonGroup17.Id = "RibbonGroup17"
        Me.RibbonGroup17.Location = New System.Drawing.Point(3, 2)
        Me.RibbonGroup17.Name = "RibbonGroup17"
        Me.RibbonGroup17.Size = New System.Drawing.Size(123, 112)
        Me.RibbonGroup17.TabIndex = 0
        Me.RibbonGroup17.Text = "Supports"
        '
        'BTN_DES_Support
        '
        Me.BTN_DES_Support.Id = "BTN_DES_Support"
        Me.BTN_DES_Support.Location = New System.Drawing.Point(4, 4)
        Me.BTN_DES_Support.Name = "BTN_DES_Support"
        Me.BTN_DES_Support.Size = New System.Drawing.Size(113, 72)
        Me.BTN_DES_Support.TabIndex = 0
        Me.BTN_DES_Support.Text = "Design Supports"
        '
        'RibbonGroup18
        '
        Me.RibbonGroup18.Controls.Add(Me.BTN_Redesign_Options)
        Me.RibbonGroup18.Id = "RibbonGroup18"
        Me.RibbonGroup18.Location = New System.Drawing.Point(129, 2)
        Me.RibbonGroup18.Name = "RibbonGroup18"
        Me.RibbonGroup18.Size = New System.Drawing.Size(129, 112)
        Me.RibbonGroup18.TabIndex = 1
        Me.RibbonGroup18.Text = "Redesign"
        '
        'BTN_Redesign_Options
        '
        Me.BTN_Redesign_Options.Id = "BTN_Redesign_Options"
        Me.BTN_Redesign_Options.Location = New System.Drawing.Point(4, 4)
        Me.BTN_Redesign_Options.Name = "BTN_Redesign_Options"
        Me.BTN_Redesign_Options.Size = New System.Drawing.Size(119, 72)
        Me.BTN_Redesign_Options.TabIndex = 0
        Me.BTN_Redesign_Options.Text = "Redesign Options"
        '
        'Group_GEO_OPT
        '
        Me.Group_GEO_OPT.Controls.Add(Me.TOG_AutoDes_GEO_TB)
        Me.Group_GEO_OPT.Controls.Add(Me.TOG_AutoDesignWall)
        Me.Group_GEO_OPT.Id = "Group_GEO_OPT"
        Me.Group_GEO_OPT.Location = New System.Drawing.Point(261, 2)
        Me.Group_GEO_OPT.Name = "Group_GEO_OPT"
        Me.Group_GEO_OPT.Size = New System.Drawing.Size(275, 112)
        Me.Group_GEO_OPT.TabIndex = 2
        Me.Group_GEO_OPT.Text = "Auto Design"
        '
        'TOG_AutoDes_GEO_TB
        '
        Me.TOG_AutoDes_GEO_TB.Id = "TOG_AutoDes_GEO_TB"
        Me.TOG_AutoDes_GEO_TB.Location = New System.Drawing.Point(4, 4)
        Me.TOG_AutoDes_GEO_TB.Name = "TOG_AutoDes_GEO_TB"
        Me.TOG_AutoDes_GEO_TB.Size = New System.Drawing.Size(144, 72)
        Me.TOG_AutoDes_GEO_TB.TabIndex = 0
        Me.TOG_AutoDes_GEO_TB.Text = "Auto Design Tiebacks"
        '
        'TOG_AutoDesignWall
        '
        Me.TOG_AutoDesignWall.Id = "TOG_AutoDesignWall"
        Me.TOG_AutoDesignWall.Location = New System.Drawing.Point(150, 4)
        Me.TOG_AutoDesignWall.Name = "TOG_AutoDesignWall"
        Me.TOG_AutoDesignWall.Size = New System.Drawing.Size(119, 72)
        Me.TOG_AutoDesignWall.TabIndex = 1
        Me.TOG_AutoDesignWall.Text = "Auto Design Wall"
        '
        'RibbonGroup19
        '
        Me.RibbonGroup19.Controls.Add(Me.TOG_OptimizeWedge)
        Me.RibbonGroup19.Controls.Add(Me.BTN_WedgeOptions)
        Me.RibbonGroup19.Id = "RibbonGroup19"
        Me.RibbonGroup19.Location = New System.Drawing.Point(539, 2)
        Me.RibbonGroup19.Name = "RibbonGroup19"
        Me.RibbonGroup19.Size = New System.Drawing.Size(218, 112)
        Me.RibbonGroup19.TabIndex = 3
        Me.RibbonGroup19.Text = "Wedge"
        '
        'TOG_OptimizeWedge
        '
        Me.TOG_OptimizeWedge.Id = "TOG_OptimizeWedge"
        Me.TOG_OptimizeWedge.Location = New System.Drawing.Point(4, 4)
        Me.TOG_OptimizeWedge.Name = "TOG_OptimizeWedge"
        Me.TOG_OptimizeWedge.Size = New System.Drawing.Size(106, 72)
        Me.TOG_OptimizeWedge.TabIndex = 0
        Me.TOG_OptimizeWedge.Text = "Optimize Wedge"
        '
        'BTN_WedgeOptions
        '
        Me.BTN_WedgeOptions.Id = "BTN_WedgeOptions"
        Me.BTN_WedgeOptions.Location = New System.Drawing.Point(112, 4)
        Me.BTN_WedgeOptions.Name = "BTN_WedgeOptions"
        Me.BTN_WedgeOptions.Size = New System.Drawing.Size(100, 72)
        Me.BTN_WedgeOptions.TabIndex = 1
        Me.BTN_WedgeOptions.Text = "Wedge Options"
        '
        'RibbonSlope
        '
        Me.RibbonSlope.Controls.Add(Me.RibbonGroup48)
        Me.RibbonSlope.Controls.Add(Me.Ribbon_SLP_Draw)
        Me.RibbonSlope.Controls.Add(Me.Ribbon_SlopeCode)
        Me.RibbonSlope.Controls.Add(Me.RibbonGroup21)
        Me.RibbonSlope.Controls.Add(Me.RibbonGroup20)
        Me.RibbonSlope.Controls.Add(Me.RibbonGroup22)
        Me.RibbonSlope.Controls.Add(Me.Ribbon_SlopeCalculate)
        Me.RibbonSlope.Id = "RibbonSlope"
        Me.RibbonSlope.Name = "RibbonSlope"
        Me.RibbonSlope.TabIndex = 9
        Me.RibbonSlope.Text = "Slope Stability"
        '
        'RibbonGroup48
        '
        Me.RibbonGroup48.Controls.Add(Me.ButtonGroup10)
        Me.RibbonGroup48.Controls.Add(Me.RBTN_Slope_Options)
        Me.RibbonGroup48.Controls.Add(Me.Separator42)
        Me.RibbonGroup48.Controls.Add(Me.BTN_SLP_ANALYSIS_OPT)
        Me.RibbonGroup48.Controls.Add(Me.Separator39)
        Me.RibbonGroup48.Controls.Add(Me.BTN_SlopeSurfaceType)
        Me.RibbonGroup48.Controls.Add(Me.BTN_SLP_CENTER_OPT)
        Me.RibbonGroup48.Controls.Add(Me.BTN_SLP_RAD_OPT)
        Me.RibbonGroup48.Id = "RibbonGroup48"
        Me.RibbonGroup48.Location = New System.Drawing.Point(3, 2)
        Me.RibbonGroup48.Name = "RibbonGroup48"
        Me.RibbonGroup48.Size = New System.Drawing.Size(295, 112)
        Me.RibbonGroup48.TabIndex = 0
        Me.RibbonGroup48.Text = "Global Stability"
        '
        'ButtonGroup10
        '
        Me.ButtonGroup10.Controls.Add(Me.CHK_Slope_Use)
        Me.ButtonGroup10.Controls.Add(Me.LabelPerformGlobalStability)
        Me.ButtonGroup10.Id = "ButtonGroup10"
        Me.ButtonGroup10.Location = New System.Drawing.Point(4, 4)
        Me.ButtonGroup10.Name = "ButtonGroup10"
        Me.ButtonGroup10.Size = New System.Drawing.Size(129, 22)
        Me.ButtonGroup10.TabIndex = 0
        '
        'CHK_Slope_Use
        '
        Me.CHK_Slope_Use.Id = "CHK_Slope_Use"
        Me.CHK_Slope_Use.Location = New System.Drawing.Point(1, 1)
        Me.CHK_Slope_Use.Name = "CHK_Slope_Use"
        Me.CHK_Slope_Use.Size = New System.Drawing.Size(18, 20)
        Me.CHK_Slope_Use.TabIndex = 0
        Me.CHK_Slope_Use.Text = ""
        '
        'LabelPerformGlobalStability
        '
        Me.LabelPerformGlobalStability.Id = "LabelPerformGlobalStability"
        Me.LabelPerformGlobalStability.Location = New System.Drawing.Point(19, 1)
        Me.LabelPerformGlobalStability.Name = "LabelPerformGlobalStability"
        Me.LabelPerformGlobalStability.Size = New System.Drawing.Size(109, 20)
        Me.LabelPerformGlobalStability.TabIndex = 1
        Me.LabelPerformGlobalStability.Text = "Global Stability"
        '
        'RBTN_Slope_Options
        '
        Me.RBTN_Slope_Options.Id = "RBTN_Slope_Options"
        Me.RBTN_Slope_Options.Location = New System.Drawing.Point(4, 28)
        Me.RBTN_Slope_Options.Name = "RBTN_Slope_Options"
        Me.RBTN_Slope_Options.Size = New System.Drawing.Size(63, 22)
        Me.RBTN_Slope_Options.TabIndex = 1
        Me.RBTN_Slope_Options.Text = "Options"
        '
        'Separator42
        '
        Me.Separator42.Id = "Separator42"
        Me.Separator42.Location = New System.Drawing.Point(135, 4)
        Me.Separator42.Name = "Separator42"
        Me.Separator42.Size = New System.Drawing.Size(6, 70)
        Me.Separator42.TabIndex = 2
        '
        'BTN_SLP_ANALYSIS_OPT
        '
        Me.BTN_SLP_ANALYSIS_OPT.Id = "BTN_SLP_ANALYSIS_OPT"
        Me.BTN_SLP_ANALYSIS_OPT.Location = New System.Drawing.Point(143, 4)
        Me.BTN_SLP_ANALYSIS_OPT.Name = "BTN_SLP_ANALYSIS_OPT"
        Me.BTN_SLP_ANALYSIS_OPT.Size = New System.Drawing.Size(65, 22)
        Me.BTN_SLP_ANALYSIS_OPT.TabIndex = 3
        Me.BTN_SLP_ANALYSIS_OPT.Text = "Method"
        Me.BTN_SLP_ANALYSIS_OPT.Popup = Me.PopupMenu33
        '
        'Separator39
        '
        Me.Separator39.Id = "Separator39"
        Me.Separator39.Location = New System.Drawing.Point(210, 4)
        Me.Separator39.Name = "Separator39"
        Me.Separator39.Size = New System.Drawing.Size(6, 70)
        Me.Separator39.TabIndex = 4
        '
        'BTN_SlopeSurfaceType
        '
        Me.BTN_SlopeSurfaceType.Id = "BTN_SlopeSurfaceType"
        Me.BTN_SlopeSurfaceType.Location = New System.Drawing.Point(218, 4)
        Me.BTN_SlopeSurfaceType.Name = "BTN_SlopeSurfaceType"
        Me.BTN_SlopeSurfaceType.Size = New System.Drawing.Size(71, 22)
        Me.BTN_SlopeSurfaceType.TabIndex = 5
        Me.BTN_SlopeSurfaceType.Text = "Surface"
        Me.BTN_SlopeSurfaceType.Popup = Me.PopupMenu35
        '
        'BTN_SLP_CENTER_OPT
        '
        Me.BTN_SLP_CENTER_OPT.Id = "BTN_SLP_CENTER_OPT"
        Me.BTN_SLP_CENTER_OPT.Location = New System.Drawing.Point(218, 28)
        Me.BTN_SLP_CENTER_OPT.Name = "BTN_SLP_CENTER_OPT"
        Me.BTN_SLP_CENTER_OPT.Size = New System.Drawing.Size(71, 22)
        Me.BTN_SLP_CENTER_OPT.TabIndex = 6
        Me.BTN_SLP_CENTER_OPT.Text = "Centers"
        Me.BTN_SLP_CENTER_OPT.Popup = Me.PopupMenu34
        '
        'BTN_SLP_RAD_OPT
        '
        Me.BTN_SLP_RAD_OPT.Id = "BTN_SLP_RAD_OPT"
        Me.BTN_SLP_RAD_OPT.Location = New System.Drawing.Point(218, 52)
        Me.BTN_SLP_RAD_OPT.Name = "BTN_SLP_RAD_OPT"
        Me.BTN_SLP_RAD_OPT.Size = New System.Drawing.Size(65, 22)
        Me.BTN_SLP_RAD_OPT.TabIndex = 7
        Me.BTN_SLP_RAD_OPT.Text = "Radius"
        Me.BTN_SLP_RAD_OPT.Popup = Me.PopupMenu36
        '
        'Ribbon_SLP_Draw
        '
        Me.Ribbon_SLP_Draw.Controls.Add(Me.TOG_SLOPE_Rsingle)
        Me.Ribbon_SLP_Draw.Controls.Add(Me.TOG_SLOPE_RADIUS_2P)
        Me.Ribbon_SLP_Draw.Controls.Add(Me.TOG_SLOPE_RECT)
        Me.Ribbon_SLP_Draw.Controls.Add(Me.Separator40)
        Me.Ribbon_SLP_Draw.Controls.Add(Me.TOG_Slope_PickCenter)
        Me.Ribbon_SLP_Draw.Controls.Add(Me.TOG_SlopeDrawBlockPTS)
        Me.Ribbon_SLP_Draw.Controls.Add(Me.TOG_DrawUserSlope)
        Me.Ribbon_SLP_Draw.Controls.Add(Me.BTN_CustomLayers)
        Me.Ribbon_SLP_Draw.Id = "Ribbon_SLP_Draw"
        Me.Ribbon_SLP_Draw.Location = New System.Drawing.Point(301, 2)
        Me.Ribbon_SLP_Draw.Name = "Ribbon_SLP_Draw"
        Me.Ribbon_SLP_Draw.Size = New System.Drawing.Size(324, 112)
        Me.Ribbon_SLP_Draw.TabIndex = 1
        Me.Ribbon_SLP_Draw.Text = "Draw"
        '
        'TOG_SLOPE_Rsingle
        '
        Me.TOG_SLOPE_Rsingle.Id = "TOG_SLOPE_Rsingle"
        Me.TOG_SLOPE_Rsingle.Location = New System.Drawing.Point(4, 4)
        Me.TOG_SLOPE_Rsingle.Name = "TOG_SLOPE_Rsingle"
        Me.TOG_SLOPE_Rsingle.Size = New System.Drawing.Size(57, 22)
        Me.TOG_SLOPE_Rsingle.TabIndex = 0
        Me.TOG_SLOPE_Rsingle.Text = "Radius"
        '
        'TOG_SLOPE_RADIUS_2P
        '
        Me.TOG_SLOPE_RADIUS_2P.Id = "TOG_SLOPE_RADIUS_2P"
        Me.TOG_SLOPE_RADIUS_2P.Location = New System.Drawing.Point(4, 28)
        Me.TOG_SLOPE_RADIUS_2P.Name = "TOG_SLOPE_RADIUS_2P"
        Me.TOG_SLOPE_RADIUS_2P.Size = New System.Drawing.Size(100, 22)
        Me.TOG_SLOPE_RADIUS_2P.TabIndex = 1
        Me.TOG_SLOPE_RADIUS_2P.Text = "Radius Points"
        '
        'TOG_SLOPE_RECT
        '
        Me.TOG_SLOPE_RECT.Id = "TOG_SLOPE_RECT"
        Me.TOG_SLOPE_RECT.Location = New System.Drawing.Point(4, 52)
        Me.TOG_SLOPE_RECT.Name = "TOG_SLOPE_RECT"
        Me.TOG_SLOPE_RECT.Size = New System.Drawing.Size(88, 22)
        Me.TOG_SLOPE_RECT.TabIndex = 2
        Me.TOG_SLOPE_RECT.Text = "Center Grid"
        '
        'Separator40
        '
        Me.Separator40.Id = "Separator40"
        Me.Separator40.Location = New System.Drawing.Point(106, 4)
        Me.Separator40.Name = "Separator40"
        Me.Separator40.Size = New System.Drawing.Size(6, 70)
        Me.Separator40.TabIndex = 3
        '
        'TOG_Slope_PickCenter
        '
        Me.TOG_Slope_PickCenter.Id = "TOG_Slope_PickCenter"
        Me.TOG_Slope_PickCenter.Location = New System.Drawing.Point(114, 4)
        Me.TOG_Slope_PickCenter.Name = "TOG_Slope_PickCenter"
        Me.TOG_Slope_PickCenter.Size = New System.Drawing.Size(88, 22)
        Me.TOG_Slope_PickCenter.TabIndex = 4
        Me.TOG_Slope_PickCenter.Text = "Pick Center"
        '
        'TOG_SlopeDrawBlockPTS
        '
        Me.TOG_SlopeDrawBlockPTS.Id = "TOG_SlopeDrawBlockPTS"
        Me.TOG_SlopeDrawBlockPTS.Location = New System.Drawing.Point(114, 28)
        Me.TOG_SlopeDrawBlockPTS.Name = "TOG_SlopeDrawBlockPTS"
        Me.TOG_SlopeDrawBlockPTS.Size = New System.Drawing.Size(94, 22)
        Me.TOG_SlopeDrawBlockPTS.TabIndex = 5
        Me.TOG_SlopeDrawBlockPTS.Text = "Block Points"
        '
        'TOG_DrawUserSlope
        '
        Me.TOG_DrawUserSlope.Id = "TOG_DrawUserSlope"
        Me.TOG_DrawUserSlope.Location = New System.Drawing.Point(114, 52)
        Me.TOG_DrawUserSlope.Name = "TOG_DrawUserSlope"
        Me.TOG_DrawUserSlope.Size = New System.Drawing.Size(94, 22)
        Me.TOG_DrawUserSlope.TabIndex = 6
        Me.TOG_DrawUserSlope.Text = "User Surface"
        '
        'BTN_CustomLayers
        '
        Me.BTN_CustomLayers.Id = "BTN_CustomLayers"
        Me.BTN_CustomLayers.Location = New System.Drawing.Point(210, 4)
        Me.BTN_CustomLayers.Name = "BTN_CustomLayers"
        Me.BTN_CustomLayers.Size = New System.Drawing.Size(108, 22)
        Me.BTN_CustomLayers.TabIndex = 7
        Me.BTN_CustomLayers.Text = "Custom Layers"
        Me.BTN_CustomLayers.Popup = Me.PopupMenu37
        '
        'Ribbon_SlopeCode
        '
        Me.Ribbon_SlopeCode.Controls.Add(Me.Panel11)
        Me.Ribbon_SlopeCode.Controls.Add(Me.Separator7)
        Me.Ribbon_SlopeCode.Id = "Ribbon_SlopeCode"
        Me.Ribbon_SlopeCode.Location = New System.Drawing.Point(628, 2)
        Me.Ribbon_SlopeCode.Name = "Ribbon_SlopeCode"
        Me.Ribbon_SlopeCode.Size = New System.Drawing.Size(275, 112)
        Me.Ribbon_SlopeCode.TabIndex = 2
        Me.Ribbon_SlopeCode.Text = "Slope Code"
        '
        'Panel11
        '
        Me.Panel11.Controls.Add(Me.LAB_SlopeCode)
        Me.Panel11.Controls.Add(Me.ButtonGroup12)
        Me.Panel11.Controls.Add(Me.BTN_SelectSlopeCode)
        Me.Panel11.Id = "Panel11"
        Me.Panel11.Location = New System.Drawing.Point(4, 4)
        Me.Panel11.Name = "Panel11"
        Me.Panel11.Size = New System.Drawing.Size(257, 50)
        Me.Panel11.TabIndex = 0
        Me.Panel11.UseVisualThemeForBackground = True
        '
        'LAB_SlopeCode
        '
        Me.LAB_SlopeCode.Id = "LAB_SlopeCode"
        Me.LAB_SlopeCode.Location = New System.Drawing.Point(1, 1)
        Me.LAB_SlopeCode.Name = "LAB_SlopeCode"
        Me.LAB_SlopeCode.Size = New System.Drawing.Size(172, 20)
        Me.LAB_SlopeCode.TabIndex = 0
        Me.LAB_SlopeCode.Tag = "Approach: "
        Me.LAB_SlopeCode.Text = "Approach: "
        '
        'ButtonGroup12
        '
        Me.ButtonGroup12.Controls.Add(Me.CHK_UseSlopeCode)
        Me.ButtonGroup12.Controls.Add(Me.Label12)
        Me.ButtonGroup12.Id = "ButtonGroup12"
        Me.ButtonGroup12.Location = New System.Drawing.Point(175, 1)
        Me.ButtonGroup12.Name = "ButtonGroup12"
        Me.ButtonGroup12.Size = New System.Drawing.Size(79, 22)
        Me.ButtonGroup12.TabIndex = 1
        '
        'CHK_UseSlopeCode
        '
        Me.CHK_UseSlopeCode.Id = "CHK_UseSlopeCode"
        Me.CHK_UseSlopeCode.Location = New System.Drawing.Point(1, 1)
        Me.CHK_UseSlopeCode.Name = "CHK_UseSlopeCode"
        Me.CHK_UseSlopeCode.Size = New System.Drawing.Size(18, 20)
        Me.CHK_UseSlopeCode.TabIndex = 0
        Me.CHK_UseSlopeCode.Text = ""
        '
        'Label12
        '
        Me.Label12.Id = "Label12"
        Me.Label12.Location = New System.Drawing.Point(19, 1)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(59, 20)
        Me.Label12.TabIndex = 1
        Me.Label12.Text = "Use Code"
        '
        'BTN_SelectSlopeCode
        '
        Me.BTN_SelectSlopeCode.Id = "BTN_SelectSlopeCode"
        Me.BTN_SelectSlopeCode.Location = New System.Drawing.Point(1, 25)
        Me.BTN_SelectSlopeCode.Name = "BTN_SelectSlopeCode"
        Me.BTN_SelectSlopeCode.Size = New System.Drawing.Size(88, 22)
        Me.BTN_SelectSlopeCode.TabIndex = 2
        Me.BTN_SelectSlopeCode.Text = "Select Code"
        '
        'Separator7
        '
        Me.Separator7.Id = "Separator7"
        Me.Separator7.Location = New System.Drawing.Point(263, 4)
        Me.Separator7.Name = "Separator7"
        Me.Separator7.Size = New System.Drawing.Size(6, 70)
        Me.Separator7.TabIndex = 1
        '
        'RibbonGroup21
        '
        Me.RibbonGroup21.Controls.Add(Me.btnAddNail)
        Me.RibbonGroup21.Controls.Add(Me.btnAddNailGroup)
        Me.RibbonGroup21.Controls.Add(Me.Separator68)
        Me.RibbonGroup21.Controls.Add(Me.BTN_TableSoilNails)
        Me.RibbonGroup21.Controls.Add(Me.Separator47)
        Me.RibbonGroup21.Controls.Add(Me.BTN_RepositionNails)
        Me.RibbonGroup21.Controls.Add(Me.Separator48)
        Me.RibbonGroup21.Controls.Add(Me.BTN_NailsActivate)
        Me.RibbonGroup21.Controls.Add(Me.BTN_NailsDeactivate)
        Me.RibbonGroup21.Controls.Add(Me.Separator49)
        Me.RibbonGroup21.Controls.Add(Me.BTN_NailsErase)
        Me.RibbonGroup21.Controls.Add(Me.Separator50)
        Me.RibbonGroup21.Controls.Add(Me.ButtonGroupSlopeNailsQ)
        Me.RibbonGroup21.Id = "RibbonGroup21"
        Me.RibbonGroup21.Location = New System.Drawing.Point(906, 2)
        Me.RibbonGroup21.Name = "RibbonGroup21"
        Me.RibbonGroup21.Size = New System.Drawing.Size(551, 112)
        Me.RibbonGroup21.TabIndex = 3
        Me.RibbonGroup21.Text = "Soil Nails"
        '
        'btnAddNail
        '
        Me.btnAddNail.Id = "btnAddNail"
        Me.btnAddNail.Location = New System.Drawing.Point(4, 4)
        Me.btnAddNail.Name = "btnAddNail"
        Me.btnAddNail.Size = New System.Drawing.Size(75, 22)
        Me.btnAddNail.TabIndex = 0
        Me.btnAddNail.Text = "Soil Nail"
        '
        'btnAddNailGroup
        '
        Me.btnAddNailGroup.Id = "btnAddNailGroup"
        Me.btnAddNailGroup.Location = New System.Drawing.Point(4, 28)
        Me.btnAddNailGroup.Name = "btnAddNailGroup"
        Me.btnAddNailGroup.Size = New System.Drawing.Size(82, 22)
        Me.btnAddNailGroup.TabIndex = 1
        Me.btnAddNailGroup.Text = "Nail Group"
        '
        'Separator68
        '
        Me.Separator68.Id = "Separator68"
        Me.Separator68.Location = New System.Drawing.Point(88, 4)
        Me.Separator68.Name = "Separator68"
        Me.Separator68.Size = New System.Drawing.Size(6, 70)
        Me.Separator68.TabIndex = 2
        '
        'BTN_TableSoilNails
        '
        Me.BTN_TableSoilNails.Id = "BTN_TableSoilNails"
        Me.BTN_TableSoilNails.Location = New System.Drawing.Point(96, 4)
        Me.BTN_TableSoilNails.Name = "BTN_TableSoilNails"
        Me.BTN_TableSoilNails.Size = New System.Drawing.Size(96, 22)
        Me.BTN_TableSoilNails.TabIndex = 3
        Me.BTN_TableSoilNails.Text = "Nails Table"
        Me.BTN_TableSoilNails.Popup = Me.PopupMenu39
        '
        'Separator47
        '
        Me.Separator47.Id = "Separator47"
        Me.Separator47.Location = New System.Drawing.Point(194, 4)
        Me.Separator47.Name = "Separator47"
        Me.Separator47.Size = New System.Drawing.Size(6, 70)
        Me.Separator47.TabIndex = 4
        '
        'BTN_RepositionNails
        '
        Me.BTN_RepositionNails.Id = "BTN_RepositionNails"
        Me.BTN_RepositionNails.Location = New System.Drawing.Point(202, 4)
        Me.BTN_RepositionNails.Name = "BTN_RepositionNails"
        Me.BTN_RepositionNails.Size = New System.Drawing.Size(82, 22)
        Me.BTN_RepositionNails.TabIndex = 5
        Me.BTN_RepositionNails.Text = "Reposition"
        '
        'Separator48
        '
        Me.Separator48.Id = "Separator48"
        Me.Separator48.Location = New System.Drawing.Point(286, 4)
        Me.Separator48.Name = "Separator48"
        Me.Separator48.Size = New System.Drawing.Size(6, 70)
        Me.Separator48.TabIndex = 6
        '
        'BTN_NailsActivate
        '
        Me.BTN_NailsActivate.Id = "BTN_NailsActivate"
        Me.BTN_NailsActivate.Location = New System.Drawing.Point(294, 4)
        Me.BTN_NailsActivate.Name = "BTN_NailsActivate"
        Me.BTN_NailsActivate.Size = New System.Drawing.Size(69, 22)
        Me.BTN_NailsActivate.TabIndex = 7
        Me.BTN_NailsActivate.Text = "Activate"
        '
        'BTN_NailsDeactivate
        '
        Me.BTN_NailsDeactivate.Id = "BTN_NailsDeactivate"
        Me.BTN_NailsDeactivate.Location = New System.Drawing.Point(294, 28)
        Me.BTN_NailsDeactivate.Name = "BTN_NailsDeactivate"
        Me.BTN_NailsDeactivate.Size = New System.Drawing.Size(82, 22)
        Me.BTN_NailsDeactivate.TabIndex = 8
        Me.BTN_NailsDeactivate.Text = "Deactivate"
        '
        'Separator49
        '
        Me.Separator49.Id = "Separator49"
        Me.Separator49.Location = New System.Drawing.Point(378, 4)
        Me.Separator49.Name = "Separator49"
        Me.Separator49.Size = New System.Drawing.Size(6, 70)
        Me.Separator49.TabIndex = 9
        '
        'BTN_NailsErase
        '
        Me.BTN_NailsErase.Id = "BTN_NailsErase"
        Me.BTN_NailsErase.Location = New System.Drawing.Point(386, 4)
        Me.BTN_NailsErase.Name = "BTN_NailsErase"
        Me.BTN_NailsErase.Size = New System.Drawing.Size(51, 22)
        Me.BTN_NailsErase.TabIndex = 10
        Me.BTN_NailsErase.Text = "Erase"
        '
        'Separator50
        '
        Me.Separator50.Id = "Separator50"
        Me.Separator50.Location = New System.Drawing.Point(439, 4)
        Me.Separator50.Name = "Separator50"
        Me.Separator50.Size = New System.Drawing.Size(6, 70)
        Me.Separator50.TabIndex = 11
        '
        'ButtonGroupSlopeNailsQ
        '
        Me.ButtonGroupSlopeNailsQ.Controls.Add(Me.CHK_SoilNailTestQskin)
        Me.ButtonGroupSlopeNailsQ.Controls.Add(Me.LAB_SoilNailTestQskin)
        Me.ButtonGroupSlopeNailsQ.Id = "ButtonGroupSlopeNailsQ"
        Me.ButtonGroupSlopeNailsQ.Location = New System.Drawing.Point(447, 4)
        Me.ButtonGroupSlopeNailsQ.Name = "ButtonGroupSlopeNailsQ"
        Me.ButtonGroupSlopeNailsQ.Size = New System.Drawing.Size(98, 22)
        Me.ButtonGroupSlopeNailsQ.TabIndex = 12
        '
        'CHK_SoilNailTestQskin
        '
        Me.CHK_SoilNailTestQskin.Id = "CHK_SoilNailTestQskin"
        Me.CHK_SoilNailTestQskin.Location = New System.Drawing.Point(1, 1)
        Me.CHK_SoilNailTestQskin.Name = "CHK_SoilNailTestQskin"
        Me.CHK_SoilNailTestQskin.Size = New System.Drawing.Size(18, 20)
        Me.CHK_SoilNailTestQskin.TabIndex = 0
        Me.CHK_SoilNailTestQskin.Text = ""
        '
        'LAB_SoilNailTestQskin
        '
        Me.LAB_SoilNailTestQskin.Id = "LAB_SoilNailTestQskin"
        Me.LAB_SoilNailTestQskin.Location = New System.Drawing.Point(19, 1)
        Me.LAB_SoilNailTestQskin.Name = "LAB_SoilNailTestQskin"
        Me.LAB_SoilNailTestQskin.Size = New System.Drawing.Size(78, 20)
        Me.LAB_SoilNailTestQskin.TabIndex = 1
        Me.LAB_SoilNailTestQskin.Text = "Qskin Tests"
        '
        'RibbonGroup20
        '
        Me.RibbonGroup20.Controls.Add(Me.TOG_SLOPE_CHAR_0)
        Me.RibbonGroup20.Controls.Add(Me.TOG_SLOPE_CHAR_1)
        Me.RibbonGroup20.Controls.Add(Me.TOG_SLOPE_CHAR_2)
        Me.RibbonGroup20.Controls.Add(Me.Separator_SlopeType)
        Me.RibbonGroup20.Controls.Add(Me.TOG_SLOPE_CHAR_3)
        Me.RibbonGroup20.Controls.Add(Me.TOG_SLOPE_CHAR_4)
        Me.RibbonGroup20.Controls.Add(Me.TOG_SLOPE_CHAR_5)
        Me.RibbonGroup20.Id = "RibbonGroup20"
        Me.RibbonGroup20.Location = New System.Drawing.Point(1460, 2)
        Me.RibbonGroup20.Name = "RibbonGroup20"
        Me.RibbonGroup20.Size = New System.Drawing.Size(134, 112)
        Me.RibbonGroup20.TabIndex = 4
        Me.RibbonGroup20.Text = "Slope Type"
        '
        'TOG_SLOPE_CHAR_0
        '
        Me.TOG_SLOPE_CHAR_0.Id = "TOG_SLOPE_CHAR_0"
        Me.TOG_SLOPE_CHAR_0.Location = New System.Drawing.Point(4, 4)
        Me.TOG_SLOPE_CHAR_0.Name = "TOG_SLOPE_CHAR_0"
        Me.TOG_SLOPE_CHAR_0.RadioGroupName = "SlopeChar"
        Me.TOG_SLOPE_CHAR_0.Size = New System.Drawing.Size(57, 22)
        Me.TOG_SLOPE_CHAR_0.TabIndex = 0
        Me.TOG_SLOPE_CHAR_0.Text = "Type 0"
        '
        'TOG_SLOPE_CHAR_1
        '
        Me.TOG_SLOPE_CHAR_1.Id = "TOG_SLOPE_CHAR_1"
        Me.TOG_SLOPE_CHAR_1.Location = New System.Drawing.Point(4, 28)
        Me.TOG_SLOPE_CHAR_1.Name = "TOG_SLOPE_CHAR_1"
        Me.TOG_SLOPE_CHAR_1.RadioGroupName = "SlopeChar"
        Me.TOG_SLOPE_CHAR_1.Size = New System.Drawing.Size(57, 22)
        Me.TOG_SLOPE_CHAR_1.TabIndex = 1
        Me.TOG_SLOPE_CHAR_1.Text = "Type 1"
        '
        'TOG_SLOPE_CHAR_2
        '
        Me.TOG_SLOPE_CHAR_2.Id = "TOG_SLOPE_CHAR_2"
        Me.TOG_SLOPE_CHAR_2.Location = New System.Drawing.Point(4, 52)
        Me.TOG_SLOPE_CHAR_2.Name = "TOG_SLOPE_CHAR_2"
        Me.TOG_SLOPE_CHAR_2.RadioGroupName = "SlopeChar"
        Me.TOG_SLOPE_CHAR_2.Size = New System.Drawing.Size(57, 22)
        Me.TOG_SLOPE_CHAR_2.TabIndex = 2
        Me.TOG_SLOPE_CHAR_2.Text = "Type 2"
        '
        'Separator_SlopeType
        '
        Me.Separator_SlopeType.Id = "Separator_SlopeType"
        Me.Separator_SlopeType.Location = New System.Drawing.Point(63, 4)
        Me.Separator_SlopeType.Name = "Separator_SlopeType"
        Me.Separator_SlopeType.Size = New System.Drawing.Size(6, 70)
        Me.Separator_SlopeType.TabIndex = 3
        '
        'TOG_SLOPE_CHAR_3
        '
        Me.TOG_SLOPE_CHAR_3.Id = "TOG_SLOPE_CHAR_3"
        Me.TOG_SLOPE_CHAR_3.Location = New System.Drawing.Point(71, 4)
        Me.TOG_SLOPE_CHAR_3.Name = "TOG_SLOPE_CHAR_3"
        Me.TOG_SLOPE_CHAR_3.RadioGroupName = "SlopeChar"
        Me.TOG_SLOPE_CHAR_3.Size = New System.Drawing.Size(57, 22)
        Me.TOG_SLOPE_CHAR_3.TabIndex = 4
        Me.TOG_SLOPE_CHAR_3.Text = "Type 3"
        '
        'TOG_SLOPE_CHAR_4
        '
        Me.TOG_SLOPE_CHAR_4.Id = "TOG_SLOPE_CHAR_4"
        Me.TOG_SLOPE_CHAR_4.Location = New System.Drawing.Point(71, 28)
        Me.TOG_SLOPE_CHAR_4.Name = "TOG_SLOPE_CHAR_4"
        Me.TOG_SLOPE_CHAR_4.RadioGroupName = "SlopeChar"
        Me.TOG_SLOPE_CHAR_4.Size = New System.Drawing.Size(57, 22)
        Me.TOG_SLOPE_CHAR_4.TabIndex = 5
        Me.TOG_SLOPE_CHAR_4.Text = "Type 4"
        '
        'TOG_SLOPE_CHAR_5
        '
        Me.TOG_SLOPE_CHAR_5.Id = "TOG_SLOPE_CHAR_5"
        Me.TOG_SLOPE_CHAR_5.Location = New System.Drawing.Point(71, 52)
        Me.TOG_SLOPE_CHAR_5.Name = "TOG_SLOPE_CHAR_5"
        Me.TOG_SLOPE_CHAR_5.RadioGroupName = "SlopeChar"
        Me.TOG_SLOPE_CHAR_5.Size = New System.Drawing.Size(57, 22)
        Me.TOG_SLOPE_CHAR_5.TabIndex = 6
        Me.TOG_SLOPE_CHAR_5.Text = "Type 5"
        '
        'RibbonGroup22
        '
        Me.RibbonGroup22.Controls.Add(Me.RBTN_SlopeShowALL)
        Me.RibbonGroup22.Controls.Add(Me.DRP_SlopeOther)
        Me.RibbonGroup22.Id = "RibbonGroup22"
        Me.RibbonGroup22.Location = New System.Drawing.Point(1597, 2)
        Me.RibbonGroup22.Name = "RibbonGroup22"
        Me.RibbonGroup22.Size = New System.Drawing.Size(208, 112)
        Me.RibbonGroup22.TabIndex = 5
        Me.RibbonGroup22.Text = "Display"
        '
        'RBTN_SlopeShowALL
        '
        Me.RBTN_SlopeShowALL.Id = "RBTN_SlopeShowALL"
        Me.RBTN_SlopeShowALL.Location = New System.Drawing.Point(4, 4)
        Me.RBTN_SlopeShowALL.Name = "RBTN_SlopeShowALL"
        Me.RBTN_SlopeShowALL.Size = New System.Drawing.Size(125, 72)
        Me.RBTN_SlopeShowALL.TabIndex = 0
        Me.RBTN_SlopeShowALL.Text = "Show All Surfaces"
        '
        'DRP_SlopeOther
        '
        Me.DRP_SlopeOther.Id = "DRP_SlopeOther"
        Me.DRP_SlopeOther.Location = New System.Drawing.Point(131, 4)
        Me.DRP_SlopeOther.Name = "DRP_SlopeOther"
        Me.DRP_SlopeOther.Size = New System.Drawing.Size(71, 72)
        Me.DRP_SlopeOther.TabIndex = 1
        Me.DRP_SlopeOther.Text = "Display"
        Me.DRP_SlopeOther.Popup = Me.PopupMenu38
        '
        'Ribbon_SlopeCalculate
        '
        Me.Ribbon_SlopeCalculate.Controls.Add(Me.BTN_SlopeCalculate)
        Me.Ribbon_SlopeCalculate.Controls.Add(Me.Separator52)
        Me.Ribbon_SlopeCalculate.Id = "Ribbon_SlopeCalculate"
        Me.Ribbon_SlopeCalculate.Location = New System.Drawing.Point(1808, 2)
        Me.Ribbon_SlopeCalculate.Name = "Ribbon_SlopeCalculate"
        Me.Ribbon_SlopeCalculate.Size = New System.Drawing.Size(131, 112)
        Me.Ribbon_SlopeCalculate.TabIndex = 6
        Me.Ribbon_SlopeCalculate.Text = "Calculate"
        '
        'BTN_SlopeCalculate
        '
        Me.BTN_SlopeCalculate.Id = "BTN_SlopeCalculate"
        Me.BTN_SlopeCalculate.Location = New System.Drawing.Point(4, 4)
        Me.BTN_SlopeCalculate.Name = "BTN_SlopeCalculate"
        Me.BTN_SlopeCalculate.Size = New System.Drawing.Size(113, 72)
        Me.BTN_SlopeCalculate.TabIndex = 0
        Me.BTN_SlopeCalculate.Text = "Calculate Slope"
        '
        'Separator52
        '
        Me.Separator52.Id = "Separator52"
        Me.Separator52.Location = New System.Drawing.Point(119, 4)
        Me.Separator52.Name = "Separator52"
        Me.Separator52.Size = New System.Drawing.Size(6, 70)
        Me.Separator52.TabIndex = 1
        '
        'RibbonTabPageMSE
        '
        Me.RibbonTabPageMSE.Controls.Add(Me.RibbonGroup25)
        Me.RibbonTabPageMSE.Controls.Add(Me.RibbonGroupMSE)
        Me.RibbonTabPageMSE.Id = "RibbonTabPageMSE"
        Me.RibbonTabPageMSE.Name = "RibbonTabPageMSE"
        Me.RibbonTabPageMSE.TabIndex = 10
        Me.RibbonTabPageMSE.Text = "MSE / Reinforcement"
        '
        'RibbonGroup25
        '
        Me.RibbonGroup25.Controls.Add(Me.SPLT_SoilReinforcement)
        Me.RibbonGroup25.Controls.Add(Me.TOG_Draw_SoilReinforcement)
        Me.RibbonGroup25.Controls.Add(Me.TOG_DrawSoilReinforcementGroup)
        Me.RibbonGroup25.Controls.Add(Me.btnDrawSoilNailFace)
        Me.RibbonGroup25.Controls.Add(Me.SplitButton1)
        Me.RibbonGroup25.Id = "RibbonGroup25"
        Me.RibbonGroup25.Location = New System.Drawing.Point(3, 2)
        Me.RibbonGroup25.Name = "RibbonGroup25"
        Me.RibbonGroup25.Size = New System.Drawing.Size(224, 112)
        Me.RibbonGroup25.TabIndex = 0
        Me.RibbonGroup25.Text = "Soil Reinforcement"
        '
        'SPLT_SoilReinforcement
        '
        Me.SPLT_SoilReinforcement.Id = "SPLT_SoilReinforcement"
        Me.SPLT_SoilReinforcement.Location = New System.Drawing.Point(4, 4)
        Me.SPLT_SoilReinforcement.Name = "SPLT_SoilReinforcement"
        Me.SPLT_SoilReinforcement.Size = New System.Drawing.Size(108, 22)
        Me.SPLT_SoilReinforcement.TabIndex = 0
        Me.SPLT_SoilReinforcement.Text = "Reinforcement"
        Me.SPLT_SoilReinforcement.Popup = Me.PopupMenu46
        '
        'TOG_Draw_SoilReinforcement
        '
        Me.TOG_Draw_SoilReinforcement.Id = "TOG_Draw_SoilReinforcement"
        Me.TOG_Draw_SoilReinforcement.Location = New System.Drawing.Point(4, 28)
        Me.TOG_Draw_SoilReinforcement.Name = "TOG_Draw_SoilReinforcement"
        Me.TOG_Draw_SoilReinforcement.Size = New System.Drawing.Size(131, 22)
        Me.TOG_Draw_SoilReinforcement.TabIndex = 1
        Me.TOG_Draw_SoilReinforcement.Text = "Draw Reinforcement"
        '
        'TOG_DrawSoilReinforcementGroup
        '
        Me.TOG_DrawSoilReinforcementGroup.Id = "TOG_DrawSoilReinforcementGroup"
        Me.TOG_DrawSoilReinforcementGroup.Location = New System.Drawing.Point(4, 52)
        Me.TOG_DrawSoilReinforcementGroup.Name = "TOG_DrawSoilReinforcementGroup"
        Me.TOG_DrawSoilReinforcementGroup.Size = New System.Drawing.Size(137, 22)
        Me.TOG_DrawSoilReinforcementGroup.TabIndex = 2
        Me.TOG_DrawSoilReinforcementGroup.Text = "Reinforcement Group"
        '
        'btnDrawSoilNailFace
        '
        Me.btnDrawSoilNailFace.Id = "btnDrawSoilNailFace"
        Me.btnDrawSoilNailFace.Location = New System.Drawing.Point(143, 4)
        Me.btnDrawSoilNailFace.Name = "btnDrawSoilNailFace"
        Me.btnDrawSoilNailFace.Size = New System.Drawing.Size(75, 22)
        Me.btnDrawSoilNailFace.TabIndex = 3
        Me.btnDrawSoilNailFace.Text = "Nail Face"
        '
        'SplitButton1
        '
        Me.SplitButton1.Id = "SplitButton1"
        Me.SplitButton1.Location = New System.Drawing.Point(143, 28)
        Me.SplitButton1.Name = "SplitButton1"
        Me.SplitButton1.Size = New System.Drawing.Size(71, 22)
        Me.SplitButton1.TabIndex = 4
        Me.SplitButton1.Text = "Options"
        Me.SplitButton1.Popup = Me.PopupMenu47
        '
        'RibbonGroupMSE
        '
        Me.RibbonGroupMSE.Controls.Add(Me.Tog_AddMSE)
        Me.RibbonGroupMSE.Controls.Add(Me.SPLT_MSE_Options)
        Me.RibbonGroupMSE.Id = "RibbonGroupMSE"
        Me.RibbonGroupMSE.Location = New System.Drawing.Point(230, 2)
        Me.RibbonGroupMSE.Name = "RibbonGroupMSE"
        Me.RibbonGroupMSE.Size = New System.Drawing.Size(177, 112)
        Me.RibbonGroupMSE.TabIndex = 1
        Me.RibbonGroupMSE.Text = "MSE Walls"
        '
        'Tog_AddMSE
        '
        Me.Tog_AddMSE.Id = "Tog_AddMSE"
        Me.Tog_AddMSE.Location = New System.Drawing.Point(4, 4)
        Me.Tog_AddMSE.Name = "Tog_AddMSE"
        Me.Tog_AddMSE.Size = New System.Drawing.Size(69, 72)
        Me.Tog_AddMSE.TabIndex = 0
        Me.Tog_AddMSE.Text = "MSE Wall"
        '
        'SPLT_MSE_Options
        '
        Me.SPLT_MSE_Options.Id = "SPLT_MSE_Options"
        Me.SPLT_MSE_Options.Location = New System.Drawing.Point(75, 4)
        Me.SPLT_MSE_Options.Name = "SPLT_MSE_Options"
        Me.SPLT_MSE_Options.Size = New System.Drawing.Size(96, 72)
        Me.SPLT_MSE_Options.TabIndex = 1
        Me.SPLT_MSE_Options.Text = "MSE Options"
        Me.SPLT_MSE_Options.Popup = Me.PopupMenu48
        '
        'RibbonTabPage8
        '
        Me.RibbonTabPage8.Controls.Add(Me.RibbonGroup_Results_Stability)
        Me.RibbonTabPage8.Controls.Add(Me.RBTN_Results_Moment)
        Me.RibbonTabPage8.Controls.Add(Me.RibbonGroup36)
        Me.RibbonTabPage8.Controls.Add(Me.RibbonGroup_Results_SoilMass)
        Me.RibbonTabPage8.Controls.Add(Me.RibbonGroup38)
        Me.RibbonTabPage8.Controls.Add(Me.RibbonGroupPanel46)
        Me.RibbonTabPage8.Controls.Add(Me.RibbonGroup3)
        Me.RibbonTabPage8.Controls.Add(Me.RibbonGroup_resultsTrench)
        Me.RibbonTabPage8.Controls.Add(Me.RibbonGroupDiagrams)
        Me.RibbonTabPage8.Id = "RibbonTabPage8"
        Me.RibbonTabPage8.Name = "RibbonTabPage8"
        Me.RibbonTabPage8.TabIndex = 11
        Me.RibbonTabPage8.Text = "Results"
        '
        'RibbonGroup_Results_Stability
        '
        Me.RibbonGroup_Results_Stability.Controls.Add(Me.RBTN_Results_WallFS)
        Me.RibbonGroup_Results_Stability.Controls.Add(Me.RBTN_Results_Global)
        Me.RibbonGroup_Results_Stability.Controls.Add(Me.RBTN_Results_GlobalContours)
        Me.RibbonGroup_Results_Stability.Controls.Add(Me.RBTN_Results_GlobalSlices)
        Me.RibbonGroup_Results_Stability.Controls.Add(Me.RBTN_Results_GlobalEnv)
        Me.RibbonGroup_Results_Stability.Id = "RibbonGroup_Results_Stability"
        Me.RibbonGroup_Results_Stability.Location = New System.Drawing.Point(3, 2)
        Me.RibbonGroup_Results_Stability.Name = "RibbonGroup_Results_Stability"
        Me.RibbonGroup_Results_Stability.Size = New System.Drawing.Size(213, 112)
        Me.RibbonGroup_Results_Stability.TabIndex = 0
        Me.RibbonGroup_Results_Stability.Text = "Stability"
        '
        'RBTN_Results_WallFS
        '
        Me.RBTN_Results_WallFS.Id = "RBTN_Results_WallFS"
        Me.RBTN_Results_WallFS.Location = New System.Drawing.Point(4, 4)
        Me.RBTN_Results_WallFS.Name = "RBTN_Results_WallFS"
        Me.RBTN_Results_WallFS.Size = New System.Drawing.Size(63, 22)
        Me.RBTN_Results_WallFS.TabIndex = 0
        Me.RBTN_Results_WallFS.Text = "Wall FS"
        '
        'RBTN_Results_Global
        '
        Me.RBTN_Results_Global.Id = "RBTN_Results_Global"
        Me.RBTN_Results_Global.Location = New System.Drawing.Point(4, 28)
        Me.RBTN_Results_Global.Name = "RBTN_Results_Global"
        Me.RBTN_Results_Global.Size = New System.Drawing.Size(57, 22)
        Me.RBTN_Results_Global.TabIndex = 1
        Me.RBTN_Results_Global.Text = "Global"
        '
        'RBTN_Results_GlobalContours
        '
        Me.RBTN_Results_GlobalContours.Id = "RBTN_Results_GlobalContours"
        Me.RBTN_Results_GlobalContours.Location = New System.Drawing.Point(4, 52)
        Me.RBTN_Results_GlobalContours.Name = "RBTN_Results_GlobalContours"
        Me.RBTN_Results_GlobalContours.Size = New System.Drawing.Size(88, 22)
        Me.RBTN_Results_GlobalContours.TabIndex = 2
        Me.RBTN_Results_GlobalContours.Text = "FS Contours"
        '
        'RBTN_Results_GlobalSlices
        '
        Me.RBTN_Results_GlobalSlices.Id = "RBTN_Results_GlobalSlices"
        Me.RBTN_Results_GlobalSlices.Location = New System.Drawing.Point(94, 4)
        Me.RBTN_Results_GlobalSlices.Name = "RBTN_Results_GlobalSlices"
        Me.RBTN_Results_GlobalSlices.Size = New System.Drawing.Size(57, 22)
        Me.RBTN_Results_GlobalSlices.TabIndex = 3
        Me.RBTN_Results_GlobalSlices.Text = "Slices"
        '
        'RBTN_Results_GlobalEnv
        '
        Me.RBTN_Results_GlobalEnv.Id = "RBTN_Results_GlobalEnv"
        Me.RBTN_Results_GlobalEnv.Location = New System.Drawing.Point(94, 28)
        Me.RBTN_Results_GlobalEnv.Name = "RBTN_Results_GlobalEnv"
        Me.RBTN_Results_GlobalEnv.Size = New System.Drawing.Size(113, 22)
        Me.RBTN_Results_GlobalEnv.TabIndex = 4
        Me.RBTN_Results_GlobalEnv.Text = "Global Envelope"
        '
        'RBTN_Results_Moment
        '
        Me.RBTN_Results_Moment.Controls.Add(Me.RBTN_Results_WallM)
        Me.RBTN_Results_Moment.Controls.Add(Me.RBTN_Results_Shear)
        Me.RBTN_Results_Moment.Controls.Add(Me.RBTN_Results_Displacement)
        Me.RBTN_Results_Moment.Controls.Add(Me.RBTN_Results_SupportR)
        Me.RBTN_Results_Moment.Controls.Add(Me.RBTN_Results_Axial)
        Me.RBTN_Results_Moment.Controls.Add(Me.RBTN_Results_STR)
        Me.RBTN_Results_Moment.Id = "RBTN_Results_Moment"
        Me.RBTN_Results_Moment.Location = New System.Drawing.Point(219, 2)
        Me.RBTN_Results_Moment.Name = "RBTN_Results_Moment"
        Me.RBTN_Results_Moment.Size = New System.Drawing.Size(231, 112)
        Me.RBTN_Results_Moment.TabIndex = 1
        Me.RBTN_Results_Moment.Text = "Wall"
        '
        'RBTN_Results_WallM
        '
        Me.RBTN_Results_WallM.Id = "RBTN_Results_WallM"
        Me.RBTN_Results_WallM.Location = New System.Drawing.Point(4, 4)
        Me.RBTN_Results_WallM.Name = "RBTN_Results_WallM"
        Me.RBTN_Results_WallM.Size = New System.Drawing.Size(57, 22)
        Me.RBTN_Results_WallM.TabIndex = 0
        Me.RBTN_Results_WallM.Text = "Moment"
        '
        'RBTN_Results_Shear
        '
        Me.RBTN_Results_Shear.Id = "RBTN_Results_Shear"
        Me.RBTN_Results_Shear.Location = New System.Drawing.Point(4, 28)
        Me.RBTN_Results_Shear.Name = "RBTN_Results_Shear"
        Me.RBTN_Results_Shear.Size = New System.Drawing.Size(51, 22)
        Me.RBTN_Results_Shear.TabIndex = 1
        Me.RBTN_Results_Shear.Text = "Shear"
        '
        'RBTN_Results_Displacement
        '
        Me.RBTN_Results_Displacement.Id = "RBTN_Results_Displacement"
        Me.RBTN_Results_Displacement.Location = New System.Drawing.Point(4, 52)
        Me.RBTN_Results_Displacement.Name = "RBTN_Results_Displacement"
        Me.RBTN_Results_Displacement.Size = New System.Drawing.Size(94, 22)
        Me.RBTN_Results_Displacement.TabIndex = 2
        Me.RBTN_Results_Displacement.Text = "Displacement"
        '
        'RBTN_Results_SupportR
        '
        Me.RBTN_Results_SupportR.Id = "RBTN_Results_SupportR"
        Me.RBTN_Results_SupportR.Location = New System.Drawing.Point(100, 4)
        Me.RBTN_Results_SupportR.Name = "RBTN_Results_SupportR"
        Me.RBTN_Results_SupportR.Size = New System.Drawing.Size(125, 22)
        Me.RBTN_Results_SupportR.TabIndex = 3
        Me.RBTN_Results_SupportR.Text = "Support Reactions"
        '
        'RBTN_Results_Axial
        '
        Me.RBTN_Results_Axial.Id = "RBTN_Results_Axial"
        Me.RBTN_Results_Axial.Location = New System.Drawing.Point(100, 28)
        Me.RBTN_Results_Axial.Name = "RBTN_Results_Axial"
        Me.RBTN_Results_Axial.Size = New System.Drawing.Size(51, 22)
        Me.RBTN_Results_Axial.TabIndex = 4
        Me.RBTN_Results_Axial.Text = "Axial"
        '
        'RBTN_Results_STR
        '
        Me.RBTN_Results_STR.Id = "RBTN_Results_STR"
        Me.RBTN_Results_STR.Location = New System.Drawing.Point(100, 52)
        Me.RBTN_Results_STR.Name = "RBTN_Results_STR"
        Me.RBTN_Results_STR.Size = New System.Drawing.Size(125, 22)
        Me.RBTN_Results_STR.TabIndex = 5
        Me.RBTN_Results_STR.Text = "Structural Ratios"
        '
        'RibbonGroup36
        '
        Me.RibbonGroup36.Controls.Add(Me.RBTN_Results_Sht_Wall)
        Me.RibbonGroup36.Controls.Add(Me.RBTN_Results_Svt_Wall)
        Me.RibbonGroup36.Controls.Add(Me.RBTN_Results_Sve_Wall)
        Me.RibbonGroup36.Controls.Add(Me.RBTN_Results_q)
        Me.RibbonGroup36.Controls.Add(Me.RBTN_Results_EQ)
        Me.RibbonGroup36.Controls.Add(Me.RBTN_Results_Uwall)
        Me.RibbonGroup36.Controls.Add(Me.RBTN_Results_iHYD)
        Me.RibbonGroup36.Controls.Add(Me.RBTN_Results_Wlineload)
        Me.RibbonGroup36.Id = "RibbonGroup36"
        Me.RibbonGroup36.Location = New System.Drawing.Point(453, 2)
        Me.RibbonGroup36.Name = "RibbonGroup36"
        Me.RibbonGroup36.Size = New System.Drawing.Size(426, 112)
        Me.RibbonGroup36.TabIndex = 2
        Me.RibbonGroup36.Text = "Pressures"
        '
        'RBTN_Results_Sht_Wall
        '
        Me.RBTN_Results_Sht_Wall.Id = "RBTN_Results_Sht_Wall"
        Me.RBTN_Results_Sht_Wall.Location = New System.Drawing.Point(4, 4)
        Me.RBTN_Results_Sht_Wall.Name = "RBTN_Results_Sht_Wall"
        Me.RBTN_Results_Sht_Wall.Size = New System.Drawing.Size(125, 22)
        Me.RBTN_Results_Sht_Wall.TabIndex = 0
        Me.RBTN_Results_Sht_Wall.Text = "Horizontal Stress"
        '
        'RBTN_Results_Svt_Wall
        '
        Me.RBTN_Results_Svt_Wall.Id = "RBTN_Results_Svt_Wall"
        Me.RBTN_Results_Svt_Wall.Location = New System.Drawing.Point(4, 28)
        Me.RBTN_Results_Svt_Wall.Name = "RBTN_Results_Svt_Wall"
        Me.RBTN_Results_Svt_Wall.Size = New System.Drawing.Size(150, 22)
        Me.RBTN_Results_Svt_Wall.TabIndex = 1
        Me.RBTN_Results_Svt_Wall.Text = "Total Vertical Stress"
        '
        'RBTN_Results_Sve_Wall
        '
        Me.RBTN_Results_Sve_Wall.Id = "RBTN_Results_Sve_Wall"
        Me.RBTN_Results_Sve_Wall.Location = New System.Drawing.Point(4, 52)
        Me.RBTN_Results_Sve_Wall.Name = "RBTN_Results_Sve_Wall"
        Me.RBTN_Results_Sve_Wall.Size = New System.Drawing.Size(175, 22)
        Me.RBTN_Results_Sve_Wall.TabIndex = 2
        Me.RBTN_Results_Sve_Wall.Text = "Effective Vertical Stress"
        '
        'RBTN_Results_q
        '
        Me.RBTN_Results_q.Id = "RBTN_Results_q"
        Me.RBTN_Results_q.Location = New System.Drawing.Point(181, 4)
        Me.RBTN_Results_q.Name = "RBTN_Results_q"
        Me.RBTN_Results_q.Size = New System.Drawing.Size(82, 22)
        Me.RBTN_Results_q.TabIndex = 3
        Me.RBTN_Results_q.Text = "Surcharges"
        '
        'RBTN_Results_EQ
        '
        Me.RBTN_Results_EQ.Id = "RBTN_Results_EQ"
        Me.RBTN_Results_EQ.Location = New System.Drawing.Point(181, 28)
        Me.RBTN_Results_EQ.Name = "RBTN_Results_EQ"
        Me.RBTN_Results_EQ.Size = New System.Drawing.Size(63, 22)
        Me.RBTN_Results_EQ.TabIndex = 4
        Me.RBTN_Results_EQ.Text = "Seismic"
        '
        'RBTN_Results_Uwall
        '
        Me.RBTN_Results_Uwall.Id = "RBTN_Results_Uwall"
        Me.RBTN_Results_Uwall.Location = New System.Drawing.Point(181, 52)
        Me.RBTN_Results_Uwall.Name = "RBTN_Results_Uwall"
        Me.RBTN_Results_Uwall.Size = New System.Drawing.Size(106, 22)
        Me.RBTN_Results_Uwall.TabIndex = 5
        Me.RBTN_Results_Uwall.Text = "Water Pressure"
        '
        'RBTN_Results_iHYD
        '
        Me.RBTN_Results_iHYD.Id = "RBTN_Results_iHYD"
        Me.RBTN_Results_iHYD.Location = New System.Drawing.Point(289, 4)
        Me.RBTN_Results_iHYD.Name = "RBTN_Results_iHYD"
        Me.RBTN_Results_iHYD.Size = New System.Drawing.Size(131, 22)
        Me.RBTN_Results_iHYD.TabIndex = 6
        Me.RBTN_Results_iHYD.Text = "Hydraulic Gradient"
        '
        'RBTN_Results_Wlineload
        '
        Me.RBTN_Results_Wlineload.Id = "RBTN_Results_Wlineload"
        Me.RBTN_Results_Wlineload.Location = New System.Drawing.Point(289, 28)
        Me.RBTN_Results_Wlineload.Name = "RBTN_Results_Wlineload"
        Me.RBTN_Results_Wlineload.Size = New System.Drawing.Size(82, 22)
        Me.RBTN_Results_Wlineload.TabIndex = 7
        Me.RBTN_Results_Wlineload.Text = "Line Loads"
        '
        'RibbonGroup_Results_SoilMass
        '
        Me.RibbonGroup_Results_SoilMass.Controls.Add(Me.RBTN_Results_Ucontours)
        Me.RibbonGroup_Results_SoilMass.Controls.Add(Me.RBTN_Results_Whead)
        Me.RibbonGroup_Results_SoilMass.Controls.Add(Me.RBTN_Results_WaterGrid)
        Me.RibbonGroup_Results_SoilMass.Controls.Add(Me.RBTN_Results_WaterNet)
        Me.RibbonGroup_Results_SoilMass.Controls.Add(Me.RBTN_Results_UpliftFS)
        Me.RibbonGroup_Results_SoilMass.Controls.Add(Me.RBTN_Results_SVTcontours)
        Me.RibbonGroup_Results_SoilMass.Controls.Add(Me.RBTN_Results_SveContours)
        Me.RibbonGroup_Results_SoilMass.Id = "RibbonGroup_Results_SoilMass"
        Me.RibbonGroup_Results_SoilMass.Location = New System.Drawing.Point(882, 2)
        Me.RibbonGroup_Results_SoilMass.Name = "RibbonGroup_Results_SoilMass"
        Me.RibbonGroup_Results_SoilMass.Size = New System.Drawing.Size(495, 112)
        Me.RibbonGroup_Results_SoilMass.TabIndex = 3
        Me.RibbonGroup_Results_SoilMass.Text = "Soil Mass"
        '
        'RBTN_Results_Ucontours
        '
        Me.RBTN_Results_Ucontours.Id = "RBTN_Results_Ucontours"
        Me.RBTN_Results_Ucontours.Location = New System.Drawing.Point(4, 4)
        Me.RBTN_Results_Ucontours.Name = "RBTN_Results_Ucontours"
        Me.RBTN_Results_Ucontours.Size = New System.Drawing.Size(156, 22)
        Me.RBTN_Results_Ucontours.TabIndex = 0
        Me.RBTN_Results_Ucontours.Text = "Pore Pressure Contours"
        '
        'RBTN_Results_Whead
        '
        Me.RBTN_Results_Whead.Id = "RBTN_Results_Whead"
        Me.RBTN_Results_Whead.Location = New System.Drawing.Point(4, 28)
        Me.RBTN_Results_Whead.Name = "RBTN_Results_Whead"
        Me.RBTN_Results_Whead.Size = New System.Drawing.Size(48, 22)
        Me.RBTN_Results_Whead.TabIndex = 1
        Me.RBTN_Results_Whead.Text = "Head"
        '
        'RBTN_Results_WaterGrid
        '
        Me.RBTN_Results_WaterGrid.Id = "RBTN_Results_WaterGrid"
        Me.RBTN_Results_WaterGrid.Location = New System.Drawing.Point(4, 52)
        Me.RBTN_Results_WaterGrid.Name = "RBTN_Results_WaterGrid"
        Me.RBTN_Results_WaterGrid.Size = New System.Drawing.Size(82, 22)
        Me.RBTN_Results_WaterGrid.TabIndex = 2
        Me.RBTN_Results_WaterGrid.Text = "Water Grid"
        '
        'RBTN_Results_WaterNet
        '
        Me.RBTN_Results_WaterNet.Id = "RBTN_Results_WaterNet"
        Me.RBTN_Results_WaterNet.Location = New System.Drawing.Point(162, 4)
        Me.RBTN_Results_WaterNet.Name = "RBTN_Results_WaterNet"
        Me.RBTN_Results_WaterNet.Size = New System.Drawing.Size(69, 22)
        Me.RBTN_Results_WaterNet.TabIndex = 3
        Me.RBTN_Results_WaterNet.Text = "Flow Net"
        '
        'RBTN_Results_UpliftFS
        '
        Me.RBTN_Results_UpliftFS.Id = "RBTN_Results_UpliftFS"
        Me.RBTN_Results_UpliftFS.Location = New System.Drawing.Point(162, 28)
        Me.RBTN_Results_UpliftFS.Name = "RBTN_Results_UpliftFS"
        Me.RBTN_Results_UpliftFS.Size = New System.Drawing.Size(75, 22)
        Me.RBTN_Results_UpliftFS.TabIndex = 4
        Me.RBTN_Results_UpliftFS.Text = "Uplift FS"
        '
        'RBTN_Results_SVTcontours
        '
        Me.RBTN_Results_SVTcontours.Id = "RBTN_Results_SVTcontours"
        Me.RBTN_Results_SVTcontours.Location = New System.Drawing.Point(162, 52)
        Me.RBTN_Results_SVTcontours.Name = "RBTN_Results_SVTcontours"
        Me.RBTN_Results_SVTcontours.Size = New System.Drawing.Size(150, 22)
        Me.RBTN_Results_SVTcontours.TabIndex = 5
        Me.RBTN_Results_SVTcontours.Text = "Total Stress Contours"
        '
        'RBTN_Results_SveContours
        '
        Me.RBTN_Results_SveContours.Id = "RBTN_Results_SveContours"
        Me.RBTN_Results_SveContours.Location = New System.Drawing.Point(314, 4)
        Me.RBTN_Results_SveContours.Name = "RBTN_Results_SveContours"
        Me.RBTN_Results_SveContours.Size = New System.Drawing.Size(175, 22)
        Me.RBTN_Results_SveContours.TabIndex = 6
        Me.RBTN_Results_SveContours.Text = "Effective Stress Contours"
        '
        'RibbonGroup38
        '
        Me.RibbonGroup38.Controls.Add(Me.RBTN_Results_ShowMinMax)
        Me.RibbonGroup38.Controls.Add(Me.RBTN_Results_Envelope)
        Me.RibbonGroup38.Id = "RibbonGroup38"
        Me.RibbonGroup38.Location = New System.Drawing.Point(1380, 2)
        Me.RibbonGroup38.Name = "RibbonGroup38"
        Me.RibbonGroup38.Size = New System.Drawing.Size(144, 112)
        Me.RibbonGroup38.TabIndex = 4
        Me.RibbonGroup38.Text = "Envelopes"
        '
        'RBTN_Results_ShowMinMax
        '
        Me.RBTN_Results_ShowMinMax.Id = "RBTN_Results_ShowMinMax"
        Me.RBTN_Results_ShowMinMax.Location = New System.Drawing.Point(4, 4)
        Me.RBTN_Results_ShowMinMax.Name = "RBTN_Results_ShowMinMax"
        Me.RBTN_Results_ShowMinMax.Size = New System.Drawing.Size(63, 72)
        Me.RBTN_Results_ShowMinMax.TabIndex = 0
        Me.RBTN_Results_ShowMinMax.Text = "Min/Max"
        '
        'RBTN_Results_Envelope
        '
        Me.RBTN_Results_Envelope.Id = "RBTN_Results_Envelope"
        Me.RBTN_Results_Envelope.Location = New System.Drawing.Point(69, 4)
        Me.RBTN_Results_Envelope.Name = "RBTN_Results_Envelope"
        Me.RBTN_Results_Envelope.Size = New System.Drawing.Size(69, 72)
        Me.RBTN_Results_Envelope.TabIndex = 1
        Me.RBTN_Results_Envelope.Text = "Envelope"
        '
        'RibbonGroupPanel46
        '
        Me.RibbonGroupPanel46.Controls.Add(Me.RBTN_Results_Settlement)
        Me.RibbonGroupPanel46.Controls.Add(Me.RBTN_Results_Cost)
        Me.RibbonGroupPanel46.Controls.Add(Me.RBTN_Results_Time)
        Me.RibbonGroupPanel46.Controls.Add(Me.RBTN_Results_Tables)
        Me.RibbonGroupPanel46.Id = "RibbonGroupPanel46"
        Me.RibbonGroupPanel46.Location = New System.Drawing.Point(1527, 2)
        Me.RibbonGroupPanel46.Name = "RibbonGroupPanel46"
        Me.RibbonGroupPanel46.Size = New System.Drawing.Size(157, 112)
        Me.RibbonGroupPanel46.TabIndex = 5
        Me.RibbonGroupPanel46.Text = "Other"
        '
        'RBTN_Results_Settlement
        '
        Me.RBTN_Results_Settlement.Id = "RBTN_Results_Settlement"
        Me.RBTN_Results_Settlement.Location = New System.Drawing.Point(4, 4)
        Me.RBTN_Results_Settlement.Name = "RBTN_Results_Settlement"
        Me.RBTN_Results_Settlement.Size = New System.Drawing.Size(88, 22)
        Me.RBTN_Results_Settlement.TabIndex = 0
        Me.RBTN_Results_Settlement.Text = "Settlements"
        '
        'RBTN_Results_Cost
        '
        Me.RBTN_Results_Cost.Id = "RBTN_Results_Cost"
        Me.RBTN_Results_Cost.Location = New System.Drawing.Point(4, 28)
        Me.RBTN_Results_Cost.Name = "RBTN_Results_Cost"
        Me.RBTN_Results_Cost.Size = New System.Drawing.Size(48, 22)
        Me.RBTN_Results_Cost.TabIndex = 1
        Me.RBTN_Results_Cost.Text = "Cost"
        '
        'RBTN_Results_Time
        '
        Me.RBTN_Results_Time.Id = "RBTN_Results_Time"
        Me.RBTN_Results_Time.Location = New System.Drawing.Point(4, 52)
        Me.RBTN_Results_Time.Name = "RBTN_Results_Time"
        Me.RBTN_Results_Time.Size = New System.Drawing.Size(48, 22)
        Me.RBTN_Results_Time.TabIndex = 2
        Me.RBTN_Results_Time.Text = "Time"
        '
        'RBTN_Results_Tables
        '
        Me.RBTN_Results_Tables.Id = "RBTN_Results_Tables"
        Me.RBTN_Results_Tables.Location = New System.Drawing.Point(94, 4)
        Me.RBTN_Results_Tables.Name = "RBTN_Results_Tables"
        Me.RBTN_Results_Tables.Size = New System.Drawing.Size(57, 22)
        Me.RBTN_Results_Tables.TabIndex = 3
        Me.RBTN_Results_Tables.Text = "Tables"
        '
        'RibbonGroup3
        '
        Me.RibbonGroup3.Controls.Add(Me.ButtonGroup3)
        Me.RibbonGroup3.Controls.Add(Me.TOG_CodesShowIndividual)
        Me.RibbonGroup3.Controls.Add(Me.TOG_DisplayRatiosAsDiagrams)
        Me.RibbonGroup3.Controls.Add(Me.Separator32)
        Me.RibbonGroup3.Controls.Add(Me.TOG_ShowMcap)
        Me.RibbonGroup3.Controls.Add(Me.TOG_ShowVcap)
        Me.RibbonGroup3.Id = "RibbonGroup3"
        Me.RibbonGroup3.Location = New System.Drawing.Point(1687, 2)
        Me.RibbonGroup3.Name = "RibbonGroup3"
        Me.RibbonGroup3.Size = New System.Drawing.Size(312, 112)
        Me.RibbonGroup3.TabIndex = 6
        Me.RibbonGroup3.Text = "Ratios"
        '
        'ButtonGroup3
        '
        Me.ButtonGroup3.Controls.Add(Me.TOG_RAT_COMB)
        Me.ButtonGroup3.Controls.Add(Me.TOG_RAT_Moment)
        Me.ButtonGroup3.Controls.Add(Me.TOG_RAT_Shear)
        Me.ButtonGroup3.Id = "ButtonGroup3"
        Me.ButtonGroup3.Location = New System.Drawing.Point(4, 4)
        Me.ButtonGroup3.Name = "ButtonGroup3"
        Me.ButtonGroup3.Size = New System.Drawing.Size(179, 24)
        Me.ButtonGroup3.TabIndex = 0
        '
        'TOG_RAT_COMB
        '
        Me.TOG_RAT_COMB.Id = "TOG_RAT_COMB"
        Me.TOG_RAT_COMB.Location = New System.Drawing.Point(1, 1)
        Me.TOG_RAT_COMB.Name = "TOG_RAT_COMB"
        Me.TOG_RAT_COMB.Size = New System.Drawing.Size(69, 22)
        Me.TOG_RAT_COMB.TabIndex = 0
        Me.TOG_RAT_COMB.Text = "Combined"
        '
        'TOG_RAT_Moment
        '
        Me.TOG_RAT_Moment.Id = "TOG_RAT_Moment"
        Me.TOG_RAT_Moment.Location = New System.Drawing.Point(70, 1)
        Me.TOG_RAT_Moment.Name = "TOG_RAT_Moment"
        Me.TOG_RAT_Moment.Size = New System.Drawing.Size(57, 22)
        Me.TOG_RAT_Moment.TabIndex = 1
        Me.TOG_RAT_Moment.Text = "Moment"
        '
        'TOG_RAT_Shear
        '
        Me.TOG_RAT_Shear.Id = "TOG_RAT_Shear"
        Me.TOG_RAT_Shear.Location = New System.Drawing.Point(127, 1)
        Me.TOG_RAT_Shear.Name = "TOG_RAT_Shear"
        Me.TOG_RAT_Shear.Size = New System.Drawing.Size(51, 22)
        Me.TOG_RAT_Shear.TabIndex = 2
        Me.TOG_RAT_Shear.Text = "Shear"
        '
        'TOG_CodesShowIndividual
        '
        Me.TOG_CodesShowIndividual.Id = "TOG_CodesShowIndividual"
        Me.TOG_CodesShowIndividual.Location = New System.Drawing.Point(4, 28)
        Me.TOG_CodesShowIndividual.Name = "TOG_CodesShowIndividual"
        Me.TOG_CodesShowIndividual.Size = New System.Drawing.Size(119, 22)
        Me.TOG_CodesShowIndividual.TabIndex = 1
        Me.TOG_CodesShowIndividual.Text = "Individual Codes"
        '
        'TOG_DisplayRatiosAsDiagrams
        '
        Me.TOG_DisplayRatiosAsDiagrams.Id = "TOG_DisplayRatiosAsDiagrams"
        Me.TOG_DisplayRatiosAsDiagrams.Location = New System.Drawing.Point(4, 52)
        Me.TOG_DisplayRatiosAsDiagrams.Name = "TOG_DisplayRatiosAsDiagrams"
        Me.TOG_DisplayRatiosAsDiagrams.Size = New System.Drawing.Size(131, 22)
        Me.TOG_DisplayRatiosAsDiagrams.TabIndex = 2
        Me.TOG_DisplayRatiosAsDiagrams.Text = "Ratios as Diagrams"
        '
        'Separator32
        '
        Me.Separator32.Id = "Separator32"
        Me.Separator32.Location = New System.Drawing.Point(185, 4)
        Me.Separator32.Name = "Separator32"
        Me.Separator32.Size = New System.Drawing.Size(6, 70)
        Me.Separator32.TabIndex = 3
        '
        'TOG_ShowMcap
        '
        Me.TOG_ShowMcap.Id = "TOG_ShowMcap"
        Me.TOG_ShowMcap.Location = New System.Drawing.Point(193, 4)
        Me.TOG_ShowMcap.Name = "TOG_ShowMcap"
        Me.TOG_ShowMcap.Size = New System.Drawing.Size(113, 22)
        Me.TOG_ShowMcap.TabIndex = 4
        Me.TOG_ShowMcap.Text = "Moment Capacity"
        '
        'TOG_ShowVcap
        '
        Me.TOG_ShowVcap.Id = "TOG_ShowVcap"
        Me.TOG_ShowVcap.Location = New System.Drawing.Point(193, 28)
        Me.TOG_ShowVcap.Name = "TOG_ShowVcap"
        Me.TOG_ShowVcap.Size = New System.Drawing.Size(106, 22)
        Me.TOG_ShowVcap.TabIndex = 5
        Me.TOG_ShowVcap.Text = "Shear Capacity"
        '
        'RibbonGroup_resultsTrench
        '
        Me.RibbonGroup_resultsTrench.Controls.Add(Me.TOG_FS3D)
        Me.RibbonGroup_resultsTrench.Controls.Add(Me.TOG_FS2D)
        Me.RibbonGroup_resultsTrench.Controls.Add(Me.TOG_SLURRY_FS_TABLES)
        Me.RibbonGroup_resultsTrench.Id = "RibbonGroup_resultsTrench"
        Me.RibbonGroup_resultsTrench.Location = New System.Drawing.Point(2002, 2)
        Me.RibbonGroup_resultsTrench.Name = "RibbonGroup_resultsTrench"
        Me.RibbonGroup_resultsTrench.Size = New System.Drawing.Size(85, 112)
        Me.RibbonGroup_resultsTrench.TabIndex = 7
        Me.RibbonGroup_resultsTrench.Text = "Trench"
        '
        'TOG_FS3D
        '
        Me.TOG_FS3D.Id = "TOG_FS3D"
        Me.TOG_FS3D.Location = New System.Drawing.Point(4, 4)
        Me.TOG_FS3D.Name = "TOG_FS3D"
        Me.TOG_FS3D.Size = New System.Drawing.Size(51, 22)
        Me.TOG_FS3D.TabIndex = 0
        Me.TOG_FS3D.Text = "3D FS"
        '
        'TOG_FS2D
        '
        Me.TOG_FS2D.Id = "TOG_FS2D"
        Me.TOG_FS2D.Location = New System.Drawing.Point(4, 28)
        Me.TOG_FS2D.Name = "TOG_FS2D"
        Me.TOG_FS2D.Size = New System.Drawing.Size(51, 22)
        Me.TOG_FS2D.TabIndex = 1
        Me.TOG_FS2D.Text = "2D FS"
        '
        'TOG_SLURRY_FS_TABLES
        '
        Me.TOG_SLURRY_FS_TABLES.Id = "TOG_SLURRY_FS_TABLES"
        Me.TOG_SLURRY_FS_TABLES.Location = New System.Drawing.Point(4, 52)
        Me.TOG_SLURRY_FS_TABLES.Name = "TOG_SLURRY_FS_TABLES"
        Me.TOG_SLURRY_FS_TABLES.Size = New System.Drawing.Size(75, 22)
        Me.TOG_SLURRY_FS_TABLES.TabIndex = 2
        Me.TOG_SLURRY_FS_TABLES.Text = "FS Tables"
        '
        'RibbonGroupDiagrams
        '
        Me.RibbonGroupDiagrams.Controls.Add(Me.RBTN_ShowDiagrams)
        Me.RibbonGroupDiagrams.Controls.Add(Me.Separator28)
        Me.RibbonGroupDiagrams.Controls.Add(Me.Separator29)
        Me.RibbonGroupDiagrams.Controls.Add(Me.TOG_CustomResultAxisPos)
        Me.RibbonGroupDiagrams.Controls.Add(Me.NUM_ResultAxesZ)
        Me.RibbonGroupDiagrams.Id = "RibbonGroupDiagrams"
        Me.RibbonGroupDiagrams.Location = New System.Drawing.Point(2090, 2)
        Me.RibbonGroupDiagrams.Name = "RibbonGroupDiagrams"
        Me.RibbonGroupDiagrams.Size = New System.Drawing.Size(185, 112)
        Me.RibbonGroupDiagrams.TabIndex = 8
        Me.RibbonGroupDiagrams.Text = "Diagrams"
        '
        'RBTN_ShowDiagrams
        '
        Me.RBTN_ShowDiagrams.Id = "RBTN_ShowDiagrams"
        Me.RBTN_ShowDiagrams.Location = New System.Drawing.Point(4, 4)
        Me.RBTN_ShowDiagrams.Name = "RBTN_ShowDiagrams"
        Me.RBTN_ShowDiagrams.Size = New System.Drawing.Size(69, 22)
        Me.RBTN_ShowDiagrams.TabIndex = 0
        Me.RBTN_ShowDiagrams.Text = "Diagrams"
        '
        'Separator28
        '
        Me.Separator28.Id = "Separator28"
        Me.Separator28.Location = New System.Drawing.Point(75, 4)
        Me.Separator28.Name = "Separator28"
        Me.Separator28.Size = New System.Drawing.Size(6, 70)
        Me.Separator28.TabIndex = 1
        '
        'Separator29
        '
        Me.Separator29.Id = "Separator29"
        Me.Separator29.Location = New System.Drawing.Point(83, 4)
        Me.Separator29.Name = "Separator29"
        Me.Separator29.Size = New System.Drawing.Size(6, 70)
        Me.Separator29.TabIndex = 2
        '
        'TOG_CustomResultAxisPos
        '
        Me.TOG_CustomResultAxisPos.Id = "TOG_CustomResultAxisPos"
        Me.TOG_CustomResultAxisPos.Location = New System.Drawing.Point(91, 4)
        Me.TOG_CustomResultAxisPos.Name = "TOG_CustomResultAxisPos"
        Me.TOG_CustomResultAxisPos.Size = New System.Drawing.Size(88, 22)
        Me.TOG_CustomResultAxisPos.TabIndex = 3
        Me.TOG_CustomResultAxisPos.Text = "Custom Axis"
        '
        'NUM_ResultAxesZ
        '
        Me.NUM_ResultAxesZ.Id = "NUM_ResultAxesZ"
        Me.NUM_ResultAxesZ.Location = New System.Drawing.Point(91, 28)
        Me.NUM_ResultAxesZ.Name = "NUM_ResultAxesZ"
        Me.NUM_ResultAxesZ.Size = New System.Drawing.Size(80, 22)
        Me.NUM_ResultAxesZ.TabIndex = 4
        Me.NUM_ResultAxesZ.LabelText = "Z:"
        Me.NUM_ResultAxesZ.TextEditorWidth = 62
        '
        'RibbonTabPage11
        '
        Me.RibbonTabPage11.Controls.Add(Me.RibbonGroup39)
        Me.RibbonTabPage11.Controls.Add(Me.RibbonGroup41)
        Me.RibbonTabPage11.Controls.Add(Me.RibbonGroup42)
        Me.RibbonTabPage11.Controls.Add(Me.RibbonGroup43)
        Me.RibbonTabPage11.Controls.Add(Me.RibbonGroup40)
        Me.RibbonTabPage11.Controls.Add(Me.RibbonGroup44)
        Me.RibbonTabPage11.Controls.Add(Me.RibbonGroupBefRawData)
        Me.RibbonTabPage11.Controls.Add(Me.RibbonGroup45)
        Me.RibbonTabPage11.Controls.Add(Me.RibbonGroup46)
        Me.RibbonTabPage11.Controls.Add(Me.Group_UserGraphs)
        Me.RibbonTabPage11.Id = "RibbonTabPage11"
        Me.RibbonTabPage11.Name = "RibbonTabPage11"
        Me.RibbonTabPage11.TabIndex = 12
        Me.RibbonTabPage11.Text = "Graphs and Reports"
        '
        'RibbonGroup39
        '
        Me.RibbonGroup39.Controls.Add(Me.RibbonButtonCloughDx)
        Me.RibbonGroup39.Controls.Add(Me.RibbonButtonCloughDxHexc)
        Me.RibbonGroup39.Id = "RibbonGroup39"
        Me.RibbonGroup39.Location = New System.Drawing.Point(3, 2)
        Me.RibbonGroup39.Name = "RibbonGroup39"
        Me.RibbonGroup39.Size = New System.Drawing.Size(193, 112)
        Me.RibbonGroup39.TabIndex = 0
        Me.RibbonGroup39.Text = "Clough"
        '
        'RibbonButtonCloughDx
        '
        Me.RibbonButtonCloughDx.Id = "RibbonButtonCloughDx"
        Me.RibbonButtonCloughDx.Location = New System.Drawing.Point(4, 4)
        Me.RibbonButtonCloughDx.Name = "RibbonButtonCloughDx"
        Me.RibbonButtonCloughDx.Size = New System.Drawing.Size(75, 72)
        Me.RibbonButtonCloughDx.TabIndex = 0
        Me.RibbonButtonCloughDx.Text = "Clough dx"
        '
        'RibbonButtonCloughDxHexc
        '
        Me.RibbonButtonCloughDxHexc.Id = "RibbonButtonCloughDxHexc"
        Me.RibbonButtonCloughDxHexc.Location = New System.Drawing.Point(81, 4)
        Me.RibbonButtonCloughDxHexc.Name = "RibbonButtonCloughDxHexc"
        Me.RibbonButtonCloughDxHexc.Size = New System.Drawing.Size(106, 72)
        Me.RibbonButtonCloughDxHexc.TabIndex = 1
        Me.RibbonButtonCloughDxHexc.Text = "Clough dx/Hexc"
        '
        'RibbonGroup41
        '
        Me.RibbonGroup41.Controls.Add(Me.RibbonButtonDisplHorizontal)
        Me.RibbonGroup41.Controls.Add(Me.RibbonButtonDisplVertical)
        Me.RibbonGroup41.Id = "RibbonGroup41"
        Me.RibbonGroup41.Location = New System.Drawing.Point(199, 2)
        Me.RibbonGroup41.Name = "RibbonGroup41"
        Me.RibbonGroup41.Size = New System.Drawing.Size(163, 112)
        Me.RibbonGroup41.TabIndex = 1
        Me.RibbonGroup41.Text = "Displacements"
        '
        'RibbonButtonDisplHorizontal
        '
        Me.RibbonButtonDisplHorizontal.Id = "RibbonButtonDisplHorizontal"
        Me.RibbonButtonDisplHorizontal.Location = New System.Drawing.Point(4, 4)
        Me.RibbonButtonDisplHorizontal.Name = "RibbonButtonDisplHorizontal"
        Me.RibbonButtonDisplHorizontal.Size = New System.Drawing.Size(82, 72)
        Me.RibbonButtonDisplHorizontal.TabIndex = 0
        Me.RibbonButtonDisplHorizontal.Text = "Horizontal"
        '
        'RibbonButtonDisplVertical
        '
        Me.RibbonButtonDisplVertical.Id = "RibbonButtonDisplVertical"
        Me.RibbonButtonDisplVertical.Location = New System.Drawing.Point(88, 4)
        Me.RibbonButtonDisplVertical.Name = "RibbonButtonDisplVertical"
        Me.RibbonButtonDisplVertical.Size = New System.Drawing.Size(69, 72)
        Me.RibbonButtonDisplVertical.TabIndex = 1
        Me.RibbonButtonDisplVertical.Text = "Vertical"
        '
        'RibbonGroup42
        '
        Me.RibbonGroup42.Controls.Add(Me.RibbonButtonForcesMoments)
        Me.RibbonGroup42.Controls.Add(Me.RibbonButtonForcesShear)
        Me.RibbonGroup42.Controls.Add(Me.RibbonButtonForcesAll)
        Me.RibbonGroup42.Id = "RibbonGroup42"
        Me.RibbonGroup42.Location = New System.Drawing.Point(365, 2)
        Me.RibbonGroup42.Name = "RibbonGroup42"
        Me.RibbonGroup42.Size = New System.Drawing.Size(73, 112)
        Me.RibbonGroup42.TabIndex = 2
        Me.RibbonGroup42.Text = "Forces"
        '
        'RibbonButtonForcesMoments
        '
        Me.RibbonButtonForcesMoments.Id = "RibbonButtonForcesMoments"
        Me.RibbonButtonForcesMoments.Location = New System.Drawing.Point(4, 4)
        Me.RibbonButtonForcesMoments.Name = "RibbonButtonForcesMoments"
        Me.RibbonButtonForcesMoments.Size = New System.Drawing.Size(63, 22)
        Me.RibbonButtonForcesMoments.TabIndex = 0
        Me.RibbonButtonForcesMoments.Text = "Moments"
        '
        'RibbonButtonForcesShear
        '
        Me.RibbonButtonForcesShear.Id = "RibbonButtonForcesShear"
        Me.RibbonButtonForcesShear.Location = New System.Drawing.Point(4, 28)
        Me.RibbonButtonForcesShear.Name = "RibbonButtonForcesShear"
        Me.RibbonButtonForcesShear.Size = New System.Drawing.Size(51, 22)
        Me.RibbonButtonForcesShear.TabIndex = 1
        Me.RibbonButtonForcesShear.Text = "Shear"
        '
        'RibbonButtonForcesAll
        '
        Me.RibbonButtonForcesAll.Id = "RibbonButtonForcesAll"
        Me.RibbonButtonForcesAll.Location = New System.Drawing.Point(4, 52)
        Me.RibbonButtonForcesAll.Name = "RibbonButtonForcesAll"
        Me.RibbonButtonForcesAll.Size = New System.Drawing.Size(48, 22)
        Me.RibbonButtonForcesAll.TabIndex = 2
        Me.RibbonButtonForcesAll.Text = "All"
        '
        'RibbonGroup43
        '
        Me.RibbonGroup43.Controls.Add(Me.RibbonButtonPressureSoil)
        Me.RibbonGroup43.Controls.Add(Me.RibbonButtonPressureSurcharge)
        Me.RibbonGroup43.Controls.Add(Me.RibbonButtonPressureWater)
        Me.RibbonGroup43.Controls.Add(Me.RibbonButtonPressureSeismic)
        Me.RibbonGroup43.Controls.Add(Me.RibbonButtonPressureTotal)
        Me.RibbonGroup43.Controls.Add(Me.RibbonButtonPressureAll)
        Me.RibbonGroup43.Id = "RibbonGroup43"
        Me.RibbonGroup43.Location = New System.Drawing.Point(441, 2)
        Me.RibbonGroup43.Name = "RibbonGroup43"
        Me.RibbonGroup43.Size = New System.Drawing.Size(150, 112)
        Me.RibbonGroup43.TabIndex = 3
        Me.RibbonGroup43.Text = "Pressures"
        '
        'RibbonButtonPressureSoil
        '
        Me.RibbonButtonPressureSoil.Id = "RibbonButtonPressureSoil"
        Me.RibbonButtonPressureSoil.Location = New System.Drawing.Point(4, 4)
        Me.RibbonButtonPressureSoil.Name = "RibbonButtonPressureSoil"
        Me.RibbonButtonPressureSoil.Size = New System.Drawing.Size(48, 22)
        Me.RibbonButtonPressureSoil.TabIndex = 0
        Me.RibbonButtonPressureSoil.Text = "Soil"
        '
        'RibbonButtonPressureSurcharge
        '
        Me.RibbonButtonPressureSurcharge.Id = "RibbonButtonPressureSurcharge"
        Me.RibbonButtonPressureSurcharge.Location = New System.Drawing.Point(4, 28)
        Me.RibbonButtonPressureSurcharge.Name = "RibbonButtonPressureSurcharge"
        Me.RibbonButtonPressureSurcharge.Size = New System.Drawing.Size(75, 22)
        Me.RibbonButtonPressureSurcharge.TabIndex = 1
        Me.RibbonButtonPressureSurcharge.Text = "Surcharge"
        '
        'RibbonButtonPressureWater
        '
        Me.RibbonButtonPressureWater.Id = "RibbonButtonPressureWater"
        Me.RibbonButtonPressureWater.Location = New System.Drawing.Point(4, 52)
        Me.RibbonButtonPressureWater.Name = "RibbonButtonPressureWater"
        Me.RibbonButtonPressureWater.Size = New System.Drawing.Size(51, 22)
        Me.RibbonButtonPressureWater.TabIndex = 2
        Me.RibbonButtonPressureWater.Text = "Water"
        '
        'RibbonButtonPressureSeismic
        '
        Me.RibbonButtonPressureSeismic.Id = "RibbonButtonPressureSeismic"
        Me.RibbonButtonPressureSeismic.Location = New System.Drawing.Point(81, 4)
        Me.RibbonButtonPressureSeismic.Name = "RibbonButtonPressureSeismic"
        Me.RibbonButtonPressureSeismic.Size = New System.Drawing.Size(63, 22)
        Me.RibbonButtonPressureSeismic.TabIndex = 3
        Me.RibbonButtonPressureSeismic.Text = "Seismic"
        '
        'RibbonButtonPressureTotal
        '
        Me.RibbonButtonPressureTotal.Id = "RibbonButtonPressureTotal"
        Me.RibbonButtonPressureTotal.Location = New System.Drawing.Point(81, 28)
        Me.RibbonButtonPressureTotal.Name = "RibbonButtonPressureTotal"
        Me.RibbonButtonPressureTotal.Size = New System.Drawing.Size(51, 22)
        Me.RibbonButtonPressureTotal.TabIndex = 4
        Me.RibbonButtonPressureTotal.Text = "Total"
        '
        'RibbonButtonPressureAll
        '
        Me.RibbonButtonPressureAll.Id = "RibbonButtonPressureAll"
        Me.RibbonButtonPressureAll.Location = New System.Drawing.Point(81, 52)
        Me.RibbonButtonPressureAll.Name = "RibbonButtonPressureAll"
        Me.RibbonButtonPressureAll.Size = New System.Drawing.Size(48, 22)
        Me.RibbonButtonPressureAll.TabIndex = 5
        Me.RibbonButtonPressureAll.Text = "All"
        '
        'RibbonGroup40
        '
        Me.RibbonGroup40.Controls.Add(Me.RibbonButtonCostVsStage)
        Me.RibbonGroup40.Controls.Add(Me.RibbonButtonCostVsTime)
        Me.RibbonGroup40.Controls.Add(Me.RibbonButtonExcavationCost)
        Me.RibbonGroup40.Controls.Add(Me.RibbonButtonSupportCost)
        Me.RibbonGroup40.Controls.Add(Me.RibbonButtonWallCost)
        Me.RibbonGroup40.Controls.Add(Me.RibbonButtonDewateringCost)
        Me.RibbonGroup40.Id = "RibbonGroup40"
        Me.RibbonGroup40.Location = New System.Drawing.Point(594, 2)
        Me.RibbonGroup40.Name = "RibbonGroup40"
        Me.RibbonGroup40.Size = New System.Drawing.Size(194, 112)
        Me.RibbonGroup40.TabIndex = 4
        Me.RibbonGroup40.Text = "Costs"
        '
        'RibbonButtonCostVsStage
        '
        Me.RibbonButtonCostVsStage.Id = "RibbonButtonCostVsStage"
        Me.RibbonButtonCostVsStage.Location = New System.Drawing.Point(4, 4)
        Me.RibbonButtonCostVsStage.Name = "RibbonButtonCostVsStage"
        Me.RibbonButtonCostVsStage.Size = New System.Drawing.Size(100, 22)
        Me.RibbonButtonCostVsStage.TabIndex = 0
        Me.RibbonButtonCostVsStage.Text = "Cost vs Stage"
        '
        'RibbonButtonCostVsTime
        '
        Me.RibbonButtonCostVsTime.Id = "RibbonButtonCostVsTime"
        Me.RibbonButtonCostVsTime.Location = New System.Drawing.Point(4, 28)
        Me.RibbonButtonCostVsTime.Name = "RibbonButtonCostVsTime"
        Me.RibbonButtonCostVsTime.Size = New System.Drawing.Size(94, 22)
        Me.RibbonButtonCostVsTime.TabIndex = 1
        Me.RibbonButtonCostVsTime.Text = "Cost vs Time"
        '
        'RibbonButtonExcavationCost
        '
        Me.RibbonButtonExcavationCost.Id = "RibbonButtonExcavationCost"
        Me.RibbonButtonExcavationCost.Location = New System.Drawing.Point(4, 52)
        Me.RibbonButtonExcavationCost.Name = "RibbonButtonExcavationCost"
        Me.RibbonButtonExcavationCost.Size = New System.Drawing.Size(82, 22)
        Me.RibbonButtonExcavationCost.TabIndex = 2
        Me.RibbonButtonExcavationCost.Text = "Excavation"
        '
        'RibbonButtonSupportCost
        '
        Me.RibbonButtonSupportCost.Id = "RibbonButtonSupportCost"
        Me.RibbonButtonSupportCost.Location = New System.Drawing.Point(106, 4)
        Me.RibbonButtonSupportCost.Name = "RibbonButtonSupportCost"
        Me.RibbonButtonSupportCost.Size = New System.Drawing.Size(69, 22)
        Me.RibbonButtonSupportCost.TabIndex = 3
        Me.RibbonButtonSupportCost.Text = "Supports"
        '
        'RibbonButtonWallCost
        '
        Me.RibbonButtonWallCost.Id = "RibbonButtonWallCost"
        Me.RibbonButtonWallCost.Location = New System.Drawing.Point(106, 28)
        Me.RibbonButtonWallCost.Name = "RibbonButtonWallCost"
        Me.RibbonButtonWallCost.Size = New System.Drawing.Size(48, 22)
        Me.RibbonButtonWallCost.TabIndex = 4
        Me.RibbonButtonWallCost.Text = "Wall"
        '
        'RibbonButtonDewateringCost
        '
        Me.RibbonButtonDewateringCost.Id = "RibbonButtonDewateringCost"
        Me.RibbonButtonDewateringCost.Location = New System.Drawing.Point(106, 52)
        Me.RibbonButtonDewateringCost.Name = "RibbonButtonDewateringCost"
        Me.RibbonButtonDewateringCost.Size = New System.Drawing.Size(82, 22)
        Me.RibbonButtonDewateringCost.TabIndex = 5
        Me.RibbonButtonDewateringCost.Text = "Dewatering"
        '
        'RibbonGroup44
        '
        Me.RibbonGroup44.Controls.Add(Me.DROP_CF_Table)
        Me.RibbonGroup44.Controls.Add(Me.Separator57)
        Me.RibbonGroup44.Id = "RibbonGroup44"
        Me.RibbonGroup44.Location = New System.Drawing.Point(791, 2)
        Me.RibbonGroup44.Name = "RibbonGroup44"
        Me.RibbonGroup44.Size = New System.Drawing.Size(132, 112)
        Me.RibbonGroup44.TabIndex = 5
        Me.RibbonGroup44.Text = "Tables"
        '
        'DROP_CF_Table
        '
        Me.DROP_CF_Table.Id = "DROP_CF_Table"
        Me.DROP_CF_Table.Location = New System.Drawing.Point(4, 4)
        Me.DROP_CF_Table.Name = "DROP_CF_Table"
        Me.DROP_CF_Table.Size = New System.Drawing.Size(114, 72)
        Me.DROP_CF_Table.TabIndex = 0
        Me.DROP_CF_Table.Text = "Table Position"
        Me.DROP_CF_Table.Popup = Me.PopupMenu4
        '
        'Separator57
        '
        Me.Separator57.Id = "Separator57"
        Me.Separator57.Location = New System.Drawing.Point(120, 4)
        Me.Separator57.Name = "Separator57"
        Me.Separator57.Size = New System.Drawing.Size(6, 70)
        Me.Separator57.TabIndex = 1
        '
        'RibbonGroupBefRawData
        '
        Me.RibbonGroupBefRawData.Controls.Add(Me.RBTN_PAR_ShowInput)
        Me.RibbonGroupBefRawData.Controls.Add(Me.RBTN_PAR_ShowOutput)
        Me.RibbonGroupBefRawData.Controls.Add(Me.RBTN_PAR_ShowXYE)
        Me.RibbonGroupBefRawData.Id = "RibbonGroupBefRawData"
        Me.RibbonGroupBefRawData.Location = New System.Drawing.Point(926, 2)
        Me.RibbonGroupBefRawData.Name = "RibbonGroupBefRawData"
        Me.RibbonGroupBefRawData.Size = New System.Drawing.Size(98, 112)
        Me.RibbonGroupBefRawData.TabIndex = 6
        Me.RibbonGroupBefRawData.Text = "Paratie Files"
        '
        'RBTN_PAR_ShowInput
        '
        Me.RBTN_PAR_ShowInput.Id = "RBTN_PAR_ShowInput"
        Me.RBTN_PAR_ShowInput.Location = New System.Drawing.Point(4, 4)
        Me.RBTN_PAR_ShowInput.Name = "RBTN_PAR_ShowInput"
        Me.RBTN_PAR_ShowInput.Size = New System.Drawing.Size(82, 22)
        Me.RBTN_PAR_ShowInput.TabIndex = 0
        Me.RBTN_PAR_ShowInput.Text = "Input File"
        '
        'RBTN_PAR_ShowOutput
        '
        Me.RBTN_PAR_ShowOutput.Id = "RBTN_PAR_ShowOutput"
        Me.RBTN_PAR_ShowOutput.Location = New System.Drawing.Point(4, 28)
        Me.RBTN_PAR_ShowOutput.Name = "RBTN_PAR_ShowOutput"
        Me.RBTN_PAR_ShowOutput.Size = New System.Drawing.Size(88, 22)
        Me.RBTN_PAR_ShowOutput.TabIndex = 1
        Me.RBTN_PAR_ShowOutput.Text = "Output File"
        '
        'RBTN_PAR_ShowXYE
        '
        Me.RBTN_PAR_ShowXYE.Id = "RBTN_PAR_ShowXYE"
        Me.RBTN_PAR_ShowXYE.Location = New System.Drawing.Point(4, 52)
        Me.RBTN_PAR_ShowXYE.Name = "RBTN_PAR_ShowXYE"
        Me.RBTN_PAR_ShowXYE.Size = New System.Drawing.Size(69, 22)
        Me.RBTN_PAR_ShowXYE.TabIndex = 2
        Me.RBTN_PAR_ShowXYE.Text = "XYE File"
        '
        'RibbonGroup45
        '
        Me.RibbonGroup45.Controls.Add(Me.RBTN_ShowWarnings)
        Me.RibbonGroup45.Controls.Add(Me.RBTN_ShowSummary)
        Me.RibbonGroup45.Controls.Add(Me.RBTN_ShowSummaryALL)
        Me.RibbonGroup45.Id = "RibbonGroup45"
        Me.RibbonGroup45.Location = New System.Drawing.Point(1027, 2)
        Me.RibbonGroup45.Name = "RibbonGroup45"
        Me.RibbonGroup45.Size = New System.Drawing.Size(110, 112)
        Me.RibbonGroup45.TabIndex = 7
        Me.RibbonGroup45.Text = "Summary"
        '
        'RBTN_ShowWarnings
        '
        Me.RBTN_ShowWarnings.Id = "RBTN_ShowWarnings"
        Me.RBTN_ShowWarnings.Location = New System.Drawing.Point(4, 4)
        Me.RBTN_ShowWarnings.Name = "RBTN_ShowWarnings"
        Me.RBTN_ShowWarnings.Size = New System.Drawing.Size(69, 22)
        Me.RBTN_ShowWarnings.TabIndex = 0
        Me.RBTN_ShowWarnings.Text = "Warnings"
        '
        'RBTN_ShowSummary
        '
        Me.RBTN_ShowSummary.Id = "RBTN_ShowSummary"
        Me.RBTN_ShowSummary.Location = New System.Drawing.Point(4, 28)
        Me.RBTN_ShowSummary.Name = "RBTN_ShowSummary"
        Me.RBTN_ShowSummary.Size = New System.Drawing.Size(63, 22)
        Me.RBTN_ShowSummary.TabIndex = 1
        Me.RBTN_ShowSummary.Text = "Summary"
        '
        'RBTN_ShowSummaryALL
        '
        Me.RBTN_ShowSummaryALL.Id = "RBTN_ShowSummaryALL"
        Me.RBTN_ShowSummaryALL.Location = New System.Drawing.Point(4, 52)
        Me.RBTN_ShowSummaryALL.Name = "RBTN_ShowSummaryALL"
        Me.RBTN_ShowSummaryALL.Size = New System.Drawing.Size(100, 22)
        Me.RBTN_ShowSummaryALL.TabIndex = 2
        Me.RBTN_ShowSummaryALL.Text = "Summary (all)"
        '
        'RibbonGroup46
        '
        Me.RibbonGroup46.Controls.Add(Me.SPLT_Reports)
        Me.RibbonGroup46.Controls.Add(Me.RBTN_Print_Screen)
        Me.RibbonGroup46.Id = "RibbonGroup46"
        Me.RibbonGroup46.Location = New System.Drawing.Point(1140, 2)
        Me.RibbonGroup46.Name = "RibbonGroup46"
        Me.RibbonGroup46.Size = New System.Drawing.Size(171, 112)
        Me.RibbonGroup46.TabIndex = 8
        Me.RibbonGroup46.Text = "Reports"
        '
        'SPLT_Reports
        '
        Me.SPLT_Reports.Id = "SPLT_Reports"
        Me.SPLT_Reports.Location = New System.Drawing.Point(4, 4)
        Me.SPLT_Reports.Name = "SPLT_Reports"
        Me.SPLT_Reports.Size = New System.Drawing.Size(65, 72)
        Me.SPLT_Reports.TabIndex = 0
        Me.SPLT_Reports.Text = "Report"
        Me.SPLT_Reports.Popup = Me.PopupMenu30
        '
        'RBTN_Print_Screen
        '
        Me.RBTN_Print_Screen.Id = "RBTN_Print_Screen"
        Me.RBTN_Print_Screen.Location = New System.Drawing.Point(71, 4)
        Me.RBTN_Print_Screen.Name = "RBTN_Print_Screen"
        Me.RBTN_Print_Screen.Size = New System.Drawing.Size(94, 72)
        Me.RBTN_Print_Screen.TabIndex = 1
        Me.RBTN_Print_Screen.Text = "Print Screen"
        '
        'Group_UserGraphs
        '
        Me.Group_UserGraphs.Controls.Add(Me.BTN_UserGraphs)
        Me.Group_UserGraphs.Id = "Group_UserGraphs"
        Me.Group_UserGraphs.Location = New System.Drawing.Point(1314, 2)
        Me.Group_UserGraphs.Name = "Group_UserGraphs"
        Me.Group_UserGraphs.Size = New System.Drawing.Size(98, 112)
        Me.Group_UserGraphs.TabIndex = 9
        Me.Group_UserGraphs.Text = "User Graphs"
        '
        'BTN_UserGraphs
        '
        Me.BTN_UserGraphs.Id = "BTN_UserGraphs"
        Me.BTN_UserGraphs.Location = New System.Drawing.Point(4, 4)
        Me.BTN_UserGraphs.Name = "BTN_UserGraphs"
        Me.BTN_UserGraphs.Size = New System.Drawing.Size(88, 72)
        Me.BTN_UserGraphs.TabIndex = 0
        Me.BTN_UserGraphs.Text = "User Graphs"
        '
        'RibbonTabPage12
        '
        Me.RibbonTabPage12.Controls.Add(Me.RibbonGroup56)
        Me.RibbonTabPage12.Id = "RibbonTabPage12"
        Me.RibbonTabPage12.Name = "RibbonTabPage12"
        Me.RibbonTabPage12.TabIndex = 13
        Me.RibbonTabPage12.Text = "Costs"
        '
        'RibbonGroup56
        '
        Me.RibbonGroup56.Controls.Add(Me.ButtonGroup7)
        Me.RibbonGroup56.Controls.Add(Me.ButtonGroup8)
        Me.RibbonGroup56.Controls.Add(Me.RBTN_CostOptions)
        Me.RibbonGroup56.Controls.Add(Me.Separator30)
        Me.RibbonGroup56.Controls.Add(Me.RBTN_Crews)
        Me.RibbonGroup56.Controls.Add(Me.RBTN_StageTimes)
        Me.RibbonGroup56.Controls.Add(Me.RBTN_Expenses)
        Me.RibbonGroup56.Id = "RibbonGroup56"
        Me.RibbonGroup56.Location = New System.Drawing.Point(3, 2)
        Me.RibbonGroup56.Name = "RibbonGroup56"
        Me.RibbonGroup56.Size = New System.Drawing.Size(243, 112)
        Me.RibbonGroup56.TabIndex = 0
        Me.RibbonGroup56.Text = "Costs"
        '
        'ButtonGroup7
        '
        Me.ButtonGroup7.Controls.Add(Me.CHK_Cost_Calc)
        Me.ButtonGroup7.Controls.Add(Me.LabelCalculateCosts)
        Me.ButtonGroup7.Id = "ButtonGroup7"
        Me.ButtonGroup7.Location = New System.Drawing.Point(4, 4)
        Me.ButtonGroup7.Name = "ButtonGroup7"
        Me.ButtonGroup7.Size = New System.Drawing.Size(123, 22)
        Me.ButtonGroup7.TabIndex = 0
        '
        'CHK_Cost_Calc
        '
        Me.CHK_Cost_Calc.Id = "CHK_Cost_Calc"
        Me.CHK_Cost_Calc.Location = New System.Drawing.Point(1, 1)
        Me.CHK_Cost_Calc.Name = "CHK_Cost_Calc"
        Me.CHK_Cost_Calc.Size = New System.Drawing.Size(18, 20)
        Me.CHK_Cost_Calc.TabIndex = 0
        Me.CHK_Cost_Calc.Text = ""
        '
        'LabelCalculateCosts
        '
        Me.LabelCalculateCosts.Id = "LabelCalculateCosts"
        Me.LabelCalculateCosts.Location = New System.Drawing.Point(19, 1)
        Me.LabelCalculateCosts.Name = "LabelCalculateCosts"
        Me.LabelCalculateCosts.Size = New System.Drawing.Size(103, 20)
        Me.LabelCalculateCosts.TabIndex = 1
        Me.LabelCalculateCosts.Text = "Calculate Costs"
        '
        'ButtonGroup8
        '
        Me.ButtonGroup8.Controls.Add(Me.CHK_Schedule_Use)
        Me.ButtonGroup8.Controls.Add(Me.LabelEstimateProjSch)
        Me.ButtonGroup8.Id = "ButtonGroup8"
        Me.ButtonGroup8.Location = New System.Drawing.Point(4, 28)
        Me.ButtonGroup8.Name = "ButtonGroup8"
        Me.ButtonGroup8.Size = New System.Drawing.Size(135, 22)
        Me.ButtonGroup8.TabIndex = 1
        '
        'CHK_Schedule_Use
        '
        Me.CHK_Schedule_Use.Id = "CHK_Schedule_Use"
        Me.CHK_Schedule_Use.Location = New System.Drawing.Point(1, 1)
        Me.CHK_Schedule_Use.Name = "CHK_Schedule_Use"
        Me.CHK_Schedule_Use.Size = New System.Drawing.Size(18, 20)
        Me.CHK_Schedule_Use.TabIndex = 0
        Me.CHK_Schedule_Use.Text = ""
        '
        'LabelEstimateProjSch
        '
        Me.LabelEstimateProjSch.Id = "LabelEstimateProjSch"
        Me.LabelEstimateProjSch.Location = New System.Drawing.Point(19, 1)
        Me.LabelEstimateProjSch.Name = "LabelEstimateProjSch"
        Me.LabelEstimateProjSch.Size = New System.Drawing.Size(115, 20)
        Me.LabelEstimateProjSch.TabIndex = 1
        Me.LabelEstimateProjSch.Text = "Estimate Schedule"
        '
        'RBTN_CostOptions
        '
        Me.RBTN_CostOptions.Id = "RBTN_CostOptions"
        Me.RBTN_CostOptions.Location = New System.Drawing.Point(4, 52)
        Me.RBTN_CostOptions.Name = "RBTN_CostOptions"
        Me.RBTN_CostOptions.Size = New System.Drawing.Size(94, 22)
        Me.RBTN_CostOptions.TabIndex = 2
        Me.RBTN_CostOptions.Text = "Cost Options"
        '
        'Separator30
        '
        Me.Separator30.Id = "Separator30"
        Me.Separator30.Location = New System.Drawing.Point(141, 4)
        Me.Separator30.Name = "Separator30"
        Me.Separator30.Size = New System.Drawing.Size(6, 70)
        Me.Separator30.TabIndex = 3
        '
        'RBTN_Crews
        '
        Me.RBTN_Crews.Id = "RBTN_Crews"
        Me.RBTN_Crews.Location = New System.Drawing.Point(149, 4)
        Me.RBTN_Crews.Name = "RBTN_Crews"
        Me.RBTN_Crews.Size = New System.Drawing.Size(51, 22)
        Me.RBTN_Crews.TabIndex = 4
        Me.RBTN_Crews.Text = "Crews"
        '
        'RBTN_StageTimes
        '
        Me.RBTN_StageTimes.Id = "RBTN_StageTimes"
        Me.RBTN_StageTimes.Location = New System.Drawing.Point(149, 28)
        Me.RBTN_StageTimes.Name = "RBTN_StageTimes"
        Me.RBTN_StageTimes.Size = New System.Drawing.Size(88, 22)
        Me.RBTN_StageTimes.TabIndex = 5
        Me.RBTN_StageTimes.Text = "Stage Times"
        '
        'RBTN_Expenses
        '
        Me.RBTN_Expenses.Id = "RBTN_Expenses"
        Me.RBTN_Expenses.Location = New System.Drawing.Point(149, 52)
        Me.RBTN_Expenses.Name = "RBTN_Expenses"
        Me.RBTN_Expenses.Size = New System.Drawing.Size(69, 22)
        Me.RBTN_Expenses.TabIndex = 6
        Me.RBTN_Expenses.Text = "Expenses"
        '
        'RibbonTabPage13
        '
        Me.RibbonTabPage13.Controls.Add(Me.RibbonGroup8)
        Me.RibbonTabPage13.Controls.Add(Me.RibbonGroup61)
        Me.RibbonTabPage13.Controls.Add(Me.RibbonGroup62)
        Me.RibbonTabPage13.Controls.Add(Me.RibbonGroup63)
        Me.RibbonTabPage13.Controls.Add(Me.RibbonGroup64)
        Me.RibbonTabPage13.Controls.Add(Me.RibbonGroup66)
        Me.RibbonTabPage13.Controls.Add(Me.RibbonGroup65)
        Me.RibbonTabPage13.Controls.Add(Me.RibbonGroup1)
        Me.RibbonTabPage13.Controls.Add(Me.RibbonGroup2)
        Me.RibbonTabPage13.Id = "RibbonTabPage13"
        Me.RibbonTabPage13.Name = "RibbonTabPage13"
        Me.RibbonTabPage13.TabIndex = 14
        Me.RibbonTabPage13.Text = "View"
        '
        'RibbonGroup8
        '
        Me.RibbonGroup8.Controls.Add(Me.ButtonGroup1)
        Me.RibbonGroup8.Controls.Add(Me.ButtonGroup2)
        Me.RibbonGroup8.Id = "RibbonGroup8"
        Me.RibbonGroup8.Location = New System.Drawing.Point(3, 2)
        Me.RibbonGroup8.Name = "RibbonGroup8"
        Me.RibbonGroup8.Size = New System.Drawing.Size(340, 112)
        Me.RibbonGroup8.TabIndex = 0
        Me.RibbonGroup8.Text = "Show"
        '
        'ButtonGroup1
        '
        Me.ButtonGroup1.Controls.Add(Me.RBTN_Show_CF)
        Me.ButtonGroup1.Controls.Add(Me.RBTN_Show_Dim)
        Me.ButtonGroup1.Controls.Add(Me.RBTN_Show_Assumptions)
        Me.ButtonGroup1.Controls.Add(Me.RBTN_ShowXY)
        Me.ButtonGroup1.Controls.Add(Me.btnAxesOn2)
        Me.ButtonGroup1.Controls.Add(Me.RBTN_Snap)
        Me.ButtonGroup1.Id = "ButtonGroup1"
        Me.ButtonGroup1.Location = New System.Drawing.Point(4, 4)
        Me.ButtonGroup1.Name = "ButtonGroup1"
        Me.ButtonGroup1.Size = New System.Drawing.Size(330, 24)
        Me.ButtonGroup1.TabIndex = 0
        '
        'RBTN_Show_CF
        '
        Me.RBTN_Show_CF.Id = "RBTN_Show_CF"
        Me.RBTN_Show_CF.Location = New System.Drawing.Point(1, 1)
        Me.RBTN_Show_CF.Name = "RBTN_Show_CF"
        Me.RBTN_Show_CF.Size = New System.Drawing.Size(48, 22)
        Me.RBTN_Show_CF.TabIndex = 0
        Me.RBTN_Show_CF.Text = "CF"
        '
        'RBTN_Show_Dim
        '
        Me.RBTN_Show_Dim.Id = "RBTN_Show_Dim"
        Me.RBTN_Show_Dim.Location = New System.Drawing.Point(49, 1)
        Me.RBTN_Show_Dim.Name = "RBTN_Show_Dim"
        Me.RBTN_Show_Dim.Size = New System.Drawing.Size(48, 22)
        Me.RBTN_Show_Dim.TabIndex = 1
        Me.RBTN_Show_Dim.Text = "Dim"
        '
        'RBTN_Show_Assumptions
        '
        Me.RBTN_Show_Assumptions.Id = "RBTN_Show_Assumptions"
        Me.RBTN_Show_Assumptions.Location = New System.Drawing.Point(97, 1)
        Me.RBTN_Show_Assumptions.Name = "RBTN_Show_Assumptions"
        Me.RBTN_Show_Assumptions.Size = New System.Drawing.Size(88, 22)
        Me.RBTN_Show_Assumptions.TabIndex = 2
        Me.RBTN_Show_Assumptions.Text = "Assumptions"
        '
        'RBTN_ShowXY
        '
        Me.RBTN_ShowXY.Id = "RBTN_ShowXY"
        Me.RBTN_ShowXY.Location = New System.Drawing.Point(185, 1)
        Me.RBTN_ShowXY.Name = "RBTN_ShowXY"
        Me.RBTN_ShowXY.Size = New System.Drawing.Size(48, 22)
        Me.RBTN_ShowXY.TabIndex = 3
        Me.RBTN_ShowXY.Text = "XY"
        '
        'btnAxesOn2
        '
        Me.btnAxesOn2.Id = "btnAxesOn2"
        Me.btnAxesOn2.Location = New System.Drawing.Point(233, 1)
        Me.btnAxesOn2.Name = "btnAxesOn2"
        Me.btnAxesOn2.Size = New System.Drawing.Size(48, 22)
        Me.btnAxesOn2.TabIndex = 4
        Me.btnAxesOn2.Text = "Axes"
        '
        'RBTN_Snap
        '
        Me.RBTN_Snap.Id = "RBTN_Snap"
        Me.RBTN_Snap.Location = New System.Drawing.Point(281, 1)
        Me.RBTN_Snap.Name = "RBTN_Snap"
        Me.RBTN_Snap.Size = New System.Drawing.Size(48, 22)
        Me.RBTN_Snap.TabIndex = 5
        Me.RBTN_Snap.Text = "Snap"
        '
        'ButtonGroup2
        '
        Me.ButtonGroup2.Controls.Add(Me.RBTN_ZoomIn)
        Me.ButtonGroup2.Controls.Add(Me.RBTN_ZoomOut)
        Me.ButtonGroup2.Controls.Add(Me.RBTN_ZoomAll)
        Me.ButtonGroup2.Id = "ButtonGroup2"
        Me.ButtonGroup2.Location = New System.Drawing.Point(4, 28)
        Me.ButtonGroup2.Name = "ButtonGroup2"
        Me.ButtonGroup2.Size = New System.Drawing.Size(203, 24)
        Me.ButtonGroup2.TabIndex = 1
        '
        'RBTN_ZoomIn
        '
        Me.RBTN_ZoomIn.Id = "RBTN_ZoomIn"
        Me.RBTN_ZoomIn.Location = New System.Drawing.Point(1, 1)
        Me.RBTN_ZoomIn.Name = "RBTN_ZoomIn"
        Me.RBTN_ZoomIn.Size = New System.Drawing.Size(63, 22)
        Me.RBTN_ZoomIn.TabIndex = 0
        Me.RBTN_ZoomIn.Text = "Zoom In"
        '
        'RBTN_ZoomOut
        '
        Me.RBTN_ZoomOut.Id = "RBTN_ZoomOut"
        Me.RBTN_ZoomOut.Location = New System.Drawing.Point(64, 1)
        Me.RBTN_ZoomOut.Name = "RBTN_ZoomOut"
        Me.RBTN_ZoomOut.Size = New System.Drawing.Size(69, 22)
        Me.RBTN_ZoomOut.TabIndex = 1
        Me.RBTN_ZoomOut.Text = "Zoom Out"
        '
        'RBTN_ZoomAll
        '
        Me.RBTN_ZoomAll.Id = "RBTN_ZoomAll"
        Me.RBTN_ZoomAll.Location = New System.Drawing.Point(133, 1)
        Me.RBTN_ZoomAll.Name = "RBTN_ZoomAll"
        Me.RBTN_ZoomAll.Size = New System.Drawing.Size(69, 22)
        Me.RBTN_ZoomAll.TabIndex = 2
        Me.RBTN_ZoomAll.Text = "Zoom All"
        '
        'RibbonGroup61
        '
        Me.RibbonGroup61.Controls.Add(Me.btnGRID)
        Me.RibbonGroup61.Controls.Add(Me.btnSNAP)
        Me.RibbonGroup61.Controls.Add(Me.btnSnapOption)
        Me.RibbonGroup61.Controls.Add(Me.btnAxesOnOff)
        Me.RibbonGroup61.Id = "RibbonGroup61"
        Me.RibbonGroup61.Location = New System.Drawing.Point(346, 2)
        Me.RibbonGroup61.Name = "RibbonGroup61"
        Me.RibbonGroup61.Size = New System.Drawing.Size(154, 112)
        Me.RibbonGroup61.TabIndex = 1
        Me.RibbonGroup61.Text = "Grid"
        '
        'btnGRID
        '
        Me.btnGRID.Id = "btnGRID"
        Me.btnGRID.Location = New System.Drawing.Point(4, 4)
        Me.btnGRID.Name = "btnGRID"
        Me.btnGRID.Size = New System.Drawing.Size(48, 22)
        Me.btnGRID.TabIndex = 0
        Me.btnGRID.Text = "Grid"
        '
        'btnSNAP
        '
        Me.btnSNAP.Id = "btnSNAP"
        Me.btnSNAP.Location = New System.Drawing.Point(4, 28)
        Me.btnSNAP.Name = "btnSNAP"
        Me.btnSNAP.Size = New System.Drawing.Size(48, 22)
        Me.btnSNAP.TabIndex = 1
        Me.btnSNAP.Text = "Snap"
        '
        'btnSnapOption
        '
        Me.btnSnapOption.Id = "btnSnapOption"
        Me.btnSnapOption.Location = New System.Drawing.Point(4, 52)
        Me.btnSnapOption.Name = "btnSnapOption"
        Me.btnSnapOption.Size = New System.Drawing.Size(94, 22)
        Me.btnSnapOption.TabIndex = 2
        Me.btnSnapOption.Text = "Snap Options"
        '
        'btnAxesOnOff
        '
        Me.btnAxesOnOff.Id = "btnAxesOnOff"
        Me.btnAxesOnOff.Location = New System.Drawing.Point(100, 4)
        Me.btnAxesOnOff.Name = "btnAxesOnOff"
        Me.btnAxesOnOff.Size = New System.Drawing.Size(48, 22)
        Me.btnAxesOnOff.TabIndex = 3
        Me.btnAxesOnOff.Text = "Axes"
        '
        'RibbonGroup62
        '
        Me.RibbonGroup62.Controls.Add(Me.ToolBarButton45N)
        Me.RibbonGroup62.Controls.Add(Me.ToolBarButton46N)
        Me.RibbonGroup62.Controls.Add(Me.ToolBarButton47N)
        Me.RibbonGroup62.Controls.Add(Me.ToolBarButton48N)
        Me.RibbonGroup62.Controls.Add(Me.TOG_Zoom1to1)
        Me.RibbonGroup62.Id = "RibbonGroup62"
        Me.RibbonGroup62.Location = New System.Drawing.Point(503, 2)
        Me.RibbonGroup62.Name = "RibbonGroup62"
        Me.RibbonGroup62.Size = New System.Drawing.Size(175, 112)
        Me.RibbonGroup62.TabIndex = 2
        Me.RibbonGroup62.Text = "Zoom"
        '
        'ToolBarButton45N
        '
        Me.ToolBarButton45N.Id = "ToolBarButton45N"
        Me.ToolBarButton45N.Location = New System.Drawing.Point(4, 4)
        Me.ToolBarButton45N.Name = "ToolBarButton45N"
        Me.ToolBarButton45N.Size = New System.Drawing.Size(63, 22)
        Me.ToolBarButton45N.TabIndex = 0
        Me.ToolBarButton45N.Text = "Zoom In"
        '
        'ToolBarButton46N
        '
        Me.ToolBarButton46N.Id = "ToolBarButton46N"
        Me.ToolBarButton46N.Location = New System.Drawing.Point(4, 28)
        Me.ToolBarButton46N.Name = "ToolBarButton46N"
        Me.ToolBarButton46N.Size = New System.Drawing.Size(69, 22)
        Me.ToolBarButton46N.TabIndex = 1
        Me.ToolBarButton46N.Text = "Zoom Out"
        '
        'ToolBarButton47N
        '
        Me.ToolBarButton47N.Id = "ToolBarButton47N"
        Me.ToolBarButton47N.Location = New System.Drawing.Point(4, 52)
        Me.ToolBarButton47N.Name = "ToolBarButton47N"
        Me.ToolBarButton47N.Size = New System.Drawing.Size(48, 22)
        Me.ToolBarButton47N.TabIndex = 2
        Me.ToolBarButton47N.Text = "Pan"
        '
        'ToolBarButton48N
        '
        Me.ToolBarButton48N.Id = "ToolBarButton48N"
        Me.ToolBarButton48N.Location = New System.Drawing.Point(75, 4)
        Me.ToolBarButton48N.Name = "ToolBarButton48N"
        Me.ToolBarButton48N.Size = New System.Drawing.Size(94, 22)
        Me.ToolBarButton48N.TabIndex = 3
        Me.ToolBarButton48N.Text = "Zoom Extents"
        '
        'TOG_Zoom1to1
        '
        Me.TOG_Zoom1to1.Id = "TOG_Zoom1to1"
        Me.TOG_Zoom1to1.Location = New System.Drawing.Point(75, 28)
        Me.TOG_Zoom1to1.Name = "TOG_Zoom1to1"
        Me.TOG_Zoom1to1.Size = New System.Drawing.Size(48, 22)
        Me.TOG_Zoom1to1.TabIndex = 4
        Me.TOG_Zoom1to1.Text = "1:1"
        '
        'RibbonGroup63
        '
        Me.RibbonGroup63.Controls.Add(Me.ToolBarButton45NN)
        Me.RibbonGroup63.Controls.Add(Me.ToolBarButton46NN)
        Me.RibbonGroup63.Controls.Add(Me.ToolBarButton47NN)
        Me.RibbonGroup63.Controls.Add(Me.TLB_ShowAssumptions)
        Me.RibbonGroup63.Controls.Add(Me.TLB_ShowKaKp)
        Me.RibbonGroup63.Id = "RibbonGroup63"
        Me.RibbonGroup63.Location = New System.Drawing.Point(681, 2)
        Me.RibbonGroup63.Name = "RibbonGroup63"
        Me.RibbonGroup63.Size = New System.Drawing.Size(182, 112)
        Me.RibbonGroup63.TabIndex = 3
        Me.RibbonGroup63.Text = "Display"
        '
        'ToolBarButton45NN
        '
        Me.ToolBarButton45NN.Id = "ToolBarButton45NN"
        Me.ToolBarButton45NN.Location = New System.Drawing.Point(4, 4)
        Me.ToolBarButton45NN.Name = "ToolBarButton45NN"
        Me.ToolBarButton45NN.Size = New System.Drawing.Size(82, 22)
        Me.ToolBarButton45NN.TabIndex = 0
        Me.ToolBarButton45NN.Text = "Dimensions"
        '
        'ToolBarButton46NN
        '
        Me.ToolBarButton46NN.Id = "ToolBarButton46NN"
        Me.ToolBarButton46NN.Location = New System.Drawing.Point(4, 28)
        Me.ToolBarButton46NN.Name = "ToolBarButton46NN"
        Me.ToolBarButton46NN.Size = New System.Drawing.Size(57, 22)
        Me.ToolBarButton46NN.TabIndex = 1
        Me.ToolBarButton46NN.Text = "Labels"
        '
        'ToolBarButton47NN
        '
        Me.ToolBarButton47NN.Id = "ToolBarButton47NN"
        Me.ToolBarButton47NN.Location = New System.Drawing.Point(4, 52)
        Me.ToolBarButton47NN.Name = "ToolBarButton47NN"
        Me.ToolBarButton47NN.Size = New System.Drawing.Size(51, 22)
        Me.ToolBarButton47NN.TabIndex = 2
        Me.ToolBarButton47NN.Text = "Loads"
        '
        'TLB_ShowAssumptions
        '
        Me.TLB_ShowAssumptions.Id = "TLB_ShowAssumptions"
        Me.TLB_ShowAssumptions.Location = New System.Drawing.Point(88, 4)
        Me.TLB_ShowAssumptions.Name = "TLB_ShowAssumptions"
        Me.TLB_ShowAssumptions.Size = New System.Drawing.Size(88, 22)
        Me.TLB_ShowAssumptions.TabIndex = 3
        Me.TLB_ShowAssumptions.Text = "Assumptions"
        '
        'TLB_ShowKaKp
        '
        Me.TLB_ShowKaKp.Id = "TLB_ShowKaKp"
        Me.TLB_ShowKaKp.Location = New System.Drawing.Point(88, 28)
        Me.TLB_ShowKaKp.Name = "TLB_ShowKaKp"
        Me.TLB_ShowKaKp.Size = New System.Drawing.Size(51, 22)
        Me.TLB_ShowKaKp.TabIndex = 4
        Me.TLB_ShowKaKp.Text = "Ka/Kp"
        '
        'RibbonGroup64
        '
        Me.RibbonGroup64.Controls.Add(Me.ButtonGroup4)
        Me.RibbonGroup64.Id = "RibbonGroup64"
        Me.RibbonGroup64.Location = New System.Drawing.Point(866, 2)
        Me.RibbonGroup64.Name = "RibbonGroup64"
        Me.RibbonGroup64.Size = New System.Drawing.Size(192, 112)
        Me.RibbonGroup64.TabIndex = 4
        Me.RibbonGroup64.Text = "Views"
        '
        'ButtonGroup4
        '
        Me.ButtonGroup4.Controls.Add(Me.TLSTR_TopView)
        Me.ButtonGroup4.Controls.Add(Me.TLSTR_2Dplan)
        Me.ButtonGroup4.Controls.Add(Me.TLSTR_3D)
        Me.ButtonGroup4.Id = "ButtonGroup4"
        Me.ButtonGroup4.Location = New System.Drawing.Point(4, 4)
        Me.ButtonGroup4.Name = "ButtonGroup4"
        Me.ButtonGroup4.Size = New System.Drawing.Size(182, 24)
        Me.ButtonGroup4.TabIndex = 0
        '
        'TLSTR_TopView
        '
        Me.TLSTR_TopView.Id = "TLSTR_TopView"
        Me.TLSTR_TopView.Location = New System.Drawing.Point(1, 1)
        Me.TLSTR_TopView.Name = "TLSTR_TopView"
        Me.TLSTR_TopView.Size = New System.Drawing.Size(69, 22)
        Me.TLSTR_TopView.TabIndex = 0
        Me.TLSTR_TopView.Text = "Top View"
        '
        'TLSTR_2Dplan
        '
        Me.TLSTR_2Dplan.Id = "TLSTR_2Dplan"
        Me.TLSTR_2Dplan.Location = New System.Drawing.Point(70, 1)
        Me.TLSTR_2Dplan.Name = "TLSTR_2Dplan"
        Me.TLSTR_2Dplan.Size = New System.Drawing.Size(63, 22)
        Me.TLSTR_2Dplan.TabIndex = 1
        Me.TLSTR_2Dplan.Text = "2D Plan"
        '
        'TLSTR_3D
        '
        Me.TLSTR_3D.Id = "TLSTR_3D"
        Me.TLSTR_3D.Location = New System.Drawing.Point(133, 1)
        Me.TLSTR_3D.Name = "TLSTR_3D"
        Me.TLSTR_3D.Size = New System.Drawing.Size(48, 22)
        Me.TLSTR_3D.TabIndex = 2
        Me.TLSTR_3D.Text = "3D"
        '
        'RibbonGroup66
        '
        Me.RibbonGroup66.Controls.Add(Me.MNU_Gen3D)
        Me.RibbonGroup66.Id = "RibbonGroup66"
        Me.RibbonGroup66.Location = New System.Drawing.Point(1061, 2)
        Me.RibbonGroup66.Name = "RibbonGroup66"
        Me.RibbonGroup66.Size = New System.Drawing.Size(98, 112)
        Me.RibbonGroup66.TabIndex = 5
        Me.RibbonGroup66.Text = "3D"
        '
        'MNU_Gen3D
        '
        Me.MNU_Gen3D.Id = "MNU_Gen3D"
        Me.MNU_Gen3D.Location = New System.Drawing.Point(4, 4)
        Me.MNU_Gen3D.Name = "MNU_Gen3D"
        Me.MNU_Gen3D.Size = New System.Drawing.Size(88, 72)
        Me.MNU_Gen3D.TabIndex = 0
        Me.MNU_Gen3D.Text = "Generate 3D"
        '
        'RibbonGroup65
        '
        Me.RibbonGroup65.Controls.Add(Me.Label19)
        Me.RibbonGroup65.Controls.Add(Me.CBX_DrawItemToGraphics)
        Me.RibbonGroup65.Id = "RibbonGroup65"
        Me.RibbonGroup65.Location = New System.Drawing.Point(1162, 2)
        Me.RibbonGroup65.Name = "RibbonGroup65"
        Me.RibbonGroup65.Size = New System.Drawing.Size(160, 112)
        Me.RibbonGroup65.TabIndex = 6
        Me.RibbonGroup65.Text = "Draw"
        '
        'Label19
        '
        Me.Label19.Id = "Label19"
        Me.Label19.Location = New System.Drawing.Point(4, 4)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(72, 20)
        Me.Label19.TabIndex = 0
        Me.Label19.Text = "Copy item:"
        '
        'CBX_DrawItemToGraphics
        '
        Me.CBX_DrawItemToGraphics.Id = "CBX_DrawItemToGraphics"
        Me.CBX_DrawItemToGraphics.Items.AddRange(New Object() {"Wall", "Support", "Line load", "Soil layers", "Surface point", "Surface line", "Boring", "Water table", "Footing", "Surcharge"})
        Me.CBX_DrawItemToGraphics.Location = New System.Drawing.Point(4, 28)
        Me.CBX_DrawItemToGraphics.Name = "CBX_DrawItemToGraphics"
        Me.CBX_DrawItemToGraphics.Size = New System.Drawing.Size(150, 22)
        Me.CBX_DrawItemToGraphics.TabIndex = 1
        Me.CBX_DrawItemToGraphics.TextEditorWidth = 150
        '
        'RibbonGroup1
        '
        Me.RibbonGroup1.Controls.Add(Me.RDROP_Legend)
        Me.RibbonGroup1.Controls.Add(Me.MNU_DIS_MOM_SHEAR)
        Me.RibbonGroup1.Controls.Add(Me.MNU_DIS_PRESSURES)
        Me.RibbonGroup1.Controls.Add(Me.RDROP_DisplayResults)
        Me.RibbonGroup1.Id = "RibbonGroup1"
        Me.RibbonGroup1.Location = New System.Drawing.Point(1325, 2)
        Me.RibbonGroup1.Name = "RibbonGroup1"
        Me.RibbonGroup1.Size = New System.Drawing.Size(179, 112)
        Me.RibbonGroup1.TabIndex = 7
        Me.RibbonGroup1.Text = "Result Display"
        '
        'RDROP_Legend
        '
        Me.RDROP_Legend.Id = "RDROP_Legend"
        Me.RDROP_Legend.Location = New System.Drawing.Point(4, 4)
        Me.RDROP_Legend.Name = "RDROP_Legend"
        Me.RDROP_Legend.Size = New System.Drawing.Size(65, 22)
        Me.RDROP_Legend.TabIndex = 0
        Me.RDROP_Legend.Text = "Legend"
        Me.RDROP_Legend.Popup = Me.PopupMenu25
        '
        'MNU_DIS_MOM_SHEAR
        '
        Me.MNU_DIS_MOM_SHEAR.Id = "MNU_DIS_MOM_SHEAR"
        Me.MNU_DIS_MOM_SHEAR.Location = New System.Drawing.Point(4, 28)
        Me.MNU_DIS_MOM_SHEAR.Name = "MNU_DIS_MOM_SHEAR"
        Me.MNU_DIS_MOM_SHEAR.Size = New System.Drawing.Size(108, 22)
        Me.MNU_DIS_MOM_SHEAR.TabIndex = 1
        Me.MNU_DIS_MOM_SHEAR.Text = "Moments/Shear"
        Me.MNU_DIS_MOM_SHEAR.Popup = Me.PopupMenu26
        '
        'MNU_DIS_PRESSURES
        '
        Me.MNU_DIS_PRESSURES.Id = "MNU_DIS_PRESSURES"
        Me.MNU_DIS_PRESSURES.Location = New System.Drawing.Point(4, 52)
        Me.MNU_DIS_PRESSURES.Name = "MNU_DIS_PRESSURES"
        Me.MNU_DIS_PRESSURES.Size = New System.Drawing.Size(83, 22)
        Me.MNU_DIS_PRESSURES.TabIndex = 2
        Me.MNU_DIS_PRESSURES.Text = "Pressures"
        Me.MNU_DIS_PRESSURES.Popup = Me.PopupMenu27
        '
        'RDROP_DisplayResults
        '
        Me.RDROP_DisplayResults.Id = "RDROP_DisplayResults"
        Me.RDROP_DisplayResults.Location = New System.Drawing.Point(114, 4)
        Me.RDROP_DisplayResults.Name = "RDROP_DisplayResults"
        Me.RDROP_DisplayResults.Size = New System.Drawing.Size(59, 22)
        Me.RDROP_DisplayResults.TabIndex = 3
        Me.RDROP_DisplayResults.Text = "Walls"
        Me.RDROP_DisplayResults.Popup = Me.PopupMenu28
        '
        'RibbonGroup2
        '
        Me.RibbonGroup2.Controls.Add(Me.BTN_ShowTransparent)
        Me.RibbonGroup2.Controls.Add(Me.Panel1)
        Me.RibbonGroup2.Id = "RibbonGroup2"
        Me.RibbonGroup2.Location = New System.Drawing.Point(1507, 2)
        Me.RibbonGroup2.Name = "RibbonGroup2"
        Me.RibbonGroup2.Size = New System.Drawing.Size(121, 112)
        Me.RibbonGroup2.TabIndex = 8
        Me.RibbonGroup2.Text = "Transparency"
        '
        'BTN_ShowTransparent
        '
        Me.BTN_ShowTransparent.Id = "BTN_ShowTransparent"
        Me.BTN_ShowTransparent.Location = New System.Drawing.Point(4, 4)
        Me.BTN_ShowTransparent.Name = "BTN_ShowTransparent"
        Me.BTN_ShowTransparent.Size = New System.Drawing.Size(88, 22)
        Me.BTN_ShowTransparent.TabIndex = 0
        Me.BTN_ShowTransparent.Text = "Transparent"
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.Transparent_HScrollBar1)
        Me.Panel1.Id = "Panel1"
        Me.Panel1.Location = New System.Drawing.Point(94, 4)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(21, 74)
        Me.Panel1.TabIndex = 1
        Me.Panel1.UseVisualThemeForBackground = True
        '
        'Transparent_HScrollBar1
        '
        Me.Transparent_HScrollBar1.Id = "Transparent_HScrollBar1"
        Me.Transparent_HScrollBar1.Location = New System.Drawing.Point(1, 1)
        Me.Transparent_HScrollBar1.Name = "Transparent_HScrollBar1"
        Me.Transparent_HScrollBar1.Size = New System.Drawing.Size(17, 70)
        Me.Transparent_HScrollBar1.TabIndex = 0
        Me.Transparent_HScrollBar1.LargeChange = 10
        Me.Transparent_HScrollBar1.Maximum = 109
        Me.Transparent_HScrollBar1.Value = 50
        '
        'RibbonTabPage9
        '
        Me.RibbonTabPage9.Controls.Add(Me.panelLocale)
        Me.RibbonTabPage9.Controls.Add(Me.RibbonGroup12)
        Me.RibbonTabPage9.Controls.Add(Me.GRB_BatchOptions)
        Me.RibbonTabPage9.Id = "RibbonTabPage9"
        Me.RibbonTabPage9.Name = "RibbonTabPage9"
        Me.RibbonTabPage9.TabIndex = 15
        Me.RibbonTabPage9.Text = "Settings"
        '
        'panelLocale
        '
        Me.panelLocale.Controls.Add(Me.listLanguages)
        Me.panelLocale.Controls.Add(Me.listMeasurementUnits)
        Me.panelLocale.Id = "panelLocale"
        Me.panelLocale.Location = New System.Drawing.Point(3, 2)
        Me.panelLocale.Name = "panelLocale"
        Me.panelLocale.Size = New System.Drawing.Size(221, 112)
        Me.panelLocale.TabIndex = 0
        Me.panelLocale.Text = "Language and Units"
        '
        'listLanguages
        '
        Me.listLanguages.Id = "listLanguages"
        Me.listLanguages.Location = New System.Drawing.Point(4, 4)
        Me.listLanguages.Name = "listLanguages"
        Me.listLanguages.Size = New System.Drawing.Size(211, 22)
        Me.listLanguages.TabIndex = 0
        Me.listLanguages.LabelText = "Language:"
        Me.listLanguages.TextEditorWidth = 150
        '
        'listMeasurementUnits
        '
        Me.listMeasurementUnits.Id = "listMeasurementUnits"
        Me.listMeasurementUnits.Items.AddRange(New Object() {"English Units (kips, ft, inches)", "Metric Units (kN, m, cm)", "Metric Units (N, m, mm)", "Engineering Metric Units (Tons, m, cm)", "Engineering Metric Units (kgf, m, cm)", "Consistent SI (kN, m, m)"})
        Me.listMeasurementUnits.Location = New System.Drawing.Point(4, 28)
        Me.listMeasurementUnits.Name = "listMeasurementUnits"
        Me.listMeasurementUnits.Size = New System.Drawing.Size(193, 22)
        Me.listMeasurementUnits.TabIndex = 1
        Me.listMeasurementUnits.LabelText = "Units:"
        Me.listMeasurementUnits.TextEditorWidth = 150
        '
        'RibbonGroup12
        '
        Me.RibbonGroup12.Controls.Add(Me.btnSettings)
        Me.RibbonGroup12.Controls.Add(Me.Separator31)
        Me.RibbonGroup12.Id = "RibbonGroup12"
        Me.RibbonGroup12.Location = New System.Drawing.Point(227, 2)
        Me.RibbonGroup12.Name = "RibbonGroup12"
        Me.RibbonGroup12.Size = New System.Drawing.Size(87, 112)
        Me.RibbonGroup12.TabIndex = 1
        Me.RibbonGroup12.Text = "Settings"
        '
        'btnSettings
        '
        Me.btnSettings.Id = "btnSettings"
        Me.btnSettings.Location = New System.Drawing.Point(4, 4)
        Me.btnSettings.Name = "btnSettings"
        Me.btnSettings.Size = New System.Drawing.Size(69, 72)
        Me.btnSettings.TabIndex = 0
        Me.btnSettings.Text = "Settings"
        '
        'Separator31
        '
        Me.Separator31.Id = "Separator31"
        Me.Separator31.Location = New System.Drawing.Point(75, 4)
        Me.Separator31.Name = "Separator31"
        Me.Separator31.Size = New System.Drawing.Size(6, 70)
        Me.Separator31.TabIndex = 1
        '
        'GRB_BatchOptions
        '
        Me.GRB_BatchOptions.Controls.Add(Me.BTN_PerformBatchTesting)
        Me.GRB_BatchOptions.Controls.Add(Me.BTN_CompareBatchFiles)
        Me.GRB_BatchOptions.Controls.Add(Me.BTN_BatchForm)
        Me.GRB_BatchOptions.Id = "GRB_BatchOptions"
        Me.GRB_BatchOptions.Location = New System.Drawing.Point(317, 2)
        Me.GRB_BatchOptions.Name = "GRB_BatchOptions"
        Me.GRB_BatchOptions.Size = New System.Drawing.Size(147, 112)
        Me.GRB_BatchOptions.TabIndex = 2
        Me.GRB_BatchOptions.Text = "Batch"
        '
        'BTN_PerformBatchTesting
        '
        Me.BTN_PerformBatchTesting.Id = "BTN_PerformBatchTesting"
        Me.BTN_PerformBatchTesting.Location = New System.Drawing.Point(4, 4)
        Me.BTN_PerformBatchTesting.Name = "BTN_PerformBatchTesting"
        Me.BTN_PerformBatchTesting.Size = New System.Drawing.Size(82, 22)
        Me.BTN_PerformBatchTesting.TabIndex = 0
        Me.BTN_PerformBatchTesting.Text = "Batch Test"
        '
        'BTN_CompareBatchFiles
        '
        Me.BTN_CompareBatchFiles.Id = "BTN_CompareBatchFiles"
        Me.BTN_CompareBatchFiles.Location = New System.Drawing.Point(4, 28)
        Me.BTN_CompareBatchFiles.Name = "BTN_CompareBatchFiles"
        Me.BTN_CompareBatchFiles.Size = New System.Drawing.Size(137, 22)
        Me.BTN_CompareBatchFiles.TabIndex = 1
        Me.BTN_CompareBatchFiles.Text = "Compare Batch Files"
        '
        'BTN_BatchForm
        '
        Me.BTN_BatchForm.Id = "BTN_BatchForm"
        Me.BTN_BatchForm.Location = New System.Drawing.Point(4, 52)
        Me.BTN_BatchForm.Name = "BTN_BatchForm"
        Me.BTN_BatchForm.Size = New System.Drawing.Size(82, 22)
        Me.BTN_BatchForm.TabIndex = 2
        Me.BTN_BatchForm.Text = "Batch Form"
        '
        'RibbonTabPage14
        '
        Me.RibbonTabPage14.Controls.Add(Me.RibbonGroup14)
        Me.RibbonTabPage14.Controls.Add(Me.RibbonGroup15)
        Me.RibbonTabPage14.Controls.Add(Me.RibbonGroup6)
        Me.RibbonTabPage14.Id = "RibbonTabPage14"
        Me.RibbonTabPage14.Name = "RibbonTabPage14"
        Me.RibbonTabPage14.TabIndex = 16
        Me.RibbonTabPage14.Text = "Help"
        '
        'RibbonGroup14
        '
        Me.RibbonGroup14.Controls.Add(Me.BTN_OpenHelpManual)
        Me.RibbonGroup14.Controls.Add(Me.BTN_OpenTheoryMan)
        Me.RibbonGroup14.Controls.Add(Me.BTN_OpenDocs)
        Me.RibbonGroup14.Controls.Add(Me.BTN_Tutorials)
        Me.RibbonGroup14.Controls.Add(Me.BTN_WhatIsNew)
        Me.RibbonGroup14.Id = "RibbonGroup14"
        Me.RibbonGroup14.Location = New System.Drawing.Point(3, 2)
        Me.RibbonGroup14.Name = "RibbonGroup14"
        Me.RibbonGroup14.Size = New System.Drawing.Size(194, 112)
        Me.RibbonGroup14.TabIndex = 0
        Me.RibbonGroup14.Text = "Help"
        '
        'BTN_OpenHelpManual
        '
        Me.BTN_OpenHelpManual.Id = "BTN_OpenHelpManual"
        Me.BTN_OpenHelpManual.Location = New System.Drawing.Point(4, 4)
        Me.BTN_OpenHelpManual.Name = "BTN_OpenHelpManual"
        Me.BTN_OpenHelpManual.Size = New System.Drawing.Size(88, 22)
        Me.BTN_OpenHelpManual.TabIndex = 0
        Me.BTN_OpenHelpManual.Text = "Help Manual"
        '
        'BTN_OpenTheoryMan
        '
        Me.BTN_OpenTheoryMan.Id = "BTN_OpenTheoryMan"
        Me.BTN_OpenTheoryMan.Location = New System.Drawing.Point(4, 28)
        Me.BTN_OpenTheoryMan.Name = "BTN_OpenTheoryMan"
        Me.BTN_OpenTheoryMan.Size = New System.Drawing.Size(100, 22)
        Me.BTN_OpenTheoryMan.TabIndex = 1
        Me.BTN_OpenTheoryMan.Text = "Theory Manual"
        '
        'BTN_OpenDocs
        '
        Me.BTN_OpenDocs.Id = "BTN_OpenDocs"
        Me.BTN_OpenDocs.Location = New System.Drawing.Point(4, 52)
        Me.BTN_OpenDocs.Name = "BTN_OpenDocs"
        Me.BTN_OpenDocs.Size = New System.Drawing.Size(75, 22)
        Me.BTN_OpenDocs.TabIndex = 2
        Me.BTN_OpenDocs.Text = "Documents"
        '
        'BTN_Tutorials
        '
        Me.BTN_Tutorials.Id = "BTN_Tutorials"
        Me.BTN_Tutorials.Location = New System.Drawing.Point(106, 4)
        Me.BTN_Tutorials.Name = "BTN_Tutorials"
        Me.BTN_Tutorials.Size = New System.Drawing.Size(75, 22)
        Me.BTN_Tutorials.TabIndex = 3
        Me.BTN_Tutorials.Text = "Tutorials"
        '
        'BTN_WhatIsNew
        '
        Me.BTN_WhatIsNew.Id = "BTN_WhatIsNew"
        Me.BTN_WhatIsNew.Location = New System.Drawing.Point(106, 28)
        Me.BTN_WhatIsNew.Name = "BTN_WhatIsNew"
        Me.BTN_WhatIsNew.Size = New System.Drawing.Size(82, 22)
        Me.BTN_WhatIsNew.TabIndex = 4
        Me.BTN_WhatIsNew.Text = "What's New"
        '
        'RibbonGroup15
        '
        Me.RibbonGroup15.Controls.Add(Me.BTN_OpenExamplesClassic)
        Me.RibbonGroup15.Controls.Add(Me.BTN_OpenExamplesNL)
        Me.RibbonGroup15.Controls.Add(Me.BTN_Helical)
        Me.RibbonGroup15.Id = "RibbonGroup15"
        Me.RibbonGroup15.Location = New System.Drawing.Point(200, 2)
        Me.RibbonGroup15.Name = "RibbonGroup15"
        Me.RibbonGroup15.Size = New System.Drawing.Size(141, 112)
        Me.RibbonGroup15.TabIndex = 1
        Me.RibbonGroup15.Text = "Examples"
        '
        'BTN_OpenExamplesClassic
        '
        Me.BTN_OpenExamplesClassic.Id = "BTN_OpenExamplesClassic"
        Me.BTN_OpenExamplesClassic.Location = New System.Drawing.Point(4, 4)
        Me.BTN_OpenExamplesClassic.Name = "BTN_OpenExamplesClassic"
        Me.BTN_OpenExamplesClassic.Size = New System.Drawing.Size(69, 22)
        Me.BTN_OpenExamplesClassic.TabIndex = 0
        Me.BTN_OpenExamplesClassic.Text = "Examples"
        '
        'BTN_OpenExamplesNL
        '
        Me.BTN_OpenExamplesNL.Id = "BTN_OpenExamplesNL"
        Me.BTN_OpenExamplesNL.Location = New System.Drawing.Point(4, 28)
        Me.BTN_OpenExamplesNL.Name = "BTN_OpenExamplesNL"
        Me.BTN_OpenExamplesNL.Size = New System.Drawing.Size(131, 22)
        Me.BTN_OpenExamplesNL.TabIndex = 1
        Me.BTN_OpenExamplesNL.Text = "Nonlinear Examples"
        '
        'BTN_Helical
        '
        Me.BTN_Helical.Id = "BTN_Helical"
        Me.BTN_Helical.Location = New System.Drawing.Point(4, 52)
        Me.BTN_Helical.Name = "BTN_Helical"
        Me.BTN_Helical.Size = New System.Drawing.Size(100, 22)
        Me.BTN_Helical.TabIndex = 2
        Me.BTN_Helical.Text = "Helical Piles"
        '
        'RibbonGroup6
        '
        Me.RibbonGroup6.Controls.Add(Me.RBTN_Activate)
        Me.RibbonGroup6.Controls.Add(Me.Button2)
        Me.RibbonGroup6.Controls.Add(Me.Button3)
        Me.RibbonGroup6.Controls.Add(Me.BTN_VisitPellavia)
        Me.RibbonGroup6.Id = "RibbonGroup6"
        Me.RibbonGroup6.Location = New System.Drawing.Point(344, 2)
        Me.RibbonGroup6.Name = "RibbonGroup6"
        Me.RibbonGroup6.Size = New System.Drawing.Size(206, 112)
        Me.RibbonGroup6.TabIndex = 2
        Me.RibbonGroup6.Text = "Program"
        '
        'RBTN_Activate
        '
        Me.RBTN_Activate.Id = "RBTN_Activate"
        Me.RBTN_Activate.Location = New System.Drawing.Point(4, 4)
        Me.RBTN_Activate.Name = "RBTN_Activate"
        Me.RBTN_Activate.Size = New System.Drawing.Size(69, 22)
        Me.RBTN_Activate.TabIndex = 0
        Me.RBTN_Activate.Text = "Activate"
        '
        'Button2
        '
        Me.Button2.Id = "Button2"
        Me.Button2.Location = New System.Drawing.Point(4, 28)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(125, 22)
        Me.Button2.TabIndex = 1
        Me.Button2.Tag = 1
        Me.Button2.Text = "Check for Updates"
        '
        'Button3
        '
        Me.Button3.Id = "Button3"
        Me.Button3.Location = New System.Drawing.Point(4, 52)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(51, 22)
        Me.Button3.TabIndex = 2
        Me.Button3.Text = "About"
        '
        'BTN_VisitPellavia
        '
        Me.BTN_VisitPellavia.Id = "BTN_VisitPellavia"
        Me.BTN_VisitPellavia.Location = New System.Drawing.Point(131, 4)
        Me.BTN_VisitPellavia.Name = "BTN_VisitPellavia"
        Me.BTN_VisitPellavia.Size = New System.Drawing.Size(69, 22)
        Me.BTN_VisitPellavia.TabIndex = 3
        Me.BTN_VisitPellavia.Text = "Web Site"
        Me.DropDown1.Popup = Me.ApplicationMenuRightPanePopupMenu1
        Me.BTN_recentFiles.Popup = Me.RecentFilesPopup
        '
        'formFrameSkinner
        '
        Me.formFrameSkinner.AllowGlass = False
        Me.formFrameSkinner.Form = Me
        '
        'ScreenTip1
        '
        Me.ScreenTip1.Caption = "Transparency"
        Me.ScreenTip1.Text = "Draws the soils transparent; the scroll bar sets the level."
        Me.BTN_ShowTransparent.ScreenTip = Me.ScreenTip1
        '
        '_PanelMain
        '
        Me._PanelMain.Controls.Add(Me.SplitContainerMain)
        Me._PanelMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me._PanelMain.Location = New System.Drawing.Point(0, 140)
        Me._PanelMain.Name = "_PanelMain"
        Me._PanelMain.Size = New System.Drawing.Size(1264, 601)
        Me._PanelMain.TabIndex = 0
        '
        'SplitContainerMain
        '
        Me.SplitContainerMain.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerMain.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainerMain.Name = "SplitContainerMain"
        '
        'SplitContainerMain.Panel1
        '
        Me.SplitContainerMain.Panel1.Controls.Add(Me.SplitContainerLeft)
        '
        'SplitContainerMain.Panel2
        '
        Me.SplitContainerMain.Panel2.Controls.Add(Me.SplitContainerCenter)
        Me.SplitContainerMain.Size = New System.Drawing.Size(1264, 601)
        Me.SplitContainerMain.SplitterDistance = 280
        Me.SplitContainerMain.TabIndex = 0
        '
        'SplitContainerLeft
        '
        Me.SplitContainerLeft.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerLeft.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainerLeft.Name = "SplitContainerLeft"
        Me.SplitContainerLeft.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainerLeft.Panel1
        '
        Me.SplitContainerLeft.Panel1.Controls.Add(Me.SplitContainerUpperLeft)
        '
        'SplitContainerLeft.Panel2
        '
        Me.SplitContainerLeft.Panel2.Controls.Add(Me.TREE_ALL)
        Me.SplitContainerLeft.Size = New System.Drawing.Size(280, 601)
        Me.SplitContainerLeft.SplitterDistance = 300
        Me.SplitContainerLeft.TabIndex = 0
        '
        'SplitContainerUpperLeft
        '
        Me.SplitContainerUpperLeft.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerUpperLeft.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainerUpperLeft.Name = "SplitContainerUpperLeft"
        Me.SplitContainerUpperLeft.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainerUpperLeft.Panel1
        '
        Me.SplitContainerUpperLeft.Panel1.Controls.Add(Me.LST_Sections)
        Me.SplitContainerUpperLeft.Panel1.Controls.Add(Me.Panel6)
        '
        'SplitContainerUpperLeft.Panel2
        '
        Me.SplitContainerUpperLeft.Panel2.Controls.Add(Me.Panel9)
        Me.SplitContainerUpperLeft.Size = New System.Drawing.Size(280, 300)
        Me.SplitContainerUpperLeft.SplitterDistance = 200
        Me.SplitContainerUpperLeft.TabIndex = 0
        '
        'SplitContainerCenter
        '
        Me.SplitContainerCenter.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainerCenter.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainerCenter.Name = "SplitContainerCenter"
        Me.SplitContainerCenter.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainerCenter.Panel1
        '
        Me.SplitContainerCenter.Panel1.Controls.Add(Me.TabControlDesignSection)
        Me.SplitContainerCenter.Panel1.Controls.Add(Me.ToolStrip1)
        '
        'SplitContainerCenter.Panel2
        '
        Me.SplitContainerCenter.Panel2.Controls.Add(Me.TabControl4)
        Me.SplitContainerCenter.Panel2.Controls.Add(Me.ProgressBar1)
        Me.SplitContainerCenter.Size = New System.Drawing.Size(980, 601)
        Me.SplitContainerCenter.SplitterDistance = 470
        Me.SplitContainerCenter.TabIndex = 0
        '
        'Panel6
        '
        Me.Panel6.Controls.Add(Me.btnMoveUp)
        Me.Panel6.Controls.Add(Me.btnMoveDown)
        Me.Panel6.Controls.Add(Me.buttonAddBlankDS)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel6.Location = New System.Drawing.Point(0, 0)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(280, 26)
        Me.Panel6.TabIndex = 1
        '
        'btnMoveUp
        '
        Me.btnMoveUp.Id = "btnMoveUp"
        Me.btnMoveUp.Location = New System.Drawing.Point(2, 2)
        Me.btnMoveUp.Name = "btnMoveUp"
        Me.btnMoveUp.Size = New System.Drawing.Size(50, 22)
        Me.btnMoveUp.TabIndex = 0
        Me.btnMoveUp.Text = "Up"
        '
        'btnMoveDown
        '
        Me.btnMoveDown.Id = "btnMoveDown"
        Me.btnMoveDown.Location = New System.Drawing.Point(54, 2)
        Me.btnMoveDown.Name = "btnMoveDown"
        Me.btnMoveDown.Size = New System.Drawing.Size(56, 22)
        Me.btnMoveDown.TabIndex = 1
        Me.btnMoveDown.Text = "Down"
        '
        'buttonAddBlankDS
        '
        Me.buttonAddBlankDS.Id = "buttonAddBlankDS"
        Me.buttonAddBlankDS.Location = New System.Drawing.Point(112, 2)
        Me.buttonAddBlankDS.Name = "buttonAddBlankDS"
        Me.buttonAddBlankDS.Size = New System.Drawing.Size(80, 22)
        Me.buttonAddBlankDS.TabIndex = 2
        Me.buttonAddBlankDS.Text = "Add Blank"
        '
        'LST_Sections
        '
        Me.LST_Sections.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ColumnHeader1, Me.ColumnHeader2, Me.ColumnHeader3, Me.ColumnHeader4})
        Me.LST_Sections.ContextMenuStrip = Me.CNTM_Sections
        Me.LST_Sections.Dock = System.Windows.Forms.DockStyle.Fill
        Me.LST_Sections.FullRowSelect = True
        Me.LST_Sections.HideSelection = False
        Me.LST_Sections.Location = New System.Drawing.Point(0, 26)
        Me.LST_Sections.MultiSelect = False
        Me.LST_Sections.Name = "LST_Sections"
        Me.LST_Sections.Size = New System.Drawing.Size(280, 174)
        Me.LST_Sections.SmallImageList = Me.SectionImages
        Me.LST_Sections.TabIndex = 0
        Me.LST_Sections.UseCompatibleStateImageBehavior = False
        Me.LST_Sections.View = System.Windows.Forms.View.Details
        '
        'ColumnHeader1
        '
        Me.ColumnHeader1.Text = "Design Section"
        Me.ColumnHeader1.Width = 120
        '
        'ColumnHeader2
        '
        Me.ColumnHeader2.Text = "Mmax"
        Me.ColumnHeader2.Tag = "Mmax"
        Me.ColumnHeader2.Width = 60
        '
        'ColumnHeader3
        '
        Me.ColumnHeader3.Text = "Rmax"
        Me.ColumnHeader3.Tag = "Rmax"
        Me.ColumnHeader3.Width = 60
        '
        'ColumnHeader4
        '
        Me.ColumnHeader4.Text = "FS slope"
        Me.ColumnHeader4.Width = 60
        '
        'SectionImages
        '
        Me.SectionImages.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.SectionImages.ImageSize = New System.Drawing.Size(16, 16)
        Me.SectionImages.TransparentColor = System.Drawing.Color.Transparent
        '
        'IMGL_DrawParatie
        '
        Me.IMGL_DrawParatie.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.IMGL_DrawParatie.ImageSize = New System.Drawing.Size(16, 16)
        Me.IMGL_DrawParatie.TransparentColor = System.Drawing.Color.Transparent
        '
        'IMGL_InfoParatie
        '
        Me.IMGL_InfoParatie.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.IMGL_InfoParatie.ImageSize = New System.Drawing.Size(16, 16)
        Me.IMGL_InfoParatie.TransparentColor = System.Drawing.Color.Transparent
        '
        'Panel9
        '
        Me.Panel9.Controls.Add(Me.CHK_UseWall)
        Me.Panel9.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel9.Location = New System.Drawing.Point(0, 0)
        Me.Panel9.Name = "Panel9"
        Me.Panel9.Size = New System.Drawing.Size(280, 96)
        Me.Panel9.TabIndex = 0
        '
        'CHK_UseWall
        '
        Me.CHK_UseWall.CheckOnClick = True
        Me.CHK_UseWall.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CHK_UseWall.FormattingEnabled = True
        Me.CHK_UseWall.Items.AddRange(New Object() {"Left wall", "Right wall"})
        Me.CHK_UseWall.Location = New System.Drawing.Point(0, 0)
        Me.CHK_UseWall.Name = "CHK_UseWall"
        Me.CHK_UseWall.Size = New System.Drawing.Size(280, 96)
        Me.CHK_UseWall.TabIndex = 0
        '
        'TREE_ALL
        '
        Me.TREE_ALL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TREE_ALL.HideSelection = False
        TreeNode1.Name = "NodeSteel"
        TreeNode2.Name = "NodeConcrete"
        TreeNode3.Name = "NodeRebarSteel"
        TreeNode4.Name = "NodeUserMaterials"
        TreeNode5.Name = "NodeTimber"
        TreeNode6.Name = "NodeTiebacks"
        TreeNode7.Name = "NodeStruts"
        TreeNode8.Name = "NodeDeadmen"
        TreeNode9.Name = "NodeHelicalAnchors"
        TreeNode10.Name = "NodeWales"
        TreeNode11.Name = "NodeTimberLagging"
        TreeNode12.Name = "NodeConcreteLagging"
        TreeNode13.Name = "NodeAreaSurcharges"
        TreeNode14.Name = "NodePointLoads"
        TreeNode15.Name = "NodeVehicles"
        TreeNode16.Name = "NodeSurchargeGrids"
        TreeNode17.Name = "Node3DNodes"
        TreeNode18.Name = "Node3DNodesVar"
        TreeNode19.Name = "Node3DPerimeters"
        TreeNode20.Name = "Node3DSurfaces"
        TreeNode21.Name = "Node3DWallPerimeters"
        TreeNode22.Name = "Node3DWaleSegments"
        TreeNode23.Name = "Node3DAnchors"
        TreeNode24.Name = "Node3DStruts"
        TreeNode25.Name = "Node3DSlabs"
        TreeNode26.Name = "NodeDesignSections"
        TreeNode27.Name = "NodeSoils"
        TreeNode28.Name = "NodeBorings"
        TreeNode29.Name = "NodeMaterials"
        TreeNode30.Name = "NodeWallSections"
        TreeNode31.Name = "NodeSupports"
        TreeNode32.Name = "NodeFootings"
        TreeNode33.Name = "NodeBuildings"
        TreeNode34.Name = "NodeSurcharges"
        TreeNode35.Name = "Node3DItems"
        Me.TREE_ALL.Nodes.AddRange(New System.Windows.Forms.TreeNode() {TreeNode26, TreeNode27, TreeNode28, TreeNode29, TreeNode30, TreeNode31, TreeNode32, TreeNode33, TreeNode34, TreeNode35})
        Me.TREE_ALL.Location = New System.Drawing.Point(0, 0)
        Me.TREE_ALL.Name = "TREE_ALL"
        Me.TREE_ALL.Size = New System.Drawing.Size(280, 297)
        Me.TREE_ALL.TabIndex = 0
        '
        'TabControlDesignSection
        '
        Me.TabControlDesignSection.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControlDesignSection.Location = New System.Drawing.Point(120, 0)
        Me.TabControlDesignSection.Name = "TabControlDesignSection"
        Me.TabControlDesignSection.SelectedIndex = 0
        Me.TabControlDesignSection.Size = New System.Drawing.Size(860, 470)
        Me.TabControlDesignSection.TabIndex = 0
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Dock = System.Windows.Forms.DockStyle.Left
        Me.ToolStrip1.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Tool_select, Me.Tool_Erase, Me.Tool_Split, Me.Tool_DrawLine, Me.Tool_Tieback, Me.Tool_Strut, Me.Tool_Raker, Me.Tool_Slab, Me.Tool_FixedSupport, Me.Tool_Spring, Me.Tool_Surcharge, Me.Tool_PointLoad, Me.Tool_AddWallSurcharge, Me.Tool_AddWallLineLoad, Me.Tool_Footing, Me.Tool_AddBldg, Me.Tool_Excavate, Me.Tool_Backfill, Me.Tool_AutoDesign, Me.Tool_DES_Support})
        Me.ToolStrip1.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(120, 470)
        Me.ToolStrip1.TabIndex = 1
        Me.ToolStrip1.Text = "ToolStrip1"
        '
        'Tool_select
        '
        Me.Tool_select.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Tool_select.Name = "Tool_select"
        Me.Tool_select.Text = "Select"
        '
        'Tool_Erase
        '
        Me.Tool_Erase.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Tool_Erase.Name = "Tool_Erase"
        Me.Tool_Erase.Text = "Erase"
        '
        'Tool_Split
        '
        Me.Tool_Split.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Tool_Split.Name = "Tool_Split"
        Me.Tool_Split.Text = "Split"
        '
        'Tool_DrawLine
        '
        Me.Tool_DrawLine.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Tool_DrawLine.Name = "Tool_DrawLine"
        Me.Tool_DrawLine.Text = "Prescribed Conditions"
        '
        'Tool_Tieback
        '
        Me.Tool_Tieback.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Tool_Tieback.Name = "Tool_Tieback"
        Me.Tool_Tieback.Text = "Tieback"
        '
        'Tool_Strut
        '
        Me.Tool_Strut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Tool_Strut.Name = "Tool_Strut"
        Me.Tool_Strut.Text = "Strut"
        '
        'Tool_Raker
        '
        Me.Tool_Raker.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Tool_Raker.Name = "Tool_Raker"
        Me.Tool_Raker.Text = "Raker"
        '
        'Tool_Slab
        '
        Me.Tool_Slab.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Tool_Slab.Name = "Tool_Slab"
        Me.Tool_Slab.Text = "Slab"
        '
        'Tool_FixedSupport
        '
        Me.Tool_FixedSupport.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Tool_FixedSupport.Name = "Tool_FixedSupport"
        Me.Tool_FixedSupport.Text = "Fixity"
        '
        'Tool_Spring
        '
        Me.Tool_Spring.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Tool_Spring.Name = "Tool_Spring"
        Me.Tool_Spring.Text = "Spring"
        '
        'Tool_Surcharge
        '
        Me.Tool_Surcharge.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Tool_Surcharge.Name = "Tool_Surcharge"
        Me.Tool_Surcharge.Text = "Surcharge"
        '
        'Tool_PointLoad
        '
        Me.Tool_PointLoad.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Tool_PointLoad.Name = "Tool_PointLoad"
        Me.Tool_PointLoad.Text = "Point Load"
        '
        'Tool_AddWallSurcharge
        '
        Me.Tool_AddWallSurcharge.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Tool_AddWallSurcharge.Name = "Tool_AddWallSurcharge"
        Me.Tool_AddWallSurcharge.Text = "Wall Surcharge"
        '
        'Tool_AddWallLineLoad
        '
        Me.Tool_AddWallLineLoad.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Tool_AddWallLineLoad.Name = "Tool_AddWallLineLoad"
        Me.Tool_AddWallLineLoad.Text = "Wall Line Load"
        '
        'Tool_Footing
        '
        Me.Tool_Footing.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Tool_Footing.Name = "Tool_Footing"
        Me.Tool_Footing.Text = "Footing"
        '
        'Tool_AddBldg
        '
        Me.Tool_AddBldg.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Tool_AddBldg.Name = "Tool_AddBldg"
        Me.Tool_AddBldg.Text = "Building"
        '
        'Tool_Excavate
        '
        Me.Tool_Excavate.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Tool_Excavate.Name = "Tool_Excavate"
        Me.Tool_Excavate.Text = "Excavate"
        '
        'Tool_Backfill
        '
        Me.Tool_Backfill.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Tool_Backfill.Name = "Tool_Backfill"
        Me.Tool_Backfill.Text = "Backfill"
        '
        'Tool_AutoDesign
        '
        Me.Tool_AutoDesign.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Tool_AutoDesign.Name = "Tool_AutoDesign"
        Me.Tool_AutoDesign.Text = "Auto Design"
        '
        'Tool_DES_Support
        '
        Me.Tool_DES_Support.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Text
        Me.Tool_DES_Support.Name = "Tool_DES_Support"
        Me.Tool_DES_Support.Text = "Design Support"
        '
        'TabControl4
        '
        Me.TabControl4.Controls.Add(Me.TabPage15)
        Me.TabControl4.Controls.Add(Me.TabPage16)
        Me.TabControl4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl4.Location = New System.Drawing.Point(0, 0)
        Me.TabControl4.Name = "TabControl4"
        Me.TabControl4.SelectedIndex = 0
        Me.TabControl4.Size = New System.Drawing.Size(980, 107)
        Me.TabControl4.TabIndex = 0
        '
        'TabPage15
        '
        Me.TabPage15.Controls.Add(Me.TXT_Anal_PRG)
        Me.TabPage15.Location = New System.Drawing.Point(4, 22)
        Me.TabPage15.Name = "TabPage15"
        Me.TabPage15.Size = New System.Drawing.Size(972, 81)
        Me.TabPage15.TabIndex = 0
        Me.TabPage15.Text = "Analysis"
        Me.TabPage15.UseVisualStyleBackColor = True
        '
        'TXT_Anal_PRG
        '
        Me.TXT_Anal_PRG.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TXT_Anal_PRG.Location = New System.Drawing.Point(0, 0)
        Me.TXT_Anal_PRG.Multiline = True
        Me.TXT_Anal_PRG.Name = "TXT_Anal_PRG"
        Me.TXT_Anal_PRG.ReadOnly = True
        Me.TXT_Anal_PRG.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TXT_Anal_PRG.Size = New System.Drawing.Size(972, 81)
        Me.TXT_Anal_PRG.TabIndex = 0
        '
        'TabPage16
        '
        Me.TabPage16.Controls.Add(Me.TXT_CalgMSG)
        Me.TabPage16.Location = New System.Drawing.Point(4, 22)
        Me.TabPage16.Name = "TabPage16"
        Me.TabPage16.Size = New System.Drawing.Size(972, 81)
        Me.TabPage16.TabIndex = 1
        Me.TabPage16.Text = "Messages"
        Me.TabPage16.UseVisualStyleBackColor = True
        '
        'TXT_CalgMSG
        '
        Me.TXT_CalgMSG.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TXT_CalgMSG.Location = New System.Drawing.Point(0, 0)
        Me.TXT_CalgMSG.Multiline = True
        Me.TXT_CalgMSG.Name = "TXT_CalgMSG"
        Me.TXT_CalgMSG.ReadOnly = True
        Me.TXT_CalgMSG.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TXT_CalgMSG.Size = New System.Drawing.Size(972, 81)
        Me.TXT_CalgMSG.TabIndex = 0
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.ProgressBar1.Location = New System.Drawing.Point(0, 107)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(980, 20)
        Me.ProgressBar1.TabIndex = 1
        '
        'CNTM_Sections
        '
        Me.CNTM_Sections.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MNU_Sections_Edit, Me.MNU_Section_VIEW, Me.MNU_Section_Add, Me.MNU_Sections_AddAsNew, Me.MNU_Section_DEL})
        Me.CNTM_Sections.Name = "CNTM_Sections"
        Me.CNTM_Sections.Size = New System.Drawing.Size(181, 114)
        '
        'MNU_Sections_Edit
        '
        Me.MNU_Sections_Edit.Name = "MNU_Sections_Edit"
        Me.MNU_Sections_Edit.Size = New System.Drawing.Size(180, 22)
        Me.MNU_Sections_Edit.Text = "Edit Section"
        '
        'MNU_Section_VIEW
        '
        Me.MNU_Section_VIEW.Name = "MNU_Section_VIEW"
        Me.MNU_Section_VIEW.Size = New System.Drawing.Size(180, 22)
        Me.MNU_Section_VIEW.Text = "View Section"
        '
        'MNU_Section_Add
        '
        Me.MNU_Section_Add.Name = "MNU_Section_Add"
        Me.MNU_Section_Add.Size = New System.Drawing.Size(180, 22)
        Me.MNU_Section_Add.Text = "Add Section"
        '
        'MNU_Sections_AddAsNew
        '
        Me.MNU_Sections_AddAsNew.Name = "MNU_Sections_AddAsNew"
        Me.MNU_Sections_AddAsNew.Size = New System.Drawing.Size(180, 22)
        Me.MNU_Sections_AddAsNew.Text = "Add as New Section"
        '
        'MNU_Section_DEL
        '
        Me.MNU_Section_DEL.Name = "MNU_Section_DEL"
        Me.MNU_Section_DEL.Size = New System.Drawing.Size(180, 22)
        Me.MNU_Section_DEL.Text = "Delete Section"
        '
        'CNTM_Tab
        '
        Me.CNTM_Tab.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripMenuItem1, Me.AddAsNewSectionToolStripMenuItem, Me.CopySectionToolStripMenuItem, Me.PasteSectionToolStripMenuItem})
        Me.CNTM_Tab.Name = "CNTM_Tab"
        Me.CNTM_Tab.Size = New System.Drawing.Size(181, 92)
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(180, 22)
        Me.ToolStripMenuItem1.Text = "Design Section"
        '
        'AddAsNewSectionToolStripMenuItem
        '
        Me.AddAsNewSectionToolStripMenuItem.Name = "AddAsNewSectionToolStripMenuItem"
        Me.AddAsNewSectionToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.AddAsNewSectionToolStripMenuItem.Text = "Add as New Section"
        '
        'CopySectionToolStripMenuItem
        '
        Me.CopySectionToolStripMenuItem.Name = "CopySectionToolStripMenuItem"
        Me.CopySectionToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.CopySectionToolStripMenuItem.Text = "Copy Section"
        '
        'PasteSectionToolStripMenuItem
        '
        Me.PasteSectionToolStripMenuItem.Name = "PasteSectionToolStripMenuItem"
        Me.PasteSectionToolStripMenuItem.Size = New System.Drawing.Size(180, 22)
        Me.PasteSectionToolStripMenuItem.Text = "Paste Section"
        '
        'CNTM_Right
        '
        Me.CNTM_Right.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CNTM_R_Add, Me.CNTM_R_Del, Me.CNTM_R_Act, Me.CNTM_R_Deact})
        Me.CNTM_Right.Name = "CNTM_Right"
        Me.CNTM_Right.Size = New System.Drawing.Size(141, 92)
        '
        'CNTM_R_Add
        '
        Me.CNTM_R_Add.Name = "CNTM_R_Add"
        Me.CNTM_R_Add.Size = New System.Drawing.Size(140, 22)
        Me.CNTM_R_Add.Text = "Add"
        '
        'CNTM_R_Del
        '
        Me.CNTM_R_Del.Name = "CNTM_R_Del"
        Me.CNTM_R_Del.Size = New System.Drawing.Size(140, 22)
        Me.CNTM_R_Del.Text = "Delete"
        '
        'CNTM_R_Act
        '
        Me.CNTM_R_Act.Name = "CNTM_R_Act"
        Me.CNTM_R_Act.Size = New System.Drawing.Size(140, 22)
        Me.CNTM_R_Act.Text = "Activate"
        '
        'CNTM_R_Deact
        '
        Me.CNTM_R_Deact.Name = "CNTM_R_Deact"
        Me.CNTM_R_Deact.Size = New System.Drawing.Size(140, 22)
        Me.CNTM_R_Deact.Text = "Deactivate"
        Me.ToolStripMenuItem1.Enabled = False
        '
        'autosaveTimer
        '
        Me.autosaveTimer.Interval = 300000
        '
        'TimerCav
        '
        Me.TimerCav.Interval = 1000
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = ""
        '
        'PrintDialog1
        '
        Me.PrintDialog1.Document = Me.PrintDocument1
        Me.PrintDialog1.UseEXDialog = True
        '
        'DeepMainElegant
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1264, 741)
        Me.Controls.Add(Me._PanelMain)
        Me.Controls.Add(Me.Ribbon1)
        Me.Name = "DeepMainElegant"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Trench"
        Me.WindowState = System.Windows.Forms.FormWindowState.Maximized
        Me.SplitContainerMain.Panel1.ResumeLayout(False)
        Me.SplitContainerMain.Panel2.ResumeLayout(False)
        CType(Me.SplitContainerMain, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerMain.ResumeLayout(False)
        Me.SplitContainerLeft.Panel1.ResumeLayout(False)
        Me.SplitContainerLeft.Panel2.ResumeLayout(False)
        CType(Me.SplitContainerLeft, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerLeft.ResumeLayout(False)
        Me.SplitContainerUpperLeft.Panel1.ResumeLayout(False)
        Me.SplitContainerUpperLeft.Panel2.ResumeLayout(False)
        CType(Me.SplitContainerUpperLeft, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerUpperLeft.ResumeLayout(False)
        Me.SplitContainerCenter.Panel1.ResumeLayout(False)
        Me.SplitContainerCenter.Panel2.ResumeLayout(False)
        CType(Me.SplitContainerCenter, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainerCenter.ResumeLayout(False)
        CType(Me.RTXT_SurfaceEL_EL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RTXT_SurfaceEL_Center, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RTXT_SurfaceEL_R, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RTXT_Water_Left, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RTXT_Water_Center, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RTXT_Water_Right, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ApplicationMenu1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu6, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu7, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu8, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu9, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu10, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu11, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu12, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu13, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu14, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu15, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu16, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu17, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu18, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu19, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu20, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu21, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu22, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu23, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu24, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu25, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu26, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu27, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu28, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ApplicationMenuRightPanePopupMenu1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RTXT_EQ_Ax, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RTXT_EQ_Az, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu30, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu31, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu32, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.RecentFilesPopup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu37, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu38, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu29, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu39, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu40, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu41, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu42, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu43, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu44, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu4, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NUM_ResultAxesZ, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu45, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu46, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu47, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu48, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu49, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu50, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu51, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu52, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu53, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu54, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu55, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu33, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu34, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu35, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu36, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PopupMenu5, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Ribbon1.ResumeLayout(False)
        Me.Ribbon1.PerformLayout()
        Me.RibbonTabPage6.ResumeLayout(False)
        Me.RibbonTabPage6.PerformLayout()
        Me.RibbonTabPage1.ResumeLayout(False)
        Me.RibbonTabPage1.PerformLayout()
        Me.panelInfo.ResumeLayout(False)
        Me.RibbonTabPage2.ResumeLayout(False)
        Me.RibbonTabPage2.PerformLayout()
        Me.RibbonTabPage3.ResumeLayout(False)
        Me.RibbonTabPage3.PerformLayout()
        Me.RibbonTabPage4.ResumeLayout(False)
        Me.RibbonTabPage4.PerformLayout()
        Me.RibbonTabPage5.ResumeLayout(False)
        Me.RibbonTabPage5.PerformLayout()
        Me.RibbonGroupPanel19.ResumeLayout(False)
        Me.panelLocale.ResumeLayout(False)
        Me.RibbonGroupPanel32.ResumeLayout(False)
        Me.RibbonGroupPanel1.ResumeLayout(False)
        Me.RibbonTabPage7.ResumeLayout(False)
        Me.RibbonTabPage7.PerformLayout()
        Me.RibbonTabPage8.ResumeLayout(False)
        Me.RibbonTabPage8.PerformLayout()
        Me.RibbonTabPage9.ResumeLayout(False)
        Me.RibbonTabPage9.PerformLayout()
        Me.RibbonTabPage10.ResumeLayout(False)
        Me.RibbonTabPage10.PerformLayout()
        Me.RibbonTabPage11.ResumeLayout(False)
        Me.RibbonTabPage11.PerformLayout()
        Me.RibbonTabPage12.ResumeLayout(False)
        Me.RibbonTabPage12.PerformLayout()
        Me.RibbonTabPage13.ResumeLayout(False)
        Me.RibbonTabPage13.PerformLayout()
        Me.RibbonGroup_ACT.ResumeLayout(False)
        Me.RibbonGroup7.ResumeLayout(False)
        Me.RibbonGroup8.ResumeLayout(False)
        Me.RibbonGroup9.ResumeLayout(False)
        Me.RibbonGroup10.ResumeLayout(False)
        Me.RibbonGroup11.ResumeLayout(False)
        Me.RibbonGroup12.ResumeLayout(False)
        Me.RibbonGroup13.ResumeLayout(False)
        Me.RibbonGroupPanel7.ResumeLayout(False)
        Me.RibbonGroupPanel17.ResumeLayout(False)
        Me.RibbonGroup16.ResumeLayout(False)
        Me.RibbonGroupPanel16.ResumeLayout(False)
        Me.RibbonGroupPanel18.ResumeLayout(False)
        Me.RibbonGroupPanel25.ResumeLayout(False)
        Me.RibbonGroupPanel22.ResumeLayout(False)
        Me.RibbonGroupPanel20.ResumeLayout(False)
        Me.RibbonGroup_SupportsTable.ResumeLayout(False)
        Me.RibbonGroupPanel21.ResumeLayout(False)
        Me.RibbonGroupPanel_EQ1.ResumeLayout(False)
        Me.RibbonGroupPanel_EQ2.ResumeLayout(False)
        Me.RibbonGroupPanel_EQ3.ResumeLayout(False)
        Me.RibbonGroupPanel_EQ4.ResumeLayout(False)
        Me.RibbonGroup28.ResumeLayout(False)
        Me.RibbonGroup29.ResumeLayout(False)
        Me.RibbonGroup30.ResumeLayout(False)
        Me.RibbonGroupPanel_WallFriction.ResumeLayout(False)
        Me.RibbonGroup_Conventional_Methods.ResumeLayout(False)
        Me.RibbonGroupPanel24.ResumeLayout(False)
        Me.RibbonGroup_Results_Stability.ResumeLayout(False)
        Me.RBTN_Results_Moment.ResumeLayout(False)
        Me.RibbonGroup36.ResumeLayout(False)
        Me.RibbonGroup_Results_SoilMass.ResumeLayout(False)
        Me.RibbonGroup38.ResumeLayout(False)
        Me.RibbonGroup39.ResumeLayout(False)
        Me.RibbonGroup40.ResumeLayout(False)
        Me.RibbonGroup41.ResumeLayout(False)
        Me.RibbonGroup42.ResumeLayout(False)
        Me.RibbonGroup43.ResumeLayout(False)
        Me.RibbonGroup44.ResumeLayout(False)
        Me.RibbonGroup45.ResumeLayout(False)
        Me.RibbonGroup46.ResumeLayout(False)
        Me.RibbonGroupBefRawData.ResumeLayout(False)
        Me.RibbonGroup_Conventional_WallEmbed.ResumeLayout(False)
        Me.RibbonGroup_Paratie_Zcut.ResumeLayout(False)
        Me.RibbonGroup_Conventional_Basal.ResumeLayout(False)
        Me.RibbonGroup53.ResumeLayout(False)
        Me.RibbonGroup54.ResumeLayout(False)
        Me.RibbonGroup55.ResumeLayout(False)
        Me.RibbonGroup56.ResumeLayout(False)
        Me.RibbonGroup_Conventional_OptimizeToe.ResumeLayout(False)
        Me.RibbonGroup58.ResumeLayout(False)
        Me.RibbonGroup59.ResumeLayout(False)
        Me.RibbonGroup60.ResumeLayout(False)
        Me.RibbonGroup61.ResumeLayout(False)
        Me.RibbonGroup62.ResumeLayout(False)
        Me.RibbonGroup63.ResumeLayout(False)
        Me.RibbonGroup64.ResumeLayout(False)
        Me.RibbonGroup65.ResumeLayout(False)
        Me.RibbonGroup66.ResumeLayout(False)
        Me._PanelMain.ResumeLayout(False)
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.TabControlDesignSection.ResumeLayout(False)
        Me.Panel4.ResumeLayout(False)
        Me.ButtonGroup1.ResumeLayout(False)
        Me.TabControl4.ResumeLayout(False)
        Me.TabPage15.ResumeLayout(False)
        Me.TabPage16.ResumeLayout(False)
        Me.ButtonGroup2.ResumeLayout(False)
        Me.CNTM_Tab.ResumeLayout(False)
        Me.CNTM_Right.ResumeLayout(False)
        Me.CNTM_Sections.ResumeLayout(False)
        Me.RibbonGroupPanel46.ResumeLayout(False)
        Me.Panel7.ResumeLayout(False)
        Me.Panel8.ResumeLayout(False)
        Me.RibbonGroup1.ResumeLayout(False)
        Me.ButtonGroup3.ResumeLayout(False)
        Me.ButtonGroup4.ResumeLayout(False)
        Me.ButtonGroupSeismAx.ResumeLayout(False)
        Me.ButtonGroupSeismicAz.ResumeLayout(False)
        Me.ButtonGroup5.ResumeLayout(False)
        Me.ButtonGroup6.ResumeLayout(False)
        Me.ButtonGroup7.ResumeLayout(False)
        Me.ButtonGroup8.ResumeLayout(False)
        Me.ButtonGroupWallEmb.ResumeLayout(False)
        Me.ButtonGroupBEFStability.ResumeLayout(False)
        Me.ButtonGroupMeshDeltaValue.ResumeLayout(False)
        Me.RibbonGroup2.ResumeLayout(False)
        Me.Panel1.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.RibbonGroupDiagrams.ResumeLayout(False)
        Me.Panel9.ResumeLayout(False)
        Me.RibbonGroup3.ResumeLayout(False)
        Me.RibbonGroup4.ResumeLayout(False)
        Me.PANEL_LoadComb.ResumeLayout(False)
        Me.RibbonTabPage14.ResumeLayout(False)
        Me.RibbonTabPage14.PerformLayout()
        Me.RibbonGroup5.ResumeLayout(False)
        Me.RibbonGroup6.ResumeLayout(False)
        Me.RGROUP_PARATIE_FS.ResumeLayout(False)
        Me.RibbonGroup14.ResumeLayout(False)
        Me.GROUP_Cracking.ResumeLayout(False)
        Me.RibbonGroup15.ResumeLayout(False)
        Me.ButtonGroup11.ResumeLayout(False)
        Me.RibbonTabPageOptimize.ResumeLayout(False)
        Me.RibbonTabPageOptimize.PerformLayout()
        Me.RibbonGroup17.ResumeLayout(False)
        Me.RibbonGroup18.ResumeLayout(False)
        Me.RibbonGroup_AddWallBeams.ResumeLayout(False)
        Me.Group_GEO_OPT.ResumeLayout(False)
        Me.RibbonGroup19.ResumeLayout(False)
        Me.RibbonSlope.ResumeLayout(False)
        Me.RibbonSlope.PerformLayout()
        Me.RibbonGroup48.ResumeLayout(False)
        Me.ButtonGroup10.ResumeLayout(False)
        Me.RibbonGroup21.ResumeLayout(False)
        Me.RibbonGroup22.ResumeLayout(False)
        Me.RibbonGroup23.ResumeLayout(False)
        Me.Ribbon_SlopeCalculate.ResumeLayout(False)
        Me.Ribbon_Scracth.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.RibbonGroup24.ResumeLayout(False)
        Me.RibbonTabPageMSE.ResumeLayout(False)
        Me.RibbonTabPageMSE.PerformLayout()
        Me.RibbonGroup25.ResumeLayout(False)
        Me.RibbonGroupMSE.ResumeLayout(False)
        Me.GRB_BatchOptions.ResumeLayout(False)
        Me.RibbonGroup_PileSettings.ResumeLayout(False)
        Me.ButtonGroupSlopeNailsQ.ResumeLayout(False)
        Me.Panel10.ResumeLayout(False)
        Me.Group_UserGraphs.ResumeLayout(False)
        Me.RibbonGroup_resultsTrench.ResumeLayout(False)
        Me.Ribbon_SLP_Draw.ResumeLayout(False)
        Me.RibbonGroup20.ResumeLayout(False)
        Me.Ribbon_SlopeCode.ResumeLayout(False)
        Me.Panel11.ResumeLayout(False)
        Me.ButtonGroup12.ResumeLayout(False)
        Me.ResumeLayout(False)
    End Sub

End Class
