<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_Crews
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
        Me.Panel1 = New Elegant.Ui.Panel()
        Me.BTNCancel = New Elegant.Ui.Button()
        Me.BTNOk = New Elegant.Ui.Button()
        Me.FormFrameSkinner1 = New Elegant.Ui.FormFrameSkinner()
        Me.CBX_SubCrew = New Elegant.Ui.ComboBox()
        Me.LAB_Average = New Elegant.Ui.Label()
        Me.GRB_Crews = New System.Windows.Forms.GroupBox()
        Me.DGV_Crews = New System.Windows.Forms.DataGridView()
        Me.COL_ID = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_Name = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_DES = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_UN = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_PROD = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_INST = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_MAT = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.COL_N = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.BTN_Remove = New Elegant.Ui.Button()
        Me.GRB_Database = New System.Windows.Forms.GroupBox()
        Me.DGR_Database = New System.Windows.Forms.DataGrid()
        Me.BTN_OpenDatabase = New Elegant.Ui.Button()
        Me.BTN_Add = New Elegant.Ui.Button()
        Me.Panel1.SuspendLayout()
        Me.GRB_Crews.SuspendLayout()
        CType(Me.DGV_Crews, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GRB_Database.SuspendLayout()
        CType(Me.DGR_Database, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.BTNCancel)
        Me.Panel1.Controls.Add(Me.BTNOk)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Bottom
        Me.Panel1.Id = "c6a2e8d1-5b7f-4e39-9a10-8f2d4c6b1e01"
        Me.Panel1.Location = New System.Drawing.Point(0, 532)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(784, 29)
        Me.Panel1.TabIndex = 4
        Me.Panel1.Text = "Panel1"
        '
        'BTNCancel
        '
        Me.BTNCancel.CausesValidation = False
        Me.BTNCancel.Id = "c6a2e8d1-5b7f-4e39-9a10-8f2d4c6b1e02"
        Me.BTNCancel.Location = New System.Drawing.Point(704, 3)
        Me.BTNCancel.Name = "BTNCancel"
        Me.BTNCancel.Size = New System.Drawing.Size(75, 23)
        Me.BTNCancel.TabIndex = 1
        Me.BTNCancel.Text = "Cancel"
        '
        'BTNOk
        '
        Me.BTNOk.Id = "c6a2e8d1-5b7f-4e39-9a10-8f2d4c6b1e03"
        Me.BTNOk.Location = New System.Drawing.Point(624, 3)
        Me.BTNOk.Name = "BTNOk"
        Me.BTNOk.Size = New System.Drawing.Size(75, 23)
        Me.BTNOk.TabIndex = 0
        Me.BTNOk.Text = "OK"
        '
        'FormFrameSkinner1
        '
        Me.FormFrameSkinner1.Form = Me
        '
        'CBX_SubCrew
        '
        Me.CBX_SubCrew.Editable = False
        Me.CBX_SubCrew.FormattingEnabled = False
        Me.CBX_SubCrew.Id = "c6a2e8d1-5b7f-4e39-9a10-8f2d4c6b1e04"
        Me.CBX_SubCrew.LabelText = "Activity"
        Me.CBX_SubCrew.Location = New System.Drawing.Point(10, 10)
        Me.CBX_SubCrew.Name = "CBX_SubCrew"
        Me.CBX_SubCrew.Size = New System.Drawing.Size(380, 21)
        Me.CBX_SubCrew.TabIndex = 0
        Me.CBX_SubCrew.TextEditorWidth = 300
        '
        'LAB_Average
        '
        Me.LAB_Average.Location = New System.Drawing.Point(410, 12)
        Me.LAB_Average.Name = "LAB_Average"
        Me.LAB_Average.Size = New System.Drawing.Size(364, 18)
        Me.LAB_Average.TabIndex = 1
        Me.LAB_Average.Text = "Average unit cost of the activity:"
        '
        'GRB_Crews
        '
        Me.GRB_Crews.Controls.Add(Me.DGV_Crews)
        Me.GRB_Crews.Controls.Add(Me.BTN_Remove)
        Me.GRB_Crews.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Crews.Location = New System.Drawing.Point(10, 40)
        Me.GRB_Crews.Name = "GRB_Crews"
        Me.GRB_Crews.Size = New System.Drawing.Size(764, 220)
        Me.GRB_Crews.TabIndex = 2
        Me.GRB_Crews.TabStop = False
        Me.GRB_Crews.Text = "Crews of the activity"
        '
        'DGV_Crews
        '
        Me.DGV_Crews.AllowUserToAddRows = False
        Me.DGV_Crews.AllowUserToDeleteRows = False
        Me.DGV_Crews.BackgroundColor = System.Drawing.Color.White
        Me.DGV_Crews.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DGV_Crews.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.COL_ID, Me.COL_Name, Me.COL_DES, Me.COL_UN, Me.COL_PROD, Me.COL_INST, Me.COL_MAT, Me.COL_N})
        Me.DGV_Crews.Location = New System.Drawing.Point(8, 18)
        Me.DGV_Crews.MultiSelect = False
        Me.DGV_Crews.Name = "DGV_Crews"
        Me.DGV_Crews.RowHeadersWidth = 24
        Me.DGV_Crews.Size = New System.Drawing.Size(748, 164)
        Me.DGV_Crews.TabIndex = 0
        '
        'COL_ID
        '
        Me.COL_ID.HeaderText = "ID"
        Me.COL_ID.Name = "COL_ID"
        Me.COL_ID.ReadOnly = True
        Me.COL_ID.Width = 90
        '
        'COL_Name
        '
        Me.COL_Name.HeaderText = "Name"
        Me.COL_Name.Name = "COL_Name"
        Me.COL_Name.ReadOnly = True
        Me.COL_Name.Width = 200
        '
        'COL_DES
        '
        Me.COL_DES.HeaderText = "Description"
        Me.COL_DES.Name = "COL_DES"
        Me.COL_DES.ReadOnly = True
        Me.COL_DES.Width = 80
        '
        'COL_UN
        '
        Me.COL_UN.HeaderText = "Unit"
        Me.COL_UN.Name = "COL_UN"
        Me.COL_UN.ReadOnly = True
        Me.COL_UN.Width = 50
        '
        'COL_PROD
        '
        Me.COL_PROD.HeaderText = "Production (units/day)"
        Me.COL_PROD.Name = "COL_PROD"
        Me.COL_PROD.Width = 80
        '
        'COL_INST
        '
        Me.COL_INST.HeaderText = "Installation cost (per unit)"
        Me.COL_INST.Name = "COL_INST"
        Me.COL_INST.Width = 80
        '
        'COL_MAT
        '
        Me.COL_MAT.HeaderText = "Material cost (per unit)"
        Me.COL_MAT.Name = "COL_MAT"
        Me.COL_MAT.Width = 80
        '
        'COL_N
        '
        Me.COL_N.HeaderText = "Number of crews"
        Me.COL_N.Name = "COL_N"
        Me.COL_N.Width = 60
        '
        'BTN_Remove
        '
        Me.BTN_Remove.Id = "c6a2e8d1-5b7f-4e39-9a10-8f2d4c6b1e05"
        Me.BTN_Remove.Location = New System.Drawing.Point(636, 188)
        Me.BTN_Remove.Name = "BTN_Remove"
        Me.BTN_Remove.Size = New System.Drawing.Size(120, 23)
        Me.BTN_Remove.TabIndex = 1
        Me.BTN_Remove.Text = "Remove crew"
        '
        'GRB_Database
        '
        Me.GRB_Database.Controls.Add(Me.DGR_Database)
        Me.GRB_Database.Controls.Add(Me.BTN_OpenDatabase)
        Me.GRB_Database.Controls.Add(Me.BTN_Add)
        Me.GRB_Database.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.GRB_Database.Location = New System.Drawing.Point(10, 266)
        Me.GRB_Database.Name = "GRB_Database"
        Me.GRB_Database.Size = New System.Drawing.Size(764, 260)
        Me.GRB_Database.TabIndex = 3
        Me.GRB_Database.TabStop = False
        Me.GRB_Database.Text = "Crew database"
        '
        'DGR_Database
        '
        Me.DGR_Database.AllowSorting = False
        Me.DGR_Database.CaptionVisible = False
        Me.DGR_Database.DataMember = ""
        Me.DGR_Database.HeaderForeColor = System.Drawing.SystemColors.ControlText
        Me.DGR_Database.Location = New System.Drawing.Point(8, 18)
        Me.DGR_Database.Name = "DGR_Database"
        Me.DGR_Database.ReadOnly = True
        Me.DGR_Database.Size = New System.Drawing.Size(748, 205)
        Me.DGR_Database.TabIndex = 0
        '
        'BTN_OpenDatabase
        '
        Me.BTN_OpenDatabase.Id = "c6a2e8d1-5b7f-4e39-9a10-8f2d4c6b1e06"
        Me.BTN_OpenDatabase.Location = New System.Drawing.Point(8, 229)
        Me.BTN_OpenDatabase.Name = "BTN_OpenDatabase"
        Me.BTN_OpenDatabase.Size = New System.Drawing.Size(150, 23)
        Me.BTN_OpenDatabase.TabIndex = 1
        Me.BTN_OpenDatabase.Text = "Open crew database..."
        '
        'BTN_Add
        '
        Me.BTN_Add.Id = "c6a2e8d1-5b7f-4e39-9a10-8f2d4c6b1e07"
        Me.BTN_Add.Location = New System.Drawing.Point(586, 229)
        Me.BTN_Add.Name = "BTN_Add"
        Me.BTN_Add.Size = New System.Drawing.Size(170, 23)
        Me.BTN_Add.TabIndex = 2
        Me.BTN_Add.Text = "Add crew to the activity"
        '
        'FRM_Crews
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(784, 561)
        Me.Controls.Add(Me.CBX_SubCrew)
        Me.Controls.Add(Me.LAB_Average)
        Me.Controls.Add(Me.GRB_Crews)
        Me.Controls.Add(Me.GRB_Database)
        Me.Controls.Add(Me.Panel1)
        Me.ForeColor = System.Drawing.Color.FromArgb(CType(CType(21, Byte), Integer), CType(CType(66, Byte), Integer), CType(CType(139, Byte), Integer))
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FRM_Crews"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Crews"
        Me.Panel1.ResumeLayout(False)
        Me.GRB_Crews.ResumeLayout(False)
        CType(Me.DGV_Crews, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GRB_Database.ResumeLayout(False)
        CType(Me.DGR_Database, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents Panel1 As Elegant.Ui.Panel
    Friend WithEvents BTNCancel As Elegant.Ui.Button
    Friend WithEvents BTNOk As Elegant.Ui.Button
    Friend WithEvents FormFrameSkinner1 As Elegant.Ui.FormFrameSkinner
    Friend WithEvents CBX_SubCrew As Elegant.Ui.ComboBox
    Friend WithEvents LAB_Average As Elegant.Ui.Label
    Friend WithEvents GRB_Crews As System.Windows.Forms.GroupBox
    Friend WithEvents DGV_Crews As System.Windows.Forms.DataGridView
    Friend WithEvents COL_ID As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_Name As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_DES As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_UN As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_PROD As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_INST As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_MAT As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_N As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents BTN_Remove As Elegant.Ui.Button
    Friend WithEvents GRB_Database As System.Windows.Forms.GroupBox
    Friend WithEvents DGR_Database As System.Windows.Forms.DataGrid
    Friend WithEvents BTN_OpenDatabase As Elegant.Ui.Button
    Friend WithEvents BTN_Add As Elegant.Ui.Button

End Class
