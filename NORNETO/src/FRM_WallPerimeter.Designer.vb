<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_WallPerimeter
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
        Me.LST_WP = New System.Windows.Forms.ListBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.CBX_PerONLY = New System.Windows.Forms.ComboBox()
        Me.CHK_UsePerOnly = New System.Windows.Forms.CheckBox()
        Me.CBX_WI = New System.Windows.Forms.ComboBox()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.CBX_DS = New System.Windows.Forms.ComboBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TXT_Name = New System.Windows.Forms.TextBox()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.DGR = New System.Windows.Forms.DataGridView()
        Me.Col1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_N1 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Col_N2 = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Col_TOE = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Col_L1 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_L2 = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BTNdelete = New System.Windows.Forms.Button()
        Me.BTNNew = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.BTNCancel = New System.Windows.Forms.Button()
        Me.BTNOk = New System.Windows.Forms.Button()
        Me.GRB_Act = New System.Windows.Forms.GroupBox()
        Me.CHK_userAct = New System.Windows.Forms.CheckBox()
        Me.DGR_ACT = New System.Windows.Forms.DataGridView()
        Me.COL_ACT = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.BTN_FromPerimeter = New System.Windows.Forms.Button()
        Me.CBX_PER = New System.Windows.Forms.ComboBox()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.FormFrameSkinner1 = New Elegant.Ui.FormFrameSkinner()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        CType(Me.DGR, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GRB_Act.SuspendLayout()
        CType(Me.DGR_ACT, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LST_WP
        '
        Me.LST_WP.FormattingEnabled = True
        Me.LST_WP.Location = New System.Drawing.Point(5, 30)
        Me.LST_WP.Name = "LST_WP"
        Me.LST_WP.Size = New System.Drawing.Size(105, 238)
        Me.LST_WP.TabIndex = 0
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.CBX_PerONLY)
        Me.GroupBox1.Controls.Add(Me.CHK_UsePerOnly)
        Me.GroupBox1.Controls.Add(Me.CBX_WI)
        Me.GroupBox1.Controls.Add(Me.Label4)
        Me.GroupBox1.Controls.Add(Me.CBX_DS)
        Me.GroupBox1.Controls.Add(Me.Label3)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.TXT_Name)
        Me.GroupBox1.Controls.Add(Me.GroupBox2)
        Me.GroupBox1.Controls.Add(Me.BTNdelete)
        Me.GroupBox1.Controls.Add(Me.BTNNew)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.LST_WP)
        Me.GroupBox1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GroupBox1.Location = New System.Drawing.Point(1, -4)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(592, 308)
        Me.GroupBox1.TabIndex = 1
        Me.GroupBox1.TabStop = False
        '
        'CBX_PerONLY
        '
        Me.CBX_PerONLY.Enabled = False
        Me.CBX_PerONLY.FormattingEnabled = True
        Me.CBX_PerONLY.Location = New System.Drawing.Point(447, 69)
        Me.CBX_PerONLY.Name = "CBX_PerONLY"
        Me.CBX_PerONLY.Size = New System.Drawing.Size(133, 21)
        Me.CBX_PerONLY.TabIndex = 20
        '
        'CHK_UsePerOnly
        '
        Me.CHK_UsePerOnly.AutoSize = True
        Me.CHK_UsePerOnly.Location = New System.Drawing.Point(328, 71)
        Me.CHK_UsePerOnly.Name = "CHK_UsePerOnly"
        Me.CHK_UsePerOnly.Size = New System.Drawing.Size(113, 17)
        Me.CHK_UsePerOnly.TabIndex = 19
        Me.CHK_UsePerOnly.Text = "Use perimeter only"
        Me.CHK_UsePerOnly.UseVisualStyleBackColor = True
        '
        'CBX_WI
        '
        Me.CBX_WI.FormattingEnabled = True
        Me.CBX_WI.Location = New System.Drawing.Point(419, 44)
        Me.CBX_WI.Name = "CBX_WI"
        Me.CBX_WI.Size = New System.Drawing.Size(161, 21)
        Me.CBX_WI.TabIndex = 18
        '
        'Label4
        '
        Me.Label4.Location = New System.Drawing.Point(362, 45)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(53, 18)
        Me.Label4.TabIndex = 17
        Me.Label4.Text = "Wall"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'CBX_DS
        '
        Me.CBX_DS.FormattingEnabled = True
        Me.CBX_DS.Location = New System.Drawing.Point(217, 45)
        Me.CBX_DS.Name = "CBX_DS"
        Me.CBX_DS.Size = New System.Drawing.Size(116, 21)
        Me.CBX_DS.TabIndex = 16
        '
        'Label3
        '
        Me.Label3.Location = New System.Drawing.Point(119, 46)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(94, 18)
        Me.Label3.TabIndex = 15
        Me.Label3.Text = "Design Section"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(117, 20)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(64, 18)
        Me.Label2.TabIndex = 14
        Me.Label2.Text = "Name"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        '
        'TXT_Name
        '
        Me.TXT_Name.Location = New System.Drawing.Point(180, 19)
        Me.TXT_Name.Name = "TXT_Name"
        Me.TXT_Name.Size = New System.Drawing.Size(400, 20)
        Me.TXT_Name.TabIndex = 13
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.DGR)
        Me.GroupBox2.Enabled = False
        Me.GroupBox2.Location = New System.Drawing.Point(118, 88)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(468, 214)
        Me.GroupBox2.TabIndex = 12
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Wall Segments"
        '
        'DGR
        '
        Me.DGR.AllowUserToResizeColumns = False
        Me.DGR.AllowUserToResizeRows = False
        Me.DGR.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DGR.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGR.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col1, Me.Col_N1, Me.Col_N2, Me.Col_TOE, Me.Col_L1, Me.COL_L2})
        Me.DGR.Location = New System.Drawing.Point(6, 17)
        Me.DGR.Name = "DGR"
        Me.DGR.Size = New System.Drawing.Size(456, 207)
        Me.DGR.TabIndex = 42
        '
        'Col1
        '
        Me.Col1.HeaderText = "Name"
        Me.Col1.Name = "Col1"
        Me.Col1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Col1.Width = 80
        '
        'Col_N1
        '
        Me.Col_N1.HeaderText = "Node 1"
        Me.Col_N1.Name = "Col_N1"
        Me.Col_N1.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Col_N1.ToolTipText = "(Start Node of Segment)"
        Me.Col_N1.Width = 60
        '
        'Col_N2
        '
        Me.Col_N2.HeaderText = "Node 2"
        Me.Col_N2.Name = "Col_N2"
        Me.Col_N2.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Col_N2.ToolTipText = "(End Node of Segment)"
        Me.Col_N2.Width = 60
        '
        'Col_TOE
        '
        Me.Col_TOE.HeaderText = "Toe Type"
        Me.Col_TOE.Items.AddRange(New Object() {"0: Use Wall L", "1: Same Toe EL", "2: User L1-L2"})
        Me.Col_TOE.Name = "Col_TOE"
        Me.Col_TOE.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.Col_TOE.ToolTipText = "Options for wall length"
        Me.Col_TOE.Width = 80
        '
        'Col_L1
        '
        Me.Col_L1.HeaderText = "L1"
        Me.Col_L1.Name = "Col_L1"
        Me.Col_L1.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Col_L1.ToolTipText = "(Start wall length)"
        Me.Col_L1.Width = 60
        '
        'COL_L2
        '
        Me.COL_L2.HeaderText = "L2"
        Me.COL_L2.Name = "COL_L2"
        Me.COL_L2.ToolTipText = "(End wall Length)"
        Me.COL_L2.Width = 60
        '
        'BTNdelete
        '
        Me.BTNdelete.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BTNdelete.Location = New System.Drawing.Point(62, 273)
        Me.BTNdelete.Name = "BTNdelete"
        Me.BTNdelete.Size = New System.Drawing.Size(48, 24)
        Me.BTNdelete.TabIndex = 11
        Me.BTNdelete.Text = "Delete"
        Me.BTNdelete.UseVisualStyleBackColor = False
        '
        'BTNNew
        '
        Me.BTNNew.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BTNNew.Location = New System.Drawing.Point(8, 273)
        Me.BTNNew.Name = "BTNNew"
        Me.BTNNew.Size = New System.Drawing.Size(48, 24)
        Me.BTNNew.TabIndex = 10
        Me.BTNNew.Text = "New"
        Me.BTNNew.UseVisualStyleBackColor = False
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(102, 20)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Wall Perimeters"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.BottomCenter
        '
        'BTNCancel
        '
        Me.BTNCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(128, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BTNCancel.Location = New System.Drawing.Point(664, 310)
        Me.BTNCancel.Name = "BTNCancel"
        Me.BTNCancel.Size = New System.Drawing.Size(48, 24)
        Me.BTNCancel.TabIndex = 13
        Me.BTNCancel.Text = "Cancel"
        Me.BTNCancel.UseVisualStyleBackColor = False
        '
        'BTNOk
        '
        Me.BTNOk.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BTNOk.Location = New System.Drawing.Point(602, 310)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(56, 24)
        Me.BTNOk.TabIndex = 12
        Me.BTNOk.Text = "OK"
        Me.BTNOk.UseVisualStyleBackColor = False
        '
        'GRB_Act
        '
        Me.GRB_Act.Controls.Add(Me.CHK_userAct)
        Me.GRB_Act.Controls.Add(Me.DGR_ACT)
        Me.GRB_Act.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Act.Location = New System.Drawing.Point(593, 1)
        Me.GRB_Act.Name = "GRB_Act"
        Me.GRB_Act.Size = New System.Drawing.Size(119, 303)
        Me.GRB_Act.TabIndex = 46
        Me.GRB_Act.TabStop = False
        Me.GRB_Act.Text = "Activate"
        '
        'CHK_userAct
        '
        Me.CHK_userAct.Location = New System.Drawing.Point(8, 14)
        Me.CHK_userAct.Name = "CHK_userAct"
        Me.CHK_userAct.Size = New System.Drawing.Size(105, 43)
        Me.CHK_userAct.TabIndex = 49
        Me.CHK_userAct.Text = "Use user defined activations"
        Me.CHK_userAct.UseVisualStyleBackColor = True
        '
        'DGR_ACT
        '
        Me.DGR_ACT.AllowUserToResizeColumns = False
        Me.DGR_ACT.AllowUserToResizeRows = False
        Me.DGR_ACT.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DGR_ACT.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGR_ACT.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_ACT})
        Me.DGR_ACT.Location = New System.Drawing.Point(6, 63)
        Me.DGR_ACT.Name = "DGR_ACT"
        Me.DGR_ACT.Size = New System.Drawing.Size(108, 234)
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
        'BTN_FromPerimeter
        '
        Me.BTN_FromPerimeter.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(128, Byte), Integer))
        Me.BTN_FromPerimeter.Location = New System.Drawing.Point(79, 309)
        Me.BTN_FromPerimeter.Name = "BTN_FromPerimeter"
        Me.BTN_FromPerimeter.Size = New System.Drawing.Size(246, 23)
        Me.BTN_FromPerimeter.TabIndex = 47
        Me.BTN_FromPerimeter.Text = "Add wall segments from perimeter"
        Me.ToolTip1.SetToolTip(Me.BTN_FromPerimeter, "Adds all perimeter nodes from current wale segment and on")
        Me.BTN_FromPerimeter.UseVisualStyleBackColor = False
        '
        'CBX_PER
        '
        Me.CBX_PER.FormattingEnabled = True
        Me.CBX_PER.Location = New System.Drawing.Point(331, 309)
        Me.CBX_PER.Name = "CBX_PER"
        Me.CBX_PER.Size = New System.Drawing.Size(134, 21)
        Me.CBX_PER.TabIndex = 48
        '
        'FormFrameSkinner1
        '
        Me.FormFrameSkinner1.Form = Me
        '
        'FRM_WallPerimeter
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(718, 337)
        Me.Controls.Add(Me.CBX_PER)
        Me.Controls.Add(Me.BTN_FromPerimeter)
        Me.Controls.Add(Me.GRB_Act)
        Me.Controls.Add(Me.BTNCancel)
        Me.Controls.Add(Me.BTNOk)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_WallPerimeter"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "Wall Perimeters and Segments"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        CType(Me.DGR, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GRB_Act.ResumeLayout(False)
        CType(Me.DGR_ACT, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LST_WP As System.Windows.Forms.ListBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TXT_Name As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents BTNdelete As System.Windows.Forms.Button
    Friend WithEvents BTNNew As System.Windows.Forms.Button
    Friend WithEvents BTNCancel As System.Windows.Forms.Button
    Friend WithEvents BTNOk As System.Windows.Forms.Button
    Friend WithEvents CBX_WI As System.Windows.Forms.ComboBox
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents CBX_DS As System.Windows.Forms.ComboBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents DGR As System.Windows.Forms.DataGridView
    Friend WithEvents Col1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_N1 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Col_N2 As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Col_TOE As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Col_L1 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_L2 As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents GRB_Act As System.Windows.Forms.GroupBox
    Friend WithEvents CHK_userAct As System.Windows.Forms.CheckBox
    Friend WithEvents DGR_ACT As System.Windows.Forms.DataGridView
    Friend WithEvents COL_ACT As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents BTN_FromPerimeter As System.Windows.Forms.Button
    Friend WithEvents CBX_PER As System.Windows.Forms.ComboBox
    Friend WithEvents ToolTip1 As System.Windows.Forms.ToolTip
    Friend WithEvents CHK_UsePerOnly As System.Windows.Forms.CheckBox
    Friend WithEvents CBX_PerONLY As System.Windows.Forms.ComboBox
    Friend WithEvents FormFrameSkinner1 As Elegant.Ui.FormFrameSkinner
End Class
