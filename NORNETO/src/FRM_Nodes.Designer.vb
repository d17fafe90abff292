<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_Nodes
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
        Me.Col_Name = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_Index = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_X = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_Y = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_Z = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_Surface = New System.Windows.Forms.DataGridViewCheckBoxColumn()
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
        'Col_Name
        '
        Me.Col_Name.HeaderText = "Name"
        Me.Col_Name.Name = "Col_Name"
        Me.Col_Name.Width = 110
        Me.Col_Name.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Col_Index
        '
        Me.Col_Index.HeaderText = "Index"
        Me.Col_Index.Name = "Col_Index"
        Me.Col_Index.Width = 45
        Me.Col_Index.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Col_Index.[ReadOnly] = True
        '
        'Col_X
        '
        Me.Col_X.HeaderText = "X"
        Me.Col_X.Name = "Col_X"
        Me.Col_X.Width = 70
        Me.Col_X.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Col_Y
        '
        Me.Col_Y.HeaderText = "Y"
        Me.Col_Y.Name = "Col_Y"
        Me.Col_Y.Width = 70
        Me.Col_Y.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Col_Z
        '
        Me.Col_Z.HeaderText = "Z"
        Me.Col_Z.Name = "Col_Z"
        Me.Col_Z.Width = 70
        Me.Col_Z.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Col_Surface
        '
        Me.Col_Surface.HeaderText = "On surface"
        Me.Col_Surface.Name = "Col_Surface"
        Me.Col_Surface.Width = 55
        '
        'DGR_Nodes
        '
        Me.DGR_Nodes.AllowUserToAddRows = False
        Me.DGR_Nodes.AllowUserToDeleteRows = False
        Me.DGR_Nodes.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGR_Nodes.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_Name, Me.Col_Index, Me.Col_X, Me.Col_Y, Me.Col_Z, Me.Col_Surface})
        Me.DGR_Nodes.Location = New System.Drawing.Point(8, 18)
        Me.DGR_Nodes.Name = "DGR_Nodes"
        Me.DGR_Nodes.Size = New System.Drawing.Size(454, 330)
        Me.DGR_Nodes.TabIndex = 1
        '
        'GRB_Nodes
        '
        Me.GRB_Nodes.Controls.Add(Me.DGR_Nodes)
        Me.GRB_Nodes.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Nodes.Location = New System.Drawing.Point(4, 2)
        Me.GRB_Nodes.Name = "GRB_Nodes"
        Me.GRB_Nodes.Size = New System.Drawing.Size(470, 358)
        Me.GRB_Nodes.TabIndex = 2
        Me.GRB_Nodes.TabStop = False
        Me.GRB_Nodes.Text = "Nodes"
        '
        'BTNOk
        '
        Me.BTNOk.Id = "601daeda-d48b-4c07-a593-c2f4bb5b9f6f"
        Me.BTNOk.Location = New System.Drawing.Point(314, 366)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(75, 23)
        Me.BTNOk.TabIndex = 3
        Me.BTNOk.Text = "OK"
        '
        'BTNCancel
        '
        Me.BTNCancel.Id = "d88f2e3c-0618-470a-bd03-59c8e201aa22"
        Me.BTNCancel.Location = New System.Drawing.Point(394, 366)
        Me.BTNCancel.Name = "BTNCancel"
        Me.BTNCancel.Size = New System.Drawing.Size(75, 23)
        Me.BTNCancel.TabIndex = 4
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
        'FRM_Nodes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(478, 396)
        Me.Controls.Add(Me.BTNCancel)
        Me.Controls.Add(Me.BTNOk)
        Me.Controls.Add(Me.GRB_Nodes)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_Nodes"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "3D Nodes"
        Me.GRB_Nodes.ResumeLayout(False)
        Me.GRB_Nodes.PerformLayout()
        CType(Me.DGR_Nodes, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GRB_Nodes As System.Windows.Forms.GroupBox
    Friend WithEvents Col_Name As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_Index As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_X As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_Y As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_Z As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_Surface As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents DGR_Nodes As System.Windows.Forms.DataGridView
    Friend WithEvents BTNOk As Elegant.Ui.Button
    Friend WithEvents BTNCancel As Elegant.Ui.Button
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents FormFrameSkinner1 As Elegant.Ui.FormFrameSkinner
End Class
