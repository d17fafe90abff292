Public Class StagesTests

    Public Sub New()
        TestUi.Start()
    End Sub

    ' The ribbon's Add Stage on the shown section view adds a stage and its tab (the tab
    ' rebuild no longer re-enters itself through the tab control's events), a user's tab pick
    ' makes that stage current, File > New from there gives one stage again, and the section's
    ' tab carries the section's name.
    <Fact>
    Public Sub RibbonAddStage_AddsStagesAndTabs_AndTabPickSetsTheStage()
        Dim W As DeepMainElegant = TestProject.MainWindow(2)
        Dim View As FormMainNew = W.tabFormHash(W.TabControlDesignSection.SelectedTab)
        Assert.Equal("Base model", W.TabControlDesignSection.SelectedTab.Text)
        TestUi.Press(W.BTN_Stage_Add)
        TestUi.Press(W.BTN_Stage_Add)
        Assert.Equal(2, ModMain.DesignSections(0).Stages.GetUpperBound(0))
        Assert.Equal(3, View.TBC_Stages.TabPages.Count)
        Assert.Equal(2, ModMain.DesignSections(0).StageCur)
        View.TBC_Stages.SelectedIndex = 1
        Application.DoEvents()
        Assert.Equal(1, ModMain.DesignSections(0).StageCur)
        TestProject.NewProject(2)
        Assert.Equal(0, ModMain.DesignSections(0).Stages.GetUpperBound(0))
        Assert.Equal(1, W.tabFormHash(W.TabControlDesignSection.SelectedTab).TBC_Stages.TabPages.Count)
        Assert.EndsWith("New Project", W.Text)
    End Sub

    ' On a section with a tieback and three stages: the ribbon's Insert Stage adds a stage
    ' (and a stage to the tieback) before the stage shown, Delete Stage refused at its question
    ' keeps it and answered Yes removes it, and the saved project opens through File > Open with
    ' its three stages in the tabs and in the tree.
    <Fact>
    Public Sub RibbonInsertDelete_AndOpenOfThreeStages()
        Dim W As DeepMainElegant = TestProject.MainWindow(2)
        ReDim ModMain.Tiebacks(0)
        Dim Wl As ModMain.Wall = ModMain.DesignSections(0).MyWall(0)
        ModMain.AddNewTieback(ModMain.DesignSections(0).Supports, Wl.X, Wl.Top - 2, Wl.X + 10, Wl.Top - 6, 5, ModMain.Tiebacks(0), 0, 0, -1, 0)
        TestUi.Press(W.BTN_Stage_Add)
        TestUi.Press(W.BTN_Stage_Add)
        Dim View As FormMainNew = W.tabFormHash(W.TabControlDesignSection.SelectedTab)
        View.TBC_Stages.SelectedIndex = 1
        Application.DoEvents()
        TestUi.Press(W.BTN_Stage_Insert)
        Assert.Equal(4, View.TBC_Stages.TabPages.Count)
        Assert.Equal(3, ModMain.DesignSections(0).Supports(0).IsActive.GetUpperBound(0))
        TestUi.Press(W.BTN_Stage_Delete)
        Assert.Equal(3, ModMain.DesignSections(0).Stages.GetUpperBound(0))
        TestUi.AnswerYes()
        TestUi.Press(W.BTN_Stage_Delete)
        Assert.Equal(3, View.TBC_Stages.TabPages.Count)
        Assert.Equal(2, ModMain.DesignSections(0).Supports(0).IsActive.GetUpperBound(0))
        Dim Path As String = IO.Path.Combine(IO.Path.GetTempPath(), "StagesTests3.TR3D")
        DeepMainElegant.WriteProjectFile(Path)
        TestProject.NewProject(2)
        W.OpenAFile(Path)
        Assert.Equal(3, W.tabFormHash(W.TabControlDesignSection.SelectedTab).TBC_Stages.TabPages.Count)
        Assert.Equal(3, W.TREE_ALL.Nodes(0).Nodes(0).Nodes(0).Nodes.Count)
        Assert.Equal(2, ModMain.DesignSections(0).Supports(0).IsActive.GetUpperBound(0))
    End Sub

    ' Edit Name of the stage-tab menu renames the stage shown when its box is left with
    ' Enter (tab and tree follow), an empty name keeps the name; the ribbon's Copy Stage on stage
    ' 1 and Paste Stage on stage 2 give stage 2 the ground surface of stage 1.
    <Fact>
    Public Sub StageRename_AndRibbonCopyPaste()
        Dim W As DeepMainElegant = TestProject.MainWindow(2)
        TestUi.Press(W.BTN_Stage_Add)
        TestUi.Press(W.BTN_Stage_Add)
        Dim View As FormMainNew = W.tabFormHash(W.TabControlDesignSection.SelectedTab)
        View.TBC_Stages.SelectedIndex = 1
        Application.DoEvents()
        For Each Name As String In {"Dig", ""}
            View.EditNameToolStripMenuItem.PerformClick()
            View.MTXT_VAL.Text = Name
            ' The box applies the name when it loses the focus (Enter or a click elsewhere).
            GetType(Control).GetMethod("OnLostFocus", TestProject.AllInstance).Invoke(View.MTXT_VAL, New Object() {EventArgs.Empty})
            Application.DoEvents()
        Next
        Assert.Equal("Dig", ModMain.DesignSections(0).Stages(1).Name)
        Assert.Equal("Dig", View.TBC_Stages.TabPages(1).Text)
        Assert.Equal("1: Dig", W.TREE_ALL.Nodes(0).Nodes(0).Nodes(0).Nodes(1).Text)
        ModMain.DesignSections(0).Stages(1).SurfaceL(0).Y = -3
        Assert.NotEqual(-3.0, ModMain.DesignSections(0).Stages(2).SurfaceL(0).Y)
        TestUi.Press(W.BTN_Stage_Copy)
        View.TBC_Stages.SelectedIndex = 2
        Application.DoEvents()
        TestUi.Press(W.BTN_Stage_Paste)
        Assert.Equal(-3.0, ModMain.DesignSections(0).Stages(2).SurfaceL(0).Y)
    End Sub

    ' Deleting stage 1 of three removes one stage from the construction crews too, so the crews
    ' keep one entry per stage.
    <Fact>
    Public Sub DeleteStage_CrewsLoseOneStage()
        Dim W As DeepMainElegant = TestProject.MainWindow(2)
        TestUi.Press(W.BTN_Stage_Add)
        TestUi.Press(W.BTN_Stage_Add)
        Dim DS As DesignSection = ModMain.DesignSections(0)
        Assert.Equal(2, MOD_ProjectManagement.TEAM.Crews(0).IsActive.GetUpperBound(0))
        ModMain.DeleteStage(DS.Stages, 1, DS)
        Assert.Equal(1, DS.Stages.GetUpperBound(0))
        Assert.Equal(1, MOD_ProjectManagement.TEAM.Crews(0).IsActive.GetUpperBound(0))
    End Sub

End Class
