<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_ShowWarnings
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
        Me.CHK_LaunchForm = New Elegant.Ui.CheckBox()
        Me.BTN_Follow = New Elegant.Ui.Button()
        Me.BTNOk = New Elegant.Ui.Button()
        Me.FormFrameSkinner1 = New Elegant.Ui.FormFrameSkinner()
        Me.SPL_Warnings = New System.Windows.Forms.SplitContainer()
        Me.TREE_Warnings = New System.Windows.Forms.TreeView()
        Me.IMG_Warnings = New System.Windows.Forms.ImageList(Me.components)
        Me.TXT_Details = New System.Windows.Forms.TextBox()
        Me.Panel1.SuspendLayout()
        CType(Me.SPL_Warnings, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SPL_Warnings.Panel1.SuspendLayout()
        Me.SPL_Warnings.Panel2.SuspendLayout()
        Me.SPL_Warnings.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.CHK_LaunchForm)
        Me.Panel1.Controls.Add(Me.BTN_Follow)
        Me.Panel1.Controls.Add(Me.BTNOk)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Id = "4a9e1c37-0b2d-4f6e-8c5a-3d7b2e1f0a01"
        Me.Panel1.Location = New System.Drawing.Point(0, 392)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(684, 29)
        Me.Panel1.TabIndex = 1
        Me.Panel1.Text = "Panel1"
        '
        'CHK_LaunchForm
        '
        Me.CHK_LaunchForm.Location = New System.Drawing.Point(8, 5)
        Me.CHK_LaunchForm.Name = "CHK_LaunchForm"
        Me.CHK_LaunchForm.Size = New System.Drawing.Size(330, 20)
        Me.CHK_LaunchForm.TabIndex = 0
        Me.CHK_LaunchForm.Text = "Open the data editor when a warning is followed"
        '
        'BTN_Follow
        '
        Me.BTN_Follow.Id = "4a9e1c37-0b2d-4f6e-8c5a-3d7b2e1f0a02"
        Me.BTN_Follow.Location = New System.Drawing.Point(444, 3)
        Me.BTN_Follow.Name = "BTN_Follow"
        Me.BTN_Follow.Size = New System.Drawing.Size(155, 23)
        Me.BTN_Follow.TabIndex = 1
        Me.BTN_Follow.Text = "Apply recommendation"
        '
        'BTNOk
        '
        Me.BTNOk.Id = "4a9e1c37-0b2d-4f6e-8c5a-3d7b2e1f0a03"
        Me.BTNOk.Location = New System.Drawing.Point(604, 3)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(75, 23)
        Me.BTNOk.TabIndex = 2
        Me.BTNOk.Text = "Close"
        '
        'FormFrameSkinner1
        '
        Me.FormFrameSkinner1.Form = Me
        '
        'SPL_Warnings
        '
        Me.SPL_Warnings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SPL_Warnings.Location = New System.Drawing.Point(0, 0)
        Me.SPL_Warnings.Name = "SPL_Warnings"
        '
        'SPL_Warnings.Panel1
        '
        Me.SPL_Warnings.Panel1.Controls.Add(Me.TREE_Warnings)
        '
        'SPL_Warnings.Panel2
        '
        Me.SPL_Warnings.Panel2.Controls.Add(Me.TXT_Details)
        Me.SPL_Warnings.Size = New System.Drawing.Size(684, 392)
        Me.SPL_Warnings.SplitterDistance = 320
        Me.SPL_Warnings.TabIndex = 0
        '
        'TREE_Warnings
        '
        Me.TREE_Warnings.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TREE_Warnings.HideSelection = False
        Me.TREE_Warnings.ImageIndex = 0
        Me.TREE_Warnings.ImageList = Me.IMG_Warnings
        Me.TREE_Warnings.Location = New System.Drawing.Point(0, 0)
        Me.TREE_Warnings.Name = "TREE_Warnings"
        Me.TREE_Warnings.SelectedImageIndex = 0
        Me.TREE_Warnings.Size = New System.Drawing.Size(320, 392)
        Me.TREE_Warnings.TabIndex = 0
        '
        'IMG_Warnings
        '
        Me.IMG_Warnings.ColorDepth = System.Windows.Forms.ColorDepth.Depth32Bit
        Me.IMG_Warnings.ImageSize = New System.Drawing.Size(16, 16)
        Me.IMG_Warnings.TransparentColor = System.Drawing.Color.Transparent
        '
        'TXT_Details
        '
        Me.TXT_Details.BackColor = System.Drawing.Color.White
        Me.TXT_Details.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TXT_Details.Location = New System.Drawing.Point(0, 0)
        Me.TXT_Details.Multiline = True
        Me.TXT_Details.Name = "TXT_Details"
        Me.TXT_Details.ReadOnly = True
        Me.TXT_Details.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TXT_Details.Size = New System.Drawing.Size(360, 392)
        Me.TXT_Details.TabIndex = 0
        '
        'FRM_ShowWarnings
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(684, 421)
        Me.Controls.Add(Me.SPL_Warnings)
        Me.Controls.Add(Me.Panel1)
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.MinimizeBox = False
        Me.Name = "FRM_ShowWarnings"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Warnings"
        Me.Panel1.ResumeLayout(False)
        Me.SPL_Warnings.Panel1.ResumeLayout(False)
        Me.SPL_Warnings.Panel2.ResumeLayout(False)
        Me.SPL_Warnings.Panel2.PerformLayout()
        CType(Me.SPL_Warnings, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SPL_Warnings.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Panel1 As Elegant.Ui.Panel
    Friend WithEvents CHK_LaunchForm As Elegant.Ui.CheckBox
    Friend WithEvents BTN_Follow As Elegant.Ui.Button
    Friend WithEvents BTNOk As Elegant.Ui.Button
    Friend WithEvents FormFrameSkinner1 As Elegant.Ui.FormFrameSkinner
    Friend WithEvents SPL_Warnings As System.Windows.Forms.SplitContainer
    Friend WithEvents TREE_Warnings As System.Windows.Forms.TreeView
    Friend WithEvents IMG_Warnings As System.Windows.Forms.ImageList
    Friend WithEvents TXT_Details As System.Windows.Forms.TextBox

End Class
