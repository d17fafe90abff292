<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_EditSurfaceLine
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
        Me.GRB_Line = New System.Windows.Forms.GroupBox()
        Me.LAB_Name = New System.Windows.Forms.Label()
        Me.TXT_Name = New System.Windows.Forms.TextBox()
        Me.LAB_Property = New System.Windows.Forms.Label()
        Me.CMB_Soil = New System.Windows.Forms.ComboBox()
        Me.TXT_Property = New System.Windows.Forms.TextBox()
        Me.LAB_U_Property = New System.Windows.Forms.Label()
        Me.GRB_Points = New System.Windows.Forms.GroupBox()
        Me.DGR = New System.Windows.Forms.DataGridView()
        Me.BTN_AddPoint = New System.Windows.Forms.Button()
        Me.BTN_DeletePoint = New System.Windows.Forms.Button()
        Me.BTNOk = New System.Windows.Forms.Button()
        Me.BTNCancel = New System.Windows.Forms.Button()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.GRB_Line.SuspendLayout()
        Me.GRB_Points.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GRB_Line
        '
        Me.GRB_Line.Controls.Add(Me.LAB_Name)
        Me.GRB_Line.Controls.Add(Me.TXT_Name)
        Me.GRB_Line.Controls.Add(Me.LAB_Property)
        Me.GRB_Line.Controls.Add(Me.CMB_Soil)
        Me.GRB_Line.Controls.Add(Me.TXT_Property)
        Me.GRB_Line.Controls.Add(Me.LAB_U_Property)
        Me.GRB_Line.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Line.Location = New System.Drawing.Point(4, 2)
        Me.GRB_Line.Name = "GRB_Line"
        Me.GRB_Line.Size = New System.Drawing.Size(330, 76)
        Me.GRB_Line.TabIndex = 0
        Me.GRB_Line.TabStop = False
        Me.GRB_Line.Text = "Line"
        '
        'LAB_Name
        '
        Me.LAB_Name.Location = New System.Drawing.Point(8, 20)
        Me.LAB_Name.Name = "LAB_Name"
        Me.LAB_Name.Size = New System.Drawing.Size(70, 16)
        Me.LAB_Name.TabIndex = 1
        Me.LAB_Name.AutoSize = False
        Me.LAB_Name.Text = "Name"
        '
        'TXT_Name
        '
        Me.TXT_Name.Location = New System.Drawing.Point(80, 17)
        Me.TXT_Name.Name = "TXT_Name"
        Me.TXT_Name.Size = New System.Drawing.Size(240, 20)
        Me.TXT_Name.TabIndex = 2
        '
        'LAB_Property
        '
        Me.LAB_Property.Location = New System.Drawing.Point(8, 48)
        Me.LAB_Property.Name = "LAB_Property"
        Me.LAB_Property.Size = New System.Drawing.Size(140, 16)
        Me.LAB_Property.TabIndex = 3
        Me.LAB_Property.AutoSize = False
        Me.LAB_Property.Text = ""
        '
        'CMB_Soil
        '
        Me.CMB_Soil.Location = New System.Drawing.Point(150, 45)
        Me.CMB_Soil.Name = "CMB_Soil"
        Me.CMB_Soil.Size = New System.Drawing.Size(170, 21)
        Me.CMB_Soil.TabIndex = 4
        Me.CMB_Soil.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        '
        'TXT_Property
        '
        Me.TXT_Property.Location = New System.Drawing.Point(150, 45)
        Me.TXT_Property.Name = "TXT_Property"
        Me.TXT_Property.Size = New System.Drawing.Size(80, 20)
        Me.TXT_Property.TabIndex = 5
        '
        'LAB_U_Property
        '
        Me.LAB_U_Property.Location = New System.Drawing.Point(234, 48)
        Me.LAB_U_Property.Name = "LAB_U_Property"
        Me.LAB_U_Property.Size = New System.Drawing.Size(60, 16)
        Me.LAB_U_Property.TabIndex = 6
        Me.LAB_U_Property.AutoSize = False
        Me.LAB_U_Property.Text = ""
        '
        'GRB_Points
        '
        Me.GRB_Points.Controls.Add(Me.DGR)
        Me.GRB_Points.Controls.Add(Me.BTN_AddPoint)
        Me.GRB_Points.Controls.Add(Me.BTN_DeletePoint)
        Me.GRB_Points.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Points.Location = New System.Drawing.Point(4, 82)
        Me.GRB_Points.Name = "GRB_Points"
        Me.GRB_Points.Size = New System.Drawing.Size(330, 300)
        Me.GRB_Points.TabIndex = 7
        Me.GRB_Points.TabStop = False
        Me.GRB_Points.Text = "Points"
        '
        'DGR
        '
        Me.DGR.Location = New System.Drawing.Point(6, 16)
        Me.DGR.Name = "DGR"
        Me.DGR.Size = New System.Drawing.Size(318, 244)
        Me.DGR.TabIndex = 8
        Me.DGR.AllowUserToAddRows = False
        Me.DGR.AllowUserToDeleteRows = False
        Me.DGR.RowHeadersWidth = 30
        '
        'BTN_AddPoint
        '
        Me.BTN_AddPoint.Location = New System.Drawing.Point(6, 266)
        Me.BTN_AddPoint.Name = "BTN_AddPoint"
        Me.BTN_AddPoint.Size = New System.Drawing.Size(100, 28)
        Me.BTN_AddPoint.TabIndex = 9
        Me.BTN_AddPoint.UseVisualStyleBackColor = False
        Me.BTN_AddPoint.Text = "Add point"
        '
        'BTN_DeletePoint
        '
        Me.BTN_DeletePoint.Location = New System.Drawing.Point(112, 266)
        Me.BTN_DeletePoint.Name = "BTN_DeletePoint"
        Me.BTN_DeletePoint.Size = New System.Drawing.Size(100, 28)
        Me.BTN_DeletePoint.TabIndex = 10
        Me.BTN_DeletePoint.UseVisualStyleBackColor = False
        Me.BTN_DeletePoint.Text = "Delete point"
        '
        'BTNOk
        '
        Me.BTNOk.Location = New System.Drawing.Point(188, 388)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(70, 33)
        Me.BTNOk.TabIndex = 11
        Me.BTNOk.UseVisualStyleBackColor = False
        Me.BTNOk.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BTNOk.Text = "OK"
        '
        'BTNCancel
        '
        Me.BTNCancel.Location = New System.Drawing.Point(264, 388)
        Me.BTNCancel.Name = "BTNCancel"
        Me.BTNCancel.Size = New System.Drawing.Size(70, 33)
        Me.BTNCancel.TabIndex = 12
        Me.BTNCancel.UseVisualStyleBackColor = False
        Me.BTNCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BTNCancel.Text = "Cancel"
        Me.BTNCancel.CausesValidation = False
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'FRM_EditSurfaceLine
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(340, 426)
        Me.Controls.Add(Me.BTNCancel)
        Me.Controls.Add(Me.BTNOk)
        Me.Controls.Add(Me.GRB_Points)
        Me.Controls.Add(Me.GRB_Line)
        Me.CancelButton = Me.BTNCancel
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_EditSurfaceLine"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Edit line"
        Me.GRB_Line.ResumeLayout(False)
        Me.GRB_Points.ResumeLayout(False)
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GRB_Line As System.Windows.Forms.GroupBox
    Friend WithEvents LAB_Name As System.Windows.Forms.Label
    Friend WithEvents TXT_Name As System.Windows.Forms.TextBox
    Friend WithEvents LAB_Property As System.Windows.Forms.Label
    Friend WithEvents CMB_Soil As System.Windows.Forms.ComboBox
    Friend WithEvents TXT_Property As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Property As System.Windows.Forms.Label
    Friend WithEvents GRB_Points As System.Windows.Forms.GroupBox
    Friend WithEvents DGR As System.Windows.Forms.DataGridView
    Friend WithEvents BTN_AddPoint As System.Windows.Forms.Button
    Friend WithEvents BTN_DeletePoint As System.Windows.Forms.Button
    Friend WithEvents BTNOk As System.Windows.Forms.Button
    Friend WithEvents BTNCancel As System.Windows.Forms.Button
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
End Class
