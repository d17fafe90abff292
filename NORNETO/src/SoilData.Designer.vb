<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SoilData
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
        Me.GRB_Soils = New System.Windows.Forms.GroupBox()
        Me.LST_Soils = New System.Windows.Forms.ListBox()
        Me.BTN_Add = New System.Windows.Forms.Button()
        Me.GRB_General = New System.Windows.Forms.GroupBox()
        Me.LAB_Name = New System.Windows.Forms.Label()
        Me.TXT_Name = New System.Windows.Forms.TextBox()
        Me.LAB_Description = New System.Windows.Forms.Label()
        Me.TXT_Description = New System.Windows.Forms.TextBox()
        Me.PNL_Type = New System.Windows.Forms.Panel()
        Me.RB_Sand = New System.Windows.Forms.RadioButton()
        Me.RB_Clay = New System.Windows.Forms.RadioButton()
        Me.RB_Silt = New System.Windows.Forms.RadioButton()
        Me.RB_Rock = New System.Windows.Forms.RadioButton()
        Me.LAB_Type = New System.Windows.Forms.Label()
        Me.PNL_Drainage = New System.Windows.Forms.Panel()
        Me.RB_Drained = New System.Windows.Forms.RadioButton()
        Me.RB_Undrained = New System.Windows.Forms.RadioButton()
        Me.LAB_Drainage = New System.Windows.Forms.Label()
        Me.GRB_Strength = New System.Windows.Forms.GroupBox()
        Me.LAB_gt = New System.Windows.Forms.Label()
        Me.TXT_gt = New System.Windows.Forms.TextBox()
        Me.LAB_U_gt = New System.Windows.Forms.Label()
        Me.LAB_gd = New System.Windows.Forms.Label()
        Me.TXT_gd = New System.Windows.Forms.TextBox()
        Me.LAB_U_gd = New System.Windows.Forms.Label()
        Me.LAB_FR = New System.Windows.Forms.Label()
        Me.TXT_FR = New System.Windows.Forms.TextBox()
        Me.LAB_U_FR = New System.Windows.Forms.Label()
        Me.LAB_c = New System.Windows.Forms.Label()
        Me.TXT_c = New System.Windows.Forms.TextBox()
        Me.LAB_U_c = New System.Windows.Forms.Label()
        Me.LAB_Su = New System.Windows.Forms.Label()
        Me.TXT_Su = New System.Windows.Forms.TextBox()
        Me.LAB_U_Su = New System.Windows.Forms.Label()
        Me.LAB_FRcv = New System.Windows.Forms.Label()
        Me.TXT_FRcv = New System.Windows.Forms.TextBox()
        Me.LAB_U_FRcv = New System.Windows.Forms.Label()
        Me.LAB_FRpeak = New System.Windows.Forms.Label()
        Me.TXT_FRpeak = New System.Windows.Forms.TextBox()
        Me.LAB_U_FRpeak = New System.Windows.Forms.Label()
        Me.GRB_Stiffness = New System.Windows.Forms.GroupBox()
        Me.LAB_E = New System.Windows.Forms.Label()
        Me.TXT_E = New System.Windows.Forms.TextBox()
        Me.LAB_U_E = New System.Windows.Forms.Label()
        Me.LAB_Eur = New System.Windows.Forms.Label()
        Me.TXT_Eur = New System.Windows.Forms.TextBox()
        Me.LAB_U_Eur = New System.Windows.Forms.Label()
        Me.LAB_v = New System.Windows.Forms.Label()
        Me.TXT_v = New System.Windows.Forms.TextBox()
        Me.LAB_Kx = New System.Windows.Forms.Label()
        Me.TXT_Kx = New System.Windows.Forms.TextBox()
        Me.LAB_U_Kx = New System.Windows.Forms.Label()
        Me.LAB_Kz = New System.Windows.Forms.Label()
        Me.TXT_Kz = New System.Windows.Forms.TextBox()
        Me.LAB_U_Kz = New System.Windows.Forms.Label()
        Me.GRB_Coefficients = New System.Windows.Forms.GroupBox()
        Me.LAB_KaP = New System.Windows.Forms.Label()
        Me.TXT_KaP = New System.Windows.Forms.TextBox()
        Me.LAB_KaCV = New System.Windows.Forms.Label()
        Me.TXT_KaCV = New System.Windows.Forms.TextBox()
        Me.LAB_KpP = New System.Windows.Forms.Label()
        Me.TXT_KpP = New System.Windows.Forms.TextBox()
        Me.LAB_KpCV = New System.Windows.Forms.Label()
        Me.TXT_KpCV = New System.Windows.Forms.TextBox()
        Me.LAB_KoNC = New System.Windows.Forms.Label()
        Me.TXT_KoNC = New System.Windows.Forms.TextBox()
        Me.LAB_nOCR = New System.Windows.Forms.Label()
        Me.TXT_nOCR = New System.Windows.Forms.TextBox()
        Me.BTNOk = New System.Windows.Forms.Button()
        Me.BTNCancel = New System.Windows.Forms.Button()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.GRB_Soils.SuspendLayout()
        Me.GRB_General.SuspendLayout()
        Me.PNL_Type.SuspendLayout()
        Me.PNL_Drainage.SuspendLayout()
        Me.GRB_Strength.SuspendLayout()
        Me.GRB_Stiffness.SuspendLayout()
        Me.GRB_Coefficients.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'GRB_Soils
        '
        Me.GRB_Soils.Controls.Add(Me.LST_Soils)
        Me.GRB_Soils.Controls.Add(Me.BTN_Add)
        Me.GRB_Soils.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Soils.Location = New System.Drawing.Point(4, 2)
        Me.GRB_Soils.Name = "GRB_Soils"
        Me.GRB_Soils.Size = New System.Drawing.Size(150, 456)
        Me.GRB_Soils.TabIndex = 0
        Me.GRB_Soils.TabStop = False
        Me.GRB_Soils.Text = "Soil types"
        '
        'LST_Soils
        '
        Me.LST_Soils.Location = New System.Drawing.Point(4, 16)
        Me.LST_Soils.Name = "LST_Soils"
        Me.LST_Soils.Size = New System.Drawing.Size(142, 400)
        Me.LST_Soils.TabIndex = 1
        Me.LST_Soils.FormattingEnabled = True
        Me.LST_Soils.HorizontalScrollbar = True
        '
        'BTN_Add
        '
        Me.BTN_Add.Location = New System.Drawing.Point(4, 420)
        Me.BTN_Add.Name = "BTN_Add"
        Me.BTN_Add.Size = New System.Drawing.Size(142, 28)
        Me.BTN_Add.TabIndex = 2
        Me.BTN_Add.UseVisualStyleBackColor = False
        Me.BTN_Add.Text = "Add soil type"
        '
        'GRB_General
        '
        Me.GRB_General.Controls.Add(Me.LAB_Name)
        Me.GRB_General.Controls.Add(Me.TXT_Name)
        Me.GRB_General.Controls.Add(Me.LAB_Description)
        Me.GRB_General.Controls.Add(Me.TXT_Description)
        Me.GRB_General.Controls.Add(Me.PNL_Type)
        Me.GRB_General.Controls.Add(Me.PNL_Drainage)
        Me.GRB_General.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_General.Location = New System.Drawing.Point(160, 2)
        Me.GRB_General.Name = "GRB_General"
        Me.GRB_General.Size = New System.Drawing.Size(300, 182)
        Me.GRB_General.TabIndex = 3
        Me.GRB_General.TabStop = False
        Me.GRB_General.Text = "General"
        '
        'LAB_Name
        '
        Me.LAB_Name.Location = New System.Drawing.Point(8, 20)
        Me.LAB_Name.Name = "LAB_Name"
        Me.LAB_Name.Size = New System.Drawing.Size(80, 16)
        Me.LAB_Name.TabIndex = 4
        Me.LAB_Name.AutoSize = False
        Me.LAB_Name.Text = "Name"
        '
        'TXT_Name
        '
        Me.TXT_Name.Location = New System.Drawing.Point(90, 17)
        Me.TXT_Name.Name = "TXT_Name"
        Me.TXT_Name.Size = New System.Drawing.Size(200, 20)
        Me.TXT_Name.TabIndex = 5
        '
        'LAB_Description
        '
        Me.LAB_Description.Location = New System.Drawing.Point(8, 44)
        Me.LAB_Description.Name = "LAB_Description"
        Me.LAB_Description.Size = New System.Drawing.Size(80, 16)
        Me.LAB_Description.TabIndex = 6
        Me.LAB_Description.AutoSize = False
        Me.LAB_Description.Text = "Description"
        '
        'TXT_Description
        '
        Me.TXT_Description.Location = New System.Drawing.Point(90, 41)
        Me.TXT_Description.Name = "TXT_Description"
        Me.TXT_Description.Size = New System.Drawing.Size(200, 20)
        Me.TXT_Description.TabIndex = 7
        '
        'PNL_Type
        '
        Me.PNL_Type.Controls.Add(Me.RB_Sand)
        Me.PNL_Type.Controls.Add(Me.RB_Clay)
        Me.PNL_Type.Controls.Add(Me.RB_Silt)
        Me.PNL_Type.Controls.Add(Me.RB_Rock)
        Me.PNL_Type.Controls.Add(Me.LAB_Type)
        Me.PNL_Type.Location = New System.Drawing.Point(8, 66)
        Me.PNL_Type.Name = "PNL_Type"
        Me.PNL_Type.Size = New System.Drawing.Size(284, 52)
        Me.PNL_Type.TabIndex = 8
        '
        'RB_Sand
        '
        Me.RB_Sand.Location = New System.Drawing.Point(0, 2)
        Me.RB_Sand.Name = "RB_Sand"
        Me.RB_Sand.Size = New System.Drawing.Size(70, 20)
        Me.RB_Sand.TabIndex = 9
        Me.RB_Sand.AutoSize = False
        Me.RB_Sand.Text = "Sand"
        '
        'RB_Clay
        '
        Me.RB_Clay.Location = New System.Drawing.Point(72, 2)
        Me.RB_Clay.Name = "RB_Clay"
        Me.RB_Clay.Size = New System.Drawing.Size(70, 20)
        Me.RB_Clay.TabIndex = 10
        Me.RB_Clay.AutoSize = False
        Me.RB_Clay.Text = "Clay"
        '
        'RB_Silt
        '
        Me.RB_Silt.Location = New System.Drawing.Point(144, 2)
        Me.RB_Silt.Name = "RB_Silt"
        Me.RB_Silt.Size = New System.Drawing.Size(70, 20)
        Me.RB_Silt.TabIndex = 11
        Me.RB_Silt.AutoSize = False
        Me.RB_Silt.Text = "Silt"
        '
        'RB_Rock
        '
        Me.RB_Rock.Location = New System.Drawing.Point(216, 2)
        Me.RB_Rock.Name = "RB_Rock"
        Me.RB_Rock.Size = New System.Drawing.Size(66, 20)
        Me.RB_Rock.TabIndex = 12
        Me.RB_Rock.AutoSize = False
        Me.RB_Rock.Text = "Rock"
        '
        'LAB_Type
        '
        Me.LAB_Type.Location = New System.Drawing.Point(0, 26)
        Me.LAB_Type.Name = "LAB_Type"
        Me.LAB_Type.Size = New System.Drawing.Size(280, 20)
        Me.LAB_Type.TabIndex = 13
        Me.LAB_Type.AutoSize = False
        Me.LAB_Type.Text = "Soil type"
        '
        'PNL_Drainage
        '
        Me.PNL_Drainage.Controls.Add(Me.RB_Drained)
        Me.PNL_Drainage.Controls.Add(Me.RB_Undrained)
        Me.PNL_Drainage.Controls.Add(Me.LAB_Drainage)
        Me.PNL_Drainage.Location = New System.Drawing.Point(8, 122)
        Me.PNL_Drainage.Name = "PNL_Drainage"
        Me.PNL_Drainage.Size = New System.Drawing.Size(284, 52)
        Me.PNL_Drainage.TabIndex = 14
        '
        'RB_Drained
        '
        Me.RB_Drained.Location = New System.Drawing.Point(0, 2)
        Me.RB_Drained.Name = "RB_Drained"
        Me.RB_Drained.Size = New System.Drawing.Size(130, 20)
        Me.RB_Drained.TabIndex = 15
        Me.RB_Drained.AutoSize = False
        Me.RB_Drained.Text = "Drained"
        '
        'RB_Undrained
        '
        Me.RB_Undrained.Location = New System.Drawing.Point(144, 2)
        Me.RB_Undrained.Name = "RB_Undrained"
        Me.RB_Undrained.Size = New System.Drawing.Size(130, 20)
        Me.RB_Undrained.TabIndex = 16
        Me.RB_Undrained.AutoSize = False
        Me.RB_Undrained.Text = "Undrained"
        '
        'LAB_Drainage
        '
        Me.LAB_Drainage.Location = New System.Drawing.Point(0, 26)
        Me.LAB_Drainage.Name = "LAB_Drainage"
        Me.LAB_Drainage.Size = New System.Drawing.Size(280, 20)
        Me.LAB_Drainage.TabIndex = 17
        Me.LAB_Drainage.AutoSize = False
        Me.LAB_Drainage.Text = "Behavior"
        '
        'GRB_Strength
        '
        Me.GRB_Strength.Controls.Add(Me.LAB_gt)
        Me.GRB_Strength.Controls.Add(Me.TXT_gt)
        Me.GRB_Strength.Controls.Add(Me.LAB_U_gt)
        Me.GRB_Strength.Controls.Add(Me.LAB_gd)
        Me.GRB_Strength.Controls.Add(Me.TXT_gd)
        Me.GRB_Strength.Controls.Add(Me.LAB_U_gd)
        Me.GRB_Strength.Controls.Add(Me.LAB_FR)
        Me.GRB_Strength.Controls.Add(Me.TXT_FR)
        Me.GRB_Strength.Controls.Add(Me.LAB_U_FR)
        Me.GRB_Strength.Controls.Add(Me.LAB_c)
        Me.GRB_Strength.Controls.Add(Me.TXT_c)
        Me.GRB_Strength.Controls.Add(Me.LAB_U_c)
        Me.GRB_Strength.Controls.Add(Me.LAB_Su)
        Me.GRB_Strength.Controls.Add(Me.TXT_Su)
        Me.GRB_Strength.Controls.Add(Me.LAB_U_Su)
        Me.GRB_Strength.Controls.Add(Me.LAB_FRcv)
        Me.GRB_Strength.Controls.Add(Me.TXT_FRcv)
        Me.GRB_Strength.Controls.Add(Me.LAB_U_FRcv)
        Me.GRB_Strength.Controls.Add(Me.LAB_FRpeak)
        Me.GRB_Strength.Controls.Add(Me.TXT_FRpeak)
        Me.GRB_Strength.Controls.Add(Me.LAB_U_FRpeak)
        Me.GRB_Strength.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Strength.Location = New System.Drawing.Point(160, 188)
        Me.GRB_Strength.Name = "GRB_Strength"
        Me.GRB_Strength.Size = New System.Drawing.Size(300, 200)
        Me.GRB_Strength.TabIndex = 18
        Me.GRB_Strength.TabStop = False
        Me.GRB_Strength.Text = "Unit weights and strength"
        '
        'LAB_gt
        '
        Me.LAB_gt.Location = New System.Drawing.Point(8, 21)
        Me.LAB_gt.Name = "LAB_gt"
        Me.LAB_gt.Size = New System.Drawing.Size(120, 16)
        Me.LAB_gt.TabIndex = 19
        Me.LAB_gt.AutoSize = False
        Me.LAB_gt.Text = "Total unit weight"
        '
        'TXT_gt
        '
        Me.TXT_gt.Location = New System.Drawing.Point(128, 18)
        Me.TXT_gt.Name = "TXT_gt"
        Me.TXT_gt.Size = New System.Drawing.Size(90, 20)
        Me.TXT_gt.TabIndex = 20
        '
        'LAB_U_gt
        '
        Me.LAB_U_gt.Location = New System.Drawing.Point(222, 21)
        Me.LAB_U_gt.Name = "LAB_U_gt"
        Me.LAB_U_gt.Size = New System.Drawing.Size(60, 16)
        Me.LAB_U_gt.TabIndex = 21
        Me.LAB_U_gt.AutoSize = False
        Me.LAB_U_gt.Text = ""
        '
        'LAB_gd
        '
        Me.LAB_gd.Location = New System.Drawing.Point(8, 45)
        Me.LAB_gd.Name = "LAB_gd"
        Me.LAB_gd.Size = New System.Drawing.Size(120, 16)
        Me.LAB_gd.TabIndex = 22
        Me.LAB_gd.AutoSize = False
        Me.LAB_gd.Text = "Dry unit weight"
        '
        'TXT_gd
        '
        Me.TXT_gd.Location = New System.Drawing.Point(128, 42)
        Me.TXT_gd.Name = "TXT_gd"
        Me.TXT_gd.Size = New System.Drawing.Size(90, 20)
        Me.TXT_gd.TabIndex = 23
        '
        'LAB_U_gd
        '
        Me.LAB_U_gd.Location = New System.Drawing.Point(222, 45)
        Me.LAB_U_gd.Name = "LAB_U_gd"
        Me.LAB_U_gd.Size = New System.Drawing.Size(60, 16)
        Me.LAB_U_gd.TabIndex = 24
        Me.LAB_U_gd.AutoSize = False
        Me.LAB_U_gd.Text = ""
        '
        'LAB_FR
        '
        Me.LAB_FR.Location = New System.Drawing.Point(8, 69)
        Me.LAB_FR.Name = "LAB_FR"
        Me.LAB_FR.Size = New System.Drawing.Size(120, 16)
        Me.LAB_FR.TabIndex = 25
        Me.LAB_FR.AutoSize = False
        Me.LAB_FR.Text = "Friction angle"
        '
        'TXT_FR
        '
        Me.TXT_FR.Location = New System.Drawing.Point(128, 66)
        Me.TXT_FR.Name = "TXT_FR"
        Me.TXT_FR.Size = New System.Drawing.Size(90, 20)
        Me.TXT_FR.TabIndex = 26
        '
        'LAB_U_FR
        '
        Me.LAB_U_FR.Location = New System.Drawing.Point(222, 69)
        Me.LAB_U_FR.Name = "LAB_U_FR"
        Me.LAB_U_FR.Size = New System.Drawing.Size(60, 16)
        Me.LAB_U_FR.TabIndex = 27
        Me.LAB_U_FR.AutoSize = False
        Me.LAB_U_FR.Text = "deg"
        '
        'LAB_c
        '
        Me.LAB_c.Location = New System.Drawing.Point(8, 93)
        Me.LAB_c.Name = "LAB_c"
        Me.LAB_c.Size = New System.Drawing.Size(120, 16)
        Me.LAB_c.TabIndex = 28
        Me.LAB_c.AutoSize = False
        Me.LAB_c.Text = "Cohesion c'"
        '
        'TXT_c
        '
        Me.TXT_c.Location = New System.Drawing.Point(128, 90)
        Me.TXT_c.Name = "TXT_c"
        Me.TXT_c.Size = New System.Drawing.Size(90, 20)
        Me.TXT_c.TabIndex = 29
        '
        'LAB_U_c
        '
        Me.LAB_U_c.Location = New System.Drawing.Point(222, 93)
        Me.LAB_U_c.Name = "LAB_U_c"
        Me.LAB_U_c.Size = New System.Drawing.Size(60, 16)
        Me.LAB_U_c.TabIndex = 30
        Me.LAB_U_c.AutoSize = False
        Me.LAB_U_c.Text = ""
        '
        'LAB_Su
        '
        Me.LAB_Su.Location = New System.Drawing.Point(8, 117)
        Me.LAB_Su.Name = "LAB_Su"
        Me.LAB_Su.Size = New System.Drawing.Size(120, 16)
        Me.LAB_Su.TabIndex = 31
        Me.LAB_Su.AutoSize = False
        Me.LAB_Su.Text = "Undrained Su"
        '
        'TXT_Su
        '
        Me.TXT_Su.Location = New System.Drawing.Point(128, 114)
        Me.TXT_Su.Name = "TXT_Su"
        Me.TXT_Su.Size = New System.Drawing.Size(90, 20)
        Me.TXT_Su.TabIndex = 32
        '
        'LAB_U_Su
        '
        Me.LAB_U_Su.Location = New System.Drawing.Point(222, 117)
        Me.LAB_U_Su.Name = "LAB_U_Su"
        Me.LAB_U_Su.Size = New System.Drawing.Size(60, 16)
        Me.LAB_U_Su.TabIndex = 33
        Me.LAB_U_Su.AutoSize = False
        Me.LAB_U_Su.Text = ""
        '
        'LAB_FRcv
        '
        Me.LAB_FRcv.Location = New System.Drawing.Point(8, 141)
        Me.LAB_FRcv.Name = "LAB_FRcv"
        Me.LAB_FRcv.Size = New System.Drawing.Size(120, 16)
        Me.LAB_FRcv.TabIndex = 34
        Me.LAB_FRcv.AutoSize = False
        Me.LAB_FRcv.Text = "Friction cv"
        '
        'TXT_FRcv
        '
        Me.TXT_FRcv.Location = New System.Drawing.Point(128, 138)
        Me.TXT_FRcv.Name = "TXT_FRcv"
        Me.TXT_FRcv.Size = New System.Drawing.Size(90, 20)
        Me.TXT_FRcv.TabIndex = 35
        '
        'LAB_U_FRcv
        '
        Me.LAB_U_FRcv.Location = New System.Drawing.Point(222, 141)
        Me.LAB_U_FRcv.Name = "LAB_U_FRcv"
        Me.LAB_U_FRcv.Size = New System.Drawing.Size(60, 16)
        Me.LAB_U_FRcv.TabIndex = 36
        Me.LAB_U_FRcv.AutoSize = False
        Me.LAB_U_FRcv.Text = "deg"
        '
        'LAB_FRpeak
        '
        Me.LAB_FRpeak.Location = New System.Drawing.Point(8, 165)
        Me.LAB_FRpeak.Name = "LAB_FRpeak"
        Me.LAB_FRpeak.Size = New System.Drawing.Size(120, 16)
        Me.LAB_FRpeak.TabIndex = 37
        Me.LAB_FRpeak.AutoSize = False
        Me.LAB_FRpeak.Text = "Friction peak"
        '
        'TXT_FRpeak
        '
        Me.TXT_FRpeak.Location = New System.Drawing.Point(128, 162)
        Me.TXT_FRpeak.Name = "TXT_FRpeak"
        Me.TXT_FRpeak.Size = New System.Drawing.Size(90, 20)
        Me.TXT_FRpeak.TabIndex = 38
        '
        'LAB_U_FRpeak
        '
        Me.LAB_U_FRpeak.Location = New System.Drawing.Point(222, 165)
        Me.LAB_U_FRpeak.Name = "LAB_U_FRpeak"
        Me.LAB_U_FRpeak.Size = New System.Drawing.Size(60, 16)
        Me.LAB_U_FRpeak.TabIndex = 39
        Me.LAB_U_FRpeak.AutoSize = False
        Me.LAB_U_FRpeak.Text = "deg"
        '
        'GRB_Stiffness
        '
        Me.GRB_Stiffness.Controls.Add(Me.LAB_E)
        Me.GRB_Stiffness.Controls.Add(Me.TXT_E)
        Me.GRB_Stiffness.Controls.Add(Me.LAB_U_E)
        Me.GRB_Stiffness.Controls.Add(Me.LAB_Eur)
        Me.GRB_Stiffness.Controls.Add(Me.TXT_Eur)
        Me.GRB_Stiffness.Controls.Add(Me.LAB_U_Eur)
        Me.GRB_Stiffness.Controls.Add(Me.LAB_v)
        Me.GRB_Stiffness.Controls.Add(Me.TXT_v)
        Me.GRB_Stiffness.Controls.Add(Me.LAB_Kx)
        Me.GRB_Stiffness.Controls.Add(Me.TXT_Kx)
        Me.GRB_Stiffness.Controls.Add(Me.LAB_U_Kx)
        Me.GRB_Stiffness.Controls.Add(Me.LAB_Kz)
        Me.GRB_Stiffness.Controls.Add(Me.TXT_Kz)
        Me.GRB_Stiffness.Controls.Add(Me.LAB_U_Kz)
        Me.GRB_Stiffness.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Stiffness.Location = New System.Drawing.Point(466, 2)
        Me.GRB_Stiffness.Name = "GRB_Stiffness"
        Me.GRB_Stiffness.Size = New System.Drawing.Size(300, 182)
        Me.GRB_Stiffness.TabIndex = 40
        Me.GRB_Stiffness.TabStop = False
        Me.GRB_Stiffness.Text = "Stiffness and permeability"
        '
        'LAB_E
        '
        Me.LAB_E.Location = New System.Drawing.Point(8, 21)
        Me.LAB_E.Name = "LAB_E"
        Me.LAB_E.Size = New System.Drawing.Size(120, 16)
        Me.LAB_E.TabIndex = 41
        Me.LAB_E.AutoSize = False
        Me.LAB_E.Text = "Elastic E"
        '
        'TXT_E
        '
        Me.TXT_E.Location = New System.Drawing.Point(128, 18)
        Me.TXT_E.Name = "TXT_E"
        Me.TXT_E.Size = New System.Drawing.Size(90, 20)
        Me.TXT_E.TabIndex = 42
        '
        'LAB_U_E
        '
        Me.LAB_U_E.Location = New System.Drawing.Point(222, 21)
        Me.LAB_U_E.Name = "LAB_U_E"
        Me.LAB_U_E.Size = New System.Drawing.Size(60, 16)
        Me.LAB_U_E.TabIndex = 43
        Me.LAB_U_E.AutoSize = False
        Me.LAB_U_E.Text = ""
        '
        'LAB_Eur
        '
        Me.LAB_Eur.Location = New System.Drawing.Point(8, 45)
        Me.LAB_Eur.Name = "LAB_Eur"
        Me.LAB_Eur.Size = New System.Drawing.Size(120, 16)
        Me.LAB_Eur.TabIndex = 44
        Me.LAB_Eur.AutoSize = False
        Me.LAB_Eur.Text = "Reload Eur"
        '
        'TXT_Eur
        '
        Me.TXT_Eur.Location = New System.Drawing.Point(128, 42)
        Me.TXT_Eur.Name = "TXT_Eur"
        Me.TXT_Eur.Size = New System.Drawing.Size(90, 20)
        Me.TXT_Eur.TabIndex = 45
        '
        'LAB_U_Eur
        '
        Me.LAB_U_Eur.Location = New System.Drawing.Point(222, 45)
        Me.LAB_U_Eur.Name = "LAB_U_Eur"
        Me.LAB_U_Eur.Size = New System.Drawing.Size(60, 16)
        Me.LAB_U_Eur.TabIndex = 46
        Me.LAB_U_Eur.AutoSize = False
        Me.LAB_U_Eur.Text = ""
        '
        'LAB_v
        '
        Me.LAB_v.Location = New System.Drawing.Point(8, 69)
        Me.LAB_v.Name = "LAB_v"
        Me.LAB_v.Size = New System.Drawing.Size(120, 16)
        Me.LAB_v.TabIndex = 47
        Me.LAB_v.AutoSize = False
        Me.LAB_v.Text = "Poisson v"
        '
        'TXT_v
        '
        Me.TXT_v.Location = New System.Drawing.Point(128, 66)
        Me.TXT_v.Name = "TXT_v"
        Me.TXT_v.Size = New System.Drawing.Size(90, 20)
        Me.TXT_v.TabIndex = 48
        '
        'LAB_Kx
        '
        Me.LAB_Kx.Location = New System.Drawing.Point(8, 93)
        Me.LAB_Kx.Name = "LAB_Kx"
        Me.LAB_Kx.Size = New System.Drawing.Size(120, 16)
        Me.LAB_Kx.TabIndex = 49
        Me.LAB_Kx.AutoSize = False
        Me.LAB_Kx.Text = "Permeability kx"
        '
        'TXT_Kx
        '
        Me.TXT_Kx.Location = New System.Drawing.Point(128, 90)
        Me.TXT_Kx.Name = "TXT_Kx"
        Me.TXT_Kx.Size = New System.Drawing.Size(90, 20)
        Me.TXT_Kx.TabIndex = 50
        '
        'LAB_U_Kx
        '
        Me.LAB_U_Kx.Location = New System.Drawing.Point(222, 93)
        Me.LAB_U_Kx.Name = "LAB_U_Kx"
        Me.LAB_U_Kx.Size = New System.Drawing.Size(60, 16)
        Me.LAB_U_Kx.TabIndex = 51
        Me.LAB_U_Kx.AutoSize = False
        Me.LAB_U_Kx.Text = ""
        '
        'LAB_Kz
        '
        Me.LAB_Kz.Location = New System.Drawing.Point(8, 117)
        Me.LAB_Kz.Name = "LAB_Kz"
        Me.LAB_Kz.Size = New System.Drawing.Size(120, 16)
        Me.LAB_Kz.TabIndex = 52
        Me.LAB_Kz.AutoSize = False
        Me.LAB_Kz.Text = "Permeability kz"
        '
        'TXT_Kz
        '
        Me.TXT_Kz.Location = New System.Drawing.Point(128, 114)
        Me.TXT_Kz.Name = "TXT_Kz"
        Me.TXT_Kz.Size = New System.Drawing.Size(90, 20)
        Me.TXT_Kz.TabIndex = 53
        '
        'LAB_U_Kz
        '
        Me.LAB_U_Kz.Location = New System.Drawing.Point(222, 117)
        Me.LAB_U_Kz.Name = "LAB_U_Kz"
        Me.LAB_U_Kz.Size = New System.Drawing.Size(60, 16)
        Me.LAB_U_Kz.TabIndex = 54
        Me.LAB_U_Kz.AutoSize = False
        Me.LAB_U_Kz.Text = ""
        '
        'GRB_Coefficients
        '
        Me.GRB_Coefficients.Controls.Add(Me.LAB_KaP)
        Me.GRB_Coefficients.Controls.Add(Me.TXT_KaP)
        Me.GRB_Coefficients.Controls.Add(Me.LAB_KaCV)
        Me.GRB_Coefficients.Controls.Add(Me.TXT_KaCV)
        Me.GRB_Coefficients.Controls.Add(Me.LAB_KpP)
        Me.GRB_Coefficients.Controls.Add(Me.TXT_KpP)
        Me.GRB_Coefficients.Controls.Add(Me.LAB_KpCV)
        Me.GRB_Coefficients.Controls.Add(Me.TXT_KpCV)
        Me.GRB_Coefficients.Controls.Add(Me.LAB_KoNC)
        Me.GRB_Coefficients.Controls.Add(Me.TXT_KoNC)
        Me.GRB_Coefficients.Controls.Add(Me.LAB_nOCR)
        Me.GRB_Coefficients.Controls.Add(Me.TXT_nOCR)
        Me.GRB_Coefficients.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Coefficients.Location = New System.Drawing.Point(466, 188)
        Me.GRB_Coefficients.Name = "GRB_Coefficients"
        Me.GRB_Coefficients.Size = New System.Drawing.Size(300, 200)
        Me.GRB_Coefficients.TabIndex = 55
        Me.GRB_Coefficients.TabStop = False
        Me.GRB_Coefficients.Text = "Earth pressure coefficients"
        '
        'LAB_KaP
        '
        Me.LAB_KaP.Location = New System.Drawing.Point(8, 21)
        Me.LAB_KaP.Name = "LAB_KaP"
        Me.LAB_KaP.Size = New System.Drawing.Size(120, 16)
        Me.LAB_KaP.TabIndex = 56
        Me.LAB_KaP.AutoSize = False
        Me.LAB_KaP.Text = "Ka (peak)"
        '
        'TXT_KaP
        '
        Me.TXT_KaP.Location = New System.Drawing.Point(128, 18)
        Me.TXT_KaP.Name = "TXT_KaP"
        Me.TXT_KaP.Size = New System.Drawing.Size(90, 20)
        Me.TXT_KaP.TabIndex = 57
        '
        'LAB_KaCV
        '
        Me.LAB_KaCV.Location = New System.Drawing.Point(8, 45)
        Me.LAB_KaCV.Name = "LAB_KaCV"
        Me.LAB_KaCV.Size = New System.Drawing.Size(120, 16)
        Me.LAB_KaCV.TabIndex = 58
        Me.LAB_KaCV.AutoSize = False
        Me.LAB_KaCV.Text = "Ka (cv)"
        '
        'TXT_KaCV
        '
        Me.TXT_KaCV.Location = New System.Drawing.Point(128, 42)
        Me.TXT_KaCV.Name = "TXT_KaCV"
        Me.TXT_KaCV.Size = New System.Drawing.Size(90, 20)
        Me.TXT_KaCV.TabIndex = 59
        '
        'LAB_KpP
        '
        Me.LAB_KpP.Location = New System.Drawing.Point(8, 69)
        Me.LAB_KpP.Name = "LAB_KpP"
        Me.LAB_KpP.Size = New System.Drawing.Size(120, 16)
        Me.LAB_KpP.TabIndex = 60
        Me.LAB_KpP.AutoSize = False
        Me.LAB_KpP.Text = "Kp (peak)"
        '
        'TXT_KpP
        '
        Me.TXT_KpP.Location = New System.Drawing.Point(128, 66)
        Me.TXT_KpP.Name = "TXT_KpP"
        Me.TXT_KpP.Size = New System.Drawing.Size(90, 20)
        Me.TXT_KpP.TabIndex = 61
        '
        'LAB_KpCV
        '
        Me.LAB_KpCV.Location = New System.Drawing.Point(8, 93)
        Me.LAB_KpCV.Name = "LAB_KpCV"
        Me.LAB_KpCV.Size = New System.Drawing.Size(120, 16)
        Me.LAB_KpCV.TabIndex = 62
        Me.LAB_KpCV.AutoSize = False
        Me.LAB_KpCV.Text = "Kp (cv)"
        '
        'TXT_KpCV
        '
        Me.TXT_KpCV.Location = New System.Drawing.Point(128, 90)
        Me.TXT_KpCV.Name = "TXT_KpCV"
        Me.TXT_KpCV.Size = New System.Drawing.Size(90, 20)
        Me.TXT_KpCV.TabIndex = 63
        '
        'LAB_KoNC
        '
        Me.LAB_KoNC.Location = New System.Drawing.Point(8, 117)
        Me.LAB_KoNC.Name = "LAB_KoNC"
        Me.LAB_KoNC.Size = New System.Drawing.Size(120, 16)
        Me.LAB_KoNC.TabIndex = 64
        Me.LAB_KoNC.AutoSize = False
        Me.LAB_KoNC.Text = "Ko (NC)"
        '
        'TXT_KoNC
        '
        Me.TXT_KoNC.Location = New System.Drawing.Point(128, 114)
        Me.TXT_KoNC.Name = "TXT_KoNC"
        Me.TXT_KoNC.Size = New System.Drawing.Size(90, 20)
        Me.TXT_KoNC.TabIndex = 65
        '
        'LAB_nOCR
        '
        Me.LAB_nOCR.Location = New System.Drawing.Point(8, 141)
        Me.LAB_nOCR.Name = "LAB_nOCR"
        Me.LAB_nOCR.Size = New System.Drawing.Size(120, 16)
        Me.LAB_nOCR.TabIndex = 66
        Me.LAB_nOCR.AutoSize = False
        Me.LAB_nOCR.Text = "Exponent OCR"
        '
        'TXT_nOCR
        '
        Me.TXT_nOCR.Location = New System.Drawing.Point(128, 138)
        Me.TXT_nOCR.Name = "TXT_nOCR"
        Me.TXT_nOCR.Size = New System.Drawing.Size(90, 20)
        Me.TXT_nOCR.TabIndex = 67
        '
        'BTNOk
        '
        Me.BTNOk.Location = New System.Drawing.Point(616, 420)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(70, 33)
        Me.BTNOk.TabIndex = 68
        Me.BTNOk.UseVisualStyleBackColor = False
        Me.BTNOk.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BTNOk.Text = "OK"
        '
        'BTNCancel
        '
        Me.BTNCancel.Location = New System.Drawing.Point(694, 420)
        Me.BTNCancel.Name = "BTNCancel"
        Me.BTNCancel.Size = New System.Drawing.Size(70, 33)
        Me.BTNCancel.TabIndex = 69
        Me.BTNCancel.UseVisualStyleBackColor = False
        Me.BTNCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BTNCancel.Text = "Cancel"
        Me.BTNCancel.CausesValidation = False
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'SoilData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(772, 462)
        Me.Controls.Add(Me.BTNCancel)
        Me.Controls.Add(Me.BTNOk)
        Me.Controls.Add(Me.GRB_Coefficients)
        Me.Controls.Add(Me.GRB_Stiffness)
        Me.Controls.Add(Me.GRB_Strength)
        Me.Controls.Add(Me.GRB_General)
        Me.Controls.Add(Me.GRB_Soils)
        Me.CancelButton = Me.BTNCancel
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "SoilData"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Soil types"
        Me.GRB_Soils.ResumeLayout(False)
        Me.GRB_General.ResumeLayout(False)
        Me.PNL_Type.ResumeLayout(False)
        Me.PNL_Drainage.ResumeLayout(False)
        Me.GRB_Strength.ResumeLayout(False)
        Me.GRB_Stiffness.ResumeLayout(False)
        Me.GRB_Coefficients.ResumeLayout(False)
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GRB_Soils As System.Windows.Forms.GroupBox
    Friend WithEvents LST_Soils As System.Windows.Forms.ListBox
    Friend WithEvents BTN_Add As System.Windows.Forms.Button
    Friend WithEvents GRB_General As System.Windows.Forms.GroupBox
    Friend WithEvents LAB_Name As System.Windows.Forms.Label
    Friend WithEvents TXT_Name As System.Windows.Forms.TextBox
    Friend WithEvents LAB_Description As System.Windows.Forms.Label
    Friend WithEvents TXT_Description As System.Windows.Forms.TextBox
    Friend WithEvents PNL_Type As System.Windows.Forms.Panel
    Friend WithEvents RB_Sand As System.Windows.Forms.RadioButton
    Friend WithEvents RB_Clay As System.Windows.Forms.RadioButton
    Friend WithEvents RB_Silt As System.Windows.Forms.RadioButton
    Friend WithEvents RB_Rock As System.Windows.Forms.RadioButton
    Friend WithEvents LAB_Type As System.Windows.Forms.Label
    Friend WithEvents PNL_Drainage As System.Windows.Forms.Panel
    Friend WithEvents RB_Drained As System.Windows.Forms.RadioButton
    Friend WithEvents RB_Undrained As System.Windows.Forms.RadioButton
    Friend WithEvents LAB_Drainage As System.Windows.Forms.Label
    Friend WithEvents GRB_Strength As System.Windows.Forms.GroupBox
    Friend WithEvents LAB_gt As System.Windows.Forms.Label
    Friend WithEvents TXT_gt As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_gt As System.Windows.Forms.Label
    Friend WithEvents LAB_gd As System.Windows.Forms.Label
    Friend WithEvents TXT_gd As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_gd As System.Windows.Forms.Label
    Friend WithEvents LAB_FR As System.Windows.Forms.Label
    Friend WithEvents TXT_FR As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_FR As System.Windows.Forms.Label
    Friend WithEvents LAB_c As System.Windows.Forms.Label
    Friend WithEvents TXT_c As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_c As System.Windows.Forms.Label
    Friend WithEvents LAB_Su As System.Windows.Forms.Label
    Friend WithEvents TXT_Su As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Su As System.Windows.Forms.Label
    Friend WithEvents LAB_FRcv As System.Windows.Forms.Label
    Friend WithEvents TXT_FRcv As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_FRcv As System.Windows.Forms.Label
    Friend WithEvents LAB_FRpeak As System.Windows.Forms.Label
    Friend WithEvents TXT_FRpeak As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_FRpeak As System.Windows.Forms.Label
    Friend WithEvents GRB_Stiffness As System.Windows.Forms.GroupBox
    Friend WithEvents LAB_E As System.Windows.Forms.Label
    Friend WithEvents TXT_E As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_E As System.Windows.Forms.Label
    Friend WithEvents LAB_Eur As System.Windows.Forms.Label
    Friend WithEvents TXT_Eur As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Eur As System.Windows.Forms.Label
    Friend WithEvents LAB_v As System.Windows.Forms.Label
    Friend WithEvents TXT_v As System.Windows.Forms.TextBox
    Friend WithEvents LAB_Kx As System.Windows.Forms.Label
    Friend WithEvents TXT_Kx As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Kx As System.Windows.Forms.Label
    Friend WithEvents LAB_Kz As System.Windows.Forms.Label
    Friend WithEvents TXT_Kz As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Kz As System.Windows.Forms.Label
    Friend WithEvents GRB_Coefficients As System.Windows.Forms.GroupBox
    Friend WithEvents LAB_KaP As System.Windows.Forms.Label
    Friend WithEvents TXT_KaP As System.Windows.Forms.TextBox
    Friend WithEvents LAB_KaCV As System.Windows.Forms.Label
    Friend WithEvents TXT_KaCV As System.Windows.Forms.TextBox
    Friend WithEvents LAB_KpP As System.Windows.Forms.Label
    Friend WithEvents TXT_KpP As System.Windows.Forms.TextBox
    Friend WithEvents LAB_KpCV As System.Windows.Forms.Label
    Friend WithEvents TXT_KpCV As System.Windows.Forms.TextBox
    Friend WithEvents LAB_KoNC As System.Windows.Forms.Label
    Friend WithEvents TXT_KoNC As System.Windows.Forms.TextBox
    Friend WithEvents LAB_nOCR As System.Windows.Forms.Label
    Friend WithEvents TXT_nOCR As System.Windows.Forms.TextBox
    Friend WithEvents BTNOk As System.Windows.Forms.Button
    Friend WithEvents BTNCancel As System.Windows.Forms.Button
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
End Class
