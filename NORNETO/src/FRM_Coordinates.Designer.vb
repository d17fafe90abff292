<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_Coordinates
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
        Me.GRB_Point = New System.Windows.Forms.GroupBox()
        Me.LAB_X = New System.Windows.Forms.Label()
        Me.TXT_X = New System.Windows.Forms.TextBox()
        Me.LAB_U_X = New System.Windows.Forms.Label()
        Me.LAB_Z = New System.Windows.Forms.Label()
        Me.TXT_Z = New System.Windows.Forms.TextBox()
        Me.LAB_U_Z = New System.Windows.Forms.Label()
        Me.LAB_Limits = New System.Windows.Forms.Label()
        Me.BTNOk = New System.Windows.Forms.Button()
        Me.BTNCancel = New System.Windows.Forms.Button()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.GRB_Point.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GRB_Point
        '
        Me.GRB_Point.Controls.Add(Me.LAB_X)
        Me.GRB_Point.Controls.Add(Me.TXT_X)
        Me.GRB_Point.Controls.Add(Me.LAB_U_X)
        Me.GRB_Point.Controls.Add(Me.LAB_Z)
        Me.GRB_Point.Controls.Add(Me.TXT_Z)
        Me.GRB_Point.Controls.Add(Me.LAB_U_Z)
        Me.GRB_Point.Controls.Add(Me.LAB_Limits)
        Me.GRB_Point.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Point.Location = New System.Drawing.Point(4, 2)
        Me.GRB_Point.Name = "GRB_Point"
        Me.GRB_Point.Size = New System.Drawing.Size(270, 100)
        Me.GRB_Point.TabIndex = 0
        Me.GRB_Point.TabStop = False
        Me.GRB_Point.Text = "Point coordinates"
        '
        'LAB_X
        '
        Me.LAB_X.Location = New System.Drawing.Point(8, 23)
        Me.LAB_X.Name = "LAB_X"
        Me.LAB_X.Size = New System.Drawing.Size(100, 16)
        Me.LAB_X.TabIndex = 1
        Me.LAB_X.AutoSize = False
        Me.LAB_X.Text = "X"
        '
        'TXT_X
        '
        Me.TXT_X.Location = New System.Drawing.Point(108, 20)
        Me.TXT_X.Name = "TXT_X"
        Me.TXT_X.Size = New System.Drawing.Size(90, 20)
        Me.TXT_X.TabIndex = 2
        '
        'LAB_U_X
        '
        Me.LAB_U_X.Location = New System.Drawing.Point(202, 23)
        Me.LAB_U_X.Name = "LAB_U_X"
        Me.LAB_U_X.Size = New System.Drawing.Size(50, 16)
        Me.LAB_U_X.TabIndex = 3
        Me.LAB_U_X.AutoSize = False
        Me.LAB_U_X.Text = ""
        '
        'LAB_Z
        '
        Me.LAB_Z.Location = New System.Drawing.Point(8, 47)
        Me.LAB_Z.Name = "LAB_Z"
        Me.LAB_Z.Size = New System.Drawing.Size(100, 16)
        Me.LAB_Z.TabIndex = 4
        Me.LAB_Z.AutoSize = False
        Me.LAB_Z.Text = "Z (elevation)"
        '
        'TXT_Z
        '
        Me.TXT_Z.Location = New System.Drawing.Point(108, 44)
        Me.TXT_Z.Name = "TXT_Z"
        Me.TXT_Z.Size = New System.Drawing.Size(90, 20)
        Me.TXT_Z.TabIndex = 5
        '
        'LAB_U_Z
        '
        Me.LAB_U_Z.Location = New System.Drawing.Point(202, 47)
        Me.LAB_U_Z.Name = "LAB_U_Z"
        Me.LAB_U_Z.Size = New System.Drawing.Size(50, 16)
        Me.LAB_U_Z.TabIndex = 6
        Me.LAB_U_Z.AutoSize = False
        Me.LAB_U_Z.Text = ""
        '
        'LAB_Limits
        '
        Me.LAB_Limits.Location = New System.Drawing.Point(8, 70)
        Me.LAB_Limits.Name = "LAB_Limits"
        Me.LAB_Limits.Size = New System.Drawing.Size(254, 26)
        Me.LAB_Limits.TabIndex = 7
        Me.LAB_Limits.AutoSize = False
        Me.LAB_Limits.Text = ""
        '
        'BTNOk
        '
        Me.BTNOk.Location = New System.Drawing.Point(128, 108)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(70, 33)
        Me.BTNOk.TabIndex = 8
        Me.BTNOk.UseVisualStyleBackColor = False
        Me.BTNOk.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BTNOk.Text = "OK"
        '
        'BTNCancel
        '
        Me.BTNCancel.Location = New System.Drawing.Point(204, 108)
        Me.BTNCancel.Name = "BTNCancel"
        Me.BTNCancel.Size = New System.Drawing.Size(70, 33)
        Me.BTNCancel.TabIndex = 9
        Me.BTNCancel.UseVisualStyleBackColor = False
        Me.BTNCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BTNCancel.Text = "Cancel"
        Me.BTNCancel.CausesValidation = False
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'FRM_Coordinates
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(280, 146)
        Me.Controls.Add(Me.BTNCancel)
        Me.Controls.Add(Me.BTNOk)
        Me.Controls.Add(Me.GRB_Point)
        Me.AcceptButton = Me.BTNOk
        Me.CancelButton = Me.BTNCancel
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_Coordinates"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Edit point"
        Me.GRB_Point.ResumeLayout(False)
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GRB_Point As System.Windows.Forms.GroupBox
    Friend WithEvents LAB_X As System.Windows.Forms.Label
    Friend WithEvents TXT_X As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_X As System.Windows.Forms.Label
    Friend WithEvents LAB_Z As System.Windows.Forms.Label
    Friend WithEvents TXT_Z As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Z As System.Windows.Forms.Label
    Friend WithEvents LAB_Limits As System.Windows.Forms.Label
    Friend WithEvents BTNOk As System.Windows.Forms.Button
    Friend WithEvents BTNCancel As System.Windows.Forms.Button
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
End Class
