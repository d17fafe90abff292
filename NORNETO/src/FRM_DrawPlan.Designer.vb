<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_DrawPlan
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents TLB_ZoomIn As System.Windows.Forms.ToolStripButton

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_DrawPlan))
        Me.TLB_ZoomIn = New System.Windows.Forms.ToolStripButton
        Me.TLB_ZoomOut = New System.Windows.Forms.ToolStripButton
        Me.TLB_Move = New System.Windows.Forms.ToolStripButton
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator
        Me.TLS_Command = New System.Windows.Forms.ToolStripLabel
        Me.ToolStrip1 = New System.Windows.Forms.ToolStrip
        Me.TSB_Letters = New System.Windows.Forms.ToolStripButton
        Me.TXT_XYCoord = New System.Windows.Forms.ToolStripTextBox
        Me.TLS_ItemTrack = New System.Windows.Forms.ToolStripLabel
        Me.RightMenu = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.R_ACT = New System.Windows.Forms.ToolStripMenuItem
        Me.R_DEACT = New System.Windows.Forms.ToolStripMenuItem
        Me.R_EDIT = New System.Windows.Forms.ToolStripMenuItem
        Me.CTNM_Right = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.CTNM_Copy = New System.Windows.Forms.ToolStripMenuItem
        Me.TLR_Print = New System.Windows.Forms.ToolStripMenuItem
        Me.PictureBox1 = New System.Windows.Forms.PictureBox
        Me.TBC_Stages = New System.Windows.Forms.TabControl
        Me.TabPage1 = New System.Windows.Forms.TabPage
        Me.FormFrameSkinner1 = New Elegant.Ui.FormFrameSkinner
        Me.ToolStrip1.SuspendLayout()
        Me.RightMenu.SuspendLayout()
        Me.CTNM_Right.SuspendLayout()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TBC_Stages.SuspendLayout()
        Me.SuspendLayout()
        '
        'TLB_ZoomIn
        '
        Me.TLB_ZoomIn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TLB_ZoomIn.Image = CType(resources.GetObject("TLB_ZoomIn.Image"), System.Drawing.Image)
        Me.TLB_ZoomIn.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TLB_ZoomIn.Name = "TLB_ZoomIn"
        Me.TLB_ZoomIn.Size = New System.Drawing.Size(23, 22)
        Me.TLB_ZoomIn.Text = "Zoom in"
        '
        'TLB_ZoomOut
        '
        Me.TLB_ZoomOut.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TLB_ZoomOut.Image = CType(resources.GetObject("TLB_ZoomOut.Image"), System.Drawing.Image)
        Me.TLB_ZoomOut.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TLB_ZoomOut.Name = "TLB_ZoomOut"
        Me.TLB_ZoomOut.Size = New System.Drawing.Size(23, 22)
        Me.TLB_ZoomOut.Text = "Zoom out"
        '
        'TLB_Move
        '
        Me.TLB_Move.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TLB_Move.Image = CType(resources.GetObject("TLB_Move.Image"), System.Drawing.Image)
        Me.TLB_Move.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TLB_Move.Name = "TLB_Move"
        Me.TLB_Move.Size = New System.Drawing.Size(23, 22)
        Me.TLB_Move.Text = "Move plan by clicking"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 25)
        '
        'TLS_Command
        '
        Me.TLS_Command.Name = "TLS_Command"
        Me.TLS_Command.Size = New System.Drawing.Size(0, 22)
        '
        'ToolStrip1
        '
        Me.ToolStrip1.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TLB_ZoomIn, Me.TLB_ZoomOut, Me.TLB_Move, Me.TSB_Letters, Me.ToolStripSeparator1, Me.TLS_Command, Me.TXT_XYCoord, Me.TLS_ItemTrack})
        Me.ToolStrip1.Location = New System.Drawing.Point(0, 0)
        Me.ToolStrip1.Name = "ToolStrip1"
        Me.ToolStrip1.Size = New System.Drawing.Size(657, 25)
        Me.ToolStrip1.TabIndex = 0
        '
        'TSB_Letters
        '
        Me.TSB_Letters.Checked = True
        Me.TSB_Letters.CheckState = System.Windows.Forms.CheckState.Checked
        Me.TSB_Letters.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.TSB_Letters.Image = CType(resources.GetObject("TSB_Letters.Image"), System.Drawing.Image)
        Me.TSB_Letters.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.TSB_Letters.Name = "TSB_Letters"
        Me.TSB_Letters.Size = New System.Drawing.Size(23, 22)
        Me.TSB_Letters.Text = "Turns footing lettering on/off"
        '
        'TXT_XYCoord
        '
        Me.TXT_XYCoord.Enabled = False
        Me.TXT_XYCoord.Name = "TXT_XYCoord"
        Me.TXT_XYCoord.Size = New System.Drawing.Size(120, 25)
        '
        'TLS_ItemTrack
        '
        Me.TLS_ItemTrack.Name = "TLS_ItemTrack"
        Me.TLS_ItemTrack.Size = New System.Drawing.Size(32, 22)
        Me.TLS_ItemTrack.Text = "_____"
        '
        'RightMenu
        '
        Me.RightMenu.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.R_ACT, Me.R_DEACT, Me.R_EDIT})
        Me.RightMenu.Name = "BuildingMenu"
        Me.RightMenu.Size = New System.Drawing.Size(130, 70)
        '
        'R_ACT
        '
        Me.R_ACT.Name = "R_ACT"
        Me.R_ACT.Size = New System.Drawing.Size(129, 22)
        Me.R_ACT.Text = "Activate"
        '
        'R_DEACT
        '
        Me.R_DEACT.Name = "R_DEACT"
        Me.R_DEACT.Size = New System.Drawing.Size(129, 22)
        Me.R_DEACT.Text = "Deactivate"
        '
        'R_EDIT
        '
        Me.R_EDIT.Name = "R_EDIT"
        Me.R_EDIT.Size = New System.Drawing.Size(129, 22)
        Me.R_EDIT.Text = "Edit"
        '
        'CTNM_Right
        '
        Me.CTNM_Right.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.CTNM_Copy, Me.TLR_Print})
        Me.CTNM_Right.Name = "CTNM_Right"
        Me.CTNM_Right.Size = New System.Drawing.Size(139, 48)
        '
        'CTNM_Copy
        '
        Me.CTNM_Copy.Name = "CTNM_Copy"
        Me.CTNM_Copy.Size = New System.Drawing.Size(138, 22)
        Me.CTNM_Copy.Text = "Copy Image"
        '
        'TLR_Print
        '
        Me.TLR_Print.Name = "TLR_Print"
        Me.TLR_Print.Size = New System.Drawing.Size(138, 22)
        Me.TLR_Print.Text = "Print"
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(258, 113)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(23, 22)
        Me.PictureBox1.TabIndex = 3
        Me.PictureBox1.TabStop = False
        Me.PictureBox1.Visible = False
        '
        'TBC_Stages
        '
        Me.TBC_Stages.Controls.Add(Me.TabPage1)
        Me.TBC_Stages.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.TBC_Stages.HotTrack = True
        Me.TBC_Stages.Location = New System.Drawing.Point(0, 444)
        Me.TBC_Stages.Name = "TBC_Stages"
        Me.TBC_Stages.SelectedIndex = 0
        Me.TBC_Stages.Size = New System.Drawing.Size(657, 21)
        Me.TBC_Stages.TabIndex = 21
        '
        'TabPage1
        '
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPage1.Size = New System.Drawing.Size(649, 0)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Stage 0"
        Me.TabPage1.UseVisualStyleBackColor = True
        '
        'FormFrameSkinner1
        '
        Me.FormFrameSkinner1.Form = Me
        '
        'FRM_DrawPlan
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.ControlLightLight
        Me.ClientSize = New System.Drawing.Size(657, 465)
        Me.Controls.Add(Me.TBC_Stages)
        Me.Controls.Add(Me.PictureBox1)
        Me.Controls.Add(Me.ToolStrip1)
        Me.DoubleBuffered = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "FRM_DrawPlan"
        Me.ShowInTaskbar = False
        Me.Text = "Project Plan"
        Me.ToolStrip1.ResumeLayout(False)
        Me.ToolStrip1.PerformLayout()
        Me.RightMenu.ResumeLayout(False)
        Me.CTNM_Right.ResumeLayout(False)
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TBC_Stages.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TLB_ZoomOut As System.Windows.Forms.ToolStripButton
    Friend WithEvents TLB_Move As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents TLS_Command As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStrip1 As System.Windows.Forms.ToolStrip
    Friend WithEvents TLS_ItemTrack As System.Windows.Forms.ToolStripLabel
    Friend WithEvents TSB_Letters As System.Windows.Forms.ToolStripButton
    Friend WithEvents RightMenu As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents R_ACT As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents R_DEACT As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents R_EDIT As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TXT_XYCoord As System.Windows.Forms.ToolStripTextBox
    Friend WithEvents CTNM_Right As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents CTNM_Copy As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents TLR_Print As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents TBC_Stages As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents FormFrameSkinner1 As Elegant.Ui.FormFrameSkinner

End Class
