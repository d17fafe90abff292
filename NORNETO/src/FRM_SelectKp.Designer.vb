<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_SelectKp
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Panel1 = New Elegant.Ui.Panel()
        Me.BTNCancel = New Elegant.Ui.Button()
        Me.BTNOk = New Elegant.Ui.Button()
        Me.FormFrameSkinner1 = New Elegant.Ui.FormFrameSkinner()
        Me.GRB_Input = New System.Windows.Forms.GroupBox()
        Me.TXT_FR = New Elegant.Ui.TextBox()
        Me.TXT_DFR = New Elegant.Ui.TextBox()
        Me.TXT_Asur = New Elegant.Ui.TextBox()
        Me.TXT_Awall = New Elegant.Ui.TextBox()
        Me.TXT_Kh = New Elegant.Ui.TextBox()
        Me.TXT_Kv = New Elegant.Ui.TextBox()
        Me.CHK_Horizontal = New Elegant.Ui.CheckBox()
        Me.GRB_Result = New System.Windows.Forms.GroupBox()
        Me.RAD_Rankine = New Elegant.Ui.RadioButton()
        Me.RAD_Coulomb = New Elegant.Ui.RadioButton()
        Me.RAD_Caquot = New Elegant.Ui.RadioButton()
        Me.RAD_Lancellotta = New Elegant.Ui.RadioButton()
        Me.LAB_Note = New Elegant.Ui.Label()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.Panel1.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.BTNCancel)
        Me.Panel1.Controls.Add(Me.BTNOk)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Id = "0e09960d-5613-48d1-a688-950c7eca5cda"
        Me.Panel1.Location = New System.Drawing.Point(0, 214)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(640, 29)
        Me.Panel1.TabIndex = 15
        Me.Panel1.Text = "Panel1"
        '
        'BTNCancel
        '
        Me.BTNCancel.CausesValidation = False
        Me.BTNCancel.Id = "a976e1ba-8ace-4eef-bf5e-47e9546f424d"
        Me.BTNCancel.Location = New System.Drawing.Point(560, 3)
        Me.BTNCancel.Name = "BTNCancel"
        Me.BTNCancel.Size = New System.Drawing.Size(75, 23)
        Me.BTNCancel.TabIndex = 1
        Me.BTNCancel.Text = "Cancel"
        '
        'BTNOk
        '
        Me.BTNOk.Id = "b8cb6450-7ff4-4f0b-af96-870a52ccd7dc"
        Me.BTNOk.Location = New System.Drawing.Point(480, 3)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(75, 23)
        Me.BTNOk.TabIndex = 0
        Me.BTNOk.Text = "OK"
        '
        'FormFrameSkinner1
        '
        Me.FormFrameSkinner1.Form = Me
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'GRB_Input
        '
        Me.GRB_Input.Controls.Add(Me.TXT_FR)
        Me.GRB_Input.Controls.Add(Me.TXT_DFR)
        Me.GRB_Input.Controls.Add(Me.TXT_Asur)
        Me.GRB_Input.Controls.Add(Me.TXT_Awall)
        Me.GRB_Input.Controls.Add(Me.TXT_Kh)
        Me.GRB_Input.Controls.Add(Me.TXT_Kv)
        Me.GRB_Input.Controls.Add(Me.CHK_Horizontal)
        Me.GRB_Input.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Input.Location = New System.Drawing.Point(10, 8)
        Me.GRB_Input.Name = "GRB_Input"
        Me.GRB_Input.Size = New System.Drawing.Size(305, 198)
        Me.GRB_Input.TabIndex = 7
        Me.GRB_Input.TabStop = False
        Me.GRB_Input.Text = "Input"
        '
        'TXT_FR
        '
        Me.TXT_FR.Id = "1e7f8c2b-1134-45de-bdae-95db841f9124"
        Me.TXT_FR.LabelText = "Soil friction angle FR (deg)"
        Me.TXT_FR.Location = New System.Drawing.Point(8, 18)
        Me.TXT_FR.Name = "TXT_FR"
        Me.TXT_FR.Size = New System.Drawing.Size(289, 21)
        Me.TXT_FR.TabIndex = 0
        Me.TXT_FR.TextEditorWidth = 70
        '
        'TXT_DFR
        '
        Me.TXT_DFR.Id = "1a570baf-e7ba-4916-8c48-2162da06fa35"
        Me.TXT_DFR.LabelText = "Wall friction angle DFR (deg)"
        Me.TXT_DFR.Location = New System.Drawing.Point(8, 43)
        Me.TXT_DFR.Name = "TXT_DFR"
        Me.TXT_DFR.Size = New System.Drawing.Size(289, 21)
        Me.TXT_DFR.TabIndex = 1
        Me.TXT_DFR.TextEditorWidth = 70
        '
        'TXT_Asur
        '
        Me.TXT_Asur.Id = "8362cb0d-2383-479e-a13b-9ddb9ec43a06"
        Me.TXT_Asur.LabelText = "Surface slope angle (deg)"
        Me.TXT_Asur.Location = New System.Drawing.Point(8, 68)
        Me.TXT_Asur.Name = "TXT_Asur"
        Me.TXT_Asur.Size = New System.Drawing.Size(289, 21)
        Me.TXT_Asur.TabIndex = 2
        Me.TXT_Asur.TextEditorWidth = 70
        '
        'TXT_Awall
        '
        Me.TXT_Awall.Id = "77047ec9-5a21-406b-bf2a-f6809b8d9856"
        Me.TXT_Awall.LabelText = "Wall angle from horizontal (deg)"
        Me.TXT_Awall.Location = New System.Drawing.Point(8, 93)
        Me.TXT_Awall.Name = "TXT_Awall"
        Me.TXT_Awall.Size = New System.Drawing.Size(289, 21)
        Me.TXT_Awall.TabIndex = 3
        Me.TXT_Awall.TextEditorWidth = 70
        '
        'TXT_Kh
        '
        Me.TXT_Kh.Id = "cd84ce53-7fbb-4e2a-bf51-50d837cb4696"
        Me.TXT_Kh.LabelText = "Horizontal seismic coefficient kh"
        Me.TXT_Kh.Location = New System.Drawing.Point(8, 118)
        Me.TXT_Kh.Name = "TXT_Kh"
        Me.TXT_Kh.Size = New System.Drawing.Size(289, 21)
        Me.TXT_Kh.TabIndex = 4
        Me.TXT_Kh.TextEditorWidth = 70
        '
        'TXT_Kv
        '
        Me.TXT_Kv.Id = "d62eeb87-e135-40e0-8fec-924aad787eb4"
        Me.TXT_Kv.LabelText = "Vertical seismic coefficient kv"
        Me.TXT_Kv.Location = New System.Drawing.Point(8, 143)
        Me.TXT_Kv.Name = "TXT_Kv"
        Me.TXT_Kv.Size = New System.Drawing.Size(289, 21)
        Me.TXT_Kv.TabIndex = 5
        Me.TXT_Kv.TextEditorWidth = 70
        '
        'CHK_Horizontal
        '
        Me.CHK_Horizontal.Location = New System.Drawing.Point(8, 168)
        Me.CHK_Horizontal.Name = "CHK_Horizontal"
        Me.CHK_Horizontal.Size = New System.Drawing.Size(289, 20)
        Me.CHK_Horizontal.TabIndex = 6
        Me.CHK_Horizontal.Text = "Horizontal component of the coefficient"
        '
        'GRB_Result
        '
        Me.GRB_Result.Controls.Add(Me.RAD_Rankine)
        Me.GRB_Result.Controls.Add(Me.RAD_Coulomb)
        Me.GRB_Result.Controls.Add(Me.RAD_Caquot)
        Me.GRB_Result.Controls.Add(Me.RAD_Lancellotta)
        Me.GRB_Result.Controls.Add(Me.LAB_Note)
        Me.GRB_Result.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Result.Location = New System.Drawing.Point(325, 8)
        Me.GRB_Result.Name = "GRB_Result"
        Me.GRB_Result.Size = New System.Drawing.Size(305, 174)
        Me.GRB_Result.TabIndex = 13
        Me.GRB_Result.TabStop = False
        Me.GRB_Result.Text = "Passive coefficient Kp (select one)"
        '
        'RAD_Rankine
        '
        Me.RAD_Rankine.Id = "b850ed29-e9bc-4cce-82fb-64ea5373fa83"
        Me.RAD_Rankine.Location = New System.Drawing.Point(8, 18)
        Me.RAD_Rankine.Name = "RAD_Rankine"
        Me.RAD_Rankine.Size = New System.Drawing.Size(289, 20)
        Me.RAD_Rankine.TabIndex = 8
        Me.RAD_Rankine.Text = "Rankine"
        '
        'RAD_Coulomb
        '
        Me.RAD_Coulomb.Id = "c81d6faf-988f-4728-8bd4-c4290586b51f"
        Me.RAD_Coulomb.Location = New System.Drawing.Point(8, 40)
        Me.RAD_Coulomb.Name = "RAD_Coulomb"
        Me.RAD_Coulomb.Size = New System.Drawing.Size(289, 20)
        Me.RAD_Coulomb.TabIndex = 9
        Me.RAD_Coulomb.Text = "Coulomb"
        '
        'RAD_Caquot
        '
        Me.RAD_Caquot.Id = "e84fb18d-2fa2-45ff-9414-d9a054349b21"
        Me.RAD_Caquot.Location = New System.Drawing.Point(8, 62)
        Me.RAD_Caquot.Name = "RAD_Caquot"
        Me.RAD_Caquot.Size = New System.Drawing.Size(289, 20)
        Me.RAD_Caquot.TabIndex = 10
        Me.RAD_Caquot.Text = "Caquot-Kerisel (vertical wall)"
        '
        'RAD_Lancellotta
        '
        Me.RAD_Lancellotta.Id = "34da6d6e-36d4-452f-9212-c8736ef353f2"
        Me.RAD_Lancellotta.Location = New System.Drawing.Point(8, 84)
        Me.RAD_Lancellotta.Name = "RAD_Lancellotta"
        Me.RAD_Lancellotta.Size = New System.Drawing.Size(289, 20)
        Me.RAD_Lancellotta.TabIndex = 11
        Me.RAD_Lancellotta.Text = "Lancellotta"
        '
        'LAB_Note
        '
        Me.LAB_Note.Location = New System.Drawing.Point(8, 106)
        Me.LAB_Note.Name = "LAB_Note"
        Me.LAB_Note.Size = New System.Drawing.Size(289, 58)
        Me.LAB_Note.TabIndex = 12
        Me.LAB_Note.Text = "Rankine ignores wall friction and surface slope. Caquot-Kerisel is for a vertical wall. Seismic coefficients are used by Coulomb and Lancellotta."
        '
        'FRM_SelectKp
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(640, 243)
        Me.Controls.Add(Me.GRB_Input)
        Me.Controls.Add(Me.GRB_Result)
        Me.Controls.Add(Me.Panel1)
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_SelectKp"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Passive earth pressure coefficient Kp"
        Me.Panel1.ResumeLayout(False)
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Panel1 As Elegant.Ui.Panel
    Friend WithEvents BTNCancel As Elegant.Ui.Button
    Friend WithEvents BTNOk As Elegant.Ui.Button
    Friend WithEvents FormFrameSkinner1 As Elegant.Ui.FormFrameSkinner
    Friend WithEvents GRB_Input As System.Windows.Forms.GroupBox
    Friend WithEvents TXT_FR As Elegant.Ui.TextBox
    Friend WithEvents TXT_DFR As Elegant.Ui.TextBox
    Friend WithEvents TXT_Asur As Elegant.Ui.TextBox
    Friend WithEvents TXT_Awall As Elegant.Ui.TextBox
    Friend WithEvents TXT_Kh As Elegant.Ui.TextBox
    Friend WithEvents TXT_Kv As Elegant.Ui.TextBox
    Friend WithEvents CHK_Horizontal As Elegant.Ui.CheckBox
    Friend WithEvents GRB_Result As System.Windows.Forms.GroupBox
    Friend WithEvents RAD_Rankine As Elegant.Ui.RadioButton
    Friend WithEvents RAD_Coulomb As Elegant.Ui.RadioButton
    Friend WithEvents RAD_Caquot As Elegant.Ui.RadioButton
    Friend WithEvents RAD_Lancellotta As Elegant.Ui.RadioButton
    Friend WithEvents LAB_Note As Elegant.Ui.Label
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider


End Class
