Partial Public Class FRM_Wizard
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_Wizard))
        Me.TBC_Wizard = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.EfgGroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Label27 = New Elegant.Ui.Label()
        Me.TXT_DUR = New Elegant.Ui.TextBox()
        Me.Label19 = New Elegant.Ui.Label()
        Me.Label7 = New Elegant.Ui.Label()
        Me.DATE_1 = New System.Windows.Forms.DateTimePicker()
        Me.EfgGroupBox6 = New System.Windows.Forms.GroupBox()
        Me.RB_AnalysisBoth = New Elegant.Ui.RadioButton()
        Me.RB_Conventional = New Elegant.Ui.RadioButton()
        Me.RB_Paratie = New Elegant.Ui.RadioButton()
        Me.Label39 = New Elegant.Ui.Label()
        Me.Label1 = New Elegant.Ui.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.EfgGroupBox1 = New System.Windows.Forms.GroupBox()
        Me.CHK_UseRight = New Elegant.Ui.RadioButton()
        Me.CHK_ModelHalf = New Elegant.Ui.RadioButton()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.Label4 = New Elegant.Ui.Label()
        Me.LAB_L14 = New Elegant.Ui.Label()
        Me.LAB_L4 = New Elegant.Ui.Label()
        Me.TXT_GWT = New Elegant.Ui.TextBox()
        Me.TXT_Top = New Elegant.Ui.TextBox()
        Me.Label3 = New Elegant.Ui.Label()
        Me.Label2 = New Elegant.Ui.Label()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.LAB_L3 = New Elegant.Ui.Label()
        Me.LAB_L2 = New Elegant.Ui.Label()
        Me.LAB_L1 = New Elegant.Ui.Label()
        Me.TXT_B = New Elegant.Ui.TextBox()
        Me.TXT_Hwall = New Elegant.Ui.TextBox()
        Me.TXT_D = New Elegant.Ui.TextBox()
        Me.Label42 = New Elegant.Ui.Label()
        Me.Label41 = New Elegant.Ui.Label()
        Me.Label40 = New Elegant.Ui.Label()
        Me.EfgGroupBox2 = New System.Windows.Forms.GroupBox()
        Me.RB_Metric3 = New Elegant.Ui.RadioButton()
        Me.RB_Metric2 = New Elegant.Ui.RadioButton()
        Me.RB_Metric1 = New Elegant.Ui.RadioButton()
        Me.RB_Metric4 = New Elegant.Ui.RadioButton()
        Me.RB_Metric = New Elegant.Ui.RadioButton()
        Me.RB_English = New Elegant.Ui.RadioButton()
        Me.TabPage6 = New System.Windows.Forms.TabPage()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.LAB_L6 = New Elegant.Ui.Label()
        Me.LAB_L7 = New Elegant.Ui.Label()
        Me.LAB_L15 = New Elegant.Ui.Label()
        Me.Label37 = New Elegant.Ui.Label()
        Me.TXT_Sact = New Elegant.Ui.TextBox()
        Me.TXT_Spas = New Elegant.Ui.TextBox()
        Me.TXT_Swall = New Elegant.Ui.TextBox()
        Me.TXT_Dwall = New Elegant.Ui.TextBox()
        Me.Label38 = New Elegant.Ui.Label()
        Me.Label20 = New Elegant.Ui.Label()
        Me.Label8 = New Elegant.Ui.Label()
        Me.Label6 = New Elegant.Ui.Label()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.Label43 = New Elegant.Ui.Label()
        Me.Label59 = New Elegant.Ui.Label()
        Me.CBX_SheetPile1 = New System.Windows.Forms.ComboBox()
        Me.CBX_SoldierPile1 = New System.Windows.Forms.ComboBox()
        Me.BTN_Edit_RT_Wall = New Elegant.Ui.Button()
        Me.PBX_WallType = New System.Windows.Forms.PictureBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.RB_Custom = New Elegant.Ui.RadioButton()
        Me.RB_RT_Wall = New Elegant.Ui.RadioButton()
        Me.RB_SPTCWall = New Elegant.Ui.RadioButton()
        Me.RB_DiaphragmWall = New Elegant.Ui.RadioButton()
        Me.RB_TangentPile = New Elegant.Ui.RadioButton()
        Me.RB_SecantPile = New Elegant.Ui.RadioButton()
        Me.RB_SheetPile = New Elegant.Ui.RadioButton()
        Me.RB_SoldierPile = New Elegant.Ui.RadioButton()
        Me.GRB_WallSections = New System.Windows.Forms.GroupBox()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.CBX_WallSections = New System.Windows.Forms.ComboBox()
        Me.CHK_UseExistingWall = New System.Windows.Forms.CheckBox()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.GRB_ClassicalMethods = New System.Windows.Forms.GroupBox()
        Me.CBX_Classical = New System.Windows.Forms.ComboBox()
        Me.Label21 = New Elegant.Ui.Label()
        Me.GRB_6 = New System.Windows.Forms.GroupBox()
        Me.TXT_Lb = New Elegant.Ui.TextBox()
        Me.LAB_Setback = New Elegant.Ui.Label()
        Me.TXT_Lfix = New Elegant.Ui.TextBox()
        Me.LAB_Lxif = New Elegant.Ui.Label()
        Me.CHK_RakersToSamePoint = New Elegant.Ui.CheckBox()
        Me.TXT_S = New Elegant.Ui.TextBox()
        Me.Label10 = New Elegant.Ui.Label()
        Me.PBX_Tie_Setback = New System.Windows.Forms.PictureBox()
        Me.GRB_5 = New System.Windows.Forms.GroupBox()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.LAB_TBFR = New System.Windows.Forms.Label()
        Me.CBX_TiebackFreeLength = New System.Windows.Forms.ComboBox()
        Me.TXT_AngleB = New Elegant.Ui.TextBox()
        Me.TXT_Angle = New Elegant.Ui.TextBox()
        Me.Label28 = New Elegant.Ui.Label()
        Me.LAB_AngleB = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.GRB_2 = New System.Windows.Forms.GroupBox()
        Me.PAN_Springs = New System.Windows.Forms.Panel()
        Me.Label5 = New Elegant.Ui.Label()
        Me.TXT_K = New Elegant.Ui.TextBox()
        Me.LAB_SP1 = New Elegant.Ui.Label()
        Me.PAN_Tiebacks = New System.Windows.Forms.Panel()
        Me.CHK_TB_EST = New Elegant.Ui.CheckBox()
        Me.CHK_TBModelAsWires = New Elegant.Ui.CheckBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.TXT_TBprestress = New Elegant.Ui.TextBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.CHK_IncludePrestressTiebacks = New Elegant.Ui.CheckBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.TXT_TBdesign = New Elegant.Ui.TextBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.CHK_NewSupportSections = New Elegant.Ui.CheckBox()
        Me.CBX_Index = New System.Windows.Forms.ComboBox()
        Me.GRB_1 = New System.Windows.Forms.GroupBox()
        Me.RB_Spring = New Elegant.Ui.RadioButton()
        Me.RB_Fixed = New Elegant.Ui.RadioButton()
        Me.RB_Slab = New Elegant.Ui.RadioButton()
        Me.RB_Raker = New Elegant.Ui.RadioButton()
        Me.RB_Strut = New Elegant.Ui.RadioButton()
        Me.RB_Tieback = New Elegant.Ui.RadioButton()
        Me.PBX_Supports = New System.Windows.Forms.PictureBox()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.RB_Cantilever = New Elegant.Ui.RadioButton()
        Me.EFG_SUP2 = New System.Windows.Forms.GroupBox()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.TXT_h2B = New Elegant.Ui.TextBox()
        Me.LAB_L16 = New System.Windows.Forms.Label()
        Me.DGR = New System.Windows.Forms.DataGridView()
        Me.COL_D = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_Hexc = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_ELEV = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.CHK_Springs = New Elegant.Ui.CheckBox()
        Me.EFG_SUP1 = New System.Windows.Forms.GroupBox()
        Me.Label22 = New Elegant.Ui.Label()
        Me.Label24 = New Elegant.Ui.Label()
        Me.LAB_L10 = New Elegant.Ui.Label()
        Me.TXT_h2 = New Elegant.Ui.TextBox()
        Me.Label18 = New Elegant.Ui.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.LAB_L9 = New Elegant.Ui.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TXT_h = New Elegant.Ui.TextBox()
        Me.Label16 = New Elegant.Ui.Label()
        Me.LAB_L8 = New Elegant.Ui.Label()
        Me.TXT_D1 = New Elegant.Ui.TextBox()
        Me.CHK_IncludeZeroLevel = New Elegant.Ui.CheckBox()
        Me.LAB_L5 = New Elegant.Ui.Label()
        Me.TXT_CantD = New Elegant.Ui.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label13 = New Elegant.Ui.Label()
        Me.TXT_Nsupports = New Elegant.Ui.TextBox()
        Me.CHK_EquallySpace = New Elegant.Ui.CheckBox()
        Me.RB_SUP_EL2 = New Elegant.Ui.RadioButton()
        Me.RB_SUP_EL1 = New Elegant.Ui.RadioButton()
        Me.Label12 = New Elegant.Ui.Label()
        Me.Label9 = New Elegant.Ui.Label()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.TXT_LQ_Triang = New Elegant.Ui.TextBox()
        Me.TXT_LQ2 = New Elegant.Ui.TextBox()
        Me.TXT_LQ1 = New Elegant.Ui.TextBox()
        Me.TXT_Qtriang = New Elegant.Ui.TextBox()
        Me.TXT_q2 = New Elegant.Ui.TextBox()
        Me.TXT_q1 = New Elegant.Ui.TextBox()
        Me.RB_Q_doNotUse = New Elegant.Ui.RadioButton()
        Me.RB_Q_triangular = New Elegant.Ui.RadioButton()
        Me.RB_Q_twoStep = New Elegant.Ui.RadioButton()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.LAB_L13 = New System.Windows.Forms.Label()
        Me.LAB_Q3 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.LAB_L12 = New System.Windows.Forms.Label()
        Me.LAB_Q2 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.LAB_L11 = New System.Windows.Forms.Label()
        Me.LAB_Q1 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.TabPage7 = New System.Windows.Forms.TabPage()
        Me.EfgGroupBox3 = New System.Windows.Forms.GroupBox()
        Me.CHK_LinkDesignSection = New Elegant.Ui.CheckBox()
        Me.CHK_CreateBaseCase = New Elegant.Ui.CheckBox()
        Me.CBX_SoilCodeCase = New System.Windows.Forms.ComboBox()
        Me.CBX_SoilCode = New System.Windows.Forms.ComboBox()
        Me.LAB_SoilCase = New System.Windows.Forms.Label()
        Me.RB_Code_OneCase = New Elegant.Ui.RadioButton()
        Me.RB_Code_AllinOne = New Elegant.Ui.RadioButton()
        Me.RB_Code_ALLinDS = New Elegant.Ui.RadioButton()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.RB_Code_No = New Elegant.Ui.RadioButton()
        Me.EfgGroupBox4 = New System.Windows.Forms.GroupBox()
        Me.RB_STR_Italian_08 = New Elegant.Ui.RadioButton()
        Me.RB_STR_LRFD = New Elegant.Ui.RadioButton()
        Me.RB_STR_ASD = New Elegant.Ui.RadioButton()
        Me.RB_STR_Eurocode_2007 = New Elegant.Ui.RadioButton()
        Me.RB_STR_KeepCurrentSettings = New Elegant.Ui.RadioButton()
        Me.ImageList111 = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageList_Structures2 = New System.Windows.Forms.ImageList(Me.components)
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.IMGL_TB_Bench = New System.Windows.Forms.ImageList(Me.components)
        Me.FormFrameSkinner1 = New Elegant.Ui.FormFrameSkinner()
        Me.BTN_Previous = New Elegant.Ui.Button()
        Me.BTN_Next = New Elegant.Ui.Button()
        Me.PAN_hNextStage = New System.Windows.Forms.Panel()
        Me.TBC_Wizard.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.EfgGroupBox5.SuspendLayout()
        Me.EfgGroupBox6.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage2.SuspendLayout()
        Me.EfgGroupBox1.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.EfgGroupBox2.SuspendLayout()
        Me.TabPage6.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        CType(Me.PBX_WallType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        Me.GRB_WallSections.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GRB_ClassicalMethods.SuspendLayout()
        Me.GRB_6.SuspendLayout()
        CType(Me.PBX_Tie_Setback, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GRB_5.SuspendLayout()
        Me.GRB_2.SuspendLayout()
        Me.PAN_Springs.SuspendLayout()
        Me.PAN_Tiebacks.SuspendLayout()
        Me.GRB_1.SuspendLayout()
        CType(Me.PBX_Supports, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage4.SuspendLayout()
        Me.EFG_SUP2.SuspendLayout()
        CType(Me.DGR, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.EFG_SUP1.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.TabPage7.SuspendLayout()
        Me.EfgGroupBox3.SuspendLayout()
        Me.EfgGroupBox4.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.PAN_hNextStage.SuspendLayout()
        Me.SuspendLayout()
        '
        'TBC_Wizard
        '
        Me.TBC_Wizard.Controls.Add(Me.TabPage1)
        Me.TBC_Wizard.Controls.Add(Me.TabPage2)
        Me.TBC_Wizard.Controls.Add(Me.TabPage6)
        Me.TBC_Wizard.Controls.Add(Me.TabPage3)
        Me.TBC_Wizard.Controls.Add(Me.TabPage4)
        Me.TBC_Wizard.Controls.Add(Me.TabPage5)
        Me.TBC_Wizard.Controls.Add(Me.TabPage7)
        Me.TBC_Wizard.Location = New System.Drawing.Point(0, 0)
        Me.TBC_Wizard.Name = "TBC_Wizard"
        Me.TBC_Wizard.SelectedIndex = 0
        Me.TBC_Wizard.Size = New System.Drawing.Size(506, 383)
        Me.TBC_Wizard.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.TabPage1.Controls.Add(Me.EfgGroupBox5)
        Me.TabPage1.Controls.Add(Me.EfgGroupBox6)
        Me.TabPage1.Controls.Add(Me.Label39)
        Me.TabPage1.Controls.Add(Me.Label1)
        Me.TabPage1.Controls.Add(Me.PictureBox1)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(498, 357)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "1. Welcome"
        '
        'EfgGroupBox5
        '
        Me.EfgGroupBox5.Controls.Add(Me.Label27)
        Me.EfgGroupBox5.Controls.Add(Me.TXT_DUR)
        Me.EfgGroupBox5.Controls.Add(Me.Label19)
        Me.EfgGroupBox5.Controls.Add(Me.Label7)
        Me.EfgGroupBox5.Controls.Add(Me.DATE_1)
        Me.EfgGroupBox5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.EfgGroupBox5.Location = New System.Drawing.Point(460, 160)
        Me.EfgGroupBox5.Name = "EfgGroupBox5"
        Me.EfgGroupBox5.Size = New System.Drawing.Size(241, 97)
        Me.EfgGroupBox5.TabIndex = 12
        Me.EfgGroupBox5.TabStop = False
        Me.EfgGroupBox5.Text = "2. Dates"
        Me.EfgGroupBox5.Visible = False
        '
        'Label27
        '
        Me.Label27.Id = "4d833dc5-bb89-4f5a-85ac-d333c443b9da"
        Me.Label27.Location = New System.Drawing.Point(152, 70)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(22, 13)
        Me.Label27.TabIndex = 5
        Me.Label27.Text = "days"
        '
        'TXT_DUR
        '
        Me.TXT_DUR.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_DUR.Id = "c42478f2-65a7-498b-9e2a-831817ff91ce"
        Me.TXT_DUR.Location = New System.Drawing.Point(82, 66)
        Me.TXT_DUR.Name = "TXT_DUR"
        Me.TXT_DUR.Size = New System.Drawing.Size(66, 21)
        Me.TXT_DUR.TabIndex = 4
        Me.TXT_DUR.Text = "30"
        Me.TXT_DUR.TextEditorWidth = 60
        '
        'Label19
        '
        Me.Label19.Id = "b99ad307-9dab-4b85-b2a6-2ab866fe65e2"
        Me.Label19.Location = New System.Drawing.Point(6, 70)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(71, 13)
        Me.Label19.TabIndex = 3
        Me.Label19.Text = "Stage Duration"
        '
        'Label7
        '
        Me.Label7.Id = "7da69996-f9a4-40c9-989b-cbfb0eb88342"
        Me.Label7.Location = New System.Drawing.Point(7, 20)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(84, 13)
        Me.Label7.TabIndex = 0
        Me.Label7.Text = "Project Start Date"
        '
        'DATE_1
        '
        Me.DATE_1.CalendarTitleBackColor = System.Drawing.SystemColors.ControlText
        Me.DATE_1.CalendarTitleForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.DATE_1.Location = New System.Drawing.Point(6, 36)
        Me.DATE_1.Name = "DATE_1"
        Me.DATE_1.Size = New System.Drawing.Size(192, 20)
        Me.DATE_1.TabIndex = 2
        '
        'EfgGroupBox6
        '
        Me.EfgGroupBox6.Controls.Add(Me.RB_AnalysisBoth)
        Me.EfgGroupBox6.Controls.Add(Me.RB_Conventional)
        Me.EfgGroupBox6.Controls.Add(Me.RB_Paratie)
        Me.EfgGroupBox6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.EfgGroupBox6.Location = New System.Drawing.Point(6, 38)
        Me.EfgGroupBox6.Name = "EfgGroupBox6"
        Me.EfgGroupBox6.Size = New System.Drawing.Size(478, 97)
        Me.EfgGroupBox6.TabIndex = 11
        Me.EfgGroupBox6.TabStop = False
        Me.EfgGroupBox6.Text = "1. Analysis Type"
        '
        'RB_AnalysisBoth
        '
        Me.RB_AnalysisBoth.Id = "0aa1e7c6-9ae4-4a8d-8505-902605d10f86"
        Me.RB_AnalysisBoth.Location = New System.Drawing.Point(7, 72)
        Me.RB_AnalysisBoth.Name = "RB_AnalysisBoth"
        Me.RB_AnalysisBoth.RadioGroupName = "AnalysisType"
        Me.RB_AnalysisBoth.Size = New System.Drawing.Size(228, 16)
        Me.RB_AnalysisBoth.TabIndex = 2
        Me.RB_AnalysisBoth.Text = "Conventional Analysis + PARATIE"
        Me.RB_AnalysisBoth.WordWrap = True
        '
        'RB_Conventional
        '
        Me.RB_Conventional.Id = "162fdfe0-c0ff-44d5-9f57-929dd7f1b407"
        Me.RB_Conventional.Location = New System.Drawing.Point(7, 46)
        Me.RB_Conventional.Name = "RB_Conventional"
        Me.RB_Conventional.RadioGroupName = "AnalysisType"
        Me.RB_Conventional.Size = New System.Drawing.Size(228, 16)
        Me.RB_Conventional.TabIndex = 1
        Me.RB_Conventional.Text = "Conventional Analysis (Rigid Supports)"
        Me.RB_Conventional.WordWrap = True
        '
        'RB_Paratie
        '
        Me.RB_Paratie.Id = "e9354b9b-721c-415b-b986-ef5fcfd98424"
        Me.RB_Paratie.Location = New System.Drawing.Point(7, 20)
        Me.RB_Paratie.Name = "RB_Paratie"
        Me.RB_Paratie.RadioGroupName = "AnalysisType"
        Me.RB_Paratie.Size = New System.Drawing.Size(228, 16)
        Me.RB_Paratie.TabIndex = 0
        Me.RB_Paratie.Text = "Beam in elastic foundations (PARATIE)"
        Me.RB_Paratie.WordWrap = True
        '
        'Label39
        '
        Me.Label39.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label39.Id = "7e83fa4f-8309-4bd3-9d2e-b6debbd0962f"
        Me.Label39.Location = New System.Drawing.Point(0, 19)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(500, 16)
        Me.Label39.TabIndex = 10
        Me.Label39.Text = "Press next to let the wizard guide you through creating a model."
        Me.Label39.TextAlignment = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Id = "13aaea3d-88c8-4316-b531-1742743d8da2"
        Me.Label1.Location = New System.Drawing.Point(0, 6)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(495, 16)
        Me.Label1.TabIndex = 9
        Me.Label1.Text = "Welcome to the DEEP Wizard."
        Me.Label1.TextAlignment = System.Drawing.ContentAlignment.MiddleCenter
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(27, 144)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(384, 213)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        Me.PictureBox1.Visible = False
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.TabPage2.Controls.Add(Me.EfgGroupBox1)
        Me.TabPage2.Controls.Add(Me.EfgGroupBox2)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(498, 357)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "2. Dimensions"
        '
        'EfgGroupBox1
        '
        Me.EfgGroupBox1.Controls.Add(Me.CHK_UseRight)
        Me.EfgGroupBox1.Controls.Add(Me.CHK_ModelHalf)
        Me.EfgGroupBox1.Controls.Add(Me.PictureBox3)
        Me.EfgGroupBox1.Controls.Add(Me.Label4)
        Me.EfgGroupBox1.Controls.Add(Me.LAB_L14)
        Me.EfgGroupBox1.Controls.Add(Me.LAB_L4)
        Me.EfgGroupBox1.Controls.Add(Me.TXT_GWT)
        Me.EfgGroupBox1.Controls.Add(Me.TXT_Top)
        Me.EfgGroupBox1.Controls.Add(Me.Label3)
        Me.EfgGroupBox1.Controls.Add(Me.Label2)
        Me.EfgGroupBox1.Controls.Add(Me.PictureBox2)
        Me.EfgGroupBox1.Controls.Add(Me.LAB_L3)
        Me.EfgGroupBox1.Controls.Add(Me.LAB_L2)
        Me.EfgGroupBox1.Controls.Add(Me.LAB_L1)
        Me.EfgGroupBox1.Controls.Add(Me.TXT_B)
        Me.EfgGroupBox1.Controls.Add(Me.TXT_Hwall)
        Me.EfgGroupBox1.Controls.Add(Me.TXT_D)
        Me.EfgGroupBox1.Controls.Add(Me.Label42)
        Me.EfgGroupBox1.Controls.Add(Me.Label41)
        Me.EfgGroupBox1.Controls.Add(Me.Label40)
        Me.EfgGroupBox1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.EfgGroupBox1.Location = New System.Drawing.Point(6, 106)
        Me.EfgGroupBox1.Name = "EfgGroupBox1"
        Me.EfgGroupBox1.Size = New System.Drawing.Size(486, 230)
        Me.EfgGroupBox1.TabIndex = 6
        Me.EfgGroupBox1.TabStop = False
        Me.EfgGroupBox1.Text = "B. Dimensions"
        '
        'CHK_UseRight
        '
        Me.CHK_UseRight.Id = "7d360302-1602-4b15-9fc3-06f4a600de8f"
        Me.CHK_UseRight.Location = New System.Drawing.Point(234, 160)
        Me.CHK_UseRight.Name = "CHK_UseRight"
        Me.CHK_UseRight.RadioGroupName = "Model"
        Me.CHK_UseRight.Size = New System.Drawing.Size(232, 16)
        Me.CHK_UseRight.TabIndex = 20
        Me.CHK_UseRight.Text = "Use right wall"
        '
        'CHK_ModelHalf
        '
        Me.CHK_ModelHalf.Checked = True
        Me.CHK_ModelHalf.Id = "1a5a4f35-f426-42fc-8b38-3e62dd987dbd"
        Me.CHK_ModelHalf.Location = New System.Drawing.Point(234, 125)
        Me.CHK_ModelHalf.Name = "CHK_ModelHalf"
        Me.CHK_ModelHalf.RadioGroupName = "Model"
        Me.CHK_ModelHalf.Size = New System.Drawing.Size(234, 23)
        Me.CHK_ModelHalf.TabIndex = 19
        Me.CHK_ModelHalf.Text = "Model half space of excavation (B/2)"
        '
        'PictureBox3
        '
        Me.PictureBox3.Image = CType(resources.GetObject("PictureBox3.Image"), System.Drawing.Image)
        Me.PictureBox3.Location = New System.Drawing.Point(234, 14)
        Me.PictureBox3.Name = "PictureBox3"
        Me.PictureBox3.Size = New System.Drawing.Size(117, 104)
        Me.PictureBox3.TabIndex = 18
        Me.PictureBox3.TabStop = False
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.Id = "8c8c6c61-0c41-4d5b-bc09-18e19cf31fb1"
        Me.Label4.Location = New System.Drawing.Point(7, 197)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(467, 16)
        Me.Label4.TabIndex = 15
        Me.Label4.Text = "Here you can define the major dimensions of the excavation."
        Me.Label4.TextAlignment = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LAB_L14
        '
        Me.LAB_L14.Id = "48976b70-6447-4a16-acdd-c8b2f3fb9768"
        Me.LAB_L14.Location = New System.Drawing.Point(194, 160)
        Me.LAB_L14.Name = "LAB_L14"
        Me.LAB_L14.Size = New System.Drawing.Size(28, 13)
        Me.LAB_L14.TabIndex = 14
        Me.LAB_L14.Text = "ft"
        '
        'LAB_L4
        '
        Me.LAB_L4.Id = "127f064a-08c7-443c-ad94-2b1e4c7178ac"
        Me.LAB_L4.Location = New System.Drawing.Point(194, 125)
        Me.LAB_L4.Name = "LAB_L4"
        Me.LAB_L4.Size = New System.Drawing.Size(28, 13)
        Me.LAB_L4.TabIndex = 13
        Me.LAB_L4.Text = "ft"
        '
        'TXT_GWT
        '
        Me.TXT_GWT.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_GWT.Id = "7326de24-a833-4dfb-8c94-4b5ee446cbcf"
        Me.TXT_GWT.Location = New System.Drawing.Point(133, 156)
        Me.TXT_GWT.Name = "TXT_GWT"
        Me.TXT_GWT.Size = New System.Drawing.Size(56, 21)
        Me.TXT_GWT.TabIndex = 12
        Me.TXT_GWT.TextEditorWidth = 50
        '
        'TXT_Top
        '
        Me.TXT_Top.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Top.Id = "b8df1c8d-483b-491c-a357-e4daf28187e7"
        Me.TXT_Top.Location = New System.Drawing.Point(133, 121)
        Me.TXT_Top.Name = "TXT_Top"
        Me.TXT_Top.Size = New System.Drawing.Size(56, 21)
        Me.TXT_Top.TabIndex = 11
        Me.TXT_Top.TextEditorWidth = 50
        '
        'Label3
        '
        Me.Label3.Id = "88eafc90-25b7-4246-8c57-5c883be07423"
        Me.Label3.Location = New System.Drawing.Point(14, 160)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(114, 13)
        Me.Label3.TabIndex = 10
        Me.Label3.Text = "Ground water  Elevation"
        '
        'Label2
        '
        Me.Label2.Id = "2b2757f7-2b52-43b6-8602-5c54082d00df"
        Me.Label2.Location = New System.Drawing.Point(26, 125)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(102, 13)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Top of Wall Elevation"
        '
        'PictureBox2
        '
        Me.PictureBox2.Image = CType(resources.GetObject("PictureBox2.Image"), System.Drawing.Image)
        Me.PictureBox2.Location = New System.Drawing.Point(234, 14)
        Me.PictureBox2.Name = "PictureBox2"
        Me.PictureBox2.Size = New System.Drawing.Size(117, 104)
        Me.PictureBox2.TabIndex = 3
        Me.PictureBox2.TabStop = False
        Me.PictureBox2.Visible = False
        '
        'LAB_L3
        '
        Me.LAB_L3.Id = "55938ae0-deec-48d0-b4de-db16d0a085f9"
        Me.LAB_L3.Location = New System.Drawing.Point(194, 90)
        Me.LAB_L3.Name = "LAB_L3"
        Me.LAB_L3.Size = New System.Drawing.Size(28, 13)
        Me.LAB_L3.TabIndex = 8
        Me.LAB_L3.Text = "ft"
        '
        'LAB_L2
        '
        Me.LAB_L2.Id = "e96a65d8-3b56-4cb0-9327-6ac585d4dc15"
        Me.LAB_L2.Location = New System.Drawing.Point(194, 55)
        Me.LAB_L2.Name = "LAB_L2"
        Me.LAB_L2.Size = New System.Drawing.Size(28, 13)
        Me.LAB_L2.TabIndex = 7
        Me.LAB_L2.Text = "ft"
        '
        'LAB_L1
        '
        Me.LAB_L1.Id = "65c058ad-b19c-4244-a99b-f2926a70dda3"
        Me.LAB_L1.Location = New System.Drawing.Point(194, 20)
        Me.LAB_L1.Name = "LAB_L1"
        Me.LAB_L1.Size = New System.Drawing.Size(28, 13)
        Me.LAB_L1.TabIndex = 6
        Me.LAB_L1.Text = "ft"
        '
        'TXT_B
        '
        Me.TXT_B.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_B.Id = "3d554798-dd71-4dcc-ade6-e503a82d5d92"
        Me.TXT_B.Location = New System.Drawing.Point(133, 86)
        Me.TXT_B.Name = "TXT_B"
        Me.TXT_B.Size = New System.Drawing.Size(56, 21)
        Me.TXT_B.TabIndex = 5
        Me.TXT_B.TextEditorWidth = 50
        '
        'TXT_Hwall
        '
        Me.TXT_Hwall.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Hwall.Id = "36cecf04-39cb-40d5-abaf-c21f3d90aa5c"
        Me.TXT_Hwall.Location = New System.Drawing.Point(133, 51)
        Me.TXT_Hwall.Name = "TXT_Hwall"
        Me.TXT_Hwall.Size = New System.Drawing.Size(56, 21)
        Me.TXT_Hwall.TabIndex = 4
        Me.TXT_Hwall.TextEditorWidth = 50
        '
        'TXT_D
        '
        Me.TXT_D.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_D.Id = "96f82132-4cfb-471e-a804-280e49b00941"
        Me.TXT_D.Location = New System.Drawing.Point(133, 16)
        Me.TXT_D.Name = "TXT_D"
        Me.TXT_D.Size = New System.Drawing.Size(56, 21)
        Me.TXT_D.TabIndex = 3
        Me.TXT_D.TextEditorWidth = 50
        '
        'Label42
        '
        Me.Label42.Id = "735496d4-0cda-4a3b-9007-700f13aaa52b"
        Me.Label42.Location = New System.Drawing.Point(34, 90)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(94, 13)
        Me.Label42.TabIndex = 2
        Me.Label42.Text = "Excavation Width B"
        '
        'Label41
        '
        Me.Label41.Id = "2c88c8dd-641a-4840-92b3-a30f98eba7b4"
        Me.Label41.Location = New System.Drawing.Point(60, 55)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(68, 13)
        Me.Label41.TabIndex = 1
        Me.Label41.Text = "Wall Length H"
        '
        'Label40
        '
        Me.Label40.Id = "86bf24ac-617c-4215-a41a-a48c58082fbf"
        Me.Label40.Location = New System.Drawing.Point(7, 20)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(121, 13)
        Me.Label40.TabIndex = 0
        Me.Label40.Text = "Final Excavation Depth D"
        '
        'EfgGroupBox2
        '
        Me.EfgGroupBox2.Controls.Add(Me.RB_Metric3)
        Me.EfgGroupBox2.Controls.Add(Me.RB_Metric2)
        Me.EfgGroupBox2.Controls.Add(Me.RB_Metric1)
        Me.EfgGroupBox2.Controls.Add(Me.RB_Metric4)
        Me.EfgGroupBox2.Controls.Add(Me.RB_Metric)
        Me.EfgGroupBox2.Controls.Add(Me.RB_English)
        Me.EfgGroupBox2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.EfgGroupBox2.Location = New System.Drawing.Point(6, 3)
        Me.EfgGroupBox2.Name = "EfgGroupBox2"
        Me.EfgGroupBox2.Size = New System.Drawing.Size(486, 100)
        Me.EfgGroupBox2.TabIndex = 21
        Me.EfgGroupBox2.TabStop = False
        Me.EfgGroupBox2.Text = "A. Units"
        '
        'RB_Metric3
        '
        Me.RB_Metric3.Id = "8a775a4e-7ee8-4fc9-ab16-2b0f78a770be"
        Me.RB_Metric3.Location = New System.Drawing.Point(240, 70)
        Me.RB_Metric3.Name = "RB_Metric3"
        Me.RB_Metric3.RadioGroupName = "UnitTypes"
        Me.RB_Metric3.Size = New System.Drawing.Size(240, 16)
        Me.RB_Metric3.TabIndex = 5
        Me.RB_Metric3.Tag = "5"
        Me.RB_Metric3.Text = "Use Engineering Metric Units (kgf, m, cm)"
        '
        'RB_Metric2
        '
        Me.RB_Metric2.Id = "439550be-28ed-402d-b067-325e0a9a1c43"
        Me.RB_Metric2.Location = New System.Drawing.Point(240, 45)
        Me.RB_Metric2.Name = "RB_Metric2"
        Me.RB_Metric2.RadioGroupName = "UnitTypes"
        Me.RB_Metric2.Size = New System.Drawing.Size(240, 16)
        Me.RB_Metric2.TabIndex = 4
        Me.RB_Metric2.Tag = "4"
        Me.RB_Metric2.Text = "Use Engineering Metric Units (Tons, m, cm)"
        '
        'RB_Metric1
        '
        Me.RB_Metric1.Id = "8896823b-03c3-4ad4-a8a1-04d9c2c24a3c"
        Me.RB_Metric1.Location = New System.Drawing.Point(240, 20)
        Me.RB_Metric1.Name = "RB_Metric1"
        Me.RB_Metric1.RadioGroupName = "UnitTypes"
        Me.RB_Metric1.Size = New System.Drawing.Size(240, 16)
        Me.RB_Metric1.TabIndex = 3
        Me.RB_Metric1.Tag = "3"
        Me.RB_Metric1.Text = "Use Metric Units (N, m, mm)"
        '
        'RB_Metric4
        '
        Me.RB_Metric4.Id = "8f45549f-c96f-42ca-b55f-dc6047923448"
        Me.RB_Metric4.Location = New System.Drawing.Point(7, 70)
        Me.RB_Metric4.Name = "RB_Metric4"
        Me.RB_Metric4.RadioGroupName = "UnitTypes"
        Me.RB_Metric4.Size = New System.Drawing.Size(224, 16)
        Me.RB_Metric4.TabIndex = 2
        Me.RB_Metric4.Tag = "6"
        Me.RB_Metric4.Text = "Use Consistent SI (kN, m, m)"
        '
        'RB_Metric
        '
        Me.RB_Metric.Id = "76038aa9-5035-4156-914b-9e5916cd9d7c"
        Me.RB_Metric.Location = New System.Drawing.Point(7, 45)
        Me.RB_Metric.Name = "RB_Metric"
        Me.RB_Metric.RadioGroupName = "UnitTypes"
        Me.RB_Metric.Size = New System.Drawing.Size(224, 16)
        Me.RB_Metric.TabIndex = 1
        Me.RB_Metric.Tag = "2"
        Me.RB_Metric.Text = "Use Metric Units (kN, m, cm)"
        '
        'RB_English
        '
        Me.RB_English.Id = "bd9805c0-9b82-4294-9d55-296896beebc5"
        Me.RB_English.Location = New System.Drawing.Point(7, 20)
        Me.RB_English.Name = "RB_English"
        Me.RB_English.RadioGroupName = "UnitTypes"
        Me.RB_English.Size = New System.Drawing.Size(224, 16)
        Me.RB_English.TabIndex = 0
        Me.RB_English.Tag = "1"
        Me.RB_English.Text = "Use English Units (kips, ft, inches)"
        '
        'TabPage6
        '
        Me.TabPage6.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.TabPage6.Controls.Add(Me.GroupBox3)
        Me.TabPage6.Controls.Add(Me.GroupBox6)
        Me.TabPage6.Controls.Add(Me.GroupBox2)
        Me.TabPage6.Controls.Add(Me.GRB_WallSections)
        Me.TabPage6.Location = New System.Drawing.Point(4, 22)
        Me.TabPage6.Name = "TabPage6"
        Me.TabPage6.Size = New System.Drawing.Size(498, 357)
        Me.TabPage6.TabIndex = 5
        Me.TabPage6.Text = "3. Wall Type"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.LAB_L6)
        Me.GroupBox3.Controls.Add(Me.LAB_L7)
        Me.GroupBox3.Controls.Add(Me.LAB_L15)
        Me.GroupBox3.Controls.Add(Me.Label37)
        Me.GroupBox3.Controls.Add(Me.TXT_Sact)
        Me.GroupBox3.Controls.Add(Me.TXT_Spas)
        Me.GroupBox3.Controls.Add(Me.TXT_Swall)
        Me.GroupBox3.Controls.Add(Me.TXT_Dwall)
        Me.GroupBox3.Controls.Add(Me.Label38)
        Me.GroupBox3.Controls.Add(Me.Label20)
        Me.GroupBox3.Controls.Add(Me.Label8)
        Me.GroupBox3.Controls.Add(Me.Label6)
        Me.GroupBox3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GroupBox3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GroupBox3.Location = New System.Drawing.Point(116, 103)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(382, 175)
        Me.GroupBox3.TabIndex = 8
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Dimensions"
        '
        'LAB_L6
        '
        Me.LAB_L6.Id = "494417df-7fd2-460b-ac80-040525bd416d"
        Me.LAB_L6.Location = New System.Drawing.Point(238, 138)
        Me.LAB_L6.Name = "LAB_L6"
        Me.LAB_L6.Size = New System.Drawing.Size(38, 13)
        Me.LAB_L6.TabIndex = 35
        Me.LAB_L6.Text = "ft"
        '
        'LAB_L7
        '
        Me.LAB_L7.Id = "7d8d47da-551d-40c5-99c0-3169c907ec57"
        Me.LAB_L7.Location = New System.Drawing.Point(238, 103)
        Me.LAB_L7.Name = "LAB_L7"
        Me.LAB_L7.Size = New System.Drawing.Size(38, 13)
        Me.LAB_L7.TabIndex = 34
        Me.LAB_L7.Text = "ft"
        '
        'LAB_L15
        '
        Me.LAB_L15.Id = "2ab34830-c9be-44f8-99f4-ae1baf855aa5"
        Me.LAB_L15.Location = New System.Drawing.Point(238, 57)
        Me.LAB_L15.Name = "LAB_L15"
        Me.LAB_L15.Size = New System.Drawing.Size(38, 13)
        Me.LAB_L15.TabIndex = 33
        Me.LAB_L15.Text = "ft"
        '
        'Label37
        '
        Me.Label37.Id = "8853ad8a-5524-40cb-bfcb-c4c65205b093"
        Me.Label37.Location = New System.Drawing.Point(238, 18)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(38, 13)
        Me.Label37.TabIndex = 32
        Me.Label37.Text = "ft"
        '
        'TXT_Sact
        '
        Me.TXT_Sact.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Sact.Id = "39eda28d-923a-4e43-812c-56b25cd83385"
        Me.TXT_Sact.Location = New System.Drawing.Point(184, 134)
        Me.TXT_Sact.Name = "TXT_Sact"
        Me.TXT_Sact.Size = New System.Drawing.Size(50, 21)
        Me.TXT_Sact.TabIndex = 31
        Me.TXT_Sact.TextEditorWidth = 44
        '
        'TXT_Spas
        '
        Me.TXT_Spas.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Spas.Id = "70e572db-f6a4-4a5e-a923-2988b6169403"
        Me.TXT_Spas.Location = New System.Drawing.Point(184, 99)
        Me.TXT_Spas.Name = "TXT_Spas"
        Me.TXT_Spas.Size = New System.Drawing.Size(50, 21)
        Me.TXT_Spas.TabIndex = 30
        Me.TXT_Spas.TextEditorWidth = 44
        '
        'TXT_Swall
        '
        Me.TXT_Swall.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Swall.Id = "899051b0-199d-4cb6-a456-0736b9e7898e"
        Me.TXT_Swall.Location = New System.Drawing.Point(184, 53)
        Me.TXT_Swall.Name = "TXT_Swall"
        Me.TXT_Swall.Size = New System.Drawing.Size(50, 21)
        Me.TXT_Swall.TabIndex = 29
        Me.TXT_Swall.TextEditorWidth = 44
        '
        'TXT_Dwall
        '
        Me.TXT_Dwall.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Dwall.Id = "100833be-5cf5-437e-bf18-f11c148b854e"
        Me.TXT_Dwall.Location = New System.Drawing.Point(184, 14)
        Me.TXT_Dwall.Name = "TXT_Dwall"
        Me.TXT_Dwall.Size = New System.Drawing.Size(50, 21)
        Me.TXT_Dwall.TabIndex = 28
        Me.TXT_Dwall.TextEditorWidth = 44
        '
        'Label38
        '
        Me.Label38.Id = "81937566-95eb-4515-98bd-5058974e8bdd"
        Me.Label38.Location = New System.Drawing.Point(7, 130)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(170, 36)
        Me.Label38.TabIndex = 27
        Me.Label38.Text = "Active width (below exc.)"
        Me.Label38.TextAlignment = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label20
        '
        Me.Label20.Id = "beee5040-17b0-4afa-ba13-1c38fbda2761"
        Me.Label20.Location = New System.Drawing.Point(7, 95)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(170, 32)
        Me.Label20.TabIndex = 26
        Me.Label20.Text = "Passive width (below exc.)"
        Me.Label20.TextAlignment = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label8
        '
        Me.Label8.Id = "8906f5fb-fa01-42f2-bff4-f32051cdc2a8"
        Me.Label8.Location = New System.Drawing.Point(38, 48)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(139, 32)
        Me.Label8.TabIndex = 25
        Me.Label8.Text = "Hor. Space S"
        Me.Label8.TextAlignment = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.Id = "e6f49754-9c59-4789-a044-434841b1874d"
        Me.Label6.Location = New System.Drawing.Point(62, 18)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(115, 13)
        Me.Label6.TabIndex = 24
        Me.Label6.Text = "Size"
        Me.Label6.TextAlignment = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox6
        '
        Me.GroupBox6.Controls.Add(Me.Label43)
        Me.GroupBox6.Controls.Add(Me.Label59)
        Me.GroupBox6.Controls.Add(Me.CBX_SheetPile1)
        Me.GroupBox6.Controls.Add(Me.CBX_SoldierPile1)
        Me.GroupBox6.Controls.Add(Me.BTN_Edit_RT_Wall)
        Me.GroupBox6.Controls.Add(Me.PBX_WallType)
        Me.GroupBox6.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GroupBox6.Location = New System.Drawing.Point(116, 0)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(382, 103)
        Me.GroupBox6.TabIndex = 10
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Sections"
        '
        'Label43
        '
        Me.Label43.Id = "17dd7374-60f0-43ea-961e-9e6ed14ecf58"
        Me.Label43.Location = New System.Drawing.Point(7, 57)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(76, 13)
        Me.Label43.TabIndex = 12
        Me.Label43.Text = "Sheet Piles"
        '
        'Label59
        '
        Me.Label59.Id = "7a911525-c033-4840-9a47-ee7ec50febcf"
        Me.Label59.Location = New System.Drawing.Point(7, 18)
        Me.Label59.Name = "Label59"
        Me.Label59.Size = New System.Drawing.Size(96, 13)
        Me.Label59.TabIndex = 11
        Me.Label59.Text = "Soldier Piles"
        Me.Label59.TextAlignment = System.Drawing.ContentAlignment.TopCenter
        '
        'CBX_SheetPile1
        '
        Me.CBX_SheetPile1.Enabled = False
        Me.CBX_SheetPile1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.CBX_SheetPile1.Location = New System.Drawing.Point(7, 70)
        Me.CBX_SheetPile1.Name = "CBX_SheetPile1"
        Me.CBX_SheetPile1.Size = New System.Drawing.Size(96, 21)
        Me.CBX_SheetPile1.TabIndex = 10
        Me.CBX_SheetPile1.Text = "Custom"
        '
        'CBX_SoldierPile1
        '
        Me.CBX_SoldierPile1.Enabled = False
        Me.CBX_SoldierPile1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.CBX_SoldierPile1.Location = New System.Drawing.Point(7, 31)
        Me.CBX_SoldierPile1.Name = "CBX_SoldierPile1"
        Me.CBX_SoldierPile1.Size = New System.Drawing.Size(96, 21)
        Me.CBX_SoldierPile1.TabIndex = 8
        Me.CBX_SoldierPile1.Text = "Custom"
        '
        'BTN_Edit_RT_Wall
        '
        Me.BTN_Edit_RT_Wall.Id = "7884d189-aeaa-4441-9ebf-ec6635e483a7"
        Me.BTN_Edit_RT_Wall.Location = New System.Drawing.Point(7, 16)
        Me.BTN_Edit_RT_Wall.Name = "BTN_Edit_RT_Wall"
        Me.BTN_Edit_RT_Wall.Size = New System.Drawing.Size(113, 78)
        Me.BTN_Edit_RT_Wall.TabIndex = 0
        Me.BTN_Edit_RT_Wall.Text = "Press to edit retaining wall properties"
        Me.BTN_Edit_RT_Wall.Visible = False
        '
        'PBX_WallType
        '
        Me.PBX_WallType.Image = CType(resources.GetObject("PBX_WallType.Image"), System.Drawing.Image)
        Me.PBX_WallType.Location = New System.Drawing.Point(123, 10)
        Me.PBX_WallType.Name = "PBX_WallType"
        Me.PBX_WallType.Size = New System.Drawing.Size(152, 88)
        Me.PBX_WallType.TabIndex = 1
        Me.PBX_WallType.TabStop = False
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.RB_Custom)
        Me.GroupBox2.Controls.Add(Me.RB_RT_Wall)
        Me.GroupBox2.Controls.Add(Me.RB_SPTCWall)
        Me.GroupBox2.Controls.Add(Me.RB_DiaphragmWall)
        Me.GroupBox2.Controls.Add(Me.RB_TangentPile)
        Me.GroupBox2.Controls.Add(Me.RB_SecantPile)
        Me.GroupBox2.Controls.Add(Me.RB_SheetPile)
        Me.GroupBox2.Controls.Add(Me.RB_SoldierPile)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Left
        Me.GroupBox2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GroupBox2.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(116, 278)
        Me.GroupBox2.TabIndex = 9
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Wall Type"
        '
        'RB_Custom
        '
        Me.RB_Custom.Enabled = False
        Me.RB_Custom.Id = "a3639993-0236-4b24-9074-67e233479754"
        Me.RB_Custom.Location = New System.Drawing.Point(7, 265)
        Me.RB_Custom.Name = "RB_Custom"
        Me.RB_Custom.RadioGroupName = "WallType"
        Me.RB_Custom.Size = New System.Drawing.Size(75, 28)
        Me.RB_Custom.TabIndex = 7
        Me.RB_Custom.Text = "Custom"
        Me.RB_Custom.Visible = False
        Me.RB_Custom.WordWrap = True
        '
        'RB_RT_Wall
        '
        Me.RB_RT_Wall.Id = "e988cd21-5b69-414c-b736-e95982ae65ec"
        Me.RB_RT_Wall.Location = New System.Drawing.Point(7, 230)
        Me.RB_RT_Wall.Name = "RB_RT_Wall"
        Me.RB_RT_Wall.RadioGroupName = "WallType"
        Me.RB_RT_Wall.Size = New System.Drawing.Size(106, 32)
        Me.RB_RT_Wall.TabIndex = 6
        Me.RB_RT_Wall.Text = "Retaining wall"
        Me.RB_RT_Wall.Visible = False
        Me.RB_RT_Wall.WordWrap = True
        '
        'RB_SPTCWall
        '
        Me.RB_SPTCWall.Id = "c6849572-7239-4aeb-9824-67089e21f9fe"
        Me.RB_SPTCWall.Location = New System.Drawing.Point(7, 185)
        Me.RB_SPTCWall.Name = "RB_SPTCWall"
        Me.RB_SPTCWall.RadioGroupName = "WallType"
        Me.RB_SPTCWall.Size = New System.Drawing.Size(96, 38)
        Me.RB_SPTCWall.TabIndex = 5
        Me.RB_SPTCWall.Text = "Soldier pile and tremied concrete"
        Me.RB_SPTCWall.WordWrap = True
        '
        'RB_DiaphragmWall
        '
        Me.RB_DiaphragmWall.Id = "fdd50077-1a46-4f04-934b-14267e3538cc"
        Me.RB_DiaphragmWall.Location = New System.Drawing.Point(7, 149)
        Me.RB_DiaphragmWall.Name = "RB_DiaphragmWall"
        Me.RB_DiaphragmWall.RadioGroupName = "WallType"
        Me.RB_DiaphragmWall.Size = New System.Drawing.Size(96, 32)
        Me.RB_DiaphragmWall.TabIndex = 4
        Me.RB_DiaphragmWall.Text = "Diaphragm wall"
        Me.RB_DiaphragmWall.WordWrap = True
        '
        'RB_TangentPile
        '
        Me.RB_TangentPile.Id = "a14d611f-1c75-45de-b4d8-cfed1544e17c"
        Me.RB_TangentPile.Location = New System.Drawing.Point(7, 114)
        Me.RB_TangentPile.Name = "RB_TangentPile"
        Me.RB_TangentPile.RadioGroupName = "WallType"
        Me.RB_TangentPile.Size = New System.Drawing.Size(106, 32)
        Me.RB_TangentPile.TabIndex = 3
        Me.RB_TangentPile.Text = "Tangent Pile Wall"
        Me.RB_TangentPile.WordWrap = True
        '
        'RB_SecantPile
        '
        Me.RB_SecantPile.Id = "1947adf8-224e-4bd1-bf38-0a36761dc6e2"
        Me.RB_SecantPile.Location = New System.Drawing.Point(7, 80)
        Me.RB_SecantPile.Name = "RB_SecantPile"
        Me.RB_SecantPile.RadioGroupName = "WallType"
        Me.RB_SecantPile.Size = New System.Drawing.Size(106, 32)
        Me.RB_SecantPile.TabIndex = 2
        Me.RB_SecantPile.Text = "Secant pile wall"
        Me.RB_SecantPile.WordWrap = True
        '
        'RB_SheetPile
        '
        Me.RB_SheetPile.Id = "fb0107c5-2bbc-46c7-b881-5eeb0e0cf732"
        Me.RB_SheetPile.Location = New System.Drawing.Point(7, 48)
        Me.RB_SheetPile.Name = "RB_SheetPile"
        Me.RB_SheetPile.RadioGroupName = "WallType"
        Me.RB_SheetPile.Size = New System.Drawing.Size(106, 32)
        Me.RB_SheetPile.TabIndex = 1
        Me.RB_SheetPile.Text = "Sheet pile wall"
        Me.RB_SheetPile.WordWrap = True
        '
        'RB_SoldierPile
        '
        Me.RB_SoldierPile.Id = "770f3c11-a3aa-40e8-9bc6-12f094ebc540"
        Me.RB_SoldierPile.Location = New System.Drawing.Point(7, 16)
        Me.RB_SoldierPile.Name = "RB_SoldierPile"
        Me.RB_SoldierPile.RadioGroupName = "WallType"
        Me.RB_SoldierPile.Size = New System.Drawing.Size(106, 32)
        Me.RB_SoldierPile.TabIndex = 0
        Me.RB_SoldierPile.Text = "Soldier pile and lagging"
        Me.RB_SoldierPile.WordWrap = True
        '
        'GRB_WallSections
        '
        Me.GRB_WallSections.Controls.Add(Me.Label44)
        Me.GRB_WallSections.Controls.Add(Me.CBX_WallSections)
        Me.GRB_WallSections.Controls.Add(Me.CHK_UseExistingWall)
        Me.GRB_WallSections.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GRB_WallSections.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_WallSections.Location = New System.Drawing.Point(0, 278)
        Me.GRB_WallSections.Name = "GRB_WallSections"
        Me.GRB_WallSections.Size = New System.Drawing.Size(498, 79)
        Me.GRB_WallSections.TabIndex = 11
        Me.GRB_WallSections.TabStop = False
        Me.GRB_WallSections.Text = "Or Use an already existing wall section"
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(229, 15)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(118, 13)
        Me.Label44.TabIndex = 10
        Me.Label44.Text = "Available Wall Sections"
        '
        'CBX_WallSections
        '
        Me.CBX_WallSections.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBX_WallSections.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.CBX_WallSections.Location = New System.Drawing.Point(225, 34)
        Me.CBX_WallSections.Name = "CBX_WallSections"
        Me.CBX_WallSections.Size = New System.Drawing.Size(186, 21)
        Me.CBX_WallSections.TabIndex = 9
        '
        'CHK_UseExistingWall
        '
        Me.CHK_UseExistingWall.Location = New System.Drawing.Point(8, 19)
        Me.CHK_UseExistingWall.Name = "CHK_UseExistingWall"
        Me.CHK_UseExistingWall.Size = New System.Drawing.Size(211, 45)
        Me.CHK_UseExistingWall.TabIndex = 0
        Me.CHK_UseExistingWall.Text = "Use an existing Wall Section from available Wall Sections"
        Me.CHK_UseExistingWall.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.TabPage3.Controls.Add(Me.GRB_ClassicalMethods)
        Me.TabPage3.Controls.Add(Me.Label21)
        Me.TabPage3.Controls.Add(Me.GRB_6)
        Me.TabPage3.Controls.Add(Me.GRB_5)
        Me.TabPage3.Controls.Add(Me.GRB_2)
        Me.TabPage3.Controls.Add(Me.GRB_1)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(498, 357)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "4. Supports"
        '
        'GRB_ClassicalMethods
        '
        Me.GRB_ClassicalMethods.Controls.Add(Me.CBX_Classical)
        Me.GRB_ClassicalMethods.Enabled = False
        Me.GRB_ClassicalMethods.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_ClassicalMethods.Location = New System.Drawing.Point(6, 301)
        Me.GRB_ClassicalMethods.Name = "GRB_ClassicalMethods"
        Me.GRB_ClassicalMethods.Size = New System.Drawing.Size(317, 53)
        Me.GRB_ClassicalMethods.TabIndex = 27
        Me.GRB_ClassicalMethods.TabStop = False
        Me.GRB_ClassicalMethods.Text = "Classical Earth Pressures for Multiple Supports"
        '
        'CBX_Classical
        '
        Me.CBX_Classical.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBX_Classical.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.CBX_Classical.Items.AddRange(New Object() {"FHWA (USA)", "Custom Trapezoid (Active x 1.3)", "Peck 1969"})
        Me.CBX_Classical.Location = New System.Drawing.Point(8, 19)
        Me.CBX_Classical.Name = "CBX_Classical"
        Me.CBX_Classical.Size = New System.Drawing.Size(300, 21)
        Me.CBX_Classical.TabIndex = 1
        '
        'Label21
        '
        Me.Label21.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label21.Id = "ec1d1c93-2e76-4d3d-8f92-3cf2468fd738"
        Me.Label21.Location = New System.Drawing.Point(0, 3)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(495, 20)
        Me.Label21.TabIndex = 26
        Me.Label21.Text = "From this menu you can define the type of supports used to brace the excavation."
        Me.Label21.TextAlignment = System.Drawing.ContentAlignment.MiddleCenter
        '
        'GRB_6
        '
        Me.GRB_6.Controls.Add(Me.TXT_Lb)
        Me.GRB_6.Controls.Add(Me.LAB_Setback)
        Me.GRB_6.Controls.Add(Me.TXT_Lfix)
        Me.GRB_6.Controls.Add(Me.LAB_Lxif)
        Me.GRB_6.Controls.Add(Me.CHK_RakersToSamePoint)
        Me.GRB_6.Controls.Add(Me.TXT_S)
        Me.GRB_6.Controls.Add(Me.Label10)
        Me.GRB_6.Controls.Add(Me.PBX_Tie_Setback)
        Me.GRB_6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_6.Location = New System.Drawing.Point(329, 159)
        Me.GRB_6.Name = "GRB_6"
        Me.GRB_6.Size = New System.Drawing.Size(163, 195)
        Me.GRB_6.TabIndex = 24
        Me.GRB_6.TabStop = False
        '
        'TXT_Lb
        '
        Me.TXT_Lb.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Lb.Id = "8a9d28cf-fd8a-44aa-82ef-5cebf2bee418"
        Me.TXT_Lb.Location = New System.Drawing.Point(100, 91)
        Me.TXT_Lb.Name = "TXT_Lb"
        Me.TXT_Lb.Size = New System.Drawing.Size(55, 21)
        Me.TXT_Lb.TabIndex = 28
        Me.TXT_Lb.Text = "15"
        Me.TXT_Lb.TextEditorWidth = 49
        '
        'LAB_Setback
        '
        Me.LAB_Setback.Id = "cf574140-f123-4a2d-9c95-d2750ddfd579"
        Me.LAB_Setback.Location = New System.Drawing.Point(3, 95)
        Me.LAB_Setback.Name = "LAB_Setback"
        Me.LAB_Setback.Size = New System.Drawing.Size(96, 17)
        Me.LAB_Setback.TabIndex = 27
        Me.LAB_Setback.Text = "Setback  Lb"
        Me.LAB_Setback.TextAlignment = System.Drawing.ContentAlignment.MiddleRight
        '
        'TXT_Lfix
        '
        Me.TXT_Lfix.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Lfix.Id = "8e29e184-2538-449b-b6ce-962ba6ef1b57"
        Me.TXT_Lfix.Location = New System.Drawing.Point(100, 64)
        Me.TXT_Lfix.Name = "TXT_Lfix"
        Me.TXT_Lfix.Size = New System.Drawing.Size(55, 21)
        Me.TXT_Lfix.TabIndex = 26
        Me.TXT_Lfix.Text = "25"
        Me.TXT_Lfix.TextEditorWidth = 49
        '
        'LAB_Lxif
        '
        Me.LAB_Lxif.Id = "c17ffc1e-6ec5-498f-9166-8d48b5ffc580"
        Me.LAB_Lxif.Location = New System.Drawing.Point(5, 66)
        Me.LAB_Lxif.Name = "LAB_Lxif"
        Me.LAB_Lxif.Size = New System.Drawing.Size(91, 19)
        Me.LAB_Lxif.TabIndex = 25
        Me.LAB_Lxif.Text = "Bond Zone Lfix"
        Me.LAB_Lxif.TextAlignment = System.Drawing.ContentAlignment.MiddleRight
        '
        'CHK_RakersToSamePoint
        '
        Me.CHK_RakersToSamePoint.Id = "a29b2341-7176-4e41-80cf-6635fd1cb25e"
        Me.CHK_RakersToSamePoint.Location = New System.Drawing.Point(7, 33)
        Me.CHK_RakersToSamePoint.Name = "CHK_RakersToSamePoint"
        Me.CHK_RakersToSamePoint.Size = New System.Drawing.Size(148, 33)
        Me.CHK_RakersToSamePoint.TabIndex = 24
        Me.CHK_RakersToSamePoint.Text = "Bring rakers to same base point."
        Me.CHK_RakersToSamePoint.Visible = False
        Me.CHK_RakersToSamePoint.WordWrap = True
        '
        'TXT_S
        '
        Me.TXT_S.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_S.Id = "de96ef27-de6d-4791-8336-3d1b0ddeefc8"
        Me.TXT_S.Location = New System.Drawing.Point(100, 11)
        Me.TXT_S.Name = "TXT_S"
        Me.TXT_S.Size = New System.Drawing.Size(55, 21)
        Me.TXT_S.TabIndex = 23
        Me.TXT_S.Text = "10"
        Me.TXT_S.TextEditorWidth = 49
        '
        'Label10
        '
        Me.Label10.Id = "bc6c7999-97b0-4182-a297-2342e5c60a69"
        Me.Label10.Location = New System.Drawing.Point(7, 15)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(89, 13)
        Me.Label10.TabIndex = 22
        Me.Label10.Text = "Horizontal Spacing"
        '
        'PBX_Tie_Setback
        '
        Me.PBX_Tie_Setback.Image = CType(resources.GetObject("PBX_Tie_Setback.Image"), System.Drawing.Image)
        Me.PBX_Tie_Setback.Location = New System.Drawing.Point(21, 115)
        Me.PBX_Tie_Setback.Name = "PBX_Tie_Setback"
        Me.PBX_Tie_Setback.Size = New System.Drawing.Size(134, 72)
        Me.PBX_Tie_Setback.TabIndex = 18
        Me.PBX_Tie_Setback.TabStop = False
        '
        'GRB_5
        '
        Me.GRB_5.Controls.Add(Me.Label46)
        Me.GRB_5.Controls.Add(Me.LAB_TBFR)
        Me.GRB_5.Controls.Add(Me.CBX_TiebackFreeLength)
        Me.GRB_5.Controls.Add(Me.TXT_AngleB)
        Me.GRB_5.Controls.Add(Me.TXT_Angle)
        Me.GRB_5.Controls.Add(Me.Label28)
        Me.GRB_5.Controls.Add(Me.LAB_AngleB)
        Me.GRB_5.Controls.Add(Me.Label11)
        Me.GRB_5.Controls.Add(Me.Label45)
        Me.GRB_5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_5.Location = New System.Drawing.Point(329, 26)
        Me.GRB_5.Name = "GRB_5"
        Me.GRB_5.Size = New System.Drawing.Size(163, 132)
        Me.GRB_5.TabIndex = 23
        Me.GRB_5.TabStop = False
        Me.GRB_5.Text = "Angles"
        '
        'Label46
        '
        Me.Label46.Font = New System.Drawing.Font("Symbol", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label46.Location = New System.Drawing.Point(85, 47)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(16, 13)
        Me.Label46.TabIndex = 21
        Me.Label46.Text = "o"
        Me.Label46.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LAB_TBFR
        '
        Me.LAB_TBFR.AutoSize = True
        Me.LAB_TBFR.Location = New System.Drawing.Point(6, 87)
        Me.LAB_TBFR.Name = "LAB_TBFR"
        Me.LAB_TBFR.Size = New System.Drawing.Size(99, 13)
        Me.LAB_TBFR.TabIndex = 19
        Me.LAB_TBFR.Text = "Free length Options"
        '
        'CBX_TiebackFreeLength
        '
        Me.CBX_TiebackFreeLength.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBX_TiebackFreeLength.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.CBX_TiebackFreeLength.Items.AddRange(New Object() {"User selected", "Italian       m=0.2H", "Canadian m=0.15H"})
        Me.CBX_TiebackFreeLength.Location = New System.Drawing.Point(7, 105)
        Me.CBX_TiebackFreeLength.Name = "CBX_TiebackFreeLength"
        Me.CBX_TiebackFreeLength.Size = New System.Drawing.Size(148, 21)
        Me.CBX_TiebackFreeLength.TabIndex = 18
        Me.CBX_TiebackFreeLength.Visible = False
        '
        'TXT_AngleB
        '
        Me.TXT_AngleB.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_AngleB.Id = "b47b6195-e1cd-46fc-bc5b-d8700896f045"
        Me.TXT_AngleB.Location = New System.Drawing.Point(21, 50)
        Me.TXT_AngleB.Name = "TXT_AngleB"
        Me.TXT_AngleB.Size = New System.Drawing.Size(64, 21)
        Me.TXT_AngleB.TabIndex = 17
        Me.TXT_AngleB.Text = "45"
        Me.TXT_AngleB.TextEditorWidth = 58
        '
        'TXT_Angle
        '
        Me.TXT_Angle.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Angle.Id = "c0b431bb-c2c0-4be9-aa2f-9b40e9fc7c6b"
        Me.TXT_Angle.Location = New System.Drawing.Point(21, 26)
        Me.TXT_Angle.Name = "TXT_Angle"
        Me.TXT_Angle.Size = New System.Drawing.Size(64, 21)
        Me.TXT_Angle.TabIndex = 16
        Me.TXT_Angle.Text = "20"
        Me.TXT_Angle.TextEditorWidth = 58
        '
        'Label28
        '
        Me.Label28.Id = "e7f806e0-7e36-4b8c-916f-e45d59f4d10f"
        Me.Label28.Location = New System.Drawing.Point(3, 11)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(73, 13)
        Me.Label28.TabIndex = 15
        Me.Label28.Text = "From Horizontal"
        '
        'LAB_AngleB
        '
        Me.LAB_AngleB.Font = New System.Drawing.Font("Symbol", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.LAB_AngleB.Location = New System.Drawing.Point(2, 51)
        Me.LAB_AngleB.Name = "LAB_AngleB"
        Me.LAB_AngleB.Size = New System.Drawing.Size(16, 16)
        Me.LAB_AngleB.TabIndex = 3
        Me.LAB_AngleB.Text = "b"
        Me.LAB_AngleB.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label11
        '
        Me.Label11.Font = New System.Drawing.Font("Symbol", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label11.Location = New System.Drawing.Point(2, 27)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(16, 16)
        Me.Label11.TabIndex = 1
        Me.Label11.Text = "a"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label45
        '
        Me.Label45.Font = New System.Drawing.Font("Symbol", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label45.Location = New System.Drawing.Point(84, 20)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(16, 13)
        Me.Label45.TabIndex = 20
        Me.Label45.Text = "o"
        Me.Label45.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'GRB_2
        '
        Me.GRB_2.Controls.Add(Me.PAN_Springs)
        Me.GRB_2.Controls.Add(Me.PAN_Tiebacks)
        Me.GRB_2.Controls.Add(Me.CHK_NewSupportSections)
        Me.GRB_2.Controls.Add(Me.CBX_Index)
        Me.GRB_2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_2.Location = New System.Drawing.Point(132, 26)
        Me.GRB_2.Name = "GRB_2"
        Me.GRB_2.Size = New System.Drawing.Size(191, 273)
        Me.GRB_2.TabIndex = 21
        Me.GRB_2.TabStop = False
        Me.GRB_2.Text = "Structural Properties"
        '
        'PAN_Springs
        '
        Me.PAN_Springs.Controls.Add(Me.Label5)
        Me.PAN_Springs.Controls.Add(Me.TXT_K)
        Me.PAN_Springs.Controls.Add(Me.LAB_SP1)
        Me.PAN_Springs.Dock = System.Windows.Forms.DockStyle.Top
        Me.PAN_Springs.Location = New System.Drawing.Point(3, 233)
        Me.PAN_Springs.Name = "PAN_Springs"
        Me.PAN_Springs.Size = New System.Drawing.Size(185, 29)
        Me.PAN_Springs.TabIndex = 36
        Me.PAN_Springs.Visible = False
        '
        'Label5
        '
        Me.Label5.Id = "855c9a10-643f-43fd-925b-02ada5b28f5f"
        Me.Label5.Location = New System.Drawing.Point(3, 8)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(69, 13)
        Me.Label5.TabIndex = 26
        Me.Label5.Text = "Spring Value k"
        '
        'TXT_K
        '
        Me.TXT_K.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_K.Id = "b5c0913b-00d1-4a00-99d0-15f10b9b00eb"
        Me.TXT_K.Location = New System.Drawing.Point(76, 4)
        Me.TXT_K.Name = "TXT_K"
        Me.TXT_K.Size = New System.Drawing.Size(66, 21)
        Me.TXT_K.TabIndex = 27
        Me.TXT_K.Text = "100"
        Me.TXT_K.TextEditorWidth = 60
        '
        'LAB_SP1
        '
        Me.LAB_SP1.Id = "376b2ae9-f9f0-4bac-b6e0-513e501943c0"
        Me.LAB_SP1.Location = New System.Drawing.Point(146, 8)
        Me.LAB_SP1.Name = "LAB_SP1"
        Me.LAB_SP1.Size = New System.Drawing.Size(32, 13)
        Me.LAB_SP1.TabIndex = 28
        Me.LAB_SP1.Text = "k/in"
        '
        'PAN_Tiebacks
        '
        Me.PAN_Tiebacks.Controls.Add(Me.CHK_TB_EST)
        Me.PAN_Tiebacks.Controls.Add(Me.CHK_TBModelAsWires)
        Me.PAN_Tiebacks.Controls.Add(Me.Label32)
        Me.PAN_Tiebacks.Controls.Add(Me.TXT_TBprestress)
        Me.PAN_Tiebacks.Controls.Add(Me.Label33)
        Me.PAN_Tiebacks.Controls.Add(Me.CHK_IncludePrestressTiebacks)
        Me.PAN_Tiebacks.Controls.Add(Me.Label36)
        Me.PAN_Tiebacks.Controls.Add(Me.TXT_TBdesign)
        Me.PAN_Tiebacks.Controls.Add(Me.Label35)
        Me.PAN_Tiebacks.Dock = System.Windows.Forms.DockStyle.Top
        Me.PAN_Tiebacks.Location = New System.Drawing.Point(3, 69)
        Me.PAN_Tiebacks.Name = "PAN_Tiebacks"
        Me.PAN_Tiebacks.Size = New System.Drawing.Size(185, 164)
        Me.PAN_Tiebacks.TabIndex = 35
        '
        'CHK_TB_EST
        '
        Me.CHK_TB_EST.Checked = True
        Me.CHK_TB_EST.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CHK_TB_EST.Id = "135b24aa-1f26-4dc0-81ba-7bc05be6846f"
        Me.CHK_TB_EST.Location = New System.Drawing.Point(4, 1)
        Me.CHK_TB_EST.Name = "CHK_TB_EST"
        Me.CHK_TB_EST.Size = New System.Drawing.Size(171, 32)
        Me.CHK_TB_EST.TabIndex = 30
        Me.CHK_TB_EST.Text = "Estimate structural properties for tiebacks"
        Me.CHK_TB_EST.WordWrap = True
        '
        'CHK_TBModelAsWires
        '
        Me.CHK_TBModelAsWires.Checked = True
        Me.CHK_TBModelAsWires.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CHK_TBModelAsWires.Id = "1ece76a3-caad-4301-9cc9-4ed834544e63"
        Me.CHK_TBModelAsWires.Location = New System.Drawing.Point(4, 130)
        Me.CHK_TBModelAsWires.Name = "CHK_TBModelAsWires"
        Me.CHK_TBModelAsWires.Size = New System.Drawing.Size(171, 32)
        Me.CHK_TBModelAsWires.TabIndex = 34
        Me.CHK_TBModelAsWires.Text = "Model tiebacks as Wires (No Yielding)"
        Me.CHK_TBModelAsWires.WordWrap = True
        '
        'Label32
        '
        Me.Label32.Font = New System.Drawing.Font("Symbol", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label32.Location = New System.Drawing.Point(66, 39)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(16, 13)
        Me.Label32.TabIndex = 8
        Me.Label32.Text = "g"
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TXT_TBprestress
        '
        Me.TXT_TBprestress.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_TBprestress.Id = "f08fe114-15a5-4718-ab4a-76a0ab515fda"
        Me.TXT_TBprestress.Location = New System.Drawing.Point(13, 105)
        Me.TXT_TBprestress.Name = "TXT_TBprestress"
        Me.TXT_TBprestress.Size = New System.Drawing.Size(51, 21)
        Me.TXT_TBprestress.TabIndex = 33
        Me.TXT_TBprestress.Text = "0.18"
        Me.TXT_TBprestress.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TXT_TBprestress.TextEditorWidth = 45
        '
        'Label33
        '
        Me.Label33.Location = New System.Drawing.Point(79, 39)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(63, 13)
        Me.Label33.TabIndex = 21
        Me.Label33.Text = "x h x s"
        Me.Label33.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CHK_IncludePrestressTiebacks
        '
        Me.CHK_IncludePrestressTiebacks.Checked = True
        Me.CHK_IncludePrestressTiebacks.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CHK_IncludePrestressTiebacks.Id = "1cbf8287-8cbb-4421-ace2-4cbd3a6cf74b"
        Me.CHK_IncludePrestressTiebacks.Location = New System.Drawing.Point(4, 63)
        Me.CHK_IncludePrestressTiebacks.Name = "CHK_IncludePrestressTiebacks"
        Me.CHK_IncludePrestressTiebacks.Size = New System.Drawing.Size(175, 40)
        Me.CHK_IncludePrestressTiebacks.TabIndex = 32
        Me.CHK_IncludePrestressTiebacks.Text = "Include prestress force for tiebacks (with beam-on-elastic foundations solution)."
        Me.CHK_IncludePrestressTiebacks.WordWrap = True
        '
        'Label36
        '
        Me.Label36.Font = New System.Drawing.Font("Symbol", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label36.Location = New System.Drawing.Point(66, 109)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(16, 13)
        Me.Label36.TabIndex = 23
        Me.Label36.Text = "g"
        Me.Label36.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TXT_TBdesign
        '
        Me.TXT_TBdesign.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_TBdesign.Id = "009469ab-ceb0-41b3-a8ef-27d128e7ef94"
        Me.TXT_TBdesign.Location = New System.Drawing.Point(13, 35)
        Me.TXT_TBdesign.Name = "TXT_TBdesign"
        Me.TXT_TBdesign.Size = New System.Drawing.Size(51, 21)
        Me.TXT_TBdesign.TabIndex = 31
        Me.TXT_TBdesign.Text = "0.40"
        Me.TXT_TBdesign.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TXT_TBdesign.TextEditorWidth = 45
        '
        'Label35
        '
        Me.Label35.Location = New System.Drawing.Point(79, 109)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(46, 13)
        Me.Label35.TabIndex = 24
        Me.Label35.Text = "x h x s"
        Me.Label35.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'CHK_NewSupportSections
        '
        Me.CHK_NewSupportSections.Checked = True
        Me.CHK_NewSupportSections.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CHK_NewSupportSections.Dock = System.Windows.Forms.DockStyle.Top
        Me.CHK_NewSupportSections.Id = "3cbb41b6-4874-4490-830f-bf62b98ec399"
        Me.CHK_NewSupportSections.Location = New System.Drawing.Point(3, 37)
        Me.CHK_NewSupportSections.Name = "CHK_NewSupportSections"
        Me.CHK_NewSupportSections.Size = New System.Drawing.Size(185, 32)
        Me.CHK_NewSupportSections.TabIndex = 29
        Me.CHK_NewSupportSections.Text = "Create a new structural section for each support level"
        Me.CHK_NewSupportSections.WordWrap = True
        '
        'CBX_Index
        '
        Me.CBX_Index.Dock = System.Windows.Forms.DockStyle.Top
        Me.CBX_Index.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.CBX_Index.Location = New System.Drawing.Point(3, 16)
        Me.CBX_Index.Name = "CBX_Index"
        Me.CBX_Index.Size = New System.Drawing.Size(185, 21)
        Me.CBX_Index.TabIndex = 0
        Me.CBX_Index.Text = "NA/N"
        '
        'GRB_1
        '
        Me.GRB_1.Controls.Add(Me.RB_Spring)
        Me.GRB_1.Controls.Add(Me.RB_Fixed)
        Me.GRB_1.Controls.Add(Me.RB_Slab)
        Me.GRB_1.Controls.Add(Me.RB_Raker)
        Me.GRB_1.Controls.Add(Me.RB_Strut)
        Me.GRB_1.Controls.Add(Me.RB_Tieback)
        Me.GRB_1.Controls.Add(Me.PBX_Supports)
        Me.GRB_1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_1.Location = New System.Drawing.Point(6, 26)
        Me.GRB_1.Name = "GRB_1"
        Me.GRB_1.Size = New System.Drawing.Size(120, 273)
        Me.GRB_1.TabIndex = 20
        Me.GRB_1.TabStop = False
        Me.GRB_1.Text = "Support Type"
        '
        'RB_Spring
        '
        Me.RB_Spring.Id = "0096c094-b054-4f69-94d7-21043a0332d1"
        Me.RB_Spring.Location = New System.Drawing.Point(7, 180)
        Me.RB_Spring.Name = "RB_Spring"
        Me.RB_Spring.RadioGroupName = "SuppType"
        Me.RB_Spring.Size = New System.Drawing.Size(64, 16)
        Me.RB_Spring.TabIndex = 12
        Me.RB_Spring.Text = "Spring"
        '
        'RB_Fixed
        '
        Me.RB_Fixed.Id = "95ff8c29-63e1-40f3-9260-03962c4550a5"
        Me.RB_Fixed.Location = New System.Drawing.Point(7, 148)
        Me.RB_Fixed.Name = "RB_Fixed"
        Me.RB_Fixed.RadioGroupName = "SuppType"
        Me.RB_Fixed.Size = New System.Drawing.Size(64, 16)
        Me.RB_Fixed.TabIndex = 11
        Me.RB_Fixed.Text = "Fixed"
        '
        'RB_Slab
        '
        Me.RB_Slab.Id = "9a970492-d6df-4ef0-be02-0398fb8f6b3b"
        Me.RB_Slab.Location = New System.Drawing.Point(7, 116)
        Me.RB_Slab.Name = "RB_Slab"
        Me.RB_Slab.RadioGroupName = "SuppType"
        Me.RB_Slab.Size = New System.Drawing.Size(64, 16)
        Me.RB_Slab.TabIndex = 10
        Me.RB_Slab.Text = "Slab"
        '
        'RB_Raker
        '
        Me.RB_Raker.Id = "e64619fd-373e-42b5-bb5c-4644694b0926"
        Me.RB_Raker.Location = New System.Drawing.Point(7, 84)
        Me.RB_Raker.Name = "RB_Raker"
        Me.RB_Raker.RadioGroupName = "SuppType"
        Me.RB_Raker.Size = New System.Drawing.Size(64, 16)
        Me.RB_Raker.TabIndex = 9
        Me.RB_Raker.Text = "Raker"
        '
        'RB_Strut
        '
        Me.RB_Strut.Id = "18342332-58df-4804-85c2-7108a30045c9"
        Me.RB_Strut.Location = New System.Drawing.Point(7, 52)
        Me.RB_Strut.Name = "RB_Strut"
        Me.RB_Strut.RadioGroupName = "SuppType"
        Me.RB_Strut.Size = New System.Drawing.Size(64, 16)
        Me.RB_Strut.TabIndex = 8
        Me.RB_Strut.Text = "Strut"
        '
        'RB_Tieback
        '
        Me.RB_Tieback.Id = "164819a0-495b-493b-82b5-a4a4ee5efd79"
        Me.RB_Tieback.Location = New System.Drawing.Point(7, 20)
        Me.RB_Tieback.Name = "RB_Tieback"
        Me.RB_Tieback.RadioGroupName = "SuppType"
        Me.RB_Tieback.Size = New System.Drawing.Size(64, 16)
        Me.RB_Tieback.TabIndex = 7
        Me.RB_Tieback.Text = "Tieback"
        '
        'PBX_Supports
        '
        Me.PBX_Supports.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.PBX_Supports.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.PBX_Supports.Image = CType(resources.GetObject("PBX_Supports.Image"), System.Drawing.Image)
        Me.PBX_Supports.Location = New System.Drawing.Point(72, 16)
        Me.PBX_Supports.Name = "PBX_Supports"
        Me.PBX_Supports.Size = New System.Drawing.Size(40, 40)
        Me.PBX_Supports.TabIndex = 6
        Me.PBX_Supports.TabStop = False
        '
        'TabPage4
        '
        Me.TabPage4.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.TabPage4.Controls.Add(Me.RB_Cantilever)
        Me.TabPage4.Controls.Add(Me.EFG_SUP2)
        Me.TabPage4.Controls.Add(Me.CHK_Springs)
        Me.TabPage4.Controls.Add(Me.EFG_SUP1)
        Me.TabPage4.Controls.Add(Me.RB_SUP_EL2)
        Me.TabPage4.Controls.Add(Me.RB_SUP_EL1)
        Me.TabPage4.Controls.Add(Me.Label12)
        Me.TabPage4.Controls.Add(Me.Label9)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(498, 357)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "5. Stages"
        '
        'RB_Cantilever
        '
        Me.RB_Cantilever.Id = "469abbb0-0a39-4aba-bfec-02896ad9d7c3"
        Me.RB_Cantilever.Location = New System.Drawing.Point(347, 44)
        Me.RB_Cantilever.Name = "RB_Cantilever"
        Me.RB_Cantilever.RadioGroupName = "ElevType"
        Me.RB_Cantilever.Size = New System.Drawing.Size(129, 16)
        Me.RB_Cantilever.TabIndex = 35
        Me.RB_Cantilever.Text = "Cantilever"
        Me.RB_Cantilever.WordWrap = True
        '
        'EFG_SUP2
        '
        Me.EFG_SUP2.Controls.Add(Me.Label30)
        Me.EFG_SUP2.Controls.Add(Me.TXT_h2B)
        Me.EFG_SUP2.Controls.Add(Me.LAB_L16)
        Me.EFG_SUP2.Controls.Add(Me.DGR)
        Me.EFG_SUP2.Controls.Add(Me.Label34)
        Me.EFG_SUP2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.EFG_SUP2.Location = New System.Drawing.Point(90, 259)
        Me.EFG_SUP2.Name = "EFG_SUP2"
        Me.EFG_SUP2.Size = New System.Drawing.Size(486, 190)
        Me.EFG_SUP2.TabIndex = 34
        Me.EFG_SUP2.TabStop = False
        Me.EFG_SUP2.Text = "Tabulated Depths for Supports"
        Me.EFG_SUP2.Visible = False
        '
        'Label30
        '
        Me.Label30.Location = New System.Drawing.Point(191, 156)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(208, 26)
        Me.Label30.TabIndex = 21
        Me.Label30.Text = "below the lowest support level (before the lowest support is installed)"
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TXT_h2B
        '
        Me.TXT_h2B.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_h2B.Id = "fffaa21d-bae5-4a67-87f2-4d4087f3cea0"
        Me.TXT_h2B.Location = New System.Drawing.Point(113, 159)
        Me.TXT_h2B.Name = "TXT_h2B"
        Me.TXT_h2B.Size = New System.Drawing.Size(55, 21)
        Me.TXT_h2B.TabIndex = 26
        Me.TXT_h2B.Text = "2"
        Me.TXT_h2B.TextEditorWidth = 49
        '
        'LAB_L16
        '
        Me.LAB_L16.Location = New System.Drawing.Point(170, 163)
        Me.LAB_L16.Name = "LAB_L16"
        Me.LAB_L16.Size = New System.Drawing.Size(48, 13)
        Me.LAB_L16.TabIndex = 20
        Me.LAB_L16.Text = "ft"
        Me.LAB_L16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'DGR
        '
        Me.DGR.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGR.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_D, Me.COL_Hexc, Me.COL_ELEV})
        Me.DGR.Location = New System.Drawing.Point(7, 16)
        Me.DGR.Name = "DGR"
        Me.DGR.Size = New System.Drawing.Size(471, 135)
        Me.DGR.TabIndex = 25
        '
        'COL_D
        '
        Me.COL_D.HeaderText = "Depth"
        Me.COL_D.Name = "COL_D"
        Me.COL_D.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'COL_Hexc
        '
        Me.COL_Hexc.HeaderText = "Hexc"
        Me.COL_Hexc.Name = "COL_Hexc"
        Me.COL_Hexc.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'COL_ELEV
        '
        Me.COL_ELEV.HeaderText = "Support EL."
        Me.COL_ELEV.Name = "COL_ELEV"
        Me.COL_ELEV.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Label34
        '
        Me.Label34.Location = New System.Drawing.Point(7, 156)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(104, 26)
        Me.Label34.TabIndex = 18
        Me.Label34.Text = "Subgrade at each stage is h2"
        Me.Label34.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CHK_Springs
        '
        Me.CHK_Springs.Checked = True
        Me.CHK_Springs.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CHK_Springs.Id = "31226c5e-ce96-44b5-a82c-85145b88a39e"
        Me.CHK_Springs.Location = New System.Drawing.Point(8, 271)
        Me.CHK_Springs.Name = "CHK_Springs"
        Me.CHK_Springs.Size = New System.Drawing.Size(484, 41)
        Me.CHK_Springs.TabIndex = 34
        Me.CHK_Springs.Text = "Include stage for activation of supports. THIS IS USED WHEN A SOIL SPRING ANALYSIS" & _
    " IS SELECTED. (STRONGLY RECOMMENDED WHEN SOIL SPRING ANALYSIS IS USED)"
        Me.CHK_Springs.WordWrap = True
        '
        'EFG_SUP1
        '
        Me.EFG_SUP1.Controls.Add(Me.PAN_hNextStage)
        Me.EFG_SUP1.Controls.Add(Me.Label22)
        Me.EFG_SUP1.Controls.Add(Me.Label24)
        Me.EFG_SUP1.Controls.Add(Me.LAB_L10)
        Me.EFG_SUP1.Controls.Add(Me.TXT_h2)
        Me.EFG_SUP1.Controls.Add(Me.Label23)
        Me.EFG_SUP1.Controls.Add(Me.Label14)
        Me.EFG_SUP1.Controls.Add(Me.Label16)
        Me.EFG_SUP1.Controls.Add(Me.LAB_L8)
        Me.EFG_SUP1.Controls.Add(Me.TXT_D1)
        Me.EFG_SUP1.Controls.Add(Me.CHK_IncludeZeroLevel)
        Me.EFG_SUP1.Controls.Add(Me.LAB_L5)
        Me.EFG_SUP1.Controls.Add(Me.TXT_CantD)
        Me.EFG_SUP1.Controls.Add(Me.Label13)
        Me.EFG_SUP1.Controls.Add(Me.TXT_Nsupports)
        Me.EFG_SUP1.Controls.Add(Me.CHK_EquallySpace)
        Me.EFG_SUP1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.EFG_SUP1.Location = New System.Drawing.Point(6, 63)
        Me.EFG_SUP1.Name = "EFG_SUP1"
        Me.EFG_SUP1.Size = New System.Drawing.Size(486, 190)
        Me.EFG_SUP1.TabIndex = 33
        Me.EFG_SUP1.TabStop = False
        Me.EFG_SUP1.Text = "Equally Spaced"
        '
        'Label22
        '
        Me.Label22.Id = "3156a45b-8d78-4cca-ada8-89bd49e4251c"
        Me.Label22.Location = New System.Drawing.Point(223, 174)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(176, 13)
        Me.Label22.TabIndex = 22
        Me.Label22.Text = "(before the lowest support is installed)"
        '
        'Label24
        '
        Me.Label24.Id = "2d86d827-e22d-4caf-b4c5-c99372607381"
        Me.Label24.Location = New System.Drawing.Point(223, 161)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(321, 13)
        Me.Label24.TabIndex = 21
        Me.Label24.Text = "below the lowest support level"
        '
        'LAB_L10
        '
        Me.LAB_L10.Id = "9d8d4215-992f-4de3-be64-900f70703409"
        Me.LAB_L10.Location = New System.Drawing.Point(204, 169)
        Me.LAB_L10.Name = "LAB_L10"
        Me.LAB_L10.Size = New System.Drawing.Size(38, 13)
        Me.LAB_L10.TabIndex = 20
        Me.LAB_L10.Text = "ft"
        '
        'TXT_h2
        '
        Me.TXT_h2.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_h2.Id = "72794466-5534-40e7-aaf0-ad2a9a2e08b0"
        Me.TXT_h2.Location = New System.Drawing.Point(142, 165)
        Me.TXT_h2.Name = "TXT_h2"
        Me.TXT_h2.Size = New System.Drawing.Size(57, 21)
        Me.TXT_h2.TabIndex = 19
        Me.TXT_h2.Text = "2"
        Me.TXT_h2.TextEditorWidth = 51
        '
        'Label18
        '
        Me.Label18.Id = "b6382895-a471-4e51-a850-fac51abf0ff7"
        Me.Label18.Location = New System.Drawing.Point(216, 13)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(155, 13)
        Me.Label18.TabIndex = 18
        Me.Label18.Text = "below the previous support level."
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(20, 161)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(120, 26)
        Me.Label23.TabIndex = 18
        Me.Label23.Text = "Subgrade at each stage is h2"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LAB_L9
        '
        Me.LAB_L9.Id = "35778a30-5409-4212-b077-95c21e57d839"
        Me.LAB_L9.Location = New System.Drawing.Point(197, 13)
        Me.LAB_L9.Name = "LAB_L9"
        Me.LAB_L9.Size = New System.Drawing.Size(38, 13)
        Me.LAB_L9.TabIndex = 17
        Me.LAB_L9.Text = "ft"
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(6, 104)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(134, 13)
        Me.Label14.TabIndex = 16
        Me.Label14.Text = "First Support Level is D1"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TXT_h
        '
        Me.TXT_h.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_h.Id = "27cc9976-51e4-452f-9f60-28090dba0d34"
        Me.TXT_h.Location = New System.Drawing.Point(135, 9)
        Me.TXT_h.Name = "TXT_h"
        Me.TXT_h.Size = New System.Drawing.Size(57, 21)
        Me.TXT_h.TabIndex = 15
        Me.TXT_h.Text = "10"
        Me.TXT_h.TextEditorWidth = 51
        '
        'Label16
        '
        Me.Label16.Id = "786a0cec-efbd-48e6-931c-d220915bb519"
        Me.Label16.Location = New System.Drawing.Point(223, 104)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(100, 13)
        Me.Label16.TabIndex = 9
        Me.Label16.Text = "below the top of wall."
        '
        'LAB_L8
        '
        Me.LAB_L8.Id = "78b2cab6-7ae9-46e0-a222-561beb8061e6"
        Me.LAB_L8.Location = New System.Drawing.Point(204, 104)
        Me.LAB_L8.Name = "LAB_L8"
        Me.LAB_L8.Size = New System.Drawing.Size(38, 13)
        Me.LAB_L8.TabIndex = 8
        Me.LAB_L8.Text = "ft"
        '
        'TXT_D1
        '
        Me.TXT_D1.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_D1.Id = "52db2c64-dbdd-4e77-98d4-9353dbc4d7b6"
        Me.TXT_D1.Location = New System.Drawing.Point(142, 100)
        Me.TXT_D1.Name = "TXT_D1"
        Me.TXT_D1.Size = New System.Drawing.Size(57, 21)
        Me.TXT_D1.TabIndex = 7
        Me.TXT_D1.Text = "8"
        Me.TXT_D1.TextEditorWidth = 51
        '
        'CHK_IncludeZeroLevel
        '
        Me.CHK_IncludeZeroLevel.Checked = True
        Me.CHK_IncludeZeroLevel.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CHK_IncludeZeroLevel.Id = "15782b32-968b-4d84-93bb-fc3320361e1b"
        Me.CHK_IncludeZeroLevel.Location = New System.Drawing.Point(7, 66)
        Me.CHK_IncludeZeroLevel.Name = "CHK_IncludeZeroLevel"
        Me.CHK_IncludeZeroLevel.Size = New System.Drawing.Size(463, 27)
        Me.CHK_IncludeZeroLevel.TabIndex = 5
        Me.CHK_IncludeZeroLevel.Text = "Include stage with no excavation as stage zero (recommended to allow more realisti" & _
    "c model and cost estimations)"
        Me.CHK_IncludeZeroLevel.WordWrap = True
        '
        'LAB_L5
        '
        Me.LAB_L5.Id = "89f19666-ef1f-4227-9e10-e1313e2229ac"
        Me.LAB_L5.Location = New System.Drawing.Point(282, 46)
        Me.LAB_L5.Name = "LAB_L5"
        Me.LAB_L5.Size = New System.Drawing.Size(36, 13)
        Me.LAB_L5.TabIndex = 4
        Me.LAB_L5.Text = "ft"
        '
        'TXT_CantD
        '
        Me.TXT_CantD.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_CantD.Id = "822ff1c4-a56c-40be-bf93-936aa1245019"
        Me.TXT_CantD.Location = New System.Drawing.Point(221, 42)
        Me.TXT_CantD.Name = "TXT_CantD"
        Me.TXT_CantD.Size = New System.Drawing.Size(57, 21)
        Me.TXT_CantD.TabIndex = 3
        Me.TXT_CantD.Text = "10"
        Me.TXT_CantD.TextEditorWidth = 51
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(13, 5)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(120, 26)
        Me.Label17.TabIndex = 14
        Me.Label17.Text = "For next stages place braces every h"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label13
        '
        Me.Label13.Id = "c3c71dac-2590-425b-a2e7-f1af8e512463"
        Me.Label13.Location = New System.Drawing.Point(7, 46)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(210, 13)
        Me.Label13.TabIndex = 2
        Me.Label13.Text = "Cantilever Excavation Depth for Stage 1: Dc"
        '
        'TXT_Nsupports
        '
        Me.TXT_Nsupports.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Nsupports.Id = "08ede49a-125b-4bdb-ba0f-cbf805cbce6b"
        Me.TXT_Nsupports.Location = New System.Drawing.Point(94, 16)
        Me.TXT_Nsupports.Name = "TXT_Nsupports"
        Me.TXT_Nsupports.Size = New System.Drawing.Size(57, 21)
        Me.TXT_Nsupports.TabIndex = 1
        Me.TXT_Nsupports.Text = "2"
        Me.TXT_Nsupports.TextEditorWidth = 51
        '
        'CHK_EquallySpace
        '
        Me.CHK_EquallySpace.Checked = True
        Me.CHK_EquallySpace.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CHK_EquallySpace.Id = "198c0ebb-3bbd-44b9-99e0-02c2cb424155"
        Me.CHK_EquallySpace.Location = New System.Drawing.Point(7, 20)
        Me.CHK_EquallySpace.Name = "CHK_EquallySpace"
        Me.CHK_EquallySpace.Size = New System.Drawing.Size(463, 16)
        Me.CHK_EquallySpace.TabIndex = 0
        Me.CHK_EquallySpace.Text = "Equally space                      number of supports (after the cantilver stage)"
        '
        'RB_SUP_EL2
        '
        Me.RB_SUP_EL2.Id = "5bdd68ba-e155-41a9-932e-aa9ceaa6364d"
        Me.RB_SUP_EL2.Location = New System.Drawing.Point(151, 44)
        Me.RB_SUP_EL2.Name = "RB_SUP_EL2"
        Me.RB_SUP_EL2.RadioGroupName = "ElevType"
        Me.RB_SUP_EL2.Size = New System.Drawing.Size(129, 16)
        Me.RB_SUP_EL2.TabIndex = 32
        Me.RB_SUP_EL2.Text = "Tabulated Elevations"
        Me.RB_SUP_EL2.WordWrap = True
        '
        'RB_SUP_EL1
        '
        Me.RB_SUP_EL1.Id = "581c2dbd-752f-4add-adaf-95a3a8ddd976"
        Me.RB_SUP_EL1.Location = New System.Drawing.Point(7, 44)
        Me.RB_SUP_EL1.Name = "RB_SUP_EL1"
        Me.RB_SUP_EL1.RadioGroupName = "ElevType"
        Me.RB_SUP_EL1.Size = New System.Drawing.Size(129, 16)
        Me.RB_SUP_EL1.TabIndex = 31
        Me.RB_SUP_EL1.Text = "Automatic Elevations"
        Me.RB_SUP_EL1.WordWrap = True
        '
        'Label12
        '
        Me.Label12.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label12.Id = "0041cd14-4d0e-4b6f-b36f-ec85ccbbe276"
        Me.Label12.Location = New System.Drawing.Point(0, 20)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(498, 16)
        Me.Label12.TabIndex = 30
        Me.Label12.Text = "construction stages for the new excavation."
        Me.Label12.TextAlignment = System.Drawing.ContentAlignment.TopCenter
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label9.Id = "426e65c2-667d-4f7a-b060-2318a7f7be1b"
        Me.Label9.Location = New System.Drawing.Point(0, 4)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(498, 16)
        Me.Label9.TabIndex = 29
        Me.Label9.Text = "From this menu you can select the options for creating the"
        Me.Label9.TextAlignment = System.Drawing.ContentAlignment.TopCenter
        '
        'TabPage5
        '
        Me.TabPage5.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.TabPage5.Controls.Add(Me.TXT_LQ_Triang)
        Me.TabPage5.Controls.Add(Me.TXT_LQ2)
        Me.TabPage5.Controls.Add(Me.TXT_LQ1)
        Me.TabPage5.Controls.Add(Me.TXT_Qtriang)
        Me.TabPage5.Controls.Add(Me.TXT_q2)
        Me.TabPage5.Controls.Add(Me.TXT_q1)
        Me.TabPage5.Controls.Add(Me.RB_Q_doNotUse)
        Me.TabPage5.Controls.Add(Me.RB_Q_triangular)
        Me.TabPage5.Controls.Add(Me.RB_Q_twoStep)
        Me.TabPage5.Controls.Add(Me.Label29)
        Me.TabPage5.Controls.Add(Me.LAB_L13)
        Me.TabPage5.Controls.Add(Me.LAB_Q3)
        Me.TabPage5.Controls.Add(Me.Label26)
        Me.TabPage5.Controls.Add(Me.LAB_L12)
        Me.TabPage5.Controls.Add(Me.LAB_Q2)
        Me.TabPage5.Controls.Add(Me.Label25)
        Me.TabPage5.Controls.Add(Me.LAB_L11)
        Me.TabPage5.Controls.Add(Me.LAB_Q1)
        Me.TabPage5.Controls.Add(Me.Label15)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(498, 357)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "6. Surcharges"
        '
        'TXT_LQ_Triang
        '
        Me.TXT_LQ_Triang.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_LQ_Triang.Id = "f8181e66-9e70-4280-920c-dd880df38021"
        Me.TXT_LQ_Triang.Location = New System.Drawing.Point(290, 149)
        Me.TXT_LQ_Triang.Name = "TXT_LQ_Triang"
        Me.TXT_LQ_Triang.Size = New System.Drawing.Size(48, 21)
        Me.TXT_LQ_Triang.TabIndex = 29
        Me.TXT_LQ_Triang.Text = "15"
        Me.TXT_LQ_Triang.TextEditorWidth = 42
        '
        'TXT_LQ2
        '
        Me.TXT_LQ2.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_LQ2.Id = "f8699d35-fa60-4433-b194-39d5b28bd0db"
        Me.TXT_LQ2.Location = New System.Drawing.Point(290, 101)
        Me.TXT_LQ2.Name = "TXT_LQ2"
        Me.TXT_LQ2.Size = New System.Drawing.Size(48, 21)
        Me.TXT_LQ2.TabIndex = 28
        Me.TXT_LQ2.Text = "10"
        Me.TXT_LQ2.TextEditorWidth = 42
        '
        'TXT_LQ1
        '
        Me.TXT_LQ1.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_LQ1.Id = "af622766-84a3-417a-a352-bcdb375f3c7f"
        Me.TXT_LQ1.Location = New System.Drawing.Point(290, 77)
        Me.TXT_LQ1.Name = "TXT_LQ1"
        Me.TXT_LQ1.Size = New System.Drawing.Size(48, 21)
        Me.TXT_LQ1.TabIndex = 27
        Me.TXT_LQ1.Text = "10"
        Me.TXT_LQ1.TextEditorWidth = 42
        '
        'TXT_Qtriang
        '
        Me.TXT_Qtriang.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Qtriang.Id = "6d1ae48f-88ee-42d2-a0a9-df4d0619b4c9"
        Me.TXT_Qtriang.Location = New System.Drawing.Point(186, 149)
        Me.TXT_Qtriang.Name = "TXT_Qtriang"
        Me.TXT_Qtriang.Size = New System.Drawing.Size(48, 21)
        Me.TXT_Qtriang.TabIndex = 26
        Me.TXT_Qtriang.Text = "0.300"
        Me.TXT_Qtriang.TextEditorWidth = 42
        '
        'TXT_q2
        '
        Me.TXT_q2.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_q2.Id = "053190d9-893e-470c-9a3f-0388b30f27f1"
        Me.TXT_q2.Location = New System.Drawing.Point(186, 101)
        Me.TXT_q2.Name = "TXT_q2"
        Me.TXT_q2.Size = New System.Drawing.Size(48, 21)
        Me.TXT_q2.TabIndex = 25
        Me.TXT_q2.Text = "0.100"
        Me.TXT_q2.TextEditorWidth = 42
        '
        'TXT_q1
        '
        Me.TXT_q1.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_q1.Id = "7f7c250d-5367-4907-903a-405a10991475"
        Me.TXT_q1.Location = New System.Drawing.Point(186, 77)
        Me.TXT_q1.Name = "TXT_q1"
        Me.TXT_q1.Size = New System.Drawing.Size(48, 21)
        Me.TXT_q1.TabIndex = 24
        Me.TXT_q1.Text = "0.240"
        Me.TXT_q1.TextEditorWidth = 42
        '
        'RB_Q_doNotUse
        '
        Me.RB_Q_doNotUse.Id = "01ec0108-a25b-41ee-b710-893ec970878f"
        Me.RB_Q_doNotUse.Location = New System.Drawing.Point(7, 221)
        Me.RB_Q_doNotUse.Name = "RB_Q_doNotUse"
        Me.RB_Q_doNotUse.RadioGroupName = "SurchType"
        Me.RB_Q_doNotUse.Size = New System.Drawing.Size(150, 16)
        Me.RB_Q_doNotUse.TabIndex = 23
        Me.RB_Q_doNotUse.Text = "Do not use a wall surcharge"
        '
        'RB_Q_triangular
        '
        Me.RB_Q_triangular.Checked = True
        Me.RB_Q_triangular.Id = "f0f8a8bc-1dc9-4702-941d-b28144a4d8e4"
        Me.RB_Q_triangular.Location = New System.Drawing.Point(7, 150)
        Me.RB_Q_triangular.Name = "RB_Q_triangular"
        Me.RB_Q_triangular.RadioGroupName = "SurchType"
        Me.RB_Q_triangular.Size = New System.Drawing.Size(150, 16)
        Me.RB_Q_triangular.TabIndex = 22
        Me.RB_Q_triangular.Text = "Use a triangular surcharge"
        '
        'RB_Q_twoStep
        '
        Me.RB_Q_twoStep.Id = "bf50643d-388b-4e5d-a49b-5ad041619aa8"
        Me.RB_Q_twoStep.Location = New System.Drawing.Point(7, 78)
        Me.RB_Q_twoStep.Name = "RB_Q_twoStep"
        Me.RB_Q_twoStep.RadioGroupName = "SurchType"
        Me.RB_Q_twoStep.Size = New System.Drawing.Size(166, 16)
        Me.RB_Q_twoStep.TabIndex = 21
        Me.RB_Q_twoStep.Text = "Use a two step wall surcharge "
        '
        'Label29
        '
        Me.Label29.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.Label29.Location = New System.Drawing.Point(258, 153)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(32, 13)
        Me.Label29.TabIndex = 20
        Me.Label29.Text = "for"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LAB_L13
        '
        Me.LAB_L13.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.LAB_L13.Location = New System.Drawing.Point(338, 153)
        Me.LAB_L13.Name = "LAB_L13"
        Me.LAB_L13.Size = New System.Drawing.Size(24, 13)
        Me.LAB_L13.TabIndex = 19
        Me.LAB_L13.Text = "ft"
        Me.LAB_L13.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LAB_Q3
        '
        Me.LAB_Q3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.LAB_Q3.Location = New System.Drawing.Point(234, 153)
        Me.LAB_Q3.Name = "LAB_Q3"
        Me.LAB_Q3.Size = New System.Drawing.Size(32, 13)
        Me.LAB_Q3.TabIndex = 18
        Me.LAB_Q3.Text = "ksf"
        Me.LAB_Q3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label26
        '
        Me.Label26.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.Label26.Location = New System.Drawing.Point(258, 105)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(32, 13)
        Me.Label26.TabIndex = 15
        Me.Label26.Text = "for"
        Me.Label26.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LAB_L12
        '
        Me.LAB_L12.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.LAB_L12.Location = New System.Drawing.Point(338, 105)
        Me.LAB_L12.Name = "LAB_L12"
        Me.LAB_L12.Size = New System.Drawing.Size(24, 13)
        Me.LAB_L12.TabIndex = 14
        Me.LAB_L12.Text = "ft"
        Me.LAB_L12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LAB_Q2
        '
        Me.LAB_Q2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.LAB_Q2.Location = New System.Drawing.Point(234, 105)
        Me.LAB_Q2.Name = "LAB_Q2"
        Me.LAB_Q2.Size = New System.Drawing.Size(32, 13)
        Me.LAB_Q2.TabIndex = 13
        Me.LAB_Q2.Text = "ksf"
        Me.LAB_Q2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label25
        '
        Me.Label25.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.Label25.Location = New System.Drawing.Point(258, 81)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(32, 13)
        Me.Label25.TabIndex = 10
        Me.Label25.Text = "for"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LAB_L11
        '
        Me.LAB_L11.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.LAB_L11.Location = New System.Drawing.Point(338, 81)
        Me.LAB_L11.Name = "LAB_L11"
        Me.LAB_L11.Size = New System.Drawing.Size(24, 13)
        Me.LAB_L11.TabIndex = 9
        Me.LAB_L11.Text = "ft"
        Me.LAB_L11.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'LAB_Q1
        '
        Me.LAB_Q1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.LAB_Q1.Location = New System.Drawing.Point(234, 81)
        Me.LAB_Q1.Name = "LAB_Q1"
        Me.LAB_Q1.Size = New System.Drawing.Size(32, 13)
        Me.LAB_Q1.TabIndex = 6
        Me.LAB_Q1.Text = "ksf"
        Me.LAB_Q1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label15
        '
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.Label15.Location = New System.Drawing.Point(7, 16)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(468, 48)
        Me.Label15.TabIndex = 1
        Me.Label15.Text = "Construction equipment or material stacking behind the excavation can cause additi" & _
    "onal loads on the support wall. Some typical surcharge loads used in practice are" & _
    " available below."
        '
        'TabPage7
        '
        Me.TabPage7.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.TabPage7.Controls.Add(Me.EfgGroupBox3)
        Me.TabPage7.Controls.Add(Me.EfgGroupBox4)
        Me.TabPage7.Location = New System.Drawing.Point(4, 22)
        Me.TabPage7.Name = "TabPage7"
        Me.TabPage7.Size = New System.Drawing.Size(498, 357)
        Me.TabPage7.TabIndex = 6
        Me.TabPage7.Text = "7. Codes"
        '
        'EfgGroupBox3
        '
        Me.EfgGroupBox3.Controls.Add(Me.CHK_LinkDesignSection)
        Me.EfgGroupBox3.Controls.Add(Me.CHK_CreateBaseCase)
        Me.EfgGroupBox3.Controls.Add(Me.CBX_SoilCodeCase)
        Me.EfgGroupBox3.Controls.Add(Me.CBX_SoilCode)
        Me.EfgGroupBox3.Controls.Add(Me.LAB_SoilCase)
        Me.EfgGroupBox3.Controls.Add(Me.RB_Code_OneCase)
        Me.EfgGroupBox3.Controls.Add(Me.RB_Code_AllinOne)
        Me.EfgGroupBox3.Controls.Add(Me.RB_Code_ALLinDS)
        Me.EfgGroupBox3.Controls.Add(Me.Label31)
        Me.EfgGroupBox3.Controls.Add(Me.RB_Code_No)
        Me.EfgGroupBox3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.EfgGroupBox3.Location = New System.Drawing.Point(6, 125)
        Me.EfgGroupBox3.Name = "EfgGroupBox3"
        Me.EfgGroupBox3.Size = New System.Drawing.Size(486, 210)
        Me.EfgGroupBox3.TabIndex = 4
        Me.EfgGroupBox3.TabStop = False
        Me.EfgGroupBox3.Text = "2. Geotechnical Codes (Eurocode , etc)"
        '
        'CHK_LinkDesignSection
        '
        Me.CHK_LinkDesignSection.Checked = True
        Me.CHK_LinkDesignSection.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CHK_LinkDesignSection.Enabled = False
        Me.CHK_LinkDesignSection.Id = "32afb207-ca5d-444c-8c82-61c35076b8ee"
        Me.CHK_LinkDesignSection.Location = New System.Drawing.Point(7, 164)
        Me.CHK_LinkDesignSection.Name = "CHK_LinkDesignSection"
        Me.CHK_LinkDesignSection.Size = New System.Drawing.Size(421, 16)
        Me.CHK_LinkDesignSection.TabIndex = 8
        Me.CHK_LinkDesignSection.Text = "Link Model in Design Sections to Base Design Section"
        '
        'CHK_CreateBaseCase
        '
        Me.CHK_CreateBaseCase.Checked = True
        Me.CHK_CreateBaseCase.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CHK_CreateBaseCase.Id = "0e205da3-12d0-4ab8-a1c9-9c97288766b1"
        Me.CHK_CreateBaseCase.Location = New System.Drawing.Point(7, 139)
        Me.CHK_CreateBaseCase.Name = "CHK_CreateBaseCase"
        Me.CHK_CreateBaseCase.Size = New System.Drawing.Size(421, 16)
        Me.CHK_CreateBaseCase.TabIndex = 7
        Me.CHK_CreateBaseCase.Text = "Create Base Design Section with Service Case"
        Me.CHK_CreateBaseCase.Visible = False
        '
        'CBX_SoilCodeCase
        '
        Me.CBX_SoilCodeCase.Location = New System.Drawing.Point(131, 110)
        Me.CBX_SoilCodeCase.Name = "CBX_SoilCodeCase"
        Me.CBX_SoilCodeCase.Size = New System.Drawing.Size(194, 21)
        Me.CBX_SoilCodeCase.TabIndex = 6
        Me.CBX_SoilCodeCase.Visible = False
        '
        'CBX_SoilCode
        '
        Me.CBX_SoilCode.Enabled = False
        Me.CBX_SoilCode.Location = New System.Drawing.Point(131, 74)
        Me.CBX_SoilCode.Name = "CBX_SoilCode"
        Me.CBX_SoilCode.Size = New System.Drawing.Size(263, 21)
        Me.CBX_SoilCode.TabIndex = 4
        '
        'LAB_SoilCase
        '
        Me.LAB_SoilCase.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.LAB_SoilCase.Location = New System.Drawing.Point(36, 110)
        Me.LAB_SoilCase.Name = "LAB_SoilCase"
        Me.LAB_SoilCase.Size = New System.Drawing.Size(89, 19)
        Me.LAB_SoilCase.TabIndex = 6
        Me.LAB_SoilCase.Text = "Load Case"
        Me.LAB_SoilCase.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.LAB_SoilCase.Visible = False
        '
        'RB_Code_OneCase
        '
        Me.RB_Code_OneCase.Id = "9aab4f2f-00df-4162-8731-ef21babda85d"
        Me.RB_Code_OneCase.Location = New System.Drawing.Point(176, 36)
        Me.RB_Code_OneCase.Name = "RB_Code_OneCase"
        Me.RB_Code_OneCase.RadioGroupName = "CodeCase"
        Me.RB_Code_OneCase.Size = New System.Drawing.Size(133, 26)
        Me.RB_Code_OneCase.TabIndex = 3
        Me.RB_Code_OneCase.Text = "Analyze only one Code Case"
        Me.RB_Code_OneCase.WordWrap = True
        '
        'RB_Code_AllinOne
        '
        Me.RB_Code_AllinOne.Id = "3fa62fab-7756-4d64-9fc7-8ef30d5fd607"
        Me.RB_Code_AllinOne.Location = New System.Drawing.Point(321, 36)
        Me.RB_Code_AllinOne.Name = "RB_Code_AllinOne"
        Me.RB_Code_AllinOne.RadioGroupName = "CodeCase"
        Me.RB_Code_AllinOne.Size = New System.Drawing.Size(151, 26)
        Me.RB_Code_AllinOne.TabIndex = 2
        Me.RB_Code_AllinOne.Text = "Analyze all Code Cases in one Design Section"
        Me.RB_Code_AllinOne.Visible = False
        Me.RB_Code_AllinOne.WordWrap = True
        '
        'RB_Code_ALLinDS
        '
        Me.RB_Code_ALLinDS.Id = "12663132-09da-45a9-9df2-29eba71ea460"
        Me.RB_Code_ALLinDS.Location = New System.Drawing.Point(7, 36)
        Me.RB_Code_ALLinDS.Name = "RB_Code_ALLinDS"
        Me.RB_Code_ALLinDS.RadioGroupName = "CodeCase"
        Me.RB_Code_ALLinDS.Size = New System.Drawing.Size(154, 26)
        Me.RB_Code_ALLinDS.TabIndex = 1
        Me.RB_Code_ALLinDS.Text = "Analyze all Code Cases in Separate Design Sections"
        Me.RB_Code_ALLinDS.WordWrap = True
        '
        'Label31
        '
        Me.Label31.Font = New System.Drawing.Font("Verdana", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label31.Location = New System.Drawing.Point(36, 74)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(89, 19)
        Me.Label31.TabIndex = 5
        Me.Label31.Text = "Design Code"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'RB_Code_No
        '
        Me.RB_Code_No.Checked = True
        Me.RB_Code_No.Id = "7090e662-6d2f-476c-a747-7fef66bbe0d3"
        Me.RB_Code_No.Location = New System.Drawing.Point(7, 16)
        Me.RB_Code_No.Name = "RB_Code_No"
        Me.RB_Code_No.RadioGroupName = "CodeCase"
        Me.RB_Code_No.Size = New System.Drawing.Size(118, 16)
        Me.RB_Code_No.TabIndex = 0
        Me.RB_Code_No.Text = "Do not use a Code"
        '
        'EfgGroupBox4
        '
        Me.EfgGroupBox4.Controls.Add(Me.RB_STR_Italian_08)
        Me.EfgGroupBox4.Controls.Add(Me.RB_STR_LRFD)
        Me.EfgGroupBox4.Controls.Add(Me.RB_STR_ASD)
        Me.EfgGroupBox4.Controls.Add(Me.RB_STR_Eurocode_2007)
        Me.EfgGroupBox4.Controls.Add(Me.RB_STR_KeepCurrentSettings)
        Me.EfgGroupBox4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.EfgGroupBox4.Location = New System.Drawing.Point(6, 3)
        Me.EfgGroupBox4.Name = "EfgGroupBox4"
        Me.EfgGroupBox4.Size = New System.Drawing.Size(486, 116)
        Me.EfgGroupBox4.TabIndex = 3
        Me.EfgGroupBox4.TabStop = False
        Me.EfgGroupBox4.Text = "1. Structural Codes"
        '
        'RB_STR_Italian_08
        '
        Me.RB_STR_Italian_08.Id = "61f75768-4b96-4162-90f4-15aba33e542a"
        Me.RB_STR_Italian_08.Location = New System.Drawing.Point(7, 87)
        Me.RB_STR_Italian_08.Name = "RB_STR_Italian_08"
        Me.RB_STR_Italian_08.RadioGroupName = "CodeType"
        Me.RB_STR_Italian_08.Size = New System.Drawing.Size(220, 26)
        Me.RB_STR_Italian_08.TabIndex = 4
        Me.RB_STR_Italian_08.Text = "Italian Codes (EUR.) 2008"
        Me.RB_STR_Italian_08.WordWrap = True
        '
        'RB_STR_LRFD
        '
        Me.RB_STR_LRFD.Id = "d550f3ca-8b56-4099-83e4-b20cd690ec8d"
        Me.RB_STR_LRFD.Location = New System.Drawing.Point(252, 53)
        Me.RB_STR_LRFD.Name = "RB_STR_LRFD"
        Me.RB_STR_LRFD.RadioGroupName = "CodeType"
        Me.RB_STR_LRFD.Size = New System.Drawing.Size(220, 26)
        Me.RB_STR_LRFD.TabIndex = 3
        Me.RB_STR_LRFD.Text = "Use USA LRFD Stress Design for Steel (ACI for concrete)"
        Me.RB_STR_LRFD.WordWrap = True
        '
        'RB_STR_ASD
        '
        Me.RB_STR_ASD.Id = "0eb6b930-e13b-42a0-bc5e-fec85b7a21ca"
        Me.RB_STR_ASD.Location = New System.Drawing.Point(252, 20)
        Me.RB_STR_ASD.Name = "RB_STR_ASD"
        Me.RB_STR_ASD.RadioGroupName = "CodeType"
        Me.RB_STR_ASD.Size = New System.Drawing.Size(220, 26)
        Me.RB_STR_ASD.TabIndex = 2
        Me.RB_STR_ASD.Text = "Use US Allowable Stress Design for Steel (ACI for concrete)"
        Me.RB_STR_ASD.WordWrap = True
        '
        'RB_STR_Eurocode_2007
        '
        Me.RB_STR_Eurocode_2007.Id = "e79c2eb9-4e79-46a4-ba84-f76f2e2027a3"
        Me.RB_STR_Eurocode_2007.Location = New System.Drawing.Point(7, 53)
        Me.RB_STR_Eurocode_2007.Name = "RB_STR_Eurocode_2007"
        Me.RB_STR_Eurocode_2007.RadioGroupName = "CodeType"
        Me.RB_STR_Eurocode_2007.Size = New System.Drawing.Size(220, 26)
        Me.RB_STR_Eurocode_2007.TabIndex = 1
        Me.RB_STR_Eurocode_2007.Text = "Use Eurocodes 2,3, 2007"
        Me.RB_STR_Eurocode_2007.WordWrap = True
        '
        'RB_STR_KeepCurrentSettings
        '
        Me.RB_STR_KeepCurrentSettings.Checked = True
        Me.RB_STR_KeepCurrentSettings.Id = "7b277221-a58f-41c5-a808-082b7286d857"
        Me.RB_STR_KeepCurrentSettings.Location = New System.Drawing.Point(7, 20)
        Me.RB_STR_KeepCurrentSettings.Name = "RB_STR_KeepCurrentSettings"
        Me.RB_STR_KeepCurrentSettings.RadioGroupName = "CodeType"
        Me.RB_STR_KeepCurrentSettings.Size = New System.Drawing.Size(220, 26)
        Me.RB_STR_KeepCurrentSettings.TabIndex = 0
        Me.RB_STR_KeepCurrentSettings.Text = "Keep current structrural code settings"
        Me.RB_STR_KeepCurrentSettings.WordWrap = True
        '
        'ImageList111
        '
        Me.ImageList111.ImageStream = CType(resources.GetObject("ImageList111.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList111.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList111.Images.SetKeyName(0, "")
        Me.ImageList111.Images.SetKeyName(1, "")
        Me.ImageList111.Images.SetKeyName(2, "")
        Me.ImageList111.Images.SetKeyName(3, "")
        Me.ImageList111.Images.SetKeyName(4, "")
        Me.ImageList111.Images.SetKeyName(5, "")
        Me.ImageList111.Images.SetKeyName(6, "")
        '
        'ImageList_Structures2
        '
        Me.ImageList_Structures2.ImageStream = CType(resources.GetObject("ImageList_Structures2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList_Structures2.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList_Structures2.Images.SetKeyName(0, "")
        Me.ImageList_Structures2.Images.SetKeyName(1, "")
        Me.ImageList_Structures2.Images.SetKeyName(2, "")
        Me.ImageList_Structures2.Images.SetKeyName(3, "")
        Me.ImageList_Structures2.Images.SetKeyName(4, "")
        Me.ImageList_Structures2.Images.SetKeyName(5, "")
        Me.ImageList_Structures2.Images.SetKeyName(6, "")
        Me.ImageList_Structures2.Images.SetKeyName(7, "")
        Me.ImageList_Structures2.Images.SetKeyName(8, "")
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'IMGL_TB_Bench
        '
        Me.IMGL_TB_Bench.ImageStream = CType(resources.GetObject("IMGL_TB_Bench.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.IMGL_TB_Bench.TransparentColor = System.Drawing.Color.Transparent
        Me.IMGL_TB_Bench.Images.SetKeyName(0, "Tieback_Wiz.jpg")
        Me.IMGL_TB_Bench.Images.SetKeyName(1, "")
        '
        'FormFrameSkinner1
        '
        Me.FormFrameSkinner1.AllowGlass = False
        Me.FormFrameSkinner1.Form = Me
        '
        'BTN_Previous
        '
        Me.BTN_Previous.Id = "a3a149c2-340b-4826-b449-77ebe3dfe7f0"
        Me.BTN_Previous.Location = New System.Drawing.Point(340, 386)
        Me.BTN_Previous.Name = "BTN_Previous"
        Me.BTN_Previous.Size = New System.Drawing.Size(75, 23)
        Me.BTN_Previous.TabIndex = 3
        Me.BTN_Previous.Text = "Previous"
        Me.BTN_Previous.Visible = False
        '
        'BTN_Next
        '
        Me.BTN_Next.Id = "678ba83b-a96c-45d1-8d3c-daef8990eed2"
        Me.BTN_Next.Location = New System.Drawing.Point(421, 386)
        Me.BTN_Next.Name = "BTN_Next"
        Me.BTN_Next.Size = New System.Drawing.Size(75, 23)
        Me.BTN_Next.TabIndex = 4
        Me.BTN_Next.Text = "Next"
        '
        'PAN_hNextStage
        '
        Me.PAN_hNextStage.Controls.Add(Me.Label18)
        Me.PAN_hNextStage.Controls.Add(Me.Label17)
        Me.PAN_hNextStage.Controls.Add(Me.TXT_h)
        Me.PAN_hNextStage.Controls.Add(Me.LAB_L9)
        Me.PAN_hNextStage.Location = New System.Drawing.Point(6, 123)
        Me.PAN_hNextStage.Name = "PAN_hNextStage"
        Me.PAN_hNextStage.Size = New System.Drawing.Size(477, 35)
        Me.PAN_hNextStage.TabIndex = 23
        Me.PAN_hNextStage.Visible = False
        '
        'FRM_Wizard
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(500, 412)
        Me.Controls.Add(Me.BTN_Next)
        Me.Controls.Add(Me.BTN_Previous)
        Me.Controls.Add(Me.TBC_Wizard)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_Wizard"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "DEEP Wizard"
        Me.TBC_Wizard.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage1.PerformLayout()
        Me.EfgGroupBox5.ResumeLayout(False)
        Me.EfgGroupBox5.PerformLayout()
        Me.EfgGroupBox6.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage2.ResumeLayout(False)
        Me.EfgGroupBox1.ResumeLayout(False)
        Me.EfgGroupBox1.PerformLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        Me.EfgGroupBox2.ResumeLayout(False)
        Me.TabPage6.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox6.PerformLayout()
        CType(Me.PBX_WallType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GRB_WallSections.ResumeLayout(False)
        Me.GRB_WallSections.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.GRB_ClassicalMethods.ResumeLayout(False)
        Me.GRB_6.ResumeLayout(False)
        Me.GRB_6.PerformLayout()
        CType(Me.PBX_Tie_Setback, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GRB_5.ResumeLayout(False)
        Me.GRB_5.PerformLayout()
        Me.GRB_2.ResumeLayout(False)
        Me.PAN_Springs.ResumeLayout(False)
        Me.PAN_Springs.PerformLayout()
        Me.PAN_Tiebacks.ResumeLayout(False)
        Me.PAN_Tiebacks.PerformLayout()
        Me.GRB_1.ResumeLayout(False)
        CType(Me.PBX_Supports, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.EFG_SUP2.ResumeLayout(False)
        Me.EFG_SUP2.PerformLayout()
        CType(Me.DGR, System.ComponentModel.ISupportInitialize).EndInit()
        Me.EFG_SUP1.ResumeLayout(False)
        Me.EFG_SUP1.PerformLayout()
        Me.TabPage5.ResumeLayout(False)
        Me.TabPage5.PerformLayout()
        Me.TabPage7.ResumeLayout(False)
        Me.EfgGroupBox3.ResumeLayout(False)
        Me.EfgGroupBox4.ResumeLayout(False)
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.PAN_hNextStage.ResumeLayout(False)
        Me.PAN_hNextStage.PerformLayout()
        Me.ResumeLayout(False)

    End Sub

End Class
