Public Class LineLoadDialogTests

    Public Sub New()
        TestUi.Start()
    End Sub

    ' FRM_EditLineLoad opened on a line load of the current stage of DesignSections(0) shows the
    ' load's values; a new magnitude typed in the Pz box and OK change the load in that stage only
    ' (and GetValues reports OK). The dialog runs modally inside the constructor, so a timer on
    ' the same STA thread plays the user while it is shown.
    <Fact>
    Public Sub EditLineLoad_OkWritesNewMagnitudeToStage()
        TestUi.RunSta(AddressOf RunEditLineLoad)
    End Sub

    Private Shared Sub RunEditLineLoad()
        ' A new US-unit project through the program's File > New, with a second stage added by
        ' the section view's Add Stage command (which makes it the current stage).
        ' The view's drawing is held (UserIsDeletingStagesNow, the program's flag for stages in
        ' flux) while its stage tabs are rebuilt: under Mono, adding the first tab raises
        ' SelectedIndexChanged, whose redraw would start the rebuild again without end.
        Dim View As FormMainNew = TestProject.MainWindow(1).tabFormHash.Values.First()
        MOD_DesignSections.UserIsDeletingStagesNow = True
        Try
            View.AddStageToolStripMenuItem.PerformClick()
        Finally
            MOD_DesignSections.UserIsDeletingStagesNow = False
        End Try
        Assert.Equal(1, ModMain.DesignSections(0).StageCur)
        ' A surface line load of Pz = 2 on the ground 10 left of the wall, added the way the
        ' program adds one.
        Dim W As ModMain.Wall = ModMain.DesignSections(0).MyWall(0)
        ModMain.AddNewSurfaceLineLoad(ModMain.DesignSections(0).LineLoads, True, W.X - 10, W.Top, 2, 0, 0)

        Dim Shown As String = Nothing
        Dim Ticks As Integer = 0
        Dim Tm As New System.Windows.Forms.Timer With {.Interval = 100}
        AddHandler Tm.Tick,
            Sub()
                Ticks += 1
                Dim F As FRM_EditLineLoad = Application.OpenForms.OfType(Of FRM_EditLineLoad)().FirstOrDefault()
                If F Is Nothing OrElse Not F.Visible Then
                    If Ticks > 100 Then Tm.Stop()
                    Exit Sub
                End If
                Tm.Stop()
                Shown = F.TXT_Pz.Text
                F.TXT_Pz.Text = CStr(7.5)
                F.BTNOk.PerformClick()
                ' If OK did not close it, Cancel does, so the test cannot hang.
                If F.Visible Then F.BTNCancel.PerformClick()
            End Sub
        Tm.Start()

        Dim Frm As New FRM_EditLineLoad(0, ModMain.DesignSections(0).StageCur, 0)
        Tm.Dispose()

        Assert.Equal(CStr(2.0), Shown)
        Assert.True(Frm.GetValues)
        Assert.Equal(7.5, ModMain.DesignSections(0).LineLoads(0).Pz(1))
        Assert.Equal(2.0, ModMain.DesignSections(0).LineLoads(0).Pz(0))
    End Sub

End Class
