<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_LEVEL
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
        Me.GRB_Level = New System.Windows.Forms.GroupBox()
        Me.LAB_Side = New System.Windows.Forms.Label()
        Me.LAB_EL = New System.Windows.Forms.Label()
        Me.TXT_EL = New System.Windows.Forms.TextBox()
        Me.LAB_U_L = New System.Windows.Forms.Label()
        Me.GRB_Stages = New System.Windows.Forms.GroupBox()
        Me.RB_ThisStage = New System.Windows.Forms.RadioButton()
        Me.RB_AllStages = New System.Windows.Forms.RadioButton()
        Me.RB_FromTo = New System.Windows.Forms.RadioButton()
        Me.TXT_Pr1 = New System.Windows.Forms.TextBox()
        Me.LAB_To = New System.Windows.Forms.Label()
        Me.TXT_Pr2 = New System.Windows.Forms.TextBox()
        Me.BTNOk = New System.Windows.Forms.Button()
        Me.BTNCancel = New System.Windows.Forms.Button()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.GRB_Level.SuspendLayout()
        Me.GRB_Stages.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GRB_Level
        '
        Me.GRB_Level.Controls.Add(Me.LAB_Side)
        Me.GRB_Level.Controls.Add(Me.LAB_EL)
        Me.GRB_Level.Controls.Add(Me.TXT_EL)
        Me.GRB_Level.Controls.Add(Me.LAB_U_L)
        Me.GRB_Level.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Level.Location = New System.Drawing.Point(4, 2)
        Me.GRB_Level.Name = "GRB_Level"
        Me.GRB_Level.Size = New System.Drawing.Size(300, 76)
        Me.GRB_Level.TabIndex = 0
        Me.GRB_Level.TabStop = False
        Me.GRB_Level.Text = "Level"
        '
        'LAB_Side
        '
        Me.LAB_Side.Location = New System.Drawing.Point(8, 18)
        Me.LAB_Side.Name = "LAB_Side"
        Me.LAB_Side.Size = New System.Drawing.Size(284, 16)
        Me.LAB_Side.TabIndex = 1
        Me.LAB_Side.AutoSize = False
        Me.LAB_Side.Text = "Left (retained side) ground surface"
        '
        'LAB_EL
        '
        Me.LAB_EL.Location = New System.Drawing.Point(8, 45)
        Me.LAB_EL.Name = "LAB_EL"
        Me.LAB_EL.Size = New System.Drawing.Size(110, 16)
        Me.LAB_EL.TabIndex = 2
        Me.LAB_EL.AutoSize = False
        Me.LAB_EL.Text = "Elevation"
        '
        'TXT_EL
        '
        Me.TXT_EL.Location = New System.Drawing.Point(120, 42)
        Me.TXT_EL.Name = "TXT_EL"
        Me.TXT_EL.Size = New System.Drawing.Size(90, 20)
        Me.TXT_EL.TabIndex = 3
        '
        'LAB_U_L
        '
        Me.LAB_U_L.Location = New System.Drawing.Point(214, 45)
        Me.LAB_U_L.Name = "LAB_U_L"
        Me.LAB_U_L.Size = New System.Drawing.Size(60, 16)
        Me.LAB_U_L.TabIndex = 4
        Me.LAB_U_L.AutoSize = False
        Me.LAB_U_L.Text = ""
        '
        'GRB_Stages
        '
        Me.GRB_Stages.Controls.Add(Me.RB_ThisStage)
        Me.GRB_Stages.Controls.Add(Me.RB_AllStages)
        Me.GRB_Stages.Controls.Add(Me.RB_FromTo)
        Me.GRB_Stages.Controls.Add(Me.TXT_Pr1)
        Me.GRB_Stages.Controls.Add(Me.LAB_To)
        Me.GRB_Stages.Controls.Add(Me.TXT_Pr2)
        Me.GRB_Stages.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Stages.Location = New System.Drawing.Point(4, 82)
        Me.GRB_Stages.Name = "GRB_Stages"
        Me.GRB_Stages.Size = New System.Drawing.Size(300, 100)
        Me.GRB_Stages.TabIndex = 5
        Me.GRB_Stages.TabStop = False
        Me.GRB_Stages.Text = "Apply to stages"
        '
        'RB_ThisStage
        '
        Me.RB_ThisStage.Location = New System.Drawing.Point(8, 18)
        Me.RB_ThisStage.Name = "RB_ThisStage"
        Me.RB_ThisStage.Size = New System.Drawing.Size(280, 20)
        Me.RB_ThisStage.TabIndex = 6
        Me.RB_ThisStage.AutoSize = False
        Me.RB_ThisStage.Text = "This stage only"
        '
        'RB_AllStages
        '
        Me.RB_AllStages.Location = New System.Drawing.Point(8, 42)
        Me.RB_AllStages.Name = "RB_AllStages"
        Me.RB_AllStages.Size = New System.Drawing.Size(280, 20)
        Me.RB_AllStages.TabIndex = 7
        Me.RB_AllStages.AutoSize = False
        Me.RB_AllStages.Text = "All stages"
        '
        'RB_FromTo
        '
        Me.RB_FromTo.Location = New System.Drawing.Point(8, 66)
        Me.RB_FromTo.Name = "RB_FromTo"
        Me.RB_FromTo.Size = New System.Drawing.Size(90, 20)
        Me.RB_FromTo.TabIndex = 8
        Me.RB_FromTo.AutoSize = False
        Me.RB_FromTo.Text = "From stage"
        '
        'TXT_Pr1
        '
        Me.TXT_Pr1.Location = New System.Drawing.Point(100, 66)
        Me.TXT_Pr1.Name = "TXT_Pr1"
        Me.TXT_Pr1.Size = New System.Drawing.Size(50, 20)
        Me.TXT_Pr1.TabIndex = 9
        '
        'LAB_To
        '
        Me.LAB_To.Location = New System.Drawing.Point(156, 69)
        Me.LAB_To.Name = "LAB_To"
        Me.LAB_To.Size = New System.Drawing.Size(30, 16)
        Me.LAB_To.TabIndex = 10
        Me.LAB_To.AutoSize = False
        Me.LAB_To.Text = "to"
        '
        'TXT_Pr2
        '
        Me.TXT_Pr2.Location = New System.Drawing.Point(190, 66)
        Me.TXT_Pr2.Name = "TXT_Pr2"
        Me.TXT_Pr2.Size = New System.Drawing.Size(50, 20)
        Me.TXT_Pr2.TabIndex = 11
        '
        'BTNOk
        '
        Me.BTNOk.Location = New System.Drawing.Point(158, 188)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(70, 33)
        Me.BTNOk.TabIndex = 12
        Me.BTNOk.UseVisualStyleBackColor = False
        Me.BTNOk.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BTNOk.Text = "OK"
        '
        'BTNCancel
        '
        Me.BTNCancel.Location = New System.Drawing.Point(234, 188)
        Me.BTNCancel.Name = "BTNCancel"
        Me.BTNCancel.Size = New System.Drawing.Size(70, 33)
        Me.BTNCancel.TabIndex = 13
        Me.BTNCancel.UseVisualStyleBackColor = False
        Me.BTNCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BTNCancel.Text = "Cancel"
        Me.BTNCancel.CausesValidation = False
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'FRM_LEVEL
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(310, 226)
        Me.Controls.Add(Me.BTNCancel)
        Me.Controls.Add(Me.BTNOk)
        Me.Controls.Add(Me.GRB_Stages)
        Me.Controls.Add(Me.GRB_Level)
        Me.AcceptButton = Me.BTNOk
        Me.CancelButton = Me.BTNCancel
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_LEVEL"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Set ground level"
        Me.GRB_Level.ResumeLayout(False)
        Me.GRB_Stages.ResumeLayout(False)
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GRB_Level As System.Windows.Forms.GroupBox
    Friend WithEvents LAB_Side As System.Windows.Forms.Label
    Friend WithEvents LAB_EL As System.Windows.Forms.Label
    Friend WithEvents TXT_EL As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_L As System.Windows.Forms.Label
    Friend WithEvents GRB_Stages As System.Windows.Forms.GroupBox
    Friend WithEvents RB_ThisStage As System.Windows.Forms.RadioButton
    Friend WithEvents RB_AllStages As System.Windows.Forms.RadioButton
    Friend WithEvents RB_FromTo As System.Windows.Forms.RadioButton
    Friend WithEvents TXT_Pr1 As System.Windows.Forms.TextBox
    Friend WithEvents LAB_To As System.Windows.Forms.Label
    Friend WithEvents TXT_Pr2 As System.Windows.Forms.TextBox
    Friend WithEvents BTNOk As System.Windows.Forms.Button
    Friend WithEvents BTNCancel As System.Windows.Forms.Button
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
End Class
