<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_Wall_HelpPassiveWidths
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
        Me.Panel1 = New Elegant.Ui.Panel()
        Me.BTNOk = New Elegant.Ui.Button()
        Me.FormFrameSkinner1 = New Elegant.Ui.FormFrameSkinner()
        Me.PNL_Picture = New System.Windows.Forms.Panel()
        Me.LAB_Help = New Elegant.Ui.Label()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.BTNOk)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Id = "8c1d7e52-3f4b-4b8e-a1e0-2d6a9b7c5e01"
        Me.Panel1.Location = New System.Drawing.Point(0, 412)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(560, 29)
        Me.Panel1.TabIndex = 2
        Me.Panel1.Text = "Panel1"
        '
        'BTNOk
        '
        Me.BTNOk.Id = "8c1d7e52-3f4b-4b8e-a1e0-2d6a9b7c5e02"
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
        'PNL_Picture
        '
        Me.PNL_Picture.BackColor = System.Drawing.Color.White
        Me.PNL_Picture.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PNL_Picture.Location = New System.Drawing.Point(0, 0)
        Me.PNL_Picture.Name = "PNL_Picture"
        Me.PNL_Picture.Size = New System.Drawing.Size(560, 292)
        Me.PNL_Picture.TabIndex = 0
        '
        'LAB_Help
        '
        Me.LAB_Help.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.LAB_Help.Location = New System.Drawing.Point(0, 292)
        Me.LAB_Help.Name = "LAB_Help"
        Me.LAB_Help.Padding = New System.Windows.Forms.Padding(6)
        Me.LAB_Help.Size = New System.Drawing.Size(560, 120)
        Me.LAB_Help.TabIndex = 1
        Me.LAB_Help.Text = "Spassive is the width on which the passive resistance of one pile acts below the excavation " & _
            "subgrade (plan view). For discrete piles it is taken as a multiple of the pile width D (drilled " & _
            "or concrete piles, e.g. 2.0 D to 3.0 D) or of the flange width Bf (steel piles, e.g. 1.0 Bf to 3.0 Bf), " & _
            "and it can never exceed the pile spacing S. For a continuous wall Spassive = S." & vbCrLf & vbCrLf & _
            "Sactive is the width on which the active pressures act below subgrade; it is usually set equal " & _
            "to the pile width or to Spassive. Use the button next to the Spassive box to pick a typical value."
        '
        'FRM_Wall_HelpPassiveWidths
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(560, 441)
        Me.Controls.Add(Me.PNL_Picture)
        Me.Controls.Add(Me.LAB_Help)
        Me.Controls.Add(Me.Panel1)
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_Wall_HelpPassiveWidths"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Passive and active widths of wall piles"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Panel1 As Elegant.Ui.Panel
    Friend WithEvents BTNOk As Elegant.Ui.Button
    Friend WithEvents FormFrameSkinner1 As Elegant.Ui.FormFrameSkinner
    Friend WithEvents PNL_Picture As System.Windows.Forms.Panel
    Friend WithEvents LAB_Help As Elegant.Ui.Label

End Class
