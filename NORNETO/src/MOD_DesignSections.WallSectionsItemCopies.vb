' Maintains the module's wall-section arrays and copies per-stage load and support records between
' instances. Adding grows a wall array by one and seeds the new entry from the previous one.
' Deleting copies later walls down one slot, shrinks the array, then walks every design section to
' relink its stored wall indexes through a table of old indexes, falling back to wall 0 when a
' link is not found. Examine_WallSections uses the same lookup to refresh each section's wall
' copies before rechecking its stages. The copy routines size the target's stage arrays from the
' source's IsActive array, optionally keeping a longer target.
Imports NORNETO.ModMain
Partial Module MOD_DesignSections

    ''' <summary>
    ''' Adds a new Wall section to the defined array, by coping the last wall section data to the new section
    ''' </summary>
    ''' <param name="WL">The array containing all defined walls</param>

    Public Sub Add_WallSection(ByRef WL() As Wall)
        Dim I As Integer
        Dim J As Integer
        Try
            I = WL.GetUpperBound(0)
        Catch ex As Exception
            I = -1
        End Try
        I = I + 1
        Try
            ReDim Preserve WL(I)

            ' Only an entry with a predecessor is seeded by copying; index 0 keeps default values.
            ' The name uses the new index, so the third section (I = 2) becomes "Wall section 2".
            If I >= 1 Then
                CopyWall(WL(I - 1), WL(I), 0, False, False, False, False, False, DesignSections(0), False, 0, True, True, True, 0, False)
            End If

            WL(I).Name = "Wall section " & CStr(I)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Deletes Specified wall section from the defined array
    ''' </summary>
    ''' <param name="WL">The array containing all defined walls</param>
    ''' <param name="DS">The array containing all defined design sections</param>
    ''' <param name="nDEL">The wall section index to be deleted </param>
    Public Sub Delete_WallSection(ByRef WL() As Wall, ByRef DS() As DesignSection, ByVal nDEL As Integer)
        Dim WLIndex() As Integer
        Dim I As Integer
        Dim II As Integer
        Dim J As Integer
        Dim K As Integer
        Dim N As Integer

        Try
            N = WL.GetUpperBound(0)
            ' WLIndex starts as the identity map 0..N of old wall indexes. Entry nDEL is removed
            ' from it below, and the relink loop treats each remaining position as a new index and
            ' its value as an old one.
            ReDim Preserve WLIndex(N)
            For I = 0 To N
                WLIndex(I) = I
            Next


            ' With a single wall (N = 0) the method returns unchanged, so it never removes the
            ' last remaining wall.
            If N = 0 Then Exit Sub

            ' Walls after nDEL are copied down one slot in ascending order, so WL(I + 1) is read
            ' before the next step overwrites it. When nDEL = N nothing shifts and the shrink
            ' alone drops the last wall.
            If nDEL < N Then
                For I = nDEL To N - 1
                    CopyWall(WL(I + 1), WL(I), 0, True, False, False, False, False, DesignSections(0), False, 0, True, True, True, 0, False)
                Next I
            End If
            Array_RemoveItem(WLIndex, nDEL)

            ' The last slot is dropped; after the shift its content duplicates WL(N - 1).
            ReDim Preserve WL(N - 1)



            ' RE_index the WallIndex Property of each designsection

            For II = 0 To DS.GetUpperBound(0)
                For J = 0 To DS(II).MyWall.GetUpperBound(0)
                    ' Field-surcharge walls are skipped, so their MyWallIndex values are left
                    ' unchanged.
                    If Not DS(II).MyWall(J).WallType = WallTypes.FIELD_SURCHARGE Then
                        ' Example: if removal leaves WLIndex as {0, 2, 3} for nDEL = 1, a section
                        ' linked to old wall 2 matches at position 1 and is relinked to 1, while
                        ' one linked to the deleted wall 1 finds no match.
                        For I = 0 To WLIndex.GetUpperBound(0)
                            If WLIndex(I) = DS(II).MyWallIndex(J) Then
                                DS(II).MyWallIndex(J) = I
                                ' The jump skips the fallback below once a new index has been
                                ' stored.
                                GoTo NextWall
                            End If
                        Next I

                        ' if the program reaches this point then the wall cannot be found - kill it
                        DS(II).MyWallIndex(J) = 0
                        ' An unmatched link is reset to wall 0 and the section's own wall copy is
                        ' overwritten with WL(0), passing J as its position.
                        CopyWall(WL(0), DS(II).MyWall(J), 0, False, False, False, False, False, DesignSections(0), False, 0, True, True, False, J, False)
                    End If
NextWall:
                Next J
                ' This inner Try lets a section without WallElements fail here without stopping
                ' the loop over later sections.
                Try
                    For J = 0 To DS(II).WallElements.GetUpperBound(0)
                        For K = 0 To DS(II).WallElements(J).WallProperty.GetUpperBound(0)
                            ' Indexes at or above nDEL drop by one, so those that pointed to the
                            ' deleted wall move to the one before it. With nDEL = 2, 3 becomes 2
                            ' and 2 becomes 1; with nDEL = 0, 0 becomes -1 and is clamped back to
                            ' 0.
                            If DS(II).WallElements(J).WallProperty(K) >= nDEL Then
                                DS(II).WallElements(J).WallProperty(K) -= 1
                                DS(II).WallElements(J).WallProperty(K) = Math.Max(DS(II).WallElements(J).WallProperty(K), 0)
                            End If
                        Next
                    Next
                Catch ex As Exception
                End Try

            Next II
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Performs the same shift-and-shrink as Delete_WallSection but leaves design-section links and
    ''' element indexes untouched, passing True as the last CopyWall argument. A single wall (N = 0)
    ''' is never removed.
    ''' </summary>
    Public Sub Delete_WallArray(ByRef WL() As Wall, ByVal nDEL As Integer)
        Dim I As Integer
        Dim WLIndex() As Integer
        Try
            Dim N As Integer    'Wall upperbound
            N = WL.GetUpperBound(0)
            If N = 0 Then Exit Sub

            If nDEL < N Then
                For I = nDEL To N - 1
                    CopyWall(WL(I + 1), WL(I), 0, True, False, False, False, False, DesignSections(0), False, 0, True, True, True, 0, True)
                Next I
            End If

            ReDim Preserve WL(N - 1)

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Adds a new Wall section to the defined array, by coping the last wall section data to the new section
    ''' </summary>
    ''' <param name="WL">The array containing all defined walls</param>

    Public Sub Add_RTWallSection(ByRef WL() As RT_Wall)
        Dim I As Integer
        Dim J As Integer
        ' Mirrors Add_WallSection for RT_Wall arrays, using Copy_RT_Wall to seed the new entry
        ' from the previous one.
        Try
            I = WL.GetUpperBound(0)
        Catch ex As Exception
            I = -1
        End Try
        I = I + 1
        Try
            ReDim Preserve WL(I)

            If I >= 1 Then
                Copy_RT_Wall(WL(I - 1), WL(I))
            End If

            WL(I).Name = "Wall section " & CStr(I)
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Deletes Specified wall section from the defined array
    ''' </summary>
    ''' <param name="WL">The array containing all defined walls</param>
    ''' <param name="DS">The array containing all defined design sections</param>
    ''' <param name="nDEL">The wall section index to be deleted </param>
    Public Sub Delete_RT_WallSection(ByRef WL() As RT_Wall, ByRef DS() As DesignSection, ByVal nDEL As Integer)
        Dim WLIndex() As Integer
        Dim I As Integer
        Dim J As Integer
        Dim II As Integer

        ' Follows Delete_WallSection's shift, shrink and relink steps for RT_Wall arrays, but does
        ' not adjust WallElements indexes.
        Try
            Dim N As Integer = WL.GetUpperBound(0)
            ReDim Preserve WLIndex(N)
            For I = 0 To N
                WLIndex(I) = I
            Next


            If N = 0 Then Exit Sub

            If nDEL < N Then
                For I = nDEL To N - 1
                    Copy_RT_Wall(WL(I + 1), WL(I))
                Next I
            End If
            Array_RemoveItem(WLIndex, nDEL)

            ReDim Preserve WL(N - 1)



            ' RE_index the WallIndex Property of each designsection

            For II = 0 To DS.GetUpperBound(0)
                For J = 0 To DS(II).MyWall.GetUpperBound(0)
                    ' The field-surcharge test and the loop bounds come from MyWall, while the
                    ' fallback writes to RT_Wal at the same position J.
                    If Not DS(II).MyWall(J).WallType = WallTypes.FIELD_SURCHARGE Then
                        For I = 0 To WLIndex.GetUpperBound(0)
                            If WLIndex(I) = DS(II).MyWallIndex(J) Then
                                DS(II).MyWallIndex(J) = I
                                GoTo NextWall
                            End If
                        Next I

                        ' if the program reaches this point then the wall cannot be found - kill it
                        DS(II).MyWallIndex(J) = 0
                        Copy_RT_Wall(WL(0), DS(II).RT_Wal(J))
                        ' After wall 0 is copied into the section's RT wall, Set_RT_WallPath is
                        ' called with the matching MyWall entry and the section's ProjectInfo.
                        Set_RT_WallPath(DS(II).RT_Wal(J), DS(II).MyWall(J), DS(II).ProjectInfo)
                    End If
NextWall:
                Next J
            Next II
        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Examines wall arrangement across design sections
    ''' </summary>
    ''' <param name="WL">The array containing all defined walls</param>
    ''' <param name="DS">The array containing all defined design sections</param>
    Public Sub Examine_WallSections(ByRef WL() As Wall, ByRef DS() As DesignSection, ByVal WLindex() As Integer)
        ' WLindex is a caller-supplied table of old wall indexes by new position, read the same
        ' way as in Delete_WallSection; this method does not build or resize it.
        Dim II As Integer
        Dim I As Integer
        Dim J As Integer
        Try

            Dim N As Integer = WL.GetUpperBound(0)

            ' With a single wall nothing is relinked, refreshed or rechecked.
            If N = 0 Then Exit Sub

            For J = 0 To DS.GetUpperBound(0)
                For I = 0 To DS(J).MyWall.GetUpperBound(0)
                    If Not DS(J).MyWall(I).WallType = WallTypes.FIELD_SURCHARGE Then
                        For II = 0 To WLindex.GetUpperBound(0)
                            If WLindex(II) = DS(J).MyWallIndex(I) Then
                                DS(J).MyWallIndex(I) = II
                                ' A matched wall is copied from WL(II) with this section DS(J) and
                                ' False flags, unlike the fallback below, which passes
                                ' DesignSections(0).
                                CopyWall(WL(II), DS(J).MyWall(I), 0, False, False, False, False, False, DS(J), False, 0, False, False, False, I, False)
                                GoTo CheckRolls
                            End If
                        Next II
                        ' if the program reaches this point then the wall cannot be found - kill it
                        DS(J).MyWallIndex(I) = 0
                        CopyWall(WL(0), DS(J).MyWall(I), 0, False, False, False, False, False, DesignSections(0), False, 0, True, True, False, I, False)
                    End If
CheckRolls:
                Next I
                ' Stages are rechecked once per section, after all of its walls have been relinked
                ' and recopied.
                Recheck_Stages(DS(J).Stages, DS(J).MyWall, DS(J).ProjectInfo, DS(J))
            Next J

        Catch ex As Exception
        End Try
    End Sub

    ''' <summary>
    ''' Copy a support instance to another
    ''' </summary>
    ''' <param name="SP1"></param>
    ''' <param name="SP2"></param>
    ''' <param name="CheckMinN"></param>
    ''' <param name="CopyStageStatus"></param>
    ''' <remarks></remarks>
    Sub CopySupport(ByRef SP1 As Support, ByRef SP2 As Support, ByRef CheckMinN As Boolean, _
                    ByVal CopyStageStatus As Boolean)
        Dim I As Integer
        ' Scalar settings are copied before the Try, so they reach SP2 even if the stage arrays
        ' below fail.
        SP2.Angle = SP1.Angle
        SP2.AnglePlane = SP1.AnglePlane
        SP2.AutoLength = SP1.AutoLength
        SP2.AllowTension = SP1.AllowTension
        SP2.EA = SP1.EA
        SP2.EI = SP1.EI
        SP2.ename = SP1.ename
        SP2.FSP_MAX = SP1.FSP_MAX
        SP2.FSP_MIN = SP1.FSP_MIN
        SP2.Index = SP1.Index
        SP2.IsPile = SP1.IsPile
        SP2.IsPermanent = SP1.IsPermanent
        SP2.IsSlave = SP1.IsSlave
        SP2.IsHelicalAnchor = SP1.IsHelicalAnchor
        SP2.kROT = SP1.kROT
        SP2.kT = SP1.kT
        SP2.Kx = SP1.Kx
        SP2.Lfix = SP1.Lfix
        SP2.Lfree = SP1.Lfree
        SP2.LuH = SP1.LuH
        SP2.LuV = SP1.LuV
        SP2.Rmax = SP1.Rmax
        SP2.Rmin = SP1.Rmin
        SP2.S = SP1.S
        SP2.Type = SP1.Type
        SP2.UseCustomUnbraced = SP1.UseCustomUnbraced
        SP2.UseElastoPlastic = SP1.UseElastoPlastic
        SP2.WallIndex = SP1.WallIndex
        SP2.WallIndexEnd = SP1.WallIndexEnd
        SP2.X = SP1.X
        SP2.Z = SP1.Z
        SP2.Rfix = SP1.Rfix
        SP2.MomentEffective = SP1.MomentEffective
        SP2.IsHelicalAnchor = SP1.IsHelicalAnchor
        SP2.WaleBeamIndex = SP1.WaleBeamIndex
        SP2.WaleBeamIndexEnd = SP1.WaleBeamIndexEnd
        SP2.MatIndex = SP1.MatIndex
        SP2.UseMaterialStiff = SP1.UseMaterialStiff
        SP2.MatType = SP1.MatType
        SP2.ELPL_stiff = SP1.ELPL_stiff
        Try


            Dim NMax As Integer
            ' The stage count comes from SP1.IsActive; if that array is Nothing the exception is
            ' caught at the end and none of SP2's arrays change.
            NMax = SP1.IsActive.GetUpperBound(0)

            Dim LL As Integer
            LL = NMax

            Try
                ' With CheckMinN a longer SP2 keeps its length: SP1 stages 0..4 and SP2 stages
                ' 0..6 give LL = 6, while without it LL = 4 and SP2 is cut to 0..4. A missing
                ' SP2.IsActive leaves LL at NMax.
                If CheckMinN Then LL = Math.Max(SP2.IsActive.GetUpperBound(0), NMax)
            Catch ex As Exception
            End Try

            ' Arrays resized without Preserve are cleared; only IsActive, Prestress and the
            ' arrays resized with Preserve keep their old values.
            ReDim SP2.Fx(LL)
            ReDim SP2.FxEND(LL)
            ReDim Preserve SP2.IsActive(LL)
            ReDim SP2.IsFixedatEnd(LL)
            ReDim SP2.IsFixedatWall(LL)
            ReDim SP2.IsPrestressed(LL)
            ReDim SP2.Pall(LL)
            ReDim SP2.PallGEO(LL)
            ReDim SP2.PallSTR(LL)
            ReDim Preserve SP2.Prestress(LL)
            ReDim SP2.Pult(LL)
            ReDim SP2.PultGEO(LL)
            ReDim SP2.PultSTR(LL)
            ReDim SP2.ResultsExist(LL)
            ReDim SP2.StressCheck(LL)
            ' These arrays keep their old values and take the same stage count LL.
            ReDim Preserve SP2.StressCheckGEO(LL)
            ReDim Preserve SP2.StressCheckSTR(LL)
            ReDim Preserve SP2.ThermalE(LL)
            ReDim Preserve SP2.TreatSlabAsPlug(LL)
            ReDim Preserve SP2.uBottom(LL)
            ReDim Preserve SP2.wL(LL)


            'For equal length arrays

            ReDim Preserve SP1.Fx(NMax)
            ReDim Preserve SP1.FxEND(NMax)
            ReDim Preserve SP1.IsActive(NMax)
            ReDim Preserve SP1.IsFixedatEnd(NMax)
            ReDim Preserve SP1.IsFixedatWall(NMax)
            ReDim Preserve SP1.IsPrestressed(NMax)
            ReDim Preserve SP1.Pall(NMax)
            ReDim Preserve SP1.PallGEO(NMax)
            ReDim Preserve SP1.PallSTR(NMax)
            ReDim Preserve SP1.Prestress(NMax)
            ReDim Preserve SP1.Pult(NMax)
            ReDim Preserve SP1.PultGEO(NMax)
            ReDim Preserve SP1.PultSTR(NMax)
            ReDim Preserve SP1.ResultsExist(NMax)
            ReDim Preserve SP1.StressCheck(NMax)
            ReDim Preserve SP1.StressCheckGEO(NMax)
            ReDim Preserve SP1.StressCheckSTR(NMax)
            ReDim Preserve SP1.wL(NMax)


            ' Without CopyStageStatus, SP2's arrays resized without Preserve stay cleared and the
            ' preserved ones keep their old values. With it only stages 0..NMax are copied, so in
            ' the LL = 6 example stages 5 and 6 stay cleared or keep SP2's old values, depending
            ' on the array.
            If CopyStageStatus Then
                For I = 0 To NMax
                    SP2.Fx(I) = SP1.Fx(I)
                    SP2.FxEND(I) = SP1.FxEND(I)
                    SP2.IsActive(I) = SP1.IsActive(I)
                    SP2.IsFixedatEnd(I) = SP1.IsFixedatEnd(I)
                    SP2.IsFixedatWall(I) = SP1.IsFixedatWall(I)
                    SP2.IsPrestressed(I) = SP1.IsPrestressed(I)
                    SP2.Pall(I) = SP1.Pall(I)
                    SP2.PallGEO(I) = SP1.PallGEO(I)
                    SP2.PallSTR(I) = SP1.PallSTR(I)
                    SP2.Prestress(I) = SP1.Prestress(I)
                    SP2.Pult(I) = SP1.Pult(I)
                    SP2.PultGEO(I) = SP1.PultGEO(I)
                    SP2.PultSTR(I) = SP1.PultSTR(I)
                    SP2.ResultsExist(I) = SP1.ResultsExist(I)
                    SP2.StressCheck(I) = SP1.StressCheck(I)
                    SP2.StressCheckGEO(I) = SP1.StressCheckGEO(I)
                    SP2.StressCheckSTR(I) = SP1.StressCheckSTR(I)
                    SP2.wL(I) = SP1.wL(I)
                    SP2.ThermalE(I) = SP1.ThermalE(I)
                    SP2.TreatSlabAsPlug(I) = SP1.TreatSlabAsPlug(I)
                Next I
            End If

        Catch ex As Exception
        End Try

    End Sub

    ''' <summary>
    ''' Copy  a surcharge instance to another
    ''' </summary>
    ''' <param name="S1"></param>
    ''' <param name="S2"></param>
    ''' <param name="CheckMinN"></param>
    ''' <remarks></remarks>
    Sub CopySurcharge(ByRef S1 As Surcharge, ByRef S2 As Surcharge, ByVal CheckMinN As Boolean)
        Dim I As Integer

        Dim N1 As Integer
        Dim N As Integer

        ' N1 is read before any Try, so an S1 whose IsActive is Nothing passes the exception to
        ' the caller.
        N1 = S1.IsActive.GetUpperBound(0)
        N = N1

        If CheckMinN Then
            Try
                ' With CheckMinN the target keeps the longer of the two stage counts; a missing
                ' S2.IsActive falls back to N1.
                N = Math.Max(S2.IsActive.GetUpperBound(0), N1)
            Catch ex As Exception
                N = N1
            End Try
        End If
        Try
            S2.IsAtLeft = S1.IsAtLeft
            S2.IsElastic = S1.IsElastic
            S2.IsOnWall = S1.IsOnWall
            S2.IsSurface = S1.IsSurface
            S2.IsFieldSurcharge = S1.IsFieldSurcharge
            S2.KeepBehindWall = S1.KeepBehindWall
            S2.Name = S1.Name
            S2.WallIndex = S1.WallIndex
            S2.XkeepBack = S1.XkeepBack
            S2.IsPerm = S1.IsPerm

            ' X is re-created without Preserve, giving S2 its own two-element array holding S1's
            ' two X values.
            ReDim S2.X(1)
            S2.X(0) = S1.X(0)
            S2.X(1) = S1.X(1)
            ReDim Preserve S2.IsActive(N)
            ' ReDim Preserve may change only the last dimension, so the first dimension of qX, qZ
            ' and Z stays 0..1 and the stage dimension grows or shrinks to N.
            ReDim Preserve S2.qX(1, N)
            ReDim Preserve S2.qZ(1, N)
            ReDim Preserve S2.Z(1, N)

            ' Only stages 0..N1 are copied; when N > N1 the extra stages keep S2's previous
            ' values.
            For I = 0 To N1
                S2.IsActive(I) = S1.IsActive(I)
                S2.qX(0, I) = S1.qX(0, I)
                S2.qZ(0, I) = S1.qZ(0, I)
                S2.qX(1, I) = S1.qX(1, I)
                S2.qZ(1, I) = S1.qZ(1, I)
                S2.Z(0, I) = S1.Z(0, I)
                S2.Z(1, I) = S1.Z(1, I)
            Next I
            S2.Name = S1.Name  'name
        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Copy a lineload instance to another
    ''' </summary>
    ''' <param name="L1"></param>
    ''' <param name="L2"></param>
    ''' <param name="CheckMinN"></param>
    ''' <remarks></remarks>
    Sub CopyLineLoad(ByRef L1 As LineLoad, ByRef L2 As LineLoad, ByVal CheckMinN As Boolean)
        Dim I As Integer
        Dim N1 As Integer
        Dim N As Integer

        ' As in CopySurcharge, the source stage count is read outside any Try, and CheckMinN keeps
        ' the longer of the two stage counts.
        N1 = L1.IsActive.GetUpperBound(0)
        N = N1
        Try
            If CheckMinN Then N = Math.Max(N1, L2.IsActive.GetUpperBound(0))
        Catch ex As Exception
            N = N1
        End Try


        Try
            ' Preserve keeps L2's values for stages beyond N1, which the loop below does not
            ' overwrite.
            ReDim Preserve L2.IsActive(N)
            ReDim Preserve L2.Z(N)
            ReDim Preserve L2.Px(N)
            ReDim Preserve L2.Pz(N)
            ReDim Preserve L2.Z(N)

            L2.IsElastic = L1.IsElastic
            L2.IsOnWall = L1.IsOnWall
            L2.IsSurface = L1.IsSurface
            L2.KeepBehindWall = L1.KeepBehindWall
            L2.name = L1.name
            L2.WallIndex = L1.WallIndex
            L2.Xkeepback = L1.Xkeepback
            L2.X = L1.X 'position
            L2.IsPerm = L1.IsPerm

            For I = 0 To N1
                L2.IsActive(I) = L1.IsActive(I)
                L2.Z(I) = L1.Z(I)
                L2.Px(I) = L1.Px(I)
                L2.Pz(I) = L1.Pz(I)
            Next I

        Catch ex As Exception
        End Try
    End Sub

End Module
