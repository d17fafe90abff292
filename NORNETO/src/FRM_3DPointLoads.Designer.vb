<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_3DPointLoads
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
        Me.LabelX = New System.Windows.Forms.Label()
        Me.TXT_X = New Elegant.Ui.TextBox()
        Me.LAB_UL1 = New System.Windows.Forms.Label()
        Me.LabelY = New System.Windows.Forms.Label()
        Me.TXT_Y = New Elegant.Ui.TextBox()
        Me.LAB_UL2 = New System.Windows.Forms.Label()
        Me.CHK_Perm = New Elegant.Ui.CheckBox()
        Me.LabelST = New System.Windows.Forms.Label()
        Me.DGR_ST = New System.Windows.Forms.DataGridView()
        Me.BTNOk = New System.Windows.Forms.Button()
        Me.BTNCancel = New System.Windows.Forms.Button()
        Me.COL_ACT = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.COL_Z = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_Pz = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FormFrameSkinner1 = New Elegant.Ui.FormFrameSkinner()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.LabelItems.Text = "Point loads"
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
        Me.TXT_Name.Id = "9a1d61e3-4357-4382-b1bd-132cb4051928"
        Me.TXT_Name.LabelText = ""
        Me.TXT_Name.Location = New System.Drawing.Point(250, 10)
        Me.TXT_Name.Name = "TXT_Name"
        Me.TXT_Name.Size = New System.Drawing.Size(200, 21)
        Me.TXT_Name.TabIndex = 3
        Me.TXT_Name.TextEditorWidth = 194
        '
        'LabelX
        '
        Me.LabelX.AutoSize = True
        Me.LabelX.Location = New System.Drawing.Point(150, 41)
        Me.LabelX.Name = "LabelX"
        Me.LabelX.Size = New System.Drawing.Size(90, 13)
        Me.LabelX.TabIndex = 4
        Me.LabelX.Text = "X"
        '
        'TXT_X
        '
        Me.TXT_X.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_X.Id = "4fa08369-bd2a-48a0-a178-1c16b83c2231"
        Me.TXT_X.LabelText = ""
        Me.TXT_X.Location = New System.Drawing.Point(250, 37)
        Me.TXT_X.Name = "TXT_X"
        Me.TXT_X.Size = New System.Drawing.Size(90, 21)
        Me.TXT_X.TabIndex = 5
        Me.TXT_X.TextEditorWidth = 84
        '
        'LAB_UL1
        '
        Me.LAB_UL1.AutoSize = True
        Me.LAB_UL1.Location = New System.Drawing.Point(346, 41)
        Me.LAB_UL1.Name = "LAB_UL1"
        Me.LAB_UL1.Size = New System.Drawing.Size(30, 13)
        Me.LAB_UL1.TabIndex = 6
        Me.LAB_UL1.Text = ""
        '
        'LabelY
        '
        Me.LabelY.AutoSize = True
        Me.LabelY.Location = New System.Drawing.Point(150, 68)
        Me.LabelY.Name = "LabelY"
        Me.LabelY.Size = New System.Drawing.Size(90, 13)
        Me.LabelY.TabIndex = 7
        Me.LabelY.Text = "Y"
        '
        'TXT_Y
        '
        Me.TXT_Y.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Y.Id = "8490c0bf-6de3-45ad-b359-4f6287f560ee"
        Me.TXT_Y.LabelText = ""
        Me.TXT_Y.Location = New System.Drawing.Point(250, 64)
        Me.TXT_Y.Name = "TXT_Y"
        Me.TXT_Y.Size = New System.Drawing.Size(90, 21)
        Me.TXT_Y.TabIndex = 8
        Me.TXT_Y.TextEditorWidth = 84
        '
        'LAB_UL2
        '
        Me.LAB_UL2.AutoSize = True
        Me.LAB_UL2.Location = New System.Drawing.Point(346, 68)
        Me.LAB_UL2.Name = "LAB_UL2"
        Me.LAB_UL2.Size = New System.Drawing.Size(30, 13)
        Me.LAB_UL2.TabIndex = 9
        Me.LAB_UL2.Text = ""
        '
        'CHK_Perm
        '
        Me.CHK_Perm.Id = "62c3b705-7626-4712-8f27-75ee8938273b"
        Me.CHK_Perm.Location = New System.Drawing.Point(152, 92)
        Me.CHK_Perm.Name = "CHK_Perm"
        Me.CHK_Perm.Size = New System.Drawing.Size(300, 20)
        Me.CHK_Perm.TabIndex = 10
        Me.CHK_Perm.Text = "Load is permanent (otherwise variable)"
        '
        'LabelST
        '
        Me.LabelST.AutoSize = True
        Me.LabelST.Location = New System.Drawing.Point(150, 118)
        Me.LabelST.Name = "LabelST"
        Me.LabelST.Size = New System.Drawing.Size(200, 13)
        Me.LabelST.TabIndex = 11
        Me.LabelST.Text = "Elevation and load per stage"
        '
        'DGR_ST
        '
        Me.DGR_ST.AllowUserToAddRows = False
        Me.DGR_ST.AllowUserToDeleteRows = False
        Me.DGR_ST.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGR_ST.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_ACT, Me.COL_Z, Me.COL_Pz})
        Me.DGR_ST.RowHeadersWidth = 30
        Me.DGR_ST.Location = New System.Drawing.Point(150, 136)
        Me.DGR_ST.Name = "DGR_ST"
        Me.DGR_ST.Size = New System.Drawing.Size(300, 206)
        Me.DGR_ST.TabIndex = 12
        '
        'BTNOk
        '
        Me.BTNOk.Location = New System.Drawing.Point(326, 350)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(58, 23)
        Me.BTNOk.TabIndex = 13
        Me.BTNOk.Text = "OK"
        Me.BTNOk.UseVisualStyleBackColor = True
        '
        'BTNCancel
        '
        Me.BTNCancel.Location = New System.Drawing.Point(392, 350)
        Me.BTNCancel.Name = "BTNCancel"
        Me.BTNCancel.Size = New System.Drawing.Size(58, 23)
        Me.BTNCancel.TabIndex = 14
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
        Me.COL_ACT.Width = 50
        '
        'COL_Z
        '
        Me.COL_Z.HeaderText = "Z"
        Me.COL_Z.Name = "COL_Z"
        Me.COL_Z.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_Z.Width = 90
        '
        'COL_Pz
        '
        Me.COL_Pz.HeaderText = "Pz"
        Me.COL_Pz.Name = "COL_Pz"
        Me.COL_Pz.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_Pz.Width = 90
        '
        'FormFrameSkinner1
        '
        Me.FormFrameSkinner1.Form = Me
        '
        'FRM_3DPointLoads
        '
        Me.AcceptButton = Me.BTNOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.BTNCancel
        Me.ClientSize = New System.Drawing.Size(458, 381)
        Me.Controls.Add(Me.LabelItems)
        Me.Controls.Add(Me.LST_Items)
        Me.Controls.Add(Me.LabelName)
        Me.Controls.Add(Me.TXT_Name)
        Me.Controls.Add(Me.LabelX)
        Me.Controls.Add(Me.TXT_X)
        Me.Controls.Add(Me.LAB_UL1)
        Me.Controls.Add(Me.LabelY)
        Me.Controls.Add(Me.TXT_Y)
        Me.Controls.Add(Me.LAB_UL2)
        Me.Controls.Add(Me.CHK_Perm)
        Me.Controls.Add(Me.LabelST)
        Me.Controls.Add(Me.DGR_ST)
        Me.Controls.Add(Me.BTNOk)
        Me.Controls.Add(Me.BTNCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_3DPointLoads"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "3D Point Loads"
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGR_ST, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents LabelItems As System.Windows.Forms.Label
    Friend WithEvents LST_Items As System.Windows.Forms.ListBox
    Friend WithEvents LabelName As System.Windows.Forms.Label
    Friend WithEvents TXT_Name As Elegant.Ui.TextBox
    Friend WithEvents LabelX As System.Windows.Forms.Label
    Friend WithEvents TXT_X As Elegant.Ui.TextBox
    Friend WithEvents LAB_UL1 As System.Windows.Forms.Label
    Friend WithEvents LabelY As System.Windows.Forms.Label
    Friend WithEvents TXT_Y As Elegant.Ui.TextBox
    Friend WithEvents LAB_UL2 As System.Windows.Forms.Label
    Friend WithEvents CHK_Perm As Elegant.Ui.CheckBox
    Friend WithEvents LabelST As System.Windows.Forms.Label
    Friend WithEvents DGR_ST As System.Windows.Forms.DataGridView
    Friend WithEvents BTNOk As System.Windows.Forms.Button
    Friend WithEvents BTNCancel As System.Windows.Forms.Button
    Friend WithEvents COL_ACT As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents COL_Z As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_Pz As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FormFrameSkinner1 As Elegant.Ui.FormFrameSkinner
End Class
