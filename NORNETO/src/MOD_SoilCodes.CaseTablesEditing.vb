' Builds two-dimensional string tables listing the partial safety factors of soil code cases, and
' copies or deletes entries in arrays of General_SoilCode. In every table the first index is the
' column and the second is the row: column 0 holds labels, and each later column holds the values
' of one case. The module-level LangNumber picks the label language, with 1 giving Italian and any
' other value giving English. EraseSoilCode shifts entries down through CopySoilCode before it
' shrinks the array. The copy, erase and counting steps swallow exceptions, so a failure leaves
' their targets partly updated and raises no error to the caller.
Partial Module MOD_SoilCodes
    ''' <summary>
    ''' Fills s with one label/value pair per row for a single case. The row count is computed first
    ''' and the array is sized to exactly that count, so each conditional row written below must
    ''' match an increment here.
    ''' </summary>
    Public Sub GenerateSoilCodeCaseTableVertical(ByRef s(,) As String, ByRef SC As SoilCodeCase, IncludeHeaderB As Boolean, CodeNameS As String, Optional ByRef IncludeNailsB As Boolean = False, Optional ByRef ShowNailSkinB As Boolean = False, Optional ByRef ShowNailSkinTestB As Boolean = False)

        ' s(0,)=PROPERTY NAME
        ' s(1,)=PROPERTY VALUE
        Dim icol As Integer = -1
        ' Sixteen factor rows (seismic through uplift favorable) plus the wall STR row give
        ' indices 0 to 16, so the upper bound starts at 16.
        Dim nrow As Integer = 16
        ' The anchor-skin row is written only when AllowFSgeoUSER is False, so that case needs one
        ' extra row.
        If SC.AllowFSgeoUSER Then Else nrow += 1
        ' The nail block always writes four rows (PL, friction, cohesion, Su); the skin and
        ' skin-test rows are each added only when their own flag is set.
        If IncludeNailsB Then
            nrow += 4
            If ShowNailSkinB Then
                nrow += 1
            End If
            If ShowNailSkinTestB Then
                nrow += 1
            End If
        End If
        ' ReDim makes the upper bound equal the last row index written; the header adds three
        ' rows. For example, with no header, AllowFSgeoUSER False and no nails, nrow is 17 and
        ' rows 0 to 17 are all filled.
        If IncludeHeaderB = False Then
            ReDim s(1, nrow)
        Else
            ReDim s(1, nrow + 3)
        End If
        ' The Italian and English branches write the same rows in the same order, so a row added
        ' to one branch must also be added to the other and to the count above.
        If LangNumber = 1 Then
            ' icol starts at -1, so it is pre-incremented before each write; the first row written
            ' gets index 0.
            If IncludeHeaderB Then
                icol += 1
                s(0, icol) = "Codice"
                s(1, icol) = CodeNameS
                icol += 1
                s(0, icol) = "Caso"
                s(1, icol) = SC.Name
                icol += 1
                s(0, icol) = "Parametro"
                s(1, icol) = "FS"
            End If
            icol += 1
            s(0, icol) = "Moltiplicatore sismico"
            s(1, icol) = CStr(SC.F_EQ)
            icol += 1
            s(0, icol) = "Carichi variabili"
            s(1, icol) = CStr(SC.F_LV)
            icol += 1
            s(0, icol) = "Carichi permanenti"
            s(1, icol) = CStr(SC.F_LP)
            icol += 1
            s(0, icol) = "Tiranti temporanei"
            s(1, icol) = CStr(SC.F_ANCH_T)
            icol += 1
            s(0, icol) = "Tiranti permanenti"
            s(1, icol) = CStr(SC.F_ANCH_P)
            icol += 1
            s(0, icol) = "tan(angolo d'attrito)"
            s(1, icol) = CStr(SC.F_Fr)
            icol += 1
            s(0, icol) = "Coesione c'"
            s(1, icol) = CStr(SC.F_C)
            icol += 1
            s(0, icol) = "Non drenata Su"
            s(1, icol) = CStr(SC.F_Su)
            icol += 1
            s(0, icol) = "Terreno sfavorevole"
            s(1, icol) = CStr(SC.F_DriveEarth)
            ' Extra drive factors are appended only when they differ from F_DriveEarth, so an
            ' equal value is not shown twice. For example, with a base of 1.3 and an active value
            ' of 1.0, the cell shows the base, then ", F_kA= " and the active value.
            If SC.UseCustomFS_DriveActive Then
                If SC.FS_DriveActive <> SC.F_DriveEarth Then
                    s(1, icol) += ", F_kA= " & CStr(SC.FS_DriveActive)
                End If
            End If
            ' The at-rest suffix is gated by the same UseCustomFS_DriveActive flag as the active
            ' one, and it is skipped when it equals F_DriveEarth.
            If SC.UseCustomFS_DriveActive Then
                If SC.FS_DriveAtRest <> SC.F_DriveEarth Then
                    s(1, icol) += ", F_Ko= " & CStr(SC.FS_DriveAtRest)
                End If
            End If
            ' The tag is appended after any F_kA/F_Ko suffixes, so it always ends the cell.
            If SC.UseGlobalMultiplierInParatie Then
                s(1, icol) += " (STR)"
            End If
            icol += 1
            s(0, icol) = "Terreno favorevole"
            s(1, icol) = CStr(SC.F_RES)
            ' The GEO tag needs both flags; And evaluates both operands, which is harmless here
            ' because both are plain Booleans.
            If SC.UseGlobalMultiplierInParatie And SC.DivideRatEnd Then
                s(1, icol) += " (GEO)"
            End If
            icol += 1
            s(0, icol) = "Acqua sfavorevole"
            s(1, icol) = CStr(SC.F_WaterDR)
            icol += 1
            s(0, icol) = "Acqua favorevole"
            s(1, icol) = CStr(SC.F_WaterRES)
            icol += 1
            s(0, icol) = "HYD sfavorevole"
            s(1, icol) = CStr(SC.F_HYDgDST)
            icol += 1
            s(0, icol) = "HYD favorevole"
            s(1, icol) = CStr(SC.F_HYDgSTAB)
            icol += 1
            s(0, icol) = "UPL sfavorevole"
            s(1, icol) = CStr(SC.F_gDSTAB)
            icol += 1
            s(0, icol) = "UPL favorevole"
            s(1, icol) = CStr(SC.F_gSTAB)
            icol += 1

            ' When UseWallFS is False, the cell holds a text marker instead of a number, so
            ' consumers cannot assume that this row parses as a value.
            s(0, icol) = "FS paratia STR"
            If SC.UseWallFS Then
                s(1, icol) = CStr(SC.F_Wall)
            Else
                s(1, icol) = "Servizio"
            End If

            ' This condition must match the increment at the top; otherwise the write would run
            ' past the array or leave a trailing row empty.
            If SC.AllowFSgeoUSER = False Then
                icol += 1
                s(0, icol) = "FS tiranti"
                s(1, icol) = CStr(SC.F_Qskin) & "x R_tirante"
            End If
            ' The optional skin rows come before the four fixed nail rows, so the positions of PL
            ' and the reinforced-soil factors shift by zero, one or two rows.
            If IncludeNailsB Then
                If ShowNailSkinB Then
                    icol += 1
                    s(0, icol) = "Nails qS"
                    s(1, icol) = CStr(SC.F_QskinNails)
                End If
                If ShowNailSkinTestB Then
                    icol += 1
                    s(0, icol) = "Nails qS(Tests)"
                    s(1, icol) = CStr(SC.F_QskinNailsTests)
                End If
                icol += 1
                s(0, icol) = "Pressiometro PL"
                s(1, icol) = CStr(SC.F_PL)
                icol += 1
                s(0, icol) = "tan(ang.attrito) ter. rinforzato"
                s(1, icol) = CStr(SC.F_FrNailM)
                icol += 1
                s(0, icol) = "Coesione c' (ter. rinforzato)"
                s(1, icol) = CStr(SC.F_CnailM)
                icol += 1
                s(0, icol) = "Non drenata Su (ter. rinforzato)"
                s(1, icol) = CStr(SC.F_SuNailM)
            End If

        Else
            ' The English header labels the second column as "Safety Factor", where the Italian
            ' branch uses "FS".
            If IncludeHeaderB Then
                icol += 1
                s(0, icol) = "Code"
                s(1, icol) = CodeNameS
                icol += 1
                s(0, icol) = "Case"
                s(1, icol) = SC.Name
                icol += 1
                s(0, icol) = "Parameter"
                s(1, icol) = "Safety Factor"
            End If
            icol += 1
            s(0, icol) = "Seismic multiplier"
            s(1, icol) = CStr(SC.F_EQ)
            icol += 1
            s(0, icol) = "Variable loads"
            s(1, icol) = CStr(SC.F_LV)
            icol += 1
            s(0, icol) = "Permanent loads"
            s(1, icol) = CStr(SC.F_LP)
            icol += 1
            s(0, icol) = "Temporary anchors"
            s(1, icol) = CStr(SC.F_ANCH_T)
            icol += 1
            s(0, icol) = "Permanent anchors"
            s(1, icol) = CStr(SC.F_ANCH_P)
            icol += 1
            s(0, icol) = "tan(friction angle)"
            s(1, icol) = CStr(SC.F_Fr)
            icol += 1
            s(0, icol) = "Eff. cohesion c'"
            s(1, icol) = CStr(SC.F_C)
            icol += 1
            s(0, icol) = "Shear strength Su"
            s(1, icol) = CStr(SC.F_Su)
            icol += 1
            s(0, icol) = "Earth unfavorable"
            s(1, icol) = CStr(SC.F_DriveEarth)
            If SC.UseCustomFS_DriveActive Then
                If SC.FS_DriveActive <> SC.F_DriveEarth Then
                    s(1, icol) += ", F_kA= " & CStr(SC.FS_DriveActive)
                End If
            End If
            If SC.UseCustomFS_DriveActive Then
                If SC.FS_DriveAtRest <> SC.F_DriveEarth Then
                    s(1, icol) += ", F_Ko= " & CStr(SC.FS_DriveAtRest)
                End If
            End If
            If SC.UseGlobalMultiplierInParatie Then
                s(1, icol) += " (STR)"
            End If
            icol += 1
            s(0, icol) = "Earth favorable"
            s(1, icol) = CStr(SC.F_RES)
            If SC.UseGlobalMultiplierInParatie And SC.DivideRatEnd Then
                s(1, icol) += " (GEO)"
            End If
            icol += 1
            s(0, icol) = "Water unfavorable"
            s(1, icol) = CStr(SC.F_WaterDR)
            icol += 1
            s(0, icol) = "Water favorable"
            s(1, icol) = CStr(SC.F_WaterRES)
            icol += 1
            s(0, icol) = "HYDraulic unfavorable"
            s(1, icol) = CStr(SC.F_HYDgDST)
            icol += 1
            s(0, icol) = "HYDraulic favorable"
            s(1, icol) = CStr(SC.F_HYDgSTAB)
            icol += 1
            s(0, icol) = "UPLift unfavorable"
            s(1, icol) = CStr(SC.F_gDSTAB)
            icol += 1
            s(0, icol) = "UPLift favorable"
            s(1, icol) = CStr(SC.F_gSTAB)
            icol += 1

            s(0, icol) = "Used FS wall STR"
            If SC.UseWallFS Then
                s(1, icol) = CStr(SC.F_Wall)
            Else
                s(1, icol) = "Service"
            End If

            If SC.AllowFSgeoUSER = False Then
                icol += 1
                s(0, icol) = "FS tiebacks"
                s(1, icol) = CStr(SC.F_Qskin) & "x R_anchor"
            End If
            If IncludeNailsB Then
                If ShowNailSkinB Then
                    icol += 1
                    s(0, icol) = "Nails qS"
                    s(1, icol) = CStr(SC.F_QskinNails)
                End If
                If ShowNailSkinTestB Then
                    icol += 1
                    s(0, icol) = "Nails qS(Tests)"
                    s(1, icol) = CStr(SC.F_QskinNailsTests)
                End If
                icol += 1
                s(0, icol) = "Pressuremeter PL"
                s(1, icol) = CStr(SC.F_PL)
                icol += 1
                s(0, icol) = "tan(friction angle) nail mass"
                s(1, icol) = CStr(SC.F_FrNailM)
                icol += 1
                s(0, icol) = "Cohesion c' (nail mass)"
                s(1, icol) = CStr(SC.F_CnailM)
                icol += 1
                s(0, icol) = "Undrained Su (nail mass)"
                s(1, icol) = CStr(SC.F_SuNailM)
            End If
        End If
    End Sub



    ''' <summary>
    ''' Copies the name, the case array S and each pile resistance entry from UC1 into UC2. UC2's
    ''' arrays are re-dimensioned to UC1's bounds, so any extra entries UC2 had are dropped.
    ''' </summary>
    Public Sub CopySoilCode(ByRef UC1 As General_SoilCode, ByRef UC2 As General_SoilCode)
        ' If UC1.S or UC1.PileR is Nothing, GetUpperBound throws, and the Catch below ends the
        ' copy silently. UC2 then keeps whatever was assigned before the failure.
        Try
            Dim nk, j As Integer
            nk = UC1.S.GetUpperBound(0)
            ReDim UC2.S(nk)
            UC2.Name = UC1.Name
            ReDim UC2.S(nk)
            ' Each case is copied by plain assignment, so whether UC2 shares case objects with UC1
            ' depends on how SoilCodeCase is declared.
            For j = 0 To nk
                UC2.S(j) = UC1.S(j)
            Next j
            ' Pile resistance entries are rebuilt as new PileResistanceFactors objects rather than
            ' assigned, so UC2 does not share them with UC1.
            Dim u As Integer = UC1.PileR.GetUpperBound(0)
            ReDim UC2.PileR(u)
            For i = 0 To u
                ' The constructor is given GammaB's upper bound. Array.CopyTo needs each
                ' destination array to be at least as long as its source, or it throws and ends
                ' the copy through the Catch.
                UC2.PileR(i) = New PileResistanceFactors(UC1.PileR(i).GammaB.GetUpperBound(0))
                UC2.PileR(i).Name = UC1.PileR(i).Name
                UC2.PileR(i).PileType = UC1.PileR(i).PileType
                ' CopyTo writes from index 0 of each destination array, filling the arrays created
                ' by the constructor.
                UC1.PileR(i).NameR.CopyTo(UC2.PileR(i).NameR, 0)
                UC1.PileR(i).GammaB.CopyTo(UC2.PileR(i).GammaB, 0)
                UC1.PileR(i).GammaS.CopyTo(UC2.PileR(i).GammaS, 0)
                UC1.PileR(i).GammaT.CopyTo(UC2.PileR(i).GammaT, 0)
                UC1.PileR(i).GammaST.CopyTo(UC2.PileR(i).GammaST, 0)
            Next

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Resizes UC2 to UC1's bounds and copies each element in index order through CopySoilCode. A
    ''' failure inside one element is caught there, and the loop still goes on to the next element.
    ''' </summary>
    Public Sub CopySoilCodes(ByRef UC1() As General_SoilCode, ByRef UC2() As General_SoilCode)
        Try
            Dim i, nk, ua As Integer
            nk = UC1.GetUpperBound(0)
            ' ReDim without Preserve discards UC2's previous contents before the copy; if UC1 is
            ' Nothing, the exception is caught before this line and UC2 is left unchanged.
            ReDim UC2(nk)
            For i = 0 To nk
                CopySoilCode(UC1(i), UC2(i))
            Next i

        Catch ex As Exception
        End Try

    End Sub
    ''' <summary>
    ''' Removes the entry at index nDEL, which is expected to lie between 0 and UC's upper bound,
    ''' and shortens the array by one.
    ''' </summary>
    Public Sub EraseSoilCode(ByRef UC() As General_SoilCode, ByRef nDEL As Integer)

        Try
            Dim z, nk As Integer
            ' If UC is Nothing, this throws, and the Catch leaves the call with no effect.
            nk = UC.GetUpperBound(0)
            ' The last entry can be dropped by shrinking alone. The nk > 0 test sends a
            ' one-element array to the next branch, which clears it for any nDEL.
            If nDEL = nk And nk > 0 Then
                ReDim Preserve UC(nk - 1)
            ElseIf nk = 0 Then
                ' A single-entry array becomes Nothing rather than an empty array, so callers must
                ' test for Nothing before reading its bounds.
                UC = Nothing
            Else
                ' Each later entry is copied one slot down through CopySoilCode before the shrink.
                ' For example, with nk = 3 and nDEL = 1, entries 2 and 3 move to 1 and 2, and
                ' entry 3 is then cut off.
                For z = nDEL To nk - 1
                    CopySoilCode(UC(z + 1), UC(z))
                Next z
                ' Preserve keeps entries 0 to nk-1; the stale copy left in the last slot is
                ' removed here.
                ReDim Preserve UC(nk - 1)
            End If

        Catch ex As Exception
        End Try
    End Sub
    ''' <summary>
    ''' Builds a table with one value column per included user code, taken from that code's first
    ''' case S(0). IncludeB(i) selects SCODE(i), so the two arrays must be aligned by index.
    ''' </summary>
    Public Sub GenerateUserSoilCodeCaseTableVertical(ByRef s(,) As String, ByRef SCODE() As General_SoilCode, ByRef IncludeB() As Boolean, IncludeHeaderB As Boolean, IncludeNailsB As Boolean)

        ' s(0,)=PROPERTY NAME
        ' s(1,)=PROPERTY VALUE
        Dim icol As Integer = -1
        ' nk counts the True flags in IncludeB and becomes the last column index. If IncludeB is
        ' Nothing, the Catch leaves nk at 0, and the loops below then fail on the same array.
        Dim nk As Integer
        Try
            For icol = 0 To IncludeB.GetUpperBound(0)
                If IncludeB(icol) Then
                    nk += 1
                End If
            Next
        Catch ex As Exception
        End Try

        ' Unlike the single-case table, the anchor row is always written here (with
        ' "User"/"Utente" when AllowFSgeoUSER is set), giving rows 0 to 17 without the header.
        Dim nrow As Integer = 17

        If IncludeNailsB Then
            nrow += 5
        End If

        ' For example, IncludeB = {True, False, True} with the header and no nails gives nk = 2
        ' and s(2, 20). SCODE(0) fills column 1 and SCODE(2) fills column 2.
        If IncludeHeaderB = False Then
            ReDim s(nk, nrow)
        Else
            ReDim s(nk, nrow + 3)
        End If
        ' k is incremented before each write, so included codes fill columns 1 to nk in order, and
        ' column 0 stays free for labels.
        Dim k As Integer = 0 'COUNTER DEI CASI DA INCLUDERE
        Dim i As Integer
        Dim SC As SoilCodeCase
        ' The English loop runs for every LangNumber other than 1; both loops must write the same
        ' rows to keep the row count correct.
        If LangNumber <> 1 Then
            For i = 0 To IncludeB.GetUpperBound(0)
                If Not IncludeB(i) Then
                    Continue For
                End If
                ' icol is reset for each code, so every column starts at row 0; the labels in
                ' column 0 are rewritten with identical text on each pass.
                icol = -1
                k += 1
                ' Only the first case of each code is shown; the user table omits the F_kA/F_Ko
                ' suffixes and the STR/GEO tags of the single-case table.
                SC = SCODE(i).S(0)
                If IncludeHeaderB Then
                    icol += 1
                    s(0, icol) = "User Approach"
                    s(k, icol) = SCODE(i).Name
                    icol += 1
                    s(0, icol) = "Case"
                    s(k, icol) = SCODE(i).S(0).Name
                    icol += 1
                    s(0, icol) = "Mode"
                    s(k, icol) = "ULS"
                    ' The mode row shows "SLS" only when the case is a service case, and "ULS"
                    ' otherwise.
                    If SCODE(i).S(0).IsService Then
                        s(k, icol) = "SLS"
                    End If
                End If
                icol += 1
                s(0, icol) = "Seismic Multiplier"
                s(k, icol) = CStr(SC.F_EQ)
                icol += 1
                s(0, icol) = "Variable Loads"
                s(k, icol) = CStr(SC.F_LV)
                icol += 1
                s(0, icol) = "Permanent Loads"
                s(k, icol) = CStr(SC.F_LP)
                icol += 1
                s(0, icol) = "Temporary Anchors"
                s(k, icol) = CStr(SC.F_ANCH_T)
                icol += 1
                s(0, icol) = "Permanent Anchors"
                s(k, icol) = CStr(SC.F_ANCH_P)
                icol += 1
                s(0, icol) = "tan(Friction Angle)"
                s(k, icol) = CStr(SC.F_Fr)
                icol += 1
                s(0, icol) = "Eff. Cohesion c'"
                s(k, icol) = CStr(SC.F_C)
                icol += 1
                s(0, icol) = "Shear Strength Su"
                s(k, icol) = CStr(SC.F_Su)
                icol += 1
                s(0, icol) = "Earth Unfavorable"
                s(k, icol) = CStr(SC.F_DriveEarth)
                icol += 1
                s(0, icol) = "Earth Favorable"
                s(k, icol) = CStr(SC.F_RES)
                icol += 1
                s(0, icol) = "Water Unfavorable"
                s(k, icol) = CStr(SC.F_WaterDR)
                icol += 1
                s(0, icol) = "Water Favorable"
                s(k, icol) = CStr(SC.F_WaterRES)
                icol += 1
                s(0, icol) = "HYDraulic Unfavorable"
                s(k, icol) = CStr(SC.F_HYDgDST)
                icol += 1
                s(0, icol) = "HYDraulic Favorable"
                s(k, icol) = CStr(SC.F_HYDgSTAB)
                icol += 1
                s(0, icol) = "UPLift Unfavorable"
                s(k, icol) = CStr(SC.F_gDSTAB)
                icol += 1
                s(0, icol) = "UPLift Favorable"
                s(k, icol) = CStr(SC.F_gSTAB)
                icol += 1

                ' The wall row is set twice: first from UseWallFS, then overridden by the
                ' IsService test below.
                s(0, icol) = "Use FS Wall STR"
                If SC.UseWallFS Then
                    s(k, icol) = CStr(SC.F_Wall)
                Else
                    s(k, icol) = "Service"
                End If
                ' A service case always shows "1 (SLS)", whatever UseWallFS holds.
                If SC.IsService Then s(k, icol) = "1 (SLS)"


                icol += 1
                s(0, icol) = "FS Anchor Qskin"
                ' Both outcomes write this row, which is why nrow counts it without a condition.
                If SC.AllowFSgeoUSER = False Then
                    s(k, icol) = CStr(SC.F_Qskin) & "x R_anchor"
                Else
                    s(k, icol) = "User"
                End If


                ' All five nail rows are written together, matching the single increment of five
                ' in nrow; the skin-test factor is not shown in this table.
                If IncludeNailsB Then

                    icol += 1
                    s(0, icol) = "Skin qSnails"
                    s(k, icol) = CStr(SC.F_QskinNails)
                    icol += 1
                    s(0, icol) = "Pressuremeter PL"
                    s(k, icol) = CStr(SC.F_PL)
                    icol += 1
                    s(0, icol) = "tan(friction angle) nail mass"
                    s(k, icol) = CStr(SC.F_FrNailM)
                    icol += 1
                    s(0, icol) = "Cohesion c' (nail mass)"
                    s(k, icol) = CStr(SC.F_CnailM)
                    icol += 1
                    s(0, icol) = "Undrained Su (nail mass)"
                    s(k, icol) = CStr(SC.F_SuNailM)

                End If
            Next

        Else
            ' The Italian loop mirrors the English one row for row, with the same column placement
            ' through k.
            For i = 0 To IncludeB.GetUpperBound(0)
                If Not IncludeB(i) Then
                    Continue For
                End If
                'IF CASE IS NOT ACTIVE JUMP 
                icol = -1
                k += 1
                ' As in the English loop, only the first case S(0) of each selected code supplies
                ' the values.
                SC = SCODE(i).S(0)
                If IncludeHeaderB Then
                    icol += 1
                    s(0, icol) = "Approccio personaliz."
                    s(k, icol) = SCODE(i).Name
                    icol += 1
                    s(0, icol) = "Caso"
                    s(k, icol) = SCODE(i).S(0).Name
                    icol += 1
                    s(0, icol) = "Tipo"
                    s(k, icol) = "ULS"
                    If SCODE(i).S(0).IsService Then
                        s(k, icol) = "SLS"
                    End If
                End If
                icol += 1
                s(0, icol) = "Moltiplicatore sismico"
                s(k, icol) = CStr(SC.F_EQ)
                icol += 1
                s(0, icol) = "Carichi variabili"
                s(k, icol) = CStr(SC.F_LV)
                icol += 1
                s(0, icol) = "Carichi permanenti"
                s(k, icol) = CStr(SC.F_LP)
                icol += 1
                s(0, icol) = "Tiranti temporanei"
                s(k, icol) = CStr(SC.F_ANCH_T)
                icol += 1
                s(0, icol) = "Tiranti permanenti"
                s(k, icol) = CStr(SC.F_ANCH_P)
                icol += 1
                s(0, icol) = "tan(angolo d'attrito)"
                s(k, icol) = CStr(SC.F_Fr)
                icol += 1
                s(0, icol) = "Coesione c'"
                s(k, icol) = CStr(SC.F_C)
                icol += 1
                s(0, icol) = "Non drenata Su"
                s(k, icol) = CStr(SC.F_Su)
                icol += 1
                s(0, icol) = "Terreno sfavorevole"
                s(k, icol) = CStr(SC.F_DriveEarth)
                icol += 1
                s(0, icol) = "Terreno favorevole"
                s(k, icol) = CStr(SC.F_RES)
                icol += 1
                s(0, icol) = "Acqua sfavorevole"
                s(k, icol) = CStr(SC.F_WaterDR)
                icol += 1
                s(0, icol) = "Acqua favorevole"
                s(k, icol) = CStr(SC.F_WaterRES)
                icol += 1
                s(0, icol) = "HYD sfavorevole"
                s(k, icol) = CStr(SC.F_HYDgDST)
                icol += 1
                s(0, icol) = "HYD favorevole"
                s(k, icol) = CStr(SC.F_HYDgSTAB)
                icol += 1
                s(0, icol) = "UPL sfavorevole"
                s(k, icol) = CStr(SC.F_gDSTAB)
                icol += 1
                s(0, icol) = "UPL favorevole"
                s(k, icol) = CStr(SC.F_gSTAB)
                icol += 1

                s(0, icol) = "FS paratia STR"
                If SC.UseWallFS Then
                    s(k, icol) = CStr(SC.F_Wall)
                Else
                    s(k, icol) = "Servizio"
                End If

                ' A service case overrides the wall cell with "1 (SLS)", as in the English loop.
                If SC.IsService Then s(k, icol) = "1 (SLS)"


                icol += 1
                ' This row is always written, with "Utente" in place of a factor when
                ' AllowFSgeoUSER is set.
                s(0, icol) = "FS Qskin tiranti"
                If SC.AllowFSgeoUSER = False Then
                    s(k, icol) = CStr(SC.F_Qskin) & "x R_tirante"
                Else
                    s(k, icol) = "Utente"
                End If

                ' The five nail rows here match the five counted in nrow, so the last index
                ' written equals the array's upper bound.
                If IncludeNailsB Then
                    icol += 1
                    s(0, icol) = "Nails qS"
                    s(k, icol) = CStr(SC.F_QskinNails)
                    icol += 1
                    s(0, icol) = "Pressiometro PL"
                    s(k, icol) = CStr(SC.F_PL)
                    icol += 1
                    s(0, icol) = "tan(ang.attrito) ter. rinforzato"
                    s(k, icol) = CStr(SC.F_FrNailM)
                    icol += 1
                    s(0, icol) = "Coesione c' (ter. rinforzato)"
                    s(k, icol) = CStr(SC.F_CnailM)
                    icol += 1
                    s(0, icol) = "Non drenata Su (ter. rinforzato)"
                    s(k, icol) = CStr(SC.F_SuNailM)
                End If
            Next
        End If
    End Sub
End Module
