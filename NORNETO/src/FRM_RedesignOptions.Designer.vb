<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_RedesignOptions
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Panel1 = New Elegant.Ui.Panel()
        Me.BTNCancel = New Elegant.Ui.Button()
        Me.BTNOk = New Elegant.Ui.Button()
        Me.FormFrameSkinner1 = New Elegant.Ui.FormFrameSkinner()
        Me.GRB_STR = New System.Windows.Forms.GroupBox()
        Me.CHK_STR_KeepSame = New Elegant.Ui.CheckBox()
        Me.TXT_STR_Dminus = New Elegant.Ui.TextBox()
        Me.TXT_STR_Dplus = New Elegant.Ui.TextBox()
        Me.TXT_STR_DPmin = New Elegant.Ui.TextBox()
        Me.TXT_STR_DPmax = New Elegant.Ui.TextBox()
        Me.TXT_STR_DPs = New Elegant.Ui.TextBox()
        Me.TXT_STR_Tpmin = New Elegant.Ui.TextBox()
        Me.TXT_STR_Tpmax = New Elegant.Ui.TextBox()
        Me.TXT_STR_TP_DT = New Elegant.Ui.TextBox()
        Me.GRB_TB = New System.Windows.Forms.GroupBox()
        Me.TXT_TB_Lmin = New Elegant.Ui.TextBox()
        Me.TXT_TB_Lmax = New Elegant.Ui.TextBox()
        Me.TXT_TB_DL = New Elegant.Ui.TextBox()
        Me.TXT_TB_DX = New Elegant.Ui.TextBox()
        Me.GRB_Toe = New System.Windows.Forms.GroupBox()
        Me.CHK_Use_Toe_FS = New Elegant.Ui.CheckBox()
        Me.TXT_Toe_FS = New Elegant.Ui.TextBox()
        Me.TXT_Toe_DL = New Elegant.Ui.TextBox()
        Me.GRB_SLB = New System.Windows.Forms.GroupBox()
        Me.CHK_SLB_Increase = New Elegant.Ui.CheckBox()
        Me.TXT_SLB_Dmax = New Elegant.Ui.TextBox()
        Me.TXT_SLB_DSslab = New Elegant.Ui.TextBox()
        Me.TXT_SLB_Smin = New Elegant.Ui.TextBox()
        Me.TXT_SLB_Smax = New Elegant.Ui.TextBox()
        Me.TXT_SLB_DS = New Elegant.Ui.TextBox()
        Me.CBX_SLB_MinBar = New Elegant.Ui.ComboBox()
        Me.CBX_SLB_MaxBar = New Elegant.Ui.ComboBox()
        Me.GRB_WL = New System.Windows.Forms.GroupBox()
        Me.CHK_WL_SLW_Increase = New Elegant.Ui.CheckBox()
        Me.TXT_WL_SLW_Dmax = New Elegant.Ui.TextBox()
        Me.TXT_WL_SLW_DT = New Elegant.Ui.TextBox()
        Me.CBX_WL_MinBar = New Elegant.Ui.ComboBox()
        Me.CBX_WL_MaxBar = New Elegant.Ui.ComboBox()
        Me.GRB_SP = New System.Windows.Forms.GroupBox()
        Me.CHK_WL_SP_KeepWithinLimits = New Elegant.Ui.CheckBox()
        Me.TXT_WL_SP_Dminus = New Elegant.Ui.TextBox()
        Me.TXT_WL_SP_Dplus = New Elegant.Ui.TextBox()
        Me.CHK_WL_SH_KeepSameMan = New Elegant.Ui.CheckBox()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.Panel1.SuspendLayout()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.BTNCancel)
        Me.Panel1.Controls.Add(Me.BTNOk)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Id = "104d4d29-9a0f-487e-afbd-d80ee2a6d415"
        Me.Panel1.Location = New System.Drawing.Point(0, 525)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(760, 29)
        Me.Panel1.TabIndex = 40
        Me.Panel1.Text = "Panel1"
        '
        'BTNCancel
        '
        Me.BTNCancel.CausesValidation = False
        Me.BTNCancel.Id = "70fed941-3d92-46cb-b1ac-b02b707d3031"
        Me.BTNCancel.Location = New System.Drawing.Point(680, 3)
        Me.BTNCancel.Name = "BTNCancel"
        Me.BTNCancel.Size = New System.Drawing.Size(75, 23)
        Me.BTNCancel.TabIndex = 1
        Me.BTNCancel.Text = "Cancel"
        '
        'BTNOk
        '
        Me.BTNOk.Id = "7fb88a72-e5ef-4975-96d0-f8b203648f73"
        Me.BTNOk.Location = New System.Drawing.Point(600, 3)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(75, 23)
        Me.BTNOk.TabIndex = 0
        Me.BTNOk.Text = "OK"
        '
        'FormFrameSkinner1
        '
        Me.FormFrameSkinner1.Form = Me
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'GRB_STR
        '
        Me.GRB_STR.Controls.Add(Me.CHK_STR_KeepSame)
        Me.GRB_STR.Controls.Add(Me.TXT_STR_Dminus)
        Me.GRB_STR.Controls.Add(Me.TXT_STR_Dplus)
        Me.GRB_STR.Controls.Add(Me.TXT_STR_DPmin)
        Me.GRB_STR.Controls.Add(Me.TXT_STR_DPmax)
        Me.GRB_STR.Controls.Add(Me.TXT_STR_DPs)
        Me.GRB_STR.Controls.Add(Me.TXT_STR_Tpmin)
        Me.GRB_STR.Controls.Add(Me.TXT_STR_Tpmax)
        Me.GRB_STR.Controls.Add(Me.TXT_STR_TP_DT)
        Me.GRB_STR.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_STR.Location = New System.Drawing.Point(10, 8)
        Me.GRB_STR.Name = "GRB_STR"
        Me.GRB_STR.Size = New System.Drawing.Size(365, 248)
        Me.GRB_STR.TabIndex = 9
        Me.GRB_STR.TabStop = False
        Me.GRB_STR.Text = "Struts and walers (steel sections)"
        '
        'CHK_STR_KeepSame
        '
        Me.CHK_STR_KeepSame.Location = New System.Drawing.Point(8, 18)
        Me.CHK_STR_KeepSame.Name = "CHK_STR_KeepSame"
        Me.CHK_STR_KeepSame.Size = New System.Drawing.Size(349, 20)
        Me.CHK_STR_KeepSame.TabIndex = 0
        Me.CHK_STR_KeepSame.Text = "Keep redesigned section depth within the limits below"
        '
        'TXT_STR_Dminus
        '
        Me.TXT_STR_Dminus.Id = "322c0ac9-1c0a-4c90-85f5-d47b7eb6d68c"
        Me.TXT_STR_Dminus.LabelText = "Depth decrease from selected section"
        Me.TXT_STR_Dminus.Location = New System.Drawing.Point(8, 42)
        Me.TXT_STR_Dminus.Name = "TXT_STR_Dminus"
        Me.TXT_STR_Dminus.Size = New System.Drawing.Size(349, 21)
        Me.TXT_STR_Dminus.TabIndex = 1
        Me.TXT_STR_Dminus.TextEditorWidth = 70
        '
        'TXT_STR_Dplus
        '
        Me.TXT_STR_Dplus.Id = "fa0d314a-c0f9-4d12-b1f8-5bfae9512222"
        Me.TXT_STR_Dplus.LabelText = "Depth increase from selected section"
        Me.TXT_STR_Dplus.Location = New System.Drawing.Point(8, 67)
        Me.TXT_STR_Dplus.Name = "TXT_STR_Dplus"
        Me.TXT_STR_Dplus.Size = New System.Drawing.Size(349, 21)
        Me.TXT_STR_Dplus.TabIndex = 2
        Me.TXT_STR_Dplus.TextEditorWidth = 70
        '
        'TXT_STR_DPmin
        '
        Me.TXT_STR_DPmin.Id = "9cad114d-e6a5-4156-92f9-49b5db6f84e5"
        Me.TXT_STR_DPmin.LabelText = "Min. pipe diameter"
        Me.TXT_STR_DPmin.Location = New System.Drawing.Point(8, 92)
        Me.TXT_STR_DPmin.Name = "TXT_STR_DPmin"
        Me.TXT_STR_DPmin.Size = New System.Drawing.Size(349, 21)
        Me.TXT_STR_DPmin.TabIndex = 3
        Me.TXT_STR_DPmin.TextEditorWidth = 70
        '
        'TXT_STR_DPmax
        '
        Me.TXT_STR_DPmax.Id = "13d40912-bd52-41aa-a2f7-b8f0885fc2d1"
        Me.TXT_STR_DPmax.LabelText = "Max. pipe diameter"
        Me.TXT_STR_DPmax.Location = New System.Drawing.Point(8, 117)
        Me.TXT_STR_DPmax.Name = "TXT_STR_DPmax"
        Me.TXT_STR_DPmax.Size = New System.Drawing.Size(349, 21)
        Me.TXT_STR_DPmax.TabIndex = 4
        Me.TXT_STR_DPmax.TextEditorWidth = 70
        '
        'TXT_STR_DPs
        '
        Me.TXT_STR_DPs.Id = "f9cb9750-162c-4271-bbc6-34c99eb1d771"
        Me.TXT_STR_DPs.LabelText = "Pipe diameter step"
        Me.TXT_STR_DPs.Location = New System.Drawing.Point(8, 142)
        Me.TXT_STR_DPs.Name = "TXT_STR_DPs"
        Me.TXT_STR_DPs.Size = New System.Drawing.Size(349, 21)
        Me.TXT_STR_DPs.TabIndex = 5
        Me.TXT_STR_DPs.TextEditorWidth = 70
        '
        'TXT_STR_Tpmin
        '
        Me.TXT_STR_Tpmin.Id = "1b505361-6689-40ff-8942-7d0692ddb4af"
        Me.TXT_STR_Tpmin.LabelText = "Min. pipe wall thickness"
        Me.TXT_STR_Tpmin.Location = New System.Drawing.Point(8, 167)
        Me.TXT_STR_Tpmin.Name = "TXT_STR_Tpmin"
        Me.TXT_STR_Tpmin.Size = New System.Drawing.Size(349, 21)
        Me.TXT_STR_Tpmin.TabIndex = 6
        Me.TXT_STR_Tpmin.TextEditorWidth = 70
        '
        'TXT_STR_Tpmax
        '
        Me.TXT_STR_Tpmax.Id = "75fb27c1-8f06-40a4-b495-3f71ef67dfcf"
        Me.TXT_STR_Tpmax.LabelText = "Max. pipe wall thickness"
        Me.TXT_STR_Tpmax.Location = New System.Drawing.Point(8, 192)
        Me.TXT_STR_Tpmax.Name = "TXT_STR_Tpmax"
        Me.TXT_STR_Tpmax.Size = New System.Drawing.Size(349, 21)
        Me.TXT_STR_Tpmax.TabIndex = 7
        Me.TXT_STR_Tpmax.TextEditorWidth = 70
        '
        'TXT_STR_TP_DT
        '
        Me.TXT_STR_TP_DT.Id = "d4547e7e-e1f0-43b8-99f7-040fb8209f4c"
        Me.TXT_STR_TP_DT.LabelText = "Pipe wall thickness step"
        Me.TXT_STR_TP_DT.Location = New System.Drawing.Point(8, 217)
        Me.TXT_STR_TP_DT.Name = "TXT_STR_TP_DT"
        Me.TXT_STR_TP_DT.Size = New System.Drawing.Size(349, 21)
        Me.TXT_STR_TP_DT.TabIndex = 8
        Me.TXT_STR_TP_DT.TextEditorWidth = 70
        '
        'GRB_TB
        '
        Me.GRB_TB.Controls.Add(Me.TXT_TB_Lmin)
        Me.GRB_TB.Controls.Add(Me.TXT_TB_Lmax)
        Me.GRB_TB.Controls.Add(Me.TXT_TB_DL)
        Me.GRB_TB.Controls.Add(Me.TXT_TB_DX)
        Me.GRB_TB.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_TB.Location = New System.Drawing.Point(10, 264)
        Me.GRB_TB.Name = "GRB_TB"
        Me.GRB_TB.Size = New System.Drawing.Size(365, 124)
        Me.GRB_TB.TabIndex = 14
        Me.GRB_TB.TabStop = False
        Me.GRB_TB.Text = "Tiebacks"
        '
        'TXT_TB_Lmin
        '
        Me.TXT_TB_Lmin.Id = "859ccc29-57be-43f9-964c-2977a155f6bb"
        Me.TXT_TB_Lmin.LabelText = "Min. fixed length"
        Me.TXT_TB_Lmin.Location = New System.Drawing.Point(8, 18)
        Me.TXT_TB_Lmin.Name = "TXT_TB_Lmin"
        Me.TXT_TB_Lmin.Size = New System.Drawing.Size(349, 21)
        Me.TXT_TB_Lmin.TabIndex = 10
        Me.TXT_TB_Lmin.TextEditorWidth = 70
        '
        'TXT_TB_Lmax
        '
        Me.TXT_TB_Lmax.Id = "f961ac1d-7f15-4b21-8469-a31bc45da368"
        Me.TXT_TB_Lmax.LabelText = "Max. fixed length"
        Me.TXT_TB_Lmax.Location = New System.Drawing.Point(8, 43)
        Me.TXT_TB_Lmax.Name = "TXT_TB_Lmax"
        Me.TXT_TB_Lmax.Size = New System.Drawing.Size(349, 21)
        Me.TXT_TB_Lmax.TabIndex = 11
        Me.TXT_TB_Lmax.TextEditorWidth = 70
        '
        'TXT_TB_DL
        '
        Me.TXT_TB_DL.Id = "ba3339db-68b0-4616-b529-3af9b6b0680d"
        Me.TXT_TB_DL.LabelText = "Fixed length step"
        Me.TXT_TB_DL.Location = New System.Drawing.Point(8, 68)
        Me.TXT_TB_DL.Name = "TXT_TB_DL"
        Me.TXT_TB_DL.Size = New System.Drawing.Size(349, 21)
        Me.TXT_TB_DL.TabIndex = 12
        Me.TXT_TB_DL.TextEditorWidth = 70
        '
        'TXT_TB_DX
        '
        Me.TXT_TB_DX.Id = "d3555084-77b5-465e-9b70-b5978d38d429"
        Me.TXT_TB_DX.LabelText = "Section step"
        Me.TXT_TB_DX.Location = New System.Drawing.Point(8, 93)
        Me.TXT_TB_DX.Name = "TXT_TB_DX"
        Me.TXT_TB_DX.Size = New System.Drawing.Size(349, 21)
        Me.TXT_TB_DX.TabIndex = 13
        Me.TXT_TB_DX.TextEditorWidth = 70
        '
        'GRB_Toe
        '
        Me.GRB_Toe.Controls.Add(Me.CHK_Use_Toe_FS)
        Me.GRB_Toe.Controls.Add(Me.TXT_Toe_FS)
        Me.GRB_Toe.Controls.Add(Me.TXT_Toe_DL)
        Me.GRB_Toe.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Toe.Location = New System.Drawing.Point(10, 396)
        Me.GRB_Toe.Name = "GRB_Toe"
        Me.GRB_Toe.Size = New System.Drawing.Size(365, 98)
        Me.GRB_Toe.TabIndex = 18
        Me.GRB_Toe.TabStop = False
        Me.GRB_Toe.Text = "Wall embedment (toe)"
        '
        'CHK_Use_Toe_FS
        '
        Me.CHK_Use_Toe_FS.Location = New System.Drawing.Point(8, 18)
        Me.CHK_Use_Toe_FS.Name = "CHK_Use_Toe_FS"
        Me.CHK_Use_Toe_FS.Size = New System.Drawing.Size(349, 20)
        Me.CHK_Use_Toe_FS.TabIndex = 15
        Me.CHK_Use_Toe_FS.Text = "Use toe stability to redesign the embedment"
        '
        'TXT_Toe_FS
        '
        Me.TXT_Toe_FS.Id = "3e659b6e-9852-4c72-8d93-98cfbb09f5bf"
        Me.TXT_Toe_FS.LabelText = "Min. toe safety factor"
        Me.TXT_Toe_FS.Location = New System.Drawing.Point(8, 42)
        Me.TXT_Toe_FS.Name = "TXT_Toe_FS"
        Me.TXT_Toe_FS.Size = New System.Drawing.Size(349, 21)
        Me.TXT_Toe_FS.TabIndex = 16
        Me.TXT_Toe_FS.TextEditorWidth = 70
        '
        'TXT_Toe_DL
        '
        Me.TXT_Toe_DL.Id = "2c306632-4220-4850-b6f7-48e68f2aae00"
        Me.TXT_Toe_DL.LabelText = "Embedment step"
        Me.TXT_Toe_DL.Location = New System.Drawing.Point(8, 67)
        Me.TXT_Toe_DL.Name = "TXT_Toe_DL"
        Me.TXT_Toe_DL.Size = New System.Drawing.Size(349, 21)
        Me.TXT_Toe_DL.TabIndex = 17
        Me.TXT_Toe_DL.TextEditorWidth = 70
        '
        'GRB_SLB
        '
        Me.GRB_SLB.Controls.Add(Me.CHK_SLB_Increase)
        Me.GRB_SLB.Controls.Add(Me.TXT_SLB_Dmax)
        Me.GRB_SLB.Controls.Add(Me.TXT_SLB_DSslab)
        Me.GRB_SLB.Controls.Add(Me.TXT_SLB_Smin)
        Me.GRB_SLB.Controls.Add(Me.TXT_SLB_Smax)
        Me.GRB_SLB.Controls.Add(Me.TXT_SLB_DS)
        Me.GRB_SLB.Controls.Add(Me.CBX_SLB_MinBar)
        Me.GRB_SLB.Controls.Add(Me.CBX_SLB_MaxBar)
        Me.GRB_SLB.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_SLB.Location = New System.Drawing.Point(385, 8)
        Me.GRB_SLB.Name = "GRB_SLB"
        Me.GRB_SLB.Size = New System.Drawing.Size(365, 223)
        Me.GRB_SLB.TabIndex = 27
        Me.GRB_SLB.TabStop = False
        Me.GRB_SLB.Text = "Concrete slab supports"
        '
        'CHK_SLB_Increase
        '
        Me.CHK_SLB_Increase.Location = New System.Drawing.Point(8, 18)
        Me.CHK_SLB_Increase.Name = "CHK_SLB_Increase"
        Me.CHK_SLB_Increase.Size = New System.Drawing.Size(349, 20)
        Me.CHK_SLB_Increase.TabIndex = 19
        Me.CHK_SLB_Increase.Text = "Increase slab thickness when needed"
        '
        'TXT_SLB_Dmax
        '
        Me.TXT_SLB_Dmax.Id = "30ecffc6-f80a-4e75-aee0-c5b578d27829"
        Me.TXT_SLB_Dmax.LabelText = "Max. slab thickness"
        Me.TXT_SLB_Dmax.Location = New System.Drawing.Point(8, 42)
        Me.TXT_SLB_Dmax.Name = "TXT_SLB_Dmax"
        Me.TXT_SLB_Dmax.Size = New System.Drawing.Size(349, 21)
        Me.TXT_SLB_Dmax.TabIndex = 20
        Me.TXT_SLB_Dmax.TextEditorWidth = 70
        '
        'TXT_SLB_DSslab
        '
        Me.TXT_SLB_DSslab.Id = "2dd52d8a-0a99-48b0-aa06-a8bf31d4ea25"
        Me.TXT_SLB_DSslab.LabelText = "Thickness increment DT"
        Me.TXT_SLB_DSslab.Location = New System.Drawing.Point(8, 67)
        Me.TXT_SLB_DSslab.Name = "TXT_SLB_DSslab"
        Me.TXT_SLB_DSslab.Size = New System.Drawing.Size(349, 21)
        Me.TXT_SLB_DSslab.TabIndex = 21
        Me.TXT_SLB_DSslab.TextEditorWidth = 70
        '
        'TXT_SLB_Smin
        '
        Me.TXT_SLB_Smin.Id = "9d1d1c45-3db4-4a75-9c24-28307dd04ad5"
        Me.TXT_SLB_Smin.LabelText = "Min. rebar spacing"
        Me.TXT_SLB_Smin.Location = New System.Drawing.Point(8, 92)
        Me.TXT_SLB_Smin.Name = "TXT_SLB_Smin"
        Me.TXT_SLB_Smin.Size = New System.Drawing.Size(349, 21)
        Me.TXT_SLB_Smin.TabIndex = 22
        Me.TXT_SLB_Smin.TextEditorWidth = 70
        '
        'TXT_SLB_Smax
        '
        Me.TXT_SLB_Smax.Id = "86a2cbda-8ee4-4dea-8f9d-ade508efab52"
        Me.TXT_SLB_Smax.LabelText = "Max. rebar spacing"
        Me.TXT_SLB_Smax.Location = New System.Drawing.Point(8, 117)
        Me.TXT_SLB_Smax.Name = "TXT_SLB_Smax"
        Me.TXT_SLB_Smax.Size = New System.Drawing.Size(349, 21)
        Me.TXT_SLB_Smax.TabIndex = 23
        Me.TXT_SLB_Smax.TextEditorWidth = 70
        '
        'TXT_SLB_DS
        '
        Me.TXT_SLB_DS.Id = "1a81f773-3765-438d-b532-7df8340d43b9"
        Me.TXT_SLB_DS.LabelText = "Spacing increment DS"
        Me.TXT_SLB_DS.Location = New System.Drawing.Point(8, 142)
        Me.TXT_SLB_DS.Name = "TXT_SLB_DS"
        Me.TXT_SLB_DS.Size = New System.Drawing.Size(349, 21)
        Me.TXT_SLB_DS.TabIndex = 24
        Me.TXT_SLB_DS.TextEditorWidth = 70
        '
        'CBX_SLB_MinBar
        '
        Me.CBX_SLB_MinBar.Editable = False
        Me.CBX_SLB_MinBar.FormattingEnabled = False
        Me.CBX_SLB_MinBar.Id = "4d3a2179-a8c3-457d-ac0b-24451eeb116f"
        Me.CBX_SLB_MinBar.LabelText = "Smallest rebar"
        Me.CBX_SLB_MinBar.Location = New System.Drawing.Point(8, 167)
        Me.CBX_SLB_MinBar.Name = "CBX_SLB_MinBar"
        Me.CBX_SLB_MinBar.Size = New System.Drawing.Size(349, 21)
        Me.CBX_SLB_MinBar.TabIndex = 25
        Me.CBX_SLB_MinBar.TextEditorWidth = 90
        '
        'CBX_SLB_MaxBar
        '
        Me.CBX_SLB_MaxBar.Editable = False
        Me.CBX_SLB_MaxBar.FormattingEnabled = False
        Me.CBX_SLB_MaxBar.Id = "8b8b1276-765a-447b-8f4a-fd911c551af2"
        Me.CBX_SLB_MaxBar.LabelText = "Largest rebar"
        Me.CBX_SLB_MaxBar.Location = New System.Drawing.Point(8, 192)
        Me.CBX_SLB_MaxBar.Name = "CBX_SLB_MaxBar"
        Me.CBX_SLB_MaxBar.Size = New System.Drawing.Size(349, 21)
        Me.CBX_SLB_MaxBar.TabIndex = 26
        Me.CBX_SLB_MaxBar.TextEditorWidth = 90
        '
        'GRB_WL
        '
        Me.GRB_WL.Controls.Add(Me.CHK_WL_SLW_Increase)
        Me.GRB_WL.Controls.Add(Me.TXT_WL_SLW_Dmax)
        Me.GRB_WL.Controls.Add(Me.TXT_WL_SLW_DT)
        Me.GRB_WL.Controls.Add(Me.CBX_WL_MinBar)
        Me.GRB_WL.Controls.Add(Me.CBX_WL_MaxBar)
        Me.GRB_WL.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_WL.Location = New System.Drawing.Point(385, 239)
        Me.GRB_WL.Name = "GRB_WL"
        Me.GRB_WL.Size = New System.Drawing.Size(365, 148)
        Me.GRB_WL.TabIndex = 33
        Me.GRB_WL.TabStop = False
        Me.GRB_WL.Text = "Concrete walls"
        '
        'CHK_WL_SLW_Increase
        '
        Me.CHK_WL_SLW_Increase.Location = New System.Drawing.Point(8, 18)
        Me.CHK_WL_SLW_Increase.Name = "CHK_WL_SLW_Increase"
        Me.CHK_WL_SLW_Increase.Size = New System.Drawing.Size(349, 20)
        Me.CHK_WL_SLW_Increase.TabIndex = 28
        Me.CHK_WL_SLW_Increase.Text = "Increase wall thickness when needed"
        '
        'TXT_WL_SLW_Dmax
        '
        Me.TXT_WL_SLW_Dmax.Id = "6aaf48a5-401c-4963-8477-af1b87d248cf"
        Me.TXT_WL_SLW_Dmax.LabelText = "Max. wall thickness"
        Me.TXT_WL_SLW_Dmax.Location = New System.Drawing.Point(8, 42)
        Me.TXT_WL_SLW_Dmax.Name = "TXT_WL_SLW_Dmax"
        Me.TXT_WL_SLW_Dmax.Size = New System.Drawing.Size(349, 21)
        Me.TXT_WL_SLW_Dmax.TabIndex = 29
        Me.TXT_WL_SLW_Dmax.TextEditorWidth = 70
        '
        'TXT_WL_SLW_DT
        '
        Me.TXT_WL_SLW_DT.Id = "c57ce4aa-0c72-4db0-8830-842bb499f99e"
        Me.TXT_WL_SLW_DT.LabelText = "Thickness increment DT"
        Me.TXT_WL_SLW_DT.Location = New System.Drawing.Point(8, 67)
        Me.TXT_WL_SLW_DT.Name = "TXT_WL_SLW_DT"
        Me.TXT_WL_SLW_DT.Size = New System.Drawing.Size(349, 21)
        Me.TXT_WL_SLW_DT.TabIndex = 30
        Me.TXT_WL_SLW_DT.TextEditorWidth = 70
        '
        'CBX_WL_MinBar
        '
        Me.CBX_WL_MinBar.Editable = False
        Me.CBX_WL_MinBar.FormattingEnabled = False
        Me.CBX_WL_MinBar.Id = "cbe005b9-4f1a-4158-a807-1b501abd09bd"
        Me.CBX_WL_MinBar.LabelText = "Smallest rebar"
        Me.CBX_WL_MinBar.Location = New System.Drawing.Point(8, 92)
        Me.CBX_WL_MinBar.Name = "CBX_WL_MinBar"
        Me.CBX_WL_MinBar.Size = New System.Drawing.Size(349, 21)
        Me.CBX_WL_MinBar.TabIndex = 31
        Me.CBX_WL_MinBar.TextEditorWidth = 90
        '
        'CBX_WL_MaxBar
        '
        Me.CBX_WL_MaxBar.Editable = False
        Me.CBX_WL_MaxBar.FormattingEnabled = False
        Me.CBX_WL_MaxBar.Id = "cc11b222-e1cc-4b71-8d3e-1452b6e73c4c"
        Me.CBX_WL_MaxBar.LabelText = "Largest rebar"
        Me.CBX_WL_MaxBar.Location = New System.Drawing.Point(8, 117)
        Me.CBX_WL_MaxBar.Name = "CBX_WL_MaxBar"
        Me.CBX_WL_MaxBar.Size = New System.Drawing.Size(349, 21)
        Me.CBX_WL_MaxBar.TabIndex = 32
        Me.CBX_WL_MaxBar.TextEditorWidth = 90
        '
        'GRB_SP
        '
        Me.GRB_SP.Controls.Add(Me.CHK_WL_SP_KeepWithinLimits)
        Me.GRB_SP.Controls.Add(Me.TXT_WL_SP_Dminus)
        Me.GRB_SP.Controls.Add(Me.TXT_WL_SP_Dplus)
        Me.GRB_SP.Controls.Add(Me.CHK_WL_SH_KeepSameMan)
        Me.GRB_SP.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_SP.Location = New System.Drawing.Point(385, 395)
        Me.GRB_SP.Name = "GRB_SP"
        Me.GRB_SP.Size = New System.Drawing.Size(365, 122)
        Me.GRB_SP.TabIndex = 38
        Me.GRB_SP.TabStop = False
        Me.GRB_SP.Text = "Steel piles and sheet piles"
        '
        'CHK_WL_SP_KeepWithinLimits
        '
        Me.CHK_WL_SP_KeepWithinLimits.Location = New System.Drawing.Point(8, 18)
        Me.CHK_WL_SP_KeepWithinLimits.Name = "CHK_WL_SP_KeepWithinLimits"
        Me.CHK_WL_SP_KeepWithinLimits.Size = New System.Drawing.Size(349, 20)
        Me.CHK_WL_SP_KeepWithinLimits.TabIndex = 34
        Me.CHK_WL_SP_KeepWithinLimits.Text = "Keep redesigned pile depth within the limits below"
        '
        'TXT_WL_SP_Dminus
        '
        Me.TXT_WL_SP_Dminus.Id = "e973303e-0378-4678-b44a-096b6af3b930"
        Me.TXT_WL_SP_Dminus.LabelText = "Depth decrease from selected section"
        Me.TXT_WL_SP_Dminus.Location = New System.Drawing.Point(8, 42)
        Me.TXT_WL_SP_Dminus.Name = "TXT_WL_SP_Dminus"
        Me.TXT_WL_SP_Dminus.Size = New System.Drawing.Size(349, 21)
        Me.TXT_WL_SP_Dminus.TabIndex = 35
        Me.TXT_WL_SP_Dminus.TextEditorWidth = 70
        '
        'TXT_WL_SP_Dplus
        '
        Me.TXT_WL_SP_Dplus.Id = "b92642d2-400a-44a8-8540-9f5ee0ac858c"
        Me.TXT_WL_SP_Dplus.LabelText = "Depth increase from selected section"
        Me.TXT_WL_SP_Dplus.Location = New System.Drawing.Point(8, 67)
        Me.TXT_WL_SP_Dplus.Name = "TXT_WL_SP_Dplus"
        Me.TXT_WL_SP_Dplus.Size = New System.Drawing.Size(349, 21)
        Me.TXT_WL_SP_Dplus.TabIndex = 36
        Me.TXT_WL_SP_Dplus.TextEditorWidth = 70
        '
        'CHK_WL_SH_KeepSameMan
        '
        Me.CHK_WL_SH_KeepSameMan.Location = New System.Drawing.Point(8, 92)
        Me.CHK_WL_SH_KeepSameMan.Name = "CHK_WL_SH_KeepSameMan"
        Me.CHK_WL_SH_KeepSameMan.Size = New System.Drawing.Size(349, 20)
        Me.CHK_WL_SH_KeepSameMan.TabIndex = 37
        Me.CHK_WL_SH_KeepSameMan.Text = "Redesigned sheet pile from the same manufacturer"
        '
        'FRM_RedesignOptions
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(760, 554)
        Me.Controls.Add(Me.GRB_STR)
        Me.Controls.Add(Me.GRB_TB)
        Me.Controls.Add(Me.GRB_Toe)
        Me.Controls.Add(Me.GRB_SLB)
        Me.Controls.Add(Me.GRB_WL)
        Me.Controls.Add(Me.GRB_SP)
        Me.Controls.Add(Me.Panel1)
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_RedesignOptions"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Redesign options"
        Me.Panel1.ResumeLayout(False)
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Panel1 As Elegant.Ui.Panel
    Friend WithEvents BTNCancel As Elegant.Ui.Button
    Friend WithEvents BTNOk As Elegant.Ui.Button
    Friend WithEvents FormFrameSkinner1 As Elegant.Ui.FormFrameSkinner
    Friend WithEvents GRB_STR As System.Windows.Forms.GroupBox
    Friend WithEvents CHK_STR_KeepSame As Elegant.Ui.CheckBox
    Friend WithEvents TXT_STR_Dminus As Elegant.Ui.TextBox
    Friend WithEvents TXT_STR_Dplus As Elegant.Ui.TextBox
    Friend WithEvents TXT_STR_DPmin As Elegant.Ui.TextBox
    Friend WithEvents TXT_STR_DPmax As Elegant.Ui.TextBox
    Friend WithEvents TXT_STR_DPs As Elegant.Ui.TextBox
    Friend WithEvents TXT_STR_Tpmin As Elegant.Ui.TextBox
    Friend WithEvents TXT_STR_Tpmax As Elegant.Ui.TextBox
    Friend WithEvents TXT_STR_TP_DT As Elegant.Ui.TextBox
    Friend WithEvents GRB_TB As System.Windows.Forms.GroupBox
    Friend WithEvents TXT_TB_Lmin As Elegant.Ui.TextBox
    Friend WithEvents TXT_TB_Lmax As Elegant.Ui.TextBox
    Friend WithEvents TXT_TB_DL As Elegant.Ui.TextBox
    Friend WithEvents TXT_TB_DX As Elegant.Ui.TextBox
    Friend WithEvents GRB_Toe As System.Windows.Forms.GroupBox
    Friend WithEvents CHK_Use_Toe_FS As Elegant.Ui.CheckBox
    Friend WithEvents TXT_Toe_FS As Elegant.Ui.TextBox
    Friend WithEvents TXT_Toe_DL As Elegant.Ui.TextBox
    Friend WithEvents GRB_SLB As System.Windows.Forms.GroupBox
    Friend WithEvents CHK_SLB_Increase As Elegant.Ui.CheckBox
    Friend WithEvents TXT_SLB_Dmax As Elegant.Ui.TextBox
    Friend WithEvents TXT_SLB_DSslab As Elegant.Ui.TextBox
    Friend WithEvents TXT_SLB_Smin As Elegant.Ui.TextBox
    Friend WithEvents TXT_SLB_Smax As Elegant.Ui.TextBox
    Friend WithEvents TXT_SLB_DS As Elegant.Ui.TextBox
    Friend WithEvents CBX_SLB_MinBar As Elegant.Ui.ComboBox
    Friend WithEvents CBX_SLB_MaxBar As Elegant.Ui.ComboBox
    Friend WithEvents GRB_WL As System.Windows.Forms.GroupBox
    Friend WithEvents CHK_WL_SLW_Increase As Elegant.Ui.CheckBox
    Friend WithEvents TXT_WL_SLW_Dmax As Elegant.Ui.TextBox
    Friend WithEvents TXT_WL_SLW_DT As Elegant.Ui.TextBox
    Friend WithEvents CBX_WL_MinBar As Elegant.Ui.ComboBox
    Friend WithEvents CBX_WL_MaxBar As Elegant.Ui.ComboBox
    Friend WithEvents GRB_SP As System.Windows.Forms.GroupBox
    Friend WithEvents CHK_WL_SP_KeepWithinLimits As Elegant.Ui.CheckBox
    Friend WithEvents TXT_WL_SP_Dminus As Elegant.Ui.TextBox
    Friend WithEvents TXT_WL_SP_Dplus As Elegant.Ui.TextBox
    Friend WithEvents CHK_WL_SH_KeepSameMan As Elegant.Ui.CheckBox
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider


End Class
