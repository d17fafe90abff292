' Adjusts a grid of GroundWaterPoint nodes around an RT_Wall and turns the nodal u values into
' pressures along the wall. Third_Round_Refine_GW_RT_Wal and Fourth_Round_CheckCF_ATline1 move
' nodes onto the water or surface line and onto R's horizontal segment, and set their DefinedHead,
' ClosedFlow and IsActive flags and I/J neighbour indices. Set_DefaultFlowBoundaries_RT_Wall sets
' those flags on the grid's outer edges and on nodes with an OnWallIndex. U_Wall_FlowNet_RT
' evaluates U_Point_FlowNet_RT_Wall at every point of R.RL, which reads only ClosedFlow nodes of
' ST.Pwp. It then fills gaps with Refine_RT_U_wall and copies the results into MyW.WpresL or
' MyW.WpresR.
Imports System.Data.OleDb
Imports NORNETO.ModMain

Partial Module MODwater

    ''' <summary>
    ''' Works in three passes over Pw: snap one node per column to the lower of the water and
    ''' surface lines, move one node onto the R edge at GWT.Z(MyN), then add closed-flow nodes along
    ''' R's horizontal segment. Ny_A(i) receives the row of the snapped node in column i and keeps
    ''' its old value for columns without a crossing.
    ''' </summary>
    Public Sub Third_Round_Refine_GW_RT_Wal(ByVal MyN As Integer, ByRef R As RT_Wall, ByRef MyW As ModMain.Wall, ByRef Pw(,) As GroundWaterPoint, ByRef MyST As Stage, ByRef GWT As GroundWater, ByRef Ny_A() As Integer)
        Dim i, j, k, li_S As Integer
        Dim xgeo1 As Double
        Dim xgeo2 As Double
        Dim x1, x2, y1, y2, ySur As Double
        Dim lbX, ubX, lbY, ubY As Integer
        Dim Fch As Boolean
        Lbx = 0
        ubX = Pw.GetUpperBound(0)

        Lby = 0
        ubY = Pw.GetUpperBound(1)
        'Looks for intersection between water profile and surface profile and set point closer to it to intersection point


        For i = 0 To ubX
            ' Each pair of rows (j, j+1) is tested. The crossing test assumes that Y falls as j
            ' grows in every column.
            For j = 0 To ubY - 1
                y1 = Pw(i, j).Y
                y2 = Pw(i, j + 1).Y
                ' The reference level is the lower of Y_water and Y_Surface, both taken at the
                ' upper node's X.
                ySur = Y_water(MyN, GWT, Pw(i, j).X, MyST.SurfaceR(0).X)
                ySur = Math.Min(ySur, Y_Surface(MyN, Pw(i, j).X, MyST, MyW))

                If y1 >= ySur And ySur >= y2 Then
                    x1 = y1 - ySur
                    x2 = ySur - y2
                    ' The nearer of the two nodes is snapped. Example: y1 = 10, y2 = 8, ySur = 9.4
                    ' gives x1 = 0.6 and x2 = 1.4, so node j moves to 9.4. On a tie, node j+1 is
                    ' moved.
                    If x1 < x2 Then
                        Pw(i, j).Y = ySur
                        Pw(i, j).DefinedHead = True
                        Pw(i, j).Ho = ySur
                        Pw(i, j).H = ySur
                        Ny_A(i) = j
                    Else
                        Pw(i, j + 1).Y = ySur
                        Pw(i, j + 1).DefinedHead = True
                        Pw(i, j + 1).Ho = ySur
                        Pw(i, j + 1).H = ySur
                        Ny_A(i) = j + 1
                    End If
                    ' Leaves only the row loop, so each column is snapped at its first crossing
                    ' from the top and the next column is still scanned.
                    Exit For
                End If
            Next
        Next
        'check for point constant definedHead at line1 R
        y1 = GWT.Z(MyN)
        y2 = GWT.Zexc(MyN)

        ' The Boolean result is stored but not used. xgeo1 is taken as the left X limit of R at
        ' elevation y1.
        Fch = MOD_RT_WALL.Find_RT_Xlimits_AtEL(R, y1, xgeo1, xgeo2)
        For j = 0 To Pw.GetUpperBound(1)
            ' Exact Double comparison. Only a row whose column-0 node already sits exactly at
            ' GWT.Z(MyN), such as one snapped above, is considered.
            If Pw(0, j).Y = y1 Then
                For i = 0 To ubX - 1
                    ' The first node to the right of xgeo1 in that row is pulled onto xgeo1 and
                    ' given a defined head of y1. The GoTo then ends both loops, so at most one
                    ' node is moved.
                    If Pw(i, j).X < xgeo1 And Pw(i + 1, j).X > xgeo1 Then

                        Pw(i + 1, j).X = xgeo1
                        Pw(i + 1, j).Y = y1
                        Pw(i + 1, j).DefinedHead = True
                        Pw(i + 1, j).Ho = y1
                        Pw(i + 1, j).H = y1
                        Pw(i + 1, j).IsActive = True
                        GoTo buscar_fuga
                    End If
                Next
            End If
        Next
buscar_fuga:
        ' Runs only when R's segment from point 1 to point 2 is horizontal, has nonzero length,
        ' and ends to the right of MyW.X.
        If (R.x(1) <> R.x(2)) And R.y(1) = R.y(2) And R.x(2) > MyW.X Then
            For i = 0 To ubX
                ' Rows are scanned from the bottom up. A node matches when it lies below R.y(1)
                ' and the node in row j-1 lies above it, so in a column where Y falls with j, only
                ' the node just under the segment qualifies.
                For j = ubY To 1 Step -1
                    If Pw(i, j).X > R.x(1) And Pw(i, j).X < R.x(2) Then
                        If Pw(i, j).Y < R.y(1) And Pw(i, j - 1).Y > R.y(1) Then

                            ' Nodes that are already active keep their position and flags.
                            If Pw(i, j).IsActive = False Then
                                Pw(i, j).IsActive = True
                                Pw(i, j).Y = R.y(1)
                                Pw(i, j).ClosedFlow = True
                                Pw(i, j).DefinedHead = False
                                Pw(i, j).Ho = GWT.Z(MyN)
                                Pw(i, j).H = GWT.Z(MyN)
                                ReDim Preserve Pw(i, j).I(2), Pw(i, j).J(2)
                                Pw(i, j).I(0) = i + 1
                                Pw(i, j).I(1) = i
                                Pw(i, j).I(2) = i - 1
                                Pw(i, j).J(0) = j
                                Pw(i, j).J(1) = j - 1
                                Pw(i, j).J(2) = j
                                Pw(i, j).IsAboveGWT = False


                            End If
                        End If
                    End If
                Next
            Next
        End If
    End Sub

    ''' <summary>
    ''' Does nothing unless R's segment 1–2 is horizontal, has nonzero length, and ends right of
    ''' MyW.X. The first sweep sets flags and boundary types node by node. The second sweep repairs
    ''' closed-flow nodes that sit at or above their upper neighbour.
    ''' </summary>
    Public Sub Fourth_Round_CheckCF_ATline1(ByVal MyN As Integer, ByRef R As RT_Wall, ByRef MyW As ModMain.Wall, ByRef Pw(,) As GroundWaterPoint, ByRef MyST As Stage, ByRef GWT As GroundWater)
        Dim i, j As Integer
        Dim ubGeo1, ubGeo2, ubY, lbY, a_iB, a_jB, a_iU, a_jU As Integer
        Dim Ly, Lx, Rx, Ry, Exc_x, hp, Y_p, X_p As Double
        Dim Fch_1 As Boolean
        Dim RT_POS As Integer
        ubGeo1 = Pw.GetUpperBound(0)
        lbY = 0
        ubY = Pw.GetUpperBound(1)

        If (R.x(1) <> R.x(2)) And R.y(1) = R.y(2) And MyW.X < R.x(2) Then

            For i = 0 To ubGeo1
                For j = 0 To ubY
                    ' Closed-flow nodes lying exactly on the segment, strictly between its ends,
                    ' get boundary type 1.
                    If Pw(i, j).ClosedFlow = True And Pw(i, j).Y = R.y(1) And Pw(i, j).X > R.x(1) And Pw(i, j).X < R.x(2) Then
                        Pw(i, j).IsActive = True
                        Set_StandardGWTboundary_RT_Wall(R, Pw, i, j, 1)
                        a_iU = Pw(i, j).I(2)
                        a_jU = Pw(i, j).J(2)
                        ' If the neighbour recorded in I(2)/J(2) is not an active closed-flow
                        ' node, the link is redirected to the node above, (i, j-1).
                        If Pw(a_iU, a_jU).ClosedFlow = False Or Pw(a_iU, a_jU).IsActive = False Then
                            Pw(i, j).I(2) = i
                            Pw(i, j).J(2) = j - 1
                        End If
                        Pw(i, j).Ho = GWT.Z(MyN)
                        Pw(i, j).Hp = GWT.Z(MyN)
                    ElseIf Math.Round(Pw(i, j).X, 6) = Math.Round(R.x(2), 6) And Math.Round(Pw(i, j).Y, 6) = Math.Round(R.y(2), 6) Then

                        Pw(i, j).ClosedFlow = True
                        Pw(i, j).IsActive = True
                        Pw(i, j).Ho = GWT.Z(MyN)
                        Pw(i, j).H = GWT.Z(MyN)

                        ReDim Preserve Pw(i, j).I(1), Pw(i, j).J(2)
                        Pw(i, j).I(0) = i
                        Pw(i, j).I(1) = i + 1
                        Pw(i, j).J(0) = j - 1
                        Pw(i, j).J(1) = j

                        Set_StandardGWTboundary_RT_Wall(R, Pw, i, j, 12)

                    End If


                    ' Any node above the higher of GWT.Z and GWT.Zexc is switched off, whatever
                    ' the branches above did to it.
                    If Pw(i, j).Y > Math.Max(GWT.Z(MyN), GWT.Zexc(MyN)) Then Pw(i, j).IsActive = False

                    ' Lx and Rx are the wall's X limits at this node's elevation. When no limits
                    ' are found, the next block is skipped.
                    Fch_1 = MOD_RT_WALL.Find_RT_Xlimits_AtEL(R, Pw(i, j).Y, Lx, Rx)

                    If Fch_1 = True Then
                        RT_POS = MOD_RT_WALL.Detect_RT_Wall_POS(R, Pw(i, j).X, Pw(i, j).Y)

                        'left point
                        If i > 0 Then
                            ' When Detect_RT_Wall_POS returns 0, the left neighbour lies left of
                            ' Lx, the node is not in row 0, and it is above R.y(2), the node is
                            ' moved onto Lx and made a closed-flow boundary of type 7.
                            If RT_POS = 0 And Pw(i - 1, j).X < Lx And j >= 1 Then
                                If Pw(i, j).Y > R.y(2) Then
                                    Pw(i, j).X = Lx
                                    Set_StandardGWTboundary_RT_Wall(R, Pw, i, j, 7)
                                    Pw(i, j).ClosedFlow = True
                                    Pw(i, j).IsActive = True
                                End If

                            End If
                        End If

                        If Pw(i, j).X <= Lx Then
                            ' Only an exact match with GWT.Z qualifies. The Y assignment leaves Y
                            ' unchanged and only fixes the head.
                            If Pw(i, j).Y = GWT.Z(MyN) Then
                                Pw(i, j).Y = GWT.Z(MyN)
                                Pw(i, j).Ho = GWT.Z(MyN)
                                Pw(i, j).H = GWT.Z(MyN)
                                Pw(i, j).DefinedHead = True
                                Pw(i, j).ClosedFlow = False
                            End If

                            'left limit
                            If RT_POS < 0 And Pw(i, j).DefinedHead = False Then
                                If Pw(i, j).Y < GWT.Z(MyN) Then
                                    Pw(i, j).IsActive = True
                                    Try
                                        ubGeo2 = Pw(i, j).I.GetUpperBound(0)
                                        ubGeo2 = ubGeo2
                                    Catch ex As Exception
                                        Set_StandardGWTboundary(Pw, i, j, 0)
                                    End Try
                                End If
                            End If
                        End If

                        'right point
                        If Pw(i, j).X >= Rx Then
                            Pw(i, j).Y = GWT.Zexc(MyN)
                            Pw(i, j).Ho = GWT.Zexc(MyN)
                            Pw(i, j).H = GWT.Zexc(MyN)
                            Pw(i, j).DefinedHead = True
                            Pw(i, j).ClosedFlow = False
                        End If
                    End If
                    ' The limits are recomputed because the block above may have moved Y.
                    Fch_1 = MOD_RT_WALL.Find_RT_Xlimits_AtEL(R, Pw(i, j).Y, Lx, Rx)
                    If Pw(i, j).Y > R.y(2) And Fch_1 = True Then
                        If Pw(i, j).ClosedFlow = True And i < Pw.GetUpperBound(0) And i > 0 Then
                            ' An I(2) of 0 counts as unset and is pointed at the diagonal node
                            ' (i+1, j+1). Nodes in the first and last columns are excluded.
                            If Pw(i, j).I(2) = 0 Then 'it is a clean bed element
                                Pw(i, j).I(2) = i + 1
                                Pw(i, j).J(2) = j + 1
                            End If

                        Else

                            ' Inactive nodes left of the wall and below GWT.Z are activated with
                            ' the standard type 0 boundary. Nodes in row 0 or column 0 are
                            ' skipped.
                            If Pw(i, j).X < Lx Then
                                If Pw(i, j).IsActive = False And Pw(i, j).Y < GWT.Z(MyN) Then
                                    If i > 0 And j > 0 Then
                                        Pw(i, j).IsActive = True
                                        Set_StandardGWTboundary(Pw, i, j, 0)
                                        i = i
                                    End If
                                End If
                            End If
                        End If
                    End If

                Next
            Next
            i = i

            For i = 0 To ubGeo1
                ' Runs bottom-up from row ubY-1 to row 2, so both j-1 and j+1 stay inside the
                ' grid.
                For j = ubY - 1 To 2 Step -1

                    ' Picks an inactive closed-flow node whose upper neighbour is active and whose
                    ' Y is not below that neighbour's Y.
                    If Pw(i, j).IsActive = False And Pw(i, j - 1).IsActive = True And Pw(i, j).ClosedFlow = True Then
                        If Pw(i, j).Y >= Pw(i, j - 1).Y And Pw(i, j).X < R.x(2) Then
                            ' The node is moved to the midpoint of its two vertical neighbours.
                            ' Example: (1, 5) above and (1, 3) below place it at (1, 4).
                            Pw(i, j).Y = (Pw(i, j - 1).Y + Pw(i, j + 1).Y) / 2
                            Pw(i, j).X = (Pw(i, j - 1).X + Pw(i, j + 1).X) / 2
                            Set_StandardGWTboundary(Pw, i, j, 0)
                            Pw(i, j).ClosedFlow = False
                            Pw(i, j).IsActive = True
                            If Pw(i, j).X < R.x(2) Then
                                Pw(i, j).IsAboveGWT = False
                                Pw(i, j).Ho = GWT.Z(MyN)
                                Pw(i, j).H = GWT.Z(MyN)
                            End If

                            ' The node below takes over the closed-flow role with boundary type 1,
                            ' while node j becomes an ordinary active node.
                            Set_StandardGWTboundary(Pw, i, j + 1, 1)

                            a_iU = Pw(i, j).I(0)
                            a_jU = Pw(i, j).J(0)
                            ' If the first linked neighbour is not an active closed-flow node, the
                            ' link is shifted one column right and one row up.
                            If Pw(a_iU, a_jU).ClosedFlow = False Or Pw(a_iU, a_jU).IsActive = False Then

                                Pw(i, j).I(0) = a_iU + 1
                                Pw(i, j).J(0) = a_jU - 1
                            End If

                            Pw(i, j + 1).ClosedFlow = True
                            Pw(i, j + 1).IsActive = True
                            If Pw(i, j).X < R.x(2) Then
                                Pw(i, j + 1).IsAboveGWT = False
                                Pw(i, j + 1).Ho = GWT.Z(MyN)
                                Pw(i, j + 1).H = GWT.Z(MyN)
                            End If


                            i = i

                        End If
                    End If
                Next
            Next
        End If

    End Sub

    ''' <summary>
    ''' Sets default heads and boundary types on interior nodes that carry an OnWallIndex and on the
    ''' left, right and bottom edges. Which side gets defined heads depends on whether GWT.Z is at
    ''' or above GWT.Zexc.
    ''' </summary>
    Public Sub Set_DefaultFlowBoundaries_RT_Wall(ByVal MyN As Integer, ByRef R As RT_Wall, ByRef MyW As ModMain.Wall, ByRef MyST As Stage, ByRef Pw(,) As GroundWaterPoint, ByRef GWT As GroundWater, ByVal nxW1 As Integer, ByVal nxW2 As Integer, ByVal nyW As Integer)

        Dim ubX, ubY, i, j As Integer
        Dim hR, ubh As Double
        ubX = Pw.GetUpperBound(0)
        ubY = Pw.GetUpperBound(1)
        Dim yD As Double = GWT.Z(MyN)
        Dim yL As Double = GWT.Zexc(MyN)
        ' xD is the dividing X between the GWT.Z side and the GWT.Zexc side. When R's segment is
        ' horizontal it is pushed right to R.x(2) if that is larger.
        Dim xD As Double = MyW.X
        xD = MyW.X
        If R.y(1) = R.y(2) Then
            xD = Math.Max(xD, R.x(2))
        End If
        'right dam
        For i = 1 To ubX - 1
            For j = 1 To ubY - 1
                ' Only nodes not on the outer edges are checked here, and the OnWallIndex value is
                ' passed on as the boundary type.
                If Pw(i, j).OnWallIndex >= 1 Then
                    Set_StandardGWTboundary_RT_Wall(R, Pw, i, j, Pw(i, j).OnWallIndex)
                    Pw(i, j).ClosedFlow = True
                    ' Index 7 forces the GWT.Z side. Otherwise X decides, so the index-3 test in
                    ' the ElseIf adds nothing beyond X > xD.
                    If Pw(i, j).X <= xD Or Pw(i, j).OnWallIndex = 7 Then
                        hR = GWT.Z(MyN)

                    ElseIf Pw(i, j).X > xD Or Pw(i, j).OnWallIndex = 3 Then
                        hR = GWT.Zexc(MyN)

                    End If
                    ' The head is never set below the node's own Y. Example: with GWT.Z = 10 and Y
                    ' = 12, H and Ho become 12.
                    Pw(i, j).H = Math.Max(hR, Pw(i, j).Y)
                    Pw(i, j).Ho = Pw(i, j).H
                End If
            Next
        Next
        ' When yD >= yL, the left column is fixed at yD and the right column is closed flow at yL,
        ' using type 4 and type 6 at the bottom corner. The Else branch mirrors this with type 2
        ' on the left, type 5 at the corner, and defined heads of yL on the right.
        If yD >= yL Then
            ' Here i is used as the row index over column 0, and every row including the corners
            ' is covered.
            For i = 0 To ubY
                Pw(0, i).DefinedHead = True
                Pw(0, i).ClosedFlow = False
                Pw(0, i).Ho = yD
                Pw(0, i).H = yD
            Next
            For j = 1 To ubY - 1
                Pw(ubX, j).ClosedFlow = True
                Pw(ubX, j).DefinedHead = False
                Pw(ubX, j).Ho = yL
                Pw(ubX, j).H = yL
                Set_StandardGWTboundary(Pw, ubX, j, 4)

            Next
            Pw(ubX, ubY).ClosedFlow = True
            Pw(ubX, ubY).DefinedHead = False
            Pw(ubX, ubY).Ho = yL
            Pw(ubX, ubY).H = yL
            Set_StandardGWTboundary(Pw, ubX, ubY, 6)
            ' Bottom-row nodes become type 1 closed-flow nodes, with head yL right of MyW.X and yD
            ' otherwise.
            For i = 1 To ubX - 1
                Pw(i, ubY).ClosedFlow = True
                Pw(i, ubY).DefinedHead = False
                If Pw(i, ubY).X > MyW.X Then 'nele ubicado a la derecha de MyW
                    Pw(i, ubY).Ho = yL
                    Pw(i, ubY).H = yL

                Else
                    Pw(i, ubY).Ho = yD
                    Pw(i, ubY).H = yD
                End If
                Set_StandardGWTboundary(Pw, i, ubY, 1)
            Next
        Else
            For j = 1 To ubY - 1
                Pw(0, j).DefinedHead = False
                Pw(0, j).ClosedFlow = True
                Pw(0, j).Ho = yD
                Pw(0, j).H = yD

                Set_StandardGWTboundary(Pw, 0, j, 2)

            Next
            Pw(0, ubY).ClosedFlow = True
            Pw(0, ubY).DefinedHead = False
            Pw(0, ubY).Ho = yL
            Pw(0, ubY).H = yL
            Set_StandardGWTboundary(Pw, 0, ubY, 5)

            For i = 0 To ubY
                Pw(ubX, i).ClosedFlow = False
                Pw(ubX, i).DefinedHead = True
                Pw(ubX, i).Ho = yL
                Pw(ubX, i).H = yL
            Next
            For i = 1 To ubX - 1
                Pw(i, ubY).ClosedFlow = True
                Pw(i, ubY).DefinedHead = False
                If Pw(i, ubY).X > MyW.X Then 'nele ubicado a la derecha de MyW
                    Pw(i, ubY).Ho = yL
                    Pw(i, ubY).H = yL
                Else
                    Pw(i, ubY).Ho = yD
                    Pw(i, ubY).H = yD
                End If
                Set_StandardGWTboundary(Pw, i, ubY, 1)
            Next
        End If
    End Sub

    ''' <summary>
    ''' For each line in R.RL, u is computed at every point and stored in up(j, MyN). Gaps below
    ''' water are then filled, and points within the wall's vertical span are copied into MyW.WpresL
    ''' or MyW.WpresR at the wall row found for their elevation.
    ''' </summary>
    Public Sub U_Wall_FlowNet_RT(ByRef MyN As Integer, ByRef R As RT_Wall, ByRef MyW As ModMain.Wall, ByRef ST As Stage, ByRef GWT As GroundWater, ByRef MyUS As Integer, ByRef MyI As MODprojectInfo.ProjectInformation)
        Dim j, i, size As Integer
        Dim ubR, npg As Integer
        ubR = R.RL.GetUpperBound(0)
        Dim L_Wall As Double
        L_Wall = MyW.X
        ' Uses the same split X as Set_DefaultFlowBoundaries_RT_Wall, so points up to R.x(2) use
        ' GWT.Z when R's segment is horizontal.
        If R.y(1) = R.y(2) Then L_Wall = Math.Max(L_Wall, R.x(2))
        Dim YTop, YBottom As Double
        YTop = MyW.Top
        YBottom = MyW.Top - MyW.L
        Dim Lr, Rr, Xg, THETAX, Ytheta As Double

        For i = 0 To ubR
            npg = R.RL(i).xp.GetUpperBound(0)
            For j = 0 To npg

                Try
                    Xg = U_Point_FlowNet_RT_Wall(MyN, R, MyW, ST, L_Wall, ST.Pwp, R.RL(i).xp(j), R.RL(i).yp(j), GWT, MyUS, MyI)
                    R.RL(i).up(j, MyN) = Xg
                Catch ex As Exception
                    Xg = 0
                    R.RL(i).up(j, MyN) = Xg
                End Try


            Next
        Next
        Refine_RT_U_wall(MyN, R, GWT, L_Wall)
        For j = 0 To ubR
            size = R.RL(j).yp.GetUpperBound(0)
            ' Lines whose first and last points share an elevation are not copied to the wall
            ' arrays.
            If R.RL(j).yp(0) = R.RL(j).yp(size) Then Continue For
            Dim a2, a3 As Double
            a2 = R.RL(j).yp(0)
            a3 = R.RL(j).yp(size)
            ' After the swap, a2 is the lower end elevation and a3 the higher one.
            If a2 > a3 Then Mod_Math.SwapValues(a3, a2)
            For npg = 0 To size

                Try
                    If R.RL(j).up(npg, MyN) = 0 Then Continue For
                    If R.RL(j).yp(npg) <= YTop And R.RL(j).yp(npg) >= YBottom Then
                        Ytheta = R.RL(j).yp(npg)
                        ' The end elevations are moved 0.01 inward before the limits lookup, so
                        ' the search is never made at the exact end elevations.
                        If Ytheta = a2 Then
                            Ytheta = Ytheta + 0.01
                        End If
                        If Ytheta = a3 Then
                            Ytheta = Ytheta - 0.01
                        End If
                        If MOD_RT_WALL.Find_RT_Xlimits_AtEL(R, Ytheta, Lr, Rr) = True Then



                            ' THETAX is the middle of the wall section at this elevation. Example:
                            ' Lr = 2 and Rr = 3 give 2.5, so a point at x = 2.1 goes to WpresL.
                            THETAX = (Rr + Lr) * 0.5
                            i = ModMain.Find_iAtEL(MyW, R.RL(j).yp(npg))
                            If i < 0 Then Continue For
                            If R.RL(j).xp(npg) <= THETAX Then
                                MyW.WpresL(i, MyN) = R.RL(j).up(npg, MyN)
                            Else
                                MyW.WpresR(i, MyN) = R.RL(j).up(npg, MyN)
                            End If
                        End If
                    End If
                Catch ex As Exception

                End Try

            Next
        Next

    End Sub

    ''' <summary>
    ''' Returns u at (xP, yP). Above the water line it gives 0, and between the water line and the
    ''' surface it gives a hydrostatic value. Below the surface it derives the value from ClosedFlow
    ''' nodes: an exact node match, then pairs among the four nearest, then vertical pairs anywhere
    ''' in the grid. It returns 0 if none applies.
    ''' </summary>
    Public Function U_Point_FlowNet_RT_Wall(ByVal MyN As Integer, ByRef R As RT_Wall, ByRef MyW As ModMain.Wall, ByRef ST As Stage, ByRef xWall As Double, ByRef Pw(,) As GroundWaterPoint,
                                            ByVal xP As Double, ByVal yP As Double, ByRef gwt As GroundWater, ByVal MyUS As Integer, ByRef MyI As MODprojectInfo.ProjectInformation) As Double

        Dim x1, x2, y1, y2 As Double
        Dim U As Double = 0
        Dim lbX As Integer
        Dim lbY As Integer
        Dim ubX As Integer
        Dim ubY As Integer
        Dim i As Integer
        Dim j As Integer
        Dim C As Integer = -1
        Dim ni() As Integer
        Dim nj() As Integer
        Dim X(), Y() As Double
        Dim D_x() As Double
        Dim D_y() As Double
        Dim U_X() As Double
        Dim NPo, DoPo As Integer

        Dim Yw, Ys As Double
        ubX = Pw.GetUpperBound(0)
        ubY = Pw.GetUpperBound(1)

        Ys = ModMain.Y_Surface(MyN, xP, ST, MyW)

        ' xWall separates the GWT.Z side from the GWT.Zexc side, with xWall itself on the GWT.Z
        ' side.
        If xP <= xWall Then
            Yw = gwt.Z(MyN)

        Else
            Yw = gwt.Zexc(MyN)
        End If

        If yP <= Yw And yP >= Ys Then 'debajo de la linea de agua

            ' Example: Yw = 10, yP = 7, gwt.g = 10 and ConvG = 1 give U = 30.
            U = (Yw - yP) * gwt.g * MyI.ConvG
        ElseIf yP >= Yw Then 'por encima de la presa

            U = 0
        Else
            'Buold nodal matrix
            C = -1
            ' Only ClosedFlow nodes in interior columns and in rows 0 to ubY-1 are collected,
            ' together with their u and their distance to the point.
            For i = 1 To ubX - 1
                For j = 0 To ubY - 1
                    If Pw(i, j).ClosedFlow = True Then
                        C = C + 1
                        ReDim Preserve ni(C), nj(C), X(C), Y(C), D_x(C), U_X(C)
                        ni(C) = i
                        nj(C) = j
                        X(C) = Pw(i, j).X
                        Y(C) = Pw(i, j).Y
                        U_X(C) = Pw(i, j).u
                        D_x(C) = Math.Sqrt(((xP - X(C)) ^ 2) + ((yP - Y(C)) ^ 2))

                    End If
                Next
            Next

            ' A node at exactly the requested coordinates returns its own u.
            For i = 0 To C
                If X(i) = xP And Y(i) = yP Then
                    U = U_X(i)
                    GoTo salir
                End If
            Next

            'search 4 close point


            Dim Np_D(3) As Integer

            Dim D_p(3) As Double

            ' Each pass picks the smallest distance not already chosen. The sentinel 1e6 is the
            ' starting bound, so any node farther away than that is never selected.
            D_p(0) = 1000000.0#
            For i = 0 To C
                If D_x(i) < D_p(0) Then
                    Np_D(0) = i
                    D_p(0) = D_x(i)
                End If
            Next
            D_p(1) = 1000000.0#
            For i = 0 To C
                If D_x(i) < D_p(1) And i <> Np_D(0) Then
                    Np_D(1) = i
                    D_p(1) = D_x(i)
                End If
            Next
            D_p(2) = 1000000.0#
            For i = 0 To C
                If D_x(i) < D_p(2) And i <> Np_D(0) And i <> Np_D(1) Then
                    Np_D(2) = i
                    D_p(2) = D_x(i)
                End If
            Next
            D_p(3) = 1000000.0#
            For i = 0 To C
                If D_x(i) < D_p(3) And i <> Np_D(0) And i <> Np_D(1) And i <> Np_D(2) Then
                    Np_D(3) = i
                    D_p(3) = D_x(i)
                End If
            Next

            For i = 0 To 3
                For j = i + 1 To Np_D.GetUpperBound(0) 'cases 1
                    If X(Np_D(i)) <> X(Np_D(j)) Then
                        Dim m1, m2 As Double
                        m1 = (Y(Np_D(j)) - Y(Np_D(i))) / (X(Np_D(j)) - X(Np_D(i)))
                        m1 = Math.Round(m1, 1)
                        ' The point counts as lying on a pair's line when the slope from node j to
                        ' the point equals the pair's slope after both are rounded to 1 decimal.
                        ' Example: nodes (0,0) and (2,2) with P = (1,1) give 1.0 for both slopes.
                        m2 = (Y(Np_D(j)) - yP) / (X(Np_D(j)) - xP)
                        m2 = Math.Round(m2, 1)
                        If yP <= Math.Max(Y(Np_D(i)), Y(Np_D(j))) And yP >= Math.Min(Y(Np_D(i)), Y(Np_D(j))) Then
                            If m1 = m2 Then

                                U = Mod_Math.Find_VALinBetweenX(xP, X(Np_D(i)), U_X(Np_D(i)), X(Np_D(j)), U_X(Np_D(j)))
                                GoTo salir

                            End If
                        End If
                    Else
                        ' For a vertical pair, xP must equal their X exactly, and the value is
                        ' taken along Y.
                        If X(Np_D(i)) = xP Then
                            If (yP <= Math.Max(Y(Np_D(i)), Y(Np_D(j)))) And (yP >= Math.Min(Y(Np_D(i)), Y(Np_D(j)))) Then
                                U = Mod_Math.Find_VALinBetweenX(yP, Y(Np_D(i)), U_X(Np_D(i)), Y(Np_D(j)), U_X(Np_D(j)))
                                GoTo salir
                            End If
                        End If
                    End If

                Next
            Next
            For i = 0 To 3
                For j = i + 1 To Np_D.GetUpperBound(0) 'cases 2
                    ' The second test only needs P inside the bounding box of a pair. It uses Y
                    ' unless the pair shares a Y, in which case it uses X.
                    If xP <= Math.Max(X(Np_D(i)), X(Np_D(j))) And xP >= Math.Min(X(Np_D(i)), X(Np_D(j))) Then
                        If yP <= Math.Max(Y(Np_D(i)), Y(Np_D(j))) And yP >= Math.Min(Y(Np_D(i)), Y(Np_D(j))) Then
                            If Y(Np_D(i)) <> Y(Np_D(j)) Then
                                U = Mod_Math.Find_VALinBetweenX(yP, Y(Np_D(i)), U_X(Np_D(i)), Y(Np_D(j)), U_X(Np_D(j)))
                                GoTo salir
                            Else
                                U = Mod_Math.Find_VALinBetweenX(xP, X(Np_D(i)), U_X(Np_D(i)), X(Np_D(j)), U_X(Np_D(j)))
                                GoTo salir
                            End If
                        End If
                    End If
                Next
            Next
            'case 4
            For i = 0 To Pw.GetUpperBound(0)
                For j = 0 To Pw.GetUpperBound(1) - 1
                    ' Last resort: any vertical pair of adjacent ClosedFlow nodes in the full
                    ' grid, edge columns included, that brackets yP and shares xP to 3 decimals.
                    If Pw(i, j).ClosedFlow = True And Pw(i, j + 1).ClosedFlow = True Then
                        If yP <= Pw(i, j).Y And yP >= Pw(i, j + 1).Y Then
                            If Pw(i, j).X = Pw(i, j + 1).X Then
                                If Math.Round(xP, 3) = Math.Round(Pw(i, j).X, 3) Then
                                    U = Find_VALinBetweenX(yP, Pw(i, j).Y, Pw(i, j).u, Pw(i, j + 1).Y, Pw(i, j + 1).u)
                                    GoTo salir

                                End If
                            End If
                        End If
                    End If
                Next
            Next

        End If
salir:

        ' U is still 0 when no case matched.
        U_Point_FlowNet_RT_Wall = U
    End Function

    ''' <summary>
    ''' Fills zero entries of up(·, MyN) for points below their water level, where the level is
    ''' GWT.Z or GWT.Zexc chosen by xWall. The nearest earlier and later points on the same line
    ''' that have positive pressure and lie at or below that level are passed to Find_VALinBetweenX.
    ''' The result is never assigned, so the Function returns 0.
    ''' </summary>
    Public Function Refine_RT_U_wall(ByVal MyN As Integer, ByRef R As RT_Wall, ByRef GWT As GroundWater, ByRef xWall As Double) As Double
        Dim xm, i, j, size As Integer
        Dim ubR As Integer
        ubR = R.RL.GetUpperBound(0)
        Dim Yp, x1, x2, y1, y2, v1, v2 As Double
        Dim f1, f2 As Boolean
        For j = 0 To ubR
            size = R.RL(j).xp.GetUpperBound(0)
            For i = 0 To size
                ' Points exactly at xWall use GWT.Z.
                If R.RL(j).xp(i) <= xWall Then
                    Yp = GWT.Z(MyN)
                Else
                    Yp = GWT.Zexc(MyN)

                End If
                If R.RL(j).yp(i) < Yp And R.RL(j).up(i, MyN) = 0 Then


                    f1 = False
                    f2 = False
                    ' Both searches start at i itself, which holds 0 and so never matches, and
                    ' then move outward to the nearest valid point on each side.
                    For xm = i To 0 Step -1

                        If R.RL(j).up(xm, MyN) > 0 And R.RL(j).yp(xm) <= Yp Then
                            y1 = R.RL(j).yp(xm)
                            x1 = R.RL(j).xp(xm)
                            v1 = R.RL(j).up(xm, MyN)
                            f1 = True

                            Exit For
                        End If
                    Next
                    For xm = i To size

                        If R.RL(j).up(xm, MyN) > 0 And R.RL(j).yp(xm) <= Yp Then
                            y2 = R.RL(j).yp(xm)
                            x2 = R.RL(j).xp(xm)

                            v2 = R.RL(j).up(xm, MyN)
                            f2 = True
                            Exit For
                        End If
                    Next
                    ' A point is filled only when a positive pressure is found on both sides.
                    If f1 And f2 Then
                        ' The fill uses elevation unless both neighbours share the same yp, in
                        ' which case it switches to xp.
                        If y1 <> y2 Then
                            R.RL(j).up(i, MyN) = Find_VALinBetweenX(R.RL(j).yp(i), y1, v1, y2, v2)
                        Else
                            R.RL(j).up(i, MyN) = Find_VALinBetweenX(R.RL(j).xp(i), x1, v1, x2, v2)
                        End If
                    End If
                End If
            Next
        Next


    End Function


End Module
