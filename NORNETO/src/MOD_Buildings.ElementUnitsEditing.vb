' Converts building data between unit systems by multiplying lengths, areas, forces, stresses and
' densities by factors held in a UnitConversion, then optionally rounding to the decimal places it
' also holds. The building-level routine passes into its sections and walls, and the column and
' beam routines pass into their section and material. Other routines find which footing in a
' building's grid contains a plan point, and move columns, floor corners, beam ends and wall
' endpoints onto a footing's position. A building is removed from an array by deep-copying each
' later building one slot down and then shrinking the array. Most steps sit in their own Try
' block, so a failure in one step leaves the others to run.
Option Strict Off
Option Explicit On

Partial Module MOD_Buildings


    ''' <summary>
    ''' Area scales with the square of the length factor: with U.L = 0.3048, A is multiplied by
    ''' about 0.0929 while bx, by and r are multiplied by 0.3048. When rounding, A, bx and by keep
    ''' twice rL decimals (rL = 2 gives 4) and r keeps rL.
    ''' </summary>
    Public Sub ModifyUnits_BuildingSection(ByRef S As Section, ByRef U As UnitConversion, ByVal DoRound As Boolean)

        S.A *= U.L * U.L
        S.bx *= U.L
        S.by *= U.L
        S.r *= U.L
        If DoRound Then
            S.A = Math.Round(S.A, U.rL * 2)
            S.bx = Math.Round(S.bx, U.rL * 2)
            S.by = Math.Round(S.by, U.rL * 2)
            S.r = Math.Round(S.r, U.rL)
        End If
    End Sub
    ''' <summary>
    ''' Scales stiffness and strengths by the stress factors, thickness-related entries TH by U.Dx,
    ''' and unit weight by force per cubic length. Ft, Fut and TH are walked with the upper bound of
    ''' Ft, so Fut and TH must be at least that long.
    ''' </summary>
    Public Sub ModifyUnits_STRMaterial(ByRef M As StructuralMaterial, ByRef U As UnitConversion, ByRef DoROund As Boolean)
        Dim i As Integer
        Dim UBnd1 As Integer
        M.E *= U.E
        ' A material without tension data gets one-element arrays, with Ft(0) seeded from Fb. The
        ' seed is taken before Fb is scaled, so the loop below scales Ft(0) once and it ends equal
        ' to the converted Fb; seeding after the scaling would convert it twice.
        If M.Ft Is Nothing Then
            ReDim M.Ft(0)
            ReDim M.Fut(0)
            ReDim M.Fta(0)
            ReDim M.TH(0)
            M.Ft(0) = M.Fb
        End If
        M.Fb *= U.fc
        M.Fc *= U.fc
        UBnd1 = M.Ft.GetUpperBound(0)
        For i = 0 To UBnd1
            M.Ft(i) *= U.fc
            M.Fut(i) *= U.fc
            M.TH(i) *= U.Dx
        Next i
        M.Fv *= U.fc
        ' Unit weight is force over length cubed. With U.F = 1 and U.L = 0.3048, g is divided by
        ' 0.3048^3 ≈ 0.02832, which is about 35.3 times larger.
        M.g *= (U.F / U.L ^ 3)

        If DoROund Then
            M.E = Math.Round(M.E, U.rE)
            M.Fb = Math.Round(M.Fb, U.rfc)
            M.Fc = Math.Round(M.Fc, U.rfc)
            For i = 0 To UBnd1
                M.Ft(i) = Math.Round(M.Ft(i), U.rfc)
                M.Fut(i) = Math.Round(M.Fut(i), U.rfc)
                M.TH(i) = Math.Round(M.TH(i), U.rfc)
            Next i
            M.Fv = Math.Round(M.Fv, U.rfc)
            M.g = Math.Round(M.g, U.rg)
        End If
    End Sub
    ''' <summary>
    ''' Converts the material first, then the per-stage bottom and top axial loads, then the
    ''' section, self weight and both end coordinates. Pt is indexed with the bound of Pb, so both
    ''' must have the same length.
    ''' </summary>
    Public Sub ModifyUnits_BuildingColumn(ByRef C As BuildingColumn, ByRef U As UnitConversion, ByRef DoRound As Boolean)
        Dim UBND As Integer
        Dim i As Integer

        ' DoRound is passed on, so the material and section are rounded by their own routines with
        ' the same setting.
        ModifyUnits_STRMaterial(C.MAT, U, DoRound)
        UBND = C.Pb.GetUpperBound(0)
        For i = 0 To UBND
            C.Pb(i) *= U.F
            C.Pt(i) *= U.F
        Next i
        ModifyUnits_BuildingSection(C.SEC, U, DoRound)
        C.W *= U.F
        C.Xb *= U.L
        C.Xt *= U.L
        C.Yb *= U.L
        C.Yt *= U.L
        C.Zb *= U.L
        C.Zt *= U.L

        If DoRound Then
            C.W = Math.Round(C.W, U.rF)
            C.Xb = Math.Round(C.Xb, U.rL)
            C.Yb = Math.Round(C.Yb, U.rL)
            C.Zb = Math.Round(C.Zb, U.rL)
            C.Xt = Math.Round(C.Xt, U.rL)
            C.Yt = Math.Round(C.Yt, U.rL)
            C.Zt = Math.Round(C.Zt, U.rL)
        End If
    End Sub
    ''' <summary>
    ''' The end reaction arrays R1z and R2z share the bound of R1z and are scaled and rounded as
    ''' forces. The end coordinates are scaled by U.L and rounded to rL.
    ''' </summary>
    Public Sub ModifyUnits_BuildingBeam(ByRef B As BuildingBeam, ByRef U As UnitConversion, ByRef DoRound As Boolean)
        Dim i As Integer
        Dim Ubnd As Integer

        ModifyUnits_BuildingSection(B.SEC, U, DoRound)
        ModifyUnits_STRMaterial(B.MAT, U, DoRound)
        Ubnd = B.R1z.GetUpperBound(0)
        For i = 0 To Ubnd
            B.R1z(i) *= U.F
            B.R2z(i) *= U.F
        Next i
        B.W *= U.F
        B.X1 *= U.L
        B.X2 *= U.L
        B.Y1 *= U.L
        B.Y2 *= U.L
        B.Z1 *= U.L
        B.Z2 *= U.L

        If DoRound Then
            For i = 0 To Ubnd
                B.R1z(i) = Math.Round(B.R1z(i), U.rF)
                B.R2z(i) = Math.Round(B.R2z(i), U.rF)
            Next i
            B.X1 = Math.Round(B.X1, U.rL)
            B.X2 = Math.Round(B.X2, U.rL)
            B.Y1 = Math.Round(B.Y1, U.rL)
            B.Y2 = Math.Round(B.Y2, U.rL)
            B.Z1 = Math.Round(B.Z1, U.rL)
            B.Z2 = Math.Round(B.Z2, U.rL)
        End If

    End Sub
    ''' <summary>
    ''' Per-stage arrays are bounded by IsActive: DL and LL are surface loads scaled by U.S, and W,
    ''' WDL and WLL are forces scaled by U.F. The corner coordinates X and Y are bounded separately
    ''' by X. With 3 stages and 4 corners, 15 load entries and 8 coordinates are converted.
    ''' </summary>
    Public Sub ModifyUnits_BuildingFloor(ByRef B As Floor, ByRef U As UnitConversion, ByRef DoRound As Boolean)
        Dim i As Integer
        Dim ua As Integer
        Dim Ub As Integer


        Ub = B.IsActive.GetUpperBound(0)
        For i = 0 To Ub
            B.DL(i) *= U.S
            B.LL(i) *= U.S
            B.W(i) *= U.F
            B.WDL(i) *= U.F
            B.WLL(i) *= U.F
        Next i
        B.T *= U.L

        ua = B.X.GetUpperBound(0)
        For i = 0 To ua
            B.X(i) *= U.L
            B.Y(i) *= U.L
        Next i
        B.Z *= U.L


        If DoRound Then
            For i = 0 To Ub
                B.DL(i) = Math.Round(B.DL(i), U.rS)
                B.LL(i) = Math.Round(B.LL(i), U.rS)
                B.W(i) = Math.Round(B.W(i), U.rF)
                B.WDL(i) = Math.Round(B.WDL(i), U.rF)
                B.WLL(i) = Math.Round(B.WLL(i), U.rF)
            Next i
            B.T = Math.Round(B.T, U.rL)
            For i = 0 To ua
                B.X(i) = Math.Round(B.X(i), U.rL)
                B.Y(i) = Math.Round(B.Y(i), U.rL)
            Next i
            B.Z = Math.Round(B.Z, U.rL)
        End If
    End Sub
    ''' <summary>
    ''' DENS is a force-per-volume density and is converted like the material unit weight. The wall
    ''' material goes through the shared material routine with the same rounding setting.
    ''' </summary>
    Public Sub ModifyUnits_BuildingWall(ByRef B As BuildingWall, ByRef U As UnitConversion, ByRef DoROund As Boolean)

        B.DENS *= (U.F / (U.L ^ 3))
        B.H *= U.L
        ModifyUnits_STRMaterial(B.MAT, U, DoROund)
        B.W *= U.F
        B.xb1 *= U.L
        B.xb2 *= U.L
        B.yb1 *= U.L
        B.yb2 *= U.L
        B.zb *= U.L
        B.T *= U.L

        If DoROund Then
            B.W = Math.Round(B.W, U.rF)
            B.xb1 = Math.Round(B.xb1, U.rL)
            B.xb2 = Math.Round(B.xb2, U.rL)
            B.yb1 = Math.Round(B.yb1, U.rL)
            B.yb2 = Math.Round(B.yb2, U.rL)
            B.zb = Math.Round(B.zb, U.rL)
            B.T = Math.Round(B.T, U.rL)
        End If
    End Sub
    ''' <summary>
    ''' Converts the building-wide defaults: densities, the grade-beam, beam and column sections,
    ''' surface loads, thicknesses, footing sizes, elevations, origin and plan widths, and the
    ''' basement, exterior and interior wall templates. This routine rounds none of its own scalars;
    ''' DoRound only reaches the nested section and wall conversions.
    ''' </summary>
    Public Sub ModifyUnits_BldgGeneralParameters(ByRef B As Building, ByRef U As UnitConversion, ByRef DoRound As Boolean)

        B.ColDENS *= (U.F / U.L ^ 3)
        B.BeamDENS *= (U.F / U.L ^ 3)
        ModifyUnits_BuildingSection(B.GradeBeam, U, DoRound)
        ModifyUnits_BuildingSection(B.BeamSec, U, DoRound)
        ModifyUnits_BuildingSection(B.ColSec, U, DoRound)
        B.DL *= U.S
        B.DLB *= U.S
        B.FloorT *= U.L
        B.FloorTB *= U.L
        B.FloorTBase *= U.L
        B.FootBx *= U.L
        B.FootBy *= U.L
        B.FootT *= U.L
        B.GradeEL *= U.L
        B.H *= U.L
        B.Hb *= U.L
        B.LL *= U.S
        B.LLB *= U.S
        B.X0 *= U.L
        B.Y0 *= U.L
        B.Xwidth *= U.L
        B.Ywidth *= U.L

        ModifyUnits_BuildingWall(B.BasementWall, U, DoRound)
        ModifyUnits_BuildingWall(B.ExteriorWall, U, DoRound)
        ModifyUnits_BuildingWall(B.InteriorWall, U, DoRound)
    End Sub

    ''' <summary>
    ''' Scans the footing grid row by row and asks DetectPlan_Footing whether each footing contains
    ''' (X, Y). The first hit stores its grid indices in iInt and jInt and leaves through Exit Try,
    ''' so later footings are not tested. With no hit, or no footing grid, the result is False and
    ''' iInt and jInt keep their incoming values.
    ''' </summary>
    Public Function DetectPlan_BuildingFootings(ByRef myN As Integer, ByVal X As Double, ByVal Y As Double, ByRef B As Building, ByRef iInt As Integer, ByRef jInt As Integer) As Boolean
        Dim i, j As Integer
        Dim Ubi, Ubj As Integer
        Dim FootDetect As Boolean = False

        Try

            Ubi = B.Foot.GetUpperBound(0)
            Ubj = B.Foot.GetUpperBound(1)
            For i = 0 To Ubi
                For j = 0 To Ubj
                    FootDetect = MOD_Footings.DetectPlan_Footing(B.Foot(i, j), X, Y, myN)
                    If FootDetect Then
                        iInt = i
                        jInt = j
                        Exit Try
                    End If
                Next j
            Next i
        Catch ex As Exception

        End Try
        Return FootDetect
    End Function

    ''' <summary>
    ''' Reads the footing's plan position, then updates four groups in separate Try blocks. Each
    ''' column level above footing (i, j) is made vertical at that point. Floor corners and beam
    ''' ends whose supporting column indices equal (i, j) are moved there. Every wall's endpoints
    ''' are then rebuilt from the floor corners. Walls are updated last because they read the corner
    ''' positions written in the floor step.
    ''' </summary>
    Public Sub MoveBuilding_Footing(ByRef B As Building, ByRef i As Integer, ByRef j As Integer)
        Dim X, Y As Double
        Dim UBndI, UBndj, UBndK As Integer
        Dim k0, k1, k2, k3 As Integer
        Dim UbndFI As Integer
        Dim WallN As Integer

        X = B.Foot(i, j).X
        Y = B.Foot(i, j).Y

        Try
            ' The third dimension of Columns is the vertical level, so every level standing on
            ' this footing is moved.
            UBndK = B.Columns.GetUpperBound(2)
            For k2 = 0 To UBndK
                B.Columns(i, j, k2).Xb = X
                B.Columns(i, j, k2).Yb = Y
                B.Columns(i, j, k2).Xt = X
                B.Columns(i, j, k2).Yt = Y
            Next k2
        Catch ex As Exception

        End Try

        Try
            UBndI = B.Floors.GetUpperBound(0)
            UBndj = B.Floors.GetUpperBound(1)
            UBndK = B.Floors.GetUpperBound(2)
            For k2 = 0 To UBndK
                For k1 = 0 To UBndI
                    For k0 = 0 To UBndj
                        UbndFI = B.Floors(k1, k0, k2).X.GetUpperBound(0)
                        For k3 = 0 To UbndFI
                            If B.Floors(k1, k0, k2).Sup_ColIndexI(k3) = i And B.Floors(k1, k0, k2).Sup_ColIndexJ(k3) = j Then
                                B.Floors(k1, k0, k2).X(k3) = X
                                B.Floors(k1, k0, k2).Y(k3) = Y
                            End If
                        Next k3
                    Next k0
                Next k1
            Next k2
        Catch ex As Exception

        End Try

        'move beam endpoints 
        Try
            UBndI = B.Beams.GetUpperBound(0)
            For k1 = 0 To UBndI
                If B.Beams(k1).Sup_ColIndex1I = i And B.Beams(k1).Sup_ColIndex1J = j Then
                    B.Beams(k1).X1 = X
                    B.Beams(k1).Y1 = Y
                End If
                If B.Beams(k1).Sup_ColIndex2I = i And B.Beams(k1).Sup_ColIndex2J = j Then
                    B.Beams(k1).X2 = X
                    B.Beams(k1).Y2 = Y
                End If
            Next k1
        Catch ex As Exception

        End Try

        'update walls
        Try
            UBndI = B.Walls.GetUpperBound(0)
            ' An empty wall array has upper bound -1, so the rebuild is skipped. If Walls is
            ' Nothing, GetUpperBound throws and the Catch skips the rebuild the same way.
            If UBndI < 0 Then Exit Try ' if there are no walls; exit this loop; there is no need of it

            UBndI = B.Floors.GetUpperBound(0)
            UBndj = B.Floors.GetUpperBound(1)
            UBndK = B.Floors.GetUpperBound(2)

            For k2 = 0 To UBndK
                For k1 = 0 To UBndI
                    For k0 = 0 To UBndj
                        UbndFI = B.Floors(k1, k0, k2).X.GetUpperBound(0)
                        For k3 = 0 To UbndFI
                            ' Only stage 0 of HasWall is checked. A wall runs from corner k3 to
                            ' the next corner.
                            If B.Floors(k1, k0, k2).HasWall(k3, 0) Then
                                'move wall endpoints
                                WallN = B.Floors(k1, k0, k2).WallIndex(k3)
                                ' The last corner closes the outline back to corner 0. With 4
                                ' corners, the wall at k3 = 3 runs from corner 3 to corner 0.
                                If k3 < UbndFI Then
                                    B.Walls(WallN).xb1 = B.Floors(k1, k0, k2).X(k3)
                                    B.Walls(WallN).yb1 = B.Floors(k1, k0, k2).Y(k3)
                                    B.Walls(WallN).xb2 = B.Floors(k1, k0, k2).X(k3 + 1)
                                    B.Walls(WallN).yb2 = B.Floors(k1, k0, k2).Y(k3 + 1)
                                Else
                                    B.Walls(WallN).xb1 = B.Floors(k1, k0, k2).X(k3)
                                    B.Walls(WallN).yb1 = B.Floors(k1, k0, k2).Y(k3)
                                    B.Walls(WallN).xb2 = B.Floors(k1, k0, k2).X(0)
                                    B.Walls(WallN).yb2 = B.Floors(k1, k0, k2).Y(0)
                                End If
                            End If
                        Next k3
                    Next k0
                Next k1
            Next k2


        Catch ex As Exception

        End Try

    End Sub
    ''' <summary>
    ''' Removes building n from B. If n is the last slot, the array is simply shortened. Otherwise
    ''' each slot from n up to the second-last is overwritten with a deep copy of the next building,
    ''' and the last slot is then dropped. For example, erasing n = 1 from slots 0..3 copies 2 into
    ''' 1 and 3 into 2, then resizes to 0..2.
    ''' </summary>
    Public Sub EraseBuilding(ByRef B() As Building, ByVal n As Integer)
        Dim i0, i1, i2, i3, i4, i5, ii As Integer
        Dim UBNd1 As Integer
        Dim Ubnd2, Ubnd3 As Integer
        Dim Errfound As Boolean
        If n = B.GetUpperBound(0) Then
            If n = 0 Then
                ' When the only building is erased, the module-level Buildings is set to Nothing,
                ' not the parameter B.
                Buildings = Nothing
            Else
                UBNd1 = B.GetUpperBound(0)
                ReDim Preserve B(UBNd1 - 1)
            End If
        Else
            UBNd1 = B.GetUpperBound(0)
            For i4 = n To UBNd1 - 1
                i0 = i4 + 1

                ' general building parameters
                Ubnd3 = B(i0).IsActive.GetUpperBound(0)
                ReDim B(i4).IsActive(Ubnd3)
                For i3 = 0 To Ubnd3
                    B(i4).IsActive(i3) = B(i0).IsActive(i3)
                Next i3
                ' General parameters are copied through Copy_BuildingGeneralParameters, and any
                ' failure is reported in a message box.
                Try
                    Copy_BuildingGeneralParameters(B(i0), B(i4))
                Catch ex As Exception
                    MsgBox(ex.ToString, , "DEEP: Error Copying general building parameters while erasing building")
                End Try

                Try

                    ' Errfound stays False while the source bounds are read. If the source array
                    ' is Nothing, the read throws and the target array is set to Nothing. Once the
                    ' bounds are read, Errfound is True, and later copy errors keep the target
                    ' array. In the floor, column, wall and beam blocks those errors are also
                    ' reported in a message box.
                    Errfound = False
                    i1 = B(i0).Foot.GetUpperBound(0)
                    i2 = B(i0).Foot.GetUpperBound(1)
                    Errfound = True
                    ReDim B(i4).Foot(i1, i2)
                    For i3 = 0 To i1
                        For ii = 0 To i2
                            Call MOD_Footings.CopyFooting_to_Footing(B(i0).Foot(i3, ii), B(i4).Foot(i3, ii))
                        Next ii
                    Next i3

                Catch ex As Exception
                    If Not Errfound Then B(i4).Foot = Nothing
                End Try

                Try
                    Errfound = False
                    i1 = B(i0).Floors.GetUpperBound(0)
                    i2 = B(i0).Floors.GetUpperBound(1)
                    Ubnd2 = B(i0).Floors.GetUpperBound(2)
                    Errfound = True
                    ReDim B(i4).Floors(i1, i2, Ubnd2)
                    For i5 = 0 To Ubnd2
                        For i3 = 0 To i1
                            For ii = 0 To i2
                                Call CopyFloorToFloor(B(i0).Floors(i3, ii, i5), B(i4).Floors(i3, ii, i5))
                            Next ii
                        Next i3
                    Next i5
                Catch ex As Exception
                    If Errfound Then MsgBox(ex.ToString, , "DEEP: Error erasing floors for building")
                    If Not Errfound Then B(i4).Floors = Nothing
                End Try

                Try
                    Errfound = False
                    i1 = B(i0).Columns.GetUpperBound(0)
                    i2 = B(i0).Columns.GetUpperBound(1)
                    Ubnd2 = B(i0).Columns.GetUpperBound(2)
                    Errfound = True
                    ReDim B(i4).Columns(i1, i2, Ubnd2)
                    For i5 = 0 To Ubnd2
                        For i3 = 0 To i1
                            For ii = 0 To i2

                                Call Copy_BuildingColumn(B(i0).Columns(i3, ii, i5), B(i4).Columns(i3, ii, i5))
                            Next ii
                        Next i3
                    Next i5
                Catch ex As Exception
                    If Errfound Then MsgBox(ex.ToString, , "DEEP: Error erasing columns for building")
                    If Not Errfound Then B(i4).Columns = Nothing
                End Try

                Try
                    Errfound = False
                    i1 = B(i0).Walls.GetUpperBound(0)
                    Errfound = True
                    ' ReDim Preserve sizes the target wall array to the source wall count, and
                    ' each element is then overwritten by Copy_BuildingWall.
                    ReDim Preserve B(i4).Walls(i1)
                    For i3 = 0 To i1
                        Call Copy_BuildingWall(B(i0).Walls(i3), B(i4).Walls(i3))
                    Next i3
                Catch ex As Exception
                    If Errfound Then MsgBox(ex.ToString, , "DEEP: Error erasing walls for building")
                    If Not Errfound Then B(i4).Walls = Nothing

                End Try


                Try
                    Errfound = False
                    i1 = B(i0).Beams.GetUpperBound(0)
                    Errfound = True
                    ReDim Preserve B(i4).Beams(i1)
                    For i3 = 0 To i1

                        Call Copy_BuildingBeam(B(i0).Beams(i3), B(i4).Beams(i3))
                    Next i3
                Catch ex As Exception
                    If Errfound Then MsgBox(ex.ToString, , "DEEP: Error erasing beams for building")
                    If Not Errfound Then B(i4).Beams = Nothing
                End Try
            Next i4
            ' Every later building has moved down one slot, so the last slot now repeats the
            ' previous one and is dropped.
            ReDim Preserve B(UBNd1 - 1)
        End If
    End Sub

    ''' <summary>
    ''' Sizes F2 through Redim_BuildingFloorForStages from F1's stage count and corner count, then
    ''' copies scalars, per-stage loads, per-corner flags and per-corner arrays. The flag arrays are
    ''' indexed (corner, stage). With 2 stages and 4 corners, the inner loop copies 8 entries of
    ''' each flag.
    ''' </summary>
    Public Sub CopyFloorToFloor(ByRef F1 As Floor, ByRef F2 As Floor)
        Dim i0, i1 As Integer
        Dim Ubn0, ubn1 As Integer
        Ubn0 = F1.IsActive.GetUpperBound(0)
        ubn1 = F1.X.GetUpperBound(0)
        Call Redim_BuildingFloorForStages(Ubn0, F2, ubn1)
        F2.Level_N = F1.Level_N
        F2.n = F1.n
        F2.name = F1.name
        F2.T = F1.T
        F2.Type = F1.Type
        F2.Z = F1.Z
        For i0 = 0 To Ubn0
            F2.DL(i0) = F1.DL(i0)
            F2.IsActive(i0) = F1.IsActive(i0)
            F2.LL(i0) = F1.LL(i0)
            F2.W(i0) = F1.W(i0)
            F2.WDL(i0) = F1.WDL(i0)
            F2.WLL(i0) = F1.WLL(i0)

            For i1 = 0 To ubn1

                F2.HasBeam(i1, i0) = F1.HasBeam(i1, i0)
                F2.HasWall(i1, i0) = F1.HasWall(i1, i0)
                F2.IsSupportedOnCol(i1, i0) = F1.IsSupportedOnCol(i1, i0)
                F2.IsSupportedOnWall(i1, i0) = F1.IsSupportedOnWall(i1, i0)
                ' Sup_WallIndex is copied inside its own Try, so a failing entry is skipped
                ' without stopping the rest of the floor copy.
                Try
                    F2.Sup_WallIndex(i1, i0) = F1.Sup_WallIndex(i1, i0)
                Catch ex As Exception

                End Try
            Next i1

        Next i0

        For i1 = 0 To ubn1
            F2.BeamIndex(i1) = F1.BeamIndex(i1)
            F2.IsSupportedOnFooting(i1) = F1.IsSupportedOnFooting(i1)
            F2.Sup_ColIndexI(i1) = F1.Sup_ColIndexI(i1)
            F2.Sup_ColIndexJ(i1) = F1.Sup_ColIndexJ(i1)
            F2.Sup_ColIndexK(i1) = F1.Sup_ColIndexK(i1)
            F2.WallIndex(i1) = F1.WallIndex(i1)
            F2.X(i1) = F1.X(i1)
            F2.Y(i1) = F1.Y(i1)
        Next i1

    End Sub
    ''' <summary>
    ''' Copies the identity, connectivity, material, section, weight and end coordinates of B1 into
    ''' B2. It then resizes B2's per-stage arrays to the length of B1.IsActive and copies them
    ''' element by element. B1.Pb, Pt and the support flags must be at least as long as IsActive.
    ''' </summary>
    Public Sub Copy_BuildingColumn(ByRef B1 As BuildingColumn, ByRef B2 As BuildingColumn)
        Dim i As Integer
        Dim UBnd As Integer

        UBnd = B1.IsActive.GetUpperBound(0)

        B2.Bot_ColIndexI = B1.Bot_ColIndexI
        B2.Bot_ColIndexJ = B1.Bot_ColIndexJ
        B2.Bot_ColIndexK = B1.Bot_ColIndexK
        B2.MAT = B1.MAT
        B2.MyColor = Drawing.Color.AliceBlue
        B2.MyColor = B1.MyColor
        B2.Name = B1.Name
        B2.SEC = B1.SEC
        B2.Top_ColIndexI = B1.Top_ColIndexI
        B2.Top_ColIndexJ = B1.Top_ColIndexJ
        B2.Top_ColIndexK = B1.Top_ColIndexK
        B2.W = B1.W
        B2.Xb = B1.Xb
        B2.Xt = B1.Xt
        B2.Yb = B1.Yb
        B2.Yt = B1.Yt
        B2.Zb = B1.Zb
        B2.Zt = B1.Zt
        ReDim B2.IsActive(UBnd)
        ReDim B2.Pb(UBnd)
        ReDim B2.Pt(UBnd)
        ReDim B2.IsSupportedOnCol(UBnd)
        ReDim B2.IsSupportedOnFooting(UBnd)
        ReDim B2.IsSupportingCol(UBnd)
        For i = 0 To UBnd
            B2.IsActive(i) = B1.IsActive(i)
            B2.Pb(i) = B1.Pb(i)
            B2.Pt(i) = B1.Pt(i)
            B2.IsSupportedOnCol(i) = B1.IsSupportedOnCol(i)
            B2.IsSupportedOnFooting(i) = B1.IsSupportedOnFooting(i)
            B2.IsSupportingCol(i) = B1.IsSupportingCol(i)
        Next i

    End Sub
End Module
