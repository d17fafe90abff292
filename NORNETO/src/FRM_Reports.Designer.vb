<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_Reports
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

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents LST_Sections As System.Windows.Forms.CheckedListBox
    Friend WithEvents BTN_Up As System.Windows.Forms.Button
    Friend WithEvents BTN_Down As System.Windows.Forms.Button
    Friend WithEvents LST_Details As System.Windows.Forms.CheckedListBox
    Friend WithEvents CHK_UseStep As System.Windows.Forms.CheckBox
    Friend WithEvents TXT_Steps As System.Windows.Forms.TextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents CBX_StagePage As System.Windows.Forms.ComboBox
    Friend WithEvents CHK_PrintPage As System.Windows.Forms.CheckBox
    Friend WithEvents LST_StageGraphs As System.Windows.Forms.CheckedListBox
    Friend WithEvents LST_Buildings As System.Windows.Forms.CheckedListBox
    Friend WithEvents imgReportLogo As System.Windows.Forms.PictureBox
    Friend WithEvents Panel1 As Elegant.Ui.Panel
    Friend WithEvents BTNCancel As Elegant.Ui.Button
    Friend WithEvents BTNOk As Elegant.Ui.Button
    Friend WithEvents BTN_Default As Elegant.Ui.Button
    Friend WithEvents BTN_ExportWord As Elegant.Ui.Button
    Friend WithEvents SFD_Report As System.Windows.Forms.SaveFileDialog
    Friend WithEvents FormFrameSkinner1 As Elegant.Ui.FormFrameSkinner

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.TabControl1 = New System.Windows.Forms.TabControl()
        Me.TabPage1 = New System.Windows.Forms.TabPage()
        Me.TabPage2 = New System.Windows.Forms.TabPage()
        Me.TabPage3 = New System.Windows.Forms.TabPage()
        Me.TabPage4 = New System.Windows.Forms.TabPage()
        Me.LST_Sections = New System.Windows.Forms.CheckedListBox()
        Me.BTN_Up = New System.Windows.Forms.Button()
        Me.BTN_Down = New System.Windows.Forms.Button()
        Me.LST_Details = New System.Windows.Forms.CheckedListBox()
        Me.CHK_UseStep = New System.Windows.Forms.CheckBox()
        Me.TXT_Steps = New System.Windows.Forms.TextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.CBX_StagePage = New System.Windows.Forms.ComboBox()
        Me.CHK_PrintPage = New System.Windows.Forms.CheckBox()
        Me.LST_StageGraphs = New System.Windows.Forms.CheckedListBox()
        Me.LST_Buildings = New System.Windows.Forms.CheckedListBox()
        Me.imgReportLogo = New System.Windows.Forms.PictureBox()
        Me.Panel1 = New Elegant.Ui.Panel()
        Me.BTNCancel = New Elegant.Ui.Button()
        Me.BTNOk = New Elegant.Ui.Button()
        Me.BTN_Default = New Elegant.Ui.Button()
        Me.BTN_ExportWord = New Elegant.Ui.Button()
        Me.SFD_Report = New System.Windows.Forms.SaveFileDialog()
        Me.FormFrameSkinner1 = New Elegant.Ui.FormFrameSkinner()
        Me.TabControl1.SuspendLayout()
        Me.TabPage1.SuspendLayout()
        Me.TabPage2.SuspendLayout()
        Me.TabPage3.SuspendLayout()
        Me.TabPage4.SuspendLayout()
        CType(Me.imgReportLogo, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'TabControl1
        '
        Me.TabControl1.Controls.Add(Me.TabPage1)
        Me.TabControl1.Controls.Add(Me.TabPage2)
        Me.TabControl1.Controls.Add(Me.TabPage3)
        Me.TabControl1.Controls.Add(Me.TabPage4)
        Me.TabControl1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TabControl1.Location = New System.Drawing.Point(0, 0)
        Me.TabControl1.Name = "TabControl1"
        Me.TabControl1.SelectedIndex = 0
        Me.TabControl1.Size = New System.Drawing.Size(484, 428)
        Me.TabControl1.TabIndex = 0
        '
        'TabPage1
        '
        Me.TabPage1.Controls.Add(Me.LST_Sections)
        Me.TabPage1.Controls.Add(Me.BTN_Up)
        Me.TabPage1.Controls.Add(Me.BTN_Down)
        Me.TabPage1.Location = New System.Drawing.Point(4, 22)
        Me.TabPage1.Name = "TabPage1"
        Me.TabPage1.Size = New System.Drawing.Size(476, 402)
        Me.TabPage1.TabIndex = 0
        Me.TabPage1.Text = "Sections"
        '
        'LST_Sections
        '
        Me.LST_Sections.CheckOnClick = True
        Me.LST_Sections.Location = New System.Drawing.Point(8, 8)
        Me.LST_Sections.Name = "LST_Sections"
        Me.LST_Sections.Size = New System.Drawing.Size(380, 384)
        Me.LST_Sections.TabIndex = 0
        '
        'BTN_Up
        '
        Me.BTN_Up.Location = New System.Drawing.Point(396, 8)
        Me.BTN_Up.Name = "BTN_Up"
        Me.BTN_Up.Size = New System.Drawing.Size(72, 23)
        Me.BTN_Up.TabIndex = 1
        Me.BTN_Up.Text = "Up"
        '
        'BTN_Down
        '
        Me.BTN_Down.Location = New System.Drawing.Point(396, 37)
        Me.BTN_Down.Name = "BTN_Down"
        Me.BTN_Down.Size = New System.Drawing.Size(72, 23)
        Me.BTN_Down.TabIndex = 2
        Me.BTN_Down.Text = "Down"
        '
        'TabPage2
        '
        Me.TabPage2.Controls.Add(Me.LST_Details)
        Me.TabPage2.Controls.Add(Me.CHK_UseStep)
        Me.TabPage2.Controls.Add(Me.Label1)
        Me.TabPage2.Controls.Add(Me.TXT_Steps)
        Me.TabPage2.Location = New System.Drawing.Point(4, 22)
        Me.TabPage2.Name = "TabPage2"
        Me.TabPage2.Size = New System.Drawing.Size(476, 402)
        Me.TabPage2.TabIndex = 1
        Me.TabPage2.Text = "Detailed results"
        '
        'LST_Details
        '
        Me.LST_Details.CheckOnClick = True
        Me.LST_Details.Location = New System.Drawing.Point(8, 8)
        Me.LST_Details.Name = "LST_Details"
        Me.LST_Details.Size = New System.Drawing.Size(300, 169)
        Me.LST_Details.TabIndex = 0
        '
        'CHK_UseStep
        '
        Me.CHK_UseStep.Location = New System.Drawing.Point(8, 188)
        Me.CHK_UseStep.Name = "CHK_UseStep"
        Me.CHK_UseStep.Size = New System.Drawing.Size(200, 20)
        Me.CHK_UseStep.TabIndex = 1
        Me.CHK_UseStep.Text = "List only every n-th node"
        '
        'Label1
        '
        Me.Label1.Location = New System.Drawing.Point(8, 214)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(60, 20)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "n ="
        '
        'TXT_Steps
        '
        Me.TXT_Steps.Location = New System.Drawing.Point(70, 212)
        Me.TXT_Steps.Name = "TXT_Steps"
        Me.TXT_Steps.Size = New System.Drawing.Size(60, 20)
        Me.TXT_Steps.TabIndex = 3
        '
        'TabPage3
        '
        Me.TabPage3.Controls.Add(Me.Label2)
        Me.TabPage3.Controls.Add(Me.CBX_StagePage)
        Me.TabPage3.Controls.Add(Me.CHK_PrintPage)
        Me.TabPage3.Controls.Add(Me.LST_StageGraphs)
        Me.TabPage3.Location = New System.Drawing.Point(4, 22)
        Me.TabPage3.Name = "TabPage3"
        Me.TabPage3.Size = New System.Drawing.Size(476, 402)
        Me.TabPage3.TabIndex = 2
        Me.TabPage3.Text = "Stage graphs"
        '
        'Label2
        '
        Me.Label2.Location = New System.Drawing.Point(8, 11)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(60, 20)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Page"
        '
        'CBX_StagePage
        '
        Me.CBX_StagePage.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBX_StagePage.Location = New System.Drawing.Point(70, 8)
        Me.CBX_StagePage.Name = "CBX_StagePage"
        Me.CBX_StagePage.Size = New System.Drawing.Size(120, 21)
        Me.CBX_StagePage.TabIndex = 1
        '
        'CHK_PrintPage
        '
        Me.CHK_PrintPage.Location = New System.Drawing.Point(200, 9)
        Me.CHK_PrintPage.Name = "CHK_PrintPage"
        Me.CHK_PrintPage.Size = New System.Drawing.Size(150, 20)
        Me.CHK_PrintPage.TabIndex = 2
        Me.CHK_PrintPage.Text = "Print this page"
        '
        'LST_StageGraphs
        '
        Me.LST_StageGraphs.CheckOnClick = True
        Me.LST_StageGraphs.Location = New System.Drawing.Point(8, 40)
        Me.LST_StageGraphs.Name = "LST_StageGraphs"
        Me.LST_StageGraphs.Size = New System.Drawing.Size(300, 169)
        Me.LST_StageGraphs.TabIndex = 3
        '
        'TabPage4
        '
        Me.TabPage4.Controls.Add(Me.LST_Buildings)
        Me.TabPage4.Controls.Add(Me.imgReportLogo)
        Me.TabPage4.Location = New System.Drawing.Point(4, 22)
        Me.TabPage4.Name = "TabPage4"
        Me.TabPage4.Size = New System.Drawing.Size(476, 402)
        Me.TabPage4.TabIndex = 3
        Me.TabPage4.Text = "Buildings and logo"
        '
        'LST_Buildings
        '
        Me.LST_Buildings.CheckOnClick = True
        Me.LST_Buildings.Location = New System.Drawing.Point(8, 8)
        Me.LST_Buildings.Name = "LST_Buildings"
        Me.LST_Buildings.Size = New System.Drawing.Size(300, 94)
        Me.LST_Buildings.TabIndex = 0
        '
        'imgReportLogo
        '
        Me.imgReportLogo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.imgReportLogo.Location = New System.Drawing.Point(8, 112)
        Me.imgReportLogo.Name = "imgReportLogo"
        Me.imgReportLogo.Size = New System.Drawing.Size(200, 60)
        Me.imgReportLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.imgReportLogo.TabIndex = 1
        Me.imgReportLogo.TabStop = False
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.BTN_Default)
        Me.Panel1.Controls.Add(Me.BTN_ExportWord)
        Me.Panel1.Controls.Add(Me.BTNCancel)
        Me.Panel1.Controls.Add(Me.BTNOk)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(0, 428)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(484, 33)
        Me.Panel1.TabIndex = 1
        Me.Panel1.Text = "Panel1"
        '
        'BTN_Default
        '
        Me.BTN_Default.Location = New System.Drawing.Point(8, 5)
        Me.BTN_Default.Name = "BTN_Default"
        Me.BTN_Default.Size = New System.Drawing.Size(75, 23)
        Me.BTN_Default.TabIndex = 2
        Me.BTN_Default.Text = "Default"
        '
        'BTN_ExportWord
        '
        Me.BTN_ExportWord.Location = New System.Drawing.Point(89, 5)
        Me.BTN_ExportWord.Name = "BTN_ExportWord"
        Me.BTN_ExportWord.Size = New System.Drawing.Size(110, 23)
        Me.BTN_ExportWord.TabIndex = 3
        Me.BTN_ExportWord.Text = "Export to Word..."
        '
        'SFD_Report
        '
        Me.SFD_Report.DefaultExt = "doc"
        Me.SFD_Report.Filter = "Word document (*.doc)|*.doc"
        '
        'BTNCancel
        '
        Me.BTNCancel.Location = New System.Drawing.Point(402, 5)
        Me.BTNCancel.Name = "BTNCancel"
        Me.BTNCancel.Size = New System.Drawing.Size(75, 23)
        Me.BTNCancel.TabIndex = 1
        Me.BTNCancel.Text = "Cancel"
        '
        'BTNOk
        '
        Me.BTNOk.Location = New System.Drawing.Point(321, 5)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(75, 23)
        Me.BTNOk.TabIndex = 0
        Me.BTNOk.Text = "OK"
        '
        'FormFrameSkinner1
        '
        Me.FormFrameSkinner1.Form = Me
        '
        'FRM_Reports
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(484, 461)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.Panel1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_Reports"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Report options"
        Me.TabControl1.ResumeLayout(False)
        Me.TabPage1.ResumeLayout(False)
        Me.TabPage2.ResumeLayout(False)
        Me.TabPage2.PerformLayout()
        Me.TabPage3.ResumeLayout(False)
        Me.TabPage4.ResumeLayout(False)
        CType(Me.imgReportLogo, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
