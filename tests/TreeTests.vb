Public Class TreeTests

    Public Sub New()
        TestUi.Start()
    End Sub

    ' The tree: a double click on a soil node opens the soil editor on that soil, on a stage's
    ' water node the water editor of that stage, whose OK stores the level of that stage only and
    ' relabels the node; a double click on the Soils group opens nothing.
    <Fact>
    Public Sub TreeNodes_OpenTheirEditors()
        Dim W As DeepMainElegant = ThreeStageWindow()
        Dim Shown As String = Nothing
        Dim Tm As Timer = Play(Of SoilData)(Sub(F)
                                                Shown = F.TXT_Name.Text
                                                F.BTNCancel.PerformClick()
                                            End Sub)
        DoubleClick(W, W.TREE_ALL.Nodes(1).Nodes(1))
        Tm.Dispose()
        Assert.Equal(MODsoils.Soils(2).Name, Shown)
        Shown = Nothing
        Tm = Play(Of SoilData)(Sub(F) Shown = F.TXT_Name.Text)
        DoubleClick(W, W.TREE_ALL.Nodes(1))
        Tm.Dispose()
        Assert.Null(Shown)
        Dim Stage2 As TreeNode = W.TREE_ALL.Nodes(0).Nodes(0).Nodes(0).Nodes(2)
        Tm = Play(Of WaterData)(Sub(F)
                                    Shown = F.Text
                                    F.RB_PrestThisStage.Checked = True
                                    F.TXBhydrostaticWater.Text = "-7"
                                    TestUi.Press(F.BTNOk)
                                End Sub)
        DoubleClick(W, Stage2.Nodes(1))
        Tm.Dispose()
        Assert.EndsWith("Stage: 2", Shown)
        Assert.Equal(-7.0, ModMain.DesignSections(0).Water(0).Z(2))
        Assert.Equal(-5.0, ModMain.DesignSections(0).Water(0).Z(1))
        Assert.Contains("ZL= -7", W.TREE_ALL.Nodes(0).Nodes(0).Nodes(0).Nodes(2).Nodes(1).Text)
    End Sub

    ' The tree: a double click on the wall node opens the wall editor on that wall, on the
    ' tieback's node the support editor of the stage shown on that tieback, on the boring node
    ' the boring editor on that boring.
    <Fact>
    Public Sub TreeNodes_OpenWallSupportAndBoringEditors()
        Dim W As DeepMainElegant = ThreeStageWindow()
        Dim Shown As String = Nothing
        Dim Tm As Timer = Play(Of FRM_QuickWall)(Sub(F) Shown = F.TXT_Name.Text)
        DoubleClick(W, W.TREE_ALL.Nodes(0).Nodes(0).Nodes(1).Nodes(0))
        Tm.Dispose()
        Assert.Equal(ModMain.DesignSections(0).MyWall(0).Name, Shown)
        Tm = Play(Of FRM_ModSupport)(Sub(F) Shown = F.Text & " " & F.CBX_Index.Text)
        DoubleClick(W, W.TREE_ALL.Nodes(0).Nodes(0).Nodes(2).Nodes(0))
        Tm.Dispose()
        Assert.EndsWith("Stage: 2 " & ModMain.Tiebacks(0).Name, Shown)
        Tm = Play(Of LayerData)(Sub(F) Shown = F.TXT_Name.Text)
        DoubleClick(W, W.TREE_ALL.Nodes(2).Nodes(0))
        Tm.Dispose()
        Assert.Equal(ModBorings.Borings(1).Name, Shown)
    End Sub

    ' Per-stage activation from the tree: the tieback's node in the section's Supports group,
    ' Deactivate and Activate of its menu act on the stage shown only; on a soil node they change
    ' nothing.
    <Fact>
    Public Sub TreeMenu_ActivatesATiebackPerStage()
        Dim W As DeepMainElegant = ThreeStageWindow()
        Dim View As FormMainNew = W.tabFormHash(W.TabControlDesignSection.SelectedTab)
        Dim Tieback As TreeNode = W.TREE_ALL.Nodes(0).Nodes(0).Nodes(2).Nodes(0)
        View.TBC_Stages.SelectedIndex = 1
        Application.DoEvents()
        W.TREE_ALL.SelectedNode = Tieback
        W.CNTM_R_Deact.PerformClick()
        Assert.Equal({True, False, True}, ModMain.DesignSections(0).Supports(0).IsActive)
        View.TBC_Stages.SelectedIndex = 2
        Application.DoEvents()
        W.TREE_ALL.SelectedNode = W.TREE_ALL.Nodes(0).Nodes(0).Nodes(2).Nodes(0)
        W.CNTM_R_Deact.PerformClick()
        W.TREE_ALL.SelectedNode = W.TREE_ALL.Nodes(1).Nodes(0)
        W.CNTM_R_Act.PerformClick()
        Assert.Equal({True, False, False}, ModMain.DesignSections(0).Supports(0).IsActive)
        View.TBC_Stages.SelectedIndex = 1
        Application.DoEvents()
        W.TREE_ALL.SelectedNode = W.TREE_ALL.Nodes(0).Nodes(0).Nodes(2).Nodes(0)
        W.CNTM_R_Act.PerformClick()
        Assert.Equal({True, True, False}, ModMain.DesignSections(0).Supports(0).IsActive)
    End Sub

    ' In the trench-only edition: after File > New the tree menu's Add on Footings and on
    ' Surcharges > Area surcharges lists the footing and the area load in those groups (Materials
    ' keeps its own entries), a double click on each opens its editor on it, and Delete removes the
    ' area load.
    <Fact>
    Public Sub TreeMenu_FootingAndAreaLoad_InTheirGroups()
        Dim W As DeepMainElegant = TestProject.MainWindow(2)
        Dim Shown As New List(Of String)
        Dim Tm As Timer = Play(Of FRM_Footing)(Sub(F) Shown.Add(F.TXT_Name.Text))
        W.TREE_ALL.SelectedNode = W.TREE_ALL.Nodes(6)
        W.CNTM_R_Add.PerformClick()
        Tm.Dispose()
        Tm = Play(Of FRM_AreaSurcharge)(Sub(F) Shown.Add(F.TXT_Name.Text))
        W.TREE_ALL.SelectedNode = W.TREE_ALL.Nodes(8).Nodes(0)
        W.CNTM_R_Add.PerformClick()
        Tm.Dispose()
        Assert.Equal("0: " & ModMain.Footings(0).Name, W.TREE_ALL.Nodes(6).Nodes(0).Text)
        Assert.Equal("0: " & MOD_Surcharges.UniformAreaSurcharges(0).Name, W.TREE_ALL.Nodes(8).Nodes(0).Nodes(0).Text)
        Assert.Equal(5, W.TREE_ALL.Nodes(3).Nodes.Count)
        Tm = Play(Of FRM_Footing)(Sub(F) Shown.Add(F.TXT_Name.Text))
        DoubleClick(W, W.TREE_ALL.Nodes(6).Nodes(0))
        Tm.Dispose()
        Tm = Play(Of FRM_AreaSurcharge)(Sub(F) Shown.Add(F.TXT_Name.Text))
        DoubleClick(W, W.TREE_ALL.Nodes(8).Nodes(0).Nodes(0))
        Tm.Dispose()
        Dim Names As String() = {ModMain.Footings(0).Name, MOD_Surcharges.UniformAreaSurcharges(0).Name}
        Assert.Equal({Names(0), Names(1), Names(0), Names(1)}, Shown)
        W.TREE_ALL.SelectedNode = W.TREE_ALL.Nodes(8).Nodes(0).Nodes(0)
        W.CNTM_R_Del.PerformClick()
        Assert.Empty(W.TREE_ALL.Nodes(8).Nodes(0).Nodes)
    End Sub

    ' From the ribbon: OK of the water editor opened by the Water button on stage 2 stores
    ' the level with no "Water Table Error" message.
    <Fact>
    Public Sub WaterButtonOk_StoresTheLevelWithoutError()
        Dim W As DeepMainElegant = ThreeStageWindow()
        SyncLock TestUi.Messages
            TestUi.Messages.Clear()
        End SyncLock
        Dim Tm As Timer = Play(Of WaterData)(Sub(F)
                                                 F.RB_PrestThisStage.Checked = True
                                                 F.TXBhydrostaticWater.Text = "-8"
                                                 TestUi.Press(F.BTNOk)
                                             End Sub)
        TestUi.Press(W.btnWater)
        Tm.Dispose()
        Application.DoEvents()
        Assert.Equal(-8.0, ModMain.DesignSections(0).Water(0).Z(2))
        SyncLock TestUi.Messages
            Assert.DoesNotContain(TestUi.Messages, Function(M) M.Contains("Water Table Error"))
        End SyncLock
    End Sub

    ' The shown window of a new metric project with a tieback of the library in stage 0 and two stages added by
    ' the ribbon.
    Private Shared Function ThreeStageWindow() As DeepMainElegant
        Dim W As DeepMainElegant = TestProject.MainWindow(2)
        Dim Wl As ModMain.Wall = ModMain.DesignSections(0).MyWall(0)
        ModMain.AddNewTieback(ModMain.DesignSections(0).Supports, Wl.X, Wl.Top - 2, Wl.X + 10, Wl.Top - 6, 5, ModMain.Tiebacks(0), 0, 0, -1, 0)
        TestUi.Press(W.BTN_Stage_Add)
        TestUi.Press(W.BTN_Stage_Add)
        Return W
    End Function

    ' A timer on the test thread that plays the user in the first shown form of type T.
    Private Shared Function Play(Of T As Form)(ByVal Act As Action(Of T)) As Timer
        Dim Tm As New Timer With {.Interval = 50}
        AddHandler Tm.Tick, Sub()
                                Dim F As T = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                                If F Is Nothing OrElse Not F.Visible Then Exit Sub
                                Tm.Stop()
                                Act(F)
                                If F.Visible Then F.Hide()
                            End Sub
        Tm.Start()
        Return Tm
    End Function

    Private Shared Sub DoubleClick(ByVal W As DeepMainElegant, ByVal Node As TreeNode)
        W.TREE_ALL.SelectedNode = Node
        GetType(Control).GetMethod("OnDoubleClick", TestProject.AllInstance).Invoke(W.TREE_ALL, New Object() {EventArgs.Empty})
        Application.DoEvents()
    End Sub

End Class
