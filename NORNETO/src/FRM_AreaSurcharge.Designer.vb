<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_AreaSurcharge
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
        Me.LabelItems = New System.Windows.Forms.Label()
        Me.LST_Items = New System.Windows.Forms.ListBox()
        Me.LabelName = New System.Windows.Forms.Label()
        Me.TXT_Name = New Elegant.Ui.TextBox()
        Me.CHK_Perm = New Elegant.Ui.CheckBox()
        Me.LabelXY = New System.Windows.Forms.Label()
        Me.DGR_XY = New System.Windows.Forms.DataGridView()
        Me.LabelST = New System.Windows.Forms.Label()
        Me.DGR_ST = New System.Windows.Forms.DataGridView()
        Me.BTNOk = New System.Windows.Forms.Button()
        Me.BTNCancel = New System.Windows.Forms.Button()
        Me.COL_X = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_Y = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_ACT = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.COL_Z = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_qZ = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FormFrameSkinner1 = New Elegant.Ui.FormFrameSkinner()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGR_XY, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGR_ST, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'LabelItems
        '
        Me.LabelItems.AutoSize = True
        Me.LabelItems.Location = New System.Drawing.Point(9, 9)
        Me.LabelItems.Name = "LabelItems"
        Me.LabelItems.Size = New System.Drawing.Size(100, 13)
        Me.LabelItems.TabIndex = 0
        Me.LabelItems.Text = "Area surcharges"
        '
        'LST_Items
        '
        Me.LST_Items.FormattingEnabled = True
        Me.LST_Items.Location = New System.Drawing.Point(8, 26)
        Me.LST_Items.Name = "LST_Items"
        Me.LST_Items.Size = New System.Drawing.Size(130, 316)
        Me.LST_Items.TabIndex = 1
        '
        'LabelName
        '
        Me.LabelName.AutoSize = True
        Me.LabelName.Location = New System.Drawing.Point(150, 14)
        Me.LabelName.Name = "LabelName"
        Me.LabelName.Size = New System.Drawing.Size(35, 13)
        Me.LabelName.TabIndex = 2
        Me.LabelName.Text = "Name"
        '
        'TXT_Name
        '
        Me.TXT_Name.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Name.Id = "248ed569-e7dc-421d-b4a8-8ace2b8bba38"
        Me.TXT_Name.LabelText = ""
        Me.TXT_Name.Location = New System.Drawing.Point(220, 10)
        Me.TXT_Name.Name = "TXT_Name"
        Me.TXT_Name.Size = New System.Drawing.Size(220, 21)
        Me.TXT_Name.TabIndex = 3
        Me.TXT_Name.TextEditorWidth = 214
        '
        'CHK_Perm
        '
        Me.CHK_Perm.Id = "54602465-813e-4f84-b8a7-097c8cc5419c"
        Me.CHK_Perm.Location = New System.Drawing.Point(152, 36)
        Me.CHK_Perm.Name = "CHK_Perm"
        Me.CHK_Perm.Size = New System.Drawing.Size(300, 20)
        Me.CHK_Perm.TabIndex = 4
        Me.CHK_Perm.Text = "Load is permanent (otherwise variable)"
        '
        'LabelXY
        '
        Me.LabelXY.AutoSize = True
        Me.LabelXY.Location = New System.Drawing.Point(150, 62)
        Me.LabelXY.Name = "LabelXY"
        Me.LabelXY.Size = New System.Drawing.Size(150, 13)
        Me.LabelXY.TabIndex = 5
        Me.LabelXY.Text = "Plan outline (polygon points)"
        '
        'DGR_XY
        '
        Me.DGR_XY.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGR_XY.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_X, Me.COL_Y})
        Me.DGR_XY.RowHeadersWidth = 30
        Me.DGR_XY.Location = New System.Drawing.Point(150, 80)
        Me.DGR_XY.Name = "DGR_XY"
        Me.DGR_XY.Size = New System.Drawing.Size(150, 262)
        Me.DGR_XY.TabIndex = 6
        Me.DGR_XY.AllowUserToAddRows = True
        Me.DGR_XY.AllowUserToDeleteRows = True
        '
        'LabelST
        '
        Me.LabelST.AutoSize = True
        Me.LabelST.Location = New System.Drawing.Point(310, 62)
        Me.LabelST.Name = "LabelST"
        Me.LabelST.Size = New System.Drawing.Size(150, 13)
        Me.LabelST.TabIndex = 7
        Me.LabelST.Text = "Elevation and pressure per stage"
        '
        'DGR_ST
        '
        Me.DGR_ST.AllowUserToAddRows = False
        Me.DGR_ST.AllowUserToDeleteRows = False
        Me.DGR_ST.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGR_ST.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_ACT, Me.COL_Z, Me.COL_qZ})
        Me.DGR_ST.RowHeadersWidth = 30
        Me.DGR_ST.Location = New System.Drawing.Point(310, 80)
        Me.DGR_ST.Name = "DGR_ST"
        Me.DGR_ST.Size = New System.Drawing.Size(240, 262)
        Me.DGR_ST.TabIndex = 8
        '
        'BTNOk
        '
        Me.BTNOk.Location = New System.Drawing.Point(426, 350)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(58, 23)
        Me.BTNOk.TabIndex = 9
        Me.BTNOk.Text = "OK"
        Me.BTNOk.UseVisualStyleBackColor = True
        '
        'BTNCancel
        '
        Me.BTNCancel.Location = New System.Drawing.Point(492, 350)
        Me.BTNCancel.Name = "BTNCancel"
        Me.BTNCancel.Size = New System.Drawing.Size(58, 23)
        Me.BTNCancel.TabIndex = 10
        Me.BTNCancel.Text = "Cancel"
        Me.BTNCancel.CausesValidation = False
        Me.BTNCancel.UseVisualStyleBackColor = True
        '
        'COL_X
        '
        Me.COL_X.HeaderText = "X"
        Me.COL_X.Name = "COL_X"
        Me.COL_X.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_X.Width = 55
        '
        'COL_Y
        '
        Me.COL_Y.HeaderText = "Y"
        Me.COL_Y.Name = "COL_Y"
        Me.COL_Y.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_Y.Width = 55
        '
        'COL_ACT
        '
        Me.COL_ACT.FalseValue = "0"
        Me.COL_ACT.HeaderText = "Active"
        Me.COL_ACT.IndeterminateValue = "-1"
        Me.COL_ACT.Name = "COL_ACT"
        Me.COL_ACT.TrueValue = "1"
        Me.COL_ACT.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_ACT.Width = 50
        '
        'COL_Z
        '
        Me.COL_Z.HeaderText = "Z"
        Me.COL_Z.Name = "COL_Z"
        Me.COL_Z.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_Z.Width = 65
        '
        'COL_qZ
        '
        Me.COL_qZ.HeaderText = "qZ"
        Me.COL_qZ.Name = "COL_qZ"
        Me.COL_qZ.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_qZ.Width = 65
        '
        'FormFrameSkinner1
        '
        Me.FormFrameSkinner1.Form = Me
        '
        'FRM_AreaSurcharge
        '
        Me.AcceptButton = Me.BTNOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.BTNCancel
        Me.ClientSize = New System.Drawing.Size(558, 381)
        Me.Controls.Add(Me.LabelItems)
        Me.Controls.Add(Me.LST_Items)
        Me.Controls.Add(Me.LabelName)
        Me.Controls.Add(Me.TXT_Name)
        Me.Controls.Add(Me.CHK_Perm)
        Me.Controls.Add(Me.LabelXY)
        Me.Controls.Add(Me.DGR_XY)
        Me.Controls.Add(Me.LabelST)
        Me.Controls.Add(Me.DGR_ST)
        Me.Controls.Add(Me.BTNOk)
        Me.Controls.Add(Me.BTNCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_AreaSurcharge"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Uniform Area Surcharges"
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGR_XY, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGR_ST, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents LabelItems As System.Windows.Forms.Label
    Friend WithEvents LST_Items As System.Windows.Forms.ListBox
    Friend WithEvents LabelName As System.Windows.Forms.Label
    Friend WithEvents TXT_Name As Elegant.Ui.TextBox
    Friend WithEvents CHK_Perm As Elegant.Ui.CheckBox
    Friend WithEvents LabelXY As System.Windows.Forms.Label
    Friend WithEvents DGR_XY As System.Windows.Forms.DataGridView
    Friend WithEvents LabelST As System.Windows.Forms.Label
    Friend WithEvents DGR_ST As System.Windows.Forms.DataGridView
    Friend WithEvents BTNOk As System.Windows.Forms.Button
    Friend WithEvents BTNCancel As System.Windows.Forms.Button
    Friend WithEvents COL_X As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_Y As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_ACT As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents COL_Z As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_qZ As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FormFrameSkinner1 As Elegant.Ui.FormFrameSkinner
End Class
