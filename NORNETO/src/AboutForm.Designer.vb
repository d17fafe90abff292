<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class AboutForm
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
        Me.TAB_About = New System.Windows.Forms.TabControl()
        Me.TAB_Product = New System.Windows.Forms.TabPage()
        Me.LAB_Product = New Elegant.Ui.Label()
        Me.LAB_Version = New Elegant.Ui.Label()
        Me.LAB_Copyright = New Elegant.Ui.Label()
        Me.LAB_Company = New Elegant.Ui.Label()
        Me.TXT_Description = New System.Windows.Forms.TextBox()
        Me.TAB_System = New System.Windows.Forms.TabPage()
        Me.TXT_System = New System.Windows.Forms.TextBox()
        Me.Panel1.SuspendLayout()
        Me.TAB_About.SuspendLayout()
        Me.TAB_Product.SuspendLayout()
        Me.TAB_System.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.BTNOk)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Id = "2e7f9a14-6c3d-4d21-b5a8-0f1e2d3c4b01"
        Me.Panel1.Location = New System.Drawing.Point(0, 262)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(434, 29)
        Me.Panel1.TabIndex = 1
        Me.Panel1.Text = "Panel1"
        '
        'BTNOk
        '
        Me.BTNOk.Id = "2e7f9a14-6c3d-4d21-b5a8-0f1e2d3c4b02"
        Me.BTNOk.Location = New System.Drawing.Point(354, 3)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(75, 23)
        Me.BTNOk.TabIndex = 0
        Me.BTNOk.Text = "OK"
        '
        'FormFrameSkinner1
        '
        Me.FormFrameSkinner1.Form = Me
        '
        'TAB_About
        '
        Me.TAB_About.Controls.Add(Me.TAB_Product)
        Me.TAB_About.Controls.Add(Me.TAB_System)
        Me.TAB_About.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TAB_About.Location = New System.Drawing.Point(0, 0)
        Me.TAB_About.Name = "TAB_About"
        Me.TAB_About.SelectedIndex = 0
        Me.TAB_About.Size = New System.Drawing.Size(434, 262)
        Me.TAB_About.TabIndex = 0
        '
        'TAB_Product
        '
        Me.TAB_Product.Controls.Add(Me.TXT_Description)
        Me.TAB_Product.Controls.Add(Me.LAB_Company)
        Me.TAB_Product.Controls.Add(Me.LAB_Copyright)
        Me.TAB_Product.Controls.Add(Me.LAB_Version)
        Me.TAB_Product.Controls.Add(Me.LAB_Product)
        Me.TAB_Product.Location = New System.Drawing.Point(4, 22)
        Me.TAB_Product.Name = "TAB_Product"
        Me.TAB_Product.Padding = New System.Windows.Forms.Padding(3)
        Me.TAB_Product.Size = New System.Drawing.Size(426, 236)
        Me.TAB_Product.TabIndex = 0
        Me.TAB_Product.Text = "About"
        Me.TAB_Product.UseVisualStyleBackColor = True
        '
        'LAB_Product
        '
        Me.LAB_Product.Font = New System.Drawing.Font("Microsoft Sans Serif", 12.0!, System.Drawing.FontStyle.Bold)
        Me.LAB_Product.Location = New System.Drawing.Point(10, 10)
        Me.LAB_Product.Name = "LAB_Product"
        Me.LAB_Product.Size = New System.Drawing.Size(405, 24)
        Me.LAB_Product.TabIndex = 0
        Me.LAB_Product.Text = "Product"
        '
        'LAB_Version
        '
        Me.LAB_Version.Location = New System.Drawing.Point(10, 40)
        Me.LAB_Version.Name = "LAB_Version"
        Me.LAB_Version.Size = New System.Drawing.Size(405, 18)
        Me.LAB_Version.TabIndex = 1
        Me.LAB_Version.Text = "Version"
        '
        'LAB_Copyright
        '
        Me.LAB_Copyright.Location = New System.Drawing.Point(10, 62)
        Me.LAB_Copyright.Name = "LAB_Copyright"
        Me.LAB_Copyright.Size = New System.Drawing.Size(405, 18)
        Me.LAB_Copyright.TabIndex = 2
        Me.LAB_Copyright.Text = "Copyright"
        '
        'LAB_Company
        '
        Me.LAB_Company.Location = New System.Drawing.Point(10, 84)
        Me.LAB_Company.Name = "LAB_Company"
        Me.LAB_Company.Size = New System.Drawing.Size(405, 18)
        Me.LAB_Company.TabIndex = 3
        Me.LAB_Company.Text = "Company"
        '
        'TXT_Description
        '
        Me.TXT_Description.Location = New System.Drawing.Point(10, 110)
        Me.TXT_Description.Multiline = True
        Me.TXT_Description.Name = "TXT_Description"
        Me.TXT_Description.ReadOnly = True
        Me.TXT_Description.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TXT_Description.Size = New System.Drawing.Size(405, 118)
        Me.TXT_Description.TabIndex = 4
        Me.TXT_Description.TabStop = False
        '
        'TAB_System
        '
        Me.TAB_System.Controls.Add(Me.TXT_System)
        Me.TAB_System.Location = New System.Drawing.Point(4, 22)
        Me.TAB_System.Name = "TAB_System"
        Me.TAB_System.Padding = New System.Windows.Forms.Padding(3)
        Me.TAB_System.Size = New System.Drawing.Size(426, 236)
        Me.TAB_System.TabIndex = 1
        Me.TAB_System.Text = "System information"
        Me.TAB_System.UseVisualStyleBackColor = True
        '
        'TXT_System
        '
        Me.TXT_System.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TXT_System.Location = New System.Drawing.Point(3, 3)
        Me.TXT_System.Multiline = True
        Me.TXT_System.Name = "TXT_System"
        Me.TXT_System.ReadOnly = True
        Me.TXT_System.ScrollBars = System.Windows.Forms.ScrollBars.Both
        Me.TXT_System.Size = New System.Drawing.Size(420, 230)
        Me.TXT_System.TabIndex = 0
        Me.TXT_System.TabStop = False
        Me.TXT_System.WordWrap = False
        '
        'AboutForm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(434, 291)
        Me.Controls.Add(Me.TAB_About)
        Me.Controls.Add(Me.Panel1)
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "AboutForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "About"
        Me.Panel1.ResumeLayout(False)
        Me.TAB_Product.ResumeLayout(False)
        Me.TAB_Product.PerformLayout()
        Me.TAB_System.ResumeLayout(False)
        Me.TAB_System.PerformLayout()
        Me.TAB_About.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Panel1 As Elegant.Ui.Panel
    Friend WithEvents BTNOk As Elegant.Ui.Button
    Friend WithEvents FormFrameSkinner1 As Elegant.Ui.FormFrameSkinner
    Friend WithEvents TAB_About As System.Windows.Forms.TabControl
    Friend WithEvents TAB_Product As System.Windows.Forms.TabPage
    Friend WithEvents LAB_Product As Elegant.Ui.Label
    Friend WithEvents LAB_Version As Elegant.Ui.Label
    Friend WithEvents LAB_Copyright As Elegant.Ui.Label
    Friend WithEvents LAB_Company As Elegant.Ui.Label
    Friend WithEvents TXT_Description As System.Windows.Forms.TextBox
    Friend WithEvents TAB_System As System.Windows.Forms.TabPage
    Friend WithEvents TXT_System As System.Windows.Forms.TextBox

End Class
