<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_MomentLoad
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
        Me.LabelWall = New System.Windows.Forms.Label()
        Me.CBX_Wall = New Elegant.Ui.ComboBox()
        Me.LabelZ = New System.Windows.Forms.Label()
        Me.TXT_Z = New Elegant.Ui.TextBox()
        Me.LAB_UL1 = New System.Windows.Forms.Label()
        Me.CHK_Perm = New Elegant.Ui.CheckBox()
        Me.GRB_Stage = New System.Windows.Forms.GroupBox()
        Me.CHK_Active = New Elegant.Ui.CheckBox()
        Me.LabelM = New System.Windows.Forms.Label()
        Me.TXT_M = New Elegant.Ui.TextBox()
        Me.LAB_UM1 = New System.Windows.Forms.Label()
        Me.CHK_Favorable = New Elegant.Ui.CheckBox()
        Me.CHK_AllStages = New Elegant.Ui.CheckBox()
        Me.BTNOk = New System.Windows.Forms.Button()
        Me.BTNCancel = New System.Windows.Forms.Button()
        Me.FormFrameSkinner1 = New Elegant.Ui.FormFrameSkinner()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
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
        Me.TXT_Name.Id = "b74fb73f-2f9c-499a-b040-ba10fb29c81c"
        Me.TXT_Name.LabelText = ""
        Me.TXT_Name.Location = New System.Drawing.Point(110, 10)
        Me.TXT_Name.Name = "TXT_Name"
        Me.TXT_Name.Size = New System.Drawing.Size(200, 21)
        Me.TXT_Name.TabIndex = 1
        Me.TXT_Name.TextEditorWidth = 194
        '
        'LabelWall
        '
        Me.LabelWall.AutoSize = True
        Me.LabelWall.Location = New System.Drawing.Point(9, 41)
        Me.LabelWall.Name = "LabelWall"
        Me.LabelWall.Size = New System.Drawing.Size(78, 13)
        Me.LabelWall.TabIndex = 2
        Me.LabelWall.Text = "Applied at wall"
        '
        'CBX_Wall
        '
        Me.CBX_Wall.BackColor = System.Drawing.SystemColors.Window
        Me.CBX_Wall.Editable = False
        Me.CBX_Wall.FormattingEnabled = False
        Me.CBX_Wall.Id = "f3c288cb-37f4-4fd1-81cd-003553159649"
        Me.CBX_Wall.LabelText = ""
        Me.CBX_Wall.Location = New System.Drawing.Point(110, 37)
        Me.CBX_Wall.Name = "CBX_Wall"
        Me.CBX_Wall.Size = New System.Drawing.Size(200, 21)
        Me.CBX_Wall.TabIndex = 3
        Me.CBX_Wall.TextEditorWidth = 194
        '
        'LabelZ
        '
        Me.LabelZ.AutoSize = True
        Me.LabelZ.Location = New System.Drawing.Point(9, 68)
        Me.LabelZ.Name = "LabelZ"
        Me.LabelZ.Size = New System.Drawing.Size(90, 13)
        Me.LabelZ.TabIndex = 4
        Me.LabelZ.Text = "Elevation Z"
        '
        'TXT_Z
        '
        Me.TXT_Z.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Z.Id = "6e4c89b8-e0c5-4653-b672-82bc82fc4eb0"
        Me.TXT_Z.LabelText = ""
        Me.TXT_Z.Location = New System.Drawing.Point(110, 64)
        Me.TXT_Z.Name = "TXT_Z"
        Me.TXT_Z.Size = New System.Drawing.Size(90, 21)
        Me.TXT_Z.TabIndex = 5
        Me.TXT_Z.TextEditorWidth = 84
        '
        'LAB_UL1
        '
        Me.LAB_UL1.AutoSize = True
        Me.LAB_UL1.Location = New System.Drawing.Point(206, 68)
        Me.LAB_UL1.Name = "LAB_UL1"
        Me.LAB_UL1.Size = New System.Drawing.Size(30, 13)
        Me.LAB_UL1.TabIndex = 6
        Me.LAB_UL1.Text = ""
        '
        'CHK_Perm
        '
        Me.CHK_Perm.Id = "50052728-ce85-464c-8878-3c7bcadfe958"
        Me.CHK_Perm.Location = New System.Drawing.Point(12, 92)
        Me.CHK_Perm.Name = "CHK_Perm"
        Me.CHK_Perm.Size = New System.Drawing.Size(320, 20)
        Me.CHK_Perm.TabIndex = 7
        Me.CHK_Perm.Text = "Load is permanent (otherwise temporary)"
        '
        'GRB_Stage
        '
        Me.GRB_Stage.Controls.Add(Me.CHK_Active)
        Me.GRB_Stage.Controls.Add(Me.LabelM)
        Me.GRB_Stage.Controls.Add(Me.TXT_M)
        Me.GRB_Stage.Controls.Add(Me.LAB_UM1)
        Me.GRB_Stage.Controls.Add(Me.CHK_Favorable)
        Me.GRB_Stage.Controls.Add(Me.CHK_AllStages)
        Me.GRB_Stage.Location = New System.Drawing.Point(8, 116)
        Me.GRB_Stage.Name = "GRB_Stage"
        Me.GRB_Stage.Size = New System.Drawing.Size(330, 116)
        Me.GRB_Stage.TabIndex = 8
        Me.GRB_Stage.TabStop = False
        Me.GRB_Stage.Text = "Values at stage"
        '
        'CHK_Active
        '
        Me.CHK_Active.Id = "ae9642f2-6dbe-46ef-ae48-d05d3d6af38d"
        Me.CHK_Active.Location = New System.Drawing.Point(10, 17)
        Me.CHK_Active.Name = "CHK_Active"
        Me.CHK_Active.Size = New System.Drawing.Size(300, 20)
        Me.CHK_Active.TabIndex = 0
        Me.CHK_Active.Text = "Moment is active in this stage"
        '
        'LabelM
        '
        Me.LabelM.AutoSize = True
        Me.LabelM.Location = New System.Drawing.Point(9, 45)
        Me.LabelM.Name = "LabelM"
        Me.LabelM.Size = New System.Drawing.Size(90, 13)
        Me.LabelM.TabIndex = 1
        Me.LabelM.Text = "Moment M"
        '
        'TXT_M
        '
        Me.TXT_M.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_M.Id = "2f3a5503-2a56-4d5f-9de5-b7c3855d9f26"
        Me.TXT_M.LabelText = ""
        Me.TXT_M.Location = New System.Drawing.Point(102, 41)
        Me.TXT_M.Name = "TXT_M"
        Me.TXT_M.Size = New System.Drawing.Size(90, 21)
        Me.TXT_M.TabIndex = 2
        Me.TXT_M.TextEditorWidth = 84
        '
        'LAB_UM1
        '
        Me.LAB_UM1.AutoSize = True
        Me.LAB_UM1.Location = New System.Drawing.Point(198, 45)
        Me.LAB_UM1.Name = "LAB_UM1"
        Me.LAB_UM1.Size = New System.Drawing.Size(30, 13)
        Me.LAB_UM1.TabIndex = 3
        Me.LAB_UM1.Text = ""
        '
        'CHK_Favorable
        '
        Me.CHK_Favorable.Id = "aa6211f9-57dd-4a3b-922f-b932e784a9ee"
        Me.CHK_Favorable.Location = New System.Drawing.Point(10, 68)
        Me.CHK_Favorable.Name = "CHK_Favorable"
        Me.CHK_Favorable.Size = New System.Drawing.Size(300, 20)
        Me.CHK_Favorable.TabIndex = 4
        Me.CHK_Favorable.Text = "Moment is favorable"
        '
        'CHK_AllStages
        '
        Me.CHK_AllStages.Id = "248da15f-c28e-4981-9d49-d253892d45bd"
        Me.CHK_AllStages.Location = New System.Drawing.Point(10, 90)
        Me.CHK_AllStages.Name = "CHK_AllStages"
        Me.CHK_AllStages.Size = New System.Drawing.Size(310, 20)
        Me.CHK_AllStages.TabIndex = 5
        Me.CHK_AllStages.Text = "Apply the same moment to all stages"
        '
        'BTNOk
        '
        Me.BTNOk.Location = New System.Drawing.Point(212, 240)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(58, 23)
        Me.BTNOk.TabIndex = 9
        Me.BTNOk.Text = "OK"
        Me.BTNOk.UseVisualStyleBackColor = True
        '
        'BTNCancel
        '
        Me.BTNCancel.Location = New System.Drawing.Point(278, 240)
        Me.BTNCancel.Name = "BTNCancel"
        Me.BTNCancel.Size = New System.Drawing.Size(58, 23)
        Me.BTNCancel.TabIndex = 10
        Me.BTNCancel.Text = "Cancel"
        Me.BTNCancel.CausesValidation = False
        Me.BTNCancel.UseVisualStyleBackColor = True
        '
        'FormFrameSkinner1
        '
        Me.FormFrameSkinner1.Form = Me
        '
        'FRM_MomentLoad
        '
        Me.AcceptButton = Me.BTNOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.BTNCancel
        Me.ClientSize = New System.Drawing.Size(346, 271)
        Me.Controls.Add(Me.LabelName)
        Me.Controls.Add(Me.TXT_Name)
        Me.Controls.Add(Me.LabelWall)
        Me.Controls.Add(Me.CBX_Wall)
        Me.Controls.Add(Me.LabelZ)
        Me.Controls.Add(Me.TXT_Z)
        Me.Controls.Add(Me.LAB_UL1)
        Me.Controls.Add(Me.CHK_Perm)
        Me.Controls.Add(Me.GRB_Stage)
        Me.Controls.Add(Me.BTNOk)
        Me.Controls.Add(Me.BTNCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_MomentLoad"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Moment Load"
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GRB_Stage.ResumeLayout(False)
        Me.GRB_Stage.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents LabelName As System.Windows.Forms.Label
    Friend WithEvents TXT_Name As Elegant.Ui.TextBox
    Friend WithEvents LabelWall As System.Windows.Forms.Label
    Friend WithEvents CBX_Wall As Elegant.Ui.ComboBox
    Friend WithEvents LabelZ As System.Windows.Forms.Label
    Friend WithEvents TXT_Z As Elegant.Ui.TextBox
    Friend WithEvents LAB_UL1 As System.Windows.Forms.Label
    Friend WithEvents CHK_Perm As Elegant.Ui.CheckBox
    Friend WithEvents GRB_Stage As System.Windows.Forms.GroupBox
    Friend WithEvents CHK_Active As Elegant.Ui.CheckBox
    Friend WithEvents LabelM As System.Windows.Forms.Label
    Friend WithEvents TXT_M As Elegant.Ui.TextBox
    Friend WithEvents LAB_UM1 As System.Windows.Forms.Label
    Friend WithEvents CHK_Favorable As Elegant.Ui.CheckBox
    Friend WithEvents CHK_AllStages As Elegant.Ui.CheckBox
    Friend WithEvents BTNOk As System.Windows.Forms.Button
    Friend WithEvents BTNCancel As System.Windows.Forms.Button
    Friend WithEvents FormFrameSkinner1 As Elegant.Ui.FormFrameSkinner
End Class
