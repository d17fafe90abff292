' Sizes the free length of tieback supports from the excavation geometry and the soil, and holds
' small helpers used when a design section is displayed. AutoSizeTiebackSupports writes each
' qualifying support's Lfree back into the design section. MinLengthTiebackSupports runs the same
' geometric rule without a rock option and returns the lengths in a separate array indexed like
' DS.Supports. Both first scan every stage for the largest height difference across each wall,
' then read the friction angle at the wall tip through SoilAt_XYZ, using a soil code whose factors
' are set to 1. The remaining routines set UpdateBitmapsNow flags, pick a screen scale for drawing
' loads, and decide whether any result layer is switched on for a stage.
Option Strict Off
Option Explicit On

Imports System.Math

Partial Module MOD_DesignSections


#Region "Address Checks Function"

    ''' <summary>
    ''' Method picks how Lfree is found. Methods 0 and 1 set W_Wall to 0.2 and 0.15 and use the
    ''' geometric rule. Method 2 takes the first rock layer of the boring as a bound, and method 3
    ''' uses DS.AutoTiebackZuser as that bound. Any other value keeps 0.2 with no rock. When a rock
    ''' elevation is known, Lfree becomes the length along the tieback down to it; otherwise it
    ''' comes from the wedge formula, with Lfree_min as a floor. Supports that are not picked, or
    ''' whose rock length fails its checks, keep their Lfree.
    ''' </summary>
    Public Sub AutoSizeTiebackSupports(ByRef DS As DesignSection,
                                       ByRef SL() As Soil,
                                       ByRef MyB As Boring,
                                       ByRef Method As Integer,
                                       ByRef UseCustomLineMode As Boolean)

        Dim I, NW, N_Active_Supports, N_Act_Sup() As Integer
        Dim ZWall, LWall, Angle, Lfree, LminUser, W_Wall, DZ, Angle2, W_Wall_Trib As Double
        Dim j As Integer
        Dim DZ0L, ZTop, Beta, DCW, DCO, K0 As Double
        Dim DZ0R As Double
        Dim DZ0, DZM As Double
        Dim TanF0 As Double
        Dim TopL As Double
        Dim TopR As Double
        Dim Zhigh_L, Zlow_L, Zhigh_R, Zlow_R As Double
        Dim ZTip As Double
        Dim MyWall As Double
        Dim StageL, StageR As Integer

        Dim MyLayer_L As Integer
        Dim L_DZ0 As Double
        Dim L_CW As Double
        Dim MyLayer_R As Integer
        Dim R_DZ0 As Double
        Dim R_CW As Double
        Dim SL_o As Soil
        Dim DeepEX_Mode As Boolean
        Dim DZ_input As Double
        Dim fr_L, fr_R As Double
        Dim Angle_L_top, Angle_R_top As Double
        Dim H_OH_L, H_OH_R As Double
        Dim SC As General_SoilCode
        Dim MyXL As Double
        Dim H_OH_use As Double
        Dim Lfree_min As Double
        Dim rock_found As Boolean
        Dim Z_rock As Double
        Dim Alpha_L, Alpha_R As Double
        Dim Beta_L, Beta_R As Double
        Dim H_OH_sum As Double

        Try
            ' GetUpperBound throws when Supports is Nothing; that case becomes -1, so a section
            ' without supports exits at once.
            N_Active_Supports = DS.Supports.GetUpperBound(0)
        Catch ex As Exception
            N_Active_Supports = -1
        End Try

        If N_Active_Supports < 0 Then Exit Sub

        NW = -1

        ' Only supports with Type 0 and a negative WallIndexEnd are sized. N_Act_Sup keeps their
        ' indexes into DS.Supports in ascending order, growing one slot at a time, and NW stays -1
        ' when none qualify.
        For I = 0 To N_Active_Supports
            If DS.Supports(I).Type = 0 Then
                If DS.Supports(I).WallIndexEnd < 0 Then
                    NW = NW + 1
                    ReDim Preserve N_Act_Sup(NW)
                    N_Act_Sup(NW) = I
                End If
            End If
        Next

        If NW < 0 Then Exit Sub

        ' W_Wall multiplies the governing height difference to form the first term of Lfree.
        W_Wall = 0.2
        W_Wall_Trib = 0
        ' Lfree_min is the floor applied to the geometric Lfree. It stays 15 for UnitSystem 0 or
        ' 1; otherwise it is 5 scaled by the ratio of the two UnitConvert length factors and
        ' rounded to three decimals.
        Lfree_min = 15

        'translate minimum length of free tieback into meters
        If DS.ProjectInfo.UnitSystem > 1 Then
            Lfree_min = 5 * UnitConvert(DS.ProjectInfo.UnitSystem - 1).L / UnitConvert(1).L
            Lfree_min = System.Math.Round(Lfree_min, 3)
        End If

        ' The soil code handed to SoilAt_XYZ is built from the first user code with each listed
        ' factor set to 1, so the friction angle read below is taken with those factors at 1.
        With SC
            ReDim .S(0)
            .S(0) = UserSoilCodes(0).S(0)
            .S(0).F_ANCH_P = 1
            .S(0).F_ANCH_T = 1
            .S(0).F_C = 1
            .S(0).F_EQ = 1
            .S(0).F_Fr = 1
            .S(0).F_LP = 1
            .S(0).F_LV = 1
            .S(0).F_Su = 1
            .S(0).F_Wall = 1
            .S(0).F_gDSTAB = 1
            .S(0).F_gSTAB = 1
            .S(0).F_RES = 1
        End With

        Z_rock = 0
        Select Case Method
            Case 0
                W_Wall = 0.2    'typical wall thickness
            Case 1
                W_Wall = 0.15   'typical thickness of slurry wall
            Case 2  'determine elevation of top of rock
                ' The loop starts at index 1, so layer 0 of the boring is never tested, and the
                ' elevation of the first rock layer found becomes Z_rock. If no layer is rock,
                ' rock_found stays False and the geometric rule is used.
                For I = 1 To MyB.Layers.GetUpperBound(0)
                    If SL(MyB.Layers(I)).IsRock Then
                        Z_rock = MyB.EL(I)
                        rock_found = True
                        Exit For
                    End If
                Next
            Case 3
                rock_found = True
                Z_rock = DS.AutoTiebackZuser
        End Select

        ' For each stage, the ground on the two sides of the left wall is read from the last point
        ' of SurfaceL and the first point of SurfaceR, and the stage with the largest difference
        ' between them governs. Since H_OH_L starts at 0 and the test is >=, the first stage
        ' always qualifies and a later tie replaces an earlier one. Example: sides at 10 and 4
        ' give H_OH_L = 6 and Zlow_L = 4.
        For StageL = 0 To DS.Stages.GetUpperBound(0)

            j = DS.Stages(StageL).SurfaceL.GetUpperBound(0)
            TopL = System.Math.Max(DS.Stages(StageL).SurfaceL(j).Y,
                                       DS.Stages(StageL).SurfaceR(0).Y)
            TopR = System.Math.Min(DS.Stages(StageL).SurfaceL(j).Y,
                                       DS.Stages(StageL).SurfaceR(0).Y)
            fr_L = TopL - TopR

            If fr_L >= H_OH_L Then

                H_OH_L = fr_L
                Zhigh_L = TopL
                Zlow_L = TopR
                MyLayer_L = StageL
                ' L_DZ0 is how far the lower surface sits above the wall tip (Top - L), clamped at
                ' 0 when the tip is above it. With Top 10, L 12 and TopR 4 it is 4 - (-2) = 6.
                L_DZ0 = System.Math.Max(TopR - (DS.MyWall(0).Top - DS.MyWall(0).L), 0)

            End If

            ' The right wall uses StagesR with the same stage index, so StagesR must have at least
            ' as many stages as Stages.
            If DS.UseRightWall Then
                j = DS.StagesR(StageL).SurfaceL.GetUpperBound(0)
                TopL = System.Math.Max(DS.StagesR(StageL).SurfaceL(j).Y,
                                           DS.StagesR(StageL).SurfaceR(0).Y)
                TopR = System.Math.Min(DS.StagesR(StageL).SurfaceL(j).Y,
                                           DS.StagesR(StageL).SurfaceR(0).Y)

                fr_R = TopL - TopR

                If fr_R >= H_OH_R Then
                    H_OH_R = fr_R
                    Zhigh_R = TopL
                    Zlow_R = TopR
                    MyLayer_R = StageL
                    R_DZ0 = System.Math.Max(TopR - (DS.MyWall(1).Top - DS.MyWall(1).L), 0)
                End If

            End If

        Next

        ' DZ0L and DZ0R here are the wall tip elevations, where the friction angle is sampled.
        DZ0L = DS.MyWall(0).Top - DS.MyWall(0).L
        If DS.UseRightWall Then
            DZ0R = DS.MyWall(1).Top - DS.MyWall(1).L
        End If

        ' SoilAt_XYZ returns the soil at the tip of the left wall for the governing stage, and its
        ' FR is treated as degrees and turned into radians.
        SL_o = SoilAt_XYZ(MyLayer_L, DS.MyWall(0).X, DZ0L, DS.Stages(MyLayer_L), MyB, DS.MyWall(0), SL, SC, False, DS, UseCustomLineMode, False, False)
        Angle_L_top = SL_o.FR * PI / 180
        If DS.UseRightWall Then
            SL_o = SoilAt_XYZ(MyLayer_R, DS.MyWall(1).X, DZ0R, DS.StagesR(MyLayer_R), MyB, DS.MyWall(1), SL, SC, False, DS, UseCustomLineMode, False, False)
            Angle_R_top = SL_o.FR * PI / 180
        End If

        ' Alpha_L is 45° minus half the friction angle, in radians; for a friction angle of 30° it
        ' is 30° (0.5236). It serves as Beta for left-wall supports, and the right wall gets its
        ' own value in Beta_R.
        Alpha_L = (PI / 4) - (Angle_L_top / 2)
        Beta_L = Alpha_L
        If DS.UseRightWall Then
            Beta_R = (PI / 4) - (Angle_R_top / 2)
        End If

        For I = 0 To NW

            j = N_Act_Sup(I)

            If DS.Supports(j).WallIndexEnd < 0 Then

                Angle = DS.Supports(j).Angle * PI / 180
                ' WallIndex 0 takes the left wall's governing values and 1 the right's. Any other
                ' index leaves the values from the previous support, or the zero defaults for the
                ' first one.
                If DS.Supports(j).WallIndex = 0 Then
                    W_Wall_Trib = DS.MyWall(0).W
                    DZ0 = L_DZ0
                    ' DZM is the support's height above the lower surface of the governing stage.
                    DZM = DS.Supports(j).Z - Zlow_L
                    H_OH_use = H_OH_L
                    Beta = Alpha_L
                ElseIf DS.Supports(j).WallIndex = 1 Then
                    W_Wall_Trib = DS.MyWall(1).W
                    DZ0 = R_DZ0
                    DZM = DS.Supports(j).Z - Zlow_R
                    H_OH_use = H_OH_R
                    Beta = Beta_R
                End If

                If Not rock_found Then
                    ' DCO reduces to |cos(Angle)| and DCW to sin(Angle), the horizontal and
                    ' vertical rates of travel along the tieback.
                    DCO = System.Math.Cos(Angle) * System.Math.Cos(Angle) / System.Math.Abs(System.Math.Cos(Angle))
                    DCW = System.Math.Sin(Angle)

                    ' The second term solves L·sin(Angle) + L·|cos(Angle)|/tan(Beta) = DZM + DZ0,
                    ' with sin(Angle) counted as descent. That is the distance along the tieback
                    ' to a plane that starts DZM + DZ0 below the support at the wall and leans
                    ' Beta from vertical. Example: Angle 15°, Beta 30°, H_OH_use 6, DZM 4 and DZ0
                    ' 3 give 0.2·6 + 7/(0.2588 + 0.9659/0.5774) = 1.2 + 3.624 = 4.824.
                    Lfree = W_Wall * H_OH_use + (DZM + DZ0) / (DCW + DCO / System.Math.Tan(Beta))

                    ' In the example above the floor governs, so 4.824 becomes 15 when Lfree_min
                    ' is 15.
                    Lfree = System.Math.Max(Lfree, Lfree_min)

                    'round to mm
                    Lfree = System.Math.Round(Lfree, 3)

                    DS.Supports(j).Lfree = Lfree

                Else
                    ' Tiebacks whose sine is 0.05 or less (flatter than about 2.87°) are skipped
                    ' so the division stays bounded. Lfree is the length along the tieback from Z
                    ' down to Z_rock, with no Lfree_min floor: Z 10, Z_rock 2 and Angle 20° give
                    ' 8/0.3420 = 23.390.
                    If System.Math.Sin(Angle) > 0.05 Then
                        Lfree = (DS.Supports(j).Z - Z_rock) / System.Math.Sin(Angle)
                        Lfree = System.Math.Round(Lfree, 3)
                        ' A negative length means the support sits below Z_rock, and the existing
                        ' Lfree is then left unchanged.
                        If Lfree >= 0 Then
                            DS.Supports(j).Lfree = Lfree
                        End If
                    End If
                End If

            End If
        Next

    End Sub

    ''' <summary>
    ''' Computes the same geometric free length as AutoSizeTiebackSupports, with the Lfree_min
    ''' floor, but writes nothing to DS.Supports and has no rock option. W_Wall is 0.15 only when
    ''' DS.AutoTiebackMethod is -1, otherwise 0.2. If no support qualifies, the routine exits before
    ''' the ReDim, so LminResult keeps whatever the caller passed in.
    ''' </summary>
    Public Sub MinLengthTiebackSupports(ByRef DS As DesignSection,
                                        ByRef SL() As Soil,
                                        ByRef MyB As Boring,
                                        ByRef LminResult() As Double,
                                        ByRef UseCustomLineMode As Boolean)

        Dim I, NW, N_Active_Supports, N_Act_Sup() As Integer
        Dim ZWall, LWall, Angle, Lfree, LminUser, W_Wall, DZ, Angle2, W_Wall_Trib As Double
        Dim j As Integer
        Dim DZ0L, ZTop, Beta, DCW, DCO, K0 As Double
        Dim DZ0R As Double
        Dim DZ0, DZM As Double
        Dim TanF0 As Double
        Dim TopL As Double
        Dim TopR As Double
        Dim Zhigh_L, Zlow_L, Zhigh_R, Zlow_R As Double
        Dim ZTip As Double
        Dim MyWall As Double
        Dim StageL, StageR As Integer

        Dim MyLayer_L As Integer
        Dim L_DZ0 As Double
        Dim L_CW As Double
        Dim MyLayer_R As Integer
        Dim R_DZ0 As Double
        Dim R_CW As Double
        Dim SL_o As Soil
        Dim DeepEX_Mode As Boolean
        Dim DZ_input As Double
        Dim fr_L, fr_R As Double
        Dim Angle_L_top, Angle_R_top As Double
        Dim H_OH_L, H_OH_R As Double
        Dim SC As General_SoilCode
        Dim MyXL As Double
        Dim H_OH_use As Double
        Dim Lfree_min As Double
        Dim mbar As Double
        Dim Alpha_L, Alpha_R As Double
        Dim Beta_L, Beta_R As Double

        Try
            N_Active_Supports = DS.Supports.GetUpperBound(0)
        Catch ex As Exception
            N_Active_Supports = -1
        End Try

        If N_Active_Supports < 0 Then Exit Sub

        NW = -1

        For I = 0 To N_Active_Supports
            If DS.Supports(I).Type = 0 Then
                If DS.Supports(I).WallIndexEnd < 0 Then
                    NW = NW + 1
                    ReDim Preserve N_Act_Sup(NW)
                    N_Act_Sup(NW) = I
                End If
            End If
        Next

        If NW < 0 Then Exit Sub

        W_Wall = 0.2
        W_Wall_Trib = 0
        Lfree_min = 15

        'translate minimum length of free tieback into meters
        If DS.ProjectInfo.UnitSystem > 1 Then
            Lfree_min = 5 * UnitConvert(DS.ProjectInfo.UnitSystem - 1).L / UnitConvert(1).L
            Lfree_min = System.Math.Round(Lfree_min, 3)
        End If

        With SC
            ReDim .S(0)
            .S(0) = UserSoilCodes(0).S(0)
            .S(0).F_ANCH_P = 1
            .S(0).F_ANCH_T = 1
            .S(0).F_C = 1
            .S(0).F_EQ = 1
            .S(0).F_Fr = 1
            .S(0).F_LP = 1
            .S(0).F_LV = 1
            .S(0).F_Su = 1
            .S(0).F_Wall = 1
            .S(0).F_gDSTAB = 1
            .S(0).F_gSTAB = 1
            .S(0).F_RES = 1
        End With

        DZ0 = 0

        If DS.AutoTiebackMethod = -1 Then
            W_Wall = 0.15   'typical thickness of slurry wall
        End If

        ' The governing stage per wall is chosen exactly as in AutoSizeTiebackSupports: the
        ' largest difference between the two ground sides, with later ties winning.
        For StageL = 0 To DS.Stages.GetUpperBound(0)

            j = DS.Stages(StageL).SurfaceL.GetUpperBound(0)
            TopL = System.Math.Max(DS.Stages(StageL).SurfaceL(j).Y,
                                   DS.Stages(StageL).SurfaceR(0).Y)
            TopR = System.Math.Min(DS.Stages(StageL).SurfaceL(j).Y,
                                   DS.Stages(StageL).SurfaceR(0).Y)
            fr_L = TopL - TopR

            If fr_L >= H_OH_L Then

                H_OH_L = fr_L
                Zhigh_L = TopL
                Zlow_L = TopR
                MyLayer_L = StageL
                L_DZ0 = System.Math.Max(TopR - (DS.MyWall(0).Top - DS.MyWall(0).L), 0)

            End If

            If DS.UseRightWall Then
                j = DS.StagesR(StageL).SurfaceL.GetUpperBound(0)
                TopL = System.Math.Max(DS.StagesR(StageL).SurfaceL(j).Y,
                                       DS.StagesR(StageL).SurfaceR(0).Y)
                TopR = System.Math.Min(DS.StagesR(StageL).SurfaceL(j).Y,
                                       DS.StagesR(StageL).SurfaceR(0).Y)

                fr_R = TopL - TopR

                If fr_R >= H_OH_R Then
                    H_OH_R = fr_R
                    Zhigh_R = TopL
                    Zlow_R = TopR
                    MyLayer_R = StageL
                    R_DZ0 = System.Math.Max(TopR - (DS.MyWall(1).Top - DS.MyWall(1).L), 0)
                End If
            End If
        Next

        ' Friction angle at the wall tip for the governing stage, read at the tip elevation.
        DZ0L = DS.MyWall(0).Top - DS.MyWall(0).L
        SL_o = SoilAt_XYZ(MyLayer_L, DS.MyWall(0).X, DZ0L, DS.Stages(MyLayer_L), MyB, DS.MyWall(0), SL, SC, False, DS, UseCustomLineMode, False, False)
        Angle_L_top = SL_o.FR * PI / 180
        If DS.UseRightWall Then
            DZ0R = DS.MyWall(1).Top - DS.MyWall(1).L
            SL_o = SoilAt_XYZ(MyLayer_R, DS.MyWall(1).X, DZ0R, DS.StagesR(MyLayer_R), MyB, DS.MyWall(1), SL, SC, False, DS, UseCustomLineMode, False, False)
            Angle_R_top = SL_o.FR * PI / 180
        End If

        ' One slot per support, preset to -1, so a support that is not sized (Type other than 0,
        ' or a non-negative WallIndexEnd) reads -1.
        ReDim LminResult(DS.Supports.GetUpperBound(0))
        For I = 0 To DS.Supports.GetUpperBound(0)
            LminResult(I) = -1
        Next

        Alpha_L = (PI / 4) - (Angle_L_top / 2)
        Beta_L = Alpha_L
        If DS.UseRightWall Then
            Beta_R = (PI / 4) - (Angle_R_top / 2)
        End If

        For I = 0 To NW

            j = N_Act_Sup(I)

            If DS.Supports(j).WallIndexEnd < 0 Then

                Angle = DS.Supports(j).Angle * PI / 180

                If DS.Supports(j).WallIndex = 0 Then
                    W_Wall_Trib = DS.MyWall(0).W
                    DZ0 = L_DZ0
                    DZM = DS.Supports(j).Z - Zlow_L
                    H_OH_use = H_OH_L
                    Beta = Alpha_L
                ElseIf DS.Supports(j).WallIndex = 1 Then
                    W_Wall_Trib = DS.MyWall(1).W
                    DZ0 = R_DZ0
                    DZM = DS.Supports(j).Z - Zlow_R
                    H_OH_use = H_OH_R
                    Beta = Beta_R
                End If

                DCO = System.Math.Cos(Angle) * System.Math.Cos(Angle) / System.Math.Abs(System.Math.Cos(Angle))
                DCW = System.Math.Sin(Angle)

                Lfree = W_Wall * H_OH_use + (DZM + DZ0) / (DCW + DCO / System.Math.Tan(Beta))

                Lfree = System.Math.Max(Lfree, Lfree_min)

                'round to mm
                Lfree = System.Math.Round(Lfree, 3)

                Lfree = System.Math.Round(Lfree, 3)
                LminResult(j) = System.Math.Round(Lfree, 3)

            End If
        Next

    End Sub

    ''' <summary>
    ''' With UpdateAllB every section in DS is flagged, otherwise only section nD. An exception,
    ''' such as nD outside the array, is swallowed, and sections flagged before it keep the flag.
    ''' </summary>
    Public Sub UpdateBitmapsNow(ByRef DS() As DesignSection, ByRef UpdateAllB As Boolean, ByRef nD As Integer)

        Dim I As Integer
        Dim J1, J2 As Integer

        If UpdateAllB Then
            J1 = 0
            J2 = DS.GetUpperBound(0)
        Else
            J1 = nD
            J2 = nD
        End If

        Try
            For I = J1 To J2
                DS(I).UpdateBitmapsNow = True
            Next
        Catch ex As Exception
            'do nothing
        End Try

    End Sub

    ''' <summary>
    ''' Returns screen units per load unit, chosen so the largest horizontal load spans 5% of the
    ''' plot width or the largest vertical load spans 10% of its height, whichever gives the smaller
    ''' scale. Loads are read at stage MyN.
    ''' </summary>
    Public Function DetermineLoadDrawingScale(ByRef MyN As Integer,
                                              ByRef DS As DesignSection,
                                              ByRef MyG As GraphSetting,
                                              ByRef IncludeLineLoadsB As Boolean,
                                              ByRef IncludeStripLoadsB As Boolean) As Double

        Dim Qz_max, Qx_min, Qz_min, Qx_max As Double
        Dim DeltaXmin As Double
        Dim DeltaZmin As Double
        Dim I, Nw, ns, nSP As Integer
        Dim N_screen_x, N_screen_z As Integer

        ' Each load group sits in its own Try, so an empty or short array ends only that group's
        ' loop, and values gathered before the failure still count. The extremes start at 0, so
        ' the maxima never drop below 0 and the minima never rise above it.
        If IncludeLineLoadsB Then
            Try
                For I = 0 To DS.LineLoads.GetUpperBound(0)
                    Qx_max = System.Math.Max(Qx_max, DS.LineLoads(I).Px(MyN))
                    Qz_max = System.Math.Max(Qz_max, DS.LineLoads(I).Pz(MyN))
                    Qx_min = System.Math.Min(Qx_min, DS.LineLoads(I).Px(MyN))
                    Qz_min = System.Math.Min(Qz_min, DS.LineLoads(I).Pz(MyN))

                Next
            Catch ex As Exception
                'do nothing
            End Try

            Try
                ' Point loads come from the module-level PointLoads, not from DS, with the stage
                ' index clamped to the last entry of IsActive.
                For I = 0 To PointLoads.GetUpperBound(0)
                    nSP = System.Math.Min(MyN, PointLoads(I).IsActive.GetUpperBound(0))
                    Qz_max = System.Math.Max(Qz_max, PointLoads(I).Pz(nSP))
                    Qz_min = System.Math.Min(Qz_min, PointLoads(I).Pz(nSP))
                Next
            Catch ex As Exception
                'do nothing
            End Try
        End If

        If IncludeStripLoadsB Then

            Try
                For I = 0 To DS.Surcharges.GetUpperBound(0)
                    ' Both ends (index 0 and 1) of each strip surcharge are taken.
                    Qx_max = System.Math.Max(Qx_max, DS.Surcharges(I).qX(0, MyN))
                    Qz_max = System.Math.Max(Qz_max, DS.Surcharges(I).qZ(0, MyN))
                    Qx_min = System.Math.Min(Qx_min, DS.Surcharges(I).qX(0, MyN))
                    Qz_min = System.Math.Min(Qz_min, DS.Surcharges(I).qZ(0, MyN))

                    Qx_max = System.Math.Max(Qx_max, DS.Surcharges(I).qX(1, MyN))
                    Qz_max = System.Math.Max(Qz_max, DS.Surcharges(I).qZ(1, MyN))
                    Qx_min = System.Math.Min(Qx_min, DS.Surcharges(I).qX(1, MyN))
                    Qz_min = System.Math.Min(Qz_min, DS.Surcharges(I).qZ(1, MyN))

                Next
            Catch ex As Exception
                'do nothing
            End Try

            Try
                For I = 0 To UniformAreaSurcharges.GetUpperBound(0)
                    ' Area surcharges are also module-level and only add vertical values, with the
                    ' stage index clamped the same way.
                    nSP = System.Math.Min(MyN, UniformAreaSurcharges(I).IsActive.GetUpperBound(0))
                    Qz_max = System.Math.Max(Qz_max, UniformAreaSurcharges(I).qZ(nSP))
                    Qz_min = System.Math.Min(Qz_min, UniformAreaSurcharges(I).qZ(nSP))
                Next
            Catch ex As Exception
                'do nothing
            End Try

            Try
                ' Support wL values only raise Qz_max and are read at MyN clamped to the last
                ' stage.
                Nw = DS.Stages.GetUpperBound(0)
                nSP = System.Math.Min(MyN, Nw)

                For I = 0 To DS.Supports.GetUpperBound(0)
                    Qz_max = System.Math.Max(Qz_max, DS.Supports(I).wL(nSP))
                Next
            Catch ex As Exception
                'do nothing
            End Try

        End If

        ' Only the magnitude matters: a minimum of -30 against a maximum of 12 gives 30. The floor
        ' of 1 keeps the divisions below finite when there are no loads.
        Qx_max = System.Math.Max(Qx_max, System.Math.Abs(Qx_min))
        Qz_max = System.Math.Max(Qz_max, System.Math.Abs(Qz_min))

        Qx_max = System.Math.Max(Qx_max, 1)
        Qz_max = System.Math.Max(Qz_max, 1)

        ' Plot extent times scale, stored in an Integer and so rounded to whole screen units.
        N_screen_x = MyG.ScaleX * (MyG.Xmax - MyG.Xmin)
        N_screen_z = MyG.ScaleY * (MyG.Ymax - MyG.Ymin)

        ' Example: a width of 2000 and Qx_max 25 give 4, while a height of 1500 and Qz_max 100
        ' give 1.5, so 1.5 is returned.
        DeltaXmin = N_screen_x * 0.05 / Qx_max
        DeltaZmin = N_screen_z * 0.1 / Qz_max

        DetermineLoadDrawingScale = System.Math.Min(DeltaXmin, DeltaZmin)

    End Function

    ''' <summary>
    ''' True only when the section and stage MyN are calculated and at least one result layer is on.
    ''' That means any DR_Results flag tested below, flags 18 to 20 when that stage's slope
    ''' stability is calculated, or one of the Show_Ratio flags. DR_Results indices not tested here
    ''' never make it True.
    ''' </summary>
    Public Function ResultsAreShown(ByRef DS As DesignSection,
                                    ByRef MyN As Integer,
                                    ByRef DR_Results() As Boolean) As Boolean

        ResultsAreShown = False

        ' Any exception, for instance MyN past the last stage or a DR_Results with fewer than 37
        ' entries, returns False even when a Show_Ratio flag is set.
        Try
            If DS.IsCalculated = False Then Exit Function
            If DS.Stages(MyN).IsCalculated = False Then Exit Function

            If DR_Results(8) Then
                ResultsAreShown = True
                Exit Function
            End If

            If DR_Results(10) Then
                ResultsAreShown = True
                Exit Function
            End If

            If DR_Results(0) Then
                ResultsAreShown = True
                Exit Function
            End If

            If DR_Results(1) Then
                ResultsAreShown = True
                Exit Function
            End If

            If DR_Results(2) Then
                ResultsAreShown = True
                Exit Function
            End If

            If DR_Results(3) Then
                ResultsAreShown = True
                Exit Function
            End If

            If DR_Results(4) Then
                ResultsAreShown = True
                Exit Function
            End If

            If DR_Results(6) Then
                ResultsAreShown = True
                Exit Function
            End If

            If DR_Results(7) Then
                ResultsAreShown = True
                Exit Function
            End If

            If DR_Results(9) Then
                ResultsAreShown = True
                Exit Function
            End If

            If DR_Results(23) Then
                ResultsAreShown = True
                Exit Function
            End If

            If DR_Results(24) Then
                ResultsAreShown = True
                Exit Function
            End If

            If DR_Results(25) Then
                ResultsAreShown = True
                Exit Function
            End If

            If DR_Results(28) Then
                ResultsAreShown = True
                Exit Function
            End If

            If DR_Results(29) Then
                ResultsAreShown = True
                Exit Function
            End If

            If DR_Results(35) Then
                ResultsAreShown = True
                Exit Function
            End If

            If DR_Results(36) Then
                ResultsAreShown = True
                Exit Function
            End If

            ' Flags 18, 19 and 20 count only when slope stability has been calculated for this
            ' stage.
            If DS.Stages(MyN).SlopeStabIsCalculated Then
                If DR_Results(18) Then
                    ResultsAreShown = True
                    Exit Function
                End If

                If DR_Results(19) Then
                    ResultsAreShown = True
                    Exit Function
                End If

                If DR_Results(20) Then
                    ResultsAreShown = True
                    Exit Function
                End If

            End If

            ' These ratio flags do not depend on DR_Results, but they are reached only after every
            ' tested flag is False.
            If Show_Ratio_Combined Or
                Show_Ratio_Moment Or
                Show_Ratio_Shear Then
                ResultsAreShown = True
                Exit Function
            End If
        Catch ex As Exception
            'do nothing
        End Try

    End Function

#End Region

End Module
