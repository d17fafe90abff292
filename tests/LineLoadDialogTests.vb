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
        Dim Failure As Exception = Nothing
        Dim T As New System.Threading.Thread(
            Sub()
                Try
                    RunEditLineLoad()
                Catch ex As Exception
                    Failure = ex
                End Try
            End Sub)
        T.SetApartmentState(System.Threading.ApartmentState.STA)
        T.Start()
        Assert.True(T.Join(60000), "the dialog did not close")
        If Failure IsNot Nothing Then Throw New Exception("dialog test failed", Failure)
    End Sub

    Private Shared Sub RunEditLineLoad()
        ' One wall at X = 0 from EL 0 down 20, ground at EL 0 on the left in both stages.
        Dim DS As New MOD_DesignSections.DesignSection
        Dim W As New ModMain.Wall
        W.Name = "Wall 1" : W.X = 0 : W.Top = 0 : W.L = 20 : W.W = 2
        DS.MyWall = {W}
        ReDim DS.Stages(1)
        For i As Integer = 0 To 1
            ReDim DS.Stages(i).SurfaceL(1)
            ReDim DS.Stages(i).SurfaceR(1)
            DS.Stages(i).SurfaceL(0).X = -30 : DS.Stages(i).SurfaceL(0).Y = 0
            DS.Stages(i).SurfaceL(1).X = 0 : DS.Stages(i).SurfaceL(1).Y = 0
            DS.Stages(i).SurfaceR(0).X = 0 : DS.Stages(i).SurfaceR(0).Y = -5 * i
            DS.Stages(i).SurfaceR(1).X = 30 : DS.Stages(i).SurfaceR(1).Y = -5 * i
        Next
        DS.StageCur = 1
        ModMain.DesignSections = {DS}
        ' A surface line load of Pz = 2 at X = -10, added the way the program adds one.
        ModMain.AddNewSurfaceLineLoad(ModMain.DesignSections(0).LineLoads, True, -10, 0, 2, 0, 0)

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
