<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_3DAnchors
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
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.LST_TB = New System.Windows.Forms.ListBox()
        Me.DGR_ACT = New System.Windows.Forms.DataGridView()
        Me.COL_ACT = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Panel1 = New Elegant.Ui.Panel()
        Me.BTNCancel = New Elegant.Ui.Button()
        Me.BTNOk = New Elegant.Ui.Button()
        Me.BTNdelete = New Elegant.Ui.Button()
        Me.BTNNew = New Elegant.Ui.Button()
        Me.GRB_Act = New System.Windows.Forms.GroupBox()
        Me.CHK_userAct = New Elegant.Ui.CheckBox()
        Me.GRB_2 = New System.Windows.Forms.GroupBox()
        Me.CBX_GNode2 = New Elegant.Ui.ComboBox()
        Me.RB_GenNode2 = New Elegant.Ui.RadioButton()
        Me.CBX_WS2_N = New Elegant.Ui.ComboBox()
        Me.TXT_Coff2 = New Elegant.Ui.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.CBX_WS2 = New Elegant.Ui.ComboBox()
        Me.RB_UseWale2 = New Elegant.Ui.RadioButton()
        Me.CHK_UseEndPoint = New Elegant.Ui.CheckBox()
        Me.GRB_1 = New System.Windows.Forms.GroupBox()
        Me.CBX_GNode1 = New Elegant.Ui.ComboBox()
        Me.RB_GenNode1 = New Elegant.Ui.RadioButton()
        Me.CBX_WS1_N = New Elegant.Ui.ComboBox()
        Me.TXT_Coff1 = New Elegant.Ui.TextBox()
        Me.LabelOffsetWaleFNode = New System.Windows.Forms.Label()
        Me.CBX_WS1 = New Elegant.Ui.ComboBox()
        Me.RB_UseWale1 = New Elegant.Ui.RadioButton()
        Me.GBR_0 = New System.Windows.Forms.GroupBox()
        Me.CHK_AutoGEN = New Elegant.Ui.CheckBox()
        Me.TXT_Lfix = New Elegant.Ui.TextBox()
        Me.LabelLfix = New System.Windows.Forms.Label()
        Me.TXT_Lfree = New Elegant.Ui.TextBox()
        Me.LabelLFree = New System.Windows.Forms.Label()
        Me.CHK_AutoAngle = New Elegant.Ui.CheckBox()
        Me.TXT_AngleXY = New Elegant.Ui.TextBox()
        Me.LabelAngleXY = New System.Windows.Forms.Label()
        Me.TXT_AngleZ = New Elegant.Ui.TextBox()
        Me.LabelAngleZ = New System.Windows.Forms.Label()
        Me.CBX_SEC = New Elegant.Ui.ComboBox()
        Me.LabelTBSection = New System.Windows.Forms.Label()
        Me.TXT_Name = New Elegant.Ui.TextBox()
        Me.LabelName = New System.Windows.Forms.Label()
        Me.FormFrameSkinner1 = New Elegant.Ui.FormFrameSkinner()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGR_ACT, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.GRB_Act.SuspendLayout()
        Me.GRB_2.SuspendLayout()
        Me.GRB_1.SuspendLayout()
        Me.GBR_0.SuspendLayout()
        Me.SuspendLayout()
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'LST_TB
        '
        Me.LST_TB.FormattingEnabled = True
        Me.LST_TB.Location = New System.Drawing.Point(5, 5)
        Me.LST_TB.Name = "LST_TB"
        Me.LST_TB.Size = New System.Drawing.Size(97, 342)
        Me.LST_TB.TabIndex = 61
        '
        'DGR_ACT
        '
        Me.DGR_ACT.AllowUserToResizeColumns = False
        Me.DGR_ACT.AllowUserToResizeRows = False
        Me.DGR_ACT.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DGR_ACT.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGR_ACT.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_ACT})
        Me.DGR_ACT.Location = New System.Drawing.Point(5, 71)
        Me.DGR_ACT.Name = "DGR_ACT"
        Me.DGR_ACT.Size = New System.Drawing.Size(108, 276)
        Me.DGR_ACT.TabIndex = 48
        '
        'COL_ACT
        '
        Me.COL_ACT.FalseValue = "0"
        Me.COL_ACT.HeaderText = "Stage"
        Me.COL_ACT.IndeterminateValue = "-1"
        Me.COL_ACT.Name = "COL_ACT"
        Me.COL_ACT.TrueValue = "1"
        Me.COL_ACT.Width = 60
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.BTNCancel)
        Me.Panel1.Controls.Add(Me.BTNOk)
        Me.Panel1.Controls.Add(Me.BTNdelete)
        Me.Panel1.Controls.Add(Me.BTNNew)
        Me.Panel1.Controls.Add(Me.GRB_Act)
        Me.Panel1.Controls.Add(Me.GRB_2)
        Me.Panel1.Controls.Add(Me.CHK_UseEndPoint)
        Me.Panel1.Controls.Add(Me.GRB_1)
        Me.Panel1.Controls.Add(Me.GBR_0)
        Me.Panel1.Controls.Add(Me.LST_TB)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Id = "8c37dc30-592c-4546-af74-65b642bbf0e8"
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(533, 384)
        Me.Panel1.TabIndex = 2
        Me.Panel1.Text = "Panel1"
        '
        'BTNCancel
        '
        Me.BTNCancel.Id = "704b5b3b-c44a-4a7e-a11f-31966758c756"
        Me.BTNCancel.Location = New System.Drawing.Point(466, 355)
        Me.BTNCancel.Name = "BTNCancel"
        Me.BTNCancel.Size = New System.Drawing.Size(58, 23)
        Me.BTNCancel.TabIndex = 70
        Me.BTNCancel.Text = "Cancel"
        '
        'BTNOk
        '
        Me.BTNOk.Id = "ed73ba42-f5d4-4324-b850-9280319211b7"
        Me.BTNOk.Location = New System.Drawing.Point(408, 355)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(49, 23)
        Me.BTNOk.TabIndex = 69
        Me.BTNOk.Text = "OK"
        '
        'BTNdelete
        '
        Me.BTNdelete.Id = "67c02f6c-a576-49be-8a97-48df3cdca3d1"
        Me.BTNdelete.Location = New System.Drawing.Point(55, 355)
        Me.BTNdelete.Name = "BTNdelete"
        Me.BTNdelete.Size = New System.Drawing.Size(47, 23)
        Me.BTNdelete.TabIndex = 68
        Me.BTNdelete.Text = "Delete"
        '
        'BTNNew
        '
        Me.BTNNew.Id = "e7b7a28c-a544-4ce5-bb27-4ecc3171533e"
        Me.BTNNew.Location = New System.Drawing.Point(5, 355)
        Me.BTNNew.Name = "BTNNew"
        Me.BTNNew.Size = New System.Drawing.Size(42, 23)
        Me.BTNNew.TabIndex = 67
        Me.BTNNew.Text = "New"
        '
        'GRB_Act
        '
        Me.GRB_Act.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.GRB_Act.Controls.Add(Me.CHK_userAct)
        Me.GRB_Act.Controls.Add(Me.DGR_ACT)
        Me.GRB_Act.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Act.Location = New System.Drawing.Point(408, 0)
        Me.GRB_Act.Name = "GRB_Act"
        Me.GRB_Act.Size = New System.Drawing.Size(119, 353)
        Me.GRB_Act.TabIndex = 66
        Me.GRB_Act.TabStop = False
        Me.GRB_Act.Text = "Activate"
        '
        'CHK_userAct
        '
        Me.CHK_userAct.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.CHK_userAct.Id = "c6865f84-ec2b-4238-84d0-e28e320f7282"
        Me.CHK_userAct.Location = New System.Drawing.Point(3, 8)
        Me.CHK_userAct.Name = "CHK_userAct"
        Me.CHK_userAct.Size = New System.Drawing.Size(113, 60)
        Me.CHK_userAct.TabIndex = 0
        Me.CHK_userAct.Text = "Use user defined activations"
        '
        'GRB_2
        '
        Me.GRB_2.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.GRB_2.Controls.Add(Me.CBX_GNode2)
        Me.GRB_2.Controls.Add(Me.RB_GenNode2)
        Me.GRB_2.Controls.Add(Me.CBX_WS2_N)
        Me.GRB_2.Controls.Add(Me.TXT_Coff2)
        Me.GRB_2.Controls.Add(Me.Label6)
        Me.GRB_2.Controls.Add(Me.CBX_WS2)
        Me.GRB_2.Controls.Add(Me.RB_UseWale2)
        Me.GRB_2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_2.Location = New System.Drawing.Point(105, 264)
        Me.GRB_2.Name = "GRB_2"
        Me.GRB_2.Size = New System.Drawing.Size(302, 89)
        Me.GRB_2.TabIndex = 65
        Me.GRB_2.TabStop = False
        Me.GRB_2.Text = "End Node"
        '
        'CBX_GNode2
        '
        Me.CBX_GNode2.BackColor = System.Drawing.SystemColors.Window
        Me.CBX_GNode2.DrawMode = System.Windows.Forms.DrawMode.Normal
        Me.CBX_GNode2.DroppedDown = False
        Me.CBX_GNode2.FormatInfo = Nothing
        Me.CBX_GNode2.FormatString = ""
        Me.CBX_GNode2.FormattingEnabled = False
        Me.CBX_GNode2.Id = "40810a95-3c73-480a-b5ee-4c8e74e52feb"
        Me.CBX_GNode2.LabelText = ""
        Me.CBX_GNode2.Location = New System.Drawing.Point(152, 62)
        Me.CBX_GNode2.Name = "CBX_GNode2"
        Me.CBX_GNode2.Size = New System.Drawing.Size(138, 21)
        Me.CBX_GNode2.Sorted = False
        Me.CBX_GNode2.TabIndex = 6
        Me.CBX_GNode2.TextEditorWidth = 119
        '
        'RB_GenNode2
        '
        Me.RB_GenNode2.Id = "cb87e076-19da-4c0d-8bf1-edb2d9d826a2"
        Me.RB_GenNode2.Location = New System.Drawing.Point(4, 61)
        Me.RB_GenNode2.Name = "RB_GenNode2"
        Me.RB_GenNode2.Size = New System.Drawing.Size(130, 23)
        Me.RB_GenNode2.TabIndex = 5
        Me.RB_GenNode2.Text = "Use Generarl Node"
        '
        'CBX_WS2_N
        '
        Me.CBX_WS2_N.BackColor = System.Drawing.SystemColors.Window
        Me.CBX_WS2_N.DrawMode = System.Windows.Forms.DrawMode.Normal
        Me.CBX_WS2_N.DroppedDown = False
        Me.CBX_WS2_N.FormatInfo = Nothing
        Me.CBX_WS2_N.FormatString = ""
        Me.CBX_WS2_N.FormattingEnabled = False
        Me.CBX_WS2_N.Id = "e53e7c76-3c41-47a1-9e3f-cbdef5a8308a"
        Me.CBX_WS2_N.LabelText = ""
        Me.CBX_WS2_N.Location = New System.Drawing.Point(217, 39)
        Me.CBX_WS2_N.Name = "CBX_WS2_N"
        Me.CBX_WS2_N.Size = New System.Drawing.Size(73, 21)
        Me.CBX_WS2_N.Sorted = False
        Me.CBX_WS2_N.TabIndex = 4
        Me.CBX_WS2_N.TextEditorWidth = 54
        '
        'TXT_Coff2
        '
        Me.TXT_Coff2.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Coff2.Id = "a785d40c-9ab7-4a12-b0b1-0b3302badbbe"
        Me.TXT_Coff2.LabelText = ""
        Me.TXT_Coff2.Location = New System.Drawing.Point(152, 39)
        Me.TXT_Coff2.Name = "TXT_Coff2"
        Me.TXT_Coff2.Size = New System.Drawing.Size(60, 21)
        Me.TXT_Coff2.TabIndex = 3
        Me.TXT_Coff2.TextEditorWidth = 54
        '
        'Label6
        '
        Me.Label6.AutoSize = True
        Me.Label6.Location = New System.Drawing.Point(5, 43)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(141, 13)
        Me.Label6.TabIndex = 2
        Me.Label6.Text = "Offset along wale from Node"
        '
        'CBX_WS2
        '
        Me.CBX_WS2.BackColor = System.Drawing.SystemColors.Window
        Me.CBX_WS2.DrawMode = System.Windows.Forms.DrawMode.Normal
        Me.CBX_WS2.DroppedDown = False
        Me.CBX_WS2.FormatInfo = Nothing
        Me.CBX_WS2.FormatString = ""
        Me.CBX_WS2.FormattingEnabled = False
        Me.CBX_WS2.Id = "f919088b-be19-4981-a404-87ae779282a2"
        Me.CBX_WS2.LabelText = ""
        Me.CBX_WS2.Location = New System.Drawing.Point(152, 16)
        Me.CBX_WS2.Name = "CBX_WS2"
        Me.CBX_WS2.Size = New System.Drawing.Size(138, 21)
        Me.CBX_WS2.Sorted = False
        Me.CBX_WS2.TabIndex = 1
        Me.CBX_WS2.TextEditorWidth = 119
        '
        'RB_UseWale2
        '
        Me.RB_UseWale2.Id = "72010c04-3292-47a8-9017-6b9282f481d1"
        Me.RB_UseWale2.Location = New System.Drawing.Point(4, 16)
        Me.RB_UseWale2.Name = "RB_UseWale2"
        Me.RB_UseWale2.Size = New System.Drawing.Size(142, 23)
        Me.RB_UseWale2.TabIndex = 0
        Me.RB_UseWale2.Text = "Use Wale Segment Node"
        '
        'CHK_UseEndPoint
        '
        Me.CHK_UseEndPoint.Id = "7b0ccdfb-273d-42a8-8aed-dde406604d6d"
        Me.CHK_UseEndPoint.Location = New System.Drawing.Point(105, 243)
        Me.CHK_UseEndPoint.Name = "CHK_UseEndPoint"
        Me.CHK_UseEndPoint.Size = New System.Drawing.Size(157, 23)
        Me.CHK_UseEndPoint.TabIndex = 64
        Me.CHK_UseEndPoint.Text = "Specify End Point"
        '
        'GRB_1
        '
        Me.GRB_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.GRB_1.Controls.Add(Me.CBX_GNode1)
        Me.GRB_1.Controls.Add(Me.RB_GenNode1)
        Me.GRB_1.Controls.Add(Me.CBX_WS1_N)
        Me.GRB_1.Controls.Add(Me.TXT_Coff1)
        Me.GRB_1.Controls.Add(Me.LabelOffsetWaleFNode)
        Me.GRB_1.Controls.Add(Me.CBX_WS1)
        Me.GRB_1.Controls.Add(Me.RB_UseWale1)
        Me.GRB_1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_1.Location = New System.Drawing.Point(104, 154)
        Me.GRB_1.Name = "GRB_1"
        Me.GRB_1.Size = New System.Drawing.Size(302, 89)
        Me.GRB_1.TabIndex = 63
        Me.GRB_1.TabStop = False
        Me.GRB_1.Text = "Start Node"
        '
        'CBX_GNode1
        '
        Me.CBX_GNode1.BackColor = System.Drawing.SystemColors.Window
        Me.CBX_GNode1.DrawMode = System.Windows.Forms.DrawMode.Normal
        Me.CBX_GNode1.DroppedDown = False
        Me.CBX_GNode1.FormatInfo = Nothing
        Me.CBX_GNode1.FormatString = ""
        Me.CBX_GNode1.FormattingEnabled = False
        Me.CBX_GNode1.Id = "a61198bd-f551-4ffe-8468-da76dc499b44"
        Me.CBX_GNode1.LabelText = ""
        Me.CBX_GNode1.Location = New System.Drawing.Point(153, 60)
        Me.CBX_GNode1.Name = "CBX_GNode1"
        Me.CBX_GNode1.Size = New System.Drawing.Size(138, 21)
        Me.CBX_GNode1.Sorted = False
        Me.CBX_GNode1.TabIndex = 6
        Me.CBX_GNode1.TextEditorWidth = 119
        '
        'RB_GenNode1
        '
        Me.RB_GenNode1.Id = "871b6cb1-4c7f-4d44-af8e-53d8175d3c9a"
        Me.RB_GenNode1.Location = New System.Drawing.Point(5, 60)
        Me.RB_GenNode1.Name = "RB_GenNode1"
        Me.RB_GenNode1.Size = New System.Drawing.Size(130, 23)
        Me.RB_GenNode1.TabIndex = 5
        Me.RB_GenNode1.Text = "Use General Node"
        '
        'CBX_WS1_N
        '
        Me.CBX_WS1_N.BackColor = System.Drawing.SystemColors.Window
        Me.CBX_WS1_N.DrawMode = System.Windows.Forms.DrawMode.Normal
        Me.CBX_WS1_N.DroppedDown = False
        Me.CBX_WS1_N.FormatInfo = Nothing
        Me.CBX_WS1_N.FormatString = ""
        Me.CBX_WS1_N.FormattingEnabled = False
        Me.CBX_WS1_N.Id = "d2e49fff-ad8c-4c8a-be09-06c5db1efae3"
        Me.CBX_WS1_N.LabelText = ""
        Me.CBX_WS1_N.Location = New System.Drawing.Point(218, 37)
        Me.CBX_WS1_N.Name = "CBX_WS1_N"
        Me.CBX_WS1_N.Size = New System.Drawing.Size(73, 21)
        Me.CBX_WS1_N.Sorted = False
        Me.CBX_WS1_N.TabIndex = 4
        Me.CBX_WS1_N.TextEditorWidth = 54
        '
        'TXT_Coff1
        '
        Me.TXT_Coff1.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Coff1.Id = "51ddf93c-1b5d-4eeb-9a8b-25d7e0f92eee"
        Me.TXT_Coff1.LabelText = ""
        Me.TXT_Coff1.Location = New System.Drawing.Point(153, 37)
        Me.TXT_Coff1.Name = "TXT_Coff1"
        Me.TXT_Coff1.Size = New System.Drawing.Size(60, 21)
        Me.TXT_Coff1.TabIndex = 3
        Me.TXT_Coff1.TextEditorWidth = 54
        '
        'LabelOffsetWaleFNode
        '
        Me.LabelOffsetWaleFNode.AutoSize = True
        Me.LabelOffsetWaleFNode.Location = New System.Drawing.Point(6, 40)
        Me.LabelOffsetWaleFNode.Name = "LabelOffsetWaleFNode"
        Me.LabelOffsetWaleFNode.Size = New System.Drawing.Size(141, 13)
        Me.LabelOffsetWaleFNode.TabIndex = 2
        Me.LabelOffsetWaleFNode.Text = "Offset along wale from Node"
        '
        'CBX_WS1
        '
        Me.CBX_WS1.BackColor = System.Drawing.SystemColors.Window
        Me.CBX_WS1.DrawMode = System.Windows.Forms.DrawMode.Normal
        Me.CBX_WS1.DroppedDown = False
        Me.CBX_WS1.FormatInfo = Nothing
        Me.CBX_WS1.FormatString = ""
        Me.CBX_WS1.FormattingEnabled = False
        Me.CBX_WS1.Id = "1ef1945a-4526-4675-a955-cacda86b847f"
        Me.CBX_WS1.LabelText = ""
        Me.CBX_WS1.Location = New System.Drawing.Point(153, 14)
        Me.CBX_WS1.Name = "CBX_WS1"
        Me.CBX_WS1.Size = New System.Drawing.Size(138, 21)
        Me.CBX_WS1.Sorted = False
        Me.CBX_WS1.TabIndex = 1
        Me.CBX_WS1.TextEditorWidth = 119
        '
        'RB_UseWale1
        '
        Me.RB_UseWale1.Id = "d053799d-5b58-437e-b35e-20e1c03616b6"
        Me.RB_UseWale1.Location = New System.Drawing.Point(5, 14)
        Me.RB_UseWale1.Name = "RB_UseWale1"
        Me.RB_UseWale1.Size = New System.Drawing.Size(120, 23)
        Me.RB_UseWale1.TabIndex = 0
        Me.RB_UseWale1.Text = "Use Wale Segment"
        '
        'GBR_0
        '
        Me.GBR_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.GBR_0.Controls.Add(Me.CHK_AutoGEN)
        Me.GBR_0.Controls.Add(Me.TXT_Lfix)
        Me.GBR_0.Controls.Add(Me.LabelLfix)
        Me.GBR_0.Controls.Add(Me.TXT_Lfree)
        Me.GBR_0.Controls.Add(Me.LabelLFree)
        Me.GBR_0.Controls.Add(Me.CHK_AutoAngle)
        Me.GBR_0.Controls.Add(Me.TXT_AngleXY)
        Me.GBR_0.Controls.Add(Me.LabelAngleXY)
        Me.GBR_0.Controls.Add(Me.TXT_AngleZ)
        Me.GBR_0.Controls.Add(Me.LabelAngleZ)
        Me.GBR_0.Controls.Add(Me.CBX_SEC)
        Me.GBR_0.Controls.Add(Me.LabelTBSection)
        Me.GBR_0.Controls.Add(Me.TXT_Name)
        Me.GBR_0.Controls.Add(Me.LabelName)
        Me.GBR_0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GBR_0.Location = New System.Drawing.Point(104, 0)
        Me.GBR_0.Name = "GBR_0"
        Me.GBR_0.Size = New System.Drawing.Size(302, 154)
        Me.GBR_0.TabIndex = 62
        Me.GBR_0.TabStop = False
        '
        'CHK_AutoGEN
        '
        Me.CHK_AutoGEN.Id = "72d5f0aa-0952-48eb-a19f-17067bf37ea5"
        Me.CHK_AutoGEN.Location = New System.Drawing.Point(5, 121)
        Me.CHK_AutoGEN.Name = "CHK_AutoGEN"
        Me.CHK_AutoGEN.Size = New System.Drawing.Size(289, 31)
        Me.CHK_AutoGEN.TabIndex = 13
        Me.CHK_AutoGEN.Text = "Generate Multiple Anchors with Support Spacing (when wale segment is used)"
        '
        'TXT_Lfix
        '
        Me.TXT_Lfix.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Lfix.Id = "0911d4e9-697d-4e80-9a72-2005c6ffc32c"
        Me.TXT_Lfix.LabelText = ""
        Me.TXT_Lfix.Location = New System.Drawing.Point(217, 97)
        Me.TXT_Lfix.Name = "TXT_Lfix"
        Me.TXT_Lfix.Size = New System.Drawing.Size(74, 21)
        Me.TXT_Lfix.TabIndex = 12
        Me.TXT_Lfix.TextEditorWidth = 68
        '
        'LabelLfix
        '
        Me.LabelLfix.AutoSize = True
        Me.LabelLfix.Location = New System.Drawing.Point(166, 101)
        Me.LabelLfix.Name = "LabelLfix"
        Me.LabelLfix.Size = New System.Drawing.Size(23, 13)
        Me.LabelLfix.TabIndex = 11
        Me.LabelLfix.Text = "Lfix"
        '
        'TXT_Lfree
        '
        Me.TXT_Lfree.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Lfree.Id = "53e00058-c383-4962-b5f7-fe698f0a669d"
        Me.TXT_Lfree.LabelText = ""
        Me.TXT_Lfree.Location = New System.Drawing.Point(83, 97)
        Me.TXT_Lfree.Name = "TXT_Lfree"
        Me.TXT_Lfree.Size = New System.Drawing.Size(75, 21)
        Me.TXT_Lfree.TabIndex = 10
        '
        'LabelLFree
        '
        Me.LabelLFree.AutoSize = True
        Me.LabelLFree.Location = New System.Drawing.Point(36, 101)
        Me.LabelLFree.Name = "LabelLFree"
        Me.LabelLFree.Size = New System.Drawing.Size(31, 13)
        Me.LabelLFree.TabIndex = 9
        Me.LabelLFree.Text = "Lfree"
        '
        'CHK_AutoAngle
        '
        Me.CHK_AutoAngle.Id = "a1dabf1f-9b2c-41ee-b538-13ff42d00b18"
        Me.CHK_AutoAngle.Location = New System.Drawing.Point(33, 77)
        Me.CHK_AutoAngle.Name = "CHK_AutoAngle"
        Me.CHK_AutoAngle.Size = New System.Drawing.Size(258, 23)
        Me.CHK_AutoAngle.TabIndex = 8
        Me.CHK_AutoAngle.Text = "Auto follow angle (when wale segment is used)"
        '
        'TXT_AngleXY
        '
        Me.TXT_AngleXY.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_AngleXY.Id = "ea6a8d2a-1cd1-42ce-ab56-71e75531d7b6"
        Me.TXT_AngleXY.LabelText = ""
        Me.TXT_AngleXY.Location = New System.Drawing.Point(217, 56)
        Me.TXT_AngleXY.Name = "TXT_AngleXY"
        Me.TXT_AngleXY.Size = New System.Drawing.Size(74, 21)
        Me.TXT_AngleXY.TabIndex = 7
        Me.TXT_AngleXY.TextEditorWidth = 68
        '
        'LabelAngleXY
        '
        Me.LabelAngleXY.AutoSize = True
        Me.LabelAngleXY.Location = New System.Drawing.Point(166, 60)
        Me.LabelAngleXY.Name = "LabelAngleXY"
        Me.LabelAngleXY.Size = New System.Drawing.Size(51, 13)
        Me.LabelAngleXY.TabIndex = 6
        Me.LabelAngleXY.Text = "Angle XY"
        '
        'TXT_AngleZ
        '
        Me.TXT_AngleZ.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_AngleZ.Id = "364f32cf-0504-4698-b27f-ce7e9f885530"
        Me.TXT_AngleZ.LabelText = ""
        Me.TXT_AngleZ.Location = New System.Drawing.Point(83, 56)
        Me.TXT_AngleZ.Name = "TXT_AngleZ"
        Me.TXT_AngleZ.Size = New System.Drawing.Size(75, 21)
        Me.TXT_AngleZ.TabIndex = 5
        Me.TXT_AngleZ.TextEditorWidth = 69
        '
        'LabelAngleZ
        '
        Me.LabelAngleZ.AutoSize = True
        Me.LabelAngleZ.Location = New System.Drawing.Point(30, 60)
        Me.LabelAngleZ.Name = "LabelAngleZ"
        Me.LabelAngleZ.Size = New System.Drawing.Size(44, 13)
        Me.LabelAngleZ.TabIndex = 4
        Me.LabelAngleZ.Text = "Angle Z"
        '
        'CBX_SEC
        '
        Me.CBX_SEC.BackColor = System.Drawing.SystemColors.Window
        Me.CBX_SEC.DrawMode = System.Windows.Forms.DrawMode.Normal
        Me.CBX_SEC.DroppedDown = False
        Me.CBX_SEC.FormatInfo = Nothing
        Me.CBX_SEC.FormatString = ""
        Me.CBX_SEC.FormattingEnabled = False
        Me.CBX_SEC.Id = "67331be7-7473-403a-9046-989944dc19a5"
        Me.CBX_SEC.LabelText = ""
        Me.CBX_SEC.Location = New System.Drawing.Point(169, 33)
        Me.CBX_SEC.Name = "CBX_SEC"
        Me.CBX_SEC.Size = New System.Drawing.Size(122, 21)
        Me.CBX_SEC.Sorted = False
        Me.CBX_SEC.TabIndex = 3
        Me.CBX_SEC.TextEditorWidth = 103
        '
        'LabelTBSection
        '
        Me.LabelTBSection.AutoSize = True
        Me.LabelTBSection.Location = New System.Drawing.Point(44, 37)
        Me.LabelTBSection.Name = "LabelTBSection"
        Me.LabelTBSection.Size = New System.Drawing.Size(118, 13)
        Me.LabelTBSection.TabIndex = 2
        Me.LabelTBSection.Text = "Select Tieback Section"
        '
        'TXT_Name
        '
        Me.TXT_Name.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Name.Id = "c4995e7e-e820-4752-8896-8d58c1cd665b"
        Me.TXT_Name.LabelText = ""
        Me.TXT_Name.Location = New System.Drawing.Point(54, 10)
        Me.TXT_Name.Name = "TXT_Name"
        Me.TXT_Name.Size = New System.Drawing.Size(237, 21)
        Me.TXT_Name.TabIndex = 1
        Me.TXT_Name.TextEditorWidth = 231
        '
        'LabelName
        '
        Me.LabelName.AutoSize = True
        Me.LabelName.Location = New System.Drawing.Point(9, 14)
        Me.LabelName.Name = "LabelName"
        Me.LabelName.Size = New System.Drawing.Size(35, 13)
        Me.LabelName.TabIndex = 0
        Me.LabelName.Text = "Name"
        '
        'FormFrameSkinner1
        '
        Me.FormFrameSkinner1.Form = Me
        '
        'FRM_3DAnchors
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(533, 384)
        Me.Controls.Add(Me.Panel1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_3DAnchors"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "3D Anchors (Tiebacks) and Tierods"
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGR_ACT, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.GRB_Act.ResumeLayout(False)
        Me.GRB_2.ResumeLayout(False)
        Me.GRB_2.PerformLayout()
        Me.GRB_1.ResumeLayout(False)
        Me.GRB_1.PerformLayout()
        Me.GBR_0.ResumeLayout(False)
        Me.GBR_0.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents DGR_ACT As System.Windows.Forms.DataGridView
    Friend WithEvents COL_ACT As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents LST_TB As System.Windows.Forms.ListBox
    Friend WithEvents Panel1 As Elegant.Ui.Panel
    Friend WithEvents GBR_0 As System.Windows.Forms.GroupBox
    Friend WithEvents TXT_Name As Elegant.Ui.TextBox
    Friend WithEvents LabelName As System.Windows.Forms.Label
    Friend WithEvents CHK_AutoAngle As Elegant.Ui.CheckBox
    Friend WithEvents TXT_AngleXY As Elegant.Ui.TextBox
    Friend WithEvents LabelAngleXY As System.Windows.Forms.Label
    Friend WithEvents TXT_AngleZ As Elegant.Ui.TextBox
    Friend WithEvents LabelAngleZ As System.Windows.Forms.Label
    Friend WithEvents CBX_SEC As Elegant.Ui.ComboBox
    Friend WithEvents LabelTBSection As System.Windows.Forms.Label
    Friend WithEvents LabelLfix As System.Windows.Forms.Label
    Friend WithEvents TXT_Lfree As Elegant.Ui.TextBox
    Friend WithEvents LabelLFree As System.Windows.Forms.Label
    Friend WithEvents CHK_AutoGEN As Elegant.Ui.CheckBox
    Friend WithEvents TXT_Lfix As Elegant.Ui.TextBox
    Friend WithEvents GRB_1 As System.Windows.Forms.GroupBox
    Friend WithEvents RB_GenNode1 As Elegant.Ui.RadioButton
    Friend WithEvents CBX_WS1_N As Elegant.Ui.ComboBox
    Friend WithEvents TXT_Coff1 As Elegant.Ui.TextBox
    Friend WithEvents LabelOffsetWaleFNode As System.Windows.Forms.Label
    Friend WithEvents CBX_WS1 As Elegant.Ui.ComboBox
    Friend WithEvents RB_UseWale1 As Elegant.Ui.RadioButton
    Friend WithEvents CBX_GNode1 As Elegant.Ui.ComboBox
    Friend WithEvents CHK_UseEndPoint As Elegant.Ui.CheckBox
    Friend WithEvents GRB_2 As System.Windows.Forms.GroupBox
    Friend WithEvents CBX_GNode2 As Elegant.Ui.ComboBox
    Friend WithEvents RB_GenNode2 As Elegant.Ui.RadioButton
    Friend WithEvents CBX_WS2_N As Elegant.Ui.ComboBox
    Friend WithEvents TXT_Coff2 As Elegant.Ui.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents CBX_WS2 As Elegant.Ui.ComboBox
    Friend WithEvents RB_UseWale2 As Elegant.Ui.RadioButton
    Friend WithEvents BTNCancel As Elegant.Ui.Button
    Friend WithEvents BTNOk As Elegant.Ui.Button
    Friend WithEvents BTNdelete As Elegant.Ui.Button
    Friend WithEvents BTNNew As Elegant.Ui.Button
    Friend WithEvents GRB_Act As System.Windows.Forms.GroupBox
    Friend WithEvents CHK_userAct As Elegant.Ui.CheckBox
    Friend WithEvents FormFrameSkinner1 As Elegant.Ui.FormFrameSkinner
End Class
