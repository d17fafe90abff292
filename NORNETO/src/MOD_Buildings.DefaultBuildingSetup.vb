' Sets up and maintains buildings. It fills a Building record with default geometry, loads and
' wall properties for the project's unit system, and resizes the per-stage arrays of columns,
' floors and beams. It also rotates positioned items around a pivot, clears one stage's loads, and
' draws buildings in a 2D section. The Redim helpers use Preserve, so they can be called again as
' stages are added without losing earlier values. Rotation and load reset walk the item arrays
' group by group, each group in its own Try, so an unallocated or short array ends only that
' group. Drawing orders the buildings, picks a column row for each one and hands it to
' Draw_Building2D.
Imports System.Math
Partial Module MOD_Buildings

#Region "Structural Building"



    ''' <summary>
    ''' Copies only T, Type, MAT, DENS and MyColor from BW1 to BW2, and only when CopyOnlyParameters
    ''' is True; with False, BW2 is left unchanged. PERcentOpen and the wall's endpoint coordinates
    ''' are never copied.
    ''' </summary>
    Sub CopyBuildingWall(ByRef BW1 As BuildingWall, ByRef BW2 As BuildingWall, ByRef CopyOnlyParameters As Boolean)
        If CopyOnlyParameters = True Then
            BW2.T = BW1.T
            BW2.Type = BW1.Type
            BW2.MAT = BW1.MAT
            BW2.DENS = BW1.DENS
            BW2.MyColor = BW1.MyColor
        End If
    End Sub


    ''' <summary>
    ''' Every array is sized 0 To nST, so nST is the last stage index and there are nST+1 stages.
    ''' Preserve keeps entries up to the smaller of the old and new bounds: growing adds False/0
    ''' entries, and shrinking drops the higher stages.
    ''' </summary>
    Sub Redim_BuildingColForStages(ByRef nST As Integer, ByRef MyC As BuildingColumn)
        ReDim Preserve MyC.IsActive(0 To nST)
        ReDim Preserve MyC.Pb(0 To nST)
        ReDim Preserve MyC.Pt(0 To nST)
        ReDim Preserve MyC.IsSupportingCol(0 To nST)
        ReDim Preserve MyC.IsSupportedOnFooting(0 To nST)
        ReDim Preserve MyC.IsSupportedOnCol(0 To nST)

    End Sub
    ''' <summary>
    ''' For the two-dimensional arrays, Preserve may change only the last (stage) dimension. Once
    ''' HasBeam, HasWall, IsSupportedOnCol or IsSupportedOnWall exist, nSIDES must match their
    ''' current first bound or the ReDim throws. An unallocated array accepts any size.
    ''' </summary>
    Sub Redim_BuildingFloorForStages(ByRef nST As Integer, ByRef MyF As Floor, ByRef nSIDES As Integer)
        ReDim Preserve MyF.IsActive(0 To nST)
        ReDim Preserve MyF.DL(0 To nST)

        ReDim Preserve MyF.HasBeam(0 To nSIDES, 0 To nST)
        ReDim Preserve MyF.HasWall(0 To nSIDES, 0 To nST)
        ReDim Preserve MyF.BeamIndex(0 To nSIDES)
        ReDim Preserve MyF.WallIndex(0 To nSIDES)

        ReDim Preserve MyF.Sup_ColIndexI(0 To nSIDES)
        ReDim Preserve MyF.Sup_ColIndexJ(0 To nSIDES)
        ReDim Preserve MyF.Sup_ColIndexK(0 To nSIDES)

        ReDim Preserve MyF.IsSupportedOnCol(0 To nSIDES, 0 To nST)
        ReDim Preserve MyF.IsSupportedOnWall(0 To nSIDES, 0 To nST)
        ReDim Preserve MyF.IsSupportedOnFooting(0 To nSIDES)

        ReDim Preserve MyF.LL(0 To nST)
        ReDim Preserve MyF.W(0 To nST)
        ReDim Preserve MyF.WLL(0 To nST)
        ReDim Preserve MyF.WDL(0 To nST)

        ' X and Y hold the floor's vertices, indexed by side. Rotate_BuildingItems passes these
        ' same arrays whole to Rotate_CoordinatesMult.
        ReDim Preserve MyF.X(0 To nSIDES)
        ReDim Preserve MyF.Y(0 To nSIDES)

    End Sub
    Sub Redim_BuildingBeamForStages(ByRef nST As Integer, ByRef MyBM As BuildingBeam, ByRef nSupItems As Integer)
        ReDim Preserve MyBM.IsActive(0 To nST)
        ReDim Preserve MyBM.IsSupportedOnCol(0 To nST)
        ReDim Preserve MyBM.R1z(0 To nST)
        ReDim Preserve MyBM.R2z(0 To nST)

        ' A negative nSupItems, such as -1 for a beam that carries nothing, leaves all the support
        ' arrays as they are.
        If nSupItems >= 0 Then
            ReDim Preserve MyBM.SupType(0 To nSupItems)
            ReDim Preserve MyBM.SupportsItems(0 To nSupItems, 0 To nST)
            ReDim Preserve MyBM.SupFL_I(0 To nSupItems, 0 To nST)
            ReDim Preserve MyBM.SupFL_J(0 To nSupItems, 0 To nST)
            ReDim Preserve MyBM.SupFL_K(0 To nSupItems, 0 To nST)
            ReDim Preserve MyBM.SupIndex(0 To nSupItems, 0 To nST)
        End If
    End Sub
    ''' <summary>
    ''' X, Y and Z become the reference corner and grade elevation. All other values are defaults
    ''' chosen by MyI.UnitSystem.
    ''' </summary>
    Sub CreateDefaultBasicBuilding(ByRef B As Building, ByRef X As Double, ByRef Y As Double, ByRef Z As Double, ByRef MyI As ProjectInformation)
        Dim GF As Double, GM As Double

        B.X0 = X
        B.Y0 = Y
        B.GradeEL = Z


        ' A UnitSystem below 1 matches neither case, so dimensions, loads and densities keep
        ' whatever B already held. Only the wall, flag and name settings after End Select are
        ' applied.
        Select Case MyI.UnitSystem
            Case 1
                B.Xwidth = 30
                B.Ywidth = 40
                B.nFloors = 3
                B.nBasement = 1
                B.nXcol = 4
                B.nYcol = 5
                ' Heights are derived from the counts: 3 floors × 10 gives H = 30, and 1 basement
                ' × 10 gives Hb = 10.
                B.H = B.nFloors * 10
                B.Hb = B.nBasement * 10
                B.FloorTBase = 2
                B.FloorT = 0.5
                B.FloorTB = 0.5
                B.DL = 0.05
                B.DLB = 0.05
                B.LL = 0.05
                B.LLB = 0.05

                B.FootT = 1
                B.FootBx = 5
                B.FootBy = 5

                B.GradeBeam.A = 1
                B.GradeBeam.bx = 1
                B.GradeBeam.by = 1
                B.GradeBeam.r = 1
                B.GradeBeam.IsCircular = False

                B.ColSec.A = 1
                B.ColSec.bx = 1
                B.ColSec.by = 1
                B.ColSec.r = 1
                B.ColSec.IsCircular = False

                B.ColDENS = 0.15


                B.BeamSec.A = 1
                B.BeamSec.bx = 1
                B.BeamSec.by = 1
                B.BeamSec.r = 1
                B.BeamSec.IsCircular = False

                B.BeamDENS = 0.15

                B.BasementWall.DENS = 0.15
                B.InteriorWall.DENS = 0.06
                B.ExteriorWall.DENS = 0.15

            Case Is >= 2
                ' GF and GM are ratios of UnitConvert entries at index 1 and at index
                ' UnitSystem-1. For UnitSystem 2 both indices are 1, so GF = GM = 1, giving DL =
                ' 2.5 and ColDENS = 25. Higher systems scale these base values.
                GF = UnitConvert(1).g / (UnitConvert(MyI.UnitSystem - 1).g)
                GM = UnitConvert(1).S / (UnitConvert(MyI.UnitSystem - 1).S)

                B.Xwidth = 10
                B.Ywidth = 15
                B.nFloors = 3
                B.nBasement = 1
                B.nXcol = 4
                B.nYcol = 5
                ' 3 floors × 3 gives H = 9, and Hb = 3.
                B.H = B.nFloors * 3
                B.Hb = B.nBasement * 3
                B.FloorTBase = 0.5
                B.FloorT = 0.1
                B.FloorTB = 0.1
                B.DL = Math.Round(2.5 * GM, 3)
                B.DLB = Math.Round(2.5 * GM, 3)
                B.LL = Math.Round(2.5 * GM, 3)
                B.LLB = Math.Round(2.5 * GM, 3)

                B.FootT = 0.3
                B.FootBx = 1.5
                B.FootBy = 1.5

                B.GradeBeam.A = 0.09
                B.GradeBeam.bx = 0.3
                B.GradeBeam.by = 0.3
                B.GradeBeam.r = 0.3
                B.GradeBeam.IsCircular = False

                B.ColSec.A = 0.09
                B.ColSec.bx = 0.3
                B.ColSec.by = 0.3
                B.ColSec.r = 0.3
                B.ColSec.IsCircular = False

                ' Column and beam densities are not rounded, unlike the loads and the wall
                ' densities.
                B.ColDENS = 25 * GF

                B.BeamSec.A = 0.09
                B.BeamSec.bx = 0.3
                B.BeamSec.by = 0.3
                B.BeamSec.r = 0.3
                B.BeamSec.IsCircular = False

                B.BeamDENS = 25 * GF

                B.BasementWall.DENS = Math.Round(25 * GF, 3)
                B.InteriorWall.DENS = Math.Round(10 * GF, 3)
                B.ExteriorWall.DENS = Math.Round(25 * GF, 3)

        End Select

        ' These settings apply for every unit system. Wall thicknesses of 1, 0.5 and 1 are set
        ' without the GF/GM scaling.
        B.HasBasementWalls = True
        B.HasExteriorWalls = True
        B.HasInteriorWalls = True

        B.BasementWall.PERcentOpen = 0
        B.InteriorWall.PERcentOpen = 25
        B.ExteriorWall.PERcentOpen = 40

        B.BasementWall.MyColor = Color.Crimson
        B.InteriorWall.MyColor = Color.Orange
        B.ExteriorWall.MyColor = Color.SkyBlue


        B.BasementWall.T = 1
        B.InteriorWall.T = 0.5
        B.ExteriorWall.T = 1


        B.Name = "Bldg."
        B.ShowName = True

    End Sub

    ''' <summary>
    ''' Each group passes its point pairs, together with the pivot Xc, Yc and the angle in radians,
    ''' to Rotate_Coordinates. Floors use Rotate_CoordinatesMult instead.
    ''' </summary>
    Sub Rotate_BuildingItems(ByRef B As Building, ByRef Xc As Double, ByRef Yc As Double, ByRef THETA As Double)
        Dim IC As Integer, IR As Integer, [IF] As Integer, nIC As Integer, nIR As Integer, nIF As Integer
        ' THETA is in degrees; 90 becomes PI/2 ≈ 1.5708.
        Dim MyTheta As Double = THETA * PI / 180

        ' Ruoto le fondazioni
        Try
            ' Foot is indexed (column, row), so both bounds are read before looping over every
            ' footing.
            nIC = B.Foot.GetUpperBound(0)
            nIF = B.Foot.GetUpperBound(1)
            For IC = 0 To nIC
                For [IF] = 0 To nIF
                    ' Each footing takes the building's own THETA, not the THETA argument passed
                    ' in.
                    B.Foot(IC, [IF]).THETA = B.THETA
                    Rotate_Coordinates(B.Foot(IC, [IF]).x, B.Foot(IC, [IF]).y, Xc, Yc, MyTheta)

                Next
            Next

        Catch ex As Exception

        End Try
        ' Ruoto solai
        Try
            nIC = B.Floors.GetUpperBound(0)
            nIR = B.Floors.GetUpperBound(1)
            nIF = B.Floors.GetUpperBound(2)
            For [IF] = 0 To nIF
                For IC = 0 To nIC
                    For IR = 0 To nIR
                        ' Each floor's whole X/Y vertex arrays are rotated in one call.
                        Rotate_CoordinatesMult(B.Floors(IC, IR, [IF]).X, B.Floors(IC, IR, [IF]).Y, Xc, Yc, MyTheta)

                    Next
                Next
            Next

        Catch ex As Exception

        End Try
        ' Ruoto le pareti
        Try
            nIC = B.Walls.GetUpperBound(0)
            For IC = 0 To nIC
                ' Both wall endpoints, (xb1, yb1) and (xb2, yb2), are rotated, so the wall keeps
                ' its length.
                Rotate_Coordinates(B.Walls(IC).xb1, B.Walls(IC).yb1, Xc, Yc, MyTheta)
                Rotate_Coordinates(B.Walls(IC).xb2, B.Walls(IC).yb2, Xc, Yc, MyTheta)
            Next

        Catch ex As Exception

        End Try
        ' Ruoto le Travi
        Try
            nIC = B.Beams.GetUpperBound(0)
            For IC = 0 To nIC
                Rotate_Coordinates(B.Beams(IC).X1, B.Beams(IC).Y1, Xc, Yc, MyTheta)
                Rotate_Coordinates(B.Beams(IC).X2, B.Beams(IC).Y2, Xc, Yc, MyTheta)

            Next
        Catch ex As Exception

        End Try
        ' Ruoto le Colonne
        Try
            nIC = B.Columns.GetUpperBound(0)
            nIR = B.Columns.GetUpperBound(1)
            nIF = B.Columns.GetUpperBound(2)
            For [IF] = 0 To nIF
                For IC = 0 To nIC
                    For IR = 0 To nIR
                        ' Both the base (Xb, Yb) and the top (Xt, Yt) of each column are rotated.
                        Rotate_Coordinates(B.Columns(IC, IR, [IF]).Xb, B.Columns(IC, IR, [IF]).Yb, Xc, Yc, MyTheta)
                        Rotate_Coordinates(B.Columns(IC, IR, [IF]).Xt, B.Columns(IC, IR, [IF]).Yt, Xc, Yc, MyTheta)

                    Next
                Next
            Next

        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Zeros only stage MyN: footing P, column Pt/Pb and beam end reactions R1z/R2z. Floor loads
    ''' are not touched.
    ''' </summary>
    Sub Reset_BuildingLoads(ByRef B As Building, ByRef MyN As Integer)
        Dim IC As Integer, IR As Integer, [IF] As Integer, nIC As Integer, nIR As Integer, nIF As Integer

        Try
            nIC = B.Foot.GetUpperBound(0)
            nIF = B.Foot.GetUpperBound(1)
            For IC = 0 To nIC
                For [IF] = 0 To nIF
                    ' If MyN is beyond the bound of any footing's P array, the exception ends the
                    ' whole footing loop, and later footings keep their values.
                    B.Foot(IC, [IF]).P(MyN) = 0
                Next
            Next

        Catch ex As Exception

        End Try
        Try
            nIC = B.Columns.GetUpperBound(0)
            nIR = B.Columns.GetUpperBound(1)
            nIF = B.Columns.GetUpperBound(2)
            For [IF] = 0 To nIF
                For IC = 0 To nIC
                    For IR = 0 To nIR
                        B.Columns(IC, IR, [IF]).Pt(MyN) = 0
                        B.Columns(IC, IR, [IF]).Pb(MyN) = 0
                    Next
                Next
            Next
        Catch ex As Exception

        End Try
        Try
            nIC = B.Beams.GetUpperBound(0)
            For IC = 0 To nIC
                B.Beams(IC).R1z(MyN) = 0
                B.Beams(IC).R2z(MyN) = 0
            Next
        Catch ex As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Draws the active buildings at stage MyN. With ShowALL, every building is drawn; otherwise
    ''' only buildings near the section line Ysection are drawn, each with a chosen column row.
    ''' </summary>
    Sub Draw_Buildings2D(ByRef MyN As Integer, ByRef g As Graphics, ByRef B() As Building, ByRef MyG As GraphSetting, ByRef Xo As Integer, ByRef Zo As Integer, ByRef MyI As ProjectInformation, ByRef Ysection As Double, ByRef ShowALL As Boolean, ByRef Viewwidth As Double)
        Dim I As Integer, J As Integer, nB As Integer = B.GetUpperBound(0), MaxColX As Integer
        Dim SupportedWidth As Double, y1 As Double, Ysup As Double, Yd As Double, Yu As Double
        If nB >= 0 Then

            Dim ID(0 To nB) As Integer
            For I = 0 To nB
                ID(I) = I
            Next
            ' An exchange sort swaps whenever an earlier entry has a smaller Y0, so ID ends in
            ' descending Y0. For example, Y0 values 0, 10, 5 give ID order 1, 2, 0, and the
            ' building with the largest Y0 is drawn first.
            If nB > 0 Then 'Make ID in order of the Y0 reference point
                For I = 0 To nB - 1
                    For J = I + 1 To nB
                        If B(ID(I)).Y0 < B(ID(J)).Y0 Then
                            Dim T As Integer
                            T = ID(I)
                            ID(I) = ID(J)
                            ID(J) = T
                        End If
                    Next

                Next


            End If
            'Draw
            If ShowALL = True Then

                ' In this mode, every active building is drawn with section 0 and row 0.
                For I = 0 To nB
                    Try
                        ' Each building has its own Try, so an IsActive array shorter than MyN, or
                        ' a drawing error, skips just that building.
                        If B(ID(I)).IsActive(MyN) = True Then
                            Draw_Building2D(B(ID(I)), MyN, g, MyG, Xo, Zo, 0, 0, MyI)
                        End If
                    Catch ex As Exception

                    End Try

                Next
            Else
                For I = 0 To nB
                    Try
                        If B(ID(I)).IsActive(MyN) = True Then
                            y1 = B(ID(I)).Y0
                            Ysup = B(ID(I)).Y0 + B(ID(I)).Ywidth
                            ' The building's Y span is widened by half of Viewwidth on each side.
                            ' For example, Y0 = 0, Ywidth = 40 and Viewwidth = 10 accept any
                            ' Ysection from -5 to 45.
                            Yd = y1 - Viewwidth / 2
                            Yu = Ysup + Viewwidth / 2
                            If Ysection >= Yd And Ysection <= Yu Then
                                J = 0
                                ' J is the column row passed to Draw_Building2D. A cut at or
                                ' beyond the far edge takes the last row; otherwise J is the first
                                ' row from 0 up whose Yb and the next row's Yb (column 0, stage 0)
                                ' bracket Ysection.
                                If Ysection >= Ysup Then
                                    J = B(ID(I)).Columns.GetUpperBound(1)
                                Else
                                    ' The loop stops one short of the last row because each test
                                    ' also reads row MaxColX + 1.
                                    For MaxColX = 0 To B(ID(I)).Columns.GetUpperBound(1) - 1
                                        If (B(ID(I)).Columns(0, MaxColX, 0).Yb <= Ysection And B(ID(I)).Columns(0, MaxColX + 1, 0).Yb >= Ysection) Then
                                            J = MaxColX
                                            GoTo GOJED
                                        End If
                                    Next
                                    ' This is reached when no pair of rows brackets Ysection. The
                                    ' test uses the building's Y0 rather than the column
                                    ' coordinates: a cut at or before Y0 takes row 0, and any
                                    ' other cut takes the last row.
                                    If Ysection <= y1 Then
                                        J = 0
                                    Else
                                        J = B(ID(I)).Columns.GetUpperBound(1)
                                    End If

                                End If
GOJED:
                                ' J selects which row of Columns Draw_Building2D uses for this
                                ' section.
                                Draw_Building2D(B(ID(I)), MyN, g, MyG, Xo, Zo, Ysection, J, MyI)
                            End If
                        Else
                            If B(ID(I)).IsActive(MyN) = True And Ysection >= Yd And Ysection <= Yu Then
                                J = 0
                                If Ysection >= Ysup Then
                                    J = B(ID(I)).Columns.GetUpperBound(1)
                                Else
                                    For MaxColX = 1 To B(ID(I)).Columns.GetUpperBound(1) - 1
                                        If (B(ID(I)).Columns(0, MaxColX, 0).Yb <= Ysection And B(ID(I)).Columns(0, MaxColX + 1, 0).Yb >= Ysection) Then
                                            J = MaxColX
                                            GoTo GOJED
                                        End If
                                    Next
                                    If Ysection <= y1 Then
                                        J = 0
                                    Else
                                        J = B(ID(I)).Columns.GetUpperBound(1)
                                    End If

                                End If
GOJED2:
                                Draw_Building2D(B(ID(I)), MyN, g, MyG, Xo, Zo, Ysection, J, MyI)
                            End If

                        End If
                    Catch ex As Exception

                    End Try
                Next
            End If


        End If

    End Sub


#End Region


End Module
