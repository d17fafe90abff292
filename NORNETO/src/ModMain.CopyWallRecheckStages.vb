' Copies one wall record into another and re-validates stage ground surfaces and the loads that
' depend on them. CopyWall always copies section and material data; flags select whether
' restraints, active-stage flags, name, settings, friction, coordinates, results, pressures and
' springs also go across. Recheck_Stages is the driver: it first trims each stage's left and right
' surface to the model bounds through Recheck_StageCoord and its one-wall twin, then updates
' right-wall stages, supports, surcharges, line loads, footings, groundwater and prescribed loads
' in that order. Most steps sit in their own Try block, so an exception ends only that step and
' the sequence continues.
#Region "Imports"
Imports DEEPEX
Imports DEEPEX.USERSettings
Imports DEEPEX.Utility
Imports NORNETO.MOD_CPT
Imports NORNETO.MOD_Slabs
Imports NORNETO.MOD_DesignSections
Imports NORNETO.MODbeams
Imports NORNETO.MODprojectInfo
Imports NORNETO.MOD_Stairs
Imports NORNETO.MOD_DXF_CAD
Imports NORNETO.MOD_WaterProperties
Imports NORNETO.MODwater
Imports NORNETO.MOD_CBIOS


#End Region

Partial Module ModMain

#Region "PARAMETERS FOR SHEET"


    ''' <summary>
    ''' W1 is the source and W2 the destination. W1 can also change: its Diaphragm array is cut to
    ''' one slab if a slab copy fails, and a missing UserBeams array is replaced by a one-element
    ''' array. Result, pressure and spring data are indexed by node (0 to Nd) and by stage (0 to the
    ''' upper bound of W1.iExc).
    ''' </summary>
    Public Sub CopyWall(ByRef W1 As ModMain.Wall, ByRef W2 As ModMain.Wall, ByRef MyNST As Integer, ByRef DoCopyName As Boolean, ByRef DoCopyResults As Boolean, ByRef DoCopyCoordinates As Boolean, ByRef DoCopyPressures As Boolean, ByRef DoCopySprings As Boolean, ByRef DS As MOD_DesignSections.DesignSection, ByRef CopyRTwall As Boolean, ByRef RTwindex As Integer, ByRef DoCopySettings As Boolean, ByRef DoCopyFriction As Boolean, ByRef CopyRestrains As Boolean, ByRef Windex As Integer, ByRef CopyActive As Boolean)


        If CopyRestrains = True Then
            W2.FIX_ROT_bot = W1.FIX_ROT_bot
            W2.FIX_ROT_top = W1.FIX_ROT_top
            W2.FIX_TR_bot = W1.FIX_TR_bot
            W2.FIX_TR_top = W1.FIX_TR_top

            W2.IsSlave = W1.IsSlave

        End If

        Dim i, j, NN, Ni, Max_Wall_Nodes, n As Integer
        Dim UB1 As Integer
        ' GetUpperBound throws when W1.IsActive holds no array; that case becomes UB1 = -1, and W2
        ' then gets MyNST + 1 flags, all True. For example, MyNST = 3 gives entries 0 to 3, so
        ' four stages are active.
        If CopyActive = True Then
            Try
                UB1 = W1.IsActive.GetUpperBound(0)


            Catch eR As Exception
                UB1 = -1

            End Try

            If UB1 >= 0 Then
                ReDim W2.IsActive(UB1)
                For i = 0 To UB1
                    W2.IsActive(i) = W1.IsActive(i)

                Next
            Else

                Try

                    ReDim W2.IsActive(MyNST)
                    For i = 0 To MyNST
                        W2.IsActive(i) = True


                    Next
                Catch eR As Exception


                End Try


            End If

        End If

        ' W2.Nd takes W1's value before the resize. The result, pressure and spring loops below
        ' write W2 entries up to index W1.Nd into the arrays handed to this call.
        If (DoCopyResults = True) Or (DoCopyPressures = True) Or (DoCopySprings = True) Then

            W2.Nd = W1.Nd

            RedimensionWallParameters(W2, MyNST, DS, CopyRTwall, RTwindex, Windex)

        End If
        If DoCopyName = True Then
            W2.Name = W1.Name
        End If


        ' From here to the slab section, type, material and section values are copied whatever the
        ' flags say.
        W2.WallType = W1.WallType
        W2.PileType = W1.PileType
        W2.WallTypeClassIndex = W1.WallTypeClassIndex

        W2.PipeIsCustom = W1.PipeIsCustom
        W2.PipesIncludeConcreteCap = W1.PipesIncludeConcreteCap


        W2.Lb = W1.Lb

        W2.W = W1.W
        W2.S = W1.S
        W2.Swater = W1.Swater
        W2.Fc = W1.Fc
        W2.Econc = W1.Econc
        W2.FyRebar = W1.FyRebar
        W2.Esteel = W1.Esteel
        W2.FySteel = W1.FySteel
        W2.vP = W1.vP

        W2.Spass = W1.Spass
        W2.Sact = W1.Sact
        W2.Nstage = W1.Nstage

        ' Nd is copied here as well, so a settings-only copy still changes W2's node count without
        ' resizing its arrays.
        If DoCopySettings = True Then
            W2.DELTA = W1.DELTA
            W2.Nd = W1.Nd
            W2.UseElPass = W1.UseElPass

        End If

        If DoCopyFriction = True Then
            W2.DFrictionType = W1.DFrictionType
            W2.DFR = W1.DFR
            W2.DFRP = W1.DFRP
            W2.adhesionPer = W1.adhesionPer
            W2.adhesionPerSu = W1.adhesionPerSu

        End If

        W2.PileOffset = W1.PileOffset
        W2.PileOffsetRigidBehavior = W1.PileOffsetRigidBehavior
        W2.PileOffsetStiffnessFactor = W1.PileOffsetStiffnessFactor
        W2.UsePileOffset = W1.UsePileOffset

        W2.gSteel = W1.gSteel
        W2.gConc = W1.gConc
        W2.UseReinforcement = W1.UseReinforcement
        W2.UsePlainConcrete = W1.UsePlainConcrete
        W2.FcTP = W1.FcTP
        W2.FillWConcrete = W1.FillWConcrete

        W2.UseCover = W1.UseCover

        W2.UsePipeThread = W1.UsePipeThread
        W2.ThreadReduce = W1.ThreadReduce

        W2.ConcreteEffectI = W1.ConcreteEffectI
        W2.LxUnbraced_Subgrade = W1.LxUnbraced_Subgrade
        W2.ConcMatIndex = W1.ConcMatIndex
        W2.ConcSteelIndex = W1.ConcSteelIndex
        W2.SteelMatIndex = W1.SteelMatIndex


        W2.Sheet = W1.Sheet
        W2.Beam = W1.Beam
        W2.UseDoubleChannel = W1.UseDoubleChannel
        W2.ChannelOffset = W1.ChannelOffset

        W2.BMSTL_Check = W1.BMSTL_Check

        W2.SP_ClaysIgnore = W1.SP_ClaysIgnore
        W2.SP_ClaysM = W1.SP_ClaysM

        W2.UseMultipleSlabs = W1.UseMultipleSlabs

        ' This GetUpperBound is outside any Try, so W1.Diaphragm must hold an array or the
        ' exception leaves CopyWall. A slab length missing from W1 defaults to 1.0. If CopySlab
        ' fails, W1's diaphragms are cut to the first one, and that slab is copied into W2's slot
        ' 0 rather than slot i.
        UB1 = W1.Diaphragm.GetUpperBound(0)
        ReDim W2.Diaphragm(UB1)
        ReDim W2.Lslabsection(UB1)
        For i = 0 To UB1
            Try
                W2.Lslabsection(i) = W1.Lslabsection(i)


            Catch ex As Exception
                W2.Lslabsection(i) = 1.0R
            End Try
            Try
                MOD_Slabs.CopySlab(W1.Diaphragm(i), W2.Diaphragm(i))

            Catch ex As Exception
                ReDim Preserve W1.Diaphragm(0)
                MOD_Slabs.CopySlab(W1.Diaphragm(0), W2.Diaphragm(0))
            End Try
        Next
        ' If W1 has no user beams, it gets one default entry, and W2 receives a single copy of
        ' that entry.
        Try
            UB1 = W1.UserBeams.GetUpperBound(0)

        Catch ex As Exception
            UB1 = 0
            ReDim W1.UserBeams(0)
        End Try
        ReDim W2.UserBeams(UB1)
        For i = 0 To UB1
            W2.UserBeams(i) = W1.UserBeams(i)
        Next

        W2.LagIndex_Conc = W1.LagIndex_Conc
        W2.LagIndex_Timber = W1.LagIndex_Timber
        W2.LagPosition = W1.LagPosition
        W2.LagType = W1.LagType


        If DoCopyCoordinates Then
            W2.Top = W1.Top
            W2.X = W1.X
            W2.Y = W1.Y
            W2.L = W1.L
            W2.Elcut = W1.Elcut
            W2.ELpass = W1.ELpass
            W2.iPass = W1.iPass

        End If

        ' UB1 is the last stage index. Only EL is resized here; iExc, iSur and the two-dimensional
        ' arrays are written in place. They must already hold W1.Nd + 1 by UB1 + 1 entries. For
        ' example, Nd = 20 with five stages needs 21 × 5 = 105 entries each. Otherwise the message
        ' box shows the exception and the rest of this block is skipped.
        If DoCopyResults = True Then

            Try

                UB1 = W1.iExc.GetUpperBound(0)

                ReDim W2.EL(W1.Nd)
                For i = 0 To W1.Nd

                    W2.EL(i) = W1.EL(i)
                Next i

                For j = 0 To UB1

                    W2.iExc(j) = W1.iExc(j)
                    W2.iSur(j) = W1.iSur(j)

                Next j

                For i = 0 To W1.Nd

                    W2.MenvP(i) = W1.MenvP(i)
                    W2.MenvN(i) = W1.MenvN(i)
                    W2.Mcrack(i) = W1.Mcrack(i)

                    For j = 0 To UB1

                        W2.DoNotUseBaseWall(i, j) = W1.DoNotUseBaseWall(i, j)
                        W2.P(i, j) = W1.P(i, j)
                        W2.M(i, j) = W1.M(i, j)
                        W2.VI(i, j) = W1.VI(i, j)
                        W2.VJ(i, j) = W1.VJ(i, j)
                        W2.dx(i, j) = W1.dx(i, j)
                        W2.an(i, j) = W1.an(i, j)
                        W2.EI(i, j) = W1.EI(i, j)
                        W2.WIL(i, j) = W1.WIL(i, j)
                        W2.WJL(i, j) = W1.WJL(i, j)
                        W2.WI(i, j) = W1.WI(i, j)
                        W2.WJ(i, j) = W1.WJ(i, j)

                        W2.MultL(i, j) = W1.MultL(i, j)
                        W2.MultR(i, j) = W1.MultR(i, j)
                        W2.VultL(i, j) = W1.VultL(i, j)
                        W2.VultR(i, j) = W1.VultR(i, j)
                        W2.EIeff(i, j) = W1.EIeff(i, j)

                    Next j
                Next i

                W2.MmaxP = W1.MmaxP
                W2.MmaxN = W1.MmaxN
                W2.iMaxP = W1.iMaxP
                W2.iMaxN = W1.iMaxN

            Catch ex As Exception
                MsgBox(ex.ToString, , "ERROR COPYING WALL RESULTS")
            End Try

        End If

        ' The stage count is read outside the Try, so W1.iExc must exist here. W2's pressure
        ' arrays are filled in place with the same node-by-stage indexing as the results.
        If DoCopyPressures = True Then

            UB1 = W1.iExc.GetUpperBound(0)

            Try
                For i = 0 To W1.Nd


                    W2.nPoissonI(i) = W1.nPoissonI(i)
                    W2.nPoissonJ(i) = W1.nPoissonJ(i)


                    For j = 0 To UB1

                        W2.TpresI(i, j) = W1.TpresI(i, j)
                        W2.TpresJ(i, j) = W1.TpresJ(i, j)
                        W2.QpresI(i, j) = W1.QpresI(i, j)
                        W2.QpresJ(i, j) = W1.QpresJ(i, j)
                        W2.WpresL(i, j) = W1.WpresL(i, j)
                        W2.WpresR(i, j) = W1.WpresR(i, j)
                        W2.HTL(i, j) = W1.HTL(i, j)
                        W2.HTR(i, j) = W1.HTR(i, j)
                        W2.SvTL(i, j) = W1.SvTL(i, j)
                        W2.SvTR(i, j) = W1.SvTR(i, j)
                        W2.SvL(i, j) = W1.SvL(i, j)
                        W2.SvR(i, j) = W1.SvR(i, j)
                        W2.Wnet(i, j) = W1.Wnet(i, j)
                        W2.EQI(i, j) = W1.EQI(i, j)
                        W2.EQJ(i, j) = W1.EQJ(i, j)
                    Next
                Next i

            Catch ex As Exception
                MsgBox(ex.ToString, , "ERROR COPYING WALL PRESSURES")
            End Try


        End If

        ' ReDim Preserve keeps W2's existing spring records and resizes each of the four arrays to
        ' W1.Nd + 1 nodes. Each node's four springs then get stage arrays sized to UB1 before
        ' their R and Sp values are copied stage by stage.
        If DoCopySprings = True Then


            ReDim Preserve W2.SpLI(W1.Nd)
            ReDim Preserve W2.SpLJ(W1.Nd)
            ReDim Preserve W2.SpRI(W1.Nd)
            ReDim Preserve W2.SpRJ(W1.Nd)

            UB1 = W1.iExc.GetUpperBound(0)
            For i = 0 To W1.Nd


                Redim_SoilSpringStages(W2.SpLI(i), UB1)
                Redim_SoilSpringStages(W2.SpLJ(i), UB1)
                Redim_SoilSpringStages(W2.SpRI(i), UB1)
                Redim_SoilSpringStages(W2.SpRJ(i), UB1)

                For j = 0 To UB1
                    W2.SpLI(i).R(j) = W1.SpLI(i).R(j)
                    W2.SpLJ(i).R(j) = W1.SpLJ(i).R(j)
                    W2.SpRI(i).R(j) = W1.SpRI(i).R(j)
                    W2.SpRJ(i).R(j) = W1.SpRJ(i).R(j)

                    W2.SpLI(i).Sp(j) = W1.SpLI(i).Sp(j)
                    W2.SpLJ(i).Sp(j) = W1.SpLJ(i).Sp(j)
                    W2.SpRI(i).Sp(j) = W1.SpRI(i).Sp(j)
                    W2.SpRJ(i).Sp(j) = W1.SpRJ(i).Sp(j)

                Next j
            Next i

        End If


        ' BL and BR are copied one element at a time. If BL or BR holds no array, the exception
        ' skips the rest of this block, including RT_Istem, and W2 keeps its old values.
        Try
            Ni = W1.BL.GetUpperBound(0)
            UB1 = W1.iExc.GetUpperBound(0)

            ReDim W2.BL(Ni)


            For n = 0 To Ni

                W2.BL(n) = W1.BL(n)
            Next

            Ni = W1.BR.GetUpperBound(0)

            ReDim W2.BR(Ni)


            For n = 0 To Ni

                W2.BR(n) = W1.BR(n)
            Next

            W2.RT_Istem = W1.RT_Istem

        Catch ex As Exception


        End Try

    End Sub

    ''' <summary>
    ''' Coordinates are trimmed before stage points are rechecked, and surfaces are settled before
    ''' loads, footings and water are placed on them. S itself is used only for the wall type 7
    ''' point check; every other step reads DS.Stages directly.
    ''' </summary>
    Public Sub Recheck_Stages(ByRef S() As Stage, ByRef MyW() As Wall, ByRef MyI As ProjectInformation, ByRef DS As DesignSection)

        Recheck_StageCoord(DS.Stages, MyW, MyI, DS)
        Recheck_StagePoints(DS.Stages, MyW)


        Try

            ' Right-wall stages are rechecked only when the right wall is enabled and at least two
            ' walls exist. Any failure in either of these two blocks is ignored.
            If DS.UseRightWall = True And MyW.GetUpperBound(0) > 0 Then

                Recheck_StageCoord_OneWall(DS.StagesR, MyW(1), MyI)


            End If

        Catch ex As Exception


        End Try


        Try

            If DS.UseRightWall = True And MyW.GetUpperBound(0) > 0 Then

                Recheck_StagePoints_OneWall(DS.StagesR, MyW(1))


            End If

        Catch ex As Exception


        End Try

        ' Wall type 7 also gets its points rechecked against the first RT wall. In both branches,
        ' each left stage's right surface is then copied into the matching right stage's left
        ' surface, so the ground between the two walls is shared. DS.StagesR needs at least as
        ' many stages as DS.Stages.
        If MyW(0).WallType = 7 Then

            Recheck_StagePoints_RT_Wall(S, DS.RT_Wal(0), MyW(0))


            If DS.UseRightWall = True Then

                Dim i As Integer
                For i = 0 To DS.Stages.GetUpperBound(0)

                    Copy_Surface(DS.Stages(i).SurfaceR, DS.StagesR(i).SurfaceL)

                Next

            End If

        Else


            If DS.UseRightWall = True Then

                Dim i As Integer
                For i = 0 To DS.Stages.GetUpperBound(0)

                    Copy_Surface(DS.Stages(i).SurfaceR, DS.StagesR(i).SurfaceL)

                Next

            End If

        End If

        ' Reading the upper bound first makes a missing Supports array throw, so the length
        ' recheck is skipped.
        Dim iL As Integer
        Try
            iL = DS.Supports.GetUpperBound(0)
            Recheck_SupportLengths(DS.Supports, MyW, DS.Stages, MyI, DS)

        Catch ex As Exception


        End Try


        Try
            iL = DS.Supports.GetUpperBound(0)

        Catch ex As Exception


        End Try


        ' Surcharge positions are rechecked against the first stage only.
        Try
            iL = DS.Surcharges.GetUpperBound(0)
            Recheck_SurchargeXY(DS.Surcharges, MyI, DS.Stages(0), MyW, DS)

        Catch ex As Exception


        End Try

        ' Surface surcharges are fitted to both wall sides' stage surfaces one by one.
        ' Remove_BAD_SurfaceSurcharges runs afterwards on the full list.
        Try

            iL = DS.Surcharges.GetUpperBound(0)
            Dim i As Integer
            For i = 0 To iL

                If DS.Surcharges(i).IsSurface = True Then

                    AdjustSurfaceSurcharge(DS.Surcharges(i), DS.Stages, DS.StagesR, DS.MyWall, DS)


                End If


            Next


        Catch ex As Exception


        End Try

        Try

            Remove_BAD_SurfaceSurcharges(DS.Surcharges, DS.Stages, DS.StagesR, DS.MyWall, DS)


        Catch ex As Exception

        End Try

        ' Line loads get the same positional recheck against the first stage whether or not a
        ' right wall is used.
        Try

            iL = DS.LineLoads.GetUpperBound(0)
            If DS.UseRightWall = False Then

                Recheck_LineLoadXY(DS.LineLoads, MyI, DS.Stages(0), MyW, DS)
            Else
                Recheck_LineLoadXY(DS.LineLoads, MyI, DS.Stages(0), MyW, DS)


            End If

        Catch ex As Exception


        End Try

        Try

            iL = DS.LineLoads.GetUpperBound(0)
            Dim i As Integer
            For i = 0 To iL

                If DS.LineLoads(i).IsSurface = True Then

                    AdjustSurfaceLineLoad(DS.LineLoads(i), DS.Stages, DS.StagesR, DS.MyWall, DS)


                End If

            Next i


        Catch ex As Exception


        End Try


        ' Footings here is the module-level array, not a DesignSection member. With a right wall,
        ' a footing at or left of the right wall's X uses the left stages, and the others use the
        ' right stages. For example, with the right wall at X = 10, a footing at x = 12 is leveled
        ' on DS.StagesR.
        If DS.UseRightWall = False Then

            Try


                iL = Footings.GetUpperBound(0)
                Dim i As Integer
                For i = 0 To iL


                    AdjustFootingLevel(Footings(i), DS.Stages, MyW)


                Next
            Catch ex As Exception

            End Try


        Else


            Try


                iL = Footings.GetUpperBound(0)
                Dim i As Integer
                For i = 0 To iL
                    If Footings(i).x <= DS.MyWall(1).X Then

                        AdjustFootingLevel(Footings(i), DS.Stages, MyW)

                    Else


                        AdjustFootingLevel(Footings(i), DS.StagesR, MyW)

                    End If

                Next
            Catch ex As Exception

            End Try


        End If


        ' Groundwater levels are set for every stage from 0 to the last. With a right wall, each
        ' stage's right water level then takes the left water's excavation-side level, unless that
        ' right stage uses its own center water level. The loop bound comes from Water(0).Z, so
        ' StagesR must have at least that many entries.
        Set_GroundWaterEL(DS.Water(0), 0, DS.Stages.GetUpperBound(0), DS)

        If DS.UseRightWall = True Then

            Dim i As Integer
            For i = 0 To DS.Water(0).Z.GetUpperBound(0)

                If DS.StagesR(i).UseDifferentCenterWaterEL = False Then

                    DS.Water(1).Z(i) = DS.Water(0).Zexc(i)

                End If

            Next

        End If


        ' Each prescribed load is moved to the centerline of its wall, X + W / 2. For example, X =
        ' 5 and W = 0.6 give 5.3.
        Try
            iL = DS.PrescribedLoads.GetUpperBound(0)

            Dim i, Win As Integer

            For i = 0 To iL

                Win = DS.PrescribedLoads(i).WallIndex
                DS.PrescribedLoads(i).X = DS.MyWall(Win).X + DS.MyWall(Win).W / 2

            Next

        Catch ex As Exception


        End Try


    End Sub

    ''' <summary>
    ''' The left bound L is the project's left edge. The right bound R is the project's right edge,
    ''' or the right wall's X when a right wall is used. The first loop pulls every left surface to
    ''' L; the second loop ends every right surface at R.
    ''' </summary>
    Public Sub Recheck_StageCoord(ByRef S() As Stage, ByRef MyW() As Wall, ByVal MyI As ProjectInformation, ByRef DS As DesignSection)

        Dim [iS] As Integer = S.GetUpperBound(0)
        Dim i As Integer

        Dim L As Double = MyI.Left
        Dim R As Double = MyI.Right

        If DS.UseRightWall = True And MyW.GetUpperBound(0) > 0 Then
            R = MyW(1).X
        End If

        Dim i1, j, Nd, Nc, ci As Integer
        For i = 0 To [iS]

' Removing a point shrinks the surface, so GoTo restarts the scan of this stage with the new Nd.
' An interior point left of L is removed by shifting later points down one place. The last point
' is never removed by this rule. For example, with L = 0, X values 0, -2, 5, 8 become 0, 5, 8.
Start1:
            Nd = S(i).SurfaceL.GetUpperBound(0)
            For j = 0 To Nd

                If S(i).SurfaceL(j).X < L And (j > 0 And j < Nd) Then

                    For ci = j To Nd - 1

                        S(i).SurfaceL(ci).X = S(i).SurfaceL(ci + 1).X
                        S(i).SurfaceL(ci).Y = S(i).SurfaceL(ci + 1).Y

                    Next
                    ReDim Preserve S(i).SurfaceL(Nd - 1)
                    GoTo Start1

                End If
                ' Both tests on the first point set its X to L, so it ends on L whether it started
                ' inside or outside.
                If S(i).SurfaceL(j).X < L And j = 0 Then

                    S(i).SurfaceL(j).X = L

                End If
                If S(i).SurfaceL(j).X > L And j = 0 Then

                    S(i).SurfaceL(j).X = L

                End If
            Next

        Next

        Dim x, XL, XR As Double

        ' x is the surface elevation at R from Y_Surface; wall type 7 also passes the first RT
        ' wall. It becomes the Y of the right surface's end point.
        For i = 0 To [iS]

            If MyW(0).WallType <> 7 Then
                x = Y_Surface(i, R, S(i), MyW(0))
            Else
                x = Y_Surface(i, R, S(i), MyW(0), DS.RT_Wal(0))
            End If

            Nd = S(i).SurfaceR.GetUpperBound(0)
            If Nd = 1 Then

                S(i).SurfaceR(Nd).X = R
                S(i).SurfaceR(Nd).Y = x

            Else

                ' A short surface is extended by moving its last point out to R. A longer one is
                ' cut at the first segment that straddles R. For example, with R = 10 and X values
                ' 0, 4, 12, 20, the segment from 4 to 12 matches, and three points remain, the
                ' last at (10, x). If no segment straddles R, the surface is left unchanged.
                If S(i).SurfaceR(Nd).X < R Then

                    S(i).SurfaceR(Nd).X = R
                    S(i).SurfaceR(Nd).Y = x
                Else

                    For j = 1 To Nd
                        XR = S(i).SurfaceR(j).X
                        XL = S(i).SurfaceR(j - 1).X
                        If XR >= R And XL < R Then

                            ReDim Preserve S(i).SurfaceR(j)
                            S(i).SurfaceR(j).X = R
                            S(i).SurfaceR(j).Y = x
                            Exit For

                        End If
                    Next

                End If
            End If
        Next

    End Sub

    ''' <summary>
    ''' Same trimming as Recheck_StageCoord, for one wall's own stage set. The bounds come from
    ''' stage 0's first left point and last right point, not from the project. Stage 0's end X
    ''' values therefore become the reference, and the other stages are aligned to them.
    ''' </summary>
    Public Sub Recheck_StageCoord_OneWall(ByRef S() As Stage, ByRef MyW As Wall, ByVal MyI As ProjectInformation)

        Dim [iS] As Integer = S.GetUpperBound(0)
        Dim i As Integer

        Dim L As Double = S(0).SurfaceL(0).X
        Dim R As Double = S(0).SurfaceR(S(0).SurfaceR.GetUpperBound(0)).X


        Dim i1, j, Nd, Nc, ci As Integer
        For i = 0 To [iS]

Start1:
            Nd = S(i).SurfaceL.GetUpperBound(0)
            For j = 0 To Nd

                If S(i).SurfaceL(j).X < L And (j > 0 And j < Nd) Then

                    For ci = j To Nd - 1

                        S(i).SurfaceL(ci).X = S(i).SurfaceL(ci + 1).X
                        S(i).SurfaceL(ci).Y = S(i).SurfaceL(ci + 1).Y

                    Next
                    ReDim Preserve S(i).SurfaceL(Nd - 1)
                    GoTo Start1

                End If
                If S(i).SurfaceL(j).X < L And j = 0 Then

                    S(i).SurfaceL(j).X = L

                End If
                If S(i).SurfaceL(j).X > L And j = 0 Then

                    S(i).SurfaceL(j).X = L

                End If
            Next

        Next

        Dim x, XL, XR As Double

        For i = 0 To [iS]

            ' No RT wall is passed here, whatever the wall type.
            x = Y_Surface(i, R, S(i), MyW)


            Nd = S(i).SurfaceR.GetUpperBound(0)
            If Nd = 1 Then

                S(i).SurfaceR(Nd).X = R
                S(i).SurfaceR(Nd).Y = x

            Else

                If S(i).SurfaceR(Nd).X < R Then

                    S(i).SurfaceR(Nd).X = R
                    S(i).SurfaceR(Nd).Y = x
                Else

                    For j = 1 To Nd
                        XR = S(i).SurfaceR(j).X
                        XL = S(i).SurfaceR(j - 1).X
                        If XR >= R And XL < R Then

                            ReDim Preserve S(i).SurfaceR(j)
                            S(i).SurfaceR(j).X = R
                            S(i).SurfaceR(j).Y = x
                            Exit For

                        End If
                    Next

                End If
            End If
        Next

    End Sub



#End Region

End Module
