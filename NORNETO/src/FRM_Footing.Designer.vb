<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_Footing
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
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.LabelName = New System.Windows.Forms.Label()
        Me.TXT_Name = New Elegant.Ui.TextBox()
        Me.GRB_Geo = New System.Windows.Forms.GroupBox()
        Me.LabelX = New System.Windows.Forms.Label()
        Me.TXT_X = New Elegant.Ui.TextBox()
        Me.LAB_UL1 = New System.Windows.Forms.Label()
        Me.LabelY = New System.Windows.Forms.Label()
        Me.TXT_Y = New Elegant.Ui.TextBox()
        Me.LAB_UL2 = New System.Windows.Forms.Label()
        Me.LabelTheta = New System.Windows.Forms.Label()
        Me.TXT_Theta = New Elegant.Ui.TextBox()
        Me.LAB_Deg = New System.Windows.Forms.Label()
        Me.LabelBx = New System.Windows.Forms.Label()
        Me.TXT_Bx = New Elegant.Ui.TextBox()
        Me.LAB_UL3 = New System.Windows.Forms.Label()
        Me.LabelBy = New System.Windows.Forms.Label()
        Me.TXT_By = New Elegant.Ui.TextBox()
        Me.LAB_UL4 = New System.Windows.Forms.Label()
        Me.LabelT = New System.Windows.Forms.Label()
        Me.TXT_T = New Elegant.Ui.TextBox()
        Me.LAB_UL5 = New System.Windows.Forms.Label()
        Me.LabelL = New System.Windows.Forms.Label()
        Me.TXT_L = New Elegant.Ui.TextBox()
        Me.LAB_UL6 = New System.Windows.Forms.Label()
        Me.LabelDx = New System.Windows.Forms.Label()
        Me.TXT_Dx = New Elegant.Ui.TextBox()
        Me.LAB_UL7 = New System.Windows.Forms.Label()
        Me.LabelDy = New System.Windows.Forms.Label()
        Me.TXT_Dy = New Elegant.Ui.TextBox()
        Me.LAB_UL8 = New System.Windows.Forms.Label()
        Me.LabelDyw = New System.Windows.Forms.Label()
        Me.TXT_Dyw = New Elegant.Ui.TextBox()
        Me.LAB_UL9 = New System.Windows.Forms.Label()
        Me.LabelnMin = New System.Windows.Forms.Label()
        Me.TXT_nMin = New Elegant.Ui.TextBox()
        Me.RB_Rect = New Elegant.Ui.RadioButton()
        Me.RB_Circ = New Elegant.Ui.RadioButton()
        Me.CHK_Surface = New Elegant.Ui.CheckBox()
        Me.GRB_Stage = New System.Windows.Forms.GroupBox()
        Me.CHK_Active = New Elegant.Ui.CheckBox()
        Me.LabelZ = New System.Windows.Forms.Label()
        Me.TXT_Z = New Elegant.Ui.TextBox()
        Me.LAB_UL10 = New System.Windows.Forms.Label()
        Me.LabelP = New System.Windows.Forms.Label()
        Me.TXT_P = New Elegant.Ui.TextBox()
        Me.LAB_UF1 = New System.Windows.Forms.Label()
        Me.LabelVx = New System.Windows.Forms.Label()
        Me.TXT_Vx = New Elegant.Ui.TextBox()
        Me.LAB_UF2 = New System.Windows.Forms.Label()
        Me.LabelVy = New System.Windows.Forms.Label()
        Me.TXT_Vy = New Elegant.Ui.TextBox()
        Me.LAB_UF3 = New System.Windows.Forms.Label()
        Me.LabelMx = New System.Windows.Forms.Label()
        Me.TXT_Mx = New Elegant.Ui.TextBox()
        Me.LAB_UM1 = New System.Windows.Forms.Label()
        Me.LabelMy = New System.Windows.Forms.Label()
        Me.TXT_My = New Elegant.Ui.TextBox()
        Me.LAB_UM2 = New System.Windows.Forms.Label()
        Me.CHK_PointLoad = New Elegant.Ui.CheckBox()
        Me.CHK_Average = New Elegant.Ui.CheckBox()
        Me.CHK_AllStages = New Elegant.Ui.CheckBox()
        Me.BTNOk = New System.Windows.Forms.Button()
        Me.BTNCancel = New System.Windows.Forms.Button()
        Me.FormFrameSkinner1 = New Elegant.Ui.FormFrameSkinner()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GRB_Geo.SuspendLayout()
        Me.GRB_Stage.SuspendLayout()
        Me.SuspendLayout()
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'LabelName
        '
        Me.LabelName.AutoSize = True
        Me.LabelName.Location = New System.Drawing.Point(9, 14)
        Me.LabelName.Name = "LabelName"
        Me.LabelName.Size = New System.Drawing.Size(35, 13)
        Me.LabelName.TabIndex = 0
        Me.LabelName.Text = "Name"
        '
        'TXT_Name
        '
        Me.TXT_Name.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Name.Id = "610a6a57-53c0-4f7a-b7a8-6cf2c7f18c7a"
        Me.TXT_Name.LabelText = ""
        Me.TXT_Name.Location = New System.Drawing.Point(110, 10)
        Me.TXT_Name.Name = "TXT_Name"
        Me.TXT_Name.Size = New System.Drawing.Size(200, 21)
        Me.TXT_Name.TabIndex = 1
        Me.TXT_Name.TextEditorWidth = 194
        '
        'GRB_Geo
        '
        Me.GRB_Geo.Controls.Add(Me.LabelX)
        Me.GRB_Geo.Controls.Add(Me.TXT_X)
        Me.GRB_Geo.Controls.Add(Me.LAB_UL1)
        Me.GRB_Geo.Controls.Add(Me.LabelY)
        Me.GRB_Geo.Controls.Add(Me.TXT_Y)
        Me.GRB_Geo.Controls.Add(Me.LAB_UL2)
        Me.GRB_Geo.Controls.Add(Me.LabelTheta)
        Me.GRB_Geo.Controls.Add(Me.TXT_Theta)
        Me.GRB_Geo.Controls.Add(Me.LAB_Deg)
        Me.GRB_Geo.Controls.Add(Me.LabelBx)
        Me.GRB_Geo.Controls.Add(Me.TXT_Bx)
        Me.GRB_Geo.Controls.Add(Me.LAB_UL3)
        Me.GRB_Geo.Controls.Add(Me.LabelBy)
        Me.GRB_Geo.Controls.Add(Me.TXT_By)
        Me.GRB_Geo.Controls.Add(Me.LAB_UL4)
        Me.GRB_Geo.Controls.Add(Me.LabelT)
        Me.GRB_Geo.Controls.Add(Me.TXT_T)
        Me.GRB_Geo.Controls.Add(Me.LAB_UL5)
        Me.GRB_Geo.Controls.Add(Me.LabelL)
        Me.GRB_Geo.Controls.Add(Me.TXT_L)
        Me.GRB_Geo.Controls.Add(Me.LAB_UL6)
        Me.GRB_Geo.Controls.Add(Me.LabelDx)
        Me.GRB_Geo.Controls.Add(Me.TXT_Dx)
        Me.GRB_Geo.Controls.Add(Me.LAB_UL7)
        Me.GRB_Geo.Controls.Add(Me.LabelDy)
        Me.GRB_Geo.Controls.Add(Me.TXT_Dy)
        Me.GRB_Geo.Controls.Add(Me.LAB_UL8)
        Me.GRB_Geo.Controls.Add(Me.LabelDyw)
        Me.GRB_Geo.Controls.Add(Me.TXT_Dyw)
        Me.GRB_Geo.Controls.Add(Me.LAB_UL9)
        Me.GRB_Geo.Controls.Add(Me.LabelnMin)
        Me.GRB_Geo.Controls.Add(Me.TXT_nMin)
        Me.GRB_Geo.Controls.Add(Me.RB_Rect)
        Me.GRB_Geo.Controls.Add(Me.RB_Circ)
        Me.GRB_Geo.Controls.Add(Me.CHK_Surface)
        Me.GRB_Geo.Location = New System.Drawing.Point(8, 38)
        Me.GRB_Geo.Name = "GRB_Geo"
        Me.GRB_Geo.Size = New System.Drawing.Size(330, 366)
        Me.GRB_Geo.TabIndex = 2
        Me.GRB_Geo.TabStop = False
        Me.GRB_Geo.Text = "Footing geometry"
        '
        'LabelX
        '
        Me.LabelX.AutoSize = True
        Me.LabelX.Location = New System.Drawing.Point(9, 21)
        Me.LabelX.Name = "LabelX"
        Me.LabelX.Size = New System.Drawing.Size(90, 13)
        Me.LabelX.TabIndex = 0
        Me.LabelX.Text = "Center X"
        '
        'TXT_X
        '
        Me.TXT_X.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_X.Id = "46f96bfa-f3f5-4175-90f3-8e68480da1fc"
        Me.TXT_X.LabelText = ""
        Me.TXT_X.Location = New System.Drawing.Point(112, 17)
        Me.TXT_X.Name = "TXT_X"
        Me.TXT_X.Size = New System.Drawing.Size(90, 21)
        Me.TXT_X.TabIndex = 1
        Me.TXT_X.TextEditorWidth = 84
        '
        'LAB_UL1
        '
        Me.LAB_UL1.AutoSize = True
        Me.LAB_UL1.Location = New System.Drawing.Point(208, 21)
        Me.LAB_UL1.Name = "LAB_UL1"
        Me.LAB_UL1.Size = New System.Drawing.Size(30, 13)
        Me.LAB_UL1.TabIndex = 2
        Me.LAB_UL1.Text = ""
        '
        'LabelY
        '
        Me.LabelY.AutoSize = True
        Me.LabelY.Location = New System.Drawing.Point(9, 48)
        Me.LabelY.Name = "LabelY"
        Me.LabelY.Size = New System.Drawing.Size(90, 13)
        Me.LabelY.TabIndex = 3
        Me.LabelY.Text = "Center Y"
        '
        'TXT_Y
        '
        Me.TXT_Y.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Y.Id = "12af0328-cd45-454b-9f40-7adeda0cd928"
        Me.TXT_Y.LabelText = ""
        Me.TXT_Y.Location = New System.Drawing.Point(112, 44)
        Me.TXT_Y.Name = "TXT_Y"
        Me.TXT_Y.Size = New System.Drawing.Size(90, 21)
        Me.TXT_Y.TabIndex = 4
        Me.TXT_Y.TextEditorWidth = 84
        '
        'LAB_UL2
        '
        Me.LAB_UL2.AutoSize = True
        Me.LAB_UL2.Location = New System.Drawing.Point(208, 48)
        Me.LAB_UL2.Name = "LAB_UL2"
        Me.LAB_UL2.Size = New System.Drawing.Size(30, 13)
        Me.LAB_UL2.TabIndex = 5
        Me.LAB_UL2.Text = ""
        '
        'LabelTheta
        '
        Me.LabelTheta.AutoSize = True
        Me.LabelTheta.Location = New System.Drawing.Point(9, 75)
        Me.LabelTheta.Name = "LabelTheta"
        Me.LabelTheta.Size = New System.Drawing.Size(90, 13)
        Me.LabelTheta.TabIndex = 6
        Me.LabelTheta.Text = "Rotation (plan)"
        '
        'TXT_Theta
        '
        Me.TXT_Theta.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Theta.Id = "74027ffa-ac98-42c1-a1bb-a20b9f0d0226"
        Me.TXT_Theta.LabelText = ""
        Me.TXT_Theta.Location = New System.Drawing.Point(112, 71)
        Me.TXT_Theta.Name = "TXT_Theta"
        Me.TXT_Theta.Size = New System.Drawing.Size(90, 21)
        Me.TXT_Theta.TabIndex = 7
        Me.TXT_Theta.TextEditorWidth = 84
        '
        'LAB_Deg
        '
        Me.LAB_Deg.AutoSize = True
        Me.LAB_Deg.Location = New System.Drawing.Point(208, 75)
        Me.LAB_Deg.Name = "LAB_Deg"
        Me.LAB_Deg.Size = New System.Drawing.Size(30, 13)
        Me.LAB_Deg.TabIndex = 8
        Me.LAB_Deg.Text = ""
        '
        'LabelBx
        '
        Me.LabelBx.AutoSize = True
        Me.LabelBx.Location = New System.Drawing.Point(9, 102)
        Me.LabelBx.Name = "LabelBx"
        Me.LabelBx.Size = New System.Drawing.Size(90, 13)
        Me.LabelBx.TabIndex = 9
        Me.LabelBx.Text = "Width Bx"
        '
        'TXT_Bx
        '
        Me.TXT_Bx.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Bx.Id = "9a70d58e-bbab-4334-bd62-43a3e2004986"
        Me.TXT_Bx.LabelText = ""
        Me.TXT_Bx.Location = New System.Drawing.Point(112, 98)
        Me.TXT_Bx.Name = "TXT_Bx"
        Me.TXT_Bx.Size = New System.Drawing.Size(90, 21)
        Me.TXT_Bx.TabIndex = 10
        Me.TXT_Bx.TextEditorWidth = 84
        '
        'LAB_UL3
        '
        Me.LAB_UL3.AutoSize = True
        Me.LAB_UL3.Location = New System.Drawing.Point(208, 102)
        Me.LAB_UL3.Name = "LAB_UL3"
        Me.LAB_UL3.Size = New System.Drawing.Size(30, 13)
        Me.LAB_UL3.TabIndex = 11
        Me.LAB_UL3.Text = ""
        '
        'LabelBy
        '
        Me.LabelBy.AutoSize = True
        Me.LabelBy.Location = New System.Drawing.Point(9, 129)
        Me.LabelBy.Name = "LabelBy"
        Me.LabelBy.Size = New System.Drawing.Size(90, 13)
        Me.LabelBy.TabIndex = 12
        Me.LabelBy.Text = "Width By"
        '
        'TXT_By
        '
        Me.TXT_By.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_By.Id = "c28119ef-79e2-4203-9d28-0f7cb0ad6eb7"
        Me.TXT_By.LabelText = ""
        Me.TXT_By.Location = New System.Drawing.Point(112, 125)
        Me.TXT_By.Name = "TXT_By"
        Me.TXT_By.Size = New System.Drawing.Size(90, 21)
        Me.TXT_By.TabIndex = 13
        Me.TXT_By.TextEditorWidth = 84
        '
        'LAB_UL4
        '
        Me.LAB_UL4.AutoSize = True
        Me.LAB_UL4.Location = New System.Drawing.Point(208, 129)
        Me.LAB_UL4.Name = "LAB_UL4"
        Me.LAB_UL4.Size = New System.Drawing.Size(30, 13)
        Me.LAB_UL4.TabIndex = 14
        Me.LAB_UL4.Text = ""
        '
        'LabelT
        '
        Me.LabelT.AutoSize = True
        Me.LabelT.Location = New System.Drawing.Point(9, 156)
        Me.LabelT.Name = "LabelT"
        Me.LabelT.Size = New System.Drawing.Size(90, 13)
        Me.LabelT.TabIndex = 15
        Me.LabelT.Text = "Thickness T"
        '
        'TXT_T
        '
        Me.TXT_T.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_T.Id = "81d005a3-98c0-4b77-8cf2-f86c1c278365"
        Me.TXT_T.LabelText = ""
        Me.TXT_T.Location = New System.Drawing.Point(112, 152)
        Me.TXT_T.Name = "TXT_T"
        Me.TXT_T.Size = New System.Drawing.Size(90, 21)
        Me.TXT_T.TabIndex = 16
        Me.TXT_T.TextEditorWidth = 84
        '
        'LAB_UL5
        '
        Me.LAB_UL5.AutoSize = True
        Me.LAB_UL5.Location = New System.Drawing.Point(208, 156)
        Me.LAB_UL5.Name = "LAB_UL5"
        Me.LAB_UL5.Size = New System.Drawing.Size(30, 13)
        Me.LAB_UL5.TabIndex = 17
        Me.LAB_UL5.Text = ""
        '
        'LabelL
        '
        Me.LabelL.AutoSize = True
        Me.LabelL.Location = New System.Drawing.Point(9, 183)
        Me.LabelL.Name = "LabelL"
        Me.LabelL.Size = New System.Drawing.Size(90, 13)
        Me.LabelL.TabIndex = 18
        Me.LabelL.Text = "Column length L"
        '
        'TXT_L
        '
        Me.TXT_L.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_L.Id = "3d81f944-8be3-4647-961a-fa4eabbfddaa"
        Me.TXT_L.LabelText = ""
        Me.TXT_L.Location = New System.Drawing.Point(112, 179)
        Me.TXT_L.Name = "TXT_L"
        Me.TXT_L.Size = New System.Drawing.Size(90, 21)
        Me.TXT_L.TabIndex = 19
        Me.TXT_L.TextEditorWidth = 84
        '
        'LAB_UL6
        '
        Me.LAB_UL6.AutoSize = True
        Me.LAB_UL6.Location = New System.Drawing.Point(208, 183)
        Me.LAB_UL6.Name = "LAB_UL6"
        Me.LAB_UL6.Size = New System.Drawing.Size(30, 13)
        Me.LAB_UL6.TabIndex = 20
        Me.LAB_UL6.Text = ""
        '
        'LabelDx
        '
        Me.LabelDx.AutoSize = True
        Me.LabelDx.Location = New System.Drawing.Point(9, 210)
        Me.LabelDx.Name = "LabelDx"
        Me.LabelDx.Size = New System.Drawing.Size(90, 13)
        Me.LabelDx.TabIndex = 21
        Me.LabelDx.Text = "Mesh step Dx"
        '
        'TXT_Dx
        '
        Me.TXT_Dx.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Dx.Id = "2bcac7a3-2dd0-46e2-99f2-08ff22ca4ac5"
        Me.TXT_Dx.LabelText = ""
        Me.TXT_Dx.Location = New System.Drawing.Point(112, 206)
        Me.TXT_Dx.Name = "TXT_Dx"
        Me.TXT_Dx.Size = New System.Drawing.Size(90, 21)
        Me.TXT_Dx.TabIndex = 22
        Me.TXT_Dx.TextEditorWidth = 84
        '
        'LAB_UL7
        '
        Me.LAB_UL7.AutoSize = True
        Me.LAB_UL7.Location = New System.Drawing.Point(208, 210)
        Me.LAB_UL7.Name = "LAB_UL7"
        Me.LAB_UL7.Size = New System.Drawing.Size(30, 13)
        Me.LAB_UL7.TabIndex = 23
        Me.LAB_UL7.Text = ""
        '
        'LabelDy
        '
        Me.LabelDy.AutoSize = True
        Me.LabelDy.Location = New System.Drawing.Point(9, 237)
        Me.LabelDy.Name = "LabelDy"
        Me.LabelDy.Size = New System.Drawing.Size(90, 13)
        Me.LabelDy.TabIndex = 24
        Me.LabelDy.Text = "Mesh step Dy"
        '
        'TXT_Dy
        '
        Me.TXT_Dy.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Dy.Id = "285f5ba1-a8ae-4c51-942d-97f33987aa83"
        Me.TXT_Dy.LabelText = ""
        Me.TXT_Dy.Location = New System.Drawing.Point(112, 233)
        Me.TXT_Dy.Name = "TXT_Dy"
        Me.TXT_Dy.Size = New System.Drawing.Size(90, 21)
        Me.TXT_Dy.TabIndex = 25
        Me.TXT_Dy.TextEditorWidth = 84
        '
        'LAB_UL8
        '
        Me.LAB_UL8.AutoSize = True
        Me.LAB_UL8.Location = New System.Drawing.Point(208, 237)
        Me.LAB_UL8.Name = "LAB_UL8"
        Me.LAB_UL8.Size = New System.Drawing.Size(30, 13)
        Me.LAB_UL8.TabIndex = 26
        Me.LAB_UL8.Text = ""
        '
        'LabelDyw
        '
        Me.LabelDyw.AutoSize = True
        Me.LabelDyw.Location = New System.Drawing.Point(9, 264)
        Me.LabelDyw.Name = "LabelDyw"
        Me.LabelDyw.Size = New System.Drawing.Size(90, 13)
        Me.LabelDyw.TabIndex = 27
        Me.LabelDyw.Text = "Mesh step at wall"
        '
        'TXT_Dyw
        '
        Me.TXT_Dyw.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Dyw.Id = "ef91e85d-04fc-49c5-8673-6cd16a2ae2c5"
        Me.TXT_Dyw.LabelText = ""
        Me.TXT_Dyw.Location = New System.Drawing.Point(112, 260)
        Me.TXT_Dyw.Name = "TXT_Dyw"
        Me.TXT_Dyw.Size = New System.Drawing.Size(90, 21)
        Me.TXT_Dyw.TabIndex = 28
        Me.TXT_Dyw.TextEditorWidth = 84
        '
        'LAB_UL9
        '
        Me.LAB_UL9.AutoSize = True
        Me.LAB_UL9.Location = New System.Drawing.Point(208, 264)
        Me.LAB_UL9.Name = "LAB_UL9"
        Me.LAB_UL9.Size = New System.Drawing.Size(30, 13)
        Me.LAB_UL9.TabIndex = 29
        Me.LAB_UL9.Text = ""
        '
        'LabelnMin
        '
        Me.LabelnMin.AutoSize = True
        Me.LabelnMin.Location = New System.Drawing.Point(9, 291)
        Me.LabelnMin.Name = "LabelnMin"
        Me.LabelnMin.Size = New System.Drawing.Size(90, 13)
        Me.LabelnMin.TabIndex = 30
        Me.LabelnMin.Text = "Min. divisions"
        '
        'TXT_nMin
        '
        Me.TXT_nMin.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_nMin.Id = "fbdced4c-ae3d-4ba5-87ba-6b2af1ca9111"
        Me.TXT_nMin.LabelText = ""
        Me.TXT_nMin.Location = New System.Drawing.Point(112, 287)
        Me.TXT_nMin.Name = "TXT_nMin"
        Me.TXT_nMin.Size = New System.Drawing.Size(90, 21)
        Me.TXT_nMin.TabIndex = 31
        Me.TXT_nMin.TextEditorWidth = 84
        '
        'RB_Rect
        '
        Me.RB_Rect.Id = "7e743d06-6fa8-474d-8795-a9d0f42e92e8"
        Me.RB_Rect.Location = New System.Drawing.Point(10, 316)
        Me.RB_Rect.Name = "RB_Rect"
        Me.RB_Rect.Size = New System.Drawing.Size(150, 20)
        Me.RB_Rect.TabIndex = 32
        Me.RB_Rect.Text = "Rectangular"
        '
        'RB_Circ
        '
        Me.RB_Circ.Id = "fdfdfb95-5132-4882-8310-cf0d97ab0a5a"
        Me.RB_Circ.Location = New System.Drawing.Point(170, 316)
        Me.RB_Circ.Name = "RB_Circ"
        Me.RB_Circ.Size = New System.Drawing.Size(150, 20)
        Me.RB_Circ.TabIndex = 33
        Me.RB_Circ.Text = "Circular"
        '
        'CHK_Surface
        '
        Me.CHK_Surface.Id = "c84dd1fc-4179-4d83-b411-f44090edbba2"
        Me.CHK_Surface.Location = New System.Drawing.Point(10, 340)
        Me.CHK_Surface.Name = "CHK_Surface"
        Me.CHK_Surface.Size = New System.Drawing.Size(310, 20)
        Me.CHK_Surface.TabIndex = 34
        Me.CHK_Surface.Text = "Footing follows the ground surface"
        '
        'GRB_Stage
        '
        Me.GRB_Stage.Controls.Add(Me.CHK_Active)
        Me.GRB_Stage.Controls.Add(Me.LabelZ)
        Me.GRB_Stage.Controls.Add(Me.TXT_Z)
        Me.GRB_Stage.Controls.Add(Me.LAB_UL10)
        Me.GRB_Stage.Controls.Add(Me.LabelP)
        Me.GRB_Stage.Controls.Add(Me.TXT_P)
        Me.GRB_Stage.Controls.Add(Me.LAB_UF1)
        Me.GRB_Stage.Controls.Add(Me.LabelVx)
        Me.GRB_Stage.Controls.Add(Me.TXT_Vx)
        Me.GRB_Stage.Controls.Add(Me.LAB_UF2)
        Me.GRB_Stage.Controls.Add(Me.LabelVy)
        Me.GRB_Stage.Controls.Add(Me.TXT_Vy)
        Me.GRB_Stage.Controls.Add(Me.LAB_UF3)
        Me.GRB_Stage.Controls.Add(Me.LabelMx)
        Me.GRB_Stage.Controls.Add(Me.TXT_Mx)
        Me.GRB_Stage.Controls.Add(Me.LAB_UM1)
        Me.GRB_Stage.Controls.Add(Me.LabelMy)
        Me.GRB_Stage.Controls.Add(Me.TXT_My)
        Me.GRB_Stage.Controls.Add(Me.LAB_UM2)
        Me.GRB_Stage.Controls.Add(Me.CHK_PointLoad)
        Me.GRB_Stage.Controls.Add(Me.CHK_Average)
        Me.GRB_Stage.Controls.Add(Me.CHK_AllStages)
        Me.GRB_Stage.Location = New System.Drawing.Point(346, 38)
        Me.GRB_Stage.Name = "GRB_Stage"
        Me.GRB_Stage.Size = New System.Drawing.Size(260, 366)
        Me.GRB_Stage.TabIndex = 3
        Me.GRB_Stage.TabStop = False
        Me.GRB_Stage.Text = "Values at stage"
        '
        'CHK_Active
        '
        Me.CHK_Active.Id = "923bad29-61d1-4249-99a0-f7b8809d8e95"
        Me.CHK_Active.Location = New System.Drawing.Point(10, 17)
        Me.CHK_Active.Name = "CHK_Active"
        Me.CHK_Active.Size = New System.Drawing.Size(240, 20)
        Me.CHK_Active.TabIndex = 0
        Me.CHK_Active.Text = "Footing is active in this stage"
        '
        'LabelZ
        '
        Me.LabelZ.AutoSize = True
        Me.LabelZ.Location = New System.Drawing.Point(9, 45)
        Me.LabelZ.Name = "LabelZ"
        Me.LabelZ.Size = New System.Drawing.Size(90, 13)
        Me.LabelZ.TabIndex = 1
        Me.LabelZ.Text = "Base elevation z"
        '
        'TXT_Z
        '
        Me.TXT_Z.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Z.Id = "998c1222-871b-4b0f-983c-c36e5a8aa279"
        Me.TXT_Z.LabelText = ""
        Me.TXT_Z.Location = New System.Drawing.Point(112, 41)
        Me.TXT_Z.Name = "TXT_Z"
        Me.TXT_Z.Size = New System.Drawing.Size(90, 21)
        Me.TXT_Z.TabIndex = 2
        Me.TXT_Z.TextEditorWidth = 84
        '
        'LAB_UL10
        '
        Me.LAB_UL10.AutoSize = True
        Me.LAB_UL10.Location = New System.Drawing.Point(208, 45)
        Me.LAB_UL10.Name = "LAB_UL10"
        Me.LAB_UL10.Size = New System.Drawing.Size(30, 13)
        Me.LAB_UL10.TabIndex = 3
        Me.LAB_UL10.Text = ""
        '
        'LabelP
        '
        Me.LabelP.AutoSize = True
        Me.LabelP.Location = New System.Drawing.Point(9, 72)
        Me.LabelP.Name = "LabelP"
        Me.LabelP.Size = New System.Drawing.Size(90, 13)
        Me.LabelP.TabIndex = 4
        Me.LabelP.Text = "Vertical load P"
        '
        'TXT_P
        '
        Me.TXT_P.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_P.Id = "1a46d595-e956-44de-af95-88352c8156aa"
        Me.TXT_P.LabelText = ""
        Me.TXT_P.Location = New System.Drawing.Point(112, 68)
        Me.TXT_P.Name = "TXT_P"
        Me.TXT_P.Size = New System.Drawing.Size(90, 21)
        Me.TXT_P.TabIndex = 5
        Me.TXT_P.TextEditorWidth = 84
        '
        'LAB_UF1
        '
        Me.LAB_UF1.AutoSize = True
        Me.LAB_UF1.Location = New System.Drawing.Point(208, 72)
        Me.LAB_UF1.Name = "LAB_UF1"
        Me.LAB_UF1.Size = New System.Drawing.Size(30, 13)
        Me.LAB_UF1.TabIndex = 6
        Me.LAB_UF1.Text = ""
        '
        'LabelVx
        '
        Me.LabelVx.AutoSize = True
        Me.LabelVx.Location = New System.Drawing.Point(9, 99)
        Me.LabelVx.Name = "LabelVx"
        Me.LabelVx.Size = New System.Drawing.Size(90, 13)
        Me.LabelVx.TabIndex = 7
        Me.LabelVx.Text = "Shear Vx"
        '
        'TXT_Vx
        '
        Me.TXT_Vx.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Vx.Id = "85cd9431-19f3-419f-95f0-e6afb0f4508a"
        Me.TXT_Vx.LabelText = ""
        Me.TXT_Vx.Location = New System.Drawing.Point(112, 95)
        Me.TXT_Vx.Name = "TXT_Vx"
        Me.TXT_Vx.Size = New System.Drawing.Size(90, 21)
        Me.TXT_Vx.TabIndex = 8
        Me.TXT_Vx.TextEditorWidth = 84
        '
        'LAB_UF2
        '
        Me.LAB_UF2.AutoSize = True
        Me.LAB_UF2.Location = New System.Drawing.Point(208, 99)
        Me.LAB_UF2.Name = "LAB_UF2"
        Me.LAB_UF2.Size = New System.Drawing.Size(30, 13)
        Me.LAB_UF2.TabIndex = 9
        Me.LAB_UF2.Text = ""
        '
        'LabelVy
        '
        Me.LabelVy.AutoSize = True
        Me.LabelVy.Location = New System.Drawing.Point(9, 126)
        Me.LabelVy.Name = "LabelVy"
        Me.LabelVy.Size = New System.Drawing.Size(90, 13)
        Me.LabelVy.TabIndex = 10
        Me.LabelVy.Text = "Shear Vy"
        '
        'TXT_Vy
        '
        Me.TXT_Vy.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Vy.Id = "ac024299-d323-49b4-bd6e-bfe5db661fdc"
        Me.TXT_Vy.LabelText = ""
        Me.TXT_Vy.Location = New System.Drawing.Point(112, 122)
        Me.TXT_Vy.Name = "TXT_Vy"
        Me.TXT_Vy.Size = New System.Drawing.Size(90, 21)
        Me.TXT_Vy.TabIndex = 11
        Me.TXT_Vy.TextEditorWidth = 84
        '
        'LAB_UF3
        '
        Me.LAB_UF3.AutoSize = True
        Me.LAB_UF3.Location = New System.Drawing.Point(208, 126)
        Me.LAB_UF3.Name = "LAB_UF3"
        Me.LAB_UF3.Size = New System.Drawing.Size(30, 13)
        Me.LAB_UF3.TabIndex = 12
        Me.LAB_UF3.Text = ""
        '
        'LabelMx
        '
        Me.LabelMx.AutoSize = True
        Me.LabelMx.Location = New System.Drawing.Point(9, 153)
        Me.LabelMx.Name = "LabelMx"
        Me.LabelMx.Size = New System.Drawing.Size(90, 13)
        Me.LabelMx.TabIndex = 13
        Me.LabelMx.Text = "Moment Mx"
        '
        'TXT_Mx
        '
        Me.TXT_Mx.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Mx.Id = "b5c1347c-759e-46d0-a7ab-14ebb1e9fa4f"
        Me.TXT_Mx.LabelText = ""
        Me.TXT_Mx.Location = New System.Drawing.Point(112, 149)
        Me.TXT_Mx.Name = "TXT_Mx"
        Me.TXT_Mx.Size = New System.Drawing.Size(90, 21)
        Me.TXT_Mx.TabIndex = 14
        Me.TXT_Mx.TextEditorWidth = 84
        '
        'LAB_UM1
        '
        Me.LAB_UM1.AutoSize = True
        Me.LAB_UM1.Location = New System.Drawing.Point(208, 153)
        Me.LAB_UM1.Name = "LAB_UM1"
        Me.LAB_UM1.Size = New System.Drawing.Size(30, 13)
        Me.LAB_UM1.TabIndex = 15
        Me.LAB_UM1.Text = ""
        '
        'LabelMy
        '
        Me.LabelMy.AutoSize = True
        Me.LabelMy.Location = New System.Drawing.Point(9, 180)
        Me.LabelMy.Name = "LabelMy"
        Me.LabelMy.Size = New System.Drawing.Size(90, 13)
        Me.LabelMy.TabIndex = 16
        Me.LabelMy.Text = "Moment My"
        '
        'TXT_My
        '
        Me.TXT_My.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_My.Id = "2481fc2e-b882-43d0-b9a3-9b905201daae"
        Me.TXT_My.LabelText = ""
        Me.TXT_My.Location = New System.Drawing.Point(112, 176)
        Me.TXT_My.Name = "TXT_My"
        Me.TXT_My.Size = New System.Drawing.Size(90, 21)
        Me.TXT_My.TabIndex = 17
        Me.TXT_My.TextEditorWidth = 84
        '
        'LAB_UM2
        '
        Me.LAB_UM2.AutoSize = True
        Me.LAB_UM2.Location = New System.Drawing.Point(208, 180)
        Me.LAB_UM2.Name = "LAB_UM2"
        Me.LAB_UM2.Size = New System.Drawing.Size(30, 13)
        Me.LAB_UM2.TabIndex = 18
        Me.LAB_UM2.Text = ""
        '
        'CHK_PointLoad
        '
        Me.CHK_PointLoad.Id = "602259c4-7e7e-4509-b890-debf248fa6bc"
        Me.CHK_PointLoad.Location = New System.Drawing.Point(10, 234)
        Me.CHK_PointLoad.Name = "CHK_PointLoad"
        Me.CHK_PointLoad.Size = New System.Drawing.Size(240, 20)
        Me.CHK_PointLoad.TabIndex = 19
        Me.CHK_PointLoad.Text = "Treat as a point load"
        '
        'CHK_Average
        '
        Me.CHK_Average.Id = "268e48e7-6f1b-4f60-bed1-60a57173ce97"
        Me.CHK_Average.Location = New System.Drawing.Point(10, 256)
        Me.CHK_Average.Name = "CHK_Average"
        Me.CHK_Average.Size = New System.Drawing.Size(240, 20)
        Me.CHK_Average.TabIndex = 20
        Me.CHK_Average.Text = "Average the load over the support spacing"
        '
        'CHK_AllStages
        '
        Me.CHK_AllStages.Id = "8a58d796-0574-4533-a175-e797633ce58e"
        Me.CHK_AllStages.Location = New System.Drawing.Point(10, 284)
        Me.CHK_AllStages.Name = "CHK_AllStages"
        Me.CHK_AllStages.Size = New System.Drawing.Size(240, 36)
        Me.CHK_AllStages.TabIndex = 21
        Me.CHK_AllStages.Text = "Apply the same loads and options to all stages"
        '
        'BTNOk
        '
        Me.BTNOk.Location = New System.Drawing.Point(482, 412)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(58, 23)
        Me.BTNOk.TabIndex = 4
        Me.BTNOk.Text = "OK"
        Me.BTNOk.UseVisualStyleBackColor = True
        '
        'BTNCancel
        '
        Me.BTNCancel.Location = New System.Drawing.Point(548, 412)
        Me.BTNCancel.Name = "BTNCancel"
        Me.BTNCancel.Size = New System.Drawing.Size(58, 23)
        Me.BTNCancel.TabIndex = 5
        Me.BTNCancel.Text = "Cancel"
        Me.BTNCancel.CausesValidation = False
        Me.BTNCancel.UseVisualStyleBackColor = True
        '
        'FormFrameSkinner1
        '
        Me.FormFrameSkinner1.Form = Me
        '
        'FRM_Footing
        '
        Me.AcceptButton = Me.BTNOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.BTNCancel
        Me.ClientSize = New System.Drawing.Size(614, 443)
        Me.Controls.Add(Me.LabelName)
        Me.Controls.Add(Me.TXT_Name)
        Me.Controls.Add(Me.GRB_Geo)
        Me.Controls.Add(Me.GRB_Stage)
        Me.Controls.Add(Me.BTNOk)
        Me.Controls.Add(Me.BTNCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_Footing"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Footing"
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GRB_Geo.ResumeLayout(False)
        Me.GRB_Geo.PerformLayout()
        Me.GRB_Stage.ResumeLayout(False)
        Me.GRB_Stage.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents LabelName As System.Windows.Forms.Label
    Friend WithEvents TXT_Name As Elegant.Ui.TextBox
    Friend WithEvents GRB_Geo As System.Windows.Forms.GroupBox
    Friend WithEvents LabelX As System.Windows.Forms.Label
    Friend WithEvents TXT_X As Elegant.Ui.TextBox
    Friend WithEvents LAB_UL1 As System.Windows.Forms.Label
    Friend WithEvents LabelY As System.Windows.Forms.Label
    Friend WithEvents TXT_Y As Elegant.Ui.TextBox
    Friend WithEvents LAB_UL2 As System.Windows.Forms.Label
    Friend WithEvents LabelTheta As System.Windows.Forms.Label
    Friend WithEvents TXT_Theta As Elegant.Ui.TextBox
    Friend WithEvents LAB_Deg As System.Windows.Forms.Label
    Friend WithEvents LabelBx As System.Windows.Forms.Label
    Friend WithEvents TXT_Bx As Elegant.Ui.TextBox
    Friend WithEvents LAB_UL3 As System.Windows.Forms.Label
    Friend WithEvents LabelBy As System.Windows.Forms.Label
    Friend WithEvents TXT_By As Elegant.Ui.TextBox
    Friend WithEvents LAB_UL4 As System.Windows.Forms.Label
    Friend WithEvents LabelT As System.Windows.Forms.Label
    Friend WithEvents TXT_T As Elegant.Ui.TextBox
    Friend WithEvents LAB_UL5 As System.Windows.Forms.Label
    Friend WithEvents LabelL As System.Windows.Forms.Label
    Friend WithEvents TXT_L As Elegant.Ui.TextBox
    Friend WithEvents LAB_UL6 As System.Windows.Forms.Label
    Friend WithEvents LabelDx As System.Windows.Forms.Label
    Friend WithEvents TXT_Dx As Elegant.Ui.TextBox
    Friend WithEvents LAB_UL7 As System.Windows.Forms.Label
    Friend WithEvents LabelDy As System.Windows.Forms.Label
    Friend WithEvents TXT_Dy As Elegant.Ui.TextBox
    Friend WithEvents LAB_UL8 As System.Windows.Forms.Label
    Friend WithEvents LabelDyw As System.Windows.Forms.Label
    Friend WithEvents TXT_Dyw As Elegant.Ui.TextBox
    Friend WithEvents LAB_UL9 As System.Windows.Forms.Label
    Friend WithEvents LabelnMin As System.Windows.Forms.Label
    Friend WithEvents TXT_nMin As Elegant.Ui.TextBox
    Friend WithEvents RB_Rect As Elegant.Ui.RadioButton
    Friend WithEvents RB_Circ As Elegant.Ui.RadioButton
    Friend WithEvents CHK_Surface As Elegant.Ui.CheckBox
    Friend WithEvents GRB_Stage As System.Windows.Forms.GroupBox
    Friend WithEvents CHK_Active As Elegant.Ui.CheckBox
    Friend WithEvents LabelZ As System.Windows.Forms.Label
    Friend WithEvents TXT_Z As Elegant.Ui.TextBox
    Friend WithEvents LAB_UL10 As System.Windows.Forms.Label
    Friend WithEvents LabelP As System.Windows.Forms.Label
    Friend WithEvents TXT_P As Elegant.Ui.TextBox
    Friend WithEvents LAB_UF1 As System.Windows.Forms.Label
    Friend WithEvents LabelVx As System.Windows.Forms.Label
    Friend WithEvents TXT_Vx As Elegant.Ui.TextBox
    Friend WithEvents LAB_UF2 As System.Windows.Forms.Label
    Friend WithEvents LabelVy As System.Windows.Forms.Label
    Friend WithEvents TXT_Vy As Elegant.Ui.TextBox
    Friend WithEvents LAB_UF3 As System.Windows.Forms.Label
    Friend WithEvents LabelMx As System.Windows.Forms.Label
    Friend WithEvents TXT_Mx As Elegant.Ui.TextBox
    Friend WithEvents LAB_UM1 As System.Windows.Forms.Label
    Friend WithEvents LabelMy As System.Windows.Forms.Label
    Friend WithEvents TXT_My As Elegant.Ui.TextBox
    Friend WithEvents LAB_UM2 As System.Windows.Forms.Label
    Friend WithEvents CHK_PointLoad As Elegant.Ui.CheckBox
    Friend WithEvents CHK_Average As Elegant.Ui.CheckBox
    Friend WithEvents CHK_AllStages As Elegant.Ui.CheckBox
    Friend WithEvents BTNOk As System.Windows.Forms.Button
    Friend WithEvents BTNCancel As System.Windows.Forms.Button
    Friend WithEvents FormFrameSkinner1 As Elegant.Ui.FormFrameSkinner
End Class
