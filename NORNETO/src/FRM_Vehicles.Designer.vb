<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_Vehicles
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
        Me.LabelItems = New System.Windows.Forms.Label()
        Me.LST_Items = New System.Windows.Forms.ListBox()
        Me.LabelName = New System.Windows.Forms.Label()
        Me.TXT_Name = New Elegant.Ui.TextBox()
        Me.GRB_Dim = New System.Windows.Forms.GroupBox()
        Me.LabelWidth = New System.Windows.Forms.Label()
        Me.TXT_Width = New Elegant.Ui.TextBox()
        Me.LAB_UL1 = New System.Windows.Forms.Label()
        Me.LabelHeight = New System.Windows.Forms.Label()
        Me.TXT_Height = New Elegant.Ui.TextBox()
        Me.LAB_UL2 = New System.Windows.Forms.Label()
        Me.LabelLstart = New System.Windows.Forms.Label()
        Me.TXT_Lstart = New Elegant.Ui.TextBox()
        Me.LAB_UL3 = New System.Windows.Forms.Label()
        Me.LabelLend = New System.Windows.Forms.Label()
        Me.TXT_Lend = New Elegant.Ui.TextBox()
        Me.LAB_UL4 = New System.Windows.Forms.Label()
        Me.LabelLfront = New System.Windows.Forms.Label()
        Me.TXT_Lfront = New Elegant.Ui.TextBox()
        Me.LAB_UL5 = New System.Windows.Forms.Label()
        Me.LabelLtract = New System.Windows.Forms.Label()
        Me.TXT_Ltract = New Elegant.Ui.TextBox()
        Me.LAB_UL6 = New System.Windows.Forms.Label()
        Me.LabelWheelD = New System.Windows.Forms.Label()
        Me.TXT_WheelD = New Elegant.Ui.TextBox()
        Me.LAB_UL7 = New System.Windows.Forms.Label()
        Me.LabelWheelT = New System.Windows.Forms.Label()
        Me.TXT_WheelT = New Elegant.Ui.TextBox()
        Me.LAB_UL8 = New System.Windows.Forms.Label()
        Me.LabelAxles = New System.Windows.Forms.Label()
        Me.DGR_AX = New System.Windows.Forms.DataGridView()
        Me.LabelST = New System.Windows.Forms.Label()
        Me.DGR_ST = New System.Windows.Forms.DataGridView()
        Me.BTNOk = New System.Windows.Forms.Button()
        Me.BTNCancel = New System.Windows.Forms.Button()
        Me.COL_Offset = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_AWidth = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_Load = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_Tandem = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.COL_ACT = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.COL_X = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_Y = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_Z = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_THETA = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.FormFrameSkinner1 = New Elegant.Ui.FormFrameSkinner()
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGR_AX, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.DGR_ST, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GRB_Dim.SuspendLayout()
        Me.SuspendLayout()
        '
        'ErrorProvider1
        '
        Me.ErrorProvider1.ContainerControl = Me
        '
        'LabelItems
        '
        Me.LabelItems.AutoSize = True
        Me.LabelItems.Location = New System.Drawing.Point(9, 9)
        Me.LabelItems.Name = "LabelItems"
        Me.LabelItems.Size = New System.Drawing.Size(100, 13)
        Me.LabelItems.TabIndex = 0
        Me.LabelItems.Text = "Vehicles"
        '
        'LST_Items
        '
        Me.LST_Items.FormattingEnabled = True
        Me.LST_Items.Location = New System.Drawing.Point(8, 26)
        Me.LST_Items.Name = "LST_Items"
        Me.LST_Items.Size = New System.Drawing.Size(130, 446)
        Me.LST_Items.TabIndex = 1
        '
        'LabelName
        '
        Me.LabelName.AutoSize = True
        Me.LabelName.Location = New System.Drawing.Point(150, 14)
        Me.LabelName.Name = "LabelName"
        Me.LabelName.Size = New System.Drawing.Size(35, 13)
        Me.LabelName.TabIndex = 2
        Me.LabelName.Text = "Name"
        '
        'TXT_Name
        '
        Me.TXT_Name.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Name.Id = "0c6fd3a4-4c7d-402f-80ed-e277b3c7cc03"
        Me.TXT_Name.LabelText = ""
        Me.TXT_Name.Location = New System.Drawing.Point(250, 10)
        Me.TXT_Name.Name = "TXT_Name"
        Me.TXT_Name.Size = New System.Drawing.Size(200, 21)
        Me.TXT_Name.TabIndex = 3
        Me.TXT_Name.TextEditorWidth = 194
        '
        'GRB_Dim
        '
        Me.GRB_Dim.Controls.Add(Me.LabelWidth)
        Me.GRB_Dim.Controls.Add(Me.TXT_Width)
        Me.GRB_Dim.Controls.Add(Me.LAB_UL1)
        Me.GRB_Dim.Controls.Add(Me.LabelHeight)
        Me.GRB_Dim.Controls.Add(Me.TXT_Height)
        Me.GRB_Dim.Controls.Add(Me.LAB_UL2)
        Me.GRB_Dim.Controls.Add(Me.LabelLstart)
        Me.GRB_Dim.Controls.Add(Me.TXT_Lstart)
        Me.GRB_Dim.Controls.Add(Me.LAB_UL3)
        Me.GRB_Dim.Controls.Add(Me.LabelLend)
        Me.GRB_Dim.Controls.Add(Me.TXT_Lend)
        Me.GRB_Dim.Controls.Add(Me.LAB_UL4)
        Me.GRB_Dim.Controls.Add(Me.LabelLfront)
        Me.GRB_Dim.Controls.Add(Me.TXT_Lfront)
        Me.GRB_Dim.Controls.Add(Me.LAB_UL5)
        Me.GRB_Dim.Controls.Add(Me.LabelLtract)
        Me.GRB_Dim.Controls.Add(Me.TXT_Ltract)
        Me.GRB_Dim.Controls.Add(Me.LAB_UL6)
        Me.GRB_Dim.Controls.Add(Me.LabelWheelD)
        Me.GRB_Dim.Controls.Add(Me.TXT_WheelD)
        Me.GRB_Dim.Controls.Add(Me.LAB_UL7)
        Me.GRB_Dim.Controls.Add(Me.LabelWheelT)
        Me.GRB_Dim.Controls.Add(Me.TXT_WheelT)
        Me.GRB_Dim.Controls.Add(Me.LAB_UL8)
        Me.GRB_Dim.Location = New System.Drawing.Point(148, 36)
        Me.GRB_Dim.Name = "GRB_Dim"
        Me.GRB_Dim.Size = New System.Drawing.Size(412, 130)
        Me.GRB_Dim.TabIndex = 4
        Me.GRB_Dim.TabStop = False
        Me.GRB_Dim.Text = "Vehicle dimensions"
        '
        'LabelWidth
        '
        Me.LabelWidth.AutoSize = True
        Me.LabelWidth.Location = New System.Drawing.Point(9, 21)
        Me.LabelWidth.Name = "LabelWidth"
        Me.LabelWidth.Size = New System.Drawing.Size(90, 13)
        Me.LabelWidth.TabIndex = 0
        Me.LabelWidth.Text = "Width"
        '
        'TXT_Width
        '
        Me.TXT_Width.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Width.Id = "4774dd09-4dc1-4275-8a24-857618164792"
        Me.TXT_Width.LabelText = ""
        Me.TXT_Width.Location = New System.Drawing.Point(90, 17)
        Me.TXT_Width.Name = "TXT_Width"
        Me.TXT_Width.Size = New System.Drawing.Size(50, 21)
        Me.TXT_Width.TabIndex = 1
        Me.TXT_Width.TextEditorWidth = 44
        '
        'LAB_UL1
        '
        Me.LAB_UL1.AutoSize = True
        Me.LAB_UL1.Location = New System.Drawing.Point(146, 21)
        Me.LAB_UL1.Name = "LAB_UL1"
        Me.LAB_UL1.Size = New System.Drawing.Size(30, 13)
        Me.LAB_UL1.TabIndex = 2
        Me.LAB_UL1.Text = ""
        '
        'LabelHeight
        '
        Me.LabelHeight.AutoSize = True
        Me.LabelHeight.Location = New System.Drawing.Point(9, 48)
        Me.LabelHeight.Name = "LabelHeight"
        Me.LabelHeight.Size = New System.Drawing.Size(90, 13)
        Me.LabelHeight.TabIndex = 3
        Me.LabelHeight.Text = "Height"
        '
        'TXT_Height
        '
        Me.TXT_Height.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Height.Id = "fc919967-e3e2-4c30-b76c-1a2279e9e1a1"
        Me.TXT_Height.LabelText = ""
        Me.TXT_Height.Location = New System.Drawing.Point(90, 44)
        Me.TXT_Height.Name = "TXT_Height"
        Me.TXT_Height.Size = New System.Drawing.Size(50, 21)
        Me.TXT_Height.TabIndex = 4
        Me.TXT_Height.TextEditorWidth = 44
        '
        'LAB_UL2
        '
        Me.LAB_UL2.AutoSize = True
        Me.LAB_UL2.Location = New System.Drawing.Point(146, 48)
        Me.LAB_UL2.Name = "LAB_UL2"
        Me.LAB_UL2.Size = New System.Drawing.Size(30, 13)
        Me.LAB_UL2.TabIndex = 5
        Me.LAB_UL2.Text = ""
        '
        'LabelLstart
        '
        Me.LabelLstart.AutoSize = True
        Me.LabelLstart.Location = New System.Drawing.Point(9, 75)
        Me.LabelLstart.Name = "LabelLstart"
        Me.LabelLstart.Size = New System.Drawing.Size(90, 13)
        Me.LabelLstart.TabIndex = 6
        Me.LabelLstart.Text = "Rear overhang"
        '
        'TXT_Lstart
        '
        Me.TXT_Lstart.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Lstart.Id = "4887c6ba-3a0a-4dfd-9216-929797584b4a"
        Me.TXT_Lstart.LabelText = ""
        Me.TXT_Lstart.Location = New System.Drawing.Point(90, 71)
        Me.TXT_Lstart.Name = "TXT_Lstart"
        Me.TXT_Lstart.Size = New System.Drawing.Size(50, 21)
        Me.TXT_Lstart.TabIndex = 7
        Me.TXT_Lstart.TextEditorWidth = 44
        '
        'LAB_UL3
        '
        Me.LAB_UL3.AutoSize = True
        Me.LAB_UL3.Location = New System.Drawing.Point(146, 75)
        Me.LAB_UL3.Name = "LAB_UL3"
        Me.LAB_UL3.Size = New System.Drawing.Size(30, 13)
        Me.LAB_UL3.TabIndex = 8
        Me.LAB_UL3.Text = ""
        '
        'LabelLend
        '
        Me.LabelLend.AutoSize = True
        Me.LabelLend.Location = New System.Drawing.Point(9, 102)
        Me.LabelLend.Name = "LabelLend"
        Me.LabelLend.Size = New System.Drawing.Size(90, 13)
        Me.LabelLend.TabIndex = 9
        Me.LabelLend.Text = "Front overhang"
        '
        'TXT_Lend
        '
        Me.TXT_Lend.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Lend.Id = "bf6898fe-2ef8-4726-ab7b-0e241edaf97a"
        Me.TXT_Lend.LabelText = ""
        Me.TXT_Lend.Location = New System.Drawing.Point(90, 98)
        Me.TXT_Lend.Name = "TXT_Lend"
        Me.TXT_Lend.Size = New System.Drawing.Size(50, 21)
        Me.TXT_Lend.TabIndex = 10
        Me.TXT_Lend.TextEditorWidth = 44
        '
        'LAB_UL4
        '
        Me.LAB_UL4.AutoSize = True
        Me.LAB_UL4.Location = New System.Drawing.Point(146, 102)
        Me.LAB_UL4.Name = "LAB_UL4"
        Me.LAB_UL4.Size = New System.Drawing.Size(30, 13)
        Me.LAB_UL4.TabIndex = 11
        Me.LAB_UL4.Text = ""
        '
        'LabelLfront
        '
        Me.LabelLfront.AutoSize = True
        Me.LabelLfront.Location = New System.Drawing.Point(210, 21)
        Me.LabelLfront.Name = "LabelLfront"
        Me.LabelLfront.Size = New System.Drawing.Size(90, 13)
        Me.LabelLfront.TabIndex = 12
        Me.LabelLfront.Text = "Cab length"
        '
        'TXT_Lfront
        '
        Me.TXT_Lfront.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Lfront.Id = "f46a40d0-b82c-4c1a-9a8d-a10fbb0740fa"
        Me.TXT_Lfront.LabelText = ""
        Me.TXT_Lfront.Location = New System.Drawing.Point(310, 17)
        Me.TXT_Lfront.Name = "TXT_Lfront"
        Me.TXT_Lfront.Size = New System.Drawing.Size(50, 21)
        Me.TXT_Lfront.TabIndex = 13
        Me.TXT_Lfront.TextEditorWidth = 44
        '
        'LAB_UL5
        '
        Me.LAB_UL5.AutoSize = True
        Me.LAB_UL5.Location = New System.Drawing.Point(366, 21)
        Me.LAB_UL5.Name = "LAB_UL5"
        Me.LAB_UL5.Size = New System.Drawing.Size(30, 13)
        Me.LAB_UL5.TabIndex = 14
        Me.LAB_UL5.Text = ""
        '
        'LabelLtract
        '
        Me.LabelLtract.AutoSize = True
        Me.LabelLtract.Location = New System.Drawing.Point(210, 48)
        Me.LabelLtract.Name = "LabelLtract"
        Me.LabelLtract.Size = New System.Drawing.Size(90, 13)
        Me.LabelLtract.TabIndex = 15
        Me.LabelLtract.Text = "Tractor length"
        '
        'TXT_Ltract
        '
        Me.TXT_Ltract.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_Ltract.Id = "8722b9cd-cdc9-4dde-97e6-539949744c9a"
        Me.TXT_Ltract.LabelText = ""
        Me.TXT_Ltract.Location = New System.Drawing.Point(310, 44)
        Me.TXT_Ltract.Name = "TXT_Ltract"
        Me.TXT_Ltract.Size = New System.Drawing.Size(50, 21)
        Me.TXT_Ltract.TabIndex = 16
        Me.TXT_Ltract.TextEditorWidth = 44
        '
        'LAB_UL6
        '
        Me.LAB_UL6.AutoSize = True
        Me.LAB_UL6.Location = New System.Drawing.Point(366, 48)
        Me.LAB_UL6.Name = "LAB_UL6"
        Me.LAB_UL6.Size = New System.Drawing.Size(30, 13)
        Me.LAB_UL6.TabIndex = 17
        Me.LAB_UL6.Text = ""
        '
        'LabelWheelD
        '
        Me.LabelWheelD.AutoSize = True
        Me.LabelWheelD.Location = New System.Drawing.Point(210, 75)
        Me.LabelWheelD.Name = "LabelWheelD"
        Me.LabelWheelD.Size = New System.Drawing.Size(90, 13)
        Me.LabelWheelD.TabIndex = 18
        Me.LabelWheelD.Text = "Wheel diameter"
        '
        'TXT_WheelD
        '
        Me.TXT_WheelD.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_WheelD.Id = "d2b1c156-26d1-4b83-8dd5-7f69754f2db8"
        Me.TXT_WheelD.LabelText = ""
        Me.TXT_WheelD.Location = New System.Drawing.Point(310, 71)
        Me.TXT_WheelD.Name = "TXT_WheelD"
        Me.TXT_WheelD.Size = New System.Drawing.Size(50, 21)
        Me.TXT_WheelD.TabIndex = 19
        Me.TXT_WheelD.TextEditorWidth = 44
        '
        'LAB_UL7
        '
        Me.LAB_UL7.AutoSize = True
        Me.LAB_UL7.Location = New System.Drawing.Point(366, 75)
        Me.LAB_UL7.Name = "LAB_UL7"
        Me.LAB_UL7.Size = New System.Drawing.Size(30, 13)
        Me.LAB_UL7.TabIndex = 20
        Me.LAB_UL7.Text = ""
        '
        'LabelWheelT
        '
        Me.LabelWheelT.AutoSize = True
        Me.LabelWheelT.Location = New System.Drawing.Point(210, 102)
        Me.LabelWheelT.Name = "LabelWheelT"
        Me.LabelWheelT.Size = New System.Drawing.Size(90, 13)
        Me.LabelWheelT.TabIndex = 21
        Me.LabelWheelT.Text = "Wheel width"
        '
        'TXT_WheelT
        '
        Me.TXT_WheelT.BackColor = System.Drawing.SystemColors.Window
        Me.TXT_WheelT.Id = "f1445efd-89db-45c2-acc0-18f10387ca76"
        Me.TXT_WheelT.LabelText = ""
        Me.TXT_WheelT.Location = New System.Drawing.Point(310, 98)
        Me.TXT_WheelT.Name = "TXT_WheelT"
        Me.TXT_WheelT.Size = New System.Drawing.Size(50, 21)
        Me.TXT_WheelT.TabIndex = 22
        Me.TXT_WheelT.TextEditorWidth = 44
        '
        'LAB_UL8
        '
        Me.LAB_UL8.AutoSize = True
        Me.LAB_UL8.Location = New System.Drawing.Point(366, 102)
        Me.LAB_UL8.Name = "LAB_UL8"
        Me.LAB_UL8.Size = New System.Drawing.Size(30, 13)
        Me.LAB_UL8.TabIndex = 23
        Me.LAB_UL8.Text = ""
        '
        'LabelAxles
        '
        Me.LabelAxles.AutoSize = True
        Me.LabelAxles.Location = New System.Drawing.Point(150, 172)
        Me.LabelAxles.Name = "LabelAxles"
        Me.LabelAxles.Size = New System.Drawing.Size(150, 13)
        Me.LabelAxles.TabIndex = 5
        Me.LabelAxles.Text = "Axles"
        '
        'DGR_AX
        '
        Me.DGR_AX.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGR_AX.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_Offset, Me.COL_AWidth, Me.COL_Load, Me.COL_Tandem})
        Me.DGR_AX.RowHeadersWidth = 30
        Me.DGR_AX.Location = New System.Drawing.Point(150, 190)
        Me.DGR_AX.Name = "DGR_AX"
        Me.DGR_AX.Size = New System.Drawing.Size(410, 140)
        Me.DGR_AX.TabIndex = 6
        Me.DGR_AX.AllowUserToAddRows = True
        Me.DGR_AX.AllowUserToDeleteRows = True
        '
        'LabelST
        '
        Me.LabelST.AutoSize = True
        Me.LabelST.Location = New System.Drawing.Point(150, 336)
        Me.LabelST.Name = "LabelST"
        Me.LabelST.Size = New System.Drawing.Size(200, 13)
        Me.LabelST.TabIndex = 7
        Me.LabelST.Text = "Position per stage"
        '
        'DGR_ST
        '
        Me.DGR_ST.AllowUserToAddRows = False
        Me.DGR_ST.AllowUserToDeleteRows = False
        Me.DGR_ST.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGR_ST.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_ACT, Me.COL_X, Me.COL_Y, Me.COL_Z, Me.COL_THETA})
        Me.DGR_ST.RowHeadersWidth = 30
        Me.DGR_ST.Location = New System.Drawing.Point(150, 354)
        Me.DGR_ST.Name = "DGR_ST"
        Me.DGR_ST.Size = New System.Drawing.Size(410, 118)
        Me.DGR_ST.TabIndex = 8
        '
        'BTNOk
        '
        Me.BTNOk.Location = New System.Drawing.Point(436, 480)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(58, 23)
        Me.BTNOk.TabIndex = 9
        Me.BTNOk.Text = "OK"
        Me.BTNOk.UseVisualStyleBackColor = True
        '
        'BTNCancel
        '
        Me.BTNCancel.Location = New System.Drawing.Point(502, 480)
        Me.BTNCancel.Name = "BTNCancel"
        Me.BTNCancel.Size = New System.Drawing.Size(58, 23)
        Me.BTNCancel.TabIndex = 10
        Me.BTNCancel.Text = "Cancel"
        Me.BTNCancel.CausesValidation = False
        Me.BTNCancel.UseVisualStyleBackColor = True
        '
        'COL_Offset
        '
        Me.COL_Offset.HeaderText = "Offset from previous axle"
        Me.COL_Offset.Name = "COL_Offset"
        Me.COL_Offset.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_Offset.Width = 100
        '
        'COL_AWidth
        '
        Me.COL_AWidth.HeaderText = "Axle width"
        Me.COL_AWidth.Name = "COL_AWidth"
        Me.COL_AWidth.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_AWidth.Width = 90
        '
        'COL_Load
        '
        Me.COL_Load.HeaderText = "Axle load"
        Me.COL_Load.Name = "COL_Load"
        Me.COL_Load.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_Load.Width = 90
        '
        'COL_Tandem
        '
        Me.COL_Tandem.FalseValue = "0"
        Me.COL_Tandem.HeaderText = "Tandem"
        Me.COL_Tandem.IndeterminateValue = "-1"
        Me.COL_Tandem.Name = "COL_Tandem"
        Me.COL_Tandem.TrueValue = "1"
        Me.COL_Tandem.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_Tandem.Width = 60
        '
        'COL_ACT
        '
        Me.COL_ACT.FalseValue = "0"
        Me.COL_ACT.HeaderText = "Active"
        Me.COL_ACT.IndeterminateValue = "-1"
        Me.COL_ACT.Name = "COL_ACT"
        Me.COL_ACT.TrueValue = "1"
        Me.COL_ACT.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_ACT.Width = 50
        '
        'COL_X
        '
        Me.COL_X.HeaderText = "X"
        Me.COL_X.Name = "COL_X"
        Me.COL_X.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_X.Width = 70
        '
        'COL_Y
        '
        Me.COL_Y.HeaderText = "Y"
        Me.COL_Y.Name = "COL_Y"
        Me.COL_Y.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_Y.Width = 70
        '
        'COL_Z
        '
        Me.COL_Z.HeaderText = "Z"
        Me.COL_Z.Name = "COL_Z"
        Me.COL_Z.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_Z.Width = 70
        '
        'COL_THETA
        '
        Me.COL_THETA.HeaderText = "Rotation (deg.)"
        Me.COL_THETA.Name = "COL_THETA"
        Me.COL_THETA.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.COL_THETA.Width = 90
        '
        'FormFrameSkinner1
        '
        Me.FormFrameSkinner1.Form = Me
        '
        'FRM_Vehicles
        '
        Me.AcceptButton = Me.BTNOk
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.BTNCancel
        Me.ClientSize = New System.Drawing.Size(568, 511)
        Me.Controls.Add(Me.LabelItems)
        Me.Controls.Add(Me.LST_Items)
        Me.Controls.Add(Me.LabelName)
        Me.Controls.Add(Me.TXT_Name)
        Me.Controls.Add(Me.GRB_Dim)
        Me.Controls.Add(Me.LabelAxles)
        Me.Controls.Add(Me.DGR_AX)
        Me.Controls.Add(Me.LabelST)
        Me.Controls.Add(Me.DGR_ST)
        Me.Controls.Add(Me.BTNOk)
        Me.Controls.Add(Me.BTNCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_Vehicles"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Vehicles"
        CType(Me.ErrorProvider1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGR_AX, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.DGR_ST, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GRB_Dim.ResumeLayout(False)
        Me.GRB_Dim.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents LabelItems As System.Windows.Forms.Label
    Friend WithEvents LST_Items As System.Windows.Forms.ListBox
    Friend WithEvents LabelName As System.Windows.Forms.Label
    Friend WithEvents TXT_Name As Elegant.Ui.TextBox
    Friend WithEvents GRB_Dim As System.Windows.Forms.GroupBox
    Friend WithEvents LabelWidth As System.Windows.Forms.Label
    Friend WithEvents TXT_Width As Elegant.Ui.TextBox
    Friend WithEvents LAB_UL1 As System.Windows.Forms.Label
    Friend WithEvents LabelHeight As System.Windows.Forms.Label
    Friend WithEvents TXT_Height As Elegant.Ui.TextBox
    Friend WithEvents LAB_UL2 As System.Windows.Forms.Label
    Friend WithEvents LabelLstart As System.Windows.Forms.Label
    Friend WithEvents TXT_Lstart As Elegant.Ui.TextBox
    Friend WithEvents LAB_UL3 As System.Windows.Forms.Label
    Friend WithEvents LabelLend As System.Windows.Forms.Label
    Friend WithEvents TXT_Lend As Elegant.Ui.TextBox
    Friend WithEvents LAB_UL4 As System.Windows.Forms.Label
    Friend WithEvents LabelLfront As System.Windows.Forms.Label
    Friend WithEvents TXT_Lfront As Elegant.Ui.TextBox
    Friend WithEvents LAB_UL5 As System.Windows.Forms.Label
    Friend WithEvents LabelLtract As System.Windows.Forms.Label
    Friend WithEvents TXT_Ltract As Elegant.Ui.TextBox
    Friend WithEvents LAB_UL6 As System.Windows.Forms.Label
    Friend WithEvents LabelWheelD As System.Windows.Forms.Label
    Friend WithEvents TXT_WheelD As Elegant.Ui.TextBox
    Friend WithEvents LAB_UL7 As System.Windows.Forms.Label
    Friend WithEvents LabelWheelT As System.Windows.Forms.Label
    Friend WithEvents TXT_WheelT As Elegant.Ui.TextBox
    Friend WithEvents LAB_UL8 As System.Windows.Forms.Label
    Friend WithEvents LabelAxles As System.Windows.Forms.Label
    Friend WithEvents DGR_AX As System.Windows.Forms.DataGridView
    Friend WithEvents LabelST As System.Windows.Forms.Label
    Friend WithEvents DGR_ST As System.Windows.Forms.DataGridView
    Friend WithEvents BTNOk As System.Windows.Forms.Button
    Friend WithEvents BTNCancel As System.Windows.Forms.Button
    Friend WithEvents COL_Offset As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_AWidth As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_Load As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_Tandem As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents COL_ACT As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents COL_X As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_Y As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_Z As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_THETA As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents FormFrameSkinner1 As Elegant.Ui.FormFrameSkinner
End Class
