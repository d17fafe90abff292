' Builds, for one design section, a text table with one column per construction stage and 28 rows
' of summary results, and writes it into the caller's S array. Each stage column holds its name
' and a solve status, then wall maxima (displacement, settlement, moment, shear, stress and strain
' checks), support forces and checks, safety factors for basal, toe, rotation, embedment, spring
' and hydraulic checks, water flow and slope stability. When the section has a right wall, each
' quantity combines the left results (MyWall(0), Stages) with the right results (MyWall(1),
' StagesR) and keeps the worst: the largest magnitude for demands and the smallest value for
' safety factors. Values that are absent or cannot be read become "N/A", "N/C" or "No supports",
' and a section that is not calculated gets "Not analyzed" in every row except the name. The row
' index iROW moves by one per quantity in a fixed order, so every branch must move it by the same
' count to keep rows aligned across stages.
Imports System
Imports Microsoft.VisualBasic
Imports DevExpress.XtraPrinting
Imports DevExpress.XtraPrintingLinks
Imports DevExpress.XtraPrinting.Native
Imports DevExpress.XtraReports
Imports DevExpress.XtraReports.UI
Imports DevExpress.XtraReports.Parameters
Partial Module MOD_DesignSections

    ''' <summary>
    ''' S is replaced by a new 28-row array with one column per stage, so any content the caller
    ''' passed in is discarded; DS is only read. When OptionIncludeWallElementsB is set, the results
    ''' of DS.WallElements are folded into the wall rows through WallElement_ReturnCriticalValues.
    ''' The rows are laid out as follows: row 0 is the name, row 1 the status, rows 2 to 24 the
    ''' wall, support and stability values, row 25 the hydraulic factor, row 26 the water flow and
    ''' row 27 slope stability.
    ''' </summary>
    Public Sub CreateSummaryTableAllDesignSectionsExtendedViewOneDS(ByRef DS As DesignSection, ByRef S(,) As String, ByRef OptionIncludeWallElementsB As Boolean)
        Dim Last As Integer
        Dim LastsolidSCarpx As Double
        Dim Count As Integer
        Dim ContaApp As Integer
        Dim Iwall As Integer
        Dim Istage As Integer
        Dim IsupDS As Integer
        Dim ValueACTIVE As Double
        Dim ValueW As Double
        Dim ValueDr As Double
        Dim ActualTypeOfCalculation As String
        Dim iROW As Integer
        Dim ActualCalculated As Boolean
        Dim DecimalPointsNumber As Integer
        Dim ValuePAS As Double
        Dim ValueBRGB As Double
        Dim ValueTOTAL As Double
        Dim ValueROT As Double
        Dim ValueMob As Double
        Dim ValueTOE As Double
        Dim ValueOrt As Double
        Dim ValueTipp As Double
        Dim si As String
        Dim ValueMA As Double
        Dim ValueMP As Double
        Dim ValueMR As Double
        Dim ValueTA As Double
        Dim ValueTP As Double
        Dim ValueTR As Double
        Dim ValueSa As Double
        Dim ValueSp As Double
        Dim ValueSr As Double
        Dim ValueFIS As Double
        Dim ValueFIC As Double
        Dim ValueWA As Double
        Dim ValueWP As Double
        Dim ValueWR As Double
        Dim j As Integer
        Dim k As Integer
        Dim LastS As Integer
        Dim ValueSADM As Double
        Dim ValueSTR As Double
        Dim ValueGEO As Double
        Dim Ltop As Double
        Dim ValueA As Double
        Dim ValueATIVE As Double
        Dim i As Integer

        ' The column count follows the upper bound of DS.Stages. ReDim without Preserve starts
        ' every cell empty, and each path below fills all 28 rows of a column.
        LastS = DS.Stages.GetUpperBound(0)
        ReDim S(27, LastS)
        ' DecimalPointsNumber only affects the displacement row. With UnitSystem 6 that row is
        ' rounded to 2 + 2 = 4 decimals; otherwise it is rounded to 2.
        DecimalPointsNumber = 0

        If MODprojectInfo.GeneralInfo.UnitSystem = 6 Then
            DecimalPointsNumber = 2
        End If
        '######################## Category Dislocations ############################
        For Istage = 0 To LastS
            ' Row 0 is written for every stage before the calculated check, so the stage name
            ' appears even in columns marked "Not analyzed".
            S(0, Istage) = DS.Stages(Istage).Name

            ' This is a section-level flag. When it is false, the Else branch at the end
            ' overwrites rows 1 to 27 of this column.
            If DS.IsCalculated = True Then
                ' iROW is set before the Try, so if reading the status throws, the following rows
                ' still start from row 2.
                iROW = 1

                Try
                    si = "N/A"

                    ' The status text is Italian when LangNumber is 1 and English otherwise. "N/A"
                    ' remains only if reading the stage throws before si is replaced.
                    If DS.Stages(Istage).IsCalculated Then
                        If LangNumber = 1 Then
                            si = "Risolto con successo"
                        Else
                            si = "Calculated"
                        End If
                    Else
                        If LangNumber = 1 Then
                            si = "Convergenza non raggiunta"
                        Else
                            si = "Not converged"
                        End If
                    End If

                    ' When stage 0 uses springs, the spring solve flag replaces the main solve
                    ' flag in every stage's status. This applies even when the main solve
                    ' succeeded.
                    If DS.Stages(0).UseSprings = True Then
                        If DS.Stages(Istage).SpringIsCalculated Then
                            If LangNumber = 1 Then
                                si = "Risolto con successo"
                            Else
                                si = "Calculated"
                            End If
                        Else
                            If LangNumber = 1 Then
                                si = "Convergenza non raggiunta"
                            Else
                                si = "Not converged"
                            End If
                        End If
                    End If

                    S(iROW, Istage) = si
                Catch ex As Exception

                End Try


                ' An inactive wall skips every wall, support and stability row. iROW is set to 24,
                ' the same row the active branch ends on, so the hydraulic, flow and slope rows
                ' land on 25 to 27 in both cases.
                If DS.Stages(Istage).WallIsActive = False Then

                    For iROW = 2 To 24
                        S(iROW, Istage) = "N/A"
                    Next
                    iROW = 24
                Else

                    ' maximum DZ 
                    iROW = iROW + 1
                    ' This keeps the signed dx with the largest absolute value over every node of
                    ' the left wall, then of the right wall. For example, nodes at 0.012 and
                    ' -0.030 give -0.030, so the table keeps the direction of the largest
                    ' displacement.
                    ValueDr = 0
                    For Iwall = 0 To DS.MyWall(0).dx.GetUpperBound(0)
                        If Math.Abs(DS.MyWall(0).dx(Iwall, Istage)) > Math.Abs(ValueDr) Then
                            ValueDr = DS.MyWall(0).dx(Iwall, Istage)
                        End If
                    Next

                    If DS.UseRightWall = True Then
                        For Iwall = 0 To DS.MyWall(1).dx.GetUpperBound(0)
                            If Math.Abs(DS.MyWall(1).dx(Iwall, Istage)) > Math.Abs(ValueDr) Then
                                ValueDr = DS.MyWall(1).dx(Iwall, Istage)
                            End If
                        Next

                    End If
                    ' The rounded Double is stored in the String array by implicit conversion,
                    ' using the current culture's number format. Every numeric cell below is
                    ' stored the same way.
                    ValueDr = Math.Round(ValueDr, 2 + DecimalPointsNumber)
                    S(iROW, Istage) = ValueDr

                    'settlements
                    iROW = iROW + 1
                    ActualTypeOfCalculation = "N/A"

                    ' -1000 means no settlement was found. A side counts only when both SETTL_Calc
                    ' and SETTL_Calculated are set, and the larger SETTL_Max of the two sides
                    ' wins. If neither side qualifies, the sentinel survives the rounding
                    ' unchanged and the cell stays "N/A".
                    ValueW = -1000

                    If DS.Stages(Istage).SETTL_Calc = True And DS.Stages(Istage).SETTL_Calculated = True Then

                        ValueW = Math.Max(ValueW, DS.Stages(Istage).SETTL_Max)

                    End If
                    If DS.UseRightWall = True Then
                        If DS.StagesR(Istage).SETTL_Calc = True And DS.StagesR(Istage).SETTL_Calculated = True Then

                            ValueW = Math.Max(ValueW, DS.StagesR(Istage).SETTL_Max)

                        End If

                    End If

                    ValueW = Math.Round(ValueW, 2)
                    If ValueW <> -1000 Then
                        ' Assigning the Double to a String variable converts it, so the cell
                        ' receives the rounded number as text.
                        ActualTypeOfCalculation = ValueW
                    End If

                    S(iROW, Istage) = ActualTypeOfCalculation

                    ' maximum Moment

                    iROW = iROW + 1
                    ' Moment per S is the larger of |MmaxST| and |MminST| for the stage, divided
                    ' by the wall's S. For example, a maximum of 120, a minimum of -150 and S of
                    ' 2.5 give 150 / 2.5 = 60.
                    ValueMA = Math.Max(Math.Abs(DS.MyWall(0).MmaxST(Istage)), Math.Abs(DS.MyWall(0).MminST(Istage))) / DS.MyWall(0).S
                    ValueMP = 0
                    ' ValueMP is zeroed before the call and read after it by absolute value
                    ' through Math.Max. A wall-element result can therefore only raise the row,
                    ' never lower it. The call passes 0 here and 1 in the right-wall block.
                    If OptionIncludeWallElementsB Then
                        Call MOD_WallElements.WallElement_ReturnCriticalValues(ValueMP, ValueMA, 1, Istage, DS.WallElements, 0, False, False, False, False, False)
                        ValueMA = Math.Max(ValueMA, Math.Abs(ValueMP))
                    End If
                    If DS.UseRightWall = True Then
                        ' The right wall's value is first computed into ValueMP and merged.
                        ' ValueMP is then reused as the output slot of the second element call.
                        ValueMP = Math.Max(Math.Abs(DS.MyWall(1).MmaxST(Istage)), Math.Abs(DS.MyWall(1).MminST(Istage))) / DS.MyWall(1).S
                        ValueMA = Math.Max(ValueMA, ValueMP)
                        If OptionIncludeWallElementsB Then
                            Call MOD_WallElements.WallElement_ReturnCriticalValues(ValueMP, ValueMA, 1, Istage, DS.WallElements, 1, False, False, False, False, False)
                            ValueMA = Math.Max(ValueMA, Math.Abs(ValueMP))
                        End If
                    End If

                    ' The moment rows are rounded to 2 decimals; the stress-type rows further down
                    ' use 3.
                    ValueMA = Math.Round(ValueMA, 2)
                    S(iROW, Istage) = ValueMA

                    iROW = iROW + 1
                    ' This row repeats the one above without dividing by S. Its element calls pass
                    ' True as the last argument instead of False.
                    ValueMA = Math.Max(Math.Abs(DS.MyWall(0).MmaxST(Istage)), Math.Abs(DS.MyWall(0).MminST(Istage)))
                    ValueMP = 0
                    If OptionIncludeWallElementsB Then
                        Call MOD_WallElements.WallElement_ReturnCriticalValues(ValueMP, ValueMA, 1, Istage, DS.WallElements, 0, False, False, False, False, True)
                        ValueMA = Math.Max(ValueMA, Math.Abs(ValueMP))
                    End If
                    If DS.UseRightWall = True Then
                        ValueMP = Math.Max(Math.Abs(DS.MyWall(1).MmaxST(Istage)), Math.Abs(DS.MyWall(1).MminST(Istage)))
                        ValueMA = Math.Max(ValueMA, ValueMP)
                        If OptionIncludeWallElementsB Then
                            Call MOD_WallElements.WallElement_ReturnCriticalValues(ValueMP, ValueMA, 1, Istage, DS.WallElements, 1, False, False, False, False, True)
                            ValueMA = Math.Max(ValueMA, Math.Abs(ValueMP))
                        End If
                    End If

                    ValueMA = Math.Round(ValueMA, 2)
                    S(iROW, Istage) = ValueMA

                    ' maximum shear

                    iROW = iROW + 1
                    ValueMP = 0
                    ' The shear rows follow the moment pattern exactly, using VmaxST and VminST
                    ' and item code 2 instead of 1.
                    ValueTA = Math.Max(Math.Abs(DS.MyWall(0).VmaxST(Istage)), Math.Abs(DS.MyWall(0).VminST(Istage))) / DS.MyWall(0).S
                    If OptionIncludeWallElementsB Then
                        Call MOD_WallElements.WallElement_ReturnCriticalValues(ValueMP, ValueTA, 2, Istage, DS.WallElements, 0, False, False, False, False, False)
                        ValueTA = Math.Max(ValueTA, Math.Abs(ValueMP))
                    End If

                    If DS.UseRightWall = True Then
                        ValueMP = Math.Max(Math.Abs(DS.MyWall(1).VmaxST(Istage)), Math.Abs(DS.MyWall(1).VminST(Istage))) / DS.MyWall(1).S
                        ValueTA = Math.Max(ValueTA, ValueMP)
                        If OptionIncludeWallElementsB Then
                            Call MOD_WallElements.WallElement_ReturnCriticalValues(ValueMP, ValueTA, 2, Istage, DS.WallElements, 1, False, False, False, False, False)
                            ValueTA = Math.Max(ValueTA, Math.Abs(ValueMP))
                        End If
                    End If
                    ValueTA = Math.Round(ValueTA, 2)
                    S(iROW, Istage) = ValueTA

                    iROW = iROW + 1
                    ' This is the shear counterpart of the undivided moment row, again with True
                    ' as the last argument of the element calls.
                    ValueTA = Math.Max(Math.Abs(DS.MyWall(0).VmaxST(Istage)), Math.Abs(DS.MyWall(0).VminST(Istage)))
                    ValueMP = 0
                    If OptionIncludeWallElementsB Then
                        Call MOD_WallElements.WallElement_ReturnCriticalValues(ValueMP, ValueTA, 2, Istage, DS.WallElements, 0, False, False, False, False, True)
                        ValueTA = Math.Max(ValueTA, Math.Abs(ValueMP))
                    End If

                    If DS.UseRightWall = True Then
                        ValueMP = Math.Max(Math.Abs(DS.MyWall(1).VmaxST(Istage)), Math.Abs(DS.MyWall(1).VminST(Istage)))
                        ValueTA = Math.Max(ValueTA, ValueMP)
                        If OptionIncludeWallElementsB Then
                            Call MOD_WallElements.WallElement_ReturnCriticalValues(ValueMP, ValueTA, 2, Istage, DS.WallElements, 1, False, False, False, False, True)
                            ValueTA = Math.Max(ValueTA, Math.Abs(ValueMP))
                        End If
                    End If

                    ValueTA = Math.Round(ValueTA, 2)
                    S(iROW, Istage) = ValueTA

                    iROW = iROW + 1
                    ' The stress check row takes the largest StressCheck over all nodes of both
                    ' walls, starting from 0, so a wall with only negative values shows 0. Unlike
                    ' the moment and shear rows, no Math.Max with ValueMP follows the element
                    ' call, so the row shows whatever ValueSA holds after the calls.
                    ValueSA = 0
                    For Iwall = 0 To DS.MyWall(0).StressCheck.GetUpperBound(0)
                        If DS.MyWall(0).StressCheck(Iwall, Istage) > ValueSA Then
                            ValueSA = DS.MyWall(0).StressCheck(Iwall, Istage)
                        End If
                    Next
                    If OptionIncludeWallElementsB Then
                        Call MOD_WallElements.WallElement_ReturnCriticalValues(ValueMP, ValueSA, 30, Istage, DS.WallElements, 0, False, True, False, False, True)
                    End If

                    If DS.UseRightWall = True Then
                        For Iwall = 0 To DS.MyWall(1).StressCheck.GetUpperBound(0)
                            If DS.MyWall(1).StressCheck(Iwall, Istage) > ValueSA Then
                                ValueSA = DS.MyWall(1).StressCheck(Iwall, Istage)
                            End If
                        Next
                        If OptionIncludeWallElementsB Then
                            Call MOD_WallElements.WallElement_ReturnCriticalValues(ValueMP, ValueSA, 30, Istage, DS.WallElements, 1, False, True, False, False, True)
                        End If
                    End If
                    ValueSA = Math.Round(ValueSA, 3)
                    S(iROW, Istage) = ValueSA

                    ' strain
                    iROW = iROW + 1
                    ValueSA = 0
                    ' Only nodes whose elevation EL lies between Ltop (Top minus L) and Top take
                    ' part. The loop bound comes from M, so EL, MultR and MultL are indexed over
                    ' the same range.
                    Ltop = DS.MyWall(0).Top - DS.MyWall(0).L
                    For Iwall = 0 To DS.MyWall(0).M.GetUpperBound(0)
                        If DS.MyWall(0).EL(Iwall) <= DS.MyWall(0).Top And DS.MyWall(0).EL(Iwall) >= Ltop Then
                            Try
                                ' This is the ratio of |M| to a capacity: moments at or below zero
                                ' use MultR and positive moments use MultL. For example, M = -50
                                ' with MultR = 200 gives 0.25. A zero capacity yields infinity or
                                ' NaN, which is reported as 100, as is any exception, so the node
                                ' still counts as far beyond the limit.
                                If DS.MyWall(0).M(Iwall, Istage) <= 0 Then
                                    ValueMP = Math.Abs(DS.MyWall(0).M(Iwall, Istage) / DS.MyWall(0).MultR(Iwall, Istage))
                                Else
                                    ValueMP = Math.Abs(DS.MyWall(0).M(Iwall, Istage) / DS.MyWall(0).MultL(Iwall, Istage))
                                End If
                                If Double.IsNaN(ValueMP) OrElse Double.IsInfinity(ValueMP) Then ValueMP = 100
                            Catch ex As Exception
                                ValueMP = 100
                            End Try
                            ValueSA = Math.Max(ValueSA, ValueMP)
                        End If
                    Next
                    If OptionIncludeWallElementsB Then
                        Call MOD_WallElements.WallElement_ReturnCriticalValues(ValueMP, ValueSA, 31, Istage, DS.WallElements, 0, False, True, False, False, True)
                    End If

                    If DS.UseRightWall = True Then
                        ' The right wall uses its own Top and L for the node window, and its
                        ' ratios are merged into the same running maximum.
                        Ltop = DS.MyWall(1).Top - DS.MyWall(1).L
                        For Iwall = 0 To DS.MyWall(1).M.GetUpperBound(0)
                            If DS.MyWall(1).EL(Iwall) <= DS.MyWall(1).Top And DS.MyWall(1).EL(Iwall) >= Ltop Then
                                Try
                                    If DS.MyWall(1).M(Iwall, Istage) <= 0 Then
                                        ValueMP = Math.Abs(DS.MyWall(1).M(Iwall, Istage) / DS.MyWall(1).MultR(Iwall, Istage))
                                    Else
                                        ValueMP = Math.Abs(DS.MyWall(1).M(Iwall, Istage) / DS.MyWall(1).MultL(Iwall, Istage))
                                    End If
                                    If Double.IsNaN(ValueMP) OrElse Double.IsInfinity(ValueMP) Then ValueMP = 100
                                Catch ex As Exception
                                    ValueMP = 100
                                End Try
                                ValueSA = Math.Max(ValueSA, ValueMP)
                            End If
                        Next
                        If OptionIncludeWallElementsB Then
                            Call MOD_WallElements.WallElement_ReturnCriticalValues(ValueMP, ValueSA, 31, Istage, DS.WallElements, 1, False, True, False, False, True)
                        End If
                    End If

                    ValueSA = Math.Round(ValueSA, 3)
                    S(iROW, Istage) = ValueSA
                    ValueSA = 0

                    ' tensione caso max a taglio

                    iROW = iROW + 1
                    ' The shear stress check works like the stress check row, using StressCheckV
                    ' and item code 32.
                    ValueTA = 0
                    For Iwall = 0 To DS.MyWall(0).StressCheckV.GetUpperBound(0)
                        If DS.MyWall(0).StressCheckV(Iwall, Istage) > ValueTA Then
                            ValueTA = DS.MyWall(0).StressCheckV(Iwall, Istage)
                        End If
                    Next
                    If OptionIncludeWallElementsB Then
                        Call MOD_WallElements.WallElement_ReturnCriticalValues(ValueMP, ValueTA, 32, Istage, DS.WallElements, 0, False, True, False, False, True)
                    End If

                    If DS.UseRightWall = True Then
                        For Iwall = 0 To DS.MyWall(1).StressCheckV.GetUpperBound(0)
                            If DS.MyWall(1).StressCheckV(Iwall, Istage) > ValueTA Then
                                ValueTA = DS.MyWall(1).StressCheckV(Iwall, Istage)
                            End If
                        Next
                        If OptionIncludeWallElementsB Then
                            Call MOD_WallElements.WallElement_ReturnCriticalValues(ValueMP, ValueTA, 32, Istage, DS.WallElements, 1, False, True, False, False, True)
                        End If
                    End If

                    ValueTA = Math.Round(ValueTA, 3)
                    S(iROW, Istage) = ValueTA

                    ' storage factor in compression

                    iROW = iROW + 1
                    ' -1 means no service stresses. FICmaxST is read only when
                    ' ServiceStressesExistB is set, and the right side is merged with Math.Max. If
                    ' the value is still negative after the element calls, the cell becomes "N/A";
                    ' zero is shown as a number.
                    ValueACTIVE = -1
                    If DS.MyWall(0).ServiceStressesExistB = True Then
                        ValueACTIVE = DS.MyWall(0).FICmaxST(Istage)
                    End If
                    If OptionIncludeWallElementsB Then
                        Call MOD_WallElements.WallElement_ReturnCriticalValues(ValueMP, ValueACTIVE, 50, Istage, DS.WallElements, 0, False, True, False, False, True)
                    End If
                    If DS.UseRightWall = True Then
                        If DS.MyWall(1).ServiceStressesExistB = True Then
                            ValueACTIVE = Math.Max(ValueACTIVE, DS.MyWall(1).FICmaxST(Istage))
                        End If
                        If OptionIncludeWallElementsB Then
                            Call MOD_WallElements.WallElement_ReturnCriticalValues(ValueMP, ValueACTIVE, 50, Istage, DS.WallElements, 1, False, True, False, False, True)
                        End If
                    End If
                    ValueACTIVE = Math.Round(ValueACTIVE, 3)
                    ActualTypeOfCalculation = "N/A"
                    If ValueACTIVE >= 0 Then
                        ActualTypeOfCalculation = ValueACTIVE
                    End If
                    S(iROW, Istage) = ActualTypeOfCalculation

                    ' storage factor in scorrimento 
                    iROW = iROW + 1
                    ' This row is identical to the one above, using FISmaxST and item code 51.
                    ValueACTIVE = -1
                    If DS.MyWall(0).ServiceStressesExistB = True Then
                        ValueACTIVE = DS.MyWall(0).FISmaxST(Istage)
                    End If
                    If OptionIncludeWallElementsB Then
                        Call MOD_WallElements.WallElement_ReturnCriticalValues(ValueMP, ValueACTIVE, 51, Istage, DS.WallElements, 0, False, True, False, False, True)
                    End If
                    If DS.UseRightWall = True Then
                        If DS.MyWall(1).ServiceStressesExistB = True Then
                            ValueACTIVE = Math.Max(ValueACTIVE, DS.MyWall(1).FISmaxST(Istage))
                        End If
                        If OptionIncludeWallElementsB Then
                            Call MOD_WallElements.WallElement_ReturnCriticalValues(ValueMP, ValueACTIVE, 51, Istage, DS.WallElements, 1, False, True, False, False, True)
                        End If
                    End If
                    ValueACTIVE = Math.Round(ValueACTIVE, 3)
                    ActualTypeOfCalculation = "N/A"
                    If ValueACTIVE >= 0 Then
                        ActualTypeOfCalculation = ValueACTIVE
                    End If
                    S(iROW, Istage) = ActualTypeOfCalculation


                    ' axial force on supports
                    ValueA = 0
                    iROW = iROW + 1
                    ' Rows 13 and 14 hold the largest |Fx| over all supports for the stage: first
                    ' divided by each support's S, then not divided. A Supports array that is
                    ' Nothing throws on GetUpperBound, and any failure inside the loop also writes
                    ' "No supports". An empty array has an upper bound of -1, so the loop is
                    ' skipped and the cell shows 0.
                    Try
                        IsupDS = DS.Supports.GetUpperBound(0)

                        For i = 0 To IsupDS
                            ValueA = Math.Max(ValueA, Math.Abs(DS.Supports(i).Fx(Istage) / DS.Supports(i).S))
                        Next

                        S(iROW, Istage) = Math.Round(ValueA, 2)
                    Catch ex As Exception
                        S(iROW, Istage) = "No supports"
                    End Try

                    ' axial force on piles
                    ValueA = 0
                    iROW = iROW + 1
                    Try
                        IsupDS = DS.Supports.GetUpperBound(0)

                        For i = 0 To IsupDS
                            ValueA = Math.Max(ValueA, Math.Abs(DS.Supports(i).Fx(Istage)))
                        Next

                        S(iROW, Istage) = Math.Round(ValueA, 2)
                    Catch ex As Exception
                        S(iROW, Istage) = "No supports"
                    End Try

                    ' support stress truss elements
                    ValueATIVE = -1
                    iROW = iROW + 1
                    Try
                        IsupDS = DS.Supports.GetUpperBound(0)

                        For i = 0 To IsupDS
                            If DS.Supports(i).Type <= 3 Then
                                ValueATIVE = Math.Max(ValueATIVE, DS.Supports(i).StressCheck(Istage))
                            End If

                        Next
                        If ValueATIVE >= 0 Then
                            S(iROW, Istage) = Math.Round(ValueATIVE, 3)
                        Else
                            S(iROW, Istage) = "N/A"
                        End If

                    Catch ex As Exception
                        S(iROW, Istage) = "No supports"
                    End Try


                    'stress strutd
                    ValueATIVE = -1
                    iROW = iROW + 1
                    Try
                        IsupDS = DS.Supports.GetUpperBound(0)

                        For i = 0 To IsupDS
                            If DS.Supports(i).Type <= 3 Then
                                ValueATIVE = Math.Max(ValueATIVE, DS.Supports(i).StressCheckSTR(Istage))
                            End If

                        Next
                        If ValueATIVE >= 0 Then
                            S(iROW, Istage) = Math.Round(ValueATIVE, 3)
                        Else
                            S(iROW, Istage) = "N/A"
                        End If

                    Catch ex As Exception
                        S(iROW, Istage) = "No supports"
                    End Try

                    ' stress GEO truss elements

                    ValueATIVE = -1
                    iROW = iROW + 1
                    Try
                        IsupDS = DS.Supports.GetUpperBound(0)

                        For i = 0 To IsupDS
                            If DS.Supports(i).Type = 0 Then
                                ValueATIVE = Math.Max(ValueATIVE, DS.Supports(i).StressCheckGEO(Istage))
                            End If

                        Next
                        If ValueATIVE >= 0 Then
                            S(iROW, Istage) = Math.Round(ValueATIVE, 3)
                        Else
                            S(iROW, Istage) = "N/A"
                        End If

                    Catch ex As Exception
                        S(iROW, Istage) = "No supports"
                    End Try

                    ' base stability

                    Try

                        ' 1001.101 means no factor was found. Each side's factor is taken with
                        ' Math.Min only when that side's check is enabled, calculated and not NaN,
                        ' so the row shows the smaller of the two sides. For example, 1.8 on the
                        ' left and 1.35 on the right give 1.35. If neither side qualifies, the
                        ' sentinel remains and the "N/A" written first stays.
                        ValueTOTAL = 1001.101
                        ' iROW is advanced inside the Try before anything that can throw, so the
                        ' "N/A" in the Catch lands on the intended row.
                        iROW = iROW + 1
                        S(iROW, Istage) = "N/A"

                        If DS.Stages(Istage).Calculate_BasalFS = True And DS.Stages(Istage).FS_BasalIsCalculated = True Then
                            If Not Double.IsNaN(DS.Stages(Istage).FS_BasalStability) Then
                                ValueTOTAL = Math.Min(ValueTOTAL, DS.Stages(Istage).FS_BasalStability)
                            End If
                        End If

                        If DS.UseRightWall = True Then
                            If DS.StagesR(Istage).Calculate_BasalFS = True And DS.StagesR(Istage).FS_BasalIsCalculated = True Then
                                If Not Double.IsNaN(DS.StagesR(Istage).FS_BasalStability) Then
                                    ValueTOTAL = Math.Min(ValueTOTAL, DS.StagesR(Istage).FS_BasalStability)
                                End If
                            End If
                        End If

                        If ValueTOTAL <> 1001.101 Then
                            S(iROW, Istage) = Math.Round(ValueTOTAL, 3)
                        End If

                    Catch ex As Exception
                        S(iROW, Istage) = "N/A"
                    End Try

                    ' UseConventional on stage 0 decides for every stage whether rows 19 to 21 get
                    ' toe, rotation and embedment factors. Otherwise three "N/A" cells keep the
                    ' row count equal.
                    If DS.Stages(0).UseConventional = True Then


                        'bearing toe base 

                        Try
                            ' The toe factor comes from ToeFSpas and is included per side only
                            ' when Use_FS_PAS is set, using the same sentinel and minimum rule as
                            ' the basal row.
                            ValueTOE = 1001.101
                            iROW = iROW + 1
                            S(iROW, Istage) = "N/A"

                            If DS.Stages(Istage).Use_FS_PAS = True Then
                                If Not Double.IsNaN(DS.Stages(Istage).ToeFSpas) Then
                                    ValueTOE = Math.Min(ValueTOE, DS.Stages(Istage).ToeFSpas)
                                End If
                            End If

                            If DS.UseRightWall = True Then
                                If DS.StagesR(Istage).Use_FS_PAS = True Then
                                    If Not Double.IsNaN(DS.StagesR(Istage).ToeFSpas) Then
                                        ValueTOE = Math.Min(ValueTOE, DS.StagesR(Istage).ToeFSpas)
                                    End If
                                End If
                            End If

                            If ValueTOE <> 1001.101 Then
                                S(iROW, Istage) = Math.Round(ValueTOE, 3)
                            End If

                        Catch ex As Exception
                            S(iROW, Istage) = "N/A"
                        End Try
                        ' ROTATION stability

                        Try
                            ' The rotation factor follows the same rule, using ToeFSrot gated by
                            ' Use_FS_ROT.
                            ValueROT = 1001.101
                            iROW = iROW + 1
                            S(iROW, Istage) = "N/A"
                            If DS.Stages(Istage).Use_FS_ROT = True Then
                                If Not Double.IsNaN(DS.Stages(Istage).ToeFSrot) Then
                                    ValueROT = Math.Min(ValueROT, DS.Stages(Istage).ToeFSrot)
                                End If
                            End If

                            If DS.UseRightWall = True Then
                                If DS.StagesR(Istage).Use_FS_ROT = True Then
                                    If Not Double.IsNaN(DS.StagesR(Istage).ToeFSrot) Then
                                        ValueROT = Math.Min(ValueROT, DS.StagesR(Istage).ToeFSrot)
                                    End If
                                End If
                            End If

                            If ValueROT <> 1001.101 Then
                                S(iROW, Istage) = Math.Round(ValueROT, 3)
                            End If

                        Catch ex As Exception
                            S(iROW, Istage) = "N/A"
                        End Try

                        ' EMBED stability

                        Try
                            ' The embedment factor follows the same rule, using ToeFSembed gated
                            ' by Use_FS_Embed.
                            ValueOrt = 1001.101
                            iROW = iROW + 1
                            S(iROW, Istage) = "N/A"

                            If DS.Stages(Istage).Use_FS_Embed = True Then
                                If Not Double.IsNaN(DS.Stages(Istage).ToeFSembed) Then
                                    ValueOrt = Math.Min(ValueOrt, DS.Stages(Istage).ToeFSembed)
                                End If
                            End If

                            If DS.UseRightWall = True Then
                                If DS.StagesR(Istage).Use_FS_Embed = True Then
                                    If Not Double.IsNaN(DS.StagesR(Istage).ToeFSembed) Then
                                        ValueOrt = Math.Min(ValueOrt, DS.StagesR(Istage).ToeFSembed)
                                    End If
                                End If
                            End If

                            If ValueOrt <> 1001.101 Then
                                S(iROW, Istage) = Math.Round(ValueOrt, 3)
                            End If

                        Catch ex As Exception
                            S(iROW, Istage) = "N/A"
                        End Try
                    Else

                        ' These three placeholders match the three rows written by the
                        ' conventional branch.
                        iROW = iROW + 1
                        S(iROW, Istage) = "N/A"

                        iROW = iROW + 1
                        S(iROW, Istage) = "N/A"

                        iROW = iROW + 1
                        S(iROW, Istage) = "N/A"


                    End If


                    ' Rows 22 to 24 depend on UseSprings of stage 0. Without springs, three "N/A"
                    ' cells keep the count equal.
                    If DS.Stages(0).UseSprings = True Then

                        ' Tip displacement
                        iROW = iROW + 1
                        S(iROW, Istage) = "N/A"
                        ' The tip row starts from the left wall's Top minus L and takes the higher
                        ' of that value and Zcut. It is reported only when this stage's spring
                        ' solve succeeded and Use_Zcut is set. For example, Top 0 and L 12 give
                        ' -12, and a Zcut of -9.5 gives -9.5. With a right wall, that wall's own
                        ' Top minus L also joins the maximum.
                        ValueTipp = DS.MyWall(0).Top - DS.MyWall(0).L
                        ActualCalculated = False

                        If DS.Stages(Istage).SpringIsCalculated Then
                            If DS.Stages(Istage).Use_Zcut = True Then
                                ValueTipp = Math.Max(ValueTipp, DS.Stages(Istage).Zcut)
                                ActualCalculated = True
                                If DS.UseRightWall = True Then
                                    ValueTipp = Math.Max(ValueTipp, DS.MyWall(1).Top - DS.MyWall(1).L)
                                End If

                            End If
                        End If

                        If ActualCalculated = True Then

                            S(iROW, Istage) = Math.Round(ValueTipp, 3)
                        End If

                        ' spring
                        ' mobilitation
                        Try
                            ' Mobilisation is the smallest ToeFS_Mob of the sides, read only after
                            ' the left stage's spring solve succeeded. The right side joins
                            ' whenever UseRightWall is set and its value is not NaN.
                            ValueMob = 1001.101
                            iROW = iROW + 1
                            S(iROW, Istage) = "N/A"

                            If DS.Stages(Istage).SpringIsCalculated Then

                                If Not Double.IsNaN(DS.Stages(Istage).ToeFS_Mob) Then
                                    ValueMob = Math.Min(ValueMob, DS.Stages(Istage).ToeFS_Mob)
                                End If

                                If DS.UseRightWall = True Then
                                    If Not Double.IsNaN(DS.StagesR(Istage).ToeFS_Mob) Then
                                        ValueMob = Math.Min(ValueMob, DS.StagesR(Istage).ToeFS_Mob)
                                    End If
                                End If
                            End If

                            If ValueMob <> 1001.101 Then
                                S(iROW, Istage) = Math.Round(ValueMob, 3)
                            End If

                        Catch ex As Exception
                            S(iROW, Istage) = "N/A"
                        End Try

                        ' active state
                        Try
                            ' The active-state factor is the smallest FS_Active of the sides,
                            ' following the same rule as mobilisation.
                            ValueACTIVE = 1001.101
                            iROW = iROW + 1
                            S(iROW, Istage) = "N/A"

                            If DS.Stages(Istage).SpringIsCalculated Then
                                If Not Double.IsNaN(DS.Stages(Istage).FS_Active) Then
                                    ValueACTIVE = Math.Min(ValueACTIVE, DS.Stages(Istage).FS_Active)
                                End If

                                If DS.UseRightWall = True Then
                                    If Not Double.IsNaN(DS.StagesR(Istage).FS_Active) Then
                                        ValueACTIVE = Math.Min(ValueACTIVE, DS.StagesR(Istage).FS_Active)
                                    End If
                                End If
                            End If


                            If ValueACTIVE <> 1001.101 Then
                                S(iROW, Istage) = Math.Round(ValueACTIVE, 3)
                            End If

                            ' A result of exactly -1 replaces the number with a failure message.
                            ' This test runs after the numeric write, so it overrides that write.
                            If ValueACTIVE = -1 Then
                                S(iROW, Istage) = "Calc. failed at one stage"
                            End If

                        Catch ex As Exception
                            S(iROW, Istage) = "N/A"
                        End Try

                    Else
                        ' These three placeholders match the tip, mobilisation and active rows of
                        ' the spring branch.
                        iROW = iROW + 1
                        S(iROW, Istage) = "N/A"

                        iROW = iROW + 1
                        S(iROW, Istage) = "N/A"

                        iROW = iROW + 1
                        S(iROW, Istage) = "N/A"

                    End If
                End If


                ' idraulic RISK
                Try
                    ' Row 25 is filled whether or not the wall is active. It is the smallest FShyd
                    ' of the sides that report FShydIsCalculated and a value that is not NaN, with
                    ' the same sentinel rule as the other factors.
                    ValueW = 1001.101
                    iROW = iROW + 1
                    S(iROW, Istage) = "N/A"

                    If DS.Stages(Istage).FShydIsCalculated = True Then
                        If Not Double.IsNaN(DS.Stages(Istage).FShyd) Then
                            ValueW = Math.Min(ValueW, DS.Stages(Istage).FShyd)
                        End If
                    End If

                    If DS.UseRightWall Then
                        If DS.StagesR(Istage).FShydIsCalculated = True Then
                            If Not Double.IsNaN(DS.StagesR(Istage).FShyd) Then
                                ValueW = Math.Min(ValueW, DS.StagesR(Istage).FShyd)
                            End If
                        End If
                    End If
                    If ValueW <> 1001.101 Then
                        S(iROW, Istage) = Math.Round(ValueW, 3)
                    End If
                Catch ex As Exception
                    S(iROW, Istage) = "N/A"
                End Try
                ' watter flow (sheet pile walls)
                Try
                    iROW = iROW + 1
                    ' Row 26 shows only a positive QwaterFlow; zero or a negative value becomes
                    ' "N/A". Only the left stage is read for this row.
                    If DS.Stages(Istage).QwaterFlow > 0 Then
                        S(iROW, Istage) = Math.Round(DS.Stages(Istage).QwaterFlow, 3)
                    Else
                        S(iROW, Istage) = "N/A"
                    End If
                Catch ex As Exception
                    S(iROW, Istage) = "N/A"
                End Try
                ' slope stability for each stage 

                Try
                    iROW = iROW + 1
                    ' Row 27 takes FSrot of the stage's SLPcrit when slope stability was
                    ' calculated, and "N/C" otherwise. An exception, for example from a SLPcrit
                    ' that is Nothing, also gives "N/C".
                    If DS.Stages(Istage).SlopeStabIsCalculated Then
                        S(iROW, Istage) = Math.Round(DS.Stages(Istage).SLPcrit.FSrot, 3)
                    Else
                        S(iROW, Istage) = "N/C"
                    End If
                Catch ex As Exception
                    S(iROW, Istage) = "N/C"
                End Try

            Else
                ' The loop uses the array's own row bound, so rows 1 to 27 all become "Not
                ' analyzed" while row 0 keeps the stage name written above.
                For i = 1 To S.GetUpperBound(0)
                    S(i, Istage) = "Not analyzed"
                Next
            End If

        Next

    End Sub

End Module
