Public Class RibbonButtonsTests

    Public Sub New()
        TestUi.Start()
    End Sub

    ' Plays the dialog of type T once it is shown (a timer on the same STA thread), then presses
    ' Button on the main window; the dialog is closed with Cancel if Play left it open.
    Private Shared Sub PressWithDialog(Of T As Form)(ByVal Button As Control, ByVal Play As Action(Of T))
        Dim Tm As New System.Windows.Forms.Timer With {.Interval = 100}
        Dim Ticks As Integer = 0
        AddHandler Tm.Tick,
            Sub()
                Ticks += 1
                Dim F As T = Application.OpenForms.OfType(Of T)().FirstOrDefault()
                If F Is Nothing OrElse Not F.Visible Then
                    If Ticks > 100 Then Tm.Stop()
                    Exit Sub
                End If
                Tm.Stop()
                Try
                    Play(F)
                Finally
                    If F.Visible Then F.Close()
                End Try
            End Sub
        Tm.Start()
        TestUi.Press(Button)
        Tm.Dispose()
    End Sub

    ' Types the rows into an item table (cells by column name) and presses OK.
    Private Shared Sub FillRows(ByVal F As FRM_ItemTable, ByVal Rows As List(Of Dictionary(Of String, String)))
        For Each R As Dictionary(Of String, String) In Rows
            Dim i As Integer = F.GRD_Items.Rows.Add()
            For Each kv As KeyValuePair(Of String, String) In R
                F.GRD_Items.Rows(i).Cells(kv.Key).Value = kv.Value
            Next
        Next
    End Sub

    Private Shared Function Row(ParamArray NameValue() As String) As Dictionary(Of String, String)
        Dim D As New Dictionary(Of String, String)
        For i As Integer = 0 To NameValue.Length - 2 Step 2
            D(NameValue(i)) = NameValue(i + 1)
        Next
        Return D
    End Function

    ' J40: two expenses on two days (a cost "abc" refused first) give the expense time line; the
    ' Time result toggle switches the stage time drawing (slot 22, Draw_StageTime).
    <Fact>
    Public Sub Expenses_TimeLineAndTimeToggle()
        TestUi.RunSta(
            Sub()
                Dim W As DeepMainElegant = TestProject.MainWindow(1)
                PressWithDialog(Of FRM_ItemTable)(W.RBTN_Expenses,
                    Sub(F)
                        FillRows(F, New List(Of Dictionary(Of String, String)) From {
                            Row("Name", "Fence", "Edate", "2030-01-02", "Cost", "abc"),
                            Row("Name", "Survey", "Edate", "2030-01-05", "Cost", "50")})
                        F.BTNOk.PerformClick()
                        Assert.True(F.Visible)
                        F.GRD_Items.Rows(1).Cells("Cost").Value = "100"
                        F.BTNOk.PerformClick()
                    End Sub)
                Assert.Contains(TestUi.Messages, Function(m) m.Contains("""abc"" is not a valid value"))
                Assert.Equal(3, MOD_ProjectManagement.Expenses(0).EXP.Length)
                Assert.Equal(150.0, MOD_ProjectManagement.ExpenseTrack.TotalCost.Last())
                Assert.Equal(50.0, MOD_ProjectManagement.ExpenseTrack.DayCost.Last())

                TestUi.Press(W.RBTN_Results_Time)
                Assert.True(ModMain.DrawMyResults(22))
                TestUi.Press(W.RBTN_Results_Time)
                Assert.False(ModMain.DrawMyResults(22))
            End Sub)
    End Sub

    ' J6: the settings dialog refuses unit system 9, then writes Default.xml, which the settings
    ' reader reads back; the project information dialog renames the project.
    <Fact>
    Public Sub Settings_WrittenAndReadBack()
        TestUi.RunSta(
            Sub()
                Dim W As DeepMainElegant = TestProject.MainWindow(1)
                DeepMainElegant.settingsPath = IO.Path.Combine(IO.Path.GetTempPath(), "RibbonButtonsTests_Default.xml")
                Try
                    PressWithDialog(Of FRM_Settings)(W.btnSettings,
                        Sub(F)
                            F.TXT_Company.Text = "Acme"
                            F.TXT_UnitSystem.Text = "9"
                            F.TXT_AutoSaveTime.Text = "15"
                            F.BTNOk.PerformClick()
                            Assert.True(F.Visible)
                            F.TXT_UnitSystem.Text = "2"
                            F.BTNOk.PerformClick()
                        End Sub)
                    Assert.Contains(TestUi.Messages, Function(m) m.Contains("unit system must be a number from 1 to 6"))
                    ModMain.DefaultCompany = ""
                    MOD_DesignSections.AutoSaveTime = 10
                    ModMain.ReadSettingsFromFile(False)
                    Assert.Equal("Acme", ModMain.DefaultCompany)
                    Assert.Equal(15, MOD_DesignSections.AutoSaveTime)
                    Assert.Equal(2, ModMain.ReadSettingsUnitSystem())

                    PressWithDialog(Of FRM_ProjectInfo)(W.btnProjectInfo,
                        Sub(F)
                            F.TXT_Name.Text = "Harbour pit"
                            F.BTNOk.PerformClick()
                        End Sub)
                    Assert.Equal("Harbour pit", MODprojectInfo.GeneralInfo.Name)
                Finally
                    IO.File.Delete(DeepMainElegant.settingsPath)
                    DeepMainElegant.settingsPath = Nothing
                End Try
            End Sub)
    End Sub

    ' J23: two geogrids typed in the list (an ultimate strength "x" refused first).
    <Fact>
    Public Sub Geogrids_ListEdited()
        TestUi.RunSta(
            Sub()
                Dim W As DeepMainElegant = TestProject.MainWindow(1)
                MOD_Geogrids.GeoGrids = Nothing
                PressWithDialog(Of FRM_ItemTable)(W.BTN_Geogrids,
                    Sub(F)
                        FillRows(F, New List(Of Dictionary(Of String, String)) From {
                            Row("Name", "GG40", "ULS", "40"),
                            Row("Name", "GG80", "ULS", "x")})
                        F.BTNOk.PerformClick()
                        Assert.True(F.Visible)
                        F.GRD_Items.Rows(1).Cells("ULS").Value = "80"
                        F.BTNOk.PerformClick()
                    End Sub)
                Assert.Contains(TestUi.Messages, Function(m) m.Contains("""x"" is not a valid value"))
                Assert.Equal(2, MOD_Geogrids.GeoGrids.Length)
                Assert.Equal("GG80", MOD_Geogrids.GeoGrids(1).Name)
                Assert.Equal(80.0, MOD_Geogrids.GeoGrids(1).ULS)
            End Sub)
    End Sub

    ' J25/J30: the pile settings take a new factor of safety; "abc" is refused.
    <Fact>
    Public Sub PileSettings_FactorOfSafety()
        TestUi.RunSta(
            Sub()
                Dim W As DeepMainElegant = TestProject.MainWindow(1)
                PressWithDialog(Of FRM_ItemTable)(W.BTN_PileSettings,
                    Sub(F)
                        F.GRD_Items.Rows(0).Cells("FSallow").Value = "abc"
                        F.BTNOk.PerformClick()
                        Assert.True(F.Visible)
                        F.GRD_Items.Rows(0).Cells("FSallow").Value = "3"
                        F.BTNOk.PerformClick()
                    End Sub)
                Assert.Contains(TestUi.Messages, Function(m) m.Contains("""abc"" is not a valid value"))
                Assert.Equal(3.0, MOD_Piles.PileSettings(0).FSallow)
                Assert.Equal(1.5, MOD_Piles.PileSettings(0).FSeq)
            End Sub)
    End Sub

End Class
