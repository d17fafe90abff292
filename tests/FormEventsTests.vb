Public Class FormEventsTests

    Public Sub New()
        TestUi.Start()
    End Sub

    ' Raises a protected Control event method (OnValidating, OnValidated, OnClick) the way the
    ' focus change or the mouse does.
    Private Shared Sub Raise(ByVal C As Control, ByVal Method As String, ByVal e As EventArgs)
        GetType(Control).GetMethod(Method, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(C, New Object() {e})
    End Sub

    ' FRM_Wall (opened on wall section 0 as the main window does): a negative setback Lb is
    ' refused (Validating cancels and the error mark shows); a valid one clears the mark and,
    ' after OK, is in the wall section the dialog returns. GetWall does not read this box, so
    ' only the Validated handler can have stored it.
    <Fact>
    Public Sub Wall_NegativeRefused_ValidStoredInReturnedWall()
        RunSta(
            Sub()
                ' A new US-unit project through the program's File > New; its wall is also wall
                ' section 0 (what FRM_Wall edits).
                TestProject.MainWindow(1)
                Dim Refused As Boolean = False, RefusedMark As String = "", ClearedMark As String = Nothing
                Dim AcceptedCancel As Boolean = True
                Dim Ticks As Integer = 0
                Dim Tm As New System.Windows.Forms.Timer With {.Interval = 100}
                AddHandler Tm.Tick,
                    Sub()
                        Ticks += 1
                        Dim F As FRM_Wall = Application.OpenForms.OfType(Of FRM_Wall)().FirstOrDefault()
                        If F Is Nothing OrElse Not F.Visible Then
                            If Ticks > 300 Then Tm.Stop()
                            Exit Sub
                        End If
                        Tm.Stop()
                        Try
                            F.TXT_Lb.Text = "-3"
                            Dim e1 As New System.ComponentModel.CancelEventArgs
                            Raise(F.TXT_Lb, "OnValidating", e1)
                            Refused = e1.Cancel
                            RefusedMark = F.ErrorProvider1.GetError(F.TXT_Lb)

                            F.TXT_Lb.Text = "7.5"
                            Dim e2 As New System.ComponentModel.CancelEventArgs
                            Raise(F.TXT_Lb, "OnValidating", e2)
                            AcceptedCancel = e2.Cancel
                            If Not e2.Cancel Then Raise(F.TXT_Lb, "OnValidated", EventArgs.Empty)
                            ClearedMark = F.ErrorProvider1.GetError(F.TXT_Lb)
                            F.BTNOk.PerformClick()
                        Finally
                            ' If OK did not close it, Cancel does, so the test cannot hang.
                            If F.Visible Then F.BTNCancel.PerformClick()
                        End Try
                    End Sub
                Tm.Start()

                Dim Pressed As Boolean = False
                Dim Frm As New FRM_Wall(False, 0, Pressed)
                Tm.Dispose()

                Assert.True(Refused)
                Assert.NotEqual("", RefusedMark)
                Assert.False(AcceptedCancel)
                Assert.Equal("", ClearedMark)
                Assert.True(Pressed)
                Assert.Equal(7.5, ModMain.WallSections(0).Lb)
            End Sub)
    End Sub

    ' FRM_Wizard: Next steps to the following page and Previous back, and Previous shows only
    ' after the first page. (The export constructor builds the wizard without showing it.)
    <Fact>
    Public Sub Wizard_NextAndPrevious_StepThroughPages()
        RunSta(
            Sub()
                Dim F As New FRM_Wizard(New Xml.XmlDocument, Nothing)
                Try
                    Dim nPages As Integer = F.TBC_Wizard.TabCount
                    Assert.True(nPages > 2)
                    F.TBC_Wizard.SelectedIndex = 0
                    Raise(F.BTN_Next, "OnClick", EventArgs.Empty)
                    Assert.Equal(1, F.TBC_Wizard.SelectedIndex)
                    Raise(F.BTN_Next, "OnClick", EventArgs.Empty)
                    Assert.Equal(2, F.TBC_Wizard.SelectedIndex)
                    Raise(F.BTN_Previous, "OnClick", EventArgs.Empty)
                    Assert.Equal(1, F.TBC_Wizard.SelectedIndex)
                    Raise(F.BTN_Previous, "OnClick", EventArgs.Empty)
                    Assert.Equal(0, F.TBC_Wizard.SelectedIndex)
                    ' On the first page Previous does nothing.
                    Raise(F.BTN_Previous, "OnClick", EventArgs.Empty)
                    Assert.Equal(0, F.TBC_Wizard.SelectedIndex)
                Finally
                    F.Dispose()
                End Try
            End Sub)
    End Sub

    ' The ribbon's Wizard on the shown window. A click on a wall type keeps it
    ' checked and its group's other unchecked, and enables the soldier-pile list; Finish with no
    ' section is refused; the section picked goes into the wall with its name and the wall's steel.
    <Fact>
    Public Sub J27_Wizard_SoldierPileSection_GivesTheWallItsSteel()
        RunSta(
            Sub()
                Dim W As DeepMainElegant = TestProject.MainWindow(2)
                Dim Clicked As Boolean = False, Refused As Boolean = False
                TestUi.PressWithDialog(Of FRM_Wizard)(W.RBTN_Wizard,
                    Sub(F)
                        TestUi.Press(F.RB_SheetPile)
                        TestUi.Press(F.RB_SoldierPile)
                        Clicked = F.RB_SoldierPile.Checked And Not F.RB_SheetPile.Checked And F.CBX_SoldierPile1.Enabled
                        F.CBX_SoldierPile1.Text = ""
                        For i As Integer = 0 To F.TBC_Wizard.TabCount
                            TestUi.Press(F.BTN_Next)
                        Next
                        Refused = F.Visible
                        F.CBX_SoldierPile1.SelectedIndex = F.CBX_SoldierPile1.FindStringExact("HEB300")
                        TestUi.Press(F.BTN_Next)
                    End Sub)
                Assert.True(Clicked)
                Assert.True(Refused)
                Assert.True(W.Enabled)
                Dim MyW As ModMain.Wall = ModMain.DesignSections(0).MyWall(0)
                Assert.Equal("HEB300", MyW.Beam.Section)
                Assert.Equal(MyW.FySteel, MyW.Beam.Fy)
                Assert.Equal(MyW.Esteel, MyW.Beam.E)
            End Sub)
    End Sub

    ' The ribbon's Wizard opens on the project's unit system: the Metric (N, m, mm) option
    ' for unit system 3 and the consistent SI option for unit system 6.
    <Fact>
    Public Sub Wizard_OpensOnTheProjectsUnitSystem()
        RunSta(
            Sub()
                Dim Checked As New List(Of String)
                For Each U As Integer In {3, 6}
                    Dim W As DeepMainElegant = TestProject.MainWindow(U)
                    TestUi.PressWithDialog(Of FRM_Wizard)(W.RBTN_Wizard,
                        Sub(F)
                            Checked.Add(U & ": " & String.Join(",", {F.RB_English, F.RB_Metric, F.RB_Metric1, F.RB_Metric2, F.RB_Metric3, F.RB_Metric4}.Where(Function(R) R.Checked).Select(Function(R) R.Name)))
                        End Sub)
                Next
                Assert.Equal({"3: RB_Metric1", "6: RB_Metric4"}, Checked)
            End Sub)
    End Sub

    ' After a calculation, a new strut stiffness typed in the ribbon's Struts dialog asks
    ' to reset the results; OK keeps the value (it was refused without asking).
    <Fact>
    Public Sub Struts_ChangeAfterCalculation_AsksAndKeepsTheValue()
        RunSta(
            Sub()
                Dim W As DeepMainElegant = TestProject.MainWindow(1)
                ModMain.CalculateALL(ModMain.DesignSections(0), New TextBox, New TextBox, 0, New ProgressBar, 0)
                Dim WasCalculated As Boolean = ModMain.IsCalculated
                Dim Cancelled As Boolean = True
                TestUi.PressWithDialog(Of FRM_Struts)(W.btnStruts,
                    Sub(F)
                        F.TXT_J.Text = CStr(ModMain.Struts(F.LST_Struts.SelectedIndex).J + 1)
                        Dim e1 As New System.ComponentModel.CancelEventArgs
                        TestUi.AnswerYes(DialogResult.OK)
                        Raise(F.TXT_J, "OnValidating", e1)
                        Cancelled = e1.Cancel
                        ' A refused value would keep the dialog from closing.
                        If Cancelled Then F.TXT_J.Text = CStr(ModMain.Struts(F.LST_Struts.SelectedIndex).J)
                    End Sub)
                Assert.True(WasCalculated)
                Assert.False(Cancelled)
                Assert.False(ModMain.IsCalculated)
            End Sub)
    End Sub

End Class
