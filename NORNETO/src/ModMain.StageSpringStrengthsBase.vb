Option Strict Off
Option Explicit On
Imports System.Math
Imports VB = Microsoft.VisualBasic
Imports DEEPEX
Imports DEEPEX.Utilities
Imports System.Data.OleDb
Imports System.Drawing.Printing
Imports System.Drawing
Imports NORNETO.MODsoils
Imports NORNETO.ModBorings
Imports NORNETO.MODwater
Imports NORNETO.MODmoment
Imports NORNETO.MOD_SoilCodes
Imports NORNETO.MOD_DesignSections
Imports NORNETO.MOD_WPtypes
Imports NORNETO.MOD_WPtypes.PhysicsLib
Imports NORNETO.MOD00_MAIN_PUB
Partial Module ModMain

#Region "ESDM"

    ''' <summary>
    ''' Chooses the setup by UseCustomLineMode alone: False runs the base routine, True the
    ''' custom-line routine. All other arguments are passed on as they are; the mode flag itself is
    ''' not passed.
    ''' </summary>
    Public Sub SetUp_SoilSpringStrengthsOneStage(ByRef MyN As Integer, ByRef MyB As ModBorings.Boring, ByRef MyW As Wall, ByVal MyST As Stage, ByVal MyGWT As GroundWater, ByRef MySoils As Soil(), ByRef UserSoilCode1 As General_SoilCode, ByRef DS As DesignSection, ByRef Windex As Integer, ByRef UseCustomLineMode As Boolean)
        If UseCustomLineMode = False Then
            Call SetUp_SoilSpringStrengthsOneStage_BASE(MyN, MyB, MyW, MyST, MyGWT, MySoils, UserSoilCode1, DS, Windex)
        Else
            Call SetUp_SoilSpringStrengthsOneStage_CustomLine(MyN, MyB, MyW, MyST, MyGWT, MySoils, UserSoilCode1, DS, Windex)
        End If
    End Sub

    Public Sub SetUp_SoilSpringStrengthsOneStage_BASE(ByRef MyN As Integer,
                                                      ByRef MyB As ModBorings.Boring,
                                                      ByRef MyW As Wall,
                                                      ByVal MyST As Stage,
                                                      ByVal MyGWT As GroundWater,
                                                      ByRef MySoils As Soil(), ByRef UserSoilCode1 As General_SoilCode, ByRef DS As DesignSection, ByRef Windex As Integer)
        Dim i, n1, n2 As Integer
        Dim n As Integer = 1
        n2 = MyB.NLayers  'number of soil layers
        ' n1 is the stage index for every per-stage array below (Fr, c, IsActive, IsSubmerged).
        n1 = MyN  'number of stages

        Dim F_c, F_su, F_fr As Double
        Dim phi, Su As Double
        F_su = 1
        F_c = 1
        F_fr = 1

        ' These defaults are replaced just below, so the project's ConvC and ConvLD always set the
        ' units.
        Dim ConvCoh As Double = 1000.0
        Dim ConvLD As Double = 12.0 * 12.0
        Dim zwtL As Double
        Dim zwtR As Double

        ' Dividing by ConvCoh is the same as multiplying by ConvC. Spring stiffness k is scaled by
        ' ConvC and also by ConvLD squared, e.g. ConvLD = 12 adds a factor of 144.
        ConvCoh = 1.0 / DS.ProjectInfo.ConvC
        ConvLD = DS.ProjectInfo.ConvLD ^ 2

        '*************FIND SOIL PROPERTIES****************
        Select Case n2
            Case 1
                ' With a single layer, n stays 1, so every node reads the same soil. An exception
                ' shows a message box and leaves nodes after the failing one unchanged. The rest
                ' of the routine still runs.
                Try
                    For i = 0 To MyW.Nd
                        ' The factors are reset to 1 for each node, so a node with no code applied
                        ' is divided by 1 further down.
                        F_C = 1.0
                        F_su = 1.0
                        F_fr = 1.0
                        Su = MySoils(MyB.Layers(n)).c / ConvCoh

                        ' Stage-wide code: the factors come from the global SoilCodes table at the
                        ' stage's code index and case. They apply only to soils flagged
                        ' UseInVariation.
                        If MyST.SoilCode_Use = True And MySoils(MyB.Layers(n)).UseInVariation = True And MyST.UseMultipleCodes = False Then

                            F_su = SoilCodes(MyST.SoilCode_Index).S(MyST.SoilCode_Case).F_Su
                            F_C = SoilCodes(MyST.SoilCode_Index).S(MyST.SoilCode_Case).F_C
                            F_fr = SoilCodes(MyST.SoilCode_Index).S(MyST.SoilCode_Case).F_Fr
                            ' Friction is factored on its tangent, not on the angle. FR = 30
                            ' degrees with F_fr = 1.25 gives atan(0.577 / 1.25) = atan(0.462),
                            ' about 24.8 degrees or 0.433 radians. The angle is read from the
                            ' global Soils array, indexed by the same layer number as MySoils.
                            phi = Math.Atan(Math.Tan(Soils(MyB.Layers(n)).FR * PI / 180.0) / F_fr)

                        ElseIf MySoils(MyB.Layers(n)).UseInVariation = True And MyST.UseMultipleCodes = True Then

                            ' Multiple-codes mode takes its factors from the first entry of
                            ' UserSoilCode1. It does not test SoilCode_Use, so it applies even
                            ' when the stage's code flag is off, as long as the soil is flagged
                            ' UseInVariation.
                            F_su = UserSoilCode1.S(0).F_Su
                            F_C = UserSoilCode1.S(0).F_C
                            F_fr = UserSoilCode1.S(0).F_Fr
                            phi = Math.Atan(Math.Tan(Soils(MyB.Layers(n)).FR * PI / 180.0) / F_fr)

                        Else
                            ' Without a code, the angle is only converted to radians and all three
                            ' factors stay 1, so the later divisions leave c unchanged.
                            phi = MySoils(MyB.Layers(n)).FR * PI / 180.0
                            Su = MySoils(MyB.Layers(n)).c / ConvCoh

                        End If

                        ' Only clays can start undrained. Non-clay springs are set to drained
                        ' whatever the soil's IsUndrained says.
                        If MySoils(MyB.Layers(n)).IsClay = False Then
                            MyW.SpLI(i).InitialUndrained = False
                            MyW.SpRI(i).InitialUndrained = False
                            MyW.SpLJ(i).InitialUndrained = False
                            MyW.SpRJ(i).InitialUndrained = False
                        Else
                            MyW.SpLI(i).InitialUndrained = MySoils(MyB.Layers(n)).IsUndrained
                            MyW.SpRI(i).InitialUndrained = MySoils(MyB.Layers(n)).IsUndrained
                            MyW.SpLJ(i).InitialUndrained = MySoils(MyB.Layers(n)).IsUndrained
                            MyW.SpRJ(i).InitialUndrained = MySoils(MyB.Layers(n)).IsUndrained
                        End If

                        If MySoils(MyB.Layers(n)).IsClay = True Then
                            MyW.SpLI(i).IsClay = True
                            MyW.SpLJ(i).IsClay = True
                            MyW.SpRI(i).IsClay = True
                            MyW.SpRJ(i).IsClay = True
                            ' Case 0 keeps phi and divides c by F_c. Case 1 sets phi to 0 and uses
                            ' Su / F_su for every clay. Case 2 does that only for undrained clay
                            ' and divides c of other clays by F_c, as case 0 does. Any other value
                            ' leaves c unfactored.
                            Select Case MyST.UndrainedAnalysis

                                Case 0 'c-phi
                                    Su = Su / F_c
                                Case 1 'pure clay
                                    phi = 0.0
                                    ' The pure-clay and undrained-clay cases take strength from
                                    ' the soil's Su field, not its c field. In those cases the
                                    ' clay's c is never used.
                                    Su = MySoils(MyB.Layers(n)).Su / (ConvCoh * F_su)
                                Case 2 ' soil code but only for undrained soil
                                    If MySoils(MyB.Layers(n)).IsUndrained = True Then
                                        Su = MySoils(MyB.Layers(n)).Su / (ConvCoh * F_su)
                                        phi = 0.0
                                    Else
                                        Su = Su / F_c
                                    End If
                            End Select

                        Else
                            ' Non-clay soil always follows the c-phi rule and divides c by F_c.
                            ' When no code applies, F_c is 1 and c is unchanged.
                            Su = Su / F_c
                            MyW.SpLI(i).IsClay = False
                            MyW.SpLJ(i).IsClay = False
                            MyW.SpRI(i).IsClay = False
                            MyW.SpRJ(i).IsClay = False
                        End If

                        MyW.SpLI(i).nSOIL = MyB.Layers(n)
                        ' Only Fr and c are stored per stage. nSOIL, unit weights, e50, k, OCR(0),
                        ' Ko, fDM7 and Kx have no stage index, so each stage's call overwrites
                        ' them.
                        MyW.SpLI(i).Fr(n1) = phi
                        MyW.SpLI(i).c(n1) = Su

                        MyW.SpLJ(i).Fr(n1) = phi
                        MyW.SpLJ(i).c(n1) = Su

                        MyW.SpRJ(i).Fr(n1) = phi
                        MyW.SpRJ(i).c(n1) = Su

                        MyW.SpRI(i).Fr(n1) = phi
                        MyW.SpRI(i).c(n1) = Su

                        ' Total and other unit weights use the same conversion as cohesion, i.e.
                        ' they are multiplied by ConvC.
                        MyW.SpLI(i).gT = MySoils(MyB.Layers(n)).gt / ConvCoh
                        MyW.SpLI(i).gD = MySoils(MyB.Layers(n)).gd / ConvCoh
                        ' e50 is stored divided by 100, e.g. 1.0 becomes 0.01.
                        MyW.SpLI(i).e50 = MySoils(MyB.Layers(n)).e50 / 100.0
                        ' Example: kReese = 10, ConvC = 1 and ConvLD = 12 give k = 10 * 1 * 144 =
                        ' 1440.
                        MyW.SpLI(i).k = (MySoils(MyB.Layers(n)).kReese / ConvCoh) * ConvLD
                        MyW.SpLI(i).OCR(0) = MyB.OCR(n)
                        MyW.SpLI(i).Ko = MyB.Ko(n)

                        MyW.SpLJ(i).nSOIL = MyB.Layers(n)
                        MyW.SpLJ(i).gT = MyW.SpLI(i).gT
                        MyW.SpLJ(i).gD = MyW.SpLI(i).gD
                        MyW.SpLJ(i).e50 = MyW.SpLI(i).e50
                        MyW.SpLJ(i).k = MyW.SpLI(i).k
                        MyW.SpLJ(i).OCR(0) = MyB.OCR(n)
                        MyW.SpLJ(i).Ko = MyW.SpLI(i).Ko

                        MyW.SpRJ(i).nSOIL = MyB.Layers(n)
                        MyW.SpRJ(i).gT = MyW.SpLI(i).gT
                        MyW.SpRJ(i).gD = MyW.SpLI(i).gD
                        MyW.SpRJ(i).e50 = MyW.SpLI(i).e50
                        MyW.SpRJ(i).k = MyW.SpLI(i).k
                        MyW.SpRJ(i).OCR(0) = MyB.OCR(n)
                        MyW.SpRJ(i).Ko = MyW.SpLI(i).Ko

                        MyW.SpRI(i).nSOIL = MyB.Layers(n)
                        MyW.SpRI(i).gT = MyW.SpLI(i).gT
                        MyW.SpRI(i).gD = MyW.SpLI(i).gD
                        MyW.SpRI(i).e50 = MyW.SpLI(i).e50
                        MyW.SpRI(i).k = MyW.SpLI(i).k
                        MyW.SpRI(i).OCR(0) = MyB.OCR(n)
                        MyW.SpRI(i).Ko = MyW.SpLI(i).Ko


                        MyW.nPoissonI(i) = MySoils(MyB.Layers(n)).v
                        MyW.nPoissonJ(i) = MySoils(MyB.Layers(n)).v

                        MyW.SpRI(i).fDM7 = MySoils(MyB.Layers(n)).f
                        MyW.SpRJ(i).fDM7 = MySoils(MyB.Layers(n)).f
                        MyW.SpLI(i).fDM7 = MySoils(MyB.Layers(n)).f
                        MyW.SpLJ(i).fDM7 = MySoils(MyB.Layers(n)).f

                        ' Kx is set only on the two left springs here. The multi-layer branch also
                        ' sets it on the right springs.
                        MyW.SpLI(i).Kx = MySoils(MyB.Layers(n)).Kx
                        MyW.SpLJ(i).Kx = MySoils(MyB.Layers(n)).Kx
                    Next i
                Catch ex As Exception
                    MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "ERROR: Passing Soil Spring Properties")
                End Try


            ' Each pass starts at layer 1 and only moves deeper, so nodes must be visited in order
            ' of falling elevation. The boring layer tops MyB.EL must also fall with n. A node
            ' higher than the one before it keeps the deeper layer. Unlike the single-layer case,
            ' errors in this branch are not caught.
            Case Is > 1
                'SETUP L1 soils
                n = 1
                For i = 0 To MyW.Nd
                    If (n + 1) <= n2 Then
                        If MyW.EL(i) < (MyB.EL(n)) And MyW.EL(i) > MyB.EL(n + 1) Then
                            n = n
                        End If

                        Do While n + 1 <= n2 AndAlso MyW.EL(i) <= (MyB.EL(n + 1))
                            n = n + 1
                        Loop
                    End If
                    ' The loop test already keeps n at or below n2; Min bounds the layer index
                    ' once more before it is used.
                    n = Math.Min(n, n2)
                    F_C = 1.0
                    F_su = 1.0
                    F_fr = 1.0
                    Su = MySoils(MyB.Layers(n)).c / ConvCoh

                    ' Factor choice and the clay rules follow the single-layer branch. This pass
                    ' writes only SpLJ, SpRJ and nPoissonJ, including their InitialUndrained and
                    ' IsClay flags.
                    If MyST.SoilCode_Use = True And MySoils(MyB.Layers(n)).UseInVariation = True And MyST.UseMultipleCodes = False Then

                        F_su = SoilCodes(MyST.SoilCode_Index).S(MyST.SoilCode_Case).F_Su
                        F_C = SoilCodes(MyST.SoilCode_Index).S(MyST.SoilCode_Case).F_C
                        F_fr = SoilCodes(MyST.SoilCode_Index).S(MyST.SoilCode_Case).F_Fr
                        phi = Math.Atan(Math.Tan(Soils(MyB.Layers(n)).FR * PI / 180.0) / F_fr)

                    ElseIf MySoils(MyB.Layers(n)).UseInVariation = True And MyST.UseMultipleCodes = True Then

                        F_su = UserSoilCode1.S(0).F_Su
                        F_C = UserSoilCode1.S(0).F_C
                        F_fr = UserSoilCode1.S(0).F_Fr
                        phi = Math.Atan(Math.Tan(Soils(MyB.Layers(n)).FR * PI / 180.0) / F_fr)

                    Else
                        phi = MySoils(MyB.Layers(n)).FR * PI / 180.0
                        Su = MySoils(MyB.Layers(n)).c / ConvCoh

                    End If

                    If MySoils(MyB.Layers(n)).IsClay = False Then
                        MyW.SpLJ(i).InitialUndrained = False
                        MyW.SpRJ(i).InitialUndrained = False
                    Else
                        MyW.SpLJ(i).InitialUndrained = MySoils(MyB.Layers(n)).IsUndrained
                        MyW.SpRJ(i).InitialUndrained = MySoils(MyB.Layers(n)).IsUndrained
                    End If

                    If MySoils(MyB.Layers(n)).IsClay = True Then
                        MyW.SpLJ(i).IsClay = True
                        MyW.SpRJ(i).IsClay = True
                        Select Case MyST.UndrainedAnalysis

                            Case 0 'c-phi
                                Su = Su / F_c
                            Case 1 'pure clay
                                phi = 0.0
                                Su = MySoils(MyB.Layers(n)).Su / (F_Su * ConvCoh)
                            Case 2 ' soil code but only for undrained soil
                                If MySoils(MyB.Layers(n)).IsUndrained = True Then
                                    Su = MySoils(MyB.Layers(n)).Su / (F_Su * ConvCoh)
                                    phi = 0.0
                                Else
                                    Su = Su / F_c
                                End If
                        End Select
                    Else
                        Su = Su / F_c
                        MyW.SpLJ(i).IsClay = False
                        MyW.SpRJ(i).IsClay = False
                    End If

                    MyW.SpLJ(i).Fr(n1) = phi
                    MyW.SpLJ(i).c(n1) = Su

                    MyW.SpRJ(i).Fr(n1) = phi
                    MyW.SpRJ(i).c(n1) = Su

                    MyW.SpLJ(i).nSOIL = MyB.Layers(n)
                    MyW.SpLJ(i).gT = MySoils(MyB.Layers(n)).gt / ConvCoh
                    MyW.SpLJ(i).gD = MySoils(MyB.Layers(n)).gd / ConvCoh
                    MyW.SpLJ(i).e50 = MySoils(MyB.Layers(n)).e50 / 100.0

                    MyW.SpLJ(i).k = (MySoils(MyB.Layers(n)).kReese / ConvCoh) * ConvLD

                    MyW.SpLJ(i).OCR(0) = MyB.OCR(n)
                    MyW.SpLJ(i).Ko = MyB.Ko(n)

                    MyW.SpLJ(i).fDM7 = MySoils(MyB.Layers(n)).f

                    MyW.SpLJ(i).Kx = MySoils(MyB.Layers(n)).Kx

                    MyW.SpRJ(i).nSOIL = MyB.Layers(n)
                    MyW.SpRJ(i).gT = MyW.SpLJ(i).gT
                    MyW.SpRJ(i).gD = MyW.SpLJ(i).gD
                    MyW.SpRJ(i).e50 = MyW.SpLJ(i).e50
                    MyW.SpRJ(i).k = MyW.SpLJ(i).k
                    MyW.SpRJ(i).OCR(0) = MyB.OCR(n)
                    MyW.SpRJ(i).Ko = MyB.Ko(n)

                    MyW.nPoissonJ(i) = MySoils(MyB.Layers(n)).v

                    MyW.SpRJ(i).fDM7 = MySoils(MyB.Layers(n)).f
                    MyW.SpRJ(i).Kx = MySoils(MyB.Layers(n)).Kx
                Next i


                'SETUP L2 soils/springs
                n = 1
                For i = 0 To MyW.Nd
                    If (n + 1) <= n2 Then
                        If MyW.EL(i) < MyB.EL(n) And MyW.EL(i) >= MyB.EL(n + 1) Then
                            n = n
                        End If

                        Do While n + 1 <= n2 AndAlso MyW.EL(i) < MyB.EL(n + 1)
                            n = n + 1

                        Loop
                    End If
                    n = Math.Min(n, n2)
                    F_C = 1.0
                    F_su = 1.0
                    F_fr = 1.0
                    Su = MySoils(MyB.Layers(n)).c / ConvCoh

                    ' The same factor rules and clay rules apply again. This pass writes SpLI,
                    ' SpRI and nPoissonI, so after both passes every node has all four sets
                    ' filled.
                    If MyST.SoilCode_Use = True And MySoils(MyB.Layers(n)).UseInVariation = True And MyST.UseMultipleCodes = False Then

                        F_su = SoilCodes(MyST.SoilCode_Index).S(MyST.SoilCode_Case).F_Su
                        F_C = SoilCodes(MyST.SoilCode_Index).S(MyST.SoilCode_Case).F_C
                        F_fr = SoilCodes(MyST.SoilCode_Index).S(MyST.SoilCode_Case).F_Fr
                        phi = Math.Atan(Math.Tan(Soils(MyB.Layers(n)).FR * PI / 180.0) / F_fr)

                    ElseIf MySoils(MyB.Layers(n)).UseInVariation = True And MyST.UseMultipleCodes = True Then

                        F_su = UserSoilCode1.S(0).F_Su
                        F_C = UserSoilCode1.S(0).F_C
                        F_fr = UserSoilCode1.S(0).F_Fr
                        phi = Math.Atan(Math.Tan(Soils(MyB.Layers(n)).FR * PI / 180.0) / F_fr)

                    Else
                        phi = MySoils(MyB.Layers(n)).FR * PI / 180.0
                        Su = MySoils(MyB.Layers(n)).c / ConvCoh

                    End If

                    If MySoils(MyB.Layers(n)).IsClay = False Then
                        MyW.SpLI(i).InitialUndrained = False
                        MyW.SpRI(i).InitialUndrained = False
                    Else
                        MyW.SpLI(i).InitialUndrained = MySoils(MyB.Layers(n)).IsUndrained
                        MyW.SpRI(i).InitialUndrained = MySoils(MyB.Layers(n)).IsUndrained
                    End If

                    If MySoils(MyB.Layers(n)).IsClay = True Then
                        MyW.SpLI(i).IsClay = True
                        MyW.SpRI(i).IsClay = True
                        Select Case MyST.UndrainedAnalysis

                            Case 0 'c-phi
                                Su = Su / F_c
                            Case 1 'pure clay
                                phi = 0.0
                                Su = MySoils(MyB.Layers(n)).Su / (ConvCoh * F_su)
                            Case 2 ' soil code but only for undrained soil
                                If MySoils(MyB.Layers(n)).IsUndrained = True Then
                                    Su = MySoils(MyB.Layers(n)).Su / (ConvCoh * F_su)
                                    phi = 0.0
                                Else
                                    Su = Su / F_c
                                End If
                        End Select

                    Else
                        Su = Su / F_c
                        MyW.SpLI(i).IsClay = False
                        MyW.SpRI(i).IsClay = False
                    End If

                    MyW.SpLI(i).Fr(n1) = phi
                    MyW.SpLI(i).c(n1) = Su

                    MyW.SpRI(i).Fr(n1) = phi
                    MyW.SpRI(i).c(n1) = Su

                    MyW.SpLI(i).nSOIL = MyB.Layers(n)
                    MyW.SpLI(i).gT = MySoils(MyB.Layers(n)).gt / ConvCoh
                    MyW.SpLI(i).gD = MySoils(MyB.Layers(n)).gd / ConvCoh
                    MyW.SpLI(i).e50 = MySoils(MyB.Layers(n)).e50 / 100.0
                    MyW.SpLI(i).k = (MySoils(MyB.Layers(n)).kReese / ConvCoh) * ConvLD
                    MyW.SpLI(i).OCR(0) = MyB.OCR(n)
                    MyW.SpLI(i).Ko = MyB.Ko(n)

                    MyW.SpLI(i).fDM7 = MySoils(MyB.Layers(n)).f

                    MyW.SpLI(i).Kx = MySoils(MyB.Layers(n)).Kx

                    MyW.SpRI(i).nSOIL = MyB.Layers(n)
                    MyW.SpRI(i).gT = MyW.SpLI(i).gT
                    MyW.SpRI(i).gD = MyW.SpLI(i).gD
                    MyW.SpRI(i).e50 = MyW.SpLI(i).e50
                    MyW.SpRI(i).k = MyW.SpLI(i).k
                    MyW.SpRI(i).OCR(0) = MyB.OCR(n)
                    MyW.SpRI(i).Ko = MyB.Ko(n)

                    MyW.nPoissonI(i) = MySoils(MyB.Layers(n)).v

                    MyW.SpRI(i).fDM7 = MySoils(MyB.Layers(n)).f

                    MyW.SpRI(i).Kx = MySoils(MyB.Layers(n)).Kx
                Next i

        End Select
        '***************CHECK FOR SURFACE OF WATER/CLAY/LOWERSURFACE


        Dim n4 As Integer = MyST.SurfaceL.GetUpperBound(0)
        ' The left side is tested against the Y of the last SurfaceL point. The right side is
        ' tested against the Y of the first SurfaceR point.
        Dim n5 As Integer = 0
        ' Water levels are per stage: Z for the left side and Zexc for the right side.
        zwtL = MyGWT.Z(n1)
        zwtR = MyGWT.Zexc(n1)
        ' With a custom water surface for this stage, the level is read from that surface instead.
        ' The left level is taken at the wall's X and the right level at the X of the first
        ' right-surface point.
        If (MyGWT.UseCustomSurface(n1) = True) Then
            zwtL = MyGWT.CustomSurface(n1).Y_Surface(MyW.X)
            zwtR = MyGWT.CustomSurface(n1).Y_Surface(MyST.SurfaceR(0).X)
        End If
        ' A spring is active below the surface and inactive above it. Exactly at the surface, only
        ' the J spring is active: with the left surface at -5, a node at -5 gets SpLI off and SpLJ
        ' on.
        For i = 0 To MyW.Nd
            'LEFT SIDE
            '********************************************
            If MyW.EL(i) < MyST.SurfaceL(n4).Y Then
                MyW.SpLI(i).IsActive(n1) = True
                MyW.SpLJ(i).IsActive(n1) = True
            End If
            If MyW.EL(i) > MyST.SurfaceL(n4).Y Then
                MyW.SpLI(i).IsActive(n1) = False
                MyW.SpLJ(i).IsActive(n1) = False
            End If
            If MyW.EL(i) = MyST.SurfaceL(n4).Y Then
                MyW.SpLI(i).IsActive(n1) = False
                MyW.SpLJ(i).IsActive(n1) = True
            End If
            'RIGHT
            '********************************************

            If MyW.EL(i) < MyST.SurfaceR(n5).Y Then
                MyW.SpRI(i).IsActive(n1) = True
                MyW.SpRJ(i).IsActive(n1) = True
            End If
            If MyW.EL(i) > MyST.SurfaceR(n5).Y Then
                MyW.SpRI(i).IsActive(n1) = False
                MyW.SpRJ(i).IsActive(n1) = False
            End If
            If MyW.EL(i) = MyST.SurfaceR(n5).Y Then
                MyW.SpRI(i).IsActive(n1) = False
                MyW.SpRJ(i).IsActive(n1) = True
            End If

            'LEFT SIDE
            '********************************************
            MyW.SpLI(i).IsSubmerged(n1) = False
            ' Submerged flags are cleared first, so no value from an earlier call for this stage
            ' survives. A node exactly at the water level counts as not submerged. Example: water
            ' at -3 and node at -3 leave both flags False.
            MyW.SpLJ(i).IsSubmerged(n1) = False
            If MyW.EL(i) < zwtL Then
                MyW.SpLI(i).IsSubmerged(n1) = True
                MyW.SpLJ(i).IsSubmerged(n1) = True
            End If

            'RIGHT
            '********************************************
            MyW.SpRI(i).IsSubmerged(n1) = False
            MyW.SpRJ(i).IsSubmerged(n1) = False
            ' The right side uses its own level. A node can be submerged on one face of the wall
            ' and dry on the other when zwtL and zwtR differ.
            If MyW.EL(i) < zwtR Then
                MyW.SpRI(i).IsSubmerged(n1) = True
                MyW.SpRJ(i).IsSubmerged(n1) = True
            End If

        Next i


        ' This call runs after all flags above are set, so any spring it turns off stays off for
        ' this stage. Any exception it throws is ignored, and the flags stay as set above.
        Try
            DS.WallElements(0).DeactivateWallSpringsAboveCurrentWallTop(n1, MyW, DS.WallElements, Windex)
        Catch ex As Exception

        End Try

    End Sub

#End Region

End Module
