' Chooses the lightest top reinforcement for a wall slab section or a circular column section
' under a given moment and axial load, and can grow the section thickness or diameter until some
' layout passes. Both functions copy the input slab into a working copy OU and pair every spacing
' from Smin to Smax with every admissible bar in R. They score each pair with an interaction ratio
' built from helper capacity routines and keep the passing pair with the smallest steel area. The
' caller's S is overwritten only when a pair passes, and the Boolean result reports that. In
' metric projects, the loads and the working slab are converted to the units selected by
' UnitConvert(0) before the search and back afterwards, so each ModifyUnits_Slab call has a
' reverse call.
Imports CrossSectionSet
Imports System.Math
Imports System.Convert
Imports System.Single
Imports System.Double
Imports ARCHIVED
Imports CBIOS4NET
Partial Module MOD_Concrete


#Region "REDESIGN DIAPH WALL SEC"
    ''' <summary>
    ''' Returns True when a top bar and spacing pass for moment M and axial load P, both factored by
    ''' MyFS, after OU.D has been raised by DSslab steps if needed and IncreaseThickness allows it.
    ''' On success the chosen bar, AsTop and NRtop, and possibly a new D, are copied into S. Returns
    ''' False and leaves S untouched when nothing passes or an exception is caught.
    ''' </summary>
    Public Function Redesign_WallSlab_Top(ByRef S As Slab, ByVal M As Double, ByVal P As Double, ByRef MyFS As Double, _
                                        ByRef Lu As Double, ByRef R() As Rebar, ByVal Smin As Double, _
                                        ByVal Smax As Double, ByVal DS As Double, _
                                        ByVal IncreaseThickness As Boolean, ByVal Dmax As Double, _
                                        ByVal DSslab As Double, _
                                        ByVal MyI As ProjectInformation, ByRef MCONC() As StructuralMaterial)
        ' Stays False unless a candidate passes or M is zero. An exception caught by the outer
        ' handler returns whatever value OK held at that moment.
        Dim OK As Boolean = False
        ' PP is the working axial load. The metric branch scales PP into working units, but P
        ' keeps its original value.
        Dim PP As Double
        'Override axial load for now
        PP = P
        Try
            ' FC is only used in the metric branch, where it is converted and passed to W_Slab.
            Dim FC As Double = MCONC(S.ConcMatIndex).G
            ' A zero moment needs no top steel, so the function reports success without changing
            ' S.
            If M = 0 Then
                OK = True
                GoTo EndOFRedesignTOP
            End If

            Dim OK0() As Boolean

            Dim RU As UnitConversion
            Dim SU As ProjectInformation

            Dim Rnum0 As Integer = 0
            'find the position of rebar with the lowest area
            Dim LL As Integer = R.GetUpperBound(0)

            ' Limits the candidate bars to the family of the slab's current top bar, judged by the
            ' first character of its name. For a "#" bar, the search stops just before the first
            ' "D" entry in R: with R = {#4, #5, #6, D10, D12}, LL becomes 2. If R(0) is already a
            ' "D" bar, LL becomes -1 and no bar is tried.
            If S.RTop(0).Name.Substring(0, 1) = "#" Then
                For I = 0 To LL
                    If R(I).Name.Substring(0, 1) = "D" Then
                        LL = I - 1
                        Exit For
                    End If
                Next
            End If

            ' For a "D" bar, the search starts at the first "D" entry: with the list above, Rnum0
            ' = 3, and the search runs to the end of R because LL was left unchanged.
            If S.RTop(0).Name.Substring(0, 1) = "D" Then 'DEFORMED
                For I = 0 To LL
                    If R(I).Name.Substring(0, 1) = "D" Then
                        Rnum0 = I
                        Exit For
                    End If
                Next
            End If

            Dim MC As Double
            Dim MR As Double
            Dim PU As Double
            Dim MinRebar, MaxRebar As Double
            Dim OU As Slab

            Dim area, q1 As Double

            Dim rnum As Integer
            Dim c1 As Double
            Dim q As Double = 0
            Dim StartI As Integer
            Dim Q0() As Double
            Dim q2() As Double
            Dim R5() As Double
            Dim V5() As Rebar
            Dim OKREB() As Boolean
            ' English branch: all inputs are used in their given units, with no conversion.
            If MyI.UnitSystem = unit_system.ENGLISH Then                           'English System

                ' OU is the scratch slab that the search mutates. S is written only once a
                ' candidate passes.
                CopySlab(S, OU)
                ' Each pass searches all candidates at the current OU.D. The loop repeats only
                ' when nothing passed and thickening is allowed.
                Do
                    q = 0
                    area = 0
                    q1 = OU.Bf / 12
                    ' MC is the factored moment demand that every candidate is checked against.
                    MC = M * MyFS
                    rnum = -1
                    ' Candidates are numbered in order: spacing in the outer loop, bar in the
                    ' inner loop. With Smin = 4, Smax = 12 and DS = 2, the spacings are 4, 6, 8,
                    ' 10 and 12. Smax is reached only if the Double steps land on it exactly.
                    For s1 = Smin To Smax Step DS
                        For ib = Rnum0 To LL
                            'get the area of the bar
                            OU.RTop(0) = R(ib)
                            ' Steel per slab width. With Bf = 12, s1 = 6 and Ast = 0.31, AsTop =
                            ' 0.62 and NRtop = 2 bars.
                            OU.AsTop(0) = (OU.RTop(0).Ast * OU.Bf / s1)
                            OU.NRtop(0) = OU.Bf / s1
                            rnum += 1
                            ' The six arrays are parallel and indexed by rnum. ReDim Preserve
                            ' grows them by one slot per candidate and keeps the earlier entries.
                            ReDim Preserve Q0(rnum)
                            ReDim Preserve OK0(rnum)
                            ReDim Preserve q2(rnum)
                            ReDim Preserve R5(rnum)
                            ReDim Preserve V5(rnum)
                            ReDim Preserve OKREB(rnum)
                            R5(rnum) = OU.NRtop(0)
                            V5(rnum) = OU.RTop(0)
                            ' A spacing tighter than 2.5 bar diameters rejects the candidate
                            ' before any capacity check. Its Q0 and q2 keep their default zeros,
                            ' but OK0 is False, so it is never selected.
                            If s1 < (OU.RTop(0).D * 2.5) Then
                                OK0(rnum) = False
                            Else
                                'Check for minimum reinforcement
                                MinRebar = Concrete_Amin(0, OU)
                                ' Steel below the minimum is not rejected here. It is flagged in
                                ' OKREB, and the interaction check then uses four thirds of the
                                ' moment.
                                If OU.AsTop(0) < MinRebar Then
                                    OKREB(rnum) = True
                                End If
                                'Check for maximum reinforcement
                                MaxRebar = Concrete_Asmax_Comp(0, OU)
                                ' The doubled top area is compared with the maximum. Exceeding it
                                ' skips the capacity work, and the candidate stays rejected.
                                If OU.AsTop(0) + OU.AsTop(0) > MaxRebar Then
                                    OK0(rnum) = False
                                    GoTo CHECKLEAVE17
                                End If

                                Try
                                    ' The capacity check runs only for rectangular sections.
                                    ' Otherwise OK0 keeps its default False, and the candidate
                                    ' cannot be chosen.
                                    If OU.IsRect = True Then
                                        ' With an axial load, MR is the moment capacity at the
                                        ' factored load, and PU is the axial capacity reported by
                                        ' Pu_RectSlab for demand MC and capacity MR.
                                        If PP <> 0 Then
                                            'Calculate Ultimate Concrete Moment
                                            MR = Mu_RectConc(OU, PP * MyFS, False, 1)
                                            'Calculate the ultimate axial capacity on the wall slab with the ultimate moment If moment Is positive
                                            PU = Pu_RectSlab(OU, MC, PP * MyFS, MR, 1)
                                        Else
                                            'If moment Is zero then calculate the uniaxial moment strength w/o compression or tension
                                            MR = Mn_Conc_Rect(0, OU, True, Codes(0), 1)
                                            ' PU = 1 with PP = 0 makes the axial term of the ratio
                                            ' exactly zero, so only MC / MR counts.
                                            PU = 1
                                        End If
                                        'Check to see if the moment capacity of the slab exceeds the demand
                                        If PP >= 0 Then
                                            ' The capacity must have the same sign as the load: a
                                            ' compressive or zero PP needs PU >= 0, and a tensile
                                            ' PP needs PU < 0. A zero PU is accepted here.
                                            If PU >= 0 Then
                                                OK0(rnum) = True
                                            Else
                                                OK0(rnum) = False
                                            End If
                                        Else
                                            If PU < 0 Then
                                                OK0(rnum) = True
                                            Else
                                                OK0(rnum) = False
                                            End If
                                        End If
                                    End If
                                Catch exc As Exception
                                    ' Any failure in the capacity helpers rejects the candidate.
                                    ' PU = 0 then makes the ratio below non-finite.
                                    PU = 0
                                    OK0(rnum) = False
                                End Try


                                Try
                                    If OKREB(rnum) = False Then
                                        ' Interaction ratio. With PP*MyFS = 50, PU = 200, MC = 30
                                        ' and MR = 50, the result is sqrt(0.0625 + 0.36) = 0.65,
                                        ' which passes because it is at most 1.
                                        area = Sqrt((PP * MyFS / PU) ^ 2 + (MC / MR) ^ 2)
                                    Else
                                        ' For a below-minimum candidate the moment term uses 4/3
                                        ' of MC. With the same numbers the ratio is sqrt(0.0625 +
                                        ' 0.64) ≈ 0.84.
                                        area = Sqrt((PP * MyFS / PU) ^ 2 + (4 * MC / (3 * MR)) ^ 2)
                                    End If
                                Catch exc As Exception
                                    OK0(rnum) = False
                                    ' Double division by zero gives Infinity or NaN rather than an
                                    ' exception, and both fail the "<= 1.0" test. This handler
                                    ' covers other failures, and the value 100000 fails the test
                                    ' too.
                                    area = 100000
                                End Try
                                ' Q0 holds the steel area that the selection below minimizes, and
                                ' q2 holds the ratio.
                                Q0(rnum) = OU.AsTop(0)
                                q2(rnum) = area
CHECKLEAVE17:
                            End If

                        Next
                    Next

                    ' c1 starts at 1000000 as a sentinel, so the first passing candidate always
                    ' replaces it. Each later pass must have strictly less steel.
                    c1 = 1000000
                    For L = 0 To rnum
                        If OK0(L) = True And q2(L) <= 1.0 Then
                            ' Because the comparison is strict, ties keep the earlier candidate,
                            ' which is the smaller spacing and then the earlier bar in R. StartI
                            ' records the winner for the note shown below.
                            If Q0(L) < c1 Then
                                OU.RTop(0) = V5(L)
                                OU.AsTop(0) = Math.Round(Q0(L), 3)
                                OU.NRtop(0) = Math.Round(R5(L), 3)
                                OK = True
                                c1 = Q0(L)
                                StartI = L
                            End If
                        End If
                    Next

                    ' Thickening continues while OU.D < Dmax, so the last thickness tried can
                    ' exceed Dmax by up to one step. With D = 10, Dmax = 11 and DSslab = 4, D = 14
                    ' is searched.
                    If OK = False And IncreaseThickness = True Then
                        If OU.D < Dmax Then
                            OU.D = OU.D + DSslab
                        Else
                            Exit Do
                        End If
                    Else
                        Exit Do
                    End If
                Loop

                If OK = True Then
                    ' Warns the user when the chosen layout only passed under the 4/3 moment rule
                    ' for below-minimum steel.
                    If OKREB(StartI) = True Then
                        Dim MS As String = "Minimum reinforcement for 4/3 max moment Controls" & vbCrLf & _
                        "Minimum required top reinforcement."
                        MsgBox(MS, , "DEEP: Note")
                    End If
                    ' The winning bar, area, count and any thickened D replace the caller's slab.
                    CopySlab(OU, S)
                End If

                GoTo EndOFRedesignTOP
            ElseIf MyI.UnitSystem >= unit_system.SI Then 'Metric System
                ' RU maps project units to working units. Its factors scale forces (F), moments
                ' (M), lengths (Dx, D), areas (A) and the concrete property (g).
                RU = DetermineUnitConvertor(UnitConvert(MyI.UnitSystem - 1), UnitConvert(0))
                Dim SI As Integer = 1
                ResetProjectInfo(SU, SI)

                ' The thickness step and limit are scaled by RU.Dx to match OU.D after
                ' ModifyUnits_Slab.
                Dim DS2 As Double = DSslab * RU.Dx
                Dim Dmax1 As Double = Dmax * RU.Dx

                'Convert inputs to metric
                PP *= RU.F
                ' M is changed only locally because it is passed ByVal. PP is converted just
                ' above.
                M *= RU.M
                CopySlab(S, OU)
                ' OU now holds S in working units. The reverse call after the loop restores the
                ' project units.
                ModifyUnits_Slab(OU, RU, False)

                Do

                    Dim SIU As Integer = 1
                    Dim Fc1 As Double = FC * RU.g

                    area = W_Slab(OU, SIU, MyI, Fc1)
                    q1 = 0
                    q = 0
                    MC = M * MyFS
                    rnum = -1
                    For s1 = Smin To Smax Step DS
                        For ib = Rnum0 To LL
                            'get the area of the bar
                            OU.RTop(0) = R(ib)
                            ' R is in the project's units, OU in the working units.
                            OU.RTop(0).D *= RU.D : OU.RTop(0).Ast *= RU.A
                            ' Same per-width steel area and bar count as the English branch, using
                            ' the converted bar.
                            OU.AsTop(0) = (OU.RTop(0).Ast * OU.Bf / s1)
                            OU.NRtop(0) = OU.Bf / s1
                            rnum += 1
                            ReDim Preserve Q0(rnum)
                            ReDim Preserve OK0(rnum)
                            ReDim Preserve q2(rnum)
                            ReDim Preserve R5(rnum)
                            ReDim Preserve V5(rnum)
                            R5(rnum) = OU.NRtop(0)
                            V5(rnum) = OU.RTop(0)

                            'Check for minimum reinforcement
                            MinRebar = Concrete_Amin(0, OU)
                            ' Here steel below the minimum rejects the candidate outright. This
                            ' branch has no spacing-versus-diameter check and no 4/3 moment rule.
                            If OU.AsTop(0) < MinRebar Then
                                OK0(rnum) = False
                                GoTo CHECKLEAVE310
                            End If

                            'Check for maximum reinforcement
                            MaxRebar = Concrete_Asmax_Comp(0, OU)
                            ' As in the English branch, twice AsTop must not exceed the maximum.
                            If OU.AsTop(0) + OU.AsTop(0) > MaxRebar Then
                                OK0(rnum) = False
                                GoTo CHECKLEAVE310
                            End If
                            Try
                                If OU.IsRect = True Then
                                    If PP <> 0 Then
                                        'Calculate Ultimate Concrete Moment
                                        MR = Mu_RectConc(OU, PP * MyFS, False, 1)
                                        'Calculate the ultimate axial capacity on the wall slab with the ultimate moment If moment Is positive
                                        PU = Pu_RectSlab(OU, MC, PP * MyFS, MR, 1)
                                    Else
                                        'If moment Is zero then calculate the uniaxial moment strength w/o compression or tension
                                        MR = Mn_Conc_Rect(0, OU, True, Codes(0), 1)
                                        PU = 1
                                    End If
                                    'Check to see if the moment capacity of the slab exceeds the demand
                                    If PP >= 0 Then
                                        ' A strictly positive PU is required for compressive or
                                        ' zero load, so PU = 0 is rejected here.
                                        If PU > 0 Then
                                            OK0(rnum) = True
                                        Else
                                            OK0(rnum) = False
                                        End If
                                    Else
                                        If PU < 0 Then
                                            OK0(rnum) = True
                                        Else
                                            OK0(rnum) = False
                                        End If
                                    End If
                                End If
                            Catch exc As Exception
                                PU = 0
                                OK0(rnum) = False
                            End Try

                            Try
                                ' Only the plain ratio applies, since no candidate is flagged for
                                ' below-minimum steel in this branch.
                                area = Sqrt((PP * MyFS / PU) ^ 2 + (MC / MR) ^ 2)
                            Catch exc As Exception
                                OK0(rnum) = False
                                area = 100000
                            End Try
                            Q0(rnum) = OU.AsTop(0)
                            q2(rnum) = area
CHECKLEAVE310:
                        Next
                    Next

                    ' Same least-steel selection among candidates with OK0 True and a ratio of at
                    ' most 1. No StartI is recorded because no note follows.
                    c1 = 1000000
                    For L = 0 To rnum
                        If OK0(L) = True And q2(L) <= 1.0 Then
                            If Q0(L) < c1 Then
                                OU.RTop(0) = V5(L)
                                OU.AsTop(0) = Math.Round(Q0(L), 3)
                                OU.NRtop(0) = Math.Round(R5(L), 3)
                                OK = True
                                c1 = Q0(L)
                            End If
                        End If
                    Next

                    ' Dmax1 and DS2 are in working units, so the comparison matches the converted
                    ' OU.D.
                    If OK = False And IncreaseThickness = True Then
                        If OU.D < Dmax1 Then
                            OU.D = OU.D + DS2
                        Else
                            Exit Do
                        End If
                    Else
                        Exit Do
                    End If
                Loop

                If OK = True Then

                End If


                ' Results are converted back and copied into S only when OK is True.
                Try
                    'Convert outputs to English 
                    RU = DetermineUnitConvertor(UnitConvert(0), UnitConvert(MyI.UnitSystem - 1))
                    ' RU is rebuilt in the opposite direction so that OU returns to project units
                    ' before any copy.
                    ModifyUnits_Slab(OU, RU, False)
                Catch exc As Exception
                    MsgBox(exc.ToString, , "DEEP: ERROR CONVERTING UNITS TEMP SLABS")
                End Try
                Try
                    ' S receives OU only after the reverse conversion, so the caller never sees
                    ' working-unit values.
                    If OK = True Then CopySlab(OU, S)
                Catch exc As Exception
                    MsgBox(exc.ToString, , "DEEP: ERROR PASSING PARAMETERS TO PERMANENT SLABS")
                End Try
                GoTo EndOFRedesignTOP
            End If
        Catch exc As Exception
            ' Errors are reported in a message box rather than raised, and the function still
            ' returns OK.
            MsgBox(exc.ToString, , "DEEP: REDESIGN DIAPHRAGM WALL CONCRETE ERROR")
        End Try
EndOFRedesignTOP:

        ' Every path reaches this label, including the M = 0 shortcut.
        Return OK
    End Function
    ''' <summary>
    ''' Circular counterpart of the wall slab redesign. Bars are counted around the perimeter
    ''' through the bar centres, and moment capacity comes from CIRCOL_Mult, which needs the rebar
    ''' modulus taken from MREB. Growing the section raises the diameter OU.D and recomputes the
    ''' area OU.A. Returns True and overwrites S only when a candidate passes.
    ''' </summary>
    Public Function Redesign_WallSlab_CIRcolTop(ByRef S As Slab, ByVal M As Double, ByVal P As Double, ByRef MyFS As Double, _
                                   ByRef Lu As Double, ByRef R() As Rebar, ByVal Smin As Double, _
                                   ByVal Smax As Double, ByVal DS As Double, _
                                   ByVal IncreaseThickness As Boolean, ByVal Dmax As Double, _
                                   ByVal DSslab As Double, _
                                   ByVal MyI As ProjectInformation, ByRef MCONC() As StructuralMaterial, ByRef MREB() As StructuralMaterial)

        Dim OK As Boolean = False
        Dim PP As Double

        'Override axial load for now
        PP = P

        Dim OK0() As Boolean

        Dim RU As UnitConversion
        Dim SU As ProjectInformation

        Dim Rnum0 As Integer = 0
        'find the position of rebar with the lowest area
        Dim LL As Integer = R.GetUpperBound(0)

        ' PL is only used in the metric branch, as the converted concrete property passed to
        ' W_Slab.
        Dim PL As Double = MCONC(S.ConcMatIndex).G

        ' Es is the rebar material's modulus, passed to every CIRCOL_Mult call.
        Dim Es As Double = MREB(S.RebarMatIndex).E

        ' Same bar family filtering as the wall slab routine. It runs before the Try, so an
        ' exception here reaches the caller instead of the message box.
        If S.RTop(0).Name.Substring(0, 1) = "#" Then
            For I = 0 To LL
                If R(I).Name.Substring(0, 1) = "D" Then
                    LL = I - 1
                    Exit For
                End If
            Next
        End If


        If S.RTop(0).Name.Substring(0, 1) = "D" Then 'DEFORMED
            For I = 0 To LL
                If R(I).Name.Substring(0, 1) = "D" Then
                    Rnum0 = I
                    Exit For
                End If
            Next
        End If

        ' Exceptions from here on are shown in a message box, and the function returns OK.
        Try
            If M = 0 Then
                OK = True
                GoTo EndOFRedesignCircolTOP
            End If

            Dim MC As Double
            Dim MR As Double
            Dim PU As Double
            Dim MinRebar, MaxRebar As Double
            Dim OU As Slab
            Dim area, q1 As Double

            Dim rnum As Integer
            Dim c1 As Double
            Dim q As Double = 0
            Dim StartI As Integer
            Dim Q0() As Double
            Dim q2() As Double
            Dim R5() As Double
            Dim V5() As Rebar
            Dim OKREB() As Boolean
            ' IRR passes the project's unit system to CIRCOL_Mult in both branches.
            Dim IRR As Integer = MyI.UnitSystem
            Dim DCOL As Double
            ' English branch: no unit conversion.
            If MyI.UnitSystem = unit_system.ENGLISH Then                           'English System
                CopySlab(S, OU)

                Do
                    q = 0
                    area = 0
                    q1 = OU.Bf / 12
                    'Calculate Moment Demand
                    MC = M * MyFS
                    'Effective column circumference
                    DCOL = (OU.D - 2 * OU.Ctop(0)) * PI

                    rnum = -1
                    For s1 = Smin To Smax Step DS
                        For ib = Rnum0 To LL
                            'get the area of the bar
                            OU.RTop(0) = R(ib)
                            ' Bars fit around the circle of diameter D - 2*Ctop. With D = 24 and
                            ' Ctop = 3, DCOL = 18π ≈ 56.55, and s1 = 6 gives Round(9.42) = 9 bars.
                            ' Math.Round rounds halves to even, so 8.5 becomes 8.
                            OU.NRtop(0) = Math.Round(DCOL / s1, 0)
                            OU.AsTop(0) = OU.RTop(0).Ast * OU.NRtop(0)
                            ' All the steel is counted as AsTop, so the bottom area is cleared to
                            ' keep it out of the helper checks.
                            OU.AsBot(0) = 0
                            rnum += 1
                            ReDim Preserve Q0(rnum)
                            ReDim Preserve OK0(rnum)
                            ReDim Preserve q2(rnum)
                            ReDim Preserve R5(rnum)
                            ReDim Preserve V5(rnum)
                            ReDim Preserve OKREB(rnum)
                            R5(rnum) = OU.NRtop(0)
                            V5(rnum) = OU.RTop(0)
                            ' The spacing rule is the same as for the wall slab, measured along
                            ' the perimeter.
                            If s1 < (OU.RTop(0).D * 2.5) Then
                                OK0(rnum) = False
                            Else
                                'Check for minimum reinforcement
                                MinRebar = Concrete_Amin(0, OU)
                                If OU.AsTop(0) < MinRebar Then
                                    OKREB(rnum) = True
                                End If
                                'Check for maximum reinforcement
                                MaxRebar = Concrete_Asmax_Comp(0, OU)
                                ' Unlike the wall slab check, the single AsTop is compared with
                                ' the maximum without doubling.
                                If OU.AsTop(0) > MaxRebar Then
                                    OK0(rnum) = False
                                    GoTo CHECKLEAVE1
                                End If

                                Try
                                    ' The capacity check still runs only when OU.IsRect is True.
                                    ' Otherwise OK0 stays False for the candidate.
                                    If OU.IsRect = True Then
                                        ' CIRCOL_Mult receives the unfactored PP, while
                                        ' Pu_RectSlab receives the factored load.
                                        If PP <> 0 Then
                                            'Calculate Moment Due to the given Axial Load
                                            MR = CIRCOL_Mult(OU, IRR, PP, OU.IsSpiral, OU.Fy, OU.Rv.Ast, Es, MyI)
                                            'Calculate the ultimate axial capacity on the wall slab with the ultimate moment If moment Is positive
                                            PU = Pu_RectSlab(OU, MC, PP * MyFS, MR, 1)
                                        Else
                                            'If moment Is zero then calculate the uniaxial moment strength w/o compression or tension
                                            MR = CIRCOL_Mult(OU, IRR, P, OU.IsSpiral, OU.Fy, OU.Rv.Ast, Es, MyI)
                                            ' PU = 1 with zero axial load removes the axial term,
                                            ' as in the wall slab routine.
                                            PU = 1
                                        End If
                                        'Check to see if the moment capacity of the slab exceeds the demand
                                        If PP >= 0 Then
                                            If PU >= 0 Then
                                                OK0(rnum) = True
                                            Else
                                                OK0(rnum) = False
                                            End If
                                        Else
                                            If PU < 0 Then
                                                OK0(rnum) = True
                                            Else
                                                OK0(rnum) = False
                                            End If
                                        End If
                                    End If
                                Catch exc As Exception
                                    PU = 0
                                    OK0(rnum) = False
                                End Try


                                Try
                                    If OKREB(rnum) = False Then
                                        area = Sqrt((PP * MyFS / PU) ^ 2 + (MC / MR) ^ 2)
                                    Else
                                        area = Sqrt((PP * MyFS / PU) ^ 2 + (4 * MC / (3 * MR)) ^ 2)
                                    End If
                                    ' A zero ratio with zero moment demand, which is possible when
                                    ' MyFS is zero, is set to 10 so that the candidate fails the
                                    ' ratio test.
                                    If area = 0 And MC = 0 Then
                                        area = 10
                                    End If
                                Catch exc As Exception
                                    OK0(rnum) = False
                                    area = 100000
                                End Try
                                Q0(rnum) = OU.AsTop(0)
                                q2(rnum) = area
CHECKLEAVE1:
                            End If

                        Next
                    Next

                    c1 = 1000000
                    For L = 0 To rnum
                        If OK0(L) = True And q2(L) <= 1.0 Then
                            If Q0(L) < c1 Then
                                OU.RTop(0) = V5(L)
                                OU.AsTop(0) = Math.Round(Q0(L), 3)
                                OU.NRtop(0) = Math.Round(R5(L), 3)
                                OK = True
                                c1 = Q0(L)
                                StartI = L
                            End If
                        End If
                    Next

                    ' Same growth rule as the wall slab, so the last diameter can overshoot Dmax
                    ' by up to one step.
                    If OK = False And IncreaseThickness = True Then
                        If OU.D < Dmax Then
                            OU.D = OU.D + DSslab
                            ' Keeps the gross area consistent with the new diameter. D = 24 gives
                            ' A ≈ 452.4.
                            OU.A = PI * OU.D ^ 2 / 4
                        Else
                            Exit Do
                        End If
                    Else
                        Exit Do
                    End If
                Loop

                If OK = True Then
                    If OKREB(StartI) = True Then
                        Dim MS As String = "Minimum reinforcement for 4/3 max moment Controls" & vbCrLf & _
                        "Minimum required top reinforcement."
                        MsgBox(MS, , "DEEP: Note")
                    End If
                    CopySlab(OU, S)
                End If

                GoTo EndOFRedesignCircolTOP
            ElseIf MyI.UnitSystem >= unit_system.SI Then 'Metric System
                ' Metric branch: the loads and OU are converted to working units as in the wall
                ' slab routine.
                RU = DetermineUnitConvertor(UnitConvert(MyI.UnitSystem - 1), UnitConvert(0))
                Dim SI As Integer = 1
                ResetProjectInfo(SU, SI)
                'Convert units
                'Find the diameter increase needed
                Dim DS2 As Double = DSslab / RU.D
                'Find the maximum column sizes
                Dim Dmax1 As Double = Dmax / RU.D
                'Convert inputs to metric
                PP *= RU.F
                ' The diameter step and limit computed just above are divided by RU.D rather than
                ' multiplied.
                M *= RU.M
                CopySlab(S, OU)
                ModifyUnits_Slab(OU, RU, False)

                Do
                    Dim SIU As Integer = 1
                    ' Fc1 is the concrete property in working units, passed to W_Slab.
                    Dim Fc1 As Double = PL * RU.g
                    'Get the self weight of the column
                    area = W_Slab(OU, SIU, MyI, Fc1)
                    q1 = 0
                    q = 0
                    'Calculate Moment Demand
                    MC = M * MyFS
                    'Effective column circumference
                    DCOL = (OU.D - 2 * OU.Ctop(0)) * PI
                    rnum = -1
                    For s1 = Smin To Smax Step DS
                        For ib = Rnum0 To LL
                            'get the area of the bar
                            OU.RTop(0) = R(ib)
                            ' Same perimeter bar count and area as the English branch.
                            OU.NRtop(0) = Math.Round(DCOL / s1, 0)
                            OU.AsTop(0) = OU.RTop(0).Ast * OU.NRtop(0)
                            OU.AsBot(0) = 0
                            rnum += 1
                            ReDim Preserve Q0(rnum)
                            ReDim Preserve OK0(rnum)
                            ReDim Preserve q2(rnum)
                            ReDim Preserve R5(rnum)
                            ReDim Preserve V5(rnum)
                            R5(rnum) = OU.NRtop(0)
                            V5(rnum) = OU.RTop(0)


                            'Check for minimum reinforcement
                            MinRebar = Concrete_Amin(0, OU)
                            ' Here steel below the minimum rejects the candidate outright, and no
                            ' 4/3 rule is applied.
                            If OU.AsTop(0) < MinRebar Then
                                OK0(rnum) = False
                                GoTo CHECKLEAVE
                            End If

                            'Check for maximum reinforcement
                            MaxRebar = Concrete_Asmax_Comp(0, OU)
                            ' The single AsTop is compared with the maximum, as in the English
                            ' circular branch.
                            If OU.AsTop(0) > MaxRebar Then
                                OK0(rnum) = False
                                GoTo CHECKLEAVE
                            End If


                            Try
                                If OU.IsRect = True Then
                                    ' Here CIRCOL_Mult receives SU, the record filled by
                                    ' ResetProjectInfo with SI = 1, instead of MyI.
                                    If PP <> 0 Then
                                        'Calculate Moment Due to the given Axial Load
                                        MR = CIRCOL_Mult(OU, IRR, PP, OU.IsSpiral, OU.Fy, OU.Rv.Ast, Es, SU)
                                        'Calculate the ultimate axial capacity on the wall slab with the ultimate moment If moment Is positive
                                        PU = Pu_RectSlab(OU, MC, PP * MyFS, MR, 1)
                                    Else
                                        'If moment Is zero then calculate the uniaxial moment strength w/o compression or tension
                                        MR = CIRCOL_Mult(OU, IRR, P, OU.IsSpiral, OU.Fy, OU.Rv.Ast, Es, SU)
                                        PU = 1
                                    End If
                                    'Check to see if the moment capacity of the slab exceeds the demand
                                    If PP >= 0 Then
                                        If PU > 0 Then
                                            OK0(rnum) = True
                                        Else
                                            OK0(rnum) = False
                                        End If
                                    Else
                                        If PU < 0 Then
                                            OK0(rnum) = True
                                        Else
                                            OK0(rnum) = False
                                        End If
                                    End If
                                End If
                            Catch exc As Exception
                                PU = 0
                                OK0(rnum) = False
                            End Try

                            Try
                                ' The plain interaction ratio applies, without the zero-moment
                                ' override used in the English branch.
                                area = Sqrt((PP * MyFS / PU) ^ 2 + (MC / MR) ^ 2)
                            Catch exc As Exception
                                OK0(rnum) = False
                                area = 100000
                            End Try
                            Q0(rnum) = OU.AsTop(0)
                            q2(rnum) = area
CHECKLEAVE:
                        Next
                    Next

                    ' Least-steel selection among passing candidates, with ties kept in favour of
                    ' the earlier one.
                    c1 = 1000000
                    For L = 0 To rnum
                        If OK0(L) = True And q2(L) <= 1.0 Then
                            If Q0(L) < c1 Then
                                OU.RTop(0) = V5(L)
                                OU.AsTop(0) = Math.Round(Q0(L), 3)
                                OU.NRtop(0) = Math.Round(R5(L), 3)
                                OK = True
                                c1 = Q0(L)
                            End If
                        End If
                    Next

                    If OK = False And IncreaseThickness = True Then
                        ' Dmax1 and DS2 are in working units, matching OU.D after conversion.
                        If OU.D < Dmax1 Then
                            OU.D = OU.D + DS2
                            OU.A = PI * OU.D ^ 2 / 4
                        Else
                            Exit Do
                        End If
                    Else
                        Exit Do
                    End If
                Loop

                If OK = True Then


                End If


                ' The slab is converted back and copied into S only when OK is True.
                Try
                    'Convert outputs to English 
                    RU = DetermineUnitConvertor(UnitConvert(0), UnitConvert(MyI.UnitSystem - 1))
                    ' Restores OU to project units before it can be copied into S.
                    ModifyUnits_Slab(OU, RU, False)
                Catch exc As Exception
                    MsgBox(exc.ToString, , "DEEP: ERROR CONVERTING UNITS TEMP SLABS")
                End Try
                Try
                    ' Only a successful search overwrites the caller's slab.
                    If OK = True Then CopySlab(OU, S)
                Catch exc As Exception
                    MsgBox(exc.ToString, , "DEEP: ERROR PASSING PARAMETERS TO PERMANENT SLABS")
                End Try
                GoTo EndOFRedesignCircolTOP
            End If
        Catch exc As Exception
            ' Reported errors do not propagate. The returned value is OK as it stood when the
            ' exception occurred.
            MsgBox(exc.ToString, , "DEEP: REDESIGN DIAPHRAGM WALL CONCRETE ERROR")
        End Try
EndOFRedesignCircolTOP:

        ' Every path in the circular routine returns here, including the M = 0 shortcut.
        Return OK
    End Function
#End Region


End Module
