' Wizard helpers that fill a design section from the wizard form: stage dates, an empty custom
' pressure profile, soil code flags per stage, and tieback prestress derived from tributary loads
' on the first wall. They share the module-level arrays UserSoilCodes, SoilCodes, Tiebacks,
' SteelCodes and DesignSections, which these routines read and, in places, resize or overwrite.
' The tieback routine needs the section's supports, stages, surfaces and water data in place
' before it is called, and writes prestress back into DS.Supports. Update_TreeALL then rebuilds
' the tree view from the module-level collections.
Imports DEEPEX
Imports NORNETO.ModBorings


Partial Module ModMain
#Region "Part 4 Sections (DesignSections, SteelCodes)"

#End Region
#Region "Part 5 Sections (SteelCodes)"
#End Region
#Region "PART 8 Sections (Footings)"
#End Region
#Region "PART 9 Sections (Slabs)"
#End Region
#Region "Part 10 Sections (Tiebacks)"
#End Region
#Region "Part 11 Sections (Struts)"

#End Region
#Region "MODULE WIZARD"
    ''' <summary>
    ''' Chains stages end to end with no overlap, every stage taking the single duration typed in
    ''' TXT_DUR. For example, a start date D and a duration of 3 give stage 0 from D to D+3 days and
    ''' stage 1 from D+3 to D+6. ST needs at least one element, and CDbl throws if the text box is
    ''' not numeric.
    ''' </summary>
    Public Sub WizardTimeStages(ByRef FRM As FRM_Wizard, ByRef ST() As Stage)
        Dim UB As Integer = ST.GetUpperBound(0)
        Dim i As Integer
        ST(0).Stage_StartDate = FRM.DATE_1.Value
        ST(0).Stage_Duration = CDbl(FRM.TXT_DUR.Text)
        ST(0).Stage_Overlap = 0
        ST(0).Stage_EndDate = DateAdd(DateInterval.Day, ST(0).Stage_Duration, ST(0).Stage_StartDate)
        ' With only one stage, UB is 0 and only stage 0 is filled.
        If UB > 0 Then
            For i = 1 To UB
                ' Each start date is read from the end date just written for the previous stage,
                ' so the loop must run in ascending order.
                ST(i).Stage_StartDate = ST(i - 1).Stage_EndDate
                ST(i).Stage_Duration = CDbl(FRM.TXT_DUR.Text)
                ST(i).Stage_Overlap = 0
                ST(i).Stage_EndDate = DateAdd(DateInterval.Day, ST(i).Stage_Duration, ST(i).Stage_StartDate)
            Next i
        End If
    End Sub
    ''' <summary>
    ''' Builds a two-point profile from the wall top down to its toe (Top minus L); because ReDim
    ''' runs without Preserve, both P values are left at zero and any earlier profile is discarded.
    ''' </summary>
    Public Sub GenerateCustomPressures(ByRef ST As Stage, ByRef MyW As Wall)
        ReDim ST.DR_PRESS.Y(0 To 1)
        ReDim ST.DR_PRESS.P(0 To 1)
        ST.DR_PRESS.Y(0) = MyW.Top
        ST.DR_PRESS.Y(1) = MyW.Top - MyW.L
    End Sub
    ''' <summary>
    ''' Sets how each stage of DS uses soil codes, based on the checked radio button. CodeIndex and
    ''' CodeCaseN are ByRef, so the caller sees the combo-box selections and the reset case. Any
    ''' exception is swallowed, which leaves whatever was changed before the failure in place.
    ''' </summary>
    Public Sub Wizard_GenerateSoilCodes(ByRef FRM As FRM_Wizard, ByRef DS As MOD_DesignSections.DesignSection, ByRef CodeIndex As Integer, ByRef CodeCaseN As Integer)
        Dim i, j, k As Integer
        Dim UBD As Integer
        Dim NOTUse As Boolean = True
        Dim IsO As Boolean = False
        Dim IsM As Boolean = False


        ' The section is always unlinked from any other design section, whichever option is
        ' chosen.
        DS.LinkToDesignSection = False
        DS.LinkIndex = -1

        Try
            Dim UBS = MOD_SoilCodes.UserSoilCodes.GetUpperBound(0)
            ' The checks run in order and a later checked button overrides an earlier one; with
            ' none of them checked, IsO and IsM stay False.
            If FRM.RB_Code_No.Checked Then
                IsO = False
            End If
            If FRM.RB_Code_ALLinDS.Checked Then
                IsO = True
            End If
            If FRM.RB_Code_AllinOne.Checked Then
                CodeIndex = FRM.CBX_SoilCode.SelectedIndex
                IsO = False
                IsM = True
            End If
            If FRM.RB_Code_OneCase.Checked Then
                IsO = True
                IsM = False
                CodeIndex = FRM.CBX_SoilCode.SelectedIndex
                CodeCaseN = FRM.CBX_SoilCodeCase.SelectedIndex
            End If
            ' Single-code path: every stage gets the same flags, index and case, and its
            ' multiple-code flag arrays are resized to the current UserSoilCodes count and then
            ' cleared.
            If Not IsM Then
                UBD = DS.Stages.GetUpperBound(0)
                For i = 0 To UBD
                    DS.Stages(i).SoilCode_Use = IsO
                    DS.Stages(i).UseMultipleCodes = IsM
                    DS.Stages(i).SoilCode_Index = CodeIndex
                    DS.Stages(i).SoilCode_Case = CodeCaseN
                    ReDim Preserve DS.Stages(i).Mult_Codes(0 To UBS)
                    ReDim Preserve DS.Stages(i).Mult_CodesIsIncluded(0 To UBS)
                    ' Right-wall stages receive only the use flag, the case and the cleared arrays
                    ' here; their index and multiple-code flag are not written.
                    If DS.UseRightWall Then
                        DS.StagesR(i).SoilCode_Use = IsO
                        ReDim Preserve DS.StagesR(i).Mult_Codes(0 To UBS)
                        ReDim Preserve DS.StagesR(i).Mult_CodesIsIncluded(0 To UBS)
                        DS.StagesR(i).SoilCode_Case = CodeCaseN
                    End If
                    For j = 0 To UBS
                        DS.Stages(i).Mult_Codes(j) = False
                        DS.Stages(i).Mult_CodesIsIncluded(j) = False
                        If DS.UseRightWall Then
                            DS.StagesR(i).Mult_Codes(j) = False
                            DS.StagesR(i).Mult_CodesIsIncluded(j) = False
                        End If
                    Next j
                Next i

            Else
                ' All-in-one path: UserSoilCodes is rebuilt with one entry per case of the chosen
                ' code. For example, a code with 3 cases yields 3 entries that share the code's
                ' name, each holding just that case as S(0).
                UBS = SoilCodes(CodeIndex).S.GetUpperBound(0)
                IsO = False
                IsM = True
                ReDim Preserve UserSoilCodes(0 To UBS)
                For j = 0 To UBS
                    UserSoilCodes(j).Name = SoilCodes(CodeIndex).Name
                    ReDim Preserve UserSoilCodes(j).S(0 To 0)
                    UserSoilCodes(j).S(0) = SoilCodes(CodeIndex).S(j)
                Next j

                UBD = DS.Stages.GetUpperBound(0)
                UBS = UserSoilCodes.GetUpperBound(0)
                ' Each case now lives in its own entry, so the case number inside an entry is
                ' always 0.
                CodeCaseN = 0
                For i = 0 To UBD
                    DS.Stages(i).SoilCode_Use = IsO
                    DS.Stages(i).UseMultipleCodes = IsM
                    DS.Stages(i).SoilCode_Index = CodeIndex
                    DS.Stages(i).SoilCode_Case = CodeCaseN
                    ReDim Preserve DS.Stages(i).Mult_Codes(0 To UBS)
                    ReDim Preserve DS.Stages(i).Mult_CodesIsIncluded(0 To UBS)
                    If DS.UseRightWall Then
                        DS.StagesR(i).SoilCode_Use = IsO
                        ReDim Preserve DS.StagesR(i).Mult_Codes(0 To UBS)
                        ReDim Preserve DS.StagesR(i).Mult_CodesIsIncluded(0 To UBS)
                        DS.StagesR(i).SoilCode_Case = CodeCaseN
                    End If
                    ' Every rebuilt entry is both selected and included for every stage, on the
                    ' right wall too when it is used.
                    For j = 0 To UBS
                        DS.Stages(i).Mult_Codes(j) = True
                        DS.Stages(i).Mult_CodesIsIncluded(j) = True
                        If DS.UseRightWall Then
                            DS.StagesR(i).Mult_Codes(j) = True
                            DS.StagesR(i).Mult_CodesIsIncluded(j) = True
                        End If
                    Next j
                Next i


            End If
        Catch ex As Exception

        End Try
    End Sub
    ''' <summary>
    ''' Computes a load for each support on wall 0 from its tributary depth and water pressure,
    ''' sizes the tieback types from the largest load, and writes a prestress of load times PR1/ULT1
    ''' into the first active stage. Right-wall tiebacks then copy prestress from left-wall tiebacks
    ''' at the same Z.
    ''' </summary>
    Public Sub Wizard_GenerateTiebackProperties_Prestress(ByRef ULT1 As Double, ByRef PR1 As Double, ByRef DS As MOD_DesignSections.DesignSection, ByRef MyN As Integer, ByRef MyB As Boring, ByRef OptTiebackAreaB As Boolean, ByRef OptApplyPrestressB As Boolean)
        Dim UB As Integer
        Dim IndexTieback As Integer
        Dim index() As Integer
        Dim z() As Double
        Dim inclination() As Double
        Dim SupportType() As Integer
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim FP() As Double
        Dim dX As Double
        Dim uq() As Double
        Dim TzMax1, u12, u22, pA, qA, Ttz1, Ttz2, kw As Double
        Dim Sx As Double = 2.0
        Dim gw As Double
        Try
            UB = DS.Supports.GetUpperBound(0)

            ' With no supports there is nothing to compute, and the right-wall copying is skipped
            ' too.
            If UB < 0 Then Exit Sub
            ' The higher of the two water levels for stage MyN is used for every pressure below.
            gw = Math.Max(DS.Water(0).Z(MyN), DS.Water(0).Zexc(MyN))
            ' SVE is evaluated at the lower of the two excavation surfaces (the left surface's
            ' last point and the right surface's first), with the water term taken as the water
            ' head above that level; the result is scaled by ULT1 to give qA.
            pA = SVE(MyN, DS.MyWall(0).X, Math.Min(DS.Stages(MyN).SurfaceL(DS.Stages(MyN).SurfaceL.GetUpperBound(0)).Y, DS.Stages(MyN).SurfaceR(0).Y), gw, Math.Max(gw - Math.Min(DS.Stages(MyN).SurfaceL(DS.Stages(MyN).SurfaceL.GetUpperBound(0)).Y, DS.Stages(MyN).SurfaceR(0).Y), 0) * DS.Water(0).g * DS.ProjectInfo.ConvG, DS.Stages(MyN), MyB, DS.MyWall(0), False, DS.ProjectInfo.UnitSystem, MODsoils.Soils, DS, False, DS.UseCustomLineMode, SoilCodes(0), False)
            qA = pA * ULT1

            'WORK ONLY WITH THE FIRST WALL
            Dim NofItems As Integer = -1
            'STEP 1 - have we any supports on a wall?
            'if "Yes" then remember this
            For i = 0 To UB
                ' Only supports on wall 0 are collected; their positions in DS.Supports are kept
                ' in index so that results can be written back later.
                If DS.Supports(i).WallIndex = 0 Then
                    NofItems = NofItems + 1
                    ReDim Preserve index(0 To NofItems)
                    ReDim Preserve FP(0 To NofItems)
                    ReDim Preserve uq(0 To NofItems)
                    ReDim Preserve SupportType(0 To NofItems)
                    ReDim Preserve z(0 To NofItems)
                    ReDim Preserve inclination(0 To NofItems)
                    index(NofItems) = i
                    FP(NofItems) = DS.Supports(i).Z
                    SupportType(NofItems) = DS.Supports(i).Type
                    z(NofItems) = DS.Supports(i).S
                    ' Angles are stored in degrees and converted to radians here for the cosine
                    ' used below.
                    inclination(NofItems) = System.Math.PI * DS.Supports(i).Angle / 180
                End If
            Next i
            '1. Were any anchors/struts at this support?
            If NofItems < 0 Then Exit Sub
            'add the support at the BOTTOM of the excavation
            NofItems = NofItems + 1
            ReDim Preserve index(0 To NofItems)
            ReDim Preserve FP(0 To NofItems)
            ReDim Preserve uq(0 To NofItems)
            ReDim Preserve SupportType(0 To NofItems)
            ReDim uq(0 To NofItems)
            index(NofItems) = -1
            ' A pseudo-support at the excavation bottom (index and type -1) bounds the tributary
            ' depth of the lowest real support; it never receives a load itself.
            FP(NofItems) = Math.Min(DS.Stages(MyN).SurfaceL(DS.Stages(MyN).SurfaceL.GetUpperBound(0)).Y, DS.Stages(MyN).SurfaceR(0).Y)
            SupportType(NofItems) = -1

            'get tributary lengths
            j = 0
            'TOTAL Vertical stress at the bottom of the excavation
            dX = Math.Max((Math.Max(DS.Stages(MyN).SurfaceL(DS.Stages(MyN).SurfaceL.GetUpperBound(0)).Y, DS.Stages(MyN).SurfaceR(0).Y) - FP(0)), 0)
            ' For the top support, dX is the depth from the higher surface down to it (0 if it
            ' lies above) and kw is half the gap to the next level. Its load is (kw + 0.75·dX)·qA;
            ' for example, surface 0, FP(0) = -2 and FP(1) = -6 give (2 + 1.5)·qA = 3.5·qA.
            kw = (0.5 * (FP(j) - FP(j + 1)))
            'calculate effective stress at the bottom of the excavation
            uq(j) = (kw + dX * 0.5 + dX * 0.25) * qA
            'add water pressure AT THE BOTTOM
            'this is TRAPEZOID
            Ttz1 = Math.Min(FP(j) + dX, gw)
            ' Both tributary limits are clipped to the water level, so water adds load only below
            ' gw. With gw = -3 in the example above, the limits become -3 and -4, adding 2·(0 +
            ' g·ConvG)·1/2 = g·ConvG.
            Ttz2 = Math.Min(FP(j) - kw, gw)
            u12 = (gw - Ttz1) * DS.Water(0).g * DS.ProjectInfo.ConvG
            u22 = (gw - Ttz2) * DS.Water(0).g * DS.ProjectInfo.ConvG
            'this is RECTANGLE
            uq(j) = uq(j) + Sx * (u12 + u22) * Math.Max(Ttz1 - Ttz2, 0) / 2
            'aply str
            uq(j) = uq(j) * (z(0))
            'incline
            uq(j) = uq(j) * (1.0 / System.Math.Abs(Math.Cos(inclination(0))))

            ' The remaining real supports take half the gap above plus half the gap below; the
            ' last real support's lower half reaches the excavation-bottom pseudo-support.
            If NofItems > 1 Then

                For j = 1 To NofItems - 1

                    'TOTAL Vertical stress at the bottom of the excavation
                    dX = (0.5 * (FP(j - 1) - FP(j)))
                    kw = (0.5 * (FP(j) - FP(j + 1)))
                    'calculate effective stress at the bottom of the excavation
                    uq(j) = (kw + dX) * qA
                    'add water pressure AT THE BOTTOM
                    'this is TRAPEZOID
                    Ttz1 = Math.Min(FP(j) + dX, gw)
                    Ttz2 = Math.Min(FP(j) - kw, gw)
                    u12 = (gw - Ttz1) * DS.Water(0).g * DS.ProjectInfo.ConvG
                    u22 = (gw - Ttz2) * DS.Water(0).g * DS.ProjectInfo.ConvG
                    'this is RECTANGLE
                    uq(j) = uq(j) + Sx * (u12 + u22) * Math.Max(Ttz1 - Ttz2, 0) / 2
                    'aply str
                    uq(j) = uq(j) * (z(j))

                    'incline
                    uq(j) = uq(j) * (1.0 / System.Math.Abs(Math.Cos(inclination(j))))

                Next j

            End If
            ' The arrays are indexed by tieback type (DS.Supports(...).Index), not by support;
            ' FlagArr stays -1 for any type with no support on wall 0.
            Dim qKToDS(0 To Tiebacks.GetUpperBound(0)) As Double
            Dim FlagArr(0 To Tiebacks.GetUpperBound(0)) As Integer
            Dim PrestressToDS(0 To Tiebacks.GetUpperBound(0)) As Double
            For j = 0 To FlagArr.GetUpperBound(0)
                FlagArr(j) = -1
            Next
            For j = 0 To NofItems - 1
                If SupportType(j) = MOD_SUPPORTS.SupportTypes.Tieback Then
                    i = DS.Supports(index(j)).Index 'index to the list
                    ' When several supports share one tieback type, that type is sized for the
                    ' largest of their loads.
                    qKToDS(i) = Math.Max(uq(j), qKToDS(i))
                    FlagArr(i) = 1
                End If
            Next
            'calculate the required prestress

            Dim SC As Double = 1 / 0.9
            For j = 0 To FlagArr.GetUpperBound(0)
                If FlagArr(j) > 0 Then
                    ' With OptTiebackAreaB set, the tieback type is resized for its load using
                    ' factor SC = 1/0.9, and its Fmax and Fall are recomputed and rounded to 2
                    ' decimals.
                    TzMax1 = Tieback_Amin(Tiebacks(j), System.Math.Abs(qKToDS(j)), OptTiebackAreaB, DS.ProjectInfo, OptTiebackAreaB, OptTiebackAreaB, True, SC, DS.SizeStandard)
                    If OptTiebackAreaB Then
                        Tiebacks(j).Fmax = Math.Round(TiebackFmax(Tiebacks(j), DS.ProjectInfo, SteelCodes(DesignSections(0).MySupportSteelCodeULT).Rtb), 2)
                        Tiebacks(j).Fall = Math.Round(TiebackFmax(Tiebacks(j), DS.ProjectInfo, Tiebacks(j).AllSTR), 2)
                    End If
                    PrestressToDS(j) = Math.Round(qKToDS(j) * PR1 / ULT1, 0)
                End If
            Next

            Dim UB_Stages As Integer = DS.Stages.GetUpperBound(0)
            ' The upper bound minus 1 skips the excavation-bottom pseudo-support.
            For j = 0 To index.GetUpperBound(0) - 1
                'it's a little bit strange but it is OK
                If DS.Supports(index(j)).Type = MOD_SUPPORTS.SupportTypes.Tieback Then
                    IndexTieback = DS.Supports(index(j)).Index
                    If FlagArr(IndexTieback) > 0 Then
                        For k = 0 To UB_Stages
                            If DS.Supports(index(j)).IsActive(k) Then
                                DS.Supports(index(j)).IsPrestressed(k) = OptApplyPrestressB
                                ' Each support's own load is used, not its type's maximum. For
                                ' example, uq = 100, PR1 = 0.6 and ULT1 = 1.5 give a prestress of
                                ' 40, written only in the first stage where the support is active.
                                DS.Supports(index(j)).Prestress(k) = Math.Round(uq(j) * PR1 / ULT1, 0)
                                Exit For
                            End If
                        Next
                    End If
                End If
            Next
        Catch ex As Exception
            ' A failure abandons the rest of the first part, but the right-wall copying below
            ' still runs.
            UB = -1
        End Try
        '2nd part
        If DS.UseRightWall Then
            For i = 0 To DS.Supports.GetUpperBound(0)
                ' Right-wall supports with no end wall (-1) are matched to the first left-wall
                ' tieback, also with no end wall, that sits at exactly the same Z.
                If DS.Supports(i).WallIndex = 1 And DS.Supports(i).WallIndexEnd = -1 Then
                    For j = 0 To DS.Supports.GetUpperBound(0)
                        If DS.Supports(j).WallIndex = 0 And DS.Supports(j).WallIndexEnd = -1 Then
                            If DS.Supports(j).Type = MOD_SUPPORTS.SupportTypes.Tieback And DS.Supports(j).Z = DS.Supports(i).Z Then
                                DS.Supports(i).Index = DS.Supports(j).Index
                                ' The stage range is taken from the first support's IsActive
                                ' array, so every support's Prestress and IsPrestressed arrays
                                ' must be at least that long.
                                For k = 0 To DS.Supports(0).IsActive.GetUpperBound(0)
                                    DS.Supports(i).Prestress(k) = DS.Supports(j).Prestress(k)
                                    DS.Supports(i).IsPrestressed(k) = (DS.Supports(j).Prestress(k) <> 0)
                                Next
                                Exit For
                            End If
                        End If
                    Next
                End If
            Next
        End If
    End Sub
#End Region
#Region "MODULE MAIN CALLS"
    ''' <summary>
    ''' Passes the module-level collections to Update_GenTree; any exception is swallowed and the
    ''' tree may be left partly updated.
    ''' </summary>
    Public Sub Update_TreeALL(ByRef TR As TreeView, UpdateALL As Boolean, updateItem1 As Integer, ByRef ExpandItem1 As Boolean)
        Try
            Update_GenTree(TR, DesignSections, Soils, Borings, Buildings, Footings, Tiebacks, Struts, Slabs, UpdateALL, updateItem1, ExpandItem1)
        Catch ex As Exception

        End Try
    End Sub
#End Region
End Module
