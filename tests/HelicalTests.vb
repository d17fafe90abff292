Public Class HelicalTests

    ' A helical anchor whose plates differ is written into the project text by
    ' HelicalAnchorsToString and read back by StringToHelicals with every plate (one plate per
    ' helix); an anchor of equal plates keeps its one plate.
    <Fact>
    Public Sub HelicalAnchors_RoundTripTheirPlates()
        TestProject.MainWindow(1)
        Dim H() As MOD_Helical.Helical_Anchor = {ModMain.HelicalAnchors(0), ModMain.HelicalAnchors(1)}
        H(0).UseDifferentPlates = True
        H(0).Nhelix = 3
        ReDim H(0).MyPlates(2)
        For k As Integer = 0 To 2
            H(0).MyPlates(k) = New MOD_Helical.Helical_Plate
            H(0).MyPlates(k).Dh = 8 + 2 * k
            H(0).MyPlates(k).S = 3
        Next
        H(1).UseDifferentPlates = False
        Dim Text As String = ""
        MOD_Helical.HelicalAnchorsToString(Text, H, "~", ModMain.MyVersion)

        Dim R() As MOD_Helical.Helical_Anchor = Nothing
        MOD_Helical.StringToHelicals(Text, R, 0, "~", ModMain.MyVersion)
        Assert.Equal(2, R.Length)
        Assert.Equal(New Double() {8, 10, 12}, R(0).MyPlates.Select(Function(P) P.Dh).ToArray())
        Assert.Single(R(1).MyPlates)
        Assert.Equal(H(1).MyPlates(0).Dh, R(1).MyPlates(0).Dh)
    End Sub

    ' An anchor sized by the torque rating method: Helical_GEOCAP returns kT x TorqueRating,
    ' capped by the plates' Qs, as the ultimate capacity (10 x 4 = 40), and 40 / GammaBearing as
    ' the design capacity.
    <Fact>
    Public Sub TorqueRatingMethod_ReturnsTheUltimateCapacity()
        TestProject.MainWindow(1)
        Dim H As MOD_Helical.Helical_Anchor = ModMain.HelicalAnchors(0)
        H.UseTorqueRatingMethod = True
        H.kT = 10 : H.TorqueRating = 4 : H.Nhelix = 1 : H.MyPlates(0).Qs = 87
        Dim SP As Support
        ReDim SP.CapGEOcalc(0)
        Dim DS As DesignSection = ModMain.DesignSections(0)
        Dim QDES As Double
        Dim Qult As Double = H.Helical_GEOCAP(0, DS.Stages(0), DS.Stages(0), H, DS.MyWall(0), H.MyTB, SP, Nothing, DS.Water(0), 1, MODsoils.Soils, Nothing, DS, 2.0, 2.0, QDES, False, False)
        Assert.Equal(40.0, Qult, 6)
        Assert.Equal(20.0, QDES, 6)
    End Sub

    ' An anchor sized by the bearing plate method, its one plate 10 deep: a limiting effective
    ' stress far above the stress at the plate leaves the capacity as without the limit, and a
    ' limit near zero lowers it.
    <Fact>
    Public Sub BearingPlateMethod_LimitingStress_CapsTheStress()
        TestProject.MainWindow(1)
        Dim H As MOD_Helical.Helical_Anchor = ModMain.HelicalAnchors(0)
        H.UseTorqueRatingMethod = False
        H.UseDifferentPlates = False
        H.Nhelix = 1 : H.InitialOffset = 0 : H.MyPlates(0).Qs = 1.0E+30
        Dim DS As DesignSection = ModMain.DesignSections(0)
        Dim SP As Support
        ReDim SP.CapGEOcalc(0)
        SP.X = DS.MyWall(0).X : SP.Z = DS.MyWall(0).Top - 10 : SP.Angle = 0 : SP.Lfree = 10 : SP.Lfix = 5
        Dim Q(2) As Double
        For k As Integer = 0 To 2
            H.UseLimitingEffectiveStress = (k > 0)
            H.LimitSVE = If(k = 1, 1.0E+30, 0.000001)
            Dim QDES As Double
            Q(k) = H.Helical_GEOCAP(0, DS.Stages(0), DS.Stages(0), H, DS.MyWall(0), H.MyTB, SP, ModBorings.Borings(DS.BoringIndex), DS.Water(0), 1, MODsoils.Soils, New MOD_SoilCodes.General_SoilCode, DS, 2.0, 2.0, QDES, False, False)
        Next
        Assert.True(Q(0) > 0)
        Assert.Equal(Q(0), Q(1), 6)
        Assert.True(Q(2) < Q(0))
    End Sub

    ' File > New in metric units converts the helical anchor catalog from its inch-foot values:
    ' the shaft area (1.304 in2) by the area factor into cm2, as its caption says, and the torque
    ' factor (10 /ft) once by 1 / length into 1/m.
    <Fact>
    Public Sub MetricCatalog_ConvertsShaftAreaAndTorqueFactorOnce()
        TestProject.MainWindow(2)
        Dim H As MOD_Helical.Helical_Anchor = ModMain.HelicalAnchors(0)
        Assert.Equal(1.304 * 2.54 ^ 2, H.A, 2)
        Assert.Equal(10 / 0.3048, H.kT, 3)
    End Sub

    ' Anchor 1 of two plates 3 apart, 10 deep, by the bearing plate method, asked as the design
    ' does it (on anchor 0, shaft friction off): with its own shaft friction on over the 4 from
    ' the tip to the last plate (within Lfix 8), the friction adds to both failure modes, so the
    ' ultimate capacity grows by the friction and the design one, where the cylinder governs, by
    ' the friction / GammaShaft (4).
    <Fact>
    Public Sub BearingPlateMethod_ShaftFriction_DesignTakesItOverGammaShaft()
        TestProject.MainWindow(1)
        ModMain.HelicalAnchors(0).IncludeShaftFriction = 0
        Dim H As MOD_Helical.Helical_Anchor = ModMain.HelicalAnchors(1)
        H.UseTorqueRatingMethod = False
        H.UseDifferentPlates = False
        H.Nhelix = 2 : H.InitialOffset = 1 : H.MyPlates(0).S = 3 : H.MyPlates(0).Qs = 1.0E+30
        Dim DS As DesignSection = ModMain.DesignSections(0)
        Dim SP As Support
        ReDim SP.CapGEOcalc(0)
        SP.X = DS.MyWall(0).X : SP.Z = DS.MyWall(0).Top - 10 : SP.Angle = 0 : SP.Lfree = 10 : SP.Lfix = 8
        Dim Q(1), QDES(1) As Double
        For k As Integer = 0 To 1
            H.IncludeShaftFriction = If(k = 1, -1, 0)
            Q(k) = ModMain.HelicalAnchors(0).Helical_GEOCAP(0, DS.Stages(0), DS.Stages(0), H, DS.MyWall(0), H.MyTB, SP, ModBorings.Borings(DS.BoringIndex), DS.Water(0), 1, MODsoils.Soils, New MOD_SoilCodes.General_SoilCode, DS, 2.0, 4.0, QDES(k), False, False)
        Next
        Assert.True(Q(1) > Q(0))
        Assert.Equal((Q(1) - Q(0)) / 4.0, QDES(1) - QDES(0), 6)
    End Sub

End Class
