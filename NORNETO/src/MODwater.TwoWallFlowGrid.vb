Option Strict Off
Option Explicit On

Imports VB = Microsoft.VisualBasic
Imports Microsoft.Office.Interop
Imports System.Math
Imports System.Runtime.InteropServices
Partial Module MODwater


    Public Sub Set_GroundWaterGrid_2WALLS(ByVal MyN As Integer, ByRef MyW() As Wall, _
                                   ByRef MyST As Stage, ByRef MySTR As Stage, _
                                   ByRef Pw(,) As GroundWaterPoint, ByRef GWT As GroundWater, _
                                   ByRef GWTR As GroundWater, _
                                   ByRef GRF As GraphSetting, ByRef Ny_A() As Integer, _
                                   ByRef nxW1 As Integer, ByRef nxW2 As Integer, ByRef nyW As Integer, _
                                   ByRef nxW1R As Integer, ByRef nxW2R As Integer, ByRef nyWR As Integer, _
                                   ByRef MySoils() As Soil, ByRef tempUserCode As General_SoilCode, _
                                   ByVal MyB As Boring, ByRef DS As DesignSection, ByRef UseCustomLineMode As Boolean)

        '========================== PROGRAM DEFINITIONS: ==============================================

        'Definitions: HUnit = unit height, NxUnit = unit width

        'npx = # of nodes in x-direction
        'npy = # of nodes in y-direction

        'Pw(x,y) = Model Point (a point on the grid) that has a defined piezometric head on left, or right.
        'Also used to keep track of coordinates of points in the grid in real units

        '========================= DEFINE DIMENSIONS AND STORE NEW VARIABLES ==========================

        Dim NxUnit As Double = 5
        Dim HUnit As Double = 5
        Dim npx As Integer
        Dim npy As Integer

        Dim idx As Integer
        Dim idy As Integer
        Dim i As Integer 'generic counter
        Dim j As Integer 'generic counter
        Dim k As Double
        Dim ix As Integer 'generic counter
        Dim Xtemp As Double
        Dim Ktemp As Double
        Dim Temp3 As Double
        Dim temp1 As Double
        Dim temp2 As Double

        Dim ZmaxP As Double 'top of grid
        Dim ZminP As Double 'bottom of the grid

        Dim SoilHere As Soil
        Dim SoilTop As Double
        Dim SoilBase As Double
        Dim tempZmax As Double
        Dim tempZmin As Double
        Dim ZG As Double
        Dim NaturalSoilExists As Boolean
        Dim FillSoilExists As Boolean
        Dim tempZ1 As Double
        Dim tempZ2 As Double
        Dim minXleft As Double
        Dim minXRight As Double

        ' Element height is at most one fifth of the span from the left model edge to wall 0,
        ' rounded to 0.1. For example, wall 0 at X=40 with the surface starting at X=0 gives 8.0,
        ' so the default 5 is kept.
        HUnit = Math.Min(HUnit, Math.Round((MyW(0).X - MyST.SurfaceL(0).X) / 5, 1))

        ' For UnitSystem 2 and above, the element height is capped at 1.5 as well.
        If (MODprojectInfo.GeneralInfo.UnitSystem >= 2) Then
            HUnit = Math.Min(HUnit, 1.5)
        End If

        'maximum element dimension relative to the wall lengths:
        HUnit = Math.Min(HUnit, MyW(0).L / 10)
        ' Element height is at most a tenth of wall 0's length and a twentieth of wall 1's length.
        ' For example, L0=30 gives 3 and L1=40 gives 2, so HUnit becomes 2.
        HUnit = Math.Min(HUnit, MyW(1).L / 20)

        NxUnit = HUnit

        Dim Dist As Double = Math.Round((MyW(0).X - MyST.SurfaceL(0).X) / 5, 2)
        NxUnit = Math.Min(NxUnit, Dist)
        ' Both the left span and the clear width between walls get at least five columns.
        NxUnit = Math.Min(NxUnit, (MyW(1).X - MyW(0).X - MyW(0).W) / 5)

        ' Cells are never taller than they are wide.
        HUnit = Math.Min(HUnit, NxUnit)


        '1st find the top and bottom elevations (limits of model) (GroundWaterGrid Height)
        Dim L As Integer = MyST.SurfaceL.GetUpperBound(0)
        ' The grid top starts at the higher active wall top and is then raised to the highest
        ' surface point of either stage.
        ZmaxP = Math.Max(MyST.WallTopActive, MySTR.WallTopActive)

        For j = 0 To L
            ZmaxP = Math.Max(MyST.SurfaceL(j).Y, ZmaxP)
        Next

        'also consider the right side:
        L = MyST.SurfaceR.GetUpperBound(0)
        For ix = 0 To L
            ZmaxP = Math.Max(MyST.SurfaceR(ix).Y, ZmaxP)
        Next

        L = MySTR.SurfaceR.GetUpperBound(0)
        For ix = 0 To L
            ZmaxP = Math.Max(MySTR.SurfaceR(ix).Y, ZmaxP)
        Next

        'define limits on left and right side:
        GRF.Xmax = MySTR.SurfaceR(MySTR.SurfaceR.GetUpperBound(0)).X
        ' The model extends from the first left-surface point to the last right-surface point of
        ' the right stage.
        GRF.Xmin = MyST.SurfaceL(0).X

        'Set up grid nodes to the left of Wall(0).X 
        idx = Int((MyW(0).X - GRF.Xmin) / NxUnit)
        ' Int truncates, so the actual spacing is never below NxUnit. For example, a 40 wide span
        ' with NxUnit 3 gives idx=13 and a spacing of 3.077.
        Temp3 = (MyW(0).X - GRF.Xmin) / idx

        'Set up grid nodes to the right of Wall(0).X  and left of Wall(1).X
        idy = Int((MyW(1).X - MyW(0).X - MyW(0).W) / NxUnit)
        ' Intervals between the back face of wall 0 (X+W) and wall 1.
        Dim TempMid As Double = (MyW(1).X - MyW(0).X - MyW(0).W) / idy

        'Set up grid nodes to the right of  Wall(1).X 
        ix = Int((GRF.Xmax - MyW(1).X - MyW(1).W) / NxUnit)
        ' Intervals between the outer face of wall 1 and Xmax.
        Dim Temp5 As Double = (GRF.Xmax - MyW(1).X - MyW(1).W) / ix

        'Determine total # of nodes

        npx = idx + 1 + idy + ix + 1

        'SET UP GWT GRID ON LEFT SIDE----------------------------------------------------------------

        'first define the size of the GWT grid (find the max node number allowed)

        nyW = Int((ZmaxP - (MyW(0).Top - MyW(0).L)) / (HUnit + 1))

        ' Rows above the tip are sized with HUnit+1, so they are coarser than HUnit. For example,
        ' 30 of depth with HUnit 2 gives 30/3 = 10 intervals.
        Dim temp4 As Double = (ZmaxP - (MyW(0).Top - MyW(0).L)) / nyW
        'set up grid nodes from the tip of the wall to the bottom of the system GWTgrid.

        npy = CInt(Int(MyW(0).Top - MyW(0).L - GRF.Ymin) / (HUnit + 1))
        ' GRF.Ymin must already hold the grid bottom; it is read but not set here.
        Temp5 = (MyW(0).Top - MyW(0).L - GRF.Ymin) / npy

        'set up grid nodes below the tip of the wall   
        npy = nyW + 1 + npy

        ' Wall 1 gets its own tip row. The same row index j can lie at different elevations on
        ' either side of wall 1, but row npy is always GRF.Ymin.
        nyWR = Int((ZmaxP - (MyW(1).Top - MyW(1).L)) / (HUnit + 1))

        'dimension GWT():
        Try
            ' npx and npy are upper bounds, so the grid holds (npx+1) by (npy+1) nodes. If the
            ' allocation throws, the message is shown and Pw keeps its previous array.
            Pw = New GroundWaterPoint(npx, npy) {}

        Catch ex As Exception
            MsgBox(ex.ToString)
        End Try


        ' One entry per column holds the row of the first wet node. Preserve keeps earlier
        ' entries, and new ones start at 0.
        ReDim Preserve Ny_A(npx)

        'identify the x,y coordinates for each node in the GWT grid:

        'populate array with x,y information: 
        Pw(0, 0).X = GRF.Xmin
        Pw(0, 0).Y = ZmaxP

        'First for left wall (idx, idy):
        For i = 0 To idx

            ' At i=idx the column lands exactly on MyW(0).X.
            Xtemp = Pw(0, 0).X + (MyW(0).X - GRF.Xmin) * i / idx

            temp2 = ZmaxP - MyW(0).Top + MyW(0).L

            'populate y grid:
            'first populate the top of the grid down to the bottom of the diaphragm wall
            For j = 0 To nyW
                Pw(i, j).X = Xtemp
                ' At j=nyW the node sits at wall 0's tip elevation.
                Pw(i, j).Y = ZmaxP - temp2 * j / nyW
            Next

            'Now from the tip of the wall pile to the bottom of the system:
            Temp1 = MyW(0).Top - MyW(0).L - GRF.Ymin
            Dim SysGrid_Top_Elev As Double = MyW(0).Top - MyW(0).L
            ' The rows below the tip split the remaining depth evenly, down to GRF.Ymin at j=npy.
            For j = nyW + 1 To npy
                Pw(i, j).X = Xtemp
                Pw(i, j).Y = SysGrid_Top_Elev - Temp1 * (j - nyW) / (npy - nyW)
            Next

        Next


        'Next for All nodes between the left and right walls:
        Dim tempnode As Integer
        For i = (idx + 1) To (idx + 1 + idy)
            ' The first column here sits on the back face of wall 0. The last one sits on MyW(1).X
            ' and is regridded below.
            Xtemp = MyW(0).X + MyW(0).W + (MyW(1).X - MyW(0).X - MyW(0).W) * (i - idx - 1) / idy

            temp2 = ZmaxP - MyW(0).Top + MyW(0).L


            'populate y grid:
            'first populate the top of the grid down to the bottom of the diaphragm wall
            For j = 0 To nyW
                Pw(i, j).X = Xtemp
                Pw(i, j).Y = ZmaxP - temp2 * j / nyW
            Next

            'Now from the tip of the wall pile to the bottom of the system:
            Temp1 = MyW(0).Top - MyW(0).L - GRF.Ymin
            Dim SysGrid_Top_Elev As Double = MyW(0).Top - MyW(0).L
            For j = nyW + 1 To npy
                Pw(i, j).X = Xtemp
                Pw(i, j).Y = SysGrid_Top_Elev - Temp1 * (j - nyW) / (npy - nyW)
            Next


        Next

        'FINALLY SET UP NODES RIGHT OF THE RIGHT WALL:
        'Node for which the X coordinate is equal to that of MyW(1).X:
        Xtemp = MyW(1).X
        Ktemp = ZmaxP - MyW(1).Top + MyW(1).L

        ' The column on wall 1's face is recomputed so that its tip row matches nyWR.
        i = idy + idx + 1
        For j = 0 To nyWR
            Pw(i, j).X = Xtemp
            Pw(i, j).Y = ZmaxP - Ktemp * j / nyWR
        Next

        'from the end of the wall segment through the bottom of the grid:

        temp2 = MyW(1).Top - MyW(1).L - GRF.Ymin
        Temp4 = MyW(1).Top - MyW(1).L

        For j = nyWR + 1 To npy
            Pw(i, j).X = Xtemp
            Pw(i, j).Y = Temp4 - temp2 * (j - nyWR) / (npy - nyWR)
        Next


        For i = (idx + 1 + idy + 1) To npx
            ' The first column right of wall 1 sits on its outer face (X+W).
            Xtemp = MyW(1).X + MyW(1).W + (GRF.Xmax - MyW(1).X - MyW(1).W) * (i - idx - 1 - idy - 1) / (npx - idx - 1 - idy - 1)

            temp2 = ZmaxP - MyW(1).Top + MyW(1).L

            'populate y grid:
            'first populate the top of the grid down to the bottom of the diaphragm wall
            For j = 0 To nyWR
                Pw(i, j).X = Xtemp
                Pw(i, j).Y = ZmaxP - temp2 * j / nyWR
            Next

            'Now from the tip of the wall pile to the bottom of the system:
            Temp1 = MyW(1).Top - MyW(1).L - GRF.Ymin
            Dim SysGrid_Top_Elev As Double = MyW(1).Top - MyW(1).L
            For j = nyWR + 1 To npy
                Pw(i, j).X = Xtemp
                Pw(i, j).Y = SysGrid_Top_Elev - Temp1 * (j - nyWR) / (npy - nyWR)
            Next
        Next

        'snap nodes to the ground surface:
        For ix = 0 To npx

            ' The loop stops at npy-1 because each step compares node j with node j+1.
            For j = 0 To npy - 1
                temp1 = Pw(ix, j).Y          'definite value at ix,j
                temp2 = Pw(ix, j + 1).Y      'undefinite value at ix, j+1

                'determine minimum Y_node elevation coordinate taking in account tract of high ground:
                If Pw(ix, j).X <= MyW(0).X Then
                    ' Columns up to wall 1 read the left stage, and columns beyond it read MySTR.
                    k = Y_Surface(MyN, Pw(ix, j).X, MyST, MyW(0))
                ElseIf Pw(ix, j).X > MyW(0).X And Pw(ix, j).X <= MyW(1).X Then
                    k = Y_Surface(MyN, Pw(ix, j).X, MyST, MyW(0))
                ElseIf Pw(ix, j).X > MyW(1).X Then
                    k = Y_Surface(MyN, Pw(ix, j).X, MySTR, MyW(1))
                End If

                If (temp1 >= k) And (k >= temp2) Then

                    ' Only the node nearer the surface is moved onto it. For example, with nodes
                    ' at 12 and 10 and the surface at 10.6, the lower node moves to 10.6.
                    If (Pw(ix, j).Y - k) < (k - Pw(ix, j + 1).Y) Then
                        'assign elevation of stage to Pw(ix,j)
                        Pw(ix, j).Y = k
                    Else
                        'assign elevation of stage to Pw(ix,j+1)
                        Pw(ix, j + 1).Y = k
                    End If

                    ' At most one node per column is snapped.
                    Exit For
                End If

            Next

        Next


        Dim Zmin As Double
        ' Second pass: each column gets one node on the water table, or on the ground where water
        ' stands above it. Columns with no bracketing pair keep their earlier Ny_A entry.
        For ix = 0 To npx

            For j = 0 To npy - 1
                temp1 = Pw(ix, j).Y          'definite value at ix,j
                temp2 = Pw(ix, j + 1).Y      'undefinite value at ix, j+1

                'determine minimum Y_node elevation coordinate taking in account tract of high ground:
                If Pw(ix, j).X <= MyW(0).X Then
                    k = Y_water(MyN, GWT, Pw(ix, j).X, MyW(0).X) 'here just find an initial suitable Ymax will refine in the next step
                    Zmin = Y_Surface(MyN, Pw(ix, j).X, MyST, MyW(0))
                ElseIf Pw(ix, j).X > MyW(0).X And Pw(ix, j).X <= MyW(1).X Then
                    k = Y_water(MyN, GWT, Pw(ix, j).X, MyW(0).X)
                    Zmin = Y_Surface(MyN, Pw(ix, j).X, MyST, MyW(0))
                ElseIf Pw(ix, j).X > MyW(1).X Then
                    k = Y_water(MyN, GWTR, Pw(ix, j).X, MyW(1).X)
                    Zmin = Y_Surface(MyN, Pw(ix, j).X, MySTR, MyW(1))
                End If

                temp3 = k
                ' Where water is above the ground, the node is placed at the ground, but its head
                ' keeps the higher water level held in temp3.
                k = Math.Min(k, Zmin)

                ' Bracketing uses the same rule as the surface snap, so the node snapped to the
                ' surface in the first pass can be found again here.
                If (temp1 >= k) And (k >= temp2) Then

                    If j > 0 Then
                        'IF SELECTED NODE IS AT GWT WHERE IT INTERSECTS THE GROUND SURFACE

                        If ((temp1 = Zmin) And (temp3 < temp1)) Then
                            ' The upper node was already placed on the ground and water lies
                            ' lower, so the next node down takes the water table instead of moving
                            ' the ground node.
                            Pw(ix, j + 1).Y = temp3
                            Pw(ix, j + 1).DefinedHead = True
                            Pw(ix, j + 1).H = temp3                             'assign initial piezometric head
                            Ny_A(ix) = j + 1

                        Else
                            If (Pw(ix, j).Y - k) < (k - Pw(ix, j + 1).Y) Then
                                'assign elevation of stage to Pw(ix,j)
                                Pw(ix, j).Y = k
                                Pw(ix, j).DefinedHead = True
                                Pw(ix, j).H = temp3
                                Ny_A(ix) = j
                            Else
                                'assign elevation of stage to Pw(ix,j+1)
                                Pw(ix, j + 1).Y = k
                                Pw(ix, j + 1).DefinedHead = True
                                Pw(ix, j + 1).H = temp3                     'assign the maximum piezometric head
                                Ny_A(ix) = j + 1
                            End If

                        End If

                    Else
                        'WHEN THE SELECTED NODE IS THE FIRST (COVERS THE TOP OF GWT.)
                        If (temp1 = Zmin) And (temp3 < temp1) Then
                            Pw(ix, j + 1).Y = temp3
                            Pw(ix, j + 1).DefinedHead = True
                            Pw(ix, j + 1).H = temp3                             'assign initial piezometric head
                            Ny_A(ix) = j + 1
                        ElseIf Math.Round((k - Pw(ix, j + 1).Y), 3) = 0 Then
                            Pw(ix, j + 1).Y = k
                            Pw(ix, j + 1).DefinedHead = True
                            Pw(ix, j + 1).H = temp3                             'assign initial piezometric head
                            Ny_A(ix) = j + 1

                        Else
                            'assign elevation of ground surface to Pw(ix,j)
                            Pw(ix, j).Y = Zmin
                            Pw(ix, j).DefinedHead = True
                            Pw(ix, j).H = temp3                                   'assign initial piezometric head    
                            Ny_A(ix) = j
                        End If

                    End If


                    ' Only one defined-head node is set per column.
                    Exit For
                End If

            Next

        Next


        ' Permeability and Poisson's ratio are assigned only to nodes at or below the ground
        ' surface.
        If UseCustomLineMode = False Then ' Old Standard Mode :
            For ix = 0 To npx
                For j = 0 To npy


                    If Pw(ix, j).X <= MyW(1).X Then
                        ZG = Y_Surface(MyN, Pw(ix, j).X, MyST, MyW(0))
                    Else
                        ZG = Y_Surface(MyN, Pw(ix, j).X, MySTR, MyW(1))
                    End If

                    If Pw(ix, j).Y <= ZG Then


                        If Pw(ix, j).X <= MyW(0).X Then
                            SoilHere = SoilAt_XYZ(MyN, Pw(ix, j).X, Pw(ix, j).Y, MyST, MyB, MyW(0), MySoils, tempUserCode, False, DS, False, False, False)
                        ElseIf ((Pw(ix, j).X > MyW(0).X) And (Pw(ix, j).X <= MyW(1).X)) Then
                            SoilHere = SoilAt_XYZ(MyN, Pw(ix, j).X, Pw(ix, j).Y, MyST, MyB, MyW(0), MySoils, tempUserCode, False, DS, False, False, False)
                        ElseIf Pw(ix, j).X > MyW(1).X Then
                            SoilHere = SoilAt_XYZ(MyN, Pw(ix, j).X, Pw(ix, j).Y, MySTR, MyB, MyW(1), MySoils, tempUserCode, False, DS, False, False, False)
                        End If


                        ' Grid y is vertical, so ky takes the soil's Kz.
                        Pw(ix, j).kx = SoilHere.Kx
                        Pw(ix, j).ky = SoilHere.Kz
                        Pw(ix, j).nPoisson = SoilHere.v 'SOIL POISSON

                    End If


                Next j
            Next
        Else
            For i = 0 To npx
                ' In custom-line mode, the equivalent boring is regenerated at each column's X
                ' before that column's soils are sampled. The sampling then reads Borings(1)
                ' instead of MyB.
                Call DS.LayerLines(0).GenerateEquivalentBoringAtX(MyN, Pw(i, 0).X, DS, MyB, MySoils) 'Updates the boring in the user select center-line graph.
                For j = 0 To npy
                    If Pw(i, j).X <= MyW(1).X Then
                        ZG = Y_Surface(MyN, Pw(i, j).X, MyST, MyW(0))
                    Else
                        ZG = Y_Surface(MyN, Pw(i, j).X, MySTR, MyW(1))
                    End If

                    If Pw(i, j).Y <= ZG Then
                        If Pw(i, j).X <= MyW(0).X Then
                            SoilHere = SoilAt_XYZ(MyN, Pw(i, j).X, Pw(i, j).Y, MyST, Borings(1), MyW(0), MySoils, tempUserCode, False, DS, False, False, False)
                        ElseIf ((Pw(i, j).X > MyW(0).X) And (Pw(i, j).X <= MyW(1).X)) Then
                            SoilHere = SoilAt_XYZ(MyN, Pw(i, j).X, Pw(i, j).Y, MyST, Borings(1), MyW(0), MySoils, tempUserCode, False, DS, False, False, False)
                        ElseIf Pw(i, j).X > MyW(1).X Then
                            SoilHere = SoilAt_XYZ(MyN, Pw(i, j).X, Pw(i, j).Y, MySTR, Borings(1), MyW(1), MySoils, tempUserCode, False, DS, False, False, False)
                        End If

                        Pw(i, j).kx = SoilHere.Kx
                        Pw(i, j).ky = SoilHere.Kz
                        Pw(i, j).nPoisson = SoilHere.v
                    End If
                Next j
            Next

        End If
        ' NOW SET FULLY ACTIVIE AND FULLY NOT-ACTIVE FLOW-REGIONS:
        For ix = 0 To npx
            For j = 0 To npy
                ' Rows from Ny_A down form the active saturated region, and rows above it are
                ' flagged as above the water table.
                If j >= Ny_A(ix) Then
                    Pw(ix, j).IsActive = True
                    Pw(ix, j).IsAboveGWT = False
                Else
                    Pw(ix, j).IsActive = False
                    Pw(ix, j).IsAboveGWT = True

                End If
            Next
        Next


        'set up index points for walls
        'For left and center wall:
        nxW1R = idx + 1 + idy   'init
        ' Default wall 1 indices: the column on its face and the next column (its outer face).
        nxW2R = nxW1R + 1

        ' idy is reused here as the index of the column on wall 0's back face.
        idy = idx + 1
        nxW1 = idx
        nxW2 = idy

        ' When column idx does not sit exactly on MyW(0).X, the first column whose top node
        ' matches it is used instead.
        If Pw(idx, 0).X <> MyW(0).X Then
            For ix = 0 To Pw.GetUpperBound(0)
                If Pw(ix, 0).X = MyW(0).X Then
                    nxW1 = ix
                    idy = nxW1 + 1
                    Exit For
                End If
            Next

        End If

        If Pw(nxW1R, 0).X <> MyW(1).X Then
            For ix = 0 To Pw.GetUpperBound(0)
                If Pw(ix, 0).X = MyW(0).X Then
                    nxW1R = ix
                    nxW2R = ix + 1
                    Exit For
                End If
            Next

        End If

        'For right wall:
        Xtemp = Pw(nxW1R, 0).X
        Xtemp = Xtemp

    End Sub

    ''' <summary>
    ''' _____________________SET UP BOUNDARY ON THE GRID, ACCOUNT FOR THE EXCAVATION SIDE AND UNIFORM GWT ELEVATION BEHIND: ___________________________
    ''' </summary>
    Public Sub Set_DefaultFlowBoundaries_2WALLS(ByVal MyN As Integer, ByRef MyW() As Wall, _
                                    ByRef MyST As Stage, ByRef MySTR As Stage, _
                                    ByRef Pw(,) As GroundWaterPoint, ByRef GWT As GroundWater, _
                                    ByRef GWTR As GroundWater, _
                                   ByVal nxW1 As Integer, ByVal nxW2 As Integer, _
                                    ByVal nyW As Integer, _
                                    ByVal nxW1R As Integer, ByVal nxW2R As Integer, _
                                    ByVal nyWR As Integer)

        'INPUTS:
        'Pw(npx, npy) = 2D array of GWT grid points
        'eqz = equivalent fluid elevation=to be used as the initial head distribution through the grid

        Dim npx As Integer
        Dim npy As Integer
        ' The bounds come from the array, so they match the grid that was built.
        npx = Pw.GetUpperBound(0)
        npy = Pw.GetUpperBound(1)

        Dim i As Integer
        Dim j As Integer


        ' The head behind wall 0, in the excavation between the walls, and outside wall 1.
        Dim eqz As Double = GWT.Z(MyN)
        Dim eqzLeft As Double = GWT.Zexc(MyN)
        Dim eqzRight As Double = GWTR.Zexc(MyN)

        Dim Xmin As Double = MyW(0).X

        'SET BOUNDARIES-----------------------------------------------------------------------------

        'Pw(npx,npy) ---> ARRAY POINTS OF THE GWT GRID:
        'IdentifY and set special points (actual wall locations) within the GWT (Pw) array (2D): 

        'first define the grid boundaries (the easy ones):
        'sides of the grid with fully defined GWT (hydrostatic:1:d=eqz_noExc, or seepage condition 0 above eqz_noExc:h=eqz_noExc):

        'left side limit end of stage:
        If MyST.WallIsActive = True Then
            ' Rows 1 to nyW-1 on both faces of wall 0 are closed to flow. Each face starts at the
            ' head of its own side.
            For j = 1 To (nyW - 1)

                ' Left wall node:
                Pw(nxW1, j).ClosedFlow = True
                Pw(nxW1, j).DefinedHead = False
                Pw(nxW1, j).H = eqz
                Pw(nxW1, j).Ho = eqz
                Set_StandardGWTboundary(Pw, nxW1, j, 4)

                'Left of center wall node:
                Pw(nxW2, j).ClosedFlow = True
                Pw(nxW2, j).DefinedHead = False
                Pw(nxW2, j).H = eqzLeft
                Pw(nxW2, j).Ho = eqzLeft
                Set_StandardGWTboundary(Pw, nxW2, j, 2)


            Next

            'drain point 
            Pw(nxW1, nyW).ClosedFlow = True
            Pw(nxW1, nyW).DefinedHead = False
            Pw(nxW1, nyW).H = eqz
            Pw(nxW1, nyW).Ho = eqz
            Set_StandardGWTboundary(Pw, nxW1, j, 7)

            'side boundaries on wall 0 -----------------------------------------------
            Pw(nxW2, j).ClosedFlow = True
            Pw(nxW2, j).DefinedHead = False
            Pw(nxW2, j).H = eqzLeft
            Pw(nxW2, j).Ho = eqzLeft
            Set_StandardGWTboundary(Pw, nxW2, j, 8)
        End If

        'right side limit (left side of right wall):
        If MySTR.WallIsActive = True Then
            ' Wall 1 faces: the inner face starts at the excavation head and the outer face at the
            ' right head.
            For j = 1 To (nyWR - 1)

                'side boundaries on wall 1 -----------------------------------------------
                Pw(nxW1R, j).ClosedFlow = True
                Pw(nxW1R, j).DefinedHead = False
                Pw(nxW1R, j).H = eqzLeft
                Pw(nxW1R, j).Ho = eqzLeft
                Set_StandardGWTboundary(Pw, nxW1R, j, 4)

                'outer wall node of right side:
                Pw(nxW2R, j).ClosedFlow = True
                Pw(nxW2R, j).DefinedHead = False
                Pw(nxW2R, j).H = eqzRight
                Pw(nxW2R, j).Ho = eqzRight
                Set_StandardGWTboundary(Pw, nxW2R, j, 2)

            Next

            'drain point 
            Pw(nxW1R, nyWR).ClosedFlow = True
            Pw(nxW1R, nyWR).DefinedHead = False
            Pw(nxW1R, nyWR).H = eqzLeft
            Pw(nxW1R, nyWR).Ho = eqzLeft
            Set_StandardGWTboundary(Pw, nxW1R, j, 7)

            'side boundaries on wall 1 -----------------------------------------------
            Pw(nxW2R, j).ClosedFlow = True
            Pw(nxW2R, j).DefinedHead = False
            Pw(nxW2R, j).H = eqzRight
            Pw(nxW2R, j).Ho = eqzRight
            Set_StandardGWTboundary(Pw, nxW2R, j, 8)

        End If


        'LEFT SIDE OF MODEL:
        For j = 0 To npy

            ' The whole left edge, including both corners, has a fixed head at eqz.
            Pw(0, j).DefinedHead = True
            Pw(0, j).ClosedFlow = False
            Pw(0, j).Ho = eqz
            Pw(0, j).H = eqz

        Next

        'right side of grid:
        For j = 1 To (npy - 1)


            ' The right edge has a fixed head at eqzRight, with rows 0 and npy handled separately.
            Pw(npx, j).ClosedFlow = False
            Pw(npx, j).DefinedHead = True
            Pw(npx, j).Ho = eqzRight
            Pw(npx, j).H = eqzRight
            Set_StandardGWTboundary(Pw, npx, j, 4)


        Next j

        Pw(npx, npy).ClosedFlow = False
        Pw(npx, npy).DefinedHead = True
        Pw(npx, npy).Ho = eqzRight
        Pw(npx, npy).H = eqzRight
        Set_StandardGWTboundary(Pw, npx, npy, 6)


        'bottom of grid:
        For i = 1 To (npx - 1)

            'Bottom side of the model:
            'flow head is undefined first:
            Pw(i, npy).ClosedFlow = True
            Pw(i, npy).DefinedHead = False
            ' Bottom nodes are closed to flow. Their starting head is that of the zone their X
            ' falls in.
            If (Pw(i, npy).X > MyW(0).X) And Pw(i, npy).X < MyW(1).X Then
                Pw(i, npy).Ho = eqzLeft
                Pw(i, npy).H = eqzLeft
            ElseIf (Pw(i, npy).X <= MyW(0).X) Then
                Pw(i, npy).Ho = eqz
                Pw(i, npy).H = eqz

            ElseIf (Pw(i, npy).X >= MyW(1).X) Then
                Pw(i, npy).Ho = eqzRight
                Pw(i, npy).H = eqzRight
            End If

            Set_StandardGWTboundary(Pw, i, npy, 1)

        Next i


    End Sub


    ''' <summary>
    '''  ______________ SET UP THE GROUND WATER NODE GRID (trial nodes) WITH INITIAL PIEZOMETRIC HEAD DISTRIBUTION ______________
    ''' </summary>
    Public Sub Set_FullFlowNodes_2WALLS(ByVal MyN As Integer, ByRef MyW() As Wall, _
                                        ByRef Pw(,) As GroundWaterPoint, ByRef GWT As GroundWater, _
                                        ByRef GWTR As GroundWater, _
                                        ByRef Ny_A() As Integer, _
                                        ByVal nxW1 As Integer, ByVal nxW2 As Integer, _
                                        ByVal nyW As Integer, _
                                        ByVal nxW1R As Integer, ByVal nxW2R As Integer, _
                                        ByVal nyWR As Integer, _
                                        ByVal leftWallIsActiveB As Boolean, _
                                        ByVal RightWallIsActiveB As Boolean)

        Dim i As Integer
        Dim j As Integer
        Dim iLast As Integer
        Dim eqz As Double
        Dim EqzL As Double
        Dim EqzR As Double
        Dim EqzRight As Double
        Dim EqzLeft As Double
        Dim Ynew As Double

        Dim iXmax As Integer
        Dim jymax As Integer

        'equivalent piezometric surface elevation on the left hand-side
        eqz = GWT.Z(MyN)
        EqzL = GWT.Zexc(MyN)
        EqzR = GWTR.Zexc(MyN)

        'FIRST SET DEFINED WATER HEAD VALUES ON THE LEFT SIDE AND AT THE ARRAY ENDS ON THE LEFT WALL AND BORROW SIDES

        iXmax = Pw.GetUpperBound(0)
        jymax = Pw.GetUpperBound(1)

        ' By default this covers the columns left of wall 0. If the left wall is inactive, it runs
        ' through wall 0's back face.
        iLast = nxW1 - 1
        If leftWallIsActiveB = False Then
            iLast = nxW2
        End If

        For i = 1 To iLast
            ' Row 0 and the bottom row keep their boundary values, and nodes above the water table
            ' are skipped.
            For j = Math.Max(Ny_A(i), 1) To (jymax - 1)
                Pw(i, j).H = eqz
                Pw(i, j).Ho = eqz
                Set_StandardGWTboundary(Pw, i, j, 0)
            Next
        Next

        'do triangular shape for side below the diaphragm wall tip but above the system grid:
        If leftWallIsActiveB = True Then
            ' This is the head gradient across wall 0's thickness, so nxW1 and nxW2 must have
            ' different X. For example, eqz 8, EqzL 2 and a width of 1 give -6, so the midpoint
            ' starts at 5.
            EqzLeft = (EqzL - eqz) / (Pw(nxW2, nyW).X - Pw(nxW1, nyW).X)
        End If

        If leftWallIsActiveB = True Then
            ' Only the rows below the tip are interpolated; the face rows above keep their
            ' boundary heads.
            For i = nxW1 To nxW2
                For j = nyW + 1 To (jymax - 1)
                    'Linear interpolation for  head for intermediate points in the middle of the grid:
                    Pw(i, j).H = eqz + EqzLeft * (Pw(i, j).X - Pw(nxW1, nyW).X)
                    ' Ho starts equal to H.
                    Pw(i, j).Ho = Pw(i, j).H
                    Set_StandardGWTboundary(Pw, i, j, 0)
                Next
            Next
        End If

        'Now set defined head flowrates for borrow side segment underlying system-grid (no-triangular shape part):
        If RightWallIsActiveB = False Then
            iLast = nxW2R
        Else
            iLast = nxW1R
        End If

        ' The excavation between the walls starts at a uniform head EqzL.
        For i = (nxW2 + 1) To iLast
            For j = Math.Max(Ny_A(i), 1) To (jymax - 1)
                Pw(i, j).H = EqzL
                Pw(i, j).Ho = EqzL
                Set_StandardGWTboundary(Pw, i, j, 0)
            Next
        Next

        If RightWallIsActiveB = True Then
            ' This gradient runs from EqzL to EqzR across wall 1's thickness.
            EqzRight = (EqzR - EqzL) / (Pw(nxW2R, nyWR).X - Pw(nxW1R, nyWR).X)
        End If

        If RightWallIsActiveB = True Then
            For i = nxW1R To nxW2R
                For j = nyWR + 1 To (jymax - 1)
                    Pw(i, j).H = EqzL + EqzRight * (Pw(i, j).X - Pw(nxW1R, nyWR).X)
                    Pw(i, j).Ho = Pw(i, j).H
                    Set_StandardGWTboundary(Pw, i, j, 0)
                Next
            Next
        End If



        ' Starting at nxW1R+2 skips wall 1's two columns, which the interpolation covers when wall
        ' 1 is active.
        For i = (nxW1R + 2) To (iXmax - 1)
            For j = Math.Max(Ny_A(i), 1) To (jymax - 1)
                Pw(i, j).H = EqzR
                Pw(i, j).Ho = EqzR
                Set_StandardGWTboundary(Pw, i, j, 0)
            Next
        Next
        i = i
    End Sub

End Module
