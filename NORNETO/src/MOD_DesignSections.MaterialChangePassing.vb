' Brings the material references of struts, tiebacks, slabs, timber lagging, walls, steel strips
' and design-section material changes into line with the current material tables, then copies each
' element's strength, stiffness and unit weight from the entry it now points to. Two schemes are
' used: the PassMaterialChanges_* routines search an index array for the element's stored index
' and take the matching position as the new index, while the wall, strip and tieback routines only
' cap the stored index at the table's last entry. Surface elevations of a design section's stages
' can also be set or shifted, optionally moving the whole model. Most loops swallow exceptions, so
' assignments made before a failure stay in place.
Partial Module MOD_DesignSections
    'Subs to update materials from Steel data base.
    Public Sub PassMaterialChanges_ToStrut(ByRef MSindex() As Integer, ByRef MCindex() As Integer, ByRef W As MOD_Struts.Strut, ByRef Msteel() As MOD_Materials.StructuralMaterial, ByRef Mconc() As MOD_Materials.StructuralMaterial)
        'Check Steel Section & Grade
        Dim j, Index As Integer 'Material index counters
        ' Entry j of MSindex holds the old index of the material now at position j, so the search
        ' yields the new position. Example: MSindex = {4, 7, 2} and SteelMatIndex 7 gives 1;
        ' SteelMatIndex 9 matches nothing and falls back to 0.
        Dim SteelMatIndexNEW As Integer = -1
        SteelMatIndexNEW = -1
        Try
            Dim jdim As Integer = MSindex.GetUpperBound(0)
            For j = 0 To jdim
                If MSindex(j) = W.SteelMatIndex Then
                    SteelMatIndexNEW = j
                    ' Exit Try leaves the block past the fallback below, so a found position
                    ' survives; only a loop that runs to completion reaches the reset to 0.
                    Exit Try
                End If
            Next
            SteelMatIndexNEW = 0  'IF NOT FOUND DEFAULT TO INDEX 0
        Catch ex As Exception
            ' A Nothing index array makes GetUpperBound throw, which also lands on position 0.
            SteelMatIndexNEW = 0
        End Try
        ' The material reads below use the new index, so they must follow this assignment; Msteel
        ' must have an entry at that position or the read throws out of the sub.
        W.SteelMatIndex = SteelMatIndexNEW
        'Update Universal Steel Properties.
        W.E = Msteel(SteelMatIndexNEW).E
        ' Line load comes from the steel unit weight g and the strut area A in the project's unit
        ' system; unlike the slab version it is not rounded.
        W.W = MOD_Struts.Calc_AreaLineLoad(Msteel(SteelMatIndexNEW).g, W.A, MODprojectInfo.GeneralInfo.UnitSystem, MODprojectInfo.GeneralInfo)
        ' Yield strength is the first entry of the material's Ft array.
        W.Fy = Msteel(SteelMatIndexNEW).Ft(0)
        Dim Out_ConcMatIndexNEW As Integer
        'Check Out of Wall Shorcrete
        Out_ConcMatIndexNEW = -1
        ' Same search as for steel, now for the shotcrete index against MCindex, with the same
        ' fallback to position 0.
        Try
            Dim jdim As Integer = MCindex.GetUpperBound(0)
            For j = 0 To jdim
                If MCindex(j) = W.ConcMatIndex Then
                    Out_ConcMatIndexNEW = j
                    Exit Try
                End If
            Next
            Out_ConcMatIndexNEW = 0  'IF NOT FOUND DEFAULT TO INDEX 0
        Catch ex As Exception
            Out_ConcMatIndexNEW = 0
        End Try
        W.ConcMatIndex = Out_ConcMatIndexNEW
        W.Econc = Mconc(Out_ConcMatIndexNEW).E
        W.FcConc = Mconc(Out_ConcMatIndexNEW).Fc

    End Sub
    ''' <summary>
    ''' Remaps the grout (concrete) and rebar indices of one tieback, copies their properties, then
    ''' recomputes the tieback capacities from the updated values.
    ''' </summary>
    Public Sub PassMaterialChanges_ToTiebacks(ByRef MCindex() As Integer, ByRef MRindex() As Integer, ByRef W As MOD_Tiebacks.Tieback, ByRef Mconc() As MOD_Materials.StructuralMaterial, _
                                              ByRef Mrebar() As MOD_Materials.StructuralMaterial, ByRef MyI As MODprojectInfo.ProjectInformation, ByRef SC As MOD_SteelCodes.Steel_Code)
        Dim j, Index As Integer 'Material index counters
        'Check Grout
        Dim Grout_ConcMatIndexNEW As Integer = -1
        Grout_ConcMatIndexNEW = -1
        ' Grout search: a match in MCindex gives the new position, otherwise position 0.
        Try
            Dim jdim As Integer = MCindex.GetUpperBound(0)
            For j = 0 To jdim
                If MCindex(j) = W.ConcMatIndex Then
                    Grout_ConcMatIndexNEW = j
                    Exit Try
                End If
            Next
            Grout_ConcMatIndexNEW = 0  'IF NOT FOUND DEFAULT TO INDEX 0
        Catch ex As Exception
            Grout_ConcMatIndexNEW = 0
        End Try
        W.ConcMatIndex = Grout_ConcMatIndexNEW
        ' Grout E goes to Efix and rebar E goes to Efree below.
        W.Efix = Mconc(Grout_ConcMatIndexNEW).E
        W.Fc = Mconc(Grout_ConcMatIndexNEW).Fc
        'Check Reinforcement Steel
        Dim RS_ConcMatIndexNEW As Integer
        RS_ConcMatIndexNEW = -1
        ' Rebar search against MRindex, same fallback to position 0.
        Try
            Dim jdim As Integer = MRindex.GetUpperBound(0)
            For j = 0 To jdim
                If MRindex(j) = W.RebarMatIndex Then
                    RS_ConcMatIndexNEW = j
                    Exit Try
                End If
            Next
            RS_ConcMatIndexNEW = 0  'IF NOT FOUND DEFAULT TO INDEX 0
        Catch ex As Exception
            RS_ConcMatIndexNEW = 0
        End Try
        W.RebarMatIndex = RS_ConcMatIndexNEW
        W.Efree = Mrebar(RS_ConcMatIndexNEW).E
        W.Fy = Mrebar(RS_ConcMatIndexNEW).Ft(0)
        ' Both capacities are computed after Fy and Efree change, because TiebackFmax reads the
        ' tieback itself; moving these lines up would use stale material values. The two calls
        ' differ only in the third argument, the code's Rtb versus the tieback's own AllSTR, and
        ' both results are rounded to 2 decimals.
        W.Fmax = Math.Round(MOD_Tiebacks.TiebackFmax(W, MyI, SC.Rtb), 2)
        W.Fall = Math.Round(MOD_Tiebacks.TiebackFmax(W, MyI, W.AllSTR), 2)
    End Sub
    ''' <summary>
    ''' Remaps a slab's concrete and rebar indices and refreshes E, Fc, self weight and Fy.
    ''' </summary>
    Public Sub PassMaterialChanges_ToSlabs(ByRef MCindex() As Integer, ByRef MRindex() As Integer, ByRef W As MOD_Slabs.Slab, ByRef Mconc() As MOD_Materials.StructuralMaterial, _
                                           ByRef Mrebar() As MOD_Materials.StructuralMaterial)
        'Check Grout
        Dim j As Integer 'Material index counters
        Dim Grout_ConcMatIndexNEW As Integer = -1
        Grout_ConcMatIndexNEW = -1
        ' Concrete search against MCindex; no match or an exception gives position 0.
        Try
            Dim jdim As Integer = MCindex.GetUpperBound(0)
            For j = 0 To jdim
                If MCindex(j) = W.ConcMatIndex Then
                    Grout_ConcMatIndexNEW = j
                    Exit Try
                End If
            Next
            Grout_ConcMatIndexNEW = 0  'IF NOT FOUND DEFAULT TO INDEX 0
        Catch ex As Exception
            Grout_ConcMatIndexNEW = 0
        End Try
        W.ConcMatIndex = Grout_ConcMatIndexNEW
        W.E = Mconc(Grout_ConcMatIndexNEW).E
        W.Fc = Mconc(Grout_ConcMatIndexNEW).Fc
        ' Self weight uses the concrete unit weight and slab area, rounded to 2 decimals.
        W.W = Math.Round(MOD_Struts.Calc_AreaLineLoad(Mconc(Grout_ConcMatIndexNEW).g, W.A, MODprojectInfo.GeneralInfo.UnitSystem, MODprojectInfo.GeneralInfo), 2)
        'Check Reinforcement Steel
        Dim RS_ConcMatIndexNEW As Integer
        RS_ConcMatIndexNEW = -1
        ' Rebar search against MRindex with the same fallback; only Fy is copied from the rebar.
        Try
            Dim jdim As Integer = MRindex.GetUpperBound(0)
            For j = 0 To jdim
                If MRindex(j) = W.RebarMatIndex Then
                    RS_ConcMatIndexNEW = j
                    Exit Try
                End If
            Next
            RS_ConcMatIndexNEW = 0  'IF NOT FOUND DEFAULT TO INDEX 0
        Catch ex As Exception
            RS_ConcMatIndexNEW = 0
        End Try
        W.RebarMatIndex = RS_ConcMatIndexNEW
        W.Fy = Mrebar(RS_ConcMatIndexNEW).Ft(0)
    End Sub
    ''' <summary>
    ''' Walls of type 7 go through the RT wall routine on RT_Wal(i) and all others through the wall
    ''' routine on MyWall(i). Afterwards the concrete and concrete-steel indices are copied to the
    ''' other record so both agree. RT_Wal needs at least as many entries as MyWall.
    ''' </summary>
    Public Sub PassMaterialChanges_ToDS(ByRef MSindex() As Integer, ByRef MCindex() As Integer, ByRef MRindex() As Integer, ByRef MUindex() As Integer, ByRef DS As MOD_DesignSections.DesignSection, ByRef Msteel() As MOD_Materials.StructuralMaterial, ByRef Mconc() As MOD_Materials.StructuralMaterial, ByRef Mrebar() As MOD_Materials.StructuralMaterial, ByRef Muser() As MOD_Materials.StructuralMaterial)
        Dim i As Integer
        Dim EA_ElasticSW As Integer = -1
        Dim ii As Integer
        For i = 0 To DS.MyWall.GetUpperBound(0)
            If Not (DS.MyWall(i).WallType = 7) Then
                Call PassMaterialChanges_ToWall(MSindex, MCindex, MRindex, MUindex, DS.MyWall(i), Msteel, Mconc, Mrebar, Muser)
                DS.RT_Wal(i).ConcMatIndex = DS.MyWall(i).ConcMatIndex
                DS.RT_Wal(i).ConcSteelIndex = DS.MyWall(i).ConcSteelIndex
            ElseIf DS.MyWall(i).WallType = 7 Then
                Call PassMaterialChanges_ToRTwall(MCindex, MRindex, DS.RT_Wal(i), Mconc, Mrebar)
                DS.MyWall(i).ConcMatIndex = DS.RT_Wal(i).ConcMatIndex
                DS.MyWall(i).ConcSteelIndex = DS.RT_Wal(i).ConcSteelIndex
            End If
        Next
    End Sub
    ''' <summary>
    ''' Each section gets its own Try, so a section whose MAT_Changes is empty or Nothing (reading
    ''' entry 0 throws) is skipped without stopping the rest.
    ''' </summary>
    Public Sub PassMaterialChanges_ToDesignSectionMatChanges(ByRef DS() As MOD_DesignSections.DesignSection, ByRef MSindex() As Integer, ByRef MCindex() As Integer, ByRef MRindex() As Integer, ByRef MUindex() As Integer)
        Dim i As Integer
        Try
            For i = 0 To DS.GetUpperBound(0)
                Try
                    ' The method is reached through the first change entry, but it works on the
                    ' whole MAT_Changes array passed ByRef and may shrink it.
                    DS(i).MAT_Changes(0).PassMaterialChanges_ToMaterialChanges(DS(i).MAT_Changes, MSindex, MCindex, MRindex, MUindex)
                Catch ex As Exception

                End Try
            Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Remaps every material change to its position in the table chosen by MatType and deletes any
    ''' change whose index is not found.
    ''' </summary>
    Public Sub PassMaterialChanges_ToMaterialChanges(ByRef M() As MOD_Materials.MaterialChange, ByRef MSindex() As Integer, ByRef MCindex() As Integer, ByRef MRindex() As Integer, ByRef MUindex() As Integer)
        'Check Wall Steel Section & Grade
        Dim i, j, Index As Integer 'Material index counters
        Dim Index1 As Integer = -1
        Try
336:        For i = M.GetUpperBound(0) To 0 Step -1
                ' MatType picks the index table: 0 section steel, 1 shotcrete, 2 rebar, 3 user.
                ' Example: MatType 2, MatIndex 5, MRindex = {3, 5} gives MatIndex 1.
                Select Case M(i).MatType
                    Case 0 'SECTION CHANGES
                        Dim jdim As Integer = MSindex.GetUpperBound(0)
                        For j = 0 To jdim
                            If MSindex(j) = M(i).MatIndex Then
                                M(i).MatIndex = j
                                ' The jump lands on Next, so a remapped entry skips the deletion
                                ' below and the loop goes on with the next lower i.
                                GoTo 335
                            End If
                        Next
                    Case 1 'Out of Wall Shorcrete
                        Dim jdim As Integer = MCindex.GetUpperBound(0)
                        For j = 0 To jdim
                            If MCindex(j) = M(i).MatIndex Then
                                M(i).MatIndex = j
                                GoTo 335
                            End If
                        Next
                    Case 2 'Rebar
                        Dim jdim As Integer = MRindex.GetUpperBound(0)
                        For j = 0 To jdim
                            If MRindex(j) = M(i).MatIndex Then
                                M(i).MatIndex = j
                                GoTo 335
                            End If
                        Next
                    Case 3 'User
                        Dim jdim As Integer = MUindex.GetUpperBound(0)
                        For j = 0 To jdim
                            If MUindex(j) = M(i).MatIndex Then
                                M(i).MatIndex = j
                                GoTo 335
                            End If
                        Next
                End Select
                ' Reached when no index matched or MatType is outside 0 to 3; that change is
                ' removed.
                M(0).DeleteChange(M, i)
                ' The loop runs from the last entry down, so DeleteChange only shifts entries that
                ' were already handled and the entries still to visit keep their positions. An
                ' empty or Nothing array throws and is ignored.
                GoTo 335
335:        Next
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Remaps only the timber material index of a lagging through MWindex, falling back to position
    ''' 0; no material properties are copied.
    ''' </summary>
    Public Sub PassMaterialChanges_ToTimberLagging(ByRef MWindex() As Integer, ByRef W As MOD_Lagging.TimberLagging, ByRef Mwood() As MOD_Materials.StructuralMaterial)
        Dim j As Integer 'Material index counters
        Dim Grout_ConcMatIndexNEW As Integer = -1
        Grout_ConcMatIndexNEW = -1
        Try
            Dim jdim As Integer = MWindex.GetUpperBound(0)
            For j = 0 To jdim
                If MWindex(j) = W.TimberMat_Index Then
                    Grout_ConcMatIndexNEW = j
                    Exit Try
                End If
            Next
            Grout_ConcMatIndexNEW = 0  'IF NOT FOUND DEFAULT TO INDEX 0
        Catch ex As Exception
            Grout_ConcMatIndexNEW = 0
        End Try
        W.TimberMat_Index = Grout_ConcMatIndexNEW
    End Sub
    ''' <summary>
    ''' Caps the tieback rebar indices in ModMain, then rebuilds each wall of the section from the
    ''' global section libraries. Ordinary walls are handled first and RT walls in a second loop,
    ''' and each loop has its own Try so a failure in one does not skip the other.
    ''' </summary>
    Public Sub PassToDS_WallSec_Mat(ByRef DS As MOD_DesignSections.DesignSection, ByRef MSTL() As MOD_Materials.StructuralMaterial, ByRef MREB() As MOD_Materials.StructuralMaterial, ByRef MCON() As MOD_Materials.StructuralMaterial)

        Dim i, ii, iii As Integer
        Dim n As Integer

        'Materials are taken from db but on the first time it is not known how many materials the db includes. wall sections are stored into deep config file.
        'if a wall section references a non existing material then a runtime error occurs.
        'so when reading the deep config file it is checked if any steel section references a non existing material from the db and if so it is pointing to the last material index.
        'a possible flaw of this approach is a soil surcharge material to be valid as a steel material and use the buggy steel material index leading to program crash.
        'may need a check concerning soil surc.
        Try
            ' Works on the global ModMain.Tiebacks and RebarSteel, not on DS. Example: with 4
            ' rebar entries (n = 3), RebarMatIndex 6 becomes 3 and Fy is read from entry 3.
            n = ModMain.RebarSteel.GetUpperBound(0)
            For i = 0 To ModMain.Tiebacks.GetUpperBound(0)
                ModMain.Tiebacks(i).RebarMatIndex = Math.Min(ModMain.Tiebacks(i).RebarMatIndex, n)
                ModMain.Tiebacks(i).Fy = ModMain.RebarSteel(ModMain.Tiebacks(i).RebarMatIndex).Ft(0)
            Next
        Catch ex As Exception

        End Try

        'Club material assignment code
        Try
            ' n is the wall upper bound from here on and is reused by the RT loop below.
            n = DS.MyWall.GetUpperBound(0)
            For i = 0 To n

                If Not DS.UseRT_Wall(i) Then
                    iii = DS.MyWallIndex(i)
                    ' The wall is overwritten from the library section at MyWallIndex(i), so any
                    ' material values it held are replaced; PassWallMat then sets them again from
                    ' the passed tables.
                    ModMain.CopyWall(ModMain.WallSections(iii), DS.MyWall(i), 0, False, False, False, False, False, DS, False, 0, False, False, False, i, False)
                    PassWallMat(DS.MyWall(i), MSTL, MCON, MREB)
                End If

            Next
        Catch ex As Exception

        End Try

        Try
            For i = 0 To n

                If DS.UseRT_Wall(i) Then
                    iii = DS.MyRT_WallIndex(i)
                    ' The RT wall is copied from its library section and its path is rebuilt
                    ' against MyWall(i) before the materials are set.
                    MOD_RT_WALL.Copy_RT_Wall(ModMain.RT_WallSections(iii), DS.RT_Wal(i))
                    Call MOD_RT_WALL.Set_RT_WallPath(DS.RT_Wal(i), DS.MyWall(i), DS.ProjectInfo)

                    ' Steel comes from MyWall's own SteelMatIndex, but rebar and concrete below
                    ' come from the RT wall's indices; each index is capped at the last table
                    ' entry.
                    ii = Math.Min(MSTL.GetUpperBound(0), DS.MyWall(i).SteelMatIndex)
                    DS.MyWall(i).gSteel = MSTL(ii).g
                    DS.MyWall(i).Esteel = MSTL(ii).E
                    DS.MyWall(i).FySteel = MSTL(ii).Ft(0)
                    DS.MyWall(i).Beam.Fy = MSTL(ii).Ft(0)
                    DS.MyWall(i).Beam.E = MSTL(ii).E
                    ii = Math.Min(MREB.GetUpperBound(0), DS.RT_Wal(i).ConcSteelIndex)
                    DS.MyWall(i).FyRebar = MREB(ii).Ft(0)
                    ii = Math.Min(MCON.GetUpperBound(0), DS.RT_Wal(i).ConcMatIndex)
                    DS.MyWall(i).Fc = MCON(ii).Fc
                    DS.MyWall(i).gConc = MCON(ii).g
                    DS.MyWall(i).FcTP = MCON(ii).FcTP
                    DS.MyWall(i).Econc = MCON(ii).E
                End If
            Next
        Catch ex As Exception

        End Try
    End Sub

    ''' <summary>
    ''' Caps each material index at the table's last entry and copies the steel, rebar and concrete
    ''' properties onto the wall, its beam, its diaphragms and its user beams.
    ''' </summary>
    Public Sub PassWallMat(ByRef MyW As ModMain.Wall, ByRef MSTL() As MOD_Materials.StructuralMaterial, ByRef MCON() As MOD_Materials.StructuralMaterial, ByRef MREB() As MOD_Materials.StructuralMaterial)
        Dim i, j As Integer
        'Club material assignment code
        i = Math.Min(MSTL.GetUpperBound(0), MyW.SteelMatIndex)
        MyW.gSteel = MSTL(i).g
        MyW.Esteel = MSTL(i).E
        MyW.FySteel = MSTL(i).Ft(0)
        MyW.Beam.Fy = MSTL(i).Ft(0)
        MyW.Beam.E = MSTL(i).E
        ' The capped rebar index is kept in its own variable because the diaphragms reuse it
        ' below.
        Dim materialIndex As Integer = Math.Min(MREB.GetUpperBound(0), MyW.ConcSteelIndex)
        MyW.FyRebar = MREB(materialIndex).Ft(0)
        ' After this line i holds the capped concrete index, which the diaphragm loop uses as
        ' ConcMatIndex; i must not be reassigned before that loop.
        i = Math.Min(MCON.GetUpperBound(0), MyW.ConcMatIndex)
        MyW.Fc = MCON(i).Fc
        MyW.gConc = MCON(i).g
        MyW.FcTP = MCON(i).FcTP
        MyW.Econc = MCON(i).E
        Try
            ' Every diaphragm's own concrete and rebar choices are overwritten with the wall's. A
            ' Diaphragm array that is Nothing throws here and only this block is skipped.
            For j = 0 To MyW.Diaphragm.GetUpperBound(0)
                MyW.Diaphragm(j).ConcMatIndex = i
                MyW.Diaphragm(j).Fc = MyW.Fc
                MyW.Diaphragm(j).E = MyW.Econc
                MyW.Diaphragm(j).RebarMatIndex = materialIndex
                MyW.Diaphragm(j).Fy = MyW.FyRebar
            Next
        Catch ex As Exception

        End Try

        Try
            ' User beams are capped against the global ModMain.UserMat table, not a passed array.
            ' Example: 3 user materials and UserMatIndex 5 give 2.
            For j = 0 To MyW.UserBeams.GetUpperBound(0)
                MyW.UserBeams(j).UserMatIndex = Math.Min(MyW.UserBeams(j).UserMatIndex, ModMain.UserMat.GetUpperBound(0))
                MyW.UserBeams(j).E = ModMain.UserMat(MyW.UserBeams(j).UserMatIndex).E
            Next
        Catch ex As Exception

        End Try
    End Sub

    Public Sub PassWallMaterialsToWalls(ByRef W() As ModMain.Wall, ByRef MSTL() As MOD_Materials.StructuralMaterial, ByRef MCON() As MOD_Materials.StructuralMaterial, ByRef MREB() As MOD_Materials.StructuralMaterial)
        Dim i As Integer
        ' Each wall has its own Try, so one failing wall keeps whatever fields were set before the
        ' throw and the rest are still processed.
        For i = 0 To W.GetUpperBound(0)
            Try
                PassWallMat(W(i), MSTL, MCON, MREB)
            Catch ex As Exception

            End Try
        Next
    End Sub

    ''' <summary>
    ''' Only the rebar table is read: Fy comes from the strip's rebar index capped at the last
    ''' entry.
    ''' </summary>
    Public Sub PassSteelStripMat(ByRef MyS As MOD_Geogrids.SteelStrip, ByRef MSTL() As MOD_Materials.StructuralMaterial, _
       ByRef MCON() As MOD_Materials.StructuralMaterial, ByRef MREB() As MOD_Materials.StructuralMaterial)
        Dim i As Integer
        i = Math.Min(MREB.GetUpperBound(0), MyS.Rebar_mat_index)
        MyS.Fy = MREB(i).Ft(0)

    End Sub
    Public Sub PassSteelStripMaterialsToSteelStrips(ByRef SS() As MOD_Geogrids.SteelStrip, ByRef MSTL() As MOD_Materials.StructuralMaterial, ByRef MCON() As MOD_Materials.StructuralMaterial, ByRef MREB() As MOD_Materials.StructuralMaterial)
        Dim i As Integer
        ' Per-strip Try so one failing strip does not stop the others.
        For i = 0 To SS.GetUpperBound(0)
            Try
                PassSteelStripMat(SS(i), MSTL, MCON, MREB)
            Catch ex As Exception

            End Try
        Next
    End Sub
    ''' <summary>
    ''' Returns True as soon as any section's first stage uses springs or FE. If a section has no
    ''' stages the exception ends the scan and the value reached so far is returned.
    ''' </summary>
    Public Function Determine_ElasticParametersAreNeeded(ByRef DS() As MOD_DesignSections.DesignSection) As Boolean
        Dim i As Integer
        Determine_ElasticParametersAreNeeded = False
        Try
            For i = 0 To DS.GetUpperBound(0)
                ' Or evaluates both flags every time.
                If (DS(i).Stages(0).UseSprings Or DS(i).Stages(0).UseFE) Then
                    Determine_ElasticParametersAreNeeded = True
                    Exit For
                End If
            Next
        Catch ex As Exception

        End Try
    End Function
    ''' <summary>
    ''' nW1 0 works on Stages (tied to MyWall(0)) and 1 on StagesR (tied to MyWall(1)). MySide -1
    ''' sets the left surface, 1 the right, 0 both, for stages n1 to n2 inclusive; 2 moves the whole
    ''' model instead.
    ''' </summary>
    Public Sub SetLevelSurface(ByRef MyEL As Double, ByVal MySide As Integer, ByRef DS As MOD_DesignSections.DesignSection, ByRef nW1 As Integer, ByRef n1 As Integer, ByRef n2 As Integer)
        Dim i, ii As Integer
        Dim dim1 As Integer
        Dim Msg As String
        Dim OldEL As Double
        Try
            If nW1 = 0 Then
                dim1 = DS.Stages(0).SurfaceR.GetUpperBound(0)
                If MySide = -1 Then
                    For i = n1 To n2
                        dim1 = DS.Stages(i).SurfaceL.GetUpperBound(0)
                        For ii = 0 To dim1
                            DS.Stages(i).SurfaceL(ii).Y = MyEL
                        Next
                    Next
                End If
                If MySide = 1 Then
                    For i = n1 To n2
                        dim1 = DS.Stages(i).SurfaceR.GetUpperBound(0)
                        For ii = 0 To dim1
                            DS.Stages(i).SurfaceR(ii).Y = MyEL
                            ' With a right wall in use and more than one wall, the left surface of
                            ' the matching right-wall stage follows, so the soil between the walls
                            ' stays at one level.
                            If DS.UseRightWall And (DS.MyWall.GetUpperBound(0) > 0) Then DS.StagesR(i).SurfaceL(ii).Y = MyEL
                        Next
                    Next
                End If
                If MySide = 0 Then
                    For i = n1 To n2
                        dim1 = DS.Stages(i).SurfaceL.GetUpperBound(0)
                        For ii = 0 To dim1
                            DS.Stages(i).SurfaceL(ii).Y = MyEL
                        Next
                    Next
                    For i = n1 To n2
                        dim1 = DS.Stages(i).SurfaceR.GetUpperBound(0)
                        For ii = 0 To dim1
                            DS.Stages(i).SurfaceR(ii).Y = MyEL
                            If DS.UseRightWall And (DS.MyWall.GetUpperBound(0) > 0) Then DS.StagesR(i).SurfaceL(ii).Y = MyEL
                        Next
                    Next
                End If

                ' Case 2 shifts everything by the difference between the new level and the wall
                ' top. Example: top 10.0 and MyEL 12.5 give a shift of 2.5 after confirmation.
                If MySide = 2 Then 'Split to left right or uniform surface.

                    OldEL = DS.MyWall(0).Top
                    ' Exact equality only; any tiny difference still asks the user.
                    If (MyEL = OldEL) Then Exit Sub 'Exit if no change
                    Msg = "           WARNING                  " & vbCrLf 'Notify Stagewise changes.
                    Msg = Msg & " THIS ACTION WILL READJUST ALL COORDINATES BY " & Math.Round(MyEL - OldEL, 2) & vbCrLf
                    Msg = Msg & " DO YOU WANT TO PROCEED?"
                    ' n1 is reused for the dialog result and is ByRef, so the caller's n1 changes;
                    ' OK returns 1.
                    n1 = MsgBox(Msg, MsgBoxStyle.OkCancel, "DEEP WARNING: COORDINATE READJUSTMENT")
                    ' The whole model moves: limits, the section's boring, stages, walls,
                    ' supports, loads and 3D loads (other borings stay).
                    If n1 = 1 Then Call ModMain.Move_All(0.0, MyEL - OldEL, DS, True, True, False, True, True, True, True, True)
                End If
            ElseIf nW1 = 1 Then
                ' Same handling for the right wall's StagesR; here setting the right surface does
                ' not mirror onto another stage set.
                dim1 = DS.StagesR(0).SurfaceR.GetUpperBound(0)
                If MySide = -1 Then 'Change left surface only
                    For i = n1 To n2
                        dim1 = DS.StagesR(i).SurfaceL.GetUpperBound(0)
                        For ii = 0 To dim1
                            DS.StagesR(i).SurfaceL(ii).Y = MyEL
                        Next
                    Next
                End If
                If MySide = 1 Then 'Change Right surface only
                    For i = n1 To n2
                        dim1 = DS.StagesR(i).SurfaceR.GetUpperBound(0)
                        For ii = 0 To dim1
                            DS.StagesR(i).SurfaceR(ii).Y = MyEL
                        Next
                    Next
                End If
                If MySide = 0 Then 'Change left and right surface
                    For i = n1 To n2
                        dim1 = DS.StagesR(i).SurfaceL.GetUpperBound(0)
                        For ii = 0 To dim1
                            DS.StagesR(i).SurfaceL(ii).Y = MyEL
                        Next
                    Next
                    For i = n1 To n2
                        dim1 = DS.StagesR(i).SurfaceR.GetUpperBound(0)
                        For ii = 0 To dim1
                            DS.StagesR(i).SurfaceR(ii).Y = MyEL
                        Next
                    Next
                End If
                If MySide = 2 Then
                    ' The shift is measured from the second wall's top, so MyWall needs at least
                    ' two entries or the exception ends the sub without a move.
                    OldEL = DS.MyWall(1).Top
                    If (MyEL = OldEL) Then Exit Sub
                    Msg = "WARNING!!!!" & vbCrLf
                    Msg = Msg & " THIS ACTION WILL READJUST ALL COORDINATES BY " & Math.Round(MyEL - OldEL, 2) & vbCrLf
                    Msg = Msg & " DO YOU WANT TO PROCEED?"
                    n1 = MsgBox(Msg, MsgBoxStyle.OkCancel, "DEEP WARNING: COORDINATE READJUSTMENT")
                    If n1 = 1 Then Call ModMain.Move_All(0.0, MyEL - OldEL, DS, True, True, False, True, True, True, True, True)
                End If
            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Adds DZ to the Y of every point; DZ is not changed. A Nothing array throws and is ignored,
    ''' leaving the points as they were.
    ''' </summary>
    Public Sub MoveSurfaceEL(ByRef S() As ModMain.Dpoint, ByRef DZ As Double)
        Dim i As Integer
        Try
            For i = 0 To S.GetUpperBound(0)
                S(i).Y += DZ
            Next
        Catch ex As Exception

        End Try
    End Sub
End Module
