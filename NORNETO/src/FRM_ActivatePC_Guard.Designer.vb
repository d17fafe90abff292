<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FRM_ActivatePC_Guard
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.TXT_Status = New System.Windows.Forms.TextBox()
        Me.BTN_CheckAgain = New System.Windows.Forms.Button()
        Me.BTN_Close = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'TXT_Status
        '
        Me.TXT_Status.Location = New System.Drawing.Point(12, 12)
        Me.TXT_Status.Multiline = True
        Me.TXT_Status.Name = "TXT_Status"
        Me.TXT_Status.ReadOnly = True
        Me.TXT_Status.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.TXT_Status.Size = New System.Drawing.Size(360, 110)
        Me.TXT_Status.TabIndex = 0
        '
        'BTN_CheckAgain
        '
        Me.BTN_CheckAgain.Location = New System.Drawing.Point(166, 132)
        Me.BTN_CheckAgain.Name = "BTN_CheckAgain"
        Me.BTN_CheckAgain.Size = New System.Drawing.Size(100, 26)
        Me.BTN_CheckAgain.TabIndex = 1
        Me.BTN_CheckAgain.Text = "Check again"
        Me.BTN_CheckAgain.UseVisualStyleBackColor = True
        '
        'BTN_Close
        '
        Me.BTN_Close.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.BTN_Close.Location = New System.Drawing.Point(272, 132)
        Me.BTN_Close.Name = "BTN_Close"
        Me.BTN_Close.Size = New System.Drawing.Size(100, 26)
        Me.BTN_Close.TabIndex = 2
        Me.BTN_Close.Text = "Close"
        Me.BTN_Close.UseVisualStyleBackColor = True
        '
        'FRM_ActivatePC_Guard
        '
        Me.AcceptButton = Me.BTN_CheckAgain
        Me.CancelButton = Me.BTN_Close
        Me.ClientSize = New System.Drawing.Size(384, 170)
        Me.Controls.Add(Me.TXT_Status)
        Me.Controls.Add(Me.BTN_CheckAgain)
        Me.Controls.Add(Me.BTN_Close)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_ActivatePC_Guard"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Trench: License activation"
        Me.ResumeLayout(False)
        Me.PerformLayout()
    End Sub

    Friend WithEvents TXT_Status As System.Windows.Forms.TextBox
    Friend WithEvents BTN_CheckAgain As System.Windows.Forms.Button
    Friend WithEvents BTN_Close As System.Windows.Forms.Button
End Class
