<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_Helical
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
        Me.LST_Helicals = New System.Windows.Forms.ListBox()
        Me.BTN_New = New Elegant.Ui.Button()
        Me.BTN_Delete = New Elegant.Ui.Button()
        Me.GRB_Shaft = New System.Windows.Forms.GroupBox()
        Me.LAB_Name = New System.Windows.Forms.Label()
        Me.TXT_Name = New System.Windows.Forms.TextBox()
        Me.LAB_MAN = New System.Windows.Forms.Label()
        Me.TXT_MAN = New System.Windows.Forms.TextBox()
        Me.LAB_TEL = New System.Windows.Forms.Label()
        Me.TXT_TEL = New System.Windows.Forms.TextBox()
        Me.LAB_WEB = New System.Windows.Forms.Label()
        Me.TXT_WEB = New System.Windows.Forms.TextBox()
        Me.LAB_Dp = New System.Windows.Forms.Label()
        Me.TXT_Dp = New System.Windows.Forms.TextBox()
        Me.LAB_U_Dp = New System.Windows.Forms.Label()
        Me.LAB_Tp = New System.Windows.Forms.Label()
        Me.TXT_Tp = New System.Windows.Forms.TextBox()
        Me.LAB_U_Tp = New System.Windows.Forms.Label()
        Me.LAB_A = New System.Windows.Forms.Label()
        Me.TXT_A = New System.Windows.Forms.TextBox()
        Me.LAB_U_A = New System.Windows.Forms.Label()
        Me.LAB_I = New System.Windows.Forms.Label()
        Me.TXT_I = New System.Windows.Forms.TextBox()
        Me.LAB_U_I = New System.Windows.Forms.Label()
        Me.LAB_Sxx = New System.Windows.Forms.Label()
        Me.TXT_Sxx = New System.Windows.Forms.TextBox()
        Me.LAB_U_Sxx = New System.Windows.Forms.Label()
        Me.LAB_Zxx = New System.Windows.Forms.Label()
        Me.TXT_Zxx = New System.Windows.Forms.TextBox()
        Me.LAB_U_Zxx = New System.Windows.Forms.Label()
        Me.LAB_Fy = New System.Windows.Forms.Label()
        Me.TXT_Fy = New System.Windows.Forms.TextBox()
        Me.LAB_U_Fy = New System.Windows.Forms.Label()
        Me.LAB_Fu = New System.Windows.Forms.Label()
        Me.TXT_Fu = New System.Windows.Forms.TextBox()
        Me.LAB_U_Fu = New System.Windows.Forms.Label()
        Me.LAB_E = New System.Windows.Forms.Label()
        Me.TXT_E = New System.Windows.Forms.TextBox()
        Me.LAB_U_E = New System.Windows.Forms.Label()
        Me.LAB_Ty = New System.Windows.Forms.Label()
        Me.TXT_Ty = New System.Windows.Forms.TextBox()
        Me.LAB_U_Ty = New System.Windows.Forms.Label()
        Me.LAB_Tplastic = New System.Windows.Forms.Label()
        Me.TXT_Tplastic = New System.Windows.Forms.TextBox()
        Me.LAB_U_Tplastic = New System.Windows.Forms.Label()
        Me.GRB_Plates = New System.Windows.Forms.GroupBox()
        Me.LAB_Nhelix = New System.Windows.Forms.Label()
        Me.TXT_Nhelix = New System.Windows.Forms.TextBox()
        Me.LAB_InitialOffset = New System.Windows.Forms.Label()
        Me.TXT_InitialOffset = New System.Windows.Forms.TextBox()
        Me.LAB_U_InitialOffset = New System.Windows.Forms.Label()
        Me.LAB_Dh = New System.Windows.Forms.Label()
        Me.TXT_Dh = New System.Windows.Forms.TextBox()
        Me.LAB_U_Dh = New System.Windows.Forms.Label()
        Me.LAB_S = New System.Windows.Forms.Label()
        Me.TXT_S = New System.Windows.Forms.TextBox()
        Me.LAB_U_S = New System.Windows.Forms.Label()
        Me.LAB_Th = New System.Windows.Forms.Label()
        Me.TXT_Th = New System.Windows.Forms.TextBox()
        Me.LAB_U_Th = New System.Windows.Forms.Label()
        Me.LAB_Pitch = New System.Windows.Forms.Label()
        Me.TXT_Pitch = New System.Windows.Forms.TextBox()
        Me.LAB_U_Pitch = New System.Windows.Forms.Label()
        Me.LAB_Qs = New System.Windows.Forms.Label()
        Me.TXT_Qs = New System.Windows.Forms.TextBox()
        Me.LAB_U_Qs = New System.Windows.Forms.Label()
        Me.LAB_QsAll = New System.Windows.Forms.Label()
        Me.TXT_QsAll = New System.Windows.Forms.TextBox()
        Me.LAB_U_QsAll = New System.Windows.Forms.Label()
        Me.LAB_QuT = New System.Windows.Forms.Label()
        Me.TXT_QuT = New System.Windows.Forms.TextBox()
        Me.LAB_U_QuT = New System.Windows.Forms.Label()
        Me.LAB_Qshaft = New System.Windows.Forms.Label()
        Me.TXT_Qshaft = New System.Windows.Forms.TextBox()
        Me.LAB_U_Qshaft = New System.Windows.Forms.Label()
        Me.CHK_UseTorqueRatingMethod = New System.Windows.Forms.CheckBox()
        Me.LAB_kT = New System.Windows.Forms.Label()
        Me.TXT_kT = New System.Windows.Forms.TextBox()
        Me.LAB_U_kT = New System.Windows.Forms.Label()
        Me.LAB_TorqueRating = New System.Windows.Forms.Label()
        Me.TXT_TorqueRating = New System.Windows.Forms.TextBox()
        Me.LAB_U_TorqueRating = New System.Windows.Forms.Label()
        Me.CHK_ShaftIsGrouted = New System.Windows.Forms.CheckBox()
        Me.LAB_ShaftGroutDiameter = New System.Windows.Forms.Label()
        Me.TXT_ShaftGroutDiameter = New System.Windows.Forms.TextBox()
        Me.LAB_U_ShaftGroutDiameter = New System.Windows.Forms.Label()
        Me.LAB_ElasticModification = New System.Windows.Forms.Label()
        Me.TXT_ElasticModification = New System.Windows.Forms.TextBox()
        Me.BTNOk = New Elegant.Ui.Button()
        Me.BTNCancel = New Elegant.Ui.Button()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.FormFrameSkinner1 = New Elegant.Ui.FormFrameSkinner()
        Me.GRB_List.SuspendLayout()
        Me.GRB_Shaft.SuspendLayout()
        Me.GRB_Plates.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'LST_Helicals
        '
        Me.LST_Helicals.Location = New System.Drawing.Point(8, 18)
        Me.LST_Helicals.Name = "LST_Helicals"
        Me.LST_Helicals.Size = New System.Drawing.Size(164, 368)
        Me.LST_Helicals.TabIndex = 1
        Me.LST_Helicals.FormattingEnabled = True
        Me.LST_Helicals.HorizontalScrollbar = True
        '
        'BTN_New
        '
        Me.BTN_New.Id = "1317505d-7195-4c93-9b54-dedcebcb5bdd"
        Me.BTN_New.Location = New System.Drawing.Point(8, 390)
        Me.BTN_New.Name = "BTN_New"
        Me.BTN_New.Size = New System.Drawing.Size(164, 23)
        Me.BTN_New.TabIndex = 2
        Me.BTN_New.Text = "New helical anchor"
        '
        'BTN_Delete
        '
        Me.BTN_Delete.Id = "4f26990b-a3bd-47f2-bf37-04588b77a3ff"
        Me.BTN_Delete.Location = New System.Drawing.Point(8, 417)
        Me.BTN_Delete.Name = "BTN_Delete"
        Me.BTN_Delete.Size = New System.Drawing.Size(164, 23)
        Me.BTN_Delete.TabIndex = 3
        Me.BTN_Delete.Text = "Delete helical anchor"
        '
        'GRB_List
        '
        Me.GRB_List.Controls.Add(Me.LST_Helicals)
        Me.GRB_List.Controls.Add(Me.BTN_New)
        Me.GRB_List.Controls.Add(Me.BTN_Delete)
        Me.GRB_List.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_List.Location = New System.Drawing.Point(4, 2)
        Me.GRB_List.Name = "GRB_List"
        Me.GRB_List.Size = New System.Drawing.Size(180, 450)
        Me.GRB_List.TabIndex = 4
        Me.GRB_List.TabStop = False
        Me.GRB_List.Text = "Helical anchors"
        '
        'LAB_Name
        '
        Me.LAB_Name.Location = New System.Drawing.Point(8, 21)
        Me.LAB_Name.Name = "LAB_Name"
        Me.LAB_Name.Size = New System.Drawing.Size(200, 16)
        Me.LAB_Name.TabIndex = 5
        Me.LAB_Name.AutoSize = False
        Me.LAB_Name.Text = "Name"
        '
        'TXT_Name
        '
        Me.TXT_Name.Location = New System.Drawing.Point(210, 18)
        Me.TXT_Name.Name = "TXT_Name"
        Me.TXT_Name.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Name.TabIndex = 6
        '
        'LAB_MAN
        '
        Me.LAB_MAN.Location = New System.Drawing.Point(8, 45)
        Me.LAB_MAN.Name = "LAB_MAN"
        Me.LAB_MAN.Size = New System.Drawing.Size(200, 16)
        Me.LAB_MAN.TabIndex = 7
        Me.LAB_MAN.AutoSize = False
        Me.LAB_MAN.Text = "Manufacturer"
        '
        'TXT_MAN
        '
        Me.TXT_MAN.Location = New System.Drawing.Point(210, 42)
        Me.TXT_MAN.Name = "TXT_MAN"
        Me.TXT_MAN.Size = New System.Drawing.Size(70, 20)
        Me.TXT_MAN.TabIndex = 8
        '
        'LAB_TEL
        '
        Me.LAB_TEL.Location = New System.Drawing.Point(8, 69)
        Me.LAB_TEL.Name = "LAB_TEL"
        Me.LAB_TEL.Size = New System.Drawing.Size(200, 16)
        Me.LAB_TEL.TabIndex = 9
        Me.LAB_TEL.AutoSize = False
        Me.LAB_TEL.Text = "Telephone"
        '
        'TXT_TEL
        '
        Me.TXT_TEL.Location = New System.Drawing.Point(210, 66)
        Me.TXT_TEL.Name = "TXT_TEL"
        Me.TXT_TEL.Size = New System.Drawing.Size(70, 20)
        Me.TXT_TEL.TabIndex = 10
        '
        'LAB_WEB
        '
        Me.LAB_WEB.Location = New System.Drawing.Point(8, 93)
        Me.LAB_WEB.Name = "LAB_WEB"
        Me.LAB_WEB.Size = New System.Drawing.Size(200, 16)
        Me.LAB_WEB.TabIndex = 11
        Me.LAB_WEB.AutoSize = False
        Me.LAB_WEB.Text = "Web site"
        '
        'TXT_WEB
        '
        Me.TXT_WEB.Location = New System.Drawing.Point(210, 90)
        Me.TXT_WEB.Name = "TXT_WEB"
        Me.TXT_WEB.Size = New System.Drawing.Size(70, 20)
        Me.TXT_WEB.TabIndex = 12
        '
        'LAB_Dp
        '
        Me.LAB_Dp.Location = New System.Drawing.Point(8, 117)
        Me.LAB_Dp.Name = "LAB_Dp"
        Me.LAB_Dp.Size = New System.Drawing.Size(156, 16)
        Me.LAB_Dp.TabIndex = 13
        Me.LAB_Dp.AutoSize = False
        Me.LAB_Dp.Text = "Shaft diameter"
        '
        'TXT_Dp
        '
        Me.TXT_Dp.Location = New System.Drawing.Point(166, 114)
        Me.TXT_Dp.Name = "TXT_Dp"
        Me.TXT_Dp.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Dp.TabIndex = 14
        '
        'LAB_U_Dp
        '
        Me.LAB_U_Dp.Location = New System.Drawing.Point(240, 117)
        Me.LAB_U_Dp.Name = "LAB_U_Dp"
        Me.LAB_U_Dp.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_Dp.TabIndex = 15
        Me.LAB_U_Dp.AutoSize = False
        Me.LAB_U_Dp.Text = "in"
        '
        'LAB_Tp
        '
        Me.LAB_Tp.Location = New System.Drawing.Point(8, 141)
        Me.LAB_Tp.Name = "LAB_Tp"
        Me.LAB_Tp.Size = New System.Drawing.Size(156, 16)
        Me.LAB_Tp.TabIndex = 16
        Me.LAB_Tp.AutoSize = False
        Me.LAB_Tp.Text = "Shaft wall thickness"
        '
        'TXT_Tp
        '
        Me.TXT_Tp.Location = New System.Drawing.Point(166, 138)
        Me.TXT_Tp.Name = "TXT_Tp"
        Me.TXT_Tp.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Tp.TabIndex = 17
        '
        'LAB_U_Tp
        '
        Me.LAB_U_Tp.Location = New System.Drawing.Point(240, 141)
        Me.LAB_U_Tp.Name = "LAB_U_Tp"
        Me.LAB_U_Tp.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_Tp.TabIndex = 18
        Me.LAB_U_Tp.AutoSize = False
        Me.LAB_U_Tp.Text = "in"
        '
        'LAB_A
        '
        Me.LAB_A.Location = New System.Drawing.Point(8, 165)
        Me.LAB_A.Name = "LAB_A"
        Me.LAB_A.Size = New System.Drawing.Size(156, 16)
        Me.LAB_A.TabIndex = 19
        Me.LAB_A.AutoSize = False
        Me.LAB_A.Text = "Shaft area"
        '
        'TXT_A
        '
        Me.TXT_A.Location = New System.Drawing.Point(166, 162)
        Me.TXT_A.Name = "TXT_A"
        Me.TXT_A.Size = New System.Drawing.Size(70, 20)
        Me.TXT_A.TabIndex = 20
        '
        'LAB_U_A
        '
        Me.LAB_U_A.Location = New System.Drawing.Point(240, 165)
        Me.LAB_U_A.Name = "LAB_U_A"
        Me.LAB_U_A.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_A.TabIndex = 21
        Me.LAB_U_A.AutoSize = False
        Me.LAB_U_A.Text = "in^2"
        '
        'LAB_I
        '
        Me.LAB_I.Location = New System.Drawing.Point(8, 189)
        Me.LAB_I.Name = "LAB_I"
        Me.LAB_I.Size = New System.Drawing.Size(156, 16)
        Me.LAB_I.TabIndex = 22
        Me.LAB_I.AutoSize = False
        Me.LAB_I.Text = "Moment of inertia"
        '
        'TXT_I
        '
        Me.TXT_I.Location = New System.Drawing.Point(166, 186)
        Me.TXT_I.Name = "TXT_I"
        Me.TXT_I.Size = New System.Drawing.Size(70, 20)
        Me.TXT_I.TabIndex = 23
        '
        'LAB_U_I
        '
        Me.LAB_U_I.Location = New System.Drawing.Point(240, 189)
        Me.LAB_U_I.Name = "LAB_U_I"
        Me.LAB_U_I.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_I.TabIndex = 24
        Me.LAB_U_I.AutoSize = False
        Me.LAB_U_I.Text = "in4"
        '
        'LAB_Sxx
        '
        Me.LAB_Sxx.Location = New System.Drawing.Point(8, 213)
        Me.LAB_Sxx.Name = "LAB_Sxx"
        Me.LAB_Sxx.Size = New System.Drawing.Size(156, 16)
        Me.LAB_Sxx.TabIndex = 25
        Me.LAB_Sxx.AutoSize = False
        Me.LAB_Sxx.Text = "Elastic modulus Sxx"
        '
        'TXT_Sxx
        '
        Me.TXT_Sxx.Location = New System.Drawing.Point(166, 210)
        Me.TXT_Sxx.Name = "TXT_Sxx"
        Me.TXT_Sxx.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Sxx.TabIndex = 26
        '
        'LAB_U_Sxx
        '
        Me.LAB_U_Sxx.Location = New System.Drawing.Point(240, 213)
        Me.LAB_U_Sxx.Name = "LAB_U_Sxx"
        Me.LAB_U_Sxx.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_Sxx.TabIndex = 27
        Me.LAB_U_Sxx.AutoSize = False
        Me.LAB_U_Sxx.Text = "in3"
        '
        'LAB_Zxx
        '
        Me.LAB_Zxx.Location = New System.Drawing.Point(8, 237)
        Me.LAB_Zxx.Name = "LAB_Zxx"
        Me.LAB_Zxx.Size = New System.Drawing.Size(156, 16)
        Me.LAB_Zxx.TabIndex = 28
        Me.LAB_Zxx.AutoSize = False
        Me.LAB_Zxx.Text = "Plastic modulus Zxx"
        '
        'TXT_Zxx
        '
        Me.TXT_Zxx.Location = New System.Drawing.Point(166, 234)
        Me.TXT_Zxx.Name = "TXT_Zxx"
        Me.TXT_Zxx.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Zxx.TabIndex = 29
        '
        'LAB_U_Zxx
        '
        Me.LAB_U_Zxx.Location = New System.Drawing.Point(240, 237)
        Me.LAB_U_Zxx.Name = "LAB_U_Zxx"
        Me.LAB_U_Zxx.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_Zxx.TabIndex = 30
        Me.LAB_U_Zxx.AutoSize = False
        Me.LAB_U_Zxx.Text = "in3"
        '
        'LAB_Fy
        '
        Me.LAB_Fy.Location = New System.Drawing.Point(8, 261)
        Me.LAB_Fy.Name = "LAB_Fy"
        Me.LAB_Fy.Size = New System.Drawing.Size(156, 16)
        Me.LAB_Fy.TabIndex = 31
        Me.LAB_Fy.AutoSize = False
        Me.LAB_Fy.Text = "Yield stress Fy"
        '
        'TXT_Fy
        '
        Me.TXT_Fy.Location = New System.Drawing.Point(166, 258)
        Me.TXT_Fy.Name = "TXT_Fy"
        Me.TXT_Fy.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Fy.TabIndex = 32
        '
        'LAB_U_Fy
        '
        Me.LAB_U_Fy.Location = New System.Drawing.Point(240, 261)
        Me.LAB_U_Fy.Name = "LAB_U_Fy"
        Me.LAB_U_Fy.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_Fy.TabIndex = 33
        Me.LAB_U_Fy.AutoSize = False
        Me.LAB_U_Fy.Text = "ksi"
        '
        'LAB_Fu
        '
        Me.LAB_Fu.Location = New System.Drawing.Point(8, 285)
        Me.LAB_Fu.Name = "LAB_Fu"
        Me.LAB_Fu.Size = New System.Drawing.Size(156, 16)
        Me.LAB_Fu.TabIndex = 34
        Me.LAB_Fu.AutoSize = False
        Me.LAB_Fu.Text = "Ultimate stress Fu"
        '
        'TXT_Fu
        '
        Me.TXT_Fu.Location = New System.Drawing.Point(166, 282)
        Me.TXT_Fu.Name = "TXT_Fu"
        Me.TXT_Fu.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Fu.TabIndex = 35
        '
        'LAB_U_Fu
        '
        Me.LAB_U_Fu.Location = New System.Drawing.Point(240, 285)
        Me.LAB_U_Fu.Name = "LAB_U_Fu"
        Me.LAB_U_Fu.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_Fu.TabIndex = 36
        Me.LAB_U_Fu.AutoSize = False
        Me.LAB_U_Fu.Text = "ksi"
        '
        'LAB_E
        '
        Me.LAB_E.Location = New System.Drawing.Point(8, 309)
        Me.LAB_E.Name = "LAB_E"
        Me.LAB_E.Size = New System.Drawing.Size(156, 16)
        Me.LAB_E.TabIndex = 37
        Me.LAB_E.AutoSize = False
        Me.LAB_E.Text = "Modulus E"
        '
        'TXT_E
        '
        Me.TXT_E.Location = New System.Drawing.Point(166, 306)
        Me.TXT_E.Name = "TXT_E"
        Me.TXT_E.Size = New System.Drawing.Size(70, 20)
        Me.TXT_E.TabIndex = 38
        '
        'LAB_U_E
        '
        Me.LAB_U_E.Location = New System.Drawing.Point(240, 309)
        Me.LAB_U_E.Name = "LAB_U_E"
        Me.LAB_U_E.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_E.TabIndex = 39
        Me.LAB_U_E.AutoSize = False
        Me.LAB_U_E.Text = "ksi"
        '
        'LAB_Ty
        '
        Me.LAB_Ty.Location = New System.Drawing.Point(8, 333)
        Me.LAB_Ty.Name = "LAB_Ty"
        Me.LAB_Ty.Size = New System.Drawing.Size(156, 16)
        Me.LAB_Ty.TabIndex = 40
        Me.LAB_Ty.AutoSize = False
        Me.LAB_Ty.Text = "Yield torque"
        '
        'TXT_Ty
        '
        Me.TXT_Ty.Location = New System.Drawing.Point(166, 330)
        Me.TXT_Ty.Name = "TXT_Ty"
        Me.TXT_Ty.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Ty.TabIndex = 41
        '
        'LAB_U_Ty
        '
        Me.LAB_U_Ty.Location = New System.Drawing.Point(240, 333)
        Me.LAB_U_Ty.Name = "LAB_U_Ty"
        Me.LAB_U_Ty.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_Ty.TabIndex = 42
        Me.LAB_U_Ty.AutoSize = False
        Me.LAB_U_Ty.Text = "k-ft"
        '
        'LAB_Tplastic
        '
        Me.LAB_Tplastic.Location = New System.Drawing.Point(8, 357)
        Me.LAB_Tplastic.Name = "LAB_Tplastic"
        Me.LAB_Tplastic.Size = New System.Drawing.Size(156, 16)
        Me.LAB_Tplastic.TabIndex = 43
        Me.LAB_Tplastic.AutoSize = False
        Me.LAB_Tplastic.Text = "Plastic torque"
        '
        'TXT_Tplastic
        '
        Me.TXT_Tplastic.Location = New System.Drawing.Point(166, 354)
        Me.TXT_Tplastic.Name = "TXT_Tplastic"
        Me.TXT_Tplastic.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Tplastic.TabIndex = 44
        '
        'LAB_U_Tplastic
        '
        Me.LAB_U_Tplastic.Location = New System.Drawing.Point(240, 357)
        Me.LAB_U_Tplastic.Name = "LAB_U_Tplastic"
        Me.LAB_U_Tplastic.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_Tplastic.TabIndex = 45
        Me.LAB_U_Tplastic.AutoSize = False
        Me.LAB_U_Tplastic.Text = "k-ft"
        '
        'GRB_Shaft
        '
        Me.GRB_Shaft.Controls.Add(Me.LAB_Name)
        Me.GRB_Shaft.Controls.Add(Me.TXT_Name)
        Me.GRB_Shaft.Controls.Add(Me.LAB_MAN)
        Me.GRB_Shaft.Controls.Add(Me.TXT_MAN)
        Me.GRB_Shaft.Controls.Add(Me.LAB_TEL)
        Me.GRB_Shaft.Controls.Add(Me.TXT_TEL)
        Me.GRB_Shaft.Controls.Add(Me.LAB_WEB)
        Me.GRB_Shaft.Controls.Add(Me.TXT_WEB)
        Me.GRB_Shaft.Controls.Add(Me.LAB_Dp)
        Me.GRB_Shaft.Controls.Add(Me.TXT_Dp)
        Me.GRB_Shaft.Controls.Add(Me.LAB_U_Dp)
        Me.GRB_Shaft.Controls.Add(Me.LAB_Tp)
        Me.GRB_Shaft.Controls.Add(Me.TXT_Tp)
        Me.GRB_Shaft.Controls.Add(Me.LAB_U_Tp)
        Me.GRB_Shaft.Controls.Add(Me.LAB_A)
        Me.GRB_Shaft.Controls.Add(Me.TXT_A)
        Me.GRB_Shaft.Controls.Add(Me.LAB_U_A)
        Me.GRB_Shaft.Controls.Add(Me.LAB_I)
        Me.GRB_Shaft.Controls.Add(Me.TXT_I)
        Me.GRB_Shaft.Controls.Add(Me.LAB_U_I)
        Me.GRB_Shaft.Controls.Add(Me.LAB_Sxx)
        Me.GRB_Shaft.Controls.Add(Me.TXT_Sxx)
        Me.GRB_Shaft.Controls.Add(Me.LAB_U_Sxx)
        Me.GRB_Shaft.Controls.Add(Me.LAB_Zxx)
        Me.GRB_Shaft.Controls.Add(Me.TXT_Zxx)
        Me.GRB_Shaft.Controls.Add(Me.LAB_U_Zxx)
        Me.GRB_Shaft.Controls.Add(Me.LAB_Fy)
        Me.GRB_Shaft.Controls.Add(Me.TXT_Fy)
        Me.GRB_Shaft.Controls.Add(Me.LAB_U_Fy)
        Me.GRB_Shaft.Controls.Add(Me.LAB_Fu)
        Me.GRB_Shaft.Controls.Add(Me.TXT_Fu)
        Me.GRB_Shaft.Controls.Add(Me.LAB_U_Fu)
        Me.GRB_Shaft.Controls.Add(Me.LAB_E)
        Me.GRB_Shaft.Controls.Add(Me.TXT_E)
        Me.GRB_Shaft.Controls.Add(Me.LAB_U_E)
        Me.GRB_Shaft.Controls.Add(Me.LAB_Ty)
        Me.GRB_Shaft.Controls.Add(Me.TXT_Ty)
        Me.GRB_Shaft.Controls.Add(Me.LAB_U_Ty)
        Me.GRB_Shaft.Controls.Add(Me.LAB_Tplastic)
        Me.GRB_Shaft.Controls.Add(Me.TXT_Tplastic)
        Me.GRB_Shaft.Controls.Add(Me.LAB_U_Tplastic)
        Me.GRB_Shaft.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Shaft.Location = New System.Drawing.Point(188, 2)
        Me.GRB_Shaft.Name = "GRB_Shaft"
        Me.GRB_Shaft.Size = New System.Drawing.Size(290, 384)
        Me.GRB_Shaft.TabIndex = 46
        Me.GRB_Shaft.TabStop = False
        Me.GRB_Shaft.Text = "Shaft"
        '
        'LAB_Nhelix
        '
        Me.LAB_Nhelix.Location = New System.Drawing.Point(8, 21)
        Me.LAB_Nhelix.Name = "LAB_Nhelix"
        Me.LAB_Nhelix.Size = New System.Drawing.Size(210, 16)
        Me.LAB_Nhelix.TabIndex = 47
        Me.LAB_Nhelix.AutoSize = False
        Me.LAB_Nhelix.Text = "Number of helix plates"
        '
        'TXT_Nhelix
        '
        Me.TXT_Nhelix.Location = New System.Drawing.Point(220, 18)
        Me.TXT_Nhelix.Name = "TXT_Nhelix"
        Me.TXT_Nhelix.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Nhelix.TabIndex = 48
        '
        'LAB_InitialOffset
        '
        Me.LAB_InitialOffset.Location = New System.Drawing.Point(8, 45)
        Me.LAB_InitialOffset.Name = "LAB_InitialOffset"
        Me.LAB_InitialOffset.Size = New System.Drawing.Size(166, 16)
        Me.LAB_InitialOffset.TabIndex = 49
        Me.LAB_InitialOffset.AutoSize = False
        Me.LAB_InitialOffset.Text = "Lead length to first plate"
        '
        'TXT_InitialOffset
        '
        Me.TXT_InitialOffset.Location = New System.Drawing.Point(176, 42)
        Me.TXT_InitialOffset.Name = "TXT_InitialOffset"
        Me.TXT_InitialOffset.Size = New System.Drawing.Size(70, 20)
        Me.TXT_InitialOffset.TabIndex = 50
        '
        'LAB_U_InitialOffset
        '
        Me.LAB_U_InitialOffset.Location = New System.Drawing.Point(250, 45)
        Me.LAB_U_InitialOffset.Name = "LAB_U_InitialOffset"
        Me.LAB_U_InitialOffset.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_InitialOffset.TabIndex = 51
        Me.LAB_U_InitialOffset.AutoSize = False
        Me.LAB_U_InitialOffset.Text = "ft"
        '
        'LAB_Dh
        '
        Me.LAB_Dh.Location = New System.Drawing.Point(8, 69)
        Me.LAB_Dh.Name = "LAB_Dh"
        Me.LAB_Dh.Size = New System.Drawing.Size(166, 16)
        Me.LAB_Dh.TabIndex = 52
        Me.LAB_Dh.AutoSize = False
        Me.LAB_Dh.Text = "Plate diameter"
        '
        'TXT_Dh
        '
        Me.TXT_Dh.Location = New System.Drawing.Point(176, 66)
        Me.TXT_Dh.Name = "TXT_Dh"
        Me.TXT_Dh.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Dh.TabIndex = 53
        '
        'LAB_U_Dh
        '
        Me.LAB_U_Dh.Location = New System.Drawing.Point(250, 69)
        Me.LAB_U_Dh.Name = "LAB_U_Dh"
        Me.LAB_U_Dh.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_Dh.TabIndex = 54
        Me.LAB_U_Dh.AutoSize = False
        Me.LAB_U_Dh.Text = "in"
        '
        'LAB_S
        '
        Me.LAB_S.Location = New System.Drawing.Point(8, 93)
        Me.LAB_S.Name = "LAB_S"
        Me.LAB_S.Size = New System.Drawing.Size(166, 16)
        Me.LAB_S.TabIndex = 55
        Me.LAB_S.AutoSize = False
        Me.LAB_S.Text = "Plate spacing"
        '
        'TXT_S
        '
        Me.TXT_S.Location = New System.Drawing.Point(176, 90)
        Me.TXT_S.Name = "TXT_S"
        Me.TXT_S.Size = New System.Drawing.Size(70, 20)
        Me.TXT_S.TabIndex = 56
        '
        'LAB_U_S
        '
        Me.LAB_U_S.Location = New System.Drawing.Point(250, 93)
        Me.LAB_U_S.Name = "LAB_U_S"
        Me.LAB_U_S.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_S.TabIndex = 57
        Me.LAB_U_S.AutoSize = False
        Me.LAB_U_S.Text = "ft"
        '
        'LAB_Th
        '
        Me.LAB_Th.Location = New System.Drawing.Point(8, 117)
        Me.LAB_Th.Name = "LAB_Th"
        Me.LAB_Th.Size = New System.Drawing.Size(166, 16)
        Me.LAB_Th.TabIndex = 58
        Me.LAB_Th.AutoSize = False
        Me.LAB_Th.Text = "Plate thickness"
        '
        'TXT_Th
        '
        Me.TXT_Th.Location = New System.Drawing.Point(176, 114)
        Me.TXT_Th.Name = "TXT_Th"
        Me.TXT_Th.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Th.TabIndex = 59
        '
        'LAB_U_Th
        '
        Me.LAB_U_Th.Location = New System.Drawing.Point(250, 117)
        Me.LAB_U_Th.Name = "LAB_U_Th"
        Me.LAB_U_Th.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_Th.TabIndex = 60
        Me.LAB_U_Th.AutoSize = False
        Me.LAB_U_Th.Text = "in"
        '
        'LAB_Pitch
        '
        Me.LAB_Pitch.Location = New System.Drawing.Point(8, 141)
        Me.LAB_Pitch.Name = "LAB_Pitch"
        Me.LAB_Pitch.Size = New System.Drawing.Size(166, 16)
        Me.LAB_Pitch.TabIndex = 61
        Me.LAB_Pitch.AutoSize = False
        Me.LAB_Pitch.Text = "Pitch"
        '
        'TXT_Pitch
        '
        Me.TXT_Pitch.Location = New System.Drawing.Point(176, 138)
        Me.TXT_Pitch.Name = "TXT_Pitch"
        Me.TXT_Pitch.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Pitch.TabIndex = 62
        '
        'LAB_U_Pitch
        '
        Me.LAB_U_Pitch.Location = New System.Drawing.Point(250, 141)
        Me.LAB_U_Pitch.Name = "LAB_U_Pitch"
        Me.LAB_U_Pitch.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_Pitch.TabIndex = 63
        Me.LAB_U_Pitch.AutoSize = False
        Me.LAB_U_Pitch.Text = "in"
        '
        'LAB_Qs
        '
        Me.LAB_Qs.Location = New System.Drawing.Point(8, 165)
        Me.LAB_Qs.Name = "LAB_Qs"
        Me.LAB_Qs.Size = New System.Drawing.Size(166, 16)
        Me.LAB_Qs.TabIndex = 64
        Me.LAB_Qs.AutoSize = False
        Me.LAB_Qs.Text = "Plate ultimate capacity"
        '
        'TXT_Qs
        '
        Me.TXT_Qs.Location = New System.Drawing.Point(176, 162)
        Me.TXT_Qs.Name = "TXT_Qs"
        Me.TXT_Qs.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Qs.TabIndex = 65
        '
        'LAB_U_Qs
        '
        Me.LAB_U_Qs.Location = New System.Drawing.Point(250, 165)
        Me.LAB_U_Qs.Name = "LAB_U_Qs"
        Me.LAB_U_Qs.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_Qs.TabIndex = 66
        Me.LAB_U_Qs.AutoSize = False
        Me.LAB_U_Qs.Text = "k"
        '
        'LAB_QsAll
        '
        Me.LAB_QsAll.Location = New System.Drawing.Point(8, 189)
        Me.LAB_QsAll.Name = "LAB_QsAll"
        Me.LAB_QsAll.Size = New System.Drawing.Size(166, 16)
        Me.LAB_QsAll.TabIndex = 67
        Me.LAB_QsAll.AutoSize = False
        Me.LAB_QsAll.Text = "Plate allowable capacity"
        '
        'TXT_QsAll
        '
        Me.TXT_QsAll.Location = New System.Drawing.Point(176, 186)
        Me.TXT_QsAll.Name = "TXT_QsAll"
        Me.TXT_QsAll.Size = New System.Drawing.Size(70, 20)
        Me.TXT_QsAll.TabIndex = 68
        '
        'LAB_U_QsAll
        '
        Me.LAB_U_QsAll.Location = New System.Drawing.Point(250, 189)
        Me.LAB_U_QsAll.Name = "LAB_U_QsAll"
        Me.LAB_U_QsAll.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_QsAll.TabIndex = 69
        Me.LAB_U_QsAll.AutoSize = False
        Me.LAB_U_QsAll.Text = "k"
        '
        'LAB_QuT
        '
        Me.LAB_QuT.Location = New System.Drawing.Point(8, 213)
        Me.LAB_QuT.Name = "LAB_QuT"
        Me.LAB_QuT.Size = New System.Drawing.Size(166, 16)
        Me.LAB_QuT.TabIndex = 70
        Me.LAB_QuT.AutoSize = False
        Me.LAB_QuT.Text = "Ultimate tension capacity"
        '
        'TXT_QuT
        '
        Me.TXT_QuT.Location = New System.Drawing.Point(176, 210)
        Me.TXT_QuT.Name = "TXT_QuT"
        Me.TXT_QuT.Size = New System.Drawing.Size(70, 20)
        Me.TXT_QuT.TabIndex = 71
        '
        'LAB_U_QuT
        '
        Me.LAB_U_QuT.Location = New System.Drawing.Point(250, 213)
        Me.LAB_U_QuT.Name = "LAB_U_QuT"
        Me.LAB_U_QuT.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_QuT.TabIndex = 72
        Me.LAB_U_QuT.AutoSize = False
        Me.LAB_U_QuT.Text = "k"
        '
        'LAB_Qshaft
        '
        Me.LAB_Qshaft.Location = New System.Drawing.Point(8, 237)
        Me.LAB_Qshaft.Name = "LAB_Qshaft"
        Me.LAB_Qshaft.Size = New System.Drawing.Size(166, 16)
        Me.LAB_Qshaft.TabIndex = 73
        Me.LAB_Qshaft.AutoSize = False
        Me.LAB_Qshaft.Text = "Shaft capacity"
        '
        'TXT_Qshaft
        '
        Me.TXT_Qshaft.Location = New System.Drawing.Point(176, 234)
        Me.TXT_Qshaft.Name = "TXT_Qshaft"
        Me.TXT_Qshaft.Size = New System.Drawing.Size(70, 20)
        Me.TXT_Qshaft.TabIndex = 74
        '
        'LAB_U_Qshaft
        '
        Me.LAB_U_Qshaft.Location = New System.Drawing.Point(250, 237)
        Me.LAB_U_Qshaft.Name = "LAB_U_Qshaft"
        Me.LAB_U_Qshaft.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_Qshaft.TabIndex = 75
        Me.LAB_U_Qshaft.AutoSize = False
        Me.LAB_U_Qshaft.Text = "k"
        '
        'CHK_UseTorqueRatingMethod
        '
        Me.CHK_UseTorqueRatingMethod.Location = New System.Drawing.Point(8, 258)
        Me.CHK_UseTorqueRatingMethod.Name = "CHK_UseTorqueRatingMethod"
        Me.CHK_UseTorqueRatingMethod.Size = New System.Drawing.Size(284, 20)
        Me.CHK_UseTorqueRatingMethod.TabIndex = 76
        Me.CHK_UseTorqueRatingMethod.Text = "Use torque rating method"
        Me.CHK_UseTorqueRatingMethod.UseVisualStyleBackColor = True
        '
        'LAB_kT
        '
        Me.LAB_kT.Location = New System.Drawing.Point(8, 283)
        Me.LAB_kT.Name = "LAB_kT"
        Me.LAB_kT.Size = New System.Drawing.Size(166, 16)
        Me.LAB_kT.TabIndex = 77
        Me.LAB_kT.AutoSize = False
        Me.LAB_kT.Text = "Torque factor kT"
        '
        'TXT_kT
        '
        Me.TXT_kT.Location = New System.Drawing.Point(176, 280)
        Me.TXT_kT.Name = "TXT_kT"
        Me.TXT_kT.Size = New System.Drawing.Size(70, 20)
        Me.TXT_kT.TabIndex = 78
        '
        'LAB_U_kT
        '
        Me.LAB_U_kT.Location = New System.Drawing.Point(250, 283)
        Me.LAB_U_kT.Name = "LAB_U_kT"
        Me.LAB_U_kT.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_kT.TabIndex = 79
        Me.LAB_U_kT.AutoSize = False
        Me.LAB_U_kT.Text = "1/ft"
        '
        'LAB_TorqueRating
        '
        Me.LAB_TorqueRating.Location = New System.Drawing.Point(8, 307)
        Me.LAB_TorqueRating.Name = "LAB_TorqueRating"
        Me.LAB_TorqueRating.Size = New System.Drawing.Size(166, 16)
        Me.LAB_TorqueRating.TabIndex = 80
        Me.LAB_TorqueRating.AutoSize = False
        Me.LAB_TorqueRating.Text = "Torque rating"
        '
        'TXT_TorqueRating
        '
        Me.TXT_TorqueRating.Location = New System.Drawing.Point(176, 304)
        Me.TXT_TorqueRating.Name = "TXT_TorqueRating"
        Me.TXT_TorqueRating.Size = New System.Drawing.Size(70, 20)
        Me.TXT_TorqueRating.TabIndex = 81
        '
        'LAB_U_TorqueRating
        '
        Me.LAB_U_TorqueRating.Location = New System.Drawing.Point(250, 307)
        Me.LAB_U_TorqueRating.Name = "LAB_U_TorqueRating"
        Me.LAB_U_TorqueRating.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_TorqueRating.TabIndex = 82
        Me.LAB_U_TorqueRating.AutoSize = False
        Me.LAB_U_TorqueRating.Text = "k-ft"
        '
        'CHK_ShaftIsGrouted
        '
        Me.CHK_ShaftIsGrouted.Location = New System.Drawing.Point(8, 328)
        Me.CHK_ShaftIsGrouted.Name = "CHK_ShaftIsGrouted"
        Me.CHK_ShaftIsGrouted.Size = New System.Drawing.Size(284, 20)
        Me.CHK_ShaftIsGrouted.TabIndex = 83
        Me.CHK_ShaftIsGrouted.Text = "Grouted shaft"
        Me.CHK_ShaftIsGrouted.UseVisualStyleBackColor = True
        '
        'LAB_ShaftGroutDiameter
        '
        Me.LAB_ShaftGroutDiameter.Location = New System.Drawing.Point(8, 353)
        Me.LAB_ShaftGroutDiameter.Name = "LAB_ShaftGroutDiameter"
        Me.LAB_ShaftGroutDiameter.Size = New System.Drawing.Size(166, 16)
        Me.LAB_ShaftGroutDiameter.TabIndex = 84
        Me.LAB_ShaftGroutDiameter.AutoSize = False
        Me.LAB_ShaftGroutDiameter.Text = "Grout diameter"
        '
        'TXT_ShaftGroutDiameter
        '
        Me.TXT_ShaftGroutDiameter.Location = New System.Drawing.Point(176, 350)
        Me.TXT_ShaftGroutDiameter.Name = "TXT_ShaftGroutDiameter"
        Me.TXT_ShaftGroutDiameter.Size = New System.Drawing.Size(70, 20)
        Me.TXT_ShaftGroutDiameter.TabIndex = 85
        '
        'LAB_U_ShaftGroutDiameter
        '
        Me.LAB_U_ShaftGroutDiameter.Location = New System.Drawing.Point(250, 353)
        Me.LAB_U_ShaftGroutDiameter.Name = "LAB_U_ShaftGroutDiameter"
        Me.LAB_U_ShaftGroutDiameter.Size = New System.Drawing.Size(42, 16)
        Me.LAB_U_ShaftGroutDiameter.TabIndex = 86
        Me.LAB_U_ShaftGroutDiameter.AutoSize = False
        Me.LAB_U_ShaftGroutDiameter.Text = "in"
        '
        'LAB_ElasticModification
        '
        Me.LAB_ElasticModification.Location = New System.Drawing.Point(8, 377)
        Me.LAB_ElasticModification.Name = "LAB_ElasticModification"
        Me.LAB_ElasticModification.Size = New System.Drawing.Size(210, 16)
        Me.LAB_ElasticModification.TabIndex = 87
        Me.LAB_ElasticModification.AutoSize = False
        Me.LAB_ElasticModification.Text = "Elastic modification factor"
        '
        'TXT_ElasticModification
        '
        Me.TXT_ElasticModification.Location = New System.Drawing.Point(220, 374)
        Me.TXT_ElasticModification.Name = "TXT_ElasticModification"
        Me.TXT_ElasticModification.Size = New System.Drawing.Size(70, 20)
        Me.TXT_ElasticModification.TabIndex = 88
        '
        'GRB_Plates
        '
        Me.GRB_Plates.Controls.Add(Me.LAB_Nhelix)
        Me.GRB_Plates.Controls.Add(Me.TXT_Nhelix)
        Me.GRB_Plates.Controls.Add(Me.LAB_InitialOffset)
        Me.GRB_Plates.Controls.Add(Me.TXT_InitialOffset)
        Me.GRB_Plates.Controls.Add(Me.LAB_U_InitialOffset)
        Me.GRB_Plates.Controls.Add(Me.LAB_Dh)
        Me.GRB_Plates.Controls.Add(Me.TXT_Dh)
        Me.GRB_Plates.Controls.Add(Me.LAB_U_Dh)
        Me.GRB_Plates.Controls.Add(Me.LAB_S)
        Me.GRB_Plates.Controls.Add(Me.TXT_S)
        Me.GRB_Plates.Controls.Add(Me.LAB_U_S)
        Me.GRB_Plates.Controls.Add(Me.LAB_Th)
        Me.GRB_Plates.Controls.Add(Me.TXT_Th)
        Me.GRB_Plates.Controls.Add(Me.LAB_U_Th)
        Me.GRB_Plates.Controls.Add(Me.LAB_Pitch)
        Me.GRB_Plates.Controls.Add(Me.TXT_Pitch)
        Me.GRB_Plates.Controls.Add(Me.LAB_U_Pitch)
        Me.GRB_Plates.Controls.Add(Me.LAB_Qs)
        Me.GRB_Plates.Controls.Add(Me.TXT_Qs)
        Me.GRB_Plates.Controls.Add(Me.LAB_U_Qs)
        Me.GRB_Plates.Controls.Add(Me.LAB_QsAll)
        Me.GRB_Plates.Controls.Add(Me.TXT_QsAll)
        Me.GRB_Plates.Controls.Add(Me.LAB_U_QsAll)
        Me.GRB_Plates.Controls.Add(Me.LAB_QuT)
        Me.GRB_Plates.Controls.Add(Me.TXT_QuT)
        Me.GRB_Plates.Controls.Add(Me.LAB_U_QuT)
        Me.GRB_Plates.Controls.Add(Me.LAB_Qshaft)
        Me.GRB_Plates.Controls.Add(Me.TXT_Qshaft)
        Me.GRB_Plates.Controls.Add(Me.LAB_U_Qshaft)
        Me.GRB_Plates.Controls.Add(Me.CHK_UseTorqueRatingMethod)
        Me.GRB_Plates.Controls.Add(Me.LAB_kT)
        Me.GRB_Plates.Controls.Add(Me.TXT_kT)
        Me.GRB_Plates.Controls.Add(Me.LAB_U_kT)
        Me.GRB_Plates.Controls.Add(Me.LAB_TorqueRating)
        Me.GRB_Plates.Controls.Add(Me.TXT_TorqueRating)
        Me.GRB_Plates.Controls.Add(Me.LAB_U_TorqueRating)
        Me.GRB_Plates.Controls.Add(Me.CHK_ShaftIsGrouted)
        Me.GRB_Plates.Controls.Add(Me.LAB_ShaftGroutDiameter)
        Me.GRB_Plates.Controls.Add(Me.TXT_ShaftGroutDiameter)
        Me.GRB_Plates.Controls.Add(Me.LAB_U_ShaftGroutDiameter)
        Me.GRB_Plates.Controls.Add(Me.LAB_ElasticModification)
        Me.GRB_Plates.Controls.Add(Me.TXT_ElasticModification)
        Me.GRB_Plates.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Plates.Location = New System.Drawing.Point(482, 2)
        Me.GRB_Plates.Name = "GRB_Plates"
        Me.GRB_Plates.Size = New System.Drawing.Size(300, 404)
        Me.GRB_Plates.TabIndex = 89
        Me.GRB_Plates.TabStop = False
        Me.GRB_Plates.Text = "Helix plates and capacity"
        '
        'BTNOk
        '
        Me.BTNOk.Id = "4194546f-5a1d-4fbe-a22d-0ccf50c01918"
        Me.BTNOk.Location = New System.Drawing.Point(622, 458)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(75, 23)
        Me.BTNOk.TabIndex = 90
        Me.BTNOk.Text = "OK"
        '
        'BTNCancel
        '
        Me.BTNCancel.Id = "ef649241-d313-40a8-a5f5-a7502c67ba46"
        Me.BTNCancel.Location = New System.Drawing.Point(702, 458)
        Me.BTNCancel.Name = "BTNCancel"
        Me.BTNCancel.Size = New System.Drawing.Size(75, 23)
        Me.BTNCancel.TabIndex = 91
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
        'FRM_Helical
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(786, 488)
        Me.Controls.Add(Me.BTNCancel)
        Me.Controls.Add(Me.BTNOk)
        Me.Controls.Add(Me.GRB_Plates)
        Me.Controls.Add(Me.GRB_Shaft)
        Me.Controls.Add(Me.GRB_List)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_Helical"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Helical Anchors"
        Me.GRB_List.ResumeLayout(False)
        Me.GRB_List.PerformLayout()
        Me.GRB_Shaft.ResumeLayout(False)
        Me.GRB_Shaft.PerformLayout()
        Me.GRB_Plates.ResumeLayout(False)
        Me.GRB_Plates.PerformLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents GRB_List As System.Windows.Forms.GroupBox
    Friend WithEvents LST_Helicals As System.Windows.Forms.ListBox
    Friend WithEvents BTN_New As Elegant.Ui.Button
    Friend WithEvents BTN_Delete As Elegant.Ui.Button
    Friend WithEvents GRB_Shaft As System.Windows.Forms.GroupBox
    Friend WithEvents LAB_Name As System.Windows.Forms.Label
    Friend WithEvents TXT_Name As System.Windows.Forms.TextBox
    Friend WithEvents LAB_MAN As System.Windows.Forms.Label
    Friend WithEvents TXT_MAN As System.Windows.Forms.TextBox
    Friend WithEvents LAB_TEL As System.Windows.Forms.Label
    Friend WithEvents TXT_TEL As System.Windows.Forms.TextBox
    Friend WithEvents LAB_WEB As System.Windows.Forms.Label
    Friend WithEvents TXT_WEB As System.Windows.Forms.TextBox
    Friend WithEvents LAB_Dp As System.Windows.Forms.Label
    Friend WithEvents TXT_Dp As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Dp As System.Windows.Forms.Label
    Friend WithEvents LAB_Tp As System.Windows.Forms.Label
    Friend WithEvents TXT_Tp As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Tp As System.Windows.Forms.Label
    Friend WithEvents LAB_A As System.Windows.Forms.Label
    Friend WithEvents TXT_A As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_A As System.Windows.Forms.Label
    Friend WithEvents LAB_I As System.Windows.Forms.Label
    Friend WithEvents TXT_I As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_I As System.Windows.Forms.Label
    Friend WithEvents LAB_Sxx As System.Windows.Forms.Label
    Friend WithEvents TXT_Sxx As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Sxx As System.Windows.Forms.Label
    Friend WithEvents LAB_Zxx As System.Windows.Forms.Label
    Friend WithEvents TXT_Zxx As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Zxx As System.Windows.Forms.Label
    Friend WithEvents LAB_Fy As System.Windows.Forms.Label
    Friend WithEvents TXT_Fy As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Fy As System.Windows.Forms.Label
    Friend WithEvents LAB_Fu As System.Windows.Forms.Label
    Friend WithEvents TXT_Fu As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Fu As System.Windows.Forms.Label
    Friend WithEvents LAB_E As System.Windows.Forms.Label
    Friend WithEvents TXT_E As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_E As System.Windows.Forms.Label
    Friend WithEvents LAB_Ty As System.Windows.Forms.Label
    Friend WithEvents TXT_Ty As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Ty As System.Windows.Forms.Label
    Friend WithEvents LAB_Tplastic As System.Windows.Forms.Label
    Friend WithEvents TXT_Tplastic As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Tplastic As System.Windows.Forms.Label
    Friend WithEvents GRB_Plates As System.Windows.Forms.GroupBox
    Friend WithEvents LAB_Nhelix As System.Windows.Forms.Label
    Friend WithEvents TXT_Nhelix As System.Windows.Forms.TextBox
    Friend WithEvents LAB_InitialOffset As System.Windows.Forms.Label
    Friend WithEvents TXT_InitialOffset As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_InitialOffset As System.Windows.Forms.Label
    Friend WithEvents LAB_Dh As System.Windows.Forms.Label
    Friend WithEvents TXT_Dh As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Dh As System.Windows.Forms.Label
    Friend WithEvents LAB_S As System.Windows.Forms.Label
    Friend WithEvents TXT_S As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_S As System.Windows.Forms.Label
    Friend WithEvents LAB_Th As System.Windows.Forms.Label
    Friend WithEvents TXT_Th As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Th As System.Windows.Forms.Label
    Friend WithEvents LAB_Pitch As System.Windows.Forms.Label
    Friend WithEvents TXT_Pitch As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Pitch As System.Windows.Forms.Label
    Friend WithEvents LAB_Qs As System.Windows.Forms.Label
    Friend WithEvents TXT_Qs As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Qs As System.Windows.Forms.Label
    Friend WithEvents LAB_QsAll As System.Windows.Forms.Label
    Friend WithEvents TXT_QsAll As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_QsAll As System.Windows.Forms.Label
    Friend WithEvents LAB_QuT As System.Windows.Forms.Label
    Friend WithEvents TXT_QuT As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_QuT As System.Windows.Forms.Label
    Friend WithEvents LAB_Qshaft As System.Windows.Forms.Label
    Friend WithEvents TXT_Qshaft As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Qshaft As System.Windows.Forms.Label
    Friend WithEvents CHK_UseTorqueRatingMethod As System.Windows.Forms.CheckBox
    Friend WithEvents LAB_kT As System.Windows.Forms.Label
    Friend WithEvents TXT_kT As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_kT As System.Windows.Forms.Label
    Friend WithEvents LAB_TorqueRating As System.Windows.Forms.Label
    Friend WithEvents TXT_TorqueRating As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_TorqueRating As System.Windows.Forms.Label
    Friend WithEvents CHK_ShaftIsGrouted As System.Windows.Forms.CheckBox
    Friend WithEvents LAB_ShaftGroutDiameter As System.Windows.Forms.Label
    Friend WithEvents TXT_ShaftGroutDiameter As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_ShaftGroutDiameter As System.Windows.Forms.Label
    Friend WithEvents LAB_ElasticModification As System.Windows.Forms.Label
    Friend WithEvents TXT_ElasticModification As System.Windows.Forms.TextBox
    Friend WithEvents BTNOk As Elegant.Ui.Button
    Friend WithEvents BTNCancel As Elegant.Ui.Button
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents FormFrameSkinner1 As Elegant.Ui.FormFrameSkinner
End Class
