Partial Module MOD_Buildings

    ''' <summary>
    ''' Builds the whole rectangular model into B: footings and columns at every grid intersection,
    ''' one floor panel per bay and level, optional grade and floor beams, then basement, exterior
    ''' and interior walls, and finally rotates everything by B.THETA about (B.X0, B.Y0). Every
    ''' per-stage array is sized 0 To nST, so nST is the last stage index and nST + 1 stages are set
    ''' up. Only MyI.UnitSystem is read from MyI. Footings, columns and floors are re-dimensioned
    ''' without Preserve and B.Walls is cleared, so their earlier contents are discarded on each
    ''' call.
    ''' </summary>
    Sub Create_RectBuilding(ByRef B As Building, ByVal HasBeams As Boolean, ByVal HasGradeBeams As Boolean, ByVal HasExteriorWalls As Boolean, ByVal HasInteriorWalls As Boolean, ByRef nST As Integer, ByRef MyI As MODprojectInfo.ProjectInformation)
        ' *********************************************************************************************************
        ' * Create Rectangular Building FOR STATICALLY INDETERMINATE FOOTINGS main building object
        ' * Assumes a uniform column distribution in plan, in one Z level for each floor
        ' * B.Columns(i, j, k) i found going in X direction, j in Y direction, k along Z direction from FOUNDATION To TOP
        ' * X0 and Y0, which determine the building location is is the left lower corner with X and Y minimums
        ' * Assumes that B.nXcol and B.nYcol produce an equal or larger number of columns than the beams/girders or rafters in each direction
        ' * HasBeams is a boolean flag that if true will include floor/roof divider beams
        ' * HasGradeBeams is a boolean flag that if true will include grade divider beams between columns or base of walls for each wall seperately, Not to share the load of both walls
        ' * HasInteriorWalls is a Boolean flag that if true will create Interior Walls along an Y direction dividing each floor
        ' * HasExteriorWalls is a boolean flag that if true will create faced Exterior Walls around the building along an X and Y direction dividing each floor
        ' * nST is the number of nSTages to be generated
        ' * Created ON : 22 - OCT - 2012
        ' *********************************************************************************************************
        ' 1. Dimension all variables first local/private
        Dim i, j, k, ic, ntot, nrc, kk As Integer
        Dim LenX, LenY As Double
        Dim nCols, nColsB As Integer
        Dim ZGB, DZB, Zf, Z1, DZbas, dDZf As Double
        Dim Load As Boolean
        Dim dlBd(), dlFd() As Double
        Dim DX, DY As Double
        Dim nXcol, nYcol, indEx As Integer
        Dim dlB(), dt() As Double
        Dim Zwg As Double
        Dim nbV, bExtWalls, bSecWalls As Integer

        ' 2. Evaluate parameters to mind first before adapting to the details of the building

        ' Determine number of divisions in X(I) and Y(J) main direction of VB arrays - column index numbers
        nXcol = B.nXcol - 1   ' Number of divisions - spaces between columns in X direction (Length of array -1)
        ' B.nXcol and B.nYcol count column lines, while nXcol and nYcol here count bays. Column
        ' indices therefore run 0 To nXcol and panel indices 0 To nXcol - 1; for example 4 column
        ' lines give 3 bays.
        nYcol = B.nYcol - 1   ' Number of divisions - spaces between columns in Y direction


        ' Number of columns per floor - Do the main determination here
        nCols = nXcol * nYcol    ' Number of columns minus one

        ' Grade beam elevation used when there is a basement: one footing thickness below the
        ' basement depth. With GradeEL = 0, Hb = 3 and FootT = 0.6 this is -3.6.
        ZGB = B.GradeEL - B.Hb - B.FootT     ' Grade beam elevation
        ' Z1 is the base slab level, the basement depth below grade raised by the base slab
        ' thickness. With GradeEL = 0, Hb = 3 and FloorTBase = 0.2, Z1 = -2.8.
        Z1 = B.GradeEL - B.Hb + B.FloorTBase
        ' Keeps the base slab from rising above grade when FloorTBase exceeds Hb, for example with
        ' Hb = 0. DZbas then becomes zero and basement columns get zero length.
        Z1 = Math.Min(Z1, B.GradeEL)
        Zf = B.GradeEL
        If B.nBasement > 0 Then
            ' Each basement storey gets an equal share of the depth from Z1 up to grade. Z1 = -2.8
            ' with two basement levels gives 1.4 each. Without a basement DZbas stays zero.
            DZbas = (Zf - Z1) / B.nBasement    ' Computue basement height
        Else
            ' Without a basement the grade beam sits below grade by the footing and base slab
            ' thicknesses, regardless of Hb. For example 0 - 0.6 - 0.2 = -0.8.
            ZGB = Zf - B.FootT - B.FloorTBase
        End If
        If B.nFloors > 0 Then
            ' Superstructure storeys share B.H equally, so H = 9 over 3 floors gives 3. With no
            ' floors dDZf stays zero, and every superstructure level computed below collapses onto
            ' GradeEL.
            dDZf = (B.H) / (B.nFloors)   ' Compute superstructure height
        End If

        ' Building-level activity flags, one per stage. Preserve keeps any existing entries, but
        ' the loop then sets them all to True.
        ReDim Preserve B.IsActive(nST)
        For i = 0 To nST : B.IsActive(i) = True : Next

        ' 3. Now Start creating the columns and stuff

        '  Footings are created very differently because they are statically determinate and are only functions of the reference Bx, By and specified loads
        '  Note that BX and BY are not the same as the dimensions of the building, these are the reference dimensions applied to center columns
        ReDim B.Foot(nXcol, nYcol)
        ' Bay spacing: Xwidth = 18 over 3 bays gives 6. With a single column line this divides by
        ' zero, and since this is Double division it yields an infinite or NaN spacing rather than
        ' an error.
        LenX = B.Xwidth / nXcol
        LenY = B.Ywidth / nYcol
        ntot = -1
        For i = 0 To nXcol
            For j = 0 To nYcol
                Define_FootingNstages(B.Foot(i, j), nST)
                B.Foot(i, j).IsSurface = False
                B.Foot(i, j).IsRectangular = True
                B.Foot(i, j).Name = "Foot i= " & i & ", j=" & j
                ' The grid runs toward smaller X as i grows and toward larger Y as j grows,
                ' starting at (X0, Y0). Columns, floor corners, beams and walls below all follow
                ' this sign convention, and the beam end set-backs depend on it.
                B.Foot(i, j).X = B.X0 - LenX * i
                B.Foot(i, j).Y = B.Y0 + LenY * j
                B.Foot(i, j).Bx = B.FootBx
                B.Foot(i, j).By = B.FootBy
                B.Foot(i, j).T = B.FootT
                ' Subdivision steps are one tenth of the footing plan size, so FootBx = 3 gives Dx
                ' = 0.3.
                B.Foot(i, j).Dx = B.FootBx / 10
                B.Foot(i, j).Dy = B.FootBy / 10
                B.Foot(i, j).Dyw = 1
                B.Foot(i, j).nMin = 2
                For ic = 0 To nST
                    ' Every footing sits at the grade beam elevation in every stage.
                    B.Foot(i, j).Z(ic) = ZGB
                    B.Foot(i, j).IsActive(ic) = True
                Next
            Next ' j  Columns
        Next ' i  COlumns

        ' Set basement columns first with the dimensions provided
        ReDim B.Columns(nXcol, nYcol, B.nFloors + B.nBasement - 1)
        ntot = -1

        If B.nBasement > 0 Then
            For k = 0 To B.nBasement - 1
                For i = 0 To nXcol
                    For j = 0 To nYcol
                        ntot = ntot + 1
                        Redim_BuildingColForStages(nST, B.Columns(i, j, k))
                        B.Columns(i, j, k).SEC = B.ColSec
                        B.Columns(i, j, k).Name = "COL Bas: i= " & i & ", j= " & j & " Lev= " & k
                        B.Columns(i, j, k).Xb = B.X0 - i * LenX
                        B.Columns(i, j, k).Yb = B.Y0 + j * LenY
                        ' Basement column k spans from Z1 + k * DZbas to the next step, so the top
                        ' basement column ends exactly at GradeEL. With Z1 = -2.8 and DZbas = 1.4,
                        ' level 0 spans -2.8 to -1.4 and level 1 spans -1.4 to 0.
                        B.Columns(i, j, k).Zb = Z1 + k * DZbas
                        B.Columns(i, j, k).Xt = B.X0 - i * LenX
                        B.Columns(i, j, k).Yt = B.Y0 + j * LenY
                        B.Columns(i, j, k).Zt = Z1 + (k + 1) * DZbas
                        B.Columns(i, j, k).MAT.g = B.ColDENS
                    Next
                Next
            Next
        End If

        If B.nFloors > 0 Then
            ' Superstructure columns continue the same k index after the basement levels, so level
            ' index k equals nBasement plus the storey number.
            For k = 0 + B.nBasement To B.nFloors + B.nBasement - 1
                For i = 0 To nXcol
                    For j = 0 To nYcol
                        ntot = ntot + 1
                        Redim_BuildingColForStages(nST, B.Columns(i, j, k))
                        B.Columns(i, j, k).SEC = B.ColSec
                        B.Columns(i, j, k).Name = "COL Sup: i= " & i & ", j= " & j & " Lev= " & k
                        B.Columns(i, j, k).Xb = B.X0 - i * LenX
                        B.Columns(i, j, k).Yb = B.Y0 + j * LenY
                        ' Elevations are measured up from grade by the storey number k -
                        ' nBasement. With nBasement = 2 and dDZf = 3, k = 3 spans 3 to 6.
                        B.Columns(i, j, k).Zb = B.GradeEL + (k - B.nBasement) * dDZf
                        B.Columns(i, j, k).Xt = B.X0 - i * LenX
                        B.Columns(i, j, k).Yt = B.Y0 + j * LenY
                        B.Columns(i, j, k).Zt = B.GradeEL + (k + 1 - B.nBasement) * dDZf
                        B.Columns(i, j, k).MAT.g = B.ColDENS
                    Next
                Next
            Next
        End If

        ' This is the product of the three upper bounds of Columns. With no floors and no basement
        ' the k bound is -1, so for a grid of at least one bay each way the product is negative
        ' and the routine leaves after building footings only. A single level gives bound 0 and a
        ' product of 0, which still continues.
        nrc = B.Columns.GetUpperBound(0) * B.Columns.GetUpperBound(1) * B.Columns.GetUpperBound(2)
        If nrc >= 0 Then
            ntot = -1
            For i = 0 To nXcol
                For j = 0 To nYcol
                    ' Level 0 columns sit on footings, so their lower link K is -1, the value used
                    ' throughout for "no column below".
                    B.Columns(i, j, 0).Bot_ColIndexI = i
                    B.Columns(i, j, 0).Bot_ColIndexJ = j
                    B.Columns(i, j, 0).Bot_ColIndexK = -1
                    B.Columns(i, j, 0).Top_ColIndexI = i
                    B.Columns(i, j, 0).Top_ColIndexJ = j

                    ' The upper link points to level 1 only when a second level exists; -1 marks
                    ' no column above.
                    If B.nFloors + B.nBasement > 1 Then
                        B.Columns(i, j, 0).Top_ColIndexK = 1                      ' Next column goes up
                    Else
                        B.Columns(i, j, 0).Top_ColIndexK = -1                      ' Next column goes up
                    End If

                    For ic = 0 To nST
                        B.Columns(i, j, 0).IsSupportedOnFooting(ic) = True               ' All columns at bottom are seated on footings
                        If B.nFloors + B.nBasement > 1 Then
                            B.Columns(i, j, 0).IsSupportingCol(ic) = True           ' The bottom column supports the next column up
                        Else
                            B.Columns(i, j, 0).IsSupportingCol(ic) = False
                        End If
                        ' An exception while setting this flag is shown in a message box and the
                        ' loop carries on. The column still gets its IsActive flag for this stage.
                        Try
                            B.Columns(i, j, 0).IsSupportedOnCol(ic) = False                ' Assume the bottom colum is not supported on another column
                        Catch ex As Exception
                            MsgBox(ex.ToString, vbOKOnly, "DEEP: ERROR Creating Building On Supported Columns")
                        End Try
                        B.Columns(i, j, 0).IsActive(ic) = True
                    Next ' ic = 0 To nST
                Next ' j = 0 To nYcol
            Next ' i = 0 To nXcol

            If (B.nFloors + B.nBasement > 1) Then
                For k = 1 To B.nFloors + B.nBasement - 1
                    For i = 0 To nXcol
                        For j = 0 To nYcol
                            ntot = ntot + 1
                            ' Columns above level 0 link to the same (i, j) one level down and one
                            ' level up. The topmost level gets Top_ColIndexK = -1 and
                            ' IsSupportingCol = False in every stage.
                            B.Columns(i, j, k).Top_ColIndexI = i
                            B.Columns(i, j, k).Bot_ColIndexI = i
                            B.Columns(i, j, k).Top_ColIndexJ = j
                            B.Columns(i, j, k).Bot_ColIndexJ = j

                            ' Set indexK for top and bottom column - works for small buildings
                            If (k < B.nFloors + B.nBasement - 1) Then
                                B.Columns(i, j, k).Top_ColIndexK = k + 1                      ' Next column goes up
                            Else
                                B.Columns(i, j, k).Top_ColIndexK = -1                      ' Last level, no column above
                            End If
                            B.Columns(i, j, k).Bot_ColIndexK = k - 1                   ' Previous column i, j, on lower lvel
                            For ic = 0 To nST
                                ' Nex Column seated on the one defined before (below)
                                B.Columns(i, j, k).IsSupportedOnFooting(ic) = False              ' The columns that are not in the last level are not supported by foundation
                                B.Columns(i, j, k).IsSupportedOnCol(ic) = True                   ' The columns in levels other than ground are supported on columns
                                B.Columns(i, j, k).IsSupportingCol(ic) = True                    ' Column will support another one column up
                                If k = B.nBasement + B.nFloors - 1 Then
                                    B.Columns(i, j, k).IsSupportingCol(ic) = False ' Unless it is the last level which will not support another column
                                End If
                                B.Columns(i, j, k).IsActive(ic) = True
                            Next
                        Next
                    Next
                Next
            End If
        Else
            ' Reached only when nrc is negative. No floors, beams or walls are created, and the
            ' rotation at the end is skipped.
            Exit Sub
        End If

        ' 4. Define floor related numbers
        k = B.nFloors + B.nBasement
        i = nXcol - 1
        j = nYcol
        ntot = nXcol * nYcol * k - 1
        ' One floor panel per bay, with one more level than there are column levels. Level 0 is
        ' the base slab and level nBasement + nFloors is the roof, carried by the top column
        ' level. One basement and two floors give floor levels 0 To 3.
        ReDim B.Floors(nXcol - 1, nYcol - 1, k)
        ' Per-level slab data: dlB holds the elevation, dt the thickness, dlBd the live load and
        ' dlFd the dead load. Each has nBasement + nFloors + 1 entries to match the floor levels.
        ReDim dlB(k)
        ReDim dt(k)
        ReDim dlBd(k)
        ReDim dlFd(k)

        If B.nBasement > 0 Then
            ' Define LEVELS FOR FLOORS (CENTER OF SLAB) N, S, ELEVATIONS, from bottom to top, especially from the basement
            dlB(0) = Z1
            ntot = -1
            If B.nBasement > 0 Then
                For i = 0 To B.nBasement - 1
                    ntot = ntot + 1
                    ' Basement slab levels start at Z1 and step by DZbas, and they use the
                    ' basement thickness and loads FloorTB, LLB and DLB.
                    dlB(i) = dlB(0) + i * DZbas
                    dt(i) = B.FloorTB
                    dlBd(ntot) = B.LLB
                    dlFd(ntot) = B.DLB
                Next
            End If
            If B.nFloors >= 0 Then
                ' Runs nFloors + 1 times: the first pass puts a slab at grade and the last is the
                ' roof at GradeEL + H. ntot continues after the basement entries, so one basement
                ' level and two floors give Z1, GradeEL, GradeEL + dDZf and GradeEL + H.
                For i = 0 To B.nFloors
                    ntot = ntot + 1
                    dlB(ntot) = B.GradeEL + i * dDZf
                    dt(ntot) = B.FloorT
                    dlBd(ntot) = B.LL
                    dlFd(ntot) = B.DL
                Next
            End If
            ' The lowest slab always takes the base slab thickness, replacing the thickness
            ' written for it above.
            dt(0) = B.FloorTBase
        Else
            dlB(0) = Z1
            ntot = -1
            ' Without a basement the first pass overwrites dlB(0), so the base slab sits at
            ' GradeEL rather than Z1.
            If B.nFloors >= 0 Then
                For i = 0 To B.nFloors
                    ntot = ntot + 1
                    dlB(ntot) = B.GradeEL + i * dDZf
                    dt(ntot) = B.FloorT
                    dlBd(ntot) = B.LL
                    dlFd(ntot) = B.DL
                Next
            End If
            dt(0) = B.FloorTBase
        End If

        ' Create the Floors as objects in REV 21 and beyond
        ' Define first level of Floors( in this case foot level which defines the level of the column top where it supports the first floor
        Zwg = B.FloorTBase

        ntot = -1
        For k = 0 To B.nFloors + B.nBasement
            For i = 0 To nXcol - 1
                For j = 0 To nYcol - 1
                    ' Each panel has four corners, indices 0 To 3, for both coordinates and
                    ' supporting column indices.
                    Redim_BuildingFloorForStages(nST, B.Floors(i, j, k), 3)
                    ReDim Preserve B.Floors(i, j, k).X(3)
                    ReDim Preserve B.Floors(i, j, k).Y(3)
                    ReDim Preserve B.Floors(i, j, k).Sup_ColIndexI(3)
                    ReDim Preserve B.Floors(i, j, k).Sup_ColIndexJ(3)
                    ReDim Preserve B.Floors(i, j, k).Sup_ColIndexK(3)

                    B.Floors(i, j, k).name = "Floor Lev= " & k & ", i= " & i & " j= " & j

                    ' Corner order is 0 at (i, j), 1 at (i + 1, j), 2 at (i + 1, j + 1), 3 at (i,
                    ' j + 1). Edge 0 joins corners 0 and 1 (low j side), edge 1 joins 1 and 2 (i +
                    ' 1 side), edge 2 joins 3 and 2 (j + 1 side), and edge 3 joins 0 and 3 (i
                    ' side). Beam SupIndex and wall Load_Index values below refer to these edges.
                    B.Floors(i, j, k).X(0) = B.X0 - i * LenX
                    B.Floors(i, j, k).X(1) = B.X0 - (i + 1) * LenX
                    B.Floors(i, j, k).X(2) = B.Floors(i, j, k).X(1)
                    B.Floors(i, j, k).X(3) = B.Floors(i, j, k).X(0)
                    B.Floors(i, j, k).Y(0) = B.Y0 + j * LenY
                    B.Floors(i, j, k).Y(1) = B.Floors(i, j, k).Y(0)
                    B.Floors(i, j, k).Y(2) = B.Y0 + (j + 1) * LenY
                    B.Floors(i, j, k).Y(3) = B.Floors(i, j, k).Y(2)
                    ' Level k takes its elevation and thickness from the per-level arrays above,
                    ' so the base slab gets FloorTBase and every later level gets FloorT or
                    ' FloorTB.
                    B.Floors(i, j, k).Z = dlB(k)    ' Not sure that dlB()
                    B.Floors(i, j, k).T = dt(k)     ' Not sure that dt() is Floor Thickeness,
                    ' may be beam depth up or base floor thickeness
                    For ic = 0 To nST
                        B.Floors(i, j, k).IsActive(ic) = True
                        ' dlBd holds the live load and dlFd the dead load, the same value in every
                        ' stage.
                        B.Floors(i, j, k).LL(ic) = dlBd(k)   ' Live Load defined generally at 20psf for all buildings for now in MyI reading
                        B.Floors(i, j, k).DL(ic) = dlFd(k) ' Dead load defined at 35 PSF right now for all buildings for now in MyI reading
                    Next ic
                Next
            Next
        Next


        ' DEFINE ALL FLOORS and their support Column indices
        ' Put proposed column index numbers in each floor for all the square Plan area of the building
        ntot = -1

        For k = 0 To B.nBasement + B.nFloors
            For i = 0 To nXcol - 1
                For j = 0 To nYcol - 1
                    ntot = ntot + 1
                    ' Assume floors lie on footings if we are at level 1 or the lowest level relative to the grade level
                    If (k = 0) Then
                        ' Only level 0 is flagged True for footing and wall support. Column support
                        ' is the reverse, since level 0 has no columns below it.
                        Load = True
                    Else
                        Load = False
                    End If
                    ' Assume that All Floors at and above B.nBasement +1 Are supported by Columns BELOW the floor
                    ReDim Preserve B.Floors(i, j, k).IsSupportedOnFooting(3)
                    ReDim Preserve B.Floors(i, j, k).Sup_ColIndexI(3)
                    ReDim Preserve B.Floors(i, j, k).Sup_ColIndexJ(3)
                    ReDim Preserve B.Floors(i, j, k).Sup_ColIndexK(3)

                    B.Floors(i, j, k).IsSupportedOnFooting(0) = Load
                    B.Floors(i, j, k).IsSupportedOnFooting(1) = Load
                    B.Floors(i, j, k).IsSupportedOnFooting(2) = Load
                    B.Floors(i, j, k).IsSupportedOnFooting(3) = Load

                    B.Floors(i, j, k).Sup_ColIndexI(0) = i
                    B.Floors(i, j, k).Sup_ColIndexI(1) = i + 1
                    B.Floors(i, j, k).Sup_ColIndexI(2) = i + 1
                    B.Floors(i, j, k).Sup_ColIndexI(3) = i
                    B.Floors(i, j, k).Sup_ColIndexJ(0) = j
                    B.Floors(i, j, k).Sup_ColIndexJ(1) = j
                    B.Floors(i, j, k).Sup_ColIndexJ(2) = j + 1
                    B.Floors(i, j, k).Sup_ColIndexJ(3) = j + 1
                    ' A panel is carried by the columns of the level below it. Level 0 gets -1,
                    ' the same "no column below" value used for columns on footings, and the roof
                    ' uses the top column level.
                    B.Floors(i, j, k).Sup_ColIndexK(0) = k - 1
                    B.Floors(i, j, k).Sup_ColIndexK(1) = k - 1
                    B.Floors(i, j, k).Sup_ColIndexK(2) = k - 1
                    B.Floors(i, j, k).Sup_ColIndexK(3) = k - 1
                    ' Storey number relative to grade: negative for basement levels and 0 for the
                    ' slab at grade. With nBasement = 2, k = 0 gives -2.
                    B.Floors(i, j, k).Level_N = -B.nBasement + k
                    For ic = 0 To nST
                        ' Starting from the second floor on, all floors have 4 columns on each corner from the layer below on the top level
                        B.Floors(i, j, k).IsSupportedOnCol(0, ic) = Not Load
                        B.Floors(i, j, k).IsSupportedOnCol(1, ic) = Not Load
                        B.Floors(i, j, k).IsSupportedOnCol(2, ic) = Not Load
                        B.Floors(i, j, k).IsSupportedOnCol(3, ic) = Not Load
                        B.Floors(i, j, k).IsSupportedOnWall(0, ic) = Load
                        B.Floors(i, j, k).IsSupportedOnWall(1, ic) = Load
                        B.Floors(i, j, k).IsSupportedOnWall(2, ic) = Load
                        B.Floors(i, j, k).IsSupportedOnWall(3, ic) = Load
                    Next
                Next
            Next
        Next

        ' DEFINE BEAMS on the floor level  (CURRENT LOGIC)
        ' 5. Define BEAMS As objects using the number determined in previous routine To find Now the The columns in the X And Y directions
        ' Count the beams of one level: beams running in X direction, then beams running in Y direction
        ntot = -1
        ' Counts the beams of one level: nXcol * (nYcol + 1) along X, then (nXcol + 1) * nYcol
        ' along Y. Counting from -1 leaves nbV as the last index, not the count. With 3 by 2 bays
        ' this is 9 + 8 = 17 beams and nbV = 16.
        For i = 0 To nXcol - 1
            For j = 0 To nYcol
                ntot = ntot + 1
            Next
        Next
        For i = 0 To nXcol
            For j = 0 To nYcol - 1
                ntot = ntot + 1
            Next
        Next
        nbV = ntot

        ' These follow the HasExteriorWalls and HasInteriorWalls arguments. The wall sections
        ' below test B.HasExteriorWalls and B.HasInteriorWalls instead, so the two settings act
        ' independently. Integers start at zero, so an unset flag adds nothing.
        If HasExteriorWalls Then bExtWalls = 1
        If HasInteriorWalls Then bSecWalls = 1
        DX = B.FootBx / 2
        DY = B.FootBy / 2

        ' je crains que la sequence des boucles puisse produire une deformation
        ' en deux dimensions bidimensionnelle du systeme. Que je dois utiliser les
        ' elements finis meme si l'analyse est statique et non dynamique
        ' peut etre on pourrait mettre dans une sub separee pour engager le niveau
        ' global et ensuite specifier les poteaux qui ne sont pas finalement en croix, ca
        ' pourrait etre disons un point important, si ces structures ne sont pas rotatoires en deux
        ' dimensions cad carrees, ll n y aura pas d attache avec les autres et il faut donc
        ' les discretiser a deux dimensions avec des elements finis a 6 degres de liberte
        If HasGradeBeams Then
            ' Grade beams fill indices 0 To nbV exactly, X-direction beams first and then
            ' Y-direction beams, in the same loop order used to count nbV.
            ReDim Preserve B.Beams(nbV)
            Try
                ' DEFINE BEAM X , Y1INVERSION POUR POUVOIR DEFINIR LES COMOSANTES DE CES POTEAUX INVERSES EN X och & OCH - 25SEPT 2009
                ntot = -1
                For i = 0 To nXcol - 1
                    For j = 0 To nYcol

                        ntot = ntot + 1

                        ' Beams on the first and last Y lines lie on the perimeter. The third
                        ' argument is one lower for them than for interior lines, and each rises
                        ' by one when the matching wall argument is set.
                        If j = 0 Or j = nYcol Then
                            Redim_BuildingBeamForStages(nST, B.Beams(ntot), 0 + bExtWalls)
                        Else
                            Redim_BuildingBeamForStages(nST, B.Beams(ntot), 1 + bSecWalls)
                        End If

                        If j < nYcol Then
                            ' Grade beam ends are set back half a footing width from each column
                            ' line, so the beam spans between footing faces. Because X decreases
                            ' with i, subtracting from X(0) and adding to X(1) both move inward:
                            ' with LenX = 6 and FootBx = 2 the beam runs from X0 - 1 to X0 - 5.
                            B.Beams(ntot).X1 = B.Floors(i, j, 0).X(0) - B.FootBx / 2
                            B.Beams(ntot).X2 = B.Floors(i, j, 0).X(1) + B.FootBx / 2
                            B.Beams(ntot).Y1 = B.Floors(i, j, 0).Y(0)
                            B.Beams(ntot).Y2 = B.Floors(i, j, 0).Y(1)
                            B.Beams(ntot).Z1 = B.Floors(i, j, 0).Z - B.Floors(i, j, 0).T ' Beam Z1 elevation minus half its depth a little lower than the floor
                            B.Beams(ntot).Z2 = B.Beams(ntot).Z1
                        Else
                            ' There is no panel at j = nYcol, so the beam on the last line takes
                            ' its geometry from edge 2 of the panel just below it.
                            B.Beams(ntot).X1 = B.Floors(i, nYcol - 1, 0).X(3) - B.FootBx / 2
                            B.Beams(ntot).X2 = B.Floors(i, nYcol - 1, 0).X(2) + B.FootBx / 2
                            B.Beams(ntot).Y1 = B.Floors(i, nYcol - 1, 0).Y(3)
                            B.Beams(ntot).Y2 = B.Floors(i, nYcol - 1, 0).Y(2)
                            B.Beams(ntot).Z1 = B.Floors(i, nYcol - 1, 0).Z - B.Floors(i, nYcol - 1, 0).T ' Beam Z1 elevation minus half its depth a little lower than the floor
                            B.Beams(ntot).Z2 = B.Beams(ntot).Z1
                        End If

                        B.Beams(ntot).SEC = B.GradeBeam
                        ' Only unit systems 1 and 2 assign a grade beam density here; for any
                        ' other value this routine leaves MAT.g unset. The Y-direction grade beams
                        ' below assign MAT.g the same way.
                        Select Case MyI.UnitSystem
                            Case 1
                                B.Beams(ntot).MAT.g = 0.15
                            Case 2
                                B.Beams(ntot).MAT.g = 25
                        End Select
                        B.Beams(ntot).IsSupportedOnFooting = True
                        ' Define indexes of columns supporting each beam to identify what load to add from columns
                        B.Beams(ntot).Sup_ColIndex1I = i
                        B.Beams(ntot).Sup_ColIndex1J = j
                        ' K = -1 at both ends ties the grade beam to the column bases at footing
                        ' level.
                        B.Beams(ntot).Sup_ColIndex1K = -1
                        B.Beams(ntot).Sup_ColIndex2I = i + 1
                        B.Beams(ntot).Sup_ColIndex2J = j
                        B.Beams(ntot).Sup_ColIndex2K = -1

                        ' Establish location of suporting FLOORS to identify adjascent slabs on the same level if At all
                        If j = 0 Then
                            ' Beam1 is supported on an exterior face only on the same floor level, beam2 only the outer edge
                            For indEx = 0 To nST
                                ' Array below identifies the 3D locations of the floors that support the beam
                                B.Beams(ntot).SupType(0) = 0
                                ' Support data is written per stage, but every stage gets the same
                                ' values. SupType is indexed only by support slot, not by stage.
                                B.Beams(ntot).SupFL_I(0, indEx) = i
                                B.Beams(ntot).SupFL_J(0, indEx) = j
                                B.Beams(ntot).SupFL_K(0, indEx) = 0

                                B.Beams(ntot).SupIndex(0, indEx) = 0 ' Defines that beams location is based on right side of top of floor edge I, J1
                                ' Define the beam building item as a supporting beam
                                ' i, j may be adesign description
                                kk = 0
                                ' Each beam records the panel and edge it lies on, and that panel
                                ' points back through HasBeam(edge, stage) and BeamIndex(edge).
                                ' The wall height sections read these marks, so beams must be
                                ' built before walls. Grade beams mark only level 0 panels.
                                B.Floors(B.Beams(ntot).SupFL_I(kk, indEx), B.Beams(ntot).SupFL_J(kk, indEx), B.Beams(ntot).SupFL_K(kk, indEx)).HasBeam(B.Beams(ntot).SupIndex(kk, indEx), indEx) = True
                                B.Floors(B.Beams(ntot).SupFL_I(kk, indEx), B.Beams(ntot).SupFL_J(kk, indEx), B.Beams(ntot).SupFL_K(kk, indEx)).BeamIndex(B.Beams(ntot).SupIndex(kk, indEx)) = ntot
                            Next
                        ElseIf j = nYcol Then
                            For indEx = 0 To nST
                                ' Array below identifies the level of the floor that supports the beam
                                B.Beams(ntot).SupType(0) = 0
                                B.Beams(ntot).SupFL_I(0, indEx) = i
                                ' The last line has no panel of its own, so the beam is recorded
                                ' on panel j - 1.
                                B.Beams(ntot).SupFL_J(0, indEx) = j - 1
                                B.Beams(ntot).SupFL_K(0, indEx) = 0

                                B.Beams(ntot).SupIndex(0, indEx) = 2 ' Defines that beams location is based on right side of top of floor edge

                                ' Define the beam building item as a supporting beam
                                ' i, j may be adesign description
                                kk = 0
                                B.Floors(B.Beams(ntot).SupFL_I(kk, indEx), B.Beams(ntot).SupFL_J(kk, indEx), B.Beams(ntot).SupFL_K(kk, indEx)).HasBeam(B.Beams(ntot).SupIndex(kk, indEx), indEx) = True
                                B.Floors(B.Beams(ntot).SupFL_I(kk, indEx), B.Beams(ntot).SupFL_J(kk, indEx), B.Beams(ntot).SupFL_K(kk, indEx)).BeamIndex(B.Beams(ntot).SupIndex(kk, indEx)) = ntot
                            Next
                        Else
                            For indEx = 0 To nST

                                ' Array below identifies the level of the floor that supports the beam
                                B.Beams(ntot).SupType(0) = 0
                                ' An interior line is shared by two panels, so two support slots
                                ' are filled, panel j - 1 first and then panel j.
                                B.Beams(ntot).SupFL_I(0, indEx) = i
                                B.Beams(ntot).SupFL_J(0, indEx) = j - 1
                                B.Beams(ntot).SupFL_K(0, indEx) = 0
                                B.Beams(ntot).SupIndex(0, indEx) = 2 ' Defines that top of floor face edge is right side

                                ' Define the beam building item as a supporting beam
                                ' i, j may be adesign description
                                kk = 0
                                B.Floors(B.Beams(ntot).SupFL_I(kk, indEx), B.Beams(ntot).SupFL_J(kk, indEx), B.Beams(ntot).SupFL_K(kk, indEx)).HasBeam(B.Beams(ntot).SupIndex(kk, indEx), indEx) = True
                                B.Floors(B.Beams(ntot).SupFL_I(kk, indEx), B.Beams(ntot).SupFL_J(kk, indEx), B.Beams(ntot).SupFL_K(kk, indEx)).BeamIndex(B.Beams(ntot).SupIndex(kk, indEx)) = ntot

                                ' Array below identifies the level of the floor that supports the beam
                                B.Beams(ntot).SupType(1) = 0
                                B.Beams(ntot).SupFL_I(1, indEx) = i
                                B.Beams(ntot).SupFL_J(1, indEx) = j
                                B.Beams(ntot).SupFL_K(1, indEx) = 0
                                B.Beams(ntot).SupIndex(1, indEx) = 0 ' Defines that top of floor face edge is Left side

                                ' Define the beam building item as a supporting beam
                                ' i, j may be adesign description
                                kk = 1
                                B.Floors(B.Beams(ntot).SupFL_I(kk, indEx), B.Beams(ntot).SupFL_J(kk, indEx), B.Beams(ntot).SupFL_K(kk, indEx)).HasBeam(B.Beams(ntot).SupIndex(kk, indEx), indEx) = True
                                B.Floors(B.Beams(ntot).SupFL_I(kk, indEx), B.Beams(ntot).SupFL_J(kk, indEx), B.Beams(ntot).SupFL_K(kk, indEx)).BeamIndex(B.Beams(ntot).SupIndex(kk, indEx)) = ntot
                            Next
                        End If
                    Next ' j = 0 To nYcol
                Next ' i = 0 To nXcol - 1

                ' 6.GradeBeams in the y direction
                ' Now define all the beams in the y direction from lateral column faces

                For i = 0 To nXcol
                    For j = 0 To nYcol - 1
                        ntot = ntot + 1
                        If i = 0 Or i = nXcol Then
                            Redim_BuildingBeamForStages(nST, B.Beams(ntot), 0 + bExtWalls)
                        Else
                            Redim_BuildingBeamForStages(nST, B.Beams(ntot), 1 + bSecWalls)
                        End If
                        ' There is no panel at i = nXcol, so the beam on the last line uses the
                        ' geometry of panel i - 1.
                        If i < nXcol Then
                            B.Beams(ntot).X1 = B.Floors(i, j, 0).X(0)
                            B.Beams(ntot).X2 = B.Floors(i, j, 0).X(3)
                            ' Ends are set back half the footing width in Y. Y increases with j,
                            ' so the start moves up and the end moves down.
                            B.Beams(ntot).Y1 = B.Floors(i, j, 0).Y(0) + B.FootBy / 2
                            B.Beams(ntot).Y2 = B.Floors(i, j, 0).Y(3) - B.FootBy / 2
                            B.Beams(ntot).Z1 = B.Floors(i, j, 0).Z - B.Floors(i, j, 0).T ' Beam Z1 elevation minus half its
                            B.Beams(ntot).Z2 = B.Beams(ntot).Z1
                        Else
                            B.Beams(ntot).X1 = B.Floors(i - 1, j, 0).X(1)
                            B.Beams(ntot).X2 = B.Floors(i - 1, j, 0).X(2)
                            B.Beams(ntot).Y1 = B.Floors(i - 1, j, 0).Y(1) + B.FootBy / 2
                            B.Beams(ntot).Y2 = B.Floors(i - 1, j, 0).Y(2) - B.FootBy / 2
                            B.Beams(ntot).Z1 = B.Floors(i - 1, j, 0).Z - B.Floors(i - 1, j, 0).T ' Beam Z1 elevation minus half its depth a little
                            B.Beams(ntot).Z2 = B.Beams(ntot).Z1
                        End If

                        ' Establish location of suporting FLOORS to indicate adjascent slabs on the same level if At all
                        B.Beams(ntot).SEC = B.GradeBeam
                        Select Case MyI.UnitSystem
                            Case 1
                                B.Beams(ntot).MAT.g = 0.15
                            Case 2
                                B.Beams(ntot).MAT.g = 25
                        End Select
                        B.Beams(ntot).IsSupportedOnFooting = True
                        ' Define indexes of columns supporting each beam to identify what load to add from columns
                        B.Beams(ntot).Sup_ColIndex1I = i
                        B.Beams(ntot).Sup_ColIndex1J = j
                        B.Beams(ntot).Sup_ColIndex1K = -1
                        ' Both ends lie on column line i, at j and at j + 1.
                        B.Beams(ntot).Sup_ColIndex2I = i
                        B.Beams(ntot).Sup_ColIndex2J = j + 1
                        B.Beams(ntot).Sup_ColIndex2K = -1
                        If i = 0 Then
                            ' Beam1 is supported on an exterior face only on the same floor level, beam2 only the outer edge
                            For indEx = 0 To nST
                                ' Array below identifies the level of the floor that supports the beam, both levels above and below exist
                                B.Beams(ntot).SupType(0) = 0
                                B.Beams(ntot).SupFL_I(0, indEx) = i
                                B.Beams(ntot).SupFL_J(0, indEx) = j
                                B.Beams(ntot).SupFL_K(0, indEx) = 0
                                B.Beams(ntot).SupIndex(0, indEx) = 3 ' Defines that beam is located on the left side of floor face edge
                                ' Define the beam building item as a supporting beam
                                ' i, j may be a design description
                                kk = 0
                                B.Floors(B.Beams(ntot).SupFL_I(kk, indEx), B.Beams(ntot).SupFL_J(kk, indEx), B.Beams(ntot).SupFL_K(kk, indEx)).HasBeam(B.Beams(ntot).SupIndex(kk, indEx), indEx) = True
                                B.Floors(B.Beams(ntot).SupFL_I(kk, indEx), B.Beams(ntot).SupFL_J(kk, indEx), B.Beams(ntot).SupFL_K(kk, indEx)).BeamIndex(B.Beams(ntot).SupIndex(kk, indEx)) = ntot

                            Next
                        ElseIf i = nXcol Then
                            For indEx = 0 To nST
                                ' Array below identifies the level of the floor that supports the beam, both levels above and below exist
                                B.Beams(ntot).SupType(0) = 0
                                B.Beams(ntot).SupFL_I(0, indEx) = i - 1
                                B.Beams(ntot).SupFL_J(0, indEx) = j
                                B.Beams(ntot).SupFL_K(0, indEx) = 0
                                B.Beams(ntot).SupIndex(0, indEx) = 1 ' Defines that beam is located on the left side of floor face edge
                                ' Define the beam building item as a supporting beam
                                ' i, j may be a design description
                                kk = 0
                                B.Floors(B.Beams(ntot).SupFL_I(kk, indEx), B.Beams(ntot).SupFL_J(kk, indEx), B.Beams(ntot).SupFL_K(kk, indEx)).HasBeam(B.Beams(ntot).SupIndex(kk, indEx), indEx) = True
                                B.Floors(B.Beams(ntot).SupFL_I(kk, indEx), B.Beams(ntot).SupFL_J(kk, indEx), B.Beams(ntot).SupFL_K(kk, indEx)).BeamIndex(B.Beams(ntot).SupIndex(kk, indEx)) = ntot
                            Next
                        Else
                            For indEx = 0 To nST
                                ' Array below identifies the level of the floor that supports the beam, both levels above and below exist
                                B.Beams(ntot).SupType(0) = 0
                                ' An interior Y line is shared by panels i - 1 and i, recorded in
                                ' that order.
                                B.Beams(ntot).SupFL_I(0, indEx) = i - 1
                                B.Beams(ntot).SupFL_J(0, indEx) = j
                                B.Beams(ntot).SupFL_K(0, indEx) = 0
                                B.Beams(ntot).SupIndex(0, indEx) = 1 ' Defines that beam is located on the left side of floor face edge
                                ' Define the beam building item as a supporting beam
                                ' i, j may be a design description
                                kk = 0
                                B.Floors(B.Beams(ntot).SupFL_I(kk, indEx), B.Beams(ntot).SupFL_J(kk, indEx), B.Beams(ntot).SupFL_K(kk, indEx)).HasBeam(B.Beams(ntot).SupIndex(kk, indEx), indEx) = True
                                B.Floors(B.Beams(ntot).SupFL_I(kk, indEx), B.Beams(ntot).SupFL_J(kk, indEx), B.Beams(ntot).SupFL_K(kk, indEx)).BeamIndex(B.Beams(ntot).SupIndex(kk, indEx)) = ntot

                                B.Beams(ntot).SupType(1) = 0
                                B.Beams(ntot).SupFL_I(1, indEx) = i
                                B.Beams(ntot).SupFL_J(1, indEx) = j
                                B.Beams(ntot).SupFL_K(1, indEx) = 0
                                B.Beams(ntot).SupIndex(1, indEx) = 3 ' Defines that beam is located on the left side of floor face edge
                                ' Define the beam building item as a supporting beam
                                ' i, j may be a design description
                                kk = 1
                                B.Floors(B.Beams(ntot).SupFL_I(kk, indEx), B.Beams(ntot).SupFL_J(kk, indEx), B.Beams(ntot).SupFL_K(kk, indEx)).HasBeam(B.Beams(ntot).SupIndex(kk, indEx), indEx) = True
                                B.Floors(B.Beams(ntot).SupFL_I(kk, indEx), B.Beams(ntot).SupFL_J(kk, indEx), B.Beams(ntot).SupFL_K(kk, indEx)).BeamIndex(B.Beams(ntot).SupIndex(kk, indEx)) = ntot
                            Next
                        End If
                    Next
                Next
            Catch ex As Exception
                ' An error here skips all remaining grade beams. The activity loop below still
                ' runs over the whole array.
                MsgBox(ex.ToString, vbOKOnly, "DEEP: Error Creating Grade Beams")
            End Try

            ' Leaves ntot at nbV, so floor beams continue numbering from there when grade beams
            ' exist.
            ntot = B.Beams.GetUpperBound(0)
            For i = 0 To ntot
                For ic = 0 To nST
                    B.Beams(i).IsActive(ic) = True
                Next
            Next
        End If


        ' 6a. Now create the floor beams, one per base of universal beams
        If HasBeams Then
            ' Without grade beams numbering restarts at 0, and the array holds exactly one set of
            ' nbV + 1 beams for each level 1 To nBasement + nFloors.
            If Not HasGradeBeams Then
                ntot = -1
                ReDim Preserve B.Beams(nbV + (nbV + 1) * (B.nFloors + B.nBasement - 1))
            Else
                ' With grade beams the array holds the nbV + 1 grade beams plus one set per upper
                ' level. With 3 by 2 bays and two levels, grade beams take 0 To 16 and floor beams
                ' 17 To 50, and the upper bound is 16 + 17 * 2 = 50.
                ReDim Preserve B.Beams(nbV + (nbV + 1) * (B.nFloors + B.nBasement))
            End If
            Try
                ' Floor beams start at level 1, the first slab above the base; level 0 only ever
                ' gets grade beams.
                For k = 1 To B.nFloors + B.nBasement   ' Arrange per base of built floor
                    For i = 0 To nXcol - 1
                        For j = 0 To nYcol
                            ntot = ntot + 1
                            ' Establish access to load in beams from columns supports below or above the beam
                            '  Tjhe two indexes below are defined at the base of the current floor, since it contains members that relate to the beam
                            ' Use the column below
                            ' USE BEAM SECTION PROPERTIES
                            ' Start with X Beam
                            DX = B.Columns(i, j, k - 1).SEC.bx   ' Cover level below defined from bottom level
                            DY = B.Columns(i, j, k - 1).SEC.by

                            ' Errors are handled per beam: the message is shown and the loop moves
                            ' on. ntot has already advanced, so the failing slot stays partly
                            ' filled.
                            Try
                                If j = 0 Or j = nYcol Then
                                    Redim_BuildingBeamForStages(nST, B.Beams(ntot), 0 + bExtWalls)
                                Else
                                    Redim_BuildingBeamForStages(nST, B.Beams(ntot), 1 + bSecWalls)
                                End If

                                If j < nYcol Then
                                    ' Ends are set back by the full section width bx of the column
                                    ' below, not half a footing width as for grade beams. A column
                                    ' bx of 0.4 moves each end 0.4 toward the span.
                                    B.Beams(ntot).X1 = B.Floors(i, j, k).X(0) - DX
                                    B.Beams(ntot).X2 = B.Floors(i, j, k).X(1) + DX
                                    B.Beams(ntot).Y1 = B.Floors(i, j, k).Y(0)
                                    B.Beams(ntot).Y2 = B.Floors(i, j, k).Y(1)
                                    B.Beams(ntot).Z1 = B.Floors(i, j, k).Z - B.Floors(i, j, k).T ' Beam Z1 elevation minus half its depth a little lower than the floor
                                    B.Beams(ntot).Z2 = B.Beams(ntot).Z1
                                Else
                                    B.Beams(ntot).X1 = B.Floors(i, nYcol - 1, k).X(3) - DX
                                    B.Beams(ntot).X2 = B.Floors(i, nYcol - 1, k).X(2) + DX
                                    B.Beams(ntot).Y1 = B.Floors(i, nYcol - 1, k).Y(3)
                                    B.Beams(ntot).Y2 = B.Floors(i, nYcol - 1, k).Y(2)
                                    B.Beams(ntot).Z1 = B.Floors(i, nYcol - 1, k).Z - B.Floors(i, nYcol - 1, k).T ' Beam Z1 elevation minus half its depth a little lower than the floor
                                    B.Beams(ntot).Z2 = B.Beams(ntot).Z1
                                End If

                                B.Beams(ntot).SEC = B.BeamSec
                                B.Beams(ntot).MAT.g = B.BeamDENS
                                B.Beams(ntot).IsSupportedOnFooting = False
                                ' Define indexes of columns supporting each beam to identify what load to add from columns
                                B.Beams(ntot).Sup_ColIndex1I = i
                                B.Beams(ntot).Sup_ColIndex1J = j
                                ' A floor beam at level k rests on the column tops of level k - 1,
                                ' the same columns that carry the panel at level k.
                                B.Beams(ntot).Sup_ColIndex1K = k - 1
                                B.Beams(ntot).Sup_ColIndex2I = i + 1
                                B.Beams(ntot).Sup_ColIndex2J = j
                                B.Beams(ntot).Sup_ColIndex2K = k - 1
                                ' Establish location of suporting FLOORS to indicate adjascent slabs on the same level if At all
                                If j = 0 Then
                                    ' Beam1 is supported on an exterior face only on the same floor level, beam2 only the outer edge
                                    For indEx = 0 To nST
                                        ' Array below identifies the 3D locations of the floors that support the beam
                                        B.Beams(ntot).SupType(0) = 0
                                        B.Beams(ntot).SupFL_I(0, indEx) = i
                                        B.Beams(ntot).SupFL_J(0, indEx) = j
                                        B.Beams(ntot).SupFL_K(0, indEx) = k

                                        B.Beams(ntot).SupIndex(0, indEx) = 0 ' Defines that beams location is based on right side of top of floor edge I, J1
                                        ' Define the beam building item as a supporting beam
                                        ' i, j may be adesign description
                                        kk = 0
                                        B.Floors(B.Beams(ntot).SupFL_I(kk, indEx), B.Beams(ntot).SupFL_J(kk, indEx), B.Beams(ntot).SupFL_K(kk, indEx)).HasBeam(B.Beams(ntot).SupIndex(kk, indEx), indEx) = True
                                        B.Floors(B.Beams(ntot).SupFL_I(kk, indEx), B.Beams(ntot).SupFL_J(kk, indEx), B.Beams(ntot).SupFL_K(kk, indEx)).BeamIndex(B.Beams(ntot).SupIndex(kk, indEx)) = ntot
                                    Next
                                ElseIf j = nYcol Then
                                    For indEx = 0 To nST
                                        ' Array below identifies the level of the floor that supports the beam
                                        B.Beams(ntot).SupType(0) = 0
                                        B.Beams(ntot).SupFL_I(0, indEx) = i
                                        B.Beams(ntot).SupFL_J(0, indEx) = j - 1
                                        B.Beams(ntot).SupFL_K(0, indEx) = k

                                        B.Beams(ntot).SupIndex(0, indEx) = 2 ' Defines that beams location is based on right side of top of floor edge

                                        ' Define the beam building item as a supporting beam
                                        ' i, j may be adesign description
                                        kk = 0
                                        B.Floors(B.Beams(ntot).SupFL_I(kk, indEx), B.Beams(ntot).SupFL_J(kk, indEx), B.Beams(ntot).SupFL_K(kk, indEx)).HasBeam(B.Beams(ntot).SupIndex(kk, indEx), indEx) = True
                                        B.Floors(B.Beams(ntot).SupFL_I(kk, indEx), B.Beams(ntot).SupFL_J(kk, indEx), B.Beams(ntot).SupFL_K(kk, indEx)).BeamIndex(B.Beams(ntot).SupIndex(kk, indEx)) = ntot


                                    Next
                                Else
                                    For indEx = 0 To nST

                                        ' Array below identifies the level of the floor that supports the beam
                                        B.Beams(ntot).SupType(0) = 0
                                        B.Beams(ntot).SupFL_I(0, indEx) = i
                                        B.Beams(ntot).SupFL_J(0, indEx) = j - 1
                                        B.Beams(ntot).SupFL_K(0, indEx) = k
                                        B.Beams(ntot).SupIndex(0, indEx) = 2 ' Defines that top of floor face edge is right side

                                        ' Define the beam building item as a supporting beam
                                        ' i, j may be adesign description
                                        kk = 0
                                        B.Floors(B.Beams(ntot).SupFL_I(kk, indEx), B.Beams(ntot).SupFL_J(kk, indEx), B.Beams(ntot).SupFL_K(kk, indEx)).HasBeam(B.Beams(ntot).SupIndex(kk, indEx), indEx) = True
                                        B.Floors(B.Beams(ntot).SupFL_I(kk, indEx), B.Beams(ntot).SupFL_J(kk, indEx), B.Beams(ntot).SupFL_K(kk, indEx)).BeamIndex(B.Beams(ntot).SupIndex(kk, indEx)) = ntot

                                        ' Array below identifies the level of the floor that supports the beam
                                        B.Beams(ntot).SupType(1) = 0
                                        B.Beams(ntot).SupFL_I(1, indEx) = i
                                        B.Beams(ntot).SupFL_J(1, indEx) = j
                                        B.Beams(ntot).SupFL_K(1, indEx) = k
                                        B.Beams(ntot).SupIndex(1, indEx) = 0
                                        ' Defines that top of floor face edge is Left side
                                        ' Define the beam building item as a supporting beam
                                        ' i, j may be adesign description
                                        kk = 1
                                        B.Floors(B.Beams(ntot).SupFL_I(kk, indEx), B.Beams(ntot).SupFL_J(kk, indEx), B.Beams(ntot).SupFL_K(kk, indEx)).HasBeam(B.Beams(ntot).SupIndex(kk, indEx), indEx) = True
                                        B.Floors(B.Beams(ntot).SupFL_I(kk, indEx), B.Beams(ntot).SupFL_J(kk, indEx), B.Beams(ntot).SupFL_K(kk, indEx)).BeamIndex(B.Beams(ntot).SupIndex(kk, indEx)) = ntot
                                    Next
                                End If
                            Catch ex As Exception
                                MsgBox(ex.ToString, vbOKOnly, "DEEP: ERROR GENERATING FLOOR BEAMS IN X DIRECTION")
                            End Try
                        Next
                    Next
                    ' Now that we calculated the beams in the X direction Lets do the Y direction beams
                    For i = 0 To nXcol
                        For j = 0 To nYcol - 1
                            ntot = ntot + 1
                            ' Establish access to load in beams from columns supports below or above the beam
                            '  Tjhe two indexes below are defined at the base of the current floor, since it contains members that relate to the beam
                            ' Use the column below
                            ' USE BEAM SECTION PROPERTIES
                            DX = B.Columns(i, j, k - 1).SEC.bx   ' Cover level below defined from bottom level
                            DY = B.Columns(i, j, k - 1).SEC.by

                            Try
                                If i = 0 Or i = nXcol Then
                                    Redim_BuildingBeamForStages(nST, B.Beams(ntot), 0 + bExtWalls)
                                Else
                                    Redim_BuildingBeamForStages(nST, B.Beams(ntot), 1 + bSecWalls)
                                End If

                                If i < nXcol Then
                                    B.Beams(ntot).X1 = B.Floors(i, j, k).X(0)
                                    B.Beams(ntot).X2 = B.Floors(i, j, k).X(3)

                                    ' Y beams are set back by the full section depth by of the
                                    ' column below at each end.
                                    B.Beams(ntot).Y1 = B.Floors(i, j, k).Y(0) + DY
                                    B.Beams(ntot).Y2 = B.Floors(i, j, k).Y(3) - DY
                                    B.Beams(ntot).Z1 = B.Floors(i, j, k).Z - B.Floors(i, j, k).T ' Beam Z1 elevation minus half its depth a little
                                    B.Beams(ntot).Z2 = B.Beams(ntot).Z1
                                Else
                                    B.Beams(ntot).X1 = B.Floors(i - 1, j, k).X(1)
                                    B.Beams(ntot).X2 = B.Floors(i - 1, j, k).X(2)
                                    B.Beams(ntot).Y1 = B.Floors(i - 1, j, k).Y(1) + DY
                                    B.Beams(ntot).Y2 = B.Floors(i - 1, j, k).Y(2) - DY
                                    B.Beams(ntot).Z1 = B.Floors(i - 1, j, k).Z - B.Floors(i - 1, j, k).T ' Beam Z1 elevation minus half its depth a little
                                    B.Beams(ntot).Z2 = B.Beams(ntot).Z1
                                End If

                                ' Establish location of suporting FLOORS to indicate adjascent slabs on the same level if At all
                                B.Beams(ntot).SEC = B.BeamSec
                                B.Beams(ntot).MAT.g = B.BeamDENS
                                B.Beams(ntot).IsSupportedOnFooting = False
                                ' Define indexes of columns supporting each beam to identify what load to add from columns
                                B.Beams(ntot).Sup_ColIndex1I = i
                                B.Beams(ntot).Sup_ColIndex1J = j
                                B.Beams(ntot).Sup_ColIndex1K = k - 1
                                B.Beams(ntot).Sup_ColIndex2I = i
                                B.Beams(ntot).Sup_ColIndex2J = j + 1
                                B.Beams(ntot).Sup_ColIndex2K = k - 1
                                If i = 0 Then
                                    ' Beam1 is supported on an exterior face only on the same floor level, beam2 only the outer edge
                                    For indEx = 0 To nST
                                        ' Array below identifies the level of the floor that supports the beam, both levels above and below exist
                                        B.Beams(ntot).SupType(0) = 0
                                        B.Beams(ntot).SupFL_I(0, indEx) = i
                                        B.Beams(ntot).SupFL_J(0, indEx) = j
                                        B.Beams(ntot).SupFL_K(0, indEx) = k
                                        B.Beams(ntot).SupIndex(0, indEx) = 3 ' Defines that beam is located on the left side of floor face edge
                                        ' Define the beam building item as a supporting beam
                                        ' i, j may be a design description
                                        kk = 0
                                        B.Floors(B.Beams(ntot).SupFL_I(kk, indEx), B.Beams(ntot).SupFL_J(kk, indEx), B.Beams(ntot).SupFL_K(kk, indEx)).HasBeam(B.Beams(ntot).SupIndex(kk, indEx), indEx) = True
                                        B.Floors(B.Beams(ntot).SupFL_I(kk, indEx), B.Beams(ntot).SupFL_J(kk, indEx), B.Beams(ntot).SupFL_K(kk, indEx)).BeamIndex(B.Beams(ntot).SupIndex(kk, indEx)) = ntot

                                    Next
                                ElseIf i = nXcol Then
                                    For indEx = 0 To nST
                                        ' Array below identifies the level of the floor that supports the beam, both levels above and below exist
                                        B.Beams(ntot).SupType(0) = 0
                                        B.Beams(ntot).SupFL_I(0, indEx) = i - 1
                                        B.Beams(ntot).SupFL_J(0, indEx) = j
                                        B.Beams(ntot).SupFL_K(0, indEx) = k
                                        B.Beams(ntot).SupIndex(0, indEx) = 1 ' Defines that beam is located on the left side of floor face edge
                                        ' Define the beam building item as a supporting beam
                                        ' i, j may be a design description
                                        kk = 0
                                        B.Floors(B.Beams(ntot).SupFL_I(kk, indEx), B.Beams(ntot).SupFL_J(kk, indEx), B.Beams(ntot).SupFL_K(kk, indEx)).HasBeam(B.Beams(ntot).SupIndex(kk, indEx), indEx) = True
                                        B.Floors(B.Beams(ntot).SupFL_I(kk, indEx), B.Beams(ntot).SupFL_J(kk, indEx), B.Beams(ntot).SupFL_K(kk, indEx)).BeamIndex(B.Beams(ntot).SupIndex(kk, indEx)) = ntot

                                    Next
                                Else
                                    For indEx = 0 To nST
                                        ' Array below identifies the level of the floor that supports the beam, both levels above and below exist
                                        B.Beams(ntot).SupType(0) = 0
                                        B.Beams(ntot).SupFL_I(0, indEx) = i - 1
                                        B.Beams(ntot).SupFL_J(0, indEx) = j
                                        B.Beams(ntot).SupFL_K(0, indEx) = k
                                        B.Beams(ntot).SupIndex(0, indEx) = 1 ' Defines that beam is located on the left side of floor face edge
                                        ' Define the beam building item as a supporting beam
                                        ' i, j may be a design description
                                        kk = 0
                                        B.Floors(B.Beams(ntot).SupFL_I(kk, indEx), B.Beams(ntot).SupFL_J(kk, indEx), B.Beams(ntot).SupFL_K(kk, indEx)).HasBeam(B.Beams(ntot).SupIndex(kk, indEx), indEx) = True
                                        B.Floors(B.Beams(ntot).SupFL_I(kk, indEx), B.Beams(ntot).SupFL_J(kk, indEx), B.Beams(ntot).SupFL_K(kk, indEx)).BeamIndex(B.Beams(ntot).SupIndex(kk, indEx)) = ntot

                                        B.Beams(ntot).SupType(1) = 0
                                        B.Beams(ntot).SupFL_I(1, indEx) = i
                                        B.Beams(ntot).SupFL_J(1, indEx) = j
                                        B.Beams(ntot).SupFL_K(1, indEx) = k
                                        B.Beams(ntot).SupIndex(1, indEx) = 3 ' Defines that beam is located on the left side of floor face edge
                                        ' Define the beam building item as a supporting beam
                                        ' i, j may be a design description
                                        kk = 1
                                        B.Floors(B.Beams(ntot).SupFL_I(kk, indEx), B.Beams(ntot).SupFL_J(kk, indEx), B.Beams(ntot).SupFL_K(kk, indEx)).HasBeam(B.Beams(ntot).SupIndex(kk, indEx), indEx) = True
                                        B.Floors(B.Beams(ntot).SupFL_I(kk, indEx), B.Beams(ntot).SupFL_J(kk, indEx), B.Beams(ntot).SupFL_K(kk, indEx)).BeamIndex(B.Beams(ntot).SupIndex(kk, indEx)) = ntot
                                    Next
                                End If
                            Catch ex As Exception
                                MsgBox(ex.ToString, vbOKOnly, "DEEP: ERROR GENERATING FLOOR BEAMS IN Y DIRECTION")
                            End Try
                        Next
                    Next
                Next
            Catch ex As Exception
                ' An error outside the per-beam handlers stops floor beam generation for all
                ' remaining levels.
                MsgBox(ex.ToString, vbOKOnly, "DEEP: Error Creating Floor Beams")
            End Try
            ntot = B.Beams.GetUpperBound(0)
            For i = 0 To ntot
                For ic = 0 To nST
                    B.Beams(i).IsActive(ic) = True
                Next
            Next
        End If

        '7. WALLS DEFINITION, First Basement
        ntot = -1
        ' Walls are rebuilt from scratch on each call and grown one entry at a time with ReDim
        ' Preserve, which also works on the empty array left here.
        B.Walls = Nothing
        Try
            If B.HasBasementWalls Then
                If B.nBasement > 0 Then
                    ' Basement walls need both B.HasBasementWalls and at least one basement level.
                    ' They form a closed perimeter at each basement level: two X-direction walls
                    ' per bay in X and two Y-direction walls per bay in Y. With 3 by 2 bays that
                    ' is 10 walls per level.
                    For k = 0 To B.nBasement - 1
                        For i = 0 To nXcol - 1
                            ntot = ntot + 1
                            ReDim Preserve B.Walls(ntot)
                            ReDim Preserve B.Walls(ntot).IsActive(nST)
                            j = 0
                            B.Walls(ntot).xb1 = B.Floors(i, j, k).X(0)
                            B.Walls(ntot).xb2 = B.Floors(i, j, k).X(1)
                            B.Walls(ntot).yb1 = B.Floors(i, j, k).Y(0)
                            B.Walls(ntot).yb2 = B.Floors(i, j, k).Y(1)
                            B.Walls(ntot).zb = B.Floors(i, j, k).Z
                            B.Walls(ntot).IsBasement = True
                            B.Walls(ntot).IsExterior = False
                            B.Walls(ntot).IsInterior = False
                            B.Walls(ntot).Load_I = i
                            B.Walls(ntot).Load_J = j
                            B.Walls(ntot).Load_K = k
                            B.Walls(ntot).Load_Index = 0
                            B.Walls(ntot).LoadsType = 0
                            ' The panel records which wall sits on its edge, mirroring BeamIndex
                            ' for beams. The edge number must match Load_Index and the corner pair
                            ' used for the wall ends.
                            B.Floors(i, j, k).WallIndex(B.Walls(ntot).Load_Index) = ntot
                            ' Only the flag of the last stage nST is consulted, on the panel one
                            ' level up. That panel always exists because floor levels reach one
                            ' beyond the column levels.
                            Select Case B.Floors(i, j, k + 1).HasBeam(B.Walls(ntot).Load_Index, nST)
                                Case False
                                    ' The height is the level difference less the upper slab
                                    ' thickness: Z(k) = 0, Z(k + 1) = 3.5 and T = 0.2 give 3.3.
                                    B.Walls(ntot).H = B.Floors(i, j, k + 1).Z - B.Floors(i, j, k + 1).T - B.Floors(i, j, k).Z
                                Case True
                                    ' A beam on the same edge of the panel above also removes its
                                    ' section depth by, so a 0.5 deep beam turns the 3.3 example
                                    ' into 2.8. BeamIndex must name a valid beam whenever HasBeam
                                    ' is set for stage nST.
                                    B.Walls(ntot).H = B.Floors(i, j, k + 1).Z - B.Floors(i, j, k + 1).T - B.Beams(B.Floors(i, j, k + 1).BeamIndex(B.Walls(ntot).Load_Index)).SEC.by - B.Floors(i, j, k).Z
                            End Select

                            CopyBuildingWall(B.BasementWall, B.Walls(ntot), True)

                            For ic = 0 To nST
                                B.Walls(ntot).IsActive(ic) = True
                                B.Floors(i, j, k).HasWall(B.Walls(ntot).Load_Index, ic) = True
                            Next
                            ntot = ntot + 1
                            ReDim Preserve B.Walls(ntot)
                            ReDim Preserve B.Walls(ntot).IsActive(nST)
                            ' The opposite X wall sits on edge 2 of the last row of panels,
                            ' running from corner 3 to corner 2.
                            j = nYcol - 1
                            B.Walls(ntot).xb1 = B.Floors(i, j, k).X(3)
                            B.Walls(ntot).xb2 = B.Floors(i, j, k).X(2)
                            B.Walls(ntot).yb1 = B.Floors(i, j, k).Y(3)
                            B.Walls(ntot).yb2 = B.Floors(i, j, k).Y(2)
                            B.Walls(ntot).zb = B.Floors(i, j, k).Z
                            B.Walls(ntot).IsBasement = True
                            B.Walls(ntot).IsExterior = False
                            B.Walls(ntot).IsInterior = False
                            B.Walls(ntot).Load_I = i
                            B.Walls(ntot).Load_J = j
                            B.Walls(ntot).Load_K = k
                            B.Walls(ntot).Load_Index = 2
                            B.Walls(ntot).LoadsType = 0
                            B.Floors(i, j, k).WallIndex(B.Walls(ntot).Load_Index) = ntot
                            Select Case B.Floors(i, j, k + 1).HasBeam(B.Walls(ntot).Load_Index, nST)
                                Case False
                                    B.Walls(ntot).H = B.Floors(i, j, k + 1).Z - B.Floors(i, j, k + 1).T - B.Floors(i, j, k).Z
                                Case True
                                    B.Walls(ntot).H = B.Floors(i, j, k + 1).Z - B.Floors(i, j, k + 1).T - B.Beams(B.Floors(i, j, k + 1).BeamIndex(B.Walls(ntot).Load_Index)).SEC.by - B.Floors(i, j, k).Z
                            End Select

                            CopyBuildingWall(B.BasementWall, B.Walls(ntot), True)

                            For ic = 0 To nST
                                B.Walls(ntot).IsActive(ic) = True
                                B.Floors(i, j, k).HasWall(B.Walls(ntot).Load_Index, ic) = True
                            Next
                        Next ' i

                        For j = 0 To nYcol - 1
                            ntot = ntot + 1
                            ReDim Preserve B.Walls(ntot)
                            ReDim Preserve B.Walls(ntot).IsActive(nST)
                            ' Y-direction walls sit on edge 3 of the first column of panels and on
                            ' edge 1 of the last.
                            i = 0
                            B.Walls(ntot).xb1 = B.Floors(i, j, k).X(0)
                            B.Walls(ntot).xb2 = B.Floors(i, j, k).X(3)
                            B.Walls(ntot).yb1 = B.Floors(i, j, k).Y(0)
                            B.Walls(ntot).yb2 = B.Floors(i, j, k).Y(3)
                            B.Walls(ntot).zb = B.Floors(i, j, k).Z
                            B.Walls(ntot).IsBasement = True
                            B.Walls(ntot).IsExterior = False
                            B.Walls(ntot).IsInterior = False
                            B.Walls(ntot).Load_I = i
                            B.Walls(ntot).Load_J = j
                            B.Walls(ntot).Load_K = k
                            B.Walls(ntot).Load_Index = 3
                            B.Walls(ntot).LoadsType = 0
                            B.Floors(i, j, k).WallIndex(B.Walls(ntot).Load_Index) = ntot
                            Select Case B.Floors(i, j, k + 1).HasBeam(B.Walls(ntot).Load_Index, nST)
                                Case False
                                    B.Walls(ntot).H = B.Floors(i, j, k + 1).Z - B.Floors(i, j, k + 1).T - B.Floors(i, j, k).Z
                                Case True
                                    B.Walls(ntot).H = B.Floors(i, j, k + 1).Z - B.Floors(i, j, k + 1).T - B.Beams(B.Floors(i, j, k + 1).BeamIndex(B.Walls(ntot).Load_Index)).SEC.by - B.Floors(i, j, k).Z
                            End Select

                            CopyBuildingWall(B.BasementWall, B.Walls(ntot), True)

                            For ic = 0 To nST
                                B.Walls(ntot).IsActive(ic) = True
                                B.Floors(i, j, k).HasWall(B.Walls(ntot).Load_Index, ic) = True
                            Next
                            ntot = ntot + 1
                            ReDim Preserve B.Walls(ntot)
                            ReDim Preserve B.Walls(ntot).IsActive(nST)
                            i = nXcol - 1
                            B.Walls(ntot).xb1 = B.Floors(i, j, k).X(1)
                            B.Walls(ntot).xb2 = B.Floors(i, j, k).X(2)
                            B.Walls(ntot).yb1 = B.Floors(i, j, k).Y(1)
                            B.Walls(ntot).yb2 = B.Floors(i, j, k).Y(2)
                            B.Walls(ntot).zb = B.Floors(i, j, k).Z
                            B.Walls(ntot).IsBasement = True
                            B.Walls(ntot).IsExterior = False
                            B.Walls(ntot).IsInterior = False
                            B.Walls(ntot).Load_I = i
                            B.Walls(ntot).Load_J = j
                            B.Walls(ntot).Load_K = k
                            B.Walls(ntot).Load_Index = 1
                            B.Walls(ntot).LoadsType = 0
                            B.Floors(i, j, k).WallIndex(B.Walls(ntot).Load_Index) = ntot
                            Select Case B.Floors(i, j, k + 1).HasBeam(B.Walls(ntot).Load_Index, nST)
                                Case False
                                    B.Walls(ntot).H = B.Floors(i, j, k + 1).Z - B.Floors(i, j, k + 1).T - B.Floors(i, j, k).Z
                                Case True
                                    B.Walls(ntot).H = B.Floors(i, j, k + 1).Z - B.Floors(i, j, k + 1).T - B.Beams(B.Floors(i, j, k + 1).BeamIndex(B.Walls(ntot).Load_Index)).SEC.by - B.Floors(i, j, k).Z
                            End Select

                            CopyBuildingWall(B.BasementWall, B.Walls(ntot), True)

                            For ic = 0 To nST
                                B.Walls(ntot).IsActive(ic) = True
                                B.Floors(i, j, k).HasWall(B.Walls(ntot).Load_Index, ic) = True
                            Next
                        Next ' j
                    Next '  Basement k
                End If
            End If
        Catch ex As Exception
            ' A failure stops the remaining basement walls only; exterior and interior walls are
            ' still attempted and numbered after whatever walls exist.
            MsgBox(ex.ToString, vbOKOnly, "DEEP: Error Generating Basement Walls")
        End Try
        ' First try
        Try
            Try
                ' GetUpperBound on the Nothing array left when no basement walls were made throws
                ' an exception. The handler turns that into -1 so numbering starts at 0; otherwise
                ' exterior walls are appended after the basement walls.
                ntot = B.Walls.GetUpperBound(0)
            Catch ex As Exception
                ntot = -1
            End Try
            ' 7a. Create WALLS using now the number predefined that is the numbers of walls
            If B.HasExteriorWalls Then          ' Use the number of exterior walls here
                If B.nFloors > 0 Then
                    ' Exterior walls follow the basement perimeter pattern but only on
                    ' superstructure levels nBasement To nBasement + nFloors - 1, so the roof
                    ' level gets none.
                    For k = B.nBasement To B.nBasement + B.nFloors - 1   ' Start above the basement levels
                        For i = 0 To nXcol - 1
                            ntot = ntot + 1
                            ReDim Preserve B.Walls(ntot)
                            ReDim Preserve B.Walls(ntot).IsActive(nST)
                            j = 0
                            B.Walls(ntot).xb1 = B.Floors(i, j, k).X(0)
                            B.Walls(ntot).xb2 = B.Floors(i, j, k).X(1)
                            B.Walls(ntot).yb1 = B.Floors(i, j, k).Y(0)
                            B.Walls(ntot).yb2 = B.Floors(i, j, k).Y(1)
                            B.Walls(ntot).zb = B.Floors(i, j, k).Z
                            B.Walls(ntot).IsBasement = False
                            B.Walls(ntot).IsExterior = True
                            B.Walls(ntot).IsInterior = False
                            B.Walls(ntot).Load_I = i
                            B.Walls(ntot).Load_J = j
                            B.Walls(ntot).Load_K = k
                            B.Walls(ntot).Load_Index = 0
                            B.Walls(ntot).LoadsType = 0
                            B.Floors(i, j, k).WallIndex(B.Walls(ntot).Load_Index) = ntot
                            Select Case B.Floors(i, j, k + 1).HasBeam(B.Walls(ntot).Load_Index, nST)
                                Case False
                                    B.Walls(ntot).H = B.Floors(i, j, k + 1).Z - B.Floors(i, j, k + 1).T - B.Floors(i, j, k).Z
                                Case True
                                    B.Walls(ntot).H = B.Floors(i, j, k + 1).Z - B.Floors(i, j, k + 1).T - B.Beams(B.Floors(i, j, k + 1).BeamIndex(B.Walls(ntot).Load_Index)).SEC.by - B.Floors(i, j, k).Z
                            End Select

                            CopyBuildingWall(B.ExteriorWall, B.Walls(ntot), True)

                            For ic = 0 To nST
                                B.Walls(ntot).IsActive(ic) = True
                                B.Floors(i, j, k).HasWall(B.Walls(ntot).Load_Index, ic) = True
                            Next
                            ntot = ntot + 1
                            ReDim Preserve B.Walls(ntot)
                            ReDim Preserve B.Walls(ntot).IsActive(nST)
                            j = nYcol - 1
                            B.Walls(ntot).xb1 = B.Floors(i, j, k).X(3)
                            B.Walls(ntot).xb2 = B.Floors(i, j, k).X(2)
                            B.Walls(ntot).yb1 = B.Floors(i, j, k).Y(3)
                            B.Walls(ntot).yb2 = B.Floors(i, j, k).Y(2)
                            B.Walls(ntot).zb = B.Floors(i, j, k).Z
                            B.Walls(ntot).IsBasement = False
                            B.Walls(ntot).IsExterior = True
                            B.Walls(ntot).IsInterior = False
                            B.Walls(ntot).Load_I = i
                            B.Walls(ntot).Load_J = j
                            B.Walls(ntot).Load_K = k
                            B.Walls(ntot).Load_Index = 2
                            B.Walls(ntot).LoadsType = 0
                            B.Floors(i, j, k).WallIndex(B.Walls(ntot).Load_Index) = ntot
                            Select Case B.Floors(i, j, k + 1).HasBeam(B.Walls(ntot).Load_Index, nST)
                                Case False
                                    B.Walls(ntot).H = B.Floors(i, j, k + 1).Z - B.Floors(i, j, k + 1).T - B.Floors(i, j, k).Z
                                Case True
                                    B.Walls(ntot).H = B.Floors(i, j, k + 1).Z - B.Floors(i, j, k + 1).T - B.Beams(B.Floors(i, j, k + 1).BeamIndex(B.Walls(ntot).Load_Index)).SEC.by - B.Floors(i, j, k).Z
                            End Select

                            CopyBuildingWall(B.ExteriorWall, B.Walls(ntot), True)

                            For ic = 0 To nST
                                B.Walls(ntot).IsActive(ic) = True
                                B.Floors(i, j, k).HasWall(B.Walls(ntot).Load_Index, ic) = True
                            Next
                        Next ' i

                        For j = 0 To nYcol - 1
                            ntot = ntot + 1
                            ReDim Preserve B.Walls(ntot)
                            ReDim Preserve B.Walls(ntot).IsActive(nST)
                            i = 0
                            B.Walls(ntot).xb1 = B.Floors(i, j, k).X(0)
                            B.Walls(ntot).xb2 = B.Floors(i, j, k).X(3)
                            B.Walls(ntot).yb1 = B.Floors(i, j, k).Y(0)
                            B.Walls(ntot).yb2 = B.Floors(i, j, k).Y(3)
                            B.Walls(ntot).zb = B.Floors(i, j, k).Z
                            B.Walls(ntot).IsBasement = False
                            B.Walls(ntot).IsExterior = True
                            B.Walls(ntot).IsInterior = False
                            B.Walls(ntot).Load_I = i
                            B.Walls(ntot).Load_J = j
                            B.Walls(ntot).Load_K = k
                            B.Walls(ntot).Load_Index = 3
                            B.Walls(ntot).LoadsType = 0
                            B.Floors(i, j, k).WallIndex(B.Walls(ntot).Load_Index) = ntot
                            Select Case B.Floors(i, j, k + 1).HasBeam(B.Walls(ntot).Load_Index, nST)
                                Case False
                                    B.Walls(ntot).H = B.Floors(i, j, k + 1).Z - B.Floors(i, j, k + 1).T - B.Floors(i, j, k).Z
                                Case True
                                    B.Walls(ntot).H = B.Floors(i, j, k + 1).Z - B.Floors(i, j, k + 1).T - B.Beams(B.Floors(i, j, k + 1).BeamIndex(B.Walls(ntot).Load_Index)).SEC.by - B.Floors(i, j, k).Z
                            End Select

                            CopyBuildingWall(B.ExteriorWall, B.Walls(ntot), True)

                            For ic = 0 To nST
                                B.Walls(ntot).IsActive(ic) = True
                                B.Floors(i, j, k).HasWall(B.Walls(ntot).Load_Index, ic) = True
                            Next
                            ntot = ntot + 1
                            ReDim Preserve B.Walls(ntot)
                            ReDim Preserve B.Walls(ntot).IsActive(nST)
                            i = nXcol - 1
                            B.Walls(ntot).xb1 = B.Floors(i, j, k).X(1)
                            B.Walls(ntot).xb2 = B.Floors(i, j, k).X(2)
                            B.Walls(ntot).yb1 = B.Floors(i, j, k).Y(1)
                            B.Walls(ntot).yb2 = B.Floors(i, j, k).Y(2)
                            B.Walls(ntot).zb = B.Floors(i, j, k).Z
                            B.Walls(ntot).IsBasement = False
                            B.Walls(ntot).IsExterior = True
                            B.Walls(ntot).IsInterior = False
                            B.Walls(ntot).Load_I = i
                            B.Walls(ntot).Load_J = j
                            B.Walls(ntot).Load_K = k
                            B.Walls(ntot).Load_Index = 1
                            B.Walls(ntot).LoadsType = 0
                            B.Floors(i, j, k).WallIndex(B.Walls(ntot).Load_Index) = ntot
                            Select Case B.Floors(i, j, k + 1).HasBeam(B.Walls(ntot).Load_Index, nST)
                                Case False
                                    B.Walls(ntot).H = B.Floors(i, j, k + 1).Z - B.Floors(i, j, k + 1).T - B.Floors(i, j, k).Z
                                Case True
                                    B.Walls(ntot).H = B.Floors(i, j, k + 1).Z - B.Floors(i, j, k + 1).T - B.Beams(B.Floors(i, j, k + 1).BeamIndex(B.Walls(ntot).Load_Index)).SEC.by - B.Floors(i, j, k).Z
                            End Select

                            CopyBuildingWall(B.ExteriorWall, B.Walls(ntot), True)

                            For ic = 0 To nST
                                B.Walls(ntot).IsActive(ic) = True
                                B.Floors(i, j, k).HasWall(B.Walls(ntot).Load_Index, ic) = True
                            Next
                        Next ' j
                    Next '  k
                End If
            End If
        Catch ex As Exception
            ' A failure stops the remaining exterior walls only; interior walls below are still
            ' attempted.
            MsgBox(ex.ToString, vbOKOnly, "DEEP: Error Generating Exterior Walls")
        End Try
        Try
            Try
                ' Gives -1 when no walls exist yet; otherwise interior walls are appended after
                ' all earlier walls.
                ntot = B.Walls.GetUpperBound(0)
            Catch ex As Exception
                ntot = -1
            End Try
            ' This tests the building's own flag. The HasInteriorWalls argument only affects how
            ' beams are set up.
            If (B.HasInteriorWalls) Then        ' Include predefined interior walls only if HasInteriorWalls is true
                If (B.nFloors + B.nBasement) > 0 Then
                    ' IF THE FIRST LOOP IS EXECUTED THE CRITICAL COLUMNS AGAIN WILL BE AT THE FOUNDATION LEVEL
                    ' THEREFORE IT DOES NO MATTER WHAT Type Of foundation layout was used either MAT (STATIC OR DYNAMIC )
                    ' OR FOOTINGS ( STATIC OR DYNAMIC)
                    For k = 0 To B.nBasement + B.nFloors - 1   ' Start with ground floor only
                        ' Interior walls go on every level from the lowest basement up to the top
                        ' storey, in both directions. Each level gets nXcol * (nYcol - 1) walls
                        ' along X and nYcol * (nXcol - 1) along Y, so 3 by 2 bays give 3 + 4 = 7.
                        For i = 0 To nXcol - 1
                            If (nYcol > 1) Then                     ' Start walls from j =1 because j=0 was dimensioned in the exterior walls
                                ' Interior X walls use edge 0 of panels with j >= 1, and interior
                                ' Y walls use edge 3 of panels with i >= 1. Perimeter walls only
                                ' use edge 0 at j = 0, edge 2 on the last row, edge 3 at i = 0 and
                                ' edge 1 on the last column, so WallIndex entries never overwrite
                                ' each other.
                                For j = 1 To nYcol - 1         ' Add all interior walls if HasInteriorWalls is true
                                    ntot = ntot + 1
                                    ReDim Preserve B.Walls(ntot)
                                    ReDim Preserve B.Walls(ntot).IsActive(nST)
                                    B.Walls(ntot).xb1 = B.Floors(i, j, k).X(0)   ' Array assigned below come from the floors definition
                                    B.Walls(ntot).xb2 = B.Floors(i, j, k).X(1)
                                    B.Walls(ntot).yb1 = B.Floors(i, j, k).Y(0)
                                    B.Walls(ntot).yb2 = B.Floors(i, j, k).Y(1)
                                    B.Walls(ntot).zb = B.Floors(i, j, k).Z
                                    B.Walls(ntot).IsBasement = False
                                    B.Walls(ntot).IsExterior = False
                                    B.Walls(ntot).IsInterior = True
                                    B.Walls(ntot).Load_I = i
                                    B.Walls(ntot).Load_J = j
                                    B.Walls(ntot).Load_K = k
                                    B.Walls(ntot).Load_Index = 0
                                    B.Walls(ntot).LoadsType = 0
                                    B.Floors(i, j, k).WallIndex(B.Walls(ntot).Load_Index) = ntot
                                    Select Case B.Floors(i, j, k + 1).HasBeam(B.Walls(ntot).Load_Index, nST)
                                        Case False
                                            B.Walls(ntot).H = B.Floors(i, j, k + 1).Z - B.Floors(i, j, k + 1).T - B.Floors(i, j, k).Z
                                        Case True
                                            B.Walls(ntot).H = B.Floors(i, j, k + 1).Z - B.Floors(i, j, k + 1).T - B.Beams(B.Floors(i, j, k + 1).BeamIndex(B.Walls(ntot).Load_Index)).SEC.by - B.Floors(i, j, k).Z
                                    End Select

                                    CopyBuildingWall(B.InteriorWall, B.Walls(ntot), True)

                                    For ic = 0 To nST
                                        B.Walls(ntot).IsActive(ic) = True
                                        B.Floors(i, j, k).HasWall(B.Walls(ntot).Load_Index, ic) = True
                                    Next
                                Next
                            End If
                        Next
                        For j = 0 To nYcol - 1
                            If (nXcol > 1) Then                     ' Start walls from i =1 because i=0 was dimensioned in the exterior walls
                                For i = 1 To nXcol - 1         ' Add all interior walls if HasInteriorWalls is true
                                    ntot = ntot + 1
                                    ReDim Preserve B.Walls(ntot)
                                    ReDim Preserve B.Walls(ntot).IsActive(nST)
                                    B.Walls(ntot).xb1 = B.Floors(i, j, k).X(0)
                                    B.Walls(ntot).xb2 = B.Floors(i, j, k).X(3)
                                    B.Walls(ntot).yb1 = B.Floors(i, j, k).Y(0)
                                    B.Walls(ntot).yb2 = B.Floors(i, j, k).Y(3)
                                    B.Walls(ntot).zb = B.Floors(i, j, k).Z
                                    B.Walls(ntot).IsBasement = False
                                    B.Walls(ntot).IsExterior = False
                                    B.Walls(ntot).IsInterior = True
                                    B.Walls(ntot).Load_I = i
                                    B.Walls(ntot).Load_J = j
                                    B.Walls(ntot).Load_K = k
                                    B.Walls(ntot).Load_Index = 3
                                    B.Walls(ntot).LoadsType = 0
                                    B.Floors(i, j, k).WallIndex(B.Walls(ntot).Load_Index) = ntot
                                    Select Case B.Floors(i, j, k + 1).HasBeam(B.Walls(ntot).Load_Index, nST)
                                        Case False
                                            B.Walls(ntot).H = B.Floors(i, j, k + 1).Z - B.Floors(i, j, k + 1).T - B.Floors(i, j, k).Z
                                        Case True
                                            B.Walls(ntot).H = B.Floors(i, j, k + 1).Z - B.Floors(i, j, k + 1).T - B.Beams(B.Floors(i, j, k + 1).BeamIndex(B.Walls(ntot).Load_Index)).SEC.by - B.Floors(i, j, k).Z
                                    End Select

                                    CopyBuildingWall(B.InteriorWall, B.Walls(ntot), True)
                                    For ic = 0 To nST
                                        B.Walls(ntot).IsActive(ic) = True
                                        B.Floors(i, j, k).HasWall(B.Walls(ntot).Load_Index, ic) = True
                                    Next
                                Next
                            End If
                        Next
                    Next
                End If
            End If
        Catch ex As Exception
            MsgBox(ex.ToString, vbOKOnly, "DEEP: Error Generating Interior Walls")
        End Try

        B.ShortVersion = True
        ' Rotation runs last, about (X0, Y0), so every coordinate above is computed in the
        ' unrotated grid. A zero angle leaves the model as built.
        If B.THETA <> 0 Then
            Rotate_BuildingItems(B, B.X0, B.Y0, B.THETA)
        End If
    End Sub
End Module
