' Assigns soil spring properties to every wall node for one analysis stage, on both sides of the
' wall, when soil layers come from custom layer lines. For each side it builds an equivalent
' boring at one X: the wall's X for the left lines SpLI and SpLJ, and the first right-surface
' point for SpRI and SpRJ. It then walks the wall nodes top to bottom, finds the layer each node
' lies in, and writes friction, cohesion, unit weights, e50, k, OCR, Ko, f, Kx and Poisson values,
' factored by a soil code where the layer is flagged for variation. The same boring object is
' rebuilt for the right side, so the left side must be written first. Last, it sets each spring's
' active and submerged flags for the stage from the grades and groundwater levels, then passes the
' wall to DeactivateWallSpringsAboveCurrentWallTop.
Partial Module ModMain
    ''' <summary>
    ''' MyN is the stage slot. Fr, c, IsActive and IsSubmerged are written at that index. gT, gD,
    ''' e50, k, OCR(0), Ko, fDM7, Kx and nSOIL have no stage index, so each call overwrites them.
    ''' UserSoilCode1 is read only when the stage uses multiple codes, and Windex is only forwarded
    ''' to the wall-top deactivation.
    ''' </summary>
    Public Sub SetUp_SoilSpringStrengthsOneStage_CustomLine(ByRef MyN As Integer, ByVal MyB As ModBorings.Boring, ByRef MyW As Wall, ByVal MyST As Stage, ByVal MyGWT As MODwater.GroundWater, ByRef MySoils() As MODsoils.Soil, ByRef UserSoilCode1 As MOD_SoilCodes.General_SoilCode, ByRef DS As MOD_DesignSections.DesignSection, ByRef Windex As Integer)
        'DETERMINE THE SOIL PARAMETRES FOR THE UPPER AND LOWER SPRING LINES OF THE WALL FOR A SINGLE STAGE ANALYSIS - CUSTOM LINE OPTION==============================================
        Dim N As Integer
        ' i is the boring layer index. The code only reads layers 1 to Nlayers, and the
        ' single-layer left case relies on this starting value of 1.
        Dim i As Integer = 1
        Dim bIndex As Integer
        ' This starting count is replaced once the equivalent boring has been generated, before it
        ' is used for anything.
        Dim lIBottom As Integer = MyB.Nlayers
        Dim iSurfL, iSurfR As Integer
        ' These are reduction factors for Su, c and friction. A value of 1 means no reduction,
        ' because dividing by it changes nothing.
        Dim CF_C As Double = 1.0#, CF_SU As Double = 1.0#, CF_FR As Double = 1.0#
        Dim My_Friction, My_C As Double
        Dim MyConvert2 As Double = 1000
        Dim convert_of_k As Double = 144 '平米和平方英寸的转换系数
        ' Dividing by MyConvert2 is the same as multiplying by ConvC. Every c, Su, gt and gd below
        ' is therefore scaled by ConvC; with ConvC = 0.001, c = 2000 becomes 2.
        MyConvert2 = (1 / DS.ProjectInfo.ConvC)
        ' k ends up as kReese times ConvC times ConvLD squared. With ConvC = 1 and ConvLD = 12,
        ' kReese = 10 becomes 1440.
        convert_of_k = (DS.ProjectInfo.ConvLD ^ 2)
        ' All stage-indexed writes below use this copy N, taken before the boring generation call
        ' that also receives MyN.
        N = MyN
        ' The two left spring lines read layer boundaries, soil numbers, OCR and Ko from the
        ' boring produced at the wall's X.
        DS.LayerLines(0).GenerateEquivalentBoringAtX(MyN, MyW.X, DS, MyB, MySoils)
        lIBottom = MyB.Nlayers
        ' Only one layer, or more than one, is handled. With zero layers neither case matches and
        ' this method writes no left-side soil properties.
        Select Case lIBottom
            Case 1
                Try
                    For bIndex = 0 To MyW.Nd
                        CF_C = 1.0#
                        CF_SU = 1.0#
                        CF_FR = 1.0#
                        ' MySoils is indexed by the soil number stored in MyB.Layers(i), not by
                        ' the layer's position in the boring.
                        With MySoils(MyB.Layers(i))
                            ' Cohesion is scaled here but not yet factored. The division by CF_C
                            ' happens further down, only on the paths that keep c rather than Su.
                            My_C = .c / MyConvert2
                            ' Set up the soil parameters for current stage
                            If MyST.SoilCode_Use And .UseInVariation And Not (MyST.UseMultipleCodes) Then
                                With MOD_SoilCodes.SoilCodes(MyST.SoilCode_Index).S(MyST.SoilCode_Case)
                                    CF_SU = .F_Su
                                    CF_C = .F_C
                                    CF_FR = .F_Fr
                                    ' Friction is reduced on its tangent. For phi = 30 degrees and
                                    ' F_Fr = 1.25: tan 30 = 0.577, divided by 1.25 gives 0.462,
                                    ' and atan gives about 0.433 rad (24.8 degrees).
                                    My_Friction = Math.Atan(Math.Tan(MODsoils.Soils(MyB.Layers(i)).FR * System.Math.PI / 180) / CF_FR)
                                End With
                            ' With multiple codes, the factors come from case 0 of UserSoilCode1
                            ' whether or not SoilCode_Use is set.
                            ElseIf .UseInVariation And MyST.UseMultipleCodes Then
                                With UserSoilCode1.S(0)
                                    CF_SU = .F_Su
                                    CF_C = .F_C
                                    CF_FR = .F_Fr
                                    My_Friction = Math.Atan(Math.Tan(MODsoils.Soils(MyB.Layers(i)).FR * System.Math.PI / 180) / CF_FR)
                                End With
                            Else
                                ' Unfactored path: friction is only converted from degrees to
                                ' radians. CF_C stays 1, so the later division leaves c unchanged.
                                My_Friction = MySoils(MyB.Layers(i)).FR * System.Math.PI / 180
                                My_C = MySoils(MyB.Layers(i)).c / MyConvert2
                            End If
                            ' InitialUndrained copies the layer's IsUndrained flag only for clays.
                            ' Non-clay layers always get False, even if their IsUndrained flag is
                            ' set.
                            If ((.IsClay) = False) Then
                                MyW.SpLI(bIndex).InitialUndrained = False
                                MyW.SpLJ(bIndex).InitialUndrained = False
                            Else
                                MyW.SpLI(bIndex).InitialUndrained = .IsUndrained
                                MyW.SpLJ(bIndex).InitialUndrained = .IsUndrained
                            End If
                            If (.IsClay) Then
                                MyW.SpLI(bIndex).IsClay = True
                                MyW.SpLJ(bIndex).IsClay = True
                                ' Case 0 reduces c by F_C. Case 1 switches every clay to Su/F_Su
                                ' with zero friction. Case 2 does that only for clays flagged
                                ' undrained, and other clays get c / F_C, as in case 0. Any
                                ' other value leaves c and friction as computed above.
                                Select Case MyST.UndrainedAnalysis
                                    Case 0   ' Use C and phi
                                        My_C = My_C / CF_C
                                    Case 1   ' Use Su
                                        My_Friction = 0.0#
                                        ' Example for case 1 with Su = 60, F_Su = 1.5 and ConvC =
                                        ' 1: the divisor MyConvert2 * CF_SU is 1.5, so c becomes
                                        ' 40 and friction 0. The c and phi found above are
                                        ' discarded.
                                        My_C = MySoils(MyB.Layers(i)).Su / (MyConvert2 * CF_SU)
                                    Case 2   ' Use Su for undrained soils
                                        If .IsUndrained Then
                                            My_C = MySoils(MyB.Layers(i)).Su / (MyConvert2 * CF_SU)
                                            My_Friction = 0.0#
                                        Else
                                            My_C = My_C / CF_C
                                        End If
                                End Select
                            Else
                                ' Non-clay layers always keep their friction and use c / CF_C,
                                ' whatever the value of UndrainedAnalysis.
                                My_C = My_C / CF_C
                                MyW.SpLI(bIndex).IsClay = False
                                MyW.SpLJ(bIndex).IsClay = False
                            End If
                            ' Only Fr and c go into the stage slot N. The properties after them
                            ' have a single value per spring.
                            MyW.SpLI(bIndex).nSOIL = MyB.Layers(i)
                            MyW.SpLI(bIndex).Fr(N) = My_Friction
                            MyW.SpLI(bIndex).c(N) = My_C
                            MyW.SpLJ(bIndex).Fr(N) = My_Friction
                            MyW.SpLJ(bIndex).c(N) = My_C
                            MyW.SpLI(bIndex).gT = .gt / MyConvert2
                            MyW.SpLI(bIndex).gD = .gd / MyConvert2

                            ' e50 is stored at one hundredth of the soil record's value, so 1
                            ' becomes 0.01.
                            MyW.SpLI(bIndex).e50 = .e50 / 100
                            MyW.SpLI(bIndex).k = .kReese / MyConvert2 * convert_of_k
                            ' OCR and Ko come from the boring layer i, not from the soil record.
                            ' Two layers that share a soil can therefore carry different values.
                            MyW.SpLI(bIndex).OCR(0) = MyB.OCR(i)
                            MyW.SpLI(bIndex).Ko = MyB.Ko(i)

                            MyW.SpLJ(bIndex).nSOIL = MyB.Layers(i)
                            MyW.SpLJ(bIndex).gT = MyW.SpLI(bIndex).gT
                            MyW.SpLJ(bIndex).gD = MyW.SpLI(bIndex).gD
                            MyW.SpLJ(bIndex).e50 = MyW.SpLI(bIndex).e50
                            MyW.SpLJ(bIndex).k = MyW.SpLI(bIndex).k
                            MyW.SpLJ(bIndex).OCR(0) = MyB.OCR(i)
                            MyW.SpLJ(bIndex).Ko = MyW.SpLI(bIndex).Ko
                            MyW.nPoissonI(bIndex) = MySoils(MyB.Layers(i)).v
                            MyW.nPoissonJ(bIndex) = MySoils(MyB.Layers(i)).v
                            MyW.SpLI(bIndex).fDM7 = MySoils(MyB.Layers(i)).f
                            MyW.SpLJ(bIndex).fDM7 = MySoils(MyB.Layers(i)).f

                            MyW.SpLI(bIndex).Kx = MySoils(MyB.Layers(i)).Kx
                            MyW.SpLJ(bIndex).Kx = MySoils(MyB.Layers(i)).Kx
                        End With
                    Next bIndex
                Catch ex As Exception
                    ' An exception anywhere in this loop shows its text and skips the remaining
                    ' left nodes. Execution then continues with the right side.
                    MsgBox(ex.ToString, , "ERROR: Passing Soil Spring Properties")
                End Try

            Case Is > 1
                i = 1
                For bIndex = 0 To MyW.Nd
                    ' Example for a three-layer boring with EL(2) = -5 and EL(3) = -12. A node at
                    ' -5 gets layer 2 in this pass, a node at -7 also layer 2, and a node at -20
                    ' layer 3. The loop stops there because i + 1 exceeds Nlayers.
                    If (i + 1 <= lIBottom) Then
                        ' The <= puts a node lying exactly on a layer boundary into the lower
                        ' layer for J springs. The index moves down past every boundary crossed, so
                        ' nodes must run from top to bottom.
                        Do While i + 1 <= lIBottom AndAlso MyW.EL(bIndex) <= MyB.EL(i + 1)
                            i = i + 1
                        Loop
                    End If
                    'i increases when elevation of the wall elements becomes lower than a soil layer's bottom, so essentially one layer.
                    'always iterate elevation of wall elements (to determine current soil layer)
                    i = Math.Min(i, lIBottom)

                    ' The factors are reset for each node, so a soil code applied to the node
                    ' above does not carry over to a layer without one.
                    CF_C = 1.0#
                    CF_SU = 1.0#
                    CF_FR = 1.0#
                    ' The derivation is the same as in the single-layer case, but this pass writes
                    ' only the J spring at the node.
                    With MySoils(MyB.Layers(i))
                        My_C = .c / MyConvert2
                        ' Set up the soil parameters for current stage
                        If MyST.SoilCode_Use And .UseInVariation And Not (MyST.UseMultipleCodes) Then
                            With MOD_SoilCodes.SoilCodes(MyST.SoilCode_Index).S(MyST.SoilCode_Case)
                                CF_SU = .F_Su
                                CF_C = .F_C
                                CF_FR = .F_Fr
                                My_Friction = Math.Atan(Math.Tan(MODsoils.Soils(MyB.Layers(i)).FR * System.Math.PI / 180) / CF_FR)
                            End With
                        ElseIf .UseInVariation And MyST.UseMultipleCodes Then
                            With UserSoilCode1.S(0)
                                CF_SU = .F_Su
                                CF_C = .F_C
                                CF_FR = .F_Fr
                                My_Friction = Math.Atan(Math.Tan(MODsoils.Soils(MyB.Layers(i)).FR * System.Math.PI / 180) / CF_FR)
                            End With
                        Else
                            My_Friction = MySoils(MyB.Layers(i)).FR * System.Math.PI / 180
                            My_C = MySoils(MyB.Layers(i)).c / MyConvert2
                        End If
                        If ((.IsClay) = False) Then
                            MyW.SpLJ(bIndex).InitialUndrained = False
                        Else
                            ' At a boundary node this flag comes from the lower layer, because of
                            ' the inclusive comparison in this pass.
                            MyW.SpLJ(bIndex).InitialUndrained = .IsUndrained
                        End If
                        If (.IsClay) Then
                            MyW.SpLJ(bIndex).IsClay = True
                            Select Case MyST.UndrainedAnalysis
                                Case 0   ' Use C and phi
                                    My_C = My_C / CF_C
                                Case 1   ' Use Su
                                    My_Friction = 0.0#
                                    My_C = MySoils(MyB.Layers(i)).Su / (CF_SU * MyConvert2)
                                Case 2   ' Use Su for undrained soils
                                    If .IsUndrained Then
                                        My_C = MySoils(MyB.Layers(i)).Su / (CF_SU * MyConvert2)
                                        My_Friction = 0.0#
                                    Else
                                        My_C = My_C / CF_C
                                    End If
                            End Select
                        Else
                            My_C = My_C / CF_C
                            MyW.SpLJ(bIndex).IsClay = False
                        End If
                        MyW.SpLJ(bIndex).Fr(N) = My_Friction
                        MyW.SpLJ(bIndex).c(N) = My_C
                        MyW.SpLJ(bIndex).nSOIL = MyB.Layers(i)
                        MyW.SpLJ(bIndex).gT = .gt / MyConvert2
                        MyW.SpLJ(bIndex).gD = .gd / MyConvert2
                        MyW.SpLJ(bIndex).e50 = .e50 / 100
                        MyW.SpLJ(bIndex).k = .kReese / MyConvert2 * convert_of_k
                        MyW.SpLJ(bIndex).OCR(0) = MyB.OCR(i)
                        MyW.SpLJ(bIndex).Ko = MyB.Ko(i)
                        MyW.SpLJ(bIndex).fDM7 = MySoils(MyB.Layers(i)).f

                        MyW.SpLJ(bIndex).Kx = MySoils(MyB.Layers(i)).Kx

                        MyW.nPoissonJ(bIndex) = MySoils(MyB.Layers(i)).v
                    End With
                Next bIndex
                'Left Spring Line springs
                i = 1
                ' I-spring pass. The strict comparison keeps a node that lies exactly on a
                ' boundary in the upper layer: with a boundary at -5, a node at -5 stays in layer
                ' 1 here but took layer 2 in the J pass. The layer index only increases, so nodes
                ' must run top to bottom.
                For bIndex = 0 To MyW.Nd
                    If (i + 1 <= lIBottom) Then
                        Do While i + 1 <= lIBottom AndAlso MyW.EL(bIndex) < MyB.EL(i + 1)
                            i = i + 1
                        Loop
                    End If
                    i = Math.Min(i, lIBottom)
                    'Calculate new parameters for this pair of springs

                    CF_C = 1.0#
                    CF_SU = 1.0#
                    CF_FR = 1.0#
                    With MySoils(MyB.Layers(i))
                        My_C = .c / MyConvert2
                        ' Set up the soil parameters for current stage
                        If MyST.SoilCode_Use And .UseInVariation And Not (MyST.UseMultipleCodes) Then
                            With MOD_SoilCodes.SoilCodes(MyST.SoilCode_Index).S(MyST.SoilCode_Case)
                                CF_SU = .F_Su
                                CF_C = .F_C
                                CF_FR = .F_Fr
                                My_Friction = Math.Atan(Math.Tan(MODsoils.Soils(MyB.Layers(i)).FR * System.Math.PI / 180) / CF_FR)
                            End With
                        ElseIf .UseInVariation And MyST.UseMultipleCodes Then
                            With UserSoilCode1.S(0)
                                CF_SU = .F_Su
                                CF_C = .F_C
                                CF_FR = .F_Fr
                                My_Friction = Math.Atan(Math.Tan(MODsoils.Soils(MyB.Layers(i)).FR * System.Math.PI / 180) / CF_FR)
                            End With
                        Else
                            My_Friction = MySoils(MyB.Layers(i)).FR * System.Math.PI / 180
                            My_C = MySoils(MyB.Layers(i)).c / MyConvert2
                        End If
                        If ((.IsClay) = False) Then
                            MyW.SpLI(bIndex).InitialUndrained = False
                        Else
                            MyW.SpLI(bIndex).InitialUndrained = .IsUndrained
                        End If
                        If (.IsClay) Then
                            MyW.SpLI(bIndex).IsClay = True
                            Select Case MyST.UndrainedAnalysis
                                Case 0   ' Use C and phi
                                    My_C = My_C / CF_C
                                Case 1   ' Use Su
                                    My_Friction = 0.0#
                                    My_C = MySoils(MyB.Layers(i)).Su / (MyConvert2 * CF_SU)
                                Case 2   ' Use Su for undrained soils
                                    If .IsUndrained Then
                                        My_C = MySoils(MyB.Layers(i)).Su / (MyConvert2 * CF_SU)
                                        My_Friction = 0.0#
                                    Else
                                        My_C = My_C / CF_C
                                    End If
                            End Select
                        Else
                            My_C = My_C / CF_C
                            MyW.SpLI(bIndex).IsClay = False
                        End If
                        MyW.SpLI(bIndex).Fr(N) = My_Friction
                        MyW.SpLI(bIndex).c(N) = My_C

                        MyW.SpLI(bIndex).nSOIL = MyB.Layers(i)
                        MyW.SpLI(bIndex).gT = .gt / MyConvert2
                        MyW.SpLI(bIndex).gD = .gd / MyConvert2

                        MyW.SpLI(bIndex).e50 = .e50 / 100
                        MyW.SpLI(bIndex).k = .kReese / MyConvert2 * convert_of_k
                        MyW.SpLI(bIndex).OCR(0) = MyB.OCR(i)
                        MyW.SpLI(bIndex).Ko = MyB.Ko(i)
                        MyW.SpLI(bIndex).fDM7 = MySoils(MyB.Layers(i)).f
                        MyW.SpLI(bIndex).Kx = MySoils(MyB.Layers(i)).Kx

                        MyW.nPoissonI(bIndex) = MySoils(MyB.Layers(i)).v
                    End With
                Next bIndex

                '------Right Springs Soil Parameters
        End Select
        ' MyB is rebuilt at the X of the first right-surface point, and everything after this
        ' reads the right-side layers. The left values are already stored on the wall and are not
        ' read again.
        DS.LayerLines(0).GenerateEquivalentBoringAtX(MyN, MyST.SurfaceR(0).X, DS, MyB, MySoils)
        lIBottom = MyB.Nlayers
        ' As on the left, a boring with zero layers matches neither case and the right springs get
        ' no soil properties from this method.
        Select Case lIBottom
            Case 1
                ' i is reset because the left passes leave it at the deepest layer they reached.
                i = 1
                Try
                    ' Single right layer: SpRI and SpRJ receive identical values at each node, as
                    ' the left lines do in the same case.
                    For bIndex = 0 To MyW.Nd
                        CF_C = 1.0#
                        CF_SU = 1.0#
                        CF_FR = 1.0#
                        With MySoils(MyB.Layers(i))
                            My_C = .c / MyConvert2
                            ' Set up the soil parameters for current stage
                            If MyST.SoilCode_Use And .UseInVariation And Not (MyST.UseMultipleCodes) Then
                                With MOD_SoilCodes.SoilCodes(MyST.SoilCode_Index).S(MyST.SoilCode_Case)
                                    CF_SU = .F_Su
                                    CF_C = .F_C
                                    CF_FR = .F_Fr
                                    My_Friction = Math.Atan(Math.Tan(MODsoils.Soils(MyB.Layers(i)).FR * System.Math.PI / 180) / CF_FR)
                                End With
                            ElseIf .UseInVariation And MyST.UseMultipleCodes Then
                                With UserSoilCode1.S(0)
                                    CF_SU = .F_Su
                                    CF_C = .F_C
                                    CF_FR = .F_Fr
                                    My_Friction = Math.Atan(Math.Tan(MODsoils.Soils(MyB.Layers(i)).FR * System.Math.PI / 180) / CF_FR)
                                End With
                            Else
                                My_Friction = MySoils(MyB.Layers(i)).FR * System.Math.PI / 180
                                My_C = MySoils(MyB.Layers(i)).c / MyConvert2
                            End If
                            If ((.IsClay) = False) Then
                                MyW.SpRI(bIndex).InitialUndrained = False
                                MyW.SpRJ(bIndex).InitialUndrained = False
                            Else
                                MyW.SpRI(bIndex).InitialUndrained = .IsUndrained
                                MyW.SpRJ(bIndex).InitialUndrained = .IsUndrained
                            End If
                            ' The undrained handling matches the left side: case 0 keeps c and
                            ' phi, case 1 uses Su for every clay, and case 2 uses Su only for
                            ' clays flagged undrained.
                            If (.IsClay) Then
                                MyW.SpRI(bIndex).IsClay = True
                                MyW.SpRJ(bIndex).IsClay = True
                                Select Case MyST.UndrainedAnalysis
                                    Case 0   ' Use C and phi
                                        My_C = My_C / CF_C
                                    Case 1   ' Use Su
                                        My_Friction = 0.0#
                                        My_C = MySoils(MyB.Layers(i)).Su / (MyConvert2 * CF_SU)
                                    Case 2   ' Use Su for undrained soils
                                        If .IsUndrained Then
                                            My_C = MySoils(MyB.Layers(i)).Su / (MyConvert2 * CF_SU)
                                            My_Friction = 0.0#
                                        Else
                                            My_C = My_C / CF_C
                                        End If
                                End Select
                            Else
                                My_C = My_C / CF_C
                                MyW.SpRI(bIndex).IsClay = False
                                MyW.SpRJ(bIndex).IsClay = False
                            End If
                            MyW.SpRI(bIndex).nSOIL = MyB.Layers(i)
                            MyW.SpRI(bIndex).Fr(N) = My_Friction
                            MyW.SpRI(bIndex).c(N) = My_C
                            MyW.SpRJ(bIndex).Fr(N) = My_Friction
                            MyW.SpRJ(bIndex).c(N) = My_C
                            MyW.SpRI(bIndex).gT = .gt / MyConvert2
                            MyW.SpRI(bIndex).gD = .gd / MyConvert2
                            MyW.SpRI(bIndex).e50 = .e50 / 100  'Reese
                            MyW.SpRI(bIndex).k = .kReese / MyConvert2 * convert_of_k
                            MyW.SpRI(bIndex).OCR(0) = MyB.OCR(i)
                            MyW.SpRI(bIndex).Ko = MyB.Ko(i)
                            MyW.SpRJ(bIndex).nSOIL = MyB.Layers(i)
                            MyW.SpRJ(bIndex).gT = MyW.SpRI(bIndex).gT
                            MyW.SpRJ(bIndex).gD = MyW.SpRI(bIndex).gD
                            MyW.SpRJ(bIndex).e50 = MyW.SpRI(bIndex).e50
                            MyW.SpRJ(bIndex).k = MyW.SpRI(bIndex).k
                            MyW.SpRJ(bIndex).OCR(0) = MyB.OCR(i)
                            MyW.SpRJ(bIndex).Ko = MyW.SpRI(bIndex).Ko
                            MyW.nPoissonI(bIndex) = MySoils(MyB.Layers(i)).v
                            MyW.nPoissonJ(bIndex) = MySoils(MyB.Layers(i)).v
                            MyW.SpRI(bIndex).fDM7 = MySoils(MyB.Layers(i)).f
                            MyW.SpRJ(bIndex).fDM7 = MySoils(MyB.Layers(i)).f

                            MyW.SpRI(bIndex).Kx = MySoils(MyB.Layers(i)).Kx
                            MyW.SpRJ(bIndex).Kx = MySoils(MyB.Layers(i)).Kx
                        End With
                    Next bIndex
                Catch ex As Exception
                    ' Only the right single-layer loop is abandoned. The above-grade and
                    ' submergence flags below are still set.
                    MsgBox(ex.ToString, , "ERROR: Passing Soil Spring Properties")
                End Try

            ' Right side with several layers: the J pass uses the inclusive comparison, so a node
            ' on a boundary takes the lower layer.
            Case Is > 1
                i = 1
                For bIndex = 0 To MyW.Nd
                    If (i + 1 <= lIBottom) Then
                        ' The layers here are those of the right boring, so a boundary may lie at
                        ' a different elevation than it did on the left.
                        Do While i + 1 <= lIBottom AndAlso MyW.EL(bIndex) <= MyB.EL(i + 1)
                            i = i + 1
                        Loop
                    End If
                    'i increases when elevation of the wall elements becomes lower than a soil layer's bottom, so essentially one layer.
                    'Verify if the Right Spring is inside the same layer at this elevation
                    'always iterate elevation of wall elements (to determine current soil layer)
                    i = Math.Min(i, lIBottom)

                    CF_C = 1.0#
                    CF_SU = 1.0#
                    CF_FR = 1.0#
                    With MySoils(MyB.Layers(i))
                        My_C = .c / MyConvert2
                        ' Set up the soil parameters for current stage
                        If MyST.SoilCode_Use And .UseInVariation And Not (MyST.UseMultipleCodes) Then
                            With MOD_SoilCodes.SoilCodes(MyST.SoilCode_Index).S(MyST.SoilCode_Case)
                                CF_SU = .F_Su
                                CF_C = .F_C
                                CF_FR = .F_Fr
                                My_Friction = Math.Atan(Math.Tan(MODsoils.Soils(MyB.Layers(i)).FR * System.Math.PI / 180) / CF_FR)
                            End With
                        ElseIf .UseInVariation And MyST.UseMultipleCodes Then
                            With UserSoilCode1.S(0)
                                CF_SU = .F_Su
                                CF_C = .F_C
                                CF_FR = .F_Fr
                                My_Friction = Math.Atan(Math.Tan(MODsoils.Soils(MyB.Layers(i)).FR * System.Math.PI / 180) / CF_FR)
                            End With
                        Else
                            My_Friction = MySoils(MyB.Layers(i)).FR * System.Math.PI / 180
                            My_C = MySoils(MyB.Layers(i)).c / MyConvert2
                        End If
                        If ((.IsClay) = False) Then
                            MyW.SpRJ(bIndex).InitialUndrained = False
                        Else
                            MyW.SpRJ(bIndex).InitialUndrained = .IsUndrained
                        End If
                        If (.IsClay) Then
                            ' At a boundary node this clay flag comes from the lower right-side
                            ' layer.
                            MyW.SpRJ(bIndex).IsClay = True
                            Select Case MyST.UndrainedAnalysis
                                Case 0   ' Use C and phi
                                    My_C = My_C / CF_C
                                Case 1   ' Use Su
                                    My_Friction = 0.0#
                                    My_C = MySoils(MyB.Layers(i)).Su / (CF_SU * MyConvert2)
                                Case 2   ' Use Su for undrained soils
                                    If .IsUndrained Then
                                        My_C = MySoils(MyB.Layers(i)).Su / (CF_SU * MyConvert2)
                                        My_Friction = 0.0#
                                    Else
                                        My_C = My_C / CF_C
                                    End If
                            End Select
                        Else
                            My_C = My_C / CF_C
                            MyW.SpRJ(bIndex).IsClay = False
                        End If
                        MyW.SpRJ(bIndex).Fr(N) = My_Friction
                        MyW.SpRJ(bIndex).c(N) = My_C
                        MyW.SpRJ(bIndex).nSOIL = MyB.Layers(i)
                        MyW.SpRJ(bIndex).gT = .gt / MyConvert2
                        MyW.SpRJ(bIndex).gD = .gd / MyConvert2
                        MyW.SpRJ(bIndex).e50 = .e50 / 100
                        MyW.SpRJ(bIndex).k = .kReese / MyConvert2 * convert_of_k
                        MyW.SpRJ(bIndex).OCR(0) = MyB.OCR(i)
                        MyW.SpRJ(bIndex).Ko = MyB.Ko(i)

                        MyW.SpRJ(bIndex).fDM7 = MySoils(MyB.Layers(i)).f
                        MyW.SpRJ(bIndex).Kx = MySoils(MyB.Layers(i)).Kx
                    End With
                Next bIndex
                i = 1
                ' Right I-spring pass. The strict comparison keeps a node on a boundary in the
                ' upper layer, as on the left.
                For bIndex = 0 To MyW.Nd
                    If (i + 1 <= lIBottom) Then
                        Do While i + 1 <= lIBottom AndAlso MyW.EL(bIndex) < MyB.EL(i + 1)
                            i = i + 1
                        Loop
                    End If
                    'Verify if the Right Spring is inside the same layer at this elevation
                    i = Math.Min(i, lIBottom)
                    'Calculate new parameters for this pair of springs

                    CF_C = 1.0#
                    CF_SU = 1.0#
                    ' Reset for this node so one layer's soil-code factors are not reused for the
                    ' next.
                    CF_FR = 1.0#
                    With MySoils(MyB.Layers(i))
                        My_C = .c / MyConvert2
                        ' Set up the soil parameters for current stage
                        If MyST.SoilCode_Use And .UseInVariation And Not (MyST.UseMultipleCodes) Then
                            With MOD_SoilCodes.SoilCodes(MyST.SoilCode_Index).S(MyST.SoilCode_Case)
                                CF_SU = .F_Su
                                CF_C = .F_C
                                CF_FR = .F_Fr
                                My_Friction = Math.Atan(Math.Tan(MODsoils.Soils(MyB.Layers(i)).FR * System.Math.PI / 180) / CF_FR)
                            End With
                        ElseIf .UseInVariation And MyST.UseMultipleCodes Then
                            With UserSoilCode1.S(0)
                                CF_SU = .F_Su
                                CF_C = .F_C
                                CF_FR = .F_Fr
                                My_Friction = Math.Atan(Math.Tan(MODsoils.Soils(MyB.Layers(i)).FR * System.Math.PI / 180) / CF_FR)
                            End With
                        Else
                            My_Friction = MySoils(MyB.Layers(i)).FR * System.Math.PI / 180
                            My_C = MySoils(MyB.Layers(i)).c / MyConvert2
                        End If
                        If ((.IsClay) = False) Then
                            MyW.SpRI(bIndex).InitialUndrained = False
                        Else
                            MyW.SpRI(bIndex).InitialUndrained = .IsUndrained
                        End If
                        If (.IsClay) Then
                            MyW.SpRI(bIndex).IsClay = True
                            Select Case MyST.UndrainedAnalysis
                                Case 0   ' Use C and phi
                                    My_C = My_C / CF_C
                                Case 1   ' Use Su
                                    My_Friction = 0.0#
                                    My_C = MySoils(MyB.Layers(i)).Su / (MyConvert2 * CF_SU)
                                Case 2   ' Use Su for undrained soils
                                    If .IsUndrained Then
                                        My_C = MySoils(MyB.Layers(i)).Su / (MyConvert2 * CF_SU)
                                        My_Friction = 0.0#
                                    Else
                                        My_C = My_C / CF_C
                                    End If
                            End Select
                        Else
                            My_C = My_C / CF_C
                            MyW.SpRI(bIndex).IsClay = False
                        End If
                        MyW.SpRI(bIndex).Fr(N) = My_Friction
                        MyW.SpRI(bIndex).c(N) = My_C

                        MyW.SpRI(bIndex).nSOIL = MyB.Layers(i)
                        MyW.SpRI(bIndex).gT = .gt / MyConvert2
                        MyW.SpRI(bIndex).gD = .gd / MyConvert2

                        MyW.SpRI(bIndex).e50 = .e50 / 100  'Reese
                        MyW.SpRI(bIndex).k = .kReese / MyConvert2 * convert_of_k
                        MyW.SpRI(bIndex).OCR(0) = MyB.OCR(i)
                        MyW.SpRI(bIndex).Ko = MyB.Ko(i)

                        MyW.SpRI(bIndex).fDM7 = MySoils(MyB.Layers(i)).f
                        MyW.SpRI(bIndex).Kx = MySoils(MyB.Layers(i)).Kx
                    End With
                Next bIndex

        End Select

        '======================================================================================================================================
        '  Next do the springs above grade
        ' For Wall Top
        ' The activity and submergence flags below go to the stage slot N = MyN.
        ' The left grade is taken from the last SurfaceL point and the right grade from SurfaceR
        ' point 0.
        iSurfL = MyST.SurfaceL.GetUpperBound(0)
        ' SurfaceR point 0 is also where the right boring was generated, so the right grade and
        ' the right layers refer to the same X.
        iSurfR = 0
        Dim MyXX, MyXXexc As Double
        ' These are the stage N groundwater levels: Z applies to the left springs and Zexc to the
        ' right springs.
        MyXX = MyGWT.Z(N)
        MyXXexc = MyGWT.Zexc(N)
        ' A custom groundwater surface replaces both levels. It is evaluated at the wall's X for
        ' the left side and at the right boring's X for the right side.
        If MyGWT.UseCustomSurface(N) Then
            MyXX = MyGWT.CustomSurface(N).Y_Surface(MyW.X)
            MyXXexc = MyGWT.CustomSurface(N).Y_Surface(MyST.SurfaceR(0).X)
        End If
        For bIndex = 0 To MyW.Nd
            If (MyW.EL(bIndex) < MyST.SurfaceL(iSurfL).Y) Then
                MyW.SpLI(bIndex).IsActive(N) = True
                MyW.SpLJ(bIndex).IsActive(N) = True
            End If
            If (MyW.EL(bIndex) > MyST.SurfaceL(iSurfL).Y) Then
                MyW.SpLI(bIndex).IsActive(N) = False
                MyW.SpLJ(bIndex).IsActive(N) = False
            End If
            If (MyW.EL(bIndex) = MyST.SurfaceL(iSurfL).Y) Then
                MyW.SpLI(bIndex).IsActive(N) = False
                MyW.SpLJ(bIndex).IsActive(N) = True
            End If
            If (MyW.EL(bIndex) < MyST.SurfaceR(iSurfR).Y) Then
                MyW.SpRI(bIndex).IsActive(N) = True
                MyW.SpRJ(bIndex).IsActive(N) = True
            End If
            If (MyW.EL(bIndex) > MyST.SurfaceR(iSurfR).Y) Then
                MyW.SpRI(bIndex).IsActive(N) = False
                MyW.SpRJ(bIndex).IsActive(N) = False
            End If
            If (MyW.EL(bIndex) = MyST.SurfaceR(iSurfR).Y) Then
                MyW.SpRI(bIndex).IsActive(N) = False
                MyW.SpRJ(bIndex).IsActive(N) = True
            End If
            '=====================from GW
            MyW.SpLI(bIndex).IsSubmerged(N) = False
            MyW.SpLJ(bIndex).IsSubmerged(N) = False
            ' Submergence is cleared first and set only when the node is strictly below the water
            ' level. A node exactly at the water line is not submerged.
            If (MyW.EL(bIndex) < MyXX) Then
                MyW.SpLI(bIndex).IsSubmerged(N) = True
                MyW.SpLJ(bIndex).IsSubmerged(N) = True
            End If
            MyW.SpRI(bIndex).IsSubmerged(N) = False
            MyW.SpRJ(bIndex).IsSubmerged(N) = False
            ' The right springs use the right-side level, so the two sides can be submerged to
            ' different depths in the same stage.
            If (MyW.EL(bIndex) < MyXXexc) Then
                MyW.SpRI(bIndex).IsSubmerged(N) = True
                MyW.SpRJ(bIndex).IsSubmerged(N) = True
            End If
        Next bIndex

        ' This runs after every activity flag for stage N has been set. Any exception it raises is
        ' caught and discarded, so the method still returns normally.
        Try
            DS.WallElements(0).DeactivateWallSpringsAboveCurrentWallTop(N, MyW, DS.WallElements, Windex)
        Catch ex As Exception

        End Try

    End Sub
End Module
