<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_EditSurfaceLoad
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
        Me.LabelX1 = New System.Windows.Forms.Label()
        Me.TXT_X1 = New Elegant.Ui.TextBox()
        Me.LAB_UL1 = New System.Windows.Forms.Label()
        Me.LabelX2 = New System.Windows.Forms.Label()
        Me.TXT_X2 = New Elegant.Ui.TextBox()
        Me.LAB_UL2 = New System.Windows.Forms.Label()
        Me.GRB_Stage = New System.Windows.Forms.GroupBox()
        Me.CHK_Active = New Elegant.Ui.CheckBox()
        Me.LabelZ1 = New System.Windows.Forms.Label()
        Me.TXT_Z1 = New Elegant.Ui.TextBox()
        Me.LAB_UL3 = New System.Windows.Forms.Label()
        Me.LabelZ2 = New System.Windows.Forms.Label()
        Me.TXT_Z2 = New Elegant.Ui.TextBox()
        Me.LAB_UL4 = New System.Windows.Forms.Label()
        Me.LabelqX1 = New System.Windows.Forms.Label()
        Me.TXT_qX1 = New Elegant.Ui.TextBox()
        Me.LAB_US1 = New System.Windows.Forms.Label()
        Me.LabelqZ1 = New System.Windows.Forms.Label()
        Me.TXT_qZ1 = New Elegant.Ui.TextBox()
        Me.LAB_US2 = New System.Windows.Forms.Label()
        Me.LabelqX2 = New System.Windows.Forms.Label()
        Me.TXT_qX2 = New Elegant.Ui.TextBox()
        Me.LAB_US3 = New System.Windows.Forms.Label()
        Me.LabelqZ2 = New System.Windows.Forms.Label()
        Me.TXT_qZ2 = New Elegant.Ui.TextBox()
        Me.LAB_US4 = New System.Windows.Forms.Label()
        Me.CHK_AllStages = New Elegant.Ui.CheckBox()
        Me.CHK_Elastic = New Elegant.Ui.CheckBox()
        Me.CHK_Perm = New Elegant.Ui.CheckBox()
        Me.CHK_Field = New Elegant.Ui.CheckBox()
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
        Me.TXT_Name.Id = "33113470-5b7f-4017-84ae-79d6cb48e009"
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
        Me.GRB_Type.Text = "Surcharge location"
        '
        'RB_OnWall
        '
        Me.RB_OnWall.Id = "194f5997-c8cf-4f9d-8625-ae6f6da79a3d"
        Me.RB_OnWall.Location = New System.Drawing.Point(10, 17)
        Me.RB_OnWall.Name = "RB_OnWall"
        Me.RB_OnWall.Size = New System.Drawing.Size(300, 20)
        Me.RB_OnWall.TabIndex = 0
        Me.RB_OnWall.Text = "Surcharge applied on the wall"
        '
        'RB_Surface
        '
        Me.RB_Surface.Id = "ab3b688c-a4f6-4da8-a324-c9405643bb1f"
        Me.RB_Surface.Location = New System.Drawing.Point(10, 38)
        Me.RB_Surface.Name = "RB_Surface"
        Me.RB_Surface.Size = New System.Drawing.Size(300, 20)
        Me.RB_Surface.TabIndex = 1
        Me.RB_Surface.Text = "Surcharge at the ground surface"
        '
        'RB_Free
        '
        Me.RB_Free.Id = "6cb73b65-e209-4b39-a46a-f234bb6117ad"
        Me.RB_Free.Location = New System.Drawing.Point(10, 59)
        Me.RB_Free.Name = "RB_Free"
        Me.RB_Free.Size = New System.Drawing.Size(300, 20)
        Me.RB_Free.TabIndex = 2
        Me.RB_Free.Text = "Free standing surcharge (any elevation)"
        '
        'LabelX1
        '
        Me.LabelX1.AutoSize = True
        Me.LabelX1.Location = New System.Drawing.Point(9, 135)
        Me.LabelX1.Name = "LabelX1"
        Me.LabelX1.Size = New System.Drawing.Size(90, 13)
        Me.LabelX1.TabIndex = 3
        Me.LabelX1.Text = "Start X1"
        '
        'TXT_X1
        '
        Me.TXT_X1.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_X1.Id = "5d470dc8-38b8-445c-b847-0509017d517b"
        Me.TXT_X1.LabelText = ""
        Me.TXT_X1.Location = New System.Drawing.Point(110, 131)
        Me.TXT_X1.Name = "TXT_X1"
        Me.TXT_X1.Size = New System.Drawing.Size(90, 21)
        Me.TXT_X1.TabIndex = 4
        Me.TXT_X1.TextEditorWidth = 84
        '
        'LAB_UL1
        '
        Me.LAB_UL1.AutoSize = True
        Me.LAB_UL1.Location = New System.Drawing.Point(206, 135)
        Me.LAB_UL1.Name = "LAB_UL1"
        Me.LAB_UL1.Size = New System.Drawing.Size(30, 13)
        Me.LAB_UL1.TabIndex = 5
        Me.LAB_UL1.Text = ""
        '
        'LabelX2
        '
        Me.LabelX2.AutoSize = True
        Me.LabelX2.Location = New System.Drawing.Point(9, 162)
        Me.LabelX2.Name = "LabelX2"
        Me.LabelX2.Size = New System.Drawing.Size(90, 13)
        Me.LabelX2.TabIndex = 6
        Me.LabelX2.Text = "End X2"
        '
        'TXT_X2
        '
        Me.TXT_X2.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_X2.Id = "1a0c657e-1275-4d76-979d-28872b528cdc"
        Me.TXT_X2.LabelText = ""
        Me.TXT_X2.Location = New System.Drawing.Point(110, 158)
        Me.TXT_X2.Name = "TXT_X2"
        Me.TXT_X2.Size = New System.Drawing.Size(90, 21)
        Me.TXT_X2.TabIndex = 7
        Me.TXT_X2.TextEditorWidth = 84
        '
        'LAB_UL2
        '
        Me.LAB_UL2.AutoSize = True
        Me.LAB_UL2.Location = New System.Drawing.Point(206, 162)
        Me.LAB_UL2.Name = "LAB_UL2"
        Me.LAB_UL2.Size = New System.Drawing.Size(30, 13)
        Me.LAB_UL2.TabIndex = 8
        Me.LAB_UL2.Text = ""
        '
        'GRB_Stage
        '
        Me.GRB_Stage.Controls.Add(Me.CHK_Active)
        Me.GRB_Stage.Controls.Add(Me.LabelZ1)
        Me.GRB_Stage.Controls.Add(Me.TXT_Z1)
        Me.GRB_Stage.Controls.Add(Me.LAB_UL3)
        Me.GRB_Stage.Controls.Add(Me.LabelZ2)
        Me.GRB_Stage.Controls.Add(Me.TXT_Z2)
        Me.GRB_Stage.Controls.Add(Me.LAB_UL4)
        Me.GRB_Stage.Controls.Add(Me.LabelqX1)
        Me.GRB_Stage.Controls.Add(Me.TXT_qX1)
        Me.GRB_Stage.Controls.Add(Me.LAB_US1)
        Me.GRB_Stage.Controls.Add(Me.LabelqZ1)
        Me.GRB_Stage.Controls.Add(Me.TXT_qZ1)
        Me.GRB_Stage.Controls.Add(Me.LAB_US2)
        Me.GRB_Stage.Controls.Add(Me.LabelqX2)
        Me.GRB_Stage.Controls.Add(Me.TXT_qX2)
        Me.GRB_Stage.Controls.Add(Me.LAB_US3)
        Me.GRB_Stage.Controls.Add(Me.LabelqZ2)
        Me.GRB_Stage.Controls.Add(Me.TXT_qZ2)
        Me.GRB_Stage.Controls.Add(Me.LAB_US4)
        Me.GRB_Stage.Controls.Add(Me.CHK_AllStages)
        Me.GRB_Stage.Location = New System.Drawing.Point(8, 188)
        Me.GRB_Stage.Name = "GRB_Stage"
        Me.GRB_Stage.Size = New System.Drawing.Size(330, 222)
        Me.GRB_Stage.TabIndex = 9
        Me.GRB_Stage.TabStop = False
        Me.GRB_Stage.Text = "Values at stage"
        '
        'CHK_Active
        '
        Me.CHK_Active.Id = "bfd7baca-883b-478f-81cc-18d8e9f8310b"
        Me.CHK_Active.Location = New System.Drawing.Point(10, 17)
        Me.CHK_Active.Name = "CHK_Active"
        Me.CHK_Active.Size = New System.Drawing.Size(300, 20)
        Me.CHK_Active.TabIndex = 0
        Me.CHK_Active.Text = "Surcharge is active in this stage"
        '
        'LabelZ1
        '
        Me.LabelZ1.AutoSize = True
        Me.LabelZ1.Location = New System.Drawing.Point(9, 45)
        Me.LabelZ1.Name = "LabelZ1"
        Me.LabelZ1.Size = New System.Drawing.Size(90, 13)
        Me.LabelZ1.TabIndex = 1
        Me.LabelZ1.Text = "Start Z1"
        '
        'TXT_Z1
        '
        Me.TXT_Z1.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Z1.Id = "ccb95845-94fe-47fa-a978-28b2c284a80d"
        Me.TXT_Z1.LabelText = ""
        Me.TXT_Z1.Location = New System.Drawing.Point(102, 41)
        Me.TXT_Z1.Name = "TXT_Z1"
        Me.TXT_Z1.Size = New System.Drawing.Size(90, 21)
        Me.TXT_Z1.TabIndex = 2
        Me.TXT_Z1.TextEditorWidth = 84
        '
        'LAB_UL3
        '
        Me.LAB_UL3.AutoSize = True
        Me.LAB_UL3.Location = New System.Drawing.Point(198, 45)
        Me.LAB_UL3.Name = "LAB_UL3"
        Me.LAB_UL3.Size = New System.Drawing.Size(30, 13)
        Me.LAB_UL3.TabIndex = 3
        Me.LAB_UL3.Text = ""
        '
        'LabelZ2
        '
        Me.LabelZ2.AutoSize = True
        Me.LabelZ2.Location = New System.Drawing.Point(9, 72)
        Me.LabelZ2.Name = "LabelZ2"
        Me.LabelZ2.Size = New System.Drawing.Size(90, 13)
        Me.LabelZ2.TabIndex = 4
        Me.LabelZ2.Text = "End Z2"
        '
        'TXT_Z2
        '
        Me.TXT_Z2.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Z2.Id = "0664c2e6-f88d-4f01-b3fb-a3576f7b8cff"
        Me.TXT_Z2.LabelText = ""
        Me.TXT_Z2.Location = New System.Drawing.Point(102, 68)
        Me.TXT_Z2.Name = "TXT_Z2"
        Me.TXT_Z2.Size = New System.Drawing.Size(90, 21)
        Me.TXT_Z2.TabIndex = 5
        Me.TXT_Z2.TextEditorWidth = 84
        '
        'LAB_UL4
        '
        Me.LAB_UL4.AutoSize = True
        Me.LAB_UL4.Location = New System.Drawing.Point(198, 72)
        Me.LAB_UL4.Name = "LAB_UL4"
        Me.LAB_UL4.Size = New System.Drawing.Size(30, 13)
        Me.LAB_UL4.TabIndex = 6
        Me.LAB_UL4.Text = ""
        '
        'LabelqX1
        '
        Me.LabelqX1.AutoSize = True
        Me.LabelqX1.Location = New System.Drawing.Point(9, 99)
        Me.LabelqX1.Name = "LabelqX1"
        Me.LabelqX1.Size = New System.Drawing.Size(90, 13)
        Me.LabelqX1.TabIndex = 7
        Me.LabelqX1.Text = "Start qX1"
        '
        'TXT_qX1
        '
        Me.TXT_qX1.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_qX1.Id = "022dffdd-274e-4d8b-90bc-cdabc9f87d9e"
        Me.TXT_qX1.LabelText = ""
        Me.TXT_qX1.Location = New System.Drawing.Point(102, 95)
        Me.TXT_qX1.Name = "TXT_qX1"
        Me.TXT_qX1.Size = New System.Drawing.Size(90, 21)
        Me.TXT_qX1.TabIndex = 8
        Me.TXT_qX1.TextEditorWidth = 84
        '
        'LAB_US1
        '
        Me.LAB_US1.AutoSize = True
        Me.LAB_US1.Location = New System.Drawing.Point(198, 99)
        Me.LAB_US1.Name = "LAB_US1"
        Me.LAB_US1.Size = New System.Drawing.Size(30, 13)
        Me.LAB_US1.TabIndex = 9
        Me.LAB_US1.Text = ""
        '
        'LabelqZ1
        '
        Me.LabelqZ1.AutoSize = True
        Me.LabelqZ1.Location = New System.Drawing.Point(9, 126)
        Me.LabelqZ1.Name = "LabelqZ1"
        Me.LabelqZ1.Size = New System.Drawing.Size(90, 13)
        Me.LabelqZ1.TabIndex = 10
        Me.LabelqZ1.Text = "Start qZ1"
        '
        'TXT_qZ1
        '
        Me.TXT_qZ1.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_qZ1.Id = "73dfd554-47ad-42f4-ae7d-98604885f47b"
        Me.TXT_qZ1.LabelText = ""
        Me.TXT_qZ1.Location = New System.Drawing.Point(102, 122)
        Me.TXT_qZ1.Name = "TXT_qZ1"
        Me.TXT_qZ1.Size = New System.Drawing.Size(90, 21)
        Me.TXT_qZ1.TabIndex = 11
        Me.TXT_qZ1.TextEditorWidth = 84
        '
        'LAB_US2
        '
        Me.LAB_US2.AutoSize = True
        Me.LAB_US2.Location = New System.Drawing.Point(198, 126)
        Me.LAB_US2.Name = "LAB_US2"
        Me.LAB_US2.Size = New System.Drawing.Size(30, 13)
        Me.LAB_US2.TabIndex = 12
        Me.LAB_US2.Text = ""
        '
        'LabelqX2
        '
        Me.LabelqX2.AutoSize = True
        Me.LabelqX2.Location = New System.Drawing.Point(9, 153)
        Me.LabelqX2.Name = "LabelqX2"
        Me.LabelqX2.Size = New System.Drawing.Size(90, 13)
        Me.LabelqX2.TabIndex = 13
        Me.LabelqX2.Text = "End qX2"
        '
        'TXT_qX2
        '
        Me.TXT_qX2.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_qX2.Id = "0118897f-48f7-4569-802b-6edb00a89ef4"
        Me.TXT_qX2.LabelText = ""
        Me.TXT_qX2.Location = New System.Drawing.Point(102, 149)
        Me.TXT_qX2.Name = "TXT_qX2"
        Me.TXT_qX2.Size = New System.Drawing.Size(90, 21)
        Me.TXT_qX2.TabIndex = 14
        Me.TXT_qX2.TextEditorWidth = 84
        '
        'LAB_US3
        '
        Me.LAB_US3.AutoSize = True
        Me.LAB_US3.Location = New System.Drawing.Point(198, 153)
        Me.LAB_US3.Name = "LAB_US3"
        Me.LAB_US3.Size = New System.Drawing.Size(30, 13)
        Me.LAB_US3.TabIndex = 15
        Me.LAB_US3.Text = ""
        '
        'LabelqZ2
        '
        Me.LabelqZ2.AutoSize = True
        Me.LabelqZ2.Location = New System.Drawing.Point(9, 180)
        Me.LabelqZ2.Name = "LabelqZ2"
        Me.LabelqZ2.Size = New System.Drawing.Size(90, 13)
        Me.LabelqZ2.TabIndex = 16
        Me.LabelqZ2.Text = "End qZ2"
        '
        'TXT_qZ2
        '
        Me.TXT_qZ2.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_qZ2.Id = "99f153c8-82df-4c20-89e5-eb42ab513d05"
        Me.TXT_qZ2.LabelText = ""
        Me.TXT_qZ2.Location = New System.Drawing.Point(102, 176)
        Me.TXT_qZ2.Name = "TXT_qZ2"
        Me.TXT_qZ2.Size = New System.Drawing.Size(90, 21)
        Me.TXT_qZ2.TabIndex = 17
        Me.TXT_qZ2.TextEditorWidth = 84
        '
        'LAB_US4
        '
        Me.LAB_US4.AutoSize = True
        Me.LAB_US4.Location = New System.Drawing.Point(198, 180)
        Me.LAB_US4.Name = "LAB_US4"
        Me.LAB_US4.Size = New System.Drawing.Size(30, 13)
        Me.LAB_US4.TabIndex = 18
        Me.LAB_US4.Text = ""
        '
        'CHK_AllStages
        '
        Me.CHK_AllStages.Id = "ce6dc79e-ad65-4cc4-b7b3-aa4f1755b7d9"
        Me.CHK_AllStages.Location = New System.Drawing.Point(10, 200)
        Me.CHK_AllStages.Name = "CHK_AllStages"
        Me.CHK_AllStages.Size = New System.Drawing.Size(310, 20)
        Me.CHK_AllStages.TabIndex = 19
        Me.CHK_AllStages.Text = "Apply the same magnitudes to all stages"
        '
        'CHK_Elastic
        '
        Me.CHK_Elastic.Id = "c5d2bdfb-f914-462b-95e6-a002fb800ff1"
        Me.CHK_Elastic.Location = New System.Drawing.Point(12, 416)
        Me.CHK_Elastic.Name = "CHK_Elastic"
        Me.CHK_Elastic.Size = New System.Drawing.Size(320, 20)
        Me.CHK_Elastic.TabIndex = 10
        Me.CHK_Elastic.Text = "Elastic surcharge (otherwise pressure)"
        '
        'CHK_Perm
        '
        Me.CHK_Perm.Id = "d6d5e3af-daa3-4d52-a25a-9bbee0d9f9f7"
        Me.CHK_Perm.Location = New System.Drawing.Point(12, 438)
        Me.CHK_Perm.Name = "CHK_Perm"
        Me.CHK_Perm.Size = New System.Drawing.Size(320, 20)
        Me.CHK_Perm.TabIndex = 11
        Me.CHK_Perm.Text = "Surcharge is permanent (otherwise temporary)"
        '
        'CHK_Field
        '
        Me.CHK_Field.Id = "0e3fad61-e03d-4196-8b27-1897aea954b6"
        Me.CHK_Field.Location = New System.Drawing.Point(12, 460)
        Me.CHK_Field.Name = "CHK_Field"
        Me.CHK_Field.Size = New System.Drawing.Size(320, 20)
        Me.CHK_Field.TabIndex = 12
        Me.CHK_Field.Text = "Field surcharge"
        '
        'CHK_CutOff
        '
        Me.CHK_CutOff.Id = "123d9b37-968a-4393-991a-c8aefbdc6d51"
        Me.CHK_CutOff.Location = New System.Drawing.Point(12, 482)
        Me.CHK_CutOff.Name = "CHK_CutOff"
        Me.CHK_CutOff.Size = New System.Drawing.Size(320, 20)
        Me.CHK_CutOff.TabIndex = 13
        Me.CHK_CutOff.Text = "Cut off the surcharge effect above its elevation"
        '
        'BTNOk
        '
        Me.BTNOk.Location = New System.Drawing.Point(212, 510)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(58, 23)
        Me.BTNOk.TabIndex = 14
        Me.BTNOk.Text = "OK"
        Me.BTNOk.UseVisualStyleBackColor = True
        '
        'BTNCancel
        '
        Me.BTNCancel.Location = New System.Drawing.Point(278, 510)
        Me.BTNCancel.Name = "BTNCancel"
        Me.BTNCancel.Size = New System.Drawing.Size(58, 23)
        Me.BTNCancel.TabIndex = 15
        Me.BTNCancel.Text = "Cancel"
        Me.BTNCancel.CausesValidation = False
        Me.BTNCancel.UseVisualStyleBackColor = True
        '
        'FormFrameSkinner1
        '
        Me.FormFrameSkinner1.Form = Me
        '
        'FRM_EditSurfaceLoad
        '
        Me.AcceptButton = Me.BTNOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.BTNCancel
        Me.ClientSize = New System.Drawing.Size(346, 541)
        Me.Controls.Add(Me.LabelName)
        Me.Controls.Add(Me.TXT_Name)
        Me.Controls.Add(Me.GRB_Type)
        Me.Controls.Add(Me.LabelX1)
        Me.Controls.Add(Me.TXT_X1)
        Me.Controls.Add(Me.LAB_UL1)
        Me.Controls.Add(Me.LabelX2)
        Me.Controls.Add(Me.TXT_X2)
        Me.Controls.Add(Me.LAB_UL2)
        Me.Controls.Add(Me.GRB_Stage)
        Me.Controls.Add(Me.CHK_Elastic)
        Me.Controls.Add(Me.CHK_Perm)
        Me.Controls.Add(Me.CHK_Field)
        Me.Controls.Add(Me.CHK_CutOff)
        Me.Controls.Add(Me.BTNOk)
        Me.Controls.Add(Me.BTNCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_EditSurfaceLoad"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Surcharge"
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GRB_Type.ResumeLayout(False)
        Me.GRB_Type.PerformLayout()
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
    Friend WithEvents LabelX1 As System.Windows.Forms.Label
    Friend WithEvents TXT_X1 As Elegant.Ui.TextBox
    Friend WithEvents LAB_UL1 As System.Windows.Forms.Label
    Friend WithEvents LabelX2 As System.Windows.Forms.Label
    Friend WithEvents TXT_X2 As Elegant.Ui.TextBox
    Friend WithEvents LAB_UL2 As System.Windows.Forms.Label
    Friend WithEvents GRB_Stage As System.Windows.Forms.GroupBox
    Friend WithEvents CHK_Active As Elegant.Ui.CheckBox
    Friend WithEvents LabelZ1 As System.Windows.Forms.Label
    Friend WithEvents TXT_Z1 As Elegant.Ui.TextBox
    Friend WithEvents LAB_UL3 As System.Windows.Forms.Label
    Friend WithEvents LabelZ2 As System.Windows.Forms.Label
    Friend WithEvents TXT_Z2 As Elegant.Ui.TextBox
    Friend WithEvents LAB_UL4 As System.Windows.Forms.Label
    Friend WithEvents LabelqX1 As System.Windows.Forms.Label
    Friend WithEvents TXT_qX1 As Elegant.Ui.TextBox
    Friend WithEvents LAB_US1 As System.Windows.Forms.Label
    Friend WithEvents LabelqZ1 As System.Windows.Forms.Label
    Friend WithEvents TXT_qZ1 As Elegant.Ui.TextBox
    Friend WithEvents LAB_US2 As System.Windows.Forms.Label
    Friend WithEvents LabelqX2 As System.Windows.Forms.Label
    Friend WithEvents TXT_qX2 As Elegant.Ui.TextBox
    Friend WithEvents LAB_US3 As System.Windows.Forms.Label
    Friend WithEvents LabelqZ2 As System.Windows.Forms.Label
    Friend WithEvents TXT_qZ2 As Elegant.Ui.TextBox
    Friend WithEvents LAB_US4 As System.Windows.Forms.Label
    Friend WithEvents CHK_AllStages As Elegant.Ui.CheckBox
    Friend WithEvents CHK_Elastic As Elegant.Ui.CheckBox
    Friend WithEvents CHK_Perm As Elegant.Ui.CheckBox
    Friend WithEvents CHK_Field As Elegant.Ui.CheckBox
    Friend WithEvents CHK_CutOff As Elegant.Ui.CheckBox
    Friend WithEvents BTNOk As System.Windows.Forms.Button
    Friend WithEvents BTNCancel As System.Windows.Forms.Button
    Friend WithEvents FormFrameSkinner1 As Elegant.Ui.FormFrameSkinner
End Class
