<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_3DStruts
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
        Me.LST_Struts = New System.Windows.Forms.ListBox()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.DGR_ACT = New System.Windows.Forms.DataGridView()
        Me.COL_ACT = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Panel1 = New Elegant.Ui.Panel()
        Me.BTNCancel = New Elegant.Ui.Button()
        Me.BTNOk = New Elegant.Ui.Button()
        Me.BTNdelete = New Elegant.Ui.Button()
        Me.BTNNew = New Elegant.Ui.Button()
        Me.GRB_Act = New System.Windows.Forms.GroupBox()
        Me.CHK_userAct = New Elegant.Ui.CheckBox()
        Me.GRB_5 = New System.Windows.Forms.GroupBox()
        Me.Label14 = New System.Windows.Forms.Label()
        Me.TXT_Luser = New Elegant.Ui.TextBox()
        Me.LabelL = New System.Windows.Forms.Label()
        Me.CHK_UserL = New Elegant.Ui.CheckBox()
        Me.Label13 = New System.Windows.Forms.Label()
        Me.TXT_AngleXY = New Elegant.Ui.TextBox()
        Me.LabelAngleXY = New System.Windows.Forms.Label()
        Me.LabelDegrees1 = New System.Windows.Forms.Label()
        Me.TXT_AngleZ = New Elegant.Ui.TextBox()
        Me.CHK_IsRaker = New Elegant.Ui.CheckBox()
        Me.GRB_Mult = New System.Windows.Forms.GroupBox()
        Me.TXT_S = New Elegant.Ui.TextBox()
        Me.LabelSpacing = New System.Windows.Forms.Label()
        Me.CHK_GenMult = New Elegant.Ui.CheckBox()
        Me.GRB_2 = New System.Windows.Forms.GroupBox()
        Me.CBX_GNode2 = New Elegant.Ui.ComboBox()
        Me.RB_GenNode2 = New Elegant.Ui.RadioButton()
        Me.TXT_Coff2 = New Elegant.Ui.TextBox()
        Me.LabelOffsetAlongWaleEN = New System.Windows.Forms.Label()
        Me.CBX_WS2_N = New Elegant.Ui.ComboBox()
        Me.LabelSelectWaleNodeEN = New System.Windows.Forms.Label()
        Me.CBX_WS2 = New Elegant.Ui.ComboBox()
        Me.LabelSelectWaleSegmentEN = New System.Windows.Forms.Label()
        Me.RB_UseWale2 = New Elegant.Ui.RadioButton()
        Me.GRB_1 = New System.Windows.Forms.GroupBox()
        Me.CBX_GNode1 = New Elegant.Ui.ComboBox()
        Me.RB_GenNode1 = New Elegant.Ui.RadioButton()
        Me.TXT_Coff1 = New Elegant.Ui.TextBox()
        Me.LabelOffsetAlongWale = New System.Windows.Forms.Label()
        Me.CBX_WS1_N = New Elegant.Ui.ComboBox()
        Me.LabelSelectWaleNode = New System.Windows.Forms.Label()
        Me.CBX_WS1 = New Elegant.Ui.ComboBox()
        Me.LabelSelectWaleSegment = New System.Windows.Forms.Label()
        Me.RB_UseWale1 = New Elegant.Ui.RadioButton()
        Me.GBR_0 = New System.Windows.Forms.GroupBox()
        Me.CBX_SEC = New Elegant.Ui.ComboBox()
        Me.LabelSelectStrutSection = New System.Windows.Forms.Label()
        Me.TXT_Name = New Elegant.Ui.TextBox()
        Me.LabelName = New System.Windows.Forms.Label()
        Me.CHK_IsConc = New Elegant.Ui.CheckBox()
        Me.FormFrameSkinner1 = New Elegant.Ui.FormFrameSkinner()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGR_ACT, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.GRB_Act.SuspendLayout()
        Me.GRB_5.SuspendLayout()
        Me.GRB_Mult.SuspendLayout()
        Me.GRB_2.SuspendLayout()
        Me.GRB_1.SuspendLayout()
        Me.GBR_0.SuspendLayout()
        Me.SuspendLayout()
        '
        'LST_Struts
        '
        Me.LST_Struts.FormattingEnabled = True
        Me.LST_Struts.Location = New System.Drawing.Point(3, 12)
        Me.LST_Struts.Name = "LST_Struts"
        Me.LST_Struts.Size = New System.Drawing.Size(104, 446)
        Me.LST_Struts.TabIndex = 0
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'DGR_ACT
        '
        Me.DGR_ACT.AllowUserToResizeColumns = False
        Me.DGR_ACT.AllowUserToResizeRows = False
        Me.DGR_ACT.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DGR_ACT.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGR_ACT.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_ACT})
        Me.DGR_ACT.Location = New System.Drawing.Point(6, 72)
        Me.DGR_ACT.Name = "DGR_ACT"
        Me.DGR_ACT.Size = New System.Drawing.Size(108, 377)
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
        Me.Panel1.Controls.Add(Me.GRB_5)
        Me.Panel1.Controls.Add(Me.GRB_Mult)
        Me.Panel1.Controls.Add(Me.GRB_2)
        Me.Panel1.Controls.Add(Me.GRB_1)
        Me.Panel1.Controls.Add(Me.GBR_0)
        Me.Panel1.Controls.Add(Me.LST_Struts)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Id = "02396f07-f538-4661-92be-bd95ce85984b"
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(529, 497)
        Me.Panel1.TabIndex = 2
        Me.Panel1.Text = "Panel1"
        '
        'BTNCancel
        '
        Me.BTNCancel.Id = "4f9fb804-e433-4db7-b24e-e38b16fb4cc8"
        Me.BTNCancel.Location = New System.Drawing.Point(467, 463)
        Me.BTNCancel.Name = "BTNCancel"
        Me.BTNCancel.Size = New System.Drawing.Size(50, 23)
        Me.BTNCancel.TabIndex = 20
        Me.BTNCancel.Text = "Cancel"
        '
        'BTNOk
        '
        Me.BTNOk.Id = "1effe7fe-2961-4eb4-a392-a07b1d804fca"
        Me.BTNOk.Location = New System.Drawing.Point(411, 463)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(50, 23)
        Me.BTNOk.TabIndex = 19
        Me.BTNOk.Text = "OK"
        '
        'BTNdelete
        '
        Me.BTNdelete.Id = "4d15612e-5877-4b39-b917-3612387a8305"
        Me.BTNdelete.Location = New System.Drawing.Point(59, 463)
        Me.BTNdelete.Name = "BTNdelete"
        Me.BTNdelete.Size = New System.Drawing.Size(50, 23)
        Me.BTNdelete.TabIndex = 18
        Me.BTNdelete.Text = "Delete"
        '
        'BTNNew
        '
        Me.BTNNew.Id = "67b2d261-25c0-4589-b640-05fab8b7f4c3"
        Me.BTNNew.Location = New System.Drawing.Point(3, 463)
        Me.BTNNew.Name = "BTNNew"
        Me.BTNNew.Size = New System.Drawing.Size(50, 23)
        Me.BTNNew.TabIndex = 17
        Me.BTNNew.Text = "New"
        '
        'GRB_Act
        '
        Me.GRB_Act.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.GRB_Act.Controls.Add(Me.CHK_userAct)
        Me.GRB_Act.Controls.Add(Me.DGR_ACT)
        Me.GRB_Act.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Act.Location = New System.Drawing.Point(404, 3)
        Me.GRB_Act.Name = "GRB_Act"
        Me.GRB_Act.Size = New System.Drawing.Size(119, 455)
        Me.GRB_Act.TabIndex = 16
        Me.GRB_Act.TabStop = False
        Me.GRB_Act.Text = "Activate"
        '
        'CHK_userAct
        '
        Me.CHK_userAct.Id = "efbcbf6a-3c93-41d0-af6d-2b33a0969dd2"
        Me.CHK_userAct.Location = New System.Drawing.Point(7, 16)
        Me.CHK_userAct.Name = "CHK_userAct"
        Me.CHK_userAct.Size = New System.Drawing.Size(109, 47)
        Me.CHK_userAct.TabIndex = 0
        Me.CHK_userAct.Text = "Use user defined activations"
        '
        'GRB_5
        '
        Me.GRB_5.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.GRB_5.Controls.Add(Me.Label14)
        Me.GRB_5.Controls.Add(Me.TXT_Luser)
        Me.GRB_5.Controls.Add(Me.LabelL)
        Me.GRB_5.Controls.Add(Me.CHK_UserL)
        Me.GRB_5.Controls.Add(Me.Label13)
        Me.GRB_5.Controls.Add(Me.TXT_AngleXY)
        Me.GRB_5.Controls.Add(Me.LabelAngleXY)
        Me.GRB_5.Controls.Add(Me.LabelDegrees1)
        Me.GRB_5.Controls.Add(Me.TXT_AngleZ)
        Me.GRB_5.Controls.Add(Me.CHK_IsRaker)
        Me.GRB_5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_5.Location = New System.Drawing.Point(113, 396)
        Me.GRB_5.Name = "GRB_5"
        Me.GRB_5.Size = New System.Drawing.Size(288, 96)
        Me.GRB_5.TabIndex = 15
        Me.GRB_5.TabStop = False
        Me.GRB_5.Text = "Model as a Raker (Ignores End Node Options)"
        '
        'Label14
        '
        Me.Label14.AutoSize = True
        Me.Label14.Location = New System.Drawing.Point(233, 71)
        Me.Label14.Name = "Label14"
        Me.Label14.Size = New System.Drawing.Size(47, 13)
        Me.Label14.TabIndex = 24
        Me.Label14.Text = "Degrees"
        '
        'TXT_Luser
        '
        Me.TXT_Luser.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Luser.Id = "f4bb1cbd-527a-416e-9a85-86fa5c8797c8"
        Me.TXT_Luser.LabelText = ""
        Me.TXT_Luser.Location = New System.Drawing.Point(154, 68)
        Me.TXT_Luser.Name = "TXT_Luser"
        Me.TXT_Luser.Size = New System.Drawing.Size(75, 21)
        Me.TXT_Luser.TabIndex = 23
        '
        'LabelL
        '
        Me.LabelL.AutoSize = True
        Me.LabelL.Location = New System.Drawing.Point(130, 71)
        Me.LabelL.Name = "LabelL"
        Me.LabelL.Size = New System.Drawing.Size(19, 13)
        Me.LabelL.TabIndex = 22
        Me.LabelL.Text = "L="
        '
        'CHK_UserL
        '
        Me.CHK_UserL.Id = "b213b5e3-e846-4d30-b9a7-fef2be6020fe"
        Me.CHK_UserL.Location = New System.Drawing.Point(8, 66)
        Me.CHK_UserL.Name = "CHK_UserL"
        Me.CHK_UserL.Size = New System.Drawing.Size(119, 23)
        Me.CHK_UserL.TabIndex = 21
        Me.CHK_UserL.Text = "Use Custom Length"
        '
        'Label13
        '
        Me.Label13.AutoSize = True
        Me.Label13.Location = New System.Drawing.Point(233, 48)
        Me.Label13.Name = "Label13"
        Me.Label13.Size = New System.Drawing.Size(47, 13)
        Me.Label13.TabIndex = 20
        Me.Label13.Text = "Degrees"
        '
        'TXT_AngleXY
        '
        Me.TXT_AngleXY.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_AngleXY.Id = "d9aab63f-f712-4536-b928-9e82d03fbe1d"
        Me.TXT_AngleXY.LabelText = ""
        Me.TXT_AngleXY.Location = New System.Drawing.Point(154, 45)
        Me.TXT_AngleXY.Name = "TXT_AngleXY"
        Me.TXT_AngleXY.Size = New System.Drawing.Size(75, 21)
        Me.TXT_AngleXY.TabIndex = 19
        '
        'LabelAngleXY
        '
        Me.LabelAngleXY.AutoSize = True
        Me.LabelAngleXY.Location = New System.Drawing.Point(98, 48)
        Me.LabelAngleXY.Name = "LabelAngleXY"
        Me.LabelAngleXY.Size = New System.Drawing.Size(51, 13)
        Me.LabelAngleXY.TabIndex = 18
        Me.LabelAngleXY.Text = "Angle XY"
        Me.LabelAngleXY.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'LabelDegrees1
        '
        Me.LabelDegrees1.AutoSize = True
        Me.LabelDegrees1.Location = New System.Drawing.Point(233, 24)
        Me.LabelDegrees1.Name = "LabelDegrees1"
        Me.LabelDegrees1.Size = New System.Drawing.Size(47, 13)
        Me.LabelDegrees1.TabIndex = 17
        Me.LabelDegrees1.Text = "Degrees"
        '
        'TXT_AngleZ
        '
        Me.TXT_AngleZ.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_AngleZ.Id = "5862c958-b1ef-40e6-9399-1332c2a94c45"
        Me.TXT_AngleZ.LabelText = ""
        Me.TXT_AngleZ.Location = New System.Drawing.Point(154, 22)
        Me.TXT_AngleZ.Name = "TXT_AngleZ"
        Me.TXT_AngleZ.Size = New System.Drawing.Size(75, 21)
        Me.TXT_AngleZ.TabIndex = 16
        '
        'CHK_IsRaker
        '
        Me.CHK_IsRaker.Id = "e65d0238-7e0b-4297-b6a5-ac8c55d88d06"
        Me.CHK_IsRaker.Location = New System.Drawing.Point(8, 20)
        Me.CHK_IsRaker.Name = "CHK_IsRaker"
        Me.CHK_IsRaker.Size = New System.Drawing.Size(141, 23)
        Me.CHK_IsRaker.TabIndex = 0
        Me.CHK_IsRaker.Text = "Use Angle from Horizontal"
        '
        'GRB_Mult
        '
        Me.GRB_Mult.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.GRB_Mult.Controls.Add(Me.TXT_S)
        Me.GRB_Mult.Controls.Add(Me.LabelSpacing)
        Me.GRB_Mult.Controls.Add(Me.CHK_GenMult)
        Me.GRB_Mult.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Mult.Location = New System.Drawing.Point(113, 355)
        Me.GRB_Mult.Name = "GRB_Mult"
        Me.GRB_Mult.Size = New System.Drawing.Size(288, 41)
        Me.GRB_Mult.TabIndex = 14
        Me.GRB_Mult.TabStop = False
        '
        'TXT_S
        '
        Me.TXT_S.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_S.Id = "7bc7dbee-5183-4885-b07c-1a13438fa6f2"
        Me.TXT_S.LabelText = ""
        Me.TXT_S.Location = New System.Drawing.Point(209, 13)
        Me.TXT_S.Name = "TXT_S"
        Me.TXT_S.Size = New System.Drawing.Size(75, 21)
        Me.TXT_S.TabIndex = 15
        '
        'LabelSpacing
        '
        Me.LabelSpacing.AutoSize = True
        Me.LabelSpacing.Location = New System.Drawing.Point(161, 16)
        Me.LabelSpacing.Name = "LabelSpacing"
        Me.LabelSpacing.Size = New System.Drawing.Size(46, 13)
        Me.LabelSpacing.TabIndex = 1
        Me.LabelSpacing.Text = "Spacing"
        '
        'CHK_GenMult
        '
        Me.CHK_GenMult.Id = "79112632-93c5-4c10-8e52-d18583e238f3"
        Me.CHK_GenMult.Location = New System.Drawing.Point(3, 12)
        Me.CHK_GenMult.Name = "CHK_GenMult"
        Me.CHK_GenMult.Size = New System.Drawing.Size(145, 23)
        Me.CHK_GenMult.TabIndex = 0
        Me.CHK_GenMult.Text = "Generate multiple struts"
        '
        'GRB_2
        '
        Me.GRB_2.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.GRB_2.Controls.Add(Me.CBX_GNode2)
        Me.GRB_2.Controls.Add(Me.RB_GenNode2)
        Me.GRB_2.Controls.Add(Me.TXT_Coff2)
        Me.GRB_2.Controls.Add(Me.LabelOffsetAlongWaleEN)
        Me.GRB_2.Controls.Add(Me.CBX_WS2_N)
        Me.GRB_2.Controls.Add(Me.LabelSelectWaleNodeEN)
        Me.GRB_2.Controls.Add(Me.CBX_WS2)
        Me.GRB_2.Controls.Add(Me.LabelSelectWaleSegmentEN)
        Me.GRB_2.Controls.Add(Me.RB_UseWale2)
        Me.GRB_2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_2.Location = New System.Drawing.Point(113, 225)
        Me.GRB_2.Name = "GRB_2"
        Me.GRB_2.Size = New System.Drawing.Size(288, 129)
        Me.GRB_2.TabIndex = 13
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
        Me.CBX_GNode2.Id = "58cdeaab-922f-40dc-a4d4-02fd0a1efe19"
        Me.CBX_GNode2.LabelText = ""
        Me.CBX_GNode2.Location = New System.Drawing.Point(148, 104)
        Me.CBX_GNode2.Name = "CBX_GNode2"
        Me.CBX_GNode2.Size = New System.Drawing.Size(136, 21)
        Me.CBX_GNode2.Sorted = False
        Me.CBX_GNode2.TabIndex = 19
        Me.CBX_GNode2.TextEditorWidth = 117
        '
        'RB_GenNode2
        '
        Me.RB_GenNode2.Id = "d05ca87f-155c-4cd4-944d-d1ceb9442cc2"
        Me.RB_GenNode2.Location = New System.Drawing.Point(12, 102)
        Me.RB_GenNode2.Name = "RB_GenNode2"
        Me.RB_GenNode2.Size = New System.Drawing.Size(125, 23)
        Me.RB_GenNode2.TabIndex = 18
        Me.RB_GenNode2.Text = "Use General Node"
        '
        'TXT_Coff2
        '
        Me.TXT_Coff2.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Coff2.Id = "7bb81961-aa25-43c8-8fbe-883e16ef183c"
        Me.TXT_Coff2.LabelText = ""
        Me.TXT_Coff2.Location = New System.Drawing.Point(148, 81)
        Me.TXT_Coff2.Name = "TXT_Coff2"
        Me.TXT_Coff2.Size = New System.Drawing.Size(75, 21)
        Me.TXT_Coff2.TabIndex = 14
        '
        'LabelOffsetAlongWaleEN
        '
        Me.LabelOffsetAlongWaleEN.Location = New System.Drawing.Point(30, 84)
        Me.LabelOffsetAlongWaleEN.Name = "LabelOffsetAlongWaleEN"
        Me.LabelOffsetAlongWaleEN.Size = New System.Drawing.Size(107, 23)
        Me.LabelOffsetAlongWaleEN.TabIndex = 17
        Me.LabelOffsetAlongWaleEN.Text = "Offset along wale"
        Me.LabelOffsetAlongWaleEN.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'CBX_WS2_N
        '
        Me.CBX_WS2_N.BackColor = System.Drawing.SystemColors.Window
        Me.CBX_WS2_N.DrawMode = System.Windows.Forms.DrawMode.Normal
        Me.CBX_WS2_N.DroppedDown = False
        Me.CBX_WS2_N.FormatInfo = Nothing
        Me.CBX_WS2_N.FormatString = ""
        Me.CBX_WS2_N.FormattingEnabled = False
        Me.CBX_WS2_N.Id = "716e658c-aff9-4f93-810e-c5dd34abe82b"
        Me.CBX_WS2_N.LabelText = ""
        Me.CBX_WS2_N.Location = New System.Drawing.Point(148, 58)
        Me.CBX_WS2_N.Name = "CBX_WS2_N"
        Me.CBX_WS2_N.Size = New System.Drawing.Size(136, 21)
        Me.CBX_WS2_N.Sorted = False
        Me.CBX_WS2_N.TabIndex = 16
        Me.CBX_WS2_N.TextEditorWidth = 117
        '
        'LabelSelectWaleNodeEN
        '
        Me.LabelSelectWaleNodeEN.Location = New System.Drawing.Point(26, 61)
        Me.LabelSelectWaleNodeEN.Name = "LabelSelectWaleNodeEN"
        Me.LabelSelectWaleNodeEN.Size = New System.Drawing.Size(112, 23)
        Me.LabelSelectWaleNodeEN.TabIndex = 15
        Me.LabelSelectWaleNodeEN.Text = "Select Wale Node"
        Me.LabelSelectWaleNodeEN.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'CBX_WS2
        '
        Me.CBX_WS2.BackColor = System.Drawing.SystemColors.Window
        Me.CBX_WS2.DrawMode = System.Windows.Forms.DrawMode.Normal
        Me.CBX_WS2.DroppedDown = False
        Me.CBX_WS2.FormatInfo = Nothing
        Me.CBX_WS2.FormatString = ""
        Me.CBX_WS2.FormattingEnabled = False
        Me.CBX_WS2.Id = "8d704af8-5337-43b6-a4d3-8969e3a70652"
        Me.CBX_WS2.LabelText = ""
        Me.CBX_WS2.Location = New System.Drawing.Point(148, 34)
        Me.CBX_WS2.Name = "CBX_WS2"
        Me.CBX_WS2.Size = New System.Drawing.Size(136, 21)
        Me.CBX_WS2.Sorted = False
        Me.CBX_WS2.TabIndex = 14
        Me.CBX_WS2.TextEditorWidth = 117
        '
        'LabelSelectWaleSegmentEN
        '
        Me.LabelSelectWaleSegmentEN.Location = New System.Drawing.Point(24, 39)
        Me.LabelSelectWaleSegmentEN.Name = "LabelSelectWaleSegmentEN"
        Me.LabelSelectWaleSegmentEN.Size = New System.Drawing.Size(114, 23)
        Me.LabelSelectWaleSegmentEN.TabIndex = 1
        Me.LabelSelectWaleSegmentEN.Text = "Select Wale Segment"
        Me.LabelSelectWaleSegmentEN.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'RB_UseWale2
        '
        Me.RB_UseWale2.Id = "3788088b-e79d-4ddd-9676-3d3a63b6ffb9"
        Me.RB_UseWale2.Location = New System.Drawing.Point(12, 14)
        Me.RB_UseWale2.Name = "RB_UseWale2"
        Me.RB_UseWale2.Size = New System.Drawing.Size(135, 23)
        Me.RB_UseWale2.TabIndex = 0
        Me.RB_UseWale2.Text = "Use Wale Segment Node"
        '
        'GRB_1
        '
        Me.GRB_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.GRB_1.Controls.Add(Me.CBX_GNode1)
        Me.GRB_1.Controls.Add(Me.RB_GenNode1)
        Me.GRB_1.Controls.Add(Me.TXT_Coff1)
        Me.GRB_1.Controls.Add(Me.LabelOffsetAlongWale)
        Me.GRB_1.Controls.Add(Me.CBX_WS1_N)
        Me.GRB_1.Controls.Add(Me.LabelSelectWaleNode)
        Me.GRB_1.Controls.Add(Me.CBX_WS1)
        Me.GRB_1.Controls.Add(Me.LabelSelectWaleSegment)
        Me.GRB_1.Controls.Add(Me.RB_UseWale1)
        Me.GRB_1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_1.Location = New System.Drawing.Point(113, 87)
        Me.GRB_1.Name = "GRB_1"
        Me.GRB_1.Size = New System.Drawing.Size(288, 133)
        Me.GRB_1.TabIndex = 12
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
        Me.CBX_GNode1.Id = "2989e0ef-f33c-4d84-b220-28bdf296b77b"
        Me.CBX_GNode1.LabelText = ""
        Me.CBX_GNode1.Location = New System.Drawing.Point(147, 107)
        Me.CBX_GNode1.Name = "CBX_GNode1"
        Me.CBX_GNode1.Size = New System.Drawing.Size(137, 21)
        Me.CBX_GNode1.Sorted = False
        Me.CBX_GNode1.TabIndex = 13
        Me.CBX_GNode1.TextEditorWidth = 118
        '
        'RB_GenNode1
        '
        Me.RB_GenNode1.Id = "e4a3c6e7-ac53-43a5-a705-dc31695be7ba"
        Me.RB_GenNode1.Location = New System.Drawing.Point(12, 107)
        Me.RB_GenNode1.Name = "RB_GenNode1"
        Me.RB_GenNode1.Size = New System.Drawing.Size(130, 23)
        Me.RB_GenNode1.TabIndex = 17
        Me.RB_GenNode1.Text = "Use General Node"
        '
        'TXT_Coff1
        '
        Me.TXT_Coff1.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Coff1.Id = "a1c7efdf-64a5-4389-9789-eae95dbade65"
        Me.TXT_Coff1.LabelText = ""
        Me.TXT_Coff1.Location = New System.Drawing.Point(147, 84)
        Me.TXT_Coff1.Name = "TXT_Coff1"
        Me.TXT_Coff1.Size = New System.Drawing.Size(76, 21)
        Me.TXT_Coff1.TabIndex = 13
        Me.TXT_Coff1.TextEditorWidth = 70
        '
        'LabelOffsetAlongWale
        '
        Me.LabelOffsetAlongWale.Location = New System.Drawing.Point(27, 87)
        Me.LabelOffsetAlongWale.Name = "LabelOffsetAlongWale"
        Me.LabelOffsetAlongWale.Size = New System.Drawing.Size(115, 23)
        Me.LabelOffsetAlongWale.TabIndex = 16
        Me.LabelOffsetAlongWale.Text = "Offset along wale"
        Me.LabelOffsetAlongWale.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'CBX_WS1_N
        '
        Me.CBX_WS1_N.BackColor = System.Drawing.SystemColors.Window
        Me.CBX_WS1_N.DrawMode = System.Windows.Forms.DrawMode.Normal
        Me.CBX_WS1_N.DroppedDown = False
        Me.CBX_WS1_N.FormatInfo = Nothing
        Me.CBX_WS1_N.FormatString = ""
        Me.CBX_WS1_N.FormattingEnabled = False
        Me.CBX_WS1_N.Id = "e4dfb065-06a9-4190-a598-72429e18eafc"
        Me.CBX_WS1_N.LabelText = ""
        Me.CBX_WS1_N.Location = New System.Drawing.Point(147, 61)
        Me.CBX_WS1_N.Name = "CBX_WS1_N"
        Me.CBX_WS1_N.Size = New System.Drawing.Size(137, 21)
        Me.CBX_WS1_N.Sorted = False
        Me.CBX_WS1_N.TabIndex = 15
        Me.CBX_WS1_N.TextEditorWidth = 118
        '
        'LabelSelectWaleNode
        '
        Me.LabelSelectWaleNode.Location = New System.Drawing.Point(30, 64)
        Me.LabelSelectWaleNode.Name = "LabelSelectWaleNode"
        Me.LabelSelectWaleNode.Size = New System.Drawing.Size(112, 23)
        Me.LabelSelectWaleNode.TabIndex = 14
        Me.LabelSelectWaleNode.Text = "Select Wale Node"
        Me.LabelSelectWaleNode.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'CBX_WS1
        '
        Me.CBX_WS1.BackColor = System.Drawing.SystemColors.Window
        Me.CBX_WS1.DrawMode = System.Windows.Forms.DrawMode.Normal
        Me.CBX_WS1.DroppedDown = False
        Me.CBX_WS1.FormatInfo = Nothing
        Me.CBX_WS1.FormatString = ""
        Me.CBX_WS1.FormattingEnabled = False
        Me.CBX_WS1.Id = "fca1c7e1-c03b-41dd-9f6c-8f2c6e132314"
        Me.CBX_WS1.LabelText = ""
        Me.CBX_WS1.Location = New System.Drawing.Point(147, 38)
        Me.CBX_WS1.Name = "CBX_WS1"
        Me.CBX_WS1.Size = New System.Drawing.Size(137, 21)
        Me.CBX_WS1.Sorted = False
        Me.CBX_WS1.TabIndex = 13
        Me.CBX_WS1.TextEditorWidth = 118
        '
        'LabelSelectWaleSegment
        '
        Me.LabelSelectWaleSegment.Location = New System.Drawing.Point(19, 41)
        Me.LabelSelectWaleSegment.Name = "LabelSelectWaleSegment"
        Me.LabelSelectWaleSegment.Size = New System.Drawing.Size(123, 23)
        Me.LabelSelectWaleSegment.TabIndex = 1
        Me.LabelSelectWaleSegment.Text = "Select Wale Segment"
        Me.LabelSelectWaleSegment.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'RB_UseWale1
        '
        Me.RB_UseWale1.Id = "b9858c19-319e-49c0-b24b-f1a3295a8427"
        Me.RB_UseWale1.Location = New System.Drawing.Point(12, 17)
        Me.RB_UseWale1.Name = "RB_UseWale1"
        Me.RB_UseWale1.Size = New System.Drawing.Size(155, 23)
        Me.RB_UseWale1.TabIndex = 0
        Me.RB_UseWale1.Text = "Use Wale Segment Node"
        '
        'GBR_0
        '
        Me.GBR_0.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.GBR_0.Controls.Add(Me.CBX_SEC)
        Me.GBR_0.Controls.Add(Me.LabelSelectStrutSection)
        Me.GBR_0.Controls.Add(Me.TXT_Name)
        Me.GBR_0.Controls.Add(Me.LabelName)
        Me.GBR_0.Controls.Add(Me.CHK_IsConc)
        Me.GBR_0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GBR_0.Location = New System.Drawing.Point(113, 3)
        Me.GBR_0.Name = "GBR_0"
        Me.GBR_0.Size = New System.Drawing.Size(288, 79)
        Me.GBR_0.TabIndex = 11
        Me.GBR_0.TabStop = False
        '
        'CBX_SEC
        '
        Me.CBX_SEC.BackColor = System.Drawing.SystemColors.Window
        Me.CBX_SEC.DrawMode = System.Windows.Forms.DrawMode.Normal
        Me.CBX_SEC.DroppedDown = False
        Me.CBX_SEC.FormatInfo = Nothing
        Me.CBX_SEC.FormatString = ""
        Me.CBX_SEC.FormattingEnabled = False
        Me.CBX_SEC.Id = "bfa6da68-d2ef-4dda-a4b1-3e19cd47e812"
        Me.CBX_SEC.LabelText = ""
        Me.CBX_SEC.Location = New System.Drawing.Point(147, 38)
        Me.CBX_SEC.Name = "CBX_SEC"
        Me.CBX_SEC.Size = New System.Drawing.Size(137, 21)
        Me.CBX_SEC.Sorted = False
        Me.CBX_SEC.TabIndex = 12
        Me.CBX_SEC.TextEditorWidth = 118
        '
        'LabelSelectStrutSection
        '
        Me.LabelSelectStrutSection.Location = New System.Drawing.Point(24, 40)
        Me.LabelSelectStrutSection.Name = "LabelSelectStrutSection"
        Me.LabelSelectStrutSection.Size = New System.Drawing.Size(115, 23)
        Me.LabelSelectStrutSection.TabIndex = 13
        Me.LabelSelectStrutSection.Text = "Select Strut Section"
        Me.LabelSelectStrutSection.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'TXT_Name
        '
        Me.TXT_Name.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Name.Id = "b5382ea4-1ef1-4ba3-9a27-7bcde06d1499"
        Me.TXT_Name.LabelText = ""
        Me.TXT_Name.Location = New System.Drawing.Point(48, 13)
        Me.TXT_Name.Name = "TXT_Name"
        Me.TXT_Name.Size = New System.Drawing.Size(236, 21)
        Me.TXT_Name.TabIndex = 12
        Me.TXT_Name.TextEditorWidth = 230
        '
        'LabelName
        '
        Me.LabelName.AutoSize = True
        Me.LabelName.Location = New System.Drawing.Point(6, 16)
        Me.LabelName.Name = "LabelName"
        Me.LabelName.Size = New System.Drawing.Size(35, 13)
        Me.LabelName.TabIndex = 0
        Me.LabelName.Text = "Name"
        '
        'CHK_IsConc
        '
        Me.CHK_IsConc.Id = "411c4ae0-e737-42ee-a11d-27d288b6da58"
        Me.CHK_IsConc.Location = New System.Drawing.Point(38, 58)
        Me.CHK_IsConc.Name = "CHK_IsConc"
        Me.CHK_IsConc.Size = New System.Drawing.Size(237, 23)
        Me.CHK_IsConc.TabIndex = 14
        Me.CHK_IsConc.Text = "Use Concrete Section (from slabs)"
        '
        'FormFrameSkinner1
        '
        Me.FormFrameSkinner1.Form = Me
        '
        'FRM_3DStruts
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(529, 497)
        Me.Controls.Add(Me.Panel1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_3DStruts"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "3D Struts and Rakers"
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGR_ACT, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.GRB_Act.ResumeLayout(False)
        Me.GRB_5.ResumeLayout(False)
        Me.GRB_5.PerformLayout()
        Me.GRB_Mult.ResumeLayout(False)
        Me.GRB_Mult.PerformLayout()
        Me.GRB_2.ResumeLayout(False)
        Me.GRB_1.ResumeLayout(False)
        Me.GBR_0.ResumeLayout(False)
        Me.GBR_0.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LST_Struts As System.Windows.Forms.ListBox
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents DGR_ACT As System.Windows.Forms.DataGridView
    Friend WithEvents COL_ACT As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Panel1 As Elegant.Ui.Panel
    Friend WithEvents GBR_0 As System.Windows.Forms.GroupBox
    Friend WithEvents CHK_IsConc As Elegant.Ui.CheckBox
    Friend WithEvents CBX_SEC As Elegant.Ui.ComboBox
    Friend WithEvents LabelSelectStrutSection As System.Windows.Forms.Label
    Friend WithEvents TXT_Name As Elegant.Ui.TextBox
    Friend WithEvents LabelName As System.Windows.Forms.Label
    Friend WithEvents GRB_1 As System.Windows.Forms.GroupBox
    Friend WithEvents LabelSelectWaleNode As System.Windows.Forms.Label
    Friend WithEvents CBX_WS1 As Elegant.Ui.ComboBox
    Friend WithEvents LabelSelectWaleSegment As System.Windows.Forms.Label
    Friend WithEvents RB_UseWale1 As Elegant.Ui.RadioButton
    Friend WithEvents CBX_GNode1 As Elegant.Ui.ComboBox
    Friend WithEvents RB_GenNode1 As Elegant.Ui.RadioButton
    Friend WithEvents TXT_Coff1 As Elegant.Ui.TextBox
    Friend WithEvents LabelOffsetAlongWale As System.Windows.Forms.Label
    Friend WithEvents CBX_WS1_N As Elegant.Ui.ComboBox
    Friend WithEvents GRB_2 As System.Windows.Forms.GroupBox
    Friend WithEvents CBX_WS2_N As Elegant.Ui.ComboBox
    Friend WithEvents LabelSelectWaleNodeEN As System.Windows.Forms.Label
    Friend WithEvents CBX_WS2 As Elegant.Ui.ComboBox
    Friend WithEvents LabelSelectWaleSegmentEN As System.Windows.Forms.Label
    Friend WithEvents RB_UseWale2 As Elegant.Ui.RadioButton
    Friend WithEvents CBX_GNode2 As Elegant.Ui.ComboBox
    Friend WithEvents RB_GenNode2 As Elegant.Ui.RadioButton
    Friend WithEvents TXT_Coff2 As Elegant.Ui.TextBox
    Friend WithEvents LabelOffsetAlongWaleEN As System.Windows.Forms.Label
    Friend WithEvents GRB_Mult As System.Windows.Forms.GroupBox
    Friend WithEvents TXT_S As Elegant.Ui.TextBox
    Friend WithEvents LabelSpacing As System.Windows.Forms.Label
    Friend WithEvents CHK_GenMult As Elegant.Ui.CheckBox
    Friend WithEvents GRB_5 As System.Windows.Forms.GroupBox
    Friend WithEvents LabelAngleXY As System.Windows.Forms.Label
    Friend WithEvents LabelDegrees1 As System.Windows.Forms.Label
    Friend WithEvents TXT_AngleZ As Elegant.Ui.TextBox
    Friend WithEvents CHK_IsRaker As Elegant.Ui.CheckBox
    Friend WithEvents LabelL As System.Windows.Forms.Label
    Friend WithEvents CHK_UserL As Elegant.Ui.CheckBox
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents TXT_AngleXY As Elegant.Ui.TextBox
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents TXT_Luser As Elegant.Ui.TextBox
    Friend WithEvents BTNCancel As Elegant.Ui.Button
    Friend WithEvents BTNOk As Elegant.Ui.Button
    Friend WithEvents BTNdelete As Elegant.Ui.Button
    Friend WithEvents BTNNew As Elegant.Ui.Button
    Friend WithEvents GRB_Act As System.Windows.Forms.GroupBox
    Friend WithEvents CHK_userAct As Elegant.Ui.CheckBox
    Friend WithEvents FormFrameSkinner1 As Elegant.Ui.FormFrameSkinner
End Class
