<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_EditLineLoad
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
        Me.LabelName = New System.Windows.Forms.Label()
        Me.TXT_Name = New Elegant.Ui.TextBox()
        Me.GRB_Type = New System.Windows.Forms.GroupBox()
        Me.RB_OnWall = New Elegant.Ui.RadioButton()
        Me.RB_Surface = New Elegant.Ui.RadioButton()
        Me.RB_Free = New Elegant.Ui.RadioButton()
        Me.LabelWall = New System.Windows.Forms.Label()
        Me.CBX_Wall = New Elegant.Ui.ComboBox()
        Me.LabelX = New System.Windows.Forms.Label()
        Me.TXT_X = New Elegant.Ui.TextBox()
        Me.LAB_UL1 = New System.Windows.Forms.Label()
        Me.GRB_Stage = New System.Windows.Forms.GroupBox()
        Me.CHK_Active = New Elegant.Ui.CheckBox()
        Me.LabelZ = New System.Windows.Forms.Label()
        Me.TXT_Z = New Elegant.Ui.TextBox()
        Me.LAB_UL2 = New System.Windows.Forms.Label()
        Me.LabelPx = New System.Windows.Forms.Label()
        Me.TXT_Px = New Elegant.Ui.TextBox()
        Me.LAB_UF1 = New System.Windows.Forms.Label()
        Me.LabelPz = New System.Windows.Forms.Label()
        Me.TXT_Pz = New Elegant.Ui.TextBox()
        Me.LAB_UF2 = New System.Windows.Forms.Label()
        Me.CHK_AllStages = New Elegant.Ui.CheckBox()
        Me.CHK_Elastic = New Elegant.Ui.CheckBox()
        Me.CHK_Perm = New Elegant.Ui.CheckBox()
        Me.CHK_CutOff = New Elegant.Ui.CheckBox()
        Me.BTNOk = New System.Windows.Forms.Button()
        Me.BTNCancel = New System.Windows.Forms.Button()
        Me.FormFrameSkinner1 = New Elegant.Ui.FormFrameSkinner()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GRB_Type.SuspendLayout()
        Me.GRB_Stage.SuspendLayout()
        Me.SuspendLayout()
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'LabelName
        '
        Me.LabelName.AutoSize = True
        Me.LabelName.Location = New System.Drawing.Point(9, 14)
        Me.LabelName.Name = "LabelName"
        Me.LabelName.Size = New System.Drawing.Size(35, 13)
        Me.LabelName.TabIndex = 0
        Me.LabelName.Text = "Name"
        '
        'TXT_Name
        '
        Me.TXT_Name.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Name.Id = "4f0d2a61-3c1e-4b7a-9d51-7a2e1c4b8f01"
        Me.TXT_Name.LabelText = ""
        Me.TXT_Name.Location = New System.Drawing.Point(110, 10)
        Me.TXT_Name.Name = "TXT_Name"
        Me.TXT_Name.Size = New System.Drawing.Size(200, 21)
        Me.TXT_Name.TabIndex = 1
        Me.TXT_Name.TextEditorWidth = 194
        '
        'GRB_Type
        '
        Me.GRB_Type.Controls.Add(Me.RB_OnWall)
        Me.GRB_Type.Controls.Add(Me.RB_Surface)
        Me.GRB_Type.Controls.Add(Me.RB_Free)
        Me.GRB_Type.Location = New System.Drawing.Point(8, 38)
        Me.GRB_Type.Name = "GRB_Type"
        Me.GRB_Type.Size = New System.Drawing.Size(330, 86)
        Me.GRB_Type.TabIndex = 2
        Me.GRB_Type.TabStop = False
        Me.GRB_Type.Text = "Load location"
        '
        'RB_OnWall
        '
        Me.RB_OnWall.Id = "8a6b0e93-1f4c-4e26-b0a7-3c5d9e2f7a12"
        Me.RB_OnWall.Location = New System.Drawing.Point(10, 17)
        Me.RB_OnWall.Name = "RB_OnWall"
        Me.RB_OnWall.Size = New System.Drawing.Size(300, 20)
        Me.RB_OnWall.TabIndex = 0
        Me.RB_OnWall.Text = "Line load applied on the wall"
        '
        'RB_Surface
        '
        Me.RB_Surface.Id = "2c9e4d17-6b3a-4f85-a1e0-5d7c8b9a0e23"
        Me.RB_Surface.Location = New System.Drawing.Point(10, 38)
        Me.RB_Surface.Name = "RB_Surface"
        Me.RB_Surface.Size = New System.Drawing.Size(300, 20)
        Me.RB_Surface.TabIndex = 1
        Me.RB_Surface.Text = "Line load at the ground surface"
        '
        'RB_Free
        '
        Me.RB_Free.Id = "5e1f7a38-9d2b-4c60-b3f4-8a0e1d2c3b34"
        Me.RB_Free.Location = New System.Drawing.Point(10, 59)
        Me.RB_Free.Name = "RB_Free"
        Me.RB_Free.Size = New System.Drawing.Size(300, 20)
        Me.RB_Free.TabIndex = 2
        Me.RB_Free.Text = "Free standing line load (any elevation)"
        '
        'LabelWall
        '
        Me.LabelWall.AutoSize = True
        Me.LabelWall.Location = New System.Drawing.Point(9, 135)
        Me.LabelWall.Name = "LabelWall"
        Me.LabelWall.Size = New System.Drawing.Size(78, 13)
        Me.LabelWall.TabIndex = 3
        Me.LabelWall.Text = "Applied at wall"
        '
        'CBX_Wall
        '
        Me.CBX_Wall.Editable = False
        Me.CBX_Wall.FormattingEnabled = False
        Me.CBX_Wall.Id = "b7d3c5e9-0a4f-4d18-9e62-1f8a2b3c4d45"
        Me.CBX_Wall.LabelText = ""
        Me.CBX_Wall.Location = New System.Drawing.Point(110, 131)
        Me.CBX_Wall.Name = "CBX_Wall"
        Me.CBX_Wall.Size = New System.Drawing.Size(200, 21)
        Me.CBX_Wall.TabIndex = 4
        Me.CBX_Wall.TextEditorWidth = 194
        '
        'LabelX
        '
        Me.LabelX.AutoSize = True
        Me.LabelX.Location = New System.Drawing.Point(9, 163)
        Me.LabelX.Name = "LabelX"
        Me.LabelX.Size = New System.Drawing.Size(14, 13)
        Me.LabelX.TabIndex = 5
        Me.LabelX.Text = "X"
        '
        'TXT_X
        '
        Me.TXT_X.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_X.Id = "c1a2b3d4-5e6f-4a7b-8c9d-0e1f2a3b4c56"
        Me.TXT_X.LabelText = ""
        Me.TXT_X.Location = New System.Drawing.Point(110, 159)
        Me.TXT_X.Name = "TXT_X"
        Me.TXT_X.Size = New System.Drawing.Size(90, 21)
        Me.TXT_X.TabIndex = 6
        Me.TXT_X.TextEditorWidth = 84
        '
        'LAB_UL1
        '
        Me.LAB_UL1.AutoSize = True
        Me.LAB_UL1.Location = New System.Drawing.Point(206, 163)
        Me.LAB_UL1.Name = "LAB_UL1"
        Me.LAB_UL1.Size = New System.Drawing.Size(13, 13)
        Me.LAB_UL1.TabIndex = 7
        Me.LAB_UL1.Text = "ft"
        '
        'GRB_Stage
        '
        Me.GRB_Stage.Controls.Add(Me.CHK_Active)
        Me.GRB_Stage.Controls.Add(Me.LabelZ)
        Me.GRB_Stage.Controls.Add(Me.TXT_Z)
        Me.GRB_Stage.Controls.Add(Me.LAB_UL2)
        Me.GRB_Stage.Controls.Add(Me.LabelPx)
        Me.GRB_Stage.Controls.Add(Me.TXT_Px)
        Me.GRB_Stage.Controls.Add(Me.LAB_UF1)
        Me.GRB_Stage.Controls.Add(Me.LabelPz)
        Me.GRB_Stage.Controls.Add(Me.TXT_Pz)
        Me.GRB_Stage.Controls.Add(Me.LAB_UF2)
        Me.GRB_Stage.Controls.Add(Me.CHK_AllStages)
        Me.GRB_Stage.Location = New System.Drawing.Point(8, 188)
        Me.GRB_Stage.Name = "GRB_Stage"
        Me.GRB_Stage.Size = New System.Drawing.Size(330, 140)
        Me.GRB_Stage.TabIndex = 8
        Me.GRB_Stage.TabStop = False
        Me.GRB_Stage.Text = "Values at stage"
        '
        'CHK_Active
        '
        Me.CHK_Active.Id = "d2e3f4a5-6b7c-4d8e-9f0a-1b2c3d4e5f67"
        Me.CHK_Active.Location = New System.Drawing.Point(10, 17)
        Me.CHK_Active.Name = "CHK_Active"
        Me.CHK_Active.Size = New System.Drawing.Size(300, 20)
        Me.CHK_Active.TabIndex = 0
        Me.CHK_Active.Text = "Load is active in this stage"
        '
        'LabelZ
        '
        Me.LabelZ.AutoSize = True
        Me.LabelZ.Location = New System.Drawing.Point(9, 45)
        Me.LabelZ.Name = "LabelZ"
        Me.LabelZ.Size = New System.Drawing.Size(54, 13)
        Me.LabelZ.TabIndex = 1
        Me.LabelZ.Text = "Elevation Z"
        '
        'TXT_Z
        '
        Me.TXT_Z.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Z.Id = "e3f4a5b6-7c8d-4e9f-a0b1-2c3d4e5f6a78"
        Me.TXT_Z.LabelText = ""
        Me.TXT_Z.Location = New System.Drawing.Point(102, 41)
        Me.TXT_Z.Name = "TXT_Z"
        Me.TXT_Z.Size = New System.Drawing.Size(90, 21)
        Me.TXT_Z.TabIndex = 2
        Me.TXT_Z.TextEditorWidth = 84
        '
        'LAB_UL2
        '
        Me.LAB_UL2.AutoSize = True
        Me.LAB_UL2.Location = New System.Drawing.Point(198, 45)
        Me.LAB_UL2.Name = "LAB_UL2"
        Me.LAB_UL2.Size = New System.Drawing.Size(13, 13)
        Me.LAB_UL2.TabIndex = 3
        Me.LAB_UL2.Text = "ft"
        '
        'LabelPx
        '
        Me.LabelPx.AutoSize = True
        Me.LabelPx.Location = New System.Drawing.Point(9, 72)
        Me.LabelPx.Name = "LabelPx"
        Me.LabelPx.Size = New System.Drawing.Size(77, 13)
        Me.LabelPx.TabIndex = 4
        Me.LabelPx.Text = "Horizontal Px"
        '
        'TXT_Px
        '
        Me.TXT_Px.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Px.Id = "f4a5b6c7-8d9e-4f0a-b1c2-3d4e5f6a7b89"
        Me.TXT_Px.LabelText = ""
        Me.TXT_Px.Location = New System.Drawing.Point(102, 68)
        Me.TXT_Px.Name = "TXT_Px"
        Me.TXT_Px.Size = New System.Drawing.Size(90, 21)
        Me.TXT_Px.TabIndex = 5
        Me.TXT_Px.TextEditorWidth = 84
        '
        'LAB_UF1
        '
        Me.LAB_UF1.AutoSize = True
        Me.LAB_UF1.Location = New System.Drawing.Point(198, 72)
        Me.LAB_UF1.Name = "LAB_UF1"
        Me.LAB_UF1.Size = New System.Drawing.Size(20, 13)
        Me.LAB_UF1.TabIndex = 6
        Me.LAB_UF1.Text = "klf"
        '
        'LabelPz
        '
        Me.LabelPz.AutoSize = True
        Me.LabelPz.Location = New System.Drawing.Point(9, 99)
        Me.LabelPz.Name = "LabelPz"
        Me.LabelPz.Size = New System.Drawing.Size(65, 13)
        Me.LabelPz.TabIndex = 7
        Me.LabelPz.Text = "Vertical Pz"
        '
        'TXT_Pz
        '
        Me.TXT_Pz.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Pz.Id = "a5b6c7d8-9e0f-4a1b-82c3-4d5e6f7a8b90"
        Me.TXT_Pz.LabelText = ""
        Me.TXT_Pz.Location = New System.Drawing.Point(102, 95)
        Me.TXT_Pz.Name = "TXT_Pz"
        Me.TXT_Pz.Size = New System.Drawing.Size(90, 21)
        Me.TXT_Pz.TabIndex = 8
        Me.TXT_Pz.TextEditorWidth = 84
        '
        'LAB_UF2
        '
        Me.LAB_UF2.AutoSize = True
        Me.LAB_UF2.Location = New System.Drawing.Point(198, 99)
        Me.LAB_UF2.Name = "LAB_UF2"
        Me.LAB_UF2.Size = New System.Drawing.Size(20, 13)
        Me.LAB_UF2.TabIndex = 9
        Me.LAB_UF2.Text = "klf"
        '
        'CHK_AllStages
        '
        Me.CHK_AllStages.Id = "b6c7d8e9-0f1a-4b2c-93d4-5e6f7a8b9c01"
        Me.CHK_AllStages.Location = New System.Drawing.Point(10, 118)
        Me.CHK_AllStages.Name = "CHK_AllStages"
        Me.CHK_AllStages.Size = New System.Drawing.Size(310, 20)
        Me.CHK_AllStages.TabIndex = 10
        Me.CHK_AllStages.Text = "Apply the same magnitudes (Px, Pz) to all stages"
        '
        'CHK_Elastic
        '
        Me.CHK_Elastic.Id = "c7d8e9f0-1a2b-4c3d-a4e5-6f7a8b9c0d12"
        Me.CHK_Elastic.Location = New System.Drawing.Point(12, 334)
        Me.CHK_Elastic.Name = "CHK_Elastic"
        Me.CHK_Elastic.Size = New System.Drawing.Size(320, 20)
        Me.CHK_Elastic.TabIndex = 9
        Me.CHK_Elastic.Text = "Elastic load (otherwise line pressure)"
        '
        'CHK_Perm
        '
        Me.CHK_Perm.Id = "d8e9f0a1-2b3c-4d4e-b5f6-7a8b9c0d1e23"
        Me.CHK_Perm.Location = New System.Drawing.Point(12, 356)
        Me.CHK_Perm.Name = "CHK_Perm"
        Me.CHK_Perm.Size = New System.Drawing.Size(320, 20)
        Me.CHK_Perm.TabIndex = 10
        Me.CHK_Perm.Text = "Load is permanent (otherwise temporary)"
        '
        'CHK_CutOff
        '
        Me.CHK_CutOff.Id = "e9f0a1b2-3c4d-4e5f-86a7-8b9c0d1e2f34"
        Me.CHK_CutOff.Location = New System.Drawing.Point(12, 378)
        Me.CHK_CutOff.Name = "CHK_CutOff"
        Me.CHK_CutOff.Size = New System.Drawing.Size(320, 20)
        Me.CHK_CutOff.TabIndex = 11
        Me.CHK_CutOff.Text = "Cut off the load effect above the load elevation"
        '
        'BTNOk
        '
        Me.BTNOk.Location = New System.Drawing.Point(212, 406)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(58, 23)
        Me.BTNOk.TabIndex = 12
        Me.BTNOk.Text = "OK"
        Me.BTNOk.UseVisualStyleBackColor = True
        '
        'BTNCancel
        '
        Me.BTNCancel.CausesValidation = False
        Me.BTNCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BTNCancel.Location = New System.Drawing.Point(278, 406)
        Me.BTNCancel.Name = "BTNCancel"
        Me.BTNCancel.Size = New System.Drawing.Size(58, 23)
        Me.BTNCancel.TabIndex = 13
        Me.BTNCancel.Text = "Cancel"
        Me.BTNCancel.UseVisualStyleBackColor = True
        '
        'FormFrameSkinner1
        '
        Me.FormFrameSkinner1.Form = Me
        '
        'FRM_EditLineLoad
        '
        Me.AcceptButton = Me.BTNOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.BTNCancel
        Me.ClientSize = New System.Drawing.Size(346, 437)
        Me.Controls.Add(Me.LabelName)
        Me.Controls.Add(Me.TXT_Name)
        Me.Controls.Add(Me.GRB_Type)
        Me.Controls.Add(Me.LabelWall)
        Me.Controls.Add(Me.CBX_Wall)
        Me.Controls.Add(Me.LabelX)
        Me.Controls.Add(Me.TXT_X)
        Me.Controls.Add(Me.LAB_UL1)
        Me.Controls.Add(Me.GRB_Stage)
        Me.Controls.Add(Me.CHK_Elastic)
        Me.Controls.Add(Me.CHK_Perm)
        Me.Controls.Add(Me.CHK_CutOff)
        Me.Controls.Add(Me.BTNOk)
        Me.Controls.Add(Me.BTNCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_EditLineLoad"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Line Load"
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GRB_Type.ResumeLayout(False)
        Me.GRB_Stage.ResumeLayout(False)
        Me.GRB_Stage.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents LabelName As System.Windows.Forms.Label
    Friend WithEvents TXT_Name As Elegant.Ui.TextBox
    Friend WithEvents GRB_Type As System.Windows.Forms.GroupBox
    Friend WithEvents RB_OnWall As Elegant.Ui.RadioButton
    Friend WithEvents RB_Surface As Elegant.Ui.RadioButton
    Friend WithEvents RB_Free As Elegant.Ui.RadioButton
    Friend WithEvents LabelWall As System.Windows.Forms.Label
    Friend WithEvents CBX_Wall As Elegant.Ui.ComboBox
    Friend WithEvents LabelX As System.Windows.Forms.Label
    Friend WithEvents TXT_X As Elegant.Ui.TextBox
    Friend WithEvents LAB_UL1 As System.Windows.Forms.Label
    Friend WithEvents GRB_Stage As System.Windows.Forms.GroupBox
    Friend WithEvents CHK_Active As Elegant.Ui.CheckBox
    Friend WithEvents LabelZ As System.Windows.Forms.Label
    Friend WithEvents TXT_Z As Elegant.Ui.TextBox
    Friend WithEvents LAB_UL2 As System.Windows.Forms.Label
    Friend WithEvents LabelPx As System.Windows.Forms.Label
    Friend WithEvents TXT_Px As Elegant.Ui.TextBox
    Friend WithEvents LAB_UF1 As System.Windows.Forms.Label
    Friend WithEvents LabelPz As System.Windows.Forms.Label
    Friend WithEvents TXT_Pz As Elegant.Ui.TextBox
    Friend WithEvents LAB_UF2 As System.Windows.Forms.Label
    Friend WithEvents CHK_AllStages As Elegant.Ui.CheckBox
    Friend WithEvents CHK_Elastic As Elegant.Ui.CheckBox
    Friend WithEvents CHK_Perm As Elegant.Ui.CheckBox
    Friend WithEvents CHK_CutOff As Elegant.Ui.CheckBox
    Friend WithEvents BTNOk As System.Windows.Forms.Button
    Friend WithEvents BTNCancel As System.Windows.Forms.Button
    Friend WithEvents FormFrameSkinner1 As Elegant.Ui.FormFrameSkinner
End Class
