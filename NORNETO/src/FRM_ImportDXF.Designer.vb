<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_ImportDXF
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
        Me.GRB_Place = New System.Windows.Forms.GroupBox()
        Me.RB_RightOnly = New System.Windows.Forms.RadioButton()
        Me.RB_LeftOnly = New System.Windows.Forms.RadioButton()
        Me.RB_OneWall = New System.Windows.Forms.RadioButton()
        Me.RB_TwoWalls = New System.Windows.Forms.RadioButton()
        Me.RB_NoChange = New System.Windows.Forms.RadioButton()
        Me.GRB_X = New System.Windows.Forms.GroupBox()
        Me.LAB_Xwall1 = New System.Windows.Forms.Label()
        Me.TXT_Xwall1 = New System.Windows.Forms.TextBox()
        Me.LAB_U_X1 = New System.Windows.Forms.Label()
        Me.LAB_Xwall2 = New System.Windows.Forms.Label()
        Me.TXT_Xwall2 = New System.Windows.Forms.TextBox()
        Me.LAB_U_X2 = New System.Windows.Forms.Label()
        Me.LAB_Limits = New System.Windows.Forms.Label()
        Me.BTNOk = New System.Windows.Forms.Button()
        Me.BTNCancel = New System.Windows.Forms.Button()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.GRB_Place.SuspendLayout()
        Me.GRB_X.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GRB_Place
        '
        Me.GRB_Place.Controls.Add(Me.RB_RightOnly)
        Me.GRB_Place.Controls.Add(Me.RB_LeftOnly)
        Me.GRB_Place.Controls.Add(Me.RB_OneWall)
        Me.GRB_Place.Controls.Add(Me.RB_TwoWalls)
        Me.GRB_Place.Controls.Add(Me.RB_NoChange)
        Me.GRB_Place.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Place.Location = New System.Drawing.Point(4, 2)
        Me.GRB_Place.Name = "GRB_Place"
        Me.GRB_Place.Size = New System.Drawing.Size(360, 146)
        Me.GRB_Place.TabIndex = 0
        Me.GRB_Place.TabStop = False
        Me.GRB_Place.Text = "Wall placement"
        '
        'RB_RightOnly
        '
        Me.RB_RightOnly.Location = New System.Drawing.Point(8, 18)
        Me.RB_RightOnly.Name = "RB_RightOnly"
        Me.RB_RightOnly.Size = New System.Drawing.Size(344, 20)
        Me.RB_RightOnly.TabIndex = 1
        Me.RB_RightOnly.AutoSize = False
        Me.RB_RightOnly.Text = "Wall at the left end, project to its right"
        '
        'RB_LeftOnly
        '
        Me.RB_LeftOnly.Location = New System.Drawing.Point(8, 42)
        Me.RB_LeftOnly.Name = "RB_LeftOnly"
        Me.RB_LeftOnly.Size = New System.Drawing.Size(344, 20)
        Me.RB_LeftOnly.TabIndex = 2
        Me.RB_LeftOnly.AutoSize = False
        Me.RB_LeftOnly.Text = "Wall at the right end, project to its left"
        '
        'RB_OneWall
        '
        Me.RB_OneWall.Location = New System.Drawing.Point(8, 66)
        Me.RB_OneWall.Name = "RB_OneWall"
        Me.RB_OneWall.Size = New System.Drawing.Size(344, 20)
        Me.RB_OneWall.TabIndex = 3
        Me.RB_OneWall.AutoSize = False
        Me.RB_OneWall.Text = "One wall at X1"
        '
        'RB_TwoWalls
        '
        Me.RB_TwoWalls.Location = New System.Drawing.Point(8, 90)
        Me.RB_TwoWalls.Name = "RB_TwoWalls"
        Me.RB_TwoWalls.Size = New System.Drawing.Size(344, 20)
        Me.RB_TwoWalls.TabIndex = 4
        Me.RB_TwoWalls.AutoSize = False
        Me.RB_TwoWalls.Text = "Two walls at X1 and X2, project between them"
        '
        'RB_NoChange
        '
        Me.RB_NoChange.Location = New System.Drawing.Point(8, 114)
        Me.RB_NoChange.Name = "RB_NoChange"
        Me.RB_NoChange.Size = New System.Drawing.Size(344, 20)
        Me.RB_NoChange.TabIndex = 5
        Me.RB_NoChange.AutoSize = False
        Me.RB_NoChange.Text = "Keep the stage surfaces as they are"
        '
        'GRB_X
        '
        Me.GRB_X.Controls.Add(Me.LAB_Xwall1)
        Me.GRB_X.Controls.Add(Me.TXT_Xwall1)
        Me.GRB_X.Controls.Add(Me.LAB_U_X1)
        Me.GRB_X.Controls.Add(Me.LAB_Xwall2)
        Me.GRB_X.Controls.Add(Me.TXT_Xwall2)
        Me.GRB_X.Controls.Add(Me.LAB_U_X2)
        Me.GRB_X.Controls.Add(Me.LAB_Limits)
        Me.GRB_X.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_X.Location = New System.Drawing.Point(4, 152)
        Me.GRB_X.Name = "GRB_X"
        Me.GRB_X.Size = New System.Drawing.Size(360, 96)
        Me.GRB_X.TabIndex = 6
        Me.GRB_X.TabStop = False
        Me.GRB_X.Text = "Wall positions"
        '
        'LAB_Xwall1
        '
        Me.LAB_Xwall1.Location = New System.Drawing.Point(8, 21)
        Me.LAB_Xwall1.Name = "LAB_Xwall1"
        Me.LAB_Xwall1.Size = New System.Drawing.Size(100, 16)
        Me.LAB_Xwall1.TabIndex = 7
        Me.LAB_Xwall1.AutoSize = False
        Me.LAB_Xwall1.Text = "Wall X1"
        '
        'TXT_Xwall1
        '
        Me.TXT_Xwall1.Location = New System.Drawing.Point(108, 18)
        Me.TXT_Xwall1.Name = "TXT_Xwall1"
        Me.TXT_Xwall1.Size = New System.Drawing.Size(90, 20)
        Me.TXT_Xwall1.TabIndex = 8
        '
        'LAB_U_X1
        '
        Me.LAB_U_X1.Location = New System.Drawing.Point(202, 21)
        Me.LAB_U_X1.Name = "LAB_U_X1"
        Me.LAB_U_X1.Size = New System.Drawing.Size(50, 16)
        Me.LAB_U_X1.TabIndex = 9
        Me.LAB_U_X1.AutoSize = False
        Me.LAB_U_X1.Text = ""
        '
        'LAB_Xwall2
        '
        Me.LAB_Xwall2.Location = New System.Drawing.Point(8, 45)
        Me.LAB_Xwall2.Name = "LAB_Xwall2"
        Me.LAB_Xwall2.Size = New System.Drawing.Size(100, 16)
        Me.LAB_Xwall2.TabIndex = 10
        Me.LAB_Xwall2.AutoSize = False
        Me.LAB_Xwall2.Text = "Wall X2"
        '
        'TXT_Xwall2
        '
        Me.TXT_Xwall2.Location = New System.Drawing.Point(108, 42)
        Me.TXT_Xwall2.Name = "TXT_Xwall2"
        Me.TXT_Xwall2.Size = New System.Drawing.Size(90, 20)
        Me.TXT_Xwall2.TabIndex = 11
        '
        'LAB_U_X2
        '
        Me.LAB_U_X2.Location = New System.Drawing.Point(202, 45)
        Me.LAB_U_X2.Name = "LAB_U_X2"
        Me.LAB_U_X2.Size = New System.Drawing.Size(50, 16)
        Me.LAB_U_X2.TabIndex = 12
        Me.LAB_U_X2.AutoSize = False
        Me.LAB_U_X2.Text = ""
        '
        'LAB_Limits
        '
        Me.LAB_Limits.Location = New System.Drawing.Point(8, 70)
        Me.LAB_Limits.Name = "LAB_Limits"
        Me.LAB_Limits.Size = New System.Drawing.Size(344, 16)
        Me.LAB_Limits.TabIndex = 13
        Me.LAB_Limits.AutoSize = False
        Me.LAB_Limits.Text = ""
        '
        'BTNOk
        '
        Me.BTNOk.Location = New System.Drawing.Point(218, 254)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(70, 33)
        Me.BTNOk.TabIndex = 14
        Me.BTNOk.UseVisualStyleBackColor = False
        Me.BTNOk.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BTNOk.Text = "OK"
        '
        'BTNCancel
        '
        Me.BTNCancel.Location = New System.Drawing.Point(294, 254)
        Me.BTNCancel.Name = "BTNCancel"
        Me.BTNCancel.Size = New System.Drawing.Size(70, 33)
        Me.BTNCancel.TabIndex = 15
        Me.BTNCancel.UseVisualStyleBackColor = False
        Me.BTNCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BTNCancel.Text = "Cancel"
        Me.BTNCancel.CausesValidation = False
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'FRM_ImportDXF
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(370, 292)
        Me.Controls.Add(Me.BTNCancel)
        Me.Controls.Add(Me.BTNOk)
        Me.Controls.Add(Me.GRB_X)
        Me.Controls.Add(Me.GRB_Place)
        Me.AcceptButton = Me.BTNOk
        Me.CancelButton = Me.BTNCancel
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_ImportDXF"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "DXF import: wall placement"
        Me.GRB_Place.ResumeLayout(False)
        Me.GRB_X.ResumeLayout(False)
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GRB_Place As System.Windows.Forms.GroupBox
    Friend WithEvents RB_RightOnly As System.Windows.Forms.RadioButton
    Friend WithEvents RB_LeftOnly As System.Windows.Forms.RadioButton
    Friend WithEvents RB_OneWall As System.Windows.Forms.RadioButton
    Friend WithEvents RB_TwoWalls As System.Windows.Forms.RadioButton
    Friend WithEvents RB_NoChange As System.Windows.Forms.RadioButton
    Friend WithEvents GRB_X As System.Windows.Forms.GroupBox
    Friend WithEvents LAB_Xwall1 As System.Windows.Forms.Label
    Friend WithEvents TXT_Xwall1 As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_X1 As System.Windows.Forms.Label
    Friend WithEvents LAB_Xwall2 As System.Windows.Forms.Label
    Friend WithEvents TXT_Xwall2 As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_X2 As System.Windows.Forms.Label
    Friend WithEvents LAB_Limits As System.Windows.Forms.Label
    Friend WithEvents BTNOk As System.Windows.Forms.Button
    Friend WithEvents BTNCancel As System.Windows.Forms.Button
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
End Class
