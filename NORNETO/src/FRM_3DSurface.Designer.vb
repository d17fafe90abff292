<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_3DSurface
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
        Me.LST = New System.Windows.Forms.ListBox()
        Me.GRB_1 = New System.Windows.Forms.GroupBox()
        Me.CBX_WP_Index = New System.Windows.Forms.ComboBox()
        Me.CHK_UseWallOffset = New System.Windows.Forms.CheckBox()
        Me.TXT_Zper = New System.Windows.Forms.TextBox()
        Me.CHK_Zper = New System.Windows.Forms.CheckBox()
        Me.TXT_Z = New System.Windows.Forms.TextBox()
        Me.CHK_Zall = New System.Windows.Forms.CheckBox()
        Me.BTNColor = New System.Windows.Forms.Button()
        Me.CHK_IsExc = New System.Windows.Forms.CheckBox()
        Me.CHK_IsNatural = New System.Windows.Forms.CheckBox()
        Me.CBX_Perimeter = New System.Windows.Forms.ComboBox()
        Me.CHK_UsePerimeter = New System.Windows.Forms.CheckBox()
        Me.GRB_Nodes = New System.Windows.Forms.GroupBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.Label12 = New System.Windows.Forms.Label()
        Me.TXT_Zvar = New System.Windows.Forms.TextBox()
        Me.TXT_Zfix = New System.Windows.Forms.TextBox()
        Me.CHK_Zvar = New System.Windows.Forms.CheckBox()
        Me.CHK_ForceZfix = New System.Windows.Forms.CheckBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.DGR2 = New System.Windows.Forms.DataGridView()
        Me.COL_Nvar = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.DGR = New System.Windows.Forms.DataGridView()
        Me.Col_N1 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.TXT_Name = New System.Windows.Forms.TextBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.GRB_Act = New System.Windows.Forms.GroupBox()
        Me.DGR_ACT = New System.Windows.Forms.DataGridView()
        Me.COL_ACT = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Zuser = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.CHK_UserZ = New System.Windows.Forms.CheckBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.FormFrameSkinner1 = New Elegant.Ui.FormFrameSkinner()
        Me.RBTN_New1 = New Elegant.Ui.Button()
        Me.BTNDelete = New Elegant.Ui.Button()
        Me.BTNCancel = New Elegant.Ui.Button()
        Me.BTNOk = New Elegant.Ui.Button()
        Me.GRB_1.SuspendLayout()
        Me.GRB_Nodes.SuspendLayout()
        CType(Me.DGR2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGR, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GRB_Act.SuspendLayout()
        CType(Me.DGR_ACT, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LST
        '
        Me.LST.Enabled = False
        Me.LST.FormattingEnabled = True
        Me.LST.Location = New System.Drawing.Point(1, 17)
        Me.LST.Name = "LST"
        Me.LST.Size = New System.Drawing.Size(99, 264)
        Me.LST.TabIndex = 37
        '
        'GRB_1
        '
        Me.GRB_1.Controls.Add(Me.CBX_WP_Index)
        Me.GRB_1.Controls.Add(Me.CHK_UseWallOffset)
        Me.GRB_1.Controls.Add(Me.TXT_Zper)
        Me.GRB_1.Controls.Add(Me.CHK_Zper)
        Me.GRB_1.Controls.Add(Me.TXT_Z)
        Me.GRB_1.Controls.Add(Me.CHK_Zall)
        Me.GRB_1.Controls.Add(Me.BTNColor)
        Me.GRB_1.Controls.Add(Me.CHK_IsExc)
        Me.GRB_1.Controls.Add(Me.CHK_IsNatural)
        Me.GRB_1.Controls.Add(Me.CBX_Perimeter)
        Me.GRB_1.Controls.Add(Me.CHK_UsePerimeter)
        Me.GRB_1.Controls.Add(Me.GRB_Nodes)
        Me.GRB_1.Controls.Add(Me.TXT_Name)
        Me.GRB_1.Controls.Add(Me.Label9)
        Me.GRB_1.Enabled = False
        Me.GRB_1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_1.Location = New System.Drawing.Point(104, 5)
        Me.GRB_1.Name = "GRB_1"
        Me.GRB_1.Size = New System.Drawing.Size(345, 355)
        Me.GRB_1.TabIndex = 39
        Me.GRB_1.TabStop = False
        Me.GRB_1.Text = "Surface Data"
        '
        'CBX_WP_Index
        '
        Me.CBX_WP_Index.Enabled = False
        Me.CBX_WP_Index.FormattingEnabled = True
        Me.CBX_WP_Index.Location = New System.Drawing.Point(199, 88)
        Me.CBX_WP_Index.Name = "CBX_WP_Index"
        Me.CBX_WP_Index.Size = New System.Drawing.Size(137, 21)
        Me.CBX_WP_Index.TabIndex = 61
        '
        'CHK_UseWallOffset
        '
        Me.CHK_UseWallOffset.AutoSize = True
        Me.CHK_UseWallOffset.Location = New System.Drawing.Point(53, 91)
        Me.CHK_UseWallOffset.Name = "CHK_UseWallOffset"
        Me.CHK_UseWallOffset.Size = New System.Drawing.Size(141, 17)
        Me.CHK_UseWallOffset.TabIndex = 60
        Me.CHK_UseWallOffset.Text = "Use wall perimeter offset"
        Me.CHK_UseWallOffset.UseVisualStyleBackColor = True
        '
        'TXT_Zper
        '
        Me.TXT_Zper.Location = New System.Drawing.Point(199, 112)
        Me.TXT_Zper.Name = "TXT_Zper"
        Me.TXT_Zper.Size = New System.Drawing.Size(64, 20)
        Me.TXT_Zper.TabIndex = 59
        Me.TXT_Zper.Text = "0"
        '
        'CHK_Zper
        '
        Me.CHK_Zper.Location = New System.Drawing.Point(11, 115)
        Me.CHK_Zper.Name = "CHK_Zper"
        Me.CHK_Zper.Size = New System.Drawing.Size(184, 17)
        Me.CHK_Zper.TabIndex = 58
        Me.CHK_Zper.Text = "User Z for Perimeter Var NODES"
        Me.CHK_Zper.UseVisualStyleBackColor = True
        '
        'TXT_Z
        '
        Me.TXT_Z.Location = New System.Drawing.Point(199, 133)
        Me.TXT_Z.Name = "TXT_Z"
        Me.TXT_Z.Size = New System.Drawing.Size(64, 20)
        Me.TXT_Z.TabIndex = 57
        Me.TXT_Z.Text = "0"
        '
        'CHK_Zall
        '
        Me.CHK_Zall.AutoSize = True
        Me.CHK_Zall.Location = New System.Drawing.Point(11, 136)
        Me.CHK_Zall.Name = "CHK_Zall"
        Me.CHK_Zall.Size = New System.Drawing.Size(127, 17)
        Me.CHK_Zall.TabIndex = 56
        Me.CHK_Zall.Text = "User Z for all NODES"
        Me.CHK_Zall.UseVisualStyleBackColor = True
        '
        'BTNColor
        '
        Me.BTNColor.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BTNColor.Location = New System.Drawing.Point(262, 38)
        Me.BTNColor.Name = "BTNColor"
        Me.BTNColor.Size = New System.Drawing.Size(73, 24)
        Me.BTNColor.TabIndex = 30
        Me.BTNColor.Text = "Color"
        Me.BTNColor.UseVisualStyleBackColor = False
        '
        'CHK_IsExc
        '
        Me.CHK_IsExc.AutoSize = True
        Me.CHK_IsExc.Location = New System.Drawing.Point(124, 42)
        Me.CHK_IsExc.Name = "CHK_IsExc"
        Me.CHK_IsExc.Size = New System.Drawing.Size(130, 17)
        Me.CHK_IsExc.TabIndex = 29
        Me.CHK_IsExc.Text = "Is Excavation Surface"
        Me.CHK_IsExc.UseVisualStyleBackColor = True
        '
        'CHK_IsNatural
        '
        Me.CHK_IsNatural.AutoSize = True
        Me.CHK_IsNatural.Location = New System.Drawing.Point(11, 42)
        Me.CHK_IsNatural.Name = "CHK_IsNatural"
        Me.CHK_IsNatural.Size = New System.Drawing.Size(107, 17)
        Me.CHK_IsNatural.TabIndex = 28
        Me.CHK_IsNatural.Text = "Is natural surface"
        Me.CHK_IsNatural.UseVisualStyleBackColor = True
        '
        'CBX_Perimeter
        '
        Me.CBX_Perimeter.FormattingEnabled = True
        Me.CBX_Perimeter.Location = New System.Drawing.Point(199, 63)
        Me.CBX_Perimeter.Name = "CBX_Perimeter"
        Me.CBX_Perimeter.Size = New System.Drawing.Size(137, 21)
        Me.CBX_Perimeter.TabIndex = 27
        '
        'CHK_UsePerimeter
        '
        Me.CHK_UsePerimeter.AutoSize = True
        Me.CHK_UsePerimeter.Location = New System.Drawing.Point(11, 65)
        Me.CHK_UsePerimeter.Name = "CHK_UsePerimeter"
        Me.CHK_UsePerimeter.Size = New System.Drawing.Size(184, 17)
        Me.CHK_UsePerimeter.TabIndex = 26
        Me.CHK_UsePerimeter.Text = "Include a Perimeter in the surface"
        Me.CHK_UsePerimeter.UseVisualStyleBackColor = True
        '
        'GRB_Nodes
        '
        Me.GRB_Nodes.Controls.Add(Me.Label4)
        Me.GRB_Nodes.Controls.Add(Me.Label12)
        Me.GRB_Nodes.Controls.Add(Me.TXT_Zvar)
        Me.GRB_Nodes.Controls.Add(Me.TXT_Zfix)
        Me.GRB_Nodes.Controls.Add(Me.CHK_Zvar)
        Me.GRB_Nodes.Controls.Add(Me.CHK_ForceZfix)
        Me.GRB_Nodes.Controls.Add(Me.Label3)
        Me.GRB_Nodes.Controls.Add(Me.Label2)
        Me.GRB_Nodes.Controls.Add(Me.DGR2)
        Me.GRB_Nodes.Controls.Add(Me.DGR)
        Me.GRB_Nodes.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Nodes.Location = New System.Drawing.Point(6, 155)
        Me.GRB_Nodes.Name = "GRB_Nodes"
        Me.GRB_Nodes.Size = New System.Drawing.Size(333, 194)
        Me.GRB_Nodes.TabIndex = 25
        Me.GRB_Nodes.TabStop = False
        Me.GRB_Nodes.Text = "Interior Nodes"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(220, 171)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(39, 13)
        Me.Label4.TabIndex = 56
        Me.Label4.Text = "User Z"
        '
        'Label12
        '
        Me.Label12.AutoSize = True
        Me.Label12.Location = New System.Drawing.Point(38, 171)
        Me.Label12.Name = "Label12"
        Me.Label12.Size = New System.Drawing.Size(39, 13)
        Me.Label12.TabIndex = 55
        Me.Label12.Text = "User Z"
        '
        'TXT_Zvar
        '
        Me.TXT_Zvar.Location = New System.Drawing.Point(263, 170)
        Me.TXT_Zvar.Name = "TXT_Zvar"
        Me.TXT_Zvar.Size = New System.Drawing.Size(64, 20)
        Me.TXT_Zvar.TabIndex = 54
        Me.TXT_Zvar.Text = "0"
        '
        'TXT_Zfix
        '
        Me.TXT_Zfix.Location = New System.Drawing.Point(81, 169)
        Me.TXT_Zfix.Name = "TXT_Zfix"
        Me.TXT_Zfix.Size = New System.Drawing.Size(64, 20)
        Me.TXT_Zfix.TabIndex = 53
        Me.TXT_Zfix.Text = "0"
        '
        'CHK_Zvar
        '
        Me.CHK_Zvar.AutoSize = True
        Me.CHK_Zvar.Location = New System.Drawing.Point(191, 153)
        Me.CHK_Zvar.Name = "CHK_Zvar"
        Me.CHK_Zvar.Size = New System.Drawing.Size(129, 17)
        Me.CHK_Zvar.TabIndex = 52
        Me.CHK_Zvar.Text = "User Z for Var. Nodes"
        Me.CHK_Zvar.UseVisualStyleBackColor = True
        '
        'CHK_ForceZfix
        '
        Me.CHK_ForceZfix.AutoSize = True
        Me.CHK_ForceZfix.Location = New System.Drawing.Point(8, 152)
        Me.CHK_ForceZfix.Name = "CHK_ForceZfix"
        Me.CHK_ForceZfix.Size = New System.Drawing.Size(135, 17)
        Me.CHK_ForceZfix.TabIndex = 51
        Me.CHK_ForceZfix.Text = "User Z for Fixed Nodes"
        Me.CHK_ForceZfix.UseVisualStyleBackColor = True
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(185, 8)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(142, 18)
        Me.Label3.TabIndex = 50
        Me.Label3.Text = "Variable Z Nodes"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(47, 14)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(72, 11)
        Me.Label2.TabIndex = 49
        Me.Label2.Text = "Fixed Nodes"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'DGR2
        '
        Me.DGR2.AllowUserToResizeColumns = False
        Me.DGR2.AllowUserToResizeRows = False
        Me.DGR2.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DGR2.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGR2.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_Nvar})
        Me.DGR2.Location = New System.Drawing.Point(188, 28)
        Me.DGR2.Name = "DGR2"
        Me.DGR2.Size = New System.Drawing.Size(140, 123)
        Me.DGR2.TabIndex = 48
        '
        'COL_Nvar
        '
        Me.COL_Nvar.HeaderText = "Node"
        Me.COL_Nvar.Name = "COL_Nvar"
        Me.COL_Nvar.Width = 90
        '
        'DGR
        '
        Me.DGR.AllowUserToResizeColumns = False
        Me.DGR.AllowUserToResizeRows = False
        Me.DGR.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DGR.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGR.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_N1})
        Me.DGR.Location = New System.Drawing.Point(6, 27)
        Me.DGR.Name = "DGR"
        Me.DGR.Size = New System.Drawing.Size(140, 124)
        Me.DGR.TabIndex = 47
        '
        'Col_N1
        '
        Me.Col_N1.HeaderText = "Node"
        Me.Col_N1.Name = "Col_N1"
        Me.Col_N1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Col_N1.ToolTipText = "Perimeter Node"
        Me.Col_N1.Width = 90
        '
        'TXT_Name
        '
        Me.TXT_Name.Location = New System.Drawing.Point(46, 16)
        Me.TXT_Name.Name = "TXT_Name"
        Me.TXT_Name.Size = New System.Drawing.Size(289, 20)
        Me.TXT_Name.TabIndex = 23
        '
        'Label9
        '
        Me.Label9.AutoSize = True
        Me.Label9.Location = New System.Drawing.Point(8, 19)
        Me.Label9.Name = "Label9"
        Me.Label9.Size = New System.Drawing.Size(35, 13)
        Me.Label9.TabIndex = 24
        Me.Label9.Text = "Name"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(4, 3)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(66, 13)
        Me.Label1.TabIndex = 38
        Me.Label1.Text = "3D Surfaces"
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'GRB_Act
        '
        Me.GRB_Act.Controls.Add(Me.DGR_ACT)
        Me.GRB_Act.Controls.Add(Me.CHK_UserZ)
        Me.GRB_Act.Enabled = False
        Me.GRB_Act.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Act.Location = New System.Drawing.Point(451, 0)
        Me.GRB_Act.Name = "GRB_Act"
        Me.GRB_Act.Size = New System.Drawing.Size(196, 360)
        Me.GRB_Act.TabIndex = 44
        Me.GRB_Act.TabStop = False
        Me.GRB_Act.Text = "Activate and Elevations"
        '
        'DGR_ACT
        '
        Me.DGR_ACT.AllowUserToResizeColumns = False
        Me.DGR_ACT.AllowUserToResizeRows = False
        Me.DGR_ACT.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DGR_ACT.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGR_ACT.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_ACT, Me.Zuser})
        Me.DGR_ACT.Location = New System.Drawing.Point(6, 47)
        Me.DGR_ACT.Name = "DGR_ACT"
        Me.DGR_ACT.Size = New System.Drawing.Size(184, 305)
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
        'Zuser
        '
        Me.Zuser.HeaderText = "Zuser"
        Me.Zuser.Name = "Zuser"
        Me.Zuser.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Zuser.Width = 60
        '
        'CHK_UserZ
        '
        Me.CHK_UserZ.Location = New System.Drawing.Point(6, 12)
        Me.CHK_UserZ.Name = "CHK_UserZ"
        Me.CHK_UserZ.Size = New System.Drawing.Size(179, 38)
        Me.CHK_UserZ.TabIndex = 60
        Me.CHK_UserZ.Text = "Use Zuser on perimeter fixed nodes for each stage"
        Me.CHK_UserZ.UseVisualStyleBackColor = True
        '
        'FormFrameSkinner1
        '
        Me.FormFrameSkinner1.Form = Me
        '
        'RBTN_New1
        '
        Me.RBTN_New1.Id = "700d885a-4d89-46fc-956e-dc9081d0eccc"
        Me.RBTN_New1.Location = New System.Drawing.Point(1, 292)
        Me.RBTN_New1.Name = "RBTN_New1"
        Me.RBTN_New1.Size = New System.Drawing.Size(99, 32)
        Me.RBTN_New1.TabIndex = 46
        Me.RBTN_New1.Text = "Add New 3D Surface"
        '
        'BTNDelete
        '
        Me.BTNDelete.Id = "00f045a0-4f36-4268-b745-6de39d1464d7"
        Me.BTNDelete.Location = New System.Drawing.Point(2, 328)
        Me.BTNDelete.Name = "BTNDelete"
        Me.BTNDelete.Size = New System.Drawing.Size(98, 32)
        Me.BTNDelete.TabIndex = 47
        Me.BTNDelete.Text = "Delete Selected 3D Surface"
        '
        'BTNCancel
        '
        Me.BTNCancel.Id = "4260d5dc-6a8f-4cb2-bf59-d5895500cd3c"
        Me.BTNCancel.Location = New System.Drawing.Point(564, 363)
        Me.BTNCancel.Name = "BTNCancel"
        Me.BTNCancel.Size = New System.Drawing.Size(75, 23)
        Me.BTNCancel.TabIndex = 49
        Me.BTNCancel.Text = "Cancel"
        '
        'BTNOk
        '
        Me.BTNOk.Id = "d0fa9c24-6eac-48df-8550-8af498f8b22d"
        Me.BTNOk.Location = New System.Drawing.Point(484, 363)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(75, 23)
        Me.BTNOk.TabIndex = 48
        Me.BTNOk.Text = "OK"
        '
        'FRM_3DSurface
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(651, 390)
        Me.Controls.Add(Me.BTNCancel)
        Me.Controls.Add(Me.BTNOk)
        Me.Controls.Add(Me.RBTN_New1)
        Me.Controls.Add(Me.BTNDelete)
        Me.Controls.Add(Me.GRB_Act)
        Me.Controls.Add(Me.LST)
        Me.Controls.Add(Me.GRB_1)
        Me.Controls.Add(Me.Label1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_3DSurface"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "3D Surfaces"
        Me.GRB_1.ResumeLayout(False)
        Me.GRB_1.PerformLayout()
        Me.GRB_Nodes.ResumeLayout(False)
        Me.GRB_Nodes.PerformLayout()
        CType(Me.DGR2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGR, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GRB_Act.ResumeLayout(False)
        CType(Me.DGR_ACT, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LST As System.Windows.Forms.ListBox
    Friend WithEvents GRB_1 As System.Windows.Forms.GroupBox
    Friend WithEvents TXT_Name As System.Windows.Forms.TextBox
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GRB_Nodes As System.Windows.Forms.GroupBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents DGR2 As System.Windows.Forms.DataGridView
    Friend WithEvents DGR As System.Windows.Forms.DataGridView
    Friend WithEvents Col_N1 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents CHK_Zvar As System.Windows.Forms.CheckBox
    Friend WithEvents CHK_ForceZfix As System.Windows.Forms.CheckBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents TXT_Zvar As System.Windows.Forms.TextBox
    Friend WithEvents TXT_Zfix As System.Windows.Forms.TextBox
    Friend WithEvents CHK_UsePerimeter As System.Windows.Forms.CheckBox
    Friend WithEvents CBX_Perimeter As System.Windows.Forms.ComboBox
    Friend WithEvents CHK_IsNatural As System.Windows.Forms.CheckBox
    Friend WithEvents CHK_IsExc As System.Windows.Forms.CheckBox
    Friend WithEvents BTNColor As System.Windows.Forms.Button
    Friend WithEvents TXT_Z As System.Windows.Forms.TextBox
    Friend WithEvents CHK_Zall As System.Windows.Forms.CheckBox
    Friend WithEvents TXT_Zper As System.Windows.Forms.TextBox
    Friend WithEvents CHK_Zper As System.Windows.Forms.CheckBox
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents GRB_Act As System.Windows.Forms.GroupBox
    Friend WithEvents DGR_ACT As System.Windows.Forms.DataGridView
    Friend WithEvents COL_Nvar As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents COL_ACT As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Zuser As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents CHK_UserZ As System.Windows.Forms.CheckBox
    Friend WithEvents CBX_WP_Index As System.Windows.Forms.ComboBox
    Friend WithEvents CHK_UseWallOffset As System.Windows.Forms.CheckBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents FormFrameSkinner1 As Elegant.Ui.FormFrameSkinner
    Friend WithEvents RBTN_New1 As Elegant.Ui.Button
    Friend WithEvents BTNDelete As Elegant.Ui.Button
    Friend WithEvents BTNCancel As Elegant.Ui.Button
    Friend WithEvents BTNOk As Elegant.Ui.Button
End Class
