Option Strict Off
Option Explicit On
Imports NORNETO.MODsoils

Partial Module ModMain

    Public Sub SetUp_SoilSpringStrengths_BASE(MyB As ModBorings.Boring, ByRef MyW As Wall, ByVal MyST() As Stage, MyGWT As MODwater.GroundWater, ByRef MySoils() As Soil, ByRef UserSoilCode1 As MOD_SoilCodes.General_SoilCode, ByRef DS As MOD_DesignSections.DesignSection, ByRef CheckActivationsB As Boolean, ByRef Windex As Integer)

        'Adjust units
        Dim I As Integer = 1
        Dim M As Integer = MyB.Nlayers
        Dim nCode As Integer
        Dim N1 As Integer
        Dim J As Integer
        ' NumStages is an upper bound, so the stage loops run from 0 to NumStages inclusive.
        Dim NumStages As Integer = MyST.GetUpperBound(0)
        Dim N As Integer
        Dim Su_Reduce As Double = 1.0
        Dim C_Reduce As Double = 1.0
        Dim Fr_Reduce As Double = 1.0
        Dim Phi_Skin As Double
        Dim Zw As Double
        Dim ZwExc As Double
        Dim Phi_Tip As Double
        Dim Rskin As Double
        Dim c_skin As Double
        Dim Conva As Double = 1000.0 'Metric to English
        Dim Convb As Double = 144.0  '12*12 for ft^2 to in^2

        'DS.ProjectInfo.ConvC is conversion for force, English -> 1, Metric -> (lb/kip), e.g. 1000
        'DS.ProjectInfo.ConvLD is conversion for length Metric -> (ft / m) = 3.28  or English -> (in / ft) = 12

        Conva = (1.0 / DS.ProjectInfo.ConvC)
        Convb = ((DS.ProjectInfo.ConvLD) ^ 2)

        ' A single layer gives every node layer 1 with no elevation search, while more layers use
        ' the two searches below. A count of zero or less skips both branches, leaving spring soil
        ' data untouched, and only the stage flag loop runs.
        Select Case M
            Case 1
                Try
                    For J = 0 To MyW.Nd
                        MyW.SpLI(J).SoilIndex = MyB.Layers(I)
                        MyW.SpLJ(J).SoilIndex = MyB.Layers(I)
                        MyW.SpRI(J).SoilIndex = MyB.Layers(I)
                        MyW.SpRJ(J).SoilIndex = MyB.Layers(I)
                        MyW.SpLI(J).LayerIndex = 1
                        MyW.SpLJ(J).LayerIndex = 1
                        MyW.SpRI(J).LayerIndex = 1
                        MyW.SpRJ(J).LayerIndex = 1

                        ' Only clays can start undrained; granular layers start drained whatever
                        ' their IsUndrained flag says.
                        If MySoils(MyB.Layers(I)).IsClay = False Then
                            MyW.SpLI(J).InitialUndrained = False
                            MyW.SpRI(J).InitialUndrained = False
                            MyW.SpLJ(J).InitialUndrained = False
                            MyW.SpRJ(J).InitialUndrained = False
                        Else
                            MyW.SpLI(J).InitialUndrained = MySoils(MyB.Layers(I)).IsUndrained
                            MyW.SpRI(J).InitialUndrained = MySoils(MyB.Layers(I)).IsUndrained
                            MyW.SpLJ(J).InitialUndrained = MySoils(MyB.Layers(I)).IsUndrained
                            MyW.SpRJ(J).InitialUndrained = MySoils(MyB.Layers(I)).IsUndrained
                        End If

                        For N = 0 To NumStages
                            ' Factors are reset to 1.0 for each stage so one stage's soil code
                            ' never carries into the next.
                            Su_Reduce = 1.0
                            C_Reduce = 1.0
                            Fr_Reduce = 1.0
                            ' Starting cohesion in project units; the branches below divide it by
                            ' C_Reduce or replace it with Su.
                            c_skin = MySoils(MyB.Layers(I)).c / Conva

                            ' The factors come from one of three sources. The first is the stage's
                            ' own soil code case, when the stage uses codes and does not use
                            ' multiple codes. The second is the first case of UserSoilCode1, when
                            ' the stage uses multiple codes; SoilCode_Use is not checked on that
                            ' path. Otherwise no factors apply, and soils not flagged
                            ' UseInVariation always take that last path.
                            If MyST(N).SoilCode_Use And MySoils(MyB.Layers(I)).UseInVariation And Not MyST(N).UseMultipleCodes Then
                                Su_Reduce = MOD_SoilCodes.SoilCodes(MyST(N).SoilCode_Index).S(MyST(N).SoilCode_Case).F_Su
                                C_Reduce = MOD_SoilCodes.SoilCodes(MyST(N).SoilCode_Index).S(MyST(N).SoilCode_Case).F_C
                                Fr_Reduce = MOD_SoilCodes.SoilCodes(MyST(N).SoilCode_Index).S(MyST(N).SoilCode_Case).F_Fr
                                ' The reduction acts on tan(phi), not on phi. FR = 30 degrees with
                                ' Fr_Reduce = 1.25 gives atan(0.5774 / 1.25) = atan(0.4619), about
                                ' 0.4327 rad or 24.8 degrees.
                                Phi_Skin = Math.Atan(Math.Tan(MODsoils.Soils(MyB.Layers(I)).FR * Math.PI / 180.0) / Fr_Reduce)
                            ElseIf MySoils(MyB.Layers(I)).UseInVariation And MyST(N).UseMultipleCodes Then
                                Su_Reduce = UserSoilCode1.S(0).F_Su

                                C_Reduce = UserSoilCode1.S(0).F_C

                                Fr_Reduce = UserSoilCode1.S(0).F_Fr
                                Phi_Skin = Math.Atan(Math.Tan(MODsoils.Soils(MyB.Layers(I)).FR * Math.PI / 180.0) / Fr_Reduce)
                            Else
                                ' Unreduced angle in radians; the factors are still 1.0 here, so
                                ' the later divisions by C_Reduce leave c unchanged.
                                Phi_Skin = MySoils(MyB.Layers(I)).FR * Math.PI / 180.0
                                c_skin = MySoils(MyB.Layers(I)).c / Conva
                            End If

                            ' IsClay depends only on the soil, so each stage writes the same value
                            ' again.
                            If MySoils(MyB.Layers(I)).IsClay = True Then
                                MyW.SpLI(J).IsClay = True
                                MyW.SpLJ(J).IsClay = True
                                MyW.SpRI(J).IsClay = True
                                MyW.SpRJ(J).IsClay = True
                                ' 0 keeps friction and reduces c by C_Reduce. 1 uses phi = 0 with
                                ' c = Su / (Conva * Su_Reduce). 2 switches to Su only for soils
                                ' flagged undrained; other soils keep friction and reduce c by
                                ' C_Reduce, as 0 does. Any other value changes nothing.
                                Select Case CInt(MyST(N).UndrainedAnalysis)
                                    Case 0
                                        c_skin /= C_Reduce
                                    Case 1
                                        Phi_Skin = 0.0
                                        ' With English units (Conva = 1), Su = 1.2 and Su_Reduce =
                                        ' 1.5 give c = 0.8 with phi 0.
                                        c_skin = MySoils(MyB.Layers(I)).Su / (Conva * Su_Reduce)
                                    Case 2 'intial short term - long term
                                        If MySoils(MyB.Layers(I)).IsUndrained = True Then
                                            c_skin = MySoils(MyB.Layers(I)).Su / (Conva * Su_Reduce)
                                            Phi_Skin = 0.0
                                        Else
                                            c_skin /= C_Reduce
                                        End If
                                End Select
                            Else
                                ' Granular soils always keep friction and the reduced cohesion,
                                ' whatever the stage's UndrainedAnalysis setting.
                                c_skin /= C_Reduce
                                MyW.SpLI(J).IsClay = False
                                MyW.SpLJ(J).IsClay = False
                                MyW.SpRI(J).IsClay = False
                                MyW.SpRJ(J).IsClay = False
                            End If
                            ' Every spring of the node receives the same angle and cohesion for
                            ' stage N.
                            MyW.SpLI(J).nSOIL = MyB.Layers(I)
                            MyW.SpLI(J).Fr(N) = Phi_Skin
                            MyW.SpLI(J).c(N) = c_skin

                            MyW.SpLJ(J).Fr(N) = Phi_Skin
                            MyW.SpLJ(J).c(N) = c_skin

                            MyW.SpRJ(J).Fr(N) = Phi_Skin
                            MyW.SpRJ(J).c(N) = c_skin

                            MyW.SpRI(J).Fr(N) = Phi_Skin
                            MyW.SpRI(J).c(N) = c_skin

                        Next N

                        MyW.SpLI(J).gT = MySoils(MyB.Layers(I)).gt / Conva
                        MyW.SpLI(J).gD = MySoils(MyB.Layers(I)).gd / Conva
                        ' e50 is divided by 100, so a stored 1 becomes 0.01.
                        MyW.SpLI(J).e50 = MySoils(MyB.Layers(I)).e50 / 100.0

                        ' Subgrade modulus scaled by the force factor and the squared length
                        ' factor: with ConvC = 1 and ConvLD = 12, kReese = 25 becomes 3600.
                        MyW.SpLI(J).k = MySoils(MyB.Layers(I)).kReese / Conva * Convb

                        ' Only the first OCR entry of each spring is set.
                        MyW.SpLI(J).OCR(0) = MyB.OCR(I)
                        MyW.SpLI(J).Ko = MyB.Ko(I)
                        MyW.SpLJ(J).nSOIL = MyB.Layers(I)
                        MyW.SpLJ(J).gT = MyW.SpLI(J).gT
                        MyW.SpLJ(J).gD = MyW.SpLI(J).gD
                        MyW.SpLJ(J).e50 = MyW.SpLI(J).e50
                        MyW.SpLJ(J).k = MyW.SpLI(J).k
                        MyW.SpLJ(J).OCR(0) = MyB.OCR(I)
                        MyW.SpLJ(J).Ko = MyW.SpLI(J).Ko

                        MyW.SpRJ(J).nSOIL = MyB.Layers(I)
                        MyW.SpRJ(J).gT = MyW.SpLI(J).gT
                        MyW.SpRJ(J).gD = MyW.SpLI(J).gD
                        MyW.SpRJ(J).e50 = MyW.SpLI(J).e50
                        MyW.SpRJ(J).k = MyW.SpLI(J).k
                        MyW.SpRJ(J).OCR(0) = MyB.OCR(I)
                        MyW.SpRJ(J).Ko = MyW.SpLI(J).Ko
                        MyW.SpRI(J).Kx = MySoils(MyB.Layers(I)).Kx
                        MyW.SpRJ(J).Kx = MySoils(MyB.Layers(I)).Kx


                        MyW.SpRI(J).nSOIL = MyB.Layers(I)
                        MyW.SpRI(J).gT = MyW.SpLI(J).gT
                        MyW.SpRI(J).gD = MyW.SpLI(J).gD
                        MyW.SpRI(J).e50 = MyW.SpLI(J).e50
                        MyW.SpRI(J).k = MyW.SpLI(J).k
                        MyW.SpRI(J).OCR(0) = MyB.OCR(I)
                        MyW.SpRI(J).Ko = MyW.SpLI(J).Ko

                        'poisson's ratio
                        MyW.nPoissonI(J) = MySoils(MyB.Layers(I)).v
                        MyW.nPoissonJ(J) = MySoils(MyB.Layers(I)).v

                        MyW.SpRI(J).fDM7 = MySoils(MyB.Layers(I)).f
                        MyW.SpRJ(J).fDM7 = MySoils(MyB.Layers(I)).f
                        MyW.SpLI(J).fDM7 = MySoils(MyB.Layers(I)).f
                        MyW.SpLJ(J).fDM7 = MySoils(MyB.Layers(I)).f
                        MyW.SpLI(J).Kx = MySoils(MyB.Layers(I)).Kx
                        MyW.SpLJ(J).Kx = MySoils(MyB.Layers(I)).Kx

                    Next J


                Catch ex As Exception
                    ' An exception ends the node loop at the failing node; later nodes keep their
                    ' earlier values, and the stage flag loop below still runs.
                    MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "ERROR: Passing Soil Spring Properties")
                End Try
            Case Is > 1

                I = 1
                For J = 0 To MyW.Nd
                    If (I + 1) <= M Then
                        If MyW.EL(J) < MyB.EL(I) And MyW.EL(J) > MyB.EL(I + 1) Then
                            I = I
                        End If
                        ' The test uses <=, so a node lying exactly where layer I+1 begins gets
                        ' the lower layer. If layer 2 begins at -10, a node at -10 takes layer 2
                        ' for its J springs.
                        Do While (I + 1) <= M AndAlso MyW.EL(J) <= MyB.EL(I + 1)
                            I = I + 1
                        Loop
                    End If
                    I = Math.Min(I, M)
                    If MySoils(MyB.Layers(I)).IsClay = True Then
                        ' Same initial-undrained rule as the single-layer branch, applied to the J
                        ' ends.
                        MyW.SpLJ(J).InitialUndrained = MySoils(MyB.Layers(I)).IsUndrained
                        MyW.SpRJ(J).InitialUndrained = MySoils(MyB.Layers(I)).IsUndrained
                    Else
                        MyW.SpLJ(J).InitialUndrained = False
                        MyW.SpRJ(J).InitialUndrained = False
                    End If
                    MyW.SpLJ(J).SoilIndex = MyB.Layers(I)
                    MyW.SpRJ(J).SoilIndex = MyB.Layers(I)
                    MyW.SpLJ(J).LayerIndex = I
                    MyW.SpRJ(J).LayerIndex = I
                    ' Same per-stage strength rule as the single-layer branch, written only to the
                    ' J springs.
                    For N = 0 To NumStages
                        Su_Reduce = 1.0
                        C_Reduce = 1.0
                        Fr_Reduce = 1.0
                        c_skin = MySoils(MyB.Layers(I)).c / Conva

                        If MyST(N).SoilCode_Use And MySoils(MyB.Layers(I)).UseInVariation And Not MyST(N).UseMultipleCodes Then
                            Su_Reduce = MOD_SoilCodes.SoilCodes(MyST(N).SoilCode_Index).S(MyST(N).SoilCode_Case).F_Su
                            C_Reduce = MOD_SoilCodes.SoilCodes(MyST(N).SoilCode_Index).S(MyST(N).SoilCode_Case).F_C
                            Fr_Reduce = MOD_SoilCodes.SoilCodes(MyST(N).SoilCode_Index).S(MyST(N).SoilCode_Case).F_Fr
                            Phi_Skin = Math.Atan(Math.Tan(MODsoils.Soils(MyB.Layers(I)).FR * Math.PI / 180.0) / Fr_Reduce)
                        ElseIf MySoils(MyB.Layers(I)).UseInVariation And MyST(N).UseMultipleCodes Then
                            Su_Reduce = UserSoilCode1.S(0).F_Su
                            C_Reduce = UserSoilCode1.S(0).F_C
                            Fr_Reduce = UserSoilCode1.S(0).F_Fr
                            Phi_Skin = Math.Atan(Math.Tan(MODsoils.Soils(MyB.Layers(I)).FR * Math.PI / 180.0) / Fr_Reduce)
                        Else
                            Phi_Skin = MySoils(MyB.Layers(I)).FR * Math.PI / 180.0
                            c_skin = MySoils(MyB.Layers(I)).c / Conva
                        End If
                        If MySoils(MyB.Layers(I)).IsClay Then
                            MyW.SpLJ(J).IsClay = True
                            MyW.SpRJ(J).IsClay = True
                            Select Case CInt(MyST(N).UndrainedAnalysis)
                                Case 0
                                    c_skin /= C_Reduce
                                Case 1
                                    Phi_Skin = 0.0
                                    c_skin = MySoils(MyB.Layers(I)).Su / (Su_Reduce * Conva)
                                Case 2 'intial short term - long term
                                    If MySoils(MyB.Layers(I)).IsUndrained = True Then
                                        c_skin = MySoils(MyB.Layers(I)).Su / (Su_Reduce * Conva)
                                        Phi_Skin = 0.0
                                    Else
                                        c_skin /= C_Reduce
                                    End If
                            End Select
                        Else
                            c_skin /= C_Reduce
                            MyW.SpLJ(J).IsClay = False
                            MyW.SpRJ(J).IsClay = False
                        End If
                        ' A failure writing Fr(N) is caught and ignored, and the c and right-side
                        ' writes that follow still run.
                        Try
                            MyW.SpLJ(J).Fr(N) = Phi_Skin
                        Catch ex As Exception
                            N = N
                        End Try

                        MyW.SpLJ(J).c(N) = c_skin
                        MyW.SpRJ(J).Fr(N) = Phi_Skin
                        MyW.SpRJ(J).c(N) = c_skin

                    Next N

                    ' Properties that do not vary by stage, for the J ends; nPoissonJ is set here
                    ' and nPoissonI in the second pass.
                    MyW.SpLJ(J).nSOIL = MyB.Layers(I)
                    MyW.SpLJ(J).gT = MySoils(MyB.Layers(I)).gt / Conva
                    MyW.SpLJ(J).gD = MySoils(MyB.Layers(I)).gd / Conva
                    MyW.SpLJ(J).e50 = MySoils(MyB.Layers(I)).e50 / 100
                    MyW.SpLJ(J).k = MySoils(MyB.Layers(I)).kReese / Conva * Convb
                    MyW.SpLJ(J).OCR(0) = MyB.OCR(I)
                    MyW.SpLJ(J).Ko = MyB.Ko(I)
                    MyW.SpLJ(J).fDM7 = MySoils(MyB.Layers(I)).f
                    MyW.SpLJ(J).Kx = MySoils(MyB.Layers(I)).Kx

                    MyW.SpRJ(J).nSOIL = MyB.Layers(I)
                    MyW.SpRJ(J).gT = MyW.SpLJ(J).gT
                    MyW.SpRJ(J).gD = MyW.SpLJ(J).gD
                    MyW.SpRJ(J).e50 = MyW.SpLJ(J).e50
                    MyW.SpRJ(J).k = MyW.SpLJ(J).k
                    MyW.SpRJ(J).OCR(0) = MyB.OCR(I)
                    MyW.SpRJ(J).Ko = MyB.Ko(I)
                    'poisson's ratio
                    MyW.nPoissonJ(J) = MySoils(MyB.Layers(I)).v
                    MyW.SpRJ(J).fDM7 = MySoils(MyB.Layers(I)).f
                    MyW.SpRJ(J).Kx = MySoils(MyB.Layers(I)).Kx


                Next J

                ' Second pass: the same search for the I-end springs, restarting at layer 1.
                I = 1
                For J = 0 To MyW.Nd
                    If (I + 1) <= M Then
                        If MyW.EL(J) < MyB.EL(I) And MyW.EL(J) >= MyB.EL(I + 1) Then
                            I = I
                        End If
                        Do While (I + 1) <= M AndAlso MyW.EL(J) < MyB.EL(I + 1) 'set the current layer for the wall point J
                            I = I + 1
                        Loop
                    End If
                    I = Math.Min(I, M)

                    MyW.SpLI(J).SoilIndex = MyB.Layers(I)
                    MyW.SpRI(J).SoilIndex = MyB.Layers(I)
                    MyW.SpLI(J).LayerIndex = I
                    MyW.SpRI(J).LayerIndex = I
                    If MySoils(MyB.Layers(I)).IsClay = False Then
                        MyW.SpLI(J).InitialUndrained = False
                        MyW.SpRI(J).InitialUndrained = False
                    Else
                        MyW.SpLI(J).InitialUndrained = MySoils(MyB.Layers(I)).IsUndrained
                        MyW.SpRI(J).InitialUndrained = MySoils(MyB.Layers(I)).IsUndrained
                    End If


                    For N = 0 To NumStages
                        Su_Reduce = 1.0
                        C_Reduce = 1.0
                        Fr_Reduce = 1.0
                        c_skin = MySoils(MyB.Layers(I)).c / Conva

                        If MyST(N).SoilCode_Use And MySoils(MyB.Layers(I)).UseInVariation And Not MyST(N).UseMultipleCodes Then
                            Su_Reduce = MOD_SoilCodes.SoilCodes(MyST(N).SoilCode_Index).S(MyST(N).SoilCode_Case).F_Su
                            C_Reduce = MOD_SoilCodes.SoilCodes(MyST(N).SoilCode_Index).S(MyST(N).SoilCode_Case).F_C
                            Fr_Reduce = MOD_SoilCodes.SoilCodes(MyST(N).SoilCode_Index).S(MyST(N).SoilCode_Case).F_Fr
                            Phi_Skin = Math.Atan(Math.Tan(MODsoils.Soils(MyB.Layers(I)).FR * Math.PI / 180.0) / Fr_Reduce)
                        ElseIf MySoils(MyB.Layers(I)).UseInVariation And MyST(N).UseMultipleCodes Then
                            Su_Reduce = UserSoilCode1.S(0).F_Su
                            C_Reduce = UserSoilCode1.S(0).F_C

                            Fr_Reduce = UserSoilCode1.S(0).F_Fr
                            Phi_Skin = Math.Atan(Math.Tan(MODsoils.Soils(MyB.Layers(I)).FR * Math.PI / 180.0) / Fr_Reduce)
                        Else
                            Phi_Skin = MySoils(MyB.Layers(I)).FR * Math.PI / 180.0
                            c_skin = MySoils(MyB.Layers(I)).c / Conva
                        End If

                        If MySoils(MyB.Layers(I)).IsClay Then
                            MyW.SpLI(J).IsClay = True
                            MyW.SpRI(J).IsClay = True
                            Select Case CInt(MyST(N).UndrainedAnalysis)
                                Case 0
                                    c_skin /= C_Reduce
                                Case 1
                                    Phi_Skin = 0.0
                                    c_skin = MySoils(MyB.Layers(I)).Su / (Conva * Su_Reduce)
                                Case 2 'intial short term - long term
                                    If MySoils(MyB.Layers(I)).IsUndrained = True Then
                                        c_skin = MySoils(MyB.Layers(I)).Su / (Conva * Su_Reduce)
                                        Phi_Skin = 0.0
                                    Else
                                        c_skin /= C_Reduce
                                    End If
                            End Select
                        Else
                            c_skin /= C_Reduce
                            MyW.SpLI(J).IsClay = False
                            MyW.SpRI(J).IsClay = False
                        End If
                        MyW.SpLI(J).Fr(N) = Phi_Skin
                        MyW.SpLI(J).c(N) = c_skin
                        MyW.SpRI(J).Fr(N) = Phi_Skin
                        MyW.SpRI(J).c(N) = c_skin
                    Next N

                    MyW.SpLI(J).nSOIL = MyB.Layers(I)
                    MyW.SpLI(J).gT = MySoils(MyB.Layers(I)).gt / Conva
                    MyW.SpLI(J).gD = MySoils(MyB.Layers(I)).gd / Conva
                    MyW.SpLI(J).e50 = MySoils(MyB.Layers(I)).e50 / 100
                    MyW.SpLI(J).k = MySoils(MyB.Layers(I)).kReese / Conva * Convb
                    MyW.SpLI(J).OCR(0) = MyB.OCR(I)
                    MyW.SpLI(J).Ko = MyB.Ko(I)

                    MyW.SpLI(J).fDM7 = MySoils(MyB.Layers(I)).f
                    MyW.SpLI(J).Kx = MySoils(MyB.Layers(I)).Kx

                    MyW.SpRI(J).nSOIL = MyB.Layers(I)
                    MyW.SpRI(J).gT = MyW.SpLI(J).gT
                    MyW.SpRI(J).gD = MyW.SpLI(J).gD
                    MyW.SpRI(J).e50 = MyW.SpLI(J).e50
                    MyW.SpRI(J).k = MyW.SpLI(J).k
                    MyW.SpRI(J).OCR(0) = MyB.OCR(I)
                    MyW.SpRI(J).Ko = MyB.Ko(I)
                    MyW.nPoissonI(J) = MySoils(MyB.Layers(I)).v

                    MyW.SpRI(J).fDM7 = MySoils(MyB.Layers(I)).f
                    MyW.SpRI(J).Kx = MySoils(MyB.Layers(I)).Kx
                Next J
        End Select

        ' Runs whatever the layer count, including when the layer setup was skipped or stopped by
        ' an exception.
        For N = 0 To NumStages

            ' The left side is judged against the last point of SurfaceL and the right side
            ' against the first point of SurfaceR, since J stays 0.
            N1 = MyST(N).SurfaceL.GetUpperBound(0)
            J = 0
            Zw = MyGWT.Z(N)
            ZwExc = MyGWT.Zexc(N)
            If MyGWT.UseCustomSurface(N) = True Then
                ' With a custom water surface, the left level is read at the wall's X and the
                ' excavation-side level at the X of SurfaceR's first point.
                Zw = MyGWT.CustomSurface(N).Y_Surface(MyW.X) 'X location on one side of the surface provide the location of the surface on both sides
                ZwExc = MyGWT.CustomSurface(N).Y_Surface(MyST(N).SurfaceR(0).X) 'X location on one side of the surface provide the location of the surface on both sides
            End If

            For I = 0 To MyW.Nd
                ' When CheckActivationsB is False, this stage's IsActive flags are left as they
                ' were, but submergence is still set below.
                If Not CheckActivationsB Then
                Else
                    If MyW.EL(I) < MyST(N).SurfaceL(N1).Y Then
                        MyW.SpLI(I).IsActive(N) = True
                        MyW.SpLJ(I).IsActive(N) = True ' most springs will be active
                    End If
                    If MyW.EL(I) > MyST(N).SurfaceL(N1).Y Then
                        MyW.SpLI(I).IsActive(N) = False
                        MyW.SpLJ(I).IsActive(N) = False ' must allow free end to the spring
                    End If
                    If MyW.EL(I) = MyST(N).SurfaceL(N1).Y Then
                        MyW.SpLI(I).IsActive(N) = False
                        MyW.SpLJ(I).IsActive(N) = True
                    End If

                    ' Same three-way rule for the right springs, against the first point of
                    ' SurfaceR.
                    If MyW.EL(I) < MyST(N).SurfaceR(J).Y Then
                        MyW.SpRI(I).IsActive(N) = True
                        MyW.SpRJ(I).IsActive(N) = True
                    End If
                    If MyW.EL(I) > MyST(N).SurfaceR(J).Y Then
                        MyW.SpRI(I).IsActive(N) = False
                        MyW.SpRJ(I).IsActive(N) = False
                    End If
                    If MyW.EL(I) = MyST(N).SurfaceR(J).Y Then
                        MyW.SpRI(I).IsActive(N) = False
                        MyW.SpRJ(I).IsActive(N) = True
                    End If
                End If

                ' Flags are cleared first so each stage is judged afresh. The test is strict, so a
                ' node exactly at the water level counts as dry. Left springs use Zw.
                MyW.SpLI(I).IsSubmerged(N) = False
                MyW.SpLJ(I).IsSubmerged(N) = False
                If MyW.EL(I) < Zw Then
                    MyW.SpLI(I).IsSubmerged(N) = True
                    MyW.SpLJ(I).IsSubmerged(N) = True
                End If

                ' Right springs are judged against the excavation-side level ZwExc.
                MyW.SpRI(I).IsSubmerged(N) = False
                MyW.SpRJ(I).IsSubmerged(N) = False
                If MyW.EL(I) < ZwExc Then
                    MyW.SpRI(I).IsSubmerged(N) = True
                    MyW.SpRJ(I).IsSubmerged(N) = True
                End If
            Next I

            ' Runs after this stage's flags are set, so nothing later in this method overwrites
            ' what it changes. Any exception is caught and dropped, so the remaining stages are
            ' still processed.
            Try
                'deactivate all wallsprings above the top of the wall
                DS.WallElements(0).DeactivateWallSpringsAboveCurrentWallTop(N, MyW, DS.WallElements, Windex)
            Catch ex As Exception
                ex = ex

            End Try

        Next N

    End Sub
End Module
