<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_SoilNail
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
        Me.GRB_Nail = New System.Windows.Forms.GroupBox()
        Me.LAB_Name = New System.Windows.Forms.Label()
        Me.TXT_Name = New System.Windows.Forms.TextBox()
        Me.LAB_Tieback = New System.Windows.Forms.Label()
        Me.CBX_Tieback = New System.Windows.Forms.ComboBox()
        Me.LAB_X = New System.Windows.Forms.Label()
        Me.TXT_X = New System.Windows.Forms.TextBox()
        Me.LAB_U_X = New System.Windows.Forms.Label()
        Me.LAB_Z = New System.Windows.Forms.Label()
        Me.TXT_Z = New System.Windows.Forms.TextBox()
        Me.LAB_U_Z = New System.Windows.Forms.Label()
        Me.LAB_X2 = New System.Windows.Forms.Label()
        Me.TXT_X2 = New System.Windows.Forms.TextBox()
        Me.LAB_U_X2 = New System.Windows.Forms.Label()
        Me.LAB_Z2 = New System.Windows.Forms.Label()
        Me.TXT_Z2 = New System.Windows.Forms.TextBox()
        Me.LAB_U_Z2 = New System.Windows.Forms.Label()
        Me.LAB_Ltotal = New System.Windows.Forms.Label()
        Me.TXT_Ltotal = New System.Windows.Forms.TextBox()
        Me.LAB_U_Ltotal = New System.Windows.Forms.Label()
        Me.LAB_Lfree = New System.Windows.Forms.Label()
        Me.TXT_Lfree = New System.Windows.Forms.TextBox()
        Me.LAB_U_Lfree = New System.Windows.Forms.Label()
        Me.LAB_Lfix = New System.Windows.Forms.Label()
        Me.TXT_Lfix = New System.Windows.Forms.TextBox()
        Me.LAB_U_Lfix = New System.Windows.Forms.Label()
        Me.LAB_Angle = New System.Windows.Forms.Label()
        Me.TXT_Angle = New System.Windows.Forms.TextBox()
        Me.LAB_U_Angle = New System.Windows.Forms.Label()
        Me.LAB_S = New System.Windows.Forms.Label()
        Me.TXT_S = New System.Windows.Forms.TextBox()
        Me.LAB_U_S = New System.Windows.Forms.Label()
        Me.LAB_nDIV = New System.Windows.Forms.Label()
        Me.TXT_nDIV = New System.Windows.Forms.TextBox()
        Me.LAB_DL = New System.Windows.Forms.Label()
        Me.TXT_DL = New System.Windows.Forms.TextBox()
        Me.LAB_U_DL = New System.Windows.Forms.Label()
        Me.CHK_IsPermanent = New System.Windows.Forms.CheckBox()
        Me.CHK_ExamineInternal = New System.Windows.Forms.CheckBox()
        Me.CHK_IncludeShear = New System.Windows.Forms.CheckBox()
        Me.GRB_Plate = New System.Windows.Forms.GroupBox()
        Me.CHK_UsePlate = New System.Windows.Forms.CheckBox()
        Me.LAB_Plate = New System.Windows.Forms.Label()
        Me.CBX_Plate = New System.Windows.Forms.ComboBox()
        Me.LAB_AnglePlate = New System.Windows.Forms.Label()
        Me.TXT_AnglePlate = New System.Windows.Forms.TextBox()
        Me.LAB_U_AnglePlate = New System.Windows.Forms.Label()
        Me.CHK_ConnectToFacing = New System.Windows.Forms.CheckBox()
        Me.LAB_Facing = New System.Windows.Forms.Label()
        Me.CBX_Facing = New System.Windows.Forms.ComboBox()
        Me.CHK_UsePercentageLoss = New System.Windows.Forms.CheckBox()
        Me.GRB_Stages = New System.Windows.Forms.GroupBox()
        Me.Col_Stage = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_Active = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Col_UseLoss = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Col_Loss = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Col_UseCustom = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.Col_Custom = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DGR_Stages = New System.Windows.Forms.DataGridView()
        Me.BTNOk = New Elegant.Ui.Button()
        Me.BTNCancel = New Elegant.Ui.Button()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.FormFrameSkinner1 = New Elegant.Ui.FormFrameSkinner()
        Me.GRB_Nail.SuspendLayout()
        Me.GRB_Plate.SuspendLayout()
        Me.GRB_Stages.SuspendLayout()
        CType(Me.DGR_Stages, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LAB_Name
        '
        Me.LAB_Name.Location = New System.Drawing.Point(8, 21)
        Me.LAB_Name.Name = "LAB_Name"
        Me.LAB_Name.Size = New System.Drawing.Size(200, 16)
        Me.LAB_Name.TabIndex = 1
        Me.LAB_Name.AutoSize = False
        Me.LAB_Name.Text = "Name"
        '
        'TXT_Name
        '
        Me.TXT_Name.Location = New System.Drawing.Point(210, 18)
        Me.TXT_Name.Name = "TXT_Name"
        Me.TXT_Name.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Name.TabIndex = 2
        '
        'LAB_Tieback
        '
        Me.LAB_Tieback.Location = New System.Drawing.Point(8, 45)
        Me.LAB_Tieback.Name = "LAB_Tieback"
        Me.LAB_Tieback.Size = New System.Drawing.Size(110, 16)
        Me.LAB_Tieback.TabIndex = 3
        Me.LAB_Tieback.AutoSize = False
        Me.LAB_Tieback.Text = "Nail section"
        '
        'CBX_Tieback
        '
        Me.CBX_Tieback.Location = New System.Drawing.Point(120, 42)
        Me.CBX_Tieback.Name = "CBX_Tieback"
        Me.CBX_Tieback.Size = New System.Drawing.Size(154, 21)
        Me.CBX_Tieback.TabIndex = 4
        Me.CBX_Tieback.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBX_Tieback.FormattingEnabled = True
        '
        'LAB_X
        '
        Me.LAB_X.Location = New System.Drawing.Point(8, 70)
        Me.LAB_X.Name = "LAB_X"
        Me.LAB_X.Size = New System.Drawing.Size(156, 16)
        Me.LAB_X.TabIndex = 5
        Me.LAB_X.AutoSize = False
        Me.LAB_X.Text = "Head X"
        '
        'TXT_X
        '
        Me.TXT_X.Location = New System.Drawing.Point(166, 67)
        Me.TXT_X.Name = "TXT_X"
        Me.TXT_X.Size = New System.Drawing.Size(70, 20)
        Me.TXT_X.TabIndex = 6
        '
        'LAB_U_X
        '
        Me.LAB_U_X.Location = New System.Drawing.Point(240, 70)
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
        Me.LAB_Z.Size = New System.Drawing.Size(156, 16)
        Me.LAB_Z.TabIndex = 8
        Me.LAB_Z.AutoSize = False
        Me.LAB_Z.Text = "Head Z"
        '
        'TXT_Z
        '
        Me.TXT_Z.Location = New System.Drawing.Point(166, 91)
        Me.TXT_Z.Name = "TXT_Z"
        Me.TXT_Z.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Z.TabIndex = 9
        '
        'LAB_U_Z
        '
        Me.LAB_U_Z.Location = New System.Drawing.Point(240, 94)
        Me.LAB_U_Z.Name = "LAB_U_Z"
        Me.LAB_U_Z.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_Z.TabIndex = 10
        Me.LAB_U_Z.AutoSize = False
        Me.LAB_U_Z.Text = "ft"
        '
        'LAB_X2
        '
        Me.LAB_X2.Location = New System.Drawing.Point(8, 118)
        Me.LAB_X2.Name = "LAB_X2"
        Me.LAB_X2.Size = New System.Drawing.Size(156, 16)
        Me.LAB_X2.TabIndex = 11
        Me.LAB_X2.AutoSize = False
        Me.LAB_X2.Text = "End X"
        '
        'TXT_X2
        '
        Me.TXT_X2.Location = New System.Drawing.Point(166, 115)
        Me.TXT_X2.Name = "TXT_X2"
        Me.TXT_X2.Size = New System.Drawing.Size(70, 20)
        Me.TXT_X2.TabIndex = 12
        '
        'LAB_U_X2
        '
        Me.LAB_U_X2.Location = New System.Drawing.Point(240, 118)
        Me.LAB_U_X2.Name = "LAB_U_X2"
        Me.LAB_U_X2.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_X2.TabIndex = 13
        Me.LAB_U_X2.AutoSize = False
        Me.LAB_U_X2.Text = "ft"
        '
        'LAB_Z2
        '
        Me.LAB_Z2.Location = New System.Drawing.Point(8, 142)
        Me.LAB_Z2.Name = "LAB_Z2"
        Me.LAB_Z2.Size = New System.Drawing.Size(156, 16)
        Me.LAB_Z2.TabIndex = 14
        Me.LAB_Z2.AutoSize = False
        Me.LAB_Z2.Text = "End Z"
        '
        'TXT_Z2
        '
        Me.TXT_Z2.Location = New System.Drawing.Point(166, 139)
        Me.TXT_Z2.Name = "TXT_Z2"
        Me.TXT_Z2.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Z2.TabIndex = 15
        '
        'LAB_U_Z2
        '
        Me.LAB_U_Z2.Location = New System.Drawing.Point(240, 142)
        Me.LAB_U_Z2.Name = "LAB_U_Z2"
        Me.LAB_U_Z2.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_Z2.TabIndex = 16
        Me.LAB_U_Z2.AutoSize = False
        Me.LAB_U_Z2.Text = "ft"
        '
        'LAB_Ltotal
        '
        Me.LAB_Ltotal.Location = New System.Drawing.Point(8, 166)
        Me.LAB_Ltotal.Name = "LAB_Ltotal"
        Me.LAB_Ltotal.Size = New System.Drawing.Size(156, 16)
        Me.LAB_Ltotal.TabIndex = 17
        Me.LAB_Ltotal.AutoSize = False
        Me.LAB_Ltotal.Text = "Total length"
        '
        'TXT_Ltotal
        '
        Me.TXT_Ltotal.Location = New System.Drawing.Point(166, 163)
        Me.TXT_Ltotal.Name = "TXT_Ltotal"
        Me.TXT_Ltotal.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Ltotal.TabIndex = 18
        Me.TXT_Ltotal.ReadOnly = True
        '
        'LAB_U_Ltotal
        '
        Me.LAB_U_Ltotal.Location = New System.Drawing.Point(240, 166)
        Me.LAB_U_Ltotal.Name = "LAB_U_Ltotal"
        Me.LAB_U_Ltotal.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_Ltotal.TabIndex = 19
        Me.LAB_U_Ltotal.AutoSize = False
        Me.LAB_U_Ltotal.Text = "ft"
        '
        'LAB_Lfree
        '
        Me.LAB_Lfree.Location = New System.Drawing.Point(8, 190)
        Me.LAB_Lfree.Name = "LAB_Lfree"
        Me.LAB_Lfree.Size = New System.Drawing.Size(156, 16)
        Me.LAB_Lfree.TabIndex = 20
        Me.LAB_Lfree.AutoSize = False
        Me.LAB_Lfree.Text = "Free length"
        '
        'TXT_Lfree
        '
        Me.TXT_Lfree.Location = New System.Drawing.Point(166, 187)
        Me.TXT_Lfree.Name = "TXT_Lfree"
        Me.TXT_Lfree.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Lfree.TabIndex = 21
        '
        'LAB_U_Lfree
        '
        Me.LAB_U_Lfree.Location = New System.Drawing.Point(240, 190)
        Me.LAB_U_Lfree.Name = "LAB_U_Lfree"
        Me.LAB_U_Lfree.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_Lfree.TabIndex = 22
        Me.LAB_U_Lfree.AutoSize = False
        Me.LAB_U_Lfree.Text = "ft"
        '
        'LAB_Lfix
        '
        Me.LAB_Lfix.Location = New System.Drawing.Point(8, 214)
        Me.LAB_Lfix.Name = "LAB_Lfix"
        Me.LAB_Lfix.Size = New System.Drawing.Size(156, 16)
        Me.LAB_Lfix.TabIndex = 23
        Me.LAB_Lfix.AutoSize = False
        Me.LAB_Lfix.Text = "Bond length"
        '
        'TXT_Lfix
        '
        Me.TXT_Lfix.Location = New System.Drawing.Point(166, 211)
        Me.TXT_Lfix.Name = "TXT_Lfix"
        Me.TXT_Lfix.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Lfix.TabIndex = 24
        Me.TXT_Lfix.ReadOnly = True
        '
        'LAB_U_Lfix
        '
        Me.LAB_U_Lfix.Location = New System.Drawing.Point(240, 214)
        Me.LAB_U_Lfix.Name = "LAB_U_Lfix"
        Me.LAB_U_Lfix.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_Lfix.TabIndex = 25
        Me.LAB_U_Lfix.AutoSize = False
        Me.LAB_U_Lfix.Text = "ft"
        '
        'LAB_Angle
        '
        Me.LAB_Angle.Location = New System.Drawing.Point(8, 238)
        Me.LAB_Angle.Name = "LAB_Angle"
        Me.LAB_Angle.Size = New System.Drawing.Size(156, 16)
        Me.LAB_Angle.TabIndex = 26
        Me.LAB_Angle.AutoSize = False
        Me.LAB_Angle.Text = "Angle"
        '
        'TXT_Angle
        '
        Me.TXT_Angle.Location = New System.Drawing.Point(166, 235)
        Me.TXT_Angle.Name = "TXT_Angle"
        Me.TXT_Angle.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Angle.TabIndex = 27
        Me.TXT_Angle.ReadOnly = True
        '
        'LAB_U_Angle
        '
        Me.LAB_U_Angle.Location = New System.Drawing.Point(240, 238)
        Me.LAB_U_Angle.Name = "LAB_U_Angle"
        Me.LAB_U_Angle.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_Angle.TabIndex = 28
        Me.LAB_U_Angle.AutoSize = False
        Me.LAB_U_Angle.Text = "deg"
        '
        'LAB_S
        '
        Me.LAB_S.Location = New System.Drawing.Point(8, 262)
        Me.LAB_S.Name = "LAB_S"
        Me.LAB_S.Size = New System.Drawing.Size(156, 16)
        Me.LAB_S.TabIndex = 29
        Me.LAB_S.AutoSize = False
        Me.LAB_S.Text = "Horizontal spacing"
        '
        'TXT_S
        '
        Me.TXT_S.Location = New System.Drawing.Point(166, 259)
        Me.TXT_S.Name = "TXT_S"
        Me.TXT_S.Size = New System.Drawing.Size(70, 20)
        Me.TXT_S.TabIndex = 30
        '
        'LAB_U_S
        '
        Me.LAB_U_S.Location = New System.Drawing.Point(240, 262)
        Me.LAB_U_S.Name = "LAB_U_S"
        Me.LAB_U_S.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_S.TabIndex = 31
        Me.LAB_U_S.AutoSize = False
        Me.LAB_U_S.Text = "ft"
        '
        'LAB_nDIV
        '
        Me.LAB_nDIV.Location = New System.Drawing.Point(8, 286)
        Me.LAB_nDIV.Name = "LAB_nDIV"
        Me.LAB_nDIV.Size = New System.Drawing.Size(200, 16)
        Me.LAB_nDIV.TabIndex = 32
        Me.LAB_nDIV.AutoSize = False
        Me.LAB_nDIV.Text = "Number of divisions"
        '
        'TXT_nDIV
        '
        Me.TXT_nDIV.Location = New System.Drawing.Point(210, 283)
        Me.TXT_nDIV.Name = "TXT_nDIV"
        Me.TXT_nDIV.Size = New System.Drawing.Size(70, 20)
        Me.TXT_nDIV.TabIndex = 33
        '
        'LAB_DL
        '
        Me.LAB_DL.Location = New System.Drawing.Point(8, 310)
        Me.LAB_DL.Name = "LAB_DL"
        Me.LAB_DL.Size = New System.Drawing.Size(156, 16)
        Me.LAB_DL.TabIndex = 34
        Me.LAB_DL.AutoSize = False
        Me.LAB_DL.Text = "Division length"
        '
        'TXT_DL
        '
        Me.TXT_DL.Location = New System.Drawing.Point(166, 307)
        Me.TXT_DL.Name = "TXT_DL"
        Me.TXT_DL.Size = New System.Drawing.Size(70, 20)
        Me.TXT_DL.TabIndex = 35
        '
        'LAB_U_DL
        '
        Me.LAB_U_DL.Location = New System.Drawing.Point(240, 310)
        Me.LAB_U_DL.Name = "LAB_U_DL"
        Me.LAB_U_DL.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_DL.TabIndex = 36
        Me.LAB_U_DL.AutoSize = False
        Me.LAB_U_DL.Text = "ft"
        '
        'CHK_IsPermanent
        '
        Me.CHK_IsPermanent.Location = New System.Drawing.Point(8, 331)
        Me.CHK_IsPermanent.Name = "CHK_IsPermanent"
        Me.CHK_IsPermanent.Size = New System.Drawing.Size(274, 20)
        Me.CHK_IsPermanent.TabIndex = 37
        Me.CHK_IsPermanent.Text = "Permanent nail"
        Me.CHK_IsPermanent.UseVisualStyleBackColor = True
        '
        'CHK_ExamineInternal
        '
        Me.CHK_ExamineInternal.Location = New System.Drawing.Point(8, 353)
        Me.CHK_ExamineInternal.Name = "CHK_ExamineInternal"
        Me.CHK_ExamineInternal.Size = New System.Drawing.Size(274, 20)
        Me.CHK_ExamineInternal.TabIndex = 38
        Me.CHK_ExamineInternal.Text = "Examine internal stability"
        Me.CHK_ExamineInternal.UseVisualStyleBackColor = True
        '
        'CHK_IncludeShear
        '
        Me.CHK_IncludeShear.Location = New System.Drawing.Point(8, 375)
        Me.CHK_IncludeShear.Name = "CHK_IncludeShear"
        Me.CHK_IncludeShear.Size = New System.Drawing.Size(274, 20)
        Me.CHK_IncludeShear.TabIndex = 39
        Me.CHK_IncludeShear.Text = "Include shear"
        Me.CHK_IncludeShear.UseVisualStyleBackColor = True
        '
        'GRB_Nail
        '
        Me.GRB_Nail.Controls.Add(Me.LAB_Name)
        Me.GRB_Nail.Controls.Add(Me.TXT_Name)
        Me.GRB_Nail.Controls.Add(Me.LAB_Tieback)
        Me.GRB_Nail.Controls.Add(Me.CBX_Tieback)
        Me.GRB_Nail.Controls.Add(Me.LAB_X)
        Me.GRB_Nail.Controls.Add(Me.TXT_X)
        Me.GRB_Nail.Controls.Add(Me.LAB_U_X)
        Me.GRB_Nail.Controls.Add(Me.LAB_Z)
        Me.GRB_Nail.Controls.Add(Me.TXT_Z)
        Me.GRB_Nail.Controls.Add(Me.LAB_U_Z)
        Me.GRB_Nail.Controls.Add(Me.LAB_X2)
        Me.GRB_Nail.Controls.Add(Me.TXT_X2)
        Me.GRB_Nail.Controls.Add(Me.LAB_U_X2)
        Me.GRB_Nail.Controls.Add(Me.LAB_Z2)
        Me.GRB_Nail.Controls.Add(Me.TXT_Z2)
        Me.GRB_Nail.Controls.Add(Me.LAB_U_Z2)
        Me.GRB_Nail.Controls.Add(Me.LAB_Ltotal)
        Me.GRB_Nail.Controls.Add(Me.TXT_Ltotal)
        Me.GRB_Nail.Controls.Add(Me.LAB_U_Ltotal)
        Me.GRB_Nail.Controls.Add(Me.LAB_Lfree)
        Me.GRB_Nail.Controls.Add(Me.TXT_Lfree)
        Me.GRB_Nail.Controls.Add(Me.LAB_U_Lfree)
        Me.GRB_Nail.Controls.Add(Me.LAB_Lfix)
        Me.GRB_Nail.Controls.Add(Me.TXT_Lfix)
        Me.GRB_Nail.Controls.Add(Me.LAB_U_Lfix)
        Me.GRB_Nail.Controls.Add(Me.LAB_Angle)
        Me.GRB_Nail.Controls.Add(Me.TXT_Angle)
        Me.GRB_Nail.Controls.Add(Me.LAB_U_Angle)
        Me.GRB_Nail.Controls.Add(Me.LAB_S)
        Me.GRB_Nail.Controls.Add(Me.TXT_S)
        Me.GRB_Nail.Controls.Add(Me.LAB_U_S)
        Me.GRB_Nail.Controls.Add(Me.LAB_nDIV)
        Me.GRB_Nail.Controls.Add(Me.TXT_nDIV)
        Me.GRB_Nail.Controls.Add(Me.LAB_DL)
        Me.GRB_Nail.Controls.Add(Me.TXT_DL)
        Me.GRB_Nail.Controls.Add(Me.LAB_U_DL)
        Me.GRB_Nail.Controls.Add(Me.CHK_IsPermanent)
        Me.GRB_Nail.Controls.Add(Me.CHK_ExamineInternal)
        Me.GRB_Nail.Controls.Add(Me.CHK_IncludeShear)
        Me.GRB_Nail.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Nail.Location = New System.Drawing.Point(4, 2)
        Me.GRB_Nail.Name = "GRB_Nail"
        Me.GRB_Nail.Size = New System.Drawing.Size(290, 403)
        Me.GRB_Nail.TabIndex = 40
        Me.GRB_Nail.TabStop = False
        Me.GRB_Nail.Text = "Soil nail"
        '
        'CHK_UsePlate
        '
        Me.CHK_UsePlate.Location = New System.Drawing.Point(8, 18)
        Me.CHK_UsePlate.Name = "CHK_UsePlate"
        Me.CHK_UsePlate.Size = New System.Drawing.Size(264, 20)
        Me.CHK_UsePlate.TabIndex = 41
        Me.CHK_UsePlate.Text = "Use bearing plate"
        Me.CHK_UsePlate.UseVisualStyleBackColor = True
        '
        'LAB_Plate
        '
        Me.LAB_Plate.Location = New System.Drawing.Point(8, 43)
        Me.LAB_Plate.Name = "LAB_Plate"
        Me.LAB_Plate.Size = New System.Drawing.Size(110, 16)
        Me.LAB_Plate.TabIndex = 42
        Me.LAB_Plate.AutoSize = False
        Me.LAB_Plate.Text = "Bearing plate"
        '
        'CBX_Plate
        '
        Me.CBX_Plate.Location = New System.Drawing.Point(120, 40)
        Me.CBX_Plate.Name = "CBX_Plate"
        Me.CBX_Plate.Size = New System.Drawing.Size(144, 21)
        Me.CBX_Plate.TabIndex = 43
        Me.CBX_Plate.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBX_Plate.FormattingEnabled = True
        '
        'LAB_AnglePlate
        '
        Me.LAB_AnglePlate.Location = New System.Drawing.Point(8, 68)
        Me.LAB_AnglePlate.Name = "LAB_AnglePlate"
        Me.LAB_AnglePlate.Size = New System.Drawing.Size(146, 16)
        Me.LAB_AnglePlate.TabIndex = 44
        Me.LAB_AnglePlate.AutoSize = False
        Me.LAB_AnglePlate.Text = "Plate angle"
        '
        'TXT_AnglePlate
        '
        Me.TXT_AnglePlate.Location = New System.Drawing.Point(156, 65)
        Me.TXT_AnglePlate.Name = "TXT_AnglePlate"
        Me.TXT_AnglePlate.Size = New System.Drawing.Size(70, 20)
        Me.TXT_AnglePlate.TabIndex = 45
        '
        'LAB_U_AnglePlate
        '
        Me.LAB_U_AnglePlate.Location = New System.Drawing.Point(230, 68)
        Me.LAB_U_AnglePlate.Name = "LAB_U_AnglePlate"
        Me.LAB_U_AnglePlate.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_AnglePlate.TabIndex = 46
        Me.LAB_U_AnglePlate.AutoSize = False
        Me.LAB_U_AnglePlate.Text = "deg"
        '
        'CHK_ConnectToFacing
        '
        Me.CHK_ConnectToFacing.Location = New System.Drawing.Point(8, 89)
        Me.CHK_ConnectToFacing.Name = "CHK_ConnectToFacing"
        Me.CHK_ConnectToFacing.Size = New System.Drawing.Size(264, 20)
        Me.CHK_ConnectToFacing.TabIndex = 47
        Me.CHK_ConnectToFacing.Text = "Connect to facing"
        Me.CHK_ConnectToFacing.UseVisualStyleBackColor = True
        '
        'LAB_Facing
        '
        Me.LAB_Facing.Location = New System.Drawing.Point(8, 114)
        Me.LAB_Facing.Name = "LAB_Facing"
        Me.LAB_Facing.Size = New System.Drawing.Size(110, 16)
        Me.LAB_Facing.TabIndex = 48
        Me.LAB_Facing.AutoSize = False
        Me.LAB_Facing.Text = "Facing"
        '
        'CBX_Facing
        '
        Me.CBX_Facing.Location = New System.Drawing.Point(120, 111)
        Me.CBX_Facing.Name = "CBX_Facing"
        Me.CBX_Facing.Size = New System.Drawing.Size(144, 21)
        Me.CBX_Facing.TabIndex = 49
        Me.CBX_Facing.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBX_Facing.FormattingEnabled = True
        '
        'CHK_UsePercentageLoss
        '
        Me.CHK_UsePercentageLoss.Location = New System.Drawing.Point(8, 136)
        Me.CHK_UsePercentageLoss.Name = "CHK_UsePercentageLoss"
        Me.CHK_UsePercentageLoss.Size = New System.Drawing.Size(264, 20)
        Me.CHK_UsePercentageLoss.TabIndex = 50
        Me.CHK_UsePercentageLoss.Text = "Capacity loss as percentage"
        Me.CHK_UsePercentageLoss.UseVisualStyleBackColor = True
        '
        'GRB_Plate
        '
        Me.GRB_Plate.Controls.Add(Me.CHK_UsePlate)
        Me.GRB_Plate.Controls.Add(Me.LAB_Plate)
        Me.GRB_Plate.Controls.Add(Me.CBX_Plate)
        Me.GRB_Plate.Controls.Add(Me.LAB_AnglePlate)
        Me.GRB_Plate.Controls.Add(Me.TXT_AnglePlate)
        Me.GRB_Plate.Controls.Add(Me.LAB_U_AnglePlate)
        Me.GRB_Plate.Controls.Add(Me.CHK_ConnectToFacing)
        Me.GRB_Plate.Controls.Add(Me.LAB_Facing)
        Me.GRB_Plate.Controls.Add(Me.CBX_Facing)
        Me.GRB_Plate.Controls.Add(Me.CHK_UsePercentageLoss)
        Me.GRB_Plate.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Plate.Location = New System.Drawing.Point(298, 2)
        Me.GRB_Plate.Name = "GRB_Plate"
        Me.GRB_Plate.Size = New System.Drawing.Size(280, 164)
        Me.GRB_Plate.TabIndex = 51
        Me.GRB_Plate.TabStop = False
        Me.GRB_Plate.Text = "Head and facing"
        '
        'Col_Stage
        '
        Me.Col_Stage.HeaderText = "Stage"
        Me.Col_Stage.Name = "Col_Stage"
        Me.Col_Stage.Width = 45
        Me.Col_Stage.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Col_Stage.[ReadOnly] = True
        '
        'Col_Active
        '
        Me.Col_Active.HeaderText = "Active"
        Me.Col_Active.Name = "Col_Active"
        Me.Col_Active.Width = 45
        '
        'Col_UseLoss
        '
        Me.Col_UseLoss.HeaderText = "Capacity loss"
        Me.Col_UseLoss.Name = "Col_UseLoss"
        Me.Col_UseLoss.Width = 55
        '
        'Col_Loss
        '
        Me.Col_Loss.HeaderText = "Loss"
        Me.Col_Loss.Name = "Col_Loss"
        Me.Col_Loss.Width = 60
        Me.Col_Loss.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Col_UseCustom
        '
        Me.Col_UseCustom.HeaderText = "Custom capacity"
        Me.Col_UseCustom.Name = "Col_UseCustom"
        Me.Col_UseCustom.Width = 55
        '
        'Col_Custom
        '
        Me.Col_Custom.HeaderText = "Capacity"
        Me.Col_Custom.Name = "Col_Custom"
        Me.Col_Custom.Width = 70
        Me.Col_Custom.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DGR_Stages
        '
        Me.DGR_Stages.AllowUserToAddRows = False
        Me.DGR_Stages.AllowUserToDeleteRows = False
        Me.DGR_Stages.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGR_Stages.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Col_Stage, Me.Col_Active, Me.Col_UseLoss, Me.Col_Loss, Me.Col_UseCustom, Me.Col_Custom})
        Me.DGR_Stages.Location = New System.Drawing.Point(8, 18)
        Me.DGR_Stages.Name = "DGR_Stages"
        Me.DGR_Stages.Size = New System.Drawing.Size(384, 330)
        Me.DGR_Stages.TabIndex = 52
        '
        'GRB_Stages
        '
        Me.GRB_Stages.Controls.Add(Me.DGR_Stages)
        Me.GRB_Stages.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Stages.Location = New System.Drawing.Point(582, 2)
        Me.GRB_Stages.Name = "GRB_Stages"
        Me.GRB_Stages.Size = New System.Drawing.Size(400, 358)
        Me.GRB_Stages.TabIndex = 53
        Me.GRB_Stages.TabStop = False
        Me.GRB_Stages.Text = "Stages"
        '
        'BTNOk
        '
        Me.BTNOk.Id = "853d59ac-bc4e-44cc-83a9-4c0efe3e724d"
        Me.BTNOk.Location = New System.Drawing.Point(822, 411)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(75, 23)
        Me.BTNOk.TabIndex = 54
        Me.BTNOk.Text = "OK"
        '
        'BTNCancel
        '
        Me.BTNCancel.Id = "b0407987-5057-4d9d-ab72-5d586ce4914b"
        Me.BTNCancel.Location = New System.Drawing.Point(902, 411)
        Me.BTNCancel.Name = "BTNCancel"
        Me.BTNCancel.Size = New System.Drawing.Size(75, 23)
        Me.BTNCancel.TabIndex = 55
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
        'FRM_SoilNail
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(986, 441)
        Me.Controls.Add(Me.BTNCancel)
        Me.Controls.Add(Me.BTNOk)
        Me.Controls.Add(Me.GRB_Stages)
        Me.Controls.Add(Me.GRB_Plate)
        Me.Controls.Add(Me.GRB_Nail)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_SoilNail"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Soil Nail"
        Me.GRB_Nail.ResumeLayout(False)
        Me.GRB_Nail.PerformLayout()
        Me.GRB_Plate.ResumeLayout(False)
        Me.GRB_Plate.PerformLayout()
        Me.GRB_Stages.ResumeLayout(False)
        Me.GRB_Stages.PerformLayout()
        CType(Me.DGR_Stages, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GRB_Nail As System.Windows.Forms.GroupBox
    Friend WithEvents LAB_Name As System.Windows.Forms.Label
    Friend WithEvents TXT_Name As System.Windows.Forms.TextBox
    Friend WithEvents LAB_Tieback As System.Windows.Forms.Label
    Friend WithEvents CBX_Tieback As System.Windows.Forms.ComboBox
    Friend WithEvents LAB_X As System.Windows.Forms.Label
    Friend WithEvents TXT_X As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_X As System.Windows.Forms.Label
    Friend WithEvents LAB_Z As System.Windows.Forms.Label
    Friend WithEvents TXT_Z As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Z As System.Windows.Forms.Label
    Friend WithEvents LAB_X2 As System.Windows.Forms.Label
    Friend WithEvents TXT_X2 As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_X2 As System.Windows.Forms.Label
    Friend WithEvents LAB_Z2 As System.Windows.Forms.Label
    Friend WithEvents TXT_Z2 As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Z2 As System.Windows.Forms.Label
    Friend WithEvents LAB_Ltotal As System.Windows.Forms.Label
    Friend WithEvents TXT_Ltotal As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Ltotal As System.Windows.Forms.Label
    Friend WithEvents LAB_Lfree As System.Windows.Forms.Label
    Friend WithEvents TXT_Lfree As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Lfree As System.Windows.Forms.Label
    Friend WithEvents LAB_Lfix As System.Windows.Forms.Label
    Friend WithEvents TXT_Lfix As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Lfix As System.Windows.Forms.Label
    Friend WithEvents LAB_Angle As System.Windows.Forms.Label
    Friend WithEvents TXT_Angle As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Angle As System.Windows.Forms.Label
    Friend WithEvents LAB_S As System.Windows.Forms.Label
    Friend WithEvents TXT_S As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_S As System.Windows.Forms.Label
    Friend WithEvents LAB_nDIV As System.Windows.Forms.Label
    Friend WithEvents TXT_nDIV As System.Windows.Forms.TextBox
    Friend WithEvents LAB_DL As System.Windows.Forms.Label
    Friend WithEvents TXT_DL As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_DL As System.Windows.Forms.Label
    Friend WithEvents CHK_IsPermanent As System.Windows.Forms.CheckBox
    Friend WithEvents CHK_ExamineInternal As System.Windows.Forms.CheckBox
    Friend WithEvents CHK_IncludeShear As System.Windows.Forms.CheckBox
    Friend WithEvents GRB_Plate As System.Windows.Forms.GroupBox
    Friend WithEvents CHK_UsePlate As System.Windows.Forms.CheckBox
    Friend WithEvents LAB_Plate As System.Windows.Forms.Label
    Friend WithEvents CBX_Plate As System.Windows.Forms.ComboBox
    Friend WithEvents LAB_AnglePlate As System.Windows.Forms.Label
    Friend WithEvents TXT_AnglePlate As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_AnglePlate As System.Windows.Forms.Label
    Friend WithEvents CHK_ConnectToFacing As System.Windows.Forms.CheckBox
    Friend WithEvents LAB_Facing As System.Windows.Forms.Label
    Friend WithEvents CBX_Facing As System.Windows.Forms.ComboBox
    Friend WithEvents CHK_UsePercentageLoss As System.Windows.Forms.CheckBox
    Friend WithEvents GRB_Stages As System.Windows.Forms.GroupBox
    Friend WithEvents Col_Stage As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_Active As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Col_UseLoss As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Col_Loss As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Col_UseCustom As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents Col_Custom As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents DGR_Stages As System.Windows.Forms.DataGridView
    Friend WithEvents BTNOk As Elegant.Ui.Button
    Friend WithEvents BTNCancel As Elegant.Ui.Button
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents FormFrameSkinner1 As Elegant.Ui.FormFrameSkinner
End Class
