Partial Class FRM_RT_Wall
    Inherits System.Windows.Forms.Form

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    Private components As System.ComponentModel.IContainer
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim ListViewItem1 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("Wall type 0", 0)
        Dim ListViewItem2 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("Wall type 1", 1)
        Dim ListViewItem3 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("Wall type 2", 2)
        Dim ListViewItem4 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("Wall type 3", 3)
        Dim ListViewItem5 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("Wall type 4", 4)
        Dim ListViewItem6 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("Wall type 5", 5)
        Dim ListViewItem7 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("Wall type 6", 6)
        Dim ListViewItem8 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("Wall type 7", 7)
        Dim ListViewItem9 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("Wall type 8", 8)
        Dim ListViewItem10 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("Wall type 9", 9)
        Dim ListViewItem11 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("Wall type 10", 10)
        Dim ListViewItem12 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("Wall type 11", 11)
        Dim ListViewItem13 As System.Windows.Forms.ListViewItem = New System.Windows.Forms.ListViewItem("Wall type 12", 12)
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_RT_Wall))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.Tab_Dim = New System.Windows.Forms.TabPage()
        Me.DGR = New System.Windows.Forms.DataGridView()
        Me.REB_USE = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.REB_P1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.REB_P2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.REB_TYPE = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.REB_S = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.REB_N = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.REB_C = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_Ast = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.GroupBox8 = New System.Windows.Forms.GroupBox()
        Me.TXT_Name = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.PAN_ShearKey = New System.Windows.Forms.Panel()
        Me.TXT_Yk = New System.Windows.Forms.TextBox()
        Me.TXT_Xk = New System.Windows.Forms.TextBox()
        Me.TXT_Tk = New System.Windows.Forms.TextBox()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.PAN_ToeWidth = New System.Windows.Forms.Panel()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.TXT_Xt = New System.Windows.Forms.TextBox()
        Me.PAN_Stem = New System.Windows.Forms.Panel()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.TXT_Ys = New System.Windows.Forms.TextBox()
        Me.PAN_HeelWidth = New System.Windows.Forms.Panel()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TXT_Xh = New System.Windows.Forms.TextBox()
        Me.CHK_UseHeel = New System.Windows.Forms.CheckBox()
        Me.CHK_DrainBackFace = New System.Windows.Forms.CheckBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.CHK_Front_Wall = New System.Windows.Forms.CheckBox()
        Me.CHK_UseKey = New System.Windows.Forms.CheckBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TXT_Tt = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TXT_H = New System.Windows.Forms.TextBox()
        Me.TXT_B = New System.Windows.Forms.TextBox()
        Me.TXT_Ts = New System.Windows.Forms.TextBox()
        Me.TXT_Xs = New System.Windows.Forms.TextBox()
        Me.TXT_Th = New System.Windows.Forms.TextBox()
        Me.CHK_Stem = New System.Windows.Forms.CheckBox()
        Me.CHK_BackWall = New System.Windows.Forms.CheckBox()
        Me.CHK_UseToe = New System.Windows.Forms.CheckBox()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Label44 = New System.Windows.Forms.Label()
        Me.Label41 = New System.Windows.Forms.Label()
        Me.CBX_RebarMat = New System.Windows.Forms.ComboBox()
        Me.CBX_ConcMat = New System.Windows.Forms.ComboBox()
        Me.Label32 = New System.Windows.Forms.Label()
        Me.TXT_gConc = New System.Windows.Forms.TextBox()
        Me.LAB_g1 = New System.Windows.Forms.Label()
        Me.Label31 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.CBX_fyRebar = New System.Windows.Forms.ComboBox()
        Me.TXT_FcTP = New System.Windows.Forms.TextBox()
        Me.CBX_Fc = New System.Windows.Forms.ComboBox()
        Me.LAB_E1 = New System.Windows.Forms.Label()
        Me.TXT_Econc = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.LAB_Fc1 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.LAB_Fc2 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.DGR_sliding = New System.Windows.Forms.DataGridView()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.DGR_bearing = New System.Windows.Forms.DataGridView()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.Panel3 = New System.Windows.Forms.Panel()
        Me.Label30 = New System.Windows.Forms.Label()
        Me.Label33 = New System.Windows.Forms.Label()
        Me.Label29 = New System.Windows.Forms.Label()
        Me.Label25 = New System.Windows.Forms.Label()
        Me.Label26 = New System.Windows.Forms.Label()
        Me.Label27 = New System.Windows.Forms.Label()
        Me.Label28 = New System.Windows.Forms.Label()
        Me.Label23 = New System.Windows.Forms.Label()
        Me.Label24 = New System.Windows.Forms.Label()
        Me.Label22 = New System.Windows.Forms.Label()
        Me.Label21 = New System.Windows.Forms.Label()
        Me.BTNCancel = New System.Windows.Forms.Button()
        Me.BTNOk = New System.Windows.Forms.Button()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.CHK_UseEdgeDrive = New System.Windows.Forms.CheckBox()
        Me.CBX_Rshrink = New System.Windows.Forms.ComboBox()
        Me.Label63 = New System.Windows.Forms.Label()
        Me.LAB_D1 = New System.Windows.Forms.Label()
        Me.TXT_Rs_S = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.HelpProvider1 = New System.Windows.Forms.HelpProvider()
        Me.FormFrameSkinner1 = New Elegant.Ui.FormFrameSkinner()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.ListViewType = New System.Windows.Forms.ListView()
        Me.COL_WallType = New System.Windows.Forms.ColumnHeader()
        Me.ImageList1 = New System.Windows.Forms.ImageList(Me.components)
        Me.Label18 = New System.Windows.Forms.Label()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Panel2 = New System.Windows.Forms.Panel()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.TabControl1.SuspendLayout()
        Me.Tab_Dim.SuspendLayout()
        CType(Me.DGR, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox8.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.PAN_ShearKey.SuspendLayout()
        Me.PAN_ToeWidth.SuspendLayout()
        Me.PAN_Stem.SuspendLayout()
        Me.PAN_HeelWidth.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.DGR_sliding, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGR_bearing, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabPage3.SuspendLayout()
        Me.Panel3.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox2.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel2.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.Tab_Dim)
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(154, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(956, 466)
        Me.TabControl1.TabIndex = 0
        '
        'Tab_Dim
        '
        Me.Tab_Dim.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.Tab_Dim.Controls.Add(Me.DGR)
        Me.Tab_Dim.Controls.Add(Me.Panel1)
        Me.Tab_Dim.Controls.Add(Me.GroupBox8)
        Me.Tab_Dim.Controls.Add(Me.GroupBox1)
        Me.Tab_Dim.Location = New System.Drawing.Point(4, 22)
        Me.Tab_Dim.Name = "Tab_Dim"
        Me.Tab_Dim.Size = New System.Drawing.Size(948, 440)
        Me.Tab_Dim.TabIndex = 1
        Me.Tab_Dim.Text = "Dimensions"
        '
        'DGR
        '
        Me.DGR.AllowUserToAddRows = False
        Me.DGR.AllowUserToDeleteRows = False
        Me.DGR.AllowUserToResizeRows = False
        Me.DGR.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.DGR.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGR.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.REB_USE, Me.REB_P1, Me.REB_P2, Me.REB_TYPE, Me.REB_S, Me.REB_N, Me.REB_C, Me.COL_Ast})
        Me.DGR.Dock = System.Windows.Forms.DockStyle.Left
        Me.DGR.Location = New System.Drawing.Point(155, 39)
        Me.DGR.Name = "DGR"
        Me.DGR.RowHeadersVisible = False
        Me.DGR.Size = New System.Drawing.Size(355, 401)
        Me.DGR.TabIndex = 8
        '
        'REB_USE
        '
        Me.REB_USE.FalseValue = "0"
        Me.REB_USE.Frozen = True
        Me.REB_USE.HeaderText = "Use"
        Me.REB_USE.IndeterminateValue = "-1"
        Me.REB_USE.Name = "REB_USE"
        Me.REB_USE.TrueValue = "1"
        Me.REB_USE.Width = 40
        '
        'REB_P1
        '
        Me.REB_P1.Frozen = True
        Me.REB_P1.HeaderText = "P1"
        Me.REB_P1.Name = "REB_P1"
        Me.REB_P1.ReadOnly = True
        Me.REB_P1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.REB_P1.Width = 40
        '
        'REB_P2
        '
        Me.REB_P2.Frozen = True
        Me.REB_P2.HeaderText = "P2"
        Me.REB_P2.Name = "REB_P2"
        Me.REB_P2.ReadOnly = True
        Me.REB_P2.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.REB_P2.Width = 40
        '
        'REB_TYPE
        '
        Me.REB_TYPE.HeaderText = "Rebar"
        Me.REB_TYPE.Name = "REB_TYPE"
        Me.REB_TYPE.ToolTipText = "Select reinforcement"
        Me.REB_TYPE.Width = 60
        '
        'REB_S
        '
        Me.REB_S.HeaderText = "S"
        Me.REB_S.Name = "REB_S"
        Me.REB_S.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.REB_S.Width = 30
        '
        'REB_N
        '
        Me.REB_N.HeaderText = "No."
        Me.REB_N.Name = "REB_N"
        Me.REB_N.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.REB_N.Width = 40
        '
        'REB_C
        '
        Me.REB_C.HeaderText = "Clear"
        Me.REB_C.Name = "REB_C"
        Me.REB_C.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.REB_C.Width = 50
        '
        'COL_Ast
        '
        Me.COL_Ast.HeaderText = "Ast"
        Me.COL_Ast.Name = "COL_Ast"
        Me.COL_Ast.Width = 50
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel1.Location = New System.Drawing.Point(512, 39)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(436, 401)
        Me.Panel1.TabIndex = 0
        '
        'GroupBox8
        '
        Me.GroupBox8.Controls.Add(Me.TXT_Name)
        Me.GroupBox8.Dock = System.Windows.Forms.DockStyle.Top
        Me.GroupBox8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GroupBox8.Location = New System.Drawing.Point(155, 0)
        Me.GroupBox8.Name = "GroupBox8"
        Me.GroupBox8.Size = New System.Drawing.Size(793, 39)
        Me.GroupBox8.TabIndex = 27
        Me.GroupBox8.TabStop = False
        Me.GroupBox8.Text = "Wall Name"
        '
        'TXT_Name
        '
        Me.TXT_Name.Location = New System.Drawing.Point(8, 16)
        Me.TXT_Name.Name = "TXT_Name"
        Me.TXT_Name.Size = New System.Drawing.Size(347, 20)
        Me.TXT_Name.TabIndex = 0
        Me.TXT_Name.Text = "TextBox1"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.PAN_ShearKey)
        Me.GroupBox1.Controls.Add(Me.PAN_ToeWidth)
        Me.GroupBox1.Controls.Add(Me.PAN_Stem)
        Me.GroupBox1.Controls.Add(Me.PAN_HeelWidth)
        Me.GroupBox1.Controls.Add(Me.CHK_UseHeel)
        Me.GroupBox1.Controls.Add(Me.CHK_DrainBackFace)
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.CHK_Front_Wall)
        Me.GroupBox1.Controls.Add(Me.CHK_UseKey)
        Me.GroupBox1.Controls.Add(Me.Label7)
        Me.GroupBox1.Controls.Add(Me.Label6)
        Me.GroupBox1.Controls.Add(Me.Label5)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.TXT_Tt)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.TXT_H)
        Me.GroupBox1.Controls.Add(Me.TXT_B)
        Me.GroupBox1.Controls.Add(Me.TXT_Ts)
        Me.GroupBox1.Controls.Add(Me.TXT_Xs)
        Me.GroupBox1.Controls.Add(Me.TXT_Th)
        Me.GroupBox1.Controls.Add(Me.CHK_Stem)
        Me.GroupBox1.Controls.Add(Me.CHK_BackWall)
        Me.GroupBox1.Controls.Add(Me.CHK_UseToe)
        Me.GroupBox1.Dock = System.Windows.Forms.DockStyle.Left
        Me.GroupBox1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GroupBox1.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(155, 440)
        Me.GroupBox1.TabIndex = 23
        Me.GroupBox1.TabStop = False
        '
        'PAN_ShearKey
        '
        Me.PAN_ShearKey.Controls.Add(Me.TXT_Yk)
        Me.PAN_ShearKey.Controls.Add(Me.TXT_Xk)
        Me.PAN_ShearKey.Controls.Add(Me.TXT_Tk)
        Me.PAN_ShearKey.Controls.Add(Me.Label11)
        Me.PAN_ShearKey.Controls.Add(Me.Label2)
        Me.PAN_ShearKey.Controls.Add(Me.Label13)
        Me.PAN_ShearKey.Location = New System.Drawing.Point(15, 329)
        Me.PAN_ShearKey.Name = "PAN_ShearKey"
        Me.PAN_ShearKey.Size = New System.Drawing.Size(137, 74)
        Me.PAN_ShearKey.TabIndex = 43
        Me.PAN_ShearKey.Visible = False
        '
        'TXT_Yk
        '
        Me.TXT_Yk.Location = New System.Drawing.Point(64, 3)
        Me.TXT_Yk.Name = "TXT_Yk"
        Me.TXT_Yk.Size = New System.Drawing.Size(56, 20)
        Me.TXT_Yk.TabIndex = 11
        Me.TXT_Yk.Text = "TextBox11"
        '
        'TXT_Xk
        '
        Me.TXT_Xk.Location = New System.Drawing.Point(63, 25)
        Me.TXT_Xk.Name = "TXT_Xk"
        Me.TXT_Xk.Size = New System.Drawing.Size(57, 20)
        Me.TXT_Xk.TabIndex = 10
        Me.TXT_Xk.Text = "TextBox10"
        '
        'TXT_Tk
        '
        Me.TXT_Tk.Location = New System.Drawing.Point(64, 48)
        Me.TXT_Tk.Name = "TXT_Tk"
        Me.TXT_Tk.Size = New System.Drawing.Size(57, 20)
        Me.TXT_Tk.TabIndex = 12
        Me.TXT_Tk.Text = "TextBox12"
        '
        'Label11
        '
        Me.Label11.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.Label11.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label11.Location = New System.Drawing.Point(3, 21)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(57, 24)
        Me.Label11.TabIndex = 31
        Me.Label11.Text = "Distance  to left corner"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(2, 3)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(56, 20)
        Me.Label2.TabIndex = 32
        Me.Label2.Text = "Height"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label13
        '
        Me.Label13.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.Label13.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label13.Location = New System.Drawing.Point(4, 48)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(56, 19)
        Me.Label13.TabIndex = 34
        Me.Label13.Text = "Thickness"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'PAN_ToeWidth
        '
        Me.PAN_ToeWidth.Controls.Add(Me.Label17)
        Me.PAN_ToeWidth.Controls.Add(Me.TXT_Xt)
        Me.PAN_ToeWidth.Location = New System.Drawing.Point(3, 146)
        Me.PAN_ToeWidth.Name = "PAN_ToeWidth"
        Me.PAN_ToeWidth.Size = New System.Drawing.Size(149, 32)
        Me.PAN_ToeWidth.TabIndex = 42
        Me.PAN_ToeWidth.Visible = False
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(0, 4)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(74, 24)
        Me.Label17.TabIndex = 41
        Me.Label17.Text = "Toe width"
        Me.Label17.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TXT_Xt
        '
        Me.TXT_Xt.Enabled = False
        Me.TXT_Xt.Location = New System.Drawing.Point(75, 4)
        Me.TXT_Xt.Name = "TXT_Xt"
        Me.TXT_Xt.Size = New System.Drawing.Size(64, 20)
        Me.TXT_Xt.TabIndex = 7
        Me.TXT_Xt.Text = "TextBox7"
        '
        'PAN_Stem
        '
        Me.PAN_Stem.Controls.Add(Me.Label12)
        Me.PAN_Stem.Controls.Add(Me.TXT_Ys)
        Me.PAN_Stem.Location = New System.Drawing.Point(2, 208)
        Me.PAN_Stem.Name = "PAN_Stem"
        Me.PAN_Stem.Size = New System.Drawing.Size(141, 29)
        Me.PAN_Stem.TabIndex = 40
        Me.PAN_Stem.Visible = False
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(1, 3)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(72, 24)
        Me.Label12.TabIndex = 37
        Me.Label12.Text = "Stem height"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TXT_Ys
        '
        Me.TXT_Ys.Location = New System.Drawing.Point(76, 4)
        Me.TXT_Ys.Name = "TXT_Ys"
        Me.TXT_Ys.Size = New System.Drawing.Size(64, 20)
        Me.TXT_Ys.TabIndex = 6
        Me.TXT_Ys.Text = "TextBox6"
        '
        'PAN_HeelWidth
        '
        Me.PAN_HeelWidth.Controls.Add(Me.Label14)
        Me.PAN_HeelWidth.Controls.Add(Me.TXT_Xh)
        Me.PAN_HeelWidth.Location = New System.Drawing.Point(6, 250)
        Me.PAN_HeelWidth.Name = "PAN_HeelWidth"
        Me.PAN_HeelWidth.Size = New System.Drawing.Size(141, 38)
        Me.PAN_HeelWidth.TabIndex = 39
        Me.PAN_HeelWidth.Visible = False
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(3, 4)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(72, 24)
        Me.Label14.TabIndex = 38
        Me.Label14.Text = "Heel width"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TXT_Xh
        '
        Me.TXT_Xh.Enabled = False
        Me.TXT_Xh.Location = New System.Drawing.Point(75, 7)
        Me.TXT_Xh.Name = "TXT_Xh"
        Me.TXT_Xh.Size = New System.Drawing.Size(64, 20)
        Me.TXT_Xh.TabIndex = 5
        Me.TXT_Xh.Text = "TextBox5"
        '
        'CHK_UseHeel
        '
        Me.CHK_UseHeel.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.CHK_UseHeel.Location = New System.Drawing.Point(158, 250)
        Me.CHK_UseHeel.Name = "CHK_UseHeel"
        Me.CHK_UseHeel.Size = New System.Drawing.Size(71, 30)
        Me.CHK_UseHeel.TabIndex = 36
        Me.CHK_UseHeel.Text = "Heel Width"
        Me.CHK_UseHeel.UseVisualStyleBackColor = False
        Me.CHK_UseHeel.Visible = False
        '
        'CHK_DrainBackFace
        '
        Me.CHK_DrainBackFace.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.CHK_DrainBackFace.Location = New System.Drawing.Point(6, 409)
        Me.CHK_DrainBackFace.Name = "CHK_DrainBackFace"
        Me.CHK_DrainBackFace.Size = New System.Drawing.Size(138, 24)
        Me.CHK_DrainBackFace.TabIndex = 26
        Me.CHK_DrainBackFace.Text = "Drain back face"
        Me.CHK_DrainBackFace.UseVisualStyleBackColor = False
        '
        'Label9
        '
        Me.Label9.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.Label9.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label9.Location = New System.Drawing.Point(6, 88)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(70, 24)
        Me.Label9.TabIndex = 30
        Me.Label9.Text = "Distance  to left Top corner"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CHK_Front_Wall
        '
        Me.CHK_Front_Wall.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.CHK_Front_Wall.Location = New System.Drawing.Point(157, 286)
        Me.CHK_Front_Wall.Name = "CHK_Front_Wall"
        Me.CHK_Front_Wall.Size = New System.Drawing.Size(136, 20)
        Me.CHK_Front_Wall.TabIndex = 21
        Me.CHK_Front_Wall.Text = "Use Front Slope"
        Me.CHK_Front_Wall.UseVisualStyleBackColor = False
        Me.CHK_Front_Wall.Visible = False
        '
        'CHK_UseKey
        '
        Me.CHK_UseKey.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.CHK_UseKey.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.CHK_UseKey.Location = New System.Drawing.Point(5, 306)
        Me.CHK_UseKey.Name = "CHK_UseKey"
        Me.CHK_UseKey.Size = New System.Drawing.Size(184, 32)
        Me.CHK_UseKey.TabIndex = 15
        Me.CHK_UseKey.Text = "Use key"
        Me.CHK_UseKey.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.CHK_UseKey.UseVisualStyleBackColor = False
        '
        'Label7
        '
        Me.Label7.Location = New System.Drawing.Point(12, 182)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(65, 24)
        Me.Label7.TabIndex = 28
        Me.Label7.Text = "Toe Thick"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label6
        '
        Me.Label6.Location = New System.Drawing.Point(10, 119)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(65, 24)
        Me.Label6.TabIndex = 26
        Me.Label6.Text = "Heel Thick"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label5
        '
        Me.Label5.Location = New System.Drawing.Point(15, 65)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(59, 20)
        Me.Label5.TabIndex = 25
        Me.Label5.Text = "Top Width"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(23, 38)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(50, 20)
        Me.Label4.TabIndex = 24
        Me.Label4.Text = "Base"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TXT_Tt
        '
        Me.TXT_Tt.Location = New System.Drawing.Point(78, 184)
        Me.TXT_Tt.Name = "TXT_Tt"
        Me.TXT_Tt.Size = New System.Drawing.Size(64, 20)
        Me.TXT_Tt.TabIndex = 9
        Me.TXT_Tt.Text = "TextBox9"
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(24, 13)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(50, 20)
        Me.Label3.TabIndex = 23
        Me.Label3.Text = "Height"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TXT_H
        '
        Me.TXT_H.Location = New System.Drawing.Point(78, 13)
        Me.TXT_H.Name = "TXT_H"
        Me.TXT_H.Size = New System.Drawing.Size(64, 20)
        Me.TXT_H.TabIndex = 2
        Me.TXT_H.Text = "TextBox2"
        '
        'TXT_B
        '
        Me.TXT_B.Location = New System.Drawing.Point(78, 39)
        Me.TXT_B.Name = "TXT_B"
        Me.TXT_B.Size = New System.Drawing.Size(64, 20)
        Me.TXT_B.TabIndex = 8
        Me.TXT_B.Text = "TextBox8"
        '
        'TXT_Ts
        '
        Me.TXT_Ts.Location = New System.Drawing.Point(78, 65)
        Me.TXT_Ts.Name = "TXT_Ts"
        Me.TXT_Ts.Size = New System.Drawing.Size(64, 20)
        Me.TXT_Ts.TabIndex = 4
        Me.TXT_Ts.Text = "TextBox4"
        '
        'TXT_Xs
        '
        Me.HelpProvider1.SetHelpString(Me.TXT_Xs, "Horizontal distance from Left Base Limit to Top Left Wall corner")
        Me.TXT_Xs.Location = New System.Drawing.Point(78, 91)
        Me.TXT_Xs.Name = "TXT_Xs"
        Me.HelpProvider1.SetShowHelp(Me.TXT_Xs, True)
        Me.TXT_Xs.Size = New System.Drawing.Size(66, 20)
        Me.TXT_Xs.TabIndex = 3
        Me.TXT_Xs.Text = "TextBox3"
        '
        'TXT_Th
        '
        Me.TXT_Th.Location = New System.Drawing.Point(78, 121)
        Me.TXT_Th.Name = "TXT_Th"
        Me.TXT_Th.Size = New System.Drawing.Size(64, 20)
        Me.TXT_Th.TabIndex = 1
        Me.TXT_Th.Text = "TextBox1"
        '
        'CHK_Stem
        '
        Me.CHK_Stem.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.CHK_Stem.Location = New System.Drawing.Point(158, 208)
        Me.CHK_Stem.Name = "CHK_Stem"
        Me.CHK_Stem.Size = New System.Drawing.Size(138, 24)
        Me.CHK_Stem.TabIndex = 22
        Me.CHK_Stem.Text = "Use Stem"
        Me.CHK_Stem.UseVisualStyleBackColor = False
        Me.CHK_Stem.Visible = False
        '
        'CHK_BackWall
        '
        Me.CHK_BackWall.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.CHK_BackWall.CheckAlign = System.Drawing.ContentAlignment.TopLeft
        Me.CHK_BackWall.Location = New System.Drawing.Point(158, 232)
        Me.CHK_BackWall.Name = "CHK_BackWall"
        Me.CHK_BackWall.Size = New System.Drawing.Size(138, 47)
        Me.CHK_BackWall.TabIndex = 20
        Me.CHK_BackWall.Text = "Use Back Slope"
        Me.CHK_BackWall.TextAlign = System.Drawing.ContentAlignment.TopLeft
        Me.CHK_BackWall.UseVisualStyleBackColor = False
        Me.CHK_BackWall.Visible = False
        '
        'CHK_UseToe
        '
        Me.CHK_UseToe.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.CHK_UseToe.Location = New System.Drawing.Point(158, 147)
        Me.CHK_UseToe.Name = "CHK_UseToe"
        Me.CHK_UseToe.Size = New System.Drawing.Size(138, 25)
        Me.CHK_UseToe.TabIndex = 35
        Me.CHK_UseToe.Text = "Toe Width"
        Me.CHK_UseToe.UseVisualStyleBackColor = False
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.TabPage1.Controls.Add(Me.GroupBox4)
        Me.TabPage1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(948, 440)
        Me.TabPage1.TabIndex = 2
        Me.TabPage1.Text = "Materials"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.Label44)
        Me.GroupBox4.Controls.Add(Me.Label41)
        Me.GroupBox4.Controls.Add(Me.CBX_RebarMat)
        Me.GroupBox4.Controls.Add(Me.CBX_ConcMat)
        Me.GroupBox4.Controls.Add(Me.Label32)
        Me.GroupBox4.Controls.Add(Me.TXT_gConc)
        Me.GroupBox4.Controls.Add(Me.LAB_g1)
        Me.GroupBox4.Controls.Add(Me.Label31)
        Me.GroupBox4.Controls.Add(Me.Label15)
        Me.GroupBox4.Controls.Add(Me.CBX_fyRebar)
        Me.GroupBox4.Controls.Add(Me.TXT_FcTP)
        Me.GroupBox4.Controls.Add(Me.CBX_Fc)
        Me.GroupBox4.Controls.Add(Me.LAB_E1)
        Me.GroupBox4.Controls.Add(Me.TXT_Econc)
        Me.GroupBox4.Controls.Add(Me.Label1)
        Me.GroupBox4.Controls.Add(Me.LAB_Fc1)
        Me.GroupBox4.Controls.Add(Me.Label16)
        Me.GroupBox4.Controls.Add(Me.LAB_Fc2)
        Me.GroupBox4.Controls.Add(Me.Label10)
        Me.GroupBox4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GroupBox4.Location = New System.Drawing.Point(3, 3)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(406, 124)
        Me.GroupBox4.TabIndex = 8
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Concrete Materials"
        '
        'Label44
        '
        Me.Label44.Location = New System.Drawing.Point(13, 47)
        Me.Label44.Name = "Label44"
        Me.Label44.Size = New System.Drawing.Size(87, 18)
        Me.Label44.TabIndex = 28
        Me.Label44.Text = "Rebar steel mat."
        Me.Label44.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label41
        '
        Me.Label41.Location = New System.Drawing.Point(19, 20)
        Me.Label41.Name = "Label41"
        Me.Label41.Size = New System.Drawing.Size(81, 16)
        Me.Label41.TabIndex = 27
        Me.Label41.Text = "Concrete mat."
        Me.Label41.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CBX_RebarMat
        '
        Me.CBX_RebarMat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBX_RebarMat.FormattingEnabled = True
        Me.CBX_RebarMat.Location = New System.Drawing.Point(106, 47)
        Me.CBX_RebarMat.Name = "CBX_RebarMat"
        Me.CBX_RebarMat.Size = New System.Drawing.Size(122, 21)
        Me.CBX_RebarMat.TabIndex = 26
        '
        'CBX_ConcMat
        '
        Me.CBX_ConcMat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBX_ConcMat.FormattingEnabled = True
        Me.CBX_ConcMat.Location = New System.Drawing.Point(106, 20)
        Me.CBX_ConcMat.Name = "CBX_ConcMat"
        Me.CBX_ConcMat.Size = New System.Drawing.Size(122, 21)
        Me.CBX_ConcMat.TabIndex = 25
        '
        'Label32
        '
        Me.Label32.Location = New System.Drawing.Point(172, 90)
        Me.Label32.Name = "Label32"
        Me.Label32.Size = New System.Drawing.Size(40, 16)
        Me.Label32.TabIndex = 24
        Me.Label32.Text = "%"
        '
        'TXT_gConc
        '
        Me.TXT_gConc.Enabled = False
        Me.TXT_gConc.Location = New System.Drawing.Point(258, 91)
        Me.TXT_gConc.Name = "TXT_gConc"
        Me.TXT_gConc.Size = New System.Drawing.Size(86, 20)
        Me.TXT_gConc.TabIndex = 21
        '
        'LAB_g1
        '
        Me.LAB_g1.Location = New System.Drawing.Point(346, 94)
        Me.LAB_g1.Name = "LAB_g1"
        Me.LAB_g1.Size = New System.Drawing.Size(40, 16)
        Me.LAB_g1.TabIndex = 20
        Me.LAB_g1.Text = "kcf"
        '
        'Label31
        '
        Me.Label31.Location = New System.Drawing.Point(21, 84)
        Me.Label31.Name = "Label31"
        Me.Label31.Size = New System.Drawing.Size(101, 28)
        Me.Label31.TabIndex = 23
        Me.Label31.Text = "Percent Strength in Tension"
        Me.Label31.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label15
        '
        Me.Label15.Location = New System.Drawing.Point(237, 91)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(21, 16)
        Me.Label15.TabIndex = 19
        Me.Label15.Text = "g"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CBX_fyRebar
        '
        Me.CBX_fyRebar.Enabled = False
        Me.CBX_fyRebar.Items.AddRange(New Object() {"45", "60", "80"})
        Me.CBX_fyRebar.Location = New System.Drawing.Point(258, 44)
        Me.CBX_fyRebar.Name = "CBX_fyRebar"
        Me.CBX_fyRebar.Size = New System.Drawing.Size(88, 21)
        Me.CBX_fyRebar.TabIndex = 18
        Me.CBX_fyRebar.Text = "60"
        '
        'TXT_FcTP
        '
        Me.TXT_FcTP.Location = New System.Drawing.Point(121, 87)
        Me.TXT_FcTP.Name = "TXT_FcTP"
        Me.TXT_FcTP.Size = New System.Drawing.Size(49, 20)
        Me.TXT_FcTP.TabIndex = 22
        Me.TXT_FcTP.Text = "0"
        '
        'CBX_Fc
        '
        Me.CBX_Fc.Enabled = False
        Me.CBX_Fc.Items.AddRange(New Object() {"3", "4", "5", "6"})
        Me.CBX_Fc.Location = New System.Drawing.Point(258, 20)
        Me.CBX_Fc.Name = "CBX_Fc"
        Me.CBX_Fc.Size = New System.Drawing.Size(88, 21)
        Me.CBX_Fc.TabIndex = 17
        Me.CBX_Fc.Text = "4"
        '
        'LAB_E1
        '
        Me.LAB_E1.Location = New System.Drawing.Point(346, 68)
        Me.LAB_E1.Name = "LAB_E1"
        Me.LAB_E1.Size = New System.Drawing.Size(40, 16)
        Me.LAB_E1.TabIndex = 16
        Me.LAB_E1.Text = "ksi"
        '
        'TXT_Econc
        '
        Me.TXT_Econc.Enabled = False
        Me.TXT_Econc.Location = New System.Drawing.Point(258, 68)
        Me.TXT_Econc.Name = "TXT_Econc"
        Me.TXT_Econc.Size = New System.Drawing.Size(86, 20)
        Me.TXT_Econc.TabIndex = 15
        Me.TXT_Econc.Text = "3600"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(237, 68)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(21, 16)
        Me.Label1.TabIndex = 14
        Me.Label1.Text = "E"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LAB_Fc1
        '
        Me.LAB_Fc1.Location = New System.Drawing.Point(346, 20)
        Me.LAB_Fc1.Name = "LAB_Fc1"
        Me.LAB_Fc1.Size = New System.Drawing.Size(32, 16)
        Me.LAB_Fc1.TabIndex = 13
        Me.LAB_Fc1.Text = "ksi"
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(234, 20)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(24, 16)
        Me.Label16.TabIndex = 11
        Me.Label16.Text = "fc'"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LAB_Fc2
        '
        Me.LAB_Fc2.Location = New System.Drawing.Point(346, 44)
        Me.LAB_Fc2.Name = "LAB_Fc2"
        Me.LAB_Fc2.Size = New System.Drawing.Size(40, 16)
        Me.LAB_Fc2.TabIndex = 10
        Me.LAB_Fc2.Text = "ksi"
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(234, 44)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(24, 16)
        Me.Label10.TabIndex = 8
        Me.Label10.Text = "fy"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.TabPage2.Controls.Add(Me.SplitContainer1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(948, 440)
        Me.TabPage2.TabIndex = 3
        Me.TabPage2.Text = "Results"
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.Location = New System.Drawing.Point(3, 3)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.Controls.Add(Me.DGR_sliding)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label19)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.DGR_bearing)
        Me.SplitContainer1.Panel2.Controls.Add(Me.Label20)
        Me.SplitContainer1.Size = New System.Drawing.Size(942, 434)
        Me.SplitContainer1.SplitterDistance = 209
        Me.SplitContainer1.TabIndex = 2
        '
        'DGR_sliding
        '
        Me.DGR_sliding.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.DGR_sliding.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGR_sliding.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGR_sliding.Location = New System.Drawing.Point(0, 15)
        Me.DGR_sliding.Name = "DGR_sliding"
        Me.DGR_sliding.Size = New System.Drawing.Size(942, 194)
        Me.DGR_sliding.TabIndex = 0
        '
        'Label19
        '
        Me.Label19.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label19.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.Label19.Location = New System.Drawing.Point(0, 0)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(942, 15)
        Me.Label19.TabIndex = 1
        Me.Label19.Text = "Results for Sliding and Overturning conditions"
        '
        'DGR_bearing
        '
        Me.DGR_bearing.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.DGR_bearing.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGR_bearing.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGR_bearing.Location = New System.Drawing.Point(0, 14)
        Me.DGR_bearing.Name = "DGR_bearing"
        Me.DGR_bearing.Size = New System.Drawing.Size(942, 207)
        Me.DGR_bearing.TabIndex = 1
        '
        'Label20
        '
        Me.Label20.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label20.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.Label20.Location = New System.Drawing.Point(0, 0)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(942, 14)
        Me.Label20.TabIndex = 2
        Me.Label20.Text = "Results for Bearing conditions"
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.TabPage3.Controls.Add(Me.Panel3)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(948, 440)
        Me.TabPage3.TabIndex = 4
        Me.TabPage3.Text = "Descriptions"
        '
        'Panel3
        '
        Me.Panel3.Controls.Add(Me.Label30)
        Me.Panel3.Controls.Add(Me.Label33)
        Me.Panel3.Controls.Add(Me.Label29)
        Me.Panel3.Controls.Add(Me.Label25)
        Me.Panel3.Controls.Add(Me.Label26)
        Me.Panel3.Controls.Add(Me.Label27)
        Me.Panel3.Controls.Add(Me.Label28)
        Me.Panel3.Controls.Add(Me.Label23)
        Me.Panel3.Controls.Add(Me.Label24)
        Me.Panel3.Controls.Add(Me.Label22)
        Me.Panel3.Controls.Add(Me.Label21)
        Me.Panel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel3.Location = New System.Drawing.Point(3, 3)
        Me.Panel3.Name = "Panel3"
        Me.Panel3.Size = New System.Drawing.Size(942, 434)
        Me.Panel3.TabIndex = 0
        '
        'Label30
        '
        Me.Label30.AutoSize = True
        Me.Label30.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.Label30.Location = New System.Drawing.Point(15, 171)
        Me.Label30.Name = "Label30"
        Me.Label30.Size = New System.Drawing.Size(196, 13)
        Me.Label30.TabIndex = 10
        Me.Label30.Text = "FSbear = Bearing capacity safety factor "
        '
        'Label33
        '
        Me.Label33.AutoSize = True
        Me.Label33.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.Label33.Location = New System.Drawing.Point(14, 156)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(112, 13)
        Me.Label33.TabIndex = 9
        Me.Label33.Text = "Qu = Bearing capacity"
        '
        'Label29
        '
        Me.Label29.AutoSize = True
        Me.Label29.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.Label29.Location = New System.Drawing.Point(15, 141)
        Me.Label29.Name = "Label29"
        Me.Label29.Size = New System.Drawing.Size(178, 13)
        Me.Label29.TabIndex = 8
        Me.Label29.Text = "FSpas = Safety factor against sliding"
        '
        'Label25
        '
        Me.Label25.AutoSize = True
        Me.Label25.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.Label25.Location = New System.Drawing.Point(14, 125)
        Me.Label25.Name = "Label25"
        Me.Label25.Size = New System.Drawing.Size(200, 13)
        Me.Label25.TabIndex = 7
        Me.Label25.Text = "FSrot = Safety factor against overturning "
        '
        'Label26
        '
        Me.Label26.AutoSize = True
        Me.Label26.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.Label26.Location = New System.Drawing.Point(14, 109)
        Me.Label26.Name = "Label26"
        Me.Label26.Size = New System.Drawing.Size(322, 13)
        Me.Label26.TabIndex = 6
        Me.Label26.Text = "qmax = Maximum value of the surcharge under the base of the wall"
        '
        'Label27
        '
        Me.Label27.AutoSize = True
        Me.Label27.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.Label27.Location = New System.Drawing.Point(15, 94)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(100, 13)
        Me.Label27.TabIndex = 5
        Me.Label27.Text = "Mnet = Net moment"
        '
        'Label28
        '
        Me.Label28.AutoSize = True
        Me.Label28.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.Label28.Location = New System.Drawing.Point(15, 79)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(135, 13)
        Me.Label28.TabIndex = 4
        Me.Label28.Text = "Mdr = Total driving moment"
        '
        'Label23
        '
        Me.Label23.AutoSize = True
        Me.Label23.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.Label23.Location = New System.Drawing.Point(14, 64)
        Me.Label23.Name = "Label23"
        Me.Label23.Size = New System.Drawing.Size(184, 13)
        Me.Label23.TabIndex = 3
        Me.Label23.Text = "MresTotal = Total resistance moment "
        '
        'Label24
        '
        Me.Label24.AutoSize = True
        Me.Label24.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.Label24.Location = New System.Drawing.Point(14, 49)
        Me.Label24.Name = "Label24"
        Me.Label24.Size = New System.Drawing.Size(179, 13)
        Me.Label24.TabIndex = 2
        Me.Label24.Text = "FxDR = Total horizontal driving force"
        '
        'Label22
        '
        Me.Label22.AutoSize = True
        Me.Label22.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.Label22.Location = New System.Drawing.Point(15, 34)
        Me.Label22.Name = "Label22"
        Me.Label22.Size = New System.Drawing.Size(169, 13)
        Me.Label22.TabIndex = 1
        Me.Label22.Text = "FXres = Total horizontal resistance"
        '
        'Label21
        '
        Me.Label21.AutoSize = True
        Me.Label21.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.Label21.Location = New System.Drawing.Point(15, 19)
        Me.Label21.Name = "Label21"
        Me.Label21.Size = New System.Drawing.Size(144, 13)
        Me.Label21.TabIndex = 0
        Me.Label21.Text = "Nbase = Total base reaction "
        '
        'BTNCancel
        '
        Me.BTNCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.BTNCancel.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.BTNCancel.Location = New System.Drawing.Point(872, 10)
        Me.BTNCancel.Name = "BTNCancel"
        Me.BTNCancel.Size = New System.Drawing.Size(48, 24)
        Me.BTNCancel.TabIndex = 25
        Me.BTNCancel.Text = "Cancel"
        Me.BTNCancel.UseVisualStyleBackColor = False
        '
        'BTNOk
        '
        Me.BTNOk.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.BTNOk.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.BTNOk.Location = New System.Drawing.Point(810, 10)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(56, 24)
        Me.BTNOk.TabIndex = 24
        Me.BTNOk.Text = "OK"
        Me.BTNOk.UseVisualStyleBackColor = False
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'CHK_UseEdgeDrive
        '
        Me.CHK_UseEdgeDrive.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.CHK_UseEdgeDrive.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.CHK_UseEdgeDrive.Location = New System.Drawing.Point(6, 3)
        Me.CHK_UseEdgeDrive.Name = "CHK_UseEdgeDrive"
        Me.CHK_UseEdgeDrive.Size = New System.Drawing.Size(161, 36)
        Me.CHK_UseEdgeDrive.TabIndex = 36
        Me.CHK_UseEdgeDrive.Text = "Calculate driving pressures from edge of wall"
        Me.CHK_UseEdgeDrive.UseVisualStyleBackColor = False
        '
        'CBX_Rshrink
        '
        Me.CBX_Rshrink.Location = New System.Drawing.Point(241, 9)
        Me.CBX_Rshrink.Name = "CBX_Rshrink"
        Me.CBX_Rshrink.Size = New System.Drawing.Size(56, 21)
        Me.CBX_Rshrink.TabIndex = 47
        '
        'Label63
        '
        Me.Label63.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.Label63.Location = New System.Drawing.Point(173, 7)
        Me.Label63.Name = "Label63"
        Me.Label63.Size = New System.Drawing.Size(66, 27)
        Me.Label63.TabIndex = 48
        Me.Label63.Text = "Shrinkage Bars #"
        Me.Label63.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'LAB_D1
        '
        Me.LAB_D1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.LAB_D1.Location = New System.Drawing.Point(364, 12)
        Me.LAB_D1.Name = "LAB_D1"
        Me.LAB_D1.Size = New System.Drawing.Size(29, 19)
        Me.LAB_D1.TabIndex = 79
        Me.LAB_D1.Text = "in"
        '
        'TXT_Rs_S
        '
        Me.TXT_Rs_S.Enabled = False
        Me.HelpProvider1.SetHelpString(Me.TXT_Rs_S, "This is the spacing of temperature and shrinkage bars.")
        Me.TXT_Rs_S.Location = New System.Drawing.Point(325, 9)
        Me.TXT_Rs_S.Name = "TXT_Rs_S"
        Me.HelpProvider1.SetShowHelp(Me.TXT_Rs_S, True)
        Me.TXT_Rs_S.Size = New System.Drawing.Size(38, 20)
        Me.TXT_Rs_S.TabIndex = 78
        Me.TXT_Rs_S.Text = "6"
        '
        'Label8
        '
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(299, 9)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(24, 18)
        Me.Label8.TabIndex = 77
        Me.Label8.Text = "@"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'FormFrameSkinner1
        '
        Me.FormFrameSkinner1.Form = Me
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.ListViewType)
        Me.GroupBox2.Controls.Add(Me.Label18)
        Me.GroupBox2.Controls.Add(Me.PictureBox1)
        Me.GroupBox2.Dock = System.Windows.Forms.DockStyle.Left
        Me.GroupBox2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GroupBox2.Location = New System.Drawing.Point(0, 0)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(154, 508)
        Me.GroupBox2.TabIndex = 80
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Select wall type"
        '
        'ListViewType
        '
        Me.ListViewType.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.COL_WallType})
        Me.ListViewType.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ListViewType.HideSelection = False
        ListViewItem1.Tag = "0"
        ListViewItem2.Tag = "1"
        ListViewItem3.Tag = "2"
        ListViewItem4.Tag = "3"
        ListViewItem5.Tag = "4"
        ListViewItem6.Tag = "5"
        ListViewItem7.Tag = "6"
        ListViewItem8.Tag = "7"
        ListViewItem9.Tag = "8"
        ListViewItem10.Tag = "9"
        ListViewItem11.Tag = "10"
        ListViewItem12.Tag = "11"
        ListViewItem13.Tag = "12"
        Me.ListViewType.Items.AddRange(New System.Windows.Forms.ListViewItem() {ListViewItem1, ListViewItem2, ListViewItem3, ListViewItem4, ListViewItem5, ListViewItem6, ListViewItem7, ListViewItem8, ListViewItem9, ListViewItem10, ListViewItem11, ListViewItem12, ListViewItem13})
        Me.ListViewType.LargeImageList = Me.ImageList1
        Me.ListViewType.Location = New System.Drawing.Point(3, 154)
        Me.ListViewType.MultiSelect = False
        Me.ListViewType.Name = "ListViewType"
        Me.ListViewType.Size = New System.Drawing.Size(148, 351)
        Me.ListViewType.SmallImageList = Me.ImageList1
        Me.ListViewType.TabIndex = 0
        Me.ListViewType.UseCompatibleStateImageBehavior = False
        '
        'COL_WallType
        '
        Me.COL_WallType.Text = "Select wall type"
        Me.COL_WallType.Width = 80
        '
        'ImageList1
        '
        Me.ImageList1.ImageStream = CType(resources.GetObject("ImageList1.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList1.TransparentColor = System.Drawing.Color.White
        Me.ImageList1.Images.SetKeyName(0, "Type_0.bmp")
        Me.ImageList1.Images.SetKeyName(1, "Type_1.bmp")
        Me.ImageList1.Images.SetKeyName(2, "Type_2.bmp")
        Me.ImageList1.Images.SetKeyName(3, "Type_3.bmp")
        Me.ImageList1.Images.SetKeyName(4, "Type_4.bmp")
        Me.ImageList1.Images.SetKeyName(5, "Type_5.bmp")
        Me.ImageList1.Images.SetKeyName(6, "Type_6.bmp")
        Me.ImageList1.Images.SetKeyName(7, "Type_7.bmp")
        Me.ImageList1.Images.SetKeyName(8, "Type_8.bmp")
        Me.ImageList1.Images.SetKeyName(9, "Type_9.bmp")
        Me.ImageList1.Images.SetKeyName(10, "Type_10.bmp")
        Me.ImageList1.Images.SetKeyName(11, "Type_11.bmp")
        Me.ImageList1.Images.SetKeyName(12, "Type_12.bmp")
        '
        'Label18
        '
        Me.Label18.AutoSize = True
        Me.Label18.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label18.Location = New System.Drawing.Point(3, 141)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(154, 13)
        Me.Label18.TabIndex = 2
        Me.Label18.Text = "Select from available wall types"
        '
        'PictureBox1
        '
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Top
        Me.PictureBox1.Location = New System.Drawing.Point(3, 16)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(148, 125)
        Me.PictureBox1.TabIndex = 1
        Me.PictureBox1.TabStop = False
        '
        'Panel2
        '
        Me.Panel2.Controls.Add(Me.BTNOk)
        Me.Panel2.Controls.Add(Me.BTNCancel)
        Me.Panel2.Controls.Add(Me.LAB_D1)
        Me.Panel2.Controls.Add(Me.Label63)
        Me.Panel2.Controls.Add(Me.TXT_Rs_S)
        Me.Panel2.Controls.Add(Me.CHK_UseEdgeDrive)
        Me.Panel2.Controls.Add(Me.Label8)
        Me.Panel2.Controls.Add(Me.CBX_Rshrink)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel2.Location = New System.Drawing.Point(154, 466)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(956, 42)
        Me.Panel2.TabIndex = 81
        '
        'DataGridView1
        '
        Me.DataGridView1.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Location = New System.Drawing.Point(-1, 0)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(533, 218)
        Me.DataGridView1.TabIndex = 0
        '
        'FRM_RT_Wall
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(1110, 508)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Panel2)
        Me.Controls.Add(Me.GroupBox2)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_RT_Wall"
        Me.ShowInTaskbar = False
        Me.Text = "Retaining Wall Data"
        Me.TabControl1.ResumeLayout(False)
        Me.Tab_Dim.ResumeLayout(False)
        CType(Me.DGR, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox8.ResumeLayout(False)
        Me.GroupBox8.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.PAN_ShearKey.ResumeLayout(False)
        Me.PAN_ShearKey.PerformLayout()
        Me.PAN_ToeWidth.ResumeLayout(False)
        Me.PAN_ToeWidth.PerformLayout()
        Me.PAN_Stem.ResumeLayout(False)
        Me.PAN_Stem.PerformLayout()
        Me.PAN_HeelWidth.ResumeLayout(False)
        Me.PAN_HeelWidth.PerformLayout()
        Me.TabPage1.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.DGR_sliding, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGR_bearing, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPage3.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.Panel3.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel2.ResumeLayout(False)
        Me.Panel2.PerformLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents DGR As System.Windows.Forms.DataGridView
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents CHK_Stem As System.Windows.Forms.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents CHK_DrainBackFace As System.Windows.Forms.CheckBox
    Friend WithEvents REB_USE As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents REB_P1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents REB_P2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents REB_TYPE As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents REB_S As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents REB_N As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents REB_C As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_Ast As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CHK_UseToe As System.Windows.Forms.CheckBox
    Friend WithEvents CHK_UseHeel As System.Windows.Forms.CheckBox
    Friend WithEvents CHK_UseEdgeDrive As System.Windows.Forms.CheckBox
    Friend WithEvents CBX_Rshrink As System.Windows.Forms.ComboBox
    Friend WithEvents Label63 As System.Windows.Forms.Label
    Friend WithEvents LAB_D1 As System.Windows.Forms.Label
    Friend WithEvents TXT_Rs_S As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents HelpProvider1 As System.Windows.Forms.HelpProvider
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents Label41 As System.Windows.Forms.Label
    Friend WithEvents CBX_RebarMat As System.Windows.Forms.ComboBox
    Friend WithEvents CBX_ConcMat As System.Windows.Forms.ComboBox
    Friend WithEvents Label32 As System.Windows.Forms.Label
    Friend WithEvents TXT_gConc As System.Windows.Forms.TextBox
    Friend WithEvents LAB_g1 As System.Windows.Forms.Label
    Friend WithEvents Label31 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents CBX_fyRebar As System.Windows.Forms.ComboBox
    Friend WithEvents TXT_FcTP As System.Windows.Forms.TextBox
    Friend WithEvents CBX_Fc As System.Windows.Forms.ComboBox
    Friend WithEvents LAB_E1 As System.Windows.Forms.Label
    Friend WithEvents TXT_Econc As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents LAB_Fc1 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents LAB_Fc2 As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents GroupBox8 As System.Windows.Forms.GroupBox
    Friend WithEvents TXT_Name As System.Windows.Forms.TextBox
    Friend WithEvents FormFrameSkinner1 As Elegant.Ui.FormFrameSkinner
    Friend WithEvents Panel2 As System.Windows.Forms.Panel
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents ListViewType As System.Windows.Forms.ListView
    Friend WithEvents COL_WallType As System.Windows.Forms.ColumnHeader
    Friend WithEvents ImageList1 As System.Windows.Forms.ImageList
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents PAN_HeelWidth As System.Windows.Forms.Panel
    Friend WithEvents PAN_Stem As System.Windows.Forms.Panel
    Friend WithEvents PAN_ToeWidth As System.Windows.Forms.Panel
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents PAN_ShearKey As System.Windows.Forms.Panel
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents DGR_sliding As System.Windows.Forms.DataGridView
    Friend WithEvents DGR_bearing As System.Windows.Forms.DataGridView
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents Panel3 As System.Windows.Forms.Panel
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents Label26 As System.Windows.Forms.Label
    Friend WithEvents Label27 As System.Windows.Forms.Label
    Friend WithEvents Label28 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label30 As System.Windows.Forms.Label
    Friend WithEvents Label33 As System.Windows.Forms.Label
    Friend WithEvents Label29 As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents Tab_Dim As System.Windows.Forms.TabPage
    Friend WithEvents TXT_Th As System.Windows.Forms.TextBox
    Friend WithEvents TXT_H As System.Windows.Forms.TextBox
    Friend WithEvents TXT_Xs As System.Windows.Forms.TextBox
    Friend WithEvents TXT_Ts As System.Windows.Forms.TextBox
    Friend WithEvents TXT_Xh As System.Windows.Forms.TextBox
    Friend WithEvents TXT_Ys As System.Windows.Forms.TextBox
    Friend WithEvents TXT_Xt As System.Windows.Forms.TextBox
    Friend WithEvents TXT_B As System.Windows.Forms.TextBox
    Friend WithEvents TXT_Tt As System.Windows.Forms.TextBox
    Friend WithEvents TXT_Xk As System.Windows.Forms.TextBox
    Friend WithEvents TXT_Yk As System.Windows.Forms.TextBox
    Friend WithEvents TXT_Tk As System.Windows.Forms.TextBox
    Friend WithEvents CHK_UseKey As System.Windows.Forms.CheckBox
    Friend WithEvents BTNCancel As System.Windows.Forms.Button
    Friend WithEvents BTNOk As System.Windows.Forms.Button
    Friend WithEvents CHK_BackWall As System.Windows.Forms.CheckBox
    Friend WithEvents CHK_Front_Wall As System.Windows.Forms.CheckBox
End Class
