<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_SoilCodeSummary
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
        Me.GRB_Stages = New System.Windows.Forms.GroupBox()
        Me.DGR = New System.Windows.Forms.DataGridView()
        Me.LAB_Info = New System.Windows.Forms.Label()
        Me.BTNOk = New System.Windows.Forms.Button()
        Me.BTNCancel = New System.Windows.Forms.Button()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.GRB_Stages.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GRB_Stages
        '
        Me.GRB_Stages.Controls.Add(Me.DGR)
        Me.GRB_Stages.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Stages.Location = New System.Drawing.Point(4, 2)
        Me.GRB_Stages.Name = "GRB_Stages"
        Me.GRB_Stages.Size = New System.Drawing.Size(760, 360)
        Me.GRB_Stages.TabIndex = 0
        Me.GRB_Stages.TabStop = False
        Me.GRB_Stages.Text = "Soil code settings of the stages"
        '
        'DGR
        '
        Me.DGR.Location = New System.Drawing.Point(6, 16)
        Me.DGR.Name = "DGR"
        Me.DGR.Size = New System.Drawing.Size(748, 336)
        Me.DGR.TabIndex = 1
        Me.DGR.AllowUserToAddRows = False
        Me.DGR.AllowUserToDeleteRows = False
        Me.DGR.RowHeadersVisible = False
        Me.DGR.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        '
        'LAB_Info
        '
        Me.LAB_Info.Location = New System.Drawing.Point(8, 370)
        Me.LAB_Info.Name = "LAB_Info"
        Me.LAB_Info.Size = New System.Drawing.Size(590, 30)
        Me.LAB_Info.TabIndex = 2
        Me.LAB_Info.AutoSize = False
        Me.LAB_Info.Text = "Tick ""Multiple"" to check a stage with the ticked user soil codes; otherwise the stage keeps its single code or classical analysis."
        '
        'BTNOk
        '
        Me.BTNOk.Location = New System.Drawing.Point(618, 368)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(70, 33)
        Me.BTNOk.TabIndex = 3
        Me.BTNOk.UseVisualStyleBackColor = False
        Me.BTNOk.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BTNOk.Text = "OK"
        '
        'BTNCancel
        '
        Me.BTNCancel.Location = New System.Drawing.Point(694, 368)
        Me.BTNCancel.Name = "BTNCancel"
        Me.BTNCancel.Size = New System.Drawing.Size(70, 33)
        Me.BTNCancel.TabIndex = 4
        Me.BTNCancel.UseVisualStyleBackColor = False
        Me.BTNCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BTNCancel.Text = "Cancel"
        Me.BTNCancel.CausesValidation = False
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'FRM_SoilCodeSummary
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(770, 406)
        Me.Controls.Add(Me.BTNCancel)
        Me.Controls.Add(Me.BTNOk)
        Me.Controls.Add(Me.LAB_Info)
        Me.Controls.Add(Me.GRB_Stages)
        Me.CancelButton = Me.BTNCancel
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_SoilCodeSummary"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Soil code summary"
        Me.GRB_Stages.ResumeLayout(False)
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GRB_Stages As System.Windows.Forms.GroupBox
    Friend WithEvents DGR As System.Windows.Forms.DataGridView
    Friend WithEvents LAB_Info As System.Windows.Forms.Label
    Friend WithEvents BTNOk As System.Windows.Forms.Button
    Friend WithEvents BTNCancel As System.Windows.Forms.Button
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
End Class
