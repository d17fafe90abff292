Public Class StagesTests

    Public Sub New()
        TestUi.Start()
    End Sub

    ' J16: the ribbon's Add Stage on the shown section view adds a stage and its tab (the tab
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

End Class
