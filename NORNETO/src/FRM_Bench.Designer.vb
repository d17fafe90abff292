<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_Bench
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
        Me.GRB_Surface = New System.Windows.Forms.GroupBox()
        Me.LAB_Info = New System.Windows.Forms.Label()
        Me.LAB_Zwall = New System.Windows.Forms.Label()
        Me.TXT_Zwall = New System.Windows.Forms.TextBox()
        Me.LAB_U_L1 = New System.Windows.Forms.Label()
        Me.LAB_Bench = New System.Windows.Forms.Label()
        Me.TXT_Bench = New System.Windows.Forms.TextBox()
        Me.LAB_U_L2 = New System.Windows.Forms.Label()
        Me.LAB_H = New System.Windows.Forms.Label()
        Me.TXT_H = New System.Windows.Forms.TextBox()
        Me.LAB_U_L3 = New System.Windows.Forms.Label()
        Me.LAB_Angle = New System.Windows.Forms.Label()
        Me.TXT_Angle = New System.Windows.Forms.TextBox()
        Me.LAB_U_Deg = New System.Windows.Forms.Label()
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
        Me.GRB_Surface.SuspendLayout()
        Me.GRB_Stages.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GRB_Surface
        '
        Me.GRB_Surface.Controls.Add(Me.LAB_Info)
        Me.GRB_Surface.Controls.Add(Me.LAB_Zwall)
        Me.GRB_Surface.Controls.Add(Me.TXT_Zwall)
        Me.GRB_Surface.Controls.Add(Me.LAB_U_L1)
        Me.GRB_Surface.Controls.Add(Me.LAB_Bench)
        Me.GRB_Surface.Controls.Add(Me.TXT_Bench)
        Me.GRB_Surface.Controls.Add(Me.LAB_U_L2)
        Me.GRB_Surface.Controls.Add(Me.LAB_H)
        Me.GRB_Surface.Controls.Add(Me.TXT_H)
        Me.GRB_Surface.Controls.Add(Me.LAB_U_L3)
        Me.GRB_Surface.Controls.Add(Me.LAB_Angle)
        Me.GRB_Surface.Controls.Add(Me.TXT_Angle)
        Me.GRB_Surface.Controls.Add(Me.LAB_U_Deg)
        Me.GRB_Surface.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Surface.Location = New System.Drawing.Point(4, 2)
        Me.GRB_Surface.Name = "GRB_Surface"
        Me.GRB_Surface.Size = New System.Drawing.Size(320, 150)
        Me.GRB_Surface.TabIndex = 0
        Me.GRB_Surface.TabStop = False
        Me.GRB_Surface.Text = "Surface"
        '
        'LAB_Info
        '
        Me.LAB_Info.Location = New System.Drawing.Point(8, 18)
        Me.LAB_Info.Name = "LAB_Info"
        Me.LAB_Info.Size = New System.Drawing.Size(304, 16)
        Me.LAB_Info.TabIndex = 1
        Me.LAB_Info.AutoSize = False
        Me.LAB_Info.Text = ""
        '
        'LAB_Zwall
        '
        Me.LAB_Zwall.Location = New System.Drawing.Point(8, 43)
        Me.LAB_Zwall.Name = "LAB_Zwall"
        Me.LAB_Zwall.Size = New System.Drawing.Size(130, 16)
        Me.LAB_Zwall.TabIndex = 2
        Me.LAB_Zwall.AutoSize = False
        Me.LAB_Zwall.Text = "Elevation at wall"
        '
        'TXT_Zwall
        '
        Me.TXT_Zwall.Location = New System.Drawing.Point(138, 40)
        Me.TXT_Zwall.Name = "TXT_Zwall"
        Me.TXT_Zwall.Size = New System.Drawing.Size(80, 20)
        Me.TXT_Zwall.TabIndex = 3
        '
        'LAB_U_L1
        '
        Me.LAB_U_L1.Location = New System.Drawing.Point(222, 43)
        Me.LAB_U_L1.Name = "LAB_U_L1"
        Me.LAB_U_L1.Size = New System.Drawing.Size(50, 16)
        Me.LAB_U_L1.TabIndex = 4
        Me.LAB_U_L1.AutoSize = False
        Me.LAB_U_L1.Text = ""
        '
        'LAB_Bench
        '
        Me.LAB_Bench.Location = New System.Drawing.Point(8, 67)
        Me.LAB_Bench.Name = "LAB_Bench"
        Me.LAB_Bench.Size = New System.Drawing.Size(130, 16)
        Me.LAB_Bench.TabIndex = 5
        Me.LAB_Bench.AutoSize = False
        Me.LAB_Bench.Text = "Bench width"
        '
        'TXT_Bench
        '
        Me.TXT_Bench.Location = New System.Drawing.Point(138, 64)
        Me.TXT_Bench.Name = "TXT_Bench"
        Me.TXT_Bench.Size = New System.Drawing.Size(80, 20)
        Me.TXT_Bench.TabIndex = 6
        '
        'LAB_U_L2
        '
        Me.LAB_U_L2.Location = New System.Drawing.Point(222, 67)
        Me.LAB_U_L2.Name = "LAB_U_L2"
        Me.LAB_U_L2.Size = New System.Drawing.Size(50, 16)
        Me.LAB_U_L2.TabIndex = 7
        Me.LAB_U_L2.AutoSize = False
        Me.LAB_U_L2.Text = ""
        '
        'LAB_H
        '
        Me.LAB_H.Location = New System.Drawing.Point(8, 91)
        Me.LAB_H.Name = "LAB_H"
        Me.LAB_H.Size = New System.Drawing.Size(130, 16)
        Me.LAB_H.TabIndex = 8
        Me.LAB_H.AutoSize = False
        Me.LAB_H.Text = "Slope height (+ up)"
        '
        'TXT_H
        '
        Me.TXT_H.Location = New System.Drawing.Point(138, 88)
        Me.TXT_H.Name = "TXT_H"
        Me.TXT_H.Size = New System.Drawing.Size(80, 20)
        Me.TXT_H.TabIndex = 9
        '
        'LAB_U_L3
        '
        Me.LAB_U_L3.Location = New System.Drawing.Point(222, 91)
        Me.LAB_U_L3.Name = "LAB_U_L3"
        Me.LAB_U_L3.Size = New System.Drawing.Size(50, 16)
        Me.LAB_U_L3.TabIndex = 10
        Me.LAB_U_L3.AutoSize = False
        Me.LAB_U_L3.Text = ""
        '
        'LAB_Angle
        '
        Me.LAB_Angle.Location = New System.Drawing.Point(8, 115)
        Me.LAB_Angle.Name = "LAB_Angle"
        Me.LAB_Angle.Size = New System.Drawing.Size(130, 16)
        Me.LAB_Angle.TabIndex = 11
        Me.LAB_Angle.AutoSize = False
        Me.LAB_Angle.Text = "Slope angle"
        '
        'TXT_Angle
        '
        Me.TXT_Angle.Location = New System.Drawing.Point(138, 112)
        Me.TXT_Angle.Name = "TXT_Angle"
        Me.TXT_Angle.Size = New System.Drawing.Size(80, 20)
        Me.TXT_Angle.TabIndex = 12
        '
        'LAB_U_Deg
        '
        Me.LAB_U_Deg.Location = New System.Drawing.Point(222, 115)
        Me.LAB_U_Deg.Name = "LAB_U_Deg"
        Me.LAB_U_Deg.Size = New System.Drawing.Size(50, 16)
        Me.LAB_U_Deg.TabIndex = 13
        Me.LAB_U_Deg.AutoSize = False
        Me.LAB_U_Deg.Text = "deg"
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
        Me.GRB_Stages.Location = New System.Drawing.Point(4, 156)
        Me.GRB_Stages.Name = "GRB_Stages"
        Me.GRB_Stages.Size = New System.Drawing.Size(320, 100)
        Me.GRB_Stages.TabIndex = 14
        Me.GRB_Stages.TabStop = False
        Me.GRB_Stages.Text = "Apply to stages"
        '
        'RB_ThisStage
        '
        Me.RB_ThisStage.Location = New System.Drawing.Point(8, 18)
        Me.RB_ThisStage.Name = "RB_ThisStage"
        Me.RB_ThisStage.Size = New System.Drawing.Size(280, 20)
        Me.RB_ThisStage.TabIndex = 15
        Me.RB_ThisStage.AutoSize = False
        Me.RB_ThisStage.Text = "This stage only"
        '
        'RB_AllStages
        '
        Me.RB_AllStages.Location = New System.Drawing.Point(8, 42)
        Me.RB_AllStages.Name = "RB_AllStages"
        Me.RB_AllStages.Size = New System.Drawing.Size(280, 20)
        Me.RB_AllStages.TabIndex = 16
        Me.RB_AllStages.AutoSize = False
        Me.RB_AllStages.Text = "All stages"
        '
        'RB_FromTo
        '
        Me.RB_FromTo.Location = New System.Drawing.Point(8, 66)
        Me.RB_FromTo.Name = "RB_FromTo"
        Me.RB_FromTo.Size = New System.Drawing.Size(90, 20)
        Me.RB_FromTo.TabIndex = 17
        Me.RB_FromTo.AutoSize = False
        Me.RB_FromTo.Text = "From stage"
        '
        'TXT_Pr1
        '
        Me.TXT_Pr1.Location = New System.Drawing.Point(100, 66)
        Me.TXT_Pr1.Name = "TXT_Pr1"
        Me.TXT_Pr1.Size = New System.Drawing.Size(50, 20)
        Me.TXT_Pr1.TabIndex = 18
        '
        'LAB_To
        '
        Me.LAB_To.Location = New System.Drawing.Point(156, 69)
        Me.LAB_To.Name = "LAB_To"
        Me.LAB_To.Size = New System.Drawing.Size(30, 16)
        Me.LAB_To.TabIndex = 19
        Me.LAB_To.AutoSize = False
        Me.LAB_To.Text = "to"
        '
        'TXT_Pr2
        '
        Me.TXT_Pr2.Location = New System.Drawing.Point(190, 66)
        Me.TXT_Pr2.Name = "TXT_Pr2"
        Me.TXT_Pr2.Size = New System.Drawing.Size(50, 20)
        Me.TXT_Pr2.TabIndex = 20
        '
        'BTNOk
        '
        Me.BTNOk.Location = New System.Drawing.Point(178, 262)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(70, 33)
        Me.BTNOk.TabIndex = 21
        Me.BTNOk.UseVisualStyleBackColor = False
        Me.BTNOk.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BTNOk.Text = "OK"
        '
        'BTNCancel
        '
        Me.BTNCancel.Location = New System.Drawing.Point(254, 262)
        Me.BTNCancel.Name = "BTNCancel"
        Me.BTNCancel.Size = New System.Drawing.Size(70, 33)
        Me.BTNCancel.TabIndex = 22
        Me.BTNCancel.UseVisualStyleBackColor = False
        Me.BTNCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BTNCancel.Text = "Cancel"
        Me.BTNCancel.CausesValidation = False
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'FRM_Bench
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(330, 300)
        Me.Controls.Add(Me.BTNCancel)
        Me.Controls.Add(Me.BTNOk)
        Me.Controls.Add(Me.GRB_Stages)
        Me.Controls.Add(Me.GRB_Surface)
        Me.AcceptButton = Me.BTNOk
        Me.CancelButton = Me.BTNCancel
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_Bench"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Bench / slope surface"
        Me.GRB_Surface.ResumeLayout(False)
        Me.GRB_Stages.ResumeLayout(False)
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GRB_Surface As System.Windows.Forms.GroupBox
    Friend WithEvents LAB_Info As System.Windows.Forms.Label
    Friend WithEvents LAB_Zwall As System.Windows.Forms.Label
    Friend WithEvents TXT_Zwall As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_L1 As System.Windows.Forms.Label
    Friend WithEvents LAB_Bench As System.Windows.Forms.Label
    Friend WithEvents TXT_Bench As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_L2 As System.Windows.Forms.Label
    Friend WithEvents LAB_H As System.Windows.Forms.Label
    Friend WithEvents TXT_H As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_L3 As System.Windows.Forms.Label
    Friend WithEvents LAB_Angle As System.Windows.Forms.Label
    Friend WithEvents TXT_Angle As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Deg As System.Windows.Forms.Label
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
