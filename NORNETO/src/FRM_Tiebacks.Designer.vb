<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_Tiebacks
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
        Me.LST_Tiebacks = New System.Windows.Forms.ListBox()
        Me.BTN_New = New Elegant.Ui.Button()
        Me.BTN_Delete = New Elegant.Ui.Button()
        Me.GRB_Strand = New System.Windows.Forms.GroupBox()
        Me.LAB_Name = New System.Windows.Forms.Label()
        Me.TXT_Name = New System.Windows.Forms.TextBox()
        Me.LAB_Type = New System.Windows.Forms.Label()
        Me.CBX_Type = New System.Windows.Forms.ComboBox()
        Me.LAB_RebarMat = New System.Windows.Forms.Label()
        Me.CBX_RebarMat = New System.Windows.Forms.ComboBox()
        Me.LAB_Nstrands = New System.Windows.Forms.Label()
        Me.TXT_Nstrands = New System.Windows.Forms.TextBox()
        Me.LAB_Dstrand = New System.Windows.Forms.Label()
        Me.TXT_Dstrand = New System.Windows.Forms.TextBox()
        Me.LAB_U_Dstrand = New System.Windows.Forms.Label()
        Me.LAB_Dinternal = New System.Windows.Forms.Label()
        Me.TXT_Dinternal = New System.Windows.Forms.TextBox()
        Me.LAB_U_Dinternal = New System.Windows.Forms.Label()
        Me.LAB_Astrand = New System.Windows.Forms.Label()
        Me.TXT_Astrand = New System.Windows.Forms.TextBox()
        Me.LAB_U_Astrand = New System.Windows.Forms.Label()
        Me.LAB_Afree = New System.Windows.Forms.Label()
        Me.TXT_Afree = New System.Windows.Forms.TextBox()
        Me.LAB_U_Afree = New System.Windows.Forms.Label()
        Me.LAB_Fy = New System.Windows.Forms.Label()
        Me.TXT_Fy = New System.Windows.Forms.TextBox()
        Me.LAB_U_Fy = New System.Windows.Forms.Label()
        Me.LAB_Efree = New System.Windows.Forms.Label()
        Me.TXT_Efree = New System.Windows.Forms.TextBox()
        Me.LAB_U_Efree = New System.Windows.Forms.Label()
        Me.LAB_AllSTR = New System.Windows.Forms.Label()
        Me.TXT_AllSTR = New System.Windows.Forms.TextBox()
        Me.LAB_Fmax = New System.Windows.Forms.Label()
        Me.TXT_Fmax = New System.Windows.Forms.TextBox()
        Me.LAB_U_Fmax = New System.Windows.Forms.Label()
        Me.LAB_Fall = New System.Windows.Forms.Label()
        Me.TXT_Fall = New System.Windows.Forms.TextBox()
        Me.LAB_U_Fall = New System.Windows.Forms.Label()
        Me.CHK_IsPressured = New System.Windows.Forms.CheckBox()
        Me.LAB_Pressure = New System.Windows.Forms.Label()
        Me.TXT_Pressure = New System.Windows.Forms.TextBox()
        Me.LAB_U_Pressure = New System.Windows.Forms.Label()
        Me.GRB_Fix = New System.Windows.Forms.GroupBox()
        Me.LAB_ConcMat = New System.Windows.Forms.Label()
        Me.CBX_ConcMat = New System.Windows.Forms.ComboBox()
        Me.LAB_Dfix = New System.Windows.Forms.Label()
        Me.TXT_Dfix = New System.Windows.Forms.TextBox()
        Me.LAB_U_Dfix = New System.Windows.Forms.Label()
        Me.LAB_Afix = New System.Windows.Forms.Label()
        Me.TXT_Afix = New System.Windows.Forms.TextBox()
        Me.LAB_U_Afix = New System.Windows.Forms.Label()
        Me.LAB_Fc = New System.Windows.Forms.Label()
        Me.TXT_Fc = New System.Windows.Forms.TextBox()
        Me.LAB_U_Fc = New System.Windows.Forms.Label()
        Me.LAB_Efix = New System.Windows.Forms.Label()
        Me.TXT_Efix = New System.Windows.Forms.TextBox()
        Me.LAB_U_Efix = New System.Windows.Forms.Label()
        Me.LAB_FSgeo = New System.Windows.Forms.Label()
        Me.TXT_FSgeo = New System.Windows.Forms.TextBox()
        Me.CHK_UserGeoCap = New System.Windows.Forms.CheckBox()
        Me.LAB_FmaxGEO = New System.Windows.Forms.Label()
        Me.TXT_FmaxGEO = New System.Windows.Forms.TextBox()
        Me.LAB_U_FmaxGEO = New System.Windows.Forms.Label()
        Me.LAB_FallGEO = New System.Windows.Forms.Label()
        Me.TXT_FallGEO = New System.Windows.Forms.TextBox()
        Me.LAB_U_FallGEO = New System.Windows.Forms.Label()
        Me.LAB_BarName = New System.Windows.Forms.Label()
        Me.TXT_BarName = New System.Windows.Forms.TextBox()
        Me.LAB_Manufacturer = New System.Windows.Forms.Label()
        Me.TXT_Manufacturer = New System.Windows.Forms.TextBox()
        Me.BTNOk = New Elegant.Ui.Button()
        Me.BTNCancel = New Elegant.Ui.Button()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.FormFrameSkinner1 = New Elegant.Ui.FormFrameSkinner()
        Me.GRB_List.SuspendLayout()
        Me.GRB_Strand.SuspendLayout()
        Me.GRB_Fix.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LST_Tiebacks
        '
        Me.LST_Tiebacks.Location = New System.Drawing.Point(8, 18)
        Me.LST_Tiebacks.Name = "LST_Tiebacks"
        Me.LST_Tiebacks.Size = New System.Drawing.Size(164, 316)
        Me.LST_Tiebacks.TabIndex = 1
        Me.LST_Tiebacks.FormattingEnabled = True
        Me.LST_Tiebacks.HorizontalScrollbar = True
        '
        'BTN_New
        '
        Me.BTN_New.Id = "32f117aa-4732-4d1c-acb8-21200d9b2ce0"
        Me.BTN_New.Location = New System.Drawing.Point(8, 338)
        Me.BTN_New.Name = "BTN_New"
        Me.BTN_New.Size = New System.Drawing.Size(164, 23)
        Me.BTN_New.TabIndex = 2
        Me.BTN_New.Text = "New tieback section"
        '
        'BTN_Delete
        '
        Me.BTN_Delete.Id = "3ad839c6-96b3-4be2-a7c1-b472846e6f17"
        Me.BTN_Delete.Location = New System.Drawing.Point(8, 365)
        Me.BTN_Delete.Name = "BTN_Delete"
        Me.BTN_Delete.Size = New System.Drawing.Size(164, 23)
        Me.BTN_Delete.TabIndex = 3
        Me.BTN_Delete.Text = "Delete tieback section"
        '
        'GRB_List
        '
        Me.GRB_List.Controls.Add(Me.LST_Tiebacks)
        Me.GRB_List.Controls.Add(Me.BTN_New)
        Me.GRB_List.Controls.Add(Me.BTN_Delete)
        Me.GRB_List.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_List.Location = New System.Drawing.Point(4, 2)
        Me.GRB_List.Name = "GRB_List"
        Me.GRB_List.Size = New System.Drawing.Size(180, 398)
        Me.GRB_List.TabIndex = 4
        Me.GRB_List.TabStop = False
        Me.GRB_List.Text = "Tieback sections"
        '
        'LAB_Name
        '
        Me.LAB_Name.Location = New System.Drawing.Point(8, 21)
        Me.LAB_Name.Name = "LAB_Name"
        Me.LAB_Name.Size = New System.Drawing.Size(210, 16)
        Me.LAB_Name.TabIndex = 5
        Me.LAB_Name.AutoSize = False
        Me.LAB_Name.Text = "Name"
        '
        'TXT_Name
        '
        Me.TXT_Name.Location = New System.Drawing.Point(220, 18)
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
        Me.LAB_Type.Text = "Tendon type"
        '
        'CBX_Type
        '
        Me.CBX_Type.Location = New System.Drawing.Point(120, 42)
        Me.CBX_Type.Name = "CBX_Type"
        Me.CBX_Type.Size = New System.Drawing.Size(164, 21)
        Me.CBX_Type.TabIndex = 8
        Me.CBX_Type.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBX_Type.FormattingEnabled = True
        '
        'LAB_RebarMat
        '
        Me.LAB_RebarMat.Location = New System.Drawing.Point(8, 70)
        Me.LAB_RebarMat.Name = "LAB_RebarMat"
        Me.LAB_RebarMat.Size = New System.Drawing.Size(110, 16)
        Me.LAB_RebarMat.TabIndex = 9
        Me.LAB_RebarMat.AutoSize = False
        Me.LAB_RebarMat.Text = "Steel material"
        '
        'CBX_RebarMat
        '
        Me.CBX_RebarMat.Location = New System.Drawing.Point(120, 67)
        Me.CBX_RebarMat.Name = "CBX_RebarMat"
        Me.CBX_RebarMat.Size = New System.Drawing.Size(164, 21)
        Me.CBX_RebarMat.TabIndex = 10
        Me.CBX_RebarMat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBX_RebarMat.FormattingEnabled = True
        '
        'LAB_Nstrands
        '
        Me.LAB_Nstrands.Location = New System.Drawing.Point(8, 95)
        Me.LAB_Nstrands.Name = "LAB_Nstrands"
        Me.LAB_Nstrands.Size = New System.Drawing.Size(210, 16)
        Me.LAB_Nstrands.TabIndex = 11
        Me.LAB_Nstrands.AutoSize = False
        Me.LAB_Nstrands.Text = "Number of strands/bars"
        '
        'TXT_Nstrands
        '
        Me.TXT_Nstrands.Location = New System.Drawing.Point(220, 92)
        Me.TXT_Nstrands.Name = "TXT_Nstrands"
        Me.TXT_Nstrands.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Nstrands.TabIndex = 12
        '
        'LAB_Dstrand
        '
        Me.LAB_Dstrand.Location = New System.Drawing.Point(8, 119)
        Me.LAB_Dstrand.Name = "LAB_Dstrand"
        Me.LAB_Dstrand.Size = New System.Drawing.Size(166, 16)
        Me.LAB_Dstrand.TabIndex = 13
        Me.LAB_Dstrand.AutoSize = False
        Me.LAB_Dstrand.Text = "Strand/bar diameter"
        '
        'TXT_Dstrand
        '
        Me.TXT_Dstrand.Location = New System.Drawing.Point(176, 116)
        Me.TXT_Dstrand.Name = "TXT_Dstrand"
        Me.TXT_Dstrand.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Dstrand.TabIndex = 14
        '
        'LAB_U_Dstrand
        '
        Me.LAB_U_Dstrand.Location = New System.Drawing.Point(250, 119)
        Me.LAB_U_Dstrand.Name = "LAB_U_Dstrand"
        Me.LAB_U_Dstrand.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_Dstrand.TabIndex = 15
        Me.LAB_U_Dstrand.AutoSize = False
        Me.LAB_U_Dstrand.Text = "in"
        '
        'LAB_Dinternal
        '
        Me.LAB_Dinternal.Location = New System.Drawing.Point(8, 143)
        Me.LAB_Dinternal.Name = "LAB_Dinternal"
        Me.LAB_Dinternal.Size = New System.Drawing.Size(166, 16)
        Me.LAB_Dinternal.TabIndex = 16
        Me.LAB_Dinternal.AutoSize = False
        Me.LAB_Dinternal.Text = "Internal diameter"
        '
        'TXT_Dinternal
        '
        Me.TXT_Dinternal.Location = New System.Drawing.Point(176, 140)
        Me.TXT_Dinternal.Name = "TXT_Dinternal"
        Me.TXT_Dinternal.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Dinternal.TabIndex = 17
        '
        'LAB_U_Dinternal
        '
        Me.LAB_U_Dinternal.Location = New System.Drawing.Point(250, 143)
        Me.LAB_U_Dinternal.Name = "LAB_U_Dinternal"
        Me.LAB_U_Dinternal.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_Dinternal.TabIndex = 18
        Me.LAB_U_Dinternal.AutoSize = False
        Me.LAB_U_Dinternal.Text = "in"
        '
        'LAB_Astrand
        '
        Me.LAB_Astrand.Location = New System.Drawing.Point(8, 167)
        Me.LAB_Astrand.Name = "LAB_Astrand"
        Me.LAB_Astrand.Size = New System.Drawing.Size(166, 16)
        Me.LAB_Astrand.TabIndex = 19
        Me.LAB_Astrand.AutoSize = False
        Me.LAB_Astrand.Text = "Area of one strand"
        '
        'TXT_Astrand
        '
        Me.TXT_Astrand.Location = New System.Drawing.Point(176, 164)
        Me.TXT_Astrand.Name = "TXT_Astrand"
        Me.TXT_Astrand.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Astrand.TabIndex = 20
        '
        'LAB_U_Astrand
        '
        Me.LAB_U_Astrand.Location = New System.Drawing.Point(250, 167)
        Me.LAB_U_Astrand.Name = "LAB_U_Astrand"
        Me.LAB_U_Astrand.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_Astrand.TabIndex = 21
        Me.LAB_U_Astrand.AutoSize = False
        Me.LAB_U_Astrand.Text = "in^2"
        '
        'LAB_Afree
        '
        Me.LAB_Afree.Location = New System.Drawing.Point(8, 191)
        Me.LAB_Afree.Name = "LAB_Afree"
        Me.LAB_Afree.Size = New System.Drawing.Size(166, 16)
        Me.LAB_Afree.TabIndex = 22
        Me.LAB_Afree.AutoSize = False
        Me.LAB_Afree.Text = "Total steel area"
        '
        'TXT_Afree
        '
        Me.TXT_Afree.Location = New System.Drawing.Point(176, 188)
        Me.TXT_Afree.Name = "TXT_Afree"
        Me.TXT_Afree.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Afree.TabIndex = 23
        Me.TXT_Afree.ReadOnly = True
        '
        'LAB_U_Afree
        '
        Me.LAB_U_Afree.Location = New System.Drawing.Point(250, 191)
        Me.LAB_U_Afree.Name = "LAB_U_Afree"
        Me.LAB_U_Afree.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_Afree.TabIndex = 24
        Me.LAB_U_Afree.AutoSize = False
        Me.LAB_U_Afree.Text = "in^2"
        '
        'LAB_Fy
        '
        Me.LAB_Fy.Location = New System.Drawing.Point(8, 215)
        Me.LAB_Fy.Name = "LAB_Fy"
        Me.LAB_Fy.Size = New System.Drawing.Size(166, 16)
        Me.LAB_Fy.TabIndex = 25
        Me.LAB_Fy.AutoSize = False
        Me.LAB_Fy.Text = "Yield stress Fy"
        '
        'TXT_Fy
        '
        Me.TXT_Fy.Location = New System.Drawing.Point(176, 212)
        Me.TXT_Fy.Name = "TXT_Fy"
        Me.TXT_Fy.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Fy.TabIndex = 26
        '
        'LAB_U_Fy
        '
        Me.LAB_U_Fy.Location = New System.Drawing.Point(250, 215)
        Me.LAB_U_Fy.Name = "LAB_U_Fy"
        Me.LAB_U_Fy.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_Fy.TabIndex = 27
        Me.LAB_U_Fy.AutoSize = False
        Me.LAB_U_Fy.Text = "ksi"
        '
        'LAB_Efree
        '
        Me.LAB_Efree.Location = New System.Drawing.Point(8, 239)
        Me.LAB_Efree.Name = "LAB_Efree"
        Me.LAB_Efree.Size = New System.Drawing.Size(166, 16)
        Me.LAB_Efree.TabIndex = 28
        Me.LAB_Efree.AutoSize = False
        Me.LAB_Efree.Text = "Steel modulus E"
        '
        'TXT_Efree
        '
        Me.TXT_Efree.Location = New System.Drawing.Point(176, 236)
        Me.TXT_Efree.Name = "TXT_Efree"
        Me.TXT_Efree.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Efree.TabIndex = 29
        '
        'LAB_U_Efree
        '
        Me.LAB_U_Efree.Location = New System.Drawing.Point(250, 239)
        Me.LAB_U_Efree.Name = "LAB_U_Efree"
        Me.LAB_U_Efree.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_Efree.TabIndex = 30
        Me.LAB_U_Efree.AutoSize = False
        Me.LAB_U_Efree.Text = "ksi"
        '
        'LAB_AllSTR
        '
        Me.LAB_AllSTR.Location = New System.Drawing.Point(8, 263)
        Me.LAB_AllSTR.Name = "LAB_AllSTR"
        Me.LAB_AllSTR.Size = New System.Drawing.Size(210, 16)
        Me.LAB_AllSTR.TabIndex = 31
        Me.LAB_AllSTR.AutoSize = False
        Me.LAB_AllSTR.Text = "Allowable ratio of capacity"
        '
        'TXT_AllSTR
        '
        Me.TXT_AllSTR.Location = New System.Drawing.Point(220, 260)
        Me.TXT_AllSTR.Name = "TXT_AllSTR"
        Me.TXT_AllSTR.Size = New System.Drawing.Size(70, 20)
        Me.TXT_AllSTR.TabIndex = 32
        '
        'LAB_Fmax
        '
        Me.LAB_Fmax.Location = New System.Drawing.Point(8, 287)
        Me.LAB_Fmax.Name = "LAB_Fmax"
        Me.LAB_Fmax.Size = New System.Drawing.Size(166, 16)
        Me.LAB_Fmax.TabIndex = 33
        Me.LAB_Fmax.AutoSize = False
        Me.LAB_Fmax.Text = "Ultimate capacity"
        '
        'TXT_Fmax
        '
        Me.TXT_Fmax.Location = New System.Drawing.Point(176, 284)
        Me.TXT_Fmax.Name = "TXT_Fmax"
        Me.TXT_Fmax.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Fmax.TabIndex = 34
        Me.TXT_Fmax.ReadOnly = True
        '
        'LAB_U_Fmax
        '
        Me.LAB_U_Fmax.Location = New System.Drawing.Point(250, 287)
        Me.LAB_U_Fmax.Name = "LAB_U_Fmax"
        Me.LAB_U_Fmax.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_Fmax.TabIndex = 35
        Me.LAB_U_Fmax.AutoSize = False
        Me.LAB_U_Fmax.Text = "k"
        '
        'LAB_Fall
        '
        Me.LAB_Fall.Location = New System.Drawing.Point(8, 311)
        Me.LAB_Fall.Name = "LAB_Fall"
        Me.LAB_Fall.Size = New System.Drawing.Size(166, 16)
        Me.LAB_Fall.TabIndex = 36
        Me.LAB_Fall.AutoSize = False
        Me.LAB_Fall.Text = "Allowable capacity"
        '
        'TXT_Fall
        '
        Me.TXT_Fall.Location = New System.Drawing.Point(176, 308)
        Me.TXT_Fall.Name = "TXT_Fall"
        Me.TXT_Fall.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Fall.TabIndex = 37
        Me.TXT_Fall.ReadOnly = True
        '
        'LAB_U_Fall
        '
        Me.LAB_U_Fall.Location = New System.Drawing.Point(250, 311)
        Me.LAB_U_Fall.Name = "LAB_U_Fall"
        Me.LAB_U_Fall.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_Fall.TabIndex = 38
        Me.LAB_U_Fall.AutoSize = False
        Me.LAB_U_Fall.Text = "k"
        '
        'CHK_IsPressured
        '
        Me.CHK_IsPressured.Location = New System.Drawing.Point(8, 332)
        Me.CHK_IsPressured.Name = "CHK_IsPressured"
        Me.CHK_IsPressured.Size = New System.Drawing.Size(284, 20)
        Me.CHK_IsPressured.TabIndex = 39
        Me.CHK_IsPressured.Text = "Prestressed tieback"
        Me.CHK_IsPressured.UseVisualStyleBackColor = True
        '
        'LAB_Pressure
        '
        Me.LAB_Pressure.Location = New System.Drawing.Point(8, 357)
        Me.LAB_Pressure.Name = "LAB_Pressure"
        Me.LAB_Pressure.Size = New System.Drawing.Size(166, 16)
        Me.LAB_Pressure.TabIndex = 40
        Me.LAB_Pressure.AutoSize = False
        Me.LAB_Pressure.Text = "Prestress"
        '
        'TXT_Pressure
        '
        Me.TXT_Pressure.Location = New System.Drawing.Point(176, 354)
        Me.TXT_Pressure.Name = "TXT_Pressure"
        Me.TXT_Pressure.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Pressure.TabIndex = 41
        '
        'LAB_U_Pressure
        '
        Me.LAB_U_Pressure.Location = New System.Drawing.Point(250, 357)
        Me.LAB_U_Pressure.Name = "LAB_U_Pressure"
        Me.LAB_U_Pressure.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_Pressure.TabIndex = 42
        Me.LAB_U_Pressure.AutoSize = False
        Me.LAB_U_Pressure.Text = "ksf"
        '
        'GRB_Strand
        '
        Me.GRB_Strand.Controls.Add(Me.LAB_Name)
        Me.GRB_Strand.Controls.Add(Me.TXT_Name)
        Me.GRB_Strand.Controls.Add(Me.LAB_Type)
        Me.GRB_Strand.Controls.Add(Me.CBX_Type)
        Me.GRB_Strand.Controls.Add(Me.LAB_RebarMat)
        Me.GRB_Strand.Controls.Add(Me.CBX_RebarMat)
        Me.GRB_Strand.Controls.Add(Me.LAB_Nstrands)
        Me.GRB_Strand.Controls.Add(Me.TXT_Nstrands)
        Me.GRB_Strand.Controls.Add(Me.LAB_Dstrand)
        Me.GRB_Strand.Controls.Add(Me.TXT_Dstrand)
        Me.GRB_Strand.Controls.Add(Me.LAB_U_Dstrand)
        Me.GRB_Strand.Controls.Add(Me.LAB_Dinternal)
        Me.GRB_Strand.Controls.Add(Me.TXT_Dinternal)
        Me.GRB_Strand.Controls.Add(Me.LAB_U_Dinternal)
        Me.GRB_Strand.Controls.Add(Me.LAB_Astrand)
        Me.GRB_Strand.Controls.Add(Me.TXT_Astrand)
        Me.GRB_Strand.Controls.Add(Me.LAB_U_Astrand)
        Me.GRB_Strand.Controls.Add(Me.LAB_Afree)
        Me.GRB_Strand.Controls.Add(Me.TXT_Afree)
        Me.GRB_Strand.Controls.Add(Me.LAB_U_Afree)
        Me.GRB_Strand.Controls.Add(Me.LAB_Fy)
        Me.GRB_Strand.Controls.Add(Me.TXT_Fy)
        Me.GRB_Strand.Controls.Add(Me.LAB_U_Fy)
        Me.GRB_Strand.Controls.Add(Me.LAB_Efree)
        Me.GRB_Strand.Controls.Add(Me.TXT_Efree)
        Me.GRB_Strand.Controls.Add(Me.LAB_U_Efree)
        Me.GRB_Strand.Controls.Add(Me.LAB_AllSTR)
        Me.GRB_Strand.Controls.Add(Me.TXT_AllSTR)
        Me.GRB_Strand.Controls.Add(Me.LAB_Fmax)
        Me.GRB_Strand.Controls.Add(Me.TXT_Fmax)
        Me.GRB_Strand.Controls.Add(Me.LAB_U_Fmax)
        Me.GRB_Strand.Controls.Add(Me.LAB_Fall)
        Me.GRB_Strand.Controls.Add(Me.TXT_Fall)
        Me.GRB_Strand.Controls.Add(Me.LAB_U_Fall)
        Me.GRB_Strand.Controls.Add(Me.CHK_IsPressured)
        Me.GRB_Strand.Controls.Add(Me.LAB_Pressure)
        Me.GRB_Strand.Controls.Add(Me.TXT_Pressure)
        Me.GRB_Strand.Controls.Add(Me.LAB_U_Pressure)
        Me.GRB_Strand.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Strand.Location = New System.Drawing.Point(188, 2)
        Me.GRB_Strand.Name = "GRB_Strand"
        Me.GRB_Strand.Size = New System.Drawing.Size(300, 384)
        Me.GRB_Strand.TabIndex = 43
        Me.GRB_Strand.TabStop = False
        Me.GRB_Strand.Text = "Tendon (free length)"
        '
        'LAB_ConcMat
        '
        Me.LAB_ConcMat.Location = New System.Drawing.Point(8, 21)
        Me.LAB_ConcMat.Name = "LAB_ConcMat"
        Me.LAB_ConcMat.Size = New System.Drawing.Size(110, 16)
        Me.LAB_ConcMat.TabIndex = 44
        Me.LAB_ConcMat.AutoSize = False
        Me.LAB_ConcMat.Text = "Grout material"
        '
        'CBX_ConcMat
        '
        Me.CBX_ConcMat.Location = New System.Drawing.Point(120, 18)
        Me.CBX_ConcMat.Name = "CBX_ConcMat"
        Me.CBX_ConcMat.Size = New System.Drawing.Size(164, 21)
        Me.CBX_ConcMat.TabIndex = 45
        Me.CBX_ConcMat.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CBX_ConcMat.FormattingEnabled = True
        '
        'LAB_Dfix
        '
        Me.LAB_Dfix.Location = New System.Drawing.Point(8, 46)
        Me.LAB_Dfix.Name = "LAB_Dfix"
        Me.LAB_Dfix.Size = New System.Drawing.Size(166, 16)
        Me.LAB_Dfix.TabIndex = 46
        Me.LAB_Dfix.AutoSize = False
        Me.LAB_Dfix.Text = "Fixed body diameter"
        '
        'TXT_Dfix
        '
        Me.TXT_Dfix.Location = New System.Drawing.Point(176, 43)
        Me.TXT_Dfix.Name = "TXT_Dfix"
        Me.TXT_Dfix.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Dfix.TabIndex = 47
        '
        'LAB_U_Dfix
        '
        Me.LAB_U_Dfix.Location = New System.Drawing.Point(250, 46)
        Me.LAB_U_Dfix.Name = "LAB_U_Dfix"
        Me.LAB_U_Dfix.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_Dfix.TabIndex = 48
        Me.LAB_U_Dfix.AutoSize = False
        Me.LAB_U_Dfix.Text = "in"
        '
        'LAB_Afix
        '
        Me.LAB_Afix.Location = New System.Drawing.Point(8, 70)
        Me.LAB_Afix.Name = "LAB_Afix"
        Me.LAB_Afix.Size = New System.Drawing.Size(166, 16)
        Me.LAB_Afix.TabIndex = 49
        Me.LAB_Afix.AutoSize = False
        Me.LAB_Afix.Text = "Fixed body area"
        '
        'TXT_Afix
        '
        Me.TXT_Afix.Location = New System.Drawing.Point(176, 67)
        Me.TXT_Afix.Name = "TXT_Afix"
        Me.TXT_Afix.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Afix.TabIndex = 50
        Me.TXT_Afix.ReadOnly = True
        '
        'LAB_U_Afix
        '
        Me.LAB_U_Afix.Location = New System.Drawing.Point(250, 70)
        Me.LAB_U_Afix.Name = "LAB_U_Afix"
        Me.LAB_U_Afix.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_Afix.TabIndex = 51
        Me.LAB_U_Afix.AutoSize = False
        Me.LAB_U_Afix.Text = "in^2"
        '
        'LAB_Fc
        '
        Me.LAB_Fc.Location = New System.Drawing.Point(8, 94)
        Me.LAB_Fc.Name = "LAB_Fc"
        Me.LAB_Fc.Size = New System.Drawing.Size(166, 16)
        Me.LAB_Fc.TabIndex = 52
        Me.LAB_Fc.AutoSize = False
        Me.LAB_Fc.Text = "Grout strength f'c"
        '
        'TXT_Fc
        '
        Me.TXT_Fc.Location = New System.Drawing.Point(176, 91)
        Me.TXT_Fc.Name = "TXT_Fc"
        Me.TXT_Fc.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Fc.TabIndex = 53
        '
        'LAB_U_Fc
        '
        Me.LAB_U_Fc.Location = New System.Drawing.Point(250, 94)
        Me.LAB_U_Fc.Name = "LAB_U_Fc"
        Me.LAB_U_Fc.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_Fc.TabIndex = 54
        Me.LAB_U_Fc.AutoSize = False
        Me.LAB_U_Fc.Text = "ksi"
        '
        'LAB_Efix
        '
        Me.LAB_Efix.Location = New System.Drawing.Point(8, 118)
        Me.LAB_Efix.Name = "LAB_Efix"
        Me.LAB_Efix.Size = New System.Drawing.Size(166, 16)
        Me.LAB_Efix.TabIndex = 55
        Me.LAB_Efix.AutoSize = False
        Me.LAB_Efix.Text = "Grout modulus E"
        '
        'TXT_Efix
        '
        Me.TXT_Efix.Location = New System.Drawing.Point(176, 115)
        Me.TXT_Efix.Name = "TXT_Efix"
        Me.TXT_Efix.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Efix.TabIndex = 56
        '
        'LAB_U_Efix
        '
        Me.LAB_U_Efix.Location = New System.Drawing.Point(250, 118)
        Me.LAB_U_Efix.Name = "LAB_U_Efix"
        Me.LAB_U_Efix.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_Efix.TabIndex = 57
        Me.LAB_U_Efix.AutoSize = False
        Me.LAB_U_Efix.Text = "ksi"
        '
        'LAB_FSgeo
        '
        Me.LAB_FSgeo.Location = New System.Drawing.Point(8, 142)
        Me.LAB_FSgeo.Name = "LAB_FSgeo"
        Me.LAB_FSgeo.Size = New System.Drawing.Size(210, 16)
        Me.LAB_FSgeo.TabIndex = 58
        Me.LAB_FSgeo.AutoSize = False
        Me.LAB_FSgeo.Text = "Geotechnical safety factor"
        '
        'TXT_FSgeo
        '
        Me.TXT_FSgeo.Location = New System.Drawing.Point(220, 139)
        Me.TXT_FSgeo.Name = "TXT_FSgeo"
        Me.TXT_FSgeo.Size = New System.Drawing.Size(70, 20)
        Me.TXT_FSgeo.TabIndex = 59
        '
        'CHK_UserGeoCap
        '
        Me.CHK_UserGeoCap.Location = New System.Drawing.Point(8, 163)
        Me.CHK_UserGeoCap.Name = "CHK_UserGeoCap"
        Me.CHK_UserGeoCap.Size = New System.Drawing.Size(284, 20)
        Me.CHK_UserGeoCap.TabIndex = 60
        Me.CHK_UserGeoCap.Text = "User defined geotechnical capacity"
        Me.CHK_UserGeoCap.UseVisualStyleBackColor = True
        '
        'LAB_FmaxGEO
        '
        Me.LAB_FmaxGEO.Location = New System.Drawing.Point(8, 188)
        Me.LAB_FmaxGEO.Name = "LAB_FmaxGEO"
        Me.LAB_FmaxGEO.Size = New System.Drawing.Size(166, 16)
        Me.LAB_FmaxGEO.TabIndex = 61
        Me.LAB_FmaxGEO.AutoSize = False
        Me.LAB_FmaxGEO.Text = "Ultimate geotechnical capacity"
        '
        'TXT_FmaxGEO
        '
        Me.TXT_FmaxGEO.Location = New System.Drawing.Point(176, 185)
        Me.TXT_FmaxGEO.Name = "TXT_FmaxGEO"
        Me.TXT_FmaxGEO.Size = New System.Drawing.Size(70, 20)
        Me.TXT_FmaxGEO.TabIndex = 62
        '
        'LAB_U_FmaxGEO
        '
        Me.LAB_U_FmaxGEO.Location = New System.Drawing.Point(250, 188)
        Me.LAB_U_FmaxGEO.Name = "LAB_U_FmaxGEO"
        Me.LAB_U_FmaxGEO.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_FmaxGEO.TabIndex = 63
        Me.LAB_U_FmaxGEO.AutoSize = False
        Me.LAB_U_FmaxGEO.Text = "k"
        '
        'LAB_FallGEO
        '
        Me.LAB_FallGEO.Location = New System.Drawing.Point(8, 212)
        Me.LAB_FallGEO.Name = "LAB_FallGEO"
        Me.LAB_FallGEO.Size = New System.Drawing.Size(166, 16)
        Me.LAB_FallGEO.TabIndex = 64
        Me.LAB_FallGEO.AutoSize = False
        Me.LAB_FallGEO.Text = "Allowable geotechnical capacity"
        '
        'TXT_FallGEO
        '
        Me.TXT_FallGEO.Location = New System.Drawing.Point(176, 209)
        Me.TXT_FallGEO.Name = "TXT_FallGEO"
        Me.TXT_FallGEO.Size = New System.Drawing.Size(70, 20)
        Me.TXT_FallGEO.TabIndex = 65
        '
        'LAB_U_FallGEO
        '
        Me.LAB_U_FallGEO.Location = New System.Drawing.Point(250, 212)
        Me.LAB_U_FallGEO.Name = "LAB_U_FallGEO"
        Me.LAB_U_FallGEO.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_FallGEO.TabIndex = 66
        Me.LAB_U_FallGEO.AutoSize = False
        Me.LAB_U_FallGEO.Text = "k"
        '
        'LAB_BarName
        '
        Me.LAB_BarName.Location = New System.Drawing.Point(8, 236)
        Me.LAB_BarName.Name = "LAB_BarName"
        Me.LAB_BarName.Size = New System.Drawing.Size(210, 16)
        Me.LAB_BarName.TabIndex = 67
        Me.LAB_BarName.AutoSize = False
        Me.LAB_BarName.Text = "Bar designation"
        '
        'TXT_BarName
        '
        Me.TXT_BarName.Location = New System.Drawing.Point(220, 233)
        Me.TXT_BarName.Name = "TXT_BarName"
        Me.TXT_BarName.Size = New System.Drawing.Size(70, 20)
        Me.TXT_BarName.TabIndex = 68
        '
        'LAB_Manufacturer
        '
        Me.LAB_Manufacturer.Location = New System.Drawing.Point(8, 260)
        Me.LAB_Manufacturer.Name = "LAB_Manufacturer"
        Me.LAB_Manufacturer.Size = New System.Drawing.Size(210, 16)
        Me.LAB_Manufacturer.TabIndex = 69
        Me.LAB_Manufacturer.AutoSize = False
        Me.LAB_Manufacturer.Text = "Manufacturer"
        '
        'TXT_Manufacturer
        '
        Me.TXT_Manufacturer.Location = New System.Drawing.Point(220, 257)
        Me.TXT_Manufacturer.Name = "TXT_Manufacturer"
        Me.TXT_Manufacturer.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Manufacturer.TabIndex = 70
        '
        'GRB_Fix
        '
        Me.GRB_Fix.Controls.Add(Me.LAB_ConcMat)
        Me.GRB_Fix.Controls.Add(Me.CBX_ConcMat)
        Me.GRB_Fix.Controls.Add(Me.LAB_Dfix)
        Me.GRB_Fix.Controls.Add(Me.TXT_Dfix)
        Me.GRB_Fix.Controls.Add(Me.LAB_U_Dfix)
        Me.GRB_Fix.Controls.Add(Me.LAB_Afix)
        Me.GRB_Fix.Controls.Add(Me.TXT_Afix)
        Me.GRB_Fix.Controls.Add(Me.LAB_U_Afix)
        Me.GRB_Fix.Controls.Add(Me.LAB_Fc)
        Me.GRB_Fix.Controls.Add(Me.TXT_Fc)
        Me.GRB_Fix.Controls.Add(Me.LAB_U_Fc)
        Me.GRB_Fix.Controls.Add(Me.LAB_Efix)
        Me.GRB_Fix.Controls.Add(Me.TXT_Efix)
        Me.GRB_Fix.Controls.Add(Me.LAB_U_Efix)
        Me.GRB_Fix.Controls.Add(Me.LAB_FSgeo)
        Me.GRB_Fix.Controls.Add(Me.TXT_FSgeo)
        Me.GRB_Fix.Controls.Add(Me.CHK_UserGeoCap)
        Me.GRB_Fix.Controls.Add(Me.LAB_FmaxGEO)
        Me.GRB_Fix.Controls.Add(Me.TXT_FmaxGEO)
        Me.GRB_Fix.Controls.Add(Me.LAB_U_FmaxGEO)
        Me.GRB_Fix.Controls.Add(Me.LAB_FallGEO)
        Me.GRB_Fix.Controls.Add(Me.TXT_FallGEO)
        Me.GRB_Fix.Controls.Add(Me.LAB_U_FallGEO)
        Me.GRB_Fix.Controls.Add(Me.LAB_BarName)
        Me.GRB_Fix.Controls.Add(Me.TXT_BarName)
        Me.GRB_Fix.Controls.Add(Me.LAB_Manufacturer)
        Me.GRB_Fix.Controls.Add(Me.TXT_Manufacturer)
        Me.GRB_Fix.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Fix.Location = New System.Drawing.Point(492, 2)
        Me.GRB_Fix.Name = "GRB_Fix"
        Me.GRB_Fix.Size = New System.Drawing.Size(300, 287)
        Me.GRB_Fix.TabIndex = 71
        Me.GRB_Fix.TabStop = False
        Me.GRB_Fix.Text = "Fixed body (grout)"
        '
        'BTNOk
        '
        Me.BTNOk.Id = "a1fc47f8-c04e-4e96-b9be-33e425af69e6"
        Me.BTNOk.Location = New System.Drawing.Point(632, 406)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(75, 23)
        Me.BTNOk.TabIndex = 72
        Me.BTNOk.Text = "OK"
        '
        'BTNCancel
        '
        Me.BTNCancel.Id = "bad3c802-0eb8-4608-b4ab-99805f4f6e83"
        Me.BTNCancel.Location = New System.Drawing.Point(712, 406)
        Me.BTNCancel.Name = "BTNCancel"
        Me.BTNCancel.Size = New System.Drawing.Size(75, 23)
        Me.BTNCancel.TabIndex = 73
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
        'FRM_Tiebacks
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(796, 436)
        Me.Controls.Add(Me.BTNCancel)
        Me.Controls.Add(Me.BTNOk)
        Me.Controls.Add(Me.GRB_Fix)
        Me.Controls.Add(Me.GRB_Strand)
        Me.Controls.Add(Me.GRB_List)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_Tiebacks"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Tieback Sections"
        Me.GRB_List.ResumeLayout(False)
        Me.GRB_List.PerformLayout()
        Me.GRB_Strand.ResumeLayout(False)
        Me.GRB_Strand.PerformLayout()
        Me.GRB_Fix.ResumeLayout(False)
        Me.GRB_Fix.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GRB_List As System.Windows.Forms.GroupBox
    Friend WithEvents LST_Tiebacks As System.Windows.Forms.ListBox
    Friend WithEvents BTN_New As Elegant.Ui.Button
    Friend WithEvents BTN_Delete As Elegant.Ui.Button
    Friend WithEvents GRB_Strand As System.Windows.Forms.GroupBox
    Friend WithEvents LAB_Name As System.Windows.Forms.Label
    Friend WithEvents TXT_Name As System.Windows.Forms.TextBox
    Friend WithEvents LAB_Type As System.Windows.Forms.Label
    Friend WithEvents CBX_Type As System.Windows.Forms.ComboBox
    Friend WithEvents LAB_RebarMat As System.Windows.Forms.Label
    Friend WithEvents CBX_RebarMat As System.Windows.Forms.ComboBox
    Friend WithEvents LAB_Nstrands As System.Windows.Forms.Label
    Friend WithEvents TXT_Nstrands As System.Windows.Forms.TextBox
    Friend WithEvents LAB_Dstrand As System.Windows.Forms.Label
    Friend WithEvents TXT_Dstrand As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Dstrand As System.Windows.Forms.Label
    Friend WithEvents LAB_Dinternal As System.Windows.Forms.Label
    Friend WithEvents TXT_Dinternal As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Dinternal As System.Windows.Forms.Label
    Friend WithEvents LAB_Astrand As System.Windows.Forms.Label
    Friend WithEvents TXT_Astrand As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Astrand As System.Windows.Forms.Label
    Friend WithEvents LAB_Afree As System.Windows.Forms.Label
    Friend WithEvents TXT_Afree As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Afree As System.Windows.Forms.Label
    Friend WithEvents LAB_Fy As System.Windows.Forms.Label
    Friend WithEvents TXT_Fy As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Fy As System.Windows.Forms.Label
    Friend WithEvents LAB_Efree As System.Windows.Forms.Label
    Friend WithEvents TXT_Efree As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Efree As System.Windows.Forms.Label
    Friend WithEvents LAB_AllSTR As System.Windows.Forms.Label
    Friend WithEvents TXT_AllSTR As System.Windows.Forms.TextBox
    Friend WithEvents LAB_Fmax As System.Windows.Forms.Label
    Friend WithEvents TXT_Fmax As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Fmax As System.Windows.Forms.Label
    Friend WithEvents LAB_Fall As System.Windows.Forms.Label
    Friend WithEvents TXT_Fall As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Fall As System.Windows.Forms.Label
    Friend WithEvents CHK_IsPressured As System.Windows.Forms.CheckBox
    Friend WithEvents LAB_Pressure As System.Windows.Forms.Label
    Friend WithEvents TXT_Pressure As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Pressure As System.Windows.Forms.Label
    Friend WithEvents GRB_Fix As System.Windows.Forms.GroupBox
    Friend WithEvents LAB_ConcMat As System.Windows.Forms.Label
    Friend WithEvents CBX_ConcMat As System.Windows.Forms.ComboBox
    Friend WithEvents LAB_Dfix As System.Windows.Forms.Label
    Friend WithEvents TXT_Dfix As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Dfix As System.Windows.Forms.Label
    Friend WithEvents LAB_Afix As System.Windows.Forms.Label
    Friend WithEvents TXT_Afix As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Afix As System.Windows.Forms.Label
    Friend WithEvents LAB_Fc As System.Windows.Forms.Label
    Friend WithEvents TXT_Fc As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Fc As System.Windows.Forms.Label
    Friend WithEvents LAB_Efix As System.Windows.Forms.Label
    Friend WithEvents TXT_Efix As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Efix As System.Windows.Forms.Label
    Friend WithEvents LAB_FSgeo As System.Windows.Forms.Label
    Friend WithEvents TXT_FSgeo As System.Windows.Forms.TextBox
    Friend WithEvents CHK_UserGeoCap As System.Windows.Forms.CheckBox
    Friend WithEvents LAB_FmaxGEO As System.Windows.Forms.Label
    Friend WithEvents TXT_FmaxGEO As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_FmaxGEO As System.Windows.Forms.Label
    Friend WithEvents LAB_FallGEO As System.Windows.Forms.Label
    Friend WithEvents TXT_FallGEO As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_FallGEO As System.Windows.Forms.Label
    Friend WithEvents LAB_BarName As System.Windows.Forms.Label
    Friend WithEvents TXT_BarName As System.Windows.Forms.TextBox
    Friend WithEvents LAB_Manufacturer As System.Windows.Forms.Label
    Friend WithEvents TXT_Manufacturer As System.Windows.Forms.TextBox
    Friend WithEvents BTNOk As Elegant.Ui.Button
    Friend WithEvents BTNCancel As Elegant.Ui.Button
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents FormFrameSkinner1 As Elegant.Ui.FormFrameSkinner
End Class
