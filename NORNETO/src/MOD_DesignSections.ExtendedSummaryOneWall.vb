' Builds a text table of per-stage design results for one wall of a design section, with one
' column per construction stage and 28 fixed rows, so that each row index always means the same
' quantity. Each stage column starts with its name and a status, then holds wall displacement,
' settlement, moments, shears, utilisation checks, service stresses, support forces and checks,
' and several factors of safety. iW picks wall 0 (MyWall(0) and Stages) or wall 1 (MyWall(1) and
' StagesR, which most rows read only when UseRightWall is set). Most rows start from a sentinel,
' fold candidates in with Math.Max or Math.Min, and write "N/A" if the sentinel survives. Option
' Strict Off lets Double results be stored straight into the String cells.
Option Strict Off
Option Explicit On
Partial Module MOD_DesignSections
    ''' <summary>
    ''' Replaces S with a 28 x (stage count) array; rows 0 to 27 are filled for every stage, and i
    ''' walks the row index, so every branch must advance i by the same number of rows.
    ''' OptionIncludeWallElementsB also runs MOD_WallElements.WallElement_ReturnCriticalValues for
    ''' each result row.
    ''' </summary>
    Public Sub CreateSummaryTableAllDesignSectionsExtendedViewOneDS(ByRef DS As DesignSection, ByRef S(,) As String, ByRef OptionIncludeWallElementsB As Boolean, ByRef iW As Integer)
        Dim ST, iST, jj, dj, c, a, ej As Integer
        Dim CE As Double
        Dim cHold, hj As String
        Dim i As Integer
        Dim b As Double
        Dim NeedToAddWater, TakeIntoAccount As Boolean
        Dim MmaxSTD, TminSTD, TmaxSTD, u, CEST, P, FSconv, FSbasal, FSheave, VmaxSTD, VminSTD, StressCheck, StressCheckV As Double
        Dim f, FIminSI As Double
        Dim hi As Double
        Dim g As Double
        Dim v As Double
        Dim w As Double
        Dim Zcut As Double

        ' ST is the last stage index, so a section with 4 stages gives columns 0 to 3.
        ST = DS.Stages.GetUpperBound(0)

        ' ReDim without Preserve throws away whatever the caller passed in S; rows 0 to 27 match
        ' the last row written below (slope stability at i = 27).
        ReDim S(27, ST)

        For iST = 0 To ST
            S(0, iST) = DS.Stages(iST).Name
            ' An uncalculated section skips all result rows; the Else branch at the end marks rows
            ' 1 to 27 "Not analyzed".
            If DS.IsCalculated Then
                ' Reset per stage so a moment or shear from the previous stage cannot carry into
                ' this column.
                MmaxSTD = 0
                TmaxSTD = 0
                i = 1
                ' If reading the stage flags throws, the exception is swallowed and row 1 is left
                ' unassigned for this stage.
                Try
                    hj = "N/A"
                    If DS.Stages(iST).IsCalculated Then
                        hj = "Calculated"
                    Else
                        hj = "Not converged"
                    End If
                    ' The spring setting of stage 0 decides for all stages, and it overrides the
                    ' plain convergence status with the spring convergence status.
                    If DS.Stages(0).UseSprings Then
                        If DS.Stages(iST).SpringIsCalculated Then
                            hj = "Calculated"
                        Else
                            hj = "Not converged"
                        End If
                    End If
                    S(i, iST) = hj
                Catch ex As Exception
                End Try

                ' An inactive wall gets "N/A" in rows 2 to 24. Rows 25 to 27 (hydraulic FS, water
                ' flow, slope stability) come after this If and are still filled.
                If Not DS.Stages(iST).WallIsActive Then
                    For i = 2 To 24
                        S(i, iST) = "N/A"
                    Next
                    ' Leaves i on the last wall row so the later i = i + 1 steps land on rows 25,
                    ' 26 and 27, the same as for an active wall.
                    i = 24
                Else

                    i = i + 1
                    u = 0
                    ' Keeps the signed value with the largest magnitude over all nodes. With dx of
                    ' 0.012 and -0.034, u becomes -0.034 and is rounded to -0.03.
                    For c = 0 To DS.MyWall(iW).dx.GetUpperBound(0)
                        If Math.Abs(DS.MyWall(iW).dx(c, iST)) > Math.Abs(u) Then u = DS.MyWall(iW).dx(c, iST)
                    Next
                    u = Math.Round(u, 2)
                    S(i, iST) = u

                    i = i + 1
                    hj = "N/A"
                    ' -1000 is a sentinel for no settlement result. After rounding it is still
                    ' exactly -1000, so the row shows "N/A" unless a settlement was computed and
                    ' folded in.
                    CEST = -1000 'm
                    If iW = 0 Then
                        If DS.Stages(iST).SETTL_Calc And DS.Stages(iST).SETTL_Calculated Then
                            CEST = Math.Max(CEST, DS.Stages(iST).SETTL_Max)
                        End If
                    End If
                    If iW = 1 Then
                        ' Wall 1 settlement is read from StagesR and only when the right wall is
                        ' in use; otherwise the sentinel remains.
                        If DS.UseRightWall Then If DS.StagesR(iST).SETTL_Calc And DS.StagesR(iST).SETTL_Calculated Then CEST = Math.Max(CEST, DS.StagesR(iST).SETTL_Max)
                    End If
                    CEST = Math.Round(CEST, 2)
                    If CEST <> -1000 Then hj = CEST
                    S(i, iST) = hj

                    i = i + 1
                    If iW = 0 Then
                        ' Takes the larger magnitude of the envelope maximum and minimum, then
                        ' divides by the wall's S. With MmaxST = 120, MminST = -180 and S = 1.5,
                        ' the result is 180 / 1.5 = 120.
                        MmaxSTD = Math.Max(Math.Abs(DS.MyWall(0).MmaxST(iST)), Math.Abs(DS.MyWall(0).MminST(iST))) / DS.MyWall(0).S 'kNm/m
                        f = 0
                        If OptionIncludeWallElementsB Then
                            ' Code 1 asks for moment values. The last argument is False here and
                            ' True in the next row, which works with the moment not divided by S.
                            ' The returned f is folded in by absolute value.
                            Call MOD_WallElements.WallElement_ReturnCriticalValues(f, MmaxSTD, 1, iST, DS.WallElements, 0, False, True, False, False, False) 'Option to include both moments and shears
                            MmaxSTD = Math.Max(MmaxSTD, Math.Abs(f))
                        End If
                    End If
                    If iW = 1 Then
                        If DS.UseRightWall Then
                            ' For wall 1 the divided envelope value is combined with whatever
                            ' MmaxSTD already holds, using Math.Max.
                            f = Math.Max(Math.Abs(DS.MyWall(1).MmaxST(iST)), Math.Abs(DS.MyWall(1).MminST(iST))) / DS.MyWall(1).S 'kNm/m
                            MmaxSTD = Math.Max(MmaxSTD, f)
                            If OptionIncludeWallElementsB Then
                                Call MOD_WallElements.WallElement_ReturnCriticalValues(f, MmaxSTD, 1, iST, DS.WallElements, 1, False, True, False, False, False) 'Option to include both moments and shears
                                MmaxSTD = Math.Max(MmaxSTD, Math.Abs(f))
                            End If
                        End If
                    End If
                    MmaxSTD = Math.Round(MmaxSTD, 2)
                    S(i, iST) = MmaxSTD

                    i = i + 1
                    If iW = 0 Then
                        ' Same envelope as the previous row but not divided by S, so this row
                        ' holds the wall's total moment rather than the per-metre figure.
                        MmaxSTD = Math.Max(Math.Abs(DS.MyWall(0).MmaxST(iST)), Math.Abs(DS.MyWall(0).MminST(iST)))
                        f = 0
                        If OptionIncludeWallElementsB Then
                            Call MOD_WallElements.WallElement_ReturnCriticalValues(f, MmaxSTD, 1, iST, DS.WallElements, 0, False, True, False, False, True) 'Option to include both moments and shears
                            MmaxSTD = Math.Max(MmaxSTD, Math.Abs(f))
                        End If
                    End If
                    If iW = 1 Then
                        If DS.UseRightWall Then
                            f = Math.Max(Math.Abs(DS.MyWall(1).MmaxST(iST)), Math.Abs(DS.MyWall(1).MminST(iST)))
                            MmaxSTD = Math.Max(MmaxSTD, f)
                            If OptionIncludeWallElementsB Then
                                Call MOD_WallElements.WallElement_ReturnCriticalValues(f, MmaxSTD, 1, iST, DS.WallElements, 1, False, True, False, False, True) 'Option to include both moments and shears
                                MmaxSTD = Math.Max(MmaxSTD, Math.Abs(f))
                            End If
                        End If
                    End If
                    MmaxSTD = Math.Round(MmaxSTD, 2)
                    S(i, iST) = MmaxSTD
                    i = i + 1
                    f = 0
                    If iW = 0 Then
                        ' Shear rows mirror the two moment rows: code 2 in place of 1, VmaxST and
                        ' VminST in place of MmaxST and MminST, first divided by S, then
                        ' undivided.
                        TmaxSTD = Math.Max(Math.Abs(DS.MyWall(0).VmaxST(iST)), Math.Abs(DS.MyWall(0).VminST(iST))) / DS.MyWall(0).S 'kN/m
                        If OptionIncludeWallElementsB Then
                            Call MOD_WallElements.WallElement_ReturnCriticalValues(f, TmaxSTD, 2, iST, DS.WallElements, 0, False, True, False, False, False) 'Option to include both moments and shears
                            TmaxSTD = Math.Max(TmaxSTD, Math.Abs(f))
                        End If
                    End If
                    If iW = 1 Then
                        If DS.UseRightWall Then
                            f = Math.Max(Math.Abs(DS.MyWall(1).VmaxST(iST)), Math.Abs(DS.MyWall(1).VminST(iST))) / DS.MyWall(1).S 'kN/m
                            TmaxSTD = Math.Max(TmaxSTD, f)
                            If OptionIncludeWallElementsB Then
                                Call MOD_WallElements.WallElement_ReturnCriticalValues(f, TmaxSTD, 2, iST, DS.WallElements, 1, False, True, False, False, False) 'Option to include both moments and shears
                                TmaxSTD = Math.Max(TmaxSTD, Math.Abs(f))
                            End If
                        End If
                    End If
                    TmaxSTD = Math.Round(TmaxSTD, 2)
                    S(i, iST) = TmaxSTD
                    i = i + 1
                    f = 0
                    If iW = 0 Then
                        ' Undivided shear; f was reset just above, so a skipped element call
                        ' leaves it at zero.
                        TmaxSTD = Math.Max(Math.Abs(DS.MyWall(0).VmaxST(iST)), Math.Abs(DS.MyWall(0).VminST(iST)))
                        If OptionIncludeWallElementsB Then
                            Call MOD_WallElements.WallElement_ReturnCriticalValues(f, TmaxSTD, 2, iST, DS.WallElements, 0, False, True, False, False, True) 'Option to include both moments and shears
                            TmaxSTD = Math.Max(TmaxSTD, Math.Abs(f))
                        End If
                    End If
                    If iW = 1 Then
                        If DS.UseRightWall Then
                            f = Math.Max(Math.Abs(DS.MyWall(1).VmaxST(iST)), Math.Abs(DS.MyWall(1).VminST(iST)))
                            TmaxSTD = Math.Max(TmaxSTD, f)
                            If OptionIncludeWallElementsB Then
                                Call MOD_WallElements.WallElement_ReturnCriticalValues(f, TmaxSTD, 2, iST, DS.WallElements, 1, False, True, False, False, True) 'Option to include both moments and shears
                                TmaxSTD = Math.Max(TmaxSTD, Math.Abs(f))
                            End If
                        End If
                    End If

                    TmaxSTD = Math.Round(TmaxSTD, 2)
                    S(i, iST) = TmaxSTD
                    i = i + 1
                    ' Starts at 0, so only positive node values can raise the row, and a wall
                    ' whose every entry is zero or negative shows 0.
                    StressCheck = 0
                    If iW = 0 Then
                        For c = 0 To DS.MyWall(0).StressCheck.GetUpperBound(0)
                            If DS.MyWall(0).StressCheck(c, iST) > StressCheck Then StressCheck = DS.MyWall(0).StressCheck(c, iST)
                        Next

                        If OptionIncludeWallElementsB Then
                            ' Code 30 is passed with StressCheck itself. Unlike the moment and
                            ' shear rows, f is not folded in afterwards; the row shows StressCheck
                            ' as it stands after the call.
                            Call MOD_WallElements.WallElement_ReturnCriticalValues(f, StressCheck, 30, iST, DS.WallElements, 0, False, True, False, False, True)
                        End If
                    End If
                    If iW = 1 Then
                        If DS.UseRightWall Then
                            For c = 0 To DS.MyWall(1).StressCheck.GetUpperBound(0)
                                If DS.MyWall(1).StressCheck(c, iST) > StressCheck Then StressCheck = DS.MyWall(1).StressCheck(c, iST)
                            Next

                            If OptionIncludeWallElementsB Then
                                Call MOD_WallElements.WallElement_ReturnCriticalValues(f, StressCheck, 30, iST, DS.WallElements, 1, False, True, False, False, True)
                            End If
                        End If
                    End If


                    StressCheck = Math.Round(StressCheck, 3)
                    S(i, iST) = StressCheck
                    i = i + 1

                    StressCheck = 0
                    ' g is the toe elevation (top minus length) of wall 0. Only nodes with
                    ' elevation in the range (g, Top] are checked, so a node exactly at the toe is
                    ' excluded.
                    g = DS.MyWall(0).Top - DS.MyWall(0).L
                    If iW = 0 Then
                        For c = 0 To DS.MyWall(0).M.GetUpperBound(0)
                            If DS.MyWall(0).EL(c) <= DS.MyWall(0).Top And DS.MyWall(0).EL(c) > g Then
                                Try 'Calc ultimate moment
                                    ' Zero or negative moments are divided by MultR and positive
                                    ' ones by MultL. For example, M = -150 with MultR = 300 gives
                                    ' a ratio of 0.5.
                                    If DS.MyWall(0).M(c, iST) <= 0 Then
                                        f = Math.Abs(DS.MyWall(0).M(c, iST) / DS.MyWall(0).MultR(c, iST))
                                    Else
                                        f = Math.Abs(DS.MyWall(0).M(c, iST) / DS.MyWall(0).MultL(c, iST))
                                    End If
                                    ' A zero or missing capacity gives NaN or infinity. It is
                                    ' replaced by 100, like any exception below, so such a node
                                    ' dominates the maximum instead of disappearing.
                                    If Double.IsNaN(f) OrElse Double.IsInfinity(f) Then f = 100
                                Catch ex As Exception
                                    f = 100
                                End Try
                                StressCheck = Math.Max(StressCheck, f)
                            End If
                        Next
                        If OptionIncludeWallElementsB Then
                            ' Code 31 passes the accumulated ratio. As with code 30, f is not
                            ' combined here afterwards.
                            Call MOD_WallElements.WallElement_ReturnCriticalValues(f, StressCheck, 31, iST, DS.WallElements, 0, False, True, False, False, True)
                        End If
                    End If
                    If iW = 1 Then
                        If DS.UseRightWall Then
                            ' Wall 1 recomputes the toe elevation from its own Top and L before
                            ' filtering its nodes.
                            g = DS.MyWall(1).Top - DS.MyWall(1).L
                            For c = 0 To DS.MyWall(1).M.GetUpperBound(0)
                                If DS.MyWall(1).EL(c) <= DS.MyWall(1).Top And DS.MyWall(1).EL(c) > g Then
                                    Try 'Calc ultimate moment
                                        If DS.MyWall(1).M(c, iST) <= 0 Then
                                            f = Math.Abs(DS.MyWall(1).M(c, iST) / DS.MyWall(1).MultR(c, iST))
                                        Else
                                            f = Math.Abs(DS.MyWall(1).M(c, iST) / DS.MyWall(1).MultL(c, iST))
                                        End If
                                        If Double.IsNaN(f) OrElse Double.IsInfinity(f) Then f = 100
                                    Catch ex As Exception
                                        f = 100
                                    End Try
                                    StressCheck = Math.Max(StressCheck, f)
                                End If
                            Next
                            If OptionIncludeWallElementsB Then
                                Call MOD_WallElements.WallElement_ReturnCriticalValues(f, StressCheck, 31, iST, DS.WallElements, 1, False, True, False, False, True)
                            End If
                        End If
                    End If
                    StressCheck = Math.Round(StressCheck, 3)
                    S(i, iST) = StressCheck
                    StressCheck = 0
                    i = i + 1

                    ' StressCheckV works like the first stress-check row: the node maximum starts
                    ' at 0, element code is 32, and it is rounded to three decimals.
                    StressCheckV = 0
                    If iW = 0 Then
                        For c = 0 To DS.MyWall(0).StressCheckV.GetUpperBound(0)
                            If DS.MyWall(0).StressCheckV(c, iST) > StressCheckV Then StressCheckV = DS.MyWall(0).StressCheckV(c, iST)
                        Next
                        If OptionIncludeWallElementsB Then
                            Call MOD_WallElements.WallElement_ReturnCriticalValues(f, StressCheckV, 32, iST, DS.WallElements, 0, False, True, False, False, True)
                        End If
                    End If
                    If iW = 1 Then
                        If DS.UseRightWall Then
                            For c = 0 To DS.MyWall(1).StressCheckV.GetUpperBound(0)
                                If DS.MyWall(1).StressCheckV(c, iST) > StressCheckV Then StressCheckV = DS.MyWall(1).StressCheckV(c, iST)
                            Next
                            If OptionIncludeWallElementsB Then
                                Call MOD_WallElements.WallElement_ReturnCriticalValues(f, StressCheckV, 32, iST, DS.WallElements, 1, False, True, False, False, True)
                            End If
                        End If
                    End If
                    StressCheckV = Math.Round(StressCheckV, 3)
                    S(i, iST) = StressCheckV
                    i = i + 1

                    ' -1 marks "no service stress". It is replaced only when ServiceStressesExistB
                    ' holds, and any value still below 0 after the element call prints as "N/A".
                    FIminSI = -1
                    If iW = 0 Then
                        If DS.MyWall(0).ServiceStressesExistB Then FIminSI = DS.MyWall(0).FICmaxST(iST)
                        If OptionIncludeWallElementsB Then
                            Call MOD_WallElements.WallElement_ReturnCriticalValues(f, FIminSI, 50, iST, DS.WallElements, 0, False, True, False, False, True)
                        End If
                    End If
                    If iW = 1 Then
                        If DS.UseRightWall Then

                            ' Math.Max against the -1 sentinel means any non-negative wall-1
                            ' service value wins.
                            If DS.MyWall(1).ServiceStressesExistB Then FIminSI = Math.Max(FIminSI, DS.MyWall(1).FICmaxST(iST))

                            If OptionIncludeWallElementsB Then
                                Call MOD_WallElements.WallElement_ReturnCriticalValues(f, FIminSI, 50, iST, DS.WallElements, 1, False, True, False, False, True)
                            End If
                        End If
                    End If

                    FIminSI = Math.Round(FIminSI, 3)
                    hj = "N/A"
                    ' A genuine value of 0 still prints, because the test is >= 0 rather than > 0.
                    If FIminSI >= 0 Then hj = FIminSI
                    S(i, iST) = hj
                    i = i + 1

                    FIminSI = -1
                    If iW = 0 Then
                        ' Second service-stress row, built the same way from FISmaxST with element
                        ' code 51.
                        If DS.MyWall(0).ServiceStressesExistB Then FIminSI = DS.MyWall(0).FISmaxST(iST)
                        If OptionIncludeWallElementsB Then
                            Call MOD_WallElements.WallElement_ReturnCriticalValues(f, FIminSI, 51, iST, DS.WallElements, 0, False, True, False, False, True)
                        End If
                    End If
                    If iW = 1 Then
                        If DS.UseRightWall Then
                            If DS.MyWall(1).ServiceStressesExistB Then FIminSI = Math.Max(FIminSI, DS.MyWall(1).FISmaxST(iST))
                            If OptionIncludeWallElementsB Then
                                Call MOD_WallElements.WallElement_ReturnCriticalValues(f, FIminSI, 51, iST, DS.WallElements, 1, False, True, False, False, True)
                            End If
                        End If
                    End If
                    FIminSI = Math.Round(FIminSI, 3)
                    hj = "N/A"
                    If FIminSI >= 0 Then hj = FIminSI
                    S(i, iST) = hj

                    hi = 0
                    i = i + 1
                    ' dj counts the supports attached to this wall, starting from -1. If it is
                    ' still -1 after the loop, the row names the wall instead of showing 0.
                    dj = -1
                    Try
                        ej = DS.Supports.GetUpperBound(0)
                        For c = 0 To ej
                            ' A support counts for this wall if either its start index or its end
                            ' index matches iW.
                            If DS.Supports(c).WallIndex = iW Or DS.Supports(c).WallIndexEnd = iW Then
                                dj = dj + 1
                                ' With Fx = -240 and S = 2, this support contributes 120.
                                hi = Math.Max(hi, Math.Abs(DS.Supports(c).Fx(iST) / DS.Supports(c).S)) 'Force per m horz.
                            End If
                        Next
                        If dj >= 0 Then
                            S(i, iST) = Math.Round(hi, 2)
                        Else : S(i, iST) = "No supports on wall " & iW
                        End If
                    Catch ex As Exception
                        ' Reached when Supports cannot be read at all, for example when the array
                        ' is Nothing and GetUpperBound throws.
                        S(i, iST) = "No supports"
                    End Try

                    hi = 0
                    dj = -1
                    i = i + 1
                    Try
                        ej = DS.Supports.GetUpperBound(0)
                        For c = 0 To ej
                            If DS.Supports(c).WallIndex = iW Or DS.Supports(c).WallIndexEnd = iW Then
                                dj = dj + 1
                                ' Same filter as the previous row but the force is not divided by
                                ' S, giving the largest absolute horizontal force of any matching
                                ' support.
                                hi = Math.Max(hi, Math.Abs(DS.Supports(c).Fx(iST))) 'Force horz.
                            End If
                        Next
                        If dj >= 0 Then
                            S(i, iST) = Math.Round(hi, 2)
                        Else : S(i, iST) = "No supports on wall " & iW
                        End If
                    Catch ex As Exception
                        S(i, iST) = "No supports"
                    End Try

                    ' Starts at -1 so a 0 utilisation still prints. Only supports with Type 0 to 3
                    ' count here, and a wall with none of those shows "N/A" rather than the "No
                    ' supports on wall" text.
                    StressCheck = -1
                    i = i + 1
                    dj = -1
                    Try
                        ej = DS.Supports.GetUpperBound(0)
                        For c = 0 To ej
                            If DS.Supports(c).WallIndex = iW Or DS.Supports(c).WallIndexEnd = iW Then
                                If DS.Supports(c).Type <= 3 Then
                                    StressCheck = Math.Max(StressCheck, DS.Supports(c).StressCheck(iST))
                                End If
                            End If
                        Next
                        If StressCheck >= 0 Then
                            S(i, iST) = Math.Round(StressCheck, 3)
                        Else : S(i, iST) = "N/A"
                        End If
                    Catch ex As Exception
                        S(i, iST) = "No supports"
                    End Try

                    StressCheck = -1
                    i = i + 1
                    Try
                        ej = DS.Supports.GetUpperBound(0)
                        For c = 0 To ej
                            If DS.Supports(c).WallIndex = iW Or DS.Supports(c).WallIndexEnd = iW Then
                                If DS.Supports(c).Type <= 3 Then
                                    ' Same filter and sentinel as the previous row, reading
                                    ' StressCheckSTR.
                                    StressCheck = Math.Max(StressCheck, DS.Supports(c).StressCheckSTR(iST))
                                End If
                            End If
                        Next
                        If StressCheck >= 0 Then
                            S(i, iST) = Math.Round(StressCheck, 3)
                        Else : S(i, iST) = "N/A"
                        End If
                    Catch ex As Exception
                        S(i, iST) = "No supports"
                    End Try

                    StressCheck = -1
                    i = i + 1
                    Try
                        ej = DS.Supports.GetUpperBound(0)
                        For c = 0 To ej
                            If DS.Supports(c).WallIndex = iW Or DS.Supports(c).WallIndexEnd = iW Then
                                ' This row is narrower: only Type 0 supports contribute their
                                ' StressCheckGEO.
                                If DS.Supports(c).Type = 0 Then
                                    StressCheck = Math.Max(StressCheck, DS.Supports(c).StressCheckGEO(iST))
                                End If
                            End If
                        Next
                        If StressCheck >= 0 Then
                            S(i, iST) = Math.Round(StressCheck, 3)
                        Else : S(i, iST) = "N/A"
                        End If
                    Catch ex As Exception
                        S(i, iST) = "No supports"
                    End Try

                    'Row : Basal stability
                    Try
                        ' 1001.101 is a "nothing found" sentinel for Math.Min. If no factor of
                        ' safety is folded in, it stays unchanged and the row keeps its "N/A". A
                        ' computed 1.4567 would show as 1.457.
                        FSconv = 1001.101
                        i = i + 1
                        S(i, iST) = "N/A"
                        If iW = 0 Then
                            If DS.Stages(iST).Calculate_BasalFS And DS.Stages(iST).FS_BasalIsCalculated Then
                                ' NaN factors are skipped, because Math.Min would otherwise carry
                                ' NaN through to the row.
                                If Not Double.IsNaN(DS.Stages(iST).FS_BasalStability) Then FSconv = Math.Min(FSconv, DS.Stages(iST).FS_BasalStability)
                            End If
                        End If
                        If iW = 1 Then
                            If DS.UseRightWall Then
                                If DS.StagesR(iST).Calculate_BasalFS And DS.StagesR(iST).FS_BasalIsCalculated Then
                                    If Not Double.IsNaN(DS.StagesR(iST).FS_BasalStability) Then FSconv = Math.Min(FSconv, DS.StagesR(iST).FS_BasalStability)
                                End If
                            End If
                        End If

                        If FSconv <> 1001.101 Then S(i, iST) = Math.Round(FSconv, 3)
                    Catch ex As Exception
                        S(i, iST) = "N/A"
                    End Try
                    'Row: base passive pressure
                    If DS.Stages(0).UseConventional Then

                        'Sliding
                        Try
                            ' The three toe rows (sliding, rotation, embedment) use the same
                            ' min-with-sentinel pattern and are filled only when stage 0 has
                            ' UseConventional set.
                            FSconv = 1001.101
                            i = i + 1
                            S(i, iST) = "N/A"
                            If iW = 0 Then
                                If DS.Stages(iST).Use_FS_PAS Then
                                    If Not Double.IsNaN(DS.Stages(iST).ToeFSpas()) Then FSconv = Math.Min(FSconv, DS.Stages(iST).ToeFSpas)
                                End If
                            End If
                            If iW = 1 Then
                                If DS.UseRightWall Then
                                    If DS.StagesR(iST).Use_FS_PAS Then
                                        If Not Double.IsNaN(DS.StagesR(iST).ToeFSpas()) Then FSconv = Math.Min(FSconv, DS.StagesR(iST).ToeFSpas)
                                    End If
                                End If
                            End If

                            If FSconv <> 1001.101 Then S(i, iST) = Math.Round(FSconv, 3)
                        Catch ex As Exception
                            S(i, iST) = "N/A"
                        End Try

                        'Rotation
                        Try
                            FSconv = 1001.101
                            i = i + 1
                            S(i, iST) = "N/A"
                            If iW = 0 Then
                                If DS.Stages(iST).Use_FS_ROT Then
                                    ' ToeFSrot() is called twice, once for the NaN test and once
                                    ' for the value.
                                    If Not Double.IsNaN(DS.Stages(iST).ToeFSrot()) Then  'Var might still diverge
                                        FSconv = Math.Min(FSconv, DS.Stages(iST).ToeFSrot())
                                    End If
                                End If
                            End If
                            If iW = 1 Then
                                If DS.UseRightWall Then
                                    If DS.StagesR(iST).Use_FS_ROT Then
                                        If Not Double.IsNaN(DS.StagesR(iST).ToeFSrot()) Then FSconv = Math.Min(FSconv, DS.StagesR(iST).ToeFSrot())
                                    End If
                                End If
                            End If
                            If FSconv <> 1001.101 Then S(i, iST) = Math.Round(FSconv, 3)
                        Catch ex As Exception
                            S(i, iST) = "N/A"
                        End Try

                        'Embedment
                        Try
                            FSconv = 1001.101
                            i = i + 1
                            S(i, iST) = "N/A"
                            If iW = 0 Then
                                If DS.Stages(iST).Use_FS_Embed Then
                                    If Not Double.IsNaN(DS.Stages(iST).ToeFSembed()) Then FSconv = Math.Min(FSconv, DS.Stages(iST).ToeFSembed)
                                End If
                            End If
                            If iW = 1 Then
                                If DS.UseRightWall Then
                                    If DS.StagesR(iST).Use_FS_Embed Then
                                        If Not Double.IsNaN(DS.StagesR(iST).ToeFSembed()) Then FSconv = Math.Min(FSconv, DS.StagesR(iST).ToeFSembed)
                                    End If
                                End If
                            End If
                            If FSconv <> 1001.101 Then S(i, iST) = Math.Round(FSconv, 3)
                        Catch ex As Exception
                            S(i, iST) = "N/A"
                        End Try

                    Else
                        'Conventional stability analysis not performed
                        i = i + 1
                        ' The Else branch still advances i three times so the spring rows keep
                        ' rows 22 to 24.
                        S(i, iST) = "N/A" 'Sliding
                        i = i + 1
                        S(i, iST) = "N/A" 'Rot.
                        i = i + 1
                        S(i, iST) = "N/A" 'Embed
                    End If


                    ' Spring rows are governed by stage 0's UseSprings, like the status row.
                    If DS.Stages(0).UseSprings Then
                        'Row : Zcut
                        i = i + 1
                        S(i, iST) = "N/A"

                        If iW = 0 Then
                            ' Zcut starts at the toe elevation and is raised to the stage's Zcut
                            ' only if that is higher. The row is written only when Use_Zcut is
                            ' set, otherwise it stays "N/A".
                            Zcut = DS.MyWall(0).Top - DS.MyWall(0).L
                            TakeIntoAccount = False
                            If DS.Stages(iST).SpringIsCalculated Then
                                If DS.Stages(iST).Use_Zcut Then
                                    Zcut = Math.Max(Zcut, DS.Stages(iST).Zcut)
                                    TakeIntoAccount = True
                                End If
                            End If
                        End If
                        If iW = 1 Then
                            Zcut = DS.MyWall(1).Top - DS.MyWall(1).L
                            TakeIntoAccount = False
                            ' For wall 1 the Zcut value and flag come from StagesR, while the
                            ' convergence test reads Stages.
                            If DS.Stages(iST).SpringIsCalculated Then
                                If DS.StagesR(iST).Use_Zcut Then
                                    Zcut = Math.Max(Zcut, DS.StagesR(iST).Zcut)
                                    TakeIntoAccount = True
                                End If
                            End If
                        End If

                        If TakeIntoAccount Then
                            S(i, iST) = Math.Round(Zcut, 3) 'BUG 306
                        End If

                        'Row : MOB F.S.
                        Try
                            ' Mobilisation FS is read only for stages whose spring analysis
                            ' converged.
                            FSconv = 1001.101 'So far default abort parameter
                            i = i + 1
                            S(i, iST) = "N/A"
                            If DS.Stages(iST).SpringIsCalculated Then
                                If iW = 0 Then
                                    If Not Double.IsNaN(DS.Stages(iST).ToeFS_Mob) Then FSconv = Math.Min(FSconv, DS.Stages(iST).ToeFS_Mob())
                                End If
                                If iW = 1 Then
                                    If DS.UseRightWall Then
                                        If Not Double.IsNaN(DS.StagesR(iST).ToeFS_Mob) Then FSconv = Math.Min(FSconv, DS.StagesR(iST).ToeFS_Mob())
                                    End If
                                End If
                            End If
                            If FSconv <> 1001.101 Then S(i, iST) = Math.Round(FSconv, 3)
                        Catch ex As Exception
                            S(i, iST) = "N/A"
                        End Try

                        'Row: FS active
                        Try
                            FSconv = 1001.101 'So far no problems default 
                            i = i + 1
                            S(i, iST) = "N/A"
                            If DS.Stages(iST).SpringIsCalculated Then
                                If iW = 0 Then
                                    If Not Double.IsNaN(DS.Stages(iST).FS_Active()) Then FSconv = Math.Min(FSconv, DS.Stages(iST).FS_Active())
                                End If
                                If iW = 1 Then
                                    If DS.UseRightWall Then
                                        If Not Double.IsNaN(DS.StagesR(iST).FS_Active()) Then FSconv = Math.Min(FSconv, DS.StagesR(iST).FS_Active())
                                    End If
                                End If
                            End If
                            If FSconv <> 1001.101 Then S(i, iST) = Math.Round(FSconv, 3)
                            ' A factor of exactly -1 replaces the number with a failure message.
                            ' The value is still below the sentinel, so the rounded -1 is written
                            ' first and then overwritten.
                            If FSconv = -1 Then S(i, iST) = "Calc. failed at one stage"
                        Catch ex As Exception
                            S(i, iST) = "N/A"
                        End Try
                    Else
                        'Springs not modeled
                        i = i + 1
                        ' Keeps i in step so that FSHYD lands on row 25.
                        S(i, iST) = "N/A" 'Zcut
                        i = i + 1
                        S(i, iST) = "N/A" 'MOB FS
                        i = i + 1
                        S(i, iST) = "N/A" 'FS-act
                    End If
                End If

                'Row: FSHYD
                Try
                    ' Hydraulic FS, water flow and slope rows are written for every calculated
                    ' stage, including those whose wall is inactive.
                    FSconv = 1001.101
                    i = i + 1
                    S(i, iST) = "N/A"
                    If iW = 0 Then
                        If DS.Stages(iST).FShydIsCalculated Then
                            If Not Double.IsNaN(DS.Stages(iST).FShyd) Then FSconv = Math.Min(FSconv, DS.Stages(iST).FShyd)
                        End If
                    End If
                    If iW = 1 Then
                        ' For wall 1 this reads StagesR without checking UseRightWall. A missing
                        ' StagesR throws and lands in the Catch as "N/A".
                        If DS.StagesR(iST).FShydIsCalculated Then
                            If Not Double.IsNaN(DS.StagesR(iST).FShyd) Then FSconv = Math.Min(FSconv, DS.StagesR(iST).FShyd)
                        End If
                    End If

                    If FSconv <> 1001.101 Then S(i, iST) = Math.Round(FSconv, 3)
                Catch ex As Exception
                    S(i, iST) = "N/A"
                End Try

                'Row: Qwaterflow
                Try
                    i = i + 1
                    ' Flow is always read from Stages whatever iW is, and zero or negative flow
                    ' shows as "N/A".
                    If DS.Stages(iST).QwaterFlow > 0 Then
                        S(i, iST) = Math.Round(DS.Stages(iST).QwaterFlow, 3)
                    Else
                        S(i, iST) = "N/A"
                    End If
                Catch ex As Exception
                    S(i, iST) = "N/A"
                End Try

                'Row: Slope stability
                Try
                    i = i + 1
                    ' SLPcrit.FSrot is shown only when slope stability was calculated. Otherwise,
                    ' or on any exception such as a missing SLPcrit, the cell reads "N/C".
                    If DS.Stages(iST).SlopeStabIsCalculated Then
                        S(i, iST) = Math.Round(DS.Stages(iST).SLPcrit.FSrot, 3)
                    Else
                        S(i, iST) = "N/C"
                    End If
                Catch ex As Exception
                    S(i, iST) = "N/C"
                End Try

            Else
                ' Starts at row 1 so the stage name in row 0 is kept, and covers every remaining
                ' row up to 27.
                For c = 1 To S.GetUpperBound(0)
                    S(c, iST) = "Not analyzed"
                Next

            End If
        Next

    End Sub

End Module
