<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_3Dslabs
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
        Me.LST = New System.Windows.Forms.ListBox()
        Me.DGR_ACT = New System.Windows.Forms.DataGridView()
        Me.COL_ACT = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ErrorProvider1 = New System.Windows.Forms.ErrorProvider(Me.components)
        Me.Panel1 = New Elegant.Ui.Panel()
        Me.BTNCancel = New Elegant.Ui.Button()
        Me.BTNOk = New Elegant.Ui.Button()
        Me.BTNdelete = New Elegant.Ui.Button()
        Me.BTNNew = New Elegant.Ui.Button()
        Me.GRB_Act = New System.Windows.Forms.GroupBox()
        Me.CHK_userAct = New Elegant.Ui.CheckBox()
        Me.GRB_1 = New System.Windows.Forms.GroupBox()
        Me.TXT_Zoff = New Elegant.Ui.TextBox()
        Me.LST_Allign = New Elegant.Ui.ComboBox()
        Me.LabelZOffset = New System.Windows.Forms.Label()
        Me.TXT_Z = New Elegant.Ui.TextBox()
        Me.CHK_UserZ = New Elegant.Ui.CheckBox()
        Me.CHK_Zds = New Elegant.Ui.CheckBox()
        Me.CBX_SUP = New Elegant.Ui.ComboBox()
        Me.LabelSupport = New System.Windows.Forms.Label()
        Me.CBX_DS = New Elegant.Ui.ComboBox()
        Me.LabelDesignSection = New System.Windows.Forms.Label()
        Me.CHK_UseDS = New Elegant.Ui.CheckBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.LabelSurfaceIncludePerimeter = New System.Windows.Forms.Label()
        Me.CHK_UseSurACT = New Elegant.Ui.CheckBox()
        Me.CBX_SUR = New Elegant.Ui.ComboBox()
        Me.RB_SUR = New Elegant.Ui.RadioButton()
        Me.CBX_PER = New Elegant.Ui.ComboBox()
        Me.RB_PER = New Elegant.Ui.RadioButton()
        Me.CBX_Index = New Elegant.Ui.ComboBox()
        Me.LabelSlabSection = New System.Windows.Forms.Label()
        Me.TXT_Name = New Elegant.Ui.TextBox()
        Me.LabelName = New System.Windows.Forms.Label()
        Me.Label3DSlabs_ = New System.Windows.Forms.Label()
        Me.FormFrameSkinner1 = New Elegant.Ui.FormFrameSkinner()
        CType(Me.DGR_ACT, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        Me.GRB_Act.SuspendLayout()
        Me.GRB_1.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'LST
        '
        Me.LST.FormattingEnabled = True
        Me.LST.Location = New System.Drawing.Point(3, 26)
        Me.LST.Name = "LST"
        Me.LST.Size = New System.Drawing.Size(99, 290)
        Me.LST.TabIndex = 35
        '
        'DGR_ACT
        '
        Me.DGR_ACT.AllowUserToResizeColumns = False
        Me.DGR_ACT.AllowUserToResizeRows = False
        Me.DGR_ACT.BackgroundColor = System.Drawing.Color.FromArgb(CType(CType(255, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DGR_ACT.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGR_ACT.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_ACT})
        Me.DGR_ACT.Location = New System.Drawing.Point(3, 60)
        Me.DGR_ACT.Name = "DGR_ACT"
        Me.DGR_ACT.Size = New System.Drawing.Size(113, 249)
        Me.DGR_ACT.TabIndex = 48
        '
        'COL_ACT
        '
        Me.COL_ACT.FalseValue = "0"
        Me.COL_ACT.HeaderText = "Stage"
        Me.COL_ACT.IndeterminateValue = "-1"
        Me.COL_ACT.Name = "COL_ACT"
        Me.COL_ACT.TrueValue = "1"
        Me.COL_ACT.Width = 60
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.BTNCancel)
        Me.Panel1.Controls.Add(Me.BTNOk)
        Me.Panel1.Controls.Add(Me.BTNdelete)
        Me.Panel1.Controls.Add(Me.BTNNew)
        Me.Panel1.Controls.Add(Me.GRB_Act)
        Me.Panel1.Controls.Add(Me.GRB_1)
        Me.Panel1.Controls.Add(Me.Label3DSlabs_)
        Me.Panel1.Controls.Add(Me.LST)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.Panel1.Id = "db07552e-aa00-4878-8e74-414439029078"
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(438, 346)
        Me.Panel1.TabIndex = 2
        Me.Panel1.Text = "Panel1"
        '
        'BTNCancel
        '
        Me.BTNCancel.Id = "f117092e-d26f-4833-a2d3-bc5df8c5f933"
        Me.BTNCancel.Location = New System.Drawing.Point(384, 319)
        Me.BTNCancel.Name = "BTNCancel"
        Me.BTNCancel.Size = New System.Drawing.Size(49, 23)
        Me.BTNCancel.TabIndex = 60
        Me.BTNCancel.Text = "Cancel"
        '
        'BTNOk
        '
        Me.BTNOk.Id = "7239fe28-e80a-4947-8004-27498f41b9c9"
        Me.BTNOk.Location = New System.Drawing.Point(329, 319)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(49, 23)
        Me.BTNOk.TabIndex = 59
        Me.BTNOk.Text = "OK"
        '
        'BTNdelete
        '
        Me.BTNdelete.Id = "3b61f46f-5456-415d-ad0a-f73287a681d1"
        Me.BTNdelete.Location = New System.Drawing.Point(53, 319)
        Me.BTNdelete.Name = "BTNdelete"
        Me.BTNdelete.Size = New System.Drawing.Size(49, 23)
        Me.BTNdelete.TabIndex = 58
        Me.BTNdelete.Text = "Delete"
        '
        'BTNNew
        '
        Me.BTNNew.Id = "5b0b588e-382c-4781-b62b-54e84d6177b8"
        Me.BTNNew.Location = New System.Drawing.Point(3, 319)
        Me.BTNNew.Name = "BTNNew"
        Me.BTNNew.Size = New System.Drawing.Size(49, 23)
        Me.BTNNew.TabIndex = 57
        Me.BTNNew.Text = "New"
        '
        'GRB_Act
        '
        Me.GRB_Act.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.GRB_Act.Controls.Add(Me.CHK_userAct)
        Me.GRB_Act.Controls.Add(Me.DGR_ACT)
        Me.GRB_Act.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Act.Location = New System.Drawing.Point(314, 3)
        Me.GRB_Act.Name = "GRB_Act"
        Me.GRB_Act.Size = New System.Drawing.Size(119, 314)
        Me.GRB_Act.TabIndex = 56
        Me.GRB_Act.TabStop = False
        Me.GRB_Act.Text = "Activate"
        '
        'CHK_userAct
        '
        Me.CHK_userAct.Id = "e363a641-0788-49bd-b5c7-eda2d42b0822"
        Me.CHK_userAct.Location = New System.Drawing.Point(3, 18)
        Me.CHK_userAct.Name = "CHK_userAct"
        Me.CHK_userAct.Size = New System.Drawing.Size(113, 39)
        Me.CHK_userAct.TabIndex = 0
        Me.CHK_userAct.Text = "Use user defined activations"
        '
        'GRB_1
        '
        Me.GRB_1.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.GRB_1.Controls.Add(Me.TXT_Zoff)
        Me.GRB_1.Controls.Add(Me.LST_Allign)
        Me.GRB_1.Controls.Add(Me.LabelZOffset)
        Me.GRB_1.Controls.Add(Me.TXT_Z)
        Me.GRB_1.Controls.Add(Me.CHK_UserZ)
        Me.GRB_1.Controls.Add(Me.CHK_Zds)
        Me.GRB_1.Controls.Add(Me.CBX_SUP)
        Me.GRB_1.Controls.Add(Me.LabelSupport)
        Me.GRB_1.Controls.Add(Me.CBX_DS)
        Me.GRB_1.Controls.Add(Me.LabelDesignSection)
        Me.GRB_1.Controls.Add(Me.CHK_UseDS)
        Me.GRB_1.Controls.Add(Me.GroupBox1)
        Me.GRB_1.Controls.Add(Me.CBX_Index)
        Me.GRB_1.Controls.Add(Me.LabelSlabSection)
        Me.GRB_1.Controls.Add(Me.TXT_Name)
        Me.GRB_1.Controls.Add(Me.LabelName)
        Me.GRB_1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_1.Location = New System.Drawing.Point(108, 3)
        Me.GRB_1.Name = "GRB_1"
        Me.GRB_1.Size = New System.Drawing.Size(200, 314)
        Me.GRB_1.TabIndex = 55
        Me.GRB_1.TabStop = False
        Me.GRB_1.Text = "3D Slab Data"
        '
        'TXT_Zoff
        '
        Me.TXT_Zoff.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Zoff.Id = "100d81d3-3120-4c3a-bab2-0d6473a62b47"
        Me.TXT_Zoff.LabelText = ""
        Me.TXT_Zoff.Location = New System.Drawing.Point(118, 287)
        Me.TXT_Zoff.Name = "TXT_Zoff"
        Me.TXT_Zoff.Size = New System.Drawing.Size(75, 21)
        Me.TXT_Zoff.TabIndex = 56
        '
        'LST_Allign
        '
        Me.LST_Allign.BackColor = System.Drawing.SystemColors.Window
        Me.LST_Allign.DrawMode = System.Windows.Forms.DrawMode.Normal
        Me.LST_Allign.DroppedDown = False
        Me.LST_Allign.Editable = False
        Me.LST_Allign.FormatInfo = Nothing
        Me.LST_Allign.FormatString = ""
        Me.LST_Allign.FormattingEnabled = False
        Me.LST_Allign.Id = "e798253e-87df-4c58-99d0-e9164aea1832"
        Me.LST_Allign.Items.AddRange(New Object() {"User", "Top", "Center", "Bottom"})
        Me.LST_Allign.LabelText = ""
        Me.LST_Allign.Location = New System.Drawing.Point(53, 287)
        Me.LST_Allign.Name = "LST_Allign"
        Me.LST_Allign.Size = New System.Drawing.Size(62, 21)
        Me.LST_Allign.Sorted = False
        Me.LST_Allign.TabIndex = 56
        Me.LST_Allign.TextEditorWidth = 43
        '
        'LabelZOffset
        '
        Me.LabelZOffset.AutoSize = True
        Me.LabelZOffset.Location = New System.Drawing.Point(6, 290)
        Me.LabelZOffset.Name = "LabelZOffset"
        Me.LabelZOffset.Size = New System.Drawing.Size(43, 13)
        Me.LabelZOffset.TabIndex = 64
        Me.LabelZOffset.Text = "Z offset"
        '
        'TXT_Z
        '
        Me.TXT_Z.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Z.Id = "279821fa-e71d-4a25-8c70-2ebc111f2d38"
        Me.TXT_Z.LabelText = ""
        Me.TXT_Z.Location = New System.Drawing.Point(118, 262)
        Me.TXT_Z.Name = "TXT_Z"
        Me.TXT_Z.Size = New System.Drawing.Size(75, 21)
        Me.TXT_Z.TabIndex = 56
        Me.TXT_Z.TextEditorWidth = 69
        '
        'CHK_UserZ
        '
        Me.CHK_UserZ.Id = "e0b23f27-9fd3-49f5-bd7c-5fc246fb105f"
        Me.CHK_UserZ.Location = New System.Drawing.Point(9, 262)
        Me.CHK_UserZ.Name = "CHK_UserZ"
        Me.CHK_UserZ.Size = New System.Drawing.Size(108, 23)
        Me.CHK_UserZ.TabIndex = 63
        Me.CHK_UserZ.Text = "Use Elevation Z"
        '
        'CHK_Zds
        '
        Me.CHK_Zds.Id = "ce723d41-fa1d-43e6-93ab-0a06baa1faa1"
        Me.CHK_Zds.Location = New System.Drawing.Point(85, 241)
        Me.CHK_Zds.Name = "CHK_Zds"
        Me.CHK_Zds.Size = New System.Drawing.Size(108, 23)
        Me.CHK_Zds.TabIndex = 62
        Me.CHK_Zds.Text = "Use Support Z"
        '
        'CBX_SUP
        '
        Me.CBX_SUP.BackColor = System.Drawing.SystemColors.Window
        Me.CBX_SUP.DrawMode = System.Windows.Forms.DrawMode.Normal
        Me.CBX_SUP.DroppedDown = False
        Me.CBX_SUP.FormatInfo = Nothing
        Me.CBX_SUP.FormatString = ""
        Me.CBX_SUP.FormattingEnabled = False
        Me.CBX_SUP.Id = "20e88986-811a-49b6-9331-5853dd084007"
        Me.CBX_SUP.LabelText = ""
        Me.CBX_SUP.Location = New System.Drawing.Point(101, 219)
        Me.CBX_SUP.Name = "CBX_SUP"
        Me.CBX_SUP.Size = New System.Drawing.Size(92, 21)
        Me.CBX_SUP.Sorted = False
        Me.CBX_SUP.TabIndex = 56
        Me.CBX_SUP.TextEditorWidth = 73
        '
        'LabelSupport
        '
        Me.LabelSupport.Location = New System.Drawing.Point(16, 223)
        Me.LabelSupport.Name = "LabelSupport"
        Me.LabelSupport.Size = New System.Drawing.Size(75, 23)
        Me.LabelSupport.TabIndex = 61
        Me.LabelSupport.Text = "Support"
        Me.LabelSupport.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'CBX_DS
        '
        Me.CBX_DS.BackColor = System.Drawing.SystemColors.Window
        Me.CBX_DS.DrawMode = System.Windows.Forms.DrawMode.Normal
        Me.CBX_DS.DroppedDown = False
        Me.CBX_DS.FormatInfo = Nothing
        Me.CBX_DS.FormatString = ""
        Me.CBX_DS.FormattingEnabled = False
        Me.CBX_DS.Id = "d1e9b0c0-3e9f-413c-886e-595bcfccfad5"
        Me.CBX_DS.LabelText = ""
        Me.CBX_DS.Location = New System.Drawing.Point(101, 194)
        Me.CBX_DS.Name = "CBX_DS"
        Me.CBX_DS.Size = New System.Drawing.Size(92, 21)
        Me.CBX_DS.Sorted = False
        Me.CBX_DS.TabIndex = 56
        Me.CBX_DS.TextEditorWidth = 73
        '
        'LabelDesignSection
        '
        Me.LabelDesignSection.Location = New System.Drawing.Point(6, 200)
        Me.LabelDesignSection.Name = "LabelDesignSection"
        Me.LabelDesignSection.Size = New System.Drawing.Size(85, 23)
        Me.LabelDesignSection.TabIndex = 60
        Me.LabelDesignSection.Text = "DesignSection"
        Me.LabelDesignSection.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'CHK_UseDS
        '
        Me.CHK_UseDS.Id = "13781658-0a21-4df6-aec5-0de8a7c86bf9"
        Me.CHK_UseDS.Location = New System.Drawing.Point(9, 166)
        Me.CHK_UseDS.Name = "CHK_UseDS"
        Me.CHK_UseDS.Size = New System.Drawing.Size(175, 28)
        Me.CHK_UseDS.TabIndex = 59
        Me.CHK_UseDS.Text = "Relate to Design Section and Support"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.LabelSurfaceIncludePerimeter)
        Me.GroupBox1.Controls.Add(Me.CHK_UseSurACT)
        Me.GroupBox1.Controls.Add(Me.CBX_SUR)
        Me.GroupBox1.Controls.Add(Me.RB_SUR)
        Me.GroupBox1.Controls.Add(Me.CBX_PER)
        Me.GroupBox1.Controls.Add(Me.RB_PER)
        Me.GroupBox1.Location = New System.Drawing.Point(3, 65)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(194, 100)
        Me.GroupBox1.TabIndex = 58
        Me.GroupBox1.TabStop = False
        Me.GroupBox1.Text = "Slab Nodes - Relations"
        '
        'LabelSurfaceIncludePerimeter
        '
        Me.LabelSurfaceIncludePerimeter.AutoSize = True
        Me.LabelSurfaceIncludePerimeter.Location = New System.Drawing.Point(19, 84)
        Me.LabelSurfaceIncludePerimeter.Name = "LabelSurfaceIncludePerimeter"
        Me.LabelSurfaceIncludePerimeter.Size = New System.Drawing.Size(162, 13)
        Me.LabelSurfaceIncludePerimeter.TabIndex = 61
        Me.LabelSurfaceIncludePerimeter.Text = "Surface Must include a perimeter"
        '
        'CHK_UseSurACT
        '
        Me.CHK_UseSurACT.Id = "3e631a87-d144-4924-8e32-71c897715666"
        Me.CHK_UseSurACT.Location = New System.Drawing.Point(22, 62)
        Me.CHK_UseSurACT.Name = "CHK_UseSurACT"
        Me.CHK_UseSurACT.Size = New System.Drawing.Size(168, 23)
        Me.CHK_UseSurACT.TabIndex = 60
        Me.CHK_UseSurACT.Text = "Use surface Activations"
        '
        'CBX_SUR
        '
        Me.CBX_SUR.BackColor = System.Drawing.SystemColors.Window
        Me.CBX_SUR.DrawMode = System.Windows.Forms.DrawMode.Normal
        Me.CBX_SUR.DroppedDown = False
        Me.CBX_SUR.FormatInfo = Nothing
        Me.CBX_SUR.FormatString = ""
        Me.CBX_SUR.FormattingEnabled = False
        Me.CBX_SUR.Id = "03e39d4d-165d-42e8-8daf-c15f1811760d"
        Me.CBX_SUR.LabelText = ""
        Me.CBX_SUR.Location = New System.Drawing.Point(98, 41)
        Me.CBX_SUR.Name = "CBX_SUR"
        Me.CBX_SUR.Size = New System.Drawing.Size(92, 21)
        Me.CBX_SUR.Sorted = False
        Me.CBX_SUR.TabIndex = 59
        Me.CBX_SUR.TextEditorWidth = 73
        '
        'RB_SUR
        '
        Me.RB_SUR.Id = "1772d719-2906-42a3-90ac-99d8b7fe2325"
        Me.RB_SUR.Location = New System.Drawing.Point(3, 38)
        Me.RB_SUR.Name = "RB_SUR"
        Me.RB_SUR.Size = New System.Drawing.Size(94, 23)
        Me.RB_SUR.TabIndex = 57
        Me.RB_SUR.Text = "3D Surface"
        '
        'CBX_PER
        '
        Me.CBX_PER.BackColor = System.Drawing.SystemColors.Window
        Me.CBX_PER.DrawMode = System.Windows.Forms.DrawMode.Normal
        Me.CBX_PER.DroppedDown = False
        Me.CBX_PER.FormatInfo = Nothing
        Me.CBX_PER.FormatString = ""
        Me.CBX_PER.FormattingEnabled = False
        Me.CBX_PER.Id = "341b1009-4c51-49d1-953f-785d8e4dcacd"
        Me.CBX_PER.LabelText = ""
        Me.CBX_PER.Location = New System.Drawing.Point(98, 17)
        Me.CBX_PER.Name = "CBX_PER"
        Me.CBX_PER.Size = New System.Drawing.Size(92, 21)
        Me.CBX_PER.Sorted = False
        Me.CBX_PER.TabIndex = 56
        Me.CBX_PER.TextEditorWidth = 73
        '
        'RB_PER
        '
        Me.RB_PER.Id = "6c51cb27-b5e3-4fa3-9e12-906d7caec7b8"
        Me.RB_PER.Location = New System.Drawing.Point(3, 14)
        Me.RB_PER.Name = "RB_PER"
        Me.RB_PER.Size = New System.Drawing.Size(94, 23)
        Me.RB_PER.TabIndex = 0
        Me.RB_PER.Text = "3D Perimeter"
        '
        'CBX_Index
        '
        Me.CBX_Index.BackColor = System.Drawing.SystemColors.Window
        Me.CBX_Index.DrawMode = System.Windows.Forms.DrawMode.Normal
        Me.CBX_Index.DroppedDown = False
        Me.CBX_Index.FormatInfo = Nothing
        Me.CBX_Index.FormatString = ""
        Me.CBX_Index.FormattingEnabled = False
        Me.CBX_Index.Id = "d8e0ff16-3337-4c30-9483-8e5a2a26aa19"
        Me.CBX_Index.LabelText = ""
        Me.CBX_Index.Location = New System.Drawing.Point(101, 44)
        Me.CBX_Index.Name = "CBX_Index"
        Me.CBX_Index.Size = New System.Drawing.Size(95, 21)
        Me.CBX_Index.Sorted = False
        Me.CBX_Index.TabIndex = 56
        Me.CBX_Index.TextEditorWidth = 76
        '
        'LabelSlabSection
        '
        Me.LabelSlabSection.AutoSize = True
        Me.LabelSlabSection.Location = New System.Drawing.Point(6, 49)
        Me.LabelSlabSection.Name = "LabelSlabSection"
        Me.LabelSlabSection.Size = New System.Drawing.Size(67, 13)
        Me.LabelSlabSection.TabIndex = 57
        Me.LabelSlabSection.Text = "Slab Section"
        '
        'TXT_Name
        '
        Me.TXT_Name.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Name.Id = "0edd10f1-55b4-4102-b3a4-5695205abda3"
        Me.TXT_Name.LabelText = ""
        Me.TXT_Name.Location = New System.Drawing.Point(42, 19)
        Me.TXT_Name.Name = "TXT_Name"
        Me.TXT_Name.Size = New System.Drawing.Size(154, 21)
        Me.TXT_Name.TabIndex = 56
        Me.TXT_Name.TextEditorWidth = 148
        '
        'LabelName
        '
        Me.LabelName.AutoSize = True
        Me.LabelName.Location = New System.Drawing.Point(6, 24)
        Me.LabelName.Name = "LabelName"
        Me.LabelName.Size = New System.Drawing.Size(35, 13)
        Me.LabelName.TabIndex = 0
        Me.LabelName.Text = "Name"
        '
        'Label3DSlabs_
        '
        Me.Label3DSlabs_.AutoSize = True
        Me.Label3DSlabs_.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.Label3DSlabs_.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.Label3DSlabs_.Location = New System.Drawing.Point(4, 6)
        Me.Label3DSlabs_.Name = "Label3DSlabs_"
        Me.Label3DSlabs_.Size = New System.Drawing.Size(50, 13)
        Me.Label3DSlabs_.TabIndex = 54
        Me.Label3DSlabs_.Text = "3D Slabs"
        '
        'FormFrameSkinner1
        '
        Me.FormFrameSkinner1.Form = Me
        '
        'FRM_3Dslabs
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(438, 346)
        Me.Controls.Add(Me.Panel1)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_3Dslabs"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.Text = "3D Slabs (Concrete)"
        CType(Me.DGR_ACT, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.GRB_Act.ResumeLayout(False)
        Me.GRB_1.ResumeLayout(False)
        Me.GRB_1.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents LST As System.Windows.Forms.ListBox
    Friend WithEvents DGR_ACT As System.Windows.Forms.DataGridView
    Friend WithEvents COL_ACT As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents Panel1 As Elegant.Ui.Panel
    Friend WithEvents GRB_1 As System.Windows.Forms.GroupBox
    Friend WithEvents LabelName As System.Windows.Forms.Label
    Friend WithEvents Label3DSlabs_ As System.Windows.Forms.Label
    Friend WithEvents CBX_Index As Elegant.Ui.ComboBox
    Friend WithEvents LabelSlabSection As System.Windows.Forms.Label
    Friend WithEvents TXT_Name As Elegant.Ui.TextBox
    Friend WithEvents CHK_UseDS As Elegant.Ui.CheckBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents LabelSurfaceIncludePerimeter As System.Windows.Forms.Label
    Friend WithEvents CHK_UseSurACT As Elegant.Ui.CheckBox
    Friend WithEvents CBX_SUR As Elegant.Ui.ComboBox
    Friend WithEvents RB_SUR As Elegant.Ui.RadioButton
    Friend WithEvents CBX_PER As Elegant.Ui.ComboBox
    Friend WithEvents RB_PER As Elegant.Ui.RadioButton
    Friend WithEvents TXT_Z As Elegant.Ui.TextBox
    Friend WithEvents CHK_UserZ As Elegant.Ui.CheckBox
    Friend WithEvents CHK_Zds As Elegant.Ui.CheckBox
    Friend WithEvents CBX_SUP As Elegant.Ui.ComboBox
    Friend WithEvents LabelSupport As System.Windows.Forms.Label
    Friend WithEvents CBX_DS As Elegant.Ui.ComboBox
    Friend WithEvents LabelDesignSection As System.Windows.Forms.Label
    Friend WithEvents LabelZOffset As System.Windows.Forms.Label
    Friend WithEvents TXT_Zoff As Elegant.Ui.TextBox
    Friend WithEvents LST_Allign As Elegant.Ui.ComboBox
    Friend WithEvents GRB_Act As System.Windows.Forms.GroupBox
    Friend WithEvents CHK_userAct As Elegant.Ui.CheckBox
    Friend WithEvents BTNCancel As Elegant.Ui.Button
    Friend WithEvents BTNOk As Elegant.Ui.Button
    Friend WithEvents BTNdelete As Elegant.Ui.Button
    Friend WithEvents BTNNew As Elegant.Ui.Button
    Friend WithEvents FormFrameSkinner1 As Elegant.Ui.FormFrameSkinner
End Class
