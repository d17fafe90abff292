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

    ' Facing checks (FHWA): RAT1, the nail head to maximum force ratio, is 0.6 up to a spacing of
    ' 1 m, 1 from 3 m and 0.5 + (s - 0.5) / 5 between, the spacing taken in metres. One nail of
    ' maximum force 100 on a facing 2 m tall, 2 m apart: on the second facing (index 1) of a metric
    ' project RAT1 is 0.8 and the head force 80; 7 ft apart on a 7 ft facing of a US project (2.13
    ' m), 0.827 and 82.7.
    <Fact>
    Public Sub SoilNailFacing_HeadForceRatio_FromTheSpacingInMetres()
        For Each U As Integer In {2, 1}
            TestProject.MainWindow(U)
            Dim DS As DesignSection = ModMain.DesignSections(0)
            Dim s As Double = If(U = 2, 2.0, 7.0)
            Dim Fi As Integer = If(U = 2, 1, 0)
            ReDim DS.SoilNails(0)
            DS.SoilNails(0) = New MOD_SlopeStabl.SoilNail(0, 0, 0.0, -s / 2, 8.0, -s / 2 - 2, 0)
            DS.SoilNails(0).ResetStageResults(0)
            DS.SoilNails(0).ConnectToFacing = True
            DS.SoilNails(0).FacingIndex = Fi
            DS.SoilNails(0).S = s
            DS.SoilNails(0).FxMAX(0) = 100
            ReDim DS.SoilNailFacings(1)
            For k As Integer = 0 To 1
                DS.SoilNailFacings(k) = New MOD_SlopeStabl.SoilNailFacing(0)
                DS.SoilNailFacings(k).GenerateFromLine({0.0, 0.0}, {0.0, -s}, 0)
                DS.SoilNailFacings(k).ResetResults(DS)
            Next
            Dim Code As New MOD_SoilCodes.General_SoilCode
            ReDim Code.S(0)
            MOD_SoilCodes.Reset_SoilCode(Code)
            DS.SoilNailFacings(Fi).CalculateBendingMomentsEtc(0, DS, Fi, Code, False, New MOD_SlopeStabl.SlidingSurface, New MOD_SlopeStabl.SlopeSearch, 0, False)
            Dim sM As Double = If(U = 2, s, s * 0.3048)
            Assert.Equal(100 * (0.5 + (sM - 0.5) / 5), DS.SoilNailFacings(Fi).FnailInt(0, 0), 6)
        Next
    End Sub

    ' Moment of a strip surcharge about a slip centre 5 m above the level ground of a new metric
    ' project, the slip line 10 m down, left of the wall: 0 rising to 20 on 4 m of the ground, 40 x
    ' 5, and 2 m down, 40 x 7; a vertical strip 0 at 2 m down rising to 30 at 4 m down, 30 x 8.33;
    ' on the back of the wall, 10 from the top to 3 m down, 30 x 6.5, and 10 at the top rising to
    ' 40 at 3 m down, 75 at 1.8 m down, 75 x 6.8 (-75 x 6.8 with -10 and -40). The vertical load
    ' on a slice (X 0 to 4, level ground, base falling from 4 to 8 m down) of a strip 10 whose
    ' line leaves the slice through its base or its top is that of its part in the slice: 5 m
    ' down from X -2 to 6, 3 m long; from 1 m down at X 1 up to 1 m above the ground at X 3, 1.41
    ' m long.
    <Fact>
    Public Sub StripSurcharge_MomentAndSliceLoad_FollowTheStrip()
        TestProject.MainWindow(2)
        Dim DS As DesignSection = ModMain.DesignSections(0)
        Dim Wl As ModMain.Wall = DS.MyWall(0)
        Dim ST As Stage = DS.Stages(0)
        Dim Top As Double = Wl.Top
        Dim SF As MOD_SlopeStabl.SlopeSurface
        SF.xs = {Wl.X - 20, Wl.X - 1}
        SF.ys = {Top - 10, Top - 10}
        Dim SLP As MOD_SlopeStabl.SlopePoint
        SLP.X = Wl.X - 10 : SLP.Y = Top + 5
        Dim Strip = Function(ByVal X0 As Double, ByVal X1 As Double, ByVal Z0 As Double, ByVal Z1 As Double, ByVal q0 As Double, ByVal q1 As Double, ByVal Surface As Boolean, ByVal OnWall As Boolean) As ModMain.Surcharge
                        Dim S As ModMain.Surcharge
                        S.IsSurface = Surface : S.IsOnWall = OnWall
                        S.IsActive = {True}
                        S.X = {X0, X1}
                        ReDim S.Z(1, 0), S.qX(1, 0), S.qZ(1, 0)
                        S.Z(0, 0) = Z0 : S.Z(1, 0) = Z1
                        S.qX(0, 0) = q0 : S.qX(1, 0) = q1
                        S.qZ(0, 0) = q0 : S.qZ(1, 0) = q1
                        Return S
                    End Function
        Dim LF As Double = 1.0
        Dim Cases As New List(Of Tuple(Of ModMain.Surcharge, Double)) From {
            Tuple.Create(Strip(Wl.X - 15, Wl.X - 11, Top, Top, 0, 20, True, False), 40.0 * 5),
            Tuple.Create(Strip(Wl.X - 15, Wl.X - 11, Top - 2, Top - 2, 0, 20, False, False), 40.0 * 7),
            Tuple.Create(Strip(Wl.X - 10, Wl.X - 10, Top - 2, Top - 4, 0, 30, False, False), 30.0 * (5 + 2 + 4 / 3)),
            Tuple.Create(Strip(Wl.X, Wl.X, Top, Top - 3, 10, 10, False, True), 30.0 * 6.5),
            Tuple.Create(Strip(Wl.X, Wl.X, Top, Top - 3, 10, 40, False, True), 75.0 * 6.8),
            Tuple.Create(Strip(Wl.X, Wl.X, Top, Top - 3, -10, -40, False, True), -75.0 * 6.8)}
        For Each C In Cases
            Assert.Equal(C.Item2, MOD_SlopeStabl.MQx_StripLoad(0, C.Item1, SF, ST, SLP, Wl, LF), 6)
        Next

        Dim qA, qB As Double
        Assert.Equal(30.0, MOD_SlopeStabl.Qy_StripLoad(0, Strip(-2, 6, Top - 5, Top - 5, 10, 10, False, False), 0.0, Top - 4, 4.0, Top - 8, Top, Top, ST, Wl, qA, qB, LF), 6)
        Assert.Equal(10 * Math.Sqrt(2), MOD_SlopeStabl.Qy_StripLoad(0, Strip(1, 3, Top - 1, Top + 1, 10, 10, False, False), 0.0, Top - 4, 4.0, Top - 8, Top, Top, ST, Wl, qA, qB, LF), 6)
    End Sub

    ' The out-of-plane width of the slope's point loads and area surcharges set by the supports
    ' (3D option 2): the widest spacing of the supports active in the stage, a tieback 6 m apart
    ' added in stage 1 widens it there to 6 m, from the wall's 2 m.
    <Fact>
    Public Sub SlopeLoadWidth_FromTheSupportsOfTheStage()
        TestProject.MainWindow(2)
        Dim Wl As ModMain.Wall = ModMain.DesignSections(0).MyWall(0)
        Wl.S = 2 : Wl.Y = 0
        Dim SP(0) As ModMain.Support
        SP(0).IsActive = {False, True}
        SP(0).S = 6
        Dim SL As MOD_SlopeStabl.SlopeSearch
        SL.L3D_Type = 2
        Dim y1, y2 As Double
        MOD_SlopeStabl.Find_Ylimits_PointLoads(1, Wl, SP, Nothing, y1, y2, SL)
        Assert.Equal(-3.0, y1, 9)
        Assert.Equal(3.0, y2, 9)
        y1 = 0 : y2 = 0
        MOD_SlopeStabl.Find_Ylimits_UniformAreaSurcharges(1, Wl, SP, Nothing, y1, y2, SL)
        Assert.Equal(-3.0, y1, 9)
        Assert.Equal(3.0, y2, 9)
        y1 = 0 : y2 = 0
        MOD_SlopeStabl.Find_Ylimits_PointLoads(0, Wl, SP, Nothing, y1, y2, SL)
        Assert.Equal(-1.0, y1, 9)
        Assert.Equal(1.0, y2, 9)
    End Sub

    ' Bishop's routine leaves on the end slices the vertical end forces set there before it
    ' (MomentForces_VerticalEndSoilForces), mobilized by the factor it converges to as their
    ' moment is: 30 on the left and 12 on the right of the critical surface give about 30 / FS and
    ' 12 / FS, not 0.
    <Fact>
    Public Sub Bishop_EndSliceForces_AreMobilizedByTheFactor()
        Dim DS As DesignSection = SimpleSlope()
        CriticalFS(DS)
        Dim SF As MOD_SlopeStabl.SlidingSurface = DS.Stages(0).SlopeSur
        Dim L As Integer = SF.Slices.GetUpperBound(0)
        Assert.True(L > 0)
        SF.Slices(0).TL = 30
        SF.Slices(L).TR = 12
        Dim Code As New MOD_SoilCodes.General_SoilCode
        ReDim Code.S(0)
        MOD_SoilCodes.Reset_SoilCode(Code)
        SF.Slope_Bishop(0, DS, SF, DS.SlopeSR(0), ModBorings.Borings(1), SF.DR_Side, DS.Stages(0).SLPcrit, SF.YlimMIN, SF.YlimMax,
                        DS.ProjectInfo.UnitSystem, MODsoils.Soils, Code)
        Assert.True(SF.FSrotExists)
        Assert.InRange(SF.Slices(0).TL * SF.FSrot, 30 * 0.98, 30 * 1.02)
        Assert.InRange(SF.Slices(L).TR * SF.FSrot, 12 * 0.98, 12 * 1.02)
    End Sub

    ' Morgenstern-Price: the tieback shear put on a slice base adds to the slice's resisting
    ' force whichever side the surface slides toward.
    <Fact>
    Public Sub MorgensternPrice_TiebackBaseShear_ResistsOnBothSides()
        For Each Side As Integer In {-1, 0, 1}
            Dim Sl As New MOD_SlopeStabl.SlopeSlice(0)
            Sl.Wn = 100 : Sl.FR = 0.5 : Sl.c = 5 : Sl.L = 2 : Sl.anDIR = 0.3 : Sl.DR_Side = Side
            Sl.MP_SetRiTi()
            Dim R0 As Double = Sl.MP_Ri
            Sl.tBtiebacks = 25
            Sl.MP_SetRiTi()
            Assert.Equal(R0 + 25, Sl.MP_Ri, 9)
        Next
    End Sub

    ' A line load holding fewer stage entries than the stage analysed takes its last entry, as
    ' its load factor does, and the line loads after it still count. At stage 1, a surface load
    ' of Pz 20, Px 4 kept from stage 0 and one of Pz 30, Px 6 set for stage 1, each over its own
    ' slice: both go on their slices vertically, into Bishop's moment of the horizontal forces
    ' about a centre 5 above the ground (4 x 5 + 6 x 5) and onto the Morgenstern-Price slices.
    <Fact>
    Public Sub LineLoads_WithFewerStageEntries_UseTheirLastStage()
        Dim W As DeepMainElegant = TestProject.MainWindow(2)
        TestUi.Press(W.BTN_Stage_Add)
        Dim DS As DesignSection = ModMain.DesignSections(0)
        Assert.Equal(1, DS.Stages.GetUpperBound(0))
        Dim X As Double = DS.MyWall(0).X, Top As Double = DS.MyWall(0).Top
        Dim Load = Function(ByVal XL As Double, ByVal Pz As Double, ByVal Px As Double, ByVal nSt As Integer) As ModMain.LineLoad
                       Dim LL As ModMain.LineLoad
                       LL.IsSurface = True
                       LL.X = XL
                       ReDim LL.IsActive(nSt), LL.Z(nSt), LL.Px(nSt), LL.Pz(nSt)
                       For i As Integer = 0 To nSt
                           LL.IsActive(i) = True : LL.Z(i) = Top : LL.Px(i) = Px : LL.Pz(i) = Pz
                       Next
                       Return LL
                   End Function
        DS.LineLoads = {Load(X - 15, 20, 4, 0), Load(X - 5, 30, 6, 1)}
        Dim SLP As MOD_SlopeStabl.SlopePoint
        SLP.X = X - 10 : SLP.Y = Top + 5
        Dim Code As New MOD_SoilCodes.General_SoilCode
        ReDim Code.S(0)
        MOD_SoilCodes.Reset_SoilCode(Code)
        Dim S As New MOD_SlopeStabl.SlidingSurface
        S.DR_Side = -1
        S.Slices = {New MOD_SlopeStabl.SlopeSlice(0, X - 20, X - 10, Top - 5, Top - 5, DS, 1),
                    New MOD_SlopeStabl.SlopeSlice(1, X - 10, X - 2, Top - 5, Top - 5, DS, 1)}
        S.Qy_LineLoads(1, S, DS, Code, 0, -1, False, 1.0, False, SLP)
        Assert.Equal(20.0, S.Slices(0).QsurY, 9)
        Assert.Equal(30.0, S.Slices(1).QsurY, 9)
        Assert.Equal(4.0 * 5 + 6.0 * 5, S.MQX_Loads(DS, 1, Code, S, SLP, False, 0, False, 1.0, 0.0, 0.0), 9)
        S.MP_LoadsAddQX_MFX(1, -1, DS.LineLoads, DS.Surcharges, S.Slices, DS, Code, False, 0, SLP, 0.0, 0.0)
        Assert.Equal(4.0, S.Slices(0).QsurX, 9)
        Assert.Equal(6.0, S.Slices(1).QsurX, 9)
    End Sub
End Class
