Partial Class FRM_QuickWall

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_QuickWall))
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.FormFrameSkinner1 = New Elegant.Ui.FormFrameSkinner(Me.components)
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.EfgGroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TXT_Name = New Elegant.Ui.TextBox()
        Me.EfgGroupBox2 = New System.Windows.Forms.GroupBox()
        Me.CBX_Wall = New Elegant.Ui.ComboBox()
        Me.BTN_SectionData = New Elegant.Ui.Button()
        Me.CHK_UseRT = New Elegant.Ui.CheckBox()
        Me.PBX_WallType = New System.Windows.Forms.PictureBox()
        Me.Label1 = New Elegant.Ui.Label()
        Me.Label2 = New Elegant.Ui.Label()
        Me.LAB_EQT = New System.Windows.Forms.Label()
        Me.LAB_L16 = New System.Windows.Forms.Label()
        Me.GRB_WallElements = New System.Windows.Forms.GroupBox()
        Me.DGR = New System.Windows.Forms.DataGridView()
        Me.COL_ACT = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.COL_PROP = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.COL_T = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BTN_ApplyForAllStages = New Elegant.Ui.Button()
        Me.EfgGroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TXT_Top = New Elegant.Ui.TextBox()
        Me.LAB_L2 = New System.Windows.Forms.Label()
        Me.Label19 = New Elegant.Ui.Label()
        Me.TXT_Lwall = New Elegant.Ui.TextBox()
        Me.LAB_L3 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TXT_Bottom = New Elegant.Ui.TextBox()
        Me.LAB_L18 = New System.Windows.Forms.Label()
        Me.CHK_UsePassiveEL = New Elegant.Ui.CheckBox()
        Me.TXT_PassElev = New Elegant.Ui.TextBox()
        Me.LAB_L7 = New System.Windows.Forms.Label()
        Me.EfgGroupBox5 = New System.Windows.Forms.GroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.TXT_Xwall = New Elegant.Ui.TextBox()
        Me.LAB_L9 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.TXT_Y = New Elegant.Ui.TextBox()
        Me.LAB_L10 = New System.Windows.Forms.Label()
        Me.GRB_WE_POS = New System.Windows.Forms.GroupBox()
        Me.RB_WE_POS_L = New Elegant.Ui.RadioButton()
        Me.RB_WE_POS_0 = New Elegant.Ui.RadioButton()
        Me.RB_WE_POS_R = New Elegant.Ui.RadioButton()
        Me.RB_WE_POS_2 = New Elegant.Ui.RadioButton()
        Me.TXT_WE_Xoff = New Elegant.Ui.TextBox()
        Me.LAB_L19 = New System.Windows.Forms.Label()
        Me.RB_WE_POS_3 = New Elegant.Ui.RadioButton()
        Me.TXT_WE_X = New Elegant.Ui.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.EfgGroupBox4 = New System.Windows.Forms.GroupBox()
        Me.RB_IgnoreDFR = New Elegant.Ui.RadioButton()
        Me.RB_UseDpercentage = New Elegant.Ui.RadioButton()
        Me.TXT_DFRpercent = New Elegant.Ui.TextBox()
        Me.Label105 = New System.Windows.Forms.Label()
        Me.RB_UseSetD = New Elegant.Ui.RadioButton()
        Me.TXT_DFR = New Elegant.Ui.TextBox()
        Me.Label106 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TXT_AdhesionPER = New Elegant.Ui.TextBox()
        Me.Label107 = New System.Windows.Forms.Label()
        Me.GroupBox14 = New System.Windows.Forms.GroupBox()
        Me.Label5 = New Elegant.Ui.Label()
        Me.GRB_UndrainedSu = New System.Windows.Forms.GroupBox()
        Me.LAB_UndrainedSuPer = New System.Windows.Forms.Label()
        Me.TXT_AdhesionSu = New Elegant.Ui.TextBox()
        Me.Label108 = New System.Windows.Forms.Label()
        Me.EfgGroupBox7 = New System.Windows.Forms.GroupBox()
        Me.CHK_TopTR = New Elegant.Ui.CheckBox()
        Me.CHK_TopROT = New Elegant.Ui.CheckBox()
        Me.CHK_BotTR = New Elegant.Ui.CheckBox()
        Me.CHK_BotROT = New Elegant.Ui.CheckBox()
        Me.CHK_AutoDimension = New Elegant.Ui.CheckBox()
        Me.EfgGroupBox8 = New System.Windows.Forms.GroupBox()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.TXT_Wnd = New Elegant.Ui.TextBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TXT_Delta = New Elegant.Ui.TextBox()
        Me.Label83 = New Elegant.Ui.Label()
        Me.LAB_L11 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.CHK_IsSlave = New Elegant.Ui.CheckBox()
        Me.Drop_DownSlave = New Elegant.Ui.DropDown()
        Me.PopupMenu1 = New Elegant.Ui.PopupMenu()
        Me.BTN_Slave_MainWall = New Elegant.Ui.Button()
        Me.BTN_Slave_ElementMaster = New Elegant.Ui.Button()
        Me.BTN_Slave_ElementsSlave = New Elegant.Ui.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.PIC_Draw1 = New System.Windows.Forms.PictureBox()
        Me.BTNok = New Elegant.Ui.Button()
        Me.BTNcancel = New Elegant.Ui.Button()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.EfgGroupBox1.SuspendLayout()
        Me.EfgGroupBox2.SuspendLayout()
        CType(Me.PBX_WallType, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GRB_WallElements.SuspendLayout()
        CType(Me.DGR, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.EfgGroupBox3.SuspendLayout()
        Me.EfgGroupBox5.SuspendLayout()
        Me.GRB_WE_POS.SuspendLayout()
        Me.EfgGroupBox4.SuspendLayout()
        Me.GroupBox14.SuspendLayout()
        Me.GRB_UndrainedSu.SuspendLayout()
        Me.EfgGroupBox7.SuspendLayout()
        Me.EfgGroupBox8.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        CType(Me.PopupMenu1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PIC_Draw1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.Transparent
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'FormFrameSkinner1
        '
        Me.FormFrameSkinner1.AllowGlass = False
        Me.FormFrameSkinner1.Form = Me
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Location = New System.Drawing.Point(8, 8)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(836, 486)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.EfgGroupBox1)
        Me.TabPage1.Controls.Add(Me.EfgGroupBox2)
        Me.TabPage1.Controls.Add(Me.GRB_WallElements)
        Me.TabPage1.Controls.Add(Me.EfgGroupBox3)
        Me.TabPage1.Controls.Add(Me.EfgGroupBox5)
        Me.TabPage1.Controls.Add(Me.GRB_WE_POS)
        Me.TabPage1.Controls.Add(Me.EfgGroupBox4)
        Me.TabPage1.Controls.Add(Me.GroupBox14)
        Me.TabPage1.Controls.Add(Me.GRB_UndrainedSu)
        Me.TabPage1.Controls.Add(Me.EfgGroupBox7)
        Me.TabPage1.Controls.Add(Me.EfgGroupBox8)
        Me.TabPage1.Controls.Add(Me.GroupBox1)
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(828, 460)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Wall"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'EfgGroupBox1
        '
        Me.EfgGroupBox1.Controls.Add(Me.TXT_Name)
        Me.EfgGroupBox1.Location = New System.Drawing.Point(6, 6)
        Me.EfgGroupBox1.Name = "EfgGroupBox1"
        Me.EfgGroupBox1.Size = New System.Drawing.Size(290, 50)
        Me.EfgGroupBox1.TabIndex = 0
        Me.EfgGroupBox1.TabStop = False
        Me.EfgGroupBox1.Text = "Name"
        '
        'TXT_Name
        '
        Me.TXT_Name.Id = "TXT_Name"
        Me.TXT_Name.LabelText = "Name:"
        Me.TXT_Name.Location = New System.Drawing.Point(8, 18)
        Me.TXT_Name.Name = "TXT_Name"
        Me.TXT_Name.Size = New System.Drawing.Size(272, 22)
        Me.TXT_Name.TabIndex = 0
        Me.TXT_Name.TextEditorWidth = 220
        '
        'EfgGroupBox2
        '
        Me.EfgGroupBox2.Controls.Add(Me.CBX_Wall)
        Me.EfgGroupBox2.Controls.Add(Me.BTN_SectionData)
        Me.EfgGroupBox2.Controls.Add(Me.CHK_UseRT)
        Me.EfgGroupBox2.Controls.Add(Me.Label1)
        Me.EfgGroupBox2.Controls.Add(Me.PBX_WallType)
        Me.EfgGroupBox2.Controls.Add(Me.Label2)
        Me.EfgGroupBox2.Controls.Add(Me.LAB_EQT)
        Me.EfgGroupBox2.Controls.Add(Me.LAB_L16)
        Me.EfgGroupBox2.Location = New System.Drawing.Point(6, 60)
        Me.EfgGroupBox2.Name = "EfgGroupBox2"
        Me.EfgGroupBox2.Size = New System.Drawing.Size(290, 150)
        Me.EfgGroupBox2.TabIndex = 1
        Me.EfgGroupBox2.TabStop = False
        Me.EfgGroupBox2.Text = "Wall section"
        '
        'CBX_Wall
        '
        Me.CBX_Wall.Editable = False
        Me.CBX_Wall.FormattingEnabled = True
        Me.CBX_Wall.Id = "CBX_Wall"
        Me.CBX_Wall.LabelText = "Section:"
        Me.CBX_Wall.Location = New System.Drawing.Point(8, 18)
        Me.CBX_Wall.Name = "CBX_Wall"
        Me.CBX_Wall.Size = New System.Drawing.Size(272, 22)
        Me.CBX_Wall.TabIndex = 0
        Me.CBX_Wall.TextEditorWidth = 220
        '
        'BTN_SectionData
        '
        Me.BTN_SectionData.Id = "BTN_SectionData"
        Me.BTN_SectionData.Location = New System.Drawing.Point(8, 46)
        Me.BTN_SectionData.Name = "BTN_SectionData"
        Me.BTN_SectionData.Size = New System.Drawing.Size(130, 24)
        Me.BTN_SectionData.TabIndex = 1
        Me.BTN_SectionData.Text = "Section data..."
        '
        'CHK_UseRT
        '
        Me.CHK_UseRT.Id = "CHK_UseRT"
        Me.CHK_UseRT.Location = New System.Drawing.Point(150, 48)
        Me.CHK_UseRT.Name = "CHK_UseRT"
        Me.CHK_UseRT.Size = New System.Drawing.Size(130, 20)
        Me.CHK_UseRT.TabIndex = 2
        Me.CHK_UseRT.Text = "RT wall"
        '
        'Label1
        '
        Me.Label1.Id = "Label1"
        Me.Label1.Location = New System.Drawing.Point(8, 76)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(100, 16)
        Me.Label1.TabIndex = 3
        Me.Label1.Text = "Wall type:"
        '
        'PBX_WallType
        '
        Me.PBX_WallType.Location = New System.Drawing.Point(8, 94)
        Me.PBX_WallType.Name = "PBX_WallType"
        Me.PBX_WallType.Size = New System.Drawing.Size(100, 50)
        Me.PBX_WallType.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.PBX_WallType.TabIndex = 4
        Me.PBX_WallType.TabStop = False
        '
        'Label2
        '
        Me.Label2.Id = "Label2"
        Me.Label2.Location = New System.Drawing.Point(116, 100)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(96, 16)
        Me.Label2.TabIndex = 5
        Me.Label2.Text = "Eq. thickness:"
        '
        'LAB_EQT
        '
        Me.LAB_EQT.Location = New System.Drawing.Point(208, 100)
        Me.LAB_EQT.Name = "LAB_EQT"
        Me.LAB_EQT.Size = New System.Drawing.Size(46, 16)
        Me.LAB_EQT.TabIndex = 6
        Me.LAB_EQT.Text = "0"
        Me.LAB_EQT.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LAB_L16
        '
        Me.LAB_L16.Location = New System.Drawing.Point(258, 100)
        Me.LAB_L16.Name = "LAB_L16"
        Me.LAB_L16.Size = New System.Drawing.Size(28, 16)
        Me.LAB_L16.TabIndex = 7
        Me.LAB_L16.Text = "m"
        '
        'GRB_WallElements
        '
        Me.GRB_WallElements.Controls.Add(Me.DGR)
        Me.GRB_WallElements.Controls.Add(Me.BTN_ApplyForAllStages)
        Me.GRB_WallElements.Location = New System.Drawing.Point(6, 60)
        Me.GRB_WallElements.Name = "GRB_WallElements"
        Me.GRB_WallElements.Size = New System.Drawing.Size(290, 150)
        Me.GRB_WallElements.TabIndex = 2
        Me.GRB_WallElements.TabStop = False
        Me.GRB_WallElements.Text = "Wall element per stage"
        Me.GRB_WallElements.Visible = False
        '
        'DGR
        '
        Me.DGR.AllowUserToAddRows = False
        Me.DGR.AllowUserToDeleteRows = False
        Me.DGR.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DGR.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGR.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_ACT, Me.COL_PROP, Me.COL_T})
        Me.DGR.Location = New System.Drawing.Point(8, 18)
        Me.DGR.Name = "DGR"
        Me.DGR.RowHeadersWidth = 70
        Me.DGR.Size = New System.Drawing.Size(274, 94)
        Me.DGR.TabIndex = 0
        '
        'COL_ACT
        '
        Me.COL_ACT.HeaderText = "Active"
        Me.COL_ACT.Name = "COL_ACT"
        Me.COL_ACT.Width = 45
        '
        'COL_PROP
        '
        Me.COL_PROP.HeaderText = "Wall section"
        Me.COL_PROP.Name = "COL_PROP"
        Me.COL_PROP.Width = 100
        '
        'COL_T
        '
        Me.COL_T.HeaderText = "Thickness"
        Me.COL_T.Name = "COL_T"
        Me.COL_T.ReadOnly = True
        Me.COL_T.Width = 55
        '
        'BTN_ApplyForAllStages
        '
        Me.BTN_ApplyForAllStages.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.BTN_ApplyForAllStages.Id = "BTN_ApplyForAllStages"
        Me.BTN_ApplyForAllStages.Location = New System.Drawing.Point(8, 118)
        Me.BTN_ApplyForAllStages.Name = "BTN_ApplyForAllStages"
        Me.BTN_ApplyForAllStages.Size = New System.Drawing.Size(180, 24)
        Me.BTN_ApplyForAllStages.TabIndex = 1
        Me.BTN_ApplyForAllStages.Text = "Apply for all stages"
        '
        'EfgGroupBox3
        '
        Me.EfgGroupBox3.Controls.Add(Me.Label3)
        Me.EfgGroupBox3.Controls.Add(Me.TXT_Top)
        Me.EfgGroupBox3.Controls.Add(Me.LAB_L2)
        Me.EfgGroupBox3.Controls.Add(Me.Label19)
        Me.EfgGroupBox3.Controls.Add(Me.TXT_Lwall)
        Me.EfgGroupBox3.Controls.Add(Me.LAB_L3)
        Me.EfgGroupBox3.Controls.Add(Me.Label4)
        Me.EfgGroupBox3.Controls.Add(Me.TXT_Bottom)
        Me.EfgGroupBox3.Controls.Add(Me.LAB_L18)
        Me.EfgGroupBox3.Controls.Add(Me.CHK_UsePassiveEL)
        Me.EfgGroupBox3.Controls.Add(Me.TXT_PassElev)
        Me.EfgGroupBox3.Controls.Add(Me.LAB_L7)
        Me.EfgGroupBox3.Location = New System.Drawing.Point(6, 214)
        Me.EfgGroupBox3.Name = "EfgGroupBox3"
        Me.EfgGroupBox3.Size = New System.Drawing.Size(290, 124)
        Me.EfgGroupBox3.TabIndex = 3
        Me.EfgGroupBox3.TabStop = False
        Me.EfgGroupBox3.Text = "Elevations"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(8, 22)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(150, 16)
        Me.Label3.TabIndex = 0
        Me.Label3.Text = "Top elevation:"
        '
        'TXT_Top
        '
        Me.TXT_Top.Id = "TXT_Top"
        Me.TXT_Top.Location = New System.Drawing.Point(160, 18)
        Me.TXT_Top.Name = "TXT_Top"
        Me.TXT_Top.Size = New System.Drawing.Size(90, 22)
        Me.TXT_Top.TabIndex = 1
        Me.TXT_Top.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LAB_L2
        '
        Me.LAB_L2.Location = New System.Drawing.Point(254, 22)
        Me.LAB_L2.Name = "LAB_L2"
        Me.LAB_L2.Size = New System.Drawing.Size(30, 16)
        Me.LAB_L2.TabIndex = 2
        Me.LAB_L2.Text = "m"
        '
        'Label19
        '
        Me.Label19.Id = "Label19"
        Me.Label19.Location = New System.Drawing.Point(8, 48)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(150, 16)
        Me.Label19.TabIndex = 3
        Me.Label19.Text = "Wall length:"
        '
        'TXT_Lwall
        '
        Me.TXT_Lwall.Id = "TXT_Lwall"
        Me.TXT_Lwall.Location = New System.Drawing.Point(160, 44)
        Me.TXT_Lwall.Name = "TXT_Lwall"
        Me.TXT_Lwall.Size = New System.Drawing.Size(90, 22)
        Me.TXT_Lwall.TabIndex = 4
        Me.TXT_Lwall.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LAB_L3
        '
        Me.LAB_L3.Location = New System.Drawing.Point(254, 48)
        Me.LAB_L3.Name = "LAB_L3"
        Me.LAB_L3.Size = New System.Drawing.Size(30, 16)
        Me.LAB_L3.TabIndex = 5
        Me.LAB_L3.Text = "m"
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(8, 74)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(150, 16)
        Me.Label4.TabIndex = 6
        Me.Label4.Text = "Bottom elevation:"
        '
        'TXT_Bottom
        '
        Me.TXT_Bottom.Id = "TXT_Bottom"
        Me.TXT_Bottom.Location = New System.Drawing.Point(160, 70)
        Me.TXT_Bottom.Name = "TXT_Bottom"
        Me.TXT_Bottom.Size = New System.Drawing.Size(90, 22)
        Me.TXT_Bottom.TabIndex = 7
        Me.TXT_Bottom.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LAB_L18
        '
        Me.LAB_L18.Location = New System.Drawing.Point(254, 74)
        Me.LAB_L18.Name = "LAB_L18"
        Me.LAB_L18.Size = New System.Drawing.Size(30, 16)
        Me.LAB_L18.TabIndex = 8
        Me.LAB_L18.Text = "m"
        '
        'CHK_UsePassiveEL
        '
        Me.CHK_UsePassiveEL.Id = "CHK_UsePassiveEL"
        Me.CHK_UsePassiveEL.Location = New System.Drawing.Point(8, 98)
        Me.CHK_UsePassiveEL.Name = "CHK_UsePassiveEL"
        Me.CHK_UsePassiveEL.Size = New System.Drawing.Size(150, 20)
        Me.CHK_UsePassiveEL.TabIndex = 9
        Me.CHK_UsePassiveEL.Text = "Passive from elevation:"
        '
        'TXT_PassElev
        '
        Me.TXT_PassElev.Enabled = False
        Me.TXT_PassElev.Id = "TXT_PassElev"
        Me.TXT_PassElev.Location = New System.Drawing.Point(160, 96)
        Me.TXT_PassElev.Name = "TXT_PassElev"
        Me.TXT_PassElev.Size = New System.Drawing.Size(90, 22)
        Me.TXT_PassElev.TabIndex = 10
        Me.TXT_PassElev.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.TXT_PassElev.Visible = False
        '
        'LAB_L7
        '
        Me.LAB_L7.Location = New System.Drawing.Point(254, 100)
        Me.LAB_L7.Name = "LAB_L7"
        Me.LAB_L7.Size = New System.Drawing.Size(30, 16)
        Me.LAB_L7.TabIndex = 11
        Me.LAB_L7.Text = "m"
        Me.LAB_L7.Visible = False
        '
        'EfgGroupBox5
        '
        Me.EfgGroupBox5.Controls.Add(Me.Label6)
        Me.EfgGroupBox5.Controls.Add(Me.TXT_Xwall)
        Me.EfgGroupBox5.Controls.Add(Me.LAB_L9)
        Me.EfgGroupBox5.Controls.Add(Me.Label7)
        Me.EfgGroupBox5.Controls.Add(Me.TXT_Y)
        Me.EfgGroupBox5.Controls.Add(Me.LAB_L10)
        Me.EfgGroupBox5.Location = New System.Drawing.Point(6, 342)
        Me.EfgGroupBox5.Name = "EfgGroupBox5"
        Me.EfgGroupBox5.Size = New System.Drawing.Size(290, 74)
        Me.EfgGroupBox5.TabIndex = 4
        Me.EfgGroupBox5.TabStop = False
        Me.EfgGroupBox5.Text = "Position"
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(8, 22)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(150, 16)
        Me.Label6.TabIndex = 0
        Me.Label6.Text = "Wall X:"
        '
        'TXT_Xwall
        '
        Me.TXT_Xwall.Id = "TXT_Xwall"
        Me.TXT_Xwall.Location = New System.Drawing.Point(160, 18)
        Me.TXT_Xwall.Name = "TXT_Xwall"
        Me.TXT_Xwall.Size = New System.Drawing.Size(90, 22)
        Me.TXT_Xwall.TabIndex = 1
        Me.TXT_Xwall.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LAB_L9
        '
        Me.LAB_L9.Location = New System.Drawing.Point(254, 22)
        Me.LAB_L9.Name = "LAB_L9"
        Me.LAB_L9.Size = New System.Drawing.Size(30, 16)
        Me.LAB_L9.TabIndex = 2
        Me.LAB_L9.Text = "m"
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(8, 48)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(150, 16)
        Me.Label7.TabIndex = 3
        Me.Label7.Text = "Wall Y (plan):"
        '
        'TXT_Y
        '
        Me.TXT_Y.Id = "TXT_Y"
        Me.TXT_Y.Location = New System.Drawing.Point(160, 44)
        Me.TXT_Y.Name = "TXT_Y"
        Me.TXT_Y.Size = New System.Drawing.Size(90, 22)
        Me.TXT_Y.TabIndex = 4
        Me.TXT_Y.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LAB_L10
        '
        Me.LAB_L10.Location = New System.Drawing.Point(254, 48)
        Me.LAB_L10.Name = "LAB_L10"
        Me.LAB_L10.Size = New System.Drawing.Size(30, 16)
        Me.LAB_L10.TabIndex = 5
        Me.LAB_L10.Text = "m"
        '
        'GRB_WE_POS
        '
        Me.GRB_WE_POS.Controls.Add(Me.RB_WE_POS_L)
        Me.GRB_WE_POS.Controls.Add(Me.RB_WE_POS_0)
        Me.GRB_WE_POS.Controls.Add(Me.RB_WE_POS_R)
        Me.GRB_WE_POS.Controls.Add(Me.RB_WE_POS_2)
        Me.GRB_WE_POS.Controls.Add(Me.TXT_WE_Xoff)
        Me.GRB_WE_POS.Controls.Add(Me.LAB_L19)
        Me.GRB_WE_POS.Controls.Add(Me.RB_WE_POS_3)
        Me.GRB_WE_POS.Controls.Add(Me.TXT_WE_X)
        Me.GRB_WE_POS.Controls.Add(Me.Label11)
        Me.GRB_WE_POS.Location = New System.Drawing.Point(6, 420)
        Me.GRB_WE_POS.Name = "GRB_WE_POS"
        Me.GRB_WE_POS.Size = New System.Drawing.Size(290, 150)
        Me.GRB_WE_POS.TabIndex = 5
        Me.GRB_WE_POS.TabStop = False
        Me.GRB_WE_POS.Text = "Position of the element"
        Me.GRB_WE_POS.Visible = False
        '
        'RB_WE_POS_L
        '
        Me.RB_WE_POS_L.Id = "RB_WE_POS_L"
        Me.RB_WE_POS_L.Location = New System.Drawing.Point(8, 18)
        Me.RB_WE_POS_L.Name = "RB_WE_POS_L"
        Me.RB_WE_POS_L.Size = New System.Drawing.Size(270, 20)
        Me.RB_WE_POS_L.TabIndex = 0
        Me.RB_WE_POS_L.Text = "On the left face of the wall"
        '
        'RB_WE_POS_0
        '
        Me.RB_WE_POS_0.Id = "RB_WE_POS_0"
        Me.RB_WE_POS_0.Location = New System.Drawing.Point(8, 40)
        Me.RB_WE_POS_0.Name = "RB_WE_POS_0"
        Me.RB_WE_POS_0.Size = New System.Drawing.Size(270, 20)
        Me.RB_WE_POS_0.TabIndex = 1
        Me.RB_WE_POS_0.Text = "On the wall axis"
        '
        'RB_WE_POS_R
        '
        Me.RB_WE_POS_R.Id = "RB_WE_POS_R"
        Me.RB_WE_POS_R.Location = New System.Drawing.Point(8, 62)
        Me.RB_WE_POS_R.Name = "RB_WE_POS_R"
        Me.RB_WE_POS_R.Size = New System.Drawing.Size(270, 20)
        Me.RB_WE_POS_R.TabIndex = 2
        Me.RB_WE_POS_R.Text = "On the right face of the wall"
        '
        'RB_WE_POS_2
        '
        Me.RB_WE_POS_2.Id = "RB_WE_POS_2"
        Me.RB_WE_POS_2.Location = New System.Drawing.Point(8, 86)
        Me.RB_WE_POS_2.Name = "RB_WE_POS_2"
        Me.RB_WE_POS_2.Size = New System.Drawing.Size(150, 20)
        Me.RB_WE_POS_2.TabIndex = 3
        Me.RB_WE_POS_2.Text = "Offset from the wall:"
        '
        'TXT_WE_Xoff
        '
        Me.TXT_WE_Xoff.Enabled = False
        Me.TXT_WE_Xoff.Id = "TXT_WE_Xoff"
        Me.TXT_WE_Xoff.Location = New System.Drawing.Point(160, 84)
        Me.TXT_WE_Xoff.Name = "TXT_WE_Xoff"
        Me.TXT_WE_Xoff.Size = New System.Drawing.Size(90, 22)
        Me.TXT_WE_Xoff.TabIndex = 4
        Me.TXT_WE_Xoff.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'LAB_L19
        '
        Me.LAB_L19.Location = New System.Drawing.Point(254, 88)
        Me.LAB_L19.Name = "LAB_L19"
        Me.LAB_L19.Size = New System.Drawing.Size(30, 16)
        Me.LAB_L19.TabIndex = 5
        Me.LAB_L19.Text = "m"
        '
        'RB_WE_POS_3
        '
        Me.RB_WE_POS_3.Id = "RB_WE_POS_3"
        Me.RB_WE_POS_3.Location = New System.Drawing.Point(8, 114)
        Me.RB_WE_POS_3.Name = "RB_WE_POS_3"
        Me.RB_WE_POS_3.Size = New System.Drawing.Size(150, 20)
        Me.RB_WE_POS_3.TabIndex = 6
        Me.RB_WE_POS_3.Text = "At X:"
        '
        'TXT_WE_X
        '
        Me.TXT_WE_X.Enabled = False
        Me.TXT_WE_X.Id = "TXT_WE_X"
        Me.TXT_WE_X.Location = New System.Drawing.Point(160, 112)
        Me.TXT_WE_X.Name = "TXT_WE_X"
        Me.TXT_WE_X.Size = New System.Drawing.Size(90, 22)
        Me.TXT_WE_X.TabIndex = 7
        Me.TXT_WE_X.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(254, 116)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(30, 16)
        Me.Label11.TabIndex = 8
        Me.Label11.Text = "m"
        '
        'EfgGroupBox4
        '
        Me.EfgGroupBox4.Controls.Add(Me.RB_IgnoreDFR)
        Me.EfgGroupBox4.Controls.Add(Me.RB_UseDpercentage)
        Me.EfgGroupBox4.Controls.Add(Me.TXT_DFRpercent)
        Me.EfgGroupBox4.Controls.Add(Me.Label105)
        Me.EfgGroupBox4.Controls.Add(Me.RB_UseSetD)
        Me.EfgGroupBox4.Controls.Add(Me.TXT_DFR)
        Me.EfgGroupBox4.Controls.Add(Me.Label106)
        Me.EfgGroupBox4.Controls.Add(Me.Label14)
        Me.EfgGroupBox4.Controls.Add(Me.TXT_AdhesionPER)
        Me.EfgGroupBox4.Controls.Add(Me.Label107)
        Me.EfgGroupBox4.Location = New System.Drawing.Point(300, 6)
        Me.EfgGroupBox4.Name = "EfgGroupBox4"
        Me.EfgGroupBox4.Size = New System.Drawing.Size(290, 126)
        Me.EfgGroupBox4.TabIndex = 6
        Me.EfgGroupBox4.TabStop = False
        Me.EfgGroupBox4.Text = "Wall friction"
        '
        'RB_IgnoreDFR
        '
        Me.RB_IgnoreDFR.Id = "RB_IgnoreDFR"
        Me.RB_IgnoreDFR.Location = New System.Drawing.Point(8, 18)
        Me.RB_IgnoreDFR.Name = "RB_IgnoreDFR"
        Me.RB_IgnoreDFR.Size = New System.Drawing.Size(270, 20)
        Me.RB_IgnoreDFR.TabIndex = 0
        Me.RB_IgnoreDFR.Text = "Ignore wall friction"
        '
        'RB_UseDpercentage
        '
        Me.RB_UseDpercentage.Id = "RB_UseDpercentage"
        Me.RB_UseDpercentage.Location = New System.Drawing.Point(8, 42)
        Me.RB_UseDpercentage.Name = "RB_UseDpercentage"
        Me.RB_UseDpercentage.Size = New System.Drawing.Size(150, 20)
        Me.RB_UseDpercentage.TabIndex = 1
        Me.RB_UseDpercentage.Text = "% of soil friction:"
        '
        'TXT_DFRpercent
        '
        Me.TXT_DFRpercent.Id = "TXT_DFRpercent"
        Me.TXT_DFRpercent.Location = New System.Drawing.Point(160, 40)
        Me.TXT_DFRpercent.Name = "TXT_DFRpercent"
        Me.TXT_DFRpercent.Size = New System.Drawing.Size(90, 22)
        Me.TXT_DFRpercent.TabIndex = 2
        Me.TXT_DFRpercent.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label105
        '
        Me.Label105.Location = New System.Drawing.Point(254, 44)
        Me.Label105.Name = "Label105"
        Me.Label105.Size = New System.Drawing.Size(30, 16)
        Me.Label105.TabIndex = 3
        Me.Label105.Text = "%"
        '
        'RB_UseSetD
        '
        Me.RB_UseSetD.Id = "RB_UseSetD"
        Me.RB_UseSetD.Location = New System.Drawing.Point(8, 68)
        Me.RB_UseSetD.Name = "RB_UseSetD"
        Me.RB_UseSetD.Size = New System.Drawing.Size(150, 20)
        Me.RB_UseSetD.TabIndex = 4
        Me.RB_UseSetD.Text = "Friction angle:"
        '
        'TXT_DFR
        '
        Me.TXT_DFR.Id = "TXT_DFR"
        Me.TXT_DFR.Location = New System.Drawing.Point(160, 66)
        Me.TXT_DFR.Name = "TXT_DFR"
        Me.TXT_DFR.Size = New System.Drawing.Size(90, 22)
        Me.TXT_DFR.TabIndex = 5
        Me.TXT_DFR.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label106
        '
        Me.Label106.Location = New System.Drawing.Point(254, 70)
        Me.Label106.Name = "Label106"
        Me.Label106.Size = New System.Drawing.Size(30, 16)
        Me.Label106.TabIndex = 6
        Me.Label106.Text = "deg"
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(8, 98)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(150, 16)
        Me.Label14.TabIndex = 7
        Me.Label14.Text = "Adhesion (% of c'):"
        '
        'TXT_AdhesionPER
        '
        Me.TXT_AdhesionPER.Id = "TXT_AdhesionPER"
        Me.TXT_AdhesionPER.Location = New System.Drawing.Point(160, 94)
        Me.TXT_AdhesionPER.Name = "TXT_AdhesionPER"
        Me.TXT_AdhesionPER.Size = New System.Drawing.Size(90, 22)
        Me.TXT_AdhesionPER.TabIndex = 8
        Me.TXT_AdhesionPER.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label107
        '
        Me.Label107.Location = New System.Drawing.Point(254, 98)
        Me.Label107.Name = "Label107"
        Me.Label107.Size = New System.Drawing.Size(30, 16)
        Me.Label107.TabIndex = 9
        Me.Label107.Text = "%"
        '
        'GroupBox14
        '
        Me.GroupBox14.Controls.Add(Me.Label5)
        Me.GroupBox14.Location = New System.Drawing.Point(300, 136)
        Me.GroupBox14.Name = "GroupBox14"
        Me.GroupBox14.Size = New System.Drawing.Size(290, 44)
        Me.GroupBox14.TabIndex = 7
        Me.GroupBox14.TabStop = False
        Me.GroupBox14.Text = "RT wall"
        Me.GroupBox14.Visible = False
        '
        'Label5
        '
        Me.Label5.Id = "Label5"
        Me.Label5.Location = New System.Drawing.Point(8, 18)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(270, 18)
        Me.Label5.TabIndex = 0
        Me.Label5.Text = "Length = RT wall height"
        '
        'GRB_UndrainedSu
        '
        Me.GRB_UndrainedSu.Controls.Add(Me.LAB_UndrainedSuPer)
        Me.GRB_UndrainedSu.Controls.Add(Me.TXT_AdhesionSu)
        Me.GRB_UndrainedSu.Controls.Add(Me.Label108)
        Me.GRB_UndrainedSu.Location = New System.Drawing.Point(300, 184)
        Me.GRB_UndrainedSu.Name = "GRB_UndrainedSu"
        Me.GRB_UndrainedSu.Size = New System.Drawing.Size(290, 48)
        Me.GRB_UndrainedSu.TabIndex = 8
        Me.GRB_UndrainedSu.TabStop = False
        Me.GRB_UndrainedSu.Text = "Undrained clays"
        '
        'LAB_UndrainedSuPer
        '
        Me.LAB_UndrainedSuPer.Location = New System.Drawing.Point(8, 22)
        Me.LAB_UndrainedSuPer.Name = "LAB_UndrainedSuPer"
        Me.LAB_UndrainedSuPer.Size = New System.Drawing.Size(150, 16)
        Me.LAB_UndrainedSuPer.TabIndex = 0
        Me.LAB_UndrainedSuPer.Text = "Adhesion (% of Su):"
        '
        'TXT_AdhesionSu
        '
        Me.TXT_AdhesionSu.Id = "TXT_AdhesionSu"
        Me.TXT_AdhesionSu.Location = New System.Drawing.Point(160, 18)
        Me.TXT_AdhesionSu.Name = "TXT_AdhesionSu"
        Me.TXT_AdhesionSu.Size = New System.Drawing.Size(90, 22)
        Me.TXT_AdhesionSu.TabIndex = 1
        Me.TXT_AdhesionSu.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label108
        '
        Me.Label108.Location = New System.Drawing.Point(254, 22)
        Me.Label108.Name = "Label108"
        Me.Label108.Size = New System.Drawing.Size(30, 16)
        Me.Label108.TabIndex = 2
        Me.Label108.Text = "%"
        '
        'EfgGroupBox7
        '
        Me.EfgGroupBox7.Controls.Add(Me.CHK_TopTR)
        Me.EfgGroupBox7.Controls.Add(Me.CHK_TopROT)
        Me.EfgGroupBox7.Controls.Add(Me.CHK_BotTR)
        Me.EfgGroupBox7.Controls.Add(Me.CHK_BotROT)
        Me.EfgGroupBox7.Controls.Add(Me.CHK_AutoDimension)
        Me.EfgGroupBox7.Location = New System.Drawing.Point(300, 236)
        Me.EfgGroupBox7.Name = "EfgGroupBox7"
        Me.EfgGroupBox7.Size = New System.Drawing.Size(290, 88)
        Me.EfgGroupBox7.TabIndex = 9
        Me.EfgGroupBox7.TabStop = False
        Me.EfgGroupBox7.Text = "Wall end restraints"
        '
        'CHK_TopTR
        '
        Me.CHK_TopTR.Id = "CHK_TopTR"
        Me.CHK_TopTR.Location = New System.Drawing.Point(8, 18)
        Me.CHK_TopTR.Name = "CHK_TopTR"
        Me.CHK_TopTR.Size = New System.Drawing.Size(150, 20)
        Me.CHK_TopTR.TabIndex = 0
        Me.CHK_TopTR.Text = "Top: fixed translation"
        '
        'CHK_TopROT
        '
        Me.CHK_TopROT.Id = "CHK_TopROT"
        Me.CHK_TopROT.Location = New System.Drawing.Point(160, 18)
        Me.CHK_TopROT.Name = "CHK_TopROT"
        Me.CHK_TopROT.Size = New System.Drawing.Size(125, 20)
        Me.CHK_TopROT.TabIndex = 1
        Me.CHK_TopROT.Text = "Top: fixed rotation"
        '
        'CHK_BotTR
        '
        Me.CHK_BotTR.Id = "CHK_BotTR"
        Me.CHK_BotTR.Location = New System.Drawing.Point(8, 40)
        Me.CHK_BotTR.Name = "CHK_BotTR"
        Me.CHK_BotTR.Size = New System.Drawing.Size(150, 20)
        Me.CHK_BotTR.TabIndex = 2
        Me.CHK_BotTR.Text = "Bottom: fixed translation"
        '
        'CHK_BotROT
        '
        Me.CHK_BotROT.Id = "CHK_BotROT"
        Me.CHK_BotROT.Location = New System.Drawing.Point(160, 40)
        Me.CHK_BotROT.Name = "CHK_BotROT"
        Me.CHK_BotROT.Size = New System.Drawing.Size(125, 20)
        Me.CHK_BotROT.TabIndex = 3
        Me.CHK_BotROT.Text = "Bottom: fixed rotation"
        '
        'CHK_AutoDimension
        '
        Me.CHK_AutoDimension.Id = "CHK_AutoDimension"
        Me.CHK_AutoDimension.Location = New System.Drawing.Point(8, 62)
        Me.CHK_AutoDimension.Name = "CHK_AutoDimension"
        Me.CHK_AutoDimension.Size = New System.Drawing.Size(270, 20)
        Me.CHK_AutoDimension.TabIndex = 4
        Me.CHK_AutoDimension.Text = "Auto dimension"
        '
        'EfgGroupBox8
        '
        Me.EfgGroupBox8.Controls.Add(Me.Label10)
        Me.EfgGroupBox8.Controls.Add(Me.TXT_Wnd)
        Me.EfgGroupBox8.Controls.Add(Me.Label13)
        Me.EfgGroupBox8.Controls.Add(Me.TXT_Delta)
        Me.EfgGroupBox8.Controls.Add(Me.Label83)
        Me.EfgGroupBox8.Controls.Add(Me.LAB_L11)
        Me.EfgGroupBox8.Location = New System.Drawing.Point(300, 328)
        Me.EfgGroupBox8.Name = "EfgGroupBox8"
        Me.EfgGroupBox8.Size = New System.Drawing.Size(290, 74)
        Me.EfgGroupBox8.TabIndex = 10
        Me.EfgGroupBox8.TabStop = False
        Me.EfgGroupBox8.Text = "Conventional analysis"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(8, 22)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(150, 16)
        Me.Label10.TabIndex = 0
        Me.Label10.Text = "Nd (passive width factor):"
        '
        'TXT_Wnd
        '
        Me.TXT_Wnd.Id = "TXT_Wnd"
        Me.TXT_Wnd.Location = New System.Drawing.Point(160, 18)
        Me.TXT_Wnd.Name = "TXT_Wnd"
        Me.TXT_Wnd.Size = New System.Drawing.Size(90, 22)
        Me.TXT_Wnd.TabIndex = 1
        Me.TXT_Wnd.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(8, 48)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(150, 16)
        Me.Label13.TabIndex = 2
        Me.Label13.Text = "Delta:"
        '
        'TXT_Delta
        '
        Me.TXT_Delta.Id = "TXT_Delta"
        Me.TXT_Delta.Location = New System.Drawing.Point(160, 44)
        Me.TXT_Delta.Name = "TXT_Delta"
        Me.TXT_Delta.Size = New System.Drawing.Size(90, 22)
        Me.TXT_Delta.TabIndex = 3
        Me.TXT_Delta.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        '
        'Label83
        '
        Me.Label83.Id = "Label83"
        Me.Label83.Location = New System.Drawing.Point(254, 22)
        Me.Label83.Name = "Label83"
        Me.Label83.Size = New System.Drawing.Size(30, 16)
        Me.Label83.TabIndex = 4
        Me.Label83.Text = "-"
        '
        'LAB_L11
        '
        Me.LAB_L11.Location = New System.Drawing.Point(254, 48)
        Me.LAB_L11.Name = "LAB_L11"
        Me.LAB_L11.Size = New System.Drawing.Size(30, 16)
        Me.LAB_L11.TabIndex = 5
        Me.LAB_L11.Text = "m"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.CHK_IsSlave)
        Me.GroupBox1.Controls.Add(Me.Drop_DownSlave)
        Me.GroupBox1.Location = New System.Drawing.Point(300, 406)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(290, 48)
        Me.GroupBox1.TabIndex = 11
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Master / slave"
        '
        'CHK_IsSlave
        '
        Me.CHK_IsSlave.Id = "CHK_IsSlave"
        Me.CHK_IsSlave.Location = New System.Drawing.Point(8, 20)
        Me.CHK_IsSlave.Name = "CHK_IsSlave"
        Me.CHK_IsSlave.Size = New System.Drawing.Size(120, 20)
        Me.CHK_IsSlave.TabIndex = 0
        Me.CHK_IsSlave.Text = "Wall is slave"
        '
        'Drop_DownSlave
        '
        Me.Drop_DownSlave.Id = "Drop_DownSlave"
        Me.Drop_DownSlave.Location = New System.Drawing.Point(134, 17)
        Me.Drop_DownSlave.Name = "Drop_DownSlave"
        Me.Drop_DownSlave.Popup = Me.PopupMenu1
        Me.Drop_DownSlave.Size = New System.Drawing.Size(146, 24)
        Me.Drop_DownSlave.TabIndex = 1
        Me.Drop_DownSlave.Text = "Connection"
        '
        'PopupMenu1
        '
        Me.PopupMenu1.Items.AddRange(New System.Windows.Forms.Control() {Me.BTN_Slave_MainWall, Me.BTN_Slave_ElementMaster, Me.BTN_Slave_ElementsSlave})
        Me.PopupMenu1.PlacementMode = Elegant.Ui.PopupPlacementMode.Bottom
        Me.PopupMenu1.Size = New System.Drawing.Size(400, 80)
        '
        'BTN_Slave_MainWall
        '
        Me.BTN_Slave_MainWall.Id = "BTN_Slave_MainWall"
        Me.BTN_Slave_MainWall.Name = "BTN_Slave_MainWall"
        Me.BTN_Slave_MainWall.Size = New System.Drawing.Size(400, 24)
        Me.BTN_Slave_MainWall.TabIndex = 0
        Me.BTN_Slave_MainWall.Tag = False
        Me.BTN_Slave_MainWall.Text = "Main wall (master)"
        '
        'BTN_Slave_ElementMaster
        '
        Me.BTN_Slave_ElementMaster.Id = "BTN_Slave_ElementMaster"
        Me.BTN_Slave_ElementMaster.Name = "BTN_Slave_ElementMaster"
        Me.BTN_Slave_ElementMaster.Size = New System.Drawing.Size(400, 24)
        Me.BTN_Slave_ElementMaster.TabIndex = 1
        Me.BTN_Slave_ElementMaster.Tag = False
        Me.BTN_Slave_ElementMaster.Text = "Rigid lining connected to the main wall (master)"
        '
        'BTN_Slave_ElementsSlave
        '
        Me.BTN_Slave_ElementsSlave.Id = "BTN_Slave_ElementsSlave"
        Me.BTN_Slave_ElementsSlave.Name = "BTN_Slave_ElementsSlave"
        Me.BTN_Slave_ElementsSlave.Size = New System.Drawing.Size(400, 24)
        Me.BTN_Slave_ElementsSlave.TabIndex = 2
        Me.BTN_Slave_ElementsSlave.Tag = True
        Me.BTN_Slave_ElementsSlave.Text = "Rigid lining connected as slave to the master wall"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.PIC_Draw1)
        Me.GroupBox2.Location = New System.Drawing.Point(596, 6)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(226, 448)
        Me.GroupBox2.TabIndex = 12
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Wall"
        '
        'PIC_Draw1
        '
        Me.PIC_Draw1.BackColor = System.Drawing.Color.White
        Me.PIC_Draw1.Location = New System.Drawing.Point(6, 16)
        Me.PIC_Draw1.Name = "PIC_Draw1"
        Me.PIC_Draw1.Size = New System.Drawing.Size(214, 426)
        Me.PIC_Draw1.TabIndex = 0
        Me.PIC_Draw1.TabStop = False
        '
        'BTNok
        '
        Me.BTNok.Id = "BTNok"
        Me.BTNok.Location = New System.Drawing.Point(650, 502)
        Me.BTNok.Name = "BTNok"
        Me.BTNok.Size = New System.Drawing.Size(90, 28)
        Me.BTNok.TabIndex = 1
        Me.BTNok.Text = "OK"
        '
        'BTNcancel
        '
        Me.BTNcancel.Id = "BTNcancel"
        Me.BTNcancel.Location = New System.Drawing.Point(750, 502)
        Me.BTNcancel.Name = "BTNcancel"
        Me.BTNcancel.Size = New System.Drawing.Size(90, 28)
        Me.BTNcancel.TabIndex = 2
        Me.BTNcancel.Text = "Cancel"
        '
        'FRM_QuickWall
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(852, 540)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.BTNok)
        Me.Controls.Add(Me.BTNcancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_QuickWall"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Wall"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.EfgGroupBox1.ResumeLayout(False)
        Me.EfgGroupBox2.ResumeLayout(False)
        CType(Me.PBX_WallType, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GRB_WallElements.ResumeLayout(False)
        CType(Me.DGR, System.ComponentModel.ISupportInitialize).EndInit()
        Me.EfgGroupBox3.ResumeLayout(False)
        Me.EfgGroupBox5.ResumeLayout(False)
        Me.GRB_WE_POS.ResumeLayout(False)
        Me.EfgGroupBox4.ResumeLayout(False)
        Me.GroupBox14.ResumeLayout(False)
        Me.GRB_UndrainedSu.ResumeLayout(False)
        Me.EfgGroupBox7.ResumeLayout(False)
        Me.EfgGroupBox8.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        CType(Me.PopupMenu1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PIC_Draw1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
