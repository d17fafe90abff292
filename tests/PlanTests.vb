Public Class PlanTests

    Public Sub New()
        TestUi.Start()
    End Sub

    ' Presses the ribbon's Area Load, then in the plan view moves the mouse to each plan point
    ' and clicks it (pixels from the view's own plan-to-screen mapping) and ends with Enter in the
    ' command box; the area dialog that opens is closed.
    Private Shared Sub DrawArea(ByVal W As DeepMainElegant, ByVal X() As Double, ByVal Y() As Double)
        TestUi.Press(W.btnAddUniformAreaLoad)
        Dim Plan As FRM_DrawPlanNew = W.TabControlDesignSection.SelectedTab.Controls.OfType(Of FRM_DrawPlanNew)().First()
        Plan.Refresh()
        Dim G As MODgraphs.GraphSetting = CType(GetType(FRM_DrawPlanNew).GetField("myG", TestProject.AllInstance).GetValue(Plan), MODgraphs.GraphSetting)
        Dim Scale As Double = CDbl(GetType(FRM_DrawPlanNew).GetField("SCLP", TestProject.AllInstance).GetValue(Plan))
        For i As Integer = 0 To X.GetUpperBound(0)
            Dim M As New MouseEventArgs(MouseButtons.Left, 1, CInt(60 + (X(i) - G.Xmin) * Scale), CInt(60 + (G.Ymax - Y(i)) * Scale), 0)
            For Each Name As String In {"OnMouseMove", "OnMouseDown", "OnMouseClick", "OnMouseUp"}
                GetType(Control).GetMethod(Name, TestProject.AllInstance).Invoke(Plan, New Object() {M})
            Next
        Next
        Dim Tm As New Timer With {.Interval = 100}
        AddHandler Tm.Tick, Sub()
                                Dim F As FRM_AreaSurcharge = Application.OpenForms.OfType(Of FRM_AreaSurcharge)().FirstOrDefault()
                                If F IsNot Nothing AndAlso F.Visible Then Tm.Stop() : F.Close()
                            End Sub
        Tm.Start()
        GetType(Control).GetMethod("OnKeyDown", TestProject.AllInstance).Invoke(Plan.MTXT_Command.Control, New Object() {New KeyEventArgs(Keys.Enter)})
        Tm.Dispose()
        Application.DoEvents()
    End Sub

    ' An area load drawn on the 2D plan from four clicks and Enter has the four clicked
    ' corners; a second one is added after it; a single click and Enter adds none.
    <Fact>
    Public Sub Plan_AreaLoadFromFourClicks()
        Dim W As DeepMainElegant = TestProject.MainWindow(1)
        Try
            ' The command as the window's constructor (behind the licence check) registers it.
            DeepCommandManager.AddCommand(New DeepCommand("PushAddUniformAreaLoad", False, W.btnAddUniformAreaLoad, Nothing))
            MOD_Surcharges.UniformAreaSurcharges = Nothing
            Dim X0 As Double = ModMain.DesignSections(0).MyWall(0).X
            Dim Y0 As Double = ModMain.DesignSections(0).MyWall(0).Y
            For n As Integer = 0 To 1
                Dim X() As Double = {X0 - 10 - n * 5, X0 - 2, X0 - 2, X0 - 10 - n * 5}
                Dim Y() As Double = {Y0 - 5, Y0 - 5, Y0 + 5, Y0 + 5}
                DrawArea(W, X, Y)
                Assert.Equal(n, MOD_Surcharges.UniformAreaSurcharges.GetUpperBound(0))
                Dim U As MOD_Surcharges.UniformAreaSurcharge = MOD_Surcharges.UniformAreaSurcharges(n)
                Assert.Equal(3, U.X.GetUpperBound(0))
                For i As Integer = 0 To 3
                    Assert.True(Math.Abs(U.X(i) - X(i)) < 0.1 And Math.Abs(U.Y(i) - Y(i)) < 0.1)
                Next
            Next
            DrawArea(W, {X0 - 5}, {Y0})
            Assert.Equal(1, MOD_Surcharges.UniformAreaSurcharges.GetUpperBound(0))
            Assert.False(DeepCommandManager.IsActive("PushAddUniformAreaLoad"))
        Finally
            ' The plan tab is closed, as the user closes it, so the next tests see the section tabs only.
            For Each P As TabPage In W.TabControlDesignSection.TabPages.Cast(Of TabPage)().Where(Function(T) T.Controls.OfType(Of FRM_DrawPlanNew)().Any()).ToList()
                W.TabControlDesignSection.TabPages.Remove(P)
                P.Dispose()
            Next
        End Try
    End Sub

End Class
