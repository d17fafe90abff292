<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frm_Walebeam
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
        Me.GRB_Beam = New System.Windows.Forms.GroupBox()
        Me.LAB_Name = New System.Windows.Forms.Label()
        Me.TXT_Name = New System.Windows.Forms.TextBox()
        Me.LAB_Section = New System.Windows.Forms.Label()
        Me.CBX_Section = New System.Windows.Forms.ComboBox()
        Me.LAB_X = New System.Windows.Forms.Label()
        Me.TXT_X = New System.Windows.Forms.TextBox()
        Me.LAB_U_X = New System.Windows.Forms.Label()
        Me.LAB_Z = New System.Windows.Forms.Label()
        Me.TXT_Z = New System.Windows.Forms.TextBox()
        Me.LAB_U_Z = New System.Windows.Forms.Label()
        Me.LAB_Angle = New System.Windows.Forms.Label()
        Me.TXT_Angle = New System.Windows.Forms.TextBox()
        Me.LAB_U_Angle = New System.Windows.Forms.Label()
        Me.LAB_TypeUnbracedY = New System.Windows.Forms.Label()
        Me.CBX_TypeUnbracedY = New System.Windows.Forms.ComboBox()
        Me.LAB_LuserY = New System.Windows.Forms.Label()
        Me.TXT_LuserY = New System.Windows.Forms.TextBox()
        Me.LAB_U_LuserY = New System.Windows.Forms.Label()
        Me.LAB_Ntype = New System.Windows.Forms.Label()
        Me.CBX_Ntype = New System.Windows.Forms.ComboBox()
        Me.LAB_Npercent = New System.Windows.Forms.Label()
        Me.TXT_Npercent = New System.Windows.Forms.TextBox()
        Me.LAB_U_Npercent = New System.Windows.Forms.Label()
        Me.LAB_Nuser = New System.Windows.Forms.Label()
        Me.TXT_Nuser = New System.Windows.Forms.TextBox()
        Me.LAB_U_Nuser = New System.Windows.Forms.Label()
        Me.LAB_BaseType = New System.Windows.Forms.Label()
        Me.CBX_BaseType = New System.Windows.Forms.ComboBox()
        Me.CHK_IsPointLoad = New System.Windows.Forms.CheckBox()
        Me.GRB_Stages = New System.Windows.Forms.GroupBox()
        Me.Col_Stage = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_Active = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.DGR_Stages = New System.Windows.Forms.DataGridView()
        Me.BTNOk = New Elegant.Ui.Button()
        Me.BTNCancel = New Elegant.Ui.Button()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.FormFrameSkinner1 = New Elegant.Ui.FormFrameSkinner()
        Me.GRB_Beam.SuspendLayout()
        Me.GRB_Stages.SuspendLayout()
        CType(Me.DGR_Stages, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LAB_Name
        '
        Me.LAB_Name.Location = New System.Drawing.Point(8, 21)
        Me.LAB_Name.Name = "LAB_Name"
        Me.LAB_Name.Size = New System.Drawing.Size(210, 16)
        Me.LAB_Name.TabIndex = 1
        Me.LAB_Name.AutoSize = False
        Me.LAB_Name.Text = "Name"
        '
        'TXT_Name
        '
        Me.TXT_Name.Location = New System.Drawing.Point(220, 18)
        Me.TXT_Name.Name = "TXT_Name"
        Me.TXT_Name.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Name.TabIndex = 2
        '
        'LAB_Section
        '
        Me.LAB_Section.Location = New System.Drawing.Point(8, 45)
        Me.LAB_Section.Name = "LAB_Section"
        Me.LAB_Section.Size = New System.Drawing.Size(110, 16)
        Me.LAB_Section.TabIndex = 3
        Me.LAB_Section.AutoSize = False
        Me.LAB_Section.Text = "Wale section"
        '
        'CBX_Section
        '
        Me.CBX_Section.Location = New System.Drawing.Point(120, 42)
        Me.CBX_Section.Name = "CBX_Section"
        Me.CBX_Section.Size = New System.Drawing.Size(164, 21)
        Me.CBX_Section.TabIndex = 4
        Me.CBX_Section.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBX_Section.FormattingEnabled = True
        '
        'LAB_X
        '
        Me.LAB_X.Location = New System.Drawing.Point(8, 70)
        Me.LAB_X.Name = "LAB_X"
        Me.LAB_X.Size = New System.Drawing.Size(166, 16)
        Me.LAB_X.TabIndex = 5
        Me.LAB_X.AutoSize = False
        Me.LAB_X.Text = "X coordinate"
        '
        'TXT_X
        '
        Me.TXT_X.Location = New System.Drawing.Point(176, 67)
        Me.TXT_X.Name = "TXT_X"
        Me.TXT_X.Size = New System.Drawing.Size(70, 20)
        Me.TXT_X.TabIndex = 6
        '
        'LAB_U_X
        '
        Me.LAB_U_X.Location = New System.Drawing.Point(250, 70)
        Me.LAB_U_X.Name = "LAB_U_X"
        Me.LAB_U_X.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_X.TabIndex = 7
        Me.LAB_U_X.AutoSize = False
        Me.LAB_U_X.Text = "ft"
        '
        'LAB_Z
        '
        Me.LAB_Z.Location = New System.Drawing.Point(8, 94)
        Me.LAB_Z.Name = "LAB_Z"
        Me.LAB_Z.Size = New System.Drawing.Size(166, 16)
        Me.LAB_Z.TabIndex = 8
        Me.LAB_Z.AutoSize = False
        Me.LAB_Z.Text = "Elevation Z"
        '
        'TXT_Z
        '
        Me.TXT_Z.Location = New System.Drawing.Point(176, 91)
        Me.TXT_Z.Name = "TXT_Z"
        Me.TXT_Z.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Z.TabIndex = 9
        '
        'LAB_U_Z
        '
        Me.LAB_U_Z.Location = New System.Drawing.Point(250, 94)
        Me.LAB_U_Z.Name = "LAB_U_Z"
        Me.LAB_U_Z.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_Z.TabIndex = 10
        Me.LAB_U_Z.AutoSize = False
        Me.LAB_U_Z.Text = "ft"
        '
        'LAB_Angle
        '
        Me.LAB_Angle.Location = New System.Drawing.Point(8, 118)
        Me.LAB_Angle.Name = "LAB_Angle"
        Me.LAB_Angle.Size = New System.Drawing.Size(166, 16)
        Me.LAB_Angle.TabIndex = 11
        Me.LAB_Angle.AutoSize = False
        Me.LAB_Angle.Text = "Angle"
        '
        'TXT_Angle
        '
        Me.TXT_Angle.Location = New System.Drawing.Point(176, 115)
        Me.TXT_Angle.Name = "TXT_Angle"
        Me.TXT_Angle.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Angle.TabIndex = 12
        '
        'LAB_U_Angle
        '
        Me.LAB_U_Angle.Location = New System.Drawing.Point(250, 118)
        Me.LAB_U_Angle.Name = "LAB_U_Angle"
        Me.LAB_U_Angle.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_Angle.TabIndex = 13
        Me.LAB_U_Angle.AutoSize = False
        Me.LAB_U_Angle.Text = "deg"
        '
        'LAB_TypeUnbracedY
        '
        Me.LAB_TypeUnbracedY.Location = New System.Drawing.Point(8, 142)
        Me.LAB_TypeUnbracedY.Name = "LAB_TypeUnbracedY"
        Me.LAB_TypeUnbracedY.Size = New System.Drawing.Size(110, 16)
        Me.LAB_TypeUnbracedY.TabIndex = 14
        Me.LAB_TypeUnbracedY.AutoSize = False
        Me.LAB_TypeUnbracedY.Text = "Unbraced length Ly"
        '
        'CBX_TypeUnbracedY
        '
        Me.CBX_TypeUnbracedY.Location = New System.Drawing.Point(120, 139)
        Me.CBX_TypeUnbracedY.Name = "CBX_TypeUnbracedY"
        Me.CBX_TypeUnbracedY.Size = New System.Drawing.Size(164, 21)
        Me.CBX_TypeUnbracedY.TabIndex = 15
        Me.CBX_TypeUnbracedY.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBX_TypeUnbracedY.FormattingEnabled = True
        '
        'LAB_LuserY
        '
        Me.LAB_LuserY.Location = New System.Drawing.Point(8, 167)
        Me.LAB_LuserY.Name = "LAB_LuserY"
        Me.LAB_LuserY.Size = New System.Drawing.Size(166, 16)
        Me.LAB_LuserY.TabIndex = 16
        Me.LAB_LuserY.AutoSize = False
        Me.LAB_LuserY.Text = "User unbraced length"
        '
        'TXT_LuserY
        '
        Me.TXT_LuserY.Location = New System.Drawing.Point(176, 164)
        Me.TXT_LuserY.Name = "TXT_LuserY"
        Me.TXT_LuserY.Size = New System.Drawing.Size(70, 20)
        Me.TXT_LuserY.TabIndex = 17
        '
        'LAB_U_LuserY
        '
        Me.LAB_U_LuserY.Location = New System.Drawing.Point(250, 167)
        Me.LAB_U_LuserY.Name = "LAB_U_LuserY"
        Me.LAB_U_LuserY.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_LuserY.TabIndex = 18
        Me.LAB_U_LuserY.AutoSize = False
        Me.LAB_U_LuserY.Text = "ft"
        '
        'LAB_Ntype
        '
        Me.LAB_Ntype.Location = New System.Drawing.Point(8, 191)
        Me.LAB_Ntype.Name = "LAB_Ntype"
        Me.LAB_Ntype.Size = New System.Drawing.Size(110, 16)
        Me.LAB_Ntype.TabIndex = 19
        Me.LAB_Ntype.AutoSize = False
        Me.LAB_Ntype.Text = "Axial load"
        '
        'CBX_Ntype
        '
        Me.CBX_Ntype.Location = New System.Drawing.Point(120, 188)
        Me.CBX_Ntype.Name = "CBX_Ntype"
        Me.CBX_Ntype.Size = New System.Drawing.Size(164, 21)
        Me.CBX_Ntype.TabIndex = 20
        Me.CBX_Ntype.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBX_Ntype.FormattingEnabled = True
        '
        'LAB_Npercent
        '
        Me.LAB_Npercent.Location = New System.Drawing.Point(8, 216)
        Me.LAB_Npercent.Name = "LAB_Npercent"
        Me.LAB_Npercent.Size = New System.Drawing.Size(166, 16)
        Me.LAB_Npercent.TabIndex = 21
        Me.LAB_Npercent.AutoSize = False
        Me.LAB_Npercent.Text = "Axial load on top"
        '
        'TXT_Npercent
        '
        Me.TXT_Npercent.Location = New System.Drawing.Point(176, 213)
        Me.TXT_Npercent.Name = "TXT_Npercent"
        Me.TXT_Npercent.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Npercent.TabIndex = 22
        '
        'LAB_U_Npercent
        '
        Me.LAB_U_Npercent.Location = New System.Drawing.Point(250, 216)
        Me.LAB_U_Npercent.Name = "LAB_U_Npercent"
        Me.LAB_U_Npercent.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_Npercent.TabIndex = 23
        Me.LAB_U_Npercent.AutoSize = False
        Me.LAB_U_Npercent.Text = "%"
        '
        'LAB_Nuser
        '
        Me.LAB_Nuser.Location = New System.Drawing.Point(8, 240)
        Me.LAB_Nuser.Name = "LAB_Nuser"
        Me.LAB_Nuser.Size = New System.Drawing.Size(166, 16)
        Me.LAB_Nuser.TabIndex = 24
        Me.LAB_Nuser.AutoSize = False
        Me.LAB_Nuser.Text = "User axial load"
        '
        'TXT_Nuser
        '
        Me.TXT_Nuser.Location = New System.Drawing.Point(176, 237)
        Me.TXT_Nuser.Name = "TXT_Nuser"
        Me.TXT_Nuser.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Nuser.TabIndex = 25
        '
        'LAB_U_Nuser
        '
        Me.LAB_U_Nuser.Location = New System.Drawing.Point(250, 240)
        Me.LAB_U_Nuser.Name = "LAB_U_Nuser"
        Me.LAB_U_Nuser.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_Nuser.TabIndex = 26
        Me.LAB_U_Nuser.AutoSize = False
        Me.LAB_U_Nuser.Text = "k"
        '
        'LAB_BaseType
        '
        Me.LAB_BaseType.Location = New System.Drawing.Point(8, 264)
        Me.LAB_BaseType.Name = "LAB_BaseType"
        Me.LAB_BaseType.Size = New System.Drawing.Size(110, 16)
        Me.LAB_BaseType.TabIndex = 27
        Me.LAB_BaseType.AutoSize = False
        Me.LAB_BaseType.Text = "End condition"
        '
        'CBX_BaseType
        '
        Me.CBX_BaseType.Location = New System.Drawing.Point(120, 261)
        Me.CBX_BaseType.Name = "CBX_BaseType"
        Me.CBX_BaseType.Size = New System.Drawing.Size(164, 21)
        Me.CBX_BaseType.TabIndex = 28
        Me.CBX_BaseType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBX_BaseType.FormattingEnabled = True
        '
        'CHK_IsPointLoad
        '
        Me.CHK_IsPointLoad.Location = New System.Drawing.Point(8, 286)
        Me.CHK_IsPointLoad.Name = "CHK_IsPointLoad"
        Me.CHK_IsPointLoad.Size = New System.Drawing.Size(284, 20)
        Me.CHK_IsPointLoad.TabIndex = 29
        Me.CHK_IsPointLoad.Text = "Point loads from supports"
        Me.CHK_IsPointLoad.UseVisualStyleBackColor = True
        '
        'GRB_Beam
        '
        Me.GRB_Beam.Controls.Add(Me.LAB_Name)
        Me.GRB_Beam.Controls.Add(Me.TXT_Name)
        Me.GRB_Beam.Controls.Add(Me.LAB_Section)
        Me.GRB_Beam.Controls.Add(Me.CBX_Section)
        Me.GRB_Beam.Controls.Add(Me.LAB_X)
        Me.GRB_Beam.Controls.Add(Me.TXT_X)
        Me.GRB_Beam.Controls.Add(Me.LAB_U_X)
        Me.GRB_Beam.Controls.Add(Me.LAB_Z)
        Me.GRB_Beam.Controls.Add(Me.TXT_Z)
        Me.GRB_Beam.Controls.Add(Me.LAB_U_Z)
        Me.GRB_Beam.Controls.Add(Me.LAB_Angle)
        Me.GRB_Beam.Controls.Add(Me.TXT_Angle)
        Me.GRB_Beam.Controls.Add(Me.LAB_U_Angle)
        Me.GRB_Beam.Controls.Add(Me.LAB_TypeUnbracedY)
        Me.GRB_Beam.Controls.Add(Me.CBX_TypeUnbracedY)
        Me.GRB_Beam.Controls.Add(Me.LAB_LuserY)
        Me.GRB_Beam.Controls.Add(Me.TXT_LuserY)
        Me.GRB_Beam.Controls.Add(Me.LAB_U_LuserY)
        Me.GRB_Beam.Controls.Add(Me.LAB_Ntype)
        Me.GRB_Beam.Controls.Add(Me.CBX_Ntype)
        Me.GRB_Beam.Controls.Add(Me.LAB_Npercent)
        Me.GRB_Beam.Controls.Add(Me.TXT_Npercent)
        Me.GRB_Beam.Controls.Add(Me.LAB_U_Npercent)
        Me.GRB_Beam.Controls.Add(Me.LAB_Nuser)
        Me.GRB_Beam.Controls.Add(Me.TXT_Nuser)
        Me.GRB_Beam.Controls.Add(Me.LAB_U_Nuser)
        Me.GRB_Beam.Controls.Add(Me.LAB_BaseType)
        Me.GRB_Beam.Controls.Add(Me.CBX_BaseType)
        Me.GRB_Beam.Controls.Add(Me.CHK_IsPointLoad)
        Me.GRB_Beam.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Beam.Location = New System.Drawing.Point(4, 2)
        Me.GRB_Beam.Name = "GRB_Beam"
        Me.GRB_Beam.Size = New System.Drawing.Size(300, 314)
        Me.GRB_Beam.TabIndex = 30
        Me.GRB_Beam.TabStop = False
        Me.GRB_Beam.Text = "Wale beam"
        '
        'Col_Stage
        '
        Me.Col_Stage.HeaderText = "Stage"
        Me.Col_Stage.Name = "Col_Stage"
        Me.Col_Stage.Width = 60
        Me.Col_Stage.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Col_Stage.[ReadOnly] = True
        '
        'Col_Active
        '
        Me.Col_Active.HeaderText = "Active"
        Me.Col_Active.Name = "Col_Active"
        Me.Col_Active.Width = 60
        '
        'DGR_Stages
        '
        Me.DGR_Stages.AllowUserToAddRows = False
        Me.DGR_Stages.AllowUserToDeleteRows = False
        Me.DGR_Stages.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGR_Stages.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_Stage, Me.Col_Active})
        Me.DGR_Stages.Location = New System.Drawing.Point(8, 18)
        Me.DGR_Stages.Name = "DGR_Stages"
        Me.DGR_Stages.Size = New System.Drawing.Size(154, 300)
        Me.DGR_Stages.TabIndex = 31
        '
        'GRB_Stages
        '
        Me.GRB_Stages.Controls.Add(Me.DGR_Stages)
        Me.GRB_Stages.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Stages.Location = New System.Drawing.Point(308, 2)
        Me.GRB_Stages.Name = "GRB_Stages"
        Me.GRB_Stages.Size = New System.Drawing.Size(170, 328)
        Me.GRB_Stages.TabIndex = 32
        Me.GRB_Stages.TabStop = False
        Me.GRB_Stages.Text = "Stages"
        '
        'BTNOk
        '
        Me.BTNOk.Id = "a6ba90ef-c4bc-4e1f-bb1e-628257ccbed5"
        Me.BTNOk.Location = New System.Drawing.Point(318, 336)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(75, 23)
        Me.BTNOk.TabIndex = 33
        Me.BTNOk.Text = "OK"
        '
        'BTNCancel
        '
        Me.BTNCancel.Id = "aecf91f5-503b-4eba-a024-8d2ba88bc734"
        Me.BTNCancel.Location = New System.Drawing.Point(398, 336)
        Me.BTNCancel.Name = "BTNCancel"
        Me.BTNCancel.Size = New System.Drawing.Size(75, 23)
        Me.BTNCancel.TabIndex = 34
        Me.BTNCancel.Text = "Cancel"
        Me.BTNCancel.CausesValidation = False
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'FormFrameSkinner1
        '
        Me.FormFrameSkinner1.Form = Me
        '
        'frm_Walebeam
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(482, 366)
        Me.Controls.Add(Me.BTNCancel)
        Me.Controls.Add(Me.BTNOk)
        Me.Controls.Add(Me.GRB_Stages)
        Me.Controls.Add(Me.GRB_Beam)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frm_Walebeam"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Wale Beam"
        Me.GRB_Beam.ResumeLayout(False)
        Me.GRB_Beam.PerformLayout()
        Me.GRB_Stages.ResumeLayout(False)
        Me.GRB_Stages.PerformLayout()
        CType(Me.DGR_Stages, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GRB_Beam As System.Windows.Forms.GroupBox
    Friend WithEvents LAB_Name As System.Windows.Forms.Label
    Friend WithEvents TXT_Name As System.Windows.Forms.TextBox
    Friend WithEvents LAB_Section As System.Windows.Forms.Label
    Friend WithEvents CBX_Section As System.Windows.Forms.ComboBox
    Friend WithEvents LAB_X As System.Windows.Forms.Label
    Friend WithEvents TXT_X As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_X As System.Windows.Forms.Label
    Friend WithEvents LAB_Z As System.Windows.Forms.Label
    Friend WithEvents TXT_Z As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Z As System.Windows.Forms.Label
    Friend WithEvents LAB_Angle As System.Windows.Forms.Label
    Friend WithEvents TXT_Angle As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Angle As System.Windows.Forms.Label
    Friend WithEvents LAB_TypeUnbracedY As System.Windows.Forms.Label
    Friend WithEvents CBX_TypeUnbracedY As System.Windows.Forms.ComboBox
    Friend WithEvents LAB_LuserY As System.Windows.Forms.Label
    Friend WithEvents TXT_LuserY As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_LuserY As System.Windows.Forms.Label
    Friend WithEvents LAB_Ntype As System.Windows.Forms.Label
    Friend WithEvents CBX_Ntype As System.Windows.Forms.ComboBox
    Friend WithEvents LAB_Npercent As System.Windows.Forms.Label
    Friend WithEvents TXT_Npercent As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Npercent As System.Windows.Forms.Label
    Friend WithEvents LAB_Nuser As System.Windows.Forms.Label
    Friend WithEvents TXT_Nuser As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Nuser As System.Windows.Forms.Label
    Friend WithEvents LAB_BaseType As System.Windows.Forms.Label
    Friend WithEvents CBX_BaseType As System.Windows.Forms.ComboBox
    Friend WithEvents CHK_IsPointLoad As System.Windows.Forms.CheckBox
    Friend WithEvents GRB_Stages As System.Windows.Forms.GroupBox
    Friend WithEvents Col_Stage As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_Active As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents DGR_Stages As System.Windows.Forms.DataGridView
    Friend WithEvents BTNOk As Elegant.Ui.Button
    Friend WithEvents BTNCancel As Elegant.Ui.Button
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents FormFrameSkinner1 As Elegant.Ui.FormFrameSkinner
End Class
