<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_ChangeCommand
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
        Me.LabelSoil = New System.Windows.Forms.Label()
        Me.CBX_Soil = New Elegant.Ui.ComboBox()
        Me.CHK_Layer = New Elegant.Ui.CheckBox()
        Me.TXT_Layer = New Elegant.Ui.TextBox()
        Me.LabelVar = New System.Windows.Forms.Label()
        Me.CBX_Var = New Elegant.Ui.ComboBox()
        Me.LabelVAL = New System.Windows.Forms.Label()
        Me.TXT_VAL = New Elegant.Ui.TextBox()
        Me.LAB_UVAL = New System.Windows.Forms.Label()
        Me.GRB_Side = New System.Windows.Forms.GroupBox()
        Me.RB_Both = New Elegant.Ui.RadioButton()
        Me.RB_Upper = New Elegant.Ui.RadioButton()
        Me.RB_Lower = New Elegant.Ui.RadioButton()
        Me.LabelnACT = New System.Windows.Forms.Label()
        Me.TXT_nACT = New Elegant.Ui.TextBox()
        Me.LabelnFIN = New System.Windows.Forms.Label()
        Me.TXT_nFIN = New Elegant.Ui.TextBox()
        Me.BTNOk = New System.Windows.Forms.Button()
        Me.BTNCancel = New System.Windows.Forms.Button()
        Me.FormFrameSkinner1 = New Elegant.Ui.FormFrameSkinner()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GRB_Side.SuspendLayout()
        Me.SuspendLayout()
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'LabelSoil
        '
        Me.LabelSoil.AutoSize = True
        Me.LabelSoil.Location = New System.Drawing.Point(9, 14)
        Me.LabelSoil.Name = "LabelSoil"
        Me.LabelSoil.Size = New System.Drawing.Size(60, 13)
        Me.LabelSoil.TabIndex = 0
        Me.LabelSoil.Text = "Soil type"
        '
        'CBX_Soil
        '
        Me.CBX_Soil.BackColor = System.Drawing.SystemColors.Window
        Me.CBX_Soil.Editable = False
        Me.CBX_Soil.FormattingEnabled = False
        Me.CBX_Soil.Id = "07ea7def-fd3c-4b56-9b9f-8925d570f449"
        Me.CBX_Soil.LabelText = ""
        Me.CBX_Soil.Location = New System.Drawing.Point(110, 10)
        Me.CBX_Soil.Name = "CBX_Soil"
        Me.CBX_Soil.Size = New System.Drawing.Size(220, 21)
        Me.CBX_Soil.TabIndex = 1
        Me.CBX_Soil.TextEditorWidth = 214
        '
        'CHK_Layer
        '
        Me.CHK_Layer.Id = "9f881651-f641-4e5a-853d-a94e4b43241e"
        Me.CHK_Layer.Location = New System.Drawing.Point(12, 37)
        Me.CHK_Layer.Name = "CHK_Layer"
        Me.CHK_Layer.Size = New System.Drawing.Size(200, 20)
        Me.CHK_Layer.TabIndex = 2
        Me.CHK_Layer.Text = "Apply to one layer only, layer"
        '
        'TXT_Layer
        '
        Me.TXT_Layer.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Layer.Id = "fb5f97e6-b4a1-4f4a-a690-6167a70af4d1"
        Me.TXT_Layer.LabelText = ""
        Me.TXT_Layer.Location = New System.Drawing.Point(240, 36)
        Me.TXT_Layer.Name = "TXT_Layer"
        Me.TXT_Layer.Size = New System.Drawing.Size(90, 21)
        Me.TXT_Layer.TabIndex = 3
        Me.TXT_Layer.TextEditorWidth = 84
        '
        'LabelVar
        '
        Me.LabelVar.AutoSize = True
        Me.LabelVar.Location = New System.Drawing.Point(9, 68)
        Me.LabelVar.Name = "LabelVar"
        Me.LabelVar.Size = New System.Drawing.Size(60, 13)
        Me.LabelVar.TabIndex = 4
        Me.LabelVar.Text = "Parameter"
        '
        'CBX_Var
        '
        Me.CBX_Var.BackColor = System.Drawing.SystemColors.Window
        Me.CBX_Var.Editable = False
        Me.CBX_Var.FormattingEnabled = False
        Me.CBX_Var.Id = "f8a98db1-d08a-4259-ae39-5db79a8437d9"
        Me.CBX_Var.LabelText = ""
        Me.CBX_Var.Location = New System.Drawing.Point(110, 64)
        Me.CBX_Var.Name = "CBX_Var"
        Me.CBX_Var.Size = New System.Drawing.Size(220, 21)
        Me.CBX_Var.TabIndex = 5
        Me.CBX_Var.TextEditorWidth = 214
        '
        'LabelVAL
        '
        Me.LabelVAL.AutoSize = True
        Me.LabelVAL.Location = New System.Drawing.Point(9, 95)
        Me.LabelVAL.Name = "LabelVAL"
        Me.LabelVAL.Size = New System.Drawing.Size(90, 13)
        Me.LabelVAL.TabIndex = 6
        Me.LabelVAL.Text = "New value"
        '
        'TXT_VAL
        '
        Me.TXT_VAL.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_VAL.Id = "9a407b35-aeef-41bf-b063-91fc51ef488a"
        Me.TXT_VAL.LabelText = ""
        Me.TXT_VAL.Location = New System.Drawing.Point(110, 91)
        Me.TXT_VAL.Name = "TXT_VAL"
        Me.TXT_VAL.Size = New System.Drawing.Size(90, 21)
        Me.TXT_VAL.TabIndex = 7
        Me.TXT_VAL.TextEditorWidth = 84
        '
        'LAB_UVAL
        '
        Me.LAB_UVAL.AutoSize = True
        Me.LAB_UVAL.Location = New System.Drawing.Point(206, 95)
        Me.LAB_UVAL.Name = "LAB_UVAL"
        Me.LAB_UVAL.Size = New System.Drawing.Size(30, 13)
        Me.LAB_UVAL.TabIndex = 8
        Me.LAB_UVAL.Text = ""
        '
        'GRB_Side
        '
        Me.GRB_Side.Controls.Add(Me.RB_Both)
        Me.GRB_Side.Controls.Add(Me.RB_Upper)
        Me.GRB_Side.Controls.Add(Me.RB_Lower)
        Me.GRB_Side.Location = New System.Drawing.Point(8, 118)
        Me.GRB_Side.Name = "GRB_Side"
        Me.GRB_Side.Size = New System.Drawing.Size(322, 86)
        Me.GRB_Side.TabIndex = 9
        Me.GRB_Side.TabStop = False
        Me.GRB_Side.Text = "Side of the wall"
        '
        'RB_Both
        '
        Me.RB_Both.Id = "3bb9fed9-86bf-4511-a388-88e3b88ebb7a"
        Me.RB_Both.Location = New System.Drawing.Point(10, 17)
        Me.RB_Both.Name = "RB_Both"
        Me.RB_Both.Size = New System.Drawing.Size(300, 20)
        Me.RB_Both.TabIndex = 0
        Me.RB_Both.Text = "Both sides"
        '
        'RB_Upper
        '
        Me.RB_Upper.Id = "1dbfe420-c6f8-45b0-9395-565d10a8eca7"
        Me.RB_Upper.Location = New System.Drawing.Point(10, 38)
        Me.RB_Upper.Name = "RB_Upper"
        Me.RB_Upper.Size = New System.Drawing.Size(300, 20)
        Me.RB_Upper.TabIndex = 1
        Me.RB_Upper.Text = "Upper (retained) side only"
        '
        'RB_Lower
        '
        Me.RB_Lower.Id = "e51258d7-ce8b-42d7-a018-e567dc906cd5"
        Me.RB_Lower.Location = New System.Drawing.Point(10, 59)
        Me.RB_Lower.Name = "RB_Lower"
        Me.RB_Lower.Size = New System.Drawing.Size(300, 20)
        Me.RB_Lower.TabIndex = 2
        Me.RB_Lower.Text = "Lower (excavated) side only"
        '
        'LabelnACT
        '
        Me.LabelnACT.AutoSize = True
        Me.LabelnACT.Location = New System.Drawing.Point(9, 216)
        Me.LabelnACT.Name = "LabelnACT"
        Me.LabelnACT.Size = New System.Drawing.Size(90, 13)
        Me.LabelnACT.TabIndex = 10
        Me.LabelnACT.Text = "From stage"
        '
        'TXT_nACT
        '
        Me.TXT_nACT.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_nACT.Id = "8fe31de3-809c-4a83-af69-bd3f7fa07422"
        Me.TXT_nACT.LabelText = ""
        Me.TXT_nACT.Location = New System.Drawing.Point(110, 212)
        Me.TXT_nACT.Name = "TXT_nACT"
        Me.TXT_nACT.Size = New System.Drawing.Size(90, 21)
        Me.TXT_nACT.TabIndex = 11
        Me.TXT_nACT.TextEditorWidth = 84
        '
        'LabelnFIN
        '
        Me.LabelnFIN.AutoSize = True
        Me.LabelnFIN.Location = New System.Drawing.Point(9, 243)
        Me.LabelnFIN.Name = "LabelnFIN"
        Me.LabelnFIN.Size = New System.Drawing.Size(90, 13)
        Me.LabelnFIN.TabIndex = 12
        Me.LabelnFIN.Text = "To stage"
        '
        'TXT_nFIN
        '
        Me.TXT_nFIN.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_nFIN.Id = "449ec145-e9d0-4d29-9ad3-ba6c97668f3c"
        Me.TXT_nFIN.LabelText = ""
        Me.TXT_nFIN.Location = New System.Drawing.Point(110, 239)
        Me.TXT_nFIN.Name = "TXT_nFIN"
        Me.TXT_nFIN.Size = New System.Drawing.Size(90, 21)
        Me.TXT_nFIN.TabIndex = 13
        Me.TXT_nFIN.TextEditorWidth = 84
        '
        'BTNOk
        '
        Me.BTNOk.Location = New System.Drawing.Point(206, 270)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(58, 23)
        Me.BTNOk.TabIndex = 14
        Me.BTNOk.Text = "OK"
        Me.BTNOk.UseVisualStyleBackColor = True
        '
        'BTNCancel
        '
        Me.BTNCancel.Location = New System.Drawing.Point(272, 270)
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
        'FRM_ChangeCommand
        '
        Me.AcceptButton = Me.BTNOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.BTNCancel
        Me.ClientSize = New System.Drawing.Size(338, 301)
        Me.Controls.Add(Me.LabelSoil)
        Me.Controls.Add(Me.CBX_Soil)
        Me.Controls.Add(Me.CHK_Layer)
        Me.Controls.Add(Me.TXT_Layer)
        Me.Controls.Add(Me.LabelVar)
        Me.Controls.Add(Me.CBX_Var)
        Me.Controls.Add(Me.LabelVAL)
        Me.Controls.Add(Me.TXT_VAL)
        Me.Controls.Add(Me.LAB_UVAL)
        Me.Controls.Add(Me.GRB_Side)
        Me.Controls.Add(Me.LabelnACT)
        Me.Controls.Add(Me.TXT_nACT)
        Me.Controls.Add(Me.LabelnFIN)
        Me.Controls.Add(Me.TXT_nFIN)
        Me.Controls.Add(Me.BTNOk)
        Me.Controls.Add(Me.BTNCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_ChangeCommand"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Soil Change Command"
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GRB_Side.ResumeLayout(False)
        Me.GRB_Side.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents LabelSoil As System.Windows.Forms.Label
    Friend WithEvents CBX_Soil As Elegant.Ui.ComboBox
    Friend WithEvents CHK_Layer As Elegant.Ui.CheckBox
    Friend WithEvents TXT_Layer As Elegant.Ui.TextBox
    Friend WithEvents LabelVar As System.Windows.Forms.Label
    Friend WithEvents CBX_Var As Elegant.Ui.ComboBox
    Friend WithEvents LabelVAL As System.Windows.Forms.Label
    Friend WithEvents TXT_VAL As Elegant.Ui.TextBox
    Friend WithEvents LAB_UVAL As System.Windows.Forms.Label
    Friend WithEvents GRB_Side As System.Windows.Forms.GroupBox
    Friend WithEvents RB_Both As Elegant.Ui.RadioButton
    Friend WithEvents RB_Upper As Elegant.Ui.RadioButton
    Friend WithEvents RB_Lower As Elegant.Ui.RadioButton
    Friend WithEvents LabelnACT As System.Windows.Forms.Label
    Friend WithEvents TXT_nACT As Elegant.Ui.TextBox
    Friend WithEvents LabelnFIN As System.Windows.Forms.Label
    Friend WithEvents TXT_nFIN As Elegant.Ui.TextBox
    Friend WithEvents BTNOk As System.Windows.Forms.Button
    Friend WithEvents BTNCancel As System.Windows.Forms.Button
    Friend WithEvents FormFrameSkinner1 As Elegant.Ui.FormFrameSkinner
End Class
