' Builds plain-text blocks that describe 3D struts and slabs for one stage, MyN, by turning wall
' perimeters, wale segments and slab or surface perimeters into node coordinates. For each strut
' end that sits on a perimeter-only wall, the strut code converts that wall's perimeter (or the
' wale's two-node line) into a point path and asks Find_PathIntervalPoints for placement points.
' It then emits one strut per point through GEN3D_Strut, or one strut line through
' GEN3D_StrutLine. The slab code first checks whether the slab is active in the stage and gathers
' its perimeter and interior nodes with their Z overrides. GEN3D_Slab then writes those nodes as
' "Slab/ID/Node/Depth/End" lines. Lengths are divided by 12, or by GeneralInfo.ConvLD when MyU is
' 2 or more, and MyID is passed by reference so the caller keeps the advanced ID.
Partial Module MOD_Draw2DPlan


    ''' <summary>
    ''' Generates the 3D struts from the wall perimeters and the wales
    ''' </summary>
    ''' <param name="MyN">3D Stage</param>
    ''' <param name="MyID">The actual ID of the current part (passed by reference to automatically increment outside the function)</param>
    ''' <param name="STR3D">The 3D Strut</param>
    ''' <param name="NN">The 3D Node</param>
    Public Function GEN3D_3DStrutFromPerimeter(ByRef MyN As Integer, ByRef MyID As Integer, ByRef STR3D As Strut3D, ByRef NN() As NODE, _
                                  ByRef BETA As Double, ByRef C_Off As Double, ByRef AutoC_off As Boolean, ByRef WLS() As WaleSegment, _
                                  ByRef WP() As WallPerimeter, ByRef PER() As Perimeter3D, ByRef NV() As NODE_VAR, ByRef MyU As Integer, ByRef WasUsedB As Boolean) As String
        ' Collects the text of every strut this call produces. It is returned only when AvailStr3D
        ' is set; otherwise the function ends without a Return and yields Nothing.
        Dim THE_PART As String = ""

        Dim alphaA As Double
        Dim betaA As Double
        Dim AN As MOD_SteelBeams.SteelBeam
        Dim ANB As Double, ANC As Double
        Dim Str1Angle As Double

        WasUsedB = False

        ' WORKPLANE1 is refilled for each strut at its wall-side node, with a horizontal normal
        ' along the strut direction. WORKPLANE2 is passed on with only its name set.
        Dim WORKPLANE1 As New Plane, WORKPLANE2 As New Plane
        WORKPLANE1.Name = "Cut Plane 1"
        WORKPLANE2.Name = "Cut Plane 2"

        Dim BEAMORSTRUT As Boolean
        Dim NOCUTS As Boolean
        Dim SP_Index As Integer

        Dim BEL1J As Double, BEL2J As Double
        Dim N2B_COORDSX As Double, N2B_COORDSY As Double
        Dim N0 As NODE, N1 As NODE

        Dim AVAIL_Str1 As Boolean
        Dim AVAIL_Str2 As Boolean

        Dim I As Integer
        Dim AvailStr3D As Boolean = False
        Dim I1C As Integer
        Dim J2C As Integer
        Dim C1n As Integer
        Dim C2n As Integer

        Dim TMPX1 As Double, TMPY1 As Double, TMPZ1 As Double
        Dim TMPX2 As Double, TMPY2 As Double, TMPZ2 As Double

        Dim K1N As Integer

        Dim PER_Index_STR1 As Integer

        Dim WaleLengthSTR1 As Double
        Dim WaleLengthSTR2 As Double

        ' Divisor for wale widths. For example, a plan width of 24 with MyU below 2 becomes 24 /
        ' 12 = 2.0.
        Dim DSIZE As Double = 12.0#


        If MyU >= 2 Then
            DSIZE = GeneralInfo.ConvLD
        End If


        Dim USERZOFF As Double

        Try

            SP_Index = STR3D.SP_Index

            ' N0 and N1 start as the strut's own end nodes. Each branch overwrites the coordinates
            ' of the end placed on a perimeter or wale, and a fixed far end keeps its node.
            N0 = NN(STR3D.N1)
            N1 = NN(STR3D.N2)

            Dim _Wall_Index_STR1 As Integer = -1
            Dim _Wall_Index_STR2 As Integer = -1

            Dim _PER_Index_Str1 As Integer = -1
            Dim _PER_Index_Str2 As Integer = -1

            Dim Wale_Index_STR1_B As Integer = -1
            Dim Wale_Index_STR2_B As Integer = -1

            Dim WaleLengthSTR1A As Double = 0
            Dim WaleLengthSTR2A As Double = 0

            ' STR3D.S is passed with each offset value into Find_PathIntervalPoints as its second
            ' interval argument.
            USERZOFF = STR3D.S

            ' End 1 counts as "on a perimeter" only when the strut uses wale 1, the wale is tied
            ' to a wall segment, and that wall is perimeter-only. The wall index then also selects
            ' the Perimeter3D through PER_Index, and -1 keeps the end unresolved.
            If STR3D.UseWaleN1 = True And WLS(STR3D.WL1_Index).UseWallSegment = True Then
                Wale_Index_STR1_B = WLS(STR3D.WL1_Index).WP_Index
                If WP(Wale_Index_STR1_B).UsePerimeterOnly = True Then

                    _Wall_Index_STR1 = Wale_Index_STR1_B
                    _PER_Index_Str1 = WP(_Wall_Index_STR1).PER_Index
                End If
            End If

            ' End 2 is resolved the same way, except that rakers never resolve it. A raker can
            ' therefore only reach the end-1 branch below.
            If STR3D.UseWaleN2 = True And WLS(STR3D.WL2_Index).UseWallSegment = True And STR3D.IsRaker = False Then
                Wale_Index_STR2_B = WLS(STR3D.WL2_Index).WP_Index
                If WP(Wale_Index_STR2_B).UsePerimeterOnly = True Then
                    _Wall_Index_STR2 = Wale_Index_STR2_B
                    _PER_Index_Str2 = WP(_Wall_Index_STR2).PER_Index
                End If
            End If

            ' Any exception in the width lookup leaves the width at 0. A width of 0 later skips
            ' the path offset.
            If STR3D.UseWaleN1 = True Then
                Try
                    WaleLengthSTR1A = WaleSegment_PlanWidth(WLS(STR3D.WL1_Index), WaleSections, DesignSections, WP)
                    WaleLengthSTR1A /= DSIZE
                Catch ex As Exception
                    WaleLengthSTR1A = 0
                End Try
            End If

            If STR3D.UseWaleN2 = True Then
                Try
                    WaleLengthSTR2A = WaleSegment_PlanWidth(WLS(STR3D.WL2_Index), WaleSections, DesignSections, WP)
                    WaleLengthSTR2A /= DSIZE
                Catch ex As Exception
                    WaleLengthSTR2A = 0
                End Try
            End If


            ' End 1 lies on a wall perimeter and end 2 does not.
            If _Wall_Index_STR1 >= 0 And _Wall_Index_STR2 < 0 Then
                Dim XX() As Double, YY() As Double, ZZ() As Double


                ' Converts the perimeter into coordinate arrays for stage MyN.
                PassPerimeter3D_ToPoints(MyN, PER(_PER_Index_Str1), NN, NV, XX, YY, ZZ)

                If WaleLengthSTR1A > 0 Then
                    ' Shifts the perimeter path by minus the wale plan width, honouring whether
                    ' the perimeter is open. With a zero width the path is used as is.
                    Offset_Path(XX, YY, XX, YY, -WaleLengthSTR1A, PER(_PER_Index_Str1).IsOpen)
                End If


                Dim X_str1() As Double, Y_str1() As Double, A_str1() As Double

                ' Produces the placement points and the local path angle at each one. When no
                ' points can be placed, nothing is generated, AvailStr3D stays False and WasUsedB
                ' reports False.
                AVAIL_Str1 = Find_PathIntervalPoints(XX, YY, STR3D.OFFset1, USERZOFF, X_str1, Y_str1, A_str1)

                If AVAIL_Str1 = False Then
                    GoTo SkipSTR3D
                End If


                ' A raker gets its far node by rotating out from each wall point, not from a
                ' stored node.
                If STR3D.IsRaker = True Then
                    AvailStr3D = True

                    Dim RAKED_LFREE As Double

                    ' The free length comes from the design-section support indexed by the wale's
                    ' SP_Index. A failed lookup gives 0, and a custom length always overrides it.
                    Try
                        PER_Index_STR1 = WLS(STR3D.WL1_Index).SP_Index
                        RAKED_LFREE = DesignSections(WP(_Wall_Index_STR1).DS_Index).Supports(PER_Index_STR1).Lfree
                    Catch ex As Exception
                        RAKED_LFREE = 0
                    End Try

                    If STR3D.UseCustomL = True Then
                        RAKED_LFREE = STR3D.Luser
                    End If

                    ' Converts degrees to radians, e.g. AngleZ 45 gives 0.7854. betaA is set only
                    ' here, so the other branches use its default 0 and the strut angle is just
                    ' the path normal.
                    alphaA = (STR3D.AngleZ * Math.PI) / 180

                    betaA = STR3D.AngleXY * Math.PI / 180
                    SP_Index = STR3D.SP_Index

                    If STR3D.IsConcrete = False Then
                        ' Concrete struts skip the steel section lookup.
                        Pass_Strut_To_Beam(Struts(SP_Index), AN)
                    End If


                    BEAMORSTRUT = True

                    For I = 0 To X_str1.GetUpperBound(0)
                        N0.X = X_str1(I) 'NODES 1,1 to Wall
                        N0.Y = Y_str1(I)
                        N0.Z = WLS(STR3D.WL1_Index).Z

                        ' The path angle minus 90 degrees gives the normal to the path, which beta
                        ' then rotates. For example, a path angle of pi/2 with beta 0 gives 0, so
                        ' the strut points along +X.
                        Str1Angle = A_str1(I) - Math.PI / 2 + betaA

                        ' Builds the far node from the wall node using length RAKED_LFREE, plan
                        ' angle Str1Angle and elevation angle alphaA.
                        N1 = Return_NodeFromPolarRotation(N0, RAKED_LFREE, Str1Angle, alphaA, True)

                        WORKPLANE1.x = N0.X : WORKPLANE1.y = N0.Y : WORKPLANE1.z = N0.Z
                        WORKPLANE1.i = Math.Cos(Str1Angle) : WORKPLANE1.j = Math.Sin(Str1Angle) : WORKPLANE1.k = 0

                        ' MyID advances before each strut, so every instance gets a fresh ID and
                        ' the caller sees the last one used.
                        MyID += 1
                        THE_PART &= GEN3D_Strut(MyN, MyID, N0, N1, STR3D, ANB, ANC, BEAMORSTRUT, NOCUTS, MyU, WORKPLANE1, WORKPLANE2)
                    Next

                    GoTo SkipSTR3D

                End If

                'Other normal Struts
                If STR3D.IsRaker = False And STR3D.UseWaleN2 = False Then
                    AvailStr3D = True
                    N1 = NN(STR3D.N2)

                    SP_Index = STR3D.SP_Index
                    If STR3D.IsConcrete = False Then
                        Pass_Strut_To_Beam(Struts(SP_Index), AN)
                    End If

                    BEAMORSTRUT = True


                    For I = 0 To X_str1.GetUpperBound(0)
                        N0.X = X_str1(I) 'NODES 1,1 to Wall
                        N0.Y = Y_str1(I)
                        N0.Z = WLS(STR3D.WL1_Index).Z

                        Str1Angle = A_str1(I) - Math.PI / 2 + betaA

                        WORKPLANE1.x = N0.X : WORKPLANE1.y = N0.Y : WORKPLANE1.z = N0.Z
                        WORKPLANE1.i = Math.Cos(Str1Angle) : WORKPLANE1.j = Math.Sin(Str1Angle) : WORKPLANE1.k = 0

                        MyID += 1
                        THE_PART &= GEN3D_Strut(MyN, MyID, N0, N1, STR3D, ANB, ANC, BEAMORSTRUT, NOCUTS, MyU, WORKPLANE1, WORKPLANE2)
                    Next

                    'No cut Strut
                    GoTo SkipSTR3D
                End If

                If STR3D.IsRaker = False And STR3D.UseWaleN2 = True Then
                    ' AvailStr3D is set before the wale points are checked. The strut is reported
                    ' as used even when no wale points are placed and the text stays empty.
                    AvailStr3D = True
                    'Check for Wale2

                    Dim WXS() As Double, WYS() As Double, AES() As Double
                    ReDim WXS(1)
                    ReDim WYS(1)
                    ReDim AES(1)
                    Dim Wn As Integer
                    Dim WN1 As NODE, WN2 As NODE

                    ' Orients the two-point wale path so that it starts at the wale node the
                    ' strut's end 2 shares. If STR3D.N2 equals the wale's N1, the path runs N1 to
                    ' N2; otherwise it runs N2 to N1.
                    If STR3D.N2 = WLS(STR3D.WL2_Index).N1 Then
                        Wn = WLS(STR3D.WL2_Index).N1
                    Else
                        Wn = WLS(STR3D.WL2_Index).N2
                    End If

                    If Wn = WLS(STR3D.WL2_Index).N1 Then
                        WN1 = NN(WLS(STR3D.WL2_Index).N1)
                        WN2 = NN(WLS(STR3D.WL2_Index).N2)
                    Else
                        WN1 = NN(WLS(STR3D.WL2_Index).N2)
                        WN2 = NN(WLS(STR3D.WL2_Index).N1)
                    End If

                    WXS(0) = WN1.X
                    WYS(0) = WN1.Y
                    AES(0) = WLS(STR3D.WL2_Index).Z
                    WXS(1) = WN2.X
                    WYS(1) = WN2.Y
                    AES(1) = WLS(STR3D.WL2_Index).Z

                    Dim X_WLE1() As Double, Y_WLE1() As Double, AT_WLE1() As Double
                    ' Places points along the wale line using OFFset2, the same way end 1 is
                    ' placed along the perimeter.
                    AVAIL_Str2 = Find_PathIntervalPoints(WXS, WYS, STR3D.OFFset2, USERZOFF, X_WLE1, Y_WLE1, AT_WLE1)

                    If AVAIL_Str2 = True Then
                        SP_Index = STR3D.SP_Index
                        If STR3D.IsConcrete = False Then
                            MOD_Struts.Pass_Strut_To_Beam(Struts(SP_Index), AN)
                        End If


                        BEAMORSTRUT = True

                        Dim WALESDEFINED As Integer
                        ' Pairs wall and wale points only up to the shorter list. For example, 5
                        ' wall points and 3 wale points give I = 0 to 2, so three struts are made.
                        WALESDEFINED = Math.Min(X_WLE1.GetUpperBound(0), X_str1.GetUpperBound(0))

                        For I = 0 To WALESDEFINED
                            N0.X = X_str1(I) 'NODES 1,1 to Wall
                            N0.Y = Y_str1(I)
                            N0.Z = WLS(STR3D.WL1_Index).Z

                            N1.X = X_WLE1(I)
                            N1.Y = Y_WLE1(I)
                            N1.Z = WLS(STR3D.WL2_Index).Z

                            Str1Angle = A_str1(I) - Math.PI / 2 + betaA

                            WORKPLANE1.x = N0.X : WORKPLANE1.y = N0.Y : WORKPLANE1.z = N0.Z
                            WORKPLANE1.i = Math.Cos(Str1Angle) : WORKPLANE1.j = Math.Sin(Str1Angle) : WORKPLANE1.k = 0

                            MyID += 1
                            THE_PART &= GEN3D_Strut(MyN, MyID, N0, N1, STR3D, ANB, ANC, BEAMORSTRUT, NOCUTS, MyU, WORKPLANE1, WORKPLANE2)
                        Next
                    End If

                    'No cut Strut
                    AvailStr3D = True
                    GoTo SkipSTR3D


                End If

                'Other Struts from Perimeter
                AvailStr3D = True

                GoTo SkipSTR3D

            ElseIf _Wall_Index_STR2 >= 0 And _Wall_Index_STR1 < 0 Then
                ' End 2 lies on a wall perimeter and end 1 does not. Unlike the end-1 branch, this
                ' path is not offset by the wale width.
                Dim X_str2() As Double, Y_str2() As Double, A_str2() As Double

                Dim XX() As Double, YY() As Double, ZZ() As Double
                PassPerimeter3D_ToPoints(MyN, PER(_PER_Index_Str2), NN, NV, XX, YY, ZZ)

                AVAIL_Str2 = Find_PathIntervalPoints(XX, YY, STR3D.OFFset2, USERZOFF, X_str2, Y_str2, A_str2)

                If AVAIL_Str2 = False Then
                    GoTo SkipSTR3D
                End If

                ' Rakers never reach this branch, so only the wale-1 check decides here. Without
                ' wale 1, every wall point on end 2 connects to the fixed node NN(STR3D.N1).
                If STR3D.UseWaleN1 = False Then
                    AvailStr3D = True
                    N1 = NN(STR3D.N1)

                    SP_Index = STR3D.SP_Index
                    If STR3D.IsConcrete = False Then
                        Pass_Strut_To_Beam(Struts(SP_Index), AN)
                    End If

                    BEAMORSTRUT = True

                    'N0 is the wall one
                    For I = 0 To X_str2.GetUpperBound(0)
                        N0.X = X_str2(I)
                        N0.Y = Y_str2(I)
                        N0.Z = WLS(STR3D.WL2_Index).Z

                        Str1Angle = A_str2(I) - Math.PI / 2 + betaA

                        WORKPLANE1.x = N0.X : WORKPLANE1.y = N0.Y : WORKPLANE1.z = N0.Z
                        WORKPLANE1.i = Math.Cos(Str1Angle) : WORKPLANE1.j = Math.Sin(Str1Angle) : WORKPLANE1.k = 0

                        MyID += 1
                        THE_PART &= GEN3D_Strut(MyN, MyID, N0, N1, STR3D, ANB, ANC, BEAMORSTRUT, NOCUTS, MyU, WORKPLANE1, WORKPLANE2)
                    Next

                    GoTo SkipSTR3D
                ElseIf STR3D.IsRaker = False And STR3D.UseWaleN1 = True Then
                    AvailStr3D = True
                    'Check for Wale1

                    Dim WXS() As Double, WYS() As Double, AES() As Double
                    ReDim WXS(1)
                    ReDim WYS(1)
                    ReDim AES(1)
                    Dim Wn As Integer
                    Dim WN1 As NODE, WN2 As NODE

                    ' Mirrors the wale-2 orientation: the wale-1 path starts at the wale node
                    ' shared with STR3D.N1.
                    If STR3D.N1 = WLS(STR3D.WL1_Index).N1 Then
                        Wn = WLS(STR3D.WL1_Index).N1
                    Else
                        Wn = WLS(STR3D.WL1_Index).N2
                    End If

                    If Wn = WLS(STR3D.WL1_Index).N1 Then
                        WN1 = NN(WLS(STR3D.WL1_Index).N1)
                        WN2 = NN(WLS(STR3D.WL1_Index).N2)
                    Else
                        WN1 = NN(WLS(STR3D.WL1_Index).N2)
                        WN2 = NN(WLS(STR3D.WL1_Index).N1)
                    End If

                    WXS(0) = WN1.X
                    WYS(0) = WN1.Y
                    AES(0) = WLS(STR3D.WL1_Index).Z
                    WXS(1) = WN2.X
                    WYS(1) = WN2.Y
                    AES(1) = WLS(STR3D.WL1_Index).Z

                    Dim X_WLE1() As Double, Y_WLE1() As Double, AT_WLE1() As Double
                    AVAIL_Str1 = Find_PathIntervalPoints(WXS, WYS, STR3D.OFFset1, USERZOFF, X_WLE1, Y_WLE1, AT_WLE1)

                    If AVAIL_Str1 = True Then
                        SP_Index = STR3D.SP_Index

                        If STR3D.IsConcrete = False Then
                            MOD_Struts.Pass_Strut_To_Beam(Struts(SP_Index), AN)
                        End If

                        BEAMORSTRUT = True

                        Dim WALESDEFINED As Integer
                        ' Pairs point by point up to the shorter of the two lists, as in the
                        ' mirrored case.
                        WALESDEFINED = Math.Min(X_str2.GetUpperBound(0), X_WLE1.GetUpperBound(0))

                        For I = 0 To WALESDEFINED
                            N0.X = X_str2(I)
                            N0.Y = Y_str2(I)
                            ' N0 is the wall point on end 2 at wale 2's elevation, so the cut
                            ' plane and its angle are taken at end 2.
                            N0.Z = WLS(STR3D.WL2_Index).Z

                            N1.X = X_WLE1(I)
                            N1.Y = Y_WLE1(I)
                            N1.Z = WLS(STR3D.WL1_Index).Z


                            Str1Angle = A_str2(I) - Math.PI / 2 + betaA

                            WORKPLANE1.x = N0.X : WORKPLANE1.y = N0.Y : WORKPLANE1.z = N0.Z
                            WORKPLANE1.i = Math.Cos(Str1Angle) : WORKPLANE1.j = Math.Sin(Str1Angle) : WORKPLANE1.k = 0

                            MyID += 1
                            THE_PART &= GEN3D_Strut(MyN, MyID, N0, N1, STR3D, ANB, ANC, BEAMORSTRUT, NOCUTS, MyU, WORKPLANE1, WORKPLANE2)
                        Next
                    End If

                    'No cut Strut
                    AvailStr3D = True
                    GoTo SkipSTR3D

                End If


                'Other Struts from Perimeter
                AvailStr3D = True

                GoTo SkipSTR3D
            ElseIf _Wall_Index_STR1 >= 0 And _Wall_Index_STR2 >= 0 Then
                'Both ends on different wall perimeters

                If _Wall_Index_STR1 <> _Wall_Index_STR2 Then

                    ' Both ends lie on perimeters. When both resolve to the same wall, no branch
                    ' runs, AvailStr3D stays False and nothing is returned.
                    Dim XXS1() As Double, YYS1() As Double, ZZS1() As Double
                    Dim AXXS2() As Double, AYYS2() As Double, AZZS2() As Double
                    PassPerimeter3D_ToPoints(MyN, PER(_PER_Index_Str1), NN, NV, XXS1, YYS1, ZZS1)
                    PassPerimeter3D_ToPoints(MyN, PER(_PER_Index_Str2), NN, NV, AXXS2, AYYS2, AZZS2)

                    'CALCULATE START POINTS....
                    Dim X_str1() As Double, Y_str1() As Double, A_str1() As Double
                    ' Each end gets its own placement points: OFFset1 along perimeter 1 and
                    ' OFFset2 along perimeter 2. Both must succeed before anything is generated.
                    AVAIL_Str1 = Find_PathIntervalPoints(XXS1, YYS1, STR3D.OFFset1, USERZOFF, X_str1, Y_str1, A_str1)
                    Dim X_str2() As Double, Y_str2() As Double, A_str2() As Double
                    AVAIL_Str2 = Find_PathIntervalPoints(AXXS2, AYYS2, STR3D.OFFset2, USERZOFF, X_str2, Y_str2, A_str2)

                    If AVAIL_Str1 = True And AVAIL_Str2 = True Then
                        SP_Index = STR3D.SP_Index

                        If STR3D.IsConcrete = False Then
                            Pass_Strut_To_Beam(Struts(SP_Index), AN)
                        End If

                        ' FX holds the end-1 points at wale 1's Z and FAX holds the end-2 points
                        ' at wale 2's Z. The two arrays can differ in length, and their pairing is
                        ' left to GEN3D_StrutLine.
                        Dim KLL As Integer = X_str1.GetUpperBound(0)
                        Dim FX(KLL) As NODE

                        For K1N = 0 To KLL

                            FX(K1N).X = X_str1(K1N)
                            FX(K1N).Y = Y_str1(K1N)
                            FX(K1N).Z = WLS(STR3D.WL1_Index).Z

                        Next
                        KLL = X_str2.GetUpperBound(0)
                        Dim FAX(KLL) As NODE

                        For K1N = 0 To KLL
                            FAX(K1N).X = X_str2(K1N)
                            FAX(K1N).Y = Y_str2(K1N)
                            FAX(K1N).Z = WLS(STR3D.WL2_Index).Z
                        Next

                        BEAMORSTRUT = True
                        ' Only this branch sets NOCUTS, and WORKPLANE1 is not filled here, so it
                        ' keeps just its name.
                        NOCUTS = True

                        ' MyID is not advanced here before the call. It goes through by reference,
                        ' so any change made inside GEN3D_StrutLine reaches the caller.
                        THE_PART &= GEN3D_StrutLine(MyN, MyID, FX, FAX, STR3D, ANB, ANC, BEAMORSTRUT, NOCUTS, MyU, WORKPLANE1, WORKPLANE2)

                        AvailStr3D = True
                        GoTo SkipSTR3D
                    End If
                End If
            End If
' Every branch jumps here. Exceptions from bad indexes are swallowed, so generation simply stops
' with whatever AvailStr3D held at that moment.
SkipSTR3D:

        Catch ex As Exception

        End Try

        ' Tells the caller whether this strut produced a result, which can be an empty string.
        WasUsedB = AvailStr3D
        If AvailStr3D = True Then
            Return THE_PART
        End If

    End Function

    ''' <summary>
    ''' Returns the slab's text for stage MyN, or Nothing when the slab is inactive or building it
    ''' fails. It collects perimeter nodes, and for surface slabs also interior nodes, then passes
    ''' them to GEN3D_Slab.
    ''' </summary>
    Public Function GEN3D_Slab3D(ByRef MyN As Integer, ByRef MyID As Integer, ByRef NN() As NODE, ByRef NV() As NODE_VAR, _
                                 ByRef S As Slab3D, ByRef DS() As DesignSection, ByRef PER() As Perimeter3D, ByRef SUR() As Surface3D, ByRef MyU As Integer) As String

        Dim THE_SLAB As String = ""

        Try

            Dim I As Integer
            Dim Avail As Boolean
            Dim z_support As Double

            ' When the slab is not user-controlled, its activity follows the linked design-section
            ' support or surface. If neither link applies, Avail stays True.
            If S.UserActive = False Then
                I = S.DS_Index

                Dim I2 As Integer = S.SL_Index
                Avail = True

                If S.RelateToDS = True And I2 >= 0 Then
                    ' The stage index is clamped to the last stored flag. For example, MyN 7 with
                    ' an upper bound of 4 reads stage 4, so later stages repeat the last state.
                    Dim X As Integer = Math.Min(MyN, DS(I).Supports(I2).IsActive.GetUpperBound(0))
                    Avail = DS(I).Supports(I2).IsActive(X)
                    ' z_support is set only in this branch, and only the AutoSupZ override reads
                    ' it.
                    z_support = DS(I).Supports(I2).Z
                ElseIf S.ACT_SUR = True Then
                    Dim X As Integer = Math.Min(MyN, SUR(S.SUR_Index).IsActive.GetUpperBound(0))
                    Avail = SUR(S.SUR_Index).IsActive(X)
                End If

            Else
                Dim X As Integer = Math.Min(MyN, S.IsActive.GetUpperBound(0))
                Avail = S.IsActive(X)

            End If

            If Avail = False Then
                GoTo SkipObject
            End If

            If Avail = True Then
                Dim I2 As Integer
                Dim S1SLAB As String
                Dim SLABASSURFACE As Boolean
                Dim SLABLTH As Double


                Dim NNS() As NODE
                Dim NNS_Fix() As NODE

                Dim MyN1 As Integer, MyN2 As Integer, MyN3 As Integer


                Dim MULTIPFACT As Double = 12.0#

                If MyU >= 2 Then
                    MULTIPFACT = GeneralInfo.ConvLD
                End If


                ' Type 0 uses the slab's own perimeter and Type 1 uses the surface's perimeter.
                ' Any other type leaves I2 at 0.
                Select Case S.Type
                    Case 0
                        I2 = S.PER_Index
                    Case 1
                        I2 = SUR(S.SUR_Index).iPER
                        SLABASSURFACE = True
                End Select


                ' Converts slab depth. For example, D = 6 with MyU below 2 gives 0.5, which is
                ' used for the alignment offsets.
                SLABLTH = Slabs(S.SL_Index).D / MULTIPFACT

                Try

                    ' ReDim Preserve on the unset array just sizes it to one node per perimeter
                    ' entry.
                    ReDim Preserve NNS(PER(I2).N1.GetUpperBound(0))

                    For MyN1 = 0 To PER(I2).N1.GetUpperBound(0)
                        ' Fixed perimeter nodes are copied from NN. Variable ones take X and Y
                        ' from NV and the Z for stage MyN.
                        If PER(I2).IsVAR(MyN1) = False Then
                            NNS(MyN1) = NN(PER(I2).N1(MyN1))
                            If SLABASSURFACE = True Then

                                If S.UserZ = True Then
                                    ' Zuser is indexed by MyN directly, without the clamp used for
                                    ' the activity flags.
                                    NNS(MyN1).Z = SUR(S.SUR_Index).Zuser(MyN)
                                End If

                                If SUR(S.SUR_Index).ForceZ = True Then
                                    NNS(MyN1).Z = SUR(S.SUR_Index).Z
                                End If

                            End If

                        Else
                            NNS(MyN1).X = NV(PER(I2).N1(MyN1)).X
                            NNS(MyN1).Y = NV(PER(I2).N1(MyN1)).Y
                            NNS(MyN1).Z = NV(PER(I2).N1(MyN1)).Z(MyN)

                            If SLABASSURFACE = True Then
                                If SUR(S.SUR_Index).ForceZper = True Then
                                    NNS(MyN1).Z = SUR(S.SUR_Index).Zper
                                End If

                                If SUR(S.SUR_Index).ForceZ = True Then
                                    NNS(MyN1).Z = SUR(S.SUR_Index).Z
                                End If
                            End If
                        End If

                        ' Z overrides apply in order and the last one wins: surface values, then
                        ' ForceZ, then the design-section support Z, then the slab's own Z. The
                        ' alignment offset is added last.
                        If S.RelateToDS = True And S.AutoSupZ = True Then
                            NNS(MyN1).Z = z_support
                        End If


                        If S.UserZ = True Then
                            NNS(MyN1).Z = S.Z
                        End If

                        ' Alignment 0 adds Zoff, 1 adds nothing, 2 adds half the depth and 3 adds
                        ' the full depth. For example, depth 0.5 with alignment 2 adds 0.25, and
                        ' other values add nothing.
                        Select Case S.Allign
                            Case Is = 0
                                NNS(MyN1).Z += S.Zoff
                            Case Is = 1
                            Case Is = 2
                                NNS(MyN1).Z += SLABLTH / 2
                            Case Is = 3
                                NNS(MyN1).Z += SLABLTH
                        End Select

                    Next

                    ' Surface slabs also collect interior nodes: the NFIX nodes first, then the
                    ' NVAR nodes appended after them. A missing array gives an upper bound of -1
                    ' through the caught exception.
                    If S.Type = 1 Then
                        'NOW GENERATE THE SURFACE FROM THE PERIMETER
                        Dim MyNX As Integer, MyNXX As Integer

                        Try
                            MyN2 = SUR(S.SUR_Index).NFIX.GetUpperBound(0)
                        Catch ex As Exception
                            MyN2 = -1
                        End Try

                        If MyN2 >= 0 Then
                            ReDim Preserve NNS_Fix(MyN2)

                            For MyN1 = 0 To MyN2
                                NNS_Fix(MyN1) = NN(SUR(S.SUR_Index).NFIX(MyN1))
                                If SUR(S.SUR_Index).ForceZfix = True Then
                                    NNS_Fix(MyN1).Z = SUR(S.SUR_Index).Zfix
                                End If

                                If SUR(S.SUR_Index).ForceZ = True Then
                                    NNS_Fix(MyN1).Z = SUR(S.SUR_Index).Z
                                End If
                            Next
                        End If

                        Try
                            MyN3 = SUR(S.SUR_Index).NVAR.GetUpperBound(0)
                            If MyN2 >= 0 Then
                                ' Grows the array to hold both lists. For example, 3 fixed nodes
                                ' (bound 2) and 2 variable nodes (bound 1) give bound 4, with the
                                ' variable nodes starting at index 3.
                                ReDim Preserve NNS_Fix(MyN2 + MyN3 + 1)
                                MyNXX = MyN2 + 1
                            Else
                                ReDim Preserve NNS_Fix(MyN3)
                                MyNXX = 0
                            End If
                        Catch ex As Exception
                            MyN3 = -1
                        End Try

                        If MyN3 >= 0 Then
                            For MyN1 = 0 To MyN3
                                MyNX = MyN1 + MyNXX
                                ' NVAR entries are read from NN, not NV, so they carry no
                                ' per-stage Z unless Zvar or Z is forced.
                                NNS_Fix(MyNX) = NN(SUR(S.SUR_Index).NVAR(MyN1))
                                If SUR(S.SUR_Index).ForceZvar = True Then
                                    NNS_Fix(MyNX).Z = SUR(S.SUR_Index).Zvar
                                End If

                                If SUR(S.SUR_Index).ForceZ = True Then
                                    NNS_Fix(MyNX).Z = SUR(S.SUR_Index).Z
                                End If
                            Next
                        End If

                    End If


                    ' Perimeter nodes go in as NNP and interior nodes as NN. For Type 0 slabs
                    ' NNS_Fix is never filled, and GEN3D_Slab then writes no interior lines.
                    S1SLAB = GEN3D_Slab(MyN, MyID, NNS, NNS_Fix, S, MyU)

                    THE_SLAB &= S1SLAB
                    THE_SLAB &= vbCrLf
                Catch ex As Exception

                End Try
            End If


SkipObject:

        Catch ex As Exception

        End Try

        ' An inactive slab or a failure leaves THE_SLAB empty, and the function then returns
        ' Nothing.
        If THE_SLAB <> "" Then
            Return THE_SLAB
        End If

    End Function

    ''' <summary>
    ''' Writes one slab block: a header, the current MyID, one line per node as "X;Y;Z;0", the depth
    ''' and an end marker. MyID is read but not advanced.
    ''' </summary>
    Public Function GEN3D_Slab(ByRef MyN As Integer, ByRef MyID As Integer, ByRef NNP() As NODE, ByRef NN() As NODE, _
                                ByRef SLB3D As Slab3D, ByRef MyU As Integer) As String
        Dim STRINGA As String = ""
        Dim DMLFILE As String

        Dim SEPARATOR As String = ";"
        Dim Nstart As Integer
        Dim I As Integer
        Dim DSX As Double, DSY As Double

        Dim DSIZE As Double = 12.0#

        If MyU >= 2 Then
            DSIZE = GeneralInfo.ConvLD
        End If

        ' Depth is divided by 12, or by GeneralInfo.ConvLD when MyU is 2 or more. For example, D =
        ' 9 with MyU below 2 gives 0.75.
        Dim SLABLTH As Double = Slabs(SLB3D.SL_Index).D / DSIZE

        STRINGA &= "Slab" & vbCrLf
        STRINGA &= "ID: " & MyID & vbCrLf
        Try

            For I = 0 To NNP.GetUpperBound(0)
                ' Perimeter node lines have two spaces after "Node:" and interior lines have one;
                ' a reader that matches exact text sees the two apart. The numbers are turned into
                ' text with the current culture's format.
                STRINGA &= "Node:  " & NNP(I).X & SEPARATOR & NNP(I).Y & SEPARATOR & NNP(I).Z & SEPARATOR & "0" & vbCrLf
            Next

        Catch ex As Exception

        End Try


        Try
            ' When NN is Nothing, the exception is caught and no interior node lines are written.
            For I = 0 To NN.GetUpperBound(0)
                STRINGA &= "Node: " & NN(I).X & SEPARATOR & NN(I).Y & SEPARATOR & NN(I).Z & SEPARATOR & "0" & vbCrLf
            Next
        Catch ex As Exception

        End Try

        STRINGA &= "Depth: " & SLABLTH & vbCrLf
        STRINGA &= "End" & vbCrLf

        Return STRINGA
    End Function

    ''' <summary>
    ''' Decides whether a wale is active in stage MyN. A user-controlled wale uses its own clamped
    ''' per-stage flag. Otherwise it follows its wall perimeter's clamped flag when it is tied to a
    ''' user-controlled wall, and in every other case it counts as active.
    ''' </summary>
    Function GEN3D_waleIsactive(ByVal MyN As Integer, ByRef WL As WaleSegment, ByRef WP() As WallPerimeter) As Boolean

        Dim AVAIL As Boolean = False
        Dim Y As Integer
        Dim Z As Integer

        If WL.UserActive = True Then
            ' Clamps the stage to the last stored flag. For example, MyN 3 with flags 0 to 1 reads
            ' flag 1.
            Z = Math.Min(MyN, WL.IsActive.GetUpperBound(0))
            AVAIL = WL.IsActive(Z)
        Else
            If WL.UseWallSegment = True Then
                Y = WL.WP_Index
                If WP(Y).UserActive = True Then
                    Z = Math.Min(MyN, WP(Y).IsActive.GetUpperBound(0))
                    AVAIL = WP(Y).IsActive(Z)
                Else
                    AVAIL = True
                End If
            Else
                AVAIL = True
            End If
        End If
        Return AVAIL
    End Function

End Module
