' Copies one design section into another, first scalar settings and then each array. Arrays are
' rebuilt by reading the source's upper bound, resizing the target and copying element by element,
' either by assignment or by a helper copy routine. Most blocks sit in their own Try, so a missing
' source array either leaves the target's array as it was or sets it to Nothing, and the copy
' carries on. The target's stage count always follows the source's, but the target's per-stage
' soil code choices can be kept. The target's surfaces are rebuilt from its first wall rather than
' copied.
Imports NORNETO.ModMain

Partial Module MOD_DesignSections

    ''' <summary>
    ''' DS1 is the source and DS2 the target. DS1 is also written once, at its Nstages near the end.
    ''' CopyNames gates the name copy, CopyLoadCombinationsB gates the load combination fields,
    ''' CopySoilCodeOptionsB decides whether the target's stage soil codes are replaced or kept, and
    ''' OptionCopySlopeCodeCase is passed straight to CopySlopeSearch.
    ''' </summary>
    Public Sub Copy_DesignSection(ByRef DS1 As DesignSection, ByRef DS2 As DesignSection, ByVal CopyMethods As Boolean,
                                  ByVal CopyWalls As Boolean,
                                  ByVal CopyWaters As Boolean,
                                  ByVal CopySurfaces As Boolean,
                                  ByVal CopyLoads As Boolean,
                                  ByVal CopyBLGDindexes As Boolean,
                                  ByVal CopyNames As Boolean,
                                  ByVal CopySoilCodeOptionsB As Boolean,
                                  ByVal CopyLoadCombinationsB As Boolean,
                                  ByVal OptionCopySlopeCodeCase As Boolean)
        ' An exception not caught by an inner Try skips everything after it and goes to the
        ' message box below, leaving DS2 partly updated.
        Try
            'You want to make copies of all TSPs regardless CopyNames.
            'NAMES ARE USED TO LOAD DESIGN SECTION FROM DRAWING
            If CopyNames Then DS2.Name = DS1.Name
            ' MyInfo is filled from DS1.ProjectInfo, not from DS1.MyInfo, so both info fields of
            ' DS2 end up holding the same source value.
            DS2.MyInfo = DS1.ProjectInfo
            DS2.ProjectInfo = DS1.ProjectInfo
            ' The next line assigns DS2.GlobalXY from the source, so whatever this call leaves in
            ' that field does not survive.
            SetDefaultGlobal(DS2.GlobalXY, DS2.MyInfo)
            DS2.GlobalXY = DS1.GlobalXY
            DS2.OptionNoTension = DS1.OptionNoTension
            DS2.AngleFromY = DS1.AngleFromY
            DS2.Auto_Redesign_Supports = DS1.Auto_Redesign_Supports
            DS2.Auto_Redesign_Toe = DS1.Auto_Redesign_Toe
            DS2.Auto_Redesign_Wall = DS1.Auto_Redesign_Wall
            DS2.Auto_SoilKp = DS1.Auto_SoilKp
            DS2.Auto_SoilKp_Caquot = DS1.Auto_SoilKp_Caquot
            DS2.Auto_SoikKo_Paratie = DS1.Auto_SoikKo_Paratie
            DS2.AutoTiebackMethod = DS1.AutoTiebackMethod
            DS2.AutoTiebackZuser = DS1.AutoTiebackZuser
            DS2.UserDrivingSide = DS1.UserDrivingSide
            DS2.ProblemType = DS1.ProblemType
            DS2.BoringIndex = DS1.BoringIndex
            DS2.ConcCodeIndex = DS1.ConcCodeIndex
            DS2.MySupportConcCodeALL = DS1.MySupportConcCodeALL
            DS2.MySupportConcCodeULT = DS1.MySupportConcCodeULT
            DS2.MySteelCode = DS1.MySteelCode
            DS2.ControlESP = DS1.ControlESP
            DS2.CopyParatieDirectory = DS1.CopyParatieDirectory
            DS2.MySupportSteelCodeALL = DS1.MySupportSteelCodeALL
            DS2.MySupportSteelCodeULT = DS1.MySupportSteelCodeULT
            DS2.PARATIE_Iterations = DS1.PARATIE_Iterations
            DS2.PARATIE_Mesh = DS1.PARATIE_Mesh
            DS2.SizeStandard = DS1.SizeStandard
            DS2.UseRightWall = DS1.UseRightWall
            ' This array reference is copied here, but the UseRT_Wall block further down gives DS2
            ' its own array built element by element.
            DS2.UseRT_Wall = DS1.UseRT_Wall
            DS2.UseSlopeFSforClough = DS1.UseSlopeFSforClough
            DS2.UseSoilBonds = DS1.UseSoilBonds
            DS2.UseActualKpEquationsInParatie = DS1.UseActualKpEquationsInParatie
            DS2.StackDiagramsTypeL = DS1.StackDiagramsTypeL
            DS2.StackDiagramsTypeR = DS1.StackDiagramsTypeR
            DS2.SteelCodeIndex = DS1.SteelCodeIndex
            DS2.ConcCodeIndex = DS1.ConcCodeIndex
            DS2.CopyParatieDirectory = DS1.CopyParatieDirectory
            DS2.DoNotPerformStructuralDesign = DS1.DoNotPerformStructuralDesign
            DS2.ExamineHighSeismicReinfRequire = DS1.ExamineHighSeismicReinfRequire
            DS2.IncludeInReport = DS1.IncludeInReport

            ' Without the flag, the target keeps its own load combination choice and index.
            If CopyLoadCombinationsB Then
                DS2.UseLoadCombination = DS1.UseLoadCombination
                DS2.LoadCombinationIndex = DS1.LoadCombinationIndex
            End If

            DS2.Crack_AllowWidth_LongTerm = DS1.Crack_AllowWidth_LongTerm
            DS2.Crack_AllowWidth_ShortTerm = DS1.Crack_AllowWidth_ShortTerm

            DS2.CustomSoilLineTablePosition = DS1.CustomSoilLineTablePosition
            DS2.UseCustomResultAxisElevation = DS1.UseCustomResultAxisElevation
            DS2.CustomAxisElevationDifference = DS1.CustomAxisElevationDifference

            DS2.UseRightWall = DS1.UseRightWall

            Dim I, Ns As Integer

            ' This block has no local Try, so a source with no wall array throws to the outer
            ' handler and stops the whole copy.
            Ns = DS1.MyWall.GetUpperBound(0)
            ReDim DS2.MyWall(Ns)
            For I = 0 To Ns
                ' Each wall is copied with the source's last stage index, the source section
                ' itself and the wall index I (passed twice), alongside fixed flags.
                CopyWall(DS1.MyWall(I), DS2.MyWall(I), DS1.Stages.GetUpperBound(0), True, False, True, False, False, DS1, True, I, True, True, True, I, True)
            Next I

            'Just go ahead and copy this regardless, since we arent updating it anyways...
            Try
                ' If the source has no RT_Wal array, the error is swallowed and the target's
                ' RT_Wal is left unchanged.
                Ns = DS1.RT_Wal.GetUpperBound(0)
                ReDim DS2.RT_Wal(Ns)
                For I = 0 To Ns
                    Copy_RT_Wall(DS1.RT_Wal(I), DS2.RT_Wal(I))
                Next I
            Catch ex As Exception
            End Try

            Try
                CopyWallElements(DS1.WallElements, DS2.WallElements)
            Catch ex As Exception
            End Try

            Try
                CopyWaleBeams(DS1.WaleBeams, DS2.WaleBeams, False)
            Catch ex As Exception
            End Try

            ' A Nothing source clears the target. Otherwise each target line is created new, and
            ' the source element's Copy method fills it from the source line.
            Try
                DS2.UseCustomLineMode = DS1.UseCustomLineMode
                If DS1.LayerLines Is Nothing Then
                    DS2.LayerLines = Nothing
                Else
                    Ns = DS1.LayerLines.GetUpperBound(0)
                    ReDim DS2.LayerLines(Ns)
                    For I = 0 To Ns
                        DS2.LayerLines(I) = New SurfaceLine
                        DS1.LayerLines(I).Copy(DS1.LayerLines(I), DS2.LayerLines(I))
                    Next I
                End If
            Catch ex As Exception
            End Try

            Try
                ' A source index array of Nothing makes GetUpperBound throw, and the handler then
                ' sets the target's array to Nothing as well.
                Ns = DS1.MyWallIndex.GetUpperBound(0)
                ReDim DS2.MyWallIndex(Ns)
                For I = 0 To Ns
                    DS2.MyWallIndex(I) = DS1.MyWallIndex(I)
                Next I
            Catch ex As Exception
                DS2.MyWallIndex = Nothing
            End Try

            Try
                Ns = DS1.MyRT_WallIndex.GetUpperBound(0)
                ReDim DS2.MyRT_WallIndex(Ns)
                For I = 0 To Ns
                    DS2.MyRT_WallIndex(I) = DS1.MyRT_WallIndex(I)
                Next I
            Catch ex As Exception
                DS2.MyRT_WallIndex = Nothing
            End Try

            Try
                Ns = DS1.UseRT_Wall.GetUpperBound(0)
                ReDim DS2.UseRT_Wall(Ns)
                For I = 0 To Ns
                    DS2.UseRT_Wall(I) = DS1.UseRT_Wall(I)
                Next I
            Catch ex As Exception
                DS2.UseRT_Wall = Nothing
            End Try

            ' Water has no local Try, so a missing source water array aborts the rest of the copy.
            Ns = DS1.Water.GetUpperBound(0)
            ReDim DS2.Water(Ns)
            For I = 0 To Ns
                MODwater.CopyWater(DS1.Water(I), DS2.Water(I), True, False)
            Next I

            Dim NNs, I1, I2, I3 As Integer
            Dim MyCodeIndexI(), MyCodeCaseI(), MyCodeI() As Integer
            Dim MyCodeI_UseI() As Boolean

            ' Ns is now the source's last stage index, and it sizes the left stages and the right
            ' stages alike.
            Ns = DS1.Stages.GetUpperBound(0)

            ' This branch keeps the target's soil code index, case and use flag for each stage.
            ' For example, with a target of 3 stages (NNs=2) and a source of 5 (Ns=4), I3=4:
            ' stages 0 to 2 keep their own values, and new stages 3 and 4 copy stage 2's values.
            ' With a target of 5 stages and a source of 3, stages 0 to 2 are restored and stages 3
            ' and 4 are dropped.
            If CopySoilCodeOptionsB = False Then
                Try
                    NNs = DS2.Stages.GetUpperBound(0)
                Catch ex As Exception
                    ' A target with no stages yet gets NNs=-1, so nothing is saved and the new
                    ' stages keep default soil code values.
                    NNs = -1
                End Try

                I3 = Math.Max(NNs, Ns)
                ReDim MyCodeIndexI(I3)
                ReDim MyCodeCaseI(I3)
                ReDim MyCodeI_UseI(I3)

                If NNs >= 0 Then
                    For I = 0 To NNs
                        MyCodeIndexI(I) = DS2.Stages(I).SoilCode_Index
                        MyCodeCaseI(I) = DS2.Stages(I).SoilCode_Case
                        MyCodeI_UseI(I) = DS2.Stages(I).SoilCode_Use
                    Next I
                End If
                ' Preserve keeps the surviving target stages' other data while the count changes
                ' to match the source.
                ReDim Preserve DS2.Stages(Ns)

                If NNs >= 0 Then
                    I1 = Math.Min(NNs, Ns)
                    For I = 0 To I1
                        DS2.Stages(I).SoilCode_Index = MyCodeIndexI(I)
                        DS2.Stages(I).SoilCode_Case = MyCodeCaseI(I)
                        DS2.Stages(I).SoilCode_Use = MyCodeI_UseI(I)
                    Next I
                    If Ns > NNs Then
                        I2 = NNs + 1
                        ' This loop runs only when the source has more stages than the target. I3
                        ' equals Ns here, so each added stage inherits the target's last old
                        ' stage.
                        For I = I2 To I3
                            DS2.Stages(I).SoilCode_Index = MyCodeIndexI(NNs)
                            DS2.Stages(I).SoilCode_Case = MyCodeCaseI(NNs)
                            DS2.Stages(I).SoilCode_Use = MyCodeI_UseI(NNs)
                        Next I
                    End If
                End If

            Else
                ' When soil code options are copied, the target's stages are discarded and a fresh
                ' array is sized to the source.
                ReDim DS2.Stages(Ns)
            End If

            For I = 0 To Ns
                Try
                    ' A failure copying one stage's name is ignored, and that stage still gets its
                    ' surfaces and methods.
                    DS2.Stages(I).Name = DS1.Stages(I).Name
                Catch ex As Exception
                End Try
                CopyStage_Surfaces(DS1.Stages(I), DS2.Stages(I), False)
                ' The soil code flag is passed on, so the stage copy follows the same choice as
                ' the block above.
                CopyStage_Methods(DS1.Stages(I), DS2.Stages(I), CopySoilCodeOptionsB, True, True)
                DS2.Stages(I).IncludeInReport = DS1.Stages(I).IncludeInReport
            Next

            ' Right-side stages are built only when the right wall is used and the source has more
            ' than one wall, and they take the same count as the left stages. Otherwise they are
            ' cleared.
            If (DS1.UseRightWall = True) And (DS1.MyWall.GetUpperBound(0) > 0) Then
                ReDim DS2.StagesR(Ns)
                For I = 0 To Ns
                    Try
                        DS2.StagesR(I).Name = DS1.StagesR(I).Name
                    Catch ex As Exception
                    End Try
                    CopyStage_Surfaces(DS1.StagesR(I), DS2.StagesR(I), False)
                    CopyStage_Methods(DS1.StagesR(I), DS2.StagesR(I), CopySoilCodeOptionsB, True, False)
                Next
            Else
                Try
                    DS2.StagesR = Nothing
                Catch ex As Exception
                End Try
            End If

            ' With more than one stage, each stage's multiple-code arrays are sized to the user
            ' soil code list, and stages 1 onward copy stage 0's settings. For example, with 4
            ' user codes (NNs=3) and Ns=2, stage 0 keeps its first four entries, and stages 1 and
            ' 2 receive copies of them.
            Try
                If Ns > 0 Then
                    NNs = MOD_SoilCodes.UserSoilCodes.GetUpperBound(0)
                    I = 0
                    ReDim Preserve DS2.Stages(I).Mult_Codes(NNs)
                    ReDim Preserve DS2.Stages(I).Mult_CodesIsIncluded(NNs)
                    For I = 1 To Ns
                        ReDim Preserve DS2.Stages(I).Mult_Codes(NNs)
                        ReDim Preserve DS2.Stages(I).Mult_CodesIsIncluded(NNs)
                        DS2.Stages(I).UseMultipleCodes = DS2.Stages(0).UseMultipleCodes
                        For I1 = 0 To NNs
                            DS2.Stages(I).Mult_Codes(I1) = DS2.Stages(0).Mult_Codes(I1)
                            DS2.Stages(I).Mult_CodesIsIncluded(I1) = DS2.Stages(0).Mult_CodesIsIncluded(I1)
                        Next
                    Next
                    ' This test reads only DS1.UseRightWall. If StagesR was cleared above, the
                    ' access throws and the surrounding Try ends this block after the left stages
                    ' are done.
                    If DS1.UseRightWall = True Then
                        I = 0
                        ReDim Preserve DS2.StagesR(I).Mult_Codes(NNs)
                        ReDim Preserve DS2.StagesR(I).Mult_CodesIsIncluded(NNs)
                        For I = 1 To Ns
                            ReDim Preserve DS2.StagesR(I).Mult_Codes(NNs)
                            ReDim Preserve DS2.StagesR(I).Mult_CodesIsIncluded(NNs)
                            DS2.StagesR(I).UseMultipleCodes = DS2.StagesR(0).UseMultipleCodes
                            For I1 = 0 To NNs
                                DS2.StagesR(I).Mult_Codes(I1) = DS2.StagesR(0).Mult_Codes(I1)
                                DS2.StagesR(I).Mult_CodesIsIncluded(I1) = DS2.StagesR(0).Mult_CodesIsIncluded(I1)
                            Next
                        Next
                    End If
                End If
            Catch ex As Exception

            End Try

            ' Surfaces are not copied. One surface is computed from the target's first wall, its
            ' GlobalXY and MyInfo, and the global Borings. MyWall(0) exists because the wall array
            ' was sized to at least one element above.
            ReDim DS2.Surfaces(0)
            DetermineSurface(DS2.Surfaces(0), True, DS2.MyWall(0), DS2.GlobalXY, DS2.MyInfo, Borings)

            Try
                Ns = DS1.SurfaceSettings.GetUpperBound(0)
                ReDim DS2.SurfaceSettings(Ns)
                For I = 0 To Ns
                    DS2.SurfaceSettings(I) = DS1.SurfaceSettings(I)
                    ' A setting without a pen gets a default one: black for surfaces, light gray
                    ' for layer lines and blue for water.
                    If DS2.SurfaceSettings(I).MyPen Is Nothing Then
                        DS2.SurfaceSettings(I).MyPen = New System.Drawing.Pen(System.Drawing.Color.Black)
                    End If
                Next
            Catch ex As Exception
            End Try

            Try
                Ns = DS1.LayerLineSettings.GetUpperBound(0)
                ReDim DS2.LayerLineSettings(Ns)
                For I = 0 To Ns
                    DS2.LayerLineSettings(I) = DS1.LayerLineSettings(I)
                    If DS2.LayerLineSettings(I).MyPen Is Nothing Then DS2.LayerLineSettings(I).MyPen = New System.Drawing.Pen(System.Drawing.Color.LightGray)
                Next
            Catch ex As Exception
            End Try

            Try
                Ns = DS1.WaterSettings.GetUpperBound(0)
                ReDim DS2.WaterSettings(Ns)
                For I = 0 To Ns
                    DS2.WaterSettings(I) = DS1.WaterSettings(I)
                    If DS2.WaterSettings(I).MyPen Is Nothing Then DS2.WaterSettings(I).MyPen = New System.Drawing.Pen(System.Drawing.Color.Blue)
                Next
            Catch ex As Exception
            End Try

            Try
                Ns = DS1.Supports.GetUpperBound(0)
                ' This reads the first source support's IsActive bounds before resizing. If it is
                ' missing, the throw sets the target's supports to Nothing.
                NNs = DS1.Supports(0).IsActive.GetUpperBound(0)
                ReDim DS2.Supports(Ns)

                For I = 0 To Ns
                    CopySupport(DS1.Supports(I), DS2.Supports(I), False, True)
                Next
            Catch ex As Exception
                DS2.Supports = Nothing
            End Try

            Try
                ' A missing source array gives Ns=-1, which clears the target's soil nails below.
                Ns = DS1.SoilNails.GetUpperBound(0)
            Catch ex As Exception
                Ns = -1
            End Try

            Try
                If Ns >= 0 Then
                    ReDim DS2.SoilNails(Ns)
                    For I = 0 To Ns
                        ' Each target nail is created with zero arguments and then filled by the
                        ' source element's Copy method.
                        DS2.SoilNails(I) = New SoilNail(0, 0, 0, 0, 0, 0, 0)
                        DS1.SoilNails(I).Copy(DS1.SoilNails(I), DS2.SoilNails(I))
                    Next
                Else
                    DS2.SoilNails = Nothing
                End If
            Catch ex As Exception
            End Try

            Try
                Ns = DS1.SoilReinforcements.GetUpperBound(0)
            Catch ex As Exception
                Ns = -1
            End Try

            Try
                If Ns >= 0 Then
                    ReDim DS2.SoilReinforcements(Ns)
                    For I = 0 To Ns
                        DS2.SoilReinforcements(I) = New SoilReinforcement(0, 0, 0, 0, 0, 0, 0, 0)
                        DS1.SoilReinforcements(I).Copy(DS1.SoilReinforcements(I), DS2.SoilReinforcements(I))
                    Next
                Else
                    DS2.SoilReinforcements = Nothing
                End If
            Catch ex As Exception
            End Try

            Try
                ' This instance only provides access to Copy, which takes the whole source and
                ' target facing collections.
                Dim temp_SoilName As New SoilNailFacing(0)
                temp_SoilName.Copy(DS1.SoilNailFacings, DS2.SoilNailFacings)
            Catch ex As Exception
            End Try

            Try
                ' On any failure the target's surcharges are cleared, and a failure during that
                ' clearing is also ignored. Line loads, building use, footing use, soil changes,
                ' material changes and prescribed loads follow the same pattern.
                Ns = DS1.Surcharges.GetUpperBound(0)
                ReDim DS2.Surcharges(Ns)
                For I = 0 To Ns
                    CopySurcharge(DS1.Surcharges(I), DS2.Surcharges(I), False)
                Next
            Catch ex As Exception
                Try
                    DS2.Surcharges = Nothing
                Catch ex2 As Exception
                End Try
            End Try

            Try
                Ns = DS1.LineLoads.GetUpperBound(0)
                ReDim DS2.LineLoads(Ns)
                For I = 0 To Ns
                    CopyLineLoad(DS1.LineLoads(I), DS2.LineLoads(I), False)
                Next
            Catch ex As Exception
                Try
                    DS2.LineLoads = Nothing
                Catch ex2 As Exception
                End Try
            End Try

            Try
                ' A failure here leaves the target's DEEP_RED array as it was instead of clearing
                ' it.
                Ns = DS1.DEEP_RED.GetUpperBound(0)
                ReDim DS2.DEEP_RED(Ns)
                For I = 0 To Ns
                    DS2.DEEP_RED(I) = DS1.DEEP_RED(I)
                Next
            Catch ex As Exception
            End Try

            Try
                ' This is a two-dimensional array, so both bounds are read and every cell is
                ' copied.
                NNs = DS1.BuildingUsed.GetUpperBound(0)
                Ns = DS1.BuildingUsed.GetUpperBound(1)
                ReDim DS2.BuildingUsed(NNs, Ns)
                For I = 0 To NNs
                    For I1 = 0 To Ns
                        DS2.BuildingUsed(I, I1) = DS1.BuildingUsed(I, I1)
                    Next
                Next
            Catch ex As Exception
                Try
                    DS2.BuildingUsed = Nothing
                Catch ex2 As Exception
                End Try
            End Try

            Try
                NNs = DS1.FootingUsed.GetUpperBound(0)
                Ns = DS1.FootingUsed.GetUpperBound(1)
                ReDim DS2.FootingUsed(NNs, Ns)
                For I = 0 To NNs
                    For I1 = 0 To Ns
                        DS2.FootingUsed(I, I1) = DS1.FootingUsed(I, I1)
                    Next
                Next
            Catch ex As Exception
                Try
                    DS2.FootingUsed = Nothing
                Catch ex2 As Exception
                End Try
            End Try

            Try
                If DS1.MomentLoads Is Nothing Then
                    DS2.MomentLoads = Nothing
                Else
                    NNs = DS1.MomentLoads.GetUpperBound(0)
                    ReDim DS2.MomentLoads(NNs)
                    ' The whole array is copied through the first element's Copy method. An empty
                    ' source array (upper bound -1) makes MomentLoads(0) throw, and the target is
                    ' left as an empty array.
                    DS1.MomentLoads(0).Copy(DS1.MomentLoads, DS2.MomentLoads)
                End If

            Catch ex As Exception
            End Try


            Try
                Ns = DS1.SlopeSR.GetUpperBound(0)
                ' Preserve keeps the target's existing slope searches within range, and
                ' CopySlopeSearch then receives them as its targets.
                ReDim Preserve DS2.SlopeSR(Ns)
                For I = 0 To Ns
                    CopySlopeSearch(DS1.SlopeSR(I), DS2.SlopeSR(I), OptionCopySlopeCodeCase)
                Next
            Catch ex As Exception
            End Try

            Try
                Ns = DS1.Soil_Changes.GetUpperBound(0)
                ReDim DS2.Soil_Changes(Ns)
                For I = 0 To Ns
                    DS2.Soil_Changes(I) = DS1.Soil_Changes(I)
                Next
            Catch ex As Exception
                Try
                    DS2.Soil_Changes = Nothing
                Catch ex2 As Exception
                End Try
            End Try

            Try
                Ns = DS1.MAT_Changes.GetUpperBound(0)
                ReDim DS2.MAT_Changes(Ns)
                For I = 0 To Ns
                    DS2.MAT_Changes(I) = DS1.MAT_Changes(I)
                Next
            Catch ex As Exception
                Try
                    DS2.MAT_Changes = Nothing
                Catch ex2 As Exception
                End Try
            End Try

            Try
                Ns = DS1.PrescribedLoads.GetUpperBound(0)
                ReDim DS2.PrescribedLoads(Ns)
                For I = 0 To Ns
                    MOD_PrescribedConditions.Copy_Prescribed(DS1.PrescribedLoads(I), DS2.PrescribedLoads(I))
                Next
            Catch ex As Exception
                Try
                    DS2.PrescribedLoads = Nothing
                Catch ex2 As Exception
                End Try
            End Try

            ' DS1's stage count is refreshed from its own array, and DS2 gets the same value,
            ' which matches the size DS2.Stages was given above.
            DS1.Nstages = DS1.Stages.GetUpperBound(0)
            DS2.Nstages = DS1.Nstages

        Catch ex As Exception
            ' The full exception text is shown and not rethrown, so the caller cannot tell that
            ' DS2 may be only partly copied.
            MsgBox(ex.ToString, vbOKOnly, "DEEP: ERROR COPYING DESIGN SECTION")
        End Try
    End Sub
End Module
