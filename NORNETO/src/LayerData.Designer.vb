<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class LayerData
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
        Me.GRB_Borings = New System.Windows.Forms.GroupBox()
        Me.LST_Borings = New System.Windows.Forms.ListBox()
        Me.BTN_AddBoring = New System.Windows.Forms.Button()
        Me.GRB_Boring = New System.Windows.Forms.GroupBox()
        Me.LAB_Name = New System.Windows.Forms.Label()
        Me.TXT_Name = New System.Windows.Forms.TextBox()
        Me.LAB_X = New System.Windows.Forms.Label()
        Me.TXT_X = New System.Windows.Forms.TextBox()
        Me.LAB_Z = New System.Windows.Forms.Label()
        Me.TXT_Z = New System.Windows.Forms.TextBox()
        Me.LAB_U_L = New System.Windows.Forms.Label()
        Me.LAB_Info = New System.Windows.Forms.Label()
        Me.GRB_Layers = New System.Windows.Forms.GroupBox()
        Me.DGR = New System.Windows.Forms.DataGridView()
        Me.BTN_AddLayer = New System.Windows.Forms.Button()
        Me.BTN_DeleteLayer = New System.Windows.Forms.Button()
        Me.BTNOk = New System.Windows.Forms.Button()
        Me.BTNCancel = New System.Windows.Forms.Button()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.GRB_Borings.SuspendLayout()
        Me.GRB_Boring.SuspendLayout()
        Me.GRB_Layers.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GRB_Borings
        '
        Me.GRB_Borings.Controls.Add(Me.LST_Borings)
        Me.GRB_Borings.Controls.Add(Me.BTN_AddBoring)
        Me.GRB_Borings.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Borings.Location = New System.Drawing.Point(4, 2)
        Me.GRB_Borings.Name = "GRB_Borings"
        Me.GRB_Borings.Size = New System.Drawing.Size(150, 400)
        Me.GRB_Borings.TabIndex = 0
        Me.GRB_Borings.TabStop = False
        Me.GRB_Borings.Text = "Borings"
        '
        'LST_Borings
        '
        Me.LST_Borings.Location = New System.Drawing.Point(4, 16)
        Me.LST_Borings.Name = "LST_Borings"
        Me.LST_Borings.Size = New System.Drawing.Size(142, 340)
        Me.LST_Borings.TabIndex = 1
        Me.LST_Borings.FormattingEnabled = True
        Me.LST_Borings.HorizontalScrollbar = True
        '
        'BTN_AddBoring
        '
        Me.BTN_AddBoring.Location = New System.Drawing.Point(4, 362)
        Me.BTN_AddBoring.Name = "BTN_AddBoring"
        Me.BTN_AddBoring.Size = New System.Drawing.Size(142, 28)
        Me.BTN_AddBoring.TabIndex = 2
        Me.BTN_AddBoring.UseVisualStyleBackColor = False
        Me.BTN_AddBoring.Text = "Add boring"
        '
        'GRB_Boring
        '
        Me.GRB_Boring.Controls.Add(Me.LAB_Name)
        Me.GRB_Boring.Controls.Add(Me.TXT_Name)
        Me.GRB_Boring.Controls.Add(Me.LAB_X)
        Me.GRB_Boring.Controls.Add(Me.TXT_X)
        Me.GRB_Boring.Controls.Add(Me.LAB_Z)
        Me.GRB_Boring.Controls.Add(Me.TXT_Z)
        Me.GRB_Boring.Controls.Add(Me.LAB_U_L)
        Me.GRB_Boring.Controls.Add(Me.LAB_Info)
        Me.GRB_Boring.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Boring.Location = New System.Drawing.Point(160, 2)
        Me.GRB_Boring.Name = "GRB_Boring"
        Me.GRB_Boring.Size = New System.Drawing.Size(470, 70)
        Me.GRB_Boring.TabIndex = 3
        Me.GRB_Boring.TabStop = False
        Me.GRB_Boring.Text = "Boring"
        '
        'LAB_Name
        '
        Me.LAB_Name.Location = New System.Drawing.Point(8, 20)
        Me.LAB_Name.Name = "LAB_Name"
        Me.LAB_Name.Size = New System.Drawing.Size(50, 16)
        Me.LAB_Name.TabIndex = 4
        Me.LAB_Name.AutoSize = False
        Me.LAB_Name.Text = "Name"
        '
        'TXT_Name
        '
        Me.TXT_Name.Location = New System.Drawing.Point(60, 17)
        Me.TXT_Name.Name = "TXT_Name"
        Me.TXT_Name.Size = New System.Drawing.Size(150, 20)
        Me.TXT_Name.TabIndex = 5
        '
        'LAB_X
        '
        Me.LAB_X.Location = New System.Drawing.Point(220, 20)
        Me.LAB_X.Name = "LAB_X"
        Me.LAB_X.Size = New System.Drawing.Size(20, 16)
        Me.LAB_X.TabIndex = 6
        Me.LAB_X.AutoSize = False
        Me.LAB_X.Text = "X"
        '
        'TXT_X
        '
        Me.TXT_X.Location = New System.Drawing.Point(242, 17)
        Me.TXT_X.Name = "TXT_X"
        Me.TXT_X.Size = New System.Drawing.Size(60, 20)
        Me.TXT_X.TabIndex = 7
        '
        'LAB_Z
        '
        Me.LAB_Z.Location = New System.Drawing.Point(320, 20)
        Me.LAB_Z.Name = "LAB_Z"
        Me.LAB_Z.Size = New System.Drawing.Size(20, 16)
        Me.LAB_Z.TabIndex = 8
        Me.LAB_Z.AutoSize = False
        Me.LAB_Z.Text = "Z"
        '
        'TXT_Z
        '
        Me.TXT_Z.Location = New System.Drawing.Point(342, 17)
        Me.TXT_Z.Name = "TXT_Z"
        Me.TXT_Z.Size = New System.Drawing.Size(60, 20)
        Me.TXT_Z.TabIndex = 9
        '
        'LAB_U_L
        '
        Me.LAB_U_L.Location = New System.Drawing.Point(406, 20)
        Me.LAB_U_L.Name = "LAB_U_L"
        Me.LAB_U_L.Size = New System.Drawing.Size(50, 16)
        Me.LAB_U_L.TabIndex = 10
        Me.LAB_U_L.AutoSize = False
        Me.LAB_U_L.Text = ""
        '
        'LAB_Info
        '
        Me.LAB_Info.Location = New System.Drawing.Point(8, 44)
        Me.LAB_Info.Name = "LAB_Info"
        Me.LAB_Info.Size = New System.Drawing.Size(450, 16)
        Me.LAB_Info.TabIndex = 11
        Me.LAB_Info.AutoSize = False
        Me.LAB_Info.Text = "Layer top elevations from the top down; each layer ends at the top of the next."
        '
        'GRB_Layers
        '
        Me.GRB_Layers.Controls.Add(Me.DGR)
        Me.GRB_Layers.Controls.Add(Me.BTN_AddLayer)
        Me.GRB_Layers.Controls.Add(Me.BTN_DeleteLayer)
        Me.GRB_Layers.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Layers.Location = New System.Drawing.Point(160, 76)
        Me.GRB_Layers.Name = "GRB_Layers"
        Me.GRB_Layers.Size = New System.Drawing.Size(470, 326)
        Me.GRB_Layers.TabIndex = 12
        Me.GRB_Layers.TabStop = False
        Me.GRB_Layers.Text = "Layers"
        '
        'DGR
        '
        Me.DGR.Location = New System.Drawing.Point(6, 16)
        Me.DGR.Name = "DGR"
        Me.DGR.Size = New System.Drawing.Size(458, 270)
        Me.DGR.TabIndex = 13
        Me.DGR.AllowUserToAddRows = False
        Me.DGR.AllowUserToDeleteRows = False
        Me.DGR.RowHeadersWidth = 30
        Me.DGR.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.CellSelect
        '
        'BTN_AddLayer
        '
        Me.BTN_AddLayer.Location = New System.Drawing.Point(6, 292)
        Me.BTN_AddLayer.Name = "BTN_AddLayer"
        Me.BTN_AddLayer.Size = New System.Drawing.Size(100, 28)
        Me.BTN_AddLayer.TabIndex = 14
        Me.BTN_AddLayer.UseVisualStyleBackColor = False
        Me.BTN_AddLayer.Text = "Add layer"
        '
        'BTN_DeleteLayer
        '
        Me.BTN_DeleteLayer.Location = New System.Drawing.Point(112, 292)
        Me.BTN_DeleteLayer.Name = "BTN_DeleteLayer"
        Me.BTN_DeleteLayer.Size = New System.Drawing.Size(100, 28)
        Me.BTN_DeleteLayer.TabIndex = 15
        Me.BTN_DeleteLayer.UseVisualStyleBackColor = False
        Me.BTN_DeleteLayer.Text = "Delete layer"
        '
        'BTNOk
        '
        Me.BTNOk.Location = New System.Drawing.Point(484, 408)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(70, 33)
        Me.BTNOk.TabIndex = 16
        Me.BTNOk.UseVisualStyleBackColor = False
        Me.BTNOk.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BTNOk.Text = "OK"
        '
        'BTNCancel
        '
        Me.BTNCancel.Location = New System.Drawing.Point(560, 408)
        Me.BTNCancel.Name = "BTNCancel"
        Me.BTNCancel.Size = New System.Drawing.Size(70, 33)
        Me.BTNCancel.TabIndex = 17
        Me.BTNCancel.UseVisualStyleBackColor = False
        Me.BTNCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BTNCancel.Text = "Cancel"
        Me.BTNCancel.CausesValidation = False
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'LayerData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(636, 448)
        Me.Controls.Add(Me.BTNCancel)
        Me.Controls.Add(Me.BTNOk)
        Me.Controls.Add(Me.GRB_Layers)
        Me.Controls.Add(Me.GRB_Boring)
        Me.Controls.Add(Me.GRB_Borings)
        Me.CancelButton = Me.BTNCancel
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "LayerData"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Borings and soil layers"
        Me.GRB_Borings.ResumeLayout(False)
        Me.GRB_Boring.ResumeLayout(False)
        Me.GRB_Layers.ResumeLayout(False)
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GRB_Borings As System.Windows.Forms.GroupBox
    Friend WithEvents LST_Borings As System.Windows.Forms.ListBox
    Friend WithEvents BTN_AddBoring As System.Windows.Forms.Button
    Friend WithEvents GRB_Boring As System.Windows.Forms.GroupBox
    Friend WithEvents LAB_Name As System.Windows.Forms.Label
    Friend WithEvents TXT_Name As System.Windows.Forms.TextBox
    Friend WithEvents LAB_X As System.Windows.Forms.Label
    Friend WithEvents TXT_X As System.Windows.Forms.TextBox
    Friend WithEvents LAB_Z As System.Windows.Forms.Label
    Friend WithEvents TXT_Z As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_L As System.Windows.Forms.Label
    Friend WithEvents LAB_Info As System.Windows.Forms.Label
    Friend WithEvents GRB_Layers As System.Windows.Forms.GroupBox
    Friend WithEvents DGR As System.Windows.Forms.DataGridView
    Friend WithEvents BTN_AddLayer As System.Windows.Forms.Button
    Friend WithEvents BTN_DeleteLayer As System.Windows.Forms.Button
    Friend WithEvents BTNOk As System.Windows.Forms.Button
    Friend WithEvents BTNCancel As System.Windows.Forms.Button
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
End Class
