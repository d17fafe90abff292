<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_Prescribed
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
        Me.LabelWall = New System.Windows.Forms.Label()
        Me.CBX_Wall = New Elegant.Ui.ComboBox()
        Me.LabelZ = New System.Windows.Forms.Label()
        Me.TXT_Z = New Elegant.Ui.TextBox()
        Me.LAB_UL1 = New System.Windows.Forms.Label()
        Me.GRB_Dir = New System.Windows.Forms.GroupBox()
        Me.RB_Disp = New Elegant.Ui.RadioButton()
        Me.RB_Rot = New Elegant.Ui.RadioButton()
        Me.RB_Load = New Elegant.Ui.RadioButton()
        Me.GRB_Type = New System.Windows.Forms.GroupBox()
        Me.RB_Rel = New Elegant.Ui.RadioButton()
        Me.RB_Abs = New Elegant.Ui.RadioButton()
        Me.LabelVAL = New System.Windows.Forms.Label()
        Me.TXT_VAL = New Elegant.Ui.TextBox()
        Me.LAB_UVAL = New System.Windows.Forms.Label()
        Me.DGR_ACT = New System.Windows.Forms.DataGridView()
        Me.BTNOk = New System.Windows.Forms.Button()
        Me.BTNCancel = New System.Windows.Forms.Button()
        Me.COL_ACT = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.FormFrameSkinner1 = New Elegant.Ui.FormFrameSkinner()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGR_ACT, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GRB_Dir.SuspendLayout()
        Me.GRB_Type.SuspendLayout()
        Me.SuspendLayout()
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'LabelWall
        '
        Me.LabelWall.AutoSize = True
        Me.LabelWall.Location = New System.Drawing.Point(9, 14)
        Me.LabelWall.Name = "LabelWall"
        Me.LabelWall.Size = New System.Drawing.Size(78, 13)
        Me.LabelWall.TabIndex = 0
        Me.LabelWall.Text = "Applied at wall"
        '
        'CBX_Wall
        '
        Me.CBX_Wall.BackColor = System.Drawing.SystemColors.Window
        Me.CBX_Wall.Editable = False
        Me.CBX_Wall.FormattingEnabled = False
        Me.CBX_Wall.Id = "e7db6cad-b962-4b11-8da7-d185e67cffad"
        Me.CBX_Wall.LabelText = ""
        Me.CBX_Wall.Location = New System.Drawing.Point(110, 10)
        Me.CBX_Wall.Name = "CBX_Wall"
        Me.CBX_Wall.Size = New System.Drawing.Size(200, 21)
        Me.CBX_Wall.TabIndex = 1
        Me.CBX_Wall.TextEditorWidth = 194
        '
        'LabelZ
        '
        Me.LabelZ.AutoSize = True
        Me.LabelZ.Location = New System.Drawing.Point(9, 41)
        Me.LabelZ.Name = "LabelZ"
        Me.LabelZ.Size = New System.Drawing.Size(90, 13)
        Me.LabelZ.TabIndex = 2
        Me.LabelZ.Text = "Elevation Z"
        '
        'TXT_Z
        '
        Me.TXT_Z.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Z.Id = "94b011b0-6963-4f5f-a672-3f2fee5ba615"
        Me.TXT_Z.LabelText = ""
        Me.TXT_Z.Location = New System.Drawing.Point(110, 37)
        Me.TXT_Z.Name = "TXT_Z"
        Me.TXT_Z.Size = New System.Drawing.Size(90, 21)
        Me.TXT_Z.TabIndex = 3
        Me.TXT_Z.TextEditorWidth = 84
        '
        'LAB_UL1
        '
        Me.LAB_UL1.AutoSize = True
        Me.LAB_UL1.Location = New System.Drawing.Point(206, 41)
        Me.LAB_UL1.Name = "LAB_UL1"
        Me.LAB_UL1.Size = New System.Drawing.Size(30, 13)
        Me.LAB_UL1.TabIndex = 4
        Me.LAB_UL1.Text = ""
        '
        'GRB_Dir
        '
        Me.GRB_Dir.Controls.Add(Me.RB_Disp)
        Me.GRB_Dir.Controls.Add(Me.RB_Rot)
        Me.GRB_Dir.Controls.Add(Me.RB_Load)
        Me.GRB_Dir.Location = New System.Drawing.Point(8, 64)
        Me.GRB_Dir.Name = "GRB_Dir"
        Me.GRB_Dir.Size = New System.Drawing.Size(200, 86)
        Me.GRB_Dir.TabIndex = 5
        Me.GRB_Dir.TabStop = False
        Me.GRB_Dir.Text = "Prescribed condition"
        '
        'RB_Disp
        '
        Me.RB_Disp.Id = "96c2894c-709e-406c-83da-d5dd19a67b34"
        Me.RB_Disp.Location = New System.Drawing.Point(10, 17)
        Me.RB_Disp.Name = "RB_Disp"
        Me.RB_Disp.Size = New System.Drawing.Size(180, 20)
        Me.RB_Disp.TabIndex = 0
        Me.RB_Disp.Text = "Horizontal displacement"
        '
        'RB_Rot
        '
        Me.RB_Rot.Id = "1c55b475-d5ba-4ad3-98bf-2b225a9b5db2"
        Me.RB_Rot.Location = New System.Drawing.Point(10, 38)
        Me.RB_Rot.Name = "RB_Rot"
        Me.RB_Rot.Size = New System.Drawing.Size(180, 20)
        Me.RB_Rot.TabIndex = 1
        Me.RB_Rot.Text = "Rotation"
        '
        'RB_Load
        '
        Me.RB_Load.Id = "a101904a-4adb-446a-94fc-e7c2072a32a4"
        Me.RB_Load.Location = New System.Drawing.Point(10, 59)
        Me.RB_Load.Name = "RB_Load"
        Me.RB_Load.Size = New System.Drawing.Size(180, 20)
        Me.RB_Load.TabIndex = 2
        Me.RB_Load.Text = "Moment"
        '
        'GRB_Type
        '
        Me.GRB_Type.Controls.Add(Me.RB_Rel)
        Me.GRB_Type.Controls.Add(Me.RB_Abs)
        Me.GRB_Type.Location = New System.Drawing.Point(8, 154)
        Me.GRB_Type.Name = "GRB_Type"
        Me.GRB_Type.Size = New System.Drawing.Size(200, 64)
        Me.GRB_Type.TabIndex = 6
        Me.GRB_Type.TabStop = False
        Me.GRB_Type.Text = "Value is"
        '
        'RB_Rel
        '
        Me.RB_Rel.Id = "2c3d2895-6ef4-4ed2-8a8c-d7d82879784e"
        Me.RB_Rel.Location = New System.Drawing.Point(10, 17)
        Me.RB_Rel.Name = "RB_Rel"
        Me.RB_Rel.Size = New System.Drawing.Size(180, 20)
        Me.RB_Rel.TabIndex = 0
        Me.RB_Rel.Text = "Relative"
        '
        'RB_Abs
        '
        Me.RB_Abs.Id = "06a0f9a6-8506-4a92-a08a-13ed0e361dba"
        Me.RB_Abs.Location = New System.Drawing.Point(10, 38)
        Me.RB_Abs.Name = "RB_Abs"
        Me.RB_Abs.Size = New System.Drawing.Size(180, 20)
        Me.RB_Abs.TabIndex = 1
        Me.RB_Abs.Text = "Absolute"
        '
        'LabelVAL
        '
        Me.LabelVAL.AutoSize = True
        Me.LabelVAL.Location = New System.Drawing.Point(9, 230)
        Me.LabelVAL.Name = "LabelVAL"
        Me.LabelVAL.Size = New System.Drawing.Size(90, 13)
        Me.LabelVAL.TabIndex = 7
        Me.LabelVAL.Text = "Value"
        '
        'TXT_VAL
        '
        Me.TXT_VAL.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_VAL.Id = "783de11c-34a8-4502-9d5e-086dcf9c089f"
        Me.TXT_VAL.LabelText = ""
        Me.TXT_VAL.Location = New System.Drawing.Point(110, 226)
        Me.TXT_VAL.Name = "TXT_VAL"
        Me.TXT_VAL.Size = New System.Drawing.Size(90, 21)
        Me.TXT_VAL.TabIndex = 8
        Me.TXT_VAL.TextEditorWidth = 84
        '
        'LAB_UVAL
        '
        Me.LAB_UVAL.AutoSize = True
        Me.LAB_UVAL.Location = New System.Drawing.Point(206, 230)
        Me.LAB_UVAL.Name = "LAB_UVAL"
        Me.LAB_UVAL.Size = New System.Drawing.Size(30, 13)
        Me.LAB_UVAL.TabIndex = 9
        Me.LAB_UVAL.Text = ""
        '
        'DGR_ACT
        '
        Me.DGR_ACT.AllowUserToAddRows = False
        Me.DGR_ACT.AllowUserToDeleteRows = False
        Me.DGR_ACT.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGR_ACT.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_ACT})
        Me.DGR_ACT.RowHeadersWidth = 30
        Me.DGR_ACT.Location = New System.Drawing.Point(216, 64)
        Me.DGR_ACT.Name = "DGR_ACT"
        Me.DGR_ACT.Size = New System.Drawing.Size(122, 154)
        Me.DGR_ACT.TabIndex = 10
        '
        'BTNOk
        '
        Me.BTNOk.Location = New System.Drawing.Point(212, 258)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(58, 23)
        Me.BTNOk.TabIndex = 11
        Me.BTNOk.Text = "OK"
        Me.BTNOk.UseVisualStyleBackColor = True
        '
        'BTNCancel
        '
        Me.BTNCancel.Location = New System.Drawing.Point(278, 258)
        Me.BTNCancel.Name = "BTNCancel"
        Me.BTNCancel.Size = New System.Drawing.Size(58, 23)
        Me.BTNCancel.TabIndex = 12
        Me.BTNCancel.Text = "Cancel"
        Me.BTNCancel.CausesValidation = False
        Me.BTNCancel.UseVisualStyleBackColor = True
        '
        'COL_ACT
        '
        Me.COL_ACT.FalseValue = "0"
        Me.COL_ACT.HeaderText = "Active"
        Me.COL_ACT.IndeterminateValue = "-1"
        Me.COL_ACT.Name = "COL_ACT"
        Me.COL_ACT.TrueValue = "1"
        Me.COL_ACT.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_ACT.Width = 60
        '
        'FormFrameSkinner1
        '
        Me.FormFrameSkinner1.Form = Me
        '
        'FRM_Prescribed
        '
        Me.AcceptButton = Me.BTNOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.BTNCancel
        Me.ClientSize = New System.Drawing.Size(346, 289)
        Me.Controls.Add(Me.LabelWall)
        Me.Controls.Add(Me.CBX_Wall)
        Me.Controls.Add(Me.LabelZ)
        Me.Controls.Add(Me.TXT_Z)
        Me.Controls.Add(Me.LAB_UL1)
        Me.Controls.Add(Me.GRB_Dir)
        Me.Controls.Add(Me.GRB_Type)
        Me.Controls.Add(Me.LabelVAL)
        Me.Controls.Add(Me.TXT_VAL)
        Me.Controls.Add(Me.LAB_UVAL)
        Me.Controls.Add(Me.DGR_ACT)
        Me.Controls.Add(Me.BTNOk)
        Me.Controls.Add(Me.BTNCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_Prescribed"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Prescribed Condition"
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGR_ACT, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GRB_Dir.ResumeLayout(False)
        Me.GRB_Dir.PerformLayout()
        Me.GRB_Type.ResumeLayout(False)
        Me.GRB_Type.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents LabelWall As System.Windows.Forms.Label
    Friend WithEvents CBX_Wall As Elegant.Ui.ComboBox
    Friend WithEvents LabelZ As System.Windows.Forms.Label
    Friend WithEvents TXT_Z As Elegant.Ui.TextBox
    Friend WithEvents LAB_UL1 As System.Windows.Forms.Label
    Friend WithEvents GRB_Dir As System.Windows.Forms.GroupBox
    Friend WithEvents RB_Disp As Elegant.Ui.RadioButton
    Friend WithEvents RB_Rot As Elegant.Ui.RadioButton
    Friend WithEvents RB_Load As Elegant.Ui.RadioButton
    Friend WithEvents GRB_Type As System.Windows.Forms.GroupBox
    Friend WithEvents RB_Rel As Elegant.Ui.RadioButton
    Friend WithEvents RB_Abs As Elegant.Ui.RadioButton
    Friend WithEvents LabelVAL As System.Windows.Forms.Label
    Friend WithEvents TXT_VAL As Elegant.Ui.TextBox
    Friend WithEvents LAB_UVAL As System.Windows.Forms.Label
    Friend WithEvents DGR_ACT As System.Windows.Forms.DataGridView
    Friend WithEvents BTNOk As System.Windows.Forms.Button
    Friend WithEvents BTNCancel As System.Windows.Forms.Button
    Friend WithEvents COL_ACT As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents FormFrameSkinner1 As Elegant.Ui.FormFrameSkinner
End Class
