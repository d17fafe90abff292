<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_SoilNailFacing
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
        Me.GRB_Facing = New System.Windows.Forms.GroupBox()
        Me.LAB_Name = New System.Windows.Forms.Label()
        Me.TXT_Name = New System.Windows.Forms.TextBox()
        Me.LAB_Slab = New System.Windows.Forms.Label()
        Me.CBX_Slab = New System.Windows.Forms.ComboBox()
        Me.CHK_ReferenceRight = New System.Windows.Forms.CheckBox()
        Me.CHK_IsPermanent = New System.Windows.Forms.CheckBox()
        Me.LAB_ActivationType = New System.Windows.Forms.Label()
        Me.CBX_ActivationType = New System.Windows.Forms.ComboBox()
        Me.GRB_Stages = New System.Windows.Forms.GroupBox()
        Me.Col_Stage = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_Active = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Col_Shear = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Col_EL = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGR_Stages = New System.Windows.Forms.DataGridView()
        Me.BTNOk = New Elegant.Ui.Button()
        Me.BTNCancel = New Elegant.Ui.Button()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.FormFrameSkinner1 = New Elegant.Ui.FormFrameSkinner()
        Me.GRB_Facing.SuspendLayout()
        Me.GRB_Stages.SuspendLayout()
        CType(Me.DGR_Stages, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LAB_Name
        '
        Me.LAB_Name.Location = New System.Drawing.Point(8, 21)
        Me.LAB_Name.Name = "LAB_Name"
        Me.LAB_Name.Size = New System.Drawing.Size(200, 16)
        Me.LAB_Name.TabIndex = 1
        Me.LAB_Name.AutoSize = False
        Me.LAB_Name.Text = "Name"
        '
        'TXT_Name
        '
        Me.TXT_Name.Location = New System.Drawing.Point(210, 18)
        Me.TXT_Name.Name = "TXT_Name"
        Me.TXT_Name.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Name.TabIndex = 2
        '
        'LAB_Slab
        '
        Me.LAB_Slab.Location = New System.Drawing.Point(8, 45)
        Me.LAB_Slab.Name = "LAB_Slab"
        Me.LAB_Slab.Size = New System.Drawing.Size(110, 16)
        Me.LAB_Slab.TabIndex = 3
        Me.LAB_Slab.AutoSize = False
        Me.LAB_Slab.Text = "Facing section"
        '
        'CBX_Slab
        '
        Me.CBX_Slab.Location = New System.Drawing.Point(120, 42)
        Me.CBX_Slab.Name = "CBX_Slab"
        Me.CBX_Slab.Size = New System.Drawing.Size(154, 21)
        Me.CBX_Slab.TabIndex = 4
        Me.CBX_Slab.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBX_Slab.FormattingEnabled = True
        '
        'CHK_ReferenceRight
        '
        Me.CHK_ReferenceRight.Location = New System.Drawing.Point(8, 67)
        Me.CHK_ReferenceRight.Name = "CHK_ReferenceRight"
        Me.CHK_ReferenceRight.Size = New System.Drawing.Size(274, 20)
        Me.CHK_ReferenceRight.TabIndex = 5
        Me.CHK_ReferenceRight.Text = "Facing lies to the right of the nail heads"
        Me.CHK_ReferenceRight.UseVisualStyleBackColor = True
        '
        'CHK_IsPermanent
        '
        Me.CHK_IsPermanent.Location = New System.Drawing.Point(8, 89)
        Me.CHK_IsPermanent.Name = "CHK_IsPermanent"
        Me.CHK_IsPermanent.Size = New System.Drawing.Size(274, 20)
        Me.CHK_IsPermanent.TabIndex = 6
        Me.CHK_IsPermanent.Text = "Permanent facing"
        Me.CHK_IsPermanent.UseVisualStyleBackColor = True
        '
        'LAB_ActivationType
        '
        Me.LAB_ActivationType.Location = New System.Drawing.Point(8, 114)
        Me.LAB_ActivationType.Name = "LAB_ActivationType"
        Me.LAB_ActivationType.Size = New System.Drawing.Size(110, 16)
        Me.LAB_ActivationType.TabIndex = 7
        Me.LAB_ActivationType.AutoSize = False
        Me.LAB_ActivationType.Text = "Activation"
        '
        'CBX_ActivationType
        '
        Me.CBX_ActivationType.Location = New System.Drawing.Point(120, 111)
        Me.CBX_ActivationType.Name = "CBX_ActivationType"
        Me.CBX_ActivationType.Size = New System.Drawing.Size(154, 21)
        Me.CBX_ActivationType.TabIndex = 8
        Me.CBX_ActivationType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBX_ActivationType.FormattingEnabled = True
        '
        'GRB_Facing
        '
        Me.GRB_Facing.Controls.Add(Me.LAB_Name)
        Me.GRB_Facing.Controls.Add(Me.TXT_Name)
        Me.GRB_Facing.Controls.Add(Me.LAB_Slab)
        Me.GRB_Facing.Controls.Add(Me.CBX_Slab)
        Me.GRB_Facing.Controls.Add(Me.CHK_ReferenceRight)
        Me.GRB_Facing.Controls.Add(Me.CHK_IsPermanent)
        Me.GRB_Facing.Controls.Add(Me.LAB_ActivationType)
        Me.GRB_Facing.Controls.Add(Me.CBX_ActivationType)
        Me.GRB_Facing.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Facing.Location = New System.Drawing.Point(4, 2)
        Me.GRB_Facing.Name = "GRB_Facing"
        Me.GRB_Facing.Size = New System.Drawing.Size(290, 142)
        Me.GRB_Facing.TabIndex = 9
        Me.GRB_Facing.TabStop = False
        Me.GRB_Facing.Text = "Facing"
        '
        'Col_Stage
        '
        Me.Col_Stage.HeaderText = "Stage"
        Me.Col_Stage.Name = "Col_Stage"
        Me.Col_Stage.Width = 45
        Me.Col_Stage.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Col_Stage.[ReadOnly] = True
        '
        'Col_Active
        '
        Me.Col_Active.HeaderText = "Active"
        Me.Col_Active.Name = "Col_Active"
        Me.Col_Active.Width = 50
        '
        'Col_Shear
        '
        Me.Col_Shear.HeaderText = "In shear capacity"
        Me.Col_Shear.Name = "Col_Shear"
        Me.Col_Shear.Width = 65
        '
        'Col_EL
        '
        Me.Col_EL.HeaderText = "Custom elevation"
        Me.Col_EL.Name = "Col_EL"
        Me.Col_EL.Width = 80
        Me.Col_EL.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DGR_Stages
        '
        Me.DGR_Stages.AllowUserToAddRows = False
        Me.DGR_Stages.AllowUserToDeleteRows = False
        Me.DGR_Stages.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGR_Stages.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_Stage, Me.Col_Active, Me.Col_Shear, Me.Col_EL})
        Me.DGR_Stages.Location = New System.Drawing.Point(8, 18)
        Me.DGR_Stages.Name = "DGR_Stages"
        Me.DGR_Stages.Size = New System.Drawing.Size(284, 240)
        Me.DGR_Stages.TabIndex = 10
        '
        'GRB_Stages
        '
        Me.GRB_Stages.Controls.Add(Me.DGR_Stages)
        Me.GRB_Stages.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Stages.Location = New System.Drawing.Point(298, 2)
        Me.GRB_Stages.Name = "GRB_Stages"
        Me.GRB_Stages.Size = New System.Drawing.Size(300, 268)
        Me.GRB_Stages.TabIndex = 11
        Me.GRB_Stages.TabStop = False
        Me.GRB_Stages.Text = "Stages"
        '
        'BTNOk
        '
        Me.BTNOk.Id = "89f9f473-4b15-47c5-808d-8469930978af"
        Me.BTNOk.Location = New System.Drawing.Point(438, 276)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(75, 23)
        Me.BTNOk.TabIndex = 12
        Me.BTNOk.Text = "OK"
        '
        'BTNCancel
        '
        Me.BTNCancel.Id = "abafb43e-acbd-482d-bd9d-cac434e5c37a"
        Me.BTNCancel.Location = New System.Drawing.Point(518, 276)
        Me.BTNCancel.Name = "BTNCancel"
        Me.BTNCancel.Size = New System.Drawing.Size(75, 23)
        Me.BTNCancel.TabIndex = 13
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
        'FRM_SoilNailFacing
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(602, 306)
        Me.Controls.Add(Me.BTNCancel)
        Me.Controls.Add(Me.BTNOk)
        Me.Controls.Add(Me.GRB_Stages)
        Me.Controls.Add(Me.GRB_Facing)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_SoilNailFacing"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Soil Nail Facing"
        Me.GRB_Facing.ResumeLayout(False)
        Me.GRB_Facing.PerformLayout()
        Me.GRB_Stages.ResumeLayout(False)
        Me.GRB_Stages.PerformLayout()
        CType(Me.DGR_Stages, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GRB_Facing As System.Windows.Forms.GroupBox
    Friend WithEvents LAB_Name As System.Windows.Forms.Label
    Friend WithEvents TXT_Name As System.Windows.Forms.TextBox
    Friend WithEvents LAB_Slab As System.Windows.Forms.Label
    Friend WithEvents CBX_Slab As System.Windows.Forms.ComboBox
    Friend WithEvents CHK_ReferenceRight As System.Windows.Forms.CheckBox
    Friend WithEvents CHK_IsPermanent As System.Windows.Forms.CheckBox
    Friend WithEvents LAB_ActivationType As System.Windows.Forms.Label
    Friend WithEvents CBX_ActivationType As System.Windows.Forms.ComboBox
    Friend WithEvents GRB_Stages As System.Windows.Forms.GroupBox
    Friend WithEvents Col_Stage As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_Active As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Col_Shear As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Col_EL As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGR_Stages As System.Windows.Forms.DataGridView
    Friend WithEvents BTNOk As Elegant.Ui.Button
    Friend WithEvents BTNCancel As Elegant.Ui.Button
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents FormFrameSkinner1 As Elegant.Ui.FormFrameSkinner
End Class
