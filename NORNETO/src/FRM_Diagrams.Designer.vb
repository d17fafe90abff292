<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FRM_Diagrams
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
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

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.FormFrameSkinner1 = New Elegant.Ui.FormFrameSkinner()
        Me.splitter = New System.Windows.Forms.SplitContainer()
        Me.boxDiagram = New System.Windows.Forms.ComboBox()
        Me.listElements = New System.Windows.Forms.ListView()
        Me.listStages = New System.Windows.Forms.ListView()
        Me.lblElements = New Elegant.Ui.Label()
        Me.listDesignSections = New System.Windows.Forms.ListView()
        Me.lblDiagram = New Elegant.Ui.Label()
        Me.lvlType = New Elegant.Ui.Label()
        Me.lblStages = New Elegant.Ui.Label()
        Me.boxType = New System.Windows.Forms.ComboBox()
        Me.lblDesignSections = New Elegant.Ui.Label()
        Me.graph = New correlationControl.CorrelationValuePicker()
        Me.splitter.Panel1.SuspendLayout()
        Me.splitter.Panel2.SuspendLayout()
        Me.splitter.SuspendLayout()
        Me.SuspendLayout()
        '
        'FormFrameSkinner1
        '
        Me.FormFrameSkinner1.Form = Me
        '
        'splitter
        '
        Me.splitter.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.splitter.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.splitter.ImeMode = System.Windows.Forms.ImeMode.NoControl
        Me.splitter.Location = New System.Drawing.Point(0, 0)
        Me.splitter.Name = "splitter"
        '
        'splitter.Panel1
        '
        Me.splitter.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(213, Byte), Integer), CType(CType(228, Byte), Integer), CType(CType(242, Byte), Integer))
        Me.splitter.Panel1.Controls.Add(Me.boxDiagram)
        Me.splitter.Panel1.Controls.Add(Me.listElements)
        Me.splitter.Panel1.Controls.Add(Me.listStages)
        Me.splitter.Panel1.Controls.Add(Me.lblElements)
        Me.splitter.Panel1.Controls.Add(Me.listDesignSections)
        Me.splitter.Panel1.Controls.Add(Me.lblDiagram)
        Me.splitter.Panel1.Controls.Add(Me.lvlType)
        Me.splitter.Panel1.Controls.Add(Me.lblStages)
        Me.splitter.Panel1.Controls.Add(Me.boxType)
        Me.splitter.Panel1.Controls.Add(Me.lblDesignSections)
        '
        'splitter.Panel2
        '
        Me.splitter.Panel2.Controls.Add(Me.graph)
        Me.splitter.Size = New System.Drawing.Size(984, 564)
        Me.splitter.SplitterDistance = 180
        Me.splitter.TabIndex = 4
        '
        'boxDiagram
        '
        Me.boxDiagram.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.boxDiagram.AutoCompleteMode = System.Windows.Forms.AutoCompleteMode.SuggestAppend
        Me.boxDiagram.FormattingEnabled = True
        Me.boxDiagram.Items.AddRange(New Object() {"Wall", "Surface", "Stability", "Supports", "Clough 1989"})
        Me.boxDiagram.Location = New System.Drawing.Point(9, 25)
        Me.boxDiagram.Name = "boxDiagram"
        Me.boxDiagram.Size = New System.Drawing.Size(163, 21)
        Me.boxDiagram.TabIndex = 1
        Me.boxDiagram.Text = "Wall"
        '
        'listElements
        '
        Me.listElements.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.listElements.CheckBoxes = True
        Me.listElements.FullRowSelect = True
        Me.listElements.Location = New System.Drawing.Point(9, 421)
        Me.listElements.MultiSelect = False
        Me.listElements.Name = "listElements"
        Me.listElements.Size = New System.Drawing.Size(163, 134)
        Me.listElements.TabIndex = 13
        Me.listElements.UseCompatibleStateImageBehavior = False
        Me.listElements.View = System.Windows.Forms.View.List
        '
        'listStages
        '
        Me.listStages.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.listStages.CheckBoxes = True
        Me.listStages.Location = New System.Drawing.Point(9, 263)
        Me.listStages.Name = "listStages"
        Me.listStages.Size = New System.Drawing.Size(163, 139)
        Me.listStages.TabIndex = 14
        Me.listStages.UseCompatibleStateImageBehavior = False
        Me.listStages.View = System.Windows.Forms.View.List
        '
        'lblElements
        '
        Me.lblElements.Id = "6c076550-e0d7-45df-9900-70d8ec3a667b"
        Me.lblElements.Location = New System.Drawing.Point(9, 405)
        Me.lblElements.Name = "lblElements"
        Me.lblElements.Size = New System.Drawing.Size(32, 13)
        Me.lblElements.TabIndex = 8
        Me.lblElements.Text = "Walls"
        '
        'listDesignSections
        '
        Me.listDesignSections.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.listDesignSections.CheckBoxes = True
        Me.listDesignSections.Location = New System.Drawing.Point(9, 105)
        Me.listDesignSections.Name = "listDesignSections"
        Me.listDesignSections.Size = New System.Drawing.Size(163, 139)
        Me.listDesignSections.TabIndex = 15
        Me.listDesignSections.UseCompatibleStateImageBehavior = False
        Me.listDesignSections.View = System.Windows.Forms.View.List
        '
        'lblDiagram
        '
        Me.lblDiagram.Id = "3c1f682a-d462-4cbf-8055-be06788870b0"
        Me.lblDiagram.Location = New System.Drawing.Point(9, 9)
        Me.lblDiagram.Name = "lblDiagram"
        Me.lblDiagram.Size = New System.Drawing.Size(39, 13)
        Me.lblDiagram.TabIndex = 0
        Me.lblDiagram.Text = "Diagram"
        '
        'lvlType
        '
        Me.lvlType.Id = "1df4e7c4-c4e0-4f4f-8b16-b2da05c5c537"
        Me.lvlType.Location = New System.Drawing.Point(9, 49)
        Me.lvlType.Name = "lvlType"
        Me.lvlType.Size = New System.Drawing.Size(32, 13)
        Me.lvlType.TabIndex = 2
        Me.lvlType.Text = "Type"
        '
        'lblStages
        '
        Me.lblStages.Id = "10267b27-6988-4708-9bce-3ec40812e62a"
        Me.lblStages.Location = New System.Drawing.Point(9, 247)
        Me.lblStages.Name = "lblStages"
        Me.lblStages.Size = New System.Drawing.Size(33, 13)
        Me.lblStages.TabIndex = 6
        Me.lblStages.Text = "Stages"
        '
        'boxType
        '
        Me.boxType.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.boxType.FormattingEnabled = True
        Me.boxType.Location = New System.Drawing.Point(9, 65)
        Me.boxType.Name = "boxType"
        Me.boxType.Size = New System.Drawing.Size(163, 21)
        Me.boxType.TabIndex = 3
        '
        'lblDesignSections
        '
        Me.lblDesignSections.Id = "9324dbd0-fb21-4889-971c-17b711354f1d"
        Me.lblDesignSections.Location = New System.Drawing.Point(9, 89)
        Me.lblDesignSections.Name = "lblDesignSections"
        Me.lblDesignSections.Size = New System.Drawing.Size(77, 13)
        Me.lblDesignSections.TabIndex = 5
        Me.lblDesignSections.Text = "Design Sections"
        '
        'graph
        '
        Me.graph.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.graph.CurveSelectorVisible = True
        Me.graph.GraphTitle = ""
        Me.graph.Location = New System.Drawing.Point(0, 0)
        Me.graph.MinimumSize = New System.Drawing.Size(200, 400)
        Me.graph.Name = "graph"
        Me.graph.Size = New System.Drawing.Size(800, 564)
        Me.graph.SymbolSize = 5
        Me.graph.TabIndex = 3
        Me.graph.titleReadOnly = False
        Me.graph.XAxisTitle = ""
        Me.graph.YAxisTitle = ""
        '
        'FRM_Diagrams
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(984, 564)
        Me.Controls.Add(Me.splitter)
        Me.MinimumSize = New System.Drawing.Size(800, 600)
        Me.Name = "FRM_Diagrams"
        Me.ShowIcon = False
        Me.Text = "Diagrams"
        Me.splitter.Panel1.ResumeLayout(False)
        Me.splitter.Panel1.PerformLayout()
        Me.splitter.Panel2.ResumeLayout(False)
        Me.splitter.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents FormFrameSkinner1 As Elegant.Ui.FormFrameSkinner
    Friend WithEvents graph As correlationControl.CorrelationValuePicker
    Friend WithEvents splitter As System.Windows.Forms.SplitContainer
    Friend WithEvents boxDiagram As System.Windows.Forms.ComboBox
    Friend WithEvents listElements As System.Windows.Forms.ListView
    Friend WithEvents listStages As System.Windows.Forms.ListView
    Friend WithEvents lblElements As Elegant.Ui.Label
    Friend WithEvents listDesignSections As System.Windows.Forms.ListView
    Friend WithEvents lblDiagram As Elegant.Ui.Label
    Friend WithEvents lvlType As Elegant.Ui.Label
    Friend WithEvents lblStages As Elegant.Ui.Label
    Friend WithEvents boxType As System.Windows.Forms.ComboBox
    Friend WithEvents lblDesignSections As Elegant.Ui.Label
End Class
