' Draws struts and tieback anchors in plan view for supports that attach to wall perimeters or
' wale segments. DrawPlan_3DStrutFromPerimeter finds which strut ends sit on a perimeter-only wall
' segment and turns each such perimeter, or an ordinary wale segment, into a point path. It takes
' points along that path at the strut spacing and draws one steel or concrete beam per point or
' pair of points. It returns whether the strut was handled here. DrawPlan_3DAnchor builds three
' model points for an anchor (head, start of the fixed length, end), maps them to pixels using the
' graph scale and axis reversal, then draws the bond zone and the strand.
Option Strict Off
Option Explicit On
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraReports.UI

Imports System.Data.OleDb
Imports System.Data.SqlClient
Imports DEEPCAD.CAD_CONVERSION


Partial Module MOD_Draw2DPlan



    ''' <summary>
    ''' Returns the Boolean DrawStrut boxed as Object. It is True once a branch has handled the
    ''' strut. It stays False when neither end is on a perimeter, when both ends are on the same
    ''' perimeter, when a needed path search fails, or when an exception is thrown before any branch
    ''' sets it. Drawing goes to g through DrawPlan_Beam or DrawPlan_ConcreteBeam, and BETA is
    ''' overwritten for the caller.
    ''' </summary>
    Public Function DrawPlan_3DStrutFromPerimeter( _
            ByRef MyN As Integer, _
            ByRef g As Graphics, _
            ByRef STR3D As Strut3D, _
            ByRef NN() As NODE, _
            ByRef MyG As GraphSetting, _
            ByRef MyI As ProjectInformation, _
            ByRef MyHeight As Integer, _
            ByRef MyWidth As Integer, _
            ByRef Xo As Double, _
            ByRef Yo As Double, _
            ByRef SCLP As Double, _
            ByRef SCL As Double, _
            ByRef BETA As Double, _
            ByRef C_Off As Double, _
            ByRef AutoC_off As Boolean, _
            ByRef WLS() As WaleSegment, _
            ByRef WP() As WallPerimeter, _
            ByRef PER() As Perimeter3D, _
            ByRef NV() As NODE_VAR) As Object


        Dim i As Integer
        Dim dx As Double
        Dim dy As Double

        ' Used only as the second Case label below; its value is True, so that Case catches
        ' concrete struts.
        Dim isprint As Boolean = True

        Dim DrawStrut As Boolean = False
        Dim T As SteelBeam

        Dim ISC As Integer

        Dim T1 As Double
        Dim T2 As Double
        Dim T3 As Double
        Dim T4 As Double
        Dim T5 As Double

        Dim N1 As NODE
        Dim N2 As NODE
        Dim n0a As NODE
        Dim n0b As NODE

        Dim IC As Integer
        Dim JC As Integer

        Dim wp1 As Integer
        Dim wp2 As Integer
        Dim Per1 As Integer
        Dim Per2 As Integer

        Dim index1 As Integer
        Dim index2 As Integer

        Dim iSP As Integer

        Dim X1() As Double
        Dim Y1() As Double
        Dim Z1() As Double
        Dim X2() As Double
        Dim Y2() As Double
        Dim Z2() As Double

        Dim Xn() As Double
        Dim Yn() As Double
        Dim Xi() As Double
        Dim Xn1() As Double
        Dim Yn1() As Double
        Dim Xi1() As Double

        Dim PER_Found As Boolean
        Dim PER_Found2 As Boolean

        Try


            ISC = STR3D.SP_Index
            N1 = NN(STR3D.N1)
            N2 = NN(STR3D.N2)

            ' The value -1 marks an end that is not attached to a perimeter-only wall. The branch
            ' tests below depend on these sentinels.
            wp1 = -1
            wp2 = -1
            Per1 = -1
            Per2 = -1
            index1 = -1
            index2 = -1

            T3 = 0 : T4 = 0
            ' The strut spacing S is the interval Find_PathIntervalPoints uses between repeated
            ' struts along a path.
            T3 = STR3D.S


            ' An end counts as on a perimeter only when the strut uses the wale at that end, the
            ' wale segment uses a wall segment, and that segment's wall perimeter is
            ' perimeter-only.
            If STR3D.UseWaleN1 And WLS(STR3D.WL1_Index).UseWallSegment = True Then
                index1 = WLS(STR3D.WL1_Index).WP_Index
                If WP(index1).UsePerimeterOnly = True Then
                    wp1 = index1
                    Per1 = WP(wp1).PER_Index
                End If
            End If

            ' A raker has no second wall end, so for rakers wp2 stays -1 and only the first branch
            ' can apply.
            If STR3D.UseWaleN2 And WLS(STR3D.WL2_Index).UseWallSegment = True And STR3D.IsRaker = False Then
                index2 = WLS(STR3D.WL2_Index).WP_Index
                If WP(index2).UsePerimeterOnly = True Then
                    wp2 = index2
                    Per2 = WP(wp2).PER_Index
                End If
            End If


            ' Case where only end 1 lies on a perimeter; end 2 is a raker direction, a fixed node
            ' or an ordinary wale segment.
            If (wp1 >= 0 And wp2 < 0) Then

                ' Flattens the perimeter into coordinate arrays that the interval search can walk.
                Call PassPerimeter3D_ToPoints(MyN, PER(Per1), NN, NV, X1, Y1, Z1)

                ' Fills Xn/Yn with points spaced T3 apart, starting at OFFset1. Xi holds a value
                ' for each point that the raker branch uses as an angle in radians.
                PER_Found = Find_PathIntervalPoints(X1, Y1, STR3D.OFFset1, T3, Xn, Yn, Xi, False)


                If PER_Found = False Then
                    GoTo ESCI
                End If

                If STR3D.IsRaker = True Then

                    DrawStrut = True
                    Dim Lfree As Double
                    ' If the wale's support or its design section cannot be resolved, the free
                    ' length falls back to 0. A user length can still replace it below.
                    Try
                        iSP = WLS(STR3D.WL1_Index).SP_Index
                        Lfree = DesignSections(WP(wp1).DS_Index).Supports(iSP).Lfree
                    Catch ex As Exception
                        Lfree = 0
                    End Try

                    If STR3D.UseCustomL = True Then
                        Lfree = STR3D.Luser
                    End If
                    ' Both strut angles are stored in degrees and converted here for the
                    ' trigonometry.
                    T2 = STR3D.AngleZ * Math.PI / 180
                    T1 = STR3D.AngleXY * Math.PI / 180


                    ' The steel section is copied into T once, before the loop, so each iteration
                    ' reuses it.
                    ISC = STR3D.SP_Index
                    If STR3D.IsConcrete = False Then
                        Call Pass_Strut_To_Beam(Struts(ISC), T)
                    End If

                    For i = 0 To Xn.GetUpperBound(0)

                        N1.X = Xn(i)
                        N1.Y = Yn(i)
                        N1.Z = WLS(STR3D.WL1_Index).Z

                        ' Turns the path direction at point i a quarter turn back, then adds the
                        ' plan angle. For example, with Xi = 0 and AngleXY = 0, T5 = -π/2.
                        T5 = Xi(i) - 0.5 * Math.PI + T1
                        N2 = Return_NodeFromPolarRotation(N1, Lfree, T5, T2, True)


                        Select Case STR3D.IsConcrete
                            Case False

                                ' BETA is a ByRef parameter, so the caller sees the rotation from
                                ' the last strut drawn.
                                BETA = Struts(ISC).Rotation
                                Call DrawPlan_Beam(g, T, Xo, Yo, MyG, SCLP, SCL, N1, N2, BETA, C_Off, AutoC_off, dx, dy)
                            Case isprint

                                BETA = 0
                                Call DrawPlan_ConcreteBeam(g, Slabs(ISC), Xo, Yo, MyG, SCLP, SCL, N1, N2, BETA, C_Off, AutoC_off, dx, dy)
                        End Select

                    Next

                    GoTo ESCI

                End If


                ' End 2 is a single node, so every perimeter point connects to the same
                ' NN(STR3D.N2) and the struts fan out from it.
                If STR3D.IsRaker = False And STR3D.UseWaleN2 = False Then

                    DrawStrut = True

                    N2 = NN(STR3D.N2)

                    ISC = STR3D.SP_Index
                    If STR3D.IsConcrete = False Then
                        Call Pass_Strut_To_Beam(Struts(ISC), T)
                    End If


                    For i = 0 To Xn.GetUpperBound(0)

                        N1.X = Xn(i)
                        N1.Y = Yn(i)
                        N1.Z = WLS(STR3D.WL1_Index).Z

                        Select Case STR3D.IsConcrete
                            Case False

                                BETA = Struts(ISC).Rotation
                                Call DrawPlan_Beam(g, T, Xo, Yo, MyG, SCLP, SCL, N1, N2, BETA, C_Off, AutoC_off, dx, dy)
                            Case isprint

                                BETA = 0
                                Call DrawPlan_ConcreteBeam(g, Slabs(ISC), Xo, Yo, MyG, SCLP, SCL, N1, N2, BETA, C_Off, AutoC_off, dx, dy)

                        End Select


                    Next

                    GoTo ESCI

                End If


                ' End 2 sits on an ordinary wale segment. That segment becomes a two-point path so
                ' struts can be spaced along it as well.
                If STR3D.IsRaker = False And STR3D.UseWaleN2 = True Then

                    DrawStrut = True
                    ReDim X2(1)
                    ReDim Y2(1)
                    ReDim Z2(1)


                    ' Orients the segment so that index 0 is the segment node equal to STR3D.N2.
                    ' If N2 matches the segment's N1, the path runs N1→N2; otherwise it runs
                    ' N2→N1.
                    If STR3D.N2 = WLS(STR3D.WL2_Index).N1 Then
                        IC = WLS(STR3D.WL2_Index).N1
                    Else
                        IC = WLS(STR3D.WL2_Index).N2
                    End If



                    If IC = WLS(STR3D.WL2_Index).N1 Then
                        n0a = NN(WLS(STR3D.WL2_Index).N1)
                        n0b = NN(WLS(STR3D.WL2_Index).N2)

                    Else
                        n0a = NN(WLS(STR3D.WL2_Index).N2)
                        n0b = NN(WLS(STR3D.WL2_Index).N1)

                    End If

                    X2(0) = n0a.X
                    Y2(0) = n0a.Y
                    Z2(0) = WLS(STR3D.WL2_Index).Z

                    X2(1) = n0b.X
                    Y2(1) = n0b.Y
                    Z2(1) = WLS(STR3D.WL2_Index).Z


                    ' Uses the same spacing T3 as end 1, so the i-th point on each path forms one
                    ' strut.
                    PER_Found2 = Find_PathIntervalPoints(X2, Y2, STR3D.OFFset2, T3, Xn1, Yn1, Xi1, False)

                    If PER_Found2 = True Then
                        ISC = STR3D.SP_Index
                        If STR3D.IsConcrete = False Then
                            Call Pass_Strut_To_Beam(Struts(ISC), T)
                        End If

                        ' Pairs only as many points as the shorter list holds. With 5 perimeter
                        ' points and 3 segment points, i runs 0..2 and three struts are drawn.
                        JC = Math.Min(Xn1.GetUpperBound(0), Xn.GetUpperBound(0))

                        For i = 0 To JC

                            N1.X = Xn(i)
                            N1.Y = Yn(i)
                            N1.Z = WLS(STR3D.WL1_Index).Z

                            N2.X = Xn1(i)
                            N2.Y = Yn1(i)
                            N2.Z = WLS(STR3D.WL2_Index).Z

                            Select Case STR3D.IsConcrete
                                Case False

                                    BETA = Struts(ISC).Rotation
                                    Call DrawPlan_Beam(g, T, Xo, Yo, MyG, SCLP, SCL, N1, N2, BETA, C_Off, AutoC_off, dx, dy)
                                Case isprint

                                    BETA = 0
                                    Call DrawPlan_ConcreteBeam(g, Slabs(ISC), Xo, Yo, MyG, SCLP, SCL, N1, N2, BETA, C_Off, AutoC_off, dx, dy)
                            End Select



                        Next
                    End If


                    ' The strut is reported as handled even when no points were found on the
                    ' segment.
                    DrawStrut = True
                    GoTo ESCI

                End If

                DrawStrut = True
                GoTo ESCI

            End If

            ' Mirror of the first branch: only end 2 lies on a perimeter, and end 1 is a node or
            ' an ordinary wale segment.
            If wp2 >= 0 And wp1 < 0 Then


                Call PassPerimeter3D_ToPoints(MyN, PER(Per2), NN, NV, X2, Y2, Z2)

                PER_Found2 = Find_PathIntervalPoints(X2, Y2, STR3D.OFFset2, T3, Xn1, Yn1, Xi1, False)


                If PER_Found2 = False Then
                    GoTo ESCI
                End If

                If STR3D.UseWaleN1 = False Then

                    DrawStrut = True

                    ' N2 is reused to hold the end-1 node. Each strut runs from a perimeter point
                    ' on end 2 to that single node.
                    N2 = NN(STR3D.N1)

                    ISC = STR3D.SP_Index
                    If STR3D.IsConcrete = False Then
                        Call Pass_Strut_To_Beam(Struts(ISC), T)
                    End If


                    For i = 0 To Xn1.GetUpperBound(0)

                        N1.X = Xn1(i)
                        N1.Y = Yn1(i)
                        N1.Z = WLS(STR3D.WL2_Index).Z

                        Select Case STR3D.IsConcrete
                            Case False
                                BETA = Struts(ISC).Rotation
                                Call DrawPlan_Beam(g, T, Xo, Yo, MyG, SCLP, SCL, N1, N2, BETA, C_Off, AutoC_off, dx, dy)
                            Case isprint

                                BETA = 0
                                Call DrawPlan_ConcreteBeam(g, Slabs(ISC), Xo, Yo, MyG, SCLP, SCL, N1, N2, BETA, C_Off, AutoC_off, dx, dy)
                        End Select


                    Next

                    GoTo ESCI

                End If


                ' End 1 is on an ordinary wale segment. It is oriented from the segment node equal
                ' to STR3D.N1, in the same way as the end-2 case above.
                If STR3D.IsRaker = False And STR3D.UseWaleN1 = True Then

                    DrawStrut = True
                    ReDim X1(1)
                    ReDim Y1(1)
                    ReDim Z1(1)


                    If STR3D.N1 = WLS(STR3D.WL1_Index).N1 Then
                        IC = WLS(STR3D.WL1_Index).N1
                    Else
                        IC = WLS(STR3D.WL1_Index).N2
                    End If

                    If IC = WLS(STR3D.WL1_Index).N1 Then
                        n0a = NN(WLS(STR3D.WL1_Index).N1)
                        n0b = NN(WLS(STR3D.WL1_Index).N2)

                    Else
                        n0a = NN(WLS(STR3D.WL1_Index).N2)
                        n0b = NN(WLS(STR3D.WL1_Index).N1)

                    End If

                    X1(0) = n0a.X
                    Y1(0) = n0a.Y
                    Z1(0) = WLS(STR3D.WL1_Index).Z

                    X1(1) = n0b.X
                    Y1(1) = n0b.Y
                    Z1(1) = WLS(STR3D.WL1_Index).Z

                    PER_Found = Find_PathIntervalPoints(X1, Y1, STR3D.OFFset1, T3, Xn, Yn, Xi, False)

                    If PER_Found = True Then
                        ISC = STR3D.SP_Index
                        If STR3D.IsConcrete = False Then
                            Call Pass_Strut_To_Beam(Struts(ISC), T)
                        End If

                        JC = Math.Min(Xn1.GetUpperBound(0), Xn.GetUpperBound(0))

                        For i = 0 To JC

                            ' In this branch N1 takes the end-2 perimeter point and N2 the end-1
                            ' segment point, so the beam direction is reversed compared with the
                            ' other branches.
                            N1.X = Xn1(i)
                            N1.Y = Yn1(i)
                            N1.Z = WLS(STR3D.WL2_Index).Z

                            N2.X = Xn(i)
                            N2.Y = Yn(i)
                            N2.Z = WLS(STR3D.WL1_Index).Z

                            Select Case STR3D.IsConcrete
                                Case False

                                    BETA = Struts(ISC).Rotation
                                    Call DrawPlan_Beam(g, T, Xo, Yo, MyG, SCLP, SCL, N1, N2, BETA, C_Off, AutoC_off, dx, dy)

                                Case isprint

                                    BETA = 0
                                    Call DrawPlan_ConcreteBeam(g, Slabs(ISC), Xo, Yo, MyG, SCLP, SCL, N1, N2, BETA, C_Off, AutoC_off, dx, dy)
                            End Select


                        Next
                    End If


                    DrawStrut = True
                    GoTo ESCI

                End If


                DrawStrut = True
                GoTo ESCI

            End If

            ' Both ends lie on different perimeters. When wp1 equals wp2, no branch runs and the
            ' function returns False.
            If wp1 >= 0 And wp2 >= 0 And wp1 <> wp2 Then
                Call PassPerimeter3D_ToPoints(MyN, PER(Per1), NN, NV, X1, Y1, Z1)
                Call PassPerimeter3D_ToPoints(MyN, PER(Per2), NN, NV, X2, Y2, Z2)


                PER_Found = Find_PathIntervalPoints(X1, Y1, STR3D.OFFset1, T3, Xn, Yn, Xi, False)
                PER_Found2 = Find_PathIntervalPoints(X2, Y2, STR3D.OFFset2, T3, Xn1, Yn1, Xi1, False)

                ' If either path yields no points, nothing is drawn and DrawStrut stays False.
                If Not PER_Found Or Not PER_Found2 Then
                    GoTo ESCI
                End If

                ISC = STR3D.SP_Index
                If STR3D.IsConcrete = False Then
                    Call Pass_Strut_To_Beam(Struts(ISC), T)
                End If


                ' As in the single-perimeter cases, the shorter point list sets the number of
                ' struts.
                JC = Math.Min(Xn1.GetUpperBound(0), Xn.GetUpperBound(0))

                For i = 0 To JC

                    N1.X = Xn(i)
                    N1.Y = Yn(i)
                    N1.Z = WLS(STR3D.WL1_Index).Z

                    N2.X = Xn1(i)
                    N2.Y = Yn1(i)
                    N2.Z = WLS(STR3D.WL2_Index).Z

                    Select Case STR3D.IsConcrete
                        Case False
                            BETA = Struts(ISC).Rotation
                            Call DrawPlan_Beam(g, T, Xo, Yo, MyG, SCLP, SCL, N1, N2, BETA, C_Off, AutoC_off, dx, dy)
                        Case isprint
                            BETA = 0
                            Call DrawPlan_ConcreteBeam(g, Slabs(ISC), Xo, Yo, MyG, SCLP, SCL, N1, N2, BETA, C_Off, AutoC_off, dx, dy)
                    End Select


                Next
                DrawStrut = True
            End If
' Every branch jumps here. Execution then leaves the Try block and returns DrawStrut.
ESCI:
        Catch ex As Exception
            ' On any exception the function returns DrawStrut as it stands, which is True if a
            ' branch had already set it before the failure.
            GoTo ESCI2
        End Try

ESCI2:
        Return DrawStrut


    End Function

    ''' <summary>
    ''' Draws one anchor as a thick line for the fixed length, from XX(1) to XX(2), and a strand
    ''' line from the end XX(2) back to the head XX(0). MySP.TB_Index selects the tieback that
    ''' supplies the diameter and colors.
    ''' </summary>
    Public Sub DrawPlan_3DAnchor( _
            ByRef g As Graphics, _
            ByRef MySP As Anchor3D, _
            ByRef MyTB() As Tieback, _
            ByRef DS() As DesignSection, _
            ByRef NN() As NODE, _
            ByRef iOFF As Integer, _
            ByRef WS() As WaleSegment, _
            ByRef MyStage As Integer, _
            ByRef Xo As Integer, _
            ByRef Yo As Integer, _
            ByRef MyG As GraphSetting, _
            MyI As ProjectInformation)

        Dim I1 As Integer
        Dim I2 As Integer
        Dim iDS As Integer
        Dim iWP As Integer
        Dim iSP As Integer
        Dim SPindex As Double
        ' AngleZ is assigned only in the auto-angle branch. Elsewhere it keeps its default of 0,
        ' so Math.Cos(AngleZ·π/180) there equals 1.
        Dim AngleZ As Double

        Dim X0px As Integer
        Dim X1px As Integer
        Dim Y0px As Integer
        Dim Y1px As Integer
        Dim X2px As Integer
        Dim Y2px As Integer

        Dim MyPen As New Pen(Color.DimGray)
        Dim MyBrush As New SolidBrush(Color.Black)

        Dim ScX As Double = MyG.ScaleX
        Dim ScY As Double = MyG.ScaleY

        Dim SignX As Integer
        Dim SignY As Integer
        Dim X0 As Double
        Dim Y0 As Double

        Dim Swall As Double = 0
        Dim XX(2) As Double
        Dim YY(2) As Double

        Dim Ang As Double

        ' A reversed axis measures from the maximum with a negative sign, which mirrors the
        ' drawing about that axis.
        If MyG.ReverseX = False Then
            SignX = 1
            X0 = MyG.Xmin
        Else
            SignX = -1
            X0 = MyG.Xmax
        End If

        If MyG.ReverseY = False Then
            SignY = 1
            Y0 = MyG.Ymin
        Else
            SignY = -1
            Y0 = MyG.Ymax
        End If

        ' Without a wale, the head is the node itself. With a wale, the head is slid along the
        ' wale segment away from the matching node.
        If MySP.UseWale1 = False Then
            I1 = MySP.N1
            XX(0) = NN(I1).X
            YY(0) = NN(I1).Y
        Else
            ' I1 becomes the segment node equal to MySP.N1 and I2 the other node, so Ang follows a
            ' fixed orientation of the segment.
            If MySP.N1 = WS(MySP.WS_Index1).N1 Then
                I1 = WS(MySP.WS_Index1).N1
                I2 = WS(MySP.WS_Index1).N2
            Else
                I1 = WS(MySP.WS_Index1).N2
                I2 = WS(MySP.WS_Index1).N1
            End If

            XX(0) = NN(I1).X
            YY(0) = NN(I1).Y

            Ang = FindAnglefromX(NN(I2).X, NN(I2).Y, XX(0), YY(0))

            SPindex = WS(MySP.WS_Index1).SP_Index

            iWP = WaleSegments(MySP.WS_Index1).WP_Index
            iDS = WallPerimeters(iWP).DS_Index
            iSP = WaleSegments(MySP.WS_Index1).SP_Index

            ' Only a Type 0 support contributes its spacing S. iOFF picks the repeated anchor:
            ' with Xoff1 = 1, iOFF = 2 and S = 3, the head moves 7 along the segment.
            If iSP >= 0 AndAlso DS(iDS).Supports(iSP).Type = 0 Then
                Swall = DS(iDS).Supports(iSP).S
            Else
                Swall = 0
            End If

            XX(0) = XX(0) + (MySP.Xoff1 + iOFF * Swall) * Math.Cos(Ang)
            YY(0) = YY(0) + (MySP.Xoff1 + iOFF * Swall) * Math.Sin(Ang)
        End If

        ' With UseNode2 the anchor end is fixed at a second point. Without it, the end is
        ' projected from the head by length and angles.
        If MySP.UseNode2 Then
            If MySP.UseWale2 = False Then
                I1 = MySP.N2
                XX(2) = NN(I1).X
                YY(2) = NN(I1).Y

                Ang = FindAnglefromX(XX(0), YY(0), XX(2), YY(2))

                ' The fixed length is laid back from the end node along the direction from the
                ' head toward that node. Because AngleZ is 0 here, the full Lfix is used.
                XX(1) = XX(2) + Math.Cos(AngleZ * Math.PI / 180) * MySP.Lfix * Math.Cos(Ang)
                YY(1) = YY(2) + Math.Cos(AngleZ * Math.PI / 180) * MySP.Lfix * Math.Sin(Ang)
            Else
                If MySP.N2 = WS(MySP.WS_Index2).N1 Then
                    I1 = WS(MySP.WS_Index2).N1
                    I2 = WS(MySP.WS_Index2).N2
                Else
                    I1 = WS(MySP.WS_Index2).N2
                    I2 = WS(MySP.WS_Index2).N1
                End If

                XX(2) = NN(I1).X
                YY(2) = NN(I1).Y

                Ang = FindAnglefromX(NN(I2).X, NN(I2).Y, XX(2), YY(2))

                SPindex = WS(MySP.WS_Index2).SP_Index

                ' Swall is still the spacing found for end 1. When UseWale1 is False it is 0, so
                ' only Xoff2 shifts the end.
                XX(2) = XX(2) + (MySP.Xoff2 + iOFF * Swall) * Math.Cos(Ang)
                YY(2) = YY(2) + (MySP.Xoff2 + iOFF * Swall) * Math.Sin(Ang)

                ' A wale-attached end has no separate fixed length: XX(1) equals XX(2), and the
                ' bond-zone line is skipped below.
                XX(1) = XX(2)
                YY(1) = YY(2)
            End If
        Else
            ' With auto angle, the plan direction is perpendicular to the wale segment and then
            ' turned by angleB.
            If MySP.AutoAngle And MySP.UseWale1 Then
                I1 = WS(MySP.WS_Index1).N1
                I2 = WS(MySP.WS_Index1).N2

                Ang = FindAnglefromX(NN(I2).X, NN(I2).Y, NN(I1).X, NN(I1).Y)
                Ang = Ang + Math.PI / 2
                Ang = Ang + MySP.angleB * Math.PI / 180

                iWP = WaleSegments(MySP.WS_Index1).WP_Index
                iDS = WallPerimeters(iWP).DS_Index
                iSP = WaleSegments(MySP.WS_Index1).SP_Index

                ' A Type 0 support's inclination replaces the anchor's own angleZ.
                If iSP >= 0 AndAlso DS(iDS).Supports(iSP).Type = 0 Then
                    AngleZ = DS(iDS).Supports(iSP).Angle
                Else
                    AngleZ = MySP.angleZ
                End If

                ' Only the horizontal projection L·cos(AngleZ) shows in plan. For example, Lfree =
                ' 10 at AngleZ = 60° gives 5 units from the head to XX(1).
                XX(1) = XX(0) + Math.Cos(AngleZ * Math.PI / 180) * MySP.Lfree * Math.Cos(Ang)
                YY(1) = YY(0) + Math.Cos(AngleZ * Math.PI / 180) * MySP.Lfree * Math.Sin(Ang)

                XX(2) = XX(0) + Math.Cos(AngleZ * Math.PI / 180) * (MySP.Lfree + MySP.Lfix) * Math.Cos(Ang)
                YY(2) = YY(0) + Math.Cos(AngleZ * Math.PI / 180) * (MySP.Lfree + MySP.Lfix) * Math.Sin(Ang)
            Else
                ' Without auto angle, angleB is an absolute plan angle from the X axis in degrees,
                ' and there is no reference to a wale.
                XX(1) = XX(0) + Math.Cos(MySP.angleZ * Math.PI / 180) * MySP.Lfree * Math.Cos(MySP.angleB * Math.PI / 180)
                YY(1) = YY(0) + Math.Cos(MySP.angleZ * Math.PI / 180) * MySP.Lfree * Math.Sin(MySP.angleB * Math.PI / 180)

                XX(2) = XX(0) + Math.Cos(MySP.angleZ * Math.PI / 180) * (MySP.Lfree + MySP.Lfix) * Math.Cos(MySP.angleB * Math.PI / 180)
                YY(2) = YY(0) + Math.Cos(MySP.angleZ * Math.PI / 180) * (MySP.Lfree + MySP.Lfix) * Math.Sin(MySP.angleB * Math.PI / 180)
            End If
        End If

        ' Converts to pixels as origin + (coordinate − axis start) · sign · scale. For example, Xo
        ' = 50, X0 = 0, SignX = 1, ScX = 10 and XX = 2.5 give 75.
        X0px = CInt(Xo + (XX(0) - X0) * SignX * ScX)
        Y0px = CInt(Yo + (YY(0) - Y0) * SignY * ScY)
        X1px = CInt(Xo + (XX(1) - X0) * SignX * ScX)
        Y1px = CInt(Yo + (YY(1) - Y0) * SignY * ScY)
        X2px = CInt(Xo + (XX(2) - X0) * SignX * ScX)
        Y2px = CInt(Yo + (YY(2) - Y0) * SignY * ScY)

        MyPen.DashStyle = System.Drawing.Drawing2D.DashStyle.Solid
        MyPen.Color = Color.Black

        I1 = MySP.TB_Index

        If MySP.UseWale2 = False Then
            If MyI.UnitSystem = 1 Then
                ' The width scales the fixed diameter by 1/12 in unit system 1 and by 1/100
                ' otherwise, and is capped at 1 pixel.
                MyPen.Width = CSng(Math.Min(MyTB(I1).Dfix * ScX / 12, 1))
            Else
                MyPen.Width = CSng(Math.Min(1, MyTB(I1).Dfix * ScX / 100))
            End If
            g.DrawLine(MyPen, X2px, Y2px, X1px, Y1px)

            MyPen.Color = MyTB(I1).FixColor
            ' Because the previous width is at most 1, Math.Max always gives 6. The colored fixed
            ' zone is drawn over the thin black line.
            MyPen.Width = Math.Max(MyPen.Width - 2, 6)
            g.DrawLine(MyPen, X2px, Y2px, X1px, Y1px)
        End If

        ' The strand is drawn for every anchor, from the end point back to the head, 2 pixels
        ' wide.
        MyPen.Width = 2
        MyPen.Color = MyTB(I1).StrandColor
        g.DrawLine(MyPen, X2px, Y2px, X0px, Y0px)

        ' The pen and brush are created in this method, so they are disposed here after the last
        ' draw.
        MyPen.Dispose()
        MyBrush.Dispose()

    End Sub

End Module
