<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_matChange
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
        Me.GRB_List = New System.Windows.Forms.GroupBox()
        Me.LST_Changes = New System.Windows.Forms.ListBox()
        Me.BTN_New = New Elegant.Ui.Button()
        Me.BTN_Delete = New Elegant.Ui.Button()
        Me.GRB_Change = New System.Windows.Forms.GroupBox()
        Me.LAB_ID = New System.Windows.Forms.Label()
        Me.TXT_ID = New System.Windows.Forms.TextBox()
        Me.LAB_MatType = New System.Windows.Forms.Label()
        Me.CBX_MatType = New System.Windows.Forms.ComboBox()
        Me.LAB_Mat = New System.Windows.Forms.Label()
        Me.CBX_Mat = New System.Windows.Forms.ComboBox()
        Me.LAB_Eold = New System.Windows.Forms.Label()
        Me.TXT_Eold = New System.Windows.Forms.TextBox()
        Me.LAB_U_Eold = New System.Windows.Forms.Label()
        Me.LAB_Enew = New System.Windows.Forms.Label()
        Me.TXT_Enew = New System.Windows.Forms.TextBox()
        Me.LAB_U_Enew = New System.Windows.Forms.Label()
        Me.BTNOk = New Elegant.Ui.Button()
        Me.BTNCancel = New Elegant.Ui.Button()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.FormFrameSkinner1 = New Elegant.Ui.FormFrameSkinner()
        Me.GRB_List.SuspendLayout()
        Me.GRB_Change.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LST_Changes
        '
        Me.LST_Changes.Location = New System.Drawing.Point(8, 18)
        Me.LST_Changes.Name = "LST_Changes"
        Me.LST_Changes.Size = New System.Drawing.Size(184, 160)
        Me.LST_Changes.TabIndex = 1
        Me.LST_Changes.FormattingEnabled = True
        Me.LST_Changes.HorizontalScrollbar = True
        '
        'BTN_New
        '
        Me.BTN_New.Id = "ff342ab5-2ba2-47cf-8ac6-87ebadb67c8a"
        Me.BTN_New.Location = New System.Drawing.Point(8, 182)
        Me.BTN_New.Name = "BTN_New"
        Me.BTN_New.Size = New System.Drawing.Size(184, 23)
        Me.BTN_New.TabIndex = 2
        Me.BTN_New.Text = "New material change"
        '
        'BTN_Delete
        '
        Me.BTN_Delete.Id = "18769dc8-cee0-4280-8578-d5d388955c53"
        Me.BTN_Delete.Location = New System.Drawing.Point(8, 209)
        Me.BTN_Delete.Name = "BTN_Delete"
        Me.BTN_Delete.Size = New System.Drawing.Size(184, 23)
        Me.BTN_Delete.TabIndex = 3
        Me.BTN_Delete.Text = "Delete material change"
        '
        'GRB_List
        '
        Me.GRB_List.Controls.Add(Me.LST_Changes)
        Me.GRB_List.Controls.Add(Me.BTN_New)
        Me.GRB_List.Controls.Add(Me.BTN_Delete)
        Me.GRB_List.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_List.Location = New System.Drawing.Point(4, 2)
        Me.GRB_List.Name = "GRB_List"
        Me.GRB_List.Size = New System.Drawing.Size(200, 242)
        Me.GRB_List.TabIndex = 4
        Me.GRB_List.TabStop = False
        Me.GRB_List.Text = "Changes in this stage"
        '
        'LAB_ID
        '
        Me.LAB_ID.Location = New System.Drawing.Point(8, 21)
        Me.LAB_ID.Name = "LAB_ID"
        Me.LAB_ID.Size = New System.Drawing.Size(210, 16)
        Me.LAB_ID.TabIndex = 5
        Me.LAB_ID.AutoSize = False
        Me.LAB_ID.Text = "Name"
        '
        'TXT_ID
        '
        Me.TXT_ID.Location = New System.Drawing.Point(220, 18)
        Me.TXT_ID.Name = "TXT_ID"
        Me.TXT_ID.Size = New System.Drawing.Size(70, 20)
        Me.TXT_ID.TabIndex = 6
        '
        'LAB_MatType
        '
        Me.LAB_MatType.Location = New System.Drawing.Point(8, 45)
        Me.LAB_MatType.Name = "LAB_MatType"
        Me.LAB_MatType.Size = New System.Drawing.Size(110, 16)
        Me.LAB_MatType.TabIndex = 7
        Me.LAB_MatType.AutoSize = False
        Me.LAB_MatType.Text = "Material family"
        '
        'CBX_MatType
        '
        Me.CBX_MatType.Location = New System.Drawing.Point(120, 42)
        Me.CBX_MatType.Name = "CBX_MatType"
        Me.CBX_MatType.Size = New System.Drawing.Size(164, 21)
        Me.CBX_MatType.TabIndex = 8
        Me.CBX_MatType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBX_MatType.FormattingEnabled = True
        '
        'LAB_Mat
        '
        Me.LAB_Mat.Location = New System.Drawing.Point(8, 70)
        Me.LAB_Mat.Name = "LAB_Mat"
        Me.LAB_Mat.Size = New System.Drawing.Size(110, 16)
        Me.LAB_Mat.TabIndex = 9
        Me.LAB_Mat.AutoSize = False
        Me.LAB_Mat.Text = "Material"
        '
        'CBX_Mat
        '
        Me.CBX_Mat.Location = New System.Drawing.Point(120, 67)
        Me.CBX_Mat.Name = "CBX_Mat"
        Me.CBX_Mat.Size = New System.Drawing.Size(164, 21)
        Me.CBX_Mat.TabIndex = 10
        Me.CBX_Mat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBX_Mat.FormattingEnabled = True
        '
        'LAB_Eold
        '
        Me.LAB_Eold.Location = New System.Drawing.Point(8, 95)
        Me.LAB_Eold.Name = "LAB_Eold"
        Me.LAB_Eold.Size = New System.Drawing.Size(166, 16)
        Me.LAB_Eold.TabIndex = 11
        Me.LAB_Eold.AutoSize = False
        Me.LAB_Eold.Text = "Material modulus E"
        '
        'TXT_Eold
        '
        Me.TXT_Eold.Location = New System.Drawing.Point(176, 92)
        Me.TXT_Eold.Name = "TXT_Eold"
        Me.TXT_Eold.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Eold.TabIndex = 12
        Me.TXT_Eold.ReadOnly = True
        '
        'LAB_U_Eold
        '
        Me.LAB_U_Eold.Location = New System.Drawing.Point(250, 95)
        Me.LAB_U_Eold.Name = "LAB_U_Eold"
        Me.LAB_U_Eold.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_Eold.TabIndex = 13
        Me.LAB_U_Eold.AutoSize = False
        Me.LAB_U_Eold.Text = "ksi"
        '
        'LAB_Enew
        '
        Me.LAB_Enew.Location = New System.Drawing.Point(8, 119)
        Me.LAB_Enew.Name = "LAB_Enew"
        Me.LAB_Enew.Size = New System.Drawing.Size(166, 16)
        Me.LAB_Enew.TabIndex = 14
        Me.LAB_Enew.AutoSize = False
        Me.LAB_Enew.Text = "New modulus E"
        '
        'TXT_Enew
        '
        Me.TXT_Enew.Location = New System.Drawing.Point(176, 116)
        Me.TXT_Enew.Name = "TXT_Enew"
        Me.TXT_Enew.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Enew.TabIndex = 15
        '
        'LAB_U_Enew
        '
        Me.LAB_U_Enew.Location = New System.Drawing.Point(250, 119)
        Me.LAB_U_Enew.Name = "LAB_U_Enew"
        Me.LAB_U_Enew.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_Enew.TabIndex = 16
        Me.LAB_U_Enew.AutoSize = False
        Me.LAB_U_Enew.Text = "ksi"
        '
        'GRB_Change
        '
        Me.GRB_Change.Controls.Add(Me.LAB_ID)
        Me.GRB_Change.Controls.Add(Me.TXT_ID)
        Me.GRB_Change.Controls.Add(Me.LAB_MatType)
        Me.GRB_Change.Controls.Add(Me.CBX_MatType)
        Me.GRB_Change.Controls.Add(Me.LAB_Mat)
        Me.GRB_Change.Controls.Add(Me.CBX_Mat)
        Me.GRB_Change.Controls.Add(Me.LAB_Eold)
        Me.GRB_Change.Controls.Add(Me.TXT_Eold)
        Me.GRB_Change.Controls.Add(Me.LAB_U_Eold)
        Me.GRB_Change.Controls.Add(Me.LAB_Enew)
        Me.GRB_Change.Controls.Add(Me.TXT_Enew)
        Me.GRB_Change.Controls.Add(Me.LAB_U_Enew)
        Me.GRB_Change.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Change.Location = New System.Drawing.Point(208, 2)
        Me.GRB_Change.Name = "GRB_Change"
        Me.GRB_Change.Size = New System.Drawing.Size(300, 146)
        Me.GRB_Change.TabIndex = 17
        Me.GRB_Change.TabStop = False
        Me.GRB_Change.Text = "Material change"
        '
        'BTNOk
        '
        Me.BTNOk.Id = "097af267-eed2-4b12-965a-004018936a43"
        Me.BTNOk.Location = New System.Drawing.Point(348, 250)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(75, 23)
        Me.BTNOk.TabIndex = 18
        Me.BTNOk.Text = "OK"
        '
        'BTNCancel
        '
        Me.BTNCancel.Id = "24f85d21-7ceb-48f3-b023-f7312086bcc2"
        Me.BTNCancel.Location = New System.Drawing.Point(428, 250)
        Me.BTNCancel.Name = "BTNCancel"
        Me.BTNCancel.Size = New System.Drawing.Size(75, 23)
        Me.BTNCancel.TabIndex = 19
        Me.BTNCancel.Text = "Cancel"
        Me.BTNCancel.CausesValidation = False
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'FormFrameSkinner1
        '
        Me.FormFrameSkinner1.Form = Me
        '
        'FRM_matChange
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(512, 280)
        Me.Controls.Add(Me.BTNCancel)
        Me.Controls.Add(Me.BTNOk)
        Me.Controls.Add(Me.GRB_Change)
        Me.Controls.Add(Me.GRB_List)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_matChange"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Material Changes"
        Me.GRB_List.ResumeLayout(False)
        Me.GRB_List.PerformLayout()
        Me.GRB_Change.ResumeLayout(False)
        Me.GRB_Change.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GRB_List As System.Windows.Forms.GroupBox
    Friend WithEvents LST_Changes As System.Windows.Forms.ListBox
    Friend WithEvents BTN_New As Elegant.Ui.Button
    Friend WithEvents BTN_Delete As Elegant.Ui.Button
    Friend WithEvents GRB_Change As System.Windows.Forms.GroupBox
    Friend WithEvents LAB_ID As System.Windows.Forms.Label
    Friend WithEvents TXT_ID As System.Windows.Forms.TextBox
    Friend WithEvents LAB_MatType As System.Windows.Forms.Label
    Friend WithEvents CBX_MatType As System.Windows.Forms.ComboBox
    Friend WithEvents LAB_Mat As System.Windows.Forms.Label
    Friend WithEvents CBX_Mat As System.Windows.Forms.ComboBox
    Friend WithEvents LAB_Eold As System.Windows.Forms.Label
    Friend WithEvents TXT_Eold As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Eold As System.Windows.Forms.Label
    Friend WithEvents LAB_Enew As System.Windows.Forms.Label
    Friend WithEvents TXT_Enew As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Enew As System.Windows.Forms.Label
    Friend WithEvents BTNOk As Elegant.Ui.Button
    Friend WithEvents BTNCancel As Elegant.Ui.Button
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents FormFrameSkinner1 As Elegant.Ui.FormFrameSkinner
End Class
