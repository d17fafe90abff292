' Manages the per-stage data of a building model and its vertical position. Stage-dependent values
' live in arrays indexed by stage number, on the building itself and on each of its footings,
' floors, columns, beams, walls and base slab. Adding, inserting and deleting a stage resize these
' arrays and then call CopyStageForBuilding to move one stage's values into another slot.
' Move_Building shifts every component's elevations by the same amount.
' Calculate_BuildingSurchargeOnWall applies the building's load to a wall for one stage, either as
' the base slab's uniform surcharge or through the active footings. In the stage and move routines
' each component group has its own Try block, so an unallocated group is skipped and the other
' groups still run.
Imports C = System.Math
Partial Module MOD_Buildings

#Region "Multi-Stage"
    ''' <summary>
    ''' Appends stage nST as the new last slot for every component and fills it with a copy of stage
    ''' nST-1. nST is expected to be one past the current last stage, because ReDim Preserve to a
    ''' smaller value would truncate the arrays instead of growing them.
    ''' </summary>
    Public Sub AddStage_ForBuilding(ByRef B As Building, ByVal nST As Integer, ByRef ST() As Stage, ByRef MyW As Wall)

        ' The upper bound of the building's own IsActive array is read by the other routines as
        ' the index of the last stage.
        ReDim Preserve B.IsActive(nST)

        Dim i, j, k As Object
        Dim kount As Object
        Dim ix, jy, kz As Integer

        '----- FOOTINGS
        Try
            ' Footings resize their own stage arrays in Add_Stage_For_Footing. A failure in this
            ' group is shown to the user, while the other groups fail silently.
            ix = B.Foot.GetUpperBound(0)
            jy = B.Foot.GetUpperBound(1)
            For i = 0 To ix
                For j = 0 To jy
                    Add_Stage_For_Footing(B.Foot(i, j), nST, ST, MyW)
                Next
            Next
        Catch exc As Exception
            MsgBox(exc.ToString, MsgBoxStyle.OkOnly, "DEEP: ERROR REDIMENSIONING STAGES FOR BUILDING FOOTINGS")
        End Try

        '----- BASE SLAB
        Try
            ' If the BaseArea arrays are unallocated, or nST is 0, the copy from nST-1 throws and
            ' the slab is left unchanged.
            ReDim Preserve B.BaseArea.IsActive(nST)
            ReDim Preserve B.BaseArea.qZ(nST)
            ReDim Preserve B.BaseArea.Z(nST)
            B.BaseArea.IsActive(nST) = B.BaseArea.IsActive(nST - 1)
            B.BaseArea.qZ(nST) = B.BaseArea.qZ(nST - 1)
            B.BaseArea.Z(nST) = B.BaseArea.Z(nST - 1)
        Catch exc As Exception
            '--- DO NOTHING
        End Try

        '----- FLOORS STAGES
        Try
            ix = B.Floors.GetUpperBound(0)
            jy = B.Floors.GetUpperBound(1)
            kz = B.Floors.GetUpperBound(2)
            For k = 0 To kz
                For i = 0 To ix
                    For j = 0 To jy
                        Try
                            ' The upper bound of the floor's X array is passed as the item bound
                            ' for the per-item stage arrays. When X is unallocated, the bound
                            ' falls back to 3.
                            kount = B.Floors(i, j, k).X.GetUpperBound(0)
                        Catch exc As Exception
                            kount = 3
                        End Try
                        Redim_BuildingFloorForStages(nST, B.Floors(i, j, k), kount)
                    Next
                Next
            Next
        Catch exc As Exception
        End Try
        '----- COLUMNS STAGES
        Try
            ix = B.Columns.GetUpperBound(0)
            jy = B.Columns.GetUpperBound(1)
            kz = B.Columns.GetUpperBound(2)
            For k = 0 To kz
                For i = 0 To ix
                    For j = 0 To jy
                        Redim_BuildingColForStages(nST, B.Columns(i, j, k))
                    Next
                Next
            Next
        Catch exc As Exception
        End Try

        '----- BEAMS STAGES
        Try
            ix = B.Beams.GetUpperBound(0)
            For i = 0 To ix
                Try
                    ' A beam without a SupportsItems array falls back to an item bound of 0.
                    kount = B.Beams(i).SupportsItems.GetUpperBound(0)
                Catch exc As Exception
                    kount = 0
                End Try
                Redim_BuildingBeamForStages(nST, B.Beams(i), kount)
            Next
        Catch exc As Exception
        End Try

        '----- WALLS STAGES
        Try
            ix = B.Walls.GetUpperBound(0)
            For i = 0 To ix
                ' Walls keep only an IsActive flag per stage, so that is the only wall array grown
                ' here.
                ReDim Preserve B.Walls(i).IsActive(nST)
            Next
        Catch exc As Exception
        End Try
        '----- ASSEGNA A NEW STAGE LE STESSE CARATT. DELLO STAGE PRECEDENTE
        Try
            ' This runs after all resizing, so slot nST already exists in every array. It also
            ' copies the base slab again and carries the footing stage data over through
            ' CopyStageForFooting.
            CopyStageForBuilding(B, nST - 1, nST, MyW, ST)
        Catch exc As Exception
            i = i
        End Try

    End Sub
    ''' <summary>
    ''' Appends one slot, then shifts stages n+1..nOLD up by one, working from the top down so that
    ''' no value is overwritten before it is copied. Example: nOLD=3 and n=1 leave the slots holding
    ''' old stages 0,1,1,2,3, so the new slot n+1 starts as a copy of stage n.
    ''' </summary>
    Public Sub InsertStage_ForBuilding(ByRef n As Integer, ByRef nOLD As Integer, ByRef B As Building, ByRef ST() As Stage, ByRef MyW As Wall)

        ' When inserting after the last stage, no shift is needed, because the appended slot
        ' already copies stage nOLD.
        If n = nOLD Then
            AddStage_ForBuilding(B, nOLD + 1, ST, MyW)
            Exit Sub
        End If

        AddStage_ForBuilding(B, nOLD + 1, ST, MyW)
        Dim i As Integer
        For i = nOLD To n + 1 Step -1
            CopyStageForBuilding(B, i - 1, i, MyW, ST)
        Next i

    End Sub
    ''' <summary>
    ''' Performs the same top-down shift as the other overload. Here the old last stage is read from
    ''' the building's IsActive bound, and a slot is appended only while the building has fewer
    ''' stages than ST.
    ''' </summary>
    Public Sub InsertStage_ForBuilding(ByRef B As Building, ByVal MyN As Integer, ByRef ST() As Stage, ByRef MyW As Wall)
        Dim i As Integer
        Dim nOldStage As Integer
        nOldStage = B.IsActive.GetUpperBound(0)
        Try
            If B.IsActive.GetUpperBound(0) < ST.GetUpperBound(0) Then
                AddStage_ForBuilding(B, nOldStage + 1, ST, MyW)
            End If
        Catch ex As Exception

        End Try
        ' The shift runs whether or not a slot was appended above.
        For i = nOldStage To MyN + 1 Step -1
            CopyStageForBuilding(B, i - 1, i, MyW, ST)
        Next i

    End Sub
    ''' <summary>
    ''' Removes stage nDEL by copying each later stage down one slot and then shrinking the stage
    ''' arrays by one. Example: with stages 0..3 and nDEL=1, stage 2 is copied into 1 and stage 3
    ''' into 2, then the arrays are truncated to 0..2.
    ''' </summary>
    Public Sub DeleteStage_ForBuilding(ByRef B As Building, ByRef nDEL As Integer, ByRef ST() As Stage, ByRef MyW As Wall)
        Dim i, j As Integer
        Dim nOldStage As Integer
        Dim ix, jy, kz As Integer
        Dim k As Integer
        Dim kount As Integer

        nOldStage = B.IsActive.GetUpperBound(0)
        ' A building with a single stage (upper bound 0) is never reduced. In that case only the
        ' base slab resize at the end runs.
        If nOldStage > 0 Then
            For i = nDEL To nOldStage - 1 Step 1
                CopyStageForBuilding(B, i + 1, i, MyW, ST)
            Next
            nOldStage -= 1
            ReDim Preserve B.IsActive(nOldStage)

            Try
                ix = B.Foot.GetUpperBound(0)
                jy = B.Foot.GetUpperBound(1)
                For i = 0 To ix
                    For j = 0 To jy
                        ' Footings receive the deleted index and handle the removal themselves.
                        ' Floors, columns and beams are simply truncated to the new last index,
                        ' nOldStage, which drops the now-duplicated top slot.
                        Erase_Stage_For_Footing(B.Foot(i, j), nDEL, ST, MyW)
                    Next
                Next
            Catch exc As Exception
                MsgBox(exc.ToString, MsgBoxStyle.OkOnly, "DEEP: ERROR DELETING STAGE FOR BUILDING FOOTINGS")
            End Try

            '----- FLOORS STAGES
            Try
                ix = B.Floors.GetUpperBound(0)
                jy = B.Floors.GetUpperBound(1)
                kz = B.Floors.GetUpperBound(2)
                For k = 0 To kz
                    For i = 0 To ix
                        For j = 0 To jy
                            Try
                                kount = B.Floors(i, j, k).X.GetUpperBound(0)
                            Catch exc As Exception
                                kount = 3
                            End Try
                            Redim_BuildingFloorForStages(nOldStage, B.Floors(i, j, k), kount)
                        Next
                    Next
                Next
            Catch exc As Exception
            End Try

            '----- COLUMNS STAGES
            Try
                ix = B.Columns.GetUpperBound(0)
                jy = B.Columns.GetUpperBound(1)
                kz = B.Columns.GetUpperBound(2)
                For k = 0 To kz
                    For i = 0 To ix
                        For j = 0 To jy
                            Redim_BuildingColForStages(nOldStage, B.Columns(i, j, k))
                        Next
                    Next
                Next
            Catch exc As Exception
            End Try

            '----- BEAMS STAGES
            Try
                ix = B.Beams.GetUpperBound(0)
                For i = 0 To ix
                    Try
                        kount = B.Beams(i).SupportsItems.GetUpperBound(0)
                    Catch exc As Exception
                        kount = 0
                    End Try
                    Redim_BuildingBeamForStages(nOldStage, B.Beams(i), kount)
                Next
            Catch exc As Exception
            End Try


        End If

        '----- BASE SLAB
        Try
            ' This sits outside the If, so the base slab always ends up matching the building's
            ' stage count, even when no stage was removed.
            ix = B.IsActive.GetUpperBound(0)
            ReDim Preserve B.BaseArea.IsActive(ix)
            ReDim Preserve B.BaseArea.qZ(ix)
            ReDim Preserve B.BaseArea.Z(ix)
        Catch exc As Exception
            '--- DO NOTHING
        End Try

    End Sub
    ''' <summary>
    ''' Copies every stage-dependent value of the building and its components from stage N1 into
    ''' stage N2. Both indices must already exist in every array, and each component group succeeds
    ''' or fails on its own.
    ''' </summary>
    Public Sub CopyStageForBuilding(ByRef B As Building, ByRef N1 As Integer, ByRef N2 As Integer, ByRef MyW As Wall, ByRef ST() As Stage)
        Dim i, j, k As Integer
        Dim ix, jy, kz As Integer

        ' This line has no Try around it, so an out-of-range N1 or N2 throws to the caller before
        ' any component is copied.
        B.IsActive(N2) = B.IsActive(N1)

        '----- COLONNE
        Try
            ix = B.Columns.GetUpperBound(0)
            jy = B.Columns.GetUpperBound(1)
            kz = B.Columns.GetUpperBound(2)
            For k = 0 To kz
                For i = 0 To ix
                    For j = 0 To jy
                        CopyStage_BuildingColumn(B.Columns(i, j, k), N1, N2)
                    Next
                Next
            Next
        Catch exc As Exception
            i = i
        End Try

        '----- TRAVI
        Try
            ix = B.Beams.GetUpperBound(0)
            For i = 0 To ix
                CopyStage_BuildingBeam(B.Beams(i), N1, N2)
            Next
        Catch exc As Exception
            i = i
        End Try
        '----- PIANI
        Try
            ix = B.Floors.GetUpperBound(0)
            jy = B.Floors.GetUpperBound(1)
            kz = B.Floors.GetUpperBound(2)
            ' i is set to -1 after the bounds are read. The outer handler reports only while i is
            ' still negative, meaning the inner loop never assigned it; errors on individual
            ' floors are already reported by the inner handler.
            i = -1
            For k = 0 To kz
                For i = 0 To ix
                    For j = 0 To jy
                        Try
                            ' Each floor is guarded on its own, so one failing floor is reported
                            ' and the remaining floors are still copied.
                            CopyStage_BuildingFloor(B.Floors(i, j, k), N1, N2)
                        Catch exc As Exception
                            MsgBox(exc.ToString, MsgBoxStyle.OkOnly, "DEEP: Error copying building floor stage")
                        End Try
                    Next
                Next
            Next
        Catch exc As Exception
            i = i
            If i < 0 Then
                MsgBox(exc.ToString, MsgBoxStyle.OkOnly, "DEEP: Error copying building floor stage")
            End If
        End Try

        '----- FOOTING
        Try
            ix = B.Foot.GetUpperBound(0)
            jy = B.Foot.GetUpperBound(1)
            For i = 0 To ix
                For j = 0 To jy
                    CopyStageForFooting(B.Foot(i, j), N1, N2, ST, MyW)
                Next
            Next
        Catch exc As Exception
            i = i
        End Try
        '----- WALLS
        Try
            ix = B.Walls.GetUpperBound(0)
            ' Same pattern as the floors: i = -1 lets the outer handler report only failures that
            ' happen before the loop assigns i.
            i = -1
            For i = 0 To ix
                Try
                    CopyStage_BuildingWall(B.Walls(i), N1, N2)
                Catch exc As Exception
                    MsgBox(exc.ToString, MsgBoxStyle.OkOnly, "DEEP: Error copying buildinf walls stage")
                End Try
            Next
        Catch exc As Exception
            If i < 0 Then
                MsgBox(exc.ToString, MsgBoxStyle.OkOnly, "DEEP: Error copying buildinf walls stage")
            End If
        End Try

        '----- COPY BASE SLAB
        Try
            ' The slab copy fails silently when the BaseArea arrays are unallocated or too short.
            B.BaseArea.IsActive(N2) = B.BaseArea.IsActive(N1)
            B.BaseArea.qZ(N2) = B.BaseArea.qZ(N1)
            B.BaseArea.Z(N2) = B.BaseArea.Z(N1)
        Catch exc As Exception

        End Try

    End Sub
    '----- BUILDING WALL
    Public Sub CopyStage_BuildingWall(ByRef B As BuildingWall, ByRef N1 As Integer, ByRef N2 As Integer)
        B.IsActive(N2) = B.IsActive(N1)
    End Sub
    '----- BUILDING FLOOR
    Public Sub CopyStage_BuildingFloor(ByRef F As Floor, ByRef N1 As Integer, ByRef N2 As Integer)
        Dim i As Integer
        Dim GUBND As Integer

        ' Copies the stage's load values and IsActive flag, then the per-item flags. HasWall and
        ' IsSupportedOnCol are indexed over HasBeam's first dimension, so both need at least that
        ' many rows.
        F.DL(N2) = F.DL(N1)
        GUBND = F.HasBeam.GetUpperBound(0)
        F.W(N2) = F.W(N1)
        F.WDL(N2) = F.WDL(N1)
        F.WLL(N2) = F.WLL(N1)
        F.IsActive(N2) = F.IsActive(N1)
        For i = 0 To GUBND
            F.HasBeam(i, N2) = F.HasBeam(i, N1)
            F.HasWall(i, N2) = F.HasWall(i, N1)
            F.IsSupportedOnCol(i, N2) = F.IsSupportedOnCol(i, N1)
        Next
    End Sub
    '----- BUILDING COLUMN
    Public Sub CopyStage_BuildingColumn(ByRef C As BuildingColumn, ByRef N1 As Integer, ByRef N2 As Integer)
        ' Copies the column's activity and support flags together with Pb and Pt for the stage.
        C.IsActive(N2) = C.IsActive(N1)
        C.IsSupportedOnCol(N2) = C.IsSupportedOnCol(N1)
        C.IsSupportedOnFooting(N2) = C.IsSupportedOnFooting(N1)
        C.IsSupportingCol(N2) = C.IsSupportingCol(N1)
        C.Pb(N2) = C.Pb(N1)
        C.Pt(N2) = C.Pt(N1)
    End Sub
    '----- BUILDING BEAMS
    Public Sub CopyStage_BuildingBeam(ByRef B As BuildingBeam, ByRef N1 As Integer, ByRef N2 As Integer)
        Dim i As Integer
        Dim GUBND As Integer

        B.IsActive(N2) = B.IsActive(N1)
        B.IsSupportedOnCol(N2) = B.IsSupportedOnCol(N1)
        B.R1z(N2) = B.R1z(N1)
        B.R2z(N2) = B.R2z(N1)
        ' The first dimension of SupFL_I sets the row range for SupFL_J, SupFL_K and SupportsItems
        ' as well, so all four arrays must have at least that many rows.
        GUBND = B.SupFL_I.GetUpperBound(0)
        For i = 0 To GUBND
            B.SupFL_I(i, N2) = B.SupFL_I(i, N1)
            B.SupFL_J(i, N2) = B.SupFL_J(i, N1)
            B.SupFL_K(i, N2) = B.SupFL_K(i, N1)
            B.SupportsItems(i, N2) = B.SupportsItems(i, N1)
        Next
    End Sub
#End Region

    ''' <summary>
    ''' Shifts the whole building vertically by DZ: the grade elevation plus the stored elevations
    ''' of every column, beam, floor, footing and wall. Example: DZ=0.5 moves a column with Zb=2 and
    ''' Zt=5 to 2.5 and 5.5.
    ''' </summary>
    Public Sub Move_Building(ByRef B As Building, ByRef DZ As Double)
        Dim Ns As Integer
        Dim i As Integer
        Dim ix As Integer
        Dim j As Integer
        Dim jy As Integer
        Dim k As Integer
        Dim kz As Integer

        Ns = B.IsActive.GetUpperBound(0)
        ' The grade elevation is updated outside any Try, so it always shifts, even if some
        ' component groups are skipped below.
        B.GradeEL += DZ

        '----- COLONNE
        Try
            ix = B.Columns.GetUpperBound(0)
            jy = B.Columns.GetUpperBound(1)
            kz = B.Columns.GetUpperBound(2)
            For k = 0 To kz
                For i = 0 To ix
                    For j = 0 To jy
                        Move_BuildingColumn(B.Columns(i, j, k), DZ)
                    Next
                Next
            Next
        Catch exc As Exception
        End Try

        '----- TRAVI
        Try
            ix = B.Beams.GetUpperBound(0)
            For i = 0 To ix
                Move_BuildingBeam(B.Beams(i), DZ)
            Next
        Catch exc As Exception
        End Try

        '----- PIANI
        Try
            ix = B.Floors.GetUpperBound(0)
            jy = B.Floors.GetUpperBound(1)
            kz = B.Floors.GetUpperBound(2)
            For k = 0 To kz
                For i = 0 To ix
                    For j = 0 To jy
                        Move_BuildingFloor(B.Floors(i, j, k), DZ)
                    Next
                Next
            Next
        Catch exc As Exception
        End Try

        '----- FOOTING
        Try
            ix = B.Foot.GetUpperBound(0)
            jy = B.Foot.GetUpperBound(1)
            For i = 0 To ix
                For j = 0 To jy
                    Move_Footing(B.Foot(i, j), 0, DZ)
                Next
            Next
        Catch exc As Exception
        End Try

        '----- WALLS
        Try
            ix = B.Walls.GetUpperBound(0)
            For i = 0 To ix
                Move_BuildingWall(B.Walls(i), DZ)
            Next
        Catch exc As Exception
        End Try

    End Sub
    Public Sub Move_BuildingWall(ByRef BW As BuildingWall, ByRef DZ As Double)
        ' Only the wall's base elevation is stored here, so that is the only value shifted.
        BW.zb += DZ
    End Sub
    Public Sub Move_BuildingColumn(ByRef BC As BuildingColumn, ByRef DZ As Double)
        ' Both ends move by the same amount, so the column's length is unchanged.
        BC.Zb += DZ
        BC.Zt += DZ
    End Sub
    Public Sub Move_BuildingFloor(ByRef BF As Floor, ByRef DZ As Double)
        ' A floor carries a single elevation.
        BF.Z += DZ
    End Sub
    Public Sub Move_BuildingBeam(ByRef BM As BuildingBeam, ByRef DZ As Double)
        ' Both end elevations move by DZ, so the beam's slope is preserved.
        BM.Z2 += DZ
        BM.Z1 += DZ
    End Sub

#Region "Compute Surcharges on Walls"
    ''' <summary>
    ''' Adds the building's load to wall myW for stage MyN and passes MyLF through to the load
    ''' routines. The footing grid is taken from the Foot argument rather than from BL.
    ''' </summary>
    Public Sub Calculate_BuildingSurchargeOnWall(ByRef MyN As Integer,
                                                 ByRef BL As Building,
                                                 ByRef Foot(,) As Footing,
                                                 ByRef myW As Wall,
                                                 ByRef MyB As Boring,
                                                 ByRef ST As Stage,
                                                 ByRef DS As DesignSection,
                                                 ByVal MyLF As Double)

        Dim i, j As Integer
        Dim ix As Integer
        Dim jy As Integer
        Dim DQi() As Double
        Dim DQj() As Double

        If BL.UseBaseSlab Then
            Try
                ' The slab load is flagged as permanent before it is placed on the wall, using the
                ' project's unit system.
                BL.BaseArea.IsPerm = True
                UniformSurcharge_PlaceToWall(MyN, BL.BaseArea, ST, myW, DS.ProjectInfo.UnitSystem, MyLF)
            Catch ex As Exception

            End Try
        Else
            ix = Foot.GetUpperBound(0)
            jy = Foot.GetUpperBound(1)
            ' DQi and DQj snapshot the wall's QpresI and QpresJ at stage MyN for nodes 0..Nd,
            ' before any footing is applied.
            ReDim DQi(myW.Nd)
            ReDim DQj(myW.Nd)
            Try
                For i = 0 To myW.Nd
                    DQi(i) = myW.QpresI(i, MyN)
                    DQj(i) = myW.QpresJ(i, MyN)
                Next
                For i = 0 To ix
                    For j = 0 To jy
                        ' Only footings active in this stage contribute to the wall pressures.
                        If Foot(i, j).IsActive(MyN) Then
                            Calculate_Footing_Sx_Wall(Foot(i, j), MyN, ST, myW, False, DS, MyLF)

                        End If
                    Next
                Next

                For i = 0 To myW.Nd
                    ' Once the footings are applied, each snapshot becomes the increment from
                    ' before to after. Example: QpresI(5,MyN) rising from 10 to 14 leaves
                    ' DQi(5)=4.
                    DQi(i) = myW.QpresI(i, MyN) - DQi(i)
                    DQj(i) = myW.QpresJ(i, MyN) - DQj(i)
                Next
                i = i
            Catch ex As Exception

            End Try
        End If

    End Sub
#End Region

End Module
