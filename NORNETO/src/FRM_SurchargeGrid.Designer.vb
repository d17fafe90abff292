<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_SurchargeGrid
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
        Me.LabelZ = New System.Windows.Forms.Label()
        Me.TXT_Z = New Elegant.Ui.TextBox()
        Me.LAB_UL3 = New System.Windows.Forms.Label()
        Me.LabelNx = New System.Windows.Forms.Label()
        Me.TXT_Nx = New Elegant.Ui.TextBox()
        Me.LabelNy = New System.Windows.Forms.Label()
        Me.TXT_Ny = New Elegant.Ui.TextBox()
        Me.LabelDx = New System.Windows.Forms.Label()
        Me.TXT_Dx = New Elegant.Ui.TextBox()
        Me.LAB_UL4 = New System.Windows.Forms.Label()
        Me.LabelDy = New System.Windows.Forms.Label()
        Me.TXT_Dy = New Elegant.Ui.TextBox()
        Me.LAB_UL5 = New System.Windows.Forms.Label()
        Me.DGR_ACT = New System.Windows.Forms.DataGridView()
        Me.BTNOk = New System.Windows.Forms.Button()
        Me.BTNCancel = New System.Windows.Forms.Button()
        Me.COL_ACT = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.FormFrameSkinner1 = New Elegant.Ui.FormFrameSkinner()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGR_ACT, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.LabelItems.Text = "Surcharge grids"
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
        Me.TXT_Name.Id = "7f44d17e-7408-4978-a921-99c65badecb8"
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
        Me.LabelX.Text = "Origin X"
        '
        'TXT_X
        '
        Me.TXT_X.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_X.Id = "8d50b617-eab1-497a-b95a-a37448c4a92b"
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
        Me.LabelY.Text = "Origin Y"
        '
        'TXT_Y
        '
        Me.TXT_Y.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Y.Id = "1762e19a-0d76-4859-a0e1-fa99c380303a"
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
        'LabelZ
        '
        Me.LabelZ.AutoSize = True
        Me.LabelZ.Location = New System.Drawing.Point(150, 95)
        Me.LabelZ.Name = "LabelZ"
        Me.LabelZ.Size = New System.Drawing.Size(90, 13)
        Me.LabelZ.TabIndex = 10
        Me.LabelZ.Text = "Elevation Z"
        '
        'TXT_Z
        '
        Me.TXT_Z.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Z.Id = "7a01416d-bf8c-4d34-9723-374398387a08"
        Me.TXT_Z.LabelText = ""
        Me.TXT_Z.Location = New System.Drawing.Point(250, 91)
        Me.TXT_Z.Name = "TXT_Z"
        Me.TXT_Z.Size = New System.Drawing.Size(90, 21)
        Me.TXT_Z.TabIndex = 11
        Me.TXT_Z.TextEditorWidth = 84
        '
        'LAB_UL3
        '
        Me.LAB_UL3.AutoSize = True
        Me.LAB_UL3.Location = New System.Drawing.Point(346, 95)
        Me.LAB_UL3.Name = "LAB_UL3"
        Me.LAB_UL3.Size = New System.Drawing.Size(30, 13)
        Me.LAB_UL3.TabIndex = 12
        Me.LAB_UL3.Text = ""
        '
        'LabelNx
        '
        Me.LabelNx.AutoSize = True
        Me.LabelNx.Location = New System.Drawing.Point(150, 122)
        Me.LabelNx.Name = "LabelNx"
        Me.LabelNx.Size = New System.Drawing.Size(90, 13)
        Me.LabelNx.TabIndex = 13
        Me.LabelNx.Text = "Points along X"
        '
        'TXT_Nx
        '
        Me.TXT_Nx.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Nx.Id = "9d5acd20-8220-42cb-a002-7d2c4faa024b"
        Me.TXT_Nx.LabelText = ""
        Me.TXT_Nx.Location = New System.Drawing.Point(250, 118)
        Me.TXT_Nx.Name = "TXT_Nx"
        Me.TXT_Nx.Size = New System.Drawing.Size(90, 21)
        Me.TXT_Nx.TabIndex = 14
        Me.TXT_Nx.TextEditorWidth = 84
        '
        'LabelNy
        '
        Me.LabelNy.AutoSize = True
        Me.LabelNy.Location = New System.Drawing.Point(150, 149)
        Me.LabelNy.Name = "LabelNy"
        Me.LabelNy.Size = New System.Drawing.Size(90, 13)
        Me.LabelNy.TabIndex = 15
        Me.LabelNy.Text = "Points along Y"
        '
        'TXT_Ny
        '
        Me.TXT_Ny.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Ny.Id = "befe8de5-378f-4534-97e3-7567580bb2c7"
        Me.TXT_Ny.LabelText = ""
        Me.TXT_Ny.Location = New System.Drawing.Point(250, 145)
        Me.TXT_Ny.Name = "TXT_Ny"
        Me.TXT_Ny.Size = New System.Drawing.Size(90, 21)
        Me.TXT_Ny.TabIndex = 16
        Me.TXT_Ny.TextEditorWidth = 84
        '
        'LabelDx
        '
        Me.LabelDx.AutoSize = True
        Me.LabelDx.Location = New System.Drawing.Point(150, 176)
        Me.LabelDx.Name = "LabelDx"
        Me.LabelDx.Size = New System.Drawing.Size(90, 13)
        Me.LabelDx.TabIndex = 17
        Me.LabelDx.Text = "Spacing Dx"
        '
        'TXT_Dx
        '
        Me.TXT_Dx.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Dx.Id = "22500042-96fb-4b2e-a9c5-557f4c03b0f1"
        Me.TXT_Dx.LabelText = ""
        Me.TXT_Dx.Location = New System.Drawing.Point(250, 172)
        Me.TXT_Dx.Name = "TXT_Dx"
        Me.TXT_Dx.Size = New System.Drawing.Size(90, 21)
        Me.TXT_Dx.TabIndex = 18
        Me.TXT_Dx.TextEditorWidth = 84
        '
        'LAB_UL4
        '
        Me.LAB_UL4.AutoSize = True
        Me.LAB_UL4.Location = New System.Drawing.Point(346, 176)
        Me.LAB_UL4.Name = "LAB_UL4"
        Me.LAB_UL4.Size = New System.Drawing.Size(30, 13)
        Me.LAB_UL4.TabIndex = 19
        Me.LAB_UL4.Text = ""
        '
        'LabelDy
        '
        Me.LabelDy.AutoSize = True
        Me.LabelDy.Location = New System.Drawing.Point(150, 203)
        Me.LabelDy.Name = "LabelDy"
        Me.LabelDy.Size = New System.Drawing.Size(90, 13)
        Me.LabelDy.TabIndex = 20
        Me.LabelDy.Text = "Spacing Dy"
        '
        'TXT_Dy
        '
        Me.TXT_Dy.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Dy.Id = "95542248-12b6-433e-a46b-7c42380c310f"
        Me.TXT_Dy.LabelText = ""
        Me.TXT_Dy.Location = New System.Drawing.Point(250, 199)
        Me.TXT_Dy.Name = "TXT_Dy"
        Me.TXT_Dy.Size = New System.Drawing.Size(90, 21)
        Me.TXT_Dy.TabIndex = 21
        Me.TXT_Dy.TextEditorWidth = 84
        '
        'LAB_UL5
        '
        Me.LAB_UL5.AutoSize = True
        Me.LAB_UL5.Location = New System.Drawing.Point(346, 203)
        Me.LAB_UL5.Name = "LAB_UL5"
        Me.LAB_UL5.Size = New System.Drawing.Size(30, 13)
        Me.LAB_UL5.TabIndex = 22
        Me.LAB_UL5.Text = ""
        '
        'DGR_ACT
        '
        Me.DGR_ACT.AllowUserToAddRows = False
        Me.DGR_ACT.AllowUserToDeleteRows = False
        Me.DGR_ACT.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGR_ACT.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_ACT})
        Me.DGR_ACT.RowHeadersWidth = 30
        Me.DGR_ACT.Location = New System.Drawing.Point(390, 37)
        Me.DGR_ACT.Name = "DGR_ACT"
        Me.DGR_ACT.Size = New System.Drawing.Size(120, 305)
        Me.DGR_ACT.TabIndex = 23
        '
        'BTNOk
        '
        Me.BTNOk.Location = New System.Drawing.Point(386, 350)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(58, 23)
        Me.BTNOk.TabIndex = 24
        Me.BTNOk.Text = "OK"
        Me.BTNOk.UseVisualStyleBackColor = True
        '
        'BTNCancel
        '
        Me.BTNCancel.Location = New System.Drawing.Point(452, 350)
        Me.BTNCancel.Name = "BTNCancel"
        Me.BTNCancel.Size = New System.Drawing.Size(58, 23)
        Me.BTNCancel.TabIndex = 25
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
        'FRM_SurchargeGrid
        '
        Me.AcceptButton = Me.BTNOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.BTNCancel
        Me.ClientSize = New System.Drawing.Size(518, 381)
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
        Me.Controls.Add(Me.LabelZ)
        Me.Controls.Add(Me.TXT_Z)
        Me.Controls.Add(Me.LAB_UL3)
        Me.Controls.Add(Me.LabelNx)
        Me.Controls.Add(Me.TXT_Nx)
        Me.Controls.Add(Me.LabelNy)
        Me.Controls.Add(Me.TXT_Ny)
        Me.Controls.Add(Me.LabelDx)
        Me.Controls.Add(Me.TXT_Dx)
        Me.Controls.Add(Me.LAB_UL4)
        Me.Controls.Add(Me.LabelDy)
        Me.Controls.Add(Me.TXT_Dy)
        Me.Controls.Add(Me.LAB_UL5)
        Me.Controls.Add(Me.DGR_ACT)
        Me.Controls.Add(Me.BTNOk)
        Me.Controls.Add(Me.BTNCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_SurchargeGrid"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Surcharge Grids"
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGR_ACT, System.ComponentModel.ISupportInitialize).EndInit()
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
    Friend WithEvents LabelZ As System.Windows.Forms.Label
    Friend WithEvents TXT_Z As Elegant.Ui.TextBox
    Friend WithEvents LAB_UL3 As System.Windows.Forms.Label
    Friend WithEvents LabelNx As System.Windows.Forms.Label
    Friend WithEvents TXT_Nx As Elegant.Ui.TextBox
    Friend WithEvents LabelNy As System.Windows.Forms.Label
    Friend WithEvents TXT_Ny As Elegant.Ui.TextBox
    Friend WithEvents LabelDx As System.Windows.Forms.Label
    Friend WithEvents TXT_Dx As Elegant.Ui.TextBox
    Friend WithEvents LAB_UL4 As System.Windows.Forms.Label
    Friend WithEvents LabelDy As System.Windows.Forms.Label
    Friend WithEvents TXT_Dy As Elegant.Ui.TextBox
    Friend WithEvents LAB_UL5 As System.Windows.Forms.Label
    Friend WithEvents DGR_ACT As System.Windows.Forms.DataGridView
    Friend WithEvents BTNOk As System.Windows.Forms.Button
    Friend WithEvents BTNCancel As System.Windows.Forms.Button
    Friend WithEvents COL_ACT As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents FormFrameSkinner1 As Elegant.Ui.FormFrameSkinner
End Class
