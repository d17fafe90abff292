Public Class LoadsTests

    Public Sub New()
        TestUi.Start()
    End Sub

    ' A design section's strip surcharge plus the project's point load and vehicle go into the
    ' project text the way GetMyInputToText_V8 joins them (section surcharge list: upper bound
    ' line then SurchargeToString records; after the sections: area loads, surcharge grids, point
    ' loads, vehicles) and come back through the readers in the order of
    ' StringToDesignSectionFromVersions8. Every value must read back equal.
    <Fact>
    Public Sub StripSurcharge_PointLoad_Vehicle_RoundTripThroughProjectText()
        Dim caS As String = "~"
        Dim Ver As Double = 8.2
        Dim nST As Integer = 1

        Dim S As New ModMain.Surcharge
        S.Name = "Strip 1" : S.IsSurface = True : S.IsPerm = True : S.WallIndex = 0
        ReDim S.IsActive(nST), S.X(1), S.Z(1, nST), S.qZ(1, nST), S.qX(1, nST)
        S.X(0) = -8 : S.X(1) = -2
        For k As Integer = 0 To nST
            S.IsActive(k) = (k = 1)
            S.Z(0, k) = 100 : S.Z(1, k) = 100
            S.qZ(0, k) = 12.5 : S.qZ(1, k) = 20 : S.qX(0, k) = 0 : S.qX(1, k) = 0
        Next

        Dim P As New MOD_Surcharges.PointLoad(nST, "Column A")
        P.X = -6.5 : P.Y = 3.25 : P.IsPerm = True
        P.Z(0) = 100 : P.Z(1) = 99.5 : P.Pz(0) = 0 : P.Pz(1) = 250 : P.IsActive(1) = True

        Dim Zs() As Double = {100, 99}
        Dim V As New MOD_Surcharges.Vehicle(1, nST, -10, 4, Zs, "Truck")
        V.THETA(1) = 30 : V.AxleLoad(1) = 160
        V.SetWheelCoordinates()

        MOD_Surcharges.UniformAreaSurcharges = Nothing
        MOD_Surcharges.SurchargeGrids = Nothing
        MOD_Surcharges.PointLoads = {P}
        MOD_Surcharges.Vehicles = {V}

        ' writer
        Dim AA As String = "0" & vbCrLf
        ModMain.SurchargeToString(AA, S, caS, Ver, nST)
        AA &= MOD_Surcharges.UniformAreaSurcharges_ToString(MOD_Surcharges.UniformAreaSurcharges, caS)
        AA &= MOD_Surcharges.SurchargeGrids_ToString(MOD_Surcharges.SurchargeGrids, caS)
        AA &= MOD_Surcharges.PointLoads_ToString(MOD_Surcharges.PointLoads, caS)
        AA &= MOD_Surcharges.Vehicles_ToString(MOD_Surcharges.Vehicles, caS)

        MOD_Surcharges.PointLoads = Nothing
        MOD_Surcharges.Vehicles = Nothing

        ' reader
        Dim n As Integer = 0
        Dim nS As Integer = CInt(AA.Substring(0, AA.IndexOf(vbCrLf)))
        n = nS.ToString.Length + 2
        Dim S2 As New ModMain.Surcharge
        n = ModMain.StringToSurcharge(AA, n, S2, caS, Ver)
        MOD_Surcharges.UniformAreaSurcharges_FromString(AA, n, MOD_Surcharges.UniformAreaSurcharges, caS, Ver)
        MOD_Surcharges.SurchargeGrids_FromString(AA, n, MOD_Surcharges.SurchargeGrids, caS, Ver)
        MOD_Surcharges.PointLoads_FromString(AA, n, MOD_Surcharges.PointLoads, caS, Ver)
        MOD_Surcharges.Vehicles_FromString(AA, n, MOD_Surcharges.Vehicles, caS, Ver)

        Assert.Equal(AA.Length, n)
        Assert.Equal(0, nS)
        Assert.Equal(S.Name, S2.Name)
        Assert.Equal(S.IsPerm, S2.IsPerm)
        Assert.Equal(S.X, S2.X)
        Assert.Equal(S.IsActive, S2.IsActive)
        Assert.Equal(S.qZ(1, 1), S2.qZ(1, 1))
        Assert.Null(MOD_Surcharges.UniformAreaSurcharges)
        Assert.Null(MOD_Surcharges.SurchargeGrids)

        Dim P2 As MOD_Surcharges.PointLoad = MOD_Surcharges.PointLoads(0)
        Assert.Equal(P.Name, P2.Name)
        Assert.Equal(P.X, P2.X)
        Assert.Equal(P.Y, P2.Y)
        Assert.Equal(P.IsPerm, P2.IsPerm)
        Assert.Equal(P.Z, P2.Z)
        Assert.Equal(P.Pz, P2.Pz)
        Assert.Equal(P.IsActive, P2.IsActive)

        Dim V2 As MOD_Surcharges.Vehicle = MOD_Surcharges.Vehicles(0)
        Assert.Equal(V.name, V2.name)
        Assert.Equal(V.Type, V2.Type)
        Assert.Equal(V.AxleOffset, V2.AxleOffset)
        Assert.Equal(V.AxleLoad, V2.AxleLoad)
        Assert.Equal(V.THETA, V2.THETA)
        Assert.Equal(V.IsActive, V2.IsActive)
        ' wheel positions are rebuilt by the reader from the stored geometry
        Assert.Equal(V.xA(1, 1, 1), V2.xA(1, 1, 1), 9)
        Assert.Equal(V.yA(1, 1, 1), V2.yA(1, 1, 1), 9)
    End Sub

    ' A strip surcharge saved at version 8.173 (cutoff flag written from 8.172) reads back its
    ' cutoff flag and the reader ends exactly at the end of the record.
    <Fact>
    Public Sub StripSurcharge_AtVersion8173_ReadsBackCutOffAndEndsAtRecordEnd()
        Dim caS As String = "~"
        Dim Ver As Double = 8.173
        Dim nST As Integer = 1
        Dim S As New ModMain.Surcharge
        S.Name = "Strip 1" : S.IsSurface = True : S.CutOffAboveElevation = True
        ReDim S.IsActive(nST), S.X(1), S.Z(1, nST), S.qZ(1, nST), S.qX(1, nST)
        Dim AA As String = ""
        ModMain.SurchargeToString(AA, S, caS, Ver, nST)
        Dim S2 As New ModMain.Surcharge
        Dim n As Integer = ModMain.StringToSurcharge(AA, 0, S2, caS, Ver)
        Assert.Equal(AA.Length, n)
        Assert.True(S2.CutOffAboveElevation)
    End Sub

    ' A buried inclined strip surcharge (not a surface load) from x -10 to -4, its line falling
    ' from elevation 9 to 8, 10 per unit length: a point on the line gets the load's own vertical
    ' intensity, as on a surface strip, and a point below the line within the strip's x range gets
    ' the stress integrated over the strip, not 0 (SZ_StripLoad, ModMain.VerticalStripWallSurcharges.vb).
    <Fact>
    Public Sub BuriedInclinedStrip_VerticalStressOnAndBelowTheLine()
        Dim W As New ModMain.Wall
        W.WallType = 0 : W.X = 0 : W.W = 1 : W.Top = 10
        Dim ST As New ModMain.Stage
        ReDim ST.SurfaceL(1), ST.SurfaceR(1)
        ST.SurfaceL(0).X = -30 : ST.SurfaceL(0).Y = 10 : ST.SurfaceL(1).X = 0 : ST.SurfaceL(1).Y = 10
        ST.SurfaceR(0).X = 1 : ST.SurfaceR(0).Y = 5 : ST.SurfaceR(1).X = 30 : ST.SurfaceR(1).Y = 5
        Dim S As New ModMain.Surcharge
        S.IsSurface = False : S.IsPerm = True
        ReDim S.IsActive(0), S.X(1), S.Z(1, 0), S.qZ(1, 0), S.qX(1, 0)
        S.IsActive(0) = True
        S.X(0) = -10 : S.X(1) = -4
        S.Z(0, 0) = 9 : S.Z(1, 0) = 8
        S.qZ(0, 0) = 10 : S.qZ(1, 0) = 10
        Dim DS As New MOD_DesignSections.DesignSection
        Dim MyN As Integer = 0, v As Double = 0.3, LF As Double = 1, qPerm As Double = 0, y As Double = 0
        Dim Fields As Boolean = True
        Dim x As Double = -7, zOnLine As Double = 8.5, zBelow As Double = 5

        Dim qOn As Double = ModMain.Calculate_SZ_StripLoads_AtPoint(MyN, {S}, x, y, zOnLine, v, ST, W, DS, LF, LF, qPerm, Fields)
        Dim qBelow As Double = ModMain.Calculate_SZ_StripLoads_AtPoint(MyN, {S}, x, y, zBelow, v, ST, W, DS, LF, LF, qPerm, Fields)

        Assert.Equal(10.0, qOn, 9)
        Assert.True(qBelow > 0)
    End Sub
End Class
