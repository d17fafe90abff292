' Searches for the bottom reinforcement with the least steel area that still passes an
' axial-moment interaction check, first for a slab tied to a support table and then for a
' diaphragm-wall slab. Both functions try every bar spacing from Smin to Smax against a range of
' bars from R. Each candidate is rejected on minimum or maximum steel, on a sign test of the axial
' capacity, or on a unity ratio above 1.0, and the smallest remaining area is kept. If nothing
' passes, the section can optionally be thickened step by step. English projects are designed
' directly; metric projects work on converted copies that are converted back before S (and, for
' slabs, the support table) is written.
Option Strict Off
Option Explicit On
Imports System.Math
Imports NORNETO.ModMain
Imports NORNETO.MOD_DesignSections
Imports NORNETO.MOD_Materials
Imports NORNETO.MODprojectInfo
Imports NORNETO.MOD_Slabs


Partial Module MOD_Concrete

    

    ''' <summary>
    ''' Redesigns the bottom bars of S for support nSP, driven by that support's active load entry
    ''' with the largest stress check. It returns True when a passing layout was found; S is then
    ''' replaced and every active entry's capacities and stress check are recomputed with the new
    ''' section.
    ''' </summary>
    Function Redesign_Slab(ByRef S As Slab, ByVal nSP As Integer, ByRef MySP() As Support, ByVal M As Double, ByVal P As Double, ByRef R() As Rebar, ByVal Smin As Double, ByVal Smax As Double, ByVal DS As Double, ByVal IncreaseThickness As Boolean, ByVal Dmax As Double, ByVal DSslab As Double, ByVal MyI As ProjectInformation, ByRef DS1 As DesignSection, ByRef MCONC() As StructuralMaterial)
        ' FSy (1.7) factors the governing axial force, the live value in the design moment and the
        ' moment term of the ratio, and divides the ultimate capacity to give the allowable one.
        Dim Sp As Double, Lu As Double = MySP(nSP).Lfree, FSy As Double = 1.7
        Dim MyDup As Double
        Dim MyStup As Double
        Dim Ndx As Integer
        Dim M_Pos As Double, MNEG_Pos As Double, SZ1 As Double
        Dim MyFS As Double
        Dim MyRup As Double
        Dim PntDxUp As Integer
        Dim TempStress As Double
        ' ns is the upper index of this support's per-entry arrays (IsActive, StressCheck, Fx, wL
        ' and the capacity arrays), all read from 0 to ns.
        Dim ns As Integer = MySP(nSP).IsActive.GetUpperBound(0)
        Dim OUT As Boolean = False
        Try
            With S
                Dim fc As Double
                'VARIABLES
                Dim AsMin As Double, AsMax As Double
                Dim AsArr() As Double
                Dim OKArr() As Boolean
                Dim RatioArr() As Double
                Dim nxArr() As Double
                Dim NRarr() As Rebar
                'GET FREE SPAN OF SLAB IF DIF FROM MAIN
                'SET DEFAULT FS TO 1.7

                'EVAL SPAN DENSITY:
                fc = MCONC(.ConcMatIndex).g

                'FIRST CHECK STRENGTH:
                Dim DivideFs As Boolean
                Dim ns1 As Integer
                Dim STR_CHK As Double = 0
                Dim Sx As Integer
                ' The strictly-greater test keeps the first of equal maxima. The governing entry's
                ' axial force becomes MyDup and its index PntDxUp; the metric branch reuses that
                ' index on the converted supports.
                For ns1 = 0 To ns
                    If MySP(nSP).IsActive(ns1) = True Then
                        If MySP(nSP).StressCheck(ns1) > STR_CHK Then
                            STR_CHK = System.Math.Max(STR_CHK, MySP(nSP).StressCheck(ns1))
                            MyDup = MySP(nSP).Fx(ns1)
                            Sx = ns1
                            PntDxUp = ns1
                        End If 

                    End If
                Next
                ' STR_CHK only rises above zero through an active entry, so with no active entry
                ' or no positive stress check nothing is redesigned and False is returned.
                If STR_CHK <= 0 Then
                    GoTo EndIt
                Else

                End If

                If MyI.UnitSystem = UnitSystemConstants.English Then
                    If MySP(nSP).UseCustomUnbraced = True Then
                        ' When flagged, a custom unbraced length replaces the free length in the
                        ' design moment below.
                        Lu = MySP(nSP).LuV
                    End If
                    Dim S1 As Slab
                    ' The search runs on the copy S1, so S is changed only after a passing layout
                    ' is found.
                    Call CopySlab(S, S1)
' Each thickness retry re-enters here, so the self-weight, the design moment and the whole
' candidate list are rebuilt for the new depth of S1.
icstart:
                    M_Pos = MySP(nSP).wL(PntDxUp)
                    SZ1 = W_Slab(S1, 1, MyI, fc)
                    MyStup = S1.Bf / 12
                    ' The design moment is the factored self-weight (1.4) plus the factored live
                    ' value, times Lu^2/8 and the support's S. Example: S = 1, SZ1 = 50, wL = 100,
                    ' Lu = 10 gives (70 + 170) * 100 / 8 = 3000.
                    Sp = MySP(nSP).S * (1.4 * SZ1 + FSy * M_Pos) * Lu ^ 2 / 8
                    Dim I As Integer = -1
                    'CALCULATE M-P INTERACTION DIAGRAM
                    Dim nx As Integer
                    Dim BF As Double
                    ' Spacing is the outer loop and R the inner, so candidates are ordered spacing
                    ' first; this order only matters for ties in the ranking.
                    For BF = Smin To Smax Step DS
                        Dim Ny As Integer = R.GetUpperBound(0)
                        For nx = 0 To Ny
                            'CONSTRUCT CODE AND ARRAYS TO HOLD DATA
                            S1.RBot(0) = R(nx)
                            ' One bar per spacing across the slab width. Example: Bf = 12, BF = 6
                            ' and Ast = 0.2 give NRbot = 2 bars and AsBot = 0.4.
                            S1.AsBot(0) = S1.RBot(0).Ast * S1.Bf / BF
                            S1.NRbot(0) = S1.Bf / BF
                            I = I + 1
                            ReDim Preserve AsArr(I)
                            ReDim Preserve OKArr(I)
                            ReDim Preserve RatioArr(I)
                            ReDim Preserve nxArr(I)
                            ReDim Preserve NRarr(I)
                            nxArr(I) = S1.NRbot(0)
                            NRarr(I) = S1.RBot(0)
                            Dim AsMin1 As Double = Concrete_Amin(0, S1)
                            ' Candidates below minimum steel, or whose top plus bottom steel
                            ' exceeds the maximum, are rejected before any strength calculation,
                            ' and their area and ratio entries are not written.
                            If S1.AsBot(0) < AsMin1 Then
                                OKArr(I) = False
                            Else
                                'CHECK AsMax:
                                Dim AsMax1 As Double = Concrete_Asmax_Comp(0, S1)
                                If S1.AsBot(0) + S1.AsTop(0) > AsMax1 Then
                                    OKArr(I) = False
                                Else
                                    'GET PARAMETERS
                                    'CHECK MU
                                    Try
                                        ' Only rectangular sections are evaluated; for any other
                                        ' section this block does not set OKArr(I).
                                        If S1.IsRect Then
                                            Dim Mrult As Double = MyDup * FSy
                                            Dim PSIF As Boolean = True
                                            ' Computes the moment capacity under the factored
                                            ' axial force, then the axial capacity under the
                                            ' design moment Sp. The axial capacity is divided by
                                            ' MyStup, the width over 12.
                                            M_Pos = Mu_RectConc(S1, Mrult, PSIF, 1)
                                            Dim Xcr As Double = MyDup * FSy
                                            MNEG_Pos = Pu_RectSlab(S1, Sp, Xcr, M_Pos, 1) / MyStup
                                            ' The capacity must share the sign of the governing
                                            ' force: zero or positive for a non-negative force,
                                            ' negative for a negative one. A capacity of exactly
                                            ' zero passes here but fails in the metric branch.
                                            If MyDup >= 0 Then
                                                If MNEG_Pos >= 0 Then
                                                    OKArr(I) = True
                                                Else
                                                    OKArr(I) = False
                                                End If
                                            Else
                                                If MNEG_Pos < 0 Then
                                                    OKArr(I) = True
                                                Else
                                                    OKArr(I) = False
                                                End If

                                            End If
                                        End If
                                    Catch exp As Exception
                                        ' A failure in either capacity routine rejects the
                                        ' candidate and zeroes the axial capacity used in the
                                        ' ratio below.
                                        MNEG_Pos = 0
                                        OKArr(I) = False
                                    End Try
                                    Try
                                        ' The unity ratio is the vector length of the axial and
                                        ' moment utilisations. Example: 0.6 and 0.8 give sqrt(0.36
                                        ' + 0.64) = 1.0, which still passes the <= 1.0 test in the
                                        ' ranking.
                                        Sz1 = System.Math.Sqrt((MyDup * FSy / MNEG_Pos) ^ 2 + (FSy * Sp / M_Pos) ^ 2)
                                    Catch exp As Exception
                                        ' If the ratio cannot be computed, the candidate is
                                        ' rejected and given a ratio far above 1.0.
                                        OKArr(I) = False
                                        Sz1 = 100000
                                    End Try

                                    'STORE DATA:
                                    AsArr(I) = S1.AsBot(0)
                                    RatioArr(I) = Sz1
                                End If
                            End If
                        Next
                    Next
                    'RANK
                    Dim ShortAs As Double = 1000000
                    ' Among OK candidates with a ratio of at most 1.0, the smallest steel area
                    ' wins. The strict comparison keeps the earliest of equal areas, and an area
                    ' of 1000000 or more is never chosen.
                    For nx = 0 To I
                        If OKArr(nx) = True And RatioArr(nx) <= 1.0 Then
                            If AsArr(nx) < ShortAs Then
                                S1.RBot(0) = NRarr(nx)
                                S1.AsBot(0) = AsArr(nx)
                                S1.NRbot(0) = nxArr(nx)
                                OUT = True
                                ShortAs = AsArr(nx)
                            End If
                        End If
                    Next
                    ' When nothing passed, the depth grows by DSslab and the whole search repeats
                    ' from icstart until D is no longer below Dmax. OUT stays False between
                    ' passes, so only a later pass can succeed.
                    If OUT = False And IncreaseThickness = True Then
                        If S1.D < Dmax Then
                            S1.D = S1.D + DSslab
                            GoTo icstart
                        End If
                    End If
                    If OUT = True Then
                        ' S receives the chosen bar, area, bar count and any added depth.
                        CopySlab(S1, S)
                        Dim ns1x As Integer
                        'UPDATE SUPPORT TABLE
                        For ns1x = 0 To ns
                            ' Re-runs the interaction check for each active entry with the final
                            ' section and that entry's own force and live value. The stored
                            ' results therefore describe the new design for all entries, not just
                            ' the governing one.
                            If MySP(nSP).IsActive(ns1x) = True Then
                                SZ1 = W_Slab(S1, 1, MyI, fc)
                                M_Pos = MySP(nSP).wL(ns1x)
                                Sp = MySP(nSP).S * (1.4 * SZ1 + FSy * M_Pos) * Lu ^ 2 / 8
                                Dim Mrult As Double = FSy * MySP(nSP).Fx(ns1x)
                                Dim PSIF As Boolean = True
                                M_Pos = Mu_RectConc(S1, Mrult, PSIF, 1)
                                ' MyStup still holds S1.Bf/12 from the last search pass, so these
                                ' capacities are scaled the same way as during the search.
                                Dim XCR As Double = MySP(nSP).Fx(ns1x) * FSY
                                'CHECK PM INTERACTION
                                MNEG_Pos = Pu_RectSlab(S1, Sp, XCR, M_Pos, 1) / MyStup 'POSITIVE MOMENT IS CONSERVATIVE FOR SLAB.
                                'CALCULATE UNITY CHECK
                                Sz1 = System.Math.Sqrt((MySP(nSP).Fx(ns1x) * FSY / MNEG_Pos) ^ 2 + (FSY * Sp / M_Pos) ^ 2)
                                'STORE DATA
                                MySP(nSP).PallSTR(ns1x) = Round(MNEG_Pos / FSY, 2)
                                MySP(nSP).PultSTR(ns1x) = Round(MNEG_Pos, 2)

                                ' The reported Pall and Pult take the strength values (allowable =
                                ' ultimate / FSy, e.g. 340 gives 200, each rounded to two places).
                                ' The geotechnical values are zeroed, so only strength is
                                ' reported.
                                MySP(nSP).Pall(ns1x) = MySP(nSP).PallSTR(ns1x)
                                MySP(nSP).Pult(ns1x) = MySP(nSP).PultSTR(ns1x)
                                MySP(nSP).PallGEO(ns1x) = 0.0#
                                MySP(nSP).PultGEO(ns1x) = 0.0#
                                ' The new unity ratio is stored here, and a later call uses it to
                                ' pick the governing entry.
                                MySP(nSP).StressCheck(ns1x) = Sz1


                            End If
                        Next
                    End If
                End If
                If MyI.UnitSystem = UnitSystemConstants.Metric Then
                    ' The thickness step and limit are divided by 2.54 so they can be compared
                    ' with S1.D after S1 is converted.
                    Dim Dst As Double = DSslab / 2.54 'IN
                    Dim Dmx As Double = Dmax / 2.54 'IN
                    ' Builds a working array covering all supports, with entry arrays sized from
                    ' the first support's count, and fills it from MySP for conversion.
                    Dim nsup As Integer = MySP.GetUpperBound(0)
                    Dim MyS_metric(nsup) As Support
                    ns = MySP(0).IsActive.GetUpperBound(0)
                    REDIM_Support_Parameters(ns, MyS_metric)
                    Dim ixs As Integer
                    For ixs = 0 To nsup
                        MyS_metric(ixs) = MySP(ixs)
                    Next
                    Dim S1 As Slab
                    Call CopySlab(S, S1)
                    For ixs = 0 To nsup
                        ' The supports and the slab are converted with UnitConvert(0) before the
                        ' search. The governing force, free length and custom unbraced length are
                        ' then re-read from the converted support, using the index found earlier.
                        ModifyUnits_Supports(MyS_metric(ixs), UnitConvert(0), False, DS1)
                    Next
                    ModifyUnits_Slab(S1, UnitConvert(0), False)
                    MyDup = MyS_metric(nSP).Fx(PntDxUp)
                    Lu = MyS_metric(nSP).Lfree
                    'SET FS TO 1.7 AND CONTINUE AS NORMAL
                    If MyS_metric(nSP).UseCustomUnbraced = True Then
                        Lu = MyS_metric(nSP).LuV
                    End If
' Thickness retries re-enter here. The search below repeats the English branch on the converted
' values.
ics:
                    SZ1 = W_Slab(S1, 1, MyI, fc)
                    MyStup = S1.Bf / 12

                    M_Pos = MyS_metric(nSP).wL(PntDxUp)
                    Sp = MyS_metric(nSP).S * (1.4 * SZ1 + FSy * M_Pos) * Lu ^ 2 / 8
                    Dim I As Integer = -1
                    'CALCULATE M-P INTERACTION DIAGRAM
                    Dim nx As Integer
                    Dim BF As Double
                    For BF = Smin To Smax Step DS
                        Dim Ny As Integer = R.GetUpperBound(0)
                        For nx = 0 To Ny
                            'CONSTRUCT CODE AND ARRAYS TO HOLD DATA
                            S1.RBot(0) = R(nx)
                            S1.AsBot(0) = S1.RBot(0).Ast * S1.Bf / BF
                            S1.NRbot(0) = S1.Bf / BF
                            I = I + 1
                            ReDim Preserve AsArr(I)
                            ReDim Preserve OKArr(I)
                            ReDim Preserve RatioArr(I)
                            ReDim Preserve nxArr(I)
                            ReDim Preserve NRarr(I)
                            nxArr(I) = S1.NRbot(0)
                            NRarr(I) = S1.RBot(0)
                            Dim AsMin1 As Double = Concrete_Amin(0, S1)
                            If S1.AsBot(0) < AsMin1 Then
                                OKArr(I) = False
                            Else
                                'CHECK AsMax:
                                Dim AsMax1 As Double = Concrete_Asmax_Comp(0, S1)
                                If S1.AsBot(0) + S1.AsTop(0) > AsMax1 Then
                                    OKArr(I) = False
                                Else
                                    'GET PARAMETERS
                                    'CHECK MU
                                    Try
                                        If S1.IsRect Then
                                            Dim Mrult As Double = MyDup * FSy
                                            Dim PSIF As Boolean = True
                                            M_Pos = Mu_RectConc(S1, Mrult, PSIF, 1)
                                            Dim Xcr As Double = MyDup * FSy
                                            MNEG_Pos = Pu_RectSlab(S1, Sp, Xcr, M_Pos, 1) / MyStup
                                            If MyDup >= 0 Then
                                                ' Unlike the English branch, a zero axial capacity
                                                ' fails here when the force is non-negative.
                                                If MNEG_Pos > 0 Then
                                                    OKArr(I) = True
                                                Else
                                                    OKArr(I) = False
                                                End If
                                            Else
                                                If MNEG_Pos < 0 Then
                                                    OKArr(I) = True
                                                Else
                                                    OKArr(I) = False
                                                End If

                                            End If
                                        End If
                                    Catch exp As Exception
                                        MNEG_Pos = 0
                                        OKArr(I) = False
                                    End Try
                                    Try
                                        Sz1 = System.Math.Sqrt((MyDup * FSy / MNEG_Pos) ^ 2 + (FSy * Sp / M_Pos) ^ 2)
                                    Catch exp As Exception
                                        OKArr(I) = False
                                        Sz1 = 100000
                                    End Try

                                    'STORE DATA:
                                    AsArr(I) = S1.AsBot(0)
                                    RatioArr(I) = Sz1
                                End If
                            End If
                        Next
                    Next
                    'RANK
                    Dim ShortAs As Double = 1000000
                    For nx = 0 To I
                        If OKArr(nx) = True And RatioArr(nx) <= 1.0 Then
                            If AsArr(nx) < ShortAs Then
                                S1.RBot(0) = NRarr(nx)
                                S1.AsBot(0) = AsArr(nx)
                                S1.NRbot(0) = nxArr(nx)
                                OUT = True
                                ShortAs = AsArr(nx)
                            End If
                        End If
                    Next
                    If OUT = False And IncreaseThickness = True Then
                        ' In working units, the depth grows by Dst until it is no longer below
                        ' Dmx.
                        If S1.D < Dmx Then
                            S1.D = S1.D + Dst
                            GoTo ics
                        End If
                    End If
                    ' The support table is updated on the working copies before they are converted
                    ' back, so the stored capacities end up in the project's units.
                    If OUT = True Then
                        Dim ns1x As Integer
                        'UPDATE SUPPORT TABLE
                        For ns1x = 0 To ns
                            If MyS_metric(nSP).IsActive(ns1x) = True Then
                                SZ1 = W_Slab(S1, 1, MyI, fc)
                                M_Pos = MyS_metric(nSP).wL(ns1x)
                                Sp = MyS_metric(nSP).S * (1.4 * SZ1 + FSy * M_Pos) * Lu ^ 2 / 8
                                Dim Mrult As Double = FSy * MyS_metric(nSP).Fx(ns1x)
                                Dim PSIF As Boolean = True
                                M_Pos = Mu_RectConc(S1, Mrult, PSIF, 1)
                                Dim XCR As Double = MyS_metric(nSP).Fx(ns1x) * FSy
                                'CHECK PM INTERACTION
                                MNEG_Pos = Pu_RectSlab(S1, Sp, XCR, M_Pos, 1) / MyStup 'POSITIVE MOMENT IS CONSERVATIVE FOR SLAB.
                                'CALCULATE UNITY CHECK
                                Sz1 = System.Math.Sqrt((MyS_metric(nSP).Fx(ns1x) * FSy / MNEG_Pos) ^ 2 + (FSy * Sp / M_Pos) ^ 2)
                                'STORE DATA

                                MyS_metric(nSP).PallSTR(ns1x) = Round(MNEG_Pos / FSy, 2)
                                MyS_metric(nSP).PultSTR(ns1x) = Round(MNEG_Pos, 2)

                                MyS_metric(nSP).Pall(ns1x) = MyS_metric(nSP).PallSTR(ns1x)
                                MyS_metric(nSP).Pult(ns1x) = MyS_metric(nSP).PultSTR(ns1x)
                                MyS_metric(nSP).PallGEO(ns1x) = 0.0#
                                MyS_metric(nSP).PultGEO(ns1x) = 0.0#
                                MyS_metric(nSP).StressCheck(ns1x) = Sz1


                            End If
                        Next
                    End If

                    ' Converts the slab and every support back with UnitConvert(1), with the flag
                    ' set to True. A failure is shown, but the copy-back block below still runs.
                    Try
                        ModifyUnits_Slab(S1, UnitConvert(1), False)
                        Ndx = MyS_metric.GetUpperBound(0)
                        For ns = 0 To Ndx
                            ModifyUnits_Supports(MyS_metric(ns), UnitConvert(1), True, DS1)
                        Next
                    Catch exp As Exception

                        MsgBox(exp.ToString, , "DEEP: ERROR CONVERTING UNITS TEMP SLABS")

                    End Try
                    Try
                        If OUT = True Then Call CopySlab(S1, S)
                        ' Every support, not just nSP, is written back from the working array.
                        For ns = 0 To Ndx
                            MySP(ns) = MyS_metric(ns)
                        Next
                    Catch exp As Exception
                        MsgBox(exp.ToString, , "DEEP: ERROR PASSING PARAMETERS TO PERMANENT SLABS")
                    End Try


                End If

            End With
        Catch Except As Exception
            ' Any other error is shown in a message box, and the function still returns the
            ' current OUT, which is True if a layout had already been chosen.
            MsgBox(Except.ToString, , "DEEP: REDESIGN CONCRETE ERROR")
        End Try
EndIt:
        Return OUT
    End Function

    ''' <summary>
    ''' Redesigns the bottom bars of a diaphragm-wall slab for moment M and axial force P, factored
    ''' by MyFS. It returns True when a passing layout was copied into S, or at once when M is zero.
    ''' No support table is read or written, and the moment demand is simply M times MyFS.
    ''' </summary>
    Function Redesign_WallSlab_Bottom(ByRef S As Slab, ByVal M As Double, ByVal P As Double, ByRef MyFS As Double, ByRef Lu As Double, ByRef R() As Rebar, ByVal Smin As Double, ByVal Smax As Double, ByVal DS As Double, ByVal IncreaseThickness As Boolean, ByVal Dmax As Double, ByVal DSslab As Double, ByVal MyI As ProjectInformation, ByRef MCONC() As StructuralMaterial)
        Dim Sp As Double, MyDup As Double
        Dim MyStup As Double
        Dim Ndx As Integer
        Dim M_Pos As Double, MNEG_Pos As Double, Sz1 As Double
        Dim MyRup As Double
        Dim PntDxUp As Integer
        Dim TempStress As Double
        Dim OUT As Boolean = False
        Dim I_N_EQ1 As Integer
        Dim MyPup As Double = P

        Try
            With S
                Dim fc As Double
                'VARIABLES
                Dim AsMin As Double, AsMax As Double
                Dim AsArr() As Double
                Dim OKArr() As Boolean
                Dim RatioArr() As Double
                Dim nxArr() As Double
                Dim NRarr() As Rebar
                Dim BoolArr() As Boolean

                'EVAL SPAN DENSITY:
                fc = MCONC(.ConcMatIndex).g
                ' A zero moment needs no redesign: S is left unchanged and True is returned.
                If M = 0 Then
                    OUT = True
                    GoTo EndIt
                End If

                'SCAN THROUGH ALL AVAILABLE REBAR, FIND ONES THAT ARE MODEFINED / CUSTOM

                Dim FirstBar As Integer = 0
                ' spf and FirstBar bound which entries of R are tried, based on the first
                ' character of the existing top bar's name.
                Dim spf As Integer = R.GetUpperBound(0)
                Dim PntX As Integer
                Dim nx As Integer
                ' For a "#" top bar, the range ends just before the first R entry whose name
                ' starts with "D". For a "D" top bar, it starts at the first such entry, or stays
                ' at 0 if there is none. Both rely on "#" entries coming before "D" entries in R,
                ' and an empty name makes Substring throw into the outer handler.
                If S.RTop(0).Name.Substring(0, 1) = "#" Then
                    For nx = 0 To spf
                        If R(nx).Name.Substring(0, 1) = "D" Then
                            spf = nx - 1
                            Exit For
                        End If
                    Next
                End If
                If S.RTop(0).Name.Substring(0, 1) = "D" Then
                    For nx = 0 To spf
                        If R(nx).Name.Substring(0, 1) = "D" Then
                            FirstBar = nx
                            Exit For
                        End If
                    Next
                End If

                'BRANCH UNITS:
                If MyI.UnitSystem = UnitSystemConstants.English Then
                    Dim s1 As Slab
                    Call CopySlab(S, s1)
' Thickness retries re-enter here; the moment demand does not depend on depth, so only the
' capacities change between passes.
istart:
                    MNEG_Pos = 0
                    Sz1 = 0.0
                    MyStup = s1.Bf / 12
                    ' Example: M = 50 and MyFS = 1.7 give Sp = 85.
                    Sp = M * MyFS
                    Dim I As Integer = -1
                    'CALCULATE M-P INTERACTION DIAGRAM
                    Dim BF As Double
                    For BF = Smin To Smax Step DS
                        For nx = FirstBar To spf
                            'CONSTRUCT CODE AND ARRAYS TO HOLD DATA
                            s1.RBot(0) = R(nx)
                            s1.AsBot(0) = s1.RBot(0).Ast * s1.Bf / BF
                            s1.NRbot(0) = s1.Bf / BF
                            I = I + 1
                            ReDim Preserve AsArr(I)
                            ReDim Preserve OKArr(I)
                            ReDim Preserve RatioArr(I)
                            ReDim Preserve nxArr(I)
                            ReDim Preserve NRarr(I)
                            ReDim Preserve BoolArr(I)
                            nxArr(I) = s1.NRbot(0)
                            NRarr(I) = s1.RBot(0)
                            'CHECK CLEAR SPACING
                            If BF < s1.RBot(0).D * 2.5 Then
                                OKArr(I) = False
                                GoTo CONTINUE_DIAGRAM_ENGLISH
                            End If
                            'CHECK MIN AS:
                            Dim AsMin1 As Double = Concrete_Amin(0, s1)
                            ' Falling below minimum steel is not a rejection in this branch.
                            ' BoolArr flags the candidate, and its ratio then amplifies the moment
                            ' term by 4/3.
                            If s1.AsBot(0) < AsMin1 Then
                                BoolArr(I) = True
                            End If
                            'CHECK AsMax:
                            Dim AsMax1 As Double = Concrete_Asmax_Comp(0, s1)
                            If s1.AsBot(0) + s1.AsTop(0) > AsMax1 Then
                                OKArr(I) = False
                                GoTo CONTINUE_DIAGRAM_ENGLISH
                            End If
                            'GET PARAMETERS
                            'CHECK MU
                            Try
                                If s1.IsRect Then
                                    ' With no axial force, the capacity is the pure moment
                                    ' strength from Mn_Conc_Rect. MNEG_Pos is set to 1.0, so the
                                    ' axial term of the ratio is zero and the sign test passes.
                                    If MyPup <> 0.0# Then
                                        Dim Mrult As Double = MyPup * MyFS
                                        Dim PSIF As Boolean = True
                                        M_Pos = Mu_RectConc(s1, Mrult, PSIF, 1)
                                        Dim Xcr As Double = MyPup * MyFS
                                        ' Unlike Redesign_Slab, the axial capacity is not divided
                                        ' by the width here.
                                        MNEG_Pos = Pu_RectSlab(s1, Sp, Xcr, M_Pos, 1)
                                    Else
                                        M_Pos = Mn_Conc_Rect(0.0, s1, False, Codes(0), 1)
                                        MNEG_Pos = 1.0
                                    End If

                                    If MyPup >= 0 Then
                                        If MNEG_Pos >= 0 Then
                                            OKArr(I) = True
                                        Else
                                            OKArr(I) = False
                                        End If
                                    Else
                                        If MNEG_Pos < 0 Then
                                            OKArr(I) = True
                                        Else
                                            OKArr(I) = False
                                        End If

                                    End If

                                End If
                            Catch exp As Exception
                                MNEG_Pos = 0
                                OKArr(I) = False
                            End Try
                            Try
                                ' The moment term has no extra factor because Sp already includes
                                ' MyFS. Example with moment term 0.6 and no axial force: ratio
                                ' 0.6, or 4 * 0.6 / 3 = 0.8 when flagged below minimum steel.
                                If BoolArr(I) = False Then
                                    Sz1 = System.Math.Sqrt((MyPup * MyFS / MNEG_Pos) ^ 2 + (Sp / M_Pos) ^ 2)
                                Else
                                    Sz1 = System.Math.Sqrt((MyPup * MyFS / MNEG_Pos) ^ 2 + (4 * Sp / (3 * M_Pos)) ^ 2)
                                End If

                            Catch exp As Exception
                                OKArr(I) = False
                                Sz1 = 100000
                            End Try
                            AsArr(I) = s1.AsBot(0)
                            RatioArr(I) = Sz1
CONTINUE_DIAGRAM_ENGLISH:
                        Next
                    Next
                    'RANK
                    Dim ShortAs As Double = 1000000
                    For nx = 0 To I
                        If OKArr(nx) = True And RatioArr(nx) <= 1.0 Then
                            If AsArr(nx) < ShortAs Then
                                s1.RBot(0) = NRarr(nx)
                                s1.AsBot(0) = AsArr(nx)
                                s1.NRbot(0) = nxArr(nx)
                                OUT = True
                                ShortAs = AsArr(nx)
                                ' Records the winning index so the note below refers to the chosen
                                ' candidate.
                                I_N_EQ1 = nx
                            End If
                        End If
                    Next
                    If OUT = False And IncreaseThickness = True Then
                        If s1.D < Dmax Then
                            s1.D = s1.D + DSslab
                            GoTo istart
                        End If
                    End If
                    If OUT = True Then
                        ' The note appears only when the chosen layout relied on the 4/3 rule
                        ' instead of meeting minimum steel.
                        If BoolArr(I_N_EQ1) = True Then
                            Dim mymsg As String = "Minimum reinforcement for 4/3 max moment Controls" + vbCrLf + "Minimum required bottom reinforcement."
                            MsgBox(mymsg, , "DEEP: Note")
                        End If 
                        CopySlab(s1, S)
                    End If

                End If

                ' Every unit system from Metric upward comes here. The converter maps from
                ' UnitConvert(UnitSystem - 1) to UnitConvert(0).
                If MyI.UnitSystem >= UnitSystemConstants.Metric Then
                    'CONVERT TO METRIC
                    Dim DS2 As UnitConversion = DetermineUnitConvertor(UnitConvert(MyI.UnitSystem - 1), UnitConvert(0))
                    ' The thickness step and limit, axial force and moment are scaled by the
                    ' converter's length, force and moment factors. M is passed ByVal, so the
                    ' caller's value is unchanged.
                    Dim Dst As Double = DSslab * DS2.Dx 'IN

                    Dim Dmx As Double = Dmax * DS2.Dx 'IN
                    MyPup = MyPup * DS2.F
                    M = M * DS2.M
                    Dim s1 As Slab
                    Call CopySlab(S, s1)
                    ModifyUnits_Slab(s1, DS2, False)
vcstart:

                    SZ1 = W_Slab(s1, 1, MyI, fc * DS2.g)
                    MNEG_Pos = 0.0#
                    Dim Sz0 As Double = 0

                    ' Example: M = 50 and MyFS = 1.7 give Sp = 85 in working units.
                    Sp = M * MyFS
                    Dim I As Integer = -1
                    'CALCULATE M-P INTERACTION DIAGRAM
                    Dim BF As Double
                    For BF = Smin To Smax Step DS
                        For nx = FirstBar To spf
                            'CONSTRUCT CODE AND ARRAYS TO HOLD DATA
                            s1.RBot(0) = R(nx)
                            ' R is in the project's units, s1 in the working units.
                            s1.RBot(0).D *= DS2.D : s1.RBot(0).Ast *= DS2.A
                            s1.AsBot(0) = s1.RBot(0).Ast * s1.Bf / BF
                            s1.NRbot(0) = s1.Bf / BF
                            I = I + 1
                            ReDim Preserve AsArr(I)
                            ReDim Preserve OKArr(I)
                            ReDim Preserve RatioArr(I)
                            ReDim Preserve nxArr(I)
                            ReDim Preserve NRarr(I)
                            nxArr(I) = s1.NRbot(0)
                            NRarr(I) = s1.RBot(0)
                            'CHECK CLEAR SPACING
                            If BF < s1.RBot(0).D * 2.5 Then
                                OKArr(I) = False
                                GoTo CONTINUE_DIAGRAM_METRIC
                            End If
                            'CHECK MIN AS:
                            Dim AsMin1 As Double = Concrete_Amin(0, s1)
                            ' Here minimum steel is a hard rejection and there is no 4/3 check.
                            ' The two unit branches can therefore pick different layouts for the
                            ' same input.
                            If s1.AsBot(0) < AsMin1 Then
                                OKArr(I) = False
                                GoTo CONTINUE_DIAGRAM_METRIC
                            End If
                            'CHECK AsMax:
                            Dim AsMax1 As Double = Concrete_Asmax_Comp(0, s1)
                            If s1.AsBot(0) + s1.AsTop(0) > AsMax1 Then
                                OKArr(I) = False
                                GoTo CONTINUE_DIAGRAM_METRIC
                            End If
                            'GET PARAMETERS
                            'CHECK MU
                            Try
                                If s1.IsRect Then
                                    If MyPup <> 0 Then
                                        Dim Mrult As Double = MyPup * MyFS
                                        Dim PSIF As Boolean = True
                                        M_Pos = Mu_RectConc(s1, Mrult, PSIF, 1)
                                        Dim Xcr As Double = MyPup * MyFS
                                        MNEG_Pos = Pu_RectSlab(s1, Sp, Xcr, M_Pos, 1)
                                    Else
                                        M_Pos = Mn_Conc_Rect(0.0, s1, False, Codes(0), 1)
                                        MNEG_Pos = 1.0
                                    End If

                                    If MyPup >= 0 Then
                                        ' Strictly positive here, so a zero capacity fails for a
                                        ' non-negative force.
                                        If MNEG_Pos > 0 Then
                                            OKArr(I) = True
                                        Else
                                            OKArr(I) = False
                                        End If
                                    Else
                                        If MNEG_Pos < 0 Then
                                            OKArr(I) = True
                                        Else
                                            OKArr(I) = False
                                        End If

                                    End If
                                End If
                            Catch exp As Exception
                                MNEG_Pos = 0
                                OKArr(I) = False

                            End Try
                            Try
                                ' The moment term is Sp over the moment capacity, with no 4/3
                                ' variant.
                                Sz1 = System.Math.Sqrt((MyPup * MyFS / MNEG_Pos) ^ 2 + (Sp / M_Pos) ^ 2)
                            Catch exp As Exception
                                OKArr(I) = False
                                Sz1 = 100000
                            End Try

                            'STORE DATA:
                            AsArr(I) = s1.AsBot(0)
                            RatioArr(I) = Sz1
CONTINUE_DIAGRAM_METRIC:
                        Next
                    Next
                    'RANK
                    Dim ShortAs As Double = 1000000
                    For nx = 0 To I
                        If OKArr(nx) = True And RatioArr(nx) <= 1.0 Then
                            If AsArr(nx) < ShortAs Then
                                s1.RBot(0) = NRarr(nx)
                                s1.AsBot(0) = AsArr(nx)
                                s1.NRbot(0) = nxArr(nx)
                                OUT = True
                                ShortAs = AsArr(nx)
                            End If
                        End If
                    Next
                    ' Retries with the converted step Dst until the depth is no longer below Dmx.
                    If OUT = False And IncreaseThickness = True Then
                        If s1.D < Dmx Then
                            s1.D = s1.D + Dst
                            GoTo vcstart
                        End If
                    End If
                    If OUT = True Then
                    End If

                    ' Conversion and copy-back errors are reported separately, so a failed
                    ' conversion still lets the copy-back run.
                    Try
                        ' s1 is converted back, and copied into S only when OUT is True.
                        DS2 = DetermineUnitConvertor(UnitConvert(0), UnitConvert(MyI.UnitSystem - 1))
                        ModifyUnits_Slab(s1, DS2, False)
                    Catch exp As Exception

                        MsgBox(exp.ToString, , "DEEP: ERROR CONVERTING UNITS TEMP SLABS")

                    End Try
                    Try
                        If OUT = True Then Call CopySlab(s1, S)
                    Catch exp As Exception
                        MsgBox(exp.ToString, , "DEEP: ERROR PASSING PARAMETERS TO PERMANENT SLABS")
                    End Try
                End If


            End With
        Catch Except As Exception
            ' Errors reach a message box, and the function returns the current OUT.
            MsgBox(Except.ToString, , "DEEP: REDESIGN DIAPHRAGM WALL CONCRETE ERROR")
        End Try
EndIt:
        Return OUT
    End Function


End Module
