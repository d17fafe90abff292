' Prepares the per-stage soil springs on both sides of a retaining wall. Each wall node i carries
' four springs: SpLI and SpLJ on the left, SpRI and SpRJ on the right, and each spring holds
' arrays indexed by stage number. ReSet_PoissonVALS assigns each node the Poisson's ratio of the
' boring layer it lies in and sets the stage flags. Activate_Springs sets one stage's flags and
' widths, SV_Springs copies vertical stresses, SetUp_SoilSprings_AtRest turns those into at-rest
' stresses, and Reset_SoilSprings builds starting reactions from them. Redim_WallSoilSprings must
' first size the stage arrays to cover every stage index used.
Option Explicit On
Option Strict Off

Imports System
Imports System.Math
Imports NORNETO.ModMain

Partial Module ModMain


    ''' <summary>
    ''' Finds the boring layer for every wall node and writes that layer's Poisson's ratio v into
    ''' nPoissonI and nPoissonJ, then sets IsActive for every stage from that stage's ground
    ''' surfaces. MyB.Layers(n) maps layer number n to an index into MySoils, and MyB.EL(n) is
    ''' compared as the top of layer n. The nPoisson arrays and each spring's IsActive array must
    ''' already span 0..Nd and every stage index in MyST.
    ''' </summary>
    Public Sub ReSet_PoissonVALS(MyB As ModBorings.Boring, ByRef MyW As Wall, MyST() As Stage, MyGWT As MODwater.GroundWater, ByRef MySoils() As MODsoils.Soil, ByRef MyI As MODprojectInfo.ProjectInformation)
        Dim i, s, d, NL, n As Integer
        Dim SurfNY, SurfNYR As Integer
        Dim MyDepth As Double
        Dim ucsRef, ucsMod As Double
        Dim ufrRef, ufrMod As Double
        Dim defZ As Double  'distance below deformation ht
        Dim defHt As Double
        '---
        Dim MySu As Double
        Dim MyFr As Double
        Dim MyC As Double
        Dim MyCode As Integer
        Dim Fcu, Ffi, Fra As Double
        Dim DoUcu As Boolean
        Dim MustUcu As Boolean
        Dim DoUfi As Boolean
        Dim ufr As Double
        Dim ucsUcu As Double
        Dim ufrUfi As Double
        Dim ucsNotUcu As Double
        Dim ufrFopt2 As Double
        '---
        Dim currentStgIndex As Integer
        '---
        Dim ucsOPT3 As Double
        Dim ucsFirstStageVal As Double
        Dim ucsNotfirstStageVal As Double
        Dim ufrFirstStageVal As Double
        Dim ufrNotFirstStageVal As Double
        '--- fill in soil Layer number along wall
        'determine which layer that any given wall point is located in
        NL = MyB.Nlayers

        If NL = 1 Then
            For i = 0 To MyW.Nd
                For s = 0 To MyST.GetUpperBound(0)
                    Fcu = 1.0 : Fra = 1.0 : Ffi = 1.0
                    If MyST(s).SoilCode_Use And MySoils(MyB.Layers(1)).UseInVariation Then
                        Fcu = SoilCodes(MyST(s).SoilCode_Index).S(MyST(s).SoilCode_Case).F_C
                        Ffi = SoilCodes(MyST(s).SoilCode_Index).S(MyST(s).SoilCode_Case).F_Su
                        Fra = SoilCodes(MyST(s).SoilCode_Index).S(MyST(s).SoilCode_Case).F_Fr
                        ufr = Atan(Tan(Soils(MyB.Layers(1)).FR * PI / 180) / Fra)
                    Else
                        ufr = MySoils(MyB.Layers(1)).FR * PI / 180
                        ucsMod = MySoils(MyB.Layers(1)).c / MyI.ConvC
                    End If

                    If MySoils(MyB.Layers(1)).IsClay = True Then
                        Select Case MyST(s).UndrainedAnalysis
                            Case UndrainedConditions.DrainedCU
                                ucsMod = ucsMod / Fcu
                            Case UndrainedConditions.UndrainedFSu
                                ufr = 0.0
                                ucsMod = MySoils(MyB.Layers(1)).Su / (MyI.ConvC * Ffi)
                            Case UndrainedConditions.UndrainedBoth
                                If MySoils(MyB.Layers(1)).IsUndrained = True Then
                                    ucsMod = MySoils(MyB.Layers(1)).Su / (MyI.ConvC * Ffi)
                                    ufr = 0.0
                                End If
                        End Select
                    End If

                Next
                MyW.nPoissonI(i) = MySoils(MyB.Layers(1)).v
                MyW.nPoissonJ(i) = MySoils(MyB.Layers(1)).v
            Next
        ElseIf NL > 1 Then
            ' Both passes below keep n between nodes instead of searching from layer 1 each time,
            ' which is why nodes must be ordered top to bottom.
            n = 1
            ' Layers are numbered from 1. n only ever grows, by as many layers as a wall point
            ' has passed, so wall points must run from top to bottom (EL falling).
            For i = 0 To MyW.Nd
                If n + 1 <= NL Then
                    If MyW.EL(i) < MyB.EL(n) And MyW.EL(i) > MyB.EL(n + 1) Then
                        n = n
                    End If
                    ' J pass: a node exactly on a layer top belongs to the lower layer. With tops
                    ' EL(1)=10, EL(2)=5, EL(3)=0, a node at 5 passes 5 <= 5 and takes layer 2,
                    ' then stops because 5 <= 0 fails.
                    Do While n + 1 <= NL AndAlso MyW.EL(i) <= MyB.EL(n + 1)
                        n = n + 1
                    Loop
                End If
                ' n is clamped to NL so MyB.Layers(n) never reads beyond the last layer.
                n = Min(n, NL)


                For s = 0 To MyST.GetUpperBound(0)
                    Fcu = 1.0 : Fra = 1.0 : Ffi = 1.0
                    If MyST(s).SoilCode_Use And MySoils(MyB.Layers(n)).UseInVariation Then
                        Fcu = SoilCodes(MyST(s).SoilCode_Index).S(MyST(s).SoilCode_Case).F_C
                        Ffi = SoilCodes(MyST(s).SoilCode_Index).S(MyST(s).SoilCode_Case).F_Su
                        Fra = SoilCodes(MyST(s).SoilCode_Index).S(MyST(s).SoilCode_Case).F_Fr
                        ufr = Atan(Tan(Soils(MyB.Layers(n)).FR * PI / 180) / Fra)
                    Else
                        ufr = MySoils(MyB.Layers(n)).FR * PI / 180
                        ucsMod = MySoils(MyB.Layers(n)).c / MyI.ConvC
                    End If
                    If MySoils(MyB.Layers(n)).IsClay = True Then
                        Select Case MyST(s).UndrainedAnalysis
                            Case UndrainedConditions.DrainedCU
                                ucsMod = ucsMod / Fcu
                            Case UndrainedConditions.UndrainedFSu
                                ufr = 0.0
                                ucsMod = MySoils(MyB.Layers(n)).Su / (Ffi * MyI.ConvC)
                            Case UndrainedConditions.UndrainedBoth
                                If MySoils(MyB.Layers(n)).IsUndrained = True Then
                                    ucsMod = MySoils(MyB.Layers(n)).Su / (Ffi * MyI.ConvC)
                                    ufr = 0.0
                                End If
                        End Select
                    End If
                Next

                MyW.nPoissonJ(i) = MySoils(MyB.Layers(n)).v
            Next

            ' Do upper springs of I

            n = 1
            For i = 0 To MyW.Nd
                If n + 1 <= NL Then
                    If MyW.EL(i) < MyB.EL(n) And MyW.EL(i) >= MyB.EL(n + 1) Then
                        n = n
                    End If
                    Do While n + 1 <= NL AndAlso MyW.EL(i) < MyB.EL(n + 1)
                        n = n + 1
                    Loop
                End If

                n = Min(n, NL)
                For s = 0 To MyST.GetUpperBound(0)
                    Fcu = 1.0 : Fra = 1.0 : Ffi = 1.0
                    If MyST(s).SoilCode_Use And MySoils(MyB.Layers(n)).UseInVariation Then
                        Fcu = SoilCodes(MyST(s).SoilCode_Index).S(MyST(s).SoilCode_Case).F_C
                        Ffi = SoilCodes(MyST(s).SoilCode_Index).S(MyST(s).SoilCode_Case).F_Su
                        Fra = SoilCodes(MyST(s).SoilCode_Index).S(MyST(s).SoilCode_Case).F_Fr
                        ufr = Atan(Tan(Soils(MyB.Layers(n)).FR * PI / 180) / Fra)
                    Else
                        ufr = MySoils(MyB.Layers(n)).FR * PI / 180
                        ucsMod = MySoils(MyB.Layers(n)).c / MyI.ConvC
                    End If

                    If MySoils(MyB.Layers(n)).IsClay = True Then
                        Select Case MyST(s).UndrainedAnalysis
                            Case UndrainedConditions.DrainedCU
                                ucsMod = ucsMod / Fcu
                            Case UndrainedConditions.UndrainedFSu
                                ufr = 0.0
                                ucsMod = MySoils(MyB.Layers(n)).Su / (MyI.ConvC * Ffi)
                            Case UndrainedConditions.UndrainedBoth
                                If MySoils(MyB.Layers(n)).IsUndrained = True Then
                                    ucsMod = MySoils(MyB.Layers(n)).Su / (MyI.ConvC * Ffi)
                                    ufr = 0.0
                                End If
                        End Select
                    End If

                Next
                MyW.nPoissonI(i) = MySoils(MyB.Layers(n)).v
            Next


        End If

        ' For each stage, the left side is compared with the SurfaceL point at the highest index
        ' and the right side with the SurfaceR point at index 0.
        For s = 0 To MyST.GetUpperBound(0)
            'surf left
            SurfNY = MyST(s).SurfaceL.GetUpperBound(0)
            'surf right
            SurfNYR = 0
            For i = 0 To MyW.Nd

                If MyW.EL(i) < MyST(s).SurfaceL(SurfNY).Y Then
                    MyW.SpLI(i).IsActive(s) = True
                    MyW.SpLJ(i).IsActive(s) = True
                End If

                If MyW.EL(i) > MyST(s).SurfaceL(SurfNY).Y Then
                    MyW.SpLI(i).IsActive(s) = False
                    MyW.SpLJ(i).IsActive(s) = False
                End If

                If MyW.EL(i) = MyST(s).SurfaceL(SurfNY).Y Then
                    MyW.SpLI(i).IsActive(s) = False
                    MyW.SpLJ(i).IsActive(s) = True
                End If

                ' The right side uses the same three-way rule against the right surface elevation.
                If MyW.EL(i) < MyST(s).SurfaceR(SurfNYR).Y Then
                    MyW.SpRI(i).IsActive(s) = True
                    MyW.SpRJ(i).IsActive(s) = True
                End If

                If MyW.EL(i) > MyST(s).SurfaceR(SurfNYR).Y Then
                    MyW.SpRI(i).IsActive(s) = False
                    MyW.SpRJ(i).IsActive(s) = False
                End If

                If MyW.EL(i) = MyST(s).SurfaceR(SurfNYR).Y Then
                    MyW.SpRI(i).IsActive(s) = False
                    MyW.SpRJ(i).IsActive(s) = True
                End If
            Next

        Next
    End Sub


    ''' <summary>
    ''' Sets the at-rest stress of all four springs at stage myN as Sv times that spring's Ko. For
    ''' example, Sv 100 and Ko 0.5 give So 50. Sv must already be filled for this stage by
    ''' SV_Springs, and Ko is not touched here.
    ''' </summary>
    Public Sub SetUp_SoilSprings_AtRest(myN As Integer, ByRef MyW As Wall)
        Dim n, i As Integer
        For i = 0 To MyW.Nd
            MyW.SpLI(i).So(myN) = MyW.SpLI(i).Sv(myN) * MyW.SpLI(i).Ko
            MyW.SpLJ(i).So(myN) = MyW.SpLJ(i).Sv(myN) * MyW.SpLJ(i).Ko
            MyW.SpRI(i).So(myN) = MyW.SpRI(i).Sv(myN) * MyW.SpRI(i).Ko
            MyW.SpRJ(i).So(myN) = MyW.SpRJ(i).Sv(myN) * MyW.SpRJ(i).Ko

        Next

    End Sub


    ''' <summary>
    ''' Returns all four springs of every node at stage MyN to their starting state. Displacement
    ''' and its tracked minimum and maximum are zeroed, and the reaction and its tracked values all
    ''' start from the at-rest force.
    ''' </summary>
    Public Sub Reset_SoilSprings(ByVal MyN As Integer, ByRef MyW As Wall)
        Dim i, n As Integer
        For i = 0 To MyW.Nd
            MyW.SpLI(i).x(MyN) = 0.0
            MyW.SpLI(i).x0(MyN) = 0.0
            MyW.SpLI(i).xMin(MyN) = 0.0
            MyW.SpLI(i).xMax(MyN) = 0.0
            ' The starting reaction is the at-rest stress times the active width bA. For example,
            ' So 50 and bA 2 give R, R0, Rmin and Rmax of 100. So it needs
            ' SetUp_SoilSprings_AtRest and Activate_Springs to have run for this stage first.
            MyW.SpLI(i).R(MyN) = MyW.SpLI(i).So(MyN) * MyW.SpLI(i).bA(MyN)
            MyW.SpLI(i).R0(MyN) = MyW.SpLI(i).R(MyN)
            MyW.SpLI(i).Rmin(MyN) = MyW.SpLI(i).R(MyN)
            MyW.SpLI(i).Rmax(MyN) = MyW.SpLI(i).R(MyN)
            MyW.SpLJ(i).x(MyN) = 0.0
            MyW.SpLJ(i).x0(MyN) = 0.0
            MyW.SpLJ(i).xMin(MyN) = 0.0
            MyW.SpLJ(i).xMax(MyN) = 0.0
            MyW.SpLJ(i).R(MyN) = MyW.SpLJ(i).So(MyN) * MyW.SpLJ(i).bA(MyN)
            MyW.SpLJ(i).R0(MyN) = MyW.SpLJ(i).R(MyN)
            MyW.SpLJ(i).Rmin(MyN) = MyW.SpLJ(i).R(MyN)
            MyW.SpLJ(i).Rmax(MyN) = MyW.SpLJ(i).R(MyN)
            MyW.SpRI(i).x(MyN) = 0.0
            MyW.SpRI(i).x0(MyN) = 0.0
            MyW.SpRI(i).xMin(MyN) = 0.0
            MyW.SpRI(i).xMax(MyN) = 0.0
            MyW.SpRI(i).R(MyN) = MyW.SpRI(i).So(MyN) * MyW.SpRI(i).bA(MyN)
            MyW.SpRI(i).R0(MyN) = MyW.SpRI(i).R(MyN)
            MyW.SpRI(i).Rmin(MyN) = MyW.SpRI(i).R(MyN)
            MyW.SpRI(i).Rmax(MyN) = MyW.SpRI(i).R(MyN)
            MyW.SpRJ(i).x(MyN) = 0.0
            MyW.SpRJ(i).x0(MyN) = 0.0
            MyW.SpRJ(i).xMin(MyN) = 0.0
            MyW.SpRJ(i).xMax(MyN) = 0.0
            MyW.SpRJ(i).R(MyN) = MyW.SpRJ(i).So(MyN) * MyW.SpRJ(i).bA(MyN)
            MyW.SpRJ(i).R0(MyN) = MyW.SpRJ(i).R(MyN)
            MyW.SpRJ(i).Rmin(MyN) = MyW.SpRJ(i).R(MyN)
            MyW.SpRJ(i).Rmax(MyN) = MyW.SpRJ(i).R(MyN)
        Next
    End Sub

    ''' <summary>
    ''' Sets the active flags and widths of every spring for a single stage MyN, using the same
    ''' surface rule as ReSet_PoissonVALS. It then switches off springs at and below the junction
    ''' elevation returned by ReturnActiveWallBottom when that call reports a kicker junction.
    ''' </summary>
    Public Sub Activate_Springs(MyN As Integer, ByRef MyW As Wall, ByRef MyST As Stage, ByRef DS As MOD_DesignSections.DesignSection, ByRef Windex As Integer)
        Dim NysurfL, NysurfR As Integer
        Dim i As Integer
        Dim DR As String

        ' As in ReSet_PoissonVALS, the left side uses the last SurfaceL point and the right side
        ' the first SurfaceR point.
        NysurfL = MyST.SurfaceL.GetUpperBound(0)
        NysurfR = MyST.SurfaceR.GetLowerBound(0)

        Dim IsKickerJunction As Boolean
        Dim JunctionEL As Double
        ' The flag IsKickerJunction starts False and is used below only as it stands after this
        ' call.
        JunctionEL = ReturnActiveWallBottom(MyW, MyN, DS, Windex, IsKickerJunction)


        For i = 0 To MyW.Nd
            If MyW.EL(i) < MyST.SurfaceL(NysurfL).Y Then
                ''' wall tip located below surface and is active
                MyW.SpLI(i).IsActive(MyN) = True
                MyW.SpLJ(i).IsActive(MyN) = True
            ElseIf MyW.EL(i) = MyST.SurfaceL(NysurfL).Y Then
                MyW.SpLI(i).IsActive(MyN) = False
                MyW.SpLJ(i).IsActive(MyN) = True
            Else
                MyW.SpLI(i).IsActive(MyN) = False
                MyW.SpLJ(i).IsActive(MyN) = False
            End If

            If MyW.EL(i) < MyST.SurfaceR(NysurfR).Y Then
                ''' wall tip located below surface and is active
                MyW.SpRI(i).IsActive(MyN) = True
                MyW.SpRJ(i).IsActive(MyN) = True
            ElseIf MyW.EL(i) = MyST.SurfaceR(NysurfR).Y Then
                MyW.SpRI(i).IsActive(MyN) = False
                MyW.SpRJ(i).IsActive(MyN) = True
            Else
                MyW.SpRI(i).IsActive(MyN) = False
                MyW.SpRJ(i).IsActive(MyN) = False
            End If


            ' All three widths (bA, b, bP) of all four springs are set to the wall value S,
            ' whether or not the spring is active.
            MyW.SpLI(i).bA(MyN) = MyW.S
            MyW.SpLI(i).b(MyN) = MyW.S
            MyW.SpLI(i).bP(MyN) = MyW.S
            MyW.SpLJ(i).bA(MyN) = MyW.S
            MyW.SpLJ(i).b(MyN) = MyW.S
            MyW.SpLJ(i).bP(MyN) = MyW.S
            MyW.SpRJ(i).bA(MyN) = MyW.S
            MyW.SpRJ(i).b(MyN) = MyW.S
            MyW.SpRJ(i).bP(MyN) = MyW.S
            MyW.SpRI(i).bA(MyN) = MyW.S
            MyW.SpRI(i).b(MyN) = MyW.S
            MyW.SpRI(i).bP(MyN) = MyW.S

            If IsKickerJunction = True Then
                If MyW.EL(i) < JunctionEL Then
                    MyW.SpLI(i).IsActive(MyN) = False
                    MyW.SpLJ(i).IsActive(MyN) = False
                    MyW.SpRI(i).IsActive(MyN) = False
                    MyW.SpRJ(i).IsActive(MyN) = False
                ElseIf MyW.EL(i) = JunctionEL Then
                    MyW.SpLJ(i).IsActive(MyN) = False
                    MyW.SpRJ(i).IsActive(MyN) = False

                End If
            End If

        Next i
    End Sub



    Public Sub SV_Springs(MyN As Integer, ByRef MyW As Wall)
        Dim i, n As Integer
        n = MyN
        For i = 0 To MyW.Nd

            MyW.SpLI(i).Sv(n) = MyW.SvL(i, n)
            MyW.SpLJ(i).Sv(n) = MyW.SvL(i, n)
            MyW.SpRI(i).Sv(n) = MyW.SvR(i, n)
            MyW.SpRJ(i).Sv(n) = MyW.SvR(i, n)
        Next
    End Sub



    ''' <summary>
    ''' Resizes the stage arrays of all four springs at every node to indices 0..n.
    ''' </summary>
    Public Sub Redim_WallSoilSprings(ByRef MyW As Wall, ByVal n As Integer)
        Dim i As Integer
        For i = 0 To MyW.Nd
            Redim_SoilSpringStages(MyW.SpLI(i), n)
            Redim_SoilSpringStages(MyW.SpLJ(i), n)
            Redim_SoilSpringStages(MyW.SpRI(i), n)
            Redim_SoilSpringStages(MyW.SpRJ(i), n)
        Next
    End Sub


    ''' <summary>
    ''' ReDim Preserve keeps the values already stored at existing stage indices. New entries start
    ''' at the type default: zero for numbers and False for flags. Every array of the spring gets
    ''' the same upper bound n, so any stage index up to n is valid across all of them.
    ''' </summary>
    Public Sub Redim_SoilSpringStages(ByRef S As SoilSpring, ByRef n As Integer)
        ReDim Preserve S.Fr(n)
        ReDim Preserve S.C(n)
        ReDim Preserve S.b(n)
        ReDim Preserve S.bA(n)
        ReDim Preserve S.bP(n)
        ReDim Preserve S.IsActive(n)
        ReDim Preserve S.IsSubmerged(n)
        ReDim Preserve S.R(n)
        ReDim Preserve S.Rmin(n)
        ReDim Preserve S.R0(n)
        ReDim Preserve S.Rmax(n)
        ReDim Preserve S.Sa(n)
        ReDim Preserve S.So(n)
        ReDim Preserve S.Sp(n)
        ReDim Preserve S.Sv(n)
        ReDim Preserve S.tf(n)
        ReDim Preserve S.tfDES(n)
        ReDim Preserve S.tfTension(n)
        ReDim Preserve S.tfTensionDES(n)
        ReDim Preserve S.x(n)
        ReDim Preserve S.x0(n)
        ReDim Preserve S.xMin(n)
        ReDim Preserve S.xMax(n)
        ReDim Preserve S.OCR(n)
    End Sub


End Module
