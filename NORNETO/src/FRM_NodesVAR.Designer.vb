<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_NodesVAR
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
        Me.GRB_Nodes = New System.Windows.Forms.GroupBox()
        Me.LAB_Stage = New System.Windows.Forms.Label()
        Me.CBX_Stage = New System.Windows.Forms.ComboBox()
        Me.Col_Name = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_X = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_Y = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_Z = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGR_Nodes = New System.Windows.Forms.DataGridView()
        Me.BTNOk = New Elegant.Ui.Button()
        Me.BTNCancel = New Elegant.Ui.Button()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.FormFrameSkinner1 = New Elegant.Ui.FormFrameSkinner()
        Me.GRB_Nodes.SuspendLayout()
        CType(Me.DGR_Nodes, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LAB_Stage
        '
        Me.LAB_Stage.Location = New System.Drawing.Point(8, 21)
        Me.LAB_Stage.Name = "LAB_Stage"
        Me.LAB_Stage.Size = New System.Drawing.Size(110, 16)
        Me.LAB_Stage.TabIndex = 1
        Me.LAB_Stage.AutoSize = False
        Me.LAB_Stage.Text = "Stage"
        '
        'CBX_Stage
        '
        Me.CBX_Stage.Location = New System.Drawing.Point(120, 18)
        Me.CBX_Stage.Name = "CBX_Stage"
        Me.CBX_Stage.Size = New System.Drawing.Size(284, 21)
        Me.CBX_Stage.TabIndex = 2
        Me.CBX_Stage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBX_Stage.FormattingEnabled = True
        '
        'Col_Name
        '
        Me.Col_Name.HeaderText = "Name"
        Me.Col_Name.Name = "Col_Name"
        Me.Col_Name.Width = 110
        Me.Col_Name.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Col_X
        '
        Me.Col_X.HeaderText = "X"
        Me.Col_X.Name = "Col_X"
        Me.Col_X.Width = 75
        Me.Col_X.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Col_Y
        '
        Me.Col_Y.HeaderText = "Y"
        Me.Col_Y.Name = "Col_Y"
        Me.Col_Y.Width = 75
        Me.Col_Y.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Col_Z
        '
        Me.Col_Z.HeaderText = "Z"
        Me.Col_Z.Name = "Col_Z"
        Me.Col_Z.Width = 75
        Me.Col_Z.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DGR_Nodes
        '
        Me.DGR_Nodes.AllowUserToAddRows = False
        Me.DGR_Nodes.AllowUserToDeleteRows = False
        Me.DGR_Nodes.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGR_Nodes.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_Name, Me.Col_X, Me.Col_Y, Me.Col_Z})
        Me.DGR_Nodes.Location = New System.Drawing.Point(8, 43)
        Me.DGR_Nodes.Name = "DGR_Nodes"
        Me.DGR_Nodes.Size = New System.Drawing.Size(404, 330)
        Me.DGR_Nodes.TabIndex = 3
        '
        'GRB_Nodes
        '
        Me.GRB_Nodes.Controls.Add(Me.LAB_Stage)
        Me.GRB_Nodes.Controls.Add(Me.CBX_Stage)
        Me.GRB_Nodes.Controls.Add(Me.DGR_Nodes)
        Me.GRB_Nodes.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Nodes.Location = New System.Drawing.Point(4, 2)
        Me.GRB_Nodes.Name = "GRB_Nodes"
        Me.GRB_Nodes.Size = New System.Drawing.Size(420, 383)
        Me.GRB_Nodes.TabIndex = 4
        Me.GRB_Nodes.TabStop = False
        Me.GRB_Nodes.Text = "Variable nodes"
        '
        'BTNOk
        '
        Me.BTNOk.Id = "a4c952e3-eb82-4137-a7f6-16c6aefc857f"
        Me.BTNOk.Location = New System.Drawing.Point(264, 391)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(75, 23)
        Me.BTNOk.TabIndex = 5
        Me.BTNOk.Text = "OK"
        '
        'BTNCancel
        '
        Me.BTNCancel.Id = "353bd64c-b4cd-4385-8992-078965e5823d"
        Me.BTNCancel.Location = New System.Drawing.Point(344, 391)
        Me.BTNCancel.Name = "BTNCancel"
        Me.BTNCancel.Size = New System.Drawing.Size(75, 23)
        Me.BTNCancel.TabIndex = 6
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
        'FRM_NodesVAR
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(428, 421)
        Me.Controls.Add(Me.BTNCancel)
        Me.Controls.Add(Me.BTNOk)
        Me.Controls.Add(Me.GRB_Nodes)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_NodesVAR"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "3D Variable Nodes"
        Me.GRB_Nodes.ResumeLayout(False)
        Me.GRB_Nodes.PerformLayout()
        CType(Me.DGR_Nodes, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GRB_Nodes As System.Windows.Forms.GroupBox
    Friend WithEvents LAB_Stage As System.Windows.Forms.Label
    Friend WithEvents CBX_Stage As System.Windows.Forms.ComboBox
    Friend WithEvents Col_Name As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_X As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_Y As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_Z As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGR_Nodes As System.Windows.Forms.DataGridView
    Friend WithEvents BTNOk As Elegant.Ui.Button
    Friend WithEvents BTNCancel As Elegant.Ui.Button
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents FormFrameSkinner1 As Elegant.Ui.FormFrameSkinner
End Class
