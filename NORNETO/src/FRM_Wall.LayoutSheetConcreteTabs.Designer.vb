Partial Class FRM_Wall
    Inherits System.Windows.Forms.Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponentPart4()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FRM_Wall))
        Me.LAB_DX60.Size = New System.Drawing.Size(23, 13)
        Me.LAB_DX60.TabIndex = 114
        Me.LAB_DX60.Text = "in"
        Me.TXT_Pipe_Tp.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Pipe_Tp.Id = "7c901370-efcd-4481-bc71-e8fa13a17adc"
        Me.TXT_Pipe_Tp.Location = New System.Drawing.Point(42, 30)
        Me.TXT_Pipe_Tp.Name = "TXT_Pipe_Tp"
        Me.TXT_Pipe_Tp.Size = New System.Drawing.Size(50, 21)
        Me.TXT_Pipe_Tp.TabIndex = 128
        Me.TXT_Pipe_Tp.Text = "0"
        Me.TXT_Pipe_Tp.TextEditorWidth = 43
        Me.Label84.Location = New System.Drawing.Point(8, 32)
        Me.Label84.Name = "Label84"
        Me.Label84.Size = New System.Drawing.Size(35, 16)
        Me.Label84.TabIndex = 126
        Me.Label84.Text = "T"
        Me.Label84.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.LAB_DX61.Location = New System.Drawing.Point(92, 34)
        Me.LAB_DX61.Name = "LAB_DX61"
        Me.LAB_DX61.Size = New System.Drawing.Size(23, 16)
        Me.LAB_DX61.TabIndex = 127
        Me.LAB_DX61.Text = "in"
        Me.TXT_Pipe_OD.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Pipe_OD.Id = "54caf804-153d-48f0-8be0-a948938aa4f0"
        Me.TXT_Pipe_OD.Location = New System.Drawing.Point(42, 3)
        Me.TXT_Pipe_OD.Name = "TXT_Pipe_OD"
        Me.TXT_Pipe_OD.Size = New System.Drawing.Size(50, 21)
        Me.TXT_Pipe_OD.TabIndex = 115
        Me.TXT_Pipe_OD.Text = "0"
        Me.TXT_Pipe_OD.TextEditorWidth = 43
        Me.Label81.Location = New System.Drawing.Point(8, 7)
        Me.Label81.Name = "Label81"
        Me.Label81.Size = New System.Drawing.Size(35, 13)
        Me.Label81.TabIndex = 113
        Me.Label81.Text = "O.D."
        Me.Label81.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.LAB_Pipe.Location = New System.Drawing.Point(92, 17)
        Me.LAB_Pipe.Name = "LAB_Pipe"
        Me.LAB_Pipe.Size = New System.Drawing.Size(111, 51)
        Me.LAB_Pipe.TabIndex = 44
        Me.LAB_Pipe.Text = "Enter Pipes example" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "for mm: PM300x10" & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "for inch: PP24x1  "
        Me.LAB_Pipe.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.LAB_Pipe.Visible = False
        Me.CHK_FillConc.Id = "edfd1fa1-f606-42c5-b61c-dfcbda28de95"
        Me.CHK_FillConc.Location = New System.Drawing.Point(8, 13)
        Me.CHK_FillConc.Name = "CHK_FillConc"
        Me.CHK_FillConc.Size = New System.Drawing.Size(152, 21)
        Me.CHK_FillConc.TabIndex = 39
        Me.CHK_FillConc.Text = "Fill concrete"
        Me.CHK_FillConc.WordWrap = True
        Me.GroupBox15.Controls.Add(Me.PAN_PipeThreadReduce)
        Me.GroupBox15.Controls.Add(Me.CHK_ThreadPipeRed)
        Me.GroupBox15.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GroupBox15.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GroupBox15.Location = New System.Drawing.Point(3, 68)
        Me.GroupBox15.Name = "GroupBox15"
        Me.GroupBox15.Size = New System.Drawing.Size(689, 40)
        Me.GroupBox15.TabIndex = 1
        Me.GroupBox15.TabStop = False
        Me.GroupBox15.Text = "Threaded steel pipe reduction"
        Me.PAN_PipeThreadReduce.Controls.Add(Me.Label36)
        Me.PAN_PipeThreadReduce.Controls.Add(Me.Label38)
        Me.PAN_PipeThreadReduce.Controls.Add(Me.TXT_ThreadReduce)
        Me.PAN_PipeThreadReduce.Location = New System.Drawing.Point(367, 8)
        Me.PAN_PipeThreadReduce.Name = "PAN_PipeThreadReduce"
        Me.PAN_PipeThreadReduce.Size = New System.Drawing.Size(320, 31)
        Me.PAN_PipeThreadReduce.TabIndex = 29
        Me.PAN_PipeThreadReduce.Visible = False
        Me.Label36.Location = New System.Drawing.Point(23, 4)
        Me.Label36.Name = "Label36"
        Me.Label36.Size = New System.Drawing.Size(209, 26)
        Me.Label36.TabIndex = 11
        Me.Label36.Text = "Available Thread Strength"
        Me.Label36.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.TXT_ThreadReduce.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_ThreadReduce.Id = "6c7f37d0-1d5e-4550-a4e1-9bff6f8621a8"
        Me.TXT_ThreadReduce.Location = New System.Drawing.Point(237, 7)
        Me.TXT_ThreadReduce.Name = "TXT_ThreadReduce"
        Me.TXT_ThreadReduce.Size = New System.Drawing.Size(53, 21)
        Me.TXT_ThreadReduce.TabIndex = 12
        Me.TXT_ThreadReduce.TextEditorWidth = 47
        Me.GRB_UnbracedLengthOptions.Controls.Add(Me.Label103)
        Me.GRB_UnbracedLengthOptions.Controls.Add(Me.LAB_L8)
        Me.GRB_UnbracedLengthOptions.Controls.Add(Me.TXT_Lb)
        Me.GRB_UnbracedLengthOptions.Controls.Add(Me.Label55)
        Me.GRB_UnbracedLengthOptions.Controls.Add(Me.TXT_LxUnbrace1)
        Me.GRB_UnbracedLengthOptions.Controls.Add(Me.Label57)
        Me.GRB_UnbracedLengthOptions.Location = New System.Drawing.Point(375, 10)
        Me.GRB_UnbracedLengthOptions.Name = "GRB_UnbracedLengthOptions"
        Me.GRB_UnbracedLengthOptions.Size = New System.Drawing.Size(323, 82)
        Me.GRB_UnbracedLengthOptions.TabIndex = 117
        Me.GRB_UnbracedLengthOptions.TabStop = False
        Me.GRB_UnbracedLengthOptions.Text = "Unbraced length options (lateral and main axis)"
        Me.TXT_Lb.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Lb.Id = "4d20cab1-4e4f-4959-89b4-71131f63c7ba"
        Me.TXT_Lb.Location = New System.Drawing.Point(158, 20)
        Me.TXT_Lb.Name = "TXT_Lb"
        Me.TXT_Lb.Size = New System.Drawing.Size(55, 21)
        Me.TXT_Lb.TabIndex = 11
        Me.TXT_Lb.Text = "0"
        Me.TXT_Lb.TextEditorWidth = 48
        Me.Label55.Location = New System.Drawing.Point(17, 47)
        Me.Label55.Name = "Label55"
        Me.Label55.Size = New System.Drawing.Size(140, 26)
        Me.Label55.TabIndex = 45
        Me.Label55.Text = "Unsupported Length Lx factor below excavation "
        Me.Label55.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.TXT_LxUnbrace1.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_LxUnbrace1.Id = "d5aa5c6e-b624-4363-9bb0-2a3e2d64769b"
        Me.TXT_LxUnbrace1.Location = New System.Drawing.Point(158, 51)
        Me.TXT_LxUnbrace1.Name = "TXT_LxUnbrace1"
        Me.TXT_LxUnbrace1.Size = New System.Drawing.Size(55, 21)
        Me.TXT_LxUnbrace1.TabIndex = 46
        Me.TXT_LxUnbrace1.Text = "0"
        Me.TXT_LxUnbrace1.TextEditorWidth = 48
        Me.Label57.AutoSize = True
        Me.Label57.Location = New System.Drawing.Point(217, 54)
        Me.Label57.Name = "Label57"
        Me.Label57.Size = New System.Drawing.Size(45, 13)
        Me.Label57.TabIndex = 47
        Me.Label57.Text = "x pile W"
        Me.GRB_PipeConcreteEffective.Controls.Add(Me.CHK_UseCover)
        Me.GRB_PipeConcreteEffective.Controls.Add(Me.Label2)
        Me.GRB_PipeConcreteEffective.Controls.Add(Me.TXT_ConcIeffect)
        Me.GRB_PipeConcreteEffective.Controls.Add(Me.Label47)
        Me.GRB_PipeConcreteEffective.Controls.Add(Me.PAN_SPcover)
        Me.GRB_PipeConcreteEffective.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.GRB_PipeConcreteEffective.Location = New System.Drawing.Point(3, 206)
        Me.GRB_PipeConcreteEffective.Name = "GRB_PipeConcreteEffective"
        Me.GRB_PipeConcreteEffective.Size = New System.Drawing.Size(695, 51)
        Me.GRB_PipeConcreteEffective.TabIndex = 2
        Me.GRB_PipeConcreteEffective.TabStop = False
        Me.GRB_PipeConcreteEffective.Text = "Concrete effectiveness (for stifness calculations)"
        Me.GRB_PipeConcreteEffective.Visible = False
        Me.CHK_UseCover.Id = "b27ec46a-528c-413c-86e6-1ba4852ac31d"
        Me.CHK_UseCover.Location = New System.Drawing.Point(7, 12)
        Me.CHK_UseCover.Name = "CHK_UseCover"
        Me.CHK_UseCover.Size = New System.Drawing.Size(273, 33)
        Me.CHK_UseCover.TabIndex = 49
        Me.CHK_UseCover.Text = "Include cover for stiffness calculation (not recommended)"
        Me.CHK_UseCover.Visible = False
        Me.CHK_UseCover.WordWrap = True
        Me.Label2.Location = New System.Drawing.Point(392, 18)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(215, 26)
        Me.Label2.TabIndex = 41
        Me.Label2.Text = "Effectiveness of Concrete for Stiffness Calculations (see theory manual)"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.TXT_ConcIeffect.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_ConcIeffect.Id = "f23feed7-d3e0-4fe7-8db7-ae6ee951f17e"
        Me.TXT_ConcIeffect.Location = New System.Drawing.Point(608, 21)
        Me.TXT_ConcIeffect.Name = "TXT_ConcIeffect"
        Me.TXT_ConcIeffect.Size = New System.Drawing.Size(54, 21)
        Me.TXT_ConcIeffect.TabIndex = 42
        Me.TXT_ConcIeffect.Text = "0"
        Me.TXT_ConcIeffect.TextEditorWidth = 48
        Me.Label47.AutoSize = True
        Me.Label47.Location = New System.Drawing.Point(665, 29)
        Me.Label47.Name = "Label47"
        Me.Label47.Size = New System.Drawing.Size(15, 13)
        Me.Label47.TabIndex = 43
        Me.Label47.Text = "%"
        Me.PAN_SPcover.Controls.Add(Me.LAB_DX55)
        Me.PAN_SPcover.Controls.Add(Me.Label86)
        Me.PAN_SPcover.Controls.Add(Me.TXT_SPcover)
        Me.PAN_SPcover.Location = New System.Drawing.Point(283, 12)
        Me.PAN_SPcover.Name = "PAN_SPcover"
        Me.PAN_SPcover.Size = New System.Drawing.Size(104, 34)
        Me.PAN_SPcover.TabIndex = 116
        Me.PAN_SPcover.Visible = False
        Me.LAB_DX55.Location = New System.Drawing.Point(72, 11)
        Me.LAB_DX55.Name = "LAB_DX55"
        Me.LAB_DX55.Size = New System.Drawing.Size(25, 16)
        Me.LAB_DX55.TabIndex = 116
        Me.LAB_DX55.Text = "in"
        Me.Label86.Location = New System.Drawing.Point(3, 11)
        Me.Label86.Name = "Label86"
        Me.Label86.Size = New System.Drawing.Size(15, 16)
        Me.Label86.TabIndex = 115
        Me.Label86.Text = "c"
        Me.Label86.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.TXT_SPcover.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_SPcover.Enabled = False
        Me.TXT_SPcover.Id = "518d030d-6d93-459b-b725-41ded103bdb1"
        Me.TXT_SPcover.Location = New System.Drawing.Point(20, 9)
        Me.TXT_SPcover.Name = "TXT_SPcover"
        Me.TXT_SPcover.Size = New System.Drawing.Size(48, 21)
        Me.TXT_SPcover.TabIndex = 114
        Me.TXT_SPcover.Text = "0"
        Me.TXT_SPcover.TextEditorWidth = 43
        Me.TabPageSheet.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.TabPageSheet.Controls.Add(Me.GRB_SheetPiles)
        Me.TabPageSheet.Controls.Add(Me.GRB_SheetPiles1)
        Me.TabPageSheet.Location = New System.Drawing.Point(4, 22)
        Me.TabPageSheet.Name = "TabPageSheet"
        Me.TabPageSheet.Size = New System.Drawing.Size(707, 440)
        Me.TabPageSheet.TabIndex = 2
        Me.TabPageSheet.Text = "C. Sheet Piles"
        Me.TabPageSheet.UseVisualStyleBackColor = True
        Me.GRB_SheetPiles.Controls.Add(Me.Label65)
        Me.GRB_SheetPiles.Controls.Add(Me.TXT_LxUnbrace2)
        Me.GRB_SheetPiles.Controls.Add(Me.Label67)
        Me.GRB_SheetPiles.Controls.Add(Me.TXT_AlphaSheet)
        Me.GRB_SheetPiles.Controls.Add(Me.Label51)
        Me.GRB_SheetPiles.Controls.Add(Me.Label53)
        Me.GRB_SheetPiles.Controls.Add(Me.TXT_SheetInfo)
        Me.GRB_SheetPiles.Controls.Add(Me.Button1)
        Me.GRB_SheetPiles.Controls.Add(Me.TXT_TwSheet)
        Me.GRB_SheetPiles.Controls.Add(Me.PictureBox2)
        Me.GRB_SheetPiles.Controls.Add(Me.TXT_TfSheet)
        Me.GRB_SheetPiles.Controls.Add(Me.TXT_Asheet)
        Me.GRB_SheetPiles.Controls.Add(Me.TXT_SxxSheet)
        Me.GRB_SheetPiles.Controls.Add(Me.TXT_IxxSheet)
        Me.GRB_SheetPiles.Controls.Add(Me.TXT_bSheet)
        Me.GRB_SheetPiles.Controls.Add(Me.LAB_D12)
        Me.GRB_SheetPiles.Controls.Add(Me.TXT_hSheet)
        Me.GRB_SheetPiles.Controls.Add(Me.Label54)
        Me.GRB_SheetPiles.Controls.Add(Me.Label56)
        Me.GRB_SheetPiles.Controls.Add(Me.LAB_SXL1)
        Me.GRB_SheetPiles.Controls.Add(Me.Label4)
        Me.GRB_SheetPiles.Controls.Add(Me.Label42)
        Me.GRB_SheetPiles.Controls.Add(Me.LAB_AL1)
        Me.GRB_SheetPiles.Controls.Add(Me.Label48)
        Me.GRB_SheetPiles.Controls.Add(Me.LAB_D11)
        Me.GRB_SheetPiles.Controls.Add(Me.LAB_D10)
        Me.GRB_SheetPiles.Controls.Add(Me.LAB_D9)
        Me.GRB_SheetPiles.Controls.Add(Me.Label40)
        Me.GRB_SheetPiles.Controls.Add(Me.LAB_IL1)
        Me.GRB_SheetPiles.Controls.Add(Me.Label52)
        Me.GRB_SheetPiles.Dock = System.Windows.Forms.DockStyle.Fill
        Me.GRB_SheetPiles.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_SheetPiles.Location = New System.Drawing.Point(0, 50)
        Me.GRB_SheetPiles.Name = "GRB_SheetPiles"
        Me.GRB_SheetPiles.Size = New System.Drawing.Size(707, 390)
        Me.GRB_SheetPiles.TabIndex = 1
        Me.GRB_SheetPiles.TabStop = False
        Me.GRB_SheetPiles.Text = "2. Sheet pile properties"
        Me.Label65.AutoSize = True
        Me.Label65.Location = New System.Drawing.Point(212, 124)
        Me.Label65.Name = "Label65"
        Me.Label65.Size = New System.Drawing.Size(64, 13)
        Me.Label65.TabIndex = 129
        Me.Label65.Text = "x wall Width"
        Me.TXT_LxUnbrace2.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_LxUnbrace2.Id = "8b0a3dc8-2f6d-424b-bedf-0ccba1eb972c"
        Me.TXT_LxUnbrace2.Location = New System.Drawing.Point(153, 121)
        Me.TXT_LxUnbrace2.Name = "TXT_LxUnbrace2"
        Me.TXT_LxUnbrace2.Size = New System.Drawing.Size(55, 21)
        Me.TXT_LxUnbrace2.TabIndex = 128
        Me.TXT_LxUnbrace2.Text = "0"
        Me.TXT_LxUnbrace2.TextEditorWidth = 48
        Me.Label67.Location = New System.Drawing.Point(12, 117)
        Me.Label67.Name = "Label67"
        Me.Label67.Size = New System.Drawing.Size(140, 26)
        Me.Label67.TabIndex = 127
        Me.Label67.Text = "Unsupported Length Lx factor below excavation "
        Me.Label67.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.TXT_AlphaSheet.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_AlphaSheet.Id = "f3543bcb-dc65-40df-855e-6978af6ab3bf"
        Me.TXT_AlphaSheet.Location = New System.Drawing.Point(153, 88)
        Me.TXT_AlphaSheet.Name = "TXT_AlphaSheet"
        Me.TXT_AlphaSheet.Size = New System.Drawing.Size(50, 21)
        Me.TXT_AlphaSheet.TabIndex = 126
        Me.TXT_AlphaSheet.Text = "0"
        Me.TXT_AlphaSheet.TextEditorWidth = 43
        Me.Label51.Location = New System.Drawing.Point(203, 92)
        Me.Label51.Name = "Label51"
        Me.Label51.Size = New System.Drawing.Size(59, 17)
        Me.Label51.TabIndex = 125
        Me.Label51.Text = "degrees"
        Me.Label53.Font = New System.Drawing.Font("Symbol", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(2, Byte))
        Me.Label53.Location = New System.Drawing.Point(138, 92)
        Me.Label53.Name = "Label53"
        Me.Label53.Size = New System.Drawing.Size(17, 16)
        Me.Label53.TabIndex = 124
        Me.Label53.Text = "a"
        Me.Label53.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Button1.Id = "37f04326-bb01-4512-938b-b15b545f28f0"
        Me.Button1.Location = New System.Drawing.Point(7, 158)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(125, 23)
        Me.Button1.TabIndex = 123
        Me.Button1.Text = "Recalculate Properties"
        Me.TXT_TwSheet.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_TwSheet.Id = "2052fcd5-b864-471d-8398-6dc9eaf8a293"
        Me.TXT_TwSheet.Location = New System.Drawing.Point(153, 64)
        Me.TXT_TwSheet.Name = "TXT_TwSheet"
        Me.TXT_TwSheet.Size = New System.Drawing.Size(50, 21)
        Me.TXT_TwSheet.TabIndex = 122
        Me.TXT_TwSheet.Text = "0"
        Me.TXT_TwSheet.TextEditorWidth = 43
        Me.TXT_TfSheet.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_TfSheet.Id = "84f43187-9da2-4f35-a384-64bd33542db1"
        Me.TXT_TfSheet.Location = New System.Drawing.Point(153, 40)
        Me.TXT_TfSheet.Name = "TXT_TfSheet"
        Me.TXT_TfSheet.Size = New System.Drawing.Size(50, 21)
        Me.TXT_TfSheet.TabIndex = 121
        Me.TXT_TfSheet.Text = "0"
        Me.TXT_TfSheet.TextEditorWidth = 43
        Me.TXT_Asheet.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Asheet.Id = "06a24470-666e-437b-bb21-b582041462d7"
        Me.TXT_Asheet.Location = New System.Drawing.Point(153, 16)
        Me.TXT_Asheet.Name = "TXT_Asheet"
        Me.TXT_Asheet.Size = New System.Drawing.Size(50, 21)
        Me.TXT_Asheet.TabIndex = 120
        Me.TXT_Asheet.Text = "0"
        Me.TXT_Asheet.TextEditorWidth = 43
        Me.TXT_SxxSheet.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_SxxSheet.Id = "c9f7cb54-c14c-4684-a79b-bd3c45f27866"
        Me.TXT_SxxSheet.Location = New System.Drawing.Point(37, 88)
        Me.TXT_SxxSheet.Name = "TXT_SxxSheet"
        Me.TXT_SxxSheet.Size = New System.Drawing.Size(48, 21)
        Me.TXT_SxxSheet.TabIndex = 119
        Me.TXT_SxxSheet.Text = "0"
        Me.TXT_SxxSheet.TextEditorWidth = 43
        Me.TXT_IxxSheet.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_IxxSheet.Id = "82f788be-f368-4b65-8a0e-b2a5537e39d2"
        Me.TXT_IxxSheet.Location = New System.Drawing.Point(37, 64)
        Me.TXT_IxxSheet.Name = "TXT_IxxSheet"
        Me.TXT_IxxSheet.Size = New System.Drawing.Size(48, 21)
        Me.TXT_IxxSheet.TabIndex = 118
        Me.TXT_IxxSheet.Text = "0"
        Me.TXT_IxxSheet.TextEditorWidth = 43
        Me.TXT_bSheet.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_bSheet.Id = "8d0728c3-f12f-4146-906c-a23ecd16fed8"
        Me.TXT_bSheet.Location = New System.Drawing.Point(37, 40)
        Me.TXT_bSheet.Name = "TXT_bSheet"
        Me.TXT_bSheet.Size = New System.Drawing.Size(48, 21)
        Me.TXT_bSheet.TabIndex = 117
        Me.TXT_bSheet.Text = "0"
        Me.TXT_bSheet.TextEditorWidth = 43
        Me.TXT_hSheet.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_hSheet.Id = "3a3c9fbc-fad4-4be3-9874-ef62d5409ec1"
        Me.TXT_hSheet.Location = New System.Drawing.Point(37, 16)
        Me.TXT_hSheet.Name = "TXT_hSheet"
        Me.TXT_hSheet.Size = New System.Drawing.Size(48, 21)
        Me.TXT_hSheet.TabIndex = 116
        Me.TXT_hSheet.Text = "0"
        Me.TXT_hSheet.TextEditorWidth = 43
        Me.GRB_SheetPiles1.Controls.Add(Me.CBX_SheetPile)
        Me.GRB_SheetPiles1.Controls.Add(Me.Label43)
        Me.GRB_SheetPiles1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GRB_SheetPiles1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_SheetPiles1.Location = New System.Drawing.Point(0, 0)
        Me.GRB_SheetPiles1.Name = "GRB_SheetPiles1"
        Me.GRB_SheetPiles1.Size = New System.Drawing.Size(707, 50)
        Me.GRB_SheetPiles1.TabIndex = 0
        Me.GRB_SheetPiles1.TabStop = False
        Me.GRB_SheetPiles1.Text = "1. Section Designation (from database)"
        Me.CBX_SheetPile.BackColor = System.Drawing.SystemColors.Window
        Me.CBX_SheetPile.DrawMode = System.Windows.Forms.DrawMode.Normal
        Me.CBX_SheetPile.DropDownHeight = 120
        Me.CBX_SheetPile.DroppedDown = False
        Me.CBX_SheetPile.Editable = False
        Me.CBX_SheetPile.FormatInfo = Nothing
        Me.CBX_SheetPile.FormatString = ""
        Me.CBX_SheetPile.FormattingEnabled = False
        Me.CBX_SheetPile.Id = "525dce70-e533-42d1-b3f0-c6bc43aeb9e5"
        Me.CBX_SheetPile.Location = New System.Drawing.Point(67, 20)
        Me.CBX_SheetPile.Name = "CBX_SheetPile"
        Me.CBX_SheetPile.Size = New System.Drawing.Size(131, 21)
        Me.CBX_SheetPile.Sorted = False
        Me.CBX_SheetPile.TabIndex = 1
        Me.CBX_SheetPile.TextEditorWidth = 113
        Me.Label43.Id = "eabdd521-19f1-417f-967f-c1d0b68852d0"
        Me.Label43.Location = New System.Drawing.Point(10, 24)
        Me.Label43.Name = "Label43"
        Me.Label43.Size = New System.Drawing.Size(53, 20)
        Me.Label43.TabIndex = 0
        Me.Label43.Text = "Section"
        Me.TabPageConc.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.TabPageConc.Controls.Add(Me.EfgGroupBox7)
        Me.TabPageConc.Controls.Add(Me.EfgGroupBox8)
        Me.TabPageConc.Controls.Add(Me.GRB_Rebar2)
        Me.TabPageConc.Controls.Add(Me.GRB_Rebar1)
        Me.TabPageConc.Controls.Add(Me.Panel6)
        Me.TabPageConc.Location = New System.Drawing.Point(4, 22)
        Me.TabPageConc.Name = "TabPageConc"
        Me.TabPageConc.Size = New System.Drawing.Size(707, 440)
        Me.TabPageConc.TabIndex = 3
        Me.TabPageConc.Text = "D. Concrete-Rebar"
        Me.EfgGroupBox7.Controls.Add(Me.TXT_Cbot)
        Me.EfgGroupBox7.Controls.Add(Me.TXT_Ctop)
        Me.EfgGroupBox7.Controls.Add(Me.TXT_AsBot)
        Me.EfgGroupBox7.Controls.Add(Me.TXT_AsTop)
        Me.EfgGroupBox7.Controls.Add(Me.CBX_Rbot)
        Me.EfgGroupBox7.Controls.Add(Me.CBX_Rtop)
        Me.EfgGroupBox7.Controls.Add(Me.TXT_NRbot)
        Me.EfgGroupBox7.Controls.Add(Me.TXT_NRtop)
        Me.EfgGroupBox7.Controls.Add(Me.Label64)
        Me.EfgGroupBox7.Controls.Add(Me.Label61)
        Me.EfgGroupBox7.Controls.Add(Me.Label63)
        Me.EfgGroupBox7.Controls.Add(Me.Label79)
        Me.EfgGroupBox7.Controls.Add(Me.Label60)
        Me.EfgGroupBox7.Controls.Add(Me.Label46)
        Me.EfgGroupBox7.Controls.Add(Me.Label58)
        Me.EfgGroupBox7.Controls.Add(Me.Label49)
        Me.EfgGroupBox7.Controls.Add(Me.LAB_A3)
        Me.EfgGroupBox7.Controls.Add(Me.Label80)
        Me.EfgGroupBox7.Controls.Add(Me.LAB_A4)
        Me.EfgGroupBox7.Controls.Add(Me.LAB_D17)
        Me.EfgGroupBox7.Controls.Add(Me.LAB_D18)
        Me.EfgGroupBox7.Controls.Add(Me.Label62)
        Me.EfgGroupBox7.Dock = System.Windows.Forms.DockStyle.Top
        Me.EfgGroupBox7.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.EfgGroupBox7.Location = New System.Drawing.Point(0, 192)
        Me.EfgGroupBox7.Name = "EfgGroupBox7"
        Me.EfgGroupBox7.Size = New System.Drawing.Size(508, 107)
        Me.EfgGroupBox7.TabIndex = 36
        Me.EfgGroupBox7.TabStop = False
        Me.EfgGroupBox7.Text = "3. Longitudinal Reinforcement (Tension - Compression)"
        Me.TXT_Cbot.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Cbot.Id = "93869e1e-aa79-476d-aefa-81cb61baed98"
        Me.TXT_Cbot.Location = New System.Drawing.Point(378, 78)
        Me.TXT_Cbot.Name = "TXT_Cbot"
        Me.TXT_Cbot.Size = New System.Drawing.Size(49, 21)
        Me.TXT_Cbot.TabIndex = 72
        Me.TXT_Cbot.Text = "3"
        Me.TXT_Cbot.TextEditorWidth = 42
        Me.TXT_Ctop.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Ctop.Id = "cf90924e-f7ec-4318-b2a3-aea6eb7dd1e3"
        Me.TXT_Ctop.Location = New System.Drawing.Point(378, 33)
        Me.TXT_Ctop.Name = "TXT_Ctop"
        Me.TXT_Ctop.Size = New System.Drawing.Size(49, 21)
        Me.TXT_Ctop.TabIndex = 71
        Me.TXT_Ctop.Text = "3"
        Me.TXT_Ctop.TextEditorWidth = 42
        Me.TXT_AsBot.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_AsBot.Id = "91947861-add3-4171-9e2f-2f6bcdc7c2b0"
        Me.TXT_AsBot.Location = New System.Drawing.Point(285, 78)
        Me.TXT_AsBot.Name = "TXT_AsBot"
        Me.TXT_AsBot.Size = New System.Drawing.Size(48, 21)
        Me.TXT_AsBot.TabIndex = 70
        Me.TXT_AsBot.Text = "0"
        Me.TXT_AsBot.TextEditorWidth = 42
        Me.TXT_AsTop.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_AsTop.Id = "f859d13f-16b7-4934-bf2e-7621fdb3ba56"
        Me.TXT_AsTop.Location = New System.Drawing.Point(283, 33)
        Me.TXT_AsTop.Name = "TXT_AsTop"
        Me.TXT_AsTop.Size = New System.Drawing.Size(49, 21)
        Me.TXT_AsTop.TabIndex = 69
        Me.TXT_AsTop.Text = "0"
        Me.TXT_AsTop.TextEditorWidth = 42
        Me.TXT_NRbot.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_NRbot.Id = "eb5c479a-8209-4e9d-b6f8-588cae92960a"
        Me.TXT_NRbot.Location = New System.Drawing.Point(32, 78)
        Me.TXT_NRbot.Name = "TXT_NRbot"
        Me.TXT_NRbot.Size = New System.Drawing.Size(48, 21)
        Me.TXT_NRbot.TabIndex = 66
        Me.TXT_NRbot.Text = "0"
        Me.TXT_NRbot.TextEditorWidth = 42
        Me.TXT_NRtop.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_NRtop.Id = "a4dd001f-9a1a-4208-9ec0-9f9e7e51d922"
        Me.TXT_NRtop.Location = New System.Drawing.Point(32, 33)
        Me.TXT_NRtop.Name = "TXT_NRtop"
        Me.TXT_NRtop.Size = New System.Drawing.Size(48, 21)
        Me.TXT_NRtop.TabIndex = 65
        Me.TXT_NRtop.Text = "0"
        Me.TXT_NRtop.TextEditorWidth = 42
        Me.EfgGroupBox8.Controls.Add(Me.Panel_ShearR)
        Me.EfgGroupBox8.Controls.Add(Me.CHK_TreatAsSlab)
        Me.EfgGroupBox8.Controls.Add(Me.CHK_IsSpiral)
        Me.EfgGroupBox8.Controls.Add(Me.Label35)
        Me.EfgGroupBox8.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.EfgGroupBox8.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.EfgGroupBox8.Location = New System.Drawing.Point(0, 318)
        Me.EfgGroupBox8.Name = "EfgGroupBox8"
        Me.EfgGroupBox8.Size = New System.Drawing.Size(508, 122)
        Me.EfgGroupBox8.TabIndex = 37
        Me.EfgGroupBox8.TabStop = False
        Me.EfgGroupBox8.Text = "4. Shear Reinforcement"
        Me.Panel_ShearR.Controls.Add(Me.CBX_Rv)
        Me.Panel_ShearR.Controls.Add(Me.Label20)
        Me.Panel_ShearR.Controls.Add(Me.Label18)
        Me.Panel_ShearR.Controls.Add(Me.Label8)
        Me.Panel_ShearR.Controls.Add(Me.TXT_RV_sH)
        Me.Panel_ShearR.Controls.Add(Me.LAB_D23)
        Me.Panel_ShearR.Controls.Add(Me.TXT_RV_sV)
        Me.Panel_ShearR.Controls.Add(Me.LAB_A6)
        Me.Panel_ShearR.Controls.Add(Me.TXT_RV_As)
        Me.Panel_ShearR.Controls.Add(Me.Label26)
        Me.Panel_ShearR.Controls.Add(Me.LAB_D22)
        Me.Panel_ShearR.Location = New System.Drawing.Point(3, 16)
        Me.Panel_ShearR.Name = "Panel_ShearR"
        Me.Panel_ShearR.Size = New System.Drawing.Size(477, 35)
        Me.Panel_ShearR.TabIndex = 88
        Me.CBX_Rv.BackColor = System.Drawing.SystemColors.Window
        Me.CBX_Rv.DrawMode = System.Windows.Forms.DrawMode.Normal
        Me.CBX_Rv.DroppedDown = False
        Me.CBX_Rv.FormatInfo = Nothing
        Me.CBX_Rv.FormatString = ""
        Me.CBX_Rv.FormattingEnabled = False
        Me.CBX_Rv.Id = "4c051f0f-74a8-44e2-9595-5a01fd3368b5"
        Me.CBX_Rv.Location = New System.Drawing.Point(63, 8)
        Me.CBX_Rv.Name = "CBX_Rv"
        Me.CBX_Rv.Size = New System.Drawing.Size(52, 21)
        Me.CBX_Rv.Sorted = False
        Me.CBX_Rv.TabIndex = 82
        Me.CBX_Rv.TextEditorWidth = 32
        Me.TXT_RV_sH.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_RV_sH.Id = "111a7597-540d-4764-a817-dcad98db10bd"
        Me.TXT_RV_sH.Location = New System.Drawing.Point(387, 8)
        Me.TXT_RV_sH.Name = "TXT_RV_sH"
        Me.TXT_RV_sH.ScreenTip.Caption = "Horizontal Spacing"
        Me.TXT_RV_sH.ScreenTip.Text = "Horizontal shear reinforcement spacing for diaphragm walls."
        Me.TXT_RV_sH.Size = New System.Drawing.Size(40, 21)
        Me.TXT_RV_sH.TabIndex = 85
        Me.TXT_RV_sH.Text = "12"
        Me.TXT_RV_sH.TextEditorWidth = 34
        Me.TXT_RV_sV.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_RV_sV.Id = "631507a8-ab89-45bb-a99a-6fa2535b0c4f"
        Me.TXT_RV_sV.Location = New System.Drawing.Point(285, 8)
        Me.TXT_RV_sV.Name = "TXT_RV_sV"
        Me.TXT_RV_sV.ScreenTip.Caption = "Vertical Spacing"
        Me.TXT_RV_sV.ScreenTip.Text = "Vertical Shear Reinforcement Spacing"
        Me.TXT_RV_sV.Size = New System.Drawing.Size(48, 21)
        Me.TXT_RV_sV.TabIndex = 84
        Me.TXT_RV_sV.Text = "6"
        Me.TXT_RV_sV.TextEditorWidth = 42
        Me.TXT_RV_As.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_RV_As.Id = "5ce8afea-67c3-4704-a614-96c3a40277fd"
        Me.TXT_RV_As.Location = New System.Drawing.Point(150, 8)
        Me.TXT_RV_As.Name = "TXT_RV_As"
        Me.TXT_RV_As.Size = New System.Drawing.Size(48, 21)
        Me.TXT_RV_As.TabIndex = 83
        Me.TXT_RV_As.Text = "0"
        Me.TXT_RV_As.TextEditorWidth = 42
        Me.CHK_TreatAsSlab.Id = "b39abb4e-d02f-429a-982d-2430862b76c7"
        Me.CHK_TreatAsSlab.Location = New System.Drawing.Point(18, 70)
        Me.CHK_TreatAsSlab.Name = "CHK_TreatAsSlab"
        Me.CHK_TreatAsSlab.Size = New System.Drawing.Size(414, 20)
        Me.CHK_TreatAsSlab.TabIndex = 87
        Me.CHK_TreatAsSlab.Text = "Treat wall as slab for shear capacity calculations (diaphragm walls only)"
        Me.CHK_IsSpiral.Id = "7ddb18cf-7b4f-46d9-83f4-6f80bf2054b8"
        Me.CHK_IsSpiral.Location = New System.Drawing.Point(18, 54)
        Me.CHK_IsSpiral.Name = "CHK_IsSpiral"
        Me.CHK_IsSpiral.Size = New System.Drawing.Size(199, 14)
        Me.CHK_IsSpiral.TabIndex = 86
        Me.CHK_IsSpiral.Text = "Shear reinforcement is spiral"
        Me.GRB_Rebar2.Controls.Add(Me.PAN_ConcreteRect)
        Me.GRB_Rebar2.Controls.Add(Me.TXT_Ixx)
        Me.GRB_Rebar2.Controls.Add(Me.TXT_Afix)
        Me.GRB_Rebar2.Controls.Add(Me.TXT_D)
        Me.GRB_Rebar2.Controls.Add(Me.Label76)
        Me.GRB_Rebar2.Controls.Add(Me.Label71)
        Me.GRB_Rebar2.Controls.Add(Me.LAB_D13)
        Me.GRB_Rebar2.Controls.Add(Me.Label72)
        Me.GRB_Rebar2.Controls.Add(Me.Label74)
        Me.GRB_Rebar2.Controls.Add(Me.LAB_A2)
        Me.GRB_Rebar2.Dock = System.Windows.Forms.DockStyle.Top
        Me.GRB_Rebar2.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Rebar2.Location = New System.Drawing.Point(0, 116)
        Me.GRB_Rebar2.Name = "GRB_Rebar2"
        Me.GRB_Rebar2.Size = New System.Drawing.Size(508, 76)
        Me.GRB_Rebar2.TabIndex = 35
        Me.GRB_Rebar2.TabStop = False
        Me.GRB_Rebar2.Text = "2. Section Dimensions"
        Me.PAN_ConcreteRect.Controls.Add(Me.PAN_Tpanel)
        Me.PAN_ConcreteRect.Controls.Add(Me.Label70)
        Me.PAN_ConcreteRect.Controls.Add(Me.LAB_D14)
        Me.PAN_ConcreteRect.Controls.Add(Me.TXT_Bf)
        Me.PAN_ConcreteRect.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.PAN_ConcreteRect.Location = New System.Drawing.Point(3, 43)
        Me.PAN_ConcreteRect.Name = "PAN_ConcreteRect"
        Me.PAN_ConcreteRect.Size = New System.Drawing.Size(502, 30)
        Me.PAN_ConcreteRect.TabIndex = 72
        Me.PAN_Tpanel.Controls.Add(Me.Label66)
        Me.PAN_Tpanel.Controls.Add(Me.LAB_D15)
        Me.PAN_Tpanel.Controls.Add(Me.TXT_tf)
        Me.PAN_Tpanel.Controls.Add(Me.LAB_D16)
        Me.PAN_Tpanel.Controls.Add(Me.Label68)
        Me.PAN_Tpanel.Controls.Add(Me.TXT_Bw)
        Me.PAN_Tpanel.Location = New System.Drawing.Point(100, 1)
        Me.PAN_Tpanel.Name = "PAN_Tpanel"
        Me.PAN_Tpanel.Size = New System.Drawing.Size(253, 29)
        Me.PAN_Tpanel.TabIndex = 72
        Me.PAN_Tpanel.Visible = False
        Me.TXT_tf.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_tf.Id = "d6748bb7-a55e-42f5-a21b-7f01de10d2c9"
        Me.TXT_tf.Location = New System.Drawing.Point(143, 2)
        Me.TXT_tf.Name = "TXT_tf"
        Me.TXT_tf.Size = New System.Drawing.Size(49, 21)
        Me.TXT_tf.TabIndex = 71
        Me.TXT_tf.Text = "0"
        Me.TXT_tf.TextEditorWidth = 42
        Me.TXT_Bw.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Bw.Id = "3213aaa3-5fcc-4f37-bcf0-a5be71e35186"
        Me.TXT_Bw.Location = New System.Drawing.Point(40, 2)
        Me.TXT_Bw.Name = "TXT_Bw"
        Me.TXT_Bw.Size = New System.Drawing.Size(48, 21)
        Me.TXT_Bw.TabIndex = 69
        Me.TXT_Bw.Text = "0"
        Me.TXT_Bw.TextEditorWidth = 42
        Me.TXT_Bf.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Bf.Id = "c8adae41-29a4-4faa-bff0-a6b94ced644b"
        Me.TXT_Bf.Location = New System.Drawing.Point(27, 3)
        Me.TXT_Bf.Name = "TXT_Bf"
        Me.TXT_Bf.Size = New System.Drawing.Size(46, 21)
        Me.TXT_Bf.TabIndex = 67
        Me.TXT_Bf.Text = "0"
        Me.TXT_Bf.TextEditorWidth = 42
        Me.TXT_Ixx.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Ixx.Id = "4dffe314-09b8-4127-a525-cd96736b0a57"
        Me.TXT_Ixx.Location = New System.Drawing.Point(223, 17)
        Me.TXT_Ixx.Name = "TXT_Ixx"
        Me.TXT_Ixx.Size = New System.Drawing.Size(49, 21)
        Me.TXT_Ixx.TabIndex = 70
        Me.TXT_Ixx.Text = "0"
        Me.TXT_Ixx.TextEditorWidth = 42
        Me.TXT_Afix.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Afix.Id = "ae1fe65e-24b6-43a3-9abe-1da03b817d6a"
        Me.TXT_Afix.Location = New System.Drawing.Point(118, 17)
        Me.TXT_Afix.Name = "TXT_Afix"
        Me.TXT_Afix.Size = New System.Drawing.Size(49, 21)
        Me.TXT_Afix.TabIndex = 68
        Me.TXT_Afix.Text = "0"
        Me.TXT_Afix.TextEditorWidth = 42
        Me.TXT_D.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_D.Id = "8ea9d0db-30a8-4fc2-a507-073c5c8bd443"
        Me.TXT_D.Location = New System.Drawing.Point(32, 17)
        Me.TXT_D.Name = "TXT_D"
        Me.TXT_D.Size = New System.Drawing.Size(46, 21)
        Me.TXT_D.TabIndex = 66
        Me.TXT_D.Text = "0"
        Me.TXT_D.TextEditorWidth = 42
        Me.GRB_Rebar1.Controls.Add(Me.CHK_UseMultipleReinforcements)
        Me.GRB_Rebar1.Controls.Add(Me.RB_IsCustom)
        Me.GRB_Rebar1.Controls.Add(Me.RB_IsTslab)
        Me.GRB_Rebar1.Controls.Add(Me.RB_IsRect)
        Me.GRB_Rebar1.Controls.Add(Me.PictureBox4)
        Me.GRB_Rebar1.Dock = System.Windows.Forms.DockStyle.Top
        Me.GRB_Rebar1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Rebar1.Location = New System.Drawing.Point(0, 0)
        Me.GRB_Rebar1.Name = "GRB_Rebar1"
        Me.GRB_Rebar1.Size = New System.Drawing.Size(508, 116)
        Me.GRB_Rebar1.TabIndex = 34
        Me.GRB_Rebar1.TabStop = False
        Me.GRB_Rebar1.Text = "1. Concrete Section Type"
        Me.CHK_UseMultipleReinforcements.Id = "22a0ff44-e2eb-4007-9003-2d319445e63e"
        Me.CHK_UseMultipleReinforcements.Location = New System.Drawing.Point(7, 98)
        Me.CHK_UseMultipleReinforcements.Name = "CHK_UseMultipleReinforcements"
        Me.CHK_UseMultipleReinforcements.Size = New System.Drawing.Size(311, 14)
        Me.CHK_UseMultipleReinforcements.TabIndex = 87
        Me.CHK_UseMultipleReinforcements.Text = "Use more than one reinforcement sections"
        Me.RB_IsCustom.Id = "6f5d6e82-c0b7-4813-9769-c3733afa1714"
        Me.RB_IsCustom.Location = New System.Drawing.Point(7, 64)
        Me.RB_IsCustom.Name = "RB_IsCustom"
        Me.RB_IsCustom.RadioGroupName = "ConSecType"
        Me.RB_IsCustom.Size = New System.Drawing.Size(143, 23)
        Me.RB_IsCustom.TabIndex = 17
        Me.RB_IsCustom.Text = "Use Custom Section"
        Me.RB_IsCustom.Visible = False
        Me.RB_IsTslab.Id = "82d77e59-38af-4ac6-ae92-cf529123777e"
        Me.RB_IsTslab.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.RB_IsTslab.Location = New System.Drawing.Point(7, 42)
        Me.RB_IsTslab.Name = "RB_IsTslab"
        Me.RB_IsTslab.RadioGroupName = "ConSecType"
        Me.RB_IsTslab.Size = New System.Drawing.Size(110, 23)
        Me.RB_IsTslab.SmallImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", CType(resources.GetObject("RB_IsTslab.SmallImages.Images"), System.Drawing.Image))})
        Me.RB_IsTslab.TabIndex = 16
        Me.RB_IsTslab.Text = "Use a T-Wall"
        Me.RB_IsTslab.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.RB_IsTslab.Visible = False
        Me.RB_IsRect.Id = "f09d5be3-a744-4580-af47-2ce1cb72dc04"
        Me.RB_IsRect.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.RB_IsRect.Location = New System.Drawing.Point(7, 17)
        Me.RB_IsRect.Name = "RB_IsRect"
        Me.RB_IsRect.RadioGroupName = "ConSecType"
        Me.RB_IsRect.Size = New System.Drawing.Size(105, 23)
        Me.RB_IsRect.SmallImages.Images.AddRange(New Elegant.Ui.ControlImage() {New Elegant.Ui.ControlImage("Normal", CType(resources.GetObject("RB_IsRect.SmallImages.Images"), System.Drawing.Image))})
        Me.RB_IsRect.TabIndex = 15
        Me.RB_IsRect.Text = "Rectangular"
        Me.RB_IsRect.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.RB_IsRect.Visible = False
        Me.Panel6.Controls.Add(Me.PAN_ShearPics)
        Me.Panel6.Controls.Add(Me.PictureBox3)
        Me.Panel6.Dock = System.Windows.Forms.DockStyle.Right
        Me.Panel6.Location = New System.Drawing.Point(508, 0)
        Me.Panel6.Name = "Panel6"
        Me.Panel6.Size = New System.Drawing.Size(199, 440)
        Me.Panel6.TabIndex = 38
        Me.PAN_ShearPics.Controls.Add(Me.LAB_TopView)
        Me.PAN_ShearPics.Controls.Add(Me.PIC_Shear_ViewElev)
        Me.PAN_ShearPics.Controls.Add(Me.PIC_Shear_ViewTop)
        Me.PAN_ShearPics.Controls.Add(Me.Label82)
        Me.PAN_ShearPics.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PAN_ShearPics.Location = New System.Drawing.Point(0, 153)
        Me.PAN_ShearPics.Name = "PAN_ShearPics"
        Me.PAN_ShearPics.Size = New System.Drawing.Size(199, 287)
        Me.PAN_ShearPics.TabIndex = 34
        Me.LAB_TopView.Location = New System.Drawing.Point(3, 128)
        Me.LAB_TopView.Name = "LAB_TopView"
        Me.LAB_TopView.Size = New System.Drawing.Size(110, 18)
        Me.LAB_TopView.TabIndex = 2
        Me.LAB_TopView.Text = "Top view"
        Me.LAB_TopView.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.PIC_Shear_ViewElev.Dock = System.Windows.Forms.DockStyle.Top
        Me.PIC_Shear_ViewElev.Image = CType(resources.GetObject("PIC_Shear_ViewElev.Image"), System.Drawing.Image)
        Me.PIC_Shear_ViewElev.Location = New System.Drawing.Point(0, 18)
        Me.PIC_Shear_ViewElev.Name = "PIC_Shear_ViewElev"
        Me.PIC_Shear_ViewElev.Size = New System.Drawing.Size(199, 100)
        Me.PIC_Shear_ViewElev.TabIndex = 1
        Me.PIC_Shear_ViewElev.TabStop = False
        Me.PIC_Shear_ViewTop.Image = CType(resources.GetObject("PIC_Shear_ViewTop.Image"), System.Drawing.Image)
        Me.PIC_Shear_ViewTop.Location = New System.Drawing.Point(3, 149)
        Me.PIC_Shear_ViewTop.Name = "PIC_Shear_ViewTop"
        Me.PIC_Shear_ViewTop.Size = New System.Drawing.Size(107, 101)
        Me.PIC_Shear_ViewTop.TabIndex = 0
        Me.PIC_Shear_ViewTop.TabStop = False
        Me.Label82.Dock = System.Windows.Forms.DockStyle.Top
        Me.Label82.Location = New System.Drawing.Point(0, 0)
        Me.Label82.Name = "Label82"
        Me.Label82.Size = New System.Drawing.Size(199, 18)
        Me.Label82.TabIndex = 3
        Me.Label82.Text = "Elevation view"
        Me.Label82.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.TabPageMultipleReinforcement.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(241, Byte), Integer))
        Me.TabPageMultipleReinforcement.Controls.Add(Me.Panel2)
        Me.TabPageMultipleReinforcement.Controls.Add(Me.Panel1)
        Me.TabPageMultipleReinforcement.Location = New System.Drawing.Point(4, 22)
        Me.TabPageMultipleReinforcement.Name = "TabPageMultipleReinforcement"
        Me.TabPageMultipleReinforcement.Padding = New System.Windows.Forms.Padding(3)
        Me.TabPageMultipleReinforcement.Size = New System.Drawing.Size(707, 440)
        Me.TabPageMultipleReinforcement.TabIndex = 6
        Me.TabPageMultipleReinforcement.Text = "D.2 Multiple Reinforcement Options"
        Me.TabPageMultipleReinforcement.UseVisualStyleBackColor = True
        Me.Panel2.Controls.Add(Me.DGV_MultipleReinforcement)
        Me.Panel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel2.Location = New System.Drawing.Point(3, 3)
        Me.Panel2.Name = "Panel2"
        Me.Panel2.Size = New System.Drawing.Size(701, 397)
        Me.Panel2.TabIndex = 10
        Me.DGV_MultipleReinforcement.AllowUserToAddRows = False
        Me.DGV_MultipleReinforcement.AllowUserToDeleteRows = False
        Me.DGV_MultipleReinforcement.BackgroundColor = System.Drawing.SystemColors.ActiveCaption
        Me.DGV_MultipleReinforcement.ClipboardCopyMode = System.Windows.Forms.DataGridViewClipboardCopyMode.EnableAlwaysIncludeHeaderText
        Me.DGV_MultipleReinforcement.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_MultipleReinforcement.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_RL, Me.COL_LBAR, Me.COL_L_Nb, Me.COL_L_As, Me.COL_L_c, Me.COL_R_Bar, Me.COL_R_Nbars, Me.COL_R_As, Me.COL_R_c, Me.COL_RV_Include, Me.COL_RV_Bar, Me.COL_RV_As, Me.COL_RV_Sh, Me.COL_RV_Sv, Me.COL_UseMulti, Me.COL_EditMulti})
        Me.DGV_MultipleReinforcement.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DGV_MultipleReinforcement.GridColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer))
        Me.DGV_MultipleReinforcement.Location = New System.Drawing.Point(0, 0)
        Me.DGV_MultipleReinforcement.Name = "DGV_MultipleReinforcement"
        Me.DGV_MultipleReinforcement.RowHeadersWidth = 50
        Me.DGV_MultipleReinforcement.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        Me.DGV_MultipleReinforcement.ScrollBars = System.Windows.Forms.ScrollBars.Horizontal
        Me.DGV_MultipleReinforcement.Size = New System.Drawing.Size(701, 397)
        Me.DGV_MultipleReinforcement.TabIndex = 8
        Me.COL_RL.HeaderText = "Length"
        Me.COL_RL.Name = "COL_RL"
        Me.COL_RL.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_RL.Width = 50
        Me.COL_LBAR.HeaderText = "Left Bars"
        Me.COL_LBAR.Name = "COL_LBAR"
        Me.COL_LBAR.Width = 50
        Me.COL_L_Nb.HeaderText = "Left No. Bars"
        Me.COL_L_Nb.Name = "COL_L_Nb"
    End Sub


End Class
