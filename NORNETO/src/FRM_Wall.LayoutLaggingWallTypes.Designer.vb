Partial Class FRM_Wall
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart5()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_Wall))
        Me.COL_L_Nb.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_L_Nb.Width = 50
        Me.COL_L_As.HeaderText = "Left Area AsLeft"
        Me.COL_L_As.Name = "COL_L_As"
        Me.COL_L_As.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_L_As.Width = 50
        Me.COL_L_c.HeaderText = "Left Reinf. Cleft"
        Me.COL_L_c.Name = "COL_L_c"
        Me.COL_L_c.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_L_c.Width = 50
        Me.COL_R_Bar.HeaderText = "Right Bars"
        Me.COL_R_Bar.Name = "COL_R_Bar"
        Me.COL_R_Bar.Width = 50
        Me.COL_R_Nbars.HeaderText = "Right No. Bars"
        Me.COL_R_Nbars.Name = "COL_R_Nbars"
        Me.COL_R_Nbars.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_R_Nbars.Width = 50
        Me.COL_R_As.HeaderText = "Right Area AsRight"
        Me.COL_R_As.Name = "COL_R_As"
        Me.COL_R_As.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_R_As.Width = 50
        Me.COL_R_c.HeaderText = "Right Cright"
        Me.COL_R_c.Name = "COL_R_c"
        Me.COL_R_c.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_R_c.Width = 50
        Me.COL_RV_Include.FalseValue = "0"
        Me.COL_RV_Include.HeaderText = "Use Shear Reinf."
        Me.COL_RV_Include.IndeterminateValue = "-1"
        Me.COL_RV_Include.Name = "COL_RV_Include"
        Me.COL_RV_Include.TrueValue = "1"
        Me.COL_RV_Include.Width = 50
        Me.COL_RV_Bar.HeaderText = "Shear Reinf. Bars"
        Me.COL_RV_Bar.Name = "COL_RV_Bar"
        Me.COL_RV_Bar.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.COL_RV_Bar.Width = 50
        Me.COL_RV_As.HeaderText = "Shear Reinf. Ashear"
        Me.COL_RV_As.Name = "COL_RV_As"
        Me.COL_RV_As.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_RV_As.Width = 50
        Me.COL_RV_Sh.HeaderText = "Shear Reinf. Hor. Sh"
        Me.COL_RV_Sh.Name = "COL_RV_Sh"
        Me.COL_RV_Sh.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_RV_Sh.Width = 50
        Me.COL_RV_Sv.HeaderText = "Shear Reinf. Vert. Sv"
        Me.COL_RV_Sv.Name = "COL_RV_Sv"
        Me.COL_RV_Sv.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_RV_Sv.Width = 50
        Me.COL_UseMulti.FalseValue = "0"
        Me.COL_UseMulti.HeaderText = "Multiple layers"
        Me.COL_UseMulti.IndeterminateValue = "-1"
        Me.COL_UseMulti.Name = "COL_UseMulti"
        Me.COL_UseMulti.ReadOnly = True
        Me.COL_UseMulti.TrueValue = "1"
        Me.COL_EditMulti.HeaderText = "Edit multiple reinforcement"
        Me.COL_EditMulti.Name = "COL_EditMulti"
        Me.COL_EditMulti.Text = "Edit"
        Me.COL_EditMulti.UseColumnTextForButtonValue = True
        Me.Panel1.Controls.Add(Me.BTN_MR_Delete)
        Me.Panel1.Controls.Add(Me.BTN_MR_Add)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Location = New System.Drawing.Point(3, 400)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(701, 37)
        Me.Panel1.TabIndex = 9
        '
        'BTN_MR_Delete
        '
        Me.BTN_MR_Delete.Dock = System.Windows.Forms.DockStyle.Left
        Me.BTN_MR_Delete.Id = "5c7c31cb-ddd8-459a-b9f3-77b8177b9c73"
        Me.BTN_MR_Delete.Location = New System.Drawing.Point(108, 0)
        Me.BTN_MR_Delete.Name = "BTN_MR_Delete"
        Me.BTN_MR_Delete.Size = New System.Drawing.Size(110, 37)
        Me.BTN_MR_Delete.TabIndex = 3
        Me.BTN_MR_Delete.Text = "Delete Section"
        Me.BTN_MR_Delete.WordWrap = True
        '
        'BTN_MR_Add
        '
        Me.BTN_MR_Add.Dock = System.Windows.Forms.DockStyle.Left
        Me.BTN_MR_Add.Id = "ba2475f2-fc47-456e-aab2-40229c800fc9"
        Me.BTN_MR_Add.Location = New System.Drawing.Point(0, 0)
        Me.BTN_MR_Add.Name = "BTN_MR_Add"
        Me.BTN_MR_Add.Size = New System.Drawing.Size(108, 37)
        Me.BTN_MR_Add.TabIndex = 2
        Me.BTN_MR_Add.Text = "Add Section"
        Me.BTN_MR_Add.WordWrap = True
        '
        'TabPage_Lag
        '
        Me.TabPage_Lag.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.TabPage_Lag.Controls.Add(Me.EFG_Lag_4)
        Me.TabPage_Lag.Controls.Add(Me.EFG_Lag_3)
        Me.TabPage_Lag.Controls.Add(Me.EFG_Lag_2)
        Me.TabPage_Lag.Controls.Add(Me.EFG_Lag_0)
        Me.TabPage_Lag.Location = New System.Drawing.Point(4, 22)
        Me.TabPage_Lag.Name = "TabPage_Lag"
        Me.TabPage_Lag.Size = New System.Drawing.Size(707, 440)
        Me.TabPage_Lag.TabIndex = 4
        Me.TabPage_Lag.Text = "E. Lagging"
        Me.TabPage_Lag.UseVisualStyleBackColor = True
        '
        'EFG_Lag_4
        '
        Me.EFG_Lag_4.Controls.Add(Me.LST_LagPosition)
        Me.EFG_Lag_4.Dock = System.Windows.Forms.DockStyle.Fill
        Me.EFG_Lag_4.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.EFG_Lag_4.Location = New System.Drawing.Point(0, 223)
        Me.EFG_Lag_4.Name = "EFG_Lag_4"
        Me.EFG_Lag_4.Size = New System.Drawing.Size(707, 217)
        Me.EFG_Lag_4.TabIndex = 3
        Me.EFG_Lag_4.TabStop = False
        Me.EFG_Lag_4.Text = "3. Lagging Position"
        '
        'LST_LagPosition
        '
        Me.LST_LagPosition.BackColor = System.Drawing.SystemColors.Window
        Me.LST_LagPosition.DrawMode = System.Windows.Forms.DrawMode.Normal
        Me.LST_LagPosition.DroppedDown = False
        Me.LST_LagPosition.FormatInfo = Nothing
        Me.LST_LagPosition.FormatString = ""
        Me.LST_LagPosition.FormattingEnabled = False
        Me.LST_LagPosition.Id = "17cfbd60-73cd-4ef4-a911-daa05e63927a"
        Me.LST_LagPosition.Items.AddRange(New Object() {"Left side outside of pile face", "Left side inside flange", "Center of wall", "Right side inside flange", "Right side outside of pile face"})
        Me.LST_LagPosition.Location = New System.Drawing.Point(7, 16)
        Me.LST_LagPosition.Name = "LST_LagPosition"
        Me.LST_LagPosition.Size = New System.Drawing.Size(341, 21)
        Me.LST_LagPosition.Sorted = False
        Me.LST_LagPosition.TabIndex = 0
        Me.LST_LagPosition.Text = "Lag position"
        Me.LST_LagPosition.TextEditorWidth = 322
        '
        'EFG_Lag_3
        '
        Me.EFG_Lag_3.Controls.Add(Me.BTN_ConcLag_Edit)
        Me.EFG_Lag_3.Controls.Add(Me.Label45)
        Me.EFG_Lag_3.Controls.Add(Me.LAB_DX40)
        Me.EFG_Lag_3.Controls.Add(Me.RTXT_LagArch)
        Me.EFG_Lag_3.Controls.Add(Me.RTXT_ConcLag_T)
        Me.EFG_Lag_3.Controls.Add(Me.CBX_ConcLag)
        Me.EFG_Lag_3.Controls.Add(Me.Label37)
        Me.EFG_Lag_3.Controls.Add(Me.Label33)
        Me.EFG_Lag_3.Controls.Add(Me.Label34)
        Me.EFG_Lag_3.Dock = System.Windows.Forms.DockStyle.Top
        Me.EFG_Lag_3.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.EFG_Lag_3.Location = New System.Drawing.Point(0, 118)
        Me.EFG_Lag_3.Name = "EFG_Lag_3"
        Me.EFG_Lag_3.Size = New System.Drawing.Size(707, 105)
        Me.EFG_Lag_3.TabIndex = 2
        Me.EFG_Lag_3.TabStop = False
        Me.EFG_Lag_3.Text = "2.B: Concrete Lagging Properties"
        '
        'BTN_ConcLag_Edit
        '
        Me.BTN_ConcLag_Edit.Id = "52970647-8b49-4b35-8ffa-54f5651b0603"
        Me.BTN_ConcLag_Edit.Location = New System.Drawing.Point(357, 16)
        Me.BTN_ConcLag_Edit.Name = "BTN_ConcLag_Edit"
        Me.BTN_ConcLag_Edit.Size = New System.Drawing.Size(85, 21)
        Me.BTN_ConcLag_Edit.TabIndex = 9
        Me.BTN_ConcLag_Edit.Text = "Edit"
        '
        'Label45
        '
        Me.Label45.Id = "a956c995-1d52-400b-92d4-ddfe97d40938"
        Me.Label45.Location = New System.Drawing.Point(237, 78)
        Me.Label45.Name = "Label45"
        Me.Label45.Size = New System.Drawing.Size(28, 20)
        Me.Label45.TabIndex = 8
        Me.Label45.Text = "deg"
        '
        'LAB_DX40
        '
        Me.LAB_DX40.Id = "a95508a7-1374-47a2-ab7f-dc1aae23dba0"
        Me.LAB_DX40.Location = New System.Drawing.Point(237, 49)
        Me.LAB_DX40.Name = "LAB_DX40"
        Me.LAB_DX40.Size = New System.Drawing.Size(28, 20)
        Me.LAB_DX40.TabIndex = 7
        Me.LAB_DX40.Text = "in"
        '
        'RTXT_LagArch
        '
        Me.RTXT_LagArch.BackColor = System.Drawing.SystemColors.Window
        Me.RTXT_LagArch.Id = "124e1fe4-9934-4f46-b2ef-434fe667a514"
        Me.RTXT_LagArch.Location = New System.Drawing.Point(170, 74)
        Me.RTXT_LagArch.Name = "RTXT_LagArch"
        Me.RTXT_LagArch.Size = New System.Drawing.Size(63, 21)
        Me.RTXT_LagArch.TabIndex = 6
        Me.RTXT_LagArch.Text = "0"
        Me.RTXT_LagArch.TextEditorWidth = 58
        '
        'RTXT_ConcLag_T
        '
        Me.RTXT_ConcLag_T.BackColor = System.Drawing.SystemColors.Window
        Me.RTXT_ConcLag_T.Id = "3345e80a-c9f9-4709-9497-b950dbd7596f"
        Me.RTXT_ConcLag_T.Location = New System.Drawing.Point(170, 45)
        Me.RTXT_ConcLag_T.Name = "RTXT_ConcLag_T"
        Me.RTXT_ConcLag_T.Size = New System.Drawing.Size(63, 21)
        Me.RTXT_ConcLag_T.TabIndex = 5
        Me.RTXT_ConcLag_T.Text = "0"
        Me.RTXT_ConcLag_T.TextEditorWidth = 58
        '
        'CBX_ConcLag
        '
        Me.CBX_ConcLag.BackColor = System.Drawing.SystemColors.Window
        Me.CBX_ConcLag.DrawMode = System.Windows.Forms.DrawMode.Normal
        Me.CBX_ConcLag.DroppedDown = False
        Me.CBX_ConcLag.FormatInfo = Nothing
        Me.CBX_ConcLag.FormatString = ""
        Me.CBX_ConcLag.FormattingEnabled = False
        Me.CBX_ConcLag.Id = "830c3afc-b0c8-46d5-9e2f-e5010f896004"
        Me.CBX_ConcLag.Location = New System.Drawing.Point(170, 16)
        Me.CBX_ConcLag.Name = "CBX_ConcLag"
        Me.CBX_ConcLag.Size = New System.Drawing.Size(178, 21)
        Me.CBX_ConcLag.Sorted = False
        Me.CBX_ConcLag.TabIndex = 4
        Me.CBX_ConcLag.TextEditorWidth = 159
        '
        'Label37
        '
        Me.Label37.Id = "6f355a68-8b94-4f8c-9e89-d0ef6a296c4d"
        Me.Label37.Location = New System.Drawing.Point(7, 78)
        Me.Label37.Name = "Label37"
        Me.Label37.Size = New System.Drawing.Size(156, 20)
        Me.Label37.TabIndex = 3
        Me.Label37.Text = "Arch Angle"
        Me.Label37.TextAlignment = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label33
        '
        Me.Label33.Id = "299c4f5b-24fa-4b6d-921d-787e5763f055"
        Me.Label33.Location = New System.Drawing.Point(7, 49)
        Me.Label33.Name = "Label33"
        Me.Label33.Size = New System.Drawing.Size(156, 20)
        Me.Label33.TabIndex = 2
        Me.Label33.Text = "Lagging Thickness"
        Me.Label33.TextAlignment = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label34
        '
        Me.Label34.Id = "d4452357-cb16-473f-af51-33caf799b2ab"
        Me.Label34.Location = New System.Drawing.Point(7, 20)
        Me.Label34.Name = "Label34"
        Me.Label34.Size = New System.Drawing.Size(233, 20)
        Me.Label34.TabIndex = 1
        Me.Label34.Text = "Select Concrete Lagging Section"
        Me.Label34.TextAlignment = System.Drawing.ContentAlignment.MiddleRight
        '
        'EFG_Lag_2
        '
        Me.EFG_Lag_2.Controls.Add(Me.Label69)
        Me.EFG_Lag_2.Controls.Add(Me.CBX_Timber)
        Me.EFG_Lag_2.Controls.Add(Me.LAB_DX41)
        Me.EFG_Lag_2.Controls.Add(Me.RTXT_TimberLag_T)
        Me.EFG_Lag_2.Controls.Add(Me.BTN_TimberLag_Edit)
        Me.EFG_Lag_2.Controls.Add(Me.CBX_TimberLag)
        Me.EFG_Lag_2.Controls.Add(Me.Label28)
        Me.EFG_Lag_2.Controls.Add(Me.Label27)
        Me.EFG_Lag_2.Dock = System.Windows.Forms.DockStyle.Top
        Me.EFG_Lag_2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.EFG_Lag_2.Location = New System.Drawing.Point(0, 42)
        Me.EFG_Lag_2.Name = "EFG_Lag_2"
        Me.EFG_Lag_2.Size = New System.Drawing.Size(707, 76)
        Me.EFG_Lag_2.TabIndex = 1
        Me.EFG_Lag_2.TabStop = False
        Me.EFG_Lag_2.Text = "2.A: Timber Lagging Properties"
        '
        'Label69
        '
        Me.Label69.Id = "a1492fb9-59e8-4f64-b47b-35c61fbebb16"
        Me.Label69.Location = New System.Drawing.Point(293, 49)
        Me.Label69.Name = "Label69"
        Me.Label69.Size = New System.Drawing.Size(59, 20)
        Me.Label69.TabIndex = 25
        Me.Label69.Text = "Mat."
        Me.Label69.TextAlignment = System.Drawing.ContentAlignment.MiddleRight
        '
        'CBX_Timber
        '
        Me.CBX_Timber.BackColor = System.Drawing.SystemColors.Window
        Me.CBX_Timber.DrawMode = System.Windows.Forms.DrawMode.Normal
        Me.CBX_Timber.DroppedDown = False
        Me.CBX_Timber.Editable = False
        Me.CBX_Timber.FormatInfo = Nothing
        Me.CBX_Timber.FormatString = ""
        Me.CBX_Timber.FormattingEnabled = False
        Me.CBX_Timber.Id = "97c71778-ad1a-49ed-8a96-4e7a6a4cbae4"
        Me.CBX_Timber.Location = New System.Drawing.Point(353, 45)
        Me.CBX_Timber.Name = "CBX_Timber"
        Me.CBX_Timber.Size = New System.Drawing.Size(135, 21)
        Me.CBX_Timber.Sorted = False
        Me.CBX_Timber.TabIndex = 24
        Me.CBX_Timber.TextEditorWidth = 116
        '
        'LAB_DX41
        '
        Me.LAB_DX41.Id = "49b05fb4-f15e-4d7d-bd3d-968f2329eac5"
        Me.LAB_DX41.Location = New System.Drawing.Point(237, 49)
        Me.LAB_DX41.Name = "LAB_DX41"
        Me.LAB_DX41.Size = New System.Drawing.Size(28, 20)
        Me.LAB_DX41.TabIndex = 5
        Me.LAB_DX41.Text = "in"
        '
        'RTXT_TimberLag_T
        '
        Me.RTXT_TimberLag_T.BackColor = System.Drawing.SystemColors.Window
        Me.RTXT_TimberLag_T.Id = "fbf375e3-d648-471a-ac87-69d48a336cc4"
        Me.RTXT_TimberLag_T.Location = New System.Drawing.Point(170, 45)
        Me.RTXT_TimberLag_T.Name = "RTXT_TimberLag_T"
        Me.RTXT_TimberLag_T.Size = New System.Drawing.Size(63, 21)
        Me.RTXT_TimberLag_T.TabIndex = 4
        Me.RTXT_TimberLag_T.Text = "0"
        Me.RTXT_TimberLag_T.TextEditorWidth = 58
        '
        'BTN_TimberLag_Edit
        '
        Me.BTN_TimberLag_Edit.Id = "c3d15df6-6e23-43cf-9a9d-284a90a2ae20"
        Me.BTN_TimberLag_Edit.Location = New System.Drawing.Point(357, 16)
        Me.BTN_TimberLag_Edit.Name = "BTN_TimberLag_Edit"
        Me.BTN_TimberLag_Edit.Size = New System.Drawing.Size(85, 21)
        Me.BTN_TimberLag_Edit.TabIndex = 3
        Me.BTN_TimberLag_Edit.Text = "Edit"
        '
        'CBX_TimberLag
        '
        Me.CBX_TimberLag.BackColor = System.Drawing.SystemColors.Window
        Me.CBX_TimberLag.DrawMode = System.Windows.Forms.DrawMode.Normal
        Me.CBX_TimberLag.DroppedDown = False
        Me.CBX_TimberLag.FormatInfo = Nothing
        Me.CBX_TimberLag.FormatString = ""
        Me.CBX_TimberLag.FormattingEnabled = False
        Me.CBX_TimberLag.Id = "ffce3477-f852-47b1-8f60-45bfcf2f81a8"
        Me.CBX_TimberLag.Location = New System.Drawing.Point(170, 16)
        Me.CBX_TimberLag.Name = "CBX_TimberLag"
        Me.CBX_TimberLag.Size = New System.Drawing.Size(178, 21)
        Me.CBX_TimberLag.Sorted = False
        Me.CBX_TimberLag.TabIndex = 2
        Me.CBX_TimberLag.TextEditorWidth = 159
        '
        'Label28
        '
        Me.Label28.Id = "596c32ed-984d-4f75-84e7-f3bf0d68ba40"
        Me.Label28.Location = New System.Drawing.Point(7, 49)
        Me.Label28.Name = "Label28"
        Me.Label28.Size = New System.Drawing.Size(156, 20)
        Me.Label28.TabIndex = 1
        Me.Label28.Text = "Lagging Thickness"
        Me.Label28.TextAlignment = System.Drawing.ContentAlignment.MiddleRight
        '
        'Label27
        '
        Me.Label27.Id = "217ddd19-c35e-40df-9bd6-ab70de3e3c80"
        Me.Label27.Location = New System.Drawing.Point(7, 20)
        Me.Label27.Name = "Label27"
        Me.Label27.Size = New System.Drawing.Size(216, 20)
        Me.Label27.TabIndex = 0
        Me.Label27.Text = "Select Timber Lagging Section"
        Me.Label27.TextAlignment = System.Drawing.ContentAlignment.MiddleRight
        '
        'EFG_Lag_0
        '
        Me.EFG_Lag_0.Controls.Add(Me.RB_Lag_Concrete)
        Me.EFG_Lag_0.Controls.Add(Me.RB_Lag_Timber)
        Me.EFG_Lag_0.Dock = System.Windows.Forms.DockStyle.Top
        Me.EFG_Lag_0.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.EFG_Lag_0.Location = New System.Drawing.Point(0, 0)
        Me.EFG_Lag_0.Name = "EFG_Lag_0"
        Me.EFG_Lag_0.Size = New System.Drawing.Size(707, 42)
        Me.EFG_Lag_0.TabIndex = 0
        Me.EFG_Lag_0.TabStop = False
        Me.EFG_Lag_0.Text = "1. Choose Lagging Type"
        '
        'RB_Lag_Concrete
        '
        Me.RB_Lag_Concrete.Id = "a4be70a8-df79-4b29-ab13-5d1f1253db89"
        Me.RB_Lag_Concrete.Location = New System.Drawing.Point(213, 20)
        Me.RB_Lag_Concrete.Name = "RB_Lag_Concrete"
        Me.RB_Lag_Concrete.RadioGroupName = "LagTypeGroup"
        Me.RB_Lag_Concrete.Size = New System.Drawing.Size(152, 16)
        Me.RB_Lag_Concrete.TabIndex = 1
        Me.RB_Lag_Concrete.Text = "Concrete Lagging"
        '
        'RB_Lag_Timber
        '
        Me.RB_Lag_Timber.Id = "35253e53-91c0-422b-9776-55d543f27d8f"
        Me.RB_Lag_Timber.Location = New System.Drawing.Point(7, 20)
        Me.RB_Lag_Timber.Name = "RB_Lag_Timber"
        Me.RB_Lag_Timber.RadioGroupName = "LagTypeGroup"
        Me.RB_Lag_Timber.Size = New System.Drawing.Size(151, 16)
        Me.RB_Lag_Timber.TabIndex = 0
        Me.RB_Lag_Timber.Text = "Timber Lagging"
        '
        'TabPageDraw
        '
        Me.TabPageDraw.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.TabPageDraw.Controls.Add(Me.PIC_Draw)
        Me.TabPageDraw.Location = New System.Drawing.Point(4, 22)
        Me.TabPageDraw.Name = "TabPageDraw"
        Me.TabPageDraw.Size = New System.Drawing.Size(707, 440)
        Me.TabPageDraw.TabIndex = 5
        Me.TabPageDraw.Text = "F. Draw"
        Me.TabPageDraw.UseVisualStyleBackColor = True
        '
        'CHK_UseReinf
        '
        Me.CHK_UseReinf.Id = "f8d82eda-ea65-410d-8093-479df60f7db5"
        Me.CHK_UseReinf.Location = New System.Drawing.Point(7, 217)
        Me.CHK_UseReinf.Name = "CHK_UseReinf"
        Me.CHK_UseReinf.Size = New System.Drawing.Size(143, 23)
        Me.CHK_UseReinf.TabIndex = 12
        Me.CHK_UseReinf.Text = "Use ONLY reinforcement"
        Me.CHK_UseReinf.WordWrap = True
        '
        'RB_RT_Wall
        '
        Me.RB_RT_Wall.Id = "663bfb2a-beee-4002-bf7e-9c5f79134591"
        Me.RB_RT_Wall.Location = New System.Drawing.Point(5, 198)
        Me.RB_RT_Wall.Name = "RB_RT_Wall"
        Me.RB_RT_Wall.RadioGroupName = "WallTypeGroup"
        Me.RB_RT_Wall.Size = New System.Drawing.Size(103, 26)
        Me.RB_RT_Wall.TabIndex = 7
        Me.RB_RT_Wall.Text = "Retaining wall"
        Me.RB_RT_Wall.Visible = False
        '
        'RB_Custom
        '
        Me.RB_Custom.Id = "4a351a44-9462-43ef-abf9-bb3af6c00620"
        Me.RB_Custom.Location = New System.Drawing.Point(5, 172)
        Me.RB_Custom.Name = "RB_Custom"
        Me.RB_Custom.RadioGroupName = "WallTypeGroup"
        Me.RB_Custom.Size = New System.Drawing.Size(103, 26)
        Me.RB_Custom.TabIndex = 6
        Me.RB_Custom.Text = "Custom"
        Me.RB_Custom.WordWrap = True
        '
        'RB_SPTCWall
        '
        Me.RB_SPTCWall.Id = "d01fdb1f-8bd7-4a23-9712-94608f510159"
        Me.RB_SPTCWall.Location = New System.Drawing.Point(5, 146)
        Me.RB_SPTCWall.Name = "RB_SPTCWall"
        Me.RB_SPTCWall.RadioGroupName = "WallTypeGroup"
        Me.RB_SPTCWall.Size = New System.Drawing.Size(103, 26)
        Me.RB_SPTCWall.TabIndex = 5
        Me.RB_SPTCWall.Text = "Soldier pile and tremied concrete"
        Me.RB_SPTCWall.WordWrap = True
        '
        'RB_DiaphragmWall
        '
        Me.RB_DiaphragmWall.Id = "58f98a93-6c7d-44b6-8c71-c501dcc2f49b"
        Me.RB_DiaphragmWall.Location = New System.Drawing.Point(5, 120)
        Me.RB_DiaphragmWall.Name = "RB_DiaphragmWall"
        Me.RB_DiaphragmWall.RadioGroupName = "WallTypeGroup"
        Me.RB_DiaphragmWall.Size = New System.Drawing.Size(103, 26)
        Me.RB_DiaphragmWall.TabIndex = 4
        Me.RB_DiaphragmWall.Text = "Diaphragm wall"
        Me.RB_DiaphragmWall.WordWrap = True
        '
        'RB_TangentPile
        '
        Me.RB_TangentPile.Id = "d51ed770-b274-4316-a645-22c43e5b1216"
        Me.RB_TangentPile.Location = New System.Drawing.Point(5, 94)
        Me.RB_TangentPile.Name = "RB_TangentPile"
        Me.RB_TangentPile.RadioGroupName = "WallTypeGroup"
        Me.RB_TangentPile.Size = New System.Drawing.Size(103, 26)
        Me.RB_TangentPile.TabIndex = 3
        Me.RB_TangentPile.Text = "Tangent Pile Wall"
        Me.RB_TangentPile.WordWrap = True
        '
        'RB_SecantPile
        '
        Me.RB_SecantPile.Id = "67f53bf2-1c93-4da0-b6f0-e4ef3843843a"
        Me.RB_SecantPile.Location = New System.Drawing.Point(5, 68)
        Me.RB_SecantPile.Name = "RB_SecantPile"
        Me.RB_SecantPile.RadioGroupName = "WallTypeGroup"
        Me.RB_SecantPile.Size = New System.Drawing.Size(103, 26)
        Me.RB_SecantPile.TabIndex = 2
        Me.RB_SecantPile.Text = "Secant pile wall"
        Me.RB_SecantPile.WordWrap = True
        '
        'RB_SheetPile
        '
        Me.RB_SheetPile.Id = "56e47bc4-786c-4868-b17a-40a462ef42bb"
        Me.RB_SheetPile.Location = New System.Drawing.Point(5, 42)
        Me.RB_SheetPile.Name = "RB_SheetPile"
        Me.RB_SheetPile.RadioGroupName = "WallTypeGroup"
        Me.RB_SheetPile.Size = New System.Drawing.Size(103, 26)
        Me.RB_SheetPile.TabIndex = 1
        Me.RB_SheetPile.Text = "Sheet pile wall"
        Me.RB_SheetPile.WordWrap = True
        '
        'RB_SoldierPile
        '
        Me.RB_SoldierPile.Id = "93af0492-0659-48fd-83fd-95e6deab8882"
        Me.RB_SoldierPile.Location = New System.Drawing.Point(5, 16)
        Me.RB_SoldierPile.Name = "RB_SoldierPile"
        Me.RB_SoldierPile.RadioGroupName = "WallTypeGroup"
        Me.RB_SoldierPile.Size = New System.Drawing.Size(103, 26)
        Me.RB_SoldierPile.TabIndex = 0
        Me.RB_SoldierPile.Text = "Soldier pile and lagging"
        Me.RB_SoldierPile.WordWrap = True
        '
        'CHK_IsChannel
        '
        Me.CHK_IsChannel.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CHK_IsChannel.Id = "71b2736f-df03-4af2-9193-f1bb47a68038"
        Me.CHK_IsChannel.Location = New System.Drawing.Point(7, 277)
        Me.CHK_IsChannel.Name = "CHK_IsChannel"
        Me.CHK_IsChannel.Size = New System.Drawing.Size(196, 20)
        Me.CHK_IsChannel.TabIndex = 50
        Me.CHK_IsChannel.Text = "Section is channel ["
        '
        'CHK_IsPipe
        '
        Me.CHK_IsPipe.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CHK_IsPipe.Id = "7a73ea74-27c2-4e93-b06b-1842d0f98c59"
        Me.CHK_IsPipe.Location = New System.Drawing.Point(7, 318)
        Me.CHK_IsPipe.Name = "CHK_IsPipe"
        Me.CHK_IsPipe.Size = New System.Drawing.Size(196, 20)
        Me.CHK_IsPipe.TabIndex = 38
        Me.CHK_IsPipe.Text = "Is Pipe"
        '
        'ImageList2
        '
        Me.ImageList2.ImageStream = CType(resources.GetObject("ImageList2.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageList2.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageList2.Images.SetKeyName(0, "WallSlabImage_new.jpg")
        Me.ImageList2.Images.SetKeyName(1, "WallConcretePileImage2.bmp")
        '
        'CNTM_Spass
        '
        Me.CNTM_Spass.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.SpassiveSWallToolStripMenuItem, Me.Spassive3XDSWallToolStripMenuItem, Me.Spassive25DSwallToolStripMenuItem, Me.Spassive20DSwallToolStripMenuItem, Me.Spassive30BfSwallToolStripMenuItem, Me.Spassive25BfSwallToolStripMenuItem, Me.Spassive20BfSwallToolStripMenuItem, Me.Spassive10BfSwallToolStripMenuItem})
        Me.CNTM_Spass.Name = "CNTM_Spass"
        Me.CNTM_Spass.Size = New System.Drawing.Size(208, 180)
        '
        'SpassiveSWallToolStripMenuItem
        '
        Me.SpassiveSWallToolStripMenuItem.Name = "SpassiveSWallToolStripMenuItem"
        Me.SpassiveSWallToolStripMenuItem.Size = New System.Drawing.Size(207, 22)
        Me.SpassiveSWallToolStripMenuItem.Tag = "-1"
        Me.SpassiveSWallToolStripMenuItem.Text = "Spassive = S wall"
        '
        'Spassive3XDSWallToolStripMenuItem
        '
        Me.Spassive3XDSWallToolStripMenuItem.Name = "Spassive3XDSWallToolStripMenuItem"
        Me.Spassive3XDSWallToolStripMenuItem.Size = New System.Drawing.Size(207, 22)
        Me.Spassive3XDSWallToolStripMenuItem.Tag = "3"
        Me.Spassive3XDSWallToolStripMenuItem.Text = "Spassive = 3.0 D<= S wall"
        '
        'Spassive25DSwallToolStripMenuItem
        '
        Me.Spassive25DSwallToolStripMenuItem.Name = "Spassive25DSwallToolStripMenuItem"
        Me.Spassive25DSwallToolStripMenuItem.Size = New System.Drawing.Size(207, 22)
        Me.Spassive25DSwallToolStripMenuItem.Tag = "2.5"
        Me.Spassive25DSwallToolStripMenuItem.Text = "Spassive = 2.5 D<= Swall"
        '
        'Spassive20DSwallToolStripMenuItem
        '
        Me.Spassive20DSwallToolStripMenuItem.Name = "Spassive20DSwallToolStripMenuItem"
        Me.Spassive20DSwallToolStripMenuItem.Size = New System.Drawing.Size(207, 22)
        Me.Spassive20DSwallToolStripMenuItem.Tag = "2.0"
        Me.Spassive20DSwallToolStripMenuItem.Text = "Spassive = 2.0 D<= Swall "
        '
        'Spassive30BfSwallToolStripMenuItem
        '
        Me.Spassive30BfSwallToolStripMenuItem.Name = "Spassive30BfSwallToolStripMenuItem"
        Me.Spassive30BfSwallToolStripMenuItem.Size = New System.Drawing.Size(207, 22)
        Me.Spassive30BfSwallToolStripMenuItem.Tag = "3"
        Me.Spassive30BfSwallToolStripMenuItem.Text = "Spassive = 3.0 Bf<=Swall"
        '
        'Spassive25BfSwallToolStripMenuItem
        '
        Me.Spassive25BfSwallToolStripMenuItem.Name = "Spassive25BfSwallToolStripMenuItem"
        Me.Spassive25BfSwallToolStripMenuItem.Size = New System.Drawing.Size(207, 22)
        Me.Spassive25BfSwallToolStripMenuItem.Tag = "2.5"
        Me.Spassive25BfSwallToolStripMenuItem.Text = "Spassive = 2.5 Bf<=Swall"
        '
        'Spassive20BfSwallToolStripMenuItem
        '
        Me.Spassive20BfSwallToolStripMenuItem.Name = "Spassive20BfSwallToolStripMenuItem"
        Me.Spassive20BfSwallToolStripMenuItem.Size = New System.Drawing.Size(207, 22)
        Me.Spassive20BfSwallToolStripMenuItem.Tag = "2.0"
        Me.Spassive20BfSwallToolStripMenuItem.Text = "Spassive = 2.0 Bf<=Swall"
        '
        'Spassive10BfSwallToolStripMenuItem
        '
        Me.Spassive10BfSwallToolStripMenuItem.Name = "Spassive10BfSwallToolStripMenuItem"
        Me.Spassive10BfSwallToolStripMenuItem.Size = New System.Drawing.Size(207, 22)
        Me.Spassive10BfSwallToolStripMenuItem.Tag = "1"
        Me.Spassive10BfSwallToolStripMenuItem.Text = "Spassive = 1.0 Bf<=Swall"
        '
        'CNTM_Sact
        '
        Me.CNTM_Sact.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.Sact_Swall, Me.Sact_10Swall, Me.Sact_15Swall, Me.Sact_20Swall, Me.Sact_25Swall, Me.Sact_30Swall, Me.Sact_Spass, Me.Sactive10BfSWallToolStripMenuItem, Me.Sactive20BfSwallToolStripMenuItem, Me.Sactive30BfSwallToolStripMenuItem})
        Me.CNTM_Sact.Name = "CNTM_Spass"
        Me.CNTM_Sact.Size = New System.Drawing.Size(207, 224)
        '
        'Sact_Swall
        '
        Me.Sact_Swall.Name = "Sact_Swall"
        Me.Sact_Swall.Size = New System.Drawing.Size(206, 22)
        Me.Sact_Swall.Tag = "-1"
        Me.Sact_Swall.Text = "Sactive = S wall"
        '
        'Sact_10Swall
        '
        Me.Sact_10Swall.Name = "Sact_10Swall"
        Me.Sact_10Swall.Size = New System.Drawing.Size(206, 22)
        Me.Sact_10Swall.Tag = "1"
        Me.Sact_10Swall.Text = "Sactive = 1.0 D<= S wall"
        '
        'Sact_15Swall
        '
        Me.Sact_15Swall.Name = "Sact_15Swall"
        Me.Sact_15Swall.Size = New System.Drawing.Size(206, 22)
        Me.Sact_15Swall.Tag = "1.5"
        Me.Sact_15Swall.Text = "Sactive = 1.5 D<= Swall"
        '
        'Sact_20Swall
        '
        Me.Sact_20Swall.Name = "Sact_20Swall"
        Me.Sact_20Swall.Size = New System.Drawing.Size(206, 22)
        Me.Sact_20Swall.Tag = "2.0"
        Me.Sact_20Swall.Text = "Sactive = 2.0 D<= Swall "
        '
        'Sact_25Swall
        '
        Me.Sact_25Swall.Name = "Sact_25Swall"
        Me.Sact_25Swall.Size = New System.Drawing.Size(206, 22)
        Me.Sact_25Swall.Tag = "2.5"
        Me.Sact_25Swall.Text = "Sactive = 2.5 D <= Swall"
        '
        'Sact_30Swall
        '
        Me.Sact_30Swall.Name = "Sact_30Swall"
        Me.Sact_30Swall.Size = New System.Drawing.Size(206, 22)
        Me.Sact_30Swall.Tag = "3"
        Me.Sact_30Swall.Text = "Sactive = 3.0 D <= Swall"
        '
        'Sact_Spass
        '
        Me.Sact_Spass.Name = "Sact_Spass"
        Me.Sact_Spass.Size = New System.Drawing.Size(206, 22)
        Me.Sact_Spass.Tag = "-2"
        Me.Sact_Spass.Text = "Sactive = Spassive"
        '
        'Sactive10BfSWallToolStripMenuItem
        '
        Me.Sactive10BfSWallToolStripMenuItem.Name = "Sactive10BfSWallToolStripMenuItem"
        Me.Sactive10BfSWallToolStripMenuItem.Size = New System.Drawing.Size(206, 22)
        Me.Sactive10BfSWallToolStripMenuItem.Tag = "1"
        Me.Sactive10BfSWallToolStripMenuItem.Text = "Sactive = 1.0 Bf<= S wall"
        '
        'Sactive20BfSwallToolStripMenuItem
        '
        Me.Sactive20BfSwallToolStripMenuItem.Name = "Sactive20BfSwallToolStripMenuItem"
        Me.Sactive20BfSwallToolStripMenuItem.Size = New System.Drawing.Size(206, 22)
        Me.Sactive20BfSwallToolStripMenuItem.Tag = "2"
        Me.Sactive20BfSwallToolStripMenuItem.Text = "Sactive = 2.0 Bf <= Swall"
        '
        'Sactive30BfSwallToolStripMenuItem
        '
        Me.Sactive30BfSwallToolStripMenuItem.Name = "Sactive30BfSwallToolStripMenuItem"
        Me.Sactive30BfSwallToolStripMenuItem.Size = New System.Drawing.Size(206, 22)
        Me.Sactive30BfSwallToolStripMenuItem.Tag = "3"
        Me.Sactive30BfSwallToolStripMenuItem.Text = "Sactive = 3.0 Bf <= Swall "
        '
        'Panel_temp
        '
        Me.Panel_temp.Controls.Add(Me.GroupBox1)
        Me.Panel_temp.Controls.Add(Me.CHK_UseReinf)
        Me.Panel_temp.Controls.Add(Me.CHK_Plain)
        Me.Panel_temp.Controls.Add(Me.CHK_IsPipe)
        Me.Panel_temp.Controls.Add(Me.CHK_IsChannel)
        Me.Panel_temp.Location = New System.Drawing.Point(880, 25)
        Me.Panel_temp.Name = "Panel_temp"
        Me.Panel_temp.Size = New System.Drawing.Size(322, 377)
        Me.Panel_temp.TabIndex = 39
        Me.Panel_temp.Visible = False
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RB_RT_Wall)
        Me.GroupBox1.Controls.Add(Me.RB_SoldierPile)
        Me.GroupBox1.Controls.Add(Me.RB_Custom)
        Me.GroupBox1.Controls.Add(Me.RB_SheetPile)
        Me.GroupBox1.Controls.Add(Me.RB_SPTCWall)
        Me.GroupBox1.Controls.Add(Me.RB_SecantPile)
        Me.GroupBox1.Controls.Add(Me.RB_DiaphragmWall)
        Me.GroupBox1.Controls.Add(Me.RB_TangentPile)
        Me.GroupBox1.Location = New System.Drawing.Point(23, 17)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(112, 155)
        Me.GroupBox1.TabIndex = 14
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "GroupBox1"
        '
        'IMGL_ShearElev
        '
        Me.IMGL_ShearElev.ImageStream = CType(resources.GetObject("IMGL_ShearElev.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.IMGL_ShearElev.TransparentColor = System.Drawing.Color.White
        Me.IMGL_ShearElev.Images.SetKeyName(0, "Diaphr_Section_shear_reinf_white_background.bmp")
        Me.IMGL_ShearElev.Images.SetKeyName(1, "Diaphr_Section_shear_reinf_not_horizontal_white_background.bmp")
        '
        'IMGL_ShearTop
        '
        Me.IMGL_ShearTop.ImageStream = CType(resources.GetObject("IMGL_ShearTop.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.IMGL_ShearTop.TransparentColor = System.Drawing.Color.White
        Me.IMGL_ShearTop.Images.SetKeyName(0, "Diaphr_Top_shear_reinf_white_background.bmp")
        Me.IMGL_ShearTop.Images.SetKeyName(1, "Pile_with_shear_reinf_white_back.bmp")
        '
        'CNTM_Swater
        '
        Me.CNTM_Swater.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.FlangeSizeToolStripMenuItem, Me.PileDiameterToolStripMenuItem, Me.WallSpacingcontinuousWallsToolStripMenuItem})
        Me.CNTM_Swater.Name = "CNTM_Swater"
        Me.CNTM_Swater.Size = New System.Drawing.Size(291, 70)
        '
        'FlangeSizeToolStripMenuItem
        '
        Me.FlangeSizeToolStripMenuItem.Name = "FlangeSizeToolStripMenuItem"
        Me.FlangeSizeToolStripMenuItem.Size = New System.Drawing.Size(290, 22)
        Me.FlangeSizeToolStripMenuItem.Text = "Swater = Flange size"
        '
        'PileDiameterToolStripMenuItem
        '
        Me.PileDiameterToolStripMenuItem.Name = "PileDiameterToolStripMenuItem"
        Me.PileDiameterToolStripMenuItem.Size = New System.Drawing.Size(290, 22)
        Me.PileDiameterToolStripMenuItem.Text = "Swater = Pile diameter d"
        '
        'WallSpacingcontinuousWallsToolStripMenuItem
        '
        Me.WallSpacingcontinuousWallsToolStripMenuItem.Name = "WallSpacingcontinuousWallsToolStripMenuItem"
        Me.WallSpacingcontinuousWallsToolStripMenuItem.Size = New System.Drawing.Size(290, 22)
        Me.WallSpacingcontinuousWallsToolStripMenuItem.Text = "Swater = Wall spacing (continuous walls)"
        '
        'BTNOk
        '
        Me.BTNOk.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.BTNOk.Location = New System.Drawing.Point(683, 473)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(75, 23)
        Me.BTNOk.TabIndex = 40
        Me.BTNOk.Text = "OK"
        Me.BTNOk.UseVisualStyleBackColor = False
        '
        'BTNCancel
        '
        Me.BTNCancel.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.BTNCancel.Location = New System.Drawing.Point(763, 473)
        Me.BTNCancel.Name = "BTNCancel"
        Me.BTNCancel.Size = New System.Drawing.Size(75, 23)
        Me.BTNCancel.TabIndex = 41
        Me.BTNCancel.Text = "Cancel"
        Me.BTNCancel.UseVisualStyleBackColor = False
        '
        'FRM_Wall
        '
        Me.AutoScaleBaseSize = New System.Drawing.Size(5, 13)
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(855, 499)
        Me.Controls.Add(Me.BTNCancel)
        Me.Controls.Add(Me.BTNOk)
        Me.Controls.Add(Me.Panel_temp)
        Me.Controls.Add(Me.TabControl2)
        Me.Controls.Add(Me.EfgGroupBox1)
        Me.Controls.Add(Me.CHK_AutoDimension)
        Me.Controls.Add(Me.GRB_Conc)
        Me.Controls.Add(Me.GRB_KeepSame)
        Me.Controls.Add(Me.GRB_Steel)
        Me.Controls.Add(Me.GroupBox10)
        Me.Controls.Add(Me.GroupBox11)
        Me.Controls.Add(Me.GroupBox12)
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.HelpButton = True
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_Wall"
        Me.ShowInTaskbar = False
        Me.Text = "Edit Wall Properties"
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.CNTM_AddRow.ResumeLayout(False)
        Me.GroupBox14.ResumeLayout(False)
        Me.GroupBox14.PerformLayout()
        Me.GroupBox9.ResumeLayout(False)
        Me.GroupBox9.PerformLayout()
        Me.GroupBox7.ResumeLayout(False)
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox12.ResumeLayout(False)
        Me.GroupBox12.PerformLayout()
        Me.GRB_Steel.ResumeLayout(False)
        Me.GRB_Steel.PerformLayout()
        Me.GRB_Conc.ResumeLayout(False)
        Me.GRB_Conc.PerformLayout()
        CType(Me.PictureBox3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox10.ResumeLayout(False)
        Me.GroupBox10.PerformLayout()
        Me.GroupBox11.ResumeLayout(False)
        Me.GRB_KeepSame.ResumeLayout(False)
        Me.GRB_KeepSame.PerformLayout()
        Me.GRB_UserBeams.ResumeLayout(False)
        CType(Me.DGR1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PBX_WallType, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PIC_Draw, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PICB_Steel_Ibeam, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox4, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GRB_Steel2.ResumeLayout(False)
        Me.GRB_Steel2.PerformLayout()
        Me.GRB_Conc2.ResumeLayout(False)
        Me.PAN_ConcreteMat.ResumeLayout(False)
        Me.PAN_ConcreteMat.PerformLayout()
        Me.PAN_RebarMAT.ResumeLayout(False)
        Me.PAN_RebarMAT.PerformLayout()
        Me.EfgGroupBox1.ResumeLayout(False)
        Me.TabControl2.ResumeLayout(False)
        Me.TabPageGen.ResumeLayout(False)
        Me.GRB_PileOffset.ResumeLayout(False)
        Me.GRB_PileOffset.PerformLayout()
        Me.Panel4.ResumeLayout(False)
        Me.EfgGroupBox5.ResumeLayout(False)
        Me.EfgGroupBox5.PerformLayout()
        Me.EfgGroupBox6.ResumeLayout(False)
        Me.EfgGroupBox4.ResumeLayout(False)
        Me.PAN_SteelBeam.ResumeLayout(False)
        Me.PAN_SteelBeam.PerformLayout()
        Me.PAN_SheetPile.ResumeLayout(False)
        Me.PAN_SheetPile.PerformLayout()
        Me.EfgGroupBox3.ResumeLayout(False)
        Me.EfgGroupBox3.PerformLayout()
        Me.EfgGroupBox2.ResumeLayout(False)
        CType(Me.GAL_SoldierPiles.Popup, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.GAL_SoldierPiles, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageSP.ResumeLayout(False)
        Me.Panel5.ResumeLayout(False)
        Me.EfgGroupBox9.ResumeLayout(False)
        Me.EfgGroupBox9.PerformLayout()
        Me.GRB_SoldierPiles.ResumeLayout(False)
        Me.GRB_SoldierPiles.PerformLayout()
        CType(Me.PICB_Steel_Channel, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PICB_Steel_Pipe, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Pan_Ibeam2.ResumeLayout(False)
        Me.Pan_Ibeam2.PerformLayout()
        Me.PAN_Ibeam1.ResumeLayout(False)
        Me.PAN_Ibeam1.PerformLayout()
        Me.GRB_SoldierPiles2.ResumeLayout(False)
        Me.GRB_SteelBeamSec.ResumeLayout(False)
        Me.GRB_SteelBeamSec.PerformLayout()
        Me.GRB_DoubleChannelOptions.ResumeLayout(False)
        Me.GRB_DoubleChannelOptions.PerformLayout()
        Me.GRB_PipeOptions.ResumeLayout(False)
        Me.Panel3.ResumeLayout(False)
        Me.PAN_PipeType0.ResumeLayout(False)
        Me.PAN_PipeType0.PerformLayout()
        Me.GroupBox15.ResumeLayout(False)
        Me.PAN_PipeThreadReduce.ResumeLayout(False)
        Me.PAN_PipeThreadReduce.PerformLayout()
        Me.GRB_UnbracedLengthOptions.ResumeLayout(False)
        Me.GRB_UnbracedLengthOptions.PerformLayout()
        Me.GRB_PipeConcreteEffective.ResumeLayout(False)
        Me.GRB_PipeConcreteEffective.PerformLayout()
        Me.PAN_SPcover.ResumeLayout(False)
        Me.PAN_SPcover.PerformLayout()
        Me.TabPageSheet.ResumeLayout(False)
        Me.GRB_SheetPiles.ResumeLayout(False)
        Me.GRB_SheetPiles.PerformLayout()
        Me.GRB_SheetPiles1.ResumeLayout(False)
        Me.GRB_SheetPiles1.PerformLayout()
        Me.TabPageConc.ResumeLayout(False)
        Me.EfgGroupBox7.ResumeLayout(False)
        Me.EfgGroupBox7.PerformLayout()
        Me.EfgGroupBox8.ResumeLayout(False)
        Me.EfgGroupBox8.PerformLayout()
        Me.Panel_ShearR.ResumeLayout(False)
        Me.Panel_ShearR.PerformLayout()
        Me.GRB_Rebar2.ResumeLayout(False)
        Me.GRB_Rebar2.PerformLayout()
        Me.PAN_ConcreteRect.ResumeLayout(False)
        Me.PAN_ConcreteRect.PerformLayout()
        Me.PAN_Tpanel.ResumeLayout(False)
        Me.PAN_Tpanel.PerformLayout()
        Me.GRB_Rebar1.ResumeLayout(False)
        Me.Panel6.ResumeLayout(False)
        Me.PAN_ShearPics.ResumeLayout(False)
        CType(Me.PIC_Shear_ViewElev, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PIC_Shear_ViewTop, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TabPageMultipleReinforcement.ResumeLayout(False)
        Me.Panel2.ResumeLayout(False)
        CType(Me.DGV_MultipleReinforcement, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.TabPage_Lag.ResumeLayout(False)
        Me.EFG_Lag_4.ResumeLayout(False)
        Me.EFG_Lag_4.PerformLayout()
        Me.EFG_Lag_3.ResumeLayout(False)
        Me.EFG_Lag_3.PerformLayout()
        Me.EFG_Lag_2.ResumeLayout(False)
        Me.EFG_Lag_2.PerformLayout()
        Me.EFG_Lag_0.ResumeLayout(False)
        Me.TabPageDraw.ResumeLayout(False)
        Me.CNTM_Spass.ResumeLayout(False)
        Me.CNTM_Sact.ResumeLayout(False)
        Me.Panel_temp.ResumeLayout(False)
        Me.GroupBox1.ResumeLayout(False)
        Me.CNTM_Swater.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub

End Class
