Public Class DialogsTests

    Public Sub New()
        TestUi.Start()
    End Sub

    ' Presses an Elegant.Ui button the way a mouse click does (it has no PerformClick).
    Private Sub Click(ByVal B As Control)
        GetType(Control).GetMethod("OnClick", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(B, New Object() {EventArgs.Empty})
    End Sub

    ' The section-rename box (DeepMainElegant.editSectionName) opens with the old name; the name
    ' typed and confirmed with OK comes back through getValue with DialogResult OK, without the
    ' blanks around it.
    <Fact>
    Public Sub GenericInput_OK_ReturnsTypedValue()
        Dim sTitle As String = "Section Edit"
        Dim sMessage As String = "Insert the new section name:"
        Dim sOld As String = "Section 1"
        Dim F As New FRM_GenericInput(sTitle, sMessage, sOld)
        Try
            Assert.Equal(sTitle, F.Text)
            Assert.Equal(sOld, F.getValue)
            F.TXT_Value.Text = "  North wall "
            Click(F.BTNOk)
            Assert.Equal(DialogResult.OK, F.DialogResult)
            Assert.Equal("North wall", F.getValue)
        Finally
            F.Dispose()
        End Try
    End Sub

    ' The level dialog ended with OK leaves the shown main window enabled, and the next ribbon button opens the bench dialog, which Cancel ends with the window enabled again.
    <Fact>
    Public Sub LevelOk_ThenBenchCancel_MainWindowStaysEnabled()
        TestUi.RunSta(
            Sub()
                Dim W As DeepMainElegant = TestProject.MainWindow()
                Dim OkEnded As Boolean = False
                TestUi.PressWithDialog(Of FRM_LEVEL)(W.RBTM_Surface_LeftLevel,
                    Sub(F)
                        F.TXT_EL.Text = "-2"
                        TestUi.Press(F.BTNOk)
                        OkEnded = Not F.Visible
                    End Sub)
                Assert.True(OkEnded)
                Assert.True(W.Enabled)
                Dim BenchShown As Boolean = False
                TestUi.PressWithDialog(Of FRM_Bench)(W.RBTM_Surface_LeftBench,
                    Sub(F)
                        BenchShown = True
                        TestUi.Press(F.BTNCancel)
                    End Sub)
                Assert.True(BenchShown)
                Assert.True(W.Enabled)
            End Sub)
    End Sub
End Class
