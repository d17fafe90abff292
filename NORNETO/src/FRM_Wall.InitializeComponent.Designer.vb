Partial Class FRM_Wall
    Inherits System.Windows.Forms.Form

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_Wall))
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.TXT_Delta = New System.Windows.Forms.TextBox()
        Me.TXT_gConc = New System.Windows.Forms.TextBox()
        Me.TXT_gSteel = New System.Windows.Forms.TextBox()
        Me.CHK_Plain = New Elegant.Ui.CheckBox()
        Me.CHK_ThreadPipeRed = New Elegant.Ui.CheckBox()
        Me.CBX_Rtop = New Elegant.Ui.ComboBox()
        Me.CBX_Rbot = New Elegant.Ui.ComboBox()
        Me.CNTM_AddRow = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.AddRowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.LAB_L7 = New System.Windows.Forms.Label()
        Me.TXT_PassElev = New System.Windows.Forms.TextBox()
        Me.CHK_UsePassiveEL = New System.Windows.Forms.CheckBox()
        Me.Label83 = New System.Windows.Forms.Label()
        Me.LAB_L2 = New System.Windows.Forms.Label()
        Me.TXT_Top = New System.Windows.Forms.TextBox()
        Me.LAB_L3 = New System.Windows.Forms.Label()
        Me.TXT_Lwall = New System.Windows.Forms.TextBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.GroupBox14 = New System.Windows.Forms.GroupBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TXT_AdhesionPER = New System.Windows.Forms.TextBox()
        Me.GroupBox9 = New System.Windows.Forms.GroupBox()
        Me.Label107 = New System.Windows.Forms.Label()
        Me.Label106 = New System.Windows.Forms.Label()
        Me.Label105 = New System.Windows.Forms.Label()
        Me.TXT_DFR = New System.Windows.Forms.TextBox()
        Me.TXT_DFRpercent = New System.Windows.Forms.TextBox()
        Me.RB_UseSetD = New System.Windows.Forms.RadioButton()
        Me.RB_UseDpercentage = New System.Windows.Forms.RadioButton()
        Me.RB_IgnoreDFR = New System.Windows.Forms.RadioButton()
        Me.GroupBox7 = New System.Windows.Forms.GroupBox()
        Me.CHK_YesToAll = New System.Windows.Forms.CheckBox()
        Me.CheckBox1 = New System.Windows.Forms.CheckBox()
        Me.CHK_ResetAdjustSurfaces = New System.Windows.Forms.CheckBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.LAB_L11 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TXT_Wnd = New System.Windows.Forms.TextBox()
        Me.Label108 = New System.Windows.Forms.Label()
        Me.CHK_AutoDimension = New System.Windows.Forms.CheckBox()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.GroupBox12 = New System.Windows.Forms.GroupBox()
        Me.LAB_L10 = New System.Windows.Forms.Label()
        Me.TXT_Xwall = New System.Windows.Forms.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.LAB_L9 = New System.Windows.Forms.Label()
        Me.TXT_Y = New System.Windows.Forms.TextBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.GRB_Steel = New System.Windows.Forms.GroupBox()
        Me.LAB_g2 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.CBX_FySteel = New System.Windows.Forms.ComboBox()
        Me.LAB_E2 = New System.Windows.Forms.Label()
        Me.TXT_Esteel = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.LAB_FC3 = New System.Windows.Forms.Label()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.GRB_Conc = New System.Windows.Forms.GroupBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.LAB_g1 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.CBX_fyRebar = New System.Windows.Forms.ComboBox()
        Me.TXT_FcTP = New System.Windows.Forms.TextBox()
        Me.CBX_Fc = New System.Windows.Forms.ComboBox()
        Me.LAB_E1 = New System.Windows.Forms.Label()
        Me.TXT_Econc = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.LAB_Fc1 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.LAB_Fc2 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.PictureBox3 = New System.Windows.Forms.PictureBox()
        Me.GroupBox10 = New System.Windows.Forms.GroupBox()
        Me.CHK_RED_IncreaseSlab = New System.Windows.Forms.CheckBox()
        Me.LAB_D21 = New System.Windows.Forms.Label()
        Me.TXT_RED_DSslab = New System.Windows.Forms.TextBox()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.LAB_D20 = New System.Windows.Forms.Label()
        Me.TXT_RED_Dmax = New System.Windows.Forms.TextBox()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.GroupBox11 = New System.Windows.Forms.GroupBox()
        Me.CHK_Sheet_KeepSameMan = New System.Windows.Forms.CheckBox()
        Me.GRB_KeepSame = New System.Windows.Forms.GroupBox()
        Me.TXT_RED_Dminus = New System.Windows.Forms.TextBox()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TXT_RED_Dplus = New System.Windows.Forms.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.CHK_RED_KeepSame = New System.Windows.Forms.CheckBox()
        Me.GRB_UserBeams = New System.Windows.Forms.GroupBox()
        Me.DGR1 = New System.Windows.Forms.DataGridView()
        Me.USER_Ztop = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.User_Mat = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.User_I = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.User_ERC1 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.User_ERC2 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.COL_TEQ = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.PBX_WallType = New System.Windows.Forms.PictureBox()
        Me.PIC_Draw = New System.Windows.Forms.PictureBox()
        Me.LST = New System.Windows.Forms.ListBox()
        Me.Label35 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.LAB_D23 = New System.Windows.Forms.Label()
        Me.LAB_A6 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.LAB_D22 = New System.Windows.Forms.Label()
        Me.Label64 = New System.Windows.Forms.Label()
        Me.Label79 = New System.Windows.Forms.Label()
        Me.Label46 = New System.Windows.Forms.Label()
        Me.Label49 = New System.Windows.Forms.Label()
        Me.LAB_A4 = New System.Windows.Forms.Label()
        Me.LAB_D18 = New System.Windows.Forms.Label()
        Me.Label62 = New System.Windows.Forms.Label()
        Me.LAB_D17 = New System.Windows.Forms.Label()
        Me.Label80 = New System.Windows.Forms.Label()
        Me.LAB_A3 = New System.Windows.Forms.Label()
        Me.Label58 = New System.Windows.Forms.Label()
        Me.Label60 = New System.Windows.Forms.Label()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.Label61 = New System.Windows.Forms.Label()
        Me.D_rt = New System.Windows.Forms.Label()
        Me.D_D = New System.Windows.Forms.Label()
        Me.LAB_D8 = New System.Windows.Forms.Label()
        Me.LAB_D1 = New System.Windows.Forms.Label()
        Me.D_Zyy = New System.Windows.Forms.Label()
        Me.Label39 = New System.Windows.Forms.Label()
        Me.LAB_SX4 = New System.Windows.Forms.Label()
        Me.LAB_A1 = New System.Windows.Forms.Label()
        Me.LAB_SX3 = New System.Windows.Forms.Label()
        Me.D_Ixx = New System.Windows.Forms.Label()
        Me.D_Zxx = New System.Windows.Forms.Label()
        Me.LAB_I1 = New System.Windows.Forms.Label()
        Me.D_Cw = New System.Windows.Forms.Label()
        Me.LAB_Cw = New System.Windows.Forms.Label()
        Me.LAB_I2 = New System.Windows.Forms.Label()
        Me.D_Iyy = New System.Windows.Forms.Label()
        Me.LAB_I3 = New System.Windows.Forms.Label()
        Me.D_Sxx = New System.Windows.Forms.Label()
        Me.D_J = New System.Windows.Forms.Label()
        Me.LAB_SX1 = New System.Windows.Forms.Label()
        Me.LAB_WL1 = New System.Windows.Forms.Label()
        Me.Label98 = New System.Windows.Forms.Label()
        Me.LAB_SX2 = New System.Windows.Forms.Label()
        Me.D_Syy = New System.Windows.Forms.Label()
        Me.D_ry = New System.Windows.Forms.Label()
        Me.D_bf = New System.Windows.Forms.Label()
        Me.LAB_D5 = New System.Windows.Forms.Label()
        Me.LAB_D2 = New System.Windows.Forms.Label()
        Me.LAB_D3 = New System.Windows.Forms.Label()
        Me.TXT_tfLab = New System.Windows.Forms.Label()
        Me.D_rx = New System.Windows.Forms.Label()
        Me.LAB_D4 = New System.Windows.Forms.Label()
        Me.PICB_Steel_Ibeam = New System.Windows.Forms.PictureBox()
        Me.LabelTw = New System.Windows.Forms.Label()
        Me.LAB_D7 = New System.Windows.Forms.Label()
        Me.LAB_D6 = New System.Windows.Forms.Label()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.TXT_SheetInfo = New System.Windows.Forms.Label()
        Me.PictureBox2 = New System.Windows.Forms.PictureBox()
        Me.Label56 = New System.Windows.Forms.Label()
        Me.LAB_D9 = New System.Windows.Forms.Label()
        Me.LAB_D12 = New System.Windows.Forms.Label()
        Me.Label54 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.LAB_AL1 = New System.Windows.Forms.Label()
        Me.LAB_D11 = New System.Windows.Forms.Label()
        Me.Label52 = New System.Windows.Forms.Label()
        Me.Label40 = New System.Windows.Forms.Label()
        Me.LAB_IL1 = New System.Windows.Forms.Label()
        Me.LAB_D10 = New System.Windows.Forms.Label()
        Me.Label48 = New System.Windows.Forms.Label()
        Me.Label42 = New System.Windows.Forms.Label()
        Me.LAB_SXL1 = New System.Windows.Forms.Label()
        Me.LAB_D15 = New System.Windows.Forms.Label()
        Me.Label76 = New System.Windows.Forms.Label()
        Me.Label66 = New System.Windows.Forms.Label()
        Me.LAB_D13 = New System.Windows.Forms.Label()
        Me.LAB_D16 = New System.Windows.Forms.Label()
        Me.Label74 = New System.Windows.Forms.Label()
        Me.Label68 = New System.Windows.Forms.Label()
        Me.LAB_A2 = New System.Windows.Forms.Label()
        Me.LAB_D14 = New System.Windows.Forms.Label()
        Me.Label72 = New System.Windows.Forms.Label()
        Me.Label70 = New System.Windows.Forms.Label()
        Me.Label71 = New System.Windows.Forms.Label()
        Me.PictureBox4 = New System.Windows.Forms.PictureBox()
        Me.GRB_Steel2 = New System.Windows.Forms.GroupBox()
        Me.CBX_SteelMat = New Elegant.Ui.ComboBox()
        Me.GRB_Conc2 = New System.Windows.Forms.GroupBox()
        Me.PAN_ConcreteMat = New System.Windows.Forms.Panel()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.CBX_ConcMat = New Elegant.Ui.ComboBox()
        Me.PAN_RebarMAT = New System.Windows.Forms.Panel()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.CBX_RebarMat = New Elegant.Ui.ComboBox()
        Me.Label38 = New System.Windows.Forms.Label()
        Me.LAB_L8 = New System.Windows.Forms.Label()
        Me.Label103 = New System.Windows.Forms.Label()
        Me.EfgGroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RBTN_Paste = New Elegant.Ui.Button()
        Me.RBTN_Copy = New Elegant.Ui.Button()
        Me.RBTN_DEL = New Elegant.Ui.Button()
        Me.RBTN_New = New Elegant.Ui.Button()
        Me.FormFrameSkinner1 = New Elegant.Ui.FormFrameSkinner()
        Me.TabControl2 = New System.Windows.Forms.TabControl()
        Me.TabPageGen = New System.Windows.Forms.TabPage()
        Me.GRB_PileOffset = New System.Windows.Forms.GroupBox()
        Me.CHK_PileOffsetRigidBehavior = New Elegant.Ui.CheckBox()
        Me.Label75 = New System.Windows.Forms.Label()
        Me.TXT_PileOffsetFactor = New Elegant.Ui.TextBox()
        Me.Label77 = New System.Windows.Forms.Label()
        Me.LAB_L15 = New System.Windows.Forms.Label()
        Me.TXT_PileOffset = New Elegant.Ui.TextBox()
        Me.Label73 = New System.Windows.Forms.Label()
        Me.CHK_UsePileOffset = New Elegant.Ui.CheckBox()
        Me.Panel4 = New System.Windows.Forms.Panel()
        Me.EfgGroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Button3 = New Elegant.Ui.Button()
        Me.LAB_L20 = New System.Windows.Forms.Label()
        Me.TXT_Swater = New Elegant.Ui.TextBox()
        Me.Label87 = New System.Windows.Forms.Label()
        Me.BTN_WhatIs_Spas = New Elegant.Ui.Button()
        Me.Button2 = New Elegant.Ui.Button()
        Me.BTN_Spass = New Elegant.Ui.Button()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.LAB_L6 = New System.Windows.Forms.Label()
        Me.TXT_Sact = New Elegant.Ui.TextBox()
        Me.TXT_Spas = New Elegant.Ui.TextBox()
        Me.LAB_L5 = New System.Windows.Forms.Label()
        Me.LAB_L1 = New System.Windows.Forms.Label()
        Me.TXT_Swall = New Elegant.Ui.TextBox()
        Me.TXT_Dwall = New Elegant.Ui.TextBox()
        Me.LAB_L4 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.Label85 = New System.Windows.Forms.Label()
        Me.EfgGroupBox6 = New System.Windows.Forms.GroupBox()
        Me.EfgGroupBox4 = New System.Windows.Forms.GroupBox()
        Me.PAN_SteelBeam = New System.Windows.Forms.Panel()
        Me.Label59 = New Elegant.Ui.Label()
        Me.CBX_SoldierPile1 = New System.Windows.Forms.ComboBox()
        Me.PAN_SheetPile = New System.Windows.Forms.Panel()
        Me.Label50 = New Elegant.Ui.Label()
        Me.CBX_SheetPile1 = New Elegant.Ui.ComboBox()
        Me.BTN_Edit_RT_Wall = New Elegant.Ui.Button()
        Me.EfgGroupBox3 = New System.Windows.Forms.GroupBox()
        Me.TXT_Name = New Elegant.Ui.TextBox()
        Me.EfgGroupBox2 = New System.Windows.Forms.GroupBox()
        Me.GAL_SoldierPiles = New Elegant.Ui.Gallery()
        Me.TXT_WallType = New System.Windows.Forms.Label()
        Me.TabPageSP = New System.Windows.Forms.TabPage()
        Me.Panel5 = New System.Windows.Forms.Panel()
        Me.EfgGroupBox9 = New System.Windows.Forms.GroupBox()
        Me.TXT_SP_Clays_M = New Elegant.Ui.TextBox()
        Me.CHK_SP_ClaysIgnore = New Elegant.Ui.CheckBox()
        Me.CHK_ManualEdit = New Elegant.Ui.CheckBox()
        Me.GRB_SoldierPiles = New System.Windows.Forms.GroupBox()
        Me.PICB_Steel_Channel = New System.Windows.Forms.PictureBox()
        Me.PICB_Steel_Pipe = New System.Windows.Forms.PictureBox()
        Me.Pan_Ibeam2 = New System.Windows.Forms.Panel()
        Me.TXT_TwSP = New Elegant.Ui.TextBox()
        Me.BTN_Recalculate = New Elegant.Ui.Button()
        Me.TXT_WSP = New Elegant.Ui.TextBox()
        Me.TXT_rTSP = New Elegant.Ui.TextBox()
        Me.TXT_CwSP = New Elegant.Ui.TextBox()
        Me.TXT_JSP = New Elegant.Ui.TextBox()
        Me.TXT_kSP = New Elegant.Ui.TextBox()
        Me.TXT_ZyySP = New Elegant.Ui.TextBox()
        Me.TXT_rYSP = New Elegant.Ui.TextBox()
        Me.TXT_SyySP = New Elegant.Ui.TextBox()
        Me.TXT_IyySP = New Elegant.Ui.TextBox()
        Me.TXT_tfSP = New Elegant.Ui.TextBox()
        Me.TXT_Asp = New Elegant.Ui.TextBox()
        Me.TXT_ZxxSP = New Elegant.Ui.TextBox()
        Me.TXT_rXSP = New Elegant.Ui.TextBox()
        Me.TXT_SxxSP = New Elegant.Ui.TextBox()
        Me.TXT_IxxSP = New Elegant.Ui.TextBox()
        Me.TXT_Bfsp = New Elegant.Ui.TextBox()
        Me.PAN_Ibeam1 = New System.Windows.Forms.Panel()
        Me.TXT_Dsp = New Elegant.Ui.TextBox()
        Me.GRB_SoldierPiles2 = New System.Windows.Forms.GroupBox()
        Me.GRB_SteelBeamSec = New System.Windows.Forms.GroupBox()
        Me.BTN_Beam_Reload = New Elegant.Ui.Button()
        Me.Label1 = New Elegant.Ui.Label()
        Me.CBX_SteelSection = New System.Windows.Forms.ComboBox()
        Me.GRB_DoubleChannelOptions = New System.Windows.Forms.GroupBox()
        Me.TXT_Channels_s = New Elegant.Ui.TextBox()
        Me.CHK_UseDoubleChannel = New Elegant.Ui.CheckBox()
        Me.Label78 = New System.Windows.Forms.Label()
        Me.LAB_DX50 = New System.Windows.Forms.Label()
        Me.GRB_PipeOptions = New System.Windows.Forms.GroupBox()
        Me.CHK_PipesIncludeConcreteCap = New Elegant.Ui.CheckBox()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.BTN_Pipe_ApplySection = New Elegant.Ui.Button()
        Me.RB_PipeType_0 = New Elegant.Ui.RadioButton()
        Me.CBX_Pipe = New System.Windows.Forms.ComboBox()
        Me.RB_PipeType1 = New Elegant.Ui.RadioButton()
        Me.PAN_PipeType0 = New System.Windows.Forms.Panel()
        Me.LAB_DX60 = New System.Windows.Forms.Label()
        Me.TXT_Pipe_Tp = New Elegant.Ui.TextBox()
        Me.Label84 = New System.Windows.Forms.Label()
        Me.LAB_DX61 = New System.Windows.Forms.Label()
        Me.TXT_Pipe_OD = New Elegant.Ui.TextBox()
        Me.Label81 = New System.Windows.Forms.Label()
        Me.LAB_Pipe = New System.Windows.Forms.Label()
        Me.CHK_FillConc = New Elegant.Ui.CheckBox()
        Me.GroupBox15 = New System.Windows.Forms.GroupBox()
        Me.PAN_PipeThreadReduce = New System.Windows.Forms.Panel()
        Me.Label36 = New System.Windows.Forms.Label()
        Me.TXT_ThreadReduce = New Elegant.Ui.TextBox()
        Me.GRB_UnbracedLengthOptions = New System.Windows.Forms.GroupBox()
        Me.TXT_Lb = New Elegant.Ui.TextBox()
        Me.Label55 = New System.Windows.Forms.Label()
        Me.TXT_LxUnbrace1 = New Elegant.Ui.TextBox()
        Me.Label57 = New System.Windows.Forms.Label()
        Me.GRB_PipeConcreteEffective = New System.Windows.Forms.GroupBox()
        Me.CHK_UseCover = New Elegant.Ui.CheckBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TXT_ConcIeffect = New Elegant.Ui.TextBox()
        Me.Label47 = New System.Windows.Forms.Label()
        Me.PAN_SPcover = New System.Windows.Forms.Panel()
        Me.LAB_DX55 = New System.Windows.Forms.Label()
        Me.Label86 = New System.Windows.Forms.Label()
        Me.TXT_SPcover = New Elegant.Ui.TextBox()
        Me.TabPageSheet = New System.Windows.Forms.TabPage()
        Me.GRB_SheetPiles = New System.Windows.Forms.GroupBox()
        Me.Label65 = New System.Windows.Forms.Label()
        Me.TXT_LxUnbrace2 = New Elegant.Ui.TextBox()
        Me.Label67 = New System.Windows.Forms.Label()
        Me.TXT_AlphaSheet = New Elegant.Ui.TextBox()
        Me.Label51 = New System.Windows.Forms.Label()
        Me.Label53 = New System.Windows.Forms.Label()
        Me.Button1 = New Elegant.Ui.Button()
        Me.TXT_TwSheet = New Elegant.Ui.TextBox()
        Me.TXT_TfSheet = New Elegant.Ui.TextBox()
        Me.TXT_Asheet = New Elegant.Ui.TextBox()
        Me.TXT_SxxSheet = New Elegant.Ui.TextBox()
        Me.TXT_IxxSheet = New Elegant.Ui.TextBox()
        Me.TXT_bSheet = New Elegant.Ui.TextBox()
        Me.TXT_hSheet = New Elegant.Ui.TextBox()
        Me.GRB_SheetPiles1 = New System.Windows.Forms.GroupBox()
        Me.CBX_SheetPile = New Elegant.Ui.ComboBox()
        Me.Label43 = New Elegant.Ui.Label()
        Me.TabPageConc = New System.Windows.Forms.TabPage()
        Me.EfgGroupBox7 = New System.Windows.Forms.GroupBox()
        Me.TXT_Cbot = New Elegant.Ui.TextBox()
        Me.TXT_Ctop = New Elegant.Ui.TextBox()
        Me.TXT_AsBot = New Elegant.Ui.TextBox()
        Me.TXT_AsTop = New Elegant.Ui.TextBox()
        Me.TXT_NRbot = New Elegant.Ui.TextBox()
        Me.TXT_NRtop = New Elegant.Ui.TextBox()
        Me.EfgGroupBox8 = New System.Windows.Forms.GroupBox()
        Me.Panel_ShearR = New System.Windows.Forms.Panel()
        Me.CBX_Rv = New Elegant.Ui.ComboBox()
        Me.TXT_RV_sH = New Elegant.Ui.TextBox()
        Me.TXT_RV_sV = New Elegant.Ui.TextBox()
        Me.TXT_RV_As = New Elegant.Ui.TextBox()
        Me.CHK_TreatAsSlab = New Elegant.Ui.CheckBox()
        Me.CHK_IsSpiral = New Elegant.Ui.CheckBox()
        Me.GRB_Rebar2 = New System.Windows.Forms.GroupBox()
        Me.PAN_ConcreteRect = New System.Windows.Forms.Panel()
        Me.PAN_Tpanel = New System.Windows.Forms.Panel()
        Me.TXT_tf = New Elegant.Ui.TextBox()
        Me.TXT_Bw = New Elegant.Ui.TextBox()
        Me.TXT_Bf = New Elegant.Ui.TextBox()
        Me.TXT_Ixx = New Elegant.Ui.TextBox()
        Me.TXT_Afix = New Elegant.Ui.TextBox()
        Me.TXT_D = New Elegant.Ui.TextBox()
        Me.GRB_Rebar1 = New System.Windows.Forms.GroupBox()
        Me.CHK_UseMultipleReinforcements = New Elegant.Ui.CheckBox()
        Me.RB_IsCustom = New Elegant.Ui.RadioButton()
        Me.RB_IsTslab = New Elegant.Ui.RadioButton()
        Me.RB_IsRect = New Elegant.Ui.RadioButton()
        Me.Panel6 = New System.Windows.Forms.Panel()
        Me.PAN_ShearPics = New System.Windows.Forms.Panel()
        Me.LAB_TopView = New System.Windows.Forms.Label()
        Me.PIC_Shear_ViewElev = New System.Windows.Forms.PictureBox()
        Me.PIC_Shear_ViewTop = New System.Windows.Forms.PictureBox()
        Me.Label82 = New System.Windows.Forms.Label()
        Me.TabPageMultipleReinforcement = New System.Windows.Forms.TabPage()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.DGV_MultipleReinforcement = New System.Windows.Forms.DataGridView()
        Me.COL_RL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_LBAR = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.COL_L_Nb = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_L_As = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_L_c = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_R_Bar = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.COL_R_Nbars = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_R_As = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_R_c = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_RV_Include = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.COL_RV_Bar = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.COL_RV_As = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_RV_Sh = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_RV_Sv = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_UseMulti = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.COL_EditMulti = New System.Windows.Forms.DataGridViewButtonColumn()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.BTN_MR_Delete = New Elegant.Ui.Button()
        Me.BTN_MR_Add = New Elegant.Ui.Button()
        Me.TabPage_Lag = New System.Windows.Forms.TabPage()
        Me.EFG_Lag_4 = New System.Windows.Forms.GroupBox()
        Me.LST_LagPosition = New Elegant.Ui.ComboBox()
        Me.EFG_Lag_3 = New System.Windows.Forms.GroupBox()
        Me.BTN_ConcLag_Edit = New Elegant.Ui.Button()
        Me.Label45 = New Elegant.Ui.Label()
        Me.LAB_DX40 = New Elegant.Ui.Label()
        Me.RTXT_LagArch = New Elegant.Ui.TextBox()
        Me.RTXT_ConcLag_T = New Elegant.Ui.TextBox()
        Me.CBX_ConcLag = New Elegant.Ui.ComboBox()
        Me.Label37 = New Elegant.Ui.Label()
        Me.Label33 = New Elegant.Ui.Label()
        Me.Label34 = New Elegant.Ui.Label()
        Me.EFG_Lag_2 = New System.Windows.Forms.GroupBox()
        Me.Label69 = New Elegant.Ui.Label()
        Me.CBX_Timber = New Elegant.Ui.ComboBox()
        Me.LAB_DX41 = New Elegant.Ui.Label()
        Me.RTXT_TimberLag_T = New Elegant.Ui.TextBox()
        Me.BTN_TimberLag_Edit = New Elegant.Ui.Button()
        Me.CBX_TimberLag = New Elegant.Ui.ComboBox()
        Me.Label28 = New Elegant.Ui.Label()
        Me.Label27 = New Elegant.Ui.Label()
        Me.EFG_Lag_0 = New System.Windows.Forms.GroupBox()
        Me.RB_Lag_Concrete = New Elegant.Ui.RadioButton()
        Me.RB_Lag_Timber = New Elegant.Ui.RadioButton()
        Me.TabPageDraw = New System.Windows.Forms.TabPage()
        Me.CHK_UseReinf = New Elegant.Ui.CheckBox()
        Me.RB_RT_Wall = New Elegant.Ui.RadioButton()
        Me.RB_Custom = New Elegant.Ui.RadioButton()
        Me.RB_SPTCWall = New Elegant.Ui.RadioButton()
        Me.RB_DiaphragmWall = New Elegant.Ui.RadioButton()
        Me.RB_TangentPile = New Elegant.Ui.RadioButton()
        Me.RB_SecantPile = New Elegant.Ui.RadioButton()
        Me.RB_SheetPile = New Elegant.Ui.RadioButton()
        Me.RB_SoldierPile = New Elegant.Ui.RadioButton()
        Me.CHK_IsChannel = New Elegant.Ui.CheckBox()
        Me.CHK_IsPipe = New Elegant.Ui.CheckBox()
        Me.ImageList2 = New System.Windows.Forms.ImageList(Me.components)
        Me.CNTM_Spass = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.SpassiveSWallToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Spassive3XDSWallToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Spassive25DSwallToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Spassive20DSwallToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Spassive30BfSwallToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Spassive25BfSwallToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Spassive20BfSwallToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Spassive10BfSwallToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CNTM_Sact = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.Sact_Swall = New System.Windows.Forms.ToolStripMenuItem()
        Me.Sact_10Swall = New System.Windows.Forms.ToolStripMenuItem()
        Me.Sact_15Swall = New System.Windows.Forms.ToolStripMenuItem()
        Me.Sact_20Swall = New System.Windows.Forms.ToolStripMenuItem()
        Me.Sact_25Swall = New System.Windows.Forms.ToolStripMenuItem()
        Me.Sact_30Swall = New System.Windows.Forms.ToolStripMenuItem()
        Me.Sact_Spass = New System.Windows.Forms.ToolStripMenuItem()
        Me.Sactive10BfSWallToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Sactive20BfSwallToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Sactive30BfSwallToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.Panel_temp = New System.Windows.Forms.Panel()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.IMGL_ShearElev = New System.Windows.Forms.ImageList(Me.components)
        Me.IMGL_ShearTop = New System.Windows.Forms.ImageList(Me.components)
        Me.CNTM_Swater = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.FlangeSizeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.PileDiameterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.WallSpacingcontinuousWallsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.BTNOk = New System.Windows.Forms.Button()
        Me.BTNCancel = New System.Windows.Forms.Button()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.CNTM_AddRow.SuspendLayout()
        Me.GroupBox14.SuspendLayout()
        Me.GroupBox9.SuspendLayout()
        Me.GroupBox7.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox12.SuspendLayout()
        Me.GRB_Steel.SuspendLayout()
        Me.GRB_Conc.SuspendLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox10.SuspendLayout()
        Me.GroupBox11.SuspendLayout()
        Me.GRB_KeepSame.SuspendLayout()
        Me.GRB_UserBeams.SuspendLayout()
        CType(Me.DGR1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PBX_WallType, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PIC_Draw, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PICB_Steel_Ibeam, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GRB_Steel2.SuspendLayout()
        Me.GRB_Conc2.SuspendLayout()
        Me.PAN_ConcreteMat.SuspendLayout()
        Me.PAN_RebarMAT.SuspendLayout()
        Me.EfgGroupBox1.SuspendLayout()
        Me.TabControl2.SuspendLayout()
        Me.TabPageGen.SuspendLayout()
        Me.GRB_PileOffset.SuspendLayout()
        Me.Panel4.SuspendLayout()
        Me.EfgGroupBox5.SuspendLayout()
        Me.EfgGroupBox6.SuspendLayout()
        Me.EfgGroupBox4.SuspendLayout()
        Me.PAN_SteelBeam.SuspendLayout()
        Me.PAN_SheetPile.SuspendLayout()
        Me.EfgGroupBox3.SuspendLayout()
        Me.EfgGroupBox2.SuspendLayout()
        CType(Me.GAL_SoldierPiles, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.GAL_SoldierPiles.Popup, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageSP.SuspendLayout()
        Me.Panel5.SuspendLayout()
        Me.EfgGroupBox9.SuspendLayout()
        Me.GRB_SoldierPiles.SuspendLayout()
        CType(Me.PICB_Steel_Channel, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PICB_Steel_Pipe, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Pan_Ibeam2.SuspendLayout()
        Me.PAN_Ibeam1.SuspendLayout()
        Me.GRB_SoldierPiles2.SuspendLayout()
        Me.GRB_SteelBeamSec.SuspendLayout()
        Me.GRB_DoubleChannelOptions.SuspendLayout()
        Me.GRB_PipeOptions.SuspendLayout()
        Me.Panel3.SuspendLayout()
        Me.PAN_PipeType0.SuspendLayout()
        Me.GroupBox15.SuspendLayout()
        Me.PAN_PipeThreadReduce.SuspendLayout()
        Me.GRB_UnbracedLengthOptions.SuspendLayout()
        Me.GRB_PipeConcreteEffective.SuspendLayout()
        Me.PAN_SPcover.SuspendLayout()
        Me.TabPageSheet.SuspendLayout()
        Me.GRB_SheetPiles.SuspendLayout()
        Me.GRB_SheetPiles1.SuspendLayout()
        Me.TabPageConc.SuspendLayout()
        Me.EfgGroupBox7.SuspendLayout()
        Me.EfgGroupBox8.SuspendLayout()
        Me.Panel_ShearR.SuspendLayout()
        Me.GRB_Rebar2.SuspendLayout()
        Me.PAN_ConcreteRect.SuspendLayout()
        Me.PAN_Tpanel.SuspendLayout()
        Me.GRB_Rebar1.SuspendLayout()
        Me.Panel6.SuspendLayout()
        Me.PAN_ShearPics.SuspendLayout()
        CType(Me.PIC_Shear_ViewElev, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PIC_Shear_ViewTop, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPageMultipleReinforcement.SuspendLayout()
        Me.Panel2.SuspendLayout()
        CType(Me.DGV_MultipleReinforcement, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.TabPage_Lag.SuspendLayout()
        Me.EFG_Lag_4.SuspendLayout()
        Me.EFG_Lag_3.SuspendLayout()
        Me.EFG_Lag_2.SuspendLayout()
        Me.EFG_Lag_0.SuspendLayout()
        Me.TabPageDraw.SuspendLayout()
        Me.CNTM_Spass.SuspendLayout()
        Me.CNTM_Sact.SuspendLayout()
        Me.Panel_temp.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.CNTM_Swater.SuspendLayout()
        Me.SuspendLayout()
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        Me.ErrorProvider1.DataMember = ""
        '
        'TXT_Delta
        '
        Me.TXT_Delta.Location = New System.Drawing.Point(152, 40)
        Me.TXT_Delta.Name = "TXT_Delta"
        Me.TXT_Delta.Size = New System.Drawing.Size(65, 20)
        Me.TXT_Delta.TabIndex = 4
        Me.TXT_Delta.Text = "1"
        Me.ToolTip1.SetToolTip(Me.TXT_Delta, "Used for soil spring solution")
        '
        'TXT_gConc
        '
        Me.TXT_gConc.Enabled = False
        Me.TXT_gConc.Location = New System.Drawing.Point(258, 91)
        Me.TXT_gConc.Name = "TXT_gConc"
        Me.TXT_gConc.Size = New System.Drawing.Size(85, 20)
        Me.TXT_gConc.TabIndex = 21
        Me.ToolTip1.SetToolTip(Me.TXT_gConc, "unit weight of concrete")
        '
        'TXT_gSteel
        '
        Me.TXT_gSteel.Enabled = False
        Me.TXT_gSteel.Location = New System.Drawing.Point(27, 71)
        Me.TXT_gSteel.Name = "TXT_gSteel"
        Me.TXT_gSteel.Size = New System.Drawing.Size(86, 20)
        Me.TXT_gSteel.TabIndex = 24
        Me.ToolTip1.SetToolTip(Me.TXT_gSteel, "unit weight of steel")
        '
        'CHK_Plain
        '
        Me.CHK_Plain.Id = "1279d3d2-6934-467f-9aba-814fa07f1264"
        Me.CHK_Plain.Location = New System.Drawing.Point(7, 239)
        Me.CHK_Plain.Name = "CHK_Plain"
        Me.CHK_Plain.Size = New System.Drawing.Size(130, 23)
        Me.CHK_Plain.TabIndex = 13
        Me.CHK_Plain.Text = "Use plain concrete"
        Me.ToolTip1.SetToolTip(Me.CHK_Plain, "When checked, both rebars and beams are ignored.")
        Me.CHK_Plain.WordWrap = True
        '
        'CHK_ThreadPipeRed
        '
        Me.CHK_ThreadPipeRed.Id = "529a8e1e-25a4-4cfb-b34b-3feabbe36c72"
        Me.CHK_ThreadPipeRed.Location = New System.Drawing.Point(7, 13)
        Me.CHK_ThreadPipeRed.Name = "CHK_ThreadPipeRed"
        Me.CHK_ThreadPipeRed.Size = New System.Drawing.Size(336, 24)
        Me.CHK_ThreadPipeRed.TabIndex = 0
        Me.CHK_ThreadPipeRed.Text = "Reduce steel pipe capacity due to threads"
        Me.ToolTip1.SetToolTip(Me.CHK_ThreadPipeRed, "Use this option to reduce section modulus and area ")
        '
        'CBX_Rtop
        '
        Me.CBX_Rtop.BackColor = System.Drawing.SystemColors.Window
        Me.CBX_Rtop.DrawMode = System.Windows.Forms.DrawMode.Normal
        Me.CBX_Rtop.DroppedDown = False
        Me.CBX_Rtop.FormatInfo = Nothing
        Me.CBX_Rtop.FormatString = ""
        Me.CBX_Rtop.FormattingEnabled = False
        Me.CBX_Rtop.Id = "238fe612-6d0c-460a-b64c-dc373406bd72"
        Me.CBX_Rtop.Location = New System.Drawing.Point(153, 33)
        Me.CBX_Rtop.Name = "CBX_Rtop"
        Me.CBX_Rtop.Size = New System.Drawing.Size(60, 21)
        Me.CBX_Rtop.Sorted = False
        Me.CBX_Rtop.TabIndex = 67
        Me.CBX_Rtop.TextEditorWidth = 40
        Me.ToolTip1.SetToolTip(Me.CBX_Rtop, "#US, D=Metric")
        '
        'CBX_Rbot
        '
        Me.CBX_Rbot.BackColor = System.Drawing.SystemColors.Window
        Me.CBX_Rbot.DrawMode = System.Windows.Forms.DrawMode.Normal
        Me.CBX_Rbot.DroppedDown = False
        Me.CBX_Rbot.FormatInfo = Nothing
        Me.CBX_Rbot.FormatString = ""
        Me.CBX_Rbot.FormattingEnabled = False
        Me.CBX_Rbot.Id = "6fcc1866-bc32-4e3c-ace1-5a94d8eb79e0"
        Me.CBX_Rbot.Location = New System.Drawing.Point(155, 78)
        Me.CBX_Rbot.Name = "CBX_Rbot"
        Me.CBX_Rbot.Size = New System.Drawing.Size(58, 21)
        Me.CBX_Rbot.Sorted = False
        Me.CBX_Rbot.TabIndex = 68
        Me.CBX_Rbot.TextEditorWidth = 40
        Me.ToolTip1.SetToolTip(Me.CBX_Rbot, "#US, D=Metric")
        '
        'CNTM_AddRow
        '
        Me.CNTM_AddRow.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AddRowToolStripMenuItem})
        Me.CNTM_AddRow.Name = "CNTM_AddRow"
        Me.CNTM_AddRow.Size = New System.Drawing.Size(123, 26)
        '
        'AddRowToolStripMenuItem
        '
        Me.AddRowToolStripMenuItem.Name = "AddRowToolStripMenuItem"
        Me.AddRowToolStripMenuItem.Size = New System.Drawing.Size(122, 22)
        Me.AddRowToolStripMenuItem.Text = "Add Row"
        '
        'LAB_L7
        '
        Me.LAB_L7.Location = New System.Drawing.Point(248, 62)
        Me.LAB_L7.Name = "LAB_L7"
        Me.LAB_L7.Size = New System.Drawing.Size(24, 16)
        Me.LAB_L7.TabIndex = 17
        Me.LAB_L7.Text = "ft"
        '
        'TXT_PassElev
        '
        Me.TXT_PassElev.Enabled = False
        Me.TXT_PassElev.Location = New System.Drawing.Point(200, 62)
        Me.TXT_PassElev.Name = "TXT_PassElev"
        Me.TXT_PassElev.Size = New System.Drawing.Size(48, 20)
        Me.TXT_PassElev.TabIndex = 16
        '
        'CHK_UsePassiveEL
        '
        Me.CHK_UsePassiveEL.Enabled = False
        Me.CHK_UsePassiveEL.Location = New System.Drawing.Point(123, 42)
        Me.CHK_UsePassiveEL.Name = "CHK_UsePassiveEL"
        Me.CHK_UsePassiveEL.Size = New System.Drawing.Size(137, 40)
        Me.CHK_UsePassiveEL.TabIndex = 15
        Me.CHK_UsePassiveEL.Text = "Use custom passive Elev. "
        '
        'Label83
        '
        Me.Label83.Location = New System.Drawing.Point(3, 42)
        Me.Label83.Name = "Label83"
        Me.Label83.Size = New System.Drawing.Size(49, 16)
        Me.Label83.TabIndex = 14
        Me.Label83.Text = "Top EL."
        Me.Label83.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LAB_L2
        '
        Me.LAB_L2.Location = New System.Drawing.Point(100, 42)
        Me.LAB_L2.Name = "LAB_L2"
        Me.LAB_L2.Size = New System.Drawing.Size(23, 16)
        Me.LAB_L2.TabIndex = 13
        Me.LAB_L2.Text = "ft"
        '
        'TXT_Top
        '
        Me.TXT_Top.Location = New System.Drawing.Point(52, 42)
        Me.TXT_Top.Name = "TXT_Top"
        Me.TXT_Top.Size = New System.Drawing.Size(48, 20)
        Me.TXT_Top.TabIndex = 12
        Me.TXT_Top.Text = "0"
        '
        'LAB_L3
        '
        Me.LAB_L3.Location = New System.Drawing.Point(100, 66)
        Me.LAB_L3.Name = "LAB_L3"
        Me.LAB_L3.Size = New System.Drawing.Size(23, 16)
        Me.LAB_L3.TabIndex = 5
        Me.LAB_L3.Text = "ft"
        '
        'TXT_Lwall
        '
        Me.TXT_Lwall.Location = New System.Drawing.Point(52, 66)
        Me.TXT_Lwall.Name = "TXT_Lwall"
        Me.TXT_Lwall.Size = New System.Drawing.Size(48, 20)
        Me.TXT_Lwall.TabIndex = 4
        Me.TXT_Lwall.Text = "0"
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(3, 66)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(49, 16)
        Me.Label19.TabIndex = 3
        Me.Label19.Text = "Depth L"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GroupBox14
        '
        Me.GroupBox14.Controls.Add(Me.Label14)
        Me.GroupBox14.Controls.Add(Me.TXT_AdhesionPER)
        Me.GroupBox14.Location = New System.Drawing.Point(7, 339)
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.Size = New System.Drawing.Size(398, 36)
        Me.GroupBox14.TabIndex = 6
        Me.GroupBox14.TabStop = False
        Me.GroupBox14.Text = "Adhesion Modification (Base shear of retaining walls)"
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(198, 16)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(177, 18)
        Me.Label14.TabIndex = 7
        Me.Label14.Text = "% of c' of Su for cohesive soils"
        '
        'TXT_AdhesionPER
        '
        Me.TXT_AdhesionPER.Location = New System.Drawing.Point(158, 14)
        Me.TXT_AdhesionPER.Name = "TXT_AdhesionPER"
        Me.TXT_AdhesionPER.Size = New System.Drawing.Size(40, 20)
        Me.TXT_AdhesionPER.TabIndex = 6
        Me.TXT_AdhesionPER.Text = "66"
        Me.TXT_AdhesionPER.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'GroupBox9
        '
        Me.GroupBox9.Controls.Add(Me.Label107)
        Me.GroupBox9.Controls.Add(Me.Label106)
        Me.GroupBox9.Controls.Add(Me.Label105)
        Me.GroupBox9.Controls.Add(Me.TXT_DFR)
        Me.GroupBox9.Controls.Add(Me.TXT_DFRpercent)
        Me.GroupBox9.Controls.Add(Me.RB_UseSetD)
        Me.GroupBox9.Controls.Add(Me.RB_UseDpercentage)
        Me.GroupBox9.Controls.Add(Me.RB_IgnoreDFR)
        Me.GroupBox9.Location = New System.Drawing.Point(7, 232)
        Me.GroupBox9.Name = "GroupBox9"
        Me.GroupBox9.Size = New System.Drawing.Size(400, 106)
        Me.GroupBox9.TabIndex = 5
        Me.GroupBox9.TabStop = False
        Me.GroupBox9.Text = "Wall Friction Options"
        '
        'Label107
        '
        Me.Label107.Location = New System.Drawing.Point(8, 87)
        Me.Label107.Name = "Label107"
        Me.Label107.Size = New System.Drawing.Size(369, 17)
        Me.Label107.TabIndex = 7
        Me.Label107.Text = "Wall friction options apply only for soils that have frictional properties"
        '
        'Label106
        '
        Me.Label106.Location = New System.Drawing.Point(200, 64)
        Me.Label106.Name = "Label106"
        Me.Label106.Size = New System.Drawing.Size(23, 24)
        Me.Label106.TabIndex = 6
        Me.Label106.Text = "o"
        '
        'Label105
        '
        Me.Label105.Location = New System.Drawing.Point(200, 40)
        Me.Label105.Name = "Label105"
        Me.Label105.Size = New System.Drawing.Size(23, 16)
        Me.Label105.TabIndex = 5
        Me.Label105.Text = "%"
        '
        'TXT_DFR
        '
        Me.TXT_DFR.Location = New System.Drawing.Point(160, 64)
        Me.TXT_DFR.Name = "TXT_DFR"
        Me.TXT_DFR.Size = New System.Drawing.Size(40, 20)
        Me.TXT_DFR.TabIndex = 4
        Me.TXT_DFR.Text = "20"
        Me.TXT_DFR.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'TXT_DFRpercent
        '
        Me.TXT_DFRpercent.Location = New System.Drawing.Point(160, 40)
        Me.TXT_DFRpercent.Name = "TXT_DFRpercent"
        Me.TXT_DFRpercent.Size = New System.Drawing.Size(40, 20)
        Me.TXT_DFRpercent.TabIndex = 3
        Me.TXT_DFRpercent.Text = "66"
        Me.TXT_DFRpercent.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'RB_UseSetD
        '
        Me.RB_UseSetD.Location = New System.Drawing.Point(8, 64)
        Me.RB_UseSetD.Name = "RB_UseSetD"
        Me.RB_UseSetD.Size = New System.Drawing.Size(144, 24)
        Me.RB_UseSetD.TabIndex = 2
        Me.RB_UseSetD.Text = "Use set wall friction at"
        '
        'RB_UseDpercentage
        '
        Me.RB_UseDpercentage.Location = New System.Drawing.Point(8, 32)
        Me.RB_UseDpercentage.Name = "RB_UseDpercentage"
        Me.RB_UseDpercentage.Size = New System.Drawing.Size(160, 32)
        Me.RB_UseDpercentage.TabIndex = 1
        Me.RB_UseDpercentage.Text = "Use wall friction as a percentage of friction angle"
        '
        'RB_IgnoreDFR
        '
        Me.RB_IgnoreDFR.Location = New System.Drawing.Point(8, 16)
        Me.RB_IgnoreDFR.Name = "RB_IgnoreDFR"
        Me.RB_IgnoreDFR.Size = New System.Drawing.Size(144, 16)
        Me.RB_IgnoreDFR.TabIndex = 0
        Me.RB_IgnoreDFR.Text = "Ignore Wall Friction"
        '
        'GroupBox7
        '
        Me.GroupBox7.Controls.Add(Me.CHK_YesToAll)
        Me.GroupBox7.Controls.Add(Me.CheckBox1)
        Me.GroupBox7.Controls.Add(Me.CHK_ResetAdjustSurfaces)
        Me.GroupBox7.Enabled = False
        Me.GroupBox7.Location = New System.Drawing.Point(7, 163)
        Me.GroupBox7.Name = "GroupBox7"
        Me.GroupBox7.Size = New System.Drawing.Size(400, 70)
        Me.GroupBox7.TabIndex = 4
        Me.GroupBox7.TabStop = False
        Me.GroupBox7.Text = "Wall Elevation Change Options"
        '
        'CHK_YesToAll
        '
        Me.CHK_YesToAll.Location = New System.Drawing.Point(8, 51)
        Me.CHK_YesToAll.Name = "CHK_YesToAll"
        Me.CHK_YesToAll.Size = New System.Drawing.Size(295, 16)
        Me.CHK_YesToAll.TabIndex = 2
        Me.CHK_YesToAll.Text = "Yes To ALL Changes"
        '
        'CheckBox1
        '
        Me.CheckBox1.Location = New System.Drawing.Point(8, 32)
        Me.CheckBox1.Name = "CheckBox1"
        Me.CheckBox1.Size = New System.Drawing.Size(312, 16)
        Me.CheckBox1.TabIndex = 1
        Me.CheckBox1.Text = "Readjust Support Elevations with change in wall elevation"
        '
        'CHK_ResetAdjustSurfaces
        '
        Me.CHK_ResetAdjustSurfaces.Location = New System.Drawing.Point(8, 16)
        Me.CHK_ResetAdjustSurfaces.Name = "CHK_ResetAdjustSurfaces"
        Me.CHK_ResetAdjustSurfaces.Size = New System.Drawing.Size(312, 16)
        Me.CHK_ResetAdjustSurfaces.TabIndex = 0
        Me.CHK_ResetAdjustSurfaces.Text = "Readjust Surface Elevations with change in wall elevation"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.LAB_L11)
        Me.GroupBox3.Controls.Add(Me.TXT_Delta)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.TXT_Wnd)
        Me.GroupBox3.Controls.Add(Me.Label108)
        Me.GroupBox3.Location = New System.Drawing.Point(7, 92)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(400, 69)
        Me.GroupBox3.TabIndex = 3
        Me.GroupBox3.TabStop = False
        '
        'LAB_L11
        '
        Me.LAB_L11.Location = New System.Drawing.Point(220, 44)
        Me.LAB_L11.Name = "LAB_L11"
        Me.LAB_L11.Size = New System.Drawing.Size(23, 16)
        Me.LAB_L11.TabIndex = 6
        Me.LAB_L11.Text = "ft"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 37)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(137, 24)
        Me.Label3.TabIndex = 3
        Me.Label3.Text = "Wall DELTA Z"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TXT_Wnd
        '
        Me.TXT_Wnd.Location = New System.Drawing.Point(152, 16)
        Me.TXT_Wnd.Name = "TXT_Wnd"
        Me.TXT_Wnd.Size = New System.Drawing.Size(65, 20)
        Me.TXT_Wnd.TabIndex = 2
        Me.TXT_Wnd.Text = "100"
        '
        'Label108
        '
        Me.Label108.Location = New System.Drawing.Point(8, 13)
        Me.Label108.Name = "Label108"
        Me.Label108.Size = New System.Drawing.Size(135, 24)
        Me.Label108.TabIndex = 1
        Me.Label108.Text = "Number of Wall Nodes (0-"
        Me.Label108.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CHK_AutoDimension
        '
        Me.CHK_AutoDimension.Checked = True
        Me.CHK_AutoDimension.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CHK_AutoDimension.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.CHK_AutoDimension.Location = New System.Drawing.Point(8, 473)
        Me.CHK_AutoDimension.Name = "CHK_AutoDimension"
        Me.CHK_AutoDimension.Size = New System.Drawing.Size(354, 23)
        Me.CHK_AutoDimension.TabIndex = 0
        Me.CHK_AutoDimension.Text = "Redimesion wall automatically"
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList1.Images.SetKeyName(0, "")
        Me.ImageList1.Images.SetKeyName(1, "")
        Me.ImageList1.Images.SetKeyName(2, "")
        Me.ImageList1.Images.SetKeyName(3, "")
        Me.ImageList1.Images.SetKeyName(4, "")
        Me.ImageList1.Images.SetKeyName(5, "")
        Me.ImageList1.Images.SetKeyName(6, "")
        Me.ImageList1.Images.SetKeyName(7, "Walls_SecantPileR.JPG")
        Me.ImageList1.Images.SetKeyName(8, "Walls_TangentPile_R.JPG")
        Me.ImageList1.Images.SetKeyName(9, "Walls_SoldierPile_R.JPG")
        Me.ImageList1.Images.SetKeyName(10, "Walls_SoldierPile_Plain.JPG")
        Me.ImageList1.Images.SetKeyName(11, "Walls_SecantPileR_Plain.JPG")
        Me.ImageList1.Images.SetKeyName(12, "Walls_TangentPile_Plain.JPG")
        Me.ImageList1.Images.SetKeyName(13, "Walls_SoldierPile_Pipes.jpg")
        Me.ImageList1.Images.SetKeyName(14, "Walls_SoldierPile_PipesConc.jpg")
        '
        'GroupBox12
        '
        Me.GroupBox12.Controls.Add(Me.GroupBox14)
        Me.GroupBox12.Controls.Add(Me.LAB_L10)
        Me.GroupBox12.Controls.Add(Me.GroupBox9)
        Me.GroupBox12.Controls.Add(Me.TXT_Xwall)
        Me.GroupBox12.Controls.Add(Me.GroupBox7)
        Me.GroupBox12.Controls.Add(Me.Label13)
        Me.GroupBox12.Controls.Add(Me.GroupBox3)
        Me.GroupBox12.Controls.Add(Me.LAB_L7)
        Me.GroupBox12.Controls.Add(Me.LAB_L9)
        Me.GroupBox12.Controls.Add(Me.TXT_PassElev)
        Me.GroupBox12.Controls.Add(Me.TXT_Y)
        Me.GroupBox12.Controls.Add(Me.CHK_UsePassiveEL)
        Me.GroupBox12.Controls.Add(Me.Label10)
        Me.GroupBox12.Controls.Add(Me.Label83)
        Me.GroupBox12.Controls.Add(Me.TXT_Top)
        Me.GroupBox12.Controls.Add(Me.LAB_L2)
        Me.GroupBox12.Controls.Add(Me.Label19)
        Me.GroupBox12.Controls.Add(Me.TXT_Lwall)
        Me.GroupBox12.Controls.Add(Me.LAB_L3)
        Me.GroupBox12.Location = New System.Drawing.Point(172, 611)
        Me.GroupBox12.Name = "GroupBox12"
        Me.GroupBox12.Size = New System.Drawing.Size(286, 124)
        Me.GroupBox12.TabIndex = 24
        Me.GroupBox12.TabStop = False
        Me.GroupBox12.Text = "3D-Coordinates"
        Me.GroupBox12.Visible = False
        '
        'LAB_L10
        '
        Me.LAB_L10.Location = New System.Drawing.Point(103, 16)
        Me.LAB_L10.Name = "LAB_L10"
        Me.LAB_L10.Size = New System.Drawing.Size(25, 16)
        Me.LAB_L10.TabIndex = 8
        Me.LAB_L10.Text = "ft"
        '
        'TXT_Xwall
        '
        Me.TXT_Xwall.Location = New System.Drawing.Point(57, 16)
        Me.TXT_Xwall.Name = "TXT_Xwall"
        Me.TXT_Xwall.Size = New System.Drawing.Size(46, 20)
        Me.TXT_Xwall.TabIndex = 7
        Me.TXT_Xwall.Text = "0"
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(17, 16)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(40, 16)
        Me.Label13.TabIndex = 6
        Me.Label13.Text = "xWall"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LAB_L9
        '
        Me.LAB_L9.Location = New System.Drawing.Point(248, 16)
        Me.LAB_L9.Name = "LAB_L9"
        Me.LAB_L9.Size = New System.Drawing.Size(24, 16)
        Me.LAB_L9.TabIndex = 5
        Me.LAB_L9.Text = "ft"
        '
        'TXT_Y
        '
        Me.TXT_Y.Location = New System.Drawing.Point(200, 16)
        Me.TXT_Y.Name = "TXT_Y"
        Me.TXT_Y.Size = New System.Drawing.Size(48, 20)
        Me.TXT_Y.TabIndex = 4
        Me.TXT_Y.Text = "0"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(120, 16)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(80, 16)
        Me.Label10.TabIndex = 3
        Me.Label10.Text = "Out-of-plane y"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GRB_Steel
        '
        Me.GRB_Steel.Controls.Add(Me.TXT_gSteel)
        Me.GRB_Steel.Controls.Add(Me.LAB_g2)
        Me.GRB_Steel.Controls.Add(Me.Label29)
        Me.GRB_Steel.Controls.Add(Me.CBX_FySteel)
        Me.GRB_Steel.Controls.Add(Me.LAB_E2)
        Me.GRB_Steel.Controls.Add(Me.TXT_Esteel)
        Me.GRB_Steel.Controls.Add(Me.Label11)
        Me.GRB_Steel.Controls.Add(Me.LAB_FC3)
        Me.GRB_Steel.Controls.Add(Me.Label17)
        Me.GRB_Steel.Location = New System.Drawing.Point(465, 557)
        Me.GRB_Steel.Name = "GRB_Steel"
        Me.GRB_Steel.Size = New System.Drawing.Size(153, 111)
        Me.GRB_Steel.TabIndex = 8
        Me.GRB_Steel.TabStop = False
        Me.GRB_Steel.Text = "Steel Beam Materials"
        Me.GRB_Steel.Visible = False
        '
        'LAB_g2
        '
        Me.LAB_g2.Location = New System.Drawing.Point(115, 74)
        Me.LAB_g2.Name = "LAB_g2"
        Me.LAB_g2.Size = New System.Drawing.Size(40, 16)
        Me.LAB_g2.TabIndex = 23
        Me.LAB_g2.Text = "kcf"
        '
        'Label29
        '
        Me.Label29.Location = New System.Drawing.Point(7, 71)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(20, 16)
        Me.Label29.TabIndex = 22
        Me.Label29.Text = "g"
        Me.Label29.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CBX_FySteel
        '
        Me.CBX_FySteel.Enabled = False
        Me.CBX_FySteel.Items.AddRange(New Object() {"36", "50", "80"})
        Me.CBX_FySteel.Location = New System.Drawing.Point(27, 24)
        Me.CBX_FySteel.Name = "CBX_FySteel"
        Me.CBX_FySteel.Size = New System.Drawing.Size(88, 21)
        Me.CBX_FySteel.TabIndex = 18
        Me.CBX_FySteel.Text = "50"
        '
        'LAB_E2
        '
        Me.LAB_E2.Location = New System.Drawing.Point(115, 48)
        Me.LAB_E2.Name = "LAB_E2"
        Me.LAB_E2.Size = New System.Drawing.Size(48, 16)
        Me.LAB_E2.TabIndex = 16
        Me.LAB_E2.Text = "ksi"
        '
        'TXT_Esteel
        '
        Me.TXT_Esteel.Enabled = False
        Me.TXT_Esteel.Location = New System.Drawing.Point(27, 48)
        Me.TXT_Esteel.Name = "TXT_Esteel"
        Me.TXT_Esteel.Size = New System.Drawing.Size(86, 20)
        Me.TXT_Esteel.TabIndex = 15
        Me.TXT_Esteel.Text = "29000"
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(8, 48)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(19, 16)
        Me.Label11.TabIndex = 14
        Me.Label11.Text = "E"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LAB_FC3
        '
        Me.LAB_FC3.Location = New System.Drawing.Point(115, 24)
        Me.LAB_FC3.Name = "LAB_FC3"
        Me.LAB_FC3.Size = New System.Drawing.Size(32, 16)
        Me.LAB_FC3.TabIndex = 10
        Me.LAB_FC3.Text = "ksi"
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(3, 24)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(24, 16)
        Me.Label17.TabIndex = 8
        Me.Label17.Text = "fy"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'GRB_Conc
        '
        Me.GRB_Conc.Controls.Add(Me.Label32)
        Me.GRB_Conc.Controls.Add(Me.TXT_gConc)
        Me.GRB_Conc.Controls.Add(Me.LAB_g1)
        Me.GRB_Conc.Controls.Add(Me.Label31)
        Me.GRB_Conc.Controls.Add(Me.Label15)
        Me.GRB_Conc.Controls.Add(Me.CBX_fyRebar)
        Me.GRB_Conc.Controls.Add(Me.TXT_FcTP)
        Me.GRB_Conc.Controls.Add(Me.CBX_Fc)
        Me.GRB_Conc.Controls.Add(Me.LAB_E1)
        Me.GRB_Conc.Controls.Add(Me.TXT_Econc)
        Me.GRB_Conc.Controls.Add(Me.Label9)
        Me.GRB_Conc.Controls.Add(Me.LAB_Fc1)
        Me.GRB_Conc.Controls.Add(Me.Label16)
        Me.GRB_Conc.Controls.Add(Me.LAB_Fc2)
        Me.GRB_Conc.Controls.Add(Me.Label7)
        Me.GRB_Conc.Location = New System.Drawing.Point(473, 695)
        Me.GRB_Conc.Name = "GRB_Conc"
        Me.GRB_Conc.Size = New System.Drawing.Size(479, 116)
        Me.GRB_Conc.TabIndex = 7
        Me.GRB_Conc.TabStop = False
        Me.GRB_Conc.Text = "Concrete Materials"
        '
        'Label32
        '
        Me.Label32.Location = New System.Drawing.Point(172, 90)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(40, 16)
        Me.Label32.TabIndex = 24
        Me.Label32.Text = "%"
        '
        'LAB_g1
        '
        Me.LAB_g1.Location = New System.Drawing.Point(347, 94)
        Me.LAB_g1.Name = "LAB_g1"
        Me.LAB_g1.Size = New System.Drawing.Size(40, 16)
        Me.LAB_g1.TabIndex = 20
        Me.LAB_g1.Text = "kcf"
        '
        'Label31
        '
        Me.Label31.Location = New System.Drawing.Point(22, 84)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(100, 28)
        Me.Label31.TabIndex = 23
        Me.Label31.Text = "Percent Strength in Tension"
        '
        InitializeComponentPart2()
        InitializeComponentPart3()
        InitializeComponentPart4()
        InitializeComponentPart5()
    End Sub

End Class
