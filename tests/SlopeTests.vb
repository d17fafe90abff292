Public Class SlopeTests

    Public Sub New()
        TestUi.Start()
    End Sub

    ' A new metric project through the program's File > New (the default boring of one soil),
    ' with a 6 m cut on the right of the wall line in stage 0, the wall taken out and the water
    ' table far below the model: a plain slope in one soil.
    Private Function SimpleSlope() As DesignSection
        TestProject.MainWindow(2)
        With ModMain.DesignSections(0)
            For i As Integer = 0 To .Stages(0).SurfaceR.GetUpperBound(0)
                .Stages(0).SurfaceR(i).Y = .MyWall(0).Top - 6
            Next
            .Water(0).Z(0) = .MyWall(0).Top - 1000
            .Water(0).Zexc(0) = .MyWall(0).Top - 1000
            .MyWall(0).IsActive(0) = False
            .Stages(0).WallIsActive = False
            .SlopeSR(0).UseWallShear = False
            .Stages(0).AnalyzeSlopeStability = True
        End With
        ModMain.EnableSlopeItems = True
        Return ModMain.DesignSections(0)
    End Function

    Private Function CriticalFS(ByRef DS As DesignSection) As Double
        Dim S As New MOD_SlopeStabl.SlidingSurface
        S.CalculateForOneStage(0, DS, New TextBox)
        Assert.True(DS.Stages(0).SlopeStabIsCalculated)
        Assert.True(DS.Stages(0).SlopeSur.FSrotExists)
        Return DS.Stages(0).SlopeSur.FSrot
    End Function

    ' The search keeps the lowest FS of its trial surfaces (also held by the critical centre), and
    ' that FS belongs to the critical surface: Bishop's routine run again on the kept slices and
    ' moments gives the same value within its iteration tolerance. A soil with 10 degrees more
    ' friction gives a higher critical FS. After File > New, OK of the ribbon's slope options
    ' is accepted (Block divisions is greyed out), and the window then takes the next button.
    <Fact>
    Public Sub SimpleSlope_CriticalSurfaceFS_AndStrongerSoilIsSafer()
        Dim W As DeepMainElegant = TestProject.MainWindow(2)
        Dim Accepted As Boolean
        TestUi.PressWithDialog(Of FRM_SlopeOptions)(W.RBTN_Slope_Options, Sub(F)
                                                                             TestUi.Press(F.BTNOk)
                                                                             Accepted = Not F.Visible
                                                                             If F.Visible Then TestUi.Press(F.BTNCancel)
                                                                         End Sub)
        Assert.True(Accepted And W.Enabled)
        Dim Wl As ModMain.Wall = ModMain.DesignSections(0).MyWall(0)
        ModMain.AddNewTieback(ModMain.DesignSections(0).Supports, Wl.X, Wl.Top - 2, Wl.X + 10, Wl.Top - 6, 5, ModMain.Tiebacks(0), 0, 0, -1, 0)
        TestUi.Press(W.BTN_Stage_Add)
        Assert.Equal(1, ModMain.DesignSections(0).Stages.GetUpperBound(0))
        ' The slope module switched on in the section view's command box, Slope stability ticked on
        ' the ribbon in both stages and the ribbon's Calculate All: once the stage 0 tab is picked, the
        ' section list shows the lowest critical FS of the stages (the slope runs before the envelopes)
        ' and the tieback's largest |R| / S of this run (the support envelopes run before the wall's).
        Dim View As FormMainNew = W.tabFormHash(W.TabControlDesignSection.SelectedTab)
        TestUi.TypeCommand(View, "ENABLE SLOPE ITEMS")
        For St As Integer = 0 To 1
            View.TBC_Stages.SelectedIndex = St
            Application.DoEvents()
            TestUi.Press(W.CHK_Slope_Use)
        Next
        ModMain.Calc_Message = ""
        TestUi.Press(W.btnCalcAll)
        Dim Limit As Date = Now.AddMinutes(3)
        While Not ModMain.Calc_Message.Contains("END DESIGN SECTION") And Now < Limit
            Threading.Thread.Sleep(50)
            Application.DoEvents()
        End While
        View.TBC_Stages.SelectedIndex = 0
        Application.DoEvents()
        Dim St0 As Stage = ModMain.DesignSections(0).Stages(0), St1 As Stage = ModMain.DesignSections(0).Stages(1)
        Assert.True(St0.SlopeStabIsCalculated And St1.SlopeStabIsCalculated)
        Assert.Equal(CStr(Math.Round(Math.Min(St0.SLPcrit.FSrot, St1.SLPcrit.FSrot), 3)), W.LST_Sections.Items(0).SubItems(3).Text)
        Dim SP As Support = ModMain.DesignSections(0).Supports(0)
        Assert.Equal(CStr(Math.Round(Math.Max(Math.Abs(SP.Fx(0)), Math.Abs(SP.Fx(1))) / SP.S, 1)), W.LST_Sections.Items(0).SubItems(2).Text)

        Dim DS As DesignSection = SimpleSlope()
        Dim FS1 As Double = CriticalFS(DS)
        Assert.True(FS1 > 0)
        ' The critical centre carries the same minimum.
        Assert.Equal(FS1, DS.Stages(0).SLPcrit.FSrot, 6)
        Dim SF As MOD_SlopeStabl.SlidingSurface = DS.Stages(0).SlopeSur
        Assert.True(SF.Slices.Length > 0)
        ' Bishop's iteration (SlopeSearch.Type 0) run again on the kept slices and moments.
        Dim Code As New MOD_SoilCodes.General_SoilCode
        ReDim Code.S(0)
        MOD_SoilCodes.Reset_SoilCode(Code)
        SF.Slope_Bishop(0, DS, SF, DS.SlopeSR(0), ModBorings.Borings(1), SF.DR_Side, DS.Stages(0).SLPcrit, SF.YlimMIN, SF.YlimMax,
                        DS.ProjectInfo.UnitSystem, MODsoils.Soils, Code)
        Assert.True(SF.FSrotExists)
        Assert.InRange(SF.FSrot, FS1 * 0.98, FS1 * 1.02)

        Dim DS2 As DesignSection = SimpleSlope()
        Dim s1 As Integer = ModBorings.Borings(1).Layers(1)
        MODsoils.Soils(s1).FR = MODsoils.Soils(s1).FR + 10
        Dim FS2 As Double = CriticalFS(DS2)
        Assert.True(FS2 > FS1)
    End Sub

    ' Soil nails written by SoilNailsToString come back through SoilNailsFromString with the same
    ' geometry and stage settings, and the reader stops right after the block.
    <Fact>
    Public Sub SoilNails_RoundTripThroughProjectText()
        Dim caS As String = "~"
        Dim Ver As Double = 9.041
        Dim DS As DesignSection
        ReDim DS.SoilNails(1)
        DS.SoilNails(0) = New MOD_SlopeStabl.SoilNail(1, 0, 0.0, 100.0, 8.0, 96.0, 0)
        DS.SoilNails(0).Name = "Nail 1"
        DS.SoilNails(1) = New MOD_SlopeStabl.SoilNail(1, 1, 0.0, 98.5, 9.5, 94.0, 0)
        DS.SoilNails(1).Name = "Nail 2"
        DS.SoilNails(1).S = 1.25
        DS.SoilNails(1).PlateIndex = 3

        Dim e As String = "before" & vbCrLf
        Dim n As Integer = e.Length
        MOD_SlopeStabl.SoilNailsToString(DS, caS, e, Ver)
        e &= "after" & vbCrLf

        Dim DS2 As DesignSection
        MOD_SlopeStabl.SoilNailsFromString(e, n, DS2, caS, Ver)

        Assert.Equal(1, DS2.SoilNails.GetUpperBound(0))
        For i As Integer = 0 To 1
            Assert.Equal(DS.SoilNails(i).Name, DS2.SoilNails(i).Name)
            Assert.Equal(DS.SoilNails(i).X, DS2.SoilNails(i).X)
            Assert.Equal(DS.SoilNails(i).Z, DS2.SoilNails(i).Z)
            Assert.Equal(DS.SoilNails(i).X2, DS2.SoilNails(i).X2)
            Assert.Equal(DS.SoilNails(i).Z2, DS2.SoilNails(i).Z2)
            Assert.Equal(DS.SoilNails(i).Angle, DS2.SoilNails(i).Angle)
            Assert.Equal(DS.SoilNails(i).S, DS2.SoilNails(i).S)
            Assert.Equal(DS.SoilNails(i).PlateIndex, DS2.SoilNails(i).PlateIndex)
            Assert.Equal(DS.SoilNails(i).IsActive, DS2.SoilNails(i).IsActive)
        Next
        Assert.Equal("after", e.Substring(n, 5))
    End Sub

    ' Clouterre's criterion 4 for a sheared nail is the lesser of Tc0 = 3.12 Mo/Lo (1 - (Tn/Rn)^2)
    ' and Tc4max = 1.62 Mo/Lo (1 - (Tn/Rn)^2) + 0.24 pu D Lo: with Mo = 10, Lo = 0.5, Tn = 0 and
    ' pu = 100 on a bar of 0.1, Tc0 is 62.4 and Tc4max 32.4 + 1.2 ConvDX, so C4 is Tc4max.
    <Fact>
    Public Sub SoilNailShear_CriterionC4_IsTheLesserOfTc0AndTc4max()
        TestProject.MainWindow(2)
        Dim I As MODprojectInfo.ProjectInformation = ModMain.DesignSections(0).ProjectInfo
        Dim NL As New MOD_SlopeStabl.SoilNail(1, 0, 0.0, 100.0, 8.0, 96.0, 0)
        Dim Tc4max As Double = 1.62 * 10 / 0.5 + 0.24 * 100 * 0.1 * I.ConvDX * 0.5
        Assert.True(Tc4max < 62.4)
        Assert.Equal(Tc4max, NL.CriterionC4(100.0, 0.0, 10.0, 0.1, 0.5, 0.0, 100.0, I), 9)
    End Sub
End Class
