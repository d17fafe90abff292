' Helpers for design sections that can be linked to a base section through LinkToDesignSection and
' LinkIndex, plus builders for the string tables that summarise their results. The link checks
' compare the stage and wall being edited with the base section, warn through message boxes, and
' return the index the edit should target, with tempB set when the edit is redirected to the base.
' One overload also clears calculated results on the base, on the edited section and on every
' section sharing that base. CheckDSisParent and GetMyDSparent follow a link one level only, and
' they reset links that point out of range, to the section itself, or to a section that is itself
' linked. The table builders reallocate the ByRef array S and fill it with numbers converted to
' text. They read the shared LangNumber (1 selects Italian text) and the GeneralInfo unit labels.
Partial Module MOD_DesignSections

    ''' <summary>
    ''' Validates an edit of stage iST and wall iW on a linked section against its base, then resets
    ''' results. Sections 0 (base), 1 and 2 (both linked to 0): editing 1 resets 2, 1 and 0 and
    ''' returns 0 with tempB True. Editing 0 resets 1, 2 and 0 and returns 0 with tempB False. If
    ''' the stage or wall does not exist on the base, nothing is reset and the function returns
    ''' DS_Current with tempB False.
    ''' </summary>
    Public Function CheckLinkedDS_Limitations(ByRef DS() As DesignSection, ByRef DS_Current As Integer, ByRef iST As Integer, ByRef iW As Integer, ByRef tempB As Boolean, CameFromIndex1 As String, ByRef LinkWarningAppliesB As Boolean, ByRef ResetOnlySlopeB As Boolean) As Integer
        ' Default result, kept on every abort path because the empty Catch below swallows the
        ' thrown exception.
        CheckLinkedDS_Limitations = DS_Current
        tempB = False
        Try
            If DS(DS_Current).LinkToDesignSection Then
                Dim NewC As Integer = DS(DS_Current).LinkIndex
                Dim maxst As Integer
                Dim tempS As String
                maxst = DS(NewC).Stages.GetUpperBound(0)
                ' iST is a 0-based stage index compared with the base's upper bound, so iST equal
                ' to maxst is still accepted.
                If iST > maxst Then
                    tempS = "This design section: " & DS(DS_Current).Name & vbCrLf
                    tempS = tempS & "is linked to design section: " & DS(NewC).Name & vbCrLf
                    tempS = tempS & "However, you are trying to apply a change to stage " & iST & "that does not exist" & vbCrLf
                    tempS = tempS & "at the linked section (max number of stages)= " & maxst
                    MsgBox(tempS, MsgBoxStyle.OkOnly, "Warning: Change not completed")
                    ' Throwing jumps to the empty Catch, which skips the warning prompt and every
                    ' reset, so the return value stays DS_Current and tempB stays False.
                    Throw New Exception
                End If

                Dim maxww As Integer
                maxww = DS(NewC).MyWall.GetUpperBound(0)
                ' The message shows walls 1-based: iW = 2 on a base whose upper bound is 1 reads
                ' "wall 3 ... max number of walls = 2".
                If iW > maxww Then
                    tempS = "This design section: " & DS(DS_Current).Name & vbCrLf
                    tempS = tempS & "is linked to design section: " & DS(NewC).Name & vbCrLf
                    tempS = tempS & "However, you are trying to apply a change to wall " & iW + 1 & "that does not exist" & vbCrLf
                    tempS = tempS & "at the linked section (max number of walls)= " & maxww + 1
                    MsgBox(tempS, MsgBoxStyle.OkOnly, "Warning: Change not completed")
                    Throw New Exception
                End If

                ' Show_LinkedWarning is shared state outside this method. Answering No turns the
                ' prompt off for later calls, until something else sets the flag again.
                If Show_LinkedWarning Then
                    ' LinkWarningAppliesB only chooses the wording. The same resets below run in
                    ' both cases.
                    If LinkWarningAppliesB Then
                        tempS = "This design section: " & DS(DS_Current).Name & vbCrLf
                        tempS = tempS & "is linked to design section: " & DS(NewC).Name & vbCrLf
                        tempS = tempS & "This action will change results on the linked base design section," & vbCrLf
                        tempS = tempS & "and the change will also be applied to the base design section."
                        tempS = tempS & "Would you like to show this warning again?"
                        If MsgBox(tempS, MsgBoxStyle.YesNo, "Warning: Change affects another design section") = MsgBoxResult.Yes Then
                            Show_LinkedWarning = True
                        Else
                            Show_LinkedWarning = False
                        End If
                    Else
                        tempS = "This design section: " & DS(DS_Current).Name & vbCrLf
                        tempS = tempS & "is linked to design section: " & DS(NewC).Name & vbCrLf
                        tempS = tempS & "This action will reset results on the linked base design section." & vbCrLf
                        tempS = tempS & "However, the change you are applying will not be applied to the base design section." & vbCrLf
                        tempS = tempS & "Would you like to show this warning again?"
                        If MsgBox(tempS, MsgBoxStyle.YesNo, "Warning: Change affects another design section") = MsgBoxResult.Yes Then
                            Show_LinkedWarning = True
                        Else
                            Show_LinkedWarning = False
                        End If
                    End If
                End If

                ' Clears results on every other section that shares the same base, because they
                ' all depend on it.
                For i As Integer = 0 To DS.GetUpperBound(0)
                    If Not i = DS_Current Then
                        If DS(i).LinkToDesignSection Then
                            If DS(i).LinkIndex = NewC Then
                                ResetCalculatedDesignSection(DS(i), ResetOnlySlopeB)
                            End If
                        End If
                    End If
                Next

                ' The edited section and its base are reset last, after the sibling loop, with the
                ' same ResetOnlySlopeB option.
                ResetCalculatedDesignSection(DS(DS_Current), ResetOnlySlopeB)
                ResetCalculatedDesignSection(DS(NewC), ResetOnlySlopeB)

                CheckLinkedDS_Limitations = NewC
                tempB = True
            Else
                ' The unlinked section may itself be a base, so every section that links to it is
                ' reset before it is.
                For i As Integer = 0 To DS.GetUpperBound(0)
                    If Not i = DS_Current Then
                        If DS(i).LinkToDesignSection Then
                            If DS(i).LinkIndex = DS_Current Then
                                ResetCalculatedDesignSection(DS(i), ResetOnlySlopeB)
                            End If
                        End If
                    End If
                Next

                ResetCalculatedDesignSection(DS(DS_Current), ResetOnlySlopeB)
            End If
        Catch ex As Exception

        End Try
    End Function

    ''' <summary>
    ''' This overload resets nothing. When ShowWarningsB is True the edit is refused with a message.
    ''' Otherwise the caller is told to apply the edit to the base index NewC. Overload resolution
    ''' relies on the parameter order: here the Boolean comes before the String.
    ''' </summary>
    Public Function CheckLinkedDS_Limitations(ByRef DS() As DesignSection, ByRef DS_Current As Integer, ByRef iST As Integer, ByRef iW As Integer, ByRef tempB As Boolean, ByRef ShowWarningsB As Boolean, CameFromIndex1 As String, ByRef NotUsedParameter1 As Boolean) As Integer
        CheckLinkedDS_Limitations = DS_Current
        tempB = False
        Try
            If DS(DS_Current).LinkToDesignSection Then
                Dim NewC As Integer = DS(DS_Current).LinkIndex
                Dim maxst As Integer
                Dim tempS As String
                maxst = DS(NewC).Stages.GetUpperBound(0)
                If iST > maxst Then
                    tempS = "This design section: " & DS(DS_Current).Name & vbCrLf
                    tempS = tempS & "is linked to design section: " & DS(NewC).Name & vbCrLf
                    tempS = tempS & "However, you are trying to apply a change to stage " & iST & "that does not exist" & vbCrLf
                    tempS = tempS & "at the linked section (max number of stages)= " & maxst
                    MsgBox(tempS, MsgBoxStyle.OkOnly, "Warning: Change not completed")
                    Throw New Exception
                End If

                Dim maxww As Integer
                maxww = DS(NewC).MyWall.GetUpperBound(0)
                If iW > maxww Then
                    tempS = "This design section: " & DS(DS_Current).Name & vbCrLf
                    tempS = tempS & "is linked to design section: " & DS(NewC).Name & vbCrLf
                    tempS = tempS & "However, you are trying to apply a change to wall " & iW + 1 & "that does not exist" & vbCrLf
                    tempS = tempS & "at the linked section (max number of walls)= " & maxww + 1
                    MsgBox(tempS, MsgBoxStyle.OkOnly, "Warning: Change not completed")
                    Throw New Exception
                End If

                ' Refusal and failure end the same way, returning DS_Current with tempB False, so
                ' callers must use tempB (not the index) to tell that no redirect happened.
                If ShowWarningsB Then
                    tempS = "This design section: " & DS(DS_Current).Name & vbCrLf
                    tempS = tempS & "is linked to design section: " & DS(NewC).Name & vbCrLf
                    tempS = tempS & "To apply this change you have to edit the linked base design section directly." & vbCrLf
                    MsgBox(tempS, MsgBoxStyle.OkOnly, "Warning: Action limited to Base Design Section Only")
                    ' Jumps past the redirect assignments to the empty exit label inside the Try.
                    GoTo OUT1
                Else
                    ' Redirect: the caller edits the base section, and tempB True signals that the
                    ' returned index differs from DS_Current.
                    CheckLinkedDS_Limitations = NewC
                    tempB = True
                End If
            End If

OUT1:
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Same checks and results as the second CheckLinkedDS_Limitations overload, without the
    ''' trailing Boolean parameter.
    ''' </summary>
    Public Function CheckLinkedDS_Limitations_Simple(ByRef DS() As DesignSection, ByRef DS_Current As Integer, ByRef iST As Integer, ByRef iW As Integer, ByRef tempB As Boolean, ByRef ShowWarningsB As Boolean, CameFromIndex1 As String) As Integer
        CheckLinkedDS_Limitations_Simple = DS_Current
        tempB = False
        Try
            ' An unlinked section falls straight through, keeping DS_Current and tempB False
            ' without any message.
            If DS(DS_Current).LinkToDesignSection Then
                Dim NewC As Integer = DS(DS_Current).LinkIndex
                Dim maxst As Integer
                Dim tempS As String
                maxst = DS(NewC).Stages.GetUpperBound(0)
                If iST > maxst Then
                    tempS = "This design section: " & DS(DS_Current).Name & vbCrLf
                    tempS = tempS & "is linked to design section: " & DS(NewC).Name & vbCrLf
                    tempS = tempS & "However, you are trying to apply a change to stage " & iST & "that does not exist" & vbCrLf
                    tempS = tempS & "at the linked section (max number of stages)= " & maxst
                    MsgBox(tempS, MsgBoxStyle.OkOnly, "Warning: Change not completed")
                    Throw New Exception
                End If

                Dim maxww As Integer
                maxww = DS(NewC).MyWall.GetUpperBound(0)
                If iW > maxww Then
                    tempS = "This design section: " & DS(DS_Current).Name & vbCrLf
                    tempS = tempS & "is linked to design section: " & DS(NewC).Name & vbCrLf
                    tempS = tempS & "However, you are trying to apply a change to wall " & iW + 1 & "that does not exist" & vbCrLf
                    tempS = tempS & "at the linked section (max number of walls)= " & maxww + 1
                    MsgBox(tempS, MsgBoxStyle.OkOnly, "Warning: Change not completed")
                    Throw New Exception
                End If

                If ShowWarningsB Then
                    tempS = "This design section: " & DS(DS_Current).Name & vbCrLf
                    tempS = tempS & "is linked to design section: " & DS(NewC).Name & vbCrLf
                    tempS = tempS & "To apply this change you have to edit the linked base design section directly." & vbCrLf
                    MsgBox(tempS, MsgBoxStyle.OkOnly, "Warning: Action limited to Base Design Section Only")
                    GoTo OUT1
                Else
                    CheckLinkedDS_Limitations_Simple = NewC
                    tempB = True
                End If
            End If
OUT1:
        Catch ex As Exception
        End Try
    End Function

    ''' <summary>
    ''' Returns False only when DSindex links validly to another section that is not itself linked.
    ''' Every other case returns True, including an exception such as DSindex out of range. Invalid
    ''' links are cleared as a side effect.
    ''' </summary>
    Public Function CheckDSisParent(ByRef DS() As DesignSection, ByRef DSindex As Integer) As Boolean
        CheckDSisParent = True
        Try
            If DS(DSindex).LinkToDesignSection Then
                Dim i As Integer = DS(DSindex).LinkIndex
                ' A link index outside the array is discarded and LinkIndex is set to 0, making
                ' the section standalone.
                If i > DS.GetUpperBound(0) Or i < 0 Then
                    DS(DSindex).LinkToDesignSection = False
                    DS(DSindex).LinkIndex = 0
                    Exit Try
                End If
                ' A self-link is treated the same way as an out-of-range one.
                If i = DSindex Then
                    DS(DSindex).LinkToDesignSection = False
                    DS(DSindex).LinkIndex = 0
                    Exit Try
                End If
                ' Chains are not allowed: a link to a section that is itself linked is dropped,
                ' and here LinkIndex becomes -1 rather than 0.
                If DS(i).LinkToDesignSection Then
                    DS(DSindex).LinkToDesignSection = False
                    DS(DSindex).LinkIndex = -1
                    Exit Try
                End If

                ' Reached only after all three repairs were skipped, so the link is valid and the
                ' section is a child.
                CheckDSisParent = False
            End If
        Catch ex As Exception
        End Try
    End Function
    ''' <summary>
    ''' Returns the base index for a valid one-level link, or DSindex itself otherwise. It clears
    ''' LinkToDesignSection on a bad link but leaves LinkIndex unchanged. There is no Try, so a
    ''' DSindex outside the array raises to the caller.
    ''' </summary>
    Public Function GetMyDSparent(ByRef DS() As DesignSection, ByRef DSindex As Integer) As Integer
        GetMyDSparent = DSindex
        If DS(DSindex).LinkToDesignSection Then
            Dim ii As Integer = DS(DSindex).LinkIndex
            ' The same three invalid-link cases as CheckDSisParent: out of range, self-link, or
            ' the target is itself linked.
            If ii > DS.GetUpperBound(0) Or ii < 0 Then
                DS(DSindex).LinkToDesignSection = False
            Else
                If ii = DSindex Then
                    DS(DSindex).LinkToDesignSection = False
                Else
                    If DS(ii).LinkToDesignSection Then
                        DS(DSindex).LinkToDesignSection = False
                    Else
                        GetMyDSparent = ii
                    End If
                End If
            End If
        End If
    End Function

    ''' <summary>
    ''' Builds a section-by-stage table of bending moment per unit S for wall nW. Type 0 keeps the
    ''' sign of the larger-magnitude extreme and Type 1 keeps only the magnitude. Example: MmaxST =
    ''' 120, MminST = -150 and S = 2.5 give -60 for Type 0 and 60 for Type 1.
    ''' </summary>
    Sub CreateSummaryTableWallMvsStage(ByRef DS() As DesignSection, ByRef nW As Integer, ByRef DSindex As Integer, ByRef S(,) As String, Type As Integer)
        'Makes a table for design sections vs stage
        Dim a, b As Integer

        'Create the header
        a = DS.GetUpperBound(0)     'Number of Design section
        'Find number of stages (maximum in case they are different number)
        For i As Integer = 0 To a
            ' b starts at 0 (the default for Integer) and ends as the largest stage upper bound
            ' among all sections, so the column count fits the section with the most stages.
            b = Math.Max(b, DS(i).Stages.GetUpperBound(0))
        Next
        ' Row 0 holds the headers and row i + 1 holds section i, so the array has one row more
        ' than there are sections. Columns are stages 0 to b.
        ReDim S(0 To a + 1, 0 To b)

        For j As Integer = 0 To b
            ' LangNumber 1 gives the Italian header. Otherwise the header reads like "M stg2
            ' (unitM/unitL)".
            If LangNumber = 1 Then
                S(0, j) = "Momento fase" & j & " (" & GeneralInfo.UnitM & "/" & GeneralInfo.UnitL & ")"
            Else
                S(0, j) = "M stg" & j & " (" & GeneralInfo.UnitM & "/" & GeneralInfo.UnitL & ")"
            End If

            For i As Integer = 0 To DS.GetUpperBound(0)
                Dim k As Integer = i + 1
                Dim maxstage As Integer = DS(i).Stages.GetUpperBound(0)
                ' A section with fewer stages than the widest one gets "N/A" in the missing
                ' columns, not "No Calc.".
                If j <= maxstage Then
                    ' The section-level and stage-level calculated flags must both be set before
                    ' the wall results are read.
                    If Not DS(i).IsCalculated Or Not DS(i).Stages(j).IsCalculated Then
                        S(k, j) = "No Calc."
                    Else
                        Dim tempD As Double
                        Select Case Type
                            Case -1

                            Case 0
                                ' When the magnitudes are equal (a tie), the maximum value is the
                                ' one kept.
                                If Math.Abs(DS(i).MyWall(nW).MmaxST(j)) >= Math.Abs(DS(i).MyWall(nW).MminST(j)) Then
                                    tempD = DS(i).MyWall(nW).MmaxST(j)
                                Else
                                    tempD = DS(i).MyWall(nW).MminST(j)
                                End If

                            Case 1
                                tempD = Math.Max(Math.Abs(DS(i).MyWall(nW).MmaxST(j)), Math.Abs(DS(i).MyWall(nW).MminST(j)))

                        End Select
                        ' Results are divided by the wall's S and rounded to 2 decimals before the
                        ' implicit conversion to String on the next line.
                        tempD = Math.Round(tempD / DS(i).MyWall(nW).S, 2)
                        S(k, j) = tempD
                    End If
                Else
                    S(k, j) = "N/A"
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Builds a section-by-stage table of the largest absolute support force Fx per unit S, taken
    ''' over the supports active in each stage. Only Type 0 computes a value.
    ''' </summary>
    Sub CreateSummaryTableSupportRLvsStage(ByRef DS() As DesignSection, ByRef DSindex As Integer, ByRef S(,) As String, Type As Integer)
        'Makes a table for design sections vs stage
        Dim a, b As Integer

        'Create the header
        a = DS.GetUpperBound(0)     'Number of Design section
        'Find number of stages (maximum in case they are different number)
        For i As Integer = 0 To a
            b = Math.Max(b, DS(i).Stages.GetUpperBound(0))
        Next
        ReDim S(0 To a + 1, 0 To b)

        For j As Integer = 0 To b
            If LangNumber = 1 Then
                S(0, j) = "Rmax Fase " & j & " (" & GeneralInfo.UnitF & "/" & GeneralInfo.UnitL & ")"
            Else
                S(0, j) = "Rmax Stage " & j & " (" & GeneralInfo.UnitF & "/" & GeneralInfo.UnitL & ")"
            End If

            For i As Integer = 0 To DS.GetUpperBound(0)
                Dim k As Integer = i + 1
                Dim maxstage As Integer = DS(i).Stages.GetUpperBound(0)
                If j <= maxstage Then
                    If Not DS(i).IsCalculated Or Not DS(i).Stages(j).IsCalculated Then
                        S(k, j) = "No Calc."
                    Else
                        Try
                            Dim Rtot As Double = 0
                            ' An exception inside this loop, such as a section whose Supports
                            ' array cannot be read, turns the cell into "N/A".
                            For supnum As Integer = 0 To DS(i).Supports.GetUpperBound(0)
                                ' Only supports active in stage j count. If none is active the
                                ' cell is never written, so it stays empty.
                                If DS(i).Supports(supnum).IsActive(j) Then
                                    Select Case Type
                                        Case -1

                                        Case 0
                                            ' Keeps the larger per-unit magnitude. With Fx = -30
                                            ' and S = 2, followed by Fx = 24 and S = 1, Rtot goes
                                            ' to 15 and then to 24. The stored value is rounded to
                                            ' 3 decimals.
                                            If Math.Abs(DS(i).Supports(supnum).Fx(j) / DS(i).Supports(supnum).S) >= Math.Abs(Rtot) Then
                                                Rtot = Math.Abs(Math.Round(DS(i).Supports(supnum).Fx(j) / DS(i).Supports(supnum).S, 3))
                                            End If
                                        Case 1
                                    End Select
                                    ' The cell is rewritten after each active support, so its
                                    ' final content is the running maximum once the loop ends.
                                    S(k, j) = Rtot
                                End If
                            Next
                        Catch ex As Exception
                            S(k, j) = "N/A"
                        End Try

                    End If
                Else
                    S(k, j) = "N/A"
                End If
            Next
        Next

    End Sub
    ''' <summary>
    ''' Builds the shear table for wall nW. It uses the same layout, the same Type rules and the
    ''' same rounding to 2 decimals per unit S as the moment table, applied to VmaxST and VminST.
    ''' </summary>
    Sub CreateSummaryTableWallVvsStage(ByRef DS() As DesignSection, ByRef nW As Integer, ByRef DSindex As Integer, ByRef S(,) As String, Type As Integer, ByRef UseShortDES As Boolean)
        'Makes a table for design sections vs stage
        Dim a, b As Integer

        'Create the header
        a = DS.GetUpperBound(0)     'Number of Design section
        'Find number of stages (maximum in case they are different number)
        For i As Integer = 0 To a
            b = Math.Max(b, DS(i).Stages.GetUpperBound(0))
        Next
        ReDim S(0 To a + 1, 0 To b)

        For j As Integer = 0 To b
            If LangNumber = 1 Then
                S(0, j) = "Taglio fase " & j & " (" & GeneralInfo.UnitF & "/" & GeneralInfo.UnitL & ")"
            Else
                S(0, j) = "Shear stage " & j & " (" & GeneralInfo.UnitF & "/" & GeneralInfo.UnitL & ")"
            End If

            ' UseShortDES replaces the localized header with a short language-independent one such
            ' as "V stg3 (unitF/unitL)".
            If UseShortDES Then
                S(0, j) = "V stg" & j & " (" & GeneralInfo.UnitF & "/" & GeneralInfo.UnitL & ")"
            End If


            For i As Integer = 0 To DS.GetUpperBound(0)
                Dim k As Integer = i + 1
                Dim maxstage As Integer = DS(i).Stages.GetUpperBound(0)
                If j <= maxstage Then
                    If Not DS(i).IsCalculated Or Not DS(i).Stages(j).IsCalculated Then
                        S(k, j) = "No Calc."
                    Else
                        Dim tempD As Double
                        Select Case Type
                            Case -1

                            Case 0
                                If Math.Abs(DS(i).MyWall(nW).VmaxST(j)) >= Math.Abs(DS(i).MyWall(nW).VminST(j)) Then
                                    tempD = DS(i).MyWall(nW).VmaxST(j)
                                Else
                                    tempD = DS(i).MyWall(nW).VminST(j)
                                End If

                            Case 1
                                tempD = Math.Max(Math.Abs(DS(i).MyWall(nW).VmaxST(j)), Math.Abs(DS(i).MyWall(nW).VminST(j)))

                        End Select
                        tempD = Math.Round(tempD / DS(i).MyWall(nW).S, 2)
                        S(k, j) = tempD
                    End If
                Else
                    S(k, j) = "N/A"
                End If
            Next
        Next

    End Sub

    ''' <summary>
    ''' Despite the header comment, this table is transposed: column DSnum holds one section, and
    ''' rows 0 to 7 hold name, moment, shear, displacement, reaction, strut stress check, minimum
    ''' factor of safety and calculation state.
    ''' </summary>
    Sub CreateSummaryTableAllDesignSections(ByRef DS() As DesignSection, ByRef S(,) As String)
        'Makes a table for design sections vs stage
        Dim a As Integer = DS.GetUpperBound(0)
        ' Eight rows (0 to 7), one per summary item. There is no header row, because the name sits
        ' in row 0 of each column.
        ReDim S(0 To 7, 0 To a)

        For DSnum As Integer = 0 To a
            S(0, DSnum) = DS(DSnum).Name

            If DS(DSnum).IsCalculated Then
                Dim tempD, tempD2 As Double
                ' MyWall(0) is always used. MyWall(1) is used only when UseRightWall is set, and
                ' the larger of the two is kept. Moment and shear are per unit S.
                tempD = Math.Max(Math.Abs(DS(DSnum).MyWall(0).MmaxN), Math.Abs(DS(DSnum).MyWall(0).MmaxP)) / DS(DSnum).MyWall(0).S
                If DS(DSnum).UseRightWall Then
                    tempD2 = Math.Max(Math.Abs(DS(DSnum).MyWall(1).MmaxN), Math.Abs(DS(DSnum).MyWall(1).MmaxP)) / DS(DSnum).MyWall(1).S
                    tempD = Math.Max(tempD, tempD2)
                End If
                tempD = Math.Round(tempD, 2)
                S(1, DSnum) = tempD

                tempD = Math.Max(Math.Abs(DS(DSnum).MyWall(0).VmaxN), Math.Abs(DS(DSnum).MyWall(0).VmaxP)) / DS(DSnum).MyWall(0).S
                If DS(DSnum).UseRightWall Then
                    tempD2 = Math.Max(Math.Abs(DS(DSnum).MyWall(1).VmaxN), Math.Abs(DS(DSnum).MyWall(1).VmaxP)) / DS(DSnum).MyWall(1).S
                    tempD = Math.Max(tempD, tempD2)
                End If
                tempD = Math.Round(tempD, 2)
                S(2, DSnum) = tempD

                ' Displacements are not divided by S, unlike moment, shear and reactions.
                tempD = Math.Max(Math.Abs(DS(DSnum).MyWall(0).DXmax), Math.Abs(DS(DSnum).MyWall(0).DXmin))
                If DS(DSnum).UseRightWall Then
                    tempD2 = Math.Max(Math.Abs(DS(DSnum).MyWall(1).DXmax), Math.Abs(DS(DSnum).MyWall(1).DXmin))
                    tempD = Math.Max(tempD, tempD2)
                End If
                tempD = Math.Round(tempD, 2)
                S(3, DSnum) = tempD

                ' MaxR starts at 0 and takes the largest of |Rmax/S| and |Rmin/S| over all
                ' supports. An exception while reading supports writes a localized "No supports"
                ' text instead.
                Dim MaxR As Double = 0
                Dim maxsup As Integer
                Try
                    maxsup = DS(DSnum).Supports.GetUpperBound(0)
                    Dim i As Integer
                    For i = 0 To maxsup
                        MaxR = Math.Max(MaxR, Math.Abs(DS(DSnum).Supports(i).Rmax / DS(DSnum).Supports(i).S))
                        MaxR = Math.Max(MaxR, Math.Abs(DS(DSnum).Supports(i).Rmin / DS(DSnum).Supports(i).S))
                    Next
                    S(4, DSnum) = Math.Round(MaxR, 2)
                Catch ex As Exception
                    If LangNumber = 1 Then
                        S(4, DSnum) = "Nessun vincolo"
                    Else
                        S(4, DSnum) = "No supports"
                    End If
                End Try

                ' The -1 start value marks that no support passed the Type <= 3 filter. In that
                ' case the row gets "N/A", while any real value of 0 or more is rounded to 3
                ' decimals.
                Dim StressStrut As Double = -1
                Try
                    maxsup = DS(DSnum).Supports.GetUpperBound(0)
                    For i As Integer = 0 To maxsup
                        If DS(DSnum).Supports(i).Type <= 3 Then
                            StressStrut = Math.Max(StressStrut, DS(DSnum).Supports(i).StressCheckMax)
                        End If
                    Next
                    If StressStrut >= 0 Then
                        S(5, DSnum) = Math.Round(StressStrut, 3)
                    Else
                        S(5, DSnum) = "N/A"
                    End If
                Catch ex As Exception
                    If LangNumber = 1 Then
                        S(5, DSnum) = "Nessun vincolo"
                    Else
                        S(5, DSnum) = "No supports"
                    End If
                End Try


                Try

                    ' Sentinel meaning that no factor of safety was found. A real minimum exactly
                    ' equal to it would also be reported as "N/A".
                    Dim FStemp As Double = 1001.101

                    Dim maxstage As Integer
                    S(6, DSnum) = "N/A"
                    maxstage = DS(DSnum).Stages.GetUpperBound(0)

                    For i As Integer = 0 To maxstage
                        ' Conventional stages contribute ToeFS when it is not NaN. The right-wall
                        ' stage adds its own value only when it is also calculated and not NaN.
                        ' Example: stage values 1.8 and 1.45 give 1.45.
                        If DS(DSnum).Stages(i).IsCalculated And DS(DSnum).Stages(i).UseConventional Then
                            If Not Double.IsNaN(DS(DSnum).Stages(i).ToeFS) Then
                                FStemp = Math.Min(FStemp, DS(DSnum).Stages(i).ToeFS)
                                If DS(DSnum).UseRightWall Then
                                    If Not Double.IsNaN(DS(DSnum).StagesR(i).ToeFS) And DS(DSnum).StagesR(i).IsCalculated Then
                                        FStemp = Math.Min(FStemp, DS(DSnum).StagesR(i).ToeFS)
                                    End If
                                End If
                            End If
                        End If

                        ' For spring analyses the springs flag is read from stage 0 for every
                        ' stage, and the mobilised value ToeFS_Mob is used without a NaN check.
                        If DS(DSnum).Stages(i).SpringIsCalculated And DS(DSnum).Stages(0).UseSprings Then
                            FStemp = Math.Min(FStemp, DS(DSnum).Stages(i).ToeFS_Mob)
                            If DS(DSnum).UseRightWall Then
                                FStemp = Math.Min(FStemp, DS(DSnum).StagesR(i).ToeFS_Mob)
                            End If
                        End If
                    Next

                    ' Row 6 stays "N/A" from the earlier assignment unless some stage lowered the
                    ' sentinel.
                    If Not FStemp = 1001.101 Then
                        S(6, DSnum) = Math.Round(FStemp, 3)
                    End If

                    ' With springs, any stage whose spring calculation did not complete overrides
                    ' the minimum with "FAIL".
                    If DS(DSnum).Stages(0).UseSprings Then
                        For i As Integer = 0 To DS(DSnum).Stages.GetUpperBound(0)
                            If Not DS(DSnum).Stages(i).SpringIsCalculated Then
                                S(6, DSnum) = "FAIL"
                                Exit For
                            End If
                        Next
                    End If

                Catch ex As Exception
                    S(6, DSnum) = "N/A"
                End Try

                'State of design section
                Try
                    Dim DSstate As String = "N/A"
                    ' CalculationState values other than 0 to 3 leave the default "N/A" text.
                    Select Case DS(DSnum).CalculationState
                        Case 0 'not analyzed yet
                            If LangNumber = 1 Then
                                DSstate = "Non analizzato"
                            Else
                                DSstate = "Not analyzed"
                            End If
                        Case 1 'analyzed with success
                            If LangNumber = 1 Then
                                DSstate = "Risolto con successo"
                            Else
                                DSstate = "Calculation successful"
                            End If
                        Case 2
                            If LangNumber = 1 Then
                                DSstate = "Risolto. Alcune verifiche non soddisfatte"
                            Else
                                DSstate = "Calculation successful, however items may be unsafe"
                            End If
                        Case 3
                            If LangNumber = 1 Then
                                DSstate = "Convergenza non raggiunta o collasso della paratia"
                            Else
                                DSstate = "Model collapses, analysis did not converge"
                            End If
                    End Select
                    S(7, DSnum) = DSstate
                Catch ex As Exception
                End Try

            Else
                ' An uncalculated section gets the localized "not analyzed" text in every row
                ' except the name row.
                If LangNumber = 1 Then
                    S(1, DSnum) = "Non analizzato"
                    S(2, DSnum) = "Non analizzato"
                    S(3, DSnum) = "Non analizzato"
                    S(4, DSnum) = "Non analizzato"
                    S(5, DSnum) = "Non analizzato"
                    S(6, DSnum) = "Non analizzato"
                    S(7, DSnum) = "Non analizzato"
                Else
                    S(1, DSnum) = "Not analyzed"
                    S(2, DSnum) = "Not analyzed"
                    S(3, DSnum) = "Not analyzed"
                    S(4, DSnum) = "Not analyzed"
                    S(5, DSnum) = "Not analyzed"
                    S(6, DSnum) = "Not analyzed"
                    S(7, DSnum) = "Not analyzed"
                End If
            End If
        Next
    End Sub

    ''' <summary>
    ''' Returns True as soon as any stage of the left wall, or of the right wall when UseRightWall
    ''' is set, has WallIsActive. It returns False otherwise.
    ''' </summary>
    Function Check_If_A_Wall_Is_Active_OneDS(ByRef DS As DesignSection) As Boolean
        Dim maxstage As Integer
        Dim maxstageR As Integer
        Dim i As Integer
        Check_If_A_Wall_Is_Active_OneDS = False

        'Get the max stage
        maxstage = DS.Stages.GetUpperBound(0)
        ' StagesR is read only when the right wall is used, so maxstageR stays 0 and is ignored
        ' otherwise.
        If DS.UseRightWall Then
            maxstageR = DS.StagesR.GetUpperBound(0)
        End If

        For i = 0 To maxstage
            If DS.Stages(i).WallIsActive Then
                Check_If_A_Wall_Is_Active_OneDS = True
                ' The GoTo exits at the first active stage, so the remaining stages and the
                ' right-wall loop are skipped.
                GoTo exit1
            End If
        Next
        If DS.UseRightWall Then
            For i = 0 To maxstageR
                If DS.StagesR(i).WallIsActive Then
                    Check_If_A_Wall_Is_Active_OneDS = True
                    GoTo exit1
                End If
            Next
        End If
exit1:
    End Function

End Module
