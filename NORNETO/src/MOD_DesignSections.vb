' Builds a new design section with default settings, and sums the soil stress at a point caused by
' buildings, footings, line loads and strip surcharges. CreateNewDesignSection fills the section
' in a fixed order: project info and the global GeneralInfo, then the wall, surfaces, layers,
' stages, water and supports, and finally metric overrides when the unit system is 2 or more. Each
' stress sum calls four helpers, each in its own Try, so a failing term counts as 0 and the other
' terms are still added. The horizontal footing term goes through Calc_SX3D_Footings_AtPoint,
' which applies a load factor to each active footing and passes it to Calc_SX3D_Footing_AtPoint,
' which drops footings on the ignored side.
Option Strict Off
Option Explicit On
Imports System.Math
Imports System.Reflection
Imports Microsoft.SqlServer.Server
Imports NORNETO.MODgraphs

Partial Module MOD_DesignSections

    Public WhatCalledMe As String 'Debugging *********
    ''' <summary>
    ''' Starts at -1, a value no array index takes.
    ''' </summary>
    Public CopyDesignSectionIndex As Integer = -1

    Public UserIsDeletingStagesNow As Boolean
    Public UpdateFormMainNewTabsNow As Boolean

    Public UseCodeMode As Boolean = False
    Public CodeModeIndex As Integer = 0
    Public Default_ConcCode As Integer
    Public Default_SteelCode As Integer
    Public Default_SteelCodeULT As Integer

    ''' <summary>
    ''' The Default_ pair starts with the same values as UseCodeMode and CodeModeIndex, False and 0.
    ''' </summary>
    Public Default_UseCodeMode As Boolean = False
    Public Default_CodeModeIndex As Integer = 0

    ''' <summary>
    ''' The later steps depend on this order: the wall must exist before DetermineSurface and
    ''' DetermineLayers read DS.MyWall(0), and the stages must exist before supports and dates are
    ''' set from DS.Nstages and DS.Stages.
    ''' </summary>
    Public Sub CreateNewDesignSection(ByRef DS As DesignSection, ByRef MyU As Integer)
        Dim N As Integer, i As Integer
        ' N copies the unit system passed in; the unit branches near the end test N.
        N = MyU
        DS.MyInfo.UnitSystem = MyU

        ResetProjectInfo(DS.ProjectInfo, MyU)
        ' MyInfo and the module-wide GeneralInfo both take the freshly reset project info;
        ' SetUpDefaultWall and ResetWater later receive GeneralInfo.
        DS.MyInfo = DS.ProjectInfo
        GeneralInfo = DS.MyInfo

        ' Only SurfaceSettings is resized here, so WaterSettings and LayerLineSettings must
        ' already hold an element 0 before this method runs.
        ReDim Preserve DS.SurfaceSettings(0)
        DS.SurfaceSettings(0).MyPen = New Pen(Color.Black, 2)
        DS.SurfaceSettings(0).BackColor = Color.White
        DS.SurfaceSettings(0).ForeColor = Color.Black
        DS.SurfaceSettings(0).MarkSize = 5
        DS.SurfaceSettings(0).UseBackColor = True
        DS.SurfaceSettings(0).MarkStyle = 4

        DS.WaterSettings(0).MyPen = New Pen(Color.Blue, 2)
        DS.WaterSettings(0).BackColor = Color.White
        DS.WaterSettings(0).ForeColor = Color.Black
        DS.WaterSettings(0).MarkSize = 5
        DS.WaterSettings(0).UseBackColor = True
        DS.WaterSettings(0).MarkStyle = 5

        DS.LayerLineSettings(0).MyPen = New Pen(Color.LightGray, 1)
        DS.LayerLineSettings(0).MyPen.DashStyle = Drawing2D.DashStyle.Dash
        DS.LayerLineSettings(0).BackColor = Color.White
        DS.LayerLineSettings(0).ForeColor = Color.Black
        DS.LayerLineSettings(0).MarkSize = 5
        DS.LayerLineSettings(0).UseBackColor = True
        DS.LayerLineSettings(0).MarkStyle = 5


        DS.UseLoadCombination = False
        DS.LoadCombinationIndex = -1

        ' SetDefaultGlobal reads MyInfo, and the result is then copied back into ProjectInfo.
        SetDefaultGlobal(DS.GlobalXY, DS.MyInfo)
        DS.ProjectInfo = DS.MyInfo
        DS.Name = "New Section"
        DS.MySteelCode = 0
        DS.MySupportSteelCodeALL = 0
        DS.MySupportSteelCodeULT = 2
        DS.ConcCodeIndex = 0
        DS.SteelCodeIndex = 0
        DS.Crack_AllowWidth_LongTerm = 0.2
        DS.Crack_AllowWidth_ShortTerm = 0.3
        ' The section starts with exactly one wall, and its index entry points at element 0.
        ReDim Preserve DS.MyWall(0)
        ReDim Preserve DS.MyWallIndex(0)
        DS.MyWallIndex(0) = 0

        Try
            DS.StagesR = Nothing
        Catch ex As Exception

        End Try

        SetUpDefaultWall(DS.MyWall(0), GeneralInfo, 0)
        Set_Default_RTwall(DS.RT_Wal(0), DS.MyWall(0), DS.ProjectInfo)

        ReDim DS.Surfaces(0)
        ' The surface and layers are derived from the default wall and the global Borings, so they
        ' follow the wall's defaults.
        DetermineSurface(DS.Surfaces(0), True, DS.MyWall(0), DS.GlobalXY, DS.MyInfo, Borings)
        DetermineLayers(DS.Surfaces, True, DS.MyWall(0), DS.GlobalXY, DS.MyInfo, Borings)
        SetUpDefaultStages(DS.Stages, DS.Nstages, DS)

        DS.STAT_AutoSTRconfidence = False
        DS.STAT_Confidence = 95
        DS.STAT_nITER = 400
        DS.STAT_Use = False

        DS.LinkToDesignSection = False
        DS.LinkIndex = -1
        ' Water gets one element before ResetWater fills it; SetDefaultSupports then uses the
        ' stage count from SetUpDefaultStages.
        ReDim Preserve DS.Water(0)
        ResetWater(DS.Water, DS, GeneralInfo)
        SetDefaultSupports(DS.Supports, DS.Nstages, DS)

        ReDim DS.SlopeSR(0)
        DefaultSlopeSearch(DS.SlopeSR(0), DS)

        ReDim DS.DEEP_RED(0)
        Reset_RedesignParameters(DS.DEEP_RED(0), DS.MyInfo)

        Try
            DS.PrescribedLoads = Nothing
        Catch ex As Exception
        End Try

        Try
            ' ProjectInfo is reset a second time, after the steps above have already used it, and
            ' MyInfo is copied from the result.
            ResetProjectInfo(DS.ProjectInfo, MyU)
            DS.MyInfo = DS.ProjectInfo
        Catch ex As Exception
        End Try


        Try
            ' A failure here is shown to the user in a message box; the other Try blocks in this
            ' method fail silently.
            Set_Default_Dates(DS.Stages, DS)
        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try

        Try
            ' With N = 2, the unit system is written to ProjectInfo first and then copied into
            ' MyInfo, so both end up as 2.
            If N = 2 Then
                DS.ProjectInfo.UnitSystem = 2
                DS.MyInfo.UnitSystem = 2
                DS.MyInfo = DS.ProjectInfo
            End If
        Catch ex As Exception
        End Try

        Try
            ' With N >= 2 the axes are labelled in metres and a metric default is laid out: the
            ' ground is at Z 100, the wall is 15 long and 0.5 wide, and the view runs from X -25
            ' to 25 and from Z 80 to 110. Other values keep the feet labels and the limits from
            ' ResetProjectInfo.
            If N >= 2 Then
                DS.GlobalXY.Ytitle = "Z" & vbCrLf & "(m)"
                DS.GlobalXY.Xtitle = "X (m)"
                DS.MyWall(0).Top = 100
                For i = 0 To DS.Stages(0).SurfaceL.GetUpperBound(0)
                    DS.Stages(0).SurfaceL(i).Y = 100
                Next i
                For i = 0 To DS.Stages(0).SurfaceR.GetUpperBound(0)
                    DS.Stages(0).SurfaceR(i).Y = 100
                Next i

                DS.MyWall(0).WallType = 1
                DS.MyWall(0).L = 15
                DS.MyWall(0).W = 0.5
                DS.MyWall(0).S = 1
                DS.MyWall(0).Sact = 1
                DS.MyWall(0).Spass = 1
                DS.MyWall(0).Diaphragm(0).Bf = 100
                DS.MyWall(0).Diaphragm(0).Bw = 100
                DS.MyWall(0).Diaphragm(0).D = 50
                ' With Bf = 100 and D = 50, A = 5000 and Ixx = 100 * 50^3 / 12 ≈ 1,041,666.67.
                DS.MyWall(0).Diaphragm(0).A = DS.MyWall(0).Diaphragm(0).Bf * DS.MyWall(0).Diaphragm(0).D
                DS.MyWall(0).Diaphragm(0).Ixx = DS.MyWall(0).Diaphragm(0).Bf * DS.MyWall(0).Diaphragm(0).D ^ 3 / 12
                ' The left ground line starts at -25 and the right one ends at 25; the first right
                ' point at 0.5 matches the wall width W set above.
                DS.Stages(0).SurfaceL(0).X = -25
                DS.Stages(0).SurfaceR(DS.Stages(0).SurfaceR.GetUpperBound(0)).X = 25
                DS.Stages(0).SurfaceR(0).X = 0.5

                DS.ProjectInfo.Right = 25
                DS.ProjectInfo.Left = -25
                DS.ProjectInfo.Top = 110
                DS.ProjectInfo.Bottom = 80
                DS.MyInfo = DS.ProjectInfo
                DS.Water(0).Z(0) = 95
                DS.Water(0).Zexc(0) = 95

                ' Borings(1), a module-wide array, is moved to X -20 with both elevations at 100,
                ' so it must already exist.
                Borings(1).Z = 100
                Borings(1).X = -20
                Borings(1).Y = 0
                Borings(1).EL(0) = 100
                Borings(1).EL(1) = 100

                DS.GlobalXY.MajorGridY = 5
                DS.GlobalXY.MinorGridY = 2.5
            Else
                DS.GlobalXY.Ytitle = "Z" & vbCrLf & "(ft)"
                DS.GlobalXY.Xtitle = "X (ft)"
            End If
            ' Both branches copy the project limits into the plot axes; an exception earlier in
            ' this Try skips this copy.
            DS.GlobalXY.Xmax = DS.ProjectInfo.Right
            DS.GlobalXY.Xmin = DS.ProjectInfo.Left
            DS.GlobalXY.Ymax = DS.ProjectInfo.Top
            DS.GlobalXY.Ymin = DS.ProjectInfo.Bottom
            DS.GlobalXY.UseMinorTickY = True
        Catch ex As Exception
        End Try

        Try
            DS.Soil_Changes = Nothing
        Catch ex As Exception
        End Try

    End Sub


    ''' <summary>
    ''' Sums the vertical stress at (x, y, z) from four sources. F_LV and F_LP from the first soil
    ''' code entry are passed to the line and strip load helpers. The flag form of qPERMcalculated
    ''' picks this overload; the Double accumulator picks the one below.
    ''' </summary>
    Public Function Calculate_SZ3D_AtPoint(ByRef MyN As Integer, ByRef BL() As Building, ByRef FT() As Footing, ByRef LL() As LineLoad, ByRef SUR() As Surcharge, ByRef x As Double, ByRef y As Double, ByRef z As Double, ByRef v As Double, ByRef ST As Stage, ByRef MyW As Wall, ByRef DS As DesignSection, ByRef tempUserCode As General_SoilCode, ByRef qPERMcalculated As Boolean, ByRef IncludeFieldSurchargesB As Boolean) As Double
        Dim Sz_Total As Double = 0
        Dim sz_LineLoad As Double = 0
        Dim sz_Buildings As Double
        Dim sz_Surcharge As Double = 0
        Dim sz_Footings As Double = 0

        Dim MyLV As Double
        Dim MyLH As Double
        MyLV = tempUserCode.S(0).F_LV
        MyLH = tempUserCode.S(0).F_LP

        ' If a helper throws, its term becomes 0 and the total is made from the rest.
        Try
            sz_Buildings = Calculate_SZ_BuildingFootings_AtPoint(MyN, BL, x, y, z, v, ST, MyW, DS, tempUserCode)
        Catch ex As Exception
            sz_Buildings = 0
        End Try
        ' The flag turns True once a term is nonzero and then stays True. Example: a False flag
        ' with 0 gives False, and a False flag with 12.5 gives True.
        qPERMcalculated = qPERMcalculated Or sz_Buildings <> 0


        Try
            sz_Footings = Calculate_SZ_Footings_AtPoint(MyN, FT, x, y, z, v, ST, MyW, DS)
        Catch ex As Exception
            sz_Footings = 0
        End Try

        qPERMcalculated = qPERMcalculated Or sz_Footings <> 0

        Try
            ' The flag is passed ByRef to the line and strip helpers as well, after the building
            ' and footing terms have been added to it.
            sz_LineLoad = ModMain.Calculate_SZ_LineLoads_AtPoint(MyN, LL, x, y, z, v, ST, MyW, DS, MyLH, MyLV, qPERMcalculated)
        Catch ex As Exception
            sz_LineLoad = 0
        End Try

        Try
            sz_Surcharge = ModMain.Calculate_SZ_StripLoads_AtPoint(MyN, SUR, x, y, z, v, ST, MyW, DS, MyLH, MyLV, qPERMcalculated, False)
        Catch ex As Exception
            sz_Surcharge = 0
        End Try

        If sz_Surcharge > 0 Then
            sz_Surcharge = sz_Surcharge
        End If


        ' Example: buildings 10, footings 0, line loads 2.5 and strip loads 3 give 15.5.
        Sz_Total = sz_Buildings + sz_Footings + sz_LineLoad + sz_Surcharge

        Return Sz_Total
    End Function
    ''' <summary>
    ''' Vertical surcharge stress at (x, z), as above, for the groundwater grid (MODwater.SoilSurchargeStresses.vb):
    ''' xWall is passed where the form above takes y and dblXi where it takes v. The permanent part
    ''' (buildings, footings and the permanent line and strip loads) is added to
    ''' aTreatAreaAsLineLoadIfPossible, which the caller clears for every point. With
    ''' IgnoreRigidFootingsForSoilStresses the footings are left out.
    ''' </summary>
    Public Function Calculate_SZ3D_AtPoint(ByRef MyN As Integer, ByRef Buildings() As Building, ByRef Footings() As Footing, ByRef LineLoads() As LineLoad, ByRef Surcharges() As Surcharge, ByRef x As Double, ByRef xWall As Double, ByRef z As Double, ByRef dblXi As Double, ByRef ST As Stage, ByRef myWall As Wall, ByRef DS As DesignSection, ByRef tempUserCode As General_SoilCode, ByRef aTreatAreaAsLineLoadIfPossible As Double, ByVal IgnoreRigidFootingsForSoilStresses As Boolean) As Double
        Dim sz_Buildings As Double = 0
        Dim sz_Footings As Double = 0
        Dim sz_LineLoad As Double = 0
        Dim sz_Surcharge As Double = 0
        Dim MyLV As Double = tempUserCode.S(0).F_LV
        Dim MyLH As Double = tempUserCode.S(0).F_LP
        Try
            sz_Buildings = Calculate_SZ_BuildingFootings_AtPoint(MyN, Buildings, x, xWall, z, dblXi, ST, myWall, DS, tempUserCode)
        Catch ex As Exception
            sz_Buildings = 0
        End Try
        If Not IgnoreRigidFootingsForSoilStresses Then
            Try
                sz_Footings = Calculate_SZ_Footings_AtPoint(MyN, Footings, x, xWall, z, dblXi, ST, myWall, DS)
            Catch ex As Exception
                sz_Footings = 0
            End Try
        End If
        ' The permanent sum is added before the line and strip calls, so those helpers receive the
        ' running total. Example: an accumulator at 0, with buildings 4 and footings 6, becomes 10
        ' before the line loads are computed.
        aTreatAreaAsLineLoadIfPossible += sz_Buildings + sz_Footings
        Try
            sz_LineLoad = ModMain.Calculate_SZ_LineLoads_AtPoint(MyN, LineLoads, x, xWall, z, dblXi, ST, myWall, DS, MyLH, MyLV, aTreatAreaAsLineLoadIfPossible)
        Catch ex As Exception
            sz_LineLoad = 0
        End Try
        Try
            sz_Surcharge = ModMain.Calculate_SZ_StripLoads_AtPoint(MyN, Surcharges, x, xWall, z, dblXi, ST, myWall, DS, MyLH, MyLV, aTreatAreaAsLineLoadIfPossible, False)
        Catch ex As Exception
            sz_Surcharge = 0
        End Try
        ' The accumulator is not part of the returned value; only the four terms are added.
        Return sz_Buildings + sz_Footings + sz_LineLoad + sz_Surcharge
    End Function

    ''' <summary>
    ''' Sums the horizontal stress at a point from the same four sources, passing IgnoreSide and
    ''' THETArad to the building and footing helpers. The footing path also applies per-footing load
    ''' factors from the soil code and the standard-factor inputs.
    ''' </summary>
    Public Function Calculate_SX3D_AtPoint(ByRef MyN As Integer, ByRef BL() As Building, ByRef FT() As Footing, ByRef LL() As LineLoad, ByRef SUR() As Surcharge, ByRef x As Double, ByRef y As Double, ByRef z As Double, ByRef v As Double, ByRef ST As Stage, ByRef MyW As Wall, ByRef DS As DesignSection, ByVal IgnoreSide As Integer, ByRef THETArad As Double, ByRef tempUserCode As General_SoilCode, ByRef DR_Side As Integer, ByRef SoilCase1 As Integer, ByRef UseStandardFactorB As Boolean, ByRef StandardFactor As Double, ByRef UseRigidityEquations As Boolean, ByRef tempWarningMindlin As Boolean) As Double
        Dim Sx_Total As Double
        Dim Sx_Buildings As Double
        Dim Sx_Footings As Double
        Dim Sx_LineLoad As Double
        Dim Sx_Surcharge As Double
        Dim MyLV As Double
        Dim MyLH As Double
        Dim EchoString As String
        MyLV = tempUserCode.S(0).F_LV
        MyLH = tempUserCode.S(0).F_LP

        ' The stage's mElasticLoads scales the line load factors only. Example: F_LP 1.5 with
        ' mElasticLoads 0.8 passes 1.2, while the strip load call gets the factors unscaled.
        Dim qUserOverLoadPERM As Double = ST.mElasticLoads

        Try
            ' The building footings give their horizontal stress, with the side and angle input.
            Sx_Buildings = Calculate_SX_BuildingFootings_AtPoint(MyN, BL, x, y, z, v, ST, MyW, DS, IgnoreSide, THETArad, 1, tempWarningMindlin)
        Catch ex As Exception
            Sx_Buildings = 0
        End Try

        Try
            ' EchoString is passed along so LoadFactor_Footing can write into it for each footing.
            Sx_Footings = Calc_SX3D_Footings_AtPoint(MyN, FT, ST, x, y, z, IgnoreSide, THETArad, MyW, v, DR_Side, DS, tempUserCode, SoilCase1, EchoString, UseStandardFactorB, StandardFactor, tempWarningMindlin)
        Catch ex As Exception
            Sx_Footings = 0
        End Try

        Try
            Sx_LineLoad = ModMain.Calculate_SH_LineLoads_AtPoint(MyN, LL, x, y, z, v, ST, MyW, DS, IgnoreSide, MyLH * qUserOverLoadPERM, MyLV * qUserOverLoadPERM)
        Catch ex As Exception
            Sx_LineLoad = 0
        End Try

        Try
            Sx_Surcharge = ModMain.Calculate_SH_StripLoads_AtPoint(MyN, SUR, x, y, z, v, ST, MyW, DS, MyLV, MyLH, UseRigidityEquations)
        Catch ex As Exception
            Sx_Surcharge = 0
        End Try

        If Sx_Surcharge > 0 Then
            Sx_Surcharge = Sx_Surcharge
        End If


        ' Each helper that failed adds 0 here.
        Sx_Total = Sx_Buildings + Sx_Footings + Sx_LineLoad + Sx_Surcharge
        Return Sx_Total

    End Function

    ''' <summary>
    ''' Gives one footing's horizontal stress with a unit length L = 1, scaled by MyLF. It returns 0
    ''' when the footing is inactive in stage MyN or lies on the ignored side. Otherwise Footing_Sx
    ''' writes the result into Sx by reference.
    ''' </summary>
    Function Calc_SX3D_Footing_AtPoint(ByRef MyN As Integer, ByRef FT As Footing, ByRef ST As Stage, ByRef x As Double, ByRef y As Double, ByRef z As Double, ByVal IgnoreSide As Integer, ByRef THETArad As Double, ByRef MyW As Wall, ByRef v As Double, ByVal MyLF As Double, ByRef tempWarningMindlin As Boolean)
        'Unit load, no conversion of units...if converted to kPa, then *96 to psf 
        Dim Q As Double  'Unit load
        Dim A As Integer
        Dim L As Double
        Dim Sx As Double

        L = 1

        If Not FT.IsActive(MyN) Then
            Return Sx
        End If

        ' IgnoreSide -1 keeps only points with x < FT.x, and 1 keeps only x > FT.x; any other
        ' value keeps every point. Example: with FT.x = 3 and IgnoreSide = -1, a point at x = 5
        ' gives 0.
        Select Case IgnoreSide
            Case -1
                If x >= FT.x Then
                    Return Sx
                End If
            Case 1
                If x <= FT.x Then
                    Return Sx
                End If
        End Select

        Call Footing_Sx(FT, MyN, ST, x, y, z, Sx, L, MyW, v, THETArad, MyLF, tempWarningMindlin)

        Return Sx

    End Function

    ''' <summary>
    ''' Loops over every footing. A load factor is computed only for active footings, and inactive
    ''' ones add 0.
    ''' </summary>
    Function Calc_SX3D_Footings_AtPoint(ByRef MyN As Integer, ByRef FT() As Footing, ByRef ST As Stage, ByRef x As Double, ByRef y As Double, ByRef z As Double, ByVal IgnoreSide As Integer, ByRef THETArad As Double, ByRef MyW As Wall, ByRef v As Double, ByVal DR_Side As Integer, ByRef DS As DesignSection, ByRef tempUserCode As General_SoilCode, ByRef SoilCase1 As Integer, ByRef EchoString As String, ByRef UseStandardFactorB As Boolean, ByRef StandardFactor As Double, ByRef tempWarningMindlin As Boolean)
        Dim Sx_Total As Double
        Dim Sx As Double
        Dim MyLF As Double
        Try
            ' An empty array has upper bound -1, so the loop is skipped and 0 is returned. If an
            ' exception occurs, the loop stops and the sum of the footings already done is
            ' returned.
            For A As Integer = 0 To FT.GetUpperBound(0)
                Sx = 0
                MyLF = 1

                If FT(A).IsActive(MyN) Then

                    ' The factor depends on the footing's index A as well as on the stage, side
                    ' and soil case.
                    MyLF = LoadFactor_Footing(MyN, FT(A), A, DS, ST, tempUserCode, SoilCase1, EchoString, DR_Side, UseStandardFactorB, StandardFactor)
                    Sx = Calc_SX3D_Footing_AtPoint(MyN, FT(A), ST, x, y, z, IgnoreSide, THETArad, MyW, v, MyLF, tempWarningMindlin)
                End If
                Sx_Total += Sx
            Next A
        Catch ex As Exception
        End Try
        ' Example: two active footings giving 1.2 and 0.8, plus an inactive one, return 2.0.
        Return Sx_Total
    End Function


    Public BackUp_Directory As String
    Public AutoSave As Boolean = False
    Public AutoSaveTime As Integer = 10

End Module
