' Builds the extended summary table for the Excel output: a 28-row string grid with one column per
' design section, where row 0 holds the section name and row 1 the calculation state text. For
' each calculated section, the later rows are filled in a fixed order by advancing a single row
' counter j. The rows hold envelopes of displacement, settlement, internal forces, stress ratios,
' support reactions and stage-by-stage factors of safety, taken over the left wall and, when
' UseRightWall is set, the right wall. Minimum and maximum searches start from sentinel values,
' and any row whose sentinel survives, or whose check is switched off, gets "N/A". Sections that
' were not calculated get the localised "not analyzed" text in every row after the name.
Imports System.Math

Partial Module MOD_DesignSections

#Region "Excel Output"

    ''' <summary>
    ''' S must be ByRef because the ReDim below replaces the caller's array with a new one,
    ''' discarding anything it held. OptionIncludeWallElementsB decides whether the wall elements
    ''' are also searched for the force and stress rows.
    ''' </summary>
    Public Sub CreateSummaryTableAllDesignSectionsExtendedView(ByRef DS As DesignSection(), ByRef S(,) As String, ByRef OptionIncludeWallElementsB As Boolean)

        ' With an empty DS the upper bound is -1, so S gets a zero-width second dimension and the
        ' loop below never runs. DS must not be Nothing.
        Dim nDS As Integer = DS.GetUpperBound(0)
        ' Rows 0 to 27 make 28 rows. Each calculated path must leave j at exactly 27 after the
        ' last row, so adding or removing a row means balancing both the wall-active and
        ' wall-inactive paths.
        ReDim S(27, nDS)
        Dim i, j, jT As Integer, Lim, maxDx, maxDxR, maxMw As Double, MaxDef As String
        Dim maxMs, maxVw, maxVs, maxMs_Tmp, maxVs_Tmp, tmp_dx As Double
        Dim maxSTR, maxSTRM, maxSTRV, maxServiceStressWCRIT, maxServiceStressSCRIT As Double
        Dim maxRMstress, maxRSstress, maxRMgeo As Double, SLC_Warnings As String, nSupports As Integer
        ' maxFS_Col is reused as the working value for every factor-of-safety row and for the
        ' level in the BL row, so it is reset before each use.
        Dim maxFS_Col, maxPrs, maxPrn, maxFSslope As Double, DecimalsUnits As Integer
        Dim InfluenceSprings As Boolean = False
        ' DecimalsUnits stays at the Integer default of 0 for other unit systems, so only imperial
        ' projects get two extra decimal places on the displacement row.
        If MODprojectInfo.GeneralInfo.UnitSystem = UnitSystemEnum.Imperial Then DecimalsUnits = 2

        For i = 0 To nDS
            ' Numeric results below are assigned directly into this String array, so they are
            ' converted with the current culture's number formatting.
            S(0, i) = DS(i).Name
            If DS(i).IsCalculated Then
                ' j is the row being written. It is 1 here for the state text, and each later
                ' block increments it before writing, so the order of the blocks fixes the row
                ' layout.
                j = 1
                ' If anything in the state lookup throws, row 1 is left unset and processing goes
                ' on with the wall check.
                Try
                    SLC_Warnings = "N/A"
                    ' A state outside the listed cases keeps the "N/A" set just above. LangNumber
                    ' 1 selects Italian text, and any other value selects English.
                    Select Case DS(i).CalculationState
                        Case DesignSection.CalculationStateEnum.NotAnalyzed
                            If LangNumber = 1 Then SLC_Warnings = "Non analizzato" Else SLC_Warnings = "Not analyzed"
                        Case DesignSection.CalculationStateEnum.CalculationSuccessful
                            If LangNumber = 1 Then SLC_Warnings = "Risolto con successo" Else SLC_Warnings = "Calculation successful"
                        Case DesignSection.CalculationStateEnum.CalculationSuccessfulButTheSectionIsUnsafe
                            If LangNumber = 1 Then SLC_Warnings = "Risolto. Alcune verifiche non soddisfatte" Else SLC_Warnings = "Calculation successful, however items may be unsafe"
                        Case DesignSection.CalculationStateEnum.ConvergenceNotReachedOrModelIsUnstable
                            If LangNumber = 1 Then SLC_Warnings = "Convergenza non raggiunta o collasso della paratia" Else SLC_Warnings = "Analysis did not converge or model collapses"
                        Case DesignSection.CalculationStateEnum.CalculationSuccessfulWithSomeWarnings
                            If LangNumber = 1 Then SLC_Warnings = "Risolto.Alcune verifiche non soddisfatte" Else SLC_Warnings = "Calculation successful, however some non-critical items may required review"
                    End Select
                    S(1, i) = SLC_Warnings
                Catch ex As Exception
                End Try
                ' When no wall is active, rows 2 to 24 are all set to "N/A", and only the
                ' hydraulic, flow and slope rows after this If are computed.
                InfluenceSprings = Check_If_A_Wall_Is_Active_OneDS(DS(i))
                If Not InfluenceSprings Then
                    For j = 2 To 24
                        S(j, i) = "N/A"
                    Next
                    ' The For loop leaves j at 25 on exit, so it is set back to 24. The hydraulic
                    ' block's increment then lands on row 25, the same row the active-wall path
                    ' reaches.
                    j = 24
                Else
                    ' Row 2 holds the largest absolute horizontal displacement of either wall,
                    ' taken from each wall's stored minimum and maximum.
                    j += 1
                    'max dx
                    maxDx = Max(Math.Abs(DS(i).MyWall(0).DXmax), Math.Abs(DS(i).MyWall(0).DXmin))
                    If DS(i).UseRightWall Then
                        maxDxR = Max(Math.Abs(DS(i).MyWall(1).DXmax), Math.Abs(DS(i).MyWall(1).DXmin))
                        maxDx = Max(maxDx, maxDxR)
                    End If
                    ' For example, 0.012345 becomes 0.01 with 2 decimals for metric units, or
                    ' 0.0123 with 4 decimals for imperial.
                    maxDx = Math.Round(maxDx, 2 + DecimalsUnits)
                    S(j, i) = maxDx
                    'max settlement
                    j += 1
                    ' Row 3 uses -1000 as a sentinel, which only changes once a stage has
                    ' settlement both requested and calculated.
                    MaxDef = "N/A"
                    Lim = -1000
                    ' Right-wall stages are read with the same index, so StagesR needs an entry
                    ' for every index of Stages whenever UseRightWall is set. This loop has no
                    ' Try, so a shorter StagesR would raise out of the method.
                    For jT = 0 To DS(i).Stages.GetUpperBound(0)
                        If DS(i).Stages(jT).SETTL_Calc And DS(i).Stages(jT).SETTL_Calculated Then
                            Lim = Max(Lim, DS(i).Stages(jT).SETTL_Max)
                        End If
                        If DS(i).UseRightWall Then
                            If DS(i).StagesR(jT).SETTL_Calc And DS(i).StagesR(jT).SETTL_Calculated Then
                                Lim = Max(Lim, DS(i).StagesR(jT).SETTL_Max)
                            End If
                        End If
                        ' Rounding inside the loop leaves the sentinel intact, since -1000 rounds
                        ' to itself, so the exact test below still works.
                        Lim = Math.Round(Lim, 2)
                    Next
                    ' For example, stage settlements of 0.031 and 0.047 become 0.03, then 0.047,
                    ' then 0.05 after rounding. If no stage qualifies, the cell reads "N/A".
                    If Lim <> -1000 Then
                        MaxDef = Lim
                    End If
                    S(j, i) = MaxDef
                    'maxM
                    j += 1
                    ' Row 4 is the larger absolute moment of each wall divided by that wall's S.
                    ' The wall-element search result is then combined with it by absolute value.
                    maxMs = Math.Max(Math.Abs(DS(i).MyWall(0).MmaxN), Math.Abs(DS(i).MyWall(0).MmaxP)) / DS(i).MyWall(0).S
                    ' maxMw is zeroed before the call so that the Max after it never picks up a
                    ' value left over from an earlier section.
                    maxMw = 0
                    If OptionIncludeWallElementsB Then
                        WallElement_ReturnCriticalValues(maxMw, maxMs, 1, 0, DS(i).WallElements, 0, True, True, False, False, False)
                        maxMs = Max(maxMs, Math.Abs(maxMw))
                    End If

                    ' For the right wall, maxMw is first loaded with that wall's own per-S moment,
                    ' and the same variable is then passed to the wall-element search with index
                    ' 1.
                    If DS(i).UseRightWall Then
                        maxMw = Math.Max(Math.Abs(DS(i).MyWall(1).MmaxN), Math.Abs(DS(i).MyWall(1).MmaxP)) / DS(i).MyWall(1).S
                        maxMs = Max(maxMs, maxMw)
                        If OptionIncludeWallElementsB Then
                            WallElement_ReturnCriticalValues(maxMw, maxMs, 1, 0, DS(i).WallElements, 1, True, True, False, False, False)
                            maxMs = Max(maxMs, Math.Abs(maxMw))
                        End If
                    End If
                    maxMs = Math.Round(maxMs, 2)
                    S(j, i) = maxMs
                    'maxMsect
                    j += 1
                    ' Row 5 repeats row 4 without dividing by S, and the last argument of the
                    ' wall-element call is True instead of False.
                    maxMs_Tmp = Math.Max(Math.Abs(DS(i).MyWall(0).MmaxN), Math.Abs(DS(i).MyWall(0).MmaxP))
                    If OptionIncludeWallElementsB Then
                        maxMw = 0
                        WallElement_ReturnCriticalValues(maxMw, maxMs_Tmp, 1, 0, DS(i).WallElements, 0, True, True, False, False, True)
                        maxMs_Tmp = Max(maxMs_Tmp, Math.Abs(maxMw))
                    End If
                    If DS(i).UseRightWall Then
                        maxMw = Math.Max(Math.Abs(DS(i).MyWall(1).MmaxN), Math.Abs(DS(i).MyWall(1).MmaxP))
                        maxMs_Tmp = Max(maxMs_Tmp, maxMw)
                        If OptionIncludeWallElementsB Then
                            WallElement_ReturnCriticalValues(maxMw, maxMs_Tmp, 1, 0, DS(i).WallElements, 1, True, True, False, False, True)
                            maxMs_Tmp = Max(maxMs_Tmp, Math.Abs(maxMw))
                        End If
                    End If
                    maxMs_Tmp = Math.Round(maxMs_Tmp, 2)
                    S(j, i) = maxMs_Tmp
                    'maxVs
                    j += 1
                    maxVw = 0
                    ' Row 6 follows the pattern of row 4 for shear, with 2 in place of 1 as the
                    ' third argument of the call.
                    maxVs = Math.Max(Math.Abs(DS(i).MyWall(0).VmaxN), Math.Abs(DS(i).MyWall(0).VmaxP)) / DS(i).MyWall(0).S
                    If OptionIncludeWallElementsB Then
                        WallElement_ReturnCriticalValues(maxVw, maxVs, 2, 0, DS(i).WallElements, 0, True, True, False, False, False)
                        maxVs = Max(maxVs, Math.Abs(maxVw))
                    End If
                    If DS(i).UseRightWall Then
                        maxVw = Math.Max(Math.Abs(DS(i).MyWall(1).VmaxN), Math.Abs(DS(i).MyWall(1).VmaxP)) / DS(i).MyWall(1).S
                        maxVs = Max(maxVs, maxVw)
                        If OptionIncludeWallElementsB Then
                            WallElement_ReturnCriticalValues(maxVw, maxVs, 2, 0, DS(i).WallElements, 1, True, True, False, False, False)
                            maxVs = Max(maxVs, Math.Abs(maxVw))
                        End If
                    End If
                    maxVs = Math.Round(maxVs, 2)
                    S(j, i) = maxVs
                    'maxVsect
                    j += 1
                    ' Row 7 is the shear counterpart of row 5: no division by S, and True as the
                    ' last argument.
                    maxVs_Tmp = Math.Max(Math.Abs(DS(i).MyWall(0).VmaxN), Math.Abs(DS(i).MyWall(0).VmaxP))
                    If OptionIncludeWallElementsB Then
                        maxVw = 0
                        WallElement_ReturnCriticalValues(maxVw, maxVs_Tmp, 2, 0, DS(i).WallElements, 0, True, True, False, False, True)
                        maxVs_Tmp = Max(maxVs_Tmp, Math.Abs(maxVw))
                    End If
                    If DS(i).UseRightWall Then
                        maxVw = Math.Max(Math.Abs(DS(i).MyWall(1).VmaxN), Math.Abs(DS(i).MyWall(1).VmaxP))
                        maxVs_Tmp = Max(maxVs_Tmp, maxVw)
                        If OptionIncludeWallElementsB Then
                            WallElement_ReturnCriticalValues(maxVw, maxVs_Tmp, 2, 0, DS(i).WallElements, 1, True, True, False, False, True)
                            maxVs_Tmp = Max(maxVs_Tmp, Math.Abs(maxVw))
                        End If
                    End If
                    maxVs_Tmp = Math.Round(maxVs_Tmp, 2)
                    S(j, i) = maxVs_Tmp

                    'max str M+nx
                    j += 1
                    ' Rows 8 to 10 take each wall's stored ratio directly rather than an absolute
                    ' envelope. After each wall-element call nothing is folded in from tmp_dx, so
                    ' the cell shows maxSTR as it stands after the calls, rounded to 3 decimals.
                    maxSTR = DS(i).MyWall(0).STRmax
                    tmp_dx = 0
                    If OptionIncludeWallElementsB Then
                        WallElement_ReturnCriticalValues(tmp_dx, maxSTR, 30, 0, DS(i).WallElements, 0, True, True, False, False, True)
                    End If
                    If DS(i).UseRightWall Then
                        maxSTR = Max(maxSTR, DS(i).MyWall(1).STRmax)
                        If OptionIncludeWallElementsB Then
                            WallElement_ReturnCriticalValues(tmp_dx, maxSTR, 30, 0, DS(i).WallElements, 1, True, True, False, False, True)
                        End If
                    End If
                    maxSTR = Math.Round(maxSTR, 3)
                    S(j, i) = maxSTR
                    'max str M (only moment)
                    j += 1
                    ' Row 9 follows row 8, reading STRmaxM and passing 31 as the third argument.
                    maxSTRM = DS(i).MyWall(0).STRmaxM
                    tmp_dx = 0
                    If OptionIncludeWallElementsB Then
                        WallElement_ReturnCriticalValues(tmp_dx, maxSTRM, 31, 0, DS(i).WallElements, 0, True, True, False, False, True)
                    End If
                    If DS(i).UseRightWall Then
                        maxSTRM = Max(maxSTRM, DS(i).MyWall(1).STRmaxM)
                        If OptionIncludeWallElementsB Then
                            WallElement_ReturnCriticalValues(tmp_dx, maxSTRM, 31, 0, DS(i).WallElements, 1, True, True, False, False, True)
                        End If
                    End If
                    maxSTRM = Math.Round(maxSTRM, 3)
                    S(j, i) = maxSTRM
                    'max str V (only shear)
                    j += 1
                    ' Row 10 follows row 8, reading STRmaxV and passing 32 as the third argument.
                    maxSTRV = DS(i).MyWall(0).STRmaxV
                    tmp_dx = 0
                    If OptionIncludeWallElementsB Then
                        WallElement_ReturnCriticalValues(tmp_dx, maxSTRV, 32, 0, DS(i).WallElements, 0, True, True, False, False, True)
                    End If
                    If DS(i).UseRightWall Then
                        maxSTRV = Max(maxSTRV, DS(i).MyWall(1).STRmaxV)
                        If OptionIncludeWallElementsB Then
                            WallElement_ReturnCriticalValues(tmp_dx, maxSTRV, 32, 0, DS(i).WallElements, 1, True, True, False, False, True)
                        End If
                    End If
                    maxSTRV = Math.Round(maxSTRV, 3)
                    S(j, i) = maxSTRV
                    'maxServiceStressWCRIT
                    j += 1
                    ' Row 11 uses -1 to mean no service stress found. It is replaced only when a
                    ' wall has ServiceStressesExistB set or the wall-element search raises it.
                    maxServiceStressWCRIT = -1
                    tmp_dx = 0
                    If DS(i).MyWall(0).ServiceStressesExistB Then maxServiceStressWCRIT = DS(i).MyWall(0).FICmaxENV

                    If OptionIncludeWallElementsB Then
                        WallElement_ReturnCriticalValues(tmp_dx, maxServiceStressWCRIT, 50, 0, DS(i).WallElements, 0, True, True, False, False, True)
                    End If
                    If DS(i).UseRightWall Then
                        ' If only the right wall has service stresses, taking the Max against -1
                        ' simply keeps the right wall's value.
                        If DS(i).MyWall(1).ServiceStressesExistB Then maxServiceStressWCRIT = Max(maxServiceStressWCRIT, DS(i).MyWall(1).FICmaxENV)
                        If OptionIncludeWallElementsB Then
                            WallElement_ReturnCriticalValues(tmp_dx, maxServiceStressWCRIT, 50, 0, DS(i).WallElements, 1, True, True, False, False, True)
                        End If
                    End If
                    maxServiceStressWCRIT = Math.Round(maxServiceStressWCRIT, 3)
                    MaxDef = "N/A"
                    ' Any result still below zero, including the rounded sentinel -1, becomes
                    ' "N/A".
                    If maxServiceStressWCRIT >= 0 Then MaxDef = maxServiceStressWCRIT
                    S(j, i) = MaxDef
                    'maxServiceStressSCRIT 
                    j += 1
                    ' Row 12 repeats row 11 with FISmaxENV in place of FICmaxENV and 51 as the
                    ' third argument.
                    maxServiceStressSCRIT = -1
                    tmp_dx = 0
                    If DS(i).MyWall(0).ServiceStressesExistB Then maxServiceStressSCRIT = DS(i).MyWall(0).FISmaxENV
                    If OptionIncludeWallElementsB Then
                        WallElement_ReturnCriticalValues(tmp_dx, maxServiceStressSCRIT, 51, 0, DS(i).WallElements, 0, True, True, False, False, True)
                    End If
                    If DS(i).UseRightWall Then
                        If DS(i).MyWall(1).ServiceStressesExistB Then maxServiceStressSCRIT = Max(maxServiceStressSCRIT, DS(i).MyWall(1).FISmaxENV)
                        If OptionIncludeWallElementsB Then
                            WallElement_ReturnCriticalValues(tmp_dx, maxServiceStressSCRIT, 51, 0, DS(i).WallElements, 1, True, True, False, False, True)
                        End If
                    End If
                    maxServiceStressSCRIT = Math.Round(maxServiceStressSCRIT, 3)
                    MaxDef = "N/A"
                    If maxServiceStressSCRIT >= 0 Then MaxDef = maxServiceStressSCRIT
                    S(j, i) = MaxDef

                    'max Rs
                    maxPrs = 0
                    ' Row 13 is the largest absolute reaction of any support divided by that
                    ' support's S, checking both Rmax and Rmin. maxPrs starts at 0, so an empty
                    ' Supports array (upper bound -1) skips the loop and writes 0. A Supports of
                    ' Nothing throws on GetUpperBound, and the Catch writes the no-supports text.
                    j += 1
                    Try
                        nSupports = DS(i).Supports.GetUpperBound(0)
                        For jT = 0 To nSupports
                            maxPrs = Max(maxPrs, Math.Abs(DS(i).Supports(jT).Rmax / DS(i).Supports(jT).S))
                            maxPrs = Max(maxPrs, Math.Abs(DS(i).Supports(jT).Rmin / DS(i).Supports(jT).S))
                        Next
                        S(j, i) = Math.Round(maxPrs, 2)
                    Catch ex As Exception
                        If LangNumber = 1 Then S(j, i) = "Nessun vincolo" Else S(j, i) = "No supports"
                    End Try

                    'max Rn
                    maxPrn = 0
                    ' Row 14 repeats the row 13 scan without dividing by S.
                    j += 1
                    Try
                        nSupports = DS(i).Supports.GetUpperBound(0)
                        For jT = 0 To nSupports
                            maxPrn = Max(maxPrn, Math.Abs(DS(i).Supports(jT).Rmax))
                            maxPrn = Max(maxPrn, Math.Abs(DS(i).Supports(jT).Rmin))
                        Next
                        S(j, i) = Math.Round(maxPrn, 2)
                    Catch ex As Exception
                        If LangNumber = 1 Then S(j, i) = "Nessun vincolo" Else S(j, i) = "No supports"
                    End Try
                    'Check support stress
                    maxRMstress = -1
                    ' Row 15 counts only supports whose Type is 3 or less. The sentinel is -1, so
                    ' if none qualify, or Supports is empty, the cell is "N/A" instead of 0.
                    j += 1
                    Try
                        nSupports = DS(i).Supports.GetUpperBound(0)
                        For jT = 0 To nSupports
                            If DS(i).Supports(jT).Type <= 3 Then maxRMstress = Max(maxRMstress, DS(i).Supports(jT).StressCheckMax)
                        Next
                        If maxRMstress >= 0 Then
                            S(j, i) = Math.Round(maxRMstress, 3)
                        Else
                            S(j, i) = "N/A"
                        End If
                    Catch ex As Exception
                        If LangNumber = 1 Then S(j, i) = "Nessun vincolo" Else S(j, i) = "No supports"
                    End Try
                    ' Row 16 uses the same Type filter and sentinel as row 15, reading
                    ' StressCheckMaxSTR.
                    maxRSstress = -1
                    j += 1
                    Try
                        nSupports = DS(i).Supports.GetUpperBound(0)
                        For jT = 0 To nSupports
                            If DS(i).Supports(jT).Type <= 3 Then maxRSstress = Max(maxRSstress, DS(i).Supports(jT).StressCheckMaxSTR)
                        Next
                        If maxRSstress >= 0 Then
                            S(j, i) = Math.Round(maxRSstress, 3)
                        Else
                            S(j, i) = "N/A"
                        End If
                    Catch ex As Exception
                        If LangNumber = 1 Then S(j, i) = "Nessun vincolo" Else S(j, i) = "No supports"
                    End Try

                    'check support stress geo
                    maxRMgeo = -1
                    ' Row 17 counts only supports with Type exactly 0, reading StressCheckMaxGEO,
                    ' with the same -1 sentinel.
                    j += 1
                    Try
                        nSupports = DS(i).Supports.GetUpperBound(0)
                        For jT = 0 To nSupports
                            If DS(i).Supports(jT).Type = 0 Then
                                maxRMgeo = Max(maxRMgeo, DS(i).Supports(jT).StressCheckMaxGEO)
                            End If
                        Next
                        If maxRMgeo >= 0 Then
                            S(j, i) = Math.Round(maxRMgeo, 3)
                        Else
                            S(j, i) = "N/A"
                        End If
                    Catch ex As Exception
                        If LangNumber = 1 Then S(j, i) = "Nessun vincolo" Else S(j, i) = "No supports"
                    End Try
                    'min FS basal
                    Try
                        ' Row 18 is the minimum basal factor of safety over stages where it was
                        ' both requested and calculated, starting from the sentinel 1001.101. NaN
                        ' values are skipped because Math.Min returns NaN when either argument is
                        ' NaN, which would wipe out the minimum. For example, stage values 1.8,
                        ' NaN and 1.35 give 1.35.
                        maxFS_Col = 1001.101
                        ' j is advanced inside the Try before anything that can throw, so the
                        ' Catch writes to this row and the following rows keep their positions.
                        j += 1
                        S(j, i) = "N/A"
                        For jT = 0 To DS(i).Stages.GetUpperBound(0)
                            If DS(i).Stages(jT).Calculate_BasalFS And DS(i).Stages(jT).FS_BasalIsCalculated Then
                                If Not Double.IsNaN(DS(i).Stages(jT).FS_BasalStability) Then
                                    maxFS_Col = Min(maxFS_Col, DS(i).Stages(jT).FS_BasalStability)
                                End If
                            End If
                            If DS(i).UseRightWall Then
                                If DS(i).StagesR(jT).Calculate_BasalFS And DS(i).StagesR(jT).FS_BasalIsCalculated Then
                                    If Not Double.IsNaN(DS(i).StagesR(jT).FS_BasalStability) Then
                                        maxFS_Col = Min(maxFS_Col, DS(i).StagesR(jT).FS_BasalStability)
                                    End If
                                End If
                            End If
                        Next

                        ' The exact comparison with the sentinel works because Min only ever
                        ' replaces it with a smaller value. A stage value at or above 1001.101
                        ' would look the same as no value.
                        If maxFS_Col <> 1001.101 Then
                            S(j, i) = Math.Round(maxFS_Col, 3)
                        End If
                    Catch ex As Exception
                        S(j, i) = "N/A"
                    End Try
                    ' Only the first stage's UseConventional flag decides whether rows 19 to 21
                    ' are computed. Both branches advance j by three.
                    If DS(i).Stages(0).UseConventional Then
                        Try
                            ' Row 19 is the minimum passive toe factor from stages with Use_FS_PAS
                            ' set, using the same sentinel and NaN handling as row 18.
                            maxFS_Col = 1001.101
                            j += 1
                            S(j, i) = "N/A"
                            For jT = 0 To DS(i).Stages.GetUpperBound(0)
                                If DS(i).Stages(jT).Use_FS_PAS Then
                                    If Not Double.IsNaN(DS(i).Stages(jT).ToeFSpas) Then
                                        maxFS_Col = Min(maxFS_Col, DS(i).Stages(jT).ToeFSpas)
                                    End If
                                End If
                                If DS(i).UseRightWall Then
                                    If DS(i).StagesR(jT).Use_FS_PAS Then
                                        If Not Double.IsNaN(DS(i).StagesR(jT).ToeFSpas) Then
                                            maxFS_Col = Min(maxFS_Col, DS(i).StagesR(jT).ToeFSpas)
                                        End If
                                    End If
                                End If
                            Next
                            If maxFS_Col <> 1001.101 Then
                                S(j, i) = Math.Round(maxFS_Col, 3)
                            End If
                        Catch ex As Exception
                            S(j, i) = "N/A"
                        End Try

                        Try
                            ' Row 20 follows the same pattern for the rotational toe factor, from
                            ' stages with Use_FS_ROT set.
                            maxFS_Col = 1001.101
                            j += 1
                            S(j, i) = "N/A"
                            For jT = 0 To DS(i).Stages.GetUpperBound(0)
                                If DS(i).Stages(jT).Use_FS_ROT Then
                                    If Not Double.IsNaN(DS(i).Stages(jT).ToeFSrot) Then
                                        maxFS_Col = Min(maxFS_Col, DS(i).Stages(jT).ToeFSrot)
                                    End If
                                End If
                                If DS(i).UseRightWall Then
                                    If DS(i).StagesR(jT).Use_FS_ROT Then
                                        If Not Double.IsNaN(DS(i).StagesR(jT).ToeFSrot) Then
                                            maxFS_Col = Min(maxFS_Col, DS(i).StagesR(jT).ToeFSrot)
                                        End If
                                    End If
                                End If
                            Next
                            If maxFS_Col <> 1001.101 Then
                                S(j, i) = Math.Round(maxFS_Col, 3)
                            End If
                        Catch ex As Exception
                            S(j, i) = "N/A"
                        End Try

                        Try
                            ' Row 21 follows the same pattern for the embedment toe factor, from
                            ' stages with Use_FS_Embed set.
                            maxFS_Col = 1001.101
                            j += 1
                            S(j, i) = "N/A"
                            For jT = 0 To DS(i).Stages.GetUpperBound(0)
                                If DS(i).Stages(jT).Use_FS_Embed Then
                                    If Not Double.IsNaN(DS(i).Stages(jT).ToeFSembed) Then
                                        maxFS_Col = Min(maxFS_Col, DS(i).Stages(jT).ToeFSembed)
                                    End If
                                End If
                                If DS(i).UseRightWall Then
                                    If DS(i).StagesR(jT).Use_FS_Embed Then
                                        If Not Double.IsNaN(DS(i).StagesR(jT).ToeFSembed) Then
                                            maxFS_Col = Min(maxFS_Col, DS(i).StagesR(jT).ToeFSembed)
                                        End If
                                    End If
                                End If
                            Next
                            If maxFS_Col <> 1001.101 Then
                                S(j, i) = Math.Round(maxFS_Col, 3)
                            End If
                        Catch ex As Exception
                            S(j, i) = "N/A"
                        End Try
                    Else
                        'Passive FS
                        j += 1
                        ' These three "N/A" cells keep j in step with the conventional branch, so
                        ' the rows after them stay aligned.
                        S(j, i) = "N/A"
                        'Rotazionale FS
                        j += 1
                        S(j, i) = "N/A"
                        'Embedment FS
                        j += 1
                        S(j, i) = "N/A"
                    End If

                    'BL
                    If DS(i).Stages(0).UseSprings Then
                        ' Rows 22 to 24 are computed only when the first stage's UseSprings is
                        ' set. Otherwise the Else writes three "N/A" cells so the row count stays
                        ' the same.
                        j += 1
                        S(j, i) = "N/A"
                        ' Row 22 starts from the left wall's Top minus L and keeps the highest of
                        ' that and the Zcut of each stage that has springs calculated and Use_Zcut
                        ' set. For example, Top 0 and L 12 give -12, and a Zcut of -8 raises the
                        ' result to -8.
                        maxFS_Col = DS(i).MyWall(0).Top - DS(i).MyWall(0).L
                        ' InfluenceSprings is reused here to mean that some Zcut was found. Its
                        ' earlier meaning is no longer needed in this section, and it is set again
                        ' for the next section at the wall-active check.
                        InfluenceSprings = False
                        For jT = 0 To DS(i).Stages.GetUpperBound(0)
                            If DS(i).Stages(jT).SpringIsCalculated Then
                                If DS(i).Stages(jT).Use_Zcut Then
                                    maxFS_Col = Max(maxFS_Col, DS(i).Stages(jT).Zcut)
                                    InfluenceSprings = True
                                    ' The right wall's Top minus L joins the maximum only inside
                                    ' this branch, so it counts only when some left-wall stage
                                    ' supplies a Zcut.
                                    If DS(i).UseRightWall Then maxFS_Col = Max(maxFS_Col, DS(i).MyWall(1).Top - DS(i).MyWall(1).L)
                                End If
                            End If
                        Next
                        ' With no Zcut the cell keeps "N/A", even though maxFS_Col already holds
                        ' Top minus L.
                        If InfluenceSprings Then S(j, i) = Math.Round(maxFS_Col, 3)

                        'sliding mobi.
                        Try
                            ' Row 23 is the minimum ToeFS_Mob over stages with springs calculated.
                            ' The right-wall stage is read under the left stage's
                            ' SpringIsCalculated flag.
                            maxFS_Col = 1001.101
                            j += 1
                            S(j, i) = "N/A"
                            For jT = 0 To DS(i).Stages.GetUpperBound(0)
                                If DS(i).Stages(jT).SpringIsCalculated Then
                                    If Not Double.IsNaN(DS(i).Stages(jT).ToeFS_Mob) Then
                                        maxFS_Col = Min(maxFS_Col, DS(i).Stages(jT).ToeFS_Mob)
                                    End If
                                    If DS(i).UseRightWall Then
                                        If Not Double.IsNaN(DS(i).StagesR(jT).ToeFS_Mob) Then
                                            maxFS_Col = Min(maxFS_Col, DS(i).StagesR(jT).ToeFS_Mob)
                                        End If
                                    End If
                                End If
                            Next
                            If maxFS_Col <> 1001.101 Then
                                S(j, i) = Math.Round(maxFS_Col, 3)
                            End If
                        Catch ex As Exception
                            S(j, i) = "N/A"
                        End Try
                        'max FS active
                        Try
                            ' Row 24 is the minimum FS_Active, with the same filtering, sentinel
                            ' and NaN handling as row 23.
                            maxFS_Col = 1001.101
                            j += 1
                            S(j, i) = "N/A"
                            For jT = 0 To DS(i).Stages.GetUpperBound(0)
                                If DS(i).Stages(jT).SpringIsCalculated Then
                                    If Not Double.IsNaN(DS(i).Stages(jT).FS_Active) Then
                                        maxFS_Col = Min(maxFS_Col, DS(i).Stages(jT).FS_Active)
                                    End If
                                    If DS(i).UseRightWall Then
                                        If Not Double.IsNaN(DS(i).StagesR(jT).FS_Active) Then
                                            maxFS_Col = Min(maxFS_Col, DS(i).StagesR(jT).FS_Active)
                                        End If
                                    End If
                                End If
                            Next
                            If maxFS_Col <> 1001.101 Then
                                S(j, i) = Math.Round(maxFS_Col, 3)
                            End If
                            ' A minimum of exactly -1 is read as a failed stage, and the number is
                            ' replaced with a failure message. For example, values 1.6 and -1 give
                            ' the message rather than -1.
                            If maxFS_Col = -1 Then
                                If LangNumber = 1 Then
                                    S(j, i) = "Convergenza non raggiunta in una fase"
                                Else
                                    S(j, i) = "Calc. failed at one stage"
                                End If
                            End If
                        Catch ex As Exception
                            S(j, i) = "N/A"
                        End Try
                    Else
                        'BL
                        j += 1
                        S(j, i) = "N/A"
                        'Tmob
                        j += 1
                        S(j, i) = "N/A"
                        'Tact
                        j += 1
                        S(j, i) = "N/A"
                    End If


                End If
                'max Fhyd
                Try
                    ' Row 25 is reached on both the active and inactive wall paths, since j is 24
                    ' in each. It is the minimum hydraulic factor of safety, with the same
                    ' sentinel and NaN handling as the toe factors.
                    maxFS_Col = 1001.101
                    j += 1
                    S(j, i) = "N/A"
                    For jT = 0 To DS(i).Stages.GetUpperBound(0)
                        If DS(i).Stages(jT).FShydIsCalculated Then
                            If Not Double.IsNaN(DS(i).Stages(jT).FShyd) Then
                                maxFS_Col = Min(maxFS_Col, DS(i).Stages(jT).FShyd)
                            End If
                        End If
                        If DS(i).UseRightWall Then
                            If DS(i).StagesR(jT).FShydIsCalculated Then
                                If Not Double.IsNaN(DS(i).StagesR(jT).FShyd) Then
                                    maxFS_Col = Min(maxFS_Col, DS(i).StagesR(jT).FShyd)
                                End If
                            End If
                        End If
                    Next

                    If maxFS_Col <> 1001.101 Then
                        S(j, i) = Math.Round(maxFS_Col, 3)
                    End If
                Catch ex As Exception
                    S(j, i) = "N/A"
                End Try
                'max Q
                Try
                    ' Row 26 is the largest positive QwaterFlow among the left-wall stages only.
                    ' Zero or negative flows are ignored, so a section with none shows "N/A".
                    maxFS_Col = -1
                    j += 1
                    For jT = 0 To DS(i).Stages.GetUpperBound(0)
                        If DS(i).Stages(jT).QwaterFlow > 0 Then
                            maxFS_Col = Max(maxFS_Col, DS(i).Stages(jT).QwaterFlow)
                        End If
                    Next
                    If maxFS_Col > 0 Then
                        S(j, i) = Math.Round(maxFS_Col, 3)
                    Else
                        S(j, i) = "N/A"
                    End If
                Catch ex As Exception
                    S(j, i) = "N/A"
                End Try
                'min slope FS
                Try
                    ' Row 27 is the minimum slope-stability factor from each calculated stage's
                    ' SLPcrit.FSrot, left-wall stages only. It has its own sentinel, 1011.11, and
                    ' no NaN filter, and a failure here writes "N/C" rather than "N/A".
                    j += 1
                    maxFSslope = 1011.11
                    For jT = 0 To DS(i).Stages.GetUpperBound(0)
                        If DS(i).Stages(jT).SlopeStabIsCalculated Then
                            maxFSslope = Min(maxFSslope, DS(i).Stages(jT).SLPcrit.FSrot)
                        End If
                    Next
                    If maxFSslope <> 1011.11 Then
                        S(j, i) = Math.Round(maxFSslope, 3)
                    Else
                        S(j, i) = "N/A"
                    End If
                Catch ex As Exception
                    S(j, i) = "N/C"
                End Try

            Else
                ' Sections that were not calculated get the same localised text in every row from
                ' 1 to 27, the upper bound of the first dimension.
                For jT = 1 To S.GetUpperBound(0)
                    If LangNumber = 1 Then
                        S(jT, i) = "Non analizzato"
                    Else
                        S(jT, i) = "Not analyzed"
                    End If
                Next
            End If

        Next

    End Sub

#End Region

End Module
