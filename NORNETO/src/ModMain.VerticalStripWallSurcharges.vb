Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports System
Imports ZedGraph
Imports ZedGraph.PointPairList

Imports DEEPEX

Partial Module ModMain
#Region "Surcharge Procedures"
    ''' <summary>
    ''' Sums the factored pressure at (x, z) from every surcharge active in stage MyN that is not on
    ''' a wall. Permanent loads use LFP and variable loads use LFV. qPermCalculated is added to, not
    ''' reset, so the caller owns its starting value. Any exception ends the loop and returns the
    ''' sum reached so far.
    ''' </summary>
    Function Calculate_SZ_StripLoads_AtPoint(ByRef MyN As Integer, ByRef S() As Surcharge, ByRef x As Double, ByRef y As Double, ByRef z As Double, ByRef v As Double, ByRef ST As Stage, ByRef MyW As Wall, ByRef DS As DesignSection, ByRef LFP As Double, ByRef LFV As Double, ByRef qPermCalculated As Double, ByRef IncludeFieldSurchargesB As Boolean) As Double
        'Header
        '   Last Change: 08/24/06
        '           this code is set up to evaluate a
        'Outputs
        '   sum of surcharges at one point
        Dim i As Integer
        Dim qj As Integer
        Dim T As Double

        Dim Q As Double
        Dim P As Dpoint
        P.X = x
        P.Y = z

        Try
            ' A surcharge array with no elements gives -1 and a result of 0. A Nothing array
            ' throws and also ends with 0.
            qj = S.GetUpperBound(0)
            If qj < 0 Then
                Exit Try
            End If
            For i = 0 To S.GetUpperBound(0)
                If S(i).IsPerm Then
                    T = LFP
                Else
                    T = LFV
                End If
                ' Only loads that are both surface and field surcharges are dropped when the flag
                ' is off.
                If Not IncludeFieldSurchargesB Then
                    If S(i).IsSurface And S(i).IsFieldSurcharge Then Continue For
                End If

                If Not DS.UseRightWall Then
                    If S(i).IsActive(MyN) And Not S(i).IsOnWall Then
                        Q = SZ_StripLoad(S(i), MyN, P, v, S(i).IsSurface, ST, MyW)
                        Calculate_SZ_StripLoads_AtPoint += Q * T
                        If S(i).IsPerm Then
                            qPermCalculated = qPermCalculated + Q * T
                        End If
                    End If
                Else
                    If S(i).IsActive(MyN) And Not S(i).IsOnWall Then
                        ' Surcharges given WallIndex +1 by Surcharge_WallIndexes are evaluated
                        ' against the right-wall stage and DS.MyWall(1). Indexes 0 and -1 use the
                        ' stage and wall passed in.
                        If Not S(i).WallIndex > 0 Then
                            Q = SZ_StripLoad(S(i), MyN, P, v, S(i).IsSurface, ST, MyW)
                        Else
                            Q = SZ_StripLoad(S(i), MyN, P, v, S(i).IsSurface, DS.StagesR(MyN), DS.MyWall(1))
                        End If
                        Calculate_SZ_StripLoads_AtPoint += Q * T
                        If S(i).IsPerm Then
                            qPermCalculated = qPermCalculated + Q * T
                        End If
                    End If

                End If

            Next i

        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' Integrates a strip surcharge by cutting it into n14 = 50 segments and summing each segment's
    ''' effect at P through DZ_StripLoad. Surcharges flagged IsOnWall return 0 here;
    ''' Calculate_WallSurcharges applies them instead. Any exception makes the whole result 0.
    ''' </summary>
    Function SZ_StripLoad(ByVal MyS As Surcharge, ByVal MyN As Integer, ByVal P As Dpoint, ByVal v As Double, ByVal IsSurface As Boolean, _
                          ByVal MyST As Stage, ByRef MyW As Wall) As Double
        'Inputs
        '   MyN indicates the number of stage we are interested in
        '   P indicates the point we are interested in, x=P.x, y=Pz
        'Outputs
        '   sum of surcharges at one point

        'this code is set up in such a way that we have a surcharges of n edges
        'observe rotor reference frame, x points i the direction of the wall
        'y points away from the wall inside of the circle

        'print a local terminology
        '   b indicates Begin
        '   e indicates End
        '   q indicates load
        '   P indicates point
        '-If surcharge is a surface load then
        '   qb is the point at the beginning of surface load,  qe is the point at the end of surface load
        '   Pb at wall intersection of maxRange, Pe is P
        '   deltaP is space between discreat points on surface
        '-Else the surcharge is a line load
        '   qb is the point at the top of surface load piece,
        '       qe is point at bottom of wall or hypothetical bottom of wall
        '   Pb at wall intersection of maxRange, Pe is at the same wall intersection as P
        '   deltaP is space between discreat points on line load
        '-end if

        Dim Pb As Dpoint
        Dim Pe As Dpoint
        Dim qb As Dpoint
        Dim qe As Dpoint
        Dim i As Integer
        Dim n146 As Integer
        Dim T As Double
        Dim zb As Double

        'this is the number of divisions if we are going all the way to the bottom
        Const n14 As Integer = 50
        Dim dz As Double
        Dim dx As Double
        Dim dy As Double
        Dim dxs As Double
        Dim dys As Double
        Dim qb_x As Double
        Dim qb_y As Double
        Dim Y_Wall As Double
        Dim dqy As Double

        SZ_StripLoad = 0
        dxs = MyS.X(1) - MyS.X(0)
        dys = MyS.Z(1, MyN) - MyS.Z(0, MyN)
        Try
            If Not MyS.IsOnWall Then
                'one got two cases
                '1 load on surface
                If MyS.IsSurface Then
                    ' Here dz is a horizontal step. Example: X from 2 to 7 gives dxs = 5 and dz =
                    ' 0.1.
                    dz = dxs / n14

                    Pb.X = MyS.X(0)
                    Pb.Y = MyS.Z(0, MyN)

                    qb.X = MyS.qX(0, MyN)
                    qb.Y = MyS.qZ(0, MyN)

                    ' Double division by zero gives Infinity or NaN rather than throwing, so this
                    ' check is what keeps the gradients below finite. The Try blocks around them
                    ' do not catch that case.
                    If dxs = 0 Then
                        SZ_StripLoad = 0
                        Exit Try
                    End If
                    Try
                        ' Load gradients per unit horizontal distance. Example: qZ going from 10
                        ' to 20 over dxs = 5 gives 2.
                        qb_x = (MyS.qX(1, MyN) - MyS.qX(0, MyN)) / dxs
                    Catch ex As Exception
                        qb_x = 0
                    End Try
                    Try
                        qb_y = (MyS.qZ(1, MyN) - MyS.qZ(0, MyN)) / dxs
                    Catch ex As Exception
                        qb_y = 0
                    End Try
                    ' A point lying exactly on the loaded ground within the strip gets the
                    ' linearly interpolated vertical load directly, instead of the segment
                    ' integral. The test is exact floating equality with the surface value.
                    If P.Y = Y_Surface(MyN, P.X, MyST, MyW) And P.X >= Pb.X And P.X <= MyS.X(1) Then
                        SZ_StripLoad = qb_y * (P.X - Pb.X) + MyS.qZ(0, MyN)
                        GoTo cleanup
                    End If


                    ' Each pass covers [dx-dz, dx] on the ground surface, with qb at its start and
                    ' qe at its end. Carrying qe into qb makes neighbouring segments share end
                    ' loads. Segment heights come from Y_Surface, not from MyS.Z.
                    For dx = MyS.X(0) + dz To MyS.X(1) + dz / 2 Step dz
                        Pb.X = dx - dz
                        Pb.Y = Y_Surface(MyN, dx - dz, MyST, MyW)
                        Pe.X = dx
                        Pe.Y = Y_Surface(MyN, dx, MyST, MyW)

                        qe.X = MyS.qX(0, MyN) + qb_x * (dx - MyS.X(0))
                        qe.Y = MyS.qZ(0, MyN) + qb_y * (dx - MyS.X(0))
                        SZ_StripLoad = SZ_StripLoad + DZ_StripLoad(qb, qe, Pb, Pe, P, v, IsSurface)
                        qb = qe

                    Next dx
                Else
                    'the surcharge is on a line load
                    'we may have numerous points as surcharges above where the wall is located
                    'the surcharge should not touch the wall anywhere
                    'all depths are measured as positive number
                    'all x points are in absolute coordinates

                    'Therefore if x(1) does not equal x(0), then we have pass onto the wall
                    If MyS.X(0) <> MyS.X(1) Then

                        ' For an inclined line load dz is still a horizontal step, and zb is the
                        ' change in Z per unit of horizontal distance.
                        dz = dxs / n14

                        Pb.X = MyS.X(0)
                        Pb.Y = MyS.Z(0, MyN)

                        qb.X = MyS.qX(0, MyN)
                        qb.Y = MyS.qZ(0, MyN)
                        Try
                            zb = (MyS.Z(1, MyN) - MyS.Z(0, MyN)) / dxs
                        Catch ex As Exception
                            zb = 0
                        End Try
                        Try
                            qb_x = (MyS.qX(1, MyN) - MyS.qX(0, MyN)) / dxs
                        Catch ex As Exception
                            qb_x = 0
                        End Try
                        Try
                            qb_y = (MyS.qZ(1, MyN) - MyS.qZ(0, MyN)) / dxs
                        Catch ex As Exception
                            qb_y = 0
                        End Try
                        'check to see if the point chosen falls exactly on the line load
                        If P.X >= Pb.X And P.X <= MyS.X(1) Then
                            If P.Y = Pb.Y + dys / dxs * (P.X - Pb.X) Then
                                SZ_StripLoad = qb_y * (P.X - Pb.X) + MyS.qZ(0, MyN)
                                GoTo cleanup
                            End If
                        End If


                        For dx = MyS.X(0) + dz To MyS.X(1) + dz / 2 Step dz
                            Pe.X = dx
                            Y_Wall = Y_Surface(MyN, dx, MyST, MyW)
                            Pe.Y = MyS.Z(0, MyN) + zb * (dx - MyS.X(0))

                            ' Segment ends whose line value is greater than the Y_Surface value
                            ' carry zero load. An equal value is treated as a surface load and a
                            ' smaller one as a buried load. IsSurface is ByVal, so this
                            ' per-segment switch stays local and carries into later segments.
                            If Pe.Y > Y_Wall Then
                                qe.X = 0
                                qe.Y = 0
                            ElseIf Pe.Y = Y_Wall Then
                                qe.X = MyS.qX(0, MyN) + qb_x * (dx - MyS.X(0))
                                qe.Y = MyS.qZ(0, MyN) + qb_y * (dx - MyS.X(0))
                                IsSurface = True
                            Else
                                qe.X = MyS.qX(0, MyN) + qb_x * (dx - MyS.X(0))
                                qe.Y = MyS.qZ(0, MyN) + qb_y * (dx - MyS.X(0))
                                IsSurface = False
                            End If

                            SZ_StripLoad = SZ_StripLoad + DZ_StripLoad(qb, qe, Pb, Pe, P, v, IsSurface)
                            Pb = Pe
                            qb = qe
                        Next dx
                    Else
                        'NOTE FOLLOWING SECTION IS AT A CONSTANT X AND DIFFERENT Z

                        'case line load with a constant x
                        If dys = 0 Then
                            SZ_StripLoad = 0
                            Exit Try
                        End If
                        dz = dys / n14

                        Pb.X = MyS.X(0)
                        Pb.Y = MyS.Z(0, MyN)

                        qb.X = MyS.qX(0, MyN)
                        qb.Y = MyS.qZ(0, MyN)
                        Try
                            qb_x = (MyS.qX(1, MyN) - MyS.qX(0, MyN)) / dys
                        Catch ex As Exception
                            qb_x = 0
                        End Try
                        Try
                            qb_y = (MyS.qZ(1, MyN) - MyS.qZ(0, MyN)) / dys
                        Catch ex As Exception
                            qb_y = 0
                        End Try

                        For dy = MyS.Z(0, MyN) + dz To MyS.Z(1, MyN) + dz / 2 Step dz
                            Pe.X = Pb.X
                            Pe.Y = dy
                            Y_Wall = Y_Surface(MyN, Pe.X, MyST, MyW)

                            If Y_Wall < Pe.Y Then
                            Else
                                qe.X = MyS.qX(0, MyN) + qb_x * (dy - MyS.Z(0, MyN))
                                qe.Y = MyS.qZ(0, MyN) + qb_y * (dy - MyS.Z(0, MyN))
                                SZ_StripLoad = SZ_StripLoad + DZ_StripLoad(qb, qe, Pb, Pe, P, v, IsSurface)

                            End If
                            Pb = Pe
                            qb = qe

                        Next dy
                    End If   'for the pass of the wall
                End If  'for testing surface or surface/line loads
            End If 'not on wall" test
        Catch
            SZ_StripLoad = 0
        End Try

cleanup:
    End Function
    ''' <summary>
    ''' Replaces one trapezoidal load segment P1-P2 by a single resultant at Pc and evaluates it as
    ''' a line load at P. Example: end loads 10 and 20 over a length of 2 give a resultant of
    ''' (10+20)*2/2 = 30. Only absolute offsets reach SZ_LineLoad, so the side of P relative to Pc
    ''' is not passed on.
    ''' </summary>
    Function DZ_StripLoad(ByVal q1 As Dpoint, ByVal q2 As Dpoint, _
                          ByVal P1 As Dpoint, ByVal P2 As Dpoint, ByVal P As Dpoint, ByVal v As Double, ByVal IsSurface As Boolean) As Double
        Dim Pc_x As Double
        Dim Pc_y As Double
        '   Inputs
        '   q1 is at p1 (q1_x,q1_y)
        '   q2 is at p2 (q2_x,q2_y)

        Dim qcAve_x As Double
        Dim qcAve_y As Double
        Dim LoadAve As Double

        Dim dx12 As Double
        Dim dy12 As Double
        Dim dr As Double
        Dim Dy As Double
        Dim dx As Double

        'observe rotor reference frame, x points i the direction of the wall
        'y points away from the wall inside of the circle

        'x point of application
        'Zero load case
        DZ_StripLoad = 0
        Try
            dx12 = P2.X - P1.X
            dy12 = P2.Y - P1.Y

            dr = (dx12 ^ 2 + dy12 ^ 2) ^ 0.5

            qcAve_x = (q1.X + q2.X) * dr / 2
            qcAve_y = (q1.Y + q2.Y) * dr / 2
            ' A zero resultant would divide by zero in the lever-arm formula, so the segment
            ' midpoint is used instead.
            If qcAve_x = 0 Then
                Pc_x = (P1.X + P2.X) / 2
            Else
                Pc_x = P1.X + q1.X * dr / qcAve_x * dx12 / 2 + (q2.X - q1.X) * dr / qcAve_x * dx12 / 3
            End If

            If qcAve_y = 0 Then
                Pc_y = (P1.Y + P2.Y) / 2
            Else
                Pc_y = P1.Y + q1.Y * dr / qcAve_y * dy12 / 2 + (q2.Y - q1.Y) * dr / qcAve_y * dy12 / 3
            End If
            'point of application
            'Constant loadAve applied at Pc giving qcAve

            'next get qcAve in vertical coordinates qcAve_x+qcAve_y
            'this will be applied normally and is an interior pressure wrt the soil mass

            Dy = Math.Abs(Pc_y - P.Y)
            dx = Math.Abs(P.X - Pc_x)
            Dim Sx As Double
            If P.X >= Pc_x Then Sx = 1 Else Sx = -1

            Return SZ_LineLoad(qcAve_x, qcAve_y, v, Dy, dx, IsSurface)
        Catch
            DZ_StripLoad = 0
        End Try

    End Function

    ''' <summary>
    ''' Adds the factored pressure of each on-wall strip surcharge active in stage MyN whose
    ''' WallIndex equals Windex to the node pressures QpresI and QpresJ. The values are added to
    ''' whatever is already stored, so callers reset them first. Factor text is appended to
    ''' EchoString.
    ''' </summary>
    Sub Calculate_WallSurcharges(ByVal MyN As Integer, ByRef MyW As Wall, ByRef MySt As Stage, ByVal Windex As Integer, ByRef DS As DesignSection, _
                                 ByRef TempUserCode As General_SoilCode, ByRef SoilCase1 As Integer, ByRef EchoString As String, ByRef DR_Side As Integer, _
                                 ByRef UseStandardFactorB As Boolean, ByRef StandardFactor As Double)
        '   MyN is the number of the stage being calculated
        '   DS is the DesignSection being calculated
        '   MyW is the wall inqestion
        '   -if we are interested in the total load from the surcharges the Windex=int64.MaxValue

        'we are interested in only only SZ_surcharges that are on the wall
        'This procedure is designed to return the loadwhich is must be added to
        'the existing line loads on the wall
        'Note provides means to find applied pressures for multiple surcharges anywhere

        'check whether the surcharges is on the wall and active
        'then find the stip edges
        'store the indexes in iBE

        '    stores a set strip of a two of info at x=i
        'then assume that qX along the strip varies with y as
        '   q_i(y)=slope*y+intercept
        'then distribute the load between all nodes between the points i, and iSZ
        'after distribution remove  the loading all nodes
        'remove the entire load at yi, leave the load at yi+1

        'Outputs
        '   modfies  MyW.QpresI(18,MyN)
        '   modfies  MyW.QpresJ(18,MyN)
        'it adjusts the line load numbers to indicate the distributed load due to the
        'surcharge
        'Now run a loop through each surcharge that is applied on the wall
        Dim j As Integer

        Dim ii As Integer
        Dim iie As Integer
        Dim iib As Integer
        Dim ij As Integer
        Dim iSB As Integer
        Dim sr As Integer
        Dim qj As Integer
        Dim LFp As Double = 1.0
        Dim mTemp As String
        Dim mSet As String

        Dim Iheader As String
        'now reinitialize and compile line loads from the surcharges

        Try
            ' With no surcharge array, GetUpperBound throws and the routine only writes a message.
            qj = DS.Surcharges.GetUpperBound(0)

        Catch e As Exception
            MyScratch.WriteMSG("            No Surcharges exist")
            Exit Sub
        End Try

        Iheader = vbTab & vbTab
        ' VB evaluates the For limit once, so reusing qj further down as an end selector does not
        ' change how many surcharges are visited.
        For iSB = 0 To qj
            LFp = 1.0

            'evaluate the load if the surcharge is on_the_wall
            If DS.Surcharges(iSB).IsOnWall And DS.Surcharges(iSB).IsActive(MyN) Then


                'Calculate the load on the wall arising from all the surcharges located on that wall
                If DS.Surcharges(iSB).WallIndex = Windex Then

                    'handle the multiple soil code case here
                    mTemp = ""
                    LFp = LoadFactor_StripSurcharge(MyN, DS.Surcharges(iSB), iSB, DS, MySt, TempUserCode, SoilCase1, mTemp, DR_Side, UseStandardFactorB, StandardFactor, Iheader)

                    EchoString = EchoString + mTemp
                    'find iBE is the Index of the depth of action of the strip
                    'this is the depth of the beginning of the action of the strip depth
                    iib = Find_iAtEL(MyW, DS.Surcharges(iSB).Z(0, MyN))
                    iie = Find_iAtEL(MyW, DS.Surcharges(iSB).Z(1, MyN))
                    MyScratch.WriteMSG(Iheader & mTemp)
                    MyScratch.WriteMSG(Iheader & "Load Factor: LF= " & LFp)


                    ' An elevation not found on the wall ends the whole routine. Surcharges
                    ' already processed keep their added pressure and later ones are skipped.
                    If iib = -1 Or iie = -1 Then Exit Sub
                    'next find the depth of the terminus of the strip load
                    'get it originally in terms of absolute depth

                    'next find the isz index is the index of the terminus
                    'if the wall elevations then negative loads are problema
                    'the conumeration is always from + to negative
                    '**SO largest node always has smaller number value
                    'begin node always has larger value

                    'solve the problem of both loads at two different elevations

                    'make sure we are linear interpolating (need to solve this
                    'problem with the positive and negative thing

                    'the beginning of the thing has the largest number
                    If DS.Surcharges(iSB).Z(0, MyN) >= DS.Surcharges(iSB).Z(1, MyN) Then
                        sr = 0
                        qj = 1
                    Else
                        sr = 1
                        qj = 0
                    End If

                    ' Equal nodes are widened to the next node so the slope denominator is not
                    ' zero. The swap keeps iib as the lower index.
                    If iib = iie Then iie = iib + 1
                    If iib > iie Then
                        ii = iib
                        iib = iie
                        iie = ii
                    End If



                    'find the slowpz in terms of absolute depth
                    Dim slowpz As Double
                    'find the slope from iB to iI
                    slowpz = (DS.Surcharges(iSB).qX(qj, MyN) - DS.Surcharges(iSB).qX(sr, MyN)) / (MyW.EL(iib) - MyW.EL(iie))

                    MyScratch.WriteMSG(Iheader & "Pressure slope for load " & ii & ": Mq" & ii & "= " & slowpz & vbCrLf)
                    'and assign the linear loads
                    For ii = iib To iie
                        'Calculate the qpres at wall assuming a linear relationship
                        MyW.QpresI(ii, MyN) = MyW.QpresI(ii, MyN) + LFp * (DS.Surcharges(iSB).qX(sr, MyN) + slowpz * (MyW.EL(iib) - MyW.EL(ii)))
                        MyW.QpresJ(ii, MyN) = MyW.QpresJ(ii, MyN) + LFp * (DS.Surcharges(iSB).qX(sr, MyN) + slowpz * (MyW.EL(iib) - MyW.EL(ii)))
                    Next ii

                    'now subtract the original qpres from the line loads
                    MyW.QpresI(iib, MyN) = MyW.QpresI(iib, MyN) - DS.Surcharges(iSB).qX(sr, MyN) * LFp
                    MyW.QpresJ(iie, MyN) = MyW.QpresJ(iie, MyN) - DS.Surcharges(iSB).qX(qj, MyN) * LFp
                End If    'on the correct wall
            End If
        Next iSB

    End Sub

    ''' <summary>
    ''' With one wall every surcharge gets index 0. With two walls and the right wall in use,
    ''' surcharges not on a wall are classed by both X ends: left of wall 0 gives 0, between the
    ''' walls gives -1, beyond wall 1 gives +1. A surcharge matching none of these keeps its
    ''' previous index. Other wall counts change nothing.
    ''' </summary>
    Sub Surcharge_WallIndexes(ByRef S() As Surcharge, ByRef MyW() As Wall, ByVal UseRwall As Boolean)
        'this code analyses whether a surcharge defined on one wall is actually on the other wall
        Dim ub As Integer
        Dim ud As Integer
        Dim i As Integer
        Dim WallN As Integer
        Dim j As Integer

        WallN = MyW.GetUpperBound(0)
        Try
            j = S.GetUpperBound(0)
            If WallN = 0 Then
                For i = 0 To j
                    'always set the wall index as 0
                    S(i).WallIndex = 0

                Next i
            ElseIf WallN = 1 And UseRwall Then
                'run through all the surcharges and
                'check each of their locations compared to the wall

                For i = 0 To j
                    If Not S(i).IsOnWall Then
                        If S(i).X(0) <= MyW(0).X And S(i).X(1) <= MyW(0).X Then
                            S(i).WallIndex = 0
                        ElseIf S(i).X(0) >= MyW(0).X + MyW(0).W * 0.75 And S(i).X(1) <= MyW(1).X Then
                            S(i).WallIndex = -1
                        ElseIf S(i).X(0) >= MyW(1).X + MyW(1).W * 0.75 And S(i).X(1) >= MyW(1).X + MyW(1).W Then
                            S(i).WallIndex = +1
                        End If
                    End If
                Next i
            End If
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Same classification as Surcharge_WallIndexes but using the single X of a line load. Here
    ''' "between" needs X to be past the full width of wall 0.
    ''' </summary>
    Sub LineLoad_WallIndexes(ByRef S() As LineLoad, ByRef MyW() As Wall, ByVal UseRwall As Boolean)
        'this code analyses whether a surcharge defined on one wall is actually on the other wall
        Dim ub As Integer
        Dim ud As Integer
        Dim i As Integer
        Dim WallN As Integer
        Dim j As Integer

        WallN = MyW.GetUpperBound(0)
        Try
            j = S.GetUpperBound(0)
            If WallN = 0 Then
                For i = 0 To j
                    'always set the wall index as 0
                    S(i).WallIndex = 0

                Next i
            ElseIf WallN = 1 And UseRwall Then
                'run through all the surcharges and
                'check each of their locations compared to the wall

                For i = 0 To j
                    If Not S(i).IsOnWall Then
                        If S(i).X <= MyW(0).X Then
                            S(i).WallIndex = 0
                        ElseIf S(i).X > MyW(0).X + MyW(0).W And S(i).X <= MyW(1).X Then
                            S(i).WallIndex = -1
                        ElseIf S(i).X >= MyW(1).X + MyW(1).W And S(i).X >= MyW(1).X + MyW(1).W Then
                            S(i).WallIndex = +1
                        End If
                    End If
                Next i
            End If
        Catch ex As Exception

        End Try


    End Sub

    ''' <summary>
    ''' Builds a one-case soil code for stage i in tempUserCode. It defaults to SoilCodes(0).S(0),
    ''' which is replaced by the stage's own code and case, or by user code SoilCodeIndex1 when
    ''' multiple codes are used. In the default path Name and PileR keep their previous contents.
    ''' </summary>
    Sub Return_TempUserCode(ByRef i As Integer, ByRef DS As DesignSection, ByRef SoilCodeIndex1 As Integer, ByRef tempUserCode As General_SoilCode)

        'some of the procedure calls want user definded soil codes, that are not listed
        'thus the second name value must be filled in

        'Evaluate the user defined parameters from the auxialry parameters

        'first assign the first soil code to the Tempusercode, then MODIFY the parameters
        'that are actually available

        'Note - the first name  option is the first option available
        'replace the namevalue andthe user code name with the descriptor
        'these
        ReDim tempUserCode.S(0)
        tempUserCode.S(0) = SoilCodes(0).S(0)
        If DS.Stages(i).SoilCode_Use And Not DS.Stages(i).UseMultipleCodes Then
            'check whether to use a genericQSoilCode name for the solution, or whether to find the real soil code
            tempUserCode.Name = SoilCodes(DS.Stages(i).SoilCode_Index).Name
            tempUserCode.S(0) = SoilCodes(DS.Stages(i).SoilCode_Index).S(DS.Stages(i).SoilCode_Case)

            'replace the pile resistance information
            Dim ij As Integer
            Dim ik As Integer
            Try
                ij = SoilCodes(DS.Stages(i).SoilCode_Index).PileR.GetUpperBound(0)
                ReDim tempUserCode.PileR(ij)
                For ik = 0 To ij
                    tempUserCode.PileR(ik) = New PileResistanceFactors(SoilCodes(DS.Stages(i).SoilCode_Index).PileR(ik).GammaB.GetUpperBound(0))
                    tempUserCode.PileR(ik) = SoilCodes(DS.Stages(i).SoilCode_Index).PileR(ik)
                Next ik
            Catch ex As Exception
            End Try

        ElseIf DS.Stages(i).UseMultipleCodes And DS.Stages(i).Mult_Codes(SoilCodeIndex1) Then
            tempUserCode.S(0) = UserSoilCodes(SoilCodeIndex1).S(0)
            Try


                'the code we are using is in addition a standard case, just contains extra info
                'in the executive code panel on the pile resistance
                'take care
                tempUserCode.S(0).F_LPfavor = 1

                'replace the pile resistance information
                Dim ij As Integer
                Dim ik As Integer

                ij = UserSoilCodes(SoilCodeIndex1).PileR.GetUpperBound(0)

                tempUserCode.Name = UserSoilCodes(SoilCodeIndex1).Name
                ReDim tempUserCode.PileR(ij)
                For ik = 0 To ij
                    tempUserCode.PileR(ik) = New PileResistanceFactors(UserSoilCodes(SoilCodeIndex1).PileR(ik).GammaB.GetUpperBound(0))
                    tempUserCode.PileR(ik) = UserSoilCodes(SoilCodeIndex1).PileR(ik)
                Next ik
            Catch ex As Exception
            End Try

        End If
    End Sub
    ''' <summary>
    ''' Returns the first index set in stage 0's Mult_Codes. 0 is returned both for code 0 and when
    ''' no code is set, multiple codes are off, or an error occurs.
    ''' </summary>
    Function Return_CurrentUserSoilCode(ByRef DS As DesignSection) As Integer
        'this function  checks to see whether the designsection uses user defined soil codes
        'and returns the index of the soil code that will be evalated
        Dim qj As Integer

        'set the default value as 0
        qj = 0

        Try
            If DS.Stages(0).UseMultipleCodes Then
                'find the index of the soil code we are using
                Dim i As Integer

                For i = 0 To DS.Stages(0).Mult_Codes.GetUpperBound(0)
                    'if the userSoilCodeise to true, then set the current soil code to the
                    'i value
                    If DS.Stages(0).Mult_Codes(i) Then
                        qj = i
                        GoTo cleanup
                    End If
                Next i
            End If
        Catch ex As Exception
        End Try
cleanup:
        Return qj
    End Function
    ''' <summary>
    ''' Copies stage 0's Mult_Codes to every later stage. ReDim without Preserve clears
    ''' Mult_CodesIsIncluded to False on each stage, sized to the user code count.
    ''' </summary>
    Sub PassZeroStageMultipleCodeSettingsToAllStages(ByRef DS As DesignSection)
        Dim Maxi As Integer

        Maxi = DS.Stages.GetUpperBound(0)

        Try
            Dim i As Integer
            Dim j As Integer
            Dim Usercodemaxi As Integer
            Dim Usercodemaxj As Integer


            Usercodemaxi = DS.Stages(0).Mult_Codes.GetUpperBound(0)
            Usercodemaxj = UserSoilCodes.GetUpperBound(0)

            ReDim DS.Stages(0).Mult_CodesIsIncluded(Usercodemaxj)
            ' With a single stage only stage 0's Mult_CodesIsIncluded is cleared.
            If Maxi >= 1 Then
                For i = 0 To Maxi
                    ReDim DS.Stages(i).Mult_CodesIsIncluded(Usercodemaxj)
                    ' Stage 0 is the source, so its Mult_Codes must not be redimensioned.
                    If i >= 1 Then ReDim DS.Stages(i).Mult_Codes(Usercodemaxi)
                    For j = 0 To Usercodemaxi
                        DS.Stages(i).Mult_Codes(j) = DS.Stages(0).Mult_Codes(j)

                    Next j
                Next i

                'set the rightwallvalues
                If DS.UseRightWall Then
                    ReDim DS.StagesR(0).Mult_CodesIsIncluded(Usercodemaxj)
                    'pick ou the value from DS
                    For i = 0 To DS.StagesR.GetUpperBound(0)
                        ReDim DS.StagesR(i).Mult_CodesIsIncluded(Usercodemaxj)
                        ReDim DS.StagesR(i).Mult_Codes(Usercodemaxi)
                        For j = 0 To Usercodemaxi
                            DS.StagesR(i).Mult_Codes(j) = DS.Stages(0).Mult_Codes(j)

                        Next j
                    Next i

                End If
            End If
        Catch ex As Exception

        End Try

    End Sub

#End Region

End Module
