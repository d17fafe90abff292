' Builds and prepares single slices for slope-stability analysis: each SlopeSlice holds the
' geometry, water pressures, soil strengths, stresses and force terms of one vertical strip
' between base points (Xs1,Zs1) and (Xs2,Zs2) and the ground above them. SetSliceParameters fills
' a slice in stages: top elevations and angles, wall-slice detection, left-edge and right-edge
' water and soil data, then optional side strength profiles, with tempEcho naming the stage
' reached. CalculateWeightAndAverageParameters turns those edge values into weight and water
' forces, which SetSumFy, SetSumFx and SetSumFxNoSupports combine into force sums. CopyTo
' duplicates a prepared slice into another instance.
Imports NORNETO.Mod_Enumerations
Imports NORNETO.MOD_BX
Partial Module MOD_SlopeStabl

    ' Slice info 
    Partial Public Class SlopeSlice
        Public Index As Integer
        Public DetectPath As MOD_NewDrawingFunctions.DetectionPath
        ''' <summary>
        ''' Base end points: (Xs1,Zs1) is the left edge and (Xs2,Zs2) the right edge; every angle,
        ''' length and edge lookup below is taken from these four values.
        ''' </summary>
        Public Xs1 As Double
        Public Xs2 As Double
        Public Zs1 As Double
        Public Zs2 As Double

        ''' <summary>
        ''' Base inclination atan((Zs1 - Zs2)/DX) in radians: Zs1 = 2, Zs2 = 1, DX = 1 gives 0.785
        ''' (45 degrees), positive when the base drops from left to right.
        ''' </summary>
        Public an As Double
        ''' <summary>
        ''' anDIR and aTdir are an and aT with their sign multiplied by -DR_Side when DR_Side is
        ''' nonzero, so DR_Side = 1 reverses the angle and DR_Side = -1 keeps it; CopyTo does not
        ''' carry them.
        ''' </summary>
        Public anDIR As Double
        Public aTdir As Double
        Public CosAn As Double
        Public SinAn As Double
        Public tanFR As Double
        ''' <summary>
        ''' Set by SetRadius from a centre point.
        ''' </summary>
        Public R As Double
        Public Narm As Double
        Public DX As Double
        ''' <summary>
        ''' Base length L and top length Lt: a width DX of 3 with an elevation change of 4 gives 5.
        ''' </summary>
        Public L As Double
        Public Lt As Double

        ''' <summary>
        ''' Top elevations above the left and right base ends; a wall slice replaces both with one
        ''' common elevation.
        ''' </summary>
        Public ZT1 As Double
        Public ZT2 As Double


        Public aT As Double


        ''' <summary>
        ''' Slice weight from CalculateWeightAndAverageParameters; Zcw is the elevation halfway
        ''' between the mean base and mean top.
        ''' </summary>
        Public Wn As Double
        Public Zcw As Double
        Public N As Double
        ''' <summary>
        ''' Water forces on the base (UbF) and on the top (UtF), each a mean edge pressure times L
        ''' or Lt.
        ''' </summary>
        Public UbF As Double
        Public UtF As Double
        Public tB As Double
        Public tBtiebacks As Double
        Public tBwall As Double
        ''' <summary>
        ''' FR and c are means of the left (FR1, c1) and right (FR2, c2) edge values; c1 and c2 are
        ''' already scaled by ConvC.
        ''' </summary>
        Public FR As Double
        Public c As Double
        Public FR1 As Double
        Public c1 As Double
        Public FR2 As Double
        Public c2 As Double
        ''' <summary>
        ''' Side water: ULF with its elevation Yul on the left edge, URF with Yur on the right;
        ''' YWL_EL and YWR_EL are the water elevations found at each edge.
        ''' </summary>
        Public ULF As Double
        Public YWL_EL As Double
        Public YWR_EL As Double
        Public Yul As Double
        Public URF As Double
        Public Yur As Double

        ''' <summary>
        ''' Load components that enter SUM_FY and SUM_FX unchanged.
        ''' </summary>
        Public QsurY As Double
        Public QsurX As Double

        ''' <summary>
        ''' Support components; SetSumFxNoSupports leaves FsupX out of the horizontal sum.
        ''' </summary>
        Public FsupY As Double
        Public FsupX As Double
        Public EiL As Double
        Public EiR As Double
        Public DELTA_FEx As Double
        Public ZeiL As Double
        Public ZeiR As Double
        Public TL As Double
        Public TR As Double
        Public SFX As Double
        Public SFY As Double
        Public MFX As Double

        ''' <summary>
        ''' Az reduces the weight in SUM_FY as Wn * (1 - Az), so Az = 0.1 keeps 90 percent of Wn.
        ''' </summary>
        Public Ax As Double
        Public Az As Double

        ''' <summary>
        ''' Reset to zero at the start of every SetSliceParameters call; FEQ_X enters both
        ''' horizontal sums.
        ''' </summary>
        Public FEQ_X As Double
        Public FEQ_Y As Double

        ''' <summary>
        ''' Edge stresses at the base ends: svt is total vertical stress from SVE, ub the base water
        ''' pressure, ut the top water pressure, and sve = svt + ut - ub.
        ''' </summary>
        Public sveL As Double
        Public sveR As Double
        Public svtL As Double
        Public svtR As Double
        Public ubL As Double
        Public ubR As Double
        Public utL As Double
        Public utR As Double
        Public Nsigma1 As Double
        Public Nsigma2 As Double


        Public tBase1 As Double
        Public tBase2 As Double
        Public tSideL As Double
        Public tSideR As Double
        Public eSideL As Double
        Public eSideR As Double

        ''' <summary>
        ''' Index into DS.MyWall of a wall whose width the slice spans exactly; the first two
        ''' constructors start it at -1.
        ''' </summary>
        Public WallIndex As Integer
        Public WallIntersected As Boolean
        '
        Public MP_F_xL As Double
        Public MP_F_xR As Double

        '
        Public SUM_FX As Double
        Public SUM_FY As Double
        '
        Public DR_Side As Integer

        Public MP_Ri As Double
        Public MP_Ti As Double
        Public MP_PHi As Double
        Public MP_PSi As Double
        Public Hi As Double
        '

        Public SideL_Z() As Double
        ''' <summary>
        ''' Per-edge profiles of elevation, friction, cohesion, vertical stress and Ko, filled by
        ''' SetSideSoilProperties only when side strengths are requested; CopyTo does not copy them.
        ''' </summary>
        Public SideL_FR() As Double
        Public SideL_c() As Double
        Public SideL_SVE() As Double
        Public SideL_Ko() As Double

        Public SideR_Z() As Double
        Public SideR_FR() As Double
        Public SideR_c() As Double
        Public SideR_SVE() As Double
        Public SideR_Ko() As Double

        '*********************************
        'MP
        Public Sub New(ByVal i As Integer)
            ' Blank slice: every listed value is zero and WallIndex is -1; the side arrays stay
            ' Nothing.
            Me.Index = i
            Me.Xs1 = 0
            Me.Xs2 = 0
            Me.Zs1 = 0
            Me.Zs2 = 0
            Me.an = 0
            Me.DX = 0
            Me.L = 0
            Me.ZT1 = 0
            Me.ZT2 = 0
            Me.aT = 0
            Me.Wn = 0
            Me.N = 0
            Me.UbF = 0
            Me.tB = 0
            Me.FR = 0
            Me.c = 0
            Me.ULF = 0
            Me.YWL_EL = 0
            Me.YWR_EL = 0
            Me.Yul = 0
            Me.URF = 0
            Me.Yur = 0
            Me.QsurY = 0
            Me.QsurX = 0
            Me.FsupY = 0
            Me.FsupX = 0
            Me.EiL = 0
            Me.EiR = 0
            Me.ZeiL = 0
            Me.ZeiR = 0
            Me.TL = 0
            Me.TR = 0
            Me.SFX = 0
            Me.SFY = 0
            Me.MFX = 0
            Me.Ax = 0
            Me.Az = 0
            Me.WallIndex = -1
        End Sub

        ''' <summary>
        ''' Geometry-only slice: tops come from Y_SurfaceGeneral at each edge and angles use the
        ''' signed width XRight - XLeft; water, soil and stress values stay zero until
        ''' SetSliceParameters runs.
        ''' </summary>
        Public Sub New(ByVal i As Integer, ByVal XLeft As Double, ByVal XRight As Double, ByVal YsLeft As Double, ByVal YsRright As Double, ByRef DS As MOD_DesignSections.DesignSection, ByVal MyN As Integer)
            Me.Index = i
            Me.Xs1 = XLeft
            Me.Xs2 = XRight

            Me.Zs1 = YsLeft
            Me.Zs2 = YsRright
            Me.ZT1 = Y_SurfaceGeneral(MyN, Me.Xs1, DS)
            Me.ZT2 = Y_SurfaceGeneral(MyN, Me.Xs2, DS)
            ' Mid-height of the slice: ZT 10,10 over Zs 0,0 gives 5.
            Me.Zcw = (ZT1 + ZT2 - Zs1 - Zs2) / 4 + (Zs1 + Zs2) / 2


            Me.DX = XRight - XLeft
            Me.an = Math.Atan((Me.Zs1 - Me.Zs2) / Me.DX)
            Me.aT = Math.Atan((Me.ZT1 - Me.ZT2) / Me.DX)
            Me.L = 0
            Me.Wn = 0
            Me.N = 0
            Me.UbF = 0
            Me.tB = 0
            Me.FR = 0
            Me.c = 0
            Me.ULF = 0
            Me.YWL_EL = 0
            Me.YWR_EL = 0
            Me.Yul = 0
            Me.URF = 0
            Me.Yur = 0


            Me.QsurY = 0
            Me.QsurX = 0


            Me.FsupY = 0
            Me.FsupX = 0
            Me.EiL = 0
            Me.EiR = 0
            Me.ZeiL = 0
            Me.ZeiR = 0
            Me.TL = 0
            Me.TR = 0
            Me.SFX = 0
            Me.SFY = 0
            Me.MFX = 0
            Me.Ax = 0
            Me.Az = 0
            Me.WallIndex = -1
            '
        End Sub

        ''' <summary>
        ''' Stores the base ends and hands everything else to SetSliceParameters with coordinates
        ''' and the left side always set; the optional arguments it omits leave ground-line scanning
        ''' and side strengths off, and its tempEcho value is dropped.
        ''' </summary>
        Public Sub New(ByVal iSlice As Integer, ByVal XLeft As Double, ByVal XRight As Double, ByVal YsLeft As Double, ByVal YsRright As Double, ByRef DS As MOD_DesignSections.DesignSection, ByRef MyB As ModBorings.Boring, ByVal MyN As Integer, ByRef MySoils() As MODsoils.Soil, ByRef tempUserCode As MOD_SoilCodes.General_SoilCode, ByRef DR_Side As Integer, ByVal OptionSetRightSide As Boolean, ByVal OptionIncludeWaterOnSides As Boolean, ByRef UseCustomLineMode As Boolean, ByRef UseSlopeCodeB As Boolean, ByRef SS As SlidingSurface)
            '
            Me.Index = iSlice
            Me.Xs1 = XLeft
            Me.Xs2 = XRight
            '
            Me.Zs1 = YsLeft
            Me.Zs2 = YsRright

            Dim tempEcho As String

            Me.SetSliceParameters(DS:=DS, MyB:=MyB, MyN:=MyN, MySoils:=MySoils, tempUserCode:=tempUserCode, DR_Side:=DR_Side, tempEcho:=tempEcho, OptionSetCoordinates:=True, OptionSetLeftSide:=True, OptionSetRightSide:=OptionSetRightSide, OptionIncludeWaterOnSides:=OptionIncludeWaterOnSides, UseCustomLineMode:=UseCustomLineMode, UseSlopeCodeB:=UseSlopeCodeB, SS:=SS)


        End Sub

        ''' <summary>
        ''' Each stage runs only when its Option flag is on, and tempEcho is overwritten with a
        ''' label before each stage so a caller handling an error can tell where it stopped; the
        ''' right-edge stage also runs whenever WallIndex is 0 or more, even with OptionSetRightSide
        ''' False.
        ''' </summary>
        Public Sub SetSliceParameters(ByRef DS As MOD_DesignSections.DesignSection, ByRef MyB As ModBorings.Boring, ByVal MyN As Integer, ByRef MySoils() As MODsoils.Soil, ByRef tempUserCode As MOD_SoilCodes.General_SoilCode, ByRef DR_Side As Integer, ByRef tempEcho As String, ByVal OptionSetCoordinates As Boolean, ByRef OptionSetLeftSide As Boolean, ByRef OptionSetRightSide As Boolean, ByRef OptionIncludeWaterOnSides As Boolean, ByRef UseCustomLineMode As Boolean, ByRef UseSlopeCodeB As Boolean, ByRef SS As SlidingSurface, Optional ByRef Xground() As Double = Nothing, Optional ByRef Zground() As Double = Nothing, Optional ByRef OptionExamineZground As Boolean = Nothing, Optional ByRef OptionSetSideStrengths As Boolean = Nothing, Optional ByRef DIV_SIDE As Double = 1)
            '
            Dim PP As Double
            ' Not assigned before the first wall test, so it starts at 0 and that test checks
            ' DS.MyWall(0); it becomes 1 only for the right-wall test.
            Dim iWall As Integer
            tempEcho = "1: Set elevations"
            '
            Dim tempSoil As MODsoils.Soil
            Dim SoilFoundLeft As Boolean
            Dim SoilFoundRight As Boolean
            '
            Dim iSide, iMaxSide As Integer
            Dim iMaxSideR As Integer

            'added 01/07/2022
            Me.FEQ_X = 0
            Me.FEQ_Y = 0
            '
            '
            If OptionSetCoordinates = True Then
                ' Default tops from the design surface; the ground-line scan below may replace
                ' them where the ground has a vertical step.
                Me.ZT1 = Y_SurfaceGeneral(MyN, Xs1, DS)
                Me.ZT2 = Y_SurfaceGeneral(MyN, Xs2, DS)

                'get top elevations from ground surface data
                If OptionExamineZground = True Then
                    If Not Xground Is Nothing Then
                        '
                        Dim UB As Integer

                        ' Scan direction follows DR_Side: left to right stops at the first
                        ' matching step, right to left at the last; loops start at 1 because each
                        ' match is compared with the previous point.
                        If DR_Side <= 0 Then ' (4/25/2021)
                            'NOTE: - UBOUND of Xground, Zground, and NID should always be the same
                            '      - code below access is optimized for linear search on these arrays
                            '        assuming always counting from left to right on X axis
                            UB = Xground.GetUpperBound(0)
                            'find left and right end elevation from ground line
                            For iSide = 1 To UB
                                ' Xs1 matches a ground point to 4 decimals, and a repeated X in
                                ' the previous point marks a vertical step; ZT1 then takes the
                                ' higher Z of the two, so Z values 3 and 7 give 7.
                                If Math.Round(Xground(iSide), 4) = Math.Round(Xs1, 4) Then
                                    If Xground(iSide) = Xground(iSide - 1) Then 'End Slice on the left side of Wall
                                        Me.ZT1 = Math.Max(Zground(iSide), Zground(iSide - 1))
                                        Exit For
                                    End If
                                End If
                            Next
                        Else ' (4/25/2021)
                            UB = Xground.GetUpperBound(0)
                            For iSide = UB To 1 Step -1
                                If Math.Round(Xground(iSide), 4) = Math.Round(Xs1, 4) Then
                                    If Xground(iSide) = Xground(iSide - 1) Then 'End Slice on the left side of Wall
                                        Me.ZT1 = Math.Max(Zground(iSide), Zground(iSide - 1))
                                        ' Set only by this backward scan; later it shifts the left
                                        ' soil lookup sideways by eps.
                                        SoilFoundLeft = True
                                        Exit For
                                    End If
                                End If
                            Next
                        End If
                        '
                        If OptionSetRightSide = True Then
                            If Not DR_Side > 0 Then ' (4/25/2021)
                                'find left and right end elevation from ground line
                                UB = Xground.GetUpperBound(0)
                                For iSide = 1 To UB
                                    If Math.Round(Xground(iSide), 4) = Math.Round(Xs2, 4) Then
                                        If Xground(iSide) = Xground(iSide - 1) Then 'End Slice on the left side of Wall
                                            Me.ZT2 = Math.Max(Zground(iSide), Zground(iSide - 1))
                                            SoilFoundRight = True
                                            Exit For
                                        End If
                                    End If
                                Next
                            Else ' (4/25/2021)
                                UB = Xground.GetUpperBound(0)
                                For iSide = UB To 1 Step -1
                                    If Math.Round(Xground(iSide), 4) = Math.Round(Xs2, 4) Then
                                        If Xground(iSide) = Xground(iSide - 1) Then 'End Slice on the left side of Wall
                                            Me.ZT2 = Math.Max(Zground(iSide), Zground(iSide - 1))
                                            Exit For
                                        End If
                                    End If
                                Next
                            End If
                        End If
                    End If
                End If
                '
                DX = Math.Abs(Xs1 - Xs2)
                ' DX is the absolute width here, so the signs of an and aT come from the elevation
                ' differences alone.
                An = Math.Atan((Zs1 - Zs2) / DX)
                aT = Math.Atan((ZT1 - ZT2) / DX)
                ' Direction-adjusted angles; with DR_Side = 0 they equal an and aT.
                If DR_Side <> 0 Then
                    anDIR = -DR_Side * An
                    aTdir = -DR_Side * aT
                Else
                    anDIR = An
                    aTdir = aT
                End If

                L = Math.Sqrt(DX ^ 2 + (Zs1 - Zs2) ^ 2)
                Lt = Math.Sqrt(DX ^ 2 + (ZT1 - ZT2) ^ 2)

                tempEcho = "2: Set wall slice"
                ' A slice whose ends match the wall's X and X + W to 3 decimals is a wall slice;
                ' its top is the highest of the last left-surface point, the first right-surface
                ' point and the wall top, so 4, 5 and 6 give 6; lateral-loading walls never match.
                If Not DS.MyWall(iWall).WallType = WallTypes.intLateral_Loading Then ' (5/27/2020)

                    If Math.Round(Xs1, 3) = Math.Round(DS.MyWall(iWall).X, 3) And Math.Round(Xs2, 3) = Math.Round(DS.MyWall(iWall).X + DS.MyWall(iWall).W, 3) Then
                        PP = Math.Max(DS.Stages(MyN).SurfaceL(DS.Stages(MyN).SurfaceL.GetUpperBound(0)).Y, DS.Stages(MyN).SurfaceR(0).Y)
                        PP = Math.Max(PP, DS.MyWall(iWall).Top)

                        Me.ZT1 = PP
                        Me.ZT2 = PP

                        Me.WallIndex = iWall
                        ' Skips the right-wall test, so a slice matched to wall 0 keeps WallIndex
                        ' 0.
                        GoTo NEXT_1
                    End If
                End If

                ' The right wall, when used, is DS.MyWall(1) and its surface points come from
                ' DS.StagesR instead of DS.Stages.
                If DS.UseRightWall Then
                    iWall = 1
                    If Not DS.MyWall(iWall).WallType = WallTypes.intLateral_Loading Then ' (5/27/2020)

                        If Math.Round(Xs1, 3) = Math.Round(DS.MyWall(iWall).X, 3) And Math.Round(Xs2, 3) = Math.Round(DS.MyWall(iWall).X + DS.MyWall(iWall).W, 3) Then
                            PP = Math.Max(DS.StagesR(MyN).SurfaceL(DS.StagesR(MyN).SurfaceL.GetUpperBound(0)).Y, DS.StagesR(MyN).SurfaceR(0).Y)
                            PP = Math.Max(PP, DS.MyWall(iWall).Top)

                            Me.ZT1 = PP
                            Me.ZT2 = PP

                            Me.WallIndex = iWall
                        Else

                        End If
                    Else

                    End If

                Else
                    'No Right Wall
                End If
' Zcw and Hi are computed from the final tops, so wall tops feed into them; Hi for tops 10 and 12
' over a base at 0 and 2 is 11 - 1 = 10.
NEXT_1:
                '
                Me.Zcw = (ZT1 + ZT2 - Zs1 - Zs2) / 4 + (Zs1 + Zs2) / 2

                '***************************
                'following was added 3/21/2017
                Me.Hi = (0.5 * (ZT1 + ZT2)) - (0.5 * (Zs1 + Zs2)) 'Height of Slice
                '***************************

            End If
            '******************************************************************************************8
            'EFFECTIVE STRESSES
            '******************************************************************************************8
            '
            '
            If OptionSetLeftSide = True Then

                tempEcho = "3.A: Set water elevations and pressures, on base and sides, and top for left side"
                'SET WATER ELEVATION
                Me.YWL_EL = Water_EL(MyN, Xs1, DS, iMaxSide)
                'GET WATER AND LINE PRESSURE
                If Zs1 < YWL_EL Then 'take water top pressure
                    ' Base below water: ubL comes from Water_UatXYZ and, when side water is
                    ' included, ULF from Water_LineF; with the base above water ubL and ULF are
                    ' zero and Yul sits at the base.
                    Me.ubL = Water_UatXYZ(MyN, DS, Xs1, Zs1, 0, DS.ProjectInfo)
                    'get line pressure
                    If OptionIncludeWaterOnSides Then
                        Me.ULF = Water_LineF(MyN, Xs1, Zs1, YWL_EL, 1, DS, DS.ProjectInfo)
                    End If
                    '
                    If ZT1 < YWL_EL Then 'take water top pressure
                        Me.utL = Water_UatXYZ(MyN, DS, Xs1, ZT1, 0, DS.ProjectInfo)
                        ' Top also below water: the side pressure runs from utL at the top to ubL
                        ' at the base over the slice height, and Yul is the centre that
                        ' TrapezoidRight_Center returns.
                        Me.Yul = TrapezoidRight_Center(ZT1 - Zs1, utL, ubL)
                    Else
                        Me.utL = 0
                        ' Dry top: the pressure is triangular from the water elevation down, so
                        ' its resultant sits one third up; water at 6 over a base at 0 gives Yul =
                        ' 2.
                        Me.Yul = (YWL_EL - Zs1) / 3 + Zs1
                    End If
                Else
                    Me.Yul = Zs1
                    Me.ubL = 0
                    Me.ULF = 0
                End If

                tempEcho = "4.A: get soil properties at bottom left side"

                ' Asks the sliding surface whether soil-mass parameters apply at the base point;
                ' the answer is passed to SoilAt_XYZ.
                Dim UseCustomization As Boolean = SS.UseSoilMassParameters(Xs1, _
                                                                       Zs1)
                Dim eps As Double
                If SoilFoundLeft Then
                    ' After a backward-scan step match the lookup x moves 0.00001 in the DR_Side
                    ' direction, so soil is read just off the vertical step; otherwise eps stays
                    ' 0.
                    eps = 0.00001 * DR_Side
                End If
                tempSoil = SoilAt_XYZ(MyN, Xs1 + eps, Zs1, DS, MyB, MySoils, tempUserCode, _
                                                 True, UseCustomLineMode, UseSlopeCodeB, UseCustomization)

                'need to use left FR1, c1  because this is the bottom left end of the silce 
                Me.FR1 = tempSoil.FR
                ' Cohesion is scaled by ConvC here, while friction is used as stored.
                Me.c1 = tempSoil.c * DS.ProjectInfo.ConvC

                tempEcho = "5.A: get vertical stresses at bottom point 1"

                Me.svtL = SVE(MyN, Xs1 + eps, Zs1, YWL_EL, 0, MyB, False, DS.ProjectInfo.UnitSystem, MySoils, DS, False, UseCustomLineMode, tempUserCode, True)
                ' Adds top water pressure and subtracts base water pressure: svtL 100, utL 0 and
                ' ubL 30 give sveL = 70.
                Me.sveL = svtL + utL - ubL

            End If
            '
            If OptionSetRightSide = True Or (WallIndex >= 0) Then
                ' Same steps as the left edge at Xs2, with its own water elevation, pressures and
                ' line force.
                tempEcho = "3.B: Set water elevations and pressures, on base and sides, and top for left side"
                Me.YWR_EL = Water_EL(MyN, Xs2, DS, iMaxSideR)
                If Zs2 < YWR_EL Then
                    Me.ubR = Water_UatXYZ(MyN, DS, Xs2, Zs2, 0, DS.ProjectInfo)
                    If OptionIncludeWaterOnSides Then
                        Me.URF = Water_LineF(MyN, Xs2, Zs2, YWR_EL, 1, DS, DS.ProjectInfo)
                    End If
                    '
                    If ZT2 < YWR_EL Then
                        Me.utR = Water_UatXYZ(MyN, DS, Xs2, ZT2, 0, DS.ProjectInfo)
                        Me.Yur = TrapezoidRight_Center(ZT2 - Zs2, utR, ubR)
                    Else
                        Me.utR = 0
                        Me.Yur = (YWR_EL - Zs2) / 3 + Zs2
                    End If
                Else
                    Me.Yur = Zs2
                    Me.ubR = 0
                    Me.URF = 0
                End If
                '
                tempEcho = "4.B: get soil properties at bottom left side"
                '

                Dim useCustomization As Boolean = SS.UseSoilMassParameters(Xs2, Zs2)

                ' Unlike the left edge, no eps shift is applied to this lookup.
                tempSoil = SoilAt_XYZ(MyN, Xs2, Zs2, DS, MyB, MySoils, tempUserCode, True, UseCustomLineMode, UseSlopeCodeB, useCustomization)

                'need to use right FR2, c2 because this is the bottom right end of the silce 
                Me.FR2 = tempSoil.FR
                Me.c2 = tempSoil.c * DS.ProjectInfo.ConvC
                '
                tempEcho = "5.B: get vertical stresses at bottom point 1"
                Me.svtR = SVE(MyN, Xs2, Zs2, YWR_EL, 0, MyB, False, DS.ProjectInfo.UnitSystem, MySoils, DS, False, UseCustomLineMode, tempUserCode, True)
                ' Same effective-stress rule as sveL, using right-edge values.
                Me.sveR = svtR + utR - ubR
            End If
            '
            '
            '
            If OptionSetSideStrengths Then
                ' DIV_SIDE goes to SetSideSoilProperties for both edges; the first argument True
                ' or False selects the left or right profile arrays.
                Dim DivSide As Double = DIV_SIDE
                If OptionSetLeftSide = True Then
                    SetSideSoilProperties(True, DivSide, Me.SideL_FR, Me.SideL_c, Me.SideL_Z, Me.SideL_SVE, Me.SideL_Ko, DS, MyN, MyB, tempUserCode, MySoils)
                End If
                '
                If OptionSetRightSide = True Then
                    SetSideSoilProperties(False, DivSide, Me.SideR_FR, Me.SideR_c, Me.SideR_Z, Me.SideR_SVE, Me.SideR_Ko, DS, MyN, MyB, tempUserCode, MySoils)
                End If
            End If
            '
        End Sub

        ''' <summary>
        ''' Works on the slice passed in, not on Me, and uses edge values that SetSliceParameters
        ''' must already have set: svtL 100, svtR 60 and DX 2 give Wn = 160; water forces are mean
        ''' pressures times L and Lt.
        ''' </summary>
        Public Sub CalculateWeightAndAverageParameters(ByRef S As SlopeSlice)
            S.FR = 0.5 * (S.FR1 + S.FR2)
            S.c = 0.5 * (S.c1 + S.c2)
            S.Wn = 0.5 * (S.svtL + S.svtR) * S.DX
            S.UbF = 0.5 * (S.ubL + S.ubR) * S.L
            S.UtF = 0.5 * (S.utL + S.utR) * S.Lt
            '
        End Sub

        Public Sub SetRadius(ByRef Xc1 As Double, ByRef Zc1 As Double)
            ' R is the mean distance from (Xc1,Zc1) to the two base ends, so a base whose ends are
            ' not equidistant from the centre still gets a single radius.
            Me.R = 0.5 * (Math.Sqrt((Xc1 - Xs1) ^ 2 + (Zc1 - Zs1) ^ 2) + Math.Sqrt((Xc1 - Xs2) ^ 2 + (Zc1 - Zs2) ^ 2))
        End Sub

        ''' <summary>
        ''' Vertical sum of support and surface loads, weight reduced by Az, minus the vertical part
        ''' of the base water force and plus that of the top water force; it uses an and aT, not the
        ''' direction-adjusted angles.
        ''' </summary>
        Public Sub SetSumFy()
            'sign of UbF was changed to negative 12/18/2019
            Me.SUM_FY = FsupY + Wn * (1 - Me.Az) + QsurY - UbF * Math.Cos(an) + UtF * Math.Cos(aT)

        End Sub

        ''' <summary>
        ''' Horizontal sum with supports and FEQ_X; UbF and UtF must already come from
        ''' CalculateWeightAndAverageParameters.
        ''' </summary>
        Public Sub SetSumFx()

            ' Uses Math.Sin(an) for the horizontal part of UbF.
            ' ULF adds in +X and URF subtracts.
            Me.SUM_FX = FsupX + Me.FEQ_X + QsurX + UbF * Math.Sin(an) + UtF * Math.Sin(aT) + ULF - URF
        End Sub

        ''' <summary>
        ''' Same sum as SetSumFx without FsupX.
        ''' </summary>
        Public Sub SetSumFxNoSupports()
            Me.SUM_FX = Me.FEQ_X + QsurX + UbF * Math.Sin(an) + UtF * Math.Sin(aT) + ULF - URF
        End Sub

        Public Sub Draw(ByRef g As System.Drawing.Graphics, ByRef MyG As MODgraphs.GraphSetting, ByVal Xo As Double, ByVal Yo As Double)
        End Sub


        ''' <summary>
        ''' Copies values into an existing slice S field by field; anDIR, aTdir, Hi, SUM_FX, the
        ''' side arrays and the MP_ fields other than MP_F_xL and MP_F_xR are not copied, so S keeps
        ''' its own values for them.
        ''' </summary>
        Public Sub CopyTo(ByRef S As SlopeSlice)
            S.Index = Me.Index
            S.DR_Side = Me.DR_Side
            S.Xs1 = Me.Xs1
            S.Xs2 = Me.Xs2
            S.Zs1 = Me.Zs1
            S.Zs2 = Me.Zs2

            S.an = Me.an
            S.R = Me.R
            S.Narm = Me.Narm
            S.DX = Me.DX
            S.L = Me.L
            S.Lt = Me.Lt

            S.ZT1 = Me.ZT1
            S.ZT2 = Me.ZT2


            S.aT = Me.aT


            S.Wn = Me.Wn
            S.Zcw = Me.Zcw
            S.N = Me.N
            S.UbF = Me.UbF
            S.UtF = Me.UtF
            S.tB = Me.tB
            S.tBtiebacks = Me.tBtiebacks
            S.FR = Me.FR
            S.c = Me.c
            S.FR1 = Me.FR1
            S.c1 = Me.c1
            S.FR2 = Me.FR2
            S.c2 = Me.c2
            S.ULF = Me.ULF
            S.YWL_EL = Me.YWL_EL
            S.YWR_EL = Me.YWR_EL
            S.Yul = Me.Yul
            S.URF = Me.URF
            S.Yur = Me.Yur

            S.QsurY = Me.QsurY
            S.QsurX = Me.QsurX


            S.FsupY = Me.FsupY
            S.FsupX = Me.FsupX
            S.EiL = Me.EiL
            S.EiR = Me.EiR
            S.DELTA_FEx = Me.DELTA_FEx
            S.ZeiL = Me.ZeiL
            S.ZeiR = Me.ZeiR
            S.TL = Me.TL
            S.TR = Me.TR
            S.SFX = Me.SFX
            S.SFY = Me.SFY
            S.MFX = Me.MFX

            S.Ax = Me.Ax
            S.Az = Me.Az


            S.sveL = Me.sveL
            S.sveR = Me.sveR
            S.svtL = Me.svtL
            S.svtR = Me.svtR
            S.ubL = Me.ubL
            S.ubR = Me.ubR
            S.utL = Me.utL
            S.utR = Me.utR

            S.FEQ_X = Me.FEQ_X
            S.FEQ_Y = Me.FEQ_Y


            S.WallIndex = Me.WallIndex
            S.WallIntersected = Me.WallIntersected

            '
            S.MP_F_xL = Me.MP_F_xL
            S.MP_F_xR = Me.MP_F_xR

            S.SUM_FY = Me.SUM_FY

            '
        End Sub

    End Class


End Module
