<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_3Dwizard
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_3Dwizard))
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.CHK_Easy = New Elegant.Ui.CheckBox()
        Me.GRB_Easy = New System.Windows.Forms.GroupBox()
        Me.RB_Circ = New Elegant.Ui.RadioButton()
        Me.RB_Rect = New Elegant.Ui.RadioButton()
        Me.TXT_Rsegs = New Elegant.Ui.TextBox()
        Me.TXT_R = New Elegant.Ui.TextBox()
        Me.TXT_Theta = New Elegant.Ui.TextBox()
        Me.TXT_DY = New Elegant.Ui.TextBox()
        Me.TXT_DX = New Elegant.Ui.TextBox()
        Me.TXT_Z = New Elegant.Ui.TextBox()
        Me.TXT_Y = New Elegant.Ui.TextBox()
        Me.TXT_X = New Elegant.Ui.TextBox()
        Me.CHK_NewPer = New Elegant.Ui.CheckBox()
        Me.Label19 = New System.Windows.Forms.Label()
        Me.Label20 = New System.Windows.Forms.Label()
        Me.Label16 = New System.Windows.Forms.Label()
        Me.Label15 = New System.Windows.Forms.Label()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.Label11 = New System.Windows.Forms.Label()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.CBX_Per = New System.Windows.Forms.ComboBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.Label4 = New Elegant.Ui.Label()
        Me.Label3 = New Elegant.Ui.Label()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.CBX_WI = New System.Windows.Forms.ComboBox()
        Me.CBX_DS = New System.Windows.Forms.ComboBox()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.Grb_AllWales = New System.Windows.Forms.GroupBox()
        Me.CHK_GenAllWales = New Elegant.Ui.CheckBox()
        Me.Label18 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RB_NewWallPerimeter = New Elegant.Ui.RadioButton()
        Me.RB_UseExistingWallPerimeter = New Elegant.Ui.RadioButton()
        Me.CBX_WP = New System.Windows.Forms.ComboBox()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.CHK_ResetEL = New Elegant.Ui.CheckBox()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.RB_SUR2 = New Elegant.Ui.RadioButton()
        Me.RB_Sur0 = New Elegant.Ui.RadioButton()
        Me.CBX_SUR = New System.Windows.Forms.ComboBox()
        Me.TabPage5 = New System.Windows.Forms.TabPage()
        Me.BTNCancel = New Elegant.Ui.Button()
        Me.BTNOk = New Elegant.Ui.Button()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.TXT_StageZero = New Elegant.Ui.TextBox()
        Me.Label17 = New System.Windows.Forms.Label()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.FormFrameSkinner1 = New Elegant.Ui.FormFrameSkinner()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.GRB_Easy.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.Grb_AllWales.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.TabPage5.SuspendLayout()
        Me.GroupBox4.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage5)
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(434, 245)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.TabPage1.Controls.Add(Me.CHK_Easy)
        Me.TabPage1.Controls.Add(Me.GRB_Easy)
        Me.TabPage1.Controls.Add(Me.GroupBox2)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(426, 219)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "1. Perimeter to Use"
        '
        'CHK_Easy
        '
        Me.CHK_Easy.Id = "b863c79e-fe46-49a9-8b11-44866a49f873"
        Me.CHK_Easy.Location = New System.Drawing.Point(6, 85)
        Me.CHK_Easy.Name = "CHK_Easy"
        Me.CHK_Easy.Size = New System.Drawing.Size(414, 16)
        Me.CHK_Easy.TabIndex = 2
        Me.CHK_Easy.Text = "Generate a standard shape from Option 2 (default replaces 3D perimeter above)"
        '
        'GRB_Easy
        '
        Me.GRB_Easy.Controls.Add(Me.RB_Circ)
        Me.GRB_Easy.Controls.Add(Me.RB_Rect)
        Me.GRB_Easy.Controls.Add(Me.TXT_Rsegs)
        Me.GRB_Easy.Controls.Add(Me.TXT_R)
        Me.GRB_Easy.Controls.Add(Me.TXT_Theta)
        Me.GRB_Easy.Controls.Add(Me.TXT_DY)
        Me.GRB_Easy.Controls.Add(Me.TXT_DX)
        Me.GRB_Easy.Controls.Add(Me.TXT_Z)
        Me.GRB_Easy.Controls.Add(Me.TXT_Y)
        Me.GRB_Easy.Controls.Add(Me.TXT_X)
        Me.GRB_Easy.Controls.Add(Me.CHK_NewPer)
        Me.GRB_Easy.Controls.Add(Me.Label19)
        Me.GRB_Easy.Controls.Add(Me.Label20)
        Me.GRB_Easy.Controls.Add(Me.Label16)
        Me.GRB_Easy.Controls.Add(Me.Label15)
        Me.GRB_Easy.Controls.Add(Me.Label13)
        Me.GRB_Easy.Controls.Add(Me.Label14)
        Me.GRB_Easy.Controls.Add(Me.Label12)
        Me.GRB_Easy.Controls.Add(Me.Label11)
        Me.GRB_Easy.Controls.Add(Me.Label10)
        Me.GRB_Easy.Controls.Add(Me.Label9)
        Me.GRB_Easy.Enabled = False
        Me.GRB_Easy.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Easy.Location = New System.Drawing.Point(6, 104)
        Me.GRB_Easy.Name = "GRB_Easy"
        Me.GRB_Easy.Size = New System.Drawing.Size(414, 108)
        Me.GRB_Easy.TabIndex = 1
        Me.GRB_Easy.TabStop = False
        Me.GRB_Easy.Text = "Option 2. Create a New 3D Perimeter and Nodes"
        '
        'RB_Circ
        '
        Me.RB_Circ.Id = "6ad2b75f-e3e7-4626-9d29-23500160c7f6"
        Me.RB_Circ.Location = New System.Drawing.Point(7, 85)
        Me.RB_Circ.Name = "RB_Circ"
        Me.RB_Circ.RadioGroupName = "ShapeGroup"
        Me.RB_Circ.Size = New System.Drawing.Size(113, 16)
        Me.RB_Circ.TabIndex = 31
        Me.RB_Circ.Text = "Circular Shape"
        '
        'RB_Rect
        '
        Me.RB_Rect.Checked = True
        Me.RB_Rect.Id = "14f3158f-a829-44d0-bd04-fb0425cef374"
        Me.RB_Rect.Location = New System.Drawing.Point(7, 61)
        Me.RB_Rect.Name = "RB_Rect"
        Me.RB_Rect.RadioGroupName = "ShapeGroup"
        Me.RB_Rect.Size = New System.Drawing.Size(113, 16)
        Me.RB_Rect.TabIndex = 30
        Me.RB_Rect.Text = "Rectangular Shape"
        '
        'TXT_Rsegs
        '
        Me.TXT_Rsegs.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Rsegs.Enabled = False
        Me.TXT_Rsegs.Id = "b2af10e5-8c50-409c-988a-258a477a21a7"
        Me.TXT_Rsegs.LabelText = ""
        Me.TXT_Rsegs.Location = New System.Drawing.Point(346, 81)
        Me.TXT_Rsegs.Name = "TXT_Rsegs"
        Me.TXT_Rsegs.Size = New System.Drawing.Size(59, 21)
        Me.TXT_Rsegs.TabIndex = 29
        Me.TXT_Rsegs.Text = "12"
        Me.TXT_Rsegs.TextEditorWidth = 53
        '
        'TXT_R
        '
        Me.TXT_R.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_R.Enabled = False
        Me.TXT_R.Id = "fed002c3-f95a-46f5-b406-390a91ae7173"
        Me.TXT_R.LabelText = ""
        Me.TXT_R.Location = New System.Drawing.Point(147, 81)
        Me.TXT_R.Name = "TXT_R"
        Me.TXT_R.Size = New System.Drawing.Size(59, 21)
        Me.TXT_R.TabIndex = 28
        Me.TXT_R.Text = "5"
        Me.TXT_R.TextEditorWidth = 53
        '
        'TXT_Theta
        '
        Me.TXT_Theta.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Theta.Id = "cca394bc-c915-473b-9778-0a947927beed"
        Me.TXT_Theta.LabelText = ""
        Me.TXT_Theta.Location = New System.Drawing.Point(346, 57)
        Me.TXT_Theta.Name = "TXT_Theta"
        Me.TXT_Theta.Size = New System.Drawing.Size(38, 21)
        Me.TXT_Theta.TabIndex = 27
        Me.TXT_Theta.Text = "0"
        Me.TXT_Theta.TextEditorWidth = 32
        '
        'TXT_DY
        '
        Me.TXT_DY.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_DY.Id = "0d6e1a20-cb1f-499c-9646-906410271914"
        Me.TXT_DY.LabelText = ""
        Me.TXT_DY.Location = New System.Drawing.Point(247, 57)
        Me.TXT_DY.Name = "TXT_DY"
        Me.TXT_DY.Size = New System.Drawing.Size(59, 21)
        Me.TXT_DY.TabIndex = 26
        Me.TXT_DY.Text = "30"
        Me.TXT_DY.TextEditorWidth = 53
        '
        'TXT_DX
        '
        Me.TXT_DX.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_DX.Id = "748a7143-ad00-4a32-9df6-8d0bd6b790b6"
        Me.TXT_DX.LabelText = ""
        Me.TXT_DX.Location = New System.Drawing.Point(147, 57)
        Me.TXT_DX.Name = "TXT_DX"
        Me.TXT_DX.Size = New System.Drawing.Size(59, 21)
        Me.TXT_DX.TabIndex = 25
        Me.TXT_DX.Text = "30"
        Me.TXT_DX.TextEditorWidth = 53
        '
        'TXT_Z
        '
        Me.TXT_Z.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Z.Id = "e3363ae8-f2e5-4733-a4d3-8042a7bf778b"
        Me.TXT_Z.LabelText = ""
        Me.TXT_Z.Location = New System.Drawing.Point(346, 33)
        Me.TXT_Z.Name = "TXT_Z"
        Me.TXT_Z.Size = New System.Drawing.Size(59, 21)
        Me.TXT_Z.TabIndex = 24
        Me.TXT_Z.Text = "0"
        Me.TXT_Z.TextEditorWidth = 53
        '
        'TXT_Y
        '
        Me.TXT_Y.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Y.Id = "9a52022d-5503-45ff-9c5f-088f75306836"
        Me.TXT_Y.LabelText = ""
        Me.TXT_Y.Location = New System.Drawing.Point(247, 33)
        Me.TXT_Y.Name = "TXT_Y"
        Me.TXT_Y.Size = New System.Drawing.Size(59, 21)
        Me.TXT_Y.TabIndex = 23
        Me.TXT_Y.Text = "0"
        Me.TXT_Y.TextEditorWidth = 53
        '
        'TXT_X
        '
        Me.TXT_X.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_X.Id = "bfe89ee3-0cc5-481f-9aa6-ec74be196b20"
        Me.TXT_X.LabelText = ""
        Me.TXT_X.Location = New System.Drawing.Point(147, 33)
        Me.TXT_X.Name = "TXT_X"
        Me.TXT_X.Size = New System.Drawing.Size(59, 21)
        Me.TXT_X.TabIndex = 22
        Me.TXT_X.Text = "0"
        Me.TXT_X.TextEditorWidth = 53
        '
        'CHK_NewPer
        '
        Me.CHK_NewPer.Id = "e38be58e-e4ff-4202-b101-06b47c8a382c"
        Me.CHK_NewPer.Location = New System.Drawing.Point(7, 16)
        Me.CHK_NewPer.Name = "CHK_NewPer"
        Me.CHK_NewPer.Size = New System.Drawing.Size(263, 16)
        Me.CHK_NewPer.TabIndex = 21
        Me.CHK_NewPer.Text = "Generate a new Perimeter (and Nodes)"
        '
        'Label19
        '
        Me.Label19.Location = New System.Drawing.Point(237, 85)
        Me.Label19.Name = "Label19"
        Me.Label19.Size = New System.Drawing.Size(106, 13)
        Me.Label19.TabIndex = 20
        Me.Label19.Text = "Number of Segments"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label20
        '
        Me.Label20.Location = New System.Drawing.Point(122, 85)
        Me.Label20.Name = "Label20"
        Me.Label20.Size = New System.Drawing.Size(22, 13)
        Me.Label20.TabIndex = 18
        Me.Label20.Text = "R"
        Me.Label20.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label16
        '
        Me.Label16.Location = New System.Drawing.Point(383, 61)
        Me.Label16.Name = "Label16"
        Me.Label16.Size = New System.Drawing.Size(28, 13)
        Me.Label16.TabIndex = 15
        Me.Label16.Text = "deg"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'Label15
        '
        Me.Label15.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label15.Location = New System.Drawing.Point(310, 61)
        Me.Label15.Name = "Label15"
        Me.Label15.Size = New System.Drawing.Size(33, 13)
        Me.Label15.TabIndex = 14
        Me.Label15.Text = "Q"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label13
        '
        Me.Label13.Location = New System.Drawing.Point(217, 61)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(28, 13)
        Me.Label13.TabIndex = 12
        Me.Label13.Text = "DY"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label14
        '
        Me.Label14.Location = New System.Drawing.Point(123, 61)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(22, 13)
        Me.Label14.TabIndex = 10
        Me.Label14.Text = "DX"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label12
        '
        Me.Label12.Location = New System.Drawing.Point(314, 37)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(29, 13)
        Me.Label12.TabIndex = 7
        Me.Label12.Text = "Z"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label11
        '
        Me.Label11.Location = New System.Drawing.Point(215, 37)
        Me.Label11.Name = "Label11"
        Me.Label11.Size = New System.Drawing.Size(28, 13)
        Me.Label11.TabIndex = 5
        Me.Label11.Text = "Y"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label10
        '
        Me.Label10.Location = New System.Drawing.Point(111, 37)
        Me.Label10.Name = "Label10"
        Me.Label10.Size = New System.Drawing.Size(32, 13)
        Me.Label10.TabIndex = 3
        Me.Label10.Text = "X"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(4, 37)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(84, 13)
        Me.Label9.TabIndex = 1
        Me.Label9.Text = "Reference Point"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.Label6)
        Me.GroupBox2.Controls.Add(Me.CBX_Per)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GroupBox2.Location = New System.Drawing.Point(6, 3)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(414, 79)
        Me.GroupBox2.TabIndex = 0
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Option 1. Select and Existing 3D Perimeter to Use"
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(7, 20)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(68, 13)
        Me.Label6.TabIndex = 22
        Me.Label6.Text = "3D Perimeter"
        '
        'CBX_Per
        '
        Me.CBX_Per.Enabled = False
        Me.CBX_Per.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.CBX_Per.FormattingEnabled = True
        Me.CBX_Per.Location = New System.Drawing.Point(81, 16)
        Me.CBX_Per.Name = "CBX_Per"
        Me.CBX_Per.Size = New System.Drawing.Size(324, 21)
        Me.CBX_Per.TabIndex = 21
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 6.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label2.Location = New System.Drawing.Point(7, 39)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(400, 36)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = resources.GetString("Label2.Text")
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.TabPage3.Controls.Add(Me.Label4)
        Me.TabPage3.Controls.Add(Me.Label3)
        Me.TabPage3.Controls.Add(Me.Label5)
        Me.TabPage3.Controls.Add(Me.CBX_WI)
        Me.TabPage3.Controls.Add(Me.CBX_DS)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(426, 219)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "2. Design Section"
        '
        'Label4
        '
        Me.Label4.Id = "0730f80b-1967-4dda-8917-c2f1ecf27a77"
        Me.Label4.Location = New System.Drawing.Point(30, 54)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(72, 13)
        Me.Label4.TabIndex = 25
        Me.Label4.Text = "Wall"
        Me.Label4.TextAlignment = System.Drawing.ContentAlignment.TopRight
        '
        'Label3
        '
        Me.Label3.Id = "a6e218c1-ee32-4d66-b0b8-49a787deec6e"
        Me.Label3.Location = New System.Drawing.Point(30, 20)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(72, 13)
        Me.Label3.TabIndex = 24
        Me.Label3.Text = "Design Section"
        '
        'Label5
        '
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(8, 89)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(409, 43)
        Me.Label5.TabIndex = 23
        Me.Label5.Text = resources.GetString("Label5.Text")
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'CBX_WI
        '
        Me.CBX_WI.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.CBX_WI.FormattingEnabled = True
        Me.CBX_WI.Location = New System.Drawing.Point(108, 50)
        Me.CBX_WI.Name = "CBX_WI"
        Me.CBX_WI.Size = New System.Drawing.Size(145, 21)
        Me.CBX_WI.TabIndex = 22
        '
        'CBX_DS
        '
        Me.CBX_DS.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.CBX_DS.FormattingEnabled = True
        Me.CBX_DS.Location = New System.Drawing.Point(108, 16)
        Me.CBX_DS.Name = "CBX_DS"
        Me.CBX_DS.Size = New System.Drawing.Size(262, 21)
        Me.CBX_DS.TabIndex = 20
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.TabPage2.Controls.Add(Me.Grb_AllWales)
        Me.TabPage2.Controls.Add(Me.Label1)
        Me.TabPage2.Controls.Add(Me.GroupBox1)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(426, 219)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "3. Wall Perimeter"
        '
        'Grb_AllWales
        '
        Me.Grb_AllWales.Controls.Add(Me.CHK_GenAllWales)
        Me.Grb_AllWales.Controls.Add(Me.Label18)
        Me.Grb_AllWales.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.Grb_AllWales.Location = New System.Drawing.Point(6, 118)
        Me.Grb_AllWales.Name = "Grb_AllWales"
        Me.Grb_AllWales.Size = New System.Drawing.Size(414, 94)
        Me.Grb_AllWales.TabIndex = 3
        Me.Grb_AllWales.TabStop = False
        Me.Grb_AllWales.Text = "Wale Segments"
        '
        'CHK_GenAllWales
        '
        Me.CHK_GenAllWales.Id = "bdc8c019-26be-4ee0-a02d-75ac3494c169"
        Me.CHK_GenAllWales.Location = New System.Drawing.Point(7, 16)
        Me.CHK_GenAllWales.Name = "CHK_GenAllWales"
        Me.CHK_GenAllWales.Size = New System.Drawing.Size(281, 26)
        Me.CHK_GenAllWales.TabIndex = 2
        Me.CHK_GenAllWales.Text = "Generate individual wale segments instead of a wale segment that is defined by the" & _
    " wall perimeter. "
        '
        'Label18
        '
        Me.Label18.Location = New System.Drawing.Point(7, 47)
        Me.Label18.Name = "Label18"
        Me.Label18.Size = New System.Drawing.Size(397, 40)
        Me.Label18.TabIndex = 1
        Me.Label18.Text = resources.GetString("Label18.Text")
        '
        'Label1
        '
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(7, 74)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(410, 40)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = resources.GetString("Label1.Text")
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RB_NewWallPerimeter)
        Me.GroupBox1.Controls.Add(Me.RB_UseExistingWallPerimeter)
        Me.GroupBox1.Controls.Add(Me.CBX_WP)
        Me.GroupBox1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GroupBox1.Location = New System.Drawing.Point(6, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(414, 68)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "3. Select which wall perimeter to use"
        '
        'RB_NewWallPerimeter
        '
        Me.RB_NewWallPerimeter.Id = "94985f82-df4e-4e5c-be5f-104089ee0af8"
        Me.RB_NewWallPerimeter.Location = New System.Drawing.Point(7, 44)
        Me.RB_NewWallPerimeter.Name = "RB_NewWallPerimeter"
        Me.RB_NewWallPerimeter.RadioGroupName = "PerimGroup"
        Me.RB_NewWallPerimeter.Size = New System.Drawing.Size(163, 16)
        Me.RB_NewWallPerimeter.TabIndex = 4
        Me.RB_NewWallPerimeter.Text = "Create a new wall perimeter"
        '
        'RB_UseExistingWallPerimeter
        '
        Me.RB_UseExistingWallPerimeter.Checked = True
        Me.RB_UseExistingWallPerimeter.Id = "fe2bdf4f-b1f4-4a14-be7d-ff6c9513ef91"
        Me.RB_UseExistingWallPerimeter.Location = New System.Drawing.Point(7, 22)
        Me.RB_UseExistingWallPerimeter.Name = "RB_UseExistingWallPerimeter"
        Me.RB_UseExistingWallPerimeter.RadioGroupName = "PerimGroup"
        Me.RB_UseExistingWallPerimeter.Size = New System.Drawing.Size(162, 16)
        Me.RB_UseExistingWallPerimeter.TabIndex = 3
        Me.RB_UseExistingWallPerimeter.Text = "Modify existing wall perimeter"
        '
        'CBX_WP
        '
        Me.CBX_WP.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.CBX_WP.FormattingEnabled = True
        Me.CBX_WP.Location = New System.Drawing.Point(172, 18)
        Me.CBX_WP.Name = "CBX_WP"
        Me.CBX_WP.Size = New System.Drawing.Size(234, 21)
        Me.CBX_WP.TabIndex = 2
        '
        'TabPage4
        '
        Me.TabPage4.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.TabPage4.Controls.Add(Me.CHK_ResetEL)
        Me.TabPage4.Controls.Add(Me.Label7)
        Me.TabPage4.Controls.Add(Me.GroupBox3)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(426, 219)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "4. Topographical"
        '
        'CHK_ResetEL
        '
        Me.CHK_ResetEL.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CHK_ResetEL.Id = "28c68939-9a9b-45c0-a83f-56b1432346df"
        Me.CHK_ResetEL.Location = New System.Drawing.Point(9, 83)
        Me.CHK_ResetEL.Name = "CHK_ResetEL"
        Me.CHK_ResetEL.Size = New System.Drawing.Size(331, 23)
        Me.CHK_ResetEL.TabIndex = 36
        Me.CHK_ResetEL.Text = "Reset all Node and Variable Node Elevations"
        '
        'Label7
        '
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(9, 106)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(408, 26)
        Me.Label7.TabIndex = 35
        Me.Label7.Text = "This option resets all fixed nodes to the top of wall elevation, and all variable " & _
    "nodes to the elevation at the left stage surface next to the wall"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.RB_SUR2)
        Me.GroupBox3.Controls.Add(Me.RB_Sur0)
        Me.GroupBox3.Controls.Add(Me.CBX_SUR)
        Me.GroupBox3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GroupBox3.Location = New System.Drawing.Point(6, 3)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(414, 68)
        Me.GroupBox3.TabIndex = 33
        Me.GroupBox3.TabStop = False
        Me.GroupBox3.Text = "4.A. Excavation surface"
        '
        'RB_SUR2
        '
        Me.RB_SUR2.Checked = True
        Me.RB_SUR2.Id = "56762b39-8e6b-416a-80aa-263199a39c5a"
        Me.RB_SUR2.Location = New System.Drawing.Point(7, 44)
        Me.RB_SUR2.Name = "RB_SUR2"
        Me.RB_SUR2.RadioGroupName = "SurfGroup"
        Me.RB_SUR2.Size = New System.Drawing.Size(396, 16)
        Me.RB_SUR2.TabIndex = 34
        Me.RB_SUR2.Text = "Create a new 3D surface for the excavation (right surface levels are passed)"
        '
        'RB_Sur0
        '
        Me.RB_Sur0.Id = "af1b8c51-3b94-467e-b8ff-6f8397106bd0"
        Me.RB_Sur0.Location = New System.Drawing.Point(7, 22)
        Me.RB_Sur0.Name = "RB_Sur0"
        Me.RB_Sur0.RadioGroupName = "SurfGroup"
        Me.RB_Sur0.Size = New System.Drawing.Size(183, 16)
        Me.RB_Sur0.TabIndex = 33
        Me.RB_Sur0.Text = "Use existing 3D surface to modify"
        '
        'CBX_SUR
        '
        Me.CBX_SUR.Enabled = False
        Me.CBX_SUR.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.CBX_SUR.FormattingEnabled = True
        Me.CBX_SUR.Location = New System.Drawing.Point(193, 18)
        Me.CBX_SUR.Name = "CBX_SUR"
        Me.CBX_SUR.Size = New System.Drawing.Size(213, 21)
        Me.CBX_SUR.TabIndex = 32
        '
        'TabPage5
        '
        Me.TabPage5.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.TabPage5.Controls.Add(Me.BTNCancel)
        Me.TabPage5.Controls.Add(Me.BTNOk)
        Me.TabPage5.Controls.Add(Me.GroupBox4)
        Me.TabPage5.Controls.Add(Me.Label8)
        Me.TabPage5.Location = New System.Drawing.Point(4, 22)
        Me.TabPage5.Name = "TabPage5"
        Me.TabPage5.Size = New System.Drawing.Size(426, 219)
        Me.TabPage5.TabIndex = 4
        Me.TabPage5.Text = "5. OK"
        '
        'BTNCancel
        '
        Me.BTNCancel.Id = "dbfabed7-ff7e-4972-b132-b840b3eaaf8b"
        Me.BTNCancel.Location = New System.Drawing.Point(345, 189)
        Me.BTNCancel.Name = "BTNCancel"
        Me.BTNCancel.Size = New System.Drawing.Size(75, 23)
        Me.BTNCancel.TabIndex = 19
        Me.BTNCancel.Text = "Cancel"
        '
        'BTNOk
        '
        Me.BTNOk.Id = "1d209a1b-16ec-4917-bae7-cd7265b9117c"
        Me.BTNOk.Location = New System.Drawing.Point(265, 189)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(75, 23)
        Me.BTNOk.TabIndex = 18
        Me.BTNOk.Text = "OK"
        '
        'GroupBox4
        '
        Me.GroupBox4.Controls.Add(Me.TXT_StageZero)
        Me.GroupBox4.Controls.Add(Me.Label17)
        Me.GroupBox4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GroupBox4.Location = New System.Drawing.Point(6, 50)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(414, 50)
        Me.GroupBox4.TabIndex = 17
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "Initial Stage - For Activating Generated Wall"
        '
        'TXT_StageZero
        '
        Me.TXT_StageZero.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_StageZero.Id = "a28e6581-100b-4d39-afbd-ade08690df8d"
        Me.TXT_StageZero.LabelText = ""
        Me.TXT_StageZero.Location = New System.Drawing.Point(101, 19)
        Me.TXT_StageZero.Name = "TXT_StageZero"
        Me.TXT_StageZero.Size = New System.Drawing.Size(80, 21)
        Me.TXT_StageZero.TabIndex = 2
        Me.TXT_StageZero.Text = "0"
        Me.TXT_StageZero.TextEditorWidth = 74
        '
        'Label17
        '
        Me.Label17.Location = New System.Drawing.Point(7, 24)
        Me.Label17.Name = "Label17"
        Me.Label17.Size = New System.Drawing.Size(90, 13)
        Me.Label17.TabIndex = 0
        Me.Label17.Text = "Initial Stage No."
        '
        'Label8
        '
        Me.Label8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.Label8.Location = New System.Drawing.Point(8, 10)
        Me.Label8.Name = "Label8"
        Me.Label8.Size = New System.Drawing.Size(412, 28)
        Me.Label8.TabIndex = 16
        Me.Label8.Text = "Please note that selecting ok might totally change existing 3D data. These change" & _
    "s are irreversible (no undo).       Select OK To Generate the 3D Model."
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
        'FRM_3Dwizard
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(436, 245)
        Me.Controls.Add(Me.TabControl1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_3Dwizard"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "3D Model Wizard"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.GRB_Easy.ResumeLayout(False)
        Me.GRB_Easy.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage3.PerformLayout()
        Me.TabPage2.ResumeLayout(False)
        Me.Grb_AllWales.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.TabPage5.ResumeLayout(False)
        Me.GroupBox4.ResumeLayout(False)
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents CBX_WP As System.Windows.Forms.ComboBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents CBX_WI As System.Windows.Forms.ComboBox
    Friend WithEvents CBX_DS As System.Windows.Forms.ComboBox
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents CBX_Per As System.Windows.Forms.ComboBox
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents CBX_SUR As System.Windows.Forms.ComboBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents GRB_Easy As System.Windows.Forms.GroupBox
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents Grb_AllWales As System.Windows.Forms.GroupBox
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents CHK_Easy As Elegant.Ui.CheckBox
    Friend WithEvents CHK_NewPer As Elegant.Ui.CheckBox
    Friend WithEvents TXT_X As Elegant.Ui.TextBox
    Friend WithEvents TXT_Z As Elegant.Ui.TextBox
    Friend WithEvents TXT_Y As Elegant.Ui.TextBox
    Friend WithEvents TXT_DX As Elegant.Ui.TextBox
    Friend WithEvents TXT_Rsegs As Elegant.Ui.TextBox
    Friend WithEvents TXT_R As Elegant.Ui.TextBox
    Friend WithEvents TXT_Theta As Elegant.Ui.TextBox
    Friend WithEvents TXT_DY As Elegant.Ui.TextBox
    Friend WithEvents RB_Circ As Elegant.Ui.RadioButton
    Friend WithEvents RB_Rect As Elegant.Ui.RadioButton
    Friend WithEvents Label4 As Elegant.Ui.Label
    Friend WithEvents Label3 As Elegant.Ui.Label
    Friend WithEvents RB_UseExistingWallPerimeter As Elegant.Ui.RadioButton
    Friend WithEvents RB_NewWallPerimeter As Elegant.Ui.RadioButton
    Friend WithEvents CHK_GenAllWales As Elegant.Ui.CheckBox
    Friend WithEvents RB_Sur0 As Elegant.Ui.RadioButton
    Friend WithEvents RB_SUR2 As Elegant.Ui.RadioButton
    Friend WithEvents CHK_ResetEL As Elegant.Ui.CheckBox
    Friend WithEvents BTNCancel As Elegant.Ui.Button
    Friend WithEvents BTNOk As Elegant.Ui.Button
    Friend WithEvents TXT_StageZero As Elegant.Ui.TextBox
    Friend WithEvents FormFrameSkinner1 As Elegant.Ui.FormFrameSkinner

End Class
