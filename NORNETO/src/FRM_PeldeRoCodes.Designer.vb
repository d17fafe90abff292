<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_PeldeRoCodes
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_PeldeRoCodes))
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TXT_1 = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.BTN_Act3 = New System.Windows.Forms.Label()
        Me.BTN_Act1 = New Elegant.Ui.Button()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.BTN_Act2 = New Elegant.Ui.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.Button1 = New Elegant.Ui.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.BTN_ActNow = New Elegant.Ui.Button()
        Me.textBoxInputActCode = New Elegant.Ui.TextBox()
        Me.textBoxAuthRequestCode = New Elegant.Ui.TextBox()
        Me.Label6 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.BTN_ActUSB = New Elegant.Ui.Button()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.BTN_ActivateCaverSteel = New Elegant.Ui.Button()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.TXT_Caver = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.TXT_SteelWorld = New System.Windows.Forms.TextBox()
        Me.FormFrameSkinner1 = New Elegant.Ui.FormFrameSkinner()
        Me.buttonOK = New Elegant.Ui.Button()
        Me.buttonCancel = New Elegant.Ui.Button()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(80, 2)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(298, 56)
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'Label1
        '
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(6, 7)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(433, 38)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "If you have been provided with USB codes please copy paste them directly into the" & _
    " text box below. Then Press ACTIVATE Now. You will not need a software based act" & _
    "ivation."
        '
        'TXT_1
        '
        Me.TXT_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.TXT_1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TXT_1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.TXT_1.Location = New System.Drawing.Point(7, 48)
        Me.TXT_1.Multiline = True
        Me.TXT_1.Name = "TXT_1"
        Me.TXT_1.Size = New System.Drawing.Size(432, 95)
        Me.TXT_1.TabIndex = 2
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.Label2.Location = New System.Drawing.Point(37, 79)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(176, 13)
        Me.Label2.TabIndex = 9
        Me.Label2.Text = "Authorization Request Code"
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Location = New System.Drawing.Point(6, 59)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(454, 226)
        Me.TabControl1.TabIndex = 14
        '
        'TabPage1
        '
        Me.TabPage1.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.TabPage1.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.TabPage1.Controls.Add(Me.BTN_Act3)
        Me.TabPage1.Controls.Add(Me.BTN_Act1)
        Me.TabPage1.Controls.Add(Me.Label7)
        Me.TabPage1.Controls.Add(Me.BTN_Act2)
        Me.TabPage1.Controls.Add(Me.Label5)
        Me.TabPage1.Controls.Add(Me.Button1)
        Me.TabPage1.Controls.Add(Me.Label4)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(446, 200)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "1.  Activation Option"
        '
        'BTN_Act3
        '
        Me.BTN_Act3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.BTN_Act3.Location = New System.Drawing.Point(154, 155)
        Me.BTN_Act3.Name = "BTN_Act3"
        Me.BTN_Act3.Size = New System.Drawing.Size(138, 39)
        Me.BTN_Act3.TabIndex = 9
        Me.BTN_Act3.Text = "USE THIS OPTION IF YOU DO NOT HAVE A USB KEY."
        Me.BTN_Act3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'BTN_Act1
        '
        Me.BTN_Act1.Id = "d9cb1e3d-b57d-42ea-aa53-7ca6dfd8b154"
        Me.BTN_Act1.Location = New System.Drawing.Point(154, 61)
        Me.BTN_Act1.Name = "BTN_Act1"
        Me.BTN_Act1.Size = New System.Drawing.Size(138, 84)
        Me.BTN_Act1.TabIndex = 8
        Me.BTN_Act1.Text = "2. Activate all conventional features including gravity wall analysis. "
        '
        'Label7
        '
        Me.Label7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.Label7.Location = New System.Drawing.Point(303, 155)
        Me.Label7.Name = "Label7"
        Me.Label7.Size = New System.Drawing.Size(137, 39)
        Me.Label7.TabIndex = 7
        Me.Label7.Text = "USE THIS OPTION IF YOU DO NOT HAVE A USB KEY."
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'BTN_Act2
        '
        Me.BTN_Act2.Id = "3202474f-d25c-4b92-b628-b08f9b9a671a"
        Me.BTN_Act2.Location = New System.Drawing.Point(303, 61)
        Me.BTN_Act2.Name = "BTN_Act2"
        Me.BTN_Act2.Size = New System.Drawing.Size(137, 84)
        Me.BTN_Act2.TabIndex = 6
        Me.BTN_Act2.Text = "3. Activate only gravity wall design options."
        '
        'Label5
        '
        Me.Label5.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.Label5.Location = New System.Drawing.Point(6, 155)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(137, 39)
        Me.Label5.TabIndex = 5
        Me.Label5.Text = "USE THIS OPTION IF YOU HAVE A USB KEY."
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Button1
        '
        Me.Button1.Id = "0bdbe379-93dc-4840-8cee-d2576a3dcd4f"
        Me.Button1.Location = New System.Drawing.Point(6, 61)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(137, 84)
        Me.Button1.TabIndex = 4
        Me.Button1.Text = "1. Activate all features with a USB key."
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.Label4.Location = New System.Drawing.Point(6, 13)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(434, 35)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "Thank you for choosing our software programs. Please select the activation option" & _
    " that best describes your needs."
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'TabPage2
        '
        Me.TabPage2.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.TabPage2.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.TabPage2.Controls.Add(Me.BTN_ActNow)
        Me.TabPage2.Controls.Add(Me.textBoxInputActCode)
        Me.TabPage2.Controls.Add(Me.textBoxAuthRequestCode)
        Me.TabPage2.Controls.Add(Me.Label6)
        Me.TabPage2.Controls.Add(Me.Label2)
        Me.TabPage2.Controls.Add(Me.Label3)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage2.Size = New System.Drawing.Size(446, 200)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "2. Authorization Code"
        '
        'BTN_ActNow
        '
        Me.BTN_ActNow.Id = "86f04afb-0ee5-4035-beec-ff39a1ee0c51"
        Me.BTN_ActNow.Location = New System.Drawing.Point(141, 125)
        Me.BTN_ActNow.Name = "BTN_ActNow"
        Me.BTN_ActNow.Size = New System.Drawing.Size(162, 23)
        Me.BTN_ActNow.TabIndex = 17
        Me.BTN_ActNow.Text = "Activate Now!!!"
        '
        'textBoxInputActCode
        '
        Me.textBoxInputActCode.BackColor = System.Drawing.SystemColors.Window
        Me.textBoxInputActCode.Id = "33e6da90-3c5d-4fef-8c41-72885bca1b62"
        Me.textBoxInputActCode.LabelText = ""
        Me.textBoxInputActCode.Location = New System.Drawing.Point(228, 92)
        Me.textBoxInputActCode.Name = "textBoxInputActCode"
        Me.textBoxInputActCode.Size = New System.Drawing.Size(176, 21)
        Me.textBoxInputActCode.TabIndex = 16
        Me.textBoxInputActCode.TextEditorWidth = 170
        '
        'textBoxAuthRequestCode
        '
        Me.textBoxAuthRequestCode.BackColor = System.Drawing.SystemColors.Window
        Me.textBoxAuthRequestCode.Id = "4ea16910-c93f-46be-901c-a154b7eab9c6"
        Me.textBoxAuthRequestCode.LabelText = ""
        Me.textBoxAuthRequestCode.Location = New System.Drawing.Point(40, 92)
        Me.textBoxAuthRequestCode.Name = "textBoxAuthRequestCode"
        Me.textBoxAuthRequestCode.Size = New System.Drawing.Size(176, 21)
        Me.textBoxAuthRequestCode.TabIndex = 15
        Me.textBoxAuthRequestCode.TextEditorWidth = 170
        '
        'Label6
        '
        Me.Label6.BackColor = System.Drawing.Color.Transparent
        Me.Label6.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.Label6.Location = New System.Drawing.Point(6, 7)
        Me.Label6.Name = "Label6"
        Me.Label6.Size = New System.Drawing.Size(434, 61)
        Me.Label6.TabIndex = 12
        Me.Label6.Text = "To activate your software:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "E-mail your authorization request code to:" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "support@s" & _
    "oftwarevendor.example" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "We will then e-mail you back your activation code."
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(161, Byte))
        Me.Label3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.Label3.Location = New System.Drawing.Point(225, 79)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(144, 13)
        Me.Label3.TabIndex = 13
        Me.Label3.Text = "Input Activation Code"
        '
        'TabPage4
        '
        Me.TabPage4.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.TabPage4.BackgroundImageLayout = System.Windows.Forms.ImageLayout.None
        Me.TabPage4.Controls.Add(Me.BTN_ActUSB)
        Me.TabPage4.Controls.Add(Me.Label1)
        Me.TabPage4.Controls.Add(Me.TXT_1)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(446, 200)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "3. USB Key Activation"
        '
        'BTN_ActUSB
        '
        Me.BTN_ActUSB.Id = "d259e654-a41d-4968-8beb-0d1ae0d044ef"
        Me.BTN_ActUSB.Location = New System.Drawing.Point(141, 150)
        Me.BTN_ActUSB.Name = "BTN_ActUSB"
        Me.BTN_ActUSB.Size = New System.Drawing.Size(162, 23)
        Me.BTN_ActUSB.TabIndex = 16
        Me.BTN_ActUSB.Text = "Activate Now!!!"
        '
        'TabPage3
        '
        Me.TabPage3.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.TabPage3.Controls.Add(Me.BTN_ActivateCaverSteel)
        Me.TabPage3.Controls.Add(Me.GroupBox2)
        Me.TabPage3.Controls.Add(Me.GroupBox1)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage3.Size = New System.Drawing.Size(446, 200)
        Me.TabPage3.TabIndex = 4
        Me.TabPage3.Text = "4. SteelWorld"
        '
        'BTN_ActivateCaverSteel
        '
        Me.BTN_ActivateCaverSteel.Id = "700f6a9d-e94b-4728-adde-bad44e756989"
        Me.BTN_ActivateCaverSteel.Location = New System.Drawing.Point(305, 163)
        Me.BTN_ActivateCaverSteel.Name = "BTN_ActivateCaverSteel"
        Me.BTN_ActivateCaverSteel.Size = New System.Drawing.Size(134, 23)
        Me.BTN_ActivateCaverSteel.TabIndex = 20
        Me.BTN_ActivateCaverSteel.Text = "Activate Now!!!"
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.TXT_Caver)
        Me.GroupBox2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GroupBox2.Location = New System.Drawing.Point(6, 97)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(286, 89)
        Me.GroupBox2.TabIndex = 19
        Me.GroupBox2.TabStop = False
        Me.GroupBox2.Text = "Caver"
        '
        'TXT_Caver
        '
        Me.TXT_Caver.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.TXT_Caver.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TXT_Caver.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.TXT_Caver.Location = New System.Drawing.Point(7, 16)
        Me.TXT_Caver.Multiline = True
        Me.TXT_Caver.Name = "TXT_Caver"
        Me.TXT_Caver.Size = New System.Drawing.Size(271, 64)
        Me.TXT_Caver.TabIndex = 16
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.TXT_SteelWorld)
        Me.GroupBox1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GroupBox1.Location = New System.Drawing.Point(6, 3)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(286, 89)
        Me.GroupBox1.TabIndex = 18
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "SteelWorld"
        '
        'TXT_SteelWorld
        '
        Me.TXT_SteelWorld.BackColor = System.Drawing.Color.FromArgb(CType(CType(234, Byte), Integer), CType(CType(242, Byte), Integer), CType(CType(251, Byte), Integer))
        Me.TXT_SteelWorld.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TXT_SteelWorld.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.TXT_SteelWorld.Location = New System.Drawing.Point(7, 16)
        Me.TXT_SteelWorld.Multiline = True
        Me.TXT_SteelWorld.Name = "TXT_SteelWorld"
        Me.TXT_SteelWorld.Size = New System.Drawing.Size(271, 64)
        Me.TXT_SteelWorld.TabIndex = 16
        '
        'FormFrameSkinner1
        '
        Me.FormFrameSkinner1.AllowGlass = False
        Me.FormFrameSkinner1.Form = Me
        '
        'buttonOK
        '
        Me.buttonOK.Id = "36af8096-a37a-49a6-b831-f0116877f770"
        Me.buttonOK.Location = New System.Drawing.Point(303, 290)
        Me.buttonOK.Name = "buttonOK"
        Me.buttonOK.Size = New System.Drawing.Size(75, 23)
        Me.buttonOK.TabIndex = 16
        Me.buttonOK.Text = "OK"
        '
        'buttonCancel
        '
        Me.buttonCancel.Id = "7d8c0af9-c418-4f89-890b-441ca84ad29e"
        Me.buttonCancel.Location = New System.Drawing.Point(384, 290)
        Me.buttonCancel.Name = "buttonCancel"
        Me.buttonCancel.Size = New System.Drawing.Size(75, 23)
        Me.buttonCancel.TabIndex = 17
        Me.buttonCancel.Text = "Cancel"
        '
        'FRM_PeldeRoCodes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(465, 316)
        Me.Controls.Add(Me.buttonCancel)
        Me.Controls.Add(Me.buttonOK)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.PictureBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_PeldeRoCodes"
        Me.ShowInTaskbar = False
        Me.Text = "Activation Codes Spring Analysis"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        Me.TabPage4.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TXT_1 As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents TXT_Caver As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents TXT_SteelWorld As System.Windows.Forms.TextBox
    Friend WithEvents FormFrameSkinner1 As Elegant.Ui.FormFrameSkinner
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Button1 As Elegant.Ui.Button
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents BTN_Act2 As Elegant.Ui.Button
    Friend WithEvents BTN_Act3 As System.Windows.Forms.Label
    Friend WithEvents BTN_Act1 As Elegant.Ui.Button
    Friend WithEvents textBoxInputActCode As Elegant.Ui.TextBox
    Friend WithEvents textBoxAuthRequestCode As Elegant.Ui.TextBox
    Friend WithEvents BTN_ActNow As Elegant.Ui.Button
    Friend WithEvents BTN_ActUSB As Elegant.Ui.Button
    Friend WithEvents BTN_ActivateCaverSteel As Elegant.Ui.Button
    Friend WithEvents buttonCancel As Elegant.Ui.Button
    Friend WithEvents buttonOK As Elegant.Ui.Button
End Class
