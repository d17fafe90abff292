<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_SlopeOptions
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
        Me.TAB_Options = New System.Windows.Forms.TabControl()
        Me.TP_General = New System.Windows.Forms.TabPage()
        Me.LAB_nIter = New System.Windows.Forms.Label()
        Me.TXT_nIter = New System.Windows.Forms.TextBox()
        Me.LAB_TOL = New System.Windows.Forms.Label()
        Me.TXT_TOL = New System.Windows.Forms.TextBox()
        Me.LAB_nMIN = New System.Windows.Forms.Label()
        Me.TXT_nMIN = New System.Windows.Forms.TextBox()
        Me.CHK_UseUserSurface = New System.Windows.Forms.CheckBox()
        Me.CHK_UseWallShear = New System.Windows.Forms.CheckBox()
        Me.CHK_UseWallVult = New System.Windows.Forms.CheckBox()
        Me.CHK_UseTensionCrack = New System.Windows.Forms.CheckBox()
        Me.CHK_CrackAuto = New System.Windows.Forms.CheckBox()
        Me.LAB_CrackDepth = New System.Windows.Forms.Label()
        Me.TXT_CrackDepth = New System.Windows.Forms.TextBox()
        Me.LAB_U_Crack = New System.Windows.Forms.Label()
        Me.CHK_CrackWater = New System.Windows.Forms.CheckBox()
        Me.TP_Center = New System.Windows.Forms.TabPage()
        Me.LAB_xL = New System.Windows.Forms.Label()
        Me.TXT_xL = New System.Windows.Forms.TextBox()
        Me.LAB_U_xL = New System.Windows.Forms.Label()
        Me.LAB_xR = New System.Windows.Forms.Label()
        Me.TXT_xR = New System.Windows.Forms.TextBox()
        Me.LAB_U_xR = New System.Windows.Forms.Label()
        Me.LAB_nX = New System.Windows.Forms.Label()
        Me.TXT_nX = New System.Windows.Forms.TextBox()
        Me.LAB_yB = New System.Windows.Forms.Label()
        Me.TXT_yB = New System.Windows.Forms.TextBox()
        Me.LAB_U_yB = New System.Windows.Forms.Label()
        Me.LAB_yT = New System.Windows.Forms.Label()
        Me.TXT_yT = New System.Windows.Forms.TextBox()
        Me.LAB_U_yT = New System.Windows.Forms.Label()
        Me.LAB_nY = New System.Windows.Forms.Label()
        Me.TXT_nY = New System.Windows.Forms.TextBox()
        Me.CHK_UseSingleCenter = New System.Windows.Forms.CheckBox()
        Me.LAB_Xc = New System.Windows.Forms.Label()
        Me.TXT_Xc = New System.Windows.Forms.TextBox()
        Me.LAB_U_Xc = New System.Windows.Forms.Label()
        Me.LAB_Yc = New System.Windows.Forms.Label()
        Me.TXT_Yc = New System.Windows.Forms.TextBox()
        Me.LAB_U_Yc = New System.Windows.Forms.Label()
        Me.TP_Radius = New System.Windows.Forms.TabPage()
        Me.PNL_Start = New System.Windows.Forms.Panel()
        Me.LAB_Start = New System.Windows.Forms.Label()
        Me.RB_RsFromBot = New System.Windows.Forms.RadioButton()
        Me.TXT_RsFromBot = New System.Windows.Forms.TextBox()
        Me.LAB_U_RsFromBot = New System.Windows.Forms.Label()
        Me.RB_RsFromSub = New System.Windows.Forms.RadioButton()
        Me.TXT_RsFromSub = New System.Windows.Forms.TextBox()
        Me.LAB_U_RsFromSub = New System.Windows.Forms.Label()
        Me.PNL_Fin = New System.Windows.Forms.Panel()
        Me.LAB_Fin = New System.Windows.Forms.Label()
        Me.RB_RfBottom = New System.Windows.Forms.RadioButton()
        Me.RB_RfStrP = New System.Windows.Forms.RadioButton()
        Me.TXT_RfStrP = New System.Windows.Forms.TextBox()
        Me.LAB_U_RfStrP = New System.Windows.Forms.Label()
        Me.RB_RfEL = New System.Windows.Forms.RadioButton()
        Me.TXT_RfEL = New System.Windows.Forms.TextBox()
        Me.LAB_U_RfEL = New System.Windows.Forms.Label()
        Me.LAB_nR = New System.Windows.Forms.Label()
        Me.TXT_nR = New System.Windows.Forms.TextBox()
        Me.CHK_UseSingleRadius = New System.Windows.Forms.CheckBox()
        Me.LAB_rSingle = New System.Windows.Forms.Label()
        Me.TXT_rSingle = New System.Windows.Forms.TextBox()
        Me.LAB_U_rSingle = New System.Windows.Forms.Label()
        Me.TP_Wedges = New System.Windows.Forms.TabPage()
        Me.CHK_IncludeAct = New System.Windows.Forms.CheckBox()
        Me.LAB_A_act = New System.Windows.Forms.Label()
        Me.TXT_A_act = New System.Windows.Forms.TextBox()
        Me.LAB_U_Aact = New System.Windows.Forms.Label()
        Me.CHK_IncludePas = New System.Windows.Forms.CheckBox()
        Me.LAB_A_pas = New System.Windows.Forms.Label()
        Me.TXT_A_pas = New System.Windows.Forms.TextBox()
        Me.LAB_U_Apas = New System.Windows.Forms.Label()
        Me.CHK_UseBlockAnalysis = New System.Windows.Forms.CheckBox()
        Me.LAB_BL_Ndiv = New System.Windows.Forms.Label()
        Me.TXT_BL_Ndiv = New System.Windows.Forms.TextBox()
        Me.BTNOk = New System.Windows.Forms.Button()
        Me.BTNCancel = New System.Windows.Forms.Button()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.TAB_Options.SuspendLayout()
        Me.TP_General.SuspendLayout()
        Me.TP_Center.SuspendLayout()
        Me.TP_Radius.SuspendLayout()
        Me.PNL_Start.SuspendLayout()
        Me.PNL_Fin.SuspendLayout()
        Me.TP_Wedges.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TAB_Options
        '
        Me.TAB_Options.Controls.Add(Me.TP_General)
        Me.TAB_Options.Controls.Add(Me.TP_Center)
        Me.TAB_Options.Controls.Add(Me.TP_Radius)
        Me.TAB_Options.Controls.Add(Me.TP_Wedges)
        Me.TAB_Options.Location = New System.Drawing.Point(4, 4)
        Me.TAB_Options.Name = "TAB_Options"
        Me.TAB_Options.Size = New System.Drawing.Size(392, 300)
        Me.TAB_Options.TabIndex = 0
        '
        'TP_General
        '
        Me.TP_General.Controls.Add(Me.LAB_nIter)
        Me.TP_General.Controls.Add(Me.TXT_nIter)
        Me.TP_General.Controls.Add(Me.LAB_TOL)
        Me.TP_General.Controls.Add(Me.TXT_TOL)
        Me.TP_General.Controls.Add(Me.LAB_nMIN)
        Me.TP_General.Controls.Add(Me.TXT_nMIN)
        Me.TP_General.Controls.Add(Me.CHK_UseUserSurface)
        Me.TP_General.Controls.Add(Me.CHK_UseWallShear)
        Me.TP_General.Controls.Add(Me.CHK_UseWallVult)
        Me.TP_General.Controls.Add(Me.CHK_UseTensionCrack)
        Me.TP_General.Controls.Add(Me.CHK_CrackAuto)
        Me.TP_General.Controls.Add(Me.LAB_CrackDepth)
        Me.TP_General.Controls.Add(Me.TXT_CrackDepth)
        Me.TP_General.Controls.Add(Me.LAB_U_Crack)
        Me.TP_General.Controls.Add(Me.CHK_CrackWater)
        Me.TP_General.Location = New System.Drawing.Point(4, 22)
        Me.TP_General.Name = "TP_General"
        Me.TP_General.Size = New System.Drawing.Size(384, 274)
        Me.TP_General.TabIndex = 1
        Me.TP_General.Text = "General"
        '
        'LAB_nIter
        '
        Me.LAB_nIter.Location = New System.Drawing.Point(8, 13)
        Me.LAB_nIter.Name = "LAB_nIter"
        Me.LAB_nIter.Size = New System.Drawing.Size(150, 16)
        Me.LAB_nIter.TabIndex = 2
        Me.LAB_nIter.AutoSize = False
        Me.LAB_nIter.Text = "Max. iterations"
        '
        'TXT_nIter
        '
        Me.TXT_nIter.Location = New System.Drawing.Point(158, 10)
        Me.TXT_nIter.Name = "TXT_nIter"
        Me.TXT_nIter.Size = New System.Drawing.Size(80, 20)
        Me.TXT_nIter.TabIndex = 3
        '
        'LAB_TOL
        '
        Me.LAB_TOL.Location = New System.Drawing.Point(8, 37)
        Me.LAB_TOL.Name = "LAB_TOL"
        Me.LAB_TOL.Size = New System.Drawing.Size(150, 16)
        Me.LAB_TOL.TabIndex = 4
        Me.LAB_TOL.AutoSize = False
        Me.LAB_TOL.Text = "Tolerance"
        '
        'TXT_TOL
        '
        Me.TXT_TOL.Location = New System.Drawing.Point(158, 34)
        Me.TXT_TOL.Name = "TXT_TOL"
        Me.TXT_TOL.Size = New System.Drawing.Size(80, 20)
        Me.TXT_TOL.TabIndex = 5
        '
        'LAB_nMIN
        '
        Me.LAB_nMIN.Location = New System.Drawing.Point(8, 61)
        Me.LAB_nMIN.Name = "LAB_nMIN"
        Me.LAB_nMIN.Size = New System.Drawing.Size(150, 16)
        Me.LAB_nMIN.TabIndex = 6
        Me.LAB_nMIN.AutoSize = False
        Me.LAB_nMIN.Text = "Min. number of slices"
        '
        'TXT_nMIN
        '
        Me.TXT_nMIN.Location = New System.Drawing.Point(158, 58)
        Me.TXT_nMIN.Name = "TXT_nMIN"
        Me.TXT_nMIN.Size = New System.Drawing.Size(80, 20)
        Me.TXT_nMIN.TabIndex = 7
        '
        'CHK_UseUserSurface
        '
        Me.CHK_UseUserSurface.Location = New System.Drawing.Point(8, 84)
        Me.CHK_UseUserSurface.Name = "CHK_UseUserSurface"
        Me.CHK_UseUserSurface.Size = New System.Drawing.Size(360, 20)
        Me.CHK_UseUserSurface.TabIndex = 8
        Me.CHK_UseUserSurface.AutoSize = False
        Me.CHK_UseUserSurface.Text = "Use the custom failure surface of the stage"
        '
        'CHK_UseWallShear
        '
        Me.CHK_UseWallShear.Location = New System.Drawing.Point(8, 106)
        Me.CHK_UseWallShear.Name = "CHK_UseWallShear"
        Me.CHK_UseWallShear.Size = New System.Drawing.Size(360, 20)
        Me.CHK_UseWallShear.TabIndex = 9
        Me.CHK_UseWallShear.AutoSize = False
        Me.CHK_UseWallShear.Text = "Include wall shear resistance"
        '
        'CHK_UseWallVult
        '
        Me.CHK_UseWallVult.Location = New System.Drawing.Point(8, 128)
        Me.CHK_UseWallVult.Name = "CHK_UseWallVult"
        Me.CHK_UseWallVult.Size = New System.Drawing.Size(360, 20)
        Me.CHK_UseWallVult.TabIndex = 10
        Me.CHK_UseWallVult.AutoSize = False
        Me.CHK_UseWallVult.Text = "Use ultimate wall capacity"
        '
        'CHK_UseTensionCrack
        '
        Me.CHK_UseTensionCrack.Location = New System.Drawing.Point(8, 156)
        Me.CHK_UseTensionCrack.Name = "CHK_UseTensionCrack"
        Me.CHK_UseTensionCrack.Size = New System.Drawing.Size(360, 20)
        Me.CHK_UseTensionCrack.TabIndex = 11
        Me.CHK_UseTensionCrack.AutoSize = False
        Me.CHK_UseTensionCrack.Text = "Include a tension crack"
        '
        'CHK_CrackAuto
        '
        Me.CHK_CrackAuto.Location = New System.Drawing.Point(24, 178)
        Me.CHK_CrackAuto.Name = "CHK_CrackAuto"
        Me.CHK_CrackAuto.Size = New System.Drawing.Size(340, 20)
        Me.CHK_CrackAuto.TabIndex = 12
        Me.CHK_CrackAuto.AutoSize = False
        Me.CHK_CrackAuto.Text = "Crack depth from the soil strength"
        '
        'LAB_CrackDepth
        '
        Me.LAB_CrackDepth.Location = New System.Drawing.Point(24, 203)
        Me.LAB_CrackDepth.Name = "LAB_CrackDepth"
        Me.LAB_CrackDepth.Size = New System.Drawing.Size(134, 16)
        Me.LAB_CrackDepth.TabIndex = 13
        Me.LAB_CrackDepth.AutoSize = False
        Me.LAB_CrackDepth.Text = "Crack depth"
        '
        'TXT_CrackDepth
        '
        Me.TXT_CrackDepth.Location = New System.Drawing.Point(158, 200)
        Me.TXT_CrackDepth.Name = "TXT_CrackDepth"
        Me.TXT_CrackDepth.Size = New System.Drawing.Size(80, 20)
        Me.TXT_CrackDepth.TabIndex = 14
        '
        'LAB_U_Crack
        '
        Me.LAB_U_Crack.Location = New System.Drawing.Point(242, 203)
        Me.LAB_U_Crack.Name = "LAB_U_Crack"
        Me.LAB_U_Crack.Size = New System.Drawing.Size(50, 16)
        Me.LAB_U_Crack.TabIndex = 15
        Me.LAB_U_Crack.AutoSize = False
        Me.LAB_U_Crack.Text = ""
        '
        'CHK_CrackWater
        '
        Me.CHK_CrackWater.Location = New System.Drawing.Point(24, 224)
        Me.CHK_CrackWater.Name = "CHK_CrackWater"
        Me.CHK_CrackWater.Size = New System.Drawing.Size(340, 20)
        Me.CHK_CrackWater.TabIndex = 16
        Me.CHK_CrackWater.AutoSize = False
        Me.CHK_CrackWater.Text = "Crack filled with water"
        '
        'TP_Center
        '
        Me.TP_Center.Controls.Add(Me.LAB_xL)
        Me.TP_Center.Controls.Add(Me.TXT_xL)
        Me.TP_Center.Controls.Add(Me.LAB_U_xL)
        Me.TP_Center.Controls.Add(Me.LAB_xR)
        Me.TP_Center.Controls.Add(Me.TXT_xR)
        Me.TP_Center.Controls.Add(Me.LAB_U_xR)
        Me.TP_Center.Controls.Add(Me.LAB_nX)
        Me.TP_Center.Controls.Add(Me.TXT_nX)
        Me.TP_Center.Controls.Add(Me.LAB_yB)
        Me.TP_Center.Controls.Add(Me.TXT_yB)
        Me.TP_Center.Controls.Add(Me.LAB_U_yB)
        Me.TP_Center.Controls.Add(Me.LAB_yT)
        Me.TP_Center.Controls.Add(Me.TXT_yT)
        Me.TP_Center.Controls.Add(Me.LAB_U_yT)
        Me.TP_Center.Controls.Add(Me.LAB_nY)
        Me.TP_Center.Controls.Add(Me.TXT_nY)
        Me.TP_Center.Controls.Add(Me.CHK_UseSingleCenter)
        Me.TP_Center.Controls.Add(Me.LAB_Xc)
        Me.TP_Center.Controls.Add(Me.TXT_Xc)
        Me.TP_Center.Controls.Add(Me.LAB_U_Xc)
        Me.TP_Center.Controls.Add(Me.LAB_Yc)
        Me.TP_Center.Controls.Add(Me.TXT_Yc)
        Me.TP_Center.Controls.Add(Me.LAB_U_Yc)
        Me.TP_Center.Location = New System.Drawing.Point(4, 22)
        Me.TP_Center.Name = "TP_Center"
        Me.TP_Center.Size = New System.Drawing.Size(384, 274)
        Me.TP_Center.TabIndex = 17
        Me.TP_Center.Text = "Center grid"
        '
        'LAB_xL
        '
        Me.LAB_xL.Location = New System.Drawing.Point(8, 13)
        Me.LAB_xL.Name = "LAB_xL"
        Me.LAB_xL.Size = New System.Drawing.Size(150, 16)
        Me.LAB_xL.TabIndex = 18
        Me.LAB_xL.AutoSize = False
        Me.LAB_xL.Text = "Grid left X"
        '
        'TXT_xL
        '
        Me.TXT_xL.Location = New System.Drawing.Point(158, 10)
        Me.TXT_xL.Name = "TXT_xL"
        Me.TXT_xL.Size = New System.Drawing.Size(80, 20)
        Me.TXT_xL.TabIndex = 19
        '
        'LAB_U_xL
        '
        Me.LAB_U_xL.Location = New System.Drawing.Point(242, 13)
        Me.LAB_U_xL.Name = "LAB_U_xL"
        Me.LAB_U_xL.Size = New System.Drawing.Size(50, 16)
        Me.LAB_U_xL.TabIndex = 20
        Me.LAB_U_xL.AutoSize = False
        Me.LAB_U_xL.Text = ""
        '
        'LAB_xR
        '
        Me.LAB_xR.Location = New System.Drawing.Point(8, 37)
        Me.LAB_xR.Name = "LAB_xR"
        Me.LAB_xR.Size = New System.Drawing.Size(150, 16)
        Me.LAB_xR.TabIndex = 21
        Me.LAB_xR.AutoSize = False
        Me.LAB_xR.Text = "Grid right X"
        '
        'TXT_xR
        '
        Me.TXT_xR.Location = New System.Drawing.Point(158, 34)
        Me.TXT_xR.Name = "TXT_xR"
        Me.TXT_xR.Size = New System.Drawing.Size(80, 20)
        Me.TXT_xR.TabIndex = 22
        '
        'LAB_U_xR
        '
        Me.LAB_U_xR.Location = New System.Drawing.Point(242, 37)
        Me.LAB_U_xR.Name = "LAB_U_xR"
        Me.LAB_U_xR.Size = New System.Drawing.Size(50, 16)
        Me.LAB_U_xR.TabIndex = 23
        Me.LAB_U_xR.AutoSize = False
        Me.LAB_U_xR.Text = ""
        '
        'LAB_nX
        '
        Me.LAB_nX.Location = New System.Drawing.Point(8, 61)
        Me.LAB_nX.Name = "LAB_nX"
        Me.LAB_nX.Size = New System.Drawing.Size(150, 16)
        Me.LAB_nX.TabIndex = 24
        Me.LAB_nX.AutoSize = False
        Me.LAB_nX.Text = "Divisions in X"
        '
        'TXT_nX
        '
        Me.TXT_nX.Location = New System.Drawing.Point(158, 58)
        Me.TXT_nX.Name = "TXT_nX"
        Me.TXT_nX.Size = New System.Drawing.Size(80, 20)
        Me.TXT_nX.TabIndex = 25
        '
        'LAB_yB
        '
        Me.LAB_yB.Location = New System.Drawing.Point(8, 85)
        Me.LAB_yB.Name = "LAB_yB"
        Me.LAB_yB.Size = New System.Drawing.Size(150, 16)
        Me.LAB_yB.TabIndex = 26
        Me.LAB_yB.AutoSize = False
        Me.LAB_yB.Text = "Grid bottom Z"
        '
        'TXT_yB
        '
        Me.TXT_yB.Location = New System.Drawing.Point(158, 82)
        Me.TXT_yB.Name = "TXT_yB"
        Me.TXT_yB.Size = New System.Drawing.Size(80, 20)
        Me.TXT_yB.TabIndex = 27
        '
        'LAB_U_yB
        '
        Me.LAB_U_yB.Location = New System.Drawing.Point(242, 85)
        Me.LAB_U_yB.Name = "LAB_U_yB"
        Me.LAB_U_yB.Size = New System.Drawing.Size(50, 16)
        Me.LAB_U_yB.TabIndex = 28
        Me.LAB_U_yB.AutoSize = False
        Me.LAB_U_yB.Text = ""
        '
        'LAB_yT
        '
        Me.LAB_yT.Location = New System.Drawing.Point(8, 109)
        Me.LAB_yT.Name = "LAB_yT"
        Me.LAB_yT.Size = New System.Drawing.Size(150, 16)
        Me.LAB_yT.TabIndex = 29
        Me.LAB_yT.AutoSize = False
        Me.LAB_yT.Text = "Grid top Z"
        '
        'TXT_yT
        '
        Me.TXT_yT.Location = New System.Drawing.Point(158, 106)
        Me.TXT_yT.Name = "TXT_yT"
        Me.TXT_yT.Size = New System.Drawing.Size(80, 20)
        Me.TXT_yT.TabIndex = 30
        '
        'LAB_U_yT
        '
        Me.LAB_U_yT.Location = New System.Drawing.Point(242, 109)
        Me.LAB_U_yT.Name = "LAB_U_yT"
        Me.LAB_U_yT.Size = New System.Drawing.Size(50, 16)
        Me.LAB_U_yT.TabIndex = 31
        Me.LAB_U_yT.AutoSize = False
        Me.LAB_U_yT.Text = ""
        '
        'LAB_nY
        '
        Me.LAB_nY.Location = New System.Drawing.Point(8, 133)
        Me.LAB_nY.Name = "LAB_nY"
        Me.LAB_nY.Size = New System.Drawing.Size(150, 16)
        Me.LAB_nY.TabIndex = 32
        Me.LAB_nY.AutoSize = False
        Me.LAB_nY.Text = "Divisions in Z"
        '
        'TXT_nY
        '
        Me.TXT_nY.Location = New System.Drawing.Point(158, 130)
        Me.TXT_nY.Name = "TXT_nY"
        Me.TXT_nY.Size = New System.Drawing.Size(80, 20)
        Me.TXT_nY.TabIndex = 33
        '
        'CHK_UseSingleCenter
        '
        Me.CHK_UseSingleCenter.Location = New System.Drawing.Point(8, 156)
        Me.CHK_UseSingleCenter.Name = "CHK_UseSingleCenter"
        Me.CHK_UseSingleCenter.Size = New System.Drawing.Size(360, 20)
        Me.CHK_UseSingleCenter.TabIndex = 34
        Me.CHK_UseSingleCenter.AutoSize = False
        Me.CHK_UseSingleCenter.Text = "Use a single center"
        '
        'LAB_Xc
        '
        Me.LAB_Xc.Location = New System.Drawing.Point(24, 183)
        Me.LAB_Xc.Name = "LAB_Xc"
        Me.LAB_Xc.Size = New System.Drawing.Size(134, 16)
        Me.LAB_Xc.TabIndex = 35
        Me.LAB_Xc.AutoSize = False
        Me.LAB_Xc.Text = "Center X"
        '
        'TXT_Xc
        '
        Me.TXT_Xc.Location = New System.Drawing.Point(158, 180)
        Me.TXT_Xc.Name = "TXT_Xc"
        Me.TXT_Xc.Size = New System.Drawing.Size(80, 20)
        Me.TXT_Xc.TabIndex = 36
        '
        'LAB_U_Xc
        '
        Me.LAB_U_Xc.Location = New System.Drawing.Point(242, 183)
        Me.LAB_U_Xc.Name = "LAB_U_Xc"
        Me.LAB_U_Xc.Size = New System.Drawing.Size(50, 16)
        Me.LAB_U_Xc.TabIndex = 37
        Me.LAB_U_Xc.AutoSize = False
        Me.LAB_U_Xc.Text = ""
        '
        'LAB_Yc
        '
        Me.LAB_Yc.Location = New System.Drawing.Point(24, 207)
        Me.LAB_Yc.Name = "LAB_Yc"
        Me.LAB_Yc.Size = New System.Drawing.Size(134, 16)
        Me.LAB_Yc.TabIndex = 38
        Me.LAB_Yc.AutoSize = False
        Me.LAB_Yc.Text = "Center Z"
        '
        'TXT_Yc
        '
        Me.TXT_Yc.Location = New System.Drawing.Point(158, 204)
        Me.TXT_Yc.Name = "TXT_Yc"
        Me.TXT_Yc.Size = New System.Drawing.Size(80, 20)
        Me.TXT_Yc.TabIndex = 39
        '
        'LAB_U_Yc
        '
        Me.LAB_U_Yc.Location = New System.Drawing.Point(242, 207)
        Me.LAB_U_Yc.Name = "LAB_U_Yc"
        Me.LAB_U_Yc.Size = New System.Drawing.Size(50, 16)
        Me.LAB_U_Yc.TabIndex = 40
        Me.LAB_U_Yc.AutoSize = False
        Me.LAB_U_Yc.Text = ""
        '
        'TP_Radius
        '
        Me.TP_Radius.Controls.Add(Me.PNL_Start)
        Me.TP_Radius.Controls.Add(Me.PNL_Fin)
        Me.TP_Radius.Controls.Add(Me.LAB_nR)
        Me.TP_Radius.Controls.Add(Me.TXT_nR)
        Me.TP_Radius.Controls.Add(Me.CHK_UseSingleRadius)
        Me.TP_Radius.Controls.Add(Me.LAB_rSingle)
        Me.TP_Radius.Controls.Add(Me.TXT_rSingle)
        Me.TP_Radius.Controls.Add(Me.LAB_U_rSingle)
        Me.TP_Radius.Location = New System.Drawing.Point(4, 22)
        Me.TP_Radius.Name = "TP_Radius"
        Me.TP_Radius.Size = New System.Drawing.Size(384, 274)
        Me.TP_Radius.TabIndex = 41
        Me.TP_Radius.Text = "Radius"
        '
        'PNL_Start
        '
        Me.PNL_Start.Controls.Add(Me.LAB_Start)
        Me.PNL_Start.Controls.Add(Me.RB_RsFromBot)
        Me.PNL_Start.Controls.Add(Me.TXT_RsFromBot)
        Me.PNL_Start.Controls.Add(Me.LAB_U_RsFromBot)
        Me.PNL_Start.Controls.Add(Me.RB_RsFromSub)
        Me.PNL_Start.Controls.Add(Me.TXT_RsFromSub)
        Me.PNL_Start.Controls.Add(Me.LAB_U_RsFromSub)
        Me.PNL_Start.Location = New System.Drawing.Point(4, 4)
        Me.PNL_Start.Name = "PNL_Start"
        Me.PNL_Start.Size = New System.Drawing.Size(376, 70)
        Me.PNL_Start.TabIndex = 42
        '
        'LAB_Start
        '
        Me.LAB_Start.Location = New System.Drawing.Point(4, 2)
        Me.LAB_Start.Name = "LAB_Start"
        Me.LAB_Start.Size = New System.Drawing.Size(360, 16)
        Me.LAB_Start.TabIndex = 43
        Me.LAB_Start.AutoSize = False
        Me.LAB_Start.Text = "Smallest radius: circle passes"
        '
        'RB_RsFromBot
        '
        Me.RB_RsFromBot.Location = New System.Drawing.Point(4, 22)
        Me.RB_RsFromBot.Name = "RB_RsFromBot"
        Me.RB_RsFromBot.Size = New System.Drawing.Size(200, 20)
        Me.RB_RsFromBot.TabIndex = 44
        Me.RB_RsFromBot.AutoSize = False
        Me.RB_RsFromBot.Text = "below the wall bottom by"
        '
        'TXT_RsFromBot
        '
        Me.TXT_RsFromBot.Location = New System.Drawing.Point(210, 22)
        Me.TXT_RsFromBot.Name = "TXT_RsFromBot"
        Me.TXT_RsFromBot.Size = New System.Drawing.Size(80, 20)
        Me.TXT_RsFromBot.TabIndex = 45
        '
        'LAB_U_RsFromBot
        '
        Me.LAB_U_RsFromBot.Location = New System.Drawing.Point(294, 25)
        Me.LAB_U_RsFromBot.Name = "LAB_U_RsFromBot"
        Me.LAB_U_RsFromBot.Size = New System.Drawing.Size(50, 16)
        Me.LAB_U_RsFromBot.TabIndex = 46
        Me.LAB_U_RsFromBot.AutoSize = False
        Me.LAB_U_RsFromBot.Text = ""
        '
        'RB_RsFromSub
        '
        Me.RB_RsFromSub.Location = New System.Drawing.Point(4, 46)
        Me.RB_RsFromSub.Name = "RB_RsFromSub"
        Me.RB_RsFromSub.Size = New System.Drawing.Size(200, 20)
        Me.RB_RsFromSub.TabIndex = 47
        Me.RB_RsFromSub.AutoSize = False
        Me.RB_RsFromSub.Text = "below the subgrade by"
        '
        'TXT_RsFromSub
        '
        Me.TXT_RsFromSub.Location = New System.Drawing.Point(210, 46)
        Me.TXT_RsFromSub.Name = "TXT_RsFromSub"
        Me.TXT_RsFromSub.Size = New System.Drawing.Size(80, 20)
        Me.TXT_RsFromSub.TabIndex = 48
        '
        'LAB_U_RsFromSub
        '
        Me.LAB_U_RsFromSub.Location = New System.Drawing.Point(294, 49)
        Me.LAB_U_RsFromSub.Name = "LAB_U_RsFromSub"
        Me.LAB_U_RsFromSub.Size = New System.Drawing.Size(50, 16)
        Me.LAB_U_RsFromSub.TabIndex = 49
        Me.LAB_U_RsFromSub.AutoSize = False
        Me.LAB_U_RsFromSub.Text = ""
        '
        'PNL_Fin
        '
        Me.PNL_Fin.Controls.Add(Me.LAB_Fin)
        Me.PNL_Fin.Controls.Add(Me.RB_RfBottom)
        Me.PNL_Fin.Controls.Add(Me.RB_RfStrP)
        Me.PNL_Fin.Controls.Add(Me.TXT_RfStrP)
        Me.PNL_Fin.Controls.Add(Me.LAB_U_RfStrP)
        Me.PNL_Fin.Controls.Add(Me.RB_RfEL)
        Me.PNL_Fin.Controls.Add(Me.TXT_RfEL)
        Me.PNL_Fin.Controls.Add(Me.LAB_U_RfEL)
        Me.PNL_Fin.Location = New System.Drawing.Point(4, 78)
        Me.PNL_Fin.Name = "PNL_Fin"
        Me.PNL_Fin.Size = New System.Drawing.Size(376, 94)
        Me.PNL_Fin.TabIndex = 50
        '
        'LAB_Fin
        '
        Me.LAB_Fin.Location = New System.Drawing.Point(4, 2)
        Me.LAB_Fin.Name = "LAB_Fin"
        Me.LAB_Fin.Size = New System.Drawing.Size(360, 16)
        Me.LAB_Fin.TabIndex = 51
        Me.LAB_Fin.AutoSize = False
        Me.LAB_Fin.Text = "Largest radius: circle reaches"
        '
        'RB_RfBottom
        '
        Me.RB_RfBottom.Location = New System.Drawing.Point(4, 22)
        Me.RB_RfBottom.Name = "RB_RfBottom"
        Me.RB_RfBottom.Size = New System.Drawing.Size(200, 20)
        Me.RB_RfBottom.TabIndex = 52
        Me.RB_RfBottom.AutoSize = False
        Me.RB_RfBottom.Text = "the bottom of the model"
        '
        'RB_RfStrP
        '
        Me.RB_RfStrP.Location = New System.Drawing.Point(4, 46)
        Me.RB_RfStrP.Name = "RB_RfStrP"
        Me.RB_RfStrP.Size = New System.Drawing.Size(200, 20)
        Me.RB_RfStrP.TabIndex = 53
        Me.RB_RfStrP.AutoSize = False
        Me.RB_RfStrP.Text = "below the smallest circle by"
        '
        'TXT_RfStrP
        '
        Me.TXT_RfStrP.Location = New System.Drawing.Point(210, 46)
        Me.TXT_RfStrP.Name = "TXT_RfStrP"
        Me.TXT_RfStrP.Size = New System.Drawing.Size(80, 20)
        Me.TXT_RfStrP.TabIndex = 54
        '
        'LAB_U_RfStrP
        '
        Me.LAB_U_RfStrP.Location = New System.Drawing.Point(294, 49)
        Me.LAB_U_RfStrP.Name = "LAB_U_RfStrP"
        Me.LAB_U_RfStrP.Size = New System.Drawing.Size(50, 16)
        Me.LAB_U_RfStrP.TabIndex = 55
        Me.LAB_U_RfStrP.AutoSize = False
        Me.LAB_U_RfStrP.Text = ""
        '
        'RB_RfEL
        '
        Me.RB_RfEL.Location = New System.Drawing.Point(4, 70)
        Me.RB_RfEL.Name = "RB_RfEL"
        Me.RB_RfEL.Size = New System.Drawing.Size(200, 20)
        Me.RB_RfEL.TabIndex = 56
        Me.RB_RfEL.AutoSize = False
        Me.RB_RfEL.Text = "the elevation"
        '
        'TXT_RfEL
        '
        Me.TXT_RfEL.Location = New System.Drawing.Point(210, 70)
        Me.TXT_RfEL.Name = "TXT_RfEL"
        Me.TXT_RfEL.Size = New System.Drawing.Size(80, 20)
        Me.TXT_RfEL.TabIndex = 57
        '
        'LAB_U_RfEL
        '
        Me.LAB_U_RfEL.Location = New System.Drawing.Point(294, 73)
        Me.LAB_U_RfEL.Name = "LAB_U_RfEL"
        Me.LAB_U_RfEL.Size = New System.Drawing.Size(50, 16)
        Me.LAB_U_RfEL.TabIndex = 58
        Me.LAB_U_RfEL.AutoSize = False
        Me.LAB_U_RfEL.Text = ""
        '
        'LAB_nR
        '
        Me.LAB_nR.Location = New System.Drawing.Point(8, 181)
        Me.LAB_nR.Name = "LAB_nR"
        Me.LAB_nR.Size = New System.Drawing.Size(150, 16)
        Me.LAB_nR.TabIndex = 59
        Me.LAB_nR.AutoSize = False
        Me.LAB_nR.Text = "Radius divisions"
        '
        'TXT_nR
        '
        Me.TXT_nR.Location = New System.Drawing.Point(158, 178)
        Me.TXT_nR.Name = "TXT_nR"
        Me.TXT_nR.Size = New System.Drawing.Size(80, 20)
        Me.TXT_nR.TabIndex = 60
        '
        'CHK_UseSingleRadius
        '
        Me.CHK_UseSingleRadius.Location = New System.Drawing.Point(8, 204)
        Me.CHK_UseSingleRadius.Name = "CHK_UseSingleRadius"
        Me.CHK_UseSingleRadius.Size = New System.Drawing.Size(200, 20)
        Me.CHK_UseSingleRadius.TabIndex = 61
        Me.CHK_UseSingleRadius.AutoSize = False
        Me.CHK_UseSingleRadius.Text = "Use a single radius"
        '
        'LAB_rSingle
        '
        Me.LAB_rSingle.Location = New System.Drawing.Point(24, 231)
        Me.LAB_rSingle.Name = "LAB_rSingle"
        Me.LAB_rSingle.Size = New System.Drawing.Size(134, 16)
        Me.LAB_rSingle.TabIndex = 62
        Me.LAB_rSingle.AutoSize = False
        Me.LAB_rSingle.Text = "Radius"
        '
        'TXT_rSingle
        '
        Me.TXT_rSingle.Location = New System.Drawing.Point(158, 228)
        Me.TXT_rSingle.Name = "TXT_rSingle"
        Me.TXT_rSingle.Size = New System.Drawing.Size(80, 20)
        Me.TXT_rSingle.TabIndex = 63
        '
        'LAB_U_rSingle
        '
        Me.LAB_U_rSingle.Location = New System.Drawing.Point(242, 231)
        Me.LAB_U_rSingle.Name = "LAB_U_rSingle"
        Me.LAB_U_rSingle.Size = New System.Drawing.Size(50, 16)
        Me.LAB_U_rSingle.TabIndex = 64
        Me.LAB_U_rSingle.AutoSize = False
        Me.LAB_U_rSingle.Text = ""
        '
        'TP_Wedges
        '
        Me.TP_Wedges.Controls.Add(Me.CHK_IncludeAct)
        Me.TP_Wedges.Controls.Add(Me.LAB_A_act)
        Me.TP_Wedges.Controls.Add(Me.TXT_A_act)
        Me.TP_Wedges.Controls.Add(Me.LAB_U_Aact)
        Me.TP_Wedges.Controls.Add(Me.CHK_IncludePas)
        Me.TP_Wedges.Controls.Add(Me.LAB_A_pas)
        Me.TP_Wedges.Controls.Add(Me.TXT_A_pas)
        Me.TP_Wedges.Controls.Add(Me.LAB_U_Apas)
        Me.TP_Wedges.Controls.Add(Me.CHK_UseBlockAnalysis)
        Me.TP_Wedges.Controls.Add(Me.LAB_BL_Ndiv)
        Me.TP_Wedges.Controls.Add(Me.TXT_BL_Ndiv)
        Me.TP_Wedges.Location = New System.Drawing.Point(4, 22)
        Me.TP_Wedges.Name = "TP_Wedges"
        Me.TP_Wedges.Size = New System.Drawing.Size(384, 274)
        Me.TP_Wedges.TabIndex = 65
        Me.TP_Wedges.Text = "Wedges / block"
        '
        'CHK_IncludeAct
        '
        Me.CHK_IncludeAct.Location = New System.Drawing.Point(8, 10)
        Me.CHK_IncludeAct.Name = "CHK_IncludeAct"
        Me.CHK_IncludeAct.Size = New System.Drawing.Size(360, 20)
        Me.CHK_IncludeAct.TabIndex = 66
        Me.CHK_IncludeAct.AutoSize = False
        Me.CHK_IncludeAct.Text = "Include an active wedge"
        '
        'LAB_A_act
        '
        Me.LAB_A_act.Location = New System.Drawing.Point(24, 37)
        Me.LAB_A_act.Name = "LAB_A_act"
        Me.LAB_A_act.Size = New System.Drawing.Size(134, 16)
        Me.LAB_A_act.TabIndex = 67
        Me.LAB_A_act.AutoSize = False
        Me.LAB_A_act.Text = "Active wedge angle"
        '
        'TXT_A_act
        '
        Me.TXT_A_act.Location = New System.Drawing.Point(158, 34)
        Me.TXT_A_act.Name = "TXT_A_act"
        Me.TXT_A_act.Size = New System.Drawing.Size(80, 20)
        Me.TXT_A_act.TabIndex = 68
        '
        'LAB_U_Aact
        '
        Me.LAB_U_Aact.Location = New System.Drawing.Point(242, 37)
        Me.LAB_U_Aact.Name = "LAB_U_Aact"
        Me.LAB_U_Aact.Size = New System.Drawing.Size(50, 16)
        Me.LAB_U_Aact.TabIndex = 69
        Me.LAB_U_Aact.AutoSize = False
        Me.LAB_U_Aact.Text = "deg"
        '
        'CHK_IncludePas
        '
        Me.CHK_IncludePas.Location = New System.Drawing.Point(8, 64)
        Me.CHK_IncludePas.Name = "CHK_IncludePas"
        Me.CHK_IncludePas.Size = New System.Drawing.Size(360, 20)
        Me.CHK_IncludePas.TabIndex = 70
        Me.CHK_IncludePas.AutoSize = False
        Me.CHK_IncludePas.Text = "Include a passive wedge"
        '
        'LAB_A_pas
        '
        Me.LAB_A_pas.Location = New System.Drawing.Point(24, 91)
        Me.LAB_A_pas.Name = "LAB_A_pas"
        Me.LAB_A_pas.Size = New System.Drawing.Size(134, 16)
        Me.LAB_A_pas.TabIndex = 71
        Me.LAB_A_pas.AutoSize = False
        Me.LAB_A_pas.Text = "Passive wedge angle"
        '
        'TXT_A_pas
        '
        Me.TXT_A_pas.Location = New System.Drawing.Point(158, 88)
        Me.TXT_A_pas.Name = "TXT_A_pas"
        Me.TXT_A_pas.Size = New System.Drawing.Size(80, 20)
        Me.TXT_A_pas.TabIndex = 72
        '
        'LAB_U_Apas
        '
        Me.LAB_U_Apas.Location = New System.Drawing.Point(242, 91)
        Me.LAB_U_Apas.Name = "LAB_U_Apas"
        Me.LAB_U_Apas.Size = New System.Drawing.Size(50, 16)
        Me.LAB_U_Apas.TabIndex = 73
        Me.LAB_U_Apas.AutoSize = False
        Me.LAB_U_Apas.Text = "deg"
        '
        'CHK_UseBlockAnalysis
        '
        Me.CHK_UseBlockAnalysis.Location = New System.Drawing.Point(8, 124)
        Me.CHK_UseBlockAnalysis.Name = "CHK_UseBlockAnalysis"
        Me.CHK_UseBlockAnalysis.Size = New System.Drawing.Size(360, 20)
        Me.CHK_UseBlockAnalysis.TabIndex = 74
        Me.CHK_UseBlockAnalysis.AutoSize = False
        Me.CHK_UseBlockAnalysis.Text = "Use block analysis"
        '
        'LAB_BL_Ndiv
        '
        Me.LAB_BL_Ndiv.Location = New System.Drawing.Point(24, 151)
        Me.LAB_BL_Ndiv.Name = "LAB_BL_Ndiv"
        Me.LAB_BL_Ndiv.Size = New System.Drawing.Size(134, 16)
        Me.LAB_BL_Ndiv.TabIndex = 75
        Me.LAB_BL_Ndiv.AutoSize = False
        Me.LAB_BL_Ndiv.Text = "Block divisions"
        '
        'TXT_BL_Ndiv
        '
        Me.TXT_BL_Ndiv.Location = New System.Drawing.Point(158, 148)
        Me.TXT_BL_Ndiv.Name = "TXT_BL_Ndiv"
        Me.TXT_BL_Ndiv.Size = New System.Drawing.Size(80, 20)
        Me.TXT_BL_Ndiv.TabIndex = 76
        '
        'BTNOk
        '
        Me.BTNOk.Location = New System.Drawing.Point(250, 310)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(70, 33)
        Me.BTNOk.TabIndex = 77
        Me.BTNOk.UseVisualStyleBackColor = False
        Me.BTNOk.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BTNOk.Text = "OK"
        '
        'BTNCancel
        '
        Me.BTNCancel.Location = New System.Drawing.Point(326, 310)
        Me.BTNCancel.Name = "BTNCancel"
        Me.BTNCancel.Size = New System.Drawing.Size(70, 33)
        Me.BTNCancel.TabIndex = 78
        Me.BTNCancel.UseVisualStyleBackColor = False
        Me.BTNCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.BTNCancel.Text = "Cancel"
        Me.BTNCancel.CausesValidation = False
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'FRM_SlopeOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(400, 348)
        Me.Controls.Add(Me.BTNCancel)
        Me.Controls.Add(Me.BTNOk)
        Me.Controls.Add(Me.TAB_Options)
        Me.AcceptButton = Me.BTNOk
        Me.CancelButton = Me.BTNCancel
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_SlopeOptions"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Slope stability search options"
        Me.TAB_Options.ResumeLayout(False)
        Me.TP_General.ResumeLayout(False)
        Me.TP_Center.ResumeLayout(False)
        Me.TP_Radius.ResumeLayout(False)
        Me.PNL_Start.ResumeLayout(False)
        Me.PNL_Fin.ResumeLayout(False)
        Me.TP_Wedges.ResumeLayout(False)
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TAB_Options As System.Windows.Forms.TabControl
    Friend WithEvents TP_General As System.Windows.Forms.TabPage
    Friend WithEvents LAB_nIter As System.Windows.Forms.Label
    Friend WithEvents TXT_nIter As System.Windows.Forms.TextBox
    Friend WithEvents LAB_TOL As System.Windows.Forms.Label
    Friend WithEvents TXT_TOL As System.Windows.Forms.TextBox
    Friend WithEvents LAB_nMIN As System.Windows.Forms.Label
    Friend WithEvents TXT_nMIN As System.Windows.Forms.TextBox
    Friend WithEvents CHK_UseUserSurface As System.Windows.Forms.CheckBox
    Friend WithEvents CHK_UseWallShear As System.Windows.Forms.CheckBox
    Friend WithEvents CHK_UseWallVult As System.Windows.Forms.CheckBox
    Friend WithEvents CHK_UseTensionCrack As System.Windows.Forms.CheckBox
    Friend WithEvents CHK_CrackAuto As System.Windows.Forms.CheckBox
    Friend WithEvents LAB_CrackDepth As System.Windows.Forms.Label
    Friend WithEvents TXT_CrackDepth As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Crack As System.Windows.Forms.Label
    Friend WithEvents CHK_CrackWater As System.Windows.Forms.CheckBox
    Friend WithEvents TP_Center As System.Windows.Forms.TabPage
    Friend WithEvents LAB_xL As System.Windows.Forms.Label
    Friend WithEvents TXT_xL As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_xL As System.Windows.Forms.Label
    Friend WithEvents LAB_xR As System.Windows.Forms.Label
    Friend WithEvents TXT_xR As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_xR As System.Windows.Forms.Label
    Friend WithEvents LAB_nX As System.Windows.Forms.Label
    Friend WithEvents TXT_nX As System.Windows.Forms.TextBox
    Friend WithEvents LAB_yB As System.Windows.Forms.Label
    Friend WithEvents TXT_yB As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_yB As System.Windows.Forms.Label
    Friend WithEvents LAB_yT As System.Windows.Forms.Label
    Friend WithEvents TXT_yT As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_yT As System.Windows.Forms.Label
    Friend WithEvents LAB_nY As System.Windows.Forms.Label
    Friend WithEvents TXT_nY As System.Windows.Forms.TextBox
    Friend WithEvents CHK_UseSingleCenter As System.Windows.Forms.CheckBox
    Friend WithEvents LAB_Xc As System.Windows.Forms.Label
    Friend WithEvents TXT_Xc As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Xc As System.Windows.Forms.Label
    Friend WithEvents LAB_Yc As System.Windows.Forms.Label
    Friend WithEvents TXT_Yc As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Yc As System.Windows.Forms.Label
    Friend WithEvents TP_Radius As System.Windows.Forms.TabPage
    Friend WithEvents PNL_Start As System.Windows.Forms.Panel
    Friend WithEvents LAB_Start As System.Windows.Forms.Label
    Friend WithEvents RB_RsFromBot As System.Windows.Forms.RadioButton
    Friend WithEvents TXT_RsFromBot As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_RsFromBot As System.Windows.Forms.Label
    Friend WithEvents RB_RsFromSub As System.Windows.Forms.RadioButton
    Friend WithEvents TXT_RsFromSub As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_RsFromSub As System.Windows.Forms.Label
    Friend WithEvents PNL_Fin As System.Windows.Forms.Panel
    Friend WithEvents LAB_Fin As System.Windows.Forms.Label
    Friend WithEvents RB_RfBottom As System.Windows.Forms.RadioButton
    Friend WithEvents RB_RfStrP As System.Windows.Forms.RadioButton
    Friend WithEvents TXT_RfStrP As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_RfStrP As System.Windows.Forms.Label
    Friend WithEvents RB_RfEL As System.Windows.Forms.RadioButton
    Friend WithEvents TXT_RfEL As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_RfEL As System.Windows.Forms.Label
    Friend WithEvents LAB_nR As System.Windows.Forms.Label
    Friend WithEvents TXT_nR As System.Windows.Forms.TextBox
    Friend WithEvents CHK_UseSingleRadius As System.Windows.Forms.CheckBox
    Friend WithEvents LAB_rSingle As System.Windows.Forms.Label
    Friend WithEvents TXT_rSingle As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_rSingle As System.Windows.Forms.Label
    Friend WithEvents TP_Wedges As System.Windows.Forms.TabPage
    Friend WithEvents CHK_IncludeAct As System.Windows.Forms.CheckBox
    Friend WithEvents LAB_A_act As System.Windows.Forms.Label
    Friend WithEvents TXT_A_act As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Aact As System.Windows.Forms.Label
    Friend WithEvents CHK_IncludePas As System.Windows.Forms.CheckBox
    Friend WithEvents LAB_A_pas As System.Windows.Forms.Label
    Friend WithEvents TXT_A_pas As System.Windows.Forms.TextBox
    Friend WithEvents LAB_U_Apas As System.Windows.Forms.Label
    Friend WithEvents CHK_UseBlockAnalysis As System.Windows.Forms.CheckBox
    Friend WithEvents LAB_BL_Ndiv As System.Windows.Forms.Label
    Friend WithEvents TXT_BL_Ndiv As System.Windows.Forms.TextBox
    Friend WithEvents BTNOk As System.Windows.Forms.Button
    Friend WithEvents BTNCancel As System.Windows.Forms.Button
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
End Class
