' Builds and refines the finite-difference seepage grid around an RT wall for stage MyN, then
' classifies each node for the flow solution. Pw is a two-dimensional array indexed (column, row),
' with row 0 at the top and rows descending in elevation. Ny_A holds, for each column, the row
' index of the node that sits on the water table. Set_GroundWaterGrid_RT_Wal lays out a
' rectangular mesh and snaps nodes to the water table and the ground surface. It then calls the
' refinement routines in sequence to move nodes onto the wall outline, fix Ny_A, and set the
' IsActive, DefinedHead and ClosedFlow flags before permeabilities are assigned. OnWallIndex comes
' from Detect_RT_Wall_POS: -1 means outside the wall, 0 means inside the body, and other values
' name the face a node lies on.
Imports NORNETO.ModMain

Partial Module MODwater


    ''' <summary>
    ''' Returns the grid through Pw and Ny_A. nxW1 receives the index of the last original column
    ''' left of the wall, and nxW2 receives the first column right of it. The order of calls
    ''' matters: later steps read the flags and Ny_A values set by earlier ones.
    ''' </summary>
    Public Sub Set_GroundWaterGrid_RT_Wal(ByVal MyN As Integer, ByRef R As MOD_RT_WALL.RT_Wall, _
                                          ByRef MyW As Wall, ByRef MyST As Stage, _
                                          ByRef Pw(,) As GroundWaterPoint, ByRef GWT As GroundWater, _
                                          ByRef GRF As GraphSetting, ByRef Ny_A() As Integer, _
                                          ByRef nxW1 As Integer, ByRef nxW2 As Integer, ByRef nyW As Integer, _
                                            ByRef MySoils() As MODsoils.Soil, ByRef tempUserCode As MOD_SoilCodes.General_SoilCode, ByVal MyB As ModBorings.Boring, ByRef DS As MOD_DesignSections.DesignSection, ByRef UseCustomLineMode As Boolean)
        'nxW1 is the number of X divisions to the left of the wall

        '*******************************************************************************
        Dim I, J As Integer
        Dim Nx1, Ny1, IW, nxE1 As Integer
        Dim Sx1, Sx2, Sy1, Sy2, sxw1, sxw2, syw1, syw2 As Double
        Dim MySoil As Soil
        Dim tempInt As Integer

        Dim MyXw As Double

        MyXw = MyW.X
        With R
            ' When outline points 1 and 2 share an elevation, the retained-side/excavation split
            ' used for the water level moves right to x(2) if that lies past the wall X.
            If .y(1) = .y(2) Then MyXw = Math.Max(MyXw, .x(2))
        End With
        'nxE1, numbers of nodes to stay to the left of the No Liner
        'nxE2, numbers of nodes to stay to the right ot R_tt
        'First Find number of Y nodes between Ytop wall and Ybot wall

        '1) Define NyW
        '2) Start from top wall and Fill down to bottom

        'nxw1, numbers of nodes to stay to the left of the Wall
        'first create and array pwG(nxw1 by nyw)
        'second fill the following rectangle from the bottom
        '                 . from "0" to nxw1-1 in x
        '                 . from "0" to nywG-1 in y
        'third, fill the top stripe by defining the wall right end X position


        Dim Ydivs, tempXdivs, tempYdivs As Integer
        Dim Kt As Boolean



        With MyW
            Dim SurfY As Double
            Dim DX_Xl As Double

            Dim minDY As Double

            ' The target spacing is 5 length units, or 1.5 when UnitSystem is 2 or more, and it is
            ' capped at a twentieth of the wall length. For example, L=40 gives 2.
            DX_Xl = 5.0#
            minDY = 5.0#
            If GeneralInfo.UnitSystem >= 2 Then
                DX_Xl = 1.5
                minDY = 1.5
            End If

            minDY = Math.Min(minDY, .L / 20.0#)
            DX_Xl = minDY

            tempInt = MyST.SurfaceL.GetUpperBound(0)

            'Find the Max grade uphill the wall
            SurfY = .Top

            ' SurfY is the highest of the wall top and every left and right surface point, so the
            ' top row of the mesh lies above all ground.
            For I = 0 To tempInt
                SurfY = Math.Max(MyST.SurfaceL(I).Y, SurfY)
            Next

            tempInt = MyST.SurfaceR.GetUpperBound(0)

            For I = 0 To tempInt
                SurfY = Math.Max(MyST.SurfaceR(I).Y, SurfY)
            Next

            ' Each division count uses DX_Xl+1, so the spacing is at least DX_Xl+1; each span must
            ' be at least that wide, or the count is 0 and the following division has a zero
            ' divisor. Example: X=50, Xmin=0, DX_Xl=5 gives Int(50/6)=8 divisions of 6.25.
            tempXdivs = Int((.X - GRF.Xmin) / (DX_Xl + 1))
            Sx1 = (.X - GRF.Xmin) / tempXdivs
            tempYdivs = Int((GRF.Xmax - .X - R.Tt) / (DX_Xl + 1))
            Sx2 = (GRF.Xmax - .X - R.Tt) / tempYdivs
            ' Columns 0..tempXdivs span Xmin to the wall X. Columns tempXdivs+1..nxE1 span X+Tt to
            ' Xmax, so the wall thickness holds no column.
            nxE1 = tempXdivs + 1 + tempYdivs 'This is the total number of xdivisions

            'find the stripes form
            nyW = Int((SurfY - (.Top - .L)) / (minDY + 1.0))
            ' Rows 0..nyW run from SurfY down to the wall tip at Top-L, evenly spaced by Sy1.
            Sy1 = (SurfY - (.Top - .L)) / nyW

            ' Int applies only to the numerator here. The quotient is converted on assignment to
            ' Integer, and this count sets the rows between the tip and Ymin.
            Ydivs = Int(.Top - .L - GRF.Ymin) / (minDY + 1.0)
            Sy2 = (.Top - .L - GRF.Ymin) / Ydivs

            Ydivs = nyW + 1 + Ydivs 'This is the total number of y divisions

            Try
                ' If the allocation fails, the exception text is shown and execution continues
                ' with the existing array.
                ReDim Pw(nxE1, Ydivs)
            Catch EX As Exception
                MsgBox(EX.ToString)
            End Try

            ' One Ny_A entry per column. Preserve keeps any earlier values for columns that
            ' already existed.
            ReDim Preserve Ny_A(nxE1)

            '-----------------Fist Fill the region left of the left end of wall: "boundary of the region to the left of the excavation and from the top to the bottom of the mesh

            Pw(0, 0).X = GRF.Xmin

            Pw(0, 0).Y = SurfY
            ' Each left column gets the same two vertical bands: nyW+1 nodes down to the tip, then
            ' nodes from one step below the tip down to Ymin at row Ydivs.
            For I = 0 To tempXdivs
                sxw1 = Pw(0, 0).X + (.X - GRF.Xmin) * I / tempXdivs
                syw1 = SurfY - .Top + .L
                For IW = 0 To nyW
                    Pw(I, IW).X = sxw1
                    Pw(I, IW).Y = SurfY - syw1 * IW / nyW
                Next
                syw1 = .Top - .L - GRF.Ymin
                syw2 = .Top - .L
                For IW = nyW + 1 To Ydivs
                    Pw(I, IW).X = sxw1
                    Pw(I, IW).Y = syw2 - syw1 * (IW - nyW) / (Ydivs - nyW)
                Next
            Next


            'Fill the region to the right of the "bottom of the wall
            For I = tempXdivs + 1 To nxE1
                ' The column fraction restarts at 0 here, so column tempXdivs+1 sits at X+Tt and
                ' column nxE1 at Xmax. In the 8+1+8 example, columns 9..17 use fractions 0/8..8/8.
                sxw1 = .X + R.Tt + (GRF.Xmax - .X - R.Tt) * (I - tempXdivs - 1) / (nxE1 - tempXdivs - 1)
                syw1 = SurfY - .Top + .L
                For IW = 0 To nyW
                    Pw(I, IW).X = sxw1
                    Pw(I, IW).Y = SurfY - syw1 * IW / nyW
                Next
                syw1 = .Top - .L - GRF.Ymin
                syw2 = .Top - .L
                For IW = nyW + 1 To Ydivs
                    Pw(I, IW).X = sxw1
                    Pw(I, IW).Y = syw2 - syw1 * (IW - nyW) / (Ydivs - nyW)
                Next
            Next
        End With

        Dim IW1, jw1 As Integer
        IW1 = 1
        jw1 = 3
        Kt = Pw(IW1, jw1).IsActive
        ' Bounds are re-read from Pw after this call rather than taken from nxE1 and Ydivs, so
        ' every later loop follows the array's current size.
        Insert_RT_Wall_InFlowNet(MyN, R, MyW, MyST, Pw, GWT, GRF, Ny_A, nxW1, nxW2, nyW)
        Kt = Pw(IW1, jw1).IsActive

        'Fill the right end of the wall array and fill the node until GWT

        Nx1 = Pw.GetUpperBound(0)
        Ny1 = Pw.GetUpperBound(1)
        ReDim Preserve Ny_A(Nx1)
        Dim HH As Double
        Dim synext As Double

        ' For each column, the first row interval that brackets the water level has its nearer
        ' node moved onto it, given a fixed head, and recorded in Ny_A. A column with no
        ' bracketing interval keeps its previous Ny_A value.
        For I = 0 To Nx1

            For J = 0 To Ny1 - 1
                Sy1 = Pw(I, J).Y
                Sy2 = Pw(I, J + 1).Y

                HH = Y_water(MyN, GWT, Pw(I, J).X, MyXw)

                ' The water level is capped at the ground surface, so the fixed-head node never
                ' lies above ground.
                HH = Math.Min(HH, Y_Surface(MyN, Pw(I, J).X, MyST, MyW, R))

                ' Example: Sy1=10, Sy2=8, HH=9.4 gives distances 0.6 and 1.4, so node J moves to
                ' 9.4. On a tie, node J+1 is the one moved.
                If Sy1 >= HH And HH >= Sy2 Then
                    sxw1 = Sy1 - HH
                    sxw2 = HH - Sy2
                    If sxw1 < sxw2 Then
                        Pw(I, J).Y = HH
                        Pw(I, J).DefinedHead = True
                        Pw(I, J).H = HH
                        Ny_A(I) = J
                    Else
                        Pw(I, J + 1).Y = HH
                        Pw(I, J + 1).DefinedHead = True
                        Pw(I, J + 1).H = HH
                        Ny_A(I) = J + 1
                    End If
                    Exit For
                End If

            Next
        Next


        Kt = Pw(IW1, jw1).IsActive


        ' This uses the same nearest-node snap for the ground surface without setting a head. It
        ' runs after the water snap, so a node snapped to both takes the surface elevation.
        For I = 0 To Nx1
            For J = 0 To Ny1 - 1
                Sy1 = Pw(I, J).Y
                Sy2 = Pw(I, J + 1).Y
                synext = Y_Surface(MyN, Pw(I, J).X, MyST, MyW, R)
                If Sy1 >= synext And synext >= Sy2 Then
                    sxw1 = Sy1 - synext
                    sxw2 = synext - Sy2
                    If sxw1 < sxw2 Then
                        Pw(I, J).Y = synext
                    Else
                        Pw(I, J + 1).Y = synext
                    End If
                    Exit For
                End If

            Next
        Next

        Kt = Pw(IW1, jw1).IsActive


        ' Moves the nodes next to the wall onto its outline and corrects Ny_A. This must run on
        ' the snapped grid and before OnWallIndex is recomputed.
        Refine_GW_Grid_forRT_Wal_INCL(MyN, R, Pw, GWT, Ny_A, MyW)

        Kt = Pw(IW1, jw1).IsActive

        ' OnWallIndex is recomputed for every node from its final position, which replaces any
        ' index assigned during refinement.
        For I = 0 To Nx1
            For J = 0 To Ny1
                Pw(I, J).OnWallIndex = -1
                IW = MOD_RT_WALL.Detect_RT_Wall_POS(R, Pw(I, J).X, Pw(I, J).Y)
                If IW >= 0 Then
                    Pw(I, J).OnWallIndex = IW
                End If
            Next
        Next

        ' Depends on the fresh OnWallIndex and Ny_A values: wall-body nodes and nodes above the
        ' water-table row are deactivated here.
        Second_Round_Refine_GW_RT_Wal(MyN, R, Pw, Ny_A, GWT)


        ' Only nodes at or below the ground surface get permeabilities. kx comes from the soil's
        ' Kx and ky from its Kz.
        If UseCustomLineMode = False Then
            For I = 0 To Nx1
                For J = 0 To Ny1
                    synext = Y_Surface(MyN, Pw(I, J).X, MyST, MyW, R)
                    If Pw(I, J).Y <= synext Then
                        MySoil = SoilAt_XYZ(MyN, Pw(I, J).X, Pw(I, J).Y, MyST, MyB, MyW, MySoils, tempUserCode, False, DS, False, False, False)
                        Pw(I, J).kx = MySoil.Kx
                        Pw(I, J).ky = MySoil.Kz
                    End If
                Next
            Next
        Else
            For I = 0 To Nx1
                ' In custom-line mode, an equivalent boring is generated once per column at the X
                ' of that column's top node before its nodes are queried.
                DS.LayerLines(0).GenerateEquivalentBoringAtX(MyN, Pw(I, 0).X, DS, MyB, MySoils)
                For J = 0 To Ny1
                    synext = Y_Surface(MyN, Pw(I, J).X, MyST, MyW, R)

                    If Pw(I, J).Y <= synext Then
                        MySoil = SoilAt_XYZ(MyN, Pw(I, J).X, Pw(I, J).Y, MyST, MyB, MyW, MySoils, tempUserCode, False, DS, UseCustomLineMode, False, False)
                        Pw(I, J).kx = MySoil.Kx
                        Pw(I, J).ky = MySoil.Kz
                    End If
                Next
            Next
        End If


        ' tempYdivs is reused to hold the first right-hand column index, which is tempXdivs+1 from
        ' the original layout.
        tempYdivs = tempXdivs + 1
        nxW1 = tempXdivs
        nxW2 = tempYdivs

    End Sub ' Set_GroundWaterGrid_RT_Wal

    ''' <summary>
    ''' Inserts a column at index Iins with X=Xins. The original columns from Iins onward shift one
    ''' place right, and each new node's Y is linearly interpolated between its left and right
    ''' neighbours. Iins must lie in 1..nx so both neighbours exist, and those neighbours need
    ''' different X.
    ''' </summary>
    Public Sub Insert_Column_InGWParray(ByRef Pw(,) As GroundWaterPoint, ByRef Iins As Integer, ByRef Xins As Double)
        Dim I, J, nx, ny As Integer
        Dim slope As Double

        nx = Pw.GetUpperBound(0)
        ny = Pw.GetUpperBound(1)
        ' The array is one column wider than Pw. After the copies, slot Iins is the only one left
        ' unfilled.
        Dim tempPw(nx + 1, ny) As GroundWaterPoint


        For I = 0 To Iins - 1
            For J = 0 To ny
                tempPw(I, J) = Pw(I, J)
            Next
        Next
        For I = Iins + 1 To nx + 1
            For J = 0 To ny
                tempPw(I, J) = Pw(I - 1, J)
            Next
        Next


        For J = 0 To ny
            tempPw(Iins, J).X = Xins
            'slope in going from Iins-1 to Iins+1
            slope = (tempPw(Iins + 1, J).Y - tempPw(Iins - 1, J).Y) / (tempPw(Iins + 1, J).X - tempPw(Iins - 1, J).X)
            ' Example: neighbours at (10, 5) and (20, 3) with Xins=14 give slope -0.2, so the new
            ' Y is 5-0.8=4.2.
            tempPw(Iins, J).Y = tempPw(Iins - 1, J).Y + slope * (Xins - Pw(Iins - 1, J).X)

        Next

        ReDim Pw(nx + 1, ny)
        Pw = tempPw

    End Sub
    ''' <summary>
    ''' Inserts a row at index Jins so that column Iins gets a node exactly at yins. Every other
    ''' column places its new node at the same fraction of its own gap between the rows above and
    ''' below. Jins must lie in 1..ny.
    ''' </summary>
    Public Sub Insert_Row_InGWParray(ByRef Pw(,) As GroundWaterPoint, ByRef Jins As Integer, ByRef Iins As Integer, ByRef yins As Double)
        Dim I, J, nx, ny As Integer
        Dim slope As Double
        Dim delta_y As Double

        nx = Pw.GetUpperBound(0)
        ny = Pw.GetUpperBound(1)
        Dim tempPw(nx, ny + 1) As GroundWaterPoint


        For J = 0 To Jins - 1
            For I = 0 To nx
                tempPw(I, J) = Pw(I, J)
            Next
        Next
        For J = Jins + 1 To ny + 1
            For I = 0 To nx
                tempPw(I, J) = Pw(I, J - 1)
            Next
        Next


        ' Each new node starts at yins and takes its X from row 0 of its column.
        For I = 0 To nx
            tempPw(I, Jins).Y = yins
            tempPw(I, Jins).X = tempPw(I, 0).X
        Next


        'slope in going from Jins-1 to Jins+1
        slope = (Pw(Iins, Jins - 1).Y - yins) / (tempPw(Iins, Jins - 1).Y - tempPw(Iins, Jins + 1).Y)


        ' slope is the fraction of column Iins's gap that yins lies below the row above. Example:
        ' rows at 10 and 6 with yins=9 give 0.25; a column with rows at 12 and 4 then gets
        ' 12-0.25*8=10. Column Iins is skipped, so it keeps yins.
        For I = 0 To Iins - 1
            delta_y = slope * (tempPw(I, Jins - 1).Y - tempPw(I, Jins + 1).Y)
            tempPw(I, Jins).Y = tempPw(I, Jins - 1).Y - delta_y
        Next

        For I = Iins + 1 To nx
            delta_y = slope * (tempPw(I, Jins - 1).Y - tempPw(I, Jins + 1).Y)
            tempPw(I, Jins).Y = tempPw(I, Jins - 1).Y - delta_y
        Next


        ReDim Pw(nx, ny + 1)
        Pw = tempPw

    End Sub


    ''' <summary>
    ''' Runs four mesh passes in order, then rebuilds Ny_A. First, row nodes just left of the wall
    ''' body move onto its outline. Second, row nodes just right of it move. Third, column nodes
    ''' above or below the body move. Fourth, nodes are added on the back face.
    ''' </summary>
    Public Sub Refine_GW_Grid_forRT_Wal_INCL(ByVal MyN As Integer, ByRef R As MOD_RT_WALL.RT_Wall, _
                                        ByRef Pw(,) As GroundWaterPoint, ByRef GWT As GroundWater, ByRef Ny_A() As Integer, ByRef MyW As Wall)

        '''''''' 1) Start from bottom find the closes cross with the H line then use X=H
        ''''''''   something for vertical on the right end

        Dim posa_l, posa, Nx1, Ny1, I, J As Integer
        Dim Xo_a, Xo_B, Y_A, Y_B As Double
        Dim bol_cnd, bol_cnd_b As Boolean
        Dim widn As Double
        'first from up to down

        Dim IW1, JW As Integer
        IW1 = 1
        JW = 3

        Nx1 = Pw.GetUpperBound(0)
        Ny1 = Pw.GetUpperBound(1)
        bol_cnd = Pw(IW1, JW).IsActive

        ' Scans each row left to right and handles only the first pair where the left node is
        ' outside the wall (-1) and the right node is inside the body (0).
        For J = 0 To Ny1
            For I = 1 To Nx1
                posa_l = MOD_RT_WALL.Detect_RT_Wall_POS(R, Pw(I - 1, J).X, Pw(I - 1, J).Y)

                posa = MOD_RT_WALL.Detect_RT_Wall_POS(R, Pw(I, J).X, Pw(I, J).Y)

                If posa_l = -1 And posa = 0 Then
                    'the horizontal line cut the left wall

                    bol_cnd = Inter_ClosedPath_Y(R.x, R.y, Xo_B, Y_B, Pw(I - 1, J).Y)
                    ' Whichever node of the pair is nearer the crossing moves onto it, and a tie
                    ' moves the left node. Example: nodes at X 40 and 46 with a crossing at 42
                    ' give 2<=4, so the left node moves.
                    If bol_cnd Then

                        'change the Pw(i-1,j).x = xo_B if Flow<=0.5*
                        ' other wise change Pw(i,j).x = Xo_B
                        If Xo_B - Pw(I - 1, J).X <= Pw(I, J).X - Xo_B Then
                            Pw(I - 1, J).X = Xo_B
                            Pw(I, J).ClosedFlow = True
                            ' A moved node stays active only when it is at or below the retained
                            ' water level GWT.Z.
                            If Pw(I - 1, J).Y <= GWT.Z(MyN) Then
                            Else
                                Pw(I - 1, J).IsActive = False
                            End If

                            Set_StandardGWTboundary_RT_Wall(R, Pw, I - 1, J, 7)
                            'BC7
                            Pw(I - 1, J).Ho = Math.Max(Pw(I - 1, J).Y, GWT.Z(MyN))
                            Pw(I - 1, J).H = Pw(I - 1, J).Ho
                        Else
                            Pw(I, J).X = Xo_B
                            Pw(I, J).ClosedFlow = True
                            Pw(I, J).IsActive = True

                            If Pw(I, J).Y <= GWT.Z(MyN) Then
                            Else
                                Pw(I, J).IsActive = False
                            End If


                            Set_StandardGWTboundary_RT_Wall(R, Pw, I, J, 7)
                            'BC7
                            Pw(I, J).Ho = Math.Max(Pw(I, J).Y, GWT.Z(MyN))
                            Pw(I, J).H = Pw(I, J).Ho
                        End If
                        I = I + 1
                        Exit For
                    End If
                End If

            Next
        Next

        bol_cnd = Pw(IW1, JW).IsActive

        ' Scans each row right to left for the first pair where the left node is inside the body
        ' and the right node is outside. The right node is moved to Y_B, the second X value
        ' returned for that elevation.
        For J = 0 To Ny1
            For I = Nx1 To 1 Step -1
                posa_l = MOD_RT_WALL.Detect_RT_Wall_POS(R, Pw(I - 1, J).X, Pw(I - 1, J).Y)

                posa = MOD_RT_WALL.Detect_RT_Wall_POS(R, Pw(I, J).X, Pw(I, J).Y)

                If posa_l = 0 And posa = -1 Then
                    'the horizontal line leaves the wall
                    bol_cnd = Inter_ClosedPath_Y(R.x, R.y, Xo_B, Y_B, Pw(I, J).Y)

                    If bol_cnd Then

                        Pw(I, J).X = Y_B
                        Exit For
                    End If
                End If

            Next
        Next


        bol_cnd = Pw(IW1, JW).IsActive


        ' Scans each column top to bottom. A node entering the body from above is lowered or
        ' raised onto the outline crossing at its X. A node leaving the body has the node above it
        ' moved to the lower crossing Y_A.
        For I = 0 To Nx1
            For J = 1 To Ny1
                posa_l = MOD_RT_WALL.Detect_RT_Wall_POS(R, Pw(I, J - 1).X, Pw(I, J - 1).Y)

                posa = MOD_RT_WALL.Detect_RT_Wall_POS(R, Pw(I, J).X, Pw(I, J).Y)

                If posa_l = -1 And posa = 0 Then
                    'the vertical line enters the wall
                    bol_cnd = Inter_ClosedPath_X(R.x, R.y, Xo_a, Y_A, Pw(I, J).X)
                    bol_cnd_b = Inter_ClosedPath_Y(R.x, R.y, Xo_B, Y_B, Pw(I, J).Y)

                    If bol_cnd Then
                        ' Where points 1 and 2 form a level segment and the node lies strictly
                        ' between their X values, that level y(2) is used instead of the computed
                        ' crossing.
                        If R.y(1) = R.y(2) Then
                            If Pw(I, J).X > R.x(1) And Pw(I, J).X < R.x(2) Then
                                Xo_a = R.y(2)
                            End If
                        End If
                        Pw(I, J).Y = Xo_a
                    End If
                End If

                ' This test reads the same pair after any change made by the entering test above.
                If posa_l = 0 And posa = -1 Then
                    'the vertical line leaves the wall
                    bol_cnd = Inter_ClosedPath_X(R.x, R.y, Xo_a, Y_A, Pw(I, J - 1).X)

                    If bol_cnd Then
                        Pw(I, J - 1).Y = Y_A

                    End If
                End If

            Next
        Next


        bol_cnd = Pw(IW1, JW).IsActive


        ' widn is the right limit for back-face insertion: the wall X, or x(2) when points 1 and 2
        ' are level and x(2) lies further right.
        widn = MyW.X
        If R.y(1) = R.y(2) Then
            widn = Math.Max(widn, R.x(2))
        End If

        'move any node below 2 layers down to the right and down with 45 degree
        For J = 0 To Ny1
            ' The examined node is above y(1) and within base width B of x(0). The trigger is a
            ' node two columns to the right lying between the crossings Xo_B and Y_B.
            For I = 0 To Nx1 - 2
                If (Pw(I, J).Y > R.y(1)) And (Pw(I, J).X > R.x(0)) And Pw(I, J).X < (R.x(0) + R.B) Then
                    bol_cnd_b = Inter_ClosedPath_Y(R.x, R.y, Xo_B, Y_B, Pw(I, J).Y)

                    If Pw(I, J).X < Xo_B And Pw(I + 2, J).X > Xo_B And Pw(I + 2, J).X < Y_B Then
                        If Pw(I + 1, J).Y < (R.y(1)) And (Pw(I, J).X < widn) Then
                            If bol_cnd_b Then
                                ' The middle node is pulled up to the left node's elevation and
                                ' placed on the crossing as a closed-flow face node with no fixed
                                ' head.
                                Pw(I + 1, J).X = Xo_B
                                Pw(I + 1, J).Y = Pw(I, J).Y
                                Pw(I + 1, J).OnWallIndex = 7
                                Pw(I + 1, J).ClosedFlow = True
                                Pw(I + 1, J).DefinedHead = False
                            End If
                        End If
                    End If
                End If
            Next
        Next

        bol_cnd = Pw(IW1, JW).IsActive

        'find wall node position in array Ny_a

        Refine_RTwall_NyA(MyN, R, Pw, GWT, Ny_A, MyW)


        bol_cnd = Pw(IW1, JW).IsActive

    End Sub


    ''' <summary>
    ''' Gives every interior node (rows from the water-table row down, excluding the first and last
    ''' row and column) that is not on the wall a standard boundary set-up. Its initial head is
    ''' GWT.Z at or left of widn, and GWT.Zexc to the right.
    ''' </summary>
    Public Sub Set_FullFlowNodes_RT_Wal(ByVal MyN As Integer, ByRef MyW As Wall, ByRef Pw(,) As GroundWaterPoint, _
                                  ByRef GWT As GroundWater, ByRef Ny_A() As Integer, ByVal nxW1 As Integer, ByVal nxW2 As Integer, ByVal nyW As Integer, _
                                  ByRef R As MOD_RT_WALL.RT_Wall)
        '''Fill the right end of the wall array and fill the node until GWT
        Dim H1, H2, H As Double
        Dim I, J, Nx1, Ny1 As Integer

        H1 = GWT.Z(MyN)
        H2 = GWT.Zexc(MyN)

        Dim widn As Double

        widn = MyW.X
        If R.y(1) = R.y(2) Then
            widn = Math.Max(widn, R.x(2))
        End If
        'Fill all nodes right to the wall (all high are high)
        Nx1 = Pw.GetUpperBound(0)
        Ny1 = Pw.GetUpperBound(1)
        For I = 1 To Nx1 - 1
            ' Math.Max keeps row 0 out even when Ny_A is 0.
            For J = Math.Max(Ny_A(I), 1) To Ny1 - 1

                If Pw(I, J).OnWallIndex = -1 Then
                    'look left 
                    'and set the left Boundary or Flux value
                    Set_StandardGWTboundary(Pw, I, J, 0)
                    If Pw(I, J).X <= widn Then
                        H = H1
                    Else
                        H = H2
                    End If
                    Pw(I, J).H = H
                    Pw(I, J).Ho = Pw(I, J).H

                End If

            Next
        Next

    End Sub
    ''' <summary>
    ''' Rebuilds the water-table row index Ny_A near the wall in four steps, running left to right
    ''' and then right to left. The steps are: a node on the retained water level at the back face,
    ''' merging of coincident nodes, a node on the level top segment, and nodes on the excavation
    ''' water level at the front face.
    ''' </summary>
    Public Sub Refine_RTwall_NyA(ByVal MyN As Integer, ByRef R As MOD_RT_WALL.RT_Wall, ByRef Pw(,) As GroundWaterPoint, _
                           ByRef GWT As GroundWater, ByRef Ny_A() As Integer, ByRef MyW As Wall)
        Dim closed_flow As Boolean
        Dim X_A, X_B, y_a As Double
        Dim I, J, nx, ny, jnew As Integer

        nx = Pw.GetUpperBound(0)
        ny = Pw.GetUpperBound(1)
        Dim tempMax As Double

        tempMax = MyW.X
        If R.y(1) = R.y(2) Then
            tempMax = Math.Max(tempMax, R.x(2))
        End If

        Dim IW1, JW As Integer
        IW1 = 1
        JW = 3
        Dim bol_cnd As Boolean
        bol_cnd = Pw(IW1, JW).IsActive

        ' Used only when the retained water level is above y(1). X_A and X_B are the outline's X
        ' values at that level.
        If GWT.Z(MyN) > R.y(1) Then
            closed_flow = Inter_ClosedPath_Y(R.x, R.y, X_A, X_B, GWT.Z(MyN))

            For I = 0 To nx - 1
                J = Ny_A(I)

                ' Stops at the first column whose water-table node lies right of X_A, so only
                ' columns approaching the wall from the left are examined.
                If Pw(I, J).X > X_A Then
                    Exit For
                End If

                ' The next column's water-table-row node is moved onto (X_A, GWT.Z) as an active,
                ' fixed-head node with no closed flow, and Ny_A is updated to match.
                If Pw(I, J).X < X_A And Pw(I + 1, J).X > X_A And Pw(I + 1, J).X < X_B Then
                    'change the node coordinates and active flows 
                    Pw(I + 1, J).X = X_A
                    Pw(I + 1, J).Y = GWT.Z(MyN)

                    Ny_A(I + 1) = J
                    Pw(I + 1, J).ClosedFlow = False
                    Pw(I + 1, J).DefinedHead = True
                    Pw(I + 1, J).IsActive = True
                    Pw(I + 1, J).H = GWT.Z(MyN)
                    Pw(I + 1, J).Ho = GWT.Z(MyN)
                End If
            Next
        End If

        bol_cnd = Pw(IW1, JW).IsActive

        ' Where another node in the same column has exactly the same X and Y as the water-table
        ' node, that node becomes the water-table node. The old one is lifted 0.5 and deactivated,
        ' and Retry re-checks the column from the new index.
        For I = 0 To Math.Min(nx, Ny_A.GetUpperBound(0))
Retry:
            J = Ny_A(I)
            y_a = Pw(I, J).Y
            Dim ytop As Double = y_a + 0.5

            For jnew = 0 To ny
                If ((Not jnew = J) And Pw(I, J).X = Pw(I, jnew).X) And y_a = Pw(I, jnew).Y Then
                    'change the coordinates
                    Ny_A(I) = jnew
                    Pw(I, J).Y = ytop
                    Pw(I, J).IsActive = False
                    Pw(I, jnew).IsActive = True
                    Pw(I, jnew).DefinedHead = True
                    GoTo Retry
                End If
            Next
        Next

        bol_cnd = Pw(IW1, JW).IsActive


        For I = 0 To Math.Min(nx, Ny_A.GetUpperBound(0))
            J = Ny_A(I)

            ' Acts only on the first column whose water-table node has exactly the wall X, and
            ' exits after it whether or not a node is added.
            If Pw(I, J).X = MyW.X Then

                closed_flow = MOD_RT_WALL.Find_RT_Xlimits_AtEL(R, GWT.Z(MyN), X_A, X_B)

                ' When a level segment from point 1 to point 2 extends past the wall and the node
                ' is above y(1), the next column gets a closed-flow node at the same row and
                ' elevation with head GWT.Z. This happens only if that column's water-table row
                ' differs.
                If R.y(1) = R.y(2) _
                    And R.x(2) > MyW.X _
                    And Pw(I, J).X < X_A Then
                    If Pw(I, J).Y > R.y(1) Then
                        If Ny_A(I + 1) <> J Then
                            Pw(I + 1, J).DefinedHead = True
                            Pw(I + 1, J).IsActive = True
                            Pw(I + 1, J).ClosedFlow = True
                            Pw(I + 1, J).Y = Pw(I, J).Y
                            Pw(I + 1, J).Ho = GWT.Z(MyN)
                            Pw(I + 1, J).H = GWT.Z(MyN)
                            Ny_A(I + 1) = J
                        End If
                    End If
                End If
                Exit For
            End If

        Next


        bol_cnd = Pw(IW1, JW).IsActive


        ' Used only when the excavation water level is above y(0)+Tt. X_A and X_B are the
        ' outline's X values at that level.
        If GWT.Zexc(MyN) > R.y(0) + R.Tt Then
            closed_flow = MOD_RT_WALL.Find_RT_Xlimits_AtEL(R, GWT.Zexc(MyN), X_A, X_B)

            'redefine active flows for I=ny_a(Nx1),Nynw
            For I = Math.Min(nx, Ny_A.GetUpperBound(0)) To 1 Step -1

                J = Ny_A(I)

                ' Walks from the rightmost column leftward and leaves the whole routine once the
                ' column to the left reaches tempMax, so only excavation-side columns change.
                If Pw(I - 1, J).X <= tempMax Then
                    Exit Sub
                End If

                ' Water-table nodes above the excavation level are lowered to it with a fixed
                ' head. Example: Y=6 with Zexc=4 gives Y=4 and H=4.
                If Pw(I, J).Y > GWT.Zexc(MyN) Then
                    Pw(I, J).Y = GWT.Zexc(MyN)
                    Pw(I, J).DefinedHead = True
                    Pw(I, J).IsActive = True
                    Pw(I, J).ClosedFlow = False
                    Pw(I, J).Ho = GWT.Zexc(MyN)
                    Pw(I, J).H = GWT.Zexc(MyN)
                End If


                ' When the front face X_B lies between this column and the one to its left, the
                ' left node is moved onto the face at this elevation and the routine ends.
                If Pw(I, J).X > X_B And Pw(I - 1, J).X < X_B Then
                    Pw(I - 1, J).X = X_B

                    Pw(I - 1, J).DefinedHead = True
                    Pw(I - 1, J).IsActive = True
                    Pw(I - 1, J).ClosedFlow = True

                    Pw(I - 1, J).Y = Pw(I, J).Y
                    Pw(I - 1, J).Ho = GWT.Zexc(MyN)
                    Pw(I - 1, J).H = GWT.Zexc(MyN)
                    Ny_A(I - 1) = J
                    Exit Sub
                End If

                ' A node already left of the front face is pushed out to X_B as a closed-flow node
                ' with head Zexc.
                If Pw(I, J).X < X_B Then
                    Pw(I, J).X = X_B
                    Pw(I, J).DefinedHead = True
                    Pw(I, J).IsActive = True
                    Pw(I, J).ClosedFlow = True
                    Pw(I, J).Ho = GWT.Zexc(MyN)
                    Pw(I, J).H = GWT.Zexc(MyN)
                End If

            Next
        End If


        bol_cnd = Pw(IW1, JW).IsActive

    End Sub

    ''' <summary>
    ''' Sets the final activity flags. Body nodes (index 0) are inactive. Other nodes are inactive
    ''' and marked above the water table when their row is above Ny_A, and active otherwise.
    ''' Back-face (7) and front-face (12) nodes are then adjusted against GWT.Z.
    ''' </summary>
    Public Sub Second_Round_Refine_GW_RT_Wal(ByVal MyN As Integer, ByRef R As MOD_RT_WALL.RT_Wall, ByRef Pw(,) As GroundWaterPoint, _
                                             ByRef Ny_A() As Integer, ByRef GWT As GroundWater)
        '------------------Refine mesh------------------------
        Dim I, J, Nx1, Ny1 As Integer

        Nx1 = Pw.GetUpperBound(0)
        Ny1 = Pw.GetUpperBound(1)


        'exclude any node in the wall assigned the wall node number
        For I = 0 To Nx1
            For J = 0 To Ny1
                If Pw(I, J).OnWallIndex = 0 Then
                    Pw(I, J).IsActive = False
                Else
                    If J < Ny_A(I) Then
                        Pw(I, J).IsActive = False
                        Pw(I, J).IsAboveGWT = True
                    Else
                        Pw(I, J).IsActive = True
                        Pw(I, J).IsAboveGWT = False
                    End If

                    Select Case Pw(I, J).OnWallIndex
                        ' Below the retained level, a face node is active with closed flow.
                        ' Exactly at the level, which is where earlier steps placed snapped nodes,
                        ' it becomes a fixed-head node. Above the level, the flags set just before
                        ' are left unchanged.
                        Case 7
                            'Wall right back
                            If Pw(I, J).Y < GWT.Z(MyN) Then
                                Pw(I, J).IsActive = True
                                Pw(I, J).ClosedFlow = True
                                Pw(I, J).DefinedHead = False
                            ElseIf Pw(I, J).Y = GWT.Z(MyN) Then
                                Pw(I, J).IsActive = True
                                Pw(I, J).ClosedFlow = False
                                Pw(I, J).DefinedHead = True
                            End If

                        Case 12
                            'Wall right front
                            If Pw(I, J).Y < GWT.Z(MyN) Then
                                Pw(I, J).IsActive = True
                                Pw(I, J).ClosedFlow = True
                                Pw(I, J).DefinedHead = False
                            ElseIf Pw(I, J).Y = GWT.Z(MyN) Then
                                Pw(I, J).IsActive = True
                                Pw(I, J).ClosedFlow = False
                                Pw(I, J).DefinedHead = True
                            End If
                    End Select


                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Turns face nodes 7 and 12 into drained fixed-head nodes, but only when the retained level is
    ''' above the excavation level. Its loops change every matching node in the grid.
    ''' </summary>
    Public Sub RT_Wall_DrainBackFace(ByRef MyN As Integer, ByRef PW(,) As GroundWaterPoint, ByRef GWT As GroundWater, ByVal Xwall As Double, ByRef R As MOD_RT_WALL.RT_Wall)
        Dim I, J As Integer
        Dim H_here As Double
        Dim Nx, Ny As Integer

        Nx = PW.GetUpperBound(0)
        Ny = PW.GetUpperBound(1)

        For I = 0 To Nx
            For J = 0 To Ny
                If GWT.Z(MyN) > GWT.Zexc(MyN) Then

                    H_here = R.y(1)
                    If PW(I, J).OnWallIndex = 7 Or PW(I, J).OnWallIndex = 12 Then '7 is for the low water and 12 is for the highwater

                        ' Only face nodes strictly above y(1) and at or below the retained level
                        ' are changed.
                        If PW(I, J).Y <= GWT.Z(MyN) And PW(I, J).Y > H_here Then
                            PW(I, J).DefinedHead = True
                            PW(I, J).ClosedFlow = False
                            ' The head equals the node's elevation unless that is below the
                            ' excavation level. Example: Y=8 with Zexc=5 gives H=8; Y=4 with
                            ' Zexc=5 gives H=5.
                            PW(I, J).H = Math.Max(PW(I, J).Y, GWT.Zexc(MyN))
                            PW(I, J).Ho = PW(I, J).H
                        End If
                    End If
                End If
            Next
        Next
    End Sub

End Module
