Partial Public Class FRM_Wizard
    Inherits System.Windows.Forms.Form

    Friend WithEvents RB_STR_Italian_08 As Elegant.Ui.RadioButton
    Friend WithEvents GRB_ClassicalMethods As System.Windows.Forms.GroupBox
    Friend WithEvents CBX_Classical As System.Windows.Forms.ComboBox
    Friend WithEvents GRB_WallSections As System.Windows.Forms.GroupBox
    Friend WithEvents Label44 As System.Windows.Forms.Label
    Friend WithEvents CBX_WallSections As System.Windows.Forms.ComboBox
    Friend WithEvents CHK_UseExistingWall As System.Windows.Forms.CheckBox
    Friend WithEvents CBX_TiebackFreeLength As System.Windows.Forms.ComboBox
    Friend WithEvents LAB_TBFR As System.Windows.Forms.Label
    Friend WithEvents RB_Cantilever As Elegant.Ui.RadioButton
    Friend WithEvents COL_D As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_Hexc As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents COL_ELEV As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents PictureBox3 As System.Windows.Forms.PictureBox
    Friend WithEvents Label46 As System.Windows.Forms.Label
    Friend WithEvents Label45 As System.Windows.Forms.Label
    Friend WithEvents CHK_ModelHalf As Elegant.Ui.RadioButton
    Friend WithEvents CHK_UseRight As Elegant.Ui.RadioButton
    Friend WithEvents PAN_Tiebacks As System.Windows.Forms.Panel
    Friend WithEvents PAN_Springs As System.Windows.Forms.Panel
    Friend WithEvents PAN_hNextStage As System.Windows.Forms.Panel

    Public Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement)
        MyBase.New()
        MyW11 = New ModMain.Wall(0) {}
        InitVals = True
        MySPIndex = 0
        SheetPileChanged = False
        GridsAreUpdatingB = False
        FormIsUpdating = True

        'Questa chiamata richiesta dalla finestra di progettazione.
        InitializeComponent()
        InitFormLocale()

        'Aggiungere le eventuali istruzioni di inizializzazione dopo la chiamata a InitializeComponent()
        Dim xMLE As Xml.XmlElement, Frm As Form = Me
        xMLE = MOD_Localization.AddControlFormToXml(Frm, xDoc, node)
    End Sub

    Public Sub New(ByVal nsectionCur1 As Integer)
        MyBase.New()
        MyW11 = New ModMain.Wall(0) {}
        InitVals = True
        MySPIndex = 0
        SheetPileChanged = False
        GridsAreUpdatingB = False
        FormIsUpdating = True
        Try

            'Questa chiamata richiesta da Progettazione.
            InitializeComponent()
            InitFormLocale()
            nSectionCur = nsectionCur1
            nSectionCur = MOD_DesignSections.GetMyDSparent(DesignSections, nSectionCur)


            If DesignSections.GetUpperBound(0) = 0 Then
                Me.EfgGroupBox2.Enabled = True
            Else
                Me.EfgGroupBox2.Enabled = False
            End If

            UpdateShapeLists()


            MyW1 = DesignSections(nSectionCur).MyWall(0)

            MyUnitSystem0 = DesignSections(nSectionCur).ProjectInfo.UnitSystem

            Initialize_Wiz(MyUnitSystem0)

            'Analysis Assumptions
            If DesignSections(nSectionCur).Stages(0).UseConventional = True And DesignSections(nSectionCur).Stages(0).UseSprings = False Then
                Me.RB_Conventional.Checked = True
            ElseIf DesignSections(nSectionCur).Stages(0).UseConventional = False And DesignSections(nSectionCur).Stages(0).UseSprings = True Then
                Me.RB_Paratie.Checked = True
            Else
                Me.RB_AnalysisBoth.Checked = True
            End If


            CBX_Classical.SelectedIndex = 0
            TXT_h2B.Text = (0.5)
            Select Case DesignSections(nSectionCur).ProjectInfo.UnitSystem

                Case 1
                    RB_English.Checked = True
                    If DesignSections.GetUpperBound(0) > 0 Then
                        RB_Metric.Enabled = False
                        RB_Metric3.Enabled = False
                        RB_Metric2.Enabled = False
                        RB_Metric1.Enabled = False
                        RB_Metric4.Enabled = False
                    End If
                    TXT_h2B.Text = (2)
                Case 2
                    RB_Metric.Checked = True
                    If DesignSections.GetUpperBound(0) > 0 Then
                        RB_English.Enabled = False
                        RB_Metric3.Enabled = False
                        RB_Metric2.Enabled = False
                        RB_Metric1.Enabled = False
                        RB_Metric4.Enabled = False
                    End If

                Case 5
                    RB_Metric3.Checked = True
                    If DesignSections.GetUpperBound(0) > 0 Then
                        RB_English.Enabled = False
                        RB_Metric.Enabled = False
                        RB_Metric2.Enabled = False
                        RB_Metric1.Enabled = False
                        RB_Metric4.Enabled = False
                    End If
                Case 4
                    RB_Metric2.Checked = True
                    If DesignSections.GetUpperBound(0) > 0 Then
                        RB_English.Enabled = False
                        RB_Metric.Enabled = False
                        RB_Metric3.Enabled = False
                        RB_Metric1.Enabled = False
                        RB_Metric4.Enabled = False
                    End If


                Case 3
                    RB_Metric1.Checked = True
                    If DesignSections.GetUpperBound(0) > 0 Then
                        RB_English.Enabled = False
                        RB_Metric.Enabled = False
                        RB_Metric3.Enabled = False
                        RB_Metric2.Enabled = False
                        RB_Metric4.Enabled = False
                    End If
                Case 6
                    RB_Metric4.Checked = True
                    If DesignSections.GetUpperBound(0) > 0 Then
                        RB_English.Enabled = False
                        RB_Metric.Enabled = False
                        RB_Metric3.Enabled = False
                        RB_Metric2.Enabled = False
                        RB_Metric1.Enabled = False
                    End If
            End Select
            RB_Tieback.Checked = True
            RB_SUP_EL2.Checked = True
            EFG_SUP1.Visible = False
            EFG_SUP2.Visible = True
            EFG_SUP2.Location = EFG_SUP1.Location


            Try
                DGR.Rows.Add(1)
                DGR.Item(0, 0).Value = (2)
                DGR.Item(1, 0).Value = (2.5)

            Catch ex As Exception

            End Try
            Dim i As Integer
            For i = 0 To SoilCodes.GetUpperBound(0)
                CBX_SoilCode.Items.Add(SoilCodes(i).Name)
            Next
            CBX_SoilCode.SelectedIndex = 2
            Try
                Dim G As Integer = Tiebacks.GetUpperBound(0)
                Me.CBX_Index.Items.Clear()
                For i = 0 To G
                    Me.CBX_Index.Items.Add(Tiebacks(i).Name)
                Next
                Me.CBX_Index.SelectedIndex = 0
            Catch ex As Exception

            End Try

            Try

                Me.CBX_TiebackFreeLength.SelectedIndex = 0
                If DesignSections(nsectionCur1).AutoTiebackMethod = 0 Or DesignSections(nsectionCur1).AutoTiebackMethod = 1 Then
                    Me.CBX_TiebackFreeLength.SelectedIndex = DesignSections(nsectionCur1).AutoTiebackMethod + 1
                End If
            Catch ex As Exception

            End Try

            If UseCodeMode Then
                Me.EfgGroupBox4.Enabled = False
                Me.EfgGroupBox3.Enabled = False

            End If
            Try


                For i = 0 To WallSections.GetUpperBound(0)
                    Me.CBX_WallSections.Items.Add(WallSections(i).Name)
                Next
                Me.CBX_WallSections.SelectedIndex = DesignSections(nsectionCur1).MyWallIndex(0)
            Catch ex As Exception
                Me.GRB_WallSections.Enabled = False


            End Try
            If LangNumber = 1 Then

                Me.RB_Cantilever.Text = "Mensola"

            End If
            FormIsUpdating = False
            Me.ShowDialog()
            Me.Dispose()
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

#Region " Windows Form Designer generated code "
    Friend WithEvents TabPage1 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage2 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage3 As System.Windows.Forms.TabPage
    Friend WithEvents TabPage4 As System.Windows.Forms.TabPage
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents TabPage5 As System.Windows.Forms.TabPage
    Friend WithEvents PictureBox2 As System.Windows.Forms.PictureBox
    Friend WithEvents TabPage6 As System.Windows.Forms.TabPage
    Friend WithEvents CBX_SheetPile1 As System.Windows.Forms.ComboBox
    Friend WithEvents CBX_SoldierPile1 As System.Windows.Forms.ComboBox
    Friend WithEvents PBX_WallType As System.Windows.Forms.PictureBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents GRB_2 As System.Windows.Forms.GroupBox
    Friend WithEvents CBX_Index As System.Windows.Forms.ComboBox
    Friend WithEvents GRB_1 As System.Windows.Forms.GroupBox
    Friend WithEvents PBX_Supports As System.Windows.Forms.PictureBox
    Friend WithEvents ImageList111 As System.Windows.Forms.ImageList
    Friend WithEvents ImageList_Structures2 As System.Windows.Forms.ImageList
    Friend WithEvents GRB_6 As System.Windows.Forms.GroupBox
    Friend WithEvents GRB_5 As System.Windows.Forms.GroupBox
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents PBX_Tie_Setback As System.Windows.Forms.PictureBox
    Friend WithEvents LAB_AngleB As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents ErrorProvider1 As System.Windows.Forms.ErrorProvider
    Friend WithEvents Label15 As System.Windows.Forms.Label
#End Region


End Class
