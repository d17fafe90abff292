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

    ' A left ground surface of four points. With points 0 and 1 picked, editing the second row
    ' (point 1, inside the line) opens the coordinates with X editable; with points 1 and 3
    ' picked, editing point 3 (the end of the line) keeps its X.
    <Fact>
    Public Sub MultipleSelect_EditSurfacePoint_XEditableOnlyInsideTheLine()
        TestUi.RunSta(
            Sub()
                TestProject.MainWindow()
                Dim P() As Dpoint = ModMain.DesignSections(0).Stages(0).SurfaceL
                Dim Xl As Double = P(0).X, Xr As Double = P(P.GetUpperBound(0)).X, Y As Double = P(0).Y
                ReDim P(3)
                For k As Integer = 0 To 3
                    P(k).X = Xl + (Xr - Xl) * k / 3
                    P(k).Y = Y
                Next
                ModMain.DesignSections(0).Stages(0).SurfaceL = P
                Dim XEnabled As New List(Of Boolean)
                For Each Pick As Integer() In {New Integer() {0, 1}, New Integer() {1, 3}}
                    Dim Picked As Boolean = False
                    Dim Ticks As Integer = 0
                    Dim Tm As New System.Windows.Forms.Timer With {.Interval = 100}
                    AddHandler Tm.Tick,
                        Sub()
                            Ticks += 1
                            If Ticks > 200 Then Tm.Stop()
                            Dim C As FRM_Coordinates = Application.OpenForms.OfType(Of FRM_Coordinates)().FirstOrDefault()
                            If C IsNot Nothing AndAlso C.Visible Then
                                Tm.Stop()
                                XEnabled.Add(C.TXT_X.Enabled)
                                C.BTNCancel.PerformClick()
                                If C.Visible Then C.Hide()
                                Exit Sub
                            End If
                            Dim M As FRM_MultipleSelect = Application.OpenForms.OfType(Of FRM_MultipleSelect)().FirstOrDefault()
                            If Not Picked AndAlso M IsNot Nothing AndAlso M.Visible Then
                                Picked = True
                                M.LST_Items.SelectedIndex = 1
                                TestUi.Press(M.BTNOk)
                            End If
                        End Sub
                    Tm.Start()
                    Dim F As New FRM_MultipleSelect(Pick, Nothing, Nothing, Nothing, Nothing, Nothing, 0, 0, 0)
                    Tm.Dispose()
                Next
                Assert.Equal({True, False}, XEnabled.ToArray())
            End Sub)
    End Sub
End Class
