Partial Class FRM_Calculations
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_Calculations))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.Tab_Method = New System.Windows.Forms.TabPage()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.BTN_MultipleCodes = New System.Windows.Forms.Button()
        Me.CHK_UseMultipleCodes = New System.Windows.Forms.CheckBox()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.CBX_SoilCodeCase = New System.Windows.Forms.ComboBox()
        Me.CBX_SoilCode = New System.Windows.Forms.ComboBox()
        Me.CHK_UseSoilCode = New System.Windows.Forms.CheckBox()
        Me.CHK_SoilSpring = New System.Windows.Forms.CheckBox()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.RB_Undrain_2 = New System.Windows.Forms.RadioButton()
        Me.RB_Undrain_1 = New System.Windows.Forms.RadioButton()
        Me.RB_Undrain_0 = New System.Windows.Forms.RadioButton()
        Me.GRB_Resist = New System.Windows.Forms.GroupBox()
        Me.CHK_Resist_Caquot = New System.Windows.Forms.CheckBox()
        Me.TXT_KpDIV = New System.Windows.Forms.TextBox()
        Me.RB_KpDIV = New System.Windows.Forms.RadioButton()
        Me.CHK_UseWallFRP = New System.Windows.Forms.CheckBox()
        Me.TXT_KoPass = New System.Windows.Forms.TextBox()
        Me.RB_KoPassCustom = New System.Windows.Forms.RadioButton()
        Me.RB_KoPass = New System.Windows.Forms.RadioButton()
        Me.RB_Passive = New System.Windows.Forms.RadioButton()
        Me.GRB_Drive = New System.Windows.Forms.GroupBox()
        Me.RB_FHWA = New System.Windows.Forms.RadioButton()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.CHK_DR_KaBelowSub = New System.Windows.Forms.CheckBox()
        Me.CHK_DR_ZeroBelowSub = New System.Windows.Forms.CheckBox()
        Me.BTN_DR_UserDefine = New System.Windows.Forms.Button()
        Me.RB_DR_User = New System.Windows.Forms.RadioButton()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.LAB_P1 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.TXT_Drive_TwoStep_RM2 = New System.Windows.Forms.TextBox()
        Me.TXT_Drive_TwoStep_RM1 = New System.Windows.Forms.TextBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.RB_Drive_TwoStep = New System.Windows.Forms.RadioButton()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.TXT_HtriangBot = New System.Windows.Forms.TextBox()
        Me.CHK_UseWallFRA = New System.Windows.Forms.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TXT_HtriangKa = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TXT_KaTrapezoid = New System.Windows.Forms.TextBox()
        Me.RB_Ka_Trapezoid = New System.Windows.Forms.RadioButton()
        Me.RB_Peck = New System.Windows.Forms.RadioButton()
        Me.RB_AtRestDrive = New System.Windows.Forms.RadioButton()
        Me.RB_ActiveDrive = New System.Windows.Forms.RadioButton()
        Me.TXT_mClays = New System.Windows.Forms.TextBox()
        Me.RB_FE = New System.Windows.Forms.RadioButton()
        Me.RB_Conventional = New System.Windows.Forms.CheckBox()
        Me.Tab_Cantilever = New System.Windows.Forms.TabPage()
        Me.GRB_Cantilever = New System.Windows.Forms.GroupBox()
        Me.RB_FixedEarth = New System.Windows.Forms.RadioButton()
        Me.RB_FreeEarth = New System.Windows.Forms.RadioButton()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Tab_MultiSupport = New System.Windows.Forms.TabPage()
        Me.GroupBox5 = New System.Windows.Forms.GroupBox()
        Me.CHK_Redesign_Supports = New System.Windows.Forms.CheckBox()
        Me.GRB_Supports = New System.Windows.Forms.GroupBox()
        Me.CHK_Distribute_SP_Force = New System.Windows.Forms.CheckBox()
        Me.CHK_PreviousDX = New System.Windows.Forms.CheckBox()
        Me.RB_AutoSupports = New System.Windows.Forms.RadioButton()
        Me.RB_FixedSupports = New System.Windows.Forms.RadioButton()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Tab_Slope = New System.Windows.Forms.TabPage()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.TXT_FS_Slope = New System.Windows.Forms.Label()
        Me.CHK_AnalyzeSlope = New System.Windows.Forms.CheckBox()
        Me.Tab_Various = New System.Windows.Forms.TabPage()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.CHK_FS_Embed = New System.Windows.Forms.CheckBox()
        Me.LAB_L3 = New System.Windows.Forms.Label()
        Me.TXT_RED_Toe_DL = New System.Windows.Forms.TextBox()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.TXT_RED_Toe_FS = New System.Windows.Forms.TextBox()
        Me.CHK_RED_ToeFS = New System.Windows.Forms.CheckBox()
        Me.PBX_FS_PAS = New System.Windows.Forms.PictureBox()
        Me.PBX_FS_ROT = New System.Windows.Forms.PictureBox()
        Me.CHK_FS_PAS = New System.Windows.Forms.CheckBox()
        Me.CHK_FS_ROT = New System.Windows.Forms.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.TXT_HasFailed = New System.Windows.Forms.Label()
        Me.TXT_FS1_EL = New System.Windows.Forms.Label()
        Me.LAB_L2 = New System.Windows.Forms.Label()
        Me.LAB_L1 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TXT_FS1_D = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TXT_FStoe = New System.Windows.Forms.Label()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.Label43 = New System.Windows.Forms.Label()
        Me.TXT_STRIP_BETA = New System.Windows.Forms.TextBox()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.CHK_STRIP_Paratie = New System.Windows.Forms.CheckBox()
        Me.GroupBox6 = New System.Windows.Forms.GroupBox()
        Me.CHK_Redesign_Wall = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.TXT_FSwall = New System.Windows.Forms.TextBox()
        Me.CHK_UseWallFS = New System.Windows.Forms.CheckBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.CHK_WallAxial = New System.Windows.Forms.CheckBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.TXT_EQ_Ru = New System.Windows.Forms.TextBox()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.RB_EQ_Impervious = New System.Windows.Forms.RadioButton()
        Me.RB_EQ_Pervious = New System.Windows.Forms.RadioButton()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label34 = New System.Windows.Forms.Label()
        Me.TXT_EQ_Pbot = New System.Windows.Forms.TextBox()
        Me.TXT_EQ_Zbot = New System.Windows.Forms.TextBox()
        Me.TXT_EQ_Ptop = New System.Windows.Forms.TextBox()
        Me.TXT_EQ_Ztop = New System.Windows.Forms.TextBox()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.Label37 = New System.Windows.Forms.Label()
        Me.GRP_Seismic_2 = New System.Windows.Forms.GroupBox()
        Me.RB_EQ3 = New System.Windows.Forms.RadioButton()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.TXT_EQ_B = New System.Windows.Forms.TextBox()
        Me.RB_EQ_0 = New System.Windows.Forms.RadioButton()
        Me.LST_EQ_BldgCode = New System.Windows.Forms.ListBox()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.RB_EQ_2 = New System.Windows.Forms.RadioButton()
        Me.RB_EQ_1 = New System.Windows.Forms.RadioButton()
        Me.CHK_UseSeismic = New System.Windows.Forms.CheckBox()
        Me.GRB_Seismic_1 = New System.Windows.Forms.GroupBox()
        Me.CHK_EQ_Hexc = New System.Windows.Forms.CheckBox()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TXT_ay = New System.Windows.Forms.TextBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.TXT_ax = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.CHK_UseSlopeFSbasal = New System.Windows.Forms.CheckBox()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.TXT_SETTL_iFP = New System.Windows.Forms.TextBox()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.TXT_SETTL_DcminF = New System.Windows.Forms.TextBox()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.TXT_SETTL_nD = New System.Windows.Forms.TextBox()
        Me.CHK_SETTL_SpringClough = New System.Windows.Forms.CheckBox()
        Me.TXT_SETTL_DsF = New System.Windows.Forms.TextBox()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.CHK_SETTL_Calc = New System.Windows.Forms.CheckBox()
        Me.CHK_CloughFactors = New System.Windows.Forms.CheckBox()
        Me.CHK_EstClough = New System.Windows.Forms.CheckBox()
        Me.CHK_EstBasalFS = New System.Windows.Forms.CheckBox()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.GroupBox14 = New System.Windows.Forms.GroupBox()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.TXT_mElastic = New System.Windows.Forms.TextBox()
        Me.CHK_ControlESP = New System.Windows.Forms.CheckBox()
        Me.GroupBox13 = New System.Windows.Forms.GroupBox()
        Me.TXT_STAT_nIter = New System.Windows.Forms.TextBox()
        Me.CHK_Stat = New System.Windows.Forms.CheckBox()
        Me.Label45 = New System.Windows.Forms.Label()
        Me.CHK_STAT_AutoSTRConfidence = New System.Windows.Forms.CheckBox()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.TXT_Confidence = New System.Windows.Forms.TextBox()
        Me.CHK_EstimateCosts = New System.Windows.Forms.CheckBox()
        Me.GRB_3 = New System.Windows.Forms.GroupBox()
        Me.RB_PrestALL = New System.Windows.Forms.RadioButton()
        Me.TXT_Pr2 = New System.Windows.Forms.TextBox()
        Me.TXT_Pr1 = New System.Windows.Forms.TextBox()
        Me.RB_PrestThisStage = New System.Windows.Forms.RadioButton()
        Me.RB_PrestFromTo = New System.Windows.Forms.RadioButton()
        Me.BTNCancel = New System.Windows.Forms.Button()
        Me.BTNOk = New System.Windows.Forms.Button()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TabControl1.SuspendLayout()
        Me.Tab_Method.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox8.SuspendLayout()
        Me.GRB_Resist.SuspendLayout()
        Me.GRB_Drive.SuspendLayout()
        Me.Tab_Cantilever.SuspendLayout()
        Me.GRB_Cantilever.SuspendLayout()
        Me.Tab_MultiSupport.SuspendLayout()
        Me.GroupBox5.SuspendLayout()
        Me.GRB_Supports.SuspendLayout()
        Me.Tab_Slope.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.Tab_Various.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        CType(Me.PBX_FS_PAS, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PBX_FS_ROT, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.GroupBox6.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.GRP_Seismic_2.SuspendLayout()
        Me.GRB_Seismic_1.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.GroupBox10.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox14.SuspendLayout()
        Me.GroupBox13.SuspendLayout()
        Me.GRB_3.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.Tab_Method)
        Me.TabControl1.Controls.Add(Me.Tab_Cantilever)
        Me.TabControl1.Controls.Add(Me.Tab_MultiSupport)
        Me.TabControl1.Controls.Add(Me.Tab_Slope)
        Me.TabControl1.Controls.Add(Me.Tab_Various)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Multiline = True
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(328, 443)
        Me.TabControl1.TabIndex = 0
        '
        'Tab_Method
        '
        Me.Tab_Method.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Tab_Method.Controls.Add(Me.GroupBox9)
        Me.Tab_Method.Controls.Add(Me.CHK_SoilSpring)
        Me.Tab_Method.Controls.Add(Me.GroupBox8)
        Me.Tab_Method.Controls.Add(Me.GRB_Resist)
        Me.Tab_Method.Controls.Add(Me.GRB_Drive)
        Me.Tab_Method.Controls.Add(Me.RB_FE)
        Me.Tab_Method.Controls.Add(Me.RB_Conventional)
        Me.Tab_Method.Location = New System.Drawing.Point(4, 40)
        Me.Tab_Method.Name = "Tab_Method"
        Me.Tab_Method.Size = New System.Drawing.Size(320, 399)
        Me.Tab_Method.TabIndex = 0
        Me.Tab_Method.Text = "1. Analysis"
        '
        'GroupBox9
        '
        Me.GroupBox9.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.GroupBox9.Controls.Add(Me.BTN_MultipleCodes)
        Me.GroupBox9.Controls.Add(Me.CHK_UseMultipleCodes)
        Me.GroupBox9.Controls.Add(Me.Label24)
        Me.GroupBox9.Controls.Add(Me.Label23)
        Me.GroupBox9.Controls.Add(Me.CBX_SoilCodeCase)
        Me.GroupBox9.Controls.Add(Me.CBX_SoilCode)
        Me.GroupBox9.Controls.Add(Me.CHK_UseSoilCode)
        Me.GroupBox9.Location = New System.Drawing.Point(9, 293)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(307, 102)
        Me.GroupBox9.TabIndex = 7
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Design Codes for Soil Strength"
        '
        'BTN_MultipleCodes
        '
        Me.BTN_MultipleCodes.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BTN_MultipleCodes.Enabled = False
        Me.BTN_MultipleCodes.ForeColor = System.Drawing.Color.Yellow
        Me.BTN_MultipleCodes.Location = New System.Drawing.Point(182, 78)
        Me.BTN_MultipleCodes.Name = "BTN_MultipleCodes"
        Me.BTN_MultipleCodes.Size = New System.Drawing.Size(114, 20)
        Me.BTN_MultipleCodes.TabIndex = 22
        Me.BTN_MultipleCodes.Text = "Define Codes"
        Me.BTN_MultipleCodes.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.BTN_MultipleCodes.UseVisualStyleBackColor = False
        '
        'CHK_UseMultipleCodes
        '
        Me.CHK_UseMultipleCodes.AutoSize = True
        Me.CHK_UseMultipleCodes.Location = New System.Drawing.Point(6, 78)
        Me.CHK_UseMultipleCodes.Name = "CHK_UseMultipleCodes"
        Me.CHK_UseMultipleCodes.Size = New System.Drawing.Size(170, 17)
        Me.CHK_UseMultipleCodes.TabIndex = 5
        Me.CHK_UseMultipleCodes.Text = "Use Multiple Codes (all stages)"
        Me.ToolTip1.SetToolTip(Me.CHK_UseMultipleCodes, "Select to use multiple strength design codes. To use select the define")
        Me.CHK_UseMultipleCodes.UseVisualStyleBackColor = True
        '
        'Label24
        '
        Me.Label24.Location = New System.Drawing.Point(9, 56)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(89, 19)
        Me.Label24.TabIndex = 4
        Me.Label24.Text = "Load Case"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label23
        '
        Me.Label23.Location = New System.Drawing.Point(9, 31)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(89, 19)
        Me.Label23.TabIndex = 3
        Me.Label23.Text = "Design Code"
        Me.Label23.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CBX_SoilCodeCase
        '
        Me.CBX_SoilCodeCase.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBX_SoilCodeCase.Location = New System.Drawing.Point(98, 55)
        Me.CBX_SoilCodeCase.Name = "CBX_SoilCodeCase"
        Me.CBX_SoilCodeCase.Size = New System.Drawing.Size(200, 21)
        Me.CBX_SoilCodeCase.TabIndex = 2
        '
        'CBX_SoilCode
        '
        Me.CBX_SoilCode.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBX_SoilCode.Location = New System.Drawing.Point(98, 30)
        Me.CBX_SoilCode.Name = "CBX_SoilCode"
        Me.CBX_SoilCode.Size = New System.Drawing.Size(200, 21)
        Me.CBX_SoilCode.TabIndex = 1
        '
        'CHK_UseSoilCode
        '
        Me.CHK_UseSoilCode.AutoSize = True
        Me.CHK_UseSoilCode.Location = New System.Drawing.Point(7, 13)
        Me.CHK_UseSoilCode.Name = "CHK_UseSoilCode"
        Me.CHK_UseSoilCode.Size = New System.Drawing.Size(278, 17)
        Me.CHK_UseSoilCode.TabIndex = 0
        Me.CHK_UseSoilCode.Text = "Use a design code for this stage (factors soil strength)"
        Me.CHK_UseSoilCode.UseVisualStyleBackColor = True
        '
        'CHK_SoilSpring
        '
        Me.CHK_SoilSpring.Location = New System.Drawing.Point(103, -2)
        Me.CHK_SoilSpring.Name = "CHK_SoilSpring"
        Me.CHK_SoilSpring.Size = New System.Drawing.Size(102, 30)
        Me.CHK_SoilSpring.TabIndex = 6
        Me.CHK_SoilSpring.Text = "Soil Spring Analysis"
        Me.CHK_SoilSpring.UseVisualStyleBackColor = True
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.RB_Undrain_2)
        Me.GroupBox8.Controls.Add(Me.RB_Undrain_1)
        Me.GroupBox8.Controls.Add(Me.RB_Undrain_0)
        Me.GroupBox8.Location = New System.Drawing.Point(8, 254)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(309, 40)
        Me.GroupBox8.TabIndex = 5
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Drained - Undrained Analyses Options for Clay layers"
        '
        'RB_Undrain_2
        '
        Me.RB_Undrain_2.AutoSize = True
        Me.RB_Undrain_2.Location = New System.Drawing.Point(176, 16)
        Me.RB_Undrain_2.Name = "RB_Undrain_2"
        Me.RB_Undrain_2.Size = New System.Drawing.Size(125, 17)
        Me.RB_Undrain_2.TabIndex = 2
        Me.RB_Undrain_2.TabStop = True
        Me.RB_Undrain_2.Text = "Only Undrained clays"
        Me.RB_Undrain_2.UseVisualStyleBackColor = True
        '
        'RB_Undrain_1
        '
        Me.RB_Undrain_1.AutoSize = True
        Me.RB_Undrain_1.Location = New System.Drawing.Point(84, 17)
        Me.RB_Undrain_1.Name = "RB_Undrain_1"
        Me.RB_Undrain_1.Size = New System.Drawing.Size(86, 17)
        Me.RB_Undrain_1.TabIndex = 1
        Me.RB_Undrain_1.TabStop = True
        Me.RB_Undrain_1.Text = "All undrained"
        Me.RB_Undrain_1.UseVisualStyleBackColor = True
        '
        'RB_Undrain_0
        '
        Me.RB_Undrain_0.AutoSize = True
        Me.RB_Undrain_0.Location = New System.Drawing.Point(8, 16)
        Me.RB_Undrain_0.Name = "RB_Undrain_0"
        Me.RB_Undrain_0.Size = New System.Drawing.Size(74, 17)
        Me.RB_Undrain_0.TabIndex = 0
        Me.RB_Undrain_0.TabStop = True
        Me.RB_Undrain_0.Text = "All drained"
        Me.RB_Undrain_0.UseVisualStyleBackColor = True
        '
        'GRB_Resist
        '
        Me.GRB_Resist.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.GRB_Resist.Controls.Add(Me.CHK_Resist_Caquot)
        Me.GRB_Resist.Controls.Add(Me.TXT_KpDIV)
        Me.GRB_Resist.Controls.Add(Me.RB_KpDIV)
        Me.GRB_Resist.Controls.Add(Me.CHK_UseWallFRP)
        Me.GRB_Resist.Controls.Add(Me.TXT_KoPass)
        Me.GRB_Resist.Controls.Add(Me.RB_KoPassCustom)
        Me.GRB_Resist.Controls.Add(Me.RB_KoPass)
        Me.GRB_Resist.Controls.Add(Me.RB_Passive)
        Me.GRB_Resist.Location = New System.Drawing.Point(208, 28)
        Me.GRB_Resist.Name = "GRB_Resist"
        Me.GRB_Resist.Size = New System.Drawing.Size(112, 225)
        Me.GRB_Resist.TabIndex = 4
        Me.GRB_Resist.TabStop = False
        Me.GRB_Resist.Text = "Resisting Pressures"
        '
        'CHK_Resist_Caquot
        '
        Me.CHK_Resist_Caquot.Location = New System.Drawing.Point(7, 162)
        Me.CHK_Resist_Caquot.Name = "CHK_Resist_Caquot"
        Me.CHK_Resist_Caquot.Size = New System.Drawing.Size(94, 37)
        Me.CHK_Resist_Caquot.TabIndex = 7
        Me.CHK_Resist_Caquot.Text = "Use Caquot - Kerisel values"
        Me.CHK_Resist_Caquot.UseVisualStyleBackColor = True
        '
        'TXT_KpDIV
        '
        Me.TXT_KpDIV.Location = New System.Drawing.Point(64, 95)
        Me.TXT_KpDIV.Name = "TXT_KpDIV"
        Me.TXT_KpDIV.Size = New System.Drawing.Size(40, 20)
        Me.TXT_KpDIV.TabIndex = 6
        Me.TXT_KpDIV.Text = "1.5"
        '
        'RB_KpDIV
        '
        Me.RB_KpDIV.Location = New System.Drawing.Point(8, 95)
        Me.RB_KpDIV.Name = "RB_KpDIV"
        Me.RB_KpDIV.Size = New System.Drawing.Size(64, 16)
        Me.RB_KpDIV.TabIndex = 5
        Me.RB_KpDIV.Text = "Kp /"
        '
        'CHK_UseWallFRP
        '
        Me.CHK_UseWallFRP.Location = New System.Drawing.Point(7, 112)
        Me.CHK_UseWallFRP.Name = "CHK_UseWallFRP"
        Me.CHK_UseWallFRP.Size = New System.Drawing.Size(102, 56)
        Me.CHK_UseWallFRP.TabIndex = 4
        Me.CHK_UseWallFRP.Text = "Use wall friction (Coulomb Method)"
        '
        'TXT_KoPass
        '
        Me.TXT_KoPass.Location = New System.Drawing.Point(64, 71)
        Me.TXT_KoPass.Name = "TXT_KoPass"
        Me.TXT_KoPass.Size = New System.Drawing.Size(40, 20)
        Me.TXT_KoPass.TabIndex = 3
        Me.TXT_KoPass.Text = "1.5"
        '
        'RB_KoPassCustom
        '
        Me.RB_KoPassCustom.Location = New System.Drawing.Point(8, 71)
        Me.RB_KoPassCustom.Name = "RB_KoPassCustom"
        Me.RB_KoPassCustom.Size = New System.Drawing.Size(64, 16)
        Me.RB_KoPassCustom.TabIndex = 2
        Me.RB_KoPassCustom.Text = "Ko x"
        '
        'RB_KoPass
        '
        Me.RB_KoPass.Location = New System.Drawing.Point(8, 52)
        Me.RB_KoPass.Name = "RB_KoPass"
        Me.RB_KoPass.Size = New System.Drawing.Size(64, 16)
        Me.RB_KoPass.TabIndex = 1
        Me.RB_KoPass.Text = "At rest"
        '
        'RB_Passive
        '
        Me.RB_Passive.Checked = True
        Me.RB_Passive.Location = New System.Drawing.Point(8, 29)
        Me.RB_Passive.Name = "RB_Passive"
        Me.RB_Passive.Size = New System.Drawing.Size(64, 16)
        Me.RB_Passive.TabIndex = 0
        Me.RB_Passive.TabStop = True
        Me.RB_Passive.Text = "Passive"
        '
        'GRB_Drive
        '
        Me.GRB_Drive.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.GRB_Drive.Controls.Add(Me.RB_FHWA)
        Me.GRB_Drive.Controls.Add(Me.Label47)
        Me.GRB_Drive.Controls.Add(Me.CHK_DR_KaBelowSub)
        Me.GRB_Drive.Controls.Add(Me.CHK_DR_ZeroBelowSub)
        Me.GRB_Drive.Controls.Add(Me.BTN_DR_UserDefine)
        Me.GRB_Drive.Controls.Add(Me.RB_DR_User)
        Me.GRB_Drive.Controls.Add(Me.Label22)
        Me.GRB_Drive.Controls.Add(Me.Label21)
        Me.GRB_Drive.Controls.Add(Me.LAB_P1)
        Me.GRB_Drive.Controls.Add(Me.Label20)
        Me.GRB_Drive.Controls.Add(Me.TXT_Drive_TwoStep_RM2)
        Me.GRB_Drive.Controls.Add(Me.TXT_Drive_TwoStep_RM1)
        Me.GRB_Drive.Controls.Add(Me.Label18)
        Me.GRB_Drive.Controls.Add(Me.RB_Drive_TwoStep)
        Me.GRB_Drive.Controls.Add(Me.Label17)
        Me.GRB_Drive.Controls.Add(Me.TXT_HtriangBot)
        Me.GRB_Drive.Controls.Add(Me.CHK_UseWallFRA)
        Me.GRB_Drive.Controls.Add(Me.Label2)
        Me.GRB_Drive.Controls.Add(Me.TXT_HtriangKa)
        Me.GRB_Drive.Controls.Add(Me.Label1)
        Me.GRB_Drive.Controls.Add(Me.TXT_KaTrapezoid)
        Me.GRB_Drive.Controls.Add(Me.RB_Ka_Trapezoid)
        Me.GRB_Drive.Controls.Add(Me.RB_Peck)
        Me.GRB_Drive.Controls.Add(Me.RB_AtRestDrive)
        Me.GRB_Drive.Controls.Add(Me.RB_ActiveDrive)
        Me.GRB_Drive.Controls.Add(Me.TXT_mClays)
        Me.GRB_Drive.Location = New System.Drawing.Point(8, 28)
        Me.GRB_Drive.Name = "GRB_Drive"
        Me.GRB_Drive.Size = New System.Drawing.Size(200, 225)
        Me.GRB_Drive.TabIndex = 3
        Me.GRB_Drive.TabStop = False
        Me.GRB_Drive.Text = "Driving Soil Pressures"
        '
        'RB_FHWA
        '
        Me.RB_FHWA.Location = New System.Drawing.Point(8, 35)
        Me.RB_FHWA.Name = "RB_FHWA"
        Me.RB_FHWA.Size = New System.Drawing.Size(64, 16)
        Me.RB_FHWA.TabIndex = 26
        Me.RB_FHWA.Text = "FHWA"
        '
        'Label47
        '
        Me.Label47.Location = New System.Drawing.Point(70, 35)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(66, 15)
        Me.Label47.TabIndex = 25
        Me.Label47.Text = "Clay gh x  m"
        Me.Label47.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CHK_DR_KaBelowSub
        '
        Me.CHK_DR_KaBelowSub.Location = New System.Drawing.Point(8, 188)
        Me.CHK_DR_KaBelowSub.Name = "CHK_DR_KaBelowSub"
        Me.CHK_DR_KaBelowSub.Size = New System.Drawing.Size(184, 16)
        Me.CHK_DR_KaBelowSub.TabIndex = 23
        Me.CHK_DR_KaBelowSub.Text = "Active soil press below subgrade"
        '
        'CHK_DR_ZeroBelowSub
        '
        Me.CHK_DR_ZeroBelowSub.Location = New System.Drawing.Point(8, 172)
        Me.CHK_DR_ZeroBelowSub.Name = "CHK_DR_ZeroBelowSub"
        Me.CHK_DR_ZeroBelowSub.Size = New System.Drawing.Size(184, 16)
        Me.CHK_DR_ZeroBelowSub.TabIndex = 22
        Me.CHK_DR_ZeroBelowSub.Text = "Zero soil press below subgrade"
        '
        'BTN_DR_UserDefine
        '
        Me.BTN_DR_UserDefine.BackColor = System.Drawing.Color.FromArgb(CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.BTN_DR_UserDefine.ForeColor = System.Drawing.Color.Yellow
        Me.BTN_DR_UserDefine.Location = New System.Drawing.Point(120, 154)
        Me.BTN_DR_UserDefine.Name = "BTN_DR_UserDefine"
        Me.BTN_DR_UserDefine.Size = New System.Drawing.Size(72, 20)
        Me.BTN_DR_UserDefine.TabIndex = 21
        Me.BTN_DR_UserDefine.Text = "define"
        Me.BTN_DR_UserDefine.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        Me.BTN_DR_UserDefine.UseVisualStyleBackColor = False
        '
        'RB_DR_User
        '
        Me.RB_DR_User.Location = New System.Drawing.Point(8, 156)
        Me.RB_DR_User.Name = "RB_DR_User"
        Me.RB_DR_User.Size = New System.Drawing.Size(176, 16)
        Me.RB_DR_User.TabIndex = 20
        Me.RB_DR_User.Text = "User defined data"
        '
        'Label22
        '
        Me.Label22.Location = New System.Drawing.Point(120, 129)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(64, 16)
        Me.Label22.TabIndex = 19
        Me.Label22.Text = "x Hexc"
        '
        'Label21
        '
        Me.Label21.Location = New System.Drawing.Point(120, 108)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(64, 16)
        Me.Label21.TabIndex = 18
        Me.Label21.Text = "x Hexc"
        '
        'LAB_P1
        '
        Me.LAB_P1.Location = New System.Drawing.Point(156, 94)
        Me.LAB_P1.Name = "LAB_P1"
        Me.LAB_P1.Size = New System.Drawing.Size(24, 16)
        Me.LAB_P1.TabIndex = 17
        Me.LAB_P1.Text = "ksf"
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(8, 129)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(72, 16)
        Me.Label20.TabIndex = 16
        Me.Label20.Text = "Below Water"
        '
        'TXT_Drive_TwoStep_RM2
        '
        Me.TXT_Drive_TwoStep_RM2.Enabled = False
        Me.TXT_Drive_TwoStep_RM2.Location = New System.Drawing.Point(80, 129)
        Me.TXT_Drive_TwoStep_RM2.Name = "TXT_Drive_TwoStep_RM2"
        Me.TXT_Drive_TwoStep_RM2.Size = New System.Drawing.Size(40, 20)
        Me.TXT_Drive_TwoStep_RM2.TabIndex = 15
        Me.TXT_Drive_TwoStep_RM2.Text = "0.12"
        '
        'TXT_Drive_TwoStep_RM1
        '
        Me.TXT_Drive_TwoStep_RM1.Enabled = False
        Me.TXT_Drive_TwoStep_RM1.Location = New System.Drawing.Point(80, 108)
        Me.TXT_Drive_TwoStep_RM1.Name = "TXT_Drive_TwoStep_RM1"
        Me.TXT_Drive_TwoStep_RM1.Size = New System.Drawing.Size(40, 20)
        Me.TXT_Drive_TwoStep_RM1.TabIndex = 14
        Me.TXT_Drive_TwoStep_RM1.Text = "0.24"
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(8, 108)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(72, 16)
        Me.Label18.TabIndex = 13
        Me.Label18.Text = "Above Water"
        '
        'RB_Drive_TwoStep
        '
        Me.RB_Drive_TwoStep.Location = New System.Drawing.Point(8, 92)
        Me.RB_Drive_TwoStep.Name = "RB_Drive_TwoStep"
        Me.RB_Drive_TwoStep.Size = New System.Drawing.Size(176, 16)
        Me.RB_Drive_TwoStep.TabIndex = 12
        Me.RB_Drive_TwoStep.Text = "Rectangular from Hexc in"
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(176, 76)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(16, 16)
        Me.Label17.TabIndex = 11
        Me.Label17.Text = "%"
        '
        'TXT_HtriangBot
        '
        Me.TXT_HtriangBot.Enabled = False
        Me.TXT_HtriangBot.Location = New System.Drawing.Point(136, 76)
        Me.TXT_HtriangBot.Name = "TXT_HtriangBot"
        Me.TXT_HtriangBot.Size = New System.Drawing.Size(40, 20)
        Me.TXT_HtriangBot.TabIndex = 10
        Me.TXT_HtriangBot.Text = "0"
        '
        'CHK_UseWallFRA
        '
        Me.CHK_UseWallFRA.Location = New System.Drawing.Point(8, 204)
        Me.CHK_UseWallFRA.Name = "CHK_UseWallFRA"
        Me.CHK_UseWallFRA.Size = New System.Drawing.Size(168, 16)
        Me.CHK_UseWallFRA.TabIndex = 8
        Me.CHK_UseWallFRA.Text = "Use wall friction (Coulomb )"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(96, 76)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(40, 16)
        Me.Label2.TabIndex = 7
        Me.Label2.Text = "%   Bot"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TXT_HtriangKa
        '
        Me.TXT_HtriangKa.Location = New System.Drawing.Point(56, 76)
        Me.TXT_HtriangKa.Name = "TXT_HtriangKa"
        Me.TXT_HtriangKa.Size = New System.Drawing.Size(40, 20)
        Me.TXT_HtriangKa.TabIndex = 6
        Me.TXT_HtriangKa.Text = "25"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 76)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(48, 16)
        Me.Label1.TabIndex = 5
        Me.Label1.Text = "Htri-top"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TXT_KaTrapezoid
        '
        Me.TXT_KaTrapezoid.Location = New System.Drawing.Point(136, 52)
        Me.TXT_KaTrapezoid.Name = "TXT_KaTrapezoid"
        Me.TXT_KaTrapezoid.Size = New System.Drawing.Size(40, 20)
        Me.TXT_KaTrapezoid.TabIndex = 4
        Me.TXT_KaTrapezoid.Text = "1.3"
        '
        'RB_Ka_Trapezoid
        '
        Me.RB_Ka_Trapezoid.Location = New System.Drawing.Point(8, 52)
        Me.RB_Ka_Trapezoid.Name = "RB_Ka_Trapezoid"
        Me.RB_Ka_Trapezoid.Size = New System.Drawing.Size(152, 16)
        Me.RB_Ka_Trapezoid.TabIndex = 3
        Me.RB_Ka_Trapezoid.Text = "Trapezoid from act. X"
        '
        'RB_Peck
        '
        Me.RB_Peck.Location = New System.Drawing.Point(128, 16)
        Me.RB_Peck.Name = "RB_Peck"
        Me.RB_Peck.Size = New System.Drawing.Size(56, 16)
        Me.RB_Peck.TabIndex = 2
        Me.RB_Peck.Text = "Peck"
        '
        'RB_AtRestDrive
        '
        Me.RB_AtRestDrive.Location = New System.Drawing.Point(64, 16)
        Me.RB_AtRestDrive.Name = "RB_AtRestDrive"
        Me.RB_AtRestDrive.Size = New System.Drawing.Size(64, 16)
        Me.RB_AtRestDrive.TabIndex = 1
        Me.RB_AtRestDrive.Text = "At rest"
        '
        'RB_ActiveDrive
        '
        Me.RB_ActiveDrive.Checked = True
        Me.RB_ActiveDrive.Location = New System.Drawing.Point(8, 16)
        Me.RB_ActiveDrive.Name = "RB_ActiveDrive"
        Me.RB_ActiveDrive.Size = New System.Drawing.Size(64, 16)
        Me.RB_ActiveDrive.TabIndex = 0
        Me.RB_ActiveDrive.TabStop = True
        Me.RB_ActiveDrive.Text = "Active"
        '
        'TXT_mClays
        '
        Me.TXT_mClays.Enabled = False
        Me.TXT_mClays.Location = New System.Drawing.Point(136, 31)
        Me.TXT_mClays.Name = "TXT_mClays"
        Me.TXT_mClays.Size = New System.Drawing.Size(40, 20)
        Me.TXT_mClays.TabIndex = 24
        Me.TXT_mClays.Text = "0.3"
        '
        'RB_FE
        '
        Me.RB_FE.Enabled = False
        Me.RB_FE.Location = New System.Drawing.Point(211, -4)
        Me.RB_FE.Name = "RB_FE"
        Me.RB_FE.Size = New System.Drawing.Size(104, 32)
        Me.RB_FE.TabIndex = 2
        Me.RB_FE.Text = "Finite Element Simulation"
        '
        'RB_Conventional
        '
        Me.RB_Conventional.Location = New System.Drawing.Point(9, -5)
        Me.RB_Conventional.Name = "RB_Conventional"
        Me.RB_Conventional.Size = New System.Drawing.Size(98, 38)
        Me.RB_Conventional.TabIndex = 8
        Me.RB_Conventional.Text = "Conventional Analysis"
        Me.RB_Conventional.UseVisualStyleBackColor = True
        '
        'Tab_Cantilever
        '
        Me.Tab_Cantilever.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Tab_Cantilever.Controls.Add(Me.GRB_Cantilever)
        Me.Tab_Cantilever.Controls.Add(Me.Label3)
        Me.Tab_Cantilever.Location = New System.Drawing.Point(4, 22)
        Me.Tab_Cantilever.Name = "Tab_Cantilever"
        Me.Tab_Cantilever.Size = New System.Drawing.Size(320, 417)
        Me.Tab_Cantilever.TabIndex = 1
        Me.Tab_Cantilever.Text = "2. Cantilever"
        '
        'GRB_Cantilever
        '
        Me.GRB_Cantilever.Controls.Add(Me.RB_FixedEarth)
        Me.GRB_Cantilever.Controls.Add(Me.RB_FreeEarth)
        Me.GRB_Cantilever.Location = New System.Drawing.Point(8, 56)
        Me.GRB_Cantilever.Name = "GRB_Cantilever"
        Me.GRB_Cantilever.Size = New System.Drawing.Size(304, 72)
        Me.GRB_Cantilever.TabIndex = 3
        Me.GRB_Cantilever.TabStop = False
        Me.GRB_Cantilever.Text = "Cantilever and One Support Level Solutions"
        '
        'RB_FixedEarth
        '
        Me.RB_FixedEarth.Location = New System.Drawing.Point(8, 40)
        Me.RB_FixedEarth.Name = "RB_FixedEarth"
        Me.RB_FixedEarth.Size = New System.Drawing.Size(248, 24)
        Me.RB_FixedEarth.TabIndex = 4
        Me.RB_FixedEarth.Text = "Fixed Earth Method (only for cantilever walls)"
        '
        'RB_FreeEarth
        '
        Me.RB_FreeEarth.Checked = True
        Me.RB_FreeEarth.Location = New System.Drawing.Point(8, 16)
        Me.RB_FreeEarth.Name = "RB_FreeEarth"
        Me.RB_FreeEarth.Size = New System.Drawing.Size(128, 24)
        Me.RB_FreeEarth.TabIndex = 3
        Me.RB_FreeEarth.TabStop = True
        Me.RB_FreeEarth.Text = "Free Earth Method"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(288, 48)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "The described methods apply for conventional calculations  for cantilever walls a" & _
            "nd walls supported by a single support level."
        '
        'Tab_MultiSupport
        '
        Me.Tab_MultiSupport.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Tab_MultiSupport.Controls.Add(Me.GroupBox5)
        Me.Tab_MultiSupport.Controls.Add(Me.GRB_Supports)
        Me.Tab_MultiSupport.Controls.Add(Me.Label4)
        Me.Tab_MultiSupport.Location = New System.Drawing.Point(4, 22)
        Me.Tab_MultiSupport.Name = "Tab_MultiSupport"
        Me.Tab_MultiSupport.Size = New System.Drawing.Size(320, 417)
        Me.Tab_MultiSupport.TabIndex = 2
        Me.Tab_MultiSupport.Text = "3. Mult. Supports"
        '
        'GroupBox5
        '
        Me.GroupBox5.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.GroupBox5.Controls.Add(Me.CHK_Redesign_Supports)
        Me.GroupBox5.Location = New System.Drawing.Point(8, 166)
        Me.GroupBox5.Name = "GroupBox5"
        Me.GroupBox5.Size = New System.Drawing.Size(312, 56)
        Me.GroupBox5.TabIndex = 2
        Me.GroupBox5.TabStop = False
        Me.GroupBox5.Text = "Automatic Support Redesign"
        '
        'CHK_Redesign_Supports
        '
        Me.CHK_Redesign_Supports.Location = New System.Drawing.Point(8, 16)
        Me.CHK_Redesign_Supports.Name = "CHK_Redesign_Supports"
        Me.CHK_Redesign_Supports.Size = New System.Drawing.Size(280, 16)
        Me.CHK_Redesign_Supports.TabIndex = 0
        Me.CHK_Redesign_Supports.Text = "Optimize/Redesign Structural Supports "
        '
        'GRB_Supports
        '
        Me.GRB_Supports.Controls.Add(Me.CHK_Distribute_SP_Force)
        Me.GRB_Supports.Controls.Add(Me.CHK_PreviousDX)
        Me.GRB_Supports.Controls.Add(Me.RB_AutoSupports)
        Me.GRB_Supports.Controls.Add(Me.RB_FixedSupports)
        Me.GRB_Supports.Location = New System.Drawing.Point(8, 40)
        Me.GRB_Supports.Name = "GRB_Supports"
        Me.GRB_Supports.Size = New System.Drawing.Size(312, 120)
        Me.GRB_Supports.TabIndex = 1
        Me.GRB_Supports.TabStop = False
        Me.GRB_Supports.Text = "Support Modelling"
        '
        'CHK_Distribute_SP_Force
        '
        Me.CHK_Distribute_SP_Force.Location = New System.Drawing.Point(8, 82)
        Me.CHK_Distribute_SP_Force.Name = "CHK_Distribute_SP_Force"
        Me.CHK_Distribute_SP_Force.Size = New System.Drawing.Size(296, 32)
        Me.CHK_Distribute_SP_Force.TabIndex = 4
        Me.CHK_Distribute_SP_Force.Text = "Distribute support forces from load above subgrade (Tributary Area Method)"
        '
        'CHK_PreviousDX
        '
        Me.CHK_PreviousDX.Location = New System.Drawing.Point(8, 59)
        Me.CHK_PreviousDX.Name = "CHK_PreviousDX"
        Me.CHK_PreviousDX.Size = New System.Drawing.Size(248, 16)
        Me.CHK_PreviousDX.TabIndex = 3
        Me.CHK_PreviousDX.Text = "Include Deflections from previous stage"
        '
        'RB_AutoSupports
        '
        Me.RB_AutoSupports.Enabled = False
        Me.RB_AutoSupports.Location = New System.Drawing.Point(8, 16)
        Me.RB_AutoSupports.Name = "RB_AutoSupports"
        Me.RB_AutoSupports.Size = New System.Drawing.Size(80, 24)
        Me.RB_AutoSupports.TabIndex = 1
        Me.RB_AutoSupports.Text = "Automatic"
        '
        'RB_FixedSupports
        '
        Me.RB_FixedSupports.Checked = True
        Me.RB_FixedSupports.Location = New System.Drawing.Point(8, 35)
        Me.RB_FixedSupports.Name = "RB_FixedSupports"
        Me.RB_FixedSupports.Size = New System.Drawing.Size(104, 24)
        Me.RB_FixedSupports.TabIndex = 0
        Me.RB_FixedSupports.TabStop = True
        Me.RB_FixedSupports.Text = "Fixed Supports"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 8)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(264, 32)
        Me.Label4.TabIndex = 0
        Me.Label4.Text = "This section applies to stages where the wall is supported by multiple support le" & _
            "vels."
        '
        'Tab_Slope
        '
        Me.Tab_Slope.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Tab_Slope.Controls.Add(Me.GroupBox4)
        Me.Tab_Slope.Controls.Add(Me.CHK_AnalyzeSlope)
        Me.Tab_Slope.Location = New System.Drawing.Point(4, 22)
        Me.Tab_Slope.Name = "Tab_Slope"
        Me.Tab_Slope.Size = New System.Drawing.Size(320, 417)
        Me.Tab_Slope.TabIndex = 6
        Me.Tab_Slope.Text = "4. Slope Stability"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.TXT_FS_Slope)
        Me.GroupBox4.Location = New System.Drawing.Point(8, 32)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(304, 88)
        Me.GroupBox4.TabIndex = 1
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Slope Stability Results"
        '
        'TXT_FS_Slope
        '
        Me.TXT_FS_Slope.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TXT_FS_Slope.Location = New System.Drawing.Point(8, 24)
        Me.TXT_FS_Slope.Name = "TXT_FS_Slope"
        Me.TXT_FS_Slope.Size = New System.Drawing.Size(288, 32)
        Me.TXT_FS_Slope.TabIndex = 0
        Me.TXT_FS_Slope.Text = "FS="
        '
        'CHK_AnalyzeSlope
        '
        Me.CHK_AnalyzeSlope.Location = New System.Drawing.Point(8, 8)
        Me.CHK_AnalyzeSlope.Name = "CHK_AnalyzeSlope"
        Me.CHK_AnalyzeSlope.Size = New System.Drawing.Size(280, 24)
        Me.CHK_AnalyzeSlope.TabIndex = 0
        Me.CHK_AnalyzeSlope.Text = "Analyze slope stability for this stage"
        '
        'Tab_Various
        '
        Me.Tab_Various.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.Tab_Various.Controls.Add(Me.GroupBox7)
        Me.Tab_Various.Controls.Add(Me.GroupBox1)
        Me.Tab_Various.Location = New System.Drawing.Point(4, 40)
        Me.Tab_Various.Name = "Tab_Various"
        Me.Tab_Various.Size = New System.Drawing.Size(320, 399)
        Me.Tab_Various.TabIndex = 4
        Me.Tab_Various.Text = "5. Toe Stability"
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.CHK_FS_Embed)
        Me.GroupBox7.Controls.Add(Me.LAB_L3)
        Me.GroupBox7.Controls.Add(Me.TXT_RED_Toe_DL)
        Me.GroupBox7.Controls.Add(Me.Label16)
        Me.GroupBox7.Controls.Add(Me.TXT_RED_Toe_FS)
        Me.GroupBox7.Controls.Add(Me.CHK_RED_ToeFS)
        Me.GroupBox7.Controls.Add(Me.PBX_FS_PAS)
        Me.GroupBox7.Controls.Add(Me.PBX_FS_ROT)
        Me.GroupBox7.Controls.Add(Me.CHK_FS_PAS)
        Me.GroupBox7.Controls.Add(Me.CHK_FS_ROT)
        Me.GroupBox7.Location = New System.Drawing.Point(8, 72)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(312, 169)
        Me.GroupBox7.TabIndex = 1
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Toe Embedment Safety Factor Methods"
        '
        'CHK_FS_Embed
        '
        Me.CHK_FS_Embed.Location = New System.Drawing.Point(8, 98)
        Me.CHK_FS_Embed.Name = "CHK_FS_Embed"
        Me.CHK_FS_Embed.Size = New System.Drawing.Size(192, 36)
        Me.CHK_FS_Embed.TabIndex = 9
        Me.CHK_FS_Embed.Text = "3. FS based on embedment from FS 1.0 to base of wall"
        '
        'LAB_L3
        '
        Me.LAB_L3.Location = New System.Drawing.Point(267, 142)
        Me.LAB_L3.Name = "LAB_L3"
        Me.LAB_L3.Size = New System.Drawing.Size(32, 24)
        Me.LAB_L3.TabIndex = 8
        Me.LAB_L3.Text = "ft"
        Me.LAB_L3.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'TXT_RED_Toe_DL
        '
        Me.TXT_RED_Toe_DL.Location = New System.Drawing.Point(219, 143)
        Me.TXT_RED_Toe_DL.Name = "TXT_RED_Toe_DL"
        Me.TXT_RED_Toe_DL.Size = New System.Drawing.Size(48, 20)
        Me.TXT_RED_Toe_DL.TabIndex = 7
        Me.TXT_RED_Toe_DL.Text = "5"
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(187, 142)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(32, 16)
        Me.Label16.TabIndex = 6
        Me.Label16.Text = "DL"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TXT_RED_Toe_FS
        '
        Me.TXT_RED_Toe_FS.Location = New System.Drawing.Point(141, 142)
        Me.TXT_RED_Toe_FS.Name = "TXT_RED_Toe_FS"
        Me.TXT_RED_Toe_FS.Size = New System.Drawing.Size(40, 20)
        Me.TXT_RED_Toe_FS.TabIndex = 5
        Me.TXT_RED_Toe_FS.Text = "1.3"
        '
        'CHK_RED_ToeFS
        '
        Me.CHK_RED_ToeFS.Location = New System.Drawing.Point(8, 131)
        Me.CHK_RED_ToeFS.Name = "CHK_RED_ToeFS"
        Me.CHK_RED_ToeFS.Size = New System.Drawing.Size(136, 32)
        Me.CHK_RED_ToeFS.TabIndex = 4
        Me.CHK_RED_ToeFS.Text = "Optimize wall depth so min toe FS >="
        '
        'PBX_FS_PAS
        '
        Me.PBX_FS_PAS.Enabled = False
        Me.PBX_FS_PAS.Image = CType(resources.GetObject("PBX_FS_PAS.Image"), System.Drawing.Image)
        Me.PBX_FS_PAS.Location = New System.Drawing.Point(208, 64)
        Me.PBX_FS_PAS.Name = "PBX_FS_PAS"
        Me.PBX_FS_PAS.Size = New System.Drawing.Size(80, 40)
        Me.PBX_FS_PAS.TabIndex = 3
        Me.PBX_FS_PAS.TabStop = False
        '
        'PBX_FS_ROT
        '
        Me.PBX_FS_ROT.Enabled = False
        Me.PBX_FS_ROT.Image = CType(resources.GetObject("PBX_FS_ROT.Image"), System.Drawing.Image)
        Me.PBX_FS_ROT.Location = New System.Drawing.Point(208, 16)
        Me.PBX_FS_ROT.Name = "PBX_FS_ROT"
        Me.PBX_FS_ROT.Size = New System.Drawing.Size(80, 40)
        Me.PBX_FS_ROT.TabIndex = 2
        Me.PBX_FS_ROT.TabStop = False
        '
        'CHK_FS_PAS
        '
        Me.CHK_FS_PAS.Location = New System.Drawing.Point(8, 64)
        Me.CHK_FS_PAS.Name = "CHK_FS_PAS"
        Me.CHK_FS_PAS.Size = New System.Drawing.Size(192, 36)
        Me.CHK_FS_PAS.TabIndex = 1
        Me.CHK_FS_PAS.Text = "2. FS by Driving Force/Resisting Force below lowest support"
        '
        'CHK_FS_ROT
        '
        Me.CHK_FS_ROT.Location = New System.Drawing.Point(8, 24)
        Me.CHK_FS_ROT.Name = "CHK_FS_ROT"
        Me.CHK_FS_ROT.Size = New System.Drawing.Size(200, 32)
        Me.CHK_FS_ROT.TabIndex = 0
        Me.CHK_FS_ROT.Text = "1. FS by Mresisting/Moverturning below lowest support"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label11)
        Me.GroupBox1.Controls.Add(Me.TXT_HasFailed)
        Me.GroupBox1.Controls.Add(Me.TXT_FS1_EL)
        Me.GroupBox1.Controls.Add(Me.LAB_L2)
        Me.GroupBox1.Controls.Add(Me.LAB_L1)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.TXT_FS1_D)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.TXT_FStoe)
        Me.GroupBox1.Location = New System.Drawing.Point(8, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(312, 72)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Calculated Embedment FS"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(184, 40)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(24, 24)
        Me.Label11.TabIndex = 9
        Me.Label11.Text = "El"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TXT_HasFailed
        '
        Me.TXT_HasFailed.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TXT_HasFailed.Location = New System.Drawing.Point(208, 16)
        Me.TXT_HasFailed.Name = "TXT_HasFailed"
        Me.TXT_HasFailed.Size = New System.Drawing.Size(72, 24)
        Me.TXT_HasFailed.TabIndex = 8
        Me.TXT_HasFailed.Text = "N/A"
        Me.TXT_HasFailed.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TXT_FS1_EL
        '
        Me.TXT_FS1_EL.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TXT_FS1_EL.Location = New System.Drawing.Point(208, 40)
        Me.TXT_FS1_EL.Name = "TXT_FS1_EL"
        Me.TXT_FS1_EL.Size = New System.Drawing.Size(72, 24)
        Me.TXT_FS1_EL.TabIndex = 7
        Me.TXT_FS1_EL.Text = "N/A"
        Me.TXT_FS1_EL.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'LAB_L2
        '
        Me.LAB_L2.Location = New System.Drawing.Point(280, 48)
        Me.LAB_L2.Name = "LAB_L2"
        Me.LAB_L2.Size = New System.Drawing.Size(24, 16)
        Me.LAB_L2.TabIndex = 6
        Me.LAB_L2.Text = "ft"
        '
        'LAB_L1
        '
        Me.LAB_L1.Location = New System.Drawing.Point(168, 48)
        Me.LAB_L1.Name = "LAB_L1"
        Me.LAB_L1.Size = New System.Drawing.Size(24, 16)
        Me.LAB_L1.TabIndex = 4
        Me.LAB_L1.Text = "ft"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 40)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(88, 24)
        Me.Label7.TabIndex = 3
        Me.Label7.Text = "F.S. 1.0 Embement"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TXT_FS1_D
        '
        Me.TXT_FS1_D.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TXT_FS1_D.Location = New System.Drawing.Point(96, 40)
        Me.TXT_FS1_D.Name = "TXT_FS1_D"
        Me.TXT_FS1_D.Size = New System.Drawing.Size(72, 24)
        Me.TXT_FS1_D.TabIndex = 2
        Me.TXT_FS1_D.Text = "N/A"
        Me.TXT_FS1_D.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(8, 16)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(88, 24)
        Me.Label6.TabIndex = 1
        Me.Label6.Text = "Factor of Safety"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TXT_FStoe
        '
        Me.TXT_FStoe.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TXT_FStoe.Location = New System.Drawing.Point(96, 16)
        Me.TXT_FStoe.Name = "TXT_FStoe"
        Me.TXT_FStoe.Size = New System.Drawing.Size(72, 24)
        Me.TXT_FStoe.TabIndex = 0
        Me.TXT_FStoe.Text = "N/A"
        Me.TXT_FStoe.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.TabPage1.Controls.Add(Me.GroupBox12)
        Me.TabPage1.Controls.Add(Me.GroupBox6)
        Me.TabPage1.Controls.Add(Me.GroupBox3)
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Location = New System.Drawing.Point(4, 40)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(320, 399)
        Me.TabPage1.TabIndex = 5
        Me.TabPage1.Text = "6. Wall"
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.Label44)
        Me.GroupBox12.Controls.Add(Me.Label43)
        Me.GroupBox12.Controls.Add(Me.TXT_STRIP_BETA)
        Me.GroupBox12.Controls.Add(Me.Label42)
        Me.GroupBox12.Controls.Add(Me.CHK_STRIP_Paratie)
        Me.GroupBox12.Location = New System.Drawing.Point(3, 184)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(309, 212)
        Me.GroupBox12.TabIndex = 4
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "ADVANCED: Strip load model for spring analysis"
        '
        'Label44
        '
        Me.Label44.AutoSize = True
        Me.Label44.Location = New System.Drawing.Point(241, 42)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(25, 13)
        Me.Label44.TabIndex = 5
        Me.Label44.Text = "deg"
        '
        'Label43
        '
        Me.Label43.Location = New System.Drawing.Point(14, 39)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(181, 20)
        Me.Label43.TabIndex = 4
        Me.Label43.Text = "Dispersion angle for strip command"
        Me.Label43.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TXT_STRIP_BETA
        '
        Me.TXT_STRIP_BETA.Location = New System.Drawing.Point(194, 39)
        Me.TXT_STRIP_BETA.Name = "TXT_STRIP_BETA"
        Me.TXT_STRIP_BETA.Size = New System.Drawing.Size(45, 20)
        Me.TXT_STRIP_BETA.TabIndex = 3
        Me.TXT_STRIP_BETA.Text = "45"
        '
        'Label42
        '
        Me.Label42.Location = New System.Drawing.Point(2, 57)
        Me.Label42.Name = "Label42"
        Me.Label42.Size = New System.Drawing.Size(304, 128)
        Me.Label42.TabIndex = 1
        Me.Label42.Text = resources.GetString("Label42.Text")
        '
        'CHK_STRIP_Paratie
        '
        Me.CHK_STRIP_Paratie.Location = New System.Drawing.Point(8, 11)
        Me.CHK_STRIP_Paratie.Name = "CHK_STRIP_Paratie"
        Me.CHK_STRIP_Paratie.Size = New System.Drawing.Size(280, 32)
        Me.CHK_STRIP_Paratie.TabIndex = 0
        Me.CHK_STRIP_Paratie.Text = "Use simplified model for non wall surcharges (except footings and line loads)"
        '
        'GroupBox6
        '
        Me.GroupBox6.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.GroupBox6.Controls.Add(Me.CHK_Redesign_Wall)
        Me.GroupBox6.Location = New System.Drawing.Point(2, 138)
        Me.GroupBox6.Name = "GroupBox6"
        Me.GroupBox6.Size = New System.Drawing.Size(309, 41)
        Me.GroupBox6.TabIndex = 3
        Me.GroupBox6.TabStop = False
        Me.GroupBox6.Text = "Automatic Structural Wall Redesign"
        '
        'CHK_Redesign_Wall
        '
        Me.CHK_Redesign_Wall.Location = New System.Drawing.Point(8, 16)
        Me.CHK_Redesign_Wall.Name = "CHK_Redesign_Wall"
        Me.CHK_Redesign_Wall.Size = New System.Drawing.Size(280, 16)
        Me.CHK_Redesign_Wall.TabIndex = 0
        Me.CHK_Redesign_Wall.Text = "Optimize wall structural properties"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.TXT_FSwall)
        Me.GroupBox3.Controls.Add(Me.CHK_UseWallFS)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Location = New System.Drawing.Point(3, 48)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(309, 88)
        Me.GroupBox3.TabIndex = 1
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "Structural Safety Factors"
        '
        'TXT_FSwall
        '
        Me.TXT_FSwall.Location = New System.Drawing.Point(152, 56)
        Me.TXT_FSwall.Name = "TXT_FSwall"
        Me.TXT_FSwall.Size = New System.Drawing.Size(56, 20)
        Me.TXT_FSwall.TabIndex = 2
        Me.TXT_FSwall.Text = "1.7"
        '
        'CHK_UseWallFS
        '
        Me.CHK_UseWallFS.Location = New System.Drawing.Point(8, 56)
        Me.CHK_UseWallFS.Name = "CHK_UseWallFS"
        Me.CHK_UseWallFS.Size = New System.Drawing.Size(144, 16)
        Me.CHK_UseWallFS.TabIndex = 1
        Me.CHK_UseWallFS.Text = "Use Structural Wall FS"
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(8, 16)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(288, 40)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "When Design Codes with Load Factor Resistance are used then you may elect to divi" & _
            "de the reported Multimate with a safety factor."
        '
        'GroupBox2
        '
        Me.GroupBox2.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.GroupBox2.Controls.Add(Me.CHK_WallAxial)
        Me.GroupBox2.Location = New System.Drawing.Point(3, 0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(309, 48)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Include Wall Axial Forces"
        '
        'CHK_WallAxial
        '
        Me.CHK_WallAxial.Location = New System.Drawing.Point(8, 16)
        Me.CHK_WallAxial.Name = "CHK_WallAxial"
        Me.CHK_WallAxial.Size = New System.Drawing.Size(272, 24)
        Me.CHK_WallAxial.TabIndex = 0
        Me.CHK_WallAxial.Text = "Include axial wall forces for capacity calculations"
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.TabPage2.Controls.Add(Me.GroupBox11)
        Me.TabPage2.Controls.Add(Me.GRP_Seismic_2)
        Me.TabPage2.Controls.Add(Me.CHK_UseSeismic)
        Me.TabPage2.Controls.Add(Me.GRB_Seismic_1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 40)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(320, 399)
        Me.TabPage2.TabIndex = 7
        Me.TabPage2.Text = "7. Seismic"
        '
        'GroupBox11
        '
        Me.GroupBox11.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.GroupBox11.Controls.Add(Me.Label41)
        Me.GroupBox11.Controls.Add(Me.TXT_EQ_Ru)
        Me.GroupBox11.Controls.Add(Me.Label40)
        Me.GroupBox11.Controls.Add(Me.Label39)
        Me.GroupBox11.Controls.Add(Me.Label38)
        Me.GroupBox11.Controls.Add(Me.RB_EQ_Impervious)
        Me.GroupBox11.Controls.Add(Me.RB_EQ_Pervious)
        Me.GroupBox11.Controls.Add(Me.Label35)
        Me.GroupBox11.Controls.Add(Me.Label34)
        Me.GroupBox11.Controls.Add(Me.TXT_EQ_Pbot)
        Me.GroupBox11.Controls.Add(Me.TXT_EQ_Zbot)
        Me.GroupBox11.Controls.Add(Me.TXT_EQ_Ptop)
        Me.GroupBox11.Controls.Add(Me.TXT_EQ_Ztop)
        Me.GroupBox11.Controls.Add(Me.Label36)
        Me.GroupBox11.Controls.Add(Me.Label37)
        Me.GroupBox11.Enabled = False
        Me.GroupBox11.Location = New System.Drawing.Point(0, 232)
        Me.GroupBox11.Name = "GroupBox11"
        Me.GroupBox11.Size = New System.Drawing.Size(317, 164)
        Me.GroupBox11.TabIndex = 3
        Me.GroupBox11.TabStop = False
        Me.GroupBox11.Text = "User Defined Seismic Pressures & Options for Spring Methods"
        '
        'Label41
        '
        Me.Label41.ForeColor = System.Drawing.Color.Red
        Me.Label41.Location = New System.Drawing.Point(192, 16)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(117, 39)
        Me.Label41.TabIndex = 14
        Me.Label41.Text = "For spring methods, these pressures are at ZERO strain."
        '
        'TXT_EQ_Ru
        '
        Me.TXT_EQ_Ru.Location = New System.Drawing.Point(147, 132)
        Me.TXT_EQ_Ru.Name = "TXT_EQ_Ru"
        Me.TXT_EQ_Ru.Size = New System.Drawing.Size(48, 20)
        Me.TXT_EQ_Ru.TabIndex = 13
        '
        'Label40
        '
        Me.Label40.AutoSize = True
        Me.Label40.Location = New System.Drawing.Point(122, 135)
        Me.Label40.Name = "Label40"
        Me.Label40.Size = New System.Drawing.Size(21, 13)
        Me.Label40.TabIndex = 12
        Me.Label40.Text = "Ru"
        Me.Label40.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label39
        '
        Me.Label39.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label39.Location = New System.Drawing.Point(9, 124)
        Me.Label39.Name = "Label39"
        Me.Label39.Size = New System.Drawing.Size(101, 28)
        Me.Label39.TabIndex = 11
        Me.Label39.Text = "Excess Pore Pressure Parameter"
        Me.Label39.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Label38
        '
        Me.Label38.AutoSize = True
        Me.Label38.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Underline, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label38.Location = New System.Drawing.Point(6, 73)
        Me.Label38.Name = "Label38"
        Me.Label38.Size = New System.Drawing.Size(137, 13)
        Me.Label38.TabIndex = 10
        Me.Label38.Text = "Soil Spring Analysis Options"
        '
        'RB_EQ_Impervious
        '
        Me.RB_EQ_Impervious.AutoSize = True
        Me.RB_EQ_Impervious.Location = New System.Drawing.Point(11, 104)
        Me.RB_EQ_Impervious.Name = "RB_EQ_Impervious"
        Me.RB_EQ_Impervious.Size = New System.Drawing.Size(158, 17)
        Me.RB_EQ_Impervious.TabIndex = 9
        Me.RB_EQ_Impervious.TabStop = True
        Me.RB_EQ_Impervious.Text = "Impervious Soil - Free Water"
        Me.RB_EQ_Impervious.UseVisualStyleBackColor = True
        '
        'RB_EQ_Pervious
        '
        Me.RB_EQ_Pervious.AutoSize = True
        Me.RB_EQ_Pervious.Location = New System.Drawing.Point(11, 89)
        Me.RB_EQ_Pervious.Name = "RB_EQ_Pervious"
        Me.RB_EQ_Pervious.Size = New System.Drawing.Size(86, 17)
        Me.RB_EQ_Pervious.TabIndex = 8
        Me.RB_EQ_Pervious.TabStop = True
        Me.RB_EQ_Pervious.Text = "Pervious Soil"
        Me.RB_EQ_Pervious.UseVisualStyleBackColor = True
        '
        'Label35
        '
        Me.Label35.Location = New System.Drawing.Point(9, 49)
        Me.Label35.Name = "Label35"
        Me.Label35.Size = New System.Drawing.Size(47, 17)
        Me.Label35.TabIndex = 5
        Me.Label35.Text = "Bottom"
        Me.Label35.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label34
        '
        Me.Label34.Location = New System.Drawing.Point(9, 31)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(47, 17)
        Me.Label34.TabIndex = 4
        Me.Label34.Text = "Top"
        Me.Label34.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TXT_EQ_Pbot
        '
        Me.TXT_EQ_Pbot.Location = New System.Drawing.Point(116, 48)
        Me.TXT_EQ_Pbot.Name = "TXT_EQ_Pbot"
        Me.TXT_EQ_Pbot.Size = New System.Drawing.Size(60, 20)
        Me.TXT_EQ_Pbot.TabIndex = 3
        '
        'TXT_EQ_Zbot
        '
        Me.TXT_EQ_Zbot.Location = New System.Drawing.Point(56, 48)
        Me.TXT_EQ_Zbot.Name = "TXT_EQ_Zbot"
        Me.TXT_EQ_Zbot.Size = New System.Drawing.Size(60, 20)
        Me.TXT_EQ_Zbot.TabIndex = 2
        '
        'TXT_EQ_Ptop
        '
        Me.TXT_EQ_Ptop.Location = New System.Drawing.Point(116, 31)
        Me.TXT_EQ_Ptop.Name = "TXT_EQ_Ptop"
        Me.TXT_EQ_Ptop.Size = New System.Drawing.Size(60, 20)
        Me.TXT_EQ_Ptop.TabIndex = 1
        '
        'TXT_EQ_Ztop
        '
        Me.TXT_EQ_Ztop.Location = New System.Drawing.Point(56, 31)
        Me.TXT_EQ_Ztop.Name = "TXT_EQ_Ztop"
        Me.TXT_EQ_Ztop.Size = New System.Drawing.Size(60, 20)
        Me.TXT_EQ_Ztop.TabIndex = 0
        '
        'Label36
        '
        Me.Label36.AutoSize = True
        Me.Label36.Location = New System.Drawing.Point(66, 17)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(41, 13)
        Me.Label36.TabIndex = 6
        Me.Label36.Text = "Elev. Z"
        '
        'Label37
        '
        Me.Label37.AutoSize = True
        Me.Label37.Location = New System.Drawing.Point(120, 17)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(48, 13)
        Me.Label37.TabIndex = 7
        Me.Label37.Text = "Pressure"
        '
        'GRP_Seismic_2
        '
        Me.GRP_Seismic_2.Controls.Add(Me.RB_EQ3)
        Me.GRP_Seismic_2.Controls.Add(Me.Label19)
        Me.GRP_Seismic_2.Controls.Add(Me.TXT_EQ_B)
        Me.GRP_Seismic_2.Controls.Add(Me.RB_EQ_0)
        Me.GRP_Seismic_2.Controls.Add(Me.LST_EQ_BldgCode)
        Me.GRP_Seismic_2.Controls.Add(Me.Label15)
        Me.GRP_Seismic_2.Controls.Add(Me.RB_EQ_2)
        Me.GRP_Seismic_2.Controls.Add(Me.RB_EQ_1)
        Me.GRP_Seismic_2.Enabled = False
        Me.GRP_Seismic_2.Location = New System.Drawing.Point(0, 92)
        Me.GRP_Seismic_2.Name = "GRP_Seismic_2"
        Me.GRP_Seismic_2.Size = New System.Drawing.Size(320, 136)
        Me.GRP_Seismic_2.TabIndex = 2
        Me.GRP_Seismic_2.TabStop = False
        Me.GRP_Seismic_2.Text = "Method for Seismic Pressures"
        '
        'RB_EQ3
        '
        Me.RB_EQ3.AutoSize = True
        Me.RB_EQ3.Location = New System.Drawing.Point(9, 95)
        Me.RB_EQ3.Name = "RB_EQ3"
        Me.RB_EQ3.Size = New System.Drawing.Size(87, 17)
        Me.RB_EQ3.TabIndex = 7
        Me.RB_EQ3.TabStop = True
        Me.RB_EQ3.Text = "User Defined"
        Me.RB_EQ3.UseVisualStyleBackColor = True
        '
        'Label19
        '
        Me.Label19.Font = New System.Drawing.Font("Symbol", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label19.Location = New System.Drawing.Point(216, 15)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(32, 16)
        Me.Label19.TabIndex = 6
        Me.Label19.Text = "b"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TXT_EQ_B
        '
        Me.TXT_EQ_B.Location = New System.Drawing.Point(248, 15)
        Me.TXT_EQ_B.Name = "TXT_EQ_B"
        Me.TXT_EQ_B.Size = New System.Drawing.Size(48, 20)
        Me.TXT_EQ_B.TabIndex = 5
        Me.TXT_EQ_B.Text = "0.75"
        '
        'RB_EQ_0
        '
        Me.RB_EQ_0.Checked = True
        Me.RB_EQ_0.Location = New System.Drawing.Point(8, 15)
        Me.RB_EQ_0.Name = "RB_EQ_0"
        Me.RB_EQ_0.Size = New System.Drawing.Size(208, 16)
        Me.RB_EQ_0.TabIndex = 4
        Me.RB_EQ_0.TabStop = True
        Me.RB_EQ_0.Text = "Semi-rigid wall B x  aX x Total Stress"
        '
        'LST_EQ_BldgCode
        '
        Me.LST_EQ_BldgCode.Enabled = False
        Me.LST_EQ_BldgCode.Items.AddRange(New Object() {"California", "Massachusetts", "New York City", "IBC 2004", "AASHTO 2004"})
        Me.LST_EQ_BldgCode.Location = New System.Drawing.Point(176, 71)
        Me.LST_EQ_BldgCode.Name = "LST_EQ_BldgCode"
        Me.LST_EQ_BldgCode.Size = New System.Drawing.Size(104, 56)
        Me.LST_EQ_BldgCode.TabIndex = 3
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(176, 55)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(128, 16)
        Me.Label15.TabIndex = 2
        Me.Label15.Text = "Select Building Code"
        '
        'RB_EQ_2
        '
        Me.RB_EQ_2.Enabled = False
        Me.RB_EQ_2.Location = New System.Drawing.Point(8, 55)
        Me.RB_EQ_2.Name = "RB_EQ_2"
        Me.RB_EQ_2.Size = New System.Drawing.Size(152, 40)
        Me.RB_EQ_2.TabIndex = 1
        Me.RB_EQ_2.Text = "Building Code Equivalent Pressure"
        '
        'RB_EQ_1
        '
        Me.RB_EQ_1.Location = New System.Drawing.Point(8, 39)
        Me.RB_EQ_1.Name = "RB_EQ_1"
        Me.RB_EQ_1.Size = New System.Drawing.Size(272, 16)
        Me.RB_EQ_1.TabIndex = 0
        Me.RB_EQ_1.Text = "Richards-Shi Method (all soils must have friction)"
        '
        'CHK_UseSeismic
        '
        Me.CHK_UseSeismic.Location = New System.Drawing.Point(8, 8)
        Me.CHK_UseSeismic.Name = "CHK_UseSeismic"
        Me.CHK_UseSeismic.Size = New System.Drawing.Size(160, 16)
        Me.CHK_UseSeismic.TabIndex = 1
        Me.CHK_UseSeismic.Text = "Use seismic accelerations"
        '
        'GRB_Seismic_1
        '
        Me.GRB_Seismic_1.Controls.Add(Me.CHK_EQ_Hexc)
        Me.GRB_Seismic_1.Controls.Add(Me.Label12)
        Me.GRB_Seismic_1.Controls.Add(Me.Label13)
        Me.GRB_Seismic_1.Controls.Add(Me.TXT_ay)
        Me.GRB_Seismic_1.Controls.Add(Me.Label14)
        Me.GRB_Seismic_1.Controls.Add(Me.Label10)
        Me.GRB_Seismic_1.Controls.Add(Me.Label9)
        Me.GRB_Seismic_1.Controls.Add(Me.TXT_ax)
        Me.GRB_Seismic_1.Controls.Add(Me.Label8)
        Me.GRB_Seismic_1.Enabled = False
        Me.GRB_Seismic_1.Location = New System.Drawing.Point(0, 24)
        Me.GRB_Seismic_1.Name = "GRB_Seismic_1"
        Me.GRB_Seismic_1.Size = New System.Drawing.Size(320, 67)
        Me.GRB_Seismic_1.TabIndex = 0
        Me.GRB_Seismic_1.TabStop = False
        Me.GRB_Seismic_1.Text = "Seismic Options"
        '
        'CHK_EQ_Hexc
        '
        Me.CHK_EQ_Hexc.AutoSize = True
        Me.CHK_EQ_Hexc.Location = New System.Drawing.Point(15, 43)
        Me.CHK_EQ_Hexc.Name = "CHK_EQ_Hexc"
        Me.CHK_EQ_Hexc.Size = New System.Drawing.Size(269, 17)
        Me.CHK_EQ_Hexc.TabIndex = 9
        Me.CHK_EQ_Hexc.Text = "Calculate and apply EQ based on excavation depth"
        Me.CHK_EQ_Hexc.UseVisualStyleBackColor = True
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(296, 16)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(16, 24)
        Me.Label12.TabIndex = 8
        Me.Label12.Text = "g"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(232, 24)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(16, 16)
        Me.Label13.TabIndex = 7
        Me.Label13.Text = "y"
        '
        'TXT_ay
        '
        Me.TXT_ay.Location = New System.Drawing.Point(248, 16)
        Me.TXT_ay.Name = "TXT_ay"
        Me.TXT_ay.Size = New System.Drawing.Size(48, 20)
        Me.TXT_ay.TabIndex = 6
        Me.TXT_ay.Text = "0"
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(160, 16)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(72, 16)
        Me.Label14.TabIndex = 5
        Me.Label14.Text = "Vertical a"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(144, 16)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(16, 24)
        Me.Label10.TabIndex = 4
        Me.Label10.Text = "g"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label9
        '
        Me.Label9.Location = New System.Drawing.Point(80, 24)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(16, 16)
        Me.Label9.TabIndex = 3
        Me.Label9.Text = "x"
        '
        'TXT_ax
        '
        Me.TXT_ax.Location = New System.Drawing.Point(96, 16)
        Me.TXT_ax.Name = "TXT_ax"
        Me.TXT_ax.Size = New System.Drawing.Size(48, 20)
        Me.TXT_ax.TabIndex = 2
        Me.TXT_ax.Text = "0"
        '
        'Label8
        '
        Me.Label8.Location = New System.Drawing.Point(8, 16)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(72, 16)
        Me.Label8.TabIndex = 1
        Me.Label8.Text = "Horizontal a"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TabPage4
        '
        Me.TabPage4.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.TabPage4.Controls.Add(Me.CHK_UseSlopeFSbasal)
        Me.TabPage4.Controls.Add(Me.GroupBox10)
        Me.TabPage4.Controls.Add(Me.CHK_CloughFactors)
        Me.TabPage4.Controls.Add(Me.CHK_EstClough)
        Me.TabPage4.Controls.Add(Me.CHK_EstBasalFS)
        Me.TabPage4.Location = New System.Drawing.Point(4, 40)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(320, 399)
        Me.TabPage4.TabIndex = 9
        Me.TabPage4.Text = "8. Basal FS"
        '
        'CHK_UseSlopeFSbasal
        '
        Me.CHK_UseSlopeFSbasal.Location = New System.Drawing.Point(31, 100)
        Me.CHK_UseSlopeFSbasal.Name = "CHK_UseSlopeFSbasal"
        Me.CHK_UseSlopeFSbasal.Size = New System.Drawing.Size(277, 44)
        Me.CHK_UseSlopeFSbasal.TabIndex = 4
        Me.CHK_UseSlopeFSbasal.Text = "Use Global Stability FS instead of Basal FS when Global Stability FS is calculate" & _
            "d. (Applies to all stages)"
        Me.CHK_UseSlopeFSbasal.UseVisualStyleBackColor = True
        '
        'GroupBox10
        '
        Me.GroupBox10.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.GroupBox10.Controls.Add(Me.Label33)
        Me.GroupBox10.Controls.Add(Me.Label32)
        Me.GroupBox10.Controls.Add(Me.TXT_SETTL_iFP)
        Me.GroupBox10.Controls.Add(Me.Label31)
        Me.GroupBox10.Controls.Add(Me.TXT_SETTL_DcminF)
        Me.GroupBox10.Controls.Add(Me.Label29)
        Me.GroupBox10.Controls.Add(Me.Label30)
        Me.GroupBox10.Controls.Add(Me.Label28)
        Me.GroupBox10.Controls.Add(Me.TXT_SETTL_nD)
        Me.GroupBox10.Controls.Add(Me.CHK_SETTL_SpringClough)
        Me.GroupBox10.Controls.Add(Me.TXT_SETTL_DsF)
        Me.GroupBox10.Controls.Add(Me.Label27)
        Me.GroupBox10.Controls.Add(Me.Label26)
        Me.GroupBox10.Controls.Add(Me.Label25)
        Me.GroupBox10.Controls.Add(Me.CHK_SETTL_Calc)
        Me.GroupBox10.Location = New System.Drawing.Point(3, 148)
        Me.GroupBox10.Name = "GroupBox10"
        Me.GroupBox10.Size = New System.Drawing.Size(316, 162)
        Me.GroupBox10.TabIndex = 3
        Me.GroupBox10.TabStop = False
        Me.GroupBox10.Text = "Settlement Calculations"
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.Location = New System.Drawing.Point(188, 109)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(61, 13)
        Me.Label33.TabIndex = 14
        Me.Label33.Text = "(rec. 4 to 5)"
        '
        'Label32
        '
        Me.Label32.AutoSize = True
        Me.Label32.Location = New System.Drawing.Point(25, 108)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(120, 13)
        Me.Label32.TabIndex = 13
        Me.Label32.Text = "Inflection point constant"
        Me.Label32.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TXT_SETTL_iFP
        '
        Me.TXT_SETTL_iFP.Location = New System.Drawing.Point(146, 105)
        Me.TXT_SETTL_iFP.Name = "TXT_SETTL_iFP"
        Me.TXT_SETTL_iFP.Size = New System.Drawing.Size(40, 20)
        Me.TXT_SETTL_iFP.TabIndex = 12
        '
        'Label31
        '
        Me.Label31.AutoSize = True
        Me.Label31.Location = New System.Drawing.Point(2, 63)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(97, 13)
        Me.Label31.TabIndex = 11
        Me.Label31.Text = "Concave max settl."
        '
        'TXT_SETTL_DcminF
        '
        Me.TXT_SETTL_DcminF.Location = New System.Drawing.Point(146, 60)
        Me.TXT_SETTL_DcminF.Name = "TXT_SETTL_DcminF"
        Me.TXT_SETTL_DcminF.Size = New System.Drawing.Size(40, 20)
        Me.TXT_SETTL_DcminF.TabIndex = 10
        Me.TXT_SETTL_DcminF.Text = "0.35"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.Location = New System.Drawing.Point(187, 65)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(124, 13)
        Me.Label29.TabIndex = 9
        Me.Label29.Text = "x Hexc  (rec. 0.25 to 0.5)"
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.Location = New System.Drawing.Point(101, 64)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(43, 13)
        Me.Label30.TabIndex = 8
        Me.Label30.Text = "Dcmin="
        Me.Label30.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.Location = New System.Drawing.Point(55, 89)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(89, 13)
        Me.Label28.TabIndex = 7
        Me.Label28.Text = "Settlement Points"
        Me.Label28.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TXT_SETTL_nD
        '
        Me.TXT_SETTL_nD.Location = New System.Drawing.Point(146, 85)
        Me.TXT_SETTL_nD.Name = "TXT_SETTL_nD"
        Me.TXT_SETTL_nD.Size = New System.Drawing.Size(40, 20)
        Me.TXT_SETTL_nD.TabIndex = 6
        '
        'CHK_SETTL_SpringClough
        '
        Me.CHK_SETTL_SpringClough.AutoSize = True
        Me.CHK_SETTL_SpringClough.Location = New System.Drawing.Point(10, 139)
        Me.CHK_SETTL_SpringClough.Name = "CHK_SETTL_SpringClough"
        Me.CHK_SETTL_SpringClough.Size = New System.Drawing.Size(266, 17)
        Me.CHK_SETTL_SpringClough.TabIndex = 5
        Me.CHK_SETTL_SpringClough.Text = "For soil spring analysis use Clough System Stiffness"
        Me.CHK_SETTL_SpringClough.UseVisualStyleBackColor = True
        '
        'TXT_SETTL_DsF
        '
        Me.TXT_SETTL_DsF.Location = New System.Drawing.Point(146, 35)
        Me.TXT_SETTL_DsF.Name = "TXT_SETTL_DsF"
        Me.TXT_SETTL_DsF.Size = New System.Drawing.Size(40, 20)
        Me.TXT_SETTL_DsF.TabIndex = 4
        Me.TXT_SETTL_DsF.Text = "1.35"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.Location = New System.Drawing.Point(187, 40)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(118, 13)
        Me.Label27.TabIndex = 3
        Me.Label27.Text = "x Hexc  (rec. 1.2 to 1.5)"
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.Location = New System.Drawing.Point(40, 40)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(81, 13)
        Me.Label26.TabIndex = 2
        Me.Label26.Text = "Sprandel length"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.Location = New System.Drawing.Point(123, 39)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(26, 13)
        Me.Label25.TabIndex = 1
        Me.Label25.Text = "Ds="
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CHK_SETTL_Calc
        '
        Me.CHK_SETTL_Calc.AutoSize = True
        Me.CHK_SETTL_Calc.Location = New System.Drawing.Point(10, 19)
        Me.CHK_SETTL_Calc.Name = "CHK_SETTL_Calc"
        Me.CHK_SETTL_Calc.Size = New System.Drawing.Size(159, 17)
        Me.CHK_SETTL_Calc.TabIndex = 0
        Me.CHK_SETTL_Calc.Text = "Calculate settlement troughs"
        Me.CHK_SETTL_Calc.UseVisualStyleBackColor = True
        '
        'CHK_CloughFactors
        '
        Me.CHK_CloughFactors.Location = New System.Drawing.Point(31, 59)
        Me.CHK_CloughFactors.Name = "CHK_CloughFactors"
        Me.CHK_CloughFactors.Size = New System.Drawing.Size(257, 45)
        Me.CHK_CloughFactors.TabIndex = 2
        Me.CHK_CloughFactors.Text = "Include Modification Factors for Preloading, Excavation Width, Strut Stiffness, S" & _
            "oil Modulus"
        Me.CHK_CloughFactors.UseVisualStyleBackColor = True
        '
        'CHK_EstClough
        '
        Me.CHK_EstClough.AutoSize = True
        Me.CHK_EstClough.Location = New System.Drawing.Point(13, 40)
        Me.CHK_EstClough.Name = "CHK_EstClough"
        Me.CHK_EstClough.Size = New System.Drawing.Size(266, 17)
        Me.CHK_EstClough.TabIndex = 1
        Me.CHK_EstClough.Text = "Estimate lateral displacement, Clough 1990 method"
        Me.CHK_EstClough.UseVisualStyleBackColor = True
        '
        'CHK_EstBasalFS
        '
        Me.CHK_EstBasalFS.AutoSize = True
        Me.CHK_EstBasalFS.Location = New System.Drawing.Point(13, 12)
        Me.CHK_EstBasalFS.Name = "CHK_EstBasalFS"
        Me.CHK_EstBasalFS.Size = New System.Drawing.Size(159, 17)
        Me.CHK_EstBasalFS.TabIndex = 0
        Me.CHK_EstBasalFS.Text = "Estimate basal stability index"
        Me.CHK_EstBasalFS.UseVisualStyleBackColor = True
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.TabPage3.Controls.Add(Me.GroupBox14)
        Me.TabPage3.Controls.Add(Me.CHK_ControlESP)
        Me.TabPage3.Controls.Add(Me.GroupBox13)
        Me.TabPage3.Controls.Add(Me.CHK_EstimateCosts)
        Me.TabPage3.Location = New System.Drawing.Point(4, 40)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(320, 399)
        Me.TabPage3.TabIndex = 8
        Me.TabPage3.Text = "9. Adv."
        '
        'GroupBox14
        '
        Me.GroupBox14.Controls.Add(Me.Label48)
        Me.GroupBox14.Controls.Add(Me.TXT_mElastic)
        Me.GroupBox14.Location = New System.Drawing.Point(4, 236)
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.Size = New System.Drawing.Size(310, 75)
        Me.GroupBox14.TabIndex = 9
        Me.GroupBox14.TabStop = False
        Me.GroupBox14.Text = "Elastic Solution Multipliers for 3D loads"
        '
        'Label48
        '
        Me.Label48.Location = New System.Drawing.Point(97, 16)
        Me.Label48.Name = "Label48"
        Me.Label48.Size = New System.Drawing.Size(207, 56)
        Me.Label48.TabIndex = 5
        Me.Label48.Text = "This factor multiplies horizontal footing stresses calculated from elastic surcha" & _
            "rge solutions for infinite space, such as Bousinesq , to account for wall rigidi" & _
            "ty."
        '
        'TXT_mElastic
        '
        Me.TXT_mElastic.Location = New System.Drawing.Point(30, 26)
        Me.TXT_mElastic.Name = "TXT_mElastic"
        Me.TXT_mElastic.Size = New System.Drawing.Size(61, 20)
        Me.TXT_mElastic.TabIndex = 4
        '
        'CHK_ControlESP
        '
        Me.CHK_ControlESP.Location = New System.Drawing.Point(8, 193)
        Me.CHK_ControlESP.Name = "CHK_ControlESP"
        Me.CHK_ControlESP.Size = New System.Drawing.Size(185, 45)
        Me.CHK_ControlESP.TabIndex = 8
        Me.CHK_ControlESP.Text = "Control ESP (Effective Stress Path) for Soil Spring Solutions"
        Me.CHK_ControlESP.UseVisualStyleBackColor = True
        '
        'GroupBox13
        '
        Me.GroupBox13.Controls.Add(Me.TXT_STAT_nIter)
        Me.GroupBox13.Controls.Add(Me.CHK_Stat)
        Me.GroupBox13.Controls.Add(Me.Label45)
        Me.GroupBox13.Controls.Add(Me.CHK_STAT_AutoSTRConfidence)
        Me.GroupBox13.Controls.Add(Me.Label46)
        Me.GroupBox13.Controls.Add(Me.TXT_Confidence)
        Me.GroupBox13.Location = New System.Drawing.Point(3, 32)
        Me.GroupBox13.Name = "GroupBox13"
        Me.GroupBox13.Size = New System.Drawing.Size(314, 159)
        Me.GroupBox13.TabIndex = 7
        Me.GroupBox13.TabStop = False
        Me.GroupBox13.Text = "Statistical Analysis"
        '
        'TXT_STAT_nIter
        '
        Me.TXT_STAT_nIter.Location = New System.Drawing.Point(35, 68)
        Me.TXT_STAT_nIter.Name = "TXT_STAT_nIter"
        Me.TXT_STAT_nIter.Size = New System.Drawing.Size(63, 20)
        Me.TXT_STAT_nIter.TabIndex = 2
        '
        'CHK_Stat
        '
        Me.CHK_Stat.Location = New System.Drawing.Point(6, 16)
        Me.CHK_Stat.Name = "CHK_Stat"
        Me.CHK_Stat.Size = New System.Drawing.Size(296, 46)
        Me.CHK_Stat.TabIndex = 1
        Me.CHK_Stat.Text = "Perform Probabilistic Analysis (Monte Carlo Simumation of Soil Strength & Other So" & _
            "il Parameters, for Soil Types Included in Variation)"
        Me.CHK_Stat.UseVisualStyleBackColor = True
        '
        'Label45
        '
        Me.Label45.AutoSize = True
        Me.Label45.Location = New System.Drawing.Point(97, 112)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(15, 13)
        Me.Label45.TabIndex = 4
        Me.Label45.Text = "%"
        '
        'CHK_STAT_AutoSTRConfidence
        '
        Me.CHK_STAT_AutoSTRConfidence.Location = New System.Drawing.Point(123, 85)
        Me.CHK_STAT_AutoSTRConfidence.Name = "CHK_STAT_AutoSTRConfidence"
        Me.CHK_STAT_AutoSTRConfidence.Size = New System.Drawing.Size(179, 64)
        Me.CHK_STAT_AutoSTRConfidence.TabIndex = 6
        Me.CHK_STAT_AutoSTRConfidence.Text = "When statistical analysis is used. Determine Min Wall Properties from Confidence " & _
            "Level Moments"
        Me.CHK_STAT_AutoSTRConfidence.UseVisualStyleBackColor = True
        '
        'Label46
        '
        Me.Label46.AutoSize = True
        Me.Label46.Location = New System.Drawing.Point(20, 92)
        Me.Label46.Name = "Label46"
        Me.Label46.Size = New System.Drawing.Size(90, 13)
        Me.Label46.TabIndex = 5
        Me.Label46.Text = "Confidence Level"
        '
        'TXT_Confidence
        '
        Me.TXT_Confidence.Location = New System.Drawing.Point(33, 108)
        Me.TXT_Confidence.Name = "TXT_Confidence"
        Me.TXT_Confidence.Size = New System.Drawing.Size(61, 20)
        Me.TXT_Confidence.TabIndex = 3
        '
        'CHK_EstimateCosts
        '
        Me.CHK_EstimateCosts.Location = New System.Drawing.Point(16, 10)
        Me.CHK_EstimateCosts.Name = "CHK_EstimateCosts"
        Me.CHK_EstimateCosts.Size = New System.Drawing.Size(160, 16)
        Me.CHK_EstimateCosts.TabIndex = 0
        Me.CHK_EstimateCosts.Text = "Estimate Costs"
        '
        'GRB_3
        '
        Me.GRB_3.Controls.Add(Me.RB_PrestALL)
        Me.GRB_3.Controls.Add(Me.TXT_Pr2)
        Me.GRB_3.Controls.Add(Me.TXT_Pr1)
        Me.GRB_3.Controls.Add(Me.RB_PrestThisStage)
        Me.GRB_3.Controls.Add(Me.RB_PrestFromTo)
        Me.GRB_3.Location = New System.Drawing.Point(4, 443)
        Me.GRB_3.Name = "GRB_3"
        Me.GRB_3.Size = New System.Drawing.Size(220, 56)
        Me.GRB_3.TabIndex = 29
        Me.GRB_3.TabStop = False
        Me.GRB_3.Text = "Apply Analysis Settings  to Stages"
        '
        'RB_PrestALL
        '
        Me.RB_PrestALL.Location = New System.Drawing.Point(8, 16)
        Me.RB_PrestALL.Name = "RB_PrestALL"
        Me.RB_PrestALL.Size = New System.Drawing.Size(80, 16)
        Me.RB_PrestALL.TabIndex = 4
        Me.RB_PrestALL.Text = "All Stages"
        '
        'TXT_Pr2
        '
        Me.TXT_Pr2.Location = New System.Drawing.Point(160, 32)
        Me.TXT_Pr2.Name = "TXT_Pr2"
        Me.TXT_Pr2.Size = New System.Drawing.Size(48, 20)
        Me.TXT_Pr2.TabIndex = 3
        '
        'TXT_Pr1
        '
        Me.TXT_Pr1.Location = New System.Drawing.Point(88, 32)
        Me.TXT_Pr1.Name = "TXT_Pr1"
        Me.TXT_Pr1.Size = New System.Drawing.Size(48, 20)
        Me.TXT_Pr1.TabIndex = 2
        Me.TXT_Pr1.Text = "1"
        '
        'RB_PrestThisStage
        '
        Me.RB_PrestThisStage.Checked = True
        Me.RB_PrestThisStage.Location = New System.Drawing.Point(88, 16)
        Me.RB_PrestThisStage.Name = "RB_PrestThisStage"
        Me.RB_PrestThisStage.Size = New System.Drawing.Size(120, 16)
        Me.RB_PrestThisStage.TabIndex = 0
        Me.RB_PrestThisStage.TabStop = True
        Me.RB_PrestThisStage.Text = "This Stage Only"
        '
        'RB_PrestFromTo
        '
        Me.RB_PrestFromTo.Location = New System.Drawing.Point(8, 32)
        Me.RB_PrestFromTo.Name = "RB_PrestFromTo"
        Me.RB_PrestFromTo.Size = New System.Drawing.Size(168, 16)
        Me.RB_PrestFromTo.TabIndex = 1
        Me.RB_PrestFromTo.Text = "From Stage                      to"
        '
        'BTNCancel
        '
        Me.BTNCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BTNCancel.Location = New System.Drawing.Point(279, 474)
        Me.BTNCancel.Name = "BTNCancel"
        Me.BTNCancel.Size = New System.Drawing.Size(48, 24)
        Me.BTNCancel.TabIndex = 31
        Me.BTNCancel.Text = "Cancel"
        Me.BTNCancel.UseVisualStyleBackColor = False
        '
        'BTNOk
        '
        Me.BTNOk.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BTNOk.Location = New System.Drawing.Point(230, 474)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(43, 24)
        Me.BTNOk.TabIndex = 30
        Me.BTNOk.Text = "OK"
        Me.BTNOk.UseVisualStyleBackColor = False
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        Me.ErrorProvider1.DataMember = ""
        '
        'FRM_Calculations
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(330, 502)
        Me.Controls.Add(Me.BTNCancel)
        Me.Controls.Add(Me.BTNOk)
        Me.Controls.Add(Me.GRB_3)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.HelpButton = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_Calculations"
        Me.ShowInTaskbar = False
        Me.Text = "Stage Calculations"
        Me.TabControl1.ResumeLayout(False)
        Me.Tab_Method.ResumeLayout(False)
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GRB_Resist.ResumeLayout(False)
        Me.GRB_Resist.PerformLayout()
        Me.GRB_Drive.ResumeLayout(False)
        Me.GRB_Drive.PerformLayout()
        Me.Tab_Cantilever.ResumeLayout(False)
        Me.GRB_Cantilever.ResumeLayout(False)
        Me.Tab_MultiSupport.ResumeLayout(False)
        Me.GroupBox5.ResumeLayout(False)
        Me.GRB_Supports.ResumeLayout(False)
        Me.Tab_Slope.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.Tab_Various.ResumeLayout(False)
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox7.PerformLayout()
        CType(Me.PBX_FS_PAS, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PBX_FS_ROT, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        Me.GroupBox6.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.GroupBox11.ResumeLayout(False)
        Me.GroupBox11.PerformLayout()
        Me.GRP_Seismic_2.ResumeLayout(False)
        Me.GRP_Seismic_2.PerformLayout()
        Me.GRB_Seismic_1.ResumeLayout(False)
        Me.GRB_Seismic_1.PerformLayout()
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.GroupBox14.ResumeLayout(False)
        Me.GroupBox14.PerformLayout()
        Me.GroupBox13.ResumeLayout(False)
        Me.GroupBox13.PerformLayout()
        Me.GRB_3.ResumeLayout(False)
        Me.GRB_3.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
