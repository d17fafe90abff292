<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_StatisticsGraph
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
        Me.CHK_Normal = New Elegant.Ui.CheckBox()
        Me.BTNOk = New Elegant.Ui.Button()
        Me.FormFrameSkinner1 = New Elegant.Ui.FormFrameSkinner()
        Me.CorrelationValuePicker1 = New correlationControl.CorrelationValuePicker()
        Me.TXT_Stats = New System.Windows.Forms.TextBox()
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.CHK_Normal)
        Me.Panel1.Controls.Add(Me.BTNOk)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Id = "9d3b6f20-7e1a-4c58-b2d4-6a0e8f1c2b01"
        Me.Panel1.Location = New System.Drawing.Point(0, 452)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(784, 29)
        Me.Panel1.TabIndex = 2
        Me.Panel1.Text = "Panel1"
        '
        'CHK_Normal
        '
        Me.CHK_Normal.Checked = True
        Me.CHK_Normal.CheckState = System.Windows.Forms.CheckState.Checked
        Me.CHK_Normal.Location = New System.Drawing.Point(8, 5)
        Me.CHK_Normal.Name = "CHK_Normal"
        Me.CHK_Normal.Size = New System.Drawing.Size(260, 20)
        Me.CHK_Normal.TabIndex = 0
        Me.CHK_Normal.Text = "Show normal distribution"
        '
        'BTNOk
        '
        Me.BTNOk.Id = "9d3b6f20-7e1a-4c58-b2d4-6a0e8f1c2b02"
        Me.BTNOk.Location = New System.Drawing.Point(704, 3)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(75, 23)
        Me.BTNOk.TabIndex = 1
        Me.BTNOk.Text = "Close"
        '
        'FormFrameSkinner1
        '
        Me.FormFrameSkinner1.Form = Me
        '
        'CorrelationValuePicker1
        '
        Me.CorrelationValuePicker1.CurveSelectorVisible = False
        Me.CorrelationValuePicker1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.CorrelationValuePicker1.GraphTitle = "Statistics"
        Me.CorrelationValuePicker1.Location = New System.Drawing.Point(0, 0)
        Me.CorrelationValuePicker1.MinimumSize = New System.Drawing.Size(300, 200)
        Me.CorrelationValuePicker1.Name = "CorrelationValuePicker1"
        Me.CorrelationValuePicker1.Size = New System.Drawing.Size(564, 452)
        Me.CorrelationValuePicker1.SymbolSize = 5
        Me.CorrelationValuePicker1.TabIndex = 0
        Me.CorrelationValuePicker1.titleReadOnly = True
        Me.CorrelationValuePicker1.XAxisTitle = "Value"
        Me.CorrelationValuePicker1.YAxisTitle = "Frequency (%)"
        '
        'TXT_Stats
        '
        Me.TXT_Stats.BackColor = System.Drawing.Color.White
        Me.TXT_Stats.Dock = System.Windows.Forms.DockStyle.Right
        Me.TXT_Stats.Location = New System.Drawing.Point(564, 0)
        Me.TXT_Stats.Multiline = True
        Me.TXT_Stats.Name = "TXT_Stats"
        Me.TXT_Stats.ReadOnly = True
        Me.TXT_Stats.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TXT_Stats.Size = New System.Drawing.Size(220, 452)
        Me.TXT_Stats.TabIndex = 1
        Me.TXT_Stats.TabStop = False
        '
        'FRM_StatisticsGraph
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(784, 481)
        Me.Controls.Add(Me.CorrelationValuePicker1)
        Me.Controls.Add(Me.TXT_Stats)
        Me.Controls.Add(Me.Panel1)
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.Name = "FRM_StatisticsGraph"
        Me.ShowIcon = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Statistical results"
        Me.Panel1.ResumeLayout(False)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents Panel1 As Elegant.Ui.Panel
    Friend WithEvents CHK_Normal As Elegant.Ui.CheckBox
    Friend WithEvents BTNOk As Elegant.Ui.Button
    Friend WithEvents FormFrameSkinner1 As Elegant.Ui.FormFrameSkinner
    Friend WithEvents CorrelationValuePicker1 As correlationControl.CorrelationValuePicker
    Friend WithEvents TXT_Stats As System.Windows.Forms.TextBox

End Class
