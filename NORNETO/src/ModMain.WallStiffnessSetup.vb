' Computes the bending stiffness EI of a retaining wall at each node for one stage. It also
' provides helpers that find the node nearest an elevation, measure the excavation height of a
' design section, and resize support result arrays. SetUpWallEI dispatches on WallType to a
' per-type routine that writes column n of the two-dimensional Wall.EI array for nodes 0 to Nd, so
' that array must already be sized. Only the secant routine uses the moments M: it calls
' Ieff_SecantWall per node, which calls ICrack_SecantWall once the moment exceeds the cracking
' moment. When MyU is 2 or more, values are scaled by conversion ratios.
Option Strict Off
Option Explicit On
Imports System.Math
Imports NORNETO.MODprojectInfo
Imports NORNETO.MOD_Excavation
Imports NORNETO.MOD_TSdiagrams
Imports NORNETO.MODrSectionProp
Imports NORNETO.MODbeamAnalysis
Imports NORNETO.MOD_DesignSections
Imports NORNETO.MODpileCapacity
Imports NORNETO.MOD_Pasive
Imports CBIOS4NET
Imports NORNETO.MODcalcSetting
Imports NORNETO.Modueso
Imports NORNETO.MOD_Pipe
Imports NORNETO.ModNails
Imports NORNETO.MOD_RT_WALL
Partial Module ModMain
    ''' <summary>
    ''' Returns the node whose elevation is closest to ELtemp, with EL expected to fall from node 0
    ''' to node Nd; a tie goes to the upper node. With EL(i)=10 and EL(i+1)=9, ELtemp 9.6 gives
    ''' x1=0.4 and x2=0.6 and returns i, while 9.4 returns i+1. An elevation outside the wall
    ''' returns -1.
    ''' </summary>
    Public Function Find_iAtEL(ByRef MyW As Wall, ByVal ELtemp As Double) As Integer


        Dim i As Integer
        Dim x1, x2 As Double
        Dim iFound As Integer = -1

        For i = 0 To MyW.Nd - 1

            If ELtemp <= MyW.EL(i) And ELtemp >= MyW.EL(i + 1) Then
                x1 = MyW.EL(i) - ELtemp
                x2 = ELtemp - MyW.EL(i + 1)
                If x1 <= x2 Then
                    iFound = i
                    Return iFound
                Else
                    iFound = i + 1
                    Return iFound
                End If
            End If


        Next

        ' Catches an elevation that matches the bottom node only after rounding to five decimals,
        ' which the inclusive test above misses when ELtemp is a hair below EL(Nd).
        If Math.Round(ELtemp, 5) = Math.Round(MyW.EL(MyW.Nd), 5) Then
            iFound = MyW.Nd
        End If

        Return iFound

    End Function
    ''' <summary>
    ''' Returns wall top minus the lower of the two ground points beside the wall, never taken below
    ''' the wall tip. For example, Top=100, a left surface ending at 90, a right surface starting at
    ''' 95 and L=20 give Eltop=Max(90, 80)=90 and a height of 10. Any exception, such as a missing
    ''' stage or surface array, yields 0.
    ''' </summary>
    Public Function Find_Hexc(ByRef nW As Integer, ByRef MyN As Integer, ByRef DS As DesignSection) As Double

        Dim i As Integer
        Dim Elbot As Double
        Dim Eltop As Double
        Dim iW As Integer = 0


        Try

            ' Clamps the stage index so that a stage number past the last defined stage uses the
            ' last one.
            i = Math.Min(DS.Stages.GetUpperBound(0), MyN)

            ' The right wall and its StagesR are used only when the section has a right wall;
            ' otherwise wall 0 is measured whatever nW is.
            If (DS.UseRightWall = True) Then
                iW = nW
            Else
                iW = 0
            End If


            Select Case iW
                Case 0
                    ' The last point of the left surface and the first point of the right surface
                    ' are the ground points that meet the wall.
                    Eltop = Math.Min(DS.Stages(i).SurfaceL(DS.Stages(i).SurfaceL.GetUpperBound(0)).Y, DS.Stages(i).SurfaceR(0).Y)
                    Eltop = Math.Max(Eltop, DS.MyWall(0).Top - DS.MyWall(0).L)

                Case 1
                    Eltop = Math.Min(DS.StagesR(i).SurfaceL(DS.StagesR(i).SurfaceL.GetUpperBound(0)).Y, DS.StagesR(i).SurfaceR(0).Y)
                    Eltop = Math.Max(Eltop, DS.MyWall(1).Top - DS.MyWall(1).L)

            End Select

            Find_Hexc = DS.MyWall(iW).Top - Eltop

        Catch ex As Exception
            Find_Hexc = 0
        End Try


    End Function
    ''' <summary>
    ''' Types 2 and 3 share the secant routine and, like type 4, run over nodes 0 to Nd. A WallType
    ''' outside 0 to 7 leaves EI unchanged, and type 7 uses only the first RT_Wal entry.
    ''' </summary>
    Public Sub SetUpWallEI(ByRef MyW As Wall, ByVal n As Integer, ByRef M() As Double, ByRef MyU As Integer, ByRef DS As DesignSection)


        Select Case MyW.WallType
            Case 0
                SetUpSoldierPileEI(MyW, n, M, MyU, DS.ProjectInfo)

            Case 1
                SetUpSheetPileEI(MyW, n, M, MyU, DS.ProjectInfo)
            Case 2
                SetUpSecantPileEI(MyW, n, M, 0, MyW.Nd, MyU, DS.ProjectInfo)
            Case 3

                SetUpSecantPileEI(MyW, n, M, 0, MyW.Nd, MyU, DS.ProjectInfo)
            Case 4

                SetUpSlurryWallEI(MyW, n, M, 0, MyW.Nd, MyU, DS.ProjectInfo)
            Case 5
                SetUpSPTCwallEI(MyW, n, M, MyU, DS.ProjectInfo)
            Case 6
                SetUpCustomWallEI(MyW, n, M, MyU, DS.ProjectInfo)
            Case 7
                SetUpRT_WallEI(MyW, n, DS.RT_Wal(0), M, DS.ProjectInfo)


        End Select


    End Sub
    ''' <summary>
    ''' Writes Econc times the diaphragm Ixx to nodes nSt to nFin, then replaces each value with
    ''' their sum divided by Nd+1; over the full range 0 to Nd this leaves the same uniform value.
    ''' </summary>
    Public Sub SetUpSlurryWallEI(ByRef MyW As Wall, ByVal n As Integer, ByVal M() As Double, ByVal nSt As Integer, ByVal nFin As Integer, ByRef MyU As Integer, ByRef MyI As ProjectInformation)
        Dim i As Integer
        Dim x, EIsecant As Double
        Dim Conv As Double = 1
        Dim CU As UnitConversion = DetermineUnitConvertor(UnitConvert(MyU - 1), UnitConvert(MyU - 1))
        ' ConvE/ConvEA rescales the product for the chosen unit system; it stays 1 when MyU is
        ' below 2.
        If MyU >= 2 Then Conv = MyI.ConvE / MyI.ConvEA

        For i = nSt To nFin
            EIsecant = MyW.Diaphragm(0).Ixx
            MyW.EI(i, n) = MyW.Econc * EIsecant * Conv

        Next

        For i = nSt To nFin
            x = x + MyW.EI(i, n)
        Next

        x = x / (MyW.Nd + 1)
        For i = nSt To nFin
            MyW.EI(i, n) = x

        Next


    End Sub
    ''' <summary>
    ''' Chooses one uniform stiffness: the steel beam alone when unreinforced, otherwise Econc times
    ''' a solid circle of diameter W·ConvL, or Econc·PI·Ixx of the diaphragm when UsePlainConcrete
    ''' is set.
    ''' </summary>
    Public Sub SetUpSoldierPileEI(ByRef MyW As Wall, ByVal n As Integer, ByVal M() As Double, ByRef MyU As Integer, ByRef MyI As ProjectInformation)
        Dim i As Integer
        Dim Conv As Double = 1
        Dim ConvL As Double = 12

        If MyU >= 2 Then
            Conv = MyI.ConvE / MyI.ConvEA
            ConvL = MyI.ConvLD
        End If
        If MyW.UseReinforcement = False Then
            For i = 0 To MyW.Nd
                MyW.EI(i, n) = MyW.Beam.Ixx * MyW.Esteel * Conv
            Next
        Else
            If MyW.UsePlainConcrete = False Then

                For i = 0 To MyW.Nd
                    ' PI·d^4/64 is the moment of inertia of a solid circle of diameter d.
                    MyW.EI(i, n) = MyW.Econc * PI * ((MyW.W * ConvL) ^ 4 / 64) * Conv
                Next



            Else
                For i = 0 To MyW.Nd
                    MyW.EI(i, n) = MyW.Econc * PI * MyW.Diaphragm(0).Ixx * Conv

                Next




            End If

        End If

    End Sub
    Public Sub SetUpSPTCwallEI(ByRef MyW As Wall, ByVal n As Integer, ByVal M() As Double, ByRef MyU As Integer, ByRef MyI As ProjectInformation)
        Dim i As Integer
        Dim Conv As Double = 1
        Dim ConvL As Double = 12

        If MyU >= 2 Then
            Conv = MyI.ConvE / MyI.ConvEA
            ConvL = MyI.ConvLD
        End If

        ' ConcreteEffectI is a percentage of the gross concrete rectangle Bf·D³/12, so 50 counts
        ' half of it on top of the full steel beam stiffness.
        Dim EI As Double = Conv * (MyW.Beam.Ixx * MyW.Esteel + MyW.ConcreteEffectI / 100 * (MyW.Diaphragm(0).Bf * (MyW.Diaphragm(0).D ^ 3) / 12) * MyW.Econc)

        For i = 0 To MyW.Nd
            MyW.EI(i, n) = EI
        Next

    End Sub
    Public Sub SetUpCustomWallEI(ByRef MyW As Wall, ByVal n As Integer, ByVal M() As Double, ByRef MyU As Integer, ByRef MyI As ProjectInformation)
        Dim i As Integer
        Dim Conv As Double = 1
        Dim ConvL As Double = 12

        If MyU >= 2 Then
            Conv = MyI.ConvE / MyI.ConvEA
            ConvL = MyI.ConvLD
        End If

        For i = 0 To MyW.Nd
            ' Only the first user beam is used, for every node.
            MyW.EI(i, n) = MyW.UserBeams(0).I * MyW.UserBeams(0).E * Conv
        Next


    End Sub
    Public Sub SetUpSheetPileEI(ByRef MyW As Wall, ByVal n As Integer, ByVal M() As Double, ByRef MyU As Integer, ByRef MyI As ProjectInformation)
        Dim i As Integer
        Dim Conv As Double = 1

        If MyU >= 2 Then Conv = MyI.ConvE / MyI.ConvEA

        For i = 0 To MyW.Nd
            ' The sheet section inertia is also multiplied by S.
            MyW.EI(i, n) = MyW.Sheet.Ixx * MyW.Esteel * MyW.S * Conv
        Next


    End Sub
    ''' <summary>
    ''' Unreinforced non-pipe beams get a cracked-section effective inertia at each node from that
    ''' node's moment and a concrete width Beff. Pipe beams use the steel Ixx alone, and reinforced
    ''' walls use the concrete circle or diaphragm value. The node values are then averaged.
    ''' </summary>
    Public Sub SetUpSecantPileEI(ByRef MyW As Wall, ByVal n As Integer, ByVal M() As Double, ByVal nST As Integer, ByVal nFin As Integer, ByRef MyU As Integer, ByRef MyI As ProjectInformation)

        Dim i As Integer
        Dim alpha, disto, Beff As Double
        Dim Conv As Double = 1
        Dim ConvL As Double = 12

        If MyU >= 2 Then
            Conv = MyI.ConvE / MyI.ConvEA
            ConvL = MyI.ConvLD
        End If


        If MyW.UseReinforcement = False Then
            If MyW.Beam.IsPipe = False Then

                ' For type 2 the Beff kept is Min(S, bf + 2·D); the chord computation before it
                ' does not change the result.
                If MyW.WallType = 2 Then
                    Beff = 0.0#
                    disto = MyW.Beam.D * MyI.ConvDX
                    If disto < MyW.W Then
                        alpha = Math.Acos(disto / MyW.W)
                        Beff = Math.Sin(alpha) * MyW.W * MyI.ConvLD
                    Else
                        Beff = 0
                    End If
                    Beff = MyW.S
                    disto = MyW.Beam.bf + 2 * MyW.Beam.D
                    Beff = Math.Min(Beff, disto)
                Else
                    Beff = 0.0#
                    disto = MyW.Beam.D * MyI.ConvDX
                    ' sin(acos(d/W))·W is the chord of a circle of diameter W at the faces of a
                    ' centred beam of depth d. For d/W=0.6 it gives Beff=0.8·W·ConvLD, which is
                    ' then capped at bf.
                    If disto < MyW.W Then
                        alpha = Math.Acos(disto / MyW.W)
                        Beff = Math.Sin(alpha) * MyW.W * MyI.ConvLD
                        Beff = Math.Min(MyW.Beam.bf, Beff)
                    Else
                        Beff = 0.0#
                    End If
                End If

                For i = nST To nFin
                    alpha = Ieff_SecantWall(Beff, MyW.Beam.D, MyW.Beam.tf, MyW.Beam.bf, MyW.Beam.Ixx, MyW.Beam.A, MyW.Beam.Tw, MyW.Beam.E, MyW.Econc, MyW.Fc, M(i), MyU, MyW.ConcreteEffectI)
                    MyW.EI(i, n) = MyW.Esteel * alpha * Conv

                Next

            Else
                For i = nST To nFin
                    MyW.EI(i, n) = MyW.Esteel * MyW.Beam.Ixx * Conv

                Next

            End If

        Else

            If MyW.UsePlainConcrete = False Then


                For i = nST To nFin
                    MyW.EI(i, n) = MyW.Econc * PI * ((MyW.W * ConvL) ^ 4 / 64) * Conv

                Next

            Else
                For i = nST To nFin
                    MyW.EI(i, n) = MyW.Econc * PI * MyW.Diaphragm(0).Ixx * Conv

                Next




            End If

        End If

        ' Dividing by Nd+1 matches the number of nodes when the routine is called over 0 to Nd, as
        ' SetUpWallEI does.
        alpha = 0

        For i = nST To nFin
            alpha = alpha + MyW.EI(i, n)
        Next

        alpha = alpha / (MyW.Nd + 1)
        For i = nST To nFin
            MyW.EI(i, n) = alpha

        Next

    End Sub
    ''' <summary>
    ''' Returns an effective inertia in steel terms for moment M. Inputs are converted to the
    ''' UnitConvert(0) system and the result converted back through ConvI. With no declared return
    ''' type, the value is returned as Object.
    ''' </summary>
    Public Function Ieff_SecantWall(ByVal Beff As Double, ByVal D As Double, ByVal tf As Double, ByVal bf As Double, ByVal Ixx As Double, ByVal Ast As Double, ByVal Tw As Double, ByVal Esteel As Double, ByVal Econc As Double, ByVal Fc As Double, ByVal M As Double, ByRef MyU As Integer, ByRef concIE As Double)

        Dim Mcrack, Icrack, Iut, Iuncr, Ie, Ic As Double
        Dim n As Double
        Dim Conv As Double = 1
        Dim ConvI As Double
        Dim ConvA As Double
        Dim ConvE As Double
        Dim ConvD As Double
        Dim ConvM As Double

        Dim Conc_E_factor As Double = concIE / 100


        If MyU >= 2 Then
            Conv = UnitConvert(MyU - 1).Dx / UnitConvert(0).Dx
            ConvI = UnitConvert(MyU - 1).I / UnitConvert(0).I
            ConvA = UnitConvert(MyU - 1).A / UnitConvert(0).A
            ConvE = UnitConvert(MyU - 1).E / UnitConvert(0).E
            ConvM = UnitConvert(MyU - 1).fc / UnitConvert(0).fc
            ConvD = UnitConvert(MyU - 1).M / UnitConvert(0).M

            Beff *= Conv
            D *= Conv
            tf *= Conv
            bf *= Conv
            Ixx *= ConvI
            Ast *= ConvA
            Tw *= Conv
            Esteel *= ConvE
            Econc *= ConvE
            Fc *= ConvM
            M *= ConvD
        End If


        ' http://s3.amazonaws.com/ppt-download/effectivemomentofinertialforreinforcedconcretebeams-111209192928-phpapp01.pptx
        n = Esteel / Econc
        Iuncr = I_rect(Beff, D) + Ixx * n
        ' Cracking moment from the modulus of rupture: Mcr = I / c * fr
        Mcrack = Iuncr * Sqrt(Fc * 1000) * 7.5 / (1000 * D / 2)
        ' Dividing by the modular ratio turns the transformed concrete-unit inertia into steel
        ' terms, matching the multiplication by Esteel in SetUpSecantPileEI.
        Iuncr = Iuncr / n

        ' Below the cracking moment the section counts as uncracked, but only concIE percent of
        ' the gross concrete rectangle is kept; for example, 70 keeps 70 percent.
        If Math.Abs(M) <= Mcrack Then
            Iuncr = I_rect(Beff, D) * Conc_E_factor + Ixx * n
            Mcrack = Iuncr * Sqrt(Fc * 1000) * 7.5 / (1000 * D / 2)
            Iuncr = Iuncr / n
            Ieff_SecantWall = Iuncr
        Else


            Try
                Icrack = ICrack_SecantWall(Beff, D, tf, bf, Ixx, Ast, Tw, Esteel, Econc)
                ' With Mcrack/|M| = 0.5 the weights are 0.125 on Iuncr and 0.875 on Icrack, and
                ' the Min keeps the result from exceeding the uncracked value.
                Ieff_SecantWall = (Mcrack / Math.Abs(M)) ^ 3 * Iuncr + (1 - (Mcrack / Math.Abs(M)) ^ 3) * Icrack
                Ieff_SecantWall = Math.Min(Ieff_SecantWall, Iuncr)
            Catch ex As Exception
                ' A failure gives 0, which the final Max then raises to the steel Ixx.
                Ieff_SecantWall = 0
            End Try


        End If

        If MyU >= 2 Then
            Ieff_SecantWall *= 1 / ConvI
            ' Ixx is converted back too, so that the floor below compares values in the same
            ' units.
            Ixx *= 1 / ConvI
        End If


        Ieff_SecantWall = Math.Max(Ieff_SecantWall, Ixx) ' Check for negative

    End Function
    ''' <summary>
    ''' Finds the neutral-axis depth X1 from the quadratic, then adds the steel Ixx moved to that
    ''' axis and the compressed concrete block above it. With no declared return type, the value is
    ''' returned as Object.
    ''' </summary>
    Public Function ICrack_SecantWall(ByVal Beff As Double, ByVal D As Double, ByVal tf As Double, ByVal bf As Double, ByVal Ixx As Double, ByVal Ast As Double, ByVal Tw As Double, ByVal Esteel As Double, ByVal Econc As Double)
        ' Solves a quadratic equation for the cracked moment of inertia.
        Dim AA, BB, CC As Double
        ' Btw is the flange width beyond the web and hw the depth below the flange; both feed the
        ' quadratic coefficients.
        Dim Btw = bf - Tw
        Dim hw = D - tf
        Dim n As Double = Esteel / Econc


        ' A parameter of the quadratic equation.
        AA = Beff / n
        ' B parameter of the quadratic equation.
        BB = Btw * tf + 2 * bf * D - 2 * Btw * hw
        ' C parameter of the quadratic equation.
        CC = -Btw * tf ^ 2 - bf * D ^ 2 + Btw * D ^ 2
        ' Roots of the quadratic equation.
        Dim X1 As Double
        Dim X2 As Double
        ' True if real roots exist.
        Dim bFlag As Boolean = Solve_Quadratic(X1, X2, AA, BB, CC)
        If bFlag = True Then
            ' Keep the larger root.
            X1 = Max(X1, X2)
            If X1 >= 0 Then
                ' The steel centroid is taken at D/2, so Ast·(D/2−X1)² is the parallel-axis shift
                ' to the neutral axis.
                Dim Izz1 = Ixx + Ast * (D / 2 - X1) ^ 2
                ' Beff·X1³/3 is the inertia of a concrete rectangle of depth X1 about its edge on
                ' the neutral axis.
                Dim Izz2 = Beff * X1 ^ 3 / 3
                '
                ICrack_SecantWall = Izz1 + Izz2
            Else
                ' The root is negative, so Ixx is used as the cracked inertia.
                ICrack_SecantWall = Ixx
            End If


        Else
            ' No real roots: use Ixx.
            ICrack_SecantWall = Ixx
        End If


    End Function
    ''' <summary>
    ''' A Nothing array throws at GetUpperBound, and an empty array does nothing.
    ''' </summary>
    Public Sub REDIM_Support_Results(ByVal N As Integer, ByRef MySP() As Support)
        Dim i As Integer

        For i = 0 To MySP.GetUpperBound(0)
            ' Passing MySP(i) ByRef changes the array element itself, even if Support is a
            ' structure.
            REDIM_Support_Results(N, MySP(i))
        Next

    End Sub
    Public Sub REDIM_Support_Results(ByVal N As Integer, ByRef MySP As Support)

        ' Each per-stage array gets upper bound N, that is N+1 entries. Preserve keeps existing
        ' values, added entries take the default zero or False, shrinking drops the tail, and a
        ' field that is Nothing becomes a new array.
        ReDim Preserve MySP.Fx(N), MySP.FxST(N), MySP.FxEND(N)
        ReDim Preserve MySP.Pall(N), MySP.PallGEO(N), MySP.PallSTR(N)
        ReDim Preserve MySP.Pult(N), MySP.PultGEO(N), MySP.PultSTR(N)
        ReDim Preserve MySP.ResultsExist(N), MySP.StressCheck(N), MySP.StressCheckGEO(N), MySP.StressCheckSTR(N)
        ReDim Preserve MySP.M(N), MySP.Flat(N), MySP.MxALL(N), MySP.MxULT(N), MySP.MyALL(N), MySP.MyULT(N)
        ReDim Preserve MySP.FS_ULT(N), MySP.FS_GEO(N)
        ReDim Preserve MySP.ML(N), MySP.MR(N), MySP.MCFactored(N), MySP.MLfactored(N), MySP.MRfactored(N)
        ReDim Preserve MySP.MxULTtop(N), MySP.VL(N), MySP.VR(N)
        ReDim Preserve MySP.VLfactored(N), MySP.VRfactored(N)
        ReDim Preserve MySP.VultL(N), MySP.VultR(N)
        ReDim Preserve MySP.uBottom(N)
        ReDim Preserve MySP.CapGEOcalc(N), MySP.CapSTRcalc(N)

    End Sub
    Public Sub REDIM_Support_Parameters(ByVal N As Integer, ByRef MySP() As Support)
        Dim i As Integer

        For i = 0 To MySP.GetUpperBound(0)
            ' Applies the single-support overload with the same N to every support.
            REDIM_Support_Parameters(N, MySP(i))
        Next

    End Sub

End Module
