<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_MseWall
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
        Me.GRB_Wall = New System.Windows.Forms.GroupBox()
        Me.LAB_Name = New System.Windows.Forms.Label()
        Me.TXT_Name = New System.Windows.Forms.TextBox()
        Me.LAB_WallType = New System.Windows.Forms.Label()
        Me.CBX_WallType = New System.Windows.Forms.ComboBox()
        Me.LAB_Rows = New System.Windows.Forms.Label()
        Me.TXT_Rows = New System.Windows.Forms.TextBox()
        Me.LAB_Height = New System.Windows.Forms.Label()
        Me.TXT_Height = New System.Windows.Forms.TextBox()
        Me.LAB_U_Height = New System.Windows.Forms.Label()
        Me.GRB_Stages = New System.Windows.Forms.GroupBox()
        Me.Col_Stage = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_Active = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.DGR_Stages = New System.Windows.Forms.DataGridView()
        Me.BTNOk = New Elegant.Ui.Button()
        Me.BTNCancel = New Elegant.Ui.Button()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.FormFrameSkinner1 = New Elegant.Ui.FormFrameSkinner()
        Me.GRB_Wall.SuspendLayout()
        Me.GRB_Stages.SuspendLayout()
        CType(Me.DGR_Stages, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LAB_Name
        '
        Me.LAB_Name.Location = New System.Drawing.Point(8, 21)
        Me.LAB_Name.Name = "LAB_Name"
        Me.LAB_Name.Size = New System.Drawing.Size(190, 16)
        Me.LAB_Name.TabIndex = 1
        Me.LAB_Name.AutoSize = False
        Me.LAB_Name.Text = "Name"
        '
        'TXT_Name
        '
        Me.TXT_Name.Location = New System.Drawing.Point(200, 18)
        Me.TXT_Name.Name = "TXT_Name"
        Me.TXT_Name.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Name.TabIndex = 2
        '
        'LAB_WallType
        '
        Me.LAB_WallType.Location = New System.Drawing.Point(8, 45)
        Me.LAB_WallType.Name = "LAB_WallType"
        Me.LAB_WallType.Size = New System.Drawing.Size(110, 16)
        Me.LAB_WallType.TabIndex = 3
        Me.LAB_WallType.AutoSize = False
        Me.LAB_WallType.Text = "Wall type"
        '
        'CBX_WallType
        '
        Me.CBX_WallType.Location = New System.Drawing.Point(120, 42)
        Me.CBX_WallType.Name = "CBX_WallType"
        Me.CBX_WallType.Size = New System.Drawing.Size(144, 21)
        Me.CBX_WallType.TabIndex = 4
        Me.CBX_WallType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBX_WallType.FormattingEnabled = True
        '
        'LAB_Rows
        '
        Me.LAB_Rows.Location = New System.Drawing.Point(8, 70)
        Me.LAB_Rows.Name = "LAB_Rows"
        Me.LAB_Rows.Size = New System.Drawing.Size(190, 16)
        Me.LAB_Rows.TabIndex = 5
        Me.LAB_Rows.AutoSize = False
        Me.LAB_Rows.Text = "Block rows"
        '
        'TXT_Rows
        '
        Me.TXT_Rows.Location = New System.Drawing.Point(200, 67)
        Me.TXT_Rows.Name = "TXT_Rows"
        Me.TXT_Rows.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Rows.TabIndex = 6
        Me.TXT_Rows.ReadOnly = True
        '
        'LAB_Height
        '
        Me.LAB_Height.Location = New System.Drawing.Point(8, 94)
        Me.LAB_Height.Name = "LAB_Height"
        Me.LAB_Height.Size = New System.Drawing.Size(146, 16)
        Me.LAB_Height.TabIndex = 7
        Me.LAB_Height.AutoSize = False
        Me.LAB_Height.Text = "Wall height"
        '
        'TXT_Height
        '
        Me.TXT_Height.Location = New System.Drawing.Point(156, 91)
        Me.TXT_Height.Name = "TXT_Height"
        Me.TXT_Height.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Height.TabIndex = 8
        Me.TXT_Height.ReadOnly = True
        '
        'LAB_U_Height
        '
        Me.LAB_U_Height.Location = New System.Drawing.Point(230, 94)
        Me.LAB_U_Height.Name = "LAB_U_Height"
        Me.LAB_U_Height.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_Height.TabIndex = 9
        Me.LAB_U_Height.AutoSize = False
        Me.LAB_U_Height.Text = "ft"
        '
        'GRB_Wall
        '
        Me.GRB_Wall.Controls.Add(Me.LAB_Name)
        Me.GRB_Wall.Controls.Add(Me.TXT_Name)
        Me.GRB_Wall.Controls.Add(Me.LAB_WallType)
        Me.GRB_Wall.Controls.Add(Me.CBX_WallType)
        Me.GRB_Wall.Controls.Add(Me.LAB_Rows)
        Me.GRB_Wall.Controls.Add(Me.TXT_Rows)
        Me.GRB_Wall.Controls.Add(Me.LAB_Height)
        Me.GRB_Wall.Controls.Add(Me.TXT_Height)
        Me.GRB_Wall.Controls.Add(Me.LAB_U_Height)
        Me.GRB_Wall.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Wall.Location = New System.Drawing.Point(4, 2)
        Me.GRB_Wall.Name = "GRB_Wall"
        Me.GRB_Wall.Size = New System.Drawing.Size(280, 121)
        Me.GRB_Wall.TabIndex = 10
        Me.GRB_Wall.TabStop = False
        Me.GRB_Wall.Text = "MSE wall"
        '
        'Col_Stage
        '
        Me.Col_Stage.HeaderText = "Stage"
        Me.Col_Stage.Name = "Col_Stage"
        Me.Col_Stage.Width = 60
        Me.Col_Stage.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Col_Stage.[ReadOnly] = True
        '
        'Col_Active
        '
        Me.Col_Active.HeaderText = "Active"
        Me.Col_Active.Name = "Col_Active"
        Me.Col_Active.Width = 60
        '
        'DGR_Stages
        '
        Me.DGR_Stages.AllowUserToAddRows = False
        Me.DGR_Stages.AllowUserToDeleteRows = False
        Me.DGR_Stages.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGR_Stages.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_Stage, Me.Col_Active})
        Me.DGR_Stages.Location = New System.Drawing.Point(8, 18)
        Me.DGR_Stages.Name = "DGR_Stages"
        Me.DGR_Stages.Size = New System.Drawing.Size(154, 220)
        Me.DGR_Stages.TabIndex = 11
        '
        'GRB_Stages
        '
        Me.GRB_Stages.Controls.Add(Me.DGR_Stages)
        Me.GRB_Stages.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Stages.Location = New System.Drawing.Point(288, 2)
        Me.GRB_Stages.Name = "GRB_Stages"
        Me.GRB_Stages.Size = New System.Drawing.Size(170, 248)
        Me.GRB_Stages.TabIndex = 12
        Me.GRB_Stages.TabStop = False
        Me.GRB_Stages.Text = "Stages"
        '
        'BTNOk
        '
        Me.BTNOk.Id = "94e31ae2-b4fe-4cb3-acbe-07ba16d4de17"
        Me.BTNOk.Location = New System.Drawing.Point(298, 256)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(75, 23)
        Me.BTNOk.TabIndex = 13
        Me.BTNOk.Text = "OK"
        '
        'BTNCancel
        '
        Me.BTNCancel.Id = "db72a3e1-1129-4a5c-8d18-68fe9321f6a8"
        Me.BTNCancel.Location = New System.Drawing.Point(378, 256)
        Me.BTNCancel.Name = "BTNCancel"
        Me.BTNCancel.Size = New System.Drawing.Size(75, 23)
        Me.BTNCancel.TabIndex = 14
        Me.BTNCancel.Text = "Cancel"
        Me.BTNCancel.CausesValidation = False
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'FormFrameSkinner1
        '
        Me.FormFrameSkinner1.Form = Me
        '
        'FRM_MseWall
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(462, 286)
        Me.Controls.Add(Me.BTNCancel)
        Me.Controls.Add(Me.BTNOk)
        Me.Controls.Add(Me.GRB_Stages)
        Me.Controls.Add(Me.GRB_Wall)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_MseWall"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "MSE Wall"
        Me.GRB_Wall.ResumeLayout(False)
        Me.GRB_Wall.PerformLayout()
        Me.GRB_Stages.ResumeLayout(False)
        Me.GRB_Stages.PerformLayout()
        CType(Me.DGR_Stages, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GRB_Wall As System.Windows.Forms.GroupBox
    Friend WithEvents LAB_Name As System.Windows.Forms.Label
    Friend WithEvents TXT_Name As System.Windows.Forms.TextBox
    Friend WithEvents LAB_WallType As System.Windows.Forms.Label
    Friend WithEvents CBX_WallType As System.Windows.Forms.ComboBox
    Friend WithEvents LAB_Rows As System.Windows.Forms.Label
    Friend WithEvents TXT_Rows As System.Windows.Forms.TextBox
    Friend WithEvents LAB_Height As System.Windows.Forms.Label
    Friend WithEvents TXT_Height As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Height As System.Windows.Forms.Label
    Friend WithEvents GRB_Stages As System.Windows.Forms.GroupBox
    Friend WithEvents Col_Stage As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_Active As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents DGR_Stages As System.Windows.Forms.DataGridView
    Friend WithEvents BTNOk As Elegant.Ui.Button
    Friend WithEvents BTNCancel As Elegant.Ui.Button
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents FormFrameSkinner1 As Elegant.Ui.FormFrameSkinner
End Class
