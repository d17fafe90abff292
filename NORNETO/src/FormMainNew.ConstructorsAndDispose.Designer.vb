Partial Class FormMainNew
    Inherits System.Windows.Forms.UserControl

    Friend WithEvents Layer_SendBack As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Layer_BringFront As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Layer_Delete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents Scale As System.Windows.Forms.StatusBarPanel
    Friend WithEvents MNU_Change_Kwu As System.Windows.Forms.MenuItem

    Public Sub New(ByRef xDoc As Xml.XmlDocument, ByRef node As Xml.XmlElement)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()
        Elegant.Ui.RibbonLicenser.LicenseKey = "YOUR-RIBBON-LICENSE-KEY"
        'Add any initialization after the InitializeComponent() call

        AddUserControlToXml(Me, xDoc, node)
        Gen_Act.Tag = 1 'Access to the Select case
        Gen_Deact.Tag = 2
        Gen_Edit1.Tag = 3
        Gen_FromAct.Tag = 4
        Gen_FromDeact.Tag = 5

        Gen_BeforeAct.Tag = 6
        Gen_BeforeDeact.Tag = 7

        Gen_AllAct.Tag = 8
        Gen_AllDeact.Tag = 9
        Gen_FromAct.Text = Gen_Act.Text
        Gen_FromDeact.Text = Gen_Deact.Text
        Gen_BeforeAct.Text = Gen_Act.Text
        Gen_BeforeDeact.Text = Gen_Deact.Text
        Gen_AllAct.Text = Gen_Act.Text
        Gen_AllDeact.Text = Gen_Deact.Text
        PassLanguageToMenus()
        Try
            Dim k As Integer, MaxLoad As Integer
            MaxLoad = DesignSections(nDesignSection).Stages.GetUpperBound(0)
            For k = 0 To MaxLoad

                Me.TBC_Stages.TabPages(k).Text = DesignSections(nDesignSection).Stages(k).Name
            Next k
        Catch ex As Exception

        End Try

    End Sub


    Public Sub New(ByVal nS1 As Integer)
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        nSectionCur = nS1
        SetMissingNamesToToolstrip()
        InitFormLocale()

        ToolTip1.Active = True
        tempSoilNail.IsActive(0) = True


        DefaultDataSeriesSettings(DesignSections(nDesignSection).SurfaceSettings, Color.Black)
        DefaultDataSeriesSettings(DesignSections(nDesignSection).WaterSettings, Color.Blue)
        ReDim PointSelectX(3)
        ReDim PointSelectY(3)

        UpdateTabStagesNow = True
        Try
            Update_TBstages(DesignSections(nSectionCur), Me.TBC_Stages)
        Catch ex As Exception

        End Try
        UpdateTabStagesNow = False

        DesignSections(nSectionCur).UpdateDetectionPathsNow = True
        Try
            DesignSections(nSectionCur).StageCur = DesignSections(nSectionCur).Stages.GetUpperBound(0)
            Me.TBC_Stages.SelectedIndex = DesignSections(nSectionCur).StageCur
        Catch ex As Exception

        End Try
        Try
        Catch ex As Exception

        End Try
        Try
            Me.Text = DesignSections(nSectionCur).Name
        Catch ex As Exception

        End Try

        tempWallElement = New WallElement("new", 0, 0, DesignSections(nSectionCur), 0, 0, -10)
        MTXT_Command.Top = StatusStrip1.Location.Y + 3
        MTXT_Command.Width = Me.Width - 25
        MTXT_Command.Top = StatusStrip1.Top + 3
        DesignSections(nSectionCur).UpdateBitmapsNow = True
        'DRAW INITIAL PROJECT:

        WhatCalledMe = "0: Initial FormMain_New.vb . NEW EVENT"

        Gen_Act.Tag = 1                 'Access to the Select case
        Gen_Deact.Tag = 2
        Gen_Edit1.Tag = 3
        Gen_FromAct.Tag = 4
        Gen_FromDeact.Tag = 5

        Gen_BeforeAct.Tag = 6
        Gen_BeforeDeact.Tag = 7

        Gen_AllAct.Tag = 8
        Gen_AllDeact.Tag = 9
        Gen_FromAct.Text = Gen_Act.Text
        Gen_FromDeact.Text = Gen_Deact.Text
        Gen_BeforeAct.Text = Gen_Act.Text
        Gen_BeforeDeact.Text = Gen_Deact.Text
        Gen_AllAct.Text = Gen_Act.Text
        Gen_AllDeact.Text = Gen_Deact.Text
        PassLanguageToMenus()
        If EnableOnlyTrench Then DeactivateTrenchMenuItems()

        Try
            DrawRoutines123()
            Me.Show()
        Catch ex As Exception
            MsgBox(ex.ToString, , "ERROR DRAWING THE DIALOG")
        End Try


    End Sub

    Private Sub SetMissingNamesToToolstrip()
        Me.MenuItem1.Name = "MenuItem1"
        Me.MenuItem2.Name = "MenuItem2"
        Me.MenuItem3.Name = "MenuItem3"
        Me.MenuItem4.Name = "MenuItem4"

        Me.ActivateSupport.Name = "ActivateSupport"
        Me.DeactivateSupport.Name = "DeactivateSupport"
        Me.EditSupport.Name = "EditSupport"
        Me.PrestressSupport.Name = "PrestressSupport"
        Me.Menu6.Name = "Menu6"
        Me.Menu7.Name = "Menu7"
        Me.ActivateFromStage.Name = "ActivateFromStage"
        Me.DeactivateFromStage.Name = "DeactivateFromStage"
        Me.ActivateBeforeStage.Name = "ActivateBeforeStage"
        Me.DeactivateBeforeStage.Name = "DeactivateBeforeStage"
        Me.ActivateAllStages.Name = "ActivateAllStages"
        Me.DeactivateAllStages.Name = "DeactivateAllStages"
        Me.Menu8.Name = "Menu8"
        Me.EditBoring.Name = "EditBoring"


        Me.MenuItem16.Name = "MenuItem16"
        Me.SUR_Activate.Name = "SUR_Activate"
        Me.SUR_Deactivate.Name = "SUR_Deactivate"
        Me.SUR_Edit.Name = "SUR_Edit"

        Me.SUR_Fr.Name = "SUR_Fr"
        Me.SUR_FromActivate.Name = "SUR_FromActivate"
        Me.SUR_FromDeactivate.Name = "SUR_FromDeactivate"
        Me.SUR_Before.Name = "SUR_Before"
        Me.SUR_BeforeActivate.Name = "SUR_BeforeActivate"
        Me.SUR_BeforeDeactivate.Name = "SUR_BeforeDeactivate"
        Me.SUR_AllActivate.Name = "SUR_AllActivate"
        Me.SUR_AllDeactivate.Name = "SUR_AllDeactivate"
        Me.LineL_Act.Name = "LineL_Act"
        Me.LineL_Deact.Name = "LineL_Deact"
        Me.LineL_Edit.Name = "LineL_Edit"
        Me.LineL_from.Name = "LineL_from"
        Me.LineL_fromAct.Name = "LineL_fromAct"
        Me.LineL_fromDeact.Name = "LineL_fromDeact"
        Me.MenuItem12.Name = "MenuItem12"
        Me.LineL_beforeAct.Name = "LineL_beforeAct"
        Me.LineL_beforeDeact.Name = "LineL_beforeDeact"
        Me.LineL_AllDeact.Name = "LineL_AllDeact"
        Me.LineL_All.Name = "LineL_All"
        Me.LineL_AllAct.Name = "LineL_AllAct"
        Me.MNU_SetLeftEL.Name = "MNU_SetLeftEL"
        Me.MNU_SetRightEL.Name = "MNU_SetRightEL"
        Me.MNU_ResetGlb_Level.Name = "MNU_ResetGlb_Level"
        Me.MenuItem5.Name = "MenuItem5"
        Me.MNU_LeftBench.Name = "MNU_LeftBench"
        Me.MNU_RightBench.Name = "MNU_RightBench"
        Me.MNU_LeftSlope.Name = "MNU_LeftSlope"
        Me.MNU_RightSlope.Name = "MNU_RightSlope"

        Me.Foot_Activate.Name = "Foot_Activate"
        Me.Foot_Deactivate.Name = "Foot_Deactivate"
        Me.Foot_Edit.Name = "Foot_Edit"
        Me.Foot_Fr.Name = "Foot_Fr"
        Me.MenuItem14.Name = "MenuItem14"
        Me.MenuItem18.Name = "MenuItem18"
        Me.Foot_FromActivate.Name = "Foot_FromActivate"
        Me.Foot_FromDeactivate.Name = "Foot_FromDeactivate"
        Me.Foot_BeforeActivate.Name = "Foot_BeforeActivate"
        Me.Foot_BeforeDeactivate.Name = "Foot_BeforeDeactivate"
        Me.Foot_AllActivate.Name = "Foot_AllActivate"
        Me.Foot_AllDeactivate.Name = "Foot_AllDeactivate"
        Me.MNU_Rstat.Name = "MNU_Rstat"
        Me.MenuItem9.Name = "MenuItem9"
        Me.MNU_AddSoilChanges.Name = "MNU_AddSoilChanges"
        Me.MNU_CopyScreen.Name = "MNU_CopyScreen"
        Me.Gen_Act.Name = "Gen_Act"
        Me.Gen_Deact.Name = "Gen_Deact"
        Me.Gen_Edit1.Name = "Gen_Edit1"
        Me.MenuItem10.Name = "MenuItem10"
        Me.MenuItem15.Name = "MenuItem15"
        Me.MenuItem20.Name = "MenuItem20"
    End Sub


    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents X As System.Windows.Forms.StatusBarPanel
    Friend WithEvents Y As System.Windows.Forms.StatusBarPanel
    Friend WithEvents STB As System.Windows.Forms.StatusBar
    Friend WithEvents Command As System.Windows.Forms.StatusBarPanel
    Friend WithEvents MouseIsOver As System.Windows.Forms.StatusBarPanel
    Friend WithEvents ExcavationMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem1 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem2 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem3 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem4 As System.Windows.Forms.MenuItem
    Friend WithEvents Stage As System.Windows.Forms.StatusBarPanel
    Friend WithEvents SupportMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents WallMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents BoringsMenu As System.Windows.Forms.ContextMenu
    Friend WithEvents ActivateSupport As System.Windows.Forms.MenuItem
    Friend WithEvents DeactivateSupport As System.Windows.Forms.MenuItem
    Friend WithEvents EditSupport As System.Windows.Forms.MenuItem
    Friend WithEvents PrestressSupport As System.Windows.Forms.MenuItem
    Friend WithEvents Menu6 As System.Windows.Forms.MenuItem
    Friend WithEvents Menu7 As System.Windows.Forms.MenuItem
    Friend WithEvents ActivateFromStage As System.Windows.Forms.MenuItem


End Class
