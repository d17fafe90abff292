' Fills the soil spring properties of every wall node on both sides of the wall for every stage,
' then sets each stage's activation and submersion flags. For each side,
' DS.LayerLines(0).GenerateEquivalentBoringAtX is called first: at the wall X for the left springs
' (SpLI, SpLJ) and at the first point of stage 0's right surface for the right springs (SpRI,
' SpRJ). The layer count of MyB read after that call picks either a one-layer path or a path that
' assigns layers by elevation. For each node and stage, friction and cohesion are reduced by
' partial factors from the module-level SoilCodes table or from UserSoilCode1, and clays may
' switch to undrained strength. Last, each stage's surfaces and water levels set IsActive and
' IsSubmerged, then DS.WallElements(0).DeactivateWallSpringsAboveCurrentWallTop is called for that
' stage.
Partial Module ModMain
    ''' <summary>
    ''' Preconditions from the indexing below: MyST needs at least one stage with a SurfaceR point,
    ''' MyB's Layers, EL, OCR and Ko are read from index 1 to Nlayers, and the spring and Poisson
    ''' arrays of MyW run from 0 to Nd. Each spring's Fr, c, IsActive and IsSubmerged arrays, and
    ''' MyGWT's per-stage arrays, must reach the last stage index.
    ''' </summary>
    Public Sub SetUp_SoilSpringStrengthsCustomLayerLines(ByVal MyB As ModBorings.Boring, ByRef MyW As ModMain.Wall, ByVal MyST() As ModMain.Stage, _
                                    ByVal MyGWT As MODwater.GroundWater, ByRef MySoils() As MODsoils.Soil, ByRef UserSoilCode1 As MOD_SoilCodes.General_SoilCode, ByRef DS As MOD_DesignSections.DesignSection, _
                                    ByRef CheckActivationsB As Boolean, ByRef Windex As Integer)

        ' ix is the 1-based layer index into MyB's per-layer arrays; it is reset to 1 before every
        ' pass that searches layers by elevation.
        Dim ix As Integer = 1
        Dim jx As Integer
        Dim c1 As Integer, c2 As Integer = MyB.Nlayers
        Dim k As Integer
        Dim su As Integer
        Dim UPR As Double
        ' FS, Sus and UPR are the partial factors on cohesion, undrained strength and friction,
        ' and FR is the friction angle in radians; all are reset per stage so an unfactored soil
        ' is divided by one.
        Dim FS, Sus, FR As Double
        Dim kOCR As Integer
        Dim UPoint As Double
        Dim m As Double
        Dim ConvC As Double, ConvLDSqr As Double
        Dim SLope As Double
        ' jSTx is the last stage index; every per-stage spring array below is filled from 0 to
        ' jSTx.
        Dim jSTx As Integer = MyST.GetUpperBound(0)

        FS = 1.0
        Sus = 1.0
        UPR = 1.0

        ConvC = 1000.0
        ' ConvC holds the reciprocal of the project factor, so each later division by ConvC
        ' multiplies by DS.ProjectInfo.ConvC; e.g. a project factor of 0.001 gives ConvC = 1000,
        ' and a c of 500 becomes 0.5.
        ConvC = 1.0 / DS.ProjectInfo.ConvC
        ConvLDSqr = 144.0
        ' ConvLDSqr is the square of the project length factor and scales kReese; e.g. with ConvLD
        ' = 2 and ConvC = 2, a kReese of 30 gives k = 30 / 2 * 4 = 60.
        ConvLDSqr = System.Math.Pow(DS.ProjectInfo.ConvLD, 2)


        ' Generated at the wall X; the layers of MyB as they stand after this call feed only the
        ' left-side springs.
        DS.LayerLines(0).GenerateEquivalentBoringAtX(0, MyW.X, DS, MyB, MySoils)

        ' The count is read again after the call, so the branch below matches the boring at the
        ' wall X rather than the one passed in.
        c2 = MyB.Nlayers

        ' A count below 1 matches no case, so the left springs keep whatever values they already
        ' held.
        Select Case c2
            Case 1 'Assume one layer from surface to bottom of wall
                Try


                    For k = 0 To MyW.Nd
                        MyW.SpLI(k).SoilIndex = MyB.Layers(ix)
                        MyW.SpLJ(k).SoilIndex = MyB.Layers(ix)
                        MyW.SpLI(k).LayerIndex = 1
                        MyW.SpLJ(k).LayerIndex = 1
                        ' Non-clay nodes get InitialUndrained = 0; clays copy the soil's
                        ' IsUndrained flag.
                        If MySoils(MyB.Layers(ix)).IsClay = False Then
                            MyW.SpLI(k).InitialUndrained = 0
                            MyW.SpLJ(k).InitialUndrained = 0
                        Else
                            MyW.SpLI(k).InitialUndrained = MySoils(MyB.Layers(ix)).IsUndrained
                            MyW.SpLJ(k).InitialUndrained = MySoils(MyB.Layers(ix)).IsUndrained
                        End If

                        ' Strength is stored per stage, because each stage can carry its own soil
                        ' code, factor case and undrained mode.
                        For si = 0 To jSTx
                            FS = 1.0
                            Sus = 1.0
                            UPR = 1.0
                            ' Start value: cohesion scaled by the project factor. It stays
                            ' unchanged unless FS divides it below or the clay rules replace it
                            ' with Su.
                            SLope = MySoils(MyB.Layers(ix)).c / ConvC

                            ' Precedence: a stage that uses one soil code takes factors from
                            ' SoilCodes at its index and case; a stage with multiple codes takes
                            ' row 0 of UserSoilCode1; in both cases the soil must have
                            ' UseInVariation. Friction is reduced as atan(tan(phi) / F_Fr); e.g.
                            ' phi = 30 degrees with F_Fr = 1.25 gives atan(0.5774 / 1.25) = 0.4326
                            ' rad, about 24.8 degrees.
                            If MyST(si).SoilCode_Use = True And MySoils(MyB.Layers(ix)).UseInVariation = True And MyST(si).UseMultipleCodes = False Then
                                Sus = SoilCodes(MyST(si).SoilCode_Index).S(MyST(si).SoilCode_Case).F_Su
                                FS = SoilCodes(MyST(si).SoilCode_Index).S(MyST(si).SoilCode_Case).F_C
                                UPR = SoilCodes(MyST(si).SoilCode_Index).S(MyST(si).SoilCode_Case).F_Fr
                                FR = System.Math.Atan(System.Math.Tan(Soils(MyB.Layers(ix)).FR * Math.PI / 180.0) / UPR)
                            Else
                                If MySoils(MyB.Layers(ix)).UseInVariation = True And MyST(si).UseMultipleCodes = True Then
                                    Sus = UserSoilCode1.S(0).F_Su
                                    FS = UserSoilCode1.S(0).F_C
                                    UPR = UserSoilCode1.S(0).F_Fr
                                    FR = System.Math.Atan(System.Math.Tan(Soils(MyB.Layers(ix)).FR * Math.PI / 180.0) / UPR)
                                Else
                                    ' No factor applies here: FS stays 1, so the later division by
                                    ' FS leaves c / ConvC unchanged, and phi only goes from
                                    ' degrees to radians (30 degrees becomes 0.5236).
                                    FR = MySoils(MyB.Layers(ix)).FR * Math.PI / 180.0
                                    SLope = MySoils(MyB.Layers(ix)).c / ConvC
                                End If

                            End If
                            If MySoils(MyB.Layers(ix)).IsClay = True Then
                                MyW.SpLI(k).IsClay = True
                                MyW.SpLJ(k).IsClay = True
                                ' Case 1 switches every clay to phi = 0 with strength Su / (ConvC
                                ' * Sus). Case 2 does so only for layers flagged IsUndrained;
                                ' other layers keep FR and divide c by FS, as case 0 does.
                                Select Case MyST(si).UndrainedAnalysis
                                    ' Any UndrainedAnalysis value other than 0, 1 or 2 matches no
                                    ' case, so such a clay keeps FR and the undivided c / ConvC
                                    ' set above.
                                    Case 0  'Suggested f values
                                        SLope = SLope / FS
                                    Case 1  'Undrained conditions

                                        FR = 0.0
                                        ' Example: Su = 1000, ConvC = 1000 and Sus = 1.4 give 1000
                                        ' / 1400 = 0.714; with FR = 0, the spring strength is
                                        ' purely cohesive.
                                        SLope = MySoils(MyB.Layers(ix)).Su / (ConvC * Sus)

                                    Case 2  'Long term/Initial Undrained conditions
                                        If MySoils(MyB.Layers(ix)).IsUndrained = True Then
                                            SLope = MySoils(MyB.Layers(ix)).Su / (ConvC * Sus)
                                            FR = 0.0
                                        Else
                                            SLope = SLope / FS
                                        End If
                                End Select
                            Else
                                ' Non-clays always divide c by FS, whatever the stage's
                                ' UndrainedAnalysis is set to.
                                SLope = SLope / FS
                                MyW.SpLI(k).IsClay = False
                                MyW.SpLJ(k).IsClay = False
                            End If

                            ' nSOIL does not depend on the stage, so each pass of the stage loop
                            ' writes the same value.
                            MyW.SpLI(k).nSOIL = MyB.Layers(ix)
                            MyW.SpLI(k).Fr(si) = FR
                            MyW.SpLI(k).c(si) = SLope

                            MyW.SpLJ(k).Fr(si) = FR
                            MyW.SpLJ(k).c(si) = SLope
                        Next
                        ' Properties after the stage loop are per node rather than per stage: unit
                        ' weights are multiplied by the project factor, and e50 is the soil's
                        ' value divided by 100 (e.g. 0.5 becomes 0.005).
                        MyW.SpLI(k).gT = MySoils(MyB.Layers(ix)).gt / ConvC
                        MyW.SpLI(k).gD = MySoils(MyB.Layers(ix)).gd / ConvC
                        MyW.SpLI(k).e50 = MySoils(MyB.Layers(ix)).e50 / 100.0 '1/4/2010
                        MyW.SpLI(k).k = MySoils(MyB.Layers(ix)).kReese / ConvC * ConvLDSqr
                        ' Only element 0 of the OCR array is filled here, taken from the boring
                        ' layer rather than from the soil record.
                        MyW.SpLI(k).OCR(0) = MyB.OCR(ix)
                        MyW.SpLI(k).Ko = MyB.Ko(ix)

                        MyW.SpLJ(k).nSOIL = MyB.Layers(ix)
                        MyW.SpLJ(k).gT = MyW.SpLI(k).gT
                        MyW.SpLJ(k).gD = MyW.SpLI(k).gD
                        MyW.SpLJ(k).e50 = MyW.SpLI(k).e50 '1/4/2010
                        MyW.SpLJ(k).k = MyW.SpLI(k).k
                        MyW.SpLJ(k).OCR(0) = MyB.OCR(ix)
                        MyW.SpLJ(k).Ko = MyW.SpLI(k).Ko

                        ' The Poisson arrays are not split by side; the right-side passes that run
                        ' later write the same arrays again.
                        MyW.nPoissonI(k) = MySoils(MyB.Layers(ix)).v
                        MyW.nPoissonJ(k) = MySoils(MyB.Layers(ix)).v
                        MyW.SpLI(k).fDM7 = MySoils(MyB.Layers(ix)).f
                        MyW.SpLJ(k).fDM7 = MySoils(MyB.Layers(ix)).f

                        MyW.SpLI(k).Kx = MySoils(MyB.Layers(ix)).Kx
                        MyW.SpLJ(k).Kx = MySoils(MyB.Layers(ix)).Kx

                    Next

                Catch ex As Exception
                    ' Any exception stops the left-side loop at the failing node; the message is
                    ' shown, and the sub goes on to the right side with the remaining nodes
                    ' unchanged.
                    MsgBox(ex.ToString, , "ERROR: Passing Soil Spring Properties")
                End Try

                '############################################
                '############################################
                '############################################
            Case Is > 1     'Assume multiple layers from surface to bottom of wall

                ' Multi-layer path: a J-end pass and then an I-end pass each walk the nodes from
                ' the top down. Both rely on MyB.EL falling with the layer index, where EL(ix + 1)
                ' is the boundary below layer ix. Nodes above EL(1) stay in layer 1, and the last
                ' layer covers every node below its top.
                ix = 1
                For k = 0 To MyW.Nd
                    If ix + 1 <= c2 Then
                        ' ix moves down past every boundary a node has crossed, so nodes must run
                        ' from top to bottom (EL falling as k rises). A node lying
                        ' exactly on a boundary goes to the lower layer in this J-end pass.
                        If MyW.EL(k) < MyB.EL(ix) And MyW.EL(k) > MyB.EL(ix + 1) Then
                            ix = ix
                        End If
                        Do While ix + 1 <= c2 AndAlso MyW.EL(k) <= MyB.EL(ix + 1)
                            ix = ix + 1
                        Loop
                    End If
                    ' The search only advances while ix + 1 <= c2, so ix stays within 1..c2; the
                    ' Min holds that bound for the indexing below.
                    ix = System.Math.Min(ix, c2)
                    ' In this pass only clay nodes write InitialUndrained; non-clay J nodes keep
                    ' the value they already had.
                    If MySoils(MyB.Layers(ix)).IsClay = True Then
                        MyW.SpLJ(k).InitialUndrained = MySoils(MyB.Layers(ix)).IsUndrained
                    End If

                    MyW.SpLJ(k).SoilIndex = MyB.Layers(ix)
                    MyW.SpLJ(k).LayerIndex = ix
                    ' The factor and undrained rules match the one-layer path, but they are
                    ' applied to the layer found for this node.
                    For si = 0 To jSTx
                        FS = 1.0
                        Sus = 1.0
                        UPR = 1.0
                        SLope = MySoils(MyB.Layers(ix)).c / ConvC

                        If MyST(si).SoilCode_Use = True And MySoils(MyB.Layers(ix)).UseInVariation = True And MyST(si).UseMultipleCodes = False Then
                            Sus = SoilCodes(MyST(si).SoilCode_Index).S(MyST(si).SoilCode_Case).F_Su
                            FS = SoilCodes(MyST(si).SoilCode_Index).S(MyST(si).SoilCode_Case).F_C
                            UPR = SoilCodes(MyST(si).SoilCode_Index).S(MyST(si).SoilCode_Case).F_Fr
                            FR = System.Math.Atan(System.Math.Tan(Soils(MyB.Layers(ix)).FR * Math.PI / 180.0) / UPR)
                        Else
                            If MySoils(MyB.Layers(ix)).UseInVariation = True And MyST(si).UseMultipleCodes = True Then
                                Sus = UserSoilCode1.S(0).F_Su
                                FS = UserSoilCode1.S(0).F_C
                                UPR = UserSoilCode1.S(0).F_Fr
                                FR = System.Math.Atan(System.Math.Tan(Soils(MyB.Layers(ix)).FR * Math.PI / 180.0) / UPR)
                            Else
                                FR = MySoils(MyB.Layers(ix)).FR * Math.PI / 180.0
                                SLope = MySoils(MyB.Layers(ix)).c / ConvC
                            End If

                        End If

                        If MySoils(MyB.Layers(ix)).IsClay = True Then
                            MyW.SpLJ(k).IsClay = True
                            Select Case MyST(si).UndrainedAnalysis
                                Case 0  'Suggested f values
                                    SLope = SLope / FS
                                Case 1  'Undrained conditions
                                    FR = 0.0
                                    ' Undrained clays take strength Su divided by the product of
                                    ' the undrained factor and ConvC, with FR forced to 0.
                                    SLope = MySoils(MyB.Layers(ix)).Su / (Sus * ConvC)

                                Case 2  'Long term/Initial Undrained conditions
                                    If MySoils(MyB.Layers(ix)).IsUndrained = True Then
                                        SLope = MySoils(MyB.Layers(ix)).Su / (Sus * ConvC)
                                        FR = 0.0
                                    Else
                                        SLope = SLope / FS
                                    End If
                            End Select
                        Else
                            SLope = SLope / FS
                            MyW.SpLJ(k).IsClay = False
                        End If

                        MyW.SpLJ(k).Fr(si) = FR
                        MyW.SpLJ(k).c(si) = SLope

                    Next
                    MyW.SpLJ(k).nSOIL = MyB.Layers(ix)
                    ' Same per-node conversions as in the one-layer path, read from the layer
                    ' found for the J end.
                    MyW.SpLJ(k).gT = MySoils(MyB.Layers(ix)).gt / ConvC
                    MyW.SpLJ(k).gD = MySoils(MyB.Layers(ix)).gd / ConvC
                    MyW.SpLJ(k).e50 = MySoils(MyB.Layers(ix)).e50 / 100.0 '1/4/2010
                    MyW.SpLJ(k).k = MySoils(MyB.Layers(ix)).kReese / ConvC * ConvLDSqr
                    MyW.SpLJ(k).OCR(0) = MyB.OCR(ix)
                    MyW.SpLJ(k).Ko = MyB.Ko(ix)

                    MyW.SpLJ(k).fDM7 = MySoils(MyB.Layers(ix)).f
                    MyW.SpLJ(k).Kx = MySoils(MyB.Layers(ix)).Kx
                    ' Only nPoissonJ is written on the left multi-layer path; the right side later
                    ' writes both Poisson arrays.
                    MyW.nPoissonJ(k) = MySoils(MyB.Layers(ix)).v

                Next

                '############################################
                ix = 1

                For k = 0 To MyW.Nd
                    If ix + 1 <= c2 Then
                        If MyW.EL(k) < MyB.EL(ix) And MyW.EL(k) >= MyB.EL(ix + 1) Then
                            ix = ix
                        End If
                        ' The strict comparison is what keeps a node lying on a boundary in the
                        ' upper layer.
                        Do While ix + 1 <= c2 AndAlso MyW.EL(k) < MyB.EL(ix + 1)
                            ix = ix + 1
                        Loop
                    End If
                    ix = System.Math.Min(ix, c2)
                    MyW.SpLI(k).SoilIndex = MyB.Layers(ix)
                    MyW.SpLI(k).LayerIndex = ix

                    ' This pass sets InitialUndrained for every node, writing 0 for non-clays.
                    If MySoils(MyB.Layers(ix)).IsClay = False Then
                        MyW.SpLI(k).InitialUndrained = 0
                    Else
                        MyW.SpLI(k).InitialUndrained = MySoils(MyB.Layers(ix)).IsUndrained
                    End If

                    For si = 0 To jSTx
                        FS = 1.0
                        Sus = 1.0
                        UPR = 1.0
                        ' Each stage starts again from the unfactored cohesion, so factors from an
                        ' earlier stage never carry over.
                        SLope = MySoils(MyB.Layers(ix)).c / ConvC

                        If MyST(si).SoilCode_Use = True And MySoils(MyB.Layers(ix)).UseInVariation = True And MyST(si).UseMultipleCodes = False Then
                            Sus = SoilCodes(MyST(si).SoilCode_Index).S(MyST(si).SoilCode_Case).F_Su
                            FS = SoilCodes(MyST(si).SoilCode_Index).S(MyST(si).SoilCode_Case).F_C
                            UPR = SoilCodes(MyST(si).SoilCode_Index).S(MyST(si).SoilCode_Case).F_Fr
                            FR = System.Math.Atan(System.Math.Tan(Soils(MyB.Layers(ix)).FR * Math.PI / 180.0) / UPR)
                        Else
                            If MySoils(MyB.Layers(ix)).UseInVariation = True And MyST(si).UseMultipleCodes = True Then
                                Sus = UserSoilCode1.S(0).F_Su
                                FS = UserSoilCode1.S(0).F_C
                                UPR = UserSoilCode1.S(0).F_Fr
                                FR = System.Math.Atan(System.Math.Tan(Soils(MyB.Layers(ix)).FR * Math.PI / 180.0) / UPR)
                            Else
                                FR = MySoils(MyB.Layers(ix)).FR * Math.PI / 180.0
                                SLope = MySoils(MyB.Layers(ix)).c / ConvC
                            End If

                        End If
                        If MySoils(MyB.Layers(ix)).IsClay = True Then
                            MyW.SpLI(k).IsClay = True
                            Select Case MyST(si).UndrainedAnalysis
                                Case 0  'Suggested f values
                                    SLope = SLope / FS
                                Case 1  'Undrained conditions
                                    FR = 0.0
                                    SLope = MySoils(MyB.Layers(ix)).Su / (ConvC * Sus)

                                Case 2  'Long term/Initial Undrained conditions
                                    If MySoils(MyB.Layers(ix)).IsUndrained = True Then
                                        SLope = MySoils(MyB.Layers(ix)).Su / (ConvC * Sus)
                                        FR = 0.0
                                    Else
                                        SLope = SLope / FS
                                    End If
                            End Select
                        Else
                            SLope = SLope / FS
                            MyW.SpLI(k).IsClay = False
                        End If

                        ' These per-stage values may differ from the J end at a boundary node,
                        ' because the two passes can pick different layers there.
                        MyW.SpLI(k).Fr(si) = FR
                        MyW.SpLI(k).c(si) = SLope

                    Next
                    ' No Poisson value is written in this pass.
                    MyW.SpLI(k).nSOIL = MyB.Layers(ix)
                    MyW.SpLI(k).gT = MySoils(MyB.Layers(ix)).gt / ConvC
                    MyW.SpLI(k).gD = MySoils(MyB.Layers(ix)).gd / ConvC
                    MyW.SpLI(k).e50 = MySoils(MyB.Layers(ix)).e50 / 100.0 '1/4/2010
                    MyW.SpLI(k).k = MySoils(MyB.Layers(ix)).kReese / ConvC * ConvLDSqr
                    MyW.SpLI(k).OCR(0) = MyB.OCR(ix)
                    MyW.SpLI(k).Ko = MyB.Ko(ix)

                    MyW.SpLI(k).fDM7 = MySoils(MyB.Layers(ix)).f
                    MyW.SpLI(k).Kx = MySoils(MyB.Layers(ix)).Kx

                Next
                '############################################
        End Select


        ' The right-side boring is generated once, at the first X of stage 0's right surface, and
        ' that one boring serves the right springs of every stage.
        DS.LayerLines(0).GenerateEquivalentBoringAtX(0, MyST(0).SurfaceR(0).X, DS, MyB, MySoils)

        ' Re-read so that the branch below follows the right-side boring, which may have a
        ' different layer count from the left.
        c2 = MyB.Nlayers

        ' As on the left, a layer count below 1 leaves the right springs untouched.
        Select Case c2
            Case 1 'Assume one layer from surface to bottom of wall

                ' ix is reset because the left multi-layer passes may have left it deeper.
                ix = 1
                Try

                    For k = 0 To MyW.Nd

                        MyW.SpRI(k).SoilIndex = MyB.Layers(ix)
                        MyW.SpRJ(k).SoilIndex = MyB.Layers(ix)
                        MyW.SpRI(k).LayerIndex = 1
                        MyW.SpRJ(k).LayerIndex = 1
                        If MySoils(MyB.Layers(ix)).IsClay = False Then
                            MyW.SpRI(k).InitialUndrained = 0
                            MyW.SpRJ(k).InitialUndrained = 0
                        Else
                            MyW.SpRI(k).InitialUndrained = MySoils(MyB.Layers(ix)).IsUndrained
                            MyW.SpRJ(k).InitialUndrained = MySoils(MyB.Layers(ix)).IsUndrained
                        End If
                        For si = 0 To jSTx
                            FS = 1.0
                            Sus = 1.0
                            UPR = 1.0
                            ' The factor selection and clay rules below are the same as on the
                            ' left side.
                            SLope = MySoils(MyB.Layers(ix)).c / ConvC
                            If MyST(si).SoilCode_Use = True And MySoils(MyB.Layers(ix)).UseInVariation = True And MyST(si).UseMultipleCodes = False Then
                                Sus = SoilCodes(MyST(si).SoilCode_Index).S(MyST(si).SoilCode_Case).F_Su
                                FS = SoilCodes(MyST(si).SoilCode_Index).S(MyST(si).SoilCode_Case).F_C
                                UPR = SoilCodes(MyST(si).SoilCode_Index).S(MyST(si).SoilCode_Case).F_Fr
                                FR = System.Math.Atan(System.Math.Tan(Soils(MyB.Layers(ix)).FR * Math.PI / 180.0) / UPR)
                            Else
                                If MySoils(MyB.Layers(ix)).UseInVariation = True And MyST(si).UseMultipleCodes = True Then
                                    Sus = UserSoilCode1.S(0).F_Su
                                    FS = UserSoilCode1.S(0).F_C
                                    UPR = UserSoilCode1.S(0).F_Fr
                                    FR = System.Math.Atan(System.Math.Tan(Soils(MyB.Layers(ix)).FR * Math.PI / 180.0) / UPR)
                                Else
                                    FR = MySoils(MyB.Layers(ix)).FR * Math.PI / 180.0
                                    SLope = MySoils(MyB.Layers(ix)).c / ConvC
                                End If

                            End If

                            ' Both right-side ends take the clay flag of the single layer.
                            If MySoils(MyB.Layers(ix)).IsClay = True Then
                                MyW.SpRI(k).IsClay = True
                                MyW.SpRJ(k).IsClay = True
                                Select Case MyST(si).UndrainedAnalysis
                                    Case 0  'Suggested f values
                                        SLope = SLope / FS
                                    Case 1  'Undrained conditions
                                        FR = 0.0
                                        SLope = MySoils(MyB.Layers(ix)).Su / (ConvC * Sus)

                                    Case 2  'Long term/Initial Undrained conditions
                                        If MySoils(MyB.Layers(ix)).IsUndrained = True Then
                                            SLope = MySoils(MyB.Layers(ix)).Su / (ConvC * Sus)
                                            FR = 0.0
                                        Else
                                            SLope = SLope / FS
                                        End If
                                End Select
                            Else
                                SLope = SLope / FS
                                MyW.SpRI(k).IsClay = False
                                MyW.SpRJ(k).IsClay = False
                            End If

                            MyW.SpRI(k).nSOIL = MyB.Layers(ix)

                            MyW.SpRJ(k).Fr(si) = FR
                            MyW.SpRJ(k).c(si) = SLope

                            MyW.SpRI(k).Fr(si) = FR
                            MyW.SpRI(k).c(si) = SLope
                        Next
                        MyW.SpRI(k).gT = MySoils(MyB.Layers(ix)).gt / ConvC
                        MyW.SpRI(k).gD = MySoils(MyB.Layers(ix)).gd / ConvC
                        MyW.SpRI(k).e50 = MySoils(MyB.Layers(ix)).e50 / 100.0 '1/4/2010
                        MyW.SpRI(k).k = MySoils(MyB.Layers(ix)).kReese / ConvC * ConvLDSqr
                        MyW.SpRI(k).OCR(0) = MyB.OCR(ix)
                        MyW.SpRI(k).Ko = MyB.Ko(ix)


                        MyW.SpRJ(k).nSOIL = MyB.Layers(ix)
                        MyW.SpRJ(k).gT = MyW.SpRI(k).gT
                        MyW.SpRJ(k).gD = MyW.SpRI(k).gD
                        MyW.SpRJ(k).e50 = MyW.SpRI(k).e50 '1/4/2010
                        MyW.SpRJ(k).k = MyW.SpRI(k).k
                        MyW.SpRJ(k).OCR(0) = MyB.OCR(ix)
                        MyW.SpRJ(k).Ko = MyW.SpRI(k).Ko

                        MyW.SpRI(k).Kx = MySoils(MyB.Layers(ix)).Kx
                        MyW.SpRJ(k).Kx = MySoils(MyB.Layers(ix)).Kx


                        MyW.SpRI(k).nSOIL = MyB.Layers(ix)
                        ' These writes replace the Poisson values set by the left side, so in the
                        ' one-layer case both arrays end with right-side values.
                        MyW.nPoissonI(k) = MySoils(MyB.Layers(ix)).v
                        MyW.nPoissonJ(k) = MySoils(MyB.Layers(ix)).v
                        MyW.SpRI(k).fDM7 = MySoils(MyB.Layers(ix)).f
                        MyW.SpRJ(k).fDM7 = MySoils(MyB.Layers(ix)).f
                    Next

                Catch ex As Exception
                    ' A failure here stops the right-side fill at the failing node, shows the
                    ' message, and the sub goes on to the activation loop.
                    MsgBox(ex.ToString, , "ERROR: Passing Soil Spring Properties")
                End Try
                '############################################
            Case Is > 1     'Assume multiple layers from surface to bottom of wall

                ' Right-side J pass: a node exactly on a boundary of the right boring goes to the
                ' lower layer.
                ix = 1
                For k = 0 To MyW.Nd
                    If ix + 1 <= c2 Then
                        If MyW.EL(k) < MyB.EL(ix) And MyW.EL(k) > MyB.EL(ix + 1) Then
                            ix = ix
                        End If
                        Do While ix + 1 <= c2 AndAlso MyW.EL(k) <= MyB.EL(ix + 1)
                            ix = ix + 1
                        Loop
                    End If
                    ix = System.Math.Min(ix, c2)
                    ' As on the left J pass, only clay nodes write InitialUndrained.
                    If MySoils(MyB.Layers(ix)).IsClay = True Then
                        MyW.SpRJ(k).InitialUndrained = MySoils(MyB.Layers(ix)).IsUndrained
                    End If

                    MyW.SpRJ(k).SoilIndex = MyB.Layers(ix)
                    MyW.SpRJ(k).LayerIndex = ix
                    For si = 0 To jSTx
                        FS = 1.0
                        Sus = 1.0
                        UPR = 1.0
                        SLope = MySoils(MyB.Layers(ix)).c / ConvC
                        ' The factor source is picked per stage by the same precedence as on the
                        ' left side.
                        If MyST(si).SoilCode_Use = True And MySoils(MyB.Layers(ix)).UseInVariation = True And MyST(si).UseMultipleCodes = False Then
                            Sus = SoilCodes(MyST(si).SoilCode_Index).S(MyST(si).SoilCode_Case).F_Su
                            FS = SoilCodes(MyST(si).SoilCode_Index).S(MyST(si).SoilCode_Case).F_C
                            UPR = SoilCodes(MyST(si).SoilCode_Index).S(MyST(si).SoilCode_Case).F_Fr
                            FR = System.Math.Atan(System.Math.Tan(Soils(MyB.Layers(ix)).FR * Math.PI / 180.0) / UPR)
                        Else
                            If MySoils(MyB.Layers(ix)).UseInVariation = True And MyST(si).UseMultipleCodes = True Then
                                Sus = UserSoilCode1.S(0).F_Su
                                FS = UserSoilCode1.S(0).F_C
                                UPR = UserSoilCode1.S(0).F_Fr
                                FR = System.Math.Atan(System.Math.Tan(Soils(MyB.Layers(ix)).FR * Math.PI / 180.0) / UPR)
                            Else
                                FR = MySoils(MyB.Layers(ix)).FR * Math.PI / 180.0
                                SLope = MySoils(MyB.Layers(ix)).c / ConvC
                            End If

                        End If

                        ' Clay handling matches the left side and writes only the J end.
                        If MySoils(MyB.Layers(ix)).IsClay = True Then
                            MyW.SpRJ(k).IsClay = True
                            Select Case MyST(si).UndrainedAnalysis
                                Case 0  'Suggested f values
                                    SLope = SLope / FS
                                Case 1  'Undrained conditions
                                    FR = 0.0
                                    SLope = MySoils(MyB.Layers(ix)).Su / (Sus * ConvC)

                                Case 2  'Long term/Initial Undrained conditions
                                    If MySoils(MyB.Layers(ix)).IsUndrained = True Then
                                        SLope = MySoils(MyB.Layers(ix)).Su / (Sus * ConvC)
                                        FR = 0.0
                                    Else
                                        SLope = SLope / FS
                                    End If
                            End Select
                        Else
                            SLope = SLope / FS
                            MyW.SpRJ(k).IsClay = False
                        End If

                        MyW.SpRJ(k).Fr(si) = FR
                        MyW.SpRJ(k).c(si) = SLope

                    Next
                    MyW.SpRJ(k).nSOIL = MyB.Layers(ix)
                    ' Per-node right-side properties, read from the layer found for the J end.
                    MyW.SpRJ(k).gT = MySoils(MyB.Layers(ix)).gt / ConvC
                    MyW.SpRJ(k).gD = MySoils(MyB.Layers(ix)).gd / ConvC
                    MyW.SpRJ(k).e50 = MySoils(MyB.Layers(ix)).e50 / 100.0 '1/4/2010
                    MyW.SpRJ(k).k = MySoils(MyB.Layers(ix)).kReese / ConvC * ConvLDSqr
                    MyW.SpRJ(k).OCR(0) = MyB.OCR(ix)
                    MyW.SpRJ(k).Ko = MyB.Ko(ix)

                    MyW.SpRJ(k).fDM7 = MySoils(MyB.Layers(ix)).f
                    MyW.SpRJ(k).Kx = MySoils(MyB.Layers(ix)).Kx
                    ' This write replaces the left side's nPoissonJ.
                    MyW.nPoissonJ(k) = MySoils(MyB.Layers(ix)).v

                Next
                ' Reset before the I-end search, because the J pass has moved ix down.
                ix = 1

                For k = 0 To MyW.Nd
                    If ix + 1 <= c2 Then
                        If MyW.EL(k) < MyB.EL(ix) And MyW.EL(k) >= MyB.EL(ix + 1) Then
                            ix = ix
                        End If
                        Do While ix + 1 <= c2 AndAlso MyW.EL(k) < MyB.EL(ix + 1)
                            ix = ix + 1
                        Loop
                    End If
                    ix = System.Math.Min(ix, c2)
                    MyW.SpRI(k).SoilIndex = MyB.Layers(ix)
                    MyW.SpRI(k).LayerIndex = ix

                    ' Every node gets InitialUndrained here, with 0 for non-clays.
                    If MySoils(MyB.Layers(ix)).IsClay = False Then
                        MyW.SpRI(k).InitialUndrained = 0
                    Else
                        MyW.SpRI(k).InitialUndrained = MySoils(MyB.Layers(ix)).IsUndrained
                    End If

                    For si = 0 To jSTx
                        FS = 1.0
                        Sus = 1.0
                        UPR = 1.0
                        ' Per-stage restart from the unfactored cohesion, as in every other pass.
                        SLope = MySoils(MyB.Layers(ix)).c / ConvC

                        If MyST(si).SoilCode_Use = True And MySoils(MyB.Layers(ix)).UseInVariation = True And MyST(si).UseMultipleCodes = False Then
                            Sus = SoilCodes(MyST(si).SoilCode_Index).S(MyST(si).SoilCode_Case).F_Su
                            FS = SoilCodes(MyST(si).SoilCode_Index).S(MyST(si).SoilCode_Case).F_C
                            UPR = SoilCodes(MyST(si).SoilCode_Index).S(MyST(si).SoilCode_Case).F_Fr
                            FR = System.Math.Atan(System.Math.Tan(Soils(MyB.Layers(ix)).FR * Math.PI / 180.0) / UPR)
                        Else
                            If MySoils(MyB.Layers(ix)).UseInVariation = True And MyST(si).UseMultipleCodes = True Then
                                Sus = UserSoilCode1.S(0).F_Su
                                FS = UserSoilCode1.S(0).F_C
                                UPR = UserSoilCode1.S(0).F_Fr
                                FR = System.Math.Atan(System.Math.Tan(Soils(MyB.Layers(ix)).FR * Math.PI / 180.0) / UPR)
                            Else
                                FR = MySoils(MyB.Layers(ix)).FR * Math.PI / 180.0
                                SLope = MySoils(MyB.Layers(ix)).c / ConvC
                            End If

                        End If
                        If MySoils(MyB.Layers(ix)).IsClay = True Then
                            MyW.SpRI(k).IsClay = True
                            Select Case MyST(si).UndrainedAnalysis
                                Case 0  'Suggested f values
                                    SLope = SLope / FS
                                Case 1  'Undrained conditions
                                    FR = 0.0
                                    SLope = MySoils(MyB.Layers(ix)).Su / (ConvC * Sus)

                                Case 2  'Long term/Initial Undrained conditions
                                    If MySoils(MyB.Layers(ix)).IsUndrained = True Then
                                        SLope = MySoils(MyB.Layers(ix)).Su / (ConvC * Sus)
                                        FR = 0.0
                                    Else
                                        SLope = SLope / FS
                                    End If
                            End Select
                        Else
                            SLope = SLope / FS
                            MyW.SpRI(k).IsClay = False
                        End If

                        MyW.SpRI(k).Fr(si) = FR
                        MyW.SpRI(k).c(si) = SLope

                    Next
                    MyW.SpRI(k).nSOIL = MyB.Layers(ix)
                    MyW.SpRI(k).gT = MySoils(MyB.Layers(ix)).gt / ConvC
                    MyW.SpRI(k).gD = MySoils(MyB.Layers(ix)).gd / ConvC
                    MyW.SpRI(k).e50 = MySoils(MyB.Layers(ix)).e50 / 100.0 '1/4/2010
                    MyW.SpRI(k).k = MySoils(MyB.Layers(ix)).kReese / ConvC * ConvLDSqr
                    MyW.SpRI(k).OCR(0) = MyB.OCR(ix)
                    MyW.SpRI(k).Ko = MyB.Ko(ix)
                    MyW.SpRI(k).fDM7 = MySoils(MyB.Layers(ix)).f
                    MyW.SpRI(k).Kx = MySoils(MyB.Layers(ix)).Kx
                    ' This write replaces any nPoissonI written by the left side.
                    MyW.nPoissonI(k) = MySoils(MyB.Layers(ix)).v
                Next

        End Select


        ''''''''''''''CUSTOM SURFUCE LINES UPDATE ACTIVATIONS AND DEACTIVATON

        For si = 0 To jSTx

            ' For each stage, left activation compares against the last point of SurfaceL, and
            ' right activation against the first point of SurfaceR (su stays 0).
            jx = MyST(si).SurfaceL.GetUpperBound(0)
            su = 0
            ' The left level defaults to Z and the right level to Zexc. With a custom surface,
            ' both are read from it: the left at the wall X, the right at the right surface's
            ' first X.
            UPoint = MyGWT.Z(si)
            m = MyGWT.Zexc(si)
            If MyGWT.UseCustomSurface(si) Then
                UPoint = MyGWT.CustomSurface(si).Y_Surface(MyW.X)
                m = MyGWT.CustomSurface(si).Y_Surface(MyST(si).SurfaceR(0).X)
            End If
            '-----------------------------------------------------------------
            For k = 0 To MyW.Nd


                ' When CheckActivationsB is False, IsActive is left as it was, but the submersion
                ' flags below are still updated.
                If CheckActivationsB = False Then
                Else
                    ' Example with a surface Y of 5: a node at 4 makes both ends active, a node at
                    ' 6 makes both inactive, and a node exactly at 5 makes only the J end active.
                    If MyW.EL(k) < MyST(si).SurfaceL(jx).Y Then
                        MyW.SpLI(k).IsActive(si) = True
                        MyW.SpLJ(k).IsActive(si) = True
                    End If
                    If MyW.EL(k) > MyST(si).SurfaceL(jx).Y Then
                        MyW.SpLI(k).IsActive(si) = False
                        MyW.SpLJ(k).IsActive(si) = False
                    End If
                    If MyW.EL(k) = MyST(si).SurfaceL(jx).Y Then
                        MyW.SpLI(k).IsActive(si) = False
                        MyW.SpLJ(k).IsActive(si) = True
                    End If

                    ' The right side uses the same three-way rule against the right surface's
                    ' first point.
                    If MyW.EL(k) < MyST(si).SurfaceR(su).Y Then
                        MyW.SpRI(k).IsActive(si) = True
                        MyW.SpRJ(k).IsActive(si) = True
                    End If
                    If MyW.EL(k) > MyST(si).SurfaceR(su).Y Then
                        MyW.SpRI(k).IsActive(si) = False
                        MyW.SpRJ(k).IsActive(si) = False
                    End If
                    If MyW.EL(k) = MyST(si).SurfaceR(su).Y Then
                        MyW.SpRI(k).IsActive(si) = False
                        MyW.SpRJ(k).IsActive(si) = True
                    End If
                End If

                'Surface Unload update-------------------------------------------
                MyW.SpLI(k).IsSubmerged(si) = False
                MyW.SpLJ(k).IsSubmerged(si) = False

                ' The flags were cleared first, and a strict comparison follows, so a node exactly
                ' at the water level counts as not submerged.
                If MyW.EL(k) < UPoint Then
                    MyW.SpLI(k).IsSubmerged(si) = True
                    MyW.SpLJ(k).IsSubmerged(si) = True
                End If

                ' Right-side submersion is cleared and then set against the right water level m in
                ' the same way.
                MyW.SpRI(k).IsSubmerged(si) = False
                MyW.SpRJ(k).IsSubmerged(si) = False
                If MyW.EL(k) < m Then
                    MyW.SpRI(k).IsSubmerged(si) = True
                    MyW.SpRJ(k).IsSubmerged(si) = True
                End If
            Next

            ' Called after all flags for this stage are set. Any exception it throws is discarded,
            ' and the loop moves on to the next stage.
            Try
                DS.WallElements(0).DeactivateWallSpringsAboveCurrentWallTop(si, MyW, DS.WallElements, Windex)
            Catch ex As Exception

            End Try
        Next

    End Sub
End Module
