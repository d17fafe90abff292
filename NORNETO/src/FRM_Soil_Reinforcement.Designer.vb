<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_Soil_Reinforcement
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
        Me.GRB_Reinf = New System.Windows.Forms.GroupBox()
        Me.LAB_Name = New System.Windows.Forms.Label()
        Me.TXT_Name = New System.Windows.Forms.TextBox()
        Me.LAB_Type = New System.Windows.Forms.Label()
        Me.CBX_Type = New System.Windows.Forms.ComboBox()
        Me.LAB_Product = New System.Windows.Forms.Label()
        Me.CBX_Product = New System.Windows.Forms.ComboBox()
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
        Me.GRB_Bond = New System.Windows.Forms.GroupBox()
        Me.LAB_A = New System.Windows.Forms.Label()
        Me.TXT_A = New System.Windows.Forms.TextBox()
        Me.LAB_C = New System.Windows.Forms.Label()
        Me.TXT_C = New System.Windows.Forms.TextBox()
        Me.CHK_IncludeCohesion = New System.Windows.Forms.CheckBox()
        Me.LAB_AdhesionF = New System.Windows.Forms.Label()
        Me.TXT_AdhesionF = New System.Windows.Forms.TextBox()
        Me.LAB_b_Geo = New System.Windows.Forms.Label()
        Me.TXT_b_Geo = New System.Windows.Forms.TextBox()
        Me.LAB_U_b_Geo = New System.Windows.Forms.Label()
        Me.CHK_IsContinuous = New System.Windows.Forms.CheckBox()
        Me.CHK_IsPermanent = New System.Windows.Forms.CheckBox()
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
        Me.GRB_Reinf.SuspendLayout()
        Me.GRB_Bond.SuspendLayout()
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
        'LAB_Type
        '
        Me.LAB_Type.Location = New System.Drawing.Point(8, 45)
        Me.LAB_Type.Name = "LAB_Type"
        Me.LAB_Type.Size = New System.Drawing.Size(110, 16)
        Me.LAB_Type.TabIndex = 3
        Me.LAB_Type.AutoSize = False
        Me.LAB_Type.Text = "Reinforcement type"
        '
        'CBX_Type
        '
        Me.CBX_Type.Location = New System.Drawing.Point(120, 42)
        Me.CBX_Type.Name = "CBX_Type"
        Me.CBX_Type.Size = New System.Drawing.Size(154, 21)
        Me.CBX_Type.TabIndex = 4
        Me.CBX_Type.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBX_Type.FormattingEnabled = True
        '
        'LAB_Product
        '
        Me.LAB_Product.Location = New System.Drawing.Point(8, 70)
        Me.LAB_Product.Name = "LAB_Product"
        Me.LAB_Product.Size = New System.Drawing.Size(110, 16)
        Me.LAB_Product.TabIndex = 5
        Me.LAB_Product.AutoSize = False
        Me.LAB_Product.Text = "Section"
        '
        'CBX_Product
        '
        Me.CBX_Product.Location = New System.Drawing.Point(120, 67)
        Me.CBX_Product.Name = "CBX_Product"
        Me.CBX_Product.Size = New System.Drawing.Size(154, 21)
        Me.CBX_Product.TabIndex = 6
        Me.CBX_Product.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBX_Product.FormattingEnabled = True
        '
        'LAB_X
        '
        Me.LAB_X.Location = New System.Drawing.Point(8, 95)
        Me.LAB_X.Name = "LAB_X"
        Me.LAB_X.Size = New System.Drawing.Size(156, 16)
        Me.LAB_X.TabIndex = 7
        Me.LAB_X.AutoSize = False
        Me.LAB_X.Text = "Head X"
        '
        'TXT_X
        '
        Me.TXT_X.Location = New System.Drawing.Point(166, 92)
        Me.TXT_X.Name = "TXT_X"
        Me.TXT_X.Size = New System.Drawing.Size(70, 20)
        Me.TXT_X.TabIndex = 8
        '
        'LAB_U_X
        '
        Me.LAB_U_X.Location = New System.Drawing.Point(240, 95)
        Me.LAB_U_X.Name = "LAB_U_X"
        Me.LAB_U_X.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_X.TabIndex = 9
        Me.LAB_U_X.AutoSize = False
        Me.LAB_U_X.Text = "ft"
        '
        'LAB_Z
        '
        Me.LAB_Z.Location = New System.Drawing.Point(8, 119)
        Me.LAB_Z.Name = "LAB_Z"
        Me.LAB_Z.Size = New System.Drawing.Size(156, 16)
        Me.LAB_Z.TabIndex = 10
        Me.LAB_Z.AutoSize = False
        Me.LAB_Z.Text = "Head Z"
        '
        'TXT_Z
        '
        Me.TXT_Z.Location = New System.Drawing.Point(166, 116)
        Me.TXT_Z.Name = "TXT_Z"
        Me.TXT_Z.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Z.TabIndex = 11
        '
        'LAB_U_Z
        '
        Me.LAB_U_Z.Location = New System.Drawing.Point(240, 119)
        Me.LAB_U_Z.Name = "LAB_U_Z"
        Me.LAB_U_Z.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_Z.TabIndex = 12
        Me.LAB_U_Z.AutoSize = False
        Me.LAB_U_Z.Text = "ft"
        '
        'LAB_X2
        '
        Me.LAB_X2.Location = New System.Drawing.Point(8, 143)
        Me.LAB_X2.Name = "LAB_X2"
        Me.LAB_X2.Size = New System.Drawing.Size(156, 16)
        Me.LAB_X2.TabIndex = 13
        Me.LAB_X2.AutoSize = False
        Me.LAB_X2.Text = "End X"
        '
        'TXT_X2
        '
        Me.TXT_X2.Location = New System.Drawing.Point(166, 140)
        Me.TXT_X2.Name = "TXT_X2"
        Me.TXT_X2.Size = New System.Drawing.Size(70, 20)
        Me.TXT_X2.TabIndex = 14
        '
        'LAB_U_X2
        '
        Me.LAB_U_X2.Location = New System.Drawing.Point(240, 143)
        Me.LAB_U_X2.Name = "LAB_U_X2"
        Me.LAB_U_X2.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_X2.TabIndex = 15
        Me.LAB_U_X2.AutoSize = False
        Me.LAB_U_X2.Text = "ft"
        '
        'LAB_Z2
        '
        Me.LAB_Z2.Location = New System.Drawing.Point(8, 167)
        Me.LAB_Z2.Name = "LAB_Z2"
        Me.LAB_Z2.Size = New System.Drawing.Size(156, 16)
        Me.LAB_Z2.TabIndex = 16
        Me.LAB_Z2.AutoSize = False
        Me.LAB_Z2.Text = "End Z"
        '
        'TXT_Z2
        '
        Me.TXT_Z2.Location = New System.Drawing.Point(166, 164)
        Me.TXT_Z2.Name = "TXT_Z2"
        Me.TXT_Z2.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Z2.TabIndex = 17
        '
        'LAB_U_Z2
        '
        Me.LAB_U_Z2.Location = New System.Drawing.Point(240, 167)
        Me.LAB_U_Z2.Name = "LAB_U_Z2"
        Me.LAB_U_Z2.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_Z2.TabIndex = 18
        Me.LAB_U_Z2.AutoSize = False
        Me.LAB_U_Z2.Text = "ft"
        '
        'LAB_Lfix
        '
        Me.LAB_Lfix.Location = New System.Drawing.Point(8, 191)
        Me.LAB_Lfix.Name = "LAB_Lfix"
        Me.LAB_Lfix.Size = New System.Drawing.Size(156, 16)
        Me.LAB_Lfix.TabIndex = 19
        Me.LAB_Lfix.AutoSize = False
        Me.LAB_Lfix.Text = "Length"
        '
        'TXT_Lfix
        '
        Me.TXT_Lfix.Location = New System.Drawing.Point(166, 188)
        Me.TXT_Lfix.Name = "TXT_Lfix"
        Me.TXT_Lfix.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Lfix.TabIndex = 20
        Me.TXT_Lfix.ReadOnly = True
        '
        'LAB_U_Lfix
        '
        Me.LAB_U_Lfix.Location = New System.Drawing.Point(240, 191)
        Me.LAB_U_Lfix.Name = "LAB_U_Lfix"
        Me.LAB_U_Lfix.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_Lfix.TabIndex = 21
        Me.LAB_U_Lfix.AutoSize = False
        Me.LAB_U_Lfix.Text = "ft"
        '
        'LAB_Angle
        '
        Me.LAB_Angle.Location = New System.Drawing.Point(8, 215)
        Me.LAB_Angle.Name = "LAB_Angle"
        Me.LAB_Angle.Size = New System.Drawing.Size(156, 16)
        Me.LAB_Angle.TabIndex = 22
        Me.LAB_Angle.AutoSize = False
        Me.LAB_Angle.Text = "Angle"
        '
        'TXT_Angle
        '
        Me.TXT_Angle.Location = New System.Drawing.Point(166, 212)
        Me.TXT_Angle.Name = "TXT_Angle"
        Me.TXT_Angle.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Angle.TabIndex = 23
        Me.TXT_Angle.ReadOnly = True
        '
        'LAB_U_Angle
        '
        Me.LAB_U_Angle.Location = New System.Drawing.Point(240, 215)
        Me.LAB_U_Angle.Name = "LAB_U_Angle"
        Me.LAB_U_Angle.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_Angle.TabIndex = 24
        Me.LAB_U_Angle.AutoSize = False
        Me.LAB_U_Angle.Text = "deg"
        '
        'LAB_S
        '
        Me.LAB_S.Location = New System.Drawing.Point(8, 239)
        Me.LAB_S.Name = "LAB_S"
        Me.LAB_S.Size = New System.Drawing.Size(156, 16)
        Me.LAB_S.TabIndex = 25
        Me.LAB_S.AutoSize = False
        Me.LAB_S.Text = "Horizontal spacing"
        '
        'TXT_S
        '
        Me.TXT_S.Location = New System.Drawing.Point(166, 236)
        Me.TXT_S.Name = "TXT_S"
        Me.TXT_S.Size = New System.Drawing.Size(70, 20)
        Me.TXT_S.TabIndex = 26
        '
        'LAB_U_S
        '
        Me.LAB_U_S.Location = New System.Drawing.Point(240, 239)
        Me.LAB_U_S.Name = "LAB_U_S"
        Me.LAB_U_S.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_S.TabIndex = 27
        Me.LAB_U_S.AutoSize = False
        Me.LAB_U_S.Text = "ft"
        '
        'LAB_nDIV
        '
        Me.LAB_nDIV.Location = New System.Drawing.Point(8, 263)
        Me.LAB_nDIV.Name = "LAB_nDIV"
        Me.LAB_nDIV.Size = New System.Drawing.Size(200, 16)
        Me.LAB_nDIV.TabIndex = 28
        Me.LAB_nDIV.AutoSize = False
        Me.LAB_nDIV.Text = "Number of divisions"
        '
        'TXT_nDIV
        '
        Me.TXT_nDIV.Location = New System.Drawing.Point(210, 260)
        Me.TXT_nDIV.Name = "TXT_nDIV"
        Me.TXT_nDIV.Size = New System.Drawing.Size(70, 20)
        Me.TXT_nDIV.TabIndex = 29
        '
        'LAB_DL
        '
        Me.LAB_DL.Location = New System.Drawing.Point(8, 287)
        Me.LAB_DL.Name = "LAB_DL"
        Me.LAB_DL.Size = New System.Drawing.Size(156, 16)
        Me.LAB_DL.TabIndex = 30
        Me.LAB_DL.AutoSize = False
        Me.LAB_DL.Text = "Division length"
        '
        'TXT_DL
        '
        Me.TXT_DL.Location = New System.Drawing.Point(166, 284)
        Me.TXT_DL.Name = "TXT_DL"
        Me.TXT_DL.Size = New System.Drawing.Size(70, 20)
        Me.TXT_DL.TabIndex = 31
        '
        'LAB_U_DL
        '
        Me.LAB_U_DL.Location = New System.Drawing.Point(240, 287)
        Me.LAB_U_DL.Name = "LAB_U_DL"
        Me.LAB_U_DL.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_DL.TabIndex = 32
        Me.LAB_U_DL.AutoSize = False
        Me.LAB_U_DL.Text = "ft"
        '
        'GRB_Reinf
        '
        Me.GRB_Reinf.Controls.Add(Me.LAB_Name)
        Me.GRB_Reinf.Controls.Add(Me.TXT_Name)
        Me.GRB_Reinf.Controls.Add(Me.LAB_Type)
        Me.GRB_Reinf.Controls.Add(Me.CBX_Type)
        Me.GRB_Reinf.Controls.Add(Me.LAB_Product)
        Me.GRB_Reinf.Controls.Add(Me.CBX_Product)
        Me.GRB_Reinf.Controls.Add(Me.LAB_X)
        Me.GRB_Reinf.Controls.Add(Me.TXT_X)
        Me.GRB_Reinf.Controls.Add(Me.LAB_U_X)
        Me.GRB_Reinf.Controls.Add(Me.LAB_Z)
        Me.GRB_Reinf.Controls.Add(Me.TXT_Z)
        Me.GRB_Reinf.Controls.Add(Me.LAB_U_Z)
        Me.GRB_Reinf.Controls.Add(Me.LAB_X2)
        Me.GRB_Reinf.Controls.Add(Me.TXT_X2)
        Me.GRB_Reinf.Controls.Add(Me.LAB_U_X2)
        Me.GRB_Reinf.Controls.Add(Me.LAB_Z2)
        Me.GRB_Reinf.Controls.Add(Me.TXT_Z2)
        Me.GRB_Reinf.Controls.Add(Me.LAB_U_Z2)
        Me.GRB_Reinf.Controls.Add(Me.LAB_Lfix)
        Me.GRB_Reinf.Controls.Add(Me.TXT_Lfix)
        Me.GRB_Reinf.Controls.Add(Me.LAB_U_Lfix)
        Me.GRB_Reinf.Controls.Add(Me.LAB_Angle)
        Me.GRB_Reinf.Controls.Add(Me.TXT_Angle)
        Me.GRB_Reinf.Controls.Add(Me.LAB_U_Angle)
        Me.GRB_Reinf.Controls.Add(Me.LAB_S)
        Me.GRB_Reinf.Controls.Add(Me.TXT_S)
        Me.GRB_Reinf.Controls.Add(Me.LAB_U_S)
        Me.GRB_Reinf.Controls.Add(Me.LAB_nDIV)
        Me.GRB_Reinf.Controls.Add(Me.TXT_nDIV)
        Me.GRB_Reinf.Controls.Add(Me.LAB_DL)
        Me.GRB_Reinf.Controls.Add(Me.TXT_DL)
        Me.GRB_Reinf.Controls.Add(Me.LAB_U_DL)
        Me.GRB_Reinf.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Reinf.Location = New System.Drawing.Point(4, 2)
        Me.GRB_Reinf.Name = "GRB_Reinf"
        Me.GRB_Reinf.Size = New System.Drawing.Size(290, 314)
        Me.GRB_Reinf.TabIndex = 33
        Me.GRB_Reinf.TabStop = False
        Me.GRB_Reinf.Text = "Soil reinforcement"
        '
        'LAB_A
        '
        Me.LAB_A.Location = New System.Drawing.Point(8, 21)
        Me.LAB_A.Name = "LAB_A"
        Me.LAB_A.Size = New System.Drawing.Size(190, 16)
        Me.LAB_A.TabIndex = 34
        Me.LAB_A.AutoSize = False
        Me.LAB_A.Text = "Friction coefficient A"
        '
        'TXT_A
        '
        Me.TXT_A.Location = New System.Drawing.Point(200, 18)
        Me.TXT_A.Name = "TXT_A"
        Me.TXT_A.Size = New System.Drawing.Size(70, 20)
        Me.TXT_A.TabIndex = 35
        '
        'LAB_C
        '
        Me.LAB_C.Location = New System.Drawing.Point(8, 45)
        Me.LAB_C.Name = "LAB_C"
        Me.LAB_C.Size = New System.Drawing.Size(190, 16)
        Me.LAB_C.TabIndex = 36
        Me.LAB_C.AutoSize = False
        Me.LAB_C.Text = "Interaction factor C"
        '
        'TXT_C
        '
        Me.TXT_C.Location = New System.Drawing.Point(200, 42)
        Me.TXT_C.Name = "TXT_C"
        Me.TXT_C.Size = New System.Drawing.Size(70, 20)
        Me.TXT_C.TabIndex = 37
        '
        'CHK_IncludeCohesion
        '
        Me.CHK_IncludeCohesion.Location = New System.Drawing.Point(8, 66)
        Me.CHK_IncludeCohesion.Name = "CHK_IncludeCohesion"
        Me.CHK_IncludeCohesion.Size = New System.Drawing.Size(264, 20)
        Me.CHK_IncludeCohesion.TabIndex = 38
        Me.CHK_IncludeCohesion.Text = "Include cohesion in bond"
        Me.CHK_IncludeCohesion.UseVisualStyleBackColor = True
        '
        'LAB_AdhesionF
        '
        Me.LAB_AdhesionF.Location = New System.Drawing.Point(8, 91)
        Me.LAB_AdhesionF.Name = "LAB_AdhesionF"
        Me.LAB_AdhesionF.Size = New System.Drawing.Size(190, 16)
        Me.LAB_AdhesionF.TabIndex = 39
        Me.LAB_AdhesionF.AutoSize = False
        Me.LAB_AdhesionF.Text = "Adhesion factor"
        '
        'TXT_AdhesionF
        '
        Me.TXT_AdhesionF.Location = New System.Drawing.Point(200, 88)
        Me.TXT_AdhesionF.Name = "TXT_AdhesionF"
        Me.TXT_AdhesionF.Size = New System.Drawing.Size(70, 20)
        Me.TXT_AdhesionF.TabIndex = 40
        '
        'LAB_b_Geo
        '
        Me.LAB_b_Geo.Location = New System.Drawing.Point(8, 115)
        Me.LAB_b_Geo.Name = "LAB_b_Geo"
        Me.LAB_b_Geo.Size = New System.Drawing.Size(146, 16)
        Me.LAB_b_Geo.TabIndex = 41
        Me.LAB_b_Geo.AutoSize = False
        Me.LAB_b_Geo.Text = "Influence width"
        '
        'TXT_b_Geo
        '
        Me.TXT_b_Geo.Location = New System.Drawing.Point(156, 112)
        Me.TXT_b_Geo.Name = "TXT_b_Geo"
        Me.TXT_b_Geo.Size = New System.Drawing.Size(70, 20)
        Me.TXT_b_Geo.TabIndex = 42
        '
        'LAB_U_b_Geo
        '
        Me.LAB_U_b_Geo.Location = New System.Drawing.Point(230, 115)
        Me.LAB_U_b_Geo.Name = "LAB_U_b_Geo"
        Me.LAB_U_b_Geo.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_b_Geo.TabIndex = 43
        Me.LAB_U_b_Geo.AutoSize = False
        Me.LAB_U_b_Geo.Text = "ft"
        '
        'CHK_IsContinuous
        '
        Me.CHK_IsContinuous.Location = New System.Drawing.Point(8, 136)
        Me.CHK_IsContinuous.Name = "CHK_IsContinuous"
        Me.CHK_IsContinuous.Size = New System.Drawing.Size(264, 20)
        Me.CHK_IsContinuous.TabIndex = 44
        Me.CHK_IsContinuous.Text = "Continuous reinforcement"
        Me.CHK_IsContinuous.UseVisualStyleBackColor = True
        '
        'CHK_IsPermanent
        '
        Me.CHK_IsPermanent.Location = New System.Drawing.Point(8, 158)
        Me.CHK_IsPermanent.Name = "CHK_IsPermanent"
        Me.CHK_IsPermanent.Size = New System.Drawing.Size(264, 20)
        Me.CHK_IsPermanent.TabIndex = 45
        Me.CHK_IsPermanent.Text = "Permanent reinforcement"
        Me.CHK_IsPermanent.UseVisualStyleBackColor = True
        '
        'CHK_UsePercentageLoss
        '
        Me.CHK_UsePercentageLoss.Location = New System.Drawing.Point(8, 180)
        Me.CHK_UsePercentageLoss.Name = "CHK_UsePercentageLoss"
        Me.CHK_UsePercentageLoss.Size = New System.Drawing.Size(264, 20)
        Me.CHK_UsePercentageLoss.TabIndex = 46
        Me.CHK_UsePercentageLoss.Text = "Capacity loss as percentage"
        Me.CHK_UsePercentageLoss.UseVisualStyleBackColor = True
        '
        'GRB_Bond
        '
        Me.GRB_Bond.Controls.Add(Me.LAB_A)
        Me.GRB_Bond.Controls.Add(Me.TXT_A)
        Me.GRB_Bond.Controls.Add(Me.LAB_C)
        Me.GRB_Bond.Controls.Add(Me.TXT_C)
        Me.GRB_Bond.Controls.Add(Me.CHK_IncludeCohesion)
        Me.GRB_Bond.Controls.Add(Me.LAB_AdhesionF)
        Me.GRB_Bond.Controls.Add(Me.TXT_AdhesionF)
        Me.GRB_Bond.Controls.Add(Me.LAB_b_Geo)
        Me.GRB_Bond.Controls.Add(Me.TXT_b_Geo)
        Me.GRB_Bond.Controls.Add(Me.LAB_U_b_Geo)
        Me.GRB_Bond.Controls.Add(Me.CHK_IsContinuous)
        Me.GRB_Bond.Controls.Add(Me.CHK_IsPermanent)
        Me.GRB_Bond.Controls.Add(Me.CHK_UsePercentageLoss)
        Me.GRB_Bond.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Bond.Location = New System.Drawing.Point(298, 2)
        Me.GRB_Bond.Name = "GRB_Bond"
        Me.GRB_Bond.Size = New System.Drawing.Size(280, 208)
        Me.GRB_Bond.TabIndex = 47
        Me.GRB_Bond.TabStop = False
        Me.GRB_Bond.Text = "Interaction"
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
        Me.DGR_Stages.Size = New System.Drawing.Size(384, 260)
        Me.DGR_Stages.TabIndex = 48
        '
        'GRB_Stages
        '
        Me.GRB_Stages.Controls.Add(Me.DGR_Stages)
        Me.GRB_Stages.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Stages.Location = New System.Drawing.Point(582, 2)
        Me.GRB_Stages.Name = "GRB_Stages"
        Me.GRB_Stages.Size = New System.Drawing.Size(400, 288)
        Me.GRB_Stages.TabIndex = 49
        Me.GRB_Stages.TabStop = False
        Me.GRB_Stages.Text = "Stages"
        '
        'BTNOk
        '
        Me.BTNOk.Id = "37c666da-c536-4b69-8075-498e652eaa7c"
        Me.BTNOk.Location = New System.Drawing.Point(822, 322)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(75, 23)
        Me.BTNOk.TabIndex = 50
        Me.BTNOk.Text = "OK"
        '
        'BTNCancel
        '
        Me.BTNCancel.Id = "485e185a-17b9-4c6e-92d1-30da8eb43a7e"
        Me.BTNCancel.Location = New System.Drawing.Point(902, 322)
        Me.BTNCancel.Name = "BTNCancel"
        Me.BTNCancel.Size = New System.Drawing.Size(75, 23)
        Me.BTNCancel.TabIndex = 51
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
        'FRM_Soil_Reinforcement
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(986, 352)
        Me.Controls.Add(Me.BTNCancel)
        Me.Controls.Add(Me.BTNOk)
        Me.Controls.Add(Me.GRB_Stages)
        Me.Controls.Add(Me.GRB_Bond)
        Me.Controls.Add(Me.GRB_Reinf)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_Soil_Reinforcement"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Soil Reinforcement"
        Me.GRB_Reinf.ResumeLayout(False)
        Me.GRB_Reinf.PerformLayout()
        Me.GRB_Bond.ResumeLayout(False)
        Me.GRB_Bond.PerformLayout()
        Me.GRB_Stages.ResumeLayout(False)
        Me.GRB_Stages.PerformLayout()
        CType(Me.DGR_Stages, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GRB_Reinf As System.Windows.Forms.GroupBox
    Friend WithEvents LAB_Name As System.Windows.Forms.Label
    Friend WithEvents TXT_Name As System.Windows.Forms.TextBox
    Friend WithEvents LAB_Type As System.Windows.Forms.Label
    Friend WithEvents CBX_Type As System.Windows.Forms.ComboBox
    Friend WithEvents LAB_Product As System.Windows.Forms.Label
    Friend WithEvents CBX_Product As System.Windows.Forms.ComboBox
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
    Friend WithEvents GRB_Bond As System.Windows.Forms.GroupBox
    Friend WithEvents LAB_A As System.Windows.Forms.Label
    Friend WithEvents TXT_A As System.Windows.Forms.TextBox
    Friend WithEvents LAB_C As System.Windows.Forms.Label
    Friend WithEvents TXT_C As System.Windows.Forms.TextBox
    Friend WithEvents CHK_IncludeCohesion As System.Windows.Forms.CheckBox
    Friend WithEvents LAB_AdhesionF As System.Windows.Forms.Label
    Friend WithEvents TXT_AdhesionF As System.Windows.Forms.TextBox
    Friend WithEvents LAB_b_Geo As System.Windows.Forms.Label
    Friend WithEvents TXT_b_Geo As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_b_Geo As System.Windows.Forms.Label
    Friend WithEvents CHK_IsContinuous As System.Windows.Forms.CheckBox
    Friend WithEvents CHK_IsPermanent As System.Windows.Forms.CheckBox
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
