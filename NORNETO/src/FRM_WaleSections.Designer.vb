<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_WaleSections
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
        Me.GRB_List = New System.Windows.Forms.GroupBox()
        Me.LST_Wales = New System.Windows.Forms.ListBox()
        Me.BTN_New = New Elegant.Ui.Button()
        Me.BTN_Delete = New Elegant.Ui.Button()
        Me.GRB_Section = New System.Windows.Forms.GroupBox()
        Me.LAB_Name = New System.Windows.Forms.Label()
        Me.TXT_Name = New System.Windows.Forms.TextBox()
        Me.LAB_Type = New System.Windows.Forms.Label()
        Me.CBX_Type = New System.Windows.Forms.ComboBox()
        Me.CHK_IsChannel = New System.Windows.Forms.CheckBox()
        Me.LAB_Section = New System.Windows.Forms.Label()
        Me.CBX_Section = New System.Windows.Forms.ComboBox()
        Me.CHK_UseMultipleBeams = New System.Windows.Forms.CheckBox()
        Me.LAB_nBeams = New System.Windows.Forms.Label()
        Me.TXT_nBeams = New System.Windows.Forms.TextBox()
        Me.LAB_D = New System.Windows.Forms.Label()
        Me.TXT_D = New System.Windows.Forms.TextBox()
        Me.LAB_U_D = New System.Windows.Forms.Label()
        Me.LAB_Bf = New System.Windows.Forms.Label()
        Me.TXT_Bf = New System.Windows.Forms.TextBox()
        Me.LAB_U_Bf = New System.Windows.Forms.Label()
        Me.LAB_Cclear = New System.Windows.Forms.Label()
        Me.TXT_Cclear = New System.Windows.Forms.TextBox()
        Me.LAB_U_Cclear = New System.Windows.Forms.Label()
        Me.LAB_Beta = New System.Windows.Forms.Label()
        Me.TXT_Beta = New System.Windows.Forms.TextBox()
        Me.LAB_U_Beta = New System.Windows.Forms.Label()
        Me.CHK_Auto_Angle = New System.Windows.Forms.CheckBox()
        Me.CHK_Auto_Internal = New System.Windows.Forms.CheckBox()
        Me.CHK_InclineWithTiebacks = New System.Windows.Forms.CheckBox()
        Me.CHK_IsCapBeam = New System.Windows.Forms.CheckBox()
        Me.GRB_Mat = New System.Windows.Forms.GroupBox()
        Me.LAB_SteelMat = New System.Windows.Forms.Label()
        Me.CBX_SteelMat = New System.Windows.Forms.ComboBox()
        Me.LAB_FySteel = New System.Windows.Forms.Label()
        Me.TXT_FySteel = New System.Windows.Forms.TextBox()
        Me.LAB_U_FySteel = New System.Windows.Forms.Label()
        Me.LAB_ConcMat = New System.Windows.Forms.Label()
        Me.CBX_ConcMat = New System.Windows.Forms.ComboBox()
        Me.LAB_Fc = New System.Windows.Forms.Label()
        Me.TXT_Fc = New System.Windows.Forms.TextBox()
        Me.LAB_U_Fc = New System.Windows.Forms.Label()
        Me.LAB_RebarMat = New System.Windows.Forms.Label()
        Me.CBX_RebarMat = New System.Windows.Forms.ComboBox()
        Me.LAB_FyRebar = New System.Windows.Forms.Label()
        Me.TXT_FyRebar = New System.Windows.Forms.TextBox()
        Me.LAB_U_FyRebar = New System.Windows.Forms.Label()
        Me.BTNOk = New Elegant.Ui.Button()
        Me.BTNCancel = New Elegant.Ui.Button()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.FormFrameSkinner1 = New Elegant.Ui.FormFrameSkinner()
        Me.GRB_List.SuspendLayout()
        Me.GRB_Section.SuspendLayout()
        Me.GRB_Mat.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LST_Wales
        '
        Me.LST_Wales.Location = New System.Drawing.Point(8, 18)
        Me.LST_Wales.Name = "LST_Wales"
        Me.LST_Wales.Size = New System.Drawing.Size(164, 290)
        Me.LST_Wales.TabIndex = 1
        Me.LST_Wales.FormattingEnabled = True
        Me.LST_Wales.HorizontalScrollbar = True
        '
        'BTN_New
        '
        Me.BTN_New.Id = "4511f7b3-95e2-4036-aff3-60718400c05c"
        Me.BTN_New.Location = New System.Drawing.Point(8, 312)
        Me.BTN_New.Name = "BTN_New"
        Me.BTN_New.Size = New System.Drawing.Size(164, 23)
        Me.BTN_New.TabIndex = 2
        Me.BTN_New.Text = "New wale section"
        '
        'BTN_Delete
        '
        Me.BTN_Delete.Id = "28cd5ddb-fe62-4595-9404-e17767655598"
        Me.BTN_Delete.Location = New System.Drawing.Point(8, 339)
        Me.BTN_Delete.Name = "BTN_Delete"
        Me.BTN_Delete.Size = New System.Drawing.Size(164, 23)
        Me.BTN_Delete.TabIndex = 3
        Me.BTN_Delete.Text = "Delete wale section"
        '
        'GRB_List
        '
        Me.GRB_List.Controls.Add(Me.LST_Wales)
        Me.GRB_List.Controls.Add(Me.BTN_New)
        Me.GRB_List.Controls.Add(Me.BTN_Delete)
        Me.GRB_List.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_List.Location = New System.Drawing.Point(4, 2)
        Me.GRB_List.Name = "GRB_List"
        Me.GRB_List.Size = New System.Drawing.Size(180, 372)
        Me.GRB_List.TabIndex = 4
        Me.GRB_List.TabStop = False
        Me.GRB_List.Text = "Wale sections"
        '
        'LAB_Name
        '
        Me.LAB_Name.Location = New System.Drawing.Point(8, 21)
        Me.LAB_Name.Name = "LAB_Name"
        Me.LAB_Name.Size = New System.Drawing.Size(220, 16)
        Me.LAB_Name.TabIndex = 5
        Me.LAB_Name.AutoSize = False
        Me.LAB_Name.Text = "Name"
        '
        'TXT_Name
        '
        Me.TXT_Name.Location = New System.Drawing.Point(230, 18)
        Me.TXT_Name.Name = "TXT_Name"
        Me.TXT_Name.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Name.TabIndex = 6
        '
        'LAB_Type
        '
        Me.LAB_Type.Location = New System.Drawing.Point(8, 45)
        Me.LAB_Type.Name = "LAB_Type"
        Me.LAB_Type.Size = New System.Drawing.Size(110, 16)
        Me.LAB_Type.TabIndex = 7
        Me.LAB_Type.AutoSize = False
        Me.LAB_Type.Text = "Wale type"
        '
        'CBX_Type
        '
        Me.CBX_Type.Location = New System.Drawing.Point(120, 42)
        Me.CBX_Type.Name = "CBX_Type"
        Me.CBX_Type.Size = New System.Drawing.Size(174, 21)
        Me.CBX_Type.TabIndex = 8
        Me.CBX_Type.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBX_Type.FormattingEnabled = True
        '
        'CHK_IsChannel
        '
        Me.CHK_IsChannel.Location = New System.Drawing.Point(8, 67)
        Me.CHK_IsChannel.Name = "CHK_IsChannel"
        Me.CHK_IsChannel.Size = New System.Drawing.Size(294, 20)
        Me.CHK_IsChannel.TabIndex = 9
        Me.CHK_IsChannel.Text = "Channel sections"
        Me.CHK_IsChannel.UseVisualStyleBackColor = True
        '
        'LAB_Section
        '
        Me.LAB_Section.Location = New System.Drawing.Point(8, 92)
        Me.LAB_Section.Name = "LAB_Section"
        Me.LAB_Section.Size = New System.Drawing.Size(110, 16)
        Me.LAB_Section.TabIndex = 10
        Me.LAB_Section.AutoSize = False
        Me.LAB_Section.Text = "Steel section"
        '
        'CBX_Section
        '
        Me.CBX_Section.Location = New System.Drawing.Point(120, 89)
        Me.CBX_Section.Name = "CBX_Section"
        Me.CBX_Section.Size = New System.Drawing.Size(174, 21)
        Me.CBX_Section.TabIndex = 11
        Me.CBX_Section.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBX_Section.FormattingEnabled = True
        '
        'CHK_UseMultipleBeams
        '
        Me.CHK_UseMultipleBeams.Location = New System.Drawing.Point(8, 114)
        Me.CHK_UseMultipleBeams.Name = "CHK_UseMultipleBeams"
        Me.CHK_UseMultipleBeams.Size = New System.Drawing.Size(294, 20)
        Me.CHK_UseMultipleBeams.TabIndex = 12
        Me.CHK_UseMultipleBeams.Text = "Use multiple beams"
        Me.CHK_UseMultipleBeams.UseVisualStyleBackColor = True
        '
        'LAB_nBeams
        '
        Me.LAB_nBeams.Location = New System.Drawing.Point(8, 139)
        Me.LAB_nBeams.Name = "LAB_nBeams"
        Me.LAB_nBeams.Size = New System.Drawing.Size(220, 16)
        Me.LAB_nBeams.TabIndex = 13
        Me.LAB_nBeams.AutoSize = False
        Me.LAB_nBeams.Text = "Number of beams"
        '
        'TXT_nBeams
        '
        Me.TXT_nBeams.Location = New System.Drawing.Point(230, 136)
        Me.TXT_nBeams.Name = "TXT_nBeams"
        Me.TXT_nBeams.Size = New System.Drawing.Size(70, 20)
        Me.TXT_nBeams.TabIndex = 14
        '
        'LAB_D
        '
        Me.LAB_D.Location = New System.Drawing.Point(8, 163)
        Me.LAB_D.Name = "LAB_D"
        Me.LAB_D.Size = New System.Drawing.Size(176, 16)
        Me.LAB_D.TabIndex = 15
        Me.LAB_D.AutoSize = False
        Me.LAB_D.Text = "Concrete depth"
        '
        'TXT_D
        '
        Me.TXT_D.Location = New System.Drawing.Point(186, 160)
        Me.TXT_D.Name = "TXT_D"
        Me.TXT_D.Size = New System.Drawing.Size(70, 20)
        Me.TXT_D.TabIndex = 16
        '
        'LAB_U_D
        '
        Me.LAB_U_D.Location = New System.Drawing.Point(260, 163)
        Me.LAB_U_D.Name = "LAB_U_D"
        Me.LAB_U_D.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_D.TabIndex = 17
        Me.LAB_U_D.AutoSize = False
        Me.LAB_U_D.Text = "in"
        '
        'LAB_Bf
        '
        Me.LAB_Bf.Location = New System.Drawing.Point(8, 187)
        Me.LAB_Bf.Name = "LAB_Bf"
        Me.LAB_Bf.Size = New System.Drawing.Size(176, 16)
        Me.LAB_Bf.TabIndex = 18
        Me.LAB_Bf.AutoSize = False
        Me.LAB_Bf.Text = "Concrete width"
        '
        'TXT_Bf
        '
        Me.TXT_Bf.Location = New System.Drawing.Point(186, 184)
        Me.TXT_Bf.Name = "TXT_Bf"
        Me.TXT_Bf.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Bf.TabIndex = 19
        '
        'LAB_U_Bf
        '
        Me.LAB_U_Bf.Location = New System.Drawing.Point(260, 187)
        Me.LAB_U_Bf.Name = "LAB_U_Bf"
        Me.LAB_U_Bf.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_Bf.TabIndex = 20
        Me.LAB_U_Bf.AutoSize = False
        Me.LAB_U_Bf.Text = "in"
        '
        'LAB_Cclear
        '
        Me.LAB_Cclear.Location = New System.Drawing.Point(8, 211)
        Me.LAB_Cclear.Name = "LAB_Cclear"
        Me.LAB_Cclear.Size = New System.Drawing.Size(176, 16)
        Me.LAB_Cclear.TabIndex = 21
        Me.LAB_Cclear.AutoSize = False
        Me.LAB_Cclear.Text = "Clear cover"
        '
        'TXT_Cclear
        '
        Me.TXT_Cclear.Location = New System.Drawing.Point(186, 208)
        Me.TXT_Cclear.Name = "TXT_Cclear"
        Me.TXT_Cclear.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Cclear.TabIndex = 22
        '
        'LAB_U_Cclear
        '
        Me.LAB_U_Cclear.Location = New System.Drawing.Point(260, 211)
        Me.LAB_U_Cclear.Name = "LAB_U_Cclear"
        Me.LAB_U_Cclear.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_Cclear.TabIndex = 23
        Me.LAB_U_Cclear.AutoSize = False
        Me.LAB_U_Cclear.Text = "in"
        '
        'LAB_Beta
        '
        Me.LAB_Beta.Location = New System.Drawing.Point(8, 235)
        Me.LAB_Beta.Name = "LAB_Beta"
        Me.LAB_Beta.Size = New System.Drawing.Size(176, 16)
        Me.LAB_Beta.TabIndex = 24
        Me.LAB_Beta.AutoSize = False
        Me.LAB_Beta.Text = "Angle Beta"
        '
        'TXT_Beta
        '
        Me.TXT_Beta.Location = New System.Drawing.Point(186, 232)
        Me.TXT_Beta.Name = "TXT_Beta"
        Me.TXT_Beta.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Beta.TabIndex = 25
        '
        'LAB_U_Beta
        '
        Me.LAB_U_Beta.Location = New System.Drawing.Point(260, 235)
        Me.LAB_U_Beta.Name = "LAB_U_Beta"
        Me.LAB_U_Beta.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_Beta.TabIndex = 26
        Me.LAB_U_Beta.AutoSize = False
        Me.LAB_U_Beta.Text = "deg"
        '
        'CHK_Auto_Angle
        '
        Me.CHK_Auto_Angle.Location = New System.Drawing.Point(8, 256)
        Me.CHK_Auto_Angle.Name = "CHK_Auto_Angle"
        Me.CHK_Auto_Angle.Size = New System.Drawing.Size(294, 20)
        Me.CHK_Auto_Angle.TabIndex = 27
        Me.CHK_Auto_Angle.Text = "Automatic angle"
        Me.CHK_Auto_Angle.UseVisualStyleBackColor = True
        '
        'CHK_Auto_Internal
        '
        Me.CHK_Auto_Internal.Location = New System.Drawing.Point(8, 278)
        Me.CHK_Auto_Internal.Name = "CHK_Auto_Internal"
        Me.CHK_Auto_Internal.Size = New System.Drawing.Size(294, 20)
        Me.CHK_Auto_Internal.TabIndex = 28
        Me.CHK_Auto_Internal.Text = "Automatic internal forces"
        Me.CHK_Auto_Internal.UseVisualStyleBackColor = True
        '
        'CHK_InclineWithTiebacks
        '
        Me.CHK_InclineWithTiebacks.Location = New System.Drawing.Point(8, 300)
        Me.CHK_InclineWithTiebacks.Name = "CHK_InclineWithTiebacks"
        Me.CHK_InclineWithTiebacks.Size = New System.Drawing.Size(294, 20)
        Me.CHK_InclineWithTiebacks.TabIndex = 29
        Me.CHK_InclineWithTiebacks.Text = "Incline with tiebacks"
        Me.CHK_InclineWithTiebacks.UseVisualStyleBackColor = True
        '
        'CHK_IsCapBeam
        '
        Me.CHK_IsCapBeam.Location = New System.Drawing.Point(8, 322)
        Me.CHK_IsCapBeam.Name = "CHK_IsCapBeam"
        Me.CHK_IsCapBeam.Size = New System.Drawing.Size(294, 20)
        Me.CHK_IsCapBeam.TabIndex = 30
        Me.CHK_IsCapBeam.Text = "Cap beam"
        Me.CHK_IsCapBeam.UseVisualStyleBackColor = True
        '
        'GRB_Section
        '
        Me.GRB_Section.Controls.Add(Me.LAB_Name)
        Me.GRB_Section.Controls.Add(Me.TXT_Name)
        Me.GRB_Section.Controls.Add(Me.LAB_Type)
        Me.GRB_Section.Controls.Add(Me.CBX_Type)
        Me.GRB_Section.Controls.Add(Me.CHK_IsChannel)
        Me.GRB_Section.Controls.Add(Me.LAB_Section)
        Me.GRB_Section.Controls.Add(Me.CBX_Section)
        Me.GRB_Section.Controls.Add(Me.CHK_UseMultipleBeams)
        Me.GRB_Section.Controls.Add(Me.LAB_nBeams)
        Me.GRB_Section.Controls.Add(Me.TXT_nBeams)
        Me.GRB_Section.Controls.Add(Me.LAB_D)
        Me.GRB_Section.Controls.Add(Me.TXT_D)
        Me.GRB_Section.Controls.Add(Me.LAB_U_D)
        Me.GRB_Section.Controls.Add(Me.LAB_Bf)
        Me.GRB_Section.Controls.Add(Me.TXT_Bf)
        Me.GRB_Section.Controls.Add(Me.LAB_U_Bf)
        Me.GRB_Section.Controls.Add(Me.LAB_Cclear)
        Me.GRB_Section.Controls.Add(Me.TXT_Cclear)
        Me.GRB_Section.Controls.Add(Me.LAB_U_Cclear)
        Me.GRB_Section.Controls.Add(Me.LAB_Beta)
        Me.GRB_Section.Controls.Add(Me.TXT_Beta)
        Me.GRB_Section.Controls.Add(Me.LAB_U_Beta)
        Me.GRB_Section.Controls.Add(Me.CHK_Auto_Angle)
        Me.GRB_Section.Controls.Add(Me.CHK_Auto_Internal)
        Me.GRB_Section.Controls.Add(Me.CHK_InclineWithTiebacks)
        Me.GRB_Section.Controls.Add(Me.CHK_IsCapBeam)
        Me.GRB_Section.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Section.Location = New System.Drawing.Point(188, 2)
        Me.GRB_Section.Name = "GRB_Section"
        Me.GRB_Section.Size = New System.Drawing.Size(310, 350)
        Me.GRB_Section.TabIndex = 31
        Me.GRB_Section.TabStop = False
        Me.GRB_Section.Text = "Section"
        '
        'LAB_SteelMat
        '
        Me.LAB_SteelMat.Location = New System.Drawing.Point(8, 21)
        Me.LAB_SteelMat.Name = "LAB_SteelMat"
        Me.LAB_SteelMat.Size = New System.Drawing.Size(110, 16)
        Me.LAB_SteelMat.TabIndex = 32
        Me.LAB_SteelMat.AutoSize = False
        Me.LAB_SteelMat.Text = "Steel material"
        '
        'CBX_SteelMat
        '
        Me.CBX_SteelMat.Location = New System.Drawing.Point(120, 18)
        Me.CBX_SteelMat.Name = "CBX_SteelMat"
        Me.CBX_SteelMat.Size = New System.Drawing.Size(154, 21)
        Me.CBX_SteelMat.TabIndex = 33
        Me.CBX_SteelMat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBX_SteelMat.FormattingEnabled = True
        '
        'LAB_FySteel
        '
        Me.LAB_FySteel.Location = New System.Drawing.Point(8, 46)
        Me.LAB_FySteel.Name = "LAB_FySteel"
        Me.LAB_FySteel.Size = New System.Drawing.Size(156, 16)
        Me.LAB_FySteel.TabIndex = 34
        Me.LAB_FySteel.AutoSize = False
        Me.LAB_FySteel.Text = "Steel Fy"
        '
        'TXT_FySteel
        '
        Me.TXT_FySteel.Location = New System.Drawing.Point(166, 43)
        Me.TXT_FySteel.Name = "TXT_FySteel"
        Me.TXT_FySteel.Size = New System.Drawing.Size(70, 20)
        Me.TXT_FySteel.TabIndex = 35
        '
        'LAB_U_FySteel
        '
        Me.LAB_U_FySteel.Location = New System.Drawing.Point(240, 46)
        Me.LAB_U_FySteel.Name = "LAB_U_FySteel"
        Me.LAB_U_FySteel.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_FySteel.TabIndex = 36
        Me.LAB_U_FySteel.AutoSize = False
        Me.LAB_U_FySteel.Text = "ksi"
        '
        'LAB_ConcMat
        '
        Me.LAB_ConcMat.Location = New System.Drawing.Point(8, 70)
        Me.LAB_ConcMat.Name = "LAB_ConcMat"
        Me.LAB_ConcMat.Size = New System.Drawing.Size(110, 16)
        Me.LAB_ConcMat.TabIndex = 37
        Me.LAB_ConcMat.AutoSize = False
        Me.LAB_ConcMat.Text = "Concrete material"
        '
        'CBX_ConcMat
        '
        Me.CBX_ConcMat.Location = New System.Drawing.Point(120, 67)
        Me.CBX_ConcMat.Name = "CBX_ConcMat"
        Me.CBX_ConcMat.Size = New System.Drawing.Size(154, 21)
        Me.CBX_ConcMat.TabIndex = 38
        Me.CBX_ConcMat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBX_ConcMat.FormattingEnabled = True
        '
        'LAB_Fc
        '
        Me.LAB_Fc.Location = New System.Drawing.Point(8, 95)
        Me.LAB_Fc.Name = "LAB_Fc"
        Me.LAB_Fc.Size = New System.Drawing.Size(156, 16)
        Me.LAB_Fc.TabIndex = 39
        Me.LAB_Fc.AutoSize = False
        Me.LAB_Fc.Text = "Concrete f'c"
        '
        'TXT_Fc
        '
        Me.TXT_Fc.Location = New System.Drawing.Point(166, 92)
        Me.TXT_Fc.Name = "TXT_Fc"
        Me.TXT_Fc.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Fc.TabIndex = 40
        '
        'LAB_U_Fc
        '
        Me.LAB_U_Fc.Location = New System.Drawing.Point(240, 95)
        Me.LAB_U_Fc.Name = "LAB_U_Fc"
        Me.LAB_U_Fc.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_Fc.TabIndex = 41
        Me.LAB_U_Fc.AutoSize = False
        Me.LAB_U_Fc.Text = "ksi"
        '
        'LAB_RebarMat
        '
        Me.LAB_RebarMat.Location = New System.Drawing.Point(8, 119)
        Me.LAB_RebarMat.Name = "LAB_RebarMat"
        Me.LAB_RebarMat.Size = New System.Drawing.Size(110, 16)
        Me.LAB_RebarMat.TabIndex = 42
        Me.LAB_RebarMat.AutoSize = False
        Me.LAB_RebarMat.Text = "Rebar material"
        '
        'CBX_RebarMat
        '
        Me.CBX_RebarMat.Location = New System.Drawing.Point(120, 116)
        Me.CBX_RebarMat.Name = "CBX_RebarMat"
        Me.CBX_RebarMat.Size = New System.Drawing.Size(154, 21)
        Me.CBX_RebarMat.TabIndex = 43
        Me.CBX_RebarMat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBX_RebarMat.FormattingEnabled = True
        '
        'LAB_FyRebar
        '
        Me.LAB_FyRebar.Location = New System.Drawing.Point(8, 144)
        Me.LAB_FyRebar.Name = "LAB_FyRebar"
        Me.LAB_FyRebar.Size = New System.Drawing.Size(156, 16)
        Me.LAB_FyRebar.TabIndex = 44
        Me.LAB_FyRebar.AutoSize = False
        Me.LAB_FyRebar.Text = "Rebar Fy"
        '
        'TXT_FyRebar
        '
        Me.TXT_FyRebar.Location = New System.Drawing.Point(166, 141)
        Me.TXT_FyRebar.Name = "TXT_FyRebar"
        Me.TXT_FyRebar.Size = New System.Drawing.Size(70, 20)
        Me.TXT_FyRebar.TabIndex = 45
        '
        'LAB_U_FyRebar
        '
        Me.LAB_U_FyRebar.Location = New System.Drawing.Point(240, 144)
        Me.LAB_U_FyRebar.Name = "LAB_U_FyRebar"
        Me.LAB_U_FyRebar.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_FyRebar.TabIndex = 46
        Me.LAB_U_FyRebar.AutoSize = False
        Me.LAB_U_FyRebar.Text = "ksi"
        '
        'GRB_Mat
        '
        Me.GRB_Mat.Controls.Add(Me.LAB_SteelMat)
        Me.GRB_Mat.Controls.Add(Me.CBX_SteelMat)
        Me.GRB_Mat.Controls.Add(Me.LAB_FySteel)
        Me.GRB_Mat.Controls.Add(Me.TXT_FySteel)
        Me.GRB_Mat.Controls.Add(Me.LAB_U_FySteel)
        Me.GRB_Mat.Controls.Add(Me.LAB_ConcMat)
        Me.GRB_Mat.Controls.Add(Me.CBX_ConcMat)
        Me.GRB_Mat.Controls.Add(Me.LAB_Fc)
        Me.GRB_Mat.Controls.Add(Me.TXT_Fc)
        Me.GRB_Mat.Controls.Add(Me.LAB_U_Fc)
        Me.GRB_Mat.Controls.Add(Me.LAB_RebarMat)
        Me.GRB_Mat.Controls.Add(Me.CBX_RebarMat)
        Me.GRB_Mat.Controls.Add(Me.LAB_FyRebar)
        Me.GRB_Mat.Controls.Add(Me.TXT_FyRebar)
        Me.GRB_Mat.Controls.Add(Me.LAB_U_FyRebar)
        Me.GRB_Mat.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Mat.Location = New System.Drawing.Point(502, 2)
        Me.GRB_Mat.Name = "GRB_Mat"
        Me.GRB_Mat.Size = New System.Drawing.Size(290, 171)
        Me.GRB_Mat.TabIndex = 47
        Me.GRB_Mat.TabStop = False
        Me.GRB_Mat.Text = "Materials"
        '
        'BTNOk
        '
        Me.BTNOk.Id = "ef29fe21-f9b0-460d-a68b-90fb52ddf4f2"
        Me.BTNOk.Location = New System.Drawing.Point(632, 380)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(75, 23)
        Me.BTNOk.TabIndex = 48
        Me.BTNOk.Text = "OK"
        '
        'BTNCancel
        '
        Me.BTNCancel.Id = "0aed1914-c99c-440e-aa31-360701a88c62"
        Me.BTNCancel.Location = New System.Drawing.Point(712, 380)
        Me.BTNCancel.Name = "BTNCancel"
        Me.BTNCancel.Size = New System.Drawing.Size(75, 23)
        Me.BTNCancel.TabIndex = 49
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
        'FRM_WaleSections
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(796, 410)
        Me.Controls.Add(Me.BTNCancel)
        Me.Controls.Add(Me.BTNOk)
        Me.Controls.Add(Me.GRB_Mat)
        Me.Controls.Add(Me.GRB_Section)
        Me.Controls.Add(Me.GRB_List)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_WaleSections"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Wale Sections"
        Me.GRB_List.ResumeLayout(False)
        Me.GRB_List.PerformLayout()
        Me.GRB_Section.ResumeLayout(False)
        Me.GRB_Section.PerformLayout()
        Me.GRB_Mat.ResumeLayout(False)
        Me.GRB_Mat.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GRB_List As System.Windows.Forms.GroupBox
    Friend WithEvents LST_Wales As System.Windows.Forms.ListBox
    Friend WithEvents BTN_New As Elegant.Ui.Button
    Friend WithEvents BTN_Delete As Elegant.Ui.Button
    Friend WithEvents GRB_Section As System.Windows.Forms.GroupBox
    Friend WithEvents LAB_Name As System.Windows.Forms.Label
    Friend WithEvents TXT_Name As System.Windows.Forms.TextBox
    Friend WithEvents LAB_Type As System.Windows.Forms.Label
    Friend WithEvents CBX_Type As System.Windows.Forms.ComboBox
    Friend WithEvents CHK_IsChannel As System.Windows.Forms.CheckBox
    Friend WithEvents LAB_Section As System.Windows.Forms.Label
    Friend WithEvents CBX_Section As System.Windows.Forms.ComboBox
    Friend WithEvents CHK_UseMultipleBeams As System.Windows.Forms.CheckBox
    Friend WithEvents LAB_nBeams As System.Windows.Forms.Label
    Friend WithEvents TXT_nBeams As System.Windows.Forms.TextBox
    Friend WithEvents LAB_D As System.Windows.Forms.Label
    Friend WithEvents TXT_D As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_D As System.Windows.Forms.Label
    Friend WithEvents LAB_Bf As System.Windows.Forms.Label
    Friend WithEvents TXT_Bf As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Bf As System.Windows.Forms.Label
    Friend WithEvents LAB_Cclear As System.Windows.Forms.Label
    Friend WithEvents TXT_Cclear As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Cclear As System.Windows.Forms.Label
    Friend WithEvents LAB_Beta As System.Windows.Forms.Label
    Friend WithEvents TXT_Beta As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Beta As System.Windows.Forms.Label
    Friend WithEvents CHK_Auto_Angle As System.Windows.Forms.CheckBox
    Friend WithEvents CHK_Auto_Internal As System.Windows.Forms.CheckBox
    Friend WithEvents CHK_InclineWithTiebacks As System.Windows.Forms.CheckBox
    Friend WithEvents CHK_IsCapBeam As System.Windows.Forms.CheckBox
    Friend WithEvents GRB_Mat As System.Windows.Forms.GroupBox
    Friend WithEvents LAB_SteelMat As System.Windows.Forms.Label
    Friend WithEvents CBX_SteelMat As System.Windows.Forms.ComboBox
    Friend WithEvents LAB_FySteel As System.Windows.Forms.Label
    Friend WithEvents TXT_FySteel As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_FySteel As System.Windows.Forms.Label
    Friend WithEvents LAB_ConcMat As System.Windows.Forms.Label
    Friend WithEvents CBX_ConcMat As System.Windows.Forms.ComboBox
    Friend WithEvents LAB_Fc As System.Windows.Forms.Label
    Friend WithEvents TXT_Fc As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Fc As System.Windows.Forms.Label
    Friend WithEvents LAB_RebarMat As System.Windows.Forms.Label
    Friend WithEvents CBX_RebarMat As System.Windows.Forms.ComboBox
    Friend WithEvents LAB_FyRebar As System.Windows.Forms.Label
    Friend WithEvents TXT_FyRebar As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_FyRebar As System.Windows.Forms.Label
    Friend WithEvents BTNOk As Elegant.Ui.Button
    Friend WithEvents BTNCancel As Elegant.Ui.Button
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents FormFrameSkinner1 As Elegant.Ui.FormFrameSkinner
End Class
