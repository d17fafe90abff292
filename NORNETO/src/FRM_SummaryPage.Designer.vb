Partial Class FRM_SummaryPage
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_SummaryPage))
        Me.FormFrameSkinner1 = New Elegant.Ui.FormFrameSkinner
        Me.NavigationBar1 = New Elegant.Ui.NavigationBar
        Me.ToggleButton3 = New Elegant.Ui.ToggleButton
        Me.TOG_SummaryExtendedDS = New Elegant.Ui.ToggleButton
        Me.TOG_SummaryDSview = New Elegant.Ui.ToggleButton
        Me.TOG_SUMMARY = New Elegant.Ui.ToggleButton
        Me.TOG_Supports = New Elegant.Ui.ToggleButton
        Me.ToggleButton2 = New Elegant.Ui.ToggleButton
        Me.TOG_WallM = New Elegant.Ui.ToggleButton
        Me.TOG_wallV = New Elegant.Ui.ToggleButton
        Me.ToggleButton1 = New Elegant.Ui.ToggleButton
        Me.ToggleButton4 = New Elegant.Ui.ToggleButton
        Me.TOG_ExtendedOneDS = New Elegant.Ui.ToggleButton
        Me.TOG_SupportRvsStage = New Elegant.Ui.ToggleButton
        Me.TOG_SupportRvsStageEach = New Elegant.Ui.ToggleButton
        Me.TOG_ToeFSvsStage = New Elegant.Ui.ToggleButton
        Me.TOG_SupportCheckVsStageDS = New Elegant.Ui.ToggleButton
        Me.TOG_WaleBeamsOneDS = New Elegant.Ui.ToggleButton
        Me.TOG_ToeFS_ResistDrive = New Elegant.Ui.ToggleButton
        Me.TOG_KaKpDS = New Elegant.Ui.ToggleButton
        Me.TOG_Reinforcement = New Elegant.Ui.ToggleButton
        Me.TOG_Lagging = New Elegant.Ui.ToggleButton
        Me.TOG_Basal = New Elegant.Ui.ToggleButton
        Me.TOG_Cracking = New Elegant.Ui.ToggleButton
        Me.TOG_SlopeOneDS = New Elegant.Ui.ToggleButton
        Me.TOG_SoilNailsOneDS = New Elegant.Ui.ToggleButton
        Me.Separator1 = New Elegant.Ui.Separator
        Me.TOG_LaunchDiagrams = New Elegant.Ui.ToggleButton
        Me.TOG_ShowWarnings = New Elegant.Ui.ToggleButton
        Me.TOG_RT_Wall = New Elegant.Ui.ToggleButton
        Me.DGV_ALL = New System.Windows.Forms.DataGridView
        Me.COL_SUMALL = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_DS = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_ST = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_WALL = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_Index = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DGV_Supports = New System.Windows.Forms.DataGridView
        Me.DataGridViewTextBoxColumn1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn4 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn5 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DGV_Wall = New System.Windows.Forms.DataGridView
        Me.DataGridViewTextBoxColumn6 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn7 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn8 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn9 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn10 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DGV_WallVsStage = New System.Windows.Forms.DataGridView
        Me.DGV_SupportsVsStage = New System.Windows.Forms.DataGridView
        Me.DGV_SupportDS = New System.Windows.Forms.DataGridView
        Me.DGV_ToeFSvsStage = New System.Windows.Forms.DataGridView
        Me.COL_ToeMin = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_ToeFSpas = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_FSrot = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_FSLENGTH = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_FSpasMob = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_FS5 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DGV_SupportCheckVsStage = New System.Windows.Forms.DataGridView
        Me.DGV_ToeFSResistDrive = New System.Windows.Forms.DataGridView
        Me.DataGridViewTextBoxColumn12 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn13 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn14 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn15 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_FS5B = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_EQsoil = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_EQwat = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DGV_Shear = New System.Windows.Forms.DataGridView
        Me.DGV_DSview = New System.Windows.Forms.DataGridView
        Me.COL_M = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_V = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_DX = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_R = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_SupportCheck = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_ToeFS = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_Comment = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Panel1 = New Elegant.Ui.Panel
        Me.CHK_ReportWallElements = New Elegant.Ui.CheckBox
        Me.BTN_CopyTable = New Elegant.Ui.Button
        Me.Panel4 = New Elegant.Ui.Panel
        Me.Label2 = New Elegant.Ui.Label
        Me.listWalls = New Elegant.Ui.ComboBox
        Me.Panel2 = New Elegant.Ui.Panel
        Me.Label1 = New Elegant.Ui.Label
        Me.listDesignSections = New Elegant.Ui.ComboBox
        Me.Button1 = New Elegant.Ui.Button
        Me.Panel3 = New System.Windows.Forms.Panel
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.TAB_Supports = New System.Windows.Forms.TabPage
        Me.TabPage2 = New System.Windows.Forms.TabPage
        Me.TAB_WallVsStage = New System.Windows.Forms.TabPage
        Me.TAB_SupportRvsStage = New System.Windows.Forms.TabPage
        Me.TAB_SupportRvsStageDS = New System.Windows.Forms.TabPage
        Me.TAB_ToeFSvsStageDS = New System.Windows.Forms.TabPage
        Me.TAB_SupportCheckVsStage = New System.Windows.Forms.TabPage
        Me.TAB_ToeFS_RESByDRIVE = New System.Windows.Forms.TabPage
        Me.TAB_WallV = New System.Windows.Forms.TabPage
        Me.TAB_SummaryVsDS = New System.Windows.Forms.TabPage
        Me.TAB_SummaryVsDSextended = New System.Windows.Forms.TabPage
        Me.DGV_ExtendedSummary = New System.Windows.Forms.DataGridView
        Me.DataGridViewTextBoxColumn21 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn17 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_DZ = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn11 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_WallMelement = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn16 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_ShearElement = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_STR1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_STR2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_STR3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_FIC1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_FIS1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn18 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_SupportRmax1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn19 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_STR4 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_GEO1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_FSbasal = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_FS_PAS = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_FS_ROT = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_FS_Length = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_FS_ZCUT = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_FS_mob = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_FS_Active = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_FS_HYD = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_Qflow = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_FS_Slope = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.TAB_ExtendedOneDS = New System.Windows.Forms.TabPage
        Me.DGV_ExtendedOneDS = New System.Windows.Forms.DataGridView
        Me.DataGridViewTextBoxColumn20 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn22 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn23 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn24 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_WallM22 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn25 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_Shear22 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn26 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn27 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn28 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_FIC2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_FIS2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn29 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_SupporR22 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn30 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn31 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn32 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn33 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn34 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn35 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn36 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn37 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn38 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn39 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn40 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_Qflow2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_FSlope = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.TAB_KaKpForDS = New System.Windows.Forms.TabPage
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer
        Me.DGV_KaUP = New System.Windows.Forms.DataGridView
        Me.DataGridViewTextBoxColumn41 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn42 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn44 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn45 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn46 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn47 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn48 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn49 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn50 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.CK_Notes2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Label4 = New System.Windows.Forms.Label
        Me.DGV_KpDown = New System.Windows.Forms.DataGridView
        Me.CK_Layer = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.CK_Drain = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.CK_Method = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.CK_WDFR = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.CK_FR = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.CK_c = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.CK_SU = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.CK_KaH = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.CK_KpH = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.CK_Notes = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Label3 = New System.Windows.Forms.Label
        Me.TAB_SupportsEach = New System.Windows.Forms.TabPage
        Me.DGV_SupportsEach = New System.Windows.Forms.DataGridView
        Me.TAB_Reinforcement = New System.Windows.Forms.TabPage
        Me.DGV_Reinforcement = New System.Windows.Forms.DataGridView
        Me.COL_WR1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.TAB_Lagging = New System.Windows.Forms.TabPage
        Me.DGV_Lag = New System.Windows.Forms.DataGridView
        Me.COL_Lag_Name = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_Lag_T = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_Lag_Sxx = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_Lag_Angle = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_Lag_Mat = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_Lag_Span = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_Lag_P = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_LAG_Axial = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_Lag_M = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_Lag_V = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_Lag_Mcap = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_Lag_Vcap = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_Lag_FS_M = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_Lag_FS_V = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_SigmaRi = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_SigmaRout = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.TAB_Basal = New System.Windows.Forms.TabPage
        Me.DGV_BasalFS = New System.Windows.Forms.DataGridView
        Me.COL_BasalCalc = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_BasalFS = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_CloughEIcalc = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_CloughEI = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_CloughEIdxmax = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_CloughDxP = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_SettleMax1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_SETTL_Am = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column1 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column5 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column4 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column6 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column7 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_Avx = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column8 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column9 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_Avz = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.TAB_Cracking = New System.Windows.Forms.TabPage
        Me.DGV_Cracking = New System.Windows.Forms.DataGridView
        Me.DataGridViewTextBoxColumn43 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_CR2 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_CR3 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_CR4 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_CR5 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.COL_CR6 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.TAB_RTwall = New System.Windows.Forms.TabPage
        Me.DGV_RT_Wall = New System.Windows.Forms.DataGridView
        Me.DataGridViewTextBoxColumn51 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn52 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn53 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn54 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn55 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.DataGridViewTextBoxColumn56 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column10 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column11 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column12 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column13 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column14 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column27 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column15 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column16 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column17 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column18 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column19 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column20 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column21 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column22 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column23 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column24 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column25 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column26 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column28 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column29 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column30 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column31 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column32 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column33 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.Column34 = New System.Windows.Forms.DataGridViewTextBoxColumn
        Me.TAB_SlopeOneDS = New System.Windows.Forms.TabPage
        Me.DGR_SlopeOne = New System.Windows.Forms.DataGridView
        Me.TAB_WaleBeamsOneDS = New System.Windows.Forms.TabPage
        Me.DGV_WalesOneDS = New System.Windows.Forms.DataGridView
        Me.TAB_SoilNailsOneDS = New System.Windows.Forms.TabPage
        Me.DGR_SoilNailsOneDS = New System.Windows.Forms.DataGridView
        Me.CNTM_Right = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CopyTableToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem
        Me.NavigationBar1.SuspendLayout()
        CType(Me.DGV_ALL, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_Supports, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_Wall, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_WallVsStage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_SupportsVsStage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_SupportDS, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_ToeFSvsStage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_SupportCheckVsStage, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_ToeFSResistDrive, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_Shear, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_DSview, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.Panel2.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TAB_Supports.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TAB_WallVsStage.SuspendLayout()
        Me.TAB_SupportRvsStage.SuspendLayout()
        Me.TAB_SupportRvsStageDS.SuspendLayout()
        Me.TAB_ToeFSvsStageDS.SuspendLayout()
        Me.TAB_SupportCheckVsStage.SuspendLayout()
        Me.TAB_ToeFS_RESByDRIVE.SuspendLayout()
        Me.TAB_WallV.SuspendLayout()
        Me.TAB_SummaryVsDS.SuspendLayout()
        Me.TAB_SummaryVsDSextended.SuspendLayout()
        CType(Me.DGV_ExtendedSummary, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TAB_ExtendedOneDS.SuspendLayout()
        CType(Me.DGV_ExtendedOneDS, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TAB_KaKpForDS.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.DGV_KaUP, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGV_KpDown, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TAB_SupportsEach.SuspendLayout()
        CType(Me.DGV_SupportsEach, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TAB_Reinforcement.SuspendLayout()
        CType(Me.DGV_Reinforcement, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TAB_Lagging.SuspendLayout()
        CType(Me.DGV_Lag, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TAB_Basal.SuspendLayout()
        CType(Me.DGV_BasalFS, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TAB_Cracking.SuspendLayout()
        CType(Me.DGV_Cracking, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TAB_RTwall.SuspendLayout()
        CType(Me.DGV_RT_Wall, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TAB_SlopeOneDS.SuspendLayout()
        CType(Me.DGR_SlopeOne, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TAB_WaleBeamsOneDS.SuspendLayout()
        CType(Me.DGV_WalesOneDS, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TAB_SoilNailsOneDS.SuspendLayout()
        CType(Me.DGR_SoilNailsOneDS, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CNTM_Right.SuspendLayout()
        Me.SuspendLayout()
        '
        'FormFrameSkinner1
        '
        Me.FormFrameSkinner1.Form = Me
        '
        'NavigationBar1
        '
        Me.NavigationBar1.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.NavigationBar1.Controls.Add(Me.ToggleButton3)
        Me.NavigationBar1.Controls.Add(Me.TOG_SummaryExtendedDS)
        Me.NavigationBar1.Controls.Add(Me.TOG_SummaryDSview)
        Me.NavigationBar1.Controls.Add(Me.TOG_SUMMARY)
        Me.NavigationBar1.Controls.Add(Me.TOG_Supports)
        Me.NavigationBar1.Controls.Add(Me.ToggleButton2)
        Me.NavigationBar1.Controls.Add(Me.TOG_WallM)
        Me.NavigationBar1.Controls.Add(Me.TOG_wallV)
        Me.NavigationBar1.Controls.Add(Me.ToggleButton1)
        Me.NavigationBar1.Controls.Add(Me.ToggleButton4)
        Me.NavigationBar1.Controls.Add(Me.TOG_ExtendedOneDS)
        Me.NavigationBar1.Controls.Add(Me.TOG_SupportRvsStage)
        Me.NavigationBar1.Controls.Add(Me.TOG_SupportRvsStageEach)
        Me.NavigationBar1.Controls.Add(Me.TOG_ToeFSvsStage)
        Me.NavigationBar1.Controls.Add(Me.TOG_SupportCheckVsStageDS)
        Me.NavigationBar1.Controls.Add(Me.TOG_WaleBeamsOneDS)
        Me.NavigationBar1.Controls.Add(Me.TOG_ToeFS_ResistDrive)
        Me.NavigationBar1.Controls.Add(Me.TOG_KaKpDS)
        Me.NavigationBar1.Controls.Add(Me.TOG_Reinforcement)
        Me.NavigationBar1.Controls.Add(Me.TOG_Lagging)
        Me.NavigationBar1.Controls.Add(Me.TOG_Basal)
        Me.NavigationBar1.Controls.Add(Me.TOG_Cracking)
        Me.NavigationBar1.Controls.Add(Me.TOG_SlopeOneDS)
        Me.NavigationBar1.Controls.Add(Me.TOG_SoilNailsOneDS)
        Me.NavigationBar1.Controls.Add(Me.Separator1)
        Me.NavigationBar1.Controls.Add(Me.TOG_LaunchDiagrams)
        Me.NavigationBar1.Controls.Add(Me.TOG_ShowWarnings)
        Me.NavigationBar1.Controls.Add(Me.TOG_RT_Wall)
        Me.NavigationBar1.Dock = System.Windows.Forms.DockStyle.Left
        Me.NavigationBar1.Id = "8c79ce00-78a8-4478-abf1-6c7b44654f65"
        Me.NavigationBar1.Location = New System.Drawing.Point(0, 0)
        Me.NavigationBar1.Name = "NavigationBar1"
        Me.NavigationBar1.Size = New System.Drawing.Size(170, 736)
        Me.NavigationBar1.TabIndex = 1
        Me.NavigationBar1.Text = "NavigationBar1"
        Me.NavigationBar1.UseTabToNavigate = False
        Me.NavigationBar1.WrapNavigation = True
        '
        'ToggleButton3
        '
        Me.ToggleButton3.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToggleButton3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToggleButton3.Id = "30691a74-61a6-4234-a99a-81ea2e80ed12"
        Me.ToggleButton3.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToggleButton3.InformativenessMinimumLevel = "Elegant.Ui.ButtonInformativenessLevel:LargeImage"
        Me.ToggleButton3.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", CType(resources.GetObject("ToggleButton3.LargeImages.Images"), System.Drawing.Image))})
        Me.ToggleButton3.Location = New System.Drawing.Point(2, 2)
        Me.ToggleButton3.Name = "ToggleButton3"
        Me.ToggleButton3.Pressed = True
        Me.ToggleButton3.RadioGroupName = "NavigationBarToggleButtons"
        Me.ToggleButton3.Size = New System.Drawing.Size(166, 36)
        Me.ToggleButton3.SmallImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", CType(resources.GetObject("ToggleButton3.SmallImages.Images"), System.Drawing.Image))})
        Me.ToggleButton3.TabIndex = 18
        Me.ToggleButton3.Text = "All Design Sections"
        Me.ToggleButton3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToggleButton3.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'TOG_SummaryExtendedDS
        '
        Me.TOG_SummaryExtendedDS.Dock = System.Windows.Forms.DockStyle.Top
        Me.TOG_SummaryExtendedDS.Id = "1961bf6e-4ab8-46c0-b68e-291bad32b6e1"
        Me.TOG_SummaryExtendedDS.Location = New System.Drawing.Point(2, 40)
        Me.TOG_SummaryExtendedDS.Name = "TOG_SummaryExtendedDS"
        Me.TOG_SummaryExtendedDS.RadioGroupName = "NavigationBarToggleButtons"
        Me.TOG_SummaryExtendedDS.Size = New System.Drawing.Size(166, 25)
        Me.TOG_SummaryExtendedDS.TabIndex = 17
        Me.TOG_SummaryExtendedDS.Tag = "11"
        Me.TOG_SummaryExtendedDS.Text = "Summary Extended View"
        Me.TOG_SummaryExtendedDS.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TOG_SummaryExtendedDS.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'TOG_SummaryDSview
        '
        Me.TOG_SummaryDSview.Dock = System.Windows.Forms.DockStyle.Top
        Me.TOG_SummaryDSview.Id = "84e41862-dadf-4cb3-ab79-55bde15cebab"
        Me.TOG_SummaryDSview.Location = New System.Drawing.Point(2, 67)
        Me.TOG_SummaryDSview.Name = "TOG_SummaryDSview"
        Me.TOG_SummaryDSview.RadioGroupName = "NavigationBarToggleButtons"
        Me.TOG_SummaryDSview.Size = New System.Drawing.Size(166, 25)
        Me.TOG_SummaryDSview.TabIndex = 16
        Me.TOG_SummaryDSview.Tag = "10"
        Me.TOG_SummaryDSview.Text = "Summary vs Design Section"
        Me.TOG_SummaryDSview.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TOG_SummaryDSview.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'TOG_SUMMARY
        '
        Me.TOG_SUMMARY.Dock = System.Windows.Forms.DockStyle.Top
        Me.TOG_SUMMARY.Id = "aa0faeb9-3231-4344-a22e-e6bdae37a980"
        Me.TOG_SUMMARY.Location = New System.Drawing.Point(2, 94)
        Me.TOG_SUMMARY.Name = "TOG_SUMMARY"
        Me.TOG_SUMMARY.RadioGroupName = "NavigationBarToggleButtons"
        Me.TOG_SUMMARY.Size = New System.Drawing.Size(166, 25)
        Me.TOG_SUMMARY.TabIndex = 0
        Me.TOG_SUMMARY.Tag = "0"
        Me.TOG_SUMMARY.Text = "Summary - Critical Items"
        Me.TOG_SUMMARY.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TOG_SUMMARY.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'TOG_Supports
        '
        Me.TOG_Supports.Dock = System.Windows.Forms.DockStyle.Top
        Me.TOG_Supports.Id = "befc04eb-11eb-49ac-af20-6cfea382aa8d"
        Me.TOG_Supports.Location = New System.Drawing.Point(2, 121)
        Me.TOG_Supports.Name = "TOG_Supports"
        Me.TOG_Supports.RadioGroupName = "NavigationBarToggleButtons"
        Me.TOG_Supports.Size = New System.Drawing.Size(166, 25)
        Me.TOG_Supports.TabIndex = 2
        Me.TOG_Supports.Tag = "1"
        Me.TOG_Supports.Text = "Support Results"
        Me.TOG_Supports.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TOG_Supports.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'ToggleButton2
        '
        Me.ToggleButton2.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToggleButton2.Id = "6dd27861-a75d-4049-b5a5-402ffab11456"
        Me.ToggleButton2.Location = New System.Drawing.Point(2, 148)
        Me.ToggleButton2.Name = "ToggleButton2"
        Me.ToggleButton2.RadioGroupName = "NavigationBarToggleButtons"
        Me.ToggleButton2.Size = New System.Drawing.Size(166, 25)
        Me.ToggleButton2.TabIndex = 1
        Me.ToggleButton2.Tag = "2"
        Me.ToggleButton2.Text = "Wall Results"
        Me.ToggleButton2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToggleButton2.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'TOG_WallM
        '
        Me.TOG_WallM.Dock = System.Windows.Forms.DockStyle.Top
        Me.TOG_WallM.Id = "a69b3ae9-0f09-40fb-9ba9-fca98075302d"
        Me.TOG_WallM.InformativenessMinimumLevel = "Elegant.Ui.ButtonInformativenessLevel:LargeImage"
        Me.TOG_WallM.Location = New System.Drawing.Point(2, 175)
        Me.TOG_WallM.MinimumSize = New System.Drawing.Size(99, 22)
        Me.TOG_WallM.Name = "TOG_WallM"
        Me.TOG_WallM.RadioGroupName = "NavigationBarToggleButtons"
        Me.TOG_WallM.Size = New System.Drawing.Size(166, 25)
        Me.TOG_WallM.TabIndex = 4
        Me.TOG_WallM.Tag = "3"
        Me.TOG_WallM.Text = "Max. Moment vs Stage"
        Me.TOG_WallM.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TOG_WallM.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'TOG_wallV
        '
        Me.TOG_wallV.Dock = System.Windows.Forms.DockStyle.Top
        Me.TOG_wallV.Id = "bf7f2c1c-1b1d-4735-94fa-7140acea6885"
        Me.TOG_wallV.Location = New System.Drawing.Point(2, 202)
        Me.TOG_wallV.Name = "TOG_wallV"
        Me.TOG_wallV.RadioGroupName = "NavigationBarToggleButtons"
        Me.TOG_wallV.Size = New System.Drawing.Size(166, 25)
        Me.TOG_wallV.TabIndex = 15
        Me.TOG_wallV.Tag = "9"
        Me.TOG_wallV.Text = "Max. Shear vs Stage"
        Me.TOG_wallV.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TOG_wallV.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'ToggleButton1
        '
        Me.ToggleButton1.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToggleButton1.Id = "0e62da82-ff79-42f4-a96c-384abd502ded"
        Me.ToggleButton1.Location = New System.Drawing.Point(2, 229)
        Me.ToggleButton1.MinimumSize = New System.Drawing.Size(0, 22)
        Me.ToggleButton1.Name = "ToggleButton1"
        Me.ToggleButton1.RadioGroupName = "NavigationBarToggleButtons"
        Me.ToggleButton1.Size = New System.Drawing.Size(166, 25)
        Me.ToggleButton1.TabIndex = 7
        Me.ToggleButton1.Tag = "4"
        Me.ToggleButton1.Text = "Max. Support F vs Stage"
        Me.ToggleButton1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToggleButton1.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'ToggleButton4
        '
        Me.ToggleButton4.BackgroundImage = CType(resources.GetObject("ToggleButton4.BackgroundImage"), System.Drawing.Image)
        Me.ToggleButton4.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Stretch
        Me.ToggleButton4.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToggleButton4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, CType((System.Drawing.FontStyle.Bold Or System.Drawing.FontStyle.Underline), System.Drawing.FontStyle), System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.ToggleButton4.Id = "b5fa3f3a-8c68-42eb-a9e0-d58df8f71a26"
        Me.ToggleButton4.ImageAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.ToggleButton4.InformativenessMinimumLevel = "Elegant.Ui.ButtonInformativenessLevel:LargeImage"
        Me.ToggleButton4.LargeImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", CType(resources.GetObject("ToggleButton4.LargeImages.Images"), System.Drawing.Image))})
        Me.ToggleButton4.Location = New System.Drawing.Point(2, 256)
        Me.ToggleButton4.Name = "ToggleButton4"
        Me.ToggleButton4.Pressed = True
        Me.ToggleButton4.RadioGroupName = "NavigationBarToggleButtons"
        Me.ToggleButton4.Size = New System.Drawing.Size(166, 36)
        Me.ToggleButton4.SmallImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", CType(resources.GetObject("ToggleButton4.SmallImages.Images"), System.Drawing.Image))})
        Me.ToggleButton4.TabIndex = 19
        Me.ToggleButton4.Text = "One Design Section"
        Me.ToggleButton4.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.ToggleButton4.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'TOG_ExtendedOneDS
        '
        Me.TOG_ExtendedOneDS.Dock = System.Windows.Forms.DockStyle.Top
        Me.TOG_ExtendedOneDS.Id = "e1c3c910-a4a1-4ce4-97e8-feaf9c6640b7"
        Me.TOG_ExtendedOneDS.Location = New System.Drawing.Point(2, 294)
        Me.TOG_ExtendedOneDS.Name = "TOG_ExtendedOneDS"
        Me.TOG_ExtendedOneDS.RadioGroupName = "NavigationBarToggleButtons"
        Me.TOG_ExtendedOneDS.Size = New System.Drawing.Size(166, 25)
        Me.TOG_ExtendedOneDS.TabIndex = 20
        Me.TOG_ExtendedOneDS.Tag = "12"
        Me.TOG_ExtendedOneDS.Text = "Extended Summary"
        Me.TOG_ExtendedOneDS.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TOG_ExtendedOneDS.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'TOG_SupportRvsStage
        '
        Me.TOG_SupportRvsStage.Dock = System.Windows.Forms.DockStyle.Top
        Me.TOG_SupportRvsStage.Id = "075e50f5-d804-420d-8c9d-249ad08741e5"
        Me.TOG_SupportRvsStage.Location = New System.Drawing.Point(2, 321)
        Me.TOG_SupportRvsStage.Name = "TOG_SupportRvsStage"
        Me.TOG_SupportRvsStage.RadioGroupName = "NavigationBarToggleButtons"
        Me.TOG_SupportRvsStage.Size = New System.Drawing.Size(166, 25)
        Me.TOG_SupportRvsStage.TabIndex = 10
        Me.TOG_SupportRvsStage.Tag = "5"
        Me.TOG_SupportRvsStage.Text = "Support Force/S vs Stage"
        Me.TOG_SupportRvsStage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TOG_SupportRvsStage.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'TOG_SupportRvsStageEach
        '
        Me.TOG_SupportRvsStageEach.Dock = System.Windows.Forms.DockStyle.Top
        Me.TOG_SupportRvsStageEach.Id = "b685d45a-44d4-4175-8be8-85ee669758f9"
        Me.TOG_SupportRvsStageEach.Location = New System.Drawing.Point(2, 348)
        Me.TOG_SupportRvsStageEach.Name = "TOG_SupportRvsStageEach"
        Me.TOG_SupportRvsStageEach.RadioGroupName = "NavigationBarToggleButtons"
        Me.TOG_SupportRvsStageEach.Size = New System.Drawing.Size(166, 25)
        Me.TOG_SupportRvsStageEach.TabIndex = 23
        Me.TOG_SupportRvsStageEach.Tag = "14"
        Me.TOG_SupportRvsStageEach.Text = "Support Force vs Stage"
        Me.TOG_SupportRvsStageEach.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TOG_SupportRvsStageEach.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'TOG_ToeFSvsStage
        '
        Me.TOG_ToeFSvsStage.Dock = System.Windows.Forms.DockStyle.Top
        Me.TOG_ToeFSvsStage.Id = "f0061a8c-9936-4478-a501-3c24750f603f"
        Me.TOG_ToeFSvsStage.Location = New System.Drawing.Point(2, 375)
        Me.TOG_ToeFSvsStage.Name = "TOG_ToeFSvsStage"
        Me.TOG_ToeFSvsStage.RadioGroupName = "NavigationBarToggleButtons"
        Me.TOG_ToeFSvsStage.Size = New System.Drawing.Size(166, 25)
        Me.TOG_ToeFSvsStage.TabIndex = 9
        Me.TOG_ToeFSvsStage.Tag = "6"
        Me.TOG_ToeFSvsStage.Text = "Embedment FS vs Stage"
        Me.TOG_ToeFSvsStage.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TOG_ToeFSvsStage.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'TOG_SupportCheckVsStageDS
        '
        Me.TOG_SupportCheckVsStageDS.Dock = System.Windows.Forms.DockStyle.Top
        Me.TOG_SupportCheckVsStageDS.Id = "6de24adc-04e9-4261-b2e2-f5b4a4d1b949"
        Me.TOG_SupportCheckVsStageDS.Location = New System.Drawing.Point(2, 402)
        Me.TOG_SupportCheckVsStageDS.Name = "TOG_SupportCheckVsStageDS"
        Me.TOG_SupportCheckVsStageDS.RadioGroupName = "NavigationBarToggleButtons"
        Me.TOG_SupportCheckVsStageDS.Size = New System.Drawing.Size(166, 25)
        Me.TOG_SupportCheckVsStageDS.TabIndex = 11
        Me.TOG_SupportCheckVsStageDS.Tag = "7"
        Me.TOG_SupportCheckVsStageDS.Text = "Support Check vs Stage"
        Me.TOG_SupportCheckVsStageDS.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TOG_SupportCheckVsStageDS.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'TOG_WaleBeamsOneDS
        '
        Me.TOG_WaleBeamsOneDS.Dock = System.Windows.Forms.DockStyle.Top
        Me.TOG_WaleBeamsOneDS.Id = "f23375ac-c85a-428a-b8b1-ea53730e964d"
        Me.TOG_WaleBeamsOneDS.Location = New System.Drawing.Point(2, 429)
        Me.TOG_WaleBeamsOneDS.Name = "TOG_WaleBeamsOneDS"
        Me.TOG_WaleBeamsOneDS.RadioGroupName = "NavigationBarToggleButtons"
        Me.TOG_WaleBeamsOneDS.Size = New System.Drawing.Size(166, 25)
        Me.TOG_WaleBeamsOneDS.TabIndex = 31
        Me.TOG_WaleBeamsOneDS.Tag = "21"
        Me.TOG_WaleBeamsOneDS.Text = "Wale beams"
        Me.TOG_WaleBeamsOneDS.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TOG_WaleBeamsOneDS.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'TOG_ToeFS_ResistDrive
        '
        Me.TOG_ToeFS_ResistDrive.Dock = System.Windows.Forms.DockStyle.Top
        Me.TOG_ToeFS_ResistDrive.Id = "7644953c-b676-4442-ace4-c7b024b59232"
        Me.TOG_ToeFS_ResistDrive.Location = New System.Drawing.Point(2, 456)
        Me.TOG_ToeFS_ResistDrive.Name = "TOG_ToeFS_ResistDrive"
        Me.TOG_ToeFS_ResistDrive.RadioGroupName = "NavigationBarToggleButtons"
        Me.TOG_ToeFS_ResistDrive.Size = New System.Drawing.Size(166, 25)
        Me.TOG_ToeFS_ResistDrive.TabIndex = 12
        Me.TOG_ToeFS_ResistDrive.Tag = "8"
        Me.TOG_ToeFS_ResistDrive.Text = "Forces (Res. F, M/Drive F, M)"
        Me.TOG_ToeFS_ResistDrive.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TOG_ToeFS_ResistDrive.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'TOG_KaKpDS
        '
        Me.TOG_KaKpDS.Dock = System.Windows.Forms.DockStyle.Top
        Me.TOG_KaKpDS.Id = "4a61b012-fa39-4f67-990f-7cb3c28a6fed"
        Me.TOG_KaKpDS.Location = New System.Drawing.Point(2, 483)
        Me.TOG_KaKpDS.Name = "TOG_KaKpDS"
        Me.TOG_KaKpDS.RadioGroupName = "NavigationBarToggleButtons"
        Me.TOG_KaKpDS.Size = New System.Drawing.Size(166, 25)
        Me.TOG_KaKpDS.TabIndex = 21
        Me.TOG_KaKpDS.Tag = "13"
        Me.TOG_KaKpDS.Text = "Calc. Ka and Kp all stages"
        Me.TOG_KaKpDS.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TOG_KaKpDS.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'TOG_Reinforcement
        '
        Me.TOG_Reinforcement.Dock = System.Windows.Forms.DockStyle.Top
        Me.TOG_Reinforcement.Id = "67a58733-f5d6-493d-bbf9-8d065f9c4305"
        Me.TOG_Reinforcement.Location = New System.Drawing.Point(2, 510)
        Me.TOG_Reinforcement.Name = "TOG_Reinforcement"
        Me.TOG_Reinforcement.RadioGroupName = "NavigationBarToggleButtons"
        Me.TOG_Reinforcement.Size = New System.Drawing.Size(166, 25)
        Me.TOG_Reinforcement.TabIndex = 24
        Me.TOG_Reinforcement.Tag = "15"
        Me.TOG_Reinforcement.Text = "Reinforcement Requirements"
        Me.TOG_Reinforcement.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TOG_Reinforcement.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'TOG_Lagging
        '
        Me.TOG_Lagging.Dock = System.Windows.Forms.DockStyle.Top
        Me.TOG_Lagging.Id = "dd807c7e-5e71-47c6-bdfc-80820b0ca7d8"
        Me.TOG_Lagging.Location = New System.Drawing.Point(2, 537)
        Me.TOG_Lagging.Name = "TOG_Lagging"
        Me.TOG_Lagging.RadioGroupName = "NavigationBarToggleButtons"
        Me.TOG_Lagging.Size = New System.Drawing.Size(166, 25)
        Me.TOG_Lagging.TabIndex = 25
        Me.TOG_Lagging.Tag = "16"
        Me.TOG_Lagging.Text = "Lagging (Estimate)"
        Me.TOG_Lagging.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TOG_Lagging.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'TOG_Basal
        '
        Me.TOG_Basal.Dock = System.Windows.Forms.DockStyle.Top
        Me.TOG_Basal.Id = "74c4ca49-7fb3-4d7d-bed5-dc24f0c04c9a"
        Me.TOG_Basal.Location = New System.Drawing.Point(2, 564)
        Me.TOG_Basal.Name = "TOG_Basal"
        Me.TOG_Basal.RadioGroupName = "NavigationBarToggleButtons"
        Me.TOG_Basal.Size = New System.Drawing.Size(166, 25)
        Me.TOG_Basal.TabIndex = 26
        Me.TOG_Basal.Tag = "17"
        Me.TOG_Basal.Text = "Basal, Clough, Settlement"
        Me.TOG_Basal.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TOG_Basal.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'TOG_Cracking
        '
        Me.TOG_Cracking.Dock = System.Windows.Forms.DockStyle.Top
        Me.TOG_Cracking.Id = "71a88565-1d93-4e4e-ad27-9657e23ce39b"
        Me.TOG_Cracking.Location = New System.Drawing.Point(2, 591)
        Me.TOG_Cracking.Name = "TOG_Cracking"
        Me.TOG_Cracking.RadioGroupName = "NavigationBarToggleButtons"
        Me.TOG_Cracking.Size = New System.Drawing.Size(166, 25)
        Me.TOG_Cracking.TabIndex = 27
        Me.TOG_Cracking.Tag = "18"
        Me.TOG_Cracking.Text = "Crack control summary"
        Me.TOG_Cracking.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TOG_Cracking.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'TOG_SlopeOneDS
        '
        Me.TOG_SlopeOneDS.Dock = System.Windows.Forms.DockStyle.Top
        Me.TOG_SlopeOneDS.Id = "d48e89c6-8ab4-490e-9a62-18331ee18ade"
        Me.TOG_SlopeOneDS.Location = New System.Drawing.Point(2, 618)
        Me.TOG_SlopeOneDS.Name = "TOG_SlopeOneDS"
        Me.TOG_SlopeOneDS.RadioGroupName = "NavigationBarToggleButtons"
        Me.TOG_SlopeOneDS.Size = New System.Drawing.Size(166, 25)
        Me.TOG_SlopeOneDS.TabIndex = 29
        Me.TOG_SlopeOneDS.Tag = "20"
        Me.TOG_SlopeOneDS.Text = "Slope stability summary"
        Me.TOG_SlopeOneDS.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TOG_SlopeOneDS.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'TOG_SoilNailsOneDS
        '
        Me.TOG_SoilNailsOneDS.Dock = System.Windows.Forms.DockStyle.Top
        Me.TOG_SoilNailsOneDS.Id = "e78c15d3-9c4d-46cb-9209-fdcab7ff891f"
        Me.TOG_SoilNailsOneDS.Location = New System.Drawing.Point(2, 645)
        Me.TOG_SoilNailsOneDS.Name = "TOG_SoilNailsOneDS"
        Me.TOG_SoilNailsOneDS.RadioGroupName = "NavigationBarToggleButtons"
        Me.TOG_SoilNailsOneDS.Size = New System.Drawing.Size(166, 25)
        Me.TOG_SoilNailsOneDS.TabIndex = 32
        Me.TOG_SoilNailsOneDS.Tag = "22"
        Me.TOG_SoilNailsOneDS.Text = "Soil nail results"
        Me.TOG_SoilNailsOneDS.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TOG_SoilNailsOneDS.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'Separator1
        '
        Me.Separator1.Id = "56abd608-e994-4672-a856-63351ce88d70"
        Me.Separator1.Location = New System.Drawing.Point(2, 672)
        Me.Separator1.Name = "Separator1"
        Me.Separator1.Orientation = Elegant.Ui.SeparatorOrientation.Horizontal
        Me.Separator1.Size = New System.Drawing.Size(166, 5)
        Me.Separator1.TabIndex = 30
        '
        'TOG_LaunchDiagrams
        '
        Me.TOG_LaunchDiagrams.Dock = System.Windows.Forms.DockStyle.Top
        Me.TOG_LaunchDiagrams.Id = "16971011-feff-4b97-8a8a-8f910c35b0f9"
        Me.TOG_LaunchDiagrams.Location = New System.Drawing.Point(2, 679)
        Me.TOG_LaunchDiagrams.Name = "TOG_LaunchDiagrams"
        Me.TOG_LaunchDiagrams.RadioGroupName = "NavigationBarToggleButtons"
        Me.TOG_LaunchDiagrams.Size = New System.Drawing.Size(166, 25)
        Me.TOG_LaunchDiagrams.TabIndex = 14
        Me.TOG_LaunchDiagrams.Text = "Launch Diagrams"
        Me.TOG_LaunchDiagrams.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TOG_LaunchDiagrams.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'TOG_ShowWarnings
        '
        Me.TOG_ShowWarnings.Dock = System.Windows.Forms.DockStyle.Top
        Me.TOG_ShowWarnings.Id = "310d3550-e185-48b6-b1ec-37a2d53b78f2"
        Me.TOG_ShowWarnings.ImageAlign = System.Drawing.ContentAlignment.BottomLeft
        Me.TOG_ShowWarnings.Location = New System.Drawing.Point(2, 706)
        Me.TOG_ShowWarnings.Name = "TOG_ShowWarnings"
        Me.TOG_ShowWarnings.RadioGroupName = "NavigationBarToggleButtons"
        Me.TOG_ShowWarnings.Size = New System.Drawing.Size(166, 25)
        Me.TOG_ShowWarnings.TabIndex = 22
        Me.TOG_ShowWarnings.Text = "Warnings"
        Me.TOG_ShowWarnings.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TOG_ShowWarnings.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'TOG_RT_Wall
        '
        Me.TOG_RT_Wall.Id = "669abe35-023e-49e7-9b09-613e0f3227f1"
        Me.TOG_RT_Wall.Location = New System.Drawing.Point(2, 733)
        Me.TOG_RT_Wall.Name = "TOG_RT_Wall"
        Me.TOG_RT_Wall.RadioGroupName = "NavigationBarToggleButtons"
        Me.TOG_RT_Wall.Size = New System.Drawing.Size(166, 25)
        Me.TOG_RT_Wall.TabIndex = 28
        Me.TOG_RT_Wall.Tag = "19"
        Me.TOG_RT_Wall.Text = "Retaining wall summary"
        Me.TOG_RT_Wall.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TOG_RT_Wall.TextImageRelation = System.Windows.Forms.TextImageRelation.ImageBeforeText
        '
        'DGV_ALL
        '
        Me.DGV_ALL.AllowUserToAddRows = False
        Me.DGV_ALL.AllowUserToDeleteRows = False
        Me.DGV_ALL.BackgroundColor = System.Drawing.SystemColors.ActiveCaption
        Me.DGV_ALL.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.DGV_ALL.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_ALL.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_SUMALL, Me.COL_DS, Me.COL_ST, Me.COL_WALL, Me.COL_Index})
        Me.DGV_ALL.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGV_ALL.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DGV_ALL.Location = New System.Drawing.Point(3, 3)
        Me.DGV_ALL.Name = "DGV_ALL"
        Me.DGV_ALL.ReadOnly = True
        Me.DGV_ALL.RowHeadersWidth = 250
        Me.DGV_ALL.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DGV_ALL.Size = New System.Drawing.Size(798, 657)
        Me.DGV_ALL.TabIndex = 1
        '
        'COL_SUMALL
        '
        Me.COL_SUMALL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.COL_SUMALL.HeaderText = "Critical Value"
        Me.COL_SUMALL.Name = "COL_SUMALL"
        Me.COL_SUMALL.ReadOnly = True
        Me.COL_SUMALL.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_SUMALL.Width = 67
        '
        'COL_DS
        '
        Me.COL_DS.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.COL_DS.HeaderText = "Critical Design Section"
        Me.COL_DS.Name = "COL_DS"
        Me.COL_DS.ReadOnly = True
        Me.COL_DS.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_DS.Width = 107
        '
        'COL_ST
        '
        Me.COL_ST.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.COL_ST.HeaderText = "Critical Stage"
        Me.COL_ST.Name = "COL_ST"
        Me.COL_ST.ReadOnly = True
        Me.COL_ST.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_ST.Width = 68
        '
        'COL_WALL
        '
        Me.COL_WALL.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.COL_WALL.HeaderText = "Critical Wall"
        Me.COL_WALL.Name = "COL_WALL"
        Me.COL_WALL.ReadOnly = True
        Me.COL_WALL.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_WALL.Width = 61
        '
        'COL_Index
        '
        Me.COL_Index.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.COL_Index.HeaderText = "Critical Item Index"
        Me.COL_Index.Name = "COL_Index"
        Me.COL_Index.ReadOnly = True
        Me.COL_Index.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_Index.Width = 63
        '
        'DGV_Supports
        '
        Me.DGV_Supports.AllowUserToAddRows = False
        Me.DGV_Supports.AllowUserToDeleteRows = False
        Me.DGV_Supports.BackgroundColor = System.Drawing.SystemColors.ActiveCaption
        Me.DGV_Supports.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.DGV_Supports.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Supports.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn1, Me.DataGridViewTextBoxColumn2, Me.DataGridViewTextBoxColumn3, Me.DataGridViewTextBoxColumn4, Me.DataGridViewTextBoxColumn5})
        Me.DGV_Supports.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGV_Supports.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DGV_Supports.Location = New System.Drawing.Point(3, 3)
        Me.DGV_Supports.Name = "DGV_Supports"
        Me.DGV_Supports.ReadOnly = True
        Me.DGV_Supports.RowHeadersWidth = 250
        Me.DGV_Supports.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DGV_Supports.Size = New System.Drawing.Size(798, 657)
        Me.DGV_Supports.TabIndex = 2
        '
        'DataGridViewTextBoxColumn1
        '
        Me.DataGridViewTextBoxColumn1.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.DataGridViewTextBoxColumn1.HeaderText = "Critical Value"
        Me.DataGridViewTextBoxColumn1.Name = "DataGridViewTextBoxColumn1"
        Me.DataGridViewTextBoxColumn1.ReadOnly = True
        Me.DataGridViewTextBoxColumn1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn1.Width = 67
        '
        'DataGridViewTextBoxColumn2
        '
        Me.DataGridViewTextBoxColumn2.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DataGridViewTextBoxColumn2.HeaderText = "Critical Design Section"
        Me.DataGridViewTextBoxColumn2.Name = "DataGridViewTextBoxColumn2"
        Me.DataGridViewTextBoxColumn2.ReadOnly = True
        Me.DataGridViewTextBoxColumn2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn2.Width = 107
        '
        'DataGridViewTextBoxColumn3
        '
        Me.DataGridViewTextBoxColumn3.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DataGridViewTextBoxColumn3.HeaderText = "Critical Stage"
        Me.DataGridViewTextBoxColumn3.Name = "DataGridViewTextBoxColumn3"
        Me.DataGridViewTextBoxColumn3.ReadOnly = True
        Me.DataGridViewTextBoxColumn3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn3.Width = 68
        '
        'DataGridViewTextBoxColumn4
        '
        Me.DataGridViewTextBoxColumn4.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.DataGridViewTextBoxColumn4.HeaderText = "Critical Wall"
        Me.DataGridViewTextBoxColumn4.Name = "DataGridViewTextBoxColumn4"
        Me.DataGridViewTextBoxColumn4.ReadOnly = True
        Me.DataGridViewTextBoxColumn4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn4.Width = 61
        '
        'DataGridViewTextBoxColumn5
        '
        Me.DataGridViewTextBoxColumn5.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.DataGridViewTextBoxColumn5.HeaderText = "Critical Item Index"
        Me.DataGridViewTextBoxColumn5.Name = "DataGridViewTextBoxColumn5"
        Me.DataGridViewTextBoxColumn5.ReadOnly = True
        Me.DataGridViewTextBoxColumn5.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn5.Width = 63
        '
        'DGV_Wall
        '
        Me.DGV_Wall.AllowUserToAddRows = False
        Me.DGV_Wall.AllowUserToDeleteRows = False
        Me.DGV_Wall.BackgroundColor = System.Drawing.SystemColors.ActiveCaption
        Me.DGV_Wall.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.DGV_Wall.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Wall.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn6, Me.DataGridViewTextBoxColumn7, Me.DataGridViewTextBoxColumn8, Me.DataGridViewTextBoxColumn9, Me.DataGridViewTextBoxColumn10})
        Me.DGV_Wall.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGV_Wall.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DGV_Wall.Location = New System.Drawing.Point(0, 0)
        Me.DGV_Wall.Name = "DGV_Wall"
        Me.DGV_Wall.ReadOnly = True
        Me.DGV_Wall.RowHeadersWidth = 250
        Me.DGV_Wall.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DGV_Wall.Size = New System.Drawing.Size(804, 663)
        Me.DGV_Wall.TabIndex = 3
        '
        'DataGridViewTextBoxColumn6
        '
        Me.DataGridViewTextBoxColumn6.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.DataGridViewTextBoxColumn6.HeaderText = "Critical Value"
        Me.DataGridViewTextBoxColumn6.Name = "DataGridViewTextBoxColumn6"
        Me.DataGridViewTextBoxColumn6.ReadOnly = True
        Me.DataGridViewTextBoxColumn6.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn6.Width = 67
        '
        'DataGridViewTextBoxColumn7
        '
        Me.DataGridViewTextBoxColumn7.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DataGridViewTextBoxColumn7.HeaderText = "Critical Design Section"
        Me.DataGridViewTextBoxColumn7.Name = "DataGridViewTextBoxColumn7"
        Me.DataGridViewTextBoxColumn7.ReadOnly = True
        Me.DataGridViewTextBoxColumn7.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn7.Width = 107
        '
        'DataGridViewTextBoxColumn8
        '
        Me.DataGridViewTextBoxColumn8.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.DataGridViewTextBoxColumn8.HeaderText = "Critical Stage"
        Me.DataGridViewTextBoxColumn8.Name = "DataGridViewTextBoxColumn8"
        Me.DataGridViewTextBoxColumn8.ReadOnly = True
        Me.DataGridViewTextBoxColumn8.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn8.Width = 68
        '
        'DataGridViewTextBoxColumn9
        '
        Me.DataGridViewTextBoxColumn9.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.DataGridViewTextBoxColumn9.HeaderText = "Critical Wall"
        Me.DataGridViewTextBoxColumn9.Name = "DataGridViewTextBoxColumn9"
        Me.DataGridViewTextBoxColumn9.ReadOnly = True
        Me.DataGridViewTextBoxColumn9.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn9.Width = 61
        '
        'DataGridViewTextBoxColumn10
        '
        Me.DataGridViewTextBoxColumn10.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.ColumnHeader
        Me.DataGridViewTextBoxColumn10.HeaderText = "Critical Item Index"
        Me.DataGridViewTextBoxColumn10.Name = "DataGridViewTextBoxColumn10"
        Me.DataGridViewTextBoxColumn10.ReadOnly = True
        Me.DataGridViewTextBoxColumn10.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn10.Width = 63
        '
        'DGV_WallVsStage
        '
        Me.DGV_WallVsStage.AllowUserToAddRows = False
        Me.DGV_WallVsStage.AllowUserToDeleteRows = False
        Me.DGV_WallVsStage.BackgroundColor = System.Drawing.SystemColors.ActiveCaption
        Me.DGV_WallVsStage.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.DGV_WallVsStage.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_WallVsStage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGV_WallVsStage.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DGV_WallVsStage.Location = New System.Drawing.Point(0, 0)
        Me.DGV_WallVsStage.Name = "DGV_WallVsStage"
        Me.DGV_WallVsStage.ReadOnly = True
        Me.DGV_WallVsStage.RowHeadersWidth = 250
        Me.DGV_WallVsStage.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DGV_WallVsStage.Size = New System.Drawing.Size(804, 663)
        Me.DGV_WallVsStage.TabIndex = 4
        '
        'DGV_SupportsVsStage
        '
        Me.DGV_SupportsVsStage.AllowUserToAddRows = False
        Me.DGV_SupportsVsStage.AllowUserToDeleteRows = False
        Me.DGV_SupportsVsStage.BackgroundColor = System.Drawing.SystemColors.ActiveCaption
        Me.DGV_SupportsVsStage.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.DGV_SupportsVsStage.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_SupportsVsStage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGV_SupportsVsStage.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DGV_SupportsVsStage.Location = New System.Drawing.Point(0, 0)
        Me.DGV_SupportsVsStage.Name = "DGV_SupportsVsStage"
        Me.DGV_SupportsVsStage.ReadOnly = True
        Me.DGV_SupportsVsStage.RowHeadersWidth = 250
        Me.DGV_SupportsVsStage.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DGV_SupportsVsStage.Size = New System.Drawing.Size(804, 663)
        Me.DGV_SupportsVsStage.TabIndex = 5
        '
        'DGV_SupportDS
        '
        Me.DGV_SupportDS.AllowUserToAddRows = False
        Me.DGV_SupportDS.AllowUserToDeleteRows = False
        Me.DGV_SupportDS.BackgroundColor = System.Drawing.SystemColors.ActiveCaption
        Me.DGV_SupportDS.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.DGV_SupportDS.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_SupportDS.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGV_SupportDS.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DGV_SupportDS.Location = New System.Drawing.Point(0, 0)
        Me.DGV_SupportDS.Name = "DGV_SupportDS"
        Me.DGV_SupportDS.ReadOnly = True
        Me.DGV_SupportDS.RowHeadersWidth = 250
        Me.DGV_SupportDS.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DGV_SupportDS.Size = New System.Drawing.Size(804, 663)
        Me.DGV_SupportDS.TabIndex = 6
        '
        'DGV_ToeFSvsStage
        '
        Me.DGV_ToeFSvsStage.AllowUserToAddRows = False
        Me.DGV_ToeFSvsStage.AllowUserToDeleteRows = False
        Me.DGV_ToeFSvsStage.BackgroundColor = System.Drawing.SystemColors.ActiveCaption
        Me.DGV_ToeFSvsStage.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.DGV_ToeFSvsStage.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_ToeFSvsStage.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_ToeMin, Me.COL_ToeFSpas, Me.COL_FSrot, Me.COL_FSLENGTH, Me.COL_FSpasMob, Me.COL_FS5})
        Me.DGV_ToeFSvsStage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGV_ToeFSvsStage.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DGV_ToeFSvsStage.Location = New System.Drawing.Point(0, 0)
        Me.DGV_ToeFSvsStage.Name = "DGV_ToeFSvsStage"
        Me.DGV_ToeFSvsStage.ReadOnly = True
        Me.DGV_ToeFSvsStage.RowHeadersWidth = 250
        Me.DGV_ToeFSvsStage.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DGV_ToeFSvsStage.Size = New System.Drawing.Size(804, 663)
        Me.DGV_ToeFSvsStage.TabIndex = 7
        '
        'COL_ToeMin
        '
        Me.COL_ToeMin.HeaderText = "Min Toe FS"
        Me.COL_ToeMin.Name = "COL_ToeMin"
        Me.COL_ToeMin.ReadOnly = True
        Me.COL_ToeMin.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'COL_ToeFSpas
        '
        Me.COL_ToeFSpas.HeaderText = "FS1 Passive"
        Me.COL_ToeFSpas.Name = "COL_ToeFSpas"
        Me.COL_ToeFSpas.ReadOnly = True
        Me.COL_ToeFSpas.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'COL_FSrot
        '
        Me.COL_FSrot.HeaderText = "FS2 Rotation"
        Me.COL_FSrot.Name = "COL_FSrot"
        Me.COL_FSrot.ReadOnly = True
        Me.COL_FSrot.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'COL_FSLENGTH
        '
        Me.COL_FSLENGTH.HeaderText = "FS3 Length (from FS1, FS2)"
        Me.COL_FSLENGTH.Name = "COL_FSLENGTH"
        Me.COL_FSLENGTH.ReadOnly = True
        Me.COL_FSLENGTH.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'COL_FSpasMob
        '
        Me.COL_FSpasMob.HeaderText = "FS4 Mobilized Passive"
        Me.COL_FSpasMob.Name = "COL_FSpasMob"
        Me.COL_FSpasMob.ReadOnly = True
        Me.COL_FSpasMob.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'COL_FS5
        '
        Me.COL_FS5.HeaderText = "FS5 Actual Drive Thrust / Theory Active"
        Me.COL_FS5.Name = "COL_FS5"
        Me.COL_FS5.ReadOnly = True
        Me.COL_FS5.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DGV_SupportCheckVsStage
        '
        Me.DGV_SupportCheckVsStage.AllowUserToAddRows = False
        Me.DGV_SupportCheckVsStage.AllowUserToDeleteRows = False
        Me.DGV_SupportCheckVsStage.BackgroundColor = System.Drawing.SystemColors.ActiveCaption
        Me.DGV_SupportCheckVsStage.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.DGV_SupportCheckVsStage.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_SupportCheckVsStage.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGV_SupportCheckVsStage.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DGV_SupportCheckVsStage.Location = New System.Drawing.Point(0, 0)
        Me.DGV_SupportCheckVsStage.Name = "DGV_SupportCheckVsStage"
        Me.DGV_SupportCheckVsStage.ReadOnly = True
        Me.DGV_SupportCheckVsStage.RowHeadersWidth = 250
        Me.DGV_SupportCheckVsStage.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DGV_SupportCheckVsStage.Size = New System.Drawing.Size(804, 663)
        Me.DGV_SupportCheckVsStage.TabIndex = 7
        '
        'DGV_ToeFSResistDrive
        '
        Me.DGV_ToeFSResistDrive.AllowUserToAddRows = False
        Me.DGV_ToeFSResistDrive.AllowUserToDeleteRows = False
        Me.DGV_ToeFSResistDrive.BackgroundColor = System.Drawing.SystemColors.ActiveCaption
        Me.DGV_ToeFSResistDrive.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.DGV_ToeFSResistDrive.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_ToeFSResistDrive.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn12, Me.DataGridViewTextBoxColumn13, Me.DataGridViewTextBoxColumn14, Me.DataGridViewTextBoxColumn15, Me.COL_FS5B, Me.COL_EQsoil, Me.COL_EQwat})
        Me.DGV_ToeFSResistDrive.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGV_ToeFSResistDrive.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DGV_ToeFSResistDrive.Location = New System.Drawing.Point(0, 0)
        Me.DGV_ToeFSResistDrive.Name = "DGV_ToeFSResistDrive"
        Me.DGV_ToeFSResistDrive.ReadOnly = True
        Me.DGV_ToeFSResistDrive.RowHeadersWidth = 250
        Me.DGV_ToeFSResistDrive.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DGV_ToeFSResistDrive.Size = New System.Drawing.Size(804, 663)
        Me.DGV_ToeFSResistDrive.TabIndex = 8
        '
        'DataGridViewTextBoxColumn12
        '
        Me.DataGridViewTextBoxColumn12.HeaderText = "FS1 Passive (FxResist / FxDrive)"
        Me.DataGridViewTextBoxColumn12.Name = "DataGridViewTextBoxColumn12"
        Me.DataGridViewTextBoxColumn12.ReadOnly = True
        Me.DataGridViewTextBoxColumn12.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn13
        '
        Me.DataGridViewTextBoxColumn13.HeaderText = "FS2 Rotation (Mresist / Mdrive)"
        Me.DataGridViewTextBoxColumn13.Name = "DataGridViewTextBoxColumn13"
        Me.DataGridViewTextBoxColumn13.ReadOnly = True
        Me.DataGridViewTextBoxColumn13.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn14
        '
        Me.DataGridViewTextBoxColumn14.HeaderText = "FS3 Length (Embedment / Toe FS=1)"
        Me.DataGridViewTextBoxColumn14.Name = "DataGridViewTextBoxColumn14"
        Me.DataGridViewTextBoxColumn14.ReadOnly = True
        Me.DataGridViewTextBoxColumn14.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn15
        '
        Me.DataGridViewTextBoxColumn15.HeaderText = "FS4 Mobilized Passive (FxPassive / FxPas_Mobilized)"
        Me.DataGridViewTextBoxColumn15.Name = "DataGridViewTextBoxColumn15"
        Me.DataGridViewTextBoxColumn15.ReadOnly = True
        Me.DataGridViewTextBoxColumn15.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'COL_FS5B
        '
        Me.COL_FS5B.HeaderText = "FS5 Actual Drive Thrust / Theory Active"
        Me.COL_FS5B.Name = "COL_FS5B"
        Me.COL_FS5B.ReadOnly = True
        Me.COL_FS5B.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'COL_EQsoil
        '
        Me.COL_EQsoil.HeaderText = "Fh EQ Soil"
        Me.COL_EQsoil.Name = "COL_EQsoil"
        Me.COL_EQsoil.ReadOnly = True
        Me.COL_EQsoil.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'COL_EQwat
        '
        Me.COL_EQwat.HeaderText = "Fh EQ Water"
        Me.COL_EQwat.Name = "COL_EQwat"
        Me.COL_EQwat.ReadOnly = True
        Me.COL_EQwat.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DGV_Shear
        '
        Me.DGV_Shear.AllowUserToAddRows = False
        Me.DGV_Shear.AllowUserToDeleteRows = False
        Me.DGV_Shear.BackgroundColor = System.Drawing.SystemColors.ActiveCaption
        Me.DGV_Shear.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.DGV_Shear.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Shear.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGV_Shear.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DGV_Shear.Location = New System.Drawing.Point(0, 0)
        Me.DGV_Shear.Name = "DGV_Shear"
        Me.DGV_Shear.ReadOnly = True
        Me.DGV_Shear.RowHeadersWidth = 250
        Me.DGV_Shear.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DGV_Shear.Size = New System.Drawing.Size(804, 663)
        Me.DGV_Shear.TabIndex = 5
        '
        'DGV_DSview
        '
        Me.DGV_DSview.AllowUserToAddRows = False
        Me.DGV_DSview.AllowUserToDeleteRows = False
        Me.DGV_DSview.BackgroundColor = System.Drawing.SystemColors.ActiveCaption
        Me.DGV_DSview.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.DGV_DSview.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_DSview.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_M, Me.COL_V, Me.COL_DX, Me.COL_R, Me.COL_SupportCheck, Me.COL_ToeFS, Me.COL_Comment})
        Me.DGV_DSview.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGV_DSview.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DGV_DSview.Location = New System.Drawing.Point(0, 0)
        Me.DGV_DSview.Name = "DGV_DSview"
        Me.DGV_DSview.ReadOnly = True
        Me.DGV_DSview.RowHeadersWidth = 250
        Me.DGV_DSview.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DGV_DSview.Size = New System.Drawing.Size(804, 663)
        Me.DGV_DSview.TabIndex = 6
        '
        'COL_M
        '
        Me.COL_M.FillWeight = 80.0!
        Me.COL_M.HeaderText = "Wall Moment"
        Me.COL_M.Name = "COL_M"
        Me.COL_M.ReadOnly = True
        Me.COL_M.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'COL_V
        '
        Me.COL_V.FillWeight = 80.0!
        Me.COL_V.HeaderText = "Wall Shear"
        Me.COL_V.Name = "COL_V"
        Me.COL_V.ReadOnly = True
        Me.COL_V.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'COL_DX
        '
        Me.COL_DX.FillWeight = 80.0!
        Me.COL_DX.HeaderText = "Wall Displacement"
        Me.COL_DX.Name = "COL_DX"
        Me.COL_DX.ReadOnly = True
        Me.COL_DX.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'COL_R
        '
        Me.COL_R.FillWeight = 80.0!
        Me.COL_R.HeaderText = "Max Support Reaction"
        Me.COL_R.Name = "COL_R"
        Me.COL_R.ReadOnly = True
        Me.COL_R.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'COL_SupportCheck
        '
        Me.COL_SupportCheck.FillWeight = 80.0!
        Me.COL_SupportCheck.HeaderText = "Critical Support Check"
        Me.COL_SupportCheck.Name = "COL_SupportCheck"
        Me.COL_SupportCheck.ReadOnly = True
        Me.COL_SupportCheck.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'COL_ToeFS
        '
        Me.COL_ToeFS.FillWeight = 80.0!
        Me.COL_ToeFS.HeaderText = "Embedment Wall FS"
        Me.COL_ToeFS.Name = "COL_ToeFS"
        Me.COL_ToeFS.ReadOnly = True
        Me.COL_ToeFS.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'COL_Comment
        '
        Me.COL_Comment.HeaderText = "Comments"
        Me.COL_Comment.Name = "COL_Comment"
        Me.COL_Comment.ReadOnly = True
        Me.COL_Comment.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.CHK_ReportWallElements)
        Me.Panel1.Controls.Add(Me.BTN_CopyTable)
        Me.Panel1.Controls.Add(Me.Panel4)
        Me.Panel1.Controls.Add(Me.Label2)
        Me.Panel1.Controls.Add(Me.listWalls)
        Me.Panel1.Controls.Add(Me.Panel2)
        Me.Panel1.Controls.Add(Me.Button1)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Id = "9cd7fa45-d180-4399-84c4-0cd40eaee96d"
        Me.Panel1.Location = New System.Drawing.Point(170, 689)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(812, 47)
        Me.Panel1.TabIndex = 3
        Me.Panel1.Text = "Panel1"
        '
        'CHK_ReportWallElements
        '
        Me.CHK_ReportWallElements.Checked = True
        Me.CHK_ReportWallElements.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CHK_ReportWallElements.Dock = System.Windows.Forms.DockStyle.Right
        Me.CHK_ReportWallElements.Id = "dac99c40-b142-4292-8f95-b9d74406ff63"
        Me.CHK_ReportWallElements.Location = New System.Drawing.Point(482, 0)
        Me.CHK_ReportWallElements.Name = "CHK_ReportWallElements"
        Me.CHK_ReportWallElements.Size = New System.Drawing.Size(127, 47)
        Me.CHK_ReportWallElements.TabIndex = 10
        Me.CHK_ReportWallElements.Text = "Report wall elements"
        Me.CHK_ReportWallElements.WordWrap = True
        '
        'BTN_CopyTable
        '
        Me.BTN_CopyTable.Dock = System.Windows.Forms.DockStyle.Right
        Me.BTN_CopyTable.Id = "7c220947-ce92-43ff-8cb6-a3d6171a7579"
        Me.BTN_CopyTable.Location = New System.Drawing.Point(609, 0)
        Me.BTN_CopyTable.Name = "BTN_CopyTable"
        Me.BTN_CopyTable.Size = New System.Drawing.Size(101, 47)
        Me.BTN_CopyTable.TabIndex = 8
        Me.BTN_CopyTable.Text = "Copy Table Data"
        '
        'Panel4
        '
        Me.Panel4.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel4.Id = "936fc1b8-d85f-42ff-bdcc-cba5c6bf7e8b"
        Me.Panel4.Location = New System.Drawing.Point(710, 0)
        Me.Panel4.Name = "Panel4"
        Me.Panel4.Size = New System.Drawing.Size(30, 47)
        Me.Panel4.TabIndex = 9
        Me.Panel4.Text = "Panel4"
        '
        'Label2
        '
        Me.Label2.Id = "e6ae1242-aed7-4316-a5b8-d72ae476377a"
        Me.Label2.Location = New System.Drawing.Point(274, 1)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(183, 20)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "Select Wall"
        Me.Label2.TextAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label2.Visible = False
        '
        'listWalls
        '
        Me.listWalls.BackColor = System.Drawing.SystemColors.Window
        Me.listWalls.DrawMode = System.Windows.Forms.DrawMode.Normal
        Me.listWalls.DroppedDown = False
        Me.listWalls.Editable = False
        Me.listWalls.FormatInfo = Nothing
        Me.listWalls.FormatString = ""
        Me.listWalls.FormattingEnabled = False
        Me.listWalls.Id = "3189db96-f16a-42e9-8101-6c9e15f24033"
        Me.listWalls.Location = New System.Drawing.Point(275, 21)
        Me.listWalls.Name = "listWalls"
        Me.listWalls.Size = New System.Drawing.Size(182, 21)
        Me.listWalls.Sorted = False
        Me.listWalls.TabIndex = 6
        Me.listWalls.TextEditorWidth = 163
        Me.listWalls.Visible = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.Label1)
        Me.Panel2.Controls.Add(Me.listDesignSections)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Left
        Me.Panel2.Id = "6990f5af-e4c5-4516-a3cc-047ddbc08bdd"
        Me.Panel2.Location = New System.Drawing.Point(0, 0)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(277, 47)
        Me.Panel2.TabIndex = 1
        Me.Panel2.Text = "Panel2"
        '
        'Label1
        '
        Me.Label1.Id = "fd0c33a4-22d1-448a-8a8f-df2e19ead57b"
        Me.Label1.Location = New System.Drawing.Point(7, 1)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(251, 20)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Available Design Sections"
        Me.Label1.TextAlignment = System.Drawing.ContentAlignment.MiddleCenter
        Me.Label1.Visible = False
        '
        'listDesignSections
        '
        Me.listDesignSections.BackColor = System.Drawing.SystemColors.Window
        Me.listDesignSections.DrawMode = System.Windows.Forms.DrawMode.Normal
        Me.listDesignSections.DroppedDown = False
        Me.listDesignSections.Editable = False
        Me.listDesignSections.FormatInfo = Nothing
        Me.listDesignSections.FormatString = ""
        Me.listDesignSections.FormattingEnabled = False
        Me.listDesignSections.Id = "9ee33912-5fc2-42b1-a7d1-3d02eb4427fd"
        Me.listDesignSections.Location = New System.Drawing.Point(8, 21)
        Me.listDesignSections.Name = "listDesignSections"
        Me.listDesignSections.Size = New System.Drawing.Size(251, 21)
        Me.listDesignSections.Sorted = False
        Me.listDesignSections.TabIndex = 4
        Me.listDesignSections.TextEditorWidth = 232
        Me.listDesignSections.Visible = False
        '
        'Button1
        '
        Me.Button1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Button1.Id = "8520d081-1439-405c-a0d3-c47963b925af"
        Me.Button1.Location = New System.Drawing.Point(740, 0)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(72, 47)
        Me.Button1.TabIndex = 0
        Me.Button1.Text = "Exit"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.TabControl1)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(170, 0)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(812, 689)
        Me.Panel3.TabIndex = 4
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TAB_Supports)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TAB_WallVsStage)
        Me.TabControl1.Controls.Add(Me.TAB_SupportRvsStage)
        Me.TabControl1.Controls.Add(Me.TAB_SupportRvsStageDS)
        Me.TabControl1.Controls.Add(Me.TAB_ToeFSvsStageDS)
        Me.TabControl1.Controls.Add(Me.TAB_SupportCheckVsStage)
        Me.TabControl1.Controls.Add(Me.TAB_ToeFS_RESByDRIVE)
        Me.TabControl1.Controls.Add(Me.TAB_WallV)
        Me.TabControl1.Controls.Add(Me.TAB_SummaryVsDS)
        Me.TabControl1.Controls.Add(Me.TAB_SummaryVsDSextended)
        Me.TabControl1.Controls.Add(Me.TAB_ExtendedOneDS)
        Me.TabControl1.Controls.Add(Me.TAB_KaKpForDS)
        Me.TabControl1.Controls.Add(Me.TAB_SupportsEach)
        Me.TabControl1.Controls.Add(Me.TAB_Reinforcement)
        Me.TabControl1.Controls.Add(Me.TAB_Lagging)
        Me.TabControl1.Controls.Add(Me.TAB_Basal)
        Me.TabControl1.Controls.Add(Me.TAB_Cracking)
        Me.TabControl1.Controls.Add(Me.TAB_RTwall)
        Me.TabControl1.Controls.Add(Me.TAB_SlopeOneDS)
        Me.TabControl1.Controls.Add(Me.TAB_WaleBeamsOneDS)
        Me.TabControl1.Controls.Add(Me.TAB_SoilNailsOneDS)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(812, 689)
        Me.TabControl1.TabIndex = 3
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.DGV_ALL)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(804, 663)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Tag = "False"
        Me.TabPage1.Text = "All Design Sections"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'TAB_Supports
        '
        Me.TAB_Supports.Controls.Add(Me.DGV_Supports)
        Me.TAB_Supports.Location = New System.Drawing.Point(4, 22)
        Me.TAB_Supports.Name = "TAB_Supports"
        Me.TAB_Supports.Padding = New System.Windows.Forms.Padding(3)
        Me.TAB_Supports.Size = New System.Drawing.Size(804, 663)
        Me.TAB_Supports.TabIndex = 1
        Me.TAB_Supports.Tag = "False"
        Me.TAB_Supports.Text = "Support Results"
        Me.TAB_Supports.UseVisualStyleBackColor = True
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.DGV_Wall)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(804, 663)
        Me.TabPage2.TabIndex = 2
        Me.TabPage2.Tag = "False"
        Me.TabPage2.Text = "Wall Results"
        Me.TabPage2.UseVisualStyleBackColor = True
        '
        'TAB_WallVsStage
        '
        Me.TAB_WallVsStage.Controls.Add(Me.DGV_WallVsStage)
        Me.TAB_WallVsStage.Location = New System.Drawing.Point(4, 22)
        Me.TAB_WallVsStage.Name = "TAB_WallVsStage"
        Me.TAB_WallVsStage.Size = New System.Drawing.Size(804, 663)
        Me.TAB_WallVsStage.TabIndex = 3
        Me.TAB_WallVsStage.Tag = "False"
        Me.TAB_WallVsStage.Text = "Moment vs Stage"
        Me.TAB_WallVsStage.UseVisualStyleBackColor = True
        '
        'TAB_SupportRvsStage
        '
        Me.TAB_SupportRvsStage.Controls.Add(Me.DGV_SupportsVsStage)
        Me.TAB_SupportRvsStage.Location = New System.Drawing.Point(4, 22)
        Me.TAB_SupportRvsStage.Name = "TAB_SupportRvsStage"
        Me.TAB_SupportRvsStage.Size = New System.Drawing.Size(804, 663)
        Me.TAB_SupportRvsStage.TabIndex = 4
        Me.TAB_SupportRvsStage.Tag = "False"
        Me.TAB_SupportRvsStage.Text = "Max. Support R vs Stage"
        Me.TAB_SupportRvsStage.UseVisualStyleBackColor = True
        '
        'TAB_SupportRvsStageDS
        '
        Me.TAB_SupportRvsStageDS.Controls.Add(Me.DGV_SupportDS)
        Me.TAB_SupportRvsStageDS.Location = New System.Drawing.Point(4, 22)
        Me.TAB_SupportRvsStageDS.Name = "TAB_SupportRvsStageDS"
        Me.TAB_SupportRvsStageDS.Size = New System.Drawing.Size(804, 663)
        Me.TAB_SupportRvsStageDS.TabIndex = 5
        Me.TAB_SupportRvsStageDS.Tag = "True"
        Me.TAB_SupportRvsStageDS.Text = "Support R vs Stage"
        Me.TAB_SupportRvsStageDS.UseVisualStyleBackColor = True
        '
        'TAB_ToeFSvsStageDS
        '
        Me.TAB_ToeFSvsStageDS.Controls.Add(Me.DGV_ToeFSvsStage)
        Me.TAB_ToeFSvsStageDS.Location = New System.Drawing.Point(4, 22)
        Me.TAB_ToeFSvsStageDS.Name = "TAB_ToeFSvsStageDS"
        Me.TAB_ToeFSvsStageDS.Size = New System.Drawing.Size(804, 663)
        Me.TAB_ToeFSvsStageDS.TabIndex = 6
        Me.TAB_ToeFSvsStageDS.Tag = "True"
        Me.TAB_ToeFSvsStageDS.Text = "Toe FS vs Stage"
        Me.TAB_ToeFSvsStageDS.UseVisualStyleBackColor = True
        '
        'TAB_SupportCheckVsStage
        '
        Me.TAB_SupportCheckVsStage.Controls.Add(Me.DGV_SupportCheckVsStage)
        Me.TAB_SupportCheckVsStage.Location = New System.Drawing.Point(4, 22)
        Me.TAB_SupportCheckVsStage.Name = "TAB_SupportCheckVsStage"
        Me.TAB_SupportCheckVsStage.Size = New System.Drawing.Size(804, 663)
        Me.TAB_SupportCheckVsStage.TabIndex = 7
        Me.TAB_SupportCheckVsStage.Tag = "True"
        Me.TAB_SupportCheckVsStage.Text = "Support Check vs Stage"
        Me.TAB_SupportCheckVsStage.UseVisualStyleBackColor = True
        '
        'TAB_ToeFS_RESByDRIVE
        '
        Me.TAB_ToeFS_RESByDRIVE.Controls.Add(Me.DGV_ToeFSResistDrive)
        Me.TAB_ToeFS_RESByDRIVE.Location = New System.Drawing.Point(4, 22)
        Me.TAB_ToeFS_RESByDRIVE.Name = "TAB_ToeFS_RESByDRIVE"
        Me.TAB_ToeFS_RESByDRIVE.Size = New System.Drawing.Size(804, 663)
        Me.TAB_ToeFS_RESByDRIVE.TabIndex = 8
        Me.TAB_ToeFS_RESByDRIVE.Tag = "True"
        Me.TAB_ToeFS_RESByDRIVE.Text = "Toe FS Resist / Drive"
        Me.TAB_ToeFS_RESByDRIVE.UseVisualStyleBackColor = True
        '
        'TAB_WallV
        '
        Me.TAB_WallV.Controls.Add(Me.DGV_Shear)
        Me.TAB_WallV.Location = New System.Drawing.Point(4, 22)
        Me.TAB_WallV.Name = "TAB_WallV"
        Me.TAB_WallV.Size = New System.Drawing.Size(804, 663)
        Me.TAB_WallV.TabIndex = 9
        Me.TAB_WallV.Tag = "False"
        Me.TAB_WallV.Text = "Shear vs Stage"
        Me.TAB_WallV.UseVisualStyleBackColor = True
        '
        'TAB_SummaryVsDS
        '
        Me.TAB_SummaryVsDS.Controls.Add(Me.DGV_DSview)
        Me.TAB_SummaryVsDS.Location = New System.Drawing.Point(4, 22)
        Me.TAB_SummaryVsDS.Name = "TAB_SummaryVsDS"
        Me.TAB_SummaryVsDS.Size = New System.Drawing.Size(804, 663)
        Me.TAB_SummaryVsDS.TabIndex = 10
        Me.TAB_SummaryVsDS.Tag = "False"
        Me.TAB_SummaryVsDS.Text = "Design Section Summary"
        Me.TAB_SummaryVsDS.UseVisualStyleBackColor = True
        '
        'TAB_SummaryVsDSextended
        '
        Me.TAB_SummaryVsDSextended.Controls.Add(Me.DGV_ExtendedSummary)
        Me.TAB_SummaryVsDSextended.Location = New System.Drawing.Point(4, 22)
        Me.TAB_SummaryVsDSextended.Name = "TAB_SummaryVsDSextended"
        Me.TAB_SummaryVsDSextended.Size = New System.Drawing.Size(804, 663)
        Me.TAB_SummaryVsDSextended.TabIndex = 11
        Me.TAB_SummaryVsDSextended.Tag = "False"
        Me.TAB_SummaryVsDSextended.Text = "Extended Summary"
        Me.TAB_SummaryVsDSextended.UseVisualStyleBackColor = True
        '
        'DGV_ExtendedSummary
        '
        Me.DGV_ExtendedSummary.AllowUserToAddRows = False
        Me.DGV_ExtendedSummary.AllowUserToDeleteRows = False
        Me.DGV_ExtendedSummary.BackgroundColor = System.Drawing.SystemColors.ActiveCaption
        Me.DGV_ExtendedSummary.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.DGV_ExtendedSummary.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_ExtendedSummary.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn21, Me.DataGridViewTextBoxColumn17, Me.COL_DZ, Me.DataGridViewTextBoxColumn11, Me.COL_WallMelement, Me.DataGridViewTextBoxColumn16, Me.COL_ShearElement, Me.COL_STR1, Me.COL_STR2, Me.COL_STR3, Me.COL_FIC1, Me.COL_FIS1, Me.DataGridViewTextBoxColumn18, Me.COL_SupportRmax1, Me.DataGridViewTextBoxColumn19, Me.COL_STR4, Me.COL_GEO1, Me.COL_FSbasal, Me.COL_FS_PAS, Me.COL_FS_ROT, Me.COL_FS_Length, Me.COL_FS_ZCUT, Me.COL_FS_mob, Me.COL_FS_Active, Me.COL_FS_HYD, Me.COL_Qflow, Me.COL_FS_Slope})
        Me.DGV_ExtendedSummary.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGV_ExtendedSummary.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DGV_ExtendedSummary.Location = New System.Drawing.Point(0, 0)
        Me.DGV_ExtendedSummary.Name = "DGV_ExtendedSummary"
        Me.DGV_ExtendedSummary.ReadOnly = True
        Me.DGV_ExtendedSummary.RowHeadersWidth = 250
        Me.DGV_ExtendedSummary.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DGV_ExtendedSummary.Size = New System.Drawing.Size(804, 663)
        Me.DGV_ExtendedSummary.TabIndex = 7
        '
        'DataGridViewTextBoxColumn21
        '
        Me.DataGridViewTextBoxColumn21.HeaderText = "Calculation Result"
        Me.DataGridViewTextBoxColumn21.Name = "DataGridViewTextBoxColumn21"
        Me.DataGridViewTextBoxColumn21.ReadOnly = True
        Me.DataGridViewTextBoxColumn21.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn17
        '
        Me.DataGridViewTextBoxColumn17.FillWeight = 80.0!
        Me.DataGridViewTextBoxColumn17.HeaderText = "Wall Displacement"
        Me.DataGridViewTextBoxColumn17.Name = "DataGridViewTextBoxColumn17"
        Me.DataGridViewTextBoxColumn17.ReadOnly = True
        Me.DataGridViewTextBoxColumn17.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn17.Width = 60
        '
        'COL_DZ
        '
        Me.COL_DZ.HeaderText = "Settlement"
        Me.COL_DZ.Name = "COL_DZ"
        Me.COL_DZ.ReadOnly = True
        Me.COL_DZ.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_DZ.Width = 50
        '
        'DataGridViewTextBoxColumn11
        '
        Me.DataGridViewTextBoxColumn11.FillWeight = 80.0!
        Me.DataGridViewTextBoxColumn11.HeaderText = "Wall Moment"
        Me.DataGridViewTextBoxColumn11.Name = "DataGridViewTextBoxColumn11"
        Me.DataGridViewTextBoxColumn11.ReadOnly = True
        Me.DataGridViewTextBoxColumn11.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn11.ToolTipText = "Max. Wall Moment per unitl length of wall"
        Me.DataGridViewTextBoxColumn11.Width = 60
        '
        'COL_WallMelement
        '
        Me.COL_WallMelement.HeaderText = "Wall Moment"
        Me.COL_WallMelement.Name = "COL_WallMelement"
        Me.COL_WallMelement.ReadOnly = True
        Me.COL_WallMelement.ToolTipText = "Max. Wall Moment per wall element (for spacing s)"
        '
        'DataGridViewTextBoxColumn16
        '
        Me.DataGridViewTextBoxColumn16.FillWeight = 80.0!
        Me.DataGridViewTextBoxColumn16.HeaderText = "Wall Shear"
        Me.DataGridViewTextBoxColumn16.Name = "DataGridViewTextBoxColumn16"
        Me.DataGridViewTextBoxColumn16.ReadOnly = True
        Me.DataGridViewTextBoxColumn16.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn16.ToolTipText = "Max. Wall Shear per unitl length of wall"
        Me.DataGridViewTextBoxColumn16.Width = 60
        '
        'COL_ShearElement
        '
        Me.COL_ShearElement.HeaderText = "Wall Shear"
        Me.COL_ShearElement.Name = "COL_ShearElement"
        Me.COL_ShearElement.ReadOnly = True
        Me.COL_ShearElement.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'COL_STR1
        '
        Me.COL_STR1.HeaderText = "STR Combined Wall Ratio"
        Me.COL_STR1.Name = "COL_STR1"
        Me.COL_STR1.ReadOnly = True
        Me.COL_STR1.Width = 50
        '
        'COL_STR2
        '
        Me.COL_STR2.HeaderText = "STR Moment Wall Ratio"
        Me.COL_STR2.Name = "COL_STR2"
        Me.COL_STR2.ReadOnly = True
        Me.COL_STR2.Width = 50
        '
        'COL_STR3
        '
        Me.COL_STR3.HeaderText = "STR Shear Wall Ratio"
        Me.COL_STR3.Name = "COL_STR3"
        Me.COL_STR3.ReadOnly = True
        Me.COL_STR3.Width = 50
        '
        'COL_FIC1
        '
        Me.COL_FIC1.HeaderText = "Wall Concrete Service Stress Ratio FIC"
        Me.COL_FIC1.Name = "COL_FIC1"
        Me.COL_FIC1.ReadOnly = True
        Me.COL_FIC1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_FIC1.Width = 50
        '
        'COL_FIS1
        '
        Me.COL_FIS1.HeaderText = "Wall Reinforcement Service Stress Ratio FIS"
        Me.COL_FIS1.Name = "COL_FIS1"
        Me.COL_FIS1.ReadOnly = True
        Me.COL_FIS1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_FIS1.Width = 50
        '
        'DataGridViewTextBoxColumn18
        '
        Me.DataGridViewTextBoxColumn18.FillWeight = 80.0!
        Me.DataGridViewTextBoxColumn18.HeaderText = "Max Support Reaction"
        Me.DataGridViewTextBoxColumn18.Name = "DataGridViewTextBoxColumn18"
        Me.DataGridViewTextBoxColumn18.ReadOnly = True
        Me.DataGridViewTextBoxColumn18.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn18.ToolTipText = "Max support reaction per unit length"
        Me.DataGridViewTextBoxColumn18.Width = 60
        '
        'COL_SupportRmax1
        '
        Me.COL_SupportRmax1.HeaderText = "Max Support Reaction"
        Me.COL_SupportRmax1.Name = "COL_SupportRmax1"
        Me.COL_SupportRmax1.ReadOnly = True
        Me.COL_SupportRmax1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_SupportRmax1.ToolTipText = "Max support reaction"
        '
        'DataGridViewTextBoxColumn19
        '
        Me.DataGridViewTextBoxColumn19.FillWeight = 80.0!
        Me.DataGridViewTextBoxColumn19.HeaderText = "Critical Support Check"
        Me.DataGridViewTextBoxColumn19.Name = "DataGridViewTextBoxColumn19"
        Me.DataGridViewTextBoxColumn19.ReadOnly = True
        Me.DataGridViewTextBoxColumn19.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn19.Width = 50
        '
        'COL_STR4
        '
        Me.COL_STR4.HeaderText = "STR Support Ratio"
        Me.COL_STR4.Name = "COL_STR4"
        Me.COL_STR4.ReadOnly = True
        Me.COL_STR4.Width = 50
        '
        'COL_GEO1
        '
        Me.COL_GEO1.HeaderText = "Support Geotech Capacity Ratio (pull out) "
        Me.COL_GEO1.Name = "COL_GEO1"
        Me.COL_GEO1.ReadOnly = True
        Me.COL_GEO1.Width = 50
        '
        'COL_FSbasal
        '
        Me.COL_FSbasal.HeaderText = "FS Basal"
        Me.COL_FSbasal.Name = "COL_FSbasal"
        Me.COL_FSbasal.ReadOnly = True
        Me.COL_FSbasal.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_FSbasal.Width = 50
        '
        'COL_FS_PAS
        '
        Me.COL_FS_PAS.HeaderText = "Toe FS Passive (Classic)"
        Me.COL_FS_PAS.Name = "COL_FS_PAS"
        Me.COL_FS_PAS.ReadOnly = True
        Me.COL_FS_PAS.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_FS_PAS.Width = 50
        '
        'COL_FS_ROT
        '
        Me.COL_FS_ROT.HeaderText = "Toe FS Rotation (Classic)"
        Me.COL_FS_ROT.Name = "COL_FS_ROT"
        Me.COL_FS_ROT.ReadOnly = True
        Me.COL_FS_ROT.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_FS_ROT.Width = 50
        '
        'COL_FS_Length
        '
        Me.COL_FS_Length.HeaderText = "Toe FS Length (Classic)"
        Me.COL_FS_Length.Name = "COL_FS_Length"
        Me.COL_FS_Length.ReadOnly = True
        Me.COL_FS_Length.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_FS_Length.Width = 50
        '
        'COL_FS_ZCUT
        '
        Me.COL_FS_ZCUT.HeaderText = "Zcut (Paratie)"
        Me.COL_FS_ZCUT.Name = "COL_FS_ZCUT"
        Me.COL_FS_ZCUT.ReadOnly = True
        Me.COL_FS_ZCUT.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_FS_ZCUT.Width = 50
        '
        'COL_FS_mob
        '
        Me.COL_FS_mob.HeaderText = "FS Mobilized Passive (Paratie)"
        Me.COL_FS_mob.Name = "COL_FS_mob"
        Me.COL_FS_mob.ReadOnly = True
        Me.COL_FS_mob.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_FS_mob.Width = 50
        '
        'COL_FS_Active
        '
        Me.COL_FS_Active.HeaderText = "FS True/Active (Paratie)"
        Me.COL_FS_Active.Name = "COL_FS_Active"
        Me.COL_FS_Active.ReadOnly = True
        Me.COL_FS_Active.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_FS_Active.Width = 50
        '
        'COL_FS_HYD
        '
        Me.COL_FS_HYD.HeaderText = "Hydraulic Heave FS"
        Me.COL_FS_HYD.Name = "COL_FS_HYD"
        Me.COL_FS_HYD.ReadOnly = True
        Me.COL_FS_HYD.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_FS_HYD.Width = 50
        '
        'COL_Qflow
        '
        Me.COL_Qflow.HeaderText = "Q flow"
        Me.COL_Qflow.Name = "COL_Qflow"
        Me.COL_Qflow.ReadOnly = True
        Me.COL_Qflow.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_Qflow.Width = 60
        '
        'COL_FS_Slope
        '
        Me.COL_FS_Slope.HeaderText = "FS Slope"
        Me.COL_FS_Slope.Name = "COL_FS_Slope"
        Me.COL_FS_Slope.ReadOnly = True
        Me.COL_FS_Slope.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_FS_Slope.Width = 60
        '
        'TAB_ExtendedOneDS
        '
        Me.TAB_ExtendedOneDS.Controls.Add(Me.DGV_ExtendedOneDS)
        Me.TAB_ExtendedOneDS.Location = New System.Drawing.Point(4, 22)
        Me.TAB_ExtendedOneDS.Name = "TAB_ExtendedOneDS"
        Me.TAB_ExtendedOneDS.Size = New System.Drawing.Size(804, 663)
        Me.TAB_ExtendedOneDS.TabIndex = 12
        Me.TAB_ExtendedOneDS.Tag = "True"
        Me.TAB_ExtendedOneDS.Text = "Extended vs Stage"
        Me.TAB_ExtendedOneDS.UseVisualStyleBackColor = True
        '
        'DGV_ExtendedOneDS
        '
        Me.DGV_ExtendedOneDS.AllowUserToAddRows = False
        Me.DGV_ExtendedOneDS.AllowUserToDeleteRows = False
        Me.DGV_ExtendedOneDS.BackgroundColor = System.Drawing.SystemColors.ActiveCaption
        Me.DGV_ExtendedOneDS.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.DGV_ExtendedOneDS.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_ExtendedOneDS.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn20, Me.DataGridViewTextBoxColumn22, Me.DataGridViewTextBoxColumn23, Me.DataGridViewTextBoxColumn24, Me.COL_WallM22, Me.DataGridViewTextBoxColumn25, Me.COL_Shear22, Me.DataGridViewTextBoxColumn26, Me.DataGridViewTextBoxColumn27, Me.DataGridViewTextBoxColumn28, Me.COL_FIC2, Me.COL_FIS2, Me.DataGridViewTextBoxColumn29, Me.COL_SupporR22, Me.DataGridViewTextBoxColumn30, Me.DataGridViewTextBoxColumn31, Me.DataGridViewTextBoxColumn32, Me.DataGridViewTextBoxColumn33, Me.DataGridViewTextBoxColumn34, Me.DataGridViewTextBoxColumn35, Me.DataGridViewTextBoxColumn36, Me.DataGridViewTextBoxColumn37, Me.DataGridViewTextBoxColumn38, Me.DataGridViewTextBoxColumn39, Me.DataGridViewTextBoxColumn40, Me.COL_Qflow2, Me.COL_FSlope})
        Me.DGV_ExtendedOneDS.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGV_ExtendedOneDS.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DGV_ExtendedOneDS.Location = New System.Drawing.Point(0, 0)
        Me.DGV_ExtendedOneDS.Name = "DGV_ExtendedOneDS"
        Me.DGV_ExtendedOneDS.ReadOnly = True
        Me.DGV_ExtendedOneDS.RowHeadersWidth = 250
        Me.DGV_ExtendedOneDS.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DGV_ExtendedOneDS.Size = New System.Drawing.Size(804, 663)
        Me.DGV_ExtendedOneDS.TabIndex = 8
        '
        'DataGridViewTextBoxColumn20
        '
        Me.DataGridViewTextBoxColumn20.HeaderText = "Calculation Result"
        Me.DataGridViewTextBoxColumn20.Name = "DataGridViewTextBoxColumn20"
        Me.DataGridViewTextBoxColumn20.ReadOnly = True
        Me.DataGridViewTextBoxColumn20.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn22
        '
        Me.DataGridViewTextBoxColumn22.FillWeight = 80.0!
        Me.DataGridViewTextBoxColumn22.HeaderText = "Wall Displacement"
        Me.DataGridViewTextBoxColumn22.Name = "DataGridViewTextBoxColumn22"
        Me.DataGridViewTextBoxColumn22.ReadOnly = True
        Me.DataGridViewTextBoxColumn22.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn22.Width = 60
        '
        'DataGridViewTextBoxColumn23
        '
        Me.DataGridViewTextBoxColumn23.HeaderText = "Settlement"
        Me.DataGridViewTextBoxColumn23.Name = "DataGridViewTextBoxColumn23"
        Me.DataGridViewTextBoxColumn23.ReadOnly = True
        Me.DataGridViewTextBoxColumn23.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn23.Width = 50
        '
        'DataGridViewTextBoxColumn24
        '
        Me.DataGridViewTextBoxColumn24.FillWeight = 80.0!
        Me.DataGridViewTextBoxColumn24.HeaderText = "Wall Moment"
        Me.DataGridViewTextBoxColumn24.Name = "DataGridViewTextBoxColumn24"
        Me.DataGridViewTextBoxColumn24.ReadOnly = True
        Me.DataGridViewTextBoxColumn24.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn24.Width = 60
        '
        'COL_WallM22
        '
        Me.COL_WallM22.HeaderText = "Wall Moment"
        Me.COL_WallM22.Name = "COL_WallM22"
        Me.COL_WallM22.ReadOnly = True
        Me.COL_WallM22.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn25
        '
        Me.DataGridViewTextBoxColumn25.FillWeight = 80.0!
        Me.DataGridViewTextBoxColumn25.HeaderText = "Wall Shear"
        Me.DataGridViewTextBoxColumn25.Name = "DataGridViewTextBoxColumn25"
        Me.DataGridViewTextBoxColumn25.ReadOnly = True
        Me.DataGridViewTextBoxColumn25.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn25.Width = 60
        '
        'COL_Shear22
        '
        Me.COL_Shear22.HeaderText = "Wall Shear"
        Me.COL_Shear22.Name = "COL_Shear22"
        Me.COL_Shear22.ReadOnly = True
        Me.COL_Shear22.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn26
        '
        Me.DataGridViewTextBoxColumn26.HeaderText = "STR Combined Wall Ratio"
        Me.DataGridViewTextBoxColumn26.Name = "DataGridViewTextBoxColumn26"
        Me.DataGridViewTextBoxColumn26.ReadOnly = True
        Me.DataGridViewTextBoxColumn26.Width = 50
        '
        'DataGridViewTextBoxColumn27
        '
        Me.DataGridViewTextBoxColumn27.HeaderText = "STR Moment Wall Ratio"
        Me.DataGridViewTextBoxColumn27.Name = "DataGridViewTextBoxColumn27"
        Me.DataGridViewTextBoxColumn27.ReadOnly = True
        Me.DataGridViewTextBoxColumn27.Width = 50
        '
        'DataGridViewTextBoxColumn28
        '
        Me.DataGridViewTextBoxColumn28.HeaderText = "STR Shear Wall Ratio"
        Me.DataGridViewTextBoxColumn28.Name = "DataGridViewTextBoxColumn28"
        Me.DataGridViewTextBoxColumn28.ReadOnly = True
        Me.DataGridViewTextBoxColumn28.Width = 50
        '
        'COL_FIC2
        '
        Me.COL_FIC2.HeaderText = "Concrete Service Stress Wall Ratio FIC"
        Me.COL_FIC2.Name = "COL_FIC2"
        Me.COL_FIC2.ReadOnly = True
        Me.COL_FIC2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'COL_FIS2
        '
        Me.COL_FIS2.HeaderText = "Reinforcement Service Stress Ratio FIS "
        Me.COL_FIS2.Name = "COL_FIS2"
        Me.COL_FIS2.ReadOnly = True
        Me.COL_FIS2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn29
        '
        Me.DataGridViewTextBoxColumn29.FillWeight = 80.0!
        Me.DataGridViewTextBoxColumn29.HeaderText = "Max Support Reaction"
        Me.DataGridViewTextBoxColumn29.Name = "DataGridViewTextBoxColumn29"
        Me.DataGridViewTextBoxColumn29.ReadOnly = True
        Me.DataGridViewTextBoxColumn29.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn29.Width = 60
        '
        'COL_SupporR22
        '
        Me.COL_SupporR22.HeaderText = "Max Support Reaction"
        Me.COL_SupporR22.Name = "COL_SupporR22"
        Me.COL_SupporR22.ReadOnly = True
        Me.COL_SupporR22.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DataGridViewTextBoxColumn30
        '
        Me.DataGridViewTextBoxColumn30.FillWeight = 80.0!
        Me.DataGridViewTextBoxColumn30.HeaderText = "Critical Support Check"
        Me.DataGridViewTextBoxColumn30.Name = "DataGridViewTextBoxColumn30"
        Me.DataGridViewTextBoxColumn30.ReadOnly = True
        Me.DataGridViewTextBoxColumn30.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn30.Width = 50
        '
        'DataGridViewTextBoxColumn31
        '
        Me.DataGridViewTextBoxColumn31.HeaderText = "STR Support Ratio"
        Me.DataGridViewTextBoxColumn31.Name = "DataGridViewTextBoxColumn31"
        Me.DataGridViewTextBoxColumn31.ReadOnly = True
        Me.DataGridViewTextBoxColumn31.Width = 50
        '
        'DataGridViewTextBoxColumn32
        '
        Me.DataGridViewTextBoxColumn32.HeaderText = "Support Geotech Capacity Ratio (pull out) "
        Me.DataGridViewTextBoxColumn32.Name = "DataGridViewTextBoxColumn32"
        Me.DataGridViewTextBoxColumn32.ReadOnly = True
        Me.DataGridViewTextBoxColumn32.Width = 50
        '
        'DataGridViewTextBoxColumn33
        '
        Me.DataGridViewTextBoxColumn33.HeaderText = "FS Basal"
        Me.DataGridViewTextBoxColumn33.Name = "DataGridViewTextBoxColumn33"
        Me.DataGridViewTextBoxColumn33.ReadOnly = True
        Me.DataGridViewTextBoxColumn33.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn33.Width = 50
        '
        'DataGridViewTextBoxColumn34
        '
        Me.DataGridViewTextBoxColumn34.HeaderText = "Toe FS Passive (Classic)"
        Me.DataGridViewTextBoxColumn34.Name = "DataGridViewTextBoxColumn34"
        Me.DataGridViewTextBoxColumn34.ReadOnly = True
        Me.DataGridViewTextBoxColumn34.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn34.Width = 50
        '
        'DataGridViewTextBoxColumn35
        '
        Me.DataGridViewTextBoxColumn35.HeaderText = "Toe FS Rotation (Classic)"
        Me.DataGridViewTextBoxColumn35.Name = "DataGridViewTextBoxColumn35"
        Me.DataGridViewTextBoxColumn35.ReadOnly = True
        Me.DataGridViewTextBoxColumn35.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn35.Width = 50
        '
        'DataGridViewTextBoxColumn36
        '
        Me.DataGridViewTextBoxColumn36.HeaderText = "Toe FS Length (Classic)"
        Me.DataGridViewTextBoxColumn36.Name = "DataGridViewTextBoxColumn36"
        Me.DataGridViewTextBoxColumn36.ReadOnly = True
        Me.DataGridViewTextBoxColumn36.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn36.Width = 50
        '
        'DataGridViewTextBoxColumn37
        '
        Me.DataGridViewTextBoxColumn37.HeaderText = "Zcut (Paratie)"
        Me.DataGridViewTextBoxColumn37.Name = "DataGridViewTextBoxColumn37"
        Me.DataGridViewTextBoxColumn37.ReadOnly = True
        Me.DataGridViewTextBoxColumn37.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn37.Width = 50
        '
        'DataGridViewTextBoxColumn38
        '
        Me.DataGridViewTextBoxColumn38.HeaderText = "FS Mobilized Passive (Paratie)"
        Me.DataGridViewTextBoxColumn38.Name = "DataGridViewTextBoxColumn38"
        Me.DataGridViewTextBoxColumn38.ReadOnly = True
        Me.DataGridViewTextBoxColumn38.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn38.Width = 50
        '
        'DataGridViewTextBoxColumn39
        '
        Me.DataGridViewTextBoxColumn39.HeaderText = "FS True/Active (Paratie)"
        Me.DataGridViewTextBoxColumn39.Name = "DataGridViewTextBoxColumn39"
        Me.DataGridViewTextBoxColumn39.ReadOnly = True
        Me.DataGridViewTextBoxColumn39.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn39.Width = 50
        '
        'DataGridViewTextBoxColumn40
        '
        Me.DataGridViewTextBoxColumn40.HeaderText = "Hydraulic Heave FS"
        Me.DataGridViewTextBoxColumn40.Name = "DataGridViewTextBoxColumn40"
        Me.DataGridViewTextBoxColumn40.ReadOnly = True
        Me.DataGridViewTextBoxColumn40.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn40.Width = 50
        '
        'COL_Qflow2
        '
        Me.COL_Qflow2.HeaderText = "Q flow"
        Me.COL_Qflow2.Name = "COL_Qflow2"
        Me.COL_Qflow2.ReadOnly = True
        Me.COL_Qflow2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_Qflow2.Width = 60
        '
        'COL_FSlope
        '
        Me.COL_FSlope.HeaderText = "FS slope"
        Me.COL_FSlope.Name = "COL_FSlope"
        Me.COL_FSlope.ReadOnly = True
        Me.COL_FSlope.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_FSlope.Width = 60
        '
        'TAB_KaKpForDS
        '
        Me.TAB_KaKpForDS.Controls.Add(Me.SplitContainer1)
        Me.TAB_KaKpForDS.Location = New System.Drawing.Point(4, 22)
        Me.TAB_KaKpForDS.Name = "TAB_KaKpForDS"
        Me.TAB_KaKpForDS.Size = New System.Drawing.Size(804, 663)
        Me.TAB_KaKpForDS.TabIndex = 13
        Me.TAB_KaKpForDS.Tag = "True"
        Me.TAB_KaKpForDS.Text = "Ka and Kp Calculation and Other Stage Values"
        Me.TAB_KaKpForDS.UseVisualStyleBackColor = True
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(195, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.SplitContainer1.Panel1.Controls.Add(Me.DGV_KaUP)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label4)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.BackColor = System.Drawing.Color.FromArgb(CType(CType(195, Byte), Integer), CType(CType(195, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.SplitContainer1.Panel2.Controls.Add(Me.DGV_KpDown)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label3)
        Me.SplitContainer1.Size = New System.Drawing.Size(804, 663)
        Me.SplitContainer1.SplitterDistance = 337
        Me.SplitContainer1.TabIndex = 0
        '
        'DGV_KaUP
        '
        Me.DGV_KaUP.AllowUserToAddRows = False
        Me.DGV_KaUP.AllowUserToDeleteRows = False
        Me.DGV_KaUP.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.DGV_KaUP.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.DGV_KaUP.BackgroundColor = System.Drawing.SystemColors.ActiveCaption
        Me.DGV_KaUP.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.DGV_KaUP.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_KaUP.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn41, Me.DataGridViewTextBoxColumn42, Me.DataGridViewTextBoxColumn44, Me.DataGridViewTextBoxColumn45, Me.DataGridViewTextBoxColumn46, Me.DataGridViewTextBoxColumn47, Me.DataGridViewTextBoxColumn48, Me.DataGridViewTextBoxColumn49, Me.DataGridViewTextBoxColumn50, Me.CK_Notes2})
        Me.DGV_KaUP.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGV_KaUP.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DGV_KaUP.Location = New System.Drawing.Point(0, 23)
        Me.DGV_KaUP.Name = "DGV_KaUP"
        Me.DGV_KaUP.ReadOnly = True
        Me.DGV_KaUP.RowHeadersWidth = 100
        Me.DGV_KaUP.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DGV_KaUP.Size = New System.Drawing.Size(804, 314)
        Me.DGV_KaUP.TabIndex = 10
        '
        'DataGridViewTextBoxColumn41
        '
        Me.DataGridViewTextBoxColumn41.HeaderText = "Layer"
        Me.DataGridViewTextBoxColumn41.Name = "DataGridViewTextBoxColumn41"
        Me.DataGridViewTextBoxColumn41.ReadOnly = True
        Me.DataGridViewTextBoxColumn41.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn41.Width = 39
        '
        'DataGridViewTextBoxColumn42
        '
        Me.DataGridViewTextBoxColumn42.HeaderText = "Drained-Undrained"
        Me.DataGridViewTextBoxColumn42.Name = "DataGridViewTextBoxColumn42"
        Me.DataGridViewTextBoxColumn42.ReadOnly = True
        Me.DataGridViewTextBoxColumn42.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn42.Width = 102
        '
        'DataGridViewTextBoxColumn44
        '
        Me.DataGridViewTextBoxColumn44.HeaderText = "Method Description"
        Me.DataGridViewTextBoxColumn44.Name = "DataGridViewTextBoxColumn44"
        Me.DataGridViewTextBoxColumn44.ReadOnly = True
        Me.DataGridViewTextBoxColumn44.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn44.Width = 95
        '
        'DataGridViewTextBoxColumn45
        '
        Me.DataGridViewTextBoxColumn45.HeaderText = "Used Wall Delta (deg)"
        Me.DataGridViewTextBoxColumn45.Name = "DataGridViewTextBoxColumn45"
        Me.DataGridViewTextBoxColumn45.ReadOnly = True
        Me.DataGridViewTextBoxColumn45.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn45.Width = 84
        '
        'DataGridViewTextBoxColumn46
        '
        Me.DataGridViewTextBoxColumn46.HeaderText = "Used Soil Friction (deg)"
        Me.DataGridViewTextBoxColumn46.Name = "DataGridViewTextBoxColumn46"
        Me.DataGridViewTextBoxColumn46.ReadOnly = True
        Me.DataGridViewTextBoxColumn46.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn46.Width = 88
        '
        'DataGridViewTextBoxColumn47
        '
        Me.DataGridViewTextBoxColumn47.HeaderText = "Used c'"
        Me.DataGridViewTextBoxColumn47.Name = "DataGridViewTextBoxColumn47"
        Me.DataGridViewTextBoxColumn47.ReadOnly = True
        Me.DataGridViewTextBoxColumn47.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn47.Width = 44
        '
        'DataGridViewTextBoxColumn48
        '
        Me.DataGridViewTextBoxColumn48.HeaderText = "Used Su"
        Me.DataGridViewTextBoxColumn48.Name = "DataGridViewTextBoxColumn48"
        Me.DataGridViewTextBoxColumn48.ReadOnly = True
        Me.DataGridViewTextBoxColumn48.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn48.Width = 49
        '
        'DataGridViewTextBoxColumn49
        '
        Me.DataGridViewTextBoxColumn49.HeaderText = "Used KaH"
        Me.DataGridViewTextBoxColumn49.Name = "DataGridViewTextBoxColumn49"
        Me.DataGridViewTextBoxColumn49.ReadOnly = True
        Me.DataGridViewTextBoxColumn49.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn49.Width = 56
        '
        'DataGridViewTextBoxColumn50
        '
        Me.DataGridViewTextBoxColumn50.HeaderText = "Used KpH"
        Me.DataGridViewTextBoxColumn50.Name = "DataGridViewTextBoxColumn50"
        Me.DataGridViewTextBoxColumn50.ReadOnly = True
        Me.DataGridViewTextBoxColumn50.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn50.Width = 56
        '
        'CK_Notes2
        '
        Me.CK_Notes2.HeaderText = "Notes"
        Me.CK_Notes2.Name = "CK_Notes2"
        Me.CK_Notes2.ReadOnly = True
        Me.CK_Notes2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.CK_Notes2.Width = 41
        '
        'Label4
        '
        Me.Label4.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Location = New System.Drawing.Point(0, 0)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(804, 23)
        Me.Label4.TabIndex = 9
        Me.Label4.Text = "Used Soil Strength Parameters for Each Stage on Driving Side (Uphill)"
        '
        'DGV_KpDown
        '
        Me.DGV_KpDown.AllowUserToAddRows = False
        Me.DGV_KpDown.AllowUserToDeleteRows = False
        Me.DGV_KpDown.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.AllCells
        Me.DGV_KpDown.AutoSizeRowsMode = System.Windows.Forms.DataGridViewAutoSizeRowsMode.AllCells
        Me.DGV_KpDown.BackgroundColor = System.Drawing.SystemColors.ActiveCaption
        Me.DGV_KpDown.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.DGV_KpDown.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_KpDown.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.CK_Layer, Me.CK_Drain, Me.CK_Method, Me.CK_WDFR, Me.CK_FR, Me.CK_c, Me.CK_SU, Me.CK_KaH, Me.CK_KpH, Me.CK_Notes})
        Me.DGV_KpDown.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGV_KpDown.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DGV_KpDown.Location = New System.Drawing.Point(0, 23)
        Me.DGV_KpDown.Name = "DGV_KpDown"
        Me.DGV_KpDown.ReadOnly = True
        Me.DGV_KpDown.RowHeadersWidth = 100
        Me.DGV_KpDown.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DGV_KpDown.Size = New System.Drawing.Size(804, 299)
        Me.DGV_KpDown.TabIndex = 8
        '
        'CK_Layer
        '
        Me.CK_Layer.HeaderText = "Layer"
        Me.CK_Layer.Name = "CK_Layer"
        Me.CK_Layer.ReadOnly = True
        Me.CK_Layer.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.CK_Layer.Width = 39
        '
        'CK_Drain
        '
        Me.CK_Drain.HeaderText = "Drained-Undrained"
        Me.CK_Drain.Name = "CK_Drain"
        Me.CK_Drain.ReadOnly = True
        Me.CK_Drain.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.CK_Drain.Width = 102
        '
        'CK_Method
        '
        Me.CK_Method.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.None
        Me.CK_Method.HeaderText = "Method Description"
        Me.CK_Method.Name = "CK_Method"
        Me.CK_Method.ReadOnly = True
        Me.CK_Method.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.CK_Method.Width = 180
        '
        'CK_WDFR
        '
        Me.CK_WDFR.HeaderText = "Used Wall Delta (deg)"
        Me.CK_WDFR.Name = "CK_WDFR"
        Me.CK_WDFR.ReadOnly = True
        Me.CK_WDFR.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.CK_WDFR.Width = 84
        '
        'CK_FR
        '
        Me.CK_FR.HeaderText = "Used Soil Friction (deg)"
        Me.CK_FR.Name = "CK_FR"
        Me.CK_FR.ReadOnly = True
        Me.CK_FR.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.CK_FR.Width = 88
        '
        'CK_c
        '
        Me.CK_c.HeaderText = "Used c'"
        Me.CK_c.Name = "CK_c"
        Me.CK_c.ReadOnly = True
        Me.CK_c.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.CK_c.Width = 44
        '
        'CK_SU
        '
        Me.CK_SU.HeaderText = "Used Su"
        Me.CK_SU.Name = "CK_SU"
        Me.CK_SU.ReadOnly = True
        Me.CK_SU.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.CK_SU.Width = 49
        '
        'CK_KaH
        '
        Me.CK_KaH.HeaderText = "Used KaH"
        Me.CK_KaH.Name = "CK_KaH"
        Me.CK_KaH.ReadOnly = True
        Me.CK_KaH.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.CK_KaH.Width = 56
        '
        'CK_KpH
        '
        Me.CK_KpH.HeaderText = "Used KpH"
        Me.CK_KpH.Name = "CK_KpH"
        Me.CK_KpH.ReadOnly = True
        Me.CK_KpH.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.CK_KpH.Width = 56
        '
        'CK_Notes
        '
        Me.CK_Notes.HeaderText = "Notes"
        Me.CK_Notes.Name = "CK_Notes"
        Me.CK_Notes.ReadOnly = True
        Me.CK_Notes.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.CK_Notes.Width = 41
        '
        'Label3
        '
        Me.Label3.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.Location = New System.Drawing.Point(0, 0)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(804, 23)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Used Soil Strength Parameters for Each Stage on Resisting Side (Downhill)"
        '
        'TAB_SupportsEach
        '
        Me.TAB_SupportsEach.Controls.Add(Me.DGV_SupportsEach)
        Me.TAB_SupportsEach.Location = New System.Drawing.Point(4, 22)
        Me.TAB_SupportsEach.Name = "TAB_SupportsEach"
        Me.TAB_SupportsEach.Size = New System.Drawing.Size(804, 663)
        Me.TAB_SupportsEach.TabIndex = 14
        Me.TAB_SupportsEach.Tag = "True"
        Me.TAB_SupportsEach.Text = "Support Reactions (full at Each Support)"
        Me.TAB_SupportsEach.UseVisualStyleBackColor = True
        '
        'DGV_SupportsEach
        '
        Me.DGV_SupportsEach.AllowUserToAddRows = False
        Me.DGV_SupportsEach.AllowUserToDeleteRows = False
        Me.DGV_SupportsEach.BackgroundColor = System.Drawing.SystemColors.ActiveCaption
        Me.DGV_SupportsEach.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.DGV_SupportsEach.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_SupportsEach.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGV_SupportsEach.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DGV_SupportsEach.Location = New System.Drawing.Point(0, 0)
        Me.DGV_SupportsEach.Name = "DGV_SupportsEach"
        Me.DGV_SupportsEach.ReadOnly = True
        Me.DGV_SupportsEach.RowHeadersWidth = 250
        Me.DGV_SupportsEach.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DGV_SupportsEach.Size = New System.Drawing.Size(804, 663)
        Me.DGV_SupportsEach.TabIndex = 7
        '
        'TAB_Reinforcement
        '
        Me.TAB_Reinforcement.Controls.Add(Me.DGV_Reinforcement)
        Me.TAB_Reinforcement.Location = New System.Drawing.Point(4, 22)
        Me.TAB_Reinforcement.Name = "TAB_Reinforcement"
        Me.TAB_Reinforcement.Size = New System.Drawing.Size(804, 663)
        Me.TAB_Reinforcement.TabIndex = 15
        Me.TAB_Reinforcement.Tag = "True"
        Me.TAB_Reinforcement.Text = "Reinforcement Requirements (min. shear, spacing, etc)"
        Me.TAB_Reinforcement.UseVisualStyleBackColor = True
        '
        'DGV_Reinforcement
        '
        Me.DGV_Reinforcement.AllowUserToAddRows = False
        Me.DGV_Reinforcement.AllowUserToDeleteRows = False
        Me.DGV_Reinforcement.BackgroundColor = System.Drawing.SystemColors.ActiveCaption
        Me.DGV_Reinforcement.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.DGV_Reinforcement.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Reinforcement.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_WR1})
        Me.DGV_Reinforcement.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGV_Reinforcement.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DGV_Reinforcement.Location = New System.Drawing.Point(0, 0)
        Me.DGV_Reinforcement.Name = "DGV_Reinforcement"
        Me.DGV_Reinforcement.ReadOnly = True
        Me.DGV_Reinforcement.RowHeadersWidth = 250
        Me.DGV_Reinforcement.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DGV_Reinforcement.Size = New System.Drawing.Size(804, 663)
        Me.DGV_Reinforcement.TabIndex = 6
        '
        'COL_WR1
        '
        Me.COL_WR1.HeaderText = "Parameter-Description"
        Me.COL_WR1.Name = "COL_WR1"
        Me.COL_WR1.ReadOnly = True
        Me.COL_WR1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_WR1.Width = 300
        '
        'TAB_Lagging
        '
        Me.TAB_Lagging.Controls.Add(Me.DGV_Lag)
        Me.TAB_Lagging.Location = New System.Drawing.Point(4, 22)
        Me.TAB_Lagging.Name = "TAB_Lagging"
        Me.TAB_Lagging.Size = New System.Drawing.Size(804, 663)
        Me.TAB_Lagging.TabIndex = 16
        Me.TAB_Lagging.Tag = "True"
        Me.TAB_Lagging.Text = "Lagging Summary (made with approximate assumptions)"
        Me.TAB_Lagging.UseVisualStyleBackColor = True
        '
        'DGV_Lag
        '
        Me.DGV_Lag.AllowUserToAddRows = False
        Me.DGV_Lag.AllowUserToDeleteRows = False
        Me.DGV_Lag.BackgroundColor = System.Drawing.SystemColors.ActiveCaption
        Me.DGV_Lag.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.DGV_Lag.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Lag.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_Lag_Name, Me.COL_Lag_T, Me.COL_Lag_Sxx, Me.COL_Lag_Angle, Me.COL_Lag_Mat, Me.COL_Lag_Span, Me.COL_Lag_P, Me.COL_LAG_Axial, Me.COL_Lag_M, Me.COL_Lag_V, Me.COL_Lag_Mcap, Me.COL_Lag_Vcap, Me.COL_Lag_FS_M, Me.COL_Lag_FS_V, Me.COL_SigmaRi, Me.COL_SigmaRout})
        Me.DGV_Lag.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGV_Lag.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DGV_Lag.Location = New System.Drawing.Point(0, 0)
        Me.DGV_Lag.Name = "DGV_Lag"
        Me.DGV_Lag.ReadOnly = True
        Me.DGV_Lag.RowHeadersWidth = 150
        Me.DGV_Lag.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DGV_Lag.Size = New System.Drawing.Size(804, 663)
        Me.DGV_Lag.TabIndex = 8
        '
        'COL_Lag_Name
        '
        Me.COL_Lag_Name.HeaderText = "Section Name"
        Me.COL_Lag_Name.Name = "COL_Lag_Name"
        Me.COL_Lag_Name.ReadOnly = True
        Me.COL_Lag_Name.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'COL_Lag_T
        '
        Me.COL_Lag_T.HeaderText = "Thick "
        Me.COL_Lag_T.Name = "COL_Lag_T"
        Me.COL_Lag_T.ReadOnly = True
        Me.COL_Lag_T.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_Lag_T.Width = 50
        '
        'COL_Lag_Sxx
        '
        Me.COL_Lag_Sxx.HeaderText = "Sxx "
        Me.COL_Lag_Sxx.Name = "COL_Lag_Sxx"
        Me.COL_Lag_Sxx.ReadOnly = True
        Me.COL_Lag_Sxx.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_Lag_Sxx.Width = 50
        '
        'COL_Lag_Angle
        '
        Me.COL_Lag_Angle.HeaderText = "Angle (deg)"
        Me.COL_Lag_Angle.Name = "COL_Lag_Angle"
        Me.COL_Lag_Angle.ReadOnly = True
        Me.COL_Lag_Angle.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_Lag_Angle.Width = 50
        '
        'COL_Lag_Mat
        '
        Me.COL_Lag_Mat.HeaderText = "Material"
        Me.COL_Lag_Mat.Name = "COL_Lag_Mat"
        Me.COL_Lag_Mat.ReadOnly = True
        Me.COL_Lag_Mat.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'COL_Lag_Span
        '
        Me.COL_Lag_Span.HeaderText = "Calculated Span"
        Me.COL_Lag_Span.Name = "COL_Lag_Span"
        Me.COL_Lag_Span.ReadOnly = True
        Me.COL_Lag_Span.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_Lag_Span.Width = 50
        '
        'COL_Lag_P
        '
        Me.COL_Lag_P.HeaderText = "Calculated Pressure"
        Me.COL_Lag_P.Name = "COL_Lag_P"
        Me.COL_Lag_P.ReadOnly = True
        Me.COL_Lag_P.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'COL_LAG_Axial
        '
        Me.COL_LAG_Axial.HeaderText = "Axial P"
        Me.COL_LAG_Axial.Name = "COL_LAG_Axial"
        Me.COL_LAG_Axial.ReadOnly = True
        Me.COL_LAG_Axial.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_LAG_Axial.Width = 50
        '
        'COL_Lag_M
        '
        Me.COL_Lag_M.HeaderText = "Max. Moment"
        Me.COL_Lag_M.Name = "COL_Lag_M"
        Me.COL_Lag_M.ReadOnly = True
        Me.COL_Lag_M.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_Lag_M.Width = 50
        '
        'COL_Lag_V
        '
        Me.COL_Lag_V.HeaderText = "Max Shear"
        Me.COL_Lag_V.Name = "COL_Lag_V"
        Me.COL_Lag_V.ReadOnly = True
        Me.COL_Lag_V.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_Lag_V.Width = 50
        '
        'COL_Lag_Mcap
        '
        Me.COL_Lag_Mcap.HeaderText = "Moment Capacity"
        Me.COL_Lag_Mcap.Name = "COL_Lag_Mcap"
        Me.COL_Lag_Mcap.ReadOnly = True
        Me.COL_Lag_Mcap.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_Lag_Mcap.Width = 50
        '
        'COL_Lag_Vcap
        '
        Me.COL_Lag_Vcap.HeaderText = "Shear Capacity"
        Me.COL_Lag_Vcap.Name = "COL_Lag_Vcap"
        Me.COL_Lag_Vcap.ReadOnly = True
        Me.COL_Lag_Vcap.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_Lag_Vcap.Width = 50
        '
        'COL_Lag_FS_M
        '
        Me.COL_Lag_FS_M.HeaderText = "RAT M"
        Me.COL_Lag_FS_M.Name = "COL_Lag_FS_M"
        Me.COL_Lag_FS_M.ReadOnly = True
        Me.COL_Lag_FS_M.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_Lag_FS_M.Width = 50
        '
        'COL_Lag_FS_V
        '
        Me.COL_Lag_FS_V.HeaderText = "RAT V"
        Me.COL_Lag_FS_V.Name = "COL_Lag_FS_V"
        Me.COL_Lag_FS_V.ReadOnly = True
        Me.COL_Lag_FS_V.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_Lag_FS_V.Width = 50
        '
        'COL_SigmaRi
        '
        Me.COL_SigmaRi.HeaderText = "q Ri"
        Me.COL_SigmaRi.Name = "COL_SigmaRi"
        Me.COL_SigmaRi.ReadOnly = True
        Me.COL_SigmaRi.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_SigmaRi.ToolTipText = "For secant walls, the inside compression stress due to arching"
        '
        'COL_SigmaRout
        '
        Me.COL_SigmaRout.HeaderText = "q Rout"
        Me.COL_SigmaRout.Name = "COL_SigmaRout"
        Me.COL_SigmaRout.ReadOnly = True
        Me.COL_SigmaRout.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_SigmaRout.ToolTipText = "For secant walls, the outside compression stress due to arching (- tension)"
        '
        'TAB_Basal
        '
        Me.TAB_Basal.Controls.Add(Me.DGV_BasalFS)
        Me.TAB_Basal.Location = New System.Drawing.Point(4, 22)
        Me.TAB_Basal.Name = "TAB_Basal"
        Me.TAB_Basal.Padding = New System.Windows.Forms.Padding(3)
        Me.TAB_Basal.Size = New System.Drawing.Size(804, 663)
        Me.TAB_Basal.TabIndex = 17
        Me.TAB_Basal.Tag = "True"
        Me.TAB_Basal.Text = "Basal Stability - Clough Estimate - Settlement Estimates"
        Me.TAB_Basal.UseVisualStyleBackColor = True
        '
        'DGV_BasalFS
        '
        Me.DGV_BasalFS.AllowUserToAddRows = False
        Me.DGV_BasalFS.AllowUserToDeleteRows = False
        Me.DGV_BasalFS.BackgroundColor = System.Drawing.SystemColors.ActiveCaption
        Me.DGV_BasalFS.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.DGV_BasalFS.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_BasalFS.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_BasalCalc, Me.COL_BasalFS, Me.COL_CloughEIcalc, Me.COL_CloughEI, Me.COL_CloughEIdxmax, Me.COL_CloughDxP, Me.COL_SettleMax1, Me.COL_SETTL_Am, Me.Column1, Me.Column5, Me.Column2, Me.Column3, Me.Column4, Me.Column6, Me.Column7, Me.COL_Avx, Me.Column8, Me.Column9, Me.COL_Avz})
        Me.DGV_BasalFS.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGV_BasalFS.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DGV_BasalFS.Location = New System.Drawing.Point(3, 3)
        Me.DGV_BasalFS.Name = "DGV_BasalFS"
        Me.DGV_BasalFS.ReadOnly = True
        Me.DGV_BasalFS.RowHeadersWidth = 250
        Me.DGV_BasalFS.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DGV_BasalFS.Size = New System.Drawing.Size(798, 657)
        Me.DGV_BasalFS.TabIndex = 7
        '
        'COL_BasalCalc
        '
        Me.COL_BasalCalc.HeaderText = "Basal FS Calculated"
        Me.COL_BasalCalc.Name = "COL_BasalCalc"
        Me.COL_BasalCalc.ReadOnly = True
        Me.COL_BasalCalc.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_BasalCalc.Width = 60
        '
        'COL_BasalFS
        '
        Me.COL_BasalFS.HeaderText = "FS Basal"
        Me.COL_BasalFS.Name = "COL_BasalFS"
        Me.COL_BasalFS.ReadOnly = True
        Me.COL_BasalFS.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_BasalFS.Width = 40
        '
        'COL_CloughEIcalc
        '
        Me.COL_CloughEIcalc.HeaderText = "System Stiffness Calculated"
        Me.COL_CloughEIcalc.Name = "COL_CloughEIcalc"
        Me.COL_CloughEIcalc.ReadOnly = True
        Me.COL_CloughEIcalc.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_CloughEIcalc.Width = 60
        '
        'COL_CloughEI
        '
        Me.COL_CloughEI.HeaderText = "System Stiffness EI/(gw h^4)"
        Me.COL_CloughEI.Name = "COL_CloughEI"
        Me.COL_CloughEI.ReadOnly = True
        Me.COL_CloughEI.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_CloughEI.Width = 60
        '
        'COL_CloughEIdxmax
        '
        Me.COL_CloughEIdxmax.HeaderText = "Predicted max Wall Dx Clough (with modifications)"
        Me.COL_CloughEIdxmax.Name = "COL_CloughEIdxmax"
        Me.COL_CloughEIdxmax.ReadOnly = True
        Me.COL_CloughEIdxmax.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_CloughEIdxmax.Width = 60
        '
        'COL_CloughDxP
        '
        Me.COL_CloughDxP.HeaderText = "Predicted max Wall Dx Clough (%Hexcavation)"
        Me.COL_CloughDxP.Name = "COL_CloughDxP"
        Me.COL_CloughDxP.ReadOnly = True
        Me.COL_CloughDxP.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_CloughDxP.Width = 90
        '
        'COL_SettleMax1
        '
        Me.COL_SettleMax1.HeaderText = "Estimated max Surface Settlement"
        Me.COL_SettleMax1.Name = "COL_SettleMax1"
        Me.COL_SettleMax1.ReadOnly = True
        Me.COL_SettleMax1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_SettleMax1.Width = 60
        '
        'COL_SETTL_Am
        '
        Me.COL_SETTL_Am.HeaderText = "Factor Soil Modulus Am"
        Me.COL_SETTL_Am.Name = "COL_SETTL_Am"
        Me.COL_SETTL_Am.ReadOnly = True
        Me.COL_SETTL_Am.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_SETTL_Am.Width = 60
        '
        'Column1
        '
        Me.Column1.HeaderText = "Factor Strut Stiffness As"
        Me.Column1.Name = "Column1"
        Me.Column1.ReadOnly = True
        Me.Column1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column1.Width = 60
        '
        'Column5
        '
        Me.Column5.HeaderText = "Factor Preloading Apl"
        Me.Column5.Name = "Column5"
        Me.Column5.ReadOnly = True
        Me.Column5.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column5.Width = 60
        '
        'Column2
        '
        Me.Column2.HeaderText = "Factor Exc. Width Ab"
        Me.Column2.Name = "Column2"
        Me.Column2.ReadOnly = True
        Me.Column2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column2.Width = 60
        '
        'Column3
        '
        Me.Column3.HeaderText = "Factor Tiebacks remain in place Acs"
        Me.Column3.Name = "Column3"
        Me.Column3.ReadOnly = True
        Me.Column3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column3.Width = 60
        '
        'Column4
        '
        Me.Column4.HeaderText = "Horizontal Dx at Surface"
        Me.Column4.Name = "Column4"
        Me.Column4.ReadOnly = True
        Me.Column4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column4.Width = 60
        '
        'Column6
        '
        Me.Column6.HeaderText = "Horizontal volume sprandel Ahs"
        Me.Column6.Name = "Column6"
        Me.Column6.ReadOnly = True
        Me.Column6.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column6.Width = 60
        '
        'Column7
        '
        Me.Column7.HeaderText = "Horizontal volume concave Ahs"
        Me.Column7.Name = "Column7"
        Me.Column7.ReadOnly = True
        Me.Column7.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column7.Width = 60
        '
        'COL_Avx
        '
        Me.COL_Avx.HeaderText = "Total horizontal volume Avx"
        Me.COL_Avx.Name = "COL_Avx"
        Me.COL_Avx.ReadOnly = True
        Me.COL_Avx.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_Avx.Width = 60
        '
        'Column8
        '
        Me.Column8.HeaderText = "Vertical volume sprandel Avs"
        Me.Column8.Name = "Column8"
        Me.Column8.ReadOnly = True
        Me.Column8.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column8.Width = 60
        '
        'Column9
        '
        Me.Column9.HeaderText = "Vertical volume concave Avc"
        Me.Column9.Name = "Column9"
        Me.Column9.ReadOnly = True
        Me.Column9.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column9.Width = 60
        '
        'COL_Avz
        '
        Me.COL_Avz.HeaderText = "Total vertical volume Avz"
        Me.COL_Avz.Name = "COL_Avz"
        Me.COL_Avz.ReadOnly = True
        Me.COL_Avz.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_Avz.Width = 60
        '
        'TAB_Cracking
        '
        Me.TAB_Cracking.Controls.Add(Me.DGV_Cracking)
        Me.TAB_Cracking.Location = New System.Drawing.Point(4, 22)
        Me.TAB_Cracking.Name = "TAB_Cracking"
        Me.TAB_Cracking.Size = New System.Drawing.Size(804, 663)
        Me.TAB_Cracking.TabIndex = 18
        Me.TAB_Cracking.Tag = "True"
        Me.TAB_Cracking.Text = "Cracking Check Summary (for service analysis only)"
        Me.TAB_Cracking.UseVisualStyleBackColor = True
        '
        'DGV_Cracking
        '
        Me.DGV_Cracking.AllowUserToAddRows = False
        Me.DGV_Cracking.AllowUserToDeleteRows = False
        Me.DGV_Cracking.BackgroundColor = System.Drawing.SystemColors.ActiveCaption
        Me.DGV_Cracking.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.DGV_Cracking.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Cracking.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn43, Me.COL_CR2, Me.COL_CR3, Me.COL_CR4, Me.COL_CR5, Me.COL_CR6})
        Me.DGV_Cracking.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGV_Cracking.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DGV_Cracking.Location = New System.Drawing.Point(0, 0)
        Me.DGV_Cracking.Name = "DGV_Cracking"
        Me.DGV_Cracking.ReadOnly = True
        Me.DGV_Cracking.RowHeadersWidth = 250
        Me.DGV_Cracking.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DGV_Cracking.Size = New System.Drawing.Size(804, 663)
        Me.DGV_Cracking.TabIndex = 7
        '
        'DataGridViewTextBoxColumn43
        '
        Me.DataGridViewTextBoxColumn43.HeaderText = "Examined"
        Me.DataGridViewTextBoxColumn43.Name = "DataGridViewTextBoxColumn43"
        Me.DataGridViewTextBoxColumn43.ReadOnly = True
        Me.DataGridViewTextBoxColumn43.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn43.Width = 80
        '
        'COL_CR2
        '
        Me.COL_CR2.HeaderText = "Adequate Crack Widths?"
        Me.COL_CR2.Name = "COL_CR2"
        Me.COL_CR2.ReadOnly = True
        Me.COL_CR2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_CR2.Width = 80
        '
        'COL_CR3
        '
        Me.COL_CR3.HeaderText = "Reinforcement steel stress ratio FIS"
        Me.COL_CR3.Name = "COL_CR3"
        Me.COL_CR3.ReadOnly = True
        Me.COL_CR3.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_CR3.Width = 80
        '
        'COL_CR4
        '
        Me.COL_CR4.HeaderText = "Calc. Crack Width (mm)"
        Me.COL_CR4.Name = "COL_CR4"
        Me.COL_CR4.ReadOnly = True
        Me.COL_CR4.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_CR4.Width = 80
        '
        'COL_CR5
        '
        Me.COL_CR5.HeaderText = "Max. permit Crack widht (mm)"
        Me.COL_CR5.Name = "COL_CR5"
        Me.COL_CR5.ReadOnly = True
        Me.COL_CR5.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_CR5.Width = 80
        '
        'COL_CR6
        '
        Me.COL_CR6.HeaderText = "Reinforcement Side"
        Me.COL_CR6.Name = "COL_CR6"
        Me.COL_CR6.ReadOnly = True
        Me.COL_CR6.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_CR6.Width = 80
        '
        'TAB_RTwall
        '
        Me.TAB_RTwall.Controls.Add(Me.DGV_RT_Wall)
        Me.TAB_RTwall.Location = New System.Drawing.Point(4, 22)
        Me.TAB_RTwall.Name = "TAB_RTwall"
        Me.TAB_RTwall.Size = New System.Drawing.Size(804, 663)
        Me.TAB_RTwall.TabIndex = 19
        Me.TAB_RTwall.Tag = "True"
        Me.TAB_RTwall.Text = "Retaining wall summary"
        Me.TAB_RTwall.UseVisualStyleBackColor = True
        '
        'DGV_RT_Wall
        '
        Me.DGV_RT_Wall.AllowUserToAddRows = False
        Me.DGV_RT_Wall.AllowUserToDeleteRows = False
        Me.DGV_RT_Wall.BackgroundColor = System.Drawing.SystemColors.ActiveCaption
        Me.DGV_RT_Wall.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.DGV_RT_Wall.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_RT_Wall.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.DataGridViewTextBoxColumn51, Me.DataGridViewTextBoxColumn52, Me.DataGridViewTextBoxColumn53, Me.DataGridViewTextBoxColumn54, Me.DataGridViewTextBoxColumn55, Me.DataGridViewTextBoxColumn56, Me.Column10, Me.Column11, Me.Column12, Me.Column13, Me.Column14, Me.Column27, Me.Column15, Me.Column16, Me.Column17, Me.Column18, Me.Column19, Me.Column20, Me.Column21, Me.Column22, Me.Column23, Me.Column24, Me.Column25, Me.Column26, Me.Column28, Me.Column29, Me.Column30, Me.Column31, Me.Column32, Me.Column33, Me.Column34})
        Me.DGV_RT_Wall.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGV_RT_Wall.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DGV_RT_Wall.Location = New System.Drawing.Point(0, 0)
        Me.DGV_RT_Wall.Name = "DGV_RT_Wall"
        Me.DGV_RT_Wall.ReadOnly = True
        Me.DGV_RT_Wall.RowHeadersWidth = 250
        Me.DGV_RT_Wall.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DGV_RT_Wall.Size = New System.Drawing.Size(804, 663)
        Me.DGV_RT_Wall.TabIndex = 8
        '
        'DataGridViewTextBoxColumn51
        '
        Me.DataGridViewTextBoxColumn51.HeaderText = "FS Rotation"
        Me.DataGridViewTextBoxColumn51.Name = "DataGridViewTextBoxColumn51"
        Me.DataGridViewTextBoxColumn51.ReadOnly = True
        Me.DataGridViewTextBoxColumn51.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn51.Width = 60
        '
        'DataGridViewTextBoxColumn52
        '
        Me.DataGridViewTextBoxColumn52.HeaderText = "FS sliding"
        Me.DataGridViewTextBoxColumn52.Name = "DataGridViewTextBoxColumn52"
        Me.DataGridViewTextBoxColumn52.ReadOnly = True
        Me.DataGridViewTextBoxColumn52.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn52.Width = 60
        '
        'DataGridViewTextBoxColumn53
        '
        Me.DataGridViewTextBoxColumn53.HeaderText = "FS Bearing"
        Me.DataGridViewTextBoxColumn53.Name = "DataGridViewTextBoxColumn53"
        Me.DataGridViewTextBoxColumn53.ReadOnly = True
        Me.DataGridViewTextBoxColumn53.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn53.Width = 60
        '
        'DataGridViewTextBoxColumn54
        '
        Me.DataGridViewTextBoxColumn54.HeaderText = "Resisting Moment Mres"
        Me.DataGridViewTextBoxColumn54.Name = "DataGridViewTextBoxColumn54"
        Me.DataGridViewTextBoxColumn54.ReadOnly = True
        Me.DataGridViewTextBoxColumn54.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn54.Width = 60
        '
        'DataGridViewTextBoxColumn55
        '
        Me.DataGridViewTextBoxColumn55.HeaderText = "Drive moment Mdr"
        Me.DataGridViewTextBoxColumn55.Name = "DataGridViewTextBoxColumn55"
        Me.DataGridViewTextBoxColumn55.ReadOnly = True
        Me.DataGridViewTextBoxColumn55.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn55.Width = 60
        '
        'DataGridViewTextBoxColumn56
        '
        Me.DataGridViewTextBoxColumn56.HeaderText = "Resisting hor. force FXres"
        Me.DataGridViewTextBoxColumn56.Name = "DataGridViewTextBoxColumn56"
        Me.DataGridViewTextBoxColumn56.ReadOnly = True
        Me.DataGridViewTextBoxColumn56.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DataGridViewTextBoxColumn56.Width = 60
        '
        'Column10
        '
        Me.Column10.HeaderText = "Driving horizontal force FXdr"
        Me.Column10.Name = "Column10"
        Me.Column10.ReadOnly = True
        Me.Column10.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column10.Width = 60
        '
        'Column11
        '
        Me.Column11.HeaderText = "Normal reaction Nres"
        Me.Column11.Name = "Column11"
        Me.Column11.ReadOnly = True
        Me.Column11.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column11.Width = 60
        '
        'Column12
        '
        Me.Column12.HeaderText = "Max. permissible bearing pressure Qmax"
        Me.Column12.Name = "Column12"
        Me.Column12.ReadOnly = True
        Me.Column12.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column12.Width = 60
        '
        'Column13
        '
        Me.Column13.HeaderText = "Factored normal react Nres_FU"
        Me.Column13.Name = "Column13"
        Me.Column13.ReadOnly = True
        Me.Column13.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column13.Width = 60
        '
        'Column14
        '
        Me.Column14.HeaderText = "Max. perm. bearing Qmax_FU"
        Me.Column14.Name = "Column14"
        Me.Column14.ReadOnly = True
        Me.Column14.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column14.Width = 60
        '
        'Column27
        '
        Me.Column27.HeaderText = "Max base pressure Qbase"
        Me.Column27.Name = "Column27"
        Me.Column27.ReadOnly = True
        Me.Column27.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column27.Width = 60
        '
        'Column15
        '
        Me.Column15.HeaderText = "Bearing factor  Nc"
        Me.Column15.Name = "Column15"
        Me.Column15.ReadOnly = True
        Me.Column15.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column15.Width = 50
        '
        'Column16
        '
        Me.Column16.HeaderText = "Bearing factor  Nq"
        Me.Column16.Name = "Column16"
        Me.Column16.ReadOnly = True
        Me.Column16.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column16.Width = 50
        '
        'Column17
        '
        Me.Column17.HeaderText = "Bearing factor  Ng"
        Me.Column17.Name = "Column17"
        Me.Column17.ReadOnly = True
        Me.Column17.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column17.Width = 50
        '
        'Column18
        '
        Me.Column18.HeaderText = "Bearing factor  Fcs"
        Me.Column18.Name = "Column18"
        Me.Column18.ReadOnly = True
        Me.Column18.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column18.Width = 50
        '
        'Column19
        '
        Me.Column19.HeaderText = "Bearing factor Fqs"
        Me.Column19.Name = "Column19"
        Me.Column19.ReadOnly = True
        Me.Column19.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column19.Width = 50
        '
        'Column20
        '
        Me.Column20.HeaderText = "Bearing factor Fgs"
        Me.Column20.Name = "Column20"
        Me.Column20.ReadOnly = True
        Me.Column20.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column20.Width = 50
        '
        'Column21
        '
        Me.Column21.HeaderText = "Bearing factor Fcd"
        Me.Column21.Name = "Column21"
        Me.Column21.ReadOnly = True
        Me.Column21.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column21.Width = 50
        '
        'Column22
        '
        Me.Column22.HeaderText = "Bearing factor Fqd"
        Me.Column22.Name = "Column22"
        Me.Column22.ReadOnly = True
        Me.Column22.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column22.Width = 50
        '
        'Column23
        '
        Me.Column23.HeaderText = "Bearing factor Fgd"
        Me.Column23.Name = "Column23"
        Me.Column23.ReadOnly = True
        Me.Column23.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column23.Width = 50
        '
        'Column24
        '
        Me.Column24.HeaderText = "Bearing factor Fci"
        Me.Column24.Name = "Column24"
        Me.Column24.ReadOnly = True
        Me.Column24.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column24.Width = 50
        '
        'Column25
        '
        Me.Column25.HeaderText = "Bearing factor Fqi"
        Me.Column25.Name = "Column25"
        Me.Column25.ReadOnly = True
        Me.Column25.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column25.Width = 50
        '
        'Column26
        '
        Me.Column26.HeaderText = "Bearing factor Fgi"
        Me.Column26.Name = "Column26"
        Me.Column26.ReadOnly = True
        Me.Column26.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column26.Width = 50
        '
        'Column28
        '
        Me.Column28.HeaderText = "Wall weight Wwall"
        Me.Column28.Name = "Column28"
        Me.Column28.ReadOnly = True
        Me.Column28.Width = 50
        '
        'Column29
        '
        Me.Column29.HeaderText = "Backfill weight Wsoil"
        Me.Column29.Name = "Column29"
        Me.Column29.ReadOnly = True
        Me.Column29.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column29.Width = 50
        '
        'Column30
        '
        Me.Column30.HeaderText = "Base shear"
        Me.Column30.Name = "Column30"
        Me.Column30.ReadOnly = True
        Me.Column30.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column30.Width = 60
        '
        'Column31
        '
        Me.Column31.HeaderText = "Heel moment Mheel"
        Me.Column31.Name = "Column31"
        Me.Column31.ReadOnly = True
        Me.Column31.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column31.Width = 60
        '
        'Column32
        '
        Me.Column32.HeaderText = "Heel shear Vheel"
        Me.Column32.Name = "Column32"
        Me.Column32.ReadOnly = True
        Me.Column32.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column32.Width = 60
        '
        'Column33
        '
        Me.Column33.HeaderText = "Key hor resistance FXres_Key"
        Me.Column33.Name = "Column33"
        Me.Column33.ReadOnly = True
        Me.Column33.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column33.Width = 60
        '
        'Column34
        '
        Me.Column34.HeaderText = "Hor support resistance FX_sup"
        Me.Column34.Name = "Column34"
        Me.Column34.ReadOnly = True
        Me.Column34.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Column34.Width = 60
        '
        'TAB_SlopeOneDS
        '
        Me.TAB_SlopeOneDS.Controls.Add(Me.DGR_SlopeOne)
        Me.TAB_SlopeOneDS.Location = New System.Drawing.Point(4, 22)
        Me.TAB_SlopeOneDS.Name = "TAB_SlopeOneDS"
        Me.TAB_SlopeOneDS.Size = New System.Drawing.Size(804, 663)
        Me.TAB_SlopeOneDS.TabIndex = 20
        Me.TAB_SlopeOneDS.Tag = "False"
        Me.TAB_SlopeOneDS.Text = "Slope stability summary"
        Me.TAB_SlopeOneDS.UseVisualStyleBackColor = True
        '
        'DGR_SlopeOne
        '
        Me.DGR_SlopeOne.AllowUserToAddRows = False
        Me.DGR_SlopeOne.AllowUserToDeleteRows = False
        Me.DGR_SlopeOne.BackgroundColor = System.Drawing.SystemColors.ActiveCaption
        Me.DGR_SlopeOne.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.DGR_SlopeOne.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGR_SlopeOne.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGR_SlopeOne.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DGR_SlopeOne.Location = New System.Drawing.Point(0, 0)
        Me.DGR_SlopeOne.Name = "DGR_SlopeOne"
        Me.DGR_SlopeOne.ReadOnly = True
        Me.DGR_SlopeOne.RowHeadersWidth = 250
        Me.DGR_SlopeOne.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DGR_SlopeOne.Size = New System.Drawing.Size(804, 663)
        Me.DGR_SlopeOne.TabIndex = 8
        '
        'TAB_WaleBeamsOneDS
        '
        Me.TAB_WaleBeamsOneDS.Controls.Add(Me.DGV_WalesOneDS)
        Me.TAB_WaleBeamsOneDS.Location = New System.Drawing.Point(4, 22)
        Me.TAB_WaleBeamsOneDS.Name = "TAB_WaleBeamsOneDS"
        Me.TAB_WaleBeamsOneDS.Size = New System.Drawing.Size(804, 663)
        Me.TAB_WaleBeamsOneDS.TabIndex = 21
        Me.TAB_WaleBeamsOneDS.Tag = "False"
        Me.TAB_WaleBeamsOneDS.Text = "Wale beam summary current design section (all stages)"
        Me.TAB_WaleBeamsOneDS.UseVisualStyleBackColor = True
        '
        'DGV_WalesOneDS
        '
        Me.DGV_WalesOneDS.AllowUserToAddRows = False
        Me.DGV_WalesOneDS.AllowUserToDeleteRows = False
        Me.DGV_WalesOneDS.BackgroundColor = System.Drawing.SystemColors.ActiveCaption
        Me.DGV_WalesOneDS.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.DGV_WalesOneDS.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_WalesOneDS.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGV_WalesOneDS.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DGV_WalesOneDS.Location = New System.Drawing.Point(0, 0)
        Me.DGV_WalesOneDS.Name = "DGV_WalesOneDS"
        Me.DGV_WalesOneDS.ReadOnly = True
        Me.DGV_WalesOneDS.RowHeadersWidth = 250
        Me.DGV_WalesOneDS.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DGV_WalesOneDS.Size = New System.Drawing.Size(804, 663)
        Me.DGV_WalesOneDS.TabIndex = 5
        '
        'TAB_SoilNailsOneDS
        '
        Me.TAB_SoilNailsOneDS.Controls.Add(Me.DGR_SoilNailsOneDS)
        Me.TAB_SoilNailsOneDS.Location = New System.Drawing.Point(4, 22)
        Me.TAB_SoilNailsOneDS.Name = "TAB_SoilNailsOneDS"
        Me.TAB_SoilNailsOneDS.Padding = New System.Windows.Forms.Padding(3)
        Me.TAB_SoilNailsOneDS.Size = New System.Drawing.Size(804, 663)
        Me.TAB_SoilNailsOneDS.TabIndex = 22
        Me.TAB_SoilNailsOneDS.Tag = "false"
        Me.TAB_SoilNailsOneDS.Text = "Soil nail results"
        Me.TAB_SoilNailsOneDS.UseVisualStyleBackColor = True
        '
        'DGR_SoilNailsOneDS
        '
        Me.DGR_SoilNailsOneDS.AllowUserToAddRows = False
        Me.DGR_SoilNailsOneDS.AllowUserToDeleteRows = False
        Me.DGR_SoilNailsOneDS.BackgroundColor = System.Drawing.SystemColors.ActiveCaption
        Me.DGR_SoilNailsOneDS.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.DGR_SoilNailsOneDS.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGR_SoilNailsOneDS.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGR_SoilNailsOneDS.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DGR_SoilNailsOneDS.Location = New System.Drawing.Point(3, 3)
        Me.DGR_SoilNailsOneDS.Name = "DGR_SoilNailsOneDS"
        Me.DGR_SoilNailsOneDS.ReadOnly = True
        Me.DGR_SoilNailsOneDS.RowHeadersWidth = 250
        Me.DGR_SoilNailsOneDS.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DGR_SoilNailsOneDS.Size = New System.Drawing.Size(798, 657)
        Me.DGR_SoilNailsOneDS.TabIndex = 6
        '
        'CNTM_Right
        '
        Me.CNTM_Right.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CopyTableToolStripMenuItem})
        Me.CNTM_Right.Name = "CNTM_Right"
        Me.CNTM_Right.Size = New System.Drawing.Size(153, 26)
        '
        'CopyTableToolStripMenuItem
        '
        Me.CopyTableToolStripMenuItem.Name = "CopyTableToolStripMenuItem"
        Me.CopyTableToolStripMenuItem.Size = New System.Drawing.Size(152, 22)
        Me.CopyTableToolStripMenuItem.Text = "Copy selection"
        '
        'FRM_SummaryPage
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(982, 736)
        Me.Controls.Add(Me.Panel3)
        Me.Controls.Add(Me.Panel1)
        Me.Controls.Add(Me.NavigationBar1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FRM_SummaryPage"
        Me.ShowInTaskbar = False
        Me.Text = "Analysis and Checking Summary"
        Me.NavigationBar1.ResumeLayout(False)
        Me.NavigationBar1.PerformLayout()
        CType(Me.DGV_ALL, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_Supports, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_Wall, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_WallVsStage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_SupportsVsStage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_SupportDS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_ToeFSvsStage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_SupportCheckVsStage, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_ToeFSResistDrive, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_Shear, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_DSview, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        Me.Panel3.ResumeLayout(False)
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TAB_Supports.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TAB_WallVsStage.ResumeLayout(False)
        Me.TAB_SupportRvsStage.ResumeLayout(False)
        Me.TAB_SupportRvsStageDS.ResumeLayout(False)
        Me.TAB_ToeFSvsStageDS.ResumeLayout(False)
        Me.TAB_SupportCheckVsStage.ResumeLayout(False)
        Me.TAB_ToeFS_RESByDRIVE.ResumeLayout(False)
        Me.TAB_WallV.ResumeLayout(False)
        Me.TAB_SummaryVsDS.ResumeLayout(False)
        Me.TAB_SummaryVsDSextended.ResumeLayout(False)
        CType(Me.DGV_ExtendedSummary, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TAB_ExtendedOneDS.ResumeLayout(False)
        CType(Me.DGV_ExtendedOneDS, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TAB_KaKpForDS.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.DGV_KaUP, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGV_KpDown, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TAB_SupportsEach.ResumeLayout(False)
        CType(Me.DGV_SupportsEach, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TAB_Reinforcement.ResumeLayout(False)
        CType(Me.DGV_Reinforcement, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TAB_Lagging.ResumeLayout(False)
        CType(Me.DGV_Lag, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TAB_Basal.ResumeLayout(False)
        CType(Me.DGV_BasalFS, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TAB_Cracking.ResumeLayout(False)
        CType(Me.DGV_Cracking, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TAB_RTwall.ResumeLayout(False)
        CType(Me.DGV_RT_Wall, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TAB_SlopeOneDS.ResumeLayout(False)
        CType(Me.DGR_SlopeOne, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TAB_WaleBeamsOneDS.ResumeLayout(False)
        CType(Me.DGV_WalesOneDS, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TAB_SoilNailsOneDS.ResumeLayout(False)
        CType(Me.DGR_SoilNailsOneDS, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CNTM_Right.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
End Class
