' Builds the support and surcharge entries of a design section from the values typed into the
' wizard form. WizardSupports turns the chosen layout into a list of support elevations measured
' down from the top level. The layout is equal spacing, a fixed step or a grid of depths. It may
' grow the shared Tiebacks, Struts and Slabs arrays to match, then fills DS.Supports per support
' type and sizes each support's per-stage arrays. WizardSurcharges replaces DS.LineLoads and
' DS.Surcharges with nothing, one triangular load or one or two constant blocks on the wall, each
' with entries for stages 0 to nST. Text is read with CDbl, so non-numeric input throws, and only
' WizardSupports' Try block turns that into a message box.
Option Strict Off
Option Explicit On
Imports CBIOS4NET.services.io.streams
Imports System.Math
Imports CBIOS4NET.services.io
Imports NORNETO.Mod_Math

Partial Module ModMain

#Region "GENERAL VARIABLES"

    ' DEFINITION OF ARRAY SUPPORTS

    ' DEFINITION OF BEAMS

#End Region

    ''' <summary>
    ''' Results go only into DS.Supports and the module-level Tiebacks, Struts and Slabs arrays. SP
    ''' is never read or written here. The count of supports ends up in n, which stays -1 when no
    ''' support fits above L, and that makes the L2 block clear DS.Supports.
    ''' </summary>
    Public Sub WizardSupports(ByRef SP() As Support, ByRef FRM As FRM_Wizard, ByRef DS As MOD_DesignSections.DesignSection)

        Dim IND, n, k, I As Integer
        Dim sups() As Double
        Dim L, D, h As Double
        Dim E As Integer
        Dim dum As Double

        Dim InclinationAngle As Double

        Dim LL, angB As Double
        Dim theta As Double
        Dim dumA As Double
        Dim ht, lh, ld As Double
        Dim mval, x1, z1, x2, z2, clipD, clipL, Y As Double
        Dim dist As Double
        Dim Lfix, Angle, S As Double
        Dim txtinput As Boolean
        Dim LinTB As Boolean

        Dim cantD As Double
        Dim H1 As Double

        ' These CDbl reads sit before the Try, so an invalid entry here is raised to the caller
        ' rather than shown in the message box.
        dumA = CDbl(FRM.TXT_D1.Text)

        h = CDbl(FRM.TXT_h.Text)

        H1 = CDbl(FRM.TXT_Top.Text)

        ' Define Number of Supports Row, Number of Supports 

        cantD = CDbl(FRM.TXT_CantD.Text)
        L = CDbl(FRM.TXT_D.Text)
        D = CDbl(FRM.TXT_h2.Text)

        Try

            If FRM.RB_SUP_EL1.Checked = True Then

                If FRM.CHK_EquallySpace.Checked = True Then

                    ' n is the upper bound of sups, one less than the requested count. A count of
                    ' 0 gives n = -1, so no array is created and no support is defined.
                    n = CInt(CDbl(FRM.TXT_Nsupports.Text) - 1)

                    ' A cantD that reaches L leaves no room for supports, so the jump skips all
                    ' filling and the L2 block clears DS.Supports.
                    If cantD >= L Then
                        n = -1
                        GoTo L2

                    ElseIf n >= 0 And cantD < L Then

                        ReDim sups(0 To n)

                    End If

                    If n > 0 And cantD < L Then

                        ' h is reused here as the spacing. The span from dumA to L is split into n
                        ' + 1 parts, so the last support stays one spacing above L. Example: L =
                        ' 10, dumA = 2 and 3 supports (n = 2) give h = 2.667 and depths 2, 4.667
                        ' and 7.334. With H1 = 100 these become elevations 98, 95.333 and 92.666.
                        h = Math.Round(((L - dumA) / (n + 1)), 3)
                        dum = dumA
                        For IND = 0 To n Step +1
                            sups(IND) = dum
                            dum = dum + h
                        Next

                        For IND = 0 To n Step +1
                            sups(IND) = H1 - sups(IND)
                        Next

                    ElseIf n = 0 Then
                        If cantD < L Then
                            ' IND is still 0 here because no loop has run yet in this call, so
                            ' this fills the single slot.
                            sups(IND) = H1 - dumA
                        Else
                            sups(IND) = H1
                        End If

                    End If

                End If

                'NOT EQUALLY SPACED

                If FRM.CHK_EquallySpace.Checked = False Then
                    ' Depths start at dumA and step by h + D while they stay above L. Example:
                    ' dumA = 2, h = 3, D = 0.5 and L = 10 give depths 2, 5.5 and 9, so n = 2. A
                    ' dumA at or past L leaves n at -1.
                    n = -1
                    If cantD >= L Then
                        n = -1
                        GoTo L2
                    End If
                    dum = dumA
                    While dum < L
                        n = n + 1
                        ReDim Preserve sups(0 To n)
                        sups(n) = dum
                        dum = dum + h + D
                    End While

                    For IND = 0 To n Step +1
                        sups(IND) = H1 - sups(IND)
                    Next

                End If
            ElseIf FRM.RB_SUP_EL2.Checked = True Then

                ' Rows.Count - 2 is the last index read, so the grid's final row is never taken as
                ' a support.
                n = FRM.DGR.Rows.Count - 2
                ReDim sups(0 To n)

                For IND = 0 To n Step +1
                    ' Column 0 holds depths below the top. A parse failure is passed on to
                    ' the outer handler, which shows it.
                    sups(IND) = H1 - FRM.DGR.Item(0, IND).Value
                Next

            End If

            If FRM.CHK_NewSupportSections.Checked = True Then
                If FRM.RB_Fixed.Checked = False Or FRM.RB_Spring.Checked = False Then
                    If n >= 0 Then
                        If FRM.RB_Tieback.Checked = True Then
                            ' The section arrays grow to n. New entries copy entry 0 and get a
                            ' numbered name, and existing entries are kept. The UseWire loops
                            ' start at the old bound E, so they touch the old last entry and any
                            ' new ones, never entries below E.
                            E = Tiebacks.GetUpperBound(0)
                            If n > E Then
                                ReDim Preserve Tiebacks(0 To n)
                                If (n > 0) Then
                                    For IND = E + 1 To n Step +1
                                        Tiebacks(IND) = Tiebacks(0)
                                        Tiebacks(IND).Name = "Tieback " & CStr(IND)
                                    Next
                                End If
                            End If

                            If FRM.CHK_TBModelAsWires.Checked = True Then
                                For IND = E To n Step +1
                                    Tiebacks(IND).UseWire = True
                                Next
                            Else
                                For IND = E To n Step +1
                                    Tiebacks(IND).UseWire = False
                                Next
                            End If
                        End If

                        ' Rakers share the Struts array with struts.
                        If FRM.RB_Strut.Checked = True Or FRM.RB_Raker.Checked = True Then
                            E = Struts.GetUpperBound(0)
                            If n > E Then
                                ReDim Preserve Struts(0 To n)
                                If (n > 0) Then
                                    For IND = E + 1 To n Step +1
                                        Struts(IND) = Struts(0)
                                        Struts(IND).Name = "Strut " & CStr(IND)
                                    Next
                                End If
                            End If
                        End If

                        If FRM.RB_Slab.Checked = True Then
                            E = Slabs.GetUpperBound(0)
                            If n > E Then
                                ReDim Preserve Slabs(0 To n)
                                If (n > 0) Then
                                    For IND = E + 1 To n Step +1
                                        Slabs(IND) = Slabs(0)
                                        Slabs(IND).Name = "Slab " & CStr(IND)
                                    Next
                                End If
                            End If
                        End If

                    End If
                End If
            End If


            ' k is the support type code stored in Type and used by the Select Case below: 0
            ' tieback, 1 strut, 2 raker, 3 slab, 4 fixed, 5 spring. When several of these tests
            ' pass, the last one wins.
            If FRM.RB_Tieback.Checked = True Then
                k = 0
            End If

            If FRM.RB_Strut.Checked = True Then
                k = 1
            End If

            If FRM.RB_Raker.Checked = True Then
                k = 2
            End If

            If FRM.RB_Slab.Checked = True Then
                k = 3
            End If

            If FRM.RB_Fixed.Checked = True Then
                k = 4
            End If

            If FRM.RB_Spring.Checked = True Then
                k = 5
            End If

            If n >= 0 Then
                ' ReDim without Preserve rebuilds every support, so all values from earlier wizard
                ' runs are lost.
                ReDim DS.Supports(0 To n)

                '//////////////////////////DEFINITION OF SUPPORT SECTION///////////////////////////////////

                For IND = 0 To n Step +1
                    DS.Supports(IND).WaleBeamIndex = -1
                    DS.Supports(IND).WaleBeamIndexEnd = -1
                    DS.Supports(IND).Z = sups(IND)
                    ' Every support sits at the wall's X plus its width W. X is written again
                    ' after the Select Case.
                    DS.Supports(IND).X = DS.MyWall(0).X + DS.MyWall(0).W
                    DS.Supports(IND).S = CDbl(FRM.TXT_S.Text)
                    ' Fixed Support: embedment length
                    DS.Supports(IND).Rfix = 50 '(m)
                    DS.Supports(IND).Type = k

                    If FRM.CHK_NewSupportSections.Checked = True Then
                        E = IND
                    Else
                        ' Without new sections, every support points at the one section picked in
                        ' the combo box. A SelectedIndex of -1 (nothing picked) is raised to 0.
                        E = Max(0, FRM.CBX_Index.SelectedIndex)

                    End If
                    Select Case k


                        Case Is = 0

                            ' (x1, z1) is a point Lb plus the wall width behind the wall X, at
                            ' depth TXT_D below the wall top. The tieback line through the support
                            ' point is intersected with a line through this point.
                            dist = CDbl(FRM.TXT_Lb.Text) + DS.MyWall(0).W

                            x1 = DS.MyWall(0).X - dist
                            dist = CDbl(FRM.TXT_D.Text)
                            z1 = DS.MyWall(0).Top - dist

                            angB = CDbl(FRM.TXT_AngleB.Text) * PI / (180)
                            theta = CDbl(FRM.TXT_Angle.Text) * PI / (180)

                            x2 = DS.Supports(IND).X
                            z2 = DS.Supports(IND).Z

                            mval = Math.Tan(theta)
                            If angB > 0 Then
                                txtinput = False
                                ' For angB > 0 the second slope is -tan(90° - angB). For example,
                                ' angB = 30° gives -1.732. Otherwise 0 is passed with txtinput
                                ' True. How LinesInfiniteIntersect reads this pair is defined in
                                ' that function.
                                clipD = -Math.Tan(PI / 2 - angB)
                            Else
                                txtinput = True
                                clipD = 0
                            End If
                            LinTB = LinesInfiniteIntersect(x1, z1, clipD, txtinput, x2, z2, mval, clipL, Y)

                            'Free Part Length 
                            If LinTB = True Then
                                ' The free length is the distance from the support point to the
                                ' intersection (clipL, Y), rounded to 0.1.
                                LL = Math.Round(Math.Sqrt((x2 - clipL) ^ 2 + (z2 - Y) ^ 2), 1)
                            End If

                            Lfix = CDbl(FRM.TXT_Lfix.Text)

                            Angle = CDbl(FRM.TXT_Angle.Text)
                            S = CDbl(FRM.TXT_S.Text)

                            DS.Supports(IND).Index = E

                        Case Is = 1
                            LL = CDbl(FRM.TXT_B.Text)

                            Lfix = 0
                            Angle = -180
                            S = CDbl(FRM.TXT_S.Text)
                            DS.Supports(IND).Index = E

                        Case Is = 2

                            Lfix = 0

                            Angle = -CDbl(FRM.TXT_Angle.Text) - 180

                            If FRM.CHK_RakersToSamePoint.Checked = False Then
                                If Not (Math.Abs(Math.Sin(Angle * PI / 180)) = 0) And Not (Math.Abs(Math.Sin(Angle * PI / 180)) = 1) Then
                                    ' ht is the vertical drop from this support to the level TXT_D
                                    ' below the wall top. The length along the raker is ht divided
                                    ' by |sin|. Example: ht = 6 at 45° gives LL = 8.485. TXT_B is
                                    ' then used as a horizontal limit on LL.
                                    ht = Math.Abs(sups(IND) - (DS.MyWall(0).Top - CDbl(FRM.TXT_D.Text)))
                                    LL = ht / Math.Abs(Math.Sin(Angle * PI / 180))
                                    ht = CDbl(FRM.TXT_B.Text)
                                    If LL * Math.Cos(Angle * PI / 180) > ht Then LL = ht / Math.Cos(Angle * PI / 180)
                                Else
                                    LL = CDbl(FRM.TXT_B.Text)
                                End If

                            Else
                                If Not (Math.Abs(Math.Sin(Angle * PI / 180)) = 0) And Not (Math.Abs(Math.Sin(Angle * PI / 180)) = 1) Then
                                    ' In this mode every raker ends where the first raker
                                    ' (sups(0)) meets the base level. lh is that fixed horizontal
                                    ' run, and ld is this support's own drop. Example: sups(0) is
                                    ' 6 above the base at 45°, so lh = 6. A support 3 above gives
                                    ' LL = 6.708 and Angle = -206.565, which becomes 153.435.
                                    ht = Math.Abs(sups(0) - (DS.MyWall(0).Top - CDbl(FRM.TXT_D.Text)))
                                    lh = ht / Math.Abs(Math.Tan(Angle * PI / 180))
                                    ld = Math.Abs(sups(IND) - (DS.MyWall(0).Top - CDbl(FRM.TXT_D.Text)))
                                    LL = Math.Sqrt(lh ^ 2 + ld ^ 2)
                                    Angle = Math.Round(-180 - Math.Atan(ld / lh) * 180 / PI, 3)

                                Else
                                    LL = CDbl(FRM.TXT_B.Text)
                                End If

                            End If
                            S = CDbl(FRM.TXT_S.Text)
                            Angle = 360 + Angle

                            DS.Supports(IND).Index = E

                            'Rakers (Strut)

                        Case Is = 3

                            LL = CDbl(FRM.TXT_B.Text)

                            Lfix = 0
                            Angle = -180
                            ' Slabs get S = 1 instead of the TXT_S spacing.
                            S = 1

                            DS.Supports(IND).Index = E

                        Case Is = 4

                            ' Fixed and spring supports take unit free and fixed lengths. Only the
                            ' spring takes its stiffness Kx from TXT_K.
                            LL = 1

                            Lfix = 1
                            Angle = 0
                            S = 1

                            DS.Supports(IND).Index = E

                        Case Is = 5

                            LL = 1

                            Lfix = 1
                            Angle = -180
                            S = CDbl(FRM.TXT_S.Text)
                            DS.Supports(IND).Kx = CDbl(FRM.TXT_K.Text)

                            DS.Supports(IND).Index = E

                    End Select

                    ' These writes replace the S set before the Select Case, so S ends up as the
                    ' value chosen per type.
                    DS.Supports(IND).Lfree = LL

                    DS.Supports(IND).Lfix = Lfix

                    DS.Supports(IND).Angle = Angle

                    DS.Supports(IND).S = S

                    DS.Supports(IND).X = DS.MyWall(0).X + DS.MyWall(0).W

                Next
            End If

            E = DS.Supports.GetUpperBound(0)

            I = E + 1


            'IF EXCAVATION STAGES ARE ASSIGNED THE NUMBER OF DEFINED SUPPORTS IS INCREASED
            'TO TAKE INTO ACCOUNT THE PRESTRESS IN THE EXCAVATION STAGE

            'INCREASE THE VARIABILE DIMENSION OF SUPPORTS TO MATCH DESIGN SITUATIONS

            If FRM.CHK_IncludeZeroLevel.Checked = True Then
                I = I + 1
            End If

            If FRM.RB_Paratie.Checked = True Or FRM.RB_AnalysisBoth.Checked = True Or FRM.RB_Paratie.Checked = True Then
                I = I + (E + 1)
            End If

            For IND = 0 To E Step +1

                ReDim Preserve DS.Supports(IND).IsActive(0 To I)
                ReDim Preserve DS.Supports(IND).Fx(0 To I)
                ReDim Preserve DS.Supports(IND).IsPrestressed(0 To I)
                ReDim Preserve DS.Supports(IND).Prestress(0 To I)
                ReDim Preserve DS.Supports(IND).IsActive(0 To I)
                ReDim Preserve DS.Supports(IND).IsFixedatEnd(0 To I)
                ReDim Preserve DS.Supports(IND).IsFixedatWall(0 To I)
                ReDim Preserve DS.Supports(IND).AutoLength(0 To I)

                '##########################NEW CODE FOR VERIFICATION OF STRUTS###########################
                ReDim Preserve DS.Supports(IND).Pall(0 To I)
                ReDim Preserve DS.Supports(IND).PallGEO(0 To I)
                ReDim Preserve DS.Supports(IND).Pult(0 To I)
                ReDim Preserve DS.Supports(IND).PallSTR(0 To I)
                ReDim Preserve DS.Supports(IND).PultGEO(0 To I)
                ReDim Preserve DS.Supports(IND).PultSTR(0 To I)
                ReDim Preserve DS.Supports(IND).ResultsExist(0 To I)
                ReDim Preserve DS.Supports(IND).StressCheck(0 To I)

                '##############################################################################################

                ReDim Preserve DS.Supports(IND).wL(0 To I)
                ReDim Preserve DS.Supports(IND).ThermalE(0 To I)
                ReDim Preserve DS.Supports(IND).TreatSlabAsPlug(0 To I)
                ReDim Preserve DS.Supports(IND).uBottom(0 To I)


                DS.Supports(IND).ResultsExist(I) = False
                DS.Supports(IND).StressCheck(I) = 0
                DS.Supports(IND).IsActive(I) = DS.Supports(IND).IsActive(0)
                DS.Supports(IND).Fx(I) = DS.Supports(IND).Fx(0)
                DS.Supports(IND).IsPrestressed(I) = False
                DS.Supports(IND).Prestress(I) = 0
                DS.Supports(IND).IsActive(I) = DS.Supports(IND).IsActive(0)
                DS.Supports(IND).IsFixedatEnd(I) = DS.Supports(IND).IsFixedatEnd(0)
                DS.Supports(IND).IsFixedatWall(I) = DS.Supports(IND).IsFixedatWall(0)
                DS.Supports(IND).AutoLength(I) = DS.Supports(IND).AutoLength(0)

            Next IND
L2:
            ' Both the early jumps and a layout without supports reach here with n < 0, and then
            ' no support array is left on the section.
            If n < 0 Then
                Try
                    DS.Supports = Nothing
                Catch ex As Exception

                End Try

            End If

        Catch ex As Exception
            MsgBox(ex.ToString, MsgBoxStyle.OkOnly, "DEEP: WIZARD SUPPORT ERROR")
        End Try

    End Sub

    ''' <summary>
    ''' nST is the last stage index. Every surcharge gets per-stage arrays 0 to nST, and all stages
    ''' receive the same values. The points are two depths on the wall at X = MyW.X, with only
    ''' horizontal pressure (qZ = 0).
    ''' </summary>
    Public Sub WizardSurcharges(ByRef FRM As FRM_Wizard, ByVal nST As Integer, ByRef MyW As Wall, ByRef DS As MOD_DesignSections.DesignSection)

        Dim Q1, q2, XQ1, XQ2 As Double
        Dim dum1, k As Integer
        Dim LL, lverts As Double

        Try
            ' Line loads are always cleared, so the wizard leaves only the surcharges built here.
            DS.LineLoads = Nothing
        Catch ex As Exception

        End Try

        'UPDATE ADDTIONAL SOIL SURCHARGES
        If FRM.RB_Q_doNotUse.Checked = True Then

            'THERE IS NO SURCHARGE BEHIND THE WALL

            Try
                DS.Surcharges = Nothing
            Catch ex As Exception

            End Try
        Else

            If FRM.RB_Q_triangular.Checked = True Then

                ' One surcharge with two points (X(+1) gives indices 0 and 1). Its pressure falls
                ' linearly from Q1 at the wall top to 0 at depth lverts.
                ReDim DS.Surcharges(0)

                'Dimension of Q components arrays is reduced to avoid zero singularities
                ReDim DS.Surcharges(0).X(+1)
                ReDim DS.Surcharges(0).IsActive(0 To nST)
                ReDim DS.Surcharges(0).qX(0 To 1, 0 To nST)
                ReDim DS.Surcharges(0).qZ(0 To 1, 0 To nST)
                ReDim DS.Surcharges(0).Z(0 To 1, 0 To nST)

                lverts = CDbl(FRM.TXT_LQ_Triang.Text)

                Q1 = CDbl(FRM.TXT_Qtriang.Text)

                DS.Surcharges(0).X(0) = MyW.X
                DS.Surcharges(0).X(1) = MyW.X

                DS.Surcharges(0).IsOnWall = True
                DS.Surcharges(0).IsSurface = False

                For dum1 = 0 To nST Step +1
                    DS.Surcharges(0).IsActive(dum1) = True

                    'If the load is longer than the wall then it is limited to wall length
                    DS.Surcharges(0).Z(0, dum1) = MyW.Top
                    DS.Surcharges(0).Z(1, dum1) = MyW.Top - lverts

                    ' Example of the longer case: lverts = 12, L = 10 and Q1 = 30 give 30 at
                    ' the top, falling to q2 = 5 at the wall bottom.
                    If lverts <= MyW.L Then
                        DS.Surcharges(0).qX(0, dum1) = Q1
                        DS.Surcharges(0).qX(1, dum1) = 0

                        DS.Surcharges(0).qZ(0, dum1) = 0
                        DS.Surcharges(0).qZ(1, dum1) = 0

                    Else
                        LL = lverts - MyW.L

                        ' When lverts exceeds the wall length, the lower point moves up to the
                        ' wall bottom. q2 is the linear pressure left at that depth.
                        q2 = Q1 * LL / lverts
                        DS.Surcharges(0).Z(1, dum1) = MyW.Top - MyW.L
                        DS.Surcharges(0).qX(0, dum1) = Q1
                        DS.Surcharges(0).qX(1, dum1) = q2

                        DS.Surcharges(0).qZ(0, dum1) = 0
                        DS.Surcharges(0).qZ(1, dum1) = 0

                    End If

                Next dum1

            End If

            If FRM.RB_Q_twoStep.Checked = True Then

                ReDim DS.Surcharges(0)
                'Dimension of Q components arrays is reduced to avoid zero singularities
                ReDim DS.Surcharges(0).X(+1)
                ReDim DS.Surcharges(0).IsActive(0 To nST)
                ReDim DS.Surcharges(0).qX(0 To 1, 0 To nST)
                ReDim DS.Surcharges(0).qZ(0 To 1, 0 To nST)
                ReDim DS.Surcharges(0).Z(0 To 1, 0 To nST)

                XQ1 = CDbl(FRM.TXT_LQ1.Text)
                Q1 = CDbl(FRM.TXT_q1.Text)

                XQ2 = CDbl(FRM.TXT_LQ2.Text)
                q2 = CDbl(FRM.TXT_q2.Text)

                DS.Surcharges(0).X(0) = MyW.X
                DS.Surcharges(0).X(1) = MyW.X

                DS.Surcharges(0).IsOnWall = True
                DS.Surcharges(0).IsSurface = False

                For dum1 = 0 To nST Step +1
                    DS.Surcharges(0).IsActive(dum1) = True

                    DS.Surcharges(0).Z(0, dum1) = MyW.Top
                    ' The first block carries a constant Q1 from the top down XQ1, cut off at the
                    ' wall bottom.
                    DS.Surcharges(0).Z(1, dum1) = Math.Max(MyW.Top - XQ1, MyW.Top - MyW.L)
                    DS.Surcharges(0).qX(0, dum1) = Q1
                    DS.Surcharges(0).qX(1, dum1) = Q1
                    DS.Surcharges(0).qZ(0, dum1) = 0
                    DS.Surcharges(0).qZ(1, dum1) = 0

                Next dum1

                ' A second block is added only when the first stops above the wall bottom. It
                ' carries a constant q2 over XQ2 below XQ1, also cut off at the wall bottom.
                ' Example: Top 0, L 10, XQ1 4 and XQ2 8 give 0 to -4 at Q1 and -4 to -10 at q2.
                ' Only stage 0 is tested, since all stages hold the same depths.
                If DS.Surcharges(0).Z(1, 0) > MyW.Top - MyW.L Then
                    ReDim Preserve DS.Surcharges(0 To 1)
                    ReDim DS.Surcharges(1).X(+1)
                    ReDim DS.Surcharges(1).IsActive(0 To nST)
                    ReDim DS.Surcharges(1).qX(0 To 1, 0 To nST)
                    ReDim DS.Surcharges(1).qZ(0 To 1, 0 To nST)
                    ReDim DS.Surcharges(1).Z(0 To 1, 0 To nST)

                    DS.Surcharges(1).X(0) = MyW.X
                    DS.Surcharges(1).X(1) = MyW.X

                    DS.Surcharges(1).IsOnWall = True
                    DS.Surcharges(1).IsSurface = False
                    For dum1 = 0 To nST Step +1
                        DS.Surcharges(1).IsActive(dum1) = True

                        DS.Surcharges(1).Z(0, dum1) = MyW.Top - XQ1
                        DS.Surcharges(1).Z(1, dum1) = Math.Max(MyW.Top - XQ1 - XQ2, MyW.Top - MyW.L)
                        DS.Surcharges(1).qX(0, dum1) = q2
                        DS.Surcharges(1).qX(1, dum1) = q2
                        DS.Surcharges(1).qZ(0, dum1) = 0
                        DS.Surcharges(1).qZ(1, dum1) = 0
                    Next dum1

                End If

            End If

            ' With the zero level included, stage 0 has no surcharge active. When DS.Surcharges is
            ' Nothing, GetUpperBound throws and the empty Catch leaves things as they are.
            If FRM.CHK_IncludeZeroLevel.Checked = True Then
                Try
                    dum1 = DS.Surcharges.GetUpperBound(0)
                    For k = 0 To dum1 Step +1
                        DS.Surcharges(k).IsActive(0) = False
                    Next
                Catch ex As Exception

                End Try

            End If

        End If

    End Sub

End Module
