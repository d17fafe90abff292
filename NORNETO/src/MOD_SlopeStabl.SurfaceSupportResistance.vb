' Works out how much resisting moment a support gives a trial slip surface, and adds vertical
' loads to that surface's slices. Mresist_Support chooses the support force from the support type
' and the search setting. For tiebacks it first calls EFF_Tieback, which finds where the anchor
' line crosses the surface and caps the geotechnical capacity. It then either turns the force's
' normal component into a frictional moment about the slope point, or writes shear and force
' components straight into the slice arrays of S. Qy_Slice adds line and strip loads to S.Qy and
' passes other load kinds to their own routines when SLR.L3D_Type is above zero. S is changed in
' place throughout.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Module MOD_SlopeStabl

    'compute the moment resistance due to support reactions that are loads
    Public Function Mresist_Support(ByRef SP As Support, ByRef S As SlopeSurface, ByRef xT() As Double, ByRef yT() As Double, ByRef SL As SlopeSearch, ByRef MyN As Integer,
                                    ByRef ST As Stage, ByRef MyW As Wall, ByRef GWT As GroundWater, ByRef MyB As Boring, ByRef SLP As SlopePoint, ByRef DR_Side As Integer, ByRef R As Double, ByRef MyU As Integer,
                                    ByRef MySoils() As Soil, ByRef tempUserCode As General_SoilCode, ByRef DS As DesignSection, ByRef UseCustomLineMode As Boolean, ByRef UseSlopeCodeB As Boolean) As Double
        Dim temp As Double, R1 As Double, R2 As Double, Rgeo1ALL As Double, Rgeo1ULT As Double, R3 As Double, YD1 As Double, k As Double, iSlice As Integer, M1 As Double, j As Integer, ll As Integer, x As Double, nn As Integer
        Dim kk As Double, MeFtb As Double, S1 As Double, S2 As Double, XL2 As Double, YT2 As Double, CosL_S2 As Double, RHSC_S1 As Double, SINL_S2 As Double, part2 As Double, part3 As Double, part4 As Double, part5 As Double
        Dim part6 As Double, part7 As Double, part8 As Double, P10 As Double, Qy1 As Double, YD2 As Double, a(10) As Double, b(10) As Double, xt1 As Double, yt1 As Double, xT2a As Double, YT2a As Double, XB As Double, YB As Double
        Dim kending As Integer, Yint As Double, Xint As Double, iSliceInt As Integer, x_YB As Boolean
        Dim RgeoALL As Double, RgeoULT As Double
        Dim sumS() As Double
        Dim MeftbS As Double
        Dim InterVertFaceB As Boolean
        Dim S_FacePSI As Double
        Dim R_1 As Double

        InterVertFaceB = False

        ' The result stays zero unless the lever-arm block at the end runs, so every early exit
        ' returns 0.
        Mresist_Support = 0

        ' A support that is not active in stage MyN gives no resistance.
        If SP.IsActive(MyN) = False Then
            Exit Function
        End If


        ' SUP_Type 3 returns zero; values 0, 1 and 2 pick Fx, PallSTR or PultSTR as the support
        ' force further down.
        If SL.SUP_Type = 3 Then
            Exit Function
        End If

        YD1 = 0

        M1 = 0

        S_FacePSI = 0
        R1 = 0
        MeFtb = 0

        Dim S_LastSlice As Double = 0

        ' xL and xr are the first and last x of the trial surface, used to test whether a type 1
        ' to 3 support lies within it.
        R_1 = S.xs.GetUpperBound(0)
        Dim xL As Double = S.xs(0)
        Dim xr As Double = S.xs(R_1)

        Dim MeSupport As Double = 0
        Dim MeSupport_positive_only As Double = 0

        Dim SupportYint As Double = 0
        Dim SupportXint As Double = 0
        Dim MeSupport_2 As Double = 0.0
        Dim intesectB As Boolean = False
        Dim SKip_IBS As Boolean = False 'Skip Include Base Shear

        Select Case SP.Type
            Case 0 'TIEBACKS
                ' EFF_Tieback also sets the capped capacities Rgeo1ALL and Rgeo1ULT, the crossing
                ' point SupportXint/SupportYint, the crossed slice iSliceInt and whether the
                ' crossing is on a vertical end face.
                R1 = EFF_Tieback(MyN, SP, S, xT, yT, ST, MyW, GWT, MyB, Tiebacks, Rgeo1ALL, Rgeo1ULT, DR_Side, MyU, MySoils, tempUserCode, DS, SupportXint, SupportYint, iSliceInt, InterVertFaceB, UseCustomLineMode, UseSlopeCodeB)
                S_FacePSI = 1.0

                YD1 = 0.0

                If R1 > 0 Then

                    R1 = R1

                End If

                Select Case SL.SUP_Type
                    Case 0
                        ' The force per unit width is the smaller of the chosen structural force
                        ' and the geotechnical capacity, divided by spacing SP.S; e.g. Fx 120,
                        ' Rgeo1ALL 90, S 2 gives MeFtb 45.
                        MeFtb = Math.Min(Math.Abs(SP.Fx(MyN)), Rgeo1ALL) / SP.S
                    Case 1
                        MeFtb = Math.Min(SP.PallSTR(MyN), Rgeo1ALL) / SP.S
                    Case 2
                        MeFtb = Math.Min(SP.PultSTR(MyN), Rgeo1ULT) / SP.S
                End Select

                ' MeFtb is zero when EFF_Tieback found no crossing or found the whole anchor on or
                ' above the surface, because it then sets both capacities to 0.
                If MeFtb > 0 Then
                    If InterVertFaceB = False Then
                        ' The base angle of the crossed slice is turned by pi so the slice
                        ' direction passed on matches the sign used in Moment_ForceShearAtSlice.
                        YD1 = Math.PI - S.an(iSliceInt)
                        If SL.Option_IncreaseBaseShearDueToTiebacks = False Then
                            M1 = Moment_ForceShearAtSlice(MeFtb, SP.Angle * Math.PI / 180.0, SupportXint, SupportYint, SLP.X, SLP.Y, YD1, S.fra(iSliceInt) * Math.PI / 180.0)
                        Else
                            ' With base-shear increase on, the tieback is not turned into a moment
                            ' here. Its friction shear goes into TrSupU, and its components go
                            ' into PxSUP/PySUP of the crossed slice. SKip_IBS then stops the
                            ' lever-arm moment below from being added, so the function returns 0
                            ' for this case.
                            S.TrSupU(iSliceInt) += ForceShearAtSlice_DueToF(MeFtb, SP.Angle * Math.PI / 180.0, SupportXint, SupportYint, SLP.X, SLP.Y, YD1, S.fra(iSliceInt) * Math.PI / 180.0)
                            S.PxSUP(iSliceInt) += MeFtb * Math.Cos(SP.Angle * Math.PI / 180.0) 'accounts for horizontal component of force at a vertical slice boundary
                            S.PySUP(iSliceInt) += MeFtb * Math.Sin(SP.Angle * Math.PI / 180.0) 'accounts for verticle component of force at a vertical slice boundary
                            SKip_IBS = True

                            ' Also adds the vertical component at the slice under the tieback
                            ' head, unless that is the crossed slice, which was already loaded on
                            ' the line above.
                            iSlice = PverticalTiebackSupportAtPointOfApplication(MyN, SP, S, iSlice, DS, iSliceInt)
                        End If
                    Else
                        ' A crossing on a vertical end face uses the friction angle of the soil at
                        ' that point. Face angle pi/2 is used at the left face (index 0) and
                        ' 3*pi/2 at the right face. If FR is not positive, M1 stays 0.
                        If iSliceInt = 0 Then
                            Dim MySoil As Soil
                            MySoil = ModMain.SoilAt_XYZ(MyN, SupportXint, SupportYint, ST, MyB, MyW, MySoils, tempUserCode, False, DS, UseCustomLineMode, UseSlopeCodeB, False)

                            If MySoil.FR > 0 Then
                                M1 = Moment_ForceShearAtSlice(MeFtb, SP.Angle * Math.PI / 180.0, SupportXint, SupportYint, SLP.X, SLP.Y, Math.PI / 2, MySoil.FR * Math.PI / 180.0)
                            End If
                        ElseIf iSliceInt > 0 Then
                            Dim MySoil As Soil
                            MySoil = ModMain.SoilAt_XYZ(MyN, SupportXint, SupportYint, ST, MyB, MyW, MySoils, tempUserCode, False, DS, UseCustomLineMode, UseSlopeCodeB, False)
                            If MySoil.FR > 0 Then
                                M1 = Moment_ForceShearAtSlice(MeFtb, SP.Angle * Math.PI / 180.0, SupportXint, SupportYint, SLP.X, SLP.Y, 3 * Math.PI / 2, MySoil.FR * Math.PI / 180.0)
                            End If
                        End If
                    End If

                End If
                ' The frictional moment is taken as a magnitude, so it can only add to the
                ' resistance.
                M1 = Math.Abs(M1)
            Case 1,
                2,
                3
                ' For types 1 to 3, a support whose head is at or right of xL and whose
                ' free-length end lies within xL..xr gives no resistance and jumps to the end with
                ' 0. Otherwise S_FacePSI = -1 reverses the sign of the lever moment.
                If SP.X >= xL And (SP.X - SP.Lfree * Math.Cos(SP.Angle * Math.PI / 180)) <= xr And (SP.X - SP.Lfree * Math.Cos(SP.Angle * Math.PI / 180)) >= xL Then
                    MeSupport = 0
                    R1 = 0
                    GoTo skipRESIST
                Else
                    R1 = 1
                    S_FacePSI = -1
                    Select Case SL.SUP_Type
                        Case 0
                            MeFtb = SP.Fx(MyN) / SP.S

                        Case 1
                            MeFtb = SP.PallSTR(MyN) / SP.S
                        Case 2
                            MeFtb = SP.PultSTR(MyN) / SP.S
                    End Select
                End If
            Case 4,
                5
                ' Types 4 and 5 always use Fx per unit width with a positive sign, whatever
                ' SUP_Type is.
                R1 = 1
                S_FacePSI = 1
                MeFtb = R1 * SP.Fx(MyN) / SP.S

        End Select
        If Not SKip_IBS Then
            ' The lever moment is counted only when the head depth is within R of the slope
            ' point's y. E.g. SLP.Y 10, SP.Z 4, R 8, MeFtb 45, angle 15 degrees, sign +1 gives
            ' 6*45*0.966 = about 260.8, and then M1 is added.
            If Math.Abs(SLP.Y - SP.Z) <= R Then
                R2 = (SLP.Y - SP.Z) * S_FacePSI * MeFtb * Math.Cos(SP.Angle * Math.PI / 180.0)
                Mresist_Support = R2
            End If
            Mresist_Support += M1


        End If

' Type 1 to 3 supports lying within the surface arrive here with a result of 0.
skipRESIST:
skiprest:

    End Function
    ''' <summary>
    ''' Finds the surface segment that holds the tieback head in x and whose top is at or above, and
    ''' base at or below, the head elevation. It adds Fx*sin(angle)/S to that slice's PySUP and
    ''' returns its index, or -1 if none qualifies.
    ''' </summary>
    Public Function PverticalTiebackSupportAtPointOfApplication(ByRef MyN As Integer, ByRef MySP As Support, ByRef S As SlopeSurface, ByRef iSlice As Integer, ByRef DS As DesignSection, ByRef iSliceInt As Integer) As Double
        Dim j As Integer
        Dim IU As Integer
        Dim X As Double
        Dim Y As Double
        Dim Y_ytL As Double
        Dim Y_Surface_B As Boolean

        iSlice = -1

        ' With a right wall in use, a support whose two wall indices are both set and differ is
        ' left out, returning -1 with no change to S.
        If DS.UseRightWall = True Then
            If MySP.WallIndexEnd >= 0 And MySP.WallIndex >= 0 Then
                If MySP.WallIndexEnd <> MySP.WallIndex Then
                    Return (iSlice)
                End If
            End If
        End If

        IU = S.xs.GetUpperBound(0)
        For j = 1 To IU
            If MySP.X >= S.xs(j - 1) And MySP.X <= S.xs(j) Then
                Y_ytL = Find_VALinBetweenX(MySP.X, S.xs(j - 1), S.ytL(j - 1), S.xs(j), S.ytR(j - 1))
                Y = Find_VALinBetweenX(MySP.X, S.xs(j - 1), S.ys(j - 1), S.xs(j), S.ys(j))
                If MySP.WallIndex >= 0 Then
                    ' A support tied to a wall measures the slice top at that wall's Top instead
                    ' of the interpolated ytL/ytR value.
                    Y_ytL = DS.MyWall(MySP.WallIndex).Top
                End If
                If Y_ytL >= MySP.Z And Y <= MySP.Z Then

                    ' The slice the anchor crosses is skipped because Mresist_Support has already
                    ' added the vertical component there.
                    If iSliceInt <> j - 1 Then
                        S.PySUP(j - 1) += MySP.Fx(MyN) * Math.Sin(MySP.Angle * Math.PI / 180.0) / MySP.S
                        iSlice = j - 1
                        Exit For
                    End If
                End If
            End If

            ' The search stops once xs passes the head x, which relies on S.xs increasing.
            If S.xs(j) > MySP.X Then
                Exit For
            End If
        Next j

        Return (iSlice)
    End Function
    ''' <summary>
    ''' Returns a factor from 0 to 1 on the tieback's geotechnical capacity for this surface, and
    ''' sets the capped allowable and ultimate capacities. It also returns the point, slice index
    ''' and vertical-face flag where the anchor line meets the surface.
    ''' </summary>
    Public Function EFF_Tieback(ByRef MyN As Integer, ByRef SP As Support, ByRef S As SlopeSurface, ByRef xT() As Double, ByRef yT() As Double, ByRef ST As Stage, ByRef MyW As Wall, ByRef GWT As GroundWater, ByRef MyB As Boring, ByRef TB() As Tieback, ByRef RgeoALL As Double, ByRef RgeoULT As Double,
                                ByRef DR_Side As Integer, ByRef MyU As Integer, ByRef MySoils() As Soil, ByRef tempUserCode As General_SoilCode, ByRef DS As DesignSection, ByRef Xint As Double, ByRef Yint As Double, ByRef iSliceInt As Integer, ByRef InterVertFaceB As Boolean,
                                ByRef UseCustomLineMode As Boolean, ByRef UseSlopeCodeB As Boolean) As Double
        'COMPUTE the requirec active failure wedge (EFFT) tiebackforce (F1,F2,F3,F4)

        'For side = 1 for Right wall and side = 2 for left wall. 1 is default when no right wall is used.
        Dim Y1 As Double, xb As Double, yb As Double, TEST As String 'Not used just for reporting Capg details
        Dim xt1 As Double, yt1 As Double
        iSliceInt = -1
        InterVertFaceB = False

        Dim THETA As Double, x1 As Double, J As Integer, y_fix As Double, k As Double, TBb As Double, x_fix As Double
        Dim x_free As Double, y_free As Double, L3 As Double

        THETA = SP.Angle * Math.PI / 180.0
        Dim SupportU As Integer
        Dim xSTR As Double
        Dim yslope As Double
        Dim iSlice As Integer
        Dim Y2 As Double
        Dim Y_freeFlag As Boolean = False
        Dim MyS2(0) As Support 'used to compute Ftb for case where the complete support does not intersect the slope surface

        Dim LineSegmentIntersectsB As Boolean = False
        Dim y_free_fail As Boolean = False
        ' The free-length end and fixed end lie back from the head along the anchor angle. E.g.
        ' head (0,10), Lfree 5, Lfix 4, 30 degrees gives free end (-4.33, 7.5) and fixed end
        ' (-7.79, 5.5).
        x_free = SP.X - SP.Lfree * Math.Cos(THETA)
        y_free = SP.Z - SP.Lfree * Math.Sin(THETA)
        x_fix = SP.X - (SP.Lfree + SP.Lfix) * Math.Cos(THETA)
        y_fix = SP.Z - (SP.Lfree + SP.Lfix) * Math.Sin(THETA)

        Dim Y_free_B As Boolean
        Dim y_fix_B As Boolean
        Dim yfree As Double
        Dim yfix As Double
        Dim free_not_OK_B As Boolean = False

        ' Each Y_SpecificSurface call reports whether the surface gives a y at that x, and returns
        ' the y in yfree or yfix.
        Y_free_B = Y_SpecificSurface(S.xs, S.ys, x_free, yfree)
        y_fix_B = Y_SpecificSurface(S.xs, S.ys, x_fix, yfix)

        ' If the free end has no surface y, the full capacities and a factor of 1 are kept. The
        ' crossing search then uses the segment from the head to the fixed end.
        If Y_free_B = False Then
            EFF_Tieback = 1.0
            RgeoALL = SP.PallGEO(MyN)
            RgeoULT = SP.PultGEO(MyN)
            free_not_OK_B = True

            x_free = SP.X
            y_free = SP.Z

        Else

            If Y_free_B = True And y_fix_B = True Then
                ' With both ends on or above the surface, the factor and both capacities are zero
                ' and no crossing is searched.
                If y_free >= yfree And y_fix >= yfix Then
                    EFF_Tieback = 0
                    RgeoALL = 0
                    RgeoULT = 0
                    GoTo RET
                End If
            End If

            If Y_free_B = True And y_fix_B = False Then
                ' A free end at or below the surface, with the fixed end beyond the surface's x
                ' range, keeps full capacity. It moves straight to the crossing search.
                If y_free <= yfree Then
                    EFF_Tieback = 1.0
                    RgeoALL = SP.PallGEO(MyN)
                    RgeoULT = SP.PultGEO(MyN)
                    free_not_OK_B = True
                    free_not_OK_B = True 'needed to make the EFF_tb = 1.0
                    x_free = SP.X
                    y_free = SP.Z

                    GoTo get_here
                End If

            End If

            If Y_free_B = True And y_fix_B = True Then
                ' Both ends at or below the surface also keep full capacity. The free_not_OK_B
                ' flag makes the code return after the crossing search, without recomputing
                ' capacity.
                If y_free <= yfree And y_fix <= yfix Then
                    EFF_Tieback = 1.0
                    RgeoALL = SP.PallGEO(MyN)
                    RgeoULT = SP.PultGEO(MyN)
                    free_not_OK_B = True
                    free_not_OK_B = True   'needed to make the EFF_tb = 1.0
                    x_free = SP.X
                    y_free = SP.Z
                Else

                End If
            Else

            End If
        End If
get_here:
        'Next have to find the free & Fix which are points that the tieback load 
        y_free_fail = False

        SupportU = S.xs.GetUpperBound(0)

        'First check is the top wall face intersects the support
        If yT(0) > S.ys(0) Then
            ' Where the wall top yT(0) is above the surface start, the vertical face at the left
            ' end is tested first. A crossing there gives iSliceInt 0 and sets InterVertFaceB.
            LineSegmentIntersectsB = LineSegmentsIntesect(S.xs(0), S.ys(0), S.xs(0), yT(0), x_free, y_free, x_fix, y_fix, xt1, yt1) ' S.xs(0),S.ys(0) = begin & Xending AND Yending.
            If LineSegmentIntersectsB Then
                Xint = xt1
                Yint = yt1
                iSliceInt = 0
                InterVertFaceB = True
                GoTo SKIPA
            End If
        End If

        If yT(SupportU) > S.ys(SupportU) Then
            ' The same test is made on the right-end vertical face, giving iSliceInt = SupportU.
            LineSegmentIntersectsB = LineSegmentsIntesect(S.xs(SupportU), S.ys(SupportU), S.xs(SupportU), yT(SupportU), x_free, y_free, x_fix, y_fix, xt1, yt1)
            If LineSegmentIntersectsB Then
                Xint = xt1
                Yint = yt1

                iSliceInt = SupportU
                InterVertFaceB = True
                GoTo SKIPA
            End If

        End If


        ' Otherwise the first base segment crossed, scanning left to right, sets iSliceInt to J.
        ' End faces take priority over base segments.
        For J = 0 To SupportU - 1
            LineSegmentIntersectsB = LineSegmentsIntesect(S.xs(J), S.ys(J), S.xs(J + 1), S.ys(J + 1), x_free, y_free, x_fix, y_fix, xt1, yt1)
            If LineSegmentIntersectsB Then
                Xint = xt1
                Yint = yt1
                iSliceInt = J
                GoTo SKIPA
            End If
        Next

SKIPA:
        ' No crossing means the anchor does not cut this surface, so the factor and capacities are
        ' zero.
        If LineSegmentIntersectsB = False Then
            EFF_Tieback = 0.0
            RgeoALL = 0
            RgeoULT = 0
            GoTo RET
        End If

        ' Full-capacity cases return here with a factor of 1 and the crossing outputs already set.
        If free_not_OK_B = True Then
            GoTo RET
        End If


        ReDim MyS2(0)
        'Outputs
        Dim FreeLength As Double
        Dim FixLength As Double
        Dim ActiveM1() As Double
        Dim CalcNumber As Integer

        FreeLength = SP.Lfree
        FixLength = SP.Lfix
        REDIM_Support_Results(MyN, MyS2)

        MyS2(0) = SP

        ' The support copy is given a free length from the head to the crossing, and a fixed
        ' length from the crossing to the fixed end. Tieback_CAPG thus sees the anchor as split at
        ' the surface.
        MyS2(0).Lfree = Math.Sqrt((SP.X - xt1) ^ 2 + (SP.Z - yt1) ^ 2)
        MyS2(0).Lfix = Math.Sqrt((xt1 - x_fix) ^ 2 + (yt1 - y_fix) ^ 2)
        CalcNumber = 10 'Used for Capg calculation Number

        'Get the two tieback failure loads, one FS = 1 and the second FS lfic = TB(SP.Index).FSgeo

        'capg induced fall and fult is stored in ModMain.Tiebacks(SP.Index).Fall   [ModMain.Tiebacks(SP.Index).Fult
        RgeoULT = Tieback_CAPG(MyN, MyS2(0), ST, GWT, MyW, MyB, CalcNumber, MyU, MySoils, tempUserCode, DS, DS.UseSoilBonds, TB(SP.Index), UseCustomLineMode, UseSlopeCodeB, TEST)

        ' The recomputed ultimate capacity is capped at the support's own PultGEO. The allowable
        ' value is that capacity divided by the tieback's FSgeo. E.g. 300 with PultGEO 400 and
        ' FSgeo 2 gives 150 and a factor of 0.75.
        If RgeoULT > SP.PultGEO(MyN) Then
            RgeoULT = SP.PultGEO(MyN) 'condisitona EFFT factor to resist the footing adjacnt to wall

        End If

        RgeoALL = RgeoULT / Tiebacks(SP.Index).FSgeo

        Try
            EFF_Tieback = RgeoULT / SP.PultGEO(MyN)

        Catch ex As Exception
            EFF_Tieback = 0
        End Try

        ' Min keeps the factor at or below 1.
        EFF_Tieback = Math.Min(EFF_Tieback, 1.0)
RET:
    End Function
    ''' <summary>
    ''' Fn is the anchor force's angle from the face normal. Its normal component times tan(FR) is
    ''' the friction shear, which acts along angleSlice. The moment of that shear about (Xc,Yc) is
    ''' returned. E.g. angleSlice pi/2, THETA 0, F 45, FR 30 degrees gives a shear of 25.98.
    ''' </summary>
    Public Function Moment_ForceShearAtSlice(ByRef F As Double, ByRef THETA As Double, ByRef X As Double, ByRef Y As Double, ByRef Xc As Double, ByRef Yc As Double, ByRef angleSlice As Double, ByRef FR As Double)
        Dim Fshear As Double
        Dim Fnormal As Double
        Dim Fn As Double
        Moment_ForceShearAtSlice = 0.0
        Try

            Fn = angleSlice - Math.PI / 2 - THETA
            Fnormal = F * Math.Cos(Fn)


            Fshear = Fnormal * Math.Tan(FR)
            Moment_ForceShearAtSlice = Moment_ForceAboutPoint(Fshear, angleSlice, X, Y, Xc, Yc)
        Catch ex As Exception

            Moment_ForceShearAtSlice = 0.0
        End Try

    End Function
    ''' <summary>
    ''' Uses the same normal and friction steps as Moment_ForceShearAtSlice, but returns the shear
    ''' force itself for adding to slice arrays.
    ''' </summary>
    Public Function ForceShearAtSlice_DueToF(ByRef F As Double, ByRef THETA As Double, ByRef X As Double, ByRef Y As Double, ByRef Xc As Double, ByRef Yc As Double, ByRef angleSlice As Double, ByRef FR As Double)
        Dim Fshear As Double
        Dim Fnormal As Double
        Dim Fn As Double
        ForceShearAtSlice_DueToF = 0.0
        Try

            Fn = angleSlice - Math.PI / 2 - THETA
            Fnormal = F * Math.Cos(Fn)


            Fshear = Fnormal * Math.Tan(FR)
            ForceShearAtSlice_DueToF = Fshear
        Catch ex As Exception

            ForceShearAtSlice_DueToF = 0.0
        End Try

    End Function

    ''' <summary>
    ''' Splits F into components along Fangle and uses lever arms from the force point to the
    ''' centre. E.g. F 10, angle 0, force at (2,3), centre (5,8) gives 0*3 + 10*5 = 50.
    ''' </summary>
    Public Function Moment_ForceAboutPoint(ByRef F As Double, ByRef Fangle As Double, ByRef Xf As Double, ByRef Yf As Double, ByRef Xc As Double, ByRef Yc As Double) As Double
        Try
            Dim FX As Double
            Dim FY As Double
            Dim X As Double
            Dim Y As Double
            FX = F * Math.Cos(Fangle)
            FY = F * Math.Sin(Fangle)
            X = Xc - Xf
            Y = Yc - Yf

            Moment_ForceAboutPoint = FY * X + FX * Y
        Catch ex As Exception

        End Try

    End Function

    ''' <summary>
    ''' Load factors come from the first code entry: F_LP for permanent loads and F_LV otherwise.
    ''' Vehicles always use F_LV. Footing, building, point, vehicle and area loads are applied only
    ''' when L3D_Type is above zero. Each group has its own Try, so an error stops only the rest of
    ''' that group.
    ''' </summary>
    Public Sub Qy_Slice(ByVal MyN As Integer, ByVal y1 As Double, ByVal y2 As Double, ByRef S As SlopeSurface, ByRef ST As Stage, ByRef MyW As Wall, ByRef SLR As SlopeSearch, ByRef DS As DesignSection, ByRef TempUserCode As General_SoilCode)
        Dim J As Integer
        Dim IU As Integer
        Dim AL_LV As Double
        Dim AL_LP As Double
        Dim zero As Double
        Dim I As Integer
        Dim ALoad As Double

        AL_LV = TempUserCode.S(0).F_LV
        AL_LP = TempUserCode.S(0).F_LP

        Qy_LineLoads(MyN, S, ST, MyW, DS, TempUserCode)
        Qy_StripLoads(MyN, S, ST, MyW, DS, TempUserCode)
        If SLR.L3D_Type > 0 Then Qy_footings(MyN, S, DS, Footings, y1, y2, True, AL_LP)

        '    '*************************************************************************************************************************************
        If SLR.L3D_Type > 0 Then

            Try
                IU = Buildings.GetUpperBound(0)

                For J = 0 To IU
                    If Buildings(J).IsActive(MyN) Then Qy_Buildingfootings(MyN, S, DS, Buildings(J).Foot, y1, y2, True, AL_LP)
                Next J
            Catch ex As Exception
            End Try

            '       '*************************************************************************************************************************************
            'Loop through Point Surcharges
            '    '*************************************************************************************************************************************
            Try
                IU = PointLoads.GetUpperBound(0)
                For J = 0 To IU
                    ALoad = AL_LV
                    If PointLoads(J).IsPerm Then ALoad = AL_LP

                    Qy_PointLoad(MyN, PointLoads(J), ST, S, MyW, ALoad, y1, y2)
                Next J
            Catch f As Exception
            End Try
            '*************************************************************************************************************************************
            'Loop through Vehicle surcharge and Qy_Vehicle
            '    '*************************************************************************************************************************************
            Try
                IU = Vehicles.GetUpperBound(0)
                For J = 0 To IU
                    ALoad = AL_LV
                    Qy_Vehicle(MyN, Vehicles(J), ST, S, MyW, ALoad, y1, y2)
                Next J
            Catch f As Exception
            End Try
            '    '*************************************************************************************************************************************
            'Loop through Qy_Uniform Area Surcharges (i.e. building and uniform surcharges)
            '    '*************************************************************************************************************************************
            Try
                IU = UniformAreaSurcharges.GetUpperBound(0)
                For J = 0 To IU
                    ALoad = AL_LV
                    If UniformAreaSurcharges(J).IsPerm Then ALoad = AL_LP

                    Qy_UniformAreaSurcharge(MyN, UniformAreaSurcharges(J), ST, S, MyW, ALoad, y1, y2)
                Next J
            Catch f As Exception
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Every active line load is applied with the F_LV factor, whatever its kind.
    ''' </summary>
    Public Sub Qy_LineLoads(ByRef MyN As Integer, ByRef S As SlopeSurface, ByRef ST As Stage, ByRef MYW As Wall, ByRef DS As DesignSection, ByRef tempUserCode As General_SoilCode)
        Dim J As Integer, iULL As Integer, I As Integer, IUS As Integer
        Dim Align As Double
        Dim intesectB As Boolean
        Dim XInt As Double
        Dim YInt As Double
        Try
            iULL = DS.LineLoads.GetUpperBound(0)
            Align = tempUserCode.S(0).F_LV
            For J = 0 To iULL
                If DS.LineLoads(J).IsActive(MyN) Then Qy_LineLoad(MyN, DS.LineLoads(J), ST, S, MYW, Align)
            Next J
        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Adds a line load's factored Pz to the Qy of one slice, found by xs(i-1) &lt;= X &lt; xs(i).
    ''' A load at exactly the last xs is not assigned.
    ''' </summary>
    Public Sub Qy_LineLoad(ByRef MyN As Integer, ByRef L As LineLoad, ByRef ST As Stage, ByRef S As SlopeSurface, ByRef MYW As Wall, ByRef LF As Double)
        Dim [iS] As Integer
        Dim IU As Integer
        Dim TempSoil As Soil
        iU = S.xs.GetUpperBound(0)
        Dim XS As Double
        Dim YS As Double
        Dim X1 As Double
        Dim Y1 As Double
        Dim YI As Double
        Dim ys_s As Double

        'need to first find out if the load is placed on the surface or in the slope
        If L.IsSurface = True Then
            'The load is assumed to be within the weight of the slice from Xl to Xr
            XS = S.xs(0)
            YS = S.ys(0)
            For [iS] = 1 To iU
                X1 = S.xs([iS])
                Y1 = S.ys([iS])
                If L.X >= XS And L.X < X1 Then
                    ' A surface load is put on the first slice whose x range holds it, with no
                    ' elevation check.
                    S.Qy([iS] - 1) += L.Pz(MyN) * LF
                    Exit Sub
                End If
                XS = X1
                YS = Y1
            Next [iS]

        End If

        If L.IsSurface = False Then
            'The load could be within the area bounded from Xl to Xr
            XS = S.xs(0)
            YS = S.ys(0)
            For [iS] = 1 To iU
                X1 = S.xs([iS])
                Y1 = S.ys([iS])
                If L.X >= XS And L.X < X1 Then
                    Ys_s = Y_Surface(MyN, L.X, ST, MYW)
                    ' For a buried load, the slice base is interpolated at L.X; e.g. segment (0,2)
                    ' to (4,6) at X 1 gives 3. The load counts only if its Z lies between that
                    ' base and the ground surface.
                    YI = (Y1 - YS) / (X1 - XS) * (L.X - XS) + YS
                    If Ys_s >= L.Z(MyN) And L.Z(MyN) >= YI Then
                        S.Qy([iS] - 1) += L.Pz(MyN) * LF
                        Exit For
                    End If
                End If
                XS = X1
                YS = Y1
            Next [iS]

        End If
    End Sub

    ''' <summary>
    ''' For each active strip surcharge, Qy_StripLoad works out the share falling on every slice
    ''' from its base ends and tops. The share is added to that slice's Qy with the F_LV factor.
    ''' </summary>
    Public Sub Qy_StripLoads(ByRef MyN As Integer, ByRef S As SlopeSurface, ByRef ST As Stage, ByRef MyW As Wall, ByRef DS As DesignSection, ByRef TempUserCode As General_SoilCode)
        Dim I As Integer
        Dim K As Integer
        Dim J As Integer
        Dim IUp As Integer
        Dim IUs As Integer
        Dim L_Qy As Double
        Dim ALoad As Double
        Try
            IUp = DS.Surcharges.GetUpperBound(0)
            ALoad = TempUserCode.S(0).F_LV
            IUs = S.xs.GetUpperBound(0)

            For K = 0 To IUp
                If DS.Surcharges(K).IsActive(MyN) Then
                    For J = 0 To IUs - 1
                        L_Qy = Qy_StripLoad(MyN, DS.Surcharges(K), S.xs(J), S.ys(J), S.xs(J + 1), S.ys(J + 1), S.ytL(J), S.ytR(J), ST, MyW, , , ALoad)
                        S.Qy(J) += L_Qy
                    Next J
                End If
            Next K
        Catch ex As Exception
        End Try
    End Sub

End Module
