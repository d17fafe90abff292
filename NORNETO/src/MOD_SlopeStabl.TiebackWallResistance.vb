' Checks how tiebacks, retaining walls and soil-nail facings resist a trial sliding surface made
' of slices. EFF_Tieback finds where a tieback's bonded length crosses the surface, works out the
' anchor capacity that lies beyond that crossing, and returns the fraction of full capacity that
' counts. PverticalTiebackSupportAtPointOfApplication then adds the vertical component of the
' support force to the slice that holds the tieback head. MresistWalls adds up the resisting
' moment and shear of each active wall through M_FX_resist_Wall. That function caps wall shear
' capacity against passive resistance, using factors from FS_WallCapacity_Used.
' Mresist_SoilNailFacigns adds up the facing shear moments divided by a code resistance factor.
Option Strict Off
Option Explicit On

Imports System.Math

Partial Module MOD_SlopeStabl

    Partial Public Class SlidingSurface


        ''' <summary>
        ''' Returns an effectiveness between 0 and 1 and writes RgeoALL and RgeoULT. It also writes
        ''' Xint, Yint, iSliceInt and InterVertFaceB, which
        ''' PverticalTiebackSupportAtPointOfApplication uses through iSliceInt. A result of 1 takes
        ''' the support's own PallGEO and PultGEO. A result of 0 zeroes both. A partial result
        ''' recomputes capacity from only the bond length beyond the crossing.
        ''' </summary>
        Public Function EFF_Tieback(ByRef MyN As Integer, ByRef SP As Support, ByRef S As SlidingSurface, ByRef MyB As Boring, ByRef TB() As Tieback,
                      ByRef RgeoALL As Double, ByRef RgeoULT As Double, ByRef DR_Side As Integer, ByRef MyU As Integer, ByRef MySoils() As Soil, ByRef tempUserCode As General_SoilCode, ByRef DS As DesignSection, ByRef Xint As Double, ByRef Yint As Double, ByRef iSliceInt As Integer, ByRef InterVertFaceB As Boolean, ByRef UseCustomLineMode As Boolean, ByRef UseSoilCodeB As Boolean) As Double
            Dim A As Integer
            Dim Xp, Yp As Double
            Dim XST, YST As Double
            Dim XT2P, YT2P As Double
            Dim sBack As String

            iSliceInt = -1
            InterVertFaceB = False

            Dim s_angle As Double

            ' SP.Angle is in degrees. The head is at (SP.X, SP.Z), and the bond zone starts Lfree
            ' and ends Lfree+Lfix back along this angle.
            s_angle = SP.Angle * PI / 180.0

            XST = SP.X - SP.Lfree * Cos(s_angle)
            YST = SP.Z - SP.Lfree * Sin(s_angle)
            XT2P = SP.X - (SP.Lfree + SP.Lfix) * Cos(s_angle)
            YT2P = SP.Z - (SP.Lfree + SP.Lfix) * Sin(s_angle)

            Dim Zb1 As Double, Zb2 As Double
            Dim B1 As Boolean, B2 As Boolean

            Dim SURF As Boolean
            SURF = False
            Dim UseFullTieback As Boolean
            UseFullTieback = False

            ' Y_SlidingSurfaceBase returns whether the slice base covers that X, and gives the
            ' base elevation in Zb1 or Zb2.
            B1 = Y_SlidingSurfaceBase(S, XST, Zb1)
            B2 = Y_SlidingSurfaceBase(S, XT2P, Zb2)
            ' If the start of the bond is not over the surface, the tieback is treated as fully
            ' effective. The tested segment is widened to run from the head, so a crossing is
            ' still required: if none is found below, the result is overwritten with 0.
            If B1 = False Then
                EFF_Tieback = 1.0#
                RgeoALL = SP.PallGEO(MyN)
                RgeoULT = SP.PultGEO(MyN)
                UseFullTieback = True
                XST = SP.X
                YST = SP.Z
            Else
                If B1 And B2 Then
                    ' If both ends of the bond are at or above the slice base, they lie inside the
                    ' sliding mass, so no anchorage resists and the search is skipped.
                    If YST >= Zb1 And YT2P >= Zb2 Then 'both in soil
                        EFF_Tieback = 0.0#
                        RgeoALL = 0.0#
                        RgeoULT = 0.0#
                        GoTo Finish
                    End If
                End If
                ' If the bond starts below the base and its far end is past the surface, the
                ' tieback is taken as fully effective. If the bond starts above the base, it falls
                ' through to the crossing search for a partial result.
                If B1 And Not B2 Then
                    If YST <= Zb1 Then 'Only first
                        EFF_Tieback = 1.0#
                        RgeoALL = SP.PallGEO(MyN)
                        RgeoULT = SP.PultGEO(MyN)
                        UseFullTieback = True
                        XST = SP.X
                        YST = SP.Z
                    End If
                Else
                    ' If both bond ends are at or below the base, the tieback counts fully. Mixed
                    ' cases go on to the crossing search and give a partial result.
                    If B1 And B2 Then
                        If YST <= Zb1 And YT2P <= Zb2 Then
                            EFF_Tieback = 1.0#
                            RgeoALL = SP.PallGEO(MyN)
                            RgeoULT = SP.PultGEO(MyN)
                            UseFullTieback = True
                            XST = SP.X
                            YST = SP.Z
                        Else 'Do nothing
                        End If
                    Else 'Do nothing
                    End If
                End If
            End If

            ' Faces are tested in a fixed order: the left vertical top face of slice 0, then the
            ' right vertical top face of the last slice, then each slice base from left to right.
            ' The first hit wins and sets iSliceInt.
            Dim Iszz As Integer = S.Slices.GetUpperBound(0)

            'first check the top vertical face
            'top left slice is vertical
            If S.Slices(0).ZT1 > S.Slices(0).Zs1 Then 'there are VERTICAL LINES AT TOP
                ' A vertical face exists only where the slice top is above its base at that edge.
                SURF = LineSegmentsIntesect(S.Slices(0).Xs1, S.Slices(0).Zs1, S.Slices(0).Xs1, S.Slices(0).ZT1, XST, YST, XT2P, YT2P, Xp, Yp)
                If SURF = True Then
                    Xint = Xp
                    Yint = Yp
                    iSliceInt = 0
                    InterVertFaceB = True
                    GoTo Last
                End If
            End If
            'last right slice is vertical
            If S.Slices(Iszz).ZT2 > S.Slices(Iszz).Zs2 Then 'there are VERTICAL LINES AT TOP
                SURF = LineSegmentsIntesect(S.Slices(Iszz).Xs2, S.Slices(Iszz).Zs2, S.Slices(Iszz).Xs2, S.Slices(Iszz).ZT2, XST, YST, XT2P, YT2P, Xp, Yp)
                If SURF = True Then
                    Xint = Xp
                    Yint = Yp
                    iSliceInt = Iszz
                    InterVertFaceB = True
                    GoTo Last
                End If
            End If
            For A = 0 To Iszz
                SURF = LineSegmentsIntesect(S.Slices(A).Xs1, S.Slices(A).Zs1, S.Slices(A).Xs2, S.Slices(A).Zs2, XST, YST, XT2P, YT2P, Xp, Yp)
                If SURF = True Then
                    Xint = Xp
                    Yint = Yp
                    iSliceInt = A
                    GoTo Last
                End If
            Next A

            ' No face was crossed, so every earlier outcome, including the full-effectiveness
            ' cases, becomes zero.
            If SURF = False Then 'does not cross the sliding surface
                EFF_Tieback = 0.0#
                RgeoALL = 0.0#
                RgeoULT = 0.0#
                GoTo Finish
            End If

Last:

            Dim F_ANCH As Double
            Dim F_ANCH_T As Double
            Dim F_ANCH_P As Double
            Dim FSgeo As Double
            Dim FSgeo2 As Double

            ' Full-effectiveness cases keep their values and return without recomputing capacity.
            If UseFullTieback Then GoTo Last2

            Dim Supports(0) As Support
            Dim VALUE As Double

            Dim isub As Integer = 10

            REDIM_Support_Results(MyN, Supports)
            Supports(0) = SP
            ' The free length is stretched to the crossing and the fixed length shrinks to the
            ' part beyond it. For example, with Lfree 10, Lfix 6 and a crossing 3 into the bond,
            ' the result is Lfree 13 and Lfix 3.
            Supports(0).Lfree = Sqrt((SP.X - Xp) ^ 2 + (SP.Z - Yp) ^ 2)
            Supports(0).Lfix = Sqrt((Xp - XT2P) ^ 2 + (Yp - YT2P) ^ 2)

            ' Left-wall supports use the left stages, water and wall. Supports on wall 1 use the
            ' right-side arrays.
            If DS.UseRightWall = False Or SP.WallIndex = 0 Then
                RgeoULT = Tieback_CAPG(MyN, Supports(0), DS.Stages(MyN), DS.Water(0), DS.MyWall(0),
                    MyB, isub, MyU, MySoils, tempUserCode, DS, DS.UseSoilBonds, TB(SP.Index), UseCustomLineMode, UseSoilCodeB,
                    sBack)
            ElseIf SP.WallIndex = 1 Then
                RgeoULT = Tieback_CAPG(MyN, Supports(0), DS.StagesR(MyN), DS.Water(1), DS.MyWall(1),
                   MyB, isub, MyU, MySoils, tempUserCode, DS, DS.UseSoilBonds, TB(SP.Index), UseCustomLineMode, UseSoilCodeB,
                   sBack)
            End If

            F_ANCH = 1.0#
            F_ANCH_T = 1.0#
            F_ANCH_P = 1.0#
            FSgeo = TB(SP.Index).FSgeo
            FSgeo2 = 1.0#
            VALUE = TB(SP.Index).FSgeo

            ' Entry 0 of tempUserCode.S gives the anchor factors. Permanent supports use F_ANCH_P
            ' and temporary ones use F_ANCH_T.
            F_ANCH_T = tempUserCode.S(0).F_ANCH_T
            F_ANCH_P = tempUserCode.S(0).F_ANCH_P
            If SP.IsPermanent Then
                F_ANCH = F_ANCH_P
            Else
                F_ANCH = F_ANCH_T
            End If

            ' A stage-level user FS replaces the tieback's own FSgeo.
            If DS.Stages(MyN).Use_UserTiebackGEOFS Then
                FSgeo = DS.Stages(MyN).FS_TiebackGEO
            End If

            ' When a soil code is active, F_Qskin becomes the second factor. The user FSgeo is
            ' dropped to 1 unless the code allows it.
            If DS.Stages(MyN).SoilCode_Use Or DS.Stages(MyN).UseMultipleCodes Or UseSoilCodeB Then
                FSgeo2 = tempUserCode.S(0).F_Qskin
                If tempUserCode.S(0).AllowFSgeoUSER = False Then
                    FSgeo = 1
                End If
            End If


            ' With UseSoilCodeB, the slope's own soil code and case replace the factors set above.
            If UseSoilCodeB Then
                If SP.IsPermanent Then
                    F_ANCH = SoilCodes(DS.SlopeSR(0).SoilCode_Index).S(DS.SlopeSR(0).SoilCode_Case).F_ANCH_P
                Else
                    F_ANCH = SoilCodes(DS.SlopeSR(0).SoilCode_Index).S(DS.SlopeSR(0).SoilCode_Case).F_ANCH_T
                End If

                FSgeo2 = SoilCodes(DS.SlopeSR(0).SoilCode_Index).S(DS.SlopeSR(0).SoilCode_Case).F_Qskin
                If SoilCodes(DS.SlopeSR(0).SoilCode_Index).S(DS.SlopeSR(0).SoilCode_Case).AllowFSgeoUSER = False Then
                    FSgeo = 1
                End If


            End If

            ' Capacity is reduced by the anchor factor and capped at the support's ultimate
            ' geotechnical capacity. For example, 300 / 1.5 = 200, and that stays 200 against a
            ' PultGEO of 250.
            RgeoULT = RgeoULT / F_ANCH
            RgeoULT = Min(RgeoULT, SP.PultGEO(MyN))

            ' The allowable capacity divides by both factors. Continuing the example, 200 / (1.5 ×
            ' 1.0) ≈ 133.3.
            VALUE = FSgeo * FSgeo2
            RgeoALL = RgeoULT / VALUE

            Try
                EFF_Tieback = RgeoULT / SP.PultGEO(MyN)
            Catch ex As Exception
                EFF_Tieback = 0
            End Try
            EFF_Tieback = Min(EFF_Tieback, 1.0#)

            GoTo Finish
Last2:

Finish:

        End Function


        ''' <summary>
        ''' Adds the support's vertical force to the slice containing its head. It returns A - 1 for
        ''' the slice A that received the force, and -1 when no force was added.
        ''' </summary>
        Public Function PverticalTiebackSupportAtPointOfApplication(ByRef MyN As Integer, ByRef MySP As Support, ByRef S As SlidingSurface, ByRef iSlice As Integer, ByRef DS As DesignSection, ByRef iSliceInt As Integer) As Double
            Dim Iend As Integer
            Dim ZT As Double
            Dim Zs As Double
            Dim A As Integer

            iSlice = -1

            ' A support whose two ends sit on different walls is skipped entirely.
            If DS.UseRightWall Then
                If MySP.WallIndexEnd >= 0 And MySP.WallIndex >= 0 And MySP.WallIndexEnd <> MySP.WallIndex Then
                    Return iSlice
                End If
            End If

            Iend = S.Slices.GetUpperBound(0)

            For A = 0 To Iend
                If MySP.X >= S.Slices(A).Xs1 And MySP.X <= S.Slices(A).Xs2 Then 'Then slice is inside of line
                    ' The top and base elevations of the slice are interpolated linearly at the
                    ' head's X.
                    ZT = Find_VALinBetweenX(MySP.X, S.Slices(A).Xs1, S.Slices(A).ZT1, S.Slices(A).Xs2, S.Slices(A).ZT2)
                    Zs = Find_VALinBetweenX(MySP.X, S.Slices(A).Xs1, S.Slices(A).Zs1, S.Slices(A).Xs2, S.Slices(A).Zs2)
                    ' For supports attached to a wall, the wall top replaces the slice top. A head
                    ' below the wall top but above the ground line still counts as inside the
                    ' slice.
                    If MySP.WallIndex >= 0 Then ZT = DS.MyWall(MySP.WallIndex).Top
                    If ZT >= MySP.Z And Zs <= MySP.Z Then
                        'WON'T DO THIS AT SLICE BEHIND WHERE PERPINDICULAR INTERSECT LINE OUT OF SLICE
                        If iSliceInt <> A Then
                            ' This is the vertical component of Fx for the stage, divided by
                            ' MySP.S. For example, Fx 100 at 30° gives 50 before that division.
                            S.Slices(A).FsupY += MySP.Fx(MyN) * Sin(MySP.Angle * PI / 180.0#) / MySP.S
                            iSlice = A - 1
                            Exit For
                        End If
                    End If
                End If

                ' Slices are ordered left to right, so once a slice starts beyond the head no
                ' later slice can contain it.
                If S.Slices(A).Xs1 > MySP.X Then Exit For

            Next A

            Return iSlice

        End Function


        ''' <summary>
        ''' Sums the left wall and, if present, the right wall. Water factors of 1 and the net water
        ''' method are fixed here. FXresistWall returns the summed shear.
        ''' </summary>
        Public Function MresistWalls(ByRef MyN As Integer, ByVal DR_SIde As Integer, ByRef SL As SlopeSearch, ByRef S As SlidingSurface, ByRef SLP As SlopePoint, ByRef R As Double, ByRef DS As DesignSection, ByRef FXresistWall As Double, ByRef tempUserCode As General_SoilCode, ByRef MyB As Boring, ByRef MySoils() As Soil, ByRef UseSlopeCodeB As Boolean) As Double
            'function sums walls resisting moment

            Dim Mi As Double, MR As Double, FxR As Double, FxI As Double
            MR = M_FX_resist_Wall(MyN, DR_SIde, SL, S, DS.MyWall(0), SLP, R, DS.Stages(MyN), DS, 1.0#, 1.0#, True, FxR, 0, tempUserCode, MyB, MySoils, UseSlopeCodeB)

            If DS.UseRightWall Then
                Mi = M_FX_resist_Wall(MyN, DR_SIde, SL, S, DS.MyWall(1), SLP, R, DS.StagesR(MyN), DS, 1.0#, 1.0#, True, FxI, 1, tempUserCode, MyB, MySoils, UseSlopeCodeB)
                MR += Mi
            End If
            ' FxI keeps its default of 0 when there is no right wall.
            FXresistWall = FxR + FxI

            MresistWalls = MR

        End Function

        ''' <summary>
        ''' Returns the resisting moment of one wall and writes its shear in FXresistWall. The shear
        ''' is the ultimate wall shear at the slide base, scaled by FS_Defined. It is either limited
        ''' by the integrated passive load below the base and divided by MyW.S, or replaced by that
        ''' passive load in the ultimate case. The moment arm is SLP.Y minus the base elevation.
        ''' </summary>
        Public Function M_FX_resist_Wall(ByRef MyN As Integer, ByVal DR_SIde As Integer, ByRef SL As SlopeSearch, ByRef S As SlidingSurface, ByRef MyW As Wall, ByRef SLP As SlopePoint, ByRef R As Double, ByRef ST As Stage, ByRef DS As DesignSection, ByRef WaterFDR As Double, ByRef WaterFRES As Double, ByRef UseNetWaterForceMethodB As Boolean, ByRef FXresistWall As Double, ByRef Windex As Integer, ByRef tempUserCodeT As General_SoilCode, ByRef MyB As Boring, ByRef MySoils() As Soil, ByRef UseSlopeCodeB As Boolean) As Double
            'function sums walls resisting moment
            'calculated to bearing capacity and water dist and ftransfer of shear
            Dim I As Integer
            Dim FS_Defined As Double, isw As Boolean
            Dim isA As Boolean
            Dim TFwp As Double, TFws As Double, FA As Double
            Dim iEL_Temp As Integer, FDR As Double
            Dim Ibot As Double
            Dim iB As Integer
            Dim Ltransfer As Double

            'IF WALLS DO NOT EXIST THEN MISS OUT SECTION
            If MyW.IsActive(MyN) = False Then
                M_FX_resist_Wall = 0.0#
                FXresistWall = 0.0#
                Exit Function
            End If
            FXresistWall = 0.0#
            Dim SS As Integer
            ' Only the first slice tagged with this wall index is used. Its left base elevation
            ' becomes Ibot.
            For SS = 0 To S.Slices.GetUpperBound(0)
                If S.Slices(SS).WallIndex = Windex Then
                    isw = True
                    Exit For
                End If
            Next SS

            If isw = False Then
                GoTo SkipWallLoad
            End If

            ' The base elevation is also the base of the lever arm below.
            Ibot = S.Slices(SS).Zs1
            ' If Ibot matches no wall node, the jump below returns zeros, since FA and TFws are
            ' still 0.
            iEL_Temp = Find_iAtEL(MyW, Ibot)

            If iEL_Temp < 0 Then GoTo restart1

            ' A DR_SIde value of 1 reads the left ultimate shear table, and any other value reads
            ' the right one.
            If DR_SIde = 1 Then
                TFws = MyW.VultL(iEL_Temp, MyN)
            Else
                TFws = MyW.VultR(iEL_Temp, MyN)
            End If
            Dim isUlt As Boolean

            ' When wall shear is not used, isUlt is set. The final shear then becomes the passive
            ' integral itself, with no capacity cap and no division by MyW.S.
            If SL.UseWallShear = True Then
                FS_Defined = 1.0#
                If SL.UseWallVult Then FS_Defined = FS_WallCapacity_Used(MyW, DS, MyN, tempUserCodeT)
            Else
                FS_Defined = 1.0#
                isUlt = True
            End If

            TFws = TFws * FS_Defined

            isA = False
            '****CURRENT DETERMINATION OF DEVING THE WALL*****************
            TFwp = MyW.EL(0)

            ' TFwp starts at the wall top. It becomes the lowest active support elevation on this
            ' wall, counting supports that end on it when a right wall exists.
            If DS.Supports IsNot Nothing Then
                If DS.UseRightWall = False Then
                    For I = 0 To DS.Supports.GetUpperBound(0)
                        If DS.Supports(I).WallIndex = Windex Then
                            If DS.Supports(I).IsActive(MyN) Then
                                TFwp = Min(DS.Supports(I).Z, TFwp)
                                isA = True
                            End If
                        End If
                    Next I
                Else
                    For I = 0 To DS.Supports.GetUpperBound(0)
                        If DS.Supports(I).WallIndex = Windex Or DS.Supports(I).WallIndexEnd = Windex Then
                            If DS.Supports(I).IsActive(MyN) Then
                                TFwp = Min(DS.Supports(I).Z, TFwp)
                                isA = True
                            End If
                        End If
                    Next I
                End If

            End If
            ' If the surface crosses the wall at or above the lowest active support, the wall
            ' shear capacity is used directly and no passive integration is done.
            If isA Then
                If MyW.EL(iEL_Temp) >= TFwp Then
                    TFwp = TFws
                    GoTo SkipS
                End If
            End If
            TFwp = 0.0#
            Dim CCW(MyW.Nd) As Double, CCWT(MyW.Nd) As Double, iLL As Integer
            'place water to bottom of "wall" where water lenghts do not matter because VH are zeroed
            iLL = MyW.Nd
            ' When springs are calculated for this stage, passive load is placed down to the wall
            ' toe (node Nd). Otherwise it stops at the node found from the transfer length.
            If DS.Stages(0).UseSprings = True And DS.Stages(MyN).SpringIsCalculated = True Then
                iLL = MyW.Nd
                GoTo NOTranfer
            End If

            Ltransfer = WallTranferLength(MyN, DS, Windex, Ibot, MyB, MySoils, tempUserCodeT, UseSlopeCodeB)
            iLL = Find_iAtEL(DS.MyWall(Windex), Ltransfer)

NOTranfer:
            ' The spring case scales the placed load by the mobilized toe FS of the matching
            ' side's stage.
            If DS.Stages(0).UseSprings = True And DS.Stages(MyN).SpringIsCalculated = True Then

                FDR = 1.0#
                Select Case Windex
                    Case 0
                        FDR = DS.Stages(MyN).ToeFS_Mob
                    Case 1
                        FDR = DS.StagesR(MyN).ToeFS_Mob
                End Select

                For I = iEL_Temp To iLL

                    Place_TotalWAtIwithFSres(MyN, MyW, I, CCW(I), CCWT(I), MyW.EL(MyW.iExc(MyN)), DR_SIde, WaterFDR, WaterFRES, UseNetWaterForceMethodB, FDR)

                Next I
            Else
                'WAter and ToeFS_mob each sinestep
                For I = iEL_Temp To iLL

                    Place_TotalWAtI(MyN, MyW, I, CCW(I), CCWT(I), MyW.EL(MyW.iExc(MyN)), DR_SIde, WaterFDR, WaterFRES, UseNetWaterForceMethodB)

                Next I


            End If

            ' Trapezoidal integration between nodes uses CCWT at the upper node and CCW at the
            ' lower node. For example, 20 and 30 over a 0.5 drop add 12.5.
            For iB = iEL_Temp To iLL - 1
                TFwp += 0.5 * (CCWT(iB) + CCW(iB + 1)) * (MyW.EL(iB) - MyW.EL(iB + 1))

            Next iB

            TFwp = TFwp
            ' Both directions take the magnitude, so the sign of the placed load does not matter.
            If DR_SIde > 0 Then
                TFwp = Abs(TFwp)
                'Resistance only
            Else
                TFwp = Abs(TFwp)
            End If


            'DETERMINE SAFETY FACTOR FOR DEVING

SkipS:
            ' *************************************
            If isUlt = False Then
                ' The shear is the smaller of capacity and passive resistance, divided by MyW.S.
                TFws = Min(TFws, TFwp)
                TFws = TFws / MyW.S
            Else
                TFws = TFwp
            End If
            ' The moment arm is the vertical distance from SLP.Y down to the slide base on the
            ' wall.
            FA = TFws * (SLP.Y - Ibot)

Restart1:
            M_FX_resist_Wall = FA
            FXresistWall = TFws

            Exit Function
SkipWallLoad:

            M_FX_resist_Wall = 0.0#
            FXresistWall = 0.0#

        End Function

        ''' <summary>
        ''' The returned factor starts at 1. A stage setting overrides it, and then the user code
        ''' overrides that. For unreinforced wall types 0, 2 and 3 under steel code 0, it becomes
        ''' SteelCodes(1).Rv over SteelCodes(0).Rv. The early jumps return the factor as it stands.
        ''' </summary>
        Public Function FS_WallCapacity_Used(ByRef MyW As Wall, ByRef DS As DesignSection, ByRef MyN As Integer, ByRef tempUserCodeT As General_SoilCode) As Double
            Dim uname As String
            Dim D As Double
            Dim CaverWall As Boolean
            Dim ConcWall As Boolean
            Dim FS_CaverConc As Double = 1
            Dim FS_Steel As Double = 1
            Dim ForceCodeFSTo1 As Boolean = False

            Dim Windex As Integer
            FS_CaverConc = 1
            ForceCodeFSTo1 = False
            ' Windex is left at its default of 0 here, so stage 0 settings are read.
            If DS.Stages(Windex).UseWallFS Then
                ForceCodeFSTo1 = True
                FS_CaverConc = DS.Stages(Windex).FS_STR_Wall
            End If

            If tempUserCodeT.S(0).UseWallFS Then
                ForceCodeFSTo1 = True
                FS_CaverConc = tempUserCodeT.S(0).F_Wall

            End If

            ' A reinforced-concrete wall returns early when its concrete code uses CaverConcrete.
            ' Otherwise it goes to the wall-type selection without the steel check.
            If New CaverConcrete().WallUsesRConcrete(MyW, ConcWall, D, DS.ProjectInfo, 0) = True Then
                If ConcreteCodes(DS.ConcCodeIndex).UseCaver = False Then
                    GoTo ConcCont
                Else
                    ForceCodeFSTo1 = True
                    GoTo Restart1

                End If

            End If
            ' A steel wall returns early when its steel code uses SteelWorld.
            If New SteelWorld().WallUsesSteel(MyW, D, uname) = True Then
                If SteelCodes(DS.MySteelCode).UsesSteelWorld Then
                    ForceCodeFSTo1 = True
                    GoTo Restart1

                End If

            End If

ConcCont:
            Select Case MyW.WallType
                Case 0, 2, 3 'STEEL
                    If MyW.UseReinforcement = False Then
                        Select Case DS.MySteelCode
                            Case 0 'CAN
                                FS_CaverConc = SteelCodes(1).Rv / SteelCodes(DS.MySteelCode).Rv
                            Case 1 'AASHTO
                                '  DOESN'T MATTER IF FACE IS BEAM'
                                ForceCodeFSTo1 = True
                            Case 2 'AMERICAN
                                ForceCodeFSTo1 = True
                            Case 3 'ARMY
                            Case 4
                                ForceCodeFSTo1 = True
                            Case 5 'EURO
                        End Select
                    Else
                        If MyW.UsePlainConcrete = False Then
                            ForceCodeFSTo1 = True
                        Else
                            ForceCodeFSTo1 = True
                        End If
                    End If

                Case 1 'STEEL SHEET PILE
                    Select Case DS.MySteelCode
                        Case 0 'CAN
                            FS_Steel = SteelCodes(1).Rv / SteelCodes(DS.MySteelCode).Rv
                        Case 1 'AASHTO
                            ForceCodeFSTo1 = True
                        Case 2 'AMERICAN
                            ForceCodeFSTo1 = True
                        Case 3 'ARMY
                        Case 4
                            ForceCodeFSTo1 = True
                        Case 5 'EURO
                        Case Else
                            ForceCodeFSTo1 = True

                    End Select
                Case 4 'CAST IN PLACE
                    ForceCodeFSTo1 = True
                    CaverWall = True

                Case 5
                    Select Case DS.MySteelCode
                        Case 0 'CAN
                            FS_Steel = SteelCodes(1).Rv / SteelCodes(DS.MySteelCode).Rv
                        Case 1 'AASHTO
                            ForceCodeFSTo1 = True
                        Case 2 'AMERICAN
                            ForceCodeFSTo1 = True
                        Case 3 'ARMY
                        Case 4
                            ForceCodeFSTo1 = True
                        Case 5 'EURO
                        Case Else
                            ForceCodeFSTo1 = True

                    End Select

                Case 7
                    ForceCodeFSTo1 = True

            End Select

Restart1:

            FS_WallCapacity_Used = FS_CaverConc
        End Function

        ''' <summary>
        ''' Returns 0 when there are no facings. Each facing's Bishop shear moment for this surface
        ''' is added. An exception stops the loop but keeps the partial sum.
        ''' </summary>
        Public Function Mresist_SoilNailFacigns(ByRef DS As DesignSection, ByRef MyN As Integer, ByRef SLP As SlopePoint, ByRef tempUserCode As General_SoilCode) As Double
            Dim m_Ms As Double

            Dim I As Integer
            If DS.SoilNailFacings Is Nothing Then Exit Function
            Try
                For I = 0 To DS.SoilNailFacings.GetUpperBound(0)
                    m_Ms += DS.SoilNailFacings(I).Mbishop_ResShear(Me, MyN, SLP)
                Next I
            Catch ex As Exception

            End Try
            ' The sum is divided by the code resistance factor F_RES, taken from entry 0 of
            ' tempUserCode.S.
            m_Ms /= tempUserCode.S(0).F_RES

            Return m_Ms

        End Function

    End Class
End Module
